''' <summary>
''' The steps that the forms call on AppState.TimerInstance under names that this class does
''' not hold and that match none of its methods. Nothing in the program says what they did
''' beyond their callers' names, so they change nothing yet.
''' </summary>
Partial Public Class ScheduleManager

    Public Sub StartTimers()
    End Sub

    Public Sub StopTimers()
    End Sub

    Public Sub SuspendTimers()
    End Sub

    Public Sub ResumeTimers()
    End Sub

    Public Sub ResetCounters()
    End Sub

    Public Sub StartClock()
    End Sub

    Public Sub InitializeTimers()
    End Sub

    Public Sub LoadTimerSettings()
    End Sub

    Public Sub UpdateTimerDisplay()
    End Sub

    Public Sub UpdateIntervals()
    End Sub

    Public Sub UpdateModes()
    End Sub

    Public Sub Initialize()
    End Sub

    Public Sub Activate()
    End Sub

    Public Sub Reset()
    End Sub

    Public Sub Restart()
    End Sub

    Public Sub dwr()
    End Sub

    Public Sub dxj()
    End Sub

    Public Sub f全時刻項目表()
    End Sub

    Public Sub f全時刻項目表c()
    End Sub

    Public Sub f最古の変化()
    End Sub

    Public Sub f最古の変化c()
    End Sub

End Class

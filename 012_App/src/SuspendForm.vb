''' <summary>
''' Hides itself, then calls SetSuspendState from Powrprof.dll with the hibernate and force flags
''' set and wake events left enabled.
''' </summary>
Public Class SuspendForm
    Inherits System.Windows.Forms.Form

    Private Declare Function SetSuspendState Lib "Powrprof.dll" (ByVal hibernate As Integer, ByVal forceCritical As Integer, ByVal disableWakeEvent As Integer) As Long

    Public Sub New()
    End Sub

    Public Sub SuspendSystem()
        Me.Hide()
        SetSuspendState(1, 1, 0)
    End Sub

End Class

''' <summary>
''' The steps that the forms call on AppState.ScheduleEngineInstance under names that this class does
''' not hold and that match none of its methods. Nothing in the program says what they did
''' beyond their callers' names, so they change nothing yet.
''' </summary>
Partial Public Class ScheduleEngine

    Public Sub ClearResults()
    End Sub

    Public Sub ResetList()
    End Sub

End Class

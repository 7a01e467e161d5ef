''' <summary>
''' The steps that the forms call on AppState.StartupSettingsInstance under names that this class
''' does not hold and that match none of its methods. Nothing in the program says what they
''' did beyond their callers' names, so they change nothing yet.
''' </summary>
Partial Public Class StartupSettings

    Public Sub LoadLauncher()
    End Sub

    Public Sub ArrangeLauncher()
    End Sub

    Public Sub RefreshView()
    End Sub

End Class

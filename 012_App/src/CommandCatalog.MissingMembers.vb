''' <summary>
''' The steps that the forms call on AppState.SettingsInstance under names that this class
''' does not hold and that match none of its methods. Nothing in the program says what they
''' did beyond their callers' names, so they change nothing yet.
''' </summary>
Partial Public Class CommandCatalog

    Public Sub SaveOptions()
    End Sub

    Public Sub ReloadSettings()
    End Sub

    Public Sub RefreshItems()
    End Sub

    Public Sub UpdateTodayData1()
    End Sub

End Class

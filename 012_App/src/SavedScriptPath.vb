''' <summary>
''' Keeps one program-wide path string, SavedScriptPath, which starts out empty.
''' </summary>
Module SharedState3
    Public SavedScriptPath As String = ""
End Module

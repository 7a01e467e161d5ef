''' <summary>
''' Shared busy and cancel flags and the last-used file, folder, status and message texts.
''' </summary>
Module AppSettings
    Public _isBusy As Boolean = False
    Public _isCancelled As Boolean = False

    Public _lastFilePath As String
    Public _lastFolderPath As String
    Public _lastStatus As String = ""
    Public _lastMessage As String = ""
End Module

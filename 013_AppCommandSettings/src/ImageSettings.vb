''' <summary>
''' The file dropped on the mask tray, after a shortcut is followed, and what it is.
''' </summary>
Module ImageSettings
    Public TargetFileName As String
    Public TargetIsDirectory As Boolean
    Public TargetIsImage As Boolean
End Module

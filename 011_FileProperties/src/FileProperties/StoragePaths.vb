' Holds program-wide values: the command-line text and file paths under the user's application
' data folder.
Namespace FileProperties
Module StoragePaths
    Public CommandLine As String = Command()
    Public AppDataFolder As String = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)

    ''' <summary>
    ''' Paths are joined with literal backslashes.
    ''' </summary>
    Public DragDropFolder As String = AppDataFolder + "\Galrero\DragDrop"

    Public TimerImagePath As String = DragDropFolder & "\Timer画像.png" '画像保存ファインル
    Public TimerSoundPath As String = DragDropFolder & "\Timer終了音.wav" '時間終了時に再生する音ファインル

End Module
End Namespace

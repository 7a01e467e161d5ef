Partial Public Class MainForm
    Inherits Form

    ''' <summary>
    ''' explorer.exe のパスを返す (AssignViewerKinds gives it kind 1). An empty string means none exists.
    ''' </summary>
    Function GetExplorerPath() As String
        For Each folder As String In {WindowsFolderPath, "C:\Windows"}
            If IO.File.Exists(folder & "\explorer.exe") Then Return folder & "\explorer.exe"
        Next
        Return ""
    End Function

    ''' <summary>
    ''' taskmgr.exe のパスを返す (AssignViewerKinds gives it kind 0). An empty string means none exists.
    ''' </summary>
    Function GetTaskManagerPath() As String
        If IO.File.Exists(SystemFolderPath & "\taskmgr.exe") Then Return SystemFolderPath & "\taskmgr.exe"
        Return ""
    End Function
End Class

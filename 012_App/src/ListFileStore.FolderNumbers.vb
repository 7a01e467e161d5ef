Partial Public Class ListFileStore

    ''' <summary>
    ''' The folder number of a folder name as SaveExeFiles writes it (CategoryNames), 0 when the
    ''' name is not listed.
    ''' </summary>
    Private Function FoldLenirNum(ByVal folderName As String) As Integer
        For i As Integer = 0 To AppState.SettingsInstance.CategoryNames.Length - 1
            If AppState.SettingsInstance.CategoryNames(i) = folderName Then Return i
        Next
        Return 0
    End Function

End Class

''' <summary>
''' Host bridge, not part of the program: the Windows folders that Mono on Linux gives as "".
''' A run names them with the Windows variable SystemRoot (else C:\Windows), as 009 does.
''' </summary>
Module HostBridge

    ''' <summary>The Windows folder; where Mono has none, the one under SystemRoot.</summary>
    Public Function WindowsFolder(ByVal kind As Environment.SpecialFolder) As String
        Dim value As String = Environment.GetFolderPath(kind)
        If value <> "" Then Return value
        If kind = Environment.SpecialFolder.System Then
            value = Environment.GetEnvironmentVariable("SystemRoot")
            Return If(value = "", "C:\Windows", value) & "\system32"
        End If
        Return value
    End Function

End Module

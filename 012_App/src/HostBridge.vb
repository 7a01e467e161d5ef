''' <summary>
''' Host bridge, not part of the program: the Windows folders that Mono on Linux gives as "".
''' A run names them with the Windows variable SystemRoot (else C:\Windows), as 009 does;
''' Favorites is the HOME's Favorites folder, as on Windows.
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
        If kind = Environment.SpecialFolder.Favorites Then
            ' Windows always has the user's Favorites folder; here it is made under the HOME.
            value = Environment.GetFolderPath(Environment.SpecialFolder.UserProfile) & "\Favorites"
            System.IO.Directory.CreateDirectory(value)
        End If
        Return value
    End Function

    ''' <summary>
    ''' The drive of a path's first two characters; a Windows drive letter, which Mono does not
    ''' know, is taken as the host's root drive.
    ''' </summary>
    Public Function GetDriveInfo(ByVal name As String) As System.IO.DriveInfo
        Try
            Return My.Computer.FileSystem.GetDriveInfo(name)
        Catch ex As ArgumentException
            Return New System.IO.DriveInfo("/")
        End Try
    End Function

End Module

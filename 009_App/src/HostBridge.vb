Imports System.IO

''' <summary>
''' Host bridge, not part of the program: the Windows folders, drive letters and USB sticks that
''' Mono on Linux does not have. Program Files, its x86 twin, System and Favorites come back empty
''' there, and no drive is removable. A run names them with settings: the Windows variables
''' ProgramFiles and SystemRoot, and COPY_USB_STICK, a folder that stands in for the USB stick
''' while it exists.
''' </summary>
Module HostBridge
    Public ReadOnly UsbStick As String = StickName(Environment.GetEnvironmentVariable("COPY_USB_STICK"))

    Private Function StickName(folder As String) As String
        If folder = "" OrElse folder.EndsWith("/") Then Return folder
        Return folder & "/"
    End Function

    ''' <summary>The Windows folder; where Mono has none, the Windows variable's value or its Windows default.</summary>
    Public Function WindowsFolder(kind As Environment.SpecialFolder) As String
        Dim value As String = Environment.GetFolderPath(kind)
        If value <> "" Then Return value
        Select Case kind
            Case Environment.SpecialFolder.ProgramFiles
                value = Environment.GetEnvironmentVariable("ProgramFiles")
                Return If(value = "", "C:\Program Files", value)
            Case Environment.SpecialFolder.ProgramFilesX86
                Return WindowsFolder(Environment.SpecialFolder.ProgramFiles) & " (x86)"
            Case Environment.SpecialFolder.System
                value = Environment.GetEnvironmentVariable("SystemRoot")
                Return If(value = "", "C:\Windows", value) & "\system32"
            Case Environment.SpecialFolder.Favorites
                Return Environment.GetFolderPath(Environment.SpecialFolder.UserProfile) & "\Favorites"
        End Select
        Return value
    End Function

    ''' <summary>
    ''' A path as the other-account check meets it on Windows, where My Documents lies inside the
    ''' profile folder. Here My Documents is the HOME itself, which is then given as the start of a
    ''' path in it (with its separator), so that the check finds it to be this user's own.
    ''' </summary>
    Public Function ProfilePath(path As String) As String
        Return If(path = Environment.GetFolderPath(Environment.SpecialFolder.Personal), path & "/", path)
    End Function

    ''' <summary>This host's drives, and the stand-in stick while its folder exists.</summary>
    Public Function GetDrives() As Object()
        Dim drives As New List(Of Object)(DriveInfo.GetDrives())
        If UsbStick <> "" AndAlso Directory.Exists(UsbStick) Then drives.Add(New StickDrive)
        Return drives.ToArray()
    End Function

    ''' <summary>
    ''' The stick is removable; the drive of Program Files, as the code cuts it from the path, is
    ''' fixed; any other name is asked of Mono, which knows no drive letters.
    ''' </summary>
    Public Function GetDriveType(name As String) As DriveType
        If name = UsbStick Then Return DriveType.Removable
        If name <> "" AndAlso WindowsFolder(Environment.SpecialFolder.ProgramFiles).StartsWith(name) Then Return DriveType.Fixed
        Try
            Return New DriveInfo(name).DriveType
        Catch ex As ArgumentException
            Return DriveType.Unknown
        End Try
    End Function

    Private Class StickDrive
        Public Overrides Function ToString() As String
            Return UsbStick
        End Function

        Public ReadOnly Property TotalSize As Long
            Get
                Return New DriveInfo(UsbStick).TotalSize
            End Get
        End Property

        Public ReadOnly Property TotalFreeSpace As Long
            Get
                Return New DriveInfo(UsbStick).TotalFreeSpace
            End Get
        End Property
    End Class
End Module

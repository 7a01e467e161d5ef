''' <summary>
''' The start self-test that every helper shows from its Load: when %AppData%\TestFile.Flag exists
''' (the start test 各EXE起動試験.exe made it), it shows this exe's file name, writes that name into the
''' flag and ends the program. Without the flag it closes unseen.
''' </summary>
Public Class NoticeDialog
    Dim app As String = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)
    Dim TestFile_Path As String = app & "\TestFile.Flag"
    Private Sub NoticeDialog_Load(sender As Object, e As EventArgs) Handles Me.Load
        If System.IO.File.Exists(TestFile_Path) = False Then
            Me.Close()
            Exit Sub
        End If
        Me.Opacity = 1
        Dim ExeName As String = System.IO.Path.GetFileName(Application.ExecutablePath)
        Me.Text = ExeName
        Me.Show()
        Application.DoEvents()
        My.Computer.Audio.PlaySystemSound(System.Media.SystemSounds.Asterisk)
        Threading.Thread.Sleep(2000)
        System.IO.File.WriteAllText(TestFile_Path, ExeName)
        My.Computer.Audio.PlaySystemSound(System.Media.SystemSounds.Asterisk)
        Me.Close()
        End
    End Sub
End Class

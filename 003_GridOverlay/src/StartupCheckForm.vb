''' <summary>
''' On load, checks for TestFile.Flag in the roaming application data folder and closes at once if
''' it is missing. If the file exists, the form shows itself titled with the executable's file name,
''' plays an asterisk sound, waits two seconds, writes that name into the file, sounds again and
''' ends the program. Two private helpers create the file with fixed text only when it is missing,
''' or delete it only when it exists.
''' </summary>
Public Class StartupCheckForm
    Dim AppData As String = System.Environment.GetFolderPath(System.Environment.SpecialFolder.ApplicationData)
    Dim file As String = AppData & "\TestFile.Flag"
    Private Sub Form動作確認_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Not System.IO.File.Exists(file) = True Then
            Me.Close()
            Exit Sub
        End If
        Me.Opacity = 1
        Dim name As String = System.IO.Path.GetFileName(Application.ExecutablePath)
        Me.Text = name
        Me.Show()
        System.Windows.Forms.Application.DoEvents()
        My.Computer.Audio.PlaySystemSound(System.Media.SystemSounds.Asterisk)
        System.Threading.Thread.Sleep(2000)
        System.IO.File.WriteAllText(file, name)
        My.Computer.Audio.PlaySystemSound(System.Media.SystemSounds.Asterisk)
        Me.Close()
        End
    End Sub
    Private Sub 起動確認()
        If System.IO.File.Exists(file) = True Then Exit Sub
        Dim MyText As String = "試験"
        System.IO.File.WriteAllText(file, MyText)
    End Sub
    Private Sub 起動確認解除()
        If System.IO.File.Exists(file) = False Then Exit Sub
        System.IO.File.Delete(file)
    End Sub
End Class

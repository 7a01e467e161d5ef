' When TestFile.Flag exists in the roaming application-data folder, the form shows itself titled
' with the executable name, beeps, waits two seconds, writes that name into the file, beeps again
' and ends the process; otherwise it closes at once. Two helpers create or delete the same file.
Namespace Startup
Public Class StartupForm
    Dim strLocalfolder As String = System.Environment.GetFolderPath(System.Environment.SpecialFolder.ApplicationData)
    Dim strFilename As String = strLocalfolder & "\TestFile.Flag"
    Public Sub New()
        InitializeComponent()    'Form １つなので　最初にセット
    End Sub

    Private Sub Form動作確認各EXE用_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If IO.File.Exists(strFilename) = False Then Me.Close() : Exit Sub

        Me.Opacity = 1
        Dim strNmaeOnry As String = IO.Path.GetFileName(Application.ExecutablePath)
        Me.Text = strNmaeOnry
        Me.Show()  '確実に　表示します。
        ' DoEvents lets the window paint before Sleep blocks the UI thread.
        System.Windows.Forms.Application.DoEvents()

        My.Computer.Audio.PlaySystemSound(System.Media.SystemSounds.Asterisk)

        Threading.Thread.Sleep(2000)

        System.IO.File.WriteAllText(strFilename, strNmaeOnry)
        My.Computer.Audio.PlaySystemSound(System.Media.SystemSounds.Asterisk)
        Me.Close()
        End

    End Sub

    Private Sub 作成()
        ' Writes the file only when it is absent, so existing contents survive.
        If IO.File.Exists(strFilename) = False Then
            Dim strVvv As String
            strVvv = "試験"
            System.IO.File.WriteAllText(strFilename, strVvv)
        End If
    End Sub

    Private Sub キャンセル()
        If IO.File.Exists(strFilename) Then
            'あるはずがないフォルダ名を　指定した場合に例外が発生する
            IO.File.Delete(strFilename)
        End If

    End Sub
End Class
End Namespace

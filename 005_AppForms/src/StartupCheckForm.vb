''' <summary>
''' Runs as a startup check. When a flag file exists in the user's application-data folder, it shows
''' the executable name and waits two seconds between two asterisk sounds. It then writes that name
''' into the flag file and ends the process. Otherwise it closes at once and lets the caller
''' continue.
''' </summary>
Public Class StartupCheckForm

    Dim AppDataPath As String = System.Environment.GetFolderPath(System.Environment.SpecialFolder.ApplicationData)

    Dim FlagFilePath As String = AppDataPath & "\TestFile.Flag"   '動作確認用フラグファイル

    Private Sub StartupCheckForm_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load

        'フラグファイルが無い時は何もせずに閉じる
        If Not System.IO.File.Exists(FlagFilePath) Then
            Me.Close()
            Exit Sub
        End If

        Me.Opacity = 1

        Dim ExeName As String = System.IO.Path.GetFileName(Application.ExecutablePath)
        Me.Text = ExeName
        Me.Show()
        ' Lets the window paint before the blocking sleep.
        Application.DoEvents()

        My.Computer.Audio.PlaySystemSound(System.Media.SystemSounds.Asterisk)

        Threading.Thread.Sleep(2000)

        '起動したEXE名をフラグファイルに書き込む
        System.IO.File.WriteAllText(FlagFilePath, ExeName)

        My.Computer.Audio.PlaySystemSound(System.Media.SystemSounds.Asterisk)

        Me.Close()

        End     'ｱﾌﾟﾘｹｰｼｮﾝ終了

    End Sub

    Private Sub CreateFlagFile()
        'フラグファイル作成
        If Not System.IO.File.Exists(FlagFilePath) Then
            Dim Contents As String = "試験"
            System.IO.File.WriteAllText(FlagFilePath, Contents)
        End If
    End Sub

    Private Sub DeleteFlagFile()
        'フラグファイル削除
        If System.IO.File.Exists(FlagFilePath) Then
            System.IO.File.Delete(FlagFilePath)
        End If
    End Sub
End Class

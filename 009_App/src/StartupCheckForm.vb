' On load, the form checks for a flag file in the roaming application-data folder and closes at
' once when it is absent. Otherwise it shows itself titled with the executable name, waits two
' seconds, writes that name into the flag file and ends the process.
Imports System.IO
Public Class StartupCheckForm
    Private appDataPath As String = System.Environment.GetFolderPath( _
    System.Environment.SpecialFolder.ApplicationData)
    Private flagPath As String = appDataPath + "\TestFile.Flag"
    Private Sub StartupCheckForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'フラグがないなら終了
        If Not File.Exists(flagPath) Then
            'もうボタンを押していない！
            Me.Close()
            Return
        Else
            '最大透過
            Me.Opacity = 1.0R
        End If

        Dim exeName As String = System.IO.Path.GetFileName(System.Windows.Forms.Application.ExecutablePath)
        'フォームのテキスト欄に表示するテキスト
        Me.Text = exeName
        '表示
        Me.Show()
        'フォームが表示されるまで待つ
        System.Windows.Forms.Application.DoEvents()
        'ここまで来たら、デバッグ用実行の可能性が高い
        My.Computer.Audio.PlaySystemSound(System.Media.SystemSounds.Asterisk)
        ' This blocks the UI thread for two seconds, so the form stays visible but does not
        ' respond between the two sounds.
        System.Threading.Thread.Sleep(2000)
        'デバッグ用こっそり起動テスト実働成功
        File.WriteAllText(flagPath, exeName)
        My.Computer.Audio.PlaySystemSound(System.Media.SystemSounds.Asterisk)
        ' Close alone would hand control back to the caller; the End statement that follows stops
        ' the whole application at once.
        Me.Close()
        End
    End Sub
    Private Sub CreateFlag()
        If Not File.Exists(flagPath) Then
            Dim flagText As String = "試験"
            '作成
            File.WriteAllText(flagPath, flagText)
        End If
    End Sub
    Private Sub DeleteFlag()
        If File.Exists(flagPath) Then
            File.Delete(flagPath)
        End If
    End Sub
End Class

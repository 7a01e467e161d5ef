' Serves as a launch check for each executable. On load, if the flag file exists in the
' ApplicationData folder, the form shows the executable's name as its title, plays a sound, waits
' two seconds, overwrites the flag file with that name, plays the sound again and ends the
' process. If there is no flag file, the form closes at once.
Imports System.IO
Imports System.Media

Public Class StartupCheckForm
    Dim appDataPath As String = System.Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)
    Dim flagFilePath As String = appDataPath + "\" + "TestFile.Flag"

    Public Sub New()
        MyBase.New()

        'この呼び出しは Windows フォーム デザイナで必要です。
        InitializeComponent()
    End Sub

    Private Sub Form起動動作確認各EXE用_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        '確認用ファイルがない場合は何もせずに閉じる
        If Not File.Exists(flagFilePath) Then
            Me.Close()
            Exit Sub
        End If

        '現実行ファイル名を表示し、２秒ディレイ後に確認用ファイルへ書き込んで終了
        Me.Opacity = 1
        Dim exeName As String = Path.GetFileName(Application.ExecutablePath)
        Me.Text = exeName
        Me.Show()
        ' DoEvents lets the form paint before Sleep blocks the UI thread for two seconds.
        Application.DoEvents()
        My.Computer.Audio.PlaySystemSound(SystemSounds.Asterisk)
        System.Threading.Thread.Sleep(2000)
        System.IO.File.WriteAllText(flagFilePath, exeName)
        My.Computer.Audio.PlaySystemSound(SystemSounds.Asterisk)

        Me.Close()
        End

    End Sub

    '単純動作確認のためのファイルがあるかないか関連ルーチン
    Private Sub ファイル作成()
        Dim moji As String
        If Not File.Exists(flagFilePath) Then
            moji = "試験"
            System.IO.File.WriteAllText(flagFilePath, moji)
        End If

    End Sub
    Private Sub ファイル削除()
        'ファイル削除
        If File.Exists(flagFilePath) Then
            File.Delete(flagFilePath)
        End If
    End Sub

End Class

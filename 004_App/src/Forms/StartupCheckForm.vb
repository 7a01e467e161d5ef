' Runs a startup check driven by a flag file in the user's ApplicationData folder. On load, if the
' flag file is absent the form just closes. If it is present, the form shows itself titled with
' the executable name, beeps, waits two seconds, overwrites the flag with that name, beeps again
' and ends the process. ファイル書込 and ファイル削除 create or remove the flag.
Imports System.IO
Imports System.Media
Imports System.Threading

Namespace Forms
Public Class StartupCheckForm

    Private appDataPath As String = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)
    '正規「ApplicationData」
    Private TestFile_Path As String = appDataPath & "\TestFile.Flag"

    Private Sub 起動後実行() Handles MyBase.Load
        '何も出力されていない場合、何もしない
        If Not File.Exists(TestFile_Path) Then
            Me.Close()
        Else
            '正常動作確認

            '完全表示にする
            Me.Opacity = 1

            'メッセージ表示
            Dim exeName As String = Path.GetFileName(Application.ExecutablePath)
            Me.Text = exeName
            Me.Show()

            ' DoEvents lets the form paint before Sleep blocks the UI thread.
            Application.DoEvents()

            '音鳴らす
            My.Computer.Audio.PlaySystemSound(SystemSounds.Asterisk)
            Thread.Sleep(2000)

            '正常起動を通知
            File.WriteAllText(TestFile_Path, exeName)

            'もう一度音鳴らす
            My.Computer.Audio.PlaySystemSound(SystemSounds.Asterisk)

            'メッセージ非表示
            Me.Close()
            End
        End If
    End Sub


    Private Sub ファイル書込()
        If Not File.Exists(TestFile_Path) Then
            Dim message As String = "試験"
            File.WriteAllText(TestFile_Path, message)
        End If
    End Sub

    Private Sub ファイル削除()
        If File.Exists(TestFile_Path) Then
            File.Delete(TestFile_Path)
        End If
    End Sub
End Class
End Namespace

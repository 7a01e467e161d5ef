' Shows a brief notice only when a flag file exists in the user's roaming application data folder,
' then ends the whole application. With no file, the form closes at once.
Imports System.IO

Namespace DetailViewState
Public Class StartupCheckForm

    Dim _appDataFolder As String
    Dim _flagFilePath As String

    '************************************************
    '   動作確認
    '************************************************
    Public Sub New()

        _appDataFolder = System.Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)
        _flagFilePath = _appDataFolder & "\" & "TestFile.Flag"

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        '
        InitializeComponent()

    End Sub

    Private Sub CreateFlagFile()

        If File.Exists(_flagFilePath) = False Then
            Dim w1 As String = "試験"
            File.WriteAllText(_flagFilePath, w1)
        End If

    End Sub

    Private Sub DeleteFlagFile()
        If File.Exists(_flagFilePath) = True Then
            File.Delete(_flagFilePath)
        End If
    End Sub
    Private Sub StartupCheckForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) _
             Handles MyBase.Load

        ' When the file exists, the form shows itself titled with the executable's file name and
        ' waits two seconds between two asterisk sounds. It then overwrites the file's text with
        ' that name, and End stops the process.
        If File.Exists(_flagFilePath) = False Then
            Me.Close()
        Else
            Me.Opacity = 1                                  '透明度
            Dim w As String = Path.GetFileName(System.Windows.Forms.Application.ExecutablePath)
            Me.Text = w
            Me.Show()
            ' DoEvents lets the form paint before the blocking sleep.
            Application.DoEvents()

            My.Computer.Audio.PlaySystemSound(System.Media.SystemSounds.Asterisk)
            System.Threading.Thread.Sleep(2000) '=======================================2秒間停止
            File.WriteAllText(_flagFilePath, w)
            My.Computer.Audio.PlaySystemSound(System.Media.SystemSounds.Asterisk)
            Me.Close()
            End
        End If


    End Sub

End Class
End Namespace

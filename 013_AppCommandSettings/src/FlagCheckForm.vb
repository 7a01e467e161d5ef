''' <summary>
''' On load, the form closes at once unless a flag file exists in the user's roaming
''' application-data folder. If the file exists, the form shows itself titled with the running
''' executable's file name, plays a sound and waits three seconds. It then overwrites the flag file
''' with that name, sounds again and ends the whole application with End. TestFileOK creates the
''' flag with fixed text only when it is missing, and TestFileReady deletes it.
''' </summary>
Public Class FlagCheckForm
    Dim RootFolder As String = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)
    Dim FlagFileName As String = RootFolder & "\" & "TestFile.Flag"
    Public Sub New()

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        Call InitializeComponent()
        ' InitializeComponent() 呼び出しの後で初期化を追加します。

    End Sub
    Private Sub 初期Form外観(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        If System.IO.File.Exists(FlagFileName) = False Then
            Me.Close()
            Return
        End If
        Me.Opacity = 1
        Dim BootExe名 As String = System.IO.Path.GetFileName(System.Windows.Forms.Application.ExecutablePath)
        Me.Text = BootExe名
        Me.Show()
        ' DoEvents lets the form paint before Sleep blocks the UI thread for three seconds.
        System.Windows.Forms.Application.DoEvents()
        My.Computer.Audio.PlaySystemSound(System.Media.SystemSounds.Asterisk)
        System.Threading.Thread.Sleep(3000)
        System.IO.File.WriteAllText(FlagFileName, BootExe名)
        My.Computer.Audio.PlaySystemSound(System.Media.SystemSounds.Asterisk)
        Me.Close()
        End


    End Sub
    Private Sub TestFileOK()

        If System.IO.File.Exists(FlagFileName) = False Then
            Dim 試験 As String = "試験"
            System.IO.File.WriteAllText(FlagFileName, 試験)
        End If
    End Sub
    Private Sub TestFileReady()

        If System.IO.File.Exists(FlagFileName) Then
            System.IO.File.Delete(FlagFileName)
        End If

    End Sub
End Class

Namespace FileProperties
''' <summary>
''' The start self-test that ClockForm_Load shows modally, as every helper of the suite has one:
''' when %AppData%\TestFile.Flag exists it shows this exe's file name, writes that name into the
''' flag and ends the program; otherwise it closes at once and the timer goes on.
''' </summary>
Public Class MiniClockForm
    Inherits System.Windows.Forms.Form

    Dim FlagFilePath As String = StoragePaths.AppDataFolder & "\TestFile.Flag"   '動作確認用フラグファイル

    Public Sub New()
        Me.ClientSize = New Size(284, 70)
        Me.ControlBox = False
        Me.Opacity = 0.01R
        Me.ShowInTaskbar = False
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.Text = "Form動作確認"
        Me.TopMost = True
    End Sub

    Private Sub MiniClockForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        If Not System.IO.File.Exists(FlagFilePath) Then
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

        '起動したEXE名をフラグファイルに書き込む
        System.IO.File.WriteAllText(FlagFilePath, ExeName)
        Me.Close()
        End
    End Sub
End Class
End Namespace

''' <summary>
''' A three-button prompt that picks Cancel by itself when its countdown runs out. Callers set the
''' public text fields and TimeoutSeconds before the form loads, because Load copies them onto the
''' buttons, message label and title, then starts a one-second timer. Each button, or the timer at
''' expiry, stores a MsgBoxResult in Result and closes the form. The closed handler turns the timer
''' off so that no tick runs after closing.
''' </summary>
Public Class ChoiceMessageBox

    Dim _openedAt As Date
    Public YesText As String = "はい1", NoText As String = "いいえ2", CancelText As String = "キャンセル3", Caption As String = "タイトル", ChoiceSummary As String = "はい/いいえ/キャンセル"

    Public Result As Microsoft.VisualBasic.MsgBoxResult
    Public TimeoutSeconds As Integer = 60

    Private Function FormMyMsgBox_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) As Microsoft.VisualBasic.MsgBoxResult Handles Me.FormClosed
        CountdownTimer.Enabled = False
        Exit Function
    End Function

    Private Sub FormMyMsgBox_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        _openedAt = Now
        ButtonYes.Text = YesText
        ButtonNo.Text = NoText
        ButtonCancel.Text = CancelText
        MessageLabel.Text = ChoiceSummary
        Me.Text = Caption
        CountdownTimer.Interval = 1000
        CountdownTimer.Enabled = True
        Me.TopMost = True


    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonYes.Click
        Result = MsgBoxResult.Yes
        Me.Close()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonNo.Click
        Result = MsgBoxResult.No
        Me.Close()
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonCancel.Click
        Result = MsgBoxResult.Cancel
        Me.Close()
    End Sub

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CountdownTimer.Tick
        ' Static keeps the count per form instance and reads TimeoutSeconds only on the first
        ' tick. With 60, ticks 1 to 60 count down to 0, and the 61st reaches -1 and cancels.
        Static secondsLeft As Integer = TimeoutSeconds
        secondsLeft = secondsLeft - 1
        If secondsLeft < 0 Then
            Result = MsgBoxResult.Cancel
            Me.Close()
        End If
        ' With the default of 60, beeping and the countdown in the title start on the 50th tick,
        ' when 10 seconds are left.
        If secondsLeft <= 10 Then
            My.Computer.Audio.PlaySystemSound(System.Media.SystemSounds.Beep)
            Me.Text = Caption & vbCrLf & "  あと " & secondsLeft & " 秒で「" & CancelText & "」"
        End If

    End Sub


End Class

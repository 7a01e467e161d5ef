''' <summary>
''' Shows a short-lived notice centered in the screen work area, shifted by AppState.RepeatCount so
''' that notices opened one after another cascade instead of overlapping. Load scales the layout and
''' font, places the form, enlarges it for long messages, then adds shift_step to RepeatCount.
''' FormClosing subtracts it again. The form closes on its timer or, once AppState.IsLoadComplete is
''' set, when the mouse enters or moves over it.
''' </summary>
Public Class RunNoticeForm
    ''' <summary>
    ''' Pixels of offset per stacked notice, and the unit in which RepeatCount grows.
    ''' </summary>
    Private shift_step As Integer = 24
    Private triming_flag As Boolean = False
    Private trim_rate As Single = 1.0!
    Private font_rate As Single = 1.0!
    Public Sub New()
        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()
        ' InitializeComponent() 呼び出しの後で初期化を追加します。

    End Sub

    Private Sub Form通知_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        AppState.RepeatCount -= shift_step
    End Sub

    Private Sub Form通知_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Falls back to a font scale of 1 when the main form's FontRate cannot be read.
        Try
            font_rate = AppState.MainFormInstance.FontRate
        Catch ex As Exception
            font_rate = 1.0!
        End Try
        class_trim()
        Dim hoffset As Integer = AppState.RepeatCount
        Dim voffset As Integer = AppState.RepeatCount
        ' The vertical offset wraps back by 72 px at most twice; the horizontal offset never
        ' wraps. RepeatCount 96 gives voffset 24 and hoffset 96, so the cascade keeps stepping
        ' right while restarting its downward run.
        If voffset >= shift_step * 3 Then
            voffset -= shift_step * 3
        End If
        If voffset >= shift_step * 3 Then
            voffset -= shift_step * 3
        End If
        Me.Location = New Point(CInt(AppState.WorkAreaLeft + AppState.WorkAreaWidth / 2 - Me.Width / 2 + hoffset), CInt(AppState.WorkAreaTop + AppState.WorkAreaHeight / 2 - Me.Height / 2 + voffset))
        class_dotdotdot()
        AppState.RepeatCount += shift_step
        ' Uses the count after the increment: the first notice gets 24/24 × 500 = 500 ms added,
        ' the second 1000 ms, so later notices stay open longer.
        CloseTimer.Interval += AppState.RepeatCount / shift_step * 500
        MessageLabel.Refresh()
        Me.TopMost = True
        Me.Refresh()
    End Sub
    Private Sub class_dotdotdot()
        Dim s As String = MessageLabel.Text
        Dim r As Integer = 0
        For i As Integer = 1 To Len(s)
            Dim t As String = Mid(s, i, 1)
            If t = vbCr Then
                r += 1
            End If
        Next
        ' With four or more carriage returns, the form and MessageLabel grow by (r − 2) line
        ' heights measured from one full-width character in the same font. For example, r = 5 adds
        ' three lines. DetailLabel is hidden to make room.
        If r >= 4 Then
            Dim d As Font = New Font(Control.DefaultFont.Name, 9 * font_rate * trim_rate)
            Dim bmp As New Bitmap(100, 100)
            Dim g As Graphics = Graphics.FromImage(bmp)
            Dim stringSize As SizeF
            stringSize = g.MeasureString("あ", d)
            g.Dispose()
            bmp.Dispose()
            d.Dispose()
            Me.Height += Int(stringSize.Height * (r - 2))
            MessageLabel.Height += Int(stringSize.Height * (r - 2))
            DetailLabel.Visible = False
        End If
    End Sub

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CloseTimer.Tick
        Me.Close()
    End Sub
    Private Sub class_trim()
        ' triming_flag blocks re-entry while resizing; every size is the designer value times
        ' trim_rate.
        If triming_flag Then
            Exit Sub
        End If
        triming_flag = True
        Me.ClientSize = New System.Drawing.Size(CInt(344.0! * trim_rate), CInt(67.0! * trim_rate))
        Dim font_f As Font = New Font(Control.DefaultFont.Name, 9 * font_rate * trim_rate)
        MessageLabel.Location = New System.Drawing.Point(CInt(16.0! * trim_rate), CInt(8.0! * trim_rate))
        MessageLabel.Size = New System.Drawing.Size(CInt(312.0! * trim_rate), CInt(56.0! * trim_rate))
        MessageLabel.Font = font_f
        DetailLabel.Location = New System.Drawing.Point(CInt(16.0! * trim_rate), CInt(88.0! * trim_rate))
        DetailLabel.Size = New System.Drawing.Size(CInt(312.0! * trim_rate), CInt(16.0! * trim_rate))
        DetailLabel.Font = font_f
        triming_flag = False
    End Sub

    Private Sub Form通知_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDown, MessageLabel.MouseDown, DetailLabel.MouseDown
        Me.Focus()
    End Sub

    Private Sub Form通知_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.MouseEnter
        ' Closing on mouse contact stays disabled until loading is complete.
        If AppState.IsLoadComplete = False Then
            Exit Sub
        End If
        Me.Close()
    End Sub
    Private Sub Form通知_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove, MessageLabel.MouseMove, DetailLabel.MouseMove
        If AppState.IsLoadComplete = False Then
            Exit Sub
        End If
        Me.Close()
    End Sub
End Class

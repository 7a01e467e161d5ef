' Builds and previews command lines for several helper programs, launches the simple timer, and
' keeps a list of launched program/file/option combinations that is written to a data file on
' exit. Control changes on the short-video and simple-timer tabs copy control values into the
' shared _videoSettings and _simpleSettings objects and then redraw the command display. Launching
' fills SentFile and SentOptions, which RecordCommand later reads, checks against _commandRecords,
' appends and then clears. Each record is also appended to TextBox記録 as a four-line block, and
' ToggleRecordCheckMark relies on that layout to find a block's first character.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.IO
Imports System.Text

Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

    '短時音楽

    '短時動画

    '簡易タイマー


    Private Sub UpdateShortVideoSettings()
        Dim str As String = ""

        ' Re-reads every short-video control into _videoSettings on each call, so any handler can
        ' call it after changing a single control.
        _videoSettings.SizePercent = Convert.ToInt32(NumericUpDown短時動画_大きさ.Value)
        _videoSettings.Opacity = Convert.ToInt32(NumericUpDown短時動画_透明度.Value)
        _videoSettings.PlaySeconds = Convert.ToInt32(NumericUpDown短時動画_再生秒.Value)
        _videoSettings.IsCoarse = CheckBox短時動画_粗く.Checked
        _videoSettings.IsOriginalSize = CheckBox短時動画_元型サイズ.Checked
        _videoSettings.IsMuted = CheckBox短時動画_ミュート.Checked
        _videoSettings.IsWholeScreen = CheckBox短時動画_全体.Checked
        _videoSettings.StartSeconds = Convert.ToInt32(NumericUpDown短時動画_開始秒.Value)

        Dim tempX As Int32
        Dim tempY As Int32

        ' Converts the preview-pixel position into a percentage of the preview size. For example,
        ' x 94 on a 200-pixel-wide preview gives 47.
        tempX = CInt((Me._positionX / PictureBox短時動画位置.Width) * 100)
        tempY = CInt((Me._positionY / PictureBox短時動画位置.Height) * 100)

        ' Coarse mode snaps both percentages down to a multiple of 5 and moves the pixel position
        ' to match, so the drawn box lands where the stored value says. For example, 47 becomes
        ' 45, and on a 200-pixel width the pixel x becomes 90.
        If _videoSettings.IsCoarse Then
            tempX = Int(tempX / 5) * 5
            tempY = Int(tempY / 5) * 5
            Me._positionX = (tempX * PictureBox短時動画位置.Width) / 100
            Me._positionY = (tempY * PictureBox短時動画位置.Height) / 100
        End If

        _videoSettings.PositionX = tempX
        _videoSettings.PositionY = tempY
        Label短時動画_座標.Text = "位置(" & _videoSettings.PositionX & "," & _videoSettings.PositionY & ")"
        ' The end time is the start (StartSeconds) plus the length (PlaySeconds). For example, StartSeconds 90 with
        ' PlaySeconds 15 shows the range 90 to 105 through FormatSeconds.
        Label動画秒.Text = "始 " & FormatSeconds(_videoSettings.StartSeconds) & " ～ 終 " & FormatSeconds(_videoSettings.StartSeconds + _videoSettings.PlaySeconds)
        ' Repaints the preview so the box follows the new position and size at once.
        PictureBox短時動画位置.Refresh()

    End Sub

    ''' <summary>
    ''' Runs on mouse leave rather than on every keystroke, so line breaks typed or pasted into the
    ''' option text are removed only after the edit is finished.
    ''' </summary>
    Private Sub StripVideoTextNewlines(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox短時動画Option.MouseLeave
        Dim inp As String
        Dim outp As String

        ' Only text that was changed by the user since the last pass is rebuilt. Untouched text is
        ' left alone.
        If _videoTextEdited = True Then
            inp = TextBox短時動画Option.Text
            outp = ""
            Dim i As Int32
            Dim ch As String
            For i = 1 To Len(inp)
                ch = Mid(inp, i, 1)
                If ch = vbCr Or ch = vbLf Then Continue For
                outp = outp & ch
            Next
            ' Assigning the stripped text raises TextChanged again, which sets _videoTextEdited
            ' back to True. The reset on the next statement has to come after this assignment.
            TextBox短時動画Option.Text = outp
        End If
        _videoTextEdited = False
    End Sub
    Private Sub OnVideoTextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox短時動画Option.TextChanged
        ' The comparison keeps the handler from acting when the text already matches the stored
        ' option, such as when the text is set to the same value.
        If _videoSettings.OptionText <> TextBox短時動画Option.Text Then
            _videoSettings.OptionText = TextBox短時動画Option.Text
            ShowShortVideoCommand("Text書換から")
            _videoTextEdited = True
        End If
    End Sub


    ''' <summary>
    ''' Each of these option handlers rebuilds all settings from the controls and then refreshes the
    ''' shown command, whichever control raised the event.
    ''' </summary>
    Private Sub OnVideoOptionChanged1(ByVal sender As Object, ByVal e As System.EventArgs) Handles NumericUpDown短時動画_開始秒.ValueChanged
        UpdateShortVideoSettings()
        ShowShortVideoCommand()
    End Sub
    Private Sub OnVideoOptionChanged2(ByVal sender As Object, ByVal e As System.EventArgs) Handles NumericUpDown短時動画_再生秒.ValueChanged
        UpdateShortVideoSettings()
        ShowShortVideoCommand()
    End Sub
    Private Sub OnVideoOptionChanged3(ByVal sender As Object, ByVal e As System.EventArgs) Handles NumericUpDown短時動画_透明度.ValueChanged
        UpdateShortVideoSettings()
        ShowShortVideoCommand()
    End Sub
    Private Sub OnVideoOptionChanged4(ByVal sender As Object, ByVal e As System.EventArgs) Handles NumericUpDown短時動画_大きさ.ValueChanged
        UpdateShortVideoSettings()
        ShowShortVideoCommand()
    End Sub
    Private Sub OnVideoOptionChanged5(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox短時動画_ミュート.CheckedChanged
        UpdateShortVideoSettings()
        ShowShortVideoCommand()
    End Sub
    Private Sub OnVideoOptionChanged6(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox短時動画_全体.CheckedChanged
        UpdateShortVideoSettings()
        ShowShortVideoCommand()
    End Sub
    Private Sub OnVideoOptionChanged7(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox短時動画_元型サイズ.CheckedChanged
        UpdateShortVideoSettings()
        ShowShortVideoCommand()
    End Sub
    Private Sub OnVideoOptionChanged8(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox短時動画_コマンドなし.CheckedChanged
        UpdateShortVideoSettings()
        ShowShortVideoCommand()
    End Sub
    Private Sub OnVideoOptionChanged9(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox短時動画_ファイルなし.CheckedChanged
        UpdateShortVideoSettings()
        ShowShortVideoCommand()
    End Sub
    Private Sub OnVideoOptionChanged10(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox短時動画_粗く.CheckedChanged
        UpdateShortVideoSettings()
        ShowShortVideoCommand()
    End Sub

    ''' <summary>
    ''' Hides the crosshair once the pointer leaves, so a stale crosshair is not left drawn at the
    ''' last mouse point.
    ''' </summary>
    Private Sub OnPreviewMouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox短時動画位置.MouseLeave
        _crosshairHidden = True
        PictureBox短時動画位置.Refresh()
    End Sub
    Private Sub OnPreviewMouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox短時動画位置.MouseMove
        _crosshairHidden = False

        Dim ptx As Int32 = e.X
        Dim pty As Int32 = e.Y
        ' The mouse point is clamped to 0 through Width and 0 through Height, so dragging past the
        ' edge pins the crosshair and the box centre to the border.
        _mouseX = e.X
        _mouseY = e.Y

        If _mouseX < 0 Then _mouseX = 0
        If _mouseX > PictureBox短時動画位置.Width Then _mouseX = PictureBox短時動画位置.Width
        If _mouseY < 0 Then _mouseY = 0
        If _mouseY > PictureBox短時動画位置.Height Then _mouseY = PictureBox短時動画位置.Height
        ' Plain movement only moves the crosshair. Only a left-button drag moves the stored
        ' position and recomputes the settings.
        If e.Button = Windows.Forms.MouseButtons.None Then
        ElseIf e.Button = Windows.Forms.MouseButtons.Left Then
            _positionX = _mouseX
            _positionY = _mouseY
            Call UpdateShortVideoSettings()
            Call ShowShortVideoCommand()
        End If

        PictureBox短時動画位置.Refresh()
    End Sub
    Private Sub OnPreviewMouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox短時動画位置.MouseUp

    End Sub
    ''' <summary>
    ''' Painting order matters. The taskbar is drawn gray first, then the box with its diagonals,
    ''' and then, unless the whole-screen box is checked, the taskbar is drawn again in light gray
    ''' so it covers the box.
    ''' </summary>
    Private Sub DrawPreview(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PictureBox短時動画位置.Paint
        Call DrawTaskbar(e, Color.Gray)
        Dim w As Int32
        ' Half-extent of the box from SizePercent. For example, SizePercent 50 on a
        ' 300-pixel width gives w=75, so the box spans 150 pixels, half the width.
        w = CInt(PictureBox短時動画位置.Width * (_videoSettings.SizePercent / 200))
        Dim h As Int32
        h = CInt(PictureBox短時動画位置.Height * (_videoSettings.SizePercent / 200))
        e.Graphics.FillRectangle( _
                  System.Drawing.Brushes.DarkBlue, _
                  _positionX - w, _positionY - h, _
                  w * 2, h * 2 _
        )
        ' The two diagonals from corner to corner mark the box as the video area.
        e.Graphics.DrawRectangle(Pens.White, _positionX - w, _positionY - h, w * 2, h * 2)
        e.Graphics.DrawLine(Pens.White, _positionX - w, _positionY - h, _positionX + w, _positionY + h)
        e.Graphics.DrawLine(Pens.White, _positionX + w, _positionY - h, _positionX - w, _positionY + h)
        If CheckBox短時動画_全体.Checked = False Then Call DrawTaskbar(e, Color.LightGray)
        ' Widens the half-extents by 5 so the outer frame sits 5 pixels outside the filled box on
        ' every side.
        w += 5
        h += 5
        e.Graphics.DrawRectangle(Pens.White, _positionX - w, _positionY - h, w * 2, h * 2)
        ' The crosshair lines run the full width and height through the clamped mouse point.
        If _crosshairHidden = True Then Exit Sub
        e.Graphics.DrawLine(Pens.White, 0, _mouseY, PictureBox短時動画位置.Width, _mouseY)
        e.Graphics.DrawLine(Pens.White, _mouseX, 0, _mouseX, PictureBox短時動画位置.Height)
    End Sub

    ''' <summary>
    ''' With Option Strict Off, paintArgs is late-bound, so .Graphics is resolved at run time and
    ''' callers must pass PaintEventArgs.
    ''' </summary>
    Private Sub DrawTaskbar(ByVal paintArgs As Object, ByVal fillColor As Object)

        ' The taskbar strip starts at nine tenths of the preview height. For example, a height of
        ' 100 puts it at y 90.
        Dim hy As Int32 = CInt(PictureBox短時動画位置.Height / 10 * 9)
        Using fillBrush As New System.Drawing.SolidBrush(fillColor)
            paintArgs.Graphics.FillRectangle(fillBrush, 0, hy, PictureBox短時動画位置.Width, hy + 10)
        End Using

        Dim ix As Int32
        Dim iy As Int32
        Dim ht As Int32

        ht = 6

        ' Draws seven divider lines at iy times Width/6 for iy 0 to 6, so the first line is on the
        ' left edge and the last is on the right edge.
        For iy = 0 To ht
            ix = CInt(PictureBox短時動画位置.Width / ht * iy)
            paintArgs.Graphics.DrawLine(Pens.White, ix, hy, ix, hy + 10)
        Next

        paintArgs.graphics.drawrectangle(Pens.White, 0, hy, PictureBox短時動画位置.Width, hy + 10)

    End Sub

    ''' <summary>
    ''' Builds the simple-timer command line from the dropped file and the option text, starts the
    ''' program at _simpleTimerPath, and then enables its record button.
    ''' </summary>
    Private Sub LaunchSimpleTimer(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button簡易タイマー実行.Click
        _requestedProgram = 0
        ' SentFile and SentOptions are cleared first so they hold only what this launch sends, and
        ' RecordCommand later stores them.
        _simpleSettings.SentFile = ""
        _simpleSettings.SentOptions = ""

        Dim dqt, sFile, sParam As String
        dqt = """"
        sFile = Label挿入File名.Text
        ' The file label's placeholder texts count as no file. A real path is stored unquoted in
        ' SentFile but wrapped in double quotes for the command line, so paths with spaces stay as
        ' one argument.
        If sFile = "" Or sFile = "なし" Or sFile = "Fileなし" Or sFile = "ファイルなし" Then
            sFile = ""
        Else
            _simpleSettings.SentFile = sFile
            sFile = dqt & sFile & dqt
        End If
        sParam = _simpleSettings.OptionText
        If sParam = "" Or sParam = "なし" Then
            sParam = ""
        Else
            ' Puts a leading space before the options, so that with file a.wav and options /x the
            ' argument string becomes "a.wav" /x.
            sParam = " " & sParam
        End If
        _simpleSettings.SentOptions = sParam
        ' These check boxes drop the options or the file from the launch. SentFile and SentOptions are
        ' cleared with them so a later record matches what was actually started.
        If CheckBox簡易タイマー_コマンドなし.Checked = True Then
            sParam = ""
            _simpleSettings.SentOptions = ""
        End If
        If CheckBox簡易タイマー_ファイルなし.Checked = True Then
            sFile = ""
            _simpleSettings.SentFile = ""
        End If
        ' When no file is sent, the argument string starts with that leading space.
        Dim sTemp As String = sFile & sParam
        Process.Start(_simpleTimerPath, sTemp)
        Button簡易タイマー記憶.Enabled = True
        Call FlashControl(Button簡易タイマー記憶)
    End Sub
    Private Sub PaintSimpleTimerButton(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Button簡易タイマー実行.Paint
        Dim tw, th As Int32
        tw = Button簡易タイマー実行.Width
        th = Button簡易タイマー実行.Height
        ' imageX is overwritten by imageY below, so the image is drawn at (th/2-16, th/2-16).
        ' For example, a 48-pixel-high button gives (8,8).
        Dim imageX As Int32 = CInt(tw / 2 * 0 + 16 + 4 - 16)
        Dim imageY As Int32 = CInt(th / 2 - 16)

        imageX = imageY
        e.Graphics.DrawImage(PictureBoxIcon_簡易タイマー.Image, imageX, imageY)
    End Sub

    ''' <summary>
    ''' A value of -1 becomes 23 and 24 becomes 0, so stepping past either end wraps around.
    ''' Assigning the wrapped value raises ValueChanged once more, and that run leaves the value
    ''' unchanged.
    ''' </summary>
    Private Sub OnDurationHourChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles NumericUpDown簡易タイマー_タイマー時.ValueChanged
        Dim i As Int32 = Convert.ToInt32(NumericUpDown簡易タイマー_タイマー時.Value)
        If i = -1 Then i = 23
        If i = 24 Then i = 0
        NumericUpDown簡易タイマー_タイマー時.Value = i
        UpdateSimpleTimerDisplay()
        ShowSimpleTimerCommand()
    End Sub
    ''' <summary>
    ''' Minutes wrap the same way, with -1 becoming 59 and 60 becoming 0.
    ''' </summary>
    Private Sub OnDurationMinuteChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles NumericUpDown簡易タイマー_タイマー分.ValueChanged
        Dim i As Int32 = Convert.ToInt32(NumericUpDown簡易タイマー_タイマー分.Value)
        If i = -1 Then i = 59
        If i = 60 Then i = 0
        NumericUpDown簡易タイマー_タイマー分.Value = i
        UpdateSimpleTimerDisplay()
        ShowSimpleTimerCommand()
    End Sub
    ''' <summary>
    ''' Seconds wrap from -1 to 55, not 59, and from 60 to 0.
    ''' </summary>
    Private Sub OnDurationSecondChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles NumericUpDown簡易タイマー_タイマー秒.ValueChanged
        Dim i As Int32 = Convert.ToInt32(NumericUpDown簡易タイマー_タイマー秒.Value)
        If i = -1 Then i = 55
        If i = 60 Then i = 0
        NumericUpDown簡易タイマー_タイマー秒.Value = i
        UpdateSimpleTimerDisplay()
        ShowSimpleTimerCommand()
    End Sub
    Private Sub OnClockHourChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles NumericUpDown簡易タイマー_終了時.ValueChanged
        Dim i As Int32 = Convert.ToInt32(NumericUpDown簡易タイマー_終了時.Value)
        If i = -1 Then i = 23
        If i = 24 Then i = 0
        NumericUpDown簡易タイマー_終了時.Value = i
        UpdateSimpleTimerDisplay()
        ShowSimpleTimerCommand()
    End Sub
    Private Sub OnClockMinuteChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles NumericUpDown簡易タイマー_終了分.ValueChanged
        Dim i As Int32 = Convert.ToInt32(NumericUpDown簡易タイマー_終了分.Value)
        If i = -1 Then i = 59
        If i = 60 Then i = 0
        NumericUpDown簡易タイマー_終了分.Value = i
        UpdateSimpleTimerDisplay()
        ShowSimpleTimerCommand()
    End Sub
    Private Sub OnClockSecondChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles NumericUpDown簡易タイマー_終了秒.ValueChanged
        Dim i As Int32 = Convert.ToInt32(NumericUpDown簡易タイマー_終了秒.Value)
        If i = -1 Then i = 55
        If i = 60 Then i = 0
        NumericUpDown簡易タイマー_終了秒.Value = i
        UpdateSimpleTimerDisplay()
        ShowSimpleTimerCommand()
    End Sub
    ''' <summary>
    ''' Checking one mode clears the other, so the two modes are never both on. Unchecking does not
    ''' re-check the other, so both may end up off.
    ''' </summary>
    Private Sub OnDurationModeChecked(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox簡易タイマー_タイマー時間.CheckedChanged
        If CheckBox簡易タイマー_タイマー時間.Checked Then CheckBox簡易タイマー_終了時刻.Checked = False
        Call UpdateSimpleTimerDisplay()
        Call ShowSimpleTimerCommand()
    End Sub
    Private Sub OnClockModeChecked(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox簡易タイマー_終了時刻.CheckedChanged
        If CheckBox簡易タイマー_終了時刻.Checked Then CheckBox簡易タイマー_タイマー時間.Checked = False
        Call UpdateSimpleTimerDisplay()
        Call ShowSimpleTimerCommand()
    End Sub

    ''' <summary>
    ''' Writes the timer mode and the clock mode into _simpleSettings and builds the two summary
    ''' labels. A mode that is off shows a dash line.
    ''' </summary>
    Private Sub UpdateSimpleTimerDisplay()
        Dim sTemp As String = ""
        'タイマー
        _simpleSettings.IsTimer = CheckBox簡易タイマー_タイマー時間.Checked
        If CheckBox簡易タイマー_タイマー時間.Checked = True Then
            Dim ih, im, id As Int32
            Dim sth, stm, std As String
            ih = Convert.ToInt32(NumericUpDown簡易タイマー_タイマー時.Value)
            im = Convert.ToInt32(NumericUpDown簡易タイマー_タイマー分.Value)
            id = Convert.ToInt32(NumericUpDown簡易タイマー_タイマー秒.Value)
            Dim disp1 As Int32
            ' Total length in seconds. For example, 1:02:05 gives 3725, which is stored as TimerSeconds.
            disp1 = (ih * 3600) + (im * 60) + id
            ' Pads each part to two digits, so 1, 2 and 5 become 01:02:05 in TimerText.
            sth = VB.Right("00" & CStr(ih), 2)
            stm = VB.Right("00" & CStr(im), 2)
            std = VB.Right("00" & CStr(id), 2)
            Dim disp2 As String
            disp2 = sth & ":" & stm & ":" & std
            _simpleSettings.TimerText = disp2
            _simpleSettings.TimerSeconds = disp1
            ' A zero-length timer shows the dash line instead of a count.
            If disp1 = 0 Then
                sTemp = ""
                sTemp = "－　－　－　－　－　－"
            Else
                If ih > 0 Then sTemp = ih.ToString & "時間"
                If disp1 >= 3600 Then
                    sTemp = sTemp & VB.Right("00" & im.ToString, 2) & "分"
                Else
                    If im > 0 And disp1 >= 60 Then
                        sTemp = sTemp & im.ToString & "分"
                    End If
                End If
                sTemp = sTemp & VB.Right("00" & id.ToString, 2) & "秒間ｶｳﾝﾄ"
            End If
            Label簡易タイマー_タイマー時間.Text = sTemp
        Else
            Label簡易タイマー_タイマー時間.Text = "－　－　－　－　－　－"
        End If

        sTemp = ""
        '指定時刻
        _simpleSettings.IsClock = CheckBox簡易タイマー_終了時刻.Checked
        If CheckBox簡易タイマー_終了時刻.Checked = True Then
            Dim disp2 As String
            ' ClockText holds the end time as zero-padded hh:mm:ss built from the three clock
            ' controls.
            disp2 = VB.Right("00" & NumericUpDown簡易タイマー_終了時.Value.ToString, 2) & ":" & VB.Right("00" & NumericUpDown簡易タイマー_終了分.Value.ToString, 2) & ":" & VB.Right("00" & NumericUpDown簡易タイマー_終了秒.Value.ToString, 2)
            _simpleSettings.ClockText = disp2
            sTemp = "時刻"
            sTemp = sTemp & VB.Right("00" & NumericUpDown簡易タイマー_終了時.Value.ToString, 2) & ":"
            sTemp = sTemp & VB.Right("00" & NumericUpDown簡易タイマー_終了分.Value.ToString, 2) & ":"
            sTemp = sTemp & VB.Right("00" & NumericUpDown簡易タイマー_終了秒.Value.ToString, 2) & "までｶｳﾝﾄ"
            Label簡易タイマー_終了時刻.Text = sTemp
        Else
            Label簡易タイマー_終了時刻.Text = "－　－　－　－　－　－"
        End If
        ShowSimpleTimerCommand()
    End Sub

    Private Sub OnTimerOptionChanged1(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox簡易タイマー_コマンドなし.CheckedChanged
        UpdateSimpleTimerDisplay()
        ShowSimpleTimerCommand()
    End Sub
    Private Sub OnTimerOptionChanged2(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox簡易タイマー_ファイルなし.CheckedChanged
        UpdateSimpleTimerDisplay()
        ShowSimpleTimerCommand()
    End Sub
    ''' <summary>
    ''' Works like the short-video version. It strips CR and LF from edited option text when the
    ''' mouse leaves, and it must reset the flag after the assignment because that assignment sets
    ''' the flag again.
    ''' </summary>
    Private Sub StripSimpleTimerTextNewlines(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox簡易タイマーOption.MouseLeave
        If _simpleTimerTextEdited = True Then
            Dim inp As String
            Dim outp As String

            inp = TextBox簡易タイマーOption.Text
            outp = ""
            Dim i As Int32
            Dim ch As String
            For i = 1 To Len(inp)
                ch = Mid(inp, i, 1)
                If ch = vbCr Or ch = vbLf Then Continue For
                outp = outp & ch
            Next
            TextBox簡易タイマーOption.Text = outp
        End If

        _simpleTimerTextEdited = False
    End Sub
    Private Sub OnSimpleTimerTextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox簡易タイマーOption.TextChanged
        If _simpleSettings.OptionText <> TextBox簡易タイマーOption.Text Then
            _simpleSettings.OptionText = TextBox簡易タイマーOption.Text
            ShowSimpleTimerCommand("Text書換から")
            _simpleTimerTextEdited = True
        End If
    End Sub
    Private Sub Label挿入File名_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Label挿入File名.Click
    End Sub

    ''' <summary>
    ''' Takes only the first dropped path. Appending vbCrLf and then cutting the last two characters
    ''' gives that same path back.
    ''' </summary>
    Private Sub OnFileDropped(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles Label挿入File名.DragDrop, Label挿入File名Label.DragDrop
        Dim TextFile As Boolean

        Dim sSetStr() As String
        Dim nRnDt As String
        Dim sNamB As String

        sSetStr = e.Data.GetData(System.Windows.Forms.DataFormats.FileDrop)
        nRnDt = ""
        Dim nForm As String
        sNamB = sSetStr(0) & vbCrLf
        Dim stLen As String
        stLen = Mid(sNamB, 1, Len(sNamB) - 2)
        Dim lnk As Boolean
        Dim rvA As String
        Dim rvPram As String
        rvA = stLen
        nForm = System.IO.Path.GetExtension(stLen)
        ' A shortcut is resolved by ReadShortcutTarget into its target path in rvA. Other files
        ' keep their own path.
        If nForm.ToLower = ".lnk" Then
            ReadShortcutTarget(stLen, rvA, rvPram, lnk)
            nForm = System.IO.Path.GetExtension(rvA)
        End If

        TextFile = False
        ' The label is changed only when the resulting path is an existing file, so a dropped
        ' folder or a broken shortcut leaves the previous file in place.
        If Not File.Exists(rvA) Then Exit Sub
        Label挿入File名.Text = rvA

    End Sub
    Private Sub OnFileDragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles Label挿入File名.DragEnter, Label挿入File名Label.DragEnter
        ' Accepts any drag as a copy. The drop handler then checks that the data is an existing
        ' file.
        e.Effect = DragDropEffects.Copy
    End Sub

    ''' <summary>
    ''' Each icon click below switches the tab control to the matching page.
    ''' </summary>
    Private Sub SelectOptionsTab(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBoxIcon_ファイル読み込み.Click
        TabControl1.SelectedTab = TabPageファイル読込
    End Sub

    Private Sub SelectShortTimerTab(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBoxIcon_短時間タイマー.Click
        TabControl1.SelectedTab = TabPage短時間タイマー
    End Sub
    Private Sub SelectShortMusicTab(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBoxIcon_短時音楽.Click
        TabControl1.SelectedTab = TabPage短時音楽
    End Sub
    Private Sub SelectShortVideoTab(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBoxIcon_短時動画.Click
        TabControl1.SelectedTab = TabPage短時動画
    End Sub
    Private Sub SelectSimpleTimerTab(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBoxIcon_簡易タイマー.Click
        TabControl1.SelectedTab = TabPage簡易タイマー
    End Sub
    Private Sub ComboBox拡張子_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ComboBox拡張子.MouseDown
    End Sub
    ''' <summary>
    ''' While no button is held, hovering over the left quarter turns right-to-left layout on and
    ''' hovering over the right quarter turns it off. The middle half keeps the current setting. For
    ''' example, with a width of 200 the limits are x 50 and x 150.
    ''' </summary>
    Private Sub OnExtensionListMouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ComboBox拡張子.MouseMove
        If e.Button <> Windows.Forms.MouseButtons.None Then
        ElseIf e.X < ComboBox拡張子.Width / 4 Then
            ComboBox拡張子.RightToLeft = Windows.Forms.RightToLeft.Yes
        ElseIf e.X > ComboBox拡張子.Width / 4 * 3 Then
            ComboBox拡張子.RightToLeft = Windows.Forms.RightToLeft.No
        End If
    End Sub
    ''' <summary>
    ''' After the extension is applied, both result boxes flash orange three times. Each Refresh
    ''' forces an immediate repaint, because Thread.Sleep blocks the UI thread. The three cycles
    ''' take about 180 ms in all.
    ''' </summary>
    Private Sub OnExtensionSelected(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox拡張子.SelectedIndexChanged

        Call ApplySelectedExtension()
        Dim NowC As Int32
        Dim i As Int32
        NowC = 30
        For i = 1 To 3

            RichTextBox_AllFileNameのみ.BackColor = Color.Orange
            RichTextBox_AllFile.BackColor = Color.Orange
            RichTextBox_AllFileNameのみ.Refresh()
            RichTextBox_AllFile.Refresh()


            System.Threading.Thread.Sleep(NowC)


            RichTextBox_AllFileNameのみ.BackColor = Windows.Forms.TextBox.DefaultBackColor
            RichTextBox_AllFile.BackColor = Windows.Forms.TextBox.DefaultBackColor

            RichTextBox_AllFileNameのみ.Refresh()
            RichTextBox_AllFile.Refresh()


            System.Threading.Thread.Sleep(NowC)

        Next

    End Sub

    Private Sub ApplySelectedExtension()

        Dim sTemp As String
        ' An empty selection exits early. Otherwise the item gets a leading dot, so txt becomes
        ' .txt.
        sTemp = ComboBox拡張子.SelectedItem

        If sTemp = "" Then Exit Sub

        sTemp = "." & sTemp

        ' Work is done only when the extension differs or a new search is pending.
        ' _isApplyingExtension stays True through the text and check-box assignments and the
        ' refresh, and _forceSearch is True only for the RefreshResultsIfNeeded call. All three
        ' flags end False.
        If sTemp <> TextBox拡張子.Text Or _isNewSearch = True Then
            _forceSearch = False
            _isApplyingExtension = True
            TextBox拡張子.Text = sTemp
            CheckBox拡張子指定.Checked = True
            _forceSearch = True
            RefreshResultsIfNeeded()
            _isNewSearch = False
            _isApplyingExtension = False
            _forceSearch = False
        End If

        ' Moves focus off the combo box once the choice is handled.
        Label挿入File名.Focus()

    End Sub
    Private Sub OnRecordButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button記憶追加.Click
        RecordCommand(sender, e)
        TabControl1.SelectedTab = TabPage送る
    End Sub

    ''' <summary>
    ''' The selected tab decides which program's last launch is recorded. The send and file-load
    ''' tabs record nothing.
    ''' </summary>
    Private Sub RecordCommand(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button簡易タイマー記憶.Click, Button短時音楽記憶.Click, Button短時動画記憶.Click, Button短時間タイマー記憶.Click
        Dim st1, st2, st3 As String
        Dim uStr As String
        st1 = ""
        st2 = ""
        st3 = ""

        If TabControl1.SelectedTab.Name = TabPage送る.Name Then Exit Sub
        If TabControl1.SelectedTab.Name = TabPageファイル読込.Name Then Exit Sub
        If TabControl1.SelectedTab.Name = TabPage簡易タイマー.Name Then
            st1 = "簡易タイマー"
            st2 = _simpleSettings.SentFile
            st3 = _simpleSettings.SentOptions
            ' The tab's record button is disabled before the empty and duplicate checks, so it
            ' stays off even when nothing is added.
            Button簡易タイマー記憶.Enabled = False
        ElseIf TabControl1.SelectedTab.Name = TabPage短時音楽.Name Then
            st1 = "短時音楽"
            st2 = _musicSettings.SentFile
            st3 = _musicSettings.SentOptions
            Button短時音楽記憶.Enabled = False
        ElseIf TabControl1.SelectedTab.Name = TabPage短時動画.Name Then
            st1 = "短時動画"
            st2 = _videoSettings.SentFile
            st3 = _videoSettings.SentOptions
            Button短時動画記憶.Enabled = False
        ElseIf TabControl1.SelectedTab.Name = TabPage短時間タイマー.Name Then
            st1 = "短時間タイマー"
            st2 = _shortTimerOptions.SentFile
            st3 = _shortTimerOptions.SentOptions
            Button短時間タイマー記憶.Enabled = False
        End If


        ' A launch that sent neither a file nor options is not recorded.
        If st2 = "" And st3 = "" Then Exit Sub
        Dim i As Int32
        Dim arCnt As Int32
        Dim ar1 As String
        Dim ar2 As String
        Dim ar3 As String
        Dim found As Boolean
        found = False
        ' A record is a duplicate only when program, file and options all match. Setting i to
        ' 10000 ends the loop at the first match.
        For i = 0 To _commandRecords.Length - 1 Step 1
            With _commandRecords(i)
                ar1 = .ProgramName
                ar2 = .FileName
                ar3 = .Options
            End With
            If st1 = ar1 And st2 = ar2 And st3 = ar3 Then
                found = True
                i = 10000
            End If
        Next
        If found Then
            MsgBox("ファイル/オプションの組み合わせがすでに記録されています")
            Exit Sub
        End If

        ' arCnt equals the current length, so ReDim Preserve grows the array by one and the new
        ' record goes in the last slot.
        arCnt = _commandRecords.Length - 1 + 1
        ReDim Preserve _commandRecords(arCnt)


        With _commandRecords(arCnt)
            .ProgramName = st1
            .FileName = st2
            .Options = st3
            .IsDefault = True
        End With

        ' The placeholder texts are substituted only after the record is stored, so they appear in
        ' the text log but not in _commandRecords.
        If st2 = "" Then st2 = "ファイル指定なし"
        If st3 = "" Then st3 = "オプションなし"

        ' Each record is added to the log as four lines: a check mark and the program, then the
        ' file, the options and a blank line. ToggleRecordCheckMark depends on this four-line
        ' block.
        uStr = "✔　" & st1
        uStr = uStr & vbCrLf & st2
        uStr = uStr & vbCrLf & st3
        uStr = uStr & vbCrLf
        TextBox記録.Text = TextBox記録.Text & uStr & vbCrLf

        Dim Ex1 As String
        Ex1 = "記録しました"
        MsgBox(uStr & vbCrLf & vbCrLf & Ex1)

        If TabControl1.SelectedTab.Name = TabPage送る.Name Then Exit Sub
        If TabControl1.SelectedTab.Name = TabPageファイル読込.Name Then Exit Sub
        ' Clearing the sent values means the same launch cannot be recorded twice without
        ' launching again.
        If TabControl1.SelectedTab.Name = TabPage簡易タイマー.Name Then
            st1 = "簡易タイマー"
            _simpleSettings.SentFile = ""
            _simpleSettings.SentOptions = ""
        ElseIf TabControl1.SelectedTab.Name = TabPage短時音楽.Name Then
            st1 = "短時音楽"
            _musicSettings.SentFile = ""
            _musicSettings.SentOptions = ""
        ElseIf TabControl1.SelectedTab.Name = TabPage短時動画.Name Then
            st1 = "短時動画"
            _videoSettings.SentFile = ""
            _videoSettings.SentOptions = ""
        ElseIf TabControl1.SelectedTab.Name = TabPage短時間タイマー.Name Then
            st1 = "短時間タイマー"
            _shortTimerOptions.SentFile = ""
            _shortTimerOptions.SentOptions = ""
        End If
        TabControl1.SelectedTab = TabPage送る
        Call FlashControl(Button送って終了)

    End Sub

    ''' <summary>
    ''' Paints a 32-pixel white square with a black frame at 31, so the frame stays inside the 32
    ''' pixels.
    ''' </summary>
    Private Sub DrawRecordButton(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Button記憶追加.Paint


        e.Graphics.FillRectangle(System.Drawing.Brushes.White, 0, 0, 32, 32)
        e.Graphics.DrawString("記録", System.Windows.Forms.Control.DefaultFont, System.Drawing.Brushes.Black, 2, 10)

        e.Graphics.DrawRectangle(Pens.Black, 0, 0, 31, 31)

    End Sub

    Private Sub ToggleRecordCheckMark(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextBox記録.MouseUp


        ' Very short logs are ignored.
        If TextBox記録.TextLength <= 5 Then Exit Sub

        Dim ptX As Int32
        Dim ptY As Int32
        ptX = e.X
        ptY = e.Y

        With TextBox記録
            Dim itemInd As Int32 = .GetCharIndexFromPosition(New System.Drawing.Point(ptX, ptY))
            Dim nowIndB As Int32 = .GetFirstCharIndexOfCurrentLine

            Dim nowRow As Int32 = .GetLineFromCharIndex(itemInd)
            nowIndB = .GetFirstCharIndexFromLine(nowRow)

            Dim nowTxt As String = .Lines(nowRow)

            Dim nowSect As Int32 = Int(nowRow / 4) * 4

            Dim nowSectMax As Int32 = nowSect + 3

            ' The block's fourth line must exist, so a click in a partial block at the end does
            ' nothing.
            If nowSectMax >= TextBox記録.Lines.Length Then Exit Sub
            If nowSect >= TextBox記録.Lines.Length Then Exit Sub

            Dim nowER As Int32 = nowRow + 3

            Dim selStart As Int32 = .GetFirstCharIndexFromLine(nowSect)
            Dim selStop As Int32 = .GetFirstCharIndexFromLine(nowSectMax)
            ' The whole block is selected first. Only a click on the first or second character of
            ' its first line narrows the selection to the mark.
            .SelectionStart = selStart
            .SelectionLength = selStop - selStart

            If itemInd = selStart Or itemInd = selStart + 1 Then

                .SelectionStart = selStart
                .SelectionLength = 1

                Dim moji As String
                moji = .SelectedText
                ' Toggles the mark between ✔ and ×. Any other character is written back unchanged.
                If moji = "✔" Then
                    moji = "×"
                ElseIf moji = "×" Then
                    moji = "✔"
                End If

                .SelectedText = moji
                .SelectionLength = 1

                .SelectionStart = selStart
            End If
        End With

    End Sub

    Private Sub TextBox記録_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox記録.TextChanged
    End Sub

    Private Sub ClearRecords(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button全部削除.Click
        TextBox記録.Text = ""
        ' Resets the record array to a single element and disables send-and-exit until a new
        ' record is made.
        ReDim _commandRecords(0)
        Button送って終了.Enabled = False
    End Sub
    ''' <summary>
    ''' Writes the log text as UTF-16 to CommandData.dat in DataFolder, replacing any earlier file,
    ''' and then End stops the application at once.
    ''' </summary>
    Private Sub SaveRecordsAndExit(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button送って終了.Click
        Dim df As String
        df = DataFolder & "\CommandData.dat"
        File.WriteAllText(df, TextBox記録.Text, Encoding.Unicode)
        End
    End Sub

    ''' <summary>
    ''' Overwrites the data file with a single space instead of the records and then ends the
    ''' application.
    ''' </summary>
    Private Sub ClearRecordsAndExit(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button削除して終了.Click
        Dim df As String
        df = DataFolder & "\CommandData.dat"
        File.WriteAllText(df, " ", Encoding.Unicode)
        End
    End Sub

End Class

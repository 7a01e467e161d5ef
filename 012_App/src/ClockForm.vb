''' <summary>
''' Shows a square analog clock whose hands the user sets by dragging. A press picks the hour,
''' minute or second ring by its distance from the centre, or toggles AM/PM when made in the centre,
''' and mouse-move events then turn that hand to the cursor angle given by CPo. A full turn on the
''' second or minute ring carries one unit into the next larger hand through Saju, and crossing
''' between 11 and 0 on the hour flips IsAfternoon. Paint draws the face, the hands, the hover or
''' drag highlight and an HH:MM:SS readout from the shared Hour, Minute, Second and IsAfternoon
''' fields. Resize handlers keep the face square and rescale the ring radii, and a timer closes the
''' form after ten ticks without the interactions that reset openTime.
''' </summary>
Public Class ClockForm

    Sub New()

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。

    End Sub

    ''' <summary>
    ''' Ring boundary radii at 40%, 60% and 80% of the face radius. ProcessPointR4 holds the zone
    ''' under the pointer, or the zone chosen at press time. ProcessPointX holds the last hover zone
    ''' painted; -1 means none, so the next hover always repaints.
    ''' </summary>
    Dim ProcessPointR1, ProcessPointR2, ProcessPointR3, ProcessPointR4 As Integer, ProcessPointX As Integer = -1
    ''' <summary>
    ''' The code here keeps Hour in 0 to 11, with IsAfternoon giving the half of the day, and keeps
    ''' Minute and Second in 0 to 59.
    ''' </summary>
    Public Hour, Minute, Second As Integer
    ''' <summary>
    ''' Saju carries +1 or -1 after a full turn of a ring. The four ProcessAdjust flags record the
    ''' direction moved in each quarter of the dial. ProcessAdjustSM is the pressed position in
    ''' minute units, which a full turn must come back to.
    ''' </summary>
    Dim Saju As Integer = 0, ProcessAdjustH1 As Integer = 0, ProcessAdjustH2 As Integer = 0, ProcessAdjustH3 As Integer = 0,
        ProcessAdjustM2 As Integer = 0, ProcessAdjustSM As Integer
    ''' <summary>
    ''' Set by each move made with a non-right button held, and cleared on release or on plain
    ''' movement. Paint uses it to swap the hover ring for the value bubble and to fade the readout.
    ''' </summary>
    Dim bドラッグ中 As Boolean = False
    Public IsAfternoon As Boolean = False
    Dim ClockAdjust As Integer
    ''' <summary>
    ''' Size factor relative to a 176-pixel face. It shadows the inherited Form.Scale member, and
    ''' every size change resets it to the picture box width divided by 176.
    ''' </summary>
    Public Shadows Scale As Single = 1
    Public FontScale As Single = 1
    ''' <summary>
    ''' Keeps the Resize handler idle until Load has set the initial square size.
    ''' </summary>
    Dim bInitialSizeChanging As Boolean = True

    ''' <summary>
    ''' openTime counts timer ticks since the last interaction. iWidth and iHeight hold the outer
    ''' size that Resize computes for ResizeEnd to apply; their starting value of 10 keeps ResizeEnd
    ''' idle until a Resize has run.
    ''' </summary>
    Dim openTime As Integer = 0, iWidth As Integer = 10, iHeight As Integer = 10


    Private Sub FormClock_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load


        ' The minimum client width is 176 pixels. The minimum height adds the caption height and
        ' subtracts the side borders, so the smallest client area is square.
        Dim width1 = Me.Width
        Dim iBord, iCapt, iMin, iMax As Integer

        iBord = width1 - Me.ClientSize.Width
        iCapt = Me.Height - Me.ClientSize.Height
        iMin = 176
        iMax = iMin + iCapt - iBord
        Me.MinimumSize = New Size(iMin, iMax)


        ' The main form's factors are used only for the context menu font here; Scale is
        ' recomputed from the picture box further down.
        Scale = AppState.MainFormInstance.ScaleFactor
        FontScale = AppState.MainFormInstance.FontScale
        ClockContextMenu.Font = New Font("メイリオ", 15 * Scale * FontScale)

        Dim iPSW, iPad, iWidthX, iHeightX As Integer

        ' Multiplying and then dividing by Scale gives back the current client width, which
        ' becomes the side of a square client area.
        iPSW = Me.ClientSize.Width * Scale / Scale


        iWidthX = Me.Width - Me.ClientSize.Width
        iHeightX = Me.Height - Me.ClientSize.Height
        Me.Width = iPSW + iWidthX
        Me.Height = iPSW + iHeightX
        ' The size is set before and again after showing the form and pumping messages, so the
        ' square client size is reapplied once the window is on screen.
        Me.Show()
        System.Windows.Forms.Application.DoEvents()
        Me.Width = iPSW + iWidthX
        Me.Height = iPSW + iHeightX

        iPad = Me.ClientSize.Width
        ClockPictureBox.Width = iPad
        ClockPictureBox.Height = iPad

        ' 176 pixels is the base face width, so a 264-pixel face gives Scale 1.5. At 176 pixels
        ' the ring radii are 35, 53 and 70, rounded from 35.2, 52.8 and 70.4.
        Scale = ClockPictureBox.Width / 176
        ProcessPointR1 = ClockPictureBox.Width / 2 * 0.4
        ProcessPointR2 = ClockPictureBox.Width / 2 * 0.6
        ProcessPointR3 = ClockPictureBox.Width / 2 * 0.8
        ClockPictureBox.Refresh()
        ClockAdjust = iPad
        bInitialSizeChanging = False
    End Sub

    Public Enum ClockZone As Integer
        CenterToggle = 0
        HourRing = 1
        MinuteRing = 2
        SecondRing = 3
        Outside = 4
    End Enum

    Private Sub PictureBoxClock_DoubleClick(sender As Object, e As EventArgs) Handles ClockPictureBox.DoubleClick
        Dim strPt As Integer
        strPt = Me.ClientSize.Width
        Dim w1, w2 As Integer
        w1 = Me.Width - strPt
        w2 = Me.Height - Me.ClientSize.Height
        ' Each double-click grows the square client by 32 pixels, for example from 176 to 208.
        ' Once the result would exceed the main form's outer height, it restarts at 80.
        strPt = strPt + 32
        If strPt > AppState.MainFormInstance.Height Then strPt = 80
        Me.Width = strPt + w1
        Me.Height = strPt + w2
        ' The picture box follows the new client width, and the radii and Scale are recomputed
        ' from it so that painting and hit testing match.
        Dim iPP As Integer = Me.ClientSize.Width
        ClockPictureBox.Size = New Size(iPP, iPP)

        ProcessPointR1 = ClockPictureBox.Width / 2 * 0.4
        ProcessPointR2 = ClockPictureBox.Width / 2 * 0.6
        ProcessPointR3 = ClockPictureBox.Width / 2 * 0.8

        Scale = ClockPictureBox.Width / 176
        ClockPictureBox.Refresh()


    End Sub

    Private Sub PictureBoxClock_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ClockPictureBox.MouseDown

        Dim X, Y, CX, CY, rx, ry As Integer
        Dim rr As Single

        ' Right clicks are left to the context menu; they neither pick a ring nor toggle AM/PM.
        If e.Button = MouseButtons.Right Then Exit Sub
        X = ClockPictureBox.Width
        Y = ClockPictureBox.Height
        CX = X / 2
        CY = Y / 2
        rx = e.X
        ry = e.Y
        ' The zone chosen here stays fixed for the whole drag, because MouseMove reclassifies the
        ' pointer only when no button is held. Unlike hovering, a press outside the circle still
        ' counts as the second ring. A press inside R1 uses zone 0 and toggles AM/PM, so a drag
        ' started there changes no hand.
        rr = Math.Sqrt((rx - CX) ^ 2 + (ry - CY) ^ 2)

        'point確認
        If rr > ProcessPointR3 Then
            ProcessPointR4 = 3
        ElseIf rr > ProcessPointR2 Then
            ProcessPointR4 = 2
        ElseIf rr > ProcessPointR1 Then
            ProcessPointR4 = 1
        Else
            ProcessPointR4 = 0
            IsAfternoon = Not IsAfternoon
        End If

        ' Clearing the carry and the quarter flags starts full-turn detection afresh for each
        ' press.
        Saju = 0
        ProcessAdjustH1 = 0
        ProcessAdjustH2 = 0
        ProcessAdjustH3 = 0
        ProcessAdjustM2 = 0
        ClockPictureBox.Refresh()
        ' Pressed position in minute units, with 12 o'clock as 0 and 3 o'clock as 15. 90 degrees
        ' (6 o'clock) gives 90/6+15 = 30. Only values above 60 are wrapped here, so a press at 12
        ' o'clock keeps 60.
        ProcessAdjustSM = ((CPo(CX, CY, rx, ry) / 6) + 15)
        If ProcessAdjustSM > 60 Then ProcessAdjustSM = ProcessAdjustSM - 60

    End Sub

    Private Sub PictureBoxClock_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles ClockPictureBox.MouseLeave
        ' Clearing the zone drops the hover highlight, and -1 makes the next hover repaint
        ' whatever zone it lands in.
        ProcessPointR4 = 0
        ProcessPointX = -1
        ClockPictureBox.Refresh()
    End Sub

    Private Sub PictureBoxClock_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ClockPictureBox.MouseMove
        Dim X, Y, CX, CY, rx, ry As Integer
        Dim rr, rp As Single
        Dim Buf As Integer
        Dim Dif As Single

        If e.Button = MouseButtons.Right Then Exit Sub

        X = ClockPictureBox.Width
        Y = ClockPictureBox.Height
        CX = X / 2
        CY = Y / 2
        rx = e.X
        ry = e.Y
        rr = Math.Sqrt((rx - CX) ^ 2 + (ry - CY) ^ 2)

        ' rp is the cursor angle in degrees, clockwise from 3 o'clock, as returned by CPo.
        rp = CPo(CX, CY, rx, ry)
        ' With no button held, movement only updates the hover highlight. Zone numbers differ from
        ' MouseDown here: 0 is outside the face and 4 is the centre.
        If e.Button = MouseButtons.None Then
            'マウスmove
            Static sPx As Integer = 0
            Static sPy As Integer = 0

            '前回同一座標は無視
            If rx = sPx And ry = sPy Then Exit Sub
            sPx = rx
            sPy = ry

            ' Any real pointer movement over the face restarts the auto-close countdown.
            openTime = 0

            'point確認
            If rr > CX Then
                ProcessPointR4 = 0
            ElseIf rr > ProcessPointR3 Then
                ProcessPointR4 = 3
            ElseIf rr > ProcessPointR2 Then
                ProcessPointR4 = 2
            ElseIf rr > ProcessPointR1 Then
                ProcessPointR4 = 1
            Else
                ProcessPointR4 = 4
            End If


            bドラッグ中 = False
            ' Repaint only when the zone changes, so moving within one ring causes no redraw.
            If ProcessPointX = ProcessPointR4 Then Exit Sub
            ProcessPointX = ProcessPointR4

            ClockPictureBox.Refresh()

            Exit Sub
        End If

        ' A button is held from here on, and ProcessPointR4 keeps the zone chosen in MouseDown.
        bドラッグ中 = True

        ' Cursor position in minute units from 0 to 59. Angles from 0 to 360 give 15 to 75 before
        ' the wrap; for example, 300 degrees gives 65, which wraps to 5.
        Buf = (rp / 6) + 15

        If Buf >= 60 Then Buf = Buf - 60

        '確定
        Static ABuf As Integer = Buf

        ' ABuf, the previous sample, is initialised from the first drag sample only and then
        ' persists between drags. Each quarter of the dial (0-10, 15-25, 30-40 and 45-55) sets its
        ' flag to +1 on clockwise movement and to -1 on anticlockwise movement. Samples in the
        ' gaps leave the flags unchanged, and a step from 55-59 into 0-10 counts as clockwise
        ' across 12.
        If 0 <= Buf And Buf <= 10 Then
            If Buf > ABuf Then ProcessAdjustH1 = 1
            If Buf < ABuf Then ProcessAdjustH1 = -1
            If 55 <= ABuf And ABuf <= 59 And (0 <= Buf And Buf <= 10) Then ProcessAdjustH1 = 1
        ElseIf 15 <= Buf And Buf <= 25 Then
            If Buf > ABuf Then ProcessAdjustH2 = 1
            If Buf < ABuf Then ProcessAdjustH2 = -1
        ElseIf 30 <= Buf And Buf <= 40 Then
            If Buf > ABuf Then ProcessAdjustH3 = 1
            If Buf < ABuf Then ProcessAdjustH3 = -1
        ElseIf 45 <= Buf And Buf <= 55 Then
            If Buf > ABuf Then ProcessAdjustM2 = 1
            If Buf < ABuf Then ProcessAdjustM2 = -1
        End If
        ABuf = Buf

        ' Distance from the pressed position, taken the short way across 12 when the plain
        ' difference is 30 or more. For example, pressed at 58 and now at 2 gives 56, then |58 -
        ' 60 - 2| = 4.
        Dif = Math.Abs(ProcessAdjustSM - Buf)
        If Dif >= 30 Then Dif = Math.Abs(ProcessAdjustSM - 60 - Buf)

        ' Coming back within 5 units of the press point, with at least three quarters flagged the
        ' same way, counts as one full turn: +1 for clockwise, -1 for anticlockwise. The flags are
        ' then cleared, so the next turn must cross the quarters again.
        If Dif < 5 Then
            If ProcessAdjustH1 + ProcessAdjustM2 + ProcessAdjustH3 + ProcessAdjustH2 >= 3 Then
                If ProcessAdjustSM >= Buf Then
                    Saju = 1
                    ProcessAdjustH1 = 0
                    ProcessAdjustH2 = 0
                    ProcessAdjustH3 = 0
                    ProcessAdjustM2 = 0
                End If
            ElseIf ProcessAdjustH1 + ProcessAdjustM2 + ProcessAdjustH3 + ProcessAdjustH2 <= -3 Then
                If ProcessAdjustSM < Buf Or ProcessAdjustSM - 60 < Buf Then
                    Saju = -1
                    ProcessAdjustH1 = 0
                    ProcessAdjustH2 = 0
                    ProcessAdjustH3 = 0
                    ProcessAdjustM2 = 0
                End If
            End If
        End If

        ' angle/30 + 3 puts 3 at 3 o'clock and 12 at the top (270/30+3), which saju1 wraps to 0.
        ' The minute ring jumps to saju2, the second ring applies any carry to Minute, and all
        ' other cases go straight to the change check.
        Select Case ProcessPointR4
            Case 1
                Hour = ((rp / 30) + 3)
            Case 2
                GoTo saju2
            Case 3
                Second = ((rp / 6) + 15)
                If Second >= 60 Then Second = Second - 60
                ' A carry from the second hand moves Minute by one. It is cleared only when Minute
                ' stays within 0 to 59; a step past 59 or below 0 is wrapped and passed on to
                ' Hour.
                If Saju <> 0 Then
                    Minute = Minute + Saju
                    If Minute >= 0 And Minute < 60 Then Saju = 0
                    GoTo saju3
                Else
                    GoTo sajuskip
                End If
            Case Else
                GoTo sajuskip
        End Select

saju1:

        ' ICp remembers the last hour seen here and starts at -1. After Hour is wrapped into 0 to
        ' 11, a step between 11 and 0 in either direction flips IsAfternoon, so turning the hour
        ' hand past 12 changes AM/PM.
        Static ICp As Integer = -1
        If Hour < 0 Then Hour = Hour + 12
        If Hour >= 12 Then Hour = Hour - 12
        If ICp = Hour Then GoTo sajuskip
        If ICp = 0 And Hour = 11 Then
            IsAfternoon = Not IsAfternoon
        ElseIf ICp = 11 And Hour = 0 Then
            IsAfternoon = Not IsAfternoon
        End If

        ICp = Hour

        GoTo sajuskip

saju2:

        ' Uses the same minute-unit mapping as Buf; a result of 60 is wrapped to 0 below.
        Minute = ((rp / 6) + 15)

saju3:

        If Minute >= 60 Then Minute = Minute - 60
        '修正
        If Minute < 0 Then Minute = Minute + 60

        ' The carry here comes either from a full minute-hand turn or from the second hand. It
        ' moves Hour by one and then goes through the hour wrap and the AM/PM check.
        If Saju <> 0 Then
            Hour = Hour + Saju
            Saju = 0
            GoTo saju1
        End If

sajuskip:

        Saju = 0
        ' The last painted Hour, Minute and Second suppress repaints while a drag leaves all three
        ' unchanged. A change also restarts the auto-close countdown.
        Static BufH1 As Integer = 0
        Static BufH2 As Integer = 0
        Static BufH3 As Integer = 0
        If BufH1 = Hour And BufH2 = Minute And BufH3 = Second Then Exit Sub
        BufH1 = Hour
        BufH2 = Minute
        BufH3 = Second
        '再描画
        openTime = 0
        ClockPictureBox.Refresh()

    End Sub

    Private Sub PictureBoxClock_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ClockPictureBox.MouseUp
        ' Ending the drag makes Paint show the hover ring again and draw the readout more opaque.
        bドラッグ中 = False
        ClockPictureBox.Refresh()
    End Sub

    Private Sub PictureBoxClock_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles ClockPictureBox.Paint

        Dim X, Y, Cx, Cy, stData, Li As Integer, PenColor As Color

        X = ClockPictureBox.Width
        Y = ClockPictureBox.Height
        Cx = X / 2
        Cy = Y / 2

        ' Outside a drag, the hovered ring is shaded by one pen as wide as the ring, stroked along
        ' the ring's middle radius. For example, the hour ring of a 176-pixel face uses radius 44
        ' and width 18. The centre zone 4 is filled instead.
        If bドラッグ中 = False Then
            PenColor = Color.White
            If ProcessPointR4 = 1 Then
                stData = (ProcessPointR1 + ProcessPointR2) / 2
                Li = ProcessPointR2 - ProcessPointR1
                PenColor = Color.MistyRose
            ElseIf ProcessPointR4 = 2 Then
                stData = (ProcessPointR2 + ProcessPointR3) / 2
                Li = ProcessPointR3 - ProcessPointR2
                PenColor = Color.LightCyan
            ElseIf ProcessPointR4 = 3 Then
                stData = (ProcessPointR3 + Cx) / 2
                Li = Cx - ProcessPointR3
                PenColor = Color.LightPink
            End If
            Using pnRing As New Pen(PenColor, Li)
                e.Graphics.DrawEllipse(pnRing, Cx - stData, Cy - stData, (stData * 2), (stData * 2))
            End Using
            If ProcessPointR4 = 4 Then
                stData = ProcessPointR1
                PenColor = Color.Lavender
                Using brCenter As New SolidBrush(PenColor)
                    e.Graphics.FillEllipse(brCenter, Cx - stData, Cy - stData, (stData * 2), (stData * 2))
                End Using
            End If
        End If

        ' Draws the outer edge and the three ring boundaries. The face is square, so Cx also
        ' serves as the vertical centre.
        e.Graphics.DrawEllipse(Pens.Gray, 0, 0, X - 1, Y - 1)
        e.Graphics.DrawEllipse(Pens.Gray, Cx - ProcessPointR1, Cx - ProcessPointR1, (ProcessPointR1 * 2), (ProcessPointR1 * 2))
        e.Graphics.DrawEllipse(Pens.Gray, Cx - ProcessPointR2, Cx - ProcessPointR2, (ProcessPointR2 * 2), (ProcessPointR2 * 2))
        e.Graphics.DrawEllipse(Pens.Gray, Cx - ProcessPointR3, Cx - ProcessPointR3, (ProcessPointR3 * 2), (ProcessPointR3 * 2))

        Dim PI5D As Single
        ' One minute step, 6 degrees, in radians. Angles below subtract 15 steps so that a value
        ' of 0 points to 12 o'clock instead of 3 o'clock.
        PI5D = Math.PI / 30

        Dim ft01 As Font = New Font(Control.DefaultFont.Name, 9 * Scale * FontScale)
        Dim ft15 As Font = New Font(Control.DefaultFont.Name, 12 * Scale * FontScale)
        Dim ft40 As Font = New Font(Control.DefaultFont.Name, 24 * Scale * FontScale, FontStyle.Bold)

        Dim L1, L4 As Integer
        Dim L2, L3 As Integer
        Dim M1 As Single
        Dim Pnt As SizeF
        Dim Lst As Integer

        ' For each hour C, draws a tick at the outer edge, the hour number midway through the
        ' minute ring, and the minute label C*5 (with 60 shown as 0) midway through the second
        ' ring.
        For C = 1 To 12
            L1 = Cx + Math.Cos(C * PI5D * 5 - PI5D * 15) * Cy
            L3 = Cy + Math.Sin(C * PI5D * 5 - PI5D * 15) * Cx
            L2 = Cx + Math.Cos(C * PI5D * 5 - PI5D * 15) * (Cy - 5 * Scale)
            L4 = Cy + Math.Sin(C * PI5D * 5 - PI5D * 15) * (Cx - 5 * Scale)
            M1 = 3 * Scale
            Using pnTick As New Pen(Color.LightGray, M1)
                e.Graphics.DrawLine(pnTick, L1, L3, L2, L4)
            End Using
            Pnt = e.Graphics.MeasureString(C, ft01)
            L1 = Cx + Math.Cos(C * PI5D * 5 - PI5D * 15) * (ProcessPointR2 + ProcessPointR3) / 2 - Pnt.Width / 2
            L3 = Cy + Math.Sin(C * PI5D * 5 - PI5D * 15) * (ProcessPointR2 + ProcessPointR3) / 2 - Pnt.Height / 2
            e.Graphics.DrawString(C, ft01, Brushes.Black, L1, L3)
            Lst = C * 5
            If Lst = 60 Then Lst = 0
            Pnt = e.Graphics.MeasureString(Lst, ft01)
            L1 = Cx + Math.Cos(C * PI5D * 5 - PI5D * 15) * (Cx + ProcessPointR3) / 2 - Pnt.Width / 2
            L3 = Cy + Math.Sin(C * PI5D * 5 - PI5D * 15) * (Cy + ProcessPointR3) / 2 - Pnt.Height / 2
            e.Graphics.DrawString(Lst, ft01, Brushes.Black, L1, L3)
        Next
        Dim Pnt2 As SizeF
        Dim STr2 As String
        ' Shades the AM or PM half of the label above the centre: light blue for AM, yellow for
        ' PM.
        STr2 = "ＡＭ ＰＭ"
        Pnt2 = e.Graphics.MeasureString(STr2, ft15)
        If IsAfternoon = False Then
            L1 = Cx - Pnt2.Width / 2
            L3 = Cy - Pnt2.Height
            e.Graphics.FillRectangle(Brushes.LightBlue, L1 - 2, L3, Pnt2.Width / 2 + 4, Pnt2.Height)
        Else
            L1 = Cx
            L3 = Cy - Pnt2.Height
            e.Graphics.FillRectangle(Brushes.Yellow, L1 - 2, L3, Pnt2.Width / 2 + 4, Pnt2.Height)
        End If
        L1 = Cx - Pnt2.Width / 2
        L3 = Cy - Pnt2.Height
        e.Graphics.DrawString(STr2, ft15, Brushes.Black, L1, L3)

        ' The hour hand reaches R2 and moves 5 minute steps per hour, the minute hand reaches R3,
        ' and the second hand reaches the face edge. Sys_ANGLER adds an arrowhead at each tip.
        L1 = Math.Cos(Hour * PI5D * 5 - PI5D * 15) * ProcessPointR2
        L3 = Math.Sin(Hour * PI5D * 5 - PI5D * 15) * ProcessPointR2
        e.Graphics.DrawLine(Pens.Black, Cx, Cy, Cx + L1, Cy + L3)
        Sys_ANGLER(Cx, Cy, L1, L3, Hour * PI5D * 5 - PI5D * 15, Color.Black, 1, e)

        L1 = Math.Cos(Minute * PI5D - PI5D * 15) * ProcessPointR3
        L3 = Math.Sin(Minute * PI5D - PI5D * 15) * ProcessPointR3
        e.Graphics.DrawLine(Pens.Black, Cx, Cy, Cx + L1, Cy + L3)
        Sys_ANGLER(Cx, Cy, L1, L3, Minute * PI5D - PI5D * 15, Color.Black, 1, e)



        L1 = Math.Cos(Second * PI5D - PI5D * 15) * Cx
        L3 = Math.Sin(Second * PI5D - PI5D * 15) * Cy
        e.Graphics.DrawLine(Pens.Black, Cx, Cy, Cx + L1, Cy + L3)
        Sys_ANGLER(Cx, Cy, L1, L3, Second * PI5D - PI5D * 15, Color.Black, 1, e)

        ' The hand of the selected ring is drawn again in colour, with a heavier arrowhead.
        Select Case ProcessPointR4
            Case 1
                L1 = Math.Cos(Hour * PI5D * 5 - PI5D * 15) * ProcessPointR2
                L3 = Math.Sin(Hour * PI5D * 5 - PI5D * 15) * ProcessPointR2
                Using pnHand As New Pen(Color.Purple, 2)
                    e.Graphics.DrawLine(pnHand, Cx, Cy, Cx + L1, Cy + L3)
                End Using
                Sys_ANGLER(Cx, Cy, L1, L3, Hour * PI5D * 5 - PI5D * 15, Color.Purple, 3, e)
            Case 2
                L1 = Math.Cos(Minute * PI5D - PI5D * 15) * ProcessPointR3
                L3 = Math.Sin(Minute * PI5D - PI5D * 15) * ProcessPointR3
                Using pnHand As New Pen(Color.Blue, 2)
                    e.Graphics.DrawLine(pnHand, Cx, Cy, Cx + L1, Cy + L3)
                End Using
                Sys_ANGLER(Cx, Cy, L1, L3, Minute * PI5D - PI5D * 15, Color.Blue, 3, e)
            Case 3
                L1 = Math.Cos(Second * PI5D - PI5D * 15) * Cx
                L3 = Math.Sin(Second * PI5D - PI5D * 15) * Cy
                Using pnHand As New Pen(Color.Red, 2)
                    e.Graphics.DrawLine(pnHand, Cx, Cy, Cx + L1, Cy + L3)
                End Using
                Sys_ANGLER(Cx, Cy, L1, L3, Second * PI5D - PI5D * 15, Color.Red, 3, e)
        End Select

        ' The label is drawn again above the hands, with a one-pixel white outline made from four
        ' offset copies so that it stays readable.
        Dim Pnt2X As SizeF
        Dim STr2X As String
        STr2X = "ＡＭ ＰＭ"
        Pnt2X = e.Graphics.MeasureString(STr2X, ft15)
        L1 = Cx - Pnt2X.Width / 2
        L3 = Cy - Pnt2X.Height
        e.Graphics.DrawString(STr2X, ft15, Brushes.White, L1 - 1, L3 - 0)
        e.Graphics.DrawString(STr2X, ft15, Brushes.White, L1 + 1, L3 - 0)
        e.Graphics.DrawString(STr2X, ft15, Brushes.White, L1 - 0, L3 - 1)
        e.Graphics.DrawString(STr2X, ft15, Brushes.White, L1 - 0, L3 + 1)
        e.Graphics.DrawString(STr2X, ft15, Brushes.Black, L1, L3)

        ' Builds a 24-hour readout. With the AppState late-night option on, hours 0 to 5 show as
        ' 24 to 29, so 1:30 AM becomes 25:30:00. Right("00" & n, 2) pads each part to two digits.
        Li = Hour
        If IsAfternoon = True Then Li = Li + 12
        stData = Minute
        Lst = Second
        If AppState.d深夜表示 AndAlso Li <= 5 Then Li = Li + 24

        Dim GR1 As SolidBrush, GR2 As SolidBrush
        Dim P1 As Integer
        Dim P4 As Integer
        Dim TM2 As String

        Dim Pnt3 As SizeF
        Dim TM As String
        TM = Strings.Right("00" & Li, 2) & ":" & Strings.Right("00" & stData, 2) & ":" & Strings.Right("00" & Lst, 2)

        ' While dragging, a bubble shows the selected value with its unit, with hour 0 shown as
        ' 12. It sits at half the R1 radius on the side opposite the hand, because adding 30
        ' minute steps turns the angle by half a circle.
        If bドラッグ中 = False Then

        Else
            TM2 = ""
            GR1 = New SolidBrush(Color.Snow)
            GR2 = New SolidBrush(Color.Black)
            Select Case ProcessPointR4
                Case 1
                    P4 = Hour
                    If P4 = 0 Then P4 = 12
                    TM2 = P4 & "時"
                    L1 = Math.Cos(Hour * PI5D * 5 - PI5D * 15 + PI5D * 30) * ProcessPointR1 / 2
                    L3 = Math.Sin(Hour * PI5D * 5 - PI5D * 15 + PI5D * 30) * ProcessPointR1 / 2
                    GR1.Color = Color.MistyRose
                    GR2.Color = Color.Purple
                Case 2
                    P4 = Minute
                    TM2 = P4 & "分"
                    L1 = Math.Cos(Minute * PI5D - PI5D * 15 + PI5D * 30) * ProcessPointR1 / 2
                    L3 = Math.Sin(Minute * PI5D - PI5D * 15 + PI5D * 30) * ProcessPointR1 / 2
                    GR1.Color = Color.LightCyan
                    GR2.Color = Color.Blue
                Case 3
                    P4 = Second
                    TM2 = P4 & "秒"
                    L1 = Math.Cos(Second * PI5D - PI5D * 15 + PI5D * 30) * ProcessPointR1 / 2
                    L3 = Math.Sin(Second * PI5D - PI5D * 15 + PI5D * 30) * ProcessPointR1 / 2
                    GR1.Color = Color.LightPink
                    GR2.Color = Color.Red
            End Select

            L1 = L1 + Cx
            L3 = L3 + Cy
            ' The bubble's diameter is the width of a two-digit value with its unit.
            Pnt = e.Graphics.MeasureString("00秒", ft15)
            P1 = Pnt.Width / 2
            e.Graphics.FillEllipse(GR1, L1 - P1, L3 - P1, Pnt.Width, Pnt.Width)

            Pnt = e.Graphics.MeasureString(TM2, ft15)
            L1 = L1 - Pnt.Width / 2
            L3 = L3 - Pnt.Height / 2

            e.Graphics.DrawString(TM2, ft15, GR2, L1, L3)
            GR1.Dispose()
            GR2.Dispose()

        End If

        ' The readout sits below the centre in translucent gray: alpha 108 while dragging and 160
        ' otherwise.
        Dim GR3 As SolidBrush = New SolidBrush(Color.FromArgb(108, 128, 128, 128))
        If bドラッグ中 = False Then GR3.Color = Color.FromArgb(160, 128, 128, 128)
        Pnt3 = e.Graphics.MeasureString(TM, ft40)
        L1 = Cx - Pnt3.Width / 2
        L3 = Cy + Pnt3.Height / 2
        e.Graphics.DrawString(TM, ft40, GR3, L1, L3)
        GR3.Dispose()
        ft01.Dispose()
        ft15.Dispose()
        ft40.Dispose()

    End Sub

    ''' <summary>
    ''' Returns the angle in degrees, from 0 up to 360, of (x2, y2) around (x1, y1), measured
    ''' clockwise on screen: right is 0, below 90, left 180 and above 270. Atan alone gives only -90
    ''' to 90, so the sign checks add 180 on the left half and 360 in the upper right. Points
    ''' straight above or below rely on a zero divisor producing an infinity. A point equal to the
    ''' centre returns 0.
    ''' </summary>
    Private Function CPo(x1 As Object, y1 As Object, x2 As Object, y2 As Object) As Object

        Dim theta As Single
        Dim Cang As Single

        theta = Math.Atan(-(y1 - y2) / -(x1 - x2))
        Cang = theta * 180 / Math.PI
        ' Shifts every result by 0.001 degrees, so 3 o'clock comes back as 0.001 and 12 o'clock as
        ' 270.001.
        Cang = Cang + 0.001
        If Cang < 0 Then Cang = Cang + 360
        If Cang > 360 Then Cang = Cang - 360

        If y1 - y2 >= 0 Then
            If x1 - x2 > 0 Then
                Cang = Cang + 180
            ElseIf x1 - x2 < 0 Then
                Cang = Cang + 360
            End If
        Else
            If x1 - x2 > 0 Then
                Cang = Cang + 180
            ElseIf x1 - x2 < 0 Then
                Cang = Cang + 0
            End If
        End If


        If y1 = y2 And x1 = x2 Then Cang = 0
        If Cang >= 360 Then Cang = Cang - 360

        CPo = Cang
    End Function


    Private Sub 位置調整_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        ' The static bx flag ignores Resize events raised while this handler runs. The statics
        ' below remember the last client size, starting from the size seen on the first call.
        If bInitialSizeChanging Then Exit Sub
        Static bx As Boolean = False
        If bx Then Exit Sub
        bx = True

        Static 前回W As Integer = Me.ClientSize.Width
        Static 前回H As Integer = Me.ClientSize.Height

        Dim d差 As Integer = Math.Abs(Me.ClientSize.Width - 前回W)
        Dim h差 As Integer = Math.Abs(Me.ClientSize.Height - 前回H)

        ' The side that changed more decides the square size, capped at the main form's client
        ' height. For example, dragging a 176x176 client to 220x180 gives a 220 side. The outer
        ' size is only stored here; ResizeEnd applies it.
        If d差 >= h差 Then
            Dim w1, w2 As Integer, iPP As Integer
            iPP = Me.ClientSize.Width
            w1 = Me.Width - Me.ClientSize.Width
            w2 = Me.Height - Me.ClientSize.Height
            If iPP > AppState.MainFormInstance.ClientSize.Height Then iPP = AppState.MainFormInstance.ClientSize.Height
            iHeight = iPP + w2
            iWidth = iPP + w1
        Else
            Dim aw As Integer, w3 As Integer, w4 As Integer
            aw = Me.ClientSize.Height
            w3 = Me.Width - Me.ClientSize.Width
            w4 = Me.Height - Me.ClientSize.Height
            If aw > AppState.MainFormInstance.ClientSize.Height Then aw = AppState.MainFormInstance.ClientSize.Height

            iWidth = aw + w3
            iHeight = aw + w4
        End If

        前回W = Me.ClientSize.Width
        前回H = Me.ClientSize.Height
        ProcessPointR1 = ClockPictureBox.Width / 2 * 0.4
        ProcessPointR2 = ClockPictureBox.Width / 2 * 0.6
        ProcessPointR3 = ClockPictureBox.Width / 2 * 0.8
        Scale = ClockPictureBox.Width / 176

        openTime = 0
        ClockPictureBox.Refresh()
        bx = False
    End Sub

    Private Sub FormClock_ResizeEnd(sender As Object, e As EventArgs) Handles Me.ResizeEnd
        ' Values of 30 or less, including the starting 10, mean that no Resize has computed a size
        ' yet.
        If iWidth <= 30 Then Exit Sub
        ' Applying the stored size makes the client square, and the picture box, Scale and ring
        ' radii then follow it.
        Me.Size = New Size(iWidth, iHeight)
        Dim i正方 As Integer
        i正方 = Me.ClientSize.Width
        ClockPictureBox.Width = i正方
        ClockPictureBox.Height = i正方
        Scale = ClockPictureBox.Width / 176
        ProcessPointR1 = ClockPictureBox.Width / 2 * 0.4
        ProcessPointR2 = ClockPictureBox.Width / 2 * 0.6
        ProcessPointR3 = ClockPictureBox.Width / 2 * 0.8
        ClockPictureBox.Refresh()
        openTime = 0
        ' Records the client size and the picture box size as "w,h  w,h".
        HiddenLabelOne.Text = String.Format("{0},{1}  {2},{3}", Me.ClientSize.Width, Me.ClientSize.Height, ClockPictureBox.Width, ClockPictureBox.Height)
    End Sub

    ''' <summary>
    ''' Draws an arrowhead at the hand tip (XPos+WPx, YPos+WPy). Two strokes point back along the
    ''' hand, turned by a fixed angle either side of the reversed direction. Each is XPos/10 long,
    ''' drawn in colour Clrx with pen width Tx.
    ''' </summary>
    Private Sub Sys_ANGLER(XPos As Single, YPos As Single, WPx As Single, WPy As Single, RAngle As Single, Clrx As Color, Tx As Single, bs As System.Windows.Forms.PaintEventArgs)

        Dim rAngle1 As Single
        Dim rAngle2 As Single
        Dim R1X As Single
        Dim R1Y As Single
        Dim rAngleN1 As Single
        Dim rAngleN2 As Single
        Dim rPointX As Single


        rAngle1 = RAngle + 0.3490658503988659 + Math.PI
        rAngle2 = RAngle - 0.3490658503988659 + Math.PI

        rPointX = XPos / 10
        rAngleN1 = Math.Cos(rAngle1) * rPointX
        rAngleN2 = Math.Sin(rAngle1) * rPointX
        R1X = Math.Cos(rAngle2) * rPointX
        R1Y = Math.Sin(rAngle2) * rPointX

        Using pnArrow As New Pen(Clrx, Tx)
            bs.Graphics.DrawLine(pnArrow, XPos + WPx, YPos + WPy, XPos + WPx + rAngleN1, YPos + WPy + rAngleN2)
            bs.Graphics.DrawLine(pnArrow, XPos + WPx, YPos + WPy, XPos + WPx + R1X, YPos + WPy + R1Y)
        End Using

    End Sub

    ''' <summary>
    ''' Sets the hands to the current time plus Li minutes, splitting the 24-hour hour into Hour 0
    ''' to 11 and IsAfternoon; for example, 13:05 gives Hour 1 with IsAfternoon True.
    ''' </summary>
    Private Sub 時刻設定(Li As Integer)
        Dim d As Date
        d = Now()
        d = DateAdd(DateInterval.Minute, Li, d)
        Dim h As Integer = d.Hour
        If h >= 12 Then
            IsAfternoon = True
            Hour = h - 12
        Else
            IsAfternoon = False
            Hour = h
        End If
        Minute = d.Minute
        Second = d.Second
        ClockPictureBox.Refresh()
    End Sub

    ''' <summary>
    ''' The three menu items call 時刻設定 with offsets of 0, 1 and 5 minutes.
    ''' </summary>
    Private Sub 現在時刻に設定ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SetNowItem.Click
        時刻設定(0)
    End Sub

    Private Sub 現在時刻1分後に設定ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SetPlusOneMinuteItem.Click
        時刻設定(1)
    End Sub

    Private Sub 現在時刻5分後に設定ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SetPlusFiveItem.Click
        時刻設定(5)
    End Sub

    Private Sub 閉じるToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CloseItem.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Each tick adds one idle tick, and the form closes on the tenth; the interaction handlers
    ''' reset openTime to keep it open.
    ''' </summary>
    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles ClockTimer.Tick
        openTime = openTime + 1
        If openTime >= 10 Then Me.Close()
    End Sub

    ''' <summary>
    ''' Copies the menu check state into AppState, mirrors it on the main form's check box, and
    ''' repaints so that early hours switch between 0-5 and 24-29.
    ''' </summary>
    Private Sub C深夜表示_Click(sender As Object, e As EventArgs) Handles MidnightToggleItem.Click
        AppState.d深夜表示 = Me.MidnightToggleItem.Checked
        AppState.MainFormInstance.MidnightCheckBox.Checked = AppState.d深夜表示
        AppState.MainFormInstance.MidnightCheckBox.Refresh()
        ClockPictureBox.Refresh()
    End Sub

    ''' <summary>
    ''' Each repaint of the context menu restarts the countdown, so the form does not close while
    ''' the menu is being drawn.
    ''' </summary>
    Private Sub ContextMenuStrip_Clock_Paint(sender As Object, e As PaintEventArgs) Handles ClockContextMenu.Paint
        openTime = 0
    End Sub
End Class

''' <summary>
''' A small form whose DragHandle picture lets the user drag the CPU gadget around the screen.
''' MouseDown records where the press happened, where the window was and the screen size. MouseMove
''' uses those values to compute a new position, snapped to a 16-pixel grid when
''' AppState.IsButtonEnabled is set, and clamped to the screen. It then moves both this form and
''' AppState.CpuGadgetInstance there and stores that position. Opacity changes mark hovering,
''' pressing and releasing.
''' </summary>
Public Class CpuMeterForm


    ''' <summary>
    ''' The cursor position inside the handle and the window position, both taken at the moment of
    ''' the press, so MouseMove can measure how far the cursor has moved since then.
    ''' </summary>
    Private m_originX As Integer
    Private m_originY As Integer
    Private m_winOriginX As Integer
    Private m_winOriginY As Integer

    ' デスクトップサイズ
    Private m_deskW As Integer
    Private m_deskH As Integer

    Public Sub New()
        InitializeComponent()
        AddHandler Me.Load, AddressOf CpuMeterForm_Load
    End Sub

    ''' <summary>
    ''' The handle takes the size of the picture that the CPU display shows, as on each press.
    ''' </summary>
    Private Sub CpuMeterForm_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.ClientSize = New System.Drawing.Size(AppState.ToolbarBitmap.Width, AppState.ToolbarBitmap.Height)
        DragHandle.Width = AppState.ToolbarBitmap.Width
        DragHandle.Height = AppState.ToolbarBitmap.Height
    End Sub

#Region "コントロール"
    Private Sub DragHandle_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DragHandle.DoubleClick
        AppState.MainFormInstance.MoveModeCheck.Checked = False
    End Sub
#End Region

    Private Sub DragHandle_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles DragHandle.MouseDown
        ' The form stays faint while the button is held; MouseEnter, MouseLeave and MouseUp set
        ' their own levels.
        Me.Opacity = 0.2
        ' The screen size is read once per press and reused for every MouseMove clamp during that
        ' drag.
        Dim myBound As Rectangle = Global.App.Settings.AppHost.DisplayHelper.Screen.Bounds
        m_deskW = myBound.Width
        m_deskH = myBound.Height

        m_originX = e.X
        m_originY = e.Y
        m_winOriginX = Me.Left
        m_winOriginY = Me.Top

        ' A static value keeps its state between presses, and -1 forces a resize on the first
        ' press. After that the form is resized only when the bitmap height has changed; a change
        ' in width alone does not trigger it.
        Static Checkの高さ As Integer = -1

        If AppState.ToolbarBitmap.Height <> Checkの高さ Then
            Checkの高さ = AppState.ToolbarBitmap.Height

            Me.ClientSize = New System.Drawing.Size(AppState.ToolbarBitmap.Width, AppState.ToolbarBitmap.Height)
            DragHandle.Width = AppState.ToolbarBitmap.Width
            DragHandle.Height = AppState.ToolbarBitmap.Height
            DragHandle.Refresh()
        End If
    End Sub

    Private Sub DragHandle_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles DragHandle.MouseEnter
        Me.Opacity = 0.9
    End Sub

    Private Sub DragHandle_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles DragHandle.MouseLeave
        Me.Opacity = 0.5
    End Sub

    Private Sub DragHandle_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles DragHandle.MouseMove
        Dim moveInterval As Integer
        Dim newLeft, newTop As Integer
        Dim mx, my As Integer
        Dim ox, oy As Integer
        ' Moving the mouse with no button held is plain hovering and does not move anything.
        If e.Button = Windows.Forms.MouseButtons.None Then Exit Sub
        moveInterval = 8 ' [dot]

        mx = e.X + Me.Left
        my = e.Y + Me.Top

        ox = m_originX + m_winOriginX
        oy = m_originY + m_winOriginY

        newLeft = mx - ox
        newTop = my - oy

        newLeft = newLeft + m_winOriginX
        newTop = newTop + m_winOriginY

        If AppState.IsButtonEnabled Then
            ' グリッドスケール
            Dim GridScale As Integer = 16
            ' Int floors, so 115 snaps to 112, and -5 becomes -16, which the clamp below then
            ' raises to 0.
            newLeft = Int(newLeft / GridScale) * GridScale
            newTop = Int(newTop / GridScale) * GridScale
        End If

        If newLeft < 0 Then newLeft = 0
        If newTop < 0 Then newTop = 0
        ' The clamp uses the gadget's size, not this form's, so the gadget stays fully on screen.
        If (newLeft + AppState.CpuGadgetInstance.Width) > m_deskW Then newLeft = m_deskW - AppState.CpuGadgetInstance.Width
        If (newTop + AppState.CpuGadgetInstance.Height) > m_deskH Then newTop = m_deskH - AppState.CpuGadgetInstance.Height

        Me.Left = newLeft
        Me.Top = newTop
        AppState.CpuGadgetInstance.Left = newLeft
        AppState.CpuGadgetInstance.Top = newTop
        AppState.CpuGadgetInstance.SavedLeft = newLeft
        AppState.CpuGadgetInstance.SavedTop = newTop

        AppState.ElapsedSeconds = newLeft
        AppState.StepCount = newTop
    End Sub

    Private Sub DragHandle_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles DragHandle.MouseUp
        Me.Opacity = 0.7
    End Sub

    Private Sub DragHandle_Paint(ByVal sender As Object, ByVal e As PaintEventArgs) Handles DragHandle.Paint
        Dim r1, r2, cx, cy As Integer
        Dim w, h, pw As Integer
        Dim s As Integer
        w = DragHandle.Width
        h = DragHandle.Height
        cx = w / 2
        cy = h / 2
        pw = 4
        If AppState.IsButtonEnabled Then
            e.Graphics.FillEllipse(Brushes.Green, 0, 0, w, h)
        Else
            e.Graphics.FillEllipse(Brushes.Blue, 0, 0, w, h)
        End If
        e.Graphics.DrawEllipse(Pens.Red, 0, 0, w, h)

        Dim p1, p2 As Single
        Dim r As Integer
        p1 = 0.5 : p2 = 0.9
        ' Draws four arrows at 0, 90, 180 and 270 degrees. Each tip sits at 90% of the radius, and
        ' the shaft runs inward to a quarter of the radius.
        For i = 0 To 3 Step 1
            Dim px, py As Integer
            px = Math.Cos(Math.PI / 2 * i) * w / 2
            py = Math.Sin(Math.PI / 2 * i) * w / 2
            r1 = px * p1
            r2 = py * p1
            r1 = px * p2
            r2 = py * p2

            ' Three head strokes point back toward the centre, at -22.5, 0 and +22.5 degrees from
            ' the arm's reverse direction (j/16 of a turn). Each is a quarter of the width long.
            For j = -1 To 1 Step 1
                r = Math.Cos(2.0 * Math.PI * (0.5 + i / 4 + j / 4 / 4)) * w * p1 / 2
                s = Math.Sin(2.0 * Math.PI * (0.5 + i / 4 + j / 4 / 4)) * w * p1 / 2
                Using headPen As New System.Drawing.Pen(Color.Yellow, pw)
                    e.Graphics.DrawLine(headPen, r1 + cx, r2 + cy, r1 + r + cx, r2 + s + cy)
                End Using
            Next

            r = px * p1 / 2
            s = py * p1 / 2
            Using shaftPen As New System.Drawing.Pen(Color.Yellow, pw)
                e.Graphics.DrawLine(shaftPen, r1 + cx, r2 + cy, r + cx, s + cy)
            End Using

        Next
    End Sub

End Class

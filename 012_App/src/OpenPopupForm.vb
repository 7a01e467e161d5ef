' Shows a small pop-up whose label paints an eight-band coloured frame, plus a translucent
' light-yellow panel while the cursor is inside its margins. Hovering updates LastHoverAt, and
' leaving the label hides the pop-up. Clicking hides it, cycles the main form's window state with
' _isSuspended set, then runs that form's resume handler.
Imports App.AppState

Public Class OpenPopupForm

    Public IsPopupVisible As Boolean = False
    Public SpanHours As Integer
    Public SpanMinutes As Integer
    Public OpenedAt As DateTime = Now
    Public LastHoverAt As DateTime = Now

    Private マウスオン中 As Boolean = False

    Private Sub Label1_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Label1.MouseLeave
        IsPopupVisible = False
        Me.Hide()
    End Sub


    Private Sub Label1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Label1.Click

        Me.Hide()
        MainFormInstance.IsScaling = False
        ' _isSuspended stays True through the minimize, restore, minimize sequence and the resume
        ' handler, and is cleared only afterwards.
        MainFormInstance._isSuspended = True

        MainFormInstance.WindowState = FormWindowState.Minimized
        MainFormInstance.WindowState = FormWindowState.Normal
        MainFormInstance.WindowState = FormWindowState.Minimized

        MainFormInstance.onResumeClick(sender, e)

        IsPopupVisible = False

        MainFormInstance._isSuspended = False

    End Sub

    Private Sub Label1_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Label1.Paint
        Dim 印 As System.Drawing.Color
        ' Each pass draws a one-pixel outline inset by i; DrawRectangle covers width+1 pixels,
        ' hence the -1, e.g. on a 100 by 40 label the outer band is 0,0,99,39 and the innermost is
        ' 7,7,85,25.
        For i As Integer = 0 To 7 Step 1

            Select Case i
                Case 0 : 印 = System.Drawing.Color.White
                Case 1 : 印 = System.Drawing.Color.Purple
                Case 2 : 印 = System.Drawing.Color.Blue
                Case 3 : 印 = System.Drawing.Color.Cyan
                Case 4 : 印 = System.Drawing.Color.Lime
                Case 5 : 印 = System.Drawing.Color.Yellow
                Case 6 : 印 = System.Drawing.Color.Red
                Case 7 : 印 = System.Drawing.Color.Purple
            End Select

            Using 筆 As New System.Drawing.Pen(印)
                e.Graphics.DrawRectangle(筆, i, i, Me.Label1.Width - i - i - 1, Me.Label1.Height - i - i - 1)
            End Using
        Next
        ' The hover panel starts at inset 8, just inside the innermost band, and is filled at
        ' alpha 190 of 255 over what the label has already drawn.
        If マウスオン中 Then
            Dim _1px太線 As Integer = 8
            印 = System.Drawing.Color.LightYellow

            Using 縁筆 As New System.Drawing.Pen(印)
                e.Graphics.DrawRectangle(縁筆, _1px太線, _1px太線, Me.Label1.Width - _1px太線 - _1px太線 - 1, Me.Label1.Height - _1px太線 - _1px太線 - 1)
            End Using

            Using 透過色 As New System.Drawing.SolidBrush(System.Drawing.Color.FromArgb(190, 印.R, 印.G, 印.B))

                e.Graphics.FillRectangle(透過色, _1px太線, _1px太線, Me.Label1.Width - _1px太線 - _1px太線 - 1, Me.Label1.Height - _1px太線 - _1px太線 - 1)
            End Using
        End If
    End Sub

    Private Sub Label1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Label1.MouseMove

        Dim 今のX As Integer = e.X
        Dim 今のY As Integer = e.Y

        Dim _1px太線 As Integer = 7
        Dim _1px太線_上 As Integer = 3
        マウスオン中 = False
        ' The hover zone excludes 7 pixels at the left and right and 3 at the top and bottom, e.g.
        ' x from 7 to 93 on a 100-wide label; each move repaints to show or clear the panel.
        If _1px太線 <= 今のX And 今のX <= Me.Label1.Width - _1px太線 Then
            If _1px太線_上 <= 今のY And 今のY <= Me.Label1.Height - _1px太線_上 Then
                マウスオン中 = True
                LastHoverAt = Now
            End If
        End If

        Me.Label1.Refresh()
    End Sub

    ''' <summary>
    ''' The pop-up's time starts when it is first shown; the main window's tick hides it after a
    ''' while (MainForm2.CleanupAndWindowOptions.vb).
    ''' </summary>
    Private Sub Form4隅Open_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        OpenedAt = Now
    End Sub

    Public Sub New()
        InitializeComponent()

        AddHandler Me.Load, AddressOf Form4隅Open_Load
    End Sub

End Class

' A small window that follows the mouse and shows its screen coordinates. On load it scales the
' label font and stores the screen size in AppState. On each PollTimer tick it compares the cursor
' with the last position it saw. When the cursor has moved, it updates the text, places itself
' beside the cursor and restarts an idle clock; once five seconds pass without movement, it hides.
Imports System.Math
Imports System.Environment
Imports System.Threading.Thread
Public Class CursorCoordinateForm
    Dim x, y As Integer
    Dim 発生日時 As Date
    Dim 換算係数 As Single
    Private Sub 移動(ByVal sender As Object, ByVal e As System.EventArgs) Handles PollTimer.Tick
        Dim xtmp As Integer
        Dim ytmp As Integer
        Dim tX, tY As Integer
        Dim 時間差 As Long

        xtmp = Cursor.Position.X
        ytmp = Cursor.Position.Y
        If (x = xtmp) = False Or (y = ytmp) = False Then
            x = xtmp
            y = ytmp
            CoordinateLabel.Text = "座標(" & x & "," & y & ")"
            Me.Width = CoordinateLabel.Width
            ' The window goes 2 px to the upper right of the cursor and flips side at the edges.
            ' For example, with the cursor at (1900,10), a width of 94 and a screen 1920 wide,
            ' tX=1902 overflows, so tX becomes 1804; tY=-10 is at most 0, so tY becomes 12.
            tX = xtmp + 2
            tY = ytmp - Height - 2
            If tX + Width >= ScreenWidth Then
                tX = x - Width - 2
            End If
            If tY <= 0 Then
                tY = y + 2
            End If
            Me.Location = New Point(tX, tY)
            発生日時 = Now
            Me.TopMost = True
            Me.Show()
        Else
            時間差 = DateDiff(DateInterval.Second, 発生日時, Now)
            If Not 時間差 >= 5 Then Exit Sub
            Me.Hide()
        End If
    End Sub
    Private Sub Form座標_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        文字フォント設定()
        Me.Size = New Size(94, 18)
        CoordinateLabel.Top = (Me.Height / 2) - (CoordinateLabel.Height / 2)
        ScreenWidth = My.Computer.Screen.Bounds.Width   '最大値
        ScreenHeight = My.Computer.Screen.Bounds.Height  '最大値
    End Sub
    Private Sub 文字フォント設定()
        Dim 計測サイズ As SizeF
        Dim bmp As New Bitmap(96, 96)
        Dim 基準幅, 値 As Single
        Dim g As Graphics = Graphics.FromImage(bmp)
        Using 計測フォント As New Font(" ", 80)
            計測サイズ = g.MeasureString("■", 計測フォント)
        End Using
        g.Dispose()
        bmp.Dispose()
        基準幅 = 156.35416F
        値 = 計測サイズ.Width
        換算係数 = 基準幅 / 値
        値 = Control.DefaultFont.Size * 換算係数
        CoordinateLabel.Font = New Font(Control.DefaultFont.Name, 値)
    End Sub
End Class

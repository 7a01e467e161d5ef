''' <summary>
''' Settings window for a grid overlay that covers the primary screen or its work area, sharing
''' every setting through AppState and drawing into AppState.GridForm. Each setting handler writes
''' its value into AppState and calls RefreshGrid, which rebuilds the bitmap in Bitmap作り, shows a
''' clone of it in the grid's picture box and passes it to SetLayeredBitmap. Scroll bars and numeric
''' up-downs mirror each other: a Scroll event sets the up-down, and that up-down's ValueChanged
''' handler does the work. Load measures the screen, sizes the grid window and clears 初期化Prg, which
''' lets handlers stop returning early. A timer tick compares the work area with the values last
''' seen, and resizes and redraws when they differ.
''' </summary>
Public Class MainForm
    Inherits Form

    ''' <summary>
    ''' Held for the life of the process once WaitOne succeeds in Load, so any later copy that fails
    ''' to acquire it ends at once.
    ''' </summary>
    Public SingleInstanceMutex As System.Threading.Mutex
    ''' <summary>
    ''' True while Load sets the check boxes, so their handlers that test it return early. Load
    ''' clears it before setting the up-down defaults, so those changes do run their handlers and
    ''' redraw.
    ''' </summary>
    Dim 初期化Prg As Boolean = True

    Private Sub Form1_MenuComplete(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.MenuComplete
        ' IsPaused is True only between this form's MenuStart and MenuComplete events.
        AppState.IsPaused = False
    End Sub

    Private Sub Form1_MenuStart(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.MenuStart
        AppState.IsPaused = True
    End Sub

    ''' <summary>
    ''' Draws the grid into a new bitmap of GridWidth x GridHeight pixels. GridCellSize must
    ''' be above zero for the Step loops, and LinesPerDivision must be non-zero for the Mod tests.
    ''' </summary>
    Private Sub Bitmap作り()
        ' The bitmap that is currently shown is skipped here. After Load it is GridBitmap itself,
        ' and the next RefreshGrid disposes it as the old image once the swap is done.
        If AppState.GridBitmap IsNot Nothing AndAlso AppState.GridBitmap IsNot AppState.GridForm.GridPictureBox.Image Then AppState.GridBitmap.Dispose()
        ' GridWidth and GridHeight are set by callers to the work area or screen size plus one
        ' pixel.
        AppState.GridBitmap = New Bitmap(AppState.GridWidth, AppState.GridHeight)
        Dim g As Graphics = Graphics.FromImage(AppState.GridBitmap)
        Dim 線ペン As New Pen(AppState.GridLineColor, AppState.LineThickness)
        Dim 区切りペン As New Pen(AppState.GridAccentColor, AppState.LineThickness)
        ' The border stops at Width-2 and Height-2 because the bitmap is one pixel larger than the
        ' area. For example, a 1920x1040 work area gives a 1921x1041 bitmap, so the right border
        ' sits at x=1919.
        g.DrawRectangle(線ペン, 0, 0, AppState.GridWidth - 2, AppState.GridHeight - 2)

        '線
        Dim 本数 As Integer = 0
        ' Every LinesPerDivision-th line is left out here and drawn in the accent colour by the later
        ' loops. Those loops run second, so accent lines sit on top.
        For i As Integer = 0 To AppState.ScreenWidth Step AppState.GridCellSize
            Dim x As Integer
            ' x is shifted by WorkAreaLeft so that the lines stay on screen multiples of the cell
            ' size when the work area does not start at 0. For example, with cell 20 and
            ' WorkAreaLeft 40, i=60 draws at x=20. Lines with negative x fall outside the bitmap.
            If AppState.WorkAreaOnly And Not (AppState.WorkAreaLeft = 0) Then
                x = i - AppState.WorkAreaLeft
            Else
                x = i
            End If
            If 本数 Mod AppState.LinesPerDivision <> 0 Then g.DrawLine(線ペン, x, 0, x, AppState.GridHeight)
            本数 += 1
        Next

        本数 = 0
        For i As Integer = 0 To AppState.GridHeight Step AppState.GridCellSize
            Dim y As Integer
            ' In work-area mode y is shifted by WorkAreaTop, the same way x is shifted for the
            ' vertical lines.
            If AppState.WorkAreaOnly Then
                y = i - AppState.WorkAreaTop
            Else
                y = i
            End If
            If 本数 Mod AppState.LinesPerDivision <> 0 Then g.DrawLine(線ペン, 0, y, AppState.GridWidth, y)
            本数 += 1
        Next

        '区切り線
        本数 = 0
        For i As Integer = 0 To AppState.ScreenWidth Step AppState.GridCellSize
            Dim x As Integer
            If AppState.WorkAreaOnly Then
                x = i - AppState.WorkAreaLeft
            Else
                x = i
            End If
            If 本数 Mod AppState.LinesPerDivision = 0 Then g.DrawLine(区切りペン, x, 0, x, AppState.GridHeight)
            本数 += 1
        Next

        本数 = 0
        For i As Integer = 0 To AppState.GridHeight Step AppState.GridCellSize
            Dim y As Integer
            If AppState.WorkAreaOnly Then
                y = i - AppState.WorkAreaTop
            Else
                y = i
            End If
            If 本数 Mod AppState.LinesPerDivision = 0 Then g.DrawLine(区切りペン, 0, y, AppState.GridWidth, y)
            本数 += 1
        Next

        ' An accent line is drawn on the right edge only when the area width is a whole number of
        ' divisions. For example, width 1601, cell 20 and division 5 give 1600 Mod 100 = 0, so an
        ' accent line is drawn at x=1599 over the border.
        If (AppState.GridWidth - 1) Mod (AppState.LinesPerDivision * AppState.GridCellSize) = 0 Then
            Dim 右線 As Integer = AppState.GridWidth - 2
            g.DrawLine(区切りペン, 右線, 0, 右線, AppState.GridHeight)
        End If

        ' This follows the right-edge rule for the bottom edge, using GridHeight-1.
        If (AppState.GridHeight - 1) Mod (AppState.LinesPerDivision * AppState.GridCellSize) = 0 Then
            Dim 下線 As Integer = AppState.GridHeight - 2
            g.DrawLine(区切りペン, 0, 下線, AppState.GridWidth, 下線)
        End If

        '横の座標
        Dim 横文字 As String
        Dim 横サイズ As SizeF
        Dim 横値, 文字X, 文字Y, 左値, 左端X, 右端X As Integer

        文字Y = 0
        横サイズ = g.MeasureString(CStr(AppState.GridWidth), DefaultFont)
        横文字 = "*" & CStr(AppState.GridWidth)
        横値 = AppState.ScreenWidth
        文字Y = 0
        ' The right-end label shows the full screen width when the work area has a left offset,
        ' placed by screen coordinates. Otherwise it shows the work-area width, GridWidth-1. Its
        ' left x becomes 右端X, the limit for the scale numbers.
        If AppState.WorkAreaOnly Then
            If AppState.WorkAreaLeft <> 0 Then
                横値 = AppState.ScreenWidth
                横文字 = "/" & CStr(横値)
                横サイズ = g.MeasureString(横文字, DefaultFont)
                文字X = CInt(AppState.ScreenWidth - 横サイズ.Width - AppState.WorkAreaLeft)
            Else
                横値 = AppState.GridWidth
                横文字 = "/" & CStr(横値 - 1)
                横サイズ = g.MeasureString(横文字, DefaultFont)
                文字X = CInt(AppState.GridWidth - 横サイズ.Width)
            End If
        Else
            横値 = AppState.ScreenWidth
            横文字 = "/" & CStr(横値)
            横サイズ = g.MeasureString(横文字, DefaultFont)
            文字X = CInt(AppState.ScreenWidth - 横サイズ.Width)
        End If
        右端X = 文字X

        ' Four black copies offset by one pixel in each direction, then white on top, give an
        ' outlined label that is readable on light or dark backgrounds.
        g.DrawString(横文字, DefaultFont, Brushes.Black, 文字X - 1, 文字Y + 2 - 0)
        g.DrawString(横文字, DefaultFont, Brushes.Black, 文字X + 1, 文字Y + 2 - 0)
        g.DrawString(横文字, DefaultFont, Brushes.Black, 文字X - 0, 文字Y + 2 - 1)
        g.DrawString(横文字, DefaultFont, Brushes.Black, 文字X - 0, 文字Y + 2 + 1)
        g.DrawString(横文字, DefaultFont, Brushes.White, 文字X, 文字Y + 2)

        左値 = AppState.WorkAreaLeft
        ' 文字X works out to 0 in both branches. Only 左値 differs: it is WorkAreaLeft in work-area
        ' mode and 0 otherwise.
        If AppState.WorkAreaOnly Then
            文字X = (0 - AppState.WorkAreaLeft) * 0
            左値 = AppState.WorkAreaLeft
            横文字 = "/" & CStr(左値)
            横サイズ = g.MeasureString(横文字, DefaultFont)
        Else
            文字X = 0
            左値 = 0
            横文字 = "/" & CStr(左値)
            横サイズ = g.MeasureString(横文字, DefaultFont)
        End If
        左端X = 文字X

        ' With no left offset no "/0" label is drawn. 左端X still stays 0 as the left limit for the
        ' scale numbers.
        If 左値 <> 0 Then
            g.DrawString(横文字, DefaultFont, Brushes.Black, 文字X - 1, 文字Y + 2 - 0)
            g.DrawString(横文字, DefaultFont, Brushes.Black, 文字X + 1, 文字Y + 2 - 0)
            g.DrawString(横文字, DefaultFont, Brushes.Black, 文字X - 0, 文字Y + 2 - 1)
            g.DrawString(横文字, DefaultFont, Brushes.Black, 文字X - 0, 文字Y + 2 + 1)
            g.DrawString(横文字, DefaultFont, Brushes.White, 文字X, 文字Y + 2)
        End If

        ' One number is placed per division, in screen coordinates, right-aligned so it ends about
        ' 2 px right of its accent line.
        For 横位置 As Integer = 0 To AppState.ScreenWidth Step AppState.LinesPerDivision * AppState.GridCellSize
            Dim 目盛り As Integer = 横位置
            横サイズ = g.MeasureString(CStr(目盛り), DefaultFont)
            If AppState.WorkAreaOnly Then
                文字X = CInt(横位置 + 2 - AppState.WorkAreaLeft - 横サイズ.Width)
            Else
                文字X = CInt(横位置 + 2 - 横サイズ.Width)
            End If
            ' A number is drawn only when it clears both end labels by its own width plus 15 px.
            ' For example, with a 20 px wide number, 左端X 0 and a 100 px division, position 0 gives
            ' 文字X=-18 and is skipped, while position 100 gives 82, which is at least 35, so it is
            ' drawn.
            If 左端X + 横サイズ.Width + 15 <= 文字X And 文字X <= 右端X - 横サイズ.Width - 15 Then
                g.DrawString(CStr(目盛り), DefaultFont, Brushes.Black, 文字X - 1, 2)
                g.DrawString(CStr(目盛り), DefaultFont, Brushes.Black, 文字X + 1, 2)
                g.DrawString(CStr(目盛り), DefaultFont, Brushes.Black, 文字X - 0, 1)
                g.DrawString(CStr(目盛り), DefaultFont, Brushes.Black, 文字X - 0, 3)
                g.DrawString(CStr(目盛り), DefaultFont, Brushes.White, 文字X, 2)
            End If
        Next

        '縦の座標
        Dim 縦文字 As String
        Dim 縦サイズ As SizeF
        Dim 縦値, 縦X, 縦Y, 上値, 上端Y, 下端Y As Integer

        縦文字 = "5678"
        縦サイズ = g.MeasureString(横文字, DefaultFont)
        縦値 = AppState.ScreenHeight
        文字Y = 20
        ' The bottom label follows the right-label rule: screen height shifted by WorkAreaTop when
        ' there is a top offset, otherwise GridHeight-1. Its top y becomes 下端Y.
        If AppState.WorkAreaOnly Then
            If AppState.WorkAreaTop <> 0 Then
                縦値 = AppState.ScreenHeight
                縦文字 = "/" & CStr(縦値)
                縦サイズ = g.MeasureString(縦文字, DefaultFont)
                縦Y = CInt(AppState.ScreenHeight - 縦サイズ.Height - AppState.WorkAreaTop)
            Else
                縦値 = AppState.GridHeight - 1
                縦文字 = "/" & CStr(縦値)
                縦サイズ = g.MeasureString(縦文字, DefaultFont)
                縦Y = CInt(AppState.GridHeight - 1 - 縦サイズ.Height)
            End If
        Else
            縦値 = AppState.ScreenHeight
            縦文字 = "/" & CStr(縦値)
            縦サイズ = g.MeasureString(縦文字, DefaultFont)
            縦Y = CInt(AppState.ScreenHeight - 縦サイズ.Height)
        End If
        下端Y = 縦Y

        ' 縦X is never assigned in this method, so as a local Integer it stays 0 and the vertical
        ' labels sit at the left edge.
        g.DrawString(縦文字, DefaultFont, Brushes.Black, 縦X - 1, 縦Y + 2 - 0)
        g.DrawString(縦文字, DefaultFont, Brushes.Black, 縦X + 1, 縦Y + 2 - 0)
        g.DrawString(縦文字, DefaultFont, Brushes.Black, 縦X - 0, 縦Y + 2 - 1)
        g.DrawString(縦文字, DefaultFont, Brushes.Black, 縦X - 0, 縦Y + 2 + 1)
        g.DrawString(縦文字, DefaultFont, Brushes.White, 縦X, 縦Y + 2)

        上値 = AppState.WorkAreaTop
        If AppState.WorkAreaOnly Then
            縦Y = (0 - AppState.WorkAreaTop) * 0
            上値 = AppState.WorkAreaTop
            縦文字 = "/" & CStr(上値)
            縦サイズ = g.MeasureString(縦文字, DefaultFont)
        Else
            縦Y = 0
            上値 = 0
            縦文字 = "/" & CStr(上値)
            縦サイズ = g.MeasureString(縦文字, DefaultFont)
        End If
        上端Y = 縦Y

        ' As on the left, a top label appears only when WorkAreaTop is non-zero.
        If 上値 <> 0 Then
            g.DrawString(縦文字, DefaultFont, Brushes.Black, 縦X - 1, 縦Y + 2 - 0)
            g.DrawString(縦文字, DefaultFont, Brushes.Black, 縦X + 1, 縦Y + 2 - 0)
            g.DrawString(縦文字, DefaultFont, Brushes.Black, 縦X - 0, 縦Y + 2 - 1)
            g.DrawString(縦文字, DefaultFont, Brushes.Black, 縦X - 0, 縦Y + 2 + 1)
            g.DrawString(縦文字, DefaultFont, Brushes.White, 縦X, 縦Y + 2)
        End If

        ' One number is placed per division down the left side, shifted by WorkAreaTop in
        ' work-area mode and raised by one text height so that it sits above its accent line.
        For 縦位置 As Integer = 0 To AppState.ScreenHeight Step AppState.LinesPerDivision * AppState.GridCellSize
            Dim 縦目盛り As Integer = 縦位置
            縦サイズ = g.MeasureString(CStr(縦目盛り), DefaultFont)
            縦Y = 縦位置 + 2
            If AppState.WorkAreaOnly Then
                縦Y = CInt(縦位置 + 2 - AppState.WorkAreaTop - 横サイズ.Height)
            Else
                縦Y = CInt(縦位置 + 2 - 横サイズ.Height)
            End If
            ' This is the same clearance rule as for the top row: the text height plus 15 px from
            ' both the top and bottom labels.
            If 上端Y + 縦サイズ.Height + 15 <= 縦Y And 縦Y <= 下端Y - 縦サイズ.Height - 15 Then
                g.DrawString(CStr(縦位置), DefaultFont, Brushes.Black, 2, 縦Y - 1)
                g.DrawString(CStr(縦位置), DefaultFont, Brushes.Black, 2, 縦Y + 1)
                g.DrawString(CStr(縦位置), DefaultFont, Brushes.Black, 1, 縦Y - 0)
                g.DrawString(CStr(縦位置), DefaultFont, Brushes.Black, 3, 縦Y - 0)
                g.DrawString(CStr(縦位置), DefaultFont, Brushes.White, 2, 縦Y)
            End If
        Next
        線ペン.Dispose() : 区切りペン.Dispose() : g.Dispose()
    End Sub

    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        ' The named mutex is shared across processes. WaitOne(0) returns at once, and if another
        ' instance owns the mutex this one closes its handle and ends.
        SingleInstanceMutex = New System.Threading.Mutex(False, "Hougansi140409")
        If SingleInstanceMutex.WaitOne(0, False) = False Then
            SingleInstanceMutex.Close()
            End
        End If

        ' The OS is checked before any window work, so that on XP the message box shows and the
        ' app ends before the grid appears.
        OS調べる()

        If AppState.WindowsVersion = "XP" Then MsgBox("このソフトはXPでは使用できません") : End

        ' Full screen size and work-area origin are kept in AppState because Bitmap作り uses them to
        ' align lines and labels to screen coordinates.
        AppState.ScreenWidth = System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width
        AppState.ScreenHeight = System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height

        AppState.WorkAreaLeft = System.Windows.Forms.Screen.PrimaryScreen.WorkingArea.X
        AppState.WorkAreaTop = System.Windows.Forms.Screen.PrimaryScreen.WorkingArea.Y

        ' The grid window is shown nearly invisible at 0.01 opacity while it is moved and sized.
        ' 透明度設定 later fades it in.
        AppState.GridForm.Opacity = 0.01
        AppState.GridForm.Show()
        Dim rcWork As Rectangle = System.Windows.Forms.Screen.PrimaryScreen.WorkingArea
        ' The grid window starts over the work area, plus one pixel in each direction, matching
        ' the one-pixel margin that Bitmap作り expects.
        AppState.GridWidth = rcWork.Width + 1 : AppState.GridHeight = rcWork.Height + 1 : AppState.GridForm.Left = rcWork.Left : AppState.GridForm.Top = rcWork.Top : AppState.GridForm.Width = AppState.GridWidth : AppState.GridForm.Height = AppState.GridHeight : AppState.GridForm.GridPictureBox.Width = AppState.GridWidth : AppState.GridForm.GridPictureBox.Height = AppState.GridHeight

        AppState.GridBitmap = New Bitmap(AppState.GridWidth, AppState.GridHeight)

        ' These values seed the change detection in タイマー, so the first tick finds no change.
        AppState.LastWorkAreaWidth = System.Windows.Forms.Screen.PrimaryScreen.WorkingArea.Width
        AppState.LastWorkAreaHeight = System.Windows.Forms.Screen.PrimaryScreen.WorkingArea.Height
        AppState.LastWorkAreaLeft = System.Windows.Forms.Screen.PrimaryScreen.WorkingArea.Left
        AppState.LastWorkAreaTop = System.Windows.Forms.Screen.PrimaryScreen.WorkingArea.Top

        ' These are set while 初期化Prg is still True, so the work-area handler returns early. The
        ' grid check box handler has no such test and shows the grid here.
        GridCheckBox.Checked = True : WorkAreaCheckBox.Checked = True
        LineColorButton.BackColor = AppState.GridLineColor : LineColorButton.ForeColor = AppState.GridLineColor
        DivisionColorButton.BackColor = AppState.GridAccentColor : DivisionColorButton.ForeColor = AppState.GridAccentColor

        SamplePictureBox.Width += 1 : SamplePictureBox.Height += 1

        初期化Prg = False

        ' These are set after 初期化Prg is cleared, so each one that changes the value runs its
        ' handler. Width 20 also caps thickness at Int(20/2)=10.
        ThicknessUpDown.Value = 1
        DivisionWidthUpDown.Value = 5
        WidthUpDown.Value = 20

        ' The bitmap itself, not a clone, is assigned here. The check at the top of Bitmap作り then
        ' keeps it alive until RefreshGrid disposes it as the old image.
        AppState.GridForm.Show() : Bitmap作り() : AppState.GridForm.GridPictureBox.Image = AppState.GridBitmap : 透明度設定()

        ' 50 matches the opacity where the fade in 透明度設定 ends. Its handler then stores GridOpacity
        ' and redraws.
        OpacityUpDown.Value = 50

        Me.Show()

        ' The startup dialog is modal, so Load does not finish until the user closes it.
        Dim dlg As New StartupCheckForm

        dlg.ShowDialog()

    End Sub

    ''' <summary>
    ''' The grid fades from 0 to 100 percent opacity, then back down to For_wait percent, with a 10
    ''' ms sleep per step. This blocks the UI thread for about 1.5 seconds.
    ''' </summary>
    Private Sub 透明度設定()

        Dim For_wait As Single = 50

        '表示透明度Ａ
        For i As Integer = 0 To 100 Step 1
            AppState.GridForm.Opacity = i / 100
            System.Threading.Thread.Sleep(10)
        Next

        '表示透明度Ｂ
        For i As Integer = 100 To For_wait Step -1
            AppState.GridForm.Opacity = i / 100
            System.Threading.Thread.Sleep(10)
        Next

    End Sub

    Private Sub CheckBox方眼紙表示_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GridCheckBox.CheckedChanged
        ' This handler has no 初期化Prg test, so it also runs when Load checks the box. Showing the
        ' grid also puts this window topmost.
        If Me.GridCheckBox.Checked Then
            AppState.GridForm.Show() : Me.TopMost = True
        Else : AppState.GridForm.Hide()
        End If
    End Sub

    ''' <summary>
    ''' The picture box gets a clone, so that the next Bitmap作り can dispose and replace GridBitmap
    ''' without touching the displayed image. The previous displayed image is disposed only after
    ''' the swap.
    ''' </summary>
    Sub RefreshGrid()
        Bitmap作り()
        Dim 旧画像 As Image = AppState.GridForm.GridPictureBox.Image
        AppState.GridForm.GridPictureBox.Image = CType(AppState.GridBitmap.Clone, Image)
        If 旧画像 IsNot Nothing Then 旧画像.Dispose()
        AppState.GridForm.GridPictureBox.Refresh() : AppState.GridForm.Refresh()
        ' The layered window receives GridBitmap itself, not the clone.
        AppState.GridForm.SetLayeredBitmap(AppState.GridBitmap)
    End Sub

    Private Sub NumericUpDown幅_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles WidthUpDown.ValueChanged
        If 初期化Prg Then Exit Sub
        AppState.GridCellSize = System.Convert.ToInt32(WidthUpDown.Value)

        ' WidthScrolling is True only while the scroll bar is driving this change. Skipping the
        ' write-back here avoids fighting the scroll in progress.
        If AppState.WidthScrolling = False Then WidthScrollBar.Value = AppState.GridCellSize
        ' Thickness is capped at half the cell, rounded down by Int. For example, cell 20 allows
        ' 10 and cell 15 allows 7.
        ThicknessUpDown.Maximum = Int(AppState.GridCellSize / 2)
        ThicknessScrollBar.Maximum = Int(AppState.GridCellSize / 2)

        RefreshGrid()
    End Sub

    Private Sub HScrollBar幅_Scroll(ByVal sender As Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles WidthScrollBar.Scroll
        If 初期化Prg Then Exit Sub

        ' The flag is raised around the assignment because the up-down's ValueChanged handler runs
        ' inside it and must not write back to the bar being scrolled.
        AppState.WidthScrolling = True
        WidthUpDown.Value = WidthScrollBar.Value
        AppState.WidthScrolling = False
    End Sub

    Private Sub NumericUpDown区切り幅_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DivisionWidthUpDown.ValueChanged
        If 初期化Prg Then Exit Sub

        'NumericUpDown
        AppState.LinesPerDivision = System.Convert.ToInt32(DivisionWidthUpDown.Value)

        ' Setting a ScrollBar's Value from code does not raise Scroll, so this write-back does not
        ' loop back into the Scroll handler.
        DivisionScrollBar.Value = AppState.LinesPerDivision

        RefreshGrid()
    End Sub

    Private Sub HScrollBar区切り幅_Scroll(ByVal sender As Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles DivisionScrollBar.Scroll
        If 初期化Prg Then Exit Sub

        DivisionWidthUpDown.Value = DivisionScrollBar.Value
    End Sub

    Private Sub Button幅色_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LineColorButton.Click

        ' On Cancel the colour and the grid are left unchanged.
        If LineColorDialog.ShowDialog = DialogResult.Cancel Then Exit Sub

        AppState.GridLineColor = LineColorDialog.Color
        RefreshGrid()

        ' Setting ForeColor equal to BackColor hides the button's own text, and the Paint handler
        ' draws the outlined caption instead.
        LineColorButton.ForeColor = AppState.GridLineColor
        LineColorButton.BackColor = AppState.GridLineColor

        ' The sample is repainted so that it shows the new line colour.
        SamplePictureBox.Refresh()

    End Sub

    ''' <summary>
    ''' The caption is drawn in the grid line colour with a halo that contrasts with it.
    ''' </summary>
    Private Sub Button幅色_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles LineColorButton.Paint
        Dim frt As New Font(" ", 16)
        Dim tekisutu As String = LineColorButton.Text
        Dim mozi大きさ As SizeF

        mozi大きさ = e.Graphics.MeasureString(tekisutu, frt)

        Dim Xi, Yi As Integer

        Xi = (LineColorButton.Width - mozi大きさ.Width) / 2
        Yi = (LineColorButton.Height - mozi大きさ.Height) / 2 + 1

        Dim myColor As Color = AppState.GridLineColor
        Dim r, g, b As Integer

        r = myColor.R : g = myColor.G : b = myColor.B
        ' The halo colour comes from the sum of R, G and B. Navy (0,0,128) sums to 128, below 384,
        ' so it gets a white halo. Yellow (255,255,0) sums to 510, so it gets grey 50.
        If r + g + b < 384 Then
            r = 255 : g = 255 : b = 255
        Else : r = 50 : g = 50 : b = 50
        End If

        myColor = Color.FromArgb(255, r, g, b)
        Dim 縁ブラシ As New SolidBrush(myColor)
        Dim 文字ブラシ As New SolidBrush(AppState.GridLineColor)

        ' Twelve halo copies are drawn: a one-pixel ring in eight directions, then two-pixel
        ' offsets in four, with the coloured text last on top.
        e.Graphics.DrawString(tekisutu, frt, 縁ブラシ, Xi - 1, Yi - 0)
        e.Graphics.DrawString(tekisutu, frt, 縁ブラシ, Xi + 1, Yi - 0)
        e.Graphics.DrawString(tekisutu, frt, 縁ブラシ, Xi + 0, Yi - 1)
        e.Graphics.DrawString(tekisutu, frt, 縁ブラシ, Xi - 0, Yi + 1)

        e.Graphics.DrawString(tekisutu, frt, 縁ブラシ, Xi - 1, Yi - 1)
        e.Graphics.DrawString(tekisutu, frt, 縁ブラシ, Xi + 1, Yi + 1)
        e.Graphics.DrawString(tekisutu, frt, 縁ブラシ, Xi + 1, Yi - 1)
        e.Graphics.DrawString(tekisutu, frt, 縁ブラシ, Xi - 1, Yi + 1)


        e.Graphics.DrawString(tekisutu, frt, 縁ブラシ, Xi - 2, Yi - 0)
        e.Graphics.DrawString(tekisutu, frt, 縁ブラシ, Xi + 2, Yi - 0)
        e.Graphics.DrawString(tekisutu, frt, 縁ブラシ, Xi + 0, Yi - 2)
        e.Graphics.DrawString(tekisutu, frt, 縁ブラシ, Xi - 0, Yi + 2)

        e.Graphics.DrawString(tekisutu, frt, 文字ブラシ, Xi, Yi)
        縁ブラシ.Dispose() : 文字ブラシ.Dispose() : frt.Dispose()

    End Sub

    Private Sub Button区切り色_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DivisionColorButton.Click
        If DivisionColorDialog.ShowDialog = DialogResult.Cancel Then Exit Sub
        AppState.GridAccentColor = DivisionColorDialog.Color
        RefreshGrid()

        DivisionColorButton.ForeColor = AppState.GridAccentColor
        DivisionColorButton.BackColor = AppState.GridAccentColor

        SamplePictureBox.Refresh()
    End Sub

    ''' <summary>
    ''' This mirrors Button幅色_Paint for the accent colour.
    ''' </summary>
    Private Sub Button区切り色_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles DivisionColorButton.Paint
        Dim frt As New Font(" ", 16)
        Dim tekisutu As String = DivisionColorButton.Text
        Dim mozi大きさ As SizeF

        mozi大きさ = e.Graphics.MeasureString(tekisutu, frt)

        Dim Xi, Yi As Integer

        Xi = (LineColorButton.Width - mozi大きさ.Width) / 2
        Yi = (LineColorButton.Height - mozi大きさ.Height) / 2 + 1

        Dim myColor As Color = AppState.GridAccentColor
        Dim r, g, b As Integer

        r = myColor.R : g = myColor.G : b = myColor.B
        If r + g + b < 384 Then
            r = 255 : g = 255 : b = 255
        Else : r = 50 : g = 50 : b = 50
        End If

        myColor = Color.FromArgb(255, r, g, b)
        Dim 縁ブラシ As New SolidBrush(myColor)
        Dim 文字ブラシ As New SolidBrush(AppState.GridAccentColor)

        e.Graphics.DrawString(tekisutu, frt, 縁ブラシ, Xi - 1, Yi - 0)
        e.Graphics.DrawString(tekisutu, frt, 縁ブラシ, Xi + 1, Yi - 0)
        e.Graphics.DrawString(tekisutu, frt, 縁ブラシ, Xi + 0, Yi - 1)
        e.Graphics.DrawString(tekisutu, frt, 縁ブラシ, Xi - 0, Yi + 1)

        e.Graphics.DrawString(tekisutu, frt, 縁ブラシ, Xi - 1, Yi - 1)
        e.Graphics.DrawString(tekisutu, frt, 縁ブラシ, Xi + 1, Yi + 1)
        e.Graphics.DrawString(tekisutu, frt, 縁ブラシ, Xi + 1, Yi - 1)
        e.Graphics.DrawString(tekisutu, frt, 縁ブラシ, Xi - 1, Yi + 1)


        e.Graphics.DrawString(tekisutu, frt, 縁ブラシ, Xi - 2, Yi - 0)
        e.Graphics.DrawString(tekisutu, frt, 縁ブラシ, Xi + 2, Yi - 0)
        e.Graphics.DrawString(tekisutu, frt, 縁ブラシ, Xi + 0, Yi - 2)
        e.Graphics.DrawString(tekisutu, frt, 縁ブラシ, Xi - 0, Yi + 2)

        e.Graphics.DrawString(tekisutu, frt, 文字ブラシ, Xi, Yi)
        縁ブラシ.Dispose() : 文字ブラシ.Dispose() : frt.Dispose()

    End Sub

    Private Sub NumericUpDown透明度_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OpacityUpDown.ValueChanged
        If 初期化Prg Then Exit Sub
        'NumericUpDown
        AppState.GridOpacity = System.Convert.ToInt32(OpacityUpDown.Value)
        ' The up-down and the scroll bar are kept in step, and the grid window's Opacity takes the
        ' value as a fraction, so 50 becomes 0.5.
        OpacityScrollBar.Value = AppState.GridOpacity
        AppState.GridForm.Opacity = AppState.GridOpacity / 100
        If AppState.GridOpacity >= 100 Then AppState.GridOpacity = 100
        RefreshGrid()
    End Sub

    Private Sub HScrollBar透明度_Scroll(ByVal sender As Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles OpacityScrollBar.Scroll
        If 初期化Prg Then Exit Sub
        OpacityUpDown.Value = OpacityScrollBar.Value
    End Sub

    Private Sub CheckBox作業領域のみ_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles WorkAreaCheckBox.CheckedChanged
        If 初期化Prg Then Exit Sub

        AppState.WorkAreaOnly = WorkAreaCheckBox.Checked

        ' The grid is hidden while it is resized, then restored to GridOpacity at the end.
        AppState.GridForm.Opacity = 0.01

        ' In work-area mode the window covers the work area at its origin. Otherwise it covers the
        ' full screen bounds, and Nothing assigned to the Integer Left and Top means 0.
        If AppState.WorkAreaOnly Then
            Dim rcWork As Rectangle = System.Windows.Forms.Screen.PrimaryScreen.WorkingArea
            AppState.GridWidth = rcWork.Width + 1 : AppState.GridHeight = rcWork.Height + 1 : AppState.GridForm.Left = rcWork.Left : AppState.GridForm.Top = rcWork.Top
        Else
            Dim rcWork As Rectangle = System.Windows.Forms.Screen.PrimaryScreen.Bounds
            AppState.GridWidth = rcWork.Width + 1 : AppState.GridHeight = rcWork.Height + 1 : AppState.GridForm.Left = Nothing : AppState.GridForm.Top = Nothing
        End If

        AppState.GridForm.Width = AppState.GridWidth : AppState.GridForm.Height = AppState.GridHeight
        AppState.GridForm.GridPictureBox.Width = AppState.GridWidth : AppState.GridForm.GridPictureBox.Height = AppState.GridHeight

        ' This bitmap only needs to be the new size. Bitmap作り disposes it and creates its own on
        ' the next line.
        AppState.GridBitmap.Dispose() : AppState.GridBitmap = New Bitmap(AppState.GridWidth, AppState.GridHeight)

        RefreshGrid()

        ' Opacity is restored from GridOpacity, undoing the 0.01 hide set at the start of this
        ' handler.
        AppState.GridForm.Opacity = AppState.GridOpacity / 100
    End Sub

    Private Sub NumericUpDown太さ_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ThicknessUpDown.ValueChanged
        If 初期化Prg Then Exit Sub

        AppState.LineThickness = System.Convert.ToInt32(ThicknessUpDown.Value)

        ' ThicknessScrollBar mirrors the up-down. Setting it from code raises no Scroll event.
        ThicknessScrollBar.Value = AppState.LineThickness

        RefreshGrid()
    End Sub

    Private Sub HScrollBar太さ_Scroll(ByVal sender As Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles ThicknessScrollBar.Scroll
        If 初期化Prg Then Exit Sub

        ThicknessUpDown.Value = ThicknessScrollBar.Value
    End Sub

    Private Sub Save()
        ' This makes two preview images from the grid area starting at pixel (64,64) and writes
        ' them as PNG files to the current working directory.
        Dim myBitmap64 As New Bitmap(65, 65) '64

        Dim g As Graphics = Graphics.FromImage(myBitmap64)
        ' A new Bitmap starts transparent, and the grid bitmap has no background fill, so white is
        ' painted first to make empty pixels white in the saved file.
        g.FillRectangle(Brushes.White, 0, 0, 96, 96)
        g.DrawImage(AppState.GridBitmap, -64, -64)
        myBitmap64.Save("_方眼紙64.png")

        Dim myBitmap96 As New Bitmap(96, 96) '96
        g.Dispose()
        g = Graphics.FromImage(myBitmap96)
        g.DrawImage(myBitmap64, 16, 16)
        g.FillRectangle(Brushes.White, 0, 0, 96, 96)
        g.DrawImage(AppState.GridBitmap, -64, -64)
        ' The two nested rectangles form a two-pixel blue frame around the 96x96 image.
        g.DrawRectangle(Pens.Blue, 0, 0, 95, 95)
        g.DrawRectangle(Pens.Blue, 1, 1, 93, 93)

        myBitmap96.Save("_方眼紙96.png")
        g.Dispose() : myBitmap64.Dispose() : myBitmap96.Dispose()

    End Sub

    Private Sub ButtonSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveButton.Click
        Save()
    End Sub

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RefreshTimer.Tick
        タイマー()
    End Sub


    ''' <summary>
    ''' On each tick the primary work area is polled. Nothing happens unless its size or position
    ''' differs from the Last* values. On a change the grid is hidden, the new values are stored,
    ''' and the window and bitmap are resized in work-area mode only. Full-screen mode keeps its
    ''' size and is just redrawn.
    ''' </summary>
    Private Sub タイマー()
        Dim sWidth, sHeight As Integer, sLeft, [sTop] As Integer


        sWidth = System.Windows.Forms.Screen.PrimaryScreen.WorkingArea.Width
        sHeight = System.Windows.Forms.Screen.PrimaryScreen.WorkingArea.Height
        sLeft = System.Windows.Forms.Screen.PrimaryScreen.WorkingArea.Left
        [sTop] = System.Windows.Forms.Screen.PrimaryScreen.WorkingArea.Top
        If sWidth = AppState.LastWorkAreaWidth And sHeight = AppState.LastWorkAreaHeight And sLeft = AppState.LastWorkAreaLeft And [sTop] = AppState.LastWorkAreaTop Then Exit Sub Else AppState.GridForm.Opacity = 0.01

        AppState.LastWorkAreaWidth = sWidth
        AppState.LastWorkAreaHeight = sHeight
        AppState.LastWorkAreaLeft = sLeft
        AppState.LastWorkAreaTop = [sTop]

        With Screen.PrimaryScreen '形態判別 
            AppState.ScreenWidth = .Bounds.Width
            AppState.ScreenHeight = .Bounds.Height
            AppState.WorkAreaLeft = .WorkingArea.Left
            AppState.WorkAreaTop = .WorkingArea.Top
        End With

        If AppState.WorkAreaOnly Then
            With AppState.GridForm
                AppState.GridWidth = AppState.LastWorkAreaWidth + 1 : AppState.GridHeight = AppState.LastWorkAreaHeight + 1
                ' The window is first set to the work-area rectangle, then widened by one pixel on
                ' the next line to match GridWidth and GridHeight.
                .Width = AppState.LastWorkAreaWidth : .Height = AppState.LastWorkAreaHeight : .Left = AppState.LastWorkAreaLeft : .Top = AppState.LastWorkAreaTop
                .Width = AppState.GridWidth : .Height = AppState.GridHeight : .GridPictureBox.Width = AppState.GridWidth : .GridPictureBox.Height = AppState.GridHeight
                AppState.GridBitmap.Dispose() : AppState.GridBitmap = New Bitmap(AppState.GridWidth, AppState.GridHeight)
            End With

        End If

        ' Opacity is restored before the redraw, so RefreshGrid repaints a visible window.
        AppState.GridForm.Opacity = AppState.GridOpacity / 100

        RefreshGrid()
    End Sub


    ''' <summary>
    ''' The sample draws a fixed 8-column by 7-row patch in the line colour, with accent lines every
    ''' third column from column 1 and every third row from row 2.
    ''' </summary>
    Private Sub PictureBoxサンプル_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles SamplePictureBox.Paint
        Dim w As Integer = SamplePictureBox.Width
        Dim h As Integer = SamplePictureBox.Height
        Dim 線ペン As New Pen(AppState.GridLineColor)
        Dim 区切りペン As New Pen(AppState.GridAccentColor)

        e.Graphics.DrawRectangle(線ペン, 0, 0, w - 1, h - 1)

        For k = 0 To 8
            ' Int rounds the fractional positions down. For example, w=81 gives x=Int(10.125)=10
            ' for k=1.
            Dim x As Integer = Int(w / 8 * k)
            e.Graphics.DrawLine(線ペン, x, 0, x, h)
        Next

        For k = 0 To 7
            Dim y As Integer = Int(h / 7 * k)
            e.Graphics.DrawLine(線ペン, 0, y, w, y)
        Next

        For k = 1 To 8 Step 3
            Dim x As Integer = Int(w / 8 * k)
            e.Graphics.DrawLine(区切りペン, x, 0, x, h)
        Next

        For k = 2 To 7 Step 3
            Dim y As Integer = Int(h / 7 * k)
            e.Graphics.DrawLine(区切りペン, 0, y, w, y)
        Next
        線ペン.Dispose() : 区切りペン.Dispose()

    End Sub

    ''' <summary>
    ''' Reads only the major and minor parts of the version string. For example, "6.1.7601"
    ''' gives Windows7, and "10.0..." reads as 10 and 0, giving 不明.
    ''' </summary>
    Private Sub OS調べる()
        Dim OS_Ver As String = My.Computer.Info.OSVersion
        Dim Ver_小数点上 As Integer
        Ver_小数点上 = CInt(Split(OS_Ver, ".")(0))
        Dim Ver_小数点下 As Integer
        Ver_小数点下 = CInt(Split(OS_Ver, ".")(1))

        Dim OS As String = "不明"

        ' A major version of 5 is treated as XP whatever the minor part is. The result is stored
        ' for the XP check in Load.
        If Ver_小数点上 = 5 Then OS = "XP"
        If Ver_小数点上 = 6 And Ver_小数点下 = 0 Then OS = "Vista"
        If Ver_小数点上 = 6 And Ver_小数点下 = 1 Then OS = "Windows7"
        If Ver_小数点上 = 6 And Ver_小数点下 = 2 Then OS = "Windows8"
        AppState.WindowsVersion = OS
    End Sub

    Private Sub Button閉じる_Click(sender As System.Object, e As System.EventArgs) Handles CloseButton.Click
        ' The close button only minimizes this window. The grid and coordinate windows stay as
        ' they are.
        Me.WindowState = FormWindowState.Minimized
    End Sub

    Private Sub Button終了_Click(sender As System.Object, e As System.EventArgs) Handles ExitButton.Click
        ' The grid window's timer is stopped before the windows close, and End then terminates the
        ' process.
        AppState.GridForm.RefreshTimer.Enabled = False : AppState.GridForm.Close()
        Me.Close()
        End
    End Sub

    Private Sub 座標表示チェック_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles CoordinateCheckBox.CheckedChanged
        If CoordinateCheckBox.Checked Then
            ' The coordinate window's PollTimer runs only while that window is shown.
            AppState.CoordinateForm.PollTimer.Enabled = True
            AppState.CoordinateForm.Show()
        Else : AppState.CoordinateForm.PollTimer.Enabled = False : AppState.CoordinateForm.Hide()
        End If
    End Sub

    Private Sub Form1_MouseEnter(sender As Object, e As System.EventArgs) Handles Me.MouseEnter
        ' Moving the mouse onto this form puts the coordinate window topmost.
        AppState.CoordinateForm.TopMost = True
    End Sub
End Class

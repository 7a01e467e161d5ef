''' <summary>
''' Shows a text window whose font size, word wrap, top-most state and size the user can change. On
''' load, subform同期処理 lays out every control from fixed coordinates scaled by _sizeScale (fonts also
''' by _fontScale), and the window is placed up and left of MainForm. The trackbar or FontSizeButton
''' sets 文字サイズ and rebuilds DescriptionBox's font from ベースフォント名. A corner label appears when the
''' user presses near the text box's lower right. Its mouse events resize the form from a snapshot
''' taken at mouse-down, and RefreshTimer hides it once 時間T is over five seconds old.
''' </summary>
Public Class DescriptionForm

    ''' <summary>
    ''' Current point size for DescriptionBox. Load overwrites it with the box's font size; the
    ''' trackbar and FontSizeButton change it after that.
    ''' </summary>
    Private 文字サイズ As Integer = 12
    ''' <summary>
    ''' Font family kept whenever only the size changes, so resizing the text never switches family.
    ''' </summary>
    Private ベースフォント名 As String = Control.DefaultFont.Name
    ''' <summary>
    ''' Extra left shift for FontSizeButton on ResizeEnd; nothing in this class changes it from 0.
    ''' </summary>
    Private 文字サイズ補正 As Integer = 0
    ''' <summary>
    ''' Multipliers applied to layout coordinates and font sizes; Load resets both to 1.0.
    ''' </summary>
    Public _fontScale As Single = 1.0
    Public _sizeScale As Single = 1.0
    ''' <summary>
    ''' Becomes True after a trackbar Scroll and False when the mouse enters the trackbar, so
    ''' MouseLeave reapplies the font only if the slider moved during that visit.
    ''' </summary>
    Private トラックバ反応許可 As Boolean = False
    ''' <summary>
    ''' Form bounds snapshot that the corner drag measures its new size from.
    ''' </summary>
    Private フォームサイズＸ As Integer
    Private フォームサイズＹ As Integer
    Private フォームサイズ幅 As Integer
    Private フォームサイズ高 As Integer
    ''' <summary>
    ''' Mouse position at drag start, in form client coordinates (label-relative event position plus
    ''' the label's offset).
    ''' </summary>
    Private マウス位置Ｘ As Integer
    Private マウス位置Ｙ As Integer
    ''' <summary>
    ''' Guard that stops subform同期処理 from running inside itself.
    ''' </summary>
    Private 拡大中 As Boolean = False
    Private サイズイベント回数 As Integer
    Private サイズイベント中 As Integer = 0
    ''' <summary>
    ''' Last text box size computed during a drag; MouseUp applies it again.
    ''' </summary>
    Private 前終了サイズＸ As Integer
    Private 前終了サイズＹ As Integer
    Private ドラッグ中 As Boolean = False
    ''' <summary>
    ''' Time of the last corner-label activity; RefreshTimer hides the corner five seconds after it.
    ''' </summary>
    Private 時間T As Date = Now()

    Private Sub DescriptionForm_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Tells the main window this window is closed and enables its help buttons again.
        My.Forms.MainForm.HelpWindowOpen = False
        My.Forms.MainForm.SetHelpButtonsEnabled(True)
    End Sub


    Private Sub DescriptionForm_Load(sender As Object, e As System.EventArgs) Handles Me.Load


        ' Uses the executable's icon, or the icon associated with ReadMe.txt if that file exists
        ' in the startup folder.
        Icon = System.Drawing.Icon.ExtractAssociatedIcon(Application.ExecutablePath)
        Dim アイコンファイル As String = Application.StartupPath & "\ReadMe.txt"
        If System.IO.File.Exists(アイコンファイル) Then
            Icon = System.Drawing.Icon.ExtractAssociatedIcon(アイコンファイル)
        End If

        '最初の文字サイズ検出
        文字サイズ = DescriptionBox.Font.Size
        ベースフォント名 = DescriptionBox.Font.Name

        ' Both scales are reset so the layout below uses its scale-1 coordinates.
        _fontScale = 1.0
        _sizeScale = 1.0
        If _sizeScale <= 1.0 Then _sizeScale = 1.0
        ' The outer size is saved here and restored after layout, so the ClientSize set in
        ' subform同期処理 does not change the window's size.
        Dim フォームサイズ As Size = Me.Size
        ' 文字サイズ was read before this call replaces the box font with 17.25 pt, so the trackbar
        ' starts from the earlier size.
        subform同期処理()
        FontSizeButton.Location = New System.Drawing.Point(DescriptionBox.Width - FontSizeButton.Width, 0)
        ' The trackbar takes over the top-right corner, so the button stays hidden.
        FontSizeButton.Visible = False
        FontSizeTrackBar.Location = New System.Drawing.Point(DescriptionBox.Width - FontSizeTrackBar.Width, 0)
        Dim 文字サイズ補正値 As Integer = 0
        ' Assigning a Value outside the trackbar's Minimum..Maximum throws. Each rejected attempt
        ' raises the value by one, so a size below Minimum climbs to it. At scale 1 and size 12
        ' the first try is 12.
        Do
            Try
                FontSizeTrackBar.Value = Int((文字サイズ / _fontScale) / _sizeScale) + 文字サイズ補正値
                Exit Do
            Catch ex As Exception
                文字サイズ補正値 += 1
            End Try
        Loop
        Me.Size = フォームサイズ
        ' Places the window 32 pixels left of and above MainForm. If MainForm is within 8 pixels
        ' of the screen top, this window is pinned to the top.
        Me.Location = My.Forms.MainForm.Location
        Me.Left -= 32
        Me.Top -= 32
        If My.Forms.MainForm.Top <= 8 Then Me.Top = 0
        フォームサイズＸ = Left
        フォームサイズＹ = Top
        フォームサイズ幅 = Width
        フォームサイズ高 = Height
        ' At scale 1 (client 666x201, corner label 80x80, mark 10x8), the corner goes to
        ' (586,121). The mark's right edge then sits at the corner's centre line: x = 586+40-10 =
        ' 616 and y = 121+40-4 = 157.
        Dim Ｘ座標 As Integer = ClientSize.Width - DragSizeLabel.Width
        Dim Ｙ座標 As Integer = ClientSize.Height - DragSizeLabel.Height
        DragSizeLabel.Location = New System.Drawing.Point(Ｘ座標, Ｙ座標)
        Ｘ座標 = DragSizeLabel.Left + ((DragSizeLabel.Width / 2)) - MarkLabel.Width
        Ｙ座標 = DragSizeLabel.Top + ((DragSizeLabel.Height / 2)) - (MarkLabel.Height / 2)
        MarkLabel.Location = New System.Drawing.Point(Ｘ座標, Ｙ座標)
        ' The corner stays hidden until the text box is pressed near its lower right.
        DragSizeLabel.Visible = False
        DescriptionBox.SelectionStart = 1
        DescriptionBox.SelectionLength = 1
        DescriptionBox.Refresh()
        DescriptionBox.Focus()

    End Sub

    Private Sub DescriptionForm_ResizeEnd(sender As Object, e As System.EventArgs) Handles Me.ResizeEnd

        ' The text box fills the client area below a top strip as tall as FontSizeButton (48 at
        ' scale 1).
        DescriptionBox.Size = New Size(ClientSize.Width, ClientSize.Height - FontSizeButton.Height)
        FontSizeButton.Location = New System.Drawing.Point(DescriptionBox.Width - FontSizeButton.Width - 文字サイズ補正, 0)
        FontSizeTrackBar.Location = New System.Drawing.Point(DescriptionBox.Width - FontSizeTrackBar.Width, 0)
        ' Keeps FontSizeLabel directly left of the trackbar, at its current Top.
        FontSizeLabel.Location = New System.Drawing.Point(DescriptionBox.Width - FontSizeTrackBar.Width - FontSizeLabel.Width, FontSizeLabel.Top)
        時間T = Now()
        ' A maximized window cannot be drag-resized, so both corner labels are hidden. Otherwise
        ' the mark is shown and both labels are re-anchored to the new corner.
        If WindowState = System.Windows.Forms.FormWindowState.Maximized Then
            MarkLabel.Visible = False
            DragSizeLabel.Visible = False
        Else
            MarkLabel.Visible = True
            Dim Ｘ座標 As Integer = ClientSize.Width - DragSizeLabel.Width
            Dim Ｙ座標 As Integer = ClientSize.Height - DragSizeLabel.Height
            DragSizeLabel.Location = New System.Drawing.Point(Ｘ座標, Ｙ座標)
            Ｘ座標 = DragSizeLabel.Left + ((DragSizeLabel.Width / 2)) - MarkLabel.Width
            Ｙ座標 = DragSizeLabel.Top + ((DragSizeLabel.Height / 2)) - (MarkLabel.Height / 2)
            MarkLabel.Location = New System.Drawing.Point(Ｘ座標, Ｙ座標)
        End If

    End Sub

    Private Sub FontSizeButton_Click(sender As Object, e As EventArgs) Handles FontSizeButton.Click


    End Sub

    Private Sub FontSizeButton_MouseDown(sender As System.Object, e As System.Windows.Forms.MouseEventArgs) Handles FontSizeButton.MouseDown

        ' The step grows with the press's distance from the button centre, 0 to 8 points. For
        ' width 96, x=40 gives |(40-48)/96*16| = 1.33, which becomes 1. x=8 gives 6.67, which
        ' rounds to 7 and jumps straight to the limit. The left half enlarges and the right half
        ' shrinks, clamped to 9..40 times _fontScale.
        Const 文字サイズ標準値 As Integer = 40
        Const 文字サイズ最小値 As Integer = 9
        Dim Ｍｘ As Integer = e.X
        Dim ポイント値 As Integer = Math.Abs(((Ｍｘ - (FontSizeButton.Width / 2)) / (FontSizeButton.Width) * 16))
        If Ｍｘ < (FontSizeButton.Width / 2) Then
            文字サイズ += (ポイント値)
            If ポイント値 >= 7 Then 文字サイズ = 文字サイズ標準値
            If 文字サイズ > 文字サイズ標準値 * _fontScale Then 文字サイズ = 文字サイズ標準値 * _fontScale
        Else
            文字サイズ -= (ポイント値)
            If ポイント値 >= 7 Then 文字サイズ = 文字サイズ最小値
            If 文字サイズ < 文字サイズ最小値 * _fontScale Then 文字サイズ = 文字サイズ最小値 * _fontScale
        End If
        ' The new Font takes only family and size, so any previous style is dropped.
        DescriptionBox.Font = New Font(ベースフォント名, 文字サイズ)
    End Sub

    Private Sub TopMostCheckBox_CheckedChanged(sender As Object, e As System.EventArgs) Handles TopMostCheckBox.CheckedChanged
        TopMost = TopMostCheckBox.Checked
    End Sub

    Private Sub DescriptionForm_StyleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.StyleChanged

    End Sub

    Private Sub DescriptionForm_SizeChanged(sender As Object, e As EventArgs) Handles Me.SizeChanged


        ' SizeChanged reuses the ResizeEnd layout, so controls follow every size change, including
        ' maximizing and the Me.Size set during a drag.
        DescriptionForm_ResizeEnd(sender, e)

    End Sub

    Private Sub FontSizeTrackBar_MouseEnter(sender As Object, e As System.EventArgs) Handles FontSizeTrackBar.MouseEnter
        トラックバ反応許可 = False
    End Sub

    Private Sub FontSizeTrackBar_MouseLeave(sender As Object, e As System.EventArgs) Handles FontSizeTrackBar.MouseLeave
        If Not トラックバ反応許可 Then Exit Sub
        DescriptionBox.Font = New Font(ベースフォント名, 文字サイズ)
        DescriptionBox.Refresh()
    End Sub

    Private Sub FontSizeTrackBar_Scroll(sender As Object, e As System.EventArgs) Handles FontSizeTrackBar.Scroll
        文字サイズ = FontSizeTrackBar.Value * _fontScale * _sizeScale
        Static 処理中 As Boolean = False
        If 処理中 Then Exit Sub
        処理中 = True
        DescriptionBox.Font = New Font(ベースフォント名, 文字サイズ)
        DescriptionBox.Refresh()

        トラックバ反応許可 = True
        処理中 = False
    End Sub

    Private Sub WordWrapCheckBox_CheckedChanged(sender As Object, e As System.EventArgs) Handles WordWrapCheckBox.CheckedChanged
        DescriptionBox.WordWrap = WordWrapCheckBox.Checked
    End Sub

    Private Sub subform同期処理()

        ' Each coordinate is the scale-1 layout times _sizeScale, and each font size is also
        ' multiplied by _fontScale.
        If 拡大中 Then Exit Sub
        拡大中 = True
        'Formサイズ
        Me.ClientSize = New Size(CInt(666 * _sizeScale), CInt(201 * _sizeScale))
        '文字サイズ
        Dim ベースフォントサイズ = New Font(Control.DefaultFont.Name, 9 * _fontScale * _sizeScale)
        DescriptionBox.Font = New Font("ＭＳ 明朝", CSng(17.25F * _fontScale * _sizeScale), FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        DescriptionBox.Location = New System.Drawing.Point(CInt(0 * _sizeScale), CInt(48 * _sizeScale))
        DescriptionBox.Size = New System.Drawing.Size(CInt(664 * _sizeScale), CInt(152 * _sizeScale))
        FontSizeButton.Font = New Font("MS UI Gothic", CSng(12 * _fontScale * _sizeScale), FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        FontSizeButton.Location = New System.Drawing.Point(CInt(568 * _sizeScale), CInt(0 * _sizeScale))
        FontSizeButton.Size = New System.Drawing.Size(CInt(96 * _sizeScale), CInt(48 * _sizeScale))
        TopMostCheckBox.Font = New Font("MS UI Gothic", CSng(15 * _fontScale * _sizeScale), FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        TopMostCheckBox.Location = New System.Drawing.Point(CInt(8 * _sizeScale), CInt(8 * _sizeScale))
        TopMostCheckBox.Size = New System.Drawing.Size(CInt(160 * _sizeScale), CInt(32 * _sizeScale))
        FontSizeTrackBar.Location = New System.Drawing.Point(CInt(504 * _sizeScale), CInt(0 * _sizeScale))
        FontSizeTrackBar.Size = New System.Drawing.Size(CInt(160 * _sizeScale), CInt(48 * _sizeScale))
        WordWrapCheckBox.Font = New Font("MS UI Gothic", CSng(15 * _fontScale * _sizeScale), FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        WordWrapCheckBox.Location = New System.Drawing.Point(CInt(160 * _sizeScale), CInt(8 * _sizeScale))
        WordWrapCheckBox.Size = New System.Drawing.Size(CInt(112 * _sizeScale), CInt(32 * _sizeScale))
        FontSizeLabel.Font = New Font("MS UI Gothic", CSng(15 * _fontScale * _sizeScale), FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        FontSizeLabel.Location = New System.Drawing.Point(CInt(392 * _sizeScale), CInt(8 * _sizeScale))
        FontSizeLabel.Size = New System.Drawing.Size(CInt(112 * _sizeScale), CInt(32 * _sizeScale))
        MarkLabel.Font = New Font("MS UI Gothic", CSng(6 * _fontScale * _sizeScale), FontStyle.Bold, GraphicsUnit.Point, CType(128, Byte))
        MarkLabel.Location = New System.Drawing.Point(CInt(368 * _sizeScale), CInt(16 * _sizeScale))
        MarkLabel.Size = New System.Drawing.Size(CInt(10 * _sizeScale), CInt(8 * _sizeScale))
        DragSizeLabel.Font = New Font("MS UI Gothic", CSng(50 * _fontScale * _sizeScale), FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        DragSizeLabel.Location = New System.Drawing.Point(CInt(584 * _sizeScale), CInt(120 * _sizeScale))
        DragSizeLabel.Size = New System.Drawing.Size(CInt(80 * _sizeScale), CInt(80 * _sizeScale))
        拡大中 = False

    End Sub

    ''' <summary>
    ''' Snapshots the mouse start, form bounds and box size, marks a drag, and refreshes the
    ''' timestamp that keeps the corner visible.
    ''' </summary>
    Private Sub DragSizeLabel_MouseDown(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles DragSizeLabel.MouseDown, MarkLabel.MouseDown

        マウス位置Ｘ = e.X + DragSizeLabel.Left
        マウス位置Ｙ = e.Y + DragSizeLabel.Top
        フォームサイズＸ = Left
        フォームサイズＹ = Top
        フォームサイズ幅 = Width
        フォームサイズ高 = Height
        前終了サイズＸ = DescriptionBox.Width
        前終了サイズＹ = DescriptionBox.Height
        ドラッグ中 = True
        時間T = Now()

    End Sub

    Private Sub DragSizeLabel_MouseMove(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles DragSizeLabel.MouseMove

        ' The first move without a recorded drag only takes a snapshot. Moves with no button held
        ' re-snapshot and refresh the timestamp, so hovering keeps the corner shown.
        If Not ドラッグ中 Then
            ドラッグ中 = True
            フォームサイズＸ = Left
            フォームサイズＹ = Top
            フォームサイズ幅 = Width
            フォームサイズ高 = Height
            Exit Sub
        Else
            If e.Button = MouseButtons.None Then
                フォームサイズＸ = Left
                フォームサイズＹ = Top
                フォームサイズ幅 = Width
                フォームサイズ高 = Height
                時間T = Now()
                Exit Sub
            End If
        End If

        Dim Ｘ座標 As Integer = ClientSize.Width - DragSizeLabel.Width
        Dim Ｙ座標 As Integer = ClientSize.Height - DragSizeLabel.Height
        DragSizeLabel.Location = New System.Drawing.Point(Ｘ座標, Ｙ座標)

        ' Counts move events 1..9 and then 0, so only every tenth event actually resizes the
        ' window.
        Static サイズ変更 As Integer = 0
        サイズ変更 = (サイズ変更 + 1) Mod 10
        If サイズ変更 <> 0 Then Exit Sub
        Ｘ座標 = e.X + DragSizeLabel.Left - マウス位置Ｘ + フォームサイズ幅
        Ｙ座標 = e.Y + DragSizeLabel.Top - マウス位置Ｙ + フォームサイズ高
        ' Setting Size raises SizeChanged, which runs the ResizeEnd layout before the lines below
        ' re-anchor the corner and stretch the box.
        Me.Size = New Size(Ｘ座標, Ｙ座標)
        Ｘ座標 = ClientSize.Width - DragSizeLabel.Width
        Ｙ座標 = ClientSize.Height - DragSizeLabel.Height
        DragSizeLabel.Location = New System.Drawing.Point(Ｘ座標, Ｙ座標)
        Ｘ座標 = ClientSize.Width - DescriptionBox.Left
        Ｙ座標 = ClientSize.Height - DescriptionBox.Top
        ' The box stretches from its own position to the client's lower right; that size is
        ' remembered for MouseUp.
        DescriptionBox.Size = New Size(Ｘ座標, Ｙ座標)
        前終了サイズＸ = Ｘ座標
        前終了サイズＹ = Ｙ座標
        Ｘ座標 = DragSizeLabel.Left + ((DragSizeLabel.Width / 2)) - MarkLabel.Width
        Ｙ座標 = DragSizeLabel.Top + ((DragSizeLabel.Height / 2)) - (MarkLabel.Height / 2)
        MarkLabel.Location = New System.Drawing.Point(Ｘ座標, Ｙ座標)
        DragSizeLabel.Refresh()
        時間T = Now()

    End Sub

    Private Sub DragSizeLabel_MouseUp(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles DragSizeLabel.MouseUp

        ' Reapplies the last size computed during the drag and ends the drag state.
        DescriptionBox.Size = New Size(前終了サイズＸ, 前終了サイズＹ)
        ドラッグ中 = False

    End Sub

    Private Sub DragSizeLabel_MouseLeave(sender As Object, e As System.EventArgs) Handles DragSizeLabel.MouseLeave
        時間T = Now()
    End Sub

    Private Sub DescriptionBox_MouseDown(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles DescriptionBox.MouseDown

        Dim 位置Ｘ As Integer = e.X
        Dim 位置Ｙ As Integer = e.Y

        ' At scale 1 with a 664x152 box and an 80x80 corner, a press with x >= 544 and y >= 32
        ' shows the corner, and only in the Normal window state.
        If WindowState = System.Windows.Forms.FormWindowState.Normal AndAlso 位置Ｘ >= DescriptionBox.Width - (DragSizeLabel.Width * 1.5) AndAlso 位置Ｙ >= DescriptionBox.Height - (DragSizeLabel.Height * 1.5) Then
            DragSizeLabel.Visible = True
            DragSizeLabel.BringToFront()
            DragSizeLabel.Refresh()
            時間T = Now()
        End If

        Static 前時 As Integer = (Now()).Second
        Dim 秒 = (Now()).Second
        If 前時 <> 秒 Then
            前時 = 秒
        End If

    End Sub

    Private Sub RefreshTimer_Tick(sender As System.Object, e As System.EventArgs) Handles RefreshTimer.Tick
        ' Does nothing while the corner is hidden. Otherwise it hides the corner once 時間T is more
        ' than five seconds old.
        If DragSizeLabel.Visible = False Then Exit Sub
        Dim 時間 = DateAdd(DateInterval.Second, -5, Now())
        If 時間T < 時間 Then
            DragSizeLabel.Visible = False
        End If
    End Sub

    Private Sub DescriptionBox_MouseMove(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles DescriptionBox.MouseMove
        ' Moving over the text focuses the box, except when the window is set top-most.
        If Not DescriptionBox.Focused AndAlso Not TopMost Then
            DescriptionBox.Focus()
        End If

    End Sub
End Class

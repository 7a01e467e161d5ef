' Paints the list panel of alternate menu items and asks for confirmation before web-address
' entries are registered. DrawList runs on every Paint of ListPanel. It reads the scroll offset,
' the selected index, the row size and several flags from AppState. It refits a per-item path font
' size only when layout inputs change, then draws each visible row, hover overlays, a scroll
' indicator, a border and an optional blinking message or image. Static locals keep cache keys and
' blink and animation counters between paints, so each repaint advances those counters.
' ConfirmUrlRegistration does not depend on the drawing, and it prompts only when one of three
' strings looks like a web address or a .url file.
Imports Microsoft.VisualBasic.Devices

Partial Public Class MainForm2
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Row height in pixels is AppState.FontSize, AppState.DragStartY is the scroll offset in
    ''' pixels, and AppState.DragStartX is the index of the selected item. Besides drawing, it
    ''' writes each item's fitted path font size (劇_幅), the selected row's path text into
    ''' AppState.LaunchCommand and the selected row's screen position into _currentRow. Code that
    ''' reads those values sees what the latest paint left.
    ''' </summary>
    Private Sub DrawList(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles ListPanel.Paint
        ' Nothing is drawn at all, not even the border, while auto-save is on or the form is
        ' hidden.
        If AppState.AutoSaveEnabled Then
            Exit Sub
        End If
        If Me.Hidden = True Then
            Exit Sub
        End If

        Dim X位置3 As Integer
        Dim X位置 As Integer
        Dim X位置2 As Integer
        ' Number of whole rows that fit. The row loop tries two more, one above and one below, so
        ' partly visible rows at both edges are covered. Example: height 410 and FontSize 20 give
        ' 20, and rows -1 to 21 are tried.
        Dim 空き行列 As Integer = Int(ListPanel.Height / AppState.FontSize)
        Dim 全体空き余白 As Single
        Dim 全体行計算 As Integer
        Dim 行高さRK0 As Single

        ' Font for row numbers and markers, scaled by _fontScale, ScaleFactor and _dpiScale. Its
        ' measured height for a sample character (文字高) centers the number vertically in each row.
        Dim fontForSmartDevice As System.Drawing.Font = New System.Drawing.Font(Me.BaseFont.Name, 10 * _fontScale * ScaleFactor * _dpiScale)

        '●描画変数Ｘ位置計算用
        X位置 = 40 * ScaleFactor * _dpiScale
        ' X位置2 is the number column, X位置3 the icon column and X位置 the caption column. The path
        ' text starts after their sum, and all three scale with zoom and DPI.
        X位置2 = 30 * ScaleFactor * _dpiScale
        X位置3 = 30 * ScaleFactor * _dpiScale

        Dim 文字高 As Single
        ' The pixel scroll offset is split into the first item index (全体行計算) and leftover pixels
        ' (全体空き余白) that shift every row upward. Example: DragStartY 250 and FontSize 20 put item
        ' 12 at the top, drawn 10 px above the panel edge.
        Dim 行行高さ0 As Single = AppState.FontSize
        全体行計算 = Int(AppState.DragStartY / 行行高さ0)
        全体空き余白 = AppState.DragStartY - 全体行計算 * 行行高さ0
        Dim 余白判定 As Integer
        If 全体空き余白 <> 0 Then
            余白判定 = 0
        End If

        Dim fontSearch As Font
        fontSearch = New System.Drawing.Font(Me.BaseFont.Name, AppState.LineSpacing)
        Dim SS As System.Drawing.SizeF = e.Graphics.MeasureString("#", fontSearch)
        行高さRK0 = SS.Height / AppState.LineSpacing

        Dim スクロール判定 As Integer
        Dim 文字寸法0 As SizeF
        Dim Y位置0 As Integer
        Dim 文字幅0 As Single
        Dim 左端X位置 As Integer
        Dim 項目 As Integer
        Dim 目幅 As Single
        Dim 目幅RK3 As Single
        Dim No文字幅 As Single
        Dim NO文字列 As String
        Dim 文字寸法1 As SizeF
        Dim 目寸法RK0 As SizeF
        Dim NO文字ブラシ As SolidBrush
        Dim i3 As Integer
        Dim Y位置4 As Integer
        Dim Y位置2 As Single
        Dim 行描画色R As Integer
        Dim 目フォント As Font
        Dim フォント寸法 As Font
        Dim フォルダ_d As String
        Dim arrMoto As String
        Dim arrSaki As String
        Dim arrD As String
        Dim Y位置 As Integer
        Dim No文字色R As Integer
        Dim 選択色 As Color
        Dim 行高 As Single
        Dim 色位置 As Single
        Dim y4 As Single
        Dim y5 As Integer
        Dim skyBrush As SolidBrush
        Dim y9 As Single
        Dim サイズ0 As Single
        Dim _寸法0 As SizeF
        Dim X位置9 As Integer
        Dim Sフォント As Font
        Dim 基数N1 As Integer

        Dim サイズ As System.Drawing.SizeF = e.Graphics.MeasureString("あ", fontForSmartDevice)
        文字高 = サイズ.Height

        Static _scrollDelta As Integer
        Static _lastScrollOffset As Integer
        ' Static locals survive between paints, so _scrollDelta is the scroll distance since the
        ' previous paint; this holds only because _lastScrollOffset is updated on every paint that
        ' gets this far.
        _scrollDelta = AppState.DragStartY - _lastScrollOffset
        _lastScrollOffset = AppState.DragStartY
        If _scrollDelta > 70 Then
            スクロール判定 = 0
        End If

        ' Cache keys for the per-item font fitting below. They start at values unlike normal
        ' settings, so the first paint normally refits.
        Static _cachedZoom As Single = 0.01F
        Static _cachedFontScale As Single = 0.01F
        Static _cachedItemCount As Single = 1
        Static _cachedWidth As Single = 1

        ' Refitting calls MeasureString many times per item, so it runs only when zoom, font
        ' scale, item count or panel width changed, or when _isInitialized, AppState.IsConfirmed
        ' or _forceRefresh is set. _isInitialized is cleared here so that it triggers one refit;
        ' the other two flags are not cleared by this method.
        If _fontScale <> _cachedFontScale Or ScaleFactor <> _cachedZoom Or AppState.AlternateMenuItems.Length <> _cachedItemCount Or ListPanel.Width <> _cachedWidth Or _isInitialized Or AppState.IsConfirmed Or _forceRefresh Then
            _isInitialized = False

            _cachedZoom = ScaleFactor
            _cachedFontScale = _fontScale
            _cachedItemCount = AppState.AlternateMenuItems.Length
            _cachedWidth = ListPanel.Width

            ' For each item, finds a path font size that fits the row by stepping down from
            ' (LineSpacing+1)*3 in steps of 0.1 and remeasuring after each step. Example:
            ' LineSpacing 9 starts at 30 and tries 29.9, 29.8 and so on.
            For 行 = 0 To AppState.AlternateMenuItems.Length - 1
                If 行 = 10 Then
                    左端X位置 = 0
                End If
                文字幅0 = (AppState.LineSpacing + 1)
                文字幅0 = 文字幅0 * 3
                Dim Str0 As String = AppState.AlternateMenuItems(行).Path
                If AppState.AlternateMenuItems(行).IsFolder Then
                    Str0 = Str0 & " フォルダ"
                End If
RETR1:
                文字幅0 = 文字幅0 - 0.1
                Dim 文字フォント0 As Font = New System.Drawing.Font(Me.BaseFont.Name, 文字幅0 * _fontScale * ScaleFactor)
                文字寸法0 = e.Graphics.MeasureString(Str0, 文字フォント0)

                ' The text plus the three fixed columns must be narrower than the panel. This
                ' width rule stops shrinking once the size reaches 8, so a long path keeps size 8
                ' even if it is wider than the row.
                If 文字寸法0.Width + X位置2 + X位置 + X位置3 >= ListPanel.Width And 文字幅0 > 8 Then
                    GoTo RETR1
                End If
                ' The height limit of FontSize+1 px applies at any size, so in short rows the row
                ' height rather than the width decides the size.
                If 文字寸法0.Height > AppState.FontSize + 1 Then
                    GoTo RETR1
                End If

                Y位置0 = (AppState.FontSize * ScaleFactor - 文字寸法0.Height) / 2

                If 文字幅0 < 12 Then
                    行 = 行
                End If

                ' The fitted size is stored on the item and reused by the row loop as the path
                ' font size. Paths are refit only when the cache keys above change.
                AppState.AlternateMenuItems(行).劇_幅 = 文字幅0
            Next

        End If
        ' Stays -10 when the selected item is not among the drawn rows. Otherwise it becomes the
        ' selected item's screen row, which can be -1 for a row partly above the top.
        _currentRow = -10

        ' 行 is the screen row and 項目 the item index. Rows whose index falls outside the item list
        ' are skipped, which covers the row above the first item and rows past the end.
        For 行 = -1 To (0 + 空き行列 + 1)
            目幅 = AppState.LineSpacing + 1
            目幅RK3 = AppState.LineSpacing + 1

            項目 = 行 + 全体行計算
            If 項目 <= AppState.AlternateMenuItems.Length - 1 And 項目 >= 0 Then
                フォルダ_d = AppState.AlternateMenuItems(項目).Path
                ' The row's top edge is the row times the row height, minus the leftover scroll
                ' pixels; the middle term is multiplied by zero and adds nothing. Example: row 3,
                ' FontSize 20 and leftover 10 give 50.
                Y位置 = 行 * 行行高さ0 + Int(全体行計算 / 行行高さ0) * 0 - 全体空き余白

                No文字色R = 0
                行描画色R = 0
                ' Later checks override earlier ones. A missing file beats the built-in mark,
                ' a use by a record (IsEnabled) beats both, and selection turns the text white last. 行描画色R records
                ' which case won so the selection fill can match it.
                NO文字ブラシ = New SolidBrush(Color.DarkGray)
                If AppState.AlternateMenuItems(項目).IsChecked Then
                    NO文字ブラシ = New SolidBrush(_accentColor)
                End If
                ' Any path other than the literal "なし" on an item that is not IsSelected turns
                ' light gray. An IsSelected item, or one whose path is "なし", keeps dark gray or
                ' the accent color unless IsEnabled applies.
                If AppState.AlternateMenuItems(項目).Path <> "なし" AndAlso Not AppState.AlternateMenuItems(項目).IsSelected Then
                    NO文字ブラシ = New SolidBrush(Color.LightGray)
                    行描画色R = 2
                End If
                If AppState.AlternateMenuItems(項目).IsEnabled Then
                    NO文字ブラシ = New SolidBrush(Color.Black)
                    行描画色R = 1
                    If AppState.AlternateMenuItems(項目).IsChecked Then
                        NO文字ブラシ = New SolidBrush(Color.Red)
                        行描画色R = 1
                    End If
                End If
                ' The item whose index equals AppState.DragStartX gets a full-width fill 2 px
                ' taller than FontSize. Example: an IsEnabled item gets RoyalBlue, a light-gray
                ' item DarkSlateBlue, and any other item plain Blue.
                If 項目 = AppState.DragStartX Then
                    _currentRow = 行
                    行高 = AppState.FontSize
                    選択色 = Color.Blue
                    If 行描画色R = 1 Then
                        選択色 = Color.RoyalBlue
                    End If
                    If 行描画色R = 2 Then
                        選択色 = Color.DarkSlateBlue
                    End If
                    e.Graphics.FillRectangle(New SolidBrush(選択色), No文字色R, Y位置, ListPanel.Width, 行高 + 2)
                    NO文字ブラシ = New SolidBrush(Color.White)
                End If

                arrMoto = "(" & AppState.AlternateMenuItems(項目).Caption & ")  " & AppState.AlternateMenuItems(項目).Path & AppState.AlternateMenuItems(項目).Caption
                ' The caption column shows the caption in parentheses, lowercased. An empty
                ' caption is padded with spaces so the parentheses still span some width.
                arrSaki = "(" & AppState.AlternateMenuItems(項目).Caption & ")"
                arrD = AppState.AlternateMenuItems(項目).Path

                ' Folders get the suffix " フォルダ" unless the last four characters already are that
                ' word; the "0000" prefix lets Right return four characters even for short paths.
                ' When Title equals the startup folder, the path is replaced by a label that
                ' already ends in that word, so the label gets no suffix.
                If AppState.AlternateMenuItems(項目).IsFolder Then
                    If AppState.AlternateMenuItems(項目).Title = Application.StartupPath Then
                        arrD = "起動時刻管理フォルダ"
                    End If
                    If Microsoft.VisualBasic.Right("0000" & arrD, 4) <> "フォルダ" Then
                        arrD = arrD & " フォルダ"
                    End If
                End If

                ' Offset that centers the number font vertically within the row.
                Y位置2 = (AppState.FontSize - 文字高) / 2

                If arrSaki = "()" Then
                    arrSaki = "(     )"
                Else
                    arrSaki = arrSaki.ToLower
                End If

                目幅 = 目幅 * 2
                目幅RK3 = 目幅RK3 * 4

' Caption font fitting starts at twice (LineSpacing+1) and drops by whole points until the caption
' is narrower than the caption column and shorter than the scaled row height. Unlike the path
' size, it is redone on every paint. Example: LineSpacing 9 tries 19, 18, 17 and so on.
RESETNUMBER0:
                目幅 = 目幅 - 1

                フォント寸法 = New System.Drawing.Font(Me.BaseFont.Name, 目幅 * _fontScale * ScaleFactor)

                文字寸法1 = e.Graphics.MeasureString(arrSaki, フォント寸法)

                If 文字寸法1.Width >= X位置 Then GoTo RESETNUMBER0
                If 文字寸法1.Height >= AppState.FontSize * ScaleFactor Then GoTo RESETNUMBER0


                ' Centers the caption vertically; i3 below does the same for the path text.
                Y位置4 = (AppState.FontSize - 文字寸法1.Height) / 2


                目幅RK3 = AppState.AlternateMenuItems(項目).劇_幅

                目フォント = New System.Drawing.Font(Me.BaseFont.Name, 目幅RK3 * _fontScale * ScaleFactor)
                目寸法RK0 = e.Graphics.MeasureString(arrD, 目フォント)


                i3 = (AppState.FontSize - 目寸法RK0.Height) / 2


                If 目幅RK3 < 12 Then
                    行 = 行
                End If


                基数N1 = 項目 + AppState.Step
                ' Example: index 4 with Step 1 shows "5", or "5." when the item is IsVisible.
                NO文字列 = 基数N1.ToString
                ' A trailing dot marks items that the selected EXE takes (IsVisible, UpdateFilterFlags).
                If AppState.AlternateMenuItems(項目).IsVisible = True Then
                    NO文字列 = NO文字列 & "."
                End If
                No文字色R = 0
                ' The number is drawn at x 0. No文字色R is then reused as the running x position for
                ' the later columns.
                e.Graphics.DrawString(NO文字列, fontForSmartDevice, NO文字ブラシ, No文字色R, Y位置 + Y位置2 + 0)

                サイズ = e.Graphics.MeasureString(NO文字列, fontForSmartDevice)
                No文字幅 = サイズ.Width
                No文字色R = No文字色R + X位置2
                ' An icon is drawn only when NormalBitmap is wider than 4 px. IsEnabled items use
                ' NormalBitmap and others use HoverBitmap, scaled to a square 2 px smaller than
                ' the row and inset by 1 px.
                If AppState.AlternateMenuItems(項目).NormalBitmap.Width > 4 Then
                    If AppState.AlternateMenuItems(項目).IsEnabled = True Then
                        e.Graphics.DrawImage(AppState.AlternateMenuItems(項目).NormalBitmap, No文字色R + 1, Y位置 + 1, 行行高さ0 - 2, 行行高さ0 - 2)
                    Else
                        e.Graphics.DrawImage(AppState.AlternateMenuItems(項目).HoverBitmap, No文字色R + 1, Y位置 + 1, 行行高さ0 - 2, 行行高さ0 - 2)
                    End If
                End If

                ' The caption starts after the number and icon columns, and the path starts after
                ' the caption column. Example: with ScaleFactor and _dpiScale at 1, the caption is
                ' at x 60 and the path at x 100.
                No文字色R = No文字色R + X位置3

                e.Graphics.DrawString(arrSaki, フォント寸法, NO文字ブラシ, No文字色R, Y位置 + Y位置4)
                No文字色R = No文字色R + X位置
                e.Graphics.DrawString(arrD, 目フォント, NO文字ブラシ, No文字色R, Y位置 + i3)

                ' Publishes the selected row's shown path, including any folder suffix or label.
                ' This happens only while that row is on screen, so otherwise the value stays as
                ' the last such paint left it.
                If 項目 = AppState.DragStartX Then
                    AppState.LaunchCommand = arrD
                End If

                ' Hover overlay, drawn only on the row under the pointer (_hoverRow2) while
                ' IsHidden and IsBold are set and DropIndex is 0. Background fills and the marker
                ' are drawn only in pass 1. Lines and the right-edge circle are drawn in both
                ' passes, on top of the fills.
                If AppState.IsHidden = True And AppState.IsBold = True AndAlso AppState.DropIndex = 0 Then
                    If _hoverRow2 = 行 Then
                        For アニメ = 1 To 2


                            色位置 = 2 * ScaleFactor
                            If 行 = 4 Then
                                色位置 = 2 * ScaleFactor + 2
                            End If
                            ' y4 is a fifth of the panel height minus 色位置, so it depends on panel
                            ' height rather than FontSize. It serves as the line offset inside the
                            ' row and as the fill height. Example: height 400 and ScaleFactor 1
                            ' give 78, or 76 on screen row 4.
                            y4 = Me.ListPanel.Height / 5 - 色位置


                            ' A translucent green circle one row high appears at the right edge
                            ' when the last pointer X lies within FontSize of the panel's right
                            ' side.
                            If _lastMouseX2 > (Me.ListPanel.Width - AppState.FontSize) Then
                                y5 = -5 * ScaleFactor
                                skyBrush = New SolidBrush(Color.FromArgb(200, 0, 255, 0))
                                e.Graphics.FillEllipse(skyBrush, Me.ListPanel.Width - AppState.FontSize + y5, Y位置, AppState.FontSize, AppState.FontSize)
                            End If

                            ' IsVisible items get a white line if selected, or otherwise a white
                            ' bar with a blue line. Other items are dimmed with translucent white
                            ' and crossed by a red line.
                            If AppState.AlternateMenuItems(項目).IsVisible Then
                                If 項目 = AppState.DragStartX Then
                                    e.Graphics.DrawLine(Pens.White, 0, Y位置 + y4, Me.ListPanel.Width, Y位置 + y4)
                                Else
                                    y9 = 5 * ScaleFactor
                                    If アニメ = 1 Then
                                        e.Graphics.FillRectangle(Brushes.White, 0, Y位置 + y4 - 色位置, Me.ListPanel.Width, y9)
                                    End If
                                    e.Graphics.DrawLine(Pens.Blue, 0, Y位置 + y4, Me.ListPanel.Width, Y位置 + y4)
                                End If
                            Else
                                skyBrush = New SolidBrush(Color.FromArgb(180, 255, 255, 255))
                                If アニメ = 1 Then
                                    e.Graphics.FillRectangle(skyBrush, 0, Y位置, Me.ListPanel.Width, y4)
                                    e.Graphics.FillRectangle(Brushes.White, 0, Y位置 + y4, Me.ListPanel.Width, 色位置 + 色位置)
                                End If
                                e.Graphics.DrawLine(Pens.Red, 0, Y位置 + y4, Me.ListPanel.Width, Y位置 + y4)

                                ' While the pointer is over the number column, a bold message at
                                ' 1.5 times the number font size is drawn on a white box at the
                                ' row's top.
                                If _lastMouseX2 < X位置2 Then
                                    サイズ0 = fontForSmartDevice.Size

                                    サイズ0 *= 1.5F
                                    Dim SFont As Font = New Font(fontForSmartDevice.Name, サイズ0, System.Drawing.FontStyle.Regular Or System.Drawing.FontStyle.Bold)

                                    Dim msgE As String = "選択EXEとの相性悪し"

                                    Dim X位置4 As Integer = X位置2

                                    _寸法0 = e.Graphics.MeasureString(msgE, SFont)

                                    If アニメ = 1 Then '背景を白のバー
                                        e.Graphics.FillRectangle(Brushes.White, X位置4, Y位置, _寸法0.Width, _寸法0.Height)
                                    End If

                                    e.Graphics.DrawString(msgE, SFont, Brushes.DarkRed, X位置4, Y位置)
                                End If

                            End If
                            ' Pass 1 replaces the number with a marker: 〇 for IsVisible items and
                            ' × otherwise. Each marker is drawn over a white ● or ■ so it stands
                            ' out from the row beneath.
                            If アニメ = 1 Then
                                Dim stEXE As String = "×"
                                If AppState.AlternateMenuItems(項目).IsVisible Then
                                    stEXE = "〇"
                                End If
                                X位置9 = X位置2 - X位置3 / 2
                                X位置9 = 0
                                NO文字ブラシ = New System.Drawing.SolidBrush(System.Drawing.Color.Black)
                                Sフォント = New Font(fontForSmartDevice.Name,
                                                     fontForSmartDevice.Size,
                                                     System.Drawing.FontStyle.Regular Or System.Drawing.FontStyle.Bold)

                                ' Clears the number area before the marker is drawn. The terms in
                                ' the second fill's height sum to zero, which leaves y4.
                                e.Graphics.FillRectangle(Brushes.White, -2, Y位置, X位置2, y4)
                                e.Graphics.FillRectangle(Brushes.White, 0, Y位置, No文字幅, y4 + 2 + 2 - 2 - 2)

                                If AppState.AlternateMenuItems(項目).IsVisible Then
                                    e.Graphics.DrawString("●", Sフォント, Brushes.White, 0 + X位置9, Y位置 + Y位置2 + 0)
                                    e.Graphics.DrawString(stEXE, Sフォント, NO文字ブラシ, 0 + X位置9, Y位置 + Y位置2 + 0)
                                Else
                                    e.Graphics.DrawString("■", Sフォント, Brushes.White, 0 + X位置9, Y位置 + Y位置2 + 0)
                                    e.Graphics.DrawString(stEXE, Sフォント, Brushes.Red, 0 + X位置9, Y位置 + Y位置2 + 0)
                                End If

                            End If

                        Next
                    End If
                End If

            End If
        Next
        Dim strBackColor As Color
        strBackColor = Color.FromArgb(50, 0, 0, 0)

        ' The scroll thumb spans the first visible row plus three, as a share of the item
        ' count. Example: DragStartY 200, FontSize 20, 100 items and height 400 give 40 to 52
        ' px. An empty list counts as one item.
        Dim PosY使用開始行 As Integer = AppState.DragStartY / 行行高さ0 / Math.Max(AppState.AlternateMenuItems.Length, 1) * ListPanel.Height
        Dim PosY使用終端行 As Integer = (AppState.DragStartY / 行行高さ0 + 3) / Math.Max(AppState.AlternateMenuItems.Length, 1) * ListPanel.Height
        ' The indicator is a 10 px strip starting 5 scaled px left of the right edge, so at
        ' ScaleFactor 1 only its left 5 px lie inside the panel.
        Dim PosX使用率線 As Integer = ListPanel.Width + -5 * ScaleFactor
        Dim 背景色0 As Color
        背景色0 = Color.FromArgb(50, 0, 0, 0) '使用率線背景色0
        ' The track is drawn first and the thumb over it in the same translucent black, so the
        ' thumb shows as the darker overlap.
        e.Graphics.FillRectangle(New SolidBrush(背景色0), PosX使用率線, 0, 10, ListPanel.Height)
        e.Graphics.FillRectangle(New SolidBrush(strBackColor), PosX使用率線, PosY使用開始行, 10, PosY使用終端行 - PosY使用開始行)

        With ListPanel
            e.Graphics.DrawRectangle(New Pen(Color.FromArgb(50, 0, 0, 0)), 0, 0, .Width, .Height - 1)
        End With

        ' While _isFlashing is set, a bold message at twice the number font size is centered on
        ' the panel. Each paint flips _blinkState, so the text alternates red and blue only as the
        ' panel keeps being repainted.
        If _isFlashing Then

            ' Assigning to Integer rounds the size to the nearest even value before doubling.
            ' Example: 10.5 becomes 10, so the message is drawn at size 20.
            Dim Cエラーフォントサイズ変数 As Integer = fontForSmartDevice.Size

            Dim Cエラーフォント1 As Font
            Cエラーフォント1 = New System.Drawing.Font(fontForSmartDevice.Name, Cエラーフォントサイズ変数 * 2, System.Drawing.FontStyle.Regular Or System.Drawing.FontStyle.Bold)


            Dim Cエラー文1 As String = "時刻項目で未使用"

            Dim Cエラー窓寸法1 As System.Drawing.SizeF = e.Graphics.MeasureString(Cエラー文1, Cエラーフォント1)
            Dim Cエラー窓左X1 As Integer = (ListPanel.Width - Cエラー窓寸法1.Width) / 2
            Dim Cエラー窓上Y1 As Integer = (ListPanel.Height - Cエラー窓寸法1.Height) / 2


            Dim Cエラー文字色 As Color
            Static _blinkState As Integer = 0
            _blinkState = (_blinkState + 1) Mod 2
            Cエラー文字色 = Color.Red
            If _blinkState = 1 Then
                Cエラー文字色 = Color.Blue
            End If

            ' Draws a Snow halo before the final text, at offsets up to 6 px along each axis plus
            ' a 7 by 7 block within 3 px, so the message stays readable over the rows.
            For X = -6 To 6 Step 1
                e.Graphics.DrawString(Cエラー文1, Cエラーフォント1, Brushes.Snow, Cエラー窓左X1 + X, Cエラー窓上Y1)
                e.Graphics.DrawString(Cエラー文1, Cエラーフォント1, Brushes.Snow, Cエラー窓左X1, Cエラー窓上Y1 + X)
            Next
            For X = -3 To 3
                For Y = -3 To 3
                    e.Graphics.DrawString(Cエラー文1, Cエラーフォント1, Brushes.Snow, Cエラー窓左X1 + X, Cエラー窓上Y1 + Y)
                Next
            Next

            e.Graphics.DrawString(Cエラー文1, Cエラーフォント1, New SolidBrush(Cエラー文字色), Cエラー窓左X1, Cエラー窓上Y1)

        End If

        ' When IsChanged is set and MaxDuration is 2 or 5, one of two images is drawn centered.
        ' Its size comes from BlankBitmapA scaled by ScaleFactor and _fontScale.
        If AppState.IsChanged = True Then

            If AppState.MaxDuration = 2 OrElse AppState.MaxDuration = 5 Then

                Dim 画像幅 As Integer = AppState.BlankBitmapA.Width * ScaleFactor * _fontScale
                Dim 画像高 As Integer = AppState.BlankBitmapA.Height * ScaleFactor * _fontScale
                Dim 画像位置X As Integer = (ListPanel.Width - 画像幅) / 2
                Dim 画像位置Y As Integer = (ListPanel.Height - 画像高) / 2

                ' The counter rises by 2 per paint and cycles 2, 4, 6, 0, so A shows on two paints
                ' and B on the next two. With IsBold off the image is stacked 4 times, which makes
                ' semi-transparent pixels more opaque.
                Static _animationFrame As Integer = 0
                _animationFrame = (_animationFrame + 1) Mod 8
                _animationFrame = (_animationFrame + 1) Mod 8
                Dim 描画回数 As Integer = 1
                If Not AppState.IsBold Then
                    描画回数 = 4
                End If
                For n = 1 To 描画回数
                    If _animationFrame >= 4 Then
                        e.Graphics.DrawImage(AppState.BlankBitmapA, 画像位置X, 画像位置Y, 画像幅, 画像高)
                    Else
                        e.Graphics.DrawImage(AppState.BlankBitmapB, 画像位置X, 画像位置Y, 画像幅, 画像高)
                    End If
                Next

            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns True at once unless 種別 is "File", "Switch" or "File&amp;Switch" and one of 基, W1 or
    ''' W2 looks like a web address. In that case the user's Yes/No answer decides the result. The
    ''' Object arguments are compared with strings through late binding, and a Nothing argument
    ''' concatenates as an empty string.
    ''' </summary>
    Private Function ConfirmUrlRegistration(ByVal 種別 As Object, ByVal 基 As Object, ByVal W1 As Object, ByVal W2 As Object) As Boolean
        Dim 拡張子 As Boolean = False
        Dim ファイル名 As String
        '●条件判定
        Dim 拡張子付lCut As String = Mid((基 & "    "), 1, 4)
        ファイル名 = Microsoft.VisualBasic.Right("    " & 基, 4)
        Dim 処理 As Boolean = False '処理
        If 種別 = "File" Then
            If ファイル名.ToLower = ".url" Then
                拡張子 = True
            End If
            If 拡張子付lCut.ToLower = "http" Then
                拡張子 = True
            End If
            If 拡張子付lCut.ToLower = " htt" Then
                拡張子 = True
            End If
            If 拡張子付lCut.ToLower = "　htt" Then
                拡張子 = True
            End If
        ElseIf 種別 = "Switch" Then
            If ファイル名.ToLower = ".url" Then
                拡張子 = True
            End If
            If 拡張子付lCut.ToLower = "http" Then
                拡張子 = True
            End If
            If 拡張子付lCut.ToLower = " htt" Then
                拡張子 = True
            End If
            If 拡張子付lCut.ToLower = "　htt" Then
                拡張子 = True
            End If
        ElseIf 種別 = "File&Switch" Then
            If ファイル名.ToLower = ".url" Then
                拡張子 = True
            End If
            If 拡張子付lCut.ToLower = "http" Then
                拡張子 = True
            End If
            If 拡張子付lCut.ToLower = " htt" Then
                拡張子 = True
            End If
            If 拡張子付lCut.ToLower = "　htt" Then
                拡張子 = True
            End If
        End If

        拡張子付lCut = Mid((W1 & "    "), 1, 4)
        ファイル名 = Microsoft.VisualBasic.Right("    " & W1, 4)
        ' Same tests for W1. 拡張子 is only ever set to True, so a match in any one of the three
        ' values is enough.
        If 種別 = "File" Then
            If ファイル名.ToLower = ".url" Then
                拡張子 = True
            End If
            If 拡張子付lCut.ToLower = "http" Then
                拡張子 = True
            End If
            If 拡張子付lCut.ToLower = " htt" Then
                拡張子 = True
            End If
            If 拡張子付lCut.ToLower = "　htt" Then
                拡張子 = True
            End If
        ElseIf 種別 = "Switch" Then
            If ファイル名.ToLower = ".url" Then
                拡張子 = True
            End If
            If 拡張子付lCut.ToLower = "http" Then
                拡張子 = True
            End If
            If 拡張子付lCut.ToLower = " htt" Then
                拡張子 = True
            End If
            If 拡張子付lCut.ToLower = "　htt" Then
                拡張子 = True
            End If
        ElseIf 種別 = "File&Switch" Then
            If ファイル名.ToLower = ".url" Then
                拡張子 = True
            End If
            If 拡張子付lCut.ToLower = "http" Then
                拡張子 = True
            End If
            If 拡張子付lCut.ToLower = " htt" Then
                拡張子 = True
            End If
            If 拡張子付lCut.ToLower = "　htt" Then
                拡張子 = True
            End If
        End If

        拡張子付lCut = Mid((W2 & "    "), 1, 4)
        ファイル名 = Microsoft.VisualBasic.Right("    " & W2, 4)
        ' Same tests for W2.
        If 種別 = "File" Then
            If ファイル名.ToLower = ".url" Then
                拡張子 = True
            End If
            If 拡張子付lCut.ToLower = "http" Then
                拡張子 = True
            End If
            If 拡張子付lCut.ToLower = " htt" Then
                拡張子 = True
            End If
            If 拡張子付lCut.ToLower = "　htt" Then
                拡張子 = True
            End If
        ElseIf 種別 = "Switch" Then
            If ファイル名.ToLower = ".url" Then
                拡張子 = True
            End If
            If 拡張子付lCut.ToLower = "http" Then
                拡張子 = True
            End If
            If 拡張子付lCut.ToLower = " htt" Then
                拡張子 = True
            End If
            If 拡張子付lCut.ToLower = "　htt" Then
                拡張子 = True
            End If
        ElseIf 種別 = "File&Switch" Then
            If ファイル名.ToLower = ".url" Then
                拡張子 = True
            End If
            If 拡張子付lCut.ToLower = "http" Then
                拡張子 = True
            End If
            If 拡張子付lCut.ToLower = " htt" Then
                拡張子 = True
            End If
            If 拡張子付lCut.ToLower = "　htt" Then
                拡張子 = True
            End If
        End If

        ' A match asks a Yes/No question warning that security software may flag and remove the
        ' program after a web page is registered. Only Yes returns True.
        If 拡張子 = True Then
            Dim Msg As String = "今ホームページを登録しようとしています。" & vbCrLf &
                                "実行後にセキュリティソフトによってウイルスと勘違いされて" & vbCrLf &
                                "このプログラム自体が強制削除される場合がありますが" & vbCrLf &
                                "それでも自己責任で登録しますか"

            If AppState.ShowMessage(Msg, vbYesNo) = vbYes Then
                Return True
            Else
                Return False
            End If
        End If
        ' No value matched, so registration proceeds without a prompt.
        Return True
    End Function

End Class

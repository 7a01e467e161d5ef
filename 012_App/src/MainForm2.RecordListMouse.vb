' Handles mouse input on the record picture box and animates the list panel's scroll offset.
' AnimateScrollOffset moves AppState.DragStartY one pixel at a time toward DragStartX × FontSize
' and repaints ListPanel along the way. The mouse handlers share AppState flags (IsGridVisible,
' IsHidden, HoverIndex, SelectedRow) and form fields. MouseDown records _mouseDownY so that
' MouseMove can turn a left-button drag into a HoverIndex offset. Enter, Move and MouseDown show
' the grid and take focus so keys reach the picture box, and Leave hides the grid again.
Imports System.Runtime.InteropServices

Partial Public Class MainForm2
    Inherits Form

    Public Sub AnimateScrollOffset()

        ' Only the upper bound is checked: the method exits when DragStartX is past the last index
        ' of AlternateMenuItems.
        If AppState.DragStartX > AppState.AlternateMenuItems.Length - 1 Then Exit Sub

        AppState.DropIndex = 0

        ' The target pixel is the row times the font size, e.g. DragStartX 3 with FontSize 20
        ' gives 60.
        Dim target As Integer = AppState.DragStartX * AppState.FontSize
        Dim distance As Integer
        Dim stepSize As Integer
        Dim direction As Integer
        Dim current As Integer = CInt(AppState.DragStartY)

        distance = Math.Abs(current - target)

        ' This picks how often to repaint. With FontSize 20, a distance of 30 repaints every
        ' pixel, 150 gives CInt(2.5) = 2 (every second pixel), and 600 gives 15.
        If distance < AppState.FontSize * 2 Then
            stepSize = 1
        ElseIf distance < AppState.FontSize * 10 Then
            stepSize = CInt(distance / AppState.FontSize / 3)
        Else
            stepSize = CInt(distance / AppState.FontSize / 2)
        End If

        If AppState.DragStartY <= target Then
            direction = 1
        Else
            direction = -1
        End If

        ' ListTimer stays off for the whole walk and is turned back on only after the final
        ' repaint at the target.
        ListTimer.Enabled = False

        Dim position As Integer
        ' The target is included in the loop, and a step of -1 counts down when the current offset
        ' is past the target.
        For position = current To target Step direction
            AppState.DragStartY = position
            If position Mod stepSize = 0 Then ListPanel.Refresh()
        Next

        ListPanel.Refresh()
        ListTimer.Enabled = True

    End Sub

    Private Sub OnPanelMouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles PictureBoxRec.MouseDown

        If _isReadOnly Then AppState.IsGridVisible = True

        PictureBoxRec.Focus()

        ' The warning shows once per run (the flag is Static) when the entry count reaches half of
        ' BlinkIntervalMs. That click then returns before any coordinates are recorded.
        If AppState.SelectedEntries.Length >= AppState.BlinkIntervalMs / 2 Then
            Static _showWarning As Boolean = True
            If _showWarning Then
                _showWarning = False
                showMessageWindow("警告", "時刻別項目数が多くなって最大登録数に迫っています" & vbCrLf & _
                            "誤動作を回避するために未使用で不必要な時刻別項目を" & vbCrLf & _
                            "時刻別項目一覧から削除することをおすすめします")
                Exit Sub
            End If
        End If

        'クリック時に任意で開始-終了時刻を設定するために座標を記録
        _mouseDownX = e.X
        _mouseDownY = e.Y

        AppState.IsSnapEnabled = False

        _clickTime = Now
        ' The click is given a ten-second expiry from the moment of the press.
        _clickExpireTime = DateAdd(DateInterval.Second, 10, _clickTime)

        Dim index As Integer
        Dim entryRow As Integer
        Dim previousRow As Integer
        If e.Button = MouseButtons.Right Then
            ' The index is clamped to 0..Length-1. With no entries the second clamp yields -1, and
            ' the handler jumps to L1.
            index = CInt(ComputeSampleIndex())
            If index < 0 Then index = 0
            If index > AppState.SelectedEntries.Length - 1 Then index = AppState.SelectedEntries.Length - 1
            If index < 0 Then GoTo L1

            Static _lastSelectedIndex3 As Integer = 0

            Dim isAdjusted As Boolean = False
            ' When _dpiScale is above 1.1, an index exactly one past the previous right-click
            ' index is pulled back and the remembered index is kept. For example, previous 4,
            ' computed 5 and scale 1.25 give 4.
            If index = _lastSelectedIndex3 + 1 Then
                If _dpiScale > 1.1 Then
                    index = _lastSelectedIndex3
                    isAdjusted = True
                Else
                    _lastSelectedIndex3 = index
                End If
            Else
                _lastSelectedIndex3 = index
            End If

            _lastIndex = index

            previousRow = AppState.SelectedRow
            ' The row comes from WindowBoundsList at the index and is capped at the last entry
            ' index.
            entryRow = AppState.WindowBoundsList(index).HeightValue
            If entryRow > AppState.SelectedEntries.Length - 1 Then entryRow = AppState.SelectedEntries.Length - 1
            AppState.SelectedRow = entryRow
            AppState.HoverIndex = 0
        ElseIf e.Button <> MouseButtons.Left Then
            GoTo L1
        End If

        Dim clickX As Integer
        Dim leftEdge As Integer
        Dim rightEdge As Integer
        Dim areaStart As Integer
        Dim areaEnd As Integer

        clickX = _mouseDownX
        leftEdge = AppState.DefaultWidth
        rightEdge = leftEdge + AppState.AccentGreen
        areaStart = rightEdge
        ' The zone starts at DefaultWidth + AccentGreen. Its width is DefaultHeight + IconSize,
        ' less 30 scaled by ScaleFactor and _dpiScale. A click strictly inside sets IsRepeating,
        ' and any other click marks a redraw.
        areaEnd = rightEdge + (AppState.DefaultHeight + AppState.IconSize - 30 * ScaleFactor * _dpiScale)

        If areaStart < clickX And clickX < areaEnd Then
            AppState.IsRepeating = True
        Else
            _needsRedraw = True
        End If

        PictureBoxRec.Refresh()

' Right clicks with no entries and buttons other than left or right land here, and each still
' takes focus and shows the grid.
L1:

        PictureBoxRec.Focus()
        AppState.ColumnSpacing = 0

        'クリック時でもキー入力ができるようにするため
        AppState.IsGridVisible = True

    End Sub

    Private Sub OnPanelEnter(ByVal sender As Object, ByVal e As EventArgs) Handles PictureBoxRec.MouseEnter

        ' Entering is ignored while a popup, item loading or menu is active, and also in read-only
        ' mode.
        If IsPopupShown Or IsItemLoading Or IsMenuShown Then Exit Sub

        If _isReadOnly Then Exit Sub

        If IsOptionTabActive() = False Then Exit Sub

        Hidden = False
        _isDragActive = True

        AppState.IsHidden = True

        AppState.IsGridVisible = True
        PictureBoxRec.Focus()

        _hoverArmed = True

    End Sub

    Private Sub OnPanelLeave(ByVal sender As Object, ByVal e As EventArgs) Handles PictureBoxRec.MouseLeave

        If IsPopupShown Or IsItemLoading Or IsMenuShown Then Exit Sub

        ' Unlike Enter, leaving is not blocked by read-only mode.
        AppState.IsGridVisible = False
        PictureBoxRec.Refresh()

    End Sub

    'マウスで画像をスライドしつつ見る
    Private Sub OnPanelMouseMove(ByVal sender As Object, ByVal e As MouseEventArgs) Handles PictureBoxRec.MouseMove
        Dim x As Integer = e.X
        Dim y As Integer = e.Y

        If e.Button = MouseButtons.Left Then

            If y - _mouseDownY <> 0 Then
                ' Dragging up 40 px gives (0 - (-40)) / 2 / 4 = 5, and dragging down gives a
                ' negative offset. The result is clamped to ±ListPageSize.
                AppState.HoverIndex = (0 - (y - _mouseDownY)) / 2 / 4
                If AppState.HoverIndex > AppState.ListPageSize Then AppState.HoverIndex = AppState.ListPageSize
                If AppState.HoverIndex < 0 - AppState.ListPageSize Then AppState.HoverIndex = 0 - AppState.ListPageSize

                _isSelectionDirty = False
                _isEndHandleHit = False
            End If

        ElseIf e.Button = MouseButtons.None Then

            If _isReadOnly = False Then
                If AppState.IsGridVisible = False Then
                    If IsOptionTabActive() = False Then Exit Sub
                    AppState.IsGridVisible = True
                    PictureBoxRec.Focus()
                End If
                '前マウスカーソル位置から座標が変わってて
                If AppState.IsHidden = False AndAlso _lastCursorPosition <> Cursor.Position Then
                    If IsOptionTabActive() = False Then Exit Sub
                    AppState.IsGridVisible = True
                    AppState.IsHidden = True
                    PictureBoxRec.Focus()
                    _dragStartTime = Now
                End If
            End If

            _lastCursorPosition = Cursor.Position

            _isSelectionDirty = False
            _isEndHandleHit = False

            'マウスカーソル赤点を表示
            If x < AppState.DefaultWidth - AppState.AccentGreen / 2 Then
                _dragStartX = x
                _dragStartY = y
                _isEndHandleHit = True
                PictureBoxRec.Refresh()
            ElseIf x < AppState.DefaultWidth + AppState.AccentGreen + 30 AndAlso (AppState.DefaultWidth * 0 < x And x < AppState.DefaultWidth + AppState.AccentGreen + 30) Then
                _dragStartX = x
                _dragStartY = y
                _isSelectionDirty = True
                PictureBoxRec.Refresh()
            End If

        End If

        If e.Button = MouseButtons.None Then

            AppState.IsGridVisible = True

            _lastMouseX3 = e.X
            _lastMouseY3 = e.Y

            Dim originalRow As Integer

            If AppState.HoverIndex = 0 Then

                Dim row As Integer
                Dim rowFraction As Single

                ' The height is split into six bands. For example, height 300 and y 130 give 2.6,
                ' so row 2 with fraction 0.6.
                row = Int(_lastMouseY3 / PictureBoxRec.Height * 6)
                rowFraction = _lastMouseY3 / PictureBoxRec.Height * 6 - row
                originalRow = row

                '行の中のy座標の40%と60%で前の行か次の行に移る
                If AppState.IsSorted Then
                    ' When sorted, the row shifts to a neighbour only if that neighbour is
                    ' _anchorIndex. In the example above, with _anchorIndex 3 the row becomes 3.
                    If 1 >= rowFraction And rowFraction >= 0.6 AndAlso row + 1 = _anchorIndex Then row = row + 1
                    If 0 <= rowFraction And rowFraction <= 0.4 AndAlso row - 1 = _anchorIndex Then row = row - 1
                End If

                _hoverIndex = row

                PictureBoxRec.Refresh()

            End If

        End If

    End Sub

End Class

' Mouse input on TimelinePanel selects, scrolls and highlights rows of AppState.ScheduleRules and
' copies the chosen rule into the editor text boxes, while OnItemSelected jumps from the rule at
' AppState.SnapX to matching rows of AppState.SelectedEntries. MouseDown records the press
' position in _mouseDownX and _mouseDownY, MouseMove turns a vertical left drag into
' AppState.ScrollOffset and tracks the hovered row, and MouseUp treats a release at exactly the
' press position as a click. A right press or a click finds the row through ComputeItemIndex,
' stores it in AppState.SnapX, and fills either the Third or the Fourth group of boxes depending
' on the rule's IsActive. NextMatchIndex keeps static state between calls so that repeating the
' same lookup steps through every match in turn, and CheckDuplicateNames recomputes
' HasDuplicateNames from the rule list.
Imports System.Threading

Partial Public Class MainForm2
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' When True, the MouseEnter and MouseLeave handlers return without changing any state.
    ''' </summary>
    Public IsRendering As Boolean

    ''' <summary>
    ''' Returns an index into AppState.SelectedEntries whose IconFilePath (click mode) or Category
    ''' (list mode) equals searchText, or -1 when none does. A new text, a change of mode for the
    ''' same text, or DirtyTimeList being set rebuilds the match list and returns its first entry;
    ''' otherwise each call advances a cursor and wraps. Example: Category matches at 2, 5 and 9
    ''' give 2, then 5, 9, 2 on successive calls.
    ''' </summary>
    Private Function NextMatchIndex(ByVal searchText As String, ByVal isClickMode As Boolean) As Integer
        Dim direction As String
        If isClickMode Then
            direction = "前"
        Else
            direction = "後"
        End If

        ' These statics persist across calls and hold the match list, the current position in it
        ' and the search key it was built for.
        Static _matchIndices(0) As Integer
        Static _matchCursor As Integer = -1
        Static _hasMatches As Boolean = False
        Static _cachedSearchText As String
        Static _cachedDirection As String = 0

        Dim lastIndex As Integer = -1
        Dim i As Integer
        Dim firstIndex As Integer
        Dim entryName As String
        Dim j As Integer
        Dim entryLabel As String

        Dim result As Integer = -1

        ' And binds tighter than Or, so the list is rebuilt when the text differs, when only the
        ' mode differs, or when DirtyTimeList was set elsewhere; the flag is cleared so later
        ' calls reuse the list.
        If DirtyTimeList OrElse (searchText <> _cachedSearchText Or direction <> _cachedDirection And searchText = _cachedSearchText) Then
            DirtyTimeList = False
            _cachedSearchText = searchText
            _cachedDirection = direction
            _hasMatches = False
            ' Reset to one slot that ReDim Preserve grows by one per match, so after a search with
            ' no match one slot holding 0 remains and only _hasMatches keeps the answer at -1.
            ReDim _matchIndices(0)
            firstIndex = -1
            If isClickMode = True Then
                'クリックモード
                For i = 0 To AppState.SelectedEntries.Length - 1
                    entryName = AppState.SelectedEntries(i).IconFilePath
                    If entryName = searchText Then
                        lastIndex = lastIndex + 1
                        ReDim Preserve _matchIndices(lastIndex)
                        _matchIndices(lastIndex) = i
                        _hasMatches = True
                        If firstIndex < 0 Then firstIndex = i
                    End If
                Next
            Else
                '選択リストモード
                For j = 0 To AppState.SelectedEntries.Length - 1
                    entryLabel = AppState.SelectedEntries(j).Category
                    If entryLabel = searchText Then
                        lastIndex = lastIndex + 1
                        ReDim Preserve _matchIndices(lastIndex)
                        _matchIndices(lastIndex) = j
                        _hasMatches = True
                        If firstIndex < 0 Then firstIndex = j
                    End If
                Next
            End If
            '該当がみつからない場合は動作無し.
            If lastIndex >= 0 Then
                ' A rebuild always starts from the first match in list order.
                result = _matchIndices(0)
                _matchCursor = 0
            End If
        Else
            '同じ検索の場合は次の該当位置へ
            _matchCursor = _matchCursor + 1
            ' Wrapping after the last match makes repeated calls cycle.
            If _matchCursor >= _matchIndices.Length Then _matchCursor = 0
            result = _matchIndices(_matchCursor)
        End If

        ' Covers both a rebuild with no match and later repeats of that same search.
        If Not _hasMatches Then Return -1
        Return result
    End Function

    ''' <summary>
    ''' Sets HasDuplicateNames when any two rules share a non-empty Comment, or share a non-empty
    ''' Name and the same IsActive value. Each pass compares every pair once, since k starts at i +
    ''' 1, and stops at the first duplicate.
    ''' </summary>
    Public Sub CheckDuplicateNames()
        'ファイル重複チェック
        Dim duplicated As Boolean = False
        'ファイル名をすべて調べる
        Dim i As Integer
        Dim isProgram As Boolean
        Dim filePath As String
        Dim k As Integer
        Dim otherIsProgram As Boolean
        Dim otherFilePath As String
        For i = 0 To AppState.ScheduleRules.Length - 1
            filePath = AppState.ScheduleRules(i).Comment
            isProgram = AppState.ScheduleRules(i).IsActive
            If filePath <> "" Then
                For k = i + 1 To AppState.ScheduleRules.Length - 1
                    otherFilePath = AppState.ScheduleRules(k).Comment
                    otherIsProgram = AppState.ScheduleRules(k).IsActive
                    ' Comment duplicates count whatever IsActive is, unlike the Name pass below.
                    If filePath = otherFilePath And Not (otherFilePath = "") Then
                        duplicated = True
                        ' Setting both counters to 10000 acts as a break out of both loops.
                        i = 10000
                        k = 10000
                    End If
                Next
            End If
        Next
        HasDuplicateNames = duplicated

        '表示名をすべて調べる
        Dim duplicatedTitle As Boolean = False
        Dim m As Integer
        Dim title As String
        Dim titleIsProgram As Boolean
        Dim n As Integer
        Dim otherTitleIsProgram As Boolean
        Dim otherTitle As String
        For m = 0 To AppState.ScheduleRules.Length - 1
            title = AppState.ScheduleRules(m).Name
            titleIsProgram = AppState.ScheduleRules(m).IsActive
            If title <> "" Then
                For n = m + 1 To AppState.ScheduleRules.Length - 1
                    otherTitle = AppState.ScheduleRules(n).Name
                    otherTitleIsProgram = AppState.ScheduleRules(n).IsActive
                    ' Example: an active and an inactive rule both named "News" are not a
                    ' duplicate; two active ones are.
                    If title = otherTitle And Not (otherTitle = "") And titleIsProgram = otherTitleIsProgram Then
                        duplicatedTitle = True
                        m = 10000
                        n = 10000
                    End If
                Next
            End If
        Next
        ' Combines both passes, replacing the value assigned after the first pass.
        HasDuplicateNames = duplicated Or duplicatedTitle
    End Sub

    ''' <summary>
    ''' Jumps from the rule at AppState.SnapX to the SelectedEntries row that NextMatchIndex gives
    ''' for its Name, switching to TabPage2 unless IsNavigating was set.
    ''' </summary>
    Private Sub OnItemSelected(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim targetIndex As Integer
        Dim nextIndex As Integer

        'ラベル名と属性値を取り出す.
        Dim itemFlag As String
        Dim itemText As String
        ' Reading the name once inside Try makes an out-of-range SnapX end the handler quietly.
        Try
            Dim probe As String = AppState.ScheduleRules(AppState.SnapX).Name
        Catch ex As Exception
            Exit Sub
        End Try
        itemText = AppState.ScheduleRules(AppState.SnapX).Name
        ' IsActive is held as a string here and turned back with CBool below to choose the match
        ' mode.
        itemFlag = AppState.ScheduleRules(AppState.SnapX).IsActive

        _isRefreshing = False
        ' With no scroll, an inactive rule is not looked up: the panel is redrawn six times 80 ms
        ' apart with _isRefreshing set, blocking about half a second, then drawn once normally.
        If AppState.ScrollOffset = 0 Then
            Dim isActive As Boolean = AppState.ScheduleRules(AppState.SnapX).IsActive
            If isActive = False Then
                _isRefreshing = True
                For pass As Integer = 1 To 6
                    TimelinePanel.Refresh()
                    Thread.Sleep(80)    '80msウエイト
                Next
                _isRefreshing = False
                TimelinePanel.Refresh()
                Exit Sub
            End If
        End If

        'クリックしたラベル名を探して位置を返す
        targetIndex = -1
        Dim i As Integer
        Dim entryName As String
        Dim entryLabel As String
        For i = 0 To AppState.SelectedEntries.Length - 1
            entryName = AppState.SelectedEntries(i).IconFilePath
            entryLabel = AppState.SelectedEntries(i).Category
            If CBool(itemFlag) And entryName = itemText Then
                targetIndex = i
                i = 10000                   'break
            End If
            If Not CBool(itemFlag) And entryLabel = itemText Then
                targetIndex = i
                i = 10000                   'break
            End If
        Next

        nextIndex = NextMatchIndex(itemText, CBool(itemFlag))
        ' IsNavigating is consumed here: a call made with it set skips the tab switch and clears
        ' it.
        If IsNavigating = False Then
            MainTabControl.SelectedTab = TabPage2
            MainTabControl.Refresh()
        Else
            IsNavigating = False
        End If
        TimelinePanel.Focus()
        targetIndex = nextIndex
        ' No match leaves the selection unchanged, though the tab switch above has already
        ' happened.
        If targetIndex < 0 Then Exit Sub
        If targetIndex > AppState.SelectedEntries.Length - 1 Then targetIndex = AppState.SelectedEntries.Length - 1
        AppState.SelectedRow = targetIndex
        SelectEntry(AppState.SelectedRow)
        DetailPanel.Refresh()
    End Sub

    ''' <summary>
    ''' Accepts an event and returns at once without any effect.
    ''' </summary>
    Private Sub HandleEmptyEvent(ByVal sender As Object, ByVal e As System.EventArgs)
        Exit Sub
    End Sub

    ''' <summary>
    ''' Records the press position that OnListMouseUp2 compares with the release to detect a click;
    ''' a right press also selects the rule under the cursor at once.
    ''' </summary>
    Private Sub OnListMouseDown2(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TimelinePanel.MouseDown
        If _isReadOnly Then
            AppState.IsPenDown = True
        End If
        TimelinePanel.Focus()
        _mouseDownX = e.X
        _mouseDownY = e.Y
        AppState.IsEraserActive = False

        'オプション項目数が多くなったら警告
        If AppState.ScheduleRules.Length >= AppState.RefreshIntervalMs / 2 Then
            Static _needsLimitWarning As Boolean = True
            If _needsLimitWarning Then
                _needsLimitWarning = False
                AppState.ShowInfoMessage("オプション項目数が多くなって最大登録数に迫っています" & ChrW(13) & ChrW(10) & _
                    "誤動作を回避するために未使用で不必要なオプションを" & ChrW(13) & ChrW(10) & _
                    "オプション項目一覧から削除することをおすすめします")
                Exit Sub
            End If
        End If

        If e.Button = System.Windows.Forms.MouseButtons.Right Then
            If AppState.ScrollOffset <> 0 Then
                ' Snaps SnapY down to a multiple of PenWidth before clearing the scroll, e.g. 37
                ' with PenWidth 10 becomes 30.
                AppState.SnapY = CInt(Int(AppState.SnapY / AppState.PenWidth) * AppState.PenWidth)
                AppState.ScrollOffset = 0
            End If
            ' Always true after the reset above.
            If AppState.ScrollOffset = 0 Then
                Dim clickedIndex As Integer 'クリックアイテム
                Dim itemTitle As String
                Dim isProgram As Boolean

                clickedIndex = CInt(ComputeItemIndex())
                If clickedIndex < 0 Then clickedIndex = 0
                If clickedIndex > AppState.ScheduleRules.Length - 1 Then clickedIndex = AppState.ScheduleRules.Length - 1
                AppState.SnapX = clickedIndex
                itemTitle = AppState.ScheduleRules(clickedIndex).Name
                TimelinePanel.Refresh()

                isProgram = AppState.ScheduleRules(clickedIndex).IsActive
                ' Active rules fill the Third boxes and SecondTextBox through ReadyCount; inactive
                ' rules fill the Fourth boxes and FirstTextBox through ReadCount.
                If isProgram Then
                    AppState.ReadyCount = clickedIndex
                    AppState.PendingTitle = itemTitle
                    ' The flag is raised only while ThirdTextBox is assigned, not while
                    ' ThirdDetailTextBox is.
                    _isSettingEditorText = True
                    ThirdTextBox.Text = itemTitle
                    _isSettingEditorText = False
                    ThirdDetailTextBox.Text = itemTitle
                    Dim programFile As String
                    programFile = AppState.ScheduleRules(AppState.ReadyCount).Comment
                    SecondTextBox.Text = programFile
                Else
                    AppState.ReadCount = clickedIndex
                    AppState.PendingMessage = itemTitle
                    ' Here the flag also covers FourthDetailTextBox, unlike in OnListMouseUp2.
                    _isSettingAltText = True
                    FourthTextBox.Text = itemTitle
                    FourthDetailTextBox.Text = itemTitle
                    _isSettingAltText = False
                    Dim itemFile As String
                    itemFile = AppState.ScheduleRules(AppState.ReadCount).Comment
                    FirstTextBox.Text = itemFile
                End If
            End If
            UpdateTrackFlags()
        End If
        TimelinePanel.Focus()
        AppState.ColumnSpacing = 0
        AppState.IsPenDown = True
    End Sub

    ''' <summary>
    ''' Only when not read-only, not rendering, loading or showing a popup, and with the option tab
    ''' active, takes focus and arms pen, drag and hover state for the panel.
    ''' </summary>
    Private Sub OnListMouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles TimelinePanel.MouseEnter
        If IsRendering Or IsPopupShown Or IsItemLoading Then Exit Sub
        If _isReadOnly = True Then Exit Sub
        If IsOptionTabActive() = False Then Exit Sub
        Hidden = False
        _isDragActive = True
        AppState.IsPenDown = True
        TimelinePanel.Focus()
        TimelinePanel.Refresh()
        _hoverArmed = True
    End Sub

    Private Sub OnListMouseLeave2(ByVal sender As Object, ByVal e As System.EventArgs) Handles TimelinePanel.MouseLeave
        If IsRendering Or IsPopupShown Or IsItemLoading Then Exit Sub
        ' Cleared so the next move or enter sets it again after checking IsOptionTabActive.
        AppState.IsPenDown = False
        TimelinePanel.Refresh()
    End Sub

    Private Sub OnListMouseMove2(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TimelinePanel.MouseMove
        Dim moveX, moveY As Integer
        moveX = e.X
        moveY = e.Y

        If e.Button = System.Windows.Forms.MouseButtons.Left Then
            Dim scrollCount As Integer
            If _mouseDownY - moveY <> 0 Then
                '上下ドラッグ量からスクロール数を計算する
                scrollCount = -(moveY - _mouseDownY) / 2 / 4
                AppState.ScrollOffset = scrollCount
                ' Limits the offset to plus or minus ListPageSize.
                If AppState.ScrollOffset > AppState.ListPageSize Then AppState.ScrollOffset = AppState.ListPageSize
                If AppState.ScrollOffset < -AppState.ListPageSize Then AppState.ScrollOffset = -AppState.ListPageSize
            End If
        End If

        If _isReadOnly = False Then
            If Not (AppState.IsPenDown) Then
                If IsOptionTabActive() = False Then Exit Sub
                AppState.IsPenDown = True
                TimelinePanel.Focus()
            End If

            ' Only the first real cursor movement after IsHidden is cleared sets it and stamps
            ' _dragStartTime.
            If (AppState.IsHidden) = False And _lastCursorPosition <> Cursor.Position Then
                If IsOptionTabActive() = False Then Exit Sub
                AppState.IsPenDown = True
                AppState.IsHidden = True
                TimelinePanel.Focus()
                _dragStartTime = Now
            End If

            _lastMoveX = e.X
            _lastMoveY = e.Y
            If AppState.ScrollOffset = 0 Then
                Dim row As Integer
                Dim fraction As Single
                ' The panel is treated as five equal rows and fraction is the position inside the
                ' row, from 0 up to 1. Example: height 250 and y 110 give 2.2, so row 2 with
                ' fraction 0.2.
                row = Int(_lastMoveY / (TimelinePanel.Height) * 5)
                fraction = CSng(_lastMoveY / (TimelinePanel.Height) * 5 - row)
                Dim originalRow As Integer = row
                ' When sorted, the outer 40% of a row next to the highlighted row counts as that
                ' row, so in the example above a highlighted row 1 stays the hover target.
                If AppState.IsSorted = True Then
                    If 1 >= fraction And fraction >= 0.6 Then
                        If row + 1 = _highlightedRow Then row = row + 1
                    End If
                    If 0 <= fraction And fraction <= 0.4 Then
                        If row - 1 = _highlightedRow Then row = row - 1
                    End If
                End If

                _hoverIndex2 = row
                TimelinePanel.Refresh()
            End If
        End If
        ' The early exits above skip this update, so the next move still sees the cursor as
        ' changed.
        _lastCursorPosition = Cursor.Position
    End Sub

    ''' <summary>
    ''' A release inside the label column toggles _pendingSave; a release at exactly the press
    ''' coordinates is a click that selects the rule like the right-button path, enables the
    ''' matching button and may advance the guided steps.
    ''' </summary>
    Private Sub OnListMouseUp2(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TimelinePanel.MouseUp
        _dragStartTime = Now
        Dim upX As Integer
        upX = e.X

        If upX <= _labelWidth Then
            CheckDuplicateNames()
            ' Duplicate names are rechecked before the toggle, and HoverCheckBox mirrors the new
            ' value.
            _pendingSave = Not (_pendingSave)
            HoverCheckBox.Checked = _pendingSave
            TimelinePanel.Refresh()
            DetailPanel.Refresh()
        End If

        ' Any movement between press and release, even one pixel, makes this not a click.
        If _mouseDownX = e.X And _mouseDownY = e.Y Then
            If AppState.ScrollOffset = 0 Then
                Dim clickedIndex As Integer
                Dim itemTitle As String
                Dim isProgram As Boolean
                clickedIndex = CInt(ComputeItemIndex())
                If clickedIndex < 0 Then clickedIndex = 0
                If clickedIndex > AppState.ScheduleRules.Length - 1 Then clickedIndex = AppState.ScheduleRules.Length - 1
                AppState.SnapX = clickedIndex
                itemTitle = AppState.ScheduleRules(clickedIndex).Name
                TimelinePanel.Refresh()
                ' _isUpdatingSelection stays set through UpdateButtonsState.
                _isUpdatingSelection = True
                isProgram = AppState.ScheduleRules(clickedIndex).IsActive
                If isProgram Then
                    AppState.ReadyCount = clickedIndex
                    AppState.PendingTitle = itemTitle
                    _isSettingEditorText = True
                    ThirdTextBox.Text = itemTitle
                    _isSettingEditorText = False
                    ThirdDetailTextBox.Text = itemTitle
                    Dim programFile As String
                    programFile = AppState.ScheduleRules(AppState.ReadyCount).Comment
                    SecondTextBox.Text = programFile
                    FirstButton.Enabled = True
                Else
                    AppState.ReadCount = clickedIndex
                    AppState.PendingMessage = itemTitle
                    _isSettingAltText = True
                    FourthTextBox.Text = itemTitle
                    _isSettingAltText = False
                    FourthDetailTextBox.Text = itemTitle
                    Dim itemFile As String
                    itemFile = AppState.ScheduleRules(AppState.ReadCount).Comment
                    FirstTextBox.Text = itemFile
                    SecondButton.Enabled = True
                End If

                UpdateButtonsState()
                _isUpdatingSelection = False

                Dim overflow As Integer
                ' A click within PenWidth of the right edge opens the context menu; e.g. width
                ' 300, PenWidth 20 and x 285 give 5.
                overflow = e.X - TimelinePanel.Width + AppState.PenWidth
                If overflow > 0 Then
                    OptionContextMenu.Show(Cursor.Position)
                End If

                ' Steps advance only on a matching click: 5 to 6 needs an active rule, 6 to 7 an
                ' inactive one, 17 to 18 any rule, each followed by ShowNavigationStep.
                If AppState.IsChanged Then
                    If AppState.RepeatLimit = 5 Then
                        If isProgram = True Then
                            AppState.RepeatLimit = 6
                            ShowNavigationStep()
                        End If
                    ElseIf AppState.RepeatLimit = 6 Then
                        If isProgram = False Then
                            AppState.RepeatLimit = 7
                            ShowNavigationStep()
                        End If
                    ElseIf AppState.RepeatLimit = 17 Then
                        AppState.RepeatLimit = 18
                        ShowNavigationStep()
                    End If
                End If

                UpdateTrackFlags()
            End If

            TimelinePanel.Focus()
            If AppState.ScrollOffset <> 0 Then
                ' A click while scrolled reduces the offset to 1 or -1, keeping its sign.
                AppState.ScrollOffset = Math.Sign(AppState.ScrollOffset)
            End If
        Else
            ' A drag that ends while scrolled turns on the eraser flag, which the next press
            ' clears.
            If AppState.ScrollOffset <> 0 Then
                AppState.IsEraserActive = True
            End If
        End If
    End Sub

End Class

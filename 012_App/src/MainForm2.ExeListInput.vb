' Handles mouse, drag-and-drop and scroll-timer input for the EXE list picture on the main form,
' and ties a chosen menu item back to rows of AppState.SelectedEntries. Clicks and right-clicks
' set AppState.ClickCount, copy the item's title into the detail text box and redraw. A vertical
' drag becomes AppState.Offset, which each ScrollTimer tick feeds through ScrollStep to move
' ScaleFactor until an end is reached. SelectEntry resolves a title to a row through
' FindMatchIndex, whose static state makes repeated calls with one name cycle through duplicates
' until DirtyFirstList is set again. Dropped .exe files or shortcuts are registered and saved, and
' ScanForDuplicates groups items whose names differ only by a digit or underscore suffix and
' offers a removal dialog.
Imports System.IO
Imports System.Threading
Partial Public Class MainForm2
    Inherits Form

    ''' <summary>
    ''' While True, the list's mouse enter and leave handlers return at once and leave the hover
    ''' state untouched.
    ''' </summary>
    Public IsDialogShown As Boolean
    ''' <summary>
    ''' Returns an index into AppState.SelectedEntries whose Arguments equals name exactly, case
    ''' included, or -1 when there is none. A fresh name, or any call after DirtyFirstList was set
    ''' True, rebuilds the match list and returns its first entry. A repeated call with the same
    ''' name and a clean flag returns the next match and wraps around. Example: matches at rows 2, 5
    ''' and 9 give 2, 5, 9, 2 on successive calls.
    ''' </summary>
    Private Function FindMatchIndex(ByVal name As String) As Integer
        ' These Static locals keep the last name, its match rows, the cycle position and the found
        ' flag across calls, per form instance. The starting string only makes the first call
        ' differ from an ordinary name.
        Static _lastLookupName As String = "初期設定いじるなよ"
        ' Starts with one element so index 0 exists if the cycling path runs before any scan.
        Static _lookupMatches() As Integer = New Integer(0) {}
        Static _lookupCycleIndex As Integer = -1
        Static _hasLookupMatch As Boolean = False
        Dim lastMatch As Integer = -1
        Dim result As Integer = -1
        Dim firstMatch As Integer
        Dim i As Integer
        Dim entryPath As String
        ' The rebuild is skipped only when the list is not marked dirty and the name equals the
        ' previous one.
        If DirtyFirstList = False Then
            If _lastLookupName = name Then
                GoTo NextMatch
            End If
        End If
        ' Clearing the flag here means later calls with this name cycle rather than rescan, until
        ' other code marks the list dirty.
        DirtyFirstList = False
        _lastLookupName = name
        _hasLookupMatch = False
        ' Discards earlier matches. lastMatch starts at -1, so the first match lands at index 0,
        ' and the array then grows one slot per match.
        ReDim _lookupMatches(0)
        firstMatch = -1
        For i = 0 To UBound(AppState.SelectedEntries)
            entryPath = AppState.SelectedEntries(i).Arguments
            If entryPath = name Then
                lastMatch = lastMatch + 1
                ReDim Preserve _lookupMatches(lastMatch)
                _lookupMatches(lastMatch) = i
                _hasLookupMatch = True
                If firstMatch < 0 Then
                    firstMatch = i
                End If
            End If
        Next
        ' A fresh scan always restarts the cycle at the first match.
        If lastMatch >= 0 Then
            result = _lookupMatches(0)
            _lookupCycleIndex = 0
        End If
        GoTo Finish
NextMatch:
        ' Example: three matches give UBound 2, so index 2 plus 1 is 3, which is at least 3, and
        ' the cycle wraps to 0.
        _lookupCycleIndex = _lookupCycleIndex + 1
        If _lookupCycleIndex >= UBound(_lookupMatches) + 1 Then
            _lookupCycleIndex = 0
        End If
        result = _lookupMatches(_lookupCycleIndex)
Finish:
        ' With no match, -1 is returned even on the cycling path, where slot 0 still holds 0 from
        ' the ReDim.
        If _hasLookupMatch = False Then
            Return -1
        Else
            Return result
        End If
    End Function
    ''' <summary>
    ''' When ClickCount points past the last menu item, the typed text is looked up among the
    ''' MenuItems titles, ignoring case, and the first hit becomes ClickCount. The list then
    ''' animates and the entry is selected either way.
    ''' </summary>
    Private Sub OnSearchBoxChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles FirstDetailTextBox.DoubleClick
        Dim searchText As String
        Dim i As Integer
        Dim itemPath As String
        ' An in-range ClickCount is kept as it is; the typed text is only consulted when the
        ' selection is out of range.
        If AppState.ClickCount > UBound(AppState.MenuItems) Then
            searchText = FirstDetailTextBox.Text
            For i = 0 To UBound(AppState.MenuItems)
                itemPath = AppState.MenuItems(i).Title
                ' Only non-empty titles and text are compared.
                If itemPath <> "" And searchText <> "" Then
                    If itemPath.ToLower = searchText.ToLower Then
                        AppState.ClickCount = i
                        ' Pushing i past the upper bound ends the For loop at the first match.
                        i = 100000
                    End If
                End If
            Next
        End If
        AnimateToPosition()
        SelectEntry(sender, e)
    End Sub
    ''' <summary>
    ''' Selects the entry for the title at MenuItems(ClickCount). An out-of-range ClickCount is
    ''' caught by the Try and ends the call. While no scroll step is pending, a disabled item
    ''' flashes the list and stops there. Otherwise the main tab is shown and the row from
    ''' FindMatchIndex is selected, clamped to the last entry. A result of -1 ends the call after
    ''' the tab switch.
    ''' </summary>
    Private Sub SelectEntry(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim matchIndex As Integer
        Dim index As Integer
        Dim selectedPath As String
        Dim entryPath As String
        Dim snapX As Integer
        Try
            selectedPath = AppState.MenuItems(AppState.ClickCount).Title
        Catch ex As Exception
            Exit Sub
        End Try
        selectedPath = AppState.MenuItems(AppState.ClickCount).Title
        matchIndex = -1
        _isFlashing2 = False
        ' The disabled check runs only while the list is not scrolling (Offset 0).
        If AppState.Offset = 0 Then
            If AppState.MenuItems(AppState.ClickCount).IsEnabled = False Then
                _isFlashing2 = True
                ' Refresh repaints at once while _isFlashing2 is True, and each Sleep holds the UI
                ' thread. Six rounds of 80 ms block input for about half a second.
                For index = 1 To 6
                    EntryListPicture.Refresh()
                    Threading.Thread.Sleep(80)
                Next
                _isFlashing2 = False
                EntryListPicture.Refresh()
                Exit Sub
            End If
        End If
        For index = 0 To UBound(AppState.SelectedEntries)
            entryPath = AppState.SelectedEntries(index).Arguments
            If entryPath = selectedPath Then
                matchIndex = index
                index = 10000
            End If
        Next
        ' Selecting the same title again steps through duplicate rows in SelectedEntries, through
        ' FindMatchIndex's static cycle.
        index = FindMatchIndex(selectedPath)
        MainTabControl.SelectedTab = MainTabPage
        MainTabControl.Refresh()
        Label32.Refresh()
        matchIndex = index
        If matchIndex < 0 Then Exit Sub
        ' Clamps to the last valid row so the Integer overload never gets an index past the array.
        If matchIndex > UBound(AppState.SelectedEntries) Then
            matchIndex = UBound(AppState.SelectedEntries)
        End If
        AppState.TimerInstance.Reset()
        snapX = AppState.SnapX
        AppState.SelectedRow = matchIndex
        ' The Integer overload of SelectEntry receives the row just stored in SelectedRow.
        SelectEntry(AppState.SelectedRow)
        DetailPicture.Refresh()
    End Sub
    ''' <summary>
    ''' After a drop, if AppState.IsChanged is True and RepeatLimit is 8, RepeatLimit advances to 9
    ''' and the next navigation step is shown.
    ''' </summary>
    Private Sub OnFilesDropped(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles EntryListPicture.DragDrop
        TryAddDroppedExe(sender, e)
        If AppState.IsChanged = True Then
            If AppState.RepeatLimit = 8 Then
                AppState.RepeatLimit = 9
                ShowNavigationStep()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Every drag is accepted as a copy. Filtering by extension happens only on drop, in
    ''' TryAddDroppedExe.
    ''' </summary>
    Private Sub OnFileDragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles EntryListPicture.DragEnter
        e.Effect = DragDropEffects.Copy
    End Sub
    ''' <summary>
    ''' Only the first dropped file is used. A .lnk is passed to ResolveShortcut, and the extension
    ''' is then read again from targetPath. Returns False for an empty drop or anything that is not
    ''' an .exe. Otherwise the file is registered, item links are resolved, options are saved, track
    ''' flags are updated and True is returned. OnDialogClick runs only when RegisterExecutable
    ''' reports True.
    ''' </summary>
    Private Function TryAddDroppedExe(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) As Boolean
        Dim result As Boolean
        Dim droppedLine As String
        Dim isRegistered As Boolean
        Dim note As String
        Dim droppedFiles() As String
        droppedFiles = e.Data.GetData(DataFormats.FileDrop)
        If droppedFiles Is Nothing OrElse droppedFiles.Length = 0 Then Return False
        note = ""
        ' Appending vbNewLine and then cutting the last two characters returns the path unchanged.
        ' Example: a 5-character "a.exe" becomes 7 characters, and Mid(…, 1, 5) gives "a.exe"
        ' back.
        droppedLine = droppedFiles(0) & vbNewLine
        Dim targetPath As String
        Dim extension As String
        Dim droppedPath As String = Mid(droppedLine, 1, Len(droppedLine) - 2)
        targetPath = droppedPath
        extension = Path.GetExtension(droppedPath)
        Dim arguments As String
        Dim resolved As Boolean
        ' ToLower lets ".LNK" or ".Exe" match as well.
        If extension.ToLower = ".lnk" Then
            ResolveShortcut(droppedPath, targetPath, arguments, resolved)
            extension = Path.GetExtension(targetPath)
        End If
        result = False
        If extension.ToLower <> ".exe" Then
            Return False
        End If
        ' Links are resolved and options saved even when RegisterExecutable returns False.
        isRegistered = RegisterExecutable(targetPath)
        AppState.SettingsInstance.ResolveItemLinks()
        AppState.SettingsInstance.SaveOptions()
        UpdateTrackFlags()
        If isRegistered = True Then
            OnDialogClick(sender, e)
        End If
        Return True
    End Function
    ''' <summary>
    ''' Reads the current name in each of four lists by its index. An out-of-range index is reset
    ''' (ClickCount, DragStartX and ReadyCount to 0, ReadCount to 1) and counts as empty. Both run
    ''' buttons are disabled only when all four are empty; nothing here enables them.
    ''' </summary>
    Private Sub UpdateButtonsState()
        Dim secondRule As String
        Dim firstRule As String
        Dim menuPath As String
        Dim alternatePath As String
        Try
            menuPath = AppState.MenuItems(AppState.ClickCount).Title
        Catch ex As Exception
            AppState.ClickCount = 0
            menuPath = ""
        End Try
        Try
            alternatePath = AppState.AlternateMenuItems(AppState.DragStartX).Title
        Catch ex As Exception
            AppState.DragStartX = 0
            alternatePath = ""
        End Try
        Try
            firstRule = AppState.ScheduleRules(AppState.ReadyCount).Name
        Catch ex As Exception
            AppState.ReadyCount = 0
            firstRule = ""
        End Try
        Try
            secondRule = AppState.ScheduleRules(AppState.ReadCount).Name
        Catch ex As Exception
            AppState.ReadCount = 1
            secondRule = ""
        End Try
        If menuPath = "" And alternatePath = "" And secondRule = "" And firstRule = "" Then
            RunButton.Enabled = False
            RunSelectedButton.Enabled = False
        End If
    End Sub
    ''' <summary>
    ''' Groups MenuItems by a base name: one trailing "_", then one trailing digit, then another
    ''' trailing "_" are stripped, and names are compared ignoring case. Example: "tool_2", "Tool"
    ''' and "tool2_" all reduce to "tool". Pass 1 counts the groups and the widest group. Pass 2
    ''' repeats the same work to fill _indexGrid and _pathGrid, which are sized from pass 1's
    ''' results. A prompt can then open DuplicateManagerForm and select what it returns.
    ''' </summary>
    Private Sub ScanForDuplicates()
        Dim names(0) As String
        Dim counts(0) As String
        Dim visited() As Boolean
        Dim pass As Integer = 1
        Dim i As Integer
        Dim baseName As String
        Dim originalName As String
        Dim selectedPath As String
        Dim lastChar As String
        Dim j As Integer
        Dim otherName As String
        Dim otherOriginal As String
        Dim isNew As Boolean
        Dim foundIndex As Integer
        Dim k As Integer
        Dim knownName As String
        Dim dialog As DuplicateManagerForm
        Dim message As String
        Dim x As Integer
        Dim y As Integer
        Dim matchIndex As Integer
        Dim n As Integer
        Do
            ' visited is cleared on each pass so that pass 2 sees the same grouping as pass 1.
            ReDim visited(UBound(AppState.MenuItems))
            If pass = 2 Then
                ReDim _indexGrid(_duplicateLastIndex, _maxDuplicateCount)
                ReDim _pathGrid(_duplicateLastIndex, _maxDuplicateCount)
            End If
            ' Group slots start at 1; slot 0 of names stays empty, so _duplicateLastIndex 0 means
            ' no duplicates were found.
            _duplicateLastIndex = 0
            ReDim names(0)
            ReDim counts(0)
            _maxDuplicateCount = -1
            For i = 0 To UBound(AppState.MenuItems)
                baseName = AppState.MenuItems(i).Path
                originalName = baseName
                If Strings.Right(baseName, 1) = "_" Then
                    baseName = Mid(baseName, 1, Len(baseName) - 1)
                End If
                lastChar = Strings.Right(baseName, 1)
                If lastChar >= "0" And lastChar <= "9" Then
                    baseName = Mid(baseName, 1, Len(baseName) - 1)
                End If
                If Strings.Right(baseName, 1) = "_" Then
                    baseName = Mid(baseName, 1, Len(baseName) - 1)
                End If
                ' This one fixed name keeps its original four characters instead of the trimmed
                ' form.
                If baseName = "各実行" And Len(originalName) = 4 Then
                    baseName = originalName
                End If
                ' j starts at i, and the i <> j test skips the item itself. Each later unvisited
                ' item with the same base name joins the group.
                For j = i To UBound(AppState.MenuItems)
                    otherName = AppState.MenuItems(j).Path
                    otherOriginal = otherName
                    If i <> j Then
                        If Strings.Right(otherName, 1) = "_" Then
                            otherName = Mid(otherName, 1, Len(otherName) - 1)
                        End If
                        lastChar = Strings.Right(otherName, 1)
                        If lastChar >= "0" And lastChar <= "9" Then
                            otherName = Mid(otherName, 1, Len(otherName) - 1)
                        End If
                        If Strings.Right(otherName, 1) = "_" Then
                            otherName = Mid(otherName, 1, Len(otherName) - 1)
                        End If
                        If otherName = "各実行" And Len(otherOriginal) = 4 Then
                            otherName = otherOriginal
                        End If
                        If baseName.ToLower = otherName.ToLower Then
                            If visited(j) = False Then
                                visited(j) = True
                                isNew = True
                                foundIndex = -1
                                ' Looks for an existing group with this base name; foundIndex ends
                                ' on the last matching slot.
                                For k = 0 To _duplicateLastIndex
                                    knownName = names(k)
                                    If knownName <> "" Then
                                        If baseName.ToLower = knownName.ToLower Then
                                            isNew = False
                                            foundIndex = k
                                        End If
                                    End If
                                Next
                                If isNew = True Then
                                    _duplicateLastIndex = _duplicateLastIndex + 1
                                    ReDim Preserve names(_duplicateLastIndex)
                                    ReDim Preserve counts(_duplicateLastIndex)
                                    names(_duplicateLastIndex) = baseName
                                    counts(_duplicateLastIndex) = 1
                                    ' A new group holds i in column 0 and j in column 1, so its
                                    ' count of 1 is the highest column used. _maxDuplicateCount
                                    ' tracks that highest column, which is the grid's second
                                    ' bound.
                                    If _maxDuplicateCount <= 0 Then
                                        _maxDuplicateCount = 1
                                    End If
                                    If pass = 2 Then
                                        _indexGrid(_duplicateLastIndex, 0) = i
                                        _indexGrid(_duplicateLastIndex, 1) = j
                                        _pathGrid(_duplicateLastIndex, 0) = baseName
                                        _pathGrid(_duplicateLastIndex, 1) = otherName
                                    End If
                                Else
                                    counts(foundIndex) = counts(foundIndex) + 1
                                    If _maxDuplicateCount <= counts(foundIndex) Then
                                        _maxDuplicateCount = counts(foundIndex)
                                    End If
                                    If pass = 2 Then
                                        _indexGrid(_duplicateLastIndex, counts(foundIndex)) = j
                                        _pathGrid(_duplicateLastIndex, counts(foundIndex)) = otherName
                                    End If
                                End If
                            End If
                        End If
                    End If
                Next
            Next
            pass = pass + 1
        Loop Until pass > 2
        ' The grids are filled even when the prompt is suppressed.
        If _suppressDuplicatePrompt = True Then Exit Sub
        If _duplicateLastIndex = 0 Then Exit Sub
        If _duplicateLastIndex >= 0 Then
            message = "異なるフォルダにある同じEXEファイル名のファイルが検出されました"
            For n = 0 To _duplicateLastIndex
                ' Indexes 0 to 7 are listed, with slot 0 empty. Eight or more groups add one extra
                ' line in place of the rest.
                If n <= 7 Then
                    message = message & names(n) & vbNewLine
                End If
            Next
            If _duplicateLastIndex >= 8 Then
                message = message & "他EXE　多数" & vbNewLine
            End If
            message = message & vbNewLine
            message = message & "重要なEXEだけを残すために削除画面を開きますか"
            If AppState.ShowMessage(message, MsgBoxStyle.YesNo) = MsgBoxResult.No Then
                Exit Sub
            End If
            ' This form and the main window stay hidden while the modal dialog is open, and both
            ' are shown again after it closes.
            Me.WindowState = FormWindowState.Minimized
            Me.Hide()
            Global.App.Settings.AppHost.MainWindowHost.MainForm.Hide()
            _hideOnMinimize = True
            Thread.Sleep(500)
            dialog = New DuplicateManagerForm
            ' The dialog gets the group count, the highest column index and copies of the name and
            ' index arrays.
            dialog.ItemCount = _duplicateLastIndex
            dialog.LastIndex = _maxDuplicateCount
            dialog.FilePaths = names.Clone
            dialog.EntryIndices = _indexGrid.Clone
            dialog.ShowDialog()
            ' SelectedPath is read before Dispose releases the dialog.
            selectedPath = dialog.SelectedPath
            dialog.Dispose()
            _hideOnMinimize = False
            Global.App.Settings.AppHost.MainWindowHost.MainForm.Show()
            Me.Show()
            Me.TopMost = AppState.IsTopmost
            MainTabControl.Refresh()
            MainTabPage.Refresh()
            Me.WindowState = FormWindowState.Normal
            ' WorkAreaWidth and WorkAreaHeight serve here as the horizontal and vertical extents. Example:
            ' WorkAreaWidth 1920 and Width 800 give x = 560.
            x = AppState.WorkAreaWidth / 2 - Me.Width / 2
            ' Centres the form vertically in the same way as x.
            y = AppState.WorkAreaHeight / 2 - Me.Height / 2
            Me.Location = New Point(x, y)
            Thread.Sleep(500)
            matchIndex = -1
            ' A title equal to the dialog's choice, ignoring case, becomes ClickCount and the list
            ' animates to it. With no choice or no match, the selection stays as it was.
            If selectedPath <> "" Then
                For n = 1 To UBound(AppState.MenuItems)
                    If AppState.MenuItems(n).Title <> "" Then
                        If AppState.MenuItems(n).Title.ToLower = selectedPath.ToLower Then
                            matchIndex = n
                            n = 10000
                        End If
                    End If
                Next
            End If
            If matchIndex >= 0 Then
                AppState.ClickCount = matchIndex
                AnimateToPosition()
            End If
        End If
    End Sub
    ''' <summary>
    ''' The action buttons stay disabled during the scan, because ShowDialog inside it keeps
    ''' processing messages. Finding no groups shows a notice; otherwise all four list pictures are
    ''' redrawn.
    ''' </summary>
    Private Sub OnScanDuplicatesClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles DuplicateCheckButton.Click
        ActionButton1.Enabled = False
        ActionButton2.Enabled = False
        ScanForDuplicates()
        ActionButton1.Enabled = True
        ActionButton2.Enabled = True
        If _duplicateLastIndex = 0 Then
            showMessageWindow("ダブり調査", "ダブったEXEは検出されませんでした")
            Exit Sub
        End If
        Hidden = False
        EntryListPicture.Refresh()
        ListHeaderPicture.Refresh()
        ListFooterPicture.Refresh()
        DetailPicture.Refresh()
    End Sub
    Private Sub OnListMouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles EntryListPicture.MouseDown
        Dim selectedPath As String
        Dim row As Integer
        If _isReadOnly = True Then
            AppState.IsTopmostPending = True
        End If
        EntryListPicture.Focus()
        AppState.ColumnSpacing = 0
        ' Example: PollIntervalMs 1000 warns from 500 items on. The warning shows once per form
        ' instance, and that click is used up by it.
        If AppState.MenuItems.Length >= AppState.PollIntervalMs / 2 Then
            Static _warningShown As Boolean = True
            If _warningShown = True Then
                _warningShown = False
                AppState.ShowInfoMessage("実行ファイルEXE項目数が多くなって最大登録数に迫っています" & vbNewLine & "誤動作を回避するために未使用で不必要なEXEを" & vbNewLine & "EXE項目一覧から削除することをおすすめします")
                Exit Sub
            End If
        End If
        ' A pending duplicate scan runs on the first mouse down after it was requested.
        If _pendingScan = True Then
            ScanForDuplicates()
            _pendingScan = False
        End If
        EntryListPicture.Focus()
        ' The press point lets MouseMove turn the drag distance into Offset and lets MouseUp tell
        ' a click from a drag.
        _mouseDownX = e.X
        _mouseDownY = e.Y
        AppState.IsDragging = False
        ' A right click stops any scrolling by snapping to a whole row and zeroing Offset. It then
        ' selects the row from ComputeFrameIndex and shows its title.
        If e.Button = MouseButtons.Right Then
            If AppState.Offset <> 0 Then
                ' Snaps the scroll position down to a whole row. Example: ScaleFactor 130 and
                ' ExeRowHeight 40 give 120.
                AppState.ScaleFactor = Int(AppState.ScaleFactor / AppState.ExeRowHeight) * AppState.ExeRowHeight
                AppState.Offset = 0
            End If
            ' The block above leaves Offset at 0, so this always runs for a right click.
            If AppState.Offset = 0 Then
                row = Int((AppState.ScaleFactor + _mouseDownY) / AppState.ExeRowHeight)
                row = ComputeFrameIndex()
                AppState.ClickCount = row
                UpdateFilterFlags()
                UpdateFilterFlags()
                UpdateTrackFlags()
                selectedPath = AppState.MenuItems(row).Title
                FirstDetailTextBox.Text = selectedPath
                PictureBox2.Refresh()
                EntryListPicture.Refresh()
                UpdateButtonStates(0)
            End If
        End If
        EntryListPicture.Focus()
        AppState.ColumnSpacing = 0
        AppState.IsTopmostPending = True
    End Sub
    ''' <summary>
    ''' Arms the hover state on mouse enter, unless a dialog, item load or menu is active, the form
    ''' is read-only, or the option tab is not active. The entry time goes into _dragStartTime.
    ''' </summary>
    Private Sub OnDragStart(ByVal sender As Object, ByVal e As System.EventArgs) Handles EntryListPicture.MouseEnter
        If IsDialogShown = True Or IsItemLoading = True Or IsMenuShown = True Then Exit Sub
        If _isReadOnly = True Then Exit Sub
        If IsOptionTabActive() = False Then Exit Sub
        Hidden = False
        _isDragActive = True
        AppState.IsHidden = True
        _dragStartTime = Now()
        AppState.IsTopmostPending = True
        EntryListPicture.Focus()
        _hoverArmed = True
    End Sub
    ''' <summary>
    ''' Clears the hover flags and redraws the list. The detail picture is redrawn only if a
    ''' selection or end-handle flag was set, and both flags are cleared.
    ''' </summary>
    Private Sub OnListMouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles EntryListPicture.MouseLeave
        If IsDialogShown = True Or IsItemLoading = True Or IsMenuShown = True Then Exit Sub
        AppState.IsHidden = False
        AppState.IsTopmostPending = False
        EntryListPicture.Refresh()
        If _isSelectionDirty = True Or _isEndHandleHit = True Then
            _isSelectionDirty = False
            _isEndHandleHit = False
            DetailPicture.Refresh()
        End If
    End Sub
    ''' <summary>
    ''' With any button held, the vertical distance from the press point becomes Offset, divided by
    ''' 8 and kept within ±ListPageSize. Example: pressing at y 200 and moving to y 120 gives (0 -
    ''' (120 - 200)) / 2 / 4 = 10, so an upward drag gives a positive step, which ScrollStep adds to
    ''' ScaleFactor.
    ''' </summary>
    Private Sub OnListMouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles EntryListPicture.MouseMove
        Dim x As Integer
        Dim y As Integer
        x = e.X
        y = e.Y
        If e.Button <> MouseButtons.None Then
            If _mouseDownY - y <> 0 Then
                AppState.Offset = (0 - (y - _mouseDownY)) / 2 / 4
                If AppState.Offset > AppState.ListPageSize Then AppState.Offset = AppState.ListPageSize
                If AppState.Offset < 0 - AppState.ListPageSize Then AppState.Offset = 0 - AppState.ListPageSize
            End If
        End If
        If _isReadOnly = False Then
            If AppState.IsTopmostPending = False Then
                If IsOptionTabActive() = False Then Exit Sub
                AppState.IsTopmostPending = True
                EntryListPicture.Focus()
            End If
            ' Real cursor movement re-arms the hidden state and restarts _dragStartTime.
            If AppState.IsHidden = False Then
                If _lastCursorPosition <> Cursor.Position Then
                    If IsOptionTabActive() = False Then Exit Sub
                    AppState.IsTopmostPending = True
                    AppState.IsHidden = True
                    EntryListPicture.Focus()
                    _dragStartTime = Now()
                End If
            End If
        End If
        _lastMouseX = e.X
        _lastMouseY = e.Y
        If AppState.Offset = 0 Then
            Dim fraction As Single
            ' The picture's height is split into four bands; y is the band and fraction is the
            ' position inside it. Example: height 400 and mouse y 260 give 2.6, so band 2 with
            ' fraction 0.6.
            y = Int(_lastMouseY / EntryListPicture.Height * 4)
            fraction = _lastMouseY / EntryListPicture.Height * 4 - y
            Dim originalRow As Integer = y
            ' When sorted, a pointer within 0.4 of a band edge stays on the neighbouring previous
            ' row. Example: band 2 with fraction 0.7 and _previousRow 3 keeps the hover on 3.
            If AppState.IsSorted = True Then
                If 1 >= fraction And fraction >= 0.6 Then
                    If y + 1 = _previousRow Then
                        y = y + 1
                    End If
                End If
                If 0 <= fraction And fraction <= 0.4 Then
                    If y - 1 = _previousRow Then
                        y = y - 1
                    End If
                End If
            End If
            _hoverRow = y
            EntryListPicture.Refresh()
        End If
        ' Stored so the next move can tell real cursor movement from a repeated event at the same
        ' spot.
        _lastCursorPosition = Cursor.Position
    End Sub
    ''' <summary>
    ''' A release at the exact press point counts as a click: the row is selected and the detail
    ''' text and buttons are updated. A second click on the already selected row, inside the hit
    ''' region, launches it. _lastSelectedIndex2 takes ClickCount once, on the first call.
    ''' </summary>
    Private Sub OnListMouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles EntryListPicture.MouseUp
        Static _lastSelectedIndex2 As Integer = AppState.ClickCount
        _dragStartTime = Now()
        Dim clickX As Integer
        Dim row As Integer
        Dim selectedPath As String
        Dim overflow As Integer
        EntryListPicture.Focus()
        If _mouseDownX = e.X And _mouseDownY = e.Y Then
            If AppState.Offset = 0 Then
                row = Int((AppState.ScaleFactor + _mouseDownY) / AppState.ExeRowHeight)
                row = ComputeFrameIndex()
                AppState.ClickCount = row
                UpdateFilterFlags()
                UpdateTrackFlags()
                UpdateTimerColors()
                selectedPath = AppState.MenuItems(row).Title
                FirstDetailTextBox.Text = selectedPath
                PictureBox2.Refresh()
                EntryListPicture.Refresh()
                UpdateButtonStates(0)
                UpdateButtonsState()
                ' The hit region is inclusive at both ends. Example: start 10 and width 30 accept
                ' X from 10 to 40.
                If _lastSelectedIndex2 = AppState.ClickCount Then
                    clickX = e.X
                    If _hitRegionStart <= clickX And clickX <= _hitRegionStart + _hitRegionWidth Then
                        ' The flag blocks a second launch while LaunchSelectedItem is still
                        ' running. Setting -1 makes the next click on this row select it again
                        ' rather than launch.
                        Static _isRefreshing4 As Boolean = False
                        If _isRefreshing4 = True Then Exit Sub
                        _isRefreshing4 = True
                        _lastSelectedIndex2 = -1
                        LaunchSelectedItem()
                        _isRefreshing4 = False
                        Exit Sub
                    End If
                Else
                    _lastSelectedIndex2 = AppState.ClickCount
                End If
                ' A click within the last ExeRowHeight pixels of the width opens the menu. Example:
                ' width 400, ExeRowHeight 40 and X 370 give overflow 10.
                overflow = e.X - EntryListPicture.Width + AppState.ExeRowHeight
                If overflow > 0 Then
                    EntryContextMenu.Show(Cursor.Position)
                End If
                ' While AppState.IsChanged is True, RepeatLimit 3 advances to 4 and 17 to 18, each
                ' showing the next navigation step.
                If AppState.IsChanged = True Then
                    If AppState.RepeatLimit = 3 Then
                        AppState.RepeatLimit = 4
                        ShowNavigationStep()
                    End If
                    If AppState.RepeatLimit = 17 Then
                        AppState.RepeatLimit = 18
                        ShowNavigationStep()
                    End If
                End If
                Label32.Refresh()
            End If
            ' A click during scrolling cuts Offset to -1 or 1, so the list keeps moving one pixel
            ' per tick until it reaches an end.
            If AppState.Offset <> 0 Then
                AppState.Offset = Math.Sign(AppState.Offset)
            End If
            Exit Sub
        End If
        Label32.Refresh()
        ' After a real drag, Offset is left as it is so the timer keeps scrolling, and the release
        ' is marked as a drag.
        If AppState.Offset <> 0 Then
            AppState.IsDragging = True
        End If
    End Sub
    ''' <summary>
    ''' ScrollTimer's tick: the EXE list (ScaleFactor) moves by the step that a drag or the wheel
    ''' left in Offset, the file list (DragStartY) by DropIndex, the option list (SnapY) by
    ''' ScrollOffset and the record list (SelectedColumn) by HoverIndex, each stopping at its ends.
    ''' </summary>
    Private Sub ScrollLists(ByVal sender As Object, ByVal e As EventArgs) Handles ScrollTimer.Tick
        AppState.ScaleFactor = ScrollStep(AppState.ScaleFactor, AppState.Offset, AppState.MenuItems.Length, AppState.ExeRowHeight, EntryListPicture)
        AppState.DragStartY = ScrollStep(AppState.DragStartY, AppState.DropIndex, AppState.AlternateMenuItems.Length, AppState.FontSize, ListPanel)
        AppState.SnapY = CInt(ScrollStep(AppState.SnapY, AppState.ScrollOffset, AppState.ScheduleRules.Length, AppState.PenWidth, TimelinePanel))
        AppState.SelectedColumn = CInt(ScrollStep(AppState.SelectedColumn, AppState.HoverIndex, AppState.SelectedEntries.Length, AppState.GridSize, PictureBoxRec))
    End Sub
    ''' <summary>
    ''' One list's position moved by its step, within 0 and its last row's top; the step ends (0) at either end.
    ''' The list is redrawn while its step lasts.
    ''' </summary>
    Private Function ScrollStep(ByVal position As Single, ByRef stepValue As Integer, ByVal rows As Integer, ByVal rowHeight As Integer, ByVal list As Control) As Single
        ' A zero step returns without a redraw, so idle lists are not repainted on every tick.
        If stepValue = 0 Then Return position
        ' Example: 10 rows of height 40 give a last top of 360; an empty list gives Math.Max(0,
        ' -40) = 0.
        Dim last As Single = Math.Max(0, (rows - 1) * rowHeight)
        position = Math.Max(0, Math.Min(last, position + stepValue))
        ' stepValue is ByRef, so the AppState field passed in is zeroed. Example: position 350
        ' with step 20 and last 360 stops at 360 and the step becomes 0.
        If position = 0 OrElse position = last Then stepValue = 0
        list.Refresh()
        Return position
    End Function
End Class

' Drives the main form's blinking guidance highlights and the file-list panel's mouse, search and
' drag-drop input, with shared state kept in AppState and in Static locals that persist between
' calls. Each call of RefreshDisplayState advances a blink counter, so colors alternate over
' successive calls, and AppState.RepeatLimit picks which control is highlighted. Some handlers
' move that step on: a drop moves it from 9 to 10, and RefreshDisplayState itself moves it from 13
' to 14 after a delay. Double-clicking SecondDetailTextBox resolves an item, and OpenSelectedItem
' then uses FindNextMatchIndex to cycle through entries with the same path. Drops register only
' the first dropped file, resolving .lnk shortcuts first.
Partial Class MainForm2
    Inherits System.Windows.Forms.Form

    Private Sub RefreshDisplayState()
        ' Re-entrancy guard: every exit path below clears _isUpdatingDisplay, so a nested call
        ' made while controls are repainting returns at once.
        If _isUpdatingDisplay Then
            Exit Sub
        End If

        _isUpdatingDisplay = True

        If AppState.IsChanged Then

            Static startShown As Boolean = False
            Static delayShown As Boolean = False

            ' The Static initializer runs only once, so elapsed time is measured from the first
            ' call that found IsChanged set, not from each call.
            Static startTime As DateTime = Now()
            Dim currentTime As DateTime = Now()
            Dim elapsedSeconds As Long = DateDiff(DateInterval.Second, startTime, currentTime)
            ' At step 0 the first navigation step is shown once in the starting second; from 4
            ' seconds on, the step becomes 1 and is shown once more. Any other step clears both
            ' flags.
            If AppState.RepeatLimit = 0 Then
                If elapsedSeconds = 0 Then
                    If startShown = False Then
                        startShown = True
                        ShowNavigationStep()
                    End If
                ElseIf (elapsedSeconds >= 4) Then
                    If delayShown = False Then
                        startShown = False
                        delayShown = True
                        AppState.RepeatLimit = 1
                        ShowNavigationStep()
                    End If
                End If
            Else
                startShown = False
                delayShown = False
            End If
        End If


        ' The counter wraps at 256; bit 4 flips every 4 calls and bit 2 every 2, e.g. counts 0 to
        ' 3 give orange and 4 to 7 give red.
        Static blinkCounter As Integer = 0
        blinkCounter = (blinkCounter + 1) Mod 256

        If AppState.Priority > 0 Then
            If (blinkCounter And 4) = 0 Then
                Label1.ForeColor = Color.Orange
            Else
                Label1.ForeColor = Color.Red
            End If

            ' Priority drops by one each time the wall-clock second changes, so a value of 3 makes
            ' Label1 flash for about three seconds before it returns to black.
            Static lastSecond As Integer = -1
            Dim currentSecond As Integer = Now().Second
            If lastSecond <> currentSecond Then
                lastSecond = currentSecond
                AppState.Priority -= 1
                If AppState.Priority <= 0 Then
                    Label1.ForeColor = Color.Black
                End If
            End If
        End If

        ' Colors are reset only when IsChanged has flipped or RepeatLimit differs from the last
        ' value seen; the -1 start forces a reset on the first call. The IsChanged path jumps
        ' ahead without recording RepeatLimit.
        Static lastChangedState As Boolean = False
        If lastChangedState <> AppState.IsChanged Then
            lastChangedState = AppState.IsChanged
            GoTo ResetColors
        End If
        Static lastRepeatLimit As Object = -1
        If AppState.RepeatLimit <> lastRepeatLimit Then
            lastRepeatLimit = AppState.RepeatLimit
        Else
            GoTo SkipReset
        End If
' Clears every highlight a step might have set and repaints the panels before the current step
' paints its own.
ResetColors:
        QuestionButton.BackColor = DefaultBackColor
        FifteenthButton.BackColor = DefaultBackColor
        FourteenthButton.BackColor = DefaultBackColor
        TwelfthButton.BackColor = DefaultBackColor
        ThirdTextBox.BackColor = DefaultBackColor
        FourthTextBox.BackColor = DefaultBackColor
        FifthButton.BackColor = DefaultBackColor
        SixthButton.BackColor = DefaultBackColor
        Label222.Visible = False
        TwentyThirdStatusLabel.Visible = False
        EmergencyStopButton.BackColor = DefaultBackColor
        CaptureStopButton.BackColor = DefaultBackColor
        CheckBox6.BackColor = Color.White
        CheckBox5.BackColor = Color.White
        SixthCheckBox.BackColor = Color.White
        ThirdCheckBox.BackColor = Color.White
        ComboBox4.BackColor = Color.White
        CheckBox6.BackColor = Color.Transparent
        CheckBox5.BackColor = Color.Transparent
        SixthCheckBox.BackColor = Color.Transparent
        ThirdCheckBox.BackColor = Color.Transparent
        ComboBox4.BackColor = Color.White
        HeaderPanel.Refresh()
        ListPanel.Refresh()
        DetailPanel.Refresh()
        EntryPanel.Refresh()
SkipReset:

        ' With no pending change, nothing is highlighted after the reset.
        If AppState.IsChanged = False Then
            _isUpdatingDisplay = False
            Exit Sub
        End If


        ' When muted, only the two stop buttons are cleared and no step highlight is painted.
        If AppState.IsMuted Then
            EmergencyStopButton.BackColor = DefaultBackColor
            CaptureStopButton.BackColor = DefaultBackColor

            _isUpdatingDisplay = False

            Exit Sub
        End If

        ' The two colors swap every 4 calls, so paired controls blink out of phase.
        Static primaryColor As Color = Color.Red
        Static secondaryColor As Color = Color.Red

        If (blinkCounter And 4) = 0 Then
            primaryColor = Color.Yellow
            secondaryColor = Color.Red
        Else
            primaryColor = Color.Red
            secondaryColor = Color.Yellow
        End If

        ' Highlights are painted only on calls where bit 2 is clear, i.e. counts whose remainder
        ' mod 4 is 0 or 1.
        If (blinkCounter And 2) = 0 Then
            Select Case AppState.RepeatLimit
                Case 0

                Case 2, 7
                    QuestionButton.BackColor = primaryColor

                Case 8
                    FifteenthButton.BackColor = primaryColor

                Case 9
                    FourteenthButton.BackColor = primaryColor
                    TwelfthButton.BackColor = secondaryColor

                ' Enabled buttons blink in preference to their text boxes; once either button is
                ' enabled, both text boxes are cleared.
                Case 10
                    If FifthButton.Enabled Then
                        FifthButton.BackColor = secondaryColor
                        ThirdTextBox.BackColor = DefaultBackColor
                    Else
                        ThirdTextBox.BackColor = primaryColor
                        FifthButton.BackColor = DefaultBackColor
                    End If
                    If SixthButton.Enabled Then
                        SixthButton.BackColor = primaryColor
                        FourthTextBox.BackColor = DefaultBackColor
                    Else
                        FourthTextBox.BackColor = secondaryColor
                        SixthButton.BackColor = DefaultBackColor
                    End If
                    If FifthButton.Enabled Or SixthButton.Enabled Then
                        FourthTextBox.BackColor = DefaultBackColor
                        ThirdTextBox.BackColor = DefaultBackColor
                    End If

                Case 11
                    TwentyThirdStatusLabel.Visible = True
                    TwentyThirdStatusLabel.BackColor = primaryColor
                    ' Refreshed on every painted call during step 11, so step 13 measures from the
                    ' last time step 11 was shown.
                    _lastChangeTime = Now()

                Case 13
                    Label222.Visible = True
                    Label222.BackColor = primaryColor
                    Dim elapsed As Long = Math.Abs(DateDiff(DateInterval.Second, _lastChangeTime, Now()))
                    ' And binds tighter than Or, so this advances when elapsed is 5 to 10 or at
                    ' least 20; e.g. 7 or 25 advances, 15 waits.
                    If 5 <= elapsed And elapsed <= 10 Or elapsed >= 20 Then
                        AppState.RepeatLimit = 14
                        ' Recording the new step here stops the next call from treating it as a
                        ' change and resetting colors.
                        lastRepeatLimit = AppState.RepeatLimit
                        MainTabControl.SelectedTab = MainTabPage
                        ShowNavigationStep()
                    End If

                Case 14
                    Label222.Visible = False
                    CheckBox6.BackColor = primaryColor
                    CheckBox5.BackColor = secondaryColor

                Case 15
                    If EmergencyStopButton.Enabled Then
                        EmergencyStopButton.BackColor = primaryColor
                    Else
                        EmergencyStopButton.BackColor = DefaultBackColor
                    End If

                Case 18
                    If CaptureStopButton.Enabled Then
                        CaptureStopButton.BackColor = primaryColor
                    Else
                        CaptureStopButton.BackColor = DefaultBackColor
                    End If

                Case 20
                    SixthCheckBox.BackColor = primaryColor

                Case 21
                    ThirdCheckBox.BackColor = primaryColor

            End Select

            ' MaxDuration 1 to 4 repaints a single panel; 5 repaints the header, list and detail
            ' panels together.
            Select Case AppState.MaxDuration
                Case 1
                    HeaderPanel.Refresh()
                Case 2
                    ListPanel.Refresh()
                Case 3
                    DetailPanel.Refresh()
                Case 4
                    EntryPanel.Refresh()
                Case 5
                    HeaderPanel.Refresh()
                    ListPanel.Refresh()
                    DetailPanel.Refresh()
            End Select

            Button22.BackColor = primaryColor
        End If

        _isUpdatingDisplay = False
    End Sub

    Private Sub NoOp()

    End Sub

    ''' <summary>
    ''' Returns indexes of SelectedEntries whose Path equals searchName exactly, one per call. With
    ''' matches at 2, 5 and 9, repeated calls give 2, 5, 9, 2; no match gives -1.
    ''' </summary>
    Private Function FindNextMatchIndex(ByVal searchName As String) As Integer
        Static lastSearchName As String = "初期設定いじるなよ"
        Static matchIndexes(0) As Integer
        Static matchPosition As Integer = -1
        Static hasMatch As Boolean = False

        Dim lastMatch As Integer = -1
        Dim result As Integer = -1

        ' The match list is rebuilt when DirtySecondList is set or the name differs from the
        ' previous search; otherwise the next stored match is returned.
        If Not DirtySecondList AndAlso searchName = lastSearchName Then
            GoTo NextMatch
        End If
        DirtySecondList = False
        lastSearchName = searchName

        hasMatch = False

        ' Resizing to one slot and then growing with Preserve keeps the first match at index 0.
        ReDim matchIndexes(0)
        For i = 0 To AppState.SelectedEntries.Length - 1
            Dim entryName As String = AppState.SelectedEntries(i).Path
            If entryName = searchName Then
                lastMatch += 1
                ReDim Preserve matchIndexes(lastMatch)
                matchIndexes(lastMatch) = i
                hasMatch = True
            End If
        Next
        If lastMatch >= 0 Then
            result = matchIndexes(0)

            matchPosition = 0
        End If
        GoTo Done
' Wraps to the first match after the last one.
NextMatch:
        matchPosition += 1
        If matchPosition >= matchIndexes.Length Then
            matchPosition = 0
        End If
        result = matchIndexes(matchPosition)
Done:
        ' hasMatch overrides the leftover slot value, so a name with no entries always yields -1.
        If hasMatch = False Then
            Return -1
        End If
        Return result
    End Function

    Private Sub OnSearchEntered(ByVal sender As Object, ByVal e As EventArgs) Handles SecondDetailTextBox.DoubleClick
        ' A DragStartX past the end of AlternateMenuItems means no row was picked, so the typed
        ' text is matched case-insensitively and the first match is used. Empty names and empty
        ' text never match.
        If AppState.DragStartX > AppState.AlternateMenuItems.Length - 1 Then

            Dim searchText As String = SecondDetailTextBox.Text
            For i = 0 To AppState.AlternateMenuItems.Length - 1
                Dim itemName As String = AppState.AlternateMenuItems(i).Path
                If Not (itemName = "") And Not (searchText = "") Then
                    If itemName.ToLower = searchText.ToLower Then
                        AppState.DragStartX = i
                        ' Pushes the counter past the bound so the loop ends after the first
                        ' match.
                        i = 100000
                    End If
                End If
            Next
        End If

        AnimateScrollOffset()

        OpenSelectedItem(sender, e)
    End Sub

    ''' <summary>
    ''' Opens the entry for the item at AppState.DragStartX in the main tab, stepping to the next
    ''' duplicate on repeated calls.
    ''' </summary>
    Private Sub OpenSelectedItem(ByVal sender As Object, ByVal e As EventArgs)
        Dim foundIndex, matchIndex As Integer
        Dim itemName As String

        ' Reading the path first makes an out-of-range DragStartX return quietly instead of
        ' failing below.
        Try
            Dim probe As String = AppState.AlternateMenuItems(AppState.DragStartX).Path
        Catch ex As Exception
            Exit Sub
        End Try

        itemName = AppState.AlternateMenuItems(AppState.DragStartX).Path
        _isFlashing = False

        ' When not dragging, an item whose IsSelected is false is refused: the list flashes six
        ' times, 80 ms apart, then nothing opens.
        If AppState.DropIndex = 0 Then
            Dim isAvailable As Boolean = AppState.AlternateMenuItems(AppState.DragStartX).IsSelected
            If isAvailable = False Then
                _isFlashing = True

                For i = 1 To 6
                    ListPanel.Refresh()
                    Threading.Thread.Sleep(80)
                Next
                _isFlashing = False

                ListPanel.Refresh()
                Exit Sub
            End If
        End If

        MainTabControl.SelectedTab = MainTabPage
        MainTabControl.Refresh()

        matchIndex = FindNextMatchIndex(itemName)

        foundIndex = matchIndex

        If foundIndex < 0 Then Exit Sub

        ' Keeps the row within the last index of SelectedEntries.
        If foundIndex > AppState.SelectedEntries.Length - 1 Then
            foundIndex = AppState.SelectedEntries.Length - 1
        End If

        AppState.TimerInstance.Restart()

        AppState.SelectedRow = foundIndex

        SelectEntry(AppState.SelectedRow)
        EntryPanel.Refresh()
    End Sub


    Private Sub OnDragDropped(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles ListPanel.DragDrop
        HandleFileDrop(sender, e)

        If AppState.IsChanged Then
            ' A successful drop at guidance step 9 moves the guidance on to step 10.
            If AppState.RepeatLimit = 9 Then
                AppState.RepeatLimit = 10
                ShowNavigationStep()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Accepts every drag as a copy without checking the data format.
    ''' </summary>
    Private Sub OnDragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles ListPanel.DragEnter
        e.Effect = DragDropEffects.Copy
    End Sub

    ''' <summary>
    ''' Only the first dropped path is used; the CrLf appended and then cut off by Mid leaves it
    ''' unchanged. Always returns True.
    ''' </summary>
    Private Function HandleFileDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) As Boolean
        Dim droppedPath As String

        Dim droppedFiles() As String
        droppedFiles = e.Data.GetData(DataFormats.FileDrop)

        droppedPath = droppedFiles(0) + ControlChars.CrLf

        Dim sourcePath, targetPath, extension As String
        sourcePath = Mid(droppedPath, 1, Len(droppedPath) - 2)

        Dim shortcutFlag As Boolean
        Dim shortcutArgs As String

        targetPath = sourcePath
        extension = IO.Path.GetExtension(sourcePath)
        ' The extension check ignores case; for shortcuts, the resolved target path replaces the
        ' dropped path.
        If extension.ToLower = ".lnk" Then
            ResolveShortcut(sourcePath, targetPath, shortcutArgs, shortcutFlag)
        End If
        RegisterItem(targetPath)
        Return True
    End Function

    ''' <summary>
    ''' Records the press point for drag tracking; a right-click picks the row under the pointer and
    ''' shows its path in SecondDetailTextBox.
    ''' </summary>
    Private Sub OnMouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ListPanel.MouseDown
        If _isReadOnly Then
            AppState.IsBold = True
        End If

        ListPanel.Focus()
        _mouseDownX = e.X
        _mouseDownY = e.Y
        AppState.IsDragging = False

        Dim itemName As String
        Dim row As Integer
        ' Once the item count reaches half of SaveIntervalMs, a warning appears once per run and
        ' that click is otherwise ignored.
        If AppState.AlternateMenuItems.Length >= AppState.SaveIntervalMs / 2 Then
            Static showWarning As Boolean = True
            If showWarning Then
                showWarning = False
                AppState.ShowInfoMessage("ファイル・フォルダ項目数が多くなって最大登録数に迫っています" & vbCrLf & _
                                     "誤動作を回避するために未使用で不必要なファイル・フォルダを" & vbCrLf & _
                                     "ファイル項目一覧から削除することをおすすめします")
                Exit Sub
            End If
        End If

        If e.Button = Windows.Forms.MouseButtons.Right Then
            If AppState.DropIndex <> 0 Then
                ' Snaps DragStartY down to a multiple of FontSize, e.g. 47 with font size 12 gives
                ' Int(3.9) * 12 = 36, and ends the drag offset.
                AppState.DragStartY = Int(AppState.DragStartY / AppState.FontSize) * AppState.FontSize
                AppState.DropIndex = 0
            End If

            If AppState.DropIndex = 0 Then
                row = ComputeAltFrameIndex()
                AppState.DragStartX = row

                itemName = AppState.AlternateMenuItems(row).Path
                SecondDetailTextBox.Text = itemName
                PictureBox1.Refresh()
                ListPanel.Refresh()
                UpdateButtonStates(1)
            End If
        End If

        ListPanel.Focus()
        AppState.ColumnSpacing = 0

        AppState.IsBold = True
    End Sub

    ''' <summary>
    ''' Arms the panel for input only when no dialog, popup or menu is open, the panel is not
    ''' read-only and the option tab is active.
    ''' </summary>
    Private Sub OnFocusEntered(ByVal sender As Object, ByVal e As EventArgs) Handles ListPanel.MouseEnter
        If IsDialogShown Or IsPopupShown Or IsMenuShown Then Exit Sub
        If _isReadOnly Then Exit Sub

        If IsOptionTabActive() = False Then Exit Sub

        Hidden = False
        _isDragActive = True

        AppState.IsBold = True
        ListPanel.Focus()
        ListPanel.Refresh()
        _hoverArmed = True
    End Sub

    Private Sub OnMouseLeave(ByVal sender As Object, ByVal e As EventArgs) Handles ListPanel.MouseLeave
        If IsDialogShown Or IsPopupShown Or IsMenuShown Then Exit Sub

        AppState.IsHidden = False
        AppState.IsBold = False
        ListPanel.Refresh()
    End Sub

    ''' <summary>
    ''' Turns a vertical left-button drag into AppState.DropIndex and, when not dragging, works out
    ''' which of five equal-height rows the pointer is over.
    ''' </summary>
    Private Sub OnMouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ListPanel.MouseMove
        Dim mouseY As Integer = e.Y
        If e.Button = Windows.Forms.MouseButtons.Left Then
            ' One unit per 8 pixels: dragging up 40 px gives 5 and dragging down gives a negative
            ' value, limited to plus or minus ListPageSize.
            If _mouseDownY - mouseY <> 0 Then
                AppState.DropIndex = (-(mouseY - _mouseDownY)) / 2 / 4
                If AppState.DropIndex > AppState.ListPageSize Then
                    AppState.DropIndex = AppState.ListPageSize
                End If

                If AppState.DropIndex < -AppState.ListPageSize Then
                    AppState.DropIndex = -AppState.ListPageSize
                End If
            End If
        End If

        If _isReadOnly = False Then
            If AppState.IsBold = False Then
                If IsOptionTabActive() = False Then Exit Sub
                AppState.IsBold = True
                ListPanel.Focus()
            End If

            ' The first real cursor movement sets IsHidden and records when the drag began.
            If AppState.IsHidden = False Then
                If _lastCursorPosition <> Windows.Forms.Cursor.Position Then
                    If IsOptionTabActive() = False Then Exit Sub

                    AppState.IsBold = True
                    AppState.IsHidden = True
                    ListPanel.Focus()
                    _dragStartTime = Now()
                End If
            End If
        End If

        _lastMouseX2 = e.X
        _lastMouseY2 = e.Y

        ' Row = Int(y / height * 5); with height 500, y = 170 gives row 1 at fraction 0.7.
        If AppState.DropIndex = 0 Then
            Dim row As Integer = Int(_lastMouseY2 / ListPanel.Height * 5)
            Dim fraction As Single = _lastMouseY2 / ListPanel.Height * 5 - row

            ' Hysteresis for sorted lists: the bottom 40% of the row above the current row, or the
            ' top 40% of the row below it, still counts as the current row. In the example, with
            ' _currentRow = 2, the hover row stays 2.
            If AppState.IsSorted Then
                If (1 >= fraction And fraction >= 0.6) Then
                    If (row + 1 = _currentRow) Then
                        row = row + 1
                    End If
                End If
                If (0 <= fraction And fraction <= 0.4) Then
                    If (row - 1 = _currentRow) Then
                        row = row - 1
                    End If
                End If
            End If
            _hoverRow2 = row

            ListPanel.Refresh()
        End If

        ' Stored so the next move can tell whether the cursor actually moved.
        _lastCursorPosition = Windows.Forms.Cursor.Position
    End Sub

End Class

' Handles a mouse release on the record timeline picture box and turns a click that did not move
' into an action on the row under the pointer. Depending on where it lands, the click launches an
' item, toggles a check or pin flag, loads the row's time or command settings into the editor
' controls, or selects its menu items. HandleTimelineMouseUp finds the row, then tests the X
' position against a chain of adjacent column bands. It stores each band's edges in fields,
' records the band that was hit in _modeCode, and lets a Select Case on _modeCode copy the row's
' values into AppState and the form controls. It then clamps the shared AppState indices and
' refreshes the detail boxes. DrawPreviewImage paints Label32 from AppState.ClickCount and
' CheckBox6, and RefreshStatusIfChanged repaints PictureBoxRec once the selection or times move.
' Several methods keep Static locals, so their state carries over from one call to the next.
Partial Public Class MainForm2
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Compares the release point with _mouseDownX/_mouseDownY to tell a click from a drag, and
    ''' only a release at the exact press point runs the row actions. _modeCode is reset in this
    ''' method only when X lies left of the check column. When no band is hit, the Select Case
    ''' therefore acts on the code left by an earlier click.
    ''' </summary>
    Private Sub HandleTimelineMouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBoxRec.MouseUp
        Dim i As Integer
        ' Stamped on every release, moved or not.
        _dragStartTime = Now

        Dim ActionExec As Boolean
        ActionExec = False

        Dim font_size As Single
        ' Scales the launch hit bands. Example: ScaleFactor 1 and _dpiScale 1.5 give 1.5, so a
        ' band at w spans w − 3 to w + 28.5, because the code uses w − 2·font_size to w +
        ' 19·font_size.
        font_size = ScaleFactor * _dpiScale

        ' A right-button release sets Formオプション. The checks below use it to skip launches, tab
        ' switches, the exe-column animation and the file column.
        If e.Button = Windows.Forms.MouseButtons.Right Then
            Formオプション = True
        Else
            Formオプション = False
        End If

        ' An unmoved release expires the click at once, while a moved release keeps it alive until
        ' 10 seconds after _clickTime. Repeating is stopped by every moved release and by every
        ' unmoved release other than a right click.
        If e.X = _mouseDownX And e.Y = _mouseDownY Then
            _clickExpireTime = Now
            If e.Button <> Windows.Forms.MouseButtons.Right Then
                AppState.IsRepeating = False
            End If
        Else
            _clickExpireTime = DateAdd(DateInterval.Second, 10, _clickTime)
            AppState.IsRepeating = False
        End If
        _needsRedraw = False

        ' Same test as above. Everything down to the Else handles a click, and the Else branch
        ' handles a drag.
        If _mouseDownX = e.X And _mouseDownY = e.Y Then

            ' Row actions run only while HoverIndex is 0. Otherwise only the trailing flag updates
            ' and the HoverIndex reduction below run.
            If AppState.HoverIndex = 0 Then

                'マウスが押されたY座標は何項目目のものだったか
                Dim startindex_mod As Integer
                startindex_mod = CInt(ComputeSampleIndex())

                ' Clamps the hit row to the entry range before it indexes WindowBoundsList. With no
                ' entries the click ends here.
                If startindex_mod < 0 Then startindex_mod = 0
                If startindex_mod > AppState.SelectedEntries.Length - 1 Then startindex_mod = AppState.SelectedEntries.Length - 1
                If startindex_mod < 0 Then Exit Sub

                ' Kept across calls. When the hit row is exactly one below the remembered row and
                ' _dpiScale exceeds 1.1, the click is treated as the remembered row and
                ' _isPrevious is set, without updating previousRow. Example: previousRow 4, hit
                ' row 5, _dpiScale 1.25 gives row 4 with _isPrevious True. A second hit on row 5
                ' gives the same result.
                Static previousRow As Integer = 0

                _isPrevious = False
                If startindex_mod = previousRow + 1 Then
                    If _dpiScale > 1.1 Then
                        startindex_mod = previousRow
                        _isPrevious = True
                    Else
                        previousRow = startindex_mod
                    End If
                Else
                    previousRow = startindex_mod
                End If
                ' Holds the row actually used after the adjustment above.
                _lastIndex = startindex_mod

                Dim inUpper As Boolean
                Dim inLower As Boolean
                inUpper = False
                inLower = False

                ' Captures the selection before the click. The band tests below run only when the
                ' click lands on the row that was already selected. A first click on another row
                ' just selects it and repaints at the check after the launch bands.
                Dim previousSelected As Integer
                previousSelected = AppState.SelectedRow
                ' i is the entry index read from WindowBoundsList for the display row, not the
                ' display row itself. It indexes SelectedEntries for the rest of the method, while
                ' only SelectedRow is clamped.
                i = AppState.WindowBoundsList(startindex_mod).HeightValue
                AppState.SelectedRow = i
                If AppState.SelectedRow > AppState.SelectedEntries.Length - 1 Then
                    AppState.SelectedRow = AppState.SelectedEntries.Length - 1
                End If

                Dim MousePositionX As Integer
                Dim w As Integer

                If previousSelected = AppState.SelectedRow Then
                    '単体でファイルを起動
                    MousePositionX = e.X
                    ' First launch band, centred on _thumbnailColumnX. Its edges go into
                    ' _linkHitLeft/_linkHitRight, and the second band overwrites them when this
                    ' one misses.
                    w = _thumbnailColumnX
                    _linkHitLeft = CInt(w - 2 * font_size)
                    _linkHitRight = CInt(w + 17 * font_size + 2 * font_size)

                    If w - 2 * font_size <= MousePositionX And MousePositionX <= w + 17 * font_size + 2 * font_size _
                            AndAlso (Not Formオプション) Then
                        ' Loads the entry's Height as DragStartX before OpenItem runs, and the
                        ' click ends there.
                        AppState.DragStartX = AppState.SelectedEntries(i).Height
                        Call OpenItem("recから")
                        Exit Sub
                    End If

                    '単体でファイルを起動
                    w = _iconColumnX
                    _linkHitLeft = CInt(w - 2 * font_size)
                    _linkHitRight = CInt(w + 17 * font_size + 2 * font_size)

                    If w - 2 * font_size <= MousePositionX And MousePositionX <= w + 17 * font_size + 2 * font_size _
                            AndAlso (Not Formオプション) Then
                        ' ClickCount takes the entry's Width before the file check, so it changes
                        ' even when the click then ends without a prompt.
                        AppState.ClickCount = AppState.SelectedEntries(i).Width
                        ' The prompt appears only when WorkingFolder names an existing file.
                        ' Otherwise the click ends silently.
                        If Not System.IO.File.Exists(AppState.SelectedEntries(i).WorkingFolder) Then
                            Exit Sub
                        End If
                        Dim ss_str0 As String
                        ss_str0 = "「" & AppState.SelectedEntries(i).Title & "」 を単体で開きますか？"
                        ' The message names the entry's Title and asks whether to open it on its
                        ' own. Yes calls LaunchSelectedItem, and either answer ends the click.
                        If AppState.ShowMessage(ss_str0, MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                            LaunchSelectedItem()
                        End If
                        Exit Sub
                    End If
                End If

                ' A click that changed the selection only repaints and stops. When execution
                ' passes this point, the following If is therefore always true.
                If previousSelected <> AppState.SelectedRow Then
                    PictureBoxRec.Refresh()
                    Exit Sub
                End If

                If previousSelected = AppState.SelectedRow Then
                    Dim colStart As Integer
                    Dim colEnd As Integer

                    MousePositionX = e.X
                    ' The check column spans DefaultWidth to DefaultWidth + AccentGreen. X left of
                    ' it sets _modeCode 0, the case that loads the whole row into the editors.
                    ' Comparisons are strict, so the edge pixels hit neither side.
                    colStart = AppState.DefaultWidth
                    colEnd = colStart + AppState.AccentGreen
                    _checkColumnLeft = colStart
                    _checkColumnRight = colEnd
                    If MousePositionX < colStart Then
                        _modeCode = 0
                    End If

                    If colStart < MousePositionX And MousePositionX < colEnd Then
                        ' For an IsHiddenEntry entry the click toggles IsDefault, forced to False
                        ' when AlphaLevel is 14. Any other entry gets IsDefault False and
                        ' CounterValue 8 in the Else branch.
                        If AppState.SelectedEntries(i).IsHiddenEntry Then
                            btnJI_ChkRec_Click(0)

                            Dim cchk As Boolean
                            cchk = AppState.SelectedEntries(i).IsDefault
                            cchk = Not cchk
                            If AppState.SelectedEntries(i).AlphaLevel = 14 Then
                                cchk = False
                            End If
                            AppState.SelectedEntries(i).IsDefault = cchk

                            Dim needsConfirm As Boolean
                            needsConfirm = False
                            ' With SkipStartupTasks on and AlphaLevel 0, the toggle needs
                            ' confirmation. Otherwise it marks _pendingState, refreshes
                            ' ThirdTabPage and sets ActionExec, which enables the web-link check
                            ' after the bands.
                            If SkipStartupTasks AndAlso AppState.SelectedEntries(i).AlphaLevel = 0 Then
                                needsConfirm = True
                            Else
                                _pendingState = True
                                NeedsRefresh = True
                                ThirdTabPage.Refresh()
                                ActionExec = True
                            End If

                            If needsConfirm OrElse (cchk AndAlso AppState.IsWarningShown AndAlso Not AppState.IsChanged) Then
                                ' Kept across calls, so the prompt appears at most once until it
                                ' is re-armed. It is re-armed by declining the first prompt or by
                                ' _resetDone being True on a later click. Accepting either prompt,
                                ' or declining the second, leaves it disarmed.
                                Static confirmEnabled As Boolean = True

                                If _resetDone Then
                                    confirmEnabled = True
                                End If
                                If confirmEnabled Then
                                    confirmEnabled = False

                                    Dim accepted As Boolean
                                    accepted = False
                                    If needsConfirm Then
                                        ' The message says every item is set not to run some
                                        ' minutes after startup and asks whether to make them
                                        ' runnable again. Yes clears SkipStartupTasks and
                                        ' _resetDone and sets IsDefault back to True.
                                        If AppState.ShowMessage("起動数分後の全項目が実行しない設定になっています" & vbCrLf &
                                                                "実行可能状態に戻しますか", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                                            _resetDone = False
                                            AppState.SelectedEntries(i).IsDefault = True
                                            SkipStartupTasks = False
                                            NeedsRefresh = True
                                            accepted = True
                                        Else
                                            confirmEnabled = True
                                        End If
                                    Else
                                        ' The message asks whether to uncheck the "do not run" box
                                        ' on the startup settings tab.
                                        If AppState.ShowMessage("実行しない設定になっています" & vbCrLf &
                                                                "「起動設定タブ」の「□ 実行しない」のチェックを外して実行可能にしますか", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                                            accepted = True
                                        End If
                                    End If

                                    ' Accepting either prompt clears IsWarningShown, unchecks
                                    ' FirstCheckBox and switches to FirstTabPage.
                                    If accepted Then
                                        AppState.IsWarningShown = False
                                        FirstCheckBox.Checked = False
                                        MainTabControl.SelectedTab = FirstTabPage
                                        MainTabControl.Refresh()
                                        PictureBoxRec.Refresh()
                                    End If
                                End If
                            End If
                        Else
                            btnJI_ChkRec_Click(1)
                            AppState.SelectedEntries(i).IsDefault = False
                            AppState.CounterValue = 8
                        End If
                        ' Code 2 only sets ss_case in the Select below. The check toggle itself
                        ' has already been applied.
                        _modeCode = 2
                        RefreshSchedule()
                    End If

                    ' With _isPrevious set, X at or past _splitLeft sets inUpper up to _splitRight
                    ' and inLower beyond it. Either flag bars the time, exe, file and pin bands
                    ' and routes the click to the before-command handling (upper) or the
                    ' after-command handling (lower).
                    If _isPrevious AndAlso _splitLeft <= MousePositionX Then
                        If MousePositionX <= _splitRight Then
                            inUpper = True
                        Else
                            inLower = True
                        End If
                    End If

                    Dim timeStart As Integer
                    Dim timeEnd As Integer
                    timeStart = colEnd
                    ' The time band runs from colEnd to colEnd + DefaultHeight + IconSize −
                    ' 20·ScaleFactor·_dpiScale − ScrollOffset. Example: colEnd 100, DefaultHeight
                    ' 80, IconSize 32, scale 1 × 1 and ScrollOffset 0 give 100 to 192.
                    timeEnd = CInt(colEnd + AppState.DefaultHeight + AppState.IconSize - 20 * ScaleFactor * _dpiScale - AppState.ScrollOffset)
                    _timeColumnLeft = timeStart
                    _timeColumnRight = timeEnd
                    If (Not inUpper And Not inLower) AndAlso (timeStart < MousePositionX And MousePositionX < timeEnd) Then
                        Dim modeIndex As Integer
                        ' AlphaLevel indexes ScheduleModeNames, so it must lie within that array.
                        ' Mode 12 also loads Position and RunDuration into ComboBox3/ComboBox2 and
                        ' enables Panel12.
                        modeIndex = AppState.SelectedEntries(i).AlphaLevel
                        Dim modeName As String
                        modeName = AppState.ScheduleModeNames(modeIndex)
                        ComboBox4.Text = modeName
                        UpdateControlStates()
                        If modeIndex = 12 Then
                            ExtraFirst = AppState.SelectedEntries(i).Position
                            Day = AppState.SelectedEntries(i).RunDuration
                            ComboBox3.SelectedIndex = ExtraFirst
                            ComboBox2.SelectedIndex = Day
                            Panel12.Enabled = True
                        Else
                            Panel12.Enabled = False
                        End If

                        Dim AA As Integer
                        Dim BB As Integer
                        Dim CC As Integer

                        AA = AppState.SelectedEntries(i).UsageCount
                        BB = AppState.SelectedEntries(i).Rank
                        CC = AppState.SelectedEntries(i).SortIndex

                        Dim dateText As String
                        dateText = Now.Year & "/" & Now.Month & "/" & Now.Day & " "
                        Dim startTime As DateTime
                        ' Builds today's date with UsageCount:Rank:SortIndex as hours, minutes and
                        ' seconds, parsed by CDate under the current culture, so the three values
                        ' must form a valid time or CDate throws. Example: 7, 5 and 0 give 7:05:00
                        ' today.
                        startTime = CDate(dateText & AA & ":" & BB & ":" & CC)
                        ' A parsed year below 2000 is moved forward by CachedIndex years.
                        If startTime.Year < 2000 Then
                            startTime = DateAdd(DateInterval.Year, AppState.CachedIndex, startTime)
                        End If
                        SetTime(startTime)

                        If Not Formオプション Then
                            MainTabControl.SelectedTab = TabPage1
                        End If
                        _modeCode = 1
                    End If

                    ' The exe band starts 20·scale past the nominal time-band end, which leaves a
                    ' gap of 40·scale + ScrollOffset after timeEnd. Example: with the figures
                    ' above, the exe band starts at 232 and X from 192 to 232 hits nothing.
                    colStart = CInt(colEnd + (AppState.DefaultHeight + AppState.IconSize + 20 * ScaleFactor * _dpiScale))
                    colEnd = colStart + AppState.ColorRed
                    _exeColumnLeft = colStart
                    _exeColumnRight = colEnd
                    If (Not inUpper And Not inLower) AndAlso (colStart < MousePositionX And MousePositionX < colEnd) Then
                        _exeClicked = True
                        AppState.ClickCount = AppState.SelectedEntries(i).Width
                        Dim targetValue As Integer
                        Dim currentValue As Integer
                        Dim stepValue As Integer
                        ' ScaleFactor steps one unit at a time from its current value to
                        ' MenuIndex × ExeRowHeight, repainting the menu at every multiple of 3.
                        ' Example: value 4, MenuIndex 3 and ExeRowHeight 5 give a target of 15,
                        ' with repaints at 6, 9, 12 and 15 and once more after the loop. The
                        ' redraw timer stays off for the whole loop.
                        targetValue = AppState.ClickCount * AppState.ExeRowHeight
                        currentValue = CInt(AppState.ScaleFactor)
                        If AppState.ScaleFactor <= targetValue Then
                            stepValue = 1
                        Else
                            stepValue = -1
                        End If
                        If Not Formオプション Then
                            RedrawTimer.Enabled = False
                            For value As Integer = currentValue To targetValue Step stepValue
                                AppState.ScaleFactor = value
                                If value Mod 3 = 0 Then
                                    EntryListPicture.Refresh()
                                End If
                            Next
                            ' Code 3 is set only inside the non-right-click branch. A right click
                            ' on this band sets _exeClicked and ClickCount but leaves _modeCode as
                            ' it was.
                            _modeCode = 3
                            EntryListPicture.Refresh()
                            RedrawTimer.Enabled = True
                        End If
                    End If

                    colStart = colEnd
                    ' The file band is ColorGreen + 20·scale wide and ignores right clicks
                    ' entirely.
                    colEnd = CInt(colEnd + (AppState.ColorGreen + 20 * ScaleFactor * _dpiScale))
                    _fileColumnLeft = colStart
                    _fileColumnRight = colEnd
                    If (Not inUpper And Not inLower) AndAlso (colStart < MousePositionX And MousePositionX < colEnd) AndAlso Not Formオプション Then
                        _fileClicked = True
                        AppState.DragStartX = AppState.SelectedEntries(i).Height
                        AnimateScrollOffset()
                        _modeCode = 4
                        ListPanel.Refresh()
                        RedrawTimer.Enabled = True
                        ' Switches to MainTabPage only when nothing is changed and VolumeLevel is
                        ' 0 or less.
                        If Not AppState.IsChanged AndAlso AppState.VolumeLevel <= 0 Then
                            MainTabControl.SelectedTab = MainTabPage
                            MainTabControl.Refresh()
                        End If
                    End If

                    colStart = colEnd
                    colEnd = colEnd + AppState.ColorBlue
                    _beforeColumnLeft = colStart
                    _beforeColumnRight = colEnd

                    ' Kept across calls. A second command-column click, before or after, on the
                    ' same entry switches to TabPage2.
                    Static lastOptionIndex As Integer = -1

                    Dim handled As Boolean
                    handled = False

                    If Not inLower Then
                        If inUpper OrElse (colStart < MousePositionX And MousePositionX < colEnd) Then
                            If Not inUpper Then
                                ' The first 32 pixels of the before band toggle _pendingSave,
                                ' which HoverCheckBox mirrors. This toggle runs on right clicks
                                ' too, but not when the column was chosen through inUpper.
                                If colStart < MousePositionX And MousePositionX <= colStart + 32 Then
                                    _pendingSave = Not _pendingSave
                                    HoverCheckBox.Checked = _pendingSave
                                    PictureBoxRec.Refresh()
                                    TimelinePanel.Refresh()
                                End If
                            End If
                            If Not Formオプション Then
                                Dim beforeCommand As String
                                beforeCommand = AppState.SelectedEntries(i).IconFilePath
                                ScrollToOption(beforeCommand, True)
                                _beforeClicked = True
                                If lastOptionIndex = i Then
                                    MainTabControl.SelectedTab = TabPage2
                                End If
                                lastOptionIndex = i
                                _modeCode = 5
                            End If
                            ' When _isPrevious is set, a hit here ends the band tests. Otherwise
                            ' the after and pin bands are still tested.
                            If _isPrevious Then
                                handled = True
                            End If
                        End If
                    End If

                    If Not handled Then
                        Dim inAfter As Boolean
                        ' inLower goes straight to the after-command handling without testing the
                        ' after band's X range.
                        inAfter = inLower
                        If Not inLower Then
                            colStart = colEnd
                            colEnd = colEnd + AppState.AccentRed
                            _afterColumnLeft = colStart
                            _afterColumnRight = colEnd
                            If colStart < MousePositionX And MousePositionX < colEnd Then
                                If colStart < MousePositionX And MousePositionX <= colStart + 32 Then
                                    _pendingSave = Not _pendingSave
                                    HoverCheckBox.Checked = _pendingSave
                                    PictureBoxRec.Refresh()
                                    TimelinePanel.Refresh()
                                End If
                                inAfter = True
                            End If
                        End If

                        If inAfter Then
                            If Not Formオプション Then
                                Dim afterCommand As String
                                afterCommand = AppState.SelectedEntries(i).Category
                                _afterClicked = True
                                ScrollToOption(afterCommand, False)
                                If lastOptionIndex = i Then
                                    MainTabControl.SelectedTab = TabPage2
                                End If
                                lastOptionIndex = i
                                _modeCode = 6
                            End If
                            If _isPrevious Then
                                handled = True
                            End If
                        End If

                        If Not handled Then
                            ' The pin band starts at DefaultWidth + DefaultHeight + IconSize and
                            ' is 17 pixels wide, widened on both sides by 9·ScaleFactor·_dpiScale.
                            ' Example: scale 1.5 gives a margin of 13.5. A hit toggles IsPinned
                            ' and sets code 7.
                            If Not inUpper And Not inLower Then
                                Dim hideStart As Integer
                                hideStart = AppState.DefaultWidth + AppState.DefaultHeight + AppState.IconSize
                                colStart = hideStart
                                colEnd = colStart + AppState.ScrollOffset * 0 + 17
                                Dim margin As Single
                                margin = 9 * ScaleFactor * _dpiScale
                                _hideColumnLeft = colStart
                                _hideColumnRight = CInt(colEnd + margin)
                                If (Not inUpper And Not inLower) AndAlso (colStart - margin < MousePositionX And MousePositionX < colEnd + margin) Then
                                    btnJI_ChkRec_Click(0)
                                    Dim minimized As Boolean
                                    minimized = AppState.SelectedEntries(i).IsPinned
                                    minimized = Not minimized
                                    AppState.SelectedEntries(i).IsPinned = minimized
                                    _modeCode = 7
                                    RefreshSchedule()
                                End If
                            End If
                        End If
                    End If
                End If

                Dim ss_case As String
                ss_case = ""

                ' Case 0 loads every field of the row. The other cases copy only the value their
                ' band changed.
                Select Case _modeCode
                    Case 0
                        ss_case = "00"

                        Dim scankk2 As Integer
                        scankk2 = i

                        ' Each candidate index is checked against the array it will index before
                        ' use. An out-of-range value leaves that AppState index unchanged.
                        If 0 <= scankk2 And scankk2 <= AppState.SelectedEntries.Length - 1 Then

                            AppState.SelectedRow = scankk2

                            scankk2 = AppState.SelectedEntries(i).Width
                            If 0 <= scankk2 And scankk2 <= AppState.MenuItems.Length - 1 Then
                                AppState.ClickCount = scankk2
                                Call AnimateToPosition()
                            End If

                            scankk2 = AppState.SelectedEntries(i).Height
                            If 0 <= scankk2 And scankk2 <= AppState.AlternateMenuItems.Length - 1 Then
                                AppState.DragStartX = scankk2
                                Call AnimateScrollOffset()
                            End If

                            scankk2 = AppState.SelectedEntries(i).PositionX
                            If 0 <= scankk2 And scankk2 <= AppState.ScheduleRules.Length - 1 Then
                                AppState.ReadyCount = scankk2
                                Dim s0 As String = AppState.SelectedEntries(i).IconFilePath
                                ' The command texts are reloaded only when they differ from the
                                ' text box. _isSettingEditorText is True only while this code
                                ' itself writes ThirdTextBox.Text.
                                If s0 <> ThirdTextBox.Text Then
                                    _beforeClicked = True
                                    Call ScrollToOption(s0, True)

                                    AppState.ReadyCount = AppState.SelectedEntries(i).PositionX
                                    AppState.PendingTitle = AppState.SelectedEntries(i).IconFilePath

                                    _isSettingEditorText = True
                                    ThirdTextBox.Text = AppState.PendingTitle
                                    ThirdTextBox.Refresh()

                                    _isSettingEditorText = False
                                    Dim s As String = AppState.ScheduleRules(AppState.ReadyCount).Name
                                    SecondTextBox.Text = s
                                    SecondTextBox.Refresh()
                                End If
                            End If

                            scankk2 = AppState.SelectedEntries(i).PositionY
                            If 0 <= scankk2 And scankk2 <= AppState.ScheduleRules.Length - 1 Then
                                AppState.ReadCount = scankk2
                                Dim s0 As String = AppState.SelectedEntries(i).Category
                                If s0 <> FourthTextBox.Text Then
                                    _afterClicked = True
                                    Call ScrollToOption(s0, False)

                                    AppState.ReadCount = AppState.SelectedEntries(i).PositionY
                                    AppState.PendingMessage = AppState.SelectedEntries(i).Category

                                    _isSettingAltText = True
                                    FourthTextBox.Text = AppState.PendingMessage
                                    FourthTextBox.Refresh()

                                    _isSettingAltText = False
                                    Dim s As String = AppState.ScheduleRules(AppState.ReadCount).Name
                                    FirstTextBox.Text = s
                                    FirstTextBox.Refresh()
                                End If
                            End If

                            ' CheckBox6 and CheckBox5 are kept opposite, both following IsPinned.
                            ' Label32 repaints from CheckBox6.
                            AppState.IsHookInstalled = AppState.SelectedEntries(i).IsPinned
                            CheckBox6.Checked = AppState.IsHookInstalled
                            CheckBox5.Checked = Not AppState.IsHookInstalled
                            Label32.Refresh()
                        End If
                    Case 2
                        ss_case = "CheckBox"

                    Case 5
                        ss_case = "Com前"

                        ' Here PositionX indexes ScheduleRules directly, so it must lie within
                        ' that array. Case 6 relies on the same rule for PositionY.
                        AppState.ReadyCount = AppState.SelectedEntries(i).PositionX
                        AppState.PendingTitle = AppState.SelectedEntries(i).IconFilePath
                        _isSettingEditorText = True
                        ThirdTextBox.Text = AppState.PendingTitle
                        ThirdTextBox.Refresh()
                        _isSettingEditorText = False

                        Dim s As String = AppState.ScheduleRules(AppState.ReadyCount).Name
                        SecondTextBox.Text = s
                        SecondTextBox.Refresh()

                    Case 6
                        ss_case = "Com後"

                        AppState.ReadCount = AppState.SelectedEntries(i).PositionY
                        AppState.PendingMessage = AppState.SelectedEntries(i).Category
                        _isSettingAltText = True
                        FourthTextBox.Text = AppState.PendingMessage
                        FourthTextBox.Refresh()
                        _isSettingAltText = False

                        Dim s As String = AppState.ScheduleRules(AppState.ReadCount).Name
                        FirstTextBox.Text = s
                        FirstTextBox.Refresh()

                    Case 3
                        ss_case = "EXE"

                        AppState.ClickCount = AppState.SelectedEntries(i).Width

                    Case 4
                        ss_case = "File"

                        AppState.DragStartX = AppState.SelectedEntries(i).Height

                    Case 7
                        ss_case = "S最小化"

                        AppState.IsHookInstalled = AppState.SelectedEntries(i).IsPinned

                        CheckBox6.Checked = AppState.IsHookInstalled
                        CheckBox5.Checked = Not AppState.IsHookInstalled

                        Label32.Refresh()

                    Case 1
                        ss_case = "Time"

                        ' Rebuilds the time the same way as the time band, stores it in
                        ' LastOpenedTime, selects ComboBox4 by AlphaLevel and records the entry in
                        ' CurrentIndex.
                        AppState.OpenCount = AppState.SelectedEntries(i).AlphaLevel

                        Dim openModeName As String = AppState.ScheduleModeNames(AppState.OpenCount)
                        ComboBox4.SelectedIndex = AppState.OpenCount

                        Dim hh As Integer
                        Dim mm As Integer
                        Dim ss As Integer

                        hh = AppState.SelectedEntries(i).UsageCount
                        mm = AppState.SelectedEntries(i).Rank
                        ss = AppState.SelectedEntries(i).SortIndex

                        Dim datePart As String
                        datePart = Now.Year & "/" & Now.Month & "/" & Now.Day
                        AppState.LastOpenedTime = CDate(datePart & " " & hh & ":" & mm & ":" & ss)
                        If AppState.LastOpenedTime.Year < 2000 Then
                            AppState.LastOpenedTime = DateAdd(DateInterval.Year, AppState.CachedIndex, AppState.LastOpenedTime)
                        End If
                        CurrentIndex = i
                        Call SetTime(AppState.LastOpenedTime)

                End Select

                Dim x As Integer
                ' The context menu opens when the release lies within GridSize pixels of the right
                ' edge, for either button. Example: Width 500 and GridSize 20 give x > 0 only for
                ' X above 480.
                x = e.X - PictureBoxRec.Width + AppState.GridSize
                If x > 0 Then
                    RecContextMenu.Show(System.Windows.Forms.Cursor.Position)
                End If

                If AppState.IsChanged Then
                    Dim zz As Boolean
                    zz = False

                    ' While changes exist, RepeatLimit 2 or 7 checks CheckBox5.
                    If AppState.RepeatLimit = 2 Then
                        zz = True
                    End If

                    If AppState.RepeatLimit = 7 Then
                        zz = True
                    End If
                    If zz Then
                        CheckBox5.Checked = True
                    End If
                End If

                Dim retCode As Boolean

                ' Chat_DelListMenu ends enabled only when both FindExistingRecord and
                ' IsDuplicateEntry return False. A duplicate also disables ComboBoxMode.
                retCode = CBool(FindExistingRecord("PictureBoxRec_MouseUp"))
                If retCode Then
                    Chat_DelListMenu.Enabled = False
                Else
                    Chat_DelListMenu.Enabled = True
                End If

                retCode = IsDuplicateEntry()
                If retCode Then
                    ComboBoxMode.Enabled = False
                    Chat_DelListMenu.Enabled = False
                Else
                    ComboBoxMode.Enabled = True
                End If

                ' Clamps both menu indices to the last element before they index MenuItems and
                ' AlternateMenuItems below. Example: 10 items and ClickCount 12 give 9.
                If AppState.ClickCount >= AppState.MenuItems.Length - 1 Then
                    AppState.ClickCount = AppState.MenuItems.Length - 1
                End If
                If AppState.DragStartX >= AppState.AlternateMenuItems.Length - 1 Then
                    AppState.DragStartX = AppState.AlternateMenuItems.Length - 1
                End If
                ' Unlike the two clamps above, these reset an index past the last rule to a
                ' fixed index. Example: with five rules, ReadyCount 5 becomes 0 and ReadCount 5
                ' becomes 1.
                If AppState.ReadyCount > AppState.ScheduleRules.Length - 1 Then
                    AppState.ReadyCount = 0
                End If
                If AppState.ReadCount > AppState.ScheduleRules.Length - 1 Then
                    AppState.ReadCount = If(AppState.ScheduleRules.Length > 1, 1, 0)
                End If

                ' Each detail box shows the Path or Comment at the index just clamped above.
                Dim menuPath As String
                menuPath = AppState.MenuItems(AppState.ClickCount).Path
                FirstDetailTextBox.Text = menuPath
                FirstDetailTextBox.Refresh()
                PictureBox2.Refresh()

                Dim detailText As String
                detailText = AppState.AlternateMenuItems(AppState.DragStartX).Path
                SecondDetailTextBox.Text = detailText
                SecondDetailTextBox.Refresh()
                PictureBox1.Refresh()

                detailText = AppState.ScheduleRules(AppState.ReadyCount).Comment
                ThirdDetailTextBox.Text = detailText
                ThirdDetailTextBox.Refresh()

                detailText = AppState.ScheduleRules(AppState.ReadCount).Comment
                FourthDetailTextBox.Text = detailText
                FourthDetailTextBox.Refresh()

                PictureBoxRec.Refresh()
                EntryListPicture.Refresh()
                ListPanel.Refresh()
                TimelinePanel.Refresh()

                ' Compares tabs by their ToString text. Any tab other than TabPage1, TabPage2 or
                ' MainTabPage is replaced by MainTabPage when nothing is changed and VolumeLevel
                ' is 0 or less.
                If Not AppState.IsChanged AndAlso AppState.VolumeLevel <= 0 Then
                    If MainTabControl.SelectedTab.ToString() <> TabPage1.ToString() AndAlso
                            MainTabControl.SelectedTab.ToString() <> TabPage2.ToString() AndAlso
                            MainTabControl.SelectedTab.ToString() <> MainTabPage.ToString() Then
                        MainTabControl.SelectedTab = MainTabPage
                    End If
                End If
            End If

            ' ActionExec is True only when the check column toggled a hidden entry without needing
            ' startup confirmation.
            If ActionExec Then
                Dim entryChecked As Boolean
                entryChecked = AppState.SelectedEntries(i).IsDefault
                If entryChecked Then
                    Dim isWeb As Boolean
                    isWeb = False

                    ' Kept across calls, so the web-link message appears at most once per run.
                    Static warningShown As Boolean = False

                    Dim ext As String
                    ext = AppState.SelectedEntries(i).TargetPath
                    ext = System.IO.Path.GetExtension(ext)
                    ' Lower-casing lets extensions such as ".HTML" match. An entry counts as web
                    ' when its target has one of these extensions or either command string starts
                    ' as tested below.
                    If ext <> "" Then
                        If ext.ToLower() = ".url" Then
                            isWeb = True
                        End If
                        If ext.ToLower() = ".mht" Then
                            isWeb = True
                        End If
                        If ext.ToLower() = ".mhtml" Then
                            isWeb = True
                        End If
                        If ext.ToLower() = ".html" Then
                            isWeb = True
                        End If
                        If ext.ToLower() = ".htm" Then
                            isWeb = True
                        End If
                    End If

                    ext = AppState.SelectedEntries(i).IconFilePath
                    ' Mid keeps at most the first four characters, so a shorter string is compared
                    ' whole and does not match.
                    ext = Mid(ext, 1, 4)
                    If ext.ToLower() = "http" Then
                        isWeb = True
                    End If
                    If ext.ToLower() = " htt" Then
                        isWeb = True
                    End If

                    ext = AppState.SelectedEntries(i).Category
                    ext = Mid(ext, 1, 4)
                    If ext.ToLower() = "http" Then
                        isWeb = True
                    End If
                    If ext.ToLower() = " htt" Then
                        isWeb = True
                    End If

                    If isWeb Then
                        If entryChecked AndAlso Not warningShown Then
                            warningShown = True
                            AppState.ShowInfoMessage(_lastUrl)
                        End If
                    End If
                End If

                ' Advances RepeatLimit from 19 to 20 exactly once, calling ShowNavigationStep.
                If AppState.IsChanged AndAlso AppState.RepeatLimit = 19 Then
                    AppState.RepeatLimit = 20
                    ShowNavigationStep()
                End If
            End If

            ' Runs after every unmoved release, whether or not a row action ran.
            UpdateFilterFlags()
            UpdateTrackFlags()

            If AppState.HoverIndex <> 0 Then
                ' Reduces HoverIndex to its sign. Example: 5 becomes 1 and −3 becomes −1.
                AppState.HoverIndex = Math.Sign(AppState.HoverIndex)
            End If
            If AppState.VolumeLevel > 0 Then
                MainTabControl.SelectedTab = FirstTabPage
                Exit Sub
            End If
        Else
            ' On a drag, a nonzero HoverIndex turns snapping on before the repaint.
            If AppState.HoverIndex <> 0 Then
                AppState.IsSnapEnabled = True
            End If
            PictureBoxRec.Refresh()
        End If

    End Sub

    ''' <summary>
    ''' Clears the label to white, leaving it blank when ClickCount is past MenuItems or the
    ''' selected item's file name without extension matches the viewer or timer executable.
    ''' Otherwise it stretches ExeIcon when CheckBox6 is checked and FolderIcon when it is not.
    ''' </summary>
    Private Sub DrawPreviewImage(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Label32.Paint

        e.Graphics.FillRectangle(Brushes.White, 0, 0, Label32.Width, Label32.Height)
        If AppState.ClickCount > AppState.MenuItems.Length - 1 Then Exit Sub

        Dim ss_name As String
        ss_name = AppState.MenuItems(AppState.ClickCount).Path
        ss_name = System.IO.Path.GetFileNameWithoutExtension(ss_name)

        Dim ss_name2 As String
        ss_name2 = System.IO.Path.GetFileNameWithoutExtension(AppState.SemiTransparentViewerExeName)

        Dim ss_name3 As String
        ss_name3 = System.IO.Path.GetFileNameWithoutExtension(AppState.TimerCommandLine)

        If ss_name = ss_name2 Then
        Else

            If ss_name = ss_name3 Then
            Else
                If CheckBox6.Checked Then
                    e.Graphics.DrawImage(CType(AppState.ExeIcon, Image), 0, 0, Label32.Width, Label32.Height)
                Else
                    e.Graphics.DrawImage(CType(AppState.FolderIcon, Image), 0, 0, Label32.Width, Label32.Height)
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Returns without repainting when auto-save is on, the form is hidden, the entry and bounds
    ''' lists differ in length, or the form is inactive.
    ''' </summary>
    Private Sub RefreshStatusIfChanged()
        If AppState.AutoSaveEnabled Then Exit Sub
        If Hidden Then Exit Sub
        If AppState.SelectedEntries.Length <> AppState.WindowBoundsList.Length Then Exit Sub
        If Not IsActive Then Exit Sub

        Dim forceRefresh As Boolean

        ' The Static snapshot of column, row and both times survives between calls. The −1
        ' starting values differ from any valid selection.
        Static lastRow As Integer = -1
        Static lastEndTime As DateTime = Now
        Static lastStartTime As DateTime = Now
        Static lastColumn As Integer = -1

        forceRefresh = False
        ' While _tickCount is 30 or less, every call that passes the guards repaints. After that,
        ' an unchanged snapshot returns early.
        If _tickCount > 30 Then
            If lastColumn = AppState.SelectedColumn And lastRow = AppState.SelectedRow And lastEndTime = AppState.EndTime And lastStartTime = AppState.StartedAt Then
                Exit Sub
            End If
            ' Up to tick 30, every call redraws. After that, this line is reached when
            ' SelectedColumn, the row or a time changed, and it still skips the redraw unless
            ' the row or one of the two times changed.
            If lastRow = AppState.SelectedRow And lastEndTime = AppState.EndTime And lastStartTime = AppState.StartedAt And Not forceRefresh And _tickCount >= 30 Then
                Exit Sub
            End If
        End If

        ' The snapshot is updated only when a repaint follows, so the next call compares against
        ' the last painted state.
        lastColumn = AppState.SelectedColumn
        lastRow = AppState.SelectedRow
        lastEndTime = AppState.EndTime
        lastStartTime = AppState.StartedAt
        PictureBoxRec.Refresh()
    End Sub

End Class

' Handles three "remove unused" buttons, the lead-seconds adjuster, the options that drive the CPU
' gadget and polling interval, and the main timer tick. Each cleanup handler removes the unflagged
' entries from one array (MenuItems, AlternateMenuItems or ScheduleRules). It then scrolls that
' list's view toward a remembered row, repainting as it goes, and finally rebuilds detail boxes
' and dependent views. ApplyOpacity is the shared step behind the topmost check box and the
' opacity slider, and OnTimerTick reuses its background mapping. OnTimerTick does the periodic
' housekeeping and keeps its per-second and per-cycle memory in Static locals. AppState and
' SharedState hold all the state these handlers read and write.
Option Explicit On
Imports System.Runtime.InteropServices
Imports System.Drawing.Drawing2D
Partial Public Class MainForm2
    Inherits Form

#Region " LBUTTONDOWN 処理 "

    ''' <summary>
    ''' After a Yes answer, removes every EXE entry whose IsChecked and IsEnabled are both False,
    ''' walking from the last index down so a deletion at p never shifts an index the loop has yet
    ''' to visit. For example, with A (kept), B and C (kept), index 2 stays, index 1 goes so C moves
    ''' to 1, and index 0 stays, leaving A and C. After each index the view scrolls toward the
    ''' remembered row.
    ''' </summary>
    Private Sub OnRemoveUnusedExeClick(ByVal eu As Object, ByVal ev As EventArgs) _
                Handles RemoveUnusedExeButton.Click
        '全ファイル
        If AppState.ShowMessage("未使用のEXE全てを EXE一覧から削除しますか", MsgBoxStyle.YesNo) = MsgBoxResult.No Then
            Return
        End If
        ' Both timers stay off for the whole cleanup and are switched back on only at the end,
        ' after the lists, detail text and tabs have been repainted.
        RedrawTimer.Enabled = False
        WatchTimer.Enabled = False
        ' ClickCount starts at the last index and drops only when the array shrinks below it, so
        ' the remembered row follows the end of the list as entries go. With an empty array UBound
        ' is -1, the loop is skipped and only the refresh steps run.
        AppState.ClickCount = UBound(AppState.MenuItems)
        ' The scroll starts from that row's offset, at one ExeRowHeight per row.
        AppState.ScaleFactor = (AppState.ClickCount + 0) * AppState.ExeRowHeight
        For p As Integer = UBound(AppState.MenuItems) To 0 Step -1
            Dim dor As Boolean
            dor = False
            '選択されていたらdorをTrueにする
            If AppState.MenuItems(p).IsChecked = True Then
                dor = True
            End If
            ' IsEnabled protects an entry as well, so an entry is removed only when both flags are
            ' False.
            If AppState.MenuItems(p).IsEnabled = True Then
                dor = True
            End If

            Dim st As Integer
            Dim en As Integer
            Dim i As Integer
            'dorがTrue(＝選択されている)なら、このアイテムは削除しない
            If dor = False Then
                '指定されたアイテムを削除する
                st = p
                For i = st To UBound(AppState.MenuItems) - 1
                    AppState.MenuItems(i) = AppState.MenuItems(i + 1)
                Next i
                '配列を縮小する
                en = UBound(AppState.MenuItems)
                ' Removing the last remaining entry gives ReDim Preserve to -1, a zero-length
                ' array whose UBound is -1. ClickCount is then clamped to -1 until it is reset to
                ' 0 after the loop.
                ReDim Preserve AppState.MenuItems(en - 1)
                If AppState.ClickCount >= UBound(AppState.MenuItems) Then
                    AppState.ClickCount = UBound(AppState.MenuItems)
                End If
            End If

            '表示先頭位置を求める
            '新しい値を求める
            Dim joy As Integer

            ' The target offset puts the remembered row four rows below the top. For example,
            ' ClickCount 10 and ExeRowHeight 20 give 120, while rows 0 to 4 give 0 after clamping.
            joy = (AppState.ClickCount - 4) * AppState.ExeRowHeight
            '0より小さくなったら、0にする
            If joy < 0 Then
                joy = 0
            End If

            Dim fpm As Integer
            Dim de As Integer
            Dim b As Integer
            Dim jeo As Integer
            '現在値 
            fpm = AppState.ScaleFactor
            '移動幅
            jeo = Math.Abs(fpm - joy)
            '(移動幅に応じて)変化率bを求める処理
            If jeo < AppState.ExeRowHeight * 2 Then
                b = 1
            ElseIf jeo < AppState.ExeRowHeight * 10 Then
                b = CInt(jeo / AppState.ExeRowHeight)
            Else
                b = CInt(jeo / 100)
            End If
            '現在値が目標より大きいか、小さいかを調べる
            If AppState.ScaleFactor <= joy Then
                '小さい時に1を掛ける
                de = 1
            Else
                '大きい時に-1を掛ける
                de = -1
            End If
            RedrawTimer.Enabled = False
            ' The offset moves one pixel per step and repaints whenever the pixel value is a
            ' multiple of b. The repaint after the loop makes sure the final position is drawn.
            ' When fpm already equals joy, the loop runs once with Step 1.
            For jf As Integer = fpm To joy Step de
                AppState.ScaleFactor = jf
                If jf Mod b = 0 Then
                    EntryListPicture.Refresh()
                End If
            Next
            EntryListPicture.Refresh()
        Next

        ' The selection returns to the first entry, and ResolveReferences runs before the detail
        ' box is filled from the pruned list.
        DirtyFirstList = True
        AppState.ClickCount = 0
        Call ResolveReferences()
        ' When every entry was removed UBound is -1, so the box is cleared rather than indexing
        ' the empty array.
        If UBound(AppState.MenuItems) >= 0 Then
            FirstDetailTextBox.Text = AppState.MenuItems(AppState.ClickCount).Title
        Else
            FirstDetailTextBox.Text = ""
        End If
        PictureBox2.Refresh()
        EntryListPicture.Refresh()
        Call RefreshEntries()
        Call RefreshSchedule()
        ThirdTabPage.Refresh()
        MainTabPage.Refresh()

        RedrawTimer.Enabled = True
        WatchTimer.Enabled = True
    End Sub

    ''' <summary>
    ''' Pressing on the left third of the item lowers the EXE's lead seconds (Weight, which the schedule
    ''' reads) by one and the right third raises them,
    ''' while the middle leaves them unchanged. With Width 300, X up to 100 lowers and X from 200
    ''' raises.
    ''' </summary>
    Private Sub OnDelayAdjustClick(ByVal eu As Object, ByVal ev As MouseEventArgs) _
                Handles MenuItem24.MouseDown

        Dim dpj As Integer
        Dim ro As Integer

        ' The lead adjusted is the one for the entry at ClickCount, the row last chosen in the EXE
        ' list.
        ro = AppState.MenuItems(AppState.ClickCount).Weight
        dpj = ev.X
        Dim dpk As Integer
        dpk = MenuItem24.Width
        ' The / operator divides in floating point here. With Width 301 the bounds are 100.33 and
        ' 200.67, so X 100 lowers the lead, X 200 leaves it and X 201 raises it.
        If dpj <= dpk / 3 Then
            ro = ro - 1
        ElseIf dpk / 3 * 2 <= dpj Then
            ro = ro + 1
        End If
        ' The lead stays within 0 to AppState.MinimumWidth.
        If ro < 0 Then ro = 0
        If ro > AppState.MinimumWidth Then ro = AppState.MinimumWidth
        AppState.MenuItems(AppState.ClickCount).Weight = ro
        ' The label is rebuilt from the clamped value, so it matches what was stored in Weight
        ' even when a press hits a limit.
        MenuItem24.Text = "－　<<　" & ro & "秒前に実行　>>　＋"
        _isCountDirty = True

    End Sub

    ''' <summary>
    ''' Runs on MouseUp, after the MouseDown handler has already changed the lead.
    ''' </summary>
    Private Sub OnShowPanelClick(ByVal eu As Object, ByVal ev As MouseEventArgs) _
               Handles MenuItem24.MouseUp
        ' MouseUp follows the MouseDown handler, so each press shows DetailPanel and refreshes the
        ' entries after Weight has already been stored.
        DetailPanel.Show()
        DetailPanel.Focus()
        DetailPanel.Refresh()

        Call RefreshEntries()
        NeedsRefresh = True

    End Sub

    ''' <summary>
    ''' Uses the same pruning and scroll as the EXE cleanup, applied to AlternateMenuItems. Here
    ''' DragStartX is the remembered row, DragStartY the scroll offset, FontSize the row height and
    ''' ListPanel the view repainted.
    ''' </summary>
    Private Sub OnRemoveUnusedFilesClick(ByVal eu As Object, ByVal ev As EventArgs) _
                Handles RemoveUnusedFilesButton.Click
        '全アイテム
        If AppState.ShowMessage("未使用のファイル・フォルダ全てを ファイル一覧から削除しますか", MsgBoxStyle.YesNo) = MsgBoxResult.No Then
            Return
        End If
        RedrawTimer.Enabled = False
        WatchTimer.Enabled = False
        AppState.DragStartX = UBound(AppState.AlternateMenuItems)
        AppState.DragStartY = (AppState.DragStartX + 0) * AppState.FontSize
        For p As Integer = UBound(AppState.AlternateMenuItems) To 0 Step -1
            Dim dor As Boolean
            dor = False
            '選択されていたらdorをTrueにする
            If AppState.AlternateMenuItems(p).IsChecked = True Then
                dor = True
            End If
            ' Either flag keeps the file or folder entry; it goes only when IsChecked and
            ' IsEnabled are both False.
            If AppState.AlternateMenuItems(p).IsEnabled = True Then
                dor = True
            End If

            Dim st As Integer
            Dim en As Integer
            Dim i As Integer
            'dorがTrue(＝選択されている)なら、このアイテムは削除しない
            If dor = False Then
                '指定されたアイテムを削除する
                st = p
                For i = st To UBound(AppState.AlternateMenuItems) - 1
                    AppState.AlternateMenuItems(i) = AppState.AlternateMenuItems(i + 1)
                Next i
                '配列を縮小する
                en = UBound(AppState.AlternateMenuItems)
                ReDim Preserve AppState.AlternateMenuItems(en - 1)
                If AppState.DragStartX >= UBound(AppState.AlternateMenuItems) Then
                    AppState.DragStartX = UBound(AppState.AlternateMenuItems)
                End If
            End If

            '表示先頭位置を求める
            '新しい値を求める
            Dim joy As Integer

            ' For example, DragStartX 3 and FontSize 16 give (3 - 4) * 16 = -16, which the check
            ' below turns into 0.
            joy = (AppState.DragStartX - 4) * AppState.FontSize
            '0より小さくなったら、0にする
            If joy < 0 Then
                joy = 0
            End If

            Dim fpm As Integer
            Dim de As Integer
            Dim b As Integer
            Dim jeo As Integer
            '現在値 
            fpm = AppState.DragStartY
            '移動幅
            jeo = Math.Abs(fpm - joy)
            '(移動幅に応じて)変化率bを求める処理
            If jeo < AppState.FontSize * 2 Then
                b = 1
            ElseIf jeo < AppState.FontSize * 10 Then
                b = CInt(jeo / AppState.FontSize)
            Else
                b = CInt(jeo / 100)
            End If
            '現在値が目標より大きいか、小さいかを調べる
            If AppState.DragStartY <= joy Then
                '小さい時に1を掛ける
                de = 1
            Else
                '大きい時に-1を掛ける
                de = -1
            End If
            RedrawTimer.Enabled = False
            For jf As Integer = fpm To joy Step de
                AppState.DragStartY = jf
                If jf Mod b = 0 Then
                    ListPanel.Refresh()
                End If
            Next
            ListPanel.Refresh()
        Next
        ' The row is reset to 0 here before ResolveReferences. ResetEntryStates then runs where
        ' the EXE cleanup calls RefreshEntries.
        AppState.DragStartX = 0
        DirtySecondList = True
        Call ResolveReferences()
        ' The same empty-list guard as above: UBound -1 clears SecondDetailTextBox.
        If UBound(AppState.AlternateMenuItems) >= 0 Then
            SecondDetailTextBox.Text = AppState.AlternateMenuItems(AppState.DragStartX).Title
        Else
            SecondDetailTextBox.Text = ""
        End If
        PictureBox1.Refresh()
        ListPanel.Refresh()
        Call ResetEntryStates()
        Call RefreshSchedule()
        ThirdTabPage.Refresh()
        MainTabPage.Refresh()
        RedrawTimer.Enabled = True
        WatchTimer.Enabled = True
    End Sub
    ''' <summary>
    ''' Uses the same pruning and scroll for ScheduleRules, where a rule is kept when IsRepeat or
    ''' IsRequired is True. SnapX is the remembered row, SnapY the scroll offset, PenWidth the row
    ''' height and TimelinePanel the view.
    ''' </summary>
    Private Sub OnRemoveUnusedOptionsClick(ByVal eu As Object, ByVal ev As EventArgs) _
            Handles RemoveUnusedOptionsButton.Click
        '全アイテム
        If AppState.ShowMessage("未使用のオプション全てを オプション一覧から削除しますか", MsgBoxStyle.YesNo) = MsgBoxResult.No Then
            Return
        End If
        RedrawTimer.Enabled = False
        WatchTimer.Enabled = False
        AppState.SnapX = UBound(AppState.ScheduleRules)
        AppState.SnapY = (AppState.SnapX + 0) * AppState.PenWidth
        For p As Integer = UBound(AppState.ScheduleRules) To 0 Step -1
            Dim dor As Boolean
            dor = False
            '選択されていたらdorをTrueにする
            If AppState.ScheduleRules(p).IsRepeat = True Then
                dor = True
            End If
            If AppState.ScheduleRules(p).IsRequired = True Then
                dor = True
            End If

            Dim st As Integer
            Dim en As Integer
            Dim i As Integer
            'dorがTrue(＝選択されている)なら、このアイテムは削除しない
            If dor = False Then
                '指定されたアイテムを削除する
                st = p
                For i = st To UBound(AppState.ScheduleRules) - 1
                    AppState.ScheduleRules(i) = AppState.ScheduleRules(i + 1)
                Next i
                '配列を縮小する
                en = UBound(AppState.ScheduleRules)
                ReDim Preserve AppState.ScheduleRules(en - 1)
                If AppState.SnapX >= UBound(AppState.ScheduleRules) Then
                    AppState.SnapX = UBound(AppState.ScheduleRules)
                End If
            End If

            '表示先頭位置を求める
            '新しい値を求める
            Dim joy As Integer

            joy = (AppState.SnapX - 4) * AppState.PenWidth
            '0より小さくなったら、0にする
            If joy < 0 Then
                joy = 0
            End If

            Dim fpm As Integer
            Dim de As Integer
            Dim b As Integer
            Dim jeo As Integer
            '現在値 
            fpm = AppState.SnapY
            '移動幅
            jeo = Math.Abs(fpm - joy)
            '(移動幅に応じて)変化率bを求める処理
            If jeo < AppState.PenWidth * 2 Then
                b = 1
            ElseIf jeo < AppState.PenWidth * 10 Then
                ' For example, PenWidth 10 and a distance of 55 give b = CInt(5.5) = 6, so
                ' TimelinePanel repaints on every sixth pixel.
                b = CInt(jeo / AppState.PenWidth)
            Else
                b = CInt(jeo / 100)
            End If
            '現在値が目標より大きいか、小さいかを調べる
            If AppState.SnapY <= joy Then
                '小さい時に1を掛ける
                de = 1
            Else
                '大きい時に-1を掛ける
                de = -1
            End If
            RedrawTimer.Enabled = False
            For jf As Integer = fpm To joy Step de
                AppState.SnapY = jf
                If jf Mod b = 0 Then
                    TimelinePanel.Refresh()
                End If
            Next
            TimelinePanel.Refresh()
        Next
        AppState.SnapX = 0
        DirtyTimeList = True
        Call ResolveReferences()
        ' SecondDetailTextBox is refilled from AlternateMenuItems at DragStartX, a value this
        ' handler does not change.
        SecondDetailTextBox.Text = AppState.AlternateMenuItems(AppState.DragStartX).Title
        PictureBox1.Refresh()
        TimelinePanel.Refresh()

        ' PositionX and PositionY of the selected entry become ReadyCount and ReadCount. These are
        ' then used as indexes into the pruned ScheduleRules, so they must still fall within its
        ' bounds.
        AppState.ReadyCount = AppState.SelectedEntries(AppState.SelectedRow).PositionX
        AppState.ReadCount = AppState.SelectedEntries(AppState.SelectedRow).PositionY
        Dim o1 As String
        Dim o2 As String
        o1 = AppState.SelectedEntries(AppState.SelectedRow).Description
        o2 = AppState.SelectedEntries(AppState.SelectedRow).Label
        ThirdDetailTextBox.Text = o1
        FourthDetailTextBox.Text = o2
        ' Both flags are True only while ThirdTextBox and FourthTextBox are being filled and are
        ' cleared right after. Any check of them therefore sees True only during these two writes.
        _isSettingEditorText = True
        _isSettingAltText = True
        ThirdTextBox.Text = o1
        FourthTextBox.Text = o2
        _isSettingEditorText = False
        _isSettingAltText = False
        Dim z1 As String
        Dim z2 As String

        ' The rule at PositionX supplies SecondTextBox and the rule at PositionY supplies
        ' FirstTextBox, in that crossed order.
        z1 = AppState.ScheduleRules(AppState.ReadyCount).Comment
        z2 = AppState.ScheduleRules(AppState.ReadCount).Comment
        SecondTextBox.Text = z1
        FirstTextBox.Text = z2
        ListPanel.Refresh()
        ' ResumePlayback runs before the schedule is rebuilt and before the timers restart.
        ResumePlayback()
        RefreshSchedule()
        ThirdTabPage.Refresh()
        MainTabPage.Refresh()
        TabPage2.Refresh()
        RedrawTimer.Enabled = True
        WatchTimer.Enabled = True
    End Sub

#End Region
#Region " オプション設定 "

    ''' <summary>
    ''' Copies the check state into IsAccentVisible and reapplies the gadget's visibility and
    ''' opacity. EighthCheckBox is left unchecked after every change, and ApplyPanelState(0) runs
    ''' only while IsActive is True.
    ''' </summary>
    Private Sub OnTopmostCheckedChanged(sender As Object, e As EventArgs) _
        Handles NinthCheckBox.CheckedChanged
        AppState.IsAccentVisible = NinthCheckBox.Checked
        Call ApplyOpacity()

        EighthCheckBox.Checked = False
        If IsActive = True Then
            Call ApplyPanelState(0)
        End If
    End Sub
    ''' <summary>
    ''' The slider value becomes BorderAlpha directly. ApplyOpacity then uses it as the opacity when
    ''' _opacityMode is 0 and as the percentage label in every mode.
    ''' </summary>
    Private Sub OnOpacityScroll(sender As Object, e As ScrollEventArgs) _
        Handles HorizontalScrollBar.Scroll
        AppState.BorderAlpha = HorizontalScrollBar.Value
        Call ApplyOpacity()

    End Sub
    ''' <summary>
    ''' Shows or hides the gadget from IsAccentVisible and then sets its opacity. _isFullyOpaque
    ''' forces 255. Otherwise _opacityMode 0 uses the slider value and modes 1 and 2 use fixed
    ''' levels, while any other mode leaves OpacityLevel as it was.
    ''' </summary>
    Private Sub ApplyOpacity()
        NinthCheckBox.BackColor = Color.Transparent
        If AppState.IsAccentVisible = True Then
            AppState.CpuGadgetInstance.Show()
        Else
            AppState.CpuGadgetInstance.Hide()
        End If
        If _isFullyOpaque = True Then
            AppState.CpuGadgetInstance.OpacityLevel = 255
        Else
            Select Case _opacityMode
                Case 0
                    AppState.CpuGadgetInstance.OpacityLevel = AppState.BorderAlpha
                Case 1
                    AppState.CpuGadgetInstance.OpacityLevel = 26
                Case 2
                    AppState.CpuGadgetInstance.OpacityLevel = 204
            End Select
        End If
        Dim rk As Integer
        ' BorderAlpha 128 gives 128 / 255 * 100 = 50.2, shown as 50%, and 255 gives 100%. The
        ' label follows the slider even when a fixed level or 255 is in force.
        rk = CInt((AppState.BorderAlpha / 255) * 100)
        EighthLabel.Text = "透明度 " & rk & "%"


        ' TileColumns 0 and 4 select ToolbarBitmap and 1 selects SmallPanelBitmap; any other value
        ' keeps the current background. OnTimerTick repeats this mapping when IsTooltipShown is
        ' cleared.
        Select Case SharedState.TileColumns
            Case 0
                AppState.CpuGadgetInstance.SetBackground(AppState.ToolbarBitmap)
            Case 1
                AppState.CpuGadgetInstance.SetBackground(SharedState.SmallPanelBitmap)
            Case 4
                AppState.CpuGadgetInstance.SetBackground(AppState.ToolbarBitmap)
        End Select
        SecondTabPage.Refresh()
    End Sub

    ''' <summary>
    ''' CheckedChanged fires both when a button is checked and when it is unchecked, and Checked is
    ''' not read, so these writes happen in either case. TickCount 0 to 4 pairs with delays of 500,
    ''' 1000, 2000, 4000 and 8000 ms, each double the one before.
    ''' </summary>
    Private Sub OnSetInterval500Click(ByVal eu As Object, ByVal ev As EventArgs) _
        Handles Interval500RadioButton.CheckedChanged
        AppState.TickCount = 0
        AppState.TooltipDelayMs = 500

        ' Each interval handler raises IntervalChanged only after writing both values, so the flag
        ' never goes up before the pair matches.
        AppState.CpuMonitorInstance.IntervalChanged = True
    End Sub

    Private Sub OnSetInterval1000Click(ByVal eu As Object, ByVal ev As EventArgs) _
        Handles Interval1000RadioButton.CheckedChanged
        AppState.TickCount = 1
        AppState.TooltipDelayMs = 1000
        AppState.CpuMonitorInstance.IntervalChanged = True
    End Sub
    Private Sub OnSetInterval2000Click(ByVal eu As Object, ByVal ev As EventArgs) _
            Handles Interval2000RadioButton.CheckedChanged
        AppState.TickCount = 2
        AppState.TooltipDelayMs = 2000
        AppState.CpuMonitorInstance.IntervalChanged = True

    End Sub
    Private Sub OnSetInterval4000Click(ByVal eu As Object, ByVal ev As EventArgs) _
           Handles Interval4000RadioButton.CheckedChanged
        AppState.TickCount = 3
        AppState.TooltipDelayMs = 4000
        AppState.CpuMonitorInstance.IntervalChanged = True

    End Sub
    Private Sub OnSetInterval8000Click(ByVal eu As Object, ByVal ev As EventArgs) _
           Handles FirstRadioButton2.CheckedChanged
        AppState.TickCount = 4
        AppState.TooltipDelayMs = 8000
        AppState.CpuMonitorInstance.IntervalChanged = True

    End Sub
    ''' <summary>
    ''' FirstRadioButton2 moves to the top of the z-order while the pointer is over it and back to
    ''' the bottom when the pointer leaves.
    ''' </summary>
    Private Sub OnBringToFrontClick(ByVal eu As Object, ByVal ev As EventArgs) _
         Handles FirstRadioButton2.MouseEnter
        FirstRadioButton2.BringToFront()
    End Sub

    Private Sub OnSendToBackClick(ByVal eu As Object, ByVal ev As EventArgs) _
         Handles FirstRadioButton2.MouseLeave
        FirstRadioButton2.SendToBack()
    End Sub


#End Region
#Region " 起動時刻のチェック "

    ''' <summary>
    ''' Runs the periodic housekeeping in a fixed order: exit and stale-time checks, window centring
    ''' or position saving, activity tracking and focus, gadget state, the status pass, popup
    ''' auto-hide, and hot-corner popups. Several steps are gated on a change of wall-clock second
    ''' held in Static locals, so they run at most once per second however often MainTimer fires.
    ''' </summary>
    Private Sub OnTimerTick(ByVal eu As Object, ByVal ev As EventArgs) Handles MainTimer.Tick

        If AppState.AutoSaveEnabled = True Then
            Return
        End If

        ' The remaining steps run only when IsExiting is True.
        If Me.IsExiting = False Then Return
        Call InitializeTimers()
        If AppState.IsFocused = False Then
            ' End terminates the process at once, without raising the form's closing events.
            If AppState.IsButtonPressed = True Then End
            ' When no shutdown is pending or playback is on, the jump to rv skips the stale-time
            ' check below.
            If Me._shutdownPending = False OrElse AppState.IsPlaying = True Then GoTo rv
            If AppState.IsLoaded = True Then
                Return
            End If
        End If
        Dim r As DateTime
        r = Now
        Dim r2 As Long
        ' Abs makes either direction count, so a LastErrorTime 20 seconds in the past or in the
        ' future ends the process. When IsFocused is True, this check runs on every tick that gets
        ' this far.
        r2 = DateDiff(DateInterval.Second, r, LastErrorTime)
        If Math.Abs(r2) > 15 Then
            End
        End If
' Centring is tried only on the first tick of each new second.
rv:     If Me._isCentered = True Then
            Static _lastPositionSecond As Integer = -1
            Dim s2 As Integer
            s2 = Now.Second
            If _lastPositionSecond <> s2 Then
                _lastPositionSecond = s2
                Dim t5 As DateTime
                Dim t6 As DateTime

                t5 = DateAdd(DateInterval.Second, 5, Now)
                t6 = DateAdd(DateInterval.Second, -5, Now)
                ' The form is re-centred in the work area only if _lastShownAt lies within five
                ' seconds either side of now. _isCentered is then cleared, so centring happens
                ' once.
                If t6 <= Me._lastShownAt And Me._lastShownAt <= t5 Then
                    _lastShownAt = DateAdd(DateInterval.Second, 1, Now)
                    Me._isCentered = False
                    Dim x As Integer
                    Dim y As Integer
                    ' Centres on half of AppState.WorkAreaWidth and AppState.WorkAreaHeight, shifted one
                    ' pixel right.
                    x = CInt(AppState.WorkAreaWidth / 2 - Me.Width / 2)
                    y = CInt(AppState.WorkAreaHeight / 2 - Me.Height / 2)
                    Me.Location = New Point(x + 1, y)
                    _lastShownAt = DateAdd(DateInterval.Second, 1, Now)
                    Me._isCentered = False
                End If
                ' This jump skips the position save only on that first tick of the second; later
                ' ticks in the same second fall through to it.
                GoTo positionDone
            End If
        End If
        ' The position is saved only at the saved size, in the Normal state and without AutoHide,
        ' so a resized, minimised or maximised window never overwrites _savedLeft and _savedTop.
        If Me.Width = Me._savedWidth And Me.Height = Me._savedHeight AndAlso Me.WindowState = FormWindowState.Normal Then
            If Me.AutoHide = False Then
                Me._savedLeft = Me.Left
                Me._savedTop = Me.Top
            End If
        End If
positionDone:

        Static _lastTickSecond As Integer = -1
        Dim koshin As Integer
        koshin = Now.Second
        If _lastTickSecond <> koshin Then
            _lastTickSecond = koshin
            Call RefreshTimeDisplay()

            Dim t1 As DateTime
            t1 = Now

            Dim zz As Date
            ' zz is today at midnight, so the year difference stored in CachedIndex is 0. The one
            ' exception is when a new year begins between the two reads of Now.
            zz = CDate(CStr(Now.Year) & "/" & CStr(Now.Month) & "/" & CStr(Now.Day))

            '経過時間(年単位)を求める
            AppState.CachedIndex = CInt(DateDiff(DateInterval.Year, zz, t1, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1))

            ' LastActivityTime is never left earlier than NextCheckTime, ten seconds after the start.
            If AppState.LastActivityTime <= Me.NextCheckTime Then
                AppState.LastActivityTime = Me.NextCheckTime
            End If

            Static _lastCursorX As Integer = -1
            Static _lastCursorY As Integer = -1
            Dim cx As Integer
            Dim cy As Integer
            cx = Cursor.Position.X
            cy = Cursor.Position.Y
            ' Any cursor movement since the last new second, or any held mouse button, resets
            ' LastActivityTime to now.
            If _lastCursorX <> cx Or _lastCursorY <> cy Then
                _lastCursorX = cx
                _lastCursorY = cy
                AppState.LastActivityTime = Now

            End If
            If Control.MouseButtons <> MouseButtons.None Then
                AppState.LastActivityTime = Now
            End If

            ' The focus step runs at seconds 14, 29, 44 and 59.
            If (_lastTickSecond Mod 15 = 14) Then

                Dim iccg As Boolean
                iccg = False
                ' If reading HelpFormInstance throws, the exception is swallowed and iccg stays
                ' False.
                Try
                    If Me._isReadOnly And HelpFormInstance.topmost = False Then
                        iccg = True
                    End If
                Catch ex As Exception
                End Try

                ' Taken together, the two tests mean WindowState is not Minimized. A minimised
                ' main window skips these checks and goes straight to the focus step.
                If (Global.App.Settings.AppHost.MainWindowHost.MainForm.WindowState = System.Windows.Forms.FormWindowState.Normal) OrElse (Global.App.Settings.AppHost.MainWindowHost.MainForm.WindowState <> System.Windows.Forms.FormWindowState.Minimized) Then

                    If AppState.IsMinimized = True Or IsMouseHeld = True Then
                        GoTo skipFocus
                    End If

                    ' Tabs are compared by their ToString text rather than by reference.
                    If MainTabControl.SelectedTab.ToString = TabPage2.ToString() Then
                        If IsOptionTabActive() = False Then
                            GoTo skipFocus
                        End If
                    Else
                        If MainTabControl.SelectedTab.ToString = ThirdTabPage2.ToString() Then
                            GoTo skipFocus
                        End If

                        If AppState.IsMinimized = True Or IsMouseHeld = True Then
                            GoTo skipFocus
                        End If
                        If iccg = True Then
                            GoTo skipFocus
                        End If

                        If IsMouseHeld = True Then
                            GoTo skipFocus
                        End If
                    End If

                End If

                ' Focus moves only when no popup, loading item, dialog or menu is active and
                ' _fontApplied is False.
                If Me.IsPopupShown = False And Me.IsItemLoading = False And Me.IsDialogShown = False And Me.IsMenuShown = False And Me._fontApplied = False Then
                    Dim t2 As DateTime
                    ' Focus moves only once ten seconds have passed since a list last took the pointer (_dragStartTime).
                    t2 = DateAdd(DateInterval.Second, 10, Me._dragStartTime)

                    If t2 < Now Then
                        If AppState.IsAccentVisible = True Then
                            Dim go As Integer

                            go = AppState.ColumnSpacing
                            ' While the gadget is visible, it is made topmost and repainted on
                            ' each focus cycle.
                            AppState.CpuGadgetInstance.TopMost = True

                            AppState.CpuGadgetInstance.Refresh()

                            ' For an Integer, Nothing is 0, so ColumnSpacing 0 moves no focus.
                            ' Values 1 to 4 choose ThirdTextBox, FourthTextBox, SecondTextBox and
                            ' FirstTextBox, and only while TabPage2 is showing.
                            If go <> Nothing Then
                                If MainTabControl.SelectedTab.ToString = TabPage2.ToString() Then
                                    Select Case go
                                        Case 1
                                            ThirdTextBox.Focus()
                                        Case 2
                                            FourthTextBox.Focus()
                                        Case 3
                                            SecondTextBox.Focus()
                                        Case 4
                                            FirstTextBox.Focus()

                                    End Select

                                End If
                            End If

                        End If
                    End If
                End If
            End If

        End If
skipFocus:

        Call UpdateHourlyBackground()

        ' If NinthCheckBox was checked, unchecking it raises CheckedChanged.
        ' OnTopmostCheckedChanged then clears IsAccentVisible and hides the gadget through
        ' ApplyOpacity.
        If SharedState.AlwaysOnTop = True Then
            NinthCheckBox.Checked = False
            NinthCheckBox.Enabled = False
        Else

            ' IsTooltipShown is cleared here, so the background is restored once per time it is
            ' set.
            If AppState.IsTooltipShown = True Then
                AppState.IsTooltipShown = False

                Select Case SharedState.TileColumns
                    Case 0
                        AppState.CpuGadgetInstance.SetBackground(AppState.ToolbarBitmap)
                    Case 1
                        AppState.CpuGadgetInstance.SetBackground(SharedState.SmallPanelBitmap)
                    Case 4
                        AppState.CpuGadgetInstance.SetBackground(AppState.ToolbarBitmap)
                End Select

            End If
        End If

        Static _lastBlinkTime As DateTime = Now
        ' After these two bumps the stored second never ends in 8. Seconds 8, 28, 38, 48 and 58
        ' become 10, 30, 40, 50 and 0, and 18 becomes 20.
        If _lastBlinkTime.Second = 18 Then
            _lastBlinkTime = DateAdd(DateInterval.Second, 2, _lastBlinkTime)
        End If
        If _lastBlinkTime.Second Mod 10 = 8 Then
            _lastBlinkTime = DateAdd(DateInterval.Second, 2, _lastBlinkTime)
        End If

        Dim Whatter As DateTime
        Whatter = Now
        ' Because of the bumps, the second test is always True, so the status pass runs on every
        ' tick at seconds 18, 38 and 58.
        If Whatter.Second Mod 20 = 18 And Not _lastBlinkTime.Second Mod 20 = 18 Then

            Static _lastSyncTime As DateTime = Now
            Dim t1 As Long
            ' A newly seen LastActivityTime is recorded and the pass continues. An unchanged one
            ' stops the pass if it is less than ten seconds old.
            If DateTime.Compare(_lastSyncTime, AppState.LastActivityTime) <> 0 Then
                _lastSyncTime = AppState.LastActivityTime
            Else
                t1 = DateDiff(DateInterval.Second, AppState.LastActivityTime, Whatter, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1)

                If t1 < 10 Then
                    GoTo statusDone
                End If
            End If

            If AppState.IsDirty = True Then

                Dim t As Integer
                Dim l2 As Integer
                For n As Integer = 0 To (UBound(AppState.SelectedEntries))

                    l2 = AppState.SelectedEntries(n).AlphaLevel
                    If l2 = 13 Then

                        Dim d As Boolean
                        d = AppState.SelectedEntries(n).IsArmed
                        If d = True Then
                            t = n
                        End If
                    End If
                Next n

                If AppState.IsDirty = True Then
                    NeedsRefresh = True
                    Call RefreshStatusIfChanged()
                Else
                    _statusText = ""
                End If
            End If
statusDone:
            ' With nothing dirty, _statusText is cleared, whether the pass ran in full or stopped
            ' early.
            If AppState.IsDirty = False Then
                _statusText = ""
            End If

        ElseIf _lastBlinkTime.Second = Whatter.Second Then
            GoTo jump1
        End If


        If AppState.IsDirty = True Then
            Dim at As Long
            at = DateDiff(DateInterval.Second, _lastCheckTime, AppState.StartedAt, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1)

            ' NeedsRefresh is set only when StartedAt is exactly five seconds after
            ' _lastCheckTime.
            If at = 5 Then
                NeedsRefresh = True
            End If
        End If

        '現在の日時を保存する
        _lastBlinkTime = Whatter

        Call UpdateIdleState()
        If AppState.OpenPopupInstance.IsPopupVisible = True Then
            Dim tt As Long

            ' Abs counts a clock change in either direction, so the popup is hidden once it has
            ' been open for more than 15 seconds.
            tt = System.Math.Abs(DateDiff(DateInterval.Second, (AppState.OpenPopupInstance.OpenedAt), (Now), FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1))
            If tt > 15 Then
                AppState.OpenPopupInstance.IsPopupVisible = False
                AppState.OpenPopupInstance.Hide()
            End If
        End If

        ' Hot-corner popups are handled only while the form is minimised or maximised.
        If WindowState = FormWindowState.Normal Then Return
        Dim chonx As Boolean = False
        Dim chony As Boolean = False
        Dim chonsa As Boolean = False
        Dim chonku As Boolean = False
        Dim keyadate As Integer
        ' The corner zone reaches six pixels in from the edges at 0, AppState.ScreenWidth and
        ' AppState.ScreenHeight.
        keyadate = 6
        Dim px As Integer
        Dim py As Integer
        Dim pos As Point = Cursor.Position
        ' A corner counts when the cursor is within six pixels of both its edges. With
        ' ScreenHeight 1080, for instance, the bottom zone starts at Y 1074. Each corner places
        ' the popup flush against it.
        If pos.X <= keyadate Then
            If pos.Y <= keyadate Then
                chonsa = True
                px = 0
                py = 0
            ElseIf pos.Y >= AppState.ScreenHeight - keyadate Then
                chonku = True
                px = 0
                py = AppState.ScreenHeight - AppState.OpenPopupInstance.Height
            End If
        ElseIf pos.X >= AppState.ScreenWidth - keyadate Then
            If pos.Y <= keyadate Then
                chonx = True
                ' The popup sits flush in the corner, so ScreenWidth 1920 with a popup width of 300
                ' gives px 1620.
                px = AppState.ScreenWidth - AppState.OpenPopupInstance.Width
                py = 0
            ElseIf pos.Y >= AppState.ScreenHeight - keyadate Then
                chony = True
                px = AppState.ScreenWidth - AppState.OpenPopupInstance.Width
                py = AppState.ScreenHeight - AppState.OpenPopupInstance.Height
            End If
        End If
        ' Each corner has its own switch: ShowBottomRight for bottom right, IsFloating for top
        ' right, AutoStart for bottom left and ConfirmDelete for top left.
        If AppState.ShowBottomRight = False Then chony = False
        If AppState.IsFloating = False Then chonx = False
        If AppState.AutoStart = False Then chonku = False
        If AppState.ConfirmDelete = False Then chonsa = False
        If chony = True Or chonx = True Or chonku = True Or chonsa = True Then
            Dim e As Long
            e = DateDiff(DateInterval.Second, (AppState.OpenPopupInstance.LastHoverAt), (Now), FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1)
            ' The popup opens only when at least four seconds have passed since LastHoverAt and it
            ' is not already visible.
            If e >= 4 Then
                If AppState.OpenPopupInstance.IsPopupVisible = False Then

                    AppState.OpenPopupInstance.IsPopupVisible = True
                    ' SpanHours and SpanMinutes receive the popup's corner position, px and py.
                    AppState.OpenPopupInstance.SpanHours = px
                    AppState.OpenPopupInstance.SpanMinutes = py
                    AppState.OpenPopupInstance.Location = New Point(px, py)
                    AppState.OpenPopupInstance.Show()
                    AppState.OpenPopupInstance.TopMost = True
                    ' OpenedAt starts the 15-second auto-hide checked earlier on later ticks.
                    AppState.OpenPopupInstance.OpenedAt = (Now)

                End If
            End If

        End If

jump1:


    End Sub


    ''' <summary>
    ''' OnTimerTick calls this on the first tick of each new second, before the activity and focus
    ''' checks.
    ''' </summary>
    Private Sub RefreshTimeDisplay()


    End Sub

    ''' <summary>
    ''' OnTimerTick calls this after the status pass and just before the popup auto-hide step.
    ''' </summary>
    Private Sub UpdateIdleState()
    End Sub

    Private Sub ProcessStatusText(ByVal AT As String)
    End Sub

    ''' <summary>
    ''' OnTimerTick calls this on each tick that passes the AutoSaveEnabled and IsExiting checks.
    ''' </summary>
    Private Sub InitializeTimers()

    End Sub
#End Region

End Class

' Handles the zoom, rename and date-selection parts of MainForm2's screen. A zoom-mode combo picks
' a mode, and ApplyLayout turns it into panel positions and sizes and a scale in _dpiScale,
' remembering the mode in AppState.ZoomLevel. Two text box pairs check and rename schedule rules,
' one pair for inactive rules and one for active ones. The month combo (ComboBox3), day combo
' (ComboBox2), repeat combo (ComboBox1) and DateTimePicker1 all feed ExtraFirst and Day, and
' UpdateDateDisplay recomputes the other controls from those two fields. _isSyncing and
' _isRefreshing3 stop the change handlers from re-running each other while that happens, and a
' last region builds a default save name that matches no item in SelectionComboBox.
Option Explicit On


Partial Public Class MainForm2
    Inherits Form

    '拡大倍数（フォントを大きくした場合に利用）

    Private Sub ApplyLayout(ByVal layoutMode As Integer)

      ' Every call first puts the four panels back at their normal, ScaleFactor-scaled slots, so a
      ' mode switch always starts from the unzoomed layout and undoes any earlier enlargement.
      EntryListPicture.Location = New Point(8 * ScaleFactor, 240 * ScaleFactor)
      EntryListPicture.Size = New Size(264 * ScaleFactor, 120 * ScaleFactor)

      ListPanel.Location = New Point(288 * ScaleFactor, 240 * ScaleFactor)
      ListPanel.Size = New Size(312 * ScaleFactor, 120 * ScaleFactor)

      TimelinePanel.Location = New Point(616 * ScaleFactor, 240 * ScaleFactor)
      TimelinePanel.Size = New Size(336 * ScaleFactor, 120 * ScaleFactor)


      PictureBoxRec.Location = New Point(8 * ScaleFactor, 376 * ScaleFactor)
      PictureBoxRec.Size = New Size(944 * ScaleFactor, 152 * ScaleFactor)

      ' Mode 0 means reuse the stored mode from AppState.ZoomLevel; any other value is saved
      ' there, so a later ApplyLayout(0) reapplies it.
      If layoutMode = 0 Then
        layoutMode = AppState.ZoomLevel
      Else
        AppState.ZoomLevel = layoutMode
      End If

      ' Label12 is shown at the top-left slot on every call; with ScaleFactor 1 it becomes about
      ' 946 by 289. In modes 2 to 5 the enlarged panel is moved to the same origin and brought to
      ' front afterwards, so it draws above Label12.
      Dim zoom As Single = 1.9
      Label12.Size = New Size(498 * ScaleFactor * zoom, 152 * ScaleFactor * zoom)
      Label12.Location = New Point(8 * ScaleFactor, 240 * ScaleFactor)
      Label12.Visible = True
      Label12.BringToFront()

      ' Modes 2 to 4 enlarge their panel 2.4 times and mode 5 uses 1.9; mode 1 hides Label12 and
      ' keeps scale 1. With ScaleFactor 1.25, mode 2 makes EntryListPicture 792 by 360. Any other
      ' mode enlarges no panel, leaves Label12 shown and zoom at 2.4.
      zoom = 2.4
      If layoutMode = 1 Then
        Label12.Visible = False
        zoom = 1

      ElseIf layoutMode = 2 Then

        EntryListPicture.Location = New Point(8 * ScaleFactor, 240 * ScaleFactor)
        EntryListPicture.Size = New Size(264 * ScaleFactor * zoom, 120 * ScaleFactor * zoom)
        EntryListPicture.BringToFront()

      ElseIf layoutMode = 3 Then
        ListPanel.Location = New Point(8 * ScaleFactor, 240 * ScaleFactor)
        ListPanel.Size = New Size(312 * ScaleFactor * zoom, 120 * ScaleFactor * zoom)
        ListPanel.BringToFront()

      ElseIf layoutMode = 4 Then
        TimelinePanel.Location = New Point(8 * ScaleFactor, 240 * ScaleFactor)
        TimelinePanel.Size = New Size(336 * ScaleFactor * zoom, 120 * ScaleFactor * zoom)
        TimelinePanel.BringToFront()

      ElseIf layoutMode = 5 Then
        ' With ScaleFactor 1, PictureBoxRec grows from 944 by 152 to about 1794 by 289.
        zoom = 1.9
        PictureBoxRec.Location = New Point(8 * ScaleFactor, 240 * ScaleFactor)
        PictureBoxRec.Size = New Size(944 * ScaleFactor * zoom, 152 * ScaleFactor * zoom)
        PictureBoxRec.BringToFront()
      End If

      ' _dpiScale carries the chosen factor (1, 1.9 or 2.4) into RecalculateMetrics, so it must be
      ' set before that call.
      _dpiScale = zoom

      Call RecalculateMetrics()


      EntryListPicture.Refresh()
      ListPanel.Refresh()
      TimelinePanel.Refresh()
      PictureBoxRec.Refresh()
      Label12.Refresh()

      ' The Static variable keeps its value between calls and starts at -1, so the first call
      ' always counts as a change. After that, UpdateLayoutSettings(0) runs only when the stored
      ' mode really changed and AutoSaveEnabled is False.
      Static _staticLayoutIndex As Integer = -1
      If _staticLayoutIndex <> AppState.ZoomLevel Then
        _staticLayoutIndex = AppState.ZoomLevel
        If AppState.AutoSaveEnabled = False Then
          Call UpdateLayoutSettings(0)
        End If
      End If

    End Sub

    ''' <summary>
    ''' Opening the drop-down triples the box's width and font size and lifts its top by three font
    ''' sizes. RestoreComboBox reverses each step by the same amounts, so the two handlers must stay
    ''' paired: width 120 becomes 360 and then 120 again.
    ''' </summary>
    Private Sub EnlargeComboBox(ByVal sender As Object, ByVal e As System.EventArgs) Handles SecondComboBox.DropDown
      SecondComboBox.Width = SecondComboBox.Width * 3
      SecondComboBox.Font = New Font(SecondComboBox.Font.Name, _comboFontSize * 3)
      SecondComboBox.Top = SecondComboBox.Top - _comboFontSize * 3

      _isComboEnlarged = True
    End Sub

    ''' <summary>
    ''' Restores relative to the current size, then moves focus to Label14 so the combo no longer
    ''' holds it.
    ''' </summary>
    Private Sub RestoreComboBox(ByVal sender As Object, ByVal e As System.EventArgs) Handles SecondComboBox.DropDownClosed
      SecondComboBox.Width = SecondComboBox.Width / 3
      SecondComboBox.Top = SecondComboBox.Top + _comboFontSize * 3
      SecondComboBox.Font = New Font(SecondComboBox.Font.Name, _comboFontSize)
      SecondComboBox.Refresh()
      MainTabPage.Refresh()
      _isComboEnlarged = False

      Label14.Focus()

    End Sub

    Private Sub MarkPointerDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles SecondComboBox.MouseDown
      IsMouseHeld = True
    End Sub

    Private Sub OnPointerReleaseIdle(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles SecondComboBox.MouseUp

    End Sub

    ''' <summary>
    ''' The mode is chosen by the visible item text, not by the index, and empty or unknown text
    ''' changes nothing. Each case enables only the panel it enlarges (all four for the even layout)
    ''' before calling ApplyLayout. The mode number must match the case: 1 is even, and 2 to 5
    ''' enlarge EntryListPicture, ListPanel, TimelinePanel and PictureBoxRec.
    ''' </summary>
    Private Sub OnZoomModeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SecondComboBox.SelectedIndexChanged
      Dim selected As String = SecondComboBox.Text

      ' Clears the IsMouseHeld flag that MarkPointerDown set once a selection arrives.
      IsMouseHeld = False
      Label14.Focus()

      Select Case selected
        Case ""
        Case "全部均等"
          PictureBoxRec.Enabled = True
          EntryListPicture.Enabled = True
          ListPanel.Enabled = True
          TimelinePanel.Enabled = True
          ApplyLayout(1)
          _dpiScale = 1

        Case "拡大EXE"
          PictureBoxRec.Enabled = False
          EntryListPicture.Enabled = False
          ListPanel.Enabled = False
          TimelinePanel.Enabled = False
          EntryListPicture.Enabled = True
          EntryListPicture.BringToFront()
          ApplyLayout(2)

        Case "拡大ﾌｧｲﾙ"
          PictureBoxRec.Enabled = False
          EntryListPicture.Enabled = False
          ListPanel.Enabled = False
          TimelinePanel.Enabled = False
          ListPanel.Enabled = True
          ListPanel.BringToFront()
          ApplyLayout(3)

        Case "拡大ｵﾌﾟｼｮﾝ"
          PictureBoxRec.Enabled = False
          EntryListPicture.Enabled = False
          ListPanel.Enabled = False
          TimelinePanel.Enabled = True
          TimelinePanel.BringToFront()
          ApplyLayout(4)

        Case "拡大時刻"
          EntryListPicture.Enabled = False
          ListPanel.Enabled = False
          TimelinePanel.Enabled = False
          PictureBoxRec.Enabled = True
          PictureBoxRec.BringToFront()
          ApplyLayout(5)

      End Select

    End Sub

    ''' <summary>
    ''' Focusing FirstTextBox sets ColumnSpacing to 4 and SecondTextBox's handler sets 3; both stamp
    ''' LastLoadTime.
    ''' </summary>
    Private Sub SelectModeFour2(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FirstTextBox.GotFocus
      AppState.ColumnSpacing = 4
      AppState.LastLoadTime = Now
    End Sub

    Private Sub ValidateNewEntryName(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FirstTextBox.TextChanged
      ' Reading Length throws when ScheduleRules is Nothing, and the Catch then exits. It also
      ' exits for zero or one rule, so the text colour and LastLoadTime stay unchanged in those
      ' cases.
      Try
        If AppState.ScheduleRules.Length <= 1 Then Exit Sub
      Catch ex As Exception
        Exit Sub
      End Try

      Dim found As Boolean = False
      Dim entryName As String = FirstTextBox.Text
      ' Only inactive rules are compared, by exact name. Setting index to 10000 ends the loop at
      ' the first match for any list of up to 10,001 rules, because the For bound was fixed on
      ' entry.
      For index As Integer = 0 To AppState.ScheduleRules.Length - 1
        If AppState.ScheduleRules(index).IsActive = False Then
          If AppState.ScheduleRules(index).Name = entryName Then
            found = True
            index = 10000
          End If
        End If
      Next

      ' The default colour means the text already names an inactive rule; blue means no inactive
      ' rule has that name.
      If found Then
        FirstTextBox.ForeColor = Control.DefaultForeColor
      Else
        FirstTextBox.ForeColor = Color.Blue
      End If

      AppState.LastLoadTime = Now
    End Sub

    Private Sub SelectModeThree2(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SecondTextBox.GotFocus
      AppState.ColumnSpacing = 3
      AppState.LastLoadTime = Now
    End Sub

    ''' <summary>
    ''' Same check as ValidateNewEntryName but against active rules only, so SecondTextBox turns
    ''' blue when its text matches no active rule name.
    ''' </summary>
    Private Sub ValidateExistingEntryName(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SecondTextBox.TextChanged

      Try
        If AppState.ScheduleRules.Length <= 1 Then Exit Sub
      Catch ex As Exception
        Exit Sub
      End Try

      Dim found As Boolean = False
      Dim entryName As String = SecondTextBox.Text
      For index As Integer = 0 To AppState.ScheduleRules.Length - 1
        If AppState.ScheduleRules(index).IsActive Then
          If AppState.ScheduleRules(index).Name = entryName Then
            found = True
            index = 10000
          End If
        End If
      Next

      If found Then
        SecondTextBox.ForeColor = Control.DefaultForeColor
      Else
        SecondTextBox.ForeColor = Color.Blue
      End If

      AppState.LastLoadTime = Now
    End Sub

    ''' <summary>
    ''' ThirdTextBox holds the name to find among active rules and SecondTextBox holds the new name.
    ''' If names repeat, only the first match in array order is renamed. RefreshEntries2 and
    ''' ResumePlayback run only after a rename, while both panels repaint either way.
    ''' </summary>
    Private Sub RenameActiveEntry(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RenameCurrentButton.Click
      Dim newName As String = SecondTextBox.Text
      Dim entryId As String = ThirdTextBox.Text
      Dim foundIndex As Integer = -1
      For index As Integer = 0 To AppState.ScheduleRules.Length - 1
        If AppState.ScheduleRules(index).IsActive Then
          If AppState.ScheduleRules(index).Name = entryId Then
            foundIndex = index
            index = 10000
          End If
        End If
      Next
      If foundIndex <> -1 Then
        AppState.ScheduleRules(foundIndex).Name = newName
        Call RefreshEntries2()
        Call ResumePlayback()
      End If

      TimelinePanel.Refresh()
      PictureBoxRec.Refresh()

    End Sub

    ''' <summary>
    ''' Mirror of RenameActiveEntry for inactive rules: FourthTextBox gives the name to find and
    ''' FirstTextBox gives the new name.
    ''' </summary>
    Private Sub RenameInactiveEntry(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RenameOtherButton.Click
      Dim newName As String = FirstTextBox.Text
      Dim entryId As String = FourthTextBox.Text
      Dim foundIndex As Integer = -1
      For index As Integer = 0 To AppState.ScheduleRules.Length - 1
        If AppState.ScheduleRules(index).IsActive = False Then
          If AppState.ScheduleRules(index).Name = entryId Then
            foundIndex = index
            index = 10000
          End If
        End If
      Next
      If foundIndex <> -1 Then
        AppState.ScheduleRules(foundIndex).Name = newName
        Call RefreshEntries2()
        Call ResumePlayback()
      End If

      TimelinePanel.Refresh()
      PictureBoxRec.Refresh()

    End Sub

    ''' <summary>
    ''' ExtraFirst and Day are used directly as the SelectedIndex of ComboBox3 and ComboBox2, so
    ''' month 5 is index 5 and month 0 means every month. A zero sum, as when both are unset, starts
    ''' from today's month and day.
    ''' </summary>
    Private Sub InitializeDateSelectors()
      If ExtraFirst + Day = 0 Then
        ExtraFirst = Now.Month
        Day = Now.Day
      End If
      ComboBox3.SelectedIndex = ExtraFirst
      ComboBox2.SelectedIndex = Day

      Call UpdateDateDisplay()
      Panel12.Enabled = False
    End Sub

    ''' <summary>
    ''' Ignored while AutoSaveEnabled is set or another handler is syncing. The combo assignments
    ''' below are not wrapped in _isSyncing, so when an index changes the month and day handlers
    ''' also run and call UpdateDateDisplay.
    ''' </summary>
    Private Sub OnDatePickerValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DateTimePicker1.ValueChanged

      If AppState.AutoSaveEnabled Then Exit Sub
      If _isSyncing Then Exit Sub

      Dim pickedDate As Date = DateTimePicker1.Value
      ExtraFirst = pickedDate.Month
      Day = pickedDate.Day
      ComboBox3.SelectedIndex = ExtraFirst
      ComboBox2.SelectedIndex = Day

      Call UpdateDateDisplay()

      ' The change time is stamped only when RepeatLimit is 13; the month, day and repeat handlers
      ' use the same test.
      If AppState.RepeatLimit = 13 Then _lastChangeTime = Now

    End Sub

    Private Sub OnMonthPointerDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ComboBox3.MouseDown
      IsMouseHeld = True
    End Sub

    ''' <summary>
    ''' Takes the month straight from the index. It skips while a combo is being set under
    ''' _isSyncing or while AutoSaveEnabled is set.
    ''' </summary>
    Private Sub OnMonthSelectionChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox3.SelectedIndexChanged
      If _isSyncing Then Exit Sub
      If AppState.AutoSaveEnabled Then Exit Sub
      IsMouseHeld = False

      ExtraFirst = ComboBox3.SelectedIndex
      Call UpdateDateDisplay()

      If AppState.RepeatLimit = 13 Then _lastChangeTime = Now
    End Sub

    Private Sub OnDayPointerDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ComboBox2.MouseDown
      IsMouseHeld = True
    End Sub

    ''' <summary>
    ''' Same as the month handler, but for the day index.
    ''' </summary>
    Private Sub OnDaySelectionChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox2.SelectedIndexChanged
      If _isSyncing Then Exit Sub
      If AppState.AutoSaveEnabled Then Exit Sub
      IsMouseHeld = False

      Day = ComboBox2.SelectedIndex
      Call UpdateDateDisplay()

      If AppState.RepeatLimit = 13 Then _lastChangeTime = Now
    End Sub

    ''' <summary>
    ''' Central recompute from ExtraFirst and Day. It corrects impossible dates, sets
    ''' DateTimePicker1, picks the matching repeat item in ComboBox1, writes the summary labels and
    ''' enables or disables the add and record buttons. _isRefreshing3 stays set throughout so its
    ''' writes to ComboBox1 do not trigger OnRepeatSelectionChanged.
    ''' </summary>
    Private Sub UpdateDateDisplay()
      '  指定日とかギャップタイプの値を確定する.

      _isRefreshing3 = True

      Dim displayText As String
      Dim targetMonth As Integer = ExtraFirst
      ' A zero Day becomes today's day, so from here on Day is never zero.
      If Day = 0 Then Day = Now.Day

      ' With no month, ComboBox1 is reset and the whole date block below is skipped, so only the
      ' labels and buttons are updated.
      If ExtraFirst = 0 Then
        targetMonth = Now.Month
        ComboBox1.SelectedIndex = 0
      End If

      '  指定日（次の更新日時）の計算
      If ExtraFirst <> 0 Then
        ' baseDate starts from 2016, a leap year, shifted by AppState.CachedIndex years; then
        ' month - 1 months and Day - 1 days are added. An impossible day rolls over: with
        ' CachedIndex 0, month 4 and Day 31 gives the 1st of month 5. Day then no longer matches,
        ' and the block below moves both combos and fields to 5/1.
        Dim baseDate As Date
        baseDate = CDate("2016/01/01")
        baseDate = DateAdd(DateInterval.Year, AppState.CachedIndex, baseDate)   ' 閏年対応
        baseDate = DateAdd(DateInterval.Month, targetMonth - 1, baseDate)
        baseDate = DateAdd(DateInterval.Day, Day - 1, baseDate)
        If Day <> baseDate.Day Then
          '  2/29 などが入っていた場合、3/1 にならないか？チェックしておく
          _isSyncing = True
          Dim previousMonthIndex As Integer = ComboBox3.SelectedIndex
          Dim previousDayIndex As Integer = ComboBox2.SelectedIndex
          ' _isSyncing stops the month and day handlers from recomputing while the combos are
          ' corrected.
          ComboBox3.SelectedIndex = baseDate.Month
          ComboBox2.SelectedIndex = baseDate.Day
          targetMonth = baseDate.Month
          ExtraFirst = baseDate.Month
          Day = baseDate.Day
          _isSyncing = False
        End If

        ' today and targetDate are shifted by the same CachedIndex years, so their gap is a plain
        ' day count. targetDate uses the current year with the chosen month and day.
        Dim today As Date
        today = CDate(Now.Year & "/" & Now.Month & "/" & Now.Day)
        today = DateAdd(DateInterval.Year, AppState.CachedIndex, today)

        Dim targetDate As Date = CDate(Now.Year & "/01/01")
        targetDate = DateAdd(DateInterval.Year, AppState.CachedIndex, targetDate)       ' 閏年修正対応
        targetDate = DateAdd(DateInterval.Month, targetMonth - 1, targetDate)   ' 閏年修正対応
        targetDate = DateAdd(DateInterval.Day, Day - 1, targetDate)

        ' A target already past rolls to next year, except when it falls in today's month. If
        ' today is the 20th of month 5, target 5/10 stays behind today and later gets repeat item
        ' 0, while target 3/10 moves a year ahead.
        If today > targetDate Then
          If today.Month <> targetDate.Month Then
            targetDate = DateAdd(DateInterval.Year, 1, targetDate)
          End If
        End If

        ' The two days differ when the target year lacks the chosen day: the 29th of month 2 in a
        ' non-leap year rolls to the 1st of month 3. In that case the picker gets baseDate
        ' instead.
        If Day = targetDate.Day Then
          DateTimePicker1.Value = targetDate
        Else
          DateTimePicker1.Value = baseDate
        End If

        If ExtraFirst <> 0 And Day <> 0 Then
          ' When the chosen day equals today's day but falls in the next calendar month, the
          ' repeat item is set by its text to one month later instead of counting days. Month 1
          ' counts as next after month 12.
          Dim isOneMonthLater As Boolean = False
          If ExtraFirst <> Now.Month And Day = Now.Day Then  '  ２月２９日問題の予防策
            Dim isNextMonth As Boolean = False
            If ExtraFirst = 1 And Now.Month = 12 Then isNextMonth = True
            If ExtraFirst - 1 = Now.Month Then isNextMonth = True
            If isNextMonth Then
              ComboBox1.Text = "１ヶ月後"
              isOneMonthLater = True
            End If
          End If

          If Not isOneMonthLater Then
            ' Otherwise the day gap picks the item. Gaps of 1 to 7 select items 1 to 7, and gaps
            ' of 10, 14, 21 and 28 are chosen by their text, so a target 14 days ahead shows two
            ' weeks later. Any other gap, including zero or negative, selects item 0.
            Dim dayCount As Long = DateDiff(DateInterval.Day, today, targetDate)
            Select Case dayCount
              Case 1 To 28
                Select Case dayCount
                  Case 1
                    ComboBox1.SelectedIndex = 1
                  Case 2
                    ComboBox1.SelectedIndex = 2
                  Case 3
                    ComboBox1.SelectedIndex = 3
                  Case 4
                    ComboBox1.SelectedIndex = 4
                  Case 5
                    ComboBox1.SelectedIndex = 5
                  Case 6
                    ComboBox1.SelectedIndex = 6
                  Case 7
                    ComboBox1.SelectedIndex = 7
                  Case 10
                    ComboBox1.Text = "１０日後"
                  Case 14
                    ComboBox1.Text = "２週間後"
                  Case 21
                    ComboBox1.Text = "３週間後"
                  Case 28
                    ComboBox1.Text = "４週間後"
                  Case Else
                    ComboBox1.SelectedIndex = 0
                End Select
              Case Else
                ComboBox1.SelectedIndex = 0
            End Select
          End If
        End If
        ComboBox1.Refresh()
      End If

      ' ExtraFirst 3 with Day 5 gives the label ３月 ５日 in full-width digits; month 0 reads 毎月.
      If ExtraFirst = 0 Then
        displayText = "毎月"
      Else
        displayText = StrConv(ExtraFirst, VbStrConv.Wide) & "月"
      End If
      displayText &= " "
      If Day <> 0 Then
        displayText &= StrConv(Day, VbStrConv.Wide) & "日"
      End If
      Label18.Text = displayText

      Label17.Text = Now.Month & "月" & Now.Day & "日から"

      Dim recordExists As Boolean
      recordExists = FindExistingRecord("PictureBoxRec_MouseUp")
      If recordExists = True Then
        RecordButton.Enabled = False
      Else
        RecordButton.Enabled = True
      End If

      ' The duplicate check runs after the record check, so a duplicate disables RecordButton even
      ' when no existing record was found.
      Dim isDuplicate As Boolean
      isDuplicate = IsDuplicateEntry()
      If isDuplicate = True Then
        AddButton.Enabled = False
        RecordButton.Enabled = False
      Else
        AddButton.Enabled = True
      End If

      Call RefreshDisplay()

      _isRefreshing3 = False

    End Sub

    Private Sub OnRepeatPointerDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ComboBox1.MouseDown
      IsMouseHeld = True
    End Sub

    ''' <summary>
    ''' Turns the repeat item back into a date and skips while UpdateDateDisplay itself is writing
    ''' ComboBox1. ＊ adds nothing, which gives today. The labelled items add 10, 14, 21 or 28 days
    ''' or one month, and any other item adds its index in days, the same mapping UpdateDateDisplay
    ''' uses for items 1 to 7.
    ''' </summary>
    Private Sub OnRepeatSelectionChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged
      If AppState.AutoSaveEnabled Then Exit Sub
      If _isRefreshing3 Then Exit Sub
      IsMouseHeld = False

      '  テキストから数字に変更
      Dim selectedText As String = ComboBox1.Text
      Dim dayOffset As Integer = 0
      Dim monthOffset As Integer = 0

      Select Case selectedText
        Case "＊"
        Case "１０日後"
          dayOffset = 10
        Case "２週間後"
          dayOffset = 14
        Case "３週間後"
          dayOffset = 21
        Case "４週間後"
          dayOffset = 28
        Case "１ヶ月後"
          monthOffset = 1
        Case Else
          dayOffset = ComboBox1.SelectedIndex
      End Select
      ' Counted from today shifted by CachedIndex years. With CachedIndex 0, today the 25th of
      ' month 1 plus two weeks gives month 2, day 8.
      Dim targetDate As Date
      targetDate = CDate(Now.Year & "/" & Now.Month & "/" & Now.Day)
      targetDate = DateAdd(DateInterval.Year, AppState.CachedIndex, targetDate)
      targetDate = DateAdd(DateInterval.Month, monthOffset, targetDate)
      targetDate = DateAdd(DateInterval.Day, dayOffset, targetDate)

      ExtraFirst = targetDate.Month
      Day = targetDate.Day

      ' _isSyncing makes the month and day handlers skip as these indexes change, so
      ' UpdateDateDisplay does the recompute here.
      _isSyncing = True
      ComboBox3.SelectedIndex = ExtraFirst
      ComboBox2.SelectedIndex = Day
      Call UpdateDateDisplay()

      If AppState.RepeatLimit = 13 Then _lastChangeTime = Now
      _isSyncing = False

    End Sub

    ''' <summary>
    ''' Clicking Label17 resets the target to today's month and day after a Yes answer; nothing is
    ''' asked when it is already today.
    ''' </summary>
    Private Sub OnResetToTodayClicked(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label17.Click

      If ExtraFirst = Now.Month And Day = Now.Day Then
        Exit Sub
      End If

      If AppState.ShowMessage("指定日_日付を今日の日付にしますか", MsgBoxStyle.YesNo) = MsgBoxResult.No Then
        Exit Sub
      End If

      '  指定日を今日にする
      Dim today As Date = Now

      ExtraFirst = Now.Month
      Day = Now.Day

      ' The combos are set under _isSyncing so their handlers do nothing, and the flag is cleared
      ' before the single UpdateDateDisplay call.
      _isSyncing = True
      ComboBox3.SelectedIndex = ExtraFirst
      ComboBox2.SelectedIndex = Day
      _isSyncing = False
      Call UpdateDateDisplay()

    End Sub

    Private Sub OnOverlayToggled(ByVal sender As Object, ByVal e As System.EventArgs) Handles HoverCheckBox.CheckedChanged
      _pendingSave = HoverCheckBox.Checked
      TimelinePanel.Refresh()
      PictureBoxRec.Refresh()

    End Sub

    ''' <summary>
    ''' Flipping CheckBox6 here raises that box's own CheckedChanged as if it had been clicked.
    ''' </summary>
    Private Sub ToggleDetailCheckBox(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DetailLabel.Click
      CheckBox6.Checked = Not (CheckBox6.Checked)
    End Sub

    ''' <summary>
    ''' ExtendedHours is stored before RefreshDisplay and the repaint run. The label then writes the
    ''' five hours after midnight either as 24:00～29:00 or as 00:00～05:00.
    ''' </summary>
    Private Sub OnDaylightSettingChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox7.CheckedChanged
      AppState.ExtendedHours = CheckBox7.Checked
      Call RefreshDisplay()
      PictureBoxRec.Refresh()
      If AppState.ExtendedHours Then
        TwentyFourthStatusLabel.Text = "24:00～29:00"
      Else
        TwentyFourthStatusLabel.Text = "00:00～05:00"
      End If
    End Sub

    ''' <summary>
    ''' Stores the box's state in AppState.IsResizable and beeps only while IsActive is true.
    ''' </summary>
    Private Sub OnSoundSettingChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EnableOptionCheckBox.CheckedChanged
      AppState.IsResizable = EnableOptionCheckBox.Checked
      If IsActive Then My.Computer.Audio.PlaySystemSound(System.Media.SystemSounds.Beep)
    End Sub



#Region "  保存プリセットとの連携"

    ''' <summary>
    ''' RefreshPresetList runs before BuildUniqueSaveName, which checks names against
    ''' SelectionComboBox's items as they stand at that moment. A non-empty OriginalName is then
    ''' selected before ShowUsageSummary runs.
    ''' </summary>
    Private Sub LoadSavedPresets()

      '  フォームロード時の初期化
      RefreshPresetList()

      NameTextBox.Text = BuildUniqueSaveName()

      If OriginalName <> "" Then
        SelectionComboBox.SelectedItem = OriginalName
      End If

      ShowUsageSummary()

    End Sub

    ''' <summary>
    ''' Names take the form yyyy_MM_dd保存N. N starts at 1 and rises until no SelectionComboBox item
    ''' equals the name, so if 保存1 and 保存2 already exist for today the result ends in 保存3. The name
    ''' is also written to NameTextBox.
    ''' </summary>
    Private Function BuildUniqueSaveName() As String

      '  新規チェック名を作る
      '  同名チェックは出来ない
      Dim isDuplicate As Boolean
      Dim counter As Integer = 1
      Dim saveName As String
      Do
        isDuplicate = False
        Dim datePrefix As String
        ' Strings.Right on a zero-prefixed string pads the value, so month 5 becomes 05 and the
        ' year keeps its last four digits.
        datePrefix = Strings.Right("0000" & Now.Year, 4) & "_"
        datePrefix &= Strings.Right("0000" & Now.Month, 2) & "_"
        datePrefix &= Strings.Right("0000" & Now.Day, 2)
        saveName = datePrefix & "保存" & counter
        For index As Integer = 0 To SelectionComboBox.Items.Count - 1
          If saveName = SelectionComboBox.Items(index) Then
            isDuplicate = True
          End If
        Next
        If isDuplicate = False Then Exit Do
        counter += 1
      Loop
      NameTextBox.Text = saveName

      Return saveName

    End Function

#End Region


End Class

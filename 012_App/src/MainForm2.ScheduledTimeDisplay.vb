' Applies a schedule time typed into the three spin boxes and loads the selected schedule entry
' into the form's editors. ApplyScheduledTime reads hour, minute and second from the spin boxes
' and clamps them according to the schedule mode in AppState.OpenCount. It stores the result in
' AppState.LastOpenedTime and writes it back to the spin boxes. LoadCurrentItem and
' HandleItemChanged both copy fields of AppState.SelectedEntries at AppState.SelectedRow into
' AppState and into the text boxes, combo box, check box and picture boxes. HandleItemChanged
' first picks that row from the mouse position, then resets playback counters and runs
' AnimateToPosition, which scrolls AppState.ScaleFactor to the entry's menu item. The entry fields
' are used as indexes into MenuItems, AlternateMenuItems and ScheduleRules, so they must be in
' range.
Imports System.IO
Imports System.Threading

Partial Public Class MainForm2
    Inherits Form

    '終了時刻をドラッグした時の位置

    '表示開始地点

    '予定表示のために保持しておく値
    '予定時刻表示中かどうか

    'タスクバーを移動中かどうか

    '予定時刻とその予定を表示する
    Private Sub ApplyScheduledTime()

        ' _startHour, _startMinute and _startSecond are overwritten from the spin boxes on every
        ' call, even on a call that leaves at the reentry guard below.
        _startHour = Convert.ToInt32(NumericUpDown2.Value)
        _startMinute = Convert.ToInt32(NumericUpDown1.Value)
        _startSecond = Convert.ToInt32(NumericUpDown3.Value)

        ' Working copy of the entered time; the mode branches clamp these, and they become the
        ' stored time at the end.
        Dim oldHour As Integer
        Dim oldMinute As Integer
        Dim oldSecond As Integer

        '現在時刻を取得する
        Dim dt As DateTime = Now

        'ナビゲート
        Dim dkNow As DateTime
        'ナビゲート 年表示
        Dim dkYearNow As DateTime

        '年を比較するため日付を設定
        dkYearNow = CDate((Now.Year) & "/" & (Now.Month) & "/" & (Now.Day))

        'ナビゲート
        '現在日時と起動日時との年差
        AppState.CachedIndex = CInt(DateDiff(DateInterval.Year, dkYearNow, dt))

        '複数対策
        Static _initialized2 As Boolean = False
        ' The static flag survives across calls and is cleared only at the end, so a nested call
        ' made while this method is still running returns here; if an exception escapes before the
        ' end, the flag stays True and later calls also return here.
        If _initialized2 = True Then Exit Sub
        _initialized2 = True

        ' Today's date with the entered time; CDate parses with the current culture and throws
        ' InvalidCastException when a part is out of range, such as minute 60. A parsed year under
        ' 2000 is shifted by CachedIndex years.
        dkNow = CDate((Now.Year) & "/" & (Now.Month) & "/" & (Now.Day) & " " & _startHour & ":" & _startMinute & ":" & _startSecond)
        If dkNow.Year < 2000 Then
            '現在日付年と起動日時との差分計算
            dkNow = DateAdd(DateInterval.Year, AppState.CachedIndex, (dkNow))
        End If
        ' Keep the entered values before the _start fields take dkNow's parsed parts.
        oldHour = _startHour
        oldMinute = _startMinute
        oldSecond = _startSecond

        _startHour = dkNow.Hour
        _startMinute = dkNow.Minute
        _startSecond = dkNow.Second

        ' These statics start at -1, so on the first call they count as nonzero in the OpenCount =
        ' 1 tests below; after that they hold the previous call's result.
        Static _savedHour As Integer = -1
        Static _savedMinute As Integer = -1
        Static _savedSecond As Integer = -1

        'ナビ ただしく0:00で表示させるために
        If AppState.OpenCount = 0 Then
            ' In mode 0 a time under one minute is treated as 0:00:00, e.g. 0:00:45 becomes
            ' 0:00:00 and then takes the next branch.
            If oldHour = 0 And oldMinute = 0 And oldSecond <> 0 Then
                oldSecond = 0
            End If
        End If

        ' Branches are tried in order and only the first match runs. Mode 0 with 0:00:00 becomes
        ' 0:01:00 on today's date.
        If AppState.OpenCount = 0 And oldHour = 0 And oldMinute = 0 And oldSecond = 0 Then
            Dim aString As String = CStr(dkNow.Year) & "/" & CStr(dkNow.Month) & "/" & CStr(dkNow.Day)
            Dim bString As String = aString & " 00:01:00"
            AppState.LastOpenedTime = CDate(bString)
            oldMinute = 1
            'ナビゲート
            If AppState.LastOpenedTime.Year < 2000 Then
                AppState.LastOpenedTime = DateAdd(DateInterval.Year, AppState.CachedIndex, (AppState.LastOpenedTime))
            End If

        ElseIf AppState.OpenCount = 1 And oldMinute <> 0 And _savedSecond <> 0 Then
            '分前　＞　新たに開いた予定日時　
            '新たに開いた予定日時　＞　分前　なら反応しない
            oldSecond = 0
            '分前　＜　最新時刻の秒
            If oldMinute = 59 Then
                ' Minute 59 wraps to 0 with the hour unchanged, e.g. 0:59:30 in mode 1 gives
                ' 0:00:00.
                oldMinute = 0
            End If
            ' Rebuilt on today's date with the hour kept and seconds dropped, e.g. 3:59:10 becomes
            ' 3:00:00.
            AppState.LastOpenedTime = CDate(Now.Year & "/" & Now.Month & "/" & Now.Day & " " & oldHour & ":" & oldMinute & ":" & oldSecond)

            'ナビゲート
            If AppState.LastOpenedTime.Year < 2000 Then
                AppState.LastOpenedTime = DateAdd(DateInterval.Year, AppState.CachedIndex, (AppState.LastOpenedTime))
            End If

        ElseIf AppState.OpenCount = 1 And oldSecond <> 0 And _savedMinute <> 0 Then
            ' Reached in mode 1 only when the branch above did not match, e.g. when the previous
            ' stored second was 0. The minute is cleared and the second kept, so 1:30:40 becomes
            ' 1:00:40.
            oldMinute = 0
            AppState.LastOpenedTime = CDate(Now.Year & "/" & Now.Month & "/" & Now.Day & " " & oldHour & ":" & oldMinute & ":" & oldSecond)

            'ナビゲート
            If AppState.LastOpenedTime.Year < 2000 Then
                AppState.LastOpenedTime = DateAdd(DateInterval.Year, AppState.CachedIndex, (AppState.LastOpenedTime))
            End If

        ElseIf AppState.OpenCount = 1 And (oldHour > 0 Or oldMinute >= 5) Then
            '分　毎
            Dim aString As String = CStr(dkNow.Year) & "/" & CStr(dkNow.Month) & "/" & CStr(dkNow.Day)
            ' Mode 1 with an hour above 0 or a minute of 5 or more is replaced by a fixed 0:05:00,
            ' e.g. 1:30:20 gives 0:05:00.
            Dim bString As String = aString & " 00:05:00"
            AppState.LastOpenedTime = CDate(bString)
            oldHour = 0
            oldMinute = 5
            oldSecond = 0

            'ナビチ
            If AppState.LastOpenedTime.Year < 2000 Then
                AppState.LastOpenedTime = DateAdd(DateInterval.Year, AppState.CachedIndex, (AppState.LastOpenedTime))
            End If

        ElseIf AppState.OpenCount = 11 Then
            ''''ナビ ただしく表示するために
            If oldHour <> 0 Then
                ' Mode 11 forces hour 0 and caps the minute at 10 while the second stays, e.g.
                ' 2:45:30 gives 0:10:30 and 0:07:15 stays 0:07:15.
                oldHour = 0
            End If
            If oldMinute >= 10 Then
                oldMinute = 10
            End If
            Dim aString As String = CStr(dkNow.Year) & "/" & CStr(dkNow.Month) & "/" & CStr(dkNow.Day)
            Dim bString As String = aString & " " & oldHour & ":" & oldMinute & ":" & oldSecond
            AppState.LastOpenedTime = CDate(bString)

            'ナビゲート
            If AppState.LastOpenedTime.Year < 2000 Then
                AppState.LastOpenedTime = DateAdd(DateInterval.Year, AppState.CachedIndex, (AppState.LastOpenedTime))
            End If

        ElseIf AppState.OpenCount = 13 Then
            If oldHour = 0 And oldMinute = 0 And oldSecond <> 0 Then
                oldSecond = 0
            End If

            ' lastMinute comes from the LastOpenedTime left by an earlier call or entry load, so
            ' the result depends on that history.
            Dim lastHour As Integer = AppState.LastOpenedTime.Hour
            Dim lastMinute As Integer = AppState.LastOpenedTime.Minute
            oldSecond = 0

            ''「毎年指定」曜日開始
            If oldHour >= 3 And lastMinute <> 0 Then
                ' In mode 13, hours of 3 or more are cut to 2, and the block below then forces any
                ' hour of 2 or more to exactly 2:00:00; e.g. 4:20:10 gives 2:00:00 whatever
                ' lastMinute is.
                oldMinute = 0
                oldHour = 2
            ElseIf oldHour >= 3 And lastMinute = 0 And oldMinute <> 0 Then
                oldHour = 2
            ElseIf oldHour >= 3 Then
                oldHour = 2
                oldMinute = 0
                oldSecond = 0
            End If

            If oldHour >= 2 Then
                oldHour = 2
                oldMinute = 0
                oldSecond = 0
            End If

            ' A time under 0:05 with hour 0 is raised to 0:05:00, e.g. 0:03:15. Mode 13 therefore
            ' yields either 2:00:00 or a time from 0:05:00 to 1:59:00 with seconds 0.
            If oldHour = 0 And oldMinute <= 4 Then
                oldMinute = 5
                oldSecond = 0
            End If
            ''「毎年指定」曜日終了

            If oldHour = 0 And oldMinute = 0 And oldSecond = 0 Then

                Dim aString As String = CStr(dkNow.Year) & "/" & CStr(dkNow.Month) & "/" & CStr(dkNow.Day)
                Dim bString As String = aString & " 00:05:00"

                AppState.LastOpenedTime = CDate(bString)
                oldMinute = 5
                'ナビゲート
                If AppState.LastOpenedTime.Year < 2000 Then
                    AppState.LastOpenedTime = DateAdd(DateInterval.Year, AppState.CachedIndex, (AppState.LastOpenedTime))
                End If

            End If

        ElseIf AppState.OpenCount = 0 Then
            'ナビゲート 0:00から起動していた場合、以降の時間を全て0:00にしないための設定
            Dim lastHour As Integer = AppState.LastOpenedTime.Hour
            ' Mode 0 with a nonzero time drops the seconds. With hour 3 or more, the minute is
            ' cleared when lastMinute is nonzero; otherwise a nonzero minute moves the hour to 2.
            ' E.g. 5:30:20 gives 5:00:00 or 2:30:00.
            Dim lastMinute As Integer = AppState.LastOpenedTime.Minute
            oldSecond = 0

            If oldHour >= 3 And lastMinute <> 0 Then
                oldMinute = 0
            ElseIf oldHour >= 3 And lastMinute = 0 And oldMinute <> 0 Then
                oldHour = 2
            End If

            AppState.LastOpenedTime = CDate(Now.Year & "/" & Now.Month & "/" & Now.Day & " " & oldHour & ":" & oldMinute & ":" & oldSecond)

            'ナビゲート
            If AppState.LastOpenedTime.Year < 2000 Then
                AppState.LastOpenedTime = DateAdd(DateInterval.Year, AppState.CachedIndex, (AppState.LastOpenedTime))
            End If

            _startHour = AppState.LastOpenedTime.Hour
            _startMinute = AppState.LastOpenedTime.Minute
            _startSecond = AppState.LastOpenedTime.Second

        End If

        ' Whatever the branches stored, LastOpenedTime is finally built from the clamped parts
        ' alone. CDate of a time-only string puts that time on the date VB uses for a date-less
        ' value, so only its time of day carries forward.
        Dim aString1 As String = CStr(oldHour) & ":" & CStr(oldMinute) & ":" & CStr(oldSecond)
        AppState.LastOpenedTime = CDate(aString1)
        'ナビゲート
        _startHour = AppState.LastOpenedTime.Hour
        _startMinute = AppState.LastOpenedTime.Minute
        _startSecond = AppState.LastOpenedTime.Second
        ' Remembered for the OpenCount = 1 tests on the next call.
        _savedHour = oldHour
        _savedMinute = oldMinute
        _savedSecond = oldSecond

        ' UpdateButtonStates and RefreshDisplay run before the spin boxes receive the clamped
        ' values.
        UpdateButtonStates(2)

        Call RefreshDisplay()

        '現在の時間を表示する
        NumericUpDown2.Value = CDec(_startHour)
        ' The spin boxes show the clamped time. Setting Value throws ArgumentOutOfRangeException
        ' if it is outside a box's Minimum and Maximum.
        NumericUpDown1.Value = CDec(_startMinute)
        NumericUpDown3.Value = CDec(_startSecond)
        NumericUpDown2.Refresh()
        NumericUpDown1.Refresh()
        NumericUpDown3.Refresh()

        ' Clearing the guard last lets the next call run in full.
        _initialized2 = False

    End Sub

    '時刻とタイトルの表示
    Public Sub LoadCurrentItem()
        'ナビ
        Dim dt As DateTime = Now
        ' Recomputes CachedIndex the same way as ApplyScheduledTime, for the Year < 2000 shift
        ' below.
        Dim dkYearNow As DateTime
        dkYearNow = CDate((Now.Year) & "/" & (Now.Month) & "/" & (Now.Day))
        AppState.CachedIndex = CInt(DateDiff(DateInterval.Year, dkYearNow, dt))

        'ウィンドウ選択の更新
        Dim entryIndex As Integer
        ' SelectedRow must be a valid index into SelectedEntries. Each field copied below is later
        ' used as an index into another table.
        entryIndex = AppState.SelectedRow
        AppState.PendingTitle = AppState.SelectedEntries(entryIndex).IconFilePath
        AppState.PendingMessage = AppState.SelectedEntries(entryIndex).Category
        AppState.ClickCount = AppState.SelectedEntries(entryIndex).Width
        AppState.DragStartX = AppState.SelectedEntries(entryIndex).Height
        AppState.ReadyCount = AppState.SelectedEntries(entryIndex).PositionX
        AppState.ReadCount = AppState.SelectedEntries(entryIndex).PositionY

        ' AlphaLevel holds the schedule mode. It indexes ScheduleModeNames and becomes the combo
        ' box selection, so it must be a valid item index.
        AppState.OpenCount = AppState.SelectedEntries(entryIndex).AlphaLevel
        Dim aString As String = AppState.ScheduleModeNames(AppState.OpenCount)
        ComboBox4.SelectedIndex = AppState.OpenCount

        '時刻表示
        AppState.IsHookInstalled = AppState.SelectedEntries(entryIndex).IsPinned
        ' The check box mirrors the entry's IsPinned flag.
        If AppState.IsHookInstalled = False Then
            CheckBox6.Checked = False
        Else
            CheckBox6.Checked = True
        End If
        Label32.Refresh()

        Dim Hour As Integer
        Dim Minute As Integer
        Dim Second As Integer

        ' The entry keeps its time as hour in UsageCount, minute in Rank and second in SortIndex,
        ' e.g. 0, 5, 0 builds today at 0:05:00.
        Hour = AppState.SelectedEntries(entryIndex).UsageCount
        Minute = AppState.SelectedEntries(entryIndex).Rank
        Second = AppState.SelectedEntries(entryIndex).SortIndex

        Dim aString1 As String = CStr(Now.Year) & "/" & CStr(Now.Month) & "/" & CStr(Now.Day)
        Dim bString1 As String = aString1 & " " & Hour & ":" & Minute & ":" & Second
        AppState.LastOpenedTime = CDate(bString1)

        'ナビゲート
        If AppState.LastOpenedTime.Year < 2000 Then
            AppState.LastOpenedTime = DateAdd(DateInterval.Year, AppState.CachedIndex, (AppState.LastOpenedTime))
        End If
        SetTime(AppState.LastOpenedTime)

        ' Both flags are True only while the two editor boxes are filled from the entry, and are
        ' reset right after.
        _isSettingEditorText = True
        _isSettingAltText = True
        ThirdTextBox.Text = AppState.PendingTitle
        FourthTextBox.Text = AppState.PendingMessage

        _isSettingEditorText = False
        _isSettingAltText = False


        ' PositionX and PositionY pick the two schedule rules shown in SecondTextBox and
        ' FirstTextBox, and again in the detail boxes below.
        Dim aString2 As String = AppState.ScheduleRules(AppState.ReadyCount).Name
        Dim aString3 As String = AppState.ScheduleRules(AppState.ReadCount).Name

        SecondTextBox.Text = aString2
        FirstTextBox.Text = aString3

        Dim aString4 As String = AppState.MenuItems(AppState.ClickCount).Title
        FirstDetailTextBox.Text = aString4
        ewp.Refresh()

        ' Clone gives the picture box its own copy of the menu item's bitmap.
        PictureBox2.Image = CType(AppState.MenuItems(AppState.ClickCount).NormalBitmap.Clone, Image)

        Dim aString5 As String
        aString5 = AppState.AlternateMenuItems(AppState.DragStartX).Title
        SecondDetailTextBox.Text = aString5
        ewr.Refresh()
        PictureBox1.Image = CType(AppState.AlternateMenuItems(AppState.DragStartX).NormalBitmap.Clone, Image)

        '呼び出しウィンドウのタイトル表示
        Dim aString6 As String
        aString6 = AppState.ScheduleRules(AppState.ReadyCount).Name
        ThirdDetailTextBox.Text = aString6

        Dim aString7 As String
        aString7 = AppState.ScheduleRules(AppState.ReadCount).Name
        FourthDetailTextBox.Text = aString7

        ' DisplayItem runs after every control has the new entry's values. The refreshes that
        ' follow repaint at once instead of waiting for the next paint message.
        DisplayItem(entryIndex)

        FirstDetailTextBox.Refresh()
        SecondDetailTextBox.Refresh()
        ThirdDetailTextBox.Refresh()
        FourthDetailTextBox.Refresh()
        PictureBox2.Refresh()
        PictureBox1.Refresh()
        ThirdDetailTextBox.Refresh()
        FourthDetailTextBox.Refresh()

    End Sub

    ''' <summary>
    ''' Selects the entry under the mouse, loads it into the form, animates the lists to it and sets
    ''' which buttons are enabled.
    ''' </summary>
    Private Sub HandleItemChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Dim menuIndex As Integer
        Dim altMenuIndex As Integer
        Dim readyIndex As Integer
        Dim readIndex As Integer
        Dim checkValue As Object

        Try
            ' Probe reads of the current entry and the table items it refers to. Any exception,
            ' such as an index outside a table, ends the handler before anything changes.
            menuIndex = AppState.SelectedEntries(AppState.SelectedRow).Width
            altMenuIndex = AppState.SelectedEntries(AppState.SelectedRow).Height
            readyIndex = AppState.SelectedEntries(AppState.SelectedRow).PositionX
            readIndex = AppState.SelectedEntries(AppState.SelectedRow).PositionY

            checkValue = AppState.MenuItems(menuIndex).Path
            checkValue = AppState.AlternateMenuItems(altMenuIndex).Path
            checkValue = AppState.ScheduleRules(readyIndex).Name
            checkValue = AppState.ScheduleRules(readIndex).Name
        Catch aException As Exception
            Exit Sub
        End Try

        ' A nonzero HoverIndex ends the handler; it is set back to 0 further down once an entry is
        ' loaded.
        If AppState.HoverIndex <> 0 Then
            Exit Sub
        End If

        AppState.TimerInstance.dwr()

        Dim aInt As Integer

        ' Thread.Sleep(0) only gives up the rest of the thread's time slice; it does not wait.
        aInt = 0
        Thread.Sleep(aInt)

        Dim rowIndex As Integer
        Dim entryIndex As Integer
        ' The row under the mouse is (SelectedColumn + _mouseDownY) / GridSize rounded down, e.g.
        ' 40 + 85 with GridSize 25 gives row 5. It is clamped to 0 through Length - 1 of
        ' SelectedEntries and moved one row up when _isPrevious is set.
        rowIndex = CInt(Int(((AppState.SelectedColumn + _mouseDownY) / AppState.GridSize)))
        If rowIndex < 0 Then rowIndex = 0
        If rowIndex > AppState.SelectedEntries.Length - 1 Then rowIndex = AppState.SelectedEntries.Length - 1
        If _isPrevious = True Then
            rowIndex = rowIndex - 1
            If rowIndex < 0 Then rowIndex = 0
        End If

        ' WindowBoundsList maps the display row to an entry index; only the upper bound is
        ' checked.
        entryIndex = AppState.WindowBoundsList(rowIndex).HeightValue
        If entryIndex > AppState.SelectedEntries.Length - 1 Then entryIndex = AppState.SelectedEntries.Length - 1
        AppState.SelectedRow = entryIndex

        Dim aString As String

        ' ''呼び出しファイルのインデックス表示
        AppState.PendingTitle = AppState.SelectedEntries(entryIndex).IconFilePath
        AppState.PendingMessage = AppState.SelectedEntries(entryIndex).Category

        ' ''インデックスのファイル名等表示
        AppState.ClickCount = AppState.SelectedEntries(entryIndex).Width
        AppState.DragStartX = AppState.SelectedEntries(entryIndex).Height
        '呼び出し先と呼び出し元のウィンドウ表示
        AppState.ReadyCount = AppState.SelectedEntries(entryIndex).PositionX
        AppState.ReadCount = AppState.SelectedEntries(entryIndex).PositionY

        '表示方法・方式
        AppState.OpenCount = AppState.SelectedEntries(entryIndex).AlphaLevel
        ' Only mode 12 also loads Position and RunDuration into ExtraFirst and Day; every other
        ' mode sets them to 0.
        If AppState.OpenCount = 12 Then
            ExtraFirst = AppState.SelectedEntries(entryIndex).Position
            Day = AppState.SelectedEntries(entryIndex).RunDuration
        Else
            ExtraFirst = 0
            Day = 0
        End If

        aString = AppState.ScheduleModeNames(AppState.OpenCount)
        ' ''ナビ 別のタスクバーの選択設定を保存する
        ComboBox4.SelectedIndex = AppState.OpenCount
        Call UpdateControlStates()
        'アイテム
        AppState.IsHookInstalled = AppState.SelectedEntries(entryIndex).IsPinned
        If AppState.IsHookInstalled = False Then
            CheckBox6.Checked = False
        Else
            CheckBox6.Checked = True
        End If
        Label32.Refresh()
        '時刻
        Dim Hour As Integer
        Dim Minute As Integer
        Dim Second As Integer

        Hour = AppState.SelectedEntries(entryIndex).UsageCount
        Minute = AppState.SelectedEntries(entryIndex).Rank
        Second = AppState.SelectedEntries(entryIndex).SortIndex

        Dim aString1 As String = CStr(Now.Year) & "/" & CStr(Now.Month) & "/" & CStr(Now.Day)
        Dim bstring1 As String = aString1 & " " & Hour & ":" & Minute & ":" & Second
        AppState.LastOpenedTime = CDate(bstring1)
        'ナビ
        If AppState.LastOpenedTime.Year < 2000 Then
            AppState.LastOpenedTime = DateAdd(DateInterval.Year, AppState.CachedIndex, (AppState.LastOpenedTime))
        End If
        SetTime(AppState.LastOpenedTime)

        _isSettingEditorText = True
        _isSettingAltText = True
        ThirdTextBox.Text = AppState.PendingTitle
        FourthTextBox.Text = AppState.PendingMessage

        _isSettingEditorText = False
        _isSettingAltText = False


        Dim aString2 As String = AppState.ScheduleRules(AppState.ReadyCount).Name
        Dim aString3 As String = AppState.ScheduleRules(AppState.ReadCount).Name

        SecondTextBox.Text = aString2
        FirstTextBox.Text = aString3

        ' '' スライド番号変数
        AppState.Offset = 0

        ' '' 手動待機時間を初期化する
        AppState.DropIndex = 0
        ' ''スライドショー中のタスクバー移動のために
        AppState.doc = 0

        ' '' アルゴリズム・スリープ
        AppState.HoverIndex = 0

        Thread.Sleep(aInt)

        'ナビ
        AnimateToPosition()
        Thread.Sleep(aInt)

        'ナビ
        AnimateScrollOffset()
        Thread.Sleep(aInt)


        Dim aBln As Boolean = False
        Dim titleText As String
        titleText = AppState.SelectedEntries(entryIndex).IconFilePath
        Dim messageText As String
        messageText = AppState.SelectedEntries(entryIndex).Category

        ' Chooses the text ScrollToOption scrolls to. When _modeCode is 5, the title is used with
        ' True. Otherwise the message is used if it is neither empty nor なし, then the title under
        ' the same test, and the message as a last resort.
        If _modeCode = 5 Then '上方向
            Dim scrollText1 As String
            scrollText1 = AppState.SelectedEntries(entryIndex).IconFilePath
            ScrollToOption(scrollText1, True)
        ElseIf _modeCode = 5 Then
            Dim scrollText2 As String
            scrollText2 = AppState.SelectedEntries(entryIndex).Category
            ScrollToOption(scrollText2, False)

        ElseIf messageText <> "" And messageText <> "なし" Then
            Dim scrollText4 As String
            scrollText4 = AppState.SelectedEntries(entryIndex).Category
            ScrollToOption(scrollText4, False)
        ElseIf titleText <> "" And titleText <> "なし" Then
            Dim scrollText3 As String
            scrollText3 = AppState.SelectedEntries(entryIndex).IconFilePath
            ScrollToOption(scrollText3, True)
        Else

            Dim scrollText5 As String
            scrollText5 = AppState.SelectedEntries(entryIndex).Category
            ScrollToOption(scrollText5, False)

        End If

        Thread.Sleep(aInt)
        'ウィンドウ選択の更新

        ' '' スライド番号変数
        AppState.Offset = 0

        ' '' 手動待機時間を初期化する
        AppState.DropIndex = 0
        ' '' スライドショー中のタスクバー移動のために
        AppState.doc = 0

        ' '' アルゴリズム・スリープ
        AppState.HoverIndex = 0

        Dim aBoo As Boolean
        ' exz is enabled only when FindExistingRecord reports nothing for this key.
        ' IsDuplicateEntry then disables both ewu and exz.
        aBoo = CBool(FindExistingRecord("PictureBoxRec_MouseUp"))
        If aBoo = True Then
            exz.Enabled = False
        Else
            exz.Enabled = True

        End If

        Dim aBoo2 As Boolean
        aBoo2 = IsDuplicateEntry()
        If aBoo2 = True Then
            ewu.Enabled = False
            exz.Enabled = False

        Else
            ewu.Enabled = True

        End If

        NumericUpDown2.Refresh()
        NumericUpDown1.Refresh()
        NumericUpDown3.Refresh()


        ewp.Refresh()
        ewr.Refresh()
        eww.Refresh()

        ' ewv stays enabled only when each non-empty path exists, with the alternate path also
        ' allowed to be a folder, and at least one of the two paths, the title or the message is
        ' non-empty. A missing menu file, or all four empty, disables it.
        Dim Bln As Boolean = False
        Dim Ads1 As String
        Dim Ads2 As String
        Ads1 = AppState.MenuItems(AppState.ClickCount).Title
        Ads2 = AppState.AlternateMenuItems(AppState.DragStartX).Title
        If Ads1 <> "" Then
            If File.Exists(Ads1) = False Then
                Bln = True
            End If
        End If
        If Ads2 <> "" Then
            If File.Exists(Ads2) = False Then
                If Directory.Exists(Ads2) = False Then
                    Bln = True
                End If
            End If
        End If

        If Ads1 = "" And Ads2 = "" And titleText = "" And messageText = "" Then
            Bln = True
        End If

        If Bln = True Then
            ewv.Enabled = False
        Else
            ewv.Enabled = True
        End If
        ' exz ends disabled here, whatever the checks above chose.
        exz.Enabled = False

        If AppState.IsChanged = True Then
            ' While IsChanged is True, RepeatLimit moves from 1 to 2 or from 16 to 17, and
            ' ShowNavigationStep runs; other values are left alone.
            If AppState.RepeatLimit = 1 Then AppState.RepeatLimit = 2 : ShowNavigationStep()
            If AppState.RepeatLimit = 16 Then AppState.RepeatLimit = 17 : ShowNavigationStep()
        End If

        If AppState.IsChanged = False Then
            If AppState.IsWarningShown = True Then

                ' For a flagged entry with VolumeLevel 0 or less, the level becomes 15 and the
                ' first tab is shown; a positive level leaves both unchanged.
                If AppState.SelectedEntries(AppState.SelectedRow).IsFlagged = True Then
                    If AppState.VolumeLevel <= 0 Then
                        AppState.VolumeLevel = 15
                        MainTabControl.SelectedTab = FirstTabPage
                    End If
                End If

            End If
        End If

        ewt.Focus()

        'パラメーター押して0.0001秒放しても移動イベントのうちに入ってしまうsisyou
        Dim aStatic As Integer
        ' Threshold is one sixth of ewt's height, e.g. 120 gives 20. A press at X of 20 or less
        ' repaints ewt and the codes, and keeps _isRedrawing True through a one-second sleep that
        ' blocks the calling thread.
        aStatic = CInt(ewt.Height / 6)
        If _mouseDownX <= aStatic Then

            _isRedrawing = True
            ewt.Refresh()
            RefreshDisplayedCodes()

            Thread.Sleep(1000)

            _isRedrawing = False

        End If


    End Sub

    ''' <summary>
    ''' Steps AppState.ScaleFactor one unit at a time from its current value to the selected menu
    ''' item's position and repaints ewp along the way.
    ''' </summary>
    Public Sub AnimateToPosition()
        Dim targetPos As Integer

        ' A ClickCount past the last MenuItems index leaves ScaleFactor and Offset untouched.
        If AppState.ClickCount > AppState.MenuItems.Length - 1 Then
            Exit Sub
        End If

        AppState.Offset = 0


        ' Each item spans ExeRowHeight units, e.g. item 4 with ExeRowHeight 50 targets 200.
        targetPos = AppState.ClickCount * AppState.ExeRowHeight
        Dim startPos As Integer

        ' The start is ScaleFactor rounded to an integer.
        startPos = CInt(AppState.ScaleFactor)
        Dim distance As Integer
        Dim refreshStep As Integer
        Dim direction As Integer
        Dim k As Integer

        distance = Math.Abs(startPos - targetPos)

        ' ExeRowHeight must be positive. A distance under two items repaints every step. Otherwise,
        ' e.g. distance 300 with ExeRowHeight 50 gives 6 / 3 = 2, and distance 1000 gives 20 / 2 = 10.
        ' The result is never below 1.
        If distance < AppState.ExeRowHeight * 2 Then
            refreshStep = 1
        ElseIf distance < AppState.ExeRowHeight * 10 Then
            refreshStep = CInt(distance / AppState.ExeRowHeight / 3)
        Else
            refreshStep = CInt(distance / AppState.ExeRowHeight / 2)
        End If

        ' Direction compares the unrounded ScaleFactor with the target. When start and target are
        ' equal, the direction is 1 and the loop runs once.
        If AppState.ScaleFactor <= targetPos Then direction = 1 Else direction = -1
        'Click ボタン無効
        ewq.Enabled = False

        ' Each value is written to ScaleFactor, but ewp repaints only when the value is a multiple
        ' of refreshStep, e.g. 0, 10, 20 for refreshStep 10. The loop blocks the calling thread
        ' until it reaches the target.
        For k = startPos To targetPos Step direction
            AppState.ScaleFactor = k
            If (k Mod refreshStep = 0) Then
                ewp.Refresh()
            End If
        Next

        UpdateFilterFlags()
        UpdateTrackFlags()

        ' A final repaint shows the target position even when it is not a multiple of refreshStep.
        ewp.Refresh()

        'Click ボタン有効
        ewq.Enabled = True

    End Sub

End Class

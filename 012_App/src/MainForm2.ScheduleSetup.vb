' Builds the schedule entry table in AppState from the paired MenuItems and AlternateMenuItems
' arrays, and turns ComboBox4 input into a schedule mode with matching time inputs.
' InitializeSchedule fills SelectedEntries with titles, paths, bitmaps and randomly generated
' times, then tags indexes 0 to 11 from ScheduleRules and sizes WindowBoundsList to match. The
' ComboBox4 mouse handlers set PendingRefresh, Armed and a click counter. A later
' SelectedIndexChanged calls RefreshSchedule2, which reads those flags, stores a mode code in
' AppState.OpenCount, seeds the time through BuildDateTime and SetTime, and enables or disables
' the inputs and labels. UpdateControlStates repeats only the enable and disable part of that
' mapping.
Partial Public Class MainForm2
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Both menu arrays need at least 12 elements: the first loop reads indexes up to 10, and the
    ''' final tagging loop writes SelectedEntries(11). ScheduleModeNames must not be empty, because
    ''' Integer Mod by zero throws.
    ''' </summary>
    Private Sub InitializeSchedule()


        ReDim AppState.SelectedEntries(5)


        ' This ReDim replaces the six-slot array with one slot per MenuItems element, so MenuItems
        ' needs at least 6 elements for the loop below.
        ReDim AppState.SelectedEntries(AppState.MenuItems.Length - 1)


        Dim k As Integer
        Dim entryIndex As Integer

        For k = 0 To 5

            entryIndex = k

            ' Int(Rnd() * 10) + 1 yields 1 to 10 inclusive, and both values serve as indexes into
            ' MenuItems and AlternateMenuItems below.
            AppState.ClickCount = CInt(Int(Rnd() * 10) + 1)
            AppState.DragStartX = CInt(Int(Rnd() * 10) + 1)

            AppState.OpenCount = entryIndex

            ' Hour 0 to 19, minute 0 to 49 and second 0 to 49 are joined and parsed by CDate; for
            ' example "7:23:41" gives UsageCount 7, Rank 23 and SortIndex 41.
            AppState.LastOpenedTime = CDate(Int(Rnd() * 20) & ":" & Int(Rnd() * 50) & ":" & Int(Rnd() * 50))

            ' OpenCount equals the loop index here, so only entry 0 takes this branch, which gives
            ' an hour of 0 to 9 and zero seconds.
            If AppState.OpenCount = 0 Then
                Dim s As Integer = CInt(Int(Rnd() * 10))
                Dim s2 As Integer = CInt(Int(Rnd() * 50))

                AppState.LastOpenedTime = CDate(CStr(s) & ":" & CStr(s2) & ":00")
            End If


            With AppState.SelectedEntries(entryIndex)
                .Width = AppState.ClickCount
                .Height = AppState.DragStartX
                ' CByte throws OverflowException above 255; in this loop the value is only 0 to 5.
                .AlphaLevel = CByte(AppState.OpenCount)
                .UsageCount = AppState.LastOpenedTime.Hour
                .Rank = AppState.LastOpenedTime.Minute
                .SortIndex = AppState.LastOpenedTime.Second
                .Arguments = AppState.MenuItems(AppState.ClickCount).Title
                .Title = AppState.MenuItems(AppState.ClickCount).Path
                .WorkingFolder = AppState.AlternateMenuItems(AppState.DragStartX).Title
                .Path = AppState.AlternateMenuItems(AppState.DragStartX).Path
                .HotkeyText = AppState.AlternateMenuItems(AppState.DragStartX).Caption
                .IconImage = AppState.MenuItems(AppState.ClickCount).NormalBitmap
                .ThumbnailImage = AppState.AlternateMenuItems(AppState.DragStartX).NormalBitmap
            End With

        Next


        ' Taking the smaller of the two upper bounds keeps every per-index read from both arrays
        ' in range; 20 menu items and 15 alternates give 14, so there are 15 entries.
        Dim s2_12 As Integer
        s2_12 = AppState.MenuItems.Length - 1
        If s2_12 > AppState.AlternateMenuItems.Length - 1 Then s2_12 = AppState.AlternateMenuItems.Length - 1

        ' ReDim without Preserve discards everything the first loop wrote, so each entry is
        ' rebuilt from scratch in the loop below.
        ReDim AppState.SelectedEntries(s2_12)


        Dim import_next As Integer
        Dim entryNo As Integer
        For import_next = 0 To s2_12

            entryNo = import_next

            AppState.ClickCount = CInt(Int(Rnd() * 10) + 1)
            AppState.DragStartX = CInt(Int(Rnd() * 10) + 1)

            ' The mode code cycles through 0 to ScheduleModeNames.Length - 1; with 15 names, entry
            ' 16 gets 1.
            AppState.OpenCount = entryNo Mod AppState.ScheduleModeNames.Length

            AppState.LastOpenedTime = CDate(Int(Rnd() * 20) & ":" & Int(Rnd() * 50) & ":" & Int(Rnd() * 50))

            ' Every eighth entry gets a whole-hour time, because Int(import_next / 8) turns entry
            ' 0 into 0:00:00, entry 8 into 1:00:00 and entry 16 into 2:00:00.
            If import_next Mod 8 = 0 Then
                AppState.LastOpenedTime = CDate(Int(import_next / 8) & ":00:00")
            End If


            ' When the mode code is 0 this overrides both earlier times: the hour is 1 to 10, and
            ' the minute expression evaluates to 0.
            If AppState.OpenCount = 0 Then

                Dim s2hv As Integer = CInt(Int(Rnd() * 10 + 1))
                Dim s4ps As Integer = CInt(Int(Rnd() * 50) * 0)
                AppState.LastOpenedTime = CDate(s2hv & ":" & s4ps & ":00")
            End If


            AppState.SelectedEntries(entryNo).Width = entryNo
            AppState.SelectedEntries(entryNo).Height = entryNo
            AppState.SelectedEntries(entryNo).AlphaLevel = CByte(AppState.OpenCount)
            AppState.SelectedEntries(entryNo).UsageCount = AppState.LastOpenedTime.Hour
            AppState.SelectedEntries(entryNo).Rank = AppState.LastOpenedTime.Minute
            AppState.SelectedEntries(entryNo).SortIndex = AppState.LastOpenedTime.Second

            AppState.SelectedEntries(entryNo).Arguments = AppState.MenuItems(entryNo).Title
            AppState.SelectedEntries(entryNo).Title = AppState.MenuItems(entryNo).Path
            AppState.SelectedEntries(entryNo).WorkingFolder = AppState.AlternateMenuItems(entryNo).Title
            AppState.SelectedEntries(entryNo).Path = AppState.AlternateMenuItems(entryNo).Path


            AppState.SelectedEntries(entryNo).HotkeyText = AppState.AlternateMenuItems(entryNo).Caption
            ' These PositionX and PositionY defaults stand unless the tagging loop below
            ' overwrites one of them for indexes 0 to 11.
            AppState.SelectedEntries(entryNo).PositionX = 0
            AppState.SelectedEntries(entryNo).PositionY = 1

            AppState.SelectedEntries(entryNo).IconImage = AppState.MenuItems(entryNo).NormalBitmap
            AppState.SelectedEntries(entryNo).ThumbnailImage = AppState.AlternateMenuItems(entryNo).NormalBitmap

            ' The With block assigns the same fields and values again, so the entry ends with
            ' exactly these values.
            With AppState.SelectedEntries(entryNo)
                .Width = entryNo
                .Height = entryNo
                .AlphaLevel = CByte(AppState.OpenCount)
                .UsageCount = AppState.LastOpenedTime.Hour
                .Rank = AppState.LastOpenedTime.Minute
                .SortIndex = AppState.LastOpenedTime.Second
                .Arguments = AppState.MenuItems(entryNo).Title
                .Title = AppState.MenuItems(entryNo).Path
                .WorkingFolder = AppState.AlternateMenuItems(entryNo).Title
                .Path = AppState.AlternateMenuItems(entryNo).Path
                .HotkeyText = AppState.AlternateMenuItems(entryNo).Caption
                .PositionX = 0
                .PositionY = 1
                .IconImage = AppState.MenuItems(entryNo).NormalBitmap
                .ThumbnailImage = AppState.AlternateMenuItems(entryNo).NormalBitmap
            End With


            ' IsHiddenEntry is True only when the Flag at this index is True in both MenuItems and
            ' AlternateMenuItems; every other combination clears it.
            If AppState.MenuItems(entryNo).Flag = True Then
                If AppState.AlternateMenuItems(entryNo).Flag = True Then

                    AppState.SelectedEntries(entryNo).IsHiddenEntry = True
                Else
                    AppState.SelectedEntries(entryNo).IsHiddenEntry = False
                End If

            Else
                AppState.SelectedEntries(entryNo).IsHiddenEntry = False
            End If
        Next

        ' ClickCount and DragStartX held the random indexes from the first loop, and they are
        ' reset to 0 here.
        AppState.ClickCount = 0
        AppState.DragStartX = 0

        ' Preserve keeps any existing ScheduleRules elements while fixing the length at 12; slots
        ' 0 and 1 are not assigned below, so they keep any earlier Name.
        ReDim Preserve AppState.ScheduleRules(11)


        AppState.ScheduleRules(2).Name = ("h6789")
        AppState.ScheduleRules(3).Name = ("aa")
        AppState.ScheduleRules(4).Name = ("bbb")
        AppState.ScheduleRules(5).Name = ("cccc")
        AppState.ScheduleRules(6).Name = ("ddddd")

        AppState.ScheduleRules(7).Name = ("X＝198 Y=100 拡大率=50 ぴったり  K=099  画像=2 g=4 .jpg")
        AppState.ScheduleRules(8).Name = ("f223")

        AppState.ScheduleRules(9).Name = ("g3456")
        AppState.ScheduleRules(10).Name = ("いろはにほへとちりぬるをＡＢＣＤＥＦＧＨＩＪＫＬＭＮＯＰＱＲＳＴＵＶＷＸＹＺ")
        AppState.ScheduleRules(11).Name = ("x=1000,y=1000,w=100,h=100,p=100,q=100")


        Dim i As Integer

        For i = 0 To 11

            ' Even indexes copy the rule name into IconFilePath and set PositionX; odd indexes use
            ' Category and PositionY. For example, i = 7 sets Category and PositionY to 7, and
            ' PositionX stays at 0.
            If i Mod 2 = 0 Then

                AppState.SelectedEntries(i).IconFilePath = AppState.ScheduleRules(i).Name
                AppState.SelectedEntries(i).PositionX = i
            Else
                AppState.SelectedEntries(i).Category = AppState.ScheduleRules(i).Name
                AppState.SelectedEntries(i).PositionY = i

            End If

        Next


        ' WindowBoundsList gets one slot per entry, and each slot's HeightValue holds its own
        ' index.
        ReDim AppState.WindowBoundsList(AppState.SelectedEntries.Length - 1)

        Dim hj As Integer

        For hj = 0 To AppState.SelectedEntries.Length - 1


            AppState.WindowBoundsList(hj).HeightValue = hj


        Next


    End Sub


    Private Sub OnLoadHandled(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox4.MarginChanged
        _initialized = True
    End Sub

    Private Sub OnMeasureItem(ByVal sender As Object, ByVal e As System.Windows.Forms.MeasureItemEventArgs) Handles ComboBox4.MeasureItem
        _itemMeasured = True
    End Sub

    ''' <summary>
    ''' MouseDown also runs OnMouseCountClick. PendingRefresh must already be True when
    ''' SelectedIndexChanged fires, or RefreshSchedule2 stops after the confirm-box step.
    ''' </summary>
    Private Sub OnMouseSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ComboBox4.MouseClick, ComboBox4.MouseDown
        PendingRefresh = True
    End Sub

    Private Sub OnMouseCountClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ComboBox4.MouseDown
        IsMouseHeld = True
        ' This counter survives a refresh only while "指定日" is selected, because RefreshSchedule2
        ' resets it for every other mode.
        _clickCount = _clickCount + 1
    End Sub

    Private Sub OnNoOp(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox4.SelectionChangeCommitted
    End Sub

    Private Sub OnArmed(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox4.MouseEnter
        Armed = True
    End Sub

    Private Sub OnMouseBottomCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ComboBox4.MouseMove
        Dim y As Integer = e.Y
        If y >= ComboBox4.Height / 2 * 2 Then
            _bottomClicked = True
        End If
    End Sub

    ''' <summary>
    ''' _triggered is set only when autosave is off, no scaling is in progress, and the pointer has
    ''' entered ComboBox4 to set Armed.
    ''' </summary>
    Private Sub OnTriggerCheck(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox4.Resize
        If AppState.AutoSaveEnabled Then Exit Sub
        If IsScaling Then Exit Sub
        If Not Armed Then Exit Sub
        _triggered = True
    End Sub

    Private Sub OnRefreshRequested(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox4.SelectedIndexChanged
        RefreshSchedule2()
    End Sub

    ''' <summary>
    ''' The method runs only when autosave is off, IsExiting is True and _hasRecords is False. Past
    ''' the confirm-box step, the rest runs once for each PendingRefresh set by a mouse press.
    ''' </summary>
    Public Sub RefreshSchedule2()
        If AppState.AutoSaveEnabled Then Exit Sub
        If Not IsExiting Then Exit Sub
        If _hasRecords Then Exit Sub

        IsMouseHeld = False
        Panel12.Enabled = False

        ' The confirm box is hidden for "起動後", "毎時", "休止後" and "未操作" and shown for any other text,
        ' including an empty one.
        If Not AppState.IsConfirmed Then
            Dim showConfirm As Boolean = False
            Select Case ComboBox4.Text
                Case "起動後"
                Case "毎時", "休止後", "未操作"
                Case Else
                    showConfirm = True
            End Select
            ConfirmCheckBox.Visible = showConfirm
            ConfirmCheckBox.Enabled = showConfirm
        End If

        If Not PendingRefresh Then Exit Sub
        ' Clearing the flag makes a second index change with no new mouse press exit here.
        PendingRefresh = False

        Button13.Enabled = True
        NumericUpDown2.Enabled = True
        NumericUpDown1.Enabled = True
        NumericUpDown3.Enabled = True

        Dim currentTime As Date = Now
        ' CDate of year/month/day gives midnight today. DateDiff with DateInterval.Year counts
        ' calendar-year boundaries crossed, and the result becomes the offset added to base times
        ' whose year is below 2000.
        Dim today As Date = CDate(Now.Year & "/" & Now.Month & "/" & Now.Day)
        AppState.CachedIndex = CInt(DateDiff(DateInterval.Year, today, currentTime))

        Label21.Text = "時"
        Label20.Text = "分"
        Label16.Text = "秒"
        ConfirmCheckBox.Enabled = True
        ConfirmCheckBox.Visible = True

        ' Mode codes are: "起動後" 0, "毎時" 1, "毎日" 2, "月～金" 3, the seven day names 4 to 10, "休止後" 11,
        ' "指定日" 12, "未操作" 13 and "使わず" 14. Any other text leaves OpenCount unchanged.
        Select Case ComboBox4.Text
            Case "起動後"
                AppState.OpenCount = 0
                Dim baseTime As Date = BuildDateTime()
                ' Rebuilding from parts drops the seconds, so a base time of 3:25:47 becomes
                ' 3:25:00 before SetTime.
                Dim startTime As Date = CDate(baseTime.Year & "/" & baseTime.Month & "/" & baseTime.Day & " " & baseTime.Hour & ":" & baseTime.Minute & ":00")
                If startTime.Year < 2000 Then
                    startTime = DateAdd(DateInterval.Year, AppState.CachedIndex, startTime)
                End If
                SetTime(startTime)
                Button13.Enabled = False
                NumericUpDown3.Enabled = False
                Label21.Text = "時間"
                Label20.Text = "分後"
                Label16.Text = ""
                ConfirmCheckBox.Visible = False
                ConfirmCheckBox.Enabled = False
            Case "毎日"
                AppState.OpenCount = 2
            Case "月～金"
                AppState.OpenCount = 3
            Case "日曜日"
                AppState.OpenCount = 4
            Case "月曜日"
                AppState.OpenCount = 5
            Case "火曜日"
                AppState.OpenCount = 6
            Case "水曜日"
                AppState.OpenCount = 7
            Case "木曜日"
                AppState.OpenCount = 8
            Case "金曜日"
                AppState.OpenCount = 9
            Case "土曜日"
                AppState.OpenCount = 10
            Case "毎時"
                AppState.OpenCount = 1
                Dim hourlyBase As Date = BuildDateTime()
                ' The hour is forced to 00 while minute and second are kept, so 5:12:30 becomes
                ' 0:12:30; that is why Label21 is cleared and NumericUpDown2 disabled.
                Dim hourlyTime As Date = CDate(hourlyBase.Year & "/" & hourlyBase.Month & "/" & hourlyBase.Day & " 00:" & hourlyBase.Minute & ":" & hourlyBase.Second)
                If hourlyTime.Year < 2000 Then
                    hourlyTime = DateAdd(DateInterval.Year, AppState.CachedIndex, hourlyTime)
                End If
                SetTime(hourlyTime)
                Button13.Enabled = False
                NumericUpDown2.Enabled = False
                Label21.Text = ""
                Label20.Text = "分"
                Label16.Text = "秒前"
                ConfirmCheckBox.Enabled = False
                ConfirmCheckBox.Visible = False
            Case "休止後"
                AppState.OpenCount = 11
                Dim resumeBase As Date = BuildDateTime()
                ' This follows the same shape as the hourly case; only the mode code and the
                ' Label16 text differ.
                Dim resumeTime As Date = CDate(resumeBase.Year & "/" & resumeBase.Month & "/" & resumeBase.Day & " 00:" & resumeBase.Minute & ":" & resumeBase.Second)
                If resumeTime.Year < 2000 Then
                    resumeTime = DateAdd(DateInterval.Year, AppState.CachedIndex, resumeTime)
                End If
                SetTime(resumeTime)
                Button13.Enabled = False
                NumericUpDown2.Enabled = False
                Label21.Text = ""
                Label20.Text = "分"
                Label16.Text = "秒後"
                ConfirmCheckBox.Enabled = False
                ConfirmCheckBox.Visible = False
            Case "指定日"
                ' Panel12 was disabled at the start of the method, so only this mode leaves it
                ' enabled.
                Panel12.Enabled = True
                AppState.OpenCount = 12
            Case "未操作"
                AppState.OpenCount = 13
                Dim idleBase As Date = BuildDateTime()
                Dim idleTime As Date = CDate(idleBase.Year & "/" & idleBase.Month & "/" & idleBase.Day & " " & idleBase.Hour & ":" & idleBase.Minute & ":00")
                If idleTime.Year < 2000 Then
                    idleTime = DateAdd(DateInterval.Year, AppState.CachedIndex, idleTime)
                End If
                SetTime(idleTime)
                Button13.Enabled = False
                NumericUpDown3.Enabled = False
                Label21.Text = "時間"
                Label20.Text = "分後"
                Label16.Text = ""
                ConfirmCheckBox.Enabled = False
                ConfirmCheckBox.Visible = False
            Case "使わず"
                AppState.OpenCount = 14
        End Select

        If ComboBox4.Text <> "指定日" Then
            _clickCount = 0
        End If

        Label21.Refresh()
        Label20.Refresh()
        Label16.Refresh()
        ConfirmCheckBox.Refresh()

        ' The labels and confirm box are repainted first, so UpdateButtonStates and RefreshDisplay
        ' run with the final texts.
        UpdateButtonStates(2)
        Me.RefreshDisplay()

        If AppState.IsChanged AndAlso AppState.RepeatLimit = 11 Then
            If ConfirmCheckBox.Enabled Then
                AppState.RepeatLimit = 12
                ShowNavigationStep()
            Else
                AppState.RepeatLimit = 13
                ShowNavigationStep()
            End If
        End If

        ' The confirm box is checked automatically only when it remains enabled and the pointer
        ' has entered ComboBox4.
        If ConfirmCheckBox.Enabled AndAlso Armed Then
            ConfirmCheckBox.Checked = True
        End If
    End Sub

    ''' <summary>
    ''' This mirrors the enable and disable rules of RefreshSchedule2 without touching OpenCount,
    ''' labels, the confirm box or Panel12. Texts not listed leave all four inputs enabled.
    ''' </summary>
    Private Sub UpdateControlStates()
        Button13.Enabled = True
        NumericUpDown2.Enabled = True
        NumericUpDown1.Enabled = True
        NumericUpDown3.Enabled = True

        Select Case ComboBox4.Text
            Case "起動後"
                Button13.Enabled = False
                NumericUpDown3.Enabled = False
            Case "毎日", "月～金", "日曜日", "月曜日", "火曜日", "水曜日", "木曜日", "金曜日", "土曜日"
            Case "毎時"
                Button13.Enabled = False
                NumericUpDown2.Enabled = False
            Case "休止後"
                Button13.Enabled = False
                NumericUpDown2.Enabled = False
            Case "指定日"
            Case "未操作"
                Button13.Enabled = False
                NumericUpDown3.Enabled = False
            Case "使わず"
        End Select
    End Sub

End Class

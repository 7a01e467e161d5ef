' Works out when each scheduled entry should next run, picks the nearest upcoming times, and
' relinks entries to the list items they name by title. ComputeNextRun takes one entry index, or a
' negative index for the form's own start values, and branches on a kind number. It reports
' through its ByRef arguments whether a time was found, the label text and the next run time. For
' kinds 11 and 13 it also rewrites the entry's CreatedAt and lock flags in AppState.
' UpdateNextTriggers scans the entries' UpdatedAt values to set AppState.EndTime and
' AppState.StartedAt, and ResolveReferences repairs stored indexes before refreshing the entries
' and schedule.
Partial Public Class MainForm2
    Inherits Form

    ''' <summary>
    ''' Results come back only through the ByRef arguments. Several paths leave isFound, nextRun or
    ''' timeText untouched, so the caller's incoming values survive them: the early exits, kind 11
    ''' with no warning and a stale record, and kind 13 inside its 30-second window. The kind
    ''' numbers are 0 (offset from start), 1 (hourly), 2 (daily), 3 (weekdays), 4 to 10 (one
    ''' weekday), 11 (warning), 12 (yearly) and 13 (after activity).
    ''' </summary>
    Private Sub ComputeNextRun(ByVal entryIndex As Integer, ByRef isFound As Boolean, ByRef timeText As String, ByRef nextRun As Date, ByVal baseTime As Date)
        Dim addDay As Boolean, matched As Boolean
        Dim entry As AppState.ProgramEntry = Nothing
        Dim fixedSerial As Integer, kind As Integer, yearOffset As Integer
        Dim startWeekday As DayOfWeek
        Dim entryKind As Integer, minuteValue As Integer
        Dim currentTime As Date, createdTime As Date
        Dim elapsedMinutes As Long
        Dim resetFlag As Integer

        ' The guard runs only when no state is pending and auto-save is off. An empty Then branch
        ' skips it while a state is pending.
        If _pendingState = True Then
        ElseIf AppState.AutoSaveEnabled = False Then
            If entryIndex >= 0 Then
                entryKind = AppState.SelectedEntries(entryIndex).AlphaLevel
                If entryKind = 1 Then
                    ' For an hourly entry, a base time in minutes 0 to 3 or minute 59 returns at
                    ' once with no outputs set.
                    Select Case baseTime.Minute
                        Case 0 To 3, 59
                            Exit Sub
                    End Select
                    resetFlag = 0
                    ClearState()
                    currentTime = baseTime
                    createdTime = AppState.SelectedEntries(entryIndex).CreatedAt
                    elapsedMinutes = DateDiff(DateInterval.Minute, createdTime, currentTime, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1)
                    ' Select Case takes the first matching case, so an elapsed count of 0 lands in
                    ' the empty first case and does not exit. Counts of 1 to 4 minutes since
                    ' CreatedAt leave the method, and negative counts fall into the empty last
                    ' case.
                    Select Case elapsedMinutes
                        Case 0
                        Case 0 To 4
                            Exit Sub
                        Case Is < 5

                    End Select
                End If
            End If
        End If

        '起動後
        If entryIndex >= 0 Then
            If AppState.SelectedEntries(entryIndex).AlphaLevel = 1 Then
                resetFlag = 0
            End If
        End If

        '実起動時刻(01/01 00:00:00～)
        Dim actualStart As Date = baseTime
        Dim dayStart As Date
        Dim offsetSeconds As Long
        Dim currentSeconds As Integer
        Dim currentHour As Integer, secondsToHour As Integer
        Dim currentSecond As Integer, currentMinute As Integer

        ' Midnight of the base date, rebuilt from its parts as text so that the time of day is
        ' dropped.
        dayStart = CDate(baseTime.Year & "/" & baseTime.Month & "/" & baseTime.Day)
        ' Both dates share baseTime's year, so the offset here is 0. The later year shifts by
        ' yearOffset therefore keep each date in the base year.
        yearOffset = DateDiff(DateInterval.Year, dayStart, actualStart, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1)
        startWeekday = AppState.StartTime.DayOfWeek

        '決められた時刻
        fixedSerial = 2764799

        ' A negative index schedules from the form's own start fields and takes its kind from
        ' AppState.OpenCount. The entry's hour, minute and second travel in UsageCount, Rank and
        ' SortIndex, as they do for stored entries.
        If entryIndex < 0 Then
            entry.UsageCount = _startHour
            entry.Rank = _startMinute
            entry.SortIndex = _startSecond
            kind = AppState.OpenCount
        Else
            ' The parts are not zero-padded. For example, UsageCount 7, Rank 5 and SortIndex 0
            ' give "7:5:0", which the later CDate calls read as 07:05:00.
            timeText = AppState.SelectedEntries(entryIndex).UsageCount.ToString & ":" & AppState.SelectedEntries(entryIndex).Rank.ToString & ":" & AppState.SelectedEntries(entryIndex).SortIndex.ToString
            entry = AppState.SelectedEntries(entryIndex)
            kind = AppState.SelectedEntries(entryIndex).AlphaLevel
        End If

        addDay = False
        ' Kinds 0, 11, 1 and 13 use offsets rather than a clock time of day, so only the other
        ' kinds can need the next-day shift.
        If kind = 0 Or kind = 11 Or kind = 1 Or kind = 13 Then
        Else
            Dim todayStart As Date = CDate(Now.Year & "/" & Now.Month & "/" & Now.Day & " 00:00:00")
            Dim entryTime As Date = DateAdd(DateInterval.Hour, AppState.SelectedEntries(entryIndex).UsageCount, todayStart)
            entryTime = DateAdd(DateInterval.Minute, AppState.SelectedEntries(entryIndex).Rank, entryTime)
            entryTime = DateAdd(DateInterval.Second, AppState.SelectedEntries(entryIndex).SortIndex, entryTime)
            ' An entry set for hour 0, seen during the 23rd hour, belongs to the coming midnight.
            ' Kinds 2 and 3 then move their date forward one day.
            If AppState.SelectedEntries(entryIndex).UsageCount = 0 And Now.Hour = 23 Then
                addDay = True
            End If
        End If

        matched = False

        Select Case kind
            Case 0
                isFound = True
                ' The target is the sum of the three parts as seconds after AppState.StartTime.
                ' For example, 1, 30 and 0 give 3600 + 1800 = 5400 seconds, which is 1.5 hours
                ' after start.
                nextRun = DateAdd(DateInterval.Second, CInt(entry.UsageCount) * 3600 + CInt(entry.Rank) * 60 + CInt(entry.SortIndex), AppState.StartTime)
                timeText = timeText & "_起動後"
            Case 2
                isFound = True
                ' Today's date (from baseTime) joined with the entry's time text. A time already
                ' passed today is not moved to tomorrow here.
                nextRun = CDate(baseTime.Year & "/" & baseTime.Month & "/" & baseTime.Day & " " & timeText)
                nextRun = DateAdd(DateInterval.Year, yearOffset, nextRun)
                If addDay = True Then
                    nextRun = DateAdd(DateInterval.Day, 1, nextRun)
                End If
                timeText = timeText & nextRun.DayOfWeek.ToString & "_毎日"

            Case 12
                Dim yearStart As Date = Now
                Dim currentMonth As Integer = yearStart.Month
                Dim currentDay As Integer = yearStart.Day
                ' Moves the current date back to January 1 of this year, keeping the current time
                ' of day until the next rebuild replaces it.
                yearStart = DateAdd(DateInterval.Month, -currentMonth + 1, yearStart)
                yearStart = DateAdd(DateInterval.Day, -currentDay + 1, yearStart)
                Dim targetMonth As Integer = entry.Position
                Dim targetDay As Integer = entry.RunDuration
                ' A February 29 or later is tried in the year Now.Year + AppState.CachedIndex. For
                ' example, in a non-leap year Feb 1 + 28 days gives Mar 1, so 1 ≠ 29 and the
                ' target becomes March 1. In a leap year the day stays 29.
                If targetMonth = 2 And targetDay >= 29 Then
                    Dim checkDate As Date = CDate(Now.Year & "/01/01")
                    checkDate = DateAdd(DateInterval.Year, AppState.CachedIndex, checkDate)
                    checkDate = DateAdd(DateInterval.Month, targetMonth - 1, checkDate)
                    checkDate = DateAdd(DateInterval.Day, targetDay - 1, checkDate)
                    If targetDay <> checkDate.Day Then
                        targetMonth = 3
                        targetDay = checkDate.Day
                    End If
                Else
                    ' A month or day of 0 means the current month or day.
                    If targetMonth = 0 Then
                        targetMonth = Now.Month
                    End If
                    If targetDay = 0 Then
                        targetDay = Now.Day
                    End If
                End If
                entry = entry
                ' Rebuilds January 1 with the entry's time of day, then moves to the target month
                ' and day by adding month − 1 months and day − 1 days.
                yearStart = CDate(yearStart.Year & "/" & yearStart.Month & "/" & yearStart.Day & " " & timeText)
                'ユーザー指定月日
                yearStart = DateAdd(DateInterval.Month, targetMonth - 1, yearStart)
                yearStart = DateAdd(DateInterval.Day, targetDay - 1, yearStart)
                yearStart = DateAdd(DateInterval.Year, yearOffset, yearStart)
                Dim weekAgo As Date = Now
                'nowより一週間前
                weekAgo = DateAdd(DateInterval.Day, -7, Now)
                Dim daysFromWeekAgo As Long = DateDiff(DateInterval.Day, weekAgo, yearStart, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1)
                ' A date in the last seven days still counts as this year's run. Anything earlier
                ' is moved to the same date next year.
                If daysFromWeekAgo >= 0 Then
                    nextRun = yearStart
                Else
                    nextRun = DateAdd(DateInterval.Year, 1, yearStart)
                End If
                Dim twoDaysLater As Date = DateAdd(DateInterval.Day, 2, Now)
                Dim daysAhead As Long = DateDiff(DateInterval.Day, twoDaysLater, nextRun, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1)
                timeText = timeText & " " & StrConv(entry.Position, VbStrConv.Wide) & "/" & StrConv(entry.RunDuration, VbStrConv.Wide)
                ' daysAhead checks whether the run is 2 to 9 days off, but the unconditional
                ' assignment after this block sets isFound for every yearly entry.
                If daysAhead >= 0 And daysAhead <= 7 Then
                    isFound = True
                End If
                isFound = True
            Case 3
                nextRun = CDate(baseTime.Year & "/" & baseTime.Month & "/" & baseTime.Day & " " & timeText)
                nextRun = DateAdd(DateInterval.Year, yearOffset, nextRun)
                If addDay = True Then
                    nextRun = DateAdd(DateInterval.Day, 1, nextRun)
                End If
                ' A date on a weekend is moved to the following Monday: Sunday + 1 day, Saturday +
                ' 2 days. The weekday suffix is added to timeText only when the date was already a
                ' weekday.
                Select Case nextRun.DayOfWeek
                    Case DayOfWeek.Sunday, DayOfWeek.Saturday
                        If nextRun.DayOfWeek = DayOfWeek.Sunday Then
                            nextRun = DateAdd(DateInterval.Day, 1, nextRun)
                        ElseIf nextRun.DayOfWeek = DayOfWeek.Saturday Then
                            nextRun = DateAdd(DateInterval.Day, 2, nextRun)
                        End If
                    Case Else
                        isFound = True
                        timeText = timeText & nextRun.DayOfWeek.ToString & "_月_金"
                End Select
                isFound = True
            ' Kinds 4 to 10 stand for Sunday through Saturday. The loop tries today and the next
            ' six days at the entry's time of day, and the first date whose weekday matches wins.
            Case 4 To 10
                Dim dayOffset As Integer
                Dim candidate As Date
                ' isFound is ByRef and is not reset here, so it has to arrive False. Otherwise the
                ' loop stops at offset 0 whatever the weekday is.
                For dayOffset = 0 To 6
                    nextRun = CDate(baseTime.Year & "/" & baseTime.Month & "/" & baseTime.Day & " " & timeText)
                    nextRun = DateAdd(DateInterval.Year, yearOffset, nextRun)
                    candidate = nextRun
                    candidate = DateAdd(DateInterval.Day, dayOffset, candidate)
                    Select Case kind
                        Case 4
                            If candidate.DayOfWeek = DayOfWeek.Sunday Then
                                isFound = True
                            End If
                        Case 5
                            If candidate.DayOfWeek = DayOfWeek.Monday Then
                                isFound = True
                            End If
                        Case 6
                            If candidate.DayOfWeek = DayOfWeek.Tuesday Then
                                isFound = True
                            End If
                        Case 7
                            If candidate.DayOfWeek = DayOfWeek.Wednesday Then
                                isFound = True
                            End If
                        Case 8
                            If candidate.DayOfWeek = DayOfWeek.Thursday Then
                                isFound = True
                            End If
                        Case 9
                            If candidate.DayOfWeek = DayOfWeek.Friday Then
                                isFound = True
                            End If
                        Case 10
                            If candidate.DayOfWeek = DayOfWeek.Saturday Then
                                isFound = True
                            End If
                    End Select
                    If isFound = True Then
                        ' Setting the counter to 7 ends the For loop, because Next raises it to 8,
                        ' past the limit of 6. candidate then keeps the matched day. For example,
                        ' a Wednesday base with kind 5 (Monday) stops at offset 5.
                        dayOffset = 7
                    End If
                Next
                nextRun = candidate
            Case 1
                '毎時
                isFound = True
                ' The minute and second fields give an offset that is subtracted from the next top
                ' of the hour. For example, Rank 15 and SortIndex 0 give −900 seconds, so a base
                ' time of 10:20 yields 11:00 − 15 minutes = 10:45.
                offsetSeconds = -(entry.Rank * 60 + entry.SortIndex)
                currentSeconds = baseTime.Minute * 60 + baseTime.Second
                currentHour = baseTime.Hour
                nextRun = CDate(baseTime.Year & "/" & baseTime.Month & "/" & baseTime.Day & " " & baseTime.Hour & ":00:00")
                nextRun = DateAdd(DateInterval.Year, yearOffset, nextRun)
                secondsToHour = CInt(3600 + offsetSeconds)
                currentSecond = baseTime.Second
                currentMinute = baseTime.Minute
                '起動前後でどちらの時刻か、判定する
                nextRun = DateAdd(DateInterval.Hour, 1, nextRun)
                ' Once the current minutes and seconds reach the trigger point within the hour,
                ' the run moves one more hour ahead. For example, at 10:50, 3000 ≥ 2700, so the
                ' result is 12:00 − 15 minutes = 11:45.
                If currentSeconds >= 3600 + offsetSeconds Then
                    nextRun = DateAdd(DateInterval.Hour, 1, nextRun)
                End If
                nextRun = DateAdd(DateInterval.Second, offsetSeconds, nextRun)
                timeText = timeText & "_毎時"
            Case 11
                If entryIndex >= 0 Then
                    ' While a warning is active, the trigger is the warning start plus the entry's
                    ' minutes and seconds. That trigger is stored into CreatedAt, so the
                    ' no-warning branch below can later pick it up.
                    If AppState.IsWarningSent = True Then
                        If AppState.SelectedEntries(entryIndex).AlphaLevel = 11 Then
                            Dim warningOffset As Integer = AppState.SelectedEntries(entryIndex).Rank * 60 + AppState.SelectedEntries(entryIndex).SortIndex
                            Dim warningTrigger As Date = DateAdd(DateInterval.Second, warningOffset, AppState.WarningStartTime)
                            ' A trigger that has already passed is pushed 10 seconds later, so
                            ' it still lies after the check that follows. A record that has run
                            ' since the resume (locked on a trigger of this resume) stays locked.
                            If warningTrigger <= Now Then
                                warningTrigger = DateAdd(DateInterval.Second, 10, warningTrigger)
                            End If
                            AppState.SelectedEntries(entryIndex).IsLocked = AppState.SelectedEntries(entryIndex).IsLocked AndAlso AppState.SelectedEntries(entryIndex).CreatedAt >= AppState.WarningStartTime
                            AppState.SelectedEntries(entryIndex).CreatedAt = warningTrigger
                            AppState.SelectedEntries(entryIndex).IsNormal = False
                            ' A trigger earlier than the last check time counts as already
                            ' handled, so it is marked locked and normal rather than left to fire.
                            If warningTrigger < _lastCheckTime Then
                                AppState.SelectedEntries(entryIndex).IsLocked = True
                                AppState.SelectedEntries(entryIndex).IsNormal = True
                            End If
                            nextRun = warningTrigger
                            isFound = True
                        End If
                    Else
                        ' With no warning active, a stored trigger later than the last check is
                        ' re-armed and marked as a switch. Otherwise nextRun is set to a past time
                        ' (23:59:58, two days before the base date) and isFound is left unchanged.
                        If AppState.SelectedEntries(entryIndex).AlphaLevel = 11 AndAlso AppState.SelectedEntries(entryIndex).CreatedAt > _lastCheckTime Then
                            AppState.SelectedEntries(entryIndex).IsLocked = False
                            AppState.SelectedEntries(entryIndex).IsNormal = False
                            AppState.SelectedEntries(entryIndex).IsSwitch = True
                            nextRun = AppState.SelectedEntries(entryIndex).CreatedAt
                            isFound = True
                        Else
                            nextRun = CDate(baseTime.Year & "/" & baseTime.Month & "/" & baseTime.Day & " 00:00:00")
                            nextRun = DateAdd(DateInterval.Second, -2, nextRun)
                            nextRun = DateAdd(DateInterval.Year, yearOffset, nextRun)
                            nextRun = DateAdd(DateInterval.Day, -1, nextRun)
                            ClearState()
                        End If
                    End If
                End If
            Case 13
                If entryIndex >= 0 Then
                    If AppState.SelectedEntries(entryIndex).AlphaLevel = 13 Then
                        Dim activityOffset As Integer = AppState.SelectedEntries(entryIndex).Rank * 60 + AppState.SelectedEntries(entryIndex).SortIndex
                        ' The trigger is the last activity time plus the entry's minutes and
                        ' seconds, pushed 10 seconds later if it has already passed.
                        Dim activityTrigger As Date = DateAdd(DateInterval.Second, activityOffset, AppState.LastActivityTime)
                        If activityTrigger <= Now Then
                            activityTrigger = DateAdd(DateInterval.Second, 10, activityTrigger)
                        End If
                        Dim nowTime As Date = Now
                        If _baseDate.Year >= 2019 Then

                        End If
                        ' The stored trigger is refreshed only when _baseDate is more than 30
                        ' seconds old. Inside that window the previously stored CreatedAt is
                        ' returned without touching isFound.
                        If _baseDate < DateAdd(DateInterval.Second, -30, nowTime) Then
                            AppState.SelectedEntries(entryIndex).CreatedAt = activityTrigger
                            AppState.SelectedEntries(entryIndex).IsLocked = False
                            AppState.SelectedEntries(entryIndex).IsNormal = False
                            ' Recording the moment of this check means that a trigger still before
                            ' it is locked and marked normal, as in the warning case.
                            _lastCheckTime = nowTime
                            If activityTrigger < _lastCheckTime Then
                                AppState.SelectedEntries(entryIndex).IsLocked = True
                                AppState.SelectedEntries(entryIndex).IsNormal = True
                            End If
                        Else
                            nextRun = AppState.SelectedEntries(entryIndex).CreatedAt
                            Exit Sub
                        End If
                        nextRun = activityTrigger
                        isFound = True
                    End If
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Chooses the earliest upcoming UpdatedAt among default, non-archived entries. Kind 13 entries
    ''' feed AppState.StartedAt and all others feed AppState.EndTime. It also adjusts each entry's
    ''' IsSwitch and IsNormal flags on the way.
    ''' </summary>
    Private Sub UpdateNextTriggers()
        ' Kept so that Label14 is redrawn only when the chosen end time really changes.
        Dim previousEnd As Date = AppState.EndTime

        '各起動に対してのTNTを求める
        For pass As Integer = 1 To 2
            ' The pass is run twice because the IsSwitch test compares each entry with
            ' AppState.EndTime. The second pass marks entries that match the end time chosen by
            ' the first.
            Dim nearestTime As Date = CDate("2999/01/01 21:00:00")
            Dim nearestCommandTime As Date = CDate("2999/01/01 21:00:00")
            If nearestTime.Year <> 2999 Then
                nearestTime = DateAdd(DateInterval.Year, AppState.CachedIndex, nearestTime)
                nearestCommandTime = DateAdd(DateInterval.Year, AppState.CachedIndex, nearestCommandTime)
            End If

            Dim idx As Integer
            For idx = 0 To AppState.SelectedEntries.Length - 1
                If AppState.SelectedEntries(idx).IsDefault = True Then
                    Dim windowStart As Date
                    Dim keepSwitch As Boolean
                    Dim windowEnd As Date
                    Dim updatedTime As Date
                    Dim scheduledTime As Date
                    Dim commandTime As Date

                    ClearState()
                    ' The entry that equals the current end time is flagged as the switch. Other
                    ' entries lose the flag, except an unlocked kind-11 entry whose time lies
                    ' strictly within 10 seconds of the last check.
                    If AppState.SelectedEntries(idx).UpdatedAt = AppState.EndTime Then
                        AppState.SelectedEntries(idx).IsSwitch = True
                    Else
                        keepSwitch = False
                        If AppState.SelectedEntries(idx).AlphaLevel = 11 AndAlso AppState.SelectedEntries(idx).IsLocked = False Then
                            windowStart = DateAdd(DateInterval.Second, -10, _lastCheckTime)
                            windowEnd = DateAdd(DateInterval.Second, 10, _lastCheckTime)
                            updatedTime = AppState.SelectedEntries(idx).UpdatedAt
                            If windowStart < updatedTime And updatedTime < windowEnd Then
                                keepSwitch = True
                            End If
                        End If
                        If keepSwitch = False Then
                            AppState.SelectedEntries(idx).IsSwitch = False
                        End If
                    End If
                    ClearState()
                    ' A positive count means UpdatedAt is in the past. A future UpdatedAt clears
                    ' IsNormal, and only future times (count ≤ 0) can be chosen below.
                    Dim secondsSince As Long = DateDiff(DateInterval.Second, AppState.SelectedEntries(idx).UpdatedAt, Now, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1)
                    If secondsSince < 0 Then
                        AppState.SelectedEntries(idx).IsNormal = False
                    End If

                    If AppState.SelectedEntries(idx).IsArchived = False Then
                        ' A candidate must lie after now and in the same calendar year as now, and
                        ' it must be earlier than the best found so far.
                        If AppState.SelectedEntries(idx).AlphaLevel = 13 Then
                            commandTime = AppState.SelectedEntries(idx).UpdatedAt
                            Dim commandYearDiff As Long = DateDiff(DateInterval.Year, commandTime, Now, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1)

                            '起動予定は、起動時刻より後
                            If commandTime > Now Then
                                If commandYearDiff = 0 AndAlso secondsSince <= 0 AndAlso nearestCommandTime > commandTime Then
                                    nearestCommandTime = commandTime
                                End If
                            End If
                        Else
                            scheduledTime = AppState.SelectedEntries(idx).UpdatedAt
                            ' Year 1 is the default Date value, so entries that have never been
                            ' given a time are skipped.
                            If scheduledTime.Year <> 1 Then
                                Dim yearDiff As Long = DateDiff(DateInterval.Year, scheduledTime, Now, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1)
                                '起動予定は、起動時刻より後
                                If scheduledTime > Now AndAlso yearDiff = 0 AndAlso secondsSince <= 0 AndAlso nearestTime > scheduledTime Then
                                    nearestTime = scheduledTime
                                End If
                            End If
                        End If
                    End If
                End If
            Next

            ' When no entry qualifies, the end time is set to the far-future value 2345/12/31
            ' 23:59:59, so no run appears to be due.
            If nearestTime > Now Then
                AppState.EndTime = nearestTime
            Else
                nearestTime = CDate("2345/12/31 23:59:59")
                If nearestTime.Year <> 2345 Then
                    nearestTime = DateAdd(DateInterval.Year, AppState.CachedIndex, nearestTime)
                End If
                AppState.EndTime = nearestTime
            End If

            ' The command time follows the same rule as the end time, with its own far-future
            ' fallback.
            If nearestCommandTime > Now Then
                AppState.StartedAt = nearestCommandTime
            Else
                nearestCommandTime = CDate("2345/12/31 23:59:59")
                If nearestCommandTime.Year <> 2345 Then
                    nearestCommandTime = DateAdd(DateInterval.Year, AppState.CachedIndex, nearestCommandTime)
                End If
                AppState.StartedAt = nearestCommandTime
            End If
        Next

        If previousEnd <> AppState.EndTime Then
            Label14.Text = formatTimestamp(AppState.EndTime)
            Label14.Refresh()
        End If
    End Sub

    ''' <summary>
    ''' Each of the four loops checks a stored index against the list it points into, comparing
    ''' titles. The icon and category loops also check the rule's IsActive flag. On a mismatch the
    ''' index is re-found by title. Afterward the entries, playback and schedule are refreshed
    ''' unless SkipNameCheck is set.
    ''' </summary>
    Public Sub ResolveReferences()
        Dim argIdx As Integer
        For argIdx = 0 To AppState.SelectedEntries.Length - 1
            Dim mismatch As Boolean = False
            Dim argText As String = AppState.SelectedEntries(argIdx).Arguments
            Dim menuIndex As Integer = AppState.SelectedEntries(argIdx).Width
            ' An index on or past the last slot is always treated as a mismatch and searched
            ' again. For example, with five menu items a Width of 4 is searched again, and it
            ' stays 4 if item 4 has the same title.
            If menuIndex >= AppState.MenuItems.Length - 1 Then
                mismatch = True
            Else
                Dim menuName As String = AppState.MenuItems(menuIndex).Title
                If menuName <> argText Then
                    mismatch = True
                End If
            End If

            If mismatch = True Then
                Dim menuIdx As Integer
                ' The search does not stop at a match. With duplicate titles the last one
                ' wins, and with no match the stored index is left as it is.
                For menuIdx = 0 To AppState.MenuItems.Length - 1
                    Dim candidateName As String = AppState.MenuItems(menuIdx).Title
                    If argText = candidateName Then
                        AppState.SelectedEntries(argIdx).Width = menuIdx
                    End If
                Next
            End If
        Next

        Dim folderIdx As Integer
        For folderIdx = 0 To AppState.SelectedEntries.Length - 1
            Dim mismatch As Boolean = False
            Dim folderText As String = AppState.SelectedEntries(folderIdx).WorkingFolder
            Dim altIndex As Integer = AppState.SelectedEntries(folderIdx).Height
            ' The folder text is matched against the alternate menu titles, and Height holds the
            ' index. It follows the same search rule as the menu loop.
            If altIndex >= AppState.AlternateMenuItems.Length - 1 Then
                mismatch = True
            Else
                Dim altName As String = AppState.AlternateMenuItems(altIndex).Title
                If altName <> folderText Then
                    mismatch = True
                End If
            End If

            If mismatch = True Then
                Dim altIdx As Integer
                For altIdx = 0 To AppState.AlternateMenuItems.Length - 1
                    Dim candidateName As String = AppState.AlternateMenuItems(altIdx).Title
                    If folderText = candidateName Then
                        AppState.SelectedEntries(folderIdx).Height = altIdx
                    End If
                Next
            End If
        Next

        Dim iconIdx As Integer
        For iconIdx = 0 To AppState.SelectedEntries.Length - 1
            Dim mismatch As Boolean = False
            Dim iconText As String = AppState.SelectedEntries(iconIdx).IconFilePath
            Dim ruleIndex As Integer = AppState.SelectedEntries(iconIdx).PositionX
            ' PositionX must point at an active rule whose name equals IconFilePath. Either
            ' condition failing triggers a search limited to active rules.
            If ruleIndex >= AppState.ScheduleRules.Length - 1 Then
                mismatch = True
            Else
                Dim rulePrimary As Boolean = AppState.ScheduleRules(ruleIndex).IsActive
                If rulePrimary = False Then
                    mismatch = True
                End If
                Dim ruleName As String = AppState.ScheduleRules(ruleIndex).Name
                If ruleName <> iconText Then
                    mismatch = True
                End If
            End If

            If mismatch = True Then
                Dim ruleIdx As Integer
                For ruleIdx = 0 To AppState.ScheduleRules.Length - 1
                    Dim candidateName As String = AppState.ScheduleRules(ruleIdx).Name
                    Dim candidatePrimary As Boolean = AppState.ScheduleRules(ruleIdx).IsActive
                    If iconText = candidateName And candidatePrimary = True Then
                        AppState.SelectedEntries(iconIdx).PositionX = ruleIdx
                    End If
                Next
            End If
        Next

        Dim categoryIdx As Integer
        For categoryIdx = 0 To AppState.SelectedEntries.Length - 1
            Dim mismatch As Boolean = False
            Dim categoryText As String = AppState.SelectedEntries(categoryIdx).Category
            Dim ruleIndex As Integer = AppState.SelectedEntries(categoryIdx).PositionY
            If ruleIndex >= AppState.ScheduleRules.Length - 1 Then
                mismatch = True
            Else
                Dim rulePrimary As Boolean = AppState.ScheduleRules(ruleIndex).IsActive
                ' PositionY must point at an inactive rule whose name equals Category, which is
                ' the opposite of the PositionX check.
                If rulePrimary = True Then
                    mismatch = True
                End If
                Dim ruleName As String = AppState.ScheduleRules(ruleIndex).Name
                If ruleName <> categoryText Then
                    mismatch = True
                End If
            End If

            If mismatch = True Then
                Dim ruleIdx As Integer
                For ruleIdx = 0 To AppState.ScheduleRules.Length - 1
                    Dim candidateName As String = AppState.ScheduleRules(ruleIdx).Name
                    Dim candidatePrimary As Boolean = AppState.ScheduleRules(ruleIdx).IsActive
                    If FourthTextBox.Text = candidateName Then
                        ruleIdx = ruleIdx
                    End If
                    ' Only inactive rules with the same name are accepted. As in the other loops,
                    ' the last match wins and no match leaves PositionY unchanged.
                    If categoryText = candidateName And candidatePrimary = False Then
                        AppState.SelectedEntries(categoryIdx).PositionY = ruleIdx
                    End If
                Next
            End If
        Next

        ' When SkipNameCheck is set, only the indexes are repaired and the refresh steps that
        ' follow are not run.
        If SkipNameCheck = True Then
            Exit Sub
        End If

        RefreshEntries()
        ResetEntryStates()
        ResumePlayback()
        RefreshSchedule()
    End Sub

End Class

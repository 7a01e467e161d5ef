Option Explicit On
Imports System.IO

Partial Public Class MainForm2
    Inherits System.Windows.Forms.Form

    Public Sub SyncEntriesFromInputs()
        ' Returns without change once the rule array's last index exceeds
        ' AppState.RefreshIntervalMs.
        If AppState.ScheduleRules.Length - 1 > AppState.RefreshIntervalMs Then
            Exit Sub
        End If
        Dim foundActive As Boolean = False
        Dim foundInactive As Boolean = False
        Dim activeText As String = ThirdTextBox.Text
        Dim ruleName As String
        Dim lastIndex As Integer

        ' Active and inactive rules are separate namespaces. A name is appended to a list only
        ' when no rule with the same active flag already has it.
        For i As Integer = 0 To AppState.ScheduleRules.Length - 1
            If AppState.ScheduleRules(i).IsActive Then
                ruleName = AppState.ScheduleRules(i).Name
                If ruleName = activeText Then
                    foundActive = True
                End If
            End If
        Next
        If Not foundActive Then
            lastIndex = AppState.ScheduleRules.Length - 1
            ' ReDim Preserve grows the array by one and keeps the existing rules.
            ReDim Preserve AppState.ScheduleRules(lastIndex + 1)
            lastIndex = lastIndex + 1
            AppState.ScheduleRules(lastIndex).IsActive = True
            AppState.ScheduleRules(lastIndex).Name = activeText
            Call UpdateRuleList(0)
        End If

        Dim inactiveText As String = FourthTextBox.Text
        For i As Integer = 0 To AppState.ScheduleRules.Length - 1
            If Not AppState.ScheduleRules(i).IsActive Then
                ruleName = AppState.ScheduleRules(i).Name
                If ruleName = inactiveText Then
                    foundInactive = True
                End If
            End If
        Next
        If Not foundInactive Then
            lastIndex = AppState.ScheduleRules.Length - 1
            ReDim Preserve AppState.ScheduleRules(lastIndex + 1)
            lastIndex = lastIndex + 1
            AppState.ScheduleRules(lastIndex).IsActive = False
            AppState.ScheduleRules(lastIndex).Name = inactiveText
            Call UpdateRuleList(0)
        End If

        Call RefreshEntries2()
        Call SkipToNext()
        Call CheckDuplicateNames()

        ' Indices are looked up only after RefreshEntries2, SkipToNext and CheckDuplicateNames
        ' have run, so they refer to the array as it stands after those calls.
        Dim firstText As String = ThirdTextBox.Text
        For i As Integer = 0 To AppState.ScheduleRules.Length - 1
            If AppState.ScheduleRules(i).IsActive Then
                ruleName = AppState.ScheduleRules(i).Name
                If ruleName = firstText Then
                    AppState.SnapX = i
                    AppState.ReadyCount = i
                    ' Setting i past the bound stops at the first matching rule.
                    i = AppState.ScheduleRules.Length
                End If
            End If
        Next

        Dim secondText As String = FourthTextBox.Text
        For i As Integer = 0 To AppState.ScheduleRules.Length - 1
            If Not AppState.ScheduleRules(i).IsActive Then
                ruleName = AppState.ScheduleRules(i).Name
                If ruleName = secondText Then
                    ' SnapX ends with the inactive rule's index when one matches, overwriting the
                    ' active one set above.
                    AppState.SnapX = i
                    AppState.ReadCount = i
                    i = AppState.ScheduleRules.Length
                End If
            End If
        Next

        RulePanel.Refresh()
    End Sub

    Private Sub HandleOpenClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles UpdateButton.Click
        Call OpenEditor()
    End Sub

    Public Sub OpenEditor()
        ' Text that IsBlankText reports as blank becomes an empty string before the duplicate and
        ' empty-content checks compare it.
        If AppState.TimerInstance.IsAllSpaces(ThirdTextBox.Text) Then
            ThirdTextBox.Text = ""
        End If
        If AppState.TimerInstance.IsAllSpaces(FourthTextBox.Text) Then
            FourthTextBox.Text = ""
        End If

        ' On update, a duplicate only disables the button. Registration shows a message instead.
        If IsDuplicateEntry() Then
            UpdateButton.Enabled = False
            Exit Sub
        End If

        ' When all four sources are empty, there is nothing to store.
        If AppState.MenuItems(AppState.ClickCount).Title = "" AndAlso _
           AppState.AlternateMenuItems(AppState.DragStartX).Title = "" AndAlso _
           AppState.ScheduleRules(AppState.ReadyCount).Name = "" AndAlso _
           AppState.ScheduleRules(AppState.ReadCount).Name = "" Then
            UpdateButton.Enabled = False
            Exit Sub
        End If

        Dim switchText As String = AppState.AlternateMenuItems(AppState.DragStartX).Caption
        If Not ConfirmUrlRegistration("File&Switch", switchText, ThirdTextBox.Text, FourthTextBox.Text) Then
            Exit Sub
        End If

        ' IsMuted is held True only for the duration of the modal dialog.
        AppState.IsMuted = True
        Dim editForm As New ScheduleRegistrationForm
        editForm.IsNewRegistration = False
        editForm.ShowDialog()
        editForm.Dispose()
        AppState.IsMuted = False

        ' Nothing is stored unless AppState.IsOffsetApplied is set once the dialog has closed.
        If Not AppState.IsOffsetApplied Then Exit Sub

        DirtyTimeList = True
        ' The auto-update timer stays off for the whole store and refresh sequence and is switched
        ' back on at the end.
        AutoUpdateTimer.Enabled = False
        ' This must run before StoreCurrentRecord, because it sets ReadyCount and ReadCount, which
        ' StoreCurrentRecord uses to pick the icon and category rules.
        Call SyncEntriesFromInputs()
        Call StoreCurrentRecord()
        Call SetAllExpiryDates()
        Call SelectEntry(AppState.SelectedRow)
        Call SyncTrackAssignments()
        Call ResumePlayback()
        Call RefreshSchedule()
        PictureBoxRec.Refresh()
        Call ResetState()
        _pendingState = True
        NeedsRefresh = True
        DirtyFirstList = True
        DirtySecondList = True
        DirtyTimeList = True
        AutoUpdateTimer.Enabled = True

        ' Raising RepeatLimit from 18 to 19 makes this branch run once for that value, so
        ' ShowNavigationStep is called at most once from here.
        If AppState.IsChanged AndAlso AppState.RepeatLimit = 18 Then
            AppState.RepeatLimit = 19
            Call ShowNavigationStep()
        End If
    End Sub

    Public Sub StoreCurrentRecord()
        ' The entry at SelectedRow is overwritten in place, and no slot is added.
        Dim index As Integer = AppState.SelectedRow
        With AppState.SelectedEntries(index)
            .Width = AppState.ClickCount
            .Height = AppState.DragStartX
            .AlphaLevel = CByte(AppState.OpenCount)
            .UsageCount = AppState.LastOpenedTime.Hour
            .Rank = AppState.LastOpenedTime.Minute
            .SortIndex = AppState.LastOpenedTime.Second
            .Position = ExtraFirst
            .RunDuration = Day
        End With
        With AppState.SelectedEntries(index)
            .Arguments = AppState.MenuItems(AppState.ClickCount).Title
            .Title = AppState.MenuItems(AppState.ClickCount).Path
            .WorkingFolder = AppState.AlternateMenuItems(AppState.DragStartX).Title
            .Path = AppState.AlternateMenuItems(AppState.DragStartX).Path
            .HotkeyText = AppState.AlternateMenuItems(AppState.DragStartX).Caption
            .IsPinned = AppState.IsHookInstalled
            .PositionX = AppState.ReadyCount
            .IconFilePath = AppState.ScheduleRules(AppState.ReadyCount).Name
            .PositionY = AppState.ReadCount
            .Category = AppState.ScheduleRules(AppState.ReadCount).Name
            .Description = AppState.ScheduleRules(AppState.ReadyCount).Comment
            .Label = AppState.ScheduleRules(AppState.ReadCount).Comment
            ' The icon is cloned so the entry keeps its own bitmap, independent of the menu item's
            ' picture.
            .IconImage = CType(AppState.MenuItems(AppState.ClickCount).NormalBitmap.Clone(), Bitmap)
            .ThumbnailImage = AppState.AlternateMenuItems(AppState.DragStartX).NormalBitmap
            .IsHiddenEntry = True
        End With
        ' IsHiddenEntry stays True when either path exists on disk. It becomes False only when
        ' neither exists.
        If Not File.Exists(AppState.SelectedEntries(index).Arguments) AndAlso Not File.Exists(AppState.SelectedEntries(index).WorkingFolder) Then
            AppState.SelectedEntries(index).IsHiddenEntry = False
        End If

        _dataChanged = True
        ' Entries are sorted before saving, so the stored order is the sorted order.
        AppState.TimerInstance.RebuildSortOrder()
        AppState.TimerInstance.ApplySortMode()
        NeedsRefresh = True
        Call ResolveReferences()
        Call ResumePlayback()
        Call RefreshSchedule()
        PictureBoxRec.Refresh()
        Call ResetState()
    End Sub

    Private Sub HandleRegisterClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles AddButton.Click
        Call RegisterNewEntry()
    End Sub

    Public Sub RegisterNewEntry()
        If AppState.TimerInstance.IsAllSpaces(ThirdTextBox.Text) Then
            ThirdTextBox.Text = ""
        End If
        If AppState.TimerInstance.IsAllSpaces(FourthTextBox.Text) Then
            FourthTextBox.Text = ""
        End If

        If IsDuplicateEntry() Then
            Call showMessageWindow("登録Error", "同じ内容の項目がすでに存在するので登録できません")
            Exit Sub
        End If

        If AppState.MenuItems(AppState.ClickCount).Title = "" AndAlso _
           AppState.AlternateMenuItems(AppState.DragStartX).Title = "" AndAlso _
           AppState.ScheduleRules(AppState.ReadyCount).Name = "" AndAlso _
           AppState.ScheduleRules(AppState.ReadCount).Name = "" Then
            Call showMessageWindow("登録Error", "全内容がないので登録できません")
            Exit Sub
        End If

        Dim newIndex As Integer
        Dim lastIndex As Integer = AppState.SelectedEntries.Length - 1
        ' Registration is refused once the array already holds more than BlinkIntervalMs entries.
        ' With a value of 200, 200 existing entries still pass and a 201st is appended below.
        If lastIndex > AppState.BlinkIntervalMs - 1 Then
            Call showMessageWindow("登録Error", "時間項目の登録最大数を超えているので登録できません")
            Exit Sub
        End If

        Dim switchText As String
        Dim editForm As ScheduleRegistrationForm

        If lastIndex >= 100 Then
            ' These Static values belong to this form instance and start only the first time 100
            ' or more entries are reached. The warning shows once then, and again each time the
            ' last index reaches a new multiple of 50. For example, a first reach at 100 sets the
            ' threshold to 99, and 100 Mod 50 = 0 raises it to 100 and shows the warning. The
            ' indices 101 to 149 stay quiet, and 150 shows it again.
            Static _limitWarningShown As Boolean = False
            Static _warnThreshold As Integer = lastIndex - 1
            If lastIndex > _warnThreshold AndAlso lastIndex Mod 50 = 0 Then
                _warnThreshold = lastIndex
                _limitWarningShown = False
            End If

            If Not _limitWarningShown Then
                _limitWarningShown = True
                AppState.ShowInfoMessage("時刻項目登録数が増えて限界最大数に近づいています" & vbCrLf & _
                         "少し削除しないと登録できない場合があるのでご了承ください")
            End If
        End If

        switchText = AppState.AlternateMenuItems(AppState.DragStartX).Caption
        If Not ConfirmUrlRegistration("File&Switch", switchText, ThirdTextBox.Text, FourthTextBox.Text) Then
            Exit Sub
        End If

        AppState.IsMuted = True
        editForm = New ScheduleRegistrationForm
        editForm.IsNewRegistration = True
        editForm.ShowDialog()
        editForm.Dispose()
        AppState.IsMuted = False

        If Not AppState.IsOffsetApplied Then Exit Sub

        DirtyTimeList = True
        AutoUpdateTimer.Enabled = False
        Call SyncEntriesFromInputs()

        ' A slot is appended only after the dialog has been accepted and the rule indices have
        ' been synced. An earlier exit leaves the array unchanged.
        newIndex = AppState.SelectedEntries.Length - 1
        ReDim Preserve AppState.SelectedEntries(newIndex + 1)
        newIndex = newIndex + 1

        With AppState.SelectedEntries(newIndex)
            .Width = AppState.ClickCount
            .Height = AppState.DragStartX
            .AlphaLevel = CByte(AppState.OpenCount)
            .UsageCount = AppState.LastOpenedTime.Hour
            .Rank = AppState.LastOpenedTime.Minute
            .SortIndex = AppState.LastOpenedTime.Second
            AppState.SelectedEntries(newIndex).Position = ExtraFirst
            AppState.SelectedEntries(newIndex).RunDuration = Day
            .Arguments = AppState.MenuItems(AppState.ClickCount).Title
            .Title = AppState.MenuItems(AppState.ClickCount).Path
            .WorkingFolder = AppState.AlternateMenuItems(AppState.DragStartX).Title
            .Path = AppState.AlternateMenuItems(AppState.DragStartX).Path
            .HotkeyText = AppState.AlternateMenuItems(AppState.DragStartX).Caption
            .IsPinned = AppState.IsHookInstalled
            .PositionX = AppState.ReadyCount
            .IconFilePath = AppState.ScheduleRules(AppState.ReadyCount).Name
            .PositionY = AppState.ReadCount
            .Category = AppState.ScheduleRules(AppState.ReadCount).Name
            .Description = AppState.ScheduleRules(AppState.ReadyCount).Comment
            .Label = AppState.ScheduleRules(AppState.ReadCount).Comment
            .IconImage = CType(AppState.MenuItems(AppState.ClickCount).NormalBitmap.Clone(), Bitmap)
            ' The thumbnail is cloned here, so the new entry owns both bitmaps.
            AppState.SelectedEntries(newIndex).ThumbnailImage = CType(AppState.AlternateMenuItems(AppState.DragStartX).NormalBitmap.Clone(), Bitmap)
            .IsDefault = True
            .IsHiddenEntry = True
        End With
        If Not File.Exists(AppState.SelectedEntries(newIndex).Arguments) AndAlso Not File.Exists(AppState.SelectedEntries(newIndex).WorkingFolder) Then
            AppState.SelectedEntries(newIndex).IsHiddenEntry = False
        End If

        _dataChanged = True
        ' SelectedRow is set before SelectEntry so that the redirect to SelectedRow after a data
        ' change lands on the new entry.
        AppState.SelectedRow = newIndex
        Call SelectEntry(newIndex)
        NeedsRefresh = True
        Call ResolveReferences()
        Call SyncTrackAssignments()
        Call ResumePlayback()
        Call RefreshSchedule()
        PictureBoxRec.Refresh()
        Call ResetState()
        _pendingState = True
        NeedsRefresh = True
        DirtyFirstList = True
        DirtySecondList = True
        DirtyTimeList = True
        AutoUpdateTimer.Enabled = True

        ' Raising RepeatLimit from 15 to 16 makes this branch fire only once for that value.
        If AppState.IsChanged AndAlso AppState.RepeatLimit = 15 Then
            AppState.RepeatLimit = 16
            Call ShowNavigationStep()
        End If
    End Sub

    Public Sub SelectEntry(ByVal index As Object)
        CurrentIndex = CInt(index)
        Call RefreshDisplay()
        ' An emptied list is selected at -1, which holds no entry.
        If CInt(index) >= 0 Then
            AppState.SelectedEntries(CInt(index)).SourcePath = AuxText
            AppState.SelectedEntries(CInt(index)).TargetPath = AuxTitle
        End If
        AppState.TimerInstance.RebuildSortOrder()
        AppState.TimerInstance.ApplySortMode()

        ' After a data change the schedule is rebuilt, and the index is redirected to SelectedRow,
        ' because the entry may sit at a different position after sorting.
        If _dataChanged Then
            Call ResetSchedule()
            Call RefreshSchedule()
            If index <> AppState.SelectedRow Then
                index = AppState.SelectedRow
            End If
            _dataChanged = False
        End If

        Dim targetPos As Integer
        Dim foundIndex As Integer
        Dim distance As Integer
        Dim stepSize As Integer
        Dim direction As Single
        Dim startPos As Integer
        Dim i As Integer
        Dim entryIndex As Integer
        Dim pos As Single

        ' Maps the entry index to its display slot through WindowBoundsList. This loop is bounded
        ' by SelectedEntries.Length, so WindowBoundsList needs at least that many elements. If no
        ' slot matches, foundIndex stays 0 and the view scrolls to the top.
        For i = 0 To AppState.SelectedEntries.Length - 1
            entryIndex = AppState.WindowBoundsList(i).HeightValue
            If entryIndex = index Then
                foundIndex = i
                ' Setting i past the bound ends the loop at the first match.
                i = AppState.SelectedEntries.Length
            End If
        Next

        ' The scroll timer is stopped while the loop below moves SelectedColumn directly. It is
        ' restarted afterwards only when _isIdle is False.
        ScrollTimer.Enabled = False
        ' Clamps an index past the end to the last entry.
        If index > AppState.SelectedEntries.Length - 1 Then
            index = AppState.SelectedEntries.Length - 1
        End If
        AppState.SelectedRow = CInt(index)
        If index < 0 Then
            AppState.SelectedRow = foundIndex
            AppState.SelectedRow = AppState.SelectedEntries.Length - 1
        End If

        AppState.Offset = 0
        AppState.DropIndex = 0
        AppState.ScrollOffset = 0
        AppState.HoverIndex = 0

        ' The target is in panel units: display slot times GridSize. For example, slot 5 with a
        ' GridSize of 20 scrolls to 100.
        targetPos = foundIndex * AppState.GridSize
        startPos = AppState.SelectedColumn
        distance = Math.Abs(startPos - targetPos)
        If distance < AppState.GridSize * 2 Then
            stepSize = 1
        ElseIf distance < AppState.GridSize * 10 Then
            stepSize = CInt(distance / AppState.GridSize)
        Else
            stepSize = CInt(distance / 100)
        End If
        ' Repaints happen every distance / 50 positions, with a minimum of 2. For example, a
        ' distance of 400 repaints every 8 units, about 50 frames, and a distance of 60 rounds to
        ' 1 and is raised to 2. CInt rounds halves to even.
        stepSize = CInt(distance / 50)
        If stepSize <= 2 Then
            stepSize = 2
        End If

        If AppState.SelectedColumn <= targetPos Then
            direction = 1.0F
        Else
            direction = -1.0F
        End If

        ' The Single counter moves one unit per pass toward the target, and the sign of direction
        ' keeps the loop running that way. When start and target are equal, the body runs once.
        For pos = startPos To targetPos Step direction
            AppState.SelectedColumn = CInt(pos)
            If pos Mod stepSize = 0 Then
                PictureBoxRec.Refresh()
            End If
        Next

        If Not _isIdle Then
            ScrollTimer.Enabled = True
        End If
        ' This last repaint shows the final position even when the target is not a multiple of
        ' stepSize.
        PictureBoxRec.Refresh()
    End Sub

    ''' <summary>
    ''' This returns True when an entry has the same time fields, icon name and category as the
    ''' current inputs. File paths and comments do not take part. Position and RunDuration count
    ''' only when OpenCount is 12. An empty list returns False.
    ''' </summary>
    Public Function IsDuplicateEntry() As Boolean
        Dim entryIndex As Integer = AppState.SelectedEntries.Length - 1
        Dim isSame As Boolean
        For i As Integer = 0 To AppState.SelectedEntries.Length - 1
            isSame = True
            entryIndex = i
            If AppState.SelectedEntries(entryIndex).Width <> AppState.ClickCount Then
                isSame = False
            ElseIf AppState.SelectedEntries(entryIndex).Height <> AppState.DragStartX Then
                isSame = False
            ElseIf AppState.SelectedEntries(entryIndex).AlphaLevel <> AppState.OpenCount Then
                isSame = False
            ElseIf AppState.SelectedEntries(entryIndex).UsageCount <> AppState.LastOpenedTime.Hour Then
                isSame = False
            ElseIf AppState.SelectedEntries(entryIndex).Rank <> AppState.LastOpenedTime.Minute Then
                isSame = False
            ElseIf AppState.SelectedEntries(entryIndex).SortIndex <> AppState.LastOpenedTime.Second Then
                isSame = False
            ElseIf AppState.SelectedEntries(entryIndex).IconFilePath <> AppState.PendingTitle Then
                isSame = False
            ElseIf AppState.SelectedEntries(entryIndex).Category <> AppState.PendingMessage Then
                isSame = False
            Else
                If AppState.OpenCount = 12 Then
                    If AppState.SelectedEntries(entryIndex).Position <> ExtraFirst Then
                        isSame = False
                        Continue For
                    End If
                    If AppState.SelectedEntries(entryIndex).RunDuration <> Day Then
                        isSame = False
                        Continue For
                    End If
                End If
                If isSame Then
                    i = AppState.SelectedEntries.Length
                    Return True
                End If
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' The order of checks matters. An exact match with a backup record disables both buttons. A
    ''' match on the field named by kind disables only Register. A startup entry disables Update. An
    ''' invalid path disables both.
    ''' </summary>
    Private Sub UpdateButtonStates(ByVal kind As Integer)
        Dim hasMatch As Boolean
        Dim fullMatch As Boolean = CBool(FindExistingRecord("_Recに完全一致ならEnabledFalse"))
        If fullMatch Then
            UpdateButton.Enabled = False
            AddButton.Enabled = False
            Exit Sub
        End If
        UpdateButton.Enabled = True

        hasMatch = HasMatchingEntry(kind)
        If hasMatch Then
            AddButton.Enabled = False
            Exit Sub
        End If
        AddButton.Enabled = True

        If AppState.SelectedEntries(AppState.SelectedRow).IsStartup Then
            UpdateButton.Enabled = False
        End If

        Dim itemPath As String
        Dim isValid As Boolean = False
        If AppState.ClickCount <= AppState.MenuItems.Length - 1 Then
            itemPath = AppState.MenuItems(AppState.ClickCount).Title
            ' An empty path counts as valid here. Otherwise it must be an existing file.
            If itemPath = "" OrElse File.Exists(itemPath) Then
                isValid = True
            End If
        End If
        If Not isValid Then
            UpdateButton.Enabled = False
            AddButton.Enabled = False
        End If

        isValid = False
        If AppState.DragStartX <= AppState.AlternateMenuItems.Length - 1 Then
            itemPath = AppState.AlternateMenuItems(AppState.DragStartX).Title
            ' This path may also be an existing directory.
            If itemPath = "" OrElse File.Exists(itemPath) OrElse Directory.Exists(itemPath) Then
                isValid = True
            End If
        End If
        If Not isValid Then
            UpdateButton.Enabled = False
            AddButton.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' kind selects a cheap field test from 0 to 4 before the full comparison. Any other value
    ''' matches nothing and returns False.
    ''' </summary>
    Private Function HasMatchingEntry(ByVal kind As Integer) As Boolean
        Dim entryIndex As Integer = AppState.SelectedEntries.Length - 1
        Dim matched As Boolean
        Dim sameTime As Boolean
        For i As Integer = 0 To AppState.SelectedEntries.Length - 1
            matched = False
            entryIndex = i
            Select Case kind
                Case 0
                    If AppState.SelectedEntries(entryIndex).Width = AppState.ClickCount Then
                        matched = MatchesCurrentEntry(entryIndex)
                    End If
                Case 1
                    If AppState.SelectedEntries(entryIndex).Height = AppState.DragStartX Then
                        matched = MatchesCurrentEntry(entryIndex)
                    End If
                Case 2
                    sameTime = True
                    If AppState.SelectedEntries(entryIndex).AlphaLevel <> AppState.OpenCount Then
                        sameTime = False
                    End If
                    If AppState.SelectedEntries(entryIndex).UsageCount <> AppState.LastOpenedTime.Hour Then
                        sameTime = False
                    End If
                    If AppState.SelectedEntries(entryIndex).Rank <> AppState.LastOpenedTime.Minute Then
                        sameTime = False
                    End If
                    If AppState.SelectedEntries(entryIndex).SortIndex <> AppState.LastOpenedTime.Second Then
                        sameTime = False
                    End If
                    ' The entry's AlphaLevel has already been compared with OpenCount, so this is
                    ' the same 12 test that MatchesCurrentEntry uses.
                    If AppState.SelectedEntries(entryIndex).AlphaLevel = 12 Then
                        If AppState.SelectedEntries(entryIndex).Position <> ExtraFirst Then
                            sameTime = False
                        End If
                        If AppState.SelectedEntries(entryIndex).RunDuration <> Day Then
                            sameTime = False
                        End If
                    End If
                    If sameTime Then
                        matched = MatchesCurrentEntry(entryIndex)
                    End If
                Case 3
                    If AppState.SelectedEntries(entryIndex).IconFilePath = AppState.PendingTitle Then
                        matched = MatchesCurrentEntry(entryIndex)
                    End If
                Case 4
                    If AppState.SelectedEntries(entryIndex).Category = AppState.PendingMessage Then
                        matched = MatchesCurrentEntry(entryIndex)
                    End If
            End Select
            If matched Then
                i = AppState.SelectedEntries.Length
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' This uses the same rule as IsDuplicateEntry, applied to one entry.
    ''' </summary>
    Private Function MatchesCurrentEntry(ByVal entryIndex As Integer) As Boolean
        Dim isSame As Boolean = True
        If AppState.SelectedEntries(entryIndex).Width <> AppState.ClickCount Then
            isSame = False
        ElseIf AppState.SelectedEntries(entryIndex).Height <> AppState.DragStartX Then
            isSame = False
        ElseIf AppState.SelectedEntries(entryIndex).AlphaLevel <> AppState.OpenCount Then
            isSame = False
        ElseIf AppState.SelectedEntries(entryIndex).UsageCount <> AppState.LastOpenedTime.Hour Then
            isSame = False
        ElseIf AppState.SelectedEntries(entryIndex).Rank <> AppState.LastOpenedTime.Minute Then
            isSame = False
        ElseIf AppState.SelectedEntries(entryIndex).SortIndex <> AppState.LastOpenedTime.Second Then
            isSame = False
        ElseIf AppState.SelectedEntries(entryIndex).IconFilePath <> AppState.PendingTitle Then
            isSame = False
        ElseIf AppState.SelectedEntries(entryIndex).Category <> AppState.PendingMessage Then
            isSame = False
        Else
            If AppState.SelectedEntries(entryIndex).AlphaLevel = 12 Then
                If AppState.SelectedEntries(entryIndex).Position <> ExtraFirst Then
                    isSame = False
                ElseIf AppState.SelectedEntries(entryIndex).RunDuration <> Day Then
                    isSame = False
                End If
            End If
            If isSame Then
                Return True
            End If
        End If
        Return False
    End Function

    ''' <summary>
    ''' If the selected entry differs from the inputs in Width, Height, icon or category and the
    ''' mode is that string, this returns False without scanning. Otherwise it reports whether any
    ''' backup record equals the selected entry, including IsPinned. The result is a boxed Boolean.
    ''' </summary>
    Private Function FindExistingRecord(ByVal mode As String) As Object
        Dim entryPinned As Boolean
        Dim entryHour As Integer, entryMinute As Integer, entrySecond As Integer
        Dim entryIcon As String, entryCategory As String
        Dim entryWidth As Integer, entryHeight As Integer, entryAlpha As Integer
        Dim found As Boolean = False

        entryWidth = AppState.SelectedEntries(AppState.SelectedRow).Width
        entryHeight = AppState.SelectedEntries(AppState.SelectedRow).Height
        entryAlpha = AppState.SelectedEntries(AppState.SelectedRow).AlphaLevel
        entryHour = AppState.SelectedEntries(AppState.SelectedRow).UsageCount
        entryMinute = AppState.SelectedEntries(AppState.SelectedRow).Rank
        entrySecond = AppState.SelectedEntries(AppState.SelectedRow).SortIndex
        entryIcon = AppState.SelectedEntries(AppState.SelectedRow).IconFilePath
        entryCategory = AppState.SelectedEntries(AppState.SelectedRow).Category
        entryPinned = AppState.SelectedEntries(AppState.SelectedRow).IsPinned

        If entryWidth = AppState.ClickCount AndAlso entryHeight = AppState.DragStartX AndAlso _
           entryIcon = AppState.PendingTitle AndAlso entryCategory = AppState.PendingMessage Then
        ElseIf mode = "_Recに完全一致ならEnabledFalse" Then
            Return found
        End If

        Dim isSame As Boolean
        Dim backupIndex As Integer
        For i As Integer = 0 To AppState.BackupEntries.Length - 1
            backupIndex = i
            isSame = True
            If AppState.BackupEntries(backupIndex).Width <> entryWidth Then
                isSame = False
            ElseIf AppState.BackupEntries(backupIndex).Height <> entryHeight Then
                isSame = False
            ElseIf AppState.BackupEntries(backupIndex).AlphaLevel <> entryAlpha Then
                isSame = False
            ElseIf AppState.BackupEntries(backupIndex).UsageCount <> entryHour Then
                isSame = False
            ElseIf AppState.BackupEntries(backupIndex).Rank <> entryMinute Then
                isSame = False
            ElseIf AppState.BackupEntries(backupIndex).SortIndex <> entrySecond Then
                isSame = False
            ElseIf AppState.BackupEntries(backupIndex).IconFilePath <> entryIcon Then
                isSame = False
            ElseIf AppState.BackupEntries(backupIndex).Category <> entryCategory Then
                isSame = False
            ElseIf AppState.BackupEntries(backupIndex).IsPinned <> entryPinned Then
                isSame = False
            ElseIf AppState.BackupEntries(backupIndex).AlphaLevel = 12 Then
                If AppState.BackupEntries(backupIndex).Position <> ExtraFirst Then
                    isSame = False
                ElseIf AppState.BackupEntries(backupIndex).RunDuration <> Day Then
                    isSame = False
                End If
            End If
            ' The scan does not stop early, but the result is the same as stopping at the first
            ' match.
            If isSame Then
                found = True
            End If
        Next
        Return found
    End Function

    Private Sub RemoveDuplicateEntries()
        Dim savedDay As Integer, savedExtra As Integer, savedReady As Integer, savedRead As Integer
        Dim savedClick As Integer = AppState.ClickCount
        Dim savedDrag As Integer = AppState.DragStartX
        Dim savedRow As Integer
        Dim savedTime As DateTime
        Dim savedOpen As Integer = AppState.OpenCount
        savedRow = AppState.SelectedRow
        savedTime = AppState.LastOpenedTime
        savedReady = AppState.ReadyCount
        savedRead = AppState.ReadCount
        savedExtra = ExtraFirst
        savedDay = Day

        Dim duplicateFound As Boolean
        ' After each match, the scan restarts from the top, and it ends only when a whole pass
        ' finds no pair. Stopping therefore depends on RunEntry leaving the array without that
        ' pair.
        Do
            duplicateFound = False
            For i As Integer = 0 To AppState.SelectedEntries.Length - 1
                ' Starting j at i with i <> j checks each pair once. The later entry of the pair,
                ' j, is the one selected.
                For j As Integer = i To AppState.SelectedEntries.Length - 1
                    If i <> j AndAlso _
                       AppState.SelectedEntries(i).Width = AppState.SelectedEntries(j).Width AndAlso _
                       AppState.SelectedEntries(i).Height = AppState.SelectedEntries(j).Height AndAlso _
                       AppState.SelectedEntries(i).AlphaLevel = AppState.SelectedEntries(j).AlphaLevel AndAlso _
                       AppState.SelectedEntries(i).UsageCount = AppState.SelectedEntries(j).UsageCount AndAlso _
                       AppState.SelectedEntries(i).Rank = AppState.SelectedEntries(j).Rank AndAlso _
                       AppState.SelectedEntries(i).SortIndex = AppState.SelectedEntries(j).SortIndex AndAlso _
                       AppState.SelectedEntries(i).PositionX = AppState.SelectedEntries(j).PositionX AndAlso _
                       AppState.SelectedEntries(i).PositionY = AppState.SelectedEntries(j).PositionY AndAlso _
                       AppState.SelectedEntries(i).Position = AppState.SelectedEntries(j).Position AndAlso _
                       AppState.SelectedEntries(i).RunDuration = AppState.SelectedEntries(j).RunDuration Then
                        AppState.SelectedRow = j
                        Call RunEntry("ダブりから")
                        duplicateFound = True
                        Exit For
                    End If
                Next
                If duplicateFound Then Exit For
            Next
        Loop While duplicateFound

        AppState.ClickCount = savedClick
        AppState.DragStartX = savedDrag
        AppState.OpenCount = savedOpen
        AppState.LastOpenedTime = savedTime
        AppState.ReadyCount = savedReady
        AppState.ReadCount = savedRead
        ExtraFirst = savedExtra
        Day = savedDay
        If savedRow > AppState.SelectedEntries.Length - 1 Then
            savedRow = AppState.SelectedEntries.Length - 1
        End If
        AppState.SelectedRow = savedRow
    End Sub

End Class

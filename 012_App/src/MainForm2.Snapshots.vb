' Keeps named copies of the files in AppState.StartTimeLogFolder as snapshot folders under
' BasePath, and also lists the folders under LegacyBasePath in the combo box with a "旧:" prefix.
' RefreshPresetList fills the combo box and preselects the newest folder; when nothing is listed
' it makes a first snapshot through SavePreset. LoadPreset copies a chosen folder back into the
' live folder, then rebuilds and reapplies every setting with the timers held off.
' OnOverwriteClick and SavePreset copy the live files out, and DeletePreset removes one folder or
' all of them, with retries. Which delete mode runs depends on the _isClickOnLeft flag that
' OnDeleteAreaMouseDown sets before each click.
Option Strict On

Partial Public Class MainForm2
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Rebuilds the combo box and tracks the most recently written folder. If nothing can be
    ''' listed, it creates BasePath and saves a first snapshot named after today's date, so the list
    ''' is never left empty.
    ''' </summary>
    Public Sub RefreshPresetList()
        SelectionComboBox.Items.Clear()
        If System.IO.Directory.Exists(BasePath) Then
            Dim folders() As String = System.IO.Directory.GetDirectories(BasePath)
            ' Starting the search 100 years in the past means any real folder time is newer, so
            ' the first folder always becomes the candidate.
            Dim newestTime As Date = Now
            newestTime = DateAdd(DateInterval.Year, -100, newestTime)
            Dim newestName As String = ""
            Dim folderIndex As Integer
            For folderIndex = 0 To folders.Length - 1
                Dim folderPath As String = folders(folderIndex)
                Dim folderName As String = System.IO.Path.GetFileName(folderPath)
                SelectionComboBox.Items.Add(folderName)
                Dim writeTime As Date = System.IO.Directory.GetLastWriteTime(folderPath)
                If newestTime < writeTime Then
                    newestTime = writeTime
                    newestName = folderName
                End If
            Next
            ' Legacy folders are scanned only inside the BasePath check, so they are not listed
            ' when BasePath itself is missing. The prefixed name is stored as the candidate, so
            ' SelectedItem matches the text that was added.
            If System.IO.Directory.Exists(LegacyBasePath) Then
                Dim legacyFolders() As String = System.IO.Directory.GetDirectories(LegacyBasePath)
                Dim legacyIndex As Integer
                For legacyIndex = 0 To legacyFolders.Length - 1
                    Dim legacyPath As String = legacyFolders(legacyIndex)
                    Dim itemName As String = "旧:" & System.IO.Path.GetFileName(legacyPath)
                    SelectionComboBox.Items.Add(itemName)
                    Dim legacyTime As Date = System.IO.Directory.GetLastWriteTime(legacyPath)
                    If newestTime < legacyTime Then
                        newestTime = legacyTime
                        newestName = itemName
                    End If
                Next
            End If
            If newestName <> "" Then SelectionComboBox.SelectedItem = newestName
            ' The action buttons are only switched on here. With one item they keep whatever state
            ' they had before, and DeletePreset is what switches them off.
            If SelectionComboBox.Items.Count >= 2 Then
                SelectionComboBox.Enabled = True
                SeventhActionButton.Enabled = True
                FifthActionButton.Enabled = True
                FourthActionButton.Enabled = True
                EighthActionButton.Enabled = True
            End If
            ' Reaching the lines below means BasePath was missing or no folder of either kind was
            ' found.
            If SelectionComboBox.Items.Count > 0 Then Exit Sub
        End If
        If System.IO.Directory.Exists(BasePath) = False Then System.IO.Directory.CreateDirectory(BasePath)
        SelectionComboBox.Enabled = False
        ' Each part is left-padded and then cut from the right. For example, month 3 gives
        ' "00003", cut to "03", and the whole name looks like yyyy_MM_dd followed by the "※"
        ' marker text.
        NameTextBox.Text = Strings.Right("0000" & Now.Year, 4) & "_" & Strings.Right("0000" & Now.Month, 2) & "_" & Strings.Right("0000" & Now.Day, 2) & "※初回保存"
        ' The five-character first-save suffix is cut off by length and a different suffix is
        ' appended, so this only works while the suffix above stays exactly five characters.
        If _hasPendingSave Then NameTextBox.Text = Strings.Left(NameTextBox.Text, Len(NameTextBox.Text) - 5) & "※旧Ver退避"

        If AppState.AutoSaveEnabled = False Then
            ' The name is cut just before the first "※". The date part is 10 characters, so InStr
            ' returns 11, Left keeps 10 characters, and the new suffix is appended.
            NameTextBox.Text = Strings.Left(NameTextBox.Text, InStr(NameTextBox.Text, "※") - 1) & "※保存"
        End If
        ' SavePreset adds the new name to the combo box, so index 0 exists afterwards unless the
        ' save failed.
        SavePreset()
        If SelectionComboBox.Items.Count > 0 Then SelectionComboBox.SelectedIndex = 0
        _hasPendingSave = False
    End Sub

    ''' <summary>
    ''' Every early Exit Sub in LoadPreset returns here, so the tab control is always re-enabled,
    ''' except when the restore path ends the process.
    ''' </summary>
    Private Sub OnLoadButtonClick(ByVal sender As Object, ByVal e As EventArgs) Handles EighthActionButton.Click
        MainTabControl.Enabled = False
        LoadPreset()
        MainTabControl.Enabled = True
    End Sub

    ''' <summary>
    ''' Checks the chosen folder and copies its files over the live ones, then clears the in-memory
    ''' state and rebuilds it from disk. It pushes the reloaded values into the controls and repairs
    ''' the menu data. The confirmation and completion prompts are skipped while _isRecovered is
    ''' set, and _isRecovered is cleared near the end.
    ''' </summary>
    Private Sub LoadPreset()
        Dim reloadManual As Boolean
        Dim fileIndex As Integer, folderName As String, isLegacy As Boolean, files As String()
        Dim folderPath As String, displayName As String, fileName As String, targetPath As String, message As String
        Dim savedOpacity As Single = AppState.CpuGadgetInstance.OpacityValue
        If _isRecovered = False Then
            message = "現在の設定を消して「" & SelectionComboBox.SelectedItem.ToString & "」の設定を読み込みますか"
            If AppState.ShowMessage(message, MsgBoxStyle.YesNo) = MsgBoxResult.No Then Exit Sub

        End If
        isLegacy = False
        folderName = SelectionComboBox.SelectedItem.ToString
        folderPath = BasePath & "\" & folderName
        ' A "旧:" prefix sends the lookup to LegacyBasePath. Mid from position 3 removes the two
        ' prefix characters, so "旧:abc" becomes "abc".
        If Mid(folderName, 1, 2) = "旧:" Then
            folderName = Mid(folderName, 3, Len(folderName) - 2)
            folderPath = LegacyBasePath & "\" & folderName
            isLegacy = True
        End If
        displayName = SelectionComboBox.SelectedItem.ToString
        If System.IO.Directory.Exists(folderPath) = False Then
            AppState.ShowInfoMessage("「" & displayName & "」　フォルダが読み込めません")
            Exit Sub
        End If
        files = System.IO.Directory.GetFiles(folderPath)
        Dim fileCount As Integer = 0
        ' Each of the five required file names adds one to the count. Any other files are ignored
        ' here, but they are still copied below.
        For fileIndex = 0 To files.Length - 1
            fileName = System.IO.Path.GetFileName(files(fileIndex))
            If fileName <> "" Then
                If fileName = AppState.ExeFileStoreName Then fileCount += 1
                If fileName = AppState.NormalFileStoreName Then fileCount += 1
                If fileName = AppState.SwitchFileStoreName Then fileCount += 1
                If fileName = AppState.RecordFileStoreName Then fileCount += 1

                If fileName = "起動時刻管理設定.dat" Then fileCount += 1
            End If
        Next

        ' Exactly five matches are needed. A folder missing one required file scores 4 and the
        ' load stops before anything is overwritten.
        If fileCount <> 5 Then AppState.ShowInfoMessage("保存項目内の保存ファイルが全て揃っていません" & vbCrLf & "他の保存項目を選択してやり直してみて下さい") : Exit Sub
        AppState.IsConfirmed = True
        OriginalName = CStr(SelectionComboBox.SelectedItem)
        ' If a copy fails, some live files may already be replaced. The catch reloads entries and
        ' schedules from what is on disk, then restores startup settings before reporting the
        ' failure.
        Try
            For fileIndex = 0 To files.Length - 1
                targetPath = AppState.StartTimeLogFolder & "\" & System.IO.Path.GetFileName(files(fileIndex))
                FileCopy(files(fileIndex), targetPath)
            Next
        Catch ex As Exception
            RefreshEntries()
            ResetEntryStates()
            ResumePlayback()
            RefreshSchedule()
            AppState.StartupSettingsInstance.RestoreSettings()
            ShowMessageForm("名前読み込み", "「" & displayName & "」" & vbCrLf & vbCrLf & "読み込みに失敗しました")
            AppState.IsConfirmed = False
            Exit Sub
        End Try
        ' The three timers' enabled states are saved and all three are stopped while state is
        ' rebuilt. They are set back to the saved values after the controls are refreshed.
        Dim clockEnabled As Boolean = ClockTimer.Enabled, refreshEnabled As Boolean = RefreshTimer.Enabled, pollEnabled As Boolean = PollTimer.Enabled
        ClockTimer.Enabled = False : RefreshTimer.Enabled = False : PollTimer.Enabled = False
        ' Each array is resized to one element (index 0 only), which drops all old entries before
        ' ReloadEntries fills them again.
        ReDim AppState.MenuItems(0) : ReDim AppState.AlternateMenuItems(0) : ReDim AppState.ScheduleRules(0) : ReDim AppState.SelectedEntries(0)
        AppState.ClickCount = 0 : AppState.DragStartX = 0 : AppState.SnapX = 0 : AppState.SelectedRow = 0
        ReloadEntries() : SaveSettings() : PausePlayback() : ClearSchedule()

        Threading.Thread.Sleep(100)
        _isApplying = True
        LoadAndVerifyExeList()
        ResolveAppPaths()
        AppState.ScheduleEngineInstance.ClearResults()
        AppState.ScheduleEngineInstance.RefreshSchedule()
        RefreshEntries()
        ResetEntryStates()
        ResumePlayback()
        RefreshSchedule()
        ' This resets all the drag, snap and selection counters and _loadStep together, so no
        ' position from before the load survives into the reloaded state.
        AppState.ScaleFactor = 0 : AppState.DragStartY = 0 : AppState.SnapY = 0 : AppState.SelectedColumn = 0 : AppState.ClickCount = 0 : AppState.DragStartX = 0 : AppState.SnapX = 0 : AppState.SelectedRow = 0 : _loadStep = 0
        AppState.TimerInstance.StopTimers()
        AppState.TimerInstance.ResetCounters()
        RefreshEntries2()
        AppState.TimerInstance.StartTimers()
        _isInitialized = True : _isReady = True
        SharedState.TileColumns = 0
        AppState.StartupSettingsInstance.ReloadSettings()
        savedOpacity = AppState.CpuGadgetInstance.OpacityValue
        _isApplying = False

        UpdateManualLink(reloadManual)
        AppState.TimerInstance.SuspendTimers()
        AppState.TimerInstance.StopTimers()
        AppState.TimerInstance.ResetCounters()

        AppState.TimerInstance.ResumeTimers()
        AppState.TimerInstance.StartTimers()

        Try
            ' SampleCount picks the radio button: 0 selects the third, 4 the first, 1 the fifth, 2
            ' the sixth and 3 the fourth. Any other value leaves the radio buttons as they are.
            Select Case AppState.SampleCount
                Case 0
                    ThirdRadioButton.Checked = True
                Case 4
                    FirstRadioButton.Checked = True
                Case 1
                    FifthRadioButton.Checked = True
                Case 2
                    SixthRadioButton.Checked = True
                Case 3
                    FourthRadioButton.Checked = True
            End Select
            AppState.TimerInstance.UpdateIntervals() : AppState.TimerInstance.UpdateModes()
            FirstNumericUpDown.Value = CDec(AppState.IntervalSeconds)
            SecondNumericUpDown.Value = CDec(AppState.WarningSeconds)
            FirstCheckBox.Checked = AppState.IsWarningShown
            If AppState.IsLocked Then SecondCheckBox.Checked = True
            FifthCheckBox.Checked = AppState.IsSilent
            FourthCheckBox2.Checked = AppState.UseSystemTray
            If AppState.IsSilent = False Then Me.ShowInTaskbar = False
            ToolTip.Active = AppState.ShowBalloon
            ThirdCheckBox.Checked = AppState.ShowBalloon
            EnableOptionCheckBox.Checked = AppState.IsResizable
            VerboseCheckBox.Checked = AppState.ConfirmOnExit
            ' The gadget is forced to opacity 1 while _isFullyOpaque is set. The flag is cleared
            ' and ApplyOpacity is called again at the end of the load.
            _isFullyOpaque = True
            savedOpacity = AppState.CpuGadgetInstance.OpacityValue
            AppState.CpuGadgetInstance.OpacityValue = CType(1, Single)
            SyncControlsFromSettings()
            ApplyScreenPosition()
            ApplyScreenPosition()
            SyncViewModeSelection()
            AppState.CpuGadgetInstance.TopMost = True
            AppState.CpuGadgetInstance.Refresh()
        Catch ex1 As Exception
            folderPath = AppState.StartTimeLogFolder & "\予備"
            files = System.IO.Directory.GetFiles(folderPath)
            Try
                For fileIndex = 0 To files.Length - 1
                    fileName = files(fileIndex)
                    targetPath = AppState.StartTimeLogFolder & "\" & System.IO.Path.GetFileName(files(fileIndex))
                    FileCopy(fileName, targetPath)
                Next

                System.IO.Directory.SetLastWriteTime(folderPath, Now)
            Catch ex2 As Exception
            End Try
            AppState.ShowMessage("「" & displayName & "」" & vbCrLf & vbCrLf & "読み込みに失敗しましたデータが修復できないので強制終了します", MsgBoxStyle.OkOnly, "名前読み込み")
            TrayIcon.Dispose()
            End
        End Try
        ' This point is reached only when the control update succeeded, so the saved timer states
        ' and the IsConfirmed flag are restored only here.
        SetAllExpiryDates()
        ClockTimer.Enabled = clockEnabled : RefreshTimer.Enabled = refreshEnabled : PollTimer.Enabled = pollEnabled
        AppState.IsConfirmed = False
        If _isRecovered = False Then
            ShowMessageForm("名前読み込み", "「" & displayName & "」" & vbCrLf & vbCrLf & "読み込み完了しました")
        End If
        AppState.ClickCount = 0 : AppState.DragStartX = 0 : AppState.SnapX = 0 : AppState.SelectedRow = 0
        Dim entryIndex As Integer

        ' This finds the first entry whose arguments match the viewer command line and selects its
        ' row. Setting the index to 10000 pushes it past the bound, which ends the loop. If
        ' nothing matches, SelectedRow stays 0.
        For entryIndex = 0 To AppState.SelectedEntries.Length - 1
            Dim entryArguments As String
            entryArguments = AppState.SelectedEntries(entryIndex).Arguments
            If entryArguments = AppState.ViewerCommandLine Then AppState.SelectedRow = entryIndex : entryIndex = 10000

        Next

        LoadCurrentItem()

        PictureBox2.Refresh()
        PictureBox1.Refresh()
        Dim itemIndex As Integer
        If isLegacy = False Then
            ' The loop leaves itemIndex equal to the array length only when no level-3 item
            ' carries the semi-transparent viewer title. For example, with 4 items and no match it
            ' ends at 4, and the item table is rebuilt and recategorised.
            For itemIndex = 0 To AppState.MenuItems.Length - 1
                Dim itemTitle As String
                itemTitle = AppState.MenuItems(itemIndex).Title
                If itemTitle = AppState.SemiTransparentViewerExeName AndAlso AppState.MenuItems(itemIndex).Level = 3 Then
                    Exit For
                End If

            Next
            If itemIndex >= AppState.MenuItems.Length Then
                AppState.SettingsInstance.BuildExtensionTable()
                AppState.SettingsInstance.ResetItems()
                AppState.SettingsInstance.ResolveItemLinks()
                AssignCategories()
            End If

            UpdateTrackFlags()
            UpdateFilterFlags()
        ElseIf isLegacy Then
            AppState.SettingsInstance.BuildExtensionTable()
            AppState.SettingsInstance.ResetItems()
            AppState.SettingsInstance.ResolveItemLinks()
            UpdateTrackFlags()
            UpdateFilterFlags()
        End If
        UpdateTrackFlags()
        UpdateFilterFlags()
        RefreshEntries()
        ResetEntryStates()
        ResumePlayback()
        RefreshSchedule()
        AppState.StartupSettingsInstance.RestoreSettings()
        _isRecovered = False
        DirtyFirstList = True : DirtySecondList = True : DirtyTimeList = True
        Dim firstLevel As Integer = AppState.MenuItems(0).Level
        ' ApplyOpacity runs once while the fully-opaque flag is still set, CPU sampling is
        ' stopped, and then it runs again with the flag cleared.
        ApplyOpacity()
        AppState.CpuMonitorInstance.StopSampling()
        _isFullyOpaque = False
        ApplyOpacity()
        Threading.Thread.Sleep(100)
    End Sub

    ''' <summary>
    ''' Before copying, the live state is written out through SaveStateAndRefresh. Every file in
    ''' StartTimeLogFolder is then copied into the selected folder, resolving a "旧:" prefix to
    ''' LegacyBasePath the same way LoadPreset does.
    ''' </summary>
    Private Sub OnOverwriteClick(ByVal sender As Object, ByVal e As EventArgs) Handles SeventhActionButton.Click
        Dim folderPath As String, message As String, files() As String, targetPath As String
        message = "「" & SelectionComboBox.SelectedItem.ToString & "」に現在の設定を上書き保存しますか"
        If AppState.ShowMessage(message, MsgBoxStyle.YesNo) = MsgBoxResult.No Then Exit Sub

        MainTabControl.Enabled = False
        folderPath = BasePath & "\" & SelectionComboBox.SelectedItem.ToString
        If Mid(SelectionComboBox.SelectedItem.ToString, 1, 2) = "旧:" Then folderPath = LegacyBasePath & "\" & Mid(SelectionComboBox.SelectedItem.ToString, 3)
        ' The file list is taken before SaveStateAndRefresh runs, so only files present at this
        ' point are copied.
        files = System.IO.Directory.GetFiles(AppState.StartTimeLogFolder)
        Try
            SaveStateAndRefresh()

            Dim fileIndex As Integer
            For fileIndex = 0 To files.Length - 1
                Dim sourcePath As String
                sourcePath = files(fileIndex)
                targetPath = folderPath & "\" & System.IO.Path.GetFileName(sourcePath)
                FileCopy(sourcePath, targetPath)
            Next
        Catch ex As Exception
            MainTabControl.Enabled = True
            ShowMessageForm("×　上書き保存", "上書き保存に失敗しました")
            Exit Sub
        End Try
        MainTabControl.Enabled = True
        ShowMessageForm("上書き保存", "「" & SelectionComboBox.SelectedItem.ToString & "」" & vbCrLf & vbCrLf & "上書き保存完了しました")
        ' Reselecting OriginalName puts back the name recorded by the last successful LoadPreset.
        SelectionComboBox.SelectedItem = OriginalName
    End Sub

    ''' <summary>
    ''' Copies the live files into a new folder named by NameTextBox through SavePreset, and then
    ''' relists the folders. The completion message is shown only when SavePreset returns True.
    ''' </summary>
    Private Sub OnSaveAsNewClick(ByVal sender As Object, ByVal e As EventArgs) Handles SixthActionButton.Click
        Dim newFolderPath As String, saved As Boolean
        newFolderPath = BasePath & "\" & NameTextBox.Text
        If System.IO.Directory.Exists(newFolderPath) Then newFolderPath = BuildUniqueSaveName() : HasFlashed = True
        Dim message As String = "「" & NameTextBox.Text & "」を作って現在の設定を新規保存しますか"

        If AppState.ShowMessage(message, MsgBoxStyle.YesNo) = MsgBoxResult.No Then Exit Sub

        HasFlashed = True : MainTabControl.Enabled = False
        saved = SavePreset()
        RefreshPresetList()
        If saved Then ShowMessageForm("新規保存", "「" & NameTextBox.Text & "」" & vbCrLf & vbCrLf & "新規保存完了しました")
        SelectionComboBox.SelectedItem = OriginalName
        MainTabControl.Enabled = True
    End Sub

    ''' <summary>
    ''' Returns False and shows its own error message if writing the state, creating the folder or
    ''' any copy fails. Files copied before the failure stay in the folder. CreateDirectory does not
    ''' fail when the folder already exists, so an existing name is written into.
    ''' </summary>
    Private Function SavePreset() As Boolean
        Dim folderPath As String, files() As String, targetPath As String
        folderPath = BasePath & "\" & NameTextBox.Text
        files = System.IO.Directory.GetFiles(AppState.StartTimeLogFolder)
        Try
            SaveStateAndRefresh()

            System.IO.Directory.CreateDirectory(folderPath)
            Dim fileIndex As Integer
            For fileIndex = 0 To files.Length - 1
                Dim sourcePath As String
                sourcePath = files(fileIndex)
                targetPath = folderPath & "\" & System.IO.Path.GetFileName(sourcePath)
                FileCopy(sourcePath, targetPath)
            Next
        Catch ex As Exception
            ShowMessageForm("×　新規保存", "新規保存に失敗しました")
            Return False
        End Try
        ' The name is added directly, so callers that do not call RefreshPresetList afterwards,
        ' such as RefreshPresetList's own first save, still see it listed.
        SelectionComboBox.Items.Add(NameTextBox.Text)
        Return True
    End Function

    Private Sub OnDeleteAreaMouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles FifthActionButton.MouseDown
        Dim clickX As Integer, halfWidth As Integer
        clickX = e.X
        ' Width / 2 is a Double, and CType rounds half to even. For a width of 81, 40.5 becomes
        ' 40, so x up to 40 counts as the left half.
        halfWidth = CType(FifthActionButton.Width / 2, Integer)
        If clickX <= halfWidth Then
            _isClickOnLeft = True
        Else
            _isClickOnLeft = False
        End If

    End Sub

    Private Sub OnDeleteClick(ByVal sender As Object, ByVal e As EventArgs) Handles FifthActionButton.Click
        MainTabControl.Enabled = False
        DeletePreset()
        MainTabControl.Enabled = True
    End Sub

    ''' <summary>
    ''' A press on the left half of the delete button offers to delete every snapshot folder, but
    ''' only when more than one exists across both bases. Otherwise, or on a right-half press, only
    ''' the selected folder is deleted. Both paths rejoin at the remaining-folder count that resets
    ''' the buttons and the list.
    ''' </summary>
    Private Sub DeletePreset()
        Dim deletedAll As Boolean = False
        If _isClickOnLeft Then
            Dim currentCount As Integer = 0
            Dim folders() As String = Nothing, legacyFolders() As String = Nothing
            ' A missing base folder makes GetDirectories throw, which is counted as zero folders.
            Try
                folders = System.IO.Directory.GetDirectories(BasePath)
                currentCount = folders.Length
            Catch ex As Exception
                currentCount = 0
            End Try
            Dim legacyCount As Integer = 0
            Try
                legacyFolders = System.IO.Directory.GetDirectories(LegacyBasePath)
                legacyCount = legacyFolders.Length
            Catch ex As Exception
                legacyCount = 0
            End Try
            If currentCount = 0 And legacyCount >= 1 Then
                folders = CType(legacyFolders.Clone, String())
                currentCount = legacyCount
            ElseIf legacyCount > 0 Then
                Dim baseCount As Integer = currentCount
                Dim addCount As Integer = legacyCount
                If addCount > 0 Then
                    ' The current list is grown to hold both lists and the legacy paths are
                    ' appended. With 3 current and 2 legacy folders, indices 0 to 4 exist and the
                    ' legacy ones land at 3 and 4.
                    ReDim Preserve folders(0 To (baseCount - 1) + addCount)
                    Dim addIndex As Integer
                    For addIndex = 0 To addCount - 1
                        folders((baseCount - 1) + 1 + addIndex) = legacyFolders(addIndex)
                    Next
                    currentCount += legacyCount
                End If
            End If

            If currentCount > 1 Then
                Dim message As String

                message = CType(currentCount, String) & "個ある全ての保存設定を削除しますか"
                If AppState.ShowMessage(message, MsgBoxStyle.YesNo) <> MsgBoxResult.Yes Then Exit Sub
                Dim failCount As Integer = 0
                Dim folderIndex As Integer
                For folderIndex = 0 To folders.Length - 1
                    Dim folderPath As String = folders(folderIndex)
                    Dim attempt As Integer
                    ' Each folder gets up to six tries 100 ms apart. Even-numbered tries use
                    ' My.Computer.FileSystem.DeleteDirectory and odd-numbered tries use
                    ' Directory.Delete, and a success leaves the retry loop at once.
                    For attempt = 0 To 5
                        If attempt >= 1 Then Threading.Thread.Sleep(100)

                        Try
                            If attempt Mod 2 = 0 Then
                                My.Computer.FileSystem.DeleteDirectory(folderPath, CType(5, FileIO.UIOption), FileIO.RecycleOption.DeletePermanently, FileIO.UICancelOption.DoNothing)
                            Else
                                System.IO.Directory.Delete(folderPath, True)
                            End If

                            Exit For
                        Catch ex As Exception
                            ' Only the last failed try is reported and counted, so failCount
                            ' counts folders, not tries.
                            If attempt >= 5 Then
                                Threading.Thread.Sleep(100)
                                ShowMessageForm("名前削除", "「" & folderPath & "」" & vbCrLf & vbCrLf & "削除に失敗しました")
                                failCount += 1
                            End If
                        End Try

                    Next
                    ' After five folders have failed, the index is pushed past the bound to stop
                    ' trying the rest.
                    If failCount >= 5 Then folderIndex = 10000

                Next
                If failCount >= 1 Then
                    ShowMessageForm("名前削除", "保存設定全部" & vbCrLf & vbCrLf & "削除に失敗しました" & vbCrLf & vbCrLf & "時間を置いてから再実行してみてください")
                    Exit Sub
                End If
                deletedAll = True
                ' A fully successful bulk delete skips the single-folder prompt and goes straight
                ' to the shared remaining-folder handling.
                GoTo TrySimoudouSituraeta
            End If
        End If

        Dim confirmMessage As String
        confirmMessage = "「" & SelectionComboBox.SelectedItem.ToString & "」の設定を削除しますか"
        If AppState.ShowMessage(confirmMessage, MsgBoxStyle.YesNo) = MsgBoxResult.No Then Exit Sub

        HasFlashed = True
        Dim selectedName As String = SelectionComboBox.SelectedItem.ToString
        Dim targetFolder As String = BasePath & "\" & selectedName
        If Mid(selectedName, 1, 2) = "旧:" Then
            targetFolder = LegacyBasePath & "\" & Mid(selectedName, 3, Len(selectedName) - 2)
        End If

        Dim displayName As String = SelectionComboBox.SelectedItem.ToString
        Dim retryCount As Integer = 0
' The deletion is retried from this label. If the folder no longer exists, it is treated as
' already deleted and the code falls through to the shared ending.
TrySonzaiDirectory:
        If System.IO.Directory.Exists(targetFolder) Then
            Threading.Thread.Sleep(100)
            If System.IO.Directory.Exists(BasePath) Then System.Threading.Thread.Sleep((50))

            Try
                Threading.Thread.Sleep(100)
                ' As in the bulk path, the delete method alternates by parity. Even retry counts
                ' use the VB file system call and odd counts use Directory.Delete.
                If retryCount Mod 2 = 0 Then
                    My.Computer.FileSystem.DeleteDirectory(targetFolder, CType(5, FileIO.UIOption), FileIO.RecycleOption.DeletePermanently, FileIO.UICancelOption.DoNothing)
                Else
                    System.IO.Directory.Delete(targetFolder, True)
                End If
            Catch ex As Exception
                If retryCount >= 5 Then Threading.Thread.Sleep(100)

                ' The counter goes from 1 to 16 across failures, so 16 tries are made before one
                ' last Directory.Delete. If that last call also fails, a message is shown and the
                ' method returns.
                retryCount += 1
                If retryCount <= 15 Then Threading.Thread.Sleep(100) : GoTo TrySonzaiDirectory

                Try
                    System.IO.Directory.Delete(targetFolder, True)
                Catch ex2 As Exception
                    ShowMessageForm("名前削除", "「" & displayName & "」" & vbCrLf & vbCrLf & "削除に失敗しました" & vbCrLf & vbCrLf & "時間を置いてから再実行してみてください")
                    Exit Sub
                End Try

            End Try
        End If
        Dim resetCount As Integer
        resetCount = 0
' The bulk path jumps here past the resetCount setup, and the single-folder path falls through to
' the same point.
TrySimoudouSituraeta:
        Dim currentRemaining As Integer = 0
        Try
            Dim remainingFolders() As String = System.IO.Directory.GetDirectories(BasePath)
            currentRemaining = remainingFolders.Length
        Catch ex As Exception
            currentRemaining = 0
        End Try

        Dim legacyRemaining As Integer = 0
        Try
            Dim remainingFolders() As String = System.IO.Directory.GetDirectories(LegacyBasePath)
            legacyRemaining = remainingFolders.Length
        Catch ex As Exception
            legacyRemaining = 0
        End Try

        ' With nothing left in either base, the now-empty BasePath is removed (non-recursively)
        ' and every snapshot button is disabled. With exactly one folder left, only the fourth and
        ' sixth action buttons are turned off.
        If currentRemaining = 0 And legacyRemaining = 0 Then
            System.IO.Directory.Delete(BasePath)
            SeventhActionButton.Enabled = False
            FifthActionButton.Enabled = False
            FourthActionButton.Enabled = False
            EighthActionButton.Enabled = False
            SixthActionButton.Enabled = False
        ElseIf currentRemaining + legacyRemaining = 1 Then
            FourthActionButton.Enabled = False
            SixthActionButton.Enabled = False
        End If

        HasFlashed = True
        ' When BasePath was just removed, RefreshPresetList finds it missing, recreates it and
        ' saves a first snapshot. The check below therefore normally sees one folder.
        RefreshPresetList()

        Dim remaining() As String = Nothing
        ' This second check counts only BasePath and does not catch a missing directory. It
        ' deletes BasePath or disables buttons again based on what RefreshPresetList left behind.
        remaining = System.IO.Directory.GetDirectories(BasePath)
        If remaining.Length = 0 Then

            System.IO.Directory.Delete(BasePath)
            SeventhActionButton.Enabled = False
            FifthActionButton.Enabled = False
            FourthActionButton.Enabled = False
            EighthActionButton.Enabled = False
            SixthActionButton.Enabled = False

        ElseIf remaining.Length = 1 Then
            FourthActionButton.Enabled = False
            SixthActionButton.Enabled = False
        End If

        ' The startup flag file is removed only after a full bulk delete, and only if the file
        ' exists.
        If deletedAll AndAlso System.IO.File.Exists(StartupCheck._startupOkFlagPath) Then System.IO.File.Delete(StartupCheck._startupOkFlagPath)

        If deletedAll Then
            ShowMessageForm("名前削除", "保存設定全部" & vbCrLf & vbCrLf & "削除完了しました")
        Else
            ShowMessageForm("名前削除", "「" & displayName & "」" & vbCrLf & vbCrLf & "削除完了しました")
        End If
        ' Setting the selection to an empty string clears the selected name after the completion
        ' message.
        SelectionComboBox.SelectedItem = ""
    End Sub

End Class

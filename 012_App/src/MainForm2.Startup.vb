' Runs the main window's startup and supplies helpers that check restart timing, restore saved
' data and validate the install drive. RunStartup is one long ordered sequence. It shows a wait
' form whose "step/total" label advances through _progressStep, resolves environment paths and
' checks the store files in AppState.StartTimeLogFolder. It then builds or reloads data, repeats a
' repair loop until AppState.IsSaved is False, copies AppState settings into controls, starts
' timers and the background worker, and picks the final window state. Shared state lives in
' AppState and form fields; the SkipStartupTasks, NormalStartup and SkipAllStartup flags set by
' CheckRestartInterval are read late in RunStartup.
Imports System.IO

Partial Public Class MainForm2
    Inherits Form

    ''' <summary>
    ''' Height of AppState.HiddenFormInstance, captured near the end of startup together with
    ''' _currentWidth.
    ''' </summary>
    Private _currentHeight As Integer

    ''' <summary>
    ''' Several steps block the UI thread (Thread.Sleep, modal dialogs, a synchronous sound), and a
    ''' choice in the repair loop calls Me.Close and ForceExitApplication.
    ''' </summary>
    Public Sub RunStartup()
        'コントローラーの配置
        CreateScaledFont()
        ' The wait form is the progress display for the whole method and is also kept in
        ' SplashForm; its icon comes from the running executable.
        Dim act As New StartupWaitForm
        act.Icon = act.Icon.ExtractAssociatedIcon(Application.ExecutablePath)
        SplashForm = act
        ' On a first run the wait form is visible at once with the setup label and step 1 of
        ' _progressTotal; otherwise it is shown minimized and hidden immediately, which still
        ' loads it so later Show calls find it ready.
        If _isFirstRun = True Then
            act.WindowState = FormWindowState.Normal : act.Show()
            act.SettingsLabel.Text = "初期設定中" : act.SettingsLabel.Refresh()
            ShowedInitialSetup = True
            act.SetStatusText("1/" & _progressTotal)
        Else
            act.WindowState = FormWindowState.Minimized : act.Show() : act.Hide()
        End If

        '操作卓ウィンドウサイズ
        AppState.HiddenFormInstance.ResizeForm() : AppState.RetryCount = AppState.HiddenFormInstance.Size.Width - AppState.HiddenFormInstance.ClientSize.Width : AppState.DelayMs = AppState.HiddenFormInstance.Size.Height - AppState.HiddenFormInstance.ClientSize.Height
        ' The preceding statement stores the hidden form's border sizes, outer size minus client
        ' size, in RetryCount (width) and DelayMs (height). The window state at entry is recorded
        ' so _wasMinimized marks a minimized start.
        _initialWindowState = WindowState
        Dim state As FormWindowState = WindowState
        If state = FormWindowState.Minimized Then _wasMinimized = True
        CreateScaledFont()
        AppState.SettingsInstance.LoadCommandData()
        LoadAndVerifyExeList()
        DetectWindowsVersion()
        Me.Icon = Me.Icon.ExtractAssociatedIcon(Application.ExecutablePath)

        'SaveDataフォルダの場所を決めます
        Dim appData As String = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)
        ' ErrorText holds a folder under the per-user application data path; if that folder is
        ' absent, ThirteenthButton is disabled.
        AppState.ErrorText = appData & "\Galrero\DDランチャ"
        'ファイル処理関連を無反応にする
        If Directory.Exists(AppState.ErrorText) = False Then
            ThirteenthButton.Enabled = False
        End If


        '起動時の設定入力
        loadLogFile()
        'OS実行環境の情報取得
        AppState.TimerCommandLine = AppState.ScheduleEngineInstance.FindTaskManagerPath() : AppState.ViewerCommandLine = AppState.ScheduleEngineInstance.FindExplorerPath() : AppState.ShortcutFileName = AppState.ScheduleEngineInstance.FindMediaPlayerPath() : AppState.HelpFileName = AppState.ScheduleEngineInstance.FindInternetExplorerPath()
        AppState.EdgeExeName = AppState.ScheduleEngineInstance.FindEdgePath()
        AppState.FileInspectorInstance.LocateColumns(Application.ExecutablePath)

        InitColorMatrices()
        ' Both dates start at the placeholder year 3999; the year shift below runs only if a call
        ' in between replaced EndTime with a real date.
        AppState.EndTime = CDate("3999/12/01 00:00:00") : AppState.StartedAt = CDate("3999/12/01 00:00:00")
        ResolveAppPaths()
        LoadVersionInfo()
        DeleteStartupShortcut2()
        AppState.ScheduleEngineInstance.LoadKindIcons()

        _progressStep += 1 : act.SetStatusText(_progressStep & "/" & _progressTotal)
        Dim ddd1 As Date = Now
        Dim dt01 As DateTime = CDate(Now.Year & "/" & Now.Month & "/" & Now.Day)
        ' DateDiff by year between today's midnight and now: both fall in the same calendar year,
        ' so CachedIndex is normally 0 and the shift adds nothing. It is non-zero only if the year
        ' turns between the two Now reads.
        AppState.CachedIndex = DateAndTime.DateDiff(DateInterval.Year, dt01, ddd1, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1)
        '動作日を調整などの動作の準備
        If AppState.EndTime.Year <> 3999 Then
            AppState.EndTime = DateAdd(DateInterval.Year, AppState.CachedIndex, AppState.EndTime)
            AppState.StartedAt = DateAdd(DateInterval.Year, AppState.CachedIndex, AppState.StartedAt)
        End If
        ' fileck becomes True when the save folder had to be created or any of the four store
        ' files is missing, and it selects the fresh-setup path below.
        Dim fileck As Boolean = False
        '全ての保存データを確認する
        If Directory.Exists(AppState.StartTimeLogFolder) = False Then
            Directory.CreateDirectory(AppState.StartTimeLogFolder) : fileck = True
        End If
        Dim name As String = AppState.StartTimeLogFolder & "\" & AppState.ExeFileStoreName
        ' A store counts as present if either its file or the same name with "sub" appended
        ' exists. Only a missing executable store also sets IsDataMissing.
        If File.Exists(name) = False AndAlso File.Exists(name & "sub") = False Then fileck = True : IsDataMissing = True
        name = AppState.StartTimeLogFolder & "\" & AppState.NormalFileStoreName
        If File.Exists(name) = False AndAlso File.Exists(name & "sub") = False Then fileck = True
        name = AppState.StartTimeLogFolder & "\" & AppState.SwitchFileStoreName
        If File.Exists(name) = False AndAlso File.Exists(name & "sub") = False Then fileck = True
        name = AppState.StartTimeLogFolder & "\" & AppState.RecordFileStoreName
        If File.Exists(name) = False AndAlso File.Exists(name & "sub") = False Then fileck = True

        ' Missing data means setup work follows, so the wait form is brought up in normal state
        ' and centred on the work area.
        If IsDataMissing Or fileck Then
            act.Show()
            act.WindowState = FormWindowState.Normal
            ' Centres the wait form on (WorkAreaWidth/2, WorkAreaHeight/2). With WorkAreaWidth 1920 and a form 400
            ' wide, ix is 760.
            Dim ix As Integer = (AppState.WorkAreaWidth / 2) - (act.Width / 2)
            Dim iy As Integer = (AppState.WorkAreaHeight / 2) - (act.Height / 2)
            act.Location = New Point(CInt(ix), CInt(iy))
        End If
        ' The True branch is empty; the False branch recreates the folder and a desktop shortcut
        ' only if the folder is absent at this point.
        If fileck = True Then '基本設定を作成
        Else
            If Directory.Exists(AppState.StartTimeLogFolder) = False Then
                Directory.CreateDirectory(AppState.StartTimeLogFolder) : CreateDesktopShortcut() : fileck = True
            End If
        End If

        ' Fresh-setup path: the window is minimized and DoEvents lets pending window messages run
        ' before files are validated and the schedule is built from files. IsReady then marks that
        ' the first-run guide prompt is offered later.
        If fileck = True Then
            _wasMinimized = False
            If _hasChanges = False Then act.Show()
            '各々の動作を行う事が前提なので隠す
            WindowState = FormWindowState.Minimized : Application.DoEvents() 'ウィンドウ処理の干渉を防ぐ
            ValidateRequiredFiles()
            AppState.ScheduleEngineInstance.LoadFilesAndBuildSchedule()
            _progressStep += 1 : act.SetStatusText(_progressStep & "/" & _progressTotal)
            UpdateExecutables()
            RefreshEntries()
            ResetEntryStates()
            ResumePlayback() : RefreshSchedule() : AppState.IsReady = True
        Else
            ' Existing data is reloaded, saved and reloaded again before executables are updated.
            ReloadEntries() : SaveSettings() : ReloadEntries() : UpdateExecutables()
        End If

        ' Both paths meet here: entries are saved again, the launcher is loaded and arranged, and
        ' a square toolbar bitmap NegativeOffset pixels per side is created before icons are
        ' drawn.
        ReloadEntries() : SaveSettings() : PausePlayback() : ClearSchedule() : ValidateRequiredFiles()
        AppState.StartupSettingsInstance.LoadLauncher() : AppState.StartupSettingsInstance.ArrangeLauncher() : AppState.ToolbarBitmap = New Drawing.Bitmap(AppState.NegativeOffset, AppState.NegativeOffset)
        DrawIconImages()
        Dim forceRestore As Boolean = False
        Dim cccc As Integer
        ' Repair loop: each pass reloads and validates entries. While AppState.IsSaved stays True,
        ' a message is shown and RestoreFromBackup2 runs; a pass that leaves IsSaved False exits
        ' through GoTo ele.
        Do
' Label eld is the re-entry point after the user picks a preset in the selection dialog, with the
' pass counter reset to zero.
eld:        ReloadEntries() : SaveSettings() : PausePlayback() : ClearSchedule() : ValidateEntryIndexes()
            If forceRestore = True Then
                AppState.IsSaved = True
            End If
            If AppState.IsSaved = True Then
                ' cccc counts failed passes. Pass 1 shows the plain message; passes 2 to 5 wait
                ' 2000 ms and prefix the attempt number; pass 6 opens the selection dialog instead
                ' of restoring.
                act.TopMost = False : act.Refresh() : act.Hide() : cccc += 1
                Dim text As String = "保存データに異常が見つかったので復活を試みます"
                If cccc >= 6 Then
                    Dim ee As New NameSelectionForm
                    ee.ShowDialog()
                    ' Terminated in the dialog closes the form and calls ForceExitApplication;
                    ' otherwise the chosen item is selected in SelectionComboBox and loaded as a
                    ' preset.
                    If ee.Terminated = True Then
                        ExitRequested = True : Me.Close() : ForceExitApplication()
                    End If
                    Dim rr As String = ee.FolderComboBox.SelectedItem.ToString
                    SelectionComboBox.SelectedItem = rr : _isRecovered = True : LoadPreset()
                    forceRestore = False : AppState.IsSaved = False : cccc = 0 : GoTo eld
                ElseIf cccc >= 2 Then
                    System.Threading.Thread.Sleep(2000) : text = vbCrLf & "試行" & cccc & "回目" & vbCrLf & text
                End If
                MsgBox(text)
                AppState.IsSaved = False
                RestoreFromBackup2()
            Else
                GoTo ele
            End If
        Loop

' After the loop, the wait form is shown again unless _hasChanges is set, and it stays topmost for
' the remaining steps.
ele:    If _hasChanges = False Then
            act.Show() : _progressStep += 1 : act.SetStatusText(_progressStep & "/" & _progressTotal)
        End If
        act.TopMost = True : act.Refresh()

        ReloadEntries() : StartPlayback() : SaveSettings() : RefreshManualList() : RelinkMissingFiles()
        ' A separate ScheduleEngine instance, not AppState.ScheduleEngineInstance, preloads the
        ' bundled media.
        Dim ec As New ScheduleEngine : ec.PreloadBundledMedia()
        _progressStep += 1 : act.SetStatusText(_progressStep & "/" & _progressTotal)
        StopPlayback() : PausePlayback()
        ConfigureEndMusic() : StopPlayback() : SkipToNext()

        DetectSpecialItem() : ResolveReferences() : ResumePlayback() : ResetEntryStates() : RefreshSchedule()
        CenterAndMatchEntries() : If _hasPendingSave = True Then AssignCategories()
        _progressStep += 1 : act.SetStatusText(_progressStep & "/" & _progressTotal)
        Dim ddd2 As Date = Now

        Dim dt2 As DateTime = CDate(Now.Year & "/" & Now.Month & "/" & Now.Day)
        AppState.CachedIndex = DateAndTime.DateDiff(DateInterval.Year, dt2, ddd2, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1)
        ' sd is 00:05:00 on today's date. The year shift applies only to a date before 2000 and
        ' uses the CachedIndex just recomputed.
        Dim sd As Date = CDate(Now.Year & "/" & Now.Month & "/" & Now.Day & " 00:05:00")
        If sd.Year < 2000 Then sd = DateAdd(DateInterval.Year, AppState.CachedIndex, sd)
        SetTime(sd) : RefreshEntries2()
        ' This sequence leaves the schedule cleared and playback stopped after the day time is
        ' set.
        ClearSchedule() : SkipToNext() : ClearSchedule() : StopPlayback()
        ExeOpenDialog.Filter = "実行ファイル (*.exe)|*.exe"
        Dim dir As String = Environment.GetFolderPath(Environment.SpecialFolder.Desktop)
        ' Downloads guess: the parent of the Desktop folder plus "DownLoads", e.g.
        ' C:\Users\x\Desktop gives C:\Users\x\DownLoads. If that is missing, the same is tried
        ' from My Music, and My Documents is the last fallback.
        dir = Path.GetDirectoryName(dir) & "\" & "DownLoads"
        If Directory.Exists(dir) = False Then
            dir = Environment.GetFolderPath(Environment.SpecialFolder.MyMusic)
            dir = Path.GetDirectoryName(dir) & "\" & "DownLoads"
            If Directory.Exists(dir) = False Then
                dir = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
            End If
        End If
        ExeOpenDialog.InitialDirectory = dir
        ExeOpenDialog.FileName = "読み込み.EXE"
        dir = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
        FolderDialog.SelectedPath = dir : FileOpenDialog.InitialDirectory = dir
        FileOpenDialog.FileName = "読み込み.file"
        ' SixthCheckBox mirrors whether a startup shortcut exists, through AppState.IsCanceled.
        If StartupShortcutExists() = True Then
            AppState.IsCanceled = True
        Else
            AppState.IsCanceled = False
        End If
        SixthCheckBox.Checked = AppState.IsCanceled
        FirstNumericUpDown.Value = AppState.IntervalSeconds : SecondNumericUpDown.Value = AppState.WarningSeconds
        FirstCheckBox.Checked = AppState.IsWarningShown
        ' CheckedChanged fires only on a real change, so setting True then False runs the handler
        ' at least for the change to False, whatever the starting state. The box ends False unless
        ' IsLocked.
        SecondCheckBox.Checked = True : SecondCheckBox.Checked = False
        If AppState.IsLocked = True Then
            SecondCheckBox.Checked = True
        End If
        FifthCheckBox.Checked = AppState.IsSilent
        FourthCheckBox2.Checked = AppState.UseSystemTray

        ToolTip.Active = AppState.ShowBalloon : ThirdCheckBox.Checked = AppState.ShowBalloon

        EnableOptionCheckBox.Checked = AppState.IsResizable
        VerboseCheckBox.Checked = AppState.ConfirmOnExit
        ' Only the retention values 5, 10, 50 and 100 map to a menu item; any other value leaves
        ' all four unchecked here.
        Select Case AppState.RetentionDays
            Case 5
                ZoomInMenuItem.Checked = True
            Case 10
                ZoomOutMenuItem.Checked = True
            Case 50
                ResetZoomMenuItem.Checked = True
            Case 100
                FullScreenMenuItem.Checked = True
        End Select
        ToggleToolbarMenuItem.Checked = AppState.ConfirmClose

        FirstDetailTextBox.Text = "" : SecondDetailTextBox.Text = "" : ThirdDetailTextBox.Text = "" : FourthDetailTextBox.Text = ""
        LoadSchedule()
        SelectEntry(AppState.SelectedRow)
        ' SampleCount 0 to 4 checks one radio button and its matching menu item; values outside
        ' that range check neither.
        Select Case AppState.SampleCount
            Case 0
                ThirdRadioButton.Checked = True : SampleCount0MenuItem.Checked = True
            Case 1
                FifthRadioButton.Checked = True : SampleCount1MenuItem.Checked = True
            Case 2
                SixthRadioButton.Checked = True : SampleCount2MenuItem.Checked = True
            Case 3
                FourthRadioButton.Checked = True : SampleCount3MenuItem.Checked = True
            Case 4
                FirstRadioButton.Checked = True : MenuItem23.Checked = True
        End Select
        Dim csv As String = AppState.SelectedEntries(0).Path

        ' The engine's schedule refresh and localized labels run only on a first run or when
        ' _hasPendingSave, _hasChanges or IsDataMissing is set; each such block advances the step
        ' counter.
        If _isFirstRun Or _hasPendingSave Or _hasChanges Or IsDataMissing Then
            AppState.ScheduleEngineInstance.RefreshSchedule()
            AppState.ScheduleEngineInstance.ApplyLocalizedLabels() : _progressStep += 1 : act.SetStatusText(_progressStep & "/" & _progressTotal)
        End If
        SkipToNext() : ResolveReferences() : ConfigureSamplePlayback() : _progressStep += 1 : act.SetStatusText(_progressStep & "/" & _progressTotal)
        ConfigureChimeMusic() : _progressStep += 1 : act.SetStatusText(_progressStep & "/" & _progressTotal)
        AppState.TimerInstance.InitializeTimers() : _progressStep += 1 : act.SetStatusText(_progressStep & "/" & _progressTotal)

        ' The schedule loop runs under the same flags except _hasChanges.
        If _isFirstRun Or _hasPendingSave Or IsDataMissing Then
            AppState.ScheduleEngineInstance.RunScheduleLoop()
        End If
        SharedState.DefaultIconSize = AppState.NegativeOffset : SharedState.IconSizeLimit = AppState.NegativeOffset
        ' Both CPU windows are shown for 300 ms and hidden again, so their windows exist before
        ' later use; the gadget's title is set while it is hidden.
        AppState.CpuMonitorInstance.Show() : AppState.CpuGadgetInstance.Show()
        System.Threading.Thread.Sleep(300) : AppState.CpuMonitorInstance.Hide() : AppState.CpuGadgetInstance.Text = "CPU表示" : SyncControlsFromSettings() : AppState.CpuGadgetInstance.Hide()

        ' The CheckRestartInterval flags are tested in order. Skipping tasks or a normal start
        ' clears the not-run warning, and skipping all sets it. Only when none is set does a saved
        ' IsWarningShown open NonRunWarningForm modally, after a one-second pause; the wait form
        ' closes first if IsWaiting.
        If SkipStartupTasks = True Then
            AppState.IsWarningShown = False : FirstCheckBox.Checked = False
        ElseIf NormalStartup = True Then
            AppState.IsWarningShown = False : FirstCheckBox.Checked = False
        ElseIf SkipAllStartup = True Then
            AppState.IsWarningShown = True
            FirstCheckBox.Checked = True
        ElseIf AppState.IsWarningShown Then
            If AppState.IsWaiting = True Then act.Close()
            FirstCheckBox.ForeColor = Color.Red : System.Threading.Thread.Sleep(1000)
            Dim sg As New NonRunWarningForm
            sg.ShowDialog()
        End If

        CheckBox5.Checked = True
        ' StartTime becomes now plus two minutes; a WarningSeconds of 0 instead disables the
        ' feature and leaves StartTime at now.
        AppState.StartTime = DateAndTime.Now
        If AppState.WarningSeconds = 0 Then
            AppState.IsEnabled = False
        Else
            AppState.StartTime = DateAndTime.DateAdd(DateInterval.Minute, 2, AppState.StartTime)
        End If

        EntryListPicture.AllowDrop = True : ListPanel.AllowDrop = True : TrayIcon.Visible = True
        AppState.NextRunTime = DateAndTime.Now : AppState.Offset = 0 : AppState.ScaleFactor = 0 : AppState.SelectedColumn = 0
        ShowCentered()
        Dim s1 As String
        CheckBox.Checked = False
        If AppState.IsReady = True Then
            s1 = "初めて実行しますが、ナビで説明を読みながら実行しますか？" & vbCrLf & "ナビは次ボタンで操作をスキップできて" & vbCrLf & "チェックを外すとナビをいつでも解除できます。"
            If AppState.ShowMessage(s1, MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                FitToFullSize()
                CheckBox.Checked = True
                CheckBox.BackColor = Color.Red
                CheckBox.ForeColor = Color.Yellow
            End If
        End If
        AppState.CpuMeterInstance.Left = AppState.CpuMonitorInstance.Left : AppState.CpuMeterInstance.Top = AppState.CpuMonitorInstance.Top : AppState.CpuMeterInstance.Show() : AppState.CpuMeterInstance.Hide()
        ' Saved bounds centre the window on the primary working area. E.g. area width 1920 at X 0,
        ' window width 800 and _borderWidth 16 give (1920 - 800 + 16) / 2 = 568 for _savedLeft.
        _savedWidth = My.Forms.MainForm2.Width : _savedHeight = My.Forms.MainForm2.Height
        _savedLeft = CInt(((My.Computer.Screen.WorkingArea.Width - _savedWidth + _borderWidth) / 2) + My.Computer.Screen.WorkingArea.X)
        _savedTop = CInt(((My.Computer.Screen.WorkingArea.Height - _savedHeight + _borderHeight) / 2) + My.Computer.Screen.WorkingArea.Y)

        Dim wb As Boolean = False
        If AppState.IsWaiting = True Then
            act.Close()
        End If
        ' The backup is replaced only when no save anomaly is flagged.
        If AppState.IsSaved = False Then ReplaceBackup()
        ' RunWorkerAsync throws if the worker is already busy, so this call expects it idle.
        Worker.RunWorkerAsync()

        Launched = True : NeedsRefresh = True
        NeedsRefresh = True : RefreshSchedule3() : AppState.TimerInstance.LoadTimerSettings() : InitializeDateSelectors()
        LoadSavedPresets() : RefreshEntries2()
        AppState.AutoSaveEnabled = False
        If wb = True Then
            AppState.HiddenFormInstance.Hide()
        End If
        ' Main and clock timers start only after ReadyToShow is set; the label and two pictures
        ' move up 8 pixels each time this runs.
        ReadyToShow = True : AppState.TimerInstance.StartTimers() : AppState.TimerInstance.StartClock() : MainTimer.Enabled = True : ClockTimer.Enabled = True : AppState.CpuMeterInstance.Hide() : Label32.Top -= 8 : PictureBox2.Top -= 8 : PictureBox1.Top -= 8
        AppState.TimerInstance.UpdateTimerDisplay() : _dataChanged = True
        SelectEntry(AppState.SelectedRow) : AppState.TimerInstance.UpdateTimerDisplay() : RemoveDuplicateEntries()
        SwapMatchingEntries()


        ' The help text is read with the system's default ANSI code page; if the file is absent,
        ' the box keeps its current text.
        Dim text2 As String = Application.StartupPath & "\" & "使用Files\簡易説明.txt"
        If File.Exists(text2) Then
            InputTextBox.Text = File.ReadAllText(text2, System.Text.Encoding.Default)
        End If

        ShowInTaskbar = False : Threading.Thread.Sleep(100) 'ログインして一秒たってもパソコンは動作が重いので
        _currentWidth = AppState.HiddenFormInstance.Width : _currentHeight = AppState.HiddenFormInstance.Height
        ComboBox4.Text = "毎日" : AppState.OpenCount = 2 : SecondComboBox.Text = "全部均等"
        ' Month 1 to 12 and day 1 to 31 are used directly as indexes, so these combo boxes need at
        ' least 13 and 32 items or SelectedIndex throws.
        ComboBox3.SelectedIndex = DateAndTime.Now.Month : ComboBox2.SelectedIndex = DateAndTime.Now.Day : ShowDetailsCheckBox.Checked = AppState.IsTopmost

        InputTextBox.Enabled = False : SharedState.EnableAnimation = True : AutoSaveCheckBox.Checked = True : SetAllExpiryDates() : AppState.TimerInstance.StartTimers() : _isIdle = False : _isReady = True
        ' The CPU gadget is shown again only when CachedFileName is not "XP" and IsAccentVisible
        ' is set.
        If AppState.CachedFileName <> "XP" Then
            If AppState.IsAccentVisible Then
                SharedState.DefaultIconSize = AppState.NegativeOffset : SharedState.IconSizeLimit = AppState.NegativeOffset : AppState.CpuGadgetInstance.Show()
            End If
        End If

        ScaleFactor = 1 : WindowState = FormWindowState.Minimized
        IsExiting = True
        If FirstCheckBox.Checked Then MainTabControl.SelectedTab = FirstTabPage
        '起動時刻管理を実行した時刻を記録
        LastActivityTime = Now
        DetectSpecialItem()
        Dim dd4 As Date = Now
        Dim dt4 As DateTime = CDate(Now.Year & "/" & Now.Month & "/" & Now.Day)
        AppState.CachedIndex = DateAndTime.DateDiff(DateInterval.Year, dt4, dd4, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1)

        ' StartedAt is LastStopTime moved back ten years and also becomes _baseDate.
        AppState.StartedAt = DateAdd(DateInterval.Year, -10, AppState.LastStopTime) : _baseDate = AppState.StartedAt
        If WindowState = FormWindowState.Normal Then EntryListPicture.Refresh() : ListPanel.Refresh() : PictureBoxRec.Refresh() : TimelinePanel.Refresh()
        LastActivity = Now
        LastActivityTime = Now
        ' The next check is due ten seconds from now.
        NextCheckTime = DateAndTime.DateAdd(DateInterval.Second, 10, Now)
        AppState.IsMaximized = False : IsActive = True : TrayMenu.Enabled = True : TrayMenu.Refresh() : UndoMenuItem.Enabled = True : RedoMenuItem.Enabled = True
        UpdateHourlyBackground()

        If WindowState = FormWindowState.Normal Then loadDefaultSchedule()
        ' Unless silent, a LaunchCount of 0 returns the window to normal state.
        If AppState.IsSilent = False Then
            If LaunchCount = 0 Then WindowState = FormWindowState.Normal
        End If
        ' Command data is loaded again after the startup changes, then the extension table and
        ' item links are rebuilt from it.
        AppState.SettingsInstance.LoadCommandData() : AppState.SettingsInstance.BuildExtensionTable()
        AppState.SettingsInstance.ResolveItemLinks()
        UpdateTrackFlags()
        UpdateFilterFlags()
        System.Threading.Thread.Sleep(100)
        IsPostLoad = True
        AppState.TrayMenuInstance.PopulateMenu()
        ' Track position is ten times the ratio of base width to WorkAreaWidth, clamped to the bar's
        ' range. For 960 / 1920 this gives 5.
        Dim ima As Integer = Int((_baseWidth / AppState.WorkAreaWidth) * 10)
        If ima < ScrollTrackBar.Minimum Then ima = ScrollTrackBar.Minimum
        If ima > ScrollTrackBar.Maximum Then ima = ScrollTrackBar.Maximum
        ScrollTrackBar.Value = ima
        SyncViewModeSelection()
        RefreshTimer.Enabled = True
        _isFullyLoaded = True
        ' A saved normal state minimizes and calls resumeFromSuspend. Both branches play the
        ' whistle with WaitToComplete, which blocks until the sound ends. Of the three
        ' SecondCheckBox2 assignments, only the first can raise CheckedChanged.
        Dim wf As FormWindowState = AppState.MainWindowState
        If wf = FormWindowState.Normal Then
            WindowState = FormWindowState.Minimized : resumeFromSuspend()
            My.Computer.Audio.Play(Global.Media.Assets.WhistleSound, AudioPlayMode.WaitToComplete)
            SecondCheckBox2.Checked = True : SecondCheckBox2.Checked = True : SecondCheckBox2.Checked = True
        Else
            My.Computer.Audio.Play(Global.Media.Assets.WhistleSound, AudioPlayMode.WaitToComplete)
        End If
    End Sub

    '前回の終了から時間が短い時は起動後の項目をスキップするか問い合わせます
    Private Sub CheckRestartInterval()
        ' Nothing is asked when the executable store file is missing.
        Dim name As String = AppState.StartTimeLogFolder & "\" & AppState.ExeFileStoreName
        If File.Exists(name) = False Then Exit Sub
        Dim nametime As String = AppState.StartTimeLogFolder & "\" & "起動時刻管理設定.dat"
        If File.Exists(nametime) = True Then
            Dim dt As DateTime = File.GetLastWriteTime(nametime)
            ' DateDiff by minute counts minute boundaries crossed, so a last write at 10:00:59
            ' with now 10:30:00 gives 30 and still prompts. Yes sets SkipStartupTasks, No
            ' NormalStartup and Cancel SkipAllStartup; other results leave all three unset.
            Dim time As Long = DateAndTime.DateDiff(DateInterval.Minute, dt, Now)
            If time <= 30 Then
                Dim answer As MsgBoxResult = MessageBoxHelper.ShowMessageBox("前回起動終了後30分以内なので「起動後」項目みのをスキップしますか", "再起動", 15, "スキップ", "通常起動", "全部実行しない")
                If answer = MsgBoxResult.Yes Then
                    SkipStartupTasks = True
                ElseIf answer = MsgBoxResult.No Then
                    NormalStartup = True
                ElseIf answer = MsgBoxResult.Cancel Then
                    SkipAllStartup = True
                End If
            End If
        End If
    End Sub

    Private Sub ValidateLayout()
        Try
            ' Reads the icon width of entry 36; any exception, such as fewer than 37 entries or a
            ' missing image, is swallowed and nothing changes.
            If AppState.SelectedEntries(36).IconImage.Width <= 4 Then
                Dim dummy As Integer = 0
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Sets HasSpecialItem when any entry has AlphaLevel 0, SortIndex 3 and IsDefault True; it
    ''' never clears the flag, so a True from an earlier call stays.
    ''' </summary>
    Private Sub DetectSpecialItem()
        For i As Integer = 0 To AppState.SelectedEntries.Length - 1
            Dim key, mode As Integer
            Dim ext As Boolean
            key = AppState.SelectedEntries(i).AlphaLevel : mode = AppState.SelectedEntries(i).SortIndex : ext = AppState.SelectedEntries(i).IsDefault
            If key = 0 And mode = 3 And ext = True Then
                HasSpecialItem = True
            End If
        Next
    End Sub

    ''' <summary>
    ''' Copies the gadget counters into AppState and saves. The three timers are off while entries,
    ''' playback and schedule are rebuilt, then all three are enabled regardless of their prior
    ''' state.
    ''' </summary>
    Public Sub SaveStateAndRefresh()
        AppState.ElapsedSeconds = AppState.CpuGadgetInstance.ElapsedSeconds
        AppState.StepCount = AppState.CpuGadgetInstance.StepCount
        AppState.StartupSettingsInstance.SaveSettings() : MainTimer.Enabled = False : RefreshTimer.Enabled = False : ClockTimer.Enabled = False
        RefreshEntries() : ResetEntryStates() : ResumePlayback() : RefreshSchedule()
        MainTimer.Enabled = True : RefreshTimer.Enabled = True : ClockTimer.Enabled = True
    End Sub

    ''' <summary>
    ''' Restores only when the main log folder is missing and the StartTimeLogPrefix folder holds at
    ''' least five files. Top-level files are copied into a newly created folder, _hasPendingSave is
    ''' set and True returned. Fewer files or any exception return False, and an exception can leave
    ''' a partial copy.
    ''' </summary>
    Private Function RestoreFromBackup() As Boolean
        If Directory.Exists(AppState.StartTimeLogFolder) = False AndAlso Directory.Exists(AppState.StartTimeLogPrefix) Then
            Dim file() As String
            Try
                file = Directory.GetFiles(AppState.StartTimeLogPrefix)
                If file.Length >= 5 Then
                    Directory.CreateDirectory(AppState.StartTimeLogFolder)
                    For i As Integer = 0 To file.Length - 1
                        Dim pathbefore As String = file(i)
                        Dim pathafter As String = AppState.StartTimeLogFolder & "\" & Path.GetFileName(pathbefore)
                        FileSystem.FileCopy(pathbefore, pathafter)
                    Next
                Else
                    Return False
                End If
            Catch ex As Exception
                Return False
            End Try
            _hasPendingSave = True : Return True
        End If
        Return False
    End Function
    Private Sub RestoreReserveFiles()
        ' Copies every file from the 予備 subfolder into the main log folder and stamps the
        ' subfolder's write time with now; on failure a message is shown, and files copied so far
        ' remain.
        Dim dirbox As String = AppState.StartTimeLogFolder & "\" & "予備"
        Dim file() As String
        Try
            file = Directory.GetFiles(dirbox)
            For i As Integer = 0 To file.Length - 1
                Dim pathbefore As String = file(i)
                Dim pathafter As String = AppState.StartTimeLogFolder & "\" & Path.GetFileName(pathbefore)
                FileSystem.FileCopy(pathbefore, pathafter)
            Next
            Directory.SetLastWriteTime(dirbox, Now)
        Catch ex As Exception
            ShowMessageForm("名前読み込み", "「予備」の読み込みに失敗しました") : Exit Sub
        End Try
    End Sub

    '起動時刻管理が使うフォルダ保存先を決める
    Private Sub VerifyDriveLocation()
        Dim textdir As String = Application.StartupPath
        ' Keeps only the first two characters as the drive, e.g. "D:" from "D:\Tools".
        textdir = Mid(textdir, 1, 2)
        Dim driveInfo As System.IO.DriveInfo = My.Computer.FileSystem.GetDriveInfo(textdir)
        Dim te As IO.DriveType = driveInfo.DriveType
        ' On a removable drive other than C:, the save paths point at that drive, a message is
        ' shown and End terminates the process; otherwise the drive string is stored in
        ' LastStatusText.
        If te.ToString = "Removable" And textdir <> "C:" Then
            AppState.AppDataFolder = textdir & "\" & "SaveData消去禁止"
            AppState.StartTimeLogFolder = AppState.AppDataFolder & "\" & "起動時刻管理_"
            MsgBox("このプログラムはUSBメモリでなく、HDDドライブ内に置かないと正常に動きません")
            End
        End If
        AppState.LastStatusText = textdir
    End Sub

End Class

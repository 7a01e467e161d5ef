' Runs a guided tour of the main form, resets all saved data to its initial state, and opens or
' shows the help manuals. The tour checkbox CheckBox turns the tour label and the advance button
' Button22 on or off. Each click of Button22 adds one to AppState.RepeatLimit, and
' ShowNavigationStep then shows the step for that number from 0 to 22. At step 22 the tour ends
' and the counter goes back to 0. Clearing the tooltip checkbox at step 21 jumps straight to the
' final step. The two reset buttons ask for confirmation and then call ResetToDefaults, which
' rebuilds every list and the schedule in a long fixed sequence behind a progress form.
Imports System.IO
Imports System.Text
Imports System.Threading

Partial Public Class MainForm2
    Inherits Form

    ''' <summary>
    ''' Set to True only once, near the end of ResetToDefaults; nothing in this file reads it.
    ''' </summary>
    Dim _isPrepared As Boolean

    ''' <summary>
    ''' Shows the tour step numbered by AppState.RepeatLimit: the message, an optional pointer hint,
    ''' a target value in AppState.MaxDuration, a tab switch or a resize, and then a flash of the
    ''' label and button. It is called by OnNavTimerTick after the increment and by
    ''' OnTooltipCheckedChanged for the final step.
    ''' </summary>
    Private Sub ShowNavigationStep()
        ' Guards against re-entry: a call that arrives while a step is still being shown returns
        ' at once. The checkbox changes below fire handlers while the step is running, and the
        ' flash loops call Refresh and Sleep.
        Static isShowingStep As Boolean = False

        If isShowingStep Then Exit Sub
        isShowingStep = True

        Dim navMessage As String
        navMessage = ""

        Dim pointerHint As String
        pointerHint = ""

        Dim fitFull As Boolean
        fitFull = False

        Dim fitHalf As Boolean
        fitHalf = False

        navMessage = ""

        ' Reset on every step so that steps without a hint leave 0. Hinted steps set a value
        ' matching the list their message names: 1 for the EXE list (steps 3 and 8), 2 for the
        ' file list (steps 4 and 9), 3 for the option list (steps 5 and 6), 4 for the time list
        ' (steps 1, 16 and 19) and 5 for step 17.
        AppState.MaxDuration = 0

        Select Case AppState.RepeatLimit
            ' Step 0 starts the tour and expands the form to full size. When AppState.IsReady is
            ' set, timed launching is paused here by checking FirstCheckBox; step 22 later reads
            ' that box to decide whether to resume.
            Case 0
                navMessage = "ナビ起動中です.　ナビの順番に実行することで使い方が理解できます"
                fitFull = True

                If AppState.IsReady Then
                    FirstCheckBox.Checked = True
                    AppState.IsWarningShown = True
                End If

            Case 1
                navMessage = "時刻登録項目を選択します.時刻一覧の上でホイールボタンを動かして一覧を移動できます.ダブルクリックで決定します."

                pointerHint = "ここを上下ドラッグしてダブルクリックで決定"

                AppState.MaxDuration = 4

            Case 2
                CheckBox5.Checked = True
                navMessage = "実行ボタンで選択した項目を実行できます.時間指定する前にEXEファイルの実行を確認できます."

            Case 3
                navMessage = "EXE項目を選択します.EXE一覧の上でホイールボタンを動かして一覧を移動できます.クリックで決定します.ダブルクリックすると時刻登録一覧にEXEが登録されているならその行の全設定に書き変わります.EXEのみ変えたい時はクリックします."

                pointerHint = "ここをドラッグして" & vbCrLf & "クリックで決定"

                AppState.MaxDuration = 1

            Case 4
                navMessage = "ファイル項目を選択します.ファイル一覧の上でホイールボタンを動かして一覧を移動できます.クリックで決定します.ダブルクリックすると時刻登録一覧にファイルが登録されているならその行の全設定に書き変わります.ファイルのみ変えたい時はクリックします."

                pointerHint = "ここをドラッグして" & vbCrLf & "クリックで決定"

                AppState.MaxDuration = 2

            Case 5
                navMessage = "オプション前項目を選択します.オプション一覧の上でホイールボタンを動かして一覧を移動できます.'前'マークの項目クリックで決定します.ダブルクリックすると時刻登録一覧にオプション前が登録されているならその行の全設定に書き変わります.オプション前のみ変えたい時はクリックします."

                pointerHint = "ここを上下ドラッグして" & vbCrLf & "前ﾏｰｸをクリック"

                AppState.MaxDuration = 3

            Case 6
                navMessage = "オプション後項目を選択します.オプション一覧の上でホイールボタンを動かして一覧を移動できます.'後'マークの項目クリックで決定します.ダブルクリックすると時刻登録一覧にオプション後が登録されているならその行の全設定に書き変わります.オプション後のみ変えたい時はクリックします."

                pointerHint = "ここを上下ドラッグして" & vbCrLf & "後ﾏｰｸをクリック"

                AppState.MaxDuration = 3

            Case 7
                CheckBox5.Checked = True
                navMessage = "選択したEXE,ファイル,前オプション,後オプションの組み合わせで実行します．"

            Case 8
                navMessage = "任意のEXEをEXE一覧にドラッグドロップしてEXEを新たに登録します.間違ってEXEを登録したならEXE一覧の右クリックのメニューを使って削除できます."

                pointerHint = "ここにEXEを" & vbCrLf & "ドラッグドロップ"

                AppState.MaxDuration = 1

                fitHalf = True


            Case 9
                navMessage = "任意のファイルをファイル一覧にドラッグドロップしてEXEを新たに登録します.間違ってファイルを登録したならファイル一覧の右クリックのメニューを使って削除できます."

                pointerHint = "ここにファイルを" & vbCrLf & "ドラッグドロップ"

                AppState.MaxDuration = 2

            Case 10
                navMessage = "オプション'前','後'ボックスに文字を入力してから登録ボタンをクリックしてオプション文字を登録します.半透明Viewerの複雑なオプション指定はViewer設定ボタンを使うことで簡単に設定できます."

                ' Steps 10 to 21 also switch to the tab their message refers to: TabPage2 for step
                ' 10, TabPage1 for steps 11 to 13, MainTabPage for step 14, and FirstTabPage for
                ' steps 20 and 21.
                MainTabControl.SelectedTab = TabPage2

                fitFull = True

            Case 11
                navMessage = "起動する曜日を選択します.初めて使う場合は'毎日'の設定にしておくといいでしょう."

                MainTabControl.SelectedTab = TabPage1

            Case 12
                navMessage = "時計画面で起動時刻を選択します.長針短針を回して直観的に時刻を変更できます."

                MainTabControl.SelectedTab = TabPage1

            Case 13
                navMessage = "起動時刻を選択します.時刻の秒まで設定できるので、EXCELなど起動に時間がかかるEXE実行では予定起動時間の十数秒前に設定して起動時間を指定時間に合わせることもできます."

                MainTabControl.SelectedTab = TabPage1

            Case 14
                navMessage = "'EXEフォーム最小化'か'EXEフォーム通常'のどちらかを選択します.EXE実行時にフォームを表示させたい時は'通常'に、フォームが表示されると邪魔な場合やEXEをバックグランドで実行させたい時は'最小化'を選択します.ただし、EXEソフトによっては最小化指定しても画面が出てくるソフトも多数存在します."

                MainTabControl.SelectedTab = MainTabPage

            Case 15
                navMessage = "今まで選択してきた各項目の状態で'新規登録'ボタンをクリックして登録します.登録すれば指定時間が来ると設定項目通りに自動でEXEが起動します."

            Case 16
                navMessage = "時刻登録項目の内容を変更したい場合には、変更したい項目をダブルクリックして表示させます."

                pointerHint = "ここを上下ドラッグしてダブルクリックで決定して" & vbCrLf & "時刻項目１レコードの各ファイル情報をを読み込む"

                AppState.MaxDuration = 4

            Case 17
                navMessage = "変更したい項目をクリックしたり入力したりして書き換えます."

                pointerHint = "クリックして変更"

                AppState.MaxDuration = 5

            Case 18
                navMessage = "項目を部分的に変更したら'書換登録'ボタンをクリックして書き換えを決定します.表示中の時刻登録項目に変更が上書きされます.上書きしたくない時は'新規登録'ボタンで新たな項目として登録します.あとはこの繰り返しで各設定を変更していきます"

            Case 19
                navMessage = "1度登録した時刻項目はチェックボックス部分をクリックすることで簡単に実行をon/offできます.項目毎に実行したい物のみを自由に選択できます."

                pointerHint = "項目を１つクリック選択後に" & vbCrLf & "チェックボックスをクリックして" & vbCrLf & "実行のｏｎ／ｏｆｆを切り替え"

                AppState.MaxDuration = 4

            Case 20
                navMessage = "全時刻項目を設定し終えたら'スタートアップに登録して自動起動'にチェックをいれます.これでWindowsが現在のアカウントで立ち上がる度にこのソフトが起動されて、指定時間で登録した各EXEが自動で起動されるようになります."

                MainTabControl.SelectedTab = FirstTabPage

            Case 21
                navMessage = "見やすく実行するために説明用ToolTipを消します.チェックを再び入れることでいつでも復活できます."

                MainTabControl.SelectedTab = FirstTabPage

            Case 22
                navMessage = "一通りのナビ説明は終わりです.ナビにチェックをいれることで再びナビ説明が見れます."

        End Select

        Label1.Text = navMessage

        AppState.Priority = 2

        ' The full-size fit wins if both flags are set, though no step sets both; step 8 alone
        ' uses the half size.
        If fitFull Then
            FitToFullSize()
        ElseIf fitHalf Then
            FitToHalfSize()
        End If

        Dim s As Integer

        ' Blinks the label three times with 20 ms per phase, about 120 ms blocking the UI thread.
        ' Refresh is needed because Sleep would otherwise swallow the repaints. The label ends in
        ' its normal colours.
        For s = 1 To 3
            Label1.ForeColor = Color.Yellow
            Label1.BackColor = Color.Red
            Label1.Refresh()
            Thread.Sleep(20)
            Label1.ForeColor = Color.Black
            Label1.BackColor = Panel.BackColor
            Label1.Refresh()
            Thread.Sleep(20)
        Next

        ' The button loop runs its phases in the opposite order, so Button22 is left yellow on red
        ' as the highlighted control to click next.
        For s = 1 To 3
            Button22.ForeColor = Color.Black
            Button22.BackColor = Panel.BackColor
            Button22.Refresh()
            Thread.Sleep(20)
            Button22.ForeColor = Color.Yellow
            Button22.BackColor = Color.Red
            Button22.Refresh()
            Thread.Sleep(20)
        Next

        If pointerHint <> "" Then
            ShowPointerHint(pointerHint)
        End If

        ' At step 0 launching is paused even when IsReady is false, unlike the check in Case 0,
        ' and the user is told that scheduled items will not start during the tour.
        If AppState.RepeatLimit = 0 Then
            FirstCheckBox.Checked = True

            AppState.ShowInfoMessage("ナビ説明のため、一時的に時刻起動機能を停止させます" & vbCrLf & "設定時間になっても各項目は起動されません")

        End If


        ' Step 22 ends the tour. The paused state is read first, and then the tour checkbox is
        ' cleared. That fires OnNavToggleChanged, which at RepeatLimit 22 hides the button but
        ' returns early, so Label1 keeps the closing message.
        If AppState.RepeatLimit = 22 Then

            Dim wasStopped As Boolean

            wasStopped = FirstCheckBox.Checked

            CheckBox.Checked = False

            ' Launching is resumed only if the tour had paused it and IsReady is set. StartTime is
            ' reset to Now before RefreshSchedule3, after a 3-second pause so the message can be
            ' read.
            If wasStopped Then
                showMessageWindow("ナビ終了", "ナビ終了なので、一時的にストップしていた時刻起動機能を再開させます")

                Thread.Sleep(3000)

                If AppState.IsReady Then
                    FirstCheckBox.Checked = False
                    AppState.StartTime = Now()
                    RefreshSchedule3()
                End If
            Else
                showMessageWindow("ナビ終了", "一通りのナビ説明は終わりです")

                Thread.Sleep(3000)
            End If

            ' Both boxes are cleared whichever branch ran. Setting CheckBox again fires no event
            ' because it is already unchecked. RepeatLimit 0 makes the next tour start from the
            ' beginning.
            FirstCheckBox.Checked = False
            CheckBox.Checked = False

            AppState.RepeatLimit = 0

        End If


        ' Cleared only after the closing work, so clicks that arrive during the 3-second waits
        ' cannot start a second pass.
        isShowingStep = False

    End Sub

    ''' <summary>
    ''' Full reset that also deletes the backup settings. The tab control is disabled while the
    ''' Yes/No question is open and is re-enabled whatever the answer.
    ''' </summary>
    Private Sub OnDeleteBackupsClick(sender As Object, e As EventArgs) Handles DeleteBackupsButton.Click
        MainTabControl.Enabled = False

        Dim question As String

        question = "保存されている全部の予備保存設定も跡形もなく削除してダウンロード直後に戻しますか"

        If AppState.ShowMessage(question, MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            ResetToDefaults(True)
            _hasRecords = False
        End If

        MainTabControl.Enabled = True

    End Sub

    ''' <summary>
    ''' Reset that keeps the backup settings. Passing False also makes ResetToDefaults save a new
    ''' dated preset at the end.
    ''' </summary>
    Private Sub OnResetKeepBackupsClick(sender As Object, e As EventArgs) Handles ResetKeepBackupsButton.Click
        MainTabControl.Enabled = False

        Dim question As String

        question = "予備保存設定はそのまま残して" & vbCrLf & "全てのEXE,ファイル,オプション,時刻項目を削除して初期状態に戻しますか"

        If AppState.ShowMessage(question, MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            ResetToDefaults(False)
            _hasRecords = False
        End If

        MainTabControl.Enabled = True

    End Sub

    ''' <summary>
    ''' Rebuilds every list, schedule and setting in a fixed order while StartupWaitForm shows
    ''' progress as step/total. With deleteFiles True it first removes the data folders and the name
    ''' folder; with False it keeps them and saves a uniquely named preset. The flags set at the top
    ''' (IsMaximized, _hasRecords, _initializing, _busy, AutoSaveEnabled, IsConfirmed) stay raised
    ''' until the matching lines near the end.
    ''' </summary>
    Private Sub ResetToDefaults(deleteFiles As Boolean)
        AppState.IsMaximized = True

        _hasRecords = True


        SecondComboBox.Text = "全部均等"

        ApplyLayout(1)

        _dpiScale = 1.0


        If Not AppState.ShowToolbar Then
            CheckBox3.Checked = True
        Else
            FifthCheckBox2.Checked = True
        End If

        FirstCheckBox.Checked = True

        ' Both timers stay off for the whole rebuild and are turned back on only after the wait
        ' form closes.
        PrimaryTimer.Enabled = False
        SecondaryTimer.Enabled = False

        ' The progress counter starts at 1 and goes up before each status update. The last update
        ' shows total/total no matter how far the counter got.
        _progressStep = 1

        _initializing = True
        _busy = True

        Dim waitForm As StartupWaitForm

        waitForm = New StartupWaitForm

        waitForm.SettingsLabel.Text = "初期設定中"

        waitForm.Show()

        waitForm.SetStatusText("1/" & _progressTotal)

        ' Lets the wait form paint before the long synchronous work that follows on the UI thread.
        Application.DoEvents()

        AppState.IsUpdateAvailable = False

        ' Each folder is deleted inside its own Try with an empty Catch, so a locked folder skips
        ' only that folder and the reset continues. Only AnyFileSaveFolder is created again,
        ' empty; the CopyFiles, ScreenSaver, ScriptFiles and viewer settings folders are simply
        ' removed.
        If deleteFiles Then 'ファイルの削除を行うなら

            If Directory.Exists(AppState.AnyFileSaveFolder) Then

                Try
                    My.Computer.FileSystem.DeleteDirectory(AppState.AnyFileSaveFolder, FileIO.DeleteDirectoryOption.DeleteAllContents)
                    Directory.CreateDirectory(AppState.AnyFileSaveFolder)
                Catch ex As Exception

                End Try
            End If


            Dim copyFilesDir As String
            copyFilesDir = Application.StartupPath & "\CopyFiles"


            If Directory.Exists(copyFilesDir) Then

                Try
                    My.Computer.FileSystem.DeleteDirectory(copyFilesDir, FileIO.DeleteDirectoryOption.DeleteAllContents)

                Catch ex As Exception

                End Try


            End If


            Dim screenSaverDir As String
            screenSaverDir = Application.StartupPath & "\ScreenSaver"


            If Directory.Exists(screenSaverDir) Then

                Try
                    My.Computer.FileSystem.DeleteDirectory(screenSaverDir, FileIO.DeleteDirectoryOption.DeleteAllContents)

                Catch ex As Exception

                End Try


            End If


            Dim scriptFilesDir As String
            scriptFilesDir = Application.StartupPath & "\ScriptFiles"


            If Directory.Exists(scriptFilesDir) Then

                Try
                    My.Computer.FileSystem.DeleteDirectory(scriptFilesDir, FileIO.DeleteDirectoryOption.DeleteAllContents)

                Catch ex As Exception

                End Try
            End If

            Dim viewerSettingsDir As String

            viewerSettingsDir = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\Galrero\半透明Viewer_"

            Try
                ' This deletion goes through the FileSystem overload with UI options: it deletes
                ' permanently instead of using the recycle bin and shows a dialog only on error.
                If Directory.Exists(viewerSettingsDir) Then My.Computer.FileSystem.DeleteDirectory(viewerSettingsDir, FileIO.UIOption.OnlyErrorDialogs, FileIO.RecycleOption.DeletePermanently)

            Catch ex As Exception

            End Try

        End If

        AppState.AutoSaveEnabled = True

        ' Blocks user input to the form until the rebuild is done.
        Me.Enabled = False

        AppState.ClickCount = 0
        AppState.ScaleFactor = 0.0
        AppState.Offset = 0
        AppState.DragStartX = 0
        AppState.DragStartY = 0.0
        AppState.DropIndex = 0
        AppState.DragStartX = 0
        AppState.DragStartY = 0.0
        AppState.DropIndex = 0


        AppState.SelectedRow = 0

        AppState.SelectedColumn = 0
        AppState.HoverIndex = 0

        PrimaryTimer.Enabled = False
        SecondaryTimer.Enabled = False

        Label2.ForeColor = Color.Red

        Label2.Refresh()

        ' Each array is cut to a single element at index 0. The loading calls below must fill them
        ' again before they are indexed at the detail text boxes further down.
        ReDim AppState.MenuItems(0)
        ReDim AppState.AlternateMenuItems(0)

        ReDim AppState.ScheduleRules(0)
        ReDim AppState.SelectedEntries(0)

        ValidateRequiredFiles()

        AppState.SettingsInstance.ResetItems()


        AppState.ScheduleEngineInstance.LoadFilesAndBuildSchedule()


        _progressStep = _progressStep + 1

        waitForm.SetStatusText(_progressStep & "/" & _progressTotal)

        AppState.SettingsInstance.BuildExtensionTable()

        _progressStep = _progressStep + 1

        waitForm.SetStatusText(_progressStep & "/" & _progressTotal)

        ' The _initializing flag has been True since the start of the rebuild; it is cleared
        ' before the first entry refresh.
        _initializing = False

        RefreshEntries()

        ResetEntryStates()
        ResumePlayback()
        RefreshSchedule()

        ReloadEntries()

        StartPlayback()

        SaveSettings()

        StopPlayback()
        PausePlayback()
        SkipToNext()

        ClearSchedule()

        RefreshEntries2()


        _busy = True

        AppState.IsMinimizedToTray = True

        AppState.ScheduleEngineInstance.RunScheduleLoop()

        _progressStep = _progressStep + 1

        waitForm.SetStatusText(_progressStep & "/" & _progressTotal)


        ConfigureEndMusic()
        ConfigureSamplePlayback()
        ConfigureChimeMusic()


        SwapMatchingEntries()

        _progressStep = _progressStep + 1

        waitForm.SetStatusText(_progressStep & "/" & _progressTotal)

        AssignCategories()

        AppState.ScheduleEngineInstance.ApplyLocalizedLabels()

        _progressStep = _progressStep + 1

        waitForm.SetStatusText(_progressStep & "/" & _progressTotal)

        SkipToNext()

        ResolveReferences()


        RefreshEntries()

        ResetEntryStates()
        ResumePlayback()
        RefreshSchedule()
        ClearSchedule()

        AppState.TimerInstance.RebuildSortOrder()
        AppState.TimerInstance.ApplySortMode()

        RefreshEntries2()

        AppState.TimerInstance.Restart()

        _isInitialized = True
        _isPrepared = True

        AppState.SettingsInstance.BuildExtensionTable()

        AppState.SettingsInstance.ResolveItemLinks()

        UpdateTrackFlags()

        _progressStep = _progressStep + 1

        waitForm.SetStatusText(_progressStep & "/" & _progressTotal)

        SelectEntry(AppState.SelectedRow)

        AppState.StartTime = Now()
        NeedsRefresh = True

        Label2.Visible = False

        AppState.SettingsInstance.LoadCommandData()

        AppState.SettingsInstance.BuildExtensionTable()

        AppState.SettingsInstance.ResolveItemLinks()

        UpdateTrackFlags()

        AppState.StartupSettingsInstance.ResetDefaults()

        SyncControlsFromSettings()

        _progressStep = _progressStep + 1

        waitForm.SetStatusText(_progressStep & "/" & _progressTotal)

        ' Copies the reset AppState values into the controls. These assignments fire the controls'
        ' own change handlers; for example, setting ThirdCheckBox runs OnTooltipCheckedChanged and
        ' syncs both tooltip components again.
        FirstNumericUpDown.Value = AppState.IntervalSeconds

        SecondNumericUpDown.Value = AppState.WarningSeconds

        FirstCheckBox.Checked = AppState.IsWarningShown

        If AppState.IsLocked Then
            SecondCheckBox.Checked = True
        End If

        FifthCheckBox.Checked = AppState.IsSilent

        FourthCheckBox2.Checked = AppState.UseSystemTray

        If Not AppState.IsSilent Then
            My.Forms.MainForm.ShowInTaskbar = False
        End If

        ToolTip.Active = AppState.ShowBalloon

        ThirdCheckBox.Checked = AppState.ShowBalloon

        EnableOptionCheckBox.Checked = AppState.IsResizable

        VerboseCheckBox.Checked = AppState.ConfirmOnExit

        ' Clears all four limit menu items first, then checks the one matching RetentionDays (5,
        ' 10, 50 or 100). Any other value leaves none checked.
        clearLimitChecks()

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

        OptionItem2.Checked = False
        OptionItem3.Checked = False
        OptionItem4.Checked = False
        OptionItem1.Checked = False

        AppState.SampleCount = 4

        SecondRadioButton.Checked = True
        FirstRadioButton.Checked = True
        MenuItem23.Checked = True

        _progressStep = _progressStep + 1

        waitForm.SetStatusText(_progressStep & "/" & _progressTotal)

        SyncControlsFromSettings()

        Me.Enabled = True

        Me.Show()

        AppState.IsConfirmed = True

        AppState.ClickCount = 0
        AppState.ScaleFactor = 0.0
        AppState.DragStartX = 0
        AppState.DragStartY = 0.0
        AppState.SnapX = 0
        AppState.SnapY = 0
        AppState.SelectedRow = 0
        AppState.SnapY = 0

        AppState.ReadyCount = 0
        AppState.ReadCount = 1

        AppState.PendingTitle = ""
        AppState.PendingMessage = ""

        ListDisplay1.Refresh()
        ListDisplay2.Refresh()
        ListDisplay4.Refresh()
        ListDisplay3.Refresh()

        ' The indices were just set to 0 (ClickCount, DragStartX, ReadyCount) and 1 (ReadCount),
        ' so ScheduleRules must hold at least two entries after the rebuild, or the index at
        ' ReadCount fails.
        FirstDetailTextBox.Text = AppState.MenuItems(AppState.ClickCount).Title
        PictureBox2.Refresh()

        SecondDetailTextBox.Text = AppState.AlternateMenuItems(AppState.DragStartX).Title
        PictureBox1.Refresh()

        ThirdDetailTextBox.Text = AppState.ScheduleRules(AppState.ReadyCount).Name
        FourthDetailTextBox.Text = AppState.ScheduleRules(AppState.ReadCount).Name

        ' Both flags are True only while the two text boxes below are filled and are cleared right
        ' after.
        _isSettingEditorText = True
        _isSettingAltText = True

        ThirdTextBox.Text = AppState.ScheduleRules(AppState.ReadyCount).Name
        FourthTextBox.Text = AppState.ScheduleRules(AppState.ReadCount).Name


        _isSettingEditorText = False
        _isSettingAltText = False

        SkipStartupTasks = True

        CreateDesktopShortcut()

        AppState.TimerInstance.Initialize()

        AppState.TimerInstance.Activate()

        ' Only the full reset removes the saved names; DeleteNameFolder then reloads the preset
        ' list.
        If deleteFiles Then
            DeleteNameFolder()
        End If

        RefreshEntries()

        ResetEntryStates()
        ResumePlayback()
        RefreshSchedule()

        AppState.StartupSettingsInstance.SaveSettings()

        ' Builds a preset name that is not yet in SelectionComboBox. The first try has no suffix;
        ' each clash adds 1 to attempt, so the suffixes go "2", "3" and so on. Because nameExists
        ' is set to False again at the top, each pass checks the list afresh.
        If Not deleteFiles Then

            Dim suffix As String


            suffix = ""

            Dim attempt As Integer

            attempt = 1

Again:

            Dim nameExists As Boolean

            nameExists = False

            Dim presetName As String

            ' Right pads with zeros: a month of 3 gives "00003", and its last two characters are
            ' "03". The year keeps four digits, and month and day keep two.
            presetName = Strings.Right("0000" & Now.Year, 4) & "_" & Strings.Right("0000" & Now.Month, 2) & "_" & Strings.Right("0000" & Now.Day, 2) & "※リセット後" & suffix

            Dim s As Integer


            For s = 0 To SelectionComboBox.Items.Count - 1

                If presetName = SelectionComboBox.Items(s) Then
                    nameExists = True
                End If


            Next

            If nameExists Then
                attempt = attempt + 1
                suffix = attempt.ToString
                GoTo Again
            End If

            ' The chosen name is placed in NameTextBox just before SavePreset runs.
            NameTextBox.Text = presetName

            SavePreset()

        End If

        _progressStep = _progressStep + 1

        waitForm.SetStatusText(_progressTotal & "/" & _progressTotal)

        DirtyFirstList = True
        DirtySecondList = True
        DirtyTimeList = True

        SetAllExpiryDates()

        waitForm.Close()

        ThirdRadioButton.Checked = True

        SyncViewModeSelection()

        ' Timers are turned back on only once the wait form is closed and the view mode is synced.
        PrimaryTimer.Enabled = True
        SecondaryTimer.Enabled = True

        AppState.AutoSaveEnabled = False

        SixthCheckBox.Checked = False

        PendingRefresh = True


        ComboBox4.SelectedItem = "毎日"

        NumericUpDown2.Value = 22
        NumericUpDown1.Value = 0
        NumericUpDown3.Value = 0

        ListDisplay1.Refresh()
        ListDisplay2.Refresh()
        ListDisplay4.Refresh()
        ListDisplay3.Refresh()

        ' Removes the startup success flag file if it exists, so a later start does not find it.
        If IO.File.Exists(StartupCheck._startupOkFlagPath) Then
            IO.File.Delete(StartupCheck._startupOkFlagPath)
        End If


        AppState.CpuGadgetInstance.TopMost = True

        ' Ends the reset-in-progress state that was raised at the top of the method.
        AppState.IsMaximized = False

        _hasRecords = False

        _resetDone = True

        SelectViewPage(0)

        ShowMessageForm("リセット", "保存データのリセット" & vbCrLf & vbCrLf & "リセット完了しました")

        ' IsConfirmed has been True since the form was shown again and is cleared only after the
        ' completion message.
        AppState.IsConfirmed = False

    End Sub


    ''' <summary>
    ''' Deletes BasePath with all its contents and tells the user if that fails. The preset list is
    ''' reloaded in both cases, so it reflects whatever is left on disk.
    ''' </summary>
    Private Sub DeleteNameFolder()

        Try
            My.Computer.FileSystem.DeleteDirectory(BasePath, FileIO.DeleteDirectoryOption.DeleteAllContents)
        Catch ex As Exception
            ShowMessageForm("名前削除", "全名前の削除に失敗しました")
        End Try

        LoadSavedPresets()

    End Sub
    ''' <summary>
    ''' Advances the tour by one step. It does nothing unless the tour is on, because IsChanged
    ''' mirrors CheckBox. The static flag drops clicks that arrive while a step is still flashing or
    ''' waiting. Leaving step 0 with launching paused waits 3 seconds first. Because step 22 resets
    ''' the counter to 0, RepeatLimit stays within 0 to 22 here.
    ''' </summary>
    Private Sub OnNavTimerTick(sender As Object, e As EventArgs) Handles Button22.Click

        If Not AppState.IsChanged Then Exit Sub

        Static isAdvancing As Boolean = False

        If isAdvancing Then Exit Sub
        isAdvancing = True

        If AppState.RepeatLimit = 0 Then
            If FirstCheckBox.Checked Then
                Thread.Sleep(3000)
            End If
        End If

        AppState.RepeatLimit = AppState.RepeatLimit + 1

        ShowNavigationStep()

        _lastTick = Now()

        isAdvancing = False

    End Sub

    ''' <summary>
    ''' Turning the tour on shows the label and the button and hides the controls they overlap.
    ''' Turning it off leaves RepeatLimit where it was, so turning it on again continues from the
    ''' same step.
    ''' </summary>
    Private Sub OnNavToggleChanged(sender As Object, e As EventArgs) Handles CheckBox.CheckedChanged

        AppState.IsChanged = CheckBox.Checked

        If AppState.IsChanged Then


            Label1.Visible = True
            Button22.Visible = True

            FourthComboBox.Visible = False

            FourthCheckBox.Visible = False

            ThirdLabel2.Visible = False

        Else

            ' A blank label with the tour checkbox's background is laid exactly over Button22's
            ' bounds to fill the gap left by hiding the button.
            With ThirdLabel2
                .Left = Button22.Left
                .Top = Button22.Top
                .Width = Button22.Width
                .Height = Button22.Height
                .BackColor = CheckBox.BackColor

                .Visible = True
                .Text = ""

            End With

            Button22.Visible = False

            ' When the tour itself clears the checkbox at step 22, this returns early. Label1
            ' stays visible with the closing message, and the launch state is left to
            ' ShowNavigationStep.
            If AppState.RepeatLimit = 22 Then
                Exit Sub
            End If

            Label1.Visible = False
            FourthCheckBox.Visible = True

            ' Turning the tour off mid-way resumes timed launching when IsReady is set.
            ' FourthComboBox comes back only if FourthCheckBox is checked.
            If AppState.IsReady Then
                FirstCheckBox.Checked = False
            End If

            If FourthCheckBox.Checked Then
                FourthComboBox.Visible = True

            End If


            ' The static counter runs 1, 2, 3 and then back to 0. The tooltip question therefore
            ' appears on the 2nd, 5th, 8th and so on turn-off that gets past the step-22 exit, and
            ' only while tooltips are still on.
            Static _tooltipPromptCount As Integer = 0

            _tooltipPromptCount = _tooltipPromptCount + 1

            If _tooltipPromptCount = 2 Then


                If AppState.ShowBalloon Then
                    If AppState.ShowMessage("操作時にやや画面が見にくくなるツールチップ表示をやめますか", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                        ThirdCheckBox.Checked = False
                    End If
                End If

            End If

            If _tooltipPromptCount = 3 Then _tooltipPromptCount = 0


        End If


    End Sub

    ''' <summary>
    ''' Opens the help file by passing its path to HostOpen.Start, after unchecking the details box
    ''' and repainting. If the file is missing, both manual buttons are disabled and stay disabled.
    ''' </summary>
    Private Sub OnOpenManualClick(sender As Object, e As EventArgs) Handles NinthButton.Click, ThirdActionButton.Click

        If IO.File.Exists(AppState.StartTimeHelpFileName) Then

            ShowDetailsCheckBox.Checked = False
            Me.Refresh()
            HostOpen.Start(AppState.StartTimeHelpFileName)

            HelpHintLabel.Enabled = False

            HelpHintLabel.Text = ""

        Else
            NinthButton.Enabled = False
            ThirdActionButton.Enabled = False

        End If

    End Sub

    ''' <summary>
    ''' Lets the user pick an existing manual text file next to the help file and shows it in an
    ''' ExplanationForm. If that folder is missing, the button is disabled and hidden for good.
    ''' Cancelling waits one second before re-enabling the hint label.
    ''' </summary>
    Private Sub OnSaveManualAsClick(sender As Object, e As EventArgs) Handles SecondActionButton.Click

        Dim manualPath As String

        manualPath = System.IO.Path.GetDirectoryName(AppState.StartTimeHelpFileName)

        Dim manualName As String

        manualName = "起動時刻管理_説明書.txt"

        If Not System.IO.Directory.Exists(manualPath) Then

            SecondActionButton.Enabled = False
            SecondActionButton.Visible = False
            SecondActionButton.Text = ""

            Exit Sub
        End If


        HelpHintLabel.Enabled = False


        SaveFileDialog.FileName = manualName
        SaveFileDialog.InitialDirectory = manualPath

        ' Two filter entries: files whose names start with the ※ mark, and files whose names end
        ' in 説明書 or 点 before .txt.
        SaveFileDialog.Filter = "重要説明書ファイル(*.txt)|※*.txt;" & "|説明書ファイル (*.txt)|*説明書.txt;*点.txt"

        If SaveFileDialog.ShowDialog() = DialogResult.Cancel Then
            Thread.Sleep(1000)
            HelpHintLabel.Enabled = True
            Exit Sub
        End If

        manualPath = SaveFileDialog.FileName

        ' Only a file that already exists is shown; choosing a new name just re-enables the hint
        ' label and returns.
        If Not IO.File.Exists(manualPath) Then
            HelpHintLabel.Enabled = True
            Exit Sub
        End If

        manualName = IO.Path.GetFileNameWithoutExtension(manualPath)


        ' Only one manual form is opened here at a time: once _isReadOnly is set, later calls
        ' return. This method sets it and never clears it.
        If _isReadOnly Then
            Exit Sub
        End If

        Dim manualForm As New ExplanationForm

        _isReadOnly = True

        With manualForm

            ' The whole file is read as text with Encoding.Default.
            .DescriptionBox.Text = IO.File.ReadAllText(manualPath, System.Text.Encoding.Default)

            ShowDetailsCheckBox.Checked = False

            ._isSelectorEnabled = True

            Me.Refresh()

            Dim widthMargin As Integer
            Dim formHeight As Integer

            ' Sizes the form to cover the tab control and the first list. For example, with Left
            ' 8, Top 10, ListDisplay1 at Top 200 and Height 300, the form is the tab width plus 16
            ' wide and 20+200+300+32=552 high.
            widthMargin = MainTabControl.Left * 2
            formHeight = MainTabControl.Top * 2 + ListDisplay1.Top + ListDisplay1.Height + 32

            .Size = New Size(MainTabControl.Width + widthMargin, formHeight)

            .Location = Me.Location

            .DescriptionBox.Size = New Size(.ClientSize.Width, .ClientSize.Height - .SizeToggleButton.Height)

            ' The base size is 12 points scaled by both factors; a ScaleFactor of 1.25 with a
            ' _fontScale of 1.0 gives 15 points.
            .DescriptionBox.Font = New Font(InputTextBox.Font.Name, 12 * ScaleFactor * _fontScale)

            .Show()
            .Text = manualName

            Dim trackOffset As Integer

            trackOffset = 0


' Tries Minimum, then Minimum+1 and so on until the TrackBar accepts a value without throwing.
' This sets the lowest value the trackbar accepts.
Again:

            Try
                .FontSizeTrackBar.Value = .FontSizeTrackBar.Minimum + trackOffset
            Catch ex As Exception
                trackOffset = trackOffset + 1

                GoTo Again
            End Try

            ' The font is set again after the trackbar value is assigned, so the final font is the
            ' scaled 12-point size.
            .DescriptionBox.Font = New Font(InputTextBox.Font.Name, 12 * ScaleFactor * _fontScale)

            .DescriptionBox.WordWrap = False

            ' Keeps a reference to the shown form in HelpFormInstance.
            HelpFormInstance = manualForm

        End With

        HelpHintLabel.Enabled = False
        HelpHintLabel.Text = ""

    End Sub

    ''' <summary>
    ''' Mirrors the tooltip checkbox into ShowBalloon and into both tooltip components. Step 21 of
    ''' the tour asks the user to clear this box, so clearing it at that step moves the tour to step
    ''' 22 and ends it.
    ''' </summary>
    Private Sub OnTooltipCheckedChanged(sender As Object, e As EventArgs) Handles ThirdCheckBox.CheckedChanged

        AppState.ShowBalloon = ThirdCheckBox.Checked

        AppState.CpuMeterInstance.PositionHint.Active = AppState.ShowBalloon
        ToolTip.Active = AppState.ShowBalloon

        If Not AppState.ShowBalloon Then

            If AppState.IsChanged Then
                If AppState.RepeatLimit = 21 Then
                    AppState.RepeatLimit = 22
                    ShowNavigationStep()
                End If


            End If

        End If

    End Sub

End Class

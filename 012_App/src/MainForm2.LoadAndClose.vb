' Startup and shutdown logic for the main window. HandleFormLoad detects a first run, runs file,
' folder and settings checks in a fixed order, then records screen and work-area sizes into
' AppState. A close passes through HandleFormClosing, which lets it proceed for several flags and
' system close reasons and otherwise asks through ExitConfirmForm, cancelling unless
' AppState.IsExiting comes back set. HandleFormClosed then plays a sound, copies counters out of
' AppState.CpuGadgetInstance and, unless ExitRequested is set, saves settings and closes
' My.Forms.MainForm. CheckSingleInstance ends the process when any of three named mutexes is
' already held.
Partial Class MainForm2
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' WithEvents lets Handles clauses bind to these controls' events, and Friend exposes them to
    ''' other code in the assembly.
    ''' </summary>
    Friend WithEvents FirstMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SecondMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FirstButton2 As System.Windows.Forms.Button
    Friend WithEvents ThirdMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FourthMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FirstCheckBox2 As System.Windows.Forms.CheckBox
    Friend WithEvents SecondCheckBox2 As System.Windows.Forms.CheckBox
    Friend WithEvents FirstLinkLabel As System.Windows.Forms.LinkLabel
    Friend WithEvents SecondLinkLabel As System.Windows.Forms.LinkLabel
    Friend WithEvents ThirdLinkLabel As System.Windows.Forms.LinkLabel
    Friend WithEvents MainTabPage As System.Windows.Forms.TabPage
    Friend WithEvents ThirdCheckBox2 As System.Windows.Forms.CheckBox
    Friend WithEvents FifthMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SecondButton2 As System.Windows.Forms.Button
    Friend WithEvents SixthMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SeventhMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FirstComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents SecondComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents ThirdComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents FirstRadioButton2 As System.Windows.Forms.RadioButton
    Friend WithEvents EighthMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ThirdButton2 As System.Windows.Forms.Button
    Friend WithEvents NinthMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FirstLabel2 As System.Windows.Forms.Label
    Friend WithEvents FourthComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents TenthMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents EleventhMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TwelfthMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FourthCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents ScrollTrackBar As System.Windows.Forms.TrackBar
    Friend WithEvents FifthCheckBox2 As System.Windows.Forms.CheckBox
    Friend WithEvents SecondLabel2 As System.Windows.Forms.Label
    Friend WithEvents StatusPictureBox As System.Windows.Forms.PictureBox
    Friend WithEvents ThirteenthMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ThirdLabel2 As System.Windows.Forms.Label
    Friend WithEvents FourteenthMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FifteenthMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SixteenthMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FourthLabel2 As System.Windows.Forms.Label
    Friend WithEvents FourthButton2 As System.Windows.Forms.Button
    Friend WithEvents SixthCheckBox2 As System.Windows.Forms.CheckBox

    Private Sub HandleBlankEvent(sender As Object, e As EventArgs)
    End Sub

    Private Sub HandleFormClosed(sender As Object, e As FormClosedEventArgs)
        ' playSound is never changed, so the condition below is always true and the whistle always
        ' plays; WaitToComplete blocks closing until the sound finishes.
        Dim playSound As Boolean = True
        AppState.IsSearching = True
        If AppState.IsResizable Or playSound Then
            My.Computer.Audio.Play(Media.Assets.WhistleSound, AudioPlayMode.WaitToComplete)
        End If
        TrayIcon.Dispose()
        AppState.CpuGadgetInstance.IsClosed = True
        ' The gadget's elapsed seconds and step count are copied into AppState after it is marked
        ' closed, so its final values survive the form.
        AppState.ElapsedSeconds = AppState.CpuGadgetInstance.ElapsedSeconds
        AppState.StepCount = AppState.CpuGadgetInstance.StepCount
        ' When ExitRequested is set, settings are not saved, state is not reset and
        ' My.Forms.MainForm is not closed.
        If ExitRequested Then
            Return
        End If
        AppState.StartupSettingsInstance.SaveSettings()
        ResetState()
        My.Forms.MainForm.Close()
    End Sub

    Private Sub HandleFormClosing(sender As Object, e As FormClosingEventArgs)
        ' The guards run in order: a pressed button, ExitRequested, AppState.IsExiting, a Windows
        ' shutdown or a Task Manager close all let the close go ahead with no dialog. IsPlaying is
        ' cleared before the later guards, even if the close is cancelled further down.
        If AppState.IsButtonPressed Then
            Return
        End If
        AppState.IsPlaying = False
        If ExitRequested Then
            Return
        End If
        If AppState.IsExiting Then
            Return
        End If
        If e.CloseReason = CloseReason.WindowsShutDown Then
            Return
        End If
        If e.CloseReason = CloseReason.TaskManagerClosing Then
            Return
        End If
        ' While a window restore is in progress, the close is cancelled outright rather than
        ' confirmed.
        If _isRestoringWindow Then
            e.Cancel = True
            Return
        End If
        _shutdownPending = True
        LastErrorTime = Now
        Try
            Dim dialog As New ExitConfirmForm()
            dialog.ShowDialog()
            dialog.Dispose()
            ' ExitConfirmForm decides the outcome through AppState.IsExiting; if it stays false,
            ' the close is cancelled, the pending flag cleared and the background refreshed.
            If Not AppState.IsExiting Then
                UpdateHourlyBackground()
                _shutdownPending = False
                e.Cancel = True
                Return
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Confirms first and then calls Close; because the dialog leaves AppState.IsExiting set on
    ''' confirmation, HandleFormClosing returns at its IsExiting guard and does not ask a second
    ''' time.
    ''' </summary>
    Private Sub ShowConfirmDialogAndClose()
        Dim dialog As New ExitConfirmForm()
        dialog.ShowDialog()
        dialog.Dispose()
        If Not AppState.IsExiting Then
            _shutdownPending = False
            Return
        End If
        Close()
    End Sub

    Public Sub OpenSendToFolder()
        My.Computer.Keyboard.SendKeys(CStr(65), True)
        My.Computer.Keyboard.SendKeys(CStr(65), False)
        My.Computer.Keyboard.SendKeys(CStr(16), False)
        Dim sendToPath As String = Environment.GetFolderPath(Environment.SpecialFolder.SendTo)
        HostOpen.Start(sendToPath)
    End Sub

    ''' <summary>
    ''' End stops the process at once, without raising FormClosing or FormClosed, so none of the
    ''' saving in HandleFormClosed runs.
    ''' </summary>
    Public Sub ForceExitApplication()
        End
    End Sub

    ''' <summary>
    ''' Mutex(False, name) opens or creates the named mutex without owning it, and WaitOne(0) tries
    ''' to take it without waiting; failure means another process holds it and the process ends via
    ''' End.
    ''' </summary>
    Public Sub CheckSingleInstance()
        _instanceMutex = New System.Threading.Mutex(False, CurrentMutexName)
        If Not _instanceMutex.WaitOne(0, False) Then
            TrayIcon.Visible = False
            TrayIcon.Dispose()
            _instanceMutex.Close()
            End
        End If
        _instanceMutex.Close()
        _instanceMutex = New System.Threading.Mutex(False, OldVersionMutexName)
        If Not _instanceMutex.WaitOne(0, False) Then
            MsgBox("以前のバージョンの「起時管」が実行中なのて開始できません", MsgBoxStyle.OkOnly)
            TrayIcon.Visible = False
            TrayIcon.Dispose()
            _instanceMutex.Close()
            End
        End If
        _instanceMutex.Close()
        _instanceMutex = New System.Threading.Mutex(False, CopyToolMutexName)
        If Not _instanceMutex.WaitOne(0, False) Then
            MsgBox("起動時刻コピープログラムが実行中なのて開始できません", MsgBoxStyle.OkOnly)
            _instanceMutex.Close()
            End
        End If
        _instanceMutex.Close()
        ' The first three mutexes are only probed and then closed; this final acquisition of
        ' CurrentMutexName is the one kept in _instanceMutex for the life of the process.
        _instanceMutex = New System.Threading.Mutex(False, CurrentMutexName)
        If Not _instanceMutex.WaitOne(0, False) Then
            TrayIcon.Visible = False
            TrayIcon.Dispose()
            _instanceMutex.Close()
            End
        End If
    End Sub

    Public Sub HandleIgnoredEvent(sender As Object, e As EventArgs)
    End Sub

    Private Sub RunEmptyStep()
    End Sub

    Public Sub HandleFormLoad()
        _loadFinished = False
        ' First-run status depends on whether the log folder exists before any of the checks below
        ' run; it later decides whether CheckRestartInterval is called.
        If Not System.IO.Directory.Exists(AppState.StartTimeLogFolder) Then
            _isFirstRun = True
        End If
        CreateScaledFont()
        ResetBaseSize()
        Me.Icon = System.Drawing.Icon.ExtractAssociatedIcon(Application.ExecutablePath)
        My.Computer.Audio.Play(Media.Assets.BoingSound, AudioPlayMode.Background)
        RunEmptyStep()
        If _detailedLogging Then
            MsgBox("保存記録にテスト情報表示　後で消す", MsgBoxStyle.OkOnly)
        End If
        CheckRequiredFiles()
        LoadAndVerifyExeList()
        StartupCheck.RunStartupCheck()
        GetDaysSinceUpdate()
        RestoreFromBackup()
        VerifyFolderLayout()
        VerifyDriveLocation()
        CreateScaledFont()
        ' Command data is loaded before its file is deleted just below.
        AppState.SettingsInstance.LoadCommandData()
        AppState.StartupSettingsInstance.LoadSettings()
        RunProfileSelection()
        Dim commandFile As String
        Try
            commandFile = AppState.StartTimeLogFolder & "\CommandData.dat"
            ' File.Delete raises no error when the file is already absent, and any other failure,
            ' such as a missing folder, is ignored.
            System.IO.File.Delete(commandFile)
        Catch ex As Exception
        End Try
        ExtraFirst = 0
        Day = 0
        AppState.IsMaximized = True
        _isIdle = True
        Dim screenBounds, workingArea As System.Drawing.Rectangle
        With Label4
            .Left = 0
            .Top = 0
            .Width = 4000
            .Height = 2000
        End With
        ' The form is disabled here and is not re-enabled within this method.
        Me.Enabled = False
        screenBounds = My.Computer.Screen.Bounds
        workingArea = My.Computer.Screen.WorkingArea
        ' Small-screen simulation overrides only the widths and heights, not the work area's X and
        ' Y, and halves the form size; CInt rounds halves to even, so a width of 1001 becomes 500.
        If _simulateSmallScreen Then
            screenBounds.Width = 790
            screenBounds.Height = 800
            workingArea.Width = 718
            workingArea.Height = 736
            Me.Size = New System.Drawing.Size(CInt(_baseWidth / 2), CInt(_designHeight / 2))
        End If
        AppState.ScreenWidth = screenBounds.Width
        AppState.ScreenHeight = screenBounds.Height
        AppState.WorkAreaWidth = workingArea.Width
        AppState.WorkAreaHeight = workingArea.Height
        AppState.WorkAreaLeft = workingArea.X
        AppState.WorkAreaTop = workingArea.Y
        _screenWidth = AppState.ScreenWidth
        _screenHeight = AppState.ScreenHeight
        _workAreaWidth = AppState.WorkAreaWidth
        _workAreaHeight = AppState.WorkAreaHeight
        ' A portrait or square screen sets IsGrouped; the simulated 790 by 800 screen gives 790 <=
        ' 800, so it is always grouped.
        If AppState.ScreenWidth <= AppState.ScreenHeight Then
            AppState.IsGrouped = True
        End If
        If AppState.DefaultFlagObject = True Then
            MsgBox("休止Timer  Debugのため使用禁止", MsgBoxStyle.OkOnly)
        End If
        If System.IO.Directory.Exists(AppState.StartTimeLogFolder) AndAlso Not _isFirstRun Then
            CheckRestartInterval()
        End If
        If Not System.IO.Directory.Exists(AppState.AnyFileSaveFolder) Then
            System.IO.Directory.CreateDirectory(AppState.AnyFileSaveFolder)
        End If
        ' The base date is set to exactly ten years before the moment the load finishes.
        _baseDate = DateAdd(DateInterval.Year, -10, Now)
    End Sub
End Class

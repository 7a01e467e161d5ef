' Drives the form's once-per-second work from a timer tick: it restores the window when a command
' file appears or a marked clipboard text arrives, counts down to the scheduled end time in
' Label14, and launches every due entry of AppState.SelectedEntries. Static locals and the fields
' _lastCheckTime, _holdCount, _inTick, _hasDisplayTimer and _displayUntil carry state between
' ticks. Launched entries are locked and stamped, which sets ranFlag, and later ticks use it to
' refresh the schedule through UpdateNextTriggers and RefreshSchedule3. The _inTick flag keeps the
' scan section from running twice at once, and every exit after it is set clears it again.
Partial Public Class MainForm2
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The tick does any work only when AutoSaveEnabled is False, IsExiting is True and
    ''' _isRefreshing2 is False; any other combination returns at once.
    ''' </summary>
    Private Sub OnScheduleTick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If AppState.AutoSaveEnabled = True Then Exit Sub
        If IsExiting = False Then Exit Sub
        If _isRefreshing2 = True Then Exit Sub
        ' Keeps its value across ticks, so the window and clipboard block below runs at most once
        ' per change of the wall-clock second, however often the timer fires.
        Static lastSecond As Integer = -1
        Dim nowSecond As Integer
        nowSecond = Now.Second
        If nowSecond <> lastSecond Then
            lastSecond = nowSecond
            ' While the form is busy, a CommandData.dat file in StartTimeLogFolder signals that
            ' command data is waiting: the form is shown again, TabPage2 is selected, the data is
            ' loaded, and only then is the file deleted so it is read before it goes.
            If IsBusy = True Then
                Dim cmdFile As String
                cmdFile = AppState.StartTimeLogFolder & "\CommandData.dat"
                If System.IO.File.Exists(cmdFile) = True Then
                    IsBusy = False
                    ' ShowInTaskbar on the host main form is the reverse of what one might expect:
                    ' True in silent mode, False otherwise; the same rule is repeated in the
                    ' clipboard branch.
                    If AppState.IsSilent = True Then
                        Settings.AppHost.MainWindowHost.MainForm.ShowInTaskbar = True
                    Else
                        Settings.AppHost.MainWindowHost.MainForm.ShowInTaskbar = False
                    End If
                    Settings.AppHost.MainWindowHost.MainForm.Show()
                    MenuItem01.Enabled = True
                    HiddenForLaunch = False
                    Me.Show()
                    Me.WindowState = System.Windows.Forms.FormWindowState.Normal
                    MainTabControl.SelectedTab = TabPage2
                    MainTabControl.Refresh()
                    Call AppState.SettingsInstance.LoadCommandData()

                    ' A failed delete is swallowed, so the file stays and the next second finds it
                    ' again, but IsBusy is now False, so it is not reloaded.
                    IsBusy = False
                    Try
                        System.IO.File.Delete(cmdFile)
                    Catch ex As Exception
                        Dim dummy As Integer = 0
                    End Try

                    Me.Show()
                    Me.WindowState = System.Windows.Forms.FormWindowState.Normal
                End If
            End If

            ' While _isLaunched is set, the clipboard is polled for text that starts with the
            ' marker WinComEnd.
            If _isLaunched = True Then
                Dim crnt As String
                crnt = Settings.AppHost.DisplayHelper.Clipboard.GetText

                Dim crntVW As String
                crntVW = ""

                ' Only the clipboard length is compared, so a new text of the same length as the
                ' last one seen is not processed; for example, two different 14-character texts in
                ' a row produce one check.
                Static lastClipLen As Integer = -1
                Dim chkLen As Integer
                chkLen = Len(crnt)
                If lastClipLen <> chkLen Then
                    lastClipLen = chkLen
                    If crnt <> "" Then
                        ' At least one character must follow the 9-character marker, so a bare
                        ' "WinComEnd" is ignored.
                        If Len(crnt) > 9 Then
                            Dim spWinComEnd As String
                            Dim lenWinComEnd As Integer
                            spWinComEnd = "WinComEnd"
                            lenWinComEnd = Len(spWinComEnd)
                            If Mid(crnt, 1, lenWinComEnd) = spWinComEnd Then
                                'WinComEndを除去
                                '/専V
                                crntVW = Mid(crnt, 1 + lenWinComEnd, Len(crnt) - lenWinComEnd)

                                '設定クリップボードの初期化
                                Settings.AppHost.DisplayHelper.Clipboard.Clear()
                                ' Writing the stripped text back changes the clipboard length, so
                                ' the next second sees a change, but the text no longer starts
                                ' with the marker and is ignored, which stops it being handled
                                ' twice.
                                Settings.AppHost.DisplayHelper.Clipboard.SetText(crntVW)

                                '全角スペース（１）
                                If Mid(crntVW, 1, 1) = "　" Then
                                    ' Removes at most one leading full-width space, then at most
                                    ' two half-width spaces; "WinComEnd  abc" becomes "abc" and
                                    ' then " /専Vabc".
                                    crntVW = Mid(crntVW, 2, Len(crntVW) - 1)
                                End If

                                '半角スペース
                                If Mid(crntVW, 1, 1) = " " Then
                                    crntVW = Mid(crntVW, 2, Len(crntVW) - 1)
                                End If

                                '半角スペース重複の時
                                If Mid(crntVW, 1, 1) = " " Then
                                    crntVW = Mid(crntVW, 2, Len(crntVW) - 1)
                                End If

                                ' The cleaned text gets the prefix " /専V" and is placed in the
                                ' fourth text box and its detail box, then passed to
                                ' RegisterViewerOption.
                                crntVW = " /専V" & crntVW

                                '全ての最新の画面の透明化をやめる
                                _isLaunched = False
                                ' Both flags are cleared before the window is restored, so the
                                ' hide step after this block does not hide it again.
                                IsBusy = False

                                If AppState.IsSilent = True Then
                                    Settings.AppHost.MainWindowHost.MainForm.ShowInTaskbar = True
                                Else
                                    Settings.AppHost.MainWindowHost.MainForm.ShowInTaskbar = False
                                End If
                                Settings.AppHost.MainWindowHost.MainForm.Show()

                                MenuItem01.Enabled = True
                                HiddenForLaunch = False
                                Me.Show()
                                Me.WindowState = System.Windows.Forms.FormWindowState.Normal
                                FourthTextBox.Text = crntVW
                                ThirdTextBox.Text = ""
                                SecondButton.Enabled = True
                                FirstButton.Enabled = True
                                SecondTextBox.Text = ""
                                FirstTextBox.Text = "専半透明Viewer"
                                ThirdDetailTextBox.Text = ""
                                FourthDetailTextBox.Text = crntVW

                                MainTabControl.SelectedTab = TabPage2
                                MainTabControl.Refresh()

                                Call RegisterViewerOption(crntVW)
                                _isLaunched = False

                                Me.Show()
                                Me.WindowState = System.Windows.Forms.FormWindowState.Normal
                            End If
                        End If
                    End If
                End If
            End If

            ' As long as the form stays busy, it is hidden again each second.
            If IsBusy = True Then
                Me.Hide()
            End If

        End If
        ' When AppState.IsEnabled is True, the schedule part is skipped entirely; only the window
        ' and clipboard handling above has run.
        If AppState.IsEnabled = True Then
            Exit Sub
        End If

        _lastCheckTime = Now
        ' Going through ToString and back to a Date drops the fractional seconds, so
        ' _lastCheckTime holds whole seconds for all the second-based DateDiff tests below.
        _lastCheckTime = _lastCheckTime.ToString

        ' If the round trip gives a year before 2000, the date is moved forward by
        ' AppState.CachedIndex years; the same correction is used for the hourly check time
        ' further down.
        If _lastCheckTime.Year < 2000 Then
            _lastCheckTime = DateAdd(DateInterval.Year, AppState.CachedIndex, _lastCheckTime)
        End If


        ' A pending display timer expires when _displayUntil is reached; the finishing sound is
        ' played only if the wav file exists under the startup folder's 使用Files directory.
        If _hasDisplayTimer = True Then
            Dim remainSec As Integer
            remainSec = DateDiff(DateInterval.Second, Now, _displayUntil)

            If remainSec <= 0 Then
                Dim wavPath As String
                Dim dq As String

                dq = Chr(34)
                wavPath = System.Windows.Forms.Application.StartupPath & "\使用Files\音楽終了.wav"
                If System.IO.File.Exists(wavPath) = True Then
                    ' The wav path is quoted so that a path with spaces reaches the player as one
                    ' argument.
                    wavPath = dq & wavPath & dq

                    ' With no _timedFilePath, RunOnlyExeName plays the sound, and only if that
                    ' file exists; otherwise the stored program is run through Shell with the
                    ' quoted wav path appended.
                    If _timedFilePath = "" Then
                        If System.IO.File.Exists(AppState.RunOnlyExeName) = True Then
                            Try
                                System.Diagnostics.Process.Start(AppState.RunOnlyExeName, wavPath)
                            Catch ex As Exception

                            End Try
                        End If
                    Else
                        Dim cmdLine As String
                        cmdLine = _timedFilePath & " " & wavPath
                        Try
                            Shell(cmdLine, AppWinStyle.MinimizedFocus)
                        Catch ex As Exception

                        End Try
                    End If
                End If
                ' The timer is cleared once its time has passed, whether or not a sound was found
                ' or started.
                _hasDisplayTimer = False
            End If
        End If

        Dim if1 As Boolean
        if1 = False

        ' Reset each tick; the idle warning below may lower it to the number of seconds left
        ' before StartedAt.
        _nextWait = 1000
        ' Initialised to the time of the first tick that gets this far; afterwards it holds the
        ' check time of the last launch.
        Static lastRunAt As Date = Now
        ' Skips a tick while an earlier one is still marked in progress; each Exit Sub below and
        ' the end of the method clear the flag.
        If _inTick = True Then Exit Sub
        _inTick = True

        ' ranFlag records that an entry was launched, and pendingFlag that an unlocked entry's
        ' CreatedAt fell within the last 30 seconds; both stay set until the settle check near the
        ' end clears them.
        Static ranFlag As Boolean = False
        Static pendingFlag As Boolean = False

        Dim dd1 As Boolean
        dd1 = False

        Dim bnow1 As Long
        Dim bnow1a As Long
        ' Positive values mean EndTime or StartedAt is still ahead of _lastCheckTime and negative
        ' values mean it has passed; the scan below keys on the -30 to 0 window.
        bnow1 = DateDiff(DateInterval.Second, _lastCheckTime, AppState.EndTime)
        bnow1a = DateDiff(DateInterval.Second, Now, AppState.EndTime)

        Dim bnow2 As Long
        Dim bnow2a As Long
        bnow2 = DateDiff(DateInterval.Second, _lastCheckTime, AppState.StartedAt)
        bnow2a = DateDiff(DateInterval.Second, Now, AppState.StartedAt)

        Dim sw1 As Boolean
        sw1 = False
        ' A second per-second gate, separate from lastSecond, so the countdown and scan also run
        ' at most once per change of the clock's second.
        Static l1 As Integer = -1

        Dim cc As Integer

        cc = Now.Second
        If cc <> l1 Then
            Dim jsspc As String
            ' Suffix shown next to the end time once it is reached or while the label is held;
            ' IsWarningShown switches it to the not-run text.
            jsspc = "(実行時間)"
            If AppState.IsWarningShown = True Then
                jsspc = "(時間経過 実行せず)"
            End If

            If cc <> l1 Then
                ' sw1 marks that this tick started a new second, which the end-of-tick check uses
                ' to reset the hold count once EndTime has passed.
                sw1 = True
                l1 = cc

100:
                Dim sw2 As Boolean
                sw2 = True
                ' With Offset, DropIndex, DragIndex and HoverIndex all zero, the countdown is
                ' redrawn every second; otherwise only on seconds divisible by 5, such as :00, :05
                ' or :10.
                If AppState.Offset = 0 And AppState.DropIndex = 0 And AppState.DragIndex = 0 And AppState.HoverIndex = 0 Then
                    sw2 = True
                Else
                    sw2 = False
                    If cc Mod 5 = 0 Then
                        sw2 = True
                    End If
                End If

                If sw2 = True Then
                    Dim bdays As Long
                    Dim bhrs As Long
                    Dim bmins As Long
                    Dim bsecs As Long

                    ' Splits bnow1 into days, hours, minutes and seconds, clamping negatives to
                    ' zero; 93784 gives 1 day, 2 hours, 3 minutes and 4 seconds.
                    bdays = Int(bnow1 / 3600 / 24)
                    If bdays < 0 Then bdays = 0
                    bhrs = Int((bnow1 - (bdays * 3600 * 24)) / 3600)
                    If bhrs < 0 Then bhrs = 0
                    bmins = Int((bnow1 - (bhrs * 3600) - (bdays * 3600 * 24)) / 60)
                    If bmins < 0 Then bmins = 0
                    bsecs = Int(bnow1 - (bhrs * 3600) - (bmins * 60) - (bdays * 3600 * 24))
                    If bsecs < 0 Then bsecs = 0

                    ' After a launch, _holdCount is 2, so the next two redraws show the end time
                    ' with the suffix instead of a countdown.
                    If _holdCount > 0 Then
                        _holdCount -= 1
                        Label14.Text = formatTimestamp(AppState.EndTime) & "  " & jsspc
                    Else
                        Dim remainText As String

                        remainText = ""

                        If bdays > 0 Then
                            remainText = remainText & bdays & "日"
                        End If

                        If bhrs > 0 Then
                            remainText = remainText & bhrs & "時間"
                        End If

                        If bmins > 0 Then
                            remainText = remainText & bmins & "分"
                        End If

                        ' Zero seconds are written as "00秒", so 120 seconds shows "2分00秒" and 125
                        ' shows "2分5秒".
                        If bsecs > 0 Then
                            remainText = remainText & bsecs & "秒"
                        Else
                            remainText = remainText & "00秒"
                        End If


                        Dim klm As Boolean
                        Dim klm1 As Long
                        Dim klm2 As Long

                        klm = False
                        klm1 = DateDiff(DateInterval.Year, _lastCheckTime, AppState.EndTime)
                        klm2 = DateDiff(DateInterval.Year, _lastCheckTime, AppState.StartedAt)

                        ' An end time in another calendar year, or a full day or more away, is
                        ' shown only as "- - - -"; klm records that case for the idle line below.
                        If Math.Abs(klm1) >= 1 Or bdays >= 1 Then
                            Label14.Text = "- - - -"
                            klm = True
                        Else
                            ' A future end time shows the formatted time plus the remaining text,
                            ' for example "(2分5秒前)"; a reached one shows the suffix.
                            If bnow1 > 0 Then
                                Label14.Text = formatTimestamp(AppState.EndTime) & "  (" & remainText & "前)"

                            Else
                                Label14.Text = formatTimestamp(AppState.EndTime) & "  " & jsspc

                            End If
                        End If

                        ' Publishes the rounded check time to AppState, and Label15 shows it.
                        AppState.LastCheckTime = _lastCheckTime
                        Label15.Text = formatTimestamp(AppState.LastCheckTime)
                        Label14.ForeColor = Color.Black
                        Label15.Refresh()
                        Label14.Refresh()

                        ' When IsDirty is set, StartedAt is 1 to 15 seconds ahead, and there has
                        ' been no activity for at least 45 seconds, an idle line with the start
                        ' time is added to Label14.
                        If AppState.IsDirty = True Then
                            Dim bno1 As Long
                            Dim bno2 As Long

                            bno1 = DateDiff(DateInterval.Second, _lastCheckTime, AppState.StartedAt)
                            bno2 = DateDiff(DateInterval.Second, AppState.LastActivityTime, _lastCheckTime)

                            If bno1 > 0 And bno1 <= 15 And bno2 >= 45 Then
                                _nextWait = bno1
                                If klm = True Then
                                    ' When the end time was hidden as "- - - -", the label is
                                    ' cleared so that only the idle line remains.
                                    Label14.Text = ""
                                Else
                                    Label14.Text = Label14.Text & vbCrLf
                                End If
                                ' The idle count is shown one second higher, and from 60 up as
                                ' minutes and seconds: 74 becomes 75 and then "1分15秒".
                                bno2 += 1

                                Dim jz99 As String

                                jz99 = ""
                                If bno2 >= 60 Then
                                    jz99 = Int(bno2 / 60) & "分" & (bno2 Mod 60) & "秒"
                                Else
                                    jz99 = bno2 & "秒"
                                End If


                                Label14.Text = Label14.Text & formatTimestamp(AppState.StartedAt) & "  " & bno1 & "秒前 (未操作 " & jz99 & "継続)"
                                Label14.Refresh()
                            End If
                        End If

                    End If
                End If
            End If

            Dim ct As Integer
            ' ColumnSpacing picks which text box gets focus back after the scan: 1 to 4 map to the
            ' third, fourth, second and first boxes, and 0 leaves focus alone.
            ct = AppState.ColumnSpacing

            ' The entry scan runs when the end time or the start time passed within the last 30
            ' seconds of _lastCheckTime, or when if1 forces a repeat after a slow scan.
            If if1 = True OrElse ((-30 <= bnow1 And bnow1 <= 0) Or (-30 <= bnow2 And bnow2 <= 0)) Then
                _scanStartedAt = Now
                Dim zn As Integer
                ' Each entry is checked in turn; every GoTo 300 moves on to the next entry.
                For zn = 0 To AppState.SelectedEntries.Length - 1

                    Dim flz99 As Boolean
                    flz99 = False
                    ' With SkipStartupTasks set, entries whose AlphaLevel is 0 are not considered
                    ' at all.
                    If SkipStartupTasks = True Then
                        If AppState.SelectedEntries(zn).AlphaLevel = 0 Then GoTo 300
                    End If

                    ' Only default entries that are neither archived nor locked can be launched,
                    ' and locking an entry on launch keeps it from running again.
                    If AppState.SelectedEntries(zn).IsDefault = True Then
                        If AppState.SelectedEntries(zn).IsArchived = False Then
                            If AppState.SelectedEntries(zn).IsLocked = False Then
                                Call ClearState()
                                Dim gnow1 As Long
                                Dim gnow2 As Long
                                Dim gnow3 As Integer

                                gnow1 = DateDiff(DateInterval.Second, _lastCheckTime, AppState.SelectedEntries(zn).UpdatedAt)
                                gnow2 = DateDiff(DateInterval.Second, Now, AppState.SelectedEntries(zn).UpdatedAt)
                                gnow3 = Math.Abs(DateDiff(DateInterval.Minute, _lastCheckTime, AppState.SelectedEntries(zn).UpdatedAt))

                                dd1 = False

                                ' An entry is due when its UpdatedAt is at or before the check
                                ' time and no more than one minute boundary away from it.
                                If gnow1 <= 0 And gnow3 <= 1 Then
                                    ' For AlphaLevel 13, the check time is stored in _baseDate and
                                    ' a static counter goes up, wrapping to 0 after 1000000.
                                    If AppState.SelectedEntries(zn).AlphaLevel = 13 Then
                                        _baseDate = _lastCheckTime

                                        Static clockCount As Integer = 0
                                        clockCount += 1
                                        If clockCount > 1000000 Then
                                            clockCount = 0
                                        End If
                                    End If

                                    Call ClearState()
                                    Dim gnow4 As Long
                                    gnow4 = DateDiff(DateInterval.Second, AppState.StartTime, AppState.SelectedEntries(zn).UpdatedAt)
                                    ' Entries whose UpdatedAt lies more than 5 seconds before
                                    ' AppState.StartTime are skipped, so times already past when
                                    ' the schedule started are not run.
                                    If gnow4 < -5 Then GoTo 300

                                    ' While the warning is shown, a due entry only updates the
                                    ' status and is not launched.
                                    If AppState.IsWarningShown = True Then
                                        Call ShowStatus(1)
                                    Else

                                        Dim gProc As String
                                        Dim gArg As String
                                        Dim gArg2 As String
                                        Dim gArg3 As String
                                        Dim gFs2 As Boolean
                                        Dim gExt As String

                                        ' gProc is the program to run, gArg the file it works on,
                                        ' and gArg2 and gArg3 option text that is joined around
                                        ' the file when the command line is built.
                                        gProc = AppState.SelectedEntries(zn).Arguments
                                        gArg = AppState.SelectedEntries(zn).WorkingFolder
                                        gArg2 = AppState.SelectedEntries(zn).IconFilePath
                                        gArg3 = AppState.SelectedEntries(zn).Category
                                        gFs2 = AppState.SelectedEntries(zn).IsPinned

                                        gExt = ""
                                        ' The extension is taken only for entries that are not
                                        ' records, and later decides whether the file is handed to
                                        ' the audio player.
                                        If AppState.SelectedEntries(zn).IsRecord = False Then
                                            gExt = System.IO.Path.GetExtension(gArg).ToLower
                                        End If

                                        If gProc <> "" Then
                                            Dim gFn4 As String
                                            gFn4 = System.IO.Path.GetFileNameWithoutExtension(gProc)

                                            ' The program's file name without extension is tested,
                                            ' ignoring case, for the 9-character prefix 半透明viewer;
                                            ' dd1 then triggers the viewer alarm and the panel
                                            ' refresh after launch.
                                            If Len(gFn4) >= 9 Then
                                                If (Mid(gFn4, 1, 9).ToLower = "半透明viewer") Then
                                                    dd1 = True
                                                End If
                                            End If
                                        End If

                                        Dim gR1 As String
                                        Dim gR2 As String
                                        gR1 = AppState.SelectedEntries(zn).Note
                                        gR2 = AppState.SelectedEntries(zn).ShortcutName

                                        ' A placeholder Note or ShortcutName, or a retry in
                                        ' progress, ends the whole tick here, skipping the rest of
                                        ' the scan, the schedule refresh and the log flush;
                                        ' _inTick is cleared first so later ticks can run.
                                        If gR1.ToLower = "dummy.exe" Then
                                            _inTick = False
                                            Exit Sub
                                        End If

                                        If gR2.ToLower = "dummy.txt" Then
                                            _inTick = False
                                            Exit Sub
                                        End If

                                        If AppState.IsRetrying = True Then
                                            _inTick = False
                                            Exit Sub
                                        End If

                                        With AppState.SelectedEntries(zn)
                                            If .AlphaLevel = 0 Then
                                                ' For AlphaLevel 0 with SortIndex 3, a viewer launch
                                                ' records the alarm flag and its time.
                                                If .SortIndex = 3 Then
                                                    'F_Viewer_Alerm
                                                    If dd1 = True Then
                                                        _viewerAlarm = True
                                                        _viewerAlarmAt = Now
                                                    End If
                                                End If
                                            ElseIf .AlphaLevel = 11 Then
                                                If gnow1 < (-660) Then
                                                    AppState.SelectedEntries(zn).IsLocked = True
                                                    AppState.SelectedEntries(zn).IsSwitch = False
                                                    GoTo 300
                                                End If
                                            End If
                                        End With

                                        ' When either option text ends in 秒時計, the exact forms
                                        ' "/専V/15秒時計", with no leading space, a half-width space
                                        ' or a full-width space, are replaced by the full option
                                        ' string in tokei.
                                        If Strings.Right(gArg2, 3) = "秒時計" Or Strings.Right(gArg3, 3) = "秒時計" Then
                                            Dim tokei As String
                                            tokei = " /表示時間=15/透明度=50/透過/円ぼかし/大きさ=70/フェードインアウト/時計標準"

                                            If gArg2 = "/専V/15秒時計" Then
                                                gArg2 = tokei
                                            End If

                                            If gArg2 = " /専V/15秒時計" Then
                                                gArg2 = tokei
                                            End If

                                            If gArg2 = "　/専V/15秒時計" Then
                                                gArg2 = tokei
                                            End If

                                            If gArg3 = "/専V/15秒時計" Then
                                                gArg3 = tokei
                                            End If

                                            If gArg3 = " /専V/15秒時計" Then
                                                gArg3 = tokei
                                            End If

                                            If gArg3 = "　/専V/15秒時計" Then
                                                gArg3 = tokei
                                            End If
                                        End If

                                        Dim bounsu As String
                                        bounsu = ""

                                        ' A leading half-width or full-width space before "/演奏開始"
                                        ' is removed so the length and prefix tests below see the
                                        ' bare form.
                                        If Mid(gArg2, 1, 6) = " /演奏開始" Then
                                            gArg2 = Mid(gArg2, 2, Len(gArg2) - 1)
                                        End If

                                        If Mid(gArg2, 1, 6) = "　/演奏開始" Then
                                            gArg2 = Mid(gArg2, 2, Len(gArg2) - 1)
                                        End If

                                        ' A timed-play option is "/演奏開始", a number and "秒後終了",
                                        ' which needs at least 10 characters so that one digit
                                        ' fits between the 5-character prefix and the 4-character
                                        ' suffix.
                                        If Len(gArg2) >= 10 Then
                                            If Mid(gArg2, 1, 5) = "/演奏開始" Then
                                                If Mid(gArg2, Len(gArg2) - 4 + 1, 4) = "秒後終了" Then
                                                    Dim gMsgNo As Integer
                                                    gMsgNo = AppState.SelectedEntries(zn).Width

                                                    Dim gMtitle As String
                                                    ' The entry's Width is used as an index into
                                                    ' AppState.MenuItems, so it must be a valid index
                                                    ' there. Its Path is the EXE's name without folder
                                                    ' or extension (Title is the full path).
                                                    gMtitle = AppState.MenuItems(gMsgNo).Path

                                                    ' For a menu item whose Path starts with 短時音楽, the
                                                    ' option is rewritten to "/演奏秒" plus the number, and
                                                    ' the timer setup is skipped by jumping to 420;
                                                    ' "/演奏開始30秒後終了" becomes "/演奏秒30".
                                                    If Len(gMtitle) >= 4 Then
                                                        If Mid(gMtitle, 1, 4) = "短時音楽" Then
                                                            Dim playSec As String
                                                            playSec = Mid(gArg2, 6, Len(gArg2) - 5 - 4)
                                                            gArg2 = "/演奏秒" & playSec
                                                            GoTo 420
                                                        End If
                                                    End If
                                                    ' Otherwise the timed option is moved into bounsu
                                                    ' and removed from the command line, so it only arms
                                                    ' the display timer.
                                                    bounsu = gArg2
                                                    gArg2 = ""
                                                End If
                                            End If
                                        End If

                                        If Mid(gArg3, 1, 6) = " /演奏開始" Then
                                            gArg3 = Mid(gArg3, 2, Len(gArg3) - 1)
                                        End If

                                        If Mid(gArg3, 1, 6) = "　/演奏開始" Then
                                            gArg3 = Mid(gArg3, 2, Len(gArg3) - 1)
                                        End If


                                        ' Same handling for the second option text; if both carry
                                        ' a timed option, the one in gArg3 wins.
                                        If Len(gArg3) >= 10 Then
                                            If Mid(gArg3, 1, 5) = "/演奏開始" Then
                                                If Mid(gArg3, Len(gArg3) - 4 + 1, 4) = "秒後終了" Then
                                                    Dim gMsgNo As Integer
                                                    gMsgNo = AppState.SelectedEntries(zn).Width

                                                    Dim gMtitle As String
                                                    gMtitle = AppState.MenuItems(gMsgNo).Path

                                                    If Len(gMtitle) >= 4 Then
                                                        If Mid(gMtitle, 1, 4) = "短時音楽" Then
                                                            Dim playSec As String
                                                            playSec = Mid(gArg3, 6, Len(gArg3) - 5 - 4)
                                                            gArg3 = "/演奏秒" & playSec
                                                            GoTo 420
                                                        End If
                                                    End If
                                                    bounsu = gArg3
                                                    gArg3 = ""
                                                End If
                                            End If
                                        End If

                                        ' The seconds are cut out of bounsu the same way, and
                                        ' Weight of the menu item at AppState.ClickCount adds
                                        ' more; "30" with a Weight of 5 sets _displayUntil to 35
                                        ' seconds from now, and the program is kept to play the
                                        ' finishing sound.
                                        If bounsu <> "" Then

                                            'RunFile

                                            Dim cvat As String
                                            cvat = Mid(bounsu, 6, Len(bounsu) - 5 - 4)

                                            Dim runFileNo As Integer
                                            runFileNo = AppState.MenuItems(AppState.ClickCount).Weight


                                            _hasDisplayTimer = True
                                            _displayUntil = DateAdd(DateInterval.Second, Val(cvat), Now)
                                            _displayUntil = DateAdd(DateInterval.Second, runFileNo, _displayUntil)

                                            _timedFilePath = gProc

                                        End If
420:
                                        Dim gFileProc As String
                                        ' Keeps the unquoted path, because the extension test
                                        ' below needs the bare file name rather than the quoted
                                        ' one.
                                        gFileProc = gArg

                                        If gArg <> "" Then
                                            gArg = Chr(34) & gArg & Chr(34)
                                        End If

                                        ' The program is quoted only when the menu item at the
                                        ' entry's Width is clickable, and the later comparisons
                                        ' with TimerCommandLine see gProc after that quoting.
                                        If AppState.MenuItems(AppState.SelectedEntries(zn).Width).IsClickable = True Then
                                            gProc = Chr(34) & gProc & Chr(34)
                                        End If


                                        ' The entry is locked before it is launched, so a failed
                                        ' launch or a repeated scan does not run it twice; Label14
                                        ' turns red to show that a launch happened.
                                        AppState.SelectedEntries(zn).IsLocked = True
                                        Label14.ForeColor = Color.Red
                                        Label14.Refresh()

                                        ShowExecuteDialog(gProc, gArg, gArg2, gArg3)

                                        Dim b404 As Boolean
                                        b404 = False
                                        ' With no program, a screen saver file gets a 500 ms wait
                                        ' (5 × 100 ms), and .bat, .vbs or .js files are marked for
                                        ' launch through RunOnlyExeName.
                                        If gProc = "" And gArg <> "" Then
                                            Dim gExt2 As String
                                            gExt2 = System.IO.Path.GetExtension(gFileProc).ToLower
                                            If gExt2 <> "" Then
                                                If gExt2.ToLower = ".scr" Then
                                                    Dim zn2 As Integer
                                                    For zn2 = 1 To 5
                                                        System.Threading.Thread.Sleep(100)
                                                    Next
                                                ElseIf gExt2 = ".bat" Or gExt2 = ".vbs" Or gExt2 = ".js" Then
                                                    b404 = True
                                                End If
                                            End If
                                        End If

                                        ' Neither a program nor a file: the joined option text
                                        ' alone is opened through HostOpen, and a failure is shown
                                        ' with the entry's details.
                                        If gProc = "" And gArg = "" Then
                                            If gArg2 <> "" Or gArg3 <> "" Then
                                                flz99 = True

                                                AppState.SelectedEntries(zn).IsLocked = True

                                                Try
                                                    HostOpen.Start(gArg2 & gArg3)
                                                    Call appendEntryLog(zn)

                                                Catch ex As Exception
                                                    ShowDetails(zn, gArg2 & gArg3)
                                                End Try

                                            End If
                                        ElseIf gProc <> "" And gArg <> "" Then

                                            ' Program and file: the timer command goes through
                                            ' HostOpen; any other program runs through Shell,
                                            ' minimised if the entry is pinned and normal
                                            ' otherwise, neither taking focus, and falls back to
                                            ' Process.Start with the arguments joined.
                                            If gProc = AppState.TimerCommandLine Then
                                                Dim gaaa As String
                                                gaaa = gProc & " " & gArg2 & gArg & gArg3
                                                flz99 = True

                                                AppState.SelectedEntries(zn).IsLocked = True

                                                Try
                                                    HostOpen.Start(gaaa)
                                                    Call appendEntryLog(zn)

                                                Catch ex As Exception
                                                    ShowDetails(zn, gaaa)
                                                End Try

                                            Else
                                                Dim gaaa As String
                                                gaaa = gProc & " " & gArg2 & gArg & gArg3
                                                If gFs2 = True Then
                                                    flz99 = True

                                                    AppState.SelectedEntries(zn).IsLocked = True


                                                    Try
                                                        Shell(gaaa, AppWinStyle.MinimizedNoFocus)
                                                        Call appendEntryLog(zn)

                                                    Catch ex As Exception

                                                        Try
                                                            Dim gArg4 As String
                                                            gArg4 = gArg2 & gArg & gArg3

                                                            System.Diagnostics.Process.Start(gProc, gArg4)
                                                            Call appendEntryLog(zn)

                                                        Catch ex2 As Exception
                                                            ShowDetails(zn, gaaa)
                                                        End Try

                                                    End Try
                                                Else
                                                    flz99 = True

                                                    AppState.SelectedEntries(zn).IsLocked = True

                                                    Try

                                                        Shell(gaaa, AppWinStyle.NormalNoFocus, False)
                                                        Call appendEntryLog(zn)


                                                    Catch ex As Exception

                                                        Try
                                                            Dim gArg4 As String
                                                            gArg4 = gArg2 & gArg & gArg3
                                                            System.Diagnostics.Process.Start(gProc, gArg4)
                                                            Call appendEntryLog(zn)

                                                        Catch ex2 As Exception
                                                            ShowDetails(zn, gaaa)

                                                        End Try
                                                    End Try
                                                End If
                                            End If
                                        ElseIf gProc <> "" Then

                                            If gProc = AppState.TimerCommandLine Then
                                                Dim gaaa As String
                                                gaaa = gProc & " " & gArg2 & gArg & gArg3
                                                flz99 = True

                                                AppState.SelectedEntries(zn).IsLocked = True

                                                Try
                                                    HostOpen.Start(gaaa)
                                                    Call appendEntryLog(zn)

                                                Catch ex As Exception
                                                    ShowDetails(zn, gaaa)
                                                End Try

                                            Else
                                                Dim gaaa As String
                                                ' Program only: the command line is the program plus
                                                ' both option texts, with no file part and no
                                                ' Process.Start fallback.
                                                gaaa = gProc & " " & gArg2 & gArg3
                                                If gFs2 = True Then
                                                    flz99 = True

                                                    AppState.SelectedEntries(zn).IsLocked = True

                                                    Try
                                                        Shell(gaaa, AppWinStyle.MinimizedNoFocus)
                                                        Call appendEntryLog(zn)

                                                    Catch ex As Exception
                                                        ShowDetails(zn, gaaa)

                                                    End Try

                                                Else
                                                    flz99 = True

                                                    AppState.SelectedEntries(zn).IsLocked = True

                                                    Try
                                                        Shell(gaaa, AppWinStyle.NormalNoFocus, False)
                                                        Call appendEntryLog(zn)

                                                    Catch ex As Exception
                                                        ShowDetails(zn, gaaa)

                                                    End Try
                                                End If
                                            End If

                                        ElseIf gArg <> "" Then
                                            flz99 = True

                                            AppState.SelectedEntries(zn).IsLocked = True

                                            ' File only: marked scripts and audio files are passed
                                            ' to RunOnlyExeName if it exists, with a failure
                                            ' message if it does not; any other file is started
                                            ' directly with the options as its arguments.
                                            If b404 = True Then
                                                If System.IO.File.Exists(AppState.RunOnlyExeName) = True Then
                                                    Try
                                                        System.Diagnostics.Process.Start(AppState.RunOnlyExeName, gArg)
                                                        Call appendEntryLog(zn)
                                                    Catch ex As Exception
                                                        ShowDetails(zn, gArg)
                                                    End Try
                                                Else
                                                    Call ShowRunFailure()
                                                End If
                                            Else
                                                If IsAudioFile(gExt) = True Then
                                                    If System.IO.File.Exists(AppState.RunOnlyExeName) = True Then
                                                        Try
                                                            System.Diagnostics.Process.Start(AppState.RunOnlyExeName, gArg)
                                                            Call appendEntryLog(zn)
                                                        Catch ex As Exception
                                                            ShowDetails(zn, gArg)
                                                        End Try
                                                    Else
                                                        Call ShowPlayFailure()
                                                    End If
                                                Else
                                                    Try
                                                        System.Diagnostics.Process.Start(gArg, gArg2 & gArg3)
                                                        Call appendEntryLog(zn)
                                                    Catch ex As Exception
                                                        ShowDetails(zn, gArg & vbCrLf & gArg2 & gArg3)
                                                    End Try
                                                End If
                                            End If
                                        End If

                                        ' After a viewer launch, the viewer panel is redrawn 5
                                        ' times, 10 ms apart.
                                        If dd1 = True Then
                                            Dim htmt As Integer
                                            For htmt = 1 To 5
                                                System.Threading.Thread.Sleep(10)
                                                ViewerPanel.Refresh()
                                            Next
                                        End If

                                        ' flz99 is set when any launch path was taken, even one
                                        ' that then failed; the entry is stamped with the check
                                        ' time, and ranFlag, if1 and a hold count of 2 are set for
                                        ' the display and settle logic.
                                        If flz99 = True Then
                                            AppState.SelectedEntries(zn).ExpiresAt = _lastCheckTime
                                            AppState.SelectedEntries(zn).IsLocked = True
                                            AppState.SelectedEntries(zn).IsNormal = True
                                            lastRunAt = _lastCheckTime
                                            ranFlag = True
                                            if1 = True
                                            _holdCount = 2
                                        End If

                                    End If
                                End If
                            End If
                        End If
                    End If
                    ' An unlocked entry whose CreatedAt lies less than 30 seconds before the check
                    ' time marks the schedule as pending.
                    If AppState.SelectedEntries(zn).IsLocked = False Then
                        Call ClearState()
                        Dim gnow4 As Long
                        gnow4 = DateDiff(DateInterval.Second, _lastCheckTime, AppState.SelectedEntries(zn).CreatedAt)

                        If Math.Abs(gnow4) < 30 Then
                            If gnow4 < 0 Then
                                pendingFlag = True
                            End If
                        End If
                    End If
300:
                Next

                If ct <> 0 Then
                    ' The focus change applies only while TabPage2 is the selected tab.
                    If MainTabControl.SelectedTab.ToString = TabPage2.ToString Then

                        Select Case ct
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

                _scanEndedAt = Now
                Dim gnow55 As Long
                gnow55 = DateDiff(DateInterval.Second, _scanStartedAt, _scanEndedAt)

                ' If the scan took 2 seconds or more, the check time is taken again and control
                ' jumps back to label 100 with if1 set, so the countdown is redrawn and the scan
                ' repeats for entries that became due in the meantime.
                If gnow55 >= 2 Then
                    _lastCheckTime = Now

                    if1 = True
                    GoTo 100
                End If
            End If

            ' Fixed at the first tick that reaches this point; the hourly trigger is measured from
            ' it.
            Static baseNow As Date = Now



            Dim clcBefore As Integer
            Dim clNowTmp2 As Date
            Dim clNowTmp3 As Date
            Dim clNowTmp As Date

            clNowTmp2 = _lastCheckTime
            clcBefore = DateDiff(DateInterval.Second, baseNow, clNowTmp2)

            ' Builds the current hour at 53:50 and adds the seconds since baseNow; the result
            ' reads 54:00 only when that count is 10 more than a multiple of 3600, so NeedsRefresh
            ' fires 10 seconds after baseNow and then hourly.
            clNowTmp3 = Now.Year & "/" & Now.Month & "/" & Now.Day & " " & Now.Hour & ":53:50"
            If (clNowTmp3.Year < 2000) Then
                clNowTmp3 = DateAdd(DateInterval.Year, AppState.CachedIndex, clNowTmp3)
            End If

            clNowTmp = DateAdd(DateInterval.Second, clcBefore, clNowTmp3)

            Static fired54 As Boolean = False
            If clNowTmp.Minute = 54 And clNowTmp.Second = 0 Then
                ' fired54 lets the trigger fire once per match and re-arms it as soon as the time
                ' no longer reads 54:00.
                If fired54 = False Then
                    fired54 = True

                    NeedsRefresh = True
                End If
            Else
                fired54 = False
            End If

            If ranFlag = True Or pendingFlag = True Then
                Dim bno1 As Long
                bno1 = DateDiff(DateInterval.Second, _lastCheckTime, lastRunAt)

                ' After a launch or pending entry, the settle check starts only once lastRunAt is
                ' more than 2 seconds behind the check time.
                If bno1 < -2 Then

                    Dim bno2 As Long
                    Dim bno2Tmp As Long
                    bno2 = 1000000

                    Dim zn As Integer
                    For zn = 0 To AppState.SelectedEntries.Length - 1
                        With AppState.SelectedEntries(zn)
                            If .IsLocked = False Then
                                Call ClearState()
                                ' bno2 ends as the age in seconds of the most recently created
                                ' unlocked entry whose CreatedAt has passed, or 1000000 if there
                                ' is none; ages of 2 and 10 give 2, which is still too recent.
                                bno2Tmp = -DateDiff(DateInterval.Second, _lastCheckTime, .CreatedAt)
                                If bno2Tmp > 0 Then

                                    If bno2 > bno2Tmp Then
                                        bno2 = bno2Tmp
                                    End If
                                End If
                            End If
                        End With
                    Next

                    ' Once that age is 4 seconds or more, the schedule is rebuilt: NeedsRefresh,
                    ' UpdateNextTriggers and the status update run, and both flags are cleared.
                    If bno2 >= 4 Then
                        lastRunAt = _lastCheckTime
                        _lastStampSecond = _lastCheckTime.Second
                        NeedsRefresh = True
                        UpdateNextTriggers()
                        ranFlag = False
                        pendingFlag = False

                        Call ShowStatus(1)
                    End If
                End If
            End If

        End If

        ' A refresh requested by the hourly trigger or by the settle step is carried out here,
        ' once per tick.
        If NeedsRefresh = True Then
            RefreshSchedule3()
        End If
        ' The launches of this tick go from the queue into 保存実行結果.txt.
        If _logDirty Then flushLogToFile()

        ' On a tick that started a new second after the end time passed, the hold count is reset
        ' to 2 and the next triggers are recomputed.
        If sw1 = True Then
            If bnow1 <= 0 Then
                _holdCount = 2

                UpdateNextTriggers()

            End If
        End If

        ' Releases the guard set at the start of the scan section so the next tick can run it.
        _inTick = False
    End Sub

End Class

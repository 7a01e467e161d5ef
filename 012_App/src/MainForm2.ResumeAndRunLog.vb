' Gives the main form its schedule-slot pickers, resume and suspend steps, run log and a timestamp
' formatter. Clicking either status label takes the first free ScheduleRules slot of its kind,
' then checks the four selections (two menu titles and two rule paths), disabling the run buttons
' if they do not point at existing files. The run log is a pipeline: appendEntryLog queues
' formatted records in _pendingLogEntries while ConfirmClose is on, flushLogToFile moves them
' newest first into _logLines (capped at RetentionDays) and rewrites the UTF-16 result file beside
' the executable, and loadLogFile parses that file back by its "--" separator lines. The menu item
' and ReadOnlyCheckBox both switch logging and mirror each other, and _updatingRadios keeps their
' handlers, and the retention handlers, from re-entering one another.
Partial Public Class MainForm2
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Takes the first of ScheduleRules 0 to 2 whose TargetPath is empty and whose IsActive is
    ''' True, stores its index in ReadyCount, clears the paired text boxes and shows the rule's
    ''' Name; if there is no match, n stays -1 and SecondTextBox is left empty.
    ''' </summary>
    Private Sub onPrimarySlotSelected(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TwentySixthStatusLabel.Click
        Dim n As Integer = -1
        Dim ich As Integer
        For ich = 0 To 2
            If AppState.ScheduleRules(ich).TargetPath = "" And AppState.ScheduleRules(ich).IsActive = True Then
                n = ich
                ' Jumping the counter past 2 ends the loop at the first match, so the lowest
                ' matching index wins; if slots 1 and 2 both match, n is 1.
                ich = 10000
            End If
        Next
        ScrollToOption("", True)

        ' A -1 stored here makes the ScheduleRules(ReadyCount) read in the check below fail, and
        ' its Catch turns that into a failed check.
        AppState.ReadyCount = n
        AppState.PendingTitle = ""

        ' _isSettingEditorText is raised only around this one assignment, so it marks the clearing
        ' of ThirdTextBox and nothing else.
        _isSettingEditorText = True
        ThirdTextBox.Text = ""
        _isSettingEditorText = False
        ThirdDetailTextBox.Text = ""

        Dim 有効方法 As String = ""
        If n <> -1 Then 有効方法 = AppState.ScheduleRules(AppState.ReadyCount).Name
        SecondTextBox.Text = 有効方法
        FirstButton.Enabled = True

        '処理設定が有効でなくなっても予約処理を設定できるように対象選択途中でチェック
        Dim チェックOK As Boolean = True
        ' The check reads both menu titles and both rule paths through ClickCount, DragStartX,
        ' ReadyCount and ReadCount. It fails when all four are empty, when the first title names
        ' no existing file, or when the second names neither a file nor a folder; any exception
        ' while reading also counts as a failure.
        Try
            Dim 前アプリ As String = AppState.MenuItems(AppState.ClickCount).Title
            Dim 後アプリ As String = AppState.AlternateMenuItems(AppState.DragStartX).Title
            Dim 前案 As String = AppState.ScheduleRules(AppState.ReadyCount).TargetPath
            Dim 後案 As String = AppState.ScheduleRules(AppState.ReadCount).TargetPath
            If 前アプリ = "" And 後アプリ = "" And 前案 = "" And 後案 = "" Then
                チェックOK = False
            End If
            If 前アプリ <> "" Then
                If System.IO.File.Exists(前アプリ) = False Then
                    チェックOK = False
                End If
            End If
            If 後アプリ <> "" Then
                If System.IO.File.Exists(後アプリ) = False AndAlso System.IO.Directory.Exists(後アプリ) = False Then
                    チェックOK = False
                End If
            End If
        Catch ex As Exception
            チェックOK = False
        End Try

        ' Only a failed check touches the three buttons, and only to disable them; a passing check
        ' leaves their Enabled state as it was.
        If チェックOK = False Then
            IEも開く.Enabled = チェックOK
            実行.Enabled = チェックOK
            予約を設定.Enabled = チェックOK
        End If
    End Sub

    ''' <summary>
    ''' Hover feedback: the label turns red while the pointer is over it and white again when it
    ''' leaves.
    ''' </summary>
    Private Sub onPrimaryHighlightOn(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TwentySixthStatusLabel.MouseEnter
        TwentySixthStatusLabel.BackColor = Color.Red
    End Sub
    Private Sub onPrimaryHighlightOff(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TwentySixthStatusLabel.MouseLeave
        TwentySixthStatusLabel.BackColor = Color.White
    End Sub

    ''' <summary>
    ''' Works like onPrimarySlotSelected for the other slot: it looks for an empty TargetPath whose
    ''' IsActive is False, stores the index in ReadCount, fills FirstTextBox, enables SecondButton
    ''' and runs the same four-path check.
    ''' </summary>
    Private Sub onSecondarySlotSelected(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TwentyFifthStatusLabel.Click
        '選択用の項目があればそれを使う
        Dim n As Integer = -1
        Dim ich As Integer
        For ich = 0 To 2
            If AppState.ScheduleRules(ich).TargetPath = "" And AppState.ScheduleRules(ich).IsActive = False Then
                n = ich
                ich = 10000
            End If
        Next
        ScrollToOption("", False)

        AppState.ReadCount = n
        AppState.PendingMessage = ""

        _isSettingAltText = True
        FourthTextBox.Text = ""
        _isSettingAltText = False
        FourthDetailTextBox.Text = ""

        Dim 有効方法 As String = ""
        If n <> -1 Then 有効方法 = AppState.ScheduleRules(AppState.ReadCount).Name
        FirstTextBox.Text = 有効方法
        SecondButton.Enabled = True


        '処理設定が有効でなくなっても予約処理を設定できるように対象選択途中でチェック
        Dim チェックOK As Boolean = True
        Try

            Dim 前アプリ As String = AppState.MenuItems(AppState.ClickCount).Title
            Dim 後アプリ As String = AppState.AlternateMenuItems(AppState.DragStartX).Title
            Dim 前案 As String = AppState.ScheduleRules(AppState.ReadyCount).TargetPath
            Dim 後案 As String = AppState.ScheduleRules(AppState.ReadCount).TargetPath
            If 前アプリ = "" And 後アプリ = "" And 前案 = "" And 後案 = "" Then
                チェックOK = False
            End If
            If 前アプリ <> "" Then
                If System.IO.File.Exists(前アプリ) = False Then
                    チェックOK = False
                End If
            End If
            If 後アプリ <> "" Then
                If System.IO.File.Exists(後アプリ) = False AndAlso System.IO.Directory.Exists(後アプリ) = False Then
                    チェックOK = False
                End If
            End If

        Catch ex As Exception
            チェックOK = False
        End Try

        ' As in the primary handler, a passing check never re-enables these buttons.
        If チェックOK = False Then
            IEも開く.Enabled = チェックOK
            実行.Enabled = チェックOK
            予約を設定.Enabled = チェックOK
        End If


    End Sub
    Private Sub onSecondaryHighlightOn(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TwentyFifthStatusLabel.MouseEnter
        TwentyFifthStatusLabel.BackColor = Color.Red
    End Sub
    Private Sub onSecondaryHighlightOff(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TwentyFifthStatusLabel.MouseLeave
        TwentyFifthStatusLabel.BackColor = Color.White

    End Sub

    Private Sub openStartupFolder(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OpenFolderMenuItem.Click, OpenFolderButton.Click
        ' Opens the folder holding the running executable through HostOpen.
        HostOpen.Start(Application.StartupPath)
    End Sub

    ''' <summary>
    ''' Shows a RunNoticeForm with the first argument as its title and the second as its message.
    ''' Show is modeless, so this returns while the notice stays open; IsLoadComplete is cleared
    ''' before the window appears.
    ''' </summary>
    Public Sub showMessageWindow(ByVal 表示文字列 As String, ByVal 表示内容 As String)
        AppState.IsLoadComplete = False
        Dim 警告表示Box1 As RunNoticeForm
        警告表示Box1 = New RunNoticeForm

        警告表示Box1.Text = 表示文字列
        警告表示Box1.MessageLabel.Text = 表示内容
        警告表示Box1.MessageLabel.Refresh()
        警告表示Box1.Show()
    End Sub

    ''' <summary>
    ''' Selects the first entry with AlphaLevel 0, UsageCount 0, Rank 0 and SortIndex 3, which
    ''' appendEntryLog would describe as "3秒後". With no match, n stays 0 and entry 0 is used, so
    ''' SelectedEntries needs at least one element.
    ''' </summary>
    Private Sub loadDefaultSchedule()
        Dim 項目名 As String
        Dim n As Integer = 0
        Dim ic As Integer
        For ic = 0 To AppState.SelectedEntries.Length - 1
            With AppState.SelectedEntries(ic)
                If .AlphaLevel = 0 AndAlso (.UsageCount = 0 And .Rank = 0 And .SortIndex = 3) Then
                    n = ic
                    ic = 10000
                End If
            End With
        Next
        AppState.SelectedRow = n
        ' These four values become the indexes that the slot handlers use to read MenuItems,
        ' AlternateMenuItems and the two ScheduleRules slots.
        AppState.ClickCount = AppState.SelectedEntries(n).Width
        AppState.DragStartX = AppState.SelectedEntries(n).Height
        AppState.ReadyCount = AppState.SelectedEntries(n).PositionX
        AppState.ReadCount = AppState.SelectedEntries(n).PositionY
        SelectEntry(AppState.SelectedRow)
        AnimateToPosition()
        AnimateScrollOffset()
        項目名 = AppState.SelectedEntries(n).Category
        ScrollToOption(項目名, False)
    End Sub

    Public Sub onResumeClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ResumeMenuItem.Click
        resumeFromSuspend()
    End Sub

    ''' <summary>
    ''' Brings the application back from suspension: ExitConfirmForm.ResumeApp does the resume, then
    ''' the form is pulled back on screen, re-enabled and its bounds recorded. _isBusy stays True
    ''' until the form is enabled again.
    ''' </summary>
    Public Sub resumeFromSuspend()
        _isBusy = True
        ' The window state is captured first, so the minimized test below sees the state the form
        ' had when the resume began.
        Dim STS As System.Windows.Forms.FormWindowState = WindowState

        ' If creating the form or resuming through it throws, End stops the whole application at
        ' once.
        Try
            Dim フォームD As New ExitConfirmForm()
            フォームD.ResumeApp()
            フォームD.Close()

        Catch ex As Exception
            End
        End Try
        ' Blocks the UI thread for one second; the form can neither repaint nor respond during the
        ' pause.
        System.Threading.Thread.Sleep(1000)


        keepFormOnScreen()

        AppState.IsExiting = False

        _isBusy = False
        Enabled = True
        Me.Refresh()
        MainTabControl.Enabled = True
        MainTabControl.Refresh()
        If 起動時に選択再IEも開く.Enabled = False Then
            If STS = FormWindowState.Minimized Then
                ' Static locals keep their value between calls. _stateStartTime is set to Now the
                ' first time this line runs, so on that pass the measured gap is about zero.
                Static _stateStartTime As Date = Now

                Dim 今回時刻 As Date = Now
                ' a1 is the gap in whole seconds since the previous minimized resume; resumes at
                ' 10:00:00 and 10:00:30 give 30, which passes the 20-second test.
                Dim a1 As Long = Math.Abs(DateDiff(DateInterval.Second, _stateStartTime, 今回時刻))
                If a1 > 20 Then
                    ' _overdueNotified is also Static and is never reset, so ApplyLayout runs here
                    ' at most once per form instance, however many late resumes follow.
                    Static _overdueNotified As Boolean = False
                    If _overdueNotified = False Then
                        _overdueNotified = True
                        Enabled = True
                        ApplyLayout()
                    End If
                End If
                ' The timestamp moves on every minimized resume, so the 20 seconds count from the
                ' last one, not the first.
                _stateStartTime = 今回時刻
            End If
        End If
        ' Growing and then shrinking the width by 2 pixels leaves the size unchanged but raises
        ' two resizes, which makes the form lay itself out again.
        If _forceRedraw = True Then
            Me.Width = Me.Width + 2
            Me.Width = Me.Width - 2
        End If

        ' The My.Forms default MainForm is restored to Normal and nudged by one pixel the same
        ' way; My.Forms creates that instance if none exists yet.
        SharedState2.WindowStateCode = 0
        My.Forms.MainForm.WindowState = FormWindowState.Normal
        My.Forms.MainForm.Width += 1 : My.Forms.MainForm.Width -= 1


        ' Bounds are saved after all repositioning, so they hold where keepFormOnScreen and the
        ' layout passes left the form.
        _isFullyLoaded = False
        _savedHeight = Me.Height
        _savedWidth = Me.Width
        _savedLeft = Me.Left
        _savedTop = Me.Top
    End Sub


    ''' <summary>
    ''' SuspendApp is called on the My.Forms default ExitConfirmForm, while the separately created
    ''' instance is only closed. Then come the hourly background update and a one-second blocking
    ''' pause, and IsExiting is cleared last.
    ''' </summary>
    Private Sub shutdownSession(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShutdownMenuItem.Click
        Dim フォームD As New ExitConfirmForm
        My.Forms.ExitConfirmForm.SuspendApp()
        フォームD.Close()
        UpdateHourlyBackground()
        System.Threading.Thread.Sleep(1000)
        AppState.IsExiting = False

    End Sub


    ''' <summary>
    ''' Despite its name, 範囲内 is True when the form sticks out past the left or top edge. It is also
    ''' True past ScreenWidth on the right or ScreenHeight at the bottom.
    ''' </summary>
    Public Sub keepFormOnScreen()
        Dim 範囲内 As Boolean = False
        If Me.Left < 0 Or Me.Top < 0 Then
            範囲内 = True
        End If
        ' The right and bottom edges are Left + Width and Top + Height; with ScreenWidth 1920,
        ' Left 1500 and Width 800 give 2300, so the form is recentred.
        If Me.Left + Me.Width > AppState.ScreenWidth Or Me.Top + Me.Height > AppState.ScreenHeight Then
            範囲内 = True
        End If
        ' The test uses ScreenWidth and ScreenHeight, but the new position comes from
        ' WorkAreaWidth and WorkAreaHeight.
        If 範囲内 Then
            ' Centres on WorkAreaWidth and WorkAreaHeight. For example, WorkAreaWidth 1920 and Width 800 give Left
            ' = 960 - 400 = 560.
            Me.Location = New System.Drawing.Point(CInt((AppState.WorkAreaWidth / 2) - (Me.Width / 2)), CInt((AppState.WorkAreaHeight / 2) - (Me.Height / 2)))
        End If
    End Sub

    ''' <summary>
    ''' Marks entry I名 as selected. Only while logging is on (ConfirmClose) does it build a
    ''' multi-line record of the entry's schedule and queue it; flushLogToFile later moves the queue
    ''' into _logLines and writes the file.
    ''' </summary>
    Private Sub appendEntryLog(ByVal I名 As Integer)
        AppState.SelectedEntry = AppState.SelectedEntries(I名)
        ' ErrorStateCode gets the entry index whether or not logging is on.
        AppState.ErrorStateCode = I名
        If AppState.ConfirmClose Then
            Dim 現在時 As Date = Now
            Dim 全部メッセージ As String
            ' The first part starts as the mode name at AlphaLevel in ScheduleModeNames; the
            ' branches below may rewrite it or the time text.
            Dim 履行の卯 As String = AppState.ScheduleModeNames(AppState.SelectedEntries(I名).AlphaLevel)
            Dim LL As New List(Of String)
            ' Each part is padded with Right("00" & n, 2), so 9, 5 and 0 give "09:05:00"; a value
            ' of 100 or more keeps only its last two digits.
            LL.Add(Strings.Right("00" & AppState.SelectedEntries(I名).UsageCount, 2))
            LL.Add(":")
            LL.Add(Strings.Right("00" & AppState.SelectedEntries(I名).Rank, 2))
            LL.Add(":")
            LL.Add(Strings.Right("00" & AppState.SelectedEntries(I名).SortIndex, 2))
            Dim 時分秒 As String = String.Concat(LL.ToArray)

            ' For this mode the first part becomes Position/RunDuration. A 0 gives the words 毎月
            ' and 毎日, and a RunDuration of 1 to 9 gains a leading zero, so Position 3 and
            ' RunDuration 7 give "3/07".
            If 履行の卯 = "指定日" Then
                Dim 履行の年 As Integer = AppState.SelectedEntries(I名).Position
                Dim 履行の月 As Integer = AppState.SelectedEntries(I名).RunDuration
                If 履行の年 = 0 Then
                    履行の卯 = "毎月/"
                Else
                    履行の卯 = 履行の年 & "/"
                End If
                If 履行の月 = 0 Then
                    履行の卯 &= "毎日"
                ElseIf 履行の月 <= 9 Then
                    履行の卯 &= "0" & 履行の月
                Else
                    履行の卯 &= 履行の月
                End If
                '毎月/毎日なら日時情報に収束
                If 履行の卯 = "毎月/毎日" Then 履行の卯 = "毎月/日"
                '指定がある場合は曜日を表示
                If 履行の年 <> 0 And 履行の月 <> 0 Then
                    ' With both parts set, CreatedAt's abbreviated weekday in the current culture
                    ' is appended, cut to its first character when longer: "Mon" becomes "M", and
                    ' a one-character name stays as is.
                    Dim 曜字 As String = Format(AppState.SelectedEntries(I名).CreatedAt, "ddd")
                    If AppState.SelectedEntries(I名).CreatedAt.Year = 1 Then '毎月は、利便上の目付なので、以下調整。
                        ' From a CreatedAt of 1 January in year 1, adding Now.Year - 1 years,
                        ' Position - 1 months and RunDuration - 1 days lands on day RunDuration of
                        ' month Position in the current year, and the weekday comes from that date
                        ' instead.
                        Dim 強制日付 As Date = AppState.SelectedEntries(I名).CreatedAt
                        強制日付 = DateAdd(DateInterval.Year, Now.Year - 1, 強制日付)
                        強制日付 = DateAdd(DateInterval.Month, 履行の年 - 1, 強制日付)
                        強制日付 = DateAdd(DateInterval.Day, 履行の月 - 1, 強制日付)
                        曜字 = Format(強制日付, "ddd")
                    End If
                    If Len(曜字) >= 2 Then
                        曜字 = Mid(曜字, 1, 1)
                    End If
                    履行の卯 &= 曜字
                End If
            End If
            ' The relative modes replace only the time text. At level 0, hours and minutes both 0
            ' give seconds, minutes 0 gives whole hours, and otherwise total minutes with the
            ' seconds dropped, so 1 hour 30 minutes gives "90分後". In these lines + binds tighter
            ' than &, so the sum is computed before the suffix is joined.
            If AppState.SelectedEntries(I名).AlphaLevel = 0 Then
                Dim 履行の時 As Integer = AppState.SelectedEntries(I名).UsageCount
                Dim 履行の分 As Integer = AppState.SelectedEntries(I名).Rank
                Dim 履行の秒 As Integer = AppState.SelectedEntries(I名).SortIndex
                If 履行の時 = 0 And 履行の分 = 0 Then
                    時分秒 = 履行の秒 & "秒後"
                ElseIf 履行の分 = 0 Then
                    時分秒 = AppState.SelectedEntries(I名).UsageCount & "時間後"
                Else
                    時分秒 = AppState.SelectedEntries(I名).UsageCount * 60 + AppState.SelectedEntries(I名).Rank & "分後"
                End If
            End If
            ' Level 13 follows level 0 without the seconds case, so 0 hours and 0 minutes give
            ' "0時間後".
            If AppState.SelectedEntries(I名).AlphaLevel = 13 Then
                Dim 履行の時 As Integer = AppState.SelectedEntries(I名).UsageCount
                Dim 履行の分 As Integer = AppState.SelectedEntries(I名).Rank
                Dim 履行の秒 As Integer = AppState.SelectedEntries(I名).SortIndex
                If 履行の分 = 0 Then
                    時分秒 = AppState.SelectedEntries(I名).UsageCount & "時間後"
                Else
                    時分秒 = AppState.SelectedEntries(I名).UsageCount * 60 + AppState.SelectedEntries(I名).Rank & "分後"
                End If
            End If
            ' Level 1 counts backwards and ignores UsageCount: it shows Rank minutes when set and
            ' otherwise SortIndex seconds, as in "5分前".
            If AppState.SelectedEntries(I名).AlphaLevel = 1 Then
                Dim 履行の分 As Integer = AppState.SelectedEntries(I名).Rank
                If 履行の分 = 0 Then
                    時分秒 = AppState.SelectedEntries(I名).SortIndex & "秒前"
                Else
                    時分秒 = AppState.SelectedEntries(I名).Rank & "分前"
                End If
            End If


            '応急処置
            If AppState.SelectedEntries(I名).AlphaLevel = 11 Then
                ' Level 11 folds Rank minutes and SortIndex seconds into one count, so 2 and 5
                ' give "125秒後".
                Dim 応急1 As Integer = AppState.SelectedEntries(I名).Rank
                Dim 応急2 As Integer = AppState.SelectedEntries(I名).SortIndex
                時分秒 = CStr(応急1 * 60 + 応急2) & "秒後"
            End If

            Dim 予定ラベル前 As String = AppState.SelectedEntries(I名).Note
            Dim 予定ラベル後 As String = AppState.SelectedEntries(I名).ShortcutName
            Dim 予定ラベル前前 As String = AppState.SelectedEntries(I名).Arguments
            Dim 予定ラベル後後 As String = AppState.SelectedEntries(I名).WorkingFolder

            Dim 予定ファイル前 As String = AppState.SelectedEntries(I名).IconFilePath
            Dim 予定ファイル後 As String = AppState.SelectedEntries(I名).Category

            Dim 予定動作回数 As String = AppState.SelectedEntries(I名).Tag
            Dim 予定動作回数後 As String = AppState.SelectedEntries(I名).Alias

            ' An empty Title or Path replaces the Note or ShortcutName line with a fixed marker,
            ' whatever those fields hold.
            If AppState.SelectedEntries(I名).Title = "" Then
                予定ラベル前 = "EXEなし"
            End If
            If AppState.SelectedEntries(I名).Path = "" Then
                予定ラベル後 = "FILEなし"
            End If

            ' An empty Tag, Alias, IconFilePath or Category shows as a dash after 前 or 後 and a
            ' full-width space. A non-empty file field gets the same prefix, but a non-empty Tag
            ' or Alias is shown bare unless Description or Label replaces it below.
            If 予定動作回数 = "" Then
                予定動作回数 = "前　-"
            End If
            If 予定動作回数後 = "" Then
                予定動作回数後 = "後　-"
            End If

            If 予定ファイル前 = "" Then
                予定ファイル前 = "前　-"
            Else
                予定ファイル前 = "前　" & 予定ファイル前
            End If
            If 予定ファイル後 = "" Then
                予定ファイル後 = "後　-"
            Else
                予定ファイル後 = "後　" & 予定ファイル後
            End If


            ' A non-empty Description or Label replaces the Tag or Alias line entirely, marked
            ' with "*" after two ordinary spaces.
            If AppState.SelectedEntries(I名).Description <> "" Then
                予定動作回数 = "前  *" & AppState.SelectedEntries(I名).Description
            End If
            If AppState.SelectedEntries(I名).Label <> "" Then
                予定動作回数後 = "後  *" & AppState.SelectedEntries(I名).Label
            End If

            全部メッセージ &= 履行の卯 & " " & 時分秒 & "  (実  " & AppState.FileInspectorInstance.FormatDate(AppState.SelectedEntries(I名).UpdatedAt) & ")" & vbCrLf & 予定ラベル前 & vbCrLf & 予定ラベル後 & vbCrLf & 予定動作回数 & vbCrLf & 予定動作回数後 & vbCrLf & vbCrLf & 予定ラベル前前 & vbCrLf & 予定ラベル後後 & vbCrLf & 予定ファイル前 & vbCrLf & 予定ファイル後 & vbCrLf
            ' 全部メッセージ starts as Nothing, which & treats as an empty string. The header starts with
            ' "*" and the last check time; _detailedLogging adds the current, start, CreatedAt,
            ' UpdatedAt, _entryTime and ExpiresAt times on extra lines.
            Dim 最終時刻 As String = "*" & AppState.FileInspectorInstance.FormatDate(_lastCheckTime)
            If _detailedLogging Then
                最終時刻 = "*" & AppState.FileInspectorInstance.FormatDate(_lastCheckTime) & "     now  " & AppState.FileInspectorInstance.FormatDate(Now) & "  起動T   " & AppState.FileInspectorInstance.FormatDate(AppState.StartTime)
                最終時刻 &= vbCrLf & "  _実行時刻  " & AppState.FileInspectorInstance.FormatDate(AppState.SelectedEntries(I名).CreatedAt) & "  実行Sub" & AppState.FileInspectorInstance.FormatDate(AppState.SelectedEntries(I名).UpdatedAt)
                最終時刻 &= vbCrLf & "Entry時　" & AppState.FileInspectorInstance.FormatDate(_entryTime)
                最終時刻 &= vbCrLf & "_今　　" & AppState.FileInspectorInstance.FormatDate(AppState.SelectedEntries(I名).ExpiresAt)

            End If


            ' The count is raised before storing, so queued entries sit at indexes 1 to
            ' _pendingLogCount and index 0 is unused.
            _pendingLogCount += 1
            ' Each call grows the array by one slot, and ReDim Preserve keeps the records already
            ' queued.
            ReDim Preserve _pendingLogEntries(_pendingLogCount)
            ' Each record ends with a dashes line and two line ends. loadLogFile splits records at
            ' lines starting with "--", so no content line may start with those two characters.
            _pendingLogEntries(_pendingLogCount) = 最終時刻 & vbCrLf & 全部メッセージ & "---------------------------" & vbCrLf & vbCrLf
            ' _logDirty and _lastLogWrite record that unwritten records exist and when the latest
            ' was queued; flushLogToFile clears _logDirty after writing.
            _logDirty = True
            _lastLogWrite = Now
        End If
    End Sub

    ''' <summary>
    ''' Resizes _logLines to RetentionDays + 1 slots, then moves each record one slot toward the
    ''' end, so the last slot's record is dropped and slot 1 keeps a copy until the caller
    ''' overwrites it. With RetentionDays 5 the moves are 4 to 5, 3 to 4, 2 to 3 and 1 to 2; slot 0
    ''' is never touched.
    ''' </summary>
    Private Sub shiftLogLines()
        ' When RetentionDays has shrunk, this discards every record beyond the new last slot.
        ReDim Preserve _logLines(AppState.RetentionDays)
        For ic = AppState.RetentionDays - 1 To 1 Step -1
            _logLines(ic + 1) = _logLines(ic)
        Next
    End Sub

    ''' <summary>
    ''' Drains the pending queue into _logLines, deletes the old result file and writes all
    ''' RetentionDays slots back as UTF-16; it does nothing while logging is off.
    ''' </summary>
    Private Sub flushLogToFile()

        If AppState.ConfirmClose = False Then
            Exit Sub
        End If
        ' _isFlushing is a Static guard: a call that arrives while a flush is under way returns at
        ' once.
        Static _isFlushing As Boolean = False
        If _isFlushing Then
            Exit Sub
        End If
        _isFlushing = True
        If _pendingLogCount >= 1 Then
            ' Records are taken in queue order and each is pushed into slot 1, so the newest ends
            ' up first; queuing A then B leaves B in slot 1 and A in slot 2.
            For ic = 1 To _pendingLogCount
                Dim 一時保存キャッシュ As String = _pendingLogEntries(ic)
                shiftLogLines()
                _logLines(1) = 一時保存キャッシュ
                _logDirty = True
                _lastLogWrite = Now
            Next
            ' The count returns to 0 but the array keeps its size, so appendEntryLog's next ReDim
            ' starts again from index 1.
            _pendingLogCount = 0
        End If

        Dim 最終形記録パス As String
        Dim 待機数 As Integer
        最終形記録パス = System.Windows.Forms.Application.StartupPath & "\" & AppState.ExecutionResultFileName
        待機数 = 0
        ' While loadLogFile holds _logFileBusy, and after each failed delete, the loop waits 300
        ' ms and retries. Both cases share one counter, so after at most six waits (about 1.8 s)
        ' it moves on even if the file is still busy or undeleted.
        Do
            If (_logFileBusy) Then
                System.Threading.Thread.Sleep(300)
                待機数 = 待機数 + 1
                If 待機数 <= 5 Then
                    Continue Do
                End If
            End If
            Try
                If System.IO.File.Exists(最終形記録パス) Then
                    System.IO.File.Delete(最終形記録パス)
                End If
            Catch ex As Exception
                System.Threading.Thread.Sleep(300)
                待機数 = 待機数 + 1
                If 待機数 <= 5 Then
                    Continue Do
                End If
            End Try
            Exit Do
        Loop
        Dim 待ち数 As Integer
        Dim 最終形記録 As String = ""

        ' Each slot already ends with its own line ends and the join adds one more, so empty slots
        ' appear as blank lines. Slots are read up to RetentionDays, so _logLines must already be
        ' that size.
        For ich = 1 To AppState.RetentionDays
            最終形記録 &= _logLines(ich) & vbCrLf
        Next

        待ち数 = 0
        ' The write is tried up to eleven times, 50 ms apart; if every attempt fails, the method
        ' goes on silently and still clears _logDirty.
        Do

            Try
                System.IO.File.WriteAllText(最終形記録パス, 最終形記録, System.Text.Encoding.Unicode)
            Catch ex As Exception
                System.Threading.Thread.Sleep(50)
                待ち数 = 待ち数 + 1
                If 待ち数 <= 10 Then
                    Continue Do
                End If
            End Try
            Exit Do
        Loop
        _logDirty = False
        _isFlushing = False
    End Sub


    ''' <summary>
    ''' Rebuilds _logLines from the result file, one record per slot from 1 upward. The file holds
    ''' the newest record first, so records beyond RetentionDays (the oldest) are never read. If the
    ''' file is missing, _logLines is left as it was.
    ''' </summary>
    Private Sub loadLogFile()
        Dim 記録ファイル及びパス As String = System.Windows.Forms.Application.StartupPath & "\" & AppState.ExecutionResultFileName
        Dim 読込み専用PCファイルオブジェクト As System.IO.StreamReader
        If Not System.IO.File.Exists(記録ファイル及びパス) Then
            Exit Sub
        End If

        Dim strTemp As String

        読込み専用PCファイルオブジェクト = My.Computer.FileSystem.OpenTextFileReader(記録ファイル及びパス, System.Text.Encoding.Unicode)
        strTemp = ""
        ' A fresh array of RetentionDays + 1 slots replaces the old contents; slot 0 stays unused,
        ' as in the queue.
        _logLines = New String(AppState.RetentionDays) {}
        ' _logFileBusy stays True during the read, so flushLogToFile waits before deleting the
        ' file.
        _logFileBusy = True
        Try
            For ic = 1 To AppState.RetentionDays
                Dim strTempフル As String = ""
                strTemp = 読込み専用PCファイルオブジェクト.ReadLine
                ' The blank lines that follow each record as written are skipped. At end of file
                ' ReadLine returns Nothing, which VB compares equal to "", so the remaining slots
                ' stay empty.
                Do While strTemp IsNot Nothing AndAlso strTemp = ""
                    strTemp = 読込み専用PCファイルオブジェクト.ReadLine
                Loop
                ' Lines are gathered until one starts with "--", the separator that flushLogToFile
                ' writes. End of file also ends the record, and the missing separator is then
                ' appended as an empty string.
                If strTemp <> "" Then
                    Dim 項目項目の頭 As String = Mid(strTemp, 1, 2)
                    Do While 項目項目の頭 <> "--"
                        strTempフル &= strTemp & vbCrLf
                        strTemp = 読込み専用PCファイルオブジェクト.ReadLine
                        If strTemp Is Nothing Then Exit Do
                        項目項目の頭 = Mid(strTemp, 1, 2)
                    Loop
                    ' The record keeps the two line ends that it was queued with.
                    strTempフル &= strTemp & vbCrLf & vbCrLf
                End If
                _logLines(ic) = strTempフル
            Next
        Catch ex As Exception
            ' Any read error is swallowed: slots filled so far are kept, the rest stay Nothing,
            ' and the reader is still closed.
            Dim NBW As Integer = 0
        End Try
        読込み専用PCファイルオブジェクト.Close()
        _logFileBusy = False
    End Sub

    Private Sub onOpenLogClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OpenLogMenuItem.Click
        openLogWindow()
    End Sub

    ''' <summary>
    ''' This method sets _isReadOnly and closing the viewer clears it, so until then later calls
    ''' return without opening another viewer.
    ''' </summary>
    Private Sub openLogWindow()
        ' The viewer opens only when the result file exists; otherwise nothing changes.
        Dim xxs As String = System.Windows.Forms.Application.StartupPath & "\" & AppState.ExecutionResultFileName

        If System.IO.File.Exists(xxs) Then
            If _isReadOnly Then
                Exit Sub
            End If
            Dim 実行記録 As New ExplanationForm
            Dim i As Integer
            Dim 横位置 As Integer
            Dim 標高 As Integer
            With 実行記録
                _isReadOnly = True
                .DescriptionBox.Text = System.IO.File.ReadAllText(xxs, System.Text.Encoding.Unicode)

                ShowDetailsCheckBox.Checked = False
                Me.Refresh()

                横位置 = MainTabControl.Left * 2
                標高 = MainTabControl.Top * 2 + クリックして記録書き込み.Top + クリックして記録書き込み.Height + 32
                ' The viewer's width is the tab control's width plus twice its left margin, so
                ' Left 8 and Width 600 give 616. Its height reaches the bottom of クリックして記録書き込み
                ' plus twice the tab's top margin and 32 pixels, and it opens at this form's
                ' location.
                .Size = New System.Drawing.Size(MainTabControl.Width + 横位置, 標高)
                .Location = Location
                ' The text box fills the client area apart from the strip taken by
                ' SizeToggleButton.
                .DescriptionBox.Size = New System.Drawing.Size(.ClientSize.Width, .ClientSize.Height - .SizeToggleButton.Height)
                .DescriptionBox.Font = New System.Drawing.Font(InputTextBox.Font.Name, 12 * ScaleFactor * _fontScale)
                .Show()
                .Text = "実行記録"
                i = 0
                ' Each failed assignment moves the target one step above Minimum; the loop ends
                ' only when an assignment succeeds.
                Do
                    Try
                        .FontSizeTrackBar.Value = .FontSizeTrackBar.Minimum + i
                    Catch ex As Exception
                        i = i + 1
                        Continue Do
                    End Try
                    Exit Do
                Loop

                ' The font is set again after the trackbar assignment, so the box ends at 12 *
                ' ScaleFactor * _fontScale points whatever the trackbar changed.
                .DescriptionBox.Font = New System.Drawing.Font(InputTextBox.Font.Name, 12 * ScaleFactor * _fontScale)
                .DescriptionBox.WordWrap = False
                ' HelpFormInstance keeps a reference to the open viewer.
                HelpFormInstance = 実行記録
            End With

            HelpHintLabel.Enabled = False
            HelpHintLabel.Text = ""
        End If
    End Sub

    ''' <summary>
    ''' The menu item and ReadOnlyCheckBox both switch logging (ConfirmClose) and mirror each other.
    ''' _updatingRadios makes the handler raised by the mirrored change return at once, which stops
    ''' the two from calling each other back.
    ''' </summary>
    Private Sub onEnableCheckChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToggleToolbarMenuItem.CheckedChanged
        If _updatingRadios Then
            Exit Sub
        End If
        _updatingRadios = True
        AppState.ConfirmClose = ToggleToolbarMenuItem.Checked
        ReadOnlyCheckBox.Checked = ToggleToolbarMenuItem.Checked
        ' The retention items and WindowMenuItem are usable only while logging is on.
        ZoomInMenuItem.Enabled = AppState.ConfirmClose
        ZoomOutMenuItem.Enabled = AppState.ConfirmClose
        ResetZoomMenuItem.Enabled = AppState.ConfirmClose
        FullScreenMenuItem.Enabled = AppState.ConfirmClose
        WindowMenuItem.Enabled = AppState.ConfirmClose
        _updatingRadios = False
        AppState.StartupSettingsInstance.SaveSettings()
    End Sub

    ''' <summary>
    ''' The retention items act like radio buttons. clearLimitChecks raises _updatingRadios and
    ''' unchecks all four, then the handler checks its own item, sets RetentionDays to 5, 10, 50 or
    ''' 100, drops the flag and saves. _logLines takes the new size at the next shiftLogLines or
    ''' loadLogFile.
    ''' </summary>
    Private Sub onLimit5Checked(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ZoomInMenuItem.Click
        If _updatingRadios Then
            Exit Sub
        End If
        clearLimitChecks()

        AppState.RetentionDays = 5

        ZoomInMenuItem.Checked = True
        _updatingRadios = False
        AppState.StartupSettingsInstance.SaveSettings()
    End Sub

    Private Sub onLimit10Checked(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ZoomOutMenuItem.Click
        If _updatingRadios Then
            Exit Sub
        End If
        clearLimitChecks()

        ZoomOutMenuItem.Checked = True
        AppState.RetentionDays = 10
        _updatingRadios = False

        AppState.StartupSettingsInstance.SaveSettings()
    End Sub

    Private Sub onLimit50Checked(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ResetZoomMenuItem.Click
        If _updatingRadios Then
            Exit Sub
        End If
        clearLimitChecks()

        AppState.RetentionDays = 50
        ResetZoomMenuItem.Checked = True
        _updatingRadios = False
        AppState.StartupSettingsInstance.SaveSettings()
    End Sub

    Private Sub onLimit100Checked(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FullScreenMenuItem.Click
        If _updatingRadios Then
            Exit Sub
        End If
        clearLimitChecks()

        AppState.RetentionDays = 100
        FullScreenMenuItem.Checked = True
        _updatingRadios = False
        AppState.StartupSettingsInstance.SaveSettings()
    End Sub

    ''' <summary>
    ''' This leaves _updatingRadios True; each of the four retention handlers sets it back to False
    ''' afterwards.
    ''' </summary>
    Private Sub clearLimitChecks()
        '共通的な内容
        _updatingRadios = True
        ZoomInMenuItem.Checked = False : ZoomOutMenuItem.Checked = False : ResetZoomMenuItem.Checked = False : FullScreenMenuItem.Checked = False
    End Sub

    ''' <summary>
    ''' This runs on ReadOnlyCheckBox changes and mirrors them into the menu item.
    ''' </summary>
    Private Sub OnReadOnlyCheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ReadOnlyCheckBox.CheckedChanged
        Dim noa As Long
        If _updatingRadios Then
            Exit Sub
        End If
        _updatingRadios = True
        AppState.ConfirmClose = ReadOnlyCheckBox.Checked
        ToggleToolbarMenuItem.Checked = ReadOnlyCheckBox.Checked
        ZoomInMenuItem.Enabled = AppState.ConfirmClose
        ZoomOutMenuItem.Enabled = AppState.ConfirmClose
        ResetZoomMenuItem.Enabled = AppState.ConfirmClose
        FullScreenMenuItem.Enabled = AppState.ConfirmClose
        WindowMenuItem.Enabled = AppState.ConfirmClose

        ' _tickCounter is Static and cycles 1, 2, 3, 4, 0 with each change, resetting to 0 only
        ' when it reaches 3 or 4 with the box checked. From 0, toggling on, off, on gives 1, 2, 3,
        ' and that third change measures the seconds since the last such moment.
        Static _tickCounter As Integer = 0
        _tickCounter = (_tickCounter + 1) Mod 5
        If _tickCounter >= 3 Then
            If ReadOnlyCheckBox.Checked Then
                _tickCounter = 0
                noa = DateDiff(DateInterval.Second, _lastTickTime, Now)
                _lastTickTime = Now
                ' The prompt appears only when no viewer is open and two such moments are at most
                ' 3 seconds apart; answering Yes opens the viewer through onOpenLogClick.
                If _isReadOnly = False AndAlso noa <= 3 Then
                    If AppState.ShowMessage("実行記録を開きますか", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                        onOpenLogClick(sender, e)
                    End If
                End If
            End If
        End If
        _updatingRadios = False
    End Sub

    ''' <summary>
    ''' Formats a date as year/month/day hour:minute:second, with the year padded to four digits by
    ''' Right("0000" &amp; Year, 4).
    ''' </summary>
    Public Function formatTimestamp(ByVal 日時 As Date) As String
        Dim 結果 As String = ""
        Try
            結果 = Strings.Right("0000" & 日時.Year, 4)
            結果 &= Format(日時, "/MM/dd HH:mm:ss")
            ' Hours 0 to 5 are shown as 24 to 29 of the day before, so 02:15 on the 18th becomes
            ' the 17th at "26:15". Year 2000 is left as is, matching the fallback value.
            If AppState.ExtendedHours Then
                ' For the earliest Date (year 1, hour 0), AddDays(-1) throws, so the Catch returns
                ' the fallback string.
                If 日時.Hour <= 5 And Not (日時.Year = 2000) Then
                    結果 = Strings.Right("0000" & 日時.AddDays(-1).Year, 4)
                    結果 &= Format(日時.AddDays(-1), "/MM/dd ")
                    結果 &= Strings.Right("00" & (日時.Hour + 24).ToString, 2)
                    結果 &= Format(日時, ":mm:ss")
                End If
            End If
        Catch ex As Exception
            結果 = "2000/01/01 00:00:00"
        End Try
        Return 結果
    End Function

End Class

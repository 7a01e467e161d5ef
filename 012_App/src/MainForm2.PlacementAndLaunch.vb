' Handles the wheel, repositions the form when it is activated, tests whether the cursor sits at a
' screen edge, runs a one-second tick and launches the selected menu entry with rewritten
' arguments. RefreshPlacement asks IsCursorNearEdge whether the cursor is at an edge; on a hit it
' may offer to maximize the form, then centres it and records its bounds. HandleSecondTick calls
' LaunchItem with empty arguments. LaunchItem builds a command from AppState's selected entries
' and the two text boxes and starts it through Shell, Process.Start or HostOpen, with failures
' shown in a FailureForm. Static flags in these methods block re-entry, and _lastShownAt gives
' RefreshPlacement a five-second quiet period.
Imports System.Threading
Imports System.Security.Permissions
Imports System.Runtime.InteropServices

Partial Public Class MainForm2
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Only the first true flag, in the order tested, receives the value. A standard downward notch
    ''' reports Delta -120, which gives 4; an upward notch gives -4.
    ''' </summary>
    Private Sub HandleMouseWheel(ByVal oS As Object, ByVal oEv As System.Windows.Forms.MouseEventArgs)
        Dim numNotches As Double = -oEv.Delta / 30
        If AppState.IsTopmostPending Then
            AppState.Offset = numNotches
        ElseIf AppState.IsBold Then
            AppState.DropIndex = numNotches
        ElseIf AppState.IsGridVisible Then
            AppState.HoverIndex = numNotches
        ElseIf AppState.IsPenDown Then
            AppState.ScrollOffset = numNotches ' the option list's step, which ScrollLists moves it by
        End If
    End Sub

    ''' <summary>
    ''' Runs on activation. It repositions only when no guard flag is set, the form is not
    ''' minimized, and neither _lastShownAt nor _lastTick falls within the last five seconds.
    ''' </summary>
    Private Sub RefreshPlacement(ByVal oS As Object, ByVal oEv As System.EventArgs)
        'アクティベイトした時
        If Me._forceRedraw Then Exit Sub
        If AppState.AutoSaveEnabled Then Exit Sub
        If Me._isSuspended Then Exit Sub
        If Me._isBusy Then Exit Sub
        If Me.WindowState = FormWindowState.Minimized Then Exit Sub


        'バーの更新
        IsPlacementStable()

        Dim dd As Boolean
        ' A show or tick newer than five seconds ago ends the call here. That happens before the
        ' static guard is taken, so these exits never leave the guard set.
        Dim ss As Date = DateAdd(DateInterval.Second, -5, Now)
        If Me._lastShownAt > ss Then Exit Sub
        If Me._lastTick > ss Then Exit Sub

        'じじじじ時刻小窓同時制御中なら
        Static _isPositioning As Boolean = False
        ' The Static flag persists across calls and blocks a nested run while this one is working,
        ' including during the message box and the wait loop below. It is cleared at label C.
        If _isPositioning = False Then _isPositioning = True Else Exit Sub

        ' With AutoHide set, the form only returns to the saved left and top; no edge test or
        ' maximizing takes place.
        If Me.AutoHide Then '初期大をして起動中 マルチディスプレイ・タスクバーあり
            Me.Location = New Point(Me._savedLeft, Me._savedTop)
        Else '初期大をしていない


            '小窓が最前面なら画面一番上へ移動
            dd = False '真なら最前面か
            ' True means the cursor is inside the form and at a screen edge, which is the trigger
            ' for the maximize prompt below.
            dd = IsCursorNearEdge()

            ' If the form's top plus 60 lies past WorkAreaHeight + WorkAreaTop while the cursor is at or
            ' below TrayMenu.Top and at or left of TrayMenu.Left, Top is pulled back. For example,
            ' a sum of 1040 gives Top 980.
            If Me.Top + 60 > AppState.WorkAreaHeight + AppState.WorkAreaTop Then
                Dim x As Integer = System.Windows.Forms.Cursor.Position.X
                Dim y As Integer = System.Windows.Forms.Cursor.Position.Y
                If y >= TrayMenu.Top Then
                    If x <= TrayMenu.Left Then
                        dd = False
                        Me._isRepositioned = False
                        Me.Top = AppState.WorkAreaHeight + AppState.WorkAreaTop - 60
                    End If
                End If
            End If

            ' A fresh five-second check, inclusive this time, cancels the edge action if
            ' _lastShownAt was stamped inside the window.
            Dim q As Date = DateAdd(DateInterval.Second, -5, Now)
            If Me._lastShownAt >= q Then
                dd = False
            End If


            '小窓なら
            If dd Then
                ' If the size still equals the one recorded after the last centring, only the
                ' timestamp is refreshed, so the prompt is not repeated.
                If Me._savedSize = Me.Size Then
                    Me._lastShownAt = Now
                ElseIf Me._hasSavedBounds = True AndAlso Me.Size <> Me._maximizedSize Then
                    Me._lastShownAt = Now
                Else
                    If Me.AutoHide = False Then
                        ' Answering No stamps the time and jumps to cleanup without resizing.
                        If AppState.ShowMessage("画面を最大にして表示しますか", MsgBoxStyle.YesNo) = MsgBoxResult.No Then
                            Me._lastShownAt = Now
                            GoTo C
                        End If
                    End If

                    '最大化
                    Me.SecondComboBox.SelectedIndex = 0
                    ' When the toolbar is hidden, the checkbox is ticked instead of calling
                    ' FitToFullSize directly.
                    If AppState.ShowToolbar = False Then
                        CheckBox4.Checked = True
                    Else
                        FitToFullSize()
                    End If

                    Me._lastShownAt = Now

                    ' Polls every 100 ms until _isMaximizing is False.
                    Do While Me._isMaximizing = True
                        System.Threading.Thread.Sleep(100)
                    Loop

                    Me._lastShownAt = Now

                    '中央へ移動
                    Dim x As Integer, y As Integer
                    ' Values are Double and are rounded on assignment to Integer, with halves
                    ' going to the even number. For example, WorkAreaWidth 1921, Width 800 and
                    ' WorkAreaLeft 0 give 560.5, which becomes 560, so the form is placed at Left
                    ' 561.
                    x = (AppState.WorkAreaWidth / 2) - (Me.Width / 2) + AppState.WorkAreaLeft
                    ' The vertical centre is computed and rounded the same way as x; only x is
                    ' shifted by one pixel.
                    y = (AppState.WorkAreaHeight / 2) - (Me.Height / 2) + AppState.WorkAreaTop
                    Me.Location = New Point(x + 1, y)

                    Me._lastShownAt = Now
                    '小窓状態を記録
                    Me._savedWidth = Me.Width
                    Me._savedHeight = Me.Height
                    Me._savedLeft = Me.Left
                    Me._savedTop = Me.Top
                    Me._isCentered = True

                    Me._lastShownAt = Now
                    '終了するとき小窓状態を記録
                    Me._savedLocation = Location
                    Me._savedSize = Size
                    Me._hasSavedPlacement = True

                End If
            End If


        End If
' Reached by falling through and by the GoTo after a No answer. Both paths refresh the bar and
' release the guard.
C:      '後片付け
        IsPlacementStable() 'バーの更新
        _isPositioning = False

    End Sub
    ''' <summary>
    ''' Returns False whenever the cursor is outside the form's bounds, edges included. Inside them,
    ''' the cursor counts as being at an edge within 4 px of 0, WorkAreaWidth or WorkAreaHeight, or at y &lt;=
    ''' 0 when the form's top is at -5 or above it.
    ''' </summary>
    Private Function IsCursorNearEdge() As Boolean
        ' One 4-pixel margin serves every edge test, not only the left one.
        Dim LeftOff As Integer
        Dim RightOff As Boolean
        Dim BottomOff As Boolean
        Dim ret As Boolean
        Dim g As Rectangle

        ret = False
        RightOff = False
        BottomOff = False
        Dim x As Integer = System.Windows.Forms.Cursor.Position.X
        Dim y As Integer = System.Windows.Forms.Cursor.Position.Y
        '位置チェック
        If x < Me.Left Then Return False
        If x > Me.Left + Me.Width Then Return False
        If y < Me.Top Then Return False
        If y > Me.Top + Me.Height Then Return False
        LeftOff = 4
        If x <= LeftOff Then
            ret = True
        End If
        If x >= AppState.WorkAreaWidth - LeftOff Then
            ret = True
        End If
        ' Marks the band to the right that is as wide as TrayMenu plus the margin. With
        ' WorkAreaWidth 1920 and TrayMenu.Width 100, any x of 1816 or more sets RightOff.
        If x >= AppState.WorkAreaWidth - LeftOff - TrayMenu.Width Then
            RightOff = True
        End If
        If y <= 0 And Me.Top <= -5 Then
            ret = True
        End If
        If y >= AppState.WorkAreaHeight - LeftOff Then
            ret = True
            BottomOff = True
        End If
        ' Any hit on the primary work area returns at once. The checks below run only when none of
        ' those tests matched.
        If ret Then Return True

        ' Handles a working area that does not start at 0, as on a second display. With g.X 1920,
        ' x 1921 is within 4 pixels of its left side and counts as a hit, while x 1900 clears ret.
        g = App.Settings.AppHost.DisplayHelper.Screen.WorkingArea
        If g.X > 0 Then
            If x < g.X Then
                ret = False
            ElseIf x < g.X + LeftOff Then
                ret = True
            ElseIf x > AppState.WorkAreaWidth - LeftOff Then
                ret = True
            End If
        End If
        If g.Y > 0 Then
            ' With g.Y 40, a y of 36 to 39 is a hit just above the working area and y 30 clears
            ' ret. When g.Y is not positive, only a y below WorkAreaHeight is rejected.
            If y < g.Y - LeftOff Then
                ret = False
            ElseIf y < g.Y Then
                ret = True
            ElseIf y > AppState.WorkAreaHeight - LeftOff Then
                ret = True
            End If
        Else
            If y > AppState.WorkAreaHeight Then
                ret = False
            End If
        End If
        If BottomOff Then
            Dim ss As Date
            ' A bottom hit is kept only if _lastEdgeHitAt is no more than three seconds old.
            ss = DateAdd(DateInterval.Second, -3, Now)
            If Me._lastEdgeHitAt < ss Then
                ret = False
            End If
        End If
        ' Near the right end, at heights between TrayMenu.Top and WorkAreaHeight - 4, a hit counts only
        ' when x is within 1 px of WorkAreaWidth.
        If RightOff Then
            If y >= TrayMenu.Top Then
                If y <= AppState.WorkAreaHeight - LeftOff Then
                    If x >= AppState.WorkAreaWidth - 1 Then
                        If x <= AppState.WorkAreaWidth + 1 Then
                            GoTo A
                        End If
                    End If
                    ret = False
                End If
            End If
        End If
A:
        Return ret
    End Function


    Private Sub HandleMouseIdle(ByVal oS As Object, ByVal oEv As System.Windows.Forms.MouseEventArgs)
    End Sub

    Private Sub InitOffsets(ByVal oS As Object, ByVal oEv As System.Windows.Forms.MouseEventArgs)
        Static _offsetX As Integer = 0
        Static _offsetY As Integer = 0
    End Sub

    Private Sub HandleSecondTick(ByVal oS As Object, ByVal oEv As System.EventArgs)
        ' Static state persists between ticks. Within one minute, a tick whose second equals the
        ' last one or the last one plus 1 only updates _lastSecond and returns. For example, ticks
        ' at :10, :11 and :12 launch only at :10; the next launch comes after a skipped second or
        ' a change of minute.
        Static _lastMinute As Integer = Now.Minute
        Static _lastSecond As Integer = -1
        Static _isUpdating2 As Boolean = False
        If _lastMinute = Now.Minute Then
            If _lastSecond = Now.Second Or _lastSecond + 1 = Now.Second Then
                _lastSecond = Now.Second
                Exit Sub
            End If
        End If

        _lastMinute = Now.Minute
        _lastSecond = Now.Second

        ' A second guard on top of the one inside LaunchItem, which this method calls with empty
        ' arguments so the selected entries are used.
        If _isUpdating2 Then Exit Sub
        _isUpdating2 = True

        LaunchItem("", "")

        _isUpdating2 = False

    End Sub

    ''' <summary>
    ''' Starts the entry chosen by AppState.ClickCount (program) and AppState.DragStartX (file), or
    ''' exeArg and fileArg when fileArg is not empty. The two text boxes supply a leading and a
    ''' trailing argument. All paths after the guard end at Done, which releases it.
    ''' </summary>
    Public Sub LaunchItem(ByVal exeArg As String, ByVal fileArg As String)
        'exeArgでアプリ起動
        '  fileArg exeArgを実行
        Dim isAudio As Boolean
        Static _isLaunching As Boolean = False
        If _isLaunching Then Exit Sub
        _isLaunching = True
        Dim exePath As String

        Dim filePath As String
        Dim delaySeconds As Integer
        Dim lastCommand As String = Nothing

        ' Text boxes holding only spaces are emptied, so a blank box is treated as no argument.
        If AppState.TimerInstance.IsAllSpaces(Me.ThirdTextBox.Text) Then Me.ThirdTextBox.Text = ""
        If AppState.TimerInstance.IsAllSpaces(Me.FourthTextBox.Text) Then Me.FourthTextBox.Text = ""

        exePath = AppState.MenuItems(AppState.ClickCount).Title
        filePath = AppState.AlternateMenuItems(AppState.DragStartX).Title
        Dim originalExe As String = exePath
        ' A non-empty fileArg replaces both paths, even when exeArg is empty. originalExe keeps
        ' the menu entry's program for the Shell choice below.
        If fileArg <> "" Then
            filePath = fileArg
            exePath = exeArg
        End If

        ' An extension is taken only for a file that exists; a missing file leaves fileExt empty
        ' and skips the audio and script branches.
        Dim fileExt As String = ""
        If System.IO.File.Exists(filePath) Then
            fileExt = System.IO.Path.GetExtension(filePath)
        End If

        Dim firstArg, secondArg As String
        Dim firstEnabled, secondEnabled As Boolean
        firstArg = Me.ThirdTextBox.Text
        secondArg = Me.FourthTextBox.Text
        firstEnabled = AppState.MenuItems(0).IsEnabled
        secondEnabled = AppState.AlternateMenuItems(0).IsEnabled
        Dim firstIsEmpty As Boolean
        Dim secondIsEmpty As Boolean
        firstIsEmpty = AppState.TimerInstance.IsAllSpaces(firstArg)
        secondIsEmpty = AppState.TimerInstance.IsAllSpaces(secondArg)
        ' With no program, file or argument there is nothing to start, and control goes straight
        ' to Done.
        If exePath = "" And filePath = "" And firstArg = "" And secondArg = "" Then
        Else
            '文字列生成
            Dim exeName, fileName, clockArgs, baseName, playSeconds As String

            exeName = System.IO.Path.GetFileName(exePath)
            fileName = System.IO.Path.GetFileName(filePath)
            If exeName = "" Then exeName = " "
            If fileName = "" Then fileName = " "

            If exeName.ToLower = "dummy.exe" Then
                AppState.ShowInfoMessage(exeName & " は仮EXEとしてコピーしたので実行されません" & vbCrLf & _
                    "レコードのEXEを他のEXEに変更するか" & vbCrLf & _
                    "レコードを削除して使わなくするかして下さい")
                GoTo Done
            End If
            ' The placeholder-file check applies only when a program is set.
            If exePath <> "" Then
                If fileName.ToLower = "dummy.txt" Then
                    AppState.ShowInfoMessage(fileName & " は仮ファイルとしてコピーしたので実行されません" & vbCrLf & _
                        "レコードのファイルを他のファイルに変更するか" & vbCrLf & _
                        "レコードを削除して使わなくするかして下さい")
                    GoTo Done
                End If
            End If
            firstArg = Me.ThirdTextBox.Text
            secondArg = Me.FourthTextBox.Text

            clockArgs = " /表示時間=15/透明度=50/透過/円ぼかし/大きさ=70/フェードインアウト/時計標準"
            ' The shorthand, optionally preceded by a half-width or full-width space and
            ' optionally prefixed by "/専V", is expanded to the clock option string. That string
            ' begins with a space, which the length-10 block below strips again.
            If firstArg = "/15秒時計" Then firstArg = clockArgs
            If firstArg = " /15秒時計" Then firstArg = clockArgs
            If firstArg = "　/15秒時計" Then firstArg = clockArgs
            If secondArg = "/15秒時計" Then secondArg = clockArgs
            If secondArg = " /15秒時計" Then secondArg = clockArgs
            If secondArg = "　/15秒時計" Then secondArg = clockArgs
            If firstArg = "/専V/15秒時計" Then firstArg = clockArgs
            If firstArg = " /専V/15秒時計" Then firstArg = clockArgs
            If firstArg = "　/専V/15秒時計" Then firstArg = clockArgs
            If secondArg = "/専V/15秒時計" Then secondArg = clockArgs
            If secondArg = " /専V/15秒時計" Then secondArg = clockArgs
            If secondArg = "　/専V/15秒時計" Then secondArg = clockArgs

            Dim timedArg As String = ""
            '演奏開始秒数
            If Len(firstArg) >= 10 Then
                If Mid(firstArg, 1, 1) = " " Then
                    firstArg = Mid(firstArg, 2, Len(firstArg) - 1)
                End If
                If Mid(firstArg, 1, 1) = "　" Then
                    firstArg = Mid(firstArg, 2, Len(firstArg) - 1)
                End If
                If Mid(firstArg, 1, 5) = "/演奏開始" Then
                    If Mid(firstArg, Len(firstArg) - 4 + 1, 4) = "秒後終了" Then
                        baseName = exePath
                        If baseName <> "" Then baseName = System.IO.Path.GetFileNameWithoutExtension(baseName)
                        If Len(baseName) >= 4 Then
                            ' For a program whose base name starts with "短時音楽", the value is
                            ' rewritten in place as "/演奏秒30". For any other program it moves to
                            ' timedArg and is dropped from the command.
                            If Mid(baseName, 1, 4) = "短時音楽" Then
                                playSeconds = Mid(firstArg, 6, Len(firstArg) - 5 - 4)
                                firstArg = "/演奏秒" & playSeconds
                            Else
                                timedArg = firstArg
                                firstArg = ""
                            End If
                        Else
                            timedArg = firstArg
                            firstArg = ""
                        End If
                    End If
                Else
                    ' A long, non-timed first argument gets a separating space when a file or
                    ' second argument follows. Shorter first arguments are joined without one.
                    If filePath <> "" Then
                        firstArg = firstArg & " "
                    ElseIf secondArg <> "" Then
                        firstArg = firstArg & " "
                    End If
                End If
            End If

            ' The same handling applies to the second argument, without the trailing space. If
            ' both arguments are timed, this one overwrites timedArg.
            If Len(secondArg) >= 10 Then
                If Mid(secondArg, 1, 1) = " " Then
                    secondArg = Mid(secondArg, 2, Len(secondArg) - 1)
                End If
                If Mid(secondArg, 1, 1) = "　" Then
                    secondArg = Mid(secondArg, 2, Len(secondArg) - 1)
                End If
                If Mid(secondArg, 1, 5) = "/演奏開始" Then
                    If Mid(secondArg, Len(secondArg) - 4 + 1, 4) = "秒後終了" Then
                        Dim secondBase As String
                        secondBase = exePath
                        If secondBase <> "" Then secondBase = System.IO.Path.GetFileNameWithoutExtension(secondBase)
                        If Len(secondBase) >= 4 Then
                            If Mid(secondBase, 1, 4) = "短時音楽" Then
                                Dim secondSeconds As String
                                secondSeconds = Mid(secondArg, 6, Len(secondArg) - 5 - 4)
                                secondArg = "/演奏秒" & secondSeconds
                            Else
                                timedArg = secondArg
                                secondArg = ""
                            End If
                        Else
                            timedArg = secondArg
                            secondArg = ""
                        End If
                    End If
                End If
            End If

            ' The deadline is now plus the parsed seconds plus the entry's Weight. For example,
            ' "30" and Weight 5 give Now + 35 s; Val yields 0 for text that is not numeric. The
            ' program path is stored before the quoting below.
            If timedArg <> "" Then
                baseName = Mid(timedArg, 6, Len(timedArg) - 5 - 4)
                delaySeconds = AppState.MenuItems(AppState.ClickCount).Weight
                Me._hasDisplayTimer = True
                Me._displayUntil = DateAdd(DateInterval.Second, Val(baseName), Now)
                Me._displayUntil = DateAdd(DateInterval.Second, delaySeconds, Me._displayUntil)
                Me._timedFilePath = exePath
            End If
            '引数生成 空白つき
            If filePath <> "" Then
                filePath = """" & filePath & """"
            End If
            If exePath <> "" Then
                exePath = """" & exePath & """"
            End If

            Dim isWebTarget As Boolean
            isWebTarget = False
            Static _urlWarningShown As Boolean = False
            Dim checkText As String
            ' The extension is read from the menu entry, not from filePath, so an override through
            ' fileArg does not affect this check.
            checkText = AppState.AlternateMenuItems(AppState.DragStartX).Title
            checkText = System.IO.Path.GetExtension(checkText)
            If checkText.ToLower = ".url" Then
                isWebTarget = True
            End If
            If checkText.ToLower = ".mht" Then
                isWebTarget = True
            End If
            If checkText.ToLower = ".mhtml" Then
                isWebTarget = True
            End If
            If checkText.ToLower = ".html" Then
                isWebTarget = True
            End If
            If checkText.ToLower = ".htm" Then
                isWebTarget = True
            End If
            checkText = firstArg
            checkText = Mid(checkText, 1, 4)
            If checkText.ToLower = "http" Then isWebTarget = True
            If checkText.ToLower = " htt" Then isWebTarget = True
            checkText = secondArg
            checkText = Mid(checkText, 1, 4)
            If checkText.ToLower = "http" Then isWebTarget = True
            If checkText.ToLower = " htt" Then isWebTarget = True
            If isWebTarget Then
                ' The static flag limits the message to the first web target for this form
                ' instance.
                If _urlWarningShown = False Then
                    _urlWarningShown = True
                    AppState.ShowInfoMessage(_lastUrl)
                End If
            End If


            ' Advances RepeatLimit from 2 to 3 or from 7 to 8 and shows the matching step; other
            ' values are left alone.
            If AppState.IsChanged Then
                If AppState.RepeatLimit = 2 Then
                    AppState.RepeatLimit = 3
                    Me.ShowNavigationStep()
                ElseIf AppState.RepeatLimit = 7 Then
                    AppState.RepeatLimit = 8
                    Me.ShowNavigationStep()
                End If
            End If
            '前のプロセスを削除
            Me.StopPreviousProcess(0)

            isAudio = Me.IsAudioFile(fileExt)
            Try
                ' Without a program, an audio file with no arguments goes to RunOnlyExeName. If
                ' that program is missing, the failure is shown, there is a one-second pause, and
                ' StopPreviousProcess(1) runs. Script extensions also go to RunOnlyExeName.
                If exePath = "" Then
                    If firstArg = "" And secondArg = "" Then
                        If Me.IsAudioFile(fileExt) Then
                            If System.IO.File.Exists(AppState.RunOnlyExeName) Then
                                System.Diagnostics.Process.Start(AppState.RunOnlyExeName, filePath)
                            Else
                                Me.ShowPlayFailure()
                                System.Threading.Thread.Sleep(1000)
                                Me.StopPreviousProcess(1)
                            End If
                            GoTo Done
                        ElseIf fileExt = "" Then
                        Else
                            Select Case fileExt.ToLower
                                Case ".js", ".vbs", ".bat"
                                    System.Diagnostics.Process.Start(AppState.RunOnlyExeName, filePath)
                                    GoTo Done
                                Case Else
                            End Select
                        End If
                    End If
                    ' Only a quoted path that contains a space is unquoted; one without a space
                    ' stays in quotes.
                    If InStr(1, filePath, " ", CompareMethod.Text) >= 2 AndAlso Mid(filePath, 1, 1) = """" Then
                        filePath = Mid(filePath, 2, Len(filePath) - 2)
                    End If
                    Dim launchText As String
                    launchText = firstArg & filePath & secondArg
                    ' A second argument opens just the file through HostOpen, and the combined
                    ' text is kept only for the failure report. "/select," opens Explorer with the
                    ' file selected. Any other first argument is passed to the file as arguments.
                    ' With no arguments, launchText equals filePath.
                    If secondArg <> "" Then
                        lastCommand = launchText
                        HostOpen.Start(filePath)
                    ElseIf firstArg <> "" Then
                        If firstArg.ToLower = "/select," Then
                            System.Diagnostics.Process.Start("Explorer.exe", "/Select," & filePath)
                            GoTo Done
                        End If
                        lastCommand = launchText
                        System.Diagnostics.Process.Start(filePath, firstArg)
                    Else
                        lastCommand = launchText
                        HostOpen.Start(launchText)
                    End If
                Else
                    Dim argText As String
                    ' For program "C:\p\a.exe" and file "C:\d\b.txt" with no arguments, the
                    ' command line is the quoted program, a space and the quoted file.
                    argText = firstArg & filePath & secondArg
                    If argText <> "" Then
                        argText = " " & argText
                    End If
                    Dim commandLine As String
                    commandLine = exePath & argText
                    ' exePath is already quoted here, so this compares the quoted form with
                    ' TimerCommandLine.
                    If exePath = AppState.TimerCommandLine Then
                        lastCommand = commandLine
                        System.Diagnostics.Process.Start(commandLine)
                    Else
                        Try
                            lastCommand = commandLine
                            ' The unquoted menu program picks the window style: FileInfoExeName
                            ' opens normally, a pinned entry (IsHookInstalled) starts minimized,
                            ' and anything else opens normally.
                            If originalExe = AppState.FileInfoExeName Then
                                Shell(commandLine, AppWinStyle.NormalFocus, False, -1)
                            ElseIf AppState.IsHookInstalled Then
                                Shell(commandLine, AppWinStyle.MinimizedFocus, False, -1)
                            Else
                                Shell(commandLine, AppWinStyle.NormalFocus, False, -1)
                            End If
                        Catch ex As Exception
                            ' If Shell throws, Process.Start is tried with the program and
                            ' arguments separately; only a second failure opens the failure form.
                            Try
                                System.Diagnostics.Process.Start(exePath, argText)
                            Catch ex2 As Exception
                                Me.ShowFailureDetails(exePath, filePath, firstArg, secondArg, lastCommand)
                            End Try
                        End Try
                    End If
                End If
            Catch ex As Exception
                Me.ShowFailureDetails(exePath, filePath, firstArg, secondArg, lastCommand)
            End Try

        End If
Done:
        _isLaunching = False
    End Sub
    ''' <summary>
    ''' Each call creates and shows its own modeless FailureForm.
    ''' </summary>
    Private Sub ShowDetails(ByVal source As Object, ByVal detail As Object)
        Dim failure As New FailureForm

        failure.ShowEntry(source, detail)
        failure.Show()

    End Sub
    Private Sub ShowFailureDetails(ByVal exePath As Object, ByVal filePath As Object, ByVal firstArg As Object, ByVal secondArg As Object, ByVal commandLine As Object)
        Dim failure As New FailureForm

        failure.ShowError(exePath, filePath, firstArg, secondArg, commandLine)
        failure.Show()

    End Sub
    ''' <summary>
    ''' CheckBox6 and CheckBox5 are kept opposite. Changing the other box raises its handler, which
    ''' sets the same flag value; its write back to this box changes nothing, so no further event
    ''' fires and the exchange stops. Label32 shows "_" when pinned and "□" when not.
    ''' </summary>
    Private Sub OnPinChecked(ByVal oS As Object, ByVal oEv As EventArgs) Handles CheckBox6.CheckedChanged
        AppState.IsHookInstalled = CheckBox6.Checked
        If AppState.IsHookInstalled Then
            CheckBox5.Checked = False
            Label32.Text = "_"
        Else
            CheckBox5.Checked = True
            Label32.Text = "□"
        End If
        ' The pin state is stored only here, on the selected row. A change made from CheckBox5
        ' reaches this line only when it flips CheckBox6.
        AppState.SelectedEntries(AppState.SelectedRow).IsPinned = AppState.IsHookInstalled
        DisplayPanel.Refresh()
        If AppState.IsChanged Then
            ' Whichever handler sees 14 first advances the step to 15, so the paired handler that
            ' runs next does nothing.
            If AppState.RepeatLimit = 14 Then
                AppState.RepeatLimit = 15
                Me.ShowNavigationStep()
            End If
        End If

        Label32.Refresh()
    End Sub
    Private Sub OnPinUnchecked(ByVal oS As Object, ByVal oEv As EventArgs) Handles CheckBox5.CheckedChanged
        ' CheckBox5 holds the inverse of the pin flag.
        AppState.IsHookInstalled = Not CheckBox5.Checked
        If AppState.IsHookInstalled = False Then
            CheckBox6.Checked = False
            Label32.Text = "□"
        Else
            CheckBox6.Checked = True
            Label32.Text = "_"
        End If
        If AppState.IsChanged Then
            If AppState.RepeatLimit = 14 Then
                AppState.RepeatLimit = 15
                Me.ShowNavigationStep()
            End If
        End If
        Label32.Refresh()
    End Sub

End Class

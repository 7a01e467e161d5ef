' Launches the current schedule rule's target, runs a one-off display refresh, watches for long
' pauses on a background thread, and keeps the form's size and scale consistent. OnResizeStart
' records the client size and bounds. OnResizeEnd snaps the window to HiddenFormInstance's client
' aspect ratio, sets ScaleFactor, and sets _skipNextResize so that HandleFormResize drops one
' event. HandleFormResize filters out many busy states and then runs ApplyScale and ApplyLayout
' only when the client size really changed. AdjustWindowSize finds the largest window that fits
' the work area and stores its client size in _maxClientWidth and _maxClientHeight, which
' ApplyScale uses to cap ScaleFactor.
Partial Public Class MainForm2
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The target is the Name of ScheduleRules at AppState.SnapX. It goes into s2 when UsesLink is
    ''' set and into s3 otherwise, and ss holds it in both cases.
    ''' </summary>
    Private Sub OpenLink(ByVal sender As Object, ByVal e As EventArgs) Handles LaunchButton.Click
        Dim s0, s1, s2, s3 As String
        Dim ss As String
        If AppState.ScheduleRules(AppState.SnapX).UsesLink Then
            s2 = AppState.ScheduleRules(AppState.SnapX).Name : ss = s2
        Else
            s3 = AppState.ScheduleRules(AppState.SnapX).Name : ss = s3
        End If
        Dim boHttp As Boolean = False
        Dim sWork As String
        ' A static local keeps its value across clicks, so the info message about _lastUrl is
        ' shown at most once, however many links are opened later.
        Static _urlOpened As Boolean = False
        sWork = ss
        ' Lower-casing makes the suffix test case-insensitive, so ".URL" also counts as a link.
        If sWork.ToLower.EndsWith(".url") Then boHttp = True 'urlファイルかどうか
        sWork = s2
        ' Only the first four characters are compared, so "http" matches both http and https
        ' addresses, and " htt" allows for one leading space.
        sWork = Mid(sWork, 1, 4) 'Http部分だけ取る
        If sWork.ToLower = "http" Then boHttp = True
        If sWork.ToLower = " htt" Then boHttp = True
        sWork = s3
        sWork = Mid(sWork, 1, 4) 'Http部分だけ取る
        If sWork.ToLower = "http" Then boHttp = True
        If sWork.ToLower = " htt" Then boHttp = True
        If boHttp Then
            If _urlOpened = False Then
                _urlOpened = True
                AppState.ShowInfoMessage(_lastUrl)
            End If
        End If

        Try
            ' Process.Start hands the string to the shell, so a file path, a .url file and a web
            ' address each open with their associated program.
            Process.Start(ss)
        Catch ex As Exception
            ' TopMost is cleared first so that a topmost form does not stay above the failure
            ' details.
            TopMost = False
            ShowFailureDetails(s0, s1, s2, s3, ss)
        End Try
    End Sub

    ''' <summary>
    ''' Bound to RefreshButton's Click, and does all its work through RefreshDisplayedCodes.
    ''' </summary>
    Private Sub HandleTimerTick(ByVal sender As Object, ByVal e As EventArgs) Handles RefreshButton.Click
        RefreshDisplayedCodes()
    End Sub

    Private Sub RefreshDisplayedCodes()
        Dim iOld0, iOld1, iOld2, iOld4 As Integer : Dim sOld0, sOld1 As String : Dim iAltIndex As Integer
        Dim sS0, sS1 As String
        Dim sCode0, sCode1 As String
        ' These statics debounce calls. A call in the same minute whose second equals the last
        ' second, or is one more, is skipped. Example: last run at 10:00:05, so a call at 10:00:06
        ' is skipped and the stored second becomes 6. A call at 10:00:07 is skipped again. A call
        ' at 10:01:00 runs because the minute changed.
        Static _lastMinute2 As Integer = Now.Minute
        Static _lastSecond2 As Integer = -1
        If _lastMinute2 = Now.Minute Then
            If _lastSecond2 = Now.Second Or _lastSecond2 + 1 = Now.Second Then
                _lastSecond2 = Now.Second
                Exit Sub '既に1秒の範囲で処理されてある場合は、何もしないで終了
            End If
        End If
        _lastMinute2 = Now.Minute
        _lastSecond2 = Now.Second

        ' These three AppState values and the two text boxes are saved here and put back at the
        ' end. The entry's values are therefore visible only while LaunchItem runs.
        iOld0 = AppState.ClickCount : iOld1 = AppState.DragStartX : iOld2 = AppState.SnapX
        sOld0 = ThirdTextBox.Text : sOld1 = FourthTextBox.Text
        iAltIndex = AppState.SelectedRow '保存時点のALTインデックス

        ' Width, Height and PositionX of the selected entry replace ClickCount, DragStartX and
        ' SnapX. PositionY overrides SnapX unless it equals 1.
        With AppState.SelectedEntries(iAltIndex)
            AppState.ClickCount = .Width : AppState.DragStartX = .Height : AppState.SnapX = .PositionX '年月日表示順番号
            iOld4 = .PositionY
            If iOld4 = 1 Then
            Else
                AppState.SnapX = iOld4
            End If
        End With
        sS0 = AppState.SelectedEntries(AppState.SelectedRow).IconFilePath : sS1 = AppState.SelectedEntries(AppState.SelectedRow).Category

        ' Both flags are True only while the text boxes are written by code, and the same bracket
        ' is used again when the old texts are restored.
        _isSettingEditorText = True : _isSettingAltText = True
        ThirdTextBox.Text = sS0 : FourthTextBox.Text = sS1 : _isSettingEditorText = False : _isSettingAltText = False
        ' SecondTextBox and FirstTextBox take names from ScheduleRules at ReadyCount and
        ' ReadCount. Unlike the other fields, they are not restored afterwards.
        sCode0 = AppState.ScheduleRules(AppState.ReadyCount).Name : sCode1 = AppState.ScheduleRules(AppState.ReadCount).Name
        SecondTextBox.Text = sCode0 : FirstTextBox.Text = sCode1
        LaunchItem("", "")

        AppState.ClickCount = iOld0 : AppState.DragStartX = iOld1 : AppState.SnapX = iOld2
        _isSettingEditorText = True : _isSettingAltText = True
        ThirdTextBox.Text = sOld0 : FourthTextBox.Text = sOld1
        _isSettingEditorText = False : _isSettingAltText = False
    End Sub

    ''' <summary>
    ''' Runs on the BackgroundWorker's thread, so every Sleep here blocks that thread and not the UI
    ''' thread.
    ''' </summary>
    Private Sub MonitorLoop(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles Worker.DoWork
        Static _elapsedSeconds As Long = 0
        Dim dt As Date, lSa1 As Long
        Dim i5funcExternalSeconds As Integer
        i5funcExternalSeconds = 40
        If AppState.DefaultFlagObject = True Then Exit Sub

        ' This loop ends only when AutoSaveEnabled is False and IsExiting is True. Until then it
        ' wakes every five seconds.
        Do
            If AppState.AutoSaveEnabled Then
                System.Threading.Thread.Sleep(5000)
            Else
                If IsExiting Then Exit Do
                System.Threading.Thread.Sleep(5000)
            End If
        Loop

        Do
            System.Threading.Thread.Sleep(5000)
            ' Static locals inside the loop are initialised once, so _lastCheckTime2 starts at the
            ' first pass and is then moved forward at the end of each pass.
            Static _tickCounter2 As Integer = 0
            Static _lastCheckTime2 As Date = Now
            dt = Now
            lSa1 = DateDiff(DateInterval.Second, _lastCheckTime2, dt)

            ' The limit is 7 + 40 = 47 seconds. Example: checks at 10:00:00 and 10:01:10 are 70
            ' seconds apart, which is over the limit, so the warning state is reset below.
            If lSa1 <= 7 + i5funcExternalSeconds Then '5秒間隔で行っているので7秒ディレイを取る
                If _elapsedSeconds <= 6 + i5funcExternalSeconds Then
                    _elapsedSeconds = lSa1
                End If
            Else
                _elapsedSeconds = lSa1
                ' After a long gap the warning state restarts from the resume time, and
                ' StartedAt is one minute later. Example: resume at 10:00:00 gives StartedAt
                ' 10:01:00. The next schedule tick works the times out again from it.
                AppState.IsWarningSent = True : AppState.WarningStartTime = dt : AppState.LastActivityTime = dt
                AppState.StartedAt = DateAdd(DateInterval.Minute, 1, AppState.LastActivityTime)
                AppState.IsMaximized = True : NeedsRefresh = True
                _lastStampSecond = Now.Second
            End If
            ' Whichever branch ran, _elapsedSeconds ends as the real gap, and the reference time
            ' moves to this pass.
            _elapsedSeconds = DateDiff(DateInterval.Second, _lastCheckTime2, dt) : _lastCheckTime2 = dt
        Loop
    End Sub

    Public Sub DoNothing()
    End Sub

    Private Sub HandleFormResize(ByVal sender As Object, ByVal e As EventArgs)
        If WindowState = FormWindowState.Minimized Then Exit Sub

        Dim fA, fB, fC, fD As Single : Dim iA, iB As Integer
        Dim f0 As Single
        If Width = 980 Then f0 = 0 + ScaleFactor
        Dim i0 As Integer
        If Left >= 400 Then i0 = 0
        Dim iHide As Integer
        If AutoHide Then iHide = 0

        If AppState.AutoSaveEnabled Then Exit Sub
        If AppState.IsSearching Then Exit Sub
        ' FinishResize runs after the AutoSave and search checks but before every other guard, so
        ' it still runs when the rest of the handler is skipped.
        FinishResize()
        If _isLayoutSuspended Then Exit Sub
        If _isRescaling Then Exit Sub
        If _hideOnMinimize Then Exit Sub
        If IsScaling Then Exit Sub
        If _isCentering2 Then Exit Sub
        If _isFormSetup Then Exit Sub
        If _isFullyLoaded Then Exit Sub
        If Hidden Then Exit Sub
        If HiddenForLaunch Then Exit Sub
        If IsScaling Then Exit Sub

        Dim i1 As Integer
        If _isShowing Then i1 = 0
        ' OnResizeEnd sets this flag after it resizes the form itself. One event is dropped here
        ' and the flag is cleared.
        If _skipNextResize Then _skipNextResize = False : Exit Sub

        Dim i3 As Integer
        If CheckBox2.Checked Then i3 = 0
        If CheckBox2.Checked Or CheckBox3.Checked Or CheckBox4.Checked Then Exit Sub
        Dim i2 As Integer
        If WindowState = FormWindowState.Minimized Then
            If _allowMinimizedLayout = False Then i2 = 0 : Exit Sub
        Else
            i2 = 0
        End If
        If _busy2 Then CenterOnScreen2()
        Hidden = True

        fA = Width : fB = Height
        ' Re-entrancy guard. Every exit after it is set resets it, including the label path that
        ' ends the method.
        Static _isInLayout As Boolean = False
        Static _wasMaximized As Boolean = True
        If _isInLayout Then Exit Sub
        _isInLayout = True

        ' WindowState values are Normal 0, Minimized 1 and Maximized 2. On a change to Minimized
        ' the saved client size is stored in _normalWidth and _normalHeight. On a change back to
        ' Normal it is restored from them.
        Static _lastWindowState As Integer = CInt(WindowState)
        Dim i As Integer = WindowState
        Static _normalWidth As Integer = 0
        Static _normalHeight As Integer = 0
        If _lastWindowState <> i Then
            _lastWindowState = i
            If i = 0 Then
                SavedClientWidth = _normalWidth : SavedClientHeight = _normalHeight
            ElseIf i = 1 Then
                _normalWidth = SavedClientWidth : _normalHeight = SavedClientHeight
            End If
        End If

        ' When hiding to the tray is set, the form is hidden and no layout is done.
        If _hideToTrayOnClose Then
            _isInLayout = False
            Hide() : Exit Sub
        End If
        ' Unless AutoSaveEnabled is set, a minimized form is shown if IsSilent is set and hidden
        ' otherwise. A non-minimized form is re-enabled and shown.
        If AppState.AutoSaveEnabled = False Then
            If WindowState = FormWindowState.Minimized Then
                If AppState.IsSilent Then
                    Show()
                Else
                    Hide() : _isInLayout = False : Exit Sub
                End If
            Else
                If AppState.IsSilent Then
                End If
                Enabled = True : Show()
            End If
        End If

        With Location
            iA = .X : iB = .Y
        End With

        With Size
            fC = .Width : fD = .Height
        End With

        ' A size equal to _lastWidth and _lastHeight needs no work.
        If Width = _lastWidth And Height = _lastHeight Then _isInLayout = False : Exit Sub

        If _isSizeLocked Then _isInLayout = False : Exit Sub

        ' CheckBox2, CheckBox3, FifthCheckBox2 and _isShowing lead to layout only, while CheckBox4
        ' leads to ApplyScale followed by layout.
        If CheckBox2.Checked Then GoTo 追加処理11001

        If CheckBox3.Checked Then GoTo 追加処理11001

        If FifthCheckBox2.Checked Then GoTo 追加処理11001
        If CheckBox4.Checked Then GoTo 追加処理11000
        If _isShowing Then System.Threading.Thread.Sleep(50) : GoTo 追加処理11001
        Dim boDo As Boolean = False

        If ClientSize.Width = 0 Or ClientSize.Height = 0 Then _isInLayout = False : Exit Sub 'クライアントサイズが0はおかしい
        ' When the client size equals the last recorded one, the ratio test is skipped and boDo
        ' stays False.
        If _lastClientWidth = ClientSize.Width And _lastClientHeight = ClientSize.Height Then

        Else '変化していない場合は計算しない
            ' These are ratios of old to new client size, and a change within 1% counts as
            ' none. dwPaint is one pixel relative to HiddenFormInstance's width, e.g. 1.002 for
            ' width 500. Example: client width 1000 to 900 gives 1.111, and 900 to 1000 gives
            ' 0.9, whose inverse is 1.111; both set boDo. Height is checked only when width
            ' counts as unchanged.
            Dim dw, dwPaint, dw2, dhPaint As Single : Dim dw0 As Single
            dw = _lastClientWidth / ClientSize.Width
            dhPaint = _lastClientHeight / ClientSize.Height
            dwPaint = (AppState.HiddenFormInstance.Width + 1) / AppState.HiddenFormInstance.Width
            dw0 = dw : dw2 = dhPaint
            '間隔に余裕をもたせる
            If 1.01 >= dw And dw >= 0.99 Then dw0 = 1
            If 1.01 >= dhPaint And dhPaint >= 0.99 Then dw2 = 1
            If dw0 = 1 Then
                If dw2 = 1 Then
                Else
                    If dhPaint > dwPaint Then
                        boDo = True
                    ElseIf 1 / dhPaint > dwPaint Then
                        boDo = True
                    End If
                End If
            Else
                If dw > dwPaint Then
                    boDo = True
                ElseIf 1 / dw > dwPaint Then
                    boDo = True
                End If
            End If
        End If

        ' A real size change rescales and lays out, then repaints. DoEvents processes pending
        ' messages before returning, so the labels below are not reached.
        If boDo Then
            ApplyScale() : ApplyLayout() : _isInLayout = False : Enabled = True : Refresh()
            System.Windows.Forms.Application.DoEvents()
            Dim il0 As Integer
            il0 = 0
            Exit Sub
        End If
        Dim fAdd, fBdd As Single
        ' fA and fB were read before Show or Hide ran. If neither has moved since, or
        ' _isApplyingSize is set, scaling and layout are skipped.
        fAdd = fA - Width : fBdd = fB - Height
        If _isApplyingSize Then GoTo 追加処理11002
        If fAdd = 0 And fBdd = 0 Then GoTo 追加処理11002

追加処理11000:
        ApplyScale()

追加処理11001:
        ApplyLayout()

追加処理11002:
        _isInLayout = False
    End Sub

    ''' <summary>
    ''' Records the client size that ApplyScale later compares with to decide which axis changed
    ''' more, plus the location and size that OnResizeEnd uses to tell a move from a resize.
    ''' </summary>
    Private Sub OnResizeStart(ByVal sender As Object, ByVal e As EventArgs)
        If AppState.AutoSaveEnabled Then Exit Sub
        If AppState.IsSearching Then Exit Sub
        If _isSizeLocked Then Exit Sub
        Dim i As Integer
        If AutoHide Then i = 0
        Hidden = True

        SavedClientWidth = Me.ClientSize.Width
        SavedClientHeight = Me.ClientSize.Height

        _savedLocation2 = Location : _maximizedSize = Size : _hasSavedBounds = True
    End Sub

    Private Sub OnResizeEnd(ByVal sender As Object, ByVal e As EventArgs)
        If AppState.AutoSaveEnabled Then Exit Sub

        _lastResizeTime = Now

        Dim i As Integer
        If AutoHide Then i = 0

        ' The same size at a new location means the form was only moved, so the saved bounds are
        ' dropped and nothing is rescaled.
        If _hasSavedBounds Then 'Size変化しているか
            If _maximizedSize = Size Then
                If _savedLocation2 <> Location Then 'Locationのみ変化
                    _hasSavedBounds = False : Exit Sub
                End If
            End If
        End If

        Hidden = True
        Dim w, h As Single

        ' w and h are how far each axis moved from the size recorded at resize start.
        w = Math.Abs(Width - _maximizedSize.Width) : h = Math.Abs(Height - _maximizedSize.Height)

        Dim i0, i1, i2, i3 As Integer
        With AppState.HiddenFormInstance.ClientSize : i0 = .Width : i1 = .Height
        End With

        _borderWidth = AppState.HiddenFormInstance.Width - i0 : _borderHeight = AppState.HiddenFormInstance.Height - i1
        ' The axis that changed more drives the new size, and the other follows
        ' HiddenFormInstance's client aspect ratio plus the border. Example: client 800x400, border
        ' 16x39 and a new Width of 1016 give height 1000 / 800 * 400 + 39 = 539.
        If w >= h Then
            i2 = Me.Width : i3 = (i2 - _borderWidth) / i0 * i1 + _borderHeight
            ScaleFactor = (i2 - _borderWidth) / _baseWidth
        Else
            ' When height drives, width is derived and height is then recomputed from the rounded
            ' width, so both agree. Example: Height 539, border 16x39 and client 800x400 give
            ' width 500 / 400 * 800 + 16 = 1016, then height 539 again.
            i3 = Me.Height : i2 = (i3 - _borderHeight) / i1 * i0 + _borderWidth : i3 = (i2 - _borderWidth) / i0 * i1 + _borderHeight
            ScaleFactor = (i2 - _borderWidth) / _baseWidth
        End If

        Dim Dw0 As Integer : Dw0 = i2
        ' At or below the minimum width, a _scaleState.Value2 of at least 100 that is wider than
        ' i2 replaces the width, and the height and ScaleFactor follow it. The result becomes the
        ' new MinimumSize.
        If Dw0 <= MinimumSize.Width Then
            If _scaleState.Value2 >= 100 AndAlso i2 < _scaleState.Value2 Then
                i2 = CInt(_scaleState.Value2) : i3 = (i2 - _borderWidth) / i0 * i1 + _borderHeight : ScaleFactor = (i2 - _borderWidth) / _baseWidth
            End If
            MinimumSize = New Size(i2, i3)
        End If
        Me.Size = New Size(i2, i3)

        ApplyScaledLayout()

        ' The snapped size is set before ApplyScaledLayout and again after it, so layout code
        ' cannot leave the form at a different size.
        Size = New Size(i2, i3)
        Hidden = False
        DisplayBox1.Refresh()
        DisplayBox2.Refresh()
        DisplayBox4.Refresh()
        DisplayBox3.Refresh()
        ' The Size assignments above can raise a resize event, and the next HandleFormResize call
        ' consumes this flag instead of laying out again.
        _skipNextResize = True '1回飛ばしてしまうこと対応
    End Sub

    ''' <summary>
    ''' Measures a glyph at 80 points in the default font face, and sets _fontScale to the fixed
    ''' width divided by the measured height. BaseFont is the default size times that ratio.
    ''' Example: a measured height of 120 gives a ratio of about 1, so BaseFont has the default
    ''' size.
    ''' </summary>
    Public Sub CreateScaledFont()
        Dim sf As SizeF

        Dim btGR As New Bitmap(96, 96)
        Dim grGR As System.Drawing.Graphics
        grGR = Graphics.FromImage(btGR) '文字列を描画するためのGraphicsオブジェクトの作成

        Dim cF2_Default As New Font(System.Windows.Forms.Control.DefaultFont.Name, 80.0!)
        sf = grGR.MeasureString("■", cF2_Default)
        ' The font, graphics and bitmap are only needed for the measurement and are released at
        ' once.
        cF2_Default.Dispose() : grGR.Dispose() : btGR.Dispose()
        Dim ls0 As Single = 156.3542!
        Dim dwi As Single = 119.999985! '最大サイズを算出する元になる
        Dim dhi_shita As Single
        dhi_shita = sf.Height
        _fontScale = dwi / dhi_shita '中立を100%として倍率を求める
        Dim dFont As Single = Control.DefaultFont.Size * _fontScale

        BaseFont = New Font(Control.DefaultFont.Name, dFont)
    End Sub

    Private Sub AdjustWindowSize()
        Dim dwi As Integer
        Dim dhi_shita As Integer
        Dim dwi2, dhi2 As Integer

        ' While _isRescaling is True, HandleFormResize returns at once, so the many size changes
        ' below do not trigger scaling or layout.
        _isRescaling = True
        With ClientSize : End With
        BaseClientWidth = _baseWidth : BaseClientHeight = _designHeight
        If _hasShownOnce Then
        Else
            ' Only before the first show: the form is minimized, disabled and made nearly
            ' transparent, then restored to Normal after pauses of about 1.5 seconds with DoEvents
            ' in between.
            WindowState = FormWindowState.Minimized : Enabled = False : _isCentering = True : Opacity = 0.01 : _isCentering = False
            System.Threading.Thread.Sleep(500) : System.Windows.Forms.Application.DoEvents() : System.Threading.Thread.Sleep(500)
            WindowState = FormWindowState.Normal
            System.Threading.Thread.Sleep(500)
        End If

        With ClientSize
            dwi2 = AppState.WorkAreaWidth : dhi2 = AppState.WorkAreaHeight
            ' The maximum is the work area, or the whole screen when _useAlternateSize is set.
            If _useAlternateSize Then dwi2 = AppState.ScreenWidth : dhi2 = AppState.ScreenHeight
            MaximumSize = New Size(dwi2, dhi2) : BaseClientWidth = _baseWidth : BaseClientHeight = _designHeight : ScaleFactor = 1
            ClientSize = New Point(BaseClientWidth, BaseClientHeight)
            ScaleFactor = 0.5
            'MinimumSize=がないと開発時の配置に都合で小さくなったままになる
            MinimumSize = New Size(490, 300)
            ScaleFactor = 1
            MinimumSize = New Point(BaseClientWidth * 0.7 + AppState.RetryCount, BaseClientHeight * 0.7 + AppState.DelayMs)
        End With
        With AppState.HiddenFormInstance.ClientSize
            Dim dw, dh As Integer : dw = .Width : dh = .Height
            Dim dws, dhs As Integer
            ' The minimum width is 1.4 times HiddenFormInstance's client width, and the height
            ' follows its aspect ratio plus the border. Example: client 800x400 and border 16x39
            ' give 1120 by 1104 / 800 * 400 + 39 = 591.
            dws = dw * 2 * 0.7 : dhs = (dws - _borderWidth) / dw * dh + _borderHeight
            MinimumSize = New Size(dws, dhs)
        End With
        ScaleFactor = 1

        ClientSize = New Size(CInt(_baseWidth * ScaleFactor), CInt(_designHeight * ScaleFactor))

        Dim il0, il1 As Integer
        il0 = Width : il1 = Height
        ' Fills the work-area width at the window's aspect ratio, and falls back to the full
        ' height if that is too tall. Example: 980x620 in 1920x1040 gives height 1215, which is
        ' too tall, so the size is 1644x1040.
        dwi = CInt((il0 / il0) * dwi2)
        dhi_shita = CInt(il1 / il0 * dwi2)
        If dhi_shita > dhi2 Then
            dwi = CInt(il0 / il1 * dhi2)
            dhi_shita = CInt(il1 / il1 * dhi2)
        End If
        Size = New Point(dwi, dhi_shita)

        Width = Width + 1 : Width = Width - 1

        With ClientSize
            il0 = .Width : il1 = .Height
        End With
        Dim dakw As Integer = dwi2

        ' il0 / il0 is 1, so dw3 is the client width plus the work-area width, and dh3 follows the
        ' design aspect ratio.
        Dim dw3 As Integer = CInt(((il0 / il0) * (il0 + dakw)))
        Dim dh3 As Integer = CInt(il1 / il0 * (il0 + dakw))
        dh3 = CInt(dw3 / _baseWidth * _designHeight)

        Dim ls0, ls1 As Integer
        ls0 = dw3 + AppState.RetryCount : ls1 = dh3 + AppState.DelayMs
        Dim ix, iy, l2, l3 As Integer

        ix = ls0 : iy = ls1

        l2 = dw3 : l3 = dh3
        Dim iStep2 As Integer = -100
        ' Coarse search in steps of 5 pixels. The window size is the client size plus RetryCount
        ' and DelayMs. The first step that exceeds the work area records the previous step in
        ' iStep2, and setting i to 10000 ends the loop.
        For i As Integer = -40 To dwi2 + 10 Step 5
            dw3 = CInt(((il0 / il0) * (il0 + i)))
            dh3 = CInt(il1 / il0 * (il0 + i))
            dh3 = CInt(dw3 / _baseWidth * _designHeight)
            ClientSize = New Size(dw3, dh3)
            ls0 = Width : ls1 = Height
            ls0 = dw3 + AppState.RetryCount : ls1 = dh3 + AppState.DelayMs

            If ls0 > dwi2 Or ls1 > dhi2 Then
                iStep2 = i - 5 : i = 10000
            End If
        Next
        ' Fine search one pixel at a time from iStep2, keeping the last size that fits in ix, iy,
        ' l2 and l3. If no coarse step overflowed, iStep2 is still -100 and the offsets tried are
        ' -100 to -94.
        For i As Integer = iStep2 To iStep2 + 6
            dw3 = CInt(((il0 / il0) * (il0 + i)))
            dh3 = CInt(il1 / il0 * (il0 + i))
            dh3 = CInt(dw3 / _baseWidth * _designHeight)
            ClientSize = New Size(dw3, dh3)
            ls0 = Width : ls1 = Height
            ls0 = dw3 + AppState.RetryCount : ls1 = dh3 + AppState.DelayMs

            If ls0 > dwi2 Or ls1 > dhi2 Then
                i = 10000
            Else
                ix = ls0 : iy = ls1 : l2 = dw3 : l3 = dh3
            End If
        Next
        ' A work area narrower than it is tall uses its full width, and the height follows the
        ' design aspect ratio plus DelayMs. Example: width 1080, RetryCount 16, DelayMs 39 and a
        ' design size of 964x569 give 1064 / 964 * 569 + 39 = 667.
        If dwi2 < dhi2 Then
            Dim li8 As Integer = dwi2
            Dim li9 As Integer = (li8 - AppState.RetryCount) / _baseWidth * _designHeight + AppState.DelayMs
            ix = li8 : iy = li9
        End If

        '最大化中の最大値を取得する必要あり
        Dim s0 As String
        s0 = " cy / cx * wx         " & il0 & "," & il1 & vbCrLf & "(yy) / (xx + a) * xx  " & dw3 & "," & dh3 & vbCrLf & " Me.Width             " & ix & "," & iy & vbCrLf & " c0x c0y              " & l2 & "," & l3
        Me.MaximumSize = New Size(ix, iy)
        ClientSize = New Size(CInt(_baseWidth * ScaleFactor), CInt(_designHeight * ScaleFactor))

        ' ApplyScale caps the client size and ScaleFactor at these values.
        _maxClientWidth = l2 : _maxClientHeight = l3

        With MinimumSize
            MinimumSize = New Point(.Width - 2, .Height - 2)
        End With
        Enabled = True
        '最大化制限ここまで
        Dim ils0 As Integer
        ' Centres the form in the work area. Example: a width of 1920, a form 1000 wide and a left
        ' edge of 0 give x = 460.
        ils0 = (dwi2 - Width) / 2 + AppState.WorkAreaLeft
        Dim ils1 As Integer
        ils1 = (dhi2 - Height) / 2 + AppState.WorkAreaTop
        Location = New Point(ils0, ils1)

        ApplyLayout() : _isRescaling = False : _isCentering = True : Opacity = 0.01 : Opacity = 1 : _isCentering = False
    End Sub

    ''' <summary>
    ''' Chooses ScaleFactor from the client size relative to the base client size, and returns early
    ''' when minimized (unless AutoSaveEnabled is set) or when already scaling.
    ''' </summary>
    Private Sub ApplyScale()
        If AppState.AutoSaveEnabled Then
        Else
            If WindowState = FormWindowState.Minimized Then Exit Sub
        End If
        If IsScaling Then Exit Sub

        IsScaling = True

        Dim ts0 As Integer = ClientSize.Width
        Dim ts1 As Integer = ClientSize.Height

        ' If either dimension is too large, both are replaced by the stored maximum client size.
        ' Non-positive values fall back to the base size.
        If ts0 > _maxClientWidth Or ts1 > _maxClientHeight Then
            '最大化コントロールの最大値内部にClientSizeが収まるようにする
            ts0 = _maxClientWidth : ts1 = _maxClientHeight
        End If
        If ts0 <= 0 Or ts1 <= 0 Then ts0 = BaseClientWidth : ts1 = BaseClientHeight
        Dim fwChange, fhChange As Single
        Dim idw, idh As Integer
        fwChange = ts0 / BaseClientWidth
        fhChange = ts1 / BaseClientHeight

        ' The axis that moved more since SavedClientWidth and SavedClientHeight decides the
        ' factor. Example: base 964x569, saved 964x569 and client 1446x700 give 482 against 131,
        ' so the factor is 1446 / 964 = 1.5.
        idw = Math.Abs(ClientSize.Width - SavedClientWidth) : idh = Math.Abs(ClientSize.Height - SavedClientHeight)
        If idw >= idh Then
            ScaleFactor = fwChange
        Else
            ScaleFactor = fhChange
        End If

        ' The factor is then lowered until the base size times the factor fits in the maximum.
        ' With a maximum height of 800, 569 * 1.5 is too tall, so the factor becomes 800 / 569,
        ' about 1.406.
        If BaseClientWidth * ScaleFactor > _maxClientWidth Then ScaleFactor = _maxClientWidth / BaseClientWidth
        If BaseClientHeight * ScaleFactor > _maxClientHeight Then ScaleFactor = _maxClientHeight / BaseClientHeight

        ' During an explicit size request, the factor comes from _currentWidth minus the frame
        ' width, that is, Width minus ClientSize.Width.
        If _isApplyingSize Then
            Dim i0, i1 As Integer : i0 = Width : i1 = ClientSize.Width
            fwChange = (_currentWidth - (i0 - i1)) / BaseClientWidth : fhChange = _currentHeight / BaseClientHeight
            ScaleFactor = fwChange
        End If
        Dim dwClient As Integer = CInt(BaseClientWidth * ScaleFactor)
        Dim dhClient As Integer = CInt(BaseClientHeight * ScaleFactor)

        IsScaling = False
    End Sub

    Private Sub ResetBaseSize()
        ' These are the same 964x569 base numbers that RestoreDefaultSize uses.
        BaseClientWidth = 964 : BaseClientHeight = 569 : ScaleFactor = 1
    End Sub

    Private Sub RestoreDefaultSize()
        ClientSize = New Size(CInt(964 * ScaleFactor), CInt(569 * ScaleFactor))
        ' A pending explicit size replaces the default size. The flag is cleared after a 200 ms
        ' pause, so that ApplyScale stops using the _currentWidth override.
        If _isApplyingSize Then
            Size = New Size(_currentWidth, _currentHeight)
            System.Threading.Thread.Sleep(200)
            _isApplyingSize = False
        End If
        Panel.AutoScroll = False
    End Sub

End Class

' Shows pictures from a folder as a see-through overlay across the primary screen's working area,
' and swaps them on a countdown. OnFormLoad sets things up in a fixed order: single-instance
' check, OS check, folder choice, shuffle table, settings, file list, first picture, command line,
' then the controls, with IsLoading set until the controls are synced. After that, the slide
' timer, NextButton, folder changes and drops all use one chain. SelectNextImage sets
' AppState.ImageBitmap, MeasureImageAlpha sets ImageAlpha, and RefreshDisplay has RenderToScreen
' draw into AppState.CurrentBitmap before passing it to AppState.TransparentWindow. Time is
' counted in whole seconds since _baseTime, and CountdownStart and ChangeDeadline restart whenever
' the picture is changed by hand or the interval changes.
Option Explicit On
Option Infer On
'2013-7-5改造
Imports System.IO
Imports System.Drawing.Imaging

Public Class MainForm
    ''' <summary>
    ''' Every picture shown goes through its LoadThumbnail, whether it comes from the folder list,
    ''' the saved copy, the command line or a drop.
    ''' </summary>
    Public _imageLoader As New PhotoMetadata
    ''' <summary>
    ''' Kept in a field for the life of the form. OnFormLoad opens it by a fixed name and ends the
    ''' process when another instance already owns it.
    ''' </summary>
    Public _singleInstanceMutex As System.Threading.Mutex
    ''' <summary>
    ''' This is the epoch for CountdownStart, ChangeDeadline and CurrentSecond. Seconds since 2000 fit an Integer
    ''' for about 68 years (2^31 s).
    ''' </summary>
    Private _baseTime As DateTime = CDate("2000/01/01 00:00:00")

    '解像度指定無しで最大サイズでスクリーンセーバー画面を表示するためモニタの解像度の指定を外した　2013年7/27
    Private Sub OnFormLoad(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        _singleInstanceMutex = New System.Threading.Mutex(False, "透け紙Changer140601")

        ' WaitOne(0) returns at once. False means another process owns the named mutex, so this
        ' copy closes its handle and ends before the form is shown.
        If Not _singleInstanceMutex.WaitOne(0, False) Then
            _singleInstanceMutex.Close()

            End
        End If

        ' Runs first, so XP ends the program before any dialog or folder work.
        CheckOsVersion()

        ' The form is shown first, and StartupCheckForm then runs modally, so loading pauses until
        ' that dialog closes.
        Me.Show()
        Dim checkForm As New StartupCheckForm
        checkForm.ShowDialog()
        ' The first candidate is a fixed subfolder of My Pictures. CountImages leaves its tally in
        ' _imageCount, which the test below reads; a missing subfolder or two or fewer pictures
        ' falls back to My Pictures itself.
        AppState.ImageFolder = _picturesFolder
        AppState.ImageFolder = AppState.ImageFolder & "\ステンドグラス"
        CountImages(AppState.ImageFolder)
        If Not (System.IO.Directory.Exists(AppState.ImageFolder)) Or _imageCount <= 2 Then
            AppState.ImageFolder = _picturesFolder
        End If
        ' ResolveStartFolder keeps the candidate when the viewer settings file exists and the
        ' candidate holds three or more pictures. Otherwise it reads the folder from that file,
        ' and a result of "" sends the code back to My Pictures.
        AppState.ImageFolder = ResolveStartFolder()
        If AppState.ImageFolder = "" Then
            AppState.ImageFolder = _picturesFolder
            If Not (System.IO.Directory.Exists(AppState.ImageFolder)) Then FindFallbackFolder()
        End If
        ' The final folder must hold at least three pictures. With fewer, a message is shown and
        ' the program ends, so the list built below starts with three or more files.
        CountImages(AppState.ImageFolder)
        If _imageCount <= 2 Then
            MsgBox("マイピクチャフォルダ直下に画像ファイルがないので実行できません" & ControlChars.NewLine & "マイピクチャ内に3枚以上の画像ファイルを保存して再実行して下さい")
            End
        End If

        ' Must run before ShufflePlayOrder, which walks the table this fills.
        InitializeShuffleTable()

        ' Settings are loaded, recovered from file and given defaults, in that order, before the
        ' folder dialog, the list and the controls take values from AppState.
        AppState.Settings.LoadOrCreate()
        AppState.Settings.RecoverFromFile()
        AppState.Settings.FixEmptyDefaults()
        Me.FolderDialog.SelectedPath = AppState.ImageFolder
        ' LoadFileList fills _imageFiles, and ShufflePlayOrder then builds _playOrder with one
        ' entry per file. Both must run before SelectNextImage indexes them.
        LoadFileList()
        ShufflePlayOrder()
        Dim now0 As DateTime = Now
        Dim day1 As Date = CType(CType(Now.Year, String) + "/" + (CType(Now.Month, String)) + "/" + (CType(Now.Day, String)), Date)
        ' DateDiff by Year counts calendar-year boundaries between the start of today and now0. So
        ' _yearOffset is nonzero only when those two fall in different years, and _baseTime moves
        ' by that many years.
        _yearOffset = CType(DateDiff(Microsoft.VisualBasic.DateInterval.Year, day1, now0), Integer)

        _baseTime = DateAdd(Microsoft.VisualBasic.DateInterval.Year, _yearOffset, _baseTime)
        'マルチディスプレイ対応  2013/05/25
        Dim rect1 As New Rectangle
        ' Only the primary screen's working area is used. CheckScreenChange later compares the
        ' live area against these four values.
        rect1 = My.Computer.Screen.WorkingArea
        AppState.WorkAreaWidth = rect1.Width
        AppState.WorkAreaHeight = rect1.Height
        AppState.WorkAreaLeft = rect1.Left
        AppState.WorkAreaTop = rect1.Top
        ' New Bitmap(width, height) creates the 32-bit ARGB layout that ClearBitmap assumes.
        AppState.CurrentBitmap = New Bitmap(AppState.WorkAreaWidth, AppState.WorkAreaHeight)

        ' A SaveCG.png, written by ProcessCommandLine when a picture was passed at launch, sets
        ' _savedImageLocked. The SelectNextImage call below then keeps that picture instead of
        ' loading one from the list.
        LoadSavedImage()

        SelectNextImage()


        ' Unlocking after the first pick lets later ticks and clicks advance through the list.
        _savedImageLocked = False

        Try

            ' Any exception thrown while handling the command line ends the program after a
            ' message.
            ProcessCommandLine(sender, e)

        Catch ex As Exception
            MsgBox("実行時のオプションに無効な文字が含まれていて実行できません")
            End

        End Try

        ' MeasureImageAlpha must run before RefreshDisplay, which scales opacity by
        ' ImageAlpha.
        MeasureImageAlpha()
        RefreshDisplay()

        ' Setting Value in code raises no Scroll event, so OpacityPercent is not written back
        ' here.
        TransparencyBar.Value = AppState.OpacityPercent
        ShowCheck.Checked = AppState.ShowOverlay
        RandomCheck.Checked = AppState.RandomOrder
        ' Setting True and then False makes CheckedChanged fire at least once, so the interval
        ' controls' Enabled state follows AppState.AutoChange. The handler writes AutoChange
        ' back from the box only when IsLoading is clear.
        AutoChangeCheck.Checked = True
        AutoChangeCheck.Checked = False
        AutoChangeCheck.Checked = AppState.AutoChange

        ' This handler does not test IsLoading. When RefreshOnStart is on, it unticks
        ' AutoChangeCheck; that box's handler then only syncs the interval controls and leaves
        ' AppState.AutoChange as loaded.
        RefreshOnStartCheck.Checked = AppState.RefreshOnStart
        ' Handlers that test IsLoading skip their sounds or side effects while it is set.
        ' Clearing it here lets later user changes take effect.
        AppState.IsLoading = False

        ' The overlay window gets the first rendered bitmap before the fit radio below can trigger
        ' another render.
        AppState.TransparentWindow.Show()
        AppState.TransparentWindow.SetBitmap(AppState.CurrentBitmap)

        ' FitMode holds the fit-mode code 1 to 6 used by RenderToScreen.
        ' Checking a radio fires its handler, which re-renders.
        Select Case AppState.FitMode
            Case 6
                Me.FillRadio.Checked = True
            Case 1
                Me.FitWidthRadio.Checked = True
            Case 2
                Me.FitHeightRadio.Checked = True
            Case 3
                Me.StretchRadio.Checked = True
            Case 5
                Me.CenterRadio.Checked = True
            Case 4
                Me.TileRadio.Checked = True
        End Select

        ' Drops on the preview reach OnImageDragDrop.
        PreviewBox.AllowDrop = True
        ' ChangeDeadline is the deadline for the next change. With CountdownStart 1000 and ChangeInterval 300
        ' the change is due at 1300.
        AppState.CountdownStart = CType(DateDiff(Microsoft.VisualBasic.DateInterval.Second, _baseTime, Now), Integer)
        AppState.ChangeDeadline = AppState.CountdownStart + AppState.ChangeInterval
        ' Selecting the saved text fires OnIntervalChanged, which sets ChangeInterval and the first
        ' deadline.
        IntervalCombo.SelectedItem = AppState.IntervalText
        ' The slide timer starts only after the deadline and interval are set, so its first tick
        ' sees a valid countdown.
        SlideTimer.Enabled = True
        SoundCheck.Checked = AppState.SoundOn
        'スタートアップに登録してあれば　CheckBox スタートアップ自動起動をオンにする
        If HasStartupShortcut() Then
            AppState.AutoStart = True
        Else
            AppState.AutoStart = False
        End If

        ' IsLoading is already clear, so a change here runs OnStartupChanged. Because AutoStart
        ' mirrors whether the link file exists, the create step finds it present or the delete
        ' step finds it absent, and at most a sound plays.
        StartupCheck.Checked = AppState.AutoStart


        If AppState.RefreshOnStart Then
            ' ProcessCommandLine sets _commandLineImage when a picture was passed, so a picture
            ' chosen at launch is not replaced. The 2 s sleep blocks the UI thread before
            ' OnNextClick advances and restarts the countdown.
            If _commandLineImage = False Then
                System.Threading.Thread.Sleep(2000) 'フォルダ選択のない場合は　実行後２秒で画像を初期化する
                OnNextClick(sender, e) 'これを起動時に実行する）
            End If

        End If
        ' The marker file exists from here until OnFormClosed deletes it.
        CreateMarkerFile()

    End Sub

    Private Sub OnFormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' Settings are written before the marker is removed. Exits through End, such as reset, the
        ' error messages and ExitTimer, do not raise this event.
        AppState.Settings.WriteFile()
        DeleteMarkerFile()
    End Sub

    Private Sub OnFormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Dim message As String = "透け紙チェンジャーを終了しますか" & ControlChars.NewLine & ControlChars.NewLine & "[　は　い　]　　透け紙を消して終了" & ControlChars.NewLine & "[　いいえ　]　　メニュー画面を閉じて継続"
        ' While the prompt is open, message processing continues, and _isClosing makes
        ' OnSlideTimerTick return at once.
        _isClosing = True
        ' Only a Normal window asks; a minimized or maximized form closes without the prompt.
        ' Answering No cancels the close and minimizes the form, and the overlay stays.
        If WindowState = FormWindowState.Normal Then
            If MsgBox(message, MsgBoxStyle.YesNo) = MsgBoxResult.No Then
                _isClosing = False
                e.Cancel = True
                WindowState = FormWindowState.Minimized
            End If
        End If
        _isClosing = False
    End Sub

    'スクリーンセーバー設定の解除をレジストリ以外のファイルの追加フォルダで　2013/05/25
    Public Sub CreateMarkerFile()
        ' Creates the folder under the roaming application data folder if needed, then writes a
        ' file holding "#". An existing file is left as it is.
        Dim appName As String = System.Environment.GetFolderPath(System.Environment.SpecialFolder.ApplicationData)
        appName = appName & "\Galrero\DragDrop"
        If Not (System.IO.Directory.Exists(appName)) Then
            System.IO.Directory.CreateDirectory(appName)
        End If
        Dim strDataPath As String = appName & "\透け紙ChangerF.dat"

        If Not (System.IO.File.Exists(strDataPath)) Then
            Dim fileNumber As Integer = FreeFile()
            FileOpen(fileNumber, strDataPath, OpenMode.Output)

            Print(fileNumber, "#")
            FileClose(fileNumber)

        End If

    End Sub

    '終了時にデータファイルを消す
    Public Sub DeleteMarkerFile()
        ' Creates the folder if it is missing, then deletes the marker only when it is present, so
        ' repeated calls do nothing further.
        Dim appName As String = System.Environment.GetFolderPath(System.Environment.SpecialFolder.ApplicationData)
        appName = appName & "\Galrero\DragDrop"
        If Not (System.IO.Directory.Exists(appName)) Then
            System.IO.Directory.CreateDirectory(appName)
        End If
        Dim strDataPath As String = appName & "\透け紙ChangerF.dat"
        If System.IO.File.Exists(strDataPath) Then
            System.IO.File.Delete(strDataPath)
        End If
    End Sub

    ''' <summary>
    ''' Full paths of the current folder's pictures. SelectNextImage indexes it directly or through
    ''' _playOrder.
    ''' </summary>
    Private _imageFiles() As String = New String(1) {}

    Private Sub LoadFileList()
        ' A missing or empty folder draws the placeholder and leaves _imageFiles as it was.
        If Not (Directory.Exists(AppState.ImageFolder)) Then
            CreatePlaceholderImage()
            Exit Sub
        End If

        FolderLabel.Text = AppState.ImageFolder
        Dim extension As String
        Dim files() As String = System.IO.Directory.GetFiles(AppState.ImageFolder)
        If files.Length = 0 Then
            CreatePlaceholderImage()
            Exit Sub
        End If

        ' The array is sized for every file, filled with the matching ones, then trimmed to
        ' the count. With no matches lastIndex stays -1 and the array becomes empty.
        ReDim _imageFiles(files.Length - 1)
        Dim lastIndex As Integer = -1
        'フォルダを開く　2013/02/17
        For Each file As String In files
            ' Extensions are lower-cased, so .JPG and .Jpg both count. The accepted set is .jpg,
            ' .png, .bmp, .tif, .tiff and .gif.
            extension = System.IO.Path.GetExtension(file).ToLower()
            If extension = ".jpg" Or extension = ".png" Or extension = ".bmp" Or extension = ".tif" Or extension = ".tiff" Or extension = ".gif" Then
                lastIndex += 1
                _imageFiles(lastIndex) = file
            End If
        Next

        ReDim Preserve _imageFiles(lastIndex)

    End Sub

    Private _spareIndices As Integer() = New Integer(1) {}
    ''' <summary>
    ''' Has 101 entries. InitializeShuffleTable fills it and ShufflePlayOrder walks it.
    ''' </summary>
    Private _randomTable As Integer() = New Integer(100) {}

    'マイピクチャフォルダに適性画像が１枚も発見できない問題の対処　2013/02/09
    Private _playOrder As Integer() = New Integer(1) {}
    ''' <summary>
    ''' True once a picture came in on the command line. It stops the refresh on start from
    ''' replacing that picture.
    ''' </summary>
    Private _commandLineImage As Boolean = False
    Private _isClosing As Boolean = False

    ''' <summary>
    ''' The number of calendar years OnFormLoad added to _baseTime.
    ''' </summary>
    Private _yearOffset As Integer

    ''' <summary>
    ''' Read once, when the form object is constructed.
    ''' </summary>
    Private _picturesFolder As String = System.Environment.GetFolderPath(System.Environment.SpecialFolder.MyPictures)

    ''' <summary>
    ''' The folder that new or broken settings start from: My Pictures, the folder that the start
    ''' requires three pictures in.
    ''' </summary>
    Public Function GetDefaultFolder() As String
        Return _picturesFolder
    End Function

    Private Sub CreatePlaceholderImage()
        ' _usingPlaceholder makes SelectNextImage skip loading and turn FolderButton yellow, until
        ' ChangeFolder clears it.
        _usingPlaceholder = True

        ' An 800 by 600 white image with a red disc of radius 180, centered at 400, 300.
        AppState.ImageBitmap = New Bitmap(800, 600)

        Dim g As Graphics = Graphics.FromImage(AppState.ImageBitmap)

        g.FillRectangle(Brushes.White, 0, 0, 800, 600)

        Dim kk As Integer = 180
        g.FillEllipse(Brushes.Red, 400 - kk, 300 - kk, kk + kk, kk + kk)

        ' The placeholder is fully opaque, so ImageAlpha is set to 255 directly instead of being
        ' measured.
        AppState.ImageAlpha = 255
        ' The preview gets a clone, so it does not share the bitmap object held in AppState.
        PreviewBox.Image = CType(AppState.ImageBitmap.Clone(), Image)

    End Sub
    Private _usingPlaceholder As Boolean = False
    ''' <summary>透け紙を次のものと入れ変える</summary> 
    Private Sub OnSlideTimerTick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SlideTimer.Tick

        ' The color is reset on every tick, so a yellow FolderButton, set when the list wraps or
        ' the placeholder is showing, lasts only until the next tick.
        FolderButton.BackColor = System.Windows.Forms.Control.DefaultBackColor

        If _isClosing Then Exit Sub

        ' Window and screen checks run on every tick, even when no picture is due.
        CheckWindowState()
        CheckScreenChange()
        ' While the overlay or auto change is off, each tick adds 1 to the deadline. This holds
        ' back tt, so changes do not pile up while they are switched off.
        If AppState.ShowOverlay = False Or AppState.AutoChange = False Then
            AppState.ChangeDeadline += 1
        End If

        AppState.CurrentSecond = CType(DateDiff(Microsoft.VisualBasic.DateInterval.Second, _baseTime, Now), Integer)
        ' The label shows CountdownStart, ChangeDeadline and CurrentSecond on three lines,
        ' followed by the seconds left.
        CountdownLabel.Text = CType(AppState.CountdownStart, String) & ControlChars.NewLine & CType(AppState.ChangeDeadline, String) & ControlChars.NewLine & CType(AppState.CurrentSecond, String)
        Dim tt As Integer
        ' tt is the seconds left until the next change. ChangeDeadline is the deadline and CurrentSecond is
        ' the current time, both counted in seconds since _baseTime.
        tt = AppState.ChangeDeadline - AppState.CurrentSecond
        CountdownLabel.Text += ControlChars.NewLine & "あと" & tt & "秒"

        If tt > 0 Then Exit Sub

        ' Each change advances the deadline by one interval. After a gap of several intervals,
        ' for example 10 minutes at a 60 s interval, tt stays at or below 0 and the picture
        ' changes on each following tick until the deadline passes CurrentSecond again.
        AppState.ChangeDeadline += AppState.ChangeInterval
        If AppState.ShowOverlay = False Or AppState.AutoChange = False Then
            Exit Sub
        End If

        ' Same chain as OnNextClick, except that the countdown is not restarted and the sound is
        ' the exclamation.
        SelectNextImage()

        MeasureImageAlpha()
        RefreshDisplay()
        If AppState.SoundOn Then
            My.Computer.Audio.PlaySystemSound(System.Media.SystemSounds.Exclamation)
        End If


    End Sub

    ''' <summary>透け紙の表示と計測し直し</summary>
    Private Sub RefreshDisplay()
        ' RenderToScreen redraws CurrentBitmap from ImageBitmap by FitMode. The preview gets a
        ' copy of the unscaled source instead.
        RenderToScreen()
        PreviewBox.Image = CType(AppState.ImageBitmap.Clone(), Image)
        ' ImageAlpha is the picture's measured peak alpha, scaled by the bar percentage,
        ' so 200 at 50 gives 100. The bar's Maximum is 109, but with the default LargeChange
        ' of 10 the user can scroll only to 100. Higher values set in code are capped at 255
        ' below.
        AppState.OverlayAlpha = CType((AppState.ImageAlpha * TransparencyBar.Value / 100), Integer)
        If AppState.OverlayAlpha > 255 Then AppState.OverlayAlpha = 255
        ' AppState.MaxAlpha is a further cap applied after the 255 one.
        If AppState.OverlayAlpha > AppState.MaxAlpha Then
            AppState.OverlayAlpha = AppState.MaxAlpha
        End If
        ' The overlay is updated last, after OverlayAlpha has its final value.
        AppState.TransparentWindow.SetBitmap(AppState.CurrentBitmap)
    End Sub

    Private _savedImageLocked As Boolean = False
    ''' <summary>最小化時の頻繁な再表示と元に戻る動作を制御する　2013/05/19改造</summary> 
    Private Sub CheckWindowState()

        ' Stays True until the window is first minimized. Until then, a Normal form minimizes
        ' itself after more than 15 idle seconds.
        Static firstCheck As Boolean = True

        ' Remembers the state seen on an earlier call, so the sound and the IdleSince reset happen
        ' once per state change rather than on every tick.
        Static lastState As Object = (Me.WindowState = Windows.Forms.FormWindowState.Maximized)
        'ウインドー状態が()になった時１回だけ実行　２回目からは除外
        If WindowState = FormWindowState.Minimized Then

            If lastState = FormWindowState.Minimized Then Exit Sub

            lastState = Me.WindowState

            If AppState.SoundOn Then My.Computer.Audio.PlaySystemSound(System.Media.SystemSounds.Asterisk)

            AppState.IdleSince = Now
            firstCheck = False
            Exit Sub
        End If
        '一分間に一度実行(最小化されている時は実行されない)    
        If WindowState = FormWindowState.Normal Then

            If lastState <> FormWindowState.Normal Then

                lastState = Me.WindowState
                If AppState.SoundOn Then My.Computer.Audio.PlaySystemSound(System.Media.SystemSounds.Asterisk)
                AppState.IdleSince = Now
            End If
        End If

        ' Idle timing runs only while the window is Normal, so a maximized form is never minimized
        ' here.
        If Me.WindowState <> FormWindowState.Normal Then Exit Sub

        Dim tn As Date = Now
        ' Seconds since the last activity. Mouse moves over the form, state changes and busy
        ' periods reset it.
        Dim te As Integer = CType(DateDiff(Microsoft.VisualBasic.DateInterval.Second, AppState.IdleSince, tn), Integer)

        ' IsBusy is set by ChangeFolder while its dialog or check runs. It holds the idle time at
        ' zero, so the form is not minimized during the choice.
        If AppState.IsBusy Then
            AppState.IdleSince = Now
            Exit Sub
        End If

        '1分毎に繰り返し実行
        If te > 60 Then
            ' With the overlay shown and no activity for 61 s, the form minimizes. With the
            ' overlay hidden, it stays open.
            If AppState.ShowOverlay Then Me.WindowState = FormWindowState.Minimized
        End If
        If firstCheck Then
            If te > 15 Then
                firstCheck = False
                Me.WindowState = FormWindowState.Minimized
            End If
        End If


    End Sub


    ''' <summary>
    ''' The tally that CountImages left from its last call.
    ''' </summary>
    Private _imageCount As Integer
    Private Sub SelectNextImage()
        ' With the placeholder showing there is no list to pick from, so the button turns yellow
        ' instead.
        If _usingPlaceholder Then
            FolderButton.BackColor = Color.Yellow
            Exit Sub
        End If
        ' While the saved image is locked in, nothing is loaded and ImageIndex does not move.
        If _savedImageLocked Then Exit Sub

        Static pickedIndex As Integer = 0
        Static firstCall As Boolean = True

        firstCall = False
        If firstCall Then
            firstCall = False
        Else
            AppState.ImageIndex += 1
        End If


        ' ImageIndex advances on every call that passes the guards above and wraps to 0 at
        ' the end of the list. The clock seed here ranges from 0 to 141 and is reduced mod 10
        ' in ShufflePlayOrder.
        If AppState.ImageIndex >= _imageFiles.Length Then
            AppState.ImageIndex = 0
            AppState.ShuffleSeed = Now.Second + Now.Minute + Now.Hour

            ' The list is reshuffled on each wrap from a clock-based seed, so random order can
            ' differ from one pass to the next.
            ShufflePlayOrder()
            FolderButton.BackColor = Color.Yellow
        End If

        If AppState.RandomOrder Then
            ' In random order the position maps through _playOrder. With _playOrder 3, 0, 2, 1,
            ' position 1 shows file 0.
            pickedIndex = _playOrder(AppState.ImageIndex)
        Else
            pickedIndex = AppState.ImageIndex
        End If

        AppState.ImageBitmap = _imageLoader.LoadThumbnail(_imageFiles(pickedIndex))

        ' Shows the seed, the play position, the file index and the file name.
        StatusLabel.Text = "Random番号 =" & AppState.ShuffleSeed & "  count =" & AppState.ImageIndex & "  c1=" & pickedIndex & " " & System.IO.Path.GetFileName(_imageFiles(pickedIndex))

    End Sub

    Private Sub LoadSavedImage()
        ' Only the file's existence is checked. When present, the file replaces ImageBitmap and
        ' locks it against the first SelectNextImage call in OnFormLoad.
        Dim savedPath As String = AppState.UserDataFolder & "\SaveCG.png"
        If Not (File.Exists(savedPath)) Then Exit Sub
        _savedImageLocked = True
        AppState.ImageBitmap = _imageLoader.LoadThumbnail(savedPath)
    End Sub

    Private Sub RenderToScreen()

        ' Clearing first makes any area the picture does not cover transparent, as with the bars
        ' in fit, center and fill modes.
        ClearBitmap(AppState.CurrentBitmap)
        Dim g As Graphics = Graphics.FromImage(AppState.CurrentBitmap)

        Dim sw1 As Integer = AppState.ImageBitmap.Width
        Dim sh1 As Integer = AppState.ImageBitmap.Height
        Dim dw1 As Integer = AppState.CurrentBitmap.Width
        Dim dh1 As Integer = AppState.CurrentBitmap.Height
        Dim w2 As Integer
        Dim h2 As Integer
        Dim xb As Integer
        Dim yb As Integer


        Select Case AppState.FitMode
            Case 1 '横幅に合わせる
                ' Fit to width: the picture is scaled by dw1 / sw1 and centered vertically,
                ' cropping top and bottom when it comes out taller. An 800x600 picture on
                ' 1920x1040 becomes 1920x1440 at y = -200.
                w2 = CType(dw1 / sw1 * sw1, Integer)
                h2 = CType(dw1 / sw1 * sh1, Integer)
                yb = CType((dh1 - h2) / 2, Integer)
                xb = 0
                g.DrawImage(AppState.ImageBitmap, xb, yb, w2, h2)


            Case 2 '縦幅に合わせる
                ' Fit to height: the picture is scaled by dh1 / sh1 and centered horizontally. For
                ' 800x600 on 1920x1040, w2 is 1387, and xb rounds 266.5 to 266, since CType rounds
                ' halves to even.
                w2 = CType(dh1 / sh1 * sw1, Integer)
                h2 = CType(dh1 / sh1 * sh1, Integer)
                xb = CType((dw1 - w2) / 2, Integer)
                yb = 0
                g.DrawImage(AppState.ImageBitmap, xb, yb, w2, h2)

            Case 3 ' 画面に合わせて伸縮
                ' Stretch fills the area and ignores the aspect ratio.
                g.DrawImage(AppState.ImageBitmap, 0, 0, AppState.CurrentBitmap.Width, AppState.CurrentBitmap.Height)

            Case 5 '中央に表示
                ' Center at natural size, with w2 and h2 reused as offsets. 800x600 on 1920x1040
                ' lands at 560, 220; a larger picture gets negative offsets and is cropped.
                w2 = CType((dw1 - sw1) / 2, Integer)
                h2 = CType((dh1 - sh1) / 2, Integer)
                g.DrawImage(AppState.ImageBitmap, w2, h2, sw1, sh1)


            Case 4 ' 全面に敷き詰める

                Dim w3 As Integer = CType(sw1 / 2, Integer)
                Dim h3 As Integer = CType(sh1 / 2, Integer)
                Dim w4 As Integer = CType(AppState.CurrentBitmap.Width / 2, Integer)
                Dim h4 As Integer = CType(AppState.CurrentBitmap.Height / 2, Integer)
                ' The grid is anchored so that one copy sits centered, then the start steps back
                ' by whole tiles until it is negative. For an 800-wide tile on 1920, w2 starts at
                ' 560, becomes -240, and columns are drawn at -240, 560 and 1360.
                w2 = w4 - w3
                h2 = h4 - h3
                Do While w2 >= 0
                    w2 -= sw1
                Loop

                Do While h2 >= 0
                    h2 -= sh1
                Loop

                For wz As Integer = w2 To dw1 Step sw1
                    For hz As Integer = h2 To dh1 Step sh1
                        g.DrawImage(AppState.ImageBitmap, wz, hz, sw1, sh1)
                    Next
                Next

            Case 6
                ' ComputeScaledPosition maps the picture's corners to screen points, with the
                ' whole picture fitted inside and centered. For 800x600 on 1920x1040 the height
                ' governs, and the corners land near 267, 0 and 1654, 1041. The Integer variables
                ' pass into Single ByRef parameters and get rounded values back.
                Call ComputeScaledPosition(0, 0, w2, h2, dw1, dh1, sw1, sh1)
                Call ComputeScaledPosition(sw1, sh1, xb, yb, dw1, dh1, sw1, sh1)
                g.DrawImage(AppState.ImageBitmap, w2, h2, xb - w2, yb - h2)
        End Select
        ' Only the Graphics is disposed. CurrentBitmap is kept for the overlay.
        g.Dispose()
    End Sub

    '全画面黒の画像を作る　2013/03/15
    Private Sub ClearBitmap(ByRef bmp As System.Drawing.Bitmap)

        Dim data As BitmapData = bmp.LockBits(New Rectangle(0, 0, bmp.Width, bmp.Height), ImageLockMode.ReadWrite, bmp.PixelFormat)

        Dim scan0 As IntPtr = data.Scan0
        ' The byte count assumes 4 bytes per pixel and no row padding, which holds for the 32-bit
        ' ARGB bitmaps made with New Bitmap(width, height). All zeros leaves each pixel
        ' transparent black.
        Dim length As Integer = bmp.Width * bmp.Height * 4
        Dim buffer(length - 1) As Byte

        System.Runtime.InteropServices.Marshal.Copy(scan0, buffer, 0, length)

        For i As Integer = 0 To buffer.Length - 1
            buffer(i) = 0
        Next

        System.Runtime.InteropServices.Marshal.Copy(buffer, 0, scan0, length)
        bmp.UnlockBits(data)

    End Sub

    Private Sub CheckScreenChange()

        Dim rect1 As New Rectangle
        rect1 = My.Computer.Screen.WorkingArea
        Dim w, h, areaLeft, areaTop As Integer
        Dim changed As Boolean
        w = rect1.Width
        h = rect1.Height
        areaLeft = rect1.Left
        areaTop = rect1.Top
        changed = False
        If w <> AppState.WorkAreaWidth Then changed = True
        If h <> AppState.WorkAreaHeight Then changed = True
        If areaLeft <> AppState.WorkAreaLeft Then changed = True
        If areaTop <> AppState.WorkAreaTop Then changed = True
        ' On any change to the working area's size or position, CurrentBitmap is reallocated and
        ' redrawn, and the overlay window is moved and resized before it receives the new bitmap.
        If changed Then
            If AppState.SoundOn Then My.Computer.Audio.PlaySystemSound(System.Media.SystemSounds.Asterisk)
            AppState.WorkAreaWidth = w
            AppState.WorkAreaHeight = h
            AppState.WorkAreaLeft = areaLeft
            AppState.WorkAreaTop = areaTop
            AppState.CurrentBitmap = New Bitmap(AppState.WorkAreaWidth, AppState.WorkAreaHeight)
            RenderToScreen()
            AppState.TransparentWindow.Width = AppState.WorkAreaWidth
            AppState.TransparentWindow.Height = AppState.WorkAreaHeight
            AppState.TransparentWindow.Left = AppState.WorkAreaLeft
            AppState.TransparentWindow.Top = AppState.WorkAreaTop
            AppState.TransparentWindow.SetBitmap(AppState.CurrentBitmap)

        End If

    End Sub

    ''' <summary>
    ''' Each fit radio stores its code, matching a case in RenderToScreen, and redraws at once.
    ''' </summary>
    Private Sub OnFitWidthChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FitWidthRadio.CheckedChanged
        AppState.FitMode = 1
        RefreshDisplay()
        PlayConfirmSound()
    End Sub

    Private Sub OnFitHeightChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FitHeightRadio.CheckedChanged
        AppState.FitMode = 2
        RefreshDisplay()
        PlayConfirmSound()
    End Sub

    Private Sub OnStretchChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StretchRadio.CheckedChanged
        AppState.FitMode = 3
        RefreshDisplay()
        PlayConfirmSound()
    End Sub

    Private Sub OnTileChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TileRadio.CheckedChanged
        AppState.FitMode = 4
        RefreshDisplay()
        PlayConfirmSound()
    End Sub

    Private Sub OnCenterChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CenterRadio.CheckedChanged
        AppState.FitMode = 5
        RefreshDisplay()
        PlayConfirmSound()
    End Sub

    Private Sub OnFillChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FillRadio.CheckedChanged
        AppState.FitMode = 6
        RefreshDisplay()
        PlayConfirmSound()
    End Sub

    Private Sub PlayConfirmSound()
        If AppState.SoundOn Then My.Computer.Audio.PlaySystemSound(System.Media.SystemSounds.Asterisk)
    End Sub

    Private Sub OnIntervalChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IntervalCombo.SelectedIndexChanged

        Dim itemText As String
        itemText = CType(IntervalCombo.SelectedItem, String)
        ' The last character is the unit, and every digit before it, half- or full-width, builds
        ' the number; other characters are skipped. "３０分" gives 1800 s, and "1時間" reads 1, ends in
        ' 間 and gives 3600 s.
        Dim unit As String = Mid(itemText, Len(itemText), 1)
        Dim number As Integer
        number = 0

        For position As Integer = 1 To Len(itemText) - 1

            Dim digit As String = Mid(itemText, position, 1)

            If "０" <= digit And digit <= "９" Then
                ' Full-width digits are narrowed before Val reads them.
                digit = StrConv(digit, VbStrConv.Narrow)
                number = CType(number * 10 + Val(digit), Integer)
            ElseIf "0" <= digit And digit <= "9" Then
                number = CType(number * 10 + Val(digit), Integer)

            End If
        Next
        ' An unknown unit leaves ChangeInterval as it was.
        If unit = "秒" Then AppState.ChangeInterval = number
        If unit = "分" Then AppState.ChangeInterval = number * 60
        If unit = "間" Then AppState.ChangeInterval = number * 3600

        ' Any interval choice restarts the countdown from now.
        AppState.CountdownStart = CType(DateDiff(Microsoft.VisualBasic.DateInterval.Second, _baseTime, Now), Integer)
        AppState.ChangeDeadline = AppState.CountdownStart + AppState.ChangeInterval
        If AppState.SoundOn Then My.Computer.Audio.PlaySystemSound(System.Media.SystemSounds.Asterisk)

        ' The text is stored so that OnFormLoad can reselect it at the next start.
        AppState.IntervalText = itemText
    End Sub
    Private Sub OnShowChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShowCheck.CheckedChanged
        ' Showing also brings the form back, keeps it on top and enables the options. Hiding only
        ' hides the overlay window and disables the options.
        AppState.ShowOverlay = ShowCheck.Checked
        If AppState.ShowOverlay Then
            AppState.TransparentWindow.Show()
            Me.Show()
            TopMost = True
            OptionsPanel.Enabled = True
            If AppState.IsLoading Then Exit Sub
            If AppState.SoundOn Then My.Computer.Audio.PlaySystemSound(System.Media.SystemSounds.Asterisk)

        Else
            AppState.TransparentWindow.Hide()

            OptionsPanel.Enabled = False

        End If

    End Sub

    ''' <summary>
    ''' The first two lines sync the interval controls even while IsLoading is set, which
    ''' OnFormLoad relies on.
    ''' </summary>
    Private Sub OnAutoChangeChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AutoChangeCheck.CheckedChanged
        IntervalCombo.Enabled = AppState.AutoChange
        IntervalLabel.Enabled = AppState.AutoChange
        If AppState.IsLoading Then Exit Sub
        AppState.AutoChange = AutoChangeCheck.Checked
        IntervalCombo.Enabled = AppState.AutoChange
        IntervalLabel.Enabled = AppState.AutoChange
        ' Auto change and refresh on start exclude each other: ticking this box unticks
        ' RefreshOnStartCheck, and OnRefreshOnStartChanged does the reverse. Each handler only
        ' unticks the other box, so the pair cannot loop.
        If AppState.AutoChange Then
            RefreshOnStartCheck.Checked = False
            If AppState.SoundOn Then My.Computer.Audio.PlaySystemSound(System.Media.SystemSounds.Asterisk)

        End If
    End Sub


    Private Sub OnRefreshOnStartChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RefreshOnStartCheck.CheckedChanged
        AppState.RefreshOnStart = RefreshOnStartCheck.Checked
        If AppState.RefreshOnStart Then
            AutoChangeCheck.Checked = False
            If AppState.SoundOn Then My.Computer.Audio.PlaySystemSound(System.Media.SystemSounds.Asterisk)
        End If
    End Sub

    ''' <summary>
    ''' Estimates the picture's peak alpha into ImageAlpha without scanning every pixel. An
    ''' opaque top-left pixel settles it at 255.
    ''' </summary>
    Private Sub MeasureImageAlpha()
        Dim peak As Integer
        Dim pixel As Color
        pixel = AppState.ImageBitmap.GetPixel(0, 0)
        If pixel.A = 255 Then AppState.ImageAlpha = 255 : Exit Sub
        peak = 0
        ' A partly transparent black top-left pixel means only the first 31 pixels of the top row
        ' are sampled. If they peak at 128, ImageAlpha becomes 128.
        If pixel.R = 0 And pixel.G = 0 And pixel.B = 0 And pixel.A <> 0 Then

            peak = 0
            For ix As Integer = 0 To 30

                pixel = AppState.ImageBitmap.GetPixel(ix, 0)
                If pixel.A > peak Then peak = pixel.A

            Next

            AppState.ImageAlpha = peak

            Exit Sub
        End If

        Dim imageWidth, imageHeight As Integer
        imageWidth = AppState.ImageBitmap.Width
        imageHeight = AppState.ImageBitmap.Height

        ' Otherwise one pixel per column is read along the main diagonal, so on 800x600 column
        ' 400 reads row 300. The clamp keeps the row in range. A fully transparent sample
        ' leaves 0, which makes OverlayAlpha 0.
        For column As Integer = 0 To imageWidth - 1
            Dim x As Integer = column
            Dim y As Integer = CType(imageHeight * column / imageWidth, Integer)
            If y >= imageHeight Then y = imageHeight - 1

            pixel = AppState.ImageBitmap.GetPixel(x, y)
            If pixel.A > peak Then peak = pixel.A

        Next
        AppState.ImageAlpha = peak

    End Sub

    Private Sub DrawDebugValues()
        ' Writes ImageAlpha and OverlayAlpha in large yellow text over a black 300 by 300 box at
        ' the top-left of ImageBitmap, which changes the source picture itself.
        Dim g As Graphics = Graphics.FromImage(AppState.ImageBitmap)

        g.FillRectangle(Brushes.Black, 0, 0, 300, 300)

        g.DrawString(CType(AppState.ImageAlpha, String), New Font("", 100), Brushes.Yellow, 0, 0)
        g.DrawString(CType(AppState.OverlayAlpha, String), New Font("", 100), Brushes.Yellow, 0, 100)
    End Sub
    Private Sub OnTransparencyScroll(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles TransparencyBar.Scroll
        If AppState.IsLoading Then Exit Sub
        ' The bar value is stored, and RefreshDisplay recomputes OverlayAlpha from it.
        AppState.OpacityPercent = TransparencyBar.Value

        RefreshDisplay()


    End Sub

    Private Sub OnFormMouseMove(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.MouseMove
        ' Mouse movement over the form restarts the idle time that CheckWindowState measures.
        AppState.IdleSince = Now
    End Sub

    Private Sub OnFolderButtonClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FolderButton.Click

        ' The folder argument is ignored in Click mode.
        ChangeFolder("Click", " ")

    End Sub

    Private Sub ChangeFolder(ByVal mode As String, ByVal folderPath As String)

        Dim found As Boolean
        Dim files As String()
        Dim folder As String
        ' DragDrop mode checks the given folder directly; any other mode asks through
        ' FolderDialog. IsBusy stays True during the dialog and check, so CheckWindowState does
        ' not minimize the form.
        If mode = "DragDrop" Then
            AppState.IsBusy = True
            folder = folderPath
            GoTo CheckFolder
        End If
AskFolder:
        AppState.IsBusy = True
        If FolderDialog.ShowDialog() = Windows.Forms.DialogResult.Cancel Then
            AppState.IsBusy = False
            Exit Sub
        End If
        folder = Me.FolderDialog.SelectedPath

CheckFolder:
        found = False
        files = System.IO.Directory.GetFiles(folder)
        If files.Length <> 0 Then
            Dim extension As String
            For Each file As String In files
                extension = System.IO.Path.GetExtension(file).ToLower()
                If extension = ".jpg" Or extension = ".png" Or extension = ".bmp" Or extension = ".tif" Or extension = ".tiff" Or extension = ".gif" Then found = True
            Next

        End If
        ' In Click mode the dialog reopens until a folder with pictures is chosen or the user
        ' cancels. A dropped folder without pictures just returns after the message.
        If found = False Then
            MsgBox("選択したフォルダ内に画像ファイルが見つかりません" & ControlChars.NewLine & "別のフォルダを選択してください")
            If mode <> "DragDrop" Then GoTo AskFolder
            AppState.IsBusy = False
            Exit Sub

        End If

        _usingPlaceholder = False
        AppState.IsBusy = False
        AppState.ImageFolder = folder
        LoadFileList()
        ' Setting the last slot makes the next SelectNextImage wrap to 0 and reshuffle for the new
        ' list. With 12 files, index 11 becomes 12, which wraps.
        AppState.ImageIndex = _imageFiles.Length - 1
        SelectNextImage()

        MeasureImageAlpha()
        RefreshDisplay()
        ' A folder change restarts the countdown, like a manual change.
        AppState.CountdownStart = CType(DateDiff(Microsoft.VisualBasic.DateInterval.Second, _baseTime, Now), Integer)
        AppState.ChangeDeadline = AppState.CountdownStart + AppState.ChangeInterval
        If AppState.SoundOn Then My.Computer.Audio.PlaySystemSound(System.Media.SystemSounds.Asterisk)

    End Sub

    ''' <summary>
    ''' Returns the start folder, or "" after setting IsDirty when the viewer settings file or
    ''' the folder it names is missing. A current AppState.ImageFolder with at least three
    ''' pictures takes priority over the file.
    ''' </summary>
    Public Function ResolveStartFolder() As String
        If Not (File.Exists(AppState.ViewerSettingsPath)) Then
            AppState.IsDirty = True
            Return ""
        End If

        Dim folderPath As String
        Dim fileNumber As Integer
        Dim baseName As String
        Dim subPath As String
        Dim baseFolder As String
        If Directory.Exists(AppState.ImageFolder) Then
            fileNumber = CountImages(AppState.ImageFolder)
            If fileNumber >= 3 Then
                Return AppState.ImageFolder
            End If

        End If


        ' The file holds two Input fields: a base folder keyword and a path below that folder.
        fileNumber = FreeFile()

        FileOpen(fileNumber, AppState.ViewerSettingsPath, OpenMode.Input)
        Input(fileNumber, baseName)
        Input(fileNumber, subPath)
        FileClose(fileNumber)

        Select Case baseName
            ' MyPicture uses the cached _picturesFolder, and an unknown keyword falls back to c:.
            Case "MyPicture"
                baseFolder = Environment.GetFolderPath(Environment.SpecialFolder.MyPictures)
                baseFolder = _picturesFolder
            Case "MyDocument"
                baseFolder = Environment.GetFolderPath(Environment.SpecialFolder.Personal)
            Case "MyMusic"
                baseFolder = Environment.GetFolderPath(Environment.SpecialFolder.MyMusic)
            Case "Desktop"
                baseFolder = Environment.GetFolderPath(Environment.SpecialFolder.Desktop)
            Case "StartupPath"
                baseFolder = Application.StartupPath
            Case Else
                baseFolder = "c:"
        End Select

        ' A leading backslash is dropped so that the join adds exactly one. Desktop with "\Photos"
        ' gives the desktop path followed by "\Photos".
        If Mid(subPath, 1, 1) = "\" Then
            subPath = Mid(subPath, 2, Len(subPath) - 1)
        End If
        folderPath = baseFolder & "\" & subPath

        If Not (Directory.Exists(folderPath)) Then
            AppState.IsDirty = True
            Return ""
        End If


        Return folderPath
    End Function

    Public Sub ShufflePlayOrder()

        ' Rebuilds _playOrder as the identity over the current list, so its length matches
        ' _imageFiles after every call. With two or fewer files the order stays sequential.
        ReDim _playOrder(_imageFiles.Length - 1)
        For Ix As Integer = 0 To _imageFiles.Length - 1
            _playOrder(Ix) = Ix
        Next

        If _imageFiles.Length <= 2 Then Exit Sub


        ' For a non-negative seed this gives 0 to 9, so ShuffleSeed + 1 stays inside the table.
        AppState.ShuffleSeed = AppState.ShuffleSeed Mod 10

        Dim x1 As Integer = _randomTable(AppState.ShuffleSeed)
        Dim x2 As Integer = _randomTable(AppState.ShuffleSeed + 1)
        Dim lastIndex As Integer = _imageFiles.Length - 1
        Dim w3, w4 As Integer
        Dim w1, w2 As Integer
        ' Two cursors start at table values picked by the seed and step through the table
        ' together, wrapping at 100. Each of the 1000 rounds swaps the two positions their next
        ' values point to, so the same seed and table give the same order.
        For Dr As Integer = 1 To 1000
            w3 = _randomTable(x1)
            w4 = _randomTable(x2)
            x1 = (x1 + 1) Mod 100
            x2 = (x2 + 1) Mod 100

            ' A table value v picks position Int(v / 100 * lastIndex). With 10 files, lastIndex is
            ' 9, and v = 50 gives Int(4.5) = 4. A round that picks the same position twice swaps
            ' nothing.
            w1 = CType(Int(_randomTable(x1) / 100 * lastIndex), Integer)
            w2 = CType(Int(_randomTable(x2) / 100 * lastIndex), Integer)
            If w1 <> w2 Then
                Dim W11, w22 As Integer
                W11 = _playOrder(w1)
                w22 = _playOrder(w2)

                _playOrder(w1) = w22
                _playOrder(w2) = W11
            End If

        Next

    End Sub

    Public Sub InitializeShuffleTable()
        Dim w1, w2, w3, w4 As Integer
        Static initialized As Boolean = False
        ' A second call shows a message and halts at Stop.
        If initialized = True Then MsgBox("乱数を2回設定してはいけません") : Stop
        initialized = True
        For dr As Integer = 0 To 100

            _randomTable(dr) = dr
        Next
        ' Rnd(1) * 100 truncated gives 0 to 99, so the swaps permute entries 0 to 99, and entry
        ' 100 keeps the value 100.
        For dr As Integer = 1 To 1000
            w1 = CType(Int(Rnd(1) * 100), Integer)
            w2 = CType(Int(Rnd(1) * 100), Integer)
            If w1 <> w2 Then
                w3 = _randomTable(w1)
                w4 = _randomTable(w2)
                _randomTable(w1) = w4
                _randomTable(w2) = w3

            End If

        Next

    End Sub

    ''' <summary>
    ''' Inverse of ComputeScaledPosition: maps a display point back to picture coordinates under the
    ''' same fitted, centered layout. Each size is first reduced by 1; a size of 1 becomes 0, and
    ''' the method then shows a message and returns with x and y unchanged.
    ''' </summary>
    Public Sub ComputeCenteredOffsets(ByRef x As Single, ByRef y As Single, ByVal srcX As Single, ByVal srcY As Single, ByVal displayWidth As Single, ByVal displayHeight As Single, ByVal imageWidth As Single, ByVal imageHeight As Single)

        displayWidth -= 1 : displayHeight -= 1 : imageWidth -= 1 : imageHeight -= 1

        If imageWidth = 0 Or imageHeight = 0 Or displayWidth = 0 Or displayHeight = 0 Then MsgBox("画像の大きさが０は計算できません") : Exit Sub

        Dim TDF As Single = displayWidth / displayHeight
        Dim PDF As Single = imageWidth / imageHeight
        Dim cT, cU As Single
        ' When the display is relatively narrower than the picture, the width governs and the
        ' vertical margin is subtracted. Otherwise the height governs and the horizontal margin is
        ' subtracted.
        If TDF <= PDF Then
            cT = (srcX) / displayWidth * imageWidth
            cU = (srcY) / displayWidth * imageWidth
            cU -= (displayHeight / displayWidth * imageWidth - imageHeight) / 2
        Else
            cT = srcX / displayHeight * imageHeight
            cU = srcY / displayHeight * imageHeight
            cT -= (displayWidth / displayHeight * imageHeight - imageWidth) / 2
        End If
        x = cT
        y = cU

        Exit Sub

    End Sub

    ''' <summary>
    ''' Maps a picture point to a display point, with the whole picture scaled to fit inside the
    ''' display and centered. Sizes are reduced by 1 first, and a size of 1 shows a message and
    ''' leaves x and y unchanged.
    ''' </summary>
    Public Sub ComputeScaledPosition(ByVal srcX As Single, ByVal srcY As Single, ByRef x As Single, ByRef y As Single, ByVal displayWidth As Single, ByVal displayHeight As Single, ByVal imageWidth As Single, ByVal imageHeight As Single)

        displayWidth -= 1 : displayHeight -= 1 : imageWidth -= 1 : imageHeight -= 1
        If imageWidth = 0 Or imageHeight = 0 Or displayWidth = 0 Or displayHeight = 0 Then MsgBox("画像の大きさが０は計算できません") : Exit Sub


        Dim cT As Single = srcX
        Dim cU As Single = srcY

        Dim TDF As Single = displayWidth / displayHeight
        Dim PDF As Single = imageWidth / imageHeight
        Dim xb, yb As Single
        ' When the width governs, the half-margin is added to the vertical coordinate before
        ' scaling by displayWidth / imageWidth. Otherwise it is added horizontally before scaling
        ' by displayHeight / imageHeight.
        If TDF <= PDF Then
            cU += (displayHeight / displayWidth * imageWidth - imageHeight) / 2
            xb = cT / imageWidth * displayWidth

            yb = cU / imageWidth * displayWidth

        Else
            cT += (displayWidth / displayHeight * imageHeight - imageWidth) / 2
            xb = cT / imageHeight * displayHeight

            yb = cU / imageHeight * displayHeight

        End If
        x = xb : y = yb
        Exit Sub

    End Sub

    Private Sub OnSoundChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SoundCheck.CheckedChanged

        ' SoundOn is stored even during loading; only the confirming sound is skipped then.
        AppState.SoundOn = SoundCheck.Checked
        If AppState.IsLoading Then Exit Sub
        If AppState.SoundOn Then
            If AppState.SoundOn Then My.Computer.Audio.PlaySystemSound(System.Media.SystemSounds.Asterisk)
        End If
    End Sub

    Private Sub OnStartupChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StartupCheck.CheckedChanged

        ' While loading, a change to the box is ignored. Otherwise the startup link is created or
        ' removed to match the box.
        If AppState.IsLoading Then Exit Sub


        AppState.AutoStart = StartupCheck.Checked
        If AppState.AutoStart Then
            CreateStartupShortcut()
            If AppState.SoundOn Then My.Computer.Audio.PlaySystemSound(System.Media.SystemSounds.Asterisk)
        Else
            DeleteStartupShortcut()
        End If

    End Sub

    Private Sub CreateStartupShortcut()
        Dim shortcutName, startupFolder, exePath, linkPath As String
        Dim nameLength As Integer

        exePath = Application.ExecutablePath
        startupFolder = Environment.GetFolderPath(System.Environment.SpecialFolder.Startup)
        ' The shortcut name is the executable's file name. For C:\x\tool.exe with StartupPath
        ' C:\x, nameLength is 9, and Mid from position 8 takes "tool.exe".
        nameLength = Len(exePath) - Len(Application.StartupPath)
        shortcutName = Mid(exePath, Len(Application.StartupPath) + 2, nameLength - 1)
        Dim shell As Object
        shell = CreateObject("WScript.Shell")


        ' This link name must match the one that HasStartupShortcut and DeleteStartupShortcut
        ' build with Path.GetFileName.
        linkPath = startupFolder & "\" & shortcutName & "の短切.lnk"

        ' An existing link is left untouched.
        If IO.File.Exists(linkPath) Then
            Exit Sub
        End If
        Dim shortcut As Object = shell.createshortcut(linkPath)
        shortcut.targetpath = exePath

        ' WindowStyle 1 opens the program in a normal window, and the working directory is the
        ' Startup folder.
        shortcut.windowstyle = 1
        shortcut.description = shortcutName & " ShortCut"
        shortcut.WorkingDirectory = startupFolder
        shortcut.save()


    End Sub

    Private Sub DeleteStartupShortcut()
        Dim exePath, shortcutName, linkPath As String
        exePath = Application.ExecutablePath
        linkPath = Environment.GetFolderPath(System.Environment.SpecialFolder.Startup)

        shortcutName = System.IO.Path.GetFileName(exePath)
        linkPath = linkPath & "\" & shortcutName & "の短切.lnk"


        If IO.File.Exists(linkPath) Then
            IO.File.Delete(linkPath)
        End If

    End Sub

    ''' <summary>
    ''' Builds the same link path as DeleteStartupShortcut and reports only whether that file
    ''' exists.
    ''' </summary>
    Private Function HasStartupShortcut() As Boolean
        Dim strFile As String
        Dim shortcutName, startupFolder As String
        Dim exePath As String

        exePath = Application.ExecutablePath
        startupFolder = Environment.GetFolderPath(System.Environment.SpecialFolder.Startup)
        shortcutName = System.IO.Path.GetFileName(exePath)
        strFile = startupFolder & "\" & shortcutName & "の短切.lnk"

        If System.IO.File.Exists(strFile) Then

            HasStartupShortcut = True

        Else
            HasStartupShortcut = False
        End If

        Return HasStartupShortcut

    End Function

    Private Sub OnResetClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ResetButton.Click

        If MsgBox("透け紙チェンジャーの設定をリセットしますか", MsgBoxStyle.YesNo) = MsgBoxResult.No Then Exit Sub
        SlideTimer.Enabled = False
        ' Every file directly in UserDataFolder is deleted, including any SaveCG.png. Then the
        ' startup link is removed, a new instance starts, and this one ends at once.
        Dim files As String() = System.IO.Directory.GetFiles(AppState.UserDataFolder)
        If files.Length <> 0 Then
            For Each file As String In files
                Kill(file)
            Next

        End If
        DeleteStartupShortcut()
        System.Diagnostics.Process.Start(Application.ExecutablePath)
        End

    End Sub

    Private Sub OnNextClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NextButton.Click
        ' A manual change runs the same chain as the timer, then restarts the countdown so the
        ' next automatic change is a full interval away.
        SelectNextImage()

        MeasureImageAlpha()
        RefreshDisplay()

        AppState.CountdownStart = CType(DateDiff(Microsoft.VisualBasic.DateInterval.Second, _baseTime, Now), Integer)
        AppState.ChangeDeadline = AppState.CountdownStart + AppState.ChangeInterval
        If AppState.SoundOn Then My.Computer.Audio.PlaySystemSound(System.Media.SystemSounds.Asterisk)

    End Sub

    Private Sub OnImageDragDrop(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles PreviewBox.DragDrop, FolderButton.DragDrop


        Dim extension As String
        Dim droppedPath, droppedLine As String
        Dim linkTarget, iconPath As String
        Dim targetExists As Boolean
        linkTarget = ""
        ' Only the first dropped item is used, and droppedPath ends up equal to that path.
        Dim FileList() As String = DirectCast(e.Data.GetData(DataFormats.FileDrop), String())
        If FileList Is Nothing OrElse FileList.Length = 0 Then Exit Sub
        droppedLine = FileList(0) & ControlChars.NewLine
        droppedPath = Mid(droppedLine, 1, Len(droppedLine) - 2)

        Dim target As String = droppedPath
        ' A dropped shortcut is followed only when its target exists as a file or folder;
        ' otherwise target stays the .lnk path.
        If System.IO.Path.GetExtension(target).ToLower() = ".lnk" Then
            ResolveShortcutTarget(target, linkTarget, iconPath, targetExists)

            If System.IO.File.Exists(linkTarget) Then
                target = linkTarget

            ElseIf System.IO.Directory.Exists(linkTarget) Then
                target = linkTarget

            End If
        End If

        ' A file narrows to its folder, so dropping a picture switches to the folder that holds
        ' it.
        If System.IO.File.Exists(target) Then
            target = System.IO.Path.GetDirectoryName(target)
        End If

        ChangeFolder("DragDrop", target)
        target = droppedPath

        ' A dropped picture, judged by the dropped path's own extension, then replaces the one
        ' ChangeFolder picked. A folder or shortcut drop keeps ChangeFolder's pick.
        If System.IO.Directory.Exists(target) Then Exit Sub
        extension = System.IO.Path.GetExtension(target).ToLower()
        If extension = ".jpg" Or extension = ".png" Or extension = ".bmp" Or extension = ".tif" Or extension = ".tiff" Or extension = ".gif" Then


            AppState.ImageBitmap = _imageLoader.LoadThumbnail(target)
            RefreshDisplay()
        End If

    End Sub

    Private Sub OnImageDragEnter(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles PreviewBox.DragEnter, FolderButton.DragEnter
        ' Any dragged data is accepted as a copy, and the drop handler filters it.
        e.Effect = DragDropEffects.Copy
    End Sub

    Private Sub OnRandomChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RandomCheck.CheckedChanged
        AppState.RandomOrder = Me.RandomCheck.Checked
        If AppState.IsLoading Then Exit Sub
        If AppState.RandomOrder Then
            If AppState.SoundOn Then My.Computer.Audio.PlaySystemSound(System.Media.SystemSounds.Asterisk)
        End If
    End Sub

    '起動時オプションで渡されたファイルやフォルダを表示する
    '2013/05/27改造
    Private Sub ProcessCommandLine(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim isImage As Boolean

        '2013/05/22追加
        Dim argument As String

        ' Command() returns the raw argument text. Surrounding double quotes are stripped, so
        ' "C:\x\a.jpg" in quotes becomes C:\x\a.jpg.
        argument = Command()
        If argument = "" Then Return


        Dim edgeChar As String = Mid(argument, 1, 1)

        If edgeChar = Chr(34) Then argument = Mid(argument, 2, Len(argument) - 1)
        edgeChar = Strings.Right(argument, 1)

        If edgeChar = Chr(34) Then argument = Strings.Left(argument, Len(argument) - 1)

        ' A shortcut is replaced by its target path, which may be a file or a folder.
        If System.IO.Path.GetExtension(argument).ToLower() = ".lnk" Then
            Dim linkTarget, iconPath As String
            Dim targetExists As Boolean
            linkTarget = ""
            iconPath = ""
            ResolveShortcutTarget(argument, linkTarget, iconPath, targetExists)
            argument = linkTarget
        End If

        If System.IO.Directory.Exists(argument) Then


            Dim firstImage As String
            firstImage = FindFirstImage(argument)
            ' A folder is replaced by its first picture file, and the sentinel × means that none
            ' was found.
            If firstImage = "×" Then
                ' ExitTimer ends the process 3 s after it is enabled, which closes the
                ' message unattended. The End below runs if the user dismisses the message
                ' first.
                ExitTimer.Enabled = True
                MsgBox("フォルダ内に画像を見つけられませんでした")
                End
            End If
            AppState.ImageFolder = argument
            argument = firstImage
            FolderLabel.Text = AppState.ImageFolder
        End If

        ' The type is decided by the last four characters, in three spellings each, so .jpeg and
        ' .tiff match through "jpeg" and "tiff".
        Dim lastFour As String = Strings.Right(argument, 4)

        Select Case lastFour
            Case ".bmp", ".Bmp", ".BMP"

                isImage = True
            Case ".jpg", ".Jpg", ".JPG"

                isImage = True
            Case "jpeg", "Jpeg", "JPEG"

                isImage = True
            Case ".png", ".Png", ".PNG"

                isImage = True
            Case "tiff", "Tiff", "TIFF"

                isImage = True
            Case ".tif", ".Tif", ".TIF"

                isImage = True
            Case ".gif", ".Gif", ".GIF"

                isImage = True
            Case Else

                ' For a file that is not an image, the message is shown and the enabled
                ' ExitTimer ends the program about 3 s later.
                ExitTimer.Enabled = True
                MsgBox("このﾌｧｲﾙは画像として認識できませんでした")


        End Select

        If isImage Then
            ' The picture's folder becomes current through ChangeFolder in DragDrop mode, which
            ' picks its first entry. The passed picture then replaces that pick, and
            ' _commandLineImage keeps the refresh on start from undoing it.
            AppState.ImageFolder = System.IO.Path.GetDirectoryName(argument)
            ChangeFolder("DragDrop", AppState.ImageFolder)
            _commandLineImage = True
            AppState.ImageBitmap = _imageLoader.LoadThumbnail(argument)
            ' A PNG copy goes to SaveCG.png, which LoadSavedImage shows and locks in on the next
            ' start.
            Dim sp As String
            sp = AppState.UserDataFolder & "\SaveCG.png"
            ' Bridge (README): GDI+ takes the path as it is, so "\" must be this system's separator.
            sp = sp.Replace("\", System.IO.Path.DirectorySeparatorChar)
            AppState.ImageBitmap.Save(sp, System.Drawing.Imaging.ImageFormat.Png)
            My.Computer.Audio.PlaySystemSound(System.Media.SystemSounds.Exclamation)

            If AppState.OsName = "XP" Then

                MsgBox("このソフトはXPには対応していません")
                End
            End If

        End If

    End Sub

    ''' <summary>
    ''' Returns the first file, in GetFiles order, whose extension exactly matches one of the listed
    ''' spellings, so a mixed case such as .JpG does not match. With no match it returns the
    ''' sentinel ×, which ProcessCommandLine tests for.
    ''' </summary>
    Private Function FindFirstImage(ByVal folder As String) As String
        Dim ext As String
        Dim files As String()
        Dim found As Boolean

        found = False

        files = System.IO.Directory.GetFiles(folder)

        For Each file As String In files
            ext = System.IO.Path.GetExtension(file)

            Select Case ext

                Case ".bmp", ".Bmp", ".BMP"
                    found = True

                Case ".jpg", ".Jpg", ".JPG"
                    found = True

                Case ".jpeg", ".Jpeg", ".JPEG"
                    found = True

                Case ".png", ".Png", ".PNG"
                    found = True

                Case ".tiff", ".Tiff", ".TIFF"
                    found = True

                Case ".tif", ".Tif", ".TIF"
                    found = True

                Case ".gif", ".Gif", ".GIF"
                    found = True

            End Select
            If found Then Return file

        Next

        If found = False Then
            Return "×"
        End If

    End Function

    ''' <summary>
    ''' Reads the major digit and the minor digit from OSVersion; 6.1.7601 gives 6 and 1, which
    ''' is Windows7. A two-digit major reads only its first digit and stays 不明. The label goes
    ''' into AppState.OsName, and XP ends the program.
    ''' </summary>
    Private Sub CheckOsVersion()
        Dim major, minor As Integer
        Dim versionName As String

        versionName = My.Computer.Info.OSVersion
        major = CType(Mid(versionName, 1, 1), Integer)
        minor = CInt(Val(Mid(versionName, 3, 1)))
        versionName = "不明"
        If major = 5 Then
            versionName = "XP"
        End If
        If major = 6 And minor = 0 Then
            versionName = "Vista"
        End If
        If major = 6 And minor = 1 Then
            versionName = "Windows7"
        End If
        If major = 6 And minor = 2 Then
            versionName = "Windows8"
        End If

        AppState.OsName = versionName
        If AppState.OsName = "XP" Then

            ExitTimer.Enabled = True
            MsgBox("このソフトはXPには対応していません")
            End
        End If
    End Sub

    ''' <summary>
    ''' Acts as a delayed exit: enabling ExitTimer ends the process on its first tick.
    ''' </summary>
    Private Sub OnExitTimerTick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExitTimer.Tick

        End

    End Sub
    ''' <summary>
    ''' Opens the shortcut through the WScript.Shell COM object, late bound, and reads its target
    ''' path and icon location into the ByRef outputs. targetExists tells whether the target is an
    ''' existing file or folder.
    ''' </summary>
    Public Sub ResolveShortcutTarget(ByVal shortcutPath As String, ByRef targetPath As String, ByRef iconPath As String, ByRef targetExists As Boolean)
        Dim shell As Object = CreateObject("WScript.Shell")

        Dim shortcut As Object

        shortcut = shell.createshortcut(shortcutPath)
        targetPath = CType(shortcut.targetpath, String)
        targetExists = False
        If System.IO.File.Exists(targetPath) Then
            targetExists = True
        ElseIf System.IO.Directory.Exists(targetPath) Then
            targetExists = True

        End If


        iconPath = shortcut.Iconlocation.ToString
        Dim iconText As String
        iconText = shortcut.Iconlocation.ToString()
        Dim nameLength As Integer
        nameLength = Len(iconText)
        ' Cuts the icon index after the last comma, so C:\x\app.exe,0 gives C:\x\app.exe. With
        ' no comma the string is kept whole. Setting position to 1 ends the backward scan.
        For position As Integer = Len(iconText) To 1 Step -1
            If Mid(iconText, position, 1) = "," Then
                nameLength = position - 1
                position = 1
            End If
        Next
        iconText = Mid(iconText, 1, nameLength)
        iconPath = iconText

    End Sub

    Private Sub FindFallbackFolder()

    End Sub

    ''' <summary>
    ''' Counts pictures by the same lower-cased extension set as LoadFileList. The count is stored
    ''' in _imageCount as well as returned, and OnFormLoad reads the field after calls whose result
    ''' it ignores. A missing or empty folder gives 0.
    ''' </summary>
    Private Function CountImages(ByVal folder As String) As Integer
        Dim extension As String
        _imageCount = 0
        If Not (System.IO.Directory.Exists(folder)) Then
            _imageCount = 0
            Return 0
        End If
        Dim files() As String = System.IO.Directory.GetFiles(folder)

        If files.Length = 0 Then
            _imageCount = 0
            Return 0
        End If
        For Each file As String In files

            extension = System.IO.Path.GetExtension(file).ToLower()
            If extension = ".jpg" Or extension = ".png" Or extension = ".bmp" Or extension = ".gif" Or extension = ".tif" Or extension = ".tiff" Then _imageCount += 1
        Next

        Return _imageCount

    End Function

    Private Sub OnPauseTimerTick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PauseTimer.Tick

        Static countdown As Integer = 0
        ' lastTick starts at the first tick's time, so that tick measures a gap of 0.
        Static lastTick As DateTime = Now
        Dim tm As DateTime = Now

        Dim te As Integer = CType(DateDiff(Microsoft.VisualBasic.DateInterval.Second, lastTick, tm), Integer)

        lastTick = tm

        ' A gap of more than 4 s between ticks starts a 20-tick countdown. Another long gap during
        ' the countdown restarts it at 20.
        If te > 4 Then countdown = 20

        If countdown > 0 Then

            countdown -= 1
            ' With 20 set on the detecting tick, the overlay hides on the 15th tick and is redrawn
            ' and shown on the 20th.
            If countdown = 5 Then AppState.TransparentWindow.Hide()
            If countdown = 0 Then
                RefreshDisplay()
                AppState.TransparentWindow.Show()
                ' After the redraw, the window stays visible only while the overlay setting is on.
                If AppState.ShowOverlay Then Exit Sub
                AppState.TransparentWindow.Hide()
            End If
        End If

    End Sub
End Class

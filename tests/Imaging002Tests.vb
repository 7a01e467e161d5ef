' Tests the picture overlay program, mostly by driving its MainForm in the test process.
' StartImaging resets the shared AppState to what a new process would have, shows the form and
' stops its exit timer; Finish releases the single-instance mutex, disposes the form and hides the
' overlay. Pictures are 80x60 PNGs that MakePictures writes into a fresh HOME. Assertions read
' pixels of AppState.ImageBitmap, the picture as loaded, and of AppState.CurrentBitmap, the
' overlay laid over the working area, as well as lines of the settings file that Settings writes.
' A few tests start the exe as a process and work it through XDo and window lookups.
Imports Imaging

''' <summary>透け紙Changer.exe (002_Imaging), on 80x60 pictures that the tests make: left half in a colour, right half white.</summary>
Public Class Imaging002Tests
    Private ReadOnly Exe As String = Path.Combine(HelperFolder, "透け紙Changer.exe")
    ''' <summary>
    ''' ARGB of the white right half, compared with overlay pixels that must fall in that half.
    ''' </summary>
    Private Shared ReadOnly White As Integer = Color.White.ToArgb()

    ''' <summary>
    ''' Writes p0.png, p1.png and so on, one for each colour in order, and returns the folder so a
    ''' call can be nested. For example, Red, Lime, Blue gives a red p0, a lime p1 and a blue p2.
    ''' </summary>
    Private Shared Function MakePictures(folder As String, ParamArray colours() As Color) As String
        Directory.CreateDirectory(folder)
        For i As Integer = 0 To colours.Length - 1
            Using b As New Bitmap(80, 60), g As Graphics = Graphics.FromImage(b)
                g.Clear(colours(i))
                ' Columns 40 to 79 become white, so pixel (0, 0) always reads the picture's own
                ' colour and any x of 40 or more reads white.
                g.FillRectangle(Brushes.White, 40, 0, 40, 60)
                b.Save(Path.Combine(folder, "p" & i & ".png"), System.Drawing.Imaging.ImageFormat.Png)
            End Using
        Next
        Return folder
    End Function

    ''' <summary>A fresh HOME whose My Pictures holds a red, a green and a blue picture.</summary>
    Private Shared Function NewHomeWithPictures() As String
        Dim home As String = NewHome()
        MakePictures(Path.Combine(home, "Pictures"), Color.Red, Color.Lime, Color.Blue)
        Return home
    End Function

    ''' <summary>The start form as the program makes it (My.Forms.MainForm), loaded, with the shared state of a new process.</summary>
    Private Shared Function StartImaging() As MainForm
        AppState.UserDataFolder = AppData()
        AppState.Settings = New SettingsFile()
        ' These flags are set on every start because AppState is shared and keeps the values left
        ' by an earlier test.
        AppState.IsLoading = True : AppState.ShowOverlay = True : AppState.IsBusy = False : AppState.RefreshOnStart = False
        Dim form As MainForm = Global.Imaging.My.MyProject.Forms.MainForm
        ' Load reads the command line, here the test host's, which is no picture: the program says
        ' so in a message box, and ends 3 s later as it does for any such file, unless that is stopped.
        AnswerSoon(DialogResult.OK)
        form.Show()
        form.ExitTimer.Enabled = False
        Return form
    End Function

    Private Shared Sub Finish(form As MainForm)
        ' ReleaseMutex must run on the thread that holds the mutex, which here is the test thread
        ' that showed the form.
        form._singleInstanceMutex.ReleaseMutex()
        form.Dispose()
        AppState.TransparentWindow.Hide()   ' the overlay would lie over the windows of later tests
        Application.DoEvents()          ' their windows go now, not under a later test's clicks
    End Sub

    Private Shared ReadOnly Property DataFolder As String
        Get
            Return Path.Combine(AppData(), "Galrero", "透け紙Changer")
        End Get
    End Property

    Private Shared Function Settings() As String()
        AppState.Settings.WriteFile()
        Return File.ReadAllLines(Path.Combine(DataFolder, "透け紙Changer.dat"))
    End Function

    ''' <summary>
    ''' ARGB of one overlay pixel, to compare with the picture's colour or with White.
    ''' </summary>
    Private Shared Function Overlay(x As Integer, y As Integer) As Integer
        Return AppState.CurrentBitmap.GetPixel(x, y).ToArgb()
    End Function

    <Fact>
    Public Sub StartShowsAPictureOfMyPicturesAndWritesSettings()
        Dim pictures As String = Path.Combine(NewHomeWithPictures(), "Pictures")
        Dim form As MainForm = StartImaging()
        Try
            Dim lines() As String = File.ReadAllLines(Path.Combine(DataFolder, "透け紙Changer.dat"))
            Assert.Equal(pictures, lines(1))
            Assert.Equal(pictures, form.FolderLabel.Text)
            Assert.True(File.Exists(Path.Combine(AppData(), "Galrero", "DragDrop", "透け紙ChangerF.dat")))
            Assert.Equal(80, form.PreviewBox.Image.Width)
            ' The overlay is as wide as the working area, not the 80-pixel picture.
            Assert.Equal(My.Computer.Screen.WorkingArea.Width, AppState.CurrentBitmap.Width)
            Assert.Equal(100, AppState.OverlayAlpha)   ' an opaque picture at the bar's 100 %, capped at 100
        Finally
            Finish(form)
        End Try
    End Sub

    <Fact>
    Public Sub SixFitModesLayThePictureOverTheWorkingArea()
        NewHomeWithPictures()
        Dim form As MainForm = StartImaging()
        Try
            ' Which of the three pictures appears first is not fixed, so its colour is read back
            ' rather than assumed.
            Dim colour As Integer = AppState.ImageBitmap.GetPixel(0, 0).ToArgb()
            ' 80x60 on 1280x1024
            form.FitWidthRadio.Checked = True        ' 1280x960, a see-through strip above and below
            ' Worked numbers for width fit: 1280/80 = 16, and 60 × 16 = 960, leaving (1024 −
            ' 960)/2 = 32 rows clear at top and bottom. Row 10 is therefore transparent, and x 320
            ' lies in the coloured half, which ends at 639.
            Assert.Equal(1, AppState.FitMode)
            Assert.Equal(0, AppState.CurrentBitmap.GetPixel(320, 10).A)
            Assert.Equal(colour, Overlay(320, 512))
            form.FitHeightRadio.Checked = True       ' 1365x1024, cut at the sides
            ' For height fit, 1024/60 is about 17.07, which gives 1365 wide with about 42 px cut
            ' on each side. The coloured half still covers x 10, and the right edge is white.
            Assert.Equal(colour, Overlay(10, 10))
            Assert.Equal(White, Overlay(1270, 1010))
            form.StretchRadio.Checked = True         ' 1280x1024
            Assert.Equal(colour, Overlay(12, 12))
            Assert.Equal(colour, Overlay(100, 10))
            Assert.Equal(White, Overlay(1267, 1011))
            ' The tiles line up with the centred copy. (1280 − 80)/2 = 600 and 600 mod 80 = 40,
            ' giving a start at −40. (1024 − 60)/2 = 482 and 482 mod 60 = 2, giving a start at
            ' −58. Columns 0–39 are then the white half of the first tile and 40–79 are colour.
            form.TileRadio.Checked = True            ' tiles from (-40, -58)
            Assert.Equal(White, Overlay(100, 10))
            Assert.Equal(colour, Overlay(50, 10))
            form.CenterRadio.Checked = True          ' native size at (600, 482)
            ' Centred at 600, the colour covers x 600–639 and white covers 640–679; (10, 10) lies
            ' outside the picture and is transparent.
            Assert.Equal(colour, Overlay(620, 500))
            Assert.Equal(White, Overlay(660, 500))
            Assert.Equal(0, AppState.CurrentBitmap.GetPixel(10, 10).A)
            ' 80/60 is wider than 1280/1024, so width limits the fill. The picture is placed as in
            ' width fit, with clear strips above and below.
            form.FillRadio.Checked = True            ' the whole picture, as large as fits
            Assert.Equal(6, AppState.FitMode)
            Assert.Equal(0, AppState.CurrentBitmap.GetPixel(320, 10).A)
            Assert.Equal(colour, Overlay(12, 512))
            Assert.Equal(White, Overlay(1267, 512))
        Finally
            Finish(form)
        End Try
    End Sub

    <Fact>
    Public Sub TransparencyBarSetsTheOverlayAlpha()
        NewHomeWithPictures()
        Dim form As MainForm = StartImaging()
        Try
            form.TransparencyBar.Value = 20
            ' Setting Value does not raise the bar's Scroll event, so the scroll handler is called
            ' here with the new value.
            Invoke(form, "OnTransparencyScroll", form.TransparencyBar, New ScrollEventArgs(ScrollEventType.ThumbPosition, 20))
            Assert.Equal(51, AppState.OverlayAlpha)     ' 255 * 20 %
            Assert.Equal("20", Settings()(6))
        Finally
            Finish(form)
        End Try
    End Sub

    <Fact>
    Public Sub ShowCheckBoxShowsAndHidesTheOverlay()
        NewHomeWithPictures()
        Dim form As MainForm = StartImaging()
        Try
            Assert.True(AppState.TransparentWindow.Visible)
            ' Unchecking hides the overlay window and disables the options panel; checking again
            ' restores both.
            form.ShowCheck.Checked = False
            Assert.False(AppState.TransparentWindow.Visible)
            Assert.False(form.OptionsPanel.Enabled)
            form.ShowCheck.Checked = True
            Assert.True(AppState.TransparentWindow.Visible)
            Assert.True(form.OptionsPanel.Enabled)
        Finally
            Finish(form)
        End Try
    End Sub

    <Fact>
    Public Sub TimedChangeCountsDownAndChangesThePicture()
        NewHomeWithPictures()
        Dim form As MainForm = StartImaging()
        Try
            ' The list item is written with full-width digits, and choosing it sets a 10-second
            ' interval.
            form.IntervalCombo.SelectedItem = "１０秒"
            Assert.Equal(10, AppState.ChangeInterval)
            Invoke(form, "OnSlideTimerTick", form, EventArgs.Empty)
            ' Whether the clock second has turned since the interval was set decides between 10
            ' and 9.
            Assert.Matches("あと(10|9)秒$", form.CountdownLabel.Text)
            Dim before As Integer = AppState.ImageIndex
            AppState.ChangeDeadline = AppState.CurrentSecond               ' the deadline is reached
            Invoke(form, "OnSlideTimerTick", form, EventArgs.Empty)
            ' Reaching the deadline moves to the next of the three pictures, wrapping past the
            ' last.
            Assert.Equal((before + 1) Mod 3, AppState.ImageIndex)
            form.AutoChangeCheck.Checked = False              ' the countdown holds
            Dim deadline As Integer = AppState.ChangeDeadline
            Invoke(form, "OnSlideTimerTick", form, EventArgs.Empty)
            ' With automatic change off, each tick pushes the deadline one second on, so the
            ' countdown stands still and the picture stays.
            Assert.Equal(deadline + 1, AppState.ChangeDeadline)
            Assert.Equal((before + 1) Mod 3, AppState.ImageIndex)
        Finally
            Finish(form)
        End Try
    End Sub

    <Fact>
    Public Sub NextShowsAnotherPicture()
        NewHomeWithPictures()
        Dim form As MainForm = StartImaging()
        Try
            Dim shown As Integer = AppState.ImageBitmap.GetPixel(0, 0).ToArgb()
            form.NextButton.PerformClick()
            ' The three pictures have different colours, so a new picture shows as a new pixel
            ' value, and the preview box must show the same picture.
            Assert.NotEqual(shown, AppState.ImageBitmap.GetPixel(0, 0).ToArgb())
            Assert.Equal(AppState.ImageBitmap.GetPixel(0, 0).ToArgb(), CType(form.PreviewBox.Image, Bitmap).GetPixel(0, 0).ToArgb())
        Finally
            Finish(form)
        End Try
    End Sub

    <Fact>
    Public Sub RandomOrderFollowsTheShuffledTableAndReshufflesAtTheEnd()
        NewHomeWithPictures()
        Dim form As MainForm = StartImaging()
        Try
            form.RandomCheck.Checked = False
            Invoke(form, "OnNextClick", form, EventArgs.Empty)
            ' With random order off, the status line shows the same index after "count =" and
            ' after "c1=".
            Assert.Contains("count =" & AppState.ImageIndex & "  c1=" & AppState.ImageIndex & " ", form.StatusLabel.Text)
            form.RandomCheck.Checked = True
            AppState.ImageIndex = 2                          ' the last of three
            Invoke(form, "OnNextClick", form, EventArgs.Empty)
            ' Going past the last picture in random order wraps to 0, turns the folder button
            ' yellow and starts a new table, whose first entry the status line shows.
            Assert.Equal(0, AppState.ImageIndex)
            Assert.Equal(Color.Yellow, form.FolderButton.BackColor)
            Dim order() As Integer = CType(GetField(form, "_playOrder"), Integer())
            Assert.Contains("c1=" & order(0) & " ", form.StatusLabel.Text)
        Finally
            Finish(form)
        End Try
    End Sub

    <Fact>
    Public Sub RefreshOnStartMovesToTheNextPictureAtTheNextStart()
        NewHomeWithPictures()
        Dim form As MainForm = StartImaging()
        form.RefreshOnStartCheck.Checked = True
        ' Turning on refresh at start also turns automatic change off.
        Assert.False(form.AutoChangeCheck.Checked)
        Dim stored As Integer = AppState.ImageIndex
        ' Writes the settings with the stored index, so the next start reads them.
        Settings()
        Finish(form)
        form = StartImaging()
        Try
            Assert.True(form.RefreshOnStartCheck.Checked)
            Assert.Equal((stored + 2) Mod 3, AppState.ImageIndex)   ' each start takes the next picture, and 2 s later one more
        Finally
            Finish(form)
        End Try
    End Sub

    <Fact>
    Public Sub FolderChangesByDialogAndOnlyToAFolderWithPictures()
        Dim home As String = NewHomeWithPictures()
        ' Other holds a single black picture, and Empty holds only a text file.
        Dim other As String = MakePictures(Path.Combine(home, "Other"), Color.Black)
        Dim empty As String = Path.Combine(home, "Empty")
        Directory.CreateDirectory(empty)
        File.WriteAllText(Path.Combine(empty, "note.txt"), "")
        Dim form As MainForm = StartImaging()
        Try
            form.FolderDialog.SelectedPath = other
            AnswerSoon(DialogResult.OK)
            form.FolderButton.PerformClick()
            Assert.Equal(other, form.FolderLabel.Text)
            Assert.Equal(Color.Black.ToArgb(), AppState.ImageBitmap.GetPixel(0, 0).ToArgb())
            form.FolderDialog.SelectedPath = empty            ' no pictures: the program says so and asks again
            ' The answers go in turn to the folder dialog, the no-pictures message and the dialog
            ' shown again, which is cancelled, so the folder stays Other.
            AnswerSoon(DialogResult.OK, DialogResult.OK, DialogResult.Cancel)
            form.FolderButton.PerformClick()
            Assert.Equal(other, form.FolderLabel.Text)
        Finally
            Finish(form)
        End Try
    End Sub

    ''' <summary>
    ''' Builds a file-drop payload for one path and calls the drop handler directly, with the
    ''' preview box as sender, because no real drag takes place.
    ''' </summary>
    Private Shared Sub Drop(form As MainForm, path As String)
        Dim data As New DataObject(DataFormats.FileDrop, New String() {path})
        Invoke(form, "OnImageDragDrop", form.PreviewBox, New DragEventArgs(data, 0, 0, 0, DragDropEffects.Copy, DragDropEffects.Copy))
    End Sub

    <Fact>
    Public Sub DroppingAFolderAnImageOrAShortcutChangesTheFolder()
        Dim home As String = NewHomeWithPictures()
        Dim black As String = MakePictures(Path.Combine(home, "Black"), Color.Black)
        Dim two As String = MakePictures(Path.Combine(home, "Two"), Color.Yellow, Color.Cyan)
        Dim linked As String = MakePictures(Path.Combine(home, "Linked"), Color.Magenta)
        Dim link As String = Path.Combine(home, "Linked.lnk")
        ' The shortcut is made through the WScript.Shell COM object, with its target set to the
        ' Linked folder.
        Dim shortcut As Object = CreateObject("WScript.Shell").CreateShortcut(link)
        shortcut.TargetPath = linked
        shortcut.Save()
        Dim form As MainForm = StartImaging()
        Try
            Drop(form, black)
            Assert.Equal(black, form.FolderLabel.Text)
            Assert.Equal(Color.Black.ToArgb(), AppState.ImageBitmap.GetPixel(0, 0).ToArgb())
            ' Two holds a yellow p0 and a cyan p1. Cyan after the drop shows that the dropped file
            ' itself is displayed, not the folder's first picture.
            Drop(form, Path.Combine(two, "p1.png"))        ' the image itself is shown
            Assert.Equal(two, AppState.ImageFolder)
            Assert.Equal(Color.Cyan.ToArgb(), AppState.ImageBitmap.GetPixel(0, 0).ToArgb())
            ' A dropped shortcut leads to its target folder, whose only picture is magenta.
            Drop(form, link)
            Assert.Equal(linked, form.FolderLabel.Text)
            Assert.Equal(Color.Magenta.ToArgb(), AppState.ImageBitmap.GetPixel(0, 0).ToArgb())
        Finally
            Finish(form)
        End Try
    End Sub

    <Fact>
    Public Sub SoundOptionIsKept()
        NewHomeWithPictures()
        Dim form As MainForm = StartImaging()
        Try
            Assert.True(form.SoundCheck.Checked)
            form.SoundCheck.Checked = False
            Assert.False(AppState.SoundOn)
            Assert.Equal("False", Settings()(8))
        Finally
            Finish(form)
        End Try
    End Sub

    <Fact>
    Public Sub AutoStartMakesAndRemovesTheStartupShortcut()
        NewHomeWithPictures()
        Dim form As MainForm = StartImaging()
        Try
            ' Mono has no Startup folder (""): the link is made at the root, where 006 and 012 look for it too.
            Dim link As String = "/" & Path.GetFileName(Application.ExecutablePath) & "の短切.lnk"
            form.StartupCheck.Checked = True
            Assert.True(File.Exists(link))
            Assert.Equal(Application.ExecutablePath, CStr(CreateObject("WScript.Shell").CreateShortcut(link).TargetPath))
            ' The program's own check, a private method, must also find the shortcut it has just
            ' made.
            Assert.True(CBool(Invoke(form, "HasStartupShortcut")))
            form.StartupCheck.Checked = False
            Assert.False(File.Exists(link))
        Finally
            Finish(form)
        End Try
    End Sub

    <Fact>
    Public Sub MissingFolderShowsThePlaceholder()
        Dim empty As String = Path.Combine(NewHomeWithPictures(), "Empty")
        Directory.CreateDirectory(empty)
        Dim form As MainForm = StartImaging()
        ' Stores a folder with no pictures, so the next start finds nothing to show.
        AppState.ImageFolder = empty
        Settings()
        Finish(form)
        form = StartImaging()
        Try
            ' With no picture, an 800-wide placeholder is shown, red at its centre (400, 300), and
            ' the folder button turns yellow.
            Assert.Equal(800, AppState.ImageBitmap.Width)
            Assert.Equal(Color.Red.ToArgb(), AppState.ImageBitmap.GetPixel(400, 300).ToArgb())
            Assert.Equal(Color.Yellow, form.FolderButton.BackColor)
        Finally
            Finish(form)
        End Try
    End Sub

    <Fact>
    Public Sub FolderWithACommaIsKeptForTheNextStart()
        ' The folder name holds a comma, and it must come back whole from the written settings at
        ' the next start.
        Dim folder As String = MakePictures(Path.Combine(NewHomeWithPictures(), "a,b"), Color.Black)
        Dim form As MainForm = StartImaging()
        AppState.ImageFolder = folder
        Settings()
        Finish(form)
        form = StartImaging()
        Try
            Assert.Equal(folder, form.FolderLabel.Text)
        Finally
            Finish(form)
        End Try
    End Sub

    <Fact>
    Public Sub ClosePromptYesExitsAndNoMinimizes()
        NewHomeWithPictures()
        Using New WindowManager()
            Dim form As MainForm = StartImaging()
            form.WindowState = FormWindowState.Normal
            ' Window state changes are polled through WindowManager.WaitFor, not checked at once.
            Assert.True(WindowManager.WaitFor(Function() form.WindowState = FormWindowState.Normal))
            AnswerSoon(DialogResult.No)
            form.Close()
            ' Answering No to the close prompt leaves the form alive, and the form is then
            ' minimised.
            Assert.False(form.IsDisposed)
            Assert.True(WindowManager.WaitFor(Function() form.WindowState = FormWindowState.Minimized))
            form.WindowState = FormWindowState.Normal
            WindowManager.WaitFor(Function() form.WindowState = FormWindowState.Normal)
            form.AutoChangeCheck.Checked = False
            AnswerSoon(DialogResult.Yes)
            form.Close()
            ' Close has already disposed the form, so Finish is not used; the mutex and the
            ' overlay are dealt with one by one.
            form._singleInstanceMutex.ReleaseMutex()
            Assert.True(form.IsDisposed)
            ' The drag-and-drop file that the start creates is removed on exit.
            Assert.False(File.Exists(Path.Combine(AppData(), "Galrero", "DragDrop", "透け紙ChangerF.dat")))
            Assert.Equal("False", File.ReadAllLines(Path.Combine(DataFolder, "透け紙Changer.dat"))(7)) ' the settings are written
            AppState.TransparentWindow.Hide()
        End Using
    End Sub

    <Fact>
    Public Sub SettingsWindowMinimizesAfter15SecondsThenAfterAnIdleMinute()
        NewHomeWithPictures()
        Using New WindowManager()
            Dim form As MainForm = StartImaging()
            Try
                form.WindowState = FormWindowState.Normal
                WindowManager.WaitFor(Function() form.WindowState = FormWindowState.Normal)
                Invoke(form, "OnSlideTimerTick", form, EventArgs.Empty)
                ' Just after the start the idle time is short, so a tick leaves the window open.
                Assert.Equal(FormWindowState.Normal, form.WindowState)
                ' An idle time of 16 s is past the first 15-second limit, so the next tick
                ' minimises the window.
                AppState.IdleSince = Now.AddSeconds(-16)
                Invoke(form, "OnSlideTimerTick", form, EventArgs.Empty)
                Assert.True(WindowManager.WaitFor(Function() form.WindowState = FormWindowState.Minimized))
                form.WindowState = FormWindowState.Normal         ' after that, a minute without the mouse
                WindowManager.WaitFor(Function() form.WindowState = FormWindowState.Normal)
                Invoke(form, "OnSlideTimerTick", form, EventArgs.Empty)
                ' After the first minimise, 30 s idle is no longer enough; only the 61 s below is.
                AppState.IdleSince = Now.AddSeconds(-30)
                Invoke(form, "OnSlideTimerTick", form, EventArgs.Empty)
                Assert.Equal(FormWindowState.Normal, form.WindowState)
                AppState.IdleSince = Now.AddSeconds(-61)
                Invoke(form, "OnSlideTimerTick", form, EventArgs.Empty)
                Assert.True(WindowManager.WaitFor(Function() form.WindowState = FormWindowState.Minimized))
            Finally
                Finish(form)
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub ImageOrFolderArgumentIsShownAndKeptForTheNextStart()
        Dim home As String = NewHomeWithPictures()
        ' The program writes the picture it shows to this file, and the test reads the file back.
        Dim saved As String = Path.Combine(DataFolder, "SaveCG.png")
        Dim picture As String = Path.Combine(MakePictures(Path.Combine(home, "Arg"), Color.Black), "p0.png")
        Dim folder As String = MakePictures(Path.Combine(home, "Folder"), Color.Yellow)
        ' Each argument is paired with the colour it must show: a single picture gives black, and
        ' a folder whose only picture is yellow gives yellow.
        For Each argument As KeyValuePair(Of String, Color) In {New KeyValuePair(Of String, Color)(picture, Color.Black), New KeyValuePair(Of String, Color)(folder, Color.Yellow)}
            ' The old file is deleted so the wait below can only be satisfied by this run's file.
            If File.Exists(saved) Then File.Delete(saved)
            Using p As Process = StartExe(Exe, """" & argument.Key & """", home)
                Dim until As Date = Now.AddSeconds(20)
                ' Polls for up to 20 s for the file to appear.
                Do Until File.Exists(saved) OrElse Now > until
                    Threading.Thread.Sleep(200)
                Loop
                ' A further 0.5 s passes before the kill, so the file can be finished before it is
                ' read.
                Threading.Thread.Sleep(500)
                p.Kill()
            End Using
            Using b As New Bitmap(saved)
                Assert.Equal(argument.Value.ToArgb(), b.GetPixel(0, 0).ToArgb())
            End Using
        Next
    End Sub

    <Fact>
    Public Sub ResetDeletesTheDataAndStartsAgain()
        Dim home As String = NewHomeWithPictures()
        ' A flag file in AppData. Once it exists, the start that follows the reset answers the
        ' self-test into it.
        Dim flag As String = Path.Combine(AppData(), "TestFile.Flag")
        Dim other As String = Path.Combine(DataFolder, "other.dat")
        ' Windows of that name that already exist are collected so that FindWindow skips them and
        ' finds the program's button.
        Dim others As List(Of String) = WindowsNamed("リセット") ' this process's (012's ResetButton)
        Using p As Process = StartExe(Exe, "", home)
            Try
                Threading.Thread.Sleep(5000)
                ' A stray data file that the reset must delete.
                File.WriteAllText(other, "")
                File.WriteAllText(flag, "")                   ' the new start answers the self-test and ends
                Dim window As String = FindWindow("透け紙チェンジャー.")
                XDo("windowsize " & window & " 1000 1000")   ' the fallback fonts grow the controls past the window
                Threading.Thread.Sleep(1000)
                XDo("windowraise " & window)                   ' above the overlay, which is not click-through here
                Dim resetUntil As Date = Now.AddSeconds(20)
                Do                                             ' again where a loaded display lost the click or the key
                    ' Clicks the reset button and then confirms with Return, repeating until the
                    ' process ends or 20 s have passed.
                    XDo("mousemove --window " & FindWindow("リセット", others) & " 10 10 click 1")
                    Threading.Thread.Sleep(1500)
                    XDo("key Return")                          ' はい
                Loop Until p.WaitForExit(5000) OrElse Now > resetUntil
                Assert.True(p.HasExited, "リセット ends the program")
            Finally
                ' A process still running after the loop is killed, so it does not outlive the
                ' test.
                If Not p.HasExited Then p.Kill()
                XDo("mousemove 640 512")    ' back where the display starts it, for later tests
            End Try
        End Using
        Assert.False(File.Exists(other))
        Dim until As Date = Now.AddSeconds(20)
        ' The process restarted by the reset writes its exe name into the flag file; this waits up
        ' to 20 s for it.
        Do Until File.ReadAllText(flag) <> "" OrElse Now > until
            Threading.Thread.Sleep(200)
        Loop
        Assert.Equal("透け紙Changer.exe", File.ReadAllText(flag).Trim())
    End Sub

    <Fact>
    Public Sub SelfTestAnswersWithItsExeName()
        Assert.Equal("透け紙Changer.exe", SelfTestAnswer(Exe, NewHome()).Trim())
    End Sub
End Class

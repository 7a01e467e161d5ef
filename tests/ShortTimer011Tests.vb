' Tests the round countdown timer in two ways. One runs the exe with a fresh HOME and drives its
' windows with xdotool. The other loads the form's default instance in this process, calls its
' private handlers by name and reads its fields. TimerHome must run first in every test, because
' it sets the shared StoragePaths paths that the form reads and writes and that the assertions
' read back under home/.config/Galrero/DragDrop. LoadClock sets the command line before showing
' the form, and StartTimer finds the new window by comparing window ids before and after the
' start.
Imports System.Reflection
Imports FileProperties

''' <summary>短時間タイマー.exe (011_FileProperties): the round countdown dial.</summary>
Public Class ShortTimer011Tests
    Private ReadOnly Exe As String = Path.Combine(HelperFolder, "短時間タイマー.exe")

    ''' <summary>
    ''' A fresh HOME for the timer: its media folders, and the link through which libgdiplus, which
    ''' takes the dial picture's path as written with "\", reaches the file that Mono's IO makes.
    ''' The part's paths are set from it, as the program sets them at its start.
    ''' </summary>
    Private Function TimerHome() As String
        Dim home As String = NewHome()
        Directory.CreateDirectory(Path.Combine(home, "Pictures"))
        Directory.CreateDirectory(Path.Combine(home, "Music"))
        ' ln runs with no shell, so $H is replaced in VB. The link sits in home under a name that
        ' contains the backslashes literally, and its relative target is resolved from home, so
        ' opening home/.config\Galrero\DragDrop\Timer画像.png reaches the real picture.
        Process.Start("ln", "-s "".config/Galrero/DragDrop/Timer画像.png"" ""$H/.config\Galrero\DragDrop\Timer画像.png""".Replace("$H", home)).WaitForExit()
        ' StoragePaths is shared state that each call overwrites; tests that ignore the returned
        ' home still rely on these paths pointing into the newest HOME.
        StoragePaths.AppDataFolder = AppData()
        ' The paths are joined with backslashes, as the program's own paths are, not with
        ' Path.Combine.
        StoragePaths.DragDropFolder = StoragePaths.AppDataFolder + "\Galrero\DragDrop"
        StoragePaths.TimerImagePath = StoragePaths.DragDropFolder & "\Timer画像.png"
        StoragePaths.TimerSoundPath = StoragePaths.DragDropFolder & "\Timer終了音.wav"
        Return home
    End Function

    ''' <summary>The default instance of ClockForm, shown with the given command line, as the program starts it.</summary>
    Private Function LoadClock(commandLine As String) As ClockForm
        ' Set before the form is fetched and shown, so the form's start-up sees this command line.
        StoragePaths.CommandLine = commandLine
        Dim project As Type = GetType(ClockForm).Assembly.GetType("My.MyProject")
        ' My.MyProject.Forms is Friend, hence the NonPublic flag. Reading its ClockForm property
        ' yields the default instance, and Visual Basic creates a new one after the last was
        ' disposed, so each Using block gets a fresh form.
        Dim forms As Object = project.GetProperty("Forms", BindingFlags.Static Or BindingFlags.NonPublic).GetValue(Nothing)
        Dim form As ClockForm = CType(forms.GetType().GetProperty("ClockForm").GetValue(forms), ClockForm)
        ' After Show, the dial picture and end sound are expected in the DragDrop folder, which
        ' the assertions read at once.
        form.Show()
        Return form
    End Function

    Private Shared Function Mouse(x As Integer, y As Integer) As MouseEventArgs
        ' A single left click with no wheel delta.
        Return New MouseEventArgs(MouseButtons.Left, 1, x, y, 0)
    End Function

    ''' <summary>Presses on the dial at (x1, y1) and drags to (x2, y2).</summary>
    Private Shared Sub Drag(form As ClockForm, x1 As Integer, y1 As Integer, x2 As Integer, y2 As Integer)
        ' No MouseUp follows, so the assertions read the state that the move leaves.
        Invoke(form, "ClockPicture_MouseDown", form.ClockPicture, Mouse(x1, y1))
        Invoke(form, "ClockPicture_MouseMove", form.ClockPicture, Mouse(x2, y2))
    End Sub

    Private Shared Function WriteWav(filePath As String) As Byte()
        ' 8000 zero bytes, which is one second of 8-bit mono samples at the 8000 Hz rate written
        ' below.
        Dim data(7999) As Byte
        Using w As New BinaryWriter(File.Create(filePath))
            ' This is a 44-byte PCM header. The RIFF size is 36 + 8000 = 8036, followed by a
            ' 16-byte fmt chunk with format 1, one channel, 8000 samples/s, 8000 bytes/s, block
            ' align 1 and 8 bits. The char arrays are ASCII, so each char takes one byte.
            w.Write("RIFF".ToCharArray()) : w.Write(36 + data.Length) : w.Write("WAVEfmt ".ToCharArray())
            w.Write(16) : w.Write(CShort(1)) : w.Write(CShort(1)) : w.Write(8000) : w.Write(8000) : w.Write(CShort(1)) : w.Write(CShort(8))
            w.Write("data".ToCharArray()) : w.Write(data.Length) : w.Write(data)
        End Using
        ' The bytes are read back so callers can compare the program's copy with them byte for
        ' byte.
        Return File.ReadAllBytes(filePath)
    End Function

    ''' <summary>Starts the timer and returns it with its top-level window (titled 短時間Timer until it runs).</summary>
    Private Function StartTimer(home As String, ByRef window As String) As Process
        ' Timer$ is a regular expression for names ending in Timer, so only such visible windows
        ' are listed; empty output splits into one empty string.
        Dim before As String() = XOut("search --onlyvisible --name Timer$").Trim().Split(CChar(vbLf))
        Dim p As Process = StartExe(Exe, "", home)
        ' Polls up to 100 times at 200 ms, about 20 s. window stays Nothing if no new id appears,
        ' which StartShowsTheDial checks.
        For i As Integer = 1 To 100
            Threading.Thread.Sleep(200)
            ' Empty entries are skipped, and the first id that is missing from the earlier list is
            ' taken as the timer's window.
            window = Array.Find(XOut("search --onlyvisible --name Timer$").Trim().Split(CChar(vbLf)), Function(w) w <> "" AndAlso Array.IndexOf(before, w) < 0)
            If window IsNot Nothing Then Exit For
        Next
        Return p
    End Function

    <Fact>
    Public Sub StartShowsTheDialAndMakesItsPicture()
        Dim home As String = TimerHome()
        Dim window As String = Nothing
        Using p As Process = StartTimer(home, window)
            Assert.NotNull(window)
            Threading.Thread.Sleep(1000)
            Assert.False(p.HasExited)
            Using sample As Image = Image.FromFile(Path.Combine(MainFolder, "使用Files", "Sample3.png")), dial As Image = Image.FromFile(Path.Combine(home, ".config", "Galrero", "DragDrop", "Timer画像.png"))
                ' The main folder's sample picture must become the dial, cut to a square of its
                ' shorter side.
                Assert.Equal(Math.Min(sample.Width, sample.Height), dial.Width) ' the main folder's sample picture, cut square
            End Using
            ' The timer does not end on its own here, so it is killed.
            p.Kill()
        End Using
    End Sub

    <Fact>
    Public Sub DefaultPictureIsCroppedFromMyPicturesAndSoundTakenFromMyMusic()
        Dim home As String = TimerHome()
        ' A 300 × 150 picture in Pictures must become a dial of 150 × 150, the length of its
        ' shorter side.
        Using picture As New Bitmap(300, 150)
            picture.Save(Path.Combine(home, "Pictures", "wide.png"))
        End Using
        ' The sound lies in a subfolder of Music, so the sound search must reach below the top
        ' folder.
        Directory.CreateDirectory(Path.Combine(home, "Music", "album"))
        Dim sound As Byte() = WriteWav(Path.Combine(home, "Music", "album", "bell.wav"))
        Using form As ClockForm = LoadClock("")
            Using dial As Image = Image.FromFile(Path.Combine(home, ".config", "Galrero", "DragDrop", "Timer画像.png"))
                Assert.Equal(New Size(150, 150), dial.Size)
            End Using
            Assert.Equal(sound, File.ReadAllBytes(Path.Combine(home, ".config", "Galrero", "DragDrop", "Timer終了音.wav")))
        End Using
    End Sub

    <Fact>
    Public Sub DraggingTheRingsSetsSecondsAndMinutesAndRunNeedsTenSeconds()
        TimerHome()
        Using form As ClockForm = LoadClock("")
            ' Opacity is checked before any drag.
            Assert.Equal(1.0, form.Opacity)
            Drag(form, 208, 128, 124, 48)      ' minutes ring, dragged to the top: 0 minutes
            Drag(form, 248, 128, 182, 21)      ' seconds ring, dragged to 5
            Assert.Equal(0, form._minutesLeft)
            Assert.Equal(5, form._secondsLeft)
            ' 5 s is below ten seconds, so Run stays disabled; the drag to 31 s enables it.
            Assert.False(form.RunButton.Enabled)
            Drag(form, 248, 128, 128, 248)     ' seconds ring, dragged to the bottom: 31
            Assert.Equal(31, form._secondsLeft)
            Assert.True(form.RunButton.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub RunShrinksToTheDialAndCountsDownThenPauseKeepsTheTime()
        TimerHome()
        Using form As ClockForm = LoadClock("")
            Invoke(form, "RunButton_Click", form.RunButton, EventArgs.Empty)
            ' Run must set _running, shrink the window to 256 × 256, and make the background
            ' see-through by setting TransparencyKey to BackColor.
            Assert.True(CBool(GetField(form, "_running")))
            Assert.Equal(New Size(256, 256), form.Size)
            Assert.Equal(form.TransparencyKey, form.BackColor)
            Assert.True(form.StopButton.Enabled)
            Threading.Thread.Sleep(1200)
            ' UpdateHands is called directly so the test does not wait for the tick timer; after
            ' 1.2 s four whole minutes must remain.
            Invoke(form, "UpdateHands")
            Assert.Equal(4, form._minutesLeft)
            Invoke(form, "StopButton_Click", form.StopButton, EventArgs.Empty)
            Assert.False(CBool(GetField(form, "_running")))
            Assert.True(form.RunButton.Enabled)
            ' Pausing must copy the remaining time into the alarm fields, with the seconds one
            ' less than _secondsLeft.
            Assert.Equal(4, form._alarmMinute)
            Assert.Equal(form._secondsLeft - 1, form._alarmSecond)
        End Using
    End Sub

    <Fact>
    Public Sub WhileRunningTheDialMovesTheWindowAndAClickShowsThePanelForFiveSeconds()
        TimerHome()
        Using form As ClockForm = LoadClock("")
            Invoke(form, "RunButton_Click", form.RunButton, EventArgs.Empty)
            ' Dragging the running dial moves the window by the mouse offset: pressing at (128,
            ' 20) and moving to (148, 50) adds (20, 30), so (100, 100) becomes (120, 130).
            form.Location = New Point(100, 100)
            Invoke(form, "ClockPicture_MouseDown", form.ClockPicture, Mouse(128, 20))
            Assert.False(form.StartPanel.Visible)
            Invoke(form, "ClockPicture_MouseMove", form.ClockPicture, Mouse(148, 50))
            Assert.Equal(New Point(120, 130), form.Location)
            ' Moving 500 px left would give a negative x, and the left edge must be held at 0.
            Invoke(form, "ClockPicture_MouseMove", form.ClockPicture, Mouse(128 - 500, 20))
            Assert.Equal(0, form.Left)
            ' A press at (128, 150) opens the panel, which the press at (128, 20) did not.
            Invoke(form, "ClockPicture_MouseDown", form.ClockPicture, Mouse(128, 150))
            Assert.True(form.StartPanel.Visible)
            Invoke(form, "TickTimer_Tick", form, EventArgs.Empty)
            Assert.True(form.StartPanel.Visible)
            ' Backdating the shown time by 6 s lets the next tick pass the 5 s limit and hide the
            ' panel without waiting.
            SetField(form, "_panelShownTime", Now.AddSeconds(-6))
            Invoke(form, "TickTimer_Tick", form, EventArgs.Empty)
            Assert.False(form.StartPanel.Visible)
        End Using
    End Sub

    <Fact>
    Public Sub TimeUpShowsThePanelAndStartsTheEndSound()
        TimerHome()
        Using form As ClockForm = LoadClock("")
            Invoke(form, "RunButton_Click", form.RunButton, EventArgs.Empty)
            ' An end time 500 ms in the past makes the next UpdateHands reach time-up at once.
            SetField(form, "_endTime", Now.AddMilliseconds(-500))
            Invoke(form, "UpdateHands")
            Assert.True(CBool(GetField(form, "_timeUp")))
            Assert.True(form.StartPanel.Visible)
            Assert.False(form.RunButton.Enabled)
            Assert.True(form.AnimationTimer.Enabled)
            ' The animation timer is stopped so the test can drive its tick by hand, after writing
            ' an end sound for that tick to play.
            form.AnimationTimer.Enabled = False
            WriteWav(Path.Combine(AppData(), "Galrero", "DragDrop", "Timer終了音.wav"))
            Invoke(form, "AnimationTimer_Tick", form, EventArgs.Empty)
            Assert.Equal(1000, form.AnimationTimer.Interval)
            Assert.True(form.AnimationTimer.Enabled, "the end sound loops, checked each second")
            Dim project As Type = GetType(ClockForm).Assembly.GetType("My.MyProject")
            ' My.Computer is reached by reflection and Audio.Stop is called late-bound on Object,
            ' so the looping sound does not carry into later tests.
            project.GetProperty("Computer", BindingFlags.Static Or BindingFlags.NonPublic).GetValue(Nothing).Audio.Stop()
        End Using
    End Sub

    <Fact>
    Public Sub TimeUpEndsTheProcess()
        Dim home As String = TimerHome()
        Using p As Process = StartExe(Exe, "/専用短時間タイマー/秒10", home)
            ' With 秒10 the countdown must still be running at 9 s, and the process must end within
            ' 40 s in all, after the end sound.
            Assert.False(p.WaitForExit(9000), "it counts down first")
            Assert.True(p.WaitForExit(40000), "it ends after the end sound")
        End Using
    End Sub

    <Fact>
    Public Sub ExitButtonFadesOutAndEnds()
        Dim home As String = TimerHome()
        Dim window As String = Nothing
        Using p As Process = StartTimer(home, window)
            Threading.Thread.Sleep(1000)
            ' The click is placed relative to the window id found by StartTimer, and the 10 s wait
            ' leaves room for the fade-out before the exit.
            XDo("mousemove --window " & window & " 428 52 click 1")     ' × in the panel
            Assert.True(p.WaitForExit(10000))
        End Using
    End Sub

    <Fact>
    Public Sub SizeButtonPicksTheDialSizeFromTheClickedQuarter()
        TimerHome()
        Using form As ClockForm = LoadClock("")
            ' The x of the press picks the size: near the left edge gives 128 and 5 px from the
            ' right edge gives 320, and _clockSize must follow the picture.
            Invoke(form, "SizeButton_MouseDown", form.SizeButton, Mouse(10, 5))
            Assert.Equal(128, form.ClockPicture.Width)
            Assert.Equal(128, form._clockSize)
            Invoke(form, "SizeButton_MouseDown", form.SizeButton, Mouse(form.SizeButton.Width - 5, 5))
            Assert.Equal(320, form.ClockPicture.Height)
        End Using
    End Sub

    <Fact>
    Public Sub ImageButtonCopiesTheChosenPictureForTheDial()
        Dim home As String = TimerHome()
        Dim chosen As String = Path.Combine(home, "Pictures", "chosen.png")
        Using picture As New Bitmap(120, 200)
            picture.Save(chosen)
        End Using
        Dim window As String = Nothing
        Using p As Process = StartTimer(home, window)
            Threading.Thread.Sleep(1000)
            ' The 2.5 s wait lets the file dialog open; the path is then typed into it and
            ' confirmed with Return.
            XDo("mousemove --window " & window & " 388 132 click 1")    ' 画像読込
            Threading.Thread.Sleep(2500)
            XDo("type --delay 20 " & chosen)
            XDo("key Return")
            Threading.Thread.Sleep(3000)
            Dim copy As String = Path.Combine(home, ".config", "Galrero", "DragDrop", "Timer画像.png")
            ' The dial file must be a byte-for-byte copy of the chosen picture, so it is not
            ' cropped even though 120 × 200 is not square.
            Assert.Equal(File.ReadAllBytes(chosen), File.ReadAllBytes(copy))
            Assert.False(p.HasExited, "the dial is built again from the new picture")
            p.Kill()
        End Using
    End Sub

    <Fact>
    Public Sub SmoothnessSetsTheTickOfTheNextRun()
        TimerHome()
        Using form As ClockForm = LoadClock("")
            ' The smoothness choice takes effect when a run starts: coarse gives a 500 ms tick
            ' and, after a stop, super-smooth gives 16 ms.
            form.CoarseRadio.Checked = True
            Invoke(form, "RunButton_Click", form.RunButton, EventArgs.Empty)
            Assert.Equal(500, form.TickTimer.Interval)
            Invoke(form, "StopButton_Click", form.StopButton, EventArgs.Empty)
            form.SuperSmoothRadio.Checked = True
            Invoke(form, "RunButton_Click", form.RunButton, EventArgs.Empty)
            Assert.Equal(16, form.TickTimer.Interval)
        End Using
    End Sub

    <Fact>
    Public Sub AlwaysShowTimeFollowsTheBoxAndADoubleClick()
        TimerHome()
        Using form As ClockForm = LoadClock("")
            ' Unticking the box must clear _alwaysShowTime, and a double-click on the dial must
            ' tick it again and set the field back.
            form.AlwaysShowCheck.Checked = False
            Assert.False(CBool(GetField(form, "_alwaysShowTime")))
            Invoke(form, "ClockPicture_DoubleClick", form.ClockPicture, EventArgs.Empty)
            Assert.True(form.AlwaysShowCheck.Checked)
            Assert.True(CBool(GetField(form, "_alwaysShowTime")))
        End Using
    End Sub

    <Fact>
    Public Sub CommandLineSetsTimeSizeAndSmoothnessAndStartsFromTenSeconds()
        TimerHome()
        ' 時間1:30 must set the alarm to 1 min 30 s, 小 the 128 dial and 粗い the 500 ms tick, and with
        ' at least ten seconds the timer must start at once.
        Using form As ClockForm = LoadClock(" /専用短時間タイマー/時間1:30/小/粗い")
            Assert.True(CBool(GetField(form, "_running")))
            Assert.Equal(128, form.ClockPicture.Width)
            Assert.Equal(500, form.TickTimer.Interval)
            Assert.Equal(1, form._alarmMinute)
            Assert.Equal(30, form._alarmSecond)
        End Using
        ' A second default instance, created after the first was disposed. With 秒9, below ten
        ' seconds, it must wait with a 192 dial and Run disabled.
        Using form As ClockForm = LoadClock(" /専用短時間タイマー/秒9")
            Assert.False(CBool(GetField(form, "_running")), "under 10 seconds it waits")
            Assert.Equal(192, form.ClockPicture.Width)
            Assert.Equal(9, form._secondsLeft)
            Assert.False(form.RunButton.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub CommandLineFileBecomesTheEndSoundOrTheDialPicture()
        Dim home As String = TimerHome()
        Dim before As String = Environment.CurrentDirectory
        ' The current folder is set to home so that the relative name end.wav resolves there; it
        ' is restored at the end.
        Environment.CurrentDirectory = home
        Dim sound As Byte() = WriteWav(Path.Combine(home, "end.wav"))
        ' A .wav file named on the command line must become the end sound, and with /秒12 the timer
        ' must start.
        Using form As ClockForm = LoadClock("""end.wav"" /秒12")
            Assert.Equal(sound, File.ReadAllBytes(Path.Combine(home, ".config", "Galrero", "DragDrop", "Timer終了音.wav")))
            Assert.True(CBool(GetField(form, "_running")))
        End Using
        Using picture As New Bitmap(64, 64)
            picture.Save(Path.Combine(home, "dial.png"))
        End Using
        Using form As ClockForm = LoadClock(Path.Combine(home, "dial.png").Replace("/", "\") & " /秒12") ' a path is written with "\" (one with "/" reads as options)
            Assert.Equal(File.ReadAllBytes(Path.Combine(home, "dial.png")), File.ReadAllBytes(Path.Combine(home, ".config", "Galrero", "DragDrop", "Timer画像.png")))
        End Using
        Environment.CurrentDirectory = before
    End Sub

    <Fact>
    Public Sub UnsupportedFileOnTheCommandLineIsRefusedAndEnds()
        Dim home As String = TimerHome()
        ' memo.txt is created nowhere. The program must show a message that stays open until
        ' Return, then exit.
        Using p As Process = StartExe(Exe, "memo.txt /秒12", home)
            Threading.Thread.Sleep(3000)
            Assert.False(p.HasExited, "the message waits")
            XDo("key Return")
            Assert.True(p.WaitForExit(10000))
        End Using
    End Sub

    <Fact>
    Public Sub SelfTestAnswersWithItsExeName()
        ' TimerHome both makes the HOME that is passed on and resets StoragePaths.
        Assert.Equal("短時間タイマー.exe", SelfTestAnswer(Exe, TimerHome(), "試験", 30))
    End Sub
End Class

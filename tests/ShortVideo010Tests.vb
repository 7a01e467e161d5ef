Imports Video = App.Startup

''' <summary>短時動画再生.exe (010_App), with the player stand-in of stubs/AxWMPLib.</summary>
Public Class ShortVideo010Tests
    Private ReadOnly Exe As String = Path.Combine(HelperFolder, "短時動画再生.exe")

    ''' <summary>
    ''' An AVI of the given length at 10 frames a second and 320x240: its headers, which is what the
    ''' player reads of it.
    ''' </summary>
    Private Shared Function MakeAvi(folder As String, seconds As Integer) As String
        Dim frames As Integer = seconds * 10
        Dim strl As Byte() = Chunk("LIST", Ascii("strl"),
            Chunk("strh", Ascii("vidsDIB "), Ints(0, 0, 0, 1, 10, 0, frames, 0, 0, 0, 0, 0)),
            Chunk("strf", Ints(40, 320, 240, &H180001, 0, 0, 0, 0, 0, 0)))
        Dim hdrl As Byte() = Chunk("LIST", Ascii("hdrl"), Chunk("avih", Ints(100000, 0, 0, 0, frames, 0, 1, 0, 320, 240, 0, 0, 0, 0)), strl)
        Dim file As String = Path.Combine(folder, "clip" & seconds & ".avi")
        IO.File.WriteAllBytes(file, Chunk("RIFF", Ascii("AVI "), hdrl, Chunk("LIST", Ascii("movi"))))
        Return file
    End Function

    ''' <summary>A 1x1 animated GIF of three frames with delays of 1 s, 1.5 s and 0 (which counts as 80 ms), with a comment "hello" before them if asked.</summary>
    Private Shared Function MakeGif(folder As String, Optional withComment As Boolean = False) As String
        Dim frame As Func(Of Integer, Byte()) = Function(delay) New Byte() {&H21, &HF9, 4, 0, CByte(delay), 0, 0, 0,
            &H2C, 0, 0, 0, 0, 1, 0, 1, 0, 0, 2, 2, &H44, 1, 0}
        Dim file As String = Path.Combine(folder, "anim.gif")
        Dim comment As Byte() = If(withComment, New Byte() {&H21, &HFE, 5, &H68, &H65, &H6C, &H6C, &H6F, 0}, New Byte() {})
        Using s As New MemoryStream()
            For Each part As Byte() In {Ascii("GIF89a"), New Byte() {1, 0, 1, 0, &H80, 0, 0, 0, 0, 0, 255, 255, 255}, comment, frame(100), frame(150), frame(0), New Byte() {&H3B}}
                s.Write(part, 0, part.Length)
            Next
            IO.File.WriteAllBytes(file, s.ToArray())
        End Using
        Return file
    End Function

    Private Shared Function Chunk(id As String, ParamArray parts As Byte()()) As Byte()
        Using s As New MemoryStream()
            For Each part As Byte() In parts
                s.Write(part, 0, part.Length)
            Next
            Dim body As Byte() = s.ToArray()
            s.SetLength(0)
            s.Write(Ascii(id), 0, 4)
            s.Write(BitConverter.GetBytes(body.Length), 0, 4)
            s.Write(body, 0, body.Length)
            Return s.ToArray()
        End Using
    End Function

    Private Shared Function Ints(ParamArray values() As Integer) As Byte()
        Dim bytes(values.Length * 4 - 1) As Byte
        For i As Integer = 0 To values.Length - 1
            BitConverter.GetBytes(values(i)).CopyTo(bytes, i * 4)
        Next
        Return bytes
    End Function

    Private Shared Function Ascii(s As String) As Byte()
        Return Text.Encoding.ASCII.GetBytes(s)
    End Function

    ''' <summary>A path as a Windows caller writes it ("\"), which MONO_IOMAP=all maps to the real file.</summary>
    Private Shared Function Win(file As String) As String
        Return file.Replace("/", "\")
    End Function

    Friend Shared Function Capture(program As String, arguments As String) As String
        Using p As Process = Process.Start(New ProcessStartInfo(program, arguments) With {.UseShellExecute = False, .RedirectStandardOutput = True, .StandardOutputEncoding = System.Text.Encoding.UTF8})
            Dim text As String = p.StandardOutput.ReadToEnd()
            p.WaitForExit()
            Return text
        End Using
    End Function

    ''' <summary>The visible windows whose title matches the pattern (xdotool search reads ASCII patterns only).</summary>
    Private Shared Function Windows(pattern As String) As String()
        Return Capture("xdotool", "search --onlyvisible --name '" & pattern & "'").Split({ControlChars.Lf}, StringSplitOptions.RemoveEmptyEntries)
    End Function

    ''' <summary>The program's own main window, found by its title.</summary>
    Private Shared Function MainWindow() As String
        For Each id As String In Windows(".")
            If Capture("xdotool", "getwindowname " & id).Trim() = "短時動画再生" Then Return id
        Next
        Return Nothing
    End Function

    Friend Shared Function WaitFor(test As Func(Of Boolean), seconds As Double) As Boolean
        Dim until As DateTime = Now.AddSeconds(seconds)
        Do Until test()
            If Now > until Then Return False
            Threading.Thread.Sleep(100)
        Loop
        Return True
    End Function

    ''' <summary>
    ''' Starts the program in this process as its start does, with the given command line, and runs
    ''' its message loop until the player has sized itself to the media.
    ''' </summary>
    Private Shared Function StartInProcess(commandLine As String) As Video.VideoPlayerForm
        Video.ProgramState.CommandLine = commandLine
        Video.ProgramState.Controller = New Video.VideoPlayerForm()
        Dim main As New Video.MainForm()
        main.Show()
        Dim player As Video.VideoPlayerForm = Video.ProgramState.Controller
        Dim until As DateTime = Now.AddSeconds(5)
        Do While player._videoWidth = 0 AndAlso Now < until
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        Loop
        player.PositionTimer.Enabled = False
        ' Restoring the main window ends the program (End): it is marked as starting and disposed, so that
        ' no later message loop of this process (another test's) reaches that.
        SetField(main, "最初がスタートアップである", True)
        main.Dispose()
        Return player
    End Function

    ''' <summary>Starts the program on this file (written as a Windows caller writes it, quoted) and these options.</summary>
    Private Function StartOn(file As String, options As String, home As String) As Process
        Return StartExe(Exe, """" & Win(file) & """ " & options, home)
    End Function

    ''' <summary>Waits for the file dialog, then puts the pointer on it and sends it these xdotool keys or text.</summary>
    Private Shared Sub InFileDialog(keys As String)
        Assert.True(WaitFor(Function() Windows("^Open$").Length > 0, 10), "the file dialog opens")
        Threading.Thread.Sleep(500)
        XDo("search --sync --onlyvisible --name ^Open$ mousemove --window %1 40 40 " & keys)
    End Sub

    <Fact>
    Public Sub CommandLineSegmentIsSizedPlacedAndCounted()
        Dim home As String = NewHome()
        Dim clip As String = MakeAvi(home, 10)
        Using player As Video.VideoPlayerForm = StartInProcess("""" & Win(clip) & """ /専用短時動画/開始秒2/再生秒3/透明度50/位置x0/位置y100/大きさ50/範囲全体/ミュート")
            ' 50 % of the 1280x1024 screen by its width: 640x480, at the left edge and the bottom.
            Assert.Equal(New Size(640, 480), player.ClientSize)
            Assert.Equal(New Point(0, 1024 - 480), player.Location)
            Assert.Equal(0.5, player.Opacity, 2)
            Assert.True(player.MediaPlayer.settings.mute)
            Assert.Equal(2, player.MediaPlayer.Ctlcontrols.currentPosition, 0)
            Assert.Equal(" 00:02 ( 00:02 ～ 00:05 )", player.TimeLabel.Text)
            Invoke(player, "PositionTimer_Tick", player, EventArgs.Empty)
            Assert.Equal("0/3  1", player.Text)
        End Using
    End Sub

    <Fact>
    Public Sub AnimatedGifPlaysForTheSumOfItsFrameDelays()
        Dim home As String = NewHome()
        Using player As Video.VideoPlayerForm = StartInProcess(Win(MakeGif(home)) & " /専短動")
            ' 1 s + 1.5 s + 0.08 s is 3 s rounded, and the player adds one second.
            Assert.Equal(" 00:00 ( 00:00 ～ 00:04 )", player.TimeLabel.Text)
        End Using
    End Sub

    <Fact>
    Public Sub AnimatedGifWithACommentPlaysForTheSumOfItsFrameDelays()
        Dim home As String = NewHome()
        Using player As Video.VideoPlayerForm = StartInProcess(Win(MakeGif(home, withComment:=True)) & " /専短動")
            Assert.Equal(" 00:00 ( 00:00 ～ 00:04 )", player.TimeLabel.Text)
        End Using
    End Sub

    <Fact>
    Public Sub SegmentEndsWhenItsLengthHasRun()
        Dim home As String = NewHome()
        Dim clip As String = MakeAvi(home, 10)
        Dim watch As Stopwatch = Stopwatch.StartNew()
        Using p As Process = StartOn(clip, "/専用短時動画/開始秒1/再生秒2", home)
            Assert.True(WaitFor(Function() Windows("^[0-9]/2  [0-9]+$").Length > 0, 30), "the player counts the seconds in its title")
            Assert.True(p.WaitForExit(10000))
            Assert.InRange(watch.Elapsed.TotalSeconds, 2, 8)
        End Using
    End Sub

    <Fact>
    Public Sub WithoutArgumentsTheFilePickedIsPlayedWhole()
        Dim home As String = NewHome()
        Dim clip As String = MakeAvi(home, 3)
        Using p As Process = StartExe(Exe, "", home)
            InFileDialog("type --delay 20 '" & clip & "'")
            XDo("key Return")
            ' The whole clip: its 3 s, not the 20 s that the player starts with.
            Assert.True(WaitFor(Function() Windows("^[0-9]/3  [0-9]+$").Length > 0, 10), "the player plays the picked file")
            Assert.True(p.WaitForExit(10000))
        End Using
    End Sub

    <Fact>
    Public Sub CancellingTheFileDialogEnds()
        Dim home As String = NewHome()
        Using p As Process = StartExe(Exe, "", home)
            InFileDialog("key Escape")
            Assert.True(p.WaitForExit(5000))
        End Using
    End Sub

    ''' <summary>A file that is missing, or that is music, is refused with a message; the program ends by its timer.</summary>
    <Fact>
    Public Sub FilesThatCannotBePlayedAreRefusedWithAMessage()
        Dim home As String = NewHome()
        Dim music As String = Path.Combine(home, "song.mp3")
        File.WriteAllText(music, "")
        ' The missing file is caught by the parser (its 5 s timer), the music by the player's check (3 s).
        For Each item As KeyValuePair(Of String, Double) In {New KeyValuePair(Of String, Double)(Path.Combine(home, "none.avi"), 5), New KeyValuePair(Of String, Double)(music, 3)}
            Dim watch As Stopwatch = Stopwatch.StartNew()
            Using p As Process = StartOn(item.Key, "/秒3", home)
                Assert.True(WaitFor(Function() Windows("^OK$").Length > 0, 10), "a message is shown")
                Assert.True(p.WaitForExit(10000))
                Assert.InRange(watch.Elapsed.TotalSeconds, item.Value, item.Value + 2.5)
                Assert.Empty(Windows("^[0-9]+/[0-9]+  [0-9]+$"))
            End Using
        Next
    End Sub

    <Fact>
    Public Sub AFileThePlayerCannotReadShowsAnErrorThenEnds()
        Dim home As String = NewHome()
        Dim bad As String = Path.Combine(home, "broken.avi")
        File.WriteAllBytes(bad, New Byte(299) {})
        Using p As Process = StartOn(bad, "/秒3", home)
            Assert.True(WaitFor(Function() Windows("^OK$").Length > 0, 10), "the error is shown")
            Assert.True(p.WaitForExit(10000))
        End Using
    End Sub

    ''' <summary>
    ''' Restoring the minimized main window, or minimizing the player, ends the program. With no window
    ''' manager the state is set on the window as one would.
    ''' </summary>
    <Fact>
    Public Sub RestoringTheMainWindowOrMinimizingThePlayerEnds()
        Dim home As String = NewHome()
        Dim clip As String = MakeAvi(home, 60)
        For Each change As String In {"-remove _NET_WM_STATE -id MAIN", "-f _NET_WM_STATE 32a -set _NET_WM_STATE _NET_WM_STATE_HIDDEN -id PLAYER"}
            Using p As Process = StartOn(clip, "/再生秒30", home)
                Assert.True(WaitFor(Function() Windows("^[0-9]+/30  [0-9]+$").Length > 0, 10))
                Threading.Thread.Sleep(500)
                Assert.False(p.HasExited)
                Capture("xprop", change.Replace("MAIN", MainWindow()).Replace("PLAYER", Windows("^[0-9]+/30  [0-9]+$")(0)))
                Assert.True(p.WaitForExit(5000), change)
            End Using
        Next
    End Sub

    <Fact>
    Public Sub SelfTestAnswersWithItsExeName()
        Assert.Equal("短時動画再生.exe", SelfTestAnswer(Exe, NewHome()).Trim())
    End Sub
End Class

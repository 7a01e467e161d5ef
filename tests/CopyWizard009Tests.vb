' Drives the built copy wizard end to end in a temporary tree. Each test lays out one to three PCs
' with MakePc and SaveMainData, then starts the wizard under mono through Start with that PC's
' environment. It works the windows by their names through xdotool and one raw X client message.
' The PCs share only the stick folder, so a test runs the source first (SourceSavesToStick) and
' the destination after it (DestinationReads). Assertions read the UTF-16 files that the wizard
' leaves on the stick, in the PC's Record情報 folder and in the main program's data folder. Each
' wizard process is kept in Started, and Dispose ends those still running and removes the tree.
Imports System.Runtime.InteropServices
Imports System.Text

''' <summary>
''' 異Windows間コピー.exe (009_App), the data-copy wizard, run as the program is: two PCs, each a
''' HOME, a user and a program folder (the built exe beside the main exe), and one folder that
''' stands in for the USB stick. The main program's saved data is laid out in its own file formats.
''' The test drives the windows with xdotool (under Mono each control is an X window named by its
''' text) and checks the files that the wizard writes.
''' </summary>
Public Class CopyWizard009Tests
    Implements IDisposable

    ''' <summary>
    ''' xUnit builds a new instance for each test and disposes it afterwards, so every test gets its
    ''' own Guid-named tree.
    ''' </summary>
    Private ReadOnly Root As String = Path.Combine(Path.GetTempPath(), "copy009-" & Guid.NewGuid().ToString("N"))
    Private ReadOnly Stick As String = Path.Combine(Root, "stick")
    ''' <summary>
    ''' This is the wizard's work folder on the stick; the assertions read its 保存…情報.dat files and
    ''' the folders copied into it.
    ''' </summary>
    Private ReadOnly StickRecords As String = Path.Combine(Stick, "異Win間Copy起時管", "Record情報")
    Private ReadOnly Started As New List(Of Process)

    Public Sub Dispose() Implements IDisposable.Dispose
        ' A failed assertion can leave a wizard waiting on a message box, so it is killed and
        ' waited for before its folder is deleted.
        For Each p As Process In Started
            If Not p.HasExited Then p.Kill()
            p.WaitForExit()
        Next
        If Directory.Exists(Root) Then Directory.Delete(Root, True)
    End Sub

    ' ---- the two PCs and their data -------------------------------------------------------

    Private Function Home(pc As String) As String
        ' Start passes this as HOME, so each PC has its own user home under Root/Users.
        Return Path.Combine(Root, "Users", pc)
    End Function

    Private Function Folder(pc As String) As String
        Return Path.Combine(Root, pc, "起動時刻管理")
    End Function

    Private Function Data(pc As String) As String
        ' Start sets XDG_CONFIG_HOME to this home's .config, so the wizard finds the main
        ' program's saved data here.
        Return Path.Combine(Home(pc), ".config", "Galrero", "起動時刻管理2")
    End Function

    Private Function ProgramFiles(pc As String) As String
        ' Start passes this as ProgramFiles; an exe below it goes onto the stick as kind
        ' ProgramFiles内, as the source test asserts.
        Return Path.Combine(Root, pc, "Program Files")
    End Function

    ''' <summary>Lays out a PC: a copy of the built suite (the wizard beside the main exe, with the folders and files it looks for).</summary>
    Private Sub MakePc(pc As String, Optional withMain As Boolean = True)
        Directory.CreateDirectory(Path.Combine(Root, pc))
        ' The target folder does not exist yet, so cp -r makes it a copy of MainFolder itself
        ' rather than a folder inside it.
        Process.Start("cp", "-r """ & MainFolder & """ """ & Folder(pc) & """").WaitForExit()
        ' Removing the main exe is what StartWithoutTheMainProgramSaysSoAndEnds relies on.
        If Not withMain Then File.Delete(Path.Combine(Folder(pc), "起動時刻管理02.exe"))
        Directory.CreateDirectory(Data(pc))
        Directory.CreateDirectory(Path.Combine(Home(pc), "Desktop"))
        ' This ALSA file sends the home's default sound device to a null sink, so any sound that
        ' the wizard plays needs no card.
        File.WriteAllText(Path.Combine(Home(pc), ".asoundrc"), "pcm.!default { type null }" & vbLf & "ctl.!default { type hw card 0 }" & vbLf)
    End Sub

    ''' <summary>
    ''' It returns the path, so a test can create a file and name it in the same expression.
    ''' </summary>
    Private Function Put(file_ As String, text As String) As String
        Directory.CreateDirectory(Path.GetDirectoryName(file_))
        File.WriteAllText(file_, text)
        Return file_
    End Function

    ''' <summary>
    ''' The main program's four data files (UTF-16, as 012's ListFileStore writes them): exes as
    ''' "path/kind/catalog name_", files as paths, switches as "前 text"/"後 text" with LABEL=, and
    ''' records of 13 lines whose numbers point into those lists (switch slots 0 and 1 are empty).
    ''' </summary>
    Private Sub SaveMainData(pc As String, exes As String(), files As String(), switches As String(), records As String())
        Dim unicode As Encoding = Encoding.Unicode
        ' Each exe gets the "/0/不定_" tail of kind and catalog name, and Lines puts the version
        ' header first and END last in every list.
        File.WriteAllLines(Path.Combine(Data(pc), "保存ExeFile.dat"), Lines("ExeFile :0 _Version1.130_20/03/07", Array.ConvertAll(exes, Function(e) e & "/0/不定_")), unicode)
        File.WriteAllLines(Path.Combine(Data(pc), "保存NormalFile.dat"), Lines("NormalFile :0 _Version1.100_19/02/01", files), unicode)
        File.WriteAllLines(Path.Combine(Data(pc), "保存SwitchFile.dat"), Lines("SwitchFile :0 _Version1.120_18/09/25", switches), unicode)
        File.WriteAllLines(Path.Combine(Data(pc), "保存RecordFile.dat"), Lines("RecordFile :0 _Version1.100_19/03/24", records), unicode)
    End Sub

    Private Function Lines(header As String, items As String()) As String()
        Dim all As New List(Of String) From {header}
        all.AddRange(items)
        all.Add("END")
        Return all.ToArray()
    End Function

    ''' <summary>One record (record 0 is the main program's default record, which is not copied): label, enabled, exe, file, front and back switch, time, three numbers, key, two flags (IsPinned, IsStartup).</summary>
    Private Function Record(label As String, exe As Integer, file_ As Integer, front As Integer, back As Integer, Optional startup As Boolean = False) As String
        ' The 13 fields are joined with CRLF, so WriteAllLines writes one Record as 13 lines. The
        ' time and the three numbers are fixed values that the merge test later looks for.
        Return String.Join(vbCrLf, {label, "True", exe, file_, front, back, "01/02/03", "4", "5", "6", "key", "False", CStr(startup)})
    End Function

    ''' <summary>
    ''' The source PC: three tools on the desktop, an app in Program Files, three texts and a picture, two
    ''' switches and two records. The destination has the same tools and texts, not the rest.
    ''' </summary>
    Private Sub MakeBothPcs()
        ' Item numbers count from 1 within each list. Record 1 takes exe 1 and file 1 (tool.exe,
        ' memo.txt) and switches 2 and 3. Record 2 takes exe 4 and file 4 (app.exe, pic.png).
        ' Those two items are the ones the destination lacks, which gives the "未解決 1 解決 3" that
        ' the later tests wait for.
        MakePc("src")
        Dim tool As String = Put(Path.Combine(Home("src"), "Desktop", "tool.exe"), "MZtool")
        Dim app As String = Put(Path.Combine(ProgramFiles("src"), "App", "app.exe"), "MZapp")
        Dim a As String = Put(Path.Combine(Home("src"), "Desktop", "a.exe"), "MZa")
        Dim b As String = Put(Path.Combine(Home("src"), "Desktop", "b.exe"), "MZb")
        Dim memo As String = Put(Path.Combine(Home("src"), "Documents", "memo.txt"), "memo")
        Dim picture As String = Put(Path.Combine(Home("src"), "Pictures", "pic.png"), "pic")
        Dim aText As String = Put(Path.Combine(Home("src"), "Documents", "a.txt"), "a")
        Dim bText As String = Put(Path.Combine(Home("src"), "Documents", "b.txt"), "b")
        SaveMainData("src", {tool, a, b, app}, {memo, aText, bText, picture}, {"前 /a", "LABEL=optA", "後 /b"},
                     {Record("0  ", 0, 0, 0, 1), Record("1  tool", 1, 1, 2, 3, startup:=True), Record("2  app", 4, 4, 0, 1)})
        ' The destination holds the same tools and texts under its own home, but not app.exe or
        ' pic.png. Its data lists only other.exe.
        MakePc("dst")
        Put(Path.Combine(Home("dst"), "Desktop", "tool.exe"), "MZtool")
        Put(Path.Combine(Home("dst"), "Documents", "memo.txt"), "memo")
        Put(Path.Combine(Home("dst"), "Desktop", "a.exe"), "MZa")
        Put(Path.Combine(Home("dst"), "Documents", "a.txt"), "a")
        Put(Path.Combine(Home("dst"), "Documents", "b.txt"), "b")
        Put(Path.Combine(Home("dst"), "Desktop", "b.exe"), "MZb")
        Dim other As String = Put(Path.Combine(Home("dst"), "Desktop", "other.exe"), "MZother")
        SaveMainData("dst", {other}, {}, {}, {Record("0  ", 0, 0, 0, 1), Record("1  other", 1, 0, 0, 1)})
        Directory.CreateDirectory(Stick)
    End Sub

    Private Function Start(pc As String) As Process
        ' The wizard runs from the PC's own folder, so any file it opens by a relative name is
        ' this PC's.
        Dim info As New ProcessStartInfo("mono", "異Windows間コピー.exe")
        info.UseShellExecute = False
        info.WorkingDirectory = Folder(pc)
        ' MONO_IOMAP=all lets Mono open the wizard's "\" paths regardless of case. USER names the
        ' account, which the stick's Windows file records beside the machine name. The XDG folders
        ' and ProgramFiles put every known location inside this PC.
        For Each pair As String() In {({"HOME", Home(pc)}), ({"XDG_CONFIG_HOME", Path.Combine(Home(pc), ".config")}),
                ({"XDG_DESKTOP_DIR", Path.Combine(Home(pc), "Desktop")}), ({"XDG_PICTURES_DIR", Path.Combine(Home(pc), "Pictures")}),
                ({"USER", pc}), ({"MONO_IOMAP", "all"}), ({"COPY_USB_STICK", Stick}), ({"ProgramFiles", ProgramFiles(pc)})}
            info.EnvironmentVariables(pair(0)) = pair(1)
        Next
        Dim p As Process = Process.Start(info)
        ' Started lets Dispose end the wizard when a test fails before quitting it.
        Started.Add(p)
        Return p
    End Function

    ' ---- the windows ---------------------------------------------------------------------

    ''' <summary>The visible windows by name (line breaks as spaces): every control is one.</summary>
    Private Function Windows() As List(Of KeyValuePair(Of String, String))
        ' The search pattern "." matches any non-empty name. tr turns CR into \001 and LF into
        ' \002, so a multi-line control text stays on one line; echo then ends the line, because
        ' the name's own trailing LF became \002 as well.
        Dim info As New ProcessStartInfo("bash", "-c ""for w in $(xdotool search --onlyvisible --name .); do printf '%s\t' $w; xdotool getwindowname $w | tr '\r\n' '\001\002'; echo; done""")
        info.UseShellExecute = False
        info.RedirectStandardOutput = True
        info.StandardOutputEncoding = Encoding.UTF8
        Dim found As New List(Of KeyValuePair(Of String, String))
        Using p As Process = Process.Start(info)
            For Each line As String In p.StandardOutput.ReadToEnd().Split({vbLf}, StringSplitOptions.RemoveEmptyEntries)
                Dim cut As Integer = line.IndexOf(vbTab)
                ' A line without a tab, or with nothing before it, is skipped. CR-LF pairs and
                ' lone LFs become spaces and the result is trimmed, so "a\r\nb\n" becomes
                ' "a\001\002b\002", then "a b " and finally "a b".
                If cut > 0 Then found.Add(New KeyValuePair(Of String, String)(line.Substring(0, cut), line.Substring(cut + 1).Replace(ChrW(1) & ChrW(2), " ").Replace(ChrW(2), " ").Trim()))
            Next
        End Using
        Return found
    End Function

    ''' <summary>Waits for a visible window whose name starts with the text and gives its id.</summary>
    Private Function WaitFor(text As String, Optional seconds As Integer = 20) As String
        ' Do…Loop While runs the body once before it checks the deadline, so even a zero timeout
        ' looks once. After that it polls every 300 ms.
        Dim until As Date = Now.AddSeconds(seconds)
        Do
            For Each w As KeyValuePair(Of String, String) In Windows()
                ' The match is on the start of the name, and the first window in xdotool's order
                ' wins; ClickExactly exists for names that are the head of another name.
                If w.Value.StartsWith(text) Then Return w.Key
            Next
            Threading.Thread.Sleep(300)
        Loop While Now < until
        ' On a time-out the message lists every visible name, to show what was on screen instead.
        Throw New Xunit.Sdk.XunitException("no window " & text & " among: " & String.Join(" | ", Windows().ConvertAll(Function(w) w.Value)))
    End Function

    Private Function Shown(text As String) As Boolean
        Return Windows().Exists(Function(w) w.Value.StartsWith(text))
    End Function

    Private Sub Click(text As String, Optional x As Integer = 5, Optional y As Integer = 5, Optional times As Integer = 1)
        ' The pointer moves to (x, y) inside the found window and button 1 is clicked the given
        ' number of times; 5,5 falls inside even small buttons. The 700 ms pause lets the wizard
        ' react before the next lookup.
        XDo("mousemove --window " & WaitFor(text) & " " & x & " " & y & " click --repeat " & times & " 1")
        Threading.Thread.Sleep(700)
    End Sub

    ''' <summary>Answers a message box (Yes, No or OK).</summary>
    Private Sub Answer(button As String)
        Click(button)
    End Sub

    ''' <summary>Waits until the step message (the label under the tabs) reads this text.</summary>
    Private Sub WaitStep(message As String)
        ' This waits up to 30 seconds instead of WaitFor's 20, since a step message follows the
        ' wizard's file work.
        WaitFor(message, 30)
    End Sub

    ''' <summary>
    ''' Xlib is called directly to build and send the client message that CloseWindow needs.
    ''' </summary>
    <DllImport("libX11.so.6")> Private Shared Function XOpenDisplay(name As IntPtr) As IntPtr
    End Function
    <DllImport("libX11.so.6")> Private Shared Function XInternAtom(display As IntPtr, name As String, onlyIfExists As Boolean) As IntPtr
    End Function
    <DllImport("libX11.so.6")> Private Shared Function XSendEvent(display As IntPtr, window As IntPtr, propagate As Boolean, mask As IntPtr, ByRef e As ClientMessage) As Integer
    End Function
    <DllImport("libX11.so.6")> Private Shared Function XCloseDisplay(display As IntPtr) As Integer
    End Function

    <StructLayout(LayoutKind.Sequential)>
    Private Structure ClientMessage
        ''' <summary>
        ''' IntPtr stands for Xlib's long and pointer fields, and sequential layout adds the C
        ''' padding after the int fields.
        ''' </summary>
        Dim Type As Integer, Serial As IntPtr, SendEvent As Integer, Display As IntPtr, Window As IntPtr, MessageType As IntPtr, Format As Integer
        Dim Data0 As IntPtr, Data1 As IntPtr, Data2 As IntPtr, Data3 As IntPtr, Data4 As IntPtr
        ''' <summary>
        ''' XSendEvent reads a whole XEvent (24 longs) from the pointer it is given, so Pad makes
        ''' the marshalled block at least that large.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=24)> Dim Pad As IntPtr()
    End Structure

    ''' <summary>Closes a window as its close box would (WM_DELETE_WINDOW; there is no window manager).</summary>
    Private Sub CloseWindow(text As String)
        Dim display As IntPtr = XOpenDisplay(IntPtr.Zero)
        ' Type 33 is X's ClientMessage and Format 32 marks long data. A WM_PROTOCOLS message
        ' carrying WM_DELETE_WINDOW in Data0 is what a close box produces. New IntPtr(23) {} has
        ' 24 elements, as SizeConst requires.
        Dim e As New ClientMessage With {.Type = 33, .Window = New IntPtr(CLng(WaitFor(text))), .Format = 32,
            .MessageType = XInternAtom(display, "WM_PROTOCOLS", False), .Data0 = XInternAtom(display, "WM_DELETE_WINDOW", False), .Pad = New IntPtr(23) {}}
        ' With an empty event mask, X delivers the event to the client that created the window,
        ' which is the wizard.
        XSendEvent(display, e.Window, False, IntPtr.Zero, e)
        XCloseDisplay(display)
        Threading.Thread.Sleep(700)
    End Sub

    ''' <summary>Clicks at a point of a window, counted from its top left corner.</summary>
    Private Sub ClickIn(text As String, x As Integer, y As Integer)
        Click(text, x, y)
    End Sub

    ''' <summary>Clicks the window whose name is exactly this text (検索 beside 検索準備).</summary>
    Private Sub ClickExactly(text As String)
        ' WaitFor takes the first name that starts with the text, which for 検索 may be 検索準備. The
        ' loop replaces it with a window whose name is exactly the text, and keeps WaitFor's
        ' result when there is none.
        Dim id As String = WaitFor(text)
        For Each w As KeyValuePair(Of String, String) In Windows()
            If w.Value = text Then id = w.Key
        Next
        XDo("mousemove --window " & id & " 5 5 click 1")
        Threading.Thread.Sleep(700)
    End Sub

    Private Function Height(text As String) As Integer
        ' xdotool prints "Geometry: WxH" last, so the number after the last "x" is the height; for
        ' example, "Geometry: 400x23" gives 23.
        Dim info As New ProcessStartInfo("xdotool", "getwindowgeometry " & WaitFor(text)) With {.UseShellExecute = False, .RedirectStandardOutput = True}
        Using p As Process = Process.Start(info)
            Dim geometry As String = p.StandardOutput.ReadToEnd()
            Return CInt(geometry.Substring(geometry.LastIndexOf("x") + 1).Trim())
        End Using
    End Function

    Private Function Joined(ParamArray lines As String()) As String
        ' A block joined this way matches a file only if the wizard ended its lines with the same
        ' newline. A match then shows that the lines are consecutive in that order.
        Return String.Join(Environment.NewLine, lines)
    End Function

    Private Function ReadUnicode(file_ As String) As String
        Return File.ReadAllText(file_, Encoding.Unicode)
    End Function

    ' ---- the wizard's steps as a person takes them ----------------------------------------

    ''' <summary>Quits the wizard (一旦終了), which backs its work folder up to the stick.</summary>
    Private Sub Quit(p As Process)
        ClickExactly("一旦終了")
        ' The failure message lists the windows still shown, such as a message box that kept the
        ' wizard from ending.
        Assert.True(p.WaitForExit(15000), "一旦終了 ends the wizard: " & String.Join(" | ", Windows().ConvertAll(Function(w) w.Value)))
    End Sub

    ''' <summary>Opens the screen of a missing list and jumps to its last entry with the red arrow.</summary>
    Private Sub OpenOnLast(listButton As String, screen As String)
        Click(listButton)
        ' The point 935,192 is the red arrow; the other tests see it move the selection from 選択No.
        ' 1/4 to 4/4.
        ClickIn(screen, 935, 192)
    End Sub

    ''' <summary>The missing-EXE screen: the red arrow goes to app.exe, 仮 takes EXE色々\Dummy.exe, close.</summary>
    Private Sub ExeTakesTheDummy()
        ' app.exe is the only unresolved exe and the last entry, so the arrow selects it before 仮.
        OpenOnLast("無いEXE一覧", "EXE　解決数")
        Click("仮")
        Answer("Yes")
        CloseWindow("EXE　解決数")
        Answer("OK")
    End Sub

    ''' <summary>The missing-files screen: pic.png takes 使用Files\Dummy.txt; closing it checks completion.</summary>
    Private Sub FileTakesTheDummy()
        OpenOnLast("無いファイル一覧", "ﾌｧｲﾙ　解決数")
        Click("仮")
        Answer("Yes")
        CloseWindow("ﾌｧｲﾙ　解決数")
        ' Closing the files screen after the exes are resolved raises two OK boxes in a row.
        Answer("OK")
        Answer("OK")
    End Sub

    Private Function Unicode(ParamArray parts As String()) As String
        Return ReadUnicode(Path.Combine(parts))
    End Function

    ''' <summary>Source PC: the first start reads the saved data and saves it to the stick; then quit.</summary>
    Private Sub SourceSavesToStick()
        SourceFirstStep()
        ' This does not wait for the process to end, unlike Quit.
        ClickExactly("一旦終了")
    End Sub

    ''' <summary>Source PC: its first start, up to its first step (Yes to the first question).</summary>
    Private Function SourceFirstStep() As Process
        Dim p As Process = Start("src")
        Answer("Yes")
        ' By this step the saved data is already on the stick, as
        ' SourceStartReadsTheSavedDataOntoTheStick asserts at the same point.
        WaitStep("一番最初に")
        Return p
    End Function

    ''' <summary>Both PCs made, the source's data saved to the stick and read on the destination.</summary>
    Private Function BothPcsRead() As Process
        MakeBothPcs()
        ' The source must run first, because the destination only reads what the source left on
        ' the stick.
        SourceSavesToStick()
        Return DestinationReads()
    End Function

    ''' <summary>Clicks the button of a file dialog and chooses this file in it.</summary>
    Private Sub ChooseInDialog(button As String, file_ As String)
        Click(button)
        WaitFor("File name:")
        ' Ctrl+A selects the name the dialog shows, so the typed path replaces it and Return
        ' accepts it.
        XDo("key ctrl+a")
        XDo("type --delay 20 " & file_)
        XDo("key Return")
    End Sub

    ''' <summary>Two clicks on 大 make the text of this path larger.</summary>
    Private Sub AssertZoomEnlarges(text As String)
        ' The path's label is its own window, so the window's height shows the text size before
        ' and after zooming.
        Dim small As Integer = Height(text)
        Click("大")
        Click("大")
        Assert.True(Height(text) > small, "大 makes the path text larger")
    End Sub

    ''' <summary>Destination PC: read from the stick (Yes to the two PCs) and find what exists here.</summary>
    Private Function DestinationReads() As Process
        Dim p As Process = Start("dst")
        WaitStep("コピー元のコンピュータの保存データを読み込みます")
        Click("USBから情報読み込み")
        Answer("Yes")
        ' Every screen test starts from this step, the first list of missing exes.
        WaitStep("コピー元にあってコピー先のコンピュータにないEXE")
        Return p
    End Function

    ''' <summary>With every exe and file resolved: 作成 builds the records, which are merged into this PC's lists and saved.</summary>
    Private Sub BuildMergeAndSave()
        ' The answers follow the boxes in the order the wizard raises them. An extra or missing
        ' box leaves the next WaitStep timing out with the screen listed.
        Click("レコード情報作成")
        Answer("OK")
        WaitStep("レコード情報とコピー先のコンピュータ内の保存情報を合体させます")
        Answer("OK")
        WaitStep("生成合体した保存情報を所定のファイルに保存します")
        Answer("Yes")
        Answer("Yes")
        Answer("OK")
        WaitStep("コピー作業が終了したので")
    End Sub

    ' ---- the jobs ------------------------------------------------------------------------

    <Fact>
    Public Sub SelfTestAnswersWithItsExeName()
        ' The answer is trimmed of its line end before it is compared with the wizard's file name.
        Assert.Equal("異Windows間コピー.exe", SelfTestAnswer(Path.Combine(MainFolder, "異Windows間コピー.exe"), NewHome()).Trim())
    End Sub

    <Fact>
    Public Sub StartWithoutTheMainProgramSaysSoAndEnds()
        MakePc("src", withMain:=False)
        Directory.CreateDirectory(Stick)
        Dim p As Process = Start("src")
        ' The single OK box is expected to end the wizard within 10 seconds.
        Answer("OK")
        Assert.True(p.WaitForExit(10000), "no main program ends the wizard")
    End Sub

    <Fact>
    Public Sub SourceStartReadsTheSavedDataOntoTheStick()
        MakeBothPcs()
        Dim p As Process = Start("src")
        Answer("Yes")
        WaitStep("一番最初に起動時刻管理の保存データを読み込みます")
        Dim exes As String = ReadUnicode(Path.Combine(StickRecords, "保存Exe情報.dat"))
        ' An exe row is its path, its kind, then the part after the home; app.exe has the kind
        ' ProgramFiles内 and the part after the ProgramFiles folder.
        Assert.Contains(Joined(Path.Combine(Home("src"), "Desktop", "tool.exe"), "マイドキュメント内", "/Desktop/tool.exe"), exes)
        Assert.Contains(Joined(Path.Combine(ProgramFiles("src"), "App", "app.exe"), "ProgramFiles内", "/App/app.exe"), exes)
        Dim records As String = ReadUnicode(Path.Combine(StickRecords, "保存Record情報.dat"))
        ' The record row shows the label without its number ("1  tool" becomes "tool"), the exe
        ' path with "/0" added, the file path, and the switch texts without 前 and 後.
        Assert.Contains(Joined("tool", "True", Path.Combine(Home("src"), "Desktop", "tool.exe") & "/0", Path.Combine(Home("src"), "Documents", "memo.txt"), "/a", "/b"), records)
        Assert.Contains(Joined(Environment.MachineName, "src"), ReadUnicode(Path.Combine(StickRecords, "保存Windows情報.dat")))
        Quit(p)
        ' After 一旦終了 the wizard's local Record情報 folder holds no files.
        Assert.Empty(Directory.GetFiles(Path.Combine(Folder("src"), "Record情報")))
    End Sub

    <Fact>
    Public Sub ASourceWithNoExesSavesItsFilesToTheStick()
        MakeBothPcs()
        Dim memo As String = Path.Combine(Home("src"), "Documents", "memo.txt")
        ' Record 1 uses exe number 0, that is none, and file 1, so the source has files but no
        ' exes to save.
        SaveMainData("src", {}, {memo}, {}, {Record("0  ", 0, 0, 0, 1), Record("1  memo", 0, 1, 0, 1)})
        Quit(SourceFirstStep())
        Assert.Contains(memo, ReadUnicode(Path.Combine(StickRecords, "保存File情報.dat")))
    End Sub

    <Fact>
    Public Sub PullingTheStickOutEndsTheWizard()
        MakeBothPcs()
        Dim p As Process = SourceFirstStep()
        ' The stick disappears while the wizard waits at its first step; the next box is one OK
        ' after which it must end.
        Directory.Delete(Stick, True)
        Answer("OK")
        Assert.True(p.WaitForExit(15000), "with no stick left the wizard ends")
    End Sub

    <Fact>
    Public Sub LoadAndSaveButtonsPutTheMainFoldersFilesOnTheStick()
        MakeBothPcs()
        Dim p As Process = SourceFirstStep()
        ' Both files are placed after the first step, so they reach the stick only through the two
        ' buttons, each of which returns to the same 一旦終了 step.
        Put(Path.Combine(Folder("src"), "CopyFiles", "copied.ini"), "ini")
        Click("レコード読み込み")
        WaitStep("一旦終了して、USBメモリをコピーしたい")
        Put(Path.Combine(Folder("src"), "ScriptFiles", "task.txt"), "task")
        Click("USBに情報保存")
        WaitStep("一旦終了して、USBメモリをコピーしたい")
        Assert.True(File.Exists(Path.Combine(StickRecords, "CopyFiles", "copied.ini")))
        Assert.True(File.Exists(Path.Combine(StickRecords, "ScriptFiles", "task.txt")))
        Quit(p)
    End Sub

    <Fact>
    Public Sub DestinationReadsTheStickAndListsWhatItLacks()
        Dim p As Process = BothPcsRead()
        ' There are four exes in all (tool, a, b and app); three exist at the same place under the
        ' destination's home, and app.exe does not. The files count the same way, with pic.png
        ' missing.
        WaitFor("無いEXE一覧 未解決 1  解決 3")
        WaitFor("無いファイル一覧 未解決 1  解決 3")
        Dim exes As String = Unicode(Folder("dst"), "Record情報", "Exe未解決一覧.dat")
        ' Each row is the source path, then the path planned on this PC, then 解決 or 未解決.
        Assert.Contains(Joined(Path.Combine(Home("src"), "Desktop", "tool.exe"), Path.Combine(Home("dst"), "Desktop", "tool.exe"), "解決"), exes)
        Assert.Contains(Joined(Path.Combine(ProgramFiles("src"), "App", "app.exe"), Path.Combine(ProgramFiles("dst"), "App", "app.exe"), "未解決"), exes)
        Assert.Contains(Joined(Path.Combine(Home("src"), "Pictures", "pic.png"), Path.Combine(Home("dst"), "Pictures", "pic.png"), "未解決"),
                        Unicode(Folder("dst"), "Record情報", "File未解決一覧.dat"))
        Quit(p)
    End Sub

    <Fact>
    Public Sub DestinationReadsASourceWithNoFilesAndOnlyTheDefaultRecord()
        MakeBothPcs()
        ' Only the default record remains, which is not copied, and there are no files; the
        ' destination must still read the stick and quit.
        SaveMainData("src", {Path.Combine(Home("src"), "Desktop", "tool.exe")}, {}, {}, {Record("0  ", 0, 0, 0, 1)})
        SourceSavesToStick()
        Quit(DestinationReads())
    End Sub

    <Fact>
    Public Sub RecheckResolvesWhatIsFoundNowAndKeepsTheResolutionsMade()
        Dim p As Process = BothPcsRead()
        ExeTakesTheDummy()
        ' pic.png appears only after the first read, so 調査 must resolve it while app.exe keeps the
        ' Dummy taken before.
        Dim planned As String = Put(Path.Combine(Home("dst"), "Pictures", "pic.png"), "pic")
        Click("ファイルがあるか調査")
        WaitStep("コピー元にあってコピー先のコンピュータにないEXE")
        WaitFor("無いファイル一覧 全 4個 解決")
        WaitFor("無いEXE一覧 全 4個 解決")
        Assert.Contains(Joined(planned, "解決"), Unicode(Folder("dst"), "Record情報", "File未解決一覧.dat"))
        Assert.Contains(Joined(Folder("dst") & "\EXE色々\Dummy.exe", "解決"), Unicode(Folder("dst"), "Record情報", "Exe未解決一覧.dat"))
        Quit(p)
    End Sub

    <Fact>
    Public Sub TheHomeFolderRowMapsToThisPcsHome()
        MakeBothPcs()
        Dim tool As String = Path.Combine(Home("src"), "Desktop", "tool.exe")
        SaveMainData("src", {tool}, {Home("src"), Path.Combine(Home("src"), "Documents", "memo.txt")}, {}, {Record("0  ", 0, 0, 0, 1), Record("1  tool", 1, 1, 0, 1)})
        SourceSavesToStick()
        Dim p As Process = DestinationReads()
        WaitFor("無いファイル一覧 全 2個 解決")
        Assert.Contains(Joined(Home("src"), Home("dst"), "解決"), Unicode(Folder("dst"), "Record情報", "File未解決一覧.dat"))
        Quit(p)
    End Sub

    <Fact>
    Public Sub SourceReadsTheWindowsToolsThatTheBridgeLays()
        ' The repository's windows-tools.sh runs first, so the C:\Windows path in the source data
        ' exists for the wizard.
        Using bridge As Process = Process.Start("bash", """" & Path.Combine(RepoRoot, "012_App", "windows-tools.sh") & """")
            bridge.WaitForExit()
        End Using
        MakeBothPcs()
        SaveMainData("src", {"C:\Windows\explorer.exe"}, {Path.Combine(Home("src"), "Documents", "memo.txt")}, {}, {Record("0  ", 0, 0, 0, 1), Record("1  explorer", 1, 1, 0, 1)})
        Quit(SourceFirstStep())
        Assert.Contains("C:\Windows\explorer.exe", ReadUnicode(Path.Combine(StickRecords, "保存Exe情報.dat")))
    End Sub

    <Fact>
    Public Sub MissingExeScreenListsJumpsZoomsAndTakesTheDummy()
        Dim p As Process = BothPcsRead()
        Click("無いEXE一覧")
        WaitFor("EXE　解決数 3 /  総数 4")
        WaitFor("選択No. 1/4")
        ClickIn("EXE　解決数", 935, 192)
        WaitFor("選択No. 4/4")
        ' The zoom is measured on the label that shows 前 and the selected source path.
        Dim path_ As String = "前 " & Path.Combine(ProgramFiles("src"), "App", "app.exe")
        AssertZoomEnlarges(path_)
        Click("仮")
        Answer("Yes")
        WaitFor("EXE　解決数 4 /  総数 4")
        CloseWindow("EXE　解決数")
        Answer("OK")
        WaitStep("コピー元にあってコピー先のコンピュータにないファイル")
        Assert.Contains(Joined(Path.Combine(ProgramFiles("src"), "App", "app.exe"), Folder("dst") & "\EXE色々\Dummy.exe", "解決"),
                        Unicode(Folder("dst"), "Record情報", "Exe未解決一覧.dat"))
        Quit(p)
    End Sub

    <Fact>
    Public Sub MissingExeScreenAcceptsThePlannedPath()
        Dim p As Process = BothPcsRead()
        ' app.exe now exists where it was planned, so 現在位置に決定 can accept that path.
        Put(Path.Combine(ProgramFiles("dst"), "App", "app.exe"), "MZapp")
        OpenOnLast("無いEXE一覧", "EXE　解決数")
        Click("現在位置に決定")
        Answer("Yes")
        WaitFor("EXE　解決数 4 /  総数 4")
        Assert.Contains(Joined(Path.Combine(ProgramFiles("dst"), "App", "app.exe"), "解決"), Unicode(Folder("dst"), "Record情報", "Exe未解決一覧.dat"))
        CloseWindow("EXE　解決数")
        Answer("OK")
        Quit(p)
    End Sub

    <Fact>
    Public Sub MissingFilesScreenFindsTheFileInTheProfile()
        MakeBothPcs()
        ' pic.png exists only in another folder of the destination's home, so only the profile
        ' search can find it.
        Put(Path.Combine(Home("dst"), "old", "pic.png"), "pic")
        SourceSavesToStick()
        Dim p As Process = DestinationReads()
        Click("無いファイル一覧")
        WaitFor("ﾌｧｲﾙ　解決数 3 /  総数 4")
        ClickIn("ﾌｧｲﾙ　解決数", 935, 192)
        Click("検索準備")
        Answer("Yes")
        Answer("OK")
        ' Searching and answering its box ends with one result, the path put there above.
        ClickExactly("検索")
        Answer("OK")
        WaitFor("検索結果 1")
        ' A double-click on a result line takes it. Mono's TextBox counts lines from 1, so the
        ' line above the found path is the one to click.
        Click("ﾌｧｲﾙ　解決数", 150, 73, times:=2)
        Answer("Yes")
        WaitFor("ﾌｧｲﾙ　解決数 4 /  総数 4")
        Assert.Contains(Joined(Path.Combine(Home("dst"), "old", "pic.png"), "解決"), Unicode(Folder("dst"), "Record情報", "File未解決一覧.dat"))
        CloseWindow("ﾌｧｲﾙ　解決数")
        Answer("OK")
        Answer("OK")
        WaitStep("一旦終了して、USBメモリをコピー元")
        Quit(p)
    End Sub

    <Fact>
    Public Sub UsedFilesGoFromTheSourceToTheDestinationByStick()
        ' A full first round leaves pic.png unresolved. The source's next start then offers to
        ' carry the unresolved files.
        Quit(BothPcsRead())
        Dim p As Process = Start("src")
        WaitStep("コピー元のコンピュータからUSBに未解決のファイルを全てコピー")
        Click("使用ファイルを読み込んで")
        Answer("OK")
        WaitStep("一旦終了して、USBメモリをコピー先")
        ' On the stick a carried file is named by its whole source path with "/" replaced, so the
        ' test builds the name the same way.
        Assert.True(File.Exists(Path.Combine(StickRecords, "Files", Path.Combine(Home("src"), "Pictures", "pic.png").Replace("/", "鯵n"))))
        Quit(p)
        p = Start("dst")
        WaitStep("USBに保存した未解決ファイルをコピー先")
        Click("USBから読み込んで")
        Answer("OK")
        ' The destination copies the file into its CopyFiles folder and records that path, written
        ' with "\", as resolved.
        Assert.Equal("pic", File.ReadAllText(Path.Combine(Folder("dst"), "CopyFiles", "pic.png")).Trim())
        Assert.Contains(Joined(Folder("dst") & "\CopyFiles\pic.png", "解決"), Unicode(Folder("dst"), "Record情報", "File未解決一覧.dat"))
        Quit(p)
    End Sub

    <Fact>
    Public Sub CompletionCheckWaitsForEveryExeAndFile()
        Dim p As Process = BothPcsRead()
        ExeTakesTheDummy()
        FileTakesTheDummy()
        WaitStep("いままで準備した保存情報からレコード情報を作成します")
        ' The flag file shows that every exe and file is resolved.
        Assert.True(File.Exists(Path.Combine(Folder("dst"), "Record情報", "ExeAndFile準備完了.dat")))
        Answer("OK")
        Quit(p)
    End Sub

    <Fact>
    Public Sub RecordsAreBuiltMergedAndSetWithThisPcsPaths()
        Dim p As Process = BothPcsRead()
        ExeTakesTheDummy()
        FileTakesTheDummy()
        Answer("OK")
        BuildMergeAndSave()
        Dim exes As String() = File.ReadAllLines(Path.Combine(Data("dst"), "保存ExeFile.dat"), Encoding.Unicode)
        Dim files As String() = File.ReadAllLines(Path.Combine(Data("dst"), "保存NormalFile.dat"), Encoding.Unicode)
        Dim records As String = Joined(File.ReadAllLines(Path.Combine(Data("dst"), "保存RecordFile.dat"), Encoding.Unicode))
        ' The source's record 1 (tool.exe, memo.txt, /a, /b at 01/02/03) with this PC's paths.
        Dim tool As Integer = Array.FindIndex(exes, Function(l) l.StartsWith(Path.Combine(Home("dst"), "Desktop", "tool.exe") & "/"))
        Dim memo As Integer = Array.IndexOf(files, Path.Combine(Home("dst"), "Documents", "memo.txt"))
        Assert.True(tool > 0 And memo > 0, String.Join("|", exes) & String.Join("|", files))
        ' The merged record has this PC's numbers for tool.exe and memo.txt, switches 2 and 3, the
        ' fixed time and numbers, ".txt" in the key line, and then False and True.
        Assert.Contains(Joined(CStr(tool), CStr(memo), "2", "3", "01/02/03", "4", "5", "6", ".txt", "False", "True"), records)
        ' The Dummy exe is added to this PC's exe list with kind 0 and catalog なし_.
        Assert.Contains(Folder("dst") & "\EXE色々\Dummy.exe/0/なし_", exes)
        Assert.True(Directory.Exists(Path.Combine(Data("dst"), "保存設定")))
        Quit(p)
    End Sub

    <Fact>
    Public Sub ASecondRoundFindsTheCarriedFileInCopyFilesAndAddsItNoMore()
        MakeBothPcs()
        ' As the first round left the destination: pic.png carried into CopyFiles and in its list of files.
        Put(Path.Combine(Folder("dst"), "CopyFiles", "pic.png"), "pic")
        SaveMainData("dst", {Path.Combine(Home("dst"), "Desktop", "other.exe")}, {Folder("dst") & "\CopyFiles\pic.png"}, {}, {Record("0  ", 0, 0, 0, 1), Record("1  other", 1, 1, 0, 1)})
        SourceSavesToStick()
        Dim p As Process = DestinationReads()
        ' pic.png already lies in CopyFiles, so all four files count as resolved before any screen
        ' is used.
        WaitFor("無いファイル一覧 全 4個 解決")
        ExeTakesTheDummy()
        Click("無いファイル一覧")
        CloseWindow("ﾌｧｲﾙ　解決数")
        Answer("OK")
        Answer("OK")
        WaitStep("いままで準備した保存情報からレコード情報を作成します")
        Answer("OK")
        BuildMergeAndSave()
        Dim files As String() = File.ReadAllLines(Path.Combine(Data("dst"), "保存NormalFile.dat"), Encoding.Unicode)
        ' Replacing "/" with "\" makes both spellings of the path count, so exactly one line may
        ' name the carried file.
        Assert.Single(Array.FindAll(files, Function(l) l.Replace("/", "\").EndsWith("\CopyFiles\pic.png")))
        Quit(p)
    End Sub

    <Fact>
    Public Sub AMissingFileTravelsWithNoChecksum()
        MakeBothPcs()
        Dim gone As String = Path.Combine(Home("src"), "Documents", "gone.txt")
        SaveMainData("src", {Path.Combine(Home("src"), "Desktop", "tool.exe")}, {Path.Combine(Home("src"), "Documents", "memo.txt"), gone}, {}, {Record("0  ", 0, 0, 0, 1), Record("1  tool", 1, 1, 0, 1)})
        Quit(SourceFirstStep())
        Dim rows As String() = File.ReadAllLines(Path.Combine(StickRecords, "保存File情報.dat"), Encoding.Unicode)
        Dim at As Integer = Array.IndexOf(rows, gone)
        ' After the path: kind, mapped path, number, 存在しない, time, then the checksum, empty (not memo.txt's, the row before).
        Assert.Equal({"存在しない", ""}, {rows(at + 4), rows(at + 6)})
    End Sub

    <Fact>
    Public Sub StartingOverDeletesTheWorkData()
        MakeBothPcs()
        Dim p As Process = SourceFirstStep()
        Click("やりなおし（消去）")
        Answer("Yes")
        Answer("OK")
        Assert.True(p.WaitForExit(15000), "the wizard ends to be run again")
        Assert.False(Directory.Exists(StickRecords))
        Assert.False(Directory.Exists(Path.Combine(Folder("src"), "Record情報")))
    End Sub

    <Fact>
    Public Sub DropBoxTakesTheTargetOfADroppedShortcut()
        NewHome()
        Dim target As String = Put(Path.Combine(Root, "tools", "app.exe"), "MZapp")
        Dim link As String = Path.Combine(Root, "app.lnk")
        ' CreateObject finds WshShell by its ProgId "WScript.Shell", so this writes an actual .lnk
        ' whose target is app.exe.
        Dim shortcut As Object = CreateObject("WScript.Shell").CreateShortcut(link)
        shortcut.TargetPath = target
        shortcut.Save()
        Dim wizard As Reflection.Assembly = Reflection.Assembly.Load("異Windows間コピー")
        Dim viewState As Type = wizard.GetType("App.ViewState")
        ' LastName ".exe" sets up the box as one that wants an exe.
        viewState.GetField("LastName").SetValue(Nothing, ".exe")
        Using tray As Form = CType(Activator.CreateInstance(wizard.GetType("App.TrayForm")), Form)
            tray.Show()
            Dim dropped As New DataObject(DataFormats.FileDrop, New String() {link})
            ' The drop handler is called directly by name with a FileDrop holding the .lnk path;
            ' it must store the link's target, not the link.
            Invoke(tray, "LoadDroppedFile", tray, New DragEventArgs(dropped, 0, 0, 0, DragDropEffects.Copy, DragDropEffects.Copy))
            Assert.Equal(target, viewState.GetField("LastPath").GetValue(Nothing))
            Assert.False(tray.Visible, "an .exe dropped where an .exe is wanted closes the box")
        End Using
    End Sub

    <Fact>
    Public Sub MissingExeScreenTakesAFileChosenInTheDialog()
        MakeBothPcs()
        ' The chosen file is outside the planned place, so only the dialog can name it.
        Dim chosen As String = Put(Path.Combine(Root, "dst", "old", "app.exe"), "MZapp")
        SourceSavesToStick()
        Dim p As Process = DestinationReads()
        OpenOnLast("無いEXE一覧", "EXE　解決数")
        ChooseInDialog("File選択", chosen)
        Answer("Yes")
        WaitFor("EXE　解決数 4 /  総数 4")
        Assert.Contains(Joined(chosen, "解決"), Unicode(Folder("dst"), "Record情報", "Exe未解決一覧.dat"))
        CloseWindow("EXE　解決数")
        Answer("OK")
        Quit(p)
    End Sub

    <Fact>
    Public Sub MissingFilesScreenJumpsZoomsAndAcceptsThePlannedPath()
        Dim p As Process = BothPcsRead()
        Dim planned As String = Put(Path.Combine(Home("dst"), "Pictures", "pic.png"), "pic")
        Click("無いファイル一覧")
        WaitFor("選択No. 1/4")
        ClickIn("ﾌｧｲﾙ　解決数", 935, 192)
        WaitFor("選択No. 4/4")
        Dim label As String = "前 " & Path.Combine(Home("src"), "Pictures", "pic.png")
        AssertZoomEnlarges(label)
        Click("現在位置に決定")
        Answer("Yes")
        WaitFor("ﾌｧｲﾙ　解決数 4 /  総数 4")
        Assert.Contains(Joined(planned, "解決"), Unicode(Folder("dst"), "Record情報", "File未解決一覧.dat"))
        CloseWindow("ﾌｧｲﾙ　解決数")
        Answer("OK")
        Answer("OK")
        Quit(p)
    End Sub

    <Fact>
    Public Sub StartWithoutTheMainProgramsDataSaysSoAndEnds()
        ' This PC has the main exe but no saved data, since SaveMainData is never called for it.
        MakePc("src")
        Directory.CreateDirectory(Stick)
        Dim p As Process = Start("src")
        Answer("OK")
        Assert.True(p.WaitForExit(10000), "the main program has to have saved its data first")
    End Sub

    <Fact>
    Public Sub MissingExeScreenRefusesAFileOfAnotherAccount()
        Dim p As Process = BothPcsRead()
        OpenOnLast("無いEXE一覧", "EXE　解決数")
        ChooseInDialog("File選択", Path.Combine(Home("src"), "Desktop", "tool.exe"))
        ' A file under the source's home is refused with one OK box, and the count stays at 3 of
        ' 4. The 警告 window stays open until it is closed after the screen.
        Answer("OK")
        WaitFor("EXE　解決数 3 /  総数 4")
        CloseWindow("EXE　解決数")
        CloseWindow("警告")
        Quit(p)
    End Sub

    <Fact>
    Public Sub MissingFilesScreenTakesAFileChosenInTheDialog()
        MakeBothPcs()
        Dim chosen As String = Put(Path.Combine(Root, "dst", "old", "pic.png"), "pic")
        SourceSavesToStick()
        Dim p As Process = DestinationReads()
        OpenOnLast("無いファイル一覧", "ﾌｧｲﾙ　解決数")
        ChooseInDialog("ﾌｧｲﾙ選択", chosen)
        Answer("Yes")
        WaitFor("ﾌｧｲﾙ　解決数 4 /  総数 4")
        Assert.Contains(Joined(chosen, "解決"), Unicode(Folder("dst"), "Record情報", "File未解決一覧.dat"))
        CloseWindow("ﾌｧｲﾙ　解決数")
        Answer("OK")
        Answer("OK")
        Quit(p)
    End Sub

    <Fact>
    Public Sub AThirdPcIsTurnedAwayAndTheStickKept()
        Quit(BothPcsRead())
        MakePc("third")
        SaveMainData("third", {Put(Path.Combine(Home("third"), "Desktop", "x.exe"), "MZx")}, {}, {}, {Record("0  ", 0, 0, 0, 1)})
        Dim p As Process = Start("third")
        ' A third PC that matches neither saved PC gets an OK and then a No, and the wizard ends;
        ' the stick's record of the two PCs must stay.
        Answer("OK")
        Answer("No")
        Assert.True(p.WaitForExit(15000), "neither the source nor the destination: the wizard ends")
        Assert.True(File.Exists(Path.Combine(StickRecords, "保存Windows情報.dat")))
    End Sub
End Class

' Tests for the startup tester program. Most tests run it as a separate process: LayOutMain builds
' a throwaway main folder from the built exes and can add a list, StartTester starts the tester
' under a fresh HOME, and the test then checks the flag files in the main folder and AppData and
' the report on the Desktop. Message boxes are answered by clicking them through xdotool, and the
' tester's window is closed with an X ClientMessage sent directly through libX11. The remaining
' tests reach the default ExeTestForm by reflection and call its handlers by name.
Imports System.Linq
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports ExeStartupCheck

''' <summary>
''' 各EXE起動試験.exe (007_ExeStartupCheck), run on a main folder that each test lays out from the
''' built suite's exes: 休止.exe and 短時間タイマー.exe answer the start test, 実行のみ.exe does not.
''' </summary>
Public Class ExeStartupCheck007Tests

    ''' <summary>A main folder 起動時刻管理 with the tester and the answering and silent exes in EXE色々, and the list.</summary>
    Private Shared Function LayOutMain(ParamArray listLines() As String) As String
        ' A new GUID folder for each call keeps the flags and lists of one test out of every other
        ' test, while the main folder itself keeps the fixed name 起動時刻管理.
        Dim main As String = Path.Combine(Path.GetTempPath(), "main-" & Guid.NewGuid().ToString("N"), "起動時刻管理")
        Dim helpers As String = Path.Combine(main, "EXE色々")
        Directory.CreateDirectory(helpers)
        ' The DLLs go beside the exes in EXE色々 so the copied exes can load the assemblies they
        ' reference.
        For Each file As String In Directory.GetFiles(HelperFolder, "*.dll")
            IO.File.Copy(file, Path.Combine(helpers, Path.GetFileName(file)))
        Next
        For Each name As String In {"各EXE起動試験.exe", "休止.exe", "短時間タイマー.exe", "実行のみ.exe"}
            IO.File.Copy(Path.Combine(HelperFolder, name), Path.Combine(helpers, name))
        Next
        ' With no lines, 使用Files is never created, which is the case MissingListIsReportedAndEnds
        ' relies on.
        If listLines.Length > 0 Then
            Directory.CreateDirectory(Path.Combine(main, "使用Files"))
            IO.File.WriteAllLines(Path.Combine(main, "使用Files", "動作Name.dat"), listLines)
        End If
        Return main
    End Function

    ''' <summary>
    ''' Starts the tester with a fresh HOME. The exes that it starts by a path written with "\" find
    ''' their DLLs through MONO_PATH (Mono looks for them beside the path as written).
    ''' </summary>
    Private Shared Function StartTester(main As String, ByRef home As String) As Process
        ' The new HOME goes back through ByRef because callers look for the report under its
        ' Desktop folder.
        home = NewHome()
        For Each folder As String In {"Desktop", "Pictures", "Music"}
            Directory.CreateDirectory(Path.Combine(home, folder))
        Next
        ' The tester inherits this process's environment when it starts. The colon-separated
        ' MONO_PATH searches EXE色々 first, then the main folder.
        Environment.SetEnvironmentVariable("MONO_PATH", Path.Combine(main, "EXE色々") & ":" & main)
        Try
            Return StartExe(Path.Combine(main, "EXE色々", "各EXE起動試験.exe"), "", home)
        Finally
            ' Clearing the variable right after the start keeps it from reaching processes started
            ' later by other tests.
            Environment.SetEnvironmentVariable("MONO_PATH", Nothing)
        End Try
    End Function

    ''' <summary>The default instance of ExeTestForm, which the notices hand their end to.</summary>
    Private Shared Function DefaultTester() As ExeTestForm
        Dim project As Type = GetType(ExeTestForm).Assembly.GetType("My.MyProject")
        ' Forms is a non-public static property of My.MyProject, so only reflection can read it.
        ' Its ExeTestForm property yields the default instance.
        Dim forms As Object = project.GetProperty("Forms", BindingFlags.Static Or BindingFlags.NonPublic).GetValue(Nothing)
        Return CType(forms.GetType().GetProperty("ExeTestForm").GetValue(forms), ExeTestForm)
    End Function

    ''' <summary>
    ''' Checks five times a second, so 60 seconds allows 300 checks. On timeout it returns silently,
    ''' and the caller's following read of the file is what fails.
    ''' </summary>
    Private Shared Sub WaitFor(filePath As String, seconds As Integer)
        For i As Integer = 1 To seconds * 5
            If File.Exists(filePath) Then Exit Sub
            Threading.Thread.Sleep(200)
        Next
    End Sub

    <Fact>
    Public Sub AllAnsweringWritesTheOkFlagAndEnds()
        ' The empty line sits between two entries, and the run is still expected to finish with
        ' the OK flag.
        Dim main As String = LayOutMain("休止.exe", "", "短時間タイマー.exe", "END")
        Dim home As String = Nothing
        Using p As Process = StartTester(main, home)
            ' TestFile.Flag in AppData must exist while the exes are still being tried, and must
            ' be gone once the tester has ended.
            Threading.Thread.Sleep(2000)
            Assert.True(File.Exists(Path.Combine(AppData(), "TestFile.Flag")), "the flag that each exe answers in")
            Assert.True(p.WaitForExit(60000))
        End Using
        Assert.StartsWith("起動確認  ", File.ReadAllText(Path.Combine(main, "起動OK.Flag")))
        Assert.False(File.Exists(Path.Combine(AppData(), "TestFile.Flag")))
        Assert.False(File.Exists(Path.Combine(main, "調査中断.Flag")))
    End Sub

    <Fact>
    Public Sub ShippedListTestsEveryExeOfTheBuiltSuite()
        Dim main As String = Path.Combine(Path.GetTempPath(), "main-" & Guid.NewGuid().ToString("N"), "起動時刻管理")
        Directory.CreateDirectory(Path.GetDirectoryName(main))
        ' The shipped main folder is copied whole with cp -r, with its own list and exes, instead
        ' of being laid out.
        Process.Start("cp", "-r """ & MainFolder & """ """ & main & """").WaitForExit()
        Dim home As String = Nothing
        Using p As Process = StartTester(main, home)
            ' The exit result is ignored here. If the OK flag is missing, the assert shows the
            ' report's text, or "no result", as its message.
            p.WaitForExit(150000)
        End Using
        Dim report As String = Path.Combine(home, "Desktop", "修正・復元の必要なファイル.txt")
        Assert.True(File.Exists(Path.Combine(main, "起動OK.Flag")), If(File.Exists(report), File.ReadAllText(report), "no result"))
    End Sub

    <Fact>
    Public Sub FailuresAreReportedOnTheDesktopAndShown()
        ' One entry answers, one never answers, and one file does not exist, so exactly two lines
        ' should be reported.
        Dim main As String = LayOutMain("休止.exe", "短時間タイマー.exe", "実行のみ.exe", "無い.exe", "END")
        Dim home As String = Nothing
        Using p As Process = StartTester(main, home)
            Dim report As String = Path.Combine(home, "Desktop", "修正・復元の必要なファイル.txt")
            WaitFor(report, 60)
            Dim lines As String() = File.ReadAllLines(report)
            ' A silent exe gets four ASCII spaces and 異常終了. A missing file gets an ideographic
            ' space and なし.
            Assert.Equal({"実行のみ.exe    異常終了", "無い.exe　なし"}, lines.Take(2).ToArray())
            Assert.Equal("", lines(2))
            Threading.Thread.Sleep(2500)
            Assert.False(p.HasExited, "the message waits")
            ' --sync makes xdotool wait until the OK window is visible before pointing and
            ' clicking.
            XDo("search --sync --onlyvisible --name ^OK$ mousemove --window %1 5 5 click 1")   ' the message's OK (keys go where the pointer is)
            Assert.True(p.WaitForExit(10000))     ' then it opens the report, which Mono refuses, and ends there
        End Using
        Assert.False(File.Exists(Path.Combine(main, "起動OK.Flag")))
        Assert.False(File.Exists(Path.Combine(main, "調査中断.Flag")))
    End Sub

    <Fact>
    Public Sub CrossedOutLineIsLeftOutAndTheNextTested()
        ' If the ×-marked line were tested, ×休止.exe would have been reported as missing. A first
        ' report line of 無い.exe shows it was skipped.
        Dim main As String = LayOutMain("休止.exe", "×休止.exe", "無い.exe", "END")
        Dim home As String = Nothing
        Using p As Process = StartTester(main, home)
            Dim report As String = Path.Combine(home, "Desktop", "修正・復元の必要なファイル.txt")
            WaitFor(report, 60)
            Assert.Equal("無い.exe　なし", File.ReadAllLines(report)(0))
            XDo("search --sync --onlyvisible --name ^OK$ mousemove --window %1 5 5 click 1")
            Assert.True(p.WaitForExit(10000))
        End Using
    End Sub

    <DllImport("libX11.so.6")> Private Shared Function XOpenDisplay(name As IntPtr) As IntPtr
    End Function
    <DllImport("libX11.so.6")> Private Shared Function XInternAtom(display As IntPtr, name As String, onlyIfExists As Boolean) As IntPtr
    End Function
    <DllImport("libX11.so.6")> Private Shared Function XSendEvent(display As IntPtr, window As IntPtr, propagate As Boolean, mask As IntPtr, xEvent As IntPtr) As Integer
    End Function
    <DllImport("libX11.so.6")> Private Shared Function XCloseDisplay(display As IntPtr) As Integer
    End Function

    ''' <summary>Asks a window to close as a window manager's close box does (WM_DELETE_WINDOW); Xvfb has none.</summary>
    Private Shared Sub CloseWindow(window As Long)
        Dim display As IntPtr = XOpenDisplay(IntPtr.Zero)
        ' 192 bytes is the size of an XEvent on 64-bit X. The loop zeroes it in 24 steps of 8
        ' bytes, from offset 0 to 184.
        Dim xEvent As IntPtr = Marshal.AllocHGlobal(192)
        For offset As Integer = 0 To 184 Step 8
            Marshal.WriteInt64(xEvent, offset, 0)
        Next
        Marshal.WriteInt32(xEvent, 0, 33)                                           ' ClientMessage
        ' On 64-bit, XClientMessageEvent holds window at offset 32, message_type at 40, format at
        ' 48 and data.l[0] at 56. Format 32 means data is read as longs.
        Marshal.WriteInt64(xEvent, 32, window)
        Marshal.WriteIntPtr(xEvent, 40, XInternAtom(display, "WM_PROTOCOLS", False))
        Marshal.WriteInt32(xEvent, 48, 32)
        Marshal.WriteIntPtr(xEvent, 56, XInternAtom(display, "WM_DELETE_WINDOW", False))
        ' An event mask of zero with no propagation delivers the event to the client that created
        ' the window, which is the tester.
        XSendEvent(display, New IntPtr(window), False, IntPtr.Zero, xEvent)
        ' XCloseDisplay flushes the output buffer, so the event is only really sent here. The
        ' buffer is freed after that.
        XCloseDisplay(display)
        Marshal.FreeHGlobal(xEvent)
    End Sub

    Private Shared Function ExeWindows() As String()
        ' xdotool prints one window ID per line for every visible window whose name ends in exe.
        Dim info As New ProcessStartInfo("xdotool", "search --onlyvisible --name exe$") With {.UseShellExecute = False, .RedirectStandardOutput = True}
        Using search As Process = Process.Start(info)
            Dim found As String = search.StandardOutput.ReadToEnd()
            search.WaitForExit()
            Return found.Split({vbLf}, StringSplitOptions.RemoveEmptyEntries)
        End Using
    End Function

    <Fact>
    Public Sub ClosingBeforeTheEndLeavesTheAbortFlag()
        Dim main As String = LayOutMain("休止.exe", "短時間タイマー.exe", "END")
        Dim home As String = Nothing
        ' Windows named like this that existed before the start are taken away later, leaving only
        ' the tester's window.
        Dim before As String() = ExeWindows()
        Using p As Process = StartTester(main, home)
            Dim window As String = Nothing
            For i As Integer = 1 To 50     ' its window shows while the warning fades in, before any exe starts
                Threading.Thread.Sleep(200)
                window = ExeWindows().Except(before).FirstOrDefault()
                If window IsNot Nothing Then Exit For
            Next
            CloseWindow(CLng(window))
            Assert.True(p.WaitForExit(10000))
        End Using
        ' Closing before the END line must leave 調査中断.Flag and no OK flag.
        Assert.True(File.Exists(Path.Combine(main, "調査中断.Flag")))
        Assert.False(File.Exists(Path.Combine(AppData(), "TestFile.Flag")))
        Assert.False(File.Exists(Path.Combine(main, "起動OK.Flag")))
    End Sub

    <Fact>
    Public Sub OkFlagSkipsTheTest()
        Dim main As String = LayOutMain("休止.exe", "END")
        ' An OK flag that already exists must make the tester skip all starts, so TestFile.Flag
        ' never appears.
        File.WriteAllText(Path.Combine(main, "起動OK.Flag"), "起動確認")
        Dim home As String = Nothing
        Using p As Process = StartTester(main, home)
            Assert.True(p.WaitForExit(15000))
        End Using
        Assert.False(File.Exists(Path.Combine(AppData(), "TestFile.Flag")))
        Assert.True(File.Exists(Path.Combine(main, "調査中断.Flag")), "it ends through its close, before the END line")
    End Sub

    <Fact>
    Public Sub MissingListIsReportedAndEnds()
        ' With no arguments, neither 使用Files nor 動作Name.dat exists.
        Dim main As String = LayOutMain()
        Dim home As String = Nothing
        Using p As Process = StartTester(main, home)
            Threading.Thread.Sleep(3000)
            Assert.False(p.HasExited, "the message waits")
            Assert.False(File.Exists(Path.Combine(AppData(), "TestFile.Flag")))
            XDo("search --sync --onlyvisible --name ^OK$ mousemove --window %1 5 5 click 1")   ' the message's OK (keys go where the pointer is)
            Assert.True(p.WaitForExit(10000))
        End Using
    End Sub

    <Fact>
    Public Sub NoticeEndLetsTheTesterGoOn()
        NewHome()
        Using tester As ExeTestForm = DefaultTester()
            ' Setting the flag first means a False afterwards shows that ShowMessage itself
            ' cleared it.
            tester._isReady = True
            tester.ShowMessage("起動試験", "「休止.exe」は正常起動します")
            Assert.False(tester._isReady, "the tester waits while the notice shows")
            Dim notice As NotificationForm = Application.OpenForms.OfType(Of NotificationForm)().Single()
            Assert.Equal("起動試験", notice.Text)
            ' The start notice stays 2500 ms. The final all-clear notice below stays 7500 ms.
            Assert.Equal(2500, notice.CloseTimer.Interval)
            ' Calling the tick handler directly stands in for waiting out the timer. It must give
            ' the tester back its ready flag and dispose the notice.
            Invoke(notice, "CloseTimer_Tick", notice, EventArgs.Empty)
            Assert.True(tester._isReady)
            Assert.True(notice.IsDisposed)
            tester.ShowMessage("問題なし", "全EXEファイルが正常に起動できました")
            notice = Application.OpenForms.OfType(Of NotificationForm)().Single()
            Assert.Equal(7500, notice.CloseTimer.Interval)
            ' The second notice's tick is never run, so it is disposed here to keep it out of
            ' later tests' OpenForms.
            notice.Dispose()
        End Using
    End Sub

    <Fact>
    Public Sub MouseOverTheTextShowsTheWarningAgain()
        NewHome()
        Using tester As ExeTestForm = DefaultTester()
            ' The stored height is 420 and the form is shrunk to 348. Entering the text box must
            ' restore exactly the stored value.
            SetField(tester, "最初の高さ", 420)
            tester.Height = 348
            Invoke(tester, "WarningLabel_MouseEnter", tester.NormalTextBox, EventArgs.Empty)
            Assert.Equal(420, tester.Height)
        End Using
    End Sub

    <Fact>
    Public Sub ResultBoxesKeepTheirEndInView()
        NewHome()
        Using tester As ExeTestForm = DefaultTester()
            tester.NormalTextBox.Text &= "休止.exe" & vbCrLf
            tester.ErrorTextBox.Text &= "実行のみ.exe    異常終了" & vbCrLf & "無い.exe　なし" & vbCrLf
            ' The caret is expected one character before the end. For example, "休止.exe" plus CRLF
            ' is 8 characters, so SelectionStart must be 7.
            Assert.Equal(tester.NormalTextBox.Text.Length - 1, tester.NormalTextBox.SelectionStart)
            Assert.Equal(tester.ErrorTextBox.Text.Length - 1, tester.ErrorTextBox.SelectionStart)
        End Using
    End Sub
End Class

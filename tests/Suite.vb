Imports System.Collections.Generic
Imports System.Diagnostics
Imports System.Reflection

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' What the tests share: the built suite's folders, a fresh HOME for each test (AppData is
''' $HOME/.config under Mono), starting an exe of the suite as its own process, and reaching the
''' private members that the forms' handlers are.
''' </summary>
Public Module Suite
    Public ReadOnly RepoRoot As String = FindRoot()
    Public ReadOnly MainFolder As String = Path.Combine(RepoRoot, "build", "起動時刻管理")
    Public ReadOnly HelperFolder As String = Path.Combine(MainFolder, "EXE色々")

    Private Function FindRoot() As String
        Dim dir As String = AppDomain.CurrentDomain.BaseDirectory
        Do Until File.Exists(Path.Combine(dir, "Directory.Build.props"))
            dir = Path.GetDirectoryName(dir.TrimEnd("/"c))
        Loop
        Return dir
    End Function

    <Runtime.InteropServices.DllImport("__Internal")>
    Private Function mono_runtime_set_main_args(argc As Integer, argv() As String) As Integer
    End Function

    Private ReadOnly TestHostArgs() As String = Environment.GetCommandLineArgs()

    ''' <summary>
    ''' Points Application.StartupPath at the given exe's folder (Mono's setter of the program's arguments:
    ''' the first is the program), so a form made in this process looks for its files there; with none, back.
    ''' </summary>
    Public Sub SetProgramPath(Optional exe As String = Nothing)
        If exe Is Nothing Then mono_runtime_set_main_args(TestHostArgs.Length, TestHostArgs) Else mono_runtime_set_main_args(1, {exe})
    End Sub

    ''' <summary>A new empty HOME with the ALSA null device, made the HOME of this process.</summary>
    Public Function NewHome() As String
        EndLeftovers()
        Dim home As String = Path.Combine(Path.GetTempPath(), "suite-home-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(Path.Combine(home, ".config"))
        File.WriteAllText(Path.Combine(home, ".asoundrc"), "pcm.!default { type null }" & vbLf & "ctl.!default { type hw card 0 }" & vbLf)
        For Each pair As KeyValuePair(Of String, String) In HomeVariables(home)
            Environment.SetEnvironmentVariable(pair.Key, pair.Value)
        Next
        Return home
    End Function

    ''' <summary>
    ''' HOME and the XDG folders that Mono reads for the special folders: Mono keeps the HOME that
    ''' it read first, so within this process AppData, the Desktop and the media folders follow these.
    ''' </summary>
    Private Function HomeVariables(home As String) As Dictionary(Of String, String)
        Return New Dictionary(Of String, String) From {
            {"HOME", home}, {"XDG_CONFIG_HOME", Path.Combine(home, ".config")},
            {"XDG_DESKTOP_DIR", Path.Combine(home, "Desktop")}, {"XDG_PICTURES_DIR", Path.Combine(home, "Pictures")},
            {"XDG_MUSIC_DIR", Path.Combine(home, "Music")}, {"XDG_VIDEOS_DIR", Path.Combine(home, "Videos")}}
    End Function

    Public Function AppData() As String
        Return Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)
    End Function

    ''' <summary>Starts an exe of the built suite under Mono, as another part would, with the given HOME.</summary>
    Public Function StartExe(exePath As String, arguments As String, home As String) As Process
        Dim info As New ProcessStartInfo("mono", """" & exePath & """ " & arguments)
        info.UseShellExecute = False
        info.WorkingDirectory = Path.GetDirectoryName(exePath)
        info.EnvironmentVariables("MONO_IOMAP") = "all"
        info.EnvironmentVariables("MONO_PATH") = HelperFolder & ":" & MainFolder
        For Each pair As KeyValuePair(Of String, String) In HomeVariables(home)
            info.EnvironmentVariables(pair.Key) = pair.Value
        Next
        Dim started As Process = Process.Start(info)
        Leftovers.Add(started.Id)
        Return started
    End Function

    Private ReadOnly Leftovers As New List(Of Integer)

    ''' <summary>Ends what an earlier test started and left running (a failed test leaves its program open).</summary>
    Private Sub EndLeftovers()
        For Each id As Integer In Leftovers
            Try
                Process.GetProcessById(id).Kill()
            Catch ex As Exception
            End Try
        Next
        Leftovers.Clear()
    End Sub

    ''' <summary>
    ''' The start self-test of a part: with %AppData%\TestFile.Flag (holding flagText) there, the exe started with
    ''' this HOME shows its start check, writes its file name into the flag and ends. Gives what the flag then holds.
    ''' </summary>
    Public Function SelfTestAnswer(exePath As String, home As String, Optional flagText As String = "", Optional seconds As Integer = 20) As String
        Dim flag As String = Path.Combine(AppData(), "TestFile.Flag")
        File.WriteAllText(flag, flagText)
        Using p As Process = StartExe(exePath, "", home)
            Assert.True(p.WaitForExit(seconds * 1000), "the self-test ends the program")
        End Using
        Return File.ReadAllText(flag)
    End Function

    ''' <summary>Runs xdotool against this display (moving the pointer, typing).</summary>
    Public Sub XDo(arguments As String)
        Using p As Process = Process.Start(New ProcessStartInfo("xdotool", arguments) With {.UseShellExecute = False})
            p.WaitForExit()
        End Using
    End Sub

    ''' <summary>Runs xdotool against this display and gives what it printed (window ids, names, geometry).</summary>
    Public Function XOut(arguments As String) As String
        Dim info As New ProcessStartInfo("xdotool", arguments) With {.UseShellExecute = False, .RedirectStandardOutput = True, .StandardOutputEncoding = System.Text.Encoding.UTF8}
        Using p As Process = Process.Start(info)
            Dim text As String = p.StandardOutput.ReadToEnd()
            p.WaitForExit()
            Return text
        End Using
    End Function

    Private OwnClient As Long = -1

    ''' <summary>
    ''' Whether the window is this process's own (X gives each client one range of ids, 2^21 wide under Xvfb's
    ''' 256 clients): the in-process forms that tests leave here (012's label 透明度 50%) are no started program's.
    ''' </summary>
    Public Function OwnWindow(id As String) As Boolean
        If OwnClient < 0 Then
            Using probe As New Form()
                OwnClient = probe.Handle.ToInt64() >> 21
            End Using
        End If
        Return (CLng(id) >> 21) = OwnClient
    End Function

    ''' <summary>The visible windows of this display whose name is the given one (to the given depth: 2 is a form under openbox, 4 its own controls).</summary>
    Public Function WindowsNamed(name As String, Optional depth As Integer = -1) As List(Of String)
        Dim found As New List(Of String)
        For Each id As String In XOut("search --onlyvisible --maxdepth " & depth & " --name .").Split({vbLf}, StringSplitOptions.RemoveEmptyEntries)
            If XOut("getwindowname " & id).Trim() = name Then found.Add(id)
        Next
        Return found
    End Function

    Private Const Any As BindingFlags = BindingFlags.Instance Or BindingFlags.Static Or BindingFlags.Public Or BindingFlags.NonPublic

    ''' <summary>Calls a private member (a handler) of a form as its event would.</summary>
    Public Function Invoke(target As Object, name As String, ParamArray args() As Object) As Object
        Return target.GetType().GetMethod(name, Any).Invoke(target, args)
    End Function

    ''' <summary>
    ''' 起動時刻管理02.exe (012) for the tests that run it in this process. An exception in one of its handlers then goes to
    ''' the console as Mono writes it, without the Application.Exit that Mono adds when nothing handles it: that close asks
    ''' 012's exit confirmation, which left alone closes the shared windows and ends this process.
    ''' </summary>
    Public Function MainProgram() As Assembly
        Static handled As Boolean
        If Not handled Then
            AddHandler Application.ThreadException, Sub(sender, e) Console.WriteLine(e.Exception)
            handled = True
        End If
        Return Assembly.LoadFrom(Path.Combine(MainFolder, "起動時刻管理02.exe"))
    End Function

    Public Function GetField(target As Object, name As String) As Object
        Return target.GetType().GetField(name, Any).GetValue(target)
    End Function

    Public Sub SetField(target As Object, name As String, value As Object)
        target.GetType().GetField(name, Any).SetValue(target, value)
    End Sub
End Module

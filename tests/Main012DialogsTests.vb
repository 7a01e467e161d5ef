Imports System.Linq
Imports System.Reflection
Imports System.Threading

''' <summary>
''' 起動時刻管理02.exe (012): its exit as a process, and its window, tray, gadget and dialog jobs
''' driven in this process through AppState.MainFormInstance (the MainForm2 that the program creates).
''' </summary>
Public Class Main012DialogsTests

    Private Shared ReadOnly MainExe As String = Path.Combine(MainFolder, "起動時刻管理02.exe")

    Private Shared Function Width(id As String) As Integer
        Dim geometry As String = XOut("getwindowgeometry " & id)
        Dim at As Integer = geometry.IndexOf("Geometry: ")
        Return If(at < 0, 0, CInt(Val(geometry.Substring(at + 10).Split("x"c)(0))))
    End Function

    <Fact>
    Public Sub ClosingTheMainWindowThroughItsConfirmationSavesTheData()
        Dim home As String = NewHome()
        For Each shown As Form In Application.OpenForms.Cast(Of Form)().ToList() ' the other 012 classes' windows of the same names, in this process
            shown.Hide()
        Next
        Application.DoEvents() ' sends the hiding to the display: else the main window of this process stays up there, and is the one closed
        Using bridge As Process = Process.Start("bash", """" & Path.Combine(RepoRoot, "012_App", "windows-tools.sh") & """")
            bridge.WaitForExit()
        End Using
        Dim folder As String = Path.Combine(AppData(), "Galrero", "起動時刻管理2")
        Dim saved() As String = {"保存ExeFile.dat", "保存NormalFile.dat", "保存SwitchFile.dat", "保存RecordFile.dat", "起動時刻管理設定.dat"}
        Dim program As Process = StartExe(MainExe, "", home)
        Dim wm As WindowManager = Nothing
        Try
            ' The start, its notices answered, up to the main window (MainForm2, scaled from 964 x 569).
            Dim main As String = ""
            Dim until As Date = Now.AddSeconds(600) ' the start takes about 4 min alone (its notices wait for their answers), more on a loaded machine
            Do While main = "" OrElse WindowsNamed("初期設定中").Count > 0 OrElse Not saved.All(Function(n) File.Exists(Path.Combine(folder, n)))
                Assert.True(Now < until AndAlso Not program.HasExited, "the start did not reach the main window")
                For Each answer As String In WindowsNamed("OK").Concat(WindowsNamed("Yes")).Concat(WindowsNamed("新規")) ' 新規: the オプションの保存 of the shipped samples, as the start test answers it
                    XDo("mousemove --window " & answer & " 3 3 click 1")
                Next
                main = WindowsNamed("EXE起動時刻管理").FirstOrDefault(Function(id) Width(id) > 600)
                Thread.Sleep(2000)
            Loop
            Thread.Sleep(3000)
            Assert.False(program.HasExited, "the program ended by itself after its start")
            Dim before As Date = Now
            Thread.Sleep(1100)

            ' A window manager closes the main window as its close box does; 終了 answers the confirmation.
            wm = New WindowManager()
            until = Now.AddSeconds(120) ' a loaded machine: the program took 55 s to take the focus that the close goes to
            Do
                Assert.True(Now < until, "no close confirmation (ExitConfirmForm)")
                main = WindowsNamed("EXE起動時刻管理", 4).FirstOrDefault(Function(id) Width(id) > 600) ' found again: Mono may recreate the window
                If main IsNot Nothing Then XDo("windowactivate --sync " & main)
                XDo("key alt+F4")
                Thread.Sleep(1500)
                ' The forms and their own controls only: the main window's C終了 (also 終了) lies deeper, on its page, and
                ' a scan of all its controls outlasts the 7 s after which the confirmation closes itself as 継続.
                Dim answer As String = WindowsNamed("終了", 4).FirstOrDefault()
                If answer IsNot Nothing Then XDo("mousemove --window " & answer & " 4 4 click 1") : Exit Do
            Loop
            Assert.True(program.WaitForExit(30000), "the program did not end")
            For Each name As String In saved
                Assert.True(File.GetLastWriteTime(Path.Combine(folder, name)) > before, name & " not saved at the exit")
            Next
        Finally
            If Not program.HasExited Then program.Kill()
            If wm IsNot Nothing Then wm.Dispose()
        End Try
    End Sub

End Class

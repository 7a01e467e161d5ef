Imports System.Linq
Imports System.Reflection
Imports System.Threading

''' <summary>
''' 起動時刻管理02.exe (012): its exit as a process, and its window, tray, gadget and dialog jobs
''' driven in this process through AppState.MainFormInstance (the MainForm2 that the program creates).
''' </summary>
Public Class Main012DialogsTests

    <Fact>
    Public Sub TheCloseConfirmationLeftAloneEndsAndSavesAndAMovedMouseKeepsTheProgram()
        Dim home As String = NewHome()
        For Each shown As Form In Application.OpenForms.Cast(Of Form)().ToList() ' the other 012 classes' windows of the same names, in this process
            shown.Hide()
        Next
        Application.DoEvents() ' sends the hiding to the display: else the main window of this process stays up there, and is the one closed
        Dim folder As String = Path.Combine(AppData(), "Galrero", "起動時刻管理2")
        Dim saved() As String = {"保存ExeFile.dat", "保存NormalFile.dat", "保存SwitchFile.dat", "保存RecordFile.dat", "起動時刻管理設定.dat"}
        Dim program As Process = Nothing
        Dim wm As WindowManager = Nothing
        Try
            ' The start, its notices answered as the start test answers them, up to the main window and the saved lists.
            program = Main012StartTests.RunUntil(home, Function() saved.All(Function(n) File.Exists(Path.Combine(folder, n))) AndAlso Main012StartTests.MainWindowShown())
            Thread.Sleep(3000)
            Assert.False(program.HasExited, "the program ended by itself after its start")
            Dim before As Date = Now
            Thread.Sleep(1100)

            ' A window manager closes the main window as its close box does; the confirmation comes with the pointer on 継続.
            ' The load goes on after the main window shows: it hides that window and ends with the small EXE起時管 window
            ' (README), whose close asks the same confirmation.
            wm = New WindowManager()
            Dim loaded As Date = Now.AddSeconds(300)
            Do Until WindowsNamed("EXE起時管", 4).Exists(Function(id) Not OwnWindow(id))
                If Now > loaded OrElse program.HasExited Then Throw New Xunit.Sdk.XunitException("the load did not end with the small window, ended " & program.HasExited & "; windows: " & Main012StartTests.WindowNames())
                Thread.Sleep(2000)
            Loop
            For Each moved As Boolean In {True, False}
                Dim until As Date = Now.AddSeconds(120) ' a loaded machine: the program took 55 s to take the focus that the close goes to
                XDo("mousemove 300 300")
                ' The forms and their own controls only (the main window's C継続 lies deeper, on its page), named in one call:
                ' left alone the confirmation ends the program after 7 s, so it must be seen before.
                Dim shown As Func(Of Boolean) = Function() XOut("search --onlyvisible --maxdepth 4 --name . getwindowname %@").Split({vbLf}, StringSplitOptions.None).Contains("継続")
                Do
                    If Now > until OrElse program.HasExited Then Throw New Xunit.Sdk.XunitException("no close confirmation (ExitConfirmForm), moved " & moved & ", ended " & program.HasExited & "; windows: " & Main012StartTests.WindowNames())
                    ' The main window, found again (Mono may recreate it), else the small one; never this process's hidden ones.
                    Dim target As String = WindowsNamed("EXE起動時刻管理", 4).FirstOrDefault(Function(id) Not OwnWindow(id) AndAlso Main012StartTests.WindowWidth(id) > 600)
                    If target Is Nothing Then target = WindowsNamed("EXE起時管", 2).FirstOrDefault(Function(id) Not OwnWindow(id))
                    If target IsNot Nothing Then XDo("windowactivate --sync " & target)
                    XDo("key alt+F4")
                    Dim wait As Date = Now.AddSeconds(8)
                    Do Until shown() OrElse Now > wait
                        Thread.Sleep(200)
                    Loop
                Loop Until shown()
                Assert.False(XOut("getmouselocation").StartsWith("x:300 y:300 "), "the pointer was not put on 継続")
                ' Its timer (7 s) then takes 継続 when the mouse moved, else 終了.
                If moved Then
                    XDo("mousemove_relative 90 0")
                    Thread.Sleep(12000)
                    Assert.False(program.HasExited, "a moved mouse ended the program")
                End If
            Next
            Assert.True(program.WaitForExit(30000), "the program did not end")
            For Each name As String In saved
                Assert.True(File.GetLastWriteTime(Path.Combine(folder, name)) > before, name & " not saved at the exit")
            Next
        Finally
            If program IsNot Nothing AndAlso Not program.HasExited Then program.Kill()
            If wm IsNot Nothing Then wm.Dispose()
        End Try
    End Sub

End Class

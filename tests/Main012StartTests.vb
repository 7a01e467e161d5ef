Imports System.Collections.Generic
Imports System.Diagnostics
Imports System.IO
Imports Xunit

''' <summary>
''' The start of 起動時刻管理02.exe (012) as its own process on a fresh HOME: the start test, the
''' first-run defaults, the main window, and the data that the next start reads.
''' </summary>
Public Class Main012StartTests

    Private Shared ReadOnly MainExe As String = Path.Combine(MainFolder, "起動時刻管理02.exe")

    ''' <summary>The visible windows of this display, id and name.</summary>
    Friend Shared Function Windows() As List(Of KeyValuePair(Of String, String))
        Dim found As New List(Of KeyValuePair(Of String, String))
        For Each id As String In XOut("search --onlyvisible --name .").Split({vbLf}, StringSplitOptions.RemoveEmptyEntries)
            If Not OwnWindow(id) Then found.Add(New KeyValuePair(Of String, String)(id, XOut("getwindowname " & id).Trim()))
        Next
        Return found
    End Function

    ''' <summary>The names of the visible windows, for a failure's message.</summary>
    Friend Shared Function WindowNames() As String
        Return String.Join(" | ", Windows().ConvertAll(Function(w) w.Value))
    End Function

    ''' <summary>
    ''' Starts the program on the given HOME and answers its notices with OK or Yes (the media
    ''' picker, the start test's explanation, the first-run offers; 新規 to オプションの保存, which a default row of the
    ''' shipped samples asks when its option is like the selected one) until done() holds.
    ''' </summary>
    Friend Shared Function RunUntil(home As String, done As Func(Of Boolean), Optional seconds As Integer = 600) As Process ' 3 min alone (its notices wait for their answers); past 300 s under the full run's load
        Using bridge As Process = Process.Start("bash", """" & Path.Combine(RepoRoot, "012_App", "windows-tools.sh") & """")
            bridge.WaitForExit()
        End Using
        Dim p As Process = StartExe(MainExe, "", home)
        Dim until As Date = Now.AddSeconds(seconds)
        Do Until done()
            If Now > until OrElse p.HasExited Then
                Dim ended As String = If(p.HasExited, "the program ended (exit code " & p.ExitCode & ")", "the start did not finish")
                If Not p.HasExited Then p.Kill()
                Throw New Xunit.Sdk.XunitException(ended & "; windows: " & WindowNames())
            End If
            For Each w As KeyValuePair(Of String, String) In Windows()
                If w.Value = "OK" OrElse w.Value = "Yes" OrElse w.Value = "新規" Then XDo("mousemove --window " & w.Key & " 3 3 click 1")
            Next
            Threading.Thread.Sleep(2000)
        Loop
        Return p
    End Function

    Friend Shared Function WindowWidth(id As String) As Integer
        Dim geometry As String = XOut("getwindowgeometry " & id)
        Dim at As Integer = geometry.IndexOf("Geometry: ")
        If at < 0 Then Return 0
        Return CInt(Val(geometry.Substring(at + 10).Split("x"c)(0)))
    End Function

    Private Shared Function ListFile(name As String) As String
        Return Path.Combine(AppData(), "Galrero", "起動時刻管理2", name)
    End Function

    ''' <summary>The main window (MainForm2, scaled from 964 x 569) is up and the wait window gone.</summary>
    Friend Shared Function MainWindowShown() As Boolean
        Dim shown As List(Of KeyValuePair(Of String, String)) = Windows()
        Return shown.Exists(Function(w) w.Value = "EXE起動時刻管理" AndAlso WindowWidth(w.Key) > 600) AndAlso
            Not shown.Exists(Function(w) w.Value = "初期設定中")
    End Function

    <Fact>
    Public Sub FirstStartMakesTheDefaultListsAndTheNextStartReadsThem()
        Dim home As String = NewHome()
        Dim lists() As String = {"保存ExeFile.dat", "保存NormalFile.dat", "保存SwitchFile.dat", "保存RecordFile.dat"}
        Dim first As Process = RunUntil(home, Function() Array.TrueForAll(lists, Function(n) File.Exists(ListFile(n))) AndAlso MainWindowShown())
        Try
            ' The defaults register the Windows tools that the start found and the bundled helpers.
            Dim exeList As String = File.ReadAllText(ListFile("保存ExeFile.dat"), System.Text.Encoding.Unicode)
            Assert.StartsWith("ExeFile :", exeList)
            Assert.Contains("explorer.exe", exeList)
            Assert.Contains("簡易タイマー.exe", exeList)
            Assert.Contains("RecordFile :", File.ReadAllText(ListFile("保存RecordFile.dat"), System.Text.Encoding.Unicode))
            Assert.True(File.Exists(ListFile("起動時刻管理設定.dat")))
        Finally
            first.Kill()
            first.WaitForExit()
        End Try

        ' The next start finds the lists: no "not found" notice, and the records stay as they were.
        Dim records As String = File.ReadAllText(ListFile("保存RecordFile.dat"), System.Text.Encoding.Unicode)
        Dim missing As Boolean = False
        Dim second As Process = RunUntil(home, Function()
                                                   missing = missing OrElse Windows().Exists(Function(w) w.Value.Contains("が見つかりません"))
                                                   Return MainWindowShown()
                                               End Function)
        Try
            Assert.False(missing)
            Assert.Contains(records.Split({vbCrLf}, StringSplitOptions.None)(0), File.ReadAllText(ListFile("保存RecordFile.dat"), System.Text.Encoding.Unicode))
        Finally
            second.Kill()
            second.WaitForExit()
        End Try
    End Sub

End Class

Imports App.Options

''' <summary>
''' The host bridges of opening a document or folder (README, "Left as written, and bridged"), through
''' 各Exeのオプション作成1.exe's own open boxes: the file goes to the system's opener (stubs/HostOpen), its
''' folder to explorer.exe (the shim in stubs/HostBin), which hands it on to the opener. The opener here
''' is a recording xdg-open on PATH.
''' </summary>
Public Class HostBridgeTests
    Implements IDisposable

    Private ReadOnly SavedPath As String = Environment.GetEnvironmentVariable("PATH")
    Private ReadOnly Home As String = NewHome()
    Private _form As MainForm

    Public Sub Dispose() Implements IDisposable.Dispose
        If _form IsNot Nothing Then _form.Dispose()
        App.Options.My.MyProject.Forms.MainForm = Nothing
        SetProgramPath()
        Environment.SetEnvironmentVariable("PATH", SavedPath)
    End Sub

    Private Shared Sub Script(file As String, body As String)
        IO.File.WriteAllText(file, "#!/bin/sh" & vbLf & body & vbLf)
        Process.Start("chmod", "+x """ & file & """").WaitForExit()
    End Sub

    <Fact>
    Public Sub TheSelectedFileAndItsFolderOpenWithTheSystemsOpener()
        Dim helpers As String = Path.Combine(Home, "main", "起動時刻管理", "EXE色々")
        Dim bin As String = Path.Combine(Home, "bin")
        Directory.CreateDirectory(helpers)
        Directory.CreateDirectory(bin)
        For Each file As String In Directory.GetFiles(HelperFolder)
            If Path.GetFileName(file).StartsWith("各Exeのオプション作成1") Or file.EndsWith(".dll") Then IO.File.Copy(file, Path.Combine(helpers, Path.GetFileName(file)))
        Next
        For Each name As String In {"短時間タイマー.exe", "簡易タイマー.exe", "短時音楽再生.exe", "短時動画再生.exe"}
            Script(Path.Combine(helpers, name), "")
        Next
        Dim opened As String = Path.Combine(Home, "opened")
        Script(Path.Combine(bin, "xdg-open"), "printf '%s\n' ""$@"" >> """ & opened & """")
        Environment.SetEnvironmentVariable("PATH", bin & ":" & Path.Combine(RepoRoot, "stubs", "HostBin") & ":" & SavedPath)
        Dim report As String = Path.Combine(Home, "Desktop", "report.txt")
        Directory.CreateDirectory(Path.GetDirectoryName(report))
        IO.File.WriteAllText(report, "x")

        SetProgramPath(Path.Combine(helpers, "各Exeのオプション作成1.exe"))
        _form = App.Options.My.MyProject.Forms.MainForm
        _form.Show()
        _form.Label挿入File名.Text = report
        _form.CheckBoxファイルを開く.Checked = True
        _form.CheckBoxフォルダを開く.Checked = True

        For i As Integer = 1 To 100
            If IO.File.Exists(opened) AndAlso IO.File.ReadAllLines(opened).Length = 2 Then Exit For
            Threading.Thread.Sleep(100)
        Next
        Assert.Equal({report, Path.GetDirectoryName(report)}, IO.File.ReadAllLines(opened))
    End Sub
End Class

' Tests the reset program in two ways: by running it, and in one test by building its ResetForm in
' this process. Fill builds a fresh HOME holding a copy of the exe and its dlls, plus marker files
' in the main folder, under AppData and on the Desktop. Start launches that copy through
' StartNoting, which records the ids of windows already open in the shared OldWindows. Click then
' presses only windows that appeared after that. Each test clicks through the dialog by window
' text and uses Exists to check which marker paths the program removed or kept.
Imports SettingsReset

''' <summary>起動時刻管理_リセット.exe (006_SettingsReset), run from a main folder of its own.</summary>
Public Class SettingsReset006Tests
    ''' <summary>
    ''' Fill sets these and Start, Shortcut and the assertions read them, so Fill must run first in
    ''' any test that uses them; the in-process form test leaves them unset.
    ''' </summary>
    Private Home, Main, Galrero, Desktop As String

    ''' <summary>
    ''' A fresh HOME and main folder 起動時刻管理 (the exe with its dlls), filled with what the other
    ''' parts write there, under AppData and on the Desktop.
    ''' </summary>
    Private Sub Fill()
        Home = NewHome()
        ' Main and Desktop hang off the new Home, while Galrero hangs off AppData(), so Home must
        ' be set before all three.
        Main = Path.Combine(Home, "起動時刻管理")
        Galrero = Path.Combine(AppData(), "Galrero")
        Desktop = Path.Combine(Home, "Desktop")
        Directory.CreateDirectory(Main)
        ' Only files whose name starts with the reset exe's base name and a dot, and every dll,
        ' are copied; the other files of MainFolder stay behind.
        For Each built As String In Directory.GetFiles(MainFolder)
            If Path.GetFileName(built).StartsWith("起動時刻管理_リセット.") OrElse built.EndsWith(".dll") Then File.Copy(built, Path.Combine(Main, Path.GetFileName(built)))
        Next
        ' Touch creates each file's folders, so one list can mix depths; the tests later sort
        ' these paths into those the chosen mode must delete and those it must keep.
        For Each name As String In {"DragDrop/KeyHookEnd.dat", "DragDrop/KeyDown.dat", "DragDrop/icon10.ico", "DragDrop/Gif/a.gif",
                                    "透け紙Changer/透け紙ChangerF.dat", "起動時刻管理/x.dat", "起動時刻管理_new_/x.dat",
                                    "起動時刻管理_/a.dat", "起動時刻管理_/予備/b.dat", "起動時刻管理_/保存設定/c.dat",
                                    "起動時刻管理2/a.dat", "起動時刻管理2/予備/b.dat", "起動時刻管理2/保存設定/c.dat",
                                    "半透明Viewer_/半透明Viewer設定.dat"}
            Touch(Path.Combine(Galrero, name))
        Next
        For Each name As String In {"起動OK.Flag", "調査中断.Flag", "ScreenSaver/s.dat", "CopyFiles/c.dat", "なんでもFile保存フォルダ/n.dat",
                                    "ScriptFiles/old.vbs", "使用Files/run.bat", "使用Files/a.js", "使用Files/notes.txt"}
            Touch(Path.Combine(Main, name))
        Next
        For Each name As String In {"半透明ViewerIcons/i.ico", "短切色々/x.lnk"}
            Touch(Path.Combine(Desktop, name))
        Next
        ' The three shortcuts differ only in their targets inside Main; the delete-all test
        ' expects viewer.lnk and 起動時刻管理03の短切.lnk to go while other.lnk, aimed at notepad.exe,
        ' stays. Main and Desktop must already be set here.
        Shortcut("viewer.lnk", "半透明Viewer2_.exe")
        Shortcut("other.lnk", "notepad.exe")
        Shortcut("起動時刻管理03の短切.lnk", "起動時刻管理02.exe")
    End Sub

    Private Sub Touch(file As String)
        Directory.CreateDirectory(Path.GetDirectoryName(file))
        ' Visual Basic names ignore case, so the parameter file hides the File class inside this
        ' method; the class is therefore named in full.
        System.IO.File.WriteAllText(file, "x")
    End Sub

    Private Sub Shortcut(name As String, target As String)
        Dim link As WshShortcut = New WshShell().CreateShortcut(Path.Combine(Desktop, name))
        link.TargetPath = Path.Combine(Main, target)
        link.Save()
    End Sub

    Private Function Exists(ParamArray names() As String) As Boolean()
        ' Returns one Boolean per name, in the given order, true when either a file or a folder
        ' has that path, so a whole row of expectations fits one Assert.Equal.
        Return Array.ConvertAll(names, Function(name) File.Exists(name) OrElse Directory.Exists(name))
    End Function

    ''' <summary>The windows that were open before the test's program started (another test's leftovers).</summary>
    Private Shared OldWindows As String = ""

    ''' <summary>Starts an exe of the suite, noting the windows that were already open.</summary>
    Friend Shared Function StartNoting(exePath As String, arguments As String, home As String) As Process
        ' Window ids are listed before the exe starts, so everything open at that moment is later
        ' skipped by Click.
        Dim info As New ProcessStartInfo("xdotool", "search --name .") With {.UseShellExecute = False, .RedirectStandardOutput = True}
        Using p As Process = Process.Start(info)
            ' Each id is framed by spaces: output "12\n34\n" becomes " 12 34 ", so Click's pattern
            ' * $w * matches whole ids only and id 3 never matches inside 34.
            OldWindows = " " & p.StandardOutput.ReadToEnd().Replace(ChrW(10), " ")
            p.WaitForExit()
        End Using
        Return StartExe(exePath, arguments, home)
    End Function

    ''' <summary>Clicks the window (a control) of the started program that carries this text.</summary>
    Friend Shared Sub Click(text As String)
        ' The bash loop walks every window, skips any id found in $OLD, clicks at (5, 5) inside
        ' the first one whose whole name equals text, and stops. If none matches, nothing is
        ' clicked and no error reaches the test, because the exit code is not read.
        Dim info As New ProcessStartInfo("bash", "-c ""for w in $(xdotool search --name .); do case \""$OLD\"" in *\"" $w \""*) continue;; esac; [ \""$(xdotool getwindowname $w)\"" = \""" & text & "\"" ] && xdotool mousemove --window $w 5 5 click 1 && break; done""") With {.UseShellExecute = False}
        ' OldWindows reaches the script as an environment variable; while it is still "" no id is
        ' skipped, so StartNoting must run first.
        info.EnvironmentVariables("OLD") = OldWindows
        Using p As Process = Process.Start(info)
            p.WaitForExit()
        End Using
        ' The pause gives the program time to react before the next click or assertion.
        Threading.Thread.Sleep(700)
    End Sub

    ''' <summary>Starts the reset from the filled main folder, as a user would start it.</summary>
    Private Function Start() As Process
        Dim p As Process = StartNoting(Path.Combine(Main, "起動時刻管理_リセット.exe"), "", Home)
        ' Click does not wait for windows to appear, so the 4 s pause lets the dialog come up
        ' first.
        Threading.Thread.Sleep(4000)
        Return p
    End Function

    <Fact>
    Public Sub SelfTestAnswersWithItsExeName()
        Fill()
        Assert.Equal("起動時刻管理_リセット.exe", SelfTestAnswer(Path.Combine(Main, "起動時刻管理_リセット.exe"), Home).Trim())
        ' Asking for the self-test answer must run no deletion, which the survival of this flag
        ' file shows.
        Assert.True(File.Exists(Path.Combine(Main, "起動OK.Flag")), "the self-test deletes nothing")
    End Sub

    <Fact>
    Public Sub ModesEnableTheItemsOnlyForCheckedItems()
        ' Runs in this process with no Fill. The startup-settings radio is the default, and the
        ' selection panel is enabled only while the checked-items radio is on.
        Using form As New ResetForm()
            Assert.True(form.DeleteStartupRadio.Checked)
            Assert.False(form.SelectionPanel.Enabled)
            Assert.True(form.StartupTimeCheckBox.Checked And form.TranslucentViewerCheckBox.Checked And form.ShortcutCheckBox.Checked)
            form.DeleteCheckedRadio.Checked = True
            Assert.True(form.SelectionPanel.Enabled)
            form.DeleteAllRadio.Checked = True
            Assert.False(form.SelectionPanel.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub StartupSettingsOnlyDeletesTheSchedulesAndEndsFiveSecondsAfterDone()
        Fill()
        Using p As Process = Start()
            ' Fill makes no Record情報 folder in Main, so the label is expected to end in なし; the
            ' delete-all test adds that folder and expects the first two characters of Main
            ' instead.
            Assert.Contains("異Windows間Copyフォルダ なし", SimpleTimer004Tests.WindowNames())
            Click("削除開始")
            Click("Yes")
            ' No button is pressed after Yes, so the program must close itself; 15 s leaves room
            ' for the deletion plus its 5 s wait.
            Assert.True(p.WaitForExit(15000), "the program ends 5 s after 削除完了しました")
        End Using
        ' The first row lists what the default mode must remove and the second what it must keep,
        ' such as both 保存設定 folders, CopyFiles and the Desktop items.
        Assert.Equal({False, False, False, False, False, False, False, False, False, False, False},
                     Exists(Path.Combine(Main, "起動OK.Flag"), Path.Combine(Main, "調査中断.Flag"), Path.Combine(Main, "ScreenSaver"),
                            Path.Combine(Galrero, "起動時刻管理_/a.dat"), Path.Combine(Galrero, "起動時刻管理_/予備"), Path.Combine(Galrero, "起動時刻管理2/a.dat"),
                            Path.Combine(Galrero, "起動時刻管理2/予備"), Path.Combine(Galrero, "起動時刻管理"), Path.Combine(Galrero, "起動時刻管理_new_"),
                            Path.Combine(Galrero, "透け紙Changer"), Path.Combine(Galrero, "DragDrop/KeyDown.dat")))
        Assert.Equal({True, True, True, True, True, True, True, True, True, True},
                     Exists(Path.Combine(Galrero, "起動時刻管理_/保存設定/c.dat"), Path.Combine(Galrero, "起動時刻管理2/保存設定/c.dat"),
                            Path.Combine(Galrero, "半透明Viewer_/半透明Viewer設定.dat"), Path.Combine(Galrero, "DragDrop/icon10.ico"),
                            Path.Combine(Main, "CopyFiles"), Path.Combine(Main, "なんでもFile保存フォルダ"), Path.Combine(Main, "ScriptFiles/old.vbs"),
                            Path.Combine(Desktop, "viewer.lnk"), Path.Combine(Desktop, "起動時刻管理03の短切.lnk"), Path.Combine(Desktop, "半透明ViewerIcons")))
    End Sub

    <Fact>
    Public Sub DeleteAllEmptiesEverythingAndFindsTheCrossPcFolder()
        Fill()
        Touch(Path.Combine(Main, "Record情報/r.dat"))
        Using p As Process = Start()
            Assert.Contains("異Windows間Copyフォルダ " & Main.Substring(0, 2), SimpleTimer004Tests.WindowNames())   ' found, with its drive
            ' Unlike the default mode, this mode shows a message that needs OK before the program
            ' exits, hence the pause and the extra click.
            Click("全部削除 (解凍直後に戻す)")
            Click("削除開始")
            Click("Yes")
            Threading.Thread.Sleep(3000)
            Click("OK")
            Assert.True(p.WaitForExit(10000))
        End Using
        Assert.Equal({False, False, False, False, False, False, False, False, False, False},
                     Exists(Galrero, Path.Combine(Main, "Record情報"), Path.Combine(Main, "CopyFiles"), Path.Combine(Main, "なんでもFile保存フォルダ"),
                            Path.Combine(Main, "ScriptFiles/old.vbs"), Path.Combine(Main, "ScriptFiles/notes.txt"), Path.Combine(Desktop, "viewer.lnk"),
                            Path.Combine(Desktop, "起動時刻管理03の短切.lnk"), Path.Combine(Desktop, "半透明ViewerIcons"), Path.Combine(Desktop, "短切色々")))
        ' ScriptFiles must now hold run.bat and a.js, which Fill placed only under 使用Files, while
        ' old.vbs and notes.txt must be absent; other.lnk must survive.
        Assert.Equal({True, True, True}, Exists(Path.Combine(Main, "ScriptFiles/run.bat"), Path.Combine(Main, "ScriptFiles/a.js"), Path.Combine(Desktop, "other.lnk")))
    End Sub

    <Fact>
    Public Sub CheckedItemsOnlyDeletesWhatIsTickedAfterNoThenYes()
        Fill()
        Using p As Process = Start()
            Click("チェック項目のみ削除")
            ' Each click flips a box from its starting state, and ResetForm starts with three
            ' boxes ticked, so this loop can untick boxes as well as tick them.
            For Each box As String In {"起動時刻管理設定", "半透明Viewer設定", "ショートカット短切", "CopyFilesフォルダ", "予備保存全設定"}
                Click(box)
            Next
            Click("削除開始")
            ' Answering No returns to the form without deleting anything, so 削除開始 can be pressed
            ' again.
            Click("No")
            Assert.True(File.Exists(Path.Combine(Main, "起動OK.Flag")), "No deletes nothing")
            Click("削除開始")
            Click("Yes")
            Assert.True(p.WaitForExit(15000))
        End Using
        ' CopyFiles, both 保存設定 folders and 起動OK.Flag must be gone, while the schedule files,
        ' ScreenSaver, 半透明Viewer_ and viewer.lnk stay.
        Assert.Equal({False, False, False, False},
                     Exists(Path.Combine(Main, "CopyFiles"), Path.Combine(Galrero, "起動時刻管理_/保存設定"), Path.Combine(Galrero, "起動時刻管理2/保存設定"),
                            Path.Combine(Main, "起動OK.Flag")))
        Assert.Equal({True, True, True, True, True, True},
                     Exists(Path.Combine(Galrero, "起動時刻管理_/a.dat"), Path.Combine(Galrero, "起動時刻管理_/予備"), Path.Combine(Main, "ScreenSaver"),
                            Path.Combine(Galrero, "半透明Viewer_"), Path.Combine(Desktop, "viewer.lnk"), Path.Combine(Main, "なんでもFile保存フォルダ")))
    End Sub

    <Fact>
    Public Sub FileThatCannotBeDeletedStopsTheResetWithItsName()
        Fill()
        Dim locked As String = Path.Combine(Galrero, "透け紙Changer/透け紙ChangerF.dat")
        ' chattr +i marks the file immutable, so the program's delete fails. The Finally clears
        ' the mark, because otherwise neither the file nor its folders could be removed after the
        ' test.
        Process.Start("chattr", "+i """ & locked & """").WaitForExit()
        Try
            Using p As Process = Start()
                Click("削除開始")
                Click("Yes")
                ' No OK is clicked: after a file fails, the message closes the program by itself.
                Assert.True(p.WaitForExit(15000), "the message ends the program within 5 s")
            End Using
            ' KeyDown.dat is expected gone and Galrero/起動時刻管理 still present, which places the stop
            ' between these two steps.
            Assert.True(Directory.Exists(Path.Combine(Galrero, "起動時刻管理")), "the steps after the failure do not run")
            Assert.False(File.Exists(Path.Combine(Galrero, "DragDrop/KeyDown.dat")))
        Finally
            Process.Start("chattr", "-i """ & locked & """").WaitForExit()
        End Try
    End Sub

    <Fact>
    Public Sub FolderThatCannotBeDeletedIsNamedAndEnds()
        Fill()
        Dim locked As String = Path.Combine(Main, "ScreenSaver", "s.dat")
        Process.Start("chattr", "+i """ & locked & """").WaitForExit()
        Try
            Using p As Process = Start()
                Click("削除開始")
                Click("Yes")
                ' Unlike a locked file, a locked folder leaves its message open, so after 6 s the
                ' process must still be running, and only OK ends it.
                Threading.Thread.Sleep(6000)
                Assert.False(p.HasExited, "the message 「ScreenSaver」フォルダの削除に失敗しました is open")
                Click("OK")
                Assert.True(p.WaitForExit(5000))
            End Using
            ' This folder is still present only if the reset stopped at ScreenSaver.
            Assert.True(Directory.Exists(Path.Combine(Galrero, "起動時刻管理_new_")), "the steps after the failure do not run")
        Finally
            Process.Start("chattr", "-i """ & locked & """").WaitForExit()
        End Try
    End Sub
End Class

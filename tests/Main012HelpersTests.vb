Imports System.Reflection
Imports System.Threading
Imports System.Linq

''' <summary>
''' 起動時刻管理02.exe (012): snapshot load, the resets, the helper manuals, moving unused files and the
''' hand-offs to the helper programs, through the main window as Main012ToolsTests drives it.
''' </summary>
Partial Public Class Main012ToolsTests
    ''' <summary>
    ''' Runs the action with Application.StartupPath at a main folder in the work folder (SetProgramPath),
    ''' which holds a copy of the built 使用Files and EXE色々's names.
    ''' </summary>
    Private Function InMainFolder(action As Action) As String
        Dim folder As String = Path.Combine(Work, "起動時刻管理")
        Directory.CreateDirectory(Path.Combine(folder, "使用Files"))
        For Each used As String In Directory.GetFiles(Path.Combine(MainFolder, "使用Files"))
            File.Copy(used, Path.Combine(folder, "使用Files", Path.GetFileName(used)), True)
        Next
        Directory.CreateDirectory(Path.Combine(folder, "EXE色々")) ' the helpers, by name (the start checks that each is there)
        For Each helper As String In Directory.GetFiles(HelperFolder, "*.exe")
            File.Copy(helper, Path.Combine(folder, "EXE色々", Path.GetFileName(helper)), True)
        Next
        Process.Start("ln", "-sfn EXE色々 """ & Path.Combine(folder, "exe色々") & """").WaitForExit() ' the name some of the code reads it by (Windows ignores case)
        ' The Windows tools' paths, which the start sets (the in-process window skips it), at files of their names.
        For Each tool As String In {"TimerCommandLine/taskmgr.exe", "ViewerCommandLine/explorer.exe", "ShortcutFileName/wmplayer.exe", "HelpFileName/iexplore.exe", "EdgeExeName/msedge.exe"}
            File.WriteAllText(Path.Combine(Work, tool.Split("/"c)(1)), "")
            SetS(tool.Split("/"c)(0), Path.Combine(Work, tool.Split("/"c)(1)))
        Next
        SetProgramPath(Path.Combine(folder, "起動時刻管理02.exe"))
        Try
            action()
        Finally
            SetProgramPath()
        End Try
        Return folder
    End Function

    <Fact>
    Public Sub SnapshotLoadedBackAfterASaveBeforeAnyLoad()
        Dim f As Object = RecorderWindow()
        SetField(f, "BasePath", Path.Combine(Data, "保存設定"))
        SetField(f, "LegacyBasePath", Path.Combine(Work, "legacy"))
        S("ListFileStoreInstance").SaveRecords() : S("StartupSettingsInstance").SaveSettings() ' all five files of a whole snapshot
        SetS("AutoSaveEnabled", False) ' as after the start: the list's selection shows the snapshot's counts
        f.RefreshPresetList() ' none yet: the current settings are saved as the first
        Ctl(f, "NameTextBox").Text = "withRec"
        Answering(Sub() Invoke(f, "OnSaveAsNewClick", f, EventArgs.Empty), "Yes") ' no snapshot was loaded yet
        Assert.Contains("rec.exe", File.ReadAllText(Path.Combine(Data, "保存設定", "withRec", "保存ExeFile.dat"), Text.Encoding.Unicode))
        File.WriteAllText(Path.Combine(Data, "保存ExeFile.dat"), "ExeFile :2 _Version" & vbCrLf & Path.Combine(Work, "other.exe") & "/0/_" & vbCrLf & "END" & vbCrLf, Text.Encoding.Unicode)
        S("ListFileStoreInstance").LoadExeFiles()
        CType(Ctl(f, "SelectionComboBox"), ComboBox).SelectedItem = "withRec"
        InMainFolder(Sub() Answering(Sub() Invoke(f, "OnLoadButtonClick", f, EventArgs.Empty), "Yes", "OK")) ' OK: the settings check (正常保存確認)
        Assert.Contains("rec.exe", File.ReadAllText(Path.Combine(Data, "保存ExeFile.dat"), Text.Encoding.Unicode))
        Assert.Contains(CType(S("MenuItems"), Array).Cast(Of Object), Function(m) CStr(GetField(m, "Title")) = Path.Combine(Work, "rec.exe"))
    End Sub

    ''' <summary>The recorder window with its snapshot folder in the data folder, holding one snapshot "old".</summary>
    Private Function ResetWindow() As Object
        Dim f As Object = RecorderWindow()
        SetField(f, "BasePath", Path.Combine(Data, "保存設定"))
        SetField(f, "LegacyBasePath", Path.Combine(Work, "legacy"))
        Directory.CreateDirectory(Path.Combine(Data, "保存設定", "old"))
        SetS("WorkAreaWidth", Screen.PrimaryScreen.WorkingArea.Width) : SetS("WorkAreaHeight", Screen.PrimaryScreen.WorkingArea.Height) ' as the start sets them
        Return f
    End Function

    <Fact>
    Public Sub UnusedFilesOfTheMainFolderCleanedAway()
        Dim f As Object = ResetWindow()
        Dim main As String = Path.Combine(Work, "起動時刻管理")
        Dim kept As String = Path.Combine(main, "なんでもFile保存フォルダ", "kept.txt")
        Dim unused As String = Path.Combine(main, "CopyFiles", "unused.txt")
        For Each file_ As String In {kept, unused}
            Directory.CreateDirectory(Path.GetDirectoryName(file_))
            File.WriteAllText(file_, "x")
        Next
        Directory.CreateDirectory(Path.Combine(main, "ScriptFiles"))
        File.WriteAllText(Path.Combine(Data, "保存NormalFile.dat"), "NormalFile :3 _Version" & vbCrLf & Path.Combine(Work, "first.txt") & vbCrLf & kept & vbCrLf & "END" & vbCrLf, Text.Encoding.Unicode)
        InMainFolder(Sub()
                         S("ListFileStoreInstance").LoadNormalFiles()
                         Answering(Sub() Invoke(f, "OnCleanupClick", f, EventArgs.Empty), "Yes", "OK")
                     End Sub)
        Assert.False(File.Exists(unused))
        Assert.True(File.Exists(kept))
    End Sub

    ''' <summary>
    ''' Presses the 強/中リセット button (FourthButton2) on its left two fifths (strong) or its right part (medium), as
    ''' the start leaves the window (its Windows tools found) in the main folder, and clicks the answers (the
    ''' questions' Yes, the two media pickers' OK); the Desktop, where the reset puts its shortcut, made as Windows
    ''' has it. The program's shared state (AppState), the window's own fields, size and limits and the CPU gadget's
    ''' box get their values back after, once check (if any) has read what the reset left.
    ''' </summary>
    Private Sub Reset(f As Object, strong As Boolean, check As Action, ParamArray answers() As String)
        Dim button As Button = CType(Ctl(f, "FourthButton2"), Button)
        Dim kept As New List(Of Tuple(Of FieldInfo, Object))
        For Each field As FieldInfo In StateType.GetFields(BindingFlags.Static Or BindingFlags.Public).Concat(f.GetType().GetFields(BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.DeclaredOnly))
            kept.Add(Tuple.Create(field, field.GetValue(If(field.IsStatic, Nothing, f))))
        Next
        Dim gadget As CheckBox = CType(Ctl(f, "NinthCheckBox"), CheckBox), shown As Boolean = gadget.Checked
        If CType(S("CpuGadgetInstance"), Form).IsDisposed Then SetS("CpuGadgetInstance", Activator.CreateInstance(Main.GetType("App.CpuGadgetForm"))) ' the reset shows it: a fresh one, as AppState makes it, where one was disposed in this process
        Dim window As Form = CType(f, Form), sizes() As Size = {window.MinimumSize, window.MaximumSize}, bounds As Rectangle = window.Bounds
        Directory.CreateDirectory(Environment.GetFolderPath(Environment.SpecialFolder.Desktop))
        Try
            InMainFolder(Sub()
                             Invoke(f, "ResolveAppPaths") ' as the start does
                             Invoke(f, "TrackResetArea", button, New MouseEventArgs(MouseButtons.Left, 1, If(strong, 1, button.Width - 1), 1, 0))
                             Answering(Sub() Invoke(f, "RunReset", button, EventArgs.Empty), answers) ' its Click
                         End Sub)
            If check IsNot Nothing Then check()
        Finally
            gadget.Checked = shown ' the reset shows the CPU gadget
            window.MinimumSize = sizes(0) : window.MaximumSize = sizes(1) : window.Bounds = bounds ' the reset fits the window to the screen
            For Each field As Tuple(Of FieldInfo, Object) In kept
                field.Item1.SetValue(If(field.Item1.IsStatic, Nothing, f), field.Item2)
            Next
            CType(f, Form).Hide()
            For Each notice As Form In Application.OpenForms.Cast(Of Form).Where(Function(x) x.GetType().Name = "RunNoticeForm").ToArray()
                notice.Close() ' リセット完了しました
            Next
        End Try
    End Sub

    ''' <summary>The EXE and file list files, as the next start reads them, joined.</summary>
    Private Function SavedLists() As String
        Return String.Join("|", {"保存ExeFile.dat", "保存NormalFile.dat"}.Select(Function(name) File.ReadAllText(Path.Combine(Data, name), Text.Encoding.Unicode)))
    End Function

    <Fact>
    Public Sub MediumResetRebuildsTheDefaultsAndKeepsTheSnapshots()
        Dim f As Object = ResetWindow()
        SetS("RetentionDays", 50)
        Dim retention As Object = Nothing
        Reset(f, False, Sub() ' the settings read back before the shared state is given back
                            S("StartupSettingsInstance").ReloadSettings()
                            retention = S("RetentionDays")
                        End Sub, "Yes", "OK", "OK") ' 予備保存設定はそのまま残して…初期状態に戻しますか, then the two media pickers
        Dim lists As String = SavedLists()
        Assert.DoesNotContain("rec.exe", lists)
        Assert.Contains("簡易タイマー.exe", lists) ' the helpers and the shipped samples are the defaults
        Assert.Contains("Sample2.png", lists)
        Assert.Equal(10, retention)
        Dim snapshots() As String = Directory.GetDirectories(Path.Combine(Data, "保存設定")).Select(Function(d) Path.GetFileName(d)).ToArray()
        Assert.Contains("old", snapshots)
        Assert.Contains(Now.ToString("yyyy_MM_dd") & "※リセット後", snapshots) ' the reset state, saved as a snapshot
    End Sub

    <Fact>
    Public Sub StrongResetAlsoDeletesTheSnapshotsAndTheMainFolderCopies()
        Dim f As Object = ResetWindow()
        Dim main As String = Path.Combine(Work, "起動時刻管理")
        SetS("AnyFileSaveFolder", Path.Combine(main, "なんでもFile保存フォルダ")) ' as the start sets it (beside the exe)
        Dim made() As String = {Path.Combine(main, "なんでもFile保存フォルダ", "a.txt"), Path.Combine(main, "CopyFiles", "a.txt"), Path.Combine(main, "ScriptFiles", "a.bat"), Path.Combine(main, "ScreenSaver", "a.scr"), Path.Combine(AppData(), "Galrero", "半透明Viewer_", "a.dat")}
        For Each file_ As String In made
            Directory.CreateDirectory(Path.GetDirectoryName(file_))
            File.WriteAllText(file_, "x")
        Next
        Reset(f, True, Nothing, "Yes", "Yes", "OK", "OK") ' 跡形もなく削除して…戻しますか, 本当にいいですか, then the two media pickers
        Assert.All(made, Sub(file_) Assert.False(File.Exists(file_)))
        Assert.True(Directory.Exists(Path.Combine(main, "なんでもFile保存フォルダ"))) ' emptied
        Assert.False(Directory.Exists(Path.Combine(Data, "保存設定", "old"))) ' every snapshot (the list then saves the reset state as the first, ※初回保存)
        Assert.DoesNotContain("rec.exe", SavedLists())
    End Sub

    <Fact>
    Public Sub HelperManualOfferedInTheExeMenu()
        Dim f As Object = RecorderWindow()
        Dim items As Array = CType(S("MenuItems"), Array)
        Dim timer As ValueType = CType(items.GetValue(1), ValueType) ' (an Object would be a copy)
        timer.GetType().GetField("Title").SetValue(timer, S("SimpleTimerExeName")) ' the selected EXE is 簡易タイマー
        items.SetValue(timer, 1)
        InMainFolder(Sub()
                         Dim manuals As String = Path.Combine(Work, "起動時刻管理", "説明書")
                         Directory.CreateDirectory(manuals)
                         File.WriteAllText(Path.Combine(manuals, "＿簡易タイマー_説明書.txt"), "簡易タイマーの使い方", Text.Encoding.Default)
                         Invoke(f, "PrepareMenuDetails", Ctl(f, "EntryContextMenu"), New System.ComponentModel.CancelEventArgs())
                         Assert.True(CType(Ctl(f, "FifthMenuItem"), ToolStripItem).Available) ' its manual is there: the menu offers it
                         Assert.Equal(Path.Combine(manuals, "＿簡易タイマー_説明書.txt"), CStr(GetField(f, "_readmePath")).Replace("\", "/"))
                     End Sub)
        ' (Opening it here, in the ExplanationForm that the reports use too, leaves the window in a state in which
        ' the next dialog of this process does not open: the menu's offer of the right manual is what is tested.)
    End Sub

    <Fact>
    Public Sub FolderInARootKeptInTheFileList()
        RecorderWindow()
        ' A folder right under the root (on Windows a drive's, as D:\Music) has no grandparent folder.
        File.WriteAllText(Path.Combine(Data, "保存NormalFile.dat"), "NormalFile :2 _Version" & vbCrLf & "/tmp" & vbCrLf & "END" & vbCrLf, Text.Encoding.Unicode)
        S("ListFileStoreInstance").LoadNormalFiles()
        Assert.Equal("/tmp", CStr(GetField(CType(S("AlternateMenuItems"), Array).GetValue(1), "Title")))
    End Sub

    ''' <summary>The status window (MainForm), which the clock tick shows again, as already loaded: its Load is the program's start.</summary>
    Private Shared Sub StatusWindowLoaded()
        Dim forms As Object = Main.GetType("App.My.MyProject").GetProperty("Forms", BindingFlags.Static Or BindingFlags.NonPublic Or BindingFlags.Public).GetValue(Nothing)
        Dim status As Object = forms.GetType().GetProperty("MainForm").GetValue(forms)
        For Each loaded As FieldInfo In status.GetType().GetFields(BindingFlags.Instance Or BindingFlags.NonPublic).Where(Function(x) x.Name.Contains("Load") AndAlso x.Name.EndsWith("loaded"))
            loaded.SetValue(status, True)
        Next
    End Sub

    <Fact>
    Public Sub ViewerOptionTakenBackFromTheViewerCommandProgram()
        Dim f As Object = RecorderWindow()
        CType(f, Form).Show()
        SetS("ViewerCommandExeName", Path.Combine(Work, "rec.exe")) ' Viewerのコマンド.exe, a recorder of its start
        Answering(Sub() f.OpenHelpOrLaunchViewer(), "No") ' no manual first
        RecordedArguments()
        Assert.False(CType(f, Form).Visible) ' hidden while the helper runs
        Assert.Equal("WinComStart", Clipboard.GetText())
        ' The helper answers on the clipboard; the main window's clock tick takes it.
        Clipboard.SetText("WinComEnd /透明度50")
        Dim started As Object = GetField(f, "IsExiting")
        SetS("AutoSaveEnabled", False) : SetField(f, "IsExiting", True) ' as after the start (MainForm2.IsExiting: the start is done)
        SetS("IsEnabled", False) : SetS("StartTime", Now) : SetS("IsWarningSent", False) ' as Main012ScheduleTests sets them for the tick
        StatusWindowLoaded()
        Try
            InMainFolder(Sub() Answering(Sub() Invoke(f, "OnScheduleTick", f, EventArgs.Empty), "Yes")) ' このViewerオプションを登録しますか
        Finally
            SetS("AutoSaveEnabled", True) : SetField(f, "IsExiting", started)
        End Try
        Assert.True(CType(f, Form).Visible)
        Assert.Equal(" /専V/透明度50", CType(Ctl(f, "FourthTextBox"), TextBox).Text)
        Assert.Contains(CType(S("ScheduleRules"), Array).Cast(Of Object), Function(r) CStr(GetField(r, "Name")) = " /専V/透明度50")
    End Sub

    <Fact>
    Public Sub OptionCreatorStartedAndItsOptionsTakenIn()
        Dim f As Object = RecorderWindow()
        CType(f, Form).Show()
        Dim creator As String = Path.Combine(Work, "起動時刻管理", "EXE色々", "各Exeのオプション作成1.exe")
        InMainFolder(Sub()
                         File.Delete(creator) ' a recorder of its start under its name
                         File.WriteAllText(creator, "#!/bin/sh" & vbLf & "echo started > """ & Path.Combine(Work, "rec.exe.args") & """" & vbLf)
                         Process.Start("chmod", "+x """ & creator & """").WaitForExit()
                         Answering(Sub() f.LaunchOptionCreator(), "Yes") ' オプション作成画面を開きますか
                     End Sub)
        Assert.Equal("started" & vbLf, RecordedArguments())
        Assert.Equal("WinComStart", Clipboard.GetText())
        ' The option creator (008) writes its result into CommandData.dat; the clock tick reads it.
        File.WriteAllText(Path.Combine(Data, "CommandData.dat"), "✔ 簡易タイマー" & vbCrLf & "ファイル指定なし" & vbCrLf & "/専用簡易タイマー/分7" & vbCrLf & "" & vbCrLf & "end" & vbCrLf, Text.Encoding.Unicode)
        Dim started As Object = GetField(f, "IsExiting")
        SetS("AutoSaveEnabled", False) : SetField(f, "IsExiting", True) ' as after the start
        SetS("IsEnabled", False) : SetS("StartTime", Now) : SetS("IsWarningSent", False)
        StatusWindowLoaded()
        WhenShown("ChoiceMessageBox", Sub(box) CType(Ctl(box, "ButtonNo"), Button).PerformClick()) ' オプションのみ
        Try
            InMainFolder(Sub() Invoke(f, "OnScheduleTick", f, EventArgs.Empty))
        Finally
            SetS("AutoSaveEnabled", True) : SetField(f, "IsExiting", started)
        End Try
        Assert.Contains(CType(S("ScheduleRules"), Array).Cast(Of Object), Function(r) CStr(GetField(r, "Name")).Contains("/専用簡易タイマー/分7"))
        Assert.False(File.Exists(Path.Combine(Data, "CommandData.dat")))
    End Sub

    <Fact>
    Public Sub ScriptSavedInTheScriptCreatorJoinsTheFileList()
        Dim f As Object = RecorderWindow()
        WhenShown("ScriptCreatorForm", Sub(creator)
                                           CType(Ctl(creator, "NewBatButton"), Button).PerformClick()
                                           Ctl(creator, "TextEditor").Text = "echo hello"
                                           CType(Ctl(creator, "SaveButton"), Button).PerformClick() ' its save dialog: Save
                                           creator.Close()
                                       End Sub)
        Dim script As String = Path.Combine(Work, "起動時刻管理", "ScriptFiles", "バッチFile.bat")
        InMainFolder(Sub() Answering(Sub() f.ShowRegistrationDialog(), "Save", "Yes", "OK")) ' 登録しますか, then 登録しました
        Assert.Equal("echo hello", File.ReadAllText(script).Trim())
        Assert.Contains(CType(S("AlternateMenuItems"), Array).Cast(Of Object), Function(m) CStr(GetField(m, "Title")).Replace("\", "/") = script)
    End Sub

    <Fact>
    Public Sub MediaPickerPictureJoinsTheFileListOfTheDefaults()
        Dim f As Object = RecorderWindow()
        Dim picture As String = Path.Combine(Work, "pic.png")
        File.WriteAllText(picture, "")
        Dim answered As Boolean = False
        Dim ticker As New System.Windows.Forms.Timer With {.Interval = 200} ' names the picture in the media picker (時刻イベントの設定)
        AddHandler ticker.Tick, Sub()
                                    For Each open As Form In Application.OpenForms.Cast(Of Form).ToArray()
                                        If open.GetType().Name = "MediaPickerForm" AndAlso open.Visible Then
                                            CType(GetField(open, "_boxes"), TextBox())(1).Text = picture
                                            open.DialogResult = DialogResult.OK
                                            answered = True
                                        End If
                                    Next
                                End Sub
        ticker.Start()
        Dim done As Boolean = False
        Dim clicker As New Thread(Sub() ' then the notices of defaults whose sample files are not shipped
                                      Do Until done
                                          Dim found As String = If(answered, Search("^OK$"), "")
                                          If found <> "" Then XDo("mousemove --window " & found & " 4 4 click 1")
                                          Thread.Sleep(300)
                                      Loop
                                  End Sub)
        clicker.IsBackground = True
        clicker.Start()
        Try
            InMainFolder(Sub()
                             Invoke(f, "ResolveAppPaths") ' as the start does
                             SetField(f, "_hasRecords", True) ' as the reset sets it: the helpers are registered too
                             Invoke(f, "ValidateRequiredFiles") ' the default EXEs, as the reset registers them
                             SetField(f, "_hasRecords", False)
                             Dim scanner As Object = S("ScheduleEngineInstance")
                             scanner.GetType().GetMethod("LoadFilesAndBuildSchedule").Invoke(scanner, Nothing)
                         End Sub)
        Finally
            done = True : ticker.Stop()
        End Try
        Assert.Contains(CType(S("AlternateMenuItems"), Array).Cast(Of Object), Function(m) CStr(GetField(m, "Title")) = picture)
    End Sub
End Class

Imports System.Linq
Imports System.Reflection

''' <summary>
''' 起動時刻管理02.exe (012): the EXE, file and option lists, driven in this process through
''' AppState.MainFormInstance (the MainForm2 that the program creates) and ListFileStore, on files
''' that each test makes and a fresh data folder. Types are reached in the built exe, since other parts
''' also use the namespace App.
''' </summary>
Public Class Main012ListTests
    Implements IDisposable
    Private Shared ReadOnly Main As Assembly = MainProgram()
    Private ReadOnly Work As String = Path.Combine(Path.GetTempPath(), "main012-" & Guid.NewGuid().ToString("N"))
    Private ReadOnly Data As String = Path.Combine(Work, "data")

    Public Sub Dispose() Implements IDisposable.Dispose
        If Directory.Exists(Work) Then Directory.Delete(Work, True)
    End Sub

    ''' <summary>
    ''' The main window as the start leaves it: its scaled font (MainForm.Load) and layout, the names that its Windows lookups set, the
    ''' extension table, and the EXE, file and option list files (one EXE, one file) read as the
    ''' next start reads them; one record that is not run (使わず), and the window's timers stopped.
    ''' </summary>
    Private Function MainWindow() As Object
        NewHome()
        SetS("AutoSaveEnabled", True)
        Directory.CreateDirectory(Data)
        SetS("StartTimeLogFolder", Data)
        SetField(S("StartupSettingsInstance"), "SettingsFileName", Path.Combine(Data, "起動時刻管理設定.dat")) ' as the start's LoadSettings
        Dim f As Object = S("MainFormInstance")
        For Each timer As String In {"MainTimer", "ClockTimer", "RefreshTimer"}
            Ctl(f, timer).Enabled = False
        Next
        SetS("TimerCommandLine", "taskmgr") : SetS("ViewerCommandLine", "explorer")
        SetS("ShortcutFileName", "wmplayer") : SetS("HelpFileName", "iexplore")
        S("SettingsInstance").BuildExtensionTable()
        f.CreateScaledFont()
        Invoke(f, "ApplyScaledLayout")
        WriteList("保存ExeFile.dat", "ExeFile", MakeFile("base/base.exe") & "/0/_")
        WriteList("保存NormalFile.dat", "NormalFile", MakeFile("base/base.txt"))
        WriteList("保存SwitchFile.dat", "SwitchFile")
        ReadLists()
        SetS("SelectedEntries", Array.CreateInstance(CType(S("SelectedEntries"), Array).GetType().GetElementType(), 1))
        SetRecord(0, "AlphaLevel", CByte(14))
        SetS("ClickCount", 0) : SetS("DragStartX", 0) : SetS("DragStartY", 0) : SetS("SnapX", 0) : SetS("SnapY", 0) : SetS("SelectedRow", 0)
        SetS("ReadyCount", 0) : SetS("ReadCount", 0) ' the options selected, in the new option list (an earlier test's index may lie past its end)
        Return f
    End Function

    ''' <summary>The EXE, file and option list files read as the next start reads them (ListFileStore).</summary>
    Private Shared Sub ReadLists()
        Dim store As Object = S("ListFileStoreInstance")
        store.LoadExeFiles() : store.LoadNormalFiles() : store.LoadSwitchEntries()
    End Sub

    ''' <summary>Sets a field of record i (a structure, changed in its box and stored back).</summary>
    Private Shared Sub SetRecord(i As Integer, field As String, value As Object)
        Dim records As Array = CType(S("SelectedEntries"), Array)
        Dim box As ValueType = CType(records.GetValue(i), ValueType)
        box.GetType().GetField(field).SetValue(box, value)
        records.SetValue(box, i)
    End Sub

    ''' <summary>
    ''' Two records, both copies of the set-up's record (使わず), record i with the given fields (name,
    ''' value, ...), and the order that the window shows them in rebuilt.
    ''' </summary>
    Private Shared Sub TwoRecords(i As Integer, ParamArray fields() As Object)
        Dim records As Array = CType(S("SelectedEntries"), Array)
        Dim two As Array = Array.CreateInstance(records.GetType().GetElementType(), 2)
        two.SetValue(records.GetValue(0), 0) : two.SetValue(records.GetValue(0), 1)
        SetS("SelectedEntries", two)
        For k As Integer = 0 To fields.Length - 1 Step 2
            SetRecord(i, CStr(fields(k)), fields(k + 1))
        Next
        S("TimerInstance").RebuildSortOrder()
    End Sub

    Private Sub WriteList(name As String, header As String, ParamArray lines() As String)
        File.WriteAllLines(Path.Combine(Data, name), {header & " :" & (lines.Length + 1) & " _Version"}.Concat(lines).Concat({"END"}), Text.Encoding.Unicode)
    End Sub

    Private Function Saved(name As String) As String
        Return File.ReadAllText(Path.Combine(Data, name), Text.Encoding.Unicode)
    End Function

    ''' <summary>A control of the main window (a Friend WithEvents property).</summary>
    Private Shared Function Ctl(f As Object, name As String) As Object
        Return f.GetType().GetProperty(name, BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic).GetValue(f)
    End Function

    Private Function Base(extension As String) As String
        Return Path.Combine(Work, "base", "base." & extension)
    End Function

    Private Function MakeFile(relative As String) As String
        Dim p As String = Path.Combine(Work, relative)
        Directory.CreateDirectory(Path.GetDirectoryName(p))
        File.WriteAllText(p, "x")
        Return p
    End Function

    ''' <summary>A copy of a real exe of the suite (休止.exe, which has a version) at the path under Work.</summary>
    Private Function RealExe(relative As String) As String
        Dim p As String = MakeFile(relative)
        File.Copy(Path.Combine(HelperFolder, "休止.exe"), p, True)
        Return p
    End Function

    ''' <summary>An executable shell script at the path under Work that runs the given line.</summary>
    Private Function Script(relative As String, line As String) As String
        Dim p As String = MakeFile(relative)
        File.WriteAllText(p, "#!/bin/sh" & vbLf & line & vbLf)
        Process.Start("chmod", "+x """ & p & """").WaitForExit()
        Return p
    End Function

    ''' <summary>Waits up to five seconds for a file that another program writes.</summary>
    Private Shared Sub WaitFor(p As String)
        Dim until As Date = Now.AddSeconds(5)
        Do Until File.Exists(p) OrElse Now > until
            Threading.Thread.Sleep(100)
        Loop
        Threading.Thread.Sleep(100)
    End Sub

    Private Shared Function Titles(list As String) As String()
        Return CType(S(list), Array).Cast(Of Object)().Skip(1).Select(Function(item) CStr(item.Title)).ToArray()
    End Function

    ''' <summary>The option list's texts, each followed by "|" and its comment where asked.</summary>
    Private Shared Function Options(Optional comments As Boolean = False) As String()
        Return CType(S("ScheduleRules"), Array).Cast(Of Object)().Select(Function(r) CStr(r.Name & If(comments, "|" & r.Comment, ""))).ToArray()
    End Function

    Private Shared Function Drop(p As String) As DragEventArgs
        Return New DragEventArgs(New DataObject(DataFormats.FileDrop, {p}), 0, 0, 0, DragDropEffects.Copy, DragDropEffects.Copy)
    End Function

    ''' <summary>
    ''' Runs the action while a timer of this (the UI) thread answers the dialogs that it opens, in
    ''' turn: a form's type name closes that form, "type name|path" drops the path on it (chooses it in
    ''' a file dialog, "DialogForm|path"), "type name.control=value" sets a combo's index or a number
    ''' box's value, another text clicks the button with that text (a message box's Yes, No or OK).
    ''' Returns the answers given.
    ''' </summary>
    Private Shared Function Answering(action As Action, ParamArray answers() As String) As String()
        Dim given As New List(Of String)
        Using timer As New Windows.Forms.Timer With {.Interval = 150}
            AddHandler timer.Tick,
                Sub()
                    If given.Count >= answers.Length Then Return
                    Dim answer As String = answers(given.Count)
                    For Each form As Form In Application.OpenForms.Cast(Of Form)().ToList()
                        If Not form.Visible Then Continue For
                        If form.GetType().Name = answer Then
                            given.Add(answer) : form.Close() : Return
                        End If
                        If answer.StartsWith(form.GetType().Name & "|") Then
                            given.Add(answer)
                            If form.GetType().Name = "DialogForm" Then Chosen(form, answer.Split("|"c)(1)) Else Invoke(form, "OnDragDrop", Drop(answer.Split("|"c)(1)))
                            Return
                        End If
                        If answer.StartsWith(form.GetType().Name & ".") Then
                            Dim control As Object = Ctl(form, answer.Split("."c, "="c)(1))
                            CallByName(control, If(TypeOf control Is ComboBox, "SelectedIndex", "Value"), CallType.Set, answer.Split("="c)(1))
                            given.Add(answer) : Return
                        End If
                        Dim button As Button = FindButton(form, answer)
                        If button IsNot Nothing Then
                            given.Add(answer) : button.PerformClick() : Return
                        End If
                    Next
                End Sub
            timer.Start()
            action()
        End Using
        Return given.ToArray()
    End Function

    ''' <summary>Runs the action while its dialogs are answered (Answering) and checks that each answer was given.</summary>
    Private Shared Sub Answered(action As Action, ParamArray answers() As String)
        Assert.Equal(answers, Answering(action, answers))
    End Sub

    ''' <summary>
    ''' Clicks a remove handler of the main window and answers Yes: the list (MenuItems or
    ''' AlternateMenuItems) then holds only the kept paths, and its file no longer names the removed one.
    ''' </summary>
    Private Sub RemovedAfterYes(f As Object, handler As String, list As String, removed As String, ParamArray kept() As String)
        Answered(Sub() Invoke(f, handler, f, EventArgs.Empty), "Yes")
        Assert.Equal(kept, Titles(list))
        Assert.DoesNotContain(removed, Saved(ListFile(list)))
    End Sub

    ''' <summary>Checks that each path is in the list and in the list file that the next start reads.</summary>
    Private Sub Listed(list As String, ParamArray paths() As String)
        For Each p As String In paths
            Assert.Contains(p, Titles(list))
            Assert.Contains(p, Saved(ListFile(list)))
        Next
    End Sub

    Private Shared Function ListFile(list As String) As String
        Return If(list = "MenuItems", "保存ExeFile.dat", "保存NormalFile.dat")
    End Function

    ''' <summary>Chooses a path in a file dialog (Mono's DialogForm): types it into its name box and opens it.</summary>
    Private Shared Sub Chosen(dialog As Form, p As String)
        Dim names As Control = dialog.Controls.Cast(Of Control)().First(Function(c) TypeOf c Is ComboBox AndAlso CType(c, ComboBox).DropDownStyle = ComboBoxStyle.DropDown)
        names.Text = p
        dialog.Controls.Cast(Of Control)().OfType(Of Button)().First(Function(b) b.Text.Replace("&", "") = "Open").PerformClick()
    End Sub

    Private Shared Function FindButton(parent As Control, text As String) As Button
        For Each c As Control In parent.Controls
            If TypeOf c Is Button AndAlso c.Text.Replace("&", "") = text Then Return CType(c, Button)
            Dim inner As Button = FindButton(c, text)
            If inner IsNot Nothing Then Return inner
        Next
        Return Nothing
    End Function

    ' ---- EXE list ----------------------------------------------------------------------------

    <Fact>
    Public Sub ExeRegisteredSortedSelectedAndSaved()
        Dim f As Object = MainWindow()
        Dim b As String = MakeFile("tools/b.exe")
        Dim a As String = MakeFile("tools/a.exe")
        Assert.True(f.RegisterExecutable(b))
        Answered(Sub() Invoke(f, "OnBrowseExeClick", f, EventArgs.Empty), "DialogForm|" & a)   ' the EXE button's file dialog
        Assert.Equal({a, b, Base("exe")}, Titles("MenuItems"))
        Assert.Equal(1, S("ClickCount"))
        Assert.Equal(a, Ctl(f, "FirstDetailTextBox").Text)
        Assert.Contains(a & "/", Saved("保存ExeFile.dat"))
        Assert.Contains(b & "/", Saved("保存ExeFile.dat"))
    End Sub

    <Fact>
    Public Sub ExeRefusedWhenListedMissingOrTheProgramItself()
        Dim f As Object = MainWindow()
        Dim a As String = MakeFile("tools/a.exe")
        Assert.True(f.RegisterExecutable(a))
        Assert.False(f.RegisterExecutable(a.Replace("a.exe", "A.EXE")))
        Assert.False(f.RegisterExecutable(Path.Combine(Work, "none.exe")))
        Assert.False(f.RegisterExecutable(MakeFile("other/" & Path.GetFileName(Application.ExecutablePath))))
        Assert.Equal({a, Base("exe")}, Titles("MenuItems"))
    End Sub

    <Fact>
    Public Sub ExeDroppedOnTheListIsRegisteredAndItsTypeDialogShown()
        Dim f As Object = MainWindow()
        Invoke(f, "OnFilesDropped", f, Drop(MakeFile("tools/a.txt")))
        Assert.Equal({Base("exe")}, Titles("MenuItems"))
        Dim a As String = MakeFile("tools/a.exe")
        Answered(Sub() Invoke(f, "OnFilesDropped", f, Drop(a)), "ExeSettingsForm")
        Assert.Equal({a, Base("exe")}, Titles("MenuItems"))
    End Sub

    <Fact>
    Public Sub ExeRemovedAfterYes()
        Dim f As Object = MainWindow()
        Dim a As String = MakeFile("tools/a.exe")
        f.RegisterExecutable(MakeFile("tools/b.exe"))
        f.RegisterExecutable(a)
        RemovedAfterYes(f, "RemoveSelectedEntry", "MenuItems", a, Path.Combine(Work, "tools", "b.exe"), Base("exe"))
    End Sub

    <Fact>
    Public Sub ExeListEmptiedAndReadBack()
        Dim f As Object = MainWindow()
        SetS("ClickCount", 1)   ' the set-up's one EXE, removed
        RemovedAfterYes(f, "RemoveSelectedEntry", "MenuItems", Base("exe"))
        ReadLists()   ' the next start reads the list file of its header and END alone
        Assert.Empty(Titles("MenuItems"))
    End Sub

    <Fact>
    Public Sub ExeDuplicatesFoundAndTheManagerOpened()
        Dim f As Object = MainWindow()
        StartedTaskbarForm()
        ' Two copies in two folders: a real exe (the manager reads its version) and a file with no version.
        Assert.True(f.RegisterExecutable(RealExe("x/dup.exe")))
        Assert.True(f.RegisterExecutable(MakeFile("y/dup.exe")))
        Answered(Sub() Invoke(f, "OnScanDuplicatesClick", f, EventArgs.Empty), "Yes", "DuplicateManagerForm")
        Assert.False(S("AutoSaveEnabled"))   ' the manager's Load ran to its end, which clears it so that its list draws
    End Sub

    ''' <summary>
    ''' The taskbar form (My.Forms.MainForm), which the scan hides and shows again, as the start left
    ''' it: already loaded, so that showing it does not run the start again in this process.
    ''' </summary>
    Private Shared Sub StartedTaskbarForm()
        Dim forms As Object = Main.GetType("App.My.MyProject").GetProperty("Forms", BindingFlags.Static Or BindingFlags.NonPublic).GetValue(Nothing)
        Dim taskbar As Form = CType(forms.GetType().GetProperty("MainForm").GetValue(forms), Form)
        Dim load As MethodInfo = taskbar.GetType().GetMethod("Formタスクバー_Load", BindingFlags.Instance Or BindingFlags.NonPublic)
        GetType(Form).GetEvent("Load").RemoveEventHandler(taskbar, [Delegate].CreateDelegate(GetType(EventHandler), taskbar, load))
    End Sub

    <Fact>
    Public Sub ExeMenuCaptionsFromTheFileAndItsUse()
        Dim f As Object = MainWindow()
        Dim exe As String = RealExe("x/dup.exe")
        File.SetLastWriteTime(exe, New Date(2020, 3, 7))
        f.RegisterExecutable(exe)
        Invoke(f, "PrepareMenuDetails", f, New ComponentModel.CancelEventArgs())
        Assert.Equal("dup.exe", Ctl(f, "MenuItem27").Text)
        Assert.StartsWith("バージョン　1.0.0", Ctl(f, "MenuItem28").Text)
        Assert.Equal("更新日時　　2020/03/07", Ctl(f, "MenuItem29").Text)
        Assert.Equal("－　<<　0秒前に実行　>>　＋", Ctl(f, "MenuItem24").Text)
        Assert.True(Ctl(f, "RemoveEntryMenuItem").Enabled)
    End Sub

    <Fact>
    Public Sub ExeAndFileDetailsShownByTheDetailsProgram()
        Dim f As Object = MainWindow()
        Dim exe As String = MakeFile("tools/a.exe"), doc As String = MakeFile("my docs/note.txt")
        f.RegisterExecutable(exe) : f.RegisterItem(doc)
        SetS("FileInfoExeName", Path.Combine(HelperFolder, "ファイル詳細情報表示.exe"))   ' the path that the start finds
        For Each pair As String() In {New String() {"RunSelectedExecutable", exe}, New String() {"OnRunItemClick", doc}}
            Invoke(f, pair(0), f, EventArgs.Empty)
            Dim started As Process = Nothing
            For i As Integer = 1 To 50
                started = Process.GetProcesses().FirstOrDefault(Function(p) CommandLine(p).Contains("ファイル詳細情報表示.exe") AndAlso CommandLine(p).Contains(pair(1)))
                If started IsNot Nothing Then Exit For
                Threading.Thread.Sleep(100)
            Next
            Assert.NotNull(started)
            started.Kill()
        Next
    End Sub

    Private Shared Function CommandLine(p As Process) As String
        Try
            Return File.ReadAllText("/proc/" & p.Id & "/cmdline").Replace(vbNullChar, vbLf) ' a line for each argument
        Catch ex As Exception
            Return ""
        End Try
    End Function

    <Fact>
    Public Sub UnusedExesPurgedAfterYes()
        Dim f As Object = MainWindow()
        Dim unused As String = MakeFile("tools/a.exe")
        f.RegisterExecutable(unused)
        ' Two records: one runs base.exe (now second in the list), one runs no EXE (slot 0).
        TwoRecords(0, "Width", 2)
        RemovedAfterYes(f, "OnRemoveUnusedExeClick", "MenuItems", unused, Base("exe"))
    End Sub

    <Fact>
    Public Sub ExeTypeAndLeadSecondsFromItsSettingsDialogSavedAndReadBack()
        Dim f As Object = MainWindow()
        f.RegisterExecutable(MakeFile("tools/a.exe"))
        Dim answers() As String = {"ExeSettingsForm.TypeComboBox=4", "ExeSettingsForm.SecondsNumeric=7", "ExeSettingsForm"}
        Answered(Sub() Invoke(f, "OnDialogClick", f, EventArgs.Empty), answers)
        f.RefreshEntries()   ' the EXE list's next save
        ReadLists()
        SetS("ClickCount", 1)
        Invoke(f, "PrepareMenuDetails", f, New ComponentModel.CancelEventArgs())
        Assert.Equal("拡張子属性  " & S("SettingsInstance").CategoryNames(4), Ctl(f, "FourthMenuItem").Text)
        Assert.Equal("－　<<　7秒前に実行　>>　＋", Ctl(f, "MenuItem24").Text)
    End Sub

    <Fact>
    Public Sub ExeRegisteredThroughTheDropDialog()
        Dim f As Object = MainWindow()
        Dim a As String = MakeFile("tools/a.exe")
        Dim txt As String = MakeFile("tools/a.txt")
        ' A .txt is refused in the EXE dialog, which stays open until an .exe is dropped.
        Answered(Sub() f.OpenExeDropDialog(), "DragDropForm|" & txt, "DragDropForm|" & a, "ExeSettingsForm")
        Assert.Equal({a, Base("exe")}, Titles("MenuItems"))
    End Sub

    <Fact>
    Public Sub ShortcutsReceivedFromTheDropLauncher()
        Dim f As Object = MainWindow()
        Dim launcher As String = Path.Combine(AppData(), "Galrero", "DDランチャ")
        SetS("ErrorText", launcher)   ' as the start sets it
        Directory.CreateDirectory(Path.Combine(launcher, "短切Menu1"))
        Dim exe As String = MakeFile("tools/a.exe"), folder As String = Path.Combine(Work, "tools")
        Dim shell As Object = Activator.CreateInstance(Assembly.LoadFrom(Path.Combine(MainFolder, "WScriptShell.dll")).GetType("WshShell"))
        For Each target As String In {exe, folder}
            Dim link As Object = shell.CreateShortcut(Path.Combine(launcher, "短切Menu1", Path.GetFileName(target) & ".lnk"))
            link.TargetPath = target
            link.Save()
        Next
        Invoke(f, "ReloadItems", f, EventArgs.Empty)
        Assert.Equal({exe, Base("exe")}, Titles("MenuItems"))
        Listed("MenuItems", exe)
        Listed("AlternateMenuItems", folder)
    End Sub

    <Fact>
    Public Sub ExeSelectedByAClickAndRunByASecondClick()
        Dim f As Object = MainWindow()
        Dim exe As String = Script("tools/rec.exe", "touch """ & Path.Combine(Work, "ran") & """")   ' notes that it ran
        f.RegisterExecutable(exe)
        SetS("ClickCount", 0) : SetS("ScaleFactor", 0.0F) : SetS("Offset", 0)
        ' Row 2 (base.exe, rec.exe), in the run column that the list's paint sets, where the second click runs the EXE.
        SetS("AutoSaveEnabled", False) : f.Hidden = False
        Using image As New Bitmap(300, 200), g As Graphics = Graphics.FromImage(image)
            Invoke(Ctl(f, "EntryListPicture"), "OnPaint", New PaintEventArgs(g, New Rectangle(0, 0, 300, 200)))
        End Using
        Dim click As New MouseEventArgs(MouseButtons.Left, 1, CInt(GetField(f, "_hitRegionStart")) + 1, 2 * CInt(S("ExeRowHeight")) + CInt(S("ExeRowHeight")) \ 2, 0)
        For i As Integer = 1 To 2
            Invoke(f, "OnListMouseDown", f, click)
            Invoke(f, "OnListMouseUp", f, click)
            Assert.Equal(exe, Ctl(f, "FirstDetailTextBox").Text)
        Next
        WaitFor(Path.Combine(Work, "ran"))
        Assert.True(File.Exists(Path.Combine(Work, "ran")))
    End Sub

    <Fact>
    Public Sub ExeJumpsToTheRecordsThatUseIt()
        Dim f As Object = MainWindow()
        Dim a As String = MakeFile("tools/a.exe")
        f.RegisterExecutable(a)
        ' Record 1 runs a.exe (first in the list), as a registered record holds it (Width, Arguments).
        TwoRecords(1, "Width", 1, "Arguments", a)
        SetS("ClickCount", 1) : SetS("SelectedRow", 0)
        Invoke(f, "OnSearchBoxChanged", f, EventArgs.Empty)
        Assert.Equal(1, S("SelectedRow"))
    End Sub

    <Fact>
    Public Sub InternetExplorerRecordsMovedToEdge()
        Dim f As Object = MainWindow()
        Dim ie As String = MakeFile("ie/iexplore.exe"), edge As String = MakeFile("edge/msedge.exe")
        Dim before As Object = S("EdgeExeName")
        SetS("EdgeExeName", edge) : SetS("HelpFileName", ie)   ' the paths that the start finds
        Try
            f.RegisterExecutable(ie) : f.RegisterExecutable(edge)
            TwoRecords(1, "Title", "iexplore", "Arguments", ie)
            Answered(Sub() Invoke(f, "MigrateMatchingItems", f, EventArgs.Empty), "Yes")
        Finally
            SetS("EdgeExeName", before)
        End Try
        Dim record As Object = CType(S("SelectedEntries"), Array).GetValue(1)
        Assert.Equal({"msedge", edge, edge}, {CStr(record.Title), CStr(record.Arguments), Titles("MenuItems")(CInt(record.Width) - 1)})
    End Sub

    ' ---- File list ---------------------------------------------------------------------------

    <Fact>
    Public Sub FileAndFolderRegisteredExeRefused()
        Dim f As Object = MainWindow()
        Dim doc As String = MakeFile("docs/note.txt")
        Dim folder As String = Path.Combine(Work, "docs")
        Answered(Sub() Invoke(f, "OnBrowseFileClick2", f, EventArgs.Empty), "DialogForm|" & doc)   ' the file button's file dialog
        Assert.True(f.RegisterItem(folder))
        Answered(Sub() Assert.False(f.RegisterItem(MakeFile("tools/a.exe"))), "OK")
        Assert.Equal(3, Titles("AlternateMenuItems").Length)
        Listed("AlternateMenuItems", doc, folder)
    End Sub

    <Fact>
    Public Sub FileRegisteredThroughTheDropDialog()
        Dim f As Object = MainWindow()
        Dim doc As String = MakeFile("docs/note.txt")
        Answered(Sub() f.OpenFileDropDialog(), "DragDropForm|" & doc)
        Assert.Equal({Base("txt"), doc}, Titles("AlternateMenuItems"))
    End Sub

    <Fact>
    Public Sub ImageItemOpenedInTheViewerAndABrokenOneMarkedUnavailable()
        Dim f As Object = MainWindow()
        Dim picture As String = Path.Combine(Work, "pictures", "good.png")
        Directory.CreateDirectory(Path.GetDirectoryName(picture))
        Using bmp As New Bitmap(20, 20)
            bmp.Save(picture, Drawing.Imaging.ImageFormat.Png)
        End Using
        picture = Path.GetDirectoryName(picture) & "\good.png"   ' joined with "\" as the lists join it
        f.RegisterItem(picture)
        Dim thumbnail As Bitmap = CType(S("AlternateMenuItems"), Array).Cast(Of Object)().First(Function(item) CStr(item.Title) = picture).NormalBitmap
        Assert.Equal(48, thumbnail.Width)   ' its thumbnail, not the plain icon
        Invoke(f, "OpenItem", "")
        Dim viewer As Form = Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(form) form.GetType().Name = "GifViewerForm")
        Assert.NotNull(viewer)
        Assert.Equal(picture, CType(viewer, Object).FilePath)
        viewer.Close()
        f.RegisterItem(MakeFile("pictures/broken.png"))
        Answered(Sub() Invoke(f, "OpenItem", ""), "OK")   ' 画像が読み込めません
        Dim items As Array = CType(S("AlternateMenuItems"), Array)
        Assert.False(items.GetValue(CInt(S("DragStartX"))).IsSelected)
        Assert.DoesNotContain(Application.OpenForms.Cast(Of Form)(), Function(form) form.GetType().Name = "GifViewerForm" AndAlso form.Visible)
    End Sub

    <Fact>
    Public Sub FileSelectedByAClickAndOpenedByASecondClickOnItsCheck()
        Dim f As Object = MainWindow()
        Dim picture As String = MakeFile("pictures/good.png")
        Using bmp As New Bitmap(20, 20)
            bmp.Save(picture, Drawing.Imaging.ImageFormat.Png)
        End Using
        f.RegisterItem(picture)
        SetS("DragStartX", 0) : SetS("DragStartY", 0.0F) : SetS("DropIndex", 0)
        ' The picture's row, in the check column.
        Dim size As Integer = CInt(S("FontSize")), row As Integer = Array.IndexOf(Titles("AlternateMenuItems"), picture) + 1
        Dim click As New MouseEventArgs(MouseButtons.Left, 1, CInt(30 * CSng(f.ScaleFactor) * CSng(f._dpiScale)) + 1, row * size + size \ 2, 0)
        For i As Integer = 1 To 2   ' pressed and released on the list itself (its MouseDown and MouseUp)
            For Each raise As String In {"OnMouseDown", "OnMouseUp"}
                GetType(Control).GetMethod(raise, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(Ctl(f, "ListPanel"), {click})
            Next
            Assert.Equal(picture, Ctl(f, "SecondDetailTextBox").Text)
        Next
        Dim viewer As Form = Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(form) form.GetType().Name = "GifViewerForm" AndAlso form.Visible)
        Assert.NotNull(viewer)
        Assert.Equal(picture, CType(viewer, Object).FilePath)
        viewer.Close()
    End Sub

    <Fact>
    Public Sub RootFolderNamedInItsMenu()
        Dim f As Object = MainWindow()
        f.RegisterItem("/")
        GetType(ToolStripDropDown).GetMethod("OnOpening", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(Ctl(f, "ItemContextMenu"), {New ComponentModel.CancelEventArgs()})
        Assert.StartsWith("格納場所", Ctl(f, "MenuItem32").Text)
    End Sub

    <Fact>
    Public Sub FileInAnOldDataFolderKeepsItsPathWhenTheMainFolderHasNone()
        Dim f As Object = MainWindow()
        Dim old As String = MakeFile("debug/Data/note.txt")
        Assert.False(Directory.Exists(Path.Combine(Application.StartupPath, "Data")))
        WriteList("保存NormalFile.dat", "NormalFile", old)
        ReadLists()   ' the load's organising pass copies it into the main folder's Data, which is not there
        Assert.Contains(old, Titles("AlternateMenuItems"))
    End Sub

    <Fact>
    Public Sub FileOpenedFromItsMenuByTheSystemsOpener()
        Dim f As Object = MainWindow()
        Dim doc As String = MakeFile("docs/note.txt")
        f.RegisterItem(doc)
        Dim opener As String = Script("bin/xdg-open", "echo ""$@"" > """ & Path.Combine(Work, "opened") & """")   ' notes what it opens
        Dim before As String = Environment.GetEnvironmentVariable("PATH")
        Environment.SetEnvironmentVariable("PATH", Path.GetDirectoryName(opener) & ":" & before)
        Try
            ' The file menu opens as the user opens it, with its 単体で開く item.
            GetType(ToolStripDropDown).GetMethod("OnOpening", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(Ctl(f, "ItemContextMenu"), {New ComponentModel.CancelEventArgs()})
            Assert.Equal("ファイル単体で開く", Ctl(f, "MenuItem19").Text)
            CType(Ctl(f, "MenuItem19"), ToolStripMenuItem).PerformClick()
            WaitFor(Path.Combine(Work, "opened"))
        Finally
            Environment.SetEnvironmentVariable("PATH", before)
        End Try
        Assert.Equal(doc, File.ReadAllText(Path.Combine(Work, "opened")).Trim())
    End Sub

    <Fact>
    Public Sub WebPageWarnedBeforeItIsStored()
        Dim f As Object = MainWindow()
        Answered(Sub() Assert.False(Invoke(f, "ConfirmUrlRegistration", "File&Switch", "page.url", "", "")), "No")
        Answered(Sub() Assert.True(Invoke(f, "ConfirmUrlRegistration", "File&Switch", "", " http://example", "")), "Yes")
        Assert.True(Invoke(f, "ConfirmUrlRegistration", "File&Switch", "note.txt", "", ""))
    End Sub

    <Fact>
    Public Sub FileJumpsToTheRecordsThatUseIt()
        Dim f As Object = MainWindow()
        Dim doc As String = MakeFile("docs/note.txt")
        f.RegisterItem(doc)
        ' Record 1 opens note.txt (second in the list), as a registered record holds it (Height, Path).
        TwoRecords(1, "Height", 2, "Path", "note", "WorkingFolder", doc)
        SetS("DragStartX", 2) : SetS("SelectedRow", 0)
        Invoke(f, "OnSearchEntered", f, EventArgs.Empty)
        Assert.Equal(1, S("SelectedRow"))
    End Sub

    ' ---- Option lists ------------------------------------------------------------------------

    <Fact>
    Public Sub BeforeOptionSaved()
        Dim f As Object = MainWindow()
        Ctl(f, "ThirdTextBox").Text = " /first"
        Ctl(f, "SecondTextBox").Text = "comment"
        Assert.True(Invoke(f, "TryAddPrimaryOption"))
        Assert.Contains("前  /first", Saved("保存SwitchFile.dat"))
    End Sub

    <Fact>
    Public Sub TrayDropWithANewOptionAddsItsRecord()
        Dim f As Object = MainWindow()
        f.RegisterExecutable(MakeFile("tools/a.exe"))
        SetS("AutoSaveEnabled", False)   ' as after the start
        Ctl(f, "ThirdTextBox").Text = " /new"
        Dim before As Integer = CType(S("SelectedEntries"), Array).Length
        ' As the tray's drop: the option becomes the last rule, and the record is confirmed in 新規登録.
        Answered(Sub() S("SettingsInstance").AddScheduleEntry("a", "", " /new", ""), "はい")
        Assert.Equal(before + 1, CType(S("SelectedEntries"), Array).Length)
    End Sub

    <Fact>
    Public Sub FileDroppedOnTheListIsRegistered()
        Dim f As Object = MainWindow()
        Dim doc As String = MakeFile("docs/note.txt")
        Invoke(f, "OnDragDropped", f, Drop(doc))
        Assert.Equal({Base("txt"), doc}, Titles("AlternateMenuItems"))
        Assert.Equal(doc, Ctl(f, "SecondDetailTextBox").Text)
    End Sub

    <Fact>
    Public Sub FileRemovedAfterYes()
        Dim f As Object = MainWindow()
        Dim doc As String = MakeFile("docs/note.txt")
        f.RegisterItem(doc)
        RemovedAfterYes(f, "OnRemoveItemClick", "AlternateMenuItems", doc, Base("txt"))
    End Sub

    <Fact>
    Public Sub ScreensaverRegisteredWithAnIdleRecord()
        Dim f As Object = MainWindow()
        ' The System folder (SystemRoot's system32, through HostBridge) holds one screensaver.
        Directory.CreateDirectory(Path.Combine(Work, "Windows", "system32"))
        MakeFile("Windows/system32/Suite.scr")
        Environment.SetEnvironmentVariable("SystemRoot", Path.Combine(Work, "Windows"))
        Dim saver As String = MakeFile("savers/own.scr")
        SetS("AutoSaveEnabled", False) : TwoRecords(0)   ' as after the start: the time boxes take changes
        Try
            Answered(Sub() f.AddScreenSaver(), "OK", "DialogForm|" & saver, "はい")
        Finally
            Environment.SetEnvironmentVariable("SystemRoot", Nothing)
        End Try
        Dim link As String = Path.Combine(Application.StartupPath, "ScreenSaver", "Suite.lnk")
        Assert.True(File.Exists(link))
        File.Delete(link)
        Dim index As Integer = Array.IndexOf(Titles("AlternateMenuItems"), saver) + 1
        Dim record As Object = CType(S("SelectedEntries"), Array).Cast(Of Object)().Last(Function(r) r.Height = index)
        Assert.Equal({index, 13, 0, 30, 0}, {CInt(record.Height), CInt(record.AlphaLevel), CInt(record.UsageCount), CInt(record.Rank), CInt(record.SortIndex)})
        Listed("AlternateMenuItems", saver)
    End Sub

    <Fact>
    Public Sub FileStoreFolderRegisteredAfterYes()
        Dim f As Object = MainWindow()
        Dim one As String = MakeFile("store/one.txt")
        Dim two As String = MakeFile("store/two.txt")
        SetS("AnyFileSaveFolder", Path.Combine(Work, "store"))
        f.RegisterItem(one)
        Answered(Sub() Invoke(f, "RegisterNewFiles", f, EventArgs.Empty), "Yes")
        Dim notice As Form = Application.OpenForms.Cast(Of Form)().Last(Function(form) form.GetType().Name = "RunNoticeForm")
        Assert.Equal("登録完了", notice.Text)
        notice.Close()
        Assert.Contains(two, Titles("AlternateMenuItems"))
        Assert.Equal(3, Titles("AlternateMenuItems").Length)
    End Sub

    ' ---- Option lists ------------------------------------------------------------------------

    <Fact>
    Public Sub SimilarOptionOverwrittenInTheRecordsThatUseIt()
        Dim f As Object = MainWindow()
        Ctl(f, "ThirdTextBox").Text = " /option1"
        Invoke(f, "TryAddPrimaryOption")
        Dim rules As Array = CType(S("ScheduleRules"), Array)
        Dim index As Integer = rules.Cast(Of Object)().ToList().FindIndex(Function(r) r.Name = " /option1")
        SetS("ReadyCount", index)
        SetRecord(0, "PositionX", index)
        SetRecord(0, "IconFilePath", " /option1")
        Ctl(f, "ThirdTextBox").Text = " /option2"
        Answered(Sub() Invoke(f, "TryAddPrimaryOption"), "上書き")
        Assert.Equal(rules.Length, CType(S("ScheduleRules"), Array).Length)
        Assert.Equal(" /option2", CType(S("ScheduleRules"), Array).GetValue(index).Name)
        Assert.Equal(" /option2", CType(S("SelectedEntries"), Array).GetValue(0).IconFilePath)
        Assert.DoesNotContain(" /option1", Saved("保存SwitchFile.dat"))
    End Sub

    <Fact>
    Public Sub OptionInputsCleared()
        Dim f As Object = MainWindow()
        Ctl(f, "ThirdTextBox").Text = " /option"
        Ctl(f, "SecondTextBox").Text = "comment"
        Invoke(f, "OnClearPrimaryClick", f, EventArgs.Empty)
        Assert.Equal("", Ctl(f, "ThirdTextBox").Text)
        Assert.Equal("", Ctl(f, "SecondTextBox").Text)
    End Sub

    <Fact>
    Public Sub ListsImportedFromASnapshot()
        Dim f As Object = MainWindow()
        Dim snapshot As String = Path.Combine(Data, "保存設定", "snap")
        Directory.CreateDirectory(snapshot)
        SetField(f, "BasePath", Path.Combine(Data, "保存設定"))
        Dim exe As String = MakeFile("other/c.exe"), doc As String = MakeFile("other/c.txt")
        ' Each list also names an entry right under the root, which has no folder above its own.
        File.WriteAllLines(Path.Combine(snapshot, "保存ExeFile.dat"), {"ExeFile :3 _Version1.130_20/03/07", exe & "/0/なし_", "/c.exe/0/なし_", "END"}, Text.Encoding.Unicode)
        File.WriteAllLines(Path.Combine(snapshot, "保存NormalFile.dat"), {"NormalFile :3 _Version1.100_19/02/01", doc, "/c.txt", "END"}, Text.Encoding.Unicode)
        File.WriteAllLines(Path.Combine(snapshot, "保存SwitchFile.dat"), {"SwitchFile :3 _Version1.120_18/09/25", "前  /imported", "END"}, Text.Encoding.Unicode)
        Dim choice As ComboBox = CType(Ctl(f, "SelectionComboBox"), ComboBox)
        choice.Items.Add("snap") : choice.SelectedItem = "snap"
        Answered(Sub() Invoke(f, "ImportFromSettings", f, EventArgs.Empty), "Yes", "OK")
        Listed("MenuItems", exe)
        Assert.Contains(doc, Titles("AlternateMenuItems"))
        Assert.Contains(" /imported", Options())
    End Sub

    <Fact>
    Public Sub UnusedFilesAndOptionsPurgedAfterYes()
        Dim f As Object = MainWindow()
        Dim unused As String = MakeFile("docs/unused.txt")
        f.RegisterItem(unused)
        Ctl(f, "ThirdTextBox").Text = " /unused"
        Invoke(f, "TryAddPrimaryOption")
        ' Two records: one opens base.txt (now first in the list) with option 1, one runs nothing.
        TwoRecords(0, "Height", 1, "PositionY", 1)
        RemovedAfterYes(f, "OnRemoveUnusedFilesClick", "AlternateMenuItems", unused, Base("txt"))
        Answered(Sub() Invoke(f, "OnRemoveUnusedOptionsClick", f, EventArgs.Empty), "Yes")
        Assert.DoesNotContain(" /unused", Options())
        Assert.DoesNotContain(" /unused", Saved("保存SwitchFile.dat"))
    End Sub

    <Fact>
    Public Sub OptionPickedIntoItsBoxesAndItsRecordsJumpedTo()
        Dim f As Object = MainWindow()
        Ctl(f, "ThirdTextBox").Text = " /before" : Ctl(f, "SecondTextBox").Text = "first"
        Invoke(f, "TryAddPrimaryOption")
        Ctl(f, "FourthTextBox").Text = " /after" : Ctl(f, "FirstTextBox").Text = "second"
        Invoke(f, "TryAddSecondaryOption")
        Dim names As List(Of String) = Options().ToList()
        SetS("SnapY", 0) : SetS("ScrollOffset", 0)
        For Each box As String In {"ThirdTextBox", "SecondTextBox", "FourthTextBox", "FirstTextBox"}
            Ctl(f, box).Text = ""
        Next
        For Each name As String In {" /before", " /after"}
            Dim y As Integer = names.IndexOf(name) * CInt(S("PenWidth")) + 2
            Invoke(f, "OnListMouseDown2", f, New MouseEventArgs(MouseButtons.Right, 1, 5, y, 0))
        Next
        ' A before option goes into the before boxes (text and comment), an after option into the after boxes.
        Assert.Equal({" /before", "first", " /after", "second"}, {Ctl(f, "ThirdTextBox").Text, Ctl(f, "SecondTextBox").Text, Ctl(f, "FourthTextBox").Text, Ctl(f, "FirstTextBox").Text})
        ' Record 1 starts its EXE with the before option; the option's jump selects it.
        TwoRecords(1, "PositionX", names.IndexOf(" /before"), "IconFilePath", " /before")
        SetS("SnapX", names.IndexOf(" /before")) : SetS("SelectedRow", 0)
        Invoke(f, "OnItemSelected", f, EventArgs.Empty)
        Assert.Equal(1, S("SelectedRow"))
    End Sub

    ' ---- The list files ----------------------------------------------------------------------

    <Fact>
    Public Sub CountPanelShowsTheListsAndTheTickedRecords()
        Dim f As Object = MainWindow()
        TwoRecords(1, "IsDefault", True)   ' record 1 ticked (☑); record 0 is not counted
        Invoke(f, "OnPaintCounts", f, Nothing)
        Assert.EndsWith("/1", CStr(Ctl(f, "HeaderLabel").Text))   ' one EXE
        Assert.EndsWith("/1", CStr(Ctl(f, "NineteenthLabel").Text))   ' one file
        Assert.Equal("1/1", Ctl(f, "SixteenthLabel").Text)
    End Sub

    <Fact>
    Public Sub MovedExeAndFileRepointedInTheListsAndTheirRecords()
        Dim f As Object = MainWindow()
        Dim oldExe As String = MakeFile("old/a.exe"), newExe As String = MakeFile("new/a.exe")
        Dim oldDoc As String = MakeFile("old/note.txt"), newDoc As String = MakeFile("new/note.txt")
        f.RegisterItem(oldDoc) : f.RegisterExecutable(oldExe)
        TwoRecords(1, "Arguments", oldExe, "WorkingFolder", oldDoc)
        ' A file of another name is refused and the dialog opens again.
        Answered(Sub() Invoke(f, "ChangeExePath", f, EventArgs.Empty), "DialogForm|" & MakeFile("new/b.exe"), "OK", "DialogForm|" & newExe)
        Answered(Sub() Invoke(f, "ChangeFilePath", f, EventArgs.Empty), "DialogForm|" & newDoc)
        Assert.Equal({newExe, Base("exe")}, Titles("MenuItems"))
        Assert.Equal({newExe, newDoc}, {CType(S("SelectedEntries"), Array).GetValue(1).Arguments, CType(S("SelectedEntries"), Array).GetValue(1).WorkingFolder})
        Listed("MenuItems", newExe)
        Listed("AlternateMenuItems", newDoc)
    End Sub

    <Fact>
    Public Sub ListsReadBackAsTheNextStartReadsThem()
        Dim f As Object = MainWindow()
        f.RegisterExecutable(MakeFile("tools/a.exe"))
        f.RegisterItem(Path.Combine(Work, "tools"))
        Ctl(f, "ThirdTextBox").Text = " /option"
        Ctl(f, "SecondTextBox").Text = "comment"
        Invoke(f, "TryAddPrimaryOption")
        Dim exes() As String = Titles("MenuItems"), files() As String = Titles("AlternateMenuItems")
        Dim rules() As String = Options(True)
        ReadLists()
        Assert.Equal(exes, Titles("MenuItems"))
        Assert.Equal(files, Titles("AlternateMenuItems"))
        Assert.Equal(rules, Options(True))
    End Sub
End Class

''' <summary>The static state of 起動時刻管理02.exe (012, its AppState module), read and set by the 012 test classes.</summary>
Friend Module Main012State
    Friend ReadOnly StateType As Type = MainProgram().GetType("App.AppState")

    Friend Function S(name As String) As Object
        Return StateType.GetField(name).GetValue(Nothing)
    End Function

    Friend Sub SetS(name As String, value As Object)
        StateType.GetField(name).SetValue(Nothing, value)
    End Sub
End Module

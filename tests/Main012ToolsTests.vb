' Drives the program's main window from inside the test process and checks the results: helpers,
' reports, snapshots, resets, window, tour and dialogs. Controls, menu items and private handlers
' are reached by reflection, and each test then checks files, control state or shared settings
' values. MainWindow gives each test its own data and settings location. SnapshotWindow adds
' snapshot folders on top of it, RecorderWindow adds a one-program list whose program records its
' arguments, and ShownWindow adds screen sizes and shows the form. Message boxes are answered from
' a background thread that polls xdotool and clicks the button's window. Program forms are handled
' by a WinForms timer on the test thread, which keeps ticking inside a dialog's modal loop.
Imports System.Reflection
Imports System.Threading
Imports System.Linq

''' <summary>
''' 起動時刻管理02.exe (012): helpers, reports, snapshots, resets, window, tour and dialogs, driven in
''' this process through AppState.MainFormInstance (the MainForm2 that the program creates). Each test
''' gets a fresh data folder; message boxes are answered by clicking their button with xdotool.
''' </summary>
Public Class Main012ToolsTests
    ''' <summary>
    ''' The program's assembly. Two tests look up types in it by full name, such as
    ''' App.MessageBoxHelper and App.NonRunWarningForm.
    ''' </summary>
    Private Shared ReadOnly Main As Assembly = MainProgram()
    ''' <summary>The snapshot folder that the main window starts with (the tests point it elsewhere).</summary>
    Private Shared ReadOnly FirstBasePath As String = CStr(GetField(S("MainFormInstance"), "BasePath"))
    ''' <summary>
    ''' The GUID in "N" format is 32 hex digits with no hyphens. xUnit makes a new class instance
    ''' per test, so each test gets its own Work and Data folders.
    ''' </summary>
    Private ReadOnly Work As String = Path.Combine(Path.GetTempPath(), "main012t-" & Guid.NewGuid().ToString("N"))
    Private ReadOnly Data As String = Path.Combine(Work, "data")

    ''' <summary>The main window, its data folder a fresh one, its settings file in it.</summary>
    Private Function MainWindow() As Object
        NewHome()
        ' Created before it is handed over as the log folder, so the settings file named below can
        ' be written there.
        Directory.CreateDirectory(Data)
        SetS("StartTimeLogFolder", Data)
        Dim f As Object = S("MainFormInstance")
        f.CreateScaledFont() ' as MainForm's Load does first
        ' Moving the settings file into Data keeps SaveSettings and ReloadSettings in every test
        ' apart from the files of other tests.
        SetField(S("StartupSettingsInstance"), "SettingsFileName", Path.Combine(Data, "起動時刻管理設定.dat"))
        Return f
    End Function

    ''' <summary>A control of the main window (a Friend WithEvents property).</summary>
    Private Shared Function Ctl(f As Object, name As String) As Object
        ' Public and non-public instance properties are both searched. If the name is wrong,
        ' GetProperty gives Nothing and the GetValue call throws, which fails the test at the
        ' lookup.
        Return f.GetType().GetProperty(name, BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic).GetValue(f)
    End Function

    ''' <summary>Runs the action while another thread clicks the named buttons as they appear, in turn.</summary>
    Private Shared Sub Answering(action As Action, ParamArray buttons() As String)
        ' One 20-second deadline covers all the buttons together. Once it passes, each remaining
        ' button is skipped without a search.
        Dim stopAt As Date = Now.AddSeconds(20)
        ' The clicker needs its own thread because action() blocks the test thread in the modal
        ' box until a button is pressed.
        Dim clicker As New Thread(
            Sub()
                For Each b As String In buttons
                    Do While Now < stopAt
                        ' Anchoring with ^ and $ makes xdotool's regex match only a window named
                        ' exactly as the button, so "Yes" does not also match a longer caption.
                        Dim found As String = Search("^" & b & "$")
                        If found <> "" Then
                            ' Moves the pointer 4,4 pixels into the found window and left-clicks.
                            ' The 300 ms pause gives the box time to close before the next button
                            ' is searched for.
                            XDo("mousemove --window " & found & " 4 4 click 1")
                            Thread.Sleep(300)
                            Exit Do
                        End If
                        ' Not shown yet: polls again every 200 ms until the shared deadline.
                        Thread.Sleep(200)
                    Loop
                Next
            End Sub)
        ' A background thread, so a clicker still polling cannot keep the test process alive.
        clicker.IsBackground = True
        clicker.Start()
        action()
        ' Waits at most 5 seconds after the action returns. A clicker still looking for later
        ' buttons is left to run out its deadline.
        clicker.Join(TimeSpan.FromSeconds(5))
    End Sub

    Private Shared Function Search(name As String) As String
        ' --onlyvisible leaves hidden windows of the same name out. The pattern goes in double
        ' quotes so xdotool gets it as one argument.
        Dim info As New ProcessStartInfo("xdotool", "search --onlyvisible --name """ & name & """")
        info.UseShellExecute = False
        info.RedirectStandardOutput = True
        Using p As Process = Process.Start(info)
            ' All output is read before WaitForExit, so the child cannot stall on a full pipe.
            ' xdotool prints one window id per line and only the first is used. No match gives "",
            ' which Answering treats as not yet shown.
            Dim lines() As String = p.StandardOutput.ReadToEnd().Split({vbLf}, StringSplitOptions.RemoveEmptyEntries)
            p.WaitForExit()
            Return If(lines.Length > 0, lines(0), "")
        End Using
    End Function

    <Fact>
    Public Sub SettingsReadBackAfterAnInterruptedSave()
        MainWindow()
        Dim settings As Object = S("StartupSettingsInstance")
        ' 50 differs from the 10 set before each reload, so the assertions can tell a value read
        ' from the file from one left in memory.
        SetS("RetentionDays", 50)
        settings.SaveSettings()
        Dim file_ As String = Path.Combine(Data, "起動時刻管理設定.dat")
        ' Read with Encoding.Default, the same encoding used to write the altered copies back.
        Dim saved As String = File.ReadAllText(file_, Text.Encoding.Default)
        ' Cut short before its end line: the items that it holds are read.
        File.WriteAllBytes(file_, Text.Encoding.Default.GetBytes(saved.Remove(saved.IndexOf("＊＊＊＊　　ＥＮＤ"))))
        SetS("RetentionDays", 10)
        settings.ReloadSettings()
        Assert.Equal(50, S("RetentionDays"))
        ' Changed beside a complete Sub copy: the copy is taken, and then gone.
        File.WriteAllBytes(file_ & "Sub", Text.Encoding.Default.GetBytes(saved))
        ' The CRLFs on both sides make the replacement hit only a line holding exactly 50, not one
        ' holding 150 or 500. The main file then holds 5 while the Sub copy still holds 50.
        File.WriteAllBytes(file_, Text.Encoding.Default.GetBytes(saved.Replace(vbCrLf & "50" & vbCrLf, vbCrLf & "5" & vbCrLf)))
        SetS("RetentionDays", 10)
        settings.ReloadSettings()
        Assert.Equal(50, S("RetentionDays"))
        Assert.False(File.Exists(file_ & "Sub"))
    End Sub

    ''' <summary>Acts on the named form once it shows, from a timer of this thread (it ticks in a dialog's modal loop).</summary>
    Private Shared Sub WhenShown(formName As String, act As Action(Of Form))
        ' A System.Windows.Forms.Timer raises Tick on the thread that created it, so act runs on
        ' the UI thread and may touch the form's controls. Every 300 ms it scans
        ' Application.OpenForms by type name.
        Dim ticker As New System.Windows.Forms.Timer With {.Interval = 300}
        AddHandler ticker.Tick, Sub()
                                    For Each open As Form In Application.OpenForms
                                        ' The timer stops before act, so a dialog that act opens
                                        ' does not meet a second tick, and only the first visible
                                        ' match is acted on.
                                        If open.GetType().Name = formName AndAlso open.Visible Then ticker.Stop() : act(open) : Exit For
                                    Next
                                End Sub
        ticker.Start()
    End Sub

    <Fact>
    Public Sub BottomRightCornerSwitchKeptInSettings()
        Dim f As Object = MainWindow()
        ' Starting from False lets the later assertion show that the switch form set it.
        SetS("ShowBottomRight", False)
        Dim always As CheckBox = CType(Ctl(f, "FifthCheckBox"), CheckBox)
        ' Ticked first so that unticking it below is a real change that runs its handler.
        always.Checked = True
        ' Armed before the untick, since the switch form opens from inside that handler.
        WhenShown("DisplaySwitchForm", Sub(switch)
                                           CType(Ctl(switch, "BottomRightCheckBox"), CheckBox).Checked = True
                                           switch.Close()
                                       End Sub)
        always.Checked = False ' the status window no longer always shown: the corner switch opens
        Assert.True(S("ShowBottomRight"))
        SetS("ShowBottomRight", False) ' the saved settings give it back
        S("StartupSettingsInstance").ReloadSettings()
        Assert.True(S("ShowBottomRight"))
    End Sub

    ''' <summary>The main window with the settings saved and the snapshot folder in the data folder.</summary>
    Private Function SnapshotWindow(ParamArray names() As String) As Object
        Dim f As Object = MainWindow()
        Assert.EndsWith("保存設定", FirstBasePath) ' in the data folder (the other 012 test classes may have set it with either separator)
        ' Moves the snapshot root into this test's Data folder, so created, renamed and deleted
        ' snapshots stay per test.
        SetField(f, "BasePath", Path.Combine(Data, "保存設定"))
        ' As during the start: the list's selection changes do not yet read the selected snapshot (after the
        ' start, one whose selection goes back to a name never loaded throws in ShowUsageSummary).
        SetS("AutoSaveEnabled", True)
        ' Given a folder under Work that nothing creates.
        SetField(f, "LegacyBasePath", Path.Combine(Work, "legacy"))
        ' Saved before any snapshot exists, so Data holds the current settings file that
        ' SnapshotOverwritten later compares with.
        S("StartupSettingsInstance").SaveSettings()
        For Each name As String In names
            Directory.CreateDirectory(Path.Combine(Data, "保存設定", name))
            ' Each snapshot's settings file holds only its own name as text, so a test can tell
            ' which snapshot a file came from.
            File.WriteAllText(Path.Combine(Data, "保存設定", name, "起動時刻管理設定.dat"), name)
        Next
        ' Rereads the folders just made, so the selection combo lists them.
        f.RefreshPresetList()
        Return f
    End Function

    <Fact>
    Public Sub SnapshotSavedAsNew()
        Dim f As Object = SnapshotWindow("first")
        Ctl(f, "NameTextBox").Text = "second"
        ' The save-as-new handler is called with the form as sender. Answering presses Yes on its
        ' confirmation.
        Answering(Sub() Invoke(f, "OnSaveAsNewClick", f, EventArgs.Empty), "Yes")
        Assert.True(File.Exists(Path.Combine(Data, "保存設定", "second", "起動時刻管理設定.dat")))
        ' Item texts are compared, so the combo's items may be any type whose ToString gives the
        ' name.
        Assert.Contains("second", CType(Ctl(f, "SelectionComboBox"), ComboBox).Items.Cast(Of Object).Select(Function(o) o.ToString()))
    End Sub

    <Fact>
    Public Sub SnapshotOverwritten()
        Dim f As Object = SnapshotWindow("first", "second")
        CType(Ctl(f, "SelectionComboBox"), ComboBox).SelectedItem = "first"
        Answering(Sub() Invoke(f, "OnOverwriteClick", f, EventArgs.Empty), "Yes")
        ' After Yes, the snapshot that held only "first" must read the same as the current
        ' settings file in Data.
        Assert.Equal(File.ReadAllText(Path.Combine(Data, "起動時刻管理設定.dat")), File.ReadAllText(Path.Combine(Data, "保存設定", "first", "起動時刻管理設定.dat")))
    End Sub

    <Fact>
    Public Sub SnapshotRenamed()
        Dim f As Object = SnapshotWindow("first", "second")
        CType(Ctl(f, "SelectionComboBox"), ComboBox).SelectedItem = "first"
        Ctl(f, "NameTextBox").Text = "third"
        Answering(Sub() Invoke(f, "RenameEntry", f, EventArgs.Empty), "Yes")
        ' The text "first" under the new name shows the folder was moved, not rebuilt from the
        ' current settings.
        Assert.Equal("first", File.ReadAllText(Path.Combine(Data, "保存設定", "third", "起動時刻管理設定.dat")))
        Assert.False(Directory.Exists(Path.Combine(Data, "保存設定", "first")))
    End Sub

    <Fact>
    Public Sub SnapshotDeletedOneThenAll()
        Dim f As Object = SnapshotWindow("first", "second", "third")
        CType(Ctl(f, "SelectionComboBox"), ComboBox).SelectedItem = "first"
        ' With _isClickOnLeft False, only the selected snapshot is removed; with True below, all
        ' of them go.
        SetField(f, "_isClickOnLeft", False)
        Answering(Sub() Invoke(f, "OnDeleteClick", f, EventArgs.Empty), "Yes")
        ' Sorted by name, because GetDirectories gives no set order.
        Assert.Equal({"second", "third"}, Directory.GetDirectories(Path.Combine(Data, "保存設定")).Select(Function(d) Path.GetFileName(d)).OrderBy(Function(n) n).ToArray())
        SetField(f, "_isClickOnLeft", True)
        Answering(Sub() Invoke(f, "OnDeleteClick", f, EventArgs.Empty), "Yes")
        ' All gone, the list starts again with a first snapshot of the current settings.
        Dim left() As String = Directory.GetDirectories(Path.Combine(Data, "保存設定"))
        Assert.Single(left)
        Assert.EndsWith("※初回保存", left(0))
    End Sub
    ''' <summary>The main window whose EXE list holds one program, a recorder that writes its arguments to rec.exe.args; it is selected.</summary>
    Private Function RecorderWindow() As Object
        Dim f As Object = MainWindow()
        Dim exe As String = Path.Combine(Work, "rec.exe")
        ' A shell script named .exe. printf '%s\n' writes each argument on its own line into
        ' rec.exe.args, so the program's arguments can be read back exactly.
        File.WriteAllText(exe, "#!/bin/sh" & vbLf & "printf '%s\n' ""$@"" > """ & exe & ".args""" & vbLf)
        ' Made executable and waited for, so the program can run the script straight away.
        Process.Start("chmod", "+x """ & exe & """").WaitForExit()
        ' The three list files are written in UTF-16 (Encoding.Unicode): a version header, one row
        ' per item, then END. Only the EXE list gets a row: the recorder path followed by /0/_.
        File.WriteAllText(Path.Combine(Data, "保存ExeFile.dat"), "ExeFile :2 _Version" & vbCrLf & exe & "/0/_" & vbCrLf & "END" & vbCrLf, Text.Encoding.Unicode)
        File.WriteAllText(Path.Combine(Data, "保存NormalFile.dat"), "NormalFile :2 _Version" & vbCrLf & "END" & vbCrLf, Text.Encoding.Unicode)
        File.WriteAllText(Path.Combine(Data, "保存SwitchFile.dat"), "SwitchFile :2 _Version" & vbCrLf & "END" & vbCrLf, Text.Encoding.Unicode)
        Dim store As Object = S("ListFileStoreInstance")
        store.LoadExeFiles() : store.LoadNormalFiles() : store.LoadSwitchEntries()
        ' One-element arrays of the element type of the current arrays, so each holds a single
        ' default record whatever its type.
        SetS("SelectedEntries", Array.CreateInstance(CType(S("SelectedEntries"), Array).GetType().GetElementType(), 1))
        SetS("WindowBoundsList", Array.CreateInstance(CType(S("WindowBoundsList"), Array).GetType().GetElementType(), 1)) ' the shown order of the one record
        SetS("ClickCount", 1) : SetS("DragStartX", 0) : SetS("SelectedRow", 0)
        Return f
    End Function

    Private Function RecordedArguments() As String
        Dim args As String = Path.Combine(Work, "rec.exe.args")
        ' The program starts the recorder as another process, so this waits up to 5 s for the
        ' file. The extra 200 ms lets the script finish writing. If the file never appears,
        ' ReadAllText throws and the test fails.
        Dim until As Date = Now.AddSeconds(5)
        Do Until File.Exists(args) OrElse Now > until
            Thread.Sleep(100)
        Loop
        Thread.Sleep(200)
        Return File.ReadAllText(args)
    End Function

    <Fact>
    Public Sub TrayRunsTheExeOnADroppedFile()
        Dim f As Object = RecorderWindow()
        Ctl(f, "ThirdTextBox").Text = "" ' no before option (Main012ScheduleTests leaves one)
        ' The leading space does not reach the recorder: it gets "/after" as an argument of its
        ' own.
        Ctl(f, "FourthTextBox").Text = " /after"
        Ctl(f, "ThirdButton2").Enabled = True
        f.AnimateWindowCircle()
        ' The last TrayForm is taken, so an earlier one still open is not picked.
        Dim tray As Form = Application.OpenForms.Cast(Of Form).Last(Function(o) o.GetType().Name = "TrayForm")
        Dim doc As String = Path.Combine(Work, "doc.txt")
        File.WriteAllText(doc, "x")
        ' A FileDrop of one path is handed to the picture box's OnDragDrop just as a drop would
        ' deliver it.
        Invoke(Ctl(tray, "PreviewPictureBox"), "OnDragDrop", New DragEventArgs(New DataObject(DataFormats.FileDrop, {doc}), 0, 0, 0, DragDropEffects.Copy, DragDropEffects.Copy))
        ' One line per argument: the recorder saw exactly two, the dropped file and then /after.
        Assert.Equal(doc & vbLf & "/after" & vbLf, RecordedArguments())
        tray.Close()
    End Sub
    ''' <summary>Picks a task in the 何かしたいですか combo as the user does.</summary>
    Private Shared Sub PickTask(f As Object, text As String)
        ' PopulateMenu fills the combo first, so the text is among its items. Setting SelectedItem
        ' then runs the selection handler as a user's pick does.
        S("TrayMenuInstance").PopulateMenu()
        CType(Ctl(f, "FourthComboBox"), ComboBox).SelectedItem = text
    End Sub

    <Fact>
    Public Sub TaskSortsRecordsByExe()
        Dim f As Object = RecorderWindow()
        PickTask(f, "時刻項目レコードをEXE順に並べ替えたい")
        Assert.True(CType(Ctl(f, "FifthRadioButton"), RadioButton).Checked)
        Assert.Same(Ctl(f, "FirstTabPage"), CType(Ctl(f, "MainTabControl"), TabControl).SelectedTab)
    End Sub

    <Fact>
    Public Sub TaskTimerLengthNamesTheToolForTheOptionCreator()
        Dim f As Object = RecorderWindow()
        InMainFolder(Sub() Answering(Sub() PickTask(f, "タイマーの長さを設定したい"), "No")) ' where the option creator is, so it asks before opening
        ' Although No is answered, the tool name 簡易タイマー is found written to Option操作.dat under the
        ' DragDrop folder in AppDataFolder.
        Assert.Equal("簡易タイマー", File.ReadAllText(Path.Combine(CStr(S("AppDataFolder")), "Galrero", "DragDrop", "Option操作.dat")))
    End Sub
    <Fact>
    Public Sub FailedRunShowsFailureForm()
        Dim f As Object = RecorderWindow()
        Dim doc As String = Path.Combine(Work, "doc.txt")
        File.WriteAllText(doc, "x")
        ' none.exe does not exist, so the run fails and a FailureForm opens instead of the
        ' recorder.
        f.LaunchItem(Path.Combine(Work, "none.exe"), doc)
        Dim failure As Form = Application.OpenForms.Cast(Of Form).Last(Function(o) o.GetType().Name = "FailureForm")
        ' CRLFs are removed so a path wrapped over lines is still found whole.
        Dim shown As String = CType(Ctl(failure, "MessageLabel"), Label).Text.Replace(vbCrLf, "")
        failure.Close()
        ' The message begins with a right double quotation mark (U+201D) and an ASCII quote, then
        ' the path.
        Assert.StartsWith(ChrW(&H201D) & """" & Path.Combine(Work, "none.exe"), shown)
        Assert.Contains(doc, shown)
    End Sub

    <Fact>
    Public Sub SnapshotNameCheckedAsTyped()
        Dim f As Object = SnapshotWindow("First")
        SetS("AutoSaveEnabled", False) ' as at the end of the start
        Try
            Dim name As TextBox = CType(Ctl(f, "NameTextBox"), TextBox)
            name.Text = "second"
            ' Black for a name that no snapshot has and that holds no barred character.
            Assert.Equal(Color.Black, name.ForeColor)
            ' A name holding U+201D turns red.
            name.Text = "a" & ChrW(&H201D) & "b"
            Assert.Equal(Color.Red, name.ForeColor)
            name.Text = "First" ' the name of a saved snapshot, capitals and all
            ' A name equal to a saved one leaves this button off.
            Assert.False(CType(Ctl(f, "SixthActionButton"), Button).Enabled)
        Finally
            ' Set back in Finally, so a failed assertion does not leave auto-save off for later
            ' tests.
            SetS("AutoSaveEnabled", True)
        End Try
    End Sub
    ''' <summary>Clicks a report button and gives back the text of the report window it opens.</summary>
    Private Shared Function Report(f As Object, button As String) As String
        ' The button's OnClick is raised directly, so no click has to reach the screen.
        Invoke(Ctl(f, button), "OnClick", EventArgs.Empty)
        ' The report opens as an ExplanationForm; the last one is taken, and it is closed before
        ' the text is returned.
        Dim shown As Form = Application.OpenForms.Cast(Of Form).Last(Function(o) o.GetType().Name = "ExplanationForm")
        Dim text As String = CType(Ctl(shown, "DescriptionBox"), TextBox).Text
        shown.Close()
        Return text
    End Function

    <Fact>
    Public Sub ReportsListTheExesFilesAndRecords()
        Dim f As Object = RecorderWindow()
        Dim exe As String = Path.Combine(Work, "rec.exe")
        Assert.Contains(exe, Report(f, "ExeReportButton"))
        Assert.Contains("1 : ×使用不能　起動後", Report(f, "ReportButton")) ' the one blank record
        ' For these two reports, only that they open and give text is checked.
        Assert.NotNull(Report(f, "FileReportButton"))
        Assert.NotNull(Report(f, "LabelReportButton"))
    End Sub

    <Fact>
    Public Sub HibernateHidesTheWindowsAndCallsTheSystem()
        Dim f As Object = RecorderWindow()
        ' Shown first, so the hiding can be seen in Visible.
        CType(f, Form).Show()
        ' The Windows call (Powrprof.dll SetSuspendState) stays as written; it is not to be had here.
        Dim thrown As Exception = Nothing
        ' Record.Exception catches what the pick throws after Yes is answered. The test checks
        ' that the window was hidden and that the exception came from the Powrprof call.
        Answering(Sub() thrown = Record.Exception(Sub() PickTask(f, "スタートメニューを開かずに即休止したい")), "Yes")
        Assert.False(CType(f, Form).Visible)
        Assert.Contains("Powrprof", thrown.ToString())
    End Sub

    <Fact>
    Public Sub TopmostAndTooltipSwitches()
        Dim f As Object = RecorderWindow()
        CType(Ctl(f, "ShowDetailsCheckBox"), CheckBox).Checked = True
        Assert.True(CType(f, Form).TopMost)
        Assert.True(S("IsTopmost"))
        CType(Ctl(f, "ShowDetailsCheckBox"), CheckBox).Checked = False
        ' Ticked and then unticked, so the second change runs the handler that turns the tooltip
        ' off whatever its earlier state.
        CType(Ctl(f, "ThirdCheckBox"), CheckBox).Checked = True
        CType(Ctl(f, "ThirdCheckBox"), CheckBox).Checked = False
        Assert.False(CType(Ctl(f, "ToolTip"), ToolTip).Active)
        Assert.False(S("ShowBalloon"))
        CType(Ctl(f, "ThirdCheckBox"), CheckBox).Checked = True
        Assert.True(CType(Ctl(f, "ToolTip"), ToolTip).Active)
    End Sub
    <Fact>
    Public Sub ChoiceBoxGivesTheButtonOrCancelAtItsTimeout()
        ' Called statically through reflection with the two texts, a timeout in seconds and three
        ' button captions. The boxed result is cast to MsgBoxResult.
        Dim helper As Type = Main.GetType("App.MessageBoxHelper")
        Dim ask = Function(seconds As Integer) CType(helper.GetMethod("ShowMessageBox").Invoke(Nothing, {"質問", "題", seconds, "上書", "新規", "取消"}), MsgBoxResult)
        ' Armed before the first call. The box's No button is clicked from the timer while
        ' ShowMessageBox waits, giving MsgBoxResult.No.
        WhenShown("ChoiceMessageBox", Sub(box) CType(Ctl(box, "ButtonNo"), Button).PerformClick())
        Assert.Equal(MsgBoxResult.No, ask(30))
        Dim started As Date = Now
        ' With 1 second and nobody clicking, the box gives Cancel by itself, and the elapsed time
        ' must fall between 1.5 and 5 seconds.
        Assert.Equal(MsgBoxResult.Cancel, ask(1))
        Assert.InRange((Now - started).TotalSeconds, 1.5, 5)
    End Sub
    <Fact>
    Public Sub TourStepsThroughAndEnds()
        Dim f As Object = RecorderWindow()
        ' From step 1, one click moves to step 2 and its text. From step 21, one click ends the
        ' tour: the step goes back to 0 and CheckBox is unticked.
        SetS("RepeatLimit", 1)
        CType(Ctl(f, "CheckBox"), CheckBox).Checked = True
        Dim nextStep As Button = CType(Ctl(f, "Button22"), Button)
        Invoke(nextStep, "OnClick", EventArgs.Empty)
        Assert.Equal(2, S("RepeatLimit"))
        Assert.StartsWith("実行ボタンで選択した項目を実行できます", CType(Ctl(f, "Label1"), Label).Text)
        SetS("RepeatLimit", 21)
        Invoke(nextStep, "OnClick", EventArgs.Empty)
        Assert.Equal(0, S("RepeatLimit"))
        Assert.False(CType(Ctl(f, "CheckBox"), CheckBox).Checked)
        Assert.StartsWith("一通りのナビ説明は終わりです", CType(Ctl(f, "Label1"), Label).Text)
    End Sub
    <Fact>
    Public Sub EditedSettingsHeaderIsBackedUpFirst()
        MainWindow()
        Dim settings As Object = S("StartupSettingsInstance")
        ' dataFolder is pointed at Data, so CheckSettingsFile reads this test's file and keeps its
        ' backup under Data\保存設定.
        SetField(settings, "dataFolder", Data)
        settings.SaveSettings()
        Dim file_ As String = Path.Combine(Data, "起動時刻管理設定.dat")
        Dim lines As New List(Of String)(File.ReadAllLines(file_, Text.Encoding.Default))
        lines.Insert(1, lines(0).Replace("0.9996", "0.9997")) ' a starred line like the header, of a later version
        File.WriteAllLines(file_, lines, Text.Encoding.Default)
        settings.CheckSettingsFile()
        ' The backup folder is named from today's date as yyyy_MM_dd, followed by ※前Ver退避.
        Dim kept As String = Path.Combine(Data, "保存設定", Now.ToString("yyyy_MM_dd") & "※前Ver退避", "起動時刻管理設定.dat")
        Assert.Contains("0.9997", File.ReadAllText(kept, Text.Encoding.Default))
    End Sub
    <Fact>
    Public Sub ClockDialogSetsTheStartTime()
        Dim f As Object = RecorderWindow()
        SetS("OpenCount", 2) ' the editor's mode 毎日 (other 012 test classes leave 起動後, which holds the time under 3 h)
        ' Unticked first, so ticking it below is a change that opens the clock dialog.
        CType(Ctl(f, "ConfirmCheckBox"), CheckBox).Checked = False
        WhenShown("ClockForm", Sub(clock)
                                   CType(Ctl(clock, "SetPlusFiveItem"), ToolStripMenuItem).PerformClick() ' 現在時刻＋５分後
                                   CType(Ctl(clock, "CloseItem"), ToolStripMenuItem).PerformClick()
                               End Sub)
        ' Taken just before the dialog adds its five minutes. The check allows one minute either
        ' way in case the minute turns in between.
        Dim expected As Date = Now.AddMinutes(5)
        CType(Ctl(f, "ConfirmCheckBox"), CheckBox).Checked = True
        ' Hours times 60 plus minutes: for example, 7 and 5 give 425.
        Dim minutes As Integer = CInt(CType(Ctl(f, "NumericUpDown2"), NumericUpDown).Value) * 60 + CInt(CType(Ctl(f, "NumericUpDown1"), NumericUpDown).Value)
        Assert.InRange(minutes, expected.Hour * 60 + expected.Minute - 1, expected.Hour * 60 + expected.Minute + 1)
    End Sub
    <Fact>
    Public Sub PictureOfTheFileListShownInTheViewer()
        Dim f As Object = RecorderWindow()
        Dim picture As String = Path.Combine(Work, "pic.png")
        ' A 30×20 PNG, so the viewer's size label can be checked for "( 30 , 20 )".
        Using b As New Bitmap(30, 20)
            b.Save(picture, System.Drawing.Imaging.ImageFormat.Png)
        End Using
        ' The file list now holds the picture's path, and it is reloaded before OpenItem runs.
        File.WriteAllText(Path.Combine(Data, "保存NormalFile.dat"), "NormalFile :2 _Version" & vbCrLf & picture & vbCrLf & "END" & vbCrLf, Text.Encoding.Unicode)
        S("ListFileStoreInstance").LoadNormalFiles()
        SetS("DragStartX", 1)
        Invoke(f, "OpenItem", "")
        Dim viewer As Form = Application.OpenForms.Cast(Of Form).Last(Function(o) o.GetType().Name = "GifViewerForm")
        Dim label As String = CType(Ctl(viewer, "SizeLabel"), Label).Text
        viewer.Close()
        Assert.Contains("( 30 , 20 )", label)
    End Sub
    <Fact>
    Public Sub SuspendHidesTheWindowAndStopsTheTimersThenResumeShowsIt()
        Dim f As Object = RecorderWindow()
        CType(f, Form).Show()
        ' Lets the show finish before the menu item runs.
        Application.DoEvents()
        CType(Ctl(f, "ShutdownMenuItem"), ToolStripMenuItem).PerformClick() ' 機能停止
        Assert.False(CType(f, Form).Visible)
        Assert.False(CType(Ctl(f, "ClockTimer"), Windows.Forms.Timer).Enabled)
        Assert.True(S("MinimizeOnStart"))
        CType(Ctl(f, "ResumeMenuItem"), ToolStripMenuItem).PerformClick()
        Application.DoEvents()
        Assert.True(CType(f, Form).Visible)
        Assert.True(CType(Ctl(f, "ClockTimer"), Windows.Forms.Timer).Enabled)
        ' Resuming undoes all three: visible again, the clock timer running and MinimizeOnStart
        ' cleared.
        Assert.False(S("MinimizeOnStart"))
    End Sub
    <Fact>
    Public Sub NonRunWarningTurnsRunningBackOn()
        Dim f As Object = RecorderWindow()
        Dim noRun As CheckBox = CType(Ctl(f, "FirstCheckBox"), CheckBox) ' 実行しない
        noRun.Checked = True
        Assert.True(S("IsWarningShown"))
        WhenShown("NonRunWarningForm", Sub(warning) CType(Ctl(warning, "RunButton"), Button).PerformClick()) ' "実行する"に変更
        CType(Activator.CreateInstance(Main.GetType("App.NonRunWarningForm")), Form).ShowDialog() ' as the start opens it
        Assert.False(noRun.Checked)
        Assert.False(S("IsWarningShown"))
    End Sub
    <Fact>
    Public Sub StartupWaitWindowClosesWhenLoadingEnds()
        RecorderWindow()
        ' Built by reflection from its type in the program's assembly.
        Dim wait As Form = CType(Activator.CreateInstance(Main.GetType("App.StartupWaitForm")), Form)
        wait.Show()
        wait.GetType().GetMethod("SetStatusText").Invoke(wait, {"3/10"})
        Assert.Equal("起動時刻管理　3/10", wait.Text)
        Assert.True(S("IsWaiting"))
        SetS("IsWaiting", False) ' the start has read everything
        Dim until As Date = Now.AddSeconds(5)
        ' The window closes itself once IsWaiting is False. Messages are pumped in 50 ms steps for
        ' up to 5 seconds so that can happen.
        Do While wait.Visible AndAlso Now < until
            Application.DoEvents()
            Thread.Sleep(50)
        Loop
        Assert.False(wait.Visible)
    End Sub
    ''' <summary>The main window shown, with the screen's sizes and tool names that the start keeps in AppState.</summary>
    Private Function ShownWindow() As Form
        Dim f As Form = CType(RecorderWindow(), Form)
        Dim screen As Rectangle = Windows.Forms.Screen.PrimaryScreen.Bounds, area As Rectangle = Windows.Forms.Screen.PrimaryScreen.WorkingArea
        ' The screen and work-area sizes, from the primary screen.
        SetS("ScreenWidth", screen.Width) : SetS("ScreenHeight", screen.Height) : SetS("WorkAreaWidth", area.Width) : SetS("WorkAreaHeight", area.Height)
        SetS("ShortcutFileName", "wmplayer") : SetS("HelpFileName", "iexplore") ' the names of its Windows tools
        S("HiddenFormInstance").ResizeForm() ' the measuring form at its design size
        f.Show()
        Application.DoEvents()
        Return f
    End Function
    <Fact>
    Public Sub SmallSizePresetScalesTheWindowDown()
        Dim f As Form = ShownWindow()
        Dim before As Integer = f.Width
        CType(Ctl(f, "CheckBox2"), CheckBox).Checked = True ' 小
        Application.DoEvents()
        ' ScaleFactor is read late-bound through CObj, because Form has no such member.
        Assert.InRange(CSng(CObj(f).ScaleFactor), 0.5F, 0.99F)
        Assert.True(f.Width < before)
        ' The header's design width of 79 times the factor, rounded by CInt: a factor of 0.8 gives
        ' 63.2, so 63.
        Assert.Equal(CInt(79 * CSng(CObj(f).ScaleFactor)), CType(Ctl(f, "HeaderLabel"), Label).Width) ' the layout follows
        Assert.False(CType(Ctl(f, "CheckBox2"), CheckBox).Checked) ' a momentary button
    End Sub
    <Fact>
    Public Sub CornerPopupOfTheMinimizedWindowReopensIt()
        Dim f As Form = ShownWindow()
        Using wm As New WindowManager()
            SetS("ConfirmDelete", True) ' the top-left corner switched on
            f.WindowState = FormWindowState.Minimized
            Assert.True(WindowManager.WaitFor(Function() f.WindowState = FormWindowState.Minimized))
            Dim popup As Form = CType(S("OpenPopupInstance"), Form)
            ' Puts the popup's last hover 10 seconds in the past.
            popup.GetType().GetField("LastHoverAt").SetValue(popup, Now.AddSeconds(-10))
            ' The pointer goes to 2,2, the screen's top-left corner.
            XDo("mousemove 2 2")
            SetS("AutoSaveEnabled", False) : SetField(f, "IsExiting", True) ' as the start leaves them
            Try
                For tick As Integer = 1 To 2 ' the main timer's ticks; its first second only starts its clock
                    ' Just over a second between the calls, so each tick falls in a new second.
                    Thread.Sleep(1100)
                    Invoke(f, "OnTimerTick", Nothing, EventArgs.Empty)
                Next
            Finally
                SetS("AutoSaveEnabled", True)
            End Try
            Assert.True(popup.Visible)
            ' Clicking the popup's label restores the window and hides the popup.
            Invoke(popup, "Label1_Click", popup, EventArgs.Empty)
            Assert.True(WindowManager.WaitFor(Function() f.WindowState = FormWindowState.Normal AndAlso f.Visible))
            Assert.False(popup.Visible)
        End Using
    End Sub
    <Fact>
    Public Sub TrayIconDoubleClickRestoresTheMinimizedWindow()
        Dim f As Form = ShownWindow()
        Using wm As New WindowManager()
            f.WindowState = FormWindowState.Minimized
            Assert.True(WindowManager.WaitFor(Function() f.WindowState = FormWindowState.Minimized))
            ' _skipContextMenu cleared before the handler is called.
            SetField(f, "_skipContextMenu", False)
            ' The overload is picked by its parameter types, and a MouseEventArgs of two left
            ' clicks stands in for the tray icon's double click.
            f.GetType().GetMethod("ShowContextMenu", BindingFlags.Instance Or BindingFlags.NonPublic, Nothing, {GetType(Object), GetType(MouseEventArgs)}, Nothing).
                Invoke(f, {Ctl(f, "TrayIcon"), New MouseEventArgs(MouseButtons.Left, 2, 0, 0, 0)}) ' TrayIcon.MouseDoubleClick
            Assert.True(WindowManager.WaitFor(Function() f.WindowState = FormWindowState.Normal))
        End Using
    End Sub
    <Fact>
    Public Sub CpuGadgetShownAtTheChosenOpacityAndHidden()
        Dim f As Form = ShownWindow()
        Dim gadget As Form = CType(S("CpuGadgetInstance"), Form)
        Dim shown As CheckBox = CType(Ctl(f, "NinthCheckBox"), CheckBox)
        ' Unticked and then ticked, so the tick is a real change that shows the gadget.
        shown.Checked = False
        shown.Checked = True
        Assert.True(gadget.Visible)
        Dim bar As HScrollBar = CType(Ctl(f, "HorizontalScrollBar"), HScrollBar)
        ' 128 of 255 is about 0.502. It shows as 50% and becomes the opacity, which is compared to
        ' 2 decimal places.
        bar.Maximum = 255 : bar.Value = 128
        Invoke(f, "OnOpacityScroll", bar, New ScrollEventArgs(ScrollEventType.ThumbTrack, 128))
        Assert.Equal("透明度 50%", CType(Ctl(f, "EighthLabel"), Label).Text)
        Assert.Equal(128 / 255, gadget.Opacity, 2)
        shown.Checked = False
        Assert.False(gadget.Visible)
    End Sub
    <Fact>
    Public Sub TaskSilencesTheSoundsNoticesAndTooltips()
        Dim f As Object = RecorderWindow()
        ' All three are ticked first, so the task turning them off can be seen.
        For Each box As String In {"EnableOptionCheckBox", "FourthCheckBox2", "ThirdCheckBox"}
            CType(Ctl(f, box), CheckBox).Checked = True
        Next
        PickTask(f, "何かする度に鳴る確認音と直前通知とツールチップを消したい")
        For Each box As String In {"EnableOptionCheckBox", "FourthCheckBox2", "ThirdCheckBox"}
            Assert.False(CType(Ctl(f, box), CheckBox).Checked, box)
        Next
        Assert.False(S("UseSystemTray"))
        Assert.False(S("ShowBalloon"))
    End Sub
    <Fact>
    Public Sub TaskClockTrayRunsTheViewerWithItsClockOnADroppedFile()
        Dim f As Object = RecorderWindow()
        ' The Pictures folder under HOME is created, so the task has a folder to open.
        Dim pictures As String = Path.Combine(Environment.GetEnvironmentVariable("HOME"), "Pictures")
        Directory.CreateDirectory(pictures)
        ' The empty Pictures folder is shown through the system's opener: a recording xdg-open.
        Dim savedPath As String = Environment.GetEnvironmentVariable("PATH")
        File.WriteAllText(Path.Combine(Work, "xdg-open"), "#!/bin/sh" & vbLf & "printf '%s\n' ""$@"" > """ & Work & "/opened""" & vbLf)
        Process.Start("chmod", "+x """ & Path.Combine(Work, "xdg-open") & """").WaitForExit()
        Environment.SetEnvironmentVariable("PATH", Work & ":" & savedPath)
        Dim viewer As Object = S("SemiTransparentViewerExeName")
        SetS("SemiTransparentViewerExeName", Path.Combine(Work, "rec.exe")) ' the viewer: the recorder
        SetS("ClickCount", 0)
        Ctl(f, "ThirdButton2").Enabled = True
        ' PATH and the viewer name are set back in Finally, even if the pick throws.
        Try
            PickTask(f, "トレイにファイルドラッグドロップで時計を表示したい")
        Finally
            Environment.SetEnvironmentVariable("PATH", savedPath)
            SetS("SemiTransparentViewerExeName", viewer)
        End Try
        ' ClickCount went from 0 to 1 through the task.
        Assert.Equal(1, S("ClickCount"))
        Assert.False(CType(f, Form).Visible)
        Dim tray As Form = Application.OpenForms.Cast(Of Form).Last(Function(o) o.GetType().Name = "TrayForm")
        Dim picture As String = Path.Combine(Work, "a.png")
        File.WriteAllText(picture, "x")
        Invoke(Ctl(tray, "PreviewPictureBox"), "OnDragDrop", New DragEventArgs(New DataObject(DataFormats.FileDrop, {picture}), 0, 0, 0, DragDropEffects.Copy, DragDropEffects.Copy))
        Assert.StartsWith(picture & "/表示時間=15/", RecordedArguments()) ' /専V/15秒時計 as the viewer's clock settings
        tray.Close()
    End Sub
    <Fact>
    Public Sub TaskBringsTheWindowBackToItsStandardSize()
        Dim f As Form = ShownWindow()
        CType(Ctl(f, "CheckBox2"), CheckBox).Checked = True ' 小
        Application.DoEvents()
        Assert.True(CSng(CObj(f).ScaleFactor) < 0.99F)
        PickTask(f, "すぐ画面の大きさを標準サイズに戻したい")
        Assert.Equal(1.0F, CSng(CObj(f).ScaleFactor))
        ' At factor 1.0, the header is again its design width of 79.
        Assert.Equal(79, CType(Ctl(f, "HeaderLabel"), Label).Width)
    End Sub
    <Fact>
    Public Sub DuplicateManagerKeepsTheTickedCopyAndDropsTheOther()
        ' Another test class is made so that its private helpers can be called by name. It is
        ' disposed in Finally.
        Dim lists As New Main012ListTests()
        Try
            Dim f As Object = Invoke(lists, "MainWindow")
            Invoke(lists, "StartedTaskbarForm")
            ' Two copies of dup.exe, in folders x and y.
            Dim copies() As String = {CStr(Invoke(lists, "RealExe", "x/dup.exe")), CStr(Invoke(lists, "RealExe", "y/dup.exe"))}
            For Each copy As String In copies
                ' Each copy must be accepted into the list.
                Assert.True(f.RegisterExecutable(copy))
            Next
            WhenShown("DuplicateManagerForm", Sub(manager)
                                                  ' The click point 12,16 is multiplied by f.SxR: at
                                                  ' 1.5, it is 18,24.
                                                  Dim scale As Single = CSng(f.SxR)
                                                  ' The first row's box unticked (keep the other copy), then 削除決定, then closed.
                                                  Invoke(manager, "PictureBoxダブり情報_MouseDown", manager, New MouseEventArgs(MouseButtons.Left, 1, CInt(12 * scale), CInt(16 * scale), 0))
                                                  CType(Ctl(manager, "ConfirmButton"), Button).PerformClick()
                                                  manager.Close()
                                              End Sub)
            SetS("AutoSaveEnabled", False) ' as after the start: the manager's list follows its choice
            Answering(Sub() Invoke(f, "OnScanDuplicatesClick", f, EventArgs.Empty), "Yes")
            ' The titles of the menu items. Exactly one of the two copies must remain among them.
            Dim titles() As String = CType(S("MenuItems"), Array).Cast(Of Object)().Select(Function(item) CStr(item.Title)).ToArray()
            Assert.Equal(1, copies.Count(Function(c) titles.Contains(c)))
            Assert.True(copies.All(Function(c) File.Exists(c))) ' the list only: no file deleted
        Finally
            SetS("AutoSaveEnabled", True)
            lists.Dispose()
        End Try
    End Sub
    <Fact>
    Public Sub PanelZoomEnlargesTheChosenListAndAllEqualRestoresIt()
        Dim f As Form = ShownWindow()
        Dim zoom As ComboBox = CType(Ctl(f, "SecondComboBox"), ComboBox)
        Dim exes As Control = CType(Ctl(f, "EntryListPicture"), Control)
        Dim scale As Single = CSng(CObj(f).ScaleFactor)
        zoom.SelectedItem = "拡大EXE"
        ' 拡大EXE grows the EXE list to 2.4 times its scaled design size of 264×120 and disables
        ' ListPanel. At factor 1 that is CInt(633.6) by 288, so 634×288.
        Assert.Equal(New Size(CInt(264 * scale * 2.4), CInt(120 * scale * 2.4)), exes.Size)
        Assert.False(CType(Ctl(f, "ListPanel"), Control).Enabled)
        zoom.SelectedItem = "全部均等"
        ' 全部均等 gives back the scaled design size and enables ListPanel again.
        Assert.Equal(New Size(CInt(264 * scale), CInt(120 * scale)), exes.Size)
        Assert.True(CType(Ctl(f, "ListPanel"), Control).Enabled)
    End Sub
    <Fact>
    Public Sub TaskLoadsTheSelectedRecordsTimeIntoTheEditor()
        Dim f As Object = RecorderWindow()
        Dim records As Array = CType(S("SelectedEntries"), Array)
        ' The records are value types: GetValue returns a boxed copy, and the fields are set on
        ' that box by reflection.
        Dim record As ValueType = CType(records.GetValue(0), ValueType)
        For Each field As Object() In {New Object() {"Width", 1}, New Object() {"AlphaLevel", CByte(2)}, New Object() {"UsageCount", 7}, New Object() {"Rank", 5}, New Object() {"SortIndex", 0}}
            ' Convert.ChangeType turns each value into the field's own type before it is set.
            record.GetType().GetField(CStr(field(0))).SetValue(record, Convert.ChangeType(field(1), record.GetType().GetField(CStr(field(0))).FieldType))
        Next
        ' Without this SetValue, the array would keep the unchanged record.
        records.SetValue(record, 0) ' 毎日 07:05:00 with the recorder
        SetS("ClickCount", 0)
        PickTask(f, "時刻項目レコードの起動時間を変更したい")
        Assert.Equal(1, S("ClickCount"))
        Assert.Same(Ctl(f, "TabPage1"), CType(Ctl(f, "MainTabControl"), TabControl).SelectedTab)
        ' The editor shows 7 hours and 5 minutes.
        Assert.Equal({7, 5}, {CInt(CType(Ctl(f, "NumericUpDown2"), NumericUpDown).Value), CInt(CType(Ctl(f, "NumericUpDown1"), NumericUpDown).Value)})
    End Sub
End Class

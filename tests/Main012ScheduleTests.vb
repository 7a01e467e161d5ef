Imports System.Reflection

''' <summary>
''' 起動時刻管理02.exe (012): time records, the scheduler and running things. The program's own
''' classes are reached in the built exe (its App namespace is shared with other parts).
''' </summary>
Public Class Main012ScheduleTests
    Private Shared ReadOnly Program As Assembly = MainProgram()
    Private Shared ReadOnly State As Type = Program.GetType("App.AppState")
    Private Const Any As BindingFlags = BindingFlags.Static Or BindingFlags.Public Or BindingFlags.NonPublic

    Private Shared Function GetState(name As String) As Object
        Return State.GetField(name, Any).GetValue(Nothing)
    End Function

    Private Shared Sub SetState(name As String, value As Object)
        State.GetField(name, Any).SetValue(Nothing, value)
    End Sub

    ''' <summary>A new array of the given AppState list's element type.</summary>
    Private Shared Function NewList(name As String, length As Integer) As Array
        Dim kind As Type = State.GetField(name, Any).FieldType.GetElementType()
        Dim list As Array = Array.CreateInstance(kind, length)
        ' Texts read from the list files are never Nothing, nor the images that the program makes for each item (the lists paint them).
        For i As Integer = 0 To length - 1
            For Each text As FieldInfo In kind.GetFields()
                If text.FieldType Is GetType(String) Then SetItem(list, i, text.Name, "")
                If text.FieldType Is GetType(Bitmap) Then SetItem(list, i, text.Name, New Bitmap(1, 1))
            Next
        Next
        SetState(name, list)
        Return list
    End Function

    ''' <summary>Sets the fields of element i of an array of structures.</summary>
    Private Shared Sub SetItem(list As Array, i As Integer, ParamArray pairs() As Object)
        ' A ValueType variable keeps the one boxed copy (an Object variable would copy it anew).
        Dim item As ValueType = DirectCast(list.GetValue(i), ValueType)
        For p As Integer = 0 To pairs.Length - 1 Step 2
            item.GetType().GetField(CStr(pairs(p))).SetValue(item, pairs(p + 1))
        Next
        list.SetValue(item, i)
    End Sub

    Private Shared Function ItemField(name As String, i As Integer, field As String) As Object
        Dim item As Object = DirectCast(GetState(name), Array).GetValue(i)
        Return item.GetType().GetField(field).GetValue(item)
    End Function

    ''' <summary>
    ''' The main window as the program's start leaves it: lists loaded, the start time taken and
    ''' the schedule switched on (RunStartup, MainForm2.Startup.vb).
    ''' </summary>
    Private Shared Function Started() As Form
        Dim form As Form = DirectCast(GetState("MainFormInstance"), Form)
        ' The data folder of this HOME, which the start creates.
        SetState("StartTimeLogFolder", Path.Combine(AppData(), "Galrero", "起動時刻管理2"))
        Directory.CreateDirectory(CStr(GetState("StartTimeLogFolder")))
        SetField(GetState("StartupSettingsInstance"), "SettingsFileName", Path.Combine(CStr(GetState("StartTimeLogFolder")), "起動時刻管理設定.dat"))
        SetState("AutoSaveEnabled", False)
        SetState("IsEnabled", False)
        SetState("StartTime", Now)
        SetState("IsWarningSent", False)
        SetField(form, "_baseDate", Now.AddYears(-10))   ' as the start sets it: no idle record run yet
        SetField(form, "IsExiting", True)
        SetField(form, "Launched", True)
        Invoke(form, "CreateScaledFont")
        SetField(form, "_dpiScale", 1.0F)
        ' The Windows programs that the start looks up (MainForm2.Startup.vb:50).
        SetState("TimerCommandLine", "C:\Windows\system32\taskmgr.exe")
        SetState("ViewerCommandLine", "C:\Windows\explorer.exe")
        SetState("ShortcutFileName", "C:\Program Files\Windows Media Player\wmplayer.exe")
        SetState("HelpFileName", "")
        Return form
    End Function

    Private Shared Function Ctl(form As Form, name As String) As Control
        Return DirectCast(GetField(form, "_" & name), Control)
    End Function

    ''' <summary>Every 300 ms while it lives, offers each open form to the reply until one takes it.</summary>
    Private Shared Function Answer(reply As Func(Of Form, Boolean)) As Timer
        Dim timer As New Timer With {.Interval = 300}
        AddHandler timer.Tick, Sub()
                                   For Each open As Form In Application.OpenForms
                                       If reply(open) Then Exit For
                                   Next
                               End Sub
        timer.Start()
        Return timer
    End Function

    ''' <summary>Answers the next form of a kind with its buttons or menu items in turn, as a user would.</summary>
    Private Shared Function AnswerForm(kind As String, ParamArray clicks() As String) As Timer
        Dim done As Boolean = False
        Return Answer(Function(open)
                          If done OrElse open.GetType().Name <> kind Then Return False
                          done = True
                          For Each name As String In clicks
                              Dim item As Object = GetField(open, "_" & name)
                              If TypeOf item Is Button Then DirectCast(item, Button).PerformClick() Else DirectCast(item, ToolStripItem).PerformClick()
                          Next
                          Return True
                      End Function)
    End Function

    ''' <summary>
    ''' The EXE list and the file list with their blank first rows and one EXE and one file, the
    ''' option list with its blank row, and no records yet.
    ''' </summary>
    Private Shared Sub Lists(exe As String, file As String)
        Dim exes As Array = NewList("MenuItems", 2)
        SetItem(exes, 0, "NormalBitmap", New Bitmap(32, 32))
        SetItem(exes, 1, "Title", exe, "Path", Path.GetFileNameWithoutExtension(exe), "Caption", ".exe", "NormalBitmap", New Bitmap(32, 32))
        Dim files As Array = NewList("AlternateMenuItems", 2)
        SetItem(files, 0, "NormalBitmap", New Bitmap(32, 32))
        SetItem(files, 1, "Title", file, "Path", Path.GetFileName(file), "Caption", file, "NormalBitmap", New Bitmap(32, 32))
        NewList("ScheduleRules", 1)
        NewList("SelectedEntries", 1)
        ' As the program's own list changes leave it: the file list fits its names anew when painted.
        SetField(GetState("MainFormInstance"), "_isInitialized", True)
        For Each selection As String In {"ClickCount", "DragStartX", "ReadyCount", "ReadCount", "SelectedRow"}
            SetState(selection, 0)
        Next
    End Sub

    ''' <summary>
    ''' The programs of this HOME that run an exe, by process: when first seen, and their arguments.
    ''' </summary>
    Private Shared Sub SeeProcesses(exeName As String, home As String, seen As Dictionary(Of String, String))
        For Each dir As String In Directory.GetDirectories("/proc")
            Try
                Dim args() As String = File.ReadAllText(Path.Combine(dir, "cmdline")).TrimEnd(ChrW(0)).Split(ChrW(0))
                If Path.GetFileName(args(0)).StartsWith("mono") AndAlso args(1).EndsWith(exeName) AndAlso Not seen.ContainsKey(dir) AndAlso
                   File.ReadAllText(Path.Combine(dir, "environ")).Split(ChrW(0)).Contains("HOME=" & home) Then
                    seen(dir) = Now.ToString("o") & "|" & String.Join("|", args, 2, args.Length - 2)
                End If
            Catch ex As Exception
            End Try
        Next
    End Sub

    ''' <summary>Record i of the list (as loaded from 保存RecordFile.dat): a kind, a time, ticked.</summary>
    Private Shared Sub Record(i As Integer, kind As Integer, at As Date, ParamArray more() As Object)
        Dim records As Array = DirectCast(GetState("SelectedEntries"), Array)
        SetItem(records, i, "AlphaLevel", CByte(kind), "UsageCount", at.Hour, "Rank", at.Minute, "SortIndex", at.Second, "IsDefault", True)
        SetItem(records, i, more)
    End Sub

    ''' <summary>Runs the schedule tick as ClockTimer does for some seconds; the runs of an exe seen.</summary>
    Private Shared Function Ticks(form As Form, seconds As Integer, exeName As String, home As String) As Dictionary(Of String, String)
        Dim runs As New Dictionary(Of String, String)
        Dim until As Date = Now.AddSeconds(seconds)
        ' Short-lived programs are looked for on a thread of their own, every 20 ms.
        Dim watcher As New Threading.Thread(Sub()
                                                Do While Now < until
                                                    SyncLock runs
                                                        SeeProcesses(exeName, home, runs)
                                                    End SyncLock
                                                    Threading.Thread.Sleep(20)
                                                Loop
                                            End Sub)
        watcher.Start()
        Do While Now < until
            Invoke(form, "OnScheduleTick", form, EventArgs.Empty)
            Application.DoEvents()
            Threading.Thread.Sleep(100)
        Loop
        watcher.Join()
        Return runs
    End Function

    ''' <summary>Answers the program's next message boxes (MsgBox) in turn, as a user would.</summary>
    Private Shared Function AnswerBoxes(ParamArray results() As DialogResult) As Timer
        Dim queue As New Queue(Of DialogResult)(results)
        Return Answer(Function(open)
                          If open.GetType().Name <> "MessageBoxForm" OrElse queue.Count = 0 Then Return False
                          open.DialogResult = queue.Dequeue()
                          Return True
                      End Function)
    End Function

    Private Shared ReadOnly Helper As String = Path.Combine(HelperFolder, "休止.exe")

    ''' <summary>
    ''' A new HOME and the main window as started, the helper exe and a file (a bare name is taken
    ''' in the HOME) in the lists, and the given number of blank records.
    ''' </summary>
    Private Shared Function WithRecords(count As Integer, Optional file As String = "") As Form
        Dim home As String = NewHome()
        Dim form As Form = Started()
        Lists(Helper, If(file = "" OrElse Path.IsPathRooted(file), file, Path.Combine(home, file)))
        NewList("SelectedEntries", count)
        Return form
    End Function

    ''' <summary>
    ''' A whole minute one or two minutes ahead, so that seconds before it are still to come, and today: a 毎日 record's
    ''' time past midnight may be taken as today's, gone (seen in a full run at 23:08 with the next hour).
    ''' </summary>
    Private Shared Function SoonToday() As Date
        Dim soon As Date = Now.AddMinutes(2)
        If soon.Date > Now.Date Then Threading.Thread.Sleep(soon.Date - Now) : soon = Now.AddMinutes(2)
        Return soon.Date.AddHours(soon.Hour).AddMinutes(soon.Minute)
    End Function

    ''' <summary>Record i that starts the helper exe (the EXE list's row 1).</summary>
    Private Shared Sub HelperRecord(i As Integer, kind As Integer, at As Date, ParamArray more() As Object)
        Record(i, kind, at, "Width", 1, "Arguments", Helper)
        SetItem(DirectCast(GetState("SelectedEntries"), Array), i, more)
    End Sub

    Private Shared Function RecordCount() As Integer
        Return DirectCast(GetState("SelectedEntries"), Array).Length
    End Function

    ''' <summary>Does something while the program's message boxes are answered in turn.</summary>
    Private Shared Sub Answering(action As Action, ParamArray results() As DialogResult)
        Using boxes As Timer = AnswerBoxes(results)
            action()
        End Using
    End Sub

    ''' <summary>Clicks an item of the record list's menu (RecContextMenu), as the user does.</summary>
    Private Shared Sub ClickItem(form As Form, item As String)
        DirectCast(GetField(form, "_" & item), ToolStripItem).PerformClick()
    End Sub

    ''' <summary>The failure window (FailureForm) is open with the EXE; it is closed.</summary>
    Private Shared Sub FailureWindowShows(exeName As String)
        Dim failure As Form = Application.OpenForms.Cast(Of Form)().Single(Function(f) f.GetType().Name = "FailureForm")
        Assert.Contains(exeName, CStr(GetField(failure, "exeText")))
        failure.Close()
    End Sub

    ''' <summary>Raises a control's event as Windows Forms does, through its protected On... method.</summary>
    Private Shared Sub Raise(control As Object, name As String, e As EventArgs)
        control.GetType().GetMethod(name, BindingFlags.Instance Or BindingFlags.NonPublic, Nothing, {e.GetType()}, Nothing).Invoke(control, {e})
    End Sub

    ''' <summary>
    ''' A press and release of the left button on the record list at x in the list's row 1, with
    ''' the columns as RecalculateMetrics lays them out at scale 1 (✔ from 30 to 50, the time after).
    ''' </summary>
    Private Shared Sub ClickRecordList(form As Form, x As Integer, Optional button As MouseButtons = MouseButtons.Left)
        Invoke(form, "RecalculateMetrics")
        ' As the start loads the option list: its blank before and after options.
        If DirectCast(GetState("ScheduleRules"), Array).Length < 2 Then NewList("ScheduleRules", 2)
        SetState("SelectedColumn", 0)
        SetState("HoverIndex", 0)
        Dim state As Object = GetState("TimerInstance")
        Invoke(state, "RebuildSortOrder")
        Invoke(state, "ApplySortMode")
        Dim list As Control = Ctl(form, "PictureBoxRec")
        Dim e As New MouseEventArgs(button, 1, x, CInt(GetState("GridSize")) + 5, 0)
        Raise(list, "OnMouseDown", e)
        Raise(list, "OnMouseUp", e)
    End Sub

    <Fact>
    Public Sub RegisteredRecordStartsItsExeWithFileAndOptionsOnceAtItsTimeAndIsLogged()
        Dim home As String = NewHome()
        Dim flag As String = Path.Combine(AppData(), "TestFile.Flag")
        File.WriteAllText(flag, "")
        Dim helper As String = Path.Combine(HelperFolder, "休止.exe")
        Dim memo As String = Path.Combine(home, "memo.txt")
        File.WriteAllText(memo, "")
        Dim form As Form = Started()
        Lists(helper, memo)
        ' The editor: EXE and file chosen in the lists, both options typed, 毎日 at a time 6 s ahead.
        SetState("ClickCount", 1)
        SetState("DragStartX", 1)
        SetState("OpenCount", 2)
        Ctl(form, "ThirdTextBox").Text = " /前"
        Ctl(form, "FourthTextBox").Text = " /後"
        Dim due As Date = Now.AddSeconds(6)
        Invoke(form, "SetTime", due)
        Using answer As Timer = AnswerForm("ScheduleRegistrationForm", "YesButton")
            Invoke(form, "RegisterNewEntry")
        End Using
        Assert.Equal(2, DirectCast(GetState("SelectedEntries"), Array).Length)
        Dim row As Integer = CInt(GetState("SelectedRow"))
        Assert.Equal(helper, ItemField("SelectedEntries", row, "Arguments"))
        Assert.Equal(memo, ItemField("SelectedEntries", row, "WorkingFolder"))
        Assert.Equal(" /前", ItemField("SelectedEntries", row, "IconFilePath"))
        Assert.Equal(" /後", ItemField("SelectedEntries", row, "Category"))
        Assert.Equal(due.ToString("H:m:s"), ItemField("SelectedEntries", row, "UsageCount") & ":" & ItemField("SelectedEntries", row, "Rank") & ":" & ItemField("SelectedEntries", row, "SortIndex"))
        Assert.True(File.Exists(Path.Combine(CStr(GetState("StartTimeLogFolder")), "保存RecordFile.dat")), "the records are saved")

        Dim runs As Dictionary(Of String, String) = Ticks(form, CInt((due - Now).TotalSeconds) + 5, "休止.exe", home)
        ' One run at its time, the file between the options as the code joins them (Shell reads
        ' the quoted file into the argument before it).
        Dim run() As String = Assert.Single(runs.Values).Split("|"c)
        Assert.InRange(Date.Parse(run(0)), due.AddSeconds(-1), due.AddSeconds(2))
        Assert.Equal({"/前" & memo, "/後"}, run.Skip(1).ToArray())
        Assert.Equal("休止.exe", File.ReadAllText(flag))
        ' The log as written into 保存実行結果.txt beside the exe (here the test host, whose file
        ' other test runs on the same machine share): the newest entry, flushed.
        Assert.Contains(helper, DirectCast(GetField(form, "_logLines"), String())(1))
        Assert.False(CBool(GetField(form, "_logDirty")))
    End Sub

    <Fact>
    Public Sub RunLogReadBackARecordToASlotAsTheNextStartReadsIt()
        Dim form As Form = Started()
        SetState("RetentionDays", 10)
        Dim entries() As String = {Nothing, "*first" & vbCrLf & "a" & vbCrLf & vbCrLf & "b" & vbCrLf & "-----" & vbCrLf & vbCrLf, "*second" & vbCrLf & "c" & vbCrLf & "-----" & vbCrLf & vbCrLf}
        SetField(form, "_logLines", New String(10) {})
        SetField(form, "_pendingLogEntries", entries)
        SetField(form, "_pendingLogCount", 2)
        Invoke(form, "flushLogToFile") ' as the schedule tick writes the queued entries
        Dim written As String = File.ReadAllText(Path.Combine(Application.StartupPath, "保存実行結果.txt"), Text.Encoding.Unicode)
        Invoke(form, "loadLogFile")
        Dim slots() As String = DirectCast(GetField(form, "_logLines"), String())
        Assert.Equal({entries(2), entries(1), ""}, slots.Skip(1).Take(3).ToArray())
        Invoke(form, "flushLogToFile")
        Assert.Equal(written, File.ReadAllText(Path.Combine(Application.StartupPath, "保存実行結果.txt"), Text.Encoding.Unicode))
    End Sub

    <Fact>
    Public Sub EarlyHoursShownAsLateHoursOfTheDayBefore()
        Dim form As Form = Started()
        Dim extended As CheckBox = DirectCast(Ctl(form, "CheckBox7"), CheckBox)
        extended.Checked = True
        Try
            Assert.Equal("2026/12/17 26:15:00", Invoke(form, "formatTimestamp", #12/18/2026 2:15:00 AM#))
        Finally
            extended.Checked = False
        End Try
    End Sub

    <Fact>
    Public Sub NextRunOfEachStartMode()
        NewHome()
        Dim form As Form = Started()
        Dim base As New Date(2026, 12, 19, 10, 20, 0)   ' a Saturday
        SetState("StartTime", base)
        SetState("LastActivityTime", base)
        SetState("IsWarningSent", True)
        SetState("WarningStartTime", base)
        Dim dated As Date = Now.AddDays(10)
        NewList("SelectedEntries", 8)
        Record(0, 0, #1:30:15 AM#)                        ' 起動後 1:30:15
        Record(1, 1, #12:15:00 AM#)                       ' 毎時, 15 minutes before the hour
        Record(2, 2, #7:05:00 AM#)                        ' 毎日
        Record(3, 3, #9:00:00 AM#)                        ' 月～金
        Record(4, 4, #8:00:00 AM#)                        ' 日曜日
        Record(5, 11, #12:02:15 AM#)                      ' 休止後 2:15
        Record(6, 12, #6:00:00 AM#, "Position", dated.Month, "RunDuration", dated.Day)   ' 指定日
        Record(7, 13, #12:30:00 AM#)                      ' 未操作 30 minutes
        Dim expected() As Date = {base.AddSeconds(5415), base.Date.AddHours(10).AddMinutes(45), base.Date.AddHours(7).AddMinutes(5),
            New Date(2026, 12, 21, 9, 0, 0), New Date(2026, 12, 20, 8, 0, 0), base.AddSeconds(135), dated.Date.AddHours(6), base.AddMinutes(30)}
        For i As Integer = 0 To 7
            Dim args() As Object = {i, False, "", Nothing, base}
            Invoke(form, "ComputeNextRun", args)
            Assert.True(CBool(args(1)), "kind of record " & i & " found")
            Assert.Equal(expected(i), CDate(args(3)))
        Next
    End Sub

    <Fact>
    Public Sub CountdownShowsTheNextStartAndTheSecondsLeft()
        Dim form As Form = WithRecords(2, "memo.txt")
        Dim due As Date = Now.AddSeconds(20)
        HelperRecord(1, 2, due)
        Invoke(form, "RefreshSchedule3")
        Threading.Thread.Sleep(1000)   ' the label is redrawn once a clock second
        Invoke(form, "OnScheduleTick", form, EventArgs.Empty)
        Dim label As String = Ctl(form, "Label14").Text
        Assert.StartsWith(due.ToString("yyyy/MM/dd HH:mm:ss") & "  (", label)
        Assert.Matches("  \((19|18|17)秒前\)$", label)
    End Sub

    <Fact>
    Public Sub TestRunFromTheRecordMenuStartsTheSelectedRecordNow()
        Dim form As Form = WithRecords(2, "memo.txt")
        Dim flag As String = Path.Combine(AppData(), "TestFile.Flag")
        File.WriteAllText(flag, "")
        HelperRecord(1, 2, Now.AddHours(3))
        SetItem(DirectCast(GetState("MenuItems"), Array), 1, "IsEnabled", True)   ' found at the start
        SetState("SelectedRow", 1)
        Raise(Ctl(form, "RecContextMenu"), "OnOpening", New ComponentModel.CancelEventArgs())
        Threading.Thread.Sleep(2100)   ' a click in a later second than any before
        ClickItem(form, "MenuItem21")   ' 今すぐ実行
        Assert.Equal("休止.exe", SelfTestAnswer(flag))
    End Sub

    ''' <summary>The start self-test flag's text once a started exe answers it (with its name), or after 8 s.</summary>
    Private Shared Function SelfTestAnswer(flag As String) As String
        Dim until As Date = Now.AddSeconds(8)
        Do While File.ReadAllText(flag) = "" AndAlso Now < until
            Threading.Thread.Sleep(100)
        Loop
        Return File.ReadAllText(flag)
    End Function

    <Fact>
    Public Sub ExeLinkOfTheSelectedRecordRunsTheExeAloneAfterAsking()
        Dim form As Form = WithRecords(2, Helper)
        Dim flag As String = Path.Combine(AppData(), "TestFile.Flag")
        File.WriteAllText(flag, "")
        HelperRecord(1, 2, #7:00:00 AM#, "Title", "休止", "WorkingFolder", Helper)
        SetState("SelectedRow", 1)
        SetField(form, "_iconColumnX", 300)   ' where the list's paint draws the EXE's name
        Try
            Answering(Sub() ClickRecordList(form, 305), DialogResult.Yes)   ' 「休止」 を単体で開きますか？
        Finally
            SetField(form, "_iconColumnX", 0)
        End Try
        Assert.Equal("休止.exe", SelfTestAnswer(flag))
    End Sub

    <Fact>
    Public Sub FileLinkOfTheSelectedRecordShowsItsPictureWithTheRecordsTime()
        Dim form As Form = WithRecords(2, "pic.png")
        Dim picture As String = CStr(ItemField("AlternateMenuItems", 1, "Title"))
        Using image As New Bitmap(30, 20)
            image.Save(picture, Drawing.Imaging.ImageFormat.Png)
        End Using
        picture = Path.GetDirectoryName(picture) & "\" & Path.GetFileName(picture)   ' joined with "\" as the lists join it
        SetItem(DirectCast(GetState("AlternateMenuItems"), Array), 1, "Title", picture)
        HelperRecord(1, 2, #7:00:00 AM#, "Height", 1, "WorkingFolder", picture)
        SetState("SelectedRow", 1)
        SetField(form, "_thumbnailColumnX", 400)   ' where the list's paint draws the file's name
        Try
            ClickRecordList(form, 405)
        Finally
            SetField(form, "_thumbnailColumnX", 0)
        End Try
        Dim viewer As Object = Application.OpenForms.Cast(Of Form)().Last(Function(f) f.GetType().Name = "GifViewerForm")
        Dim shown As String = viewer.FilePath & " " & viewer.Annotation & viewer.Caption & viewer.GifImage.Width
        viewer.Close()
        Assert.Equal(picture & " 毎日 07:00:00  ☑ 30", shown)
    End Sub

    ''' <summary>The texts of the open notices (RunNoticeForm), which are closed.</summary>
    Private Shared Function Notices() As List(Of String)
        Dim texts As New List(Of String)
        For Each notice As Form In Application.OpenForms.Cast(Of Form)().Where(Function(f) f.GetType().Name = "RunNoticeForm").ToList()
            texts.Add(DirectCast(GetField(notice, "_MessageLabel"), Label).Text)
            notice.Close()
        Next
        Return texts
    End Function

    <Fact>
    Public Sub RegisteringADuplicateOrAnEmptyRecordIsRefused()
        Dim form As Form = WithRecords(2, Helper)
        HelperRecord(1, 2, #7:00:00 AM#)
        Notices()
        SetState("PendingTitle", "") : SetState("PendingMessage", "")
        SetState("ClickCount", 1)
        SetState("OpenCount", 2)
        Invoke(form, "SetTime", #7:00:00 AM#)
        Invoke(form, "RegisterNewEntry")
        Assert.Equal({"同じ内容の項目がすでに存在するので登録できません"}, Notices())
        SetState("ClickCount", 0)
        Invoke(form, "RegisterNewEntry")
        Assert.Equal({"全内容がないので登録できません"}, Notices())
        Assert.Equal(2, RecordCount())
    End Sub

    <Fact>
    Public Sub DueAudioFileWithoutExeGoesThroughRunOnly()
        Dim home As String = NewHome()
        Dim form As Form = Started()
        Dim sound As String = Path.Combine(home, "chime.wav")
        File.WriteAllBytes(sound, New Byte() {})
        ' 実行のみ.exe as the start finds it, here one that notes what it is given (the suite's
        ' stand-in ends too soon to be seen running).
        Dim given As String = Path.Combine(home, "given.txt")
        Dim runOnly As String = NotingExe("実行のみ.exe", given)
        SetState("RunOnlyExeName", runOnly)
        Lists(Helper, sound)
        NewList("SelectedEntries", 2)
        Record(1, 2, Now.AddSeconds(2), "Height", 1, "WorkingFolder", sound)
        Invoke(form, "RefreshSchedule3")
        Ticks(form, 5, "実行のみ.exe", home)
        Assert.Equal(runOnly & " " & sound, File.ReadAllText(given).Trim())
    End Sub

    ''' <summary>A program in the HOME (a script under an exe's name) that notes each start, with its arguments, in a file.</summary>
    Private Shared Function NotingExe(name As String, given As String) As String
        Dim exe As String = Path.Combine(Environment.GetEnvironmentVariable("HOME"), name)
        File.WriteAllText(exe, "#!/bin/sh" & vbLf & "echo ""$0 $*"" >> '" & given & "'" & vbLf)
        Process.Start("chmod", "+x '" & exe & "'").WaitForExit()
        Return exe
    End Function

    <Fact>
    Public Sub DueRecordsOptionsTakeTheClockShorthandThePlaySecondsAndATimedEnd()
        Dim home As String = NewHome()
        Dim form As Form = Started()
        Dim given As String = Path.Combine(home, "given.txt")
        Dim exes() As String = {"", NotingExe("短時音楽再生.exe", given), NotingExe("end.exe", given), NotingExe("clock.exe", given)}
        Lists(exes(1), "")
        Dim list As Array = NewList("MenuItems", 4)
        For i As Integer = 1 To 3
            SetItem(list, i, "Title", exes(i), "Path", Path.GetFileNameWithoutExtension(exes(i)))
        Next
        ' The sound that a timed end plays, beside the program (here the test host).
        Dim endSound As String = Path.Combine(Application.StartupPath, "使用Files", "音楽終了.wav")
        Directory.CreateDirectory(Path.GetDirectoryName(endSound))
        File.WriteAllBytes(endSound, New Byte() {})
        NewList("SelectedEntries", 4)
        Dim due As Date = Now.AddSeconds(2)
        Record(1, 2, due, "Width", 1, "Arguments", exes(1), "Category", " /演奏開始3秒後終了")
        Record(2, 2, due, "Width", 2, "Arguments", exes(2), "IconFilePath", " /演奏開始1秒後終了")
        Record(3, 2, due, "Width", 3, "Arguments", exes(3), "Category", " /専V/15秒時計")
        Notices()
        SetState("UseSystemTray", True)   ' notices on (another class's task turns them off)
        XDo("mousemove 1279 1023")   ' off the notices, which close when the pointer is over them
        Try
            Invoke(form, "RefreshSchedule3")
            Ticks(form, 5, "-", home)
        Finally
            File.Delete(endSound)
        End Try
        Dim lines() As String = File.ReadAllLines(given)
        Assert.Contains(exes(1) & " /演奏秒3", lines)   ' the short-music player takes the seconds
        Assert.Contains(exes(3) & " /表示時間=15/透明度=50/透過/円ぼかし/大きさ=70/フェードインアウト/時計標準", lines)
        ' Any other EXE runs without the option, and is given the end sound a second later.
        Assert.Contains(exes(2) & " ", lines)
        Assert.Contains(exes(2) & " " & Application.StartupPath & "\使用Files\音楽終了.wav", lines)
        Assert.Contains("EXE実行" & vbCrLf & "短時音楽再生.exe" & vbCrLf & "を実行します", Notices())
    End Sub

    <Fact>
    Public Sub IdleRecordRunsOnceThePointerHasRestedItsTimeAndTheCountdownShowsTheWait()
        Dim form As Form = WithRecords(2, "memo.txt")
        Dim flag As String = Path.Combine(AppData(), "TestFile.Flag")
        File.WriteAllText(flag, "")
        For Each redrawEachSecond As String In {"Offset", "DropIndex", "DragIndex", "HoverIndex"}
            SetState(redrawEachSecond, 0)
        Next
        SetField(form, "_holdCount", 0)
        SetState("LastActivityTime", Now.AddSeconds(-50))
        HelperRecord(1, 13, #12:00:58 AM#)   ' 未操作 0:58, 8 s from now
        Invoke(form, "RefreshSchedule3")
        Threading.Thread.Sleep(1000)
        Invoke(form, "OnScheduleTick", form, EventArgs.Empty)
        Assert.Matches("  [4-7]秒前 \(未操作 5[1-4]秒継続\)$", Ctl(form, "Label14").Text)
        Ticks(form, 9, "休止.exe", "")
        Assert.Equal("休止.exe", SelfTestAnswer(flag))
    End Sub

    <Fact>
    Public Sub DueRecordThatCannotStartShowsTheFailureWindow()
        NewHome()
        Dim form As Form = Started()
        Dim missing As String = "/nowhere/ない.exe"
        Lists(missing, "")
        NewList("SelectedEntries", 2)
        Record(1, 2, Now.AddSeconds(2), "Width", 1, "Arguments", missing)
        Invoke(form, "RefreshSchedule3")
        Ticks(form, 4, "ない.exe", "")
        FailureWindowShows("ない.exe")
    End Sub

    <Fact>
    Public Sub OverwritingTheSelectedRecordTakesTheEditorsValues()
        Dim form As Form = WithRecords(2, "memo.txt")
        HelperRecord(1, 2, #7:00:00 AM#)
        SetState("SelectedRow", 1)
        SetState("ClickCount", 1)
        SetState("DragStartX", 1)
        SetState("OpenCount", 3)
        Invoke(form, "SetTime", #8:30:00 AM#)
        Using answer As Timer = AnswerForm("ScheduleRegistrationForm", "YesButton")
            Invoke(form, "OpenEditor")
        End Using
        Assert.Equal(2, RecordCount())
        Dim row As Integer = CInt(GetState("SelectedRow"))
        Assert.Equal("3 8:30 1", ItemField("SelectedEntries", row, "AlphaLevel") & " " & ItemField("SelectedEntries", row, "UsageCount") & ":" & ItemField("SelectedEntries", row, "Rank") & " " & ItemField("SelectedEntries", row, "Height"))
        Assert.Equal(Path.Combine(Environment.GetEnvironmentVariable("HOME"), "memo.txt"), ItemField("SelectedEntries", row, "WorkingFolder"))
    End Sub

    <Fact>
    Public Sub DuplicateRecordsAreRemovedAtStart()
        Dim form As Form = WithRecords(4, "memo.txt")
        HelperRecord(1, 2, #7:00:00 AM#)
        HelperRecord(2, 2, #8:00:00 AM#)
        HelperRecord(3, 2, #7:00:00 AM#)
        Invoke(form, "RemoveDuplicateEntries")
        Dim hours As New List(Of Integer)
        For i As Integer = 0 To RecordCount() - 1
            hours.Add(CInt(ItemField("SelectedEntries", i, "UsageCount")))
        Next
        hours.Sort()
        Assert.Equal({0, 7, 8}, hours.ToArray())
    End Sub

    <Fact>
    Public Sub RecordMenuDeletesTheSelectedRecordAfterAsking()
        Dim form As Form = WithRecords(3, "memo.txt")
        HelperRecord(1, 2, #7:00:00 AM#)
        HelperRecord(2, 2, #8:00:00 AM#)
        SetState("SelectedRow", 2)
        Answering(Sub() ClickItem(form, "PopupItem20"), DialogResult.No)   ' この項目を実行一覧から削除
        Assert.Equal(3, RecordCount())
        Answering(Sub() ClickItem(form, "PopupItem20"), DialogResult.Yes)
        Assert.Equal(2, RecordCount())
        Assert.Equal(7, ItemField("SelectedEntries", 1, "UsageCount"))
        ' The last two deleted as well: the empty list is drawn and its next record looked up.
        For Each row As Integer In {1, 0}
            SetState("SelectedRow", row)
            Answering(Sub() ClickItem(form, "PopupItem20"), DialogResult.Yes)
        Next
        Assert.Equal(0, RecordCount())
        CObj(form).Hidden = False : CObj(form).IsActive = True
        Using image As New Bitmap(400, 300), g As Graphics = Graphics.FromImage(image)
            Raise(Ctl(form, "PictureBoxRec"), "OnPaint", New PaintEventArgs(g, New Rectangle(0, 0, 400, 300)))
        End Using
        Invoke(form, "RefreshActiveIndex")
    End Sub

    <Fact>
    Public Sub RecordMenuChecksAllUnchecksAllThenRemovesTheUncheckedButStartupRecords()
        Dim form As Form = WithRecords(3, "memo.txt")
        HelperRecord(1, 2, #7:00:00 AM#, "IsDefault", False)
        HelperRecord(2, 2, #8:00:00 AM#, "IsStartup", True)
        Answering(Sub() ClickItem(form, "fag"), DialogResult.Yes)   ' 全項目のチェックをいれる
        Assert.Equal("False True True", ItemField("SelectedEntries", 0, "IsDefault") & " " & ItemField("SelectedEntries", 1, "IsDefault") & " " & ItemField("SelectedEntries", 2, "IsDefault"))
        Answering(Sub() ClickItem(form, "PopupItem17"), DialogResult.Yes)   ' 全項目のチェックを外す
        Assert.Equal(False, ItemField("SelectedEntries", 1, "IsDefault"))
        Assert.Equal(False, ItemField("SelectedEntries", 2, "IsDefault"))
        Answering(Sub() ClickItem(form, "FirstMenuItem"), DialogResult.Yes)   ' チェックのない項目全部を消去
        Assert.Equal(8, ItemField("SelectedEntries", Assert.Single(Enumerable.Range(0, RecordCount())), "UsageCount"))
    End Sub

    <Fact>
    Public Sub RecordMenuRemovesTheRecordsWhoseExeIsGone()
        Dim form As Form = WithRecords(3, Helper)
        HelperRecord(1, 2, #7:00:00 AM#)
        Record(2, 2, #8:00:00 AM#, "Arguments", "/nowhere/ない.exe")
        ' The selected blank record 0 (no EXE, file or option) goes too.
        Answering(Sub() ClickItem(form, "RemoveUnusableMenuItem"), DialogResult.Yes)
        Assert.Equal(Helper, ItemField("SelectedEntries", Assert.Single(Enumerable.Range(0, RecordCount())), "Arguments"))
        Assert.Equal(0, GetState("SelectedRow"))
    End Sub

    ''' <summary>The option list's entries as "name|comment", after-options (IsActive False) only.</summary>
    Private Shared Function AfterOptions() As List(Of String)
        Dim names As New List(Of String)
        For i As Integer = 0 To DirectCast(GetState("ScheduleRules"), Array).Length - 1
            If Not CBool(ItemField("ScheduleRules", i, "IsActive")) Then names.Add(ItemField("ScheduleRules", i, "Name") & "|" & ItemField("ScheduleRules", i, "Comment"))
        Next
        Return names
    End Function

    <Fact>
    Public Sub CommandDataFromTheOptionCreatorRegistersItsOptions()
        Dim form As Form = WithRecords(1, "memo.txt")
        Dim commands As String = Path.Combine(CStr(GetState("StartTimeLogFolder")), "CommandData.dat")
        File.WriteAllText(commands, "✔ 短時音楽" & vbCrLf & "ファイル指定なし" & vbCrLf & " /専用短時音楽/演奏秒20" & vbCrLf & "-" & vbCrLf & "end" & vbCrLf, Text.Encoding.Unicode)
        SetField(form, "IsBusy", True)   ' as LaunchOptionCreator leaves it while 各Exeのオプション作成1.exe runs
        Threading.Thread.Sleep(1000)
        Using choice As Timer = AnswerForm("ChoiceMessageBox", "ButtonNo")   ' オプションのみ
            Invoke(form, "OnScheduleTick", form, EventArgs.Empty)
        End Using
        Assert.Contains(" /専用短時音楽/演奏秒20|専 短時音楽", AfterOptions())
        Assert.False(File.Exists(commands))
        Assert.False(CBool(GetField(form, "IsBusy")))
    End Sub

    <Fact>
    Public Sub ViewerCommandAnswerOnTheClipboardRegistersTheViewerOption()
        Dim form As Form = WithRecords(1, "memo.txt")
        SetField(form, "_isLaunched", True)   ' as the Viewerのコマンド button leaves it
        Clipboard.SetText("WinComEnd /透明度=50/大きさ=70")
        Threading.Thread.Sleep(1000)
        Answering(Sub() Invoke(form, "OnScheduleTick", form, EventArgs.Empty), DialogResult.Yes)
        Assert.Contains(" /専V/透明度=50/大きさ=70|専半透明Viewer", AfterOptions())
        Assert.Equal(" /専V/透明度=50/大きさ=70", Ctl(form, "FourthTextBox").Text)
    End Sub

    ''' <summary>The summary line of the editor for a start mode and a time.</summary>
    Private Shared Function Summary(form As Form, mode As String, kind As Integer, at As Date) As String
        SetState("OpenCount", kind)
        DirectCast(Ctl(form, "ComboBox4"), ComboBox).Text = mode
        Invoke(form, "SetTime", at)
        Invoke(form, "RefreshDisplay")
        Return Ctl(form, "Label13").Text
    End Function

    <Fact>
    Public Sub SummaryLineOfTheStartModesWithLateNightHours()
        Dim form As Form = WithRecords(1)
        Assert.StartsWith("本ｿﾌﾄ起動後 90分後", Summary(form, "起動後", 0, #1:30:00 AM#))
        Assert.StartsWith("毎時 5分前  (= ", Summary(form, "毎時", 1, #12:05:00 AM#))
        Assert.Equal("毎日 19:05:00  ", Summary(form, "毎日", 2, #7:05:00 PM#))
        ' 0:00 to 5:59 is also shown as 24:00 to 29:59, the evening before.
        Assert.Equal("毎日 03:15:00   (  27:15:00 )", Summary(form, "毎日", 2, #3:15:00 AM#))
        Assert.Equal("火曜日 03:15:00   ( 月曜日 27:15:00 )", Summary(form, "火曜日", 6, #3:15:00 AM#))
    End Sub

    <Fact>
    Public Sub StartModeChosenSetsItsCodeAndTheTimeUnits()
        Dim form As Form = WithRecords(1)
        Dim modes As ComboBox = DirectCast(Ctl(form, "ComboBox4"), ComboBox)
        Dim units = Function(mode As Integer)
                        modes.SelectedIndex = -1
                        SetField(form, "PendingRefresh", True)   ' as a click on the box leaves it
                        modes.SelectedIndex = mode
                        Return GetState("OpenCount") & " " & Ctl(form, "Label21").Text & "/" & Ctl(form, "Label20").Text & "/" & Ctl(form, "Label16").Text
                    End Function
        Assert.Equal("0 時間/分後/", units(0))      ' 起動後
        Assert.Equal("1 /分/秒前", units(1))        ' 毎時
        Assert.Equal("11 /分/秒後", units(11))      ' 休止後
        Assert.Equal("3 時/分/秒", units(3))        ' 月～金
    End Sub

    <Fact>
    Public Sub ModeChosenWithAPressOnTheBoxKeepsTheMinutesWhenTheHourChanges()
        Dim form As Form = WithRecords(1)
        Dim modes As ComboBox = DirectCast(Ctl(form, "ComboBox4"), ComboBox)
        SetState("OpenCount", 0) : modes.SelectedIndex = -1   ' as a 起動後 record leaves the editor
        Raise(modes, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, 5, 5, 0))   ' Mono raises no MouseClick when the list opens
        modes.SelectedIndex = 2   ' 毎日
        Invoke(form, "SetTime", #9:07:00 PM#)
        DirectCast(Ctl(form, "NumericUpDown2"), NumericUpDown).Value = 20
        Assert.Equal("2 20:7", GetState("OpenCount") & " " & DirectCast(Ctl(form, "NumericUpDown2"), NumericUpDown).Value & ":" & DirectCast(Ctl(form, "NumericUpDown1"), NumericUpDown).Value)
    End Sub

    <Fact>
    Public Sub RecordsThatShareTheSelectedExeAreUncheckedThenDeletedFromItsMenu()
        Dim form As Form = WithRecords(4, "memo.txt")
        HelperRecord(1, 2, #7:00:00 AM#, "Title", "休止")
        HelperRecord(2, 2, #8:00:00 AM#, "Title", "休止")
        Record(3, 2, #9:00:00 AM#, "Title", "なし")
        SetState("SelectedRow", 1)
        Answering(Sub() ClickItem(form, "UncheckAllByTitleMenuItem"), DialogResult.Yes)
        Assert.Equal("False False True", ItemField("SelectedEntries", 1, "IsDefault") & " " & ItemField("SelectedEntries", 2, "IsDefault") & " " & ItemField("SelectedEntries", 3, "IsDefault"))
        Answering(Sub() ClickItem(form, "DeleteByTitleMenuItem"), DialogResult.Yes)
        Dim titles As New List(Of String)
        For i As Integer = 0 To RecordCount() - 1
            titles.Add(CStr(ItemField("SelectedEntries", i, "Title")))
        Next
        Assert.DoesNotContain("休止", titles)
        Assert.Contains("なし", titles)
    End Sub

    <Fact>
    Public Sub MinimizeItemOfTheRecordMenuSetsTheRecordsMinimizeOnRun()
        Dim form As Form = WithRecords(2)
        HelperRecord(1, 2, #7:00:00 AM#)
        SetState("SelectedRow", 1)
        Raise(Ctl(form, "RecContextMenu"), "OnOpening", New ComponentModel.CancelEventArgs())
        ClickItem(form, "ExeMinimizeMenuItem")
        Assert.Equal(True, ItemField("SelectedEntries", 1, "IsPinned"))
        ClickItem(form, "ExeMinimizeMenuItem")
        Assert.Equal(False, ItemField("SelectedEntries", 1, "IsPinned"))
    End Sub

    <Fact>
    Public Sub DisplayModeTurnsFromTimeToNameOrder()
        Dim form As Form = WithRecords(2, Helper)
        Record(0, 2, #9:00:00 AM#, "Title", "b")
        Record(1, 2, #10:00:00 AM#, "Title", "a")
        SetState("SampleCount", 0)
        Dim state As Object = GetState("TimerInstance")
        Invoke(state, "RebuildSortOrder")
        Invoke(state, "ApplySortMode")
        Dim first = Function() CInt(DirectCast(GetState("WindowBoundsList"), Array).GetValue(0).GetType().GetField("HeightValue").GetValue(DirectCast(GetState("WindowBoundsList"), Array).GetValue(0)))
        Assert.Equal(0, first())   ' 9:00 first
        ClickItem(form, "PopupItem14")   ' 表示順の切り替え
        Assert.Equal(1, GetState("SampleCount"))
        Assert.Equal(1, first())   ' "a" first
    End Sub

    <Fact>
    Public Sub NextItemOfTheRecordMenuSelectsTheNextUsableRecord()
        Dim form As Form = WithRecords(4, Helper)
        HelperRecord(1, 2, #7:00:00 AM#)
        Record(2, 2, #8:00:00 AM#, "WorkingFolder", "/nowhere/ない.txt")
        HelperRecord(3, 2, #9:00:00 AM#)
        SetState("SampleCount", 0)
        SetState("SelectedRow", 1)
        Dim state As Object = GetState("TimerInstance")
        Invoke(state, "BuildDisplayLabels")
        Invoke(state, "RebuildSortOrder")
        Invoke(state, "ApplySortMode")
        ClickItem(form, "PopupItem15")   ' 次に実行する項目を選択
        Assert.Equal(3, GetState("SelectedRow"))
    End Sub

    <Fact>
    Public Sub FailurePreviewOfTheSelectedRecord()
        Dim form As Form = WithRecords(2)
        HelperRecord(1, 2, #7:00:00 AM#)
        SetState("SelectedRow", 1)
        ClickItem(form, "PopupItem16")   ' 失敗表示のテスト
        FailureWindowShows("休止.exe")
    End Sub

    <Fact>
    Public Sub LeadSecondsOfTheExeSetOnItsMenuItemStartItsRecordsEarlier()
        Dim form As Form = WithRecords(2, Helper)
        SetItem(DirectCast(GetState("MenuItems"), Array), 1, "Weight", 2)
        SetState("ClickCount", 1)
        Invoke(form, "OnDelayAdjustClick", form, New MouseEventArgs(MouseButtons.Left, 1, 10000, 5, 0))   ' the right third: one more
        Assert.Equal("－　<<　3秒前に実行　>>　＋", DirectCast(GetField(form, "_MenuItem24"), ToolStripMenuItem).Text)
        Dim due As Date = SoonToday()
        HelperRecord(1, 2, due)
        Invoke(form, "RefreshSchedule3")
        Assert.Equal(due.AddSeconds(-3), ItemField("SelectedEntries", 1, "UpdatedAt"))
    End Sub

    <Fact>
    Public Sub EarlyStartSecondsMoveTickedRecordsEarlier()
        Dim form As Form = WithRecords(2, Helper)
        Dim due As Date = SoonToday()
        HelperRecord(1, 2, due)
        Dim early As CheckBox = DirectCast(Ctl(form, "SecondCheckBox"), CheckBox)
        Try
            early.Checked = True
            DirectCast(Ctl(form, "FirstNumericUpDown"), NumericUpDown).Value = 10
            Invoke(form, "RefreshSchedule3")
            Assert.Equal(due.AddSeconds(-10), ItemField("SelectedEntries", 1, "UpdatedAt"))
        Finally
            early.Checked = False
        End Try
    End Sub

    <Fact>
    Public Sub AllButTheImportantRecordsAreRemoved()
        Dim form As Form = WithRecords(3, Helper)
        HelperRecord(0, 2, #7:00:00 AM#)
        HelperRecord(1, 2, #8:00:00 AM#, "IsStartup", True)
        HelperRecord(2, 2, #9:00:00 AM#)
        Answering(Sub() Invoke(form, "RemoveMinorEntries"), DialogResult.Yes)
        Assert.Equal(1, RecordCount())
        Assert.Equal(8, ItemField("SelectedEntries", 0, "UsageCount"))
    End Sub

    <Fact>
    Public Sub NotRunningShowsTheUnrunTimesAndStartsNothing()
        Dim form As Form = WithRecords(2, Helper)
        HelperRecord(1, 2, Now.AddSeconds(2))
        DirectCast(Ctl(form, "FirstCheckBox"), CheckBox).Checked = True
        Try
            Assert.Equal("未実行予定時刻", Ctl(form, "Label52").Text)
            Invoke(form, "RefreshSchedule3")
            Assert.Empty(Ticks(form, 4, "休止.exe", Environment.GetEnvironmentVariable("HOME")))
        Finally
            DirectCast(Ctl(form, "FirstCheckBox"), CheckBox).Checked = False
        End Try
        Assert.Equal("直近開始時刻", Ctl(form, "Label52").Text)
    End Sub

    <Fact>
    Public Sub CheckColumnOfTheRecordListTicksARecordAndOffersToLiftNotRunning()
        Dim form As Form = WithRecords(2, Helper)
        HelperRecord(1, 2, #7:00:00 AM#, "IsDefault", False, "IsHiddenEntry", True)
        SetState("SelectedRow", 1)
        DirectCast(Ctl(form, "FirstCheckBox"), CheckBox).Checked = True   ' 実行しない
        SetField(form, "_resetDone", True)
        Answering(Sub() ClickRecordList(form, 40), DialogResult.Yes)
        Assert.Equal(True, ItemField("SelectedEntries", 1, "IsDefault"))
        Assert.False(DirectCast(Ctl(form, "FirstCheckBox"), CheckBox).Checked)
        ClickRecordList(form, 40)
        Assert.Equal(False, ItemField("SelectedEntries", 1, "IsDefault"))
        HelperRecord(1, 2, #7:00:00 AM#, "IsHiddenEntry", False)   ' × (its exe or file not found): never ticked
        ClickRecordList(form, 40)
        Assert.Equal(False, ItemField("SelectedEntries", 1, "IsDefault"))
    End Sub

    <Fact>
    Public Sub RecordListColumnsLoadTheTimeAndSelectTheExeAndItsMarginOpensTheMenu()
        Dim form As Form = WithRecords(2, Helper)
        HelperRecord(1, 4, #6:45:00 AM#)   ' 日曜日
        SetState("SelectedRow", 1)
        ClickRecordList(form, 80)
        Assert.Equal("日曜日 6:45", DirectCast(Ctl(form, "ComboBox4"), ComboBox).Text & " " & DirectCast(Ctl(form, "NumericUpDown2"), NumericUpDown).Value & ":" & DirectCast(Ctl(form, "NumericUpDown1"), NumericUpDown).Value)
        SetState("ClickCount", 0)
        ClickRecordList(form, 250)   ' the EXE column selects the record's EXE in its list
        Assert.Equal(1, GetState("ClickCount"))
        Dim menu As ContextMenuStrip = DirectCast(Ctl(form, "RecContextMenu"), ContextMenuStrip)
        Try
            Ctl(form, "PictureBoxRec").Width = 944   ' as ApplyScaledLayout lays it out
            ClickRecordList(form, 940, MouseButtons.Right)
            Assert.True(menu.Visible)
            ' Its Opening loaded the record and its minimize flag.
            Assert.Equal("実行時にEXE先の画面を最小化", DirectCast(GetField(form, "_ExeMinimizeMenuItem"), ToolStripMenuItem).Text)
        Finally
            menu.Close()
        End Try
    End Sub

    <Fact>
    Public Sub HousekeepingTickTakesAMouseMoveAsActivity()
        NewHome()
        Dim form As Form = Started()
        XDo("mousemove 300 300")
        Threading.Thread.Sleep(1100)
        Invoke(form, "OnTimerTick", form, EventArgs.Empty)   ' the pointer as it is
        Dim idleSince As Date = Now.AddMinutes(-10)
        SetState("LastActivityTime", idleSince)
        Threading.Thread.Sleep(1100)
        Invoke(form, "OnTimerTick", form, EventArgs.Empty)
        Assert.Equal(idleSince, GetState("LastActivityTime"))   ' no move, still idle
        XDo("mousemove 340 320")
        Threading.Thread.Sleep(1100)
        Invoke(form, "OnTimerTick", form, EventArgs.Empty)
        Assert.InRange(CDate(GetState("LastActivityTime")), Now.AddSeconds(-2), Now)
    End Sub

    <Fact>
    Public Sub BackgroundTakesTheColourOfTheHour()
        NewHome()
        Dim form As Form = Started()
        SetField(form, "ForceColorRefresh", True)
        Invoke(form, "UpdateHourlyBackground")
        Dim colours() As Color = {Color.FromArgb(222, 235, 255), Color.FromArgb(222, 255, 202), Color.FromArgb(255, 255, 212), Color.FromArgb(255, 232, 192)}
        Assert.Equal(colours(((Now.Hour + 2) Mod 24) \ 6).ToArgb(), Ctl(form, "Panel").BackColor.ToArgb())
    End Sub

    <Fact>
    Public Sub ClockDialSetsTheStartTime()
        Dim form As Form = WithRecords(1)
        Dim checkBox As CheckBox = DirectCast(Ctl(form, "ConfirmCheckBox"), CheckBox)
        checkBox.Checked = False
        Dim expected As Date = Now.AddMinutes(5)
        Using clock As Timer = AnswerForm("ClockForm", "SetPlusFiveItem", "CloseItem")   ' 現在時刻5分後に設定, 閉じる
            checkBox.Checked = True
        End Using
        Dim hour As Decimal = DirectCast(Ctl(form, "NumericUpDown2"), NumericUpDown).Value
        Dim minute As Decimal = DirectCast(Ctl(form, "NumericUpDown1"), NumericUpDown).Value
        Assert.Equal(expected.ToString("H:m"), hour & ":" & minute)
    End Sub

    <Fact>
    Public Sub SpecificDateEditor()
        Dim form As Form = WithRecords(1)
        Dim wide = Function(n As Integer) StrConv(CStr(n), VbStrConv.Wide)
        Dim dated As Date = Now.Date.AddDays(3)
        DirectCast(Ctl(form, "DateTimePicker1"), DateTimePicker).Value = dated
        Assert.Equal(wide(dated.Month) & "月 " & wide(dated.Day) & "日", Ctl(form, "Label18").Text)
        Assert.Equal(3, DirectCast(Ctl(form, "ComboBox1"), ComboBox).SelectedIndex)   ' ３日後
        DirectCast(Ctl(form, "ComboBox3"), ComboBox).SelectedIndex = 4
        DirectCast(Ctl(form, "ComboBox2"), ComboBox).SelectedIndex = 31
        Assert.Equal("５月 １日", Ctl(form, "Label18").Text)   ' April has no 31st
        DirectCast(Ctl(form, "ComboBox3"), ComboBox).SelectedIndex = 0
        Assert.Equal("毎月 １日", Ctl(form, "Label18").Text)
    End Sub

    <Fact>
    Public Sub OptionAddedFromTheOptionBoxThenRemovedAfterItsPrompt()
        Dim form As Form = WithRecords(1)
        Ctl(form, "OptionTextBox").Text = " /表示時間=15"
        Invoke(form, "AddBeforeOption", form, EventArgs.Empty)
        Assert.Equal(2, DirectCast(GetState("ScheduleRules"), Array).Length)
        Assert.Equal(" /表示時間=15", ItemField("ScheduleRules", 1, "Name"))
        Assert.Equal(True, ItemField("ScheduleRules", 1, "IsActive"))
        SetState("SnapX", 1)
        Answering(Sub() Invoke(form, "OnRemoveOptionClick", form, EventArgs.Empty), DialogResult.Yes)
        Assert.Equal(1, DirectCast(GetState("ScheduleRules"), Array).Length)
    End Sub

    <Fact>
    Public Sub UnusedModeRecordIsUntickedAtEachScan()
        Dim form As Form = WithRecords(2, Helper)
        HelperRecord(1, 14, Now.AddSeconds(30))   ' 使わず
        Invoke(form, "RefreshSchedule3")
        Assert.Equal(False, ItemField("SelectedEntries", 1, "IsDefault"))
    End Sub

    <Fact>
    Public Sub RecordMenuLoadsTheRecordAndShowsItsMinimizeFlag()
        Dim form As Form = WithRecords(2, Helper)
        HelperRecord(1, 3, #7:45:00 AM#, "Title", "休止", "IsPinned", True)
        SetState("SelectedRow", 1)
        Raise(Ctl(form, "RecContextMenu"), "OnOpening", New ComponentModel.CancelEventArgs())
        Dim minimize As ToolStripMenuItem = DirectCast(GetField(form, "_ExeMinimizeMenuItem"), ToolStripMenuItem)
        Assert.Equal("実行時にEXE先の画面を最小化", minimize.Text)
        Assert.True(minimize.Checked)
        Assert.Equal(True, ItemField("SelectedEntries", 1, "IsPinned"))   ' the menu's own setting of its check changes nothing
        Assert.Equal("1 3 7:45", GetState("ClickCount") & " " & GetState("OpenCount") & " " & DirectCast(Ctl(form, "NumericUpDown2"), NumericUpDown).Value & ":" & DirectCast(Ctl(form, "NumericUpDown1"), NumericUpDown).Value)
    End Sub

    <Fact>
    Public Sub ResumeRecordRunsWhenTheWatchSeesAGapInItsChecks()
        Dim form As Form = WithRecords(2, "memo.txt")
        Dim flag As String = Path.Combine(AppData(), "TestFile.Flag")
        File.WriteAllText(flag, "")
        HelperRecord(1, 11, #12:00:08 AM#)   ' 休止後 0:08
        Invoke(form, "RefreshSchedule3")
        ' The sleep/resume watch as the start runs it (Worker, MonitorLoop); its last check set
        ' back a minute, as a machine that slept leaves it.
        Dim watch As ComponentModel.BackgroundWorker = DirectCast(GetField(form, "_Worker"), ComponentModel.BackgroundWorker)
        ' Started under a plain context: the test's own would wait for the watch, which never ends.
        Dim context As Threading.SynchronizationContext = Threading.SynchronizationContext.Current
        Threading.SynchronizationContext.SetSynchronizationContext(New Threading.SynchronizationContext())
        If Not watch.IsBusy Then watch.RunWorkerAsync()
        Threading.SynchronizationContext.SetSynchronizationContext(context)
        Dim lastCheck As FieldInfo = form.GetType().GetFields(BindingFlags.Instance Or BindingFlags.NonPublic).Single(Function(f) f.Name.EndsWith("_lastCheckTime2"))
        Dim until As Date = Now.AddSeconds(12)
        Do While CDate(lastCheck.GetValue(form)).Year = 1 AndAlso Now < until
            Threading.Thread.Sleep(100)
        Loop
        lastCheck.SetValue(form, Now.AddMinutes(-1))
        Do While Not CBool(GetState("IsWarningSent")) AndAlso Now < until.AddSeconds(6)
            Threading.Thread.Sleep(100)
        Loop
        Assert.InRange(CDate(GetState("WarningStartTime")), Now.AddSeconds(-6), Now)
        Ticks(form, 10, "休止.exe", "")
        Assert.Equal("休止.exe", SelfTestAnswer(flag))
    End Sub

    <Fact>
    Public Sub OptionLabelledFromItsMenuKeepsItsTextAndLabelsItsRecords()
        Dim form As Form = WithRecords(2, Helper)
        SetItem(NewList("ScheduleRules", 2), 1, "Name", " /表示時間=15", "IsActive", True)
        HelperRecord(1, 2, #7:00:00 AM#, "PositionX", 1, "IconFilePath", " /表示時間=15")
        SetState("SnapX", 1)
        Dim menu As Object = Ctl(form, "OptionContextMenu"), label As ToolStripItem = DirectCast(GetField(form, "_MenuItem132"), ToolStripItem)
        Raise(menu, "OnOpening", New ComponentModel.CancelEventArgs())
        Assert.Equal("ラベルはまだ付加なし", label.Text)
        DirectCast(GetField(form, "_SearchTextBox"), ToolStripTextBox).Text = "十五秒で消える時計表示"   ' 11 characters: cut to 10
        ClickItem(form, "MenuItem152")
        Assert.Equal(" /表示時間=15|十五秒で消える時計表", ItemField("ScheduleRules", 1, "Name") & "|" & ItemField("ScheduleRules", 1, "Comment"))
        Assert.Equal(" /表示時間=15|十五秒で消える時計表", ItemField("SelectedEntries", 1, "IconFilePath") & "|" & ItemField("SelectedEntries", 1, "Description"))
        Raise(menu, "OnOpening", New ComponentModel.CancelEventArgs())
        Assert.Equal("ラベル * 十五秒で消える時計表", label.Text)
    End Sub

    <Fact>
    Public Sub NextRunOfTheStartModesWhoseSlotHasPassedOrIsNotSet()
        NewHome()
        Dim form As Form = Started()
        Dim base As New Date(2026, 12, 21, 10, 50, 0)   ' a Monday
        SetState("StartTime", base)
        Dim idleSince As Date = Now.AddMinutes(-10)
        SetState("LastActivityTime", idleSince)
        Dim dated As Date = Now.Date.AddDays(-20).AddHours(6)
        NewList("SelectedEntries", 6)
        Record(0, 1, #12:15:00 AM#)                       ' 毎時: 10:45 has passed, so 11:45
        Record(1, 3, #9:00:00 AM#)                        ' 月～金 on a weekday: that day
        Record(2, 12, #6:00:00 AM#, "Position", dated.Month, "RunDuration", dated.Day)   ' 指定日 over a week ago: next year
        Record(3, 13, #12:00:30 AM#)                      ' 未操作 30 s, long past: 10 s later
        Record(4, 11, #12:02:00 AM#)                      ' 休止後 with no resume seen: none
        Record(5, 12, #6:00:00 AM#, "Position", 0, "RunDuration", Now.Day)   ' 指定日 毎月 (month 0): this month's day
        Dim expected() As Date = {base.Date.AddHours(11).AddMinutes(45), base.Date.AddHours(9), dated.AddYears(1), idleSince.AddSeconds(40), Nothing, Now.Date.AddHours(6)}
        For i As Integer = 0 To 5
            Dim args() As Object = {i, False, "", Nothing, base}
            Invoke(form, "ComputeNextRun", args)
            Assert.Equal(i <> 4, CBool(args(1)))
            If i <> 4 Then Assert.Equal(expected(i), CDate(args(3)))
        Next
        ' 毎時 around the hour change (minute 59 or 0 to 3): nothing is worked out.
        Dim nearTheHour() As Object = {0, False, "", Nothing, base.AddMinutes(9)}
        Invoke(form, "ComputeNextRun", nearTheHour)
        Assert.False(CBool(nearTheHour(1)))
    End Sub
End Class

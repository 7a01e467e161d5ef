Imports System.Reflection

''' <summary>
''' 起動時刻管理02.exe (012): time records, the scheduler and running things. The program's own
''' classes are reached in the built exe (its App namespace is shared with other parts).
''' </summary>
Public Class Main012ScheduleTests
    Private Shared ReadOnly Exe As String = Path.Combine(MainFolder, "起動時刻管理02.exe")
    Private Shared ReadOnly Program As Assembly = Assembly.LoadFrom(Exe)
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
        ' Texts read from the list files are never Nothing.
        For i As Integer = 0 To length - 1
            For Each text As FieldInfo In kind.GetFields()
                If text.FieldType Is GetType(String) Then SetItem(list, i, text.Name, "")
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
    ''' the schedule switched on (RunStartup, MainForm2.5.vb).
    ''' </summary>
    Private Shared Function Started() As Form
        Dim form As Form = DirectCast(GetState("MainFormInstance"), Form)
        ' The data folder of this HOME, which the start creates.
        SetState("StartTimeLogFolder", Path.Combine(AppData(), "Galrero", "起動時刻管理2"))
        Directory.CreateDirectory(CStr(GetState("StartTimeLogFolder")))
        SetState("AutoSaveEnabled", False)
        SetState("IsEnabled", False)
        SetState("StartTime", Now)
        SetField(form, "IsExiting", True)
        SetField(form, "Launched", True)
        Invoke(form, "CreateScaledFont")
        SetField(form, "_dpiScale", 1.0F)
        ' The Windows programs that the start looks up (MainForm2.5.vb:50).
        SetState("TimerCommandLine", "C:\Windows\system32\taskmgr.exe")
        SetState("ViewerCommandLine", "C:\Windows\explorer.exe")
        SetState("ShortcutFileName", "C:\Program Files\Windows Media Player\wmplayer.exe")
        SetState("HelpFileName", "")
        Return form
    End Function

    Private Shared Function Ctl(form As Form, name As String) As Control
        Return DirectCast(GetField(form, "_" & name), Control)
    End Function

    ''' <summary>Answers the next ScheduleRegistrationForm with its Yes button, as a user would.</summary>
    Private Shared Function AnswerYes() As Timer
        Dim answer As New Timer With {.Interval = 300}
        AddHandler answer.Tick, Sub()
                                    For Each open As Form In Application.OpenForms
                                        If open.GetType().Name = "ScheduleRegistrationForm" Then
                                            answer.Stop()
                                            Invoke(open, "YesButton_Click")
                                            Exit For
                                        End If
                                    Next
                                End Sub
        answer.Start()
        Return answer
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
        Using answer As Timer = AnswerYes()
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

        Dim log As String = Path.Combine(Application.StartupPath, "保存実行結果.txt")
        File.Delete(log)
        Dim runs As New Dictionary(Of String, String)
        Do While Now < due.AddSeconds(5)
            Invoke(form, "OnScheduleTick", form, EventArgs.Empty)
            Application.DoEvents()
            SeeProcesses("休止.exe", home, runs)
            Threading.Thread.Sleep(100)
        Loop
        ' One run at its time, the file between the options as the code joins them (Shell reads
        ' the quoted file into the argument before it).
        Dim run() As String = Assert.Single(runs.Values).Split("|"c)
        Assert.InRange(Date.Parse(run(0)), due.AddSeconds(-1), due.AddSeconds(2))
        Assert.Equal({"/前" & memo, "/後"}, run.Skip(1).ToArray())
        Assert.Equal("休止.exe", File.ReadAllText(flag))
        Assert.Contains(helper, File.ReadAllText(log))
        File.Delete(log)
    End Sub
End Class

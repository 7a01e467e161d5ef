Imports System.Linq
Imports System.Reflection

''' <summary>
''' 起動時刻管理02.exe (012): jobs that run through the service-class steps once called under other
''' names (ScheduleManager, CommandCatalog, StartupSettings), on the main window as Main012ListTests
''' sets it up.
''' </summary>
Public Class Main012MembersTests
    Implements IDisposable
    Private ReadOnly Lists As New Main012ListTests()

    Public Sub Dispose() Implements IDisposable.Dispose
        Lists.Dispose()
    End Sub

    ''' <summary>The index of the EXE list's item with this path.</summary>
    Private Function ExeIndex(exe As String) As Integer
        Return Array.IndexOf(CType(Invoke(Lists, "Titles", "MenuItems"), String()), exe) + 1
    End Function

    Private Function Item(list As String, i As Integer) As Object
        Return CType(S(list), Array).GetValue(i)
    End Function

    ''' <summary>Sets fields of element i of an AppState list (a structure, changed in its box and stored back).</summary>
    Private Sub SetItem(list As String, i As Integer, ParamArray pairs() As Object)
        Dim items As Array = CType(S(list), Array)
        Dim box As ValueType = CType(items.GetValue(i), ValueType)
        For p As Integer = 0 To pairs.Length - 1 Step 2
            box.GetType().GetField(CStr(pairs(p))).SetValue(box, pairs(p + 1))
        Next
        items.SetValue(box, i)
    End Sub

    <Fact>
    Public Sub RecordsOfAMissingInternetExplorerMoveToEdgeWhenLoaded()
        Dim f As Object = Invoke(Lists, "MainWindow")
        Dim ie As String = Invoke(Lists, "MakeFile", "ie/iexplore.exe"), edge As String = Invoke(Lists, "MakeFile", "edge/msedge.exe")
        f.RegisterExecutable(ie) : f.RegisterExecutable(edge)
        SetS("EdgeExeName", edge) ' as the start finds it; HelpFileName (Internet Explorer) names no file
        SetItem("SelectedEntries", 0, "Width", ExeIndex(ie), "Arguments", ie, "Title", "iexplore")
        Dim store As Object = S("ListFileStoreInstance")
        store.SaveRecords()
        store.LoadRecords()
        Assert.Equal(ExeIndex(edge), Item("SelectedEntries", 0).Width)
        Assert.Equal(edge, Item("SelectedEntries", 0).Arguments)
    End Sub

    <Fact>
    Public Sub ExeWhoseFileWentIsMarkedAtTheNextSave()
        Dim f As Object = Invoke(Lists, "MainWindow")
        Dim exe As String = Invoke(Lists, "MakeFile", "x/kept.exe")
        File.Copy(Path.Combine(HelperFolder, "休止.exe"), exe, True) ' a real exe (its version is read)
        f.RegisterExecutable(exe)
        SetS("AutoSaveEnabled", False) ' as after the start
        Dim store As Object = S("ListFileStoreInstance")
        store.SaveRecords()
        Assert.True(Item("MenuItems", ExeIndex(exe)).IsSelected)
        File.Delete(exe)
        store.SaveRecords()
        Assert.False(Item("MenuItems", ExeIndex(exe)).IsSelected)
        Assert.True(S("TimerInstance").Changed)
    End Sub

    <Fact>
    Public Sub OptionKeepsItsExeWhenAnEarlierExeIsRemoved()
        Dim f As Object = Invoke(Lists, "MainWindow")
        Dim a As String = Invoke(Lists, "MakeFile", "tools/a.exe"), b As String = Invoke(Lists, "MakeFile", "tools/b.exe")
        f.RegisterExecutable(b) : f.RegisterExecutable(a) ' a is selected, before b
        Dim rules As Array = CType(S("ScheduleRules"), Array)
        Dim three As Array = Array.CreateInstance(rules.GetType().GetElementType(), 3)
        Array.Copy(rules, three, Math.Min(rules.Length, 2))
        SetS("ScheduleRules", three)
        ' An option that runs with b, as ResolveItemLinks keeps it (folder index and the EXE's name).
        SetItem("ScheduleRules", 2, "Name", "opt", "IsActive", True, "RetryLimit", ExeIndex(b), "Message", Item("MenuItems", ExeIndex(b)).Path)
        Assert.Equal({"Yes"}, Invoke(Lists, "Answering", CType(Sub() Invoke(f, "RemoveSelectedEntry", f, EventArgs.Empty), Action), New String() {"Yes"}))
        Assert.Equal(1, ExeIndex(b))
        Assert.Equal(1, Item("ScheduleRules", 2).RetryLimit)
    End Sub

    <Fact>
    Public Sub SettingsSavedWithTheLists()
        Dim f As Object = Invoke(Lists, "MainWindow")
        SetS("RetentionDays", 50)
        f.SaveStateAndRefresh()
        For Each timer As String In {"MainTimer", "ClockTimer", "RefreshTimer"}
            Invoke(Lists, "Ctl", f, timer).Enabled = False
        Next
        Dim settings As String = Path.Combine(CStr(GetField(Lists, "Data")), "起動時刻管理設定.dat")
        Assert.Contains(vbCrLf & "50" & vbCrLf, File.ReadAllText(settings, Text.Encoding.Default))
    End Sub
    <Fact>
    Public Sub ImportedOptionAddedWithoutTheSimilarityPrompt()
        Dim f As Object = Invoke(Lists, "MainWindow")
        SetItem("ScheduleRules", 1, "Name", "/演奏秒10 abcdef", "IsActive", False) ' the option in the editor (ReadCount)
        SetS("ReadCount", 1)
        ' The option creator's file: a 短時音楽 record with no file and an option like the one above.
        File.WriteAllLines(Path.Combine(CStr(GetField(Lists, "Data")), "CommandData.dat"), {"✔ 短時音楽", "ファイル指定なし", "/演奏秒20 abcdef", "", "end"}, Text.Encoding.Unicode)
        Dim given As String() = Invoke(Lists, "Answering", CType(Sub() S("SettingsInstance").LoadCommandData(), Action), New String() {"オプションのみ", "新規"})
        Assert.Equal({"オプションのみ"}, given)
        Dim names = CType(S("ScheduleRules"), Array).Cast(Of Object)().Select(Function(rule) CStr(rule.Name))
        Assert.Contains("/演奏秒20 abcdef", names)
        Assert.Contains("/演奏秒10 abcdef", names)
    End Sub

    <Fact>
    Public Sub ItemsRightUnderTheRootKeepTheirPathsWhenMovedPathsAreResolved()
        Dim f As Object = Invoke(Lists, "MainWindow")
        f.RegisterExecutable(Invoke(Lists, "MakeFile", "tools/a.exe")) : f.RegisterItem(Invoke(Lists, "MakeFile", "docs/a.txt"))
        SetItem("MenuItems", 1, "Title", "/a.exe") : SetItem("AlternateMenuItems", 1, "Title", "/a.txt")
        S("TimerInstance").ResolveMovedPaths() ' as the first organising pass after a load calls it
        Assert.Equal({"/a.exe", "/a.txt"}, {Item("MenuItems", 1).Title, Item("AlternateMenuItems", 1).Title})
    End Sub
End Class

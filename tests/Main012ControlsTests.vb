Imports System.ComponentModel
Imports System.Linq
Imports System.Reflection

''' <summary>
''' 起動時刻管理02.exe (012): the main window's controls as a user reaches them: its tab pages, the
''' registration, option and tool buttons, the list menus' details items and the EXE list's scroll,
''' each driven through the control (a click on the window, PerformClick, the control's own event).
''' The main window is the shared one of the process, set up as Main012ListTests and Main012ToolsTests do.
''' </summary>
Public Class Main012ControlsTests
    Implements IDisposable
    Private ReadOnly Lists As New Main012ListTests()
    Private ReadOnly Tools As New Main012ToolsTests()
    Private _moved As Form
    Private _movedFrom As Point

    Public Sub Dispose() Implements IDisposable.Dispose
        If _moved IsNot Nothing Then _moved.Location = _movedFrom ' out of the way of the programs that later tests click
        Lists.Dispose()
    End Sub

    Private Shared Function Ctl(f As Object, name As String) As Object
        Return f.GetType().GetProperty(name, BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.DeclaredOnly).GetValue(f)
    End Function

    ''' <summary>Runs the action while the list tests' answerer answers its dialogs in turn (Main012ListTests.Answering).</summary>
    Private Function Answering(action As Action, ParamArray answers() As String) As String()
        Return CType(Invoke(Lists, "Answering", action, answers), String())
    End Function

    ''' <summary>Shows the main window with the tab page of the button selected, as a user has it before a click.</summary>
    Private Shared Function OnItsPage(f As Object, name As String) As Button
        Dim button As Button = CType(Ctl(f, name), Button)
        CType(f, Form).Show()
        Application.DoEvents() ' an earlier test's click on a tab lands first (else it selects that tab again)
        CType(Ctl(f, "MainTabControl"), TabControl).SelectedTab = CType(button.Parent, TabPage)
        Application.DoEvents()
        Return button
    End Function

    ''' <summary>Clicks the page's tab on the screen, as a user selects it (the tab change's handler runs, as after the start).</summary>
    Private Sub ClickTab(f As Form, page As TabPage)
        Dim tabs As TabControl = CType(Ctl(f, "MainTabControl"), TabControl)
        SetS("AutoSaveEnabled", False)
        If _moved Is Nothing Then _moved = f : _movedFrom = f.Location
        f.Location = Point.Empty ' in view (the list tests' set-up centres it on no screen)
        Dim header As Rectangle = tabs.GetTabRect(tabs.TabPages.IndexOf(page))
        If header.Right > tabs.Width - 40 Then
            tabs.SelectedTab = page ' beyond the tab row's scroll arrows at this size, which bring it into the row
        Else
            Dim p As Point = tabs.PointToScreen(New Point(header.X + header.Width \ 2, header.Y + header.Height \ 2))
            XDo("mousemove " & p.X & " " & p.Y & " click 1")
        End If
        Dim until As Date = Now.AddSeconds(5)
        Do Until tabs.SelectedTab Is page OrElse Now > until
            Application.DoEvents() : Threading.Thread.Sleep(20)
        Loop
        Assert.Same(page, tabs.SelectedTab)
    End Sub

    <Fact>
    Public Sub EachTabPageShowsItsControlsWhenItsTabIsClicked()
        Dim f As Form = CType(Invoke(Tools, "ShownWindow"), Form)
        Dim tabs As TabControl = CType(Ctl(f, "MainTabControl"), TabControl)
        ' ヘルプ, 状態 and 予備保存設定 are tabs of the window, as the tab change's handler compares them
        Assert.Subset(New HashSet(Of Object)(tabs.TabPages.Cast(Of Object)()), New HashSet(Of Object)({Ctl(f, "FirstTabPage2"), Ctl(f, "SecondTabPage2"), Ctl(f, "ThirdTabPage2")}))
        For i As Integer = tabs.TabCount - 1 To 0 Step -1
            Dim page As TabPage = tabs.TabPages(i)
            ClickTab(f, page)
            Assert.NotEqual("", page.Text)
            Assert.True(page.IsHandleCreated AndAlso page.Visible, page.Text)
            For Each c As Control In page.Controls.Cast(Of Control)().Where(Function(shown) shown.Visible)
                Assert.True(c.IsHandleCreated, page.Text & ": " & c.GetType().Name & c.Bounds.ToString())
            Next
        Next
    End Sub

    <Fact>
    Public Sub NamedButtonsHaveACaptionAndAPlaceOnTheirPage()
        Dim f As Object = Invoke(Lists, "MainWindow")
        For Each name As String In {"AddButton", "UpdateButton", "PrimaryAddButton", "SecondaryAddButton", "BrowseExeButton", "BrowseFileButton", "BrowseFolderButton", "DropExeButton", "DropFileButton", "DuplicateCheckButton", "RefreshButton", "ReportButton", "ExeReportButton", "FileReportButton", "LabelReportButton", "ResetButton", "ResetKeepBackupsButton", "HelpButton", "HibernateButton", "RegisterButton"}
            Dim button As Button = CType(Ctl(f, name), Button)
            Assert.NotEqual("", button.Text)
            Assert.IsType(Of TabPage)(button.Parent)
            Assert.Same(Ctl(f, "MainTabControl"), button.Parent.Parent)
            Assert.True(New Rectangle(Point.Empty, button.Parent.Size).Contains(button.Bounds) OrElse CType(button.Parent, TabPage).AutoScroll, name) ' in view, or below where its page scrolls
        Next
        ' The buttons that the tour blinks are those that register.
        Assert.Same(Ctl(f, "AddButton"), Ctl(f, "EmergencyStopButton"))
        Assert.Same(Ctl(f, "UpdateButton"), Ctl(f, "CaptureStopButton"))
        ' 何かしたいですか: in the window's bottom row, shown by its check box.
        Dim combo As ComboBox = CType(Ctl(f, "FourthComboBox"), ComboBox)
        Assert.Same(f, combo.Parent)
        Assert.True(CType(Ctl(f, "PictureBoxRec"), Control).Bottom <= combo.Top) ' below the record list
        CType(Ctl(f, "FourthCheckBox"), CheckBox).Checked = False
        CType(Ctl(f, "FourthCheckBox"), CheckBox).Checked = True
        Assert.True(combo.Visible, "visible")
        Assert.Equal("ラベル決定", CStr(Ctl(f, "MenuItem152").Text))
    End Sub

    <Fact>
    Public Sub NewRecordButtonRegistersAndRefusesAnEmptyOne()
        Dim f As Object = Invoke(Lists, "MainWindow")
        Dim records As Func(Of Integer) = Function() CType(S("SelectedEntries"), Array).Length
        SetS("ClickCount", 0) : SetS("DragStartX", 0) : SetS("ReadyCount", 0) : SetS("ReadCount", 0)
        Invoke(f, "SetTime", Now.AddMinutes(3)) ' the time is set first: the buttons' states follow the editor (UpdateButtonStates)
        Dim before As Integer = records()
        OnItsPage(f, "AddButton").PerformClick()
        Dim notice As Form = Application.OpenForms.Cast(Of Form)().Last(Function(o) o.GetType().Name = "RunNoticeForm")
        Assert.Equal("全内容がないので登録できません", CType(GetField(notice, "_MessageLabel"), Label).Text)
        notice.Close()
        Assert.Equal(before, records())
        SetS("ClickCount", 1) : SetS("OpenCount", 2)
        Invoke(f, "SetTime", Now.AddMinutes(2))
        Assert.Equal({"はい"}, Answering(Sub() OnItsPage(f, "AddButton").PerformClick(), "はい"))
        Assert.Equal(before + 1, records())
        ' 書換登録 changes the selected record's time.
        Dim row As Integer = CInt(S("SelectedRow"))
        Invoke(f, "SetTime", #8:30:00 AM#)
        Assert.Equal({"はい"}, Answering(Sub() OnItsPage(f, "UpdateButton").PerformClick(), "はい"))
        Assert.Equal(before + 1, records())
        Assert.Equal(8, CInt(CType(S("SelectedEntries"), Array).GetValue(CInt(S("SelectedRow"))).UsageCount))
    End Sub

    <Fact>
    Public Sub ExeAndFileMenusDetailsItemsStartTheDetailsProgram()
        Dim f As Object = Invoke(Lists, "MainWindow")
        Dim bin As String = Path.Combine(Path.GetTempPath(), "main012-details-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(bin)
        Dim recorder As String = Path.Combine(bin, "details")
        File.WriteAllText(recorder, "#!/bin/sh" & vbLf & "echo ""$*"" >> '" & recorder & ".args'" & vbLf)
        Process.Start("chmod", "+x '" & recorder & "'").WaitForExit()
        Dim saved As Object = S("FileInfoExeName")
        SetS("FileInfoExeName", recorder)
        Try
            SetS("ClickCount", 1) : SetS("DragStartX", 1)
            For Each pair As String() In {New String() {"EntryContextMenu", "PopupItem04", "MenuItems"}, New String() {"ItemContextMenu", "PopupItem09", "AlternateMenuItems"}}
                Dim target As String = CType(S(pair(2)), Array).GetValue(1).Title
                Invoke(Ctl(f, pair(0)), "OnOpening", New CancelEventArgs()) ' the menu opened over the list
                CType(Ctl(f, pair(1)), ToolStripItem).PerformClick()
                Dim until As Date = Now.AddSeconds(5)
                Do Until File.Exists(recorder & ".args") AndAlso File.ReadAllText(recorder & ".args").Contains(target) OrElse Now > until
                    Threading.Thread.Sleep(50)
                Loop
                Assert.Contains(target, File.ReadAllText(recorder & ".args"))
            Next
        Finally
            SetS("FileInfoExeName", saved)
            Directory.Delete(bin, True)
        End Try
    End Sub
    <Fact>
    Public Sub ExeAndFileRegisteredThroughTheirButtonsDialogs()
        Dim f As Object = Invoke(Lists, "MainWindow")
        Dim work As String = Path.Combine(Path.GetTempPath(), "main012-browse-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(work)
        Try
            For Each pair As String() In {New String() {"BrowseExeButton", "a.exe", "MenuItems"}, New String() {"BrowseFileButton", "a.txt", "AlternateMenuItems"}}
                Dim chosen As String = Path.Combine(work, pair(1))
                File.WriteAllText(chosen, "x")
                Assert.Equal({"DialogForm|" & chosen}, Answering(Sub() OnItsPage(f, pair(0)).PerformClick(), "DialogForm|" & chosen))
                Assert.Contains(chosen, CType(S(pair(2)), Array).Cast(Of Object)().Select(Function(item) CStr(item.Title)))
            Next
        Finally
            Directory.Delete(work, True)
        End Try
    End Sub

    <Fact>
    Public Sub OptionAddButtonsAddBeforeAndAfterOptionsOnce()
        Dim f As Object = Invoke(Lists, "MainWindow")
        Dim rules As Func(Of String()) = Function() CType(S("ScheduleRules"), Array).Cast(Of Object)().Select(Function(r) CStr(r.Name & "|" & r.IsActive)).ToArray()
        For Each pair As String() In {New String() {"ThirdTextBox", "PrimaryAddButton", " /前の例|True"}, New String() {"FourthTextBox", "SecondaryAddButton", " /後の例|False"}}
            CType(Ctl(f, pair(0)), TextBox).Text = pair(2).Split("|"c)(0)
            OnItsPage(f, pair(1)).PerformClick()
            Assert.Contains(pair(2), rules())
            Dim count As Integer = rules().Length
            OnItsPage(f, pair(1)).PerformClick() ' the same text again: refused (with the warning sound)
            Assert.Equal(count, rules().Length)
        Next
    End Sub

    <Fact>
    Public Sub DraggingOnTheExeOptionAndRecordListsScrollsThem()
        Dim f As Object = Invoke(Lists, "MainWindow")
        For i As Integer = 1 To 12
            f.RegisterExecutable(Path.Combine(Path.GetTempPath(), "main012-scroll-" & i & ".exe"))
        Next
        SetS("SelectedEntries", Array.CreateInstance(CType(S("SelectedEntries"), Array).GetType().GetElementType(), 12)) ' twice the record list's six rows
        CType(f, Form).Show()
        ' Each list's drag leaves a step (Offset, ScrollOffset) that ScrollTimer spends on its position until an end.
        For Each pair As String() In {New String() {"EntryListPicture", "ScaleFactor", "Offset"}, New String() {"TimelinePanel", "SnapY", "ScrollOffset"}, New String() {"PictureBoxRec", "SelectedColumn", "HoverIndex"}}
            Dim list As Control = CType(Ctl(f, pair(0)), Control)
            Dim zero As Object = Convert.ChangeType(0, S(pair(1)).GetType())
            SetS(pair(1), zero)
            Invoke(list, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, 50, 100, 0))
            Invoke(list, "OnMouseMove", New MouseEventArgs(MouseButtons.Left, 0, 50, 20, 0)) ' dragged up 80 px
            Invoke(list, "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, 50, 20, 0))
            Dim until As Date = Now.AddSeconds(10)
            Do Until CSng(S(pair(1))) > 0 AndAlso CInt(S(pair(2))) = 0 OrElse Now > until
                Application.DoEvents() : Threading.Thread.Sleep(20)
            Loop
            Assert.True(CSng(S(pair(1))) > 0 AndAlso CInt(S(pair(2))) = 0, pair(0))
            SetS(pair(2), 0) : SetS(pair(1), zero)
        Next
    End Sub
    <Fact>
    Public Sub ClearButtonBelowTheDetailsPageClearsTheBeforeOptionWhenScrolledToAndClicked()
        Dim f As Form = CType(Invoke(Tools, "ShownWindow"), Form)
        f.Location = Point.Empty
        Dim button As Button = OnItsPage(f, "PrimaryClearButton") ' 前クリア, placed below the page's own controls
        Dim page As TabPage = CType(button.Parent, TabPage)
        Assert.Equal("前クリア", button.Text)
        Dim before As TextBox = CType(Ctl(f, "ThirdTextBox"), TextBox)
        before.Text = " /15秒時計"
        page.ScrollControlIntoView(button) : Application.DoEvents()
        Assert.True(page.ClientRectangle.Contains(button.Bounds))
        Dim p As Point = button.PointToScreen(New Point(button.Width \ 2, button.Height \ 2))
        XDo("mousemove " & p.X & " " & p.Y & " click 1")
        Dim until As Date = Now.AddSeconds(5)
        Do Until before.Text = "" OrElse Now > until
            Application.DoEvents() : Threading.Thread.Sleep(50)
        Loop
        Assert.Equal("", before.Text)
        page.AutoScrollPosition = Point.Empty
    End Sub
    <Fact>
    Public Sub RunNowFromTheRecordMenuRunsEachTime()
        Dim f As Object = Invoke(Lists, "MainWindow")
        Dim exe As String = CType(S("MenuItems"), Array).GetValue(1).Title
        File.WriteAllText(exe, "#!/bin/sh" & vbLf & "echo run >> '" & exe & ".runs'" & vbLf)
        Process.Start("chmod", "+x '" & exe & "'").WaitForExit()
        Invoke(Lists, "SetRecord", 0, "Width", 1) ' the record runs the EXE
        Dim runs As Func(Of Integer) = Function() If(File.Exists(exe & ".runs"), File.ReadAllLines(exe & ".runs").Length, 0)
        For i As Integer = 1 To 2
            Threading.Thread.Sleep(2100) ' a run in the same or the next second as the last (this test's or an earlier test's) is skipped, as written
            CType(Ctl(f, "MenuItem21"), ToolStripItem).PerformClick() ' 今すぐ実行
            Dim until As Date = Now.AddSeconds(5)
            Do Until runs() = i OrElse Now > until
                Threading.Thread.Sleep(100)
            Loop
            Assert.Equal(i, runs())
        Next
    End Sub

    <Fact>
    Public Sub SnapshotTabListsTheSavedSettingsAndItsButtonSavesUnderTheNameItOffers()
        Dim f As Form = CType(Invoke(Tools, "SnapshotWindow", CObj(New String() {"first"})), Form)
        f.Show()
        ClickTab(f, CType(Ctl(f, "ThirdTabPage2"), TabPage)) ' 予備保存設定: its selection lists the saved settings (LoadSavedPresets)
        Assert.Contains("first", CType(Ctl(f, "SelectionComboBox"), ComboBox).Items.Cast(Of Object)().Select(Function(o) o.ToString()))
        Dim name As String = Ctl(f, "NameTextBox").Text
        Assert.Equal(Now.ToString("yyyy_MM_dd") & "保存1", name)
        Dim save As Button = CType(Ctl(f, "SixthActionButton"), Button) ' 新規保存
        Assert.Same(Ctl(f, "ThirdTabPage2"), save.Parent)
        Answering(Sub() save.PerformClick(), "Yes")
        Assert.True(File.Exists(Path.Combine(CStr(GetField(Tools, "Data")), "保存設定", name, "起動時刻管理設定.dat")))
    End Sub

    <Fact>
    Public Sub HelpTabShowsItsHintAndTheMouseInItOpensTheText()
        Dim f As Form = CType(Invoke(Tools, "ShownWindow"), Form)
        Ctl(f, "InputTextBox").Text = "簡易説明" ' as the start reads it from 使用Files\簡易説明.txt
        Dim help As Object = S("StartTimeHelpFileName")
        SetS("StartTimeHelpFileName", Path.Combine(MainFolder, "説明書", "起動時刻管理ヘルプ.chm")) ' as the start finds it: the viewer lists its folder
        SetField(f, "_isReadOnly", False)
        ClickTab(f, CType(Ctl(f, "FirstTabPage2"), TabPage))
        Dim hint As Label = CType(Ctl(f, "HelpHintLabel"), Label)
        Assert.Equal("ここをクリックして開く", hint.Text)
        Assert.Same(hint, hint.Parent.GetChildAtPoint(hint.Location + New Size(hint.Width \ 2, hint.Height \ 2))) ' over the text box
        Dim p As Point = hint.PointToScreen(New Point(hint.Width \ 2, hint.Height \ 2))
        XDo("mousemove " & (p.X - 20) & " " & p.Y & " mousemove " & p.X & " " & p.Y)
        Dim viewer As Form = Nothing
        Dim until As Date = Now.AddSeconds(5)
        Do While viewer Is Nothing AndAlso Now < until
            Application.DoEvents() : Threading.Thread.Sleep(20)
            viewer = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(o) o.GetType().Name = "ExplanationForm" AndAlso o.Visible)
        Loop
        Assert.NotNull(viewer)
        Assert.Equal("簡易説明", Ctl(viewer, "DescriptionBox").Text)
        viewer.Close()
        SetField(f, "_isReadOnly", False)
        SetS("StartTimeHelpFileName", help)
    End Sub

    <Fact>
    Public Sub DetailsTabShowsItsRowsInFrontOfTheBlankControlsAtTheirPlaces()
        Dim f As Form = CType(Invoke(Lists, "MainWindow"), Form)
        f.Show()
        Dim page As TabPage = CType(Ctl(f, "MainTabPage"), TabPage)
        ClickTab(f, page)
        For Each name As String In {"FirstDetailTextBox", "SecondDetailTextBox", "ThirdDetailTextBox"}
            Dim row As Control = CType(Ctl(f, name), Control)
            For x As Integer = row.Left + 4 To row.Right - 4 Step 16
                Dim found As Control = page.GetChildAtPoint(New Point(x, row.Top + row.Height \ 2))
                Assert.True(row Is found, name & " at " & x & ": " & found.Name & found.Bounds.ToString())
            Next
        Next
    End Sub

    <Fact>
    Public Sub TaskChooserLiesFreeWhileTheTourIsOff()
        ' The window as it starts with the tour off (nothing then runs the tour check box's branches): the tour's
        ' message line, which lies over 何かしたいですか, shows only while the tour runs.
        Dim shown As Func(Of Object, Boolean) = Function(c) CBool(GetType(Control).GetField("is_visible", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(c)) ' its own flag: the form is not shown
        Using fresh As Form = CType(Activator.CreateInstance(S("MainFormInstance").GetType()), Form)
            Assert.False(CType(Ctl(fresh, "CheckBox"), CheckBox).Checked)
            Assert.False(shown(Ctl(fresh, "Label1")))
            Assert.True(shown(Ctl(fresh, "FourthComboBox")) AndAlso shown(Ctl(fresh, "FourthCheckBox")))
        End Using
    End Sub

    ''' <summary>
    ''' 詳細 selected, a page on which the lists take the mouse at once (on オプション they wait 10 s after its text box),
    ''' and no dialog, popup, menu, loading or viewer, as other tests may leave them.
    ''' </summary>
    Private Shared Sub ListsTakeTheMouse(f As Object)
        CType(Ctl(f, "MainTabControl"), TabControl).SelectedTab = CType(Ctl(f, "MainTabPage"), TabPage)
        For Each shown As String In {"IsDialogShown", "IsPopupShown", "IsMenuShown", "IsItemLoading", "_isReadOnly"}
            SetField(f, shown, False)
        Next
    End Sub

    <Fact>
    Public Sub WheelOverTheExeFileRecordAndOptionListsGivesEachItsScrollStep()
        Dim f As Form = CType(Invoke(Tools, "ShownWindow"), Form)
        ListsTakeTheMouse(f)
        For Each over As String In {"IsTopmostPending", "IsBold", "IsGridVisible", "IsPenDown"} ' the lists' mouse-over flags: no list has the mouse
            SetS(over, False)
        Next
        CType(Ctl(f, "ScrollTimer"), Windows.Forms.Timer).Enabled = False ' the steps stay as the wheel leaves them
        ' The mouse enters each list, the wheel turns one notch down on the window (its MouseWheel), the mouse leaves
        ' (the record list's leave lets the option list, after it in the wheel's order, have the wheel).
        For Each pair As String() In {New String() {"EntryListPicture", "Offset"}, New String() {"ListPanel", "DropIndex"}, New String() {"PictureBoxRec", "HoverIndex"}, New String() {"TimelinePanel", "ScrollOffset"}}
            SetS(pair(1), 0)
            Dim list As Control = CType(Ctl(f, pair(0)), Control)
            Invoke(list, "OnMouseEnter", EventArgs.Empty)
            Invoke(f, "OnMouseWheel", New MouseEventArgs(MouseButtons.None, 0, list.Left + 10, list.Top + 10, -120))
            Assert.True(CInt(S(pair(1))) = 4, pair(0) & ": " & CStr(S(pair(1))) & String.Join(",", {"IsTopmostPending", "IsBold", "IsGridVisible", "IsPenDown"}.Select(Function(n) n & "=" & CStr(S(n)))))
            Invoke(list, "OnMouseLeave", EventArgs.Empty)
            SetS(pair(1), 0)
        Next
        CType(Ctl(f, "ScrollTimer"), Windows.Forms.Timer).Enabled = True
    End Sub

    <Fact>
    Public Sub MovingOverTheRecordListMarksTheRowUnderThePointer()
        Dim f As Object = Invoke(Lists, "MainWindow")
        Dim records As Control = CType(Ctl(f, "PictureBoxRec"), Control)
        ListsTakeTheMouse(f)
        SetS("HoverIndex", 0)
        Invoke(records, "OnMouseEnter", EventArgs.Empty)
        Invoke(records, "OnMouseMove", New MouseEventArgs(MouseButtons.None, 0, 10, records.Height * 5 \ 12, 0)) ' the middle of the third of its six rows
        Assert.Equal(2, GetField(f, "_hoverIndex"))
        Assert.True(S("IsGridVisible"))
        Invoke(records, "OnMouseLeave", EventArgs.Empty)
        Assert.False(S("IsGridVisible"))
    End Sub
End Class

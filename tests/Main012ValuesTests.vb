' Tests, run inside Main012ScheduleTests, that check a value one part of the main window writes is
' read correctly by another part. Each test builds a window with a set number of records through
' WithRecords, adjusts private state with SetState, calls one private method by name through
' Invoke, and then checks the state or what a dialog showed. Dialogs that open modally are
' answered by a timer callback (Answer or AnswerForm). Each timer sits in a Using block around the
' single call that opens its dialog, so it stops before the next step runs.
Imports System.Reflection

Partial Public Class Main012ScheduleTests
    ''' <summary>
    ''' 起動時刻管理02.exe (012): values that one part sets and another reads (issue 26), on the main
    ''' window and lists as Main012ScheduleTests sets them up (its helpers, through this nested class).
    ''' </summary>
    Public Class Main012ValuesTests

        <Fact>
        Public Sub RecordKeepsItsExeWhenANewExeSortsBeforeIt()
            Dim form As Form = WithRecords(2, "memo.txt")
            HelperRecord(1, 2, #7:00:00 AM#)
            ' The new path ends in a.exe, so it is placed ahead of the helper and pushes the
            ' helper to a higher index in MenuItems.
            Dim newExe As String = Path.Combine(Environment.GetEnvironmentVariable("HOME"), "a.exe")   ' sorts before the helper
            File.WriteAllText(newExe, "x")
            ' Registration puts the new EXE at index 1, which the next line checks, so every later
            ' entry moves up by one.
            Assert.True(CBool(Invoke(form, "RegisterExecutable", newExe)))
            Assert.Equal(newExe, ItemField("MenuItems", 1, "Title"))
            ' The record's EXE index is kept in its Width field in SelectedEntries. After the
            ' insert it must follow the helper to its new index, so looking up that index must
            ' still give the helper's title and not a.exe.
            Assert.Equal(Helper, ItemField("MenuItems", CInt(ItemField("SelectedEntries", 1, "Width")), "Title"))
        End Sub

        <Fact>
        Public Sub FileListRowsShowTheNameAndAFoldersKind()
            Dim form As Form = WithRecords(1)
            Dim folder As String = Path.Combine(Environment.GetEnvironmentVariable("HOME"), "docs")
            Directory.CreateDirectory(folder)
            File.WriteAllText(Path.Combine(folder, "memo.txt"), "")
            Assert.True(CBool(Invoke(form, "RegisterItem", folder)))
            Assert.True(CBool(Invoke(form, "RegisterItem", Path.Combine(folder, "memo.txt"))))
            Dim shown As New List(Of String)
            Dim files As Array = DirectCast(GetState("AlternateMenuItems"), Array)
            ' Only rows whose title starts with the folder path are kept: the folder row and the
            ' memo.txt row inside it, so the loop runs twice.
            For Each row As Integer In Enumerable.Range(0, files.Length).Where(Function(i) CStr(ItemField("AlternateMenuItems", i, "Title")).StartsWith(folder))
                SetState("DragStartX", row)   ' the selected row, scrolled to the top: DrawList hands its text on (LaunchCommand)
                ' The scroll offset is the row index times the font size. For example, row 2 with
                ' FontSize 12 gives 24, which puts that row at the top where DrawList treats it as
                ' selected.
                SetState("DragStartY", CSng(row * CInt(GetState("FontSize"))))
                Using picture As New Bitmap(300, 200), g As Graphics = Graphics.FromImage(picture)
                    ' Painting onto a 300×200 bitmap runs DrawList without a visible window. Only
                    ' the text it leaves in LaunchCommand is checked.
                    Invoke(form, "DrawList", form, New PaintEventArgs(g, New Rectangle(0, 0, 300, 200)))
                End Using
                shown.Add(CStr(GetState("LaunchCommand")))
            Next
            ' Sets the scroll offset back to the top so later tests do not start scrolled.
            SetState("DragStartY", 0.0F)
            ' Sorting means the check does not depend on which of the two rows the list holds
            ' first.
            shown.Sort()
            ' The folder row shows its name with a kind suffix, and the file row shows its name
            ' without the .txt extension.
            Assert.Equal({"docs フォルダ", "memo"}, shown.ToArray())
        End Sub

        <Fact>
        Public Sub ConfirmationShowsTheTimeAndOptionsEntered()
            Dim form As Form = WithRecords(1, "memo.txt")
            SetState("ClickCount", 1)
            SetState("DragStartX", 1)
            SetState("OpenCount", 2)   ' 毎日
            Ctl(form, "ThirdTextBox").Text = " /前"
            Ctl(form, "FourthTextBox").Text = " /後"
            Ctl(form, "SecondTextBox").Text = "前ラベル"
            Invoke(form, "SetTime", #8:30:15 AM#)
            Dim shown As String = ""
            Using confirm As Timer = Answer(Function(open)
                                               ' The callback returns False for any other form, so
                                               ' it keeps waiting until the registration
                                               ' confirmation opens.
                                               If open.GetType().Name <> "ScheduleRegistrationForm" Then Return False
                                               For Each label As String In {"NewTimeLabel", "NewOptionLabel", "NewOptionArgsLabel", "NewLabelValueLabel"}
                                                   shown &= DirectCast(GetField(open, "_" & label), Label).Text & "|"
                                               Next
                                               ' Answering No ends the confirmation, so
                                               ' RegisterNewEntry can return after the labels have
                                               ' been read.
                                               DirectCast(GetField(open, "_NoButton"), Button).PerformClick()
                                               Return True
                                           End Function)
                Invoke(form, "RegisterNewEntry")
            End Using
            ' Expected labels: the repeat kind followed by a zero-padded HH:mm:ss time, then both
            ' option texts wrapped in double quotes with their leading space kept, then the label
            ' exactly as typed.
            Assert.Equal("毎日 08:30:15|"" /前""|"" /後""|前ラベル|", shown)
        End Sub

        <Fact>
        Public Sub RewriteConfirmationMarksOnlyTheOptionThatTheEditorChanged()
            Dim form As Form = WithRecords(2, "memo.txt")
            ' The stored record already has the options " /前" and " /後", and the editor is
            ' compared against them.
            HelperRecord(1, 2, #7:00:00 AM#, "IconFilePath", " /前", "Category", " /後")
            ' SelectedRow 1 picks the helper record as the one to rewrite.
            SetState("SelectedRow", 1) : SetState("ClickCount", 1) : SetState("DragStartX", 1) : SetState("OpenCount", 2)
            Invoke(form, "SetTime", #8:30:00 AM#)
            Ctl(form, "ThirdTextBox").Text = " /前"
            ' The third box matches the stored value, but the fourth box changes " /後" to " /新".
            Ctl(form, "FourthTextBox").Text = " /新"
            Dim red As String = ""
            Using confirm As Timer = Answer(Function(open)
                                               If open.GetType().Name <> "ScheduleRegistrationForm" Then Return False
                                               For Each label As String In {"NewOptionLabel", "NewOptionArgsLabel"}
                                                   red &= (DirectCast(GetField(open, "_" & label), Label).ForeColor = Color.Red) & "|"
                                               Next
                                               DirectCast(GetField(open, "_NoButton"), Button).PerformClick()
                                               Return True
                                           End Function)
                Invoke(form, "OpenEditor")
            End Using
            ' Only the changed option label turns red, which gives False then True.
            Assert.Equal("False|True|", red)
        End Sub

        <Fact>
        Public Sub RecordListKeepsItsOrderAfterARegistration()
            Dim form As Form = WithRecords(3, "memo.txt")
            ' Two records at 9:00 and 7:00, followed by an 8:00 registration, force the new record
            ' to land between them in display order.
            HelperRecord(1, 2, #9:00:00 AM#)
            HelperRecord(2, 2, #7:00:00 AM#)
            SetState("ClickCount", 1)
            SetState("OpenCount", 2)
            Invoke(form, "SetTime", #8:00:00 AM#)
            Using answer As Timer = AnswerForm("ScheduleRegistrationForm", "YesButton")
                Invoke(form, "RegisterNewEntry")
            End Using
            ' The display order (WindowBoundsList's HeightValue, position to record) names each record once.
            Dim order As New List(Of Integer)
            For i As Integer = 0 To RecordCount() - 1
                order.Add(CInt(ItemField("WindowBoundsList", i, "HeightValue")))
            Next
            order.Sort()
            ' Sorting the HeightValue entries and comparing them with 0..3 checks that they still
            ' form a permutation after the insert, wherever the 8:00 record went.
            Assert.Equal({0, 1, 2, 3}, order.ToArray())
        End Sub

        <Fact>
        Public Sub ResumeRecordRunsOnceAfterAResume()
            Dim form As Form = WithRecords(2, "memo.txt")
            File.WriteAllText(Path.Combine(AppData(), "TestFile.Flag"), "")   ' each run of the helper answers its start test and ends
            HelperRecord(1, 11, #12:00:02 AM#)   ' 休止後 0:02
            ' A warning marked as sent at the current time is the state this test uses for the
            ' moment just after a resume.
            SetState("IsWarningSent", True)
            SetState("WarningStartTime", Now)
            Invoke(form, "RefreshSchedule3")
            ' Assert.Single fails on no start and also on two or more starts. So it checks both
            ' that the resume record ran and that it did not repeat within the ticks that Ticks
            ' drives.
            Assert.Single(Ticks(form, 16, "休止.exe", Environment.GetEnvironmentVariable("HOME")))
        End Sub

        <Fact>
        Public Sub ViewerOptionManualOpensAfterYes()
            Dim form As Form = Started()
            SetState("ViewerCommandExeName", "true")   ' the viewer's option program, which the job starts after the manual
            ' The window's visibility is saved so the Finally block can restore it whatever the
            ' launch did.
            Dim visible As Boolean = form.Visible
            SetProgramPath(Path.Combine(MainFolder, "起動時刻管理02.exe"))   ' the built main folder, whose 説明書 the build fills
            Try
                Answering(Sub() Invoke(form, "OpenHelpOrLaunchViewer"), DialogResult.Yes)
                ' Last picks the most recently opened manual window, in case an earlier one is
                ' still open.
                Dim manual As Form = Application.OpenForms.Cast(Of Form)().Last(Function(o) o.GetType().Name = "ExplanationForm")
                Assert.Equal("※半透明Viewerのオプション一覧_説明書", manual.Text)
                manual.Close()
            Finally
                ' Called without arguments, SetProgramPath puts back the program path that the
                ' test changed above.
                SetProgramPath()
                ' These flags and the first menu item are reset so that whatever the viewer launch
                ' changed does not carry into later tests on the shared window.
                For Each launched As String In {"_isReadOnly", "IsBusy", "HiddenForLaunch", "_isLaunched"}
                    SetField(form, launched, False)
                Next
                DirectCast(GetField(form, "_MenuItem01"), ToolStripItem).Enabled = True
                form.Visible = visible
            End Try
        End Sub

        <Fact>
        Public Sub FileUsedByARecordIsNotOfferedForRemoval()
            Dim form As Form = WithRecords(2, "memo.txt")
            ' The record's WorkingFolder is the title of file item 1, so that file counts as used
            ' by a record.
            HelperRecord(1, 2, #7:00:00 AM#, "Height", 1, "WorkingFolder", ItemField("AlternateMenuItems", 1, "Title"))
            Invoke(GetState("TimerInstance"), "RebuildSortOrder")   ' counts each item's records, as after a load or a registration
            ' Selects file row 1, the file the record uses, before the item menu opens.
            SetState("DragStartX", 1)
            Raise(Ctl(form, "ItemContextMenu"), "OnOpening", New ComponentModel.CancelEventArgs())
            ' The remove item is disabled, and menu item 05 explains what must be cleared first.
            Assert.False(DirectCast(GetField(form, "_RemoveFromListMenuItem"), ToolStripItem).Enabled)
            Assert.Equal("時刻登録から消去しないと", DirectCast(GetField(form, "_MenuItem05"), ToolStripItem).Text)
        End Sub

        <Fact>
        Public Sub RecordsFileStaysAFileWhenTheSelectedExeTakesIt()
            Dim form As Form = WithRecords(2, "memo.txt")
            ' The record's file is stored split in two, with "memo" in Path and ".txt" in
            ' HotkeyText.
            HelperRecord(1, 2, #7:00:00 AM#, "Height", 1, "Path", "memo", "HotkeyText", ".txt")
            SetState("ClickCount", 0)
            Invoke(form, "UpdateFilterFlags")   ' no EXE selected: the file list marks every file as taken
            Invoke(GetState("TimerInstance"), "BuildDisplayLabels")
            ' The file column must still show the joined name memo.txt even when every file is
            ' marked as taken.
            Assert.Equal("memo.txt", ItemField("SelectedEntries", 1, "ShortcutName"))   ' the record list's file column
        End Sub
    End Class
End Class

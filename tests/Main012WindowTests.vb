Imports System.Linq
Imports System.Reflection

''' <summary>
''' 起動時刻管理02.exe (012): the window's 大 size preset, the tray icon's menu, the helper manuals and the
''' navigation tour, driven in this process through the main window that Main012ToolsTests shows.
''' </summary>
Public Class Main012WindowTests
    Private ReadOnly Tools As New Main012ToolsTests()

    Private Shared Function Ctl(f As Object, name As String) As Object
        Return f.GetType().GetProperty(name, BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic).GetValue(f)
    End Function

    <Fact>
    Public Sub LargeSizePresetFillsTheWorkingAreaWidth()
        Dim f As Form = CType(Invoke(Tools, "ShownWindow"), Form)
        Invoke(f, "ResetBaseSize") ' as MainForm2's load
        Invoke(f, "ShowCentered") ' as the start: the window's limits within the working area
        Try
            CType(Ctl(f, "CheckBox4"), CheckBox).Checked = True ' 大
            Application.DoEvents()
            Assert.Equal(CInt(S("WorkAreaWidth")), f.Width)
            Dim scale As Single = CSng(CObj(f).ScaleFactor)
            Assert.True(scale > 1)
            Assert.Equal(CInt(79 * scale), CType(Ctl(f, "HeaderLabel"), Label).Width) ' the layout follows
            Assert.False(CType(Ctl(f, "CheckBox4"), CheckBox).Checked) ' a momentary button
        Finally
            CObj(f).ScaleFactor = 1.0F : Invoke(f, "ApplyScaledLayout") ' the design scale for other tests
        End Try
    End Sub

    <Fact>
    Public Sub SmallWindowRestoresTheMainWindowAtTheStartSize()
        Dim f As Form = CType(Invoke(Tools, "ShownWindow"), Form)
        Invoke(f, "ResetBaseSize") ' as MainForm2's load
        Invoke(f, "ShowCentered") ' the start sizes the window
        Dim start As Size = f.Size
        Try
            f.Size = New Size(start.Width \ 2, start.Height \ 2) ' as openbox mapped it again: its size during the load
            Dim forms As Object = f.GetType().Assembly.GetType("App.My.MyProject").GetProperty("Forms", BindingFlags.Static Or BindingFlags.NonPublic).GetValue(Nothing)
            Dim small As Form = CType(forms.GetType().GetProperty("MainForm").GetValue(forms), Form)
            GetType(Control).GetMethod("OnGotFocus", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(small, {EventArgs.Empty}) ' the small window clicked
            Assert.Equal(start, f.Size)
        Finally
            CObj(f).ScaleFactor = 1.0F : Invoke(f, "ApplyScaledLayout") ' the design scale for other tests
        End Try
    End Sub

    <Fact>
    Public Sub TrayMenuStopsContinuesOpensTheWindowAndExits()
        Dim f As Form = CType(Invoke(Tools, "ShownWindow"), Form)
        Invoke(New Main012ListTests(), "StartedTaskbarForm") ' the items show the taskbar form too, as the start left it
        Dim menu As ContextMenuStrip = CType(Ctl(f, "TrayMenu"), ContextMenuStrip)
        f.GetType().GetMethod("ShowContextMenu", BindingFlags.Instance Or BindingFlags.NonPublic, Nothing, {GetType(Object), GetType(EventArgs)}, Nothing).
            Invoke(f, {Ctl(f, "MenuButton"), EventArgs.Empty}) ' MenuButton.Click
        Assert.True(menu.Visible)
        Dim item As Func(Of String, ToolStripItem) = Function(text) menu.Items.Cast(Of ToolStripItem)().Single(Function(i) i.Text = text)
        item("機能停止").PerformClick()
        Assert.False(f.Visible)
        Assert.False(CType(Ctl(f, "ClockTimer"), Windows.Forms.Timer).Enabled)
        item("継続").PerformClick()
        Assert.True(f.Visible)
        Assert.True(CType(Ctl(f, "ClockTimer"), Windows.Forms.Timer).Enabled)
        Using wm As New WindowManager()
            f.WindowState = FormWindowState.Minimized
            Assert.True(WindowManager.WaitFor(Function() f.WindowState = FormWindowState.Minimized))
            item("開く").PerformClick()
            Assert.True(WindowManager.WaitFor(Function() f.WindowState = FormWindowState.Normal))
        End Using
        ' 終了 ends the process (End), so its handler is checked, not run: the exit handler of ExitMenuItem.
        Dim exitItem As ToolStripItem = item("終了")
        Dim handlers As ComponentModel.EventHandlerList = CType(GetType(ComponentModel.Component).GetProperty("Events", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(exitItem), ComponentModel.EventHandlerList)
        Dim click As [Delegate] = handlers(GetType(ToolStripItem).GetField("ClickEvent", BindingFlags.Static Or BindingFlags.NonPublic).GetValue(Nothing))
        Assert.Equal({"OnFormClosing"}, click.GetInvocationList().Select(Function(d) d.Method.Name))
    End Sub

    <Fact>
    Public Sub HelperManualOpensFromTheManualsFolderAndItsChooserOpensAnother()
        Dim f As Object = Invoke(Tools, "RecorderWindow")
        Dim items As Array = CType(S("MenuItems"), Array)
        Dim timer As ValueType = CType(items.GetValue(1), ValueType) ' (an Object would be a copy)
        timer.GetType().GetField("Title").SetValue(timer, S("SimpleTimerExeName")) ' the selected EXE is 簡易タイマー
        items.SetValue(timer, 1)
        SetField(f, "_isReadOnly", False)
        Dim help As Object = S("StartTimeHelpFileName")
        SetProgramPath(Path.Combine(MainFolder, "起動時刻管理02.exe")) ' the program's folder, where its 説明書 ships
        SetS("StartTimeHelpFileName", Path.Combine(MainFolder, "説明書", "起動時刻管理ヘルプ.chm")) ' as the start finds it
        Try
            Invoke(f, "PrepareMenuDetails", Ctl(f, "EntryContextMenu"), New System.ComponentModel.CancelEventArgs()) ' the EXE menu opens
            CType(Ctl(f, "FifthMenuItem"), ToolStripMenuItem).PerformClick()
            Dim shown As Form = Application.OpenForms.Cast(Of Form).Last(Function(o) o.GetType().Name = "ExplanationForm")
            Try
                Dim text As TextBox = CType(Ctl(shown, "DescriptionBox"), TextBox)
                Assert.Equal("＿簡易タイマー_説明書", shown.Text)
                Assert.Equal("＿簡易タイマー_説明書", text.Text.Trim())
                CType(Ctl(shown, "ItemSelector"), ComboBox).SelectedItem = "＿休止_説明書" ' the chooser of the manuals
                Assert.Equal("＿休止_説明書", text.Text.Trim())
            Finally
                shown.Close()
            End Try
        Finally
            SetProgramPath()
            SetS("StartTimeHelpFileName", help)
        End Try
    End Sub

    <Fact>
    Public Sub TourBlinksTheControlOfItsStepAndClearsItAtTheEnd()
        Dim f As Form = CType(Invoke(Tools, "ShownWindow"), Form)
        Dim timer As Windows.Forms.Timer = CType(Ctl(f, "RefreshTimer"), Windows.Forms.Timer)
        Dim tour As CheckBox = CType(Ctl(f, "CheckBox"), CheckBox)
        Dim button As Button = CType(Ctl(f, "FifteenthButton"), Button)
        Dim colours As New HashSet(Of Color)
        Dim watch = Sub(seconds As Double)
                        Dim until As Date = Now.AddSeconds(seconds)
                        Do While Now < until
                            Application.DoEvents() : colours.Add(button.BackColor) : Threading.Thread.Sleep(50)
                        Loop
                    End Sub
        timer.Enabled = True ' as the start leaves it
        Try
            tour.Checked = True
            SetS("RepeatLimit", 8) ' a step that points at FifteenthButton
            watch(3)
            Assert.Contains(Color.Yellow, colours)
            Assert.Contains(Color.Red, colours)
            SetS("RepeatLimit", 22) ' the last step, as it ends the tour
            tour.Checked = False
            watch(1)
            Assert.Equal(Control.DefaultBackColor, button.BackColor)
        Finally
            timer.Enabled = False
            SetS("RepeatLimit", 0)
        End Try
    End Sub

    ''' <summary>
    ''' The first start (as its own process) offers the tour; accepted (the start test's helper answers Yes),
    ''' the main window is fitted to the working area's width (FitToFullSize), not left at its first size.
    ''' </summary>
    <Fact>
    Public Sub AcceptedTourOfferOfTheFirstStartFitsTheWindowToTheScreenWidth()
        Dim area As Integer = Screen.PrimaryScreen.WorkingArea.Width
        Dim fitted As Func(Of Boolean) =
            Function() Main012StartTests.Windows().Exists(
                Function(w) w.Value = "EXE起動時刻管理" AndAlso Main012StartTests.WindowWidth(w.Key) > area * 0.95 AndAlso Main012StartTests.WindowWidth(w.Key) <= area)
        Dim p As Process = Main012StartTests.RunUntil(NewHome(), fitted)
        p.Kill()
        p.WaitForExit()
    End Sub
End Class

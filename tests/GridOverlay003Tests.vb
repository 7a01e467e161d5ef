Imports System.Linq
Imports GridOverlay

''' <summary>方眼紙表示1.exe (003_GridOverlay).</summary>
Public Class GridOverlay003Tests
    Private ReadOnly Exe As String = Path.Combine(HelperFolder, "方眼紙表示1.exe")

    ''' <summary>The settings window as the program starts it (Load runs), on a fresh HOME.</summary>
    Private Function StartGrid() As MainForm
        NewHome()
        AppState.GridLineColor = Color.LightGray : AppState.GridAccentColor = Color.Gray : AppState.WorkAreaOnly = True
        AppState.GridForm = New GridOverlayForm() : AppState.CoordinateForm = New CursorCoordinateForm()
        Dim form As New MainForm()
        form.Show()
        Return form
    End Function

    Private Sub Finish(form As MainForm)
        CType(form.CoordinateCheckBox, CheckBox).Checked = False
        form.SingleInstanceMutex.ReleaseMutex()
        form.Dispose()
        AppState.GridForm.Dispose() : AppState.CoordinateForm.Dispose()
        Application.DoEvents()          ' their windows go now, not under a later test's clicks or keys
    End Sub

    ''' <summary>A test's steps on the settings window that StartGrid opens, then Finish.</summary>
    Private Sub OnGrid(steps As Action(Of MainForm))
        Dim form As MainForm = StartGrid()
        Try
            steps(form)
        Finally
            Finish(form)
        End Try
    End Sub

    ''' <summary>Moves a scroll bar as its user does: its value, then its Scroll handler.</summary>
    Private Shared Sub Scroll(form As MainForm, handler As String, bar As HScrollBar, value As Integer)
        bar.Value = value
        Invoke(form, handler, bar, New ScrollEventArgs(ScrollEventType.ThumbPosition, value))
    End Sub

    Private Function Pixel(x As Integer, y As Integer) As Integer
        Return AppState.GridBitmap.GetPixel(x, y).ToArgb()
    End Function

    <Fact>
    Public Sub StartDrawsPitch20Division5GridOverTheWorkArea()
        OnGrid(Sub(form)
            Dim area As Rectangle = Screen.PrimaryScreen.WorkingArea
            Assert.Equal(area.Width + 1, AppState.GridBitmap.Width)
            Assert.Equal(area.Height + 1, AppState.GridBitmap.Height)
            Assert.Equal(Color.Gray.ToArgb(), Pixel(100, 510))       ' every 5th line is a division line
            Assert.Equal(Color.LightGray.ToArgb(), Pixel(120, 510))  ' the others, every 20 px
            Assert.Equal(0, AppState.GridBitmap.GetPixel(110, 510).A) ' see-through between them
            Assert.NotNull(AppState.GridForm.GridPictureBox.Image)
            Assert.Equal(0.5, AppState.GridForm.Opacity, 2)
        End Sub)
    End Sub

    <Fact>
    Public Sub ShowCheckBoxShowsAndHidesTheGrid()
        OnGrid(Sub(form)
            form.GridCheckBox.Checked = False
            Assert.False(AppState.GridForm.Visible)
            form.GridCheckBox.Checked = True
            Assert.True(AppState.GridForm.Visible)
        End Sub)
    End Sub

    <Fact>
    Public Sub FullScreenModeSizesTheGridToTheScreen()
        OnGrid(Sub(form)
            form.WorkAreaCheckBox.Checked = False
            Assert.False(AppState.WorkAreaOnly)
            Assert.Equal(Screen.PrimaryScreen.Bounds.Width + 1, AppState.GridBitmap.Width)
            Assert.Equal(0, AppState.GridForm.Left)
            Assert.Equal(Color.Gray.ToArgb(), Pixel(100, 510))
            form.WorkAreaCheckBox.Checked = True
            Assert.True(AppState.WorkAreaOnly)
            Assert.Equal(Screen.PrimaryScreen.WorkingArea.Width + 1, AppState.GridBitmap.Width)
        End Sub)
    End Sub

    <Fact>
    Public Sub LinePitchBySpinBoxAndScrollBar()
        OnGrid(Sub(form)
            form.WidthUpDown.Value = 50
            Assert.Equal(50, form.WidthScrollBar.Value)
            Assert.Equal(25D, form.ThicknessUpDown.Maximum)         ' thickness up to half the pitch
            Assert.Equal(Color.Gray.ToArgb(), Pixel(250, 510))
            Assert.Equal(Color.LightGray.ToArgb(), Pixel(50, 510))
            Scroll(form, "HScrollBar幅_Scroll", form.WidthScrollBar, 30)
            Assert.Equal(30D, form.WidthUpDown.Value)
            Assert.Equal(Color.Gray.ToArgb(), Pixel(150, 510))
        End Sub)
    End Sub

    <Fact>
    Public Sub DivisionBySpinBoxAndScrollBar()
        OnGrid(Sub(form)
            form.DivisionWidthUpDown.Value = 2
            Assert.Equal(2, form.DivisionScrollBar.Value)
            Assert.Equal(Color.Gray.ToArgb(), Pixel(40, 510))
            Scroll(form, "HScrollBar区切り幅_Scroll", form.DivisionScrollBar, 3)
            Assert.Equal(3D, form.DivisionWidthUpDown.Value)
            Assert.Equal(Color.Gray.ToArgb(), Pixel(60, 510))
            Assert.Equal(Color.LightGray.ToArgb(), Pixel(40, 510))
        End Sub)
    End Sub

    <Fact>
    Public Sub ThicknessBySpinBoxAndScrollBar()
        OnGrid(Sub(form)
            Assert.Equal(0, AppState.GridBitmap.GetPixel(101, 510).A)
            form.ThicknessUpDown.Value = 3
            Assert.Equal(3, form.ThicknessScrollBar.Value)
            Assert.Equal(Color.Gray.ToArgb(), Pixel(101, 510))
            Scroll(form, "HScrollBar太さ_Scroll", form.ThicknessScrollBar, 1)
            Assert.Equal(1D, form.ThicknessUpDown.Value)
            Assert.Equal(0, AppState.GridBitmap.GetPixel(101, 510).A)
        End Sub)
    End Sub

    <Fact>
    Public Sub OpacityBySpinBoxAndScrollBar()
        OnGrid(Sub(form)
            form.OpacityUpDown.Value = 80
            Assert.Equal(80, form.OpacityScrollBar.Value)
            Assert.Equal(0.8, AppState.GridForm.Opacity, 2)
            Scroll(form, "HScrollBar透明度_Scroll", form.OpacityScrollBar, 30)
            Assert.Equal(30D, form.OpacityUpDown.Value)
            Assert.Equal(0.3, AppState.GridForm.Opacity, 2)
        End Sub)
    End Sub

    <Fact>
    Public Sub LineAndDivisionColoursByDialog()
        OnGrid(Sub(form)
            form.LineColorDialog.Color = Color.Red
            AnswerSoon(DialogResult.OK)
            form.LineColorButton.PerformClick()
            Assert.Equal(Color.Red.ToArgb(), Pixel(120, 510))
            Assert.Equal(Color.Red.ToArgb(), form.LineColorButton.BackColor.ToArgb())
            form.DivisionColorDialog.Color = Color.Blue
            AnswerSoon(DialogResult.OK)
            form.DivisionColorButton.PerformClick()
            Assert.Equal(Color.Blue.ToArgb(), Pixel(100, 510))
            Assert.Equal(Color.Blue.ToArgb(), form.DivisionColorButton.BackColor.ToArgb())
        End Sub)
    End Sub

    <Fact>
    Public Sub WorkAreaChangeResizesAndRedraws()
        OnGrid(Sub(form)
            AppState.LastWorkAreaWidth = 640      ' the work area as it was before a change
            AppState.GridBitmap = New Bitmap(10, 10)
            Invoke(form, "Timer1_Tick", form, EventArgs.Empty)
            Dim area As Rectangle = Screen.PrimaryScreen.WorkingArea
            Assert.Equal(area.Width, AppState.LastWorkAreaWidth)
            Assert.Equal(area.Width + 1, AppState.GridBitmap.Width)
            Assert.Equal(Color.Gray.ToArgb(), Pixel(100, 510))
        End Sub)
    End Sub

    <Fact>
    Public Sub CoordinateTagFollowsThePointer()
        Dim form As MainForm = StartGrid()
        Try
            form.CoordinateCheckBox.Checked = True
            Assert.True(AppState.CoordinateForm.PollTimer.Enabled)
            XDo("mousemove 300 400")
            Invoke(AppState.CoordinateForm, "移動", form, EventArgs.Empty)
            Assert.Equal("座標(300,400)", AppState.CoordinateForm.CoordinateLabel.Text)
            Assert.Equal(302, AppState.CoordinateForm.Left)
            Assert.True(AppState.CoordinateForm.Visible)
            form.CoordinateCheckBox.Checked = False
            Assert.False(AppState.CoordinateForm.PollTimer.Enabled)
            Assert.False(AppState.CoordinateForm.Visible)
        Finally
            Finish(form)
            XDo("mousemove 640 512")        ' back where the display starts it, for later tests
        End Try
    End Sub

    <Fact>
    Public Sub CloseMinimizesAndMenusPause()
        Using New WindowManager()
            Dim form As MainForm = StartGrid()
            Try
                form.WindowState = FormWindowState.Normal
                Invoke(form, "Button閉じる_Click", form, EventArgs.Empty)
                Assert.True(WindowManager.WaitFor(Function() form.WindowState = FormWindowState.Minimized))
                Assert.True(AppState.GridForm.Visible)
                Invoke(form, "Form1_MenuStart", form, EventArgs.Empty)
                Assert.True(AppState.IsPaused)
                Invoke(form, "Form1_MenuComplete", form, EventArgs.Empty)
                Assert.False(AppState.IsPaused)
            Finally
                Finish(form)
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub ExitButtonEndsTheProgram()
        Dim home As String = NewHome()
        Dim others As List(Of String) = WindowsNamed("終了") ' this process's (012's C終了)
        Using p As Process = StartExe(Exe, "", home)
            Try
                Threading.Thread.Sleep(5000)
                Assert.False(p.HasExited)
                Dim until As Date = Now.AddSeconds(20)
                Do                                              ' again where a loaded display was not up yet or lost the click
                    XDo("windowraise " & FindWindow("方眼紙表示"))  ' above the grid, which is not click-through here
                    XDo("mousemove --window " & FindWindow("終了", others) & " 10 10 click 1")
                Loop Until p.WaitForExit(5000) OrElse Now > until
                Assert.True(p.HasExited, "終了 ends the program")
            Finally
                If Not p.HasExited Then p.Kill()
                XDo("mousemove 640 512")    ' back where the display starts it, for later tests
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub SelfTestAnswersWithItsExeName()
        Assert.Equal("方眼紙表示1.exe", SelfTestAnswer(Exe, NewHome()).Trim())
    End Sub
End Class

''' <summary>
''' A window manager (openbox) on the test display for as long as this lives: without one, X has
''' no minimized state, and Mono reports a minimized form as Normal.
''' </summary>
Friend Class WindowManager
    Implements IDisposable
    Private ReadOnly _wm As Process = Process.Start(New ProcessStartInfo("openbox") With {.UseShellExecute = False, .RedirectStandardError = True})

    Public Sub New()
        Threading.Thread.Sleep(1500)
    End Sub

    ''' <summary>Lets the forms take in the window manager's answers until the condition holds (5 s at most).</summary>
    Public Shared Function WaitFor(condition As Func(Of Boolean)) As Boolean
        Dim until As Date = Now.AddSeconds(5)
        Do Until condition() OrElse Now > until
            Application.DoEvents()
            Threading.Thread.Sleep(50)
        Loop
        Return condition()
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        If Not _wm.HasExited Then _wm.Kill()    ' it ends at once where another one runs
        _wm.WaitForExit()
        _wm.Dispose()
    End Sub
End Class

''' <summary>Answers dialogs and message boxes of the forms under test, as a person would, from another thread.</summary>
Friend Module Dialogs
    ''' <summary>
    ''' Waits (10 s at most each) for the next modal windows of Windows Forms itself (message boxes,
    ''' colour or folder dialogs) to open on the UI thread, one after another, and closes each with
    ''' its answer.
    ''' </summary>
    Public Sub AnswerSoon(ParamArray answers() As DialogResult)
        Dim t As New Threading.Thread(Sub()
                                          Dim answered As Form = Nothing
                                          For Each answer As DialogResult In answers
                                              Dim until As Date = Now.AddSeconds(10)
                                              Do While Now < until
                                                  Threading.Thread.Sleep(100)
                                                  Try
                                                      For Each f As Form In Application.OpenForms
                                                          If f.Modal AndAlso f.Visible AndAlso f IsNot answered AndAlso f.GetType().Assembly Is GetType(Form).Assembly Then
                                                              f.BeginInvoke(New MethodInvoker(Sub() f.DialogResult = answer))
                                                              answered = f
                                                              until = Now
                                                              Exit For
                                                          End If
                                                      Next
                                                  Catch ex As InvalidOperationException
                                                  End Try
                                              Loop
                                          Next
                                      End Sub)
        t.IsBackground = True
        t.Start()
    End Sub

    ''' <summary>
    ''' The X window of a control or form by its caption (xdotool's own name search misses Japanese names),
    ''' leaving out the given ones: windows of the same name that were up before the program started.
    ''' </summary>
    Public Function FindWindow(caption As String, Optional others As IEnumerable(Of String) = Nothing) As String
        Return If(WindowsNamed(caption).Except(If(others, New String() {})).FirstOrDefault(), "")
    End Function
End Module

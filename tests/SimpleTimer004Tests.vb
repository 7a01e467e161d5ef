' Tests for the timer program, run two ways. In-process tests take the program's default
' KitchenTimerForm from its My.Forms collection through WithTimer, set controls and private
' members through the shared helpers, and pump messages so the form's own timers fire. Process
' tests start the exe under a fresh home folder, wait, and read the display's window titles
' through xdotool to see which texts and buttons are up. WithTimer must surround every in-process
' test so that each one gets a new form with its timer stopped.
Imports System.Reflection
Imports App.Forms

''' <summary>簡易タイマー.exe (004_App).</summary>
Public Class SimpleTimer004Tests
    Private ReadOnly Exe As String = Path.Combine(HelperFolder, "簡易タイマー.exe")

    ''' <summary>
    ''' Shows KitchenTimerForm as the program does (its default instance, which ReminderForm also
    ''' reads), runs the test, then stops its timer and frees its single-instance mutex.
    ''' </summary>
    Private Sub WithTimer(test As Action(Of KitchenTimerForm))
        ' Only the setup this call does is needed; the folder path it returns is not used here.
        NewHome()
        ' The non-public static Forms property of App.My.MyProject is the collection the program
        ' itself uses, so the form got from it is the same instance ReminderForm reads.
        Dim forms As Object = GetType(KitchenTimerForm).Assembly.GetType("App.My.MyProject").GetProperty("Forms", BindingFlags.Static Or BindingFlags.NonPublic).GetValue(Nothing)
        ' Reading the property creates the default instance if there is none yet.
        Dim form As KitchenTimerForm = CType(CallByName(forms, "KitchenTimerForm", CallType.Get), KitchenTimerForm)
        Try
            form.Show()
            test(form)
        Finally
            ' This runs even when an assertion has failed, so no tick of this form reaches the
            ' next test.
            form.TickTimer.Enabled = False
            form.SingleInstanceMutex.ReleaseMutex()
            form.SingleInstanceMutex.Close()
            ' Setting a My.Forms default instance to Nothing disposes it, so the next read creates
            ' a new form.
            CallByName(forms, "KitchenTimerForm", CallType.Set, New Object() {Nothing})
        End Try
    End Sub

    ''' <summary>Lets the form's timers run for the given time.</summary>
    Private Sub Pump(milliseconds As Integer)
        Dim watch As Stopwatch = Stopwatch.StartNew()
        ' DoEvents dispatches the pending timer messages on this thread; the 20 ms sleep keeps the
        ' loop from spinning, so the wait can overshoot by about one sleep.
        Do While watch.ElapsedMilliseconds < milliseconds
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Loop
    End Sub

    <Fact>
    Public Sub StartsAtTenMinutesAndEachPresetSetsItsTime()
        WithTimer(
            Sub(form)
                Assert.Equal("10:00", form.TimeLabel.Text)
                Assert.Equal(3774L, New FileInfo(Path.Combine(AppData(), "Galrero", "DragDrop", "icon10.ico")).Length)
                Dim presets As New Dictionary(Of RadioButton, String) From {
                    {form.ThirtySecondRadio, "0:30"}, {form.OneMinuteRadio, "1:00"}, {form.ThreeMinuteRadio, "3:00"},
                    {form.FiveMinuteRadio, "5:00"}, {form.FifteenMinuteRadio, "15:00"}, {form.ThirtyMinuteRadio, "30:00"},
                    {form.OneHourRadio, "1:00:00"}, {form.NinetyMinuteRadio, "1:30:00"}, {form.TwoHourRadio, "2:00:00"},
                    {form.ThreeHourRadio, "3:00:00"}, {form.TenMinuteRadio, "10:00"}}
                ' Each check changes the label at once. Ten minutes comes last, which leaves the
                ' form on its starting preset.
                For Each preset As KeyValuePair(Of RadioButton, String) In presets
                    preset.Key.Checked = True
                    Assert.Equal(preset.Value, form.TimeLabel.Text)
                Next
            End Sub)
    End Sub

    <Fact>
    Public Sub CustomSecondsCarryIntoMinutesAndClockTimeCountsToTheTarget()
        WithTimer(
            Sub(form)
                form.CustomTimeRadio.Checked = True
                Assert.True(form.MinutesInput.Enabled)
                form.MinutesInput.Value = 2
                ' 2 minutes and 60 seconds carry into 3:00.
                form.SecondsInput.Value = 60
                Assert.Equal("3:00", form.TimeLabel.Text)
                ' Minus one second borrows from the minutes: 120 - 1 = 119 s, shown as 2:59.
                form.SecondsInput.Value = -1
                Assert.Equal("2:59", form.TimeLabel.Text)

                ' Only hour and minute are set, so the count runs to HH:mm:00. With a target
                ' second of 15, that time is 7185 s away. The lower bound of 7125 allows for a
                ' minute boundary passing.
                Dim target As Date = Now.AddHours(2)
                form.ClockTimeRadio.Checked = True
                form.HourInput.Value = target.Hour
                form.MinuteInput.Value = target.Minute
                Dim remaining As Integer = CInt(GetField(form, "秒進め"))
                Assert.InRange(remaining, 7200 - 60 - target.Second, 7200 - target.Second)
                form.StartButton.PerformClick()
                ' The clock label shows the target time with the seconds always :00.
                Assert.Equal(target.ToString("HH:mm") & ":00", form.ClockTimeLabel.Text)
            End Sub)
    End Sub

    <Fact>
    Public Sub StartLocksTheSettingsAndStopPausesThenResumes()
        WithTimer(
            Sub(form)
                form.StartButton.PerformClick()
                Assert.False(form.TimeSettingsPanel.Enabled)
                Assert.True(form.TickTimer.Enabled)
                Assert.True(form.StopButton.Enabled)
                Assert.Equal("再開", form.StartButton.Text)
                form.StopButton.PerformClick()
                Assert.True(form.TimeSettingsPanel.Enabled)
                Assert.False(form.TickTimer.Enabled)
                Assert.True(form.StartButton.Enabled)
            End Sub)
    End Sub

    <Fact>
    Public Sub CountdownRedrawsTheLabelAndTheIconEverySecond()
        WithTimer(
            Sub(form)
                Dim icon As String = Path.Combine(AppData(), "Galrero", "DragDrop", "icon10.ico")
                form.ThirtySecondRadio.Checked = True
                Dim written As Date = File.GetLastWriteTimeUtc(icon)
                form.StartButton.PerformClick()
                ' 2.6 s gives two or three one-second ticks, so 0:28 or 0:27 is shown.
                Pump(2600)
                Assert.Contains(form.TimeLabel.Text, {"0:28", "0:27"})
                Assert.True(File.GetLastWriteTimeUtc(icon) > written, "the clock face is written again")
            End Sub)
    End Sub

    <Fact>
    Public Sub TimeUpFlashesAndTheReminderFollowsTheMainWindow()
        WithTimer(
            Sub(form)
                ' A negative count means time is up. -1 and -2 give the two phases of the flash.
                SetField(form, "秒進め", -1)
                Invoke(form, "終了表示点滅")
                Assert.Equal(Color.Gold, form.BackColor)
                Assert.Equal(Color.Yellow, form.StopButton.BackColor)
                Using reminder As New ReminderForm()
                    ' Each reminder tick takes its back color from the main form's flash phase:
                    ' Gold at -1, Yellow at -2.
                    Invoke(reminder, "ReminderTimer_Tick", reminder, EventArgs.Empty)
                    Assert.Equal(Color.Gold, reminder.BackColor)
                    SetField(form, "秒進め", -2)
                    Invoke(form, "終了表示点滅")
                    Invoke(reminder, "ReminderTimer_Tick", reminder, EventArgs.Empty)
                    Assert.Equal(Color.Yellow, reminder.BackColor)
                    Assert.Equal(Color.Red, form.StopButton.BackColor)
                End Using
            End Sub)
    End Sub

    <Fact>
    Public Sub MinutesOnlyShowsTotalMinutes()
        WithTimer(
            Sub(form)
                form.CustomTimeRadio.Checked = True
                form.MinutesInput.Value = 62
                form.SecondsInput.Value = 5
                Assert.Equal("1:02:05", form.TimeLabel.Text)
                Invoke(form, "時刻ラベル_Click", form.TimeLabel, EventArgs.Empty)
                Assert.Equal("62:05", form.TimeLabel.Text)
                Assert.False(form.HourMinuteCheck.Checked)
                form.HourMinuteCheck.Checked = True
                Assert.Equal("1:02:05", form.TimeLabel.Text)
            End Sub)
    End Sub

    ''' <summary>The names of this display's windows (a control's window carries its text).</summary>
    Friend Shared Function WindowNames() As List(Of String)
        ' The loop prints one window name per line. Splitting on LF keeps an empty last entry,
        ' which no test looks for.
        Dim info As New ProcessStartInfo("bash", "-c ""for w in $(xdotool search --name .); do xdotool getwindowname $w; done""")
        info.UseShellExecute = False
        info.RedirectStandardOutput = True
        Using p As Process = Process.Start(info)
            Dim names As New List(Of String)(p.StandardOutput.ReadToEnd().Split(ChrW(10)))
            p.WaitForExit()
            Return names
        End Using
    End Function

    <Fact>
    Public Sub TimerOptionStartsAtOnceAndTimeUpEndsAfterThirtyTwoSeconds()
        Dim home As String = NewHome()
        Dim watch As Stopwatch = Stopwatch.StartNew()
        ' The count is two seconds. By 7 s the time-up text and the 終了 button must be showing.
        Using p As Process = StartExe(Exe, "/専用簡易タイマー/TIMER00:02", home)
            Threading.Thread.Sleep(7000)
            Assert.Contains("時間になりました", WindowNames())
            Assert.Contains("終了", WindowNames())
            Assert.True(p.WaitForExit(40000), "the program ends itself after the time-up phase")
        End Using
        ' The bound includes the start-up time before the count and about 30 s of time-up phase.
        Assert.InRange(watch.ElapsedMilliseconds, 32000, 45000)
    End Sub

    <Fact>
    Public Sub StopButtonQuitsOnceTimeIsUp()
        Dim home As String = NewHome()
        ' StartNoting and Click come from the settings-reset tests; Click presses the control
        ' whose window text is 終了.
        Using p As Process = SettingsReset006Tests.StartNoting(Exe, "/TIMER00:02", home)
            Threading.Thread.Sleep(6000)
            SettingsReset006Tests.Click("終了")
            Assert.True(p.WaitForExit(5000), "終了 ends the program")
        End Using
    End Sub

    <Fact>
    Public Sub LastSecondsChimeAndTheProgramPlaysOn()
        Dim home As String = NewHome()
        ' At 6.5 s into an 8 s count the last-seconds chimes are playing. The process must still
        ' be running then; it is killed so the test does not wait for the rest.
        Using p As Process = StartExe(Exe, "/TIMER00:08", home)
            Threading.Thread.Sleep(6500)
            Dim alive As Boolean = Not p.HasExited
            If alive Then p.Kill()
            Assert.True(alive, "the chimes of the last five seconds play and the timer runs on")
        End Using
    End Sub

    <Fact>
    Public Sub ClockOptionCountsToThatTime()
        Dim home As String = NewHome()
        ' HH:mm drops the seconds, so the target is a little under three minutes away.
        Dim target As Date = Now.AddMinutes(3)
        Using p As Process = StartExe(Exe, "/専用簡易タイマー/CLOCK" & target.ToString("HH:mm"), home)
            Threading.Thread.Sleep(5000)
            Dim names As List(Of String) = WindowNames()
            p.Kill()
            ' 再開 on the start button shows the count was started by the option alone.
            Assert.Contains("再開", names)
            ' The label may show m:ss or h:mm:ss, depending on how much time is left.
            Assert.True(names.Exists(Function(n) n Like "#:##" OrElse n Like "#:##:##"))
        End Using
    End Sub

    <Fact>
    Public Sub OptionForAnotherProgramIsRefused()
        Dim home As String = NewHome()
        ' This option names a different program, so the program shows a refusal and waits until it
        ' is closed.
        Using p As Process = SettingsReset006Tests.StartNoting(Exe, "/専用短時間タイマー/TIMER00:10", home)
            Threading.Thread.Sleep(4000)
            Assert.False(p.HasExited, "the refusal message is open")
            SettingsReset006Tests.Click("OK")
            Assert.True(p.WaitForExit(10000), "closing the message ends the program")
        End Using
    End Sub

    <Fact>
    Public Sub SelfTestAnswersWithItsExeName()
        Assert.Equal("簡易タイマー.exe", SelfTestAnswer(Exe, NewHome()).Trim())
    End Sub
End Class

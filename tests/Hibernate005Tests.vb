' Checks the hibernate program's countdown form in-process and its exe as a started process.
' CountdownTimer_Tick is called directly to read the countdown label. The pointer is put at a
' known place before each start, so a later mouse move or a key typed over the form can be seen to
' end the process.
Imports App.Forms

''' <summary>休止.exe (005_AppForms).</summary>
Public Class Hibernate005Tests
    Private ReadOnly Exe As String = Path.Combine(HelperFolder, "休止.exe")

    <Fact>
    Public Sub CountdownShowsFortyThenEveryFiveSeconds()
        NewHome()
        Using form As New HibernateForm()
            Dim labels As New List(Of String)
            ' Each of the six ticks counts as a fresh second, and the label is read after every
            ' one.
            For i As Integer = 1 To 6
                SetField(form, "SecOld", -1)   ' a new clock second
                Invoke(form, "CountdownTimer_Tick", form, EventArgs.Empty)
                labels.Add(form.CountdownLabel.Text)
            Next
            ' The first and fifth ticks both read 40 and the sixth reads 35, so the label holds at
            ' 40 and then drops in steps of five.
            Assert.Equal("あと 40秒で休止予定", labels(0))
            Assert.Equal("あと 40秒で休止予定", labels(4))
            Assert.Equal("あと 35秒で休止予定", labels(5))
        End Using
    End Sub

    <Fact>
    Public Sub MovingTheMouseCancelsAndEnds()
        Dim home As String = NewHome()
        ' The pointer is set before the start, so the only movement the program sees is the one
        ' made later.
        XDo("mousemove 10 10")
        Using p As Process = StartExe(Exe, "", home)
            ' After 4 s with the pointer still, the process must be running, so its exit can be
            ' tied to the later move.
            Threading.Thread.Sleep(4000)
            Assert.False(p.HasExited, "the countdown runs while the mouse stays")
            XDo("mousemove 300 300")
            Assert.True(p.WaitForExit(10000), "moving the mouse ends the program")
        End Using
    End Sub

    <Fact>
    Public Sub TypingInTheFocusedBoxCancelsAndEnds()
        Dim home As String = NewHome()
        ' With no window manager the keys go to the window under the pointer: the form is centred.
        Dim centre As Point = Screen.PrimaryScreen.Bounds.Location + New Size(Screen.PrimaryScreen.Bounds.Width \ 2, Screen.PrimaryScreen.Bounds.Height \ 2)
        XDo("mousemove " & centre.X & " " & centre.Y)
        Using p As Process = StartExe(Exe, "", home)
            Threading.Thread.Sleep(4000)
            Assert.False(p.HasExited)
            XDo("type a")
            Assert.True(p.WaitForExit(10000), "typing ends the program")
        End Using
    End Sub

    <Fact>
    Public Sub SelfTestAnswersWithItsExeName()
        Assert.Equal("休止.exe", SelfTestAnswer(Exe, NewHome()).Trim())
    End Sub
End Class

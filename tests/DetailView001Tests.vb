Imports DetailViewState

''' <summary>ファイル詳細情報表示.exe (001_DetailViewState).</summary>
Public Class DetailView001Tests
    Private ReadOnly Exe As String = Path.Combine(HelperFolder, "ファイル詳細情報表示.exe")

    <Fact>
    Public Sub SelfTestAnswersWithItsExeName()
        Dim home As String = NewHome()
        Dim flag As String = Path.Combine(AppData(), "TestFile.Flag")
        File.WriteAllText(flag, "")
        Using p As Process = StartExe(Exe, "", home)
            Assert.True(p.WaitForExit(20000))
        End Using
        Assert.Equal("ファイル詳細情報表示.exe", File.ReadAllText(flag).Trim())
    End Sub

    <Fact>
    Public Sub StartWithoutPathIsRefusedAndEnds()
        Dim home As String = NewHome()
        Using p As Process = StartExe(Exe, "", home)
            Assert.True(p.WaitForExit(20000), "the refusal ends the program within its 3-second timer")
        End Using
    End Sub
End Class

Imports Video = Tests.ShortVideo010Tests

''' <summary>
''' Viewerのコマンド.exe (013_AppCommandSettings), started as its own process beside the viewer
''' stand-in (半透明Viewer2_.exe) under a window manager, and driven through its controls, which Mono
''' shows as X windows titled with their text.
''' </summary>
Public Class ViewerCommand013Tests
    Private Shared ReadOnly Exe As String = Path.Combine(HelperFolder, "Viewerのコマンド.exe")
    Private Const Japanese As String = "/透明度=50/フチぼかし/大きさ=70/フェードインアウト"

    ''' <summary>The program with a fresh HOME (its Pictures and Desktop made), until it is disposed.</summary>
    Private Class Run
        Implements IDisposable
        Public ReadOnly Home As String
        Public ReadOnly Program As Process
        Private ReadOnly _wm As New WindowManager()

        ''' <summary>
        ''' Starts it and waits for its window, running this process's message loop meanwhile: the program reads
        ''' the clipboard as it starts, which waits on its owner, this process where a test put something there.
        ''' </summary>
        Public Sub New(Optional arguments As String = "", Optional home As String = Nothing)
            Me.Home = If(home, NewHome())
            Directory.CreateDirectory(Path.Combine(Me.Home, "Pictures"))
            Directory.CreateDirectory(Path.Combine(Me.Home, "Desktop"))
            Program = StartExe(Exe, arguments, Me.Home)
            If arguments = "" Then
                Dim shown As Boolean = Video.WaitFor(Function()
                                                         Application.DoEvents()
                                                         Return Window("Viewerコマンド設定") IsNot Nothing
                                                     End Function, 60) ' 20 s passed once under the full run's load
                If Not shown Then Dispose()   ' the Using that would end them gets no object
                Assert.True(shown, "the main window shows")
            End If
        End Sub

        ''' <summary>What the viewer's folder under AppData holds by that name.</summary>
        Public Function Stored(name As String) As String
            Return Path.Combine(Home, ".config", "Galrero", "半透明Viewer_", name)
        End Function

        Public Sub Click(name As String)
            Dim id As String = Nothing
            Assert.True(Video.WaitFor(Function()
                                          id = Window(name)
                                          Return id IsNot Nothing
                                      End Function, 15), name & " is shown")
            Video.Capture("xdotool", "mousemove --window " & id & " 4 4 click 1")
            Threading.Thread.Sleep(300)
        End Sub

        ''' <summary>Closes the main window as its user would (the window manager's Alt+F4) and waits for the end.</summary>
        Public Sub Close()
            Video.Capture("xdotool", "windowactivate --sync " & Window("Viewerコマンド設定") & " key alt+F4")
            Assert.True(Program.WaitForExit(15000), "the program ends when its window closes")
        End Sub

        ''' <summary>Ends the program and the viewers that it started (those with its HOME).</summary>
        Public Sub Dispose() Implements IDisposable.Dispose
            Try
                Program.Kill()
            Catch ex As InvalidOperationException   ' it has ended
            End Try
            Dim viewers As String = Bash("for p in /proc/[0-9]*; do grep -qa Viewer2_ $p/cmdline 2>/dev/null && tr '\0' '\n' < $p/environ 2>/dev/null | grep -qxF 'HOME=" & Home & "' && echo ${p#/proc/}; done")
            For Each id As String In viewers.Split({vbLf}, StringSplitOptions.RemoveEmptyEntries)
                Try
                    Process.GetProcessById(CInt(id)).Kill()
                Catch ex As Exception   ' it has ended
                End Try
            Next
            Try
                _wm.Dispose()
            Catch ex As InvalidOperationException   ' openbox ended at once: a window manager runs already
            End Try
        End Sub
    End Class

    ''' <summary>
    ''' The visible windows by title, whitespace taken out ("画像固定" CR LF "短切作成" is 画像固定短切作成), read
    ''' from the X tree at once; of two of one title the newer (higher id) is kept. xwininfo ends on an X error
    ''' when a window goes while it reads, so it is tried again, and at last each window's title is read.
    ''' </summary>
    Private Shared Function Windows() As Dictionary(Of String, String)
        Dim visible As New HashSet(Of String)(Video.Capture("xdotool", "search --onlyvisible --name .").Split({vbLf}, StringSplitOptions.RemoveEmptyEntries))
        Dim list As New Dictionary(Of String, String)
        For attempt As Integer = 1 To 5
            Dim tree As String = Bash("xwininfo -root -tree 2>/dev/null || echo FAILED")
            If tree.Contains("FAILED") Then Continue For
            For Each m As Text.RegularExpressions.Match In Text.RegularExpressions.Regex.Matches(tree, "(0x[0-9a-f]+) ""(.*?)"": \(", Text.RegularExpressions.RegexOptions.Singleline)
                Add(list, Convert.ToInt64(m.Groups(1).Value, 16).ToString(), m.Groups(2).Value, visible)
            Next
            Return list
        Next
        For Each line As String In Bash("for w in " & String.Join(" ", visible) & "; do echo ""$w $(xdotool getwindowname $w | tr -d ' \r\n')""; done").Split({vbLf}, StringSplitOptions.RemoveEmptyEntries)
            Dim parts() As String = line.Split({" "c}, 2)
            If parts.Length = 2 Then Add(list, parts(0), parts(1), visible)
        Next
        Return list
    End Function

    Private Shared Sub Add(list As Dictionary(Of String, String), id As String, title As String, visible As HashSet(Of String))
        Dim name As String = Text.RegularExpressions.Regex.Replace(title, "\s", "")
        If Not OwnWindow(id) AndAlso visible.Contains(id) AndAlso (Not list.ContainsKey(name) OrElse CLng(list(name)) < CLng(id)) Then list(name) = id
    End Sub

    Private Shared Function Bash(script As String) As String
        Using p As Process = Process.Start(New ProcessStartInfo("bash", "-s") With {.UseShellExecute = False, .RedirectStandardInput = True, .RedirectStandardOutput = True, .StandardOutputEncoding = System.Text.Encoding.UTF8})
            p.StandardInput.Write(script & vbLf)
            p.StandardInput.Close()
            Dim text As String = p.StandardOutput.ReadToEnd()
            p.WaitForExit()
            Return text
        End Using
    End Function

    Private Shared Function Window(name As String) As String
        Dim id As String = Nothing
        Return If(Windows().TryGetValue(name.Replace(" ", ""), id), id, Nothing)
    End Function

    ''' <summary>The option string that the window shows, and its length label.</summary>
    Private Shared Function Shown(ParamArray names() As String) As Boolean
        Dim list As Dictionary(Of String, String) = Windows()
        For Each name As String In names
            If Not list.ContainsKey(name.Replace(" ", "")) Then Return False
        Next
        Return True
    End Function

    Private Shared Function ShownWithin(text As String) As Boolean
        For Each name As String In Windows().Keys
            If name.Contains(text) Then Return True
        Next
        Return False
    End Function

    Private Shared Function MakePng(folder As String) As String
        Dim file As String = Path.Combine(folder, "picture.png")
        Using b As New Bitmap(40, 30)
            b.Save(file, Drawing.Imaging.ImageFormat.Png)
        End Using
        Return file
    End Function

    ''' <summary>Loads the picture through 画像読込 and its file dialog.</summary>
    Private Shared Sub LoadPicture(run As Run, picture As String)
        run.Click("画像読込")
        Assert.True(Video.WaitFor(Function() Window("Open") IsNot Nothing, 10), "the file dialog opens")
        Threading.Thread.Sleep(500)
        XDo("search --sync --onlyvisible --name ^Open$ mousemove --window %1 40 40 type --delay 20 '" & picture & "'")
        XDo("key Return")
        Assert.True(Video.WaitFor(Function() Shown(picture), 10), "the picture's path is shown")
    End Sub

    <Fact>
    Public Sub OptionsAreBuiltInJapaneseOrShortCodesAndKeptForTheNextStart()
        Dim home As String
        Using run As New Run()
            home = run.Home
            Assert.True(Shown(Japanese, "31文字"))
            run.Click("日本語")
            Assert.True(Video.WaitFor(Function() Shown("/H50/HUTI/S=70/F"), 5))
            run.Close()
            Assert.Equal("/H50/HUTI/S=70/F", File.ReadAllText(run.Stored("Viewerコマンド今のOption.dat")).Trim())
        End Using
        ' The settings saved at the close are read at the next start.
        Using run As New Run(home:=home)
            Assert.True(Shown("/H50/HUTI/S=70/F"))
        End Using
    End Sub

    ''' <summary>The settings file saved and read back in this process, with a text option that holds a comma.</summary>
    <Fact>
    Public Sub ATextOptionWithACommaIsReadBackWhole()
        App.CommandSettings.ViewerOptions.StoragePrefix = Path.Combine(NewHome(), "settings")
        Dim settings As New App.CommandSettings.SettingsFile()
        settings.Initialize()
        App.CommandSettings.ViewerOptions.WatermarkText = "半透明, Viewer"
        App.CommandSettings.ViewerOptions.IsHourlyChime = True   ' the option saved after the text
        settings.SaveToFile()
        settings.ResetToDefaults()
        settings.LoadSettings()
        Assert.Equal("半透明, Viewer", App.CommandSettings.ViewerOptions.WatermarkText)
        Assert.True(App.CommandSettings.ViewerOptions.IsHourlyChime)
    End Sub

    <Fact>
    Public Sub OptionsOverAHundredCharactersAreWarned()
        Using run As New Run()
            Assert.False(Shown("文字長し"))
            For Each name As String In {"文字", "時計", "表示時間", "中心位置", "型", "フォント", "太", "斜", "線"}
                run.Click(name)
            Next
            Assert.True(Video.WaitFor(Function() Shown("文字長し"), 10), "the long-text warning shows")
            XDo("mousemove 5 5")
        End Using
    End Sub

    <Fact>
    Public Sub ValuesShowAsScrollBarsOrAsLabels()
        Using run As New Run()
            Assert.True(Shown("透明度50%"))
            run.Click("スクロールバー")
            Assert.True(Video.WaitFor(Function() Not Shown("透明度50%"), 5), "the label gives way to its scroll bar")
            run.Click("スクロールバー")
            Assert.True(Video.WaitFor(Function() Shown("透明度50%"), 5))
        End Using
    End Sub

    ''' <summary>
    ''' A picture dropped on the preview (X offers no drag source to a test, so the drop handler is called
    ''' in this process, on the form with the extension list that its start reads from Viewer固定設定.dat).
    ''' </summary>
    <Fact>
    Public Sub APictureDroppedOnThePreviewIsLoaded()
        Dim picture As String = MakePng(NewHome())
        Using form As New App.CommandSettings.MainForm()
            Invoke(form, "ParseExtensionFilter", "*.png;*.jpg;")
            Dim data As New DataObject(DataFormats.FileDrop, New String() {picture})
            Invoke(form, "HandleDroppedFile", form.PreviewPictureBox, New DragEventArgs(data, 0, 0, 0, DragDropEffects.Copy, DragDropEffects.Copy))
            Assert.Equal(picture, form.HintLabel.Text)
            Assert.True(form.RunButton.Enabled)
            Assert.Equal(New Size(40, 30), form.PreviewPictureBox.Image.Size)
        End Using
    End Sub

    <Fact>
    Public Sub AnExtensionListWithoutTheLastSemicolonKeepsItsLastEntry()
        Using form As New App.CommandSettings.MainForm()
            Invoke(form, "ParseExtensionFilter", "*.png;*.jpg")
            Assert.True(form.IsExtensionAllowed(".jpg"))
            Assert.False(form.IsExtensionAllowed(".gif"))
        End Using
    End Sub

    <Fact>
    Public Sub RunStartsTheViewerWithThePictureAndTheOptions()
        Using run As New Run()
            Dim picture As String = MakePng(run.Home)
            LoadPicture(run, picture)
            run.Click("実行")
            Assert.True(Video.WaitFor(Function() Window("picture.png") IsNot Nothing, 15), "the viewer shows the picture")
            Assert.True(Video.WaitFor(Function() File.Exists(run.Stored("Viewerコマンド今のOption.dat")), 5))
            Assert.Equal(Japanese, File.ReadAllText(run.Stored("Viewerコマンド今のOption.dat")).Trim())
        End Using
    End Sub

    <Fact>
    Public Sub ShortcutHoldsTheViewerAndTheOptions()
        Using run As New Run()
            run.Click("短切作成")
            run.Click("Yes")
            Assert.True(Video.WaitFor(Function() Window("Save As") IsNot Nothing OrElse Window("SaveAs") IsNot Nothing, 10), "the save dialog opens")
            Threading.Thread.Sleep(500)
            XDo("key Return")
            Dim link As String = Path.Combine(run.Home, "Desktop", "半オプションの短切.lnk")
            Assert.True(Video.WaitFor(Function() File.Exists(link), 10))
            ' The link's strings are UTF-16 at any offset.
            Dim bytes() As Byte = File.ReadAllBytes(link)
            Dim text As String = System.Text.Encoding.Unicode.GetString(bytes) & System.Text.Encoding.Unicode.GetString(bytes, 1, bytes.Length - 1)
            Assert.Contains(Japanese, text)
            Assert.Contains("半透明Viewer2_.exe", text)
        End Using
    End Sub

    ''' <summary>
    ''' The image shortcut needs an icon made from the picture, which IconBuilder makes only past its
    ''' key check; the check stands, so no shortcut is made and the program says so.
    ''' </summary>
    <Fact>
    Public Sub ImageShortcutEndsAtTheKeyCheck()
        Using run As New Run()
            LoadPicture(run, MakePng(run.Home))
            run.Click("画像固定 短切作成")
            run.Click("Yes")
            Assert.True(Video.WaitFor(Function() Window("Save As") IsNot Nothing OrElse Window("SaveAs") IsNot Nothing, 10))
            Threading.Thread.Sleep(500)
            XDo("key Return")
            run.Click("OK")
            Assert.Empty(Directory.GetFiles(Path.Combine(run.Home, "Desktop"), "*.lnk"))
            Assert.Empty(Directory.GetFiles(Path.Combine(run.Home, "Pictures", "Viewer保存", "使用Icon"), "*.ico"))
        End Using
    End Sub

    ''' <summary>
    ''' The presets with a picture end at the key check (see ImageShortcutEndsAtTheKeyCheck), each
    ''' with its messages, which are answered here; the others are made.
    ''' </summary>
    ''' <summary>スタートアップ登録 makes the image shortcut first, so it ends at the same key check.</summary>
    <Fact>
    Public Sub StartupRegistrationEndsAtTheKeyCheck()
        Using run As New Run()
            LoadPicture(run, MakePng(run.Home))
            run.Click("表示時間")
            run.Click("ｽﾀｰﾄｱｯﾌﾟに登録 して自動起動")
            run.Click("Yes")
            run.Click("OK")
            Assert.Empty(Directory.GetFiles(Path.Combine(run.Home, "Desktop"), "*.lnk"))
            Assert.Empty(Directory.GetFiles(Path.Combine(run.Home, "Pictures", "Viewer保存", "使用Icon"), "*.ico"))
        End Using
    End Sub

    <Fact>
    Public Sub SampleShortcutsAreMadeByTheArgumentAndTheirFolderOpens()
        Dim saved As String = Environment.GetEnvironmentVariable("PATH")
        Dim home As String = NewHome()
        Dim opener As String = Path.Combine(home, "xdg-open")      ' the system's opener, recording what it is given
        File.WriteAllText(opener, "#!/bin/sh" & vbLf & "printf '%s\n' ""$@"" > """ & opener & ".args""" & vbLf)
        Process.Start("chmod", "+x """ & opener & """").WaitForExit()
        Environment.SetEnvironmentVariable("PATH", home & ":" & saved)
        Using run As New Run("/サンプル短切", home)
            Environment.SetEnvironmentVariable("PATH", saved)
            Dim until As DateTime = Now.AddSeconds(150)
            Do Until run.Program.HasExited OrElse Now > until
                Dim ok As String = Window("OK")
                If ok IsNot Nothing Then Video.Capture("xdotool", "mousemove --window " & ok & " 4 4 click 1")
                Threading.Thread.Sleep(500)
            Loop
            Assert.True(run.Program.HasExited)
            ' The 12 presets without a picture and the link to the Viewer保存 folder.
            Assert.Equal(13, Directory.GetFiles(Path.Combine(run.Home, "Desktop", "短切色々"), "*.lnk").Length)
            Assert.True(Video.WaitFor(Function() File.Exists(opener & ".args"), 5), "their folder is opened")
            Assert.Equal({Path.Combine(home, "Desktop", "短切色々")}, File.ReadAllLines(opener & ".args"))
        End Using
    End Sub

    ''' <summary>
    ''' 012 starts the program with WinComStart on the clipboard: it then opens with its initial picture, so that
    ''' 実行 runs the viewer on it at once. (Its WinComEnd answer at the close leaves with it: see the README.)
    ''' </summary>
    <Fact>
    Public Sub StartedBy012ItOpensWithTheInitialPicture()
        Clipboard.SetText("WinComStart")
        Using run As New Run()
            run.Click("実行")
            Assert.True(Video.WaitFor(Function() ShownWithin("初期画像.png"), 15), "the viewer shows the initial picture")
        End Using
    End Sub

    ''' <summary>
    ''' Started by 012, it answers at its close with WinComEnd and the options on the clipboard, which 012 polls for
    ''' (the close's handler called in this process, which then owns the clipboard: X keeps none once its owner
    ''' ends, so another process never reads it; see the README).
    ''' </summary>
    <Fact>
    Public Sub StartedBy012ItAnswersWithTheOptionsAtTheClose()
        NewHome()
        Using form As New App.CommandSettings.MainForm()
            Invoke(GetField(form, "_layerBuilder"), "Initialize")
            form.IsStarted = True
            SetField(form, "_commandArguments", Japanese)
            Invoke(form, "MainFormClosed", form, New FormClosedEventArgs(CloseReason.UserClosing))
        End Using
        Dim answer As String = Clipboard.GetText()
        Clipboard.Clear()   ' no answer left for the 012 tests
        Assert.Equal("WinComEnd" & Japanese, answer)
    End Sub

    <Fact>
    Public Sub OptionCopyPutsTheOptionsOnTheClipboard()
        Using run As New Run()
            run.Click("オプション コピー")
            run.Click("Yes")
            Assert.True(Video.WaitFor(Function() Clipboard.GetText().Trim() = Japanese, 5), "the options are on the clipboard")
        End Using
    End Sub

    <Fact>
    Public Sub ResetMakesTheMasksAndTheDefaultOptions()
        Using run As New Run()
            run.Click("日本語")
            Assert.True(Video.WaitFor(Function() Shown("/H50/HUTI/S=70/F"), 5))
            run.Click("リセット")
            run.Click("OK")
            ' Every option box is set back on, in 日本語.
            Assert.True(Video.WaitFor(Function() ShownWithin("/表示時間=5/透明度=50/フチぼかし/大きさ=70/フェードインアウト/"), 10), "the options are back to the defaults")
            For i As Integer = 0 To 9
                Assert.True(File.Exists(run.Stored("cg00" & i & ".png")), "mask " & i)
            Next
        End Using
    End Sub

    <Fact>
    Public Sub MaskTrayOpensInPlaceOfTheMainWindowAndGivesItBack()
        Using run As New Run()
            run.Click("型")
            run.Click("型読み込み")
            run.Click("Yes")
            Assert.True(Video.WaitFor(Function() Window("Viewerコマンド設定") Is Nothing, 10), "the main window hides")
            XDo("key space")   ' on the tray's × button, which has the focus
            Assert.True(Video.WaitFor(Function() Window("Viewerコマンド設定") IsNot Nothing, 10), "the main window comes back")
        End Using
    End Sub

    ''' <summary>
    ''' A picture dropped on a cell of the mask tray becomes that cell's mask: 256 pixels square, grey, and
    ''' marked in its corner when the picture had colour (the drop handler called in this process, as above).
    ''' </summary>
    <Fact>
    Public Sub APictureDroppedOnTheMaskTrayBecomesThatCellsMask()
        NewHome()
        Dim folder As String = App.CommandSettings.ViewerOptions.StoragePrefix
        Directory.CreateDirectory(folder)
        Dim picture As String = Path.Combine(AppData(), "red.png")
        Using b As New Bitmap(8, 8)
            Graphics.FromImage(b).Clear(Color.Red)
            b.Save(picture, Drawing.Imaging.ImageFormat.Png)
        End Using
        Using tray As New App.CommandSettings.MaskTrayForm()
            Dim data As New DataObject(DataFormats.FileDrop, New String() {picture})
            ' The third cell of the second row, slot 7.
            Invoke(tray, "DragDropProc", tray.MaskPictureBox, New DragEventArgs(data, 0, tray.Left + 2 * 64 + 10, tray.Top + 64 + 10, DragDropEffects.Copy, DragDropEffects.Copy))
        End Using
        Using mask As New Bitmap(Path.GetFullPath(folder & "\cg007.png"))
            Assert.Equal(New Size(256, 256), mask.Size)
            Assert.Equal(254, mask.GetPixel(0, 0).A)   ' the marker pixel (254, 253, 252, 251), its colour as the PNG keeps it
            Dim grey As Color = mask.GetPixel(100, 100)
            Assert.True(grey.R = grey.G AndAlso grey.G = grey.B AndAlso grey.R > 0, grey.ToString())
        End Using
    End Sub

    ''' <summary>The viewer writes its timing into Viewer起動時間計測.dat; the program reports it.</summary>
    <Fact>
    Public Sub TimingReportReadsWhatTheViewerWrote()
        Using run As New Run()
            LoadPicture(run, MakePng(run.Home))
            run.Click("時間計測")
            run.Click("実行")
            Threading.Thread.Sleep(1000)
            File.WriteAllText(run.Stored("Viewer起動時間計測.dat"), "計測" & vbCrLf & "120" & vbCrLf & Now.ToString("yyyy/MM/dd HH:mm:ss") & vbCrLf & "500" & vbCrLf)
            Assert.True(Video.WaitFor(Function() Window("OK") IsNot Nothing, 20), "the timing is reported")
        End Using
    End Sub

    <Fact>
    Public Sub APictureOnTheCommandLineGoesStraightToTheViewer()
        Dim home As String = NewHome()
        Using run As New Run(MakePng(home), home)
            Assert.True(run.Program.WaitForExit(20000))
            Assert.True(Video.WaitFor(Function() Window("picture.png") IsNot Nothing, 15), "the viewer shows the picture")
        End Using
    End Sub

    <Fact>
    Public Sub SelfTestAnswersWithItsExeName()
        Assert.Equal("Viewerのコマンド.exe", SelfTestAnswer(Exe, NewHome()).Trim())
    End Sub
End Class

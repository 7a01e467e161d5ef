' Tests the option-building form both inside this process and as a separate process. In-process,
' Open loads the default instance from a copied main folder, the test sets controls and presses a
' run button, and ArgsOf reads back what a recorder script received. Message boxes are answered by
' the timer from AnswerBoxes, which collects their texts in Messages. The separate-process tests
' record tab header positions from an in-process form, start the exe, and click by window title
' through the X tools. Dispose clears the default instance, the program path and PATH so the next
' test starts fresh.
Imports System.Linq
Imports App.Options

''' <summary>
''' 各Exeのオプション作成1.exe (008_AppOptions). The form looks for its four helpers beside its own
''' exe when it is made, so each test lays out a main folder copy whose EXE色々 holds this part's exe
''' and, under the helpers' names, scripts that write the arguments they get, one a line, into
''' &lt;name&gt;.args; in-process, the start path is pointed at that copy.
''' </summary>
Public Class Options008Tests
    Implements IDisposable

    ''' <summary>
    ''' PATH as it was at construction, restored in Dispose because some tests put Helpers first on
    ''' it.
    ''' </summary>
    Private ReadOnly SavedPath As String = Environment.GetEnvironmentVariable("PATH")
    ''' <summary>
    ''' Home must be initialised before Helpers, because LayOut builds its folders under Home.
    ''' </summary>
    Private ReadOnly Home As String = NewHome()
    Private ReadOnly Helpers As String = LayOut()
    Private ReadOnly DataFolder As String = Path.Combine(AppData(), "Galrero", "起動時刻管理2")
    Private ReadOnly Messages As New List(Of String)
    ''' <summary>
    ''' The form that Open made, disposed in Dispose.
    ''' </summary>
    Private _form As MainForm

    Private Function LayOut() As String
        Dim folder As String = Path.Combine(Home, "main", "起動時刻管理", "EXE色々")
        Directory.CreateDirectory(folder)
        For Each file As String In Directory.GetFiles(HelperFolder)
            ' Copies the part's own files and every DLL from HelperFolder into the copied EXE色々
            ' folder.
            If Path.GetFileName(file).StartsWith("各Exeのオプション作成1") Or file.EndsWith(".dll") Then IO.File.Copy(file, Path.Combine(folder, Path.GetFileName(file)))
        Next
        ' Recorder scripts stand in for the four helpers, for explorer.exe and for tool.sh.
        For Each name As String In {"短時間タイマー.exe", "簡易タイマー.exe", "短時音楽再生.exe", "短時動画再生.exe", "explorer.exe", "tool.sh"}
            Recorder(Path.Combine(folder, name))
        Next
        ' These folders are created so they exist under Home. The tests use Desktop and Music for
        ' their files.
        For Each folderName As String In {"Desktop", "Music", "Videos", "Pictures", ".config/Galrero/起動時刻管理2", ".config/Galrero/DragDrop"}
            Directory.CreateDirectory(Path.Combine(Home, folderName))
        Next
        Return folder
    End Function

    Private Shared Sub Recorder(exe As String)
        ' printf '%s\n' "$@" writes each argument on its own line and overwrites the .args file on
        ' every run, so spaces inside "a b.wav" are kept. With no arguments printf still prints
        ' one empty line, which gives the {""} expected later.
        File.WriteAllText(exe, "#!/bin/sh" & vbLf & "printf '%s\n' ""$@"" > """ & exe & ".args""" & vbLf)
        Process.Start("chmod", "+x """ & exe & """").WaitForExit()
    End Sub

    ''' <summary>The arguments that the recorder of this name got, once it has run.</summary>
    Private Function ArgsOf(name As String) As String()
        Dim file As String = Path.Combine(Helpers, name & ".args")
        ' Polls up to 150 times at 100 ms, so about 15 seconds. It only reads the file once it
        ' ends with a line feed, which avoids reading a half-written file.
        For i As Integer = 1 To 150
            If IO.File.Exists(file) AndAlso IO.File.ReadAllText(file).EndsWith(vbLf) Then Return IO.File.ReadAllLines(file)
            Threading.Thread.Sleep(100)
        Next
        Throw New Xunit.Sdk.XunitException(name & " was not started")
    End Function

    ''' <summary>The form as the program opens it: the default instance, loaded from the main folder copy.</summary>
    Private Function Open() As MainForm
        SetProgramPath(Path.Combine(Helpers, "各Exeのオプション作成1.exe")) ' its helpers are looked for there (put back after each test)
        _form = App.Options.My.MyProject.Forms.MainForm
        _form.Show()
        ' Lets the form's Load and first paint run before the test touches it.
        Application.DoEvents()
        Return _form
    End Function

    ''' <summary>Answers each message box that opens while a timer of this thread runs, keeping its text.</summary>
    Private Function AnswerBoxes(answer As DialogResult) As Windows.Forms.Timer
        Dim timer As New Windows.Forms.Timer With {.Interval = 200}
        AddHandler timer.Tick, Sub()
                                   ' Copying to an array keeps the loop off the live collection,
                                   ' which changes as each answered box closes.
                                   For Each box As Form In Application.OpenForms.Cast(Of Form).ToArray()
                                       If box.GetType().Name <> "MessageBoxForm" Then Continue For
                                       Messages.Add(CStr(GetField(box, "msgbox_text")))
                                       ' Setting DialogResult closes the modal box with this
                                       ' answer.
                                       box.DialogResult = answer
                                   Next
                               End Sub
        timer.Start()
        Return timer
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        If _form IsNot Nothing Then _form.Dispose()
        ' Clearing the default instance makes the next Open create a new form.
        App.Options.My.MyProject.Forms.MainForm = Nothing
        SetProgramPath()
        Environment.SetEnvironmentVariable("PATH", SavedPath)
    End Sub

    <Fact>
    Public Sub ShortTimerBuildsItsOptionsAndStartsTheTimerWithThem()
        Dim form As MainForm = Open()
        Dim song As String = MusicFile("a b.wav")
        form.Label挿入File名.Text = song
        form.TabControl1.SelectedTab = form.TabPage短時間タイマー
        form.NumericUpDown短時間タイマー分.Value = 2
        form.NumericUpDown短時間タイマー秒.Value = 30
        form.RadioButton短時間タイマー滑らか.Checked = True
        form.RadioButton短時間タイマー大きさ小.Checked = True
        ' Minutes 2 and seconds 30 become the zero-padded "時間02:30", followed by the style and
        ' size flags.
        Assert.Equal("/専用短時間タイマー/時間02:30/滑らか/小", form.TextBox短時間タイマーOption.Text)
        Assert.Contains("""" & song & """", form.Label短時間タイマ_実行FullString.Text)
        form.Button短時間タイマー実行.PerformClick()
        ' The recorder receives the quoted file first and then the option string.
        Assert.Equal({song, "/専用短時間タイマー/時間02:30/滑らか/小"}, ArgsOf("短時間タイマー.exe"))
        ' The memorise button becomes available only after a run.
        Assert.True(form.Button短時間タイマー記憶.Enabled)
    End Sub

    <Fact>
    Public Sub SimpleTimerBuildsTimerOrClockOptionsAndStartsTheTimer()
        Dim form As MainForm = Open()
        form.TabControl1.SelectedTab = form.TabPage簡易タイマー
        form.CheckBox簡易タイマー_タイマー時間.Checked = True
        form.NumericUpDown簡易タイマー_タイマー時.Value = 1
        form.NumericUpDown簡易タイマー_タイマー分.Value = 2
        form.NumericUpDown簡易タイマー_タイマー秒.Value = 5
        Assert.Equal("/専用簡易タイマー/TIMER01:02:05", form.TextBox簡易タイマーOption.Text)
        Assert.Equal("1時間02分05秒間ｶｳﾝﾄ", form.Label簡易タイマー_タイマー時間.Text)
        form.CheckBox簡易タイマー_終了時刻.Checked = True
        ' Checking the end-time box unchecks the timer-time box, so only one mode is active.
        Assert.False(form.CheckBox簡易タイマー_タイマー時間.Checked)
        ' The CLOCK time 20:30:00 is the form's default, since no clock value is set here.
        Assert.Equal("/専用簡易タイマー/CLOCK20:30:00", form.TextBox簡易タイマーOption.Text)
        form.Button簡易タイマー実行.PerformClick()
        Assert.Equal({"/専用簡易タイマー/CLOCK20:30:00"}, ArgsOf("簡易タイマー.exe"))
        Assert.True(form.Button簡易タイマー記憶.Enabled)
    End Sub

    <Fact>
    Public Sub ShortMusicBuildsItsOptionsAndPlaysWithThem()
        Dim form As MainForm = Open()
        Dim song As String = MusicFile("a b.wav")
        form.Label挿入File名.Text = song
        form.TabControl1.SelectedTab = form.TabPage短時音楽
        form.CheckBox短時音楽_一曲全部.Checked = False
        form.CheckBox短時音楽_開始時間.Checked = True
        form.NumericUpDown短時音楽_開始分.Value = 1
        form.NumericUpDown短時音楽_開始秒.Value = 30
        form.NumericUpDown短時音楽_演奏秒.Value = 20
        form.CheckBox短時音楽_繰り返し.Checked = True
        form.NumericUpDown短時音楽_繰り返し.Value = 3
        ' With the whole-song box unchecked, the play-seconds and repeat settings become part of
        ' the option string.
        Assert.Equal("/専用短時音楽/開始時刻xx:01:30/演奏秒20/繰り返し3", form.TextBox短時音楽Option.Text)
        form.CheckBox短時音楽_一曲全部.Checked = True
        ' Checking the whole-song box replaces those settings with 終了まで and keeps the start time.
        Assert.Equal("/専用短時音楽/開始時刻xx:01:30/終了まで", form.TextBox短時音楽Option.Text)
        form.Button短時音楽実行.PerformClick()
        Assert.Equal({song, "/専用短時音楽/開始時刻xx:01:30/終了まで"}, ArgsOf("短時音楽再生.exe"))
        Assert.True(form.Button短時音楽記憶.Enabled)
    End Sub

    <Fact>
    Public Sub PlayingReadsBackWhatThePlayerChanged()
        Dim form As MainForm = Open()
        Dim song As String = MusicFile("c.wav")
        Dim changes() As String = {"演奏秒,20", "開始位置,5", "終了位置,30", "繰り返し,3", "予備,0", "ファイル,""" & song & """"}
        ' The change file holds key,value lines ending in CRLF, with the file name in quotes.
        File.WriteAllText(Path.Combine(AppData(), "Galrero", "DragDrop", "簡易音楽変更設定.dat"), String.Join(vbCrLf, changes) & vbCrLf)
        form.TabControl1.SelectedTab = form.TabPage短時音楽
        Dim answering As Windows.Forms.Timer = AnswerBoxes(DialogResult.Yes)
        form.Button短時音楽実行.PerformClick()
        answering.Stop()
        ' Exactly one message appears: the question about taking over the changes.
        Assert.Equal("演奏中に修正した箇所を変更しますか", Messages.Single())
        Assert.Equal(song, form.Label挿入File名.Text)
        ' The option string is rebuilt from the values in the change file.
        Assert.Equal("/専用短時音楽/演奏秒20/開始位置5/終了位置30/繰り返し3", form.TextBox短時音楽Option.Text)
    End Sub

    <Fact>
    Public Sub ShortVideoTakesThePickedPositionAndStartsThePlayer()
        Dim form As MainForm = Open()
        form.TabControl1.SelectedTab = form.TabPage短時動画
        form.NumericUpDown短時動画_開始秒.Value = 90
        form.NumericUpDown短時動画_再生秒.Value = 15
        ' A click at half the preview's width and a quarter of its height. For example, on a
        ' 200×100 preview that is (100,25), which the form shows as percentages 50 and 25.
        Dim picked As New MouseEventArgs(MouseButtons.Left, 1, form.PictureBox短時動画位置.Width \ 2, form.PictureBox短時動画位置.Height \ 4, 0)
        Invoke(form, "OnPreviewMouseMove", form.PictureBox短時動画位置, picked)
        Assert.Equal("位置(50,25)", form.Label短時動画_座標.Text)
        ' A start of 90 seconds shows as 0:01:30, and adding 15 seconds of play gives an end of
        ' 0:01:45.
        Assert.Equal("始 0:01:30 ～ 終 0:01:45", form.Label動画秒.Text)
        ' 透明度80 and 大きさ35 are the form's defaults, since they are not set here.
        Assert.Equal("/専用短時動画/開始秒90/再生秒15/透明度80/位置x50/位置y25/大きさ35", form.TextBox短時動画Option.Text)
        form.Button短時動画実行.PerformClick()
        Assert.Equal({"/専用短時動画/開始秒90/再生秒15/透明度80/位置x50/位置y25/大きさ35"}, ArgsOf("短時動画再生.exe"))
        Assert.True(form.Button短時動画記憶.Enabled)
    End Sub

    <Fact>
    Public Sub RecordingKeepsWhatWasStartedOnceToCrossOutOrClear()
        Dim form As MainForm = Open()
        form.TabControl1.SelectedTab = form.TabPage短時間タイマー
        ' A run comes first, because memorising is only allowed after one.
        form.Button短時間タイマー実行.PerformClick()
        Dim answering As Windows.Forms.Timer = AnswerBoxes(DialogResult.OK)
        form.Button短時間タイマー記憶.PerformClick()
        ' A record has a check mark and the kind, the file line, the option line with a leading
        ' space, and a blank line.
        Assert.Equal("✔　短時間タイマー" & vbCrLf & "ファイル指定なし" & vbCrLf & " /専用短時間タイマー/時間05:00" & vbCrLf & vbCrLf, form.TextBox記録.Text)
        Assert.Same(form.TabPage送る, form.TabControl1.SelectedTab)
        Assert.True(form.Button送って終了.Enabled)
        form.TabControl1.SelectedTab = form.TabPage短時間タイマー
        form.Button短時間タイマー実行.PerformClick()
        ' Memorising the same file and option combination again is refused with a message instead
        ' of adding a record.
        form.Button短時間タイマー記憶.PerformClick()
        answering.Stop()
        Assert.Equal("ファイル/オプションの組み合わせがすでに記録されています", Messages.Last())
        ' Four lines, the same as one record, so the duplicate was not added.
        Assert.Equal(4, form.TextBox記録.Lines.Length - 1)
        ' A point just inside the first character, where the check mark is.
        Dim mark As Point = form.TextBox記録.GetPositionFromCharIndex(0) + New Size(2, 2)
        Invoke(form, "ToggleRecordCheckMark", form.TextBox記録, New MouseEventArgs(MouseButtons.Left, 1, mark.X, mark.Y, 0))
        ' Clicking the mark switches ✔ to ×.
        Assert.StartsWith("×　短時間タイマー", form.TextBox記録.Text)
        form.TabControl1.SelectedTab = form.TabPage送る
        form.Button全部削除.PerformClick()
        Assert.Equal("", form.TextBox記録.Text)
        ' Clearing everything also disables send-and-end.
        Assert.False(form.Button送って終了.Enabled)
    End Sub

    <Fact>
    Public Sub StartListsTheRegisteredFiles()
        Dim kept As String = Path.Combine(Home, "Desktop", "kept.txt")
        File.WriteAllText(kept, "")
        ' The list file is written in UTF-16. It has a header, an existing file, a missing file,
        ' なし, a directory, a duplicate, an empty line and another directory. Only kept.txt and
        ' Music end up listed, so the count is 2.
        File.WriteAllText(Path.Combine(DataFolder, "保存NormalFile.dat"), String.Join(vbCrLf, {"header", kept, Path.Combine(Home, "gone.txt"), "なし", Path.Combine(Home, "Music"), kept, "", Path.Combine(Home, "Videos")}), Text.Encoding.Unicode)
        Dim form As MainForm = Open()
        Assert.Same(form.TabPageファイル読込, form.TabControl1.SelectedTab)
        Assert.Equal("該当 2 / 総数 2", form.Label検索数.Text)
        Assert.Equal({"1(1) /kept.txt", "2(2) /Music"}, form.RichTextBox_AllFileNameのみ.Lines.Take(2))
    End Sub

    ''' <summary>Desktop: a.txt, c.png and sub/b.txt, and a "Visual Studio…" folder that the search skips.</summary>
    Private Function SearchDesktop(form As MainForm) As String
        Dim desktop As String = Path.Combine(Home, "Desktop")
        Directory.CreateDirectory(Path.Combine(desktop, "sub"))
        Directory.CreateDirectory(Path.Combine(desktop, "Visual Studio 2019"))
        For Each name As String In {"a.txt", "c.png", "sub/b.txt", "Visual Studio 2019/x.txt"}
            File.WriteAllText(Path.Combine(desktop, name), "")
        Next
        form.ComboBox検索フォルダ.SelectedItem = "デスクトップ"
        ' Choosing a search folder enables the search button.
        Assert.True(form.Button検索開始.Enabled)
        form.Button検索開始.PerformClick()
        Return desktop
    End Function

    <Fact>
    Public Sub SearchListsAFolderAndFiltersByExtension()
        Dim form As MainForm = Open()
        SearchDesktop(form)
        ' Three files are found, a.txt, c.png and sub/b.txt, because the Visual Studio folder is
        ' skipped.
        Assert.Equal("該当 3 / 総数 3", form.Label検索数.Text)
        ' The extension choices are upper-case and sorted.
        Assert.Equal({"PNG", "TXT"}, form.ComboBox拡張子.Items.Cast(Of String)())
        form.ComboBox拡張子.SelectedItem = "TXT"
        ' Choosing TXT filters the list to 2 of the 3 files and checks the extension box.
        Assert.Equal("「.txt」該当 2 / 総数 3", form.Label検索数.Text)
        Assert.True(form.CheckBox拡張子指定.Checked)
        form.TextBox拡張子.Text = "png"
        ' Editing the extension text unchecks the box, so the typed filter is not yet applied.
        Assert.False(form.CheckBox拡張子指定.Checked)
        Dim answering As Windows.Forms.Timer = AnswerBoxes(DialogResult.Yes)
        ' Rechecking the box asks whether to search again, and the timer answers Yes.
        form.CheckBox拡張子指定.Checked = True
        answering.Stop()
        Assert.Equal("再検索しますか", Messages.Single())
        Assert.Equal("「.png」該当 1 / 総数 3", form.Label検索数.Text)
    End Sub

    <Fact>
    Public Sub AnUpperCaseShortExtensionFilterMatches()
        Dim form As MainForm = Open()
        ' d.cs is created before the search, so the total is 4.
        File.WriteAllText(Path.Combine(Home, "Desktop", "d.cs"), "")
        SearchDesktop(form)
        ' The upper-case "CS" still matches .cs.
        form.TextBox拡張子.Text = "CS"
        Dim answering As Windows.Forms.Timer = AnswerBoxes(DialogResult.Yes)
        form.CheckBox拡張子指定.Checked = True
        answering.Stop()
        Assert.Equal("「.cs」該当 1 / 総数 4", form.Label検索数.Text)
    End Sub

    <Fact>
    Public Sub PickingALineInEitherListSelectsItsFile()
        Dim form As MainForm = Open()
        SearchDesktop(form)
        ' Line index 1 of the name-only list is FoundFiles(2), so list lines counted from 0 map to
        ' FoundFiles counted from 1.
        PickLine(form, "SelectFileNameAtPoint", form.RichTextBox_AllFileNameのみ, form.RichTextBox_AllFileNameのみ.GetFirstCharIndexFromLine(1))
        Dim picked As String = form.Label挿入File名.Text
        Assert.Equal(form.FoundFiles(2), picked)
        Assert.Equal("挿入ファイル名", form.Label挿入File名Label.Text)
        ' Unchecking the name-only box makes the full-path list the one to pick from.
        form.CheckBoxファイル名のみ.Checked = False
        PickLine(form, "SelectResultAtPoint", form.RichTextBox_AllFile, 0)
        Assert.Equal(form.FoundFiles(1), form.Label挿入File名.Text)
        Assert.NotEqual(picked, form.Label挿入File名.Text)
    End Sub

    <Fact>
    Public Sub DroppingAFileOrItsShortcutSelectsTheFile()
        Dim form As MainForm = Open()
        Dim target As String = MusicFile("drop.wav")
        Invoke(form, "OnFileDropped", form.Label挿入File名, Dropped(target))
        Assert.Equal(target, form.Label挿入File名.Text)
        form.Label挿入File名.Text = ""
        ' A Windows shell shortcut to the music file, saved under Home.
        Dim link As WshShortcut = New WshShell().CreateShortcut(Path.Combine(Home, "drop.lnk"))
        link.TargetPath = target
        link.Save()
        ' Dropping onto the caption label also works, and it resolves the shortcut to its target.
        Invoke(form, "OnFileDropped", form.Label挿入File名Label, Dropped(Path.Combine(Home, "drop.lnk")))
        Assert.Equal(target, form.Label挿入File名.Text)
    End Sub

    ''' <summary>An empty file of this name in Music.</summary>
    Private Function MusicFile(name As String) As String
        Dim file As String = Path.Combine(Home, "Music", name)
        IO.File.WriteAllText(file, "")
        Return file
    End Function

    ''' <summary>Picks the line of a list box that starts at this character, through the form's handler of a click there.</summary>
    Private Shared Sub PickLine(form As MainForm, handler As String, box As TextBoxBase, charIndex As Integer)
        ' Offset by (3,3) so the point falls inside the first character of the line.
        Dim at As Point = box.GetPositionFromCharIndex(charIndex) + New Size(3, 3)
        Invoke(form, handler, at.X, at.Y)
    End Sub

    Private Shared Function Dropped(file As String) As DragEventArgs
        Return New DragEventArgs(New DataObject(DataFormats.FileDrop, {file}), 0, 0, 0, DragDropEffects.Copy, DragDropEffects.Copy)
    End Function

    <Fact>
    Public Sub TheTwoOpenBoxesStartTheFileAndShowItInItsFolder()
        ' Helpers goes first on PATH so the explorer.exe recorder is the one that runs.
        Environment.SetEnvironmentVariable("PATH", Helpers & ":" & SavedPath)
        Dim form As MainForm = Open()
        form.Label挿入File名.Text = Path.Combine(Helpers, "tool.sh")
        form.CheckBoxファイルを開く.Checked = True
        ' Checking open-file runs tool.sh with no arguments, which records one empty line.
        Assert.Equal({""}, ArgsOf("tool.sh"))
        ' Both open boxes uncheck themselves after starting their program.
        Assert.False(form.CheckBoxファイルを開く.Checked)
        form.CheckBoxフォルダを開く.Checked = True
        ' explorer.exe receives "/select," followed by the file path.
        Assert.Equal({"/select," & form.Label挿入File名.Text}, ArgsOf("explorer.exe"))
        Assert.False(form.CheckBoxフォルダを開く.Checked)
    End Sub

    <Fact>
    Public Sub HelpOpensItsTextAndOpensAgainOnceClosed()
        Dim help As String = Path.Combine(Home, "main", "起動時刻管理", "説明書")
        Directory.CreateDirectory(help)
        Dim shipped As String = Path.Combine(MainFolder, "説明書", "＿各EXEのオプション説明書.txt")
        ' The manual is copied into the copied main folder's 説明書 folder, where the form looks for
        ' it.
        File.Copy(shipped, Path.Combine(help, Path.GetFileName(shipped)))      ' the manual that the suite ships
        Dim form As MainForm = Open()
        form.Button_説明書_オプション本体.PerformClick()
        Dim window As DescriptionForm = Application.OpenForms.OfType(Of DescriptionForm)().Single()
        Assert.Equal(File.ReadAllText(shipped), window.DescriptionBox.Text)
        ' The button stays disabled while its manual window is open.
        Assert.False(form.Button_説明書_オプション本体.Enabled)
        window.Close()
        Assert.True(form.Button_説明書_オプション本体.Enabled)
        form.Button_説明書_オプション本体.PerformClick()
        ' A second press opens a new manual window, which is closed so none stay open.
        Application.OpenForms.OfType(Of DescriptionForm)().Single().Close()
    End Sub

    <Fact>
    Public Sub StartRequestForShortMusicSearchesTheMusicAndLeadsToItsTab()
        MusicFile("a.wma") : MusicFile("b.mp3")
        Dim request As String = Path.Combine(AppData(), "Galrero", "DragDrop", "Option操作.dat")
        ' A start request naming 短時音楽 is left where the form reads it when it loads.
        File.WriteAllText(request, "短時音楽")
        Dim form As MainForm = Open()
        ' The form deletes the request once it has acted on it.
        Assert.False(File.Exists(request))
        ' The music search filters by .wma first, so a.wma matches and b.mp3 only counts toward
        ' the total.
        Assert.Equal("「.wma」該当 1 / 総数 2", form.Label検索数.Text)
        PickLine(form, "SelectFileNameAtPoint", form.RichTextBox_AllFileNameのみ, 0)
        Assert.Equal(Path.Combine(Home, "Music", "a.wma"), form.Label挿入File名.Text)
        Assert.Same(form.TabPage短時音楽, form.TabControl1.SelectedTab)
    End Sub

    <Fact>
    Public Sub TabIconsSwitchTabsAndMarkTheMissingFile()
        Dim form As MainForm = Open()
        For Each pair As KeyValuePair(Of String, TabPage) In New Dictionary(Of String, TabPage) From {
                {"SelectShortTimerTab", form.TabPage短時間タイマー}, {"SelectShortMusicTab", form.TabPage短時音楽},
                {"SelectShortVideoTab", form.TabPage短時動画}, {"SelectSimpleTimerTab", form.TabPage簡易タイマー}, {"SelectOptionsTab", form.TabPageファイル読込}}
            Invoke(form, pair.Key, form, EventArgs.Empty)
            Assert.Same(pair.Value, form.TabControl1.SelectedTab)
        Next
        Invoke(form, "SelectShortVideoTab", form, EventArgs.Empty)
        ' Opening the video tab with no file chosen marks the file caption yellow.
        Assert.Equal(Color.Yellow, form.Label挿入File名Label.BackColor)
        ' The full command starts with the quoted helper path joined by a backslash.
        Assert.StartsWith("""" & Helpers & "\短時動画再生.exe""", form.Label短時動画_実行FullString.Text)
    End Sub

    ''' <summary>
    ''' Starts the exe from the main folder copy and waits until it has loaded. Its tab headers are
    ''' clicked where the same form, made in-process, draws them (no window manager: the window is
    ''' the form's client area), and closed before the exe starts.
    ''' </summary>
    Private Function StartOptions(ByRef tabCentres() As Point) As Process
        Dim form As MainForm = Open()
        ' Each tab's click point is the tab control's position plus the tab's rectangle position
        ' plus (20,10), in client coordinates.
        tabCentres = Enumerable.Range(0, form.TabControl1.TabCount).Select(Function(i) form.TabControl1.Location + CType(form.TabControl1.GetTabRect(i).Location, Size) + New Size(20, 10)).ToArray()
        ' The in-process form is disposed before the exe starts, so it was only used to measure
        ' the tabs.
        form.Dispose()
        Application.DoEvents()
        Dim p As Process = StartExe(Path.Combine(Helpers, "各Exeのオプション作成1.exe"), "", Home)
        ' The search count label reads "該当 0 / 総数 0" once the exe has loaded.
        WindowOf("該当 0 / 総数 0")
        Return p
    End Function

    ''' <summary>The X window of the visible control whose text this is (a window each under Mono), once it is there.</summary>
    Private Shared Function WindowOf(text As String) As String
        For i As Integer = 1 To 100
            ' Lists the visible X windows and compares each one's name with the text, trying 100
            ' times at 200 ms each.
            For Each id As String In XOut("search --onlyvisible --name .").Split({vbLf}, StringSplitOptions.RemoveEmptyEntries)
                If XOut("getwindowname " & id).TrimEnd(vbLf(0)) = text Then Return id
            Next
            Threading.Thread.Sleep(200)
        Next
        Throw New Xunit.Sdk.XunitException("no " & text)
    End Function

    Private Shared Sub Click(window As String, Optional at As Point = Nothing)
        ' A Point left as Nothing is (0,0) and is raised to (8,8), so a click with no position
        ' still lands inside the window.
        XDo("mousemove --window " & window & " " & Math.Max(at.X, 8) & " " & Math.Max(at.Y, 8) & " click 1")
    End Sub

    <Fact>
    Public Sub SendAndEndWritesTheRecordsForTheLauncher()
        Dim tabs() As Point = Nothing
        Using p As Process = StartOptions(tabs)
            ' The fifth tab, which holds the short timer's run and memorise buttons used below.
            Click(WindowOf("各オプション作成"), tabs(4))
            Click(WindowOf("　　　実行"))
            Click(WindowOf("記憶"))
            Click(WindowOf("OK"))
            Click(WindowOf("    送って終了"))
            Assert.True(p.WaitForExit(10000))
        End Using
        ' The record file, read as UTF-16, holds exactly the memorised short timer record.
        Assert.Equal("✔　短時間タイマー" & vbCrLf & "ファイル指定なし" & vbCrLf & " /専用短時間タイマー/時間05:00" & vbCrLf & vbCrLf, File.ReadAllText(Path.Combine(DataFolder, "CommandData.dat"), Text.Encoding.Unicode))
    End Sub

    <Fact>
    Public Sub ClosingTheWindowLeavesAnEmptyRecordButKeepsOneThatIsThere()
        Dim record As String = Path.Combine(DataFolder, "CommandData.dat")
        Open().Close()
        ' With nothing memorised, closing leaves a record of a single space.
        Assert.Equal(" ", File.ReadAllText(record, Text.Encoding.Unicode))
        ' A record with content is written and must survive the next close.
        File.WriteAllText(record, "kept")
        ' Clears the default instance so this second Open creates a new form and runs its Load
        ' again.
        App.Options.My.MyProject.Forms.MainForm = Nothing
        Open().Close()
        Assert.Equal("kept", File.ReadAllText(record))
    End Sub

    <Fact>
    Public Sub DeleteAndEndLeavesAnEmptyRecord()
        Dim tabs() As Point = Nothing
        Using p As Process = StartOptions(tabs)
            ' The sixth tab, which holds delete-and-end.
            Click(WindowOf("各オプション作成"), tabs(5))
            Click(WindowOf("削除して終了"))
            Assert.True(p.WaitForExit(10000))
        End Using
        ' Delete-and-end leaves a single-space record, the same as an empty close.
        Assert.Equal(" ", File.ReadAllText(Path.Combine(DataFolder, "CommandData.dat"), Text.Encoding.Unicode))
    End Sub

    <Fact>
    Public Sub SelfTestAnswersWithItsExeName()
        Assert.Equal("各Exeのオプション作成1.exe", SelfTestAnswer(Path.Combine(Helpers, "各Exeのオプション作成1.exe"), Home).Trim())
    End Sub
End Class

Imports System.Reflection
Imports DetailViewState

''' <summary>ファイル詳細情報表示.exe (001_DetailViewState).</summary>
Public Class DetailView001Tests
    Implements IDisposable
    ''' <summary>
    ''' Only the test that runs the program as a separate process uses this path; every other test
    ''' works on the in-process form.
    ''' </summary>
    Private ReadOnly Exe As String = Path.Combine(HelperFolder, "ファイル詳細情報表示.exe")

    ''' <summary>Lets the closed forms' windows leave the display before the next test.</summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        ' xUnit makes a new class instance for each Fact and disposes it afterwards, so this pumps
        ' the message queue once after every test.
        Application.DoEvents()
    End Sub

    ''' <summary>The My.Forms default instance, which the program starts and MainForm2 reads.</summary>
    Private Shared Function DefaultMainForm() As MainForm
        ' The My.MyProject type and its Forms property are not public, so the search has to
        ' include non-public, static and instance members.
        Dim any As BindingFlags = BindingFlags.Static Or BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic
        Dim forms As Object = GetType(MainForm).Assembly.GetType("My.MyProject").GetProperty("Forms", any).GetValue(Nothing)
        ' The generated Forms getter builds a MainForm when none is stored or the stored one is
        ' disposed, so each test's Using block can end with a disposed form.
        Return CType(forms.GetType().GetProperty("MainForm", any).GetValue(forms), MainForm)
    End Function

    ''' <summary>
    ''' Starts the default MainForm (its Load runs as at the program's start; the test host's own
    ''' arguments name no file), then loads the target as ReadCommandLine does after reading it.
    ''' </summary>
    Private Shared Function OpenOn(target As String) As MainForm
        Dim form As MainForm = DefaultMainForm()
        form.Show()
        ' The field is set after Show, because Load has already run with the host's arguments;
        ' LoadTarget then rebuilds the rows for the new path.
        SetField(form, "_targetPath", target)
        Invoke(form, "LoadTarget")
        ' Refresh forces the list to be painted now, so anything worked out while drawing is in
        ' place before the test asserts.
        form.ImagePreview.Refresh()
        Return form
    End Function

    ''' <summary>The rows that the list shows for this target.</summary>
    Private Shared Function RowsOn(target As String) As Dictionary(Of String, String)
        ' The form is disposed before the caller sees the dictionary; the dictionary is a copy, so
        ' it stays usable.
        Using form As MainForm = OpenOn(target)
            Return Rows(form)
        End Using
    End Function

    Private Shared Function Rows(form As MainForm) As Dictionary(Of String, String)
        Dim names As String() = CType(GetField(form, "_rowNames"), String())
        Dim values As String() = CType(GetField(form, "_rowValues"), String())
        Dim result As New Dictionary(Of String, String)
        For i As Integer = 0 To names.Length - 1
            ' Rows with an empty name are skipped, and if a name repeats only its first value is
            ' kept. Some names carry a trailing space (for example "実行時の大きさ "), and lookups must
            ' use them exactly as stored.
            If names(i) <> "" AndAlso Not result.ContainsKey(names(i)) Then result(names(i)) = values(i)
        Next
        Return result
    End Function

    ''' <summary>A 40 x 20 JPEG with rating 4, two keywords and EXIF orientation 6 (to be turned a quarter clockwise).</summary>
    Private Shared Function MakePhoto(folder As String) As String
        Dim photo As String = Path.Combine(folder, "写真.jpg")
        Using picture As New Bitmap(40, 20)
            ' Every pixel is red, so a file of any size or codec still decodes to 40 x 20.
            Graphics.FromImage(picture).Clear(Color.Red)
            picture.Save(photo, System.Drawing.Imaging.ImageFormat.Jpeg)
        End Using
        ' The metadata goes in through TagLib after the bitmap is saved. Rating, keywords and
        ' orientation all go into the XMP block, which the True argument creates if the JPEG has
        ' none.
        Using media As TagLib.File = TagLib.File.Create(photo)
            Dim tag As TagLib.Image.ImageTag = CType(media.GetTag(TagLib.TagTypes.XMP, True), TagLib.Image.ImageTag)
            tag.Rating = 4
            tag.Keywords = New String() {"猫", "空"}
            ' RightTop is EXIF orientation 6. The test expects the thumbnail turned a quarter, so
            ' 40 x 20 appears as 20 x 40.
            tag.Orientation = TagLib.Image.ImageOrientation.RightTop
            media.Save()
        End Using
        Return photo
    End Function

    ''' <summary>OpenOn the photo of MakePhoto, in a new HOME.</summary>
    Private Shared Function OpenOnPhoto() As MainForm
        Return OpenOn(MakePhoto(NewHome()))
    End Function

    <Fact>
    Public Sub ImageFileListsItsDetailsRatingAndTurnedThumbnail()
        Using form As MainForm = OpenOnPhoto()
            Dim list As Dictionary(Of String, String) = Rows(form)
            Assert.Equal("写真.jpg", list("名前"))
            Assert.Equal("写真.jpg", form.FileNameLabel.Text)
            Assert.Matches("KB  \([0-9,]+バイト\)$", list("サイズ"))   ' the exact byte count follows from 1024 bytes
            Assert.Equal("40 × 20", list("大きさ"))
            ' The two keywords are joined with "; " in the order they were written.
            Assert.Equal("猫; 空", list("タグ"))
            Assert.StartsWith("4", list("評価"))
            ' The star string repeats ★ once per rating point: rating 4 gives four stars.
            Assert.Equal("★★★★", GetField(form, "_ratingStars"))
            ' The thumbnail is turned by the 向き column: 40 x 20 shows as 20 x 40.
            Assert.Equal(New Size(20, 40), form.IconPreview.Image.Size)
        End Using
    End Sub

    Private Shared Function RowOf(form As MainForm, name As String) As Integer
        ' Gives -1 when no row has that name; ClickRow would then aim above the list.
        Return Array.IndexOf(CType(GetField(form, "_rowNames"), String()), name)
    End Function

    ''' <summary>A press and release on one point of a row of the list, as a click is.</summary>
    Private Shared Sub ClickRow(form As MainForm, row As Integer, button As MouseButtons)
        ' A row is _lineHeight plus 6 pixels tall. Aiming 2 pixels below the row's top keeps the
        ' point inside the row: with _lineHeight 14, row 3 is hit at y = 3 * 20 + 2 = 62.
        Dim rowHeight As Integer = CInt(GetField(form, "_lineHeight")) + 6
        Dim e As New MouseEventArgs(button, 1, 10, row * rowHeight + 2, 0)
        ' The same event arguments go to both handlers, so the pointer does not move between press
        ' and release. The form then treats it as a click rather than a drag.
        Invoke(form, "ImagePreview_MouseDown", form.ImagePreview, e)
        Invoke(form, "ImagePreview_MouseUp", form.ImagePreview, e)
    End Sub

    <Fact>
    Public Sub AnimatedGifGetsItsFrameRows()
        Dim home As String = NewHome()
        Dim gif As String = Path.Combine(home, "動き.gif")   ' 2 x 2, two frames of 100 and 300 ms
        File.WriteAllBytes(gif, Convert.FromBase64String("R0lGODlhAgACAIEAAP8AAAAA/wAAAP///yH/C05FVFNDQVBFMi4wAwEAAAAh+QQACgAAACwAAAAAAgACAAACAwSAAgAh+QQAHgAAACwAAAAAAgACAAACA0ySAgA7"))
        Dim list As Dictionary(Of String, String) = RowsOn(gif)
        Assert.Equal("2 枚", list("フレーム数"))
        ' Traced from the two frame times: the average interval is (100 + 300) / 2 = 200 ms, the
        ' rate is 1000 / 200 = 5 frames a second, and the total time is 0.4 s.
        Assert.Equal("5 フレーム/秒", list("フレーム率"))
        Assert.Equal("200 ミリ秒", list("平均フレーム間隔"))
        Assert.Equal("0.4 秒", list("再生時間"))
    End Sub

    <Fact>
    Public Sub FileOverTwoGigabytesListsItsByteCount()
        Dim video As String = Path.Combine(NewHome(), "長い動画.mp4")
        Try
            Using stream As New FileStream(video, FileMode.Create)
                ' 3 * 1024^3 = 3,221,225,472. The value is well past Int32.MaxValue, so the size
                ' row must keep the count in a 64-bit value to show it whole.
                stream.SetLength(3L * 1024 * 1024 * 1024)   ' sparse: it takes no room on disk
            End Using
            Assert.EndsWith("(3,221,225,472バイト)", RowsOn(video)("サイズ"))
        Finally
            ' The Finally block removes the large file even when the assertion fails.
            File.Delete(video)
        End Try
    End Sub

    <Fact>
    Public Sub FolderListsItsFileCountAndTotalSize()
        Dim home As String = NewHome()
        Dim folder As String = Path.Combine(home, "束")
        ' The subfolder 下 is empty and must not be counted: the list reports files directly in 束
        ' only.
        Directory.CreateDirectory(Path.Combine(folder, "下"))
        File.WriteAllBytes(Path.Combine(folder, "a.bin"), New Byte(999) {})
        File.WriteAllBytes(Path.Combine(folder, "b.bin"), New Byte(1999) {})
        Dim list As Dictionary(Of String, String) = RowsOn(folder)
        Assert.Equal("束", list("名前"))
        Assert.Equal("2  ※サブフォルダ含まず", list("ファイル数"))
        ' 1000 + 2000 = 3000 bytes, and 3000 / 1024 = 2.9297. The shown 2.92 means the KB figure
        ' is cut to two decimals, not rounded.
        Assert.Equal("2.92 KB ( 3,000 バイト )  ※サブフォルダ含まず", list("ファイル合計サイズ"))
    End Sub

    <Fact>
    Public Sub ShortcutListsItsOwnRowsAndTheBoxSwitchesToItsTarget()
        Dim home As String = NewHome()
        Dim photo As String = MakePhoto(home)
        Dim link As String = Path.Combine(home, "写真への短切.lnk")
        Dim shortcut As Object = CreateObject("WScript.Shell").CreateShortcut(link)
        shortcut.TargetPath = photo
        shortcut.Arguments = "/演奏秒 5"
        shortcut.Description = "説明"
        ' WindowStyle 7 is the shortcut's minimized style, which the list shows as "Form最小化
        ' (minimized)".
        shortcut.WindowStyle = 7
        shortcut.WorkingDirectory = home
        ' The icon index ",0" is not shown: the アイコン名 row holds the path alone.
        shortcut.IconLocation = photo & ",0"
        shortcut.Save()
        Using form As MainForm = DefaultMainForm()
            form.Show()
            ' What ReadCommandLine does with a .lnk path before LoadTarget.
            Dim target As String = "", found As Boolean
            SetField(form, "_targetPath", link)
            ' Fills the target path and the form's _iconLocation from the .lnk. found is not
            ' checked here, because the target photo exists.
            form.ReadShortcutDetails(link, target, form._iconLocation, found)
            SetField(form, "_linkTarget", target)
            Invoke(form, "LoadTarget")
            Dim list As Dictionary(Of String, String) = Rows(form)
            Assert.Equal("写真への短切.lnk", list("名前"))
            Assert.Equal("/演奏秒 5", list("オプションコマンド"))
            Assert.Equal("説明", list("コメント").Trim())
            Assert.Equal("Form最小化 (minimized)", list("実行時の大きさ "))
            Assert.Equal(home, list("作業フォルダ"))
            Assert.Equal(photo, list("アイコン名 "))
            ' Checking the box alone makes the list switch to the target's rows, with no call to
            ' LoadTarget. Rows only a shortcut has, such as オプションコマンド, disappear.
            form.ShowLinkTargetCheck.Checked = True
            list = Rows(form)
            Assert.Equal("写真.jpg", list("名前"))
            Assert.False(list.ContainsKey("オプションコマンド"))
        End Using
    End Sub

    <Fact>
    Public Sub StartOnAShortcutWithoutTargetShowsItAndDisablesTheTargetBox()
        Dim home As String = NewHome()
        Dim link As String = Path.Combine(home, "先なし.lnk")
        Dim shortcut As Object = CreateObject("WScript.Shell").CreateShortcut(link)
        shortcut.TargetPath = Path.Combine(home, "ない.txt")
        shortcut.Save()
        Using p As Process = StartExe(Exe, """" & link & """", home)
            Try
                Dim names As New List(Of String)
                ' Polls up to 60 times, 250 ms apart, which gives about 15 seconds. It stops early
                ' once the not-found window appears, and every pass rebuilds the list of titles of
                ' all visible windows.
                For i As Integer = 1 To 60
                    names.Clear()
                    For Each id As String In XOut("search --onlyvisible --name .").Split(ControlChars.Lf)
                        If id <> "" Then names.Add(XOut("getwindowname " & id).Trim())
                    Next
                    If names.Contains("リンク先見つからず") Then Exit For
                    Threading.Thread.Sleep(250)
                Next
                Assert.Contains("先なし.lnk", names)
                Assert.Contains("リンク先見つからず", names)
                Assert.Contains("詳細情報", names)
            Finally
                ' The program is still running when the asserts end, so it is killed in Finally
                ' whether they pass or fail.
                p.Kill()
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub SaveAllRowsAppendsABlockToTheDesktopTextFile()
        Dim home As String = NewHome()
        Directory.CreateDirectory(Path.Combine(home, "Desktop"))
        Dim photo As String = MakePhoto(home)
        Using form As MainForm = OpenOn(photo)
            ' Saving twice checks that the second save adds a second block instead of overwriting
            ' the first.
            Invoke(form, "SaveAllMenuItem_Click", form, EventArgs.Empty)
            Invoke(form, "SaveAllMenuItem_Click", form, EventArgs.Empty)
        End Using
        ' The file name swaps the extension dot for an underscore, and the text is read as UTF-16
        ' (Encoding.Unicode).
        Dim text As String = File.ReadAllText(Path.Combine(home, "Desktop", "写真_jpg  全プロパティ情報.txt"), System.Text.Encoding.Unicode)
        Dim header As String = "＊＊＊＊＊＊＊　　写真.jpg    全プロパティ情報　　＊＊＊＊＊＊＊" & Environment.NewLine & " " & Environment.NewLine & photo & Environment.NewLine
        Assert.StartsWith(header, text)
        Assert.Contains(Environment.NewLine & "名前 = ""写真.jpg""" & vbCrLf & "サイズ = ", text)
        ' Splitting on the header gives one more piece than there are headers, so two saves give
        ' three pieces.
        Assert.Equal(2, text.Split(New String() {header}, StringSplitOptions.None).Length - 1)
    End Sub

    <Fact>
    Public Sub DragWheelAndBarScrollTheList()
        Using form As MainForm = OpenOnPhoto()
            Dim rowHeight As Integer = CInt(GetField(form, "_lineHeight"))
            Invoke(form, "ImagePreview_MouseDown", form.ImagePreview, New MouseEventArgs(MouseButtons.Left, 1, 200, 100, 0))
            ' Dragging up by two row heights moves the top row down by two. This offset uses
            ' _lineHeight without the 6 pixels ClickRow adds.
            Invoke(form, "ImagePreview_MouseMove", form.ImagePreview, New MouseEventArgs(MouseButtons.Left, 0, 200, 100 - 2 * rowHeight, 0))
            Assert.Equal(2, GetField(form, "_topRow"))
            Invoke(form, "ImagePreview_MouseMove", form.ImagePreview, New MouseEventArgs(MouseButtons.Left, 0, 130, 100, 0))
            Assert.Equal(0, GetField(form, "_topRow"))
            Assert.Equal(48, GetField(form, "_scrollX"))   ' 70 px: a 32 px dead zone, then whole 16 px steps
            ' A wheel delta of -120 is one notch down and moves the list one row further, from 0
            ' to 1.
            Invoke(form, "MainForm_MouseWheel", form, New MouseEventArgs(MouseButtons.None, 0, 0, 0, -120))
            Assert.Equal(1, GetField(form, "_topRow"))
            form.PreviewScrollBar.Value = 20
            ' The handler takes its value from the bar, so Value is set before the event is
            ' raised.
            Invoke(form, "PreviewScrollBar_Scroll", form.PreviewScrollBar, New ScrollEventArgs(ScrollEventType.ThumbTrack, 20))
            Assert.Equal(20, GetField(form, "_scrollX"))
        End Using
    End Sub

    <Fact>
    Public Sub LeftClickMarksARowThatAnotherCopyPicksUpFromTheSavedFile()
        Using form As MainForm = OpenOnPhoto()
            ' BitFlags is shared and survives earlier tests, so it is cleared before the first
            ' click is checked.
            Array.Clear(SharedState.BitFlags, 0, SharedState.BitFlags.Length)
            ClickRow(form, 0, MouseButtons.Left)
            Assert.True(SharedState.BitFlags(0), "the 名前 row (column 0) is marked")
            Invoke(form, "SaveTimer_Tick", form, EventArgs.Empty)
            Dim saved As String() = File.ReadAllLines(Path.Combine(AppData(), "Galrero", "DragDrop", "詳細表示保存設定.dat"))
            ' After the save tick, the second line of the settings file holds the flag for column
            ' 0.
            Assert.Equal("1", saved(1).Trim())
            ' Another copy sees the file change on its status timer and takes the marks.
            SharedState.BitFlags(0) = False
            Invoke(form, "StatusTimer_Tick", form, EventArgs.Empty)
            Assert.True(SharedState.BitFlags(0))
            ClickRow(form, 0, MouseButtons.Left)
            Assert.False(SharedState.BitFlags(0), "a second click clears the mark")
        End Using
    End Sub

    <Fact>
    Public Sub RightClickMenuCopiesTheValueTheLineTheMarkedRowsAndAllRows()
        Using form As MainForm = OpenOnPhoto()
            Array.Clear(SharedState.BitFlags, 0, SharedState.BitFlags.Length)
            ClickRow(form, 0, MouseButtons.Left)
            ' The right click on the 評価 row names that row's value in the menu. The left click on
            ' row 0 beforehand leaves 名前 as the only marked row.
            ClickRow(form, RowOf(form, "評価"), MouseButtons.Right)
            Assert.Equal("「4 つ星 ★★★★」 をコピー", form.CopyValueMenuItem.Text)
            Invoke(form, "CopyValueMenuItem_Click", form, EventArgs.Empty)
            Assert.Equal("4 つ星 ★★★★", Clipboard.GetText())
            Invoke(form, "CopyLineMenuItem_Click", form, EventArgs.Empty)
            Assert.Equal("評価 = ""4 つ星 ★★★★""", Clipboard.GetText())
            Invoke(form, "CopySelectedRowsMenuItem_Click", form, EventArgs.Empty)
            ' Only the marked row is copied, in the form name = "value".
            Assert.Equal("名前 = ""写真.jpg""", Clipboard.GetText())
            Invoke(form, "CopyAllRowsMenuItem_Click", form, EventArgs.Empty)
            Dim all As String = Clipboard.GetText()
            Assert.StartsWith("名前 = ""写真.jpg""" & vbCrLf & "サイズ = ", all)
            ' In the all-rows copy the stars are in parentheses, unlike the single-value copy.
            Assert.Contains("評価 = ""4 つ星 (★★★★)""", all)
        End Using
    End Sub

    <Fact>
    Public Sub TopMostBoxAndMenuItemGoTogetherAndTheMenuCloses()
        Using form As MainForm = OpenOnPhoto()
            Assert.True(form.TopMost, "Load turns it on")
            form.TopMostCheck.Checked = False
            Assert.False(form.TopMost)
            Assert.False(form.TopMostMenuItem.Checked)
            ' The menu item and the box keep each other in step, in both directions, together with
            ' the form's TopMost.
            form.TopMostMenuItem.PerformClick()
            Assert.True(form.TopMostCheck.Checked)
            Assert.True(form.TopMost)
            form.CloseMenuItem.PerformClick()
            ' The close item hides the form; it is still there for the Using block to dispose.
            Assert.False(form.Visible)
        End Using
    End Sub

    <Fact>
    Public Sub ZoomButtonLeftHalfEnlargesAndRightHalfShrinksToOne()
        Using form As MainForm = OpenOnPhoto()
            SetField(form, "_uiScale", 1.5F)
            ' A press at x = 1 is in the left half and adds 0.2: 1.5 becomes 1.7.
            Invoke(form, "ZoomButton_MouseDown", form.ZoomButton, New MouseEventArgs(MouseButtons.Left, 1, 1, 1, 0))
            Assert.Equal(1.7, CDbl(GetField(form, "_uiScale")), 3)
            For i As Integer = 1 To 5
                ' Five presses near the right edge shrink the scale and stop at exactly 1.0, not
                ' lower.
                Invoke(form, "ZoomButton_MouseDown", form.ZoomButton, New MouseEventArgs(MouseButtons.Left, 1, form.ZoomButton.Width - 1, 1, 0))
            Next
            Assert.Equal(1.0F, GetField(form, "_uiScale"))
        End Using
    End Sub

    <Fact>
    Public Sub ClickOnTheThumbnailOpensOneImageWindow()
        Using form As MainForm = OpenOnPhoto()
            Invoke(form, "IconPreview_Click", form.IconPreview, EventArgs.Empty)
            ' The second click must not open another window while the first is open.
            Invoke(form, "IconPreview_Click", form.IconPreview, EventArgs.Empty)
            Dim windows As New List(Of MainForm2)
            For Each open As Form In Application.OpenForms
                If TypeOf open Is MainForm2 Then windows.Add(CType(open, MainForm2))
            Next
            Assert.Equal(1, windows.Count)
            ' The title shows the turned size, 20×40, not the stored 40 x 20.
            Assert.Equal("写真.jpg ( 20×40 ) ", windows(0).Text)
            Assert.True(form._isImageWindowDisabled)
            windows(0).Close()
            ' Closing the image window clears the flag again, so the thumbnail can open a new one.
            Assert.False(form._isImageWindowDisabled)
        End Using
    End Sub

    <Fact>
    Public Sub EachStartTakesTheNextCascadePosition()
        Using form As MainForm = OpenOnPhoto()
            Dim positions As String = Path.Combine(AppData(), "Galrero", "DragDrop", "詳細情報位置.txt")
            ' One start leaves "0,16" in the position file, and the form sits at the shared left
            ' and top.
            Assert.Equal("0,16", File.ReadAllText(positions).Trim())
            Assert.Equal(New Point(SharedState.WindowLeft, SharedState.WindowTop), form.Location)
            Dim first As New Point(SharedState.WindowLeft, SharedState.WindowTop)
            ' Each further save moves the cascade 16 pixels: the file goes from 0,16 to 0,32, and
            ' the window's left and top each gain 16.
            Call New DetailViewSettings().SaveWindowPosition()   ' as the next copy's Load does
            Assert.Equal("0,32", File.ReadAllText(positions).Trim())
            Assert.Equal(New Point(first.X + 16, first.Y + 16), New Point(SharedState.WindowLeft, SharedState.WindowTop))
            Assert.True(form.Width <= Screen.PrimaryScreen.WorkingArea.Width)
        End Using
    End Sub

    <Fact>
    Public Sub WaitWindowTurnsToLoadingAndIsHiddenWhenTheListIsShown()
        Using form As MainForm = OpenOnPhoto()
            Dim wait As WaitForm = CType(GetField(form, "_waitForm"), WaitForm)
            ' After a load the wait window still reads 読込中 but is hidden once the list is on
            ' screen.
            Assert.Equal("読込中", wait.StatusLabel.Text)
            Assert.False(wait.Visible)
        End Using
    End Sub
End Class

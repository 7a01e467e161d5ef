' Resolves an entry clicked in RichTextBox_AllFileNameのみ to a path, previews it in PictureBox画像
' and writes it into Label挿入File名, which PlayMusic, PlayVideo and the right-click opener read as
' the chosen file. The short-music tab's controls feed UpdateShortMusicSettings, which copies them
' into _musicSettings, refreshes their summary labels and keeps the start and end positions apart.
' PlayMusic hides the form and waits for the external player, then LoadPlayerChanges reads back a
' settings file that may have changed during playback; PlayVideo only starts its player.
' ToggleView swaps the two list views and keeps the line stored in _currentLine on screen and
' selected.
Imports System.Media
Imports System.Threading

Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

    Friend WithEvents ExtensionComboBox As System.Windows.Forms.ComboBox

    Private Sub LoadPreview(ByVal filePath As String)

        If IO.File.Exists(filePath) = True Then
            ' A blank 80x80 preview is shown first, so the previous entry's image is replaced at
            ' once even if everything below fails.
            Dim bmp As New Bitmap(80, 80)
            ' SetPreviewImage is always handed a clone, so PictureBox画像 owns its own copy and bmp
            ' can be disposed here without affecting the display.
            SetPreviewImage(DirectCast(bmp.Clone(), System.Drawing.Image))
            Dim g As Graphics
            Try

                ' Loading fails for files that are not images, which drops into the Catch and the
                ' associated-icon fallback.
                Dim InputImage As Bitmap = CType(Bitmap.FromFile(filePath), Bitmap)
                'Bitmapオブジェクトを作成

                Dim 新bmp As New Bitmap(InputImage.Width, InputImage.Height)
                ' The file's bitmap is copied by drawing it into a new bitmap, so InputImage,
                ' which keeps the file open while it lives, can be disposed and the copy shown
                ' instead.
                bmp.Dispose()
                bmp = 新bmp
                'ImageオブジェクトのGraphicsオブジェクトを作成
                g = Graphics.FromImage(bmp)
                g.DrawImage(InputImage, 0, 0, InputImage.Width, InputImage.Height)
                g.Dispose()
                'リソースを解放する
                SetPreviewImage(DirectCast(bmp.Clone(), System.Drawing.Image))
                InputImage.Dispose()
                bmp.Dispose()
                ' Zoom scales the full-size copy to fit the box and keeps its proportions, while
                ' the other branches draw fixed-size images.
                PictureBox画像.SizeMode = PictureBoxSizeMode.Zoom

            Catch ex As System.Exception

                Try
                    Dim ICON_Cast As Bitmap
                    ' A file that is not an image shows the icon Windows associates with it; if
                    ' extracting or drawing that also fails, the inner Catch shows a blank square
                    ' and sets the label to "ファイル使用不能".
                    ICON_Cast = System.Drawing.Icon.ExtractAssociatedIcon(filePath).ToBitmap

                    g = Graphics.FromImage(bmp)
                    Dim Image_X, Image_Y As Integer
                    ' 16 * 2.5 is the Double 40.0, stored as 40, so icons are drawn 40 pixels
                    ' square.
                    Dim Image_サイズ As Integer = 16 * 2.5

                    ' Example: an 80-pixel-wide box gives X = 40 - 20 = 20; a fractional result
                    ' such as 20.5 is rounded to even on the Integer assignment, giving 20.
                    Image_X = (PictureBox画像.Width / 2) - (Image_サイズ / 2)
                    Image_Y = (PictureBox画像.Height / 2) - (Image_サイズ / 2)

                    g.DrawImage(ICON_Cast, Image_X, Image_Y, Image_サイズ, Image_サイズ)
                    g.Dispose()

                    SetPreviewImage(DirectCast(bmp.Clone(), System.Drawing.Image))
                    ICON_Cast.Dispose()
                    bmp.Dispose()

                Catch ex2 As System.Exception

                    bmp.Dispose()
                    bmp = New Bitmap(80, 80)
                    SetPreviewImage(DirectCast(bmp.Clone(), System.Drawing.Image))

                    bmp.Dispose()
                    Label挿入File名.Text = "ファイル使用不能"
                End Try

            End Try

        Else
            ' A folder gets the Folder_Image resource drawn 40 pixels square, centred the same way
            ' as the icon fallback.
            If IO.Directory.Exists(filePath) = True Then

                Dim bmp As New Bitmap(80, 80)
                Dim g As Graphics
                Dim Image_X, Image_Y As Integer

                ' The clone is disposed once it has been drawn, leaving the resource itself
                ' untouched.
                Dim InputImage = My.Resources.Folder_Image.Clone

                g = Graphics.FromImage(bmp)
                Dim Image_サイズ As Integer = 16 * 2.5

                Image_X = (PictureBox画像.Width / 2) - (Image_サイズ / 2)
                Image_Y = (PictureBox画像.Height / 2) - (Image_サイズ / 2)

                g.DrawImage(InputImage, Image_X, Image_Y, Image_サイズ, Image_サイズ)
                g.Dispose()

                SetPreviewImage(DirectCast(bmp.Clone(), System.Drawing.Image))
                bmp.Dispose()
                DirectCast(InputImage, IDisposable).Dispose()

            Else
                ' A path that is neither a file nor a folder gets a red crossed 32-pixel
                ' square, and Label挿入File名 is cleared.
                Dim bmp As New Bitmap(80, 80)
                Dim g As Graphics
                g = Graphics.FromImage(bmp)
                '赤い四角を描く
                Dim Image_X, Image_Y As Integer
                ' 16 * 2 * 1 gives 32; with an 80-pixel box the square spans 24 to 56 on each
                ' axis.
                Dim Image_サイズ As Integer = 16 * 2 * 1

                Image_X = (PictureBox画像.Width / 2) - (Image_サイズ / 2)
                Image_Y = (PictureBox画像.Height / 2) - (Image_サイズ / 2)

                g.DrawRectangle(Pens.Red, Image_X, Image_Y, Image_サイズ, Image_サイズ)
                ' The two diagonals form the cross, first bottom-left to top-right, then top-left
                ' to bottom-right.
                g.DrawLine(Pens.Red, Image_X, Image_Y + Image_サイズ, Image_X + Image_サイズ, Image_Y)
                g.DrawLine(Pens.Red, Image_X, Image_Y, Image_X + Image_サイズ, Image_Y + Image_サイズ)
                g.Dispose()

                SetPreviewImage(DirectCast(bmp.Clone(), System.Drawing.Image))
                bmp.Dispose()
                Label挿入File名.Text = ""

            End If

        End If
    End Sub

    ''' <summary>
    ''' The new image is swapped in before the old one is disposed, so PictureBox画像 is not left
    ''' holding a disposed image; the caller hands over image and must not dispose it.
    ''' </summary>
    Private Sub SetPreviewImage(ByVal image As System.Drawing.Image)
        Dim 旧画像 As System.Drawing.Image = PictureBox画像.Image
        PictureBox画像.Image = image
        If 旧画像 IsNot Nothing Then
            旧画像.Dispose()
        End If
    End Sub

    Private Sub OpenFileOnRightClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles RichTextBox_AllFileNameのみ.MouseDown
        '右クリックでファイル起動

        If e.Button = MouseButtons.Right Then
            ' SelectFileNameAtPoint writes the path into Label挿入File名, so it must run before
            ' Label挿入File名.Text is read.
            SelectFileNameAtPoint(e.X, e.Y)
            Dim path_ As String

            path_ = Label挿入File名.Text

            ' Texts such as "ファイルなし", written by SelectFileNameAtPoint when no line is found, are
            ' neither a file nor a folder, so nothing is opened.
            If Not IO.File.Exists(path_) And Not IO.Directory.Exists(path_) Then
                Exit Sub
            End If

            ' The list is disabled while the UI thread sleeps two seconds after HostOpen.Start,
            ' then enabled and focused again.
            RichTextBox_AllFileNameのみ.Enabled = False
            HostOpen.Start(path_)
            Thread.Sleep(2000)
            RichTextBox_AllFileNameのみ.Enabled = True
            RichTextBox_AllFileNameのみ.Focus()
        End If

    End Sub

    ''' <summary>
    ''' Taking focus on hover gives the box input focus without a click.
    ''' </summary>
    Private Sub FocusFileNames(ByVal sender As Object, ByVal e As System.EventArgs) Handles RichTextBox_AllFileNameのみ.MouseHover
        RichTextBox_AllFileNameのみ.Focus()
    End Sub

    ''' <summary>
    ''' Both buttons reach SelectFileNameAtPoint on release, so a right click runs it on MouseDown
    ''' and again on MouseUp.
    ''' </summary>
    Private Sub OnFileNameMouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles RichTextBox_AllFileNameのみ.MouseUp
        SelectFileNameAtPoint(e.X, e.Y)
    End Sub

    ''' <summary>
    ''' Finds the line under (x, y), selects it, turns it into a path, writes that to Label挿入File名
    ''' and previews it; afterwards _requestedProgram decides whether a tab is switched to.
    ''' </summary>
    Private Sub SelectFileNameAtPoint(ByVal x As Integer, ByVal y As Integer)
        Dim 開始位置, 終了位置, 番号 As Integer
        Dim 行 As String
        Dim 文字位置, 行番号, 行頭 As Integer
        Dim bmp As Bitmap
        Dim i As Integer
        Dim 一文字, 番号文字 As String

        文字位置 = RichTextBox_AllFileNameのみ.GetCharIndexFromPosition(New Point(x, y))
        行頭 = RichTextBox_AllFileNameのみ.GetFirstCharIndexOfCurrentLine()
        行番号 = RichTextBox_AllFileNameのみ.GetLineFromCharIndex(文字位置)
        行頭 = RichTextBox_AllFileNameのみ.GetFirstCharIndexFromLine(行番号)
        ' _currentLine is kept so ToggleView can select the same line in the other view.
        _currentLine = 行番号

        ' Lines is indexed directly; an index past its end, as on an empty box, throws, and the
        ' Catch shows a blank preview and "ファイルなし", which PlayMusic and PlayVideo treat as no
        ' file.
        Try
            行 = RichTextBox_AllFileNameのみ.Lines(行番号)
        Catch ex As Exception
            bmp = New Bitmap(80, 80)
            SetPreviewImage(DirectCast(bmp.Clone(), System.Drawing.Image))
            bmp.Dispose()
            Label挿入File名.Text = "ファイルなし"
            Exit Sub
        End Try

        RichTextBox_AllFileNameのみ.SelectionStart = 行頭
        RichTextBox_AllFileNameのみ.SelectionLength = Len(行)

        開始位置 = 0
        終了位置 = 0
        ' Each "(" moves the start to the character after it, and the first ")" ends the scan by
        ' pushing i past Len(行), so the number lies between the last "(" before the first ")" and
        ' that ")". Example: "song (12) a" has "(" at 6 and ")" at 9, giving start 7, end 8 and
        ' the text "12".
        For i = 1 To Len(行)
            一文字 = Mid(行, i, 1)
            If 一文字 = "(" Then
                開始位置 = i + 1
            End If
            If 一文字 = ")" Then
                終了位置 = i - 1
                i = 10000
            End If
        Next

        番号 = 0
        ' Val reads leading digits only, so "12x" gives 12, and that number indexes FoundFiles; a
        ' line without such parentheses is used as the path itself.
        If 開始位置 >= 1 And 終了位置 >= 2 Then
            番号文字 = Mid(行, 開始位置, 終了位置 - 開始位置 + 1)
            番号 = CInt(Val(番号文字))
            行 = FoundFiles(番号)
        End If

        Label挿入File名.Text = 行
        LoadPreview(行)

        ' _requestedProgram 0 and 1 only select and preview, while 2 to 4 also switch tabs. DoEvents
        ' lets the new tab paint before FlashControl blocks the UI thread.
        If _requestedProgram = 0 Then
            Exit Sub
        End If

        Select Case _requestedProgram
            ' Case 1 does nothing beyond the selection and preview above.
            Case 1
            Case 2
                TabControl1.SelectedTab = TabPage短時間タイマー
                Application.DoEvents()
                FlashControl(Button短時間タイマー実行)
            Case 3
                TabControl1.SelectedTab = TabPage短時音楽
                ' When the box was checked, unchecking it fires OnWholeSongChecked, which enables
                ' the play-length and position controls before they are flashed.
                CheckBox短時音楽_一曲全部.Checked = False
                Application.DoEvents()
                FlashControl(TabPage演奏時間)
                FlashControl(Button短時音楽実行)
            Case 4
                TabControl1.SelectedTab = TabPage短時動画
                Application.DoEvents()
                FlashControl(Button短時動画実行)
        End Select
    End Sub

    Private Sub TextBox拡張子_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox拡張子.Enter
    End Sub

    ''' <summary>
    ''' Run on mouse leave, this strips both half-width and full-width spaces. Example: "jpg, png"
    ''' becomes "jpg,png" with an asterisk sound.
    ''' </summary>
    Private Sub RemoveSpaces(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox拡張子.MouseLeave
        'Text書換後に空白削除
        Dim 元の文字 As String = TextBox拡張子.Text
        Dim 新しい文字 As String = ""
        Dim i As Integer
        Dim 一文字 As String

        For i = 1 To Len(元の文字)
            一文字 = Mid(元の文字, i, 1)
            If 一文字 = " " Or 一文字 = "　" Then
                Continue For
            End If
            新しい文字 &= 一文字
        Next

        ' Text is written back only when a space was removed, since assigning it raises
        ' TextChanged, which unchecks CheckBox拡張子指定.
        If 元の文字 <> 新しい文字 Then
            My.Computer.Audio.PlaySystemSound(SystemSounds.Asterisk)
            TextBox拡張子.Text = 新しい文字
        End If
    End Sub

    ''' <summary>
    ''' While _isApplyingExtension is True, text changes leave _hasPendingCheck and CheckBox拡張子指定
    ''' unchanged; otherwise any change, including one written by RemoveSpaces, unchecks it.
    ''' </summary>
    Private Sub MarkCheckSuppressed(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox拡張子.TextChanged
        If _isApplyingExtension Then
            Exit Sub
        End If
        _hasPendingCheck = True
        CheckBox拡張子指定.Checked = False
    End Sub

    ''' <summary>
    ''' Shows one of the two list boxes and aligns it with the other: the top line of the box being
    ''' hidden becomes the top line of the one being shown, and line _currentLine is selected again.
    ''' Line numbers are carried across unchanged.
    ''' </summary>
    Private Sub ToggleView(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBoxファイル名のみ.CheckedChanged
        Dim 選択長, 文字位置, 行番号, 表示行頭 As Integer
        Dim 行 As String
        Dim 現在行頭, 括弧位置, 選択長2, 文字位置2, 行番号2, 表示行頭2 As Integer
        Dim 行2 As String
        Dim 現在行頭2, i As Integer
        Dim 一文字 As String

        Try
            ' The point (4, 4) lies in the first visible line, so its line number is the hidden
            ' box's top line.
            If CheckBoxファイル名のみ.Checked Then
                RichTextBox_AllFileNameのみ.Visible = True
                RichTextBox_AllFile.Visible = False

                文字位置 = RichTextBox_AllFile.GetCharIndexFromPosition(New Point(4, 4))
                表示行頭 = RichTextBox_AllFile.GetFirstCharIndexOfCurrentLine()
                行番号 = RichTextBox_AllFile.GetLineFromCharIndex(文字位置)
                表示行頭 = RichTextBox_AllFileNameのみ.GetFirstCharIndexFromLine(行番号)
                現在行頭 = RichTextBox_AllFileNameのみ.GetFirstCharIndexFromLine(_currentLine)
                行 = RichTextBox_AllFileNameのみ.Lines(_currentLine)
                選択長 = Len(行)

                ' Moving the caret to the end first makes the next ScrollToCaret scroll upward,
                ' which brings the target line to the top of the view. With empty text,
                ' Text.Length - 1 is -1, SelectionStart throws and the Catch ends the handler with
                ' the boxes already swapped.
                RichTextBox_AllFileNameのみ.SelectionStart = RichTextBox_AllFileNameのみ.Text.Length - 1
                RichTextBox_AllFileNameのみ.ScrollToCaret()
                RichTextBox_AllFileNameのみ.SelectionStart = 表示行頭
                RichTextBox_AllFileNameのみ.SelectionLength = 4
                RichTextBox_AllFileNameのみ.ScrollToCaret()
                RichTextBox_AllFileNameのみ.Focus()
                RichTextBox_AllFileNameのみ.Refresh()
                ' The final selection covers the whole of line _currentLine, as
                ' SelectFileNameAtPoint made it.
                RichTextBox_AllFileNameのみ.SelectionStart = 現在行頭
                RichTextBox_AllFileNameのみ.SelectionLength = 選択長
                RichTextBox_AllFileNameのみ.Focus()
                RichTextBox_AllFileNameのみ.Refresh()
                Exit Sub
            End If

            RichTextBox_AllFileNameのみ.Visible = False
            RichTextBox_AllFile.Visible = True
            Label挿入File名.Focus()

            文字位置2 = RichTextBox_AllFileNameのみ.GetCharIndexFromPosition(New Point(4, 4))
            表示行頭2 = RichTextBox_AllFileNameのみ.GetFirstCharIndexOfCurrentLine()
            行番号2 = RichTextBox_AllFileNameのみ.GetLineFromCharIndex(文字位置2)
            表示行頭2 = RichTextBox_AllFile.GetFirstCharIndexFromLine(行番号2)
            現在行頭2 = RichTextBox_AllFile.GetFirstCharIndexFromLine(_currentLine)
            行2 = RichTextBox_AllFile.Lines(_currentLine)
            選択長2 = Len(行2)

            括弧位置 = 1
            ' Setting i to Len(行2) makes Next end the loop at the first ")".
            For i = 1 To Len(行2)
                一文字 = Mid(行2, i, 1)
                If 一文字 = ")" Then
                    括弧位置 = i
                    i = Len(行2)
                End If
            Next

            ' Same scroll-to-end-then-back sequence as for RichTextBox_AllFileNameのみ above.
            RichTextBox_AllFile.SelectionStart = RichTextBox_AllFile.Text.Length - 1
            RichTextBox_AllFile.ScrollToCaret()
            RichTextBox_AllFile.SelectionStart = 表示行頭2
            RichTextBox_AllFile.SelectionLength = 4
            RichTextBox_AllFile.ScrollToCaret()
            RichTextBox_AllFile.Refresh()
            RichTextBox_AllFile.SelectionStart = 現在行頭2
            ' In RichTextBox_AllFile only the text up to and including the first ")" is selected;
            ' without one, just the first character.
            RichTextBox_AllFile.SelectionLength = 括弧位置
            RichTextBox_AllFile.Focus()
            RichTextBox_AllFile.Refresh()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Builds the argument string from Label挿入File名 and _musicSettings.OptionText, runs
    ''' _shortMusicPath with it and, once that program exits, offers to load settings changed during
    ''' playback.
    ''' </summary>
    Private Sub PlayMusic(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button短時音楽実行.Click
        ' Resetting _requestedProgram stops later clicks in the list from switching tabs and
        ' flashing buttons.
        _requestedProgram = 0
        _musicSettings.SentFile = ""
        _musicSettings.SentOptions = ""

        Dim ファイル名, オプション, 引数 As String
        Dim 引用符 As String = """"

        ファイル名 = Label挿入File名.Text
        ' These four texts mean no file. SentFile and SentOptions record the file and options actually
        ' sent, and are cleared again when a check box drops them.
        If ファイル名 = "" Or ファイル名 = "なし" Or ファイル名 = "Fileなし" Or ファイル名 = "ファイルなし" Then
            ファイル名 = ""
        Else
            _musicSettings.SentFile = ファイル名
            ファイル名 = 引用符 & ファイル名 & 引用符
        End If

        オプション = _musicSettings.OptionText
        ' A non-empty option gets a leading space, so with no file the arguments start with it:
        ' OptionText -x alone gives " -x".
        If オプション = "" Or オプション = "なし" Then
            オプション = ""
        Else
            オプション = " " & オプション
        End If
        _musicSettings.SentOptions = オプション

        ' CheckBox短時音楽_コマンドなし drops the options and CheckBox短時音楽_ファイルなし drops the file, so with both
        ' checked the program runs with no arguments.
        If CheckBox短時音楽_コマンドなし.Checked Then
            オプション = ""
            _musicSettings.SentOptions = ""
        End If

        If CheckBox短時音楽_ファイルなし.Checked Then
            ファイル名 = ""
            _musicSettings.SentFile = ""
        End If

        引数 = ファイル名 & オプション

        Me.Hide()
        Dim コマンド As String = _shortMusicPath & " " & 引数
        ' Shell waits until the launched program exits, with the form hidden meanwhile. Only
        ' then are settings changed during playback read back. Example: Label挿入File名 C:\a.mp3 and
        ' OptionText -x give the arguments "C:\a.mp3" -x, with the path in quotes.
        Shell(コマンド, AppWinStyle.MinimizedNoFocus, True)
        Me.Show()

        ' LoadPlayerChanges may overwrite Label挿入File名 and the position controls from the player's
        ' settings file.
        LoadPlayerChanges()
        Me.Show()

        ' The store button becomes usable only after a run, and FlashControl draws attention to
        ' it.
        Button短時音楽記憶.Enabled = True
        TabPage短時音楽.Refresh()
        FlashControl(Button短時音楽記憶)
    End Sub

    ''' <summary>
    ''' Blocks the UI thread for about 1.5 seconds: a one-second wait, a beep, then five red blinks
    ''' of 50 milliseconds on and 50 off, each ending on Control.DefaultBackColor. The Refresh and
    ''' DoEvents first let pending changes, such as a tab switch, paint before the wait.
    ''' </summary>
    Private Sub FlashControl(ByRef target As System.Windows.Forms.Control)
        Me.Refresh()
        Application.DoEvents()

        Dim 間隔, 回数 As Integer
        With target
            .Refresh()
            間隔 = 50
            Thread.Sleep(1000)
            .Refresh()
            My.Computer.Audio.PlaySystemSound(SystemSounds.Beep)
            For 回数 = 1 To 5
                .BackColor = Color.Red
                .Refresh()
                Thread.Sleep(間隔)
                .BackColor = Control.DefaultBackColor
                .Refresh()
                Thread.Sleep(間隔)
            Next
        End With
    End Sub

    ''' <summary>
    ''' Reads six name/value pairs from 簡易音楽変更設定.dat in the settings folder under AppDataFolder, in
    ''' the fixed order play seconds, start position, end position, repeat count, a pair whose value
    ''' is ignored, and the file path; names are read but never checked. It returns quietly when the
    ''' folder or file is missing or the user answers No.
    ''' </summary>
    Private Sub LoadPlayerChanges()
        Dim 設定ファイル As String
        Dim ファイル番号 As Integer
        Dim フォルダ As String = AppDataFolder & "\Galrero\DragDrop"

        If Not IO.Directory.Exists(フォルダ) Then
            Exit Sub
        End If

        設定ファイル = フォルダ & "\簡易音楽変更設定.dat"
        If Not IO.File.Exists(設定ファイル) Then
            Exit Sub
        End If

        If MsgBox("演奏中に修正した箇所を変更しますか", MsgBoxStyle.YesNo) = MsgBoxResult.No Then
            Exit Sub
        End If

        ファイル番号 = FreeFile()
        ' FileOpen is outside the Try, so a failure to open the file goes to the caller, while any
        ' failure reading or applying values is caught.
        FileOpen(ファイル番号, 設定ファイル, OpenMode.Input)

        Dim 項目 As String = Nothing, 値 As String = Nothing
        Dim 数値 As Integer

        Try
            Input(ファイル番号, 項目)
            Input(ファイル番号, 値)
            数値 = CInt(Val(値))
            ' The maximum is only ever raised: a saved value at or above it becomes the new
            ' maximum, lifted to at least 600. Example: maximum 300 and saved 450 give 600, saved
            ' 900 gives 900, and saved 100 leaves 300.
            If NumericUpDown短時音楽_演奏秒.Maximum <= 数値 Then
                NumericUpDown短時音楽_演奏秒.Maximum = 数値
                If NumericUpDown短時音楽_演奏秒.Maximum <= 600 Then
                    NumericUpDown短時音楽_演奏秒.Maximum = 600
                End If
            End If
            ' Value throws when the number lies outside Minimum to Maximum, which sends control to
            ' the Catch defaults.
            NumericUpDown短時音楽_演奏秒.Value = 数値

            ' Both ranges are opened to 0–999 and the end value is parked at 999 before
            ' loading. UpdateShortMusicSettings, fired by ValueChanged, keeps NumericUpDown短時音楽_開始位置.Maximum at
            ' NumericUpDown短時音楽_終了位置−1 and NumericUpDown短時音楽_終了位置.Minimum at NumericUpDown短時音楽_開始位置+1. So a saved start up to 998
            ' always fits, and the saved end must then be greater than the saved start, or the
            ' Catch defaults apply.
            NumericUpDown短時音楽_開始位置.Minimum = 0
            NumericUpDown短時音楽_開始位置.Maximum = 999
            NumericUpDown短時音楽_終了位置.Minimum = 0
            NumericUpDown短時音楽_終了位置.Maximum = 999
            NumericUpDown短時音楽_終了位置.Value = 999

            Input(ファイル番号, 項目)
            Input(ファイル番号, 値)
            数値 = CInt(Val(値))
            NumericUpDown短時音楽_開始位置.Value = 数値

            Input(ファイル番号, 項目)
            Input(ファイル番号, 値)
            数値 = CInt(Val(値))
            NumericUpDown短時音楽_終了位置.Value = 数値

            Input(ファイル番号, 項目)
            Input(ファイル番号, 値)
            数値 = CInt(Val(値))
            NumericUpDown短時音楽_繰り返し.Value = 数値
            ' A repeat count of 2 or more also checks CheckBox短時音楽_繰り返し; smaller counts leave it
            ' as it was.
            If 数値 >= 2 Then
                CheckBox短時音楽_繰り返し.Checked = True
            End If

            ' This pair is read only to move past it in the file; its value is not applied.
            Input(ファイル番号, 項目)
            Input(ファイル番号, 値)

            Input(ファイル番号, 項目)
            Input(ファイル番号, 値)
            ' The path is stored without its surrounding quotes, since PlayMusic adds them again.
            Label挿入File名.Text = TrimQuotes(値)

            CheckBox短時音楽_位置指定.Checked = True
            CheckBox短時音楽_一曲全部.Checked = False
            UpdateShortMusicSettings()
            ' SentOptions takes OptionText without the leading space that PlayMusic adds.
            _musicSettings.SentOptions = _musicSettings.OptionText
        Catch ex As Exception
            ' _suppressMusicUpdate makes UpdateShortMusicSettings return at once, so the defaults below go in
            ' without the range ties being re-applied between steps. It is cleared before the
            ' single UpdateShortMusicSettings call at the end.
            _suppressMusicUpdate = True
            NumericUpDown短時音楽_開始位置.Minimum = 0
            NumericUpDown短時音楽_開始位置.Maximum = 999
            NumericUpDown短時音楽_終了位置.Minimum = 0
            NumericUpDown短時音楽_終了位置.Maximum = 999
            NumericUpDown短時音楽_終了位置.Value = 999
            ' Defaults: positions 0 to 15, two repeats and 15 seconds of play.
            NumericUpDown短時音楽_開始位置.Value = 0
            NumericUpDown短時音楽_終了位置.Value = 15
            NumericUpDown短時音楽_繰り返し.Value = 2
            NumericUpDown短時音楽_演奏秒.Value = 15
            _suppressMusicUpdate = False
            UpdateShortMusicSettings()
        End Try

        Try
            ' The close has its own Try, so it runs after either branch and its failure is
            ' ignored.
            FileClose(ファイル番号)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Removes at most one quote from the end and then one from the start. Example: "C:\a.mp3" in
    ''' quotes becomes C:\a.mp3. An empty string makes the first Mid throw, because its start
    ''' Len(text) is 0.
    ''' </summary>
    Private Function TrimQuotes(ByVal text As String) As String
        Dim 引用符 As String = """"
        If Mid(text, Len(text), 1) = 引用符 Then
            text = Mid(text, 1, Len(text) - 1)
        End If
        If Mid(text, 1, 1) = 引用符 Then
            text = Mid(text, 2, Len(text) - 1)
        End If
        Return text
    End Function

    Private Sub PaintShortMusicButton(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Button短時音楽実行.Paint

        Dim 左真ん中Height As Integer
        Dim 左真ん中Width As Integer = Button短時音楽実行.Width
        左真ん中Height = Button短時音楽実行.Height

        ' The X formula is replaced by Y on the next line. Example: a button 48 pixels high gives
        ' Y = 24 - 16 = 8, so the image is drawn at (8, 8) at its own size.
        Dim 左真ん中初期X As Integer = 左真ん中Width / 2 * (0) + 16 + 4 - 16
        Dim 左真ん中初期Y As Integer = (左真ん中Height / 2) - 16
        左真ん中初期X = 左真ん中初期Y

        e.Graphics.DrawImage(PictureBoxIcon_短時音楽.Image, 左真ん中初期X, 左真ん中初期Y)
    End Sub

    Private Sub StripMusicTextNewlines(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox短時音楽Option.MouseLeave
        ' Line breaks are stripped only after an edit flagged by OnMusicTextChanged, not on every
        ' mouse leave.
        If _musicTextEdited Then
            Dim 元の文字 As String = TextBox短時音楽Option.Text
            Dim 新しい文字 As String = ""
            Dim i As Integer
            Dim 一文字 As String

            ' Example: "-a", CR, LF, "-b" becomes "-a-b".
            For i = 1 To Len(元の文字)
                一文字 = Mid(元の文字, i, 1)
                If 一文字 = vbCr Or 一文字 = vbLf Then
                    Continue For
                End If
                新しい文字 &= 一文字
            Next

            TextBox短時音楽Option.Text = 新しい文字
        End If
        ' Cleared after the write-back, because the write-back goes through OnMusicTextChanged,
        ' which can set the flag again.
        _musicTextEdited = False
    End Sub

    Private Sub OnMusicTextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox短時音楽Option.TextChanged
        ' OptionText holds the option text that PlayMusic appends to the command line.
        If _musicSettings.OptionText <> TextBox短時音楽Option.Text Then
            _musicSettings.OptionText = TextBox短時音楽Option.Text
            ShowShortMusicCommand("Text書換から")
            _musicTextEdited = True
        End If
    End Sub

    ''' <summary>
    ''' Copies the short-music controls into _musicSettings, rewrites the summary labels and
    ''' CheckBox短時音楽_位置指定's text, then calls ShowShortMusicCommand. Returns at once while
    ''' _suppressMusicUpdate is True.
    ''' </summary>
    Private Sub UpdateShortMusicSettings()
        If _suppressMusicUpdate Then
            Exit Sub
        End If

        Dim 表示文字 As String = ""
        Dim 時 As Integer = Convert.ToInt32(NumericUpDown短時音楽_開始時.Value)
        Dim 分 As Integer = Convert.ToInt32(NumericUpDown短時音楽_開始分.Value)
        Dim 秒 As Integer = Convert.ToInt32(NumericUpDown短時音楽_開始秒.Value)

        ' All-zero times, or an unchecked mode box, leave the text empty. Hours appear only when
        ' non-zero, negative parts show as xx, and each part is the last two digits of the
        ' zero-padded number. Example: 1, 5, 7 give "01:05:07", 0, 3, 9 give "03:09", and -1
        ' minutes with 9 seconds give "xx:09".
        If 時 = 0 And 分 = 0 And 秒 = 0 Then
        ElseIf CheckBox短時音楽_開始時間.Checked Then
            If 時 < 0 Then
                表示文字 &= "xx:"
            ElseIf 時 <> 0 Then
                表示文字 = 表示文字 & Strings.Right("00" & 時.ToString(), 2) & ":"
            End If
            If 分 < 0 Then
                表示文字 &= "xx"
            Else
                表示文字 &= Strings.Right("00" & 分.ToString(), 2)
            End If
            表示文字 &= ":"
            If 秒 < 0 Then
                表示文字 &= "xx"
            Else
                表示文字 &= Strings.Right("00" & 秒.ToString(), 2)
            End If
        End If

        If 表示文字 = "" Then
            Label短時音楽_開始時間.Text = "－　－　－　－"
        Else
            Label短時音楽_開始時間.Text = "開始 " & 表示文字
        End If
        ' StartTimeText holds the bare time without the "開始 " prefix, or an empty string when no
        ' start time applies.
        _musicSettings.StartTimeText = 表示文字

        表示文字 = ""
        時 = Convert.ToInt32(NumericUpDown短時音楽_終了時.Value)
        分 = Convert.ToInt32(NumericUpDown短時音楽_終了分.Value)
        秒 = Convert.ToInt32(NumericUpDown短時音楽_終了秒.Value)

        ' CheckBox短時音楽_開始時間 and CheckBox短時音楽_終了時間 uncheck each other, so at most one of the
        ' start and end texts is non-empty.
        If 時 = 0 And 分 = 0 And 秒 = 0 Then
        ElseIf CheckBox短時音楽_終了時間.Checked Then
            If 時 < 0 Then
                表示文字 &= "xx:"
            ElseIf 時 <> 0 Then
                表示文字 = 表示文字 & Strings.Right("00" & 時.ToString(), 2) & ":"
            End If
            If 分 < 0 Then
                表示文字 &= "xx"
            Else
                表示文字 &= Strings.Right("00" & 分.ToString(), 2)
            End If
            表示文字 &= ":"
            If 秒 < 0 Then
                表示文字 &= "xx"
            Else
                表示文字 &= Strings.Right("00" & 秒.ToString(), 2)
            End If
        End If

        If 表示文字 = "" Then
            Label短時音楽_終了時間.Text = "－　－　－　－"
        Else
            Label短時音楽_終了時間.Text = "終了 " & 表示文字
        End If
        _musicSettings.EndTimeText = 表示文字

        表示文字 = ""
        秒 = Convert.ToInt32(NumericUpDown短時音楽_演奏秒.Value)
        ' A play length of 0 leaves the label empty but is still stored as PlaySeconds 0.
        If 秒 >= 1 Then
            表示文字 = "演奏時間 " & 秒 & "秒"
        End If
        Label短時音楽_演奏秒.Text = 表示文字
        _musicSettings.PlaySeconds = 秒

        表示文字 = ""
        秒 = Convert.ToInt32(NumericUpDown短時音楽_補正.Value)
        ' Example: 0 gives "秒補正 微量", -3 gives "秒補正 -3秒" and 3 gives "秒補正 +3秒"; when unchecked the
        ' label shows the placeholder, yet AddedSeconds still stores the number.
        If CheckBox短時音楽_補正.Checked Then
            If 秒 = 0 Then
                表示文字 = "秒補正 微量"
            ElseIf 秒 <= -1 Then
                表示文字 = "秒補正 " & 秒 & "秒"
            Else
                表示文字 = "秒補正 +" & 秒 & "秒"
            End If
        Else
            表示文字 = "－　－　－"
        End If
        Label短時音楽_補正.Text = 表示文字
        _musicSettings.AddsStartSeconds = CheckBox短時音楽_補正.Checked
        _musicSettings.AddedSeconds = 秒

        _musicSettings.PlaysToEnd = CheckBox短時音楽_一曲全部.Checked
        _musicSettings.StartPosition = Convert.ToInt32(NumericUpDown短時音楽_開始位置.Value)
        _musicSettings.EndPosition = Convert.ToInt32(NumericUpDown短時音楽_終了位置.Value)
        ' These two bounds keep the start second below the end second. Example: start 10 and
        ' end 30 give NumericUpDown短時音楽_開始位置.Maximum 29 and NumericUpDown短時音楽_終了位置.Minimum 11.
        NumericUpDown短時音楽_開始位置.Maximum = _musicSettings.EndPosition - 1
        NumericUpDown短時音楽_終了位置.Minimum = _musicSettings.StartPosition + 1

        _musicSettings.IsRepeating = CheckBox短時音楽_繰り返し.Checked
        _musicSettings.RepeatCount = Convert.ToInt32(NumericUpDown短時音楽_繰り返し.Value)

        _musicSettings.UsesPosition = CheckBox短時音楽_位置指定.Checked
        CheckBox短時音楽_位置指定.Text = "位置指定 "
        If _musicSettings.UsesPosition Then
            ' Example: positions 10 and 30 give the text "位置指定 10～30秒".
            CheckBox短時音楽_位置指定.Text &= _musicSettings.StartPosition & "～" & _musicSettings.EndPosition & "秒"
        End If

        ShowShortMusicCommand()
    End Sub

    ''' <summary>
    ''' Each value and check handler from here on runs UpdateShortMusicSettings, which already ends
    ''' with ShowShortMusicCommand, and then calls ShowShortMusicCommand a second time.
    ''' </summary>
    Private Sub NumericUpDown短時音楽_開始時_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles NumericUpDown短時音楽_開始時.ValueChanged
        UpdateShortMusicSettings()
        ShowShortMusicCommand()
    End Sub

    Private Sub NumericUpDown短時音楽_開始分_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles NumericUpDown短時音楽_開始分.ValueChanged
        UpdateShortMusicSettings()
        ShowShortMusicCommand()
    End Sub

    Private Sub NumericUpDown短時音楽_開始秒_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles NumericUpDown短時音楽_開始秒.ValueChanged
        UpdateShortMusicSettings()
        ShowShortMusicCommand()
    End Sub

    Private Sub NumericUpDown短時音楽_終了時_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles NumericUpDown短時音楽_終了時.ValueChanged
        UpdateShortMusicSettings()
        ShowShortMusicCommand()
    End Sub

    Private Sub NumericUpDown短時音楽_終了分_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles NumericUpDown短時音楽_終了分.ValueChanged
        UpdateShortMusicSettings()
        ShowShortMusicCommand()
    End Sub

    Private Sub NumericUpDown短時音楽_終了秒_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles NumericUpDown短時音楽_終了秒.ValueChanged
        UpdateShortMusicSettings()
        ShowShortMusicCommand()
    End Sub

    Private Sub NumericUpDown短時音楽_演奏秒_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles NumericUpDown短時音楽_演奏秒.ValueChanged
        UpdateShortMusicSettings()
        ShowShortMusicCommand()
    End Sub

    Private Sub NumericUpDown短時音楽_開始位置_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles NumericUpDown短時音楽_開始位置.ValueChanged
        UpdateShortMusicSettings()
        ShowShortMusicCommand()
    End Sub

    Private Sub CheckBox短時音楽_繰り返し_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox短時音楽_繰り返し.CheckedChanged
        UpdateShortMusicSettings()
        ShowShortMusicCommand()
    End Sub

    Private Sub NumericUpDown短時音楽_終了位置_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles NumericUpDown短時音楽_終了位置.ValueChanged
        UpdateShortMusicSettings()
        ShowShortMusicCommand()
    End Sub

    Private Sub CheckBox短時音楽_位置指定_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox短時音楽_位置指定.CheckedChanged
        UpdateShortMusicSettings()
        ShowShortMusicCommand()
    End Sub

    Private Sub NumericUpDown短時音楽_繰り返し_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles NumericUpDown短時音楽_繰り返し.ValueChanged
        UpdateShortMusicSettings()
        ShowShortMusicCommand()
    End Sub

    Private Sub CheckBox短時音楽_コマンドなし_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox短時音楽_コマンドなし.CheckedChanged
        UpdateShortMusicSettings()
        ShowShortMusicCommand()
    End Sub

    Private Sub CheckBox短時音楽_ファイルなし_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox短時音楽_ファイルなし.CheckedChanged
        UpdateShortMusicSettings()
        ShowShortMusicCommand()
    End Sub

    Private Sub CheckBox短時音楽_補正_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox短時音楽_補正.CheckedChanged
        UpdateShortMusicSettings()
        ShowShortMusicCommand()
    End Sub

    Private Sub NumericUpDown短時音楽_補正_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles NumericUpDown短時音楽_補正.ValueChanged
        UpdateShortMusicSettings()
        ShowShortMusicCommand()
    End Sub

    Private Sub OnStartModeChecked(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox短時音楽_開始時間.CheckedChanged
        ' Checking one mode unchecks the other, whose own handler then runs UpdateShortMusicSettings as
        ' well.
        If CheckBox短時音楽_開始時間.Checked = True Then
            CheckBox短時音楽_終了時間.Checked = False
        End If
        UpdateShortMusicSettings()
        ShowShortMusicCommand()
    End Sub

    Private Sub OnEndModeChecked(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox短時音楽_終了時間.CheckedChanged
        If CheckBox短時音楽_終了時間.Checked = True Then
            CheckBox短時音楽_開始時間.Checked = False
        End If
        UpdateShortMusicSettings()
        ShowShortMusicCommand()
    End Sub

    Private Sub OnWholeSongChecked(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox短時音楽_一曲全部.CheckedChanged
        ' Whole-song mode disables the play-length, position, repeat and correction controls; the
        ' start and end time controls stay enabled.
        Dim 有効 As Boolean = Not CheckBox短時音楽_一曲全部.Checked
        NumericUpDown短時音楽_演奏秒.Enabled = 有効
        NumericUpDown短時音楽_開始位置.Enabled = 有効
        NumericUpDown短時音楽_繰り返し.Enabled = 有効
        NumericUpDown短時音楽_終了位置.Enabled = 有効
        NumericUpDown短時音楽_補正.Enabled = 有効
        CheckBox短時音楽_位置指定.Enabled = 有効
        CheckBox短時音楽_繰り返し.Enabled = 有効
        CheckBox短時音楽_補正.Enabled = 有効
        UpdateShortMusicSettings()
        ShowShortMusicCommand()
    End Sub

    ''' <summary>
    ''' Builds the arguments the same way as PlayMusic, from Label挿入File名 and
    ''' _videoSettings.OptionText, then starts _shortVideoPath.
    ''' </summary>
    Private Sub PlayVideo(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button短時動画実行.Click
        _requestedProgram = 0
        _videoSettings.SentFile = ""
        _videoSettings.SentOptions = ""

        Dim ファイル名, オプション, 引数 As String
        Dim 引用符 As String = """"

        ファイル名 = Label挿入File名.Text
        If ファイル名 = "" Or ファイル名 = "なし" Or ファイル名 = "Fileなし" Or ファイル名 = "ファイルなし" Then
            ファイル名 = ""
        Else
            _videoSettings.SentFile = ファイル名
            ファイル名 = 引用符 & ファイル名 & 引用符
        End If

        オプション = _videoSettings.OptionText
        If オプション = "" Or オプション = "なし" Then
            オプション = ""
        Else
            オプション = " " & オプション
        End If
        _videoSettings.SentOptions = オプション

        ' Unlike PlayMusic, this does not wait for the player or read settings back.
        ' CheckBox短時動画_コマンドなし drops the options and CheckBox短時動画_ファイルなし drops the file.
        If CheckBox短時動画_コマンドなし.Checked Then
            オプション = ""
            _videoSettings.SentOptions = ""
        End If

        If CheckBox短時動画_ファイルなし.Checked Then
            ファイル名 = ""
            _videoSettings.SentFile = ""
        End If

        引数 = ファイル名 & オプション

        ' Process.Start returns as soon as the player is launched, so the form stays visible and
        ' FlashControl runs straight away.
        Process.Start(_shortVideoPath, 引数)

        Button短時動画記憶.Enabled = True
        FlashControl(Button短時動画記憶)
    End Sub

    Private Sub PaintShortVideoButton(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Button短時動画実行.Paint

        Dim 左真ん中Height As Integer
        Dim 左真ん中Width As Integer = Button短時動画実行.Width
        左真ん中Height = Button短時動画実行.Height

        ' Same placement as PaintShortMusicButton: equal left and top inset, vertically centered for
        ' a 32-pixel image.
        Dim 左真ん中初期X As Integer = 左真ん中Width / 2 * (0) + 16 + 4 - 16
        Dim 左真ん中初期Y As Integer = (左真ん中Height / 2) - 16
        左真ん中初期X = 左真ん中初期Y

        e.Graphics.DrawImage(PictureBoxIcon_短時動画.Image, 左真ん中初期X, 左真ん中初期Y)
    End Sub

End Class

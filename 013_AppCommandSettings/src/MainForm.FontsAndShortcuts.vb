' Handles the form's option panel: each check box copies its state into ViewerOptions and then
' calls BuildCommandOptions, and the font settings are also shown in FilterTextBox through
' ApplyFont. The two shortcut buttons find a free link name and hand off to CreateShortcutFile,
' which picks an icon, writes a .lnk through the WScript.Shell COM object and leaves its outcome
' in ExportPath. ReportShortcutResult then reads that outcome back and checks it. GenerateIconFile
' turns _outputBitmap into an .ico under the Pictures folder for image shortcuts, and
' GeneratePresetShortcuts writes a fixed series of presets by changing ViewerOptions step by step.
' Two timers drive a blinking label and a poll of the viewer's startup-timing file, using the
' shared IsRunning and StartTime.
Partial Public Class MainForm
    Inherits System.Windows.Forms.Form


    Private Sub OnFirstOptionChecked(sender As System.Object, e As System.EventArgs) Handles ArchiveCheckBox.CheckedChanged
        ' The option is stored before BuildCommandOptions runs, so the rebuilt command options
        ' include the new state.
        ViewerOptions.IsSaveAndExit = ArchiveCheckBox.Checked
        BuildCommandOptions()
    End Sub
    ''' <summary>
    ''' While RunButton is disabled, each tick swaps ZoomLabel between red and yellow. The first
    ''' tick after it becomes enabled moves the label once and stops the timer.
    ''' </summary>
    Private Sub OnBlinkTimerTick(sender As System.Object, e As System.EventArgs) Handles AutoRefreshTimer.Tick
        If Me.RunButton.Enabled = False Then
            ' Static keeps the blink phase between ticks. A plain local would reset to False every
            ' tick, so the label would stay red.
            Static _blinkOn As Boolean = False
            _blinkOn = Not _blinkOn
            If _blinkOn Then
                ZoomLabel.BackColor = Color.Red
            Else
                ZoomLabel.BackColor = Color.Yellow
            End If
        Else
            ' The move equals the horizontal gap between RunButton and BrowseButton. It happens
            ' only once, because the timer is switched off two lines below.
            ZoomLabel.Left += (Me.RunButton.Left - BrowseButton.Left)
            ZoomLabel.BackColor = Color.Yellow
            AutoRefreshTimer.Enabled = False
        End If
    End Sub
    ''' <summary>
    ''' Viewerの起動時間計測機能を利用した時にそれの結果を表示する
    ''' </summary>
    Private Sub OnTimingCheckTick(sender As System.Object, e As System.EventArgs) Handles StatusTimer.Tick
        ' This only runs after OnTimingChecked has recorded StartTime and IsRunning is set.
        ' Clearing IsRunning stops every later tick from doing any work.
        If IsRunning AndAlso ViewerOptions.IsTimingOn Then
            Dim dir As String
            Dim 結果ファイル As String
            dir = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)
            dir = ViewerOptions.StoragePrefix
            ' The results folder is created if it is missing, so that the viewer can write into
            ' it.
            If Not IO.Directory.Exists(dir) Then
                IO.Directory.CreateDirectory(dir)
            End If
            結果ファイル = dir & "\Viewer起動時間計測.dat"

            Dim 現在 As Date = Now
            ' Only seconds are compared, and Abs ignores the sign. Example: StartTime 10:00:00 and
            ' now 10:00:07 give 7, which falls in the 6–40 window where the file is checked.
            Dim 差 As Integer = Math.Abs(DateDiff(DateInterval.Second, 現在, StartTime))
            If 差 > 40 Then
                '放置して40秒過ぎていたcheckしない
                IsRunning = False
                MsgBox("Viewerがしばらく沈黙しているので計測を中断します")
            ElseIf 差 > 5 Then

                ' If the file does not exist yet, the tick ends with IsRunning still True, so the
                ' next tick checks again.
                If IO.File.Exists(結果ファイル) = False Then Exit Sub
                Dim へんか時刻 As Date = IO.File.GetLastWriteTime(結果ファイル)
                ' The file counts as a result only if it was written at or after StartTime. A file
                ' left over from an earlier run is ignored.
                If StartTime <= へんか時刻 Then
                    ' IsRunning is cleared before the file is opened, so the result is reported
                    ' only once. If the open fails, the Catch sets it back so the next tick
                    ' retries.
                    IsRunning = False '機能オフ
                    Dim FileNum As Integer = FreeFile()
                    Dim 読み込み As String
                    Dim 内部計算表示時間 As Integer
                    Dim 起動時刻 As Date
                    Dim 起動時間 As Integer
                    Try
                        ' The file is read as four lines. The first is skipped, then come the
                        ' internal display milliseconds, the launch time and the launch
                        ' milliseconds.
                        FileOpen(FileNum, 結果ファイル, OpenMode.Input) 'ファイルを開く
                    Catch ex As Exception
                        IsRunning = True '機能オン
                        Exit Sub
                    End Try

                    読み込み = LineInput(FileNum)
                    読み込み = LineInput(FileNum)
                    内部計算表示時間 = CInt(Val(読み込み))
                    読み込み = LineInput(FileNum)
                    起動時刻 = CDate(読み込み)
                    読み込み = LineInput(FileNum)
                    起動時間 = CInt(Val(読み込み))

                    FileClose(FileNum) 'ファイルを閉じる
                    ' StartTime is when the user turned timing on, so this result is the time from
                    ' then until the viewer says it launched.
                    Dim 起動から表示時間 As Integer = ComputeElapsedMilliseconds(StartTime, 起動時刻, 起動時間)
                    MsgBox("内部の計算と表示の時間　" & 内部計算表示時間 & "ミリ秒" & vbCrLf & _
                           "起動から表示までの時間　" & 起動から表示時間 & "ミリ秒でした")
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Each time is turned into milliseconds since midnight, and launchTime minus baseTime is
    ''' returned. The launch side uses launchMilliseconds instead of its own Millisecond. Only the
    ''' time of day is compared, so the dates play no part.
    ''' </summary>
    Private Function ComputeElapsedMilliseconds(ByVal baseTime As Date, ByVal launchTime As Date, ByVal launchMilliseconds As Integer) As Integer
        ' Example: base 10:00:00.250 gives 36,000,250. A launch at 10:00:03 with 400 gives
        ' 36,003,400, so the method returns 3150.
        Dim 比較元 As Integer = ((baseTime.Hour * 60 + baseTime.Minute) * 60 + baseTime.Second) * 1000 + baseTime.Millisecond
        Dim 比較先 As Integer = ((launchTime.Hour * 60 + launchTime.Minute) * 60 + launchTime.Second) * 1000 + launchMilliseconds
        Dim dayDFFR As Long = DateDiff(DateInterval.Second, baseTime, launchTime)
        Dim 時間差 As Integer = 比較先 - 比較元
        Return (比較先 - 比較元)
    End Function
    Private Sub PaintDropHint(sender As Object, e As System.Windows.Forms.PaintEventArgs) Handles PreviewPictureBox.Paint
        ' The drop hint is painted only while RunButton is disabled. Once it is enabled, the
        ' picture box paints without the text.
        If Me.RunButton.Enabled = False Then
            Dim フォント As New Font(" ", 24)
            Dim 印字 As String = "ここに 画像を" & vbCrLf & "ドラッグドロップ"
            Dim sf As SizeF = e.Graphics.MeasureString(印字, フォント)
            ' These values centre the measured text block in the picture box.
            Dim Left As Integer = CInt((PreviewPictureBox.Width - sf.Width) / 2)
            Dim Top As Integer = CInt((PreviewPictureBox.Height - sf.Height) / 2)
            Dim 白ハケ As New SolidBrush(Color.LightCyan)
            Dim 黒ハケ As New SolidBrush(Color.Blue)
            ' The blue text is drawn at all nine offsets from -1 to 1 on both axes. This gives a
            ' one-pixel outline around the light-cyan text drawn on top of it.
            For sikou As Integer = -1 To 1
                For xy As Integer = -1 To 1
                    e.Graphics.DrawString(印字, フォント, 黒ハケ, Left + sikou, Top + xy)
                Next xy
            Next sikou

            e.Graphics.DrawString(印字, フォント, 白ハケ, Left, Top)
        End If
    End Sub

    Private Sub OnBoldChanged(sender As System.Object, e As System.EventArgs) Handles ItalicCheckBox.CheckedChanged
        ' ItalicCheckBox drives IsFontBold, which ApplyFont turns into Bold.
        ViewerOptions.IsFontBold = Me.ItalicCheckBox.Checked
        ' BuildCommandOptions and ApplyFont both read ViewerOptions, so the value is stored before
        ' either one is called.
        BuildCommandOptions()
        ApplyFont()
    End Sub

    Private Sub OnItalicChanged(sender As System.Object, e As System.EventArgs) Handles BoldCheckBox.CheckedChanged
        ' BoldCheckBox drives IsFontItalic, which ApplyFont turns into Italic.
        ViewerOptions.IsFontItalic = Me.BoldCheckBox.Checked
        BuildCommandOptions()
        ApplyFont()
    End Sub

    Private Sub OnUnderlineChanged(sender As System.Object, e As System.EventArgs) Handles UnderlineCheckBox.CheckedChanged
        ViewerOptions.IsFontUnderlined = Me.UnderlineCheckBox.Checked
        BuildCommandOptions()
        ApplyFont()
    End Sub
    ''' <summary>
    ''' ShowGridCheckBox turns the font feature on or off through IsFontOn. The style boxes and
    ''' DetailLabel are enabled only while it is on.
    ''' </summary>
    Private Sub OnFontEnabledChanged(sender As System.Object, e As System.EventArgs) Handles ShowGridCheckBox.CheckedChanged
        'この画面が文字表示かどうか
        ViewerOptions.IsFontOn = Me.ShowGridCheckBox.Checked
        If ViewerOptions.IsFontOn Then
            ItalicCheckBox.Enabled = True
            BoldCheckBox.Enabled = True
            UnderlineCheckBox.Enabled = True
            DetailLabel.Enabled = True
        Else
            ItalicCheckBox.Enabled = False
            BoldCheckBox.Enabled = False
            UnderlineCheckBox.Enabled = False
            DetailLabel.Enabled = False

        End If
        BuildCommandOptions()
        ' When IsFontOn is off, ApplyFont ignores the style flags and uses DefaultFontName.
        ApplyFont()
    End Sub


    Private Sub OnPlaceholderClick(sender As System.Object, e As System.EventArgs) Handles DetailLabel.Click

    End Sub
    ''' <summary>
    ''' A left click opens FontDialog, and a right click offers to reset to DefaultFontName. Only
    ''' the font name is kept; the size and style chosen in the dialog are dropped.
    ''' </summary>
    Private Sub OnFontLabelMouseDown(sender As System.Object, e As System.Windows.Forms.MouseEventArgs) Handles DetailLabel.MouseDown
        If e.Button = Windows.Forms.MouseButtons.Left Then
            If FontDialog.ShowDialog = Windows.Forms.DialogResult.Cancel Then Exit Sub
            ViewerOptions.FontName = FontDialog.Font.Name
            ' Changing the label text raises TextChanged, so FitFontToLabel resizes the label's
            ' font to fit the new name.
            DetailLabel.Text = ViewerOptions.FontName
            BuildCommandOptions()
            ApplyFont()
        ElseIf e.Button = Windows.Forms.MouseButtons.Right Then
            If MsgBox("フォントを初期設定値にリセットしますか", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then

                ViewerOptions.FontName = ViewerOptions.DefaultFontName
                DetailLabel.Text = ViewerOptions.FontName
                BuildCommandOptions()
                ApplyFont()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Tries font sizes from 40 down to 1 and measures the label text on a scratch 300×150 bitmap.
    ''' The first size whose text fits inside DetailLabel wins.
    ''' </summary>
    Private Sub FitFontToLabel(sender As System.Object, e As System.EventArgs) Handles DetailLabel.TextChanged
        Dim 他の改行付き As String
        Dim ﾊﾞｰﾁｬﾙ漢字バッファ As Integer
        Dim 配列の番号 As Integer
        Dim 複数行文字 As String
        他の改行付き = DetailLabel.Text
        For ﾊﾞｰﾁｬﾙ漢字バッファ = 1 To Len(他の改行付き)
            複数行文字 = Mid$(他の改行付き, ﾊﾞｰﾁｬﾙ漢字バッファ, 1)
            If 複数行文字 = vbCr Or 複数行文字 = vbLf Then
                複数行文字 = " "
            End If
        Next ﾊﾞｰﾁｬﾙ漢字バッファ
        ' Example: if 18 is the largest size that fits, the label gets size 17. The counter is
        ' then set to 1, so the Step -1 loop ends on the next pass.
        For 配列の番号 = 40 To 1 Step -1
            Dim 仮bitmap As New Bitmap(300, 150)
            Dim g As Graphics = Graphics.FromImage(仮bitmap)
            Dim 仮フォント As New Font(" ", 配列の番号)
            Dim sf As Drawing.SizeF = g.MeasureString(他の改行付き, 仮フォント)
            If sf.Height < DetailLabel.Height AndAlso sf.Width < DetailLabel.Width Then
                DetailLabel.Font = New Font(" ", 配列の番号 - 1)
                DetailLabel.Text = 他の改行付き
                配列の番号 = 1
            End If
        Next 配列の番号
        DetailLabel.Refresh()
    End Sub

    ''' <summary>
    ''' Builds a size-12 font for FilterTextBox from the stored name and style flags, so the user
    ''' can preview the chosen font there.
    ''' </summary>
    Private Sub ApplyFont()
        ' Nothing converts to 0, which is FontStyle.Regular. Each flag below adds its style with
        ' Or.
        Dim t As Drawing.FontStyle = Nothing

        If ViewerOptions.IsFontBold Then
            t = t Or FontStyle.Bold
        End If

        If ViewerOptions.IsFontItalic Then
            t = t Or FontStyle.Italic
        End If

        If ViewerOptions.IsFontUnderlined Then
            t = t Or FontStyle.Underline
        End If
        ' Example: bold and underline on give Bold Or Underline, and italic stays off.
        Dim ccc As New Font(ViewerOptions.FontName, 12, t)
        ' When the font feature is off, the stored name and styles are replaced by the plain
        ' default font.
        If ViewerOptions.IsFontOn = False Then
            ccc = New Font(ViewerOptions.DefaultFontName, 12)
        End If
        FilterTextBox.Font = ccc
        FilterTextBox.Refresh()
    End Sub

    ''' <summary>
    ''' Creates a link to _launcherPath that carries the current command arguments. The free name it
    ''' finds is only offered as the dialog's default.
    ''' </summary>
    Private Sub OnCreateShortcutClick(sender As System.Object, e As System.EventArgs) Handles ExportButton.Click
        If MsgBox("この条件でショートカット短切を作りますか", MsgBoxStyle.YesNo) = MsgBoxResult.No Then Exit Sub
        Dim デスクトップ As String = Environment.GetFolderPath(Environment.SpecialFolder.Desktop)
        Dim 短切元 As String = _launcherPath
        Dim 名利 As Integer = 1
        Dim 名前末 = ""
        Dim lnk As String
        ' Looks for the first free name on the desktop. Example: if the base name and "(2)" both
        ' exist, the count reaches 3 and "(3)" is offered. GoTo is the only way out of the loop.
        Do
            lnk = デスクトップ & "\半オプション" & 名前末 & "の短切.lnk"
            If IO.File.Exists(lnk) Then
                名利 += 1
                名前末 = "(" & 名利 & ")"
            Else
                GoTo 空き名発見
            End If
        Loop
空き名発見:
        SaveDialog.InitialDirectory = デスクトップ
        SaveDialog.Filter = "lnk形式|*.lnk"
        SaveDialog.FileName = System.IO.Path.GetFileName(lnk)
        If SaveDialog.ShowDialog() = Windows.Forms.DialogResult.Cancel Then Exit Sub
        Dim 短切先File As String = SaveDialog.FileName
        ' CreateShortcutFile writes to its folder argument using only the file name picked here,
        ' so the link lands on the desktop. "画像なし" is neither "画像も" nor empty, so it is tested
        ' there as a path.
        CreateShortcutFile(デスクトップ, 短切元, 短切先File, _commandArguments, "画像なし")
        ' "iconなし" is set by CreateShortcutFile when no icon could be found. In that case no link
        ' was written and there is nothing to check.
        If Me.ExportPath = "iconなし" Then
            Exit Sub
        End If
        ReportShortcutResult(短切元, _commandArguments)
    End Sub

    ''' <summary>
    ''' Creates a link that passes the shown image (Status) to the launcher. While _currentText is
    ''' non-empty, the confirmation and save dialog are skipped and the computed free desktop name
    ''' is used directly.
    ''' </summary>
    Private Sub OnCreateImageShortcutClick(sender As System.Object, e As System.EventArgs) Handles DeleteButton.Click
        If _currentText <> "" Then

        ElseIf MsgBox("この条件と表示中の画像でショートカット短切を作りますか", MsgBoxStyle.YesNo) = MsgBoxResult.No Then
            Exit Sub
        End If
        Dim デスクトップ As String = Environment.GetFolderPath(Environment.SpecialFolder.Desktop)
        Dim 短切元 As String = _launcherPath
        ' The link name comes from the image file name. Example: Status C:\p\cat.png gives
        ' "catの短切.lnk" on the desktop.
        Dim 文字 As String = System.IO.Path.GetFileNameWithoutExtension(Status)

        Dim 名利 As Integer = 1
        Dim 名前末 = ""
        Dim 短切先File As String
        Dim 次数 As String
        Do
            短切先File = デスクトップ & "\" & 文字 & 名前末 & "の短切.lnk"
            If IO.File.Exists(短切先File) Then
                名利 += 1
                名前末 = "(" & 名利 & ")"
            Else
                GoTo 空き名発見
            End If
        Loop
空き名発見:
        ' The quote character is assigned only on the dialog path. On the other path 次数 stays
        ' Nothing, which concatenates as an empty string, so Status is passed without quotes.
        If _currentText = "" Then
            SaveDialog.InitialDirectory = デスクトップ
            SaveDialog.Filter = "lnk形式|*.lnk"
            SaveDialog.FileName = System.IO.Path.GetFileName(短切先File)
            If SaveDialog.ShowDialog() = Windows.Forms.DialogResult.Cancel Then Exit Sub
            次数 = """"
            短切先File = SaveDialog.FileName
        End If


        ' _currentText holds the last link path, so later clicks skip the confirmation.
        _currentText = 短切先File
        ' Example: on the dialog path, Status C:\a b\x.png with arguments /s gives "C:\a b\x.png"
        ' /s. The quotes keep the space inside the path from splitting it.
        Dim オプション = 次数 & Status & 次数
        If _commandArguments <> "" Then オプション = オプション & " " & _commandArguments
        CreateShortcutFile(デスクトップ, 短切元, 短切先File, オプション, "画像も")
        ' As in OnCreateShortcutClick, the report is skipped when no icon file was found.
        If Me.ExportPath <> "iconなし" Then ReportShortcutResult(短切元, オプション)
    End Sub
    ''' <summary>
    ''' Writes the .lnk and reports through ExportPath: the link path on success, "失敗" when saving
    ''' throws, and "iconなし" when no icon file exists. Status is borrowed while an icon is made and
    ''' is restored before every return.
    ''' </summary>
    Private Sub CreateShortcutFile(ByVal folder As String, ByVal targetPath As String, ByVal linkPath As String, ByVal arguments As String, ByVal imageSource As String)
        Dim 説明 As String
        Dim 保存 As String
        Dim 動画図 As String
        保存 = Status
        説明 = "ここに画像ファイルを" & vbCrLf & "ドラッグドロップ"
        動画図 = System.Windows.Forms.Application.StartupPath & "\半透明Option.ico"
        If IO.File.Exists(動画図) = False Then
            動画図 = System.Windows.Forms.Application.StartupPath & "\Data\半透明Option.ico"
            If IO.File.Exists(動画図) = False Then
                動画図 = IO.Path.GetDirectoryName(System.Windows.Forms.Application.StartupPath) & "\Data\半透明Option.ico"
                If IO.File.Exists(動画図) = False Then
                    MsgBox("実行に必要なファイルがありません")
                    Me.ExportPath = "iconなし"
                    Exit Sub
                End If
            End If
        End If
        ' "画像も" makes an icon from the current output image, and an empty value keeps the default
        ' icon. Any other value is a path: for an existing file, Status is pointed at it so
        ' GenerateIconFile names the icon after it; for a folder, the folder itself becomes the
        ' icon location.
        If imageSource = "画像も" Then
            動画図 = CStr(GenerateIconFile())
            説明 = "この画像を" & vbCrLf & "加工して表示"
        ElseIf imageSource = "" Then

        Else
            If IO.File.Exists(imageSource) Then
                Me.Status = imageSource
                動画図 = CStr(GenerateIconFile())
                説明 = "この画像を" & vbCrLf & "加工して表示"
            ElseIf IO.Directory.Exists(imageSource) Then
                Me.Status = imageSource
                動画図 = imageSource
            End If
        End If

        ' The directory case is exempt because the icon location is then a folder, not an .ico
        ' file.
        If IO.File.Exists(動画図) = False AndAlso Not IO.Directory.Exists(imageSource) Then
            MsgBox("実行に必要なファイルがありません")
            Me.ExportPath = "iconなし"
            Me.Status = 保存
            Exit Sub
        End If
        ' Arguments starting with "/落書き" use the launcher's first embedded icon and an empty
        ' description instead of the chosen icon.
        If Mid(arguments, 1, 4) = "/落書き" Then
            動画図 = _launcherPath & ",0"
            説明 = ""
        End If

        Dim 文字 As String = System.IO.Path.GetFileNameWithoutExtension(linkPath)

        Dim 短切生成オブジェクト = CreateObject("WScript.Shell")
        Dim lnkファイル
        Dim lnk保存場所 As String
        ' Only the file name of linkPath is kept, and the link is saved in folder. A directory
        ' picked in the save dialog is therefore not used.
        lnk保存場所 = folder & "\" & 文字 & ".lnk"

        lnkファイル = 短切生成オブジェクト.createshortcut(lnk保存場所)
        Try
            With lnkファイル
                .targetpath = targetPath
                .arguments = arguments
                ' A window style of 1 starts the target in a normal window.
                .windowstyle = 1
                .Iconlocation = 動画図
                .description = 説明
                .WorkingDirectory = folder
                .save()
            End With
            Me.ExportPath = lnk保存場所
        Catch ex As Exception
            Me.ExportPath = "失敗"
        End Try
        Me.Status = 保存
    End Sub

    ''' <summary>
    ''' Re-reads the written link with ResolveShortcut and fails if its target differs from
    ''' expectedTarget. Caption must also equal expectedArguments. A beep and a message mean
    ''' failure; the asterisk sound means success.
    ''' </summary>
    Private Sub ReportShortcutResult(ByVal expectedTarget As String, ByVal expectedArguments As String)
        Dim 失敗 As Boolean = False
        If Me.ExportPath = "失敗" Then
            失敗 = True
        Else
            Dim aftname As String, af As Boolean, iconFile As String
            ResolveShortcut(Me.ExportPath, aftname, iconFile, af)
            If aftname <> expectedTarget Then
                失敗 = True
            End If
        End If
        If Me.Caption <> expectedArguments Then
            失敗 = True
        End If
        If 失敗 Then
            My.Computer.Audio.PlaySystemSound(System.Media.SystemSounds.Beep)
            MsgBox("ショートカット短切生成に失敗しました")
        Else
            My.Computer.Audio.PlaySystemSound(System.Media.SystemSounds.Asterisk)
        End If
    End Sub


    ''' <summary>
    ''' Turning timing on records StartTime. OnTimingCheckTick measures its 5- and 40-second windows
    ''' and its file-age check from this time.
    ''' </summary>
    Private Sub OnTimingChecked(sender As System.Object, e As System.EventArgs) Handles NotifyCheckBox.CheckedChanged
        ViewerOptions.IsTimingOn = CBool(Me.NotifyCheckBox.Checked)
        BuildCommandOptions()
        If ViewerOptions.IsTimingOn Then
            StartTime = Now
        End If
    End Sub

    Private Sub OnModeNChecked(sender As System.Object, e As System.EventArgs) Handles EnabledCheckBox.CheckedChanged
        ' _isLoaded guards against re-entry. Unchecking the other box raises its handler, which
        ' returns at once, so the TintMode set here is kept. The boxes exclude each other: 2 here,
        ' 1 for PreviewCheckBox, 0 when neither is checked.
        If _isLoaded Then Exit Sub
        _isLoaded = True
        If EnabledCheckBox.Checked Then
            PreviewCheckBox.Checked = False
            ViewerOptions.TintMode = 2
        Else
            ViewerOptions.TintMode = 0
        End If
        BuildCommandOptions()
        _isLoaded = False
    End Sub

    ''' <summary>
    ''' Works like OnModeNChecked with TintMode 1. _isLoaded stays True through BuildCommandOptions,
    ''' so the handler for the other box returns at once if that box changes.
    ''' </summary>
    Private Sub OnModeBiChecked(sender As System.Object, e As System.EventArgs) Handles PreviewCheckBox.CheckedChanged
        If _isLoaded Then Exit Sub
        _isLoaded = True
        If PreviewCheckBox.Checked = True Then
            EnabledCheckBox.Checked = False
            ViewerOptions.TintMode = 1
        Else
            ViewerOptions.TintMode = 0
        End If
        BuildCommandOptions()
        _isLoaded = False
    End Sub

    ''' <summary>
    ''' Saves _outputBitmap as an .ico under Pictures\Viewer保存\使用Icon and returns its path. The
    ''' return type is Object, so callers wrap it in CStr.
    ''' </summary>
    Private Function GenerateIconFile()
        Dim 保存先 As String
        Dim 名 As String
        Dim 拡張 As String
        Dim フォルダ名 As String
        Dim Dir As String
        Dir = Environment.GetFolderPath(Environment.SpecialFolder.MyPictures)
        保存先 = Dir & "\Viewer保存\使用Icon"
        If System.IO.Directory.Exists(保存先) = False Then
            System.IO.Directory.CreateDirectory(保存先)
        End If
        ' The notice is written after the folder exists, because it is a file inside that folder.
        WriteIconFolderNotice(保存先)


        名 = System.IO.Path.GetFileNameWithoutExtension(Me.Status)
        フォルダ名 = System.IO.Path.GetDirectoryName(Status)
        フォルダ名 = System.IO.Path.GetFileName(フォルダ名)

        名 = フォルダ名 & "_" & 名
        拡張 = System.IO.Path.GetExtension(Me.Status)
        ' Replacing the extension's dot keeps the icon name to a single real extension. Example:
        ' C:\Pics\cat.png gives Pics_cat_png(Pics).ico.
        If Mid(拡張, 1, 1) = "." Then
            Mid(拡張, 1, 1) = "_"
        End If
        フォルダ名 = System.IO.Path.GetFileName(フォルダ名)

        名 = 名 & 拡張 & "(" & フォルダ名 & ")"
        Dim FILE As String
        FILE = 保存先 & "\" & 名 & ".ico"
        Dim ICOMAKER = New IconBuilder
        ' The icon is built from _outputBitmap, not from the file at Status. Status only supplies
        ' the name.
        ICOMAKER.CreateIcon(_outputBitmap, FILE, "BMLVF951537=7<")
        Return FILE
    End Function
    ''' <summary>
    ''' Writes a text file warning that the icons in this folder are used by shortcuts and should
    ''' not be deleted carelessly. An existing notice is never overwritten.
    ''' </summary>
    Private Sub WriteIconFolderNotice(ByVal folder As String)
        Dim Filename As String
        Dim FileNum As Integer
        Filename = folder & "\削除注意.txt"
        If System.IO.File.Exists(Filename) Then Exit Sub
        Dim Writes As String = "このフォルダ内のアイコンはショートカット短切生成時に使用しています。" & vbCrLf & _
            "安易に削除すると、使用していたショートカット短切の表示がおかしくなるので、" & vbCrLf & _
            "アイコンを使用しているショートカット短切を全て削除したのを確認してから" & vbCrLf & _
            "アイコンを削除して下さい。" & vbCrLf & vbCrLf & _
            "アイコンがどこのフォルダのショートカット短切で使用されているか調べたい時は、" & vbCrLf & _
            "別に公開している「半透明アイコン即生成ツールWin10用」に付属の" & vbCrLf & _
            "「未使用アイコン削除.exe」というソフトを使うと" & vbCrLf & _
            "簡単に調べられて削除も楽です。" & vbCrLf & _
            "別に公開している「ショートカット一覧表示ツール」を使ってもできます。" & vbCrLf
        FileNum = FreeFile() ' ファイル番号を取得
        FileOpen(FileNum, Filename, OpenMode.Output) ' ファイルを書き込み用にオープン
        PrintLine(FileNum, Writes)
        FileClose(FileNum)
    End Sub


    ''' <summary>
    ''' Writes a fixed set of preset shortcuts. Each preset is requested twice, once with no image
    ''' and once with an entry from _presetImages, which SelectLargestImages runs before. The user's
    ''' settings are reloaded afterwards.
    ''' </summary>
    Private Sub GeneratePresetShortcuts(sender As System.Object, e As System.EventArgs) Handles HelpButton.Click
        SelectLargestImages()
        Dim デスクトップ As String = Environment.GetFolderPath(Environment.SpecialFolder.Desktop)
        Dim 生成主下書き主フォルダ As String = デスクトップ & "\短切色々"
        Dim 各ファイルの生成先 As String = Environment.GetFolderPath(Environment.SpecialFolder.Desktop) & "\半透明ViewerIcons"
        ' The output goes inside the 半透明ViewerIcons folder on the desktop when it exists.
        ' Otherwise it goes to 短切色々 directly on the desktop.
        If IO.Directory.Exists(各ファイルの生成先) Then 生成主下書き主フォルダ = 各ファイルの生成先 & "\短切色々"

        _lastError = 各ファイルの生成先

        Dim 短切元 As String = _launcherPath
        Dim lnk保存場所 As String = 生成主下書き主フォルダ & "\半オプション通常の短切.lnk"
        ' Settings build up from here. Each preset inherits every value set for earlier ones
        ' unless it is set again, so reordering the blocks changes the shortcuts. For example,
        ' IsSeeThrough stays True from 円ぼかし透過時計 until 文字合成 is done.
        _layerBuilder.ResetToDefaults()
        ' The first four shortcuts have tint, transparency and shape all switched off.
        ViewerOptions.IsTintOn = False
        ViewerOptions.IsTransparencyOn = False
        ViewerOptions.IsShapeOn = False
        CreateShortcut("通常", "")
        CreateShortcut("通常", _presetImages(2))
        CreateShortcut("落書き作成", "")
        CreateShortcut("落書き表示", "")

        ViewerOptions.IsTransparencyOn = True
        ViewerOptions.IsShapeOn = True
        ViewerOptions.Shape = "フチぼかし"
        CreateShortcut("フチぼかし", "")
        CreateShortcut("フチぼかし", _presetImages(1))

        ViewerOptions.IsTransparencyOn = True
        ViewerOptions.IsShapeOn = True
        ViewerOptions.Shape = "円ぼかし"
        CreateShortcut("円ぼかし", "")
        CreateShortcut("円ぼかし", _presetImages(3))

        ViewerOptions.IsTransparencyOn = True
        ViewerOptions.IsShapeOn = True
        ViewerOptions.Shape = "楕円"
        ViewerOptions.IsClockTicks = True
        ViewerOptions.IsClockDigits = True
        ViewerOptions.IsClockSeconds = True
        ViewerOptions.IsClockOn = True
        ViewerOptions.IsDisplayTimeOn = True
        ' The display-time limit is set to 15 seconds here and stays 15 until the sepia preset
        ' changes it to 20.
        ViewerOptions.DisplaySeconds = 15
        CreateShortcut("楕円時計", "")
        CreateShortcut("楕円時計", _presetImages(4))

        ViewerOptions.IsSeeThrough = True
        ViewerOptions.IsTransparencyOn = True
        ViewerOptions.IsShapeOn = True
        ViewerOptions.Shape = "円ぼかし"
        ViewerOptions.SizePercent = 100
        ViewerOptions.IsSizeOn = True

        ViewerOptions.IsClockTicks = True
        ViewerOptions.IsClockDigits = True
        ViewerOptions.IsClockSeconds = True
        ViewerOptions.IsClockOn = True
        ViewerOptions.IsDisplayTimeOn = False
        ViewerOptions.DisplaySeconds = 15

        CreateShortcut("円ぼかし透過時計", "")
        CreateShortcut("円ぼかし透過時計", _presetImages(5))



        ViewerOptions.IsSeeThrough = True
        ViewerOptions.IsTransparencyOn = True
        ViewerOptions.IsShapeOn = True
        ViewerOptions.Shape = "フチぼかし"


        ViewerOptions.SizePercent = 30
        ViewerOptions.IsSizeOn = True

        ViewerOptions.IsClockTicks = True
        ViewerOptions.IsClockDigits = True
        ViewerOptions.IsClockSeconds = True
        ViewerOptions.IsClockOn = True
        ViewerOptions.IsDisplayTimeOn = True
        ViewerOptions.DisplaySeconds = 15

        ' Centre positioning stays on only for this preset; the sepia block turns it off again.
        ViewerOptions.IsCenterPositionOn = True
        ViewerOptions.CenterX = 20
        ViewerOptions.CenterY = 20



        CreateShortcut("フチぼかし透過時計", "")
        CreateShortcut("フチぼかし透過時計", _presetImages(1))


        ViewerOptions.IsSeeThrough = True
        ViewerOptions.IsTransparencyOn = True
        ViewerOptions.Transparency = 75
        ViewerOptions.IsShapeOn = True
        ViewerOptions.Shape = "フチぼかし"

        ViewerOptions.IsTintOn = True
        ' TintMode 2 is the same value that EnabledCheckBox sets.
        ViewerOptions.TintMode = 2

        ViewerOptions.IsSizeOn = False
        ViewerOptions.IsClockTicks = True
        ViewerOptions.IsClockDigits = True
        ViewerOptions.IsClockSeconds = True
        ViewerOptions.IsClockOn = True
        ViewerOptions.IsDisplayTimeOn = True
        ViewerOptions.DisplaySeconds = 20

        ViewerOptions.IsCenterPositionOn = False
        ViewerOptions.CenterX = 20
        ViewerOptions.CenterY = 20
        ' Full screen stays on for 文字合成's settings block until that block clears it, before its
        ' shortcuts are written.
        ViewerOptions.IsFullScreen = True

        CreateShortcut("セピア透過時計", "")
        CreateShortcut("セピア透過時計", _presetImages(2))


        ' Tint mode and the clock are cleared so that 文字合成 does not carry them over from the sepia
        ' preset.
        ViewerOptions.TintMode = 0
        ViewerOptions.IsClockOn = False

        ViewerOptions.IsTextOn = True
        ViewerOptions.WatermarkText = "@sViewer@\n文字合成"
        ViewerOptions.IsFullScreen = False

        CreateShortcut("文字合成", "")
        CreateShortcut("文字合成", _presetImages(3))

        ViewerOptions.IsSeeThrough = False

        ViewerOptions.IsTextOn = False

        ViewerOptions.SizePercent = 80
        ViewerOptions.IsSizeOn = True

        ' Masking and the minimum mask opacity stay on for both 型抜き presets. Only MaskNumber
        ' changes, from 6 to 8.
        ViewerOptions.IsMaskOn = True
        ViewerOptions.MaskNumber = 6

        ViewerOptions.IsMaskMinOpacityOn = True
        ViewerOptions.MaskMinOpacity = 40

        CreateShortcut("型抜き", "")
        CreateShortcut("型抜き", _presetImages(2))

        ViewerOptions.IsSeeThrough = True
        ViewerOptions.IsTextOn = False

        ViewerOptions.SizePercent = 30
        ViewerOptions.IsSizeOn = True

        ViewerOptions.IsMaskOn = True
        ViewerOptions.MaskNumber = 8

        ViewerOptions.IsMaskMinOpacityOn = True
        ViewerOptions.MaskMinOpacity = 40

        ViewerOptions.IsEdgePositionOn = True
        ViewerOptions.EdgePosition = "左上"

        ViewerOptions.IsClockOn = True
        ViewerOptions.IsClockTicks = True
        ViewerOptions.IsClockDigits = True
        ViewerOptions.IsClockSeconds = True



        CreateShortcut("型抜き透過時計", "")
        CreateShortcut("型抜き透過時計", _presetImages(3))

        ' Restores the user's saved settings and rebuilds the command options, so the edits made
        ' for the presets do not stay in the form.
        _layerBuilder.LoadSettings()
        BuildCommandOptions()
        ' The folder is opened only when the form is in its normal window state and the folder
        ' exists.
        If Me.WindowState = FormWindowState.Normal Then
            If IO.Directory.Exists(生成主下書き主フォルダ) Then HostOpen.Start(生成主下書き主フォルダ)
        End If

    End Sub



End Class

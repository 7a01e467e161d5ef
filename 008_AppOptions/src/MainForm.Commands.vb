' Builds command lines for four external programs (a short timer, short music, short video and a
' simple timer) from settings objects held per program, and starts the short timer program with a
' file name and options. On load the form shows a startup dialog, fills each settings object with
' defaults, shows each program's name and icon, and prepares the stacked file-name boxes and
' marks. Most control changes update a settings object and call the matching Show...Command, which
' writes the option string into its option box and a preview label. A hand edit of the option box
' comes back through TextChanged in a mode that only refreshes the preview. The launch button
' sends the chosen file and option string as process arguments.
Option Explicit On
Option Infer Off
Imports System.IO

Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

    '短時間 フォーム
    Friend WithEvents ComboBox拡張子 As System.Windows.Forms.ComboBox
    Friend WithEvents NumericUpDown短時音楽_繰り返し As System.Windows.Forms.NumericUpDown
    Friend WithEvents CheckBox短時音楽_繰り返し As System.Windows.Forms.CheckBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents CheckBox短時音楽_位置指定 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox短時音楽_一曲全部 As System.Windows.Forms.CheckBox
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents NumericUpDown短時動画_開始秒 As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label動画秒 As System.Windows.Forms.Label
    Friend WithEvents LabelCombo点滅用 As System.Windows.Forms.Label

    ''' <summary>
    ''' Runs as the form closes: creates CommandData.dat in DataFolder holding a single space,
    ''' written with the Unicode (UTF-16) encoding, and leaves an existing file untouched, so later
    ''' closes never overwrite it.
    ''' </summary>
    Private Sub EnsureCommandData(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        'コマンド.datを作る
        Dim ファイル As String = DataFolder & "\CommandData.dat"
        If File.Exists(ファイル) Then Exit Sub
        File.WriteAllText(ファイル, " ", System.Text.Encoding.Unicode)  'CommandData.dat
    End Sub

    ''' <summary>
    ''' Order matters here: the startup dialog is modal, so nothing below runs until it closes; the
    ''' four Load...Settings calls come before the previews that read their settings; and
    ''' ApplyPendingOption and the music flag reset come last.
    ''' </summary>
    Private Sub InitializeForm(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The window icon is taken from this program's own executable.
        Me.Icon = System.Drawing.Icon.ExtractAssociatedIcon(System.Windows.Forms.Application.ExecutablePath)

        'ExeフォルダImageFileを作る
        Dim フォーム As New StartupCheckForm
        フォーム.ShowDialog()    '呼び出し先を後ろに持ってゆく

        ' Each Load...Settings call needs its program path field to name an existing file, since
        ' it extracts that file's associated icon.
        LoadShortTimerSettings()
        LoadMusicSettings()
        LoadVideoSettings()
        LoadSimpleTimerSettings()

        TabControl2.SelectedTab = TabPage演奏時間   '　初期タブ 

        'ImageFileマークを確定
        PictureBoxIcon_ファイル読み込み.Image = CType(My.Resources.RegisteredFileMark.Clone, Image)
        PictureBox画像.Image = CType(PictureBoxIcon_ファイル読み込み.Image.Clone, Image)

        ' These boxes take the same bounds as TextBoxAllFile, so they sit on top of one another.
        TextBoxAllFileNameのみ.Location = TextBoxAllFile.Location
        TextBoxAllFileNameのみ.Size = TextBoxAllFile.Size
        RichTextBox_AllFile.Location = TextBoxAllFile.Location     '起動用ボタン
        RichTextBox_AllFile.Size = TextBoxAllFile.Size

        '黒いファイルマークを作成して格納
        Dim モト黒いBitmap As New Bitmap(80, 80)
        Dim 登録黒いbit As Object = My.Resources.RegisteredFileMark.Clone

        Dim g As Graphics = Graphics.FromImage(モト黒いBitmap)
        Dim new黒ファイルサイズ As Integer = 40
        ' The 40-pixel mark is centred using the PictureBox's size, not the 80x80 bitmap's: for an
        ' 80x80 box the offset is 80/2 - 40/2 = 20 on each axis, which also centres it in the
        ' bitmap.
        Dim ファイル位置x As Integer = CInt(PictureBox画像.Width / 2 - new黒ファイルサイズ / 2)
        Dim ファイル位置y As Integer = CInt(PictureBox画像.Height / 2 - new黒ファイルサイズ / 2)

        g.DrawImage(登録黒いbit, ファイル位置x, ファイル位置y, new黒ファイルサイズ, new黒ファイルサイズ)
        g.Dispose()
        PictureBox画像.Image = CType(モト黒いBitmap.Clone, Image)


        '短時間ファイル Mark画像
        Dim モト画像 As String = Application.StartupPath
        モト画像 = System.IO.Path.GetDirectoryName(モト画像) & "\起動時刻管理02.exe"
        If Not File.Exists(モト画像) Then モト画像 = Application.ExecutablePath

        ' The chosen icon is scaled to 40x40 at the top-left corner; _iconBitmap receives a clone,
        ' so disposing the source bitmap and the icon bitmap afterwards leaves it usable.
        Dim MyBitmap As New Bitmap(40, 40)
        Dim MyHicon As Bitmap = System.Drawing.Icon.ExtractAssociatedIcon(モト画像).ToBitmap
        Dim g3 As Graphics = Graphics.FromImage(MyBitmap)

        Const 中央サイズ As Integer = 40
        Dim ファイルx As Integer = 0
        Dim ファイルy As Integer = 0
        g3.DrawImage(MyHicon, ファイルx, ファイルy, 中央サイズ, 中央サイズ)
        g3.Dispose()
        _iconBitmap = CType(MyBitmap.Clone, Bitmap)
        MyHicon.Dispose()
        MyBitmap.Dispose()

        '非表示のコントロール
        RichTextBox_AllFileNameのみ.Location = RichTextBox_AllFile.Location
        RichTextBox_AllFileNameのみ.Size = RichTextBox_AllFile.Size
        ' An empty Label挿入File名 means no file is chosen. The Show...Command methods then leave out
        ' the file line, and OnSelectedTabChanged highlights the warning label.
        Label挿入File名.Text = ""
        Label挿入File名Label.Text = "＊＊　　ファイルなし　：　「ファイル読込タブ」でファイルを選択して下さい　　＊＊"

        ' Opens on the file-reading tab and at once runs the search for the registered-file list,
        ' passing the Load event's sender and arguments through.
        TabControl1.SelectedTab = TabPageファイル読込
        ComboBox検索フォルダ.SelectedItem = "登録ファイル一覧"
        OnSearchButtonClick(sender, e)

        CheckBoxファイル名のみ.Checked = True  '簡易画面フォルダ表示

        ' _suppressMusicUpdate is cleared only at the very end, after every setting above and the
        ' pending option have been applied.
        ApplyPendingOption()
        _suppressMusicUpdate = False
    End Sub
    Private Sub TabPage短時間タイマー_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabPage短時間タイマー.Click
    End Sub
    Private Sub TabPage短時音楽_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabPage短時音楽.Click
    End Sub
    Private Sub TabPage短時動画_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabPage短時動画.Click
    End Sub
    Private Sub TabPage簡易タイマー_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabPage簡易タイマー.Click
    End Sub

    ''' <summary>
    ''' Refreshes the selected tab's settings and preview. Only the timer, music and video tabs set
    ''' the highlight flag, so the missing-file warning turns red on yellow only on those three
    ''' tabs, and only when no file is chosen.
    ''' </summary>
    Private Sub OnSelectedTabChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabControl1.SelectedIndexChanged

        'ファイル読込 タブ展開時削除
        Dim タブ変更時のタブのテキスト As Boolean = False
        If TabControl1.SelectedTab.Name = Me.TabPage短時間タイマー.Name Then   'ファイル読込 タブ展開時削除 
            UpdateShortTimerDisplay()

            ShowShortTimerCommand()  '見た目の設定

            タブ変更時のタブのテキスト = True
        ElseIf TabControl1.SelectedTab.Name = Me.TabPage短時音楽.Name Then
            UpdateShortMusicSettings()

            ShowShortMusicCommand()  '見た目の設定

            タブ変更時のタブのテキスト = True
        ElseIf TabControl1.SelectedTab.Name = Me.TabPage短時動画.Name Then
            UpdateShortVideoSettings()

            ShowShortVideoCommand()  '見た目の設定
            タブ変更時のタブのテキスト = True
        ElseIf TabControl1.SelectedTab.Name = Me.TabPage簡易タイマー.Name Then
            ShowSimpleTimerCommand()

            ShowSimpleTimerCommand()  '見た目の設定
        ElseIf TabControl1.SelectedTab.Name = Me.TabPage送る.Name Then
            ' The send button needs at least 10 characters of record text: 9 characters leave it
            ' disabled, 10 enable it.
            If TextBox記録.Text.Length < 10 Then
                Button送って終了.Enabled = False
            Else
                Button送って終了.Enabled = True

            End If

        End If

        ' Colours are reset before the check, so moving to any other tab clears an earlier
        ' highlight.
        Label挿入File名Label.BackColor = Control.DefaultBackColor
        Label挿入File名Label.ForeColor = Control.DefaultForeColor

        If タブ変更時のタブのテキスト = True Then
            If Label挿入File名.Text = "" Then
                Label挿入File名Label.BackColor = Color.Yellow
                Label挿入File名Label.ForeColor = Color.Red
            End If
        End If

        Label挿入File名Label.Refresh()
    End Sub

    ''' <summary>
    ''' Finds the program to run: first NAME.exe beside this executable with each suffix in turn,
    ''' then a shortcut in the 短切 subfolder, whose target path is returned. For name X the tries run
    ''' X.exe, X_.exe, X1.exe, X1_.exe and so on up to X10_.exe. If nothing matches, it shows a
    ''' message and End stops the whole application, so callers never receive the empty string.
    ''' </summary>
    Private Function FindLauncher(ByVal プログラム名 As String) As String
        Dim 配列() As String = {"", "_", "1", "1_", "2", "2_", "3", "3_", "4", "4_", "5", "5_", "6", "6_", "7", "7_", "8", "8_", "9", "9_", "10", "10_", "end", "", "", ""}
        Dim localfile As String

        Dim i As Integer
        For i = 0 To 配列.Length - 1
            ' "end" marks where the search stops; the entries after it are never tried.
            If 配列(i) = "end" Then Exit For
            localfile = Application.StartupPath & "\" & プログラム名 & 配列(i) & ".exe"
            If File.Exists(localfile) Then
                Return localfile
            End If
        Next

        For i = 0 To 配列.Length - 1
            If 配列(i) = "end" Then Exit For

            localfile = Application.StartupPath & "\短切\" & プログラム名 & 配列(i) & ".exe - ショートカット.lnk"
            If File.Exists(localfile) Then
                ' localfile is passed as both the shortcut and the ByRef target, so it is replaced
                ' by the shortcut's target path. This call also overwrites ShortcutArguments with the
                ' shortcut's arguments.
                ReadShortcutTarget(localfile, localfile, Nothing, Nothing)

                Return localfile
            End If
        Next

        MsgBox(プログラム名 & ".exe" & " が見つからないので実行できません")
        End
        Return ""
    End Function
    ''' <summary>
    ''' Opens the .lnk through the WScript.Shell COM object with late binding; CreateShortcut on an
    ''' existing file loads its settings. Returns the target path, whether that target exists as a
    ''' file or folder, and the icon file. It also sets the form field ShortcutArguments as a side
    ''' effect.
    ''' </summary>
    Public Sub ReadShortcutTarget(ByVal popfile As String, ByRef targetpath As String, ByRef iconに使われるファイル As String, ByRef folderFile存在Or不在 As Boolean)
        'popfile 　必須　：　短切へrunプログラムをコピーする場合　行う。
        'targetpath : 実行ファイル　を返す　戻り値のみ利用  popfileと0では異なる
        'iconファイル 　: ショートカットに設定    並列コピー.exe.ico    を返す

        Dim wsh, shortcut As Object
        wsh = CreateObject("WScript.Shell")
        shortcut = wsh.createshortcut(popfile)
        targetpath = shortcut.targetpath
        ShortcutArguments = shortcut.arguments    '数字
        folderFile存在Or不在 = False
        If File.Exists(targetpath) Then
            folderFile存在Or不在 = True
        ElseIf Directory.Exists(targetpath) Then
            folderFile存在Or不在 = True
        End If

        ' IconLocation has the form "path,index". The loop below scans from the end for the last
        ' comma and keeps only what comes before it, so "D:\x\y.ico,0" becomes "D:\x\y.ico". With
        ' no comma the whole text is kept.
        iconに使われるファイル = shortcut.Iconlocation.ToString

        Dim ファイル As String = shortcut.Iconlocation.ToString
        Dim データ名カウント As Integer = Len(ファイル)
        Dim i As Integer

        For i = Len(ファイル) To 1 Step -1
            If Mid(ファイル, i, 1) = "," Then
                データ名カウント = i - 1
                ' Setting i to 1 ends the loop at the next step, so only the last comma counts.
                i = 1
            End If
        Next
        ファイル = Mid(ファイル, 1, データ名カウント)
        iconに使われるファイル = ファイル
    End Sub
     
    ''' <summary>
    ''' Fills the short timer defaults. TimeText and Seconds are overwritten by
    ''' UpdateShortTimerDisplay whenever the minute or second box changes or the tab is selected.
    ''' </summary>
    Private Sub LoadShortTimerSettings()

        _shortTimerOptions.FileName = Path.GetFileName(_shortTimerPath)
        _shortTimerOptions.ExePath = _shortTimerPath
        ' SizeIndex 1 and SmoothnessIndex 2 are the cases that ShowShortTimerCommand leaves out of the command.
        _shortTimerOptions.SizeIndex = 1
        _shortTimerOptions.SmoothnessIndex = 2
        _shortTimerOptions.TimeText = "05:00"
        _shortTimerOptions.Seconds = 180

        Label短時間タイマーFileName.Text = _shortTimerOptions.FileName
        PictureBoxIcon_短時間タイマー.Image = System.Drawing.Icon.ExtractAssociatedIcon(_shortTimerPath).ToBitmap

    End Sub
    ''' <summary>
    ''' Defaults for the music program. The start and end times hold the literal text "xx:00", which
    ''' ShowShortMusicCommand passes on as it stands, since it skips only empty text.
    ''' </summary>
    Private Sub LoadMusicSettings()

        _musicSettings.FileName = Path.GetFileName(_shortMusicPath)
        _musicSettings.ExePath = _shortMusicPath
        _musicSettings.Position = 0
        _musicSettings.StartTimeText = "xx:00"
        _musicSettings.EndTimeText = "xx:00"
        _musicSettings.StartPosition = 0
        _musicSettings.EndPosition = 15

        Label短時音楽FileName.Text = _musicSettings.FileName
        PictureBoxIcon_短時音楽.Image = System.Drawing.Icon.ExtractAssociatedIcon(_shortMusicPath).ToBitmap

        '　表示 秒時間の制御

        NumericUpDown短時音楽_終了位置.Value = _musicSettings.EndPosition
        NumericUpDown短時音楽_開始位置.Value = _musicSettings.StartPosition
        NumericUpDown短時音楽_開始位置.Minimum = 0
        NumericUpDown短時音楽_開始位置.Maximum = _musicSettings.EndPosition - 1
        NumericUpDown短時音楽_終了位置.Minimum = _musicSettings.StartPosition + 1
        NumericUpDown短時音楽_終了位置.Maximum = 600   '初期化時自動入力を制限
    End Sub
    ''' <summary>
    ''' Video defaults; with StartSeconds at zero or below they give
    ''' "/専用短時動画/再生秒15/透明度30/位置x50/位置y50/大きさ10".
    ''' </summary>
    Private Sub LoadVideoSettings()
        _videoSettings.FileName = Path.GetFileName(_shortVideoPath)
        _videoSettings.ExePath = _shortVideoPath

        _videoSettings.PlaySeconds = 15
        _videoSettings.Opacity = 30
        _videoSettings.SizePercent = 10
        _videoSettings.PositionX = 50
        _videoSettings.PositionY = 50
        _videoSettings.IsWholeScreen = False
        _videoSettings.IsOriginalSize = False
        _videoSettings.IsMuted = False
        Label短時動画FileName.Text = _videoSettings.FileName
        PictureBoxIcon_短時動画.Image = System.Drawing.Icon.ExtractAssociatedIcon(_shortVideoPath).ToBitmap
    End Sub
    ''' <summary>
    ''' Only the name, path and icon are set; the timer and clock values are left as they are.
    ''' </summary>
    Private Sub LoadSimpleTimerSettings()

        _simpleSettings.FileName = Path.GetFileName(_simpleTimerPath)
        _simpleSettings.ExePath = _simpleTimerPath

        Label簡易タイマーFileName.Text = _simpleSettings.FileName
        PictureBoxIcon_簡易タイマー.Image = System.Drawing.Icon.ExtractAssociatedIcon(_simpleTimerPath).ToBitmap

    End Sub

    ''' <summary>
    ''' The parameterless overload uses normal mode, which rebuilds the option string from the
    ''' settings.
    ''' </summary>
    Private Sub ShowShortTimerCommand()
        ShowShortTimerCommand("通常")
    End Sub
    Private Sub ShowShortTimerCommand(ByVal タブ文字変更 As String)
        Dim 実行テキスト欄 As String = "/専用短時間タイマー"   '一般

        ' In hand-edit mode the box text is shown as it stands, and no option is rebuilt from the
        ' settings. The caller has already stored it in OptionText.
        If タブ文字変更 = "Text書換から" Then
            実行テキスト欄 = TextBox短時間タイマーOption.Text

            GoTo 表示
        End If

        ' Seconds is the total in seconds. Below 59 it goes out as seconds; otherwise the mm:ss text
        ' is used. For example, 45 gives "/秒45" and 150 gives "/時間02:30". Zero or a negative value
        ' adds neither.
        Select Case _shortTimerOptions.Seconds

            Case Is > 0
                If _shortTimerOptions.Seconds < 59 Then
                    実行テキスト欄 = 実行テキスト欄 & "/秒" & _shortTimerOptions.Seconds
                Else
                    Dim 時刻指定テキスト As String = _shortTimerOptions.TimeText      '"08:15"
                    ' A time of "00:00" adds no time option even when Seconds is 59 or more.
                    If 時刻指定テキスト <> "00:00" Then
                        実行テキスト欄 = 実行テキスト欄 & "/時間" & 時刻指定テキスト
                    End If
                End If
        End Select

        ' SmoothnessIndex 2 and SizeIndex 1 add no switch. These are the defaults set in LoadShortTimerSettings, so
        ' a fresh command carries no smoothness or size option.
        Select Case _shortTimerOptions.SmoothnessIndex
            Case 1
                実行テキスト欄 = 実行テキスト欄 & "/超滑らか"
            Case 0
                実行テキスト欄 = 実行テキスト欄 & "/滑らか"
            Case 2
            Case 3
                実行テキスト欄 = 実行テキスト欄 & "/粗い"
        End Select
        Select Case _shortTimerOptions.SizeIndex
            Case 3
                実行テキスト欄 = 実行テキスト欄 & "/特大"
            Case 2
                実行テキスト欄 = 実行テキスト欄 & "/大"
            Case 1
            Case 0
                実行テキスト欄 = 実行テキスト欄 & "/小"
        End Select

        'この時点で短時間未完成のラベルテキスト　一段目の確定　

        _shortTimerOptions.OptionText = 実行テキスト欄

        ' OptionText is assigned just before this write, so the TextChanged handler finds the same
        ' text and exits instead of re-entering with the hand-edit mode.
        TextBox短時間タイマーOption.Text = 実行テキスト欄   '画面隠し

表示:
        ' The preview puts the quoted program path first. It then adds, on indented lines, the
        ' quoted file name (unless the no-file box is checked or no file is chosen) and the option
        ' box text (unless the no-command box is checked or the text is empty). It reads the
        ' option box, not the local string, so a hand edit shows as typed.
        Dim Text As String = ""

        Dim 引数 As String = """"
        Text = 引数 & _shortTimerPath & 引数

        If CheckBox短時間タイマ_ファイルなし.Checked = False Then
            If Label挿入File名.Text <> "" Then
                Text = Text & vbNewLine & "  " & 引数 & Label挿入File名.Text & 引数
            End If
        End If

        If CheckBox短時間タイマ_コマンドなし.Checked = False Then
            If TextBox短時間タイマーOption.Text <> "" Then
                Text = Text & vbNewLine & "  " & TextBox短時間タイマーOption.Text
            End If
        End If
        Label短時間タイマ_実行FullString.Text = Text

    End Sub
    Private Sub ShowShortMusicCommand()
        ShowShortMusicCommand("通常")
    End Sub
    Private Sub ShowShortMusicCommand(ByVal タブ文字変更 As String)

        Dim 実行テキスト欄 As String = "/専用短時音楽"   '一般

        If タブ文字変更 = "Text書換から" Then
            実行テキスト欄 = TextBox短時音楽Option.Text

            GoTo 表示
        End If

        ' Empty start or end text adds nothing; any other text is appended as it stands.
        Dim b As String = _musicSettings.StartTimeText        ', 終了時刻
        Dim e As String = _musicSettings.EndTimeText
        If b <> "" Then 実行テキスト欄 = 実行テキスト欄 & "/開始時刻" & b
        If e <> "" Then 実行テキスト欄 = 実行テキスト欄 & "/終了時刻" & e

        ' PlaysToEnd overrides the rest: when it is set, play seconds, positions, repeat and added
        ' start seconds are all left out.
        If _musicSettings.PlaysToEnd Then
            実行テキスト欄 = 実行テキスト欄 & "/終了まで"
        Else
            If _musicSettings.PlaySeconds <> 0 Then 実行テキスト欄 = 実行テキスト欄 & "/演奏秒" & _musicSettings.PlaySeconds.ToString


            If _musicSettings.UsesPosition Then
                実行テキスト欄 = 実行テキスト欄 & "/開始位置" & _musicSettings.StartPosition
                実行テキスト欄 = 実行テキスト欄 & "/終了位置" & _musicSettings.EndPosition
            End If

            If _musicSettings.IsRepeating Then
                ' A repeat count of 1 or more is appended, so 3 gives "/繰り返し3"; zero or below
                ' gives the bare "/繰り返し".
                If _musicSettings.RepeatCount >= 1 Then         '全曲繰り返し数
                    実行テキスト欄 = 実行テキスト欄 & "/繰り返し" & _musicSettings.RepeatCount
                Else
                    実行テキスト欄 = 実行テキスト欄 & "/繰り返し"
                End If
            End If

            If _musicSettings.AddsStartSeconds Then 実行テキスト欄 = 実行テキスト欄 & "/開始秒加算" & _musicSettings.AddedSeconds
        End If


        ' Stored first and then written to the option box, the same order the short timer command
        ' uses.
        _musicSettings.OptionText = 実行テキスト欄

        TextBox短時音楽Option.Text = 実行テキスト欄   '画面隠し

表示:
        Dim Text As String = ""

        Dim 引数 As String = """"
        Text = 引数 & _shortMusicPath & 引数

        If CheckBox短時音楽_ファイルなし.Checked = False Then
            If Label挿入File名.Text <> "" Then
                Text = Text & vbNewLine & "  " & 引数 & Label挿入File名.Text & 引数
            End If
        End If

        If CheckBox短時音楽_コマンドなし.Checked = False Then
            If TextBox短時音楽Option.Text <> "" Then
                Text = Text & vbNewLine & "  " & TextBox短時音楽Option.Text
            End If
        End If
        Label短時音楽_実行FullString.Text = Text
    End Sub
    Private Sub ShowShortVideoCommand()
        ShowShortVideoCommand("通常")
    End Sub
    Private Sub ShowShortVideoCommand(ByVal タブ文字変更 As String)

        Dim 実行テキスト欄 As String = "/専用短時動画"   '一般

        If タブ文字変更 = "Text書換から" Then
            実行テキスト欄 = TextBox短時動画Option.Text

            GoTo 表示
        End If
        
        '=====動画引数
        If _videoSettings.StartSeconds > 0 Then
            実行テキスト欄 = 実行テキスト欄 & "/開始秒" & _videoSettings.StartSeconds
        End If

        If _videoSettings.PlaySeconds > 0 Then
            実行テキスト欄 = 実行テキスト欄 & "/再生秒" & _videoSettings.PlaySeconds
        End If

        If _videoSettings.Opacity > 0 Then
            実行テキスト欄 = 実行テキスト欄 & "/透明度" & _videoSettings.Opacity
        End If

        実行テキスト欄 = 実行テキスト欄 & "/位置x" & _videoSettings.PositionX & "/位置y" & _videoSettings.PositionY

        ' Size is sent only when it is positive and original size is off; with original size on,
        ' "/元型サイズ" is sent instead.
        If _videoSettings.SizePercent > 0 And _videoSettings.IsOriginalSize = False Then
            実行テキスト欄 = 実行テキスト欄 & "/大きさ" & _videoSettings.SizePercent
        End If

        If _videoSettings.IsWholeScreen Then
            実行テキスト欄 = 実行テキスト欄 & "/範囲全体"
        End If

        If _videoSettings.IsOriginalSize Then
            実行テキスト欄 = 実行テキスト欄 & "/元型サイズ"
        End If

        If _videoSettings.IsMuted Then
            実行テキスト欄 = 実行テキスト欄 & "/ミュート"
        End If

        _videoSettings.OptionText = 実行テキスト欄

        TextBox短時動画Option.Text = 実行テキスト欄   '画面隠し


表示:
        Dim Text As String = ""

        Dim 引数 As String = """"
        Text = 引数 & _shortVideoPath & 引数

        If CheckBox短時動画_ファイルなし.Checked = False Then
            If Label挿入File名.Text <> "" Then
                Text = Text & vbNewLine & "  " & 引数 & Label挿入File名.Text & 引数
            End If
        End If

        If CheckBox短時動画_コマンドなし.Checked = False Then
            If TextBox短時動画Option.Text <> "" Then
                Text = Text & vbNewLine & "  " & TextBox短時動画Option.Text
            End If
        End If
        Label短時動画_実行FullString.Text = Text

    End Sub
    Private Sub ShowSimpleTimerCommand()
        ShowSimpleTimerCommand("通常")
    End Sub
    Private Sub ShowSimpleTimerCommand(ByVal タブ文字変更 As String)

        Dim 実行テキスト欄 As String = "/専用簡易タイマー"   '一般

        If タブ文字変更 = "Text書換から" Then
            実行テキスト欄 = TextBox簡易タイマーOption.Text

            GoTo 表示
        End If
       
        Dim 時刻指定テキスト As String = _simpleSettings.TimerText        '"08:15"
        Dim 時刻クロック As String = _simpleSettings.ClockText        '"08:15"

        ' TIMER needs both IsTimer and TimerSeconds above zero.
        If _simpleSettings.IsTimer = True Then
            If _simpleSettings.TimerSeconds > 0 Then  '簡易タイマー　追加09-22
                実行テキスト欄 = 実行テキスト欄 & "/TIMER" & 時刻指定テキスト
            End If
        End If
        ' CLOCK needs only IsClock. Both options may appear together, with TIMER first.
        If _simpleSettings.IsClock = True Then
            実行テキスト欄 = 実行テキスト欄 & "/CLOCK" & 時刻クロック
        End If

        _simpleSettings.OptionText = 実行テキスト欄
        TextBox簡易タイマーOption.Text = 実行テキスト欄

表示:
        Dim Text As String = ""

        Dim 引数 As String = """"
        Text = 引数 & _simpleTimerPath & 引数

        If CheckBox簡易タイマー_ファイルなし.Checked = False Then
            If Label挿入File名.Text <> "" Then
                Text = Text & vbNewLine & "  " & 引数 & Label挿入File名.Text & 引数
            End If
        End If

        If CheckBox簡易タイマー_コマンドなし.Checked = False Then
            If TextBox簡易タイマーOption.Text <> "" Then
                Text = Text & vbNewLine & "  " & TextBox簡易タイマーOption.Text
            End If
        End If
        Label簡易タイマー_実行FullString.Text = Text


    End Sub
    '                短時間P3RadioButtonサイズ
    Private Sub OnTimerSizeHuge(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton短時間タイマー大きさ特大.CheckedChanged
        ' Each size and smoothness button stores its index and rebuilds the command at once; the
        ' index-to-switch mapping is the one the Select Case blocks in ShowShortTimerCommand read.
        _shortTimerOptions.SizeIndex = 3
        ShowShortTimerCommand()
    End Sub
    Private Sub OnTimerSizeLarge(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton短時間タイマー大きさ大.CheckedChanged
        _shortTimerOptions.SizeIndex = 2
        ShowShortTimerCommand()
    End Sub
    Private Sub OnTimerSizeMedium(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton短時間タイマー大きさ普通.CheckedChanged
        _shortTimerOptions.SizeIndex = 1
        ShowShortTimerCommand()
    End Sub
    Private Sub OnTimerSizeSmall(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton短時間タイマー大きさ小.CheckedChanged
        _shortTimerOptions.SizeIndex = 0
        ShowShortTimerCommand()
    End Sub
    '          短時間 OR 短時間P4'時間
    Private Sub OnUltraSmoothClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton短時間タイマー超滑らか.CheckedChanged
        _shortTimerOptions.SmoothnessIndex = 1
        ShowShortTimerCommand()
    End Sub
    Private Sub OnSmoothClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton短時間タイマー滑らか.CheckedChanged
        _shortTimerOptions.SmoothnessIndex = 0
        ShowShortTimerCommand()
    End Sub
    Private Sub OnNormalSmoothClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton短時間タイマー普通.CheckedChanged
        _shortTimerOptions.SmoothnessIndex = 2
        ShowShortTimerCommand()
    End Sub
    Private Sub OnRoughClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton短時間タイマー粗い.CheckedChanged
        _shortTimerOptions.SmoothnessIndex = 3
        ShowShortTimerCommand()
    End Sub
    '               短時音楽P2再生
    Private Sub CheckBox短時間タイマ_コマンドなし_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox短時間タイマ_コマンドなし.CheckedChanged
        ' These checkboxes only change what the preview includes; the settings stay as they are.
        ShowShortTimerCommand()
    End Sub
    Private Sub CheckBox短時間タイマ_ファイルなし_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox短時間タイマ_ファイルなし.CheckedChanged
        ShowShortTimerCommand()
    End Sub

    '                短時間P2タイマー秒
    Private Sub OnMinuteChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NumericUpDown短時間タイマー分.ValueChanged
        ' Wraps the minute box: -1 becomes 59 and 60 becomes 0. Writing a changed value raises
        ' ValueChanged again, so the nested call updates the display with the wrapped value before
        ' this one continues.
        Dim 分設定 As Integer = System.Convert.ToInt32(NumericUpDown短時間タイマー分.Value)
        If 分設定 = -1 Then 分設定 = 59
        If 分設定 = 60 Then 分設定 = 0

        NumericUpDown短時間タイマー分.Value = 分設定

        UpdateShortTimerDisplay()
        ShowShortTimerCommand()
    End Sub
    Private Sub OnSecondChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NumericUpDown短時間タイマー秒.ValueChanged
        ' A value of 60 becomes 0; as with minutes, writing the changed value raises ValueChanged
        ' again.
        Dim 秒設定 As Integer = System.Convert.ToInt32(NumericUpDown短時間タイマー秒.Value)
        If 秒設定 = -1 Then 秒設定 = 50
        If 秒設定 = 60 Then 秒設定 = 0

        NumericUpDown短時間タイマー秒.Value = 秒設定

        UpdateShortTimerDisplay()
        ShowShortTimerCommand()
    End Sub
    ''' <summary>
    ''' Rebuilds the mm:ss text and the total seconds from the two boxes. Each part is padded to two
    ''' digits by taking the right two characters of "00" plus the number, so 2 minutes 30 seconds
    ''' give "02:30" and 2*60+30 = 150 seconds.
    ''' </summary>
    Private Sub UpdateShortTimerDisplay()
        '時と分
        Dim 終了時刻 As String = Strings.Right("00" & NumericUpDown短時間タイマー分.Value.ToString, 2) & ":" & Strings.Right("00" & NumericUpDown短時間タイマー秒.Value.ToString, 2)
        _shortTimerOptions.TimeText = 終了時刻
        Label短時間タイマー時間.Text = "ﾀｲﾏｰ時間 " & 終了時刻

        'タイマー秒へ書き込み
        Dim タイマー秒 As Integer = System.Convert.ToInt32(NumericUpDown短時間タイマー分.Value * 60 + NumericUpDown短時間タイマー秒.Value)
        Label短時間タイマー秒.Text = "( " & タイマー秒 & " 秒 )"
        _shortTimerOptions.Seconds = タイマー秒

        ShowShortTimerCommand()

    End Sub
    '                                Text書換テキスト欄
    Private Sub StripShortTimerTextNewlines(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox短時間タイマーOption.MouseLeave
        ' When the mouse leaves after a hand edit, removes every CR and LF from the option box. If
        ' that changes the text, the write raises TextChanged, which stores the stripped text in
        ' OptionText and sets the edited flag again; the reset after the If then clears it.
        If _shortTimerTextEdited Then
            Dim 文字列 As String = TextBox短時間タイマーOption.Text
            Dim 結果 As String = ""

            For i As Integer = 1 To Len(文字列)
                Dim 文字 As String = Mid(文字列, i, 1)
                If 文字 = vbCr Or 文字 = vbLf Then Continue For
                結果 &= 文字
            Next
            TextBox短時間タイマーOption.Text = 結果
        End If
        _shortTimerTextEdited = False
    End Sub
    Private Sub OnShortTimerTextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox短時間タイマーOption.TextChanged

        ' Programmatic writes from ShowShortTimerCommand arrive here with OptionText already equal, so
        ' only a user edit gets past this check.
        If _shortTimerOptions.OptionText = TextBox短時間タイマーOption.Text Then Exit Sub

        ' A user edit is copied into OptionText, so the launch button sends the typed text. The
        ' preview is refreshed in hand-edit mode without rebuilding from settings, and the flag
        ' lets the next mouse leave strip line breaks.
        _shortTimerOptions.OptionText = TextBox短時間タイマーOption.Text
        ShowShortTimerCommand("Text書換から")
        _shortTimerTextEdited = True
    End Sub

    '                　　ファイA
    Private Sub PaintShortTimerButton(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Button短時間タイマー実行.Paint
        Dim フレーム幅 As Integer = Button短時間タイマー実行.Width
        Dim フレーム高さ As Integer = Button短時間タイマー実行.Height

        Const 画像サイズ As Integer = 32
        Const ずれサイズ As Integer = 16
        Dim フレームx As Integer = CInt(フレーム幅 / 2 * 0 + ずれサイズ + 4 - ずれサイズ)
        ' The icon is centred vertically on the assumption that it is 32 pixels high; a
        ' 40-pixel-high button gives 40/2 - 32/2 = 4. The left edge then takes that same value, so
        ' the icon sits as far from the left as from the top.
        Dim フレームy As Integer = CInt(フレーム高さ / 2 - 画像サイズ / 2)
        フレームx = フレームy

        e.Graphics.DrawImage(PictureBoxIcon_短時間タイマー.Image, フレームx, フレームy)

    End Sub
    '                　　起動ボタン
    Private Sub OnLaunchClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button短時間タイマー実行.Click
        _requestedProgram = 0

        _shortTimerOptions.SentFile = ""     '　通信表示用
        _shortTimerOptions.SentOptions = ""  '　通信実行用
        ' The argument string is the quoted file followed by a space and OptionText: file F:\a.wav
        ' with options "/専用短時間タイマー/秒45" gives "F:\a.wav" in quotes, a space, then the options.
        Dim 引用符 As String = """"              '"F:\File"
        Dim f As String = Label挿入File名.Text
        ' Empty text and each listed "none" word all mean no file, so nothing is quoted or sent
        ' for them.
        If f = "" Or f = "なし" Or f = "Fileなし" Or f = "ファイルなし" Then
            f = ""
        Else
            _shortTimerOptions.SentFile = f      '　通信表示用
            f = 引用符 & f & 引用符     '"F:\File"
        End If

        Dim t As String = _shortTimerOptions.OptionText
        ' Options get a leading space as the separator, so with no file the argument string starts
        ' with that space.
        If t = "" Or t = "なし" Then
            t = ""
        Else
            t = " " & t
        End If
        _shortTimerOptions.SentOptions = t      '　通信実行用

        ' Each checked box clears its part of the arguments along with the matching Sent... copy,
        ' whatever was prepared above.
        If CheckBox短時間タイマ_コマンドなし.Checked = True Then
            t = ""
            _shortTimerOptions.SentOptions = ""
        End If
        If CheckBox短時間タイマ_ファイルなし.Checked = True Then
            f = ""
            _shortTimerOptions.SentFile = ""
        End If

        Dim 送信 As String = f & t

        ' SentFile and SentOptions keep exactly what was sent, after the checkbox removals above.
        Process.Start(_shortTimerPath, 送信)

        ' After a launch the remember button is enabled and flashed.
        Button短時間タイマー記憶.Enabled = True
        FlashControl(Button短時間タイマー記憶)
    End Sub
End Class

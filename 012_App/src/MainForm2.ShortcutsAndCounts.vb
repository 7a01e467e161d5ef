' Part of the main form: it makes Startup and desktop shortcuts through the WScript.Shell COM
' object, loads one schedule row from AppState.SelectedEntries into the editor controls, and keeps
' the count labels of the counts panel up to date. UpdateCounts runs from the panel's Paint
' handler, so each repaint recounts the entries, checks paths on disk and may shrink label fonts.
' The checkbox, spin and radio handlers copy control values into AppState, then set NeedsRefresh
' or redraw the list view. Radio Click and CheckedChanged events both lead to the SelectMode
' routines. The other members track window geometry between calls, centre the form, draw panel
' frames, handle the tray icon and show version details.
Imports System.IO

Partial Public Class MainForm2
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' These eight fields hold the screen and form geometry that IsPlacementStable saw last. They
    ''' start at zero, so the first check after startup always reports a change.
    ''' </summary>
    Private _lastWorkAreaWidth As Integer
    Private _lastWorkAreaHeight As Integer
    Private _lastBoundsWidth As Integer
    Private _lastBoundsHeight As Integer
    Private _lastLeft As Integer
    Private _lastTop As Integer
    Private _lastWidth2 As Integer
    Private _lastHeight2 As Integer


    ''' <summary>
    ''' Both parameters are Object and are converted implicitly to strings by the Path and File
    ''' calls. The COM members are late-bound, so their names are resolved only at run time.
    ''' </summary>
    Private Sub CreateShortcut(ByVal 参照ファイルパス As Object, ByVal 短切パス As Object)
        ' ショートカットを作成する。
        Dim 参照ファイル名No前後のスペース除去 As String
        Dim ss短切 As String
        Dim shell As Object
        Dim ws参照ファイル名 As Object  ' WshShortcutオブジェクト
        Dim fm短切 As Object

        Dim デスクトップフォルダパス As String = System.Environment.GetFolderPath(System.Environment.SpecialFolder.Desktop)

        参照ファイル名No前後のスペース除去 = Path.GetFileNameWithoutExtension(参照ファイルパス)

        ' Shell オブジェクトを取得してショートカット作成
        shell = CreateObject("WScript.Shell")
        ss短切 = 短切パス
        ' An existing file at the shortcut path is left as it is. Nothing is created or
        ' overwritten in that case.
        If File.Exists(ss短切) Then
            Exit Sub
        End If

        ' createshortcut only builds the shortcut object in memory. No .lnk file exists until save
        ' is called below.
        ws参照ファイル名 = shell.createshortcut(ss短切)

        'プロパティ指定
        fm短切 = ws参照ファイル名
        '参照先のパス
        fm短切.targetpath = 参照ファイルパス
        'ウィンドウ状態（1:標準の大きさのウィンドウ）
        fm短切.windowstyle = 1
        '説明
        fm短切.description = 参照ファイル名No前後のスペース除去 + " スクリーンセーバー"
        ' 開始フォルダ
        fm短切.WorkingDirectory = Path.GetDirectoryName(参照ファイルパス)

        '保存
        fm短切.save()
        fm短切 = Nothing
    End Sub

    ''' <summary>
    ''' Checks four legacy Startup shortcut names in a fixed order (suffix 1, 2, 01, then 02) and
    ''' deletes the first one found, so at most one is removed per call. If none exists, it returns
    ''' without recreating anything.
    ''' </summary>
    Private Sub DeleteStartupShortcut2()
        ' スタートメニュー-スタートアップにある旧版の短切を削除し、短切を作成し直す。
        Dim 本体Path As String = System.Windows.Forms.Application.ExecutablePath
        本体Path = AppState.CurrentExecutablePath
        Dim startupDirPath As String = System.Environment.GetFolderPath(System.Environment.SpecialFolder.Startup)
        Dim アプリケーション名称Noパスと拡張子 As String = Path.GetFileNameWithoutExtension(本体Path)
        Dim ファイルパス As String = startupDirPath & "\" & アプリケーション名称Noパスと拡張子 & "の短切.lnk"

        Dim プロセス名No数字付き As String = "起動時刻管理"
        ファイルパス = startupDirPath & "\" & プロセス名No数字付き & "1の短切.lnk"
        If File.Exists(ファイルパス) Then
        Else
            ファイルパス = startupDirPath & "\" & プロセス名No数字付き & "2の短切.lnk"
            If File.Exists(ファイルパス) = False Then
                ファイルパス = startupDirPath & "\" & プロセス名No数字付き & "01の短切.lnk"
                If File.Exists(ファイルパス) = False Then
                    ファイルパス = startupDirPath & "\" & プロセス名No数字付き & "02の短切.lnk"
                    If File.Exists(ファイルパス) = False Then
                        Exit Sub
                    End If
                End If
            End If
        End If

        ' A failed delete is ignored, and CreateStartupShortcut still runs afterwards.
        Try
            File.Delete(ファイルパス)
        Catch ex As Exception
        End Try

        CreateStartupShortcut()
    End Sub


    ''' <summary>
    ''' The executable name comes from AppState.CurrentExecutablePath, not
    ''' Application.ExecutablePath. For an executable called App.exe, the file tested is App
    ''' followed by の短切.lnk in the Startup folder.
    ''' </summary>
    Private Function StartupShortcutExists() As Boolean
        ' スタートメニュー-スタートアップの短切が登録されているならTrue。
        Dim 本体Path As String = System.Windows.Forms.Application.ExecutablePath
        本体Path = AppState.CurrentExecutablePath
        Dim startupDirPath As String = System.Environment.GetFolderPath(System.Environment.SpecialFolder.Startup)

        Dim アプリケーション名No前後のスペース除去 As String = Path.GetFileNameWithoutExtension(本体Path)
        Dim フォルダパス As String = startupDirPath
        Dim ファイルパス2 As String = startupDirPath & "\" & アプリケーション名No前後のスペース除去 & "の短切.lnk"
        If File.Exists(ファイルパス2) Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Picks a row in AppState.SelectedEntries and loads its fields into AppState and the editor
    ''' controls. The row whose IconFilePath is "/select," and whose Title is エクスプローラ wins;
    ''' otherwise the row with the なし markers and empty file and category is used.
    ''' </summary>
    Private Sub LoadSchedule()
        ' 要素Noを変更する。
        Dim i As Integer
        Dim フォルダー作成の順 As Integer
        ' 「エクスプローラ」の行項目Noを調べる
        Dim 要素Noエクスプローラ As Integer = -1
        Dim 要素Noなし As Integer = -1
        ' The loop never exits early, so when several rows match, the last matching index is kept.
        For i = 0 To AppState.SelectedEntries.Length - 1
            Dim 起動ファイル As String = AppState.SelectedEntries(i).IconFilePath
            Dim 起動対象 As String = AppState.SelectedEntries(i).Category
            Dim 対象ファイル名 As String = AppState.SelectedEntries(i).Title
            Dim 音量 As String = AppState.SelectedEntries(i).Path
            ' 起動ファイル "/select,"
            ' 対象ファイル名 "エクスプローラ"
            If 起動ファイル = "/select," AndAlso 対象ファイル名 = "エクスプローラ" Then
                要素Noエクスプローラ = i
            End If
            If 対象ファイル名 = "なし" AndAlso 音量 = "なし" AndAlso 起動ファイル = "" And 起動対象 = "" Then
                要素Noなし = i
            End If
        Next
        ' If neither kind of row is found, the index stays -1. The array reads below need at least
        ' one match.
        If 要素Noエクスプローラ >= 0 Then
            フォルダー作成の順 = 要素Noエクスプローラ
        Else
            フォルダー作成の順 = 要素Noなし
        End If
        AppState.SelectedRow = フォルダー作成の順
        AppState.PendingTitle = AppState.SelectedEntries(フォルダー作成の順).IconFilePath
        AppState.PendingMessage = AppState.SelectedEntries(フォルダー作成の順).Category
        AppState.ClickCount = AppState.SelectedEntries(フォルダー作成の順).Width
        AppState.DragStartX = AppState.SelectedEntries(フォルダー作成の順).Height
        AppState.ReadyCount = AppState.SelectedEntries(フォルダー作成の順).PositionX
        AppState.ReadCount = AppState.SelectedEntries(フォルダー作成の順).PositionY
        AppState.OpenCount = AppState.SelectedEntries(フォルダー作成の順).AlphaLevel
        ' OpenCount indexes both ScheduleModeNames and ComboBox4, so it must be within range for
        ' both.
        Dim 起動逆順 As String = AppState.ScheduleModeNames(AppState.OpenCount)
        ComboBox4.SelectedIndex = AppState.OpenCount
        AppState.IsHookInstalled = AppState.SelectedEntries(フォルダー作成の順).IsPinned
        Dim 時 As Integer = AppState.SelectedEntries(フォルダー作成の順).UsageCount
        Dim 分 As Integer = AppState.SelectedEntries(フォルダー作成の順).Rank
        Dim 秒 As Integer = AppState.SelectedEntries(フォルダー作成の順).SortIndex

        ' Builds today's date followed by UsageCount, Rank and SortIndex as hour, minute and
        ' second, then parses it with CDate. For example, values 7, 5 and 9 give today's date with
        ' 7:5:9, which parses as 07:05:09.
        Dim 文字列 As String =
            Now.Year & "/" &
            Now.Month & "/" &
            Now.Day
        文字列 = 文字列 & " " & 時 & ":" & 分 & ":" & 秒
        AppState.LastOpenedTime = CDate(文字列)
        ' If the parsed year is below 2000, it is moved forward by AppState.CachedIndex years
        ' before SetTime uses it.
        If AppState.LastOpenedTime.Year < 2000 Then
            AppState.LastOpenedTime = DateAdd(DateInterval.Year, AppState.CachedIndex, AppState.LastOpenedTime)
        End If
        SetTime(AppState.LastOpenedTime)
        ' Both flags are True only while ThirdTextBox and FourthTextBox are being filled from
        ' code.
        _isSettingEditorText = True
        _isSettingAltText = True
        ThirdTextBox.Text = AppState.PendingTitle
        FourthTextBox.Text = AppState.PendingMessage
        _isSettingEditorText = False
        _isSettingAltText = False
        Dim str As String = AppState.SelectedEntries(フォルダー作成の順).WorkingFolder
        FirstDetailTextBox.Text = str
        PictureBox2.Refresh()
        Dim 場所Path As String = AppState.SelectedEntries(フォルダー作成の順).WorkingFolder
        SecondDetailTextBox.Text = 場所Path
        PictureBox1.Refresh()

        Dim 起動ファイル2 As String = AppState.SelectedEntries(フォルダー作成の順).IconFilePath
        ThirdDetailTextBox.Text = 起動ファイル2
        Dim 起動対象2 As String = AppState.SelectedEntries(フォルダー作成の順).Category
        FourthDetailTextBox.Text = 起動対象2
        ' The text boxes are filled before DisplayItem and the list refresh, so the selected row
        ' shows the values just loaded.
        DisplayItem(フォルダー作成の順)
        ScheduleListView.Refresh()
    End Sub

    ''' <summary>
    ''' Saves the checkbox state in AppState.IsLocked and greys the caption when it is off. The two
    ''' labels and the spin box are enabled only while it is on.
    ''' </summary>
    Private Sub OnPrimaryToggled(ByVal sender As Object, ByVal e As System.EventArgs) Handles SecondCheckBox.CheckedChanged
        '見出行の１列目　項目Noを表示する設定に変更する。
        AppState.IsLocked = SecondCheckBox.Checked
        If AppState.IsLocked = True Then
            SecondCheckBox.ForeColor = DefaultForeColor
        Else
            SecondCheckBox.ForeColor = Color.DarkGray
        End If
        ThirdLabel.Enabled = AppState.IsLocked
        SixthLabel.Enabled = AppState.IsLocked
        FirstNumericUpDown.Enabled = AppState.IsLocked
        NeedsRefresh = True
    End Sub

    Private Sub OnSecondarySpinChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles FirstNumericUpDown.ValueChanged
        '見出行の１列目　項目Noの数字桁数を変更する。
        AppState.IntervalSeconds = Convert.ToInt32(FirstNumericUpDown.Value)
        ' The seconds by which ticked records start earlier while SecondCheckBox (IsLocked) is set
        ' (EvaluateAlarms), saved with the settings; the list is redrawn.
        NeedsRefresh = True
    End Sub

    ''' <summary>
    ''' Fills six count labels, each as "enabled/total", and then shrinks fonts until the labels
    ''' fit. Because it runs on every panel paint, the counts always reflect the state of the disk
    ''' at the last repaint.
    ''' </summary>
    Private Sub UpdateCounts()
        Dim 実在する項目の数 As Integer

        実在する項目の数 = 0
        Dim 開始番号 As Integer = AppState.MenuItems.Length - 1
        ' Index 0 of MenuItems is skipped. The total shown is Length - 1; for a 6-element array
        ' with 3 enabled items, the label reads "3/5".
        For i = 1 To AppState.MenuItems.Length - 1
            Dim 項目なし As Boolean = AppState.MenuItems(i).IsEnabled
            If 項目なし Then
                実在する項目の数 = 実在する項目の数 + 1
            End If
        Next
        HeaderLabel.Text = 実在する項目の数 & "/" & 開始番号
        実在する項目の数 = 0

        ' 手動追加項目の数を表示する。
        Dim 動作中のファイル As Integer = 0
        Dim 実在する項目のファイルの数 As Integer = 0
        Dim 動作中のフォルダー As Integer = 0
        Dim 実在する項目のフォルダーの数 As Integer = 0

        ' An AlternateMenuItems Title counts as a file if one exists at that path, otherwise as a
        ' folder if a directory exists there. Paths that are neither are left out of both totals.
        For 参照Metas要素No = 1 To AppState.AlternateMenuItems.Length - 1
            Dim 項目なし As Boolean = AppState.AlternateMenuItems(参照Metas要素No).IsEnabled
            ' パス　検索順序　ファイル優先、次にディレクトリ
            Dim パス As String = AppState.AlternateMenuItems(参照Metas要素No).Title
            If File.Exists(パス) Then
                実在する項目のファイルの数 = 実在する項目のファイルの数 + 1
                If 項目なし Then
                    動作中のファイル = 動作中のファイル + 1
                End If
            ElseIf System.IO.Directory.Exists(パス) Then
                実在する項目のフォルダーの数 = 実在する項目のフォルダーの数 + 1
                If 項目なし Then
                    動作中のフォルダー = 動作中のフォルダー + 1
                End If
            End If
        Next
        NineteenthLabel.Text = 動作中のファイル & "/" & 実在する項目のファイルの数
        EighteenthLabel.Text = 動作中のフォルダー & "/" & 実在する項目のフォルダーの数

        ' 自動追加項目の数を表示する。
        実在する項目のファイルの数 = 0
        動作中のファイル = 0
        動作中のフォルダー = 0
        実在する項目のフォルダーの数 = 0
        ' ScheduleRules are counted from index 2. Rules are split by their IsFile flag, not by
        ' checking the disk.
        For ddm要素No = 2 To AppState.ScheduleRules.Length - 1
            ' 追加判定する項目は、要素No2から要素数とおり
            Dim 項目なし As Boolean = AppState.ScheduleRules(ddm要素No).IsEnabled
            If AppState.ScheduleRules(ddm要素No).IsFile Then
                実在する項目のファイルの数 = 実在する項目のファイルの数 + 1
                If 項目なし Then
                    動作中のファイル = 動作中のファイル + 1
                End If
            Else
                動作中のフォルダー = 動作中のフォルダー + 1
                If 項目なし Then
                    実在する項目のフォルダーの数 = 実在する項目のフォルダーの数 + 1
                End If
            End If
        Next
        SeventeenthLabel.Text = 動作中のファイル & "/" & 実在する項目のファイルの数
        FifteenthLabel.Text = 実在する項目のフォルダーの数 & "/" & 動作中のフォルダー

        実在する項目の数 = 0
        動作中のファイル = 0

        ' 起動ファイル及び場所を表示する項目は、要素No1以上で要素数未満
        For dlu要素No = 1 To AppState.SelectedEntries.Length - 1
            ' An entry is counted only when its WorkingFolder is empty or names an existing file.
            ' A non-empty path that is not a file fails the first test.
            Dim 動作中 As Boolean = AppState.SelectedEntries(dlu要素No).IsDefault

            Dim ファイル名があるとき As Boolean = True
            Dim URLがあるとき As Boolean = True

            Dim ファイル名 As String = AppState.SelectedEntries(dlu要素No).WorkingFolder
            If ファイル名 <> "" Then
                ' 名称が空白でないとき、ファイルが実在しなければfalse。
                If File.Exists(ファイル名) = False Then
                    ファイル名があるとき = False
                End If

            End If

            Dim 場所名 As String = AppState.SelectedEntries(dlu要素No).WorkingFolder

            If 場所名 <> "" Then
                ' ファイルもフォルダーも存在しないときfalse。
                If File.Exists(場所名) = False AndAlso
                    System.IO.Directory.Exists(場所名) = False Then
                    URLがあるとき = False
                End If
            End If

            ' Or evaluates both flags, but either flag being False is enough to skip the entry.
            If ファイル名があるとき = False Or URLがあるとき = False Then
                Continue For
            End If
            実在する項目の数 = 実在する項目の数 + 1
            If 動作中 Then
                動作中のファイル = 動作中のファイル + 1
            End If
        Next
        SixteenthLabel.Text = 動作中のファイル & "/" & 実在する項目の数

        Dim 最長の新内容値幅 As Integer

        ' Each pass makes the six caption labels one point smaller, all sharing one new Font,
        ' until FourteenthLabel's right edge no longer passes HeaderLabel.Left. The exit test only
        ' ends the loop if a smaller font makes FourteenthLabel narrower.
        Do
            Dim 単項目横幅 As Integer

            ' 最長の幅の新項目名の幅
            単項目横幅 = FourteenthLabel.Width
            If 最長の新内容値幅 < 単項目横幅 Then
                最長の新内容値幅 = 単項目横幅
            End If

            ' 最長の幅の新項目名の幅
            単項目横幅 = ThirteenthLabel.Width
            If 最長の新内容値幅 < 単項目横幅 Then
                最長の新内容値幅 = 単項目横幅
            End If

            ' 最長の幅の新項目名の幅
            単項目横幅 = TwelfthLabel.Width
            If 最長の新内容値幅 < 単項目横幅 Then
                最長の新内容値幅 = 単項目横幅
            End If


            '最長の幅の新項目名の幅
            単項目横幅 = TenthLabel.Width
            If 最長の新内容値幅 < 単項目横幅 Then
                最長の新内容値幅 = 単項目横幅
            End If

            ' 最長の幅の新項目名の幅
            単項目横幅 = EleventhLabel.Width
            If 最長の新内容値幅 < 単項目横幅 Then
                最長の新内容値幅 = 単項目横幅
            End If

            ' 最長の幅の新項目名の幅
            単項目横幅 = NinthLabel.Width
            If 最長の新内容値幅 < 単項目横幅 Then
                最長の新内容値幅 = 単項目横幅
            End If
            ' 項目名のラベルが個数の表示に重なるときは、文字を小さくする。
            If (FourteenthLabel.Left + FourteenthLabel.Width) <= HeaderLabel.Left Then
                Exit Do
            End If
            ' The new size is taken from FourteenthLabel's current font, so every pass lowers all
            ' six labels by exactly one point.
            Dim fnt1 As New Font(FourteenthLabel.Font.Name, FourteenthLabel.Font.Size - 1)
            FourteenthLabel.Font = fnt1
            ThirteenthLabel.Font = fnt1
            TwelfthLabel.Font = fnt1

            TenthLabel.Font = fnt1
            EleventhLabel.Font = fnt1
            NinthLabel.Font = fnt1
        Loop

        ' Measures the widest expected count text, " 999/999", in HeaderLabel's current font on a
        ' small scratch bitmap. While it is wider than HeaderLabel, all six count labels drop one
        ' point together.
        Do
            ' 個数の表示がラベルに収まらないときは、文字を小さくする。
            Dim fnt As System.Drawing.Font = HeaderLabel.Font
            Dim bmMeasure As New Bitmap(10, 10)
            Dim grMeasure As Graphics = Graphics.FromImage(bmMeasure)
            Dim 文字列の大きさ As SizeF = grMeasure.MeasureString(" 999/999", fnt)
            grMeasure.Dispose()
            bmMeasure.Dispose()
            If 文字列の大きさ.Width <= HeaderLabel.Width Then
                Exit Do
            End If
            Dim fnt2 As New Font(HeaderLabel.Font.Name, HeaderLabel.Font.Size - 1)
            HeaderLabel.Font = fnt2
            NineteenthLabel.Font = fnt2
            EighteenthLabel.Font = fnt2
            SeventeenthLabel.Font = fnt2
            FifteenthLabel.Font = fnt2
            SixteenthLabel.Font = fnt2
        Loop

    End Sub

    ''' <summary>
    ''' Recounting inside Paint means any invalidation of CountsPanel refreshes the numbers. It also
    ''' means the counting runs again on every repaint.
    ''' </summary>
    Private Sub OnPaintCounts(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles CountsPanel.Paint
        ' パネルの項目数の表示
        UpdateCounts()
    End Sub

    ''' <summary>
    ''' These Click handlers forward with no check. FirstRadioButton has no Click handler here and
    ''' reaches SelectModeFour only through CheckedChanged.
    ''' </summary>
    Private Sub ForwardToModeA(ByVal sender As Object, ByVal e As System.EventArgs) Handles ThirdRadioButton.Click
        ' ファイルスケジュールに変更する。
        SelectModeZero(sender, e)
    End Sub

    Private Sub ForwardToModeB(ByVal sender As Object, ByVal e As System.EventArgs) Handles FifthRadioButton.Click
        ' ファイルスケジュールを上書き変更する。
        SelectModeOne(sender, e)
    End Sub

    Private Sub ForwardToModeC(ByVal sender As Object, ByVal e As System.EventArgs) Handles SixthRadioButton.Click
        ' フォルダースケジュールに変更する。
        SelectModeTwo(sender, e)
    End Sub

    Private Sub ForwardToModeD(ByVal sender As Object, ByVal e As System.EventArgs) Handles FourthRadioButton.Click
        ' フォルダースケジュールを上書き変更する。
        SelectModeThree(sender, e)
    End Sub

    ''' <summary>
    ''' The mode routine runs from CheckedChanged only when AppState.SampleCount does not already
    ''' hold this button's number (0 to 4 for the five buttons). This check applies to changes such
    ''' as arrow keys, which set Checked without a Click.
    ''' </summary>
    Private Sub OnModeAChecked(ByVal sender As Object, ByVal e As System.EventArgs) Handles ThirdRadioButton.CheckedChanged
        ' キーボードからファイルスケジュールに変更する。
        If ThirdRadioButton.Checked AndAlso AppState.SampleCount <> 0 Then
            SelectModeZero(sender, e)
        End If
    End Sub

    Private Sub OnModeBChecked(ByVal sender As Object, ByVal e As System.EventArgs) Handles FifthRadioButton.CheckedChanged
        ' キーボードからファイルスケジュールを上書き変更する。
        If FifthRadioButton.Checked AndAlso AppState.SampleCount <> 1 Then
            SelectModeOne(sender, e)
        End If
    End Sub

    Private Sub OnModeCChecked(ByVal sender As Object, ByVal e As System.EventArgs) Handles SixthRadioButton.CheckedChanged
        ' キーボードからフォルダースケジュールに変更する。
        If SixthRadioButton.Checked AndAlso AppState.SampleCount <> 2 Then
            SelectModeTwo(sender, e)
        End If
    End Sub

    Private Sub OnModeDChecked(ByVal sender As Object, ByVal e As System.EventArgs) Handles FourthRadioButton.CheckedChanged
        ' キーボードからフォルダースケジュールを上書き変更する。
        If FourthRadioButton.Checked AndAlso AppState.SampleCount <> 3 Then
            SelectModeThree(sender, e)
        End If
    End Sub

    Private Sub OnModeEChecked(ByVal sender As Object, ByVal e As System.EventArgs) Handles FirstRadioButton.CheckedChanged
        ' キーボードから短切一覧に変更する。
        If FirstRadioButton.Checked AndAlso AppState.SampleCount <> 4 Then
            SelectModeFour(sender, e)
        End If
    End Sub

    Private Sub OnTertiarySpinChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SecondNumericUpDown.ValueChanged
        ' Convert.ToInt32 rounds the Decimal spin value to the nearest whole number, with halves
        ' going to the even number.
        AppState.WarningSeconds = Convert.ToInt32(SecondNumericUpDown.Value)
    End Sub

    ''' <summary>
    ''' Changes Label52's heading to match the chosen time column and redraws the list. The
    ''' registered-items area is rebuilt with argument 0 only when the box is unchecked and IsActive
    ''' is True.
    ''' </summary>
    Private Sub OnDisplayModeToggled(ByVal sender As Object, ByVal e As System.EventArgs) Handles FirstCheckBox.CheckedChanged
        '未実行予定時刻　直近開始時刻のどちらかを表示する設定にする。
        AppState.IsWarningShown = FirstCheckBox.Checked
        FirstCheckBox.ForeColor = Color.Black
        If AppState.IsWarningShown Then
            Label52.Text = "未実行予定時刻"
        Else
            Label52.Text = "直近開始時刻"
        End If
        ScheduleListView.Refresh()
        If AppState.IsWarningShown = False AndAlso IsActive Then
            ' とりあえず、登録済み項目欄を再表示する。
            RefreshRegisteredItems(0)
        End If
    End Sub

    Private Sub OnUpdateToggled(ByVal sender As Object, ByVal e As System.EventArgs) Handles VerboseCheckBox.CheckedChanged
        AppState.ConfirmOnExit = VerboseCheckBox.Checked
        ' Records are reclassified before the list is redrawn, so the redraw uses the new
        ' ConfirmOnExit value.
        AppState.TimerInstance.ClassifyRecords()
        NeedsRefresh = True
        ScheduleListView.Refresh()
    End Sub


    Private Sub OnMouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TrayIcon.MouseClick
        ' クリックはシングルクリック
    End Sub

    ''' <summary>
    ''' _skipContextMenu works once: a set flag shows TrayMenu at the cursor and clears itself, so
    ''' the next double-click restores the window.
    ''' </summary>
    Private Sub ShowContextMenu(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TrayIcon.MouseDoubleClick
        ' トレイアイコン　ダブルクリック　メニューが開いてないならメニューを開く。
        If _skipContextMenu Then
            _skipContextMenu = False
            TrayMenu.Show(System.Windows.Forms.Cursor.Position)
        Else
            RestoreWindow()
        End If
    End Sub

    ''' <summary>
    ''' Has no Handles clause, so it draws only where it is attached elsewhere. Each rectangle sits
    ''' one pixel outside its control: with Left 10 and Width 100, the control covers x 10–109 and
    ''' the frame is drawn at x 9 and x 110.
    ''' </summary>
    Private Sub OnPaintFrames(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs)
        ' 各欄の周りに枠線を描く。
        Dim ペン As New Pen(Color.LightGray)
        Dim 左 As Integer = FramedPanel1.Left
        Dim 幅 As Integer
        Dim 上 As Integer = FramedPanel1.Top
        幅 = FramedPanel1.Width
        Dim 高さ As Integer = FramedPanel1.Height
        e.Graphics.DrawRectangle(ペン, 左 - 1, 上 - 1, 幅 + 1, 高さ + 1)
        左 = FramedPanel2.Left
        上 = FramedPanel2.Top
        幅 = FramedPanel2.Width
        高さ = FramedPanel2.Height
        e.Graphics.DrawRectangle(ペン, 左 - 1, 上 - 1, 幅 + 1, 高さ + 1)
        左 = FramedPanel3.Left
        上 = FramedPanel3.Top
        幅 = FramedPanel3.Width
        高さ = FramedPanel3.Height
        e.Graphics.DrawRectangle(ペン, 左 - 1, 上 - 1, 幅 + 1, 高さ + 1)
        左 = ScheduleListView.Left
        上 = ScheduleListView.Top
        幅 = ScheduleListView.Width
        高さ = ScheduleListView.Height
        e.Graphics.DrawRectangle(ペン, 左 - 1, 上 - 1, 幅 + 1, 高さ + 1)
        ペン.Dispose()
    End Sub

    ''' <summary>
    ''' If _forceRedraw is set, it reports stable without comparing anything. A window that is not
    ''' in the Normal state always reports a change, and the cached values are not updated.
    ''' </summary>
    Private Function IsPlacementStable() As Boolean
        ' 画面の大きさ、フォームの位置と大きさが前回から変わっていないときTrue。
        If _forceRedraw Then
            Return True
        End If
        If WindowState <> System.Windows.Forms.FormWindowState.Normal Then
            Return False
        End If
        Dim 現在の画面 As System.Windows.Forms.Screen = My.Computer.Screen
        Dim ジオメトリー編集 As Boolean = False
        ' Every comparison runs and updates its cache, rather than stopping at the first
        ' difference. That way a single call records the full new geometry, and the next call
        ' returns True if nothing moves.
        If _lastWorkAreaWidth <> 現在の画面.WorkingArea.Width Then
            _lastWorkAreaWidth = 現在の画面.WorkingArea.Width
            ジオメトリー編集 = True
        End If
        If _lastWorkAreaHeight <> 現在の画面.WorkingArea.Height Then
            _lastWorkAreaHeight = 現在の画面.WorkingArea.Height
            ジオメトリー編集 = True
        End If
        If _lastBoundsWidth <> 現在の画面.Bounds.Width Then
            _lastBoundsWidth = 現在の画面.Bounds.Width
            ジオメトリー編集 = True
        End If
        If _lastBoundsHeight <> 現在の画面.Bounds.Height Then
            _lastBoundsHeight = 現在の画面.Bounds.Height
            ジオメトリー編集 = True
        End If
        If _lastLeft <> Left Then
            _lastLeft = Left
            ジオメトリー編集 = True
        End If
        If _lastTop <> Top Then
            _lastTop = Top
            ジオメトリー編集 = True
        End If
        If _lastWidth2 <> Width Then
            _lastWidth2 = Width
            ジオメトリー編集 = True
        End If
        If _lastHeight2 <> Height Then
            _lastHeight2 = Height
            ジオメトリー編集 = True
        End If
        If ジオメトリー編集 Then
            Return False
        End If
        Return True
    End Function

    Public Sub CenterOnScreen()
        ' フォームを画面の中央に移動する。
        If WindowState = FormWindowState.Minimized Then
            Exit Sub
        End If
        ' The "/" operator gives a Double, which is rounded to Integer with halves going to the
        ' even number. A work area 1920 wide with a 801-wide form gives 1119 / 2 = 559.5, which
        ' becomes 560, and then WorkAreaLeft is added.
        Dim 左端 As Integer = (AppState.WorkAreaWidth - Width) / 2 + AppState.WorkAreaLeft
        Dim 上端 As Integer = (AppState.WorkAreaHeight - Height) / 2 + AppState.WorkAreaTop
        Location = New System.Drawing.Point(左端, 上端)
        ' The centred position and size are stored in the _saved fields right after the move.
        _savedHeight = Height
        _savedWidth = Width
        _savedLeft = Left
        _savedTop = Top
        ' _isCentering is True only while Opacity is being set to 1.
        _isCentering = True
        Opacity = 1
        _isCentering = False
    End Sub

    ''' <summary>
    ''' Stores the checkbox in AppState.IsSilent. When AutoSaveEnabled is False, it shows the
    ''' default MainForm instance: in the taskbar in Normal state when checked, hidden from the
    ''' taskbar when unchecked. It waits 500 ms on the UI thread, shows that form again and repaints
    ''' it.
    ''' </summary>
    Private Sub OnOpenSettings(ByVal sender As Object, ByVal e As System.EventArgs) Handles FifthCheckBox.CheckedChanged
        ' スケジュール動作表示画面を常に表示する
        ' チェックがオンはTrue、オフはFalse。
        AppState.IsSilent = FifthCheckBox.Checked
        If AppState.AutoSaveEnabled = False Then
            With My.Forms.MainForm
                .Show()
                If AppState.IsSilent Then
                    .ShowInTaskbar = True
                    .WindowState = FormWindowState.Normal
                Else
                    .ShowInTaskbar = False
                End If
                System.Threading.Thread.Sleep(500)
                .Show()
                .PictureBoxD.Refresh()
                .LabelTitle.Refresh()
                .LabelTitleSmall.Refresh()

                .Refresh()

            End With

        End If
        ' Turning the option off opens DisplaySwitchForm as a modal dialog near the checkbox. It
        ' sits 8 pixels left of this form, at the form's Top plus the tab control's and checkbox's
        ' offsets.
        If AppState.IsSilent = False Then
            Dim ダイアログ初期値 As New DisplaySwitchForm
            Dim x As Integer = Left - 8
            Dim y As Integer = Top + MainTabControl.Top + FifthCheckBox.Top
            ダイアログ初期値.Location = New System.Drawing.Point(x, y)
            ダイアログ初期値.ShowDialog()
            ' ShowDialog is modal, so the corners chosen are saved only after the dialog closes.
            AppState.StartupSettingsInstance.SaveSettings()
        End If
    End Sub

    Private Sub OnFlagWToggled(ByVal sender As Object, ByVal e As System.EventArgs) Handles FourthCheckBox2.CheckedChanged
        AppState.UseSystemTray = FourthCheckBox2.Checked
    End Sub

    Private Sub OnClearClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ExecuteLink.Click
        ' Opens the execute dialog with all four fields empty.
        ShowExecuteDialog("", "", "", "")
    End Sub

    ''' <summary>
    ''' Puts the executable's file version and file name in the status labels. The date shown is
    ''' AppState.ScheduledDate, because it replaces the creation time read just before it.
    ''' </summary>
    Private Sub LoadVersionInfo()
        ' 版数と更新日時の表示
        ' Diagnostics.FileVersionInfoクラス
        Dim fvi As System.Diagnostics.FileVersionInfo =
            System.Diagnostics.FileVersionInfo.GetVersionInfo(
                System.Windows.Forms.Application.ExecutablePath)
        ' ファイルバージョンの取得
        Dim 版数 As String = fvi.FileVersion
        FifteenthStatusLabel.Text = 版数
        Dim 実行ファイル名 As String = Path.GetFileName(System.Windows.Forms.Application.ExecutablePath)
        SeventhStatusLabel.Text = 実行ファイル名
        Dim 更新日時 As Date
        更新日時 = File.GetCreationTime(System.Windows.Forms.Application.ExecutablePath)
        更新日時 = AppState.ScheduledDate

        With 更新日時
            ' Dates from 2016 to 2030 are shown as they are. Other years are shifted by
            ' AppState.CachedIndex years before formatting, with two spaces between the date and
            ' the time.
            Select Case .Year
                Case 2016 To 2030
                Case Else
                    更新日時 = DateAdd(
                        DateInterval.Year,
                            AppState.CachedIndex, 更新日時)
            End Select
        End With
        EleventhStatusLabel.Text = Format(更新日時, "yyyy/MM/dd  HH:mm:ss")
    End Sub

End Class

' Builds a tray-style action menu from a fixed set of captions and sends the chosen caption to
' main-form operations. PopulateMenu must run first: it fills both the main form's combo box and
' the MenuEntries array, and ExecuteMenuItem later matches the selected caption text against that
' array to recover the action code. Most actions switch tabs and flash a target control red with a
' beep. They then either write an option keyword to a data file and launch the option creator, or
' preload the text boxes and hide the window. All state is read and written through AppState and
' the shared main form instance.
Option Explicit On
Option Strict On
Public Class TrayMenu
    ''' <summary>
    ''' Only the SilenceNotices action sets this to True; ExecuteMenuItem and the flash routine both
    ''' reset it to False.
    ''' </summary>
    Dim mテスト中 As Boolean = False
    ''' <summary>
    ''' Starts with two empty slots; PopulateMenu resizes it to one slot per listed caption, 26 in
    ''' all (indexes 0 to 25).
    ''' </summary>
    Public MenuEntries() As MenuEntry = New MenuEntry(1) {}
    Public Structure MenuEntry
        Dim Text As String
        Dim ActionCode As Integer
    End Structure
    ''' <summary>
    ''' Each value is both the loop counter in PopulateMenu and the stored action code, so the combo
    ''' box lists captions in numeric order; Reserved26 gets no caption and is never listed.
    ''' </summary>
    Public Enum MenuAction As Integer
        Prompt = 0
        Spacer1 = 1
        RegisterExe = 2
        RegisterFile = 3
        RegisterScreensaver = 4
        Spacer5 = 5
        PlayMusicSection = 6
        PlayVideoSection = 7
        SetTimerLength = 8
        ShortTimerSetup = 9
        ImageViewerCommand = 10
        EditScript = 11
        Spacer12 = 12
        ExeTrayWithArgs = 13
        ClockTray = 14
        MusicIntroTray = 15
        MusicFullTray = 16
        VideoIntroTray = 17
        Spacer18 = 18
        ChangeRecordTime = 19
        SortByExe = 20
        ClearRecords = 21
        Spacer22 = 22
        SilenceNotices = 23
        ResetWindowSize = 24
        HibernateNow = 25
        Reserved26 = 26
    End Enum
    ''' <summary>
    ''' Rebuilds the caption list from scratch; clearing the combo box and restarting iNo at -1 keep
    ''' repeated calls from duplicating entries.
    ''' </summary>
    Public Sub PopulateMenu()
        Dim iNo As Integer = -1
        AppState.MainFormInstance.FourthComboBox.Items.Clear()
        ' Walks every enum value; a value whose case sets no text leaves s empty and is skipped.
        For i = 0 To 26
            Dim s As String = ""
            Select Case i
                Case MenuAction.Prompt : s = "何かしたいですか"
                Case MenuAction.PlayMusicSection : s = "音楽の区間演奏(開始・終了位置/繰り返し)を設定したい"
                Case MenuAction.PlayVideoSection : s = "動画の設定（位置/長さ）をしたい"
                Case MenuAction.SetTimerLength : s = "タイマーの長さを設定したい"
                Case MenuAction.ShortTimerSetup : s = "短時タイマーの設定(時間/画像/アラーム音)をしたい"
                Case MenuAction.ImageViewerCommand : s = "画像の表示設定(Viewerのコマンド)をしたい"
                Case MenuAction.RegisterExe : s = "EXEトレイを開いてドラッグドロップでEXEを登録したい"
                Case MenuAction.RegisterFile : s = "Fileトレイを開いてドラッグドロップでファイルを登録したい"
                Case MenuAction.ExeTrayWithArgs : s = "コマンド付EXEトレイでドラッグドロップしたファイルで実行したい"
                Case MenuAction.EditScript : s = "スクリプト/バッチ(js/vbs/bat)を編集したい"
                Case MenuAction.ChangeRecordTime : s = "時刻項目レコードの起動時間を変更したい"
                Case MenuAction.ClockTray : s = "トレイにファイルドラッグドロップで時計を表示したい"
                Case MenuAction.MusicIntroTray : s = "トレイにファイルドラッグドロップで音楽イントロを15秒演奏したい"
                Case MenuAction.MusicFullTray : s = "トレイにファイルドラッグドロップで音楽を1曲最後まで演奏したい"
                Case MenuAction.VideoIntroTray : s = "トレイにファイルドラッグドロップで動画イントロを15秒表示したい"
                Case MenuAction.RegisterScreensaver : s = "スクリーンセーバーを登録したい"
                Case MenuAction.SortByExe : s = "時刻項目レコードをEXE順に並べ替えたい"
                Case MenuAction.ResetWindowSize : s = "すぐ画面の大きさを標準サイズに戻したい"
                Case MenuAction.SilenceNotices : s = "何かする度に鳴る確認音と直前通知とツールチップを消したい"
                Case MenuAction.ClearRecords : s = "時刻項目で消せるものを全て削除して小規模状態にしたい"
                Case MenuAction.HibernateNow : s = "スタートメニューを開かずに即休止したい"
                ' Spacer rows become single-space captions, so they show as blank lines yet still
                ' take a slot; ExecuteMenuItem ignores that text.
                Case MenuAction.Spacer1, MenuAction.Spacer5, MenuAction.Spacer12, MenuAction.Spacer18, MenuAction.Spacer22
                    s = " "
            End Select
            If s <> "" Then
                iNo += 1
                ' Grows the array by one while keeping earlier entries; since every value from 0
                ' to 25 gets text, each slot index equals its action code.
                ReDim Preserve MenuEntries(iNo)
                MenuEntries(iNo).Text = s
                MenuEntries(iNo).ActionCode = i
                AppState.MainFormInstance.FourthComboBox.Items.Add(s)
            End If
        Next i
        ' Selects the prompt caption held in slot 0.
        AppState.MainFormInstance.FourthComboBox.SelectedIndex = 0
    End Sub


    ''' <summary>
    ''' Matches on caption text, not on an index, so the text must equal one stored by PopulateMenu
    ''' exactly; unknown text and the prompt do nothing.
    ''' </summary>
    Public Sub ExecuteMenuItem(f選択項目 As String)
        Dim i As Integer
        Dim f選択ID As Integer
        ' Blank, single-space (spacer) and full-width-space selections exit before any lookup.
        If f選択項目 = "" Or f選択項目 = " " Or f選択項目 = "　" Then Exit Sub
        mテスト中 = False
        f選択ID = -1
        ' Scans the 26 slots that PopulateMenu creates, so PopulateMenu must have run first;
        ' assigning 10000 to i ends the loop at the first match.
        For i = 0 To 25
            Dim s As String

            s = MenuEntries(i).Text
            If s = f選択項目 Then
                f選択ID = MenuEntries(i).ActionCode
                i = 10000
            End If
        Next i
        If f選択ID = -1 Then Exit Sub
        If f選択ID = 0 Then Exit Sub

        ' Runs for every matched action except the prompt, before the action-specific work.
        AppState.MainFormInstance.btf(0)
        With AppState.MainFormInstance
            Select Case f選択ID
                Case MenuAction.SetTimerLength
                    .MainTabControl.SelectedTab = .TabPage2
                    F_背景を黄色に点滅(AppState.MainFormInstance.FirstButton2)
                    ' Each option action writes its keyword to the option file before
                    ' LaunchOptionCreator is called.
                    F_Option操作Pathを設定取得("簡易タイマー")
                    .LaunchOptionCreator()
                Case MenuAction.PlayMusicSection
                    .MainTabControl.SelectedTab = .TabPage2
                    F_背景を黄色に点滅(AppState.MainFormInstance.FirstButton2)
                    F_Option操作Pathを設定取得("短時音楽")
                    .LaunchOptionCreator()
                Case MenuAction.ShortTimerSetup
                    .MainTabControl.SelectedTab = .TabPage2
                    F_背景を黄色に点滅(AppState.MainFormInstance.FirstButton2)
                    F_Option操作Pathを設定取得("短時タイマー")
                    .LaunchOptionCreator()
                Case MenuAction.PlayVideoSection
                    .MainTabControl.SelectedTab = .TabPage2
                    F_背景を黄色に点滅(AppState.MainFormInstance.FirstButton2)
                    F_Option操作Pathを設定取得("短時動画")
                    .LaunchOptionCreator()
                Case MenuAction.ImageViewerCommand
                    .MainTabControl.SelectedTab = .TabPage2
                    F_背景を黄色に点滅(AppState.MainFormInstance.SeventhButton)
                    .OpenHelpOrLaunchViewer()
                Case MenuAction.RegisterExe : .OpenExeDropDialog()
                Case MenuAction.RegisterFile : .OpenFileDropDialog()
                Case MenuAction.ExeTrayWithArgs
                    .MainTabControl.SelectedTab = .TabPage2
                    F_背景を黄色に点滅(AppState.MainFormInstance.ThirdButton2)
                    ' Hides the main window and waits before the circle animation starts.
                    F_すぐ画面設定()
                    .AnimateWindowCircle()
                Case MenuAction.EditScript
                    .MainTabControl.SelectedTab = .TabPage2
                    F_背景を黄色に点滅(AppState.MainFormInstance.SecondButton2)
                    .ShowRegistrationDialog()
                Case MenuAction.ChangeRecordTime
                    ' Copies the selected schedule entry's fields into AppState and the four text
                    ' boxes, then rebuilds its start-time and frequency controls before opening
                    ' the editor.
                    .MainTabControl.SelectedTab = .TabPage1

                    Dim mダミー日時 As String = ""
                    Dim m次呼び出しで点滅 As Boolean = True
                    ' Reads the entry at SelectedRow; ReadyCount and ReadCount then index
                    ' ScheduleRules, so both must be valid rule indexes.
                    With AppState.SelectedEntries(AppState.SelectedRow)
                        AppState.ClickCount = .Width
                        AppState.DragStartX = .Height
                        AppState.ReadyCount = .PositionX
                        AppState.ReadCount = .PositionY
                        AppState.ArgumentsText = .IconFilePath
                        AppState.IconPath = .Category
                        With AppState.MainFormInstance
                            .ThirdTextBox.Text = AppState.ArgumentsText
                            .FourthTextBox.Text = AppState.IconPath
                            .SecondTextBox.Text = AppState.ScheduleRules(AppState.ReadyCount).Name
                            .FirstTextBox.Text = AppState.ScheduleRules(AppState.ReadCount).Name
                        End With
                        ' Uses the entry's icon path as the scroll target and asks for a flash on
                        ' the next call; when that path is empty it falls back to the category,
                        ' without the flash.
                        mダミー日時 = .IconFilePath
                        If mダミー日時 = "" Then
                            mダミー日時 = .Category
                            m次呼び出しで点滅 = False
                        End If
                    End With

                    With AppState.MainFormInstance
                        .AnimateToPosition()
                        .AnimateScrollOffset()
                        .ScrollToOption(mダミー日時, m次呼び出しで点滅)
                        .PendingRefresh = True
                        .Armed = True
                        Dim m選択行 As Integer = AppState.SelectedRow
                        AppState.OpenCount = AppState.SelectedEntries(m選択行).AlphaLevel
                        Dim m時 As Integer = AppState.SelectedEntries(m選択行).UsageCount
                        Dim m分 As Integer = AppState.SelectedEntries(m選択行).Rank
                        Dim m秒 As Integer = AppState.SelectedEntries(m選択行).SortIndex

                        ' Builds today's date as year/month/day text and appends the entry's
                        ' UsageCount, Rank and SortIndex as hour, minute and second; for example
                        ' 7, 5 and 0 give today's date followed by " 7:5:0". CDate throws if those
                        ' numbers form no valid time.
                        Dim m開始日付時刻 As String = Now.Year & "/" & Now.Month & "/" & Now.Day
                        AppState.LastOpenedTime = CDate(m開始日付時刻 & " " & m時 & ":" & m分 & ":" & m秒)
                        ' A parsed year before 2000 is moved forward by CachedIndex years.
                        If AppState.LastOpenedTime.Year < 2000 Then
                            AppState.LastOpenedTime = DateAdd(DateInterval.Year, AppState.CachedIndex, AppState.LastOpenedTime)
                        End If
                        .SetTime(AppState.LastOpenedTime)

                        ' Mode 12 also restores the position and run-duration combo boxes from the
                        ' entry. Modes 0, 1, 11 and 13 all show as the daily item, and any other
                        ' mode selects its own index in ComboBox4.
                        If AppState.OpenCount = 12 Then
                            .ExtraFirst = AppState.SelectedEntries(m選択行).Position
                            .ComboBox3.SelectedIndex = .ExtraFirst
                            .Day = AppState.SelectedEntries(m選択行).RunDuration
                            .ComboBox2.SelectedIndex = .Day
                            Dim mVキャプション As String = AppState.ScheduleModeNames(AppState.OpenCount)
                            .ComboBox4.SelectedIndex = AppState.OpenCount
                        Else
                            Select Case AppState.OpenCount
                                Case 0, 1, 11, 13
                                    .ComboBox4.SelectedItem = "毎日"
                                Case Else
                                    Dim m頻度Vキャプション As String = AppState.ScheduleModeNames(AppState.OpenCount)
                                    .ComboBox4.SelectedIndex = AppState.OpenCount
                            End Select
                        End If
                        .RefreshSchedule2()
                        F_背景を黄色に点滅(.exz)
                        .OpenEditor()
                    End With
                Case MenuAction.RegisterScreensaver
                    .AddScreenSaver()
                Case MenuAction.ClockTray
                    F_開始サムネイル画像Open()
                    F_すぐ画面設定()
                    ' Looks up the viewer program's slot in MenuItems; 0 is used when it is not
                    ' found.
                    AppState.ClickCount = F_編集中時刻項目のインデックス取得(AppState.SemiTransparentViewerExeName)
                    .ThirdTextBox.Text = ""
                    .FourthTextBox.Text = "/専V/15秒時計"
                    .SecondTextBox.Text = ""
                    .FirstTextBox.Text = ""
                    .AnimateWindowCircle()

                Case MenuAction.MusicIntroTray
                    ' Opens the user's Music folder so a file can be dragged from it onto the
                    ' tray.
                    Dim dDir As String = System.Environment.GetFolderPath(Environment.SpecialFolder.MyMusic)
                    HostOpen.Start(dDir)
                    AppState.ClickCount = F_編集中時刻項目のインデックス取得(AppState.ShortMusicExeName)
                    With AppState.MainFormInstance
                        .ThirdTextBox.Text = ""
                        .FourthTextBox.Text = "/専用短時音楽/演奏秒15"
                        .SecondTextBox.Text = ""
                        .FirstTextBox.Text = ""
                    End With
                    .AnimateWindowCircle()
                    F_すぐ画面設定()
                Case MenuAction.MusicFullTray
                    Dim dDir As String = System.Environment.GetFolderPath(Environment.SpecialFolder.MyMusic)
                    HostOpen.Start(dDir)
                    AppState.ClickCount = F_編集中時刻項目のインデックス取得(AppState.ShortMusicExeName)
                    With AppState.MainFormInstance
                        .ThirdTextBox.Text = ""
                        .FourthTextBox.Text = "/専用短時音楽/終了まで"
                        .SecondTextBox.Text = ""
                        .FirstTextBox.Text = ""
                    End With
                    .AnimateWindowCircle()
                    F_すぐ画面設定()
                Case MenuAction.VideoIntroTray
                    ' Derives the Videos folder as a sibling of Music: the Music path is
                    ' lower-cased, its parent taken and "\Videos" appended. If that folder is
                    ' missing, the Desktop's parent is tried; if both are missing, no folder opens
                    ' but the text boxes are still filled.
                    Dim ダウンロードDir As String = System.Environment.GetFolderPath(Environment.SpecialFolder.MyMusic).ToLower
                    Dim dDir As String = System.IO.Path.GetDirectoryName(ダウンロードDir) & "\Videos"
                    If System.IO.Directory.Exists(dDir) Then
                        HostOpen.Start(dDir)
                    Else
                        ダウンロードDir = System.Environment.GetFolderPath(Environment.SpecialFolder.Desktop).ToLower
                        dDir = System.IO.Path.GetDirectoryName(ダウンロードDir) & "\Videos"
                        If System.IO.Directory.Exists(dDir) Then
                            HostOpen.Start(dDir)

                        End If
                    End If

                    AppState.ClickCount = F_編集中時刻項目のインデックス取得(AppState.ShortVideoExeName)
                    With AppState.MainFormInstance
                        .ThirdTextBox.Text = ""
                        .FourthTextBox.Text = "/専用短時動画/再生秒15/透明度90/位置x50/位置y50/大きさ75"
                        .SecondTextBox.Text = ""
                        .FirstTextBox.Text = ""
                    End With
                    .AnimateWindowCircle()
                    F_すぐ画面設定()

                Case MenuAction.SortByExe
                    ' Only switches the tab and checks the EXE sort option; nothing is saved or
                    ' refreshed here.
                    .MainTabControl.SelectedTab = .FirstTabPage
                    .FifthRadioButton.Checked = True

                Case MenuAction.ResetWindowSize
                    .MainTabControl.SelectedTab = .MainTabPage
                    F_背景を黄色に点滅(AppState.MainFormInstance.FifthCheckBox2)
                    .FifthCheckBox2.Checked = True
                Case MenuAction.SilenceNotices
                    ' Flashes and unchecks three check boxes in turn, each flash blocking for
                    ' about 1.5 seconds.
                    mテスト中 = True
                    .MainTabControl.SelectedTab = .FirstTabPage
                    F_背景を黄色に点滅(AppState.MainFormInstance.EnableOptionCheckBox)
                    AppState.MainFormInstance.EnableOptionCheckBox.Checked = False
                    F_背景を黄色に点滅(AppState.MainFormInstance.FourthCheckBox2)
                    AppState.MainFormInstance.FourthCheckBox2.Checked = False
                    F_背景を黄色に点滅(AppState.MainFormInstance.ThirdCheckBox)
                    AppState.MainFormInstance.ThirdCheckBox.Checked = False

                Case MenuAction.ClearRecords
                    AppState.MainFormInstance.RemoveMinorEntries()

                Case MenuAction.HibernateNow
                    AppState.MainFormInstance.HibernateWindow()
                ' Spacer captions already exited earlier; these cases and Else end without any
                ' action.
                Case MenuAction.Spacer5, MenuAction.Spacer12, MenuAction.Spacer18, MenuAction.Spacer22
                    Exit Sub
                Case Else
                    Exit Sub
            End Select
        End With
    End Sub
    ''' <summary>
    ''' Flashes a control red five times after a one-second pause and a system beep. It then leaves
    ''' the control on the default control back color, not its previous color. Runs on the calling
    ''' thread, blocking the UI for about 1.5 seconds per call.
    ''' </summary>
    Private Sub F_背景を黄色に点滅(M操作したいコントロール As Control)
        Dim 前回の背景色 As System.Drawing.Color
        Dim 待機時間 As Integer
        Dim i As Integer

        ' Paints pending changes, such as a tab switch, before the thread blocks in Sleep.
        AppState.MainFormInstance.Refresh()
        Application.DoEvents()
        mテスト中 = False

        前回の背景色 = System.Windows.Forms.Control.DefaultBackColor
        If mテスト中 Then
            前回の背景色 = System.Drawing.Color.Transparent
        End If

        With M操作したいコントロール
            .Refresh()
            待機時間 = 50
            Threading.Thread.Sleep(1000)
            .Refresh()

            ' Five cycles of two 50 ms waits give about half a second of flashing.
            My.Computer.Audio.PlaySystemSound(System.Media.SystemSounds.Beep)
            For i = 1 To 5
                .BackColor = System.Drawing.Color.Red
                .Refresh()
                Threading.Thread.Sleep(待機時間)
                .BackColor = 前回の背景色
                .Refresh()
                Threading.Thread.Sleep(待機時間)
            Next i
        End With
    End Sub
    ''' <summary>
    ''' Writes the keyword as the whole content of the option file, replacing any earlier content;
    ''' the folder is created first when it is missing.
    ''' </summary>
    Private Sub F_Option操作Pathを設定取得(FName As String)
        Dim fname_path As String
        Dim fフォルダ As String
        fname_path = AppState.AppDataFolder & "\Galrero\DragDrop\Option操作.dat"
        fフォルダ = AppState.AppDataFolder & "\Galrero\DragDrop"
        If Not System.IO.Directory.Exists(fフォルダ) Then
            System.IO.Directory.CreateDirectory(fフォルダ)
        End If
        System.IO.File.WriteAllText(fname_path, FName)
    End Sub

    ''' <summary>
    ''' Searches MenuItems by Title in order and returns the first match. A miss and a match at slot
    ''' 0 both return 0, and an empty array also returns 0.
    ''' </summary>
    Private Function F_編集中時刻項目のインデックス取得(t編集中のEXE As String) As Integer
        Dim i As Integer

        For i = 0 To AppState.MenuItems.Length - 1
            If t編集中のEXE = AppState.MenuItems(i).Title Then Return i
        Next i
        Return 0
    End Function
    ''' <summary>
    ''' Hides the shared main form instance. It then either minimises the MainForm default instance
    ''' in compact mode when silent, or hides it, and sleeps 500 ms before returning.
    ''' </summary>
    Private Sub F_すぐ画面設定()
        AppState.MainFormInstance.Hide()

        With My.Forms.MainForm
            If AppState.IsSilent Then
                SharedState2.WindowStateCode = SharedState2.ViewMode.Compact
                .WindowState = FormWindowState.Minimized
            Else
                .Hide()
            End If
        End With
        Threading.Thread.Sleep(500)

    End Sub
    ''' <summary>
    ''' Opens Explorer on the Pictures folder with one image preselected: the first pass picks the
    ''' first .jpg file, the second the first file with any listed image extension. An empty folder,
    ''' or any exception such as a missing folder, opens the folder itself; a folder with no
    ''' matching image opens nothing.
    ''' </summary>
    Private Sub F_開始サムネイル画像Open()
        Dim フルパス付きファイル名 As String
        Dim dDir As String
        dDir = System.Environment.GetFolderPath(Environment.SpecialFolder.MyPictures)
        フルパス付きファイル名 = ""
        Dim fF一覧() As String
        Dim mファイル名 As String
        Dim n回目 As Integer
        Dim mダブルクォーテション As String
        Dim i As Integer
        Dim mR As Boolean

        Try
            fF一覧 = System.IO.Directory.GetFiles(dDir) '一覧を取得
            If fF一覧.Length = 0 Then
                HostOpen.Start(dDir)
                Exit Sub
            End If
            mダブルクォーテション = Chr(34) '"一つ
            For n回目 = 1 To 2
                For i = 0 To fF一覧.Length - 1
                    フルパス付きファイル名 = fF一覧(i)
                    mR = True
                    mファイル名 = System.IO.Path.GetExtension(フルパス付きファイル名).ToLower
                    If n回目 = 1 And mファイル名 = ".jpg" Then
                        ' The path is wrapped in double quotes so a path with spaces stays one
                        ' /select argument.
                        System.Diagnostics.Process.Start("explorer.exe", "/select," & mダブルクォーテション & フルパス付きファイル名 & mダブルクォーテション)
                        Exit Sub
                    End If
                    Select Case mファイル名
                        Case ".bmp", ".jpg", ".jpeg", ".gif", ".tif", ".tiff", ".png"
                        Case Else
                            mR = False
                    End Select
                    If mR And n回目 = 2 Then
                        System.Diagnostics.Process.Start("explorer.exe", "/select," & mダブルクォーテション & フルパス付きファイル名 & mダブルクォーテション)
                        Exit Sub
                    End If
                Next
            Next n回目
        Catch ex As Exception
            HostOpen.Start(dDir)
        End Try
    End Sub
End Class

' Brings list entries from another saved settings folder into the current settings, and handles
' the name box and combo boxes on the same screen. The import handler reads three Unicode list
' files from the chosen folder in turn. It appends every entry not already held to
' AppState.MenuItems, AppState.AlternateMenuItems and AppState.ScheduleRules, then refreshes the
' screen and reports counts per kind. The name box handlers share LastName between mouse enter and
' mouse leave. The combo box handlers set AppState.IsMinimized and IsMouseHeld while a list is in
' use.
Imports System.IO
Partial Public Class MainForm2
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Reads the three lists in a fixed order: EXE list, item list, switch list. An icon reload
    ''' follows each of the first two lists. The screen is refreshed only once, after all three
    ''' lists.
    ''' </summary>
    Private Sub ImportFromSettings(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ImportSettingsButton.Click

        ' ほかの設定ファイルから情報をもらってきます
        '
        ' もらってくる情報は次の通り）
        ' 　・すべてのリスト
        ' 　・リスト表示設定、その他の設定全般
        '
        ' ＜操作内容＞
        ' もらう設定ファイルを選ぶ
        ' 確認ダイアログ
        ' 追加処理
        '

        Dim d1 As String = "「" + SelectionComboBox.SelectedItem.ToString + "」の設定から、EXE,ファイル,フォルダ,オプションをもらって追加しますか"

        ' メッセージを出し
        If AppState.ShowMessage(d1, MsgBoxStyle.YesNo) = MsgBoxResult.No Then Exit Sub

        ' 選んだ行を取得する

        Dim moto_entry As String = SelectionComboBox.SelectedItem.ToString
        ' A combo entry starting with "旧:" names a folder under LegacyBasePath with the prefix
        ' removed, so "旧:abc" reads from LegacyBasePath\abc. Any other entry is taken as a folder
        ' under BasePath.
        Dim moto_Path As String = BasePath + "\" + SelectionComboBox.SelectedItem.ToString
        If (Mid(moto_entry, 1, 2) = "旧:") Then
            moto_Path = LegacyBasePath + "\" + Mid(moto_entry, 3, Len(moto_entry) - 2)
        End If

        ' Tabs, side menu and both timers stay disabled through all three list reads and are
        ' switched back on after the result message.
        MainTabControl.Enabled = False
        SideMenuPanel.Enabled = False
        RefreshTimer.Enabled = False
        ClockTimer.Enabled = False

        ' 追加件数リセット
        Dim item_cnt_exe As Integer = 0
        ' These counters feed only the final message, where a kind with a zero count is left out.
        Dim item_cnt_file As Integer = 0
        Dim item_cnt_folda As Integer = 0
        Dim item_cnt_option As Integer = 0


        ' ＜EXEリストから追加＞
        ' ＋exeリスト読み込み

        ' ＊EXE追加（ファイルが存在しなくても追加する）

        Dim tmp_str As String

        Dim fn As String = moto_Path + "\" + AppState.ExeFileStoreName
        Dim i As Integer
        Dim add_flag As Boolean

        ' 旧列番号対応
        Dim old_line_no As Integer

        ' A missing list file is skipped silently and its count stays zero.
        If System.IO.File.Exists(fn) = True Then

            Dim fp As System.IO.StreamReader
            fp = My.Computer.FileSystem.OpenTextFileReader(fn, System.Text.Encoding.Unicode)
            ' The first line is read and discarded before the loop, so entries start on the second
            ' line.
            tmp_str = fp.ReadLine
            old_line_no = 0

            ' The loop ends on a read error, on an empty line, or on "end" in any case. End of
            ' file also ends it, because ReadLine then returns Nothing and Nothing = "" is True in
            ' VB.
            Do
                Try
                    tmp_str = fp.ReadLine
                Catch ex As Exception
                    Exit Do
                End Try
                If tmp_str = "" Then Exit Do
                If tmp_str.ToLower = "end" Then Exit Do
                ' The current file ends each line in "/<folder name>_" (see SaveExeFiles); that part goes first.
                If Strings.Right(tmp_str, 1) = "_" Then tmp_str = Mid(tmp_str, 1, InStrRev(tmp_str, "/") - 1)

                ' 数字を取得する
                old_line_no = 0

                ' Only the last character is lowercased for this test, while the backward scan
                ' below matches a lowercase "e" exactly. For "C:\t\a.exe/12", the scan finds "/"
                ' first, sets old_line_no to 12 and leaves "C:\t\a.exe".
                Dim tmp_str_char As String = Mid(tmp_str, Len(tmp_str), 1).ToLower

                ' EXEパスが取得できたら"e"
                If tmp_str_char <> "e" Then
                    Dim tmp_idx2 As Integer
                    ' Walks from the right end and stops at the first "e" or "/". Setting tmp_idx2
                    ' to 0 ends the For loop. If an "e" comes first, the text after it is dropped
                    ' and no number is taken.
                    For tmp_idx2 = Len(tmp_str) To 1 Step -1
                        tmp_str_char = Mid(tmp_str, tmp_idx2, 1)
                        If tmp_str_char = "e" Then
                            tmp_str = Mid(tmp_str, 1, tmp_idx2)
                            tmp_idx2 = 0
                        ElseIf tmp_str_char = "/" Then
                            tmp_str_char = Mid(tmp_str, tmp_idx2 + 1, Len(tmp_str) - tmp_idx2 + 1 - 1)
                            old_line_no = Val(tmp_str_char)
                            tmp_str = Mid(tmp_str, 1, tmp_idx2 - 1)
                            tmp_idx2 = 0
                        End If

                    Next

                End If

                ' 既に自分にある同じファイル名のものは除外
                Dim tmp_fn As String = System.IO.Path.GetFileName(tmp_str)
                ' A path whose folder or parent folder is named "debug" or "起動時刻管理" is mapped
                ' under the running program's folder. "D:\x\Debug\app.exe" becomes
                ' StartupPath\app.exe, and "D:\x\debug\tools\app.exe" becomes
                ' StartupPath\tools\app.exe, with the folder name lowercased.
                Dim tmp_dn As String = System.IO.Path.GetDirectoryName(tmp_str)
                Dim tmp_dn2 As String = System.IO.Path.GetDirectoryName(tmp_dn)
                Dim tmp_fdn As String = System.IO.Path.GetFileName(tmp_dn).ToLower
                Dim tmp_fdn2 As String = If(System.IO.Path.GetFileName(tmp_dn2), "").ToLower
                Dim tmp_baseA As String = tmp_str
                If tmp_fdn = "debug" Or tmp_fdn = "起動時刻管理" Then
                    tmp_baseA = System.Windows.Forms.Application.StartupPath + "\" + tmp_fn
                ElseIf tmp_fdn2 = "debug" Or tmp_fdn2 = "起動時刻管理" Then
                    tmp_baseA = System.Windows.Forms.Application.StartupPath + "\" + tmp_fdn + "\" + tmp_fn
                End If

                ' If neither path exists, the line is skipped. If only the mapped path exists, it
                ' is used. If both exist, the mapped path wins over the stored one.
                If tmp_str <> tmp_baseA Then
                    If System.IO.File.Exists(tmp_str) = False Then
                        If System.IO.File.Exists(tmp_baseA) = False Then
                            Continue Do
                        End If
                        tmp_str = tmp_baseA
                    Else
                        If System.IO.File.Exists(tmp_baseA) = True Then
                            tmp_str = tmp_baseA
                        End If
                    End If
                End If

                ' 存在チェック
                add_flag = False
                ' Duplicates are found by a case-insensitive compare of the final path with every
                ' existing Title, index 0 included.
                For i = 0 To UBound(AppState.MenuItems)
                    If AppState.MenuItems(i).Title <> "" And tmp_str <> "" Then
                        If AppState.MenuItems(i).Title.ToLower = tmp_str.ToLower Then add_flag = True
                    End If
                Next

                If add_flag = False Then

                    ' An entry is added only when its file exists now. The array grows by exactly
                    ' one slot for it.
                    If System.IO.File.Exists(tmp_str) = True Then
                        Dim new_line_no As Integer = UBound(AppState.MenuItems) + 1
                        ReDim Preserve AppState.MenuItems(0 To new_line_no)

                        Try

                            With AppState.MenuItems(new_line_no)
                                .Title = tmp_str

                                .Path = System.IO.Path.GetFileNameWithoutExtension(tmp_str)
                                .Caption = System.IO.Path.GetExtension(tmp_str)

                                ' Weight takes the number parsed from a "/n" suffix, or 0 when the
                                ' line had none.
                                .Weight = old_line_no

                                If System.IO.File.Exists(tmp_str) = True Then
                                    .IsSelected = True

                                    ' The icon is cloned before it is stored. The hover image is
                                    ' derived from it with the "exe" tag and the new index.
                                    .NormalBitmap = CType(GetPathIcon(tmp_str).Clone(), System.Drawing.Bitmap)

                                    .HoverBitmap = CreateTintedBitmap(.NormalBitmap, "exe", new_line_no)
                                Else
                                    .IsSelected = False
                                    .NormalBitmap = CType(AppState.MissingIcon.Clone, System.Drawing.Bitmap)
                                    .HoverBitmap = CType(AppState.PressedIcon.Clone, System.Drawing.Bitmap)
                                End If

                                item_cnt_exe = item_cnt_exe + 1
                            End With

                        Catch ex As Exception
                            ' Shrinks the array back by one slot, so a failed fill leaves no
                            ' half-set entry behind.
                            ReDim Preserve AppState.MenuItems(0 To new_line_no - 1)
                        End Try
                    End If
                End If
            Loop

            fp.Close()

        End If

        ' Program icons are reloaded after the EXE list and before the item list is read.
        AppState.TimerInstance.LoadProgramIcons()

        ' ＜itemリストから追加＞
        fn = moto_Path + "\" + AppState.NormalFileStoreName
        ' Item lines carry no "/n" suffix. An item may be a file or a folder, and both are mapped
        ' the same way as EXE paths.
        If System.IO.File.Exists(fn) = True Then

            Dim fp As System.IO.StreamReader
            fp = My.Computer.FileSystem.OpenTextFileReader(fn, System.Text.Encoding.Unicode)
            tmp_str = fp.ReadLine

            Do
                Try
                    tmp_str = fp.ReadLine
                Catch ex As Exception
                    Exit Do
                End Try

                If tmp_str = "" Then Exit Do
                If tmp_str.ToLower = "end" Then Exit Do

                ' new_line_no starts at the current upper bound and is raised only when an entry
                ' is really added.
                Dim new_line_no As Integer = UBound(AppState.AlternateMenuItems)
                add_flag = False

                For i = 0 To UBound(AppState.AlternateMenuItems)
                    If AppState.AlternateMenuItems(i).Title <> "" And tmp_str <> "" Then
                        If AppState.AlternateMenuItems(i).Title.ToLower = tmp_str.ToLower Then add_flag = True
                    End If
                Next

                ' 既に自分にある同じファイル名のものは除外

                Dim tmp_fn As String = System.IO.Path.GetFileName(tmp_str)
                Dim tmp_dn As String = System.IO.Path.GetDirectoryName(tmp_str)
                Dim tmp_dn2 As String = System.IO.Path.GetDirectoryName(tmp_dn)
                Dim tmp_fdn As String = System.IO.Path.GetFileName(tmp_dn).ToLower
                Dim tmp_fdn2 As String = If(System.IO.Path.GetFileName(tmp_dn2), "").ToLower
                Dim tmp_baseA As String = tmp_str
                If tmp_fdn = "debug" Or tmp_fdn = "起動時刻管理" Then
                    tmp_baseA = System.Windows.Forms.Application.StartupPath + "\" + tmp_fn
                ElseIf tmp_fdn2 = "debug" Or tmp_fdn2 = "起動時刻管理" Then
                    tmp_baseA = System.Windows.Forms.Application.StartupPath + "\" + tmp_fdn + "\" + tmp_fn
                End If

                ' Each flag is True when its path exists either as a file or as a folder.
                Dim tmp_file_flag As Boolean = False
                Dim tmp_file_flagA As Boolean = False


                If System.IO.File.Exists(tmp_str) = True Then
                    tmp_file_flag = True
                End If

                If System.IO.Directory.Exists(tmp_str) = True Then
                    tmp_file_flag = True
                End If


                If System.IO.File.Exists(tmp_baseA) = True Then
                    tmp_file_flagA = True
                End If

                If System.IO.Directory.Exists(tmp_baseA) = True Then
                    tmp_file_flagA = True
                End If

                ' Uses the same choice as the EXE list: skip when neither path exists, take the
                ' mapped path when it exists, otherwise keep the stored path.
                If tmp_str <> tmp_baseA Then
                    If tmp_file_flag = False Then
                        If tmp_file_flagA = False Then
                            Continue Do
                        End If
                        tmp_str = tmp_baseA
                    Else
                        If tmp_file_flagA = True Then
                            tmp_str = tmp_baseA
                        End If
                    End If
                End If

                add_flag = False

                ' The duplicate test is repeated here on the final path, after any mapping, and
                ' its result decides the add.
                For i = 0 To UBound(AppState.AlternateMenuItems)
                    If AppState.AlternateMenuItems(i).Title <> "" And tmp_str <> "" Then
                        If AppState.AlternateMenuItems(i).Title.ToLower = tmp_str.ToLower Then add_flag = True
                    End If
                Next


                If add_flag = False Then
                    ' File entries are hidden (IsVisible False) and get a thumbnail. Folder
                    ' entries below are visible, marked IsFolder, and use the shared folder image
                    ' with the "folda" tag.
                    If System.IO.File.Exists(tmp_str) = True Then
                        new_line_no = new_line_no + 1
                        ReDim Preserve AppState.AlternateMenuItems(0 To new_line_no)
                        Try
                            With AppState.AlternateMenuItems(new_line_no)
                                .Title = tmp_str
                                .Path = System.IO.Path.GetFileNameWithoutExtension(tmp_str)
                                .Caption = System.IO.Path.GetExtension(tmp_str)
                                .NormalBitmap = CType(GetPathIcon(tmp_str).Clone(), System.Drawing.Bitmap)
                                .IsSelected = True
                                .IsVisible = False
                                CreateThumbnail(tmp_str, .NormalBitmap)
                                .HoverBitmap = CreateTintedBitmap(.NormalBitmap, "file", new_line_no)
                                item_cnt_file = item_cnt_file + 1
                            End With
                        Catch ex As Exception
                            ' Removes the slot that was just added, so the upper bound returns to
                            ' its value before this line.
                            new_line_no = new_line_no - 1
                            ReDim Preserve AppState.AlternateMenuItems(0 To new_line_no)
                        End Try

                    ElseIf System.IO.Directory.Exists(tmp_str) = True Then
                        new_line_no = new_line_no + 1
                        ReDim Preserve AppState.AlternateMenuItems(0 To new_line_no)
                        Try
                            With AppState.AlternateMenuItems(new_line_no)
                                .Title = tmp_str
                                .Path = System.IO.Path.GetFileNameWithoutExtension(tmp_str)
                                .Caption = ""
                                .NormalBitmap = CType(Media.Assets.FolderImage.Clone, System.Drawing.Bitmap)
                                .HoverBitmap = CreateTintedBitmap(AppState.AlternateMenuItems(new_line_no).NormalBitmap, "folda", new_line_no)
                                .IsSelected = True
                                .IsVisible = True
                                .IsFolder = True
                                item_cnt_folda = item_cnt_folda + 1
                            End With

                        Catch ex As Exception
                            new_line_no = new_line_no - 1
                            ReDim Preserve AppState.AlternateMenuItems(0 To new_line_no)
                        End Try
                    End If
                End If
            Loop

            fp.Close()

        End If

        ' File icons are reloaded after the item list and before the switch list is read.
        AppState.TimerInstance.LoadFileIcons()
        ' ＜錠の大きさリストから追加＞
        fn = moto_Path + "\" + AppState.SwitchFileStoreName
        ' Each rule line holds a "前" or "後" mark, one separator character and a name. A following
        ' "LABEL=" line gives a comment to the rule just added.
        If System.IO.File.Exists(fn) = True Then

            Dim fp As System.IO.StreamReader
            fp = My.Computer.FileSystem.OpenTextFileReader(fn, System.Text.Encoding.Unicode)
            tmp_str = fp.ReadLine

            ' Here add_flag means that the line before added a rule. A label therefore attaches
            ' only to a new rule, never to one skipped as a duplicate.
            add_flag = False

            Do
                Try
                    tmp_str = fp.ReadLine
                Catch ex As Exception
                    Exit Do
                End Try

                If tmp_str = "" Then Exit Do
                If tmp_str.ToLower = "end" Then Exit Do

                Dim new_line_no As Integer = UBound(AppState.ScheduleRules)

                ' 行が長すぎてコメント行の場合
                ' LABEL=で始まっている場合
                If Len(tmp_str) > 7 AndAlso Mid(tmp_str, 1, 6) = "LABEL=" Then

                    Dim tmp_str3 As String = Mid(tmp_str, 7, Len(tmp_str) - 6)

                    If Len(tmp_str3) >= 10 Then
                        tmp_str3 = Mid(tmp_str3, 1, 10)
                    End If

                    ' １つ前の項目のタイトルを設定
                    If add_flag = True Then
                        Try
                            ' After an add, the upper bound is the new rule, so the label lands on
                            ' it. Any error is ignored.
                            AppState.ScheduleRules(new_line_no).Comment = tmp_str3
                        Catch ex As Exception
                        End Try
                    End If
                Else
                    Dim tmp_title As String
                    Dim tmp_titleA As String
                    Dim zen_flag As Boolean = False
                    ' "前:abc" gives the name "abc" with IsActive True. Any mark other than "前"
                    ' gives IsActive False.
                    tmp_titleA = Mid(tmp_str, 1, 1)
                    tmp_title = Mid(tmp_str, 3, Len(tmp_str) - 2)

                    ' Index 0 is not checked. A name counts as held only when its IsActive state
                    ' also matches, so "後:abc" is still added next to an active "abc".
                    For i = 1 To UBound(AppState.ScheduleRules)
                        If (tmp_titleA = "前" And AppState.ScheduleRules(i).IsActive = True) Or (tmp_titleA = "後" And AppState.ScheduleRules(i).IsActive = False) Then
                            If tmp_title = AppState.ScheduleRules(i).Name Then
                                zen_flag = True
                            End If
                        End If
                    Next

                    ' A line that is exactly "なし" is never added and clears add_flag.
                    If tmp_str = "なし" Then
                        zen_flag = True
                    End If
                    If tmp_str = "なし" Then
                        zen_flag = True
                    End If

                    ' The new rule holds only the name, the active state and any label that
                    ' follows. add_flag is set so the next LABEL line can attach to it.
                    If zen_flag = False Then
                        new_line_no = new_line_no + 1
                        ReDim Preserve AppState.ScheduleRules(0 To new_line_no)

                        Try
                            With AppState.ScheduleRules(new_line_no)
                                .Name = tmp_title
                                If tmp_titleA = "前" Then
                                    .IsActive = True
                                Else
                                    .IsActive = False
                                End If
                                add_flag = True
                                item_cnt_option = item_cnt_option + 1
                            End With

                        Catch ex As Exception
                            ' On failure the slot is removed and add_flag is cleared, so a
                            ' following label is ignored.
                            add_flag = False
                            new_line_no = new_line_no - 1
                            ReDim Preserve AppState.ScheduleRules(0 To new_line_no)
                        End Try
                    Else
                        add_flag = False
                    End If
                End If

            Loop

            fp.Close()

        End If

        ' ＊追加したものを反映
        RefreshEntries2()

        SkipNameCheck = False

        StartPlayback()

        StopPlayback()
        SkipToNext()
        ResolveReferences()

        ' メッセージ表示
        Dim tmp_str2 As String = ""
        ' With 2 EXE items and 1 folder item, the message has two lines, headed by the source
        ' entry name.
        If item_cnt_exe > 0 Then
            tmp_str2 = tmp_str2 + CStr(item_cnt_exe) + " 個のEXE項目をもらいました" + vbCrLf
        End If
        If item_cnt_file > 0 Then
            tmp_str2 = tmp_str2 + CStr(item_cnt_file) + " 個のファイル項目をもらいました" + vbCrLf
        End If
        If item_cnt_folda > 0 Then
            tmp_str2 = tmp_str2 + CStr(item_cnt_folda) + " 個のフォルダ項目をもらいました" + vbCrLf
        End If
        If item_cnt_option > 0 Then
            tmp_str2 = tmp_str2 + CStr(item_cnt_option) + " 個のオプション項目をもらいました" + vbCrLf
        End If

        ' When every count is zero, a fixed message without the folder name is shown.
        If tmp_str2 = "" Then
            tmp_str2 = "もらえる項目が１つもありませんでした"
        Else
            tmp_str2 = "「" + moto_entry + "」の設定から" + vbCrLf + vbCrLf + tmp_str2
        End If

        AppState.ShowInfoMessage(tmp_str2)

        ' Turns the controls and timers back on, after the user has closed the result message.
        MainTabControl.Enabled = True
        SideMenuPanel.Enabled = True
        RefreshTimer.Enabled = True
        ClockTimer.Enabled = True


    End Sub

    ''' <summary>
    ''' Stores the box text when the pointer enters. FlashButtonOnNameChange compares against it
    ''' when the pointer leaves.
    ''' </summary>
    Private Sub SaveNameText(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NameTextBox.MouseEnter

        '
        ' もともとのテキストを入力ボックスから変数にとる
        LastName = NameTextBox.Text

    End Sub

    ''' <summary>
    ''' Five cycles of two 100 ms sleeps block the UI thread for about one second. The static
    ''' IsFlashing flag stops a second pass from starting while one runs.
    ''' </summary>
    Private Sub FlashButtonOnNameChange(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NameTextBox.MouseLeave
        '
        ' 離れたとき、もともとのテキストから変更があれば全ボタンを点滅
        '

        Static IsFlashing As Boolean = False

        If IsFlashing = True Then Exit Sub

        IsFlashing = True

        If LastName <> NameTextBox.Text Then
            Dim i As Integer

            ' Each cycle shows yellow, then the default color. Refresh repaints at once, so the
            ' change is seen while the thread sleeps.
            For i = 1 To 5
                With SixthActionButton
                    .BackColor = Color.Yellow
                    .Refresh()
                    System.Threading.Thread.Sleep(100)
                    .BackColor = System.Windows.Forms.Control.DefaultBackColor
                    .Refresh()
                    System.Threading.Thread.Sleep(100)
                End With
            Next
        End If

        IsFlashing = False

    End Sub


    ''' <summary>
    ''' Runs on every text change unless AppState.AutoSaveEnabled is set. The result drives the two
    ''' action buttons.
    ''' </summary>
    Private Sub ValidateName(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NameTextBox.TextChanged

        ' 途中で処理中断しない

        If AppState.AutoSaveEnabled = True Then Exit Sub

        '
        ' 入力ボックスの文字チェック
        '
        ' 入れられない文字（下にリストあり）が入っていた場合は赤色にする
        ' 他の名前と同じ場合も赤色にする
        '

        ' 赤色にするフラグ
        Dim red_flag As Boolean

        ' 現在の状態を変数にとる
        Dim tmp_str As String
        tmp_str = NameTextBox.Text

        ' 空のとき
        If tmp_str = "" Then

            ' An empty box disables the buttons. The text color and the warning label stay as they
            ' were, since these are set only in the non-empty branch.
            red_flag = True

        Else ' 何か入力されているとき

            ' 厳密なチェック
            Dim tmp_index As Integer
            ' Every character is checked with no early exit. "my file" or "a.b" turns red because
            ' of the space or the period.
            For tmp_index = 1 To Len(tmp_str)
                Dim tmp_str1 As String = Mid(tmp_str, tmp_index, 1)
                ' 一般文字として使用不可なものを処理中断
                If tmp_str1 = "\" Or tmp_str1 = "/" Or tmp_str1 = ":" Or tmp_str1 = "*" Or tmp_str1 = "?" Or tmp_str1 = """" Or tmp_str1 = "<" Or tmp_str1 = ">" Or tmp_str1 = "|" Then
                    red_flag = True
                End If
                ' 厳密文字として使用不可なものを処理中断
                If tmp_str1 = "￥" Or tmp_str1 = "／" Or tmp_str1 = "：" Or tmp_str1 = "＊" Or tmp_str1 = "？" Or tmp_str1 = ChrW(&H201D) Or tmp_str1 = "＜" Or tmp_str1 = "＞" Or tmp_str1 = "｜" Then
                    ' ChrW(&H201D) is the right double quotation mark, checked together with the
                    ' full-width forms.
                    red_flag = True
                End If
                ' 使ってはいけない記号
                If tmp_str1 = "," Or tmp_str1 = "，" Or tmp_str1 = "." Or tmp_str1 = "．" Or tmp_str1 = " " Or tmp_str1 = "　" Then
                    red_flag = True
                End If
            Next

            If red_flag = True Then

                NameTextBox.ForeColor = Color.Red
                TwentiethStatusLabel.Visible = True

            Else

                NameTextBox.ForeColor = Color.Black
                TwentiethStatusLabel.Visible = False

                ' The name clash check runs only after the characters pass. The typed name and
                ' the items are compared lowercased. A clash disables both buttons, while the
                ' text stays black and the label stays hidden.
                Dim tmp_index2 As Integer
                For tmp_index2 = 0 To SelectionComboBox.Items.Count - 1
                    If (tmp_str.ToLower = CStr(SelectionComboBox.Items(tmp_index2)).ToLower) Then
                        red_flag = True
                    End If
                Next

            End If
        End If

        ' Both buttons follow red_flag, which covers an empty name, a bad character or a name
        ' clash.
        If red_flag = False Then
            FourthActionButton.Enabled = True
            SixthActionButton.Enabled = True
        Else
            FourthActionButton.Enabled = False
            SixthActionButton.Enabled = False
        End If
    End Sub


    ''' <summary>
    ''' Opening any of the five option lists sets AppState.IsMinimized, unless
    ''' AppState.AutoSaveEnabled is set.
    ''' </summary>
    Private Sub OnPanelEnter2(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _
    OptionComboBox1.DropDown, OptionComboBox2.DropDown, OptionComboBox3.DropDown, OptionComboBox4.DropDown, OptionComboBox5.DropDown

        If AppState.AutoSaveEnabled = True Then Exit Sub

        AppState.IsMinimized = True

    End Sub

    ''' <summary>
    ''' Focus goes to SeventhLabel and then to CheckBox7, so CheckBox7 ends up with it.
    ''' </summary>
    Private Sub OnPanelLeave2(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _
    OptionComboBox1.DropDownClosed, OptionComboBox2.DropDownClosed, OptionComboBox3.DropDownClosed, OptionComboBox4.DropDownClosed, OptionComboBox5.DropDownClosed

        If AppState.AutoSaveEnabled = True Then Exit Sub

        AppState.IsMinimized = False
        IsMouseHeld = False
        SeventhLabel.Focus()
        CheckBox7.Focus()

    End Sub
    ''' <summary>
    ''' Unlike the other handlers, this one does not check AppState.AutoSaveEnabled. It sets both
    ''' flags on any mouse press on the combo box.
    ''' </summary>
    Private Sub OnPanelMouseDown2(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles SelectionComboBox.MouseDown

        IsMouseHeld = True
        AppState.IsMinimized = True

    End Sub

    ''' <summary>
    ''' Clears the held and minimized flags, moves focus away, and shows the usage summary before
    ''' the flash test.
    ''' </summary>
    Private Sub FlashIdleButton(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SelectionComboBox.SelectedIndexChanged

        If AppState.AutoSaveEnabled = True Then Exit Sub

        IsMouseHeld = False

        AppState.IsMinimized = False

        CheckBox7.Focus()

        ShowUsageSummary()

        ' 前回の操作から５秒以上たっていたらボタンを点滅
        Dim tmp_sec As Long

        ' If LastActivity was 7 seconds ago, tmp_sec is 7 and EighthActionButton flashes for about
        ' one second. At 4 seconds it does not flash.
        tmp_sec = DateDiff(DateInterval.Second, LastActivity, Now)
        If HasFlashed = False Then
            If tmp_sec >= 5 Then
                Dim i As Integer

                For i = 1 To 5
                    With EighthActionButton
                        .BackColor = Color.Yellow
                        .Refresh()
                        System.Threading.Thread.Sleep(100)
                        .BackColor = System.Windows.Forms.Control.DefaultBackColor
                        .Refresh()
                        System.Threading.Thread.Sleep(100)
                    End With
                Next
            End If
        End If
        ' HasFlashed is cleared on every call, so a True value holds back only one flash.
        HasFlashed = False
    End Sub
End Class

' Shows and edits the saved preset folders listed in SelectionComboBox, and builds text reports on
' the registered items. Each combo entry is a folder under BasePath; an entry prefixed "旧:" maps
' to a folder under LegacyBasePath instead. ShowUsageSummary reads four saved data files from the
' selected folder and shows their save date and item counts. RenameEntry moves a folder and
' refreshes the combo. The three report builders walk AppState.MenuItems, AlternateMenuItems and
' ScheduleRules, take usage counts from AppState.TimerInstance, and pass one assembled string to
' ShowReportWindow. Tab switching resets per-tab input state and reloads the preset list when the
' preset tab opens.
Partial Public Class MainForm2
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds one line per saved file, in the order Exe, Normal, Switch, Record. Each line is the
    ''' number read from that file's first line, minus a fixed offset, or "なし" when the file is
    ''' missing; the four lines go to SeventeenthStatusLabel.
    ''' </summary>
    Public Sub ShowUsageSummary()         '保存ファイルの件数を表示する
        '' 表示しているエントリの保存ファイルデータを表示する
        Dim loop2 As Integer
        Dim normal As Boolean
        Dim cou2 As Integer
        Dim str1 As String
        Dim temp As String = ""
        Dim str2 As String
        Dim dirName As String
        Dim path As String
        ''保存ファイルを取得
        ' Saving, renaming or deleting puts the selection back to the last loaded name (none before
        ' a load) or clears it: with nothing selected there is nothing to count.
        If SelectionComboBox.SelectedItem Is Nothing Then Exit Sub
        dirName = SelectionComboBox.SelectedItem.ToString()
        path = BasePath & "\" & dirName
        ''古いフォルダ名の場合、旧フォルダを保存して参照
        If Mid(dirName, 1, 2) = "旧:" Then
            path = LegacyBasePath & "\" & Mid(dirName, 3, Len(dirName) - 2)
        End If
        '保存ファイルからデータを読み込む
        Dim fileNo As Integer = FreeFile()
        Dim mes2 As String = ""
        Dim loop1 As Integer
        '' 保存したと思われる日時を求めて表示
        str1 = ""
        normal = False
        cou2 = 0
        str2 = path & "\保存ExeFile.dat"
        Dim stream1 As System.IO.StreamReader
        If System.IO.File.Exists(str2) Then
            Dim datem As System.DateTime         'Date型のインスタンスを入れる
            datem = System.IO.File.GetLastWriteTime(str2)
            ' The save date is the last write time of the Exe file, with no zero padding, so month
            ' 3 day 5 ends in "/3/5".
            str1 = datem.Year & "/" & datem.Month & "/" & datem.Day
            TwentySecondStatusLabel.Text = "保存日時　" & str1
        Else
            TwentySecondStatusLabel.Text = "保存日時　--/--/--"
        End If

        '「exeファイル」を読み込み、表示する
        str2 = path & "\保存ExeFile.dat"
        If System.IO.File.Exists(str2) = False Then
            mes2 = mes2 & "なし" & vbCrLf
        Else
            normal = False
            cou2 = 0
            ' The file is read as UTF-16 and only its first line is used. For an empty file
            ' ReadLine returns Nothing and Len gives 0, so the loop is skipped and the shown count
            ' is -1.
            stream1 = My.Computer.FileSystem.OpenTextFileReader(str2, System.Text.Encoding.Unicode)
            temp = stream1.ReadLine
            stream1.Close()
            ' Characters before the first colon are ignored. After it, digits accumulate in
            ' decimal until a space. Example: ":12 xyz" gives 1, then 12; after the subtraction
            ' below the label shows 11. A non-digit that is not a space adds Val 0, so it still
            ' multiplies the count by 10.
            For loop1 = 1 To Len(temp)
                str1 = Mid(temp, loop1, 1)
                If str1 = ":" Then
                    normal = True
                Else
                    If normal = True Then
                        If str1 = " " Then
                            ' Setting the loop variable past Len(temp) ends the For loop once Next
                            ' runs, which acts as a break at the first space.
                            loop1 = 10000
                        Else
                            cou2 = cou2 * 10 + Val(str1)
                        End If
                    End If
                End If
            Next
            '' データ件数には'0'が存在するので減じる
            cou2 = cou2 - 1
            mes2 = mes2 & cou2 & " 個" & vbCrLf
        End If

        '「Normalファイル」を読み込み、表示する
        str2 = path & "\保存NormalFile.dat"
        If System.IO.File.Exists(str2) = False Then
            mes2 = mes2 & "なし" & vbCrLf
        Else
            normal = False
            cou2 = 0
            stream1 = My.Computer.FileSystem.OpenTextFileReader(str2, System.Text.Encoding.Unicode)
            temp = stream1.ReadLine
            stream1.Close()
            For loop1 = 1 To Len(temp)
                str1 = Mid(temp, loop1, 1)
                If str1 = ":" Then
                    normal = True
                Else
                    If normal = True Then
                        If str1 = " " Then
                            loop1 = 10000
                        Else
                            cou2 = cou2 * 10 + Val(str1)
                        End If
                    End If
                End If
            Next
            '' データ件数には'0'が存在するので減じる
            cou2 = cou2 - 1
            mes2 = mes2 & cou2 & " 個" & vbCrLf
        End If

        '「switchファイル」を読み込み、表示する
        str2 = path & "\保存SwitchFile.dat"
        If System.IO.File.Exists(str2) = False Then
            mes2 = mes2 & "なし" & vbCrLf
        Else
            normal = False
            cou2 = 0
            stream1 = My.Computer.FileSystem.OpenTextFileReader(str2, System.Text.Encoding.Unicode)
            temp = stream1.ReadLine
            stream1.Close()
            For loop1 = 1 To Len(temp)
                str1 = Mid(temp, loop1, 1)
                If str1 = ":" Then
                    normal = True
                Else
                    If normal = True Then
                        If str1 = " " Then
                            loop1 = 10000
                        Else
                            cou2 = cou2 * 10 + Val(str1)
                        End If
                    End If
                End If
            Next
            '' データ件数には'00'が存在するので減じる。
            cou2 = cou2 - 2
            ' With the larger offset here, a parsed 12 is shown as 10.
            mes2 = mes2 & cou2 & " 個" & vbCrLf
        End If

        '「Recordファイル」を読み込み、表示する
        str2 = path & "\保存RecordFile.dat"
        If System.IO.File.Exists(str2) = False Then
            mes2 = mes2 & "なし" & vbCrLf
        Else
            normal = False
            cou2 = 0
            stream1 = My.Computer.FileSystem.OpenTextFileReader(str2, System.Text.Encoding.Unicode)
            temp = stream1.ReadLine
            stream1.Close()
            For loop1 = 1 To Len(temp)
                str1 = Mid(temp, loop1, 1)
                If str1 = ":" Then
                    normal = True
                Else
                    If normal = True Then
                        If str1 = " " Then
                            loop1 = 10000
                        Else
                            cou2 = cou2 * 10 + Val(str1)
                        End If
                    End If
                End If
            Next
            '' データ件数には'0'が存在するので減じる
            cou2 = cou2 - 1
            mes2 = mes2 & cou2 & " 個" & vbCrLf
        End If

        ' The label always gets four lines, so the reader relies on their position to tell which
        ' file each line counts.
        SeventeenthStatusLabel.Text = mes2
    End Sub
    ''' <summary>
    ''' The new name comes from NameTextBox and the old one from the combo selection, which must be
    ''' set, or the ToString call fails.
    ''' </summary>
    Private Sub RenameEntry(sender As Object, e As EventArgs) Handles FourthActionButton.Click
        Dim str0() As String
        Dim mes1 As String
        Dim str1 As String = NameTextBox.Text
        Dim str2 As String = SelectionComboBox.SelectedItem.ToString()
        Dim path1, path2 As String
        Dim loop1 As Integer
        ' Renaming to the same name is a no-op, and the button is disabled until something
        ' re-enables it.
        If str1 = str2 Then
            FourthActionButton.Enabled = False
            Exit Sub
        End If

        ''すでに存在する名前かチェック・・・ダブった歴史あり
        For loop1 = 0 To SelectionComboBox.Items.Count - 1
            If str2 = SelectionComboBox.Items(loop1).ToString() Then
                Continue For
            End If
            If str1 = SelectionComboBox.Items(loop1).ToString() Then
                AppState.ShowInfoMessage("名前がダブっているので変更できません")
                Exit Sub
            End If
        Next
        ''名前を変更
        mes1 = "「" & str2 & "」の名前を" & vbCrLf & "「" & str1 & "」に変更しますか"
        If AppState.ShowMessage(mes1, MsgBoxStyle.YesNo) = MsgBoxResult.No Then Exit Sub
        path1 = BasePath & "\" & str2
        path2 = BasePath & "\" & str1
        Try
            ' A failed move, for example when the target folder exists, shows the failure message
            ' and returns with the combo unchanged.
            System.IO.Directory.Move(path1, path2)
        Catch ex As Exception
            ShowMessageForm("名前変更", "「" & str1 & "」" & vbCrLf & vbCrLf & "名前変更に失敗しました")
            Exit Sub
        End Try

        ''フォルダコンボを更新し、変更したフォルダをカレントにする
        RefreshPresetList()
        SelectionComboBox.SelectedItem = str1

        ''フォルダがない場合、残りの部分は使用不能にする
        str0 = System.IO.Directory.GetDirectories(BasePath)
        If str0.Length = 0 Then
            System.IO.Directory.Delete(BasePath)
            SeventhActionButton.Enabled = False
            FifthActionButton.Enabled = False
            FourthActionButton.Enabled = False
            EighthActionButton.Enabled = False
            SixthActionButton.Enabled = False
        ElseIf str0.Length = 1 Then
            FourthActionButton.Enabled = False
            SixthActionButton.Enabled = False
        End If

        ShowMessageForm("名前変更", "「" & str1 & "」" & vbCrLf & vbCrLf & "名前変更完了しました")
        ' The new name selected above is replaced here by OriginalName, so the visible selection
        ' ends on the last loaded preset.
        SelectionComboBox.SelectedItem = OriginalName
    End Sub
    ''' <summary>
    ''' Tabs are compared by ToString, which for a TabPage includes its Text, so two pages with the
    ''' same text would compare equal.
    ''' </summary>
    Private Sub OnTabSelected(sender As Object, e As EventArgs) Handles MainTabControl.SelectedIndexChanged
        ''表示されているタブの番号を取得
        Dim tabPageNo As String = MainTabControl.SelectedTab.ToString
        Dim selTabPage As TabPage = MainTabControl.SelectedTab
        ' Mono bridge (README): the window is shown without Mono ever marking it created, so a tab
        ' page shown later gets no window; creating the window's controls here gives it one.
        If Not Me.Created Then Me.CreateControl()

        ' The reset routine sets AutoSaveEnabled True while it runs, so tab changes made during a
        ' reset skip everything below.
        If AppState.AutoSaveEnabled = True Then
            Exit Sub
        End If

        IsMouseHeld = False
        IsDirty = False
        '' 切り替え後のタブを初期化
        Static PreviousTab As Object = MainTabPage
        Dim str1, str2 As String
        str1 = MainTabControl.SelectedTab.ToString
        str2 = ThirdTabPage2.ToString
        AppState.ColumnSpacing = 0
        If MainTabControl.SelectedTab.ToString = FirstTabPage2.ToString Then
            InputTextBox.Enabled = True
            PendingOpenClick = False
            LastMouseX = -100
            LastMouseY = -100
            If _isReadOnly = False Then
                HelpHintLabel.Enabled = True
            End If
            HelpHintLabel.Visible = True
            MouseBusy = False
            HelpHintLabel.Text = "ここをクリックして開く"
            HelpHintLabel.BackColor = Color.LightYellow
            PanelOpen = True
        Else
            If MainTabControl.SelectedTab.ToString = TabPage2.ToString Then
                IsMouseHeld = True

            ElseIf MainTabControl.SelectedTab.ToString = ThirdTabPage.ToString Then
                ' ThirteenthButton is enabled only when a directory named by AppState.ErrorText
                ' exists.
                If System.IO.Directory.Exists(AppState.ErrorText) = True Then
                    ThirteenthButton.Enabled = True
                Else
                    ThirteenthButton.Enabled = False
                End If
            End If
            FocusTargetControl.Focus()
            If PreviousTab.ToString = FirstTabPage2.ToString Then
                If AppState.IsSilent = True Then
                    If PanelOpen = False Then
                        InputTextBox.Enabled = False
                        FocusTargetControl.Focus()
                    End If
                End If
            End If
            PanelOpen = True
            HelpHintLabel.Visible = True
        End If
        PreviousTab = MainTabControl.SelectedTab
        ' The preset list is reloaded on every visit to ThirdTabPage2, so folders changed on disk
        ' show up there.
        If MainTabControl.SelectedTab.ToString = ThirdTabPage2.ToString Then
            LoadSavedPresets()
        End If
        ' LastActivity is only updated when the early exit above was not taken.
        LastActivity = Now
    End Sub
    Private Sub OnTopMostChanged(sender As Object, e As EventArgs) Handles ShowDetailsCheckBox.CheckedChanged
        AppState.IsTopmost = ShowDetailsCheckBox.Checked
        Me.TopMost = AppState.IsTopmost
        Me.Refresh()
    End Sub
    ''' <summary>
    ''' Builds one numbered block per MenuItems entry, with the display name, path, location,
    ''' version, category, modified date and usage counts.
    ''' </summary>
    Private Sub BuildExeReport(sender As Object, e As EventArgs) Handles ExeReportButton.Click
        '' exe取得
        Dim strx As String = ""
        Dim loop1 As Integer
        Dim filePath As String
        Dim fileName As String
        Dim fileData As String
        Dim temp1 As String
        Dim exeType As String
        Dim strx1, strx2 As String
        Dim wfv As System.Diagnostics.FileVersionInfo
        Dim wvs As String
        Dim wvs1 As String
        Dim loop2 As Integer
        Dim strx3 As String
        Dim total1, single1, double1, single2, double2, total2 As Integer
        For loop1 = 0 To AppState.MenuItems.Length - 1
            filePath = AppState.MenuItems(loop1).Title
            'ファイル名を求める
            fileName = System.IO.Path.GetFileName(filePath)
            ''バージョンを求める
            strx1 = ""
            temp1 = "****"
            strx2 = ""
            fileData = ""
            Try
                ' Level indexes CategoryNames; an index outside the array throws and falls back to
                ' the first category name.
                exeType = AppState.SettingsInstance.CategoryNames(AppState.MenuItems(loop1).Level)
            Catch ex As Exception
                exeType = AppState.SettingsInstance.CategoryNames(0)
            End Try
            ' Entries matching one of the known command lines get a fixed display name instead of
            ' their file name.
            If filePath = AppState.ViewerCommandLine Then
                fileName = "エクスプローラ"
            ElseIf filePath = AppState.TimerCommandLine Then
                fileName = "タスクマネージャ"
            ElseIf filePath = AppState.ShortcutFileName Then
                fileName = "メディアプレーヤー"
            ElseIf filePath = AppState.EdgeExeName Then
                fileName = "MicrosoftEdge"
            ElseIf filePath = AppState.HelpFileName Then
                fileName = "ｲﾝﾀｰﾈｯﾄｴｸｽﾌﾟﾛｰﾗ"
            End If
            If System.IO.File.Exists(filePath) = False Then
                fileName = fileName & "    **** 存在せず ****"
                strx1 = "バージョン　****"
            Else
                Try
                    wfv = System.Diagnostics.FileVersionInfo.GetVersionInfo(filePath)
                    wvs = wfv.FileVersion.ToString()
                    wvs1 = ""
                    ' The version is cut at the first "(", so "10.0.1 (build)" gives "10.0.1 ".
                    ' When the file has no version, FileVersion is Nothing, ToString throws, and
                    ' the catch shows XXXX.
                    For loop2 = 1 To Len(wvs)
                        strx3 = Mid(wvs, loop2, 1)
                        If strx3 = "(" Then
                            loop2 = 10000
                        Else
                            wvs1 = wvs1 & strx3
                        End If
                    Next
                    strx1 = "バージョン　" & wvs1
                Catch ex As Exception
                    strx1 = "バージョン　XXXX"
                End Try
                Dim datem As Date = System.IO.File.GetLastWriteTime(filePath)
                temp1 = AppState.FileInspectorInstance.FormatDate(datem)
            End If
            ' An empty path also fails the Exists check above, so its "not found" name is replaced
            ' here by "なし" with "****" as the path.
            If filePath = "" Then
                filePath = "****"
                fileName = "なし"
            End If
            ' This passes the exe index and -1 for the file index; the file report passes them the
            ' other way round. Only the first three outputs are shown here.
            AppState.TimerInstance.CountLinkedEntries(loop1, -1, total1, single1, double1, single2, double2, total2)
            ''文字列を用意する
            strx2 = "使用回数　　☑チェック " & total1 & " / □未チェック " & single1 & " / 全使用数 " & double1
            If double1 = 0 Then
                strx2 = "使用回数　　**** 未使用 ****"
            End If
            fileData = "格納場所　　" & GetFolderLocationName(filePath)

            ''表示する
            strx = strx & vbCrLf & loop1 + 1 & " : " & fileName & vbCrLf &
                "    " & filePath & vbCrLf &
                "    " & fileData & vbCrLf &
                "    " & strx1 & vbCrLf &
                "    ＥＸＥ種別　" & exeType & vbCrLf &
                "    更新日時　　" & temp1 & vbCrLf &
                "    " & strx2 & vbCrLf
        Next
        ShowReportWindow("", strx)
    End Sub
    ''' <summary>
    ''' Same layout as the exe report for AlternateMenuItems, except that folders are accepted. The
    ''' type line shows the extension, or "フォルダ" for a folder.
    ''' </summary>
    Private Sub BuildFileReport(sender As Object, e As EventArgs) Handles FileReportButton.Click
        '' normal取得
        Dim strx As String = ""
        Dim loop1 As Integer
        Dim filePath As String
        Dim fileName As String
        Dim fileData As String
        Dim temp1 As String
        Dim strx2 As String
        Dim datem As Date
        Dim datef As Date
        Dim extent1 As String
        Dim total1, single1, double1, single2, double2, total2 As Integer
        For loop1 = 0 To AppState.AlternateMenuItems.Length - 1
            filePath = AppState.AlternateMenuItems(loop1).Title
            'ファイル名を求める
            fileName = System.IO.Path.GetFileName(filePath)
            temp1 = "****"
            strx2 = ""
            extent1 = "****"
            fileData = ""
            If System.IO.File.Exists(filePath) = True Then
                datem = System.IO.File.GetLastWriteTime(filePath)
                temp1 = AppState.FileInspectorInstance.FormatDate(datem)
                ' GetExtension includes the dot, e.g. ".txt", and gives an empty string when the
                ' name has none.
                extent1 = System.IO.Path.GetExtension(filePath)
            ElseIf System.IO.Directory.Exists(filePath) = True Then
                datef = System.IO.Directory.GetLastWriteTime(filePath)
                temp1 = AppState.FileInspectorInstance.FormatDate(datef)
                extent1 = "フォルダ"

            Else
                ''ファイルもフォルダも存在しない
                fileName = fileName & "    **** 存在せず ****"
            End If
            If filePath = "" Then
                filePath = "****"
                fileName = "なし"
            End If

            ' Only the last three outputs are used for file entries.
            AppState.TimerInstance.CountLinkedEntries(-1, loop1, total1, single1, double1, single2, double2, total2)
            ''文字列を用意する
            strx2 = "使用回数　　☑チェック " & single2 & " / □未チェック " & double2 & " / 全使用数 " & total2
            If total2 = 0 Then
                strx2 = "使用回数　　**** 未使用 ****"
            End If
            fileData = "格納場所　　" & GetFolderLocationName(filePath)

            ''表示する
            strx = strx & vbCrLf & loop1 + 1 & " : " & fileName & vbCrLf &
                "    " & filePath & vbCrLf &
                "    " & fileData & vbCrLf &
                "    " & extent1 & vbCrLf &
                "    更新日時　　" & temp1 & vbCrLf &
                "    " & strx2 & vbCrLf
        Next
        ShowReportWindow("", strx)
    End Sub
    Private Sub OnIncludeChecked(sender As Object, e As EventArgs) Handles PrintMenuItem.Click
        IncludeChecked = PrintMenuItem.Checked
    End Sub
    ''' <summary>
    ''' IsActive decides both the 前/後 title and which triple of usage counts is shown for each
    ''' schedule rule.
    ''' </summary>
    Private Sub BuildLabelReport(sender As Object, e As EventArgs) Handles LabelReportButton.Click
        '' ラベル取得
        Dim strx As String = ""
        Dim loop1 As Integer
        Dim title As String
        Dim mark As Boolean
        Dim lebel As String
        Dim temp1, temp2 As String
        Dim total1, single1, double1, single2, double2, total2 As Integer
        For loop1 = 0 To AppState.ScheduleRules.Length - 1
            temp2 = ""
            mark = AppState.ScheduleRules(loop1).IsActive
            lebel = AppState.ScheduleRules(loop1).Name
            temp1 = AppState.ScheduleRules(loop1).Comment
            If mark = True Then
                title = "前"
            Else
                title = "後"
            End If
            If temp1 = "" Then
                temp1 = "ラベル    　なし"
            Else
                temp1 = "ラベル　    * " & temp1
                ' When HasDuplicateNames is set, the 1-based index is appended to tell equal
                ' comments apart, e.g. the third rule gives "* name 3".
                If HasDuplicateNames = True Then
                    temp1 = temp1 & " " & loop1 + 1
                End If
            End If

            If lebel = "" Then
                lebel = title & "　なし"
            Else
                lebel = title & "　「" & lebel & "」"
            End If
            ' Both index arguments are the rule's own index. Active rules report the first triple
            ' and the others report the last triple.
            AppState.TimerInstance.CountLinkedCommands(loop1, loop1, total1, single1, double1, single2, double2, total2)

            ''文字列を用意する
            If mark = True Then
                temp2 = "使用回数　　☑チェック " & total1 & " / □未チェック " & single1 & " / 全使用数 " & double1
                If double1 = 0 Then
                    temp2 = "使用回数　　**** 未使用 ****"
                End If
            Else
                temp2 = "使用回数　　☑チェック " & single2 & " / □未チェック " & double2 & " / 全使用数 " & total2
                If total2 = 0 Then
                    temp2 = "使用回数　　**** 未使用 ****"
                End If
            End If
            ''表示する
            strx = strx & vbCrLf & loop1 + 1 & " : " & lebel & vbCrLf &
                "    " & temp1 & vbCrLf &
                "    " & temp2 & vbCrLf
        Next
        ShowReportWindow("", strx)
    End Sub
End Class

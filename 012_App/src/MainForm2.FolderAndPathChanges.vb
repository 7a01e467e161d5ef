' Keeps the paths registered in AppState pointing at real files and folders, and maintains the
' folder where any kind of file is saved. The button handlers let the user register files found in
' that folder, send its unused files to the recycle bin, change an option's label, and repoint one
' registered file, folder or exe. When an item is repointed, each entry in
' AppState.SelectedEntries whose WorkingFolder or Arguments held the old path receives the new
' path before the list is redrawn. DetectMainFolder and UpdatePaths work as a pair: the first
' stores in _detectedFolderName a parent folder shared by at least three registered paths that lie
' outside Application.StartupPath. The second then rebuilds the registered paths under that folder
' onto Application.StartupPath, so DetectMainFolder must run first. VerifyFolderLayout ends the
' process unless the program runs from one of two accepted folder names.
Imports System.IO

Partial Public Class MainForm2
    Inherits Form

    ''' <summary>
    ''' Registers the files in AnyFileSaveFolder that no Title in AlternateMenuItems already
    ''' matches, after asking the user; m counts the unmatched paths and syori counts those
    ''' RegisterItem accepted. The match uses exact, case-sensitive equality of full paths. Example:
    ''' with 5 files, 2 of them registered, m is 3 and the prompt offers 3; if RegisterItem returns
    ''' True for 2 of them, the final message reports 2.
    ''' </summary>
    Private Sub RegisterNewFiles(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles RegisterButton.Click
        Dim mojiratuData() As String
        Dim m As Integer
        ' GetFiles returns the full paths of files directly inside the folder; files in subfolders
        ' are not listed.
        mojiratuData = Directory.GetFiles(AppState.AnyFileSaveFolder)
        m = 0

        If mojiratuData.Length = 0 Then
            showMessageWindow("ファイルなし", "なんでも保存フォルダにはファイルがないので登録できません")
            Exit Sub
        End If

        For i As Integer = 0 To mojiratuData.Length - 1
            Dim Pas As String
            Pas = mojiratuData(i)
            Dim touroku As Boolean = False
            For j As Integer = 0 To AppState.AlternateMenuItems.Length - 1
                Dim aa As String
                aa = AppState.AlternateMenuItems(j).Title
                If Pas = aa Then
                    touroku = True
                    ' Pushing j past its limit ends the inner loop after the first match, because
                    ' For checks j against the bound before each pass.
                    j = 10000
                End If
            Next
            If touroku = True Then
                ' An emptied slot marks the file as already registered, so the registration loop
                ' below skips it.
                mojiratuData(i) = ""
            Else
                m += 1
            End If
        Next

        If m = 0 Then
            showMessageWindow("追加なし", "なんでも保存フォルダのファイルは すでに全て登録されています")
            Exit Sub
        End If

        Dim kakuninMojiretu As String


        kakuninMojiretu = "なんでも保存フォルダに" & m & "個の未登録ファイルがありますが、全て登録しますか"

        ' Answering No leaves everything as it was; only the local array holds the blanked slots.
        If AppState.ShowMessage(kakuninMojiretu, MsgBoxStyle.YesNo) = MsgBoxResult.No Then Exit Sub

        Dim syori As Integer = 0
        For j As Integer = 0 To mojiratuData.Length - 1
            Dim mojiPath As String
            mojiPath = mojiratuData(j)
            If mojiratuData(j) <> "" Then
                ' Only a True result from RegisterItem is counted, so the reported number can be
                ' smaller than m.
                Dim doubleTest As Boolean = RegisterItem(mojiPath)
                If doubleTest = True Then
                    syori += 1
                End If
            End If
        Next
        showMessageWindow("登録完了", syori & "個のファイルを登録しました")
        Exit Sub
    End Sub

    ''' <summary>
    ''' Resets both counters, then calls the DeleteUnusedFiles(String) overload on a folder built
    ''' from Application.StartupPath, not read from AppState.AnyFileSaveFolder. The message chosen
    ''' afterwards depends only on the counter values that call leaves behind.
    ''' </summary>
    Private Sub DeleteUnusedFiles(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles DeleteUnusedButton.Click

        Dim kakunin As String
        kakunin = "「" & "なんでも保存フォルダ" & "」" & "内の未使用未登録" & _
        "ファイルをフォルダ内から削除してゴミ箱に送りますか"
        If AppState.ShowMessage(kakunin, MsgBoxStyle.YesNo) = MsgBoxResult.No Then Exit Sub

        ' The counters are cleared on each click so the report covers only this run.
        _deletedCount = 0
        _failedCount = 0

        Dim folder As String
        folder = Application.StartupPath & "\" & "なんでもFile保存フォルダ"
        DeleteUnusedFiles(folder)

        ' Failures take precedence: when any occur, both counts are shown. Otherwise, zero
        ' deletions gives the nothing-to-delete message.
        If _failedCount > 0 Then
            AppState.ShowInfoMessage(_failedCount & "個のファイルの削除に失敗しました" & vbCrLf & _deletedCount & "個のファイルをゴミ箱へ送ってフォルダ内から削除しました")
        ElseIf _deletedCount = 0 Then
            AppState.ShowInfoMessage("削除できるファイルはありませんでした")
        Else
            AppState.ShowInfoMessage(_deletedCount & "個のファイルをゴミ箱へ送ってフォルダ内から削除しました")
        End If

    End Sub

    ''' <summary>
    ''' When _hideOnMinimize is set, minimizes and then hides the form so it disappears from view;
    ''' otherwise it does nothing.
    ''' </summary>
    Private Sub MinimizeToTray(ByVal sender As Object, ByVal e As System.EventArgs)

        If _hideOnMinimize = True Then
            Me.WindowState = FormWindowState.Minimized
            Me.Hide()
        End If

    End Sub

    ''' <summary>
    ''' Returns at once while AutoSaveEnabled is True. Otherwise it hides the form as MinimizeToTray
    ''' does and then repaints the four panels, even when the form was just hidden.
    ''' </summary>
    Private Sub HideAndRefreshPanels(ByVal sender As Object, ByVal e As System.EventArgs)

        If AppState.AutoSaveEnabled = True Then Exit Sub

        If _hideOnMinimize = True Then
            Me.WindowState = FormWindowState.Minimized
            Me.Hide()
        End If


        HeaderPanel.Refresh()
        ListPanel.Refresh()
        PictureBoxRec.Refresh()
        DetailPanel.Refresh()

        Exit Sub

    End Sub

    ' MenuItem152 is the option menu's item beside its label box (SearchTextBox), which
    ' UpdateLabelColors disables while the label is unchanged.
    Private Sub OnNameTextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles ApplyNameButton.Click, MenuItem152.Click

        Dim mojihensu As String
        mojihensu = SearchTextBox.Text
        ' The label is the option's Comment, as the option menu and the duplicate check read it.
        ' An unchanged label returns to view 1 without setting _pendingSave or touching the
        ' entries.
        If AppState.ScheduleRules(AppState.SnapX).Comment = mojihensu Then
            SwitchView(1)
            Exit Sub
        End If
        Dim moji As Integer
        ' Len and Mid are 1-based, so a label of 10 or more characters keeps only its first 10.
        ' For example, a 12-character label is cut to 10, and one of exactly 10 is unchanged.
        moji = Len(mojihensu)

        If moji >= 10 Then
            mojihensu = Mid(mojihensu, 1, 10)
        End If

        ' The label is stored after truncation, so the rule's Comment and the entries below all
        ' receive the same shortened text.
        AppState.ScheduleRules(AppState.SnapX).Comment = mojihensu
        ' Marks the rules as changed so they are saved later; the unchanged-label path above never
        ' sets this flag.
        _pendingSave = True

        ' A rule is either a before or an after option, so only the matching index, label field
        ' (Description or Label, as RefreshEntries2 fills them) and text box of each entry are
        ' updated.
        Dim exeKanshi As Boolean
        exeKanshi = AppState.ScheduleRules(AppState.SnapX).IsActive
        For i As Integer = 0 To AppState.SelectedEntries.Length - 1
            If exeKanshi = True Then
                If AppState.SnapX = AppState.SelectedEntries(i).PositionX Then
                    AppState.SelectedEntries(i).Description = mojihensu
                    ' The text box is overwritten on each match, but every match writes the same
                    ' value, so the result does not depend on how many entries match.
                    SecondTextBox.Text = mojihensu
                End If
            Else
                If AppState.SnapX = AppState.SelectedEntries(i).PositionY Then
                    AppState.SelectedEntries(i).Label = mojihensu
                    FirstTextBox.Text = mojihensu
                End If
            End If
        Next
        ' The duplicate check runs only after the rule and entries carry the new label.
        ' RefreshEntries2 then rebuilds from those updated fields before the repaint.
        CheckDuplicateNames()
        RefreshEntries2()
        PictureBoxRec.Refresh()
        DetailPanel.Refresh()

        ' A changed label resumes playback and switches to view 0, whereas an unchanged label goes
        ' to view 1 without resuming.
        ResumePlayback()
        SwitchView(0)
    End Sub

    ''' <summary>
    ''' Startup check: returns only when the startup folder's own name, lower-cased, is "debug" or
    ''' "起動時刻管理". For any other name it first tests for three required subfolders and calls
    ''' ForceExitApplication if any is missing; in every case it then shows the renamed-folder
    ''' message and stops the process with End.
    ''' </summary>
    Private Sub VerifyFolderLayout()

        Dim simpasu As String = Application.StartupPath
        Dim simpasuName As String
        simpasuName = Path.GetFileName(simpasu)
        ' Lower-casing makes the comparison case-insensitive, so "Debug" also matches.
        simpasuName = simpasuName.ToLower

        If simpasuName = "debug" Or simpasuName = "起動時刻管理" Then
            Exit Sub
        End If

        ' takanen stays True only when all three subfolders exist under the startup path.
        Dim takanen As Boolean = True
        Dim simFold As String = simpasu & "\使用Files"
        If System.IO.Directory.Exists(simFold) = False Then
            takanen = False
        End If
        simFold = simpasu & "\exe色々"
        If System.IO.Directory.Exists(simFold) = False Then
            takanen = False
        End If

        simFold = simpasu & "\説明書"
        If System.IO.Directory.Exists(simFold) = False Then
            takanen = False
        End If

        If takanen = False Then
            simFold = System.Windows.Forms.Application.ExecutablePath
            simFold = Path.GetFileName(simFold)
            AppState.ShowInfoMessage(simFold & " プログラム単体では実行できません")
            ForceExitApplication()
        End If

        ' End terminates the process immediately, without running further form events.
        AppState.ShowInfoMessage("プログラム格納フォルダ名が変更されています" & vbCrLf & _
                   "この状態だとファイルが正常に読み込めない場合があるので強制終了します" & vbCrLf & vbCrLf & _
                   "プログラムのフォルダ名をダウンロード・解凍後のフォルダに戻してから再実行して下さい" & vbCrLf & _
                   "解凍フォルダはダウンロードフォルダだけでなく、" & vbCrLf & _
                   "同一アカウント内ならマイドキュメントフォルダなどに丸ごと移動しても、" & vbCrLf & _
                   "プログラムが起動時にに自動修正して正常に動かすことができます")
        End

    End Sub

    ''' <summary>
    ''' Repoints the AlternateMenuItems item at DragStartX. A file is replaced through the file
    ''' dialog and a folder through the folder dialog, and the new item must have the same name,
    ''' case-insensitive. Each rejection jumps back to the label and reopens the dialog; only
    ''' Cancel, or a choice that does not exist, leaves without changes. After that, every entry
    ''' whose WorkingFolder equals the old path takes the new one.
    ''' </summary>
    Private Sub ChangeFilePath(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles ChangeFileButton.Click


        Dim honMojiretu As String
        honMojiretu = AppState.AlternateMenuItems(AppState.DragStartX).Title
        Dim honMojiretuExe As String
        honMojiretuExe = Path.GetExtension(honMojiretu)
        Dim honFile As String = ""
        Dim honChange As String
        honChange = Path.GetFileName(honMojiretu)
        ' The choice depends only on the extension. "C:\a\b.txt" gives ".txt" and goes to the file
        ' branch; "C:\a\data" gives "" and goes to the folder branch, as does any title without an
        ' extension.
        If honMojiretuExe <> "" Then
            Dim done, ossan As String
            Dim honOssanname As String

Ossanyari:
            ' Only the last folder name of the old path is kept, placed under StartupPath. For
            ' example, "D:\old\使用Files\a.txt" opens the dialog at StartupPath\使用Files.
            done = Path.GetDirectoryName(honMojiretu)
            honOssanname = Path.GetFileName(done)
            FileOpenDialog.InitialDirectory = Application.StartupPath & "\" & honOssanname
            FileOpenDialog.FileName = honChange
            ' The filter pattern is the exact file name, so the dialog lists only files with that
            ' name.
            FileOpenDialog.Filter = "同一ファイル |" & honChange

            If FileOpenDialog.ShowDialog() = DialogResult.Cancel Then
                Exit Sub
            Else
                honFile = FileOpenDialog.FileName
            End If

            ' A chosen path that does not exist ends the handler silently, without any change.
            If System.IO.File.Exists(honFile) Then
                ossan = Path.GetFileName(honFile)
                If honChange.ToLower <> ossan.ToLower Then
                    Dim otimeMojiretu As String
                    otimeMojiretu = "ファイル名は 「" & honChange & "」 と同じ名前を選択して下さい"
                    AppState.ShowInfoMessage(otimeMojiretu)
                    GoTo Ossanyari
                End If
            Else
                Exit Sub
            End If

            ' The duplicate check covers every title, including this item's own. Picking the path
            ' that is already registered is therefore rejected too, and the dialog reopens.
            Dim ossandonaiFile As Boolean = False
            For i As Integer = 0 To AppState.AlternateMenuItems.Length - 1
                Dim aa As String
                aa = AppState.AlternateMenuItems(i).Title
                If aa <> "" Then
                    If aa.ToLower = honFile.ToLower Then
                        ossandonaiFile = True
                        i = 10000
                    End If
                End If
            Next

            If ossandonaiFile = True Then
                AppState.ShowInfoMessage("選択ファイル名のパスと同一のパスのファイルがすでに登録されていて登録できません" & _
                           vbCrLf & _
                            "異なるパスの同じファイルを選択して下さい")
                GoTo Ossanyari
            End If


            AppState.AlternateMenuItems(AppState.DragStartX).IsFolder = False
        Else
            Dim honFolderName As String
            honFolderName = Path.GetFileName(honMojiretu)
Foldo:
            ' A folder named "debug" or "起動時刻管理" is the program folder itself, so the dialog
            ' starts at StartupPath instead of a subfolder.
            If honFolderName.ToLower = "debug" Or honFolderName.ToLower = "起動時刻管理" Then
                FolderDialog.SelectedPath = System.Windows.Forms.Application.StartupPath
            Else
                FolderDialog.SelectedPath = Application.StartupPath & "\" & honFolderName
            End If
            If FolderDialog.ShowDialog() = DialogResult.Cancel Then
                Exit Sub
            Else
                honFile = FolderDialog.SelectedPath
            End If

            If System.IO.Directory.Exists(honFile) = True Then
                Dim ossan As String
                ossan = Path.GetFileName(honFile)
                If honFolderName.ToLower <> ossan.ToLower Then
                    Dim otimeMojiretu As String
                    otimeMojiretu = "フォルダ名は 「" & honFolderName & "」 と同じ名前を選択して下さい"
                    AppState.ShowInfoMessage(otimeMojiretu)
                    GoTo Foldo
                End If
            Else
                Exit Sub
            End If

            Dim ossandonaiFile As Boolean = False
            For i As Integer = 0 To AppState.AlternateMenuItems.Length - 1
                Dim aa As String
                aa = AppState.AlternateMenuItems(i).Title
                If aa <> "" Then
                    If aa.ToLower = honFile.ToLower Then
                        ossandonaiFile = True
                        i = 10000
                    End If
                End If
            Next

            If ossandonaiFile = True Then
                AppState.ShowInfoMessage("選択ファイル名のパスと同一のパスのファイルがすでに登録されていて登録できません" & _
                           vbCrLf & _
                            "異なるパスの同じファイルを選択して下さい")
                GoTo Foldo
            End If
            AppState.AlternateMenuItems(AppState.DragStartX).IsFolder = True
        End If

        ' The panel stays disabled while titles and entries are rewritten, and is enabled again
        ' only after the icons are reloaded and the list is repainted.
        ContentPanel.Enabled = False

        AppState.AlternateMenuItems(AppState.DragStartX).Title = honFile


        For j As Integer = 0 To AppState.SelectedEntries.Length - 1
            Dim korekaetaFoldaNameOriginalPath As String

            korekaetaFoldaNameOriginalPath = AppState.SelectedEntries(j).WorkingFolder
            ' Only an exact, case-sensitive match with the old full path is rewritten.
            If korekaetaFoldaNameOriginalPath = honMojiretu Then
                AppState.SelectedEntries(j).WorkingFolder = honFile
            End If
        Next

        ' This file path resets entry states, whereas ChangeExePath calls RefreshEntries at the
        ' same point.
        ResetEntryStates()
        AppState.TimerInstance.ReloadIcons()
        ListPanel.Refresh()
        ContentPanel.Enabled = True


    End Sub

    ''' <summary>
    ''' Repoints the MenuItems item at ClickCount through the exe dialog. It uses the same
    ''' reopen-until-valid GoTo loop as the file branch of ChangeFilePath: the same name is
    ''' required, and a path that is already registered is refused, including the item's own current
    ''' path. Entries whose Arguments held the old path exactly take the new path.
    ''' </summary>
    Private Sub ChangeExePath(ByVal sender As Object, ByVal e As EventArgs) _
        Handles ChangeExeButton.Click

        Dim honMojiretu As String
        honMojiretu = AppState.MenuItems(AppState.ClickCount).Title
        Dim honMojiretuExe As String
        honMojiretuExe = Path.GetExtension(honMojiretu)
        Dim honFile As String = ""
        Dim honChange As String
        honChange = Path.GetFileName(honMojiretu)
        If honMojiretuExe <> "" Then
            Dim done, ossan As String
            Dim honOssanname As String

Ossanyari:
            done = Path.GetDirectoryName(honMojiretu)
            honOssanname = Path.GetFileName(done)
            ExeOpenDialog.InitialDirectory = Application.StartupPath & "\" & honOssanname
            ExeOpenDialog.FileName = honChange
            ExeOpenDialog.Filter = "同一ファイル |" & honChange

            If ExeOpenDialog.ShowDialog() = DialogResult.Cancel Then
                Exit Sub
            Else
                honFile = ExeOpenDialog.FileName
            End If

            If System.IO.File.Exists(honFile) Then
                ossan = Path.GetFileName(honFile)
                If honChange.ToLower <> ossan.ToLower Then
                    Dim otimeMojiretu As String
                    otimeMojiretu = "EXEファイル名は 「" & honChange & "」 と同じ名前を選択して下さい"
                    AppState.ShowInfoMessage(otimeMojiretu)
                    GoTo Ossanyari
                End If
            Else
                Exit Sub
            End If

            Dim ossandonaiFile As Boolean = False
            ' Compares case-insensitively against every MenuItems title, so the currently
            ' registered path counts as a duplicate as well.
            For i As Integer = 0 To AppState.MenuItems.Length - 1
                Dim aa As String
                aa = AppState.MenuItems(i).Title
                If aa <> "" Then
                    If aa.ToLower = honFile.ToLower Then
                        ossandonaiFile = True
                        i = 10000
                    End If
                End If
            Next

            If ossandonaiFile = True Then
                AppState.ShowInfoMessage("選択EXEファイル名のパスと同一のパスのEXEがすでに登録されていて登録できません" & _
                           vbCrLf & _
                            "異なるパスの同じEXEを選択して下さい")
                GoTo Ossanyari
            End If
        End If

        ' The panel is disabled while the title and entry arguments change, and re-enabled after
        ' the refresh.
        ContentPanel.Enabled = False

        AppState.MenuItems(AppState.ClickCount).Title = honFile

        For j As Integer = 0 To AppState.SelectedEntries.Length - 1
            Dim korekaetaFoldaNameOriginalPath As String

            korekaetaFoldaNameOriginalPath = AppState.SelectedEntries(j).Arguments
            If korekaetaFoldaNameOriginalPath = honMojiretu Then
                AppState.SelectedEntries(j).Arguments = honFile
            End If
        Next

        RefreshEntries()
        AppState.TimerInstance.ReloadIcons()
        ListPanel.Refresh()
        ContentPanel.Enabled = True


    End Sub

    ''' <summary>
    ''' Collects registered paths outside the program folder: exe titles in a parent folder named
    ''' "exe色々" (compared upper-cased) and file titles in one named "使用Files" (exact case). It
    ''' groups them by grandparent folder, case-insensitive, and returns the group shared by the
    ''' most paths. The result is returned, and stored in _detectedFolderName, only when at least
    ''' three paths share that group; otherwise it returns "".
    ''' </summary>
    Private Function DetectMainFolder() As String

        Dim movapa2 As String
        movapa2 = Application.StartupPath

        Dim kaisu As Integer
        Dim harimoji() As String
        ReDim harimoji(0)
        Dim h As Integer = 0
        Dim k As Integer = 0
        kaisu = -1
        For i As Integer = 0 To AppState.MenuItems.Length - 1
            Dim shwsi As String
            shwsi = AppState.MenuItems(i).Title
            If shwsi <> "" Then
                shwsi = Path.GetDirectoryName(shwsi)
                Dim zihensima As String
                zihensima = Path.GetFileName(shwsi)
                If zihensima.ToUpper = "EXE色々" Then
                    ' Paths already in StartupPath's own subfolder are skipped, since they need no
                    ' relocation.
                    If (movapa2 & "\exe色々").ToLower <> shwsi.ToLower Then
                        kaisu = kaisu + 1
                        ReDim Preserve harimoji(kaisu)
                        harimoji(kaisu) = AppState.MenuItems(i).Title
                        h = h + 1
                    End If
                End If
            End If
        Next
        For j As Integer = 0 To AppState.AlternateMenuItems.Length - 1
            Dim shwsi As String = AppState.AlternateMenuItems(j).Title
            If shwsi <> "" Then
                shwsi = Path.GetDirectoryName(shwsi)
                Dim zihensima As String
                zihensima = Path.GetFileName(shwsi)
                If zihensima = "使用Files" Then
                    If (movapa2 & "\使用files").ToLower <> shwsi.ToLower Then
                        kaisu = kaisu + 1
                        ReDim Preserve harimoji(kaisu)
                        harimoji(kaisu) = AppState.AlternateMenuItems(j).Title
                        k = k + 1
                    End If
                End If
            End If
        Next

        ' harimoji begins as one empty slot, so a length of 1 means at most one path was
        ' collected; continuing requires at least two.
        If harimoji.Length <= 1 Then
            Return ""
        End If

        Dim miwaketanka() As Integer
        Dim honMiwakestka() As String
        ReDim miwaketanka(harimoji.Length - 1)
        ReDim honMiwakestka(0)
        Dim zennobia As Integer
        Dim simMonji As String
        zennobia = 0
        ' Two GetDirectoryName calls give the grandparent. For example,
        ' "D:\old\App\exe色々\tool.exe" becomes "D:\old\App".
        simMonji = Path.GetDirectoryName(harimoji(0))
        simMonji = Path.GetDirectoryName(simMonji)
        honMiwakestka(0) = simMonji
        If kaisu >= 1 Then
            For ho As Integer = 1 To harimoji.Length - 1
                Dim jimonji As String
                jimonji = harimoji(ho)
                jimonji = Path.GetDirectoryName(jimonji)
                jimonji = Path.GetDirectoryName(jimonji)
                Dim sakaussui As Boolean = False
                ' The group list holds each grandparent once, compared case-insensitively, in the
                ' order first seen: exe titles first, then file titles.
                For ka As Integer = 0 To honMiwakestka.Length - 1
                    Dim hmona As String = honMiwakestka(ka)
                    If jimonji.ToLower = hmona.ToLower Then
                        sakaussui = True
                        ka = 10000
                    End If
                Next
                If sakaussui = False Then
                    zennobia = zennobia + 1
                    ReDim Preserve honMiwakestka(zennobia)
                    honMiwakestka(zennobia) = jimonji
                End If
            Next

            ' Resized to one counter per distinct group; each counter becomes the number of
            ' collected paths under that grandparent.
            ReDim miwaketanka(honMiwakestka.Length - 1)
            For hm As Integer = 0 To honMiwakestka.Length - 1
                Dim hasai As String = honMiwakestka(hm)
                For ha As Integer = 0 To harimoji.Length - 1
                    Dim jimonji As String
                    jimonji = harimoji(ha)
                    jimonji = Path.GetDirectoryName(jimonji)
                    jimonji = Path.GetDirectoryName(jimonji)
                    If hasai.ToLower = jimonji.ToLower Then
                        miwaketanka(hm) += 1
                    End If
                Next
            Next

            Dim bekasizumu As Integer
            Dim bekasizumuname As Integer
            '最大個数を調べる　
            bekasizumuname = -1
            bekasizumu = -1
            For ha As Integer = 0 To miwaketanka.Length - 1

                ' The strict > keeps the first group on a tie, so an earlier group wins when two
                ' counts are equal.
                If miwaketanka(ha) > bekasizumu Then
                    bekasizumu = miwaketanka(ha)
                    bekasizumuname = ha
                End If

            Next

            ' Example: three paths under "D:\old\App" and one under "E:\x" give counts 3 and 1, so
            ' "D:\old\App" is returned. A top count of 2 returns "" and leaves _detectedFolderName
            ' as it was.
            If bekasizumu >= 3 Then
                _detectedFolderName = honMiwakestka(bekasizumuname)
                Return honMiwakestka(bekasizumuname)
            End If

        End If
        Return ""
    End Function

    ''' <summary>
    ''' Rebuilds the registered paths under _detectedFolderName onto Application.StartupPath.
    ''' "normalfile" handles AlternateMenuItems and "exe" handles MenuItems, compared
    ''' case-insensitively; any other argument changes nothing.
    ''' </summary>
    Private Sub UpdatePaths(ByVal dotutikuzure As String)

        If _detectedFolderName = "" Then Exit Sub
        Dim movapa2 As String
        movapa2 = Application.StartupPath

        If dotutikuzure.ToLower = "normalfile" Then
            For j As Integer = 0 To AppState.AlternateMenuItems.Length - 1
                Dim shwsi As String
                shwsi = AppState.AlternateMenuItems(j).Title
                Dim unnanyoKensaku As Boolean = False
                If shwsi <> "" Then
                    Dim zikaku As String
                    Dim zihensima As String
                    ' Mid returns fewer characters when the title is shorter, so the length test
                    ' guards the prefix match, which ignores case.
                    zikaku = Mid(shwsi, 1, Len(_detectedFolderName))
                    If Len(shwsi) >= Len(_detectedFolderName) Then
                        If zikaku.ToLower = _detectedFolderName.ToLower Then
                            unnanyoKensaku = True
                        End If
                    End If

                    If unnanyoKensaku = True Then
                        ' A title that is itself the leading part of StartupPath, compared with
                        ' exact case, is left unchanged.
                        If Len(movapa2) >= Len(shwsi) Then
                            zikaku = Mid(movapa2, 1, Len(shwsi))
                            If zikaku = shwsi Then
                                Continue For
                            End If
                        Else
                            zikaku = Mid(shwsi, 1, Len(movapa2))
                            If zikaku = shwsi Then
                                Continue For
                            End If
                        End If
                        zihensima = Path.GetFileName(shwsi)
                        Dim osanhero As String
                        Dim hahahensoum As String
                        ' Walks upward, prepending each folder name, until it meets a folder named
                        ' "debug" or "起動時刻管理" or the remaining path is 3 characters or fewer, such
                        ' as "D:\". For example, "D:\old\起動時刻管理\使用Files\a.txt" becomes
                        ' StartupPath\使用Files\a.txt.
                        osanhero = Path.GetDirectoryName(shwsi)
                        hahahensoum = ""
                        Do
                            Dim perui As String
                            perui = Path.GetFileName(osanhero)
                            If perui.ToLower <> "debug" And perui.ToLower <> "起動時刻管理" Then
                                hahahensoum = perui & "\" & hahahensoum
                                osanhero = Path.GetDirectoryName(osanhero)
                            Else
                                Exit Do
                            End If
                            If Len(osanhero) <= 3 Then
                                Exit Do
                            End If
                        Loop

                        Dim noribaseizituNopasu As String
                        noribaseizituNopasu = movapa2 & "\" & hahahensoum & zihensima
                        ' A title whose own name is one of the two program-folder names maps to
                        ' StartupPath itself.
                        If zihensima.ToLower = "debug" Or zihensima.ToLower = "起動時刻管理" Then
                            noribaseizituNopasu = movapa2
                        End If

                        Dim paszon As String
                        paszon = "なし"
                        ' A rebuilt file title is kept when a file or a folder exists at the new
                        ' path; otherwise the old title stays. paszon only records which case
                        ' applied.
                        If System.IO.File.Exists(noribaseizituNopasu) Then
                            paszon = "Fileあり"
                        ElseIf System.IO.Directory.Exists(noribaseizituNopasu) Then
                            paszon = "Foldaあり"
                        Else
                            Continue For
                        End If

                        AppState.AlternateMenuItems(j).Title = noribaseizituNopasu
                    End If
                End If
            Next
        End If

        If dotutikuzure.ToLower = "exe" Then
            For j As Integer = 0 To AppState.MenuItems.Length - 1
                Dim shwsi As String
                shwsi = AppState.MenuItems(j).Title
                Dim unnanyoKensaku As Boolean = False
                If shwsi <> "" Then
                    Dim zikaku As String
                    Dim zihensima As String
                    zikaku = Mid(shwsi, 1, Len(_detectedFolderName))
                    If Len(shwsi) >= Len(_detectedFolderName) Then
                        If zikaku.ToLower = _detectedFolderName.ToLower Then
                            unnanyoKensaku = True
                        End If
                    End If

                    If unnanyoKensaku = True Then
                        If Len(movapa2) >= Len(shwsi) Then
                            zikaku = Mid(movapa2, 1, Len(shwsi))
                            If zikaku = shwsi Then
                                Continue For
                            End If
                        Else
                            zikaku = Mid(shwsi, 1, Len(movapa2))
                            If zikaku = shwsi Then
                                Continue For
                            End If
                        End If
                        zihensima = Path.GetFileName(shwsi)
                        Dim osanhero As String
                        Dim hahahensoum As String
                        osanhero = Path.GetDirectoryName(shwsi)
                        hahahensoum = ""
                        Do
                            Dim perui As String
                            perui = Path.GetFileName(osanhero)
                            If perui.ToLower <> "debug" And perui.ToLower <> "起動時刻管理" Then
                                hahahensoum = perui & "\" & hahahensoum
                                osanhero = Path.GetDirectoryName(osanhero)
                            Else
                                Exit Do
                            End If
                            If Len(osanhero) <= 3 Then
                                Exit Do
                            End If
                        Loop

                        Dim noribaseizituNopasu As String
                        noribaseizituNopasu = movapa2 & "\" & hahahensoum & zihensima
                        If zihensima.ToLower = "debug" Or zihensima.ToLower = "起動時刻管理" Then
                            noribaseizituNopasu = movapa2
                        End If

                        Dim paszon As String
                        paszon = "なし"
                        ' For exe titles, only an existing file at the rebuilt path replaces the
                        ' old title; a folder there does not count.
                        If System.IO.File.Exists(noribaseizituNopasu) Then
                            paszon = "Fileあり"
                            AppState.MenuItems(j).Title = noribaseizituNopasu
                        End If

                    End If
                End If
            Next
        End If

    End Sub

End Class

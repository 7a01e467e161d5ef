' Checks and then applies the links between recorded executions and the exe, file and option lists
' held in AppState, for two wizard buttons. CheckCompletion reloads the grids into AppState. When
' every exe and file resolves, it writes a ready marker file and, for PcRole 1, enables
' BuildRecordsButton. BuildRecords maps each backup execution record to an exe path, a file path
' and two switches through staged lookups, and stops at the first record that fails; on a full
' pass it enables merging and calls OnMergeClick. The Add helpers fold backup lists into the
' current lists, append counts to Report and set MissingEntryFlag when a listed path no longer
' exists.
Partial Public Class MainForm
    Inherits Form

#Region "設定補正外部"
    ''' <summary>
    ''' Refreshes AppState in a fixed order (folders, exe and file entries, ResolveExeList,
    ''' LoadLinkStatus) so that AllExesResolved and AllFilesResolved describe the current grid
    ''' contents when they are tested. When RecordInfoFolder is missing, nothing is reloaded and no
    ''' button state changes.
    ''' </summary>
    Private Sub CheckCompletion(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckCompletionButton.Click

        'フォルダが存在しない場合は何もしない
        If System.IO.Directory.Exists(AppState.RecordInfoFolder) = False Then
            Exit Sub
        End If

        'ファイルフォルダの存在確認
        Call EnsureFolders()
        'Gridの情報を設定の中に戻す
        Call LoadExeEntries()
        Call LoadFileEntries()
        'メイン設定を補正
        Call ResolveExeList()
        '表示を失効
        Call LoadLinkStatus()

        '接続確認
        Dim fileExist As Boolean = False

        ' Both flags were just set by the refresh above. If either is False, the wizard returns to
        ' CheckPage and only the shared button reset at the end of the method runs.
        If AppState.AllExesResolved = True And AppState.AllFilesResolved = True Then
            Microsoft.VisualBasic.MsgBox("File,Exeファイルの繋がり設定は完了しました")
            ' fileExist does not mean a file exists here: it decides whether BuildRecordsButton is
            ' enabled, and only PcRole 1 sets it.
            If AppState.PcRole = 1 Then
                fileExist = True
            End If

            'File,Exeの一式準備完了TXT出力
            If Not System.IO.Directory.Exists(AppState.RecordFolder) Then
                System.IO.Directory.CreateDirectory(AppState.RecordFolder)
            End If
            ' The marker file sits directly inside RecordFolder, which is created just above if
            ' needed; its name comes from ExeAndFileReadyName.
            Dim buf As String = AppState.RecordFolder & "\" & AppState.ExeAndFileReadyName
            Dim i As Integer
            i = FreeFile()
            ' OpenMode.Output creates the file or truncates an existing one, so repeated
            ' successful checks leave a single line rather than appending. The number from
            ' FreeFile is released again by FileClose.
            FileOpen(i, buf, OpenMode.Output, OpenAccess.Default, OpenShare.Default, -1)
            PrintLine(i, "File,Exe の一式準備完了")
            FileClose(i)

            SetStepMessage(13)

            ' Only PcRole 1 enables the record page, yet the tab below is selected for every role.
            If AppState.PcRole = 1 Then
                RecordAddPage.Enabled = True
            End If
            'タブ選択
            WizardTabs.SelectedTab = RecordAddPage
            PlayStepSound(0)
        Else
            ' ExeMode only changes the wording of the failure message; the outcome is the same in
            ' both cases.
            If ExeMode = False Then
                MsgBox("ファイルのコピー・繋がり設定は不完全です")
            Else
                MsgBox("ファイル・ＥＸＥの繋がり設定は不完全です")

            End If

            WizardTabs.SelectedTab = CheckPage
        End If

        ' fileExist stays False on failure, so BuildRecordsButton is enabled only after success with
        ' PcRole = 1. FinalSetButton and MergeRecordsButton are always disabled here.
        BuildRecordsButton.Enabled = fileExist
        FinalSetButton.Enabled = False
        MergeRecordsButton.Enabled = False

    End Sub
#End Region


#Region "設定補正"
    ''' <summary>
    ''' Reloads every grid and list into AppState, then resolves each backup execution record in
    ''' turn: first the exe, then the file, then the main and sub option labels. Each lookup falls
    ''' through several stages until one gives an existing path. The first record that fails shows a
    ''' message and jumps to end200. A pass over all records, including an empty array, enables
    ''' merging and calls OnMergeClick.
    ''' </summary>
    Private Sub BuildRecords(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BuildRecordsButton.Click


        'GridViewの設定を反映
        Call LoadExeList()
        Call LoadNormalList()

        'テキストボックスの回復
        Call LoadSwitchList()


        'Gridの情報を設定の中に戻す
        'exe
        Call LoadExeEntries()
        'file
        Call LoadFileEntries()
        'opt
        Call LoadLabelEntries()


        'Defaultパスをファイル名の設定に変換
        Call LoadItemEntries()
        '抜け読み込みカウンター
        Call LoadComputerState()


        'メイン設定を補正
        Call ResolveExeList()
        '表示を更新
        Call LoadLinkStatus()


        Dim i As Integer = 0
        Dim j As Integer
        Dim k As Integer
        Dim targetExe As String
        Dim targetFile As String
        Dim optLabel As String
        Dim optLabelQ As String
        Dim exePath As String
        Dim filePath As String
        Dim optPath As String
        Dim optPathQ As String
        Dim listText As String
        Dim logText As String
        Dim buf2 As String
        Dim buf3 As String
        Dim buf4 As String
        Dim buf5 As String
        Dim buf6 As String
        Dim buf7 As String
        Dim buf8 As String
        Dim buf9 As String
        Dim ps2 As String
        Dim ps3 As String
        Dim optFlag As Boolean
        Dim fileExist As Boolean

        'フルパスを検索後の探索までの処理します。

        For i = 0 To AppState.BackupExecutionRecords.Length - 1

            ' FrontSwitch is used as the main option label and BackSwitch as the sub option label
            ' in the option lookups below.
            targetExe = AppState.BackupExecutionRecords(i).ExePath
            targetFile = AppState.BackupExecutionRecords(i).FilePath
            optLabel = AppState.BackupExecutionRecords(i).FrontSwitch
            optLabelQ = AppState.BackupExecutionRecords(i).BackSwitch

            ' The paths are cleared for each record so that a value found for an earlier record
            ' cannot pass this record's existence checks.
            exePath = ""
            filePath = ""
            optPath = ""
            optPathQ = ""

            ' From here on, fileExist means "still unresolved": each stage runs only while it is
            ' True, and a match sets it False.
            fileExist = True


            'EXE名(ファイル名.拡張子)がある場合 fullPath取得
            For j = 0 To AppState.BackupProgramItems.Length - 1
                ' Stage 1 compares the registered exe name, ignoring case, with each backup item's
                ' FileName and takes that item's Description as the full path. For example,
                ' "Viewer.EXE" matches FileName "viewer.exe".
                buf7 = AppState.BackupProgramItems(j).FileName
                If targetExe <> "" And buf7 <> "" Then
                    If targetExe.ToLower = buf7.ToLower Then
                        exePath = AppState.BackupProgramItems(j).Description    'EXE FullPath
                        fileExist = False
                        ' Setting the loop index past the bound makes Next end the loop at the
                        ' first match (for arrays of up to 10000 entries).
                        j = 10000
                    End If
                ElseIf targetExe = "" And buf7 = "" Then
                    'item名(.拡張子)がない 重複もない場合 空白で通す
                    fileExist = False
                    j = 10000
                End If

            Next

            If targetExe <> "" Then
                'EXE名の登録があるのにPathに存在しないexeがある場合BINから探してみる
                If System.IO.File.Exists(exePath) = False Then
                    fileExist = True
                End If
            End If


            If fileExist = True Then
                ' Stage 2 matches by bare file name and then requires that TryResolveAppFolder
                ' gives the same folder for both paths, ignoring case. The trailing space is added
                ' to both sides, so it does not change equality.
                buf8 = System.IO.Path.GetFileName(targetExe) & " "
                buf9 = ""
                If TryResolveAppFolder(targetExe, buf9) = True Then
                    For j = 0 To AppState.BackupProgramItems.Length - 1
                        buf3 = AppState.BackupProgramItems(j).Description
                        buf2 = System.IO.Path.GetFileName(buf3) & " "

                        If buf2.ToLower = buf8.ToLower Then
                            'item名(.拡張子)があればFullPathを比較してみる
                            buf4 = ""
                            If TryResolveAppFolder(buf3, buf4) = True Then
                                'Pathが同じならば通す
                                If buf4.ToLower = buf9.ToLower Then
                                    exePath = AppState.BackupProgramItems(j).Description    'EXE FullPath
                                    fileExist = False
                                    j = 10000

                                ElseIf targetExe = "" And buf3 = "" Then
                                    'item名(.拡張子)がない 重複もない場合 空白で通す
                                    j = 10000
                                    fileExist = False
                                End If
                            End If
                        End If

                    Next
                End If
            End If

            If targetExe <> "" Then
                'EXE名の登録があるのにPathに存在しないexeがある場合BINから探してみる
                If System.IO.File.Exists(exePath) = False Then
                    fileExist = True
                End If
            End If

            If fileExist = True Then
                '名前が同じならOK これが最終的な判断になるかも
                For j = 0 To AppState.BackupProgramItems.Length - 1
                    ' Stage 3 compares the registered exe name directly with the full Description
                    ' path, ignoring case.
                    buf3 = AppState.BackupProgramItems(j).Description
                    If targetExe <> "" And buf3 <> "" Then
                        If targetExe.ToLower = buf3.ToLower Then
                            exePath = AppState.BackupProgramItems(j).Description    'EXE FullPath
                            fileExist = False
                            j = 10000
                        End If
                    ElseIf targetExe = "" And buf3 = "" Then
                        fileExist = False
                        j = 10000
                    End If

                Next

            End If

            If targetExe <> "" Then
                'EXE名の登録があるのにPathに存在しないexeがある場合BINから探してみる
                If System.IO.File.Exists(exePath) = False Then
                    fileExist = True
                End If
            End If

            If fileExist = True Then
                'defaultで同じならOK
                For k = 0 To AppState.ProgramItems.Length - 1
                    ' Stage 4 falls back to the current ProgramItems list. Its FileName holds the
                    ' full path (AddExeEntries stores Description there), so that value becomes
                    ' exePath.
                    buf4 = AppState.ProgramItems(k).FileName
                    If targetExe <> "" And buf4 <> "" Then
                        If targetExe.ToLower = buf4.ToLower Then
                            exePath = AppState.ProgramItems(k).FileName    'EXE FullPath
                            fileExist = False
                            k = 10000
                        End If
                    ElseIf targetExe = "" And buf4 = "" Then
                        fileExist = False
                        k = 10000
                    End If

                Next

            End If

            If targetExe <> "" Then
                'EXE名の登録があるのにPathに存在しないexeがある場合BINから探してみる
                If System.IO.File.Exists(exePath) = False Then
                    fileExist = True
                End If
            End If


            If fileExist = True Then
                ' Shows the record index with the registered name and the last candidate path.
                ' Records before this index have already received their mapped values.
                Microsoft.VisualBasic.MsgBox("n = " & CStr(i) & vbCrLf & "前 " & targetExe & vbCrLf & "後 " & exePath & vbCrLf & "存在しないExeファイルが登録されています")
                GoTo end200
            End If

            'ここからはファイル

            listText = ""
            logText = ""
            'BINの探索

            fileExist = True
            For k = 0 To AppState.BackupFileItems.Length - 1
                ps2 = AppState.BackupFileItems(k).FileName
                ' Names are appended until a match ends the loop, so on failure the list holds
                ' every backup FileName.
                listText = listText & ps2 & vbCrLf
                If targetFile <> "" And ps2 <> "" Then
                    If targetFile.ToLower = ps2.ToLower Then
                        filePath = AppState.BackupFileItems(k).Description    'FILE FullPath
                        fileExist = False
                        k = 10000
                        logText = logText & "1あり"
                    End If
                ElseIf targetFile = "" And ps2 = "" Then
                    k = 10000
                    fileExist = False
                    logText = logText & "1なし"
                End If
            Next

            If targetFile <> "" Then
                'ファイル名の登録があるのにPathに存在しないファイルがある場合BINから探してみる
                If System.IO.File.Exists(filePath) = False Then
                    ' Unlike the exe checks, a file entry also passes when its path is an existing
                    ' folder.
                    If System.IO.Directory.Exists(filePath) = False Then
                        fileExist = True
                        logText = logText & "1消し"
                    End If
                End If
            End If

            listText = listText & vbCrLf

            If fileExist = True Then
                ' File stage 2 follows exe stage 2: same bare name plus the same resolved folder.
                ' "." marks a name match and "_" a resolved folder in logText.
                ps3 = System.IO.Path.GetFileName(targetFile) & " "
                buf5 = ""
                If TryResolveAppFolder(targetFile, buf5) = True Then

                    For k = 0 To AppState.BackupFileItems.Length - 1
                        ps2 = AppState.BackupFileItems(k).Description
                        buf4 = System.IO.Path.GetFileName(ps2) & " "
                        ' Descriptions are added to listText only when the target's own folder
                        ' resolves.
                        listText = listText & ps2 & vbCrLf
                        If buf4.ToLower = ps3.ToLower Then
                            'item名(.拡張子)があればFullPathを比較してみる
                            logText = logText & "."
                            buf6 = ""
                            If TryResolveAppFolder(ps2, buf6) = True Then
                                logText = logText & "_"
                                'Pathが同じならOK
                                If buf6.ToLower = buf5.ToLower Then
                                    filePath = AppState.BackupFileItems(k).Description 'FILE FullPath
                                    fileExist = False
                                    k = 10000
                                    logText = logText & "2あり"
                                ElseIf targetFile = "" And ps2 = "" Then
                                    k = 10000
                                    fileExist = False
                                    logText = logText & "2なし"
                                End If
                            End If
                        End If
                    Next

                End If

            End If

            If targetFile <> "" Then
                'ファイル名の登録があるのにPathに存在しないファイルがある場合BINから探してみる
                If System.IO.File.Exists(filePath) = False Then
                    If System.IO.Directory.Exists(filePath) = False Then
                        fileExist = True
                        logText = logText & "2消し"
                    End If
                End If
            End If


            'item名(ファイル名.拡張子)がある場合
            If fileExist = True Then
                For k = 0 To AppState.BackupFileItems.Length - 1
                    ' File stage 3 compares the registered file name directly with the full
                    ' Description path, ignoring case.
                    ps2 = AppState.BackupFileItems(k).Description
                    If targetFile <> "" And ps2 <> "" Then
                        If targetFile.ToLower = ps2.ToLower Then
                            filePath = AppState.BackupFileItems(k).Description    'FILE FullPath
                            fileExist = False
                            k = 10000
                            logText = logText & "3あり"
                        End If
                    ElseIf targetFile = "" And ps2 = "" Then
                        k = 10000
                        fileExist = False
                        logText = logText & "3なし"
                    End If

                Next

            End If


            If targetFile <> "" Then
                'ファイル名の登録があるのにPathに存在しないファイルがある場合BINから探してみる
                If System.IO.File.Exists(filePath) = False Then
                    If System.IO.Directory.Exists(filePath) = False Then
                        fileExist = True
                        logText = logText & "3消し"
                    End If
                End If
            End If


            If fileExist = True Then

                'defaultで同じならOK
                For k = 0 To AppState.FileItems.Length - 1
                    ' File stage 4 falls back to the current FileItems list, whose FileName holds
                    ' the full path.
                    ps2 = AppState.FileItems(k).FileName
                    If targetFile <> "" And ps2 <> "" Then
                        If targetFile.ToLower = ps2.ToLower Then
                            filePath = AppState.FileItems(k).FileName    'FILE FullPath
                            fileExist = False
                            k = 10000
                            logText = logText & "4あり"
                        End If
                    ElseIf targetFile = "" And ps2 = "" Then
                        k = 10000
                        fileExist = False
                        logText = logText & "4なし"
                    End If
                Next

            End If


            If targetFile <> "" Then
                'ファイル名の登録があるのにPathに存在しないファイルがある場合BINから探してみる
                If System.IO.File.Exists(filePath) = False Then
                    If System.IO.Directory.Exists(filePath) = False Then
                        fileExist = True
                        logText = logText & "4消し"
                    End If
                End If
            End If

            ' WarningForm is shown modally and disposed right after, before the summary message.
            ' This way the user sees the candidate list first.
            If fileExist = True Then
                Dim ry As New WarningForm
                ry.MessageLabel.Text = targetFile
                ry.MessageTextBox.Text = listText

                ry.ShowDialog()
                ry.Dispose()

            End If

            If fileExist = True Then
                ' A target found in no list gives a logText such as "1消し2消し3消し4消し" (or with "." or
                ' "_" marks in stage 2). This shows which stages found a path and which existence
                ' checks rejected it.
                Microsoft.VisualBasic.MsgBox("n = " & CStr(i) & vbCrLf & "前 " & targetFile & vbCrLf & "後 " & filePath & vbCrLf & "存在しないファイルが登録されています" & vbCrLf & logText)
                GoTo end200
            End If

            'ここからOPT

            fileExist = True

            ' The main option label matches only entries with IsFront True, and the sub label
            ' only entries with IsFront False. There is no early exit, so the last match wins.
            ' The stored path is the SwitchText, which equals the label.
            For k = 0 To AppState.BackupLinkEntries.Length - 1
                ps2 = AppState.BackupLinkEntries(k).SwitchText
                optFlag = AppState.BackupLinkEntries(k).IsFront
                If optFlag = True Then
                    ' An empty label passes only if an entry with an empty SwitchText and the same
                    ' flag exists.
                    If optLabel = ps2 Then
                        optPath = AppState.BackupLinkEntries(k).SwitchText    'Normal OPT パス
                        fileExist = False
                    End If
                End If
            Next

            ' The current LinkEntries are searched only when no backup entry matched the main
            ' label.
            If fileExist = True Then
                For k = 0 To AppState.LinkEntries.Length - 1
                    ps2 = AppState.LinkEntries(k).SwitchText
                    optFlag = AppState.LinkEntries(k).IsFront
                    If optFlag = True Then
                        If optLabel = ps2 Then
                            optPath = AppState.LinkEntries(k).SwitchText    'FILE OPT パス
                            fileExist = False
                        End If
                    End If
                Next

            End If

            ' A record that has no matching main option label ends the whole pass, even when its
            ' exe and file were resolved.
            If fileExist = True Then
                Microsoft.VisualBasic.MsgBox("n = " & CStr(i) & vbCrLf & optLabel & vbCrLf & "存在しないオプションが登録されています")
                GoTo end200
            End If

            'ここからOPT q
            fileExist = True

            ' The sub option label is looked up the same way, but only against entries whose
            ' IsFront is False.
            For k = 0 To AppState.BackupLinkEntries.Length - 1
                ps2 = AppState.BackupLinkEntries(k).SwitchText
                optFlag = AppState.BackupLinkEntries(k).IsFront
                If optFlag = False Then
                    If optLabelQ = ps2 Then
                        optPathQ = AppState.BackupLinkEntries(k).SwitchText    'Normal OPT パス
                        fileExist = False
                    End If
                End If
            Next

            If fileExist = True Then
                For k = 0 To AppState.LinkEntries.Length - 1
                    ps2 = AppState.LinkEntries(k).SwitchText
                    optFlag = AppState.LinkEntries(k).IsFront
                    If optFlag = False Then
                        If optLabelQ = ps2 Then
                            optPathQ = AppState.LinkEntries(k).SwitchText    'FILE OPT パス
                            fileExist = False
                        End If
                    End If
                Next

            End If

            ' A record that has no matching sub option label ends the pass at this point.
            If fileExist = True Then
                Microsoft.VisualBasic.MsgBox("n = " & CStr(i) & vbCrLf & optLabelQ & vbCrLf & "存在しないオプションが登録されています")
                GoTo end200

            End If


            '設定への書き込み
            AppState.BackupExecutionRecords(i).MappedExePath = exePath
            ' Mapped values are written as soon as each record passes. A later failure leaves the
            ' earlier records updated and the later ones with their previous mapped values.
            AppState.BackupExecutionRecords(i).MappedFilePath = filePath
            AppState.BackupExecutionRecords(i).MappedFrontSwitch = optPath
            AppState.BackupExecutionRecords(i).MappedBackSwitch = optPathQ


        Next


        'ここまで来たら全て適合なので公表
        MergeRecordsButton.Enabled = True
        ' This point is reached only when every record passed all four checks, or when there were
        ' no records at all.
        Microsoft.VisualBasic.MsgBox("全てのExe、ファイル、フォルダの設定を確認しました")
        SetStepMessage(14)

        ' OnMergeClick is then called with the same sender and arguments, so the merge follows a
        ' full pass at once.
        PlayStepSound(0)
        '設定反映
        OnMergeClick(sender, e)


        ' Exit Sub keeps the success path from falling through into the failure label below.
        Exit Sub
end200:
        ' Every failing GoTo lands here, so a failed pass always leaves merging disabled.
        MergeRecordsButton.Enabled = False
        Microsoft.VisualBasic.MsgBox("全てのExe、ファイル、フォルダの設定を再確認して下さい")

    End Sub

#End Region

    ''' <summary>
    ''' CreateDirectory also makes missing parent folders. AnyFileFolder must be set before this
    ''' runs.
    ''' </summary>
    Private Sub EnsureFolders()
        If System.IO.Directory.Exists(AppState.CopyFilesFolder) = False Then
            System.IO.Directory.CreateDirectory(AppState.CopyFilesFolder)
        End If

        If System.IO.Directory.Exists(AnyFileFolder) = False Then
            System.IO.Directory.CreateDirectory(AnyFileFolder)
        End If

    End Sub

#Region "ExeListにdefaultに無いものがあれば追加"

    'exeのdefaultに無い設定があれば追加
    Private Sub AddExeEntries()

        ' fileCount counts backup exes appended to ProgramItems, and diffCount counts those that
        ' were already present.
        Dim fileCount As Integer = 0
        Dim diffCount As Integer = 0
        Dim i As Integer
        Dim buf3 As String
        Dim buf2 As String
        Dim i2 As Integer
        Dim bufBool As Boolean
        Dim bufInt As Integer

        For i = 0 To AppState.BackupProgramItems.Length - 1
            buf3 = AppState.BackupProgramItems(i).Description
            ' The display name is the file name without its extension; for example,
            ' "C:\Tools\viewer.exe" gives "viewer".
            buf2 = System.IO.Path.GetFileNameWithoutExtension(buf3)
            bufBool = False
            bufInt = -1

            'ここでdefaultは短い名前がfileに入りAniには入らないものが存在するので短い名前のものを早めに削るバグ発生
            For i2 = 0 To AppState.ProgramItems.Length - 1
                ' Both names must be longer than two characters to match. Shorter ones never
                ' match, so an existing short path is appended again as a new entry.
                If Len(AppState.ProgramItems(i2).FileName) > 2 And Len(buf3) > 2 Then
                    ' There is no early exit here, so when several entries match, bufInt keeps the
                    ' index of the last one.
                    If AppState.ProgramItems(i2).FileName.ToLower = buf3.ToLower Then
                        bufBool = True
                        bufInt = i2
                    End If
                End If

            Next

            '追加
            If bufBool = False Then
                If System.IO.File.Exists(buf3) = True Then
                    ' The array is grown by one with ReDim Preserve. For example, with a length of
                    ' 5, bufInt is 4 and the new entry goes to index 5.
                    bufInt = AppState.ProgramItems.Length - 1
                    ReDim Preserve AppState.ProgramItems(bufInt + 1)
                    With AppState.ProgramItems(bufInt + 1)
                        .FileName = buf3
                        .Width = AppState.BackupProgramItems(i).Width
                        .DisplayName = buf2
                    End With
                    fileCount += 1
                ElseIf buf3 <> "" Then
                    ' One missing path stops the whole pass. Entries already appended stay, Report
                    ' is not updated and no sort runs. An empty Description is skipped without
                    ' counting.
                    GoTo erl300
                End If

            ElseIf buf3 <> "" Then
                ' Width is copied only when the backup width is positive, so a zero width keeps
                ' the current one.
                If bufInt <> -1 Then
                    If AppState.BackupProgramItems(i).Width > 0 Then
                        AppState.ProgramItems(bufInt).Width = AppState.BackupProgramItems(i).Width
                    End If
                End If
                '重複
                diffCount += 1

            End If

        Next
        ' The list is sorted only when something was appended, and Report always grows by one
        ' block ending in a blank line.
        If fileCount = 0 Then
            Report = Report & "追加EXEはありませんでした" & vbCrLf & vbCrLf
        Else

            'Exeのリスト準備
            SortEntriesByName()
            If diffCount = 0 Then
                Report = Report & CStr(fileCount) & "個のEXEを追加" & vbCrLf & vbCrLf
            Else
                Report = Report & CStr(diffCount) & "個のEXEはそのまま" & vbCrLf & CStr(fileCount) & "個のEXEを追加" & vbCrLf & vbCrLf
            End If
        End If

        Exit Sub
erl300:
        ' MissingEntryFlag is set only here and is never cleared in this method. Callers can read
        ' it after the pass.
        MissingEntryFlag = True
        Microsoft.VisualBasic.MsgBox("存在しないEXEがあります" & vbCrLf & "全てのExe設定を再確認して下さい")

    End Sub
#End Region

#Region "FileListにdefaultに無いものがあれば追加"
    ''' <summary>
    ''' Mirrors AddExeEntries for the file list: a backup entry is appended when its path exists as
    ''' a file or a folder. Report gets the counts, and MissingEntryFlag is set on the first
    ''' missing, non-empty path. Widths are not copied.
    ''' </summary>
    Private Sub AddFileEntries()

        Dim fileCount As Integer = 0
        Dim diffCount As Integer = 0
        Dim i As Integer
        Dim buf3 As String
        Dim buf2 As String
        Dim buf2E As String
        Dim i2 As Integer
        Dim bufBool As Boolean
        Dim bufInt As Integer

        For i = 0 To AppState.BackupFileItems.Length - 1
            buf3 = AppState.BackupFileItems(i).Description
            buf2 = System.IO.Path.GetFileNameWithoutExtension(buf3)
            ' For a folder or a name without an extension, GetExtension gives an empty string.
            ' That value is stored in Path below.
            buf2E = System.IO.Path.GetExtension(buf3)

            bufBool = False

            For i2 = 0 To AppState.FileItems.Length - 1

                ' The same length rule as for exes applies: names of two characters or fewer never
                ' count as already present.
                If Len(AppState.FileItems(i2).FileName) > 2 And Len(buf3) > 2 Then
                    If AppState.FileItems(i2).FileName.ToLower = buf3.ToLower Then
                        bufBool = True
                    End If
                End If
            Next

            '追加
            If bufBool = False Then
                ' Folders are accepted as well as files, which matches the file-or-folder checks
                ' in BuildRecords.
                If System.IO.File.Exists(buf3) = True Or System.IO.Directory.Exists(buf3) = True Then
                    bufInt = AppState.FileItems.Length - 1
                    ReDim Preserve AppState.FileItems(bufInt + 1)
                    With AppState.FileItems(bufInt + 1)
                        .FileName = buf3
                        .DisplayName = buf2
                        .Path = buf2E
                    End With
                    fileCount += 1
                ElseIf buf3 <> "" Then
                    ' As with exes, the jump leaves earlier appends in place without sorting or
                    ' reporting.
                    GoTo erl400
                End If

            ElseIf buf3 <> "" Then
                '重複
                diffCount += 1
            End If

        Next
        If fileCount = 0 Then
            Report = Report & "追加Fileはありませんでした" & vbCrLf & vbCrLf
        Else

            ' File entries are sorted with SortEntriesByKey, while exes use SortEntriesByName.
            SortEntriesByKey()
            If diffCount = 0 Then
                Report = Report & CStr(fileCount) & "個のFILEを追加" & vbCrLf & vbCrLf
            Else
                Report = Report & CStr(diffCount) & "個のFILEはそのまま" & vbCrLf & CStr(fileCount) & "個のFILEを追加" & vbCrLf & vbCrLf
            End If
        End If

        Exit Sub
erl400:
        MissingEntryFlag = True
        Microsoft.VisualBasic.MsgBox("存在しないFileがあります" & vbCrLf & "全てのFile設定を再確認して下さい")

    End Sub
#End Region

#Region "オプションにdefaultに無いものがあれば追記(OK)　追記したものにdefaultより優先したラベルがついている場合は警告(NG)"
    ''' <summary>
    ''' Merges backup option entries into LinkEntries by SwitchText and IsFront, reconciles their
    ''' labels, appends entries that are missing, sorts them and reports the counts. Unlike the exe
    ''' and file passes, no entry is rejected.
    ''' </summary>
    Private Sub AddOptionEntries()

        Dim fileCount As Integer = 0
        Dim diffCount As Integer = 0
        Dim i As Integer
        Dim bufBool As Boolean
        Dim bufStr As String
        Dim bufStrD As String
        Dim bufStrE As String
        Dim bufBl As Boolean
        Dim i2 As Integer
        Dim bufInt As Integer

        For i = 0 To AppState.BackupLinkEntries.Length - 1
            bufStr = AppState.BackupLinkEntries(i).SwitchText
            bufBl = AppState.BackupLinkEntries(i).IsFront
            bufStrD = AppState.BackupLinkEntries(i).Label
            ' bufStrD holds the backup label and bufStrE the current label of the matched entry.
            bufBool = False
            bufStrE = ""

            For i2 = 0 To AppState.LinkEntries.Length - 1
                ' An entry matches only on both SwitchText and IsFront, so the same label as
                ' main and as sub option are separate entries.
                If AppState.LinkEntries(i2).SwitchText = bufStr AndAlso AppState.LinkEntries(i2).IsFront = bufBl Then
                    bufStrE = AppState.LinkEntries(i2).Label
                    bufBool = True
                    ' Label rules: if both are empty, nothing changes; if they differ and both are
                    ' set, the user is asked before overwriting; if only the backup label is set,
                    ' it is copied; if only the current label is set, it is kept.
                    If bufStrD = "" And bufStrE = "" Then
                        '設定無し
                    ElseIf bufStrD <> "" And bufStrE <> "" And bufStrD <> bufStrE Then
                        'コマンドがあって違う場合
                        If Microsoft.VisualBasic.MsgBox("オプション" & vbCrLf & "「" & bufStr & "」" & vbCrLf & "にはラベル「" & bufStrE & "」 がすでについていますが" & vbCrLf & "ラベル 「" & bufStrD & "」を上書きしてもいいですか", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                            AppState.LinkEntries(i2).Label = bufStrD

                        End If

                    ElseIf bufStrD <> "" And bufStrE = "" Then
                        '上書き決定
                        AppState.LinkEntries(i2).Label = bufStrD

                    End If

                    ' The first matching current entry ends the search, so only that entry's label
                    ' can change.
                    i2 = 10000
                End If

            Next

            '追加
            If bufBool = False Then
                ' An unmatched entry is appended as is, even when its SwitchText is empty, because
                ' options have no length or existence check.
                bufInt = AppState.LinkEntries.Length - 1
                ReDim Preserve AppState.LinkEntries(bufInt + 1)
                With AppState.LinkEntries(bufInt + 1)
                    .SwitchText = bufStr
                    .IsFront = bufBl
                    .Label = bufStrD

                End With
                fileCount += 1
            ElseIf bufStr <> "" Then

                ' Entries already present are counted only when their SwitchText is not empty.
                diffCount += 1
            End If

        Next
        If fileCount = 0 Then
            Report = Report & "追加オプションはありませんでした" & vbCrLf & vbCrLf
        Else

            ' SortSwitchList runs only when at least one entry was appended; label changes alone
            ' do not trigger a sort.
            SortSwitchList()
            If diffCount = 0 Then
                Report = Report & CStr(fileCount) & "個のオプションを追加" & vbCrLf & vbCrLf
            Else
                Report = Report & CStr(diffCount) & "個のオプションはそのまま" & vbCrLf & CStr(fileCount) & "個のオプションを追加" & vbCrLf & vbCrLf
            End If
        End If
    End Sub
#End Region

End Class

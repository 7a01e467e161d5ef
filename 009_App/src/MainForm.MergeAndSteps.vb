' Merges backed-up execution records into the current record list in AppState, then stages the
' saved list files and writes them into the application root folder. OnMergeClick loads the lists
' once and runs the Add… steps. It then matches each backup record against ExecutionRecords,
' appending new ones or copying over the enabled flag. StagePackageFiles resolves each record's
' positions in ProgramItems, FileItems and LinkEntries and saves and copies the data files into
' StagingFolder, and CommitStagedFiles copies them on to AppRootFolder. SetStepMessage stores the
' wizard step in _currentStep, which DrawStepHighlight reads when the form repaints.
Imports System.IO
Imports System.Media

Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

    Private Sub OnMergeClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles MergeRecordsButton.Click

        ' Static keeps its value across clicks on this form instance, so the four Load… calls run
        ' only on the first merge click.
        Static _setupDone As Boolean = False
        If _setupDone = False Then
            LoadExeList()
            LoadNormalList()
            LoadSwitchList()
            LoadRecordList()
            _setupDone = True
        End If

        If _hasMissingFiles = True Then
            MsgBox("実行に必要なファイルが見つからないので実行できません")
            Call ExitApplication()
        End If

        Dim recordIndex As Integer
        ' All current records start disabled, so any record left unmatched by the loop below ends
        ' up disabled.
        For recordIndex = 0 To AppState.ExecutionRecords.Length - 1
            AppState.ExecutionRecords(recordIndex).IsEnabled = False
        Next
        ' Report collects the summary shown in the final message box, so it is cleared on every
        ' click.
        Report = ""
        AddExeEntries()
        AddFileEntries()
        AddOptionEntries()

        ' Leaving here keeps every current record disabled, because the reset loop above has
        ' already run.
        If MissingEntryFlag = True Then
            Exit Sub
        End If

        Dim addedCount, keptCount As Integer

        addedCount = 0
        keptCount = 0

        Dim backupIndex As Integer
        Dim exePath, filePath, frontSwitch, backSwitch As String
        Dim secondText As String
        Dim extension As String
        Dim startDelayText, endDelayText, repeatText, hourText, minuteText As String
        Dim isEnabled As Boolean
        For backupIndex = 0 To AppState.BackupExecutionRecords.Length - 1
            exePath = AppState.BackupExecutionRecords(backupIndex).MappedExePath
            filePath = AppState.BackupExecutionRecords(backupIndex).MappedFilePath
            frontSwitch = AppState.BackupExecutionRecords(backupIndex).MappedFrontSwitch
            backSwitch = AppState.BackupExecutionRecords(backupIndex).MappedBackSwitch
            extension = Path.GetExtension(filePath)

            ' A backup record with all four paths empty is skipped and counts as neither added nor
            ' kept.
            If exePath = "" And filePath = "" And frontSwitch = "" And backSwitch = "" Then
                Continue For
            End If

            ' An empty exe or file path passes these checks. A non-empty file path may name either
            ' a file or a directory.
            If exePath <> "" Then
                If File.Exists(exePath) = False Then
                    GoTo L04
                End If
            End If

            If filePath <> "" Then
                If File.Exists(filePath) = False Then
                    If Directory.Exists(filePath) = False Then
                        GoTo L04
                    End If
                End If
            End If

            secondText = AppState.BackupExecutionRecords(backupIndex).Second
            startDelayText = AppState.BackupExecutionRecords(backupIndex).StartDelay
            endDelayText = AppState.BackupExecutionRecords(backupIndex).EndDelay
            repeatText = AppState.BackupExecutionRecords(backupIndex).Repeat
            hourText = AppState.BackupExecutionRecords(backupIndex).Hour
            minuteText = AppState.BackupExecutionRecords(backupIndex).Minute
            isEnabled = AppState.BackupExecutionRecords(backupIndex).IsEnabled

            Dim baseName As String
            baseName = Path.GetFileNameWithoutExtension(exePath)
            ' A record whose exe or file base name is "dummy" (any case) is always added
            ' disabled.
            If baseName <> "" Then
                If baseName.ToLower() = "dummy" Then
                    isEnabled = False
                End If
            End If
            baseName = Path.GetFileNameWithoutExtension(filePath)
            If baseName <> "" Then
                If baseName.ToLower() = "dummy" Then
                    isEnabled = False
                End If
            End If

            Dim mappedExePath As String
            mappedExePath = ""

            ' When exePath starts with ProgramFilesX86Path, the same tail is rebuilt under
            ' ProgramFilesPath. For example, with prefixes "C:\Program Files (x86)" and
            ' "C:\Program Files", "C:\Program Files (x86)\Tool\t.exe" maps to "C:\Program
            ' Files\Tool\t.exe". The mapped path is kept only when both it and the original exist;
            ' otherwise it stays empty and matching uses exePath alone.
            If Len(exePath) >= Len(ProgramFilesX86Path) Then
                If Mid(exePath, 1, Len(ProgramFilesX86Path)) = ProgramFilesX86Path Then
                    mappedExePath = ProgramFilesPath & Strings.Right(exePath, Len(exePath) - Len(ProgramFilesX86Path))
                    If File.Exists(mappedExePath) = False Then
                        mappedExePath = ""
                    End If
                    If File.Exists(exePath) = False Then
                        mappedExePath = ""
                    End If
                End If
            End If

            Dim matchIndex As Integer
            matchIndex = -1
            Dim matched As Boolean
            matched = False
            Dim pathMatches As Boolean
            Dim candidateIndex As Integer
            ' The loop does not stop at a match, so when several current records qualify, the last
            ' one wins. ExePath and the six schedule fields are compared with plain string
            ' equality. FilePath and both switches are lower-cased first, so case differences
            ' there do not matter.
            For candidateIndex = 0 To AppState.ExecutionRecords.Length - 1

                pathMatches = False
                If AppState.ExecutionRecords(candidateIndex).ExePath = exePath Then pathMatches = True
                If mappedExePath <> "" AndAlso AppState.ExecutionRecords(candidateIndex).ExePath = mappedExePath Then pathMatches = True
                With AppState.ExecutionRecords(candidateIndex)
                    If pathMatches = True Then
                        ' Appending a space before ToLower lets a Nothing field compare as an
                        ' empty string instead of throwing when ToLower is called on it.
                        If (.FilePath & " ").ToLower() = (filePath & " ").ToLower() Then
                            If (.FrontSwitch & " ").ToLower() = (frontSwitch & " ").ToLower() Then
                                If (.BackSwitch & " ").ToLower() = (backSwitch & " ").ToLower() Then

                                    If .Second = secondText Then
                                        If .StartDelay = startDelayText Then
                                            If .EndDelay = endDelayText Then
                                                If .Repeat = repeatText Then
                                                    If .Hour = hourText Then
                                                        If .Minute = minuteText Then
                                                            matched = True
                                                            matchIndex = candidateIndex
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If

                                End If
                            End If
                        End If
                    End If
                End With
            Next

            ' ReDim Preserve grows the array by one slot and keeps the existing records. With an
            ' empty array, lastIndex is -1 and the new record lands at index 0.
            If matched = False Then
                Dim lastIndex As Integer
                lastIndex = AppState.ExecutionRecords.Length - 1
                ' An unmatched record is appended as a favourite. Key takes the extension of
                ' filePath, not of the exe.
                ReDim Preserve AppState.ExecutionRecords(lastIndex + 1)
                With AppState.ExecutionRecords(lastIndex + 1)
                    .ExePath = exePath
                    .FilePath = filePath
                    .Key = extension
                    .FrontSwitch = frontSwitch
                    .BackSwitch = backSwitch
                    .Second = secondText
                    .StartDelay = startDelayText
                    .EndDelay = endDelayText
                    .Repeat = repeatText
                    .Hour = hourText
                    .Minute = minuteText
                    .IsFavorite = True
                    .IsEnabled = isEnabled
                    .IsStartup = AppState.BackupExecutionRecords(backupIndex).IsStartup
                End With
                addedCount += 1
            Else
                ' A matching record keeps all its fields except IsEnabled, which takes the backup's
                ' value.
                AppState.ExecutionRecords(matchIndex).IsEnabled = isEnabled
                keptCount += 1
            End If

            ' Jumping to the next iteration here keeps the normal path from falling into the
            ' failure block below.
            Continue For


' Reached only through GoTo. Records appended earlier in this loop stay in ExecutionRecords, and
' FinalSetButton stays disabled until a later run succeeds.
L04:
            MsgBox("存在しないファイルが見つかって合体に失敗しました" & vbCrLf & "全ての設定を再確認して下さい")
            FinalSetButton.Enabled = False
            Exit Sub
        Next


        ' Runs after the loop, so index resolution and the saved files include the records just
        ' appended.
        Call StagePackageFiles()


        ' The kept count is reported only when something was added. For example, kept 2 and added
        ' 3 produces the "2" line followed by the "3" line, while added 0 produces only the
        ' no-additions line.
        If addedCount = 0 Then
            Report = Report & "追加レコードはありませんでした" & vbCrLf & vbCrLf
        Else

            If keptCount = 0 Then

                Report = Report & addedCount & "個のレコードを追加" & vbCrLf & vbCrLf

            Else
                Report = Report & keptCount & "個のレコードはそのまま" & vbCrLf
                Report = Report & addedCount & "個のレコードを追加" & vbCrLf & vbCrLf
            End If
        End If
        Report = Report & "レコード情報を正常に追加しました" & vbCrLf & vbCrLf

        MsgBox(Report)

        FinalSetButton.Enabled = True
        ' Step 15 leaves _currentStep outside the set that DrawStepHighlight outlines.
        Call SetStepMessage(15)
        Call PlayStepSound(0)

        ' Called directly, so the overwrite prompt appears right after the merge report. The same
        ' method also handles FinalSetButton.
        Call CommitStagedFiles(sender, e)

        Exit Sub

    End Sub

    ''' <summary>
    ''' Unlike OnMergeClick there is no one-time guard. The lists are reloaded on every click while
    ''' ExecutionRecords holds two or fewer entries.
    ''' </summary>
    Private Sub DisplayTestButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DisplayTestButton.Click

        If AppState.ExecutionRecords.Length <= 2 Then
            LoadExeList()
            LoadNormalList()
            LoadSwitchList()
            LoadRecordList()
        End If

        If _hasMissingFiles = True Then
            MsgBox("実行に必要なファイルが見つからないので実行できません")
            Call ExitApplication()
        End If

    End Sub

    ''' <summary>
    ''' Bubble sort of ProgramItems by DisplayName, then FileName, both lower-cased. Index 0 is
    ''' never compared or moved. With 4 items, each of the 3 passes compares the pairs (1,2) and
    ''' (2,3).
    ''' </summary>
    Private Sub SortEntriesByName()
        Dim passIndex As Integer
        For passIndex = 1 To AppState.ProgramItems.Length - 1 Step 1
            Dim itemIndex As Integer
            For itemIndex = 1 To AppState.ProgramItems.Length - 1 - 1 Step 1
                Dim fileNameA, fileNameB, displayA, displayB As String
                fileNameA = AppState.ProgramItems(itemIndex).FileName
                displayA = AppState.ProgramItems(itemIndex).DisplayName
                fileNameB = AppState.ProgramItems(itemIndex + 1).FileName
                displayB = AppState.ProgramItems(itemIndex + 1).DisplayName
                ' The "> " string comparison decides the order; equal display names fall through
                ' to the file-name tie-break.
                If displayA.ToLower() > displayB.ToLower() Then
                    GoTo L02
                End If
                If displayA.ToLower() = displayB.ToLower() Then
                    If fileNameA.ToLower() > fileNameB.ToLower() Then
                        GoTo L02
                    End If
                End If
                ' Pairs already in order skip the swap below.
                Continue For
L02:
                Dim temp As AppState.FileItem
                temp = AppState.ProgramItems(itemIndex + 1)
                AppState.ProgramItems(itemIndex + 1) = AppState.ProgramItems(itemIndex)
                AppState.ProgramItems(itemIndex) = temp
            Next
        Next
    End Sub

    ''' <summary>
    ''' Same bubble sort over FileItems from index 1, ordered by Path first, then DisplayName, then
    ''' FileName, each lower-cased.
    ''' </summary>
    Private Sub SortEntriesByKey()
        Dim passIndex As Integer
        For passIndex = 1 To AppState.FileItems.Length - 1 Step 1
            Dim itemIndex As Integer
            For itemIndex = 1 To AppState.FileItems.Length - 1 - 1 Step 1
                Dim fileNameA, fileNameB, pathA, pathB, displayA, displayB As String
                fileNameA = AppState.FileItems(itemIndex).FileName
                displayA = AppState.FileItems(itemIndex).DisplayName
                pathA = AppState.FileItems(itemIndex).Path
                fileNameB = AppState.FileItems(itemIndex + 1).FileName
                displayB = AppState.FileItems(itemIndex + 1).DisplayName
                pathB = AppState.FileItems(itemIndex + 1).Path
                If pathA.ToLower() > pathB.ToLower() Then
                    GoTo L02
                End If
                If pathA.ToLower() = pathB.ToLower() Then
                    If displayA.ToLower() > displayB.ToLower() Then
                        GoTo L02
                    End If
                    If displayA.ToLower() = displayB.ToLower() Then
                        If fileNameA.ToLower() > fileNameB.ToLower() Then
                            GoTo L02
                        End If
                    End If
                End If
                Continue For
L02:
                Dim temp As AppState.FileItem
                temp = AppState.FileItems(itemIndex + 1)
                AppState.FileItems(itemIndex + 1) = AppState.FileItems(itemIndex)
                AppState.FileItems(itemIndex) = temp
            Next
        Next
    End Sub


    Private Sub SortSwitchList()
        AppState.Instance.SortSwitchList()
    End Sub

    ''' <summary>
    ''' For every execution record this stores the position of the first exact, case-sensitive match
    ''' of its exe path, file path and each switch in ProgramItems, FileItems and LinkEntries. It
    ''' then writes the list files and copies four data files from AppRootFolder into StagingFolder.
    ''' </summary>
    Sub StagePackageFiles()
        Dim recordIndex As Integer
        Dim itemIndex, entryIndex As Integer
        Dim checkExe, checkItem As Boolean
        Dim searchName, itemName As String
        For itemIndex = 0 To AppState.ExecutionRecords.Length - 1 Step 1
            checkExe = False
            searchName = AppState.ExecutionRecords(itemIndex).ExePath
            checkExe = True
            If checkExe = True Then
                For entryIndex = 0 To AppState.ProgramItems.Length - 1 Step 1
                    itemName = AppState.ProgramItems(entryIndex).FileName
                    If searchName = itemName Then
                        AppState.ExecutionRecords(itemIndex).ExeIndex = entryIndex
                        ' Setting the loop variable past the end stops the search at the first
                        ' match. This works only while the list has at most 10001 entries. A
                        ' record with no match keeps whatever ExeIndex it already had.
                        entryIndex = 10000
                    End If
                Next
            End If
        Next

        ' FileIndex is the position in FileItems whose FileName equals the record's FilePath
        ' exactly. Without a match, the old FileIndex stays.
        For recordIndex = 0 To AppState.ExecutionRecords.Length - 1 Step 1
            checkItem = False
            searchName = AppState.ExecutionRecords(recordIndex).FilePath
            checkItem = True
            If checkItem = True Then
                For entryIndex = 0 To AppState.FileItems.Length - 1 Step 1
                    itemName = AppState.FileItems(entryIndex).FileName
                    If searchName = itemName Then
                        AppState.ExecutionRecords(recordIndex).FileIndex = entryIndex
                        entryIndex = 10000
                    End If
                Next
            End If
        Next
        For recordIndex = 0 To AppState.ExecutionRecords.Length - 1 Step 1
            checkItem = False
            searchName = AppState.ExecutionRecords(recordIndex).FrontSwitch
            checkItem = True
            If checkItem = True Then
                ' FrontSwitchIndex takes only front (前) entries, and BackSwitchIndex below only
                ' back (後) ones.
                For itemIndex = 0 To AppState.LinkEntries.Length - 1 Step 1
                    Dim linkName As String
                    Dim isExeLink As Boolean
                    linkName = AppState.LinkEntries(itemIndex).SwitchText
                    isExeLink = AppState.LinkEntries(itemIndex).IsFront
                    If searchName = linkName And isExeLink = True Then
                        AppState.ExecutionRecords(recordIndex).FrontSwitchIndex = itemIndex
                        itemIndex = 10000
                    End If
                Next
            End If
        Next
        For recordIndex = 0 To AppState.ExecutionRecords.Length - 1 Step 1
            checkItem = False
            searchName = AppState.ExecutionRecords(recordIndex).BackSwitch
            checkItem = True
            If checkItem = True Then
                For itemIndex = 0 To AppState.LinkEntries.Length - 1 Step 1
                    Dim linkName As String
                    Dim isExeLink As Boolean
                    linkName = AppState.LinkEntries(itemIndex).SwitchText
                    isExeLink = AppState.LinkEntries(itemIndex).IsFront
                    If searchName = linkName And isExeLink = False Then
                        AppState.ExecutionRecords(recordIndex).BackSwitchIndex = itemIndex
                        itemIndex = 10000
                    End If
                Next
            End If
        Next


        ' CreateDirectory also creates any missing parent folders.
        If Not Directory.Exists(AppState.StagingFolder) Then
            Directory.CreateDirectory(AppState.StagingFolder)
        End If

        Call SaveExeList()
        Call SaveNormalList()
        Call SaveSwitchList()
        Call SaveRecordList()
        Call CopyDataFile()

        Dim dataName As String

        dataName = AppState.ExeFileDataName
        ' FileCopy throws if the source file is missing from AppRootFolder. These copies run only
        ' after the Save… and CopyDataFile calls have finished.
        FileCopy(AppState.AppRootFolder & "\" & dataName, AppState.StagingFolder & "\" & dataName)
        dataName = AppState.NormalFileDataName
        FileCopy(AppState.AppRootFolder & "\" & dataName, AppState.StagingFolder & "\" & dataName)
        dataName = AppState.SwitchFileDataName
        FileCopy(AppState.AppRootFolder & "\" & dataName, AppState.StagingFolder & "\" & dataName)
        dataName = AppState.RecordFileDataName
        FileCopy(AppState.AppRootFolder & "\" & dataName, AppState.StagingFolder & "\" & dataName)

    End Sub

    ''' <summary>
    ''' Runs either from FinalSetButton or directly at the end of a merge. Answering No returns
    ''' before anything is written, so the staged files stay in place and FinalSetButton stays
    ''' usable.
    ''' </summary>
    Private Sub CommitStagedFiles(ByVal sender As Object, ByVal e As System.EventArgs) Handles FinalSetButton.Click

        Dim answer As MsgBoxResult = MsgBox(("生成した新レコードを上書き保存して更新させますか"), MsgBoxStyle.YesNo)
        If answer = MsgBoxResult.No Then Exit Sub

        If Not Directory.Exists(AppState.AppRootFolder) Then Directory.CreateDirectory(AppState.AppRootFolder)

        ' The current settings are backed up before any staged file overwrites them in
        ' AppRootFolder.
        Call BackupCurrentSettings()

        ' Lists only files directly inside StagingFolder, not subfolders. The folder must exist,
        ' otherwise GetFiles throws; on the merge path StagePackageFiles creates it.
        Dim stagedFiles() As String = Directory.GetFiles(AppState.StagingFolder)

        Dim fileIndex As Integer
        For fileIndex = 0 To stagedFiles.Length - 1 Step 1
            Dim sourceFile As String = stagedFiles(fileIndex)
            Dim destinationFile As String = AppState.AppRootFolder & "\" & Path.GetFileName(sourceFile)
            ' Each staged file replaces the file of the same name in AppRootFolder.
            FileCopy(sourceFile, destinationFile)
        Next



        ' Only the files captured in stagedFiles are deleted. Anything else left in the folder
        ' makes the non-recursive Directory.Delete throw, and the empty Catch ignores that.
        Dim deleteAnswer As MsgBoxResult = MsgBox(("上書き時の一時ファイルを消去しますか"), MsgBoxStyle.YesNo)

        If deleteAnswer = MsgBoxResult.Yes Then
            Dim deleteIndex As Integer
            For deleteIndex = 0 To stagedFiles.Length - 1 Step 1
                Dim stagedFile As String = stagedFiles(deleteIndex)
                File.Delete(stagedFile)
            Next
            Try
                Directory.Delete(AppState.StagingFolder)
            Catch ex As Exception

            End Try
        End If

        ' Disabling all three buttons keeps the build, merge and commit steps from being repeated
        ' after a successful commit.
        BuildRecordsButton.Enabled = False
        MergeRecordsButton.Enabled = False
        FinalSetButton.Enabled = False

        MsgBox(("最終セット完了しました"))

        Call SetStepMessage(16)
        Call PlayStepSound(0)


    End Sub

    Private Sub OnPageTabChanged(ByVal sender As Object, ByVal e As EventArgs) Handles WizardTabs.SelectedIndexChanged
        ' SelectedIndex is zero-based, so 3 is the fourth tab.
        If WizardTabs.SelectedIndex = 3 Then
            ' Starts True and is cleared on the first visit, so CheckCompletion runs only the first
            ' time tab 3 is selected.
            Static _chInitDone As Boolean = True
            If _chInitDone = False Then
                Exit Sub
            End If
            _chInitDone = False
            Call CheckCompletion(sender, e)
        End If
    End Sub

    ''' <summary>
    ''' Stores the step in _currentStep for DrawStepHighlight and shows that step's text in
    ''' StatusLabel. A number outside 0–17 leaves the label empty.
    ''' </summary>
    Private Sub SetStepMessage(ByVal stepNumber As Integer)
        Dim message As String
        message = ""
        _currentStep = stepNumber
        Select Case _currentStep
            Case 0 : message = "コピー操作を初めて行います"
            Case 1 : message = "一番最初に起動時刻管理の保存データを読み込みます"
            Case 2 : message = "保存データをUSBメモリに保存します"
            Case 3 : message = "一旦終了して、USBメモリをコピーしたいコンピュータに挿してそちらを実行します"
            Case 4 : message = "コピー元のコンピュータの保存データを読み込みます"
            Case 5 : message = "コピー元と先のマイドキュメントのファイルを調べます"
            Case 6 : message = "コピー元にあってコピー先のコンピュータにないEXE(実行ファイル)を調べて設定します"
            Case 7 : message = "コピー元にあってコピー先のコンピュータにないファイルを調べて設定します"
            Case 8 : message = "一旦終了して、USBメモリをコピー元のコンピュータに挿してそちらを実行します"
            Case 9 : message = "コピー元のコンピュータからUSBに未解決のファイルを全てコピーして保存します"
            Case 10 : message = "一旦終了して、USBメモリをコピー先のコンピュータに挿してそちらを実行します"
            Case 11 : message = "USBに保存した未解決ファイルをコピー先のコンピュータにコピーし保存します"
            Case 12 : message = "使用している全EXE、ファイルが解決しているか確認します"
            Case 13 : message = "いままで準備した保存情報からレコード情報を作成します"
            Case 14 : message = "レコード情報とコピー先のコンピュータ内の保存情報を合体させます"
            Case 15 : message = "生成合体した保存情報を所定のファイルに保存します"
            Case 16 : message = "コピー作業が終了したので、今までのコピー操作で使用した準備情報を全て削除します 削除は起動時刻管理.exeを実行して動作を確認してからでも問題ありませんが、複数のコンピュータにコピー操作するなら必ず削除してからお使い下さい"
            Case 17 : message = "終了します　おつかれさまでした"
        End Select

        ' Refreshing the pages and the form repaints them right away, so the quit-button outline
        ' reflects the new _currentStep before the label flashes.
        ReadPage.Refresh()
        CheckPage.Refresh()
        FileCopyPage.Refresh()
        RecordAddPage.Refresh()
        Me.Refresh()

        StatusLabel.Text = message
        Dim flash As Integer
        Dim delay As Integer
        delay = 70
        ' Three red/default flashes of 70 ms each half block the UI thread for about 420 ms.
        For flash = 1 To 3
            StatusLabel.ForeColor = Color.Red
            StatusLabel.Refresh()
            System.Threading.Thread.Sleep(delay)
            StatusLabel.ForeColor = DefaultForeColor
            StatusLabel.Refresh()
            System.Threading.Thread.Sleep(delay)
        Next

    End Sub

    ''' <summary>
    ''' Plays at most one sound per clock second. The key is second plus minute × 60, a value from 0
    ''' to 3599; at 10:05:07 it is 7 + 300 = 307, and a second call with that key is silent. A
    ''' soundKind outside 0–4 plays nothing but still takes that second's slot.
    ''' </summary>
    Sub PlayStepSound(ByVal soundKind As Integer)

        Static _lastBeepSecond As Integer = 0

        Dim secondOfHour As Integer
        Dim currentTime As DateTime
        currentTime = Now
        secondOfHour = currentTime.Second + Now.Minute * 60
        If _lastBeepSecond = secondOfHour Then
            _lastBeepSecond = secondOfHour
            Exit Sub
        Else
            _lastBeepSecond = secondOfHour
        End If

        Select Case soundKind
            Case 0
                My.Computer.Audio.PlaySystemSound(SystemSounds.Asterisk)
            Case 1
                My.Computer.Audio.PlaySystemSound(SystemSounds.Beep)
            Case 2
                My.Computer.Audio.PlaySystemSound(SystemSounds.Exclamation)
            Case 3
                My.Computer.Audio.PlaySystemSound(SystemSounds.Hand)
            Case 4
                My.Computer.Audio.PlaySystemSound(SystemSounds.Question)
        End Select

    End Sub

    ''' <summary>
    ''' The outline is drawn only for steps 3, 8, 10 and 17. QuitButton's Left and Top are relative
    ''' to its parent, so the rectangle lines up only if the button sits directly on the form.
    ''' Example: a button at (100,50) sized 80×30 gives a rectangle at (98,48) sized 84×34.
    ''' </summary>
    Private Sub DrawStepHighlight(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint

        If _currentStep = 3 Or _currentStep = 8 Or _currentStep = 10 Or _currentStep = 17 Then
            Dim rectLeft, rectTop, rectWidth, rectHeight As Integer
            With QuitButton
                rectLeft = .Left
                rectTop = .Top
                rectWidth = .Width
                rectHeight = .Height
            End With
            Dim border As Integer
            border = 2
            Using highlightPen As New Pen(Color.Red, border)
                e.Graphics.DrawRectangle(highlightPen, rectLeft - border, rectTop - border, rectWidth + border + border, rectHeight + border + border)
            End Using
        End If
    End Sub

    Private Sub OnExitClicked(ByVal sender As Object, ByVal e As System.EventArgs) Handles QuitButton.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Writes the list and data files only, without filling StagingFolder or touching the records.
    ''' </summary>
    Private Sub SaveDataButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveDataButton.Click

        Call SaveExeList()
        Call SaveNormalList()
        Call SaveSwitchList()
        Call SaveRecordList()
        Call CopyDataFile()

    End Sub

    ''' <summary>
    ''' Looks for an ancestor folder, up to four levels above the path's folder, that is named
    ''' either the fixed application name or "debug" (any case). That folder must also hold an
    ''' executable named by the fixed prefix plus a digit 0–9, with or without "_". On success,
    ''' relativePath is the rest of fullPath after that folder. Example: "C:\a\b\Debug\sub\f.txt"
    ''' has 5 separators, starts at "C:\a\b\Debug\sub", stops at "Debug" on the second level and
    ''' yields "\sub\f.txt".
    ''' </summary>
    Private Function TryResolveAppFolder(ByVal fullPath As Object, ByRef relativePath As Object) As Boolean

        ' Four or fewer separators return False, since Nothing converts to False for a Boolean
        ' function. relativePath is left unchanged on this early exit only.
        If CountBackslashes(fullPath) <= 4 Then Return Nothing

        Dim folder As String
        folder = fullPath

        relativePath = ""

        ' A path with an extension is treated as a file, so the search starts from its directory.
        If Path.GetExtension(fullPath) <> "" Then
            folder = Path.GetDirectoryName(fullPath)
        End If

        Dim folderName As String
        Dim level As Integer
        For level = 1 To 4
            folderName = Path.GetFileName(folder)
            If (folderName <> ("起動時刻管理")) And (folderName.ToLower() <> ("debug")) Then
                folder = Path.GetDirectoryName(folder)
            Else
                Exit For
            End If
        Next

        ' When the For loop finishes without Exit For, level ends at 5, meaning no matching folder
        ' was found within four levels.
        If level > 4 Then
            Return False
        End If

        Dim folderLength As Integer
        Dim found As Boolean
        Dim searchFolder As String
        Dim version As Integer
        found = False
        searchFolder = folder
        For version = 0 To 9
            ' Checks 20 candidate names, digits 0 to 9 each with and without the underscore, and
            ' any one existing is enough.
            If File.Exists((searchFolder & ("\起動時刻管理0") & version.ToString & ("_.exe"))) = True Then found = True
            If File.Exists((searchFolder & ("\起動時刻管理0") & version.ToString & (".exe"))) = True Then found = True
        Next

        If found = False Then
            Return False
        End If

        folderLength = Len(folder)
        relativePath = Strings.Right(fullPath, Len(fullPath) - folderLength)

        Return True

    End Function

    ''' <summary>
    ''' Counts both '\' and DirectorySeparatorChar, which are the same character on Windows. An
    ''' empty string returns 0.
    ''' </summary>
    Private Function CountBackslashes(ByVal value As String) As Integer

        CountBackslashes = 0

        Dim position As Integer
        Dim character As String

        For position = 1 To Len(value)
            character = Mid(value, position, 1)

            If character = "\" Or character = Path.DirectorySeparatorChar Then
                CountBackslashes = CountBackslashes + 1
            End If
        Next

    End Function

    Private Sub ResetRecordFlags()

        ' Marks every current record enabled and every backup record disabled.
        Dim recordIndex, backupIndex As Integer
        ' This is the reverse of OnMergeClick's start, which disables every current record before
        ' matching.
        For recordIndex = 0 To AppState.ExecutionRecords.Length - 1 Step 1
            AppState.ExecutionRecords(recordIndex).IsEnabled = True
        Next
        For backupIndex = 0 To AppState.BackupExecutionRecords.Length - 1 Step 1
            AppState.BackupExecutionRecords(backupIndex).IsEnabled = False
        Next

    End Sub

End Class

' Lets the user pick a root folder, scans it for files and lists the found paths in two rich text
' boxes, one with full paths and one with file names only, optionally filtered by extension.
' ApplySelectedFolder resolves the combo choice into CurrentFolder and enables Button検索開始.
' RunSearch then fills the shared FoundFiles array, either from the disk or, for the "登録ファイル一覧"
' choice, through LoadFileList, and calls BuildExtensionList and ShowSearchResults. FoundFiles
' keeps slot 0 empty with real entries from index 1, and the list numbering and totals rely on
' that. Clicking a listed line parses the "count(index)  /path" format that ShowSearchResults
' writes; long loops pump Application.DoEvents and let a held right mouse button offer to stop
' early.
Imports System.IO

Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Turns the combo's display text into a folder path, defaulting to the Desktop. Downloads, the
    ''' user folder and Videos are derived from the Desktop's parent, so with the Desktop at
    ''' &lt;profile&gt;\Desktop, "ダウンロード" gives &lt;profile&gt;\DownLoads. A result that does not
    ''' exist ends with a message and leaves CurrentFolder unchanged.
    ''' </summary>
    Private Sub ApplySelectedFolder(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox検索フォルダ.SelectedIndexChanged
        Dim folderPath As String
        Dim selectedName As String = ComboBox検索フォルダ.SelectedItem
        folderPath = Environment.GetFolderPath(Environment.SpecialFolder.Desktop)
        Select Case selectedName
            ' This case has no assignment, so the Desktop path set above is kept.
            Case "デスクトップ"
            Case "マイピクチャ"
                folderPath = Environment.GetFolderPath(Environment.SpecialFolder.MyPictures)
            Case "マイドキュメント"
                folderPath = Environment.GetFolderPath(Environment.SpecialFolder.Personal)
            Case "マイミュージック"
                folderPath = Environment.GetFolderPath(Environment.SpecialFolder.MyMusic)
            Case "ダウンロード"
                folderPath = System.IO.Path.GetDirectoryName(folderPath) & "\DownLoads"
            Case "ユーザー"
                folderPath = System.IO.Path.GetDirectoryName(folderPath)
            Case "マイビデオ"
                folderPath = System.IO.Path.GetDirectoryName(folderPath) & "\Videos"
                ' When Videos is not beside the Desktop, the folder named Videos beside the music
                ' folder is tried instead.
                If Directory.Exists(folderPath) = False Then
                    folderPath = Environment.GetFolderPath(Environment.SpecialFolder.MyMusic)
                    folderPath = System.IO.Path.GetDirectoryName(folderPath) & "\Videos"
                End If
            Case "このAppフォルダ"
                ' StartupPath is the executable's folder, so this picks the folder one level above
                ' it.
                folderPath = System.IO.Path.GetDirectoryName(System.Windows.Forms.Application.StartupPath)
            Case "登録ファイル一覧"
                ' This is a sentinel, not a path, so it skips the existence check. RunSearch,
                ' RefreshResultsIfNeeded and LoadFileList test for this exact text to use the
                ' registered list.
                folderPath = "登録ファイル一覧"
                GoTo HH10
        End Select
        If System.IO.Directory.Exists(folderPath) = False Then
            MsgBox("フォルダがありません")
            Exit Sub
        End If
HH10:
        LabelRootFolda.Text = folderPath
        ' RunSearch reads CurrentFolder, so the choice takes effect only when the search is
        ' started.
        CurrentFolder = folderPath
        Button検索開始.Enabled = True
        CheckBox拡張子指定.Enabled = True
        Label検索数.Focus()

        ' Blinks the search button red three times, about 180 ms in total. Refresh forces each
        ' repaint because Thread.Sleep blocks the UI thread between the colour changes.
        Dim blinkWait As Integer
        blinkWait = 30
        For blinkCount As Integer = 1 To 3
            Button検索開始.BackColor = System.Drawing.Color.Red
            Button検索開始.Refresh()
            System.Threading.Thread.Sleep(blinkWait)
            Button検索開始.BackColor = System.Windows.Forms.Control.DefaultBackColor
            Button検索開始.Refresh()
            System.Threading.Thread.Sleep(blinkWait)
        Next blinkCount

        ' Focuses whichever result box matches CheckBoxファイル名のみ.
        If CheckBoxファイル名のみ.Checked = True Then RichTextBox_AllFileNameのみ.Focus() Else RichTextBox_AllFile.Focus()
    End Sub

    Private Sub OnSearchButtonClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button検索開始.Click
        RunSearch()
    End Sub
    ''' <summary>
    ''' Pass dirIndex = -1 takes only the root's own files; each immediate subfolder is then walked
    ''' recursively by CollectAllFiles, so every file under the root is reached once. Panel検索 stays
    ''' disabled while the scan runs.
    ''' </summary>
    Private Sub RunSearch()
        Dim directories() As String
        Dim searchPath As System.String
        Panel検索.Enabled = False
        If CurrentFolder = "登録ファイル一覧" Then
            LoadFileList()
            GoTo HH20
        End If
        Try
            ' Only a failure to list the root aborts the whole search; errors inside subfolders
            ' are swallowed further down.
            directories = Directory.GetDirectories(CurrentFolder)
        Catch ex As Exception

            MsgBox("読み込めないフォルダが存在するので強制終了します")
            Panel検索.Enabled = True
            Exit Sub

        End Try
        Label検索数.Text = "検索中 : しばらくお待ちください"
        Label検索数.ForeColor = System.Drawing.Color.Red
        Label検索数.Refresh()
        ' Leaves slot 0 empty so that real entries start at index 1.
        ReDim FoundFiles(0)
        For dirIndex As Integer = -1 To directories.Length - 1

            searchPath = CurrentFolder
            If dirIndex >= 0 Then searchPath = directories(dirIndex)
            Dim skipPrefix As String = "Visual Studio"

            ' Skips a subfolder whose name starts with "Visual Studio" and is longer than that
            ' prefix, e.g. "Visual Studio Projects". A folder named exactly "Visual Studio" is
            ' still scanned because the length test comes first.
            If Len(skipPrefix) >= Len(System.IO.Path.GetFileName(searchPath)) OrElse _
            Mid(System.IO.Path.GetFileName(searchPath), 1, Len(skipPrefix)) <> skipPrefix Then

                Label検索数.Text = "検索中 : しばらくお待ちください " & dirIndex & "/  " & directories.Length - 1 & " Dir"
                Label検索数.Refresh()
                ' DoEvents lets the window repaint between folders, and each folder adds a 50 ms
                ' pause before the mouse check.
                Application.DoEvents()
                System.Threading.Thread.Sleep(50)
                ' Control.MouseButtons reads the button state at this instant, so stopping needs
                ' the right button held while this check runs. On Yes the method returns without
                ' rebuilding the extension list or the displayed results.
                If Control.MouseButtons = MouseButtons.Right Then
                    If MsgBox("検索途中ですが終了しますか", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                        Label検索数.Text = "検索途中終了"
                        Label検索数.Refresh()
                        Panel検索.Enabled = True
                        Exit Sub
                    End If
                End If

                ' Errors while reading one subfolder or resolving its shortcuts are caught and
                ' ignored, so the scan moves on to the next folder.
                Try
                    Dim files() As String
                    If dirIndex < 0 Then
                        files = Directory.GetFiles(searchPath, "*", SearchOption.TopDirectoryOnly)

                    Else
                        files = CollectAllFiles(searchPath)
                    End If
                    Dim oldLength As Integer = FoundFiles.Length
                    ' Grows the array by exactly files.Length. For example, with length 1 and 3
                    ' files it becomes length 4, and the files go to slots 1 to 3 through
                    ' oldLength + fileIndex.
                    ReDim Preserve FoundFiles(oldLength - 1 + files.Length - 0)
                    Dim filePath As String
                    Dim linkTarget As String, linkArguments As String
                    Dim linkResolved As Boolean
                    For fileIndex As Integer = 0 To files.Length - 1
                        filePath = files(fileIndex)
                        ' A .lnk shortcut is replaced by its target when that target exists as a
                        ' file or a folder, otherwise by the marker "Lnk変換不能", so each slot still
                        ' stands for one found file.
                        If System.IO.Path.GetExtension(filePath).ToLower = ".lnk" Then
                            ReadShortcutTarget(filePath, linkTarget, linkArguments, linkResolved)
                            If System.IO.File.Exists(linkTarget) Or System.IO.Directory.Exists(linkTarget) Then
                                FoundFiles(oldLength + fileIndex) = linkTarget
                            Else
                                FoundFiles(oldLength + fileIndex) = "Lnk変換不能"
                            End If
                        Else
                            FoundFiles(oldLength + fileIndex) = files(fileIndex)
                        End If
                    Next fileIndex
                Catch exc As Exception
                End Try
            End If
        Next

HH20:
        ' The registered-list branch rejoins here, so both sources get the same extension list and
        ' display.
        BuildExtensionList() '整理
        ShowSearchResults()
        _isNewSearch = True

        RichTextBox_AllFile.Refresh()
        RichTextBox_AllFileNameのみ.Refresh()
        ' The combo is enabled only when at least two extensions were found. LabelCombo点滅用 is laid
        ' over it and shown and hidden three times, 30 ms each.
        If ComboBox拡張子.Items.Count >= 2 Then
            ComboBox拡張子.Enabled = True
            Dim blinkWait As Integer
            blinkWait = 30
            With LabelCombo点滅用
                .Location = ComboBox拡張子.Location
                .Size = ComboBox拡張子.Size
                For blinkCount As Integer = 1 To 3
                    .Visible = True
                    .Refresh()
                    System.Threading.Thread.Sleep(blinkWait)
                    .Visible = False
                    ComboBox拡張子.Refresh()
                    System.Threading.Thread.Sleep(blinkWait)
                Next blinkCount

            End With
        End If
        ' Only ApplySelectedFolder re-enables the button, so a new scan needs a folder to be
        ' chosen again.
        Button検索開始.Enabled = False
    End Sub
    ''' <summary>
    ''' Flattens a folder tree into an array of file paths by filling one shared list through
    ''' AddFilesRecursive.
    ''' </summary>
    Private Function CollectAllFiles(ByVal folder As String) As String()
        Dim result As New System.Collections.Generic.List(Of String)
        AddFilesRecursive(folder, result)
        Return result.ToArray()
    End Function
    ''' <summary>
    ''' Works depth-first: a folder's own files are added before its subfolders are visited. If
    ''' listing throws, that folder's subtree is skipped, but files already added by GetFiles stay
    ''' in the list.
    ''' </summary>
    Private Sub AddFilesRecursive(ByVal folder As String, ByVal result As System.Collections.Generic.List(Of String))
        Dim subFolders() As String
        Try
            result.AddRange(Directory.GetFiles(folder))
            subFolders = Directory.GetDirectories(folder)
        Catch ex As Exception
            Exit Sub
        End Try
        For Each subFolder As String In subFolders
            AddFilesRecursive(subFolder, result)
        Next
    End Sub
    ''' <summary>
    ''' Collects the distinct extensions of FoundFiles into _extensionFilters, sorts them and fills
    ''' ComboBox拡張子. Slot 0 stays empty, and VB compares Nothing as equal to "", so the empty
    ''' FoundFiles(0) and files without an extension never add an entry.
    ''' </summary>
    Private Sub BuildExtensionList()

        ReDim _extensionFilters(0)
        Dim extCount As Integer = 0
        Dim startIndex As Integer = 0
        For fileIndex As Integer = startIndex To FoundFiles.Length - 1
            Dim filePath As String
            filePath = FoundFiles(fileIndex)
            Dim extension As String
            Dim found As Boolean
            Dim k As Integer
            If filePath <> "" Then
                extension = System.IO.Path.GetExtension(filePath).ToUpper
                found = False
                ' Linear search over the stored entries; setting k past extCount ends the loop at
                ' the first match.
                For k = 0 To extCount
                    If _extensionFilters(k) = extension Then
                        found = True
                        k = extCount + 10
                    End If
                Next k
                If found = False Then
                    extCount += 1
                    ReDim Preserve _extensionFilters(extCount)
                    _extensionFilters(extCount) = extension
                End If
                ' Every 97th index updates the progress label and pumps messages.
                If fileIndex Mod 97 = 0 Then
                    Label検索数.Text = "/検索中 : しばらくお待ちください " & extCount & " / " & fileIndex & "/  " & FoundFiles.Length - 1
                    Label検索数.Refresh()
                    Application.DoEvents()
                End If
            End If
        Next fileIndex

        ' Drops the leading dot from each stored extension, so ".JPG" becomes "JPG".
        For filterIndex As Integer = 0 To _extensionFilters.Length - 1
            Dim filterText As String
            filterText = _extensionFilters(filterIndex)
            If filterText = "" Then

            Else
                If Len(filterText) = 1 Then
                    filterText = ""
                Else
                    filterText = Mid(filterText, 2, Len(filterText) - 1)
                    _extensionFilters(filterIndex) = filterText
                End If
            End If
        Next filterIndex

        ' Bubble sort by String comparison, one pass per element. The empty slot 0 sorts ahead of
        ' every extension and so stays at index 0, which is why the combo is filled from index 1
        ' to extCount.
        For pass As Integer = 0 To _extensionFilters.Length - 1
            For j As Integer = 0 To _extensionFilters.Length - 1 - 1
                Dim nextIndex As Integer = j + 1
                Dim current As String = _extensionFilters(j)
                Dim following As String = _extensionFilters(nextIndex)
                If current > following Then
                    _extensionFilters(j) = following
                    _extensionFilters(nextIndex) = current
                End If

            Next j
        Next pass
        ComboBox拡張子.Items.Clear()
        For j As Integer = 1 To extCount
            ComboBox拡張子.Items.Add(_extensionFilters(j))
        Next j
    End Sub
    ''' <summary>
    ''' Rebuilds both result boxes from FoundFiles. Every entry is listed (GG10) when TextBox拡張子 has
    ''' no usable text or CheckBox拡張子指定 is unchecked; otherwise only entries whose lower-cased
    ''' extension equals the filter are listed (GG20). Lines read "count(index)  /full path" in
    ''' RichTextBox_AllFile and "count(index) /file name" in RichTextBox_AllFileNameのみ.
    ''' </summary>
    Private Sub ShowSearchResults()
        Dim matchCount As Integer
        Label検索数.Text = "検索中 : しばらくお待ちください"
        Label検索数.ForeColor = System.Drawing.Color.Orange
        Label検索数.Refresh()
        Panel検索.Enabled = False
        RichTextBox_AllFile.Enabled = False
        RichTextBox_AllFileNameのみ.Enabled = False
        Dim extFilter As String
        Dim allText As String = ""
        Dim nameText As String = ""

        ' Normalizes the filter so it matches GetExtension(...).ToLower: "*.JPG" becomes ".jpg"
        ' and "jpg" becomes ".jpg".
        extFilter = TextBox拡張子.Text
        If extFilter = "" Then GoTo GG10
        If extFilter = "*" Or extFilter = "*.*" Then GoTo GG10
        extFilter = extFilter.ToLower
        If Mid(extFilter, 1, 1) = "*" Then extFilter = Mid(extFilter, 2, Len(extFilter) - 1)
        If Mid(extFilter, 1, 1) <> "." Then extFilter = "." & extFilter
        matchCount = 0
        ' An unchecked box falls through to GG10, which clears extFilter so the summary shows no
        ' filter.
        If CheckBox拡張子指定.Checked = True Then GoTo GG20
GG10:
        extFilter = ""
        ' Rounds up to a multiple of 5000 for the block loop. Length 12001 gives Int(12000/5000 +
        ' 1) * 5000 = 15000, so the blocks are 0, 5000, 10000 and 15000, and indices start at 1,
        ' skipping slot 0.
        Dim allLimit As Integer = Int((FoundFiles.Length - 1) / 5000 + 1) * 5000
        Dim pathBuffer As String = ""
        Dim nameBuffer As String = ""
        Dim allStart As Integer = 0

        For allBlock As Integer = allStart To allLimit Step 5000
            For allOffset As Integer = 1 To 5000
                Dim allIndex As Integer = allBlock + allOffset
                ' Past the last entry, both loop variables are pushed to their limits so that both
                ' loops end.
                If allIndex > FoundFiles.Length - 1 Then
                    allBlock = allLimit
                    allOffset = 5000
                Else
                    Dim allFileName As String
                    Try
                        allFileName = System.IO.Path.GetFileName(FoundFiles(allIndex))
                        matchCount += 1
                        ' Lines are gathered in the block buffers and merged into allText and
                        ' nameText after each block of 5000.
                        pathBuffer += matchCount & "(" & allIndex & ")  /" & FoundFiles(allIndex) & vbCrLf
                        nameBuffer += matchCount & "(" & allIndex & ") /" & allFileName & vbCrLf
                    Catch exm As Exception
                    End Try

                    ' Every 297th index shows progress and checks for a held right button. On Yes
                    ' the buffered lines are flushed into the totals, and GG30 shows the partial
                    ' list.
                    If allIndex Mod 297 = 0 Then
                        Label検索数.Text = "検索中 : しばらくお待ちください " & matchCount & " / " & allIndex & "/  " & FoundFiles.Length - 1
                        Label検索数.Refresh()
                        Application.DoEvents()

                        If Control.MouseButtons = MouseButtons.Right Then
                            If MsgBox("検索途中ですが終了しますか", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                                Label検索数.Text = "検索途中終了"
                                Label検索数.Refresh()
                                Panel検索.Enabled = True

                                allText += pathBuffer
                                nameText += nameBuffer
                                pathBuffer = ""
                                nameBuffer = ""
                                GoTo GG30
                            End If
                        End If
                    End If
                End If
            Next allOffset
            allText += pathBuffer
            nameText += nameBuffer
            pathBuffer = ""
            nameBuffer = ""
        Next allBlock

        allText += pathBuffer
        nameText += nameBuffer
        pathBuffer = ""
        nameBuffer = ""
        GoTo GG40
GG20:
        ' Uses the same block scheme as GG10, but only matching entries are numbered. matchCount
        ' counts matches, while the index in parentheses still points into FoundFiles.
        Dim matchLimit As Integer = Int((FoundFiles.Length - 1) / 5000 + 1) * 5000
        Dim matchPathBuffer As String = ""
        Dim matchNameBuffer As String = ""
        Dim matchStart As Integer = 0

        For matchBlock As Integer = matchStart To matchLimit Step 5000
            For matchOffset As Integer = 1 To 5000
                Dim matchIndex As Integer = matchBlock + matchOffset
                If matchIndex > FoundFiles.Length - 1 Then
                    matchBlock = matchLimit
                    matchOffset = 5000
                Else
                    Dim matchPath As String
                    Dim matchExtension As String
                    ' An entry that throws while its extension is read is skipped.
                    Try
                        matchPath = FoundFiles(matchIndex)
                        matchExtension = System.IO.Path.GetExtension(matchPath).ToLower
                        If extFilter = matchExtension Then
                            Dim matchFileName As String
                            matchFileName = System.IO.Path.GetFileName(FoundFiles(matchIndex))
                            matchCount += 1
                            matchPathBuffer += matchCount & "(" & matchIndex & ")  /" & FoundFiles(matchIndex) & vbCrLf
                            matchNameBuffer += matchCount & "(" & matchIndex & ") /" & matchFileName & vbCrLf
                        End If
                    Catch exm As Exception
                    End Try

                    If matchIndex Mod 297 = 0 Then
                        Label検索数.Text = "検索中 : しばらくお待ちください " & matchCount & " / " & matchIndex & "/  " & FoundFiles.Length - 1
                        Label検索数.Refresh()
                        Application.DoEvents()

                        If Control.MouseButtons = MouseButtons.Right Then
                            If MsgBox("検索途中ですが終了しますか", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                                Label検索数.Text = "検索途中終了"
                                Label検索数.Refresh()
                                Panel検索.Enabled = True

                                allText += matchPathBuffer
                                nameText += matchNameBuffer
                                matchPathBuffer = ""
                                matchNameBuffer = ""
                                GoTo GG30
                            End If
                        End If
                    End If
                End If
            Next matchOffset

            allText += matchPathBuffer
            nameText += matchNameBuffer
            matchPathBuffer = ""
            matchNameBuffer = ""

        Next matchBlock

        allText += matchPathBuffer
        nameText += matchNameBuffer
        matchPathBuffer = ""
        matchNameBuffer = ""
        GoTo GG40

' The search stopped early: the partial lists are shown, and the label keeps "検索途中終了" instead of
' the match summary.
GG30:
        Label検索数.Text = "検索途中終了"
        Label検索数.Refresh()
        Application.DoEvents()
        RichTextBox_AllFile.Text = allText
        Application.DoEvents()
        RichTextBox_AllFileNameのみ.Text = nameText
        Application.DoEvents()

        GoTo GG60

' The search finished: the label shows the filter in 「」 when one was applied, then "該当 matches /
' 総数 total". The total is FoundFiles.Length - 1 because slot 0 is unused.
GG40:
        Application.DoEvents()
        RichTextBox_AllFile.Text = allText
        Application.DoEvents()

        RichTextBox_AllFileNameのみ.Text = nameText
        Application.DoEvents()
        Label検索数.Text = ""
        If extFilter <> "" Then
            Label検索数.Text = "「" & extFilter & "」"
        End If
        Panel検索.Enabled = True
        With Label検索数
            .Text += "該当 " & matchCount & " / 総数 " & FoundFiles.Length - 1
        End With
GG60:
        ' The second BackColor assignment wins, matching the label to the tab page background.
        Label検索数.BackColor = System.Windows.Forms.Control.DefaultBackColor
        Label検索数.BackColor = TabPageファイル読込.BackColor
        Label検索数.ForeColor = System.Windows.Forms.Control.DefaultForeColor
        Label検索数.Refresh()
        Application.DoEvents()
        RichTextBox_AllFile.Enabled = True
        RichTextBox_AllFileNameのみ.Enabled = True
        If RichTextBox_AllFile.Visible Then RichTextBox_AllFile.Focus()
        ' When both boxes are visible, RichTextBox_AllFileNameのみ ends up with focus because it is focused
        ' last.
        If RichTextBox_AllFileNameのみ.Visible Then RichTextBox_AllFileNameのみ.Focus()
    End Sub

    ''' <summary>
    ''' Changes are ignored while _isAutoStarting is True.
    ''' </summary>
    Private Sub CheckBox拡張子指定_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox拡張子指定.CheckedChanged
        If _isAutoStarting Then Exit Sub
        RefreshResultsIfNeeded()
    End Sub
    Private Sub RefreshResultsIfNeeded()

        ' _forceSearch overrides both _isApplyingExtension and the pending-check flag. When the box is
        ' cleared, a pending check is consumed once and nothing is redrawn.
        If _forceSearch Then
        ElseIf _isApplyingExtension Then
            Exit Sub
        Else
            If CheckBox拡張子指定.Checked = False Then
                If _hasPendingCheck Then
                    _hasPendingCheck = False
                    Exit Sub
                End If
            Else
                ' Checking the box clears any pending check, so the next uncheck redraws.
                _hasPendingCheck = False
            End If
        End If

        ' A disabled Button検索開始 marks a completed search, since RunSearch disables it at the
        ' end. The display is rebuilt from FoundFiles without rescanning the disk.
        If (Directory.Exists(CurrentFolder) Or CurrentFolder = "登録ファイル一覧") AndAlso Button検索開始.Enabled = False Then

            Dim notice As String = ""
            ' With 3000 or more entries the user is always asked, with an added warning line.
            ' Below that, _forceSearch skips the question and redraws directly.
            If FoundFiles.Length >= 3000 Then
                notice = "検索ファイル総数がかなり多いですが" & vbCrLf
            Else
                If _forceSearch Then GoTo HF10
            End If
            If MsgBox(notice & "再検索しますか", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then

HF10:
                ShowSearchResults()
            End If
        End If

        RichTextBox_AllFile.Refresh()
        RichTextBox_AllFileNameのみ.Refresh()
    End Sub

    ''' <summary>
    ''' Fills FoundFiles from the registered-list file DataFilePath, read as UTF-16 through
    ''' Encoding.Unicode, instead of scanning the disk. It does so only when CurrentFolder is the
    ''' sentinel. Each listed path that exists as a file or folder is kept once, from slot 1 on.
    ''' </summary>
    Private Sub LoadFileList()
        ReDim FoundFiles(0)
        If File.Exists(DataFilePath) And CurrentFolder = "登録ファイル一覧" Then
            Dim entries(0) As String
            Dim listPath As String
            listPath = DataFilePath '登録ファイル一覧ファイルパス
            If System.IO.File.Exists(listPath) = False Then

                MsgBox(DataFilePath & " が見つかりません")
                Exit Sub
            End If
            Dim reader As System.IO.StreamReader = My.Computer.FileSystem.OpenTextFileReader(listPath, System.Text.Encoding.Unicode)

            Dim isDuplicate As Boolean
            Dim entryCount As Integer
            Dim lineText As String
            Try

                ' The first line is read and discarded before the loop, so it never becomes an
                ' entry.
                lineText = reader.ReadLine
                entryCount = 0
                ReDim entries(0)
                entries(0) = ""
                Do While 1 <> 0
                    lineText = reader.ReadLine
                    ' An empty line or "end" in any letter case ends the list. End of file also
                    ' ends it, because ReadLine's Nothing compares equal to "".
                    If lineText = "" Then Exit Do
                    If lineText.ToLower = "end" Then Exit Do
                    isDuplicate = False
                    ' Each line is tested for a duplicate against all kept entries, including the
                    ' empty entries(0). Lines reading "なし" are skipped, and only paths that exist
                    ' right now are kept.
                    For k As Integer = 0 To entries.Length - 1
                        If lineText = entries(k) Then isDuplicate = True
                    Next k
                    If lineText = "なし" Then isDuplicate = True
                    If isDuplicate = False Then
                        If System.IO.File.Exists(lineText) Then
                            entryCount += 1
                            ReDim Preserve entries(entryCount)
                            entries(entryCount) = lineText
                        ElseIf System.IO.Directory.Exists(lineText) Then
                            entryCount += 1
                            ReDim Preserve entries(entryCount)
                            entries(entryCount) = lineText
                        End If
                    End If

                Loop
                reader.Close()
            Catch exd As Exception

            End Try
            ReDim FoundFiles(0)
            Dim fileCount As Integer = 0
            ' Existence is checked again while copying, and entries start at FoundFiles(1), as
            ' after a disk scan.
            For k As Integer = 0 To entries.Length - 1
                Dim entry As String = entries(k)
                If entry = "" Then Continue For
                If System.IO.File.Exists(entry) = False And System.IO.Directory.Exists(entry) = False Then
                    Continue For
                End If
                fileCount += 1
                ReDim Preserve FoundFiles(fileCount)
                FoundFiles(fileCount) = entry
            Next k

        End If
    End Sub
    ''' <summary>
    ''' A right click first selects the line under the pointer, then passes its path to
    ''' HostOpen.Start.
    ''' </summary>
    Private Sub OpenResultOnRightClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles RichTextBox_AllFile.MouseDown

        If e.Button = MouseButtons.Right Then
            SelectResultAtPoint(e.X, e.Y)
            Dim targetPath As String = Label挿入File名.Text
            ' Label挿入File名.Text was just set by SelectResultAtPoint, and only an existing file or
            ' folder is opened.
            If System.IO.File.Exists(targetPath) = False And System.IO.Directory.Exists(targetPath) = False Then Exit Sub

            ' The box is disabled during a 2-second pause on the UI thread, then re-enabled and
            ' refocused.
            RichTextBox_AllFile.Enabled = False
            HostOpen.Start(targetPath)
            System.Threading.Thread.Sleep(2000)
            RichTextBox_AllFile.Enabled = True
            RichTextBox_AllFile.Focus()
        End If
    End Sub
    Private Sub FocusResults(ByVal sender As Object, ByVal e As System.EventArgs) Handles RichTextBox_AllFile.MouseEnter

        RichTextBox_AllFile.Focus()
    End Sub


    ''' <summary>
    ''' Any button release selects the line under the pointer. A right click therefore runs
    ''' SelectResultAtPoint on MouseDown and again on MouseUp.
    ''' </summary>
    Private Sub OnResultMouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles RichTextBox_AllFile.MouseUp
        SelectResultAtPoint(e.X, e.Y)
    End Sub

    ''' <summary>
    ''' Maps a point in RichTextBox_AllFile to its line and highlights that line's "count(index)"
    ''' prefix. The path after the first "/" goes into Label挿入File名 and to LoadPreview, and
    ''' _currentLine keeps the line number.
    ''' </summary>
    Private Sub SelectResultAtPoint(ByVal x As Integer, ByVal y As Integer)
        Label検索数.Focus()
        Dim closeIndex As Integer
        Dim charText As String, lineText As String
        Dim charIndex As Integer, lineIndex As Integer, lineStart As Integer
        Dim blankImage As System.Drawing.Bitmap
        Dim mousePoint As System.Drawing.Point

        mousePoint = New System.Drawing.Point(x, y)
        charIndex = RichTextBox_AllFile.GetCharIndexFromPosition(mousePoint) '－－マウス座標の文字インデックスを取得する

        lineIndex = RichTextBox_AllFile.GetLineFromCharIndex(charIndex)

        lineStart = RichTextBox_AllFile.GetFirstCharIndexFromLine(lineIndex) '行の先頭文字のインデックス
        _currentLine = lineIndex
        ' Lines(lineIndex) throws for an index past the text, as in an empty box. In that case an
        ' empty 80×80 image is shown as the preview, with the clone handed over and the original
        ' disposed, and the label reads "ファイルなし".
        Try
            lineText = RichTextBox_AllFile.Lines(lineIndex)
        Catch exm As Exception
            blankImage = New System.Drawing.Bitmap(80, 80)
            SetPreviewImage(DirectCast(blankImage.Clone(), System.Drawing.Image))
            blankImage.Dispose()
            Label挿入File名.Text = "ファイルなし"
            Exit Sub
        End Try
        ' Finds the first ")", and closeIndex stays 1 if there is none; the loop ends by pushing
        ' pos to the last position. Only the second SelectionLength assignment takes effect,
        ' selecting from the line start through that ")".
        closeIndex = 1
        For pos As Integer = 1 To Len(lineText)

            charText = Mid(lineText, pos, 1)
            If charText = ")" Then
                closeIndex = pos
                pos = Len(lineText)
            End If
        Next pos
        RichTextBox_AllFile.SelectionStart = lineStart
        RichTextBox_AllFile.SelectionLength = Len(lineText)

        RichTextBox_AllFile.SelectionLength = closeIndex

        ' For "3(57)  /C:\a\b.txt", the ")" at 5 selects "3(57)", and the "/" at 8 gives
        ' slashIndex 9 and the path "C:\a\b.txt". Windows paths use backslashes, so the first "/"
        ' is the separator that ShowSearchResults wrote. With no "/", the whole line is used.
        Dim slashIndex As Integer = 0
        For pos As Integer = 1 To Len(lineText)
            Dim slashText As String = Mid(lineText, pos, 1)
            If slashText = "/" Then
                slashIndex = pos + 1
                pos = 10000
            End If
        Next pos
        If slashIndex >= 1 Then lineText = Mid(lineText, slashIndex, Len(lineText) - slashIndex + 1)

        Label挿入File名.Text = lineText
        LoadPreview(lineText)

        RichTextBox_AllFile.Focus()
    End Sub

End Class

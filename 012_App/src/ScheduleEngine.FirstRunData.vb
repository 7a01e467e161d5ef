' Seeds and maintains the scheduler's tables held in AppState: option rules (ScheduleRules),
' programs (MenuItems), target files and folders (AlternateMenuItems) and schedule entries
' (SelectedEntries), whose rows point into the other three tables by index.
' LoadFilesAndBuildSchedule builds a first-run set from BasicItems, bundled files, a media picker
' dialog and Favorites shortcuts. RunScheduleLoop feeds the defaultSchedule rows to
' AddScheduleEntry, which first registers any missing program, file or option through the main
' form. RefreshSchedule, MigrateMediaPlayerEntries and ApplyLocalizedLabels later rewrite rows and
' option names and keep the name-and-index pairs stored in entries in step. The AppState fields
' ClickCount, DragStartX, OpenCount, LastOpenedTime, ReadyCount and ReadCount serve as the current
' exe, file, kind, time and option values, set just before main-form calls such as
' StoreCurrentRecord and IsDuplicateEntry.
Partial Public Class ScheduleEngine

    ''' <summary>
    ''' Builds the first-run data in a fixed order: option rules from BasicItems, then the file list
    ''' (bundled files, Documents, picker choices, Favorites shortcuts, help file), then up to
    ''' sixteen default entries. Entries refer to rules and files by index, so the index lookups
    ''' after each list is built must run before the entry loop. The picker dialog is modal, so this
    ''' call blocks until the user closes it.
    ''' </summary>
    Public Sub LoadFilesAndBuildSchedule()

        ' Names of the BasicItems rules at fixed positions (2 to 9, 13 and 14), captured while the
        ' rules are written so the rules can be found again by name after SkipToNext.
        Dim selectOption As String = Nothing
        Dim timeSignalOption As String = Nothing
        Dim topRightOption As String = Nothing
        Dim bottomRightOption As String = Nothing
        Dim topLeftOption As String = Nothing
        Dim bottomLeftOption As String = Nothing
        Dim timerOption As String = Nothing
        Dim clockOption As String = Nothing
        Dim urlOption As String = Nothing
        Dim startMessageOption As String = Nothing

        ' BasicItems holds four values per rule, so its 60 values give CInt(60 / 4 - 1) = 14, that
        ' is 15 rules; ReDim Preserve keeps any other fields already stored at those positions and
        ' drops rules beyond index 14.
        ReDim Preserve AppState.ScheduleRules(CInt(BasicItems.Length / 4 - 1))
        For i As Integer = 0 To CInt(BasicItems.Length / 4 - 1)
            AppState.ScheduleRules(i).Comment = ""
            ' The first value of each group is not read; values 1 to 3 become IsActive, Name and
            ' Comment, so rule i comes from BasicItems(4i+1) to BasicItems(4i+3).
            AppState.ScheduleRules(i).IsActive = BasicItems(i * 4 + 1)
            AppState.ScheduleRules(i).Name = BasicItems(i * 4 + 2)
            AppState.ScheduleRules(i).Comment = BasicItems(i * 4 + 3)
            ' Positions are fixed by BasicItems: 2 holds "/select,", 3 " /時報", 4 to 7 the options
            ' named 右上, 右下, 左上 and 左下, 8 the clock and 9 the timer option, 13 a URL and 14 the
            ' startup message.
            If i = 2 Then selectOption = AppState.ScheduleRules(i).Name
            If i = 3 Then timeSignalOption = AppState.ScheduleRules(i).Name
            If i = 4 Then topRightOption = AppState.ScheduleRules(i).Name
            If i = 5 Then bottomRightOption = AppState.ScheduleRules(i).Name
            If i = 6 Then topLeftOption = AppState.ScheduleRules(i).Name
            If i = 7 Then bottomLeftOption = AppState.ScheduleRules(i).Name
            If i = 9 Then timerOption = AppState.ScheduleRules(i).Name
            If i = 8 Then clockOption = AppState.ScheduleRules(i).Name
            If i = 13 Then urlOption = AppState.ScheduleRules(i).Name
            If i = 14 Then startMessageOption = AppState.ScheduleRules(i).Name
        Next
        ' SkipToNext runs between the two passes; the indexes below are taken by name afterwards
        ' rather than from the positions used while writing the rules.
        AppState.MainFormInstance.SkipToNext()

        ' Each index stays 0 (rule 0) when its name is not found, and because the search loop
        ' never stops early the last rule with a matching name wins.
        Dim selectIndex As Integer = 0
        Dim timeSignalIndex As Integer = 0
        Dim topRightIndex As Integer = 0
        Dim bottomRightIndex As Integer = 0
        Dim topLeftIndex As Integer = 0
        Dim bottomLeftIndex As Integer = 0
        Dim timerIndex As Integer = 0
        Dim urlIndex As Integer = 0
        Dim startMessageIndex As Integer = 0
        Dim clockIndex As Integer = 0

        For j As Integer = 0 To AppState.ScheduleRules.Length - 1
            If AppState.ScheduleRules(j).Name = selectOption Then selectIndex = j
            If AppState.ScheduleRules(j).Name = timeSignalOption Then timeSignalIndex = j
            If AppState.ScheduleRules(j).Name = topRightOption Then topRightIndex = j
            If AppState.ScheduleRules(j).Name = bottomRightOption Then bottomRightIndex = j
            If AppState.ScheduleRules(j).Name = topLeftOption Then topLeftIndex = j
            If AppState.ScheduleRules(j).Name = bottomLeftOption Then bottomLeftIndex = j
            If AppState.ScheduleRules(j).Name = timerOption Then timerIndex = j
            If AppState.ScheduleRules(j).Name = urlOption Then urlIndex = j
            If AppState.ScheduleRules(j).Name = startMessageOption Then startMessageIndex = j
            If AppState.ScheduleRules(j).Name = clockOption Then clockIndex = j
        Next

        '同梱ファイル
        Dim stride As Integer = 1
        ' ReDim without Preserve discards any existing file items; the list restarts with exactly
        ' one slot per bundledFiles name.
        ReDim AppState.AlternateMenuItems(2)
        ' The empty first name makes slot 0 the startup folder itself: its path is
        ' Application.StartupPath plus a backslash, which is not a file but passes
        ' Directory.Exists, so it is marked found and gets an empty Path. Later steps use index 0
        ' as their fallback file.
        Dim bundledFiles() As String = {"", "Sample2.png", "ReadMe.txt"}
        Dim sample2Index As Integer = 0
        Dim sample3Index As Integer = 0
        Dim sample2Path As String = Nothing
        Dim sample3Path As String = Nothing

        ' stride is 1, so bundledFiles(i) is simply the name for slot i.
        For i As Integer = 0 To AppState.AlternateMenuItems.Length - 1
            Dim fileName As String = bundledFiles(i * stride + 0)
            If fileName = "Sample2.png" Then sample2Index = i
            If fileName = "Sample3.png" Then sample3Index = i
            ' Each name is looked for directly in the startup folder first; only a .png missing
            ' there is redirected to the 使用Files subfolder. Sample2.png thus becomes
            ' StartupPath\使用Files\Sample2.png when absent from the startup folder, while a missing
            ' ReadMe.txt keeps its startup-folder path and is marked not found.
            Dim fullPath As String = Application.StartupPath & "\" & fileName
            If Not System.IO.File.Exists(fullPath) Then
                Dim ext As String = System.IO.Path.GetExtension(Application.StartupPath & "\使用Files\" & fileName).ToLower
                If ext = ".png" Then
                    fullPath = Application.StartupPath & "\使用Files\" & fileName
                End If
            End If
            fileName = fullPath
            ' Title holds the full path, Path only the file name, and Caption the extension
            ' including its dot, such as ".png"; the entries built later copy these three fields.
            AppState.AlternateMenuItems(i).Title = fileName
            AppState.AlternateMenuItems(i).Path = System.IO.Path.GetFileName(fileName)
            ' sample2Path is remembered so the Sample2 slot can be found again by Title after more
            ' items are appended.
            If i = sample2Index Then sample2Path = fileName
            If i = sample3Index Then sample3Path = fileName
            Dim found As Boolean = True
            ' IsSelected records whether the path exists as either a file or a folder.
            If Not System.IO.File.Exists(fileName) AndAlso Not System.IO.Directory.Exists(fileName) Then
                found = False
            End If
            AppState.AlternateMenuItems(i).IsSelected = found
            AppState.AlternateMenuItems(i).Caption = System.IO.Path.GetExtension(fileName)
        Next

        'マイドキュメント
        Dim documentsFolder As String = Environment.GetFolderPath(Environment.SpecialFolder.Personal)
        ' Documents is appended as a folder item and marked selected without checking that it
        ' exists.
        Dim documentsItem As Integer = AppState.AlternateMenuItems.Length
        ReDim Preserve AppState.AlternateMenuItems(documentsItem)
        AppState.AlternateMenuItems(documentsItem).Title = documentsFolder
        AppState.AlternateMenuItems(documentsItem).Path = System.IO.Path.GetFileName(documentsFolder)
        AppState.AlternateMenuItems(documentsItem).IsSelected = True
        AppState.AlternateMenuItems(documentsItem).Caption = ""
        AppState.AlternateMenuItems(documentsItem).IsFolder = True

        ' The dialog is modal; after it returns, its MusicPath, PicturePath and PlaylistPath are
        ' copied into slot 0 of the three candidate lists, so slot 0 always holds the user's
        ' choice while slots 1 to 4 keep their existing contents.
        Dim picker As New MediaPickerForm
        picker.ShowDialog()
        AppState.SavedPaths(0) = picker.MusicPath
        picker.PictureCandidates(0) = picker.PicturePath
        picker.PlaylistTracks(0) = picker.PlaylistPath

        ' Up to five pictures are appended. A candidate is taken when it is slot 0 or differs from
        ' slot 0, and is non-empty and an existing file. Example: slots {a.jpg, a.jpg, b.jpg, "",
        ' ""} add a.jpg and b.jpg, provided both files exist.
        For k As Integer = 0 To 4
            Dim picturePath As String = picker.PictureCandidates(k)
            If (k = 0 Or picturePath <> picker.PictureCandidates(0)) AndAlso picturePath <> "" AndAlso System.IO.File.Exists(picturePath) Then
                Dim newItem As Integer = AppState.AlternateMenuItems.Length
                ReDim Preserve AppState.AlternateMenuItems(newItem)
                AppState.AlternateMenuItems(newItem).Title = picturePath
                AppState.AlternateMenuItems(newItem).Path = System.IO.Path.GetFileName(picturePath)
                AppState.AlternateMenuItems(newItem).IsSelected = True
                AppState.AlternateMenuItems(newItem).Caption = System.IO.Path.GetExtension(picturePath)
            End If
        Next

        ' Same rule for music paths, read from AppState.SavedPaths instead of the picker.
        For k As Integer = 0 To 4
            Dim musicPath As String = AppState.SavedPaths(k)
            If (k = 0 Or musicPath <> AppState.SavedPaths(0)) AndAlso musicPath <> "" AndAlso System.IO.File.Exists(musicPath) Then
                Dim newItem As Integer = AppState.AlternateMenuItems.Length
                ReDim Preserve AppState.AlternateMenuItems(newItem)
                AppState.AlternateMenuItems(newItem).Title = musicPath
                AppState.AlternateMenuItems(newItem).Path = System.IO.Path.GetFileName(musicPath)
                AppState.AlternateMenuItems(newItem).IsSelected = True
                AppState.AlternateMenuItems(newItem).Caption = System.IO.Path.GetExtension(musicPath)
            End If
        Next

        ' Same rule for playlist tracks; the picker is closed only after all three lists have been
        ' read from it.
        For k As Integer = 0 To 4
            Dim trackPath As String = picker.PlaylistTracks(k)
            If (k = 0 Or trackPath <> picker.PlaylistTracks(0)) AndAlso trackPath <> "" AndAlso System.IO.File.Exists(trackPath) Then
                Dim newItem As Integer = AppState.AlternateMenuItems.Length
                ReDim Preserve AppState.AlternateMenuItems(newItem)
                AppState.AlternateMenuItems(newItem).Title = trackPath
                AppState.AlternateMenuItems(newItem).Path = System.IO.Path.GetFileName(trackPath)
                AppState.AlternateMenuItems(newItem).IsSelected = True
                AppState.AlternateMenuItems(newItem).Caption = System.IO.Path.GetExtension(trackPath)
            End If
        Next
        picker.Close()

        'お気に入り
        Dim shortcutIndex As Integer = -1
        ' CollectShortcutPaths fills at most five .url paths from Favorites; each existing one is
        ' appended, and lastShortcutPath keeps the last appended, which step 12 of the entry loop
        ' uses as its file.
        Dim shortcutPaths(4) As String
        Dim lastShortcutPath As String = Nothing
        CollectShortcutPaths(shortcutPaths)
        For k As Integer = 0 To 4
            Dim shortcutPath As String = shortcutPaths(k)
            If shortcutPath <> "" AndAlso System.IO.File.Exists(shortcutPath) Then
                Dim newItem As Integer = AppState.AlternateMenuItems.Length
                ReDim Preserve AppState.AlternateMenuItems(newItem)
                AppState.AlternateMenuItems(newItem).Title = shortcutPath
                AppState.AlternateMenuItems(newItem).Path = System.IO.Path.GetFileName(shortcutPath)
                AppState.AlternateMenuItems(newItem).IsSelected = True
                AppState.AlternateMenuItems(newItem).Caption = System.IO.Path.GetExtension(shortcutPath)
                lastShortcutPath = shortcutPath
            End If
        Next

        ' The help file is appended as a file item only when it exists.
        If System.IO.File.Exists(AppState.StartTimeHelpFileName) Then
            Dim helpPath As String = AppState.StartTimeHelpFileName
            Dim newItem As Integer = AppState.AlternateMenuItems.Length
            ReDim Preserve AppState.AlternateMenuItems(newItem)
            AppState.AlternateMenuItems(newItem).Title = helpPath
            AppState.AlternateMenuItems(newItem).Path = System.IO.Path.GetFileName(helpPath)
            AppState.AlternateMenuItems(newItem).IsSelected = True
            AppState.AlternateMenuItems(newItem).Caption = System.IO.Path.GetExtension(helpPath)
        End If
        AppState.MainFormInstance.StopPlayback()

        ' Items were appended after bundledFiles, so indexes are looked up again by Title. Each
        ' stays 0, the startup folder, when its path was not added, and for equal titles the last
        ' match wins. shortcutIndex instead starts at -1 so step 12 can tell that no shortcut was
        ' added.
        Dim documentsIndex As Integer = 0
        Dim firstPictureIndex As Integer = 0
        Dim firstMusicIndex As Integer = 0
        Dim firstPlaylistIndex As Integer = 0
        For i As Integer = 0 To AppState.AlternateMenuItems.Length - 1
            If AppState.AlternateMenuItems(i).Title = sample2Path Then sample2Index = i
            If AppState.AlternateMenuItems(i).Title = sample3Path Then sample3Index = i
            If AppState.AlternateMenuItems(i).Title = documentsFolder Then documentsIndex = i
            If AppState.AlternateMenuItems(i).Title = picker.PictureCandidates(0) Then firstPictureIndex = i
            If AppState.AlternateMenuItems(i).Title = AppState.SavedPaths(0) Then firstMusicIndex = i
            If AppState.AlternateMenuItems(i).Title = picker.PlaylistTracks(0) Then firstPlaylistIndex = i
            If AppState.AlternateMenuItems(i).Title = lastShortcutPath Then shortcutIndex = i
        Next

        '既定の登録
        AppState.ClickCount = 0
        ' During the loop these AppState fields describe the pending entry: ClickCount the
        ' MenuItems index, DragStartX the AlternateMenuItems index, OpenCount the kind code. The
        ' first entry is written with the starting values: exe 0, file 0, kind 2 (the code
        ' AddScheduleEntry gives "毎日" times) at 20:00:00, startup and pinned, start rule 0 and end
        ' rule 1.
        AppState.DragStartX = 0
        AppState.OpenCount = 2
        ' Only the time part matters: each entry copies Hour, Minute and Second into UsageCount,
        ' Rank and SortIndex, so the date part of these literals has no effect on entries.
        AppState.LastOpenedTime = CDate("2014/08/01 20:00:00")
        Dim startRule As Integer = 0
        Dim endRule As Integer = 1
        Dim isDefault As Boolean = False
        Dim isStartup As Boolean = True
        Dim isPinned As Boolean = True
        Dim stepCount As Integer = 0
        Dim entryCount As Integer = 0
        Dim addEntry As Boolean = True
        ' Program indexes found in step 1; -1 means not listed, and every step that uses one of
        ' them either skips its entry or guards the MenuItems lookup.
        Dim viewerCommandIndex As Integer = -1
        Dim timerCommandIndex As Integer = -1
        Dim viewerIndex As Integer = -1
        Dim shortcutExeIndex As Integer = -1
        Dim simpleTimerIndex As Integer = -1
        Dim helpIndex As Integer = -1
        Dim edgeIndex As Integer = -1

        ' A small state machine: each pass first appends the entry described by the current
        ' settings if addEntry is set, then advances stepCount and prepares the next entry.
        ' Settings made in step N are therefore written at the top of pass N+1, and step 16 leaves
        ' the loop. Settings a step does not touch, such as isPinned, isStartup and startRule,
        ' carry over from the previous step.
        Do
            If addEntry Then
                ' The entry array grows by one each time; entryCount is the index of the new row.
                ReDim Preserve AppState.SelectedEntries(entryCount)
                With AppState.SelectedEntries(entryCount)
                    ' Width and Height store the exe and file indexes, AlphaLevel the kind,
                    ' UsageCount, Rank and SortIndex the hour, minute and second, PositionX and
                    ' PositionY the start and end rule indexes. Beside each index the matching
                    ' data is copied: Arguments gets the program's full Title, Title its Path, and
                    ' the file's Title, Path and Caption go to WorkingFolder, Path and HotkeyText.
                    .Width = AppState.ClickCount
                    .Height = AppState.DragStartX
                    .AlphaLevel = AppState.OpenCount
                    .UsageCount = AppState.LastOpenedTime.Hour
                    .Rank = AppState.LastOpenedTime.Minute
                    .SortIndex = AppState.LastOpenedTime.Second
                    .IsDefault = isDefault
                    .IsStartup = isStartup
                    .IsPinned = isPinned
                    .Arguments = AppState.MenuItems(AppState.ClickCount).Title
                    .Title = AppState.MenuItems(AppState.ClickCount).Path
                    .WorkingFolder = AppState.AlternateMenuItems(AppState.DragStartX).Title
                    .Path = AppState.AlternateMenuItems(AppState.DragStartX).Path
                    .HotkeyText = AppState.AlternateMenuItems(AppState.DragStartX).Caption
                    .IconImage = AppState.MenuItems(AppState.ClickCount).NormalBitmap
                    .ThumbnailImage = AppState.AlternateMenuItems(AppState.DragStartX).NormalBitmap
                    .IconFilePath = AppState.ScheduleRules(startRule).Name
                    .PositionX = startRule
                    .Category = AppState.ScheduleRules(endRule).Name
                    .PositionY = endRule
                End With
                entryCount = entryCount + 1
                ' Reset so that steps which set addEntry only when a condition holds add nothing
                ' when it fails.
                addEntry = False
            End If

            stepCount = stepCount + 1
            If stepCount = 1 Then
                ' Step 1 scans the programs once. Empty titles become a space so they never match
                ' an empty configured name. The viewer executable is compared with case and
                ' becomes this entry's exe; the other names are compared without case. The last
                ' match wins, and if no viewer is listed ClickCount stays 0.
                For i As Integer = 0 To AppState.MenuItems.Length - 1
                    Dim itemPath As String = AppState.MenuItems(i).Title
                    If itemPath = "" Then itemPath = " "
                    If itemPath = AppState.SemiTransparentViewerExeName Then
                        AppState.ClickCount = i
                        viewerIndex = i
                    End If
                    If itemPath.ToLower = AppState.ViewerCommandLine.ToLower Then viewerCommandIndex = i
                    If itemPath.ToLower = AppState.TimerCommandLine.ToLower Then timerCommandIndex = i
                    If itemPath.ToLower = AppState.ShortcutFileName.ToLower Then shortcutExeIndex = i
                    If itemPath.ToLower = AppState.SimpleTimerExeName.ToLower Then simpleTimerIndex = i
                    If itemPath.ToLower = AppState.HelpFileName.ToLower Then helpIndex = i
                    If itemPath.ToLower = AppState.EdgeExeName.ToLower Then edgeIndex = i
                Next
                ' Next entry: the same program with the Sample2 file, kind 1 (the code for "毎時"
                ' times) at 00:00:59, ending with the time-signal rule.
                AppState.DragStartX = sample2Index
                endRule = timeSignalIndex
                AppState.LastOpenedTime = CDate("2014/08/01 00:00:59")
                AppState.OpenCount = 1
                isDefault = False
                addEntry = True
            ElseIf stepCount <= 5 Then
                ' Steps 2 to 5 add four entries that differ only in the end rule, the four corner
                ' options, each at kind 0 and 00:02:00 with the program and file from step 1.
                isStartup = False
                AppState.OpenCount = 0
                AppState.LastOpenedTime = CDate("2014/08/01 00:02:00")
                Select Case stepCount
                    Case 2 : endRule = topRightIndex
                    Case 3 : endRule = bottomRightIndex
                    Case 4 : endRule = topLeftIndex
                    Case 5 : endRule = bottomLeftIndex
                End Select
                isDefault = True
                addEntry = True
            ElseIf stepCount = 6 Then
                ' Viewer command with the Documents folder, start rule "/select," and end rule 0,
                ' kind 2 at 22:00:00, unpinned; skipped when the command is not listed.
                AppState.ClickCount = viewerCommandIndex
                AppState.DragStartX = documentsIndex
                endRule = 0
                startRule = selectIndex
                AppState.OpenCount = 2
                AppState.LastOpenedTime = CDate("2014/08/01 22:00:00")
                isDefault = False
                isPinned = False
                addEntry = viewerCommandIndex <> -1
            ElseIf stepCount = 7 Then
                ' Timer command with file 0, kind 0 at 00:01:00, with the startup flag set again;
                ' skipped when the command is not listed.
                AppState.ClickCount = timerCommandIndex
                isStartup = True
                AppState.DragStartX = 0
                endRule = 1
                startRule = 0
                AppState.OpenCount = 0
                AppState.LastOpenedTime = CDate("2014/08/01 00:01:00")
                isDefault = True
                addEntry = timerCommandIndex <> -1
            ElseIf stepCount = 8 Then
                ' This entry is added only when the viewer is listed and the picked picture
                ' exists. Without that picture firstPictureIndex is 0, the startup folder,
                ' which File.Exists does not accept.
                AppState.ClickCount = viewerIndex
                isStartup = False
                AppState.DragStartX = firstPictureIndex
                endRule = 1
                startRule = 0
                AppState.OpenCount = 0
                AppState.LastOpenedTime = CDate("2014/08/01 00:05:00")
                isDefault = True
                If viewerIndex <> -1 AndAlso System.IO.File.Exists(AppState.AlternateMenuItems(AppState.DragStartX).Title) Then
                    addEntry = True
                End If
            ElseIf stepCount = 9 Then
                ' Shortcut program with the first music file, kind 0 at 00:01:00, pinned. Both
                ' checks must pass: the music file must exist, and the program must be listed and
                ' its file must exist; OrElse keeps MenuItems from being read with index -1.
                AppState.ClickCount = shortcutExeIndex
                isStartup = False
                AppState.DragStartX = firstMusicIndex
                endRule = 1
                startRule = 0
                AppState.OpenCount = 0
                AppState.LastOpenedTime = CDate("2014/08/01 00:01:00")
                isDefault = True
                isPinned = True
                If System.IO.File.Exists(AppState.AlternateMenuItems(AppState.DragStartX).Title) Then
                    addEntry = True
                End If
                If AppState.ClickCount = -1 OrElse Not System.IO.File.Exists(AppState.MenuItems(AppState.ClickCount).Title) Then
                    addEntry = False
                End If
            ElseIf stepCount = 10 Then
                ' Simple timer with file 0 and the timer rule as end option, kind 0 at 00:01:00;
                ' added only when the program is listed and its file exists.
                AppState.ClickCount = simpleTimerIndex
                isStartup = False
                AppState.DragStartX = 0
                endRule = timerIndex
                startRule = 0
                AppState.OpenCount = 0
                AppState.LastOpenedTime = CDate("2014/08/01 00:01:00")
                isDefault = True
                If simpleTimerIndex <> -1 AndAlso System.IO.File.Exists(AppState.MenuItems(AppState.ClickCount).Title) Then
                    addEntry = True
                End If
            ElseIf stepCount = 11 Then
                ' The program is the help file when listed, otherwise the browser executable,
                ' otherwise item 0; the tests use > 0, so an index of 0 counts as not found. The
                ' URL rule is the end option at kind 2, 23:00:00, unpinned, and the entry is added
                ' only if the chosen program's file exists.
                If helpIndex > 0 Then
                    AppState.ClickCount = helpIndex
                ElseIf edgeIndex > 0 Then
                    AppState.ClickCount = edgeIndex
                Else
                    AppState.ClickCount = 0
                End If
                isStartup = False
                AppState.DragStartX = 0
                endRule = urlIndex
                startRule = 0
                AppState.OpenCount = 2
                AppState.LastOpenedTime = CDate("2014/08/01 23:00:00")
                isPinned = False
                isDefault = False
                If System.IO.File.Exists(AppState.MenuItems(AppState.ClickCount).Title) Then
                    addEntry = True
                End If
            ElseIf stepCount = 12 Then
                ' Same program choice as step 11, now with the last Favorites shortcut as file at
                ' 23:30:00; skipped when no shortcut was added (index -1), when the shortcut file
                ' is gone, or when the program file is missing.
                If helpIndex > 0 Then
                    AppState.ClickCount = helpIndex
                ElseIf edgeIndex > 0 Then
                    AppState.ClickCount = edgeIndex
                Else
                    AppState.ClickCount = 0
                End If
                isStartup = False
                AppState.DragStartX = shortcutIndex
                endRule = 1
                startRule = 0
                AppState.OpenCount = 2
                AppState.LastOpenedTime = CDate("2014/08/01 23:30:00")
                isPinned = False
                isDefault = False
                If shortcutIndex <= -1 Then
                    addEntry = False
                Else
                    If System.IO.File.Exists(AppState.AlternateMenuItems(AppState.DragStartX).Title) Then
                        addEntry = True
                    End If
                    If Not System.IO.File.Exists(AppState.MenuItems(AppState.ClickCount).Title) Then
                        addEntry = False
                    End If
                End If
            ElseIf stepCount = 13 Then
                ' Like step 9, but with the first playlist track at kind 0, 00:10:00.
                AppState.ClickCount = shortcutExeIndex
                isStartup = False
                AppState.DragStartX = firstPlaylistIndex
                endRule = 1
                startRule = 0
                AppState.OpenCount = 0
                AppState.LastOpenedTime = CDate("2014/08/01 00:10:00")
                isDefault = True
                isPinned = True
                If System.IO.File.Exists(AppState.AlternateMenuItems(AppState.DragStartX).Title) Then
                    addEntry = True
                End If
                If AppState.ClickCount = -1 OrElse Not System.IO.File.Exists(AppState.MenuItems(AppState.ClickCount).Title) Then
                    addEntry = False
                End If
            ElseIf stepCount = 14 Then
                ' This is the startup message on the viewer with Sample2, 3 seconds after
                ' startup, and it is added whenever the viewer is listed.
                AppState.ClickCount = viewerIndex
                isStartup = True
                AppState.DragStartX = sample2Index
                endRule = startMessageIndex
                startRule = 0
                AppState.OpenCount = 0
                AppState.LastOpenedTime = CDate("2014/08/01 00:00:03")
                isDefault = True
                addEntry = viewerIndex <> -1
            ElseIf stepCount = 15 Then
                ' Simple timer with the clock rule as end option, kind 0 at 00:01:00, not default;
                ' added under the same check as step 10.
                AppState.ClickCount = simpleTimerIndex
                isStartup = False
                AppState.DragStartX = 0
                endRule = clockIndex
                startRule = 0
                AppState.OpenCount = 0
                AppState.LastOpenedTime = CDate("2014/08/01 00:01:00")
                isDefault = False
                If simpleTimerIndex <> -1 AndAlso System.IO.File.Exists(AppState.MenuItems(AppState.ClickCount).Title) Then
                    addEntry = True
                End If
            Else
                ' Step 16 ends the loop; the last pending entry was already written at the top of
                ' this pass.
                Exit Do
            End If
        Loop

        ' ClickCount is left at 0 rather than at the exe index of the last step.
        AppState.ClickCount = 0

    End Sub

    ''' <summary>
    ''' Repairs viewer program paths; then, only when AppState.IsMinimizedToTray is True, registers
    ''' one entry per non-empty MessageTexts item (viewer plus Sample2, time from timeTexts, label
    ''' from labels) unless an equal entry exists. It then relinks a startup viewer entry at minute
    ''' 5 to the rule labelled "透け紙", marks matching kind-11 viewer entries as default and finally
    ''' offers the player-to-music migration.
    ''' </summary>
    Public Sub RefreshSchedule()

        RepairViewerEntries()
        ' When the flag is False only the viewer repair runs; everything below, including
        ' MigrateMediaPlayerEntries, is skipped.
        If (AppState.IsMinimizedToTray = False) Then Exit Sub

        Dim hourValue As Integer = 0
        Dim minuteValue As Integer = 0
        Dim secondValue As Integer = 10
        Dim kind As Integer = 1

        Dim timeTexts() As String = {
            "毎時　　00:00:07 前",
            "毎時　　00:00:07 前",
            "毎時　　00:00:07 前",
            "休止後　00:00:20 ",
            "起動後　00:01:00 　",
            "起動後　00:01:00 　",
            "指定日　21:00:00 03/14   = HappyBirth",
            "指定日　21:00:00 03/14  = お誕生日おめでとう",
            "指定日　00:00:00 01/01  = あけましておめでとう",
            "指定日　00:00:00 01/01  = GIF用あけおめ",
            "指定日　21:00:00 12/25  = メリークリスマス",
            "起動後　00:02:00   =透け紙",
            "起動後　00:01:00   =おはようございます",
            "起動後　00:03:00   =ReadyGo",
            "休止後　00:00:30   =お待ちしておりました",
            "休止後　00:00:40   =押忍待たせたな",
            "　　　　99:99:99 End"
        }
        ' Comment given to the rule that matches each message; entry 11, "透け紙", is later searched
        ' for by that exact comment.
        Dim labels() As String = {
            "薄い時計表示",
            "15秒時計表示",
            "サッカー時計",
            "お帰りなさい表示",
            "お待ち表示",
            "ハロー表示",
            "ハッピーバースディ",
            "お誕生日おめでとう",
            "あけましておめでとう",
            "GIF用あけおめ",
            "メリークリスマス",
            "透け紙",
            "おはようございます",
            "ReadyGo",
            "お待ちしておりました",
            "押忍待たせたな",
            ""
        }

        ' Declared outside the loop, so a message whose rule is not found keeps the rule index of
        ' the previous message (0 for the first).
        Dim optionIndex As Integer = 0
        Dim viewerPath As String = Nothing

        ' MessageTexts, timeTexts and labels are matched by position, so timeTexts and labels need
        ' at least as many items as MessageTexts, in the same order.
        For i As Integer = 0 To MessageTexts.Length - 1

            Dim dayValue As Integer = 0
            Dim monthValue As Integer = 0
            Dim timeText As String = timeTexts(i)
            Dim kindText As String = Mid(timeText, 1, 3)
            Dim hourText As String = Mid(timeText, 5, 2)
            Dim minuteText As String = Mid(timeText, 8, 2)
            Dim secondText As String = Mid(timeText, 11, 2)

            Select Case kindText
                Case "毎時　"
                    kind = 1
                    kindText = "毎時"
                Case "起動後"
                    kind = 0
                Case "休止後"
                    kind = 11
                Case "指定日"
                    kind = 12
                    monthValue = Val(Mid(timeText, 14, 2))
                    dayValue = Val(Mid(timeText, 17, 2))
            End Select
            ' Val reads the leading digits and gives 0 for text without any.
            hourValue = Val(hourText)
            minuteValue = Val(minuteText)
            secondValue = Val(secondText)

            Dim command As String = MessageTexts(i)
            If (command <> "") Then

                ' A command ending in onedrive plus a closing quote, 9 characters compared without
                ' case, has those characters, quote included, replaced by the name of the folder
                ' two levels above Desktop. For a desktop at A\B\C\Desktop the command ends in B.
                If Len(command) > 9 Then
                    If Right(command, 9).ToLower = "onedrive" & Quote Then
                        Dim oneDrive As String = Environment.GetFolderPath(Environment.SpecialFolder.Desktop)
                        oneDrive = System.IO.Path.GetDirectoryName(oneDrive)
                        oneDrive = System.IO.Path.GetDirectoryName(oneDrive)
                        oneDrive = System.IO.Path.GetFileName(oneDrive)

                        command = Left(command, Len(command) - 9) & oneDrive
                    End If
                End If
                ' After the form syncs its inputs, the rule is looked up by exact name; setting j
                ' past the end stops the search at the first match.
                AppState.MainFormInstance.FourthTextBox.Text = command

                'OPTIONがまだ作成されていないなら作成
                AppState.MainFormInstance.SyncEntriesFromInputs()
                For j As Integer = 0 To AppState.ScheduleRules.Length - 1
                    If (AppState.ScheduleRules(j).Name = command) Then
                        optionIndex = j
                        AppState.ScheduleRules(j).Comment = labels(i)
                        j = 10000
                    End If
                Next

                '半透明Viewerを探す
                Dim viewerIndex As Integer = -1
                ' viewerIndex is any usable viewer, localViewerIndex one found beside the
                ' application. A program counts as a viewer when its Path, lowercased and padded
                ' with spaces, starts with the nine characters "半透明viewer" and its Title exists as
                ' a file.
                Dim localViewerIndex As Integer = -1
                For j As Integer = 0 To AppState.MenuItems.Length - 1
                    Dim itemName As String = AppState.MenuItems(j).Path.ToLower & "          "

                    If Mid(itemName, 1, 9) = "半透明viewer" Then
                        If System.IO.File.Exists(AppState.MenuItems(j).Title) Then

                            Dim itemPath As String = AppState.MenuItems(j).Title
                            Dim startupFolder As String = Application.StartupPath
                            ' A viewer under the startup folder, prefix compared without case, is
                            ' preferred; a path shorter than the startup folder is accepted
                            ' instead when its parent folder is named "exe色々". Later matches
                            ' overwrite earlier ones.
                            If Len(itemPath) >= Len(startupFolder) Then

                                If startupFolder.ToLower = Mid(itemPath, 1, Len(startupFolder)).ToLower Then
                                    localViewerIndex = j
                                    viewerIndex = j
                                    viewerPath = AppState.MenuItems(j).Title
                                End If

                            Else

                                Dim folderName As String = System.IO.Path.GetDirectoryName(itemPath)
                                folderName = System.IO.Path.GetFileName(folderName).ToLower
                                If (folderName = "exe色々") Then
                                    localViewerIndex = j
                                    viewerIndex = j
                                    viewerPath = AppState.MenuItems(j).Title
                                End If

                            End If

                        End If
                    End If
                Next

                ' Without a local viewer the existing viewer file with the newest last-write time
                ' is used; on equal times the earlier item stays.
                If localViewerIndex = -1 Then
                    For j As Integer = 0 To AppState.MenuItems.Length - 1
                        Dim itemName As String = AppState.MenuItems(j).Path.ToLower & "          "

                        If Mid(itemName, 1, 9) = "半透明viewer" Then
                            If System.IO.File.Exists(AppState.MenuItems(j).Title) Then
                                If viewerIndex = -1 Then
                                    viewerIndex = j
                                    viewerPath = AppState.MenuItems(j).Title
                                Else
                                    Dim latestTime As DateTime = System.IO.File.GetLastWriteTime(viewerPath)
                                    Dim itemTime As DateTime = System.IO.File.GetLastWriteTime(AppState.MenuItems(j).Title)
                                    If latestTime < itemTime Then
                                        viewerIndex = j
                                        viewerPath = AppState.MenuItems(j).Title
                                    End If
                                End If
                            End If
                        End If
                    Next
                End If

                ' Sample2 is found by Path with or without extension, the last match winning; the
                ' index stays -1 when absent.
                Dim sampleIndex As Integer = -1
                For j As Integer = 0 To AppState.AlternateMenuItems.Length - 1
                    Dim fileName As String = AppState.AlternateMenuItems(j).Path
                    If fileName.ToLower = "sample2" Or fileName.ToLower = "sample2.png" Then
                        sampleIndex = j
                    End If
                Next

                '同じ設定と時間がすでにあるなら登録しない
                Dim alreadyRegistered As Boolean = False
                ' An entry counts as the same when kind, hour, minute, second, viewer, file and
                ' end rule all match, and for kind 12 also month and day, which entries keep in
                ' Position and RunDuration. Width may equal either of the two viewer indexes.
                For j As Integer = 0 To AppState.SelectedEntries.Length - 1
                    With AppState.SelectedEntries(j)
                        If .AlphaLevel = kind AndAlso .UsageCount = hourValue AndAlso .Rank = minuteValue AndAlso .SortIndex = secondValue Then
                            If .Width = viewerIndex Or .Width = localViewerIndex Then
                                If .Height = sampleIndex Then
                                    If .PositionY = optionIndex Then
                                        If .AlphaLevel = 12 Then
                                            If .Position = monthValue And .RunDuration = dayValue Then
                                                alreadyRegistered = True
                                            End If
                                        Else
                                            alreadyRegistered = True
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End With
                Next

                If alreadyRegistered = False Then
                    ' The array grows by one before StoreCurrentRecord is called, and SelectedRow
                    ' points at the new last slot.
                    Dim newIndex As Integer = AppState.SelectedEntries.Length - 1
                    ReDim Preserve AppState.SelectedEntries(newIndex + 1)
                    newIndex = newIndex + 1
                    ' Parsed values go both to the form's controls and to the shared AppState
                    ' fields; for kind 12 ExtraFirst and Day carry month and day, other kinds
                    ' clear them to 0.
                    AppState.MainFormInstance.NumericUpDown2.Value = hourValue
                    AppState.MainFormInstance.NumericUpDown1.Value = minuteValue
                    AppState.MainFormInstance.NumericUpDown3.Value = secondValue
                    AppState.MainFormInstance.ComboBox4.Text = kindText

                    ' Text such as "0:0:7" is converted to a Date implicitly on assignment.
                    AppState.LastOpenedTime = hourValue & ":" & minuteValue & ":" & secondValue
                    AppState.OpenCount = kind
                    If kind = 12 Then
                        AppState.MainFormInstance.ExtraFirst = monthValue
                        AppState.MainFormInstance.Day = dayValue
                    Else
                        AppState.MainFormInstance.ExtraFirst = 0
                        AppState.MainFormInstance.Day = 0
                    End If
                    AppState.SelectedRow = newIndex

                    ' The new entry uses the local viewer index, possibly -1, Sample2 as file, no
                    ' start rule (ReadyCount 0) and the message's rule as end option (ReadCount,
                    ' with SnapX set to the same index).
                    AppState.ClickCount = localViewerIndex
                    AppState.DragStartX = sampleIndex
                    AppState.SnapX = optionIndex
                    AppState.ReadyCount = 0
                    AppState.ReadCount = optionIndex

                    AppState.MainFormInstance.StoreCurrentRecord()

                    If command = " /15秒時計" Then
                        AppState.SelectedEntries(newIndex).IsDefault = True
                        AppState.SelectedEntries(newIndex).IsDefault = False
                    End If
                End If
            End If
        Next

        '透け紙を作るのがめんどいので...
        Dim paperOptionIndex As Integer = -1
        ' Finds the first rule whose comment is "透け紙", the label given to message 11 above; the
        ' index stays -1 if no rule carries it.
        Dim paperOptionName As String = ""
        For i As Integer = 0 To AppState.ScheduleRules.Length - 1
            If AppState.ScheduleRules(i).Comment = "透け紙" Then
                paperOptionName = AppState.ScheduleRules(i).Name
                paperOptionIndex = i
                i = 10000
            End If
        Next
        ' Then the first entry of kind 0 at minute 5 whose program file name starts with
        ' 半透明viewer, compared without case, and which has an end option but no start option.
        Dim paperEntryIndex As Integer = -1
        Dim paperExePath As String = ""

        For i As Integer = 0 To AppState.SelectedEntries.Length - 1
            If (AppState.SelectedEntries(i).AlphaLevel = 0) Then
                If (AppState.SelectedEntries(i).Rank = 5) Then
                    Dim exeIndex As Integer = AppState.SelectedEntries(i).Width
                    ' The program is read through the entry's Width, so every kind-0 entry at
                    ' minute 5 must hold a valid MenuItems index.
                    Dim exePath As String = AppState.MenuItems(exeIndex).Title
                    Dim startOption As String = AppState.SelectedEntries(i).IconFilePath
                    Dim endOption As String = AppState.SelectedEntries(i).Category

                    If exePath <> "" Then
                        exePath = System.IO.Path.GetFileNameWithoutExtension(exePath)
                        If Mid(exePath, 1, 9).ToLower = "半透明Viewer".ToLower Then
                            If startOption = "" And endOption <> "" Then
                                paperExePath = AppState.MenuItems(exeIndex).Title
                                paperEntryIndex = i
                                i = 10000
                            End If
                        End If
                    End If
                End If
            End If
        Next

        ' Only when both were found does the entry take the rule's index, name and label as its
        ' end option.
        If (paperOptionIndex <> -1) And (paperEntryIndex <> -1) Then
            AppState.SelectedEntries(paperEntryIndex).PositionY = paperOptionIndex
            AppState.SelectedEntries(paperEntryIndex).Category = paperOptionName
            AppState.SelectedEntries(paperEntryIndex).Label = "透け紙"
        End If

        ' Kind-11 entries whose Note starts with 半透明viewer and whose end rule's comment starts
        ' with "お帰り" (label 3 above) are marked default. The end rule is read before the kind is
        ' tested, so every entry's PositionY must be a valid rule index.
        For i As Integer = 0 To AppState.SelectedEntries.Length - 1
            With AppState.SelectedEntries(i)
                Dim entryKind As Integer = .AlphaLevel
                Dim notePath As String = .Note
                Dim endIndex As Integer = .PositionY
                Dim endComment As String = AppState.ScheduleRules(endIndex).Comment

                If entryKind = 11 Then
                    If (notePath <> "") Then
                        If Mid(notePath, 1, 9).ToLower = "半透明Viewer".ToLower Then
                            If endComment <> "" Then
                                If Mid(endComment, 1, 3) = "お帰り" Then
                                    .IsDefault = True
                                End If
                            End If
                        End If
                    End If
                End If
            End With
        Next

        ' Reached only past the early return above, so the migration prompt appears only in that
        ' case.
        MigrateMediaPlayerEntries()

    End Sub

    ''' <summary>
    ''' Registers each of ten bundled files from StartupPath\使用Files that exists, with the main
    ''' form's _isLoading flag set throughout, then clears the flag and runs the form's reset and
    ''' refresh methods once. Missing files are skipped without notice.
    ''' </summary>
    Public Sub PreloadBundledMedia()

        AppState.MainFormInstance._isLoading = True

        ' j selects the file by position: case 5 is Sample3.png, the others come from the fields
        ' of the ファイル名 region.
        For j As Integer = 0 To 9

            Dim fileName As String = ""
            Select Case j
                Case 0 : fileName = FileMidiChord
                Case 1 : fileName = FileMidiRhythm
                Case 2 : fileName = FileMidiFast
                Case 3 : fileName = FileWavSiren
                Case 4 : fileName = FileWavEffect
                Case 5 : fileName = "Sample3.png"
                Case 6 : fileName = FilePngStainedGlass
                Case 7 : fileName = FileGifFace
                Case 8 : fileName = FileMidiNinth
                Case 9 : fileName = FileGifAnimation
            End Select

            fileName = Application.StartupPath & "\使用Files\" & fileName
            If System.IO.File.Exists(fileName) Then
                AppState.MainFormInstance.RegisterItem(fileName)
                ' ResolveReferences runs after each registration, not once at the end.
                AppState.MainFormInstance.ResolveReferences()
            End If

        Next

        ' The flag is cleared before the refresh calls, so those run with loading off.
        AppState.MainFormInstance._isLoading = False
        AppState.MainFormInstance.ResetEntryStates()
        AppState.MainFormInstance.RefreshSchedule()
        AppState.MainFormInstance.ResetState()

    End Sub

    ''' <summary>
    ''' Adds the defaultSchedule rows: each nine-value row is mapped to a program by its third value
    ''' and a file by its fourth, checked for existence, given the program's option prefix and
    ''' passed to AddScheduleEntry. AppState.IsFiltered stays True until every row is done, and the
    ''' media picker is shown first, modally, unless AppState.IsUpdateAvailable is True. Afterwards
    ''' the form state, sort order and active index are rebuilt once.
    ''' </summary>
    Public Sub RunScheduleLoop()

        AppState.IsFiltered = True
        If AppState.IsUpdateAvailable = False Then

            Dim picker As New MediaPickerForm

            picker.ShowDialog()
            picker.Close()

        End If

        ' Reset so the SavedNames rotation for file kind 5 starts at slot 1 on every run.
        savedNameIndex = 0
        Dim offset As Integer = 0
        Dim count As Integer = 0

        ' The loop ends when reading a row throws: after the last full row the first value is an
        ' empty string, which cannot convert to Boolean, and the next index is past the end. count
        ' <= 1000 caps the loop at 1001 rows.
        Do

            Dim isDefault As Boolean = False
            Dim timeText As String = ""
            Dim programKind As Integer = 0
            Dim fileKind As Integer = 0
            Dim startOption As String = ""
            Dim endOption As String = ""
            Dim startLabel As String = ""
            Dim endLabel As String = ""
            Dim exePath As String = ""
            Dim filePath As String = ""
            Dim isPinned As Boolean = False
            Dim prefix As String = ""
            Dim skipEntry As Boolean = False

            Try
                ' Object values are converted on assignment, so TriggerKind and ActionKind members
                ' arrive as their integer values.
                isDefault = defaultSchedule(offset + 0)
                timeText = defaultSchedule(offset + 1)
                programKind = defaultSchedule(offset + 2)
                fileKind = defaultSchedule(offset + 3)
                startOption = defaultSchedule(offset + 4)
                endOption = defaultSchedule(offset + 5)
                startLabel = defaultSchedule(offset + 6)
                endLabel = defaultSchedule(offset + 7)
                isPinned = defaultSchedule(offset + 8)
            Catch ex As Exception
                count = 100000
                Exit Do
            End Try

            ' The program is chosen by the TriggerKind number, and its prefix is later put before
            ' the options: TriggerKind.Music (6) picks ShortMusicExeName with "/専用短時音楽",
            ' TriggerKind.Daily (2) the viewer with "/専V", TriggerKind.Unknown (7) the video
            ' program and TriggerKind.Timer (8) the short timer.
            Select Case programKind
                Case 1
                    exePath = AppState.ViewerCommandLine
                Case 3  '簡易タイマー
                    exePath = AppState.SimpleTimerExeName
                    prefix = "/専用簡易タイマー"
                Case 4
                    ' Kind 4 uses the help file when it exists, else the browser executable if
                    ' that exists, else no program; with no program and no file the row is skipped
                    ' below.
                    exePath = AppState.HelpFileName
                    If System.IO.File.Exists(AppState.HelpFileName) = False Then
                        If System.IO.File.Exists(AppState.EdgeExeName) Then
                            exePath = AppState.EdgeExeName
                        Else
                            exePath = ""
                        End If
                    End If
                Case 5
                    exePath = AppState.ShortcutFileName
                Case 6  '短時音楽
                    exePath = AppState.ShortMusicExeName
                    prefix = "/専用短時音楽"
                Case 8  '短時間タイマー
                    exePath = AppState.ShortTimerExeName
                    prefix = "/専用短時間タイマー"
                Case 2  '半透明Viewer
                    exePath = AppState.SemiTransparentViewerExeName
                    prefix = "/専V"
                Case 7  '短時動画
                    exePath = AppState.ShortVideoExeName
                    prefix = "/専用短時動画"
                Case 9
                    exePath = AppState.HibernateExeName
                Case 0
                    exePath = ""
            End Select

            ' The file is chosen by the ActionKind number: ActionKind.MusicOne (1) gives
            ' 使用Files\演奏ドミソド1.mid and ActionKind.Spare (4) gives Sample3.png, for example.
            Dim folder As String = Application.StartupPath & "\使用Files\"
            Dim fileOnly As Boolean = False

            Select Case fileKind
                Case 0 : filePath = ""
                Case 1 : filePath = folder & FileMidiChord
                Case 2 : filePath = folder & FileMidiRhythm
                Case 3 : filePath = folder & FileMidiFast
                Case 6 : filePath = folder & FileWavSiren
                Case 7 : filePath = folder & FileWavEffect
                Case 4 : filePath = folder & "Sample3.png"
                Case 5
                    ' ActionKind.Video (5) uses the user's saved names. With SavedNames(1) empty
                    ' only the end option is created as a prefixed rule and the row is not
                    ' scheduled. Otherwise savedNameIndex moves 1, 2, 3, 4 and back to 1, jumping
                    ' to 1 whenever the next slot is empty; the five video rows thus get slots 1,
                    ' 2, 3, 4, 1 when all four are filled.
                    If AppState.SavedNames(1) = "" Then
                        endOption = " " & prefix & endOption
                        AppState.MainFormInstance.FourthTextBox.Text = endOption
                        AppState.MainFormInstance.FirstTextBox.Text = endLabel
                        AppState.MainFormInstance.TryAddSecondaryOption()
                        skipEntry = True
                    Else
                        savedNameIndex = savedNameIndex + 1
                        If savedNameIndex >= 5 Then savedNameIndex = 1
                        If AppState.SavedNames(savedNameIndex) = "" Then savedNameIndex = 1
                        If savedNameIndex = 0 Then savedNameIndex = 1
                        filePath = AppState.SavedNames(savedNameIndex)
                    End If
                Case 8
                    ' Kinds 8, 9 and 10 are script files run on their own; fileOnly later clears
                    ' the program.
                    filePath = folder & FileBatText
                    fileOnly = True
                Case 9
                    filePath = folder & FileVbsNotepad
                    fileOnly = True
                Case 10
                    filePath = folder & FileJsSample
                    fileOnly = True
                Case 11 : filePath = folder & FilePngStainedGlass
                Case 12 : filePath = folder & FileGifFace
                Case 13 : filePath = folder & FileMidiNinth
                Case 14 : filePath = folder & FileGifAnimation
            End Select

            If Not skipEntry Then
                ' The first failing test skips the row: no program and no file, a named program
                ' that does not exist, or a named file that does not exist. File-only rows bypass
                ' these tests and get no prefix. Example: the first row yields the short-music
                ' program, 演奏ドミソド1.mid and end option " /専用短時音楽/開始xx:59:55/演奏秒5".
                If fileOnly Then
                    exePath = ""
                ElseIf exePath = "" And filePath = "" Then
                    skipEntry = True
                ElseIf exePath <> "" And System.IO.File.Exists(exePath) = False Then
                    skipEntry = True
                ElseIf filePath <> "" And System.IO.File.Exists(filePath) = False Then
                    skipEntry = True
                Else
                    ' Non-empty options get a leading space and the program's prefix; empty ones
                    ' stay empty, so AddScheduleEntry creates no rule for them.
                    If startOption <> "" Then startOption = " " & prefix & startOption
                    If endOption <> "" Then endOption = " " & prefix & endOption
                End If
            End If

            If Not skipEntry Then
                AddScheduleEntry(isDefault, timeText, exePath, filePath, startOption, endOption, startLabel, endLabel, isPinned)
            End If

            ' Each row is nine values wide.
            offset = offset + 9
            count = count + 1
        Loop While count <= 1000

        ' The filter flag is cleared only after every row, and the dependent views are rebuilt
        ' once.
        AppState.IsFiltered = False
        AppState.MainFormInstance.ResetState()
        AppState.TimerInstance.RebuildSortOrder()
        AppState.TimerInstance.ApplySortMode()
        AppState.MainFormInstance.RefreshActiveIndex()
    End Sub

    ''' <summary>
    ''' Resolves program, file and both option names to table indexes by exact, case-sensitive
    ''' comparison, returning them through the ByRef arguments; each is 0 when nothing matches. An
    ''' empty program path matches the first item whose Title and Path are both empty. The program
    ''' and file searches stop at the first match, while the option search does not, so the last
    ''' active rule named startOption and the last inactive rule named endOption win.
    ''' </summary>
    Private Sub FindEntryIndexes(ByVal exePath As String, ByVal filePath As String, ByVal startOption As String, ByVal endOption As String, ByRef exeIndex As Integer, ByRef fileIndex As Integer, ByRef startIndex As Integer, ByRef endIndex As Integer)

        exeIndex = 0
        fileIndex = 0
        startIndex = 0
        endIndex = 0

        If exePath = "" Then
            For j As Integer = 0 To AppState.MenuItems.Length - 1
                If "" = AppState.MenuItems(j).Title AndAlso AppState.MenuItems(j).Path = "" Then
                    exeIndex = j
                    ' Setting the counter past the end ends the For loop after this pass; the same
                    ' pattern recurs throughout the class.
                    j = 10000
                End If
            Next
        Else
            For j As Integer = 0 To AppState.MenuItems.Length - 1
                If exePath = AppState.MenuItems(j).Title Then
                    exeIndex = j
                    j = 10000
                End If
            Next
        End If

        For j As Integer = 0 To AppState.AlternateMenuItems.Length - 1
            If filePath = AppState.AlternateMenuItems(j).Title Then
                fileIndex = j
                j = 10000
            End If
        Next

        For j As Integer = 0 To AppState.ScheduleRules.Length - 1
            ' Active rules are start options and inactive rules end options, as in the searches of
            ' AddScheduleEntry.
            If startOption = AppState.ScheduleRules(j).Name And AppState.ScheduleRules(j).IsActive Then
                startIndex = j
            ElseIf endOption = AppState.ScheduleRules(j).Name And Not AppState.ScheduleRules(j).IsActive Then
                endIndex = j
            End If
        Next

    End Sub

    ''' <summary>
    ''' Registers any missing program, file and start or end option through the main form, parses
    ''' the time text and appends an entry unless IsDuplicateEntry reports one. The shared AppState
    ''' selection fields and the form's ExtraFirst and Day are saved, set to the new entry while
    ''' IsDuplicateEntry runs, then restored. A registration still failing after four tries shows a
    ''' message and returns before the selection fields are touched.
    ''' </summary>
    Public Sub AddScheduleEntry(ByVal isDefault As Boolean, ByVal timeText As String, ByVal exePath As String, ByVal filePath As String, ByVal startOption As String, ByVal endOption As String, ByVal startLabel As String, ByVal endLabel As String, ByVal isPinned As Boolean)

        Dim exeIndex As Integer = -1
        Dim exeName As String = " "
        If (exePath <> "") Then exeName = System.IO.Path.GetFileName(exePath).ToLower

        If exePath = "" Then
            exeIndex = 0
        Else
            Dim exeTries As Integer = 0
            ' Up to four searches with a registration after each failure; exeTries is checked
            ' before searching, so the fifth pass fails. A match needs both the lowercased file
            ' name and the whole lowercased path to equal the item's; items with empty titles
            ' never match.
            Do
                exeTries = exeTries + 1
                If exeTries >= 5 Then
                    AppState.ShowInfoMessage("EXE 登録に失敗しました")
                    Exit Sub
                End If

                For h As Integer = 0 To AppState.MenuItems.Length - 1
                    Dim itemName As String = ""
                    Dim itemPath As String = AppState.MenuItems(h).Title
                    If itemPath <> "" Then
                        itemPath = itemPath.ToLower
                        itemName = System.IO.Path.GetFileName(itemPath).ToLower
                    End If

                    If itemName = exeName.ToLower AndAlso itemPath = exePath.ToLower Then
                        exeIndex = h
                        h = 10000
                    End If
                Next
                If exeIndex <> -1 Then Exit Do

                AppState.MainFormInstance.RegisterExecutable(exePath)
            Loop
        End If

        ' The file is handled the same way, registering through RegisterItem; an empty path maps
        ' straight to item 0.
        Dim fileIndex As Integer = -1
        Dim fileName As String = System.IO.Path.GetFileName(filePath)
        If filePath = "" Then
            fileIndex = 0
        Else
            Dim fileTries As Integer = 0
            Do
                fileTries = fileTries + 1
                If fileTries >= 5 Then
                    AppState.ShowInfoMessage("FILE 登録に失敗しました")
                    Exit Sub
                End If

                For h As Integer = 0 To AppState.AlternateMenuItems.Length - 1
                    Dim itemName As String = ""
                    Dim itemPath As String = AppState.AlternateMenuItems(h).Title
                    If itemPath <> "" Then
                        itemPath = itemPath.ToLower
                        itemName = System.IO.Path.GetFileName(itemPath).ToLower
                    End If

                    If itemName = fileName.ToLower AndAlso itemPath = filePath.ToLower Then
                        fileIndex = h
                        h = 10000
                    End If
                Next
                If fileIndex <> -1 Then Exit Do

                AppState.MainFormInstance.RegisterItem(filePath)
            Loop
        End If

        ' The start option is looked up among active rules; an empty name ends the loop after one
        ' search with nothing registered. A missing name is typed into the third text box with its
        ' label and TryAddPrimaryOption is asked to create it, up to four times.
        Dim startIndex As Integer = -1
        Dim startTries As Integer = 0
        Do
            startTries = startTries + 1
            If startTries >= 5 Then
                AppState.ShowInfoMessage("OPTION 登録に失敗しました")
                Exit Sub
            End If
            For h As Integer = 0 To AppState.ScheduleRules.Length - 1
                Dim ruleName As String = AppState.ScheduleRules(h).Name
                Dim ruleActive As Boolean = AppState.ScheduleRules(h).IsActive

                If ruleActive And ruleName = startOption Then
                    startIndex = h
                    h = 10000
                End If
            Next

            If startOption = "" Then Exit Do
            If startIndex <> -1 Then Exit Do

            AppState.MainFormInstance.ThirdTextBox.Text = startOption
            AppState.MainFormInstance.SecondTextBox.Text = startLabel
            AppState.MainFormInstance.TryAddPrimaryOption()
        Loop

        ' End options work the same way with inactive rules, the fourth and first text boxes and
        ' TryAddSecondaryOption.
        Dim endIndex As Integer = -1
        Dim endTries As Integer = 0
        Do
            endTries = endTries + 1
            If endTries >= 5 Then
                AppState.ShowInfoMessage("OPTION 登録に失敗しました")
                Exit Sub
            End If
            For h As Integer = 0 To AppState.ScheduleRules.Length - 1
                Dim ruleName As String = AppState.ScheduleRules(h).Name
                Dim ruleActive As Boolean = AppState.ScheduleRules(h).IsActive

                If Not ruleActive And ruleName = endOption Then
                    endIndex = h
                    h = 10000
                End If
            Next

            If endOption = "" Then Exit Do
            If endIndex <> -1 Then Exit Do

            AppState.MainFormInstance.FourthTextBox.Text = endOption
            AppState.MainFormInstance.FirstTextBox.Text = endLabel
            AppState.MainFormInstance.TryAddSecondaryOption()
        Loop

        '現在の状態を退避
        Dim savedClick As Integer = AppState.ClickCount
        ' ClickCount is saved on the line before; all of these are put back at the end of the
        ' method whether or not an entry is added.
        Dim savedDrag As Integer = AppState.DragStartX
        Dim savedOpen As Integer = AppState.OpenCount
        Dim savedTime As DateTime = AppState.LastOpenedTime
        Dim savedReady As Integer = AppState.ReadyCount
        Dim savedRead As Integer = AppState.ReadCount
        Dim savedTitle As String = AppState.PendingTitle
        Dim savedMessage As String = AppState.PendingMessage
        Dim savedMonth As Integer = AppState.MainFormInstance.ExtraFirst
        Dim savedDay As Integer = AppState.MainFormInstance.Day

        ' kind stays 1 when neither the first character nor the first three characters match any
        ' case below.
        Dim hourValue As Integer = 0
        Dim minuteValue As Integer = 0
        Dim secondValue As Integer = 10
        Dim kind As Integer = 1
        Dim monthValue As Integer = 0
        Dim dayValue As Integer = 0

        Dim text As String = timeText
        Dim kindText As String = Mid(text, 1, 3)
        Dim firstChar As String = Mid(text, 1, 1)
        Dim hourText As String = Mid(text, 5, 2)
        Dim minuteText As String = Mid(text, 8, 2)
        Dim secondText As String = Mid(text, 11, 2)

        Select Case firstChar
            Case "日" : kind = 4
            Case "月" : kind = 5
            Case "火" : kind = 6
            Case "水" : kind = 7
            Case "木" : kind = 8
            Case "金" : kind = 9
            Case "土" : kind = 10
        End Select

        Select Case kindText
            Case "毎時　" : kind = 1
            Case "月～金" : kind = 3
            Case "月－金" : kind = 3
            Case "起動後" : kind = 0
            Case "休止後" : kind = 11
            Case "指定日"
                kind = 12
                monthValue = Val(Mid(text, 14, 2))
                dayValue = Val(Mid(text, 17, 2))
            Case "未操作" : kind = 13
            Case "毎日　" : kind = 2
            Case "使わず" : kind = 14
        End Select

        hourValue = Val(hourText)
        minuteValue = Val(minuteText)
        secondValue = Val(secondText)

        ' The searches above only make sure everything is registered; the indexes actually stored
        ' are recomputed here by exact comparison and fall back to 0 when nothing matches exactly.
        FindEntryIndexes(exePath, filePath, startOption, endOption, exeIndex, fileIndex, startIndex, endIndex)

        ' The candidate is loaded into the shared fields before IsDuplicateEntry is called; the
        ' time is assigned from text such as "20:59:0".
        AppState.ClickCount = exeIndex
        AppState.DragStartX = fileIndex
        AppState.OpenCount = kind
        AppState.LastOpenedTime = hourValue & ":" & minuteValue & ":" & secondValue
        AppState.ReadyCount = startIndex
        AppState.ReadCount = endIndex
        AppState.MainFormInstance.ExtraFirst = monthValue
        AppState.MainFormInstance.Day = dayValue
        AppState.PendingTitle = startOption
        AppState.PendingMessage = endOption

        ' A duplicate adds nothing, but the Selected fields below are still updated.
        If AppState.MainFormInstance.IsDuplicateEntry() Then
        Else
            ' The array grows by one; Position and RunDuration hold month and day, which are 0 for
            ' kinds other than 12.
            Dim newIndex As Integer = AppState.SelectedEntries.Length - 1 + 1
            ReDim Preserve AppState.SelectedEntries(newIndex)
            With AppState.SelectedEntries(newIndex)
                .Width = exeIndex
                .Height = fileIndex
                .AlphaLevel = kind
                .UsageCount = hourValue
                .Rank = minuteValue
                .SortIndex = secondValue
                AppState.SelectedEntries(newIndex).Position = monthValue
                AppState.SelectedEntries(newIndex).RunDuration = dayValue
                ' Arguments receives the program's full path (its Title) and Title its Path, the
                ' same mapping used in LoadFilesAndBuildSchedule.
                .Arguments = AppState.MenuItems(exeIndex).Title
                .Title = AppState.MenuItems(exeIndex).Path
                .WorkingFolder = AppState.AlternateMenuItems(fileIndex).Title
                .Path = AppState.AlternateMenuItems(fileIndex).Path
                .HotkeyText = AppState.AlternateMenuItems(fileIndex).Caption
                .IsPinned = isPinned
                .PositionX = startIndex
                .IconFilePath = AppState.ScheduleRules(startIndex).Name
                .PositionY = endIndex
                .Category = AppState.ScheduleRules(endIndex).Name
                .Description = startLabel
                .Label = endLabel
                ' Clone throws when the item has no bitmap; the shared NormalIcon is cloned
                ' instead, so each entry holds its own image copy.
                Try
                    .IconImage = AppState.MenuItems(exeIndex).NormalBitmap.Clone
                Catch ex As Exception
                    .IconImage = AppState.NormalIcon.Clone
                End Try

                Try
                    .ThumbnailImage = AppState.AlternateMenuItems(fileIndex).NormalBitmap.Clone
                Catch ex As Exception
                    .ThumbnailImage = AppState.NormalIcon.Clone
                End Try
                .IsDefault = isDefault
                .IsHiddenEntry = True

                ' This is the main form's RefreshSchedule, not this class's method of the same
                ' name, and it runs once per added entry.
                AppState.MainFormInstance.RefreshSchedule()
            End With
        End If

        ' Record the kind and time parsed by this call, duplicate or not.
        SelectedKind = kind
        SelectedHour = hourValue
        SelectedMinute = minuteValue
        SelectedSecond = secondValue

        '退避した状態を戻す
        AppState.ClickCount = savedClick
        AppState.DragStartX = savedDrag
        AppState.OpenCount = savedOpen
        AppState.LastOpenedTime = savedTime
        AppState.ReadyCount = savedReady
        AppState.ReadCount = savedRead
        AppState.PendingTitle = savedTitle
        AppState.PendingMessage = savedMessage
        AppState.MainFormInstance.ExtraFirst = savedMonth
        AppState.MainFormInstance.Day = savedDay

    End Sub

    ''' <summary>
    ''' Offers to move entries that play an audio file through the shortcut program with an end
    ''' option of the form "/演奏開始&lt;n&gt;秒後終了" to the short-music program with a new end option
    ''' "/演奏秒&lt;n&gt;". Targets are counted first, the user confirms once, the new options are
    ''' created through the main form, and each target is then pointed at the matching inactive rule
    ''' and at the music program. Nothing happens when either program is not listed.
    ''' </summary>
    Public Sub MigrateMediaPlayerEntries()

        Dim playerIndex As Integer = -1
        Dim musicIndex As Integer = -1

        ' Programs are matched by full path compared without case; the last match wins.
        For i As Integer = 0 To AppState.MenuItems.Length - 1
            Dim itemPath As String = AppState.MenuItems(i).Title
            If itemPath <> "" Then
                itemPath = itemPath.ToLower
            End If

            If AppState.ShortMusicExeName.ToLower = itemPath Then
                musicIndex = i
            End If

            If AppState.ShortcutFileName.ToLower = itemPath Then
                playerIndex = i
            End If
        Next

        If musicIndex = -1 Then Exit Sub
        If playerIndex = -1 Then Exit Sub

        ' One flag per entry, sized from the entry count at this point.
        Dim targets As Boolean() = New Boolean(AppState.SelectedEntries.Length - 1) {}
        Dim targetCount As Integer = 0

        Dim fileExt As String = Nothing
        For i As Integer = 0 To AppState.SelectedEntries.Length - 1
            Dim entryExe As Integer = AppState.SelectedEntries(i).Width
            targets(i) = False
            If entryExe = playerIndex Or entryExe = musicIndex Then
                Dim filePath As String = AppState.SelectedEntries(i).WorkingFolder
                fileExt = Nothing

                If filePath <> "" Then
                    fileExt = System.IO.Path.GetExtension(filePath).ToLower
                End If
                ' Playlists (.wpl) are excluded; only .wav, .wma, .mp3, .mid and .midi files
                ' qualify.
                If fileExt <> ".wpl" Then
                    If (fileExt = ".wav" Or fileExt = ".wma" Or fileExt = ".mp3" Or fileExt = ".mid" Or fileExt = ".midi") Then

                        ' Dot padding makes head always five and tail always four characters.
                        ' "/演奏開始30秒後終了" gives head "/演奏開始" and tail "秒後終了"; with a leading space
                        ' the head is " /演奏開".
                        Dim category As String = AppState.SelectedEntries(i).Category
                        Dim head As String = Mid(category & "..........", 1, 5)
                        Dim tail As String = Right("........." & category, 4)

                        ' Entries on the music program pass the first test, but only entries on
                        ' the shortcut program are marked.
                        If entryExe = playerIndex Then
                            If (head = "/演奏開始" Or head = " /演奏開") And tail = "秒後終了" Then
                                targets(i) = True
                                targetCount = targetCount + 1
                            End If
                        End If
                    End If
                End If
            End If
        Next

        If targetCount = 0 Then Exit Sub
        ' One Yes/No question covers all targets; No leaves every entry unchanged.
        If targetCount >= 1 Then
            If AppState.ShowMessage("「メディアプレーヤ」から「短時音楽再生.exe」に移行できる" & targetCount & "個の項目を移行させますか", MsgBoxStyle.YesNo) = MsgBoxResult.No Then
                Exit Sub
            End If
        End If

        Dim newNames As String() = New String(AppState.SelectedEntries.Length - 1) {}
        Dim newLabels As String() = New String(AppState.SelectedEntries.Length - 1) {}

        For i As Integer = 0 To AppState.SelectedEntries.Length - 1
            If targets(i) = True Then
                Dim category As String = AppState.SelectedEntries(i).Category
                Dim head As String = Mid(category & "..........", 1, 5)
                Dim tail As String = Right("........." & category, 4)

                If (head = "/演奏開始" Or head = " /演奏開") And tail = "秒後終了" Then

                    ' Digits are collected from character 6 on, skipping 始 and stopping at any
                    ' other non-digit. "/演奏開始30秒後終了" has '3' at position 6, giving "30"; with a
                    ' leading space position 6 is 始, skipped, and "30" still follows. The option
                    ' becomes "/演奏秒30" labelled "短時音楽30秒_".
                    Dim digits As String = ""
                    For k As Integer = 6 To Len(category)
                        Dim ch As String = Mid(category, k, 1)
                        If "0" <= ch And ch <= "9" Then
                            digits = digits & ch
                        ElseIf ch = "始" Then

                        Else
                            k = 10000
                        End If
                    Next

                    Dim newName As String = "/演奏秒" & digits
                    Dim newLabel As String = "短時音楽" & digits & "秒_"

                    ' The new name is created as a secondary option through the form's text boxes
                    ' before any entry is changed.
                    AppState.MainFormInstance.FourthTextBox.Text = newName
                    AppState.MainFormInstance.FirstTextBox.Text = newLabel
                    AppState.MainFormInstance.TryAddSecondaryOption()
                    newNames(i) = newName
                    newLabels(i) = newLabel
                End If
            End If
        Next

        ' Each target is pointed at an inactive rule carrying the new name, taking its comment as
        ' label, and switched to the music program with its Title, Path and a copy of its icon.
        ' Without such a rule the entry stays as it was; with several, the last one wins.
        For i As Integer = 0 To AppState.SelectedEntries.Length - 1
            If targets(i) = True Then
                Dim newName As String = newNames(i)
                For m As Integer = 0 To AppState.ScheduleRules.Length - 1
                    Dim ruleName As String = AppState.ScheduleRules(m).Name

                    If AppState.ScheduleRules(m).IsActive = False Then
                        If ruleName = newName Then
                            With AppState.SelectedEntries(i)
                                .Category = newName
                                .PositionY = m
                                .Label = AppState.ScheduleRules(m).Comment
                                .Width = musicIndex
                                .Arguments = AppState.MenuItems(musicIndex).Title
                                .Title = AppState.MenuItems(musicIndex).Path
                                .IconImage = AppState.MenuItems(musicIndex).NormalBitmap.Clone
                            End With
                        End If
                    End If
                Next
            End If
        Next
        ' References, views and sort order are refreshed once after all changes.
        AppState.MainFormInstance.ResolveReferences()
        AppState.MainFormInstance.eww.Refresh()
        AppState.MainFormInstance.ewt.Refresh()
        AppState.MainFormInstance.RefreshEntries()
        AppState.MainFormInstance.RefreshSchedule()
        AppState.TimerInstance.RebuildSortOrder()
        AppState.MainFormInstance.ResetState()

    End Sub

    ''' <summary>
    ''' Fills items(0) to items(4) with up to five .url files from the Favorites folder whose base
    ''' name is at most 25 characters, in the order GetFiles returns them; unused slots keep their
    ''' values, so items needs at least five elements. A missing folder makes GetFiles throw to the
    ''' caller.
    ''' </summary>
    Public Sub CollectShortcutPaths(ByVal items As Object())
        Dim favorites As String = HostBridge.WindowsFolder(Environment.SpecialFolder.Favorites) 'お気に入り

        Dim fileNames As String() = System.IO.Directory.GetFiles(favorites)
        Dim lastIndex As Integer = fileNames.Length - 1
        Dim count As Integer = -1

        For l As Integer = 0 To lastIndex
            Dim path As String = fileNames(l)
            If System.IO.Path.GetExtension(path).ToLower = ".url" Then
                Dim name As String = System.IO.Path.GetFileNameWithoutExtension(path)
                If Len(name) <= 25 Then
                    ' count runs from -1 up to at most 4, so at most five slots are written.
                    If count <= 3 Then
                        count = count + 1
                        items(count) = path
                    End If
                End If
            End If
        Next

    End Sub

    ''' <summary>
    ''' Tries taskmgr.exe in a series of folders derived from the system folder given by
    ''' HostBridge.WindowsFolder and returns the first path that exists, as an Object holding a
    ''' String, or "" when none does.
    ''' </summary>
    Public Function FindTaskManagerPath() As Object '各OSのタスクマネージャ格納フォルダの違いを吸収

        Dim exe As String = "taskmgr.exe"
        Dim filePath As String 'タスク管理ファイルパス
        Dim folder As String = HostBridge.WindowsFolder(Environment.SpecialFolder.System) 'タスク管理格納フォルダパス
        filePath = folder & "\" & exe
        If System.IO.File.Exists(filePath) = True Then
            Return filePath
        End If

        ' Each later candidate is cut from the previous one: for a system folder ending in
        ' System32 the next folders end in System, System64, System(86) and System(64).
        folder = Mid(folder, 1, Len(folder) - 2)
        filePath = folder & "\" & exe
        If System.IO.File.Exists(filePath) = True Then
            Return filePath
        End If

        folder = folder & "64"
        filePath = folder & "\" & exe
        If System.IO.File.Exists(filePath) = True Then
            Return filePath
        End If

        folder = Mid(folder, 1, Len(folder) - 2) & "(86)"
        filePath = folder & "\" & exe
        If System.IO.File.Exists(filePath) = True Then
            Return filePath
        End If

        folder = Mid(folder, 1, Len(folder) - 4) & "(64)"
        filePath = folder & "\" & exe
        If System.IO.File.Exists(filePath) = True Then
            Return filePath
        End If

        folder = Mid(folder, 1, Len(folder) - 2) & "(x86)"
        filePath = folder & "\" & exe
        If System.IO.File.Exists(filePath) = True Then
            Return filePath
        End If

        folder = Mid(folder, 1, Len(folder) - 4) & "(x64)"
        filePath = folder & "\" & exe
        If System.IO.File.Exists(filePath) = True Then
            Return filePath
        End If

        folder = Mid(folder, 1, Len(folder) - 2) & " (x86)"
        filePath = folder & "\" & exe
        If System.IO.File.Exists(filePath) = True Then
            Return filePath
        End If

        folder = Mid(folder, 1, Len(folder) - 4) & " (x64)"
        filePath = folder & "\" & exe
        If System.IO.File.Exists(filePath) = True Then
            Return filePath
        End If

        Return ""

    End Function

    ''' <summary>
    ''' Returns the first existing explorer.exe among candidates built from the fixed folder text
    ''' "C:\Windows" with suffixes such as (32), (64), 64 and (x86) appended directly to the folder
    ''' name, or "" when none exists.
    ''' </summary>
    Public Function FindExplorerPath() As Object '各OSのexplorer格納フォルダの違いを吸収

        Dim exe As String = "explorer.exe"
        Dim filePath As String
        Dim folder As String
        folder = Environment.GetFolderPath(Environment.SpecialFolder.System)
        ' The System folder value read on the line before is replaced here, so only the fixed text
        ' is used.
        folder = "C:\Windows"
        filePath = folder & "\" & exe
        If System.IO.File.Exists(filePath) = True Then
            Return filePath
        End If

        filePath = folder & "(32)\" & exe
        If System.IO.File.Exists(filePath) = True Then
            Return filePath
        End If
        filePath = folder & "(64)\" & exe
        If System.IO.File.Exists(filePath) = True Then
            Return filePath
        End If
        filePath = folder & "64\" & exe
        If System.IO.File.Exists(filePath) = True Then
            Return filePath
        End If
        filePath = folder & "86\" & exe
        If System.IO.File.Exists(filePath) = True Then
            Return filePath
        End If
        filePath = folder & "(86\)" & exe
        If System.IO.File.Exists(filePath) = True Then
            Return filePath
        End If
        filePath = folder & "(x86)\" & exe
        If System.IO.File.Exists(filePath) = True Then
            Return filePath
        End If
        filePath = folder & " (x86)\" & exe
        If System.IO.File.Exists(filePath) = True Then
            Return filePath
        End If
        Return ""
    End Function

    ''' <summary>
    ''' Looks for the relative path in exe under the Program Files special folder, then under fixed
    ''' spellings of Program Files and its x86 variants, returning the first existing path or "".
    ''' </summary>
    Public Function FindMediaPlayerPath() As Object '各OSのメディアプレーヤ格納フォルダの違いを吸収

        Dim exe As String = "Windows Media Player\wmplayer.exe"
        Dim filePath As String
        Dim folder As String
        folder = Environment.GetFolderPath(Environment.SpecialFolder.ProgramFiles)
        filePath = folder & "\" & exe
        If System.IO.File.Exists(filePath) = True Then
            Return filePath
        End If
        folder = "C:\Program Files"
        filePath = folder & "\" & exe
        If System.IO.File.Exists(filePath) = True Then
            Return filePath
        End If
        folder = "C:\Program Files(86)"
        filePath = folder & "\" & exe
        If System.IO.File.Exists(filePath) = True Then
            Return filePath
        End If
        folder = "C:\Program Files (86)"
        filePath = folder & "\" & exe
        If System.IO.File.Exists(filePath) = True Then
            Return filePath
        End If
        folder = "C:\Program Files(x86)"
        filePath = folder & "\" & exe
        If System.IO.File.Exists(filePath) = True Then
            Return filePath
        End If
        folder = "C:\Program Files (x86)"
        filePath = folder & "\" & exe
        If System.IO.File.Exists(filePath) = True Then
            Return filePath
        End If
        Return ""
    End Function

    ''' <summary>
    ''' Checks the executable in exe under two fixed Application folders, the x86 one first. When
    ''' neither exists it still returns the first candidate path rather than "", so callers must
    ''' test existence themselves.
    ''' </summary>
    Public Function FindEdgePath() As Object 'Edgeの格納フォルダの違いを吸収

        Dim exe As String = "MsEdge.exe"
        Dim filePath As String
        Dim folder As String
        folder = "C:\Program Files (x86)\Microsoft\Edge\Application"
        filePath = folder & "\" & exe
        If System.IO.File.Exists(filePath) = True Then
            Return filePath
        End If
        folder = "C:\Program Files\Microsoft\Edge\Application"
        filePath = folder & "\" & exe
        If System.IO.File.Exists(filePath) = True Then
            Return filePath
        End If
        folder = "C:\Program Files (x86)\Microsoft\Edge\Application"
        filePath = folder & "\" & exe

        Return filePath
    End Function

    ''' <summary>
    ''' Same search as FindMediaPlayerPath for the relative path in exe, returning the first
    ''' existing candidate or "".
    ''' </summary>
    Public Function FindInternetExplorerPath() As Object '各OSのInternet Explorer格納フォルダの違いを吸収

        Dim exe As String = "Internet Explorer\iexplore.exe"
        Dim filePath As String
        Dim folder As String
        folder = Environment.GetFolderPath(Environment.SpecialFolder.ProgramFiles)
        filePath = folder & "\" & exe
        If System.IO.File.Exists(filePath) = True Then
            Return filePath
        End If
        folder = "C:\Program Files"
        filePath = folder & "\" & exe
        If System.IO.File.Exists(filePath) = True Then
            Return filePath
        End If
        folder = "C:\Program Files(86)"
        filePath = folder & "\" & exe
        If System.IO.File.Exists(filePath) = True Then
            Return filePath
        End If
        folder = "C:\Program Files(x86)"
        filePath = folder & "\" & exe
        If System.IO.File.Exists(filePath) = True Then
            Return filePath
        End If
        folder = "C:\Program Files (x86)"
        filePath = folder & "\" & exe
        If System.IO.File.Exists(filePath) = True Then
            Return filePath
        End If
        Return ""
    End Function

    ''' <summary>
    ''' Makes listed viewer programs point at an existing file. If any listed viewer (Path starting
    ''' with 半透明viewer) exists under the startup folder, nothing changes. Otherwise a viewer
    ''' executable is taken from StartupPath\exe色々, the last file GetFiles returns whose name starts
    ''' with 半透明viewer or else 半透明viewer2_.exe, and every listed viewer that is missing and sits in
    ''' a folder named exe色々 is repointed to it with new names and icons.
    ''' </summary>
    Private Sub RepairViewerEntries()

        Dim latestPath As String = Nothing
        Dim latestIndex As Integer = -1
        Dim found As Boolean = False

        For i As Integer = 0 To AppState.MenuItems.Length - 1

            Dim itemName As String = AppState.MenuItems(i).Path.ToLower & "          "

            If Mid(itemName, 1, 9) = "半透明viewer" Then
                If System.IO.File.Exists(AppState.MenuItems(i).Title) Then

                    Dim itemPath As String = AppState.MenuItems(i).Title
                    Dim startupFolder As String = Application.StartupPath

                    ' Only a viewer under the startup folder sets found; the write-time comparison
                    ' below can move latestIndex to any newer existing viewer but does not affect
                    ' found.
                    If Len(itemPath) >= Len(startupFolder) Then
                        If startupFolder.ToLower = Mid(itemPath, 1, Len(startupFolder)).ToLower Then
                            latestIndex = i
                            latestPath = AppState.MenuItems(i).Title
                            found = True
                        End If
                    End If

                    If latestIndex <> -1 Then
                        Dim latestTime As DateTime = System.IO.File.GetLastWriteTime(latestPath)
                        Dim itemTime As DateTime = System.IO.File.GetLastWriteTime(AppState.MenuItems(i).Title)
                        If latestTime < itemTime Then
                            latestIndex = i
                            latestPath = AppState.MenuItems(i).Title
                        End If
                    End If
                End If
            End If
        Next

        If found = False Then
            Dim viewerPath As String = ""
            ' GetFiles throws when the exe色々 folder is missing, and nothing here catches it.
            Dim files() As String = System.IO.Directory.GetFiles(Application.StartupPath & "\exe色々") 'ﾌｧｲﾙの取得
            If files.Length >= 1 Then
                For Each candidate As String In files
                    Dim candidateName As String = System.IO.Path.GetFileNameWithoutExtension(candidate)
                    If Len(candidateName) >= 9 Then
                        If Mid(candidateName, 1, 9).ToLower = "半透明viewer" Then
                            viewerPath = candidate
                        End If
                    End If
                Next
            End If

            ' The fallback name is used whether or not that file exists.
            If viewerPath = "" Then
                viewerPath = Application.StartupPath & "\exe色々\半透明viewer2_.exe"
            End If

            For i As Integer = 0 To AppState.MenuItems.Length - 1

                Dim itemPath As String = AppState.MenuItems(i).Title
                Dim itemName As String = AppState.MenuItems(i).Path.ToLower & "          "

                If Mid(itemName, 1, 9) = "半透明viewer" Then
                    ' Only missing viewers whose parent folder is named exe色々, compared without
                    ' case, are rewritten; Tooltip and Path take the new base name, and the icon
                    ' falls back to NormalIcon when extraction throws.
                    If System.IO.File.Exists(itemPath) = False Then

                        Dim folderName As String = System.IO.Path.GetDirectoryName(itemPath)
                        folderName = System.IO.Path.GetFileName(folderName).ToLower
                        If folderName = "exe色々" Then
                            latestIndex = i
                            latestPath = AppState.MenuItems(i).Title

                            AppState.MenuItems(i).Title = viewerPath
                            AppState.MenuItems(i).Tooltip = System.IO.Path.GetFileNameWithoutExtension(viewerPath)
                            AppState.MenuItems(i).Path = System.IO.Path.GetFileNameWithoutExtension(viewerPath)

                            Try
                                AppState.MenuItems(i).NormalBitmap = System.Drawing.Icon.ExtractAssociatedIcon(viewerPath).ToBitmap
                            Catch ex As Exception
                                AppState.MenuItems(i).NormalBitmap = AppState.NormalIcon
                            End Try
                            ' The hover image is rebuilt from the new normal bitmap.
                            AppState.MenuItems(i).HoverBitmap = AppState.MainFormInstance.CreateTintedBitmap(AppState.MenuItems(i).NormalBitmap, "exe", i)
                        End If
                    End If
                End If
            Next
        End If

    End Sub

    ''' <summary>
    ''' Adds bubbles.scr from the system folder as a file item and as a default entry of kind 13,
    ''' the code AddScheduleEntry gives "未操作" times, at 00:10:00. Nothing happens when the file is
    ''' absent or already listed by path, compared without case. The entry uses program 0, start
    ''' rule 0 and end rule 1 and becomes the selected row.
    ''' </summary>
    Public Sub AddBubblesScreensaver()

        Dim found As Boolean

        Dim systemFolder As String = Environment.GetFolderPath(Environment.SpecialFolder.System)
        Dim saverPath As String = systemFolder & "\bubbles.scr"

        If System.IO.File.Exists(saverPath) = False Then Exit Sub

        found = False

        For i As Integer = 0 To AppState.AlternateMenuItems.Length - 1
            Dim itemPath As String = AppState.AlternateMenuItems(i).Title
            If itemPath <> "" Then
                If itemPath.ToLower = saverPath.ToLower Then
                    found = True
                End If
            End If
        Next

        If found = False Then

            If System.IO.File.Exists(saverPath) = True Then
                ' RegisterItem runs before the entry is built; the entry's file index is read from
                ' AppState.DragStartX as it stands afterwards.
                AppState.MainFormInstance.RegisterItem(saverPath)
                AppState.ClickCount = 0
                AppState.ReadCount = 1
                AppState.ReadyCount = 0
                Dim newIndex As Integer = AppState.SelectedEntries.Length - 1
                ReDim Preserve AppState.SelectedEntries(newIndex + 1)
                newIndex = newIndex + 1

                With AppState.SelectedEntries(newIndex)
                    .Width = AppState.ClickCount
                    .Height = AppState.DragStartX
                    ' Kind 13 with hour 0, minute 10, second 0; Position and RunDuration copy the
                    ' form's current month and day.
                    .AlphaLevel = 13
                    .UsageCount = 0
                    .Rank = 10
                    .SortIndex = 0

                    .Position = AppState.MainFormInstance.ExtraFirst
                    .RunDuration = AppState.MainFormInstance.Day

                    .Arguments = AppState.MenuItems(AppState.ClickCount).Title
                    .Title = AppState.MenuItems(AppState.ClickCount).Path

                    .WorkingFolder = AppState.AlternateMenuItems(AppState.DragStartX).Title
                    .Path = AppState.AlternateMenuItems(AppState.DragStartX).Path
                    .HotkeyText = AppState.AlternateMenuItems(AppState.DragStartX).Caption

                    ' The pinned flag copies AppState.IsHookInstalled.
                    .IsPinned = AppState.IsHookInstalled

                    .PositionX = AppState.ReadyCount
                    .IconFilePath = AppState.ScheduleRules(AppState.ReadyCount).Name
                    .PositionY = AppState.ReadCount
                    .Category = AppState.ScheduleRules(AppState.ReadCount).Name
                    .Description = AppState.ScheduleRules(AppState.ReadyCount).Comment
                    .Label = AppState.ScheduleRules(AppState.ReadCount).Comment

                    .IconImage = AppState.MenuItems(AppState.ClickCount).NormalBitmap.Clone
                    .ThumbnailImage = AppState.AlternateMenuItems(AppState.DragStartX).NormalBitmap.Clone

                    .IsDefault = True
                    .IsHiddenEntry = True

                    ' IsHiddenEntry becomes False only when neither the program path nor the file
                    ' path exists.
                    If Not System.IO.File.Exists(.Arguments) AndAlso Not System.IO.File.Exists(.WorkingFolder) Then
                        .IsHiddenEntry = False
                    End If
                End With

                ' SelectedRow and SelectEntry both point at the new row before the form refreshes.
                AppState.SelectedRow = newIndex

                With AppState.MainFormInstance
                    .SelectEntry(newIndex)
                    .RefreshSchedule3()
                    .ResolveReferences()
                End With
            End If
        End If
    End Sub

    ''' <summary>
    ''' Renames option rules so their names carry the prefix of the program they belong to, and
    ''' updates the entries that refer to them. Four passes run in order: ExtendedItems rows by
    ''' their kind, MessageTexts as viewer options, defaultSchedule end options by program kind, and
    ''' any remaining name starting with /演奏秒. Each rename strips up to two leading spaces, adds the
    ''' prefix and adjusts short comments; active rules are fixed up in entries' start options,
    ''' inactive ones in end options.
    ''' </summary>
    Public Sub ApplyLocalizedLabels()

        ' Four values per row; any exception while reading or applying a row ends this pass.
        For i As Integer = 0 To 1000
            Dim offset As Integer = i * 4
            Try
                Dim order As Integer = ExtendedItems(offset + 0)
                Dim kind As Integer = ExtendedItems(offset + 1)
                Dim optionName As String = ExtendedItems(offset + 2)
                Dim label As String = ExtendedItems(offset + 3)

                For j As Integer = 0 To AppState.ScheduleRules.Length - 1
                    Dim ruleName As String = AppState.ScheduleRules(j).Name
                    Dim comment As String = AppState.ScheduleRules(j).Comment
                    Dim originalName As String = ruleName

                    If ruleName = optionName Then
                        ' Up to two leading spaces are removed so the prefix is added to the bare
                        ' name; " /時報" becomes "/時報".
                        If Mid(ruleName, 1, 1) = " " Then
                            ruleName = Mid(ruleName, 2, Len(ruleName) - 1)
                        End If
                        If Mid(ruleName, 1, 1) = " " Then
                            ruleName = Mid(ruleName, 2, Len(ruleName) - 1)
                        End If
                        Dim changed As Boolean = False
                        ' The kind value is compared as a number: 2 (TriggerKind.Daily) adds "
                        ' /専V", 3 (TriggerKind.Clock) adds " /専用簡易タイマー", and anything else leaves
                        ' the rule alone. Row 3, " /時報" labelled 時報表示, becomes " /専V/時報" with
                        ' comment "専V 時報表示".
                        Select Case kind
                            Case 2
                                changed = True
                                ruleName = " /専V" & ruleName
                                ' An empty comment gets a default; one of at most seven characters
                                ' not already starting with 専 gets "専V " in front; longer comments
                                ' are kept.
                                If comment = "" Then
                                    comment = "専半透明Viewer"
                                ElseIf Len(comment) <= 7 Then
                                    If Mid(comment, 1, 1) <> "専" Then
                                        comment = "専V " & comment
                                    End If
                                End If

                            Case 3
                                changed = True
                                ruleName = " /専用簡易タイマー" & ruleName
                                If comment = "" Then
                                    comment = "専 簡易タイマー"
                                ElseIf Len(comment) <= 6 Then
                                    If Mid(comment, 1, 1) <> "専" Then
                                        comment = "専簡タ " & comment
                                    End If
                                End If

                            Case 4

                            Case Else
                                changed = False
                        End Select

                        ' Entries store the option's text as well as its index, so entries holding
                        ' the old text are renamed and re-indexed at once.
                        If changed Then
                            AppState.ScheduleRules(j).Comment = comment
                            AppState.ScheduleRules(j).Name = ruleName

                            If AppState.ScheduleRules(j).IsActive Then
                                UpdateStartOptions(j, ruleName, originalName)
                            Else
                                UpdateEndOptions(j, ruleName, originalName)
                            End If
                        End If
                    End If
                Next
            Catch ex As Exception
                Exit For
            End Try
        Next

        ' Every rule whose name equals a message text gets " /専V"; a rule named " /X" becomes "
        ' /専V/X". Once renamed it no longer equals the message, so it is not renamed again here;
        ' the pass ends when MessageTexts runs out and the read throws.
        For i As Integer = 0 To 1000
            Try
                Dim messageText As String = MessageTexts(i)
                For j As Integer = 0 To AppState.ScheduleRules.Length - 1
                    Dim ruleName As String = AppState.ScheduleRules(j).Name
                    Dim comment As String = AppState.ScheduleRules(j).Comment
                    Dim originalName As String = ruleName
                    If ruleName <> "" Then
                        If messageText = ruleName Then

                            If Mid(ruleName, 1, 1) = " " Then ruleName = Mid(ruleName, 2, Len(ruleName) - 1)
                            If Mid(ruleName, 1, 1) = " " Then ruleName = Mid(ruleName, 2, Len(ruleName) - 1)
                            ruleName = " /専V" & ruleName
                            AppState.ScheduleRules(j).Name = ruleName

                            If comment = "" Then
                                comment = "専半透明Viewer"
                            ElseIf Len(comment) <= 7 Then
                                If Mid(comment, 1, 1) <> "専" Then
                                    comment = "専V " & comment
                                End If
                            End If

                            AppState.ScheduleRules(j).Comment = comment
                            AppState.ScheduleRules(j).Name = ruleName
                            If AppState.ScheduleRules(j).IsActive Then
                                UpdateStartOptions(j, ruleName, originalName)
                            Else
                                UpdateEndOptions(j, ruleName, originalName)
                            End If
                        End If
                    End If
                Next
            Catch ex As Exception
                Exit For
            End Try
        Next

        '特殊な場合も...
        For k As Integer = 0 To 1000
            ' Rows of defaultSchedule, nine values each, using the program kind (third value) and
            ' end option (sixth value). Only a rule still holding the raw, unprefixed end option
            ' text matches, so options RunScheduleLoop created with a prefix are not renamed
            ' twice.
            Dim offset As Integer = k * 9

            Try
                Dim programKind As Integer = defaultSchedule(offset + 2)
                Dim optionName As String = defaultSchedule(offset + 5)
                Dim label As String = defaultSchedule(offset + 7)

                For j As Integer = 0 To AppState.ScheduleRules.Length - 1
                    Dim ruleName As String = AppState.ScheduleRules(j).Name
                    Dim comment As String = AppState.ScheduleRules(j).Comment
                    Dim originalName As String = ruleName
                    If ruleName <> "" And ruleName = optionName Then

                        If Mid(ruleName, 1, 1) = " " Then ruleName = Mid(ruleName, 2, Len(ruleName) - 1)
                        If Mid(ruleName, 1, 1) = " " Then ruleName = Mid(ruleName, 2, Len(ruleName) - 1)

                        Dim changed As Boolean = False
                        ' Program kinds 2, 3, 6 and 7 add the viewer, simple-timer, short-music
                        ' and short-video prefixes; comment length limits are 7, 6, 6 and 5
                        ' characters, and kind 6 adds its comment prefix without checking for a
                        ' leading 専.
                        Select Case programKind

                            Case 2
                                changed = True
                                ruleName = " /専V" & ruleName
                                If comment = "" Then
                                    comment = "専半透明Viewer"
                                ElseIf Len(comment) <= 7 Then
                                    If Mid(comment, 1, 1) <> "専" Then comment = "専V " & comment
                                End If

                            Case 3
                                changed = True
                                ruleName = " /専用簡易タイマー" & ruleName
                                If comment = "" Then
                                    comment = "専 簡易タイマー"
                                ElseIf Len(comment) <= 6 Then
                                    If Mid(comment, 1, 1) <> "専" Then comment = "専簡タ " & comment
                                End If

                            Case 6 '短時音楽
                                changed = True
                                ruleName = " /専用短時音楽" & ruleName

                                If comment = "" Then
                                    comment = "専 短時音楽"
                                ElseIf Len(comment) <= 6 Then
                                    comment = "専短音 " & comment
                                End If

                            Case 7  '短時動画
                                changed = True
                                ruleName = " /専用短時動画" & ruleName

                                If comment = "" Then
                                    comment = "専 D短時動画"
                                ElseIf Len(comment) <= 5 Then
                                    If Mid(comment, 1, 1) <> "専" Then
                                        comment = "専D短動 " & comment
                                    End If
                                End If

                            Case Else
                                changed = False

                        End Select

                        If changed Then
                            AppState.ScheduleRules(j).Comment = comment
                            AppState.ScheduleRules(j).Name = ruleName

                            If AppState.ScheduleRules(j).IsActive Then
                                UpdateStartOptions(j, ruleName, originalName)
                            Else
                                UpdateEndOptions(j, ruleName, originalName)
                            End If
                            ' Only the first matching rule is renamed per row.
                            j = 100000
                        End If
                    End If
                Next

            Catch ex As Exception
                Exit For
            End Try
        Next

        ' Remaining names of at least five characters that begin with "/演奏秒" after stripping
        ' spaces, such as those MigrateMediaPlayerEntries creates, get " /専用短時音楽". A name already
        ' prefixed starts with "/専用短" once stripped and is left alone, so the pass can run
        ' repeatedly.
        For j As Integer = 0 To AppState.ScheduleRules.Length - 1
            Dim ruleName As String = AppState.ScheduleRules(j).Name
            Dim originalName As String = ruleName
            Dim comment As String = AppState.ScheduleRules(j).Comment
            If ruleName <> "" Then
                If Len(ruleName) >= 5 Then

                    If Mid(ruleName, 1, 1) = " " Then ruleName = Mid(ruleName, 2, Len(ruleName) - 1)
                    If Mid(ruleName, 1, 1) = " " Then ruleName = Mid(ruleName, 2, Len(ruleName) - 1)
                    Dim head As String = Mid(ruleName, 1, 4)
                    If head = "/演奏秒" Then

                        ruleName = " /専用短時音楽" & ruleName

                        If comment = "" Then
                            comment = "専 短時音楽"
                        ElseIf Len(comment) <= 6 Then
                            comment = "専短音 " & comment
                        End If

                        AppState.ScheduleRules(j).Comment = comment
                        AppState.ScheduleRules(j).Name = ruleName

                        If AppState.ScheduleRules(j).IsActive Then
                            UpdateStartOptions(j, ruleName, originalName)
                        Else
                            UpdateEndOptions(j, ruleName, originalName)
                        End If
                    End If
                End If
            End If
        Next
        ' References are resolved once after all renames.
        AppState.MainFormInstance.ResolveReferences()

    End Sub

    ''' <summary>
    ''' Points every entry whose end option text equals oldName at newName and ruleIndex; entries
    ''' already holding newName keep their stored index.
    ''' </summary>
    Private Sub UpdateEndOptions(ByVal ruleIndex As Integer, ByVal newName As String, ByVal oldName As String)

        For index As Integer = 0 To AppState.SelectedEntries.Length - 1
            Dim current As String = AppState.SelectedEntries(index).Category
            If current = newName Then

            ElseIf current = oldName Then
                AppState.SelectedEntries(index).Category = newName
                AppState.SelectedEntries(index).PositionY = ruleIndex
            End If
        Next
    End Sub

    ''' <summary>
    ''' Same as UpdateEndOptions for the start option, kept in IconFilePath and PositionX.
    ''' </summary>
    Private Sub UpdateStartOptions(ByVal ruleIndex As Integer, ByVal newName As String, ByVal oldName As String)

        For index As Integer = 0 To AppState.SelectedEntries.Length - 1
            Dim current As String = AppState.SelectedEntries(index).IconFilePath
            If current = newName Then

            ElseIf current = oldName Then
                AppState.SelectedEntries(index).IconFilePath = newName
                AppState.SelectedEntries(index).PositionX = ruleIndex
            End If
        Next
    End Sub

    ''' <summary>
    ''' Returns the file's associated icon as a new bitmap; the Using block disposes the icon,
    ''' leaving the bitmap to the caller. ExtractAssociatedIcon throws for a missing file.
    ''' </summary>
    Private Function ExtractIconBitmap(ByVal exePath As String) As System.Drawing.Bitmap
        Using exeIcon As System.Drawing.Icon = System.Drawing.Icon.ExtractAssociatedIcon(exePath)
            Return exeIcon.ToBitmap
        End Using
    End Function

    ''' <summary>
    ''' Fills IconItems(0) to IconItems(5) with a prefix name and an icon: slot 0 gets an empty name
    ''' and a blank 32 by 32 bitmap, slots 1 to 5 the prefix names used by RunScheduleLoop and
    ''' ApplyLocalizedLabels with the matching program's icon. IconItems needs at least six slots,
    ''' and a missing program file makes the extraction throw out of this method.
    ''' </summary>
    Public Sub LoadKindIcons()

        For i As Integer = 0 To 5
            Dim icon As System.Drawing.Bitmap = Nothing
            Dim kindName As String = ""
            Select Case i
                Case 0

                Case 1
                    kindName = "専V"
                    icon = ExtractIconBitmap(AppState.SemiTransparentViewerExeName)
                Case 2
                    kindName = "専用短時間タイマー"
                    icon = ExtractIconBitmap(AppState.ShortTimerExeName)
                Case 3
                    kindName = "専用短時音楽"
                    icon = ExtractIconBitmap(AppState.ShortMusicExeName)
                Case 4
                    kindName = "専用短時動画"
                    icon = ExtractIconBitmap(AppState.ShortVideoExeName)
                Case 5
                    kindName = "専用簡易タイマー"
                    icon = ExtractIconBitmap(AppState.SimpleTimerExeName)
            End Select
            If icon Is Nothing Then icon = New System.Drawing.Bitmap(32, 32)
            AppState.IconItems(i).Name = kindName
            ' A clone is stored and the original disposed, so each slot holds its own bitmap.
            AppState.IconItems(i).Image = icon.Clone
            icon.Dispose()

        Next
    End Sub

End Class

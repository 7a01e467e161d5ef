' Drives the main form's context menus for the selected entry, its file pickers and its Windows
' shortcut files. When the selected entry changes, the entry's stored fields are copied into form
' state and a start time is rebuilt and passed to SetTime. Unless IsRepeating cancels the change,
' each EXE, file and rule submenu is then relabelled, shown or enabled from file-system checks and
' usage counts, with IsSuspended held True while this runs. The browse handlers pass the chosen
' path to RegisterExecutable or RegisterItem and may advance the RepeatLimit step. The shortcut
' helpers create or remove .lnk files through the WScript.Shell COM object, and the startup
' checkbox chooses between creating and deleting.
Imports System.IO
Partial Public Class MainForm2
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Set True once a selection has been processed past the IsRepeating check; nothing in this
    ''' file sets it back to False.
    ''' </summary>
    Public HasSelection As Boolean

    ''' <summary>
    ''' Takes CancelEventArgs so that it can veto the selection change. It reads the entry at
    ''' SelectedRow, and every later step indexes SelectedEntries with that same row.
    ''' </summary>
    Private Sub OnSelectedItemChanged(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)

        MenuItem21.Enabled = True
        Dim exeFound As Boolean
        Dim filePath As String
        Dim index As Integer = SelectedRow
        ' A disabled entry cannot be edited, and for it MenuItem09 and MenuItem10 are shown
        ' instead; for any other entry the opposite applies.
        If SelectedEntries(index).IsDisabled Then
            EntryEditMenuItem.Enabled = False
            MenuItem09.Visible = True
            MenuItem10.Visible = True
        Else
            EntryEditMenuItem.Enabled = True
            MenuItem09.Visible = False
            MenuItem10.Visible = False
        End If
        TimerInstance.UpdateEdgeMenuVisibility()
        ' These copies put the entry's fields into form-level state. OpenCount also indexes
        ' ScheduleModeNames and ComboBox4, and OnRefreshTimerTick later checks it, so a value
        ' outside the list range throws here.
        ClickCount = SelectedEntries(index).Width
        DragStartX = SelectedEntries(index).Height
        ReadyCount = SelectedEntries(index).PositionX
        ReadCount = SelectedEntries(index).PositionY
        OpenCount = SelectedEntries(index).AlphaLevel
        Dim quote, today As String
        Dim startHour, startMinute, startSecond As Integer
        Dim modeName As String = ScheduleModeNames(OpenCount)
        ComboBox4.SelectedIndex = OpenCount
        startHour = SelectedEntries(index).UsageCount
        startMinute = SelectedEntries(index).Rank
        startSecond = SelectedEntries(index).SortIndex
        ExtraFirst = SelectedEntries(index).Position
        Day = SelectedEntries(index).RunDuration
        Dim exeModified As Date
        Dim exeMenuIndex, leadSeconds As Integer
        Dim exePath, version, versionText As String
        Dim versionInfo As FileVersionInfo
        Dim charIndex As Integer
        Dim character As String
        Dim caughtError As Exception
        Dim useMenuIndex As Integer
        Dim exeVisible As Boolean
        Dim exeVisiblePath As String
        Dim fileModified As Date
        Dim fileDetailPath As String
        Dim fileMenuIndex As Integer
        Dim fileDirExists, exeOn, fileOn, entryActive, menuEnabled, exeExists As Boolean
        Dim menuIndex As Integer
        Dim fileExists As Boolean
        Dim exeCheckPath, fileCheckPath, exeCommand, fileCommand As String
        Dim exeTotal, exeChecked, exeUnchecked, exeIndex, fileTotal, fileChecked, fileIndex, fileUnchecked, sameCount As Integer
        Dim group As String
        Dim i As Integer
        Dim disabled As Boolean
        Dim otherGroup As String
        Dim j As Integer
        Dim disabled2 As Boolean
        Dim otherGroup2 As String
        Dim fileVisible As Boolean
        Dim fileVisiblePath, maxLength, fileLabel, exeLabel As String
        Dim beforeIndex, afterIndex As Integer
        Dim ruleName As String
        Dim beforeTotal, beforeChecked, beforeUnchecked, afterTotal, afterChecked, afterUnchecked As Integer

        ' The time is rebuilt on today's date from three numeric entry fields. For example,
        ' UsageCount 7, Rank 5 and SortIndex 0 give "<today> 7:5:0", which CDate reads as
        ' 07:05:00. Values out of clock range make CDate throw.
        today = Now.Year & "/" & Now.Month & "/" & Now.Day
        LastOpenedTime = CDate(today & " " & startHour & ":" & startMinute & ":" & startSecond)
        ' When the parsed year is below 2000, the code adds CachedIndex years to it.
        If LastOpenedTime.Year < 2000 Then
            LastOpenedTime = DateAdd(DateInterval.Year, CachedIndex, LastOpenedTime)
        End If
        CurrentIndex = index
        SetTime(LastOpenedTime)
        ' SetTime runs before this check. When IsRepeating is set, the selection change is
        ' cancelled before any menu is touched, so the menus keep the state of the previous
        ' selection.
        If IsRepeating Then
            e.Cancel = True
            Return
        End If

        ' IsSuspended stays True while the menus below are rebuilt, and the final line of this
        ' method sets it back to False.
        IsSuspended = True
        HasSelection = True
        ExeDetailMenuItem.Text = "EXE詳細情報"
        FileDetailMenuItem.Text = "FILE詳細情報"
        ExeMinimizeMenuItem.Text = "EXEの最小化"
        ExeMinimizeMenuItem.Checked = False
        quote = """"
        exeFound = False
        MenuItem61.Enabled = False

        ' The Arguments field is treated as the EXE path. The whole EXE detail block is filled
        ' only when that file exists.
        If File.Exists(SelectedEntries(SelectedRow).Arguments) Then
            ExeDetailMenuItem.Enabled = True
            ExeDetailMenuItem.Text = quote + SelectedEntries(SelectedRow).Title + quote + " 詳細情報"
            ExeMinimizeMenuItem.Enabled = True
            exeFound = True
            ExeMinimizeMenuItem.Text = "実行時にEXE先の画面を最小化"
            If SelectedEntries(SelectedRow).IsPinned Then
                ExeMinimizeMenuItem.Checked = True
            End If
            ' Entries that point at the semi-transparent viewer or at the timer command line never
            ' offer the minimize option, even when IsPinned checked it just above.
            If SelectedEntries(SelectedRow).Arguments = SemiTransparentViewerExeName Then
                ExeMinimizeMenuItem.Checked = False
                ExeMinimizeMenuItem.Enabled = False
            End If
            If SelectedEntries(SelectedRow).Arguments = TimerCommandLine Then
                ExeMinimizeMenuItem.Checked = False
                ExeMinimizeMenuItem.Enabled = False
            End If
            exePath = SelectedEntries(SelectedRow).Arguments
            ' This keeps the FileVersion text up to the first "(". For example "6.1.7601.17514
            ' (win7)" gives "6.1.7601.17514 " with its trailing space. Setting charIndex to 10000
            ' ends the loop. If anything here throws, MenuItem37 shows the version as XXXX, as the
            ' EXE list's menu does.
            Try
                versionInfo = FileVersionInfo.GetVersionInfo(exePath)
                versionText = versionInfo.FileVersion.ToString()
                version = ""
                For charIndex = 1 To Len(versionText)
                    character = Mid(versionText, charIndex, 1)
                    If character = "(" Then
                        charIndex = 10000
                    Else
                        version += character
                    End If
                Next
                MenuItem37.Text = "バージョン　" + version
            Catch caughtError
                MenuItem37.Text = "バージョン　XXXX"
            End Try
            exeModified = File.GetLastWriteTime(exePath)
            ' Strings.Right("00" & n, 2) pads month and day to two digits. For example, month 3
            ' gives "03".
            MenuItem38.Text = "更新日時　　" & exeModified.Year & "/" & Strings.Right("00" & exeModified.Month, 2) & "/" & Strings.Right("00" & exeModified.Day, 2)
            MenuItem35.Text = Path.GetFileName(exePath)
            MenuItem56.Text = "全ての " + MenuItem35.Text + " の"
            MenuItem36.Text = "格納場所　　" + GetFolderLocationName(exePath)
            exeMenuIndex = SelectedEntries(SelectedRow).Width
            leadSeconds = MenuItems(exeMenuIndex).Weight
            MenuItem46.Text = "EXE実行予定時刻の " & leadSeconds & " 秒前に実行"
            useMenuIndex = SelectedEntries(SelectedRow).Width
            ' This label is replaced further down by the checked / unchecked / total usage text.
            MenuItem61.Text = "時間項目での使用回数 " & MenuItems(useMenuIndex).Index
        Else
            ExeDetailMenuItem.Enabled = False
            ExeMinimizeMenuItem.Enabled = False
            MenuItem21.Enabled = False
            MenuItem61.Enabled = False
        End If

        ' Visibility is worked out separately from the enabled state above, so a missing EXE hides
        ' these items rather than only greying them out.
        exeVisiblePath = SelectedEntries(SelectedRow).Arguments
        exeVisible = File.Exists(exeVisiblePath)
        MenuItem37.Visible = exeVisible
        MenuItem36.Visible = exeVisible
        MenuItem35.Visible = exeVisible
        MenuItem38.Visible = exeVisible
        LaunchFileMenuItem.Visible = exeVisible
        ShowFileMenuItem.Visible = exeVisible
        MenuItem61.Visible = exeVisible
        ExeDetailMenuItem.Visible = exeVisible
        MenuItem62.Enabled = False

        ' WorkingFolder may name either a file or a folder, and the detail block runs for both.
        filePath = SelectedEntries(SelectedRow).WorkingFolder
        If File.Exists(filePath) Or Directory.Exists(filePath) Then
            FileDetailMenuItem.Enabled = True
            FileDetailMenuItem.Text = quote + SelectedEntries(SelectedRow).Path + quote + " 詳細情報"
            fileDetailPath = SelectedEntries(SelectedRow).WorkingFolder
            fileModified = File.GetLastWriteTime(fileDetailPath)
            MenuItem42.Text = "更新日時　　" & fileModified.Year & "/" & Strings.Right("00" & fileModified.Month, 2) & "/" & Strings.Right("00" & fileModified.Day, 2)
            MenuItem40.Text = Path.GetFileName(fileDetailPath)
            MenuItem57.Text = "全ての " + MenuItem40.Text + " の"
            MenuItem41.Text = "格納場所　　" + GetFolderLocationName(fileDetailPath)
            fileMenuIndex = SelectedEntries(SelectedRow).Height
            MenuItem62.Text = "時間項目での使用回数 " & AlternateMenuItems(fileMenuIndex).Index
        Else
            FileDetailMenuItem.Enabled = False
        End If

        exeCheckPath = SelectedEntries(SelectedRow).Arguments
        fileCheckPath = SelectedEntries(SelectedRow).WorkingFolder
        exeExists = File.Exists(exeCheckPath)
        fileExists = File.Exists(fileCheckPath)
        fileDirExists = Directory.Exists(fileCheckPath)
        exeCommand = SelectedEntries(SelectedRow).Arguments
        fileCommand = SelectedEntries(SelectedRow).WorkingFolder
        exeOn = SelectedEntries(SelectedRow).IsVisible
        fileOn = SelectedEntries(SelectedRow).IsEnabled
        entryActive = SelectedEntries(SelectedRow).IsDefault
        menuIndex = SelectedEntries(SelectedRow).Width
        menuEnabled = MenuItems(menuIndex).IsEnabled

        ' Only the first matching branch applies, and whichever one applies decides MenuItem21's
        ' final state, overriding the earlier assignments. The item ends up enabled only when at
        ' least one path is set, at least one path exists, IsDefault is True, and, where an EXE
        ' path is set, its MenuItems entry is enabled.
        If exeCheckPath = "" And fileCheckPath = "" And (exeCommand = "" And fileCommand = "") Then
            MenuItem21.Enabled = False
        ElseIf Not exeExists And Not fileExists And Not fileDirExists Then
            MenuItem21.Enabled = False
        ElseIf Not exeOn And Not fileOn And Not entryActive Then
            MenuItem21.Enabled = False
        ElseIf Not (exeCheckPath = "") And Not menuEnabled Then
            MenuItem21.Enabled = False
        ElseIf Not entryActive Then
            MenuItem21.Enabled = False
        Else
            MenuItem21.Enabled = True
        End If

        exeIndex = SelectedEntries(SelectedRow).Width
        fileIndex = SelectedEntries(SelectedRow).Height
        ' The six count variables passed here are printed below in the form "☑ checked / □
        ' unchecked / all total".
        TimerInstance.CountLinkedEntries(exeIndex, fileIndex, exeChecked, exeUnchecked, exeTotal, fileChecked, fileUnchecked, fileTotal)
        MenuItem61.Text = "使用回数　　☑ " & exeChecked & " / □ " & exeUnchecked & " / 全 " & exeTotal
        MenuItem62.Text = "使用回数　　☑ " & fileChecked & " / □ " & fileUnchecked & " / 全 " & fileTotal

        sameCount = 0
        ' Width is stored in a String here, so the comparison below compares text. The count
        ' includes only entries that are not disabled, and it includes the selected entry itself
        ' when that entry is enabled. The count is therefore 0, and the menu item greyed out, only
        ' when the selected entry is disabled and no enabled entry shares its Width.
        group = SelectedEntries(SelectedRow).Width
        For i = 0 To SelectedEntries.Length - 1
            disabled = SelectedEntries(i).IsDisabled
            If Not disabled Then
                otherGroup = SelectedEntries(i).Width
                If group = otherGroup Then
                    sameCount = sameCount + 1
                End If
            End If
        Next
        If sameCount = 0 Then
            DeleteByTitleMenuItem.Enabled = False
        Else
            DeleteByTitleMenuItem.Enabled = True
        End If

        sameCount = 0
        ' This is the same count as above, keyed on Height, and it controls DeleteByPathMenuItem.
        group = SelectedEntries(SelectedRow).Height
        For j = 0 To SelectedEntries.Length - 1
            disabled2 = SelectedEntries(j).IsDisabled
            If Not disabled2 Then
                otherGroup2 = SelectedEntries(j).Height
                If group = otherGroup2 Then
                    sameCount = sameCount + 1
                End If
            End If
        Next
        If sameCount = 0 Then
            DeleteByPathMenuItem.Enabled = False
        Else
            DeleteByPathMenuItem.Enabled = True
        End If

        fileVisiblePath = SelectedEntries(SelectedRow).WorkingFolder
        fileVisible = File.Exists(fileVisiblePath)
        ' The file submenu is shown when the path exists as either a file or a directory.
        If Not fileVisible Then
            fileVisible = Directory.Exists(fileVisiblePath)
        End If
        MenuItem41.Visible = fileVisible
        MenuItem40.Visible = fileVisible
        MenuItem42.Visible = fileVisible
        LaunchPathMenuItem.Visible = fileVisible
        OpenLocationMenuItem.Visible = fileVisible
        MenuItem62.Visible = fileVisible
        FileDetailMenuItem.Visible = fileVisible
        ' Both launch items depend only on FileInfoExeName being present, not on the selected
        ' entry.
        LaunchPathMenuItem.Enabled = File.Exists(FileInfoExeName)
        LaunchFileMenuItem.Enabled = File.Exists(FileInfoExeName)

        ' The limit is stored as the text "20" and converted back for each use. A 25-character
        ' rule name becomes its first 20 characters plus "～", and then "の" is appended.
        maxLength = CStr(20)
        beforeIndex = SelectedEntries(SelectedRow).PositionX
        ruleName = ScheduleRules(beforeIndex).Name
        If Len(ruleName) > CDbl(maxLength) Then
            ruleName = Mid(ruleName, 1, CInt(maxLength)) + "～"
        End If
        ' The "なし" test runs after truncation, but a name that short is never truncated, so the
        ' test sees the original name.
        If ruleName = "なし" Then
            ruleName = "オプション前 なし "
        End If
        ruleName += "の"
        MenuItem64.Text = ruleName
        afterIndex = SelectedEntries(SelectedRow).PositionY
        ruleName = ScheduleRules(afterIndex).Name
        If Len(ruleName) > CDbl(maxLength) Then
            ruleName = Mid(ruleName, 1, CInt(maxLength)) + "～"
        End If
        If ruleName = "なし" Then
            ruleName = "オプション後 なし "
        End If
        ruleName += "の"
        MenuItem1.Text = ruleName

        ' The before and after rule indexes are passed so their usage counts can be printed in the
        ' same format as the EXE and file counts.
        TimerInstance.CountLinkedCommands(beforeIndex, afterIndex, beforeChecked, beforeUnchecked, beforeTotal, afterChecked, afterUnchecked, afterTotal)
        MenuItem65.Text = "使用回数　　☑ " & beforeChecked & " / □ " & beforeUnchecked & " / 全 " & beforeTotal
        MenuItem2.Text = "使用回数　　☑ " & afterChecked & " / □ " & afterUnchecked & " / 全 " & afterTotal

        exeLabel = SelectedEntries(SelectedRow).Title
        fileLabel = SelectedEntries(SelectedRow).Path
        ' An empty label is shown as "なし". Any other label gets a leading "*".
        If exeLabel = "" Then
            exeLabel = "ラベル名　　なし "
        Else
            exeLabel = "ラベル名　　*" + exeLabel
        End If
        If fileLabel = "" Then
            fileLabel = "ラベル名　　なし "
        Else
            fileLabel = "ラベル名　　*" + fileLabel
        End If
        MenuItem192.Text = exeLabel
        MenuItem202.Text = fileLabel
        IsSuspended = False

    End Sub

    ''' <summary>
    ''' This handles the refresh button despite its name. When OpenCount is 0 or 1 it does nothing;
    ''' for any other value it sets the time to the start of the next minute.
    ''' </summary>
    Private Sub OnRefreshTimerTick(ByVal sender As Object, ByVal e As System.EventArgs) Handles RefreshButton.Click

        Select Case OpenCount

            Case 0
                Exit Sub
            Case 1
                Exit Sub

            Case Else

                '00秒に時刻をセット
                Dim startTime As Date = Now
                Dim sec As Integer
                sec = CInt(startTime.Second())
                ' Subtracting the seconds and then adding one minute turns 10:15:42 into 10:16:00.
                ' The sub-second part of Now is kept.
                sec = 0 - sec
                startTime = DateAdd(DateInterval.Second, sec, startTime)
                startTime = DateAdd(DateInterval.Minute, 1, startTime)
                '
                SetTime(startTime)

        End Select


    End Sub

    Private Sub OnTestClick(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim sd As Integer

        sd = SelectedRow
        ' Opens a new FailureForm for the selected row, passing the text "test".
        Dim rc As New FailureForm
        rc.ShowEntry(sd, "test")
        rc.Show()

    End Sub


    Private Sub OnBrowseExeClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles BrowseExeButton.Click

        Dim result As DialogResult = ExeOpenDialog.ShowDialog()

        'キャンセルされたか調べる
        If result = DialogResult.Cancel Then
            Exit Sub
        End If
        Dim cx As String
        cx = ExeOpenDialog.FileName

        RegisterExecutable(cx)

        ' RepeatLimit moves from 8 to 9 only when a change was registered and it is exactly 8.
        ' Repeating the action later does not advance it again.
        If IsChanged Then
            If RepeatLimit = 8 Then
                RepeatLimit = 9
                ShowNavigationStep()
            End If
        End If

    End Sub

    Private Sub OnBrowseFileClick2(ByVal sender As Object, ByVal e As System.EventArgs) Handles BrowseFileButton.Click

        Dim result As DialogResult = FileOpenDialog.ShowDialog()

        'キャンセルされたか調べる
        If result = DialogResult.Cancel Then
            Exit Sub
        End If
        Dim cx As String
        cx = FileOpenDialog.FileName

        RegisterItem(cx)

        ' The file and folder pickers share the 9 to 10 step, so whichever of them registers a
        ' change first advances it.
        If IsChanged Then
            If RepeatLimit = 9 Then
                RepeatLimit = 10
                ShowNavigationStep()
            End If
        End If

    End Sub

    Private Sub OnBrowseFolderClick2(ByVal sender As Object, ByVal e As System.EventArgs) Handles BrowseFolderButton.Click


        Dim result As DialogResult = FolderDialog.ShowDialog()

        'キャンセルされたか調べる
        If result = DialogResult.Cancel Then
            Exit Sub
        End If
        Dim cx As String
        cx = FolderDialog.SelectedPath

        RegisterItem(cx)

        If IsChanged Then

            If RepeatLimit = 9 Then
                RepeatLimit = 10
                ShowNavigationStep()

            End If
        End If

    End Sub


    Private Sub OnStartupCheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SixthCheckBox.CheckedChanged

        '###################起動オプション設定#APR171

        If AutoSaveEnabled = True Then
            Return
        End If

        IsCanceled = SixthCheckBox.Checked

        ' Settings are saved only when the shortcut is being created; unchecking only deletes the
        ' link.
        If IsCanceled Then
            '
            CreateStartupShortcut()
            SaveSettings()
            If IsChanged Then
                If RepeatLimit = 20 Then
                    RepeatLimit = 21
                    ShowNavigationStep()

                End If
            End If
            '
        Else
            DeleteStartupShortcut()
        End If

        Dim s As String = Environment.GetFolderPath(Environment.SpecialFolder.Startup)

    End Sub


    Public Sub CreateDesktopShortcut()

        Dim ScriptHost As String = Application.ExecutablePath
        Dim objShortCut As Object

        Dim strDesktopPath As String = Environment.GetFolderPath(Environment.SpecialFolder.Desktop)
        Dim j As Integer
        Dim KTR As String

        ' The link is named after the executable without its extension. For C:\Tools\App.exe it
        ' becomes "<Desktop>\Appの短切.lnk".
        j = Len(ScriptHost) - Len(Application.StartupPath)
        KTR = Mid(ScriptHost, Len(Application.StartupPath) + 2, j - 1)
        KTR = IO.Path.GetFileNameWithoutExtension(ScriptHost)

        ' WScript.Shell is created late-bound, so these member calls are resolved at run time.
        objShortCut = CreateObject("WScript.Shell")
        Dim GBJ As String
        Dim LNK As String
        GBJ = strDesktopPath

        LNK = GBJ + "\" + KTR + "の短切.lnk"

        ' An existing link with this name is left untouched, even if it points somewhere else.
        If File.Exists(LNK) Then
            Exit Sub
        End If


        Dim oWS As Object
        oWS = objShortCut.createshortcut(LNK)
        With oWS
            .targetpath = ScriptHost
            ' Window style 1 opens the target in a normal window.
            .windowstyle = 1
            .description = KTR + " ShortCut"

            ' アクティブにするフォルダ
            .WorkingDirectory = GBJ
            .save()
        End With

    End Sub

    Public Sub CreateStartupShortcut()

        Dim cx As String
        Dim FILENAME As String
        Dim DML As Integer
        Dim WME01 As Object
        Dim SHORTCUTLINK As String
        Dim NNO As String
        Dim dobj As String

        cx = Application.ExecutablePath

        cx = Application.ExecutablePath

        FILENAME = Environment.GetFolderPath(Environment.SpecialFolder.Startup)

        DML = Len(cx) - Len(Application.StartupPath)
        ' NNO is overwritten on the next line, so the link name comes only from
        ' GetFileNameWithoutExtension.
        NNO = Mid(cx, Len(Application.StartupPath) + 2, DML - 1)
        NNO = System.IO.Path.GetFileNameWithoutExtension(cx)

        WME01 = CreateObject("WScript.Shell")
        dobj = FILENAME
        SHORTCUTLINK = dobj + "\" + NNO + "の短切.lnk"

        ' An existing link is never replaced, so a changed executable location is not picked up.
        If File.Exists(SHORTCUTLINK) Then
            Exit Sub
        End If

        Dim oWS As Object
        oWS = WME01.createshortcut(SHORTCUTLINK)
        With oWS
            .targetpath = cx
            ' Window style 7 starts the program minimized when it runs from the Startup folder.
            .windowstyle = 7
            .description = NNO + " ShortCut"
            .WorkingDirectory = dobj
            .save()

        End With
    End Sub

    Private Sub DeleteStartupShortcut()

        Dim cx As String
        Dim FILENAME As String
        Dim GBJ As String
        Dim WME01 As String
        Dim SHORTCUTLINK As String


        '
        cx = Application.ExecutablePath
        ' The link name here is built from CurrentExecutablePath, not from
        ' Application.ExecutablePath. The link is found and deleted only when both paths share the
        ' same base file name.
        cx = CurrentExecutablePath

        FILENAME = Environment.GetFolderPath(Environment.SpecialFolder.Startup)

        GBJ = IO.Path.GetFileName(cx)
        GBJ = IO.Path.GetFileNameWithoutExtension(cx)

        WME01 = FILENAME
        SHORTCUTLINK = FILENAME + "\" + GBJ + "の短切.lnk"

        If File.Exists(SHORTCUTLINK) Then
            File.Delete(SHORTCUTLINK)
        End If

    End Sub

    Private Sub CreateScreenSaverShortcuts()

        Dim FOLDER As String
        Dim sHOMEDir As String
        Dim na As String()

        ' Links go into a ScreenSaver folder beside the executable, and the folder is created on
        ' first use.
        FOLDER = Application.StartupPath + "\ScreenSaver"

        '
        If Not Directory.Exists(FOLDER) Then
            Directory.CreateDirectory(FOLDER)
        End If

        sHOMEDir = HostBridge.WindowsFolder(Environment.SpecialFolder.System)
        ' GetFiles lists only the top level of that folder, so screensavers in its subfolders are
        ' not picked up.
        na = IO.Directory.GetFiles(sHOMEDir)
        Dim i As Integer
        Dim szf As String
        Dim LNK As String
        For i = 0 To na.Length - 1
            '拡張子を取得（小文字に変換）
            szf = na(i)
            ' The extension is lower-cased, so "foo.SCR" also matches and gets
            ' "<StartupPath>\ScreenSaver\foo.lnk". A file with the same base name overwrites
            ' nothing extra, because each name maps to one link path.
            If (IO.Path.GetExtension(szf).ToLower = ".scr") Then

                LNK = FOLDER + "\" + IO.Path.GetFileNameWithoutExtension(szf) + ".lnk"
                CreateShortcut(szf, LNK)

            End If
        Next i

    End Sub


End Class

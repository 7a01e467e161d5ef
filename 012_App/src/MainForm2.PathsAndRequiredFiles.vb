' Finds the application's helper executables and help file, checks at start-up that the required
' ones exist, registers them as menu entries, points existing entries at the found paths, and
' shows the form scaled and centred on the work area. ResolveAppPaths stores a full path for each
' tool in AppState. It tries the startup folder, and for some tools a shortcut or the parent
' folder, and then the ExeCategoryName subfolder. ValidateRequiredFiles repeats part of that
' search, ends the process when a required tool or command line is missing, and passes each path
' to RegisterExecutable. CenterAndMatchEntries matches stored menu titles to those paths by file
' name alone. ShowCentered works only on window geometry, starting from the client size of
' AppState.HiddenFormInstance.
Imports System.IO
Imports System.Threading

Partial Public Class MainForm2
    Inherits Form

#Region "変数"

#End Region

    ''' <summary>
    ''' Sizes and shows the form in a fixed order: it scales fonts, copies the hidden form's client
    ''' size, lets AdjustWindowSize and ApplyScale run, restores the window, derives ScaleFactor
    ''' from the work area, lays out, and only then sets the bounds and makes the form opaque.
    ''' </summary>
    Private Sub ShowCentered()
        CreateScaledFont()
        Dim ratio As Single
        Dim workArea As Rectangle, area As Rectangle
        ' The hidden form's client size is saved before AdjustWindowSize and ApplyScale run, so
        ' those calls can start from it.
        SavedClientWidth = AppState.HiddenFormInstance.ClientSize.Width
        SavedClientHeight = AppState.HiddenFormInstance.ClientSize.Height
        AdjustWindowSize()
        ApplyScale()
        Me.Enabled = True
        WindowState = FormWindowState.Normal
        ' Blocks the UI thread for 200 ms after the window state is restored and before the work
        ' area and client height are read.
        Thread.Sleep(200)
        workArea = My.Computer.Screen.WorkingArea
        ratio = 0.8F
        ' The factor makes the current client height fill 80% of the work area: a work area 1040
        ' high and a client 520 high give 1040 / 520 * 0.8 = 1.6.
        ScaleFactor = CSng(workArea.Height / ClientSize.Height * ratio)
        ' As ApplyScale does, the factor keeps the client within the largest size that AdjustWindowSize fits to the screen.
        ScaleFactor = Math.Min(ScaleFactor, Math.Min(_maxClientWidth / BaseClientWidth, _maxClientHeight / BaseClientHeight))
        ApplyLayout()
        ' Set only after ApplyLayout has run with the new factor, so layout while minimized is
        ' allowed from here on.
        _allowMinimizedLayout = True
        Me.Show()
        ' Width and Height are set from the base client size times the factor, and Size repeats
        ' the same values after Left and Top are set, so the final size does not depend on any
        ' adjustment made when the position changed.
        Me.Width = CInt(BaseClientWidth * ScaleFactor)
        Me.Height = CInt(BaseClientHeight * ScaleFactor)
        area = My.Computer.Screen.WorkingArea
        ' Centering is offset by the work area's origin: a left of 0, a width of 1920, a
        ' base of 600 and a factor of 1.6 give 960 - 480 = 480.
        Me.Left = CInt(area.Left + area.Width / 2 - BaseClientWidth * ScaleFactor / 2)
        Me.Top = CInt(area.Top + area.Height / 2 - BaseClientHeight * ScaleFactor / 2)
        Me.Size = New Size(CInt(BaseClientWidth * ScaleFactor), CInt(BaseClientHeight * ScaleFactor))
        ' Kept for the first restore: a window manager may map the window again at the size it had during the load.
        _startBounds = New Rectangle(CInt(area.Left + area.Width / 2 - BaseClientWidth * ScaleFactor / 2), CInt(area.Top + area.Height / 2 - BaseClientHeight * ScaleFactor / 2), CInt(BaseClientWidth * ScaleFactor), CInt(BaseClientHeight * ScaleFactor))
        ' Auto-save is switched off as the form is shown for the second time, before the refresh.
        AppState.AutoSaveEnabled = False
        Me.Show()
        Me.Refresh()
        ' Opacity goes to full as the last step, so any lower opacity set earlier stays until the
        ' bounds and layout are final.
        Opacity = 1
    End Sub

    ''' <summary>
    ''' Stores the running executable's full path in shared state for use elsewhere.
    ''' </summary>
    Private Sub CaptureExecutablePath()
        AppState.CurrentExecutablePath = Application.ExecutablePath
    End Sub

    ''' <summary>
    ''' For each helper tool the search order is the startup folder and then the ExeCategoryName
    ''' subfolder, with a shortcut tried first for two tools and the parent folder tried for the
    ''' help file and FileInfo. When nothing is found, the tool name is still set to the last path
    ''' tried, so later code always has a non-empty name to show or compare. Only the viewer
    ''' command, the semi-transparent viewer, FileInfo, RunOnly and Hibernate raise a message on a
    ''' miss.
    ''' </summary>
    Private Sub ResolveAppPaths()
        Dim linkFlag As Boolean
        Dim linkTarget As String, linkWorkDir As String
        Dim viewerFlag As Boolean
        Dim viewerTarget As String, viewerWorkDir As String
        Dim found As Boolean
        Dim categoryDir As String, helpPath As String
        ' Candidate name endings for the semi-transparent viewer, tried in this order. After the
        ' plain name and "_", digit 0 tries "0_" before "0", and every other digit tries the bare
        ' digit before the underscore form.
        Dim suffixes As String() = {"", "_", "0_", "0", "1", "1_", "2", "2_", "3", "3_", "4", "4_", "5", "5_", "6", "6_", "7", "7_", "8", "8_", "9", "9_"}
        Dim filePath As String

        ' The folder shown at the top of every missing-file message in this method.
        categoryDir = Application.StartupPath & "\" & AppState.ExeCategoryName & "\"
        ' Clipboard.Clear can throw when another process holds the clipboard open, so failures are
        ' ignored and the path search goes on.
        Try
            My.Computer.Clipboard.Clear()
        Catch ex As Exception
        End Try

        ' A shortcut next to the executable takes priority, and its target is used only when that
        ' target file exists, so a stale shortcut falls through to the direct paths.
        filePath = Application.StartupPath & "\Viewerのコマンド.exe - ショートカット.lnk"
        Dim viewerResolved As Boolean = False
        If File.Exists(filePath) Then
            ResolveShortcut(filePath, linkTarget, linkWorkDir, linkFlag)
            If File.Exists(linkTarget) Then
                AppState.ViewerCommandExeName = linkTarget
                viewerResolved = True
            End If
        End If
        ' Fallbacks are tried only when the shortcut route failed: first the startup folder, then
        ' the category subfolder.
        If Not viewerResolved Then
            filePath = Application.StartupPath & "\" & AppState.ViewerCommandExePath
            If File.Exists(filePath) Then
                AppState.ViewerCommandExeName = filePath
            Else
                filePath = Application.StartupPath & "\" & AppState.ExeCategoryName & "\" & AppState.ViewerCommandExePath
                If File.Exists(filePath) Then
                    AppState.ViewerCommandExeName = filePath
                Else
                    ' On a miss the name still gets the subfolder path, and the user is told which
                    ' file is required but execution continues.
                    AppState.ViewerCommandExeName = filePath
                    AppState.ShowInfoMessage(categoryDir & vbCrLf & AppState.ViewerCommandExePath & vbCrLf & "実行に必要なファイルがありません")
                End If
            End If
        End If

        ' Each candidate name goes through three checks in turn: a shortcut to it, the file itself
        ' in the startup folder, then AppState.SemiTransparentViewerExePath in the category
        ' subfolder.
        found = False
        For i As Integer = 0 To suffixes.Length - 1
            ' The candidate name is written to shared state before the checks, so ExeName holds
            ' only the bare file name until a hit replaces it with a full path.
            AppState.SemiTransparentViewerExeName = "半透明Viewer" & suffixes(i) & ".exe"
            Try
                My.Computer.Clipboard.Clear()
            Catch ex As Exception
            End Try
            filePath = Application.StartupPath & "\" & AppState.SemiTransparentViewerExeName & " - ショートカット.lnk"
            If File.Exists(filePath) Then
                ResolveShortcut(filePath, viewerTarget, viewerWorkDir, viewerFlag)
                If File.Exists(viewerTarget) Then
                    found = True
                    AppState.SemiTransparentViewerExeName = viewerTarget
                End If
            End If
            ' The direct-file checks run only when the shortcut check did not succeed for this
            ' candidate.
            If Not found Then
                filePath = Application.StartupPath & "\" & AppState.SemiTransparentViewerExeName
                If File.Exists(filePath) Then
                    found = True
                    AppState.SemiTransparentViewerExeName = filePath
                Else
                    filePath = Application.StartupPath & "\" & AppState.ExeCategoryName & "\" & AppState.SemiTransparentViewerExePath
                    If File.Exists(filePath) Then
                        found = True
                        AppState.SemiTransparentViewerExeName = filePath
                    End If
                End If
            End If
            ' Setting the loop variable past the upper bound ends the For loop after this pass, so
            ' the first candidate that hits wins and later names are never tried.
            If found Then
                i = 1000
            End If
        Next
        ' When no candidate matched, the stored name becomes the "半透明Viewer2_.exe" path in the
        ' category subfolder even though that file was not confirmed, and a message is shown.
        If Not found Then
            AppState.SemiTransparentViewerExeName = "半透明Viewer2_.exe"
            filePath = Application.StartupPath & "\" & AppState.ExeCategoryName & "\" & AppState.SemiTransparentViewerExeName
            AppState.SemiTransparentViewerExeName = filePath
            AppState.ShowInfoMessage(categoryDir & vbCrLf & AppState.SemiTransparentViewerExePath & vbCrLf & "実行に必要なファイルがありません")
        End If
        ' The label is the chosen file name without folder or extension; a match at
        ' "C:\App\半透明Viewer3.exe" gives "半透明Viewer3".
        AppState.AaLabel = Path.GetFileNameWithoutExtension(AppState.SemiTransparentViewerExeName)

        ' The help file is searched in the startup folder, then in a "説明書" folder beside the
        ' startup folder, then in a "説明書" folder inside it.
        helpPath = Application.StartupPath & "\" & AppState.StartTimeHelpPath
        If File.Exists(helpPath) Then
            AppState.StartTimeHelpFileName = helpPath
        Else
            helpPath = Path.GetDirectoryName(Application.StartupPath) & "\説明書\" & AppState.StartTimeHelpPath
            If File.Exists(helpPath) Then
                AppState.StartTimeHelpFileName = helpPath
            Else
                helpPath = Application.StartupPath & "\説明書\" & AppState.StartTimeHelpPath
                If File.Exists(helpPath) Then
                    AppState.StartTimeHelpFileName = helpPath
                Else
                    ' With no help file found, the ninth button is disabled and
                    ' StartTimeHelpFileName keeps whatever value it had before this method ran.
                    NinthButton.Enabled = False
                End If
            End If
        End If

        ' The bare configured name is stored first, so FileInfoExeName holds something even before
        ' any folder is checked.
        AppState.FileInfoExeName = AppState.FileInfoExePath
        filePath = Application.StartupPath & "\" & AppState.FileInfoExeName
        If File.Exists(filePath) Then
            AppState.FileInfoExeName = filePath
        Else
            ' FileInfo is the only executable also looked for in the parent of the startup folder,
            ' before the category subfolder.
            filePath = Path.GetDirectoryName(Application.StartupPath) & "\" & AppState.FileInfoExePath
            If File.Exists(filePath) Then
                AppState.FileInfoExeName = filePath
            Else
                filePath = Application.StartupPath & "\" & AppState.ExeCategoryName & "\" & AppState.FileInfoExePath
                If File.Exists(filePath) Then
                    AppState.FileInfoExeName = filePath
                Else
                    AppState.FileInfoExeName = filePath
                    AppState.ShowInfoMessage(categoryDir & vbCrLf & AppState.FileInfoExePath & vbCrLf & "実行に必要なファイルがありません")
                End If
            End If
        End If

        ' The six tools from here to GridPaper share one pattern: the startup folder, then the
        ' subfolder, and on a miss the subfolder path is kept without any message.
        filePath = Application.StartupPath & "\" & AppState.SimpleTimerExePath
        If File.Exists(filePath) Then
            AppState.SimpleTimerExeName = filePath
        Else
            filePath = Application.StartupPath & "\" & AppState.ExeCategoryName & "\" & AppState.SimpleTimerExePath
            If File.Exists(filePath) Then
                AppState.SimpleTimerExeName = filePath
            Else
                AppState.SimpleTimerExeName = filePath
            End If
        End If

        filePath = Application.StartupPath & "\" & AppState.TracingPaperExePath
        If File.Exists(filePath) Then
            AppState.TracingPaperExeName = filePath
        Else
            filePath = Application.StartupPath & "\" & AppState.ExeCategoryName & "\" & AppState.TracingPaperExePath
            If File.Exists(filePath) Then
                AppState.TracingPaperExeName = filePath
            Else
                AppState.TracingPaperExeName = filePath
            End If
        End If

        filePath = Application.StartupPath & "\" & AppState.ShortMusicExePath
        If File.Exists(filePath) Then
            AppState.ShortMusicExeName = filePath
        Else
            filePath = Application.StartupPath & "\" & AppState.ExeCategoryName & "\" & AppState.ShortMusicExePath
            If File.Exists(filePath) Then
                AppState.ShortMusicExeName = filePath
            Else
                AppState.ShortMusicExeName = filePath
            End If
        End If

        filePath = Application.StartupPath & "\" & AppState.ShortVideoExePath
        If File.Exists(filePath) Then
            AppState.ShortVideoExeName = filePath
        Else
            filePath = Application.StartupPath & "\" & AppState.ExeCategoryName & "\" & AppState.ShortVideoExePath
            If File.Exists(filePath) Then
                AppState.ShortVideoExeName = filePath
            Else
                AppState.ShortVideoExeName = filePath
            End If
        End If

        filePath = Application.StartupPath & "\" & AppState.ShortTimerExePath
        If File.Exists(filePath) Then
            AppState.ShortTimerExeName = filePath
        Else
            filePath = Application.StartupPath & "\" & AppState.ExeCategoryName & "\" & AppState.ShortTimerExePath
            If File.Exists(filePath) Then
                AppState.ShortTimerExeName = filePath
            Else
                AppState.ShortTimerExeName = filePath
            End If
        End If

        filePath = Application.StartupPath & "\" & AppState.GridPaperExePath
        If File.Exists(filePath) Then
            AppState.GridPaperExeName = filePath
        Else
            filePath = Application.StartupPath & "\" & AppState.ExeCategoryName & "\" & AppState.GridPaperExePath
            If File.Exists(filePath) Then
                AppState.GridPaperExeName = filePath
            Else
                AppState.GridPaperExeName = filePath
            End If
        End If

        ' RunOnly and Hibernate follow the same two-folder pattern but, like FileInfo, show a
        ' message when both folders miss.
        filePath = Application.StartupPath & "\" & AppState.RunOnlyExePath
        If File.Exists(filePath) Then
            AppState.RunOnlyExeName = filePath
        Else
            filePath = Application.StartupPath & "\" & AppState.ExeCategoryName & "\" & AppState.RunOnlyExePath
            If File.Exists(filePath) Then
                AppState.RunOnlyExeName = filePath
            Else
                AppState.RunOnlyExeName = filePath
                AppState.ShowInfoMessage(categoryDir & vbCrLf & AppState.RunOnlyExePath & vbCrLf & "実行に必要なファイルがありません")
            End If
        End If

        filePath = Application.StartupPath & "\" & AppState.HibernateExePath
        If File.Exists(filePath) Then
            AppState.HibernateExeName = filePath
        Else
            filePath = Application.StartupPath & "\" & AppState.ExeCategoryName & "\" & AppState.HibernateExePath
            If File.Exists(filePath) Then
                AppState.HibernateExeName = filePath
            Else
                AppState.HibernateExeName = filePath
                AppState.ShowInfoMessage(categoryDir & vbCrLf & AppState.HibernateExePath & vbCrLf & "実行に必要なファイルがありません")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Re-checks six tools and ends the program if any is missing, then registers the menu entries
    ''' under the _isLoading flag. It reads names set by ResolveAppPaths, such as FileInfoExeName
    ''' and GridPaperExeName, which this method does not set. The viewer, timer and shortcut command
    ''' lines and the semi-transparent viewer name must be non-empty, or the program also ends.
    ''' </summary>
    Private Sub ValidateRequiredFiles()
        Dim fileInfoPath As String
        Dim filePath As String
        Dim i As Integer

        ' Cleared at the start so that only a newly weighted viewer entry in this call can trigger
        ' RefreshEntries at the end.
        _listUpdated = False
        ' Each of the next six blocks finds the tool in the startup folder or the subfolder. On a
        ' miss, the message shows the name already stored, which is the path ResolveAppPaths last
        ' tried, and End then stops the process at once without the usual form-closing events.
        filePath = Application.StartupPath & "\" & AppState.SimpleTimerExePath
        If File.Exists(filePath) Then
            AppState.SimpleTimerExeName = filePath
        Else
            filePath = Application.StartupPath & "\" & AppState.ExeCategoryName & "\" & AppState.SimpleTimerExePath
            If File.Exists(filePath) Then
                AppState.SimpleTimerExeName = filePath
            Else
                AppState.ShowInfoMessage(AppState.SimpleTimerExeName & vbCrLf & "実行に必要なファイルがありません")
                End
            End If
        End If

        filePath = Application.StartupPath & "\" & AppState.TracingPaperExePath
        If File.Exists(filePath) Then
            AppState.TracingPaperExeName = filePath
        Else
            filePath = Application.StartupPath & "\" & AppState.ExeCategoryName & "\" & AppState.TracingPaperExePath
            If File.Exists(filePath) Then
                AppState.TracingPaperExeName = filePath
            Else
                AppState.ShowInfoMessage(AppState.TracingPaperExeName & vbCrLf & "実行に必要なファイルがありません")
                End
            End If
        End If

        filePath = Application.StartupPath & "\" & AppState.ShortMusicExePath
        If File.Exists(filePath) Then
            AppState.ShortMusicExeName = filePath
        Else
            filePath = Application.StartupPath & "\" & AppState.ExeCategoryName & "\" & AppState.ShortMusicExePath
            If File.Exists(filePath) Then
                AppState.ShortMusicExeName = filePath
            Else
                AppState.ShowInfoMessage(AppState.ShortMusicExeName & vbCrLf & "実行に必要なファイルがありません")
                End
            End If
        End If

        filePath = Application.StartupPath & "\" & AppState.ShortVideoExePath
        If File.Exists(filePath) Then
            AppState.ShortVideoExeName = filePath
        Else
            filePath = Application.StartupPath & "\" & AppState.ExeCategoryName & "\" & AppState.ShortVideoExePath
            If File.Exists(filePath) Then
                AppState.ShortVideoExeName = filePath
            Else
                AppState.ShowInfoMessage(AppState.ShortVideoExeName & vbCrLf & "実行に必要なファイルがありません")
                End
            End If
        End If

        filePath = Application.StartupPath & "\" & AppState.ShortTimerExePath
        If File.Exists(filePath) Then
            AppState.ShortTimerExeName = filePath
        Else
            filePath = Application.StartupPath & "\" & AppState.ExeCategoryName & "\" & AppState.ShortTimerExePath
            If File.Exists(filePath) Then
                AppState.ShortTimerExeName = filePath
            Else
                AppState.ShowInfoMessage(AppState.ShortTimerExeName & vbCrLf & "実行に必要なファイルがありません")
                End
            End If
        End If

        filePath = Application.StartupPath & "\" & AppState.HibernateExePath
        If File.Exists(filePath) Then
            AppState.HibernateExeName = filePath
        Else
            filePath = Application.StartupPath & "\" & AppState.ExeCategoryName & "\" & AppState.HibernateExePath
            If File.Exists(filePath) Then
                AppState.HibernateExeName = filePath
            Else
                AppState.ShowInfoMessage(AppState.HibernateExeName & vbCrLf & "実行に必要なファイルがありません")
                End
            End If
        End If

        ' The FileInfo path is read before any registration starts and is registered later only
        ' when the condition below holds.
        fileInfoPath = AppState.FileInfoExeName
        ' A one-element list is replaced by a fresh single element with empty text, disabled,
        ' unselected and with a 3 by 3 placeholder bitmap; ReDim without Preserve drops the old
        ' contents.
        If AppState.MenuItems.Length = 1 Then
            ReDim AppState.MenuItems(0)
            For i = 0 To 0
                AppState.MenuItems(i).IsSelected = False
                AppState.MenuItems(i).Path = ""
                AppState.MenuItems(i).Title = ""
                AppState.MenuItems(i).IsEnabled = False
                AppState.MenuItems(i).Caption = ""
                AppState.MenuItems(i).NormalBitmap = New Bitmap(3, 3)
            Next
        End If

        ' _isLoading stays True for every RegisterExecutable call below and is cleared before any
        ' refresh.
        _isLoading = True
        If AppState.ViewerCommandLine <> "" Then
            RegisterExecutable(AppState.ViewerCommandLine)
        Else
            AppState.ShowInfoMessage("エクスプローラ取得に失敗しました")
            End
        End If
        If AppState.TimerCommandLine <> "" Then
            RegisterExecutable(AppState.TimerCommandLine)
        Else
            AppState.ShowInfoMessage("タスクマネージャ取得に失敗しました")
            End
        End If
        ' Code after each registration reads AppState.ClickCount as the index of the entry just
        ' added; the shortcut entry always gets weight 3.
        If AppState.ShortcutFileName <> "" Then
            RegisterExecutable(AppState.ShortcutFileName)
            AppState.MenuItems(AppState.ClickCount).Weight = 3
        Else
            AppState.ShowInfoMessage("メディアプレーヤー取得に失敗しました")
            End
        End If
        ' The help file and Edge entries are optional, so an empty name is skipped without a
        ' message.
        If AppState.HelpFileName <> "" Then
            RegisterExecutable(AppState.HelpFileName)
        End If
        If AppState.EdgeExeName <> "" Then
            RegisterExecutable(AppState.EdgeExeName)
        End If
        If AppState.SemiTransparentViewerExeName <> "" Then
            RegisterExecutable(AppState.SemiTransparentViewerExeName)
            ' Weight 4 is given only when the just-registered viewer entry still has weight 0, and
            ' that case alone marks the list for a refresh.
            If AppState.MenuItems(AppState.ClickCount).Weight = 0 Then
                _listUpdated = True
                AppState.MenuItems(AppState.ClickCount).Weight = 4
            End If
        Else
            AppState.ShowInfoMessage("半透明Viewer取得に失敗しました")
            End
        End If
        ' The eight tool entries are registered only when at least one of these five state flags
        ' is set; otherwise the list keeps just the command-line entries above.
        If _hasRecords Or _isFirstRun Or _hasPendingSave Or _hasChanges Or IsDataMissing Then
            RegisterExecutable(fileInfoPath)
            RegisterExecutable(AppState.SimpleTimerExeName)
            RegisterExecutable(AppState.TracingPaperExeName)
            RegisterExecutable(AppState.GridPaperExeName)
            RegisterExecutable(AppState.ShortMusicExeName)
            RegisterExecutable(AppState.ShortVideoExeName)
            RegisterExecutable(AppState.ShortTimerExeName)
            RegisterExecutable(AppState.HibernateExeName)
        End If
        _isLoading = False
        ' RefreshEntries runs only after _isLoading has been cleared, and only when the viewer
        ' entry received its weight in this call.
        If _listUpdated Then
            RefreshEntries()
        End If
    End Sub

    ''' <summary>
    ''' Centers Label2 and then rewrites stored entry titles whose file name matches a resolved tool
    ''' but whose full path differs. It compares lower-cased file names only, so an entry saved as
    ''' "D:\old\Tool.EXE" matches a tool now at "C:\App\sub\tool.exe" and takes the new path.
    ''' </summary>
    Private Sub CenterAndMatchEntries()
        ' Centering uses the whole form size, not the client area: a form 800 wide and a label 200
        ' wide give a left of 300.
        Dim labelLeft As Integer = CInt((Me.Width - Label2.Width) / 2)
        Dim labelTop As Integer = CInt((Me.Height - Label2.Height) / 2)
        Label2.Left = labelLeft
        Label2.Top = labelTop
        Dim helpChanged As Boolean
        ' The help file is matched against AlternateMenuItems, not MenuItems, and a change there
        ' calls ResetEntryStates rather than RefreshEntries.
        Dim helpName As String = Path.GetFileName(AppState.StartTimeHelpFileName).ToLower()
        Dim helpCount As Integer = 0
        Dim helpIndex As Integer = -1
        Dim title As String, name As String

        ' Empty titles are skipped. The index keeps the last match, but it is used only when
        ' exactly one entry matched.
        For i As Integer = 0 To AppState.AlternateMenuItems.Length - 1
            title = AppState.AlternateMenuItems(i).Title
            If title <> "" Then
                name = Path.GetFileName(title).ToLower()
                If name = helpName Then
                    helpIndex = i
                    helpCount += 1
                End If
            End If
        Next
        helpChanged = False
        ' When zero or several entries share the help file name, none is touched, since it is
        ' unclear which one to re-point.
        If helpCount = 1 Then
            title = AppState.AlternateMenuItems(helpIndex).Title
            If title <> AppState.StartTimeHelpFileName Then
                AppState.AlternateMenuItems(helpIndex).Title = AppState.StartTimeHelpFileName
                helpChanged = True
            End If
        End If
        If helpChanged Then
            ResetEntryStates()
        End If

        ' Lower-cased file names of the nine resolved tools, compared against each entry title
        ' below; tools whose search failed still contribute the name of the fallback path.
        Dim simpleTimerName As String = Path.GetFileName(AppState.SimpleTimerExeName).ToLower()
        Dim viewerName As String = Path.GetFileName(AppState.SemiTransparentViewerExeName).ToLower()
        Dim fileInfoName As String = Path.GetFileName(AppState.FileInfoExeName).ToLower()
        Dim tracingName As String = Path.GetFileName(AppState.TracingPaperExeName).ToLower()
        Dim gridName As String = Path.GetFileName(AppState.GridPaperExeName).ToLower()
        Dim musicName As String = Path.GetFileName(AppState.ShortMusicExeName).ToLower()
        Dim videoName As String = Path.GetFileName(AppState.ShortVideoExeName).ToLower()
        Dim shortTimerName As String = Path.GetFileName(AppState.ShortTimerExeName).ToLower()
        Dim hibernateName As String = Path.GetFileName(AppState.HibernateExeName).ToLower()

        ' Every tool has a match count starting at 0 and a last-match index starting at -1; an
        ' index is read only after its count reaches exactly 1.
        Dim simpleTimerCount, viewerCount, simpleTimerIndex, viewerIndex As Integer
        Dim fileInfoCount, tracingCount, fileInfoIndex, tracingIndex As Integer
        Dim gridCount, gridIndex, musicCount, musicIndex As Integer
        Dim videoCount, videoIndex, shortTimerCount, shortTimerIndex As Integer
        Dim hibernateCount, hibernateIndex As Integer
        simpleTimerCount = 0
        viewerCount = 0
        simpleTimerIndex = -1
        viewerIndex = -1
        fileInfoCount = 0
        tracingCount = 0
        fileInfoIndex = -1
        tracingIndex = -1
        gridCount = 0
        gridIndex = -1
        musicCount = 0
        musicIndex = -1
        videoCount = 0
        videoIndex = -1
        shortTimerCount = 0
        shortTimerIndex = -1
        hibernateCount = 0
        hibernateIndex = -1

        ' Each entry is tested against all nine names independently, so if two tools resolve to
        ' the same file name, one entry counts toward both.
        For j As Integer = 0 To AppState.MenuItems.Length - 1
            title = AppState.MenuItems(j).Title
            If title <> "" Then
                name = Path.GetFileName(title).ToLower()
                If name = simpleTimerName Then
                    simpleTimerIndex = j
                    simpleTimerCount += 1
                End If
                If name = viewerName Then
                    viewerIndex = j
                    viewerCount += 1
                End If
                If name = fileInfoName Then
                    fileInfoIndex = j
                    fileInfoCount += 1
                End If
                If name = tracingName Then
                    tracingIndex = j
                    tracingCount += 1
                End If
                If name = gridName Then
                    gridIndex = j
                    gridCount += 1
                End If
                If name = musicName Then
                    musicIndex = j
                    musicCount += 1
                End If
                If name = videoName Then
                    videoIndex = j
                    videoCount += 1
                End If
                If name = shortTimerName Then
                    shortTimerIndex = j
                    shortTimerCount += 1
                End If
                If name = hibernateName Then
                    hibernateIndex = j
                    hibernateCount += 1
                End If
            End If
        Next

        ' As with the help file, a title is rewritten only for a unique match whose stored path
        ' differs from the resolved one, and any change sets this flag.
        Dim entriesChanged As Boolean = False
        If simpleTimerCount = 1 Then
            title = AppState.MenuItems(simpleTimerIndex).Title
            If title <> AppState.SimpleTimerExeName Then
                AppState.MenuItems(simpleTimerIndex).Title = AppState.SimpleTimerExeName
                entriesChanged = True
            End If
        End If
        If viewerCount = 1 Then
            title = AppState.MenuItems(viewerIndex).Title
            If title <> AppState.SemiTransparentViewerExeName Then
                AppState.MenuItems(viewerIndex).Title = AppState.SemiTransparentViewerExeName
                entriesChanged = True
            End If
        End If
        If fileInfoCount = 1 Then
            title = AppState.MenuItems(fileInfoIndex).Title
            If title <> AppState.FileInfoExeName Then
                AppState.MenuItems(fileInfoIndex).Title = AppState.FileInfoExeName
                entriesChanged = True
            End If
        End If
        If tracingCount = 1 Then
            title = AppState.MenuItems(tracingIndex).Title
            If title <> AppState.TracingPaperExeName Then
                AppState.MenuItems(tracingIndex).Title = AppState.TracingPaperExeName
                entriesChanged = True
            End If
        End If
        If gridCount = 1 Then
            title = AppState.MenuItems(gridIndex).Title
            If title <> AppState.GridPaperExeName Then
                AppState.MenuItems(gridIndex).Title = AppState.GridPaperExeName
                entriesChanged = True
            End If
        End If
        If musicCount = 1 Then
            title = AppState.MenuItems(musicIndex).Title
            If title <> AppState.ShortMusicExeName Then
                AppState.MenuItems(musicIndex).Title = AppState.ShortMusicExeName
                entriesChanged = True
            End If
        End If
        If videoCount = 1 Then
            title = AppState.MenuItems(videoIndex).Title
            If title <> AppState.ShortVideoExeName Then
                AppState.MenuItems(videoIndex).Title = AppState.ShortVideoExeName
                entriesChanged = True
            End If
        End If
        If shortTimerCount = 1 Then
            title = AppState.MenuItems(shortTimerIndex).Title
            If title <> AppState.ShortTimerExeName Then
                AppState.MenuItems(shortTimerIndex).Title = AppState.ShortTimerExeName
                entriesChanged = True
            End If
        End If
        If hibernateCount = 1 Then
            title = AppState.MenuItems(hibernateIndex).Title
            If title <> AppState.HibernateExeName Then
                AppState.MenuItems(hibernateIndex).Title = AppState.HibernateExeName
                entriesChanged = True
            End If
        End If
        ' The list is refreshed once, after all nine titles are checked, and only when at least
        ' one of them was rewritten.
        If entriesChanged Then
            RefreshEntries()
        End If
    End Sub

End Class

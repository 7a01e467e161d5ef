' Keeps the stored paths of the two menu lists pointing at files under the application's startup
' folder. OrganizeNormalFiles works through AlternateMenuItems and OrganizeExeFiles works through
' MenuItems. For each entry, they read its folder names, copy its source into the matching startup
' subfolder or re-point a missing entry to a same-named file already there, and clear dvs on stale
' same-named entries. Both block nested calls with a Static flag, and only on their first call run
' DetectMainFolder, ResolveMovedPaths and, at the end, UpdatePaths. ResolveMissingPaths and
' UpdateManualLink re-point missing alternate entries to same-named files in a startup subfolder
' or in the help folder. GetBaseExeName reduces an .exe name to a base without trailing digits.
Imports System.IO

Partial Public Class MainForm2
    Inherits Form

    '        =====================================
    '                   《データ管理》
    '        =====================================
    Public Sub OrganizeNormalFiles()
        Dim main_dir As String = ""
        ' Static, so it keeps its value between calls on this form; a nested call made while the
        ' loop below is still running returns at once and does nothing.
        Static _isOrganizing As Boolean = False

        If _isOrganizing Then
            Exit Sub
        End If
        _isOrganizing = True

        ' Static and cleared on the first call, so DetectMainFolder and ResolveMovedPaths run once
        ' only; later calls keep main_dir empty and therefore skip UpdatePaths at the end.
        Static _normalFilesPending As Boolean = True
        If _normalFilesPending Then
            main_dir = DetectMainFolder()
            _normalFilesPending = False
            If main_dir <> "" Then
                AppState.TimerInstance.ResolveMovedPaths()
            End If
        End If

        Dim change_flag As Boolean = False

        ' Index 0 is never visited; an entry re-pointed in one iteration already counts in the
        ' duplicate and registered checks of later iterations.
        For i As Integer = 1 To AppState.AlternateMenuItems.Length - 1
            Dim dst_dir As String = Application.StartupPath & "\使用Files"
            Dim src_path As String = AppState.AlternateMenuItems(i).Title
            Dim file_name As String = Path.GetFileName(src_path)
            Dim src_dir As String = Path.GetDirectoryName(src_path)
            Dim parent_name As String = Path.GetFileName(src_dir)
            Dim upper_dir As String = Path.GetDirectoryName(src_dir)
            Dim upper_name As String = Path.GetFileName(upper_dir)
            parent_name = Path.GetFileName(parent_name)

            Dim ext As String = ""
            ' A path that GetExtension rejects is handled like a path with no extension.
            Try
                ext = Path.GetExtension(src_path)
            Catch ex As Exception
                ext = ""
            End Try
            ' Entries without an extension belong directly in the startup folder rather than in
            ' 使用Files.
            If ext = "" Then
                dst_dir = Application.StartupPath
            End If
            ' Exact, case-sensitive comparison: an entry already sitting in its default target
            ' folder is left alone.
            If dst_dir = src_dir Then
                Continue For
            End If

            '　《保存先フォルダの判定》　－－－－―
            Dim root_name As String = AppState.TimerInstance.ClassifyPath(src_path)
            Dim dir_match As Boolean = False
            ' check_folder means the target is chosen from the parent folder's name alone;
            ' dir_match means a target folder has been settled for this entry.
            Dim check_folder As Boolean = (root_name = "起動時刻管理")

            If Not check_folder Then
                ' Paths classified under the App root go to the folder one level above the startup
                ' folder.
                If root_name = "起動時刻管理App" Then
                    dst_dir = Path.GetDirectoryName(Application.StartupPath)
                    dir_match = True
                ElseIf parent_name.ToLower() = "debug" Or Mid(parent_name & "####", 1, 4) = "起動時刻" Then
                    dst_dir = Application.StartupPath
                    dir_match = True
                ElseIf LCase(upper_name) = "debug" Or Mid(upper_name & "####", 1, 4) = "起動時刻" Then
                    check_folder = True
                ElseIf file_name.ToLower() = "debug" Or Mid(file_name & "####", 1, 4) = "起動時刻" Then
                    Dim app_dir As String = Application.StartupPath
                    Dim exe_dir As String = app_dir & "\EXE色々"
                    Dim use_dir As String = app_dir & "\使用Files"
                    If Directory.Exists(dst_dir) AndAlso Directory.Exists(exe_dir) AndAlso Directory.Exists(use_dir) Then
                        dst_dir = Application.StartupPath
                        ' Clearing file_name makes new_path the startup folder itself instead of a
                        ' child of it.
                        file_name = ""
                        dir_match = True
                    End If
                End If
            End If

            If check_folder Then
                ' Maps a known parent folder name, mostly compared case-insensitively, to the
                ' same-named startup subfolder; 使用Files keeps the default dst_dir, while an empty
                ' or unknown name leaves dir_match False.
                If parent_name = "" Then
                ElseIf parent_name.ToLower() = "使用files" Then
                    dir_match = True
                ElseIf parent_name = "説明書" Then
                    dst_dir = Application.StartupPath & "\説明書"
                    dir_match = True
                ElseIf parent_name.ToLower() = "なんでもfile保存フォルダ" Then
                    dst_dir = Application.StartupPath & "\なんでもFile保存フォルダ"
                    dir_match = True
                ElseIf parent_name.ToLower() = "copyfiles" Then
                    dst_dir = Application.StartupPath & "\CopyFiles"
                    dir_match = True
                ElseIf parent_name.ToLower() = "scriptfiles" Then
                    dst_dir = Application.StartupPath & "\ScriptFiles"
                    dir_match = True
                ElseIf parent_name.ToLower() = "data" Then
                    dst_dir = Application.StartupPath & "\Data"
                    dir_match = True
                ElseIf parent_name.ToLower() = "debug" Or Mid(parent_name & "####", 1, 4) = "起動時刻" Then
                    dst_dir = Application.StartupPath
                    dir_match = True
                End If
            End If

            ' With no target settled, an entry whose path still exists is kept as it is; only
            ' missing paths go on to be repaired.
            If Not dir_match Then
                If File.Exists(src_path) OrElse Directory.Exists(src_path) Then
                    Continue For
                End If
                If parent_name = "" Then
                    Continue For
                End If
                ' This test is case-sensitive, unlike the ones above; a missing entry under one of
                ' these exact folder names falls through to the copy step with the default
                ' dst_dir.
                If Not (parent_name = "使用Files" Or parent_name = "説明書" Or parent_name = "なんでもFile保存フォルダ" Or parent_name = "Data" Or parent_name = "CopyFiles" Or parent_name = "ScriptFiles") Then
                    '　《旧フォルダ名からの移動》　－－－－―
                    If Mid(parent_name, 1, 2) = "時間" Or Mid(parent_name, 1, 2) = "起動" Or parent_name = "Debug" Then
                        ' For legacy folder names (時間*, 起動*, Debug), the entry is re-pointed only
                        ' if no other entry has the same file name, compared case-insensitively.
                        ' E.g. a missing C:\old\起動X\a.txt with no other a.txt becomes
                        ' StartupPath\使用Files\a.txt if that path exists.
                        Dim dup_count As Integer = 0
                        For k As Integer = 1 To AppState.AlternateMenuItems.Length - 1
                            If i <> k Then
                                Dim other_path As String = AppState.AlternateMenuItems(k).Title
                                Dim other_name As String = Path.GetFileName(other_path)
                                If file_name.ToLower() = other_name.ToLower() Then
                                    dup_count += 1
                                End If
                            End If
                        Next
                        If dup_count = 0 Then
                            Dim cand_path As String = dst_dir & "\" & file_name
                            ' Re-points only to a file or folder that is already there; nothing is
                            ' copied for a missing source.
                            If File.Exists(cand_path) Or Directory.Exists(cand_path) Then
                                AppState.AlternateMenuItems(i).Title = cand_path
                                change_flag = True
                            End If
                        Else
                            ' With duplicates, this entry is not re-pointed; instead each other
                            ' same-named entry whose path is not an existing file gets dvs set
                            ' False.
                            For k As Integer = 1 To AppState.AlternateMenuItems.Length - 1
                                If i <> k Then
                                    Dim other_path As String = AppState.AlternateMenuItems(k).Title
                                    Dim other_name As String = Path.GetFileName(other_path)
                                    If file_name.ToLower() = other_name.ToLower() AndAlso Not File.Exists(other_path) Then
                                        AppState.AlternateMenuItems(k).dvs = False
                                    End If
                                End If
                            Next
                        End If
                    End If
                    ' Every missing entry outside the known folders stops here, whether or not it
                    ' was changed.
                    Continue For
                End If
            End If

            '　《移動先パス》　－－－－―
            Dim new_path As String = dst_dir & "\" & file_name
            ' file_name is empty only when the entry was itself a Debug or 起動時刻* folder, so the
            ' target is dst_dir itself.
            If file_name = "" Then
                new_path = dst_dir
            End If
            Dim registered As Boolean = False
            ' Case-insensitive, so an entry that differs from its target only in letter case is
            ' not touched.
            If new_path.ToLower() = src_path.ToLower() Then
                Continue For
            End If

            ' registered becomes True if any other entry already holds the source or the target
            ' path; that blocks the move, so one path is not listed twice.
            For j As Integer = 1 To AppState.AlternateMenuItems.Length - 1
                If i <> j Then
                    Dim other_path As String = AppState.AlternateMenuItems(j).Title
                    If src_path.ToLower() = other_path.ToLower() Then
                        registered = True
                    End If
                    If new_path.ToLower() = other_path.ToLower() Then
                        registered = True
                    End If
                End If
            Next

            ' change_flag is set before any copy is tried, so a failed copy still leads to
            ' ResetEntryStates and SaveSettings.
            If Not registered Then
                change_flag = True
                ' When the target is an existing folder, the entry is re-pointed if the source is
                ' a folder or has no extension, even if the source is gone; the checks below then
                ' keep that new Title.
                If Directory.Exists(new_path) Then
                    If Directory.Exists(src_path) Then
                        AppState.AlternateMenuItems(i).Title = new_path
                    Else
                        Dim new_ext As String = ""
                        Try
                            new_ext = Path.GetExtension(src_path)
                        Catch ex As Exception
                            new_ext = ""
                        End Try
                        If new_ext = "" Then
                            AppState.AlternateMenuItems(i).Title = new_path
                        End If
                    End If
                End If
                ' An existing target file is reused as it is; only when it is absent is the source
                ' copied, and a source that is not an existing file ends the iteration here.
                If Not File.Exists(new_path) Then
                    If Not File.Exists(src_path) Then
                        Continue For
                    End If
                    Dim new_dir As String = Path.GetDirectoryName(new_path)
                    Dim new_upper As String = Path.GetDirectoryName(new_dir)
                    Dim new_dir_name As String = Path.GetFileName(new_dir)
                    Dim new_upper_name As String = Path.GetFileName(new_upper)
                    ' Only なんでもFile保存フォルダ and CopyFiles are created on demand, and only when their
                    ' parent is named Debug or 起動時刻管理; other missing target folders make FileCopy
                    ' throw.
                    If (new_upper_name = "Debug" Or new_upper_name = "起動時刻管理") AndAlso Not Directory.Exists(new_dir) Then
                        If new_dir_name.ToLower() = "なんでもfile保存フォルダ" Then
                            Directory.CreateDirectory(new_dir)
                        ElseIf new_dir_name.ToLower() = "copyfiles" Then
                            Directory.CreateDirectory(new_dir)
                        End If
                    End If
                    ' This is a copy, not a move; the source file stays where it was. A copy that
                    ' fails (no such folder) leaves the entry at its old path.
                    Try
                        FileCopy(src_path, new_path)
                    Catch ex As Exception
                        Continue For
                    End Try
                End If
                ' Reached when the target file already existed or the copy succeeded.
                AppState.AlternateMenuItems(i).Title = new_path
                Continue For
            End If

            ' The move was blocked because the source or target is already listed, so other
            ' same-named entries whose paths are not existing files get dvs set False.
            For k As Integer = 1 To AppState.AlternateMenuItems.Length - 1
                If i <> k Then
                    Dim other_path As String = AppState.AlternateMenuItems(k).Title
                    Dim other_name As String = Path.GetFileName(other_path)
                    If file_name.ToLower() = other_name.ToLower() AndAlso Not File.Exists(other_path) Then
                        AppState.AlternateMenuItems(k).dvs = False
                    End If
                End If
            Next
        Next

        ' main_dir is non-empty only on the first call, and only when DetectMainFolder found a
        ' folder.
        If main_dir <> "" Then
            UpdatePaths("normalfile")
        End If
        ' ResetEntryStates runs before SaveSettings, and both run only when some entry changed or
        ' a copy was attempted.
        If change_flag Then
            ResetEntryStates()
            SaveSettings()
        End If
        _isOrganizing = False
    End Sub

    ''' <summary>
    ''' Follows the same steps as OrganizeNormalFiles over MenuItems, with EXE色々 as the only target
    ''' and no folder-name mapping or folder-entry cases; it ends with RefreshEntries and
    ''' ReloadEntries instead of saving.
    ''' </summary>
    Public Sub OrganizeExeFiles()
        Dim main_dir As String = ""
        ' Its own Static guard and first-call flag, separate from those of OrganizeNormalFiles.
        Static _isOrganizingExe As Boolean = False

        If _isOrganizingExe Then
            Exit Sub
        End If
        _isOrganizingExe = True

        Static _exeFilesPending As Boolean = True
        If _exeFilesPending Then
            main_dir = DetectMainFolder()
            _exeFilesPending = False
            If main_dir <> "" Then
                AppState.TimerInstance.ResolveMovedPaths()
            End If
        End If

        Dim change_flag As Boolean = False

        For i As Integer = 1 To AppState.MenuItems.Length - 1
            Dim dst_dir As String = Application.StartupPath & "\EXE色々"
            Dim src_path As String = AppState.MenuItems(i).Title
            Dim file_name As String = Path.GetFileName(src_path)
            Dim src_dir As String = Path.GetDirectoryName(src_path)
            Dim parent_name As String = Path.GetDirectoryName(src_path)
            parent_name = Path.GetFileName(parent_name)
            Dim ext As String = Path.GetExtension(src_path)

            ' Entries already in StartupPath\EXE色々, compared with exact case, are skipped.
            If dst_dir = src_dir Then
                Continue For
            End If

            Dim root_name As String = AppState.TimerInstance.ClassifyPath(src_path)
            ' Only entries classified under 起動時刻管理 whose parent is EXE色々 are moved even while they
            ' exist; any other entry whose path exists is left alone.
            If Not (root_name = "起動時刻管理" AndAlso parent_name = "EXE色々") Then
                If File.Exists(src_path) OrElse Directory.Exists(src_path) Then
                    Continue For
                End If
                ' A missing entry whose parent is EXE色々 but is classified differently falls
                ' through to the copy step; all others take the legacy-name repair below and stop.
                If parent_name <> "EXE色々" Then
                    '　《旧フォルダ名からの移動》　－－－－―
                    If Mid(parent_name, 1, 2) = "時間" Or Mid(parent_name, 1, 2) = "起動" Or parent_name = "Debug" Then
                        ' A unique file name (case-insensitive) is re-pointed to EXE色々\name if
                        ' that exists there; otherwise the other missing same-named entries get
                        ' dvs set False.
                        Dim dup_count As Integer = 0
                        For k As Integer = 1 To AppState.MenuItems.Length - 1
                            If i <> k Then
                                Dim other_path As String = AppState.MenuItems(k).Title
                                Dim other_name As String = Path.GetFileName(other_path)
                                If file_name.ToLower() = other_name.ToLower() Then
                                    dup_count += 1
                                End If
                            End If
                        Next
                        If dup_count = 0 Then
                            Dim cand_path As String = dst_dir & "\" & file_name
                            If File.Exists(cand_path) Or Directory.Exists(cand_path) Then
                                AppState.MenuItems(i).Title = cand_path
                                change_flag = True
                            End If
                        Else
                            For k As Integer = 1 To AppState.MenuItems.Length - 1
                                If i <> k Then
                                    Dim other_path As String = AppState.MenuItems(k).Title
                                    Dim other_name As String = Path.GetFileName(other_path)
                                    If file_name.ToLower() = other_name.ToLower() AndAlso Not File.Exists(other_path) Then
                                        AppState.MenuItems(k).dvs = False
                                    End If
                                End If
                            Next
                        End If
                    End If
                    Continue For
                End If
            End If

            '　《移動先パス》　－－－－―
            Dim new_path As String = dst_dir & "\" & file_name
            ' An entry whose source or target path is already held by another entry is not moved.
            Dim registered As Boolean = False
            For j As Integer = 1 To AppState.MenuItems.Length - 1
                If i <> j Then
                    Dim other_path As String = AppState.MenuItems(j).Title
                    If src_path.ToLower() = other_path.ToLower() Then
                        registered = True
                    End If
                    If new_path.ToLower() = other_path.ToLower() Then
                        registered = True
                    End If
                End If
            Next

            If Not registered Then
                change_flag = True
                ' Re-points here only when both the target and the source are folders.
                If Directory.Exists(new_path) AndAlso Directory.Exists(src_path) Then
                    AppState.MenuItems(i).Title = new_path
                End If
                ' Copies the source into EXE色々 unless a file of that name is already there; no
                ' folder is created here, so a missing EXE色々 makes FileCopy throw and the entry
                ' keeps its old path.
                If Not File.Exists(new_path) Then
                    If Not File.Exists(src_path) Then
                        Continue For
                    End If
                    Try
                        ' As in the normal-file pass, this is a copy and the source stays in
                        ' place.
                        FileCopy(src_path, new_path)
                    Catch ex As Exception
                        Continue For
                    End Try
                End If
                AppState.MenuItems(i).Title = new_path
                Continue For
            End If

            ' Same dvs marking of stale same-named entries as in the normal-file pass.
            For k As Integer = 1 To AppState.MenuItems.Length - 1
                If i <> k Then
                    Dim other_path As String = AppState.MenuItems(k).Title
                    Dim other_name As String = Path.GetFileName(other_path)
                    If file_name.ToLower() = other_name.ToLower() AndAlso Not File.Exists(other_path) Then
                        AppState.MenuItems(k).dvs = False
                    End If
                End If
            Next
        Next

        If main_dir <> "" Then
            UpdatePaths("exe")
        End If
        ' RefreshEntries then ReloadEntries, in that order, and only when something changed.
        If change_flag Then
            RefreshEntries()
            ReloadEntries()
        End If
        _isOrganizingExe = False
    End Sub

    ''' <summary>
    ''' Re-points alternate entries whose old location was a subfolder of a Debug or 起動時刻管理 folder
    ''' to the same-named subfolder of the startup folder. E.g. a missing X:\Debug\説明書\a.txt becomes
    ''' StartupPath\説明書\a.txt when that exists and no entry already holds it.
    ''' </summary>
    Private Sub ResolveMissingPaths()
        ' Starts at index 0, unlike the Organize methods.
        For i As Integer = 0 To AppState.AlternateMenuItems.Length - 1
            Dim old_path As String = AppState.AlternateMenuItems(i).Title
            ' Only File.Exists is tested, so an entry that is an existing folder is examined too.
            If File.Exists(old_path) Then
                Continue For
            End If
            Dim old_dir As String = Path.GetDirectoryName(old_path)
            Dim old_upper As String = Path.GetDirectoryName(old_dir)
            Dim dir_name As String = Path.GetFileName(old_dir)
            Dim upper_name As String = Path.GetFileName(old_upper)
            Dim file_name As String = Path.GetFileName(old_path)

            If upper_name.ToLower() = "debug" Or upper_name = "起動時刻管理" Then
                Dim new_dir As String = Application.StartupPath & "\" & dir_name
                If Directory.Exists(new_dir) Then
                    Dim new_path As String = new_dir & "\" & file_name
                    ' The target may be a file or a folder; if neither exists the entry is left as
                    ' it is.
                    If Not File.Exists(new_path) AndAlso Not Directory.Exists(new_path) Then
                        Continue For
                    End If
                    ' Case-insensitive search over all entries, this one included, so the move
                    ' never gives two entries the same path.
                    Dim found As Boolean = False
                    For j As Integer = 0 To AppState.AlternateMenuItems.Length - 1
                        Dim other_path As String = AppState.AlternateMenuItems(j).Title
                        If other_path.ToLower() = new_path.ToLower() Then
                            found = True
                        End If
                    Next
                    ' A re-pointed entry gets dvm set True.
                    If Not found Then
                        AppState.AlternateMenuItems(i).Title = new_path
                        AppState.AlternateMenuItems(i).dvm = True
                        ' Selected entries whose WorkingFolder equals the old path exactly
                        ' (case-sensitive) follow the move and get eae set True.
                        For k As Integer = 0 To AppState.SelectedEntries.Length - 1
                            Dim sel_path As String = AppState.SelectedEntries(k).WorkingFolder
                            If sel_path = old_path Then
                                AppState.SelectedEntries(k).WorkingFolder = new_path
                                AppState.SelectedEntries(k).eae = True
                            End If
                        Next
                    End If
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Re-points missing .chm or .txt alternate entries to the same-named file in the folder of
    ''' StartTimeHelpFileName. link_changed is only ever set True, never reset, so the caller must
    ''' pass it in as False to learn whether anything changed.
    ''' </summary>
    Private Sub UpdateManualLink(ByRef link_changed As Boolean)
        Dim help_dir As String

        ' Without the help file the button is disabled and its text cleared, and no entry is
        ' examined.
        If Not File.Exists(AppState.StartTimeHelpFileName) Then
            ThirdActionButton.Enabled = False
            ThirdActionButton.Text = ""
            Exit Sub
        End If
        help_dir = Path.GetDirectoryName(AppState.StartTimeHelpFileName)
        Dim help_files() As String = Directory.GetFiles(help_dir)

        For i As Integer = 0 To AppState.AlternateMenuItems.Length - 1
            Dim item_path As String = AppState.AlternateMenuItems(i).Title
            Dim item_name As String = Path.GetFileName(item_path)
            ' An entry named StartTimeChmPath is looked up under StartTimeHelpPath instead, while
            ' its extension is still taken from the original path.
            If item_name = AppState.StartTimeChmPath Then
                item_name = AppState.StartTimeHelpPath
            End If
            Dim ext As String = Path.GetExtension(item_path).ToLower()
            ' Only entries with a non-empty path that no longer exists as a file are repaired.
            If (ext = ".chm" Or ext = ".txt") AndAlso (Not item_path = "" And Not File.Exists(item_path)) Then
                For j As Integer = 0 To help_files.Length - 1
                    Dim found_name As String = Path.GetFileName(help_files(j))
                    ' The listing is matched case-insensitively, but new_path is built from
                    ' item_name's own spelling.
                    If found_name.ToLower() = item_name.ToLower() Then
                        Dim new_path As String = help_dir & "\" & item_name
                        Dim alt_path As String = new_path
                        ' For the swapped name, the chm name in the help folder is checked too, so
                        ' the entry stays put while either file is already listed.
                        If item_name = AppState.StartTimeHelpPath Then
                            alt_path = help_dir & "\" & AppState.StartTimeChmPath
                        End If
                        Dim registered As Boolean = False
                        For k As Integer = 0 To AppState.AlternateMenuItems.Length - 1
                            Dim other_path As String = AppState.AlternateMenuItems(k).Title
                            ' Only entries whose paths exist are compared, and the comparison is
                            ' case-sensitive.
                            If File.Exists(other_path) Or Directory.Exists(other_path) Then
                                If new_path = other_path Then
                                    registered = True
                                    ' Setting k past the upper bound ends the loop at the first
                                    ' match.
                                    k = 100000
                                End If
                                If alt_path = other_path Then
                                    registered = True
                                    k = 100000
                                End If
                            End If
                        Next
                        If Not registered AndAlso File.Exists(new_path) Then
                            AppState.AlternateMenuItems(i).Title = new_path
                            link_changed = True
                        End If
                    End If
                Next
            End If
        Next
    End Sub

    ''' <summary>
    ''' Returns the lowercase base name of an .exe with one trailing underscore and then all
    ''' trailing digits removed; any other extension gives an empty string. E.g. Tool12_.exe gives
    ''' tool12_, then tool12, then tool.
    ''' </summary>
    Private Function GetBaseExeName(ByVal file_path As String) As String
        Dim src_path As String = file_path
        Dim ext As String
        Dim base_name As String
        Dim name_only As String = Path.GetFileNameWithoutExtension(src_path).ToLower()

        ext = Path.GetExtension(src_path).ToLower()
        base_name = "PPP"
        If ext = ".exe" Then
            base_name = name_only
            ' Mid(s, Len(s), 1) is the last character.
            If Mid(base_name, Len(base_name), 1) = "_" Then
                base_name = Mid(base_name, 1, Len(base_name) - 1)
            End If
            Dim digit_pos As Integer = -1
            ' Walks backwards from the end: each digit moves digit_pos to just before it, and the
            ' first non-digit sets n to 1, which ends the loop. For tool12, n=6 and n=5 are
            ' digits, giving digit_pos 4.
            For n As Integer = Len(base_name) To 1 Step -1
                Dim ch As String = Mid(base_name, n, 1)
                If "0" <= ch And ch <= "9" Then
                    digit_pos = n - 1
                Else
                    n = 1
                End If
            Next
            ' A name made only of digits gives digit_pos 0 and so an empty result.
            If digit_pos <> -1 Then
                base_name = Mid(base_name, 1, digit_pos)
            End If
        Else
            base_name = ""
        End If
        Return base_name
    End Function

    ''' <summary>
    ''' Only forwards to LoadNormalFiles on the list file store; OrganizeNormalFiles calls it after
    ''' ResetEntryStates when entries changed.
    ''' </summary>
    Public Sub SaveSettings()
        AppState.ListFileStoreInstance.LoadNormalFiles()
    End Sub

End Class

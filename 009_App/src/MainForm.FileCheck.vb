' Moves files between a USB stick's record folder and this computer, and checks which recorded
' programs and files exist locally. CopyFilesFromUsb copies each file from the stick's Files
' folder into CopyFilesFolder under a free "(n)" name, skips identical copies, and points the
' matching BackupFileItems entry at the local copy. RefreshItemStatuses resolves every
' BackupProgramItems and BackupFileItems entry to a local path, marks it selected when a version,
' checksum or folder rule accepts it, and writes both reports. FindMatchingFile and
' StripCopySuffix let that check accept renamed copies, and IsKnownFile, fed by
' LoadKnownFileNames, keeps copies off the program's own file names. The drive combo box fixes
' AppState.DriveRecordFolder once, a timer reloads the drive list when the drive count changes
' unless _canRefresh is False during a copy, and four Paint handlers frame the current step's
' button or hatch a disabled page.
Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Copies the stick's ScriptFiles into a ScriptFiles folder beside the main program, one file
    ''' at a time, and leaves any file that already has a copy there untouched.
    ''' </summary>
    Private Sub CopyScriptFiles()
        Dim 使用Filesフォルダパス As String = AppState.DriveRecordFolder & "\ScriptFiles"
        Dim 自己起動時刻管理のバックアップフォルダパス = System.IO.Path.GetDirectoryName(AppState.MainProgramPath) & "\ScriptFiles"
        ' The backup folder is created first so that each FileCopy below has a target directory.
        If System.IO.Directory.Exists(自己起動時刻管理のバックアップフォルダパス) = False Then
            System.IO.Directory.CreateDirectory(自己起動時刻管理のバックアップフォルダパス)
        End If


        ' Directory.GetFiles throws when the stick's ScriptFiles folder is missing; that case is
        ' not caught here.
        Dim 使用Filesファイルパス() As String = System.IO.Directory.GetFiles(使用Filesフォルダパス)
        ' Reading element 0 of an empty array throws, so an empty source folder ends the method
        ' here before the loop.
        Try
            Dim 一つめ As String = 使用Filesファイルパス(0)
        Catch e As Exception
            Exit Sub
        End Try
        For i1 = 0 To 使用Filesファイルパス.Length - 1
            Dim 使用Filesファイルパス1 As String = 使用Filesファイルパス(i1)
            Dim 使用Filesファイル名1 = System.IO.Path.GetFileName(使用Filesファイルパス1)
            Dim 自己起動時刻管理のバックアップファイルパス = 自己起動時刻管理のバックアップフォルダパス & "\" & 使用Filesファイル名1
            ' An existing backup is never overwritten, even when its content differs from the
            ' stick's file.
            If System.IO.File.Exists(自己起動時刻管理のバックアップファイルパス) = False Then
                ' The first attempt runs with the count at 0. Each failure waits 500 ms and adds
                ' one, and the loop gives up once the count reaches 6, so there are at most 6
                ' attempts and about 3 seconds of waiting. A file that still fails is skipped
                ' without a message.
                Dim コピー試行回数 As Integer = 0
                Do
                    Try
                        FileCopy(使用Filesファイルパス1, 自己起動時刻管理のバックアップファイルパス)
                        Exit Do
                    Catch ex As Exception
                        System.Threading.Thread.Sleep(500)
                        コピー試行回数 += 1
                        If コピー試行回数 > 5 Then Exit Do
                    End Try
                Loop
            End If
        Next

    End Sub

    ''' <summary>
    ''' Copies every file from the stick's Files folder into CopyFilesFolder, then points the
    ''' BackupFileItems entries for those files at the local copies.
    ''' </summary>
    Private Sub CopyFilesFromUsb(ByVal 送り手 As Object, ByVal その他のイベント情報 As System.EventArgs) Handles UsbCopyLoadButton.Click
        ' The Static flag keeps its value across clicks for the form's lifetime, so only the first
        ' click runs ConfirmCopyRun and a full RefreshItemStatuses.
        Static 初めの一度 As Boolean = True
        If 初めの一度 Then
            初めの一度 = False
            ConfirmCopyRun()
            RefreshItemStatuses()
        End If

        _canRefresh = False
        Dim 使用Filesファイルパス() As String = System.IO.Directory.GetFiles(AppState.DriveRecordFolder & "\Files")
        ' With no files the message is shown, but the refresh calls after the If still run.
        If 使用Filesファイルパス.Length = 0 Then
            MsgBox("別のコンピュータから読み込んだファイルがありません")
        Else
            '---------　使用Filesフォルダが存在しなかったら　----------
            If System.IO.Directory.Exists(AppState.CopyFilesFolder) = False Then
                System.IO.Directory.CreateDirectory(AppState.CopyFilesFolder)
            End If
            LoadFileEntries()
            LoadLinkStatus()

            Dim コピーしたファイル数 As Integer = 0
            For i1 As Integer = 0 To 使用Filesファイルパス.Length - 1
                Dim 使用Filesファイルパス1 As String = 使用Filesファイルパス(i1)
                ' DecodePath turns the stored file's name back into the path the file had on the
                ' other computer. That path is used both to build the local name and to find the
                ' BackupFileItems entry.
                Dim 元ファイルパス As String = DecodePath(使用Filesファイルパス1)
                Dim 元ファイル名 = System.IO.Path.GetFileNameWithoutExtension(元ファイルパス)
                Dim 元ファイルの拡張子 = System.IO.Path.GetExtension(元ファイルパス)
                ' The counter starts at 1 but the first suffix is "(2)". For example, report.txt
                ' is tried as report.txt, then report(2).txt, then report(3).txt, until a name is
                ' free.
                Dim ファイル名後ろに追加 = ""
                Dim カウンター1 = 1
                Dim コピー先ファイルパス As String
                ' Each pass ends one of three ways: a free, unknown name exits and the file is
                ' copied; an identical existing file jumps past the copy; anything else moves on
                ' to the next suffix. Names found by IsKnownFile are always skipped, even when no
                ' such file exists in CopyFilesFolder.
                Do
                    コピー先ファイルパス = AppState.CopyFilesFolder & "\" & 元ファイル名 & ファイル名後ろに追加 & 元ファイルの拡張子
                    ' IsKnownFile reads _knownFileNames, so LoadKnownFileNames must have filled it
                    ' before this click, or the call fails on Nothing.
                    If IsKnownFile(コピー先ファイルパス) Then

                    Else
                        If System.IO.File.Exists(コピー先ファイルパス) = False Then
                            Exit Do
                        Else
                            ' The file length is compared first, so both files are hashed only
                            ' when their sizes match.
                            If FileLen(使用Filesファイルパス1) <> FileLen(コピー先ファイルパス) Then

                            Else
                                Dim うんこ2 As String = ""
                                Dim うんこ3 As String = ""
                                Dim コピー元ファイルのＣＲＣ As String = ComputeFileHash(使用Filesファイルパス1, うんこ2, うんこ3)
                                Dim うんこ4 As String = ""
                                Dim うんこ5 As String = ""
                                Dim コピー先ファイルのＣＲＣ As String = ComputeFileHash(コピー先ファイルパス, うんこ4, うんこ5)
                                ' An identical file already in place counts as done. The GoTo
                                ' skips the copy and the counter but still updates the entries
                                ' below with that existing path.
                                If コピー元ファイルのＣＲＣ = コピー先ファイルのＣＲＣ Then
                                    '同じファイルがあると判断したら
                                    GoTo こちらの空ブロックを探す
                                End If
                            End If
                        End If
                    End If
                    カウンター1 = カウンター1 + 1
                    ファイル名後ろに追加 = "(" & カウンター1 & ")"

                Loop
                ' File.Copy does not overwrite. The loop exits only for a destination path that
                ' did not exist when it was checked.
                System.IO.File.Copy(使用Filesファイルパス1, コピー先ファイルパス)
                コピーしたファイル数 += 1
こちらの空ブロックを探す:
                ' Every entry whose FileName equals the decoded original path, ignoring case, is
                ' selected and gets the local path as Description. Entries with an empty FileName
                ' are skipped, and several entries can match one file.
                For i4 As Integer = 0 To AppState.BackupFileItems.Length - 1
                    Dim 比較するブロックのテスト名 As String = AppState.BackupFileItems(i4).FileName
                    If 比較するブロックのテスト名 <> "" Then
                        If (比較するブロックのテスト名.ToLower) = (元ファイルパス.ToLower) Then
                            AppState.BackupFileItems(i4).IsSelected = True
                            AppState.BackupFileItems(i4).Description = コピー先ファイルパス
                        End If
                    End If
                Next
            Next
            ' SaveFileReport runs after all files, so the report holds every Description set in
            ' the loop above.
            SaveFileReport()

            ' A zero count means every file was already present as an identical copy.
            If コピーしたファイル数 = 0 Then
                MsgBox("コピーするべきファイルがすでにコピー済みでした")
                SetStepMessage(12)
            Else
                MsgBox(コピーしたファイル数 & "個のファイルをUSBメモリからこのコンピュータにコピーしました")
                SetStepMessage(12)
            End If
        End If
        ' This refresh also runs when the stick's Files folder was empty.
        ResolveExeList()
        LoadLinkStatus()
        PlayStepSound(0)
        _canRefresh = True
    End Sub
    ''' <summary>
    ''' Fills _knownFileNames with the bare file names from three subfolders of the startup folder,
    ''' then from the startup folder itself. Each GetFiles call throws if its folder is missing.
    ''' </summary>
    Private Sub LoadKnownFileNames()
        ' 項目数 is the running count, used as the offset of the next block. For example, 3 files in
        ' 使用Files and 2 in data fill indices 0-2 and then 3-4.
        Dim 項目数 As Integer = 0
        Dim 基準フォルダ As String

        基準フォルダ = System.Windows.Forms.Application.StartupPath & "\使用Files"
        Dim 使用Filesファイル() As String = System.IO.Directory.GetFiles(基準フォルダ)
        ' Subfolders are not searched; GetFiles returns only files that lie directly in each
        ' folder.
        ReDim _knownFileNames(項目数 + 使用Filesファイル.Length - 1)
        For i1 As Integer = 0 To 使用Filesファイル.Length - 1
            _knownFileNames(i1) = System.IO.Path.GetFileName(使用Filesファイル(i1))
        Next
        項目数 += 使用Filesファイル.Length - 1 + 1
        '----------　dataファイル　----------
        基準フォルダ = System.Windows.Forms.Application.StartupPath & "\data"
        Dim dataファイル() As String = System.IO.Directory.GetFiles(基準フォルダ)
        ' ReDim Preserve grows the array and keeps the names already stored.
        ReDim Preserve _knownFileNames(項目数 + dataファイル.Length - 1)
        For i1 As Integer = 0 To dataファイル.Length - 1
            _knownFileNames(i1 + 項目数) = System.IO.Path.GetFileName(dataファイル(i1))
        Next
        項目数 += dataファイル.Length - 1 + 1
        '----------　説明書フォルダ　----------
        基準フォルダ = System.Windows.Forms.Application.StartupPath & "\説明書"
        Dim 説明書ファイル() As String = System.IO.Directory.GetFiles(基準フォルダ)
        ReDim Preserve _knownFileNames(項目数 + 説明書ファイル.Length - 1)
        For i1 As Integer = 0 To 説明書ファイル.Length - 1
            _knownFileNames(i1 + 項目数) = System.IO.Path.GetFileName(説明書ファイル(i1))
        Next
        項目数 += 説明書ファイル.Length - 1 + 1
        '----------　「起動時刻管理」フォルダ直下　----------
        基準フォルダ = System.Windows.Forms.Application.StartupPath
        Dim 起動時刻管理フォルダ直下のファイル() As String = System.IO.Directory.GetFiles(基準フォルダ)
        ReDim Preserve _knownFileNames(項目数 + 起動時刻管理フォルダ直下のファイル.Length - 1)
        For i1 As Integer = 0 To 起動時刻管理フォルダ直下のファイル.Length - 1
            _knownFileNames(i1 + 項目数) = System.IO.Path.GetFileName(起動時刻管理フォルダ直下のファイル(i1))
        Next
        項目数 += 起動時刻管理フォルダ直下のファイル.Length - 1 + 1
    End Sub

    ''' <summary>
    ''' Matches on the file name only, ignoring folder and case, so any path whose name appears in
    ''' _knownFileNames counts as known.
    ''' </summary>
    Private Function IsKnownFile(ByVal cv_パス As Object) As Boolean

        ' An empty path counts as known and returns True.
        If cv_パス = "" Then Return True
        Dim cv_ファイル名 As String = System.IO.Path.GetFileName(cv_パス).ToLower
        For i1 As Integer = 0 To _knownFileNames.Length - 1
            If _knownFileNames(i1).ToLower = cv_ファイル名 Then
                Return True
            End If
        Next

        Return False
    End Function

    ''' <summary>
    ''' Timer handler. While _canRefresh is False it does nothing.
    ''' </summary>
    Private Sub CheckDrivesChanged(ByVal 送り手 As Object, ByVal その他のイベント情報 As System.EventArgs) Handles RefreshTimer.Tick
        If _canRefresh = False Then Exit Sub
        Dim 作動中のドライブ情報() As Object = HostBridge.GetDrives
        Dim 作動中のドライブ数 As Integer = 作動中のドライブ情報.Length
        ' AppState.DriveCount is compared with the current number of drives. The list is
        ' reloaded only when the two differ, such as after a USB stick is plugged in or pulled
        ' out.
        If AppState.DriveCount = 作動中のドライブ数 Then
            Exit Sub
        End If
        LoadDriveList()
    End Sub

    ''' <summary>
    ''' Same check that the first CopyFilesFromUsb click runs.
    ''' </summary>
    Private Sub FileCheckButton_Click(ByVal 送り手 As Object, ByVal その他のイベント情報 As System.EventArgs) Handles FileCheckButton.Click
        ' FileCheckButton reruns the full status check.
        RefreshItemStatuses()

    End Sub

    ''' <summary>
    ''' Decides for each recorded program and file whether a usable local copy exists. It sets
    ''' IsSelected, Description and the display fields, then saves and reloads both reports.
    ''' </summary>
    Private Sub RefreshItemStatuses()
        ' The reports hold the resolutions made so far (by hand too), which a row that this check does not find keeps.
        ResolveExeList()
        LoadLinkStatus()
        Dim デスクトップフォルダパス1 As String = System.Environment.GetFolderPath(Environment.SpecialFolder.Desktop)
        Dim デスクトップフォルダ名 As String = System.IO.Path.GetDirectoryName(デスクトップフォルダパス1)
        For i1 As Integer = 0 To AppState.BackupProgramItems.Length - 1
            ' _isDriveChecked is reset before each item's ResolvePath call.
            _isDriveChecked = False
            With AppState.BackupProgramItems(i1)
                Dim 全ブロックグループ1標準元パス As String = .FileName
                Dim 全ブロックグループ1標準元ブロック名 As String = .FolderType
                Dim 全ブロックグループ1標準元フォルダ名 As String = .Name
                ' PreferProgramFiles is set from the item's IsPinned only around this one
                ' ResolvePath call and is cleared right after, so it cannot leak into later calls.
                PreferProgramFiles = .IsPinned
                Dim bh1_TitleOfFilesOrDirectoryActuallyExistingDest As String = ResolvePath(全ブロックグループ1標準元ブロック名, 全ブロックグループ1標準元フォルダ名)
                PreferProgramFiles = False

                Dim デスクトップにあるファイルかどうか判断する As Boolean = False
                ' Programs whose recorded parent folder is EXE色々 or 起動時刻管理 are accepted without a
                ' version match.
                If 全ブロックグループ1標準元ブロック名 = "起動時刻管理のフォルダ内" Then
                    Dim 直前の元フォルダパス As String = System.IO.Path.GetDirectoryName(全ブロックグループ1標準元パス)
                    Dim 直前の元フォルダ名 As String = System.IO.Path.GetFileName(直前の元フォルダパス)
                    If 直前の元フォルダ名 = "EXE色々" Or 直前の元フォルダ名 = "起動時刻管理" Then
                        デスクトップにあるファイルかどうか判断する = True
                    End If
                End If

                ' An item with no resolved path is left exactly as the report had it.
                If bh1_TitleOfFilesOrDirectoryActuallyExistingDest = "" Then Continue For
                If System.IO.File.Exists(bh1_TitleOfFilesOrDirectoryActuallyExistingDest) Then
                    AppState.BackupProgramItems(i1).Extra = GetFileVersion(bh1_TitleOfFilesOrDirectoryActuallyExistingDest)
                    AppState.BackupProgramItems(i1).Modified = System.IO.File.GetLastWriteTime(bh1_TitleOfFilesOrDirectoryActuallyExistingDest)
                    AppState.BackupProgramItems(i1).Note = 全ブロックグループ1標準元ブロック名
                    Dim 記録済みの値 As String = AppState.BackupProgramItems(i1).FileVersion
                    Dim 現在の値 As String = AppState.BackupProgramItems(i1).Extra
                    ' A matching version is accepted. Both values come from GetFileVersion's
                    ' format, so a non-EXE gives "- - - -" on both sides and matches whenever the
                    ' recorded value is also "- - - -".
                    If 記録済みの値 = 現在の値 OrElse デスクトップにあるファイルかどうか判断する = True Then
                        .Description = bh1_TitleOfFilesOrDirectoryActuallyExistingDest
                        .IsSelected = True
                        Continue For
                    End If
                Else
                    AppState.BackupProgramItems(i1).Extra = "- - - -"
                    ' A missing program gets a Modified date 30 years after now instead of a file
                    ' time.
                    AppState.BackupProgramItems(i1).Modified = DateAdd(DateInterval.Year, 30, Now)
                    AppState.BackupProgramItems(i1).Note = 全ブロックグループ1標準元ブロック名
                End If
                ' A version mismatch or a missing file still keeps an earlier selection whose
                ' Description file exists. Extra is then read from that file instead of the
                ' resolved path.
                If .IsSelected AndAlso System.IO.File.Exists(.Description) Then .Extra = GetFileVersion(.Description) : Continue For
                .IsSelected = False
                .Description = bh1_TitleOfFilesOrDirectoryActuallyExistingDest
            End With
        Next

        ' Files are checked by checksum instead of version, and folders and renamed copies are
        ' also accepted.
        For i1 As Integer = 0 To AppState.BackupFileItems.Length - 1
            _isDriveChecked = False
            With AppState.BackupFileItems(i1)
                Dim destTitle As String = .FileName
                Dim フォルダ起動か否か As String = .FolderType
                Dim 全ブロック1標準名 As String = .Name
                Dim bh1_TitleOfFilesOrDirectoryActuallyExistingDest As String = ResolvePath(フォルダ起動か否か, 全ブロック1標準名)
                Dim 全ブロック1pptype As Boolean = False
                Dim 拡張子 As String
                ' If GetExtension throws, 拡張子 stays Nothing and the .scr test below is False.
                Try
                    拡張子 = System.IO.Path.GetExtension(destTitle).ToLower
                Catch ex As Exception
                End Try
                ' A .scr file in the Windows folder is accepted without a checksum match.
                If 拡張子 = ".scr" AndAlso フォルダ起動か否か = "Windowsフォルダ内" Then
                    全ブロック1pptype = True
                End If
                Dim 起動時刻管理のデバックフォルダ As Boolean = False
                If フォルダ起動か否か = "起動時刻管理のフォルダ内" Then
                    Dim 直前の元フォルダパス = System.IO.Path.GetDirectoryName(destTitle)
                    Dim 直前の元フォルダ名 = System.IO.Path.GetFileName(直前の元フォルダパス)
                    ' Files whose recorded parent folder is 説明書, 起動時刻管理 or 使用Files are accepted
                    ' without a checksum match.
                    If 直前の元フォルダ名 = "説明書" Or 直前の元フォルダ名 = "起動時刻管理" Or 直前の元フォルダ名 = "使用Files" Then
                        起動時刻管理のデバックフォルダ = True
                    End If
                End If

                If bh1_TitleOfFilesOrDirectoryActuallyExistingDest = "" Then Continue For
                If System.IO.File.Exists(bh1_TitleOfFilesOrDirectoryActuallyExistingDest) Then
                    Dim うんこ1 As String = ""
                    Dim 全ブロック1標準元ファイルハンドルコード As String = ComputeFileHash(bh1_TitleOfFilesOrDirectoryActuallyExistingDest, "", うんこ1)
                    ' The checksum is computed even when one of the flags alone would accept the
                    ' file.
                    If 起動時刻管理のデバックフォルダ OrElse 全ブロック1pptype OrElse .Checksum = 全ブロック1標準元ファイルハンドルコード Then
                        .Description = bh1_TitleOfFilesOrDirectoryActuallyExistingDest
                        .IsSelected = True
                        .Modified = System.IO.File.GetLastWriteTime(bh1_TitleOfFilesOrDirectoryActuallyExistingDest)
                        Continue For
                    End If
                ElseIf System.IO.Directory.Exists(bh1_TitleOfFilesOrDirectoryActuallyExistingDest) Then
                    .Description = bh1_TitleOfFilesOrDirectoryActuallyExistingDest
                    .IsSelected = True
                    .Modified = System.IO.Directory.GetLastWriteTime(bh1_TitleOfFilesOrDirectoryActuallyExistingDest)
                    Continue For
                Else
                    Dim 実際にある標準名 As String = ""
                    ' When nothing exists at the resolved path, a copy saved under a "(n)" name
                    ' with the recorded checksum is looked for in CopyFilesFolder and
                    ' AnyFileFolder.
                    If FindMatchingFile(bh1_TitleOfFilesOrDirectoryActuallyExistingDest, 実際にある標準名, .Checksum) Then
                        .Description = 実際にある標準名
                        .IsSelected = True
                        .Modified = System.IO.File.GetLastWriteTime(実際にある標準名)
                        Continue For
                    End If
                End If

                ' An earlier selection, including one made by hand, is kept while its Description
                ' still exists as a file or a folder.
                If .IsSelected AndAlso (System.IO.File.Exists(.Description) OrElse System.IO.Directory.Exists(.Description)) Then Continue For
                .IsSelected = False
                .Description = bh1_TitleOfFilesOrDirectoryActuallyExistingDest
                ' Unresolved files get the same far-future Modified date as missing programs.
                .Modified = DateAdd(DateInterval.Year, 30, Now)
            End With
        Next
        ' The reports are written with this check's result, which the lists then read back.
        SaveExeReport()
        SaveFileReport()
        MissingExesButton.Enabled = True
        MissingFilesButton.Enabled = True
        ResolveExeList()
        LoadLinkStatus()
        PlayStepSound(0)
        SetStepMessage(6)

    End Sub

    Public Function GetFileVersion(ByVal ファイルパス As String) As String
        If System.IO.File.Exists(ファイルパス) = False Then
            Return "- - - -"
        End If
        Dim linzi As String = System.IO.Path.GetExtension(ファイルパス)
        If linzi.ToLower <> ".exe" Then
            Return "- - - -"
        End If
        Dim fvInfo As System.Diagnostics.FileVersionInfo
        fvInfo = System.Diagnostics.FileVersionInfo.GetVersionInfo(ファイルパス)
        Dim returnString As String = (fvInfo.FileMajorPart) & "." & (fvInfo.FileMinorPart) & "." & (fvInfo.FileBuildPart) & "." & (fvInfo.FilePrivatePart)
        Return returnString
    End Function
    ''' <summary>
    ''' Looks for a file that was renamed with a "(n)" suffix. CopyFilesFolder is searched before
    ''' AnyFileFolder, and the first file whose stripped name and checksum both match wins. The
    ''' found path is "" whenever the result is False.
    ''' </summary>
    Public Function FindMatchingFile(ByVal 探すファイルパス As String, ByRef 見つかったファイルパス As String, ByVal 比較するＣＲＣ As String) As Boolean

        ' StripCopySuffix returns only the lowercase base name, with no folder and no extension,
        ' so the comparisons below ignore both. For example, report(2).txt in either folder
        ' matches a search for report.txt, and report.dat matches too if its checksum is the same.
        Dim 拡張子前ファイル名 As String = ""
        Dim 拡張子前ファイル名無しファイルパス As String = StripCopySuffix(探すファイルパス, 拡張子前ファイル名)
        見つかったファイルパス = ""

        If System.IO.Directory.Exists(AppState.CopyFilesFolder) Then
            Dim 使用Filesディレクトリの中 As String() = System.IO.Directory.GetFiles(AppState.CopyFilesFolder)
            If 使用Filesディレクトリの中.Length > 0 Then
                Dim raziaちょっと As Boolean = True
                For i1 As Integer = 0 To 使用Filesディレクトリの中.Length - 1
                    Dim 元ファイルパス１ As String = 使用Filesディレクトリの中(i1)
                    '使用Files内のファイル名
                    Dim 拡張子前ファイル名2 As String = ""
                    Dim 元ファイルパス2 = StripCopySuffix(元ファイルパス１, 拡張子前ファイル名2)
                    ' Only files whose stripped name matches are hashed, so a checksum is computed
                    ' only for likely candidates.
                    If 元ファイルパス2 = 拡張子前ファイル名無しファイルパス Then
                        Dim うんこ1 As String = ""
                        Dim 元ファイルパス１のＣＲＣ As String = ComputeFileHash(元ファイルパス１, "", うんこ1)
                        If 元ファイルパス１のＣＲＣ = 比較するＣＲＣ Then
                            見つかったファイルパス = AppState.CopyFilesFolder & "\" & System.IO.Path.GetFileName(元ファイルパス１)
                            Return True
                        End If
                    End If
                Next
            End If
        End If

        ' AnyFileFolder is searched only when CopyFilesFolder has no match.
        If System.IO.Directory.Exists(AnyFileFolder) Then
            Dim DataFilesディレクトリの中 As String() = System.IO.Directory.GetFiles(AnyFileFolder)
            If DataFilesディレクトリの中.Length > 0 Then
                For i1 As Integer = 0 To DataFilesディレクトリの中.Length - 1
                    Dim DataFilesパス１ As String = DataFilesディレクトリの中(i1)
                    Dim 拡張子前ファイル名2 As String = ""
                    Dim DataFilesパス2 = StripCopySuffix(DataFilesパス１, 拡張子前ファイル名2)
                    If DataFilesパス2 = 拡張子前ファイル名無しファイルパス Then
                        Dim うんこ1 As String = ""
                        Dim DataFilesパス１のＣＲＣ As String = ComputeFileHash(DataFilesパス１, "", うんこ1)
                        If DataFilesパス１のＣＲＣ = 比較するＣＲＣ Then
                            見つかったファイルパス = DataFilesパス１
                            Return True
                        End If
                    End If
                Next
            End If
        End If
        Return False
    End Function


    ''' <summary>
    ''' Removes a trailing "(digits)" copy suffix from the base name. It returns that name in
    ''' lowercase, and through もどす原本ファイルパス the path with the suffix removed and the original folder
    ''' and extension.
    ''' </summary>
    Private Function StripCopySuffix(ByVal マッチする_ファイルパス As String, ByRef もどす原本ファイルパス As String) As String
        Dim 標準名1 As String = System.IO.Path.GetFileNameWithoutExtension(マッチする_ファイルパス)
        Dim 親フォルダパス As String = System.IO.Path.GetDirectoryName(マッチする_ファイルパス)
        Dim 拡張子 As String = System.IO.Path.GetExtension(マッチする_ファイルパス)
        Dim 標準名 As String = 標準名1
        ' Only names ending in ")" are scanned. Any other name, such as "report", comes back
        ' unchanged except for lowercasing.
        Dim 末尾の文字 As String = Mid(標準名1, Len(標準名1), 1)
        Dim 数字があるか As Boolean = False
        Dim 括弧内に数字があるか As Boolean = False
        If 末尾の文字 = ")" Then
            ' The scan runs backward and stops at position 2, so a "(" in the first character is
            ' never stripped and "(3)" stays as it is. For report(2), "2" is seen as a digit, then
            ' "(" at position 7 cuts the name to its first 6 characters, "report".
            For i1 As Integer = Len(標準名1) To 2 Step -1
                末尾の文字 = Mid(標準名1, i1, 1)
                If "0" <= 末尾の文字 And 末尾の文字 <= "9" Then
                    括弧内に数字があるか = True
                ElseIf 末尾の文字 = "(" Then
                    ' A "(" with no digit seen yet is passed over and the scan goes on leftward,
                    ' so report(a) is not stripped.
                    If 括弧内に数字があるか Then
                        数字があるか = True
                        標準名 = Mid(標準名1, 1, i1 - 1)
                        ' Setting i1 to 0 ends the For loop after this pass, so only the rightmost
                        ' qualifying "(" is cut.
                        i1 = 0
                    End If
                End If
            Next
        End If
        もどす原本ファイルパス = 親フォルダパス & "\" & 標準名 & 拡張子
        If 標準名 <> "" Then
            標準名 = 標準名.ToLower
        End If
        Return 標準名
    End Function

    Private Sub OpenMissingExesScreen(ByVal 送り手 As Object, ByVal その他のイベント情報 As System.EventArgs) Handles MissingExesButton.Click
        ResolveExeList()
        ' The main form stays hidden while the modal missing-EXE window is open, and ResolveExeList
        ' runs again after that window closes.
        Me.Hide()
        Dim 設定ウィンドウ As New FormExe()
        設定ウィンドウ.ShowDialog()
        設定ウィンドウ.Dispose()
        ResolveExeList()
        Me.Show()
        SetStepMessage(7)
        PlayStepSound(0)
    End Sub

    ''' <summary>
    ''' Before the window opens, LoadLinkStatus runs and the main form is hidden. The form is shown
    ''' again only after the modal window closes.
    ''' </summary>
    Private Sub OpenMissingFilesScreen(ByVal 送り手 As Object, ByVal その他のイベント情報 As System.EventArgs) Handles MissingFilesButton.Click
        LoadLinkStatus()
        Me.Hide()
        Dim 相違追加ウィンドウ As New MainForm2()
        相違追加ウィンドウ.ShowDialog()
        相違追加ウィンドウ.Dispose()
        Me.Show()
        SetStepMessage(8)
        PlayStepSound(0)
        ' Once the second window has closed, ExeMode is set before CheckCompletion is called
        ' directly with this click's arguments.
        ExeMode = True
        CheckCompletion(送り手, その他のイベント情報)
    End Sub
    ''' <summary>
    ''' Selection changes made while _isLoading is set, such as during list loading, are ignored.
    ''' </summary>
    Private Sub OnDriveSelected(ByVal 送り手 As Object, ByVal その他のイベント情報 As System.EventArgs) Handles DriveComboBox.SelectedIndexChanged
        If _isLoading Then Exit Sub

        UpdateRecordFolder()
    End Sub

    ''' <summary>
    ''' Applies a chosen drive once: it sets AppState.DriveRecordFolder, enables the wizard and then
    ''' locks the combo box.
    ''' </summary>
    Private Sub UpdateRecordFolder()
        ' The Static value keeps the last applied item, so choosing the same item again does
        ' nothing.
        Static 更新済パス As String = ""
        Dim 選択項目 As Object = DriveComboBox.SelectedItem
        If 更新済パス = 選択項目 Then Exit Sub
        ' Items of 5 or more characters are rejected unless they equal HostBridge.UsbStick, so
        ' short items and that one value pass. Both Len and the comparisons work on the item as an
        ' Object.
        If Len(選択項目) >= 5 And 選択項目 <> HostBridge.UsbStick Then Exit Sub

        更新済パス = CStr(選択項目)
        ' The record folder is the item text followed by CopyFolderName and \Record情報, with no
        ' separator added after the item.
        AppState.DriveRecordFolder = 選択項目 & AppState.CopyFolderName & "\Record情報"

        RefreshWizardState()
        OverlayLabel.Visible = False
        WizardTabs.Enabled = True
        ' With the combo box disabled, this handler cannot run again from the UI, so the drive
        ' choice is final.
        DriveComboBox.Enabled = False
    End Sub

    ''' <summary>
    ''' While ReadPage is enabled it frames the current step's button. While it is disabled it
    ''' hatches the page with gray diagonal lines.
    ''' </summary>
    Private Sub PaintGroupOneFocus(ByVal 送り手 As Object, ByVal その他のイベント情報 As System.Windows.Forms.PaintEventArgs) Handles ReadPage.Paint
        If ReadPage.Enabled = True Then
            Dim sa As System.Windows.Forms.Button
            Dim 枠幅 As Integer = 2
            Dim 四角の座標X As Integer
            Dim 四角の座標Y As Integer
            Dim 四角の横幅 As Integer
            Dim 四角の縦幅 As Integer
            ' Frames the button for the current step. On this page only _currentStep 1 and 2 have a
            ' button, and any other value draws nothing. The frame is 枠幅 larger on every side.
            ' Example: an 80x25 button at (10,20) gets an 84x29 rectangle at (8,18).
            If _currentStep = 1 Then
                sa = RecordLoadButton

                四角の座標X = sa.Left
                四角の座標Y = sa.Top
                四角の横幅 = sa.Width
                四角の縦幅 = sa.Height
            ElseIf _currentStep = 2 Then
                Dim pb1 As System.Windows.Forms.Button = UsbSaveButton
                四角の座標X = pb1.Left
                四角の座標Y = pb1.Top
                四角の横幅 = pb1.Width
                四角の縦幅 = pb1.Height
            Else
                Exit Sub
            End If
            Using 枠ペン As New System.Drawing.Pen(System.Drawing.Color.Red, 枠幅)
                その他のイベント情報.Graphics.DrawRectangle(枠ペン, 四角の座標X - 枠幅, 四角の座標Y - 枠幅, 四角の横幅 + 枠幅 + 枠幅, 四角の縦幅 + 枠幅 + 枠幅)
            End Using
        End If


        ' An enabled page stops here after the frame. A disabled page skips the frame and gets the
        ' hatch.
        If ReadPage.Enabled = True Then Exit Sub

        '以下　背景斜線を引く（置き換えボタン無効時）

        Dim 始点とするピクセルオフセット As Integer = 4

        ' Each line runs from x 0 to x 2H and drops 2H, which is 45 degrees, with start heights
        ' from -2H to H in steps of 4. For a page height of 100 that gives 76 lines, starting at
        ' -200, -196 and so on up to 100, which together cover the page.
        Dim s_dst_top As Integer = -ReadPage.Height '始点とするブロックオフセット
        Dim s_dst_bottom As Integer = ReadPage.Height * 2
        Using 斜線ペン As New System.Drawing.Pen(System.Drawing.Color.Gray)
        For s_dst_th As Integer = s_dst_top To s_dst_bottom Step 始点とするピクセルオフセット

            Dim 開始文字数 As Integer = 0
            Dim 始点とするピクセル数 As Integer = s_dst_th - ReadPage.Height
            その他のイベント情報.Graphics.DrawLine(斜線ペン, _
                                開始文字数, 始点とするピクセル数, _
                                開始文字数 + ReadPage.Height * 2, 始点とするピクセル数 + ReadPage.Height * 2)
        Next
        End Using

    End Sub

    ''' <summary>
    ''' Same frame-or-hatch drawing as ReadPage, for CheckPage.
    ''' </summary>
    Private Sub PaintGroupTwoFocus(ByVal 送り手 As Object, ByVal その他のイベント情報 As System.Windows.Forms.PaintEventArgs) Handles CheckPage.Paint
        If CheckPage.Enabled = True Then
            Dim sa As System.Windows.Forms.Button
            Dim 枠幅 As Integer = 2
            Dim 四角の座標X As Integer
            Dim 四角の座標Y As Integer
            Dim 四角の横幅 As Integer
            Dim 四角の縦幅 As Integer
            ' On this page _currentStep 4 to 7 select a button.
            If _currentStep = 4 Then
                sa = UsbLoadButton

                四角の座標X = sa.Left
                四角の座標Y = sa.Top
                四角の横幅 = sa.Width
                四角の縦幅 = sa.Height
            ElseIf _currentStep = 5 Then
                sa = FileCheckButton
                四角の座標X = sa.Left
                四角の座標Y = sa.Top
                四角の横幅 = sa.Width
                四角の縦幅 = sa.Height
            ElseIf _currentStep = 6 Then
                sa = MissingExesButton
                四角の座標X = sa.Left
                四角の座標Y = sa.Top
                四角の横幅 = sa.Width
                四角の縦幅 = sa.Height
            ElseIf _currentStep = 7 Then
                sa = MissingFilesButton
                四角の座標X = sa.Left
                四角の座標Y = sa.Top
                四角の横幅 = sa.Width
                四角の縦幅 = sa.Height
            Else
                Exit Sub
            End If
            Using 枠ペン As New System.Drawing.Pen(System.Drawing.Color.Red, 枠幅)
                その他のイベント情報.Graphics.DrawRectangle(枠ペン, 四角の座標X - 枠幅, 四角の座標Y - 枠幅, 四角の横幅 + 枠幅 + 枠幅, 四角の縦幅 + 枠幅 + 枠幅)
            End Using
        End If


        ' Only a disabled CheckPage reaches the hatch below.
        If CheckPage.Enabled = True Then Exit Sub

        '以下　背景斜線を引く（置き換えボタン無効時）

        Dim 始点とするピクセルオフセット As Integer = 4

        Dim s_dst_top As Integer = -CheckPage.Height '始点とするブロックオフセット
        Dim s_dst_bottom As Integer = CheckPage.Height * 2
        Using 斜線ペン As New System.Drawing.Pen(System.Drawing.Color.Gray)
        For s_dst_th As Integer = s_dst_top To s_dst_bottom Step 始点とするピクセルオフセット

            Dim 開始文字数 As Integer = 0
            Dim 始点とするピクセル数 As Integer = s_dst_th - CheckPage.Height
            その他のイベント情報.Graphics.DrawLine(斜線ペン, _
                                開始文字数, 始点とするピクセル数, _
                                開始文字数 + CheckPage.Height * 2, 始点とするピクセル数 + CheckPage.Height * 2)
        Next
        End Using

    End Sub
    ''' <summary>
    ''' Same frame-or-hatch drawing, for FileCopyPage.
    ''' </summary>
    Private Sub PaintGroupThreeFocus(ByVal 送り手 As Object, ByVal その他のイベント情報 As System.Windows.Forms.PaintEventArgs) Handles FileCopyPage.Paint
        If FileCopyPage.Enabled = True Then
            Dim sa As System.Windows.Forms.Button
            Dim 枠幅 As Integer = 2
            Dim 四角の座標X As Integer
            Dim 四角の座標Y As Integer
            Dim 四角の横幅 As Integer
            Dim 四角の縦幅 As Integer
            ' Only _currentStep 9, 11 and 12 frame a button on this page; 10 draws nothing.
            If _currentStep = 9 Then
                sa = UsbCopySaveButton

                四角の座標X = sa.Left
                四角の座標Y = sa.Top
                四角の横幅 = sa.Width
                四角の縦幅 = sa.Height
            ElseIf _currentStep = 11 Then
                sa = UsbCopyLoadButton

                四角の座標X = sa.Left
                四角の座標Y = sa.Top
                四角の横幅 = sa.Width
                四角の縦幅 = sa.Height
            ElseIf _currentStep = 12 Then
                sa = CheckCompletionButton

                四角の座標X = sa.Left
                四角の座標Y = sa.Top
                四角の横幅 = sa.Width
                四角の縦幅 = sa.Height
            Else
                Exit Sub
            End If
            Using 枠ペン As New System.Drawing.Pen(System.Drawing.Color.Red, 枠幅)
                その他のイベント情報.Graphics.DrawRectangle(枠ペン, 四角の座標X - 枠幅, 四角の座標Y - 枠幅, 四角の横幅 + 枠幅 + 枠幅, 四角の縦幅 + 枠幅 + 枠幅)
            End Using
        End If


        ' Only a disabled FileCopyPage reaches the hatch below.
        If FileCopyPage.Enabled = True Then Exit Sub

        '以下　背景斜線を引く（置き換えボタン無効時）

        Dim 始点とするピクセルオフセット As Integer = 4

        Dim s_dst_top As Integer = -FileCopyPage.Height '始点とするブロックオフセット
        Dim s_dst_bottom As Integer = FileCopyPage.Height * 2
        Using 斜線ペン As New System.Drawing.Pen(System.Drawing.Color.Gray)
        For s_dst_th As Integer = s_dst_top To s_dst_bottom Step 始点とするピクセルオフセット

            Dim 開始文字数 As Integer = 0
            Dim 始点とするピクセル数 As Integer = s_dst_th - FileCopyPage.Height
            その他のイベント情報.Graphics.DrawLine(斜線ペン, _
                                開始文字数, 始点とするピクセル数, _
                                開始文字数 + FileCopyPage.Height * 2, 始点とするピクセル数 + FileCopyPage.Height * 2)
        Next
        End Using

    End Sub
    Private Sub RecordAddPage_Click(ByVal 送り手 As Object, ByVal その他のイベント情報 As System.EventArgs) Handles RecordAddPage.Click

    End Sub

    ''' <summary>
    ''' Same frame-or-hatch drawing, for RecordAddPage.
    ''' </summary>
    Private Sub PaintGroupFourFocus(ByVal 送り手 As Object, ByVal その他のイベント情報 As System.Windows.Forms.PaintEventArgs) Handles RecordAddPage.Paint
        If RecordAddPage.Enabled = True Then

            Dim sa As System.Windows.Forms.Button
            Dim 枠幅 As Integer = 2
            Dim 四角の座標X As Integer
            Dim 四角の座標Y As Integer
            Dim 四角の横幅 As Integer
            Dim 四角の縦幅 As Integer
            ' _currentStep 13 to 16 belong to this page.
            If _currentStep = 13 Then
                sa = BuildRecordsButton

                四角の座標X = sa.Left
                四角の座標Y = sa.Top
                四角の横幅 = sa.Width
                四角の縦幅 = sa.Height
            ElseIf _currentStep = 14 Then
                sa = MergeRecordsButton

                四角の座標X = sa.Left
                四角の座標Y = sa.Top
                四角の横幅 = sa.Width
                四角の縦幅 = sa.Height
            ElseIf _currentStep = 15 Then
                Dim r2 As System.Windows.Forms.Button = FinalSetButton
                四角の座標X = r2.Left
                四角の座標Y = r2.Top
                四角の横幅 = r2.Width
                四角の縦幅 = r2.Height
            ElseIf _currentStep = 16 Then
                Dim 上側 As System.Windows.Forms.Button = DeleteWorkDataOnlyButton
                四角の座標X = 上側.Left
                四角の座標Y = 上側.Top
                四角の横幅 = 上側.Width
                四角の縦幅 = 上側.Height
            Else
                Exit Sub
            End If
            Using 枠ペン As New System.Drawing.Pen(System.Drawing.Color.Red, 枠幅)
                その他のイベント情報.Graphics.DrawRectangle(枠ペン, 四角の座標X - 枠幅, 四角の座標Y - 枠幅, 四角の横幅 + 枠幅 + 枠幅, 四角の縦幅 + 枠幅 + 枠幅)
            End Using
        End If


        ' Only a disabled RecordAddPage reaches the hatch below, which uses this page's height the
        ' same way as on ReadPage.
        If RecordAddPage.Enabled = True Then Exit Sub

        Dim 始点とするピクセルオフセット As Integer = 4

        Dim s_dst_top As Integer = -RecordAddPage.Height '始点とするブロックオフセット
        Dim s_dst_bottom As Integer = RecordAddPage.Height * 2
        Using 斜線ペン As New System.Drawing.Pen(System.Drawing.Color.Gray)
        For s_dst_th As Integer = s_dst_top To s_dst_bottom Step 始点とするピクセルオフセット

            Dim 開始文字数 As Integer = 0
            Dim 始点とするピクセル数 As Integer = s_dst_th - RecordAddPage.Height
            その他のイベント情報.Graphics.DrawLine(斜線ペン, _
                                開始文字数, 始点とするピクセル数, _
                                開始文字数 + RecordAddPage.Height * 2, 始点とするピクセル数 + RecordAddPage.Height * 2)
        Next
        End Using

    End Sub
End Class

' Gathers the state of the program list and the ordinary-file list held in AppState, picks a
' removable drive, and writes record text files. The refresh routines read each listed path and
' store a hash, last-write time, folder category and display name through ComputeFileHash,
' ClassifyPath and TryResolveTargetPath, which moves a path under another user's profile onto the
' current user's profile. CountMatchingEntries adds execution-record matches to the Index counters
' of programs, files and switch entries. The Write routines then dump those arrays, plus PC
' identity, as Unicode text files under RecordInfoFolder, each ending in "END". LoadDriveList
' fills the drive combo box and sets DriveRecordFolder, ValidateSelectedDrive checks a chosen path
' against the Program Files drive, and EncodePath and DecodePath turn a full path into a single
' name and back.
Imports System.ComponentModel
Imports System.IO
Imports System.Security.Cryptography

Partial Public Class MainForm
    Inherits Form

    ''' <summary>
    ''' Returns the SHA1 of the whole file as text and, through header, its first up to 8 bytes as
    ''' two-digit hex. Returns "0000" for an empty file, leaving header as the caller passed it.
    ''' Returns "#" when expectedHeader is non-empty and differs from the header. An empty
    ''' expectedHeader skips the check. The whole file is read into memory before anything else.
    ''' </summary>
    Public Function ComputeFileHash(ByVal filePath As String, ByVal expectedHeader As String, ByRef header As String) As String
        Dim fileBytes() As Byte = System.IO.File.ReadAllBytes(filePath)

        If fileBytes.Length = 0 Then Return "0000"

        '先頭から8Byteを取得
        header = ""
        Dim i As Integer
        ' Math.Min caps the loop at the file length: a 3-byte file reads indexes 0 to 2 and gives
        ' a 6-character header.
        For i = 0 To Math.Min(7, fileBytes.Length - 1)
            ' Hex drops leading zeros, so "00" is prefixed and the last two characters kept: byte
            ' 10 gives "A", then "00A", then "0A".
            header = header & Strings.Right("00" & Hex(fileBytes(i)), 2)
        Next i

        ' The comparison is an exact string match, so expectedHeader must use the same uppercase
        ' two-digit form and, for files of 8 bytes or more, be 16 characters long.
        If expectedHeader = "" Then
            '比較対象のヘッダ文字列が指定されていないとき
        Else
            '比較する
            If expectedHeader = header Then
            Else
                Return "#"
            End If
        End If

        'SHA1ハッシュを計算
        Dim sha As New SHA1CryptoServiceProvider()
        Dim hash As Byte()
        hash = sha.ComputeHash(fileBytes)

        Dim ii As Integer
        Dim hashText As String
        hashText = ""
        For ii = 0 To hash.Length - 1
            ' Unlike the header, each hash byte is appended from its decimal value, keeping the
            ' last two digits: 171 gives "00171", then "71", and 5 gives "005", then "05". SHA1's
            ' 20 bytes make the result 40 characters long.
            hashText = hashText & Strings.Right("00" & hash(ii), 2)
        Next ii
        Return hashText

    End Function


    ''' <summary>
    ''' Maps a path inside another user's profile folder onto the same relative path inside the
    ''' current user's profile. Returns True with targetPath set only when sourcePath starts with
    ''' the folder holding the profiles and its profile segment is neither the current profile nor
    ''' "public" or "default", compared lowercased. Past the PcRole check, targetPath is emptied
    ''' first, so every later False leaves it as "".
    ''' </summary>
    Public Function TryResolveTargetPath(ByVal sourcePath As String, ByRef targetPath As String) As Boolean
        sourcePath = HostBridge.ProfilePath(sourcePath)
        ' When PcRole is 1 and this PC and the source differ in Windows or computer name, no path is mapped
        ' and targetPath keeps whatever the caller passed in.
        If AppState.PcRole = 1 Then
            If AppState.ThisPc.WindowsName <> AppState.SourcePc.WindowsName Or _
               AppState.ThisPc.ComputerName <> AppState.SourcePc.ComputerName Then
                Return False
            End If
        End If

        '-------------------------------------------------

        targetPath = ""
        Dim i As Integer
        Dim backslashCount As Integer
        ' Paths with fewer than three backslashes, as counted by CountBackslashes, are rejected
        ' before the profile folders are looked up; "C:\Users\x" has only two.
        backslashCount = CountBackslashes(sourcePath)
        If backslashCount < 3 Then Return False

        Dim usersFolder As String       'ユーザーフォルダの親フォルダの絶対パス
        Dim profileName As String       '自分のユーザーフォルダの名前
        Dim otherProfile As String
        Dim restPath As String
        Dim otherName As String

        ' Both folders come from the Desktop path: a Desktop of "C:\Users\me\Desktop" gives
        ' profileFolder "C:\Users\me" and usersFolder "C:\Users".
        Dim profileFolder As String = Environment.GetFolderPath(System.Environment.SpecialFolder.Desktop)

        profileFolder = System.IO.Path.GetDirectoryName(profileFolder)

        usersFolder = System.IO.Path.GetDirectoryName(profileFolder)


        ' sourcePath must be at least as long as usersFolder and begin with it; otherwise it lies
        ' outside the profiles folder and is not mapped.
        If Len(sourcePath) < Len(usersFolder) Then Return False
        If Mid(sourcePath, 1, Len(usersFolder)) <> usersFolder Then Return False


        '変数の初期化
        profileName = System.IO.Path.GetFileName(profileFolder)

        otherProfile = "" : restPath = "" : otherName = ""
        backslashCount = 0

        Dim m1 As String    '1文字取り出す
        ' The scan starts past usersFolder and its following separator and stops at the next
        ' separator. For "C:\Users\other\Docs\a.txt" with usersFolder "C:\Users" (8 characters),
        ' it starts at 10 and finds "\" at 15. That gives otherProfile "C:\Users\other" and
        ' restPath "\Docs\a.txt", so targetPath becomes "C:\Users\me\Docs\a.txt".
        For i = Len(usersFolder) + 2 To Len(sourcePath)
            m1 = Mid(sourcePath, i, 1)
            ' The otherProfile = "" test keeps only the first separator found, and setting i to
            ' 10000 ends the loop for any ordinary path length.
            If (m1 = "\" Or m1 = Path.DirectorySeparatorChar) AndAlso otherProfile = "" Then
                otherProfile = Mid(sourcePath, 1, i - 1)
                restPath = Mid(sourcePath, i, Len(sourcePath) - i + 1)
                i = 10000
            End If
        Next

        '-----------------------------------------

        otherName = System.IO.Path.GetFileName(otherProfile)        'Folder名だけにする

        ' A path already inside the current profile, or inside the shared Public or Default
        ' profiles, is left unmapped.
        If otherProfile = profileFolder Then Return False
        If otherName.ToLower = "public" Then Return False
        If otherName.ToLower = "default" Then Return False

        targetPath = profileFolder & restPath
        Return True
    End Function

    ''' <summary>
    ''' Refreshes each program entry from index 1 on; index 0 is not touched. An existing file gets
    ''' Checksum, FileVersion, LastWrite and FolderType. A missing file only gets FolderType and
    ''' Name, so its earlier Checksum, FileVersion and LastWrite remain.
    ''' </summary>
    Private Sub RefreshFileEntries()
        '2013.2.10

        Dim i As Integer
        Dim filePath As String
        Dim header As String
        Dim hashText As String
        Dim lastWrite As System.DateTime
        Dim versionInfo As System.Diagnostics.FileVersionInfo
        Dim category As String

        For i = 1 To AppState.ProgramItems.Length - 1
            filePath = AppState.ProgramItems(i).FileName
            header = ""

            If File.Exists(filePath) Then

                ' With an empty expected header the stored hash is never "#". An empty file stores
                ' "0000".
                hashText = ComputeFileHash(filePath, "", header)
                AppState.ProgramItems(i).Checksum = hashText
                AppState.ProgramItems(i).IsActive = True

                versionInfo = System.Diagnostics.FileVersionInfo.GetVersionInfo(filePath)
                AppState.ProgramItems(i).FileVersion = GetFileVersion(filePath)

                Dim resolved As String = ""
                lastWrite = File.GetLastWriteTime(filePath)
                category = ClassifyPath(filePath, resolved)
                AppState.ProgramItems(i).LastWrite = lastWrite
                AppState.ProgramItems(i).FolderType = category

                '------------------------------------

                If TryResolveTargetPath(filePath, resolved) = True Then
                    AppState.ProgramItems(i).IsActive = False
                    AppState.ProgramItems(i).Name = resolved
                    Continue For
                Else
                    ' Past its PcRole check, TryResolveTargetPath empties resolved on failure, so
                    ' resolved goes through ClassifyPath again before it is stored as Name.
                    category = ClassifyPath(filePath, resolved)
                    AppState.ProgramItems(i).IsActive = False
                    AppState.ProgramItems(i).Name = resolved
                End If

            Else
                AppState.ProgramItems(i).IsActive = False

                '------------------------------------

                Dim missingResolved As String = ""
                category = ClassifyPath(filePath, missingResolved)
                AppState.ProgramItems(i).FolderType = category

                ' Missing files go through the same Name mapping as existing ones, with FolderType
                ' stored before the mapping call.
                If TryResolveTargetPath(filePath, missingResolved) = True Then
                    AppState.ProgramItems(i).IsActive = False
                    AppState.ProgramItems(i).Name = missingResolved
                    Continue For
                Else
                    category = ClassifyPath(filePath, missingResolved)
                    AppState.ProgramItems(i).IsActive = False
                    AppState.ProgramItems(i).Name = missingResolved
                End If

            End If
        Next

    End Sub

    ''' <summary>
    ''' Returns True only for certain base names, compared lowercased, each paired with one exact
    ''' location label. explorer needs the Windows folder label, taskmgr the system folder label,
    ''' and iexplore and wmplayer the Program Files label. Two further names need the "起動時刻管理のフォルダ内"
    ''' label. An empty path returns False. A path with no base name, such as one ending in a
    ''' separator, falls past End If and returns the Boolean default False.
    ''' </summary>
    Public Function IsExcludedSystemFile(ByVal filePath As String, ByVal location As String) As Boolean
        Dim result As Boolean
        If filePath = "" Then Return False

        Dim baseName As String
        baseName = Path.GetFileNameWithoutExtension(filePath)
        If baseName <> "" Then
            result = False

            If baseName.ToLower = "explorer" Then
                If location = "Windowsフォルダ内" Then
                    result = True
                End If
            End If

            If baseName.ToLower = "taskmgr" Then
                If location = "システムフォルダ内" Then
                    result = True
                End If
            End If

            If baseName.ToLower = "iexplore" Then
                If location = "ProgramFiles内" Then
                    result = True
                End If
            End If

            If baseName.ToLower = "wmplayer" Then
                If location = "ProgramFiles内" Then
                    result = True
                End If
            End If

            If baseName.ToLower = "ファイル詳細情報表示" Then
                If location = "起動時刻管理のフォルダ内" Then
                    result = True
                End If
            End If

            Dim trimmedName As String
            ' A space is appended and then trailing underscores, digits and spaces are stripped,
            ' so numbered copies match: "半透明Viewer_2" becomes "半透明Viewer_2 ", then "半透明Viewer",
            ' which lowercases to "半透明viewer".
            trimmedName = baseName & " "

            If Mid(trimmedName, 1, 1) = "半" Then
                Dim i As Integer
                Dim lastChar As String

                ' i starts at 0 and is set to 1 at the first other character. The leading "半" is
                ' never stripped, so the loop always ends.
                Do Until i = 1
                    lastChar = Strings.Right(trimmedName, 1)
                    ' And binds tighter than Or, so the test reads as underscore, or a character
                    ' between "0" and "9", or a space.
                    If lastChar = "_" Or _
                       "0" <= lastChar And lastChar <= "9" Or _
                       lastChar = " " Then
                        trimmedName = Mid(trimmedName, 1, Len(trimmedName) - 1)
                    Else
                        i = 1
                    End If
                Loop
                If trimmedName.ToLower = "半透明viewer" Then
                    If location = "起動時刻管理のフォルダ内" Then
                        result = True
                    End If
                End If
            End If

            Return result
        End If


    End Function

    ''' <summary>
    ''' Refreshes each ordinary-file entry from index 1 on. Checksum is the SHA1 text for a file,
    ''' "Folda" for a directory and "" when neither exists. LastWrite is the file or directory write
    ''' time, or Now when the path is missing.
    ''' </summary>
    Private Sub RefreshRegularFiles()

        '2013.2.10
        Dim i As Integer
        Dim filePath As String
        Dim header As String
        Dim hashText As String
        Dim resolved As String
        Dim lastWrite As System.DateTime

        For i = 1 To AppState.FileItems.Length - 1

            filePath = AppState.FileItems(i).FileName

            header = "" : hashText = ""
            If File.Exists(filePath) Then
                hashText = ComputeFileHash(filePath, "", header)
            ElseIf Directory.Exists(filePath) = True Then
                hashText = "Folda"
            End If

            resolved = ""

            AppState.FileItems(i).Checksum = hashText : lastWrite = Now
            If File.Exists(filePath) Then
                lastWrite = System.IO.File.GetLastWriteTime(filePath)
            ElseIf Directory.Exists(filePath) = True Then
                lastWrite = System.IO.Directory.GetLastWriteTime(filePath)
            End If

            AppState.FileItems(i).LastWrite = lastWrite
            ' Name is stored from ClassifyPath before TryResolveTargetPath runs, because that call
            ' empties resolved when it fails past its PcRole check. Only a successful mapping
            ' replaces Name and clears IsActive.
            AppState.FileItems(i).FolderType = ClassifyPath(filePath, resolved)
            AppState.FileItems(i).Name = resolved

            If TryResolveTargetPath(filePath, resolved) = True Then
                AppState.FileItems(i).IsActive = False
                AppState.FileItems(i).Name = resolved
            End If

        Next

    End Sub

    ''' <summary>
    ''' Turns a path into one string without separators or colons, using 鯵 and 鯛 as escape
    ''' characters. A separator becomes "鯵n", ":" becomes "鯛n", and a literal 鯵 or 鯛 is doubled, so
    ''' "C:\a" becomes "C鯛n鯵na".
    ''' </summary>
    Private Function EncodePath(ByVal text As String) As String

        Dim i As Integer
        Dim result As String = ""
        Dim ch As String
        For i = 1 To Len(text)
            ch = Mid(text, i, 1)
            If ch = "\" Or ch = Path.DirectorySeparatorChar Then
                ch = "鯵n"
            ElseIf ch = ":" Then
                ch = "鯛n"
            ElseIf ch = "鯵" Then
                ch = "鯵鯵"
            ElseIf ch = "鯛" Then
                ch = "鯛鯛"
            End If

            result = result & ch
        Next
        Return result
    End Function

    ''' <summary>
    ''' Reverses EncodePath on the last component of text only, so a full path to an encoded name is
    ''' accepted. "C鯛n鯵na" gives "C:\a" with DirectorySeparatorChar as the separator, and "鯵鯵n"
    ''' gives "鯵n". An escape character followed by anything other than n or itself is dropped, and
    ''' the next character is kept as is.
    ''' </summary>
    Private Function DecodePath(ByVal text As String)

        Dim i As Integer
        Dim result As String
        Dim fileName As String
        Dim ch As String
        Dim nextChar As String
        result = "" : fileName = Path.GetFileName(text)

        For i = 1 To Len(fileName)
            ch = Mid(fileName, i, 1)
            ' The appended space gives the last character a lookahead that matches neither n nor
            ' an escape character.
            nextChar = Mid(fileName & " ", i + 1, 1)

            If ch = "鯵" Then
                If nextChar = "n" Then
                    ' Advancing i skips the second character of the pair, since VB lets the body
                    ' change the For variable and Next continues from the new value.
                    ch = Path.DirectorySeparatorChar : i = i + 1
                ElseIf nextChar = "鯵" Then
                    ch = "鯵" : i = i + 1
                Else
                    ch = ""
                End If

            ElseIf ch = "鯛" Then
                If nextChar = "n" Then
                    ch = ":" : i = i + 1
                ElseIf nextChar = "鯛" Then
                    ch = "鯛" : i = i + 1
                Else
                    ch = ""
                End If
            End If
            result = result & ch
        Next
        Return result
    End Function

    ''' <summary>
    ''' Accepts a path only when its first two characters, the drive such as "C:", match those of
    ''' the Program Files folder and that drive's type text is "Fixed". An empty path returns False
    ''' without a message, and any other rejection shows a message naming the path as a file or
    ''' folder. For example, "D:\data" with Program Files on "C:" fails the drive check.
    ''' </summary>
    Public Function ValidateSelectedDrive(ByVal selectedPath As String) As Boolean
        Dim driveTypeName As String
        Dim isValid As Boolean : isValid = True

        If selectedPath = "" Then Return False

        Dim selectedDrive As String
        selectedDrive = Mid(selectedPath, 1, 2)
        Dim programDrive As String
        programDrive = HostBridge.WindowsFolder(Environment.SpecialFolder.ProgramFiles)
        programDrive = Mid(programDrive, 1, 2)
        If programDrive <> selectedDrive Then isValid = False
        'DriveInfo
        driveTypeName = (HostBridge.GetDriveType(selectedDrive)).ToString
        If driveTypeName <> "Fixed" Then isValid = False
        If isValid Then Return True

        Dim kind As String : kind = "ファイル"
        If System.IO.Directory.Exists(selectedPath) Then kind = "フォルダ"

        MsgBox(selectedPath & vbCrLf & "選択" & kind & "のドライブはプログラム本体で正常に扱えない可能性があるのでここでは選択できません")
        Return False

    End Function

    ''' <summary>
    ''' Fills DriveComboBox with readable drives other than the one holding Program Files; unless
    ''' _hddDisabled is True, only removable drives are kept. The combo box and ContentPanel are
    ''' disabled first and enabled only when a drive is added, so with no drive both stay off.
    ''' </summary>
    Private Sub LoadDriveList()

        '020.1.16
        Dim i As Integer
        Dim programRoot As String
        Dim driveD As String
        Dim driveE As String
        Dim driveType As System.IO.DriveType
        Dim drives As Object()
        Dim driveName As String

        'True ......... Removable 以外のDriveも対象にする
        If _hddDisabled = True Then MsgBox("Rerease時にHDD(D:)を無効にする")

        DriveComboBox.Items.Clear() : DriveComboBox.Enabled = False
        ContentPanel.Enabled = False

        ' drives is an Object array, so TotalSize and TotalFreeSpace are reached through late
        ' binding. A drive that throws on either is skipped.
        drives = HostBridge.GetDrives()
        If drives.Length = 0 Then
            '論理Driveが無い場合
            Exit Sub
        End If

        '論理Driveがある場合
        AppState.DriveCount = drives.Length

        'EXEのある場所
        programRoot = HostBridge.WindowsFolder(System.Environment.SpecialFolder.ProgramFiles)
        driveD = "D:\" : driveE = "E:\"
        ' The first three characters give the root, such as "C:\", which is compared with each
        ' drive's text to leave out the Program Files drive.
        programRoot = Mid(programRoot, 1, 3)

        driveType = HostBridge.GetDriveType(programRoot)


        For i = 0 To drives.Length - 1
            driveName = drives(i).ToString

            Try
                Dim m1, m2 As Long
                '論理Driveの容量を求める
                m1 = drives(i).TotalSize
                '空き容量を求める
                m2 = drives(i).TotalFreeSpace
            Catch oi As Exception
                '読取りできないDrive
                Continue For
            End Try

            'Removable 以外は対象外
            If _hddDisabled = False Then
                Try
                    '各Driveの情報を得ています
                    driveType = HostBridge.GetDriveType(driveName)
                    If driveType <> System.IO.DriveType.Removable Then
                        Continue For
                    End If
                Catch ko As Exception
                    '読取りできないDrive
                    Continue For
                End Try
            End If

            If driveName <> programRoot Then
                DriveComboBox.Items.Add(driveName)
                DriveComboBox.Enabled = True
                ContentPanel.Enabled = True
            End If

        Next

        If DriveComboBox.Items.Count >= 1 Then
            Dim foundIndex As Integer
            foundIndex = -1 : Dim foundDrive As String = ""
            Dim idx As Integer
            ' The backward scan picks the last listed drive that is not "Q:\"; setting idx to 0
            ' makes Next step it to -1 and stop. With "E:\" and "F:\" listed, F:\ is selected and
            ' DriveRecordFolder becomes "F:\" & CopyFolderName & "\Record情報". When every item is
            ' "Q:\", nothing is selected and DriveRecordFolder keeps its previous value.
            For idx = DriveComboBox.Items.Count - 1 To 0 Step -1
                Dim itemText As String = DriveComboBox.Items(idx)
                If itemText <> "Q:\" Then
                    foundDrive = itemText : foundIndex = idx : idx = 0
                End If
            Next
            If foundIndex <> -1 Then
                DriveComboBox.SelectedIndex = foundIndex
                AppState.DriveRecordFolder = foundDrive & AppState.CopyFolderName & "\Record情報"
            End If

            '1個なら
            If DriveComboBox.Items.Count = 1 Then
                ' A single drive leaves no choice, so the overlay label is hidden and that drive
                ' stays selected.
                OverlayLabel.Visible = False
            Else
                '16.3.5追記
                Dim savedItems(DriveComboBox.Items.Count - 1) As Object
                '一旦退避
                Dim am As Integer
                ' With several drives the list is rebuilt with a prompt at index 0, and the prompt
                ' is selected. Each drive moves up one index, while DriveRecordFolder keeps the
                ' drive chosen by the scan above.
                For am = 0 To (DriveComboBox.Items.Count - 1) - 0
                    savedItems(am) = DriveComboBox.Items(am)
                Next
                'クリアーして 再セットする
                DriveComboBox.Items.Clear()
                DriveComboBox.Items.Add("Driveを選択して下さい")
                '
                Dim bm As Integer
                For bm = 0 To savedItems.Length - 1
                    DriveComboBox.Items.Add(savedItems(bm))
                Next
                DriveComboBox.SelectedIndex = 0
            End If

        Else
            ' With no usable drive, ClearWorkFolderOnClose is set and the application exits after the message.
            AppState.ClearWorkFolderOnClose = True
            MsgBox("このコピープログラムを起動させる前にパソコンにUSBメモリを挿入して下さい")
            ExitApplication()
        End If

    End Sub

    ''' <summary>
    ''' Adds one to Index for every match between an execution record and the program, file and
    ''' switch lists. Index is only incremented here, never reset, so a second call adds the same
    ''' counts again. Paths are compared lowercased, and an empty path on either side never matches.
    ''' Duplicate list entries with the same path are each counted.
    ''' </summary>
    Private Sub CountMatchingEntries()    '実行記録と一致する項目の使用回数を数える
        Dim i As Integer, j As Integer
        Dim recordPath As String, itemPath As String
        Dim k As Integer, filePath As String
        Dim o As Integer, backKey As String, frontKey As String
        Dim isFront As Boolean, entryKey As String
        For i = 0 To AppState.ExecutionRecords.Length - 1
            'EXEファイル
            recordPath = AppState.ExecutionRecords(i).ExePath
            If recordPath <> "" Then
                For j = 0 To AppState.ProgramItems.Length - 1 Step 1
                    itemPath = AppState.ProgramItems(j).FileName
                    If itemPath <> "" Then
                        If recordPath.ToLower = itemPath.ToLower Then
                            AppState.ProgramItems(j).Index += 1
                        End If
                    End If
                Next
            End If
            '通常ファイル
            recordPath = AppState.ExecutionRecords(i).FilePath
            If recordPath <> "" Then
                For k = 0 To AppState.FileItems.Length - 1 Step 1
                    filePath = AppState.FileItems(k).FileName
                    If filePath <> "" Then
                        If recordPath.ToLower = filePath.ToLower Then
                            AppState.FileItems(k).Index += 1
                        End If
                    End If
                Next
            End If

            'Switch
            frontKey = AppState.ExecutionRecords(i).FrontSwitch
            backKey = AppState.ExecutionRecords(i).BackSwitch
            ' For switches only the entry key is checked for empty, and a record key of "" cannot
            ' match a non-empty entry key. A match also sets IsUsed, which WriteSwitchList writes
            ' as "使用".
            For o = 0 To AppState.LinkEntries.Length - 1 Step 1
                isFront = AppState.LinkEntries(o).IsFront
                entryKey = AppState.LinkEntries(o).SwitchText
                ' IsFront decides whether the record's front or back key is compared.
                If isFront = True Then
                    If entryKey <> "" Then
                        If entryKey = frontKey Then
                            AppState.LinkEntries(o).IsUsed = True
                            AppState.LinkEntries(o).Index += 1
                        End If
                    End If
                Else
                    If entryKey <> "" Then
                        If entryKey = backKey Then
                            AppState.LinkEntries(o).IsUsed = True
                            AppState.LinkEntries(o).Index += 1
                        End If
                    End If
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Rewrites the Windows info file under RecordInfoFolder as Unicode text: a header line, a line
    ''' holding one space, six lines of PC data, then "END". In the source/destination case, three
    ''' destination lines follow the six. The desktop line is always this PC's desktop, even when
    ''' the source PC's other fields are written.
    ''' </summary>
    Private Sub WriteWindowsInfo()
        'Windows情報のTextfile作成
        If Directory.Exists(AppState.RecordInfoFolder) = False Then
            Directory.CreateDirectory(AppState.RecordInfoFolder)
        End If

        ' DestinationPc is used only when PcRole is 1 and it has a Windows name. Then SourcePc and
        ' DestinationPc are written; otherwise ThisPc is written.
        Dim useOwnRecord As Boolean : useOwnRecord = True
        If AppState.PcRole = 1 Then
            If AppState.DestinationPc.WindowsName <> "" Then useOwnRecord = False
        End If

        'デスクトップのパス
        Dim desktopPath As String
        desktopPath = Environment.GetFolderPath(System.Environment.SpecialFolder.Desktop)

        'File出力
        Dim outputPath As String
        ' OpenTextFileWriter with append False replaces any earlier content of the file named by
        ' SavedWindowsInfoName.
        outputPath = AppState.RecordInfoFolder & "\" & AppState.SavedWindowsInfoName

        Dim writer As StreamWriter
        writer = My.Computer.FileSystem.OpenTextFileWriter(outputPath, False, System.Text.Encoding.Unicode)

        writer.WriteLine("Windows 情報 :")
        writer.WriteLine(" ")

        '------------------------------------------------------
        If useOwnRecord = True Then
            writer.WriteLine(AppState.ThisPc.WindowsName)
            writer.WriteLine(AppState.ThisPc.ComputerName)
            writer.WriteLine(AppState.ThisPc.UserName)
            writer.WriteLine(AppState.ThisPc.ProgramFilesX86Folder)
            writer.WriteLine(AppState.ThisPc.ProgramFilesFolder)
            'Desktopパス
            writer.WriteLine(desktopPath)

        ElseIf AppState.PcRole = 1 AndAlso AppState.DestinationPc.WindowsName <> "" Then
            ' This branch runs exactly when useOwnRecord is False, so one of the two blocks always
            ' writes.
            writer.WriteLine(AppState.SourcePc.WindowsName)
            writer.WriteLine(AppState.SourcePc.ComputerName)
            writer.WriteLine(AppState.SourcePc.UserName)
            writer.WriteLine(AppState.SourcePc.ProgramFilesX86Folder)
            writer.WriteLine(AppState.SourcePc.ProgramFilesFolder)
            'Desktopパス
            writer.WriteLine(desktopPath)

            writer.WriteLine(AppState.DestinationPc.WindowsName)
            writer.WriteLine(AppState.DestinationPc.ComputerName)
            writer.WriteLine(AppState.DestinationPc.UserName)
        End If

        writer.WriteLine("END")
        writer.Close()
    End Sub

    ''' <summary>
    ''' Writes the program list, starting at index 0, as blocks of eleven lines followed by "END".
    ''' Each block holds a four-digit number, DisplayName, FileName, FolderType, Name, Width,
    ''' FileVersion, Index, formatted LastWrite, IsActive as "True" or "False", and Checksum.
    ''' </summary>
    Private Sub WriteExeFileList()
        Dim i As Integer, lineNo As String
        If Directory.Exists(AppState.RecordInfoFolder) = False Then Directory.CreateDirectory(AppState.RecordInfoFolder)
        Dim outputPath As String
        outputPath = AppState.RecordInfoFolder & "\" & AppState.SavedExeInfoName
        Dim writer As StreamWriter
        writer = My.Computer.FileSystem.OpenTextFileWriter(outputPath, False, System.Text.Encoding.Unicode)

        writer.WriteLine("ExeFile :")
        writer.WriteLine(" ")

        For i = 0 To AppState.ProgramItems.Length - 1 Step 1
            'File出力
            lineNo = "0000" & i
            ' Right keeps the last four characters: index 7 gives "00007", then "0007". From 10000
            ' on only the low four digits remain, so 12345 gives "2345".
            lineNo = Strings.Right(lineNo, 4)
            writer.WriteLine(lineNo)
            writer.WriteLine(AppState.ProgramItems(i).DisplayName)
            writer.WriteLine(AppState.ProgramItems(i).FileName)
            writer.WriteLine(AppState.ProgramItems(i).FolderType)
            writer.WriteLine(AppState.ProgramItems(i).Name)
            writer.WriteLine(AppState.ProgramItems(i).Width)
            writer.WriteLine(AppState.ProgramItems(i).FileVersion)
            writer.WriteLine(AppState.ProgramItems(i).Index)
            '------------------------------------------------------------
            writer.WriteLine(FormatTimestamp(AppState.ProgramItems(i).LastWrite))
            '------------------------------------------------------------
            writer.WriteLine(AppState.ProgramItems(i).IsActive)
            writer.WriteLine(AppState.ProgramItems(i).Checksum)
        Next
        writer.WriteLine("END")
        writer.Close()
    End Sub

    ''' <summary>
    ''' Writes the ordinary-file list as blocks of ten lines followed by "END". Each block holds the
    ''' number, DisplayName, path text, FileName, FolderType, Name, Index, an existence word,
    ''' formatted LastWrite and Checksum.
    ''' </summary>
    Private Sub WriteNormalFileList()
        Dim itemPath As String, h1 As Integer, existsText As String
        Dim isFolder As Boolean
        Dim lineNo As String
        If Directory.Exists(AppState.RecordInfoFolder) = False Then Directory.CreateDirectory(AppState.RecordInfoFolder)
        Dim outputPath As String
        outputPath = AppState.RecordInfoFolder & "\" & AppState.SavedFileInfoName
        Dim writer As StreamWriter
        writer = My.Computer.FileSystem.OpenTextFileWriter(outputPath, False, System.Text.Encoding.Unicode)

        writer.WriteLine("通常File :")
        writer.WriteLine(" ")

        For h1 = 0 To AppState.FileItems.Length - 1 Step 1
            ' File出力
            itemPath = AppState.FileItems(h1).Path
            ' IsFolder is read as the folder flag. itemPath is replaced by "フォルダ" only when that
            ' folder exists.
            isFolder = AppState.FileItems(h1).IsFolder
            ' The existence word is "フォルダあり" for a flagged folder that exists and "ファイルあり" for an
            ' unflagged item whose file exists; otherwise it stays "存在しない". A flagged folder that
            ' is missing is not checked as a file.
            existsText = "存在しない"

            If isFolder = True Then
                If Directory.Exists(AppState.FileItems(h1).FileName) = True Then
                    itemPath = "フォルダ"
                    existsText = "フォルダあり"
                End If
            ElseIf File.Exists(AppState.FileItems(h1).FileName) = True Then
                existsText = "ファイルあり"
            End If

            lineNo = "0000" & h1
            lineNo = Strings.Right(lineNo, 4)
            writer.WriteLine(lineNo)
            writer.WriteLine(AppState.FileItems(h1).DisplayName)
            writer.WriteLine(itemPath)
            writer.WriteLine(AppState.FileItems(h1).FileName)
            writer.WriteLine(AppState.FileItems(h1).FolderType)
            writer.WriteLine(AppState.FileItems(h1).Name)
            writer.WriteLine(AppState.FileItems(h1).Index)
            writer.WriteLine(existsText)
            '---------------------------------------
            writer.WriteLine(FormatTimestamp(AppState.FileItems(h1).LastWrite))
            '---------------------------------------
            writer.WriteLine(AppState.FileItems(h1).Checksum)
        Next
        'END行
        writer.WriteLine("END")
        writer.Close()
    End Sub

    ''' <summary>
    ''' Writes the switch list as blocks of five lines followed by "END": number, SwitchText, a
    ''' position line, a usage line and Index.
    ''' </summary>
    Private Sub WriteSwitchList()
        Dim lineNo As String, i As Integer, positionText As String, usageText As String, labelText As String
        If Directory.Exists(AppState.RecordInfoFolder) = False Then Directory.CreateDirectory(AppState.RecordInfoFolder)
        Dim outputPath As String
        outputPath = AppState.RecordInfoFolder & "\" & AppState.SavedSwitchInfoName
        Dim writer As StreamWriter
        writer = My.Computer.FileSystem.OpenTextFileWriter(outputPath, False, System.Text.Encoding.Unicode)

        writer.WriteLine("Switch :")
        writer.WriteLine(" ")

        For i = 0 To AppState.LinkEntries.Length - 1 Step 1
            lineNo = "0000" & i
            lineNo = Strings.Right(lineNo, 4)
            writer.WriteLine(lineNo)
            positionText = "後"
            If AppState.LinkEntries(i).IsFront = True Then
                positionText = "前"
            End If
            usageText = "未使用"
            If AppState.LinkEntries(i).IsUsed = True Then
                usageText = "使用"
            End If
            'LABEL情報 (無い場合は "" が入る)
            labelText = ""
            If AppState.LinkEntries(i).Label <> "" Then
                labelText = "LABEL=" & AppState.LinkEntries(i).Label
            End If

            writer.WriteLine(AppState.LinkEntries(i).SwitchText)
            ' The position is "前" for a front entry and "後" otherwise, followed by a space and
            ' "LABEL=" plus the label. With no label the line ends in the space, as in "後 ".
            writer.WriteLine(positionText & " " & labelText)
            writer.WriteLine(usageText)
            writer.WriteLine(AppState.LinkEntries(i).Index)
        Next
        writer.WriteLine("END")
        writer.Close()
    End Sub

End Class

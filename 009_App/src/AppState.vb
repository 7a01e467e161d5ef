''' <summary>
''' Shared state for the whole program: message-box helpers, record structures, fixed file and
''' folder names, and global arrays of program items, file items, execution records and link
''' entries, each with a backup copy. ExtensionTable turns its built-in kind/extension pairs into a
''' table of upper-case extensions per content kind. It also matches each link entry's switch text
''' to an entry of ProgramItems. BuildTable must run before Names or ExtensionMatrix are read.
''' AssignLinkTargets needs ProgramItems, ExecutionRecords and LinkEntries filled, and every
''' TypeIndex cleared to 0 as ResetLinks does, because 0 means not yet assigned.
''' </summary>
Module AppState

    ''' <summary>
    ''' Shows the text with MsgBox's default OK button and discards which button was pressed.
    ''' </summary>
    Public Sub ShowMessage(ByVal 文章式 As String)
        MsgBox(文章式)
    End Sub
    Public Function ShowMessageWithStyle(ByVal Prompt As String, ByVal Buttons As MsgBoxStyle, ByVal Title As String) As MsgBoxResult
        Return MsgBox(Prompt, Buttons, Title)
    End Function
    ''' <summary>
    ''' Same call as ShowMessageWithStyle; both return the button the user pressed, for example
    ''' MsgBoxResult.Yes from a Yes/No box.
    ''' </summary>
    Public Function ShowMessageResult(ByVal Prompt As String, ByVal Buttons As MsgBoxStyle, ByVal Title As String) As MsgBoxResult
        Return MsgBox(Prompt, Buttons, Title)
    End Function

    ''' <summary>
    ''' Element type of ProgramItems, FileItems and their backups; AssignLinkTargets reads FileName
    ''' to find the dedicated programs and DisplayName for the names it copies onto link entries.
    ''' </summary>
    Public Structure FileItem
        Dim FileName As String
        Dim DisplayName As String
        Dim IsActive As Boolean
        Dim Path As String
        Dim Icon As Bitmap
        Dim IconSmall As Bitmap
        Dim IsHidden As Boolean
        Dim Order As Integer
        Dim IsPinned As Boolean
        Dim IsFolder As Boolean
        Dim Opacity As Single
        Dim Width As Integer
        Dim Title As String
        Dim Height As Integer
        Dim IsVisible As Boolean
        Dim Checksum As String
        Dim FileVersion As String
        Dim LastWrite As DateTime
        Dim Index As Integer
        Dim FolderType As String
        Dim Name As String
        Dim Description As String
        Dim Tag As String
        Dim IsLocked As Boolean
        Dim IsSelected As Boolean
        Dim Extra As String
        Dim Modified As DateTime
        Dim Note As String
    End Structure

    ''' <summary>
    ''' AssignLinkTargets uses ExeIndex as a group number that is also an index into ProgramItems,
    ''' FrontSwitchIndex and BackSwitchIndex as indexes into LinkEntries, and ExePath to find the
    ''' player and web groups.
    ''' </summary>
    Public Structure ExecutionRecord
        Dim ExeName As String
        Dim FileDisplayName As String
        Dim ExePath As String
        Dim FilePath As String
        Dim FrontSwitch As String
        Dim BackSwitch As String
        Dim Category As String
        Dim Suffix As String
        Dim Extension As String
        Dim Label As String
        Dim IsFolder As Boolean
        Dim IsTemporary As Boolean
        Dim ExeIndex As Integer
        Dim FileIndex As Integer
        Dim FrontSwitchIndex As Integer
        Dim BackSwitchIndex As Integer
        Dim Key As String
        Dim Second As Byte
        Dim IsPinned As Boolean
        Dim StartDelay As Integer
        Dim EndDelay As Integer
        Dim Repeat As Integer
        Dim IsLooping As Boolean
        Dim IsEnabled As Boolean
        Dim StartTime As DateTime
        Dim EndTime As DateTime
        Dim IsPaused As Boolean
        Dim IsStartup As Boolean
        Dim IsQueued As Boolean
        Dim IsRunningRecord As Boolean
        Dim IsDisabled As Boolean
        Dim Hour As Integer
        Dim Minute As Integer
        Dim Caption As String
        Dim Source As String
        Dim Count As Integer
        Dim IsSaved As Boolean
        Dim IsChecked As Boolean
        Dim FrontLabel As String
        Dim BackLabel As String
        Dim Size As Long
        Dim Thumbnail As Bitmap
        Dim ThumbnailLarge As Bitmap
        Dim MappedExePath As String
        Dim MappedFilePath As String
        Dim MappedFrontSwitch As String
        Dim MappedBackSwitch As String
        Dim IsFavorite As Boolean
    End Structure

    Public Structure WindowBounds
        Dim Left As Integer
        Dim Top As Integer
        Dim Right As Integer
        Dim Bottom As Integer
        Dim BoundsWidth As Integer
        Dim BoundsHeight As Integer
    End Structure

    ''' <summary>
    ''' TypeIndex holds the ProgramItems index the switch text belongs to, 0 while unassigned and -1
    ''' when undetermined; an entry whose SwitchText is empty is skipped by every pass of
    ''' AssignLinkTargets.
    ''' </summary>
    Public Structure LinkEntry
        Dim SwitchText As String
        Dim IsFront As Boolean
        Dim TargetPath As String
        Dim Scale As Single
        Dim IsUsed As Boolean
        Dim Ordinal As Integer
        Dim IsBroken As Boolean
        Dim Label As String
        Dim IsSelectedEntry As Boolean
        Dim TypeIndex As Integer
        Dim DisplayName As String
        Dim IsOpen As Boolean
        Dim Index As Integer
    End Structure

    ''' <summary>
    ''' Machine details; ThisPc, SourcePc and DestinationPc each hold one.
    ''' </summary>
    Public Structure LinkRecord
        Dim WindowsName As String
        Dim ComputerName As String
        Dim ProgramFilesFolder As String
        Dim ProgramFilesX86Folder As String
        Dim UserName As String
        Dim Is32Bit As Boolean
        Dim DesktopPath As String
    End Structure

    Public Enum ToggleState
        Disabled = 0
        Enabled = 1
    End Enum

    Public Enum SearchStep
        First = 0
        Second = 1
        Third = 2
        Fourth = 3
        Fifth = 4
    End Enum

    '拡張子表の行の並びと同じ
    Public Enum ContentKind
        ''' <summary>
        ''' Values follow the ExtensionTable rows after BuildTable: row 0 is "なし", set directly, and
        ''' row n is Definitions pair n, so Undetermined = 1 is "不定" and Web = 11 is "WEB".
        ''' </summary>
        None = 0
        Undetermined = 1
        Folder = 2
        Viewer = 3
        ShortMusic = 4
        ShortVideo = 5
        ShortTimer = 6
        GeneralImage = 7
        GeneralMusic = 8
        GeneralVideo = 9
        Text = 10
        Web = 11
    End Enum

    Public ExeCount As Integer
    Public FileCount As Integer
    Public ExeListPath As String
    Public FileListPath As String
    Public CalendarYearOffset As Integer
    Public MainProgramPath As String
    Public PcRole As Integer
    Public ThisPc As LinkRecord
    Public SourcePc As LinkRecord
    Public DestinationPc As LinkRecord
    ''' <summary>
    ''' Compared with ExecutionRecord.ExePath in AssignLinkTargets to find the player
    ''' program's group; InternetExplorerPath does the same for the web program.
    ''' </summary>
    Public MediaPlayerPath As String
    Public InternetExplorerPath As String
    Public ExplorerPath As String
    Public TaskManagerPath As String
    Public Catalog As New ExtensionTable()
    Public Instance As New LauncherStore()
    Public CounterA As Integer = 0
    Public CounterB As Integer = 0
    Public CounterC As Integer = 0
    Public CounterD As Integer = 0
    ''' <summary>
    ''' The current user's roaming application-data folder, from which AppRootFolder is built.
    ''' </summary>
    Public AppDataFolder As String = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)
    Public AppRootFolder As String = AppDataFolder & "\Galrero\起動時刻管理2"
    ''' <summary>
    ''' "New_" is appended to the root folder's own name with no separator, so this names a sibling
    ''' folder ending in "New_", not a folder inside AppRootFolder.
    ''' </summary>
    Public StagingFolder As String = AppRootFolder & "New_"
    Public ExeFileDataName As String = "保存ExeFile.dat"
    Public NormalFileDataName As String = "保存NormalFile.dat"
    Public SwitchFileDataName As String = "保存SwitchFile.dat"
    Public RecordFileDataName As String = "保存RecordFile.dat"
    Public CopyFolderName As String = "異Win間Copy起時管"
    Public RecordInfoFolder As String = Application.StartupPath & "\Record情報"
    Public RecordFolder As String = RecordInfoFolder
    ''' <summary>
    ''' Fixed location on drive D inside CopyFolderName; unlike RecordInfoFolder it does not depend
    ''' on the folder the program starts from.
    ''' </summary>
    Public DriveRecordFolder As String = "D:\" & CopyFolderName & "\Record情報"
    Public SavedExeInfoName As String = "保存Exe情報.dat"
    Public SavedFileInfoName As String = "保存File情報.dat"
    Public SavedSwitchInfoName As String = "保存Switch情報.dat"
    Public SavedRecordInfoName As String = "保存Record情報.dat"
    Public SavedWindowsInfoName As String = "保存Windows情報.dat"
    Public ExeAndFileReadyName As String = "ExeAndFile準備完了.dat"
    Public CopyFilesFolder As String = Application.StartupPath & "\CopyFiles"
    Public ResolvedFileList As String = "File解決一覧.dat"
    Public UnresolvedFileList As String = "File未解決一覧.dat"
    Public ResolvedExeList As String = "Exe解決一覧.dat"
    Public UnresolvedExeList As String = "Exe未解決一覧.dat"
    Public TodoTextName As String = "やること.txt"
    Public DummyMainProgPath As String = Application.StartupPath & "\DummyメインProgが無い時の代用.txt"
    ''' <summary>
    ''' Each array is declared with upper bound 0, so it starts with one default element;
    ''' AssignLinkTargets falls back to ProgramItems(0) when a dedicated, player or web program is
    ''' not found.
    ''' </summary>
    Public ProgramItems(0) As FileItem
    Public FileItems(0) As FileItem
    Public ExecutionRecords(0) As ExecutionRecord
    Public LinkEntries(0) As LinkEntry
    Public BackupProgramItems(0) As FileItem
    Public BackupFileItems(0) As FileItem
    Public BackupExecutionRecords(0) As ExecutionRecord
    Public BackupLinkEntries(0) As LinkEntry
    Public IsBusy As Boolean = False
    Public DriveCount As Integer = -1
    Public ClearWorkFolderOnClose As Boolean = False
    ''' <summary>
    ''' A 1-by-1 bitmap created once, when the module is first used.
    ''' </summary>
    Public PlaceholderBitmap As New Bitmap(1, 1)
    Public ExesResolved As Integer = 0
    Public ExesUnresolved As Integer = 0
    Public AllExesResolved As Boolean = False
    Public FilesResolved As Integer = 0
    Public FilesUnresolved As Integer = 0
    Public AllFilesResolved As Boolean = False
    Public ExeCategoryName As String = "EXE色々"
    ''' <summary>
    ''' AssignLinkTargets compares the lower-cased Exe names in this block with each ProgramItems
    ''' FileName; the Path fields further down start with the same file names.
    ''' </summary>
    Public FileDetailViewerExe As String = "ファイル詳細情報表示.exe"
    Public ViewerCommandExe As String = "Viewerのコマンド.exe"
    Public TranslucentViewerExe As String = "半透明Viewer2_.exe"
    Public PlaceholderName As String = "ああ"
    Public SimpleTimerExe As String = "簡易タイマー.exe"
    Public SeeThroughChangerExe As String = "透け紙Changer.exe"
    Public GridPaperViewerExe As String = "方眼紙表示1.exe"
    Public HelpChmFile As String = "起動時刻管理ヘルプ.chm"
    Public ExecuteOnlyExe As String = "実行のみ.exe"
    Public ShortMusicPlayerExe As String = "短時音楽再生.exe"
    Public ShortVideoPlayerExe As String = "短時動画再生.exe"
    Public ShortTimerExe As String = "短時間タイマー.exe"
    Public AnyFileSaveFolder As String = Application.StartupPath & "\なんでもFile保存フォルダ"
    Public FileDetailViewerPath As String = "ファイル詳細情報表示.exe"
    Public ViewerCommandPath As String = "Viewerのコマンド.exe"
    Public TranslucentViewerPath As String = "半透明Viewer2_.exe"
    Public PlaceholderLabel As String = "ああ"
    Public SimpleTimerPath As String = "簡易タイマー.exe"
    Public SeeThroughChangerPath As String = "透け紙Changer.exe"
    Public GridPaperPath As String = "方眼紙表示1.exe"
    Public HelpChmName As String = "起動時刻管理ヘルプ.chm"
    Public MainHelpChmName As String = "起動時刻管理.chm"
    Public ViewerChangerHelpName As String = "ViewerとChanger.chm"
    Public ExecuteOnlyPath As String = "実行のみ.exe"
    Public ShortMusicPlayerPath As String = "短時音楽再生.exe"
    Public ShortVideoPlayerPath As String = "短時動画再生.exe"
    Public ShortTimerPath As String = "短時間タイマー.exe"
End Module

''' <summary>
''' Builds per-kind extension lists, and resolves the link entries against the global arrays in
''' AppState.
''' </summary>
Public Class ExtensionTable

    '種類名と拡張子の組
    Private Definitions As Object() = {
        "なし", "",
        "不定", "",
        "フォルダ", "",
        "VIEWER", "*.jpg;*.jpeg;*.jpe;*.jfif;*.png;*.bmp;*.dib;*.tiff;*.tif;*.gif;*.piclist;*.giflist;",
        "短時音楽", "*.mid;*.mp3;*.wma;*.wav",
        "短時動画", "mov avi mpg mp4 wmv mpeg mpg gif",
        "短時ﾀｲﾏｰ", "png jpg jpeg bmp tif tiff gif dib jpe jfif wmf emf exif wav",
        "一般画像", "png jpg jpeg bmp tif tiff gif dib jpe jfif wmf emf exif",
        "一般音楽", "Mid rmi midi wav snd ay aifc wma mp3 wpl",
        "一般動画", "mov avi mpg mp4 wmv mpeg mpg m1v m2v mod mp2 mpa mpe ifo vob",
        "文字", "txt text doc rtf chm dat",
        "WEB", "url htm html mht",
        "", "",
        "", "",
        "", "",
        "", "",
        "", "",
        "", "",
        "", "",
        "", "",
        "", ""}
    ''' <summary>
    ''' Names(row) is the kind name of each row and ExtensionMatrix(row, 0) repeats it; columns 1 to
    ''' MaxColumns hold extensions such as ".JPG", blank after the last one. Both start at 41 rows
    ''' and BuildTable shrinks them to RowCount + 1.
    ''' </summary>
    Public Names(40) As String
    Public ExtensionMatrix(40, 40) As String
    Public MaxColumns As Integer = 0
    Public RowCount As Integer = 0
    Private Pairs(0) As PairEntry
    Private currentText As String
    Private previousText As String
    Private headText As String
    Private tailText As String
    Public IsLoaded As Boolean = False

    ''' <summary>
    ''' Counts the non-empty pairs of Definitions from pair 1 and parses each extension list into
    ''' upper-case ".EXT" cells. It then copies everything into an array sized to the rows and the
    ''' widest row, and sorts each row. Pair 0 is never read; row 0 is filled in as "なし".
    ''' </summary>
    Public Sub BuildTable()
        Dim matrix(,) As String
        Dim count As Integer = 0
        Dim kindName, extensionText As String
        Dim extensionLists(), kindNames() As String
        For pairIndex As Integer = 1 To 100
            kindName = CStr(Definitions(pairIndex * 2 + 0))
            extensionText = CStr(Definitions(pairIndex * 2 + 1))
            ' A pair with both parts empty ends the count: the index jumps past 100 and the
            ' decrement cancels the increment below. With the current list, count is 11, pairs
            ' "不定" through "WEB".
            If kindName = "" And extensionText = "" Then
                pairIndex = 10000
                count = CInt(count - 1.0)
            End If
            count += 1
        Next
        ReDim kindNames(count)
        ReDim extensionLists(count)
        Dim column As Integer
        Dim listText, word As String
        Dim character, lowered As String
        For i As Integer = 1 To count
            kindNames(i) = CStr(Definitions(i * 2 + 0))
            ' The trailing space acts as a separator, so the last word of each list is flushed
            ' too.
            extensionLists(i) = CStr(Definitions(i * 2 + 1) & " ")
        Next
        Names(0) = "なし"
        For row As Integer = 1 To count
            Names(row) = kindNames(row)
            column = 1
            ExtensionMatrix(row, 0) = kindNames(row)
            listText = extensionLists(row)
            word = ""
            For position As Integer = 1 To Len(listText)
                character = Mid(listText, position, 1)
                lowered = character.ToLower()
                ' Space, asterisk, dot and semicolon end a word, and any other non-alphanumeric
                ' character is dropped. So "*.jpg;" and "jpg" both become ".JPG". Duplicates such
                ' as the two "mpg" in the video lists are kept in separate columns.
                If character = " " Or character = "*" Or character = "." Or character = ";" Then
                    If word <> "" Then
                        ExtensionMatrix(row, column) = "." & word
                        If Me.MaxColumns <= column Then
                            Me.MaxColumns = column
                        End If
                        column += 1
                        word = ""
                    End If
                ElseIf "a" <= lowered And lowered <= "z" Or "0" <= character And character <= "9" Then
                    word &= lowered.ToUpper()
                End If
            Next
        Next
        ' With the current definitions the widest row is "一般動画" with 15 extensions, giving a 12 by
        ' 16 matrix whose column 0 holds the kind name.
        ReDim matrix(count, Me.MaxColumns)
        For row As Integer = 0 To count
            For col As Integer = 0 To Me.MaxColumns
                matrix(row, col) = ExtensionMatrix(row, col)
            Next
        Next
        Names(0) = "なし"
        matrix(0, 0) = "なし"
        ' Row 1 ("不定") has an empty list, so this "*" is its only extension; SortRow skips that
        ' row, so it stays in place.
        matrix(1, 1) = "*"
        RowCount = count
        ' Names shrinks to count + 1 entries, which is also the upper bound SortRow checks.
        ReDim Preserve Names(count)
        ' Replaces the 41 by 41 starting array with the exactly sized one.
        ExtensionMatrix = DirectCast(matrix.Clone(), String(,))
        Me.SortAllRows()
    End Sub

    Private Sub SortAllRows()
        For row As Integer = 0 To RowCount
            Me.SortRow(row)
        Next
    End Sub

    ''' <summary>
    ''' Bubble sort by string comparison of columns 1 to MaxColumns of one row; column 0, the kind
    ''' name, is untouched. Out-of-range rows and the rows named "なし" and "不定" are left as they are.
    ''' </summary>
    Public Sub SortRow(ByVal rowIndex As Integer)
        If rowIndex < 0 Then
            Return
        End If
        If rowIndex > Names.Length - 1 Then
            Return
        End If
        If Names(rowIndex) = "なし" Then
            Return
        End If
        If Names(rowIndex) = "不定" Then
            Return
        End If
        Dim nextColumn As Integer
        Dim current, following As String
        For pass As Integer = 1 To Me.MaxColumns
            For column As Integer = 1 To Me.MaxColumns - 1
                nextColumn = column + 1
                current = ExtensionMatrix(rowIndex, column)
                ' Cells are filled from column 1 without gaps, and a swap needs both cells
                ' non-empty, so blanks stay after the last extension. For example, ".PNG", ".JPG"
                ' swap to ".JPG", ".PNG".
                If current <> "" Then
                    following = ExtensionMatrix(rowIndex, nextColumn)
                    If following <> "" AndAlso current > following Then
                        ExtensionMatrix(rowIndex, nextColumn) = current
                        ExtensionMatrix(rowIndex, column) = following
                    End If
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Sets TypeIndex and DisplayName of each link entry with non-empty SwitchText in three passes.
    ''' First it locates the dedicated programs in ProgramItems. Then the execution records vote a
    ''' group onto the switches they use. Last, each switch is classified by its text. A program not
    ''' found leaves its index at 0, so ProgramItems(0) supplies the name.
    ''' </summary>
    Public Sub AssignLinkTargets()
        Dim shortTimerIndex, shortMusicIndex, simpleTimerIndex, shortVideoIndex, viewerIndex, webIndex As Integer
        Dim playerIndex As Integer = 0
        webIndex = 0
        viewerIndex = 0
        simpleTimerIndex = 0
        shortMusicIndex = 0
        shortVideoIndex = 0
        shortTimerIndex = 0
        Dim fileName As String
        Dim groupId, linkIndex, targetIndex, currentType As Integer
        Dim linkedPath, folderPath As String
        Dim sourcePath, dedicatedName, head, tail As String
        Dim programIndex, typeIndex, foundIndex As Integer
        Dim found, isDedicated As Boolean
        Dim displayName, candidate As String

        'EXE色々の中の専用プログラムの位置
        For i As Integer = 0 To AppState.ProgramItems.Length - 1
            fileName = AppState.ProgramItems(i).FileName
            If fileName <> "" Then
                fileName = fileName.ToLower()
            End If
            If fileName = "" Then
                Continue For
            End If
            ' Names are compared in lower case; if two items share a file name, the later one
            ' wins.
            If fileName = AppState.TranslucentViewerExe.ToLower() Then
                viewerIndex = i
            ElseIf fileName = AppState.SimpleTimerExe.ToLower() Then
                simpleTimerIndex = i
            ElseIf fileName = AppState.ShortMusicPlayerExe.ToLower() Then
                shortMusicIndex = i
            ElseIf fileName = AppState.ShortVideoPlayerExe.ToLower() Then
                shortVideoIndex = i
            ElseIf fileName = AppState.ShortTimerExe.ToLower() Then
                shortTimerIndex = i
            End If
        Next

        ' Each execution record votes its ExeIndex onto the entries at its FrontSwitchIndex and
        ' BackSwitchIndex. The first vote sets TypeIndex, and a differing later vote turns it to
        ' -1, which no later vote clears. Both indexes must lie within LinkEntries.
        For i As Integer = 0 To AppState.ExecutionRecords.Length - 1
            With AppState.ExecutionRecords(i)
                groupId = .ExeIndex
                linkIndex = .FrontSwitchIndex
                targetIndex = .BackSwitchIndex
                linkedPath = AppState.LinkEntries(linkIndex).SwitchText
                ' An entry with empty SwitchText takes no vote.
                If linkedPath <> "" Then
                    currentType = AppState.LinkEntries(linkIndex).TypeIndex
                    If currentType = 0 Then
                        AppState.LinkEntries(linkIndex).TypeIndex = groupId
                    ElseIf currentType <> groupId Then
                        AppState.LinkEntries(linkIndex).TypeIndex = -1
                    End If
                End If
                linkedPath = AppState.LinkEntries(targetIndex).SwitchText
                If linkedPath <> "" Then
                    currentType = AppState.LinkEntries(targetIndex).TypeIndex
                    If currentType = 0 Then
                        AppState.LinkEntries(targetIndex).TypeIndex = groupId
                    ElseIf currentType <> groupId Then
                        AppState.LinkEntries(targetIndex).TypeIndex = -1
                    End If
                End If
                ' The player and web programs are the groups of records whose ExePath
                ' equals MediaPlayerPath or InternetExplorerPath. The last matching record wins, and
                ' 0 is left if none matches.
                folderPath = .ExePath
                If folderPath = AppState.MediaPlayerPath Then
                    playerIndex = groupId
                ElseIf folderPath = AppState.InternetExplorerPath Then
                    webIndex = groupId
                End If
            End With
        Next

        ' The votes left in TypeIndex are read only by the player branch below; the dedicated, web
        ' and name-lookup branches overwrite TypeIndex.
        For i As Integer = 0 To AppState.LinkEntries.Length - 1
            sourcePath = AppState.LinkEntries(i).SwitchText
            If sourcePath <> "" Then
                ' For example, "abc/専V/x" yields "専V", which picks viewerIndex.
                dedicatedName = Me.ExtractDedicatedName(sourcePath)
                If dedicatedName <> "" Then
                    programIndex = 0
                    isDedicated = True
                    If dedicatedName = "専V" Then
                        programIndex = viewerIndex
                    ElseIf dedicatedName = "専用簡易タイマー" Then
                        programIndex = simpleTimerIndex
                    ElseIf dedicatedName = "専用短時音楽" Then
                        programIndex = shortMusicIndex
                    ElseIf dedicatedName = "専用短時動画" Then
                        programIndex = shortVideoIndex
                    ElseIf dedicatedName = "専用短時間タイマー" Then
                        programIndex = shortTimerIndex
                    Else
                        isDedicated = False
                    End If
                    ' A known dedicated name overrides any vote; an unknown "/専..." name falls
                    ' through to the text checks.
                    If isDedicated Then
                        AppState.LinkEntries(i).TypeIndex = programIndex
                        AppState.LinkEntries(i).DisplayName = AppState.ProgramItems(programIndex).DisplayName
                        Continue For
                    End If
                End If
                ' For example, "/演奏開始10秒後終了" has head "/演奏開始" and tail "秒後終了". A leading space is
                ' also accepted, which shortens the head to " /演奏開".
                head = Mid(sourcePath, 1, 5)
                tail = Right(sourcePath, 4)
                typeIndex = AppState.LinkEntries(i).TypeIndex
                If (head = "/演奏開始" Or head = " /演奏開") And tail = "秒後終了" Then
                    ' An unvoted entry joins the player group. A different vote, including an
                    ' earlier -1, marks it undetermined. A matching vote keeps the current
                    ' DisplayName.
                    If typeIndex = 0 Then
                        AppState.LinkEntries(i).TypeIndex = playerIndex
                        AppState.LinkEntries(i).DisplayName = AppState.ProgramItems(playerIndex).DisplayName
                    ElseIf typeIndex <> playerIndex Then
                        AppState.LinkEntries(i).TypeIndex = -1
                        AppState.LinkEntries(i).DisplayName = "不定"
                    End If
                Else
                    head = Mid(sourcePath, 1, 4).ToLower()
                    ' Web addresses go to the web group whatever the votes said; the test is
                    ' case-insensitive, so "HTTP" matches too.
                    If head = "http" Or head = " htt" Then
                        AppState.LinkEntries(i).TypeIndex = webIndex
                        AppState.LinkEntries(i).DisplayName = AppState.ProgramItems(webIndex).DisplayName
                    ElseIf AppState.LinkEntries(i).DisplayName = "不定" Then
                        AppState.LinkEntries(i).TypeIndex = -1
                        AppState.LinkEntries(i).DisplayName = "不定"
                    Else
                        ' The entry's current DisplayName is looked up case-insensitively among
                        ' ProgramItems from index 1. The first match gives TypeIndex, and the
                        ' stored name takes that item's spelling.
                        displayName = AppState.LinkEntries(i).DisplayName
                        If displayName <> "" Then
                            displayName = displayName.ToLower()
                        End If
                        found = False
                        foundIndex = -1
                        For j As Integer = 1 To AppState.ProgramItems.Length - 1
                            candidate = AppState.ProgramItems(j).DisplayName.ToLower()
                            If candidate = displayName Then
                                foundIndex = j
                                found = True
                                ' Setting j past the bound ends the search at the first match.
                                j = 10000
                            End If
                        Next
                        If found Then
                            AppState.LinkEntries(i).TypeIndex = foundIndex
                            AppState.LinkEntries(i).DisplayName = AppState.ProgramItems(foundIndex).DisplayName
                        Else
                            AppState.LinkEntries(i).TypeIndex = -1
                            AppState.LinkEntries(i).DisplayName = "不定"
                        End If
                    End If
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Clears every entry to the unassigned state that the votes in AssignLinkTargets start from.
    ''' </summary>
    Public Sub ResetLinks()
        For i As Integer = 0 To AppState.LinkEntries.Length - 1
            With AppState.LinkEntries(i)
                .TypeIndex = 0
                .DisplayName = ""
            End With
        Next
    End Sub

    '"/専..." の部分を取り出す
    Private Function ExtractDedicatedName(ByVal text As String) As String
        ' Returns the text between the first "/" directly followed by "専" and the next "/", or ""
        ' if there is none. The "/" appended below closes a name at the very end: "x /専V" gives
        ' "専V".
        Dim endPos, startPos As Integer
        Dim result As String = ""
        If text = "" Then
            Return ""
        End If
        text &= "/"
        startPos = 0
        endPos = 0
        Dim character As String
        For position As Integer = 1 To Len(text)
            character = Mid(text, position, 1)
            If character = "/" Then
                If startPos = 0 Then
                    If position <> Len(text) Then
                        character = Mid(text, position + 1, 1)
                        If character = "専" Then
                            startPos = position + 1
                        End If
                    End If
                Else
                    endPos = position - 1
                    ' Jumping position to the end stops the scan at the closing "/".
                    position = Len(text)
                End If
            End If
        Next
        If startPos = 0 Then
            Return ""
        End If
        If endPos = 0 Then
            Return ""
        End If
        result = Mid(text, startPos, endPos - startPos + 1)
        Return result
    End Function

    ''' <summary>
    ''' Zero-pads each part to two digits on the 24-hour clock, so 9:05:03 gives "09:05:03".
    ''' </summary>
    Private Function FormatTime(ByVal time As DateTime) As String
        Dim text As String = ""
        text = text & Right("00" & time.Hour.ToString(), 2) & ":"
        text = text & Right("00" & time.Minute.ToString(), 2) & ":"
        text &= Right("00" & time.Second.ToString(), 2)
        Return text
    End Function

    Public Structure PairEntry
        Dim IsMatch As Boolean
        Dim Pattern As String
        Dim Prefix As String
        Dim Suffix As String
        Dim Start As Integer
        Dim Length As Integer
        Dim Position As Integer
    End Structure
End Class

''' <summary>
''' Module-level fields only; no code in this file reads or writes them. LinkQueue, TrackedTargets
''' and TrackedFiles are declared with upper bound 1, so each starts with two default elements.
''' </summary>
Module LinkTracker
    Public LastChecked As DateTime
    Public LastSynced As DateTime
    Public TickCount As Long
    Public TrackingLabel As String = "リンク追跡"
    Public PendingPath As String = ""
    Public PendingTarget As String = ""
    Public PendingNote As String = ""
    Public CurrentPath As String = ""
    Public IsTracking As Boolean = False
    Public IsWaiting As Boolean = False
    Public IsChanged As Boolean = False
    Public NoneLabel As String = "なし"
    Public LinkQueue(1) As String
    Public LinkCount As Integer = 0
    Public IsEnabled As Boolean = False
    Public StartupFolder As String = Application.StartupPath
    Public Retries As Integer = 0
    Public Attempts As Integer = 0
    Public TrackedTargets(1) As TrackedTarget
    Public TrackedFiles(1) As TrackedFile
    Public IsInitialized As Boolean = False

    Public Structure TrackedTarget
        Dim Path As String
        Dim Kind As Integer
        Dim Depth As Integer
        Dim Mode As Integer
    End Structure

    Public Structure TrackedFile
        Dim Title As String
        Dim Order As Integer
        Dim Index As Integer
        Dim Extension As String
        Dim Length As Long
        Dim Location As String
    End Structure
End Module

''' <summary>
''' View fields with no logic of their own; IsDirty and IsLocked start False.
''' </summary>
Module ViewState
    Public LastPath As String
    Public LastName As String
    Public IsDirty As Boolean = False
    Public IsLocked As Boolean = False
End Module

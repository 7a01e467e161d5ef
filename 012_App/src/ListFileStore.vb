' Keeps four lists in Unicode text files under StartTimeLogFolder and reads them back: launchable
' program entries (MenuItems), other files and folders (AlternateMenuItems), named before/after
' rules (ScheduleRules), and records (SelectedEntries) that point into the other three by index.
' Each Save method writes the whole list twice, first to a copy with "Sub" appended to the name
' and then to the main file, and deletes the copy only after both are closed. Each Load method
' prefers a Sub copy that contains an END line, because its presence means the main write may not
' have finished, and then renames that copy over the main file. LoadRecords turns stored indices
' into titles and bitmaps, so LoadExeFiles, LoadNormalFiles and LoadSwitchEntries must run before
' it.
Partial Public Class ListFileStore

    ''' <summary>
    ''' Each version string is appended to the header line that its Save method writes; the Load
    ''' methods read past that header line without checking it.
    ''' </summary>
    Public ExeFileVersion As String = "_Version1.130_20/03/07" 'UniCodeで保存する
    Public NormalFileVersion As String = "_Version1.100_19/02/01" 'UniCodeで保存する
    Public SwitchFileVersion As String = "_Version1.120_18/09/25" 'UniCodeで保存する
    Public RecordFileVersion As String = "_Version1.100_19/03/24"

    ''' <summary>
    ''' Rebuilds MenuItems from the program list file, with slot 0 kept as a placeholder, reading
    ''' each line's path, weight and category. Afterwards it assigns categories when needed,
    ''' organizes the list and loads icons.
    ''' </summary>
    Public Sub LoadExeFiles()


        'ExeFileを読み込み

        Dim MainFName As String = StartTimeLogFolder & "\" & ExeFileStoreName 'はファイル２つ、一つがどちらか迷う時に使用
        Dim MainFName0 As String = MainFName
        ' b is the file that will actually be read; it is switched to the Sub copy only when that
        ' copy is complete.
        Dim b As String = MainFName
        Dim Subok As Boolean = False
        Dim SubFName As String = StartTimeLogFolder & "\" & ExeFileStoreName & "Sub"
        If IO.File.Exists(SubFName) Then
            Dim SsR As IO.StreamReader = My.Computer.FileSystem.OpenTextFileReader(SubFName, System.Text.Encoding.Unicode)
            Try
                Do
                    ' At end of file ReadLine returns Nothing and ToLower throws; the empty Catch
                    ' swallows this, so a Sub copy without an END line leaves b on the main file.
                    Dim Str As String = SsR.ReadLine.ToLower
                    If Str = "end" Then
                        b = SubFName
                        Subok = True
                        Exit Do
                    End If
                Loop
            Catch ex As Exception
            End Try
            SsR.Close()
        End If

        ' When neither file exists, the user is told and MenuItems keeps whatever it held before.
        If IO.File.Exists(b) = False Then
            ShowInfoMessage(ExeFileStoreName & " が見つかりません")
            Exit Sub
        End If

        Dim ExeFileReader As IO.StreamReader = My.Computer.FileSystem.OpenTextFileReader(b, System.Text.Encoding.Unicode)

        ' Stays True only if no line uses the trailing "_" category format, which marks an older
        ' file that still needs AssignCategories and a resave.
        Dim FoldNameSec As Boolean = True

        Try
            ' The first line is the header written by SaveExeFiles (count and version) and is
            ' skipped.
            Dim Line As String = ExeFileReader.ReadLine
            Dim FoldS As Integer = 0
            ' Slot 0 is a placeholder that is never written out; every loop over saved entries
            ' starts at 1.
            ReDim MenuItems(0)
            With MenuItems(0)
                .Path = "なし"
                .NormalBitmap = EmptyBitmap
                .HoverBitmap = MainFormInstance.CreateTintedBitmap(MenuItems(0).NormalBitmap, "00", 0)
                .Level = 1
            End With
            Do

                Line = ExeFileReader.ReadLine
                ' In VB a Nothing string equals "", so running out of lines also ends the loop
                ' here, just like an empty line or END.
                If Line = "" Then
                    Exit Do
                End If
                If Line.ToLower = "end" Then
                    Exit Do
                End If

                Dim LenIn As Integer

                LenIn = 0

                Dim Opinion As String

                Opinion = ""

                '最後に"_"があるか？ソレには理由が欄入ってる
                Dim koekisiSign As String = ""
                ' A line ending in "/0/0" stops loading at once. The file is closed and
                ' IsLoadedFromDisk and IsSaved are set, and the categorizing, organizing, icon
                ' loading and Sub promotion below are skipped.
                If Len(Line) > 5 Then
                    koekisiSign = Right(Line, 4)
                    If koekisiSign = "/0/0" Then
                        IsLoadedFromDisk = True
                        IsSaved = True
                        ExeFileReader.Close()
                        Exit Sub
                    End If
                End If
                ' Lines ending in "_" use the format SaveExeFiles writes, Title/Weight/Category_.
                ' For example, "C:\a\b.exe/3/Tools_" gives Opinion "Tools" in the first scan, then
                ' Weight 3 and Line "C:\a\b.exe" in the second scan.
                Dim A As String = Mid(Line, Len(Line), 1).ToLower
                If A = "_" Then
                    FoldNameSec = False
                    Line = Mid(Line, 1, Len(Line) - 1)
                    ' The scan starts one character before the end, so the character just before
                    ' the removed "_" is never treated as a separator.
                    For i As Integer = Len(Line) - 1 To 1 Step -1
                        A = Mid(Line, i, 1)
                        If A = "e" AndAlso InStr(Line, "/") = 0 Then
                            Line = Mid(Line, 1, i)
                            i = 0
                        ElseIf A = "/" Then
                            Opinion = Mid(Line, i + 1, Len(Line) - i + 1 - 1)
                            Line = Mid(Line, 1, i - 1)
                            i = 0
                        End If
                    Next
                    ' The category name is turned back into a level number, the reverse of the
                    ' CategoryNames lookup in SaveExeFiles.
                    LenIn = FoldLenirNum(Opinion) '0も入る
                End If

                Dim Koumoku As Integer = 0
                ' If the remaining text does not end in "e", the scan walks backwards and stops at
                ' the first "e" (cutting there) or "/" (reading the number after it into Koumoku
                ' through Val, which gives 0 for non-numeric text).
                Dim A1 As String = Mid(Line, Len(Line), 1).ToLower
                If A1 <> "e" Then
                    For i As Integer = Len(Line) To 1 Step -1
                        A1 = Mid(Line, i, 1)
                        If A1 = "e" Then
                            Line = Mid(Line, 1, i)
                            i = 0
                        ElseIf A1 = "/" Then
                            A1 = Mid(Line, i + 1, Len(Line) - i + 1 - 1)
                            Koumoku = CInt(Val(A1))
                            Line = Mid(Line, 1, i - 1)
                            i = 0
                        End If
                    Next
                End If

                Dim IkkataSan As Boolean = False

                ' A title already loaded, or the placeholder text, is skipped, so each path
                ' appears at most once. The comparison is case-sensitive.
                For i As Integer = 1 To MenuItems.Length - 1
                    If Line = MenuItems(i).Title Then
                        IkkataSan = True
                    End If
                Next

                If Line = "なし" Then
                    IkkataSan = True
                End If

                ' Path holds the bare file name and Caption the extension; SortExeFiles orders by
                ' these.
                If IkkataSan = False Then   '行頭さんカタ重複ないか？
                    FoldS = FoldS + 1
                    ReDim Preserve MenuItems(FoldS)
                    With MenuItems(FoldS)
                        .Title = Line
                        .Path = IO.Path.GetFileNameWithoutExtension(Line)
                        .Caption = IO.Path.GetExtension(Line)
                        .Weight = Koumoku
                        .Level = LenIn
                        ' Only paths that exist get their real icon and IsSelected True. Missing
                        ' ones get clones of the shared missing and pressed bitmaps, so later
                        ' disposal cannot affect the shared images.
                        If IO.File.Exists(Line) = True Then
                            .IsSelected = True
                            .NormalBitmap = Icon.ExtractAssociatedIcon(Line).ToBitmap
                            .HoverBitmap = MainFormInstance.CreateTintedBitmap(MenuItems(FoldS).NormalBitmap, "exe", FoldS)
                        Else
                            .IsSelected = False
                            .NormalBitmap = CType(MissingIcon.Clone, Bitmap)
                            .HoverBitmap = CType(PressedIcon.Clone, Bitmap)
                        End If
                    End With
                End If
            Loop
        Catch ex As Exception
            ' Any read or parse failure sets IsSaved, which makes SaveExeFiles return early, so a
            ' file that is only partly understood is not overwritten by the partial list.
            IsSaved = True
            'ファイルがみつかりません
        End Try
        ExeFileReader.Close()

        '2020.02.15フォルダ名が1つの時はフォルダを作らない
        Dim onlyOneFlag As Boolean = False
        ' If every entry has the same level, or there are no entries, the list is treated as
        ' having no real categories and is recategorized and resaved, just like the old format.
        Dim fName0 As Integer = If(MenuItems.Length > 1, MenuItems(1).Level, 0)
        Dim fNamei As Integer
        For i As Integer = 1 To MenuItems.Length - 1
            fNamei = MenuItems(i).Level
            If fName0 <> fNamei Then
                onlyOneFlag = True
            End If
        Next
        If onlyOneFlag = False Then
            FoldNameSec = True
        End If

        If FoldNameSec = True Then
            MainFormInstance.AssignCategories()
        End If

        ' The complete Sub copy is promoted. The reader was closed above, so the file can be
        ' deleted and moved.
        If Subok = True Then
            IO.File.Delete(MainFName0)
            IO.File.Move(b, MainFName0)
        End If

        MainFormInstance.OrganizeExeFiles()
        TimerInstance.LoadProgramIcons()

        ' Writes the list back in the new format after AssignCategories has set levels.
        If FoldNameSec = True Then SaveExeFiles()

    End Sub

    ''' <summary>
    ''' Writes MenuItems in the Title/Weight/Category_ format that LoadExeFiles parses, provided
    ''' nothing has blocked saving.
    ''' </summary>
    Public Sub SaveExeFiles()

        ' IsSaved is set when a load hit an error or a "/0/0" line, so writing is refused in those
        ' states, as it is during form loading and while a filter is active.
        If IsSaved = True Then Exit Sub
        If MainFormInstance._isLoading = True Then
            Exit Sub
        End If

        If IsFiltered = True Then Exit Sub

        Dim subFName0 As String = ""
        ' Pass 1 writes the Sub copy and pass 2 the main file. If writing stops between them, the
        ' next load finds a Sub copy ending in END and reads that instead.
        For i As Integer = 1 To 2
            Dim MainFName As String = StartTimeLogFolder & "\" & ExeFileStoreName

            If i = 1 Then
                MainFName = MainFName & "Sub"
                subFName0 = MainFName
            End If

            Dim ExeFileWriter As IO.StreamWriter = My.Computer.FileSystem.OpenTextFileWriter(MainFName, False, System.Text.Encoding.Unicode)
            ' The count includes placeholder slot 0. The loader ignores this line.
            ExeFileWriter.WriteLine("ExeFile :" & MenuItems.Length & " " & ExeFileVersion)
            For a As Integer = 1 To MenuItems.Length - 1

                Dim FolderN As Integer
                Dim FoldName As String
                FolderN = MenuItems(a).Level
                FoldName = SettingsInstance.CategoryNames(FolderN)

                ' Level indexes CategoryNames, so each level must be within that array's bounds.
                ExeFileWriter.WriteLine(MenuItems(a).Title & "/" & MenuItems(a).Weight & "/" & FoldName & "_")

            Next

            ExeFileWriter.WriteLine("END")
            ExeFileWriter.Close()
        Next
        ' The Sub copy is removed only after both files are closed.
        IO.File.Delete(subFName0)

    End Sub

    ''' <summary>
    ''' Bubble sort over slots 1 onward, leaving placeholder 0 in place. Each of the Length-1 passes
    ''' is full, with no early exit.
    ''' </summary>
    Public Sub SortExeFiles()

        For z As Integer = 1 To MenuItems.Length - 1
            Dim A1, A2, B1, B2 As String
            Dim Temp As AppState.MenuItem
            For i As Integer = 1 To MenuItems.Length - 1 - 1
                A1 = MenuItems(i).Title
                A2 = MenuItems(i).Path
                B1 = MenuItems(i + 1).Title
                B2 = MenuItems(i + 1).Path
                ' Items are ordered by lowercased file name without extension. Equal names are
                ' then ordered by lowercased full title, so "C:\x\a.exe" comes before "D:\a.exe".
                If A2.ToLower > B2.ToLower Then
                    Temp = MenuItems(i + 1)
                    MenuItems(i + 1) = MenuItems(i)
                    MenuItems(i) = Temp
                ElseIf A2.ToLower = B2.ToLower Then
                    If A1.ToLower > B1.ToLower Then
                        Temp = MenuItems(i + 1)
                        MenuItems(i + 1) = MenuItems(i)
                        MenuItems(i) = Temp
                    End If
                End If
            Next
        Next

    End Sub

    ''' <summary>
    ''' Rebuilds AlternateMenuItems from the file list. Files, folders and missing paths each get
    ''' different icons and flags; then OrganizeNormalFiles and LoadFileIcons run.
    ''' </summary>
    Public Sub LoadNormalFiles()

        '**************************************************************************
        '2.0.6.0-02.2017.07.24
        Dim MainFName As String = StartTimeLogFolder & "\" & NormalFileStoreName 'はファイル２つ、一つがどちらか迷う時に使用
        Dim MainFName0 As String = MainFName
        Dim b As String = MainFName
        Dim Subok As Boolean = False
        Dim SubFName As String = StartTimeLogFolder & "\" & NormalFileStoreName & "Sub"
        If IO.File.Exists(SubFName) Then
            Dim SsR As IO.StreamReader = My.Computer.FileSystem.OpenTextFileReader(SubFName, System.Text.Encoding.Unicode)
            Try
                Do
                    Dim Str As String = SsR.ReadLine.ToLower
                    If Str = "end" Then
                        b = SubFName
                        Subok = True
                        Exit Do
                    End If
                Loop
            Catch ex As Exception
            End Try
            SsR.Close()
        End If

        '**************************************************************************

        If IO.File.Exists(b) = False Then
            ShowInfoMessage(NormalFileStoreName & " が見つかりません")
            Exit Sub
        End If

        Dim ExeFileReader As IO.StreamReader = My.Computer.FileSystem.OpenTextFileReader(b, System.Text.Encoding.Unicode)


        Try
            Dim Line As String = ExeFileReader.ReadLine

            Dim FileS As Integer = 0
            ' Slot 0 has an empty title and the placeholder path. Its Title is included in the
            ' duplicate check below, but an empty line has already ended the loop.
            ReDim AlternateMenuItems(0)
            With AlternateMenuItems(0)
                .Title = ""
                .Path = "なし"
                .NormalBitmap = CType(EmptyBitmap.Clone, Bitmap)
            End With
            Do

                Line = ExeFileReader.ReadLine
                If Line = "" Then
                    Exit Do
                End If
                If Line.ToLower = "end" Then
                    Exit Do
                End If

                Dim IkkataSan As Boolean = False

                ' Unlike LoadExeFiles, this check starts at slot 0.
                For i As Integer = 0 To AlternateMenuItems.Length - 1
                    If Line = AlternateMenuItems(i).Title Then
                        IkkataSan = True
                    End If
                Next

                If Line = "なし" Then
                    IkkataSan = True
                End If

                If IkkataSan = False Then   '行頭さんカタ重複ないか？

                    Dim filename As String = IO.Path.GetFileName(Line)

                    Dim ParentFName As String = IO.Path.GetDirectoryName(Line)
                    Dim ParentFolder As String = IO.Path.GetFileName(ParentFName)

                    ' The three listed sample files, when stored under one of the named folders or
                    ' directly in the startup folder, are redirected to the copy in the startup
                    ' folder's files subfolder if that copy exists. Stored paths therefore follow
                    ' the application when it moves.
                    If ParentFolder = "起動時刻管理" Or ParentFolder = "Debug" Or ParentFName = Application.StartupPath Then
                        Dim flag As Boolean = False
                        If filename.ToLower = "sample2.png" Then flag = True
                        If filename.ToLower = "sample3.png" Then flag = True
                        If filename.ToLower = "音楽終了.wav" Then flag = True

                        '2020.04.08
                        If flag Then
                            Dim Psth As String = Application.StartupPath & "\使用Files\" & filename
                            If IO.File.Exists(Psth) = True Then
                                Line = Psth
                            End If
                        End If
                    End If

                    ' Existing files get a cloned path icon and a thumbnail, and are hidden
                    ' (IsVisible False).
                    If IO.File.Exists(Line) = True Then
                        FileS = FileS + 1
                        ReDim Preserve AlternateMenuItems(FileS)
                        With AlternateMenuItems(FileS)
                            .Title = Line
                            .Path = IO.Path.GetFileNameWithoutExtension(Line)
                            .Caption = IO.Path.GetExtension(Line)
                            .NormalBitmap = CType(MainFormInstance.GetPathIcon(Line).Clone, Bitmap)
                            .IsSelected = True
                            .IsVisible = False
                            MainFormInstance.CreateThumbnail(Line, .NormalBitmap)
                            .HoverBitmap = MainFormInstance.CreateTintedBitmap(.NormalBitmap, "file", FileS)
                        End With

                    ElseIf IO.Directory.Exists(Line) = True Then
                        ' Existing folders use a clone of the shared folder image and are visible,
                        ' with IsFolder set.
                        FileS = FileS + 1
                        ReDim Preserve AlternateMenuItems(FileS)
                        With AlternateMenuItems(FileS)
                            .Title = Line
                            .Path = IO.Path.GetFileNameWithoutExtension(Line)
                            .Caption = ""
                            .NormalBitmap = CType(Media.Assets.FolderImage.Clone, Bitmap)
                            .HoverBitmap = MainFormInstance.CreateTintedBitmap(.NormalBitmap, "folda", FileS)
                            .IsSelected = True
                            .IsVisible = True
                            .IsFolder = True

                        End With
                    Else

                        '1フォルダなし
                        FileS = FileS + 1
                        ' Missing paths are still kept, with IsSelected False, so they survive the
                        ' next save; LoadExeFiles also keeps missing programs.
                        ReDim Preserve AlternateMenuItems(FileS)

                        With AlternateMenuItems(FileS)
                            .Title = Line
                            .Path = IO.Path.GetFileNameWithoutExtension(Line)
                            .Caption = IO.Path.GetExtension(Line)
                            '2016.06.02
                            .NormalBitmap = CType(MissingIcon.Clone, Bitmap)
                            .HoverBitmap = CType(PressedIcon.Clone, Bitmap)
                            .IsSelected = False
                        End With
                    End If
                End If
            Loop

        Catch ex As Exception
            ' Unlike SaveExeFiles, SaveNormalFiles does not check IsSaved, so this flag does not
            ' stop the file list from being rewritten.
            IsSaved = True

        End Try
        ExeFileReader.Close()
        '2.0.6.0-02.2017.07.24
        If Subok = True Then
            '【注意】OpenTextFileReaderで、ジャスト開いてる状態で、IO.File.Deleteするのを避けるべし
            IO.File.Delete(MainFName0)
            IO.File.Move(b, MainFName0)
        End If
        '**************************************************************************

        MainFormInstance.OrganizeNormalFiles()
        ' Runs after the list is organized, so icons load for the final order.
        TimerInstance.LoadFileIcons()

    End Sub

    ''' <summary>
    ''' Writes one full path per line, after VerifySettingsDirectory, unless the form is loading or
    ''' a filter is active.
    ''' </summary>
    Public Sub SaveNormalFiles()

        MainFormInstance.VerifySettingsDirectory()

        If MainFormInstance._isLoading = True Then
            Exit Sub
        End If

        If IsFiltered = True Then Exit Sub

        Dim subFName0 As String = ""
        For i As Integer = 1 To 2
            Dim MainFName As String = StartTimeLogFolder & "\" & NormalFileStoreName

            If i = 1 Then
                MainFName = MainFName & "Sub"
                subFName0 = MainFName
            End If

            Dim ExeFileWriter As IO.StreamWriter = My.Computer.FileSystem.OpenTextFileWriter(MainFName, False, System.Text.Encoding.Unicode)
            ' The header count includes slot 0; LoadNormalFiles skips this line.
            ExeFileWriter.WriteLine("NormalFile :" & AlternateMenuItems.Length & " " & NormalFileVersion)
            For a As Integer = 1 To AlternateMenuItems.Length - 1
                ExeFileWriter.WriteLine(AlternateMenuItems(a).Title)
            Next
            ExeFileWriter.WriteLine("END")
            ExeFileWriter.Close()
        Next
        IO.File.Delete(subFName0)
    End Sub

    ''' <summary>
    ''' Bubble sort of slots 1 onward by lowercased extension, then file name, then full path. For
    ''' example, "z.png" comes before "a.txt" because ".png" &lt; ".txt". Any swap triggers
    ''' ResolveReferences afterwards.
    ''' </summary>
    Public Sub SortNormalFiles()

        Dim JikanFlag As Boolean = False
        '2015.07.29拡張子も考慮してます

        For z As Integer = 1 To AlternateMenuItems.Length - 1
            Dim A11, A12, A21, B11, B12, B21 As String
            Dim Temp As AppState.MenuItem
            For i As Integer = 1 To AlternateMenuItems.Length - 1 - 1
                '2020.03.03
                A11 = AlternateMenuItems(i).Title
                A12 = AlternateMenuItems(i).Path
                A21 = AlternateMenuItems(i).Caption

                B11 = AlternateMenuItems(i + 1).Title
                B12 = AlternateMenuItems(i + 1).Path
                B21 = AlternateMenuItems(i + 1).Caption

                If A21.ToLower > B21.ToLower Then    '2015.02.25 2020.01.03  .ToLowerを付けた
                    Temp = AlternateMenuItems(i + 1)
                    AlternateMenuItems(i + 1) = AlternateMenuItems(i)
                    AlternateMenuItems(i) = Temp
                    JikanFlag = True
                ElseIf A21.ToLower = B21.ToLower Then
                    If A12.ToLower > B12.ToLower Then
                        Temp = AlternateMenuItems(i + 1)
                        AlternateMenuItems(i + 1) = AlternateMenuItems(i)
                        AlternateMenuItems(i) = Temp
                        JikanFlag = True
                    ElseIf A12.ToLower = B12.ToLower Then
                        If A11.ToLower > B11.ToLower Then
                            Temp = AlternateMenuItems(i + 1)
                            AlternateMenuItems(i + 1) = AlternateMenuItems(i)
                            AlternateMenuItems(i) = Temp
                            JikanFlag = True
                        End If
                    End If
                End If
            Next
        Next

        ' ResolveReferences runs only when the order actually changed.
        If JikanFlag = True Then
            MainFormInstance.ResolveReferences()
        End If

    End Sub

    ''' <summary>
    ''' Rebuilds ScheduleRules from lines of the form "&lt;marker&gt; name", where the first
    ''' character is the 前 or 後 marker. A LABEL= line attaches a comment to the rule just added.
    ''' Finally CheckDuplicateNames runs and any complete Sub copy is promoted.
    ''' </summary>
    Public Sub LoadSwitchEntries()

        '***************************************************************************
        '2.0.0.0.150
        Dim MainFName As String = StartTimeLogFolder & "\" & SwitchFileStoreName 'はファイル２つ、一つがどちらか迷う時に使用
        Dim MainFName0 As String = MainFName
        Dim b As String = MainFName
        Dim Subok As Boolean = False
        Dim SubFName As String = StartTimeLogFolder & "\" & SwitchFileStoreName & "Sub"
        If IO.File.Exists(SubFName) Then
            Dim SsR As IO.StreamReader = My.Computer.FileSystem.OpenTextFileReader(SubFName, System.Text.Encoding.Unicode)
            Try
                Do
                    Dim Str As String = SsR.ReadLine.ToLower
                    If Str = "end" Then
                        b = SubFName
                        Subok = True
                        Exit Do
                    End If
                Loop
            Catch ex As Exception
            End Try
            SsR.Close()
        End If

        '*********************************************************************


        If IO.File.Exists(b) = False Then
            ShowInfoMessage(SwitchFileStoreName & " が見つかりません")
            Exit Sub
        End If

        Dim ExeFileReader As IO.StreamReader = My.Computer.FileSystem.OpenTextFileReader(b, System.Text.Encoding.Unicode)

        Try
            Dim Line As String = ExeFileReader.ReadLine

            Dim FileS As Integer = 1
            ' Slots 0 and 1 are placeholders. SaveSwitchEntries starts writing at 2, and slot 1
            ' (empty name, inactive) also takes part in the duplicate check.
            ReDim ScheduleRules(1)
            ScheduleRules(0).Name = ""
            ScheduleRules(0).IsActive = True
            ScheduleRules(1).Name = ""
            ScheduleRules(1).IsActive = False
            ScheduleRules(1).RetryLimit = 0
            ScheduleRules(1).Message = ""
            ScheduleRules(1).Comment = ""

            Do

                Line = ExeFileReader.ReadLine
                If Line = "" Then
                    Exit Do
                End If
                If Line.ToLower = "end" Then
                    Exit Do
                End If

                '2016.06.20新たに追加
                If Len(Line) >= 7 Then
                    ' A LABEL line sets Comment on the most recently added rule,
                    ' ScheduleRules(FileS). If the rule before it was skipped as a duplicate, the
                    ' label goes to the rule added earlier, or to placeholder slot 1.
                    If Mid(Line, 1, 6) = "LABEL=" Then
                        Dim S As String = Mid(Line, 7, Len(Line) - 6)
                        ' Labels are cut to 10 characters: "LABEL=abcdefghijkl" stores
                        ' "abcdefghij".
                        If Len(S) >= 10 Then
                            S = Mid(S, 1, 10)
                        End If
                        ScheduleRules(FileS).Comment = S
                        Continue Do
                    End If
                End If

                Dim IkkataSan As Boolean = False
                ' For "前 Backup", Zen_Go is "前" and ToSen is "Backup"; the second character, the
                ' space, is dropped.
                Dim Zen_Go As String = Mid(Line, 1, 1)
                Dim ToSen As String = Mid(Line, 3, Len(Line) - 2)

                ' A rule is a duplicate only if both its name and its marker match. "前" is
                ' compared against active rules and "後" against inactive ones.
                For i As Integer = 1 To ScheduleRules.Length - 1

                    If Zen_Go = "前" And ScheduleRules(i).IsActive = True Then
                        If ToSen = ScheduleRules(i).Name Then
                            IkkataSan = True
                        End If
                    ElseIf Zen_Go = "後" And ScheduleRules(i).IsActive = False Then
                        If ToSen = ScheduleRules(i).Name Then

                            IkkataSan = True
                        End If

                    End If
                Next

                If Line = "なし" Then
                    IkkataSan = True
                End If

                If Line = "なし" Then
                    IkkataSan = True
                End If

                ' Any first character other than "前" produces an inactive rule.
                If IkkataSan = False Then   '行頭さんカタ重複ないか？
                    FileS = FileS + 1
                    ReDim Preserve ScheduleRules(FileS)
                    ScheduleRules(FileS).Name = ToSen
                    If Zen_Go = "前" Then
                        ScheduleRules(FileS).IsActive = True
                    Else
                        ScheduleRules(FileS).IsActive = False
                    End If
                    ScheduleRules(FileS).RetryLimit = 0
                    ScheduleRules(FileS).Message = ""
                    ScheduleRules(FileS).Comment = ""

                End If

            Loop

        Catch ex As Exception
            IsSaved = True

        End Try
        ExeFileReader.Close()

        ' Runs on the list as loaded, before the Sub copy is promoted.
        MainFormInstance.CheckDuplicateNames()

        If Subok = True Then
            '【注意】OpenTextFileReaderで、ジャスト開いてる状態で、IO.File.Deleteするのを避けるべし
            IO.File.Delete(MainFName0)
            IO.File.Move(b, MainFName0)
        End If

    End Sub

    ''' <summary>
    ''' Writes each rule from slot 2 on as a marker line, followed by a LABEL= line when it has a
    ''' comment, using the same Sub-then-main scheme.
    ''' </summary>
    Public Sub SaveSwitchEntries()

        If IsFiltered = True Then Exit Sub

        MainFormInstance.VerifySettingsDirectory()

        Dim subFName0 As String = ""
        For i As Integer = 1 To 2
            Dim MainFName As String = StartTimeLogFolder & "\" & SwitchFileStoreName

            If i = 1 Then
                MainFName = MainFName & "Sub"
                subFName0 = MainFName
            End If

            Dim ExeFileWriter As IO.StreamWriter = My.Computer.FileSystem.OpenTextFileWriter(MainFName, False, System.Text.Encoding.Unicode)
            ExeFileWriter.WriteLine("SwitchFile :" & ScheduleRules.Length & " " & SwitchFileVersion)
            ' Starting at 2 leaves out both placeholders, which the loader recreates.
            For a As Integer = 2 To ScheduleRules.Length - 1
                Dim A1 As String = ScheduleRules(a).Name
                Dim A2 As String
                If ScheduleRules(a).IsActive = True Then
                    A2 = "前 "
                Else
                    A2 = "後 "
                End If

                ExeFileWriter.WriteLine(A2 & A1)

                Dim fukuin As String = ScheduleRules(a).Comment
                ' Empty comments produce no LABEL line, so they read back as "".
                If fukuin <> "" Then
                    ExeFileWriter.WriteLine("LABEL=" & fukuin)
                End If

            Next
            ExeFileWriter.WriteLine("END")
            ExeFileWriter.Close()
        Next
        IO.File.Delete(subFName0)

    End Sub

    ''' <summary>
    ''' Bubble sort from slot 1 by lowercased name; for equal names, active rules come before
    ''' inactive ones. Slot 1's empty name is less than any non-empty name, so it stays first among
    ''' the sorted slots.
    ''' </summary>
    Public Sub SortSwitchEntries()

        For z As Integer = 1 To ScheduleRules.Length - 1
            Dim A1, A2 As String
            Dim Temp As AppState.ScheduleRule
            For i As Integer = 1 To ScheduleRules.Length - 1 - 1
                A1 = ScheduleRules(i).Name
                A2 = ScheduleRules(i + 1).Name
                If A1.ToLower > A2.ToLower Then
                    Temp = ScheduleRules(i + 1)
                    ScheduleRules(i + 1) = ScheduleRules(i)
                    ScheduleRules(i) = Temp
                ElseIf A1.ToLower = A2.ToLower Then
                    ' For equal names, swapping only when the later rule is active and the earlier
                    ' one inactive moves "前" rules ahead.
                    If ScheduleRules(i + 1).IsActive = True And ScheduleRules(i).IsActive = False Then    '.ToLowerを付けた2020.01.2
                        Temp = ScheduleRules(i + 1)
                        ScheduleRules(i + 1) = ScheduleRules(i)
                        ScheduleRules(i) = Temp
                    End If
                End If
            Next
        Next

    End Sub

    ''' <summary>
    ''' Rebuilds SelectedEntries from 13-line records. Each record's stored indices are resolved
    ''' into the already-loaded program, file and rule lists, and each entry is then passed through
    ''' the form so that its time and display text are computed.
    ''' </summary>
    Public Sub LoadRecords()

        '*******************************************************************
        '2.0.8.1
        Dim MainFName As String = StartTimeLogFolder & "\" & RecordFileStoreName 'はファイル２つ、一つがどちらか迷う時に使用
        Dim MainFName0 As String = MainFName
        Dim b As String = MainFName
        Dim Subok As Boolean = False
        Dim DefaultFlag As Boolean
        Dim SubFName As String = StartTimeLogFolder & "\" & RecordFileStoreName & "Sub"
        If IO.File.Exists(SubFName) Then
            Dim SsR As IO.StreamReader = My.Computer.FileSystem.OpenTextFileReader(SubFName, System.Text.Encoding.Unicode)
            Try
                Do
                    Dim Str As String = SsR.ReadLine.ToLower
                    If Str = "end" Then
                        b = SubFName
                        Subok = True
                        Exit Do
                    End If
                Loop
            Catch ex As Exception
            End Try
            SsR.Close()
        End If
        '*********************************************************************

        If IO.File.Exists(b) = False Then
            ShowInfoMessage(RecordFileStoreName & " が見つかりません")
            Exit Sub
        End If

        Dim ExeFileReader As IO.StreamReader = My.Computer.FileSystem.OpenTextFileReader(b, System.Text.Encoding.Unicode)


        Try
            ' The header line is skipped; the record count in it is not used.
            Dim Line As String = ExeFileReader.ReadLine
            Dim Y As Integer
            Dim Li As String
            Dim RecordS As Integer = 0
            Do

                Dim RecordN As Integer = RecordS

                Line = ExeFileReader.ReadLine
                ' This is the record's "index  title" line, used only to detect END. The title is
                ' rebuilt from MenuItems. At end of file Line is Nothing, ToLower throws, and the
                ' Catch sets IsSaved.
                If Line.ToLower = "end" Then
                    Exit Do
                End If

                ' The next 12 lines are read in the order SaveRecords writes them, and are
                ' converted from text by implicit conversion ("True"/"False" for Boolean fields,
                ' digits for Integer fields).
                Dim A11 As Boolean = ExeFileReader.ReadLine
                Dim A01, A02, A03, A04 As Integer
                A01 = ExeFileReader.ReadLine
                A02 = ExeFileReader.ReadLine
                A03 = ExeFileReader.ReadLine
                A04 = ExeFileReader.ReadLine
                Li = ExeFileReader.ReadLine
                Dim D1, D2 As Integer
                D2 = 0
                Y = 0
                D1 = 0
                Dim B01, B02, B03 As Integer
                B01 = ExeFileReader.ReadLine
                B02 = ExeFileReader.ReadLine
                B03 = ExeFileReader.ReadLine
                Dim B11 As String
                B11 = ExeFileReader.ReadLine
                Dim B12, B13 As Boolean
                B12 = ExeFileReader.ReadLine
                B13 = ExeFileReader.ReadLine

                ' An index at or past the end of its list is reset (slot 0, or slot 1 for the
                ' second rule index) and IsSaved is set. Negative values are not checked.
                If A01 >= MenuItems.Length Then
                    A01 = 0
                    IsSaved = True
                End If

                If A02 >= AlternateMenuItems.Length Then
                    A02 = 0
                    IsSaved = True
                End If

                If A03 >= ScheduleRules.Length Then
                    A03 = 0
                    IsSaved = True
                End If
                If A04 >= ScheduleRules.Length Then
                    A04 = 1
                    IsSaved = True
                End If

                ' A line such as "03/15/07" gives Y=3, D1=15, D2=7. A line of four characters or
                ' fewer is read entirely as D2.
                If Len(Li) > 4 Then
                    Y = Val(Mid(Li, 1, 2))
                    D1 = Val(Mid(Li, 4, 2))
                    D2 = Val(Mid(Li, 7, 2))
                Else
                    D2 = Val(Li)
                End If


                ' The array grows by one per record, so after a record is read its index equals
                ' the record's position.
                ReDim Preserve SelectedEntries(RecordS)
                With SelectedEntries(RecordS)

                    .IsDefault = A11
                    .Width = A01
                    .Height = A02
                    .PositionX = A03
                    .PositionY = A04
                    .AlphaLevel = D2
                    .UsageCount = B01
                    .Rank = B02
                    .SortIndex = B03
                    .HotkeyText = B11
                    .IsPinned = B12
                    .IsStartup = B13
                    .Position = Y
                    .RunDuration = D1

                    ' These class-level fields are left holding the indices of the last record
                    ' read.
                    ClickCount = A01
                    DragStartX = A02
                    ReadyCount = A03
                    ReadCount = A04


                    With SelectedEntries(RecordN)

                        ' MenuItems supplies the program title and name, AlternateMenuItems the
                        ' file title and name, and the two rule indices supply names and comments.
                        .Arguments = MenuItems(ClickCount).Title
                        .Title = MenuItems(ClickCount).Path

                        .WorkingFolder = AlternateMenuItems(DragStartX).Title
                        .Path = AlternateMenuItems(DragStartX).Path

                        .PositionX = ReadyCount
                        .IconFilePath = ScheduleRules(ReadyCount).Name

                        .PositionY = ReadCount
                        .Category = ScheduleRules(ReadCount).Name

                        .Description = ScheduleRules(ReadyCount).Comment
                        .Label = ScheduleRules(ReadCount).Comment

                        .IconImage = CType(MenuItems(ClickCount).NormalBitmap.Clone, Bitmap)
                        .ThumbnailImage = CType(AlternateMenuItems(DragStartX).NormalBitmap.Clone, Bitmap)
                        ' Starts hidden. It becomes visible (and IsDefault is cleared) only when
                        ' both the program and file references are non-empty but neither exists on
                        ' disk.
                        .IsHiddenEntry = True
                        '2018.09.08
                        '除外
                        Dim A As String = .Arguments
                        Dim B1 As String = .WorkingFolder
                        If System.IO.File.Exists(.Arguments) = False Then
                            If System.IO.File.Exists(.WorkingFolder) = False And System.IO.Directory.Exists(.WorkingFolder) = False Then
                                If A <> "" And B1 <> "" Then
                                    .IsHiddenEntry = False
                                    .IsDefault = False
                                End If
                            End If
                        End If
                        If .IconFilePath = "" And .Category = "" Then
                            '二つフォーカス部分が両方ともない時
                        Else

                            If A = "" And B1 = "" Then
                                .IsHiddenEntry = True
                            End If
                        End If

                        ' IsRecord is True exactly when the referenced file entry is an existing
                        ' directory.
                        If System.IO.Directory.Exists(B1) = True Then
                            .IsRecord = True
                        Else
                            .IsRecord = False
                        End If


                    End With


                    RecordS += 1

                End With

            Loop

        Catch ex As Exception
            IsSaved = True

        End Try
        ' Runs after all records are read and before BuildDisplayLabels uses them.
        TimerInstance.EnsureBrowserEntry("ない時")
        ExeFileReader.Close()
        TimerInstance.BuildDisplayLabels()

        If Subok = True Then
            '【注意】OpenTextFileReaderで、ジャスト開いてる状態で、IO.File.Deleteするのを避けるべし
            IO.File.Delete(MainFName0)
            IO.File.Move(b, MainFName0)
        End If

        MainFormInstance.RefreshSchedule3()


        '2020.05.02

        For i As Integer = 0 To SelectedEntries.Length - 1
            ' For each entry, its values are pushed into the form, the time is set and the display
            ' refreshed, and the text the form produces is stored back as SourcePath and
            ' TargetPath. The order matters because SetTime and RefreshDisplay work on
            ' CurrentIndex.
            With SelectedEntries(i)
                MainFormInstance.ExtraFirst = .Position
                MainFormInstance.Day = .RunDuration
                OpenCount = .AlphaLevel
                ' UsageCount, Rank and SortIndex form an h:m:s string; for example, 7, 5 and 0
                ' give "7:5:0", which CDate reads as 07:05:00.
                LastOpenedTime = CDate(.UsageCount & ":" & .Rank & ":" & .SortIndex)
                MainFormInstance.ComboBox4.SelectedIndex = .AlphaLevel
                MainFormInstance.CurrentIndex = i
                ' IsDefault is saved here and written back after SetTime and RefreshDisplay, so
                ' the value read from the file is what remains.
                Dim flag As Boolean = .IsDefault
                Call MainFormInstance.SetTime(LastOpenedTime)

                MainFormInstance.CurrentIndex = i
                MainFormInstance.RefreshDisplay()
                .IsDefault = flag
                SelectedEntries(i).SourcePath = MainFormInstance.AuxText
                SelectedEntries(i).TargetPath = MainFormInstance.AuxTitle
            End With
        Next

        ' Starts with the identity order (HeightValue i at position i); ReorderRecords reads it as
        ' a map from a new position to an old index.
        ReDim WindowBoundsList(SelectedEntries.Length - 1)
        For i As Integer = 0 To SelectedEntries.Length - 1
            WindowBoundsList(i).HeightValue = i
        Next
        Dim CrossCount As Integer = -1
        ' Entries with IsStartup are copied into BackupEntries in list order. If none have it,
        ' BackupEntries is not resized here and keeps its previous contents.
        For i As Integer = 0 To SelectedEntries.Length - 1
            Dim ea As Boolean = SelectedEntries(i).IsStartup
            If ea = True Then
                CrossCount = CrossCount + 1
                ReDim Preserve BackupEntries(CrossCount)
                BackupEntries(CrossCount) = SelectedEntries(i)
            End If
        Next

        SettingsInstance.ResolveItemLinks()
        MainFormInstance.UpdateTrackFlags()

        DefaultFlag = SelectedEntries(0).IsDefault

    End Sub

    ''' <summary>
    ''' Writes every entry in the 13-line layout LoadRecords reads back, using the Sub-then-main
    ''' scheme, and then calls RefreshItemState.
    ''' </summary>
    Public Sub SaveRecords()

        If IsFiltered = True Then Exit Sub

        MainFormInstance.VerifySettingsDirectory()
        Dim Kensa As String
        Dim Kensa0 As String = ""
        Kensa = StartTimeLogFolder & "\" & RecordFileStoreName
        For i As Integer = 1 To 2
            Kensa = StartTimeLogFolder & "\" & RecordFileStoreName
            If i = 1 Then
                Kensa = Kensa & "Sub"
                Kensa0 = Kensa
            End If

            Dim ExeFileWriter As IO.StreamWriter = My.Computer.FileSystem.OpenTextFileWriter(Kensa, False, System.Text.Encoding.Unicode)
            ExeFileWriter.WriteLine("RecordFile :" & SelectedEntries.Length & " " & RecordFileVersion)
            For i22 As Integer = 0 To SelectedEntries.Length - 1

                With SelectedEntries(i22)

                    ' Only the record's index and Title are written here, and the loader reads
                    ' this line only to detect END.
                    Dim B01 As String = i22 & "  " & .Title
                    ExeFileWriter.WriteLine(B01)

                    Dim A11 As Boolean = .IsDefault
                    ExeFileWriter.WriteLine(A11)

                    Dim A05 As Integer = .Width
                    ExeFileWriter.WriteLine(A05)
                    Dim A06 As Integer = .Height
                    ExeFileWriter.WriteLine(A06)
                    Dim A01 As Integer = .PositionX
                    ExeFileWriter.WriteLine(A01)
                    Dim A02 As Integer = .PositionY
                    ExeFileWriter.WriteLine(A02)

                    ' Each value is padded and then cut to two digits, so 5 is written as "05" and
                    ' 123 as "23"; values above 99 do not read back unchanged.
                    Dim kLt0 As Integer = .AlphaLevel
                    Dim DK98 As Integer = .Position
                    Dim kld As Integer = .RunDuration

                    '表示する時は
                    '00/00/00
                    'と表示するようにする　2015.02.25
                    Dim B11 As String = Right("00" & DK98, 2) & "/" & Right("00" & kld, 2) & "/" & Right("00" & kLt0, 2)
                    ExeFileWriter.WriteLine(B11)

                    ' Written as three separate lines; LoadRecords rejoins them into the h:m:s
                    ' time.
                    Dim A07 As Integer = .UsageCount
                    ExeFileWriter.WriteLine(A07)
                    Dim A08 As Integer = .Rank
                    ExeFileWriter.WriteLine(A08)
                    Dim A09 As Integer = .SortIndex
                    ExeFileWriter.WriteLine(A09)

                    Dim B12 As String = .HotkeyText
                    ExeFileWriter.WriteLine(B12)
                    Dim B13 As Boolean = .IsPinned
                    ExeFileWriter.WriteLine(B13)

                    Dim B14 As Boolean = .IsStartup
                    ExeFileWriter.WriteLine(B14)
                End With
            Next
            ExeFileWriter.WriteLine("END")
            ExeFileWriter.Close()
        Next
        ' The Sub copy is deleted once both writes have closed.
        IO.File.Delete(Kensa0)

        '2016.08.13更新されてる時に更新する
        TimerInstance.RefreshItemState()
    End Sub

    ''' <summary>
    ''' Puts SelectedEntries into the order given by WindowBoundsList and keeps SelectedRow on the
    ''' same entry it pointed to before.
    ''' </summary>
    Public Sub ReorderRecords()

        Dim OldSampleCount As Integer = SampleCount
        Dim NewRow As Integer = SelectedRow
        ' SampleCount is 4 only while the display labels are rebuilt for the reorder, and is
        ' restored before ApplySortMode.
        SampleCount = 4
        TimerInstance.BuildDisplayLabels()
        Dim LastNo As Integer = SelectedEntries.Length - 1
        Dim NewList(LastNo) As AppState.ProgramEntry
        Dim SelectedEntry As AppState.ProgramEntry = SelectedEntries(SelectedRow)
        ' Position i takes the entry at old index WindowBoundsList(i).HeightValue. For example,
        ' with {2,0,1} and SelectedRow 0, the new list is entries 2, 0 and 1, and NewRow becomes
        ' 1.
        For i As Integer = 0 To LastNo
            Dim OldNo As Integer = WindowBoundsList(i).HeightValue
            NewList(i) = SelectedEntries(OldNo)
            If OldNo = SelectedRow Then
                NewRow = i
            End If
        Next

        ' The array is replaced with a clone of the new list before the sort order and labels are
        ' rebuilt from it.
        SelectedEntries = CType(NewList.Clone, AppState.ProgramEntry())
        TimerInstance.RebuildSortOrder()
        TimerInstance.BuildDisplayLabels()
        SampleCount = OldSampleCount
        TimerInstance.ApplySortMode()
        ' SelectedRow is set last, so it points to the selected entry's new position.
        SelectedRow = NewRow

    End Sub


End Class

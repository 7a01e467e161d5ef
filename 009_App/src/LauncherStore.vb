' Loads and saves four shared lists (programs, files, switch entries and execution records) as
' Unicode text files in AppRootFolder. Each file has a header line, one entry per line or per
' fixed group of lines, and a closing END line. Each Save writes a "Sub" copy first, then the main
' file, then deletes the copy. Each Load prefers a "Sub" copy that reached its END line, then
' renames it over the main file. Records hold indexes into the other three lists, so
' LoadRecordList needs those lists loaded first, and parse problems set the shared IsBusy flag.
Option Strict Off
Option Explicit On

Imports System.IO

Public Class LauncherStore
    ''' <summary>
    ''' Each version string is written after the entry count on the header line of its file. The
    ''' loaders read that first line and discard it, so the value is never compared on load.
    ''' </summary>
    Public ExeFileVersion As String = "_Version1.130_20/03/07"
    Public NormalFileVersion As String = "_Version1.100_19/02/01"

    Public SwitchFileVersion As String = "_Version1.120_18/09/25"
    Public RecordFileVersion As String = "_Version1.100_19/03/24"

    ''' <summary>
    ''' Rebuilds ProgramItems from the program list file, keeping slot 0 as a placeholder.
    ''' Old-format lines, which have no trailing "_", make it rewrite the file in the current format
    ''' and refresh viewer kinds on the main form.
    ''' </summary>
    Public Sub LoadExeList()

        Dim myProdPath2 As String = AppRootFolder & "\" & ExeFileDataName
        Dim beforemyProdPath2 As String = myProdPath2

        Dim j As Boolean = False
        Dim SubFilePath As String = AppRootFolder & "\" & ExeFileDataName & "Sub"
        ' A "Sub" copy exists only if a save stopped between its two writes. It is used only when
        ' it contains a line reading "end" in any case, which proves it was written to the end.
        If IO.File.Exists(SubFilePath) Then
            Dim sr As StreamReader = My.Computer.FileSystem.OpenTextFileReader(SubFilePath, System.Text.Encoding.Unicode)
            Dim s As String
            Try
                Do
                    ' When the copy has no "end" line, ReadLine returns Nothing at end of file.
                    ' ToLower then throws, the empty Catch ends the scan, and j stays False, so
                    ' the main file is read.
                    s = sr.ReadLine.ToLower
                    If s = "end" Then
                        myProdPath2 = SubFilePath
                        j = True
                        Exit Do
                    End If
                Loop
            Catch ex As Exception
            End Try
            sr.Close()
        End If

        ' When neither file is usable the method returns without touching ProgramItems, so the
        ' previous list stays in memory.
        If IO.File.Exists(myProdPath2) = False Then
            Call ShowMessage(ExeFileDataName & " が見つかりません")
            Exit Sub
        End If

        Dim sr2 As StreamReader = My.Computer.FileSystem.OpenTextFileReader(myProdPath2, System.Text.Encoding.Unicode)

        Dim g_CleanReWrite As Boolean = True


        Try
            ' The first line is the header written by SaveExeList, and it is not parsed.
            Dim s As String = sr2.ReadLine
            Dim myCount As Integer = 0

            ' Slot 0 is the "none" choice. The loops below start at 1, so it is never treated as a
            ' real program.
            ReDim ProgramItems(0)
            With ProgramItems(0)
                .DisplayName = "なし"
                .Icon = PlaceholderBitmap
                .Height = 1
            End With

            Do
                s = sr2.ReadLine
                ' Either a blank line or END stops the read, so a blank line in the middle drops
                ' every entry after it.
                If s = "" Then Exit Do
                If s.ToLower = "end" Then Exit Do

                Dim jj As Integer = 0
                Dim mykey As String = ""

                ' A line ending in "/0/0" stops the load at once with IsBusy set. The rewrite and
                ' the Sub rename below are skipped, and SaveExeList later refuses to write.
                If Len(s) > 5 Then
                    Dim check As String = Right(s, 4)
                    If check = "/0/0" Then
                        IsBusy = True
                        sr2.Close()
                        Exit Sub
                    End If

                End If

                ' The trailing "_" marks the current format written by SaveExeList,
                ' "FileName/Width/CatalogName_". Finding one clears the rewrite flag.
                Dim check2 As String = Mid(s, Len(s), 1).ToLower
                If check2 = "_" Then
                    g_CleanReWrite = False
                    s = Mid(s, 1, Len(s) - 1)
                    ' Scans right to left from the second-to-last character and stops at the first
                    ' "/" or at a lowercase "e" directly followed by "/". At a "/" the text after it
                    ' becomes the catalog key and the line is cut before it. For example,
                    ' "C:\a.exe/2/Ab" gives the key "Ab" and leaves "C:\a.exe/2".
                    For i As Integer = Len(s) - 1 To 1 Step -1
                        check2 = Mid(s, i, 1)
                        If check2 = "e" And Mid(s, i + 1, 1) = "/" Then
                            s = Mid(s, 1, i)
                            i = 0
                        ElseIf check2 = "/" Then
                            mykey = Mid(s, i + 1, Len(s) - i + 1 - 1)
                            s = Mid(s, 1, i - 1)
                            i = 0
                        End If
                    Next

                    ' The catalog name becomes an index stored as Height. A name that is not found
                    ' gives 1, as SearchArrayForExes shows.
                    jj = SearchArrayForExes(mykey)

                End If


                Dim fileKind As Integer = 0

                ' Strips the "/kind" suffix that still follows the path. A path that already ends
                ' in "e", as in ".exe", keeps kind 0. From "C:\a.exe/2" the scan meets "/" first,
                ' so fileKind becomes Val("2") = 2 and s becomes "C:\a.exe".
                Dim mystring2 As String = Mid(s, Len(s), 1).ToLower
                If mystring2 = "e" Then
                Else

                    For i As Integer = Len(s) To 1 Step -1
                        mystring2 = Mid(s, i, 1)
                        If mystring2 = "e" Then
                            s = Mid(s, 1, i)
                            i = 0
                        ElseIf mystring2 = "/" Then
                            mystring2 = Mid(s, i + 1, Len(s) - i + 1 - 1)
                            fileKind = Val(mystring2)
                            s = Mid(s, 1, i - 1)
                            i = 0
                        End If
                    Next

                End If

                ' Duplicates are matched by exact, case-sensitive path against entries 1 and up,
                ' so a repeated path keeps only its first occurrence.
                Dim s_1 As Boolean = False
                For n As Integer = 1 To ProgramItems.Length - 1
                    If s = ProgramItems(n).FileName Then
                        s_1 = True
                    End If
                Next
                If s = "なし" Then s_1 = True

                If s_1 = False Then
                    myCount = myCount + 1
                    ReDim Preserve ProgramItems(myCount)
                    With ProgramItems(myCount)
                        .FileName = s
                        ' Path holds the extension, not the folder. Width holds the kind and
                        ' Height the catalog index, and SaveExeList writes them back in that
                        ' order.
                        .DisplayName = System.IO.Path.GetFileNameWithoutExtension(s)
                        .Path = System.IO.Path.GetExtension(s)
                        .Width = fileKind
                        .Height = jj

                        ' A missing program is kept in the list and only marked inactive, so the
                        ' records that point at it by index stay valid.
                        If System.IO.File.Exists(s) = True Then
                            .IsActive = True
                        Else
                            .IsActive = False
                        End If

                    End With
                End If

            Loop


        Catch ex As Exception
            ' Any read or parse failure keeps what was loaded so far and sets IsBusy. That also
            ' stops the SaveExeList call below from overwriting the file.
            IsBusy = True
        End Try

        sr2.Close()

        ' Even when "_" lines were read, the list is rewritten if every entry shares one Height
        ' value. This reads the last slot, which is the placeholder when no entry loaded.
        Dim w1 As Boolean = False
        Dim kk As Integer = ProgramItems(ProgramItems.Length - 1).Height
        For i As Integer = 1 To ProgramItems.Length - 1
            Dim l As Integer = ProgramItems(i).Height
            If kk <> l Then
                w1 = True
            End If
        Next
        If w1 = False Then
            g_CleanReWrite = True
        End If

        ' The rewrite runs for old-format files, and also when every entry has the same catalog
        ' index, as the comment above explains.
        If g_CleanReWrite Then
            Call My.Forms.MainForm.AssignViewerKinds()

        End If

        ' Replaces the main file with the complete "Sub" copy so that the next load reads it
        ' directly. This must come before SaveExeList, which writes its own "Sub" copy again.
        If j = True Then
            System.IO.File.Delete(beforemyProdPath2)
            System.IO.File.Move(myProdPath2, beforemyProdPath2)
        End If


        If g_CleanReWrite Then

            Call SaveExeList()

        End If

    End Sub

    ''' <summary>
    ''' Writes ProgramItems to the "Sub" file on the first pass and to the main file on the second
    ''' pass, then deletes the "Sub" file. An interruption therefore always leaves one complete
    ''' copy.
    ''' </summary>
    Public Sub SaveExeList()

        ' IsBusy means the last load was incomplete or faulty, so saving now would replace the
        ' file with a partial list.
        If IsBusy Then Exit Sub

        Dim myfilepath2 As String = ""

        For kk As Integer = 1 To 2

            Dim myfilepath As String = AppRootFolder & "\" & ExeFileDataName
            If kk = 1 Then
                myfilepath = myfilepath & "Sub"
                myfilepath2 = myfilepath
            End If

            Dim sw As StreamWriter = My.Computer.FileSystem.OpenTextFileWriter(myfilepath, False, System.Text.Encoding.Unicode)
            ' The count includes slot 0, so it is one more than the number of entry lines written.
            sw.WriteLine("ExeFile :" & ProgramItems.Length & " " & ExeFileVersion)

            For i As Integer = 1 To ProgramItems.Length - 1
                Dim bordorKind As Integer = ProgramItems(i).Height
                ' Height is used as an index into Catalog.Names. A load followed by a save keeps
                ' the catalog name as long as the names are unique.
                Dim bordorKindS As String = Catalog.Names(bordorKind)
                sw.WriteLine(ProgramItems(i).FileName & "/" & ProgramItems(i).Width & "/" & bordorKindS & "_")
            Next
            sw.WriteLine("END")

            sw.Close()
        Next

        ' The "Sub" copy is removed only after the main file has been closed, so it can only
        ' survive a write that was interrupted.
        System.IO.File.Delete(myfilepath2)

    End Sub

    ''' <summary>
    ''' Bubble sort of entries 1 and up, case-insensitive by DisplayName and then by FileName. Slot
    ''' 0 stays in place. There are Length-1 passes, which is enough for every item to reach its
    ''' place.
    ''' </summary>
    Public Sub SortExeList()
        For i As Integer = 1 To ProgramItems.Length - 1
            For j As Integer = 1 To ProgramItems.Length - 1 - 1
                Dim s1 As String
                Dim s2 As String
                s1 = ProgramItems(j).FileName
                s2 = ProgramItems(j).DisplayName
                Dim ss1 As String = ProgramItems(j + 1).FileName
                Dim ss2 As String = ProgramItems(j + 1).DisplayName

                ' The String comparison follows the project's Option Compare. For "b" against "A",
                ' "b" <= "a" is False, so the two entries swap.
                If s2.ToLower <= ss2.ToLower Then
                Else
                    Dim cw As FileItem = ProgramItems(j + 1)
                    ProgramItems(j + 1) = ProgramItems(j)
                    ProgramItems(j) = cw
                    ' After a swap the tie check is skipped. The pair is no longer equal by name,
                    ' so it is not needed.
                    GoTo j
                End If

                ' Equal display names, such as two "setup" programs in different folders, are
                ' ordered by their full path.
                If s2.ToLower = ss2.ToLower Then
                    If s1.ToLower <= ss1.ToLower Then
                    Else
                        Dim cw As FileItem = ProgramItems(j + 1)
                        ProgramItems(j + 1) = ProgramItems(j)
                        ProgramItems(j) = cw
                    End If
                End If

j:
            Next
        Next
    End Sub

    ''' <summary>
    ''' Rebuilds FileItems from the plain file list, one path per line. Existing files, folders and
    ''' missing paths are each kept, with different flags. This load never rewrites the file.
    ''' </summary>
    Public Sub LoadNormalList()

        Dim myProdPath2 As String = AppRootFolder & "\" & NormalFileDataName
        Dim beforemyProdPath2 As String = myProdPath2

        Dim j As Boolean = False
        Dim SubFilePath As String = AppRootFolder & "\" & NormalFileDataName & "Sub"
        If IO.File.Exists(SubFilePath) Then
            Dim sr As StreamReader = My.Computer.FileSystem.OpenTextFileReader(SubFilePath, System.Text.Encoding.Unicode)
            Dim s As String
            Try
                Do
                    s = sr.ReadLine.ToLower
                    If s = "end" Then
                        myProdPath2 = SubFilePath
                        j = True
                        Exit Do
                    End If
                Loop
            Catch ex As Exception
            End Try
            sr.Close()
        End If

        If IO.File.Exists(myProdPath2) = False Then
            Call ShowMessage(NormalFileDataName & " が見つかりません")
            Exit Sub
        End If

        Dim sr2 As StreamReader = My.Computer.FileSystem.OpenTextFileReader(myProdPath2, System.Text.Encoding.Unicode)

        Try
            Dim s As String = sr2.ReadLine
            Dim myCount As Integer = 0

            ' Slot 0 has an empty FileName and gets its own clone of the placeholder bitmap, so
            ' the shared bitmap is not tied to this list.
            ReDim FileItems(0)
            With FileItems(0)
                .FileName = ""
                .DisplayName = "なし"
                .Icon = CType(PlaceholderBitmap.Clone, Bitmap)
            End With

            Do

                s = sr2.ReadLine
                If s = "" Then Exit Do
                If s.ToLower = "end" Then Exit Do

                Dim e As Boolean = False
                ' This check also covers slot 0, but an empty line has already ended the loop, so
                ' that slot never matches.
                For n As Integer = 0 To FileItems.Length - 1
                    If s = FileItems(n).FileName Then
                        e = True
                    End If
                Next
                If s = "なし" Then e = True

                If e = False Then

                    Dim mts As String
                    Dim nms As String
                    mts = System.IO.Path.GetFileName(s)
                    nms = System.IO.Path.GetDirectoryName(s)
                    Dim mts2 As String = System.IO.Path.GetFileName(nms)

                    ' Three bundled file names found directly in the startup folder, in a Debug
                    ' folder or in the named folder are redirected to the startup folder's
                    ' bundled-files subfolder. The redirect happens only if the file exists there.
                    If mts2 = "起動時刻管理" Or mts2 = "Debug" Or nms = Application.StartupPath Then
                        Dim s_1 As Boolean = False
                        If mts.ToLower = "sample2.png" Then
                            s_1 = True
                        End If
                        If mts.ToLower = "sample3.png" Then
                            s_1 = True
                        End If
                        If mts.ToLower = "音楽終了.wav" Then
                            s_1 = True
                        End If
                        If s_1 Then
                            Dim s43 As String = Application.StartupPath & "\使用Files\" & mts
                            If System.IO.File.Exists(s43) Then
                                s = s43
                            End If
                        End If
                    End If

                    ' Existing files get an icon and IsFolder False. Folders get IsFolder True
                    ' and an empty Path. Anything else stays listed with IsActive False and no
                    ' icon.
                    If System.IO.File.Exists(s) = True Then

                        myCount = myCount + 1
                        ReDim Preserve FileItems(myCount)
                        With FileItems(myCount)
                            .FileName = s
                            .DisplayName = System.IO.Path.GetFileNameWithoutExtension(s)
                            .Path = System.IO.Path.GetExtension(s)

                            ' The shell icon associated with the file is turned into a bitmap for
                            ' display. Folders and missing paths get no icon here.
                            .Icon = System.Drawing.Icon.ExtractAssociatedIcon(s).ToBitmap
                            .IsActive = True
                            .IsFolder = False
                        End With
                    ElseIf System.IO.Directory.Exists(s) Then
                        myCount = myCount + 1
                        ReDim Preserve FileItems(myCount)
                        With FileItems(myCount)
                            .FileName = s
                            ' For a folder this gives its last path segment, minus any text after
                            ' a final dot.
                            .DisplayName = System.IO.Path.GetFileNameWithoutExtension(s)
                            .Path = ""
                            .IsActive = True
                            .IsFolder = True
                        End With
                    Else
                        myCount = myCount + 1
                        ReDim Preserve FileItems(myCount)
                        With FileItems(myCount)
                            .FileName = s
                            .DisplayName = System.IO.Path.GetFileNameWithoutExtension(s)
                            .Path = System.IO.Path.GetExtension(s)
                            .IsActive = False
                        End With
                    End If
                End If
            Loop

        Catch ex As Exception
            IsBusy = True
        End Try

        sr2.Close()

        ' Same recovery as in LoadExeList: the complete "Sub" copy replaces the main file.
        If j = True Then
            System.IO.File.Delete(beforemyProdPath2)
            System.IO.File.Move(myProdPath2, beforemyProdPath2)
        End If


    End Sub

    ''' <summary>
    ''' Same two-pass write as SaveExeList, storing only each FileName. Unlike SaveExeList, it runs
    ''' even when IsBusy is set.
    ''' </summary>
    Public Sub SaveNormalList()

        Dim myfilepath2 As String = ""

        For kk As Integer = 1 To 2

            Dim myfilepath As String = AppRootFolder & "\" & NormalFileDataName
            If kk = 1 Then
                myfilepath = myfilepath & "Sub"
                myfilepath2 = myfilepath
            End If

            Dim sw As StreamWriter = My.Computer.FileSystem.OpenTextFileWriter(myfilepath, False, System.Text.Encoding.Unicode)
            ' The count includes slot 0, while the loop below writes entries from 1 onward.
            sw.WriteLine("NormalFile :" & FileItems.Length & " " & NormalFileVersion)

            For i As Integer = 1 To FileItems.Length - 1
                sw.WriteLine(FileItems(i).FileName)
            Next
            sw.WriteLine("END")

            sw.Close()
        Next

        System.IO.File.Delete(myfilepath2)

    End Sub

    ''' <summary>
    ''' Bubble sort of entries 1 and up by extension, then by display name, then by full path, all
    ''' case-insensitive. Folders have an empty Path, so they come before files.
    ''' </summary>
    Public Sub SortNormalList()
        Dim p As Boolean = False

        For i As Integer = 1 To FileItems.Length - 1
            For j As Integer = 1 To FileItems.Length - 1 - 1
                Dim s1 As String
                Dim s2 As String
                s1 = FileItems(j).FileName
                s2 = FileItems(j).DisplayName
                Dim entype1 As String = FileItems(j).Path
                Dim ss1 As String = FileItems(j + 1).FileName
                Dim ss2 As String = FileItems(j + 1).DisplayName
                Dim entype2 As String = FileItems(j + 1).Path

                ' For ".txt" against ".exe", ".txt" <= ".exe" is False, so the entries swap and p
                ' is set.
                If entype1.ToLower <= entype2.ToLower Then
                Else
                    Dim cw As FileItem = FileItems(j + 1)
                    FileItems(j + 1) = FileItems(j)
                    FileItems(j) = cw
                    ' p is set only by swaps decided by extension. A sort that reorders entries by
                    ' name alone does not save.
                    p = True
                    GoTo j
                End If

                ' Name and path are compared only when the extensions are equal, so they never
                ' override the extension order.
                If entype1.ToLower = entype2.ToLower Then
                    If s2.ToLower <= ss2.ToLower Then
                    Else
                        Dim cw As FileItem = FileItems(j + 1)
                        FileItems(j + 1) = FileItems(j)
                        FileItems(j) = cw
                        GoTo j
                    End If

                    If s2.ToLower = ss2.ToLower Then
                        If s1.ToLower <= ss1.ToLower Then
                        Else
                            Dim cw As FileItem = FileItems(j + 1)
                            FileItems(j + 1) = FileItems(j)
                            FileItems(j) = cw
                            GoTo j
                        End If
                    End If
                End If
j:
            Next
        Next


        ' Saves the new order so the file matches the sorted list.
        If p Then
            Call SaveNormalList()
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds LinkEntries from the switch file. Entries 0 (front) and 1 (back) are fixed and have
    ''' empty text. Each later entry comes from a side-marker line, optionally followed by a LABEL=
    ''' line.
    ''' </summary>
    Public Sub LoadSwitchList()

        Dim myProdPath2 As String = AppRootFolder & "\" & SwitchFileDataName
        Dim beforemyProdPath2 As String = myProdPath2

        Dim j As Boolean = False
        Dim SubFilePath As String = AppRootFolder & "\" & SwitchFileDataName & "Sub"
        If IO.File.Exists(SubFilePath) Then
            Dim sr As StreamReader = My.Computer.FileSystem.OpenTextFileReader(SubFilePath, System.Text.Encoding.Unicode)
            Dim s As String
            Try
                Do
                    s = sr.ReadLine.ToLower
                    If s = "end" Then
                        myProdPath2 = SubFilePath
                        j = True
                        Exit Do
                    End If
                Loop
            Catch ex As Exception
            End Try
            sr.Close()
        End If

        If IO.File.Exists(myProdPath2) = False Then
            Call ShowMessage(SwitchFileDataName & " が見つかりません")
            Exit Sub
        End If


        Dim sr2 As StreamReader = My.Computer.FileSystem.OpenTextFileReader(myProdPath2, System.Text.Encoding.Unicode)

        Try
            Dim s As String = sr2.ReadLine
            Dim myCount As Integer = 1

            ' The fixed entries are never written by SaveSwitchList, which starts at 2. They are
            ' recreated here on every load.
            ReDim LinkEntries(1)
            LinkEntries(0).SwitchText = ""
            LinkEntries(0).IsFront = True
            LinkEntries(1).SwitchText = ""
            LinkEntries(1).IsFront = False
            LinkEntries(1).TypeIndex = 0
            LinkEntries(1).DisplayName = ""
            LinkEntries(1).Label = ""

            Do

                s = sr2.ReadLine
                If s = "" Then Exit Do
                If s.ToLower = "end" Then Exit Do

                If Len(s) > 6 Then

                    ' A LABEL= line attaches up to 10 characters to the entry added last. It is
                    ' only recognised when the whole line has more than 6 characters.
                    If Mid(s, 1, 6) = "LABEL=" Then
                        Dim s4 As String = Mid(s, 7, Len(s) - 6)
                        If Len(s4) >= 10 Then s4 = Mid(s4, 1, 10)
                        LinkEntries(myCount).Label = s4
                        GoTo j
                    End If

                End If

                ' The format is a side marker character, a space, then the switch text from the
                ' third character on. "前 /x" gives a front entry with text "/x". Any marker other
                ' than 前 is treated as back.
                Dim s_1 As Boolean = False
                Dim str2 As String = Mid(s, 1, 1)
                Dim str3 As String = Mid(s, 3, Len(s) - 2)
                For n As Integer = 1 To LinkEntries.Length - 1
                    ' An entry is a duplicate only when the same side already has the same
                    ' case-sensitive text. The check starts at 1, so a back line with empty text
                    ' matches fixed entry 1.
                    If str2 = "前" And LinkEntries(n).IsFront Or str2 = "後" And LinkEntries(n).IsFront = False Then
                        If str3 = LinkEntries(n).SwitchText Then
                            s_1 = True
                        End If
                    End If
                Next

                If s = "なし" Then s_1 = True
                If s = "なし" Then s_1 = True

                ' New entries start with TypeIndex 0 and an empty label. A following LABEL= line
                ' fills the label through myCount.
                If s_1 = False Then
                    myCount = myCount + 1
                    ReDim Preserve LinkEntries(myCount)
                    LinkEntries(myCount).SwitchText = str3
                    If str2 = "前" Then
                        LinkEntries(myCount).IsFront = True
                    Else
                        LinkEntries(myCount).IsFront = False
                    End If

                    LinkEntries(myCount).TypeIndex = 0
                    LinkEntries(myCount).DisplayName = ""
                    LinkEntries(myCount).Label = ""

                End If
j:
            Loop

        Catch ex As Exception
            IsBusy = True
        End Try

        sr2.Close()

        If j = True Then
            System.IO.File.Delete(beforemyProdPath2)
            System.IO.File.Move(myProdPath2, beforemyProdPath2)
        End If

    End Sub

    ''' <summary>
    ''' Same two-pass "Sub" then main write as the other savers. Entries 0 and 1 are skipped because
    ''' LoadSwitchList recreates them.
    ''' </summary>
    Public Sub SaveSwitchList()

        Dim myfilepath2 As String = ""

        For kk As Integer = 1 To 2

            Dim myfilepath As String = AppRootFolder & "\" & SwitchFileDataName
            If kk = 1 Then
                myfilepath = myfilepath & "Sub"
                myfilepath2 = myfilepath
            End If

            Dim sw As StreamWriter = My.Computer.FileSystem.OpenTextFileWriter(myfilepath, False, System.Text.Encoding.Unicode)
            sw.WriteLine("SwitchFile :" & LinkEntries.Length & " " & SwitchFileVersion)

            For i As Integer = 2 To LinkEntries.Length - 1

                Dim b As String = LinkEntries(i).SwitchText
                Dim c2 As String
                If LinkEntries(i).IsFront Then
                    c2 = "前 "
                Else
                    c2 = "後 "
                End If
                ' The marker and space written here are exactly the two characters that
                ' LoadSwitchList removes with Mid(s, 3).
                sw.WriteLine(c2 & b)

                Dim NewLabel As String = LinkEntries(i).Label
                ' An empty label writes no LABEL= line, so the loaded entry keeps its default
                ' empty label.
                If NewLabel <> "" Then
                    sw.WriteLine("LABEL=" & NewLabel)
                End If

            Next
            sw.WriteLine("END")

            sw.Close()
        Next
        System.IO.File.Delete(myfilepath2)

    End Sub

    ''' <summary>
    ''' Bubble sort from index 1 by case-insensitive switch text. When two texts are equal, the
    ''' front entry goes before the back entry.
    ''' </summary>
    Public Sub SortSwitchList()

        For i As Integer = 1 To LinkEntries.Length - 1
            For j As Integer = 1 To LinkEntries.Length - 1 - 1
                Dim bordorType As String = LinkEntries(j).SwitchText
                Dim bordorType2 As String = LinkEntries(j + 1).SwitchText
                ' For "/b" against "/A", "/b" <= "/a" is False, so the entries swap and the tie
                ' check is skipped.
                If bordorType.ToLower <= bordorType2.ToLower Then
                Else
                    Dim cw As LinkEntry = LinkEntries(j + 1)
                    LinkEntries(j + 1) = LinkEntries(j)
                    LinkEntries(j) = cw
                    GoTo j
                End If

                If bordorType.ToLower = bordorType2.ToLower Then
                    ' The pair is swapped only when the back entry comes first. Two entries on the
                    ' same side keep their order.
                    If LinkEntries(j + 1).IsFront And LinkEntries(j).IsFront = False Then
                        Dim cw As LinkEntry = LinkEntries(j + 1)
                        LinkEntries(j + 1) = LinkEntries(j)
                        LinkEntries(j) = cw
                    End If
                End If
j:
            Next
        Next
    End Sub

    ''' <summary>
    ''' Rebuilds ExecutionRecords from fixed groups of 14 lines per record. It resolves each stored
    ''' index against ProgramItems, FileItems and LinkEntries, so those lists must already be
    ''' loaded.
    ''' </summary>
    Public Sub LoadRecordList()

        Dim myProdPath2 As String = AppRootFolder & "\" & RecordFileDataName
        Dim beforemyProdPath2 As String = myProdPath2

        Dim j As Boolean = False
        Dim SubFilePath As String = AppRootFolder & "\" & RecordFileDataName & "Sub"
        If IO.File.Exists(SubFilePath) Then
            Dim sr As StreamReader = My.Computer.FileSystem.OpenTextFileReader(SubFilePath, System.Text.Encoding.Unicode)
            Dim s As String
            Try
                Do
                    s = sr.ReadLine.ToLower
                    If s = "end" Then
                        myProdPath2 = SubFilePath
                        j = True
                        Exit Do
                    End If
                Loop
            Catch ex As Exception
            End Try
            sr.Close()
        End If

        If IO.File.Exists(myProdPath2) = False Then
            Call ShowMessage(RecordFileDataName & " が見つかりません")
            Exit Sub
        End If

        Dim sr2 As StreamReader = My.Computer.FileSystem.OpenTextFileReader(myProdPath2, System.Text.Encoding.Unicode)

        Try

            ' The header line is skipped. Its count is not used, and the records are read until a
            ' line equal to "end".
            Dim s As String = sr2.ReadLine
            Dim myCount As Integer = 0

            Do
                ' recordIndex holds this record's slot, so the second With block fills the same
                ' element that the first block created.
                Dim recordIndex As Integer = myCount
                s = sr2.ReadLine
                ' The first line of each group holds only the index and name written by
                ' SaveRecordList. Here it is checked only for the end marker. A file with no END
                ' line makes ToLower throw on Nothing, and the Catch sets IsBusy.
                If s.ToLower = "end" Then
                    Exit Do
                End If
                ' The fields must be read in exactly the order that SaveRecordList writes them. A
                ' missing or extra line shifts every later value, and the failing conversion sets
                ' IsBusy.
                Dim recordMode As Boolean = CType(sr2.ReadLine, Boolean)
                Dim exeFile As Integer = CInt(sr2.ReadLine)
                Dim wKBN As Integer = CInt(sr2.ReadLine)
                Dim subFolder As Integer = CInt(sr2.ReadLine)
                Dim recordFolder As Integer = CInt(sr2.ReadLine)
                Dim myString As String = sr2.ReadLine
                Dim myHour As Integer = 0
                Dim myMinute As Integer = 0
                Dim mySecond As Integer = 0
                Dim myLoop As Integer = CInt(sr2.ReadLine)
                Dim serial As Integer = CInt(sr2.ReadLine)
                Dim mySize As Integer = CInt(sr2.ReadLine)

                Dim myNow As String = sr2.ReadLine

                Dim addLoop0 As Boolean = CType(sr2.ReadLine, Boolean)
                Dim addLoop1 As Boolean = CType(sr2.ReadLine, Boolean)
                ' An index beyond its list resets to a safe slot and sets IsBusy, which then
                ' blocks SaveExeList. Program, file and front switch fall back to 0.
                If exeFile >= ProgramItems.Length Then
                    exeFile = 0
                    IsBusy = True
                End If

                If wKBN >= FileItems.Length Then
                    wKBN = 0
                    IsBusy = True
                End If

                If subFolder >= LinkEntries.Length Then
                    subFolder = 0
                    IsBusy = True
                End If

                ' The back switch falls back to 1, the fixed back entry created by LoadSwitchList.
                If recordFolder >= LinkEntries.Length Then
                    recordFolder = 1
                    IsBusy = True
                End If


                ' The saved form "hh/mm/ss" has 8 characters. "01/02/03" gives hour 1, minute 2
                ' and second 3, read at positions 1, 4 and 7.
                If Len(myString) > 4 Then
                    myHour = Val(Mid(myString, 1, 2))
                    myMinute = Val(Mid(myString, 4, 2))
                    mySecond = Val(Mid(myString, 7, 2))

                Else
                    ' A short value is read as seconds only. "45" gives second 45, with hour and
                    ' minute left at 0.
                    mySecond = CType(Val(myString), Integer)
                End If

                ' The array only grows as records arrive. With zero records it keeps whatever it
                ' held before this call.
                ReDim Preserve ExecutionRecords(myCount)
                With ExecutionRecords(myCount)
                    .IsEnabled = recordMode
                    .ExeIndex = exeFile
                    .FileIndex = wKBN
                    .FrontSwitchIndex = subFolder
                    .BackSwitchIndex = recordFolder
                    ' CByte fails for values above 255 or below 0. The Catch then ends the load
                    ' with IsBusy set, keeping the earlier records.
                    .Second = CByte(mySecond)
                    .StartDelay = myLoop
                    .EndDelay = serial
                    .Repeat = mySize
                    .Key = myNow
                    .IsPinned = addLoop0
                    .IsStartup = addLoop1
                    .Hour = myHour
                    .Minute = myMinute
                End With

                ' These shared values are overwritten for each record, so after the load they hold
                ' the last record's indexes.
                CounterA = exeFile
                CounterB = wKBN
                ExeCount = subFolder
                FileCount = recordFolder

                ' Copies the referenced program, file and switch text and labels into the record.
                ' Later changes to those lists do not update these copies until the next load.
                With ExecutionRecords(recordIndex)
                    .ExePath = ProgramItems(CounterA).FileName
                    .ExeName = ProgramItems(CounterA).DisplayName
                    .FilePath = FileItems(CounterB).FileName
                    .FileDisplayName = FileItems(CounterB).DisplayName
                    .FrontSwitchIndex = ExeCount
                    .FrontSwitch = LinkEntries(ExeCount).SwitchText
                    .BackSwitchIndex = FileCount
                    .BackSwitch = LinkEntries(FileCount).SwitchText
                    .FrontLabel = LinkEntries(ExeCount).Label
                    .BackLabel = LinkEntries(FileCount).Label

                    ' IsLooping stays True unless three things hold: the program file is missing,
                    ' the parent is neither a file nor a folder, and both names are non-empty. In
                    ' that case IsEnabled is also cleared.
                    .IsLooping = True

                    Dim mdn1 As String = .ExePath
                    Dim mdn2 As String = .FilePath
                    If IO.File.Exists(.ExePath) = False Then
                        If IO.File.Exists(.FilePath) = False And IO.Directory.Exists(.FilePath) = False Then
                            If mdn1 <> "" And mdn2 <> "" Then
                                .IsLooping = False
                                .IsEnabled = False
                            End If
                        End If

                    End If

                    If .FrontSwitch = "" And .BackSwitch = "" Then
                    ElseIf mdn1 = "" And mdn2 = "" Then
                        .IsLooping = True
                    End If

                    ' True only when FilePath is an existing folder, not a file.
                    If System.IO.Directory.Exists(mdn2) Then
                        .IsQueued = True
                    Else
                        .IsQueued = False
                    End If
                End With

                ' The counter advances only after a record is complete, so a failure partway
                ' through leaves that record's slot already in the array.
                myCount += 1
            Loop

        Catch ex As Exception
            IsBusy = True
        End Try

        sr2.Close()

        If j = True Then
            System.IO.File.Delete(beforemyProdPath2)
            System.IO.File.Move(myProdPath2, beforemyProdPath2)
        End If

    End Sub
    ''' <summary>
    ''' Same two-pass "Sub" then main write as the other savers. Each record is written as 14 lines,
    ''' mirroring the read order in LoadRecordList.
    ''' </summary>
    Public Sub SaveRecordList()

        Dim myfilepath As String = AppRootFolder & "\" & RecordFileDataName
        Dim myfilepath2 As String = ""
        For ll As Integer = 1 To 2
            myfilepath = AppRootFolder & "\" & RecordFileDataName
            If ll = 1 Then
                myfilepath = myfilepath & "Sub"
                myfilepath2 = myfilepath
            End If

            Dim sw As StreamWriter = My.Computer.FileSystem.OpenTextFileWriter(myfilepath, False, System.Text.Encoding.Unicode)
            ' Here the count equals the number of records, because this array has no placeholder
            ' slot.
            sw.WriteLine("RecordFile :" & ExecutionRecords.Length & " " & RecordFileVersion)

            For i As Integer = 0 To ExecutionRecords.Length - 1

                Dim ssa As String
                With ExecutionRecords(i)
                    ' The index and program name are for reading only. LoadRecordList checks this
                    ' line only against END.
                    ssa = i & "  " & .ExeName
                    sw.WriteLine(ssa)
                    Dim b As Boolean = .IsEnabled
                    ' Booleans are written as "True" or "False", which the CType conversion in
                    ' LoadRecordList reads back.
                    sw.WriteLine(b)
                    Dim c As Integer = .ExeIndex
                    sw.WriteLine(c)
                    Dim d As Integer = .FileIndex
                    sw.WriteLine(d)
                    Dim wKBNType As Integer = .FrontSwitchIndex
                    sw.WriteLine(wKBNType)
                    Dim wKBNGO As Integer = .BackSwitchIndex
                    sw.WriteLine(wKBNGO)

                    Dim second As Integer = .Second
                    Dim hour As Integer = .Hour
                    Dim minute As Integer = .Minute
                    ' Each part is padded to two digits: hour 7 gives "007" and then "07", so
                    ' 7:05:09 is written as "07/05/09".
                    Dim ss As String = Right("00" & CStr(hour), 2) & "/" & Right("00" & CStr(minute), 2) & "/" & Right("00" & CStr(second), 2)
                    sw.WriteLine(ss)

                    Dim e As Integer = .StartDelay
                    sw.WriteLine(e)

                    Dim f As Integer = .EndDelay
                    sw.WriteLine(f)
                    Dim ff2 As Integer = .Repeat
                    sw.WriteLine(ff2)

                    Dim aa As String = .Key
                    sw.WriteLine(aa)

                    Dim g As Boolean = .IsPinned
                    sw.WriteLine(g)

                    Dim h As Boolean = .IsStartup
                    sw.WriteLine(h)

                End With

            Next
            sw.WriteLine("END")

            sw.Close()

        Next
        ' As in the other savers, the "Sub" copy is deleted only after both files have been
        ' written.
        System.IO.File.Delete(myfilepath2)


    End Sub

    ''' <summary>
    ''' Linear search of Catalog.Names from 0 through RowCount for an exact, case-sensitive match,
    ''' returning the first matching index. When no name matches it returns 1, so an unknown name
    ''' maps to entry 1.
    ''' </summary>
    Private Function SearchArrayForExes(ByVal key As String) As Integer
        With Catalog
            For i As Integer = 0 To .RowCount
                If .Names(i) = key Then
                    Return i
                End If
            Next
        End With
        Return 1
    End Function

End Class

' Saves execution records as a line-based text file, converts paths to and from a folder label
' plus a relative tail, and moves record files between two folders. ClassifyPath tests fullPath
' against known folders in a fixed order, returns a Japanese label and passes the tail out through
' its ByRef argument. ResolvePath switches on the same label strings to prepend this PC's folder,
' so the labels must match exactly in both methods. BackupFiles copies RecordInfoFolder's files to
' DriveRecordFolder and then calls ClearFolder to empty RecordInfoFolder; RestoreFiles copies them
' back.
Partial Public Class MainForm
    Inherits Form

    ''' <summary>
    ''' Writes a header line with the record count, then ten lines per record, then "END", so three
    ''' records give 1 + 30 + 1 = 32 lines. The folder is created first so the writer can open the
    ''' file.
    ''' </summary>
    Private Sub WriteRecordFile()
        Dim recordPath As String
        Dim writer As System.IO.StreamWriter

        recordPath = ""

        If System.IO.Directory.Exists(AppState.RecordInfoFolder) = False Then
            System.IO.Directory.CreateDirectory(AppState.RecordInfoFolder)
        End If

        recordPath = AppState.RecordInfoFolder & "\" & AppState.SavedRecordInfoName

        ' The False argument overwrites any earlier file instead of appending, and
        ' Encoding.Unicode writes UTF-16 text, so a reader must open the file with the same
        ' encoding.
        writer = My.Computer.FileSystem.OpenTextFileWriter(recordPath, False, System.Text.Encoding.Unicode)

        ' The count comes before the blocks, e.g. "RecordFile_AllLine :3" for three records.
        writer.WriteLine("RecordFile_AllLine :" & AppState.ExecutionRecords.Length)
        Dim k As Integer
        For k = 0 To AppState.ExecutionRecords.Length - 1
            Dim CountS As String
            ' Pads the index to four digits: k = 7 gives "00007", which is trimmed to "0007". From
            ' 10000 up only the last four digits remain, so 10000 writes "0000".
            CountS = "0000" & k
            CountS = Strings.Right(CountS, 4)

            writer.WriteLine(CountS)

            writer.WriteLine(AppState.ExecutionRecords(k).ExeName)

            Dim enabledFlag As Boolean

            enabledFlag = AppState.ExecutionRecords(k).IsEnabled
            ' WriteLine on a Boolean writes "True" or "False".
            writer.WriteLine(enabledFlag)

            Dim wb As Integer
            wb = AppState.ExecutionRecords(k).ExeIndex
            ' Any exception while reading the width writes a width of 0 instead of stopping the
            ' save. An ExeIndex outside ProgramItems is one such case.
            Dim wa As Integer = 0
            Try
                wa = AppState.ProgramItems(wb).Width
            Catch ex As Exception
                wa = 0
            End Try

            Dim groupName As String
            groupName = AppState.ExecutionRecords(k).ExePath

            ' ExePath and the width share one line, joined by "/", e.g. "C:\Tools/640".
            writer.WriteLine(groupName & "/" & wa)

            Dim title As String
            title = AppState.ExecutionRecords(k).FilePath

            writer.WriteLine(title)

            Dim folderType As String
            Dim relativePath As String

            folderType = AppState.ExecutionRecords(k).FrontSwitch
            ' FrontSwitch and BackSwitch follow on their own lines, in that order.
            writer.WriteLine(folderType)

            relativePath = AppState.ExecutionRecords(k).BackSwitch
            writer.WriteLine(relativePath)

            Dim wTime As String
            Dim wDay As String
            Dim wn As Integer
            Dim wd As Integer
            wn = AppState.ExecutionRecords(k).Second
            ' Each part keeps its last two digits: hour 3 gives "03", and 123 keeps only "23".
            wDay = Strings.Right("00" & AppState.ExecutionRecords(k).Hour, 2) & "/" & Strings.Right("00" & AppState.ExecutionRecords(k).Minute, 2) & "/" & Strings.Right("00" & wn, 2)
            ' Hour, minute and second are joined by "/", e.g. 9, 5 and 30 give "09/05/30".
            writer.WriteLine(wDay)

            Dim wq As Integer
            wq = AppState.ExecutionRecords(k).StartDelay
            ' Start delay, end delay and repeat count are joined by ":", e.g. 5, 10 and 1 give
            ' "05:10:01". Like the time line, each part keeps only two digits.
            wTime = Strings.Right("00" & wq, 2) & ":" & Strings.Right("00" & AppState.ExecutionRecords(k).EndDelay, 2) & ":" & Strings.Right("00" & AppState.ExecutionRecords(k).Repeat, 2)
            writer.WriteLine(wTime)

            Dim finishedFlag As Boolean
            finishedFlag = AppState.ExecutionRecords(k).IsStartup
            ' IsStartup is the tenth and last line of each block.
            writer.WriteLine(finishedFlag)
            '起動年、月の作成

            If AppState.ExecutionRecords(k).Hour <> 0 Or AppState.ExecutionRecords(k).Minute <> 0 Then
                wd = 0
            End If

        Next

        ' "END" follows the last block. Close then flushes the text and releases the file.
        writer.WriteLine("END")

        writer.Close()

    End Sub

    ''' <summary>
    ''' Returns a label for the known folder that contains fullPath and sets relativePath to the
    ''' part after that folder. Rules run in a fixed order and the first match returns: empty input,
    ''' a CopyFiles folder, a marker file, StartupTimeFolder, WizardFolderPath, the two Program
    ''' Files folders, then Documents, Music, Pictures, Desktop, the system, Favorites, Downloads
    ''' and Windows folders. Both parameters are Object, so the string operations on them are late
    ''' bound.
    ''' </summary>
    Public Function ClassifyPath(ByVal fullPath As Object, ByRef relativePath As Object) As String
        '戻り値が""の時は、正規ファイルパスを返さずに、戻り値に"Error"を返し、
        '戻り値2にブランクを返す。
        If fullPath = "" Then
            relativePath = ""
            Return "Error"
        End If
        Dim i As Integer
        Dim dirName As String

        ' dirName is the parent folder, or fullPath itself when fullPath is an existing directory.
        ' The "直下" tests below compare against it.
        dirName = System.IO.Path.GetDirectoryName(fullPath)
        If System.IO.Directory.Exists(fullPath) = True Then
            dirName = fullPath
        End If

        Dim Ft As String

        Ft = System.IO.Path.GetFileName(fullPath)

        If Ft.ToLower = "dummy.txt" Then
            i = 0
        End If

        Dim Dp As String
        Dim Dp2 As String
        Dp = System.IO.Path.GetDirectoryName(fullPath)

        Dp2 = Dp

        Dim sf As String
        ' sf is the name of the parent folder, e.g. "CopyFiles" for
        ' "C:\App\Debug\CopyFiles\a.ini".
        sf = System.IO.Path.GetFileName(Dp)

        If sf.ToLower = "copyfiles" Then
            Dim Debugf As Boolean
            Debugf = False
            Dp = System.IO.Path.GetDirectoryName(Dp)
            Dp = System.IO.Path.GetFileName(Dp) & "     "
            ' A CopyFiles folder counts as a copy folder only when its own parent's name starts
            ' with "Debug", "起動" or "時間". Any other CopyFiles folder falls through to the later
            ' rules.
            If Mid(Dp, 1, 5) = "Debug" Then
                Debugf = True
            End If
            If Mid(Dp, 1, 2) = "起動" Then
                Debugf = True
            End If
            If Mid(Dp, 1, 2) = "時間" Then
                Debugf = True
            End If

            If Debugf = True Then
                ' The tail starts right after the CopyFiles folder, so the example above gives
                ' "\a.ini".
                relativePath = Mid(fullPath, Len(Dp2) + 1, Len(fullPath) - Len(Dp2))
                Return "コピーフォルダ内"
            End If
        End If
        Dim g2 As String
        g2 = System.IO.Path.GetFileName(fullPath)
        Dim nn6 As String
        nn6 = System.IO.Path.GetFileName(AnyFileFolder)
        nn6 = nn6.ToLower
        Dim ump As Boolean
        ump = False
        If System.IO.Directory.Exists(fullPath) Then
            If g2.ToLower = nn6 Then
                sf = g2
                Dp = fullPath
                ump = True
            End If
        End If

        Dim Bf As Boolean
        Dim Dp3 As String
        Dim Dp4 As String
        Bf = False
        Dp3 = System.IO.Path.GetDirectoryName(fullPath)
        ' Dp3 is the parent and Dp4 the grandparent of fullPath. Only the file name of
        ' AppState.MainProgramPath is looked for in them.
        Dp4 = System.IO.Path.GetDirectoryName(Dp3)

        Dim Ft4 As String
        Ft4 = System.IO.Path.GetFileName(AppState.MainProgramPath)
        Dim Bk As String
        Dim Bk2 As String
        Bk = Dp3 & "\" & Ft4
        Bk2 = Dp4 & "\" & Ft4
        ' A file named like AppState.MainProgramPath in the parent or grandparent folder marks that
        ' folder as the startup-time folder. relativePath is measured from that folder. The
        ' grandparent check runs second and overrides the parent result when both files exist.
        If System.IO.File.Exists(Bk) Then
            Dim Bk3 As String
            Bk3 = Strings.Right(fullPath, Len(fullPath) - Len(Dp3))
            relativePath = Strings.Right(fullPath, Len(fullPath) - Len(Dp3))
            Bf = True
        End If
        If System.IO.File.Exists(Bk2) Then
            Dim Bk3 As String
            ' For "D:\Run\sub\a.txt", a marker in "D:\Run\sub" gives "\a.txt", and a marker in
            ' "D:\Run" gives "\sub\a.txt".
            Bk3 = Strings.Right(fullPath, Len(fullPath) - Len(Dp4))
            relativePath = Strings.Right(fullPath, Len(fullPath) - Len(Dp4))
            Bf = True
        End If
        ' The same label is used for StartupTimeFolder matches, so ResolvePath rebuilds the tail
        ' under StartupTimeFolder, not under the folder that held the marker.
        If Bf = True Then
            Dim w3 As Integer
            w3 = 0
            Return "起動時刻管理のフォルダ内"
        End If

        ' This and each later prefix test compare the first Len(base) characters, with the length
        ' guard keeping fullPath at least that long. The tail is whatever follows the base.
        If Len(fullPath) >= Len(StartupTimeFolder) Then
            If Mid(fullPath, 1, Len(StartupTimeFolder)) = StartupTimeFolder Then
                relativePath = Strings.Right(fullPath, Len(fullPath) - Len(StartupTimeFolder))
                Return "起動時刻管理のフォルダ内"
            End If
        End If
        ' Paths in this program's folder get the startup-time label too, so ResolvePath rebuilds them under
        ' StartupTimeFolder.
        If Len(fullPath) >= Len(WizardFolderPath) Then
            If Mid(fullPath, 1, Len(WizardFolderPath)) = WizardFolderPath Then
                relativePath = Strings.Right(fullPath, Len(fullPath) - Len(WizardFolderPath))
                Return "起動時刻管理のフォルダ内"
            End If
        End If

        ' The x86 folder is tested before ProgramFilesPath. With the usual "Program Files" and
        ' "Program Files (x86)" names, the shorter path is a prefix of the longer one and would
        ' otherwise claim x86 paths, giving a tail that begins " (x86)".
        If Len(fullPath) >= Len(ProgramFilesX86Path) Then
            If Mid(fullPath, 1, Len(ProgramFilesX86Path)) = ProgramFilesX86Path Then
                relativePath = Strings.Right(fullPath, Len(fullPath) - Len(ProgramFilesX86Path))
                Return "ProgramFilesX86内"
            End If
        End If

        If Len(fullPath) >= Len(ProgramFilesPath) Then
            If Mid(fullPath, 1, Len(ProgramFilesPath)) = ProgramFilesPath Then
                relativePath = Strings.Right(fullPath, Len(fullPath) - Len(ProgramFilesPath))
                Return "ProgramFiles内"
            End If
        End If

        If Len(fullPath) >= Len(MyDocumentsPath) Then
            ' Direct children get the "直下" label and deeper paths get "内". With MyDocumentsPath
            ' "D:\Docs", "D:\Docs\a.txt" gives "マイドキュメント直下" and "\a.txt", while "D:\Docs\x\a.txt"
            ' gives "マイドキュメント内" and "\x\a.txt". The existing directory "D:\Docs" itself gives "直下"
            ' with an empty tail.
            If dirName = MyDocumentsPath Then
                relativePath = Strings.Right(fullPath, Len(fullPath) - Len(MyDocumentsPath))
                Return "マイドキュメント直下"
            ElseIf Mid(fullPath, 1, Len(MyDocumentsPath)) = MyDocumentsPath Then
                relativePath = Strings.Right(fullPath, Len(fullPath) - Len(MyDocumentsPath))
                Return "マイドキュメント内"
            End If
        End If

        ' Music, Pictures and Desktop follow the same two-level pattern as Documents.
        If Len(fullPath) >= Len(MyMusicPath) Then
            If dirName = MyMusicPath Then
                relativePath = Strings.Right(fullPath, Len(fullPath) - Len(MyMusicPath))
                Return "マイミュージック直下"
            ElseIf Mid(fullPath, 1, Len(MyMusicPath)) = MyMusicPath Then
                relativePath = Strings.Right(fullPath, Len(fullPath) - Len(MyMusicPath))
                Return "マイミュージック内"
            End If
        End If

        If Len(fullPath) >= Len(MyPicturesPath) Then
            If dirName = MyPicturesPath Then
                relativePath = Strings.Right(fullPath, Len(fullPath) - Len(MyPicturesPath))
                Return "マイピクチャ直下"
            ElseIf Mid(fullPath, 1, Len(MyPicturesPath)) = MyPicturesPath Then
                relativePath = Strings.Right(fullPath, Len(fullPath) - Len(MyPicturesPath))
                Return "マイピクチャ内"
            End If
        End If

        If Len(fullPath) >= Len(DesktopPath) Then
            If dirName = DesktopPath Then
                relativePath = Strings.Right(fullPath, Len(fullPath) - Len(DesktopPath))
                Return "デスクトップ直下"
            ElseIf Mid(fullPath, 1, Len(DesktopPath)) = DesktopPath Then
                relativePath = Strings.Right(fullPath, Len(fullPath) - Len(DesktopPath))
                Return "デスクトップ内"
            End If
        End If

        ' The system, Favorites, Downloads and Windows tests don't separate direct children from
        ' deeper paths.
        If Len(fullPath) >= Len(SystemFolderPath) Then
            If Mid(fullPath, 1, Len(SystemFolderPath)) = SystemFolderPath Then
                relativePath = Strings.Right(fullPath, Len(fullPath) - Len(SystemFolderPath))
                Return "システムフォルダ内"
            End If
        End If

        If Len(fullPath) >= Len(FavoritesPath) Then
            'お気に入りフォルダ内か、調べる
            If Mid(fullPath, 1, Len(FavoritesPath)) = FavoritesPath Then
                relativePath = Strings.Right(fullPath, Len(fullPath) - Len(FavoritesPath))
                Return "お気に入りフォルダ内"
            End If
        End If

        If Len(fullPath) >= Len(DownloadsPath) Then
            If Mid(fullPath, 1, Len(DownloadsPath)) = DownloadsPath Then
                relativePath = Strings.Right(fullPath, Len(fullPath) - Len(DownloadsPath))
                Return "ダウンロードフォルダ内"
            End If
        End If

        If Len(fullPath) >= Len(WindowsFolderPath) Then
            ' Only this test lowercases both sides, so it matches regardless of letter case. It
            ' runs after SystemFolderPath, so a system folder inside the Windows folder keeps its
            ' own label.
            If Mid(fullPath, 1, Len(WindowsFolderPath)).ToLower = WindowsFolderPath.ToLower Then
                relativePath = Strings.Right(fullPath, Len(fullPath) - Len(WindowsFolderPath))
                Return "Windowsフォルダ内"
            End If
        End If

        ' An unmatched path keeps the whole path as its tail. ResolvePath's matching case maps it
        ' onto this PC's desktop tree when it can.
        relativePath = fullPath
        Return "不明のフォルダ内"
    End Function

    ''' <summary>
    ''' Rebuilds an absolute path from a label made by ClassifyPath and its tail, using this PC's
    ''' folders. Any label with no case, including "Error", returns "".
    ''' </summary>
    Private Function ResolvePath(ByVal folderType As String, ByVal relativePath As String) As String
        'ローカルフォルダ名と、相対フォルダ名から絶対フォルダ名を作る。
        Dim result As String
        result = ""
        Dim typeName As String
        typeName = ""
        Dim i As Integer
        Select Case folderType
            Case "起動時刻管理のフォルダ内"
                result = StartupTimeFolder & relativePath
            Case "ProgramFilesX86内"
                typeName = folderType
                ' When the x86 folder is absent on this PC, x86 paths are rebuilt under Program
                ' Files instead.
                If System.IO.Directory.Exists(ProgramFilesX86Path) = False Then
                    result = ProgramFilesPath & relativePath
                    Exit Select
                End If
                result = ProgramFilesX86Path & relativePath
                ' If the x86 path doesn't exist, the Program Files path is used when it exists as
                ' a file or folder. When neither exists, the x86 path is kept.
                If System.IO.File.Exists(result) = False AndAlso System.IO.Directory.Exists(result) = False Then
                    Dim hrz As String
                    hrz = ProgramFilesPath & relativePath
                    If System.IO.File.Exists(hrz) Then
                        result = hrz
                    ElseIf System.IO.Directory.Exists(hrz) Then
                        result = hrz
                    End If
                End If
                i = 0
            Case "ProgramFiles内"


                ' Program Files is the default result. It stays when SourcePc isn't 32-bit or
                ' ThisPc is 32-bit.
                result = ProgramFilesPath & relativePath
                typeName = folderType
                ' The x86 folder is consulted only when SourcePc is 32-bit and ThisPc is
                ' not. An existing x86 directory always wins. An existing x86 file wins unless
                ' PreferProgramFiles is set, and then the Program Files path is returned whether
                ' or not it exists.
                If AppState.SourcePc.Is32Bit = False Then
                    Exit Select
                End If

                If AppState.ThisPc.Is32Bit = False Then
                    Dim 確r As String
                    確r = ProgramFilesX86Path & relativePath

                    Dim 確r2 As String
                    確r2 = ProgramFilesPath & relativePath

                    If System.IO.File.Exists(確r) = True Then
                        result = 確r

                        If PreferProgramFiles = True Then
                            If System.IO.File.Exists(確r) = True Then
                                result = 確r2
                            End If
                        End If
                    End If

                    If System.IO.Directory.Exists(確r) Then

                        result = 確r
                    End If

                End If
            ' The "直下" and "内" labels resolve the same way; the distinction only matters in
            ' ClassifyPath.
            Case "マイドキュメント直下"
                result = MyDocumentsPath & relativePath
            Case "マイドキュメント内"
                result = MyDocumentsPath & relativePath
            Case "マイミュージック直下"
                result = MyMusicPath & relativePath
            Case "マイミュージック内"
                result = MyMusicPath & relativePath

            Case "マイピクチャ直下"
                result = MyPicturesPath & relativePath
            Case "マイピクチャ内"
                result = MyPicturesPath & relativePath

            Case "デスクトップ直下"
                result = DesktopPath & relativePath
            Case "デスクトップ内"
                result = DesktopPath & relativePath
            Case "システムフォルダ内"
                result = SystemFolderPath & relativePath

            Case "お気に入りフォルダ内"
                result = FavoritesPath & relativePath

            Case "ダウンロードフォルダ内"
                result = DownloadsPath & relativePath

            Case "Windowsフォルダ内"
                result = WindowsFolderPath & relativePath

            Case "不明のフォルダ内"
                '不明のフォルダの場合、デスクトップフォルダが不明のフォルダとして誤認識さ
                'れるため、デスクトップフォルダを、読み込みパス上に置き換える。

                'まず、ここでデスクトップフォルダの読み込みパスを取得する。
                result = relativePath
                Dim dp As String
                ' dp is this PC's desktop, and dp2 and dp3 are its parent and grandparent: the
                ' roots that matching tails are moved onto.
                dp = System.Environment.GetFolderPath(Environment.SpecialFolder.Desktop)

                Dim dp2 As String
                Dim dp3 As String
                dp2 = System.IO.Path.GetDirectoryName(dp)
                dp3 = System.IO.Path.GetDirectoryName(dp2)

                '起動状況リストから、現在動作中のコンピュータのパスを取得。
                Dim dm As String
                dm = AppState.SourcePc.DesktopPath
                ' Runs only when SourcePc.DesktopPath is longer than four characters. Example: dm
                ' "E:\A\B\C" gives gc "E:\A\B" and gp "E:\A". Then "E:\A\B\d.txt" lies in gc, so
                ' ta is "\d.txt" and the result is dp2 & "\d.txt", where dp2 is the parent of this
                ' PC's desktop. "E:\A\X\d.txt" lies in another folder of gp and gives dp3 &
                ' "\X\d.txt". Paths not under gp are returned unchanged.
                If Len(dm) > 4 Then
                    Dim gc As String
                    gc = System.IO.Path.GetDirectoryName(dm)
                    Dim gp As String
                    gp = System.IO.Path.GetDirectoryName(gc)

                    result = relativePath
                    If relativePath <> "" Then
                        ' The tail must be longer than gc and start with gp before any mapping
                        ' happens.
                        If Len(relativePath) > Len(gc) Then
                            If Mid(relativePath, 1, Len(gp)) = gp Then
                                Dim ta As String
                                If Mid(relativePath, 1, Len(gc) + 1) = gc & "\" Or Mid(relativePath, 1, Len(gc) + 1) = gc & System.IO.Path.DirectorySeparatorChar Then
                                    ta = Mid(relativePath, Len(gc) + 1, Len(relativePath) - Len(gc))
                                    result = dp2 & ta
                                Else
                                    ta = Mid(relativePath, Len(gp) + 1, Len(relativePath) - Len(gp))
                                    result = dp3 & ta
                                End If
                            End If
                        End If
                    End If
                End If

                i = 0

            Case "コピーフォルダ内"
                ' Only the file name of the tail is kept, so "\a.ini" and "\sub\a.ini" both give
                ' StartupTimeFolder & "\CopyFiles\a.ini". The CopyFiles folder is created here as
                ' a side effect when it is absent.
                result = StartupTimeFolder & relativePath

                Dim iniFt As String
                iniFt = System.IO.Path.GetFileName(result)

                Dim hdp As String
                hdp = StartupTimeFolder & "\CopyFiles"

                If System.IO.Directory.Exists(hdp) = False Then
                    System.IO.Directory.CreateDirectory(hdp)
                End If

                result = hdp & "\" & iniFt

        End Select

        Return result
    End Function

    ''' <summary>
    ''' Copies the files of RecordInfoFolder into DriveRecordFolder and then empties
    ''' RecordInfoFolder through ClearFolder, so the two calls together move the records. Subfolders
    ''' aren't copied, because GetFiles lists only the folder's own files.
    ''' </summary>
    Private Sub BackupFiles()
        'ユーザーディレクトリにコピーされている、起動時刻管理ファイルを、
        'Actualディレクトリにコピーする。

        Dim wFile2() As String
        ' With no source folder there is nothing to move, and DriveRecordFolder is neither created
        ' nor changed.
        If System.IO.Directory.Exists(AppState.RecordInfoFolder) = False Then Exit Sub
        If System.IO.Directory.Exists(AppState.DriveRecordFolder) = False Then
            System.IO.Directory.CreateDirectory(AppState.DriveRecordFolder)
        End If

        ' One failed copy ends the loop and the source files are kept. FileCopy replaces
        ' same-named files in DriveRecordFolder.
        Try
            wFile2 = System.IO.Directory.GetFiles(AppState.RecordInfoFolder)

            If wFile2.Length = 0 Then Exit Sub

            Dim k As Integer

            Dim wSFile As String
            Dim wDFile As String

            For k = 0 To wFile2.Length - 1
                wSFile = wFile2(k)
                ' Each copy keeps its source file name.
                wDFile = AppState.DriveRecordFolder & "\" & System.IO.Path.GetFileName(wSFile)
                FileCopy(wSFile, wDFile)
            Next
        Catch ex As Exception
            Exit Sub
        End Try

        ' Reached only after the copy loop finishes. It is skipped when a copy fails or the
        ' source folder is missing or empty.
        ClearFolder()

    End Sub

    ''' <summary>
    ''' Deletes only the files directly in RecordInfoFolder; subfolders and the folder itself stay.
    ''' A file that fails to delete is skipped so the rest are still tried, and a failure to list
    ''' the folder ends the method silently.
    ''' </summary>
    Private Sub ClearFolder()
        'ユーザーディレクトリを削除する。
        Dim wFile2() As String
        If System.IO.Directory.Exists(AppState.RecordInfoFolder) = False Then Exit Sub
        Try

            wFile2 = System.IO.Directory.GetFiles(AppState.RecordInfoFolder)

            If wFile2.Length = 0 Then Exit Sub

            Dim k As Integer

            Dim wSFile As String

            For k = 0 To wFile2.Length - 1
                wSFile = wFile2(k)
                Try

                    If System.IO.File.Exists(wSFile) Then
                        System.IO.File.Delete(wSFile)

                    End If
                Catch ex As Exception

                End Try
            Next
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Copies DriveRecordFolder's files back into RecordInfoFolder, replacing same-named files and
    ''' keeping the source files. Files already in RecordInfoFolder under other names stay. Unlike
    ''' BackupFiles there is no Try, so a failed copy stops the loop and the exception reaches the
    ''' caller.
    ''' </summary>
    Private Sub RestoreFiles()
        'Actualディレクトリにコピーされている、起動時刻管理ファイルを、
        'ユーザディレクトリにコピーする。
        Dim wFile2() As String

        If System.IO.Directory.Exists(AppState.DriveRecordFolder) = False Then Exit Sub
        If System.IO.Directory.Exists(AppState.RecordInfoFolder) = False Then
            System.IO.Directory.CreateDirectory(AppState.RecordInfoFolder)
        End If

        wFile2 = System.IO.Directory.GetFiles(AppState.DriveRecordFolder)
        If wFile2.Length = 0 Then Exit Sub

        Dim k As Integer

        Dim wSFile As String
        Dim wDFile As String

        For k = 0 To wFile2.Length - 1
            wSFile = wFile2(k)
            wDFile = AppState.RecordInfoFolder & "\" & System.IO.Path.GetFileName(wSFile)
            FileCopy(wSFile, wDFile)
        Next

    End Sub


End Class

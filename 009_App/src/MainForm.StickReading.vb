' Loads a saved copy job from Unicode text files in AppState.RecordInfoFolder into AppState and
' MainForm flags, and writes and reads back the unresolved-program and unresolved-file lists in
' AppState.RecordFolder. LoadComputerState reads the source and destination computer records,
' decides whether this computer may take part, and sets DestinationPc; it returns False only when
' the control file is absent. The list loaders share one layout: heading lines, then per record a
' four-digit number line and a fixed count of value lines, ending at a line that reads end in any
' case. Each loader grows its target array with ReDim Preserve and stops after about 10000
' records. SaveExeReport writes the four-line records that ResolveExeList reads back, so the two
' must change together, and ResolveExeList matches them by FileName against BackupProgramItems as
' it stands when called.
Partial Public Class MainForm
    Inherits Form

    '設定ファイルからコンピュータ情報部分の読み取り
    Private Function LoadComputerState() As Object

        'フォルダがなければ作る
        If IO.Directory.Exists(AppState.RecordInfoFolder) = False Then
            IO.Directory.CreateDirectory(AppState.RecordInfoFolder)
        End If
        'コピー制御ファイルがなければ作らない(停止する)
        Dim cofi As String = AppState.RecordInfoFolder & "\" & AppState.SavedWindowsInfoName    'コピー制御ファイル名
        ' With no control file nothing is created. PcRole is set to 1 and the method returns
        ' False before any record is read.
        If System.IO.File.Exists(cofi) = False Then
            AppState.PcRole = 1
            Return False
        End If

        Dim Line As String
        'ファイル読み込み
        Dim objReader As IO.StreamReader = My.Computer.FileSystem.OpenTextFileReader(cofi, System.Text.Encoding.Unicode)
        Dim bk As Boolean   'コピー先部分の読み込みに失敗したか
        '設定ファイルからコピー元情報の読み込み
        Line = objReader.ReadLine
        ' Together with the read above, this discards the control file's first two lines; the
        ' source computer's five fields then follow on fixed lines in this order.
        Line = objReader.ReadLine
        AppState.SourcePc.WindowsName = objReader.ReadLine    'Win
        AppState.SourcePc.ComputerName = objReader.ReadLine    'Comp
        AppState.SourcePc.UserName = objReader.ReadLine   'User
        AppState.SourcePc.ProgramFilesX86Folder = objReader.ReadLine   'HD名
        AppState.SourcePc.ProgramFilesFolder = objReader.ReadLine   '動作コメント
        ' The sixth source line is either a stored value or the END marker of a file that holds
        ' only the source part; because of ToLower, "END" and "end" both count as the marker.
        Line = objReader.ReadLine
        If (Line.ToLower) <> "end" Then
            AppState.SourcePc.DesktopPath = Line    'USBデータに書き込んだコピータイム
        Else
            AppState.SourcePc.DesktopPath = "なし"    'END
        End If
        ' Is32Bit is True only when the two folder entries are exactly the same text.
        If AppState.SourcePc.ProgramFilesX86Folder = AppState.SourcePc.ProgramFilesFolder Then
            AppState.SourcePc.Is32Bit = True
        Else
            AppState.SourcePc.Is32Bit = False
        End If

        'コピー先情報
        Dim dd As AppState.LinkRecord   '設定ファイルから読み取る場合の変数
        ' ReadLine past the end of the file returns Nothing, so a file that holds only the source
        ' part leaves dd.WindowsName as Nothing. Either that or an exception sets bk and
        ' _dataReady.
        bk = False    'コピー元部分だけの設定ファイルか
        Try
            dd.WindowsName = objReader.ReadLine    'Win
            dd.ComputerName = objReader.ReadLine    'Comp
            dd.UserName = objReader.ReadLine   'User
            If dd.WindowsName Is Nothing Then
                bk = True    'コピー元部分だけの設定ファイルである
                _dataReady = True
            End If
        Catch ex As Exception
            bk = True    'コピー元部分だけの設定ファイルである
            _dataReady = True
        End Try

        ' An END in place of the destination's Windows name means the recorded job has finished.
        ' The destination is then blanked, unless a source name exists and this computer's three
        ' concatenated fields differ from the source's; in that case the current computer becomes
        ' the destination. Example: source "WinA"+"PC1"+"u" and this PC "WinB"+"PC2"+"u" give
        ' different strings, so dd becomes ThisPc.
        If (dd.WindowsName IsNot Nothing) AndAlso (dd.WindowsName.ToLower) = ("END").ToLower Then     'すでに完了していた時
            Dim fr As String = AppState.SourcePc.WindowsName & AppState.SourcePc.ComputerName & AppState.SourcePc.UserName
            Dim fd As String = AppState.ThisPc.WindowsName & AppState.ThisPc.ComputerName & AppState.ThisPc.UserName
            Dim fc As String = dd.WindowsName & dd.ComputerName & dd.UserName
            _dataReady = True
            dd.WindowsName = ""    'コピー先を記録しない
            If (AppState.SourcePc.WindowsName <> "") AndAlso (Not fd = fr) Then
                dd = AppState.ThisPc     '現在のコンピュータをコピー先とする
            End If
        End If

        ' The reader closes here, before the role check, so every read of the control file has to
        ' happen above this line.
        objReader.Close()

        'コンピュータ情報の表示文
        Dim msj As String
        ' msj is used only in the role-mismatch warning below.
        msj = vbCrLf
        msj = msj & vbCrLf
        msj = msj & "コピー元のコンピュータ　" & vbCrLf
        msj = msj & "ウインドウズ名　" & AppState.SourcePc.WindowsName & vbCrLf
        msj = msj & "コンピュータ名　" & AppState.SourcePc.ComputerName & vbCrLf
        msj = msj & "ユーザー名　　　" & AppState.SourcePc.UserName & vbCrLf
        msj = msj & vbCrLf
        msj = msj & "コピー先のコンピュータ　" & vbCrLf
        msj = msj & "ウインドウズ名　" & dd.WindowsName & vbCrLf
        msj = msj & "コンピュータ名　" & dd.ComputerName & vbCrLf
        msj = msj & "ユーザー名　　　" & dd.UserName & vbCrLf
        msj = msj & vbCrLf
        msj = msj & "現在のコンピュータ　" & vbCrLf
        msj = msj & "ウインドウズ名　" & AppState.ThisPc.WindowsName & vbCrLf
        msj = msj & "コンピュータ名　" & AppState.ThisPc.ComputerName & vbCrLf
        msj = msj & "ユーザー名　　　" & AppState.ThisPc.UserName

        Dim aok As Boolean = True '自分がコピー元かコピー先コンピュータかどうか
        ' VB string comparison treats Nothing as equal to "", so a source-only file or a finished
        ' job blanked above skips the whole check. This "END" test is case-sensitive, unlike the
        ' one above. A finished job that took ThisPc as its destination does enter, and passes
        ' because the destination matches.
        If (dd.WindowsName <> "") AndAlso (dd.WindowsName <> "END") Then    'コピー先が記録されている
            ' A source Windows name ending in "//" marks a simulated copy; then no role check is
            ' made and the recorded destination is not adopted.
            Dim ff As String = Strings.Right(AppState.SourcePc.WindowsName, 2)
            If ff = "//" Then    '模擬コピー作業中
            Else    '本来のコピー先コンピュータである場合
                ' The computer passes only when all three fields match either the recorded
                ' destination or the source; a match on some of the fields is not enough.
                aok = False
                If (dd.WindowsName = AppState.ThisPc.WindowsName) AndAlso (dd.ComputerName = AppState.ThisPc.ComputerName) AndAlso (dd.UserName = AppState.ThisPc.UserName) Then    'コピー先が自分かどうか
                    aok = True
                End If
                If (AppState.SourcePc.WindowsName = AppState.ThisPc.WindowsName) AndAlso (AppState.SourcePc.ComputerName = AppState.ThisPc.ComputerName) AndAlso (AppState.SourcePc.UserName = AppState.ThisPc.UserName) Then    'コピー元が自分かどうか
                    aok = True
                End If
                'コピー元でもコピー先でもなければ中止する
                If aok = False Then
                    ' This computer is neither source nor destination. After the warning the user
                    ' may wipe the work data, which needs two Yes answers. ExitApplication runs
                    ' whatever they answer.
                    MsgBox("このコンピュータはコピー元でもコピー先でもありません" _
                        & vbCrLf & "使用するコンピュータを変更して確認してから実行し直して下さい" _
                        & vbCrLf & "複数のコンピュータにコピーする場合は、1つのコンピュータのコピーが完了して動作確認が済むまで、 違うコンピュータのコピーは行わず１台ずつ確実に進めて下さい" _
                        & msj)

                    ' This flag is set before the questions, so it stays set even when the user
                    ' declines deletion.
                    AppState.ClearWorkFolderOnClose = True
                    objReader.Close()
                    Dim ret2 As Integer = MsgBox("USBの作業データを完全消去しますか" & vbCrLf & "他のコンピュータのコピー作業の途中でデータを削除したら" & vbCrLf & "コピー作業を最初からやり直さなければなりません" & vbCrLf & "このコンピュータのCopyFiles設定も消去されます", MsgBoxStyle.YesNo)
                    If ret2 = vbYes Then
                        Dim ret As Integer = MsgBox("本当に削除してもいいですか", MsgBoxStyle.YesNo)
                        If ret = vbYes Then    '作業実績を削除して最初から再スタートさせる
                            _dataKept = False
                            _deleteRequested = True
                            _isFileFound = True
                            ClearMovedData()     '作業消去
                        End If
                    End If
                    ExitApplication()       'すべて終了

                End If

                ' Only a file that actually held a destination section replaces
                ' AppState.DestinationPc; with bk True the existing value stays.
                If bk = False Then
                    AppState.DestinationPc = dd     '記録した作業のコピー先を採用する
                End If
            End If
        End If

        ' PcRole of 1 makes the current computer the destination and overrides any recorded
        ' one.
        If AppState.PcRole = 1 Then AppState.DestinationPc = AppState.ThisPc

        ' True means the control file existed and was read; the early False means it was absent.
        Return True    'コピー元先を読み取った
    End Function

    'コピーリスト 読み込み
    Private Sub LoadExeEntries()
        ' Reads the program list: two heading lines, then per record a four-digit number line and
        ' ten value lines, until a number line reads end in any case.
        Dim Flnm As String  'CopyFolder ファイル名表記
        Flnm = AppState.RecordInfoFolder & "\" & AppState.SavedExeInfoName
        'ファイル読み込み
        Dim objReader As IO.StreamReader = My.Computer.FileSystem.OpenTextFileReader(Flnm, System.Text.Encoding.Unicode)

        Dim Line As String
        Dim i As Integer
        Dim addr As Integer
        Dim cnt As Boolean
        '設定ファイルから読み取り
        Line = objReader.ReadLine   '見出し行
        Line = objReader.ReadLine   '1行目
        i = 0
        Do
            ' The slot comes from the loop count, not from the number in the file. Val(num) equals
            ' i for counts 0 to 9999, so a mismatched number line still lands at slot i. At i =
            ' 10000 the padded text is "0000", so a mismatched line there goes to slot 0.
            addr = i
            Dim num As String = "0000" & CStr(i)
            num = Strings.Right(num, 4)
            Line = objReader.ReadLine   '番号
            If (Line.ToLower) = "end" Then
                Exit Do
            End If
            If Line <> num Then
                addr = Val(num)
            End If
            ReDim Preserve AppState.BackupProgramItems(addr)  '読み込み場所番号までの配列の数をリサイズする
            AppState.BackupProgramItems(addr).DisplayName = objReader.ReadLine
            AppState.BackupProgramItems(addr).FileName = objReader.ReadLine      'パス
            AppState.BackupProgramItems(addr).FolderType = objReader.ReadLine     '動作コメント
            AppState.BackupProgramItems(addr).Name = objReader.ReadLine
            ' CInt and CBool raise exceptions on text they cannot convert, so Width, Index and
            ' IsActive must hold valid values; LastWrite is parsed by ParseTimestamp.
            AppState.BackupProgramItems(addr).Width = CInt(objReader.ReadLine)
            AppState.BackupProgramItems(addr).FileVersion = (objReader.ReadLine)
            AppState.BackupProgramItems(addr).Index = (CInt(objReader.ReadLine))   'サイズ
            AppState.BackupProgramItems(addr).LastWrite = ParseTimestamp(objReader.ReadLine)
            AppState.BackupProgramItems(addr).IsActive = CBool(objReader.ReadLine)
            AppState.BackupProgramItems(addr).Checksum = objReader.ReadLine
            ' IsExcludedSystemFile's result sets both IsPinned and IsHidden, so a file it flags
            ' starts out reserved and hidden.
            cnt = IsExcludedSystemFile(AppState.BackupProgramItems(addr).FileName, AppState.BackupProgramItems(addr).FolderType)
            AppState.BackupProgramItems(addr).IsPinned = cnt
            AppState.BackupProgramItems(addr).IsHidden = cnt
            If AppState.BackupProgramItems(addr).Index > 0 Then AppState.BackupProgramItems(addr).IsHidden = True    'ファイルがあって未解決なら、解決している様に表示
            i = i + 1
            ' The check follows the increment, so at most 10001 records (counts 0 to 10000) are
            ' read.
            If i > 10000 Then Exit Do    '規定ファイル数
        Loop
        ' One more line after the end marker is read and discarded.
        Line = objReader.ReadLine   'ENDなど

        objReader.Close()

    End Sub

    '無いファイル一覧 読み込み
    Private Sub LoadFileEntries()
        ' Reads the file list with no heading skip. The first number line arrives at count 0,
        ' which starts a scan forward to the line "0001". Everything before that line is
        ' discarded, including any heading, and records start at slot 1, leaving slot 0 at its
        ' default.
        Dim Flnm As String  'CopyFolder ファイル名表記
        Flnm = AppState.RecordInfoFolder & "\" & AppState.SavedFileInfoName

        'ファイル読み込み
        Dim objReader As IO.StreamReader = My.Computer.FileSystem.OpenTextFileReader(Flnm, System.Text.Encoding.Unicode)

        Dim Line As String
        Dim i As Integer
        Dim st As String
        Dim addr As Integer

        '設定ファイルから読み取り
        i = 0
        Do
            addr = i
            Line = objReader.ReadLine   '番号
            If (Line.ToLower) = "end" Then
                Exit Do
            End If
            ' This inner loop runs at most twice: once at count 0 for the scan, then again at
            ' count 1, where addr is 1 and the loop exits.
            Do
                Dim num As String = "0000" & CStr(i)
                num = Strings.Right(num, 4)
                If Line <> num Then
                    addr = Val(num)
                End If
                ReDim Preserve AppState.BackupFileItems(addr)  '読み込み場所番号までの配列の数をリサイズする
                If addr = 0 Then
                    Do Until Line = "0001" OrElse Line Is Nothing
                        Line = objReader.ReadLine
                    Loop
                    i = 1
                    addr = 1
                Else
                    Exit Do
                End If
            Loop
            ' If no "0001" line exists, the scan reaches the end of the file, Line is Nothing and
            ' reading stops with the array sized to a single element.
            If Line Is Nothing Then Exit Do

            ' Each record has nine value lines after its number: DisplayName, a type text,
            ' FileName, FolderType, Name, Index, a contents flag, LastWrite and Checksum.
            AppState.BackupFileItems(addr).DisplayName = objReader.ReadLine
            ' Only the exact type text "フォルダ" makes a folder; for files the type text itself is
            ' kept in Path.
            st = objReader.ReadLine      'ファイル/フォルダ
            AppState.BackupFileItems(addr).FileName = objReader.ReadLine      'パス
            AppState.BackupFileItems(addr).FolderType = objReader.ReadLine     '動作コメント
            AppState.BackupFileItems(addr).Name = objReader.ReadLine
            AppState.BackupFileItems(addr).Index = objReader.ReadLine      'サイズ
            Dim st2 As String = objReader.ReadLine      '中にファイルやフォルダがあるか
            AppState.BackupFileItems(addr).LastWrite = ParseTimestamp(objReader.ReadLine)
            AppState.BackupFileItems(addr).Checksum = objReader.ReadLine
            ' IsFolder marks folders. IsActive is True only when the contents line reads "フォルダあり"
            ' for a folder or "ファイルあり" for a file.
            If st = "フォルダ" Then
                AppState.BackupFileItems(addr).IsFolder = True    'フォルダを登録
                If st2 = "フォルダあり" Then
                    AppState.BackupFileItems(addr).Path = ("フォルダ")
                    AppState.BackupFileItems(addr).IsActive = True
                Else
                    AppState.BackupFileItems(addr).Path = ("フォルダ")
                    AppState.BackupFileItems(addr).IsActive = False
                End If
            Else    'ファイルを登録
                AppState.BackupFileItems(addr).IsFolder = False    'フォルダではない
                If st2 = "ファイルあり" Then
                    AppState.BackupFileItems(addr).Path = (st)
                    AppState.BackupFileItems(addr).IsActive = True
                Else
                    AppState.BackupFileItems(addr).Path = (st)
                    AppState.BackupFileItems(addr).IsActive = False
                End If
            End If
            i = i + 1
            ' As in LoadExeEntries, at most 10001 counts are read.
            If i > 10000 Then Exit Do    '規定ファイル数
        Loop
        Line = objReader.ReadLine   'ENDなど

        objReader.Close()

    End Sub

    'ドライブ情報の取得 設定ファイル
    Private Sub LoadLabelEntries()
        ' Reads the switch list: two heading lines, then per record a number line and four value
        ' lines.
        Dim fliN As String  'CopyFolder ファイル名表記
        fliN = AppState.RecordInfoFolder & "\" & AppState.SavedSwitchInfoName
        'ファイル読み込み
        Dim objReader As IO.StreamReader = My.Computer.FileSystem.OpenTextFileReader(fliN, System.Text.Encoding.Unicode)

        Dim Line As String
        Dim sIt As String
        Dim apt As Integer
        Dim ss As String
        Dim addr As Integer
        '設定ファイルから読み取り
        Line = objReader.ReadLine   '見出し行
        Line = objReader.ReadLine   '1行目
        apt = 0
        Do
            addr = apt
            Dim num As String = "0000" & CStr(apt)
            num = Strings.Right(num, 4)
            Line = objReader.ReadLine   '番号
            If (Line.ToLower) = "end" Then
                Exit Do
            End If
            If Line <> num Then
                addr = Val(num)
            End If
            ' The array is sized by addr but written through apt; the two are equal for every
            ' count below 10000.
            ReDim Preserve AppState.BackupLinkEntries(addr)  '読み込み場所番号までの配列の数をリサイズする
            AppState.BackupLinkEntries(apt).SwitchText = objReader.ReadLine
            Dim lbl As String = ""      'Label
            ' lenfi packs two values. Its first character is the front flag, and characters 3 to 8
            ' reading "LABEL=" introduce a label made of everything after character 8. Example: "前
            ' LABEL=DATA" gives sIt "前" and lbl "DATA"; a line shorter than 9 characters gives no
            ' label.
            Dim lenfi As String = objReader.ReadLine
            ' sIt is declared outside the loop and set only when lenfi is not empty, so an empty
            ' line keeps the flag of the previous record.
            If Len(lenfi) >= 1 Then
                sIt = Mid(lenfi, 1, 1)
            End If
            If Len(lenfi) >= 9 Then
                If Mid(lenfi, 3, 6) = "LABEL=" Then
                    lbl = Strings.Right(lenfi, Len(lenfi) - 8)
                End If
            End If
            ss = objReader.ReadLine     'アクティブ状態
            AppState.BackupLinkEntries(apt).Index = objReader.ReadLine      'デバイスタイプ
            ' Only the exact text "前" sets IsFront.
            If sIt = "前" Then
                AppState.BackupLinkEntries(apt).IsFront = True     '交換しない
            Else
                AppState.BackupLinkEntries(apt).IsFront = False      ' 交換する
            End If
            ' Only the exact text "使用" marks the entry as used.
            If ss = "使用" Then
                AppState.BackupLinkEntries(apt).IsUsed = True    'アクティブ
            Else
                AppState.BackupLinkEntries(apt).IsUsed = False
            End If
            AppState.BackupLinkEntries(apt).Label = lbl
            apt = apt + 1
            If apt > 10000 Then Exit Do    '規定ファイル数
        Loop
        Line = objReader.ReadLine   'ENDなど
        objReader.Close()

    End Sub

    '実行記録一覧 読み込み
    Private Sub LoadItemEntries()
        ' Reads the execution records: one heading line, then the same scan to "0001" as
        ' LoadFileEntries, so records start at slot 1. Each record has a number line and nine
        ' value lines.
        Dim fliN As String  'CopyFolder ファイル名表記
        fliN = AppState.RecordInfoFolder & "\" & AppState.SavedRecordInfoName

        'ファイル読み込み
        Dim objReader As IO.StreamReader = My.Computer.FileSystem.OpenTextFileReader(fliN, System.Text.Encoding.Unicode)

        Dim Line As String
        Dim apt As Integer
        Dim addr As Integer
        Line = objReader.ReadLine   '見出し行
        '設定ファイルから読み取り
        apt = 0
        Do
            addr = apt
            Line = objReader.ReadLine   '番号
            If (Line.ToLower) = "end" Then
                Exit Do
            End If
            Do
                Dim num As String = "0000" & CStr(apt)
                num = Strings.Right(num, 4)
                If Line <> num Then
                    addr = Val(num)
                End If
                ReDim Preserve AppState.BackupExecutionRecords(addr)  '読み込み場所番号までの配列の数をリサイズする
                If addr = 0 Then
                    Do Until Line = "0001" OrElse Line Is Nothing
                        Line = objReader.ReadLine
                    Loop
                    apt = 1
                    addr = 1
                Else
                    Exit Do
                End If
            Loop
            If Line Is Nothing Then Exit Do
            ' This repeats the resize from the inner loop with the same addr; from here on, apt
            ' equals addr.
            ReDim Preserve AppState.BackupExecutionRecords(addr)  '読み込み場所番号までの配列の数をリサイズする
            Line = objReader.ReadLine
            AppState.BackupExecutionRecords(apt).ExeName = Line
            Dim us As Boolean = CBool(objReader.ReadLine)
            AppState.BackupExecutionRecords(apt).IsEnabled = us
            Dim dt As Integer = 0
            Line = objReader.ReadLine
            Dim rr As String
            ' The executable path may carry a suffix. If its last character is not e or E, the
            ' line is scanned from the end: a lowercase e stops the scan and keeps the text up to
            ' it, while a "/" found first puts the number after it into dt and keeps the text
            ' before it. Example: "C:\app\run.exe/3" gives dt 3 and "C:\app\run.exe", and
            ' "C:\app\run.exe  " is cut to "C:\app\run.exe". A line with neither character is left
            ' unchanged.
            rr = Strings.Right(Line, 1).ToLower
            If rr <> "e" Then
                For i As Integer = Len(Line) To 1 Step -1
                    rr = Mid(Line, i, 1)
                    If rr = "e" Then
                        Line = Mid(Line, 1, i)
                        i = 0
                    ElseIf rr = "/" Then
                        rr = Mid(Line, i + 1, Len(Line) - i + 1 - 1)
                        dt = Val(rr)
                        Line = Mid(Line, 1, i - 1)
                        i = 0
                    End If
                Next
            End If
            Dim ky As String = Line
            AppState.BackupExecutionRecords(apt).ExePath = ky

            Line = objReader.ReadLine
            AppState.BackupExecutionRecords(apt).FilePath = Line
            Dim y As String
            y = objReader.ReadLine
            AppState.BackupExecutionRecords(apt).FrontSwitch = y
            Line = objReader.ReadLine
            AppState.BackupExecutionRecords(apt).BackSwitch = Line
            Dim u As String
            u = objReader.ReadLine
            Dim o As Integer = 0, h As Integer = 0, m As Integer
            ' A value longer than 4 characters is read at fixed positions 1-2, 4-5 and 7-8 into
            ' Hour, Minute and Second, so "01:02:03" gives 1, 2 and 3. A shorter value goes wholly
            ' into Second, with Hour and Minute left at 0.
            If Len(u) > 4 Then
                o = Val(Mid(u, 1, 2))
                h = Val(Mid(u, 4, 2))
                m = Val(Mid(u, 7, 2))
            Else
                m = Val(u)
            End If

            '秒のみの場合
            AppState.BackupExecutionRecords(apt).Second = m

            AppState.BackupExecutionRecords(apt).Hour = o
            AppState.BackupExecutionRecords(apt).Minute = h
            Dim ss As String
            ' This line is also split at positions 1-2, 4-5 and 7-8; for example, "05:10:02" gives
            ' StartDelay 5, EndDelay 10 and Repeat 2. Unlike Val above, CInt throws when a part is
            ' empty or not numeric, so all three positions need digits.
            ss = objReader.ReadLine
            Dim o3, h3, m3 As Integer
            o3 = CInt(Mid(ss, 1, 2))
            AppState.BackupExecutionRecords(apt).StartDelay = o3
            h3 = CInt(Mid(ss, 4, 2))
            AppState.BackupExecutionRecords(apt).EndDelay = h3
            m3 = CInt(Mid(ss, 7, 2))
            AppState.BackupExecutionRecords(apt).Repeat = m3
            Line = objReader.ReadLine
            Dim bk As Boolean = CBool(Line)      'exeが構成ファイルなら真 ( または例外ファイル)
            AppState.BackupExecutionRecords(apt).IsStartup = bk
            apt = apt + 1
            ' At most 10001 counts are read, as in the other loaders.
            If apt > 10000 Then Exit Do    '規定ファイル数
        Loop
        Line = objReader.ReadLine   'ENDなど
        objReader.Close()

    End Sub

    '無いEXE一覧 書き込み
    Public Sub SaveExeReport()
        ' Overwrites the unresolved-program list in RecordFolder: two heading lines, then four
        ' lines per entry (number, FileName, Description, status), and a closing END.
        ' ResolveExeList reads exactly this layout.
        Dim fliN As String  'CopyFolder ファイル名表記
        If System.IO.Directory.Exists(AppState.RecordFolder) = False Then
            IO.Directory.CreateDirectory(AppState.RecordFolder)
        End If
        fliN = AppState.RecordFolder & "\" & AppState.UnresolvedExeList
        'ファイル書き込み
        Dim objWriter As IO.StreamWriter = My.Computer.FileSystem.OpenTextFileWriter(fliN, False, System.Text.Encoding.Unicode)
        objWriter.WriteLine("Exe :未解決一覧")
        objWriter.WriteLine(" ")
        '設定ファイルの書き込み
        Dim addr As Integer = -1
        Dim datnm As String = ""
        For i As Integer = 0 To AppState.BackupProgramItems.Length - 1
            Dim st As String
            ' Entries with an empty FileName are skipped, and the numbering counts only written
            ' entries, so numbers run consecutively from 0000 and need not match array positions.
            If AppState.BackupProgramItems(i).FileName <> "" Then
                ' IsSelected is checked before IsPinned, so an entry that is both selected and
                ' pinned is written as 解決.
                If AppState.BackupProgramItems(i).IsSelected = True Then
                    st = "解決"
                ElseIf AppState.BackupProgramItems(i).IsPinned = True Then
                    st = "予約"
                Else
                    st = "未解決"
                End If
                addr = addr + 1
                datnm = CStr("0000" & addr)
                datnm = Strings.Right(datnm, 4)
                objWriter.WriteLine(datnm)
                objWriter.WriteLine(AppState.BackupProgramItems(i).FileName)
                objWriter.WriteLine(AppState.BackupProgramItems(i).Description)
                objWriter.WriteLine(st)
            End If
        Next
        objWriter.WriteLine("END")
        objWriter.Close()
    End Sub

    '無いファイル一覧 書き込み
    Public Sub SaveFileReport()
        ' Writes the file list from BackupFileItems in the same four-line layout as SaveExeReport,
        ' with the same status order and consecutive numbering.
        Dim fliN As String  'CopyFolder ファイル名表記
        If System.IO.Directory.Exists(AppState.RecordFolder) = False Then
            IO.Directory.CreateDirectory(AppState.RecordFolder)
        End If
        fliN = AppState.RecordFolder & "\" & AppState.UnresolvedFileList
        'ファイル書き込み
        Dim objWriter As IO.StreamWriter = My.Computer.FileSystem.OpenTextFileWriter(fliN, False, System.Text.Encoding.Unicode)
        objWriter.WriteLine("File :未解決一覧")
        objWriter.WriteLine(" ")
        '設定ファイルの書き込み
        Dim addr As Integer = -1
        Dim datnm As String = ""
        For i As Integer = 0 To AppState.BackupFileItems.Length - 1
            Dim st As String
            If AppState.BackupFileItems(i).FileName <> "" Then
                If AppState.BackupFileItems(i).IsSelected = True Then
                    st = "解決"
                ElseIf AppState.BackupFileItems(i).IsPinned = True Then
                    st = "予約"
                Else
                    st = "未解決"
                End If
                addr = addr + 1
                datnm = CStr("0000" & addr)
                datnm = Strings.Right(datnm, 4)
                objWriter.WriteLine(datnm)
                objWriter.WriteLine(AppState.BackupFileItems(i).FileName)
                objWriter.WriteLine(AppState.BackupFileItems(i).Description)
                objWriter.WriteLine(st)
            End If
        Next
        objWriter.WriteLine("END")
        objWriter.Close()
    End Sub

    '無いEXE一覧 読み込み
    Public Sub ResolveExeList()
        ' The counters and AllExesResolved are reset first. When the list file is missing, the
        ' method returns with them in that state and leaves the button text untouched.
        AppState.ExesResolved = 0 : AppState.ExesUnresolved = 0
        AppState.AllExesResolved = False
        If System.IO.Directory.Exists(AppState.RecordFolder) = False Then
            IO.Directory.CreateDirectory(AppState.RecordFolder)
        End If
        Dim fliN As String  'CopyFolder ファイル名表記
        fliN = AppState.RecordFolder & "\" & AppState.UnresolvedExeList
        'ファイル読み込み
        If Not (System.IO.File.Exists(fliN)) Then Exit Sub
        Dim objReader As IO.StreamReader = My.Computer.FileSystem.OpenTextFileReader(fliN, System.Text.Encoding.Unicode)

        Dim apt As Integer
        Dim addr As Integer
        Dim Line As String
        '設定ファイルから読み取り
        Line = objReader.ReadLine   '見出し行
        ' These two reads skip the two heading lines that SaveExeReport writes.
        Line = objReader.ReadLine   '1行目
        apt = 0
        addr = -1
        Dim datnm As String = ""
        Do
            Line = objReader.ReadLine   '番号
            ' Setting apt to 10000000 on the end marker makes the check after the increment leave
            ' the loop.
            If (Line.ToLower) = "end" Then
                apt = 10000000
            Else
                Dim wtm As String
                Dim wfli As String
                wfli = objReader.ReadLine
                Dim wf2 As String
                wf2 = objReader.ReadLine
                wtm = objReader.ReadLine
                addr = -1
                ' Entries are matched to programs by exact FileName; the first match is used, and
                ' j = 100000 ends the search. A line that names no loaded program is skipped and
                ' counted nowhere.
                If wfli <> "" Then    'exe名にあてはまるかどうか
                    For j As Integer = 0 To AppState.BackupProgramItems.Length - 1
                        Dim nm As String = AppState.BackupProgramItems(j).FileName
                        If nm <> "" Then
                            If wfli = nm Then
                                addr = j
                                j = 100000
                            End If
                        End If
                    Next

                    If addr >= 0 Then
                        ' 未解決 clears both flags. 解決 sets IsSelected and 予約 sets IsPinned, each
                        ' leaving the other flag as it was, and both count as resolved. Any other
                        ' status text changes neither the flags nor the counters.
                        If wtm = "未解決" Then
                            AppState.BackupProgramItems(addr).IsSelected = False
                            AppState.BackupProgramItems(addr).IsPinned = False
                            AppState.BackupProgramItems(addr).Description = wf2
                            AppState.ExesUnresolved = AppState.ExesUnresolved + 1    '未解決
                        ElseIf wtm = "解決" Then
                            AppState.BackupProgramItems(addr).Description = wf2
                            AppState.BackupProgramItems(addr).IsSelected = True
                            AppState.ExesResolved = AppState.ExesResolved + 1    '解決
                        ElseIf wtm = "予約" Then
                            AppState.BackupProgramItems(addr).Description = wf2
                            AppState.BackupProgramItems(addr).IsPinned = True
                            AppState.ExesResolved = AppState.ExesResolved + 1    '解決
                        End If
                        ' When Description names an existing file, its last write time goes to
                        ' Modified and ClassifyPath's result goes to Note.
                        If System.IO.File.Exists(wf2) = True Then   'ヒントファイル
                            Dim hi As Date
                            hi = System.IO.File.GetLastWriteTime(wf2)      '保存時間
                            AppState.BackupProgramItems(addr).Modified = hi
                            Dim lbt As String = ""
                            Dim lbc As String = ClassifyPath(wf2, lbt)
                            AppState.BackupProgramItems(addr).Note = lbc
                        End If
                    End If
                End If
            End If

            apt = apt + 1
            If apt > 100000 Then Exit Do    '規定ファイル数
        Loop
        objReader.Close()
        ' AllExesResolved becomes True only when no entry was read as unresolved.
        If AppState.ExesUnresolved = 0 Then
            AppState.AllExesResolved = True
            ' Example: 5 resolved and 0 unresolved shows "全 5個 解決", while 2 unresolved and 5
            ' resolved shows "未解決 2  解決 5". A list with no entries also counts as all resolved.
            MissingExesButton.Text = "無いEXE一覧" & vbCrLf & "全 " & AppState.ExesResolved & "個 解決"
        Else
            MissingExesButton.Text = "無いEXE一覧" & vbCrLf & "未解決 " & AppState.ExesUnresolved & "  解決 " & AppState.ExesResolved
        End If
    End Sub
End Class

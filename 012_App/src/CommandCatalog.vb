''' <summary>
''' Keeps a category-to-extension table, reconciles the program's shared menu, rule and selection
''' arrays, and imports saved command records as new schedule entries. BuildExtensionTable turns the
''' name/extension pairs in categorySource into CategoryNames and an Extensions grid, then sorts
''' each row with SortExtensionRow. ResolveItemLinks walks SelectedEntries and ScheduleRules,
''' repairs indices that fall past the end, and writes each rule's RetryLimit and Message; it builds
''' on the starting values that ResetItems writes. LoadCommandData reads CommandData.dat into
''' entries, then either registers only the options or creates one schedule entry per record through
''' the engine field. It then refreshes the shared state and moves the selection to the newest entry
''' through SelectNewEntry.
''' </summary>
Public Class CommandCatalog
    ''' <summary>
    ''' Receives imported records in LoadCommandData and supplies the kind and time that
    ''' SelectNewEntry matches against.
    ''' </summary>
    Private engine As New ScheduleEngine()

    ''' <summary>
    ''' Read as pairs from index 2: the even index holds a category name and the odd index its
    ''' extension list. Space, "*", "." and ";" all act as separators. Reading stops at the first
    ''' pair whose two strings are both empty. Indices 0 and 1 are not read; row 0 is set to "なし"
    ''' directly.
    ''' </summary>
    Private categorySource() As Object = {"なし", "", _
                         "不定", "", _
                         "フォルダ", "", "VIEWER", "*.jpg;*.jpeg;*.jpe;*.jfif;*.png;*.bmp;*.dib;*.tiff;*.tif;*.gif;*.piclist;*.giflist;", _
                         "短時音楽", "*.mid;*.midi;*.mp3;*.wma;*.wav", _
                         "短時動画", "mov avi mp4 wmv gif", _
                         "短時ﾀｲﾏｰ", "png jpg jpeg bmp tif tiff gif dib jpe jfif wmf emf exif wav", _
                         "一般画像", "png jpg jpeg bmp tif tiff gif dib jpe jfif wmf emf exif", _
                         "一般音楽", "Mid rmi midi wav snd ay aifc wma mp3 wpl", _
                         "一般動画", "mov avi mpg mp4 wmv mpeg mpg m1v m2v mod mp2 mpa mpe ifo vob", _
                         "文字", "txt text doc rtf chm dat", _
                         "WEB", "url htm html mht mhtml", _
                         "簡易ﾀｲﾏｰ", _
                         "", _
                         "", _
                         "", _
                         "", _
                         "", _
                         "", _
                         "", _
                         "", _
                         "", _
                         "", _
                         "", _
                         "", _
                         "", _
                         "", _
                         "", _
                         "", _
                         "", _
                         "", _
                         ""}
    ''' <summary>
    ''' Index 0 holds "なし" and 1..LastIndex hold the categories. BuildExtensionTable shrinks the
    ''' array to LastIndex + 1 items.
    ''' </summary>
    Public CategoryNames(40) As String
    ''' <summary>
    ''' Column 0 of each row holds the category name. Columns 1..MaxExtensionCount hold extensions
    ''' as "." plus upper-case letters and digits, with empty strings after the last one.
    ''' BuildExtensionTable replaces this grid with one sized exactly to the categories and the
    ''' widest row.
    ''' </summary>
    Public Extensions(40, 40) As String
    Public MaxExtensionCount As Integer = 0

    ''' <summary>
    ''' Highest category row, used as the bound when all rows are sorted.
    ''' </summary>
    Public LastIndex As Integer = 0
    ''' <summary>
    ''' Slot 0 is never filled; imported records start at index 1.
    ''' </summary>
    Private entries(0) As CommandEntry
    ''' <summary>
    ''' These four fields hold the program, file, extra and option of the last record passed to
    ''' engine.AddScheduleEntry, so that SelectNewEntry can find that entry after the refresh.
    ''' </summary>
    Private lastProgram As String ''引き継ぎ無し用
    Private lastFile As String
    Private lastExtra As String
    Private lastOption As String
    ''' <summary>
    ''' Set to True just before the file is read, and set back to False on each exit of
    ''' LoadCommandData after that point.
    ''' </summary>
    Public IsImporting As Boolean = False

    Public Sub BuildExtensionTable()

        Dim msettej(,) As String '作成ＢＯＸ用
        Dim i As Integer = 0
        Dim tfile As String
        Dim options As String
        ' Counts the categories. Each pass checks the pair at msort*2 and msort*2+1 and increments
        ' i. Setting msort to 10000 ends the loop, and the decrement cancels that pass's
        ' increment, so i equals the number of non-empty pairs. With the list above, pairs 1 to 12
        ' run from "不定" to "簡易ﾀｲﾏｰ" and pair 13 is empty, which gives i = 12.
        For msort = 1 To 100
            tfile = categorySource(msort * 2 + 0)
            options = categorySource(msort * 2 + 1)
            If tfile = "" And options = "" Then
                msort = 10000
                i = i - 1
            End If
            i = i + 1
        Next

        Dim tfiles(i) As String
        Dim option2(i) As String
        For msets = 1 To i
            tfiles(msets) = categorySource(msets * 2 + 0)
            ' A trailing space is appended so that the parser below flushes the last extension,
            ' which has no separator after it.
            option2(msets) = categorySource(msets * 2 + 1) & " "
        Next msets

        CategoryNames(0) = "なし"
        For tcal = 1 To i
            CategoryNames(tcal) = tfiles(tcal)
            Dim kk As Integer = 1
            Extensions(tcal, 0) = tfiles(tcal)
            Dim op As String = option2(tcal)
            Dim m As String = "" ''対象用バッファ
            ' Splits the list on space, "*", "." and ";". It keeps only ASCII letters and digits,
            ' upper-cased, and drops any other character. For example, "*.mid;*.midi; " yields
            ' ".MID" and ".MIDI", and "Mid rmi" yields ".MID" and ".RMI". Each token is placed in
            ' the next column starting at 1, and MaxExtensionCount follows the widest row.
            For tfor1 = 1 To Len(op)
                Dim b As String
                Dim s As String = Mid(op, tfor1, 1)
                Dim s2 As String = s.ToLower
                If s = " " Or s = "*" Or s = "." Or s = ";" Then
                    If m <> "" Then '区切り記号に来た 読み込んでいるで
                        Extensions(tcal, kk) = "." & m
                        If MaxExtensionCount <= kk Then MaxExtensionCount = kk
                        kk = kk + 1
                        m = ""
                    End If
                Else
                    If ("a" <= s2 And s2 <= "z") Or ("0" <= s And s <= "9") Then
                        b = s2.ToUpper
                        m = m & b

                    End If
                End If
            Next
        Next

        ' Sized exactly to i rows past 0 and MaxExtensionCount columns past 0. The copy below
        ' reads from the full 41-by-41 Extensions grid.
        ReDim msettej(i, MaxExtensionCount)

        For msort = 0 To i
            For tofor2 = 0 To MaxExtensionCount
                msettej(msort, tofor2) = Extensions(msort, tofor2)
            Next
        Next


        CategoryNames(0) = "なし"
        msettej(0, 0) = "なし"
        ' Row 1 is "不定", which has an empty list, so its first column receives "*".
        msettej(1, 1) = "*"
        LastIndex = i
        ' CategoryNames now has i + 1 items, and SortExtensionRow uses that length as its row
        ' bound.
        ReDim Preserve CategoryNames(i)
        ' Clone gives Extensions a separate array of the new size in place of the 41-by-41 grid.
        ' The sort below works on this array.
        Extensions = msettej.Clone
        Dim sd As Integer = 0

        d_ext_sort()

    End Sub
    ' 拡張子一覧ソート
    Private Sub d_ext_sort()
        ' Visits rows 0..LastIndex. Rows named "なし" or "不定" are skipped inside SortExtensionRow.
        For i = 0 To LastIndex
            SortExtensionRow(i)
        Next
    End Sub
    '拡張子お一列を並び替え
    Public Sub SortExtensionRow(ByVal s As Integer)
        '対象外なら終わる
        Dim i As Integer
        Dim sbuf As String
        ''有効範囲外の値なら戻る
        If s < 0 Then Exit Sub
        If s > CategoryNames.Length - 1 Then Exit Sub
        ''対象外なら戻る
        If CategoryNames(s) = "なし" Then Exit Sub
        If CategoryNames(s) = "不定" Then Exit Sub

        '列ソート
        For j = 1 To MaxExtensionCount
            Dim ind As Integer
            sbuf = Extensions(s, j)
            ' Bubble sort over columns 1..MaxExtensionCount using VB string comparison;
            ' MaxExtensionCount passes are enough. Pairs that involve an empty string are not
            ' swapped, and because extensions are stored contiguously from column 1, empty columns
            ' stay at the end. Example: .WAV, .MID, .MP3 becomes .MID, .MP3, .WAV.
            For i = 1 To MaxExtensionCount - 1
                Dim tcur As String
                Dim tnext As String
                ind = i + 1
                tcur = Extensions(s, i)
                If tcur <> "" Then '文字があった
                    tnext = Extensions(s, ind)
                    If tnext <> "" Then
                        If tcur > tnext Then ''tnext<tcurになってしまった
                            Extensions(s, ind) = tcur
                            Extensions(s, i) = tnext
                        End If
                    End If
                End If
            Next
        Next

    End Sub


    '項目ソート
    Public Sub ResolveItemLinks()

        '識別用
        Dim fileex As Integer = 0
        Dim tdirex As Integer = 0
        Dim t10min As Integer = 0
        Dim timer As Integer = 0
        Dim tmusic As Integer = 0
        Dim tmovie As Integer = 0
        Dim thttp As Integer = 0


        ' Finds the MenuItems index of each known program or file by comparing paths without
        ' regard to case. An unmatched one stays 0, and a later item with the same path overrides
        ' an earlier one.
        For msort = 0 To MenuItems.Length - 1

            Dim chel As String
            chel = MenuItems(msort).Path

            If chel <> "" Then chel = chel.ToLower
            If chel = "" Then Continue For   ''空なら次の行へ

            If chel = SemiTransparentViewerExeName.ToLower Then
                tdirex = msort ' フォルダVIEW
            ElseIf chel = SimpleTimerExeName.ToLower Then
                t10min = msort '簡易タイマー
            ElseIf chel = ShortMusicExeName.ToLower Then
                tmusic = msort '短時間音楽
            ElseIf chel = ShortVideoExeName.ToLower Then

                tmovie = msort ' 短時間動画
            ElseIf chel = ShortTimerExeName.ToLower Then
                timer = msort '短時間タイマー
            ElseIf chel = ShortcutFileName.ToLower Then ''一般画像フォルダ
                fileex = msort
            ElseIf chel = HelpFileName.ToLower Then
                thttp = msort ''httpファイル
            End If
        Next

        '-----項目の整理
        ''フォルダリンクor参照を行う

        For msel2 = 0 To SelectedEntries.Length - 1
            Dim tfolderi As Integer
            Dim fileindex As Integer
            Dim userA As Integer
            Dim filename As String
            ' Width is treated as a folder index, PositionX as an index of an active rule and
            ' PositionY as an index of an inactive rule, as the lookups below show.
            With SelectedEntries(msel2)
                tfolderi = .Width
                fileindex = .PositionX
                userA = .PositionY
                filename = .IconFilePath
            End With

            '項目リンク
            Dim akak As Integer ''あか＝画像
            akak = -1
            ' An index past the end of ScheduleRules is relinked to the first active rule whose
            ' Name equals IconFilePath. If there is none, the link falls back to rule 0,
            ' IconFilePath is cleared and Tag becomes "なし".
            If fileindex > ScheduleRules.Length - 1 Then
                For client5 = 0 To ScheduleRules.Length - 1
                    If ScheduleRules(client5).IsActive Then
                        If ScheduleRules(client5).Name = filename Then
                            akak = client5
                            client5 = 100000
                        End If
                    End If
                Next
                '片方リンクして片方が欠けている場合の処理「削除」
                If akak >= 0 Then
                    SelectedEntries(msel2).PositionX = akak
                    fileindex = akak
                Else
                    SelectedEntries(msel2).PositionX = 0
                    SelectedEntries(msel2).IconFilePath = ""
                    SelectedEntries(msel2).Tag = "なし"
                    fileindex = 0


                End If


            End If

            Dim rlease As String = SelectedEntries(msel2).Category
            Dim akao As Integer

            ''あお＝実行ファイル
            akao = -1
            ' Same repair for the inactive rule, matched on Category. If nothing matches, the link
            ' falls back to rule 0, Category is cleared and Alias becomes "なし".
            If userA > (ScheduleRules.Length - 1) Then

                For client6 = 0 To ScheduleRules.Length - 1
                    If Not ScheduleRules(client6).IsActive Then
                        If ScheduleRules(client6).Name = rlease Then
                            akao = client6
                            client6 = 100000
                        End If
                    End If
                Next

                '片方リンクして片方が欠けている場合の処理「削除」
                If akao >= 0 Then
                    SelectedEntries(msel2).PositionY = akao
                    userA = akao
                Else
                    SelectedEntries(msel2).PositionY = 0
                    SelectedEntries(msel2).Category = ""
                    SelectedEntries(msel2).[Alias] = "なし"

                    userA = 0
                End If



            End If
            '-----併用チェック，存在チェック(フォルダarray)'
            Dim tedi As String
            Dim tcheck As Integer

            ' RetryLimit gathers the folder index of the entries that use a rule. A value of 0
            ' takes the entry's Width, an equal value stays, and a different value becomes -1.
            ' Example: entries with Width 3 and 3 leave 3, while Width 3 followed by Width 5
            ' leaves -1. Rules with an empty Name are left untouched.
            tedi = ScheduleRules(fileindex).Name
            If tedi <> "" Then
                tcheck = ScheduleRules(fileindex).RetryLimit ''実行指定フォルダ
                If tcheck = 0 Then  '指定なしの時
                    ScheduleRules(fileindex).RetryLimit = tfolderi
                Else
                    If tcheck <> tfolderi Then
                        'データに無い
                        ScheduleRules(fileindex).RetryLimit = -1 '不定
                    End If
                End If
            End If

            tedi = ScheduleRules(userA).Name
            If tedi <> "" Then
                tcheck = ScheduleRules(userA).RetryLimit
                If tcheck = 0 Then
                    ScheduleRules(userA).RetryLimit = tfolderi

                Else

                    If tcheck <> tfolderi Then
                        'データと合ってない
                        ScheduleRules(userA).RetryLimit = -1 '不定
                    End If
                End If
            End If
        Next
        '-----存在チェック(項目array)
        For msel3 = 0 To ScheduleRules.Length - 1
            Dim tedi As String
            tedi = ScheduleRules(msel3).Name
            If tedi <> "" Then
                Dim tcom As String
                ' A rule whose name contains a "/専..." part equal to one of the five dedicated
                ' commands is pinned to the MenuItems index found in the first pass. Details is
                ' checked the same way only when such a part exists but matches none of the five.
                ' On a match, Message takes that item's path and the remaining checks are skipped.
                tcom = ExtractDedicatedCommand(tedi)
                If tcom <> "" Then
                    Dim tmatch As Boolean = True
                    Dim tsel As Integer = 0
                    If tcom = "専V" Then
                        tsel = tdirex
                    ElseIf tcom = "専用簡易タイマー" Then
                        tsel = t10min
                    ElseIf tcom = "専用短時音楽" Then
                        tsel = tmusic
                    ElseIf tcom = "専用短時動画" Then
                        tsel = tmovie
                    ElseIf tcom = "専用短時間タイマー" Then
                        tsel = timer
                    Else
                        tcom = ScheduleRules(msel3).Details
                        If tcom = "専V" Then
                            tsel = tdirex
                        ElseIf tcom = "専用簡易タイマー" Then
                            tsel = t10min
                        ElseIf tcom = "専用短時音楽" Then
                            tsel = tmusic
                        ElseIf tcom = "専用短時動画" Then
                            tsel = tmovie
                        ElseIf tcom = "専用短時間タイマー" Then
                            tsel = timer
                        Else
                            tmatch = False
                        End If
                    End If
                    If tmatch Then
                        ScheduleRules(msel3).RetryLimit = tsel
                        ScheduleRules(msel3).Message = MenuItems(tsel).Path
                        Continue For
                    End If
                End If

                Dim op As Integer
                Dim od As String
                Dim checklen As String

                ' Names that begin with "/演奏開始" (or " /演奏開" after one space) and end with "秒後終了"
                ' go to the ShortcutFileName item. RetryLimit from the folder pass decides the
                ' result: 0 or -1 takes that item, the same index keeps it, and any other index
                ' marks the rule "不定" with -1.
                checklen = Mid(tedi, 1, 5)  '5文字
                od = Right(tedi, 4)
                op = ScheduleRules(msel3).RetryLimit
                If (checklen = "/演奏開始" Or checklen = " /演奏開") And od = "秒後終了" Then
                    If op = 0 Or op = -1 Then
                        ScheduleRules(msel3).RetryLimit = fileex
                        ScheduleRules(msel3).Message = MenuItems(fileex).Path
                    ElseIf op <> fileex Then
                        ScheduleRules(msel3).RetryLimit = -1
                        ScheduleRules(msel3).Message = "不定"
                        ' Each of the three "不定" branches writes a different Resolution string.
                        ScheduleRules(msel3).Resolution = "@1@1@1@1@"
                    Else
                        ScheduleRules(msel3).RetryLimit = fileex
                        ScheduleRules(msel3).Message = MenuItems(fileex).Path
                    End If
                Else
                    '' URLか？

                    checklen = Mid(tedi, 1, 4).ToLower
                    ' Names that start with "http" in any case, or with " htt" after one space,
                    ' are tied to the HelpFileName item.
                    If checklen = "http" Or checklen = " htt" Then
                        ScheduleRules(msel3).RetryLimit = thttp
                        ScheduleRules(msel3).Message = MenuItems(thttp).Path
                    Else
                        ' A Message that is already "不定" stays unresolved. Any other Message is
                        ' looked up without regard to case among MenuItems from index 1, so item 0
                        ' is never chosen here.
                        If ScheduleRules(msel3).Message = "不定" Then
                            '不定である
                            ScheduleRules(msel3).RetryLimit = -1
                            ScheduleRules(msel3).Message = "不定"
                            ScheduleRules(msel3).Resolution = "@2@2@2@2@"
                        Else
                            '正式名称にフォルダが書かれて有る場合

                            Dim filename As String = ScheduleRules(msel3).Message
                            If filename <> "" Then filename = filename.ToLower
                            Dim flag As Boolean = False
                            Dim folder As Integer = -1
                            For msel4 = 1 To MenuItems.Length - 1
                                Dim ftar As String
                                ftar = MenuItems(msel4).Path.ToLower
                                If ftar = filename Then
                                    folder = msel4
                                    flag = True
                                    msel4 = 10000
                                End If
                            Next
                            If flag = True Then
                                'OK
                                ScheduleRules(msel3).RetryLimit = folder
                                ScheduleRules(msel3).Message = MenuItems(folder).Path

                            Else
                                ScheduleRules(msel3).RetryLimit = -1
                                ScheduleRules(msel3).Message = "不定"
                                ScheduleRules(msel3).Resolution = "@3@3@3@"

                            End If

                        End If

                    End If


                End If

            End If
        Next

    End Sub
    '項目リセット
    Public Sub ResetItems()

        ' Clears RetryLimit and Message on every rule, the fields that ResolveItemLinks fills in.
        For client4 = 0 To ScheduleRules.Length - 1
            With ScheduleRules(client4)
                .RetryLimit = 0
                .Message = ""
            End With
        Next

    End Sub
    'コマンド
    Private Function ExtractDedicatedCommand(ByVal tcommand As String) As String
        ''まずは調べてーな・・・
        Dim tmid As String = ""
        ' Returns the text from "専" up to the next slash after the first "/専". A "/" is appended
        ' so that a command at the end still has a closing slash. Example: "abc/専V/x" becomes
        ' "abc/専V/x/": the opening is found at position 5 and the close at 7, so the result is
        ' "専V". Text without "/専" gives "".
        If tcommand = "" Then Return ""
        tcommand = tcommand & "/"
        Dim i As Integer = 0
        Dim i2 As Integer = 0
        For mids = 1 To Len(tcommand)
            Dim forr As String
            forr = Mid(tcommand, mids, 1)

            If forr = "/" Then
                If i = 0 Then
                    If mids <> Len(tcommand) Then
                        forr = Mid(tcommand, mids + 1, 1)
                        ' Only the first "/" directly followed by "専" opens the command; earlier
                        ' slashes are passed over.
                        If forr = "専" Then i = mids + 1
                    End If

                Else
                    i2 = mids - 1
                    ' Moving mids to the end stops the scan at the first slash after the opening
                    ' one.
                    mids = Len(tcommand)

                End If
            End If

        Next
        If i = 0 Then Return ""
        If i2 = 0 Then Return ""

        tmid = Mid(tcommand, i, (i2 - i) + 1)


        Return tmid
    End Function
    'コマンドファイル読み込み
    Public Sub LoadCommandData()
        Dim dih As String = ""
        Dim res As MsgBoxResult
        Dim tfilename As String
        ' A missing file, or one of 10 bytes or fewer, ends the method with IsImporting still
        ' unchanged.
        tfilename = StartTimeLogFolder & "\CommandData.dat"
        If Not System.IO.File.Exists(tfilename) Then Exit Sub '開かなかった為戻る
        If FileLen(tfilename) <= 10 Then Exit Sub
        IsImporting = True
        Dim InputText As System.IO.StreamReader
        ' The file is read as UTF-16 (Encoding.Unicode).
        InputText = My.Computer.FileSystem.OpenTextFileReader(tfilename, System.Text.Encoding.Unicode)
        Dim i As Integer = 0
        Try
            'ファイルを最後まで読み込む
            Do
                Dim tread As String
                tread = InputText.ReadLine()
                ' Reading ends at a line "end" in any case. Without such a line, ReadLine returns
                ' Nothing at the end of the file and ToLower throws. The Catch below then closes
                ' the reader, and the records read so far are kept.
                If tread.ToLower = "end" Then Exit Do
                If Len(tread) <> 0 Then

                    Dim tcrad As String
                    tcrad = Mid(tread, 1, 1)
                    ' A record is a marker line "✔" or "×" with the category from the third
                    ' character onward. It is followed by a file-path line, an option line and a
                    ' fourth line that is read but not used. All four lines are read before any
                    ' filtering, so skipped records do not shift the lines that follow.
                    If tcrad = "✔" Or tcrad = "×" Then
                        ''内容を保存

                        Dim tcmd As String
                        Dim tdo As String
                        Dim tdo1 As String
                        Dim tdo2 As String

                        tdo = Mid(tread, 3, Len(tread) - 2)
                        tdo1 = InputText.ReadLine()
                        tcmd = InputText.ReadLine()
                        tdo2 = InputText.ReadLine()

                        ' Only these four categories are kept; records of any other category are
                        ' skipped.
                        If tdo = "簡易タイマー" Then
                        ElseIf tdo = "短時音楽" Then
                        ElseIf tdo = "短時動画" Then
                        ElseIf tdo = "短時間タイマー" Then
                        Else
                            Continue Do
                        End If
                        ''ここでファイル確認
                        If tcrad = "×" Then Continue Do ''この行は読み込まない
                        ' The file placeholder "ファイル指定なし" and paths that do not exist become "".
                        ' The option placeholder "オプションなし" also becomes "".
                        If tdo1 = "ファイル指定なし" Then
                            tdo1 = ""
                        ElseIf Not System.IO.File.Exists(tdo1) Then
                            tdo1 = ""
                        End If

                        If tcmd = "オプションなし" Then
                            tcmd = ""
                        Else
                            dih = tcmd
                        End If

                        ' i starts at 0 and is incremented before the ReDim, so the first record
                        ' lands in entries(1) and the array length is the record count plus one.
                        i = i + 1
                        ReDim Preserve entries(i)
                        entries(i).Category = tdo
                        entries(i).FilePath = tdo1
                        entries(i).Arguments = tcmd

                    End If
                End If
            Loop


            InputText.Close() '閉じる

        Catch ex As Exception

            Dim tdir As Integer = 0

            InputText.Close()
        End Try

        ' A second Close runs in its own Try, and any exception from it is discarded.
        Try


            InputText.Close()
        Catch ex As Exception
            Dim ttest As Integer = 0

        End Try
        ' Cancel ends the import with nothing registered and No registers only the options. Any
        ' other result falls through and creates full entries.
        res = MessageBoxHelper.ShowMessageBox("オプションと項目を登録しますか", "オプション登録", 30, "項目ライン全部", "オプションのみ", "キャンセル")
        If res = MsgBoxResult.Cancel Then
            IsImporting = False
            Exit Sub
        End If
        If res = MsgBoxResult.No Then
            Dim mb As String = ""
            Dim tfor As Integer
            Dim tfor2 As Integer
            ' For each record that has an option, the loop searches the inactive rules for that
            ' Name. If none is found, it puts the option into FourthTextBox and "専 " plus the
            ' category into FirstTextBox, calls TryAddSecondaryOption and searches again. At most
            ' four searches run; the fifth pass shows the failure message. entries(0) has no
            ' option and is skipped.
            For tfor = 0 To entries.Length - 1
                ''最初のタイプ
                Dim opname As String = entries(tfor).Arguments
                Dim opfind As Integer
                Dim tfind As String
                Dim tman As Integer
                If opname <> "" Then
                    Dim findname As String
                    findname = opname
                    opfind = -1
                    tfind = "専 " & entries(tfor).Category
                    ' mb keeps the category of the last record with an option; it picks the
                    ' program to select below.
                    mb = entries(tfor).Category
                    tman = 0
                    Do
                        tman = tman + 1
                        If tman >= 5 Then
                            ShowInfoMessage("OPTION 登録に失敗しました")
                            Exit Do
                        End If

                        For tfor2 = 0 To ScheduleRules.Length - 1
                            Dim tcompar As String
                            Dim tcom2 As Boolean
                            tcompar = ScheduleRules(tfor2).Name
                            tcom2 = ScheduleRules(tfor2).IsActive
                            If Not tcom2 And tcompar = findname Then
                                opfind = tfor2
                                tfor2 = 10000
                            End If
                        Next
                        If findname = "" Then Exit Do
                        If opfind <> -1 Then Exit Do
                        MainFormInstance.FourthTextBox.Text = findname
                        MainFormInstance.FirstTextBox.Text = tfind
                        MainFormInstance.TryAddSecondaryOption()

                    Loop

                End If

            Next tfor

            ' Maps that category to its program name and selects the MenuItems item with that
            ' path, searching from index 1, through ClickCount.
            Dim sai As String = ""
            If mb = "簡易タイマー" Then
                sai = SimpleTimerExeName
            ElseIf mb = "短時音楽" Then
                sai = ShortMusicExeName
            ElseIf mb = "短時動画" Then
                sai = ShortVideoExeName
            ElseIf mb = "短時間タイマー" Then
                sai = ShortTimerExeName
            End If

            If sai <> "" Then

                Dim tser As Integer
                Dim i2 As Integer
                For tser = 1 To MenuItems.Length - 1
                    If MenuItems(tser).Path.ToLower = sai.ToLower Then
                        ClickCount = tser '選択
                        tser = 10000
                    End If
                    i2 = 0
                Next

                If ClickCount > 0 Then  ''選択かけてー
                    MainFormInstance.AnimateToPosition()

                End If

            End If
            ' Clears IsImporting, then refreshes in the same order that the full import uses.
            IsImporting = False
            TimerInstance.ResetAndCountReferences()
            TimerInstance.BuildDisplayLabels()
            SettingsInstance.ResolveItemLinks()
            MainFormInstance.UpdateTrackFlags()
            Exit Sub

        End If

        ' Each record becomes a schedule entry through engine.AddScheduleEntry. entries(0) and
        ' records of other categories reach the Continue For and are skipped.
        For tadd1 = 0 To entries.Length - 1
            Dim tstart As Date = CDate("2020/01/01 01:00:00")
            tstart = FindFreeTimerSlot()


            With entries(tadd1)
                Dim tcmd As String
                Dim ts3 As String = ""
                Dim ts As Boolean = False
                Dim tfile As String = "使わず　" & FormatTime(tstart)
                Dim ts2 As String = .FilePath
                Dim ts5 As String = ""
                Dim topt As String = .Arguments
                Dim ts4 As String = ""
                ' Uses the same "専 " prefix as the options-only branch.
                Dim fleck As String = "専 " & .Category
                Dim tseek As Boolean = False ''気に行ったら項目として登録して上げる

                tcmd = .Category
                If tcmd = "簡易タイマー" Then
                    ts3 = SimpleTimerExeName

                ElseIf tcmd = "短時音楽" Then
                    ts3 = ShortMusicExeName

                ElseIf tcmd = "短時動画" Then
                    ts3 = ShortVideoExeName

                ElseIf tcmd = "短時間タイマー" Then
                    ts3 = ShortTimerExeName

                Else
                    Continue For
                End If
                engine.AddScheduleEntry(ts, tfile, ts3, ts2, ts5, topt, ts4, fleck, tseek)
                ' Keeps the values of the last record added, for SelectNewEntry after the loop.
                lastProgram = ts3
                lastFile = ts2
                lastExtra = ts5
                lastOption = topt

            End With
        Next

        IsImporting = False
        TimerInstance.ResetAndCountReferences()
        TimerInstance.BuildDisplayLabels()
        SettingsInstance.ResolveItemLinks()
        MainFormInstance.UpdateTrackFlags()
        ' Selects the last row first; SelectNewEntry then moves the selection to the entry
        ' matching the last record, if it finds one.
        SelectedRow = SelectedEntries.Length - 1
        MainFormInstance.SelectEntry(SelectedRow)
        SelectNewEntry(lastProgram, lastFile, lastExtra, lastOption)

        MainFormInstance.ResetState() ' OPSへすり抜けできるから
    End Sub

    ''' <summary>
    ''' Pads each part to two digits, so 9:05:07 becomes "09:05:07". The date part is dropped.
    ''' </summary>
    Private Function FormatTime(ByVal tdate As Date) As String

        Dim stra As String = ""
        stra = stra & Right("00" & tdate.Hour.ToString(), 2) & ":"
        stra = stra & Right("00" & tdate.Minute.ToString(), 2) & ":"

        stra = stra & Right("00" & tdate.Second.ToString(), 2)

        Return stra
    End Function

    ''' <summary>
    ''' Starts at 01:00:00 and checks the SelectedEntries with AlphaLevel 14, comparing UsageCount
    ''' with the hour, Rank with the minute and SortIndex with the second. A taken slot moves on by
    ''' one minute; minute 60 carries into the hour, and hour 24 wraps to 0 and adds 5 seconds.
    ''' Example: 01:00:00 and 01:01:00 taken gives 01:02:00, and 23:59:00 taken gives 00:00:05.
    ''' </summary>
    Private Function FindFreeTimerSlot() As String
        Dim tflag As Boolean
        Dim thou As Integer = 1
        Dim tmin As Integer = 0
        Dim tsec As Integer = 0
        Dim tstra As String

        Do
            tflag = False
            For tsta = 0 To SelectedEntries.Length - 1
                With SelectedEntries(tsta)
                    If .AlphaLevel = 14 Then ''簡単タイマー
                        ' The nested single-line If statements form a three-way match; setting
                        ' tsta to 10000 ends the scan.
                        If .UsageCount = thou Then If .SortIndex = tsec Then If .Rank = tmin Then tflag = True : tsta = 10000

                    End If

                End With
            Next
            If tflag Then
                tmin = tmin + 1
                If tmin = 60 Then
                    tmin = 0
                    thou = thou + 1
                    If thou = 24 Then
                        thou = 0
                        tsec = tsec + 5
                        If tsec >= 60 Then
                            ' Seconds wrap with an offset, so 55 + 5 = 60 becomes 1.
                            tsec = tsec - 60 + 1

                        End If
                    End If
                End If
            Else
                Exit Do
            End If

        Loop

        tstra = ""
        tstra = tstra & Right("00" & thou.ToString(), 2) & ":"
        tstra = tstra & Right("00" & tmin.ToString(), 2) & ":"
        tstra = tstra & Right("00" & tsec.ToString(), 2)

        Return tstra
    End Function
    ''新しい項目を選択
    Private Sub SelectNewEntry(ByVal tfn As Object, ByVal tdir As Object, ByVal tex As Object, ByVal tdemo As Object)
        Dim tc6th As Integer
        Dim tc7th As Integer
        Dim tc8th As Integer
        Dim tc9th As Integer

        Dim tslot As Integer
        ' Looks for the entry whose kind, hour, minute and second equal engine's Selected values
        ' and whose Arguments, WorkingFolder, IconFilePath and Category equal the four arguments.
        ' If none matches, the selection is left unchanged.
        With engine
            tc6th = .SelectedKind
            tc7th = .SelectedHour
            tc8th = .SelectedMinute
            tc9th = .SelectedSecond
        End With

        tslot = -1
        For tkei = 0 To SelectedEntries.Length - 1
            With SelectedEntries(tkei)
                If .AlphaLevel = tc6th Then
                    If .UsageCount = tc7th And .Rank = tc8th And .SortIndex = tc9th Then
                        If .Arguments = tfn AndAlso .WorkingFolder = tdir AndAlso .IconFilePath = tex AndAlso .Category = tdemo Then
                            tslot = tkei : tkei = 10000
                        End If

                    End If
                End If
            End With
        Next
        If tslot < 0 Then Exit Sub

        ''とりあえず更新した、素早く参照しなければ・・・
        SelectedRow = tslot : MainFormInstance.SelectEntry(SelectedRow)
        ' Each shared value is set just before the MainFormInstance call on the same line, taking
        ' the entry's Width, Height and PositionY in turn. LoadCurrentItem runs last.
        ClickCount = SelectedEntries(tslot).Width : MainFormInstance.AnimateToPosition()
        DragStartX = SelectedEntries(tslot).Height : MainFormInstance.AnimateScrollOffset()
        ReadCount = SelectedEntries(tslot).PositionY : MainFormInstance.ScrollToOption(CStr(tdemo), False)
        MainFormInstance.LoadCurrentItem()
    End Sub
    ''最新項目を登録
    Public Sub AddScheduleEntry(ByVal tfile, ByVal tdir, ByVal topt, ByVal tdemo)
        Dim tcal As String
        Dim tfile2 As Integer
        Dim tdir2 As Integer
        Dim topt2 As Integer
        Dim demon2 As Integer
        Dim thou As Integer
        Dim tmin As Integer
        Dim tsec As Integer
        ' Maps tfile to the MenuItems index with the same path, ignoring case, or to the first
        ' empty path when tfile is empty. The same rule maps tdir against AlternateMenuItems, topt
        ' against active rules and tdemo against inactive rules. A lookup with no match leaves its
        ' index at 0.
        For tnum = 0 To MenuItems.Length - 1
            tcal = MenuItems(tnum).Path
            If tfile = "" Then
                If tcal = "" Then tfile2 = tnum : tnum = 10000

            Else
                If tcal <> "" Then If tcal.ToLower = tfile.tolower Then tfile2 = tnum : tnum = 10000
            End If
        Next

        For tnum2 = 0 To AlternateMenuItems.Length - 1
            Dim tsca As String
            tsca = AlternateMenuItems(tnum2).Path
            If tdir = "" Then
                If tsca = "" Then tdir2 = tnum2 : tnum2 = 10000
            Else
                If tsca <> "" Then If tsca.ToLower = tdir.tolower Then tdir2 = tnum2 : tnum2 = 10000

            End If
        Next
        ' These two calls run between the menu lookups and the rule lookups, so any rule they add
        ' is seen by the loops below.
        MainFormInstance.TryAddSecondaryOption()
        MainFormInstance.TryAddPrimaryOption()
        For tnum3 = 0 To ScheduleRules.Length - 1
            Dim tsac As String
            tsac = ScheduleRules(tnum3).Name
            If ScheduleRules(tnum3).IsActive Then
                If topt = "" Then
                    If tsac = "" Then topt2 = tnum3 : tnum3 = 10000
                Else
                    If tsac <> "" Then If tsac.ToLower = topt.tolower Then topt2 = tnum3 : tnum3 = 10000
                End If
            End If
        Next
        '' デモオプション
        For tnum4 = 0 To ScheduleRules.Length - 1

            tcal = ScheduleRules(tnum4).Name

            If Not ScheduleRules(tnum4).IsActive Then
                If tdemo = "" Then
                    If tcal = "" Then demon2 = tnum4 : tnum4 = 10000
                Else

                    If tcal <> "" Then If tcal.ToLower = tdemo.tolower Then demon2 = tnum4 : tnum4 = 10000

                End If
            End If
        Next

        ' Because unmatched indices stay 0, these exits happen only when an array is empty.
        If tfile2 >= MenuItems.Length Then Exit Sub
        If tdir2 >= AlternateMenuItems.Length Then Exit Sub
        If topt2 >= ScheduleRules.Length Then Exit Sub
        If demon2 >= ScheduleRules.Length Then Exit Sub

        ' An entry that already has the same four indices in Width, Height, PositionX and
        ' PositionY is selected instead of adding a new one.
        For tnext = 0 To SelectedEntries.Length - 1
            With SelectedEntries(tnext)
                If .Width = tfile2 Then
                    If .Height = tdir2 Then
                        If .PositionX = topt2 Then
                            If .PositionY = demon2 Then
                                MainFormInstance.SelectEntry(tnext)
                                Exit Sub

                            End If
                        End If
                    End If
                End If
            End With
        Next

        ' thou, tmin and tsec are not assigned before this point, so the candidate time is 0:0:0
        ' on that date. If IsDuplicateEntry reports a clash, one second is added with carries and
        ' the time is rebuilt once. An hour that reaches 24 ends the method without registering.
        OpenCount = 14
        LastOpenedTime = CDate("2020/01/01 " & thou.ToString & ":" & tmin.ToString & ":" & tsec.ToString)
        If LastOpenedTime.Year < 2000 Then LastOpenedTime = DateAdd(DateInterval.Year, CachedIndex, LastOpenedTime)
        If MainFormInstance.IsDuplicateEntry() Then
            tsec = tsec + 1
            If tsec >= 60 Then
                tsec = 0
                tmin = tmin + 1
                If tmin >= 60 Then
                    tmin = 0
                    thou = thou + 1
                    If thou >= 24 Then Exit Sub
                End If
            End If
            LastOpenedTime = CDate("2020/01/01 " & thou.ToString & ":" & tmin.ToString & ":" & tsec.ToString)
            If LastOpenedTime.Year < 2000 Then LastOpenedTime = DateAdd(DateInterval.Year, CachedIndex, LastOpenedTime)
        End If
        ' The four indices are placed in the shared fields before RegisterNewEntry runs.
        ClickCount = tfile2 : DragStartX = tdir2 : ReadyCount = topt2 : ReadCount = demon2
        With MainFormInstance
            .RegisterNewEntry() : .AnimateToPosition() : .AnimateScrollOffset()
            ' Scrolls to the inactive-rule option when tdemo is set, otherwise to topt with True,
            ' and otherwise to an empty name with False.
            If tdemo <> "" Then
                .ScrollToOption(CStr(tdemo), False)
            Else
                If topt <> "" Then
                    .ScrollToOption(CStr(topt), True)
                Else
                    .ScrollToOption(CStr(tdemo), False)
                End If

            End If
        End With

    End Sub

    ''' <summary>
    ''' Holds one imported record. Within this class only Category, FilePath and Arguments are
    ''' written or read.
    ''' </summary>
    Public Structure CommandEntry
        Dim Enabled As Boolean
        Dim Category As String   '種類
        Dim FilePath As String
        Dim Arguments As String
        Dim SortKey As Integer
        Dim GroupId As Integer
        Dim Weight As Integer
    End Structure


End Class

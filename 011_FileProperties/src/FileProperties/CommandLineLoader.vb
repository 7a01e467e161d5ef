' Reads the program's command line from StoragePaths.CommandLine, splits it into a timer file path
' and slash-prefixed options, and applies both to ClockForm. ProcessCommandLine is the entry
' point: it strips quotes and spaces, moves an option block written before the path to after it,
' cuts path from options at the first "/", then checks the extension against SupportedExtensions
' (which ParseExtensionList must fill beforehand) and checks that the file exists. Options go
' through fn_Detect_subOptimon, which splits them into name/value pairs and hands each pair to
' fn_Detect_Option to set TotalSeconds, ImageSize and the smoothness radios. The countdown fields
' on ClockForm are then set from TotalSeconds, and Set_Timer copies the sound or image to the
' StoragePaths locations. Rejected input shows a message and stops the process with End.
Imports System.IO

Namespace FileProperties
Public Class CommandLineLoader
    ''' <summary>
    ''' Gates fn_Test; with the initial False, ProcessCommandLine uses the stored command line
    ''' unchanged.
    ''' </summary>
    Private flag_test As Boolean = False
    ''' <summary>
    ''' Working copy of the parsed time; its initial 60 does not reach TotalSeconds, which stays 0
    ''' when no time option is given.
    ''' </summary>
    Private intTime As Integer = 60
    ''' <summary>
    ''' Everything from the first "/" to the end of the argument; it is filled only when options
    ''' were found.
    ''' </summary>
    Private strOption2 As String
    Private strFilePath As String = ""
    Private strExt As String = ""
    ''' <summary>
    ''' Extensions with a leading dot, compared case-insensitively from index 1 up, so
    ''' IsSupportedExtension does not read index 0. Until ParseExtensionList fills the array, every
    ''' entry is Nothing and no extension matches.
    ''' </summary>
    Public SupportedExtensions(5) As String
    ''' <summary>
    ''' Countdown length in seconds, set by the time options; ProcessCommandLine splits it into
    ''' minutes and seconds for ClockForm.
    ''' </summary>
    Public TotalSeconds As Integer = 0
    ''' <summary>
    ''' Clock picture edge in pixels; 0 means no size option was seen, and ProcessCommandLine turns
    ''' that into 192 when options exist.
    ''' </summary>
    Public ImageSize As Integer = 0
    ''' <summary>
    ''' Written by fn_Detect_subOptimon for the value being parsed and read by fn_Detect_Option, so
    ''' for each option the two must run in that order.
    ''' </summary>
    Private TimeHasColon As Boolean = False


    '.exeを変えてテスト用にする
    Private Sub fn_Test(ByRef argFile As String)
        Dim res As MsgBoxResult
        If flag_test = True Then
            res = MsgBox("テスト音楽にしますか", MsgBoxStyle.YesNo)
            If res = MsgBoxResult.No Then flag_test = False
        End If
        If flag_test = True And res = MsgBoxResult.Yes Then
            argFile = Application.StartupPath & "\効果音.wav /秒12"
            argFile = Application.StartupPath & "\画像 - コピー (2).jpg /秒12"
            argFile = " /秒12"
            argFile = Application.StartupPath & "\画像.jpg /秒12"
            argFile = Application.StartupPath & "\inＵＦＯ1.wav /秒12"
            argFile = " /秒12/特大"
            argFile = "C:\Users\testuser\Videos\サンプル動画\踊りミニスカ2.avi"
            argFile = " /秒12"
            argFile = Application.StartupPath & "\画像 - コピー (2).jpg /秒12"
        End If
        StoragePaths.CommandLine = argFile
    End Sub

    ''' <summary>
    ''' Parses and applies the command line. It exits silently on an empty line and ends the whole
    ''' process on a misplaced command, an unparsable path, an unsupported extension or a missing
    ''' file.
    ''' </summary>
    Public Sub ProcessCommandLine()
        'コマンドラインを引数として取得{AP_PATH,PAT1,PAT2・・}
        Dim argFile As String
        Try
            argFile = StoragePaths.CommandLine
        Catch ex As Exception
            argFile = ""
        End Try
        If flag_test = True Then fn_Test(argFile) 'テスト用のみ有効にする
        Dim flag_readCommand As Boolean = False
        Dim err As Boolean = False
        If argFile = "" Then Exit Sub
        ' True whenever the text contains any "/", even one inside a path; this selects the
        ' option-aware cleanup below.
        Dim flag_pickup As Boolean = fn_Pickup_File_OptionSigh(argFile) 'パラメータ取得
        Dim flag_pathMoved As Boolean
        Dim moji As String
        'ファイル名が含まれている場合
        If flag_pickup = False Then
            '最初の文字が「 」なら取り消す
            moji = Mid(argFile, 1, 1)
            ' Without options, at most one space and one quote are removed from each end: space
            ' then quote on the left, quote then space on the right.
            If moji = " " Then argFile = Mid(argFile, 2, Len(argFile) - 1)

            '最初が「"」なら取り消す
            moji = Mid(argFile, 1, 1)
            If moji = """" Then argFile = Mid(argFile, 2, Len(argFile) - 1)

            '最後が「"」なら取り消す
            moji = Microsoft.VisualBasic.Right(argFile, 1)
            If moji = """" Then argFile = Microsoft.VisualBasic.Left(argFile, Len(argFile) - 1)

            '最後が可能性が「 」なら取り消す
            moji = Microsoft.VisualBasic.Right(argFile, 1)
            If moji = " " Then argFile = Microsoft.VisualBasic.Left(argFile, Len(argFile) - 1)

        Else
            'パラメータを含んでいる場合
            fn_Trim_moji(argFile) '空白を取り除く

            '最初が「"」なら取り消す
            moji = Mid(argFile, 1, 1)
            If moji = """" Then argFile = Mid(argFile, 2, Len(argFile) - 1)

            '最後が「"」なら取り消す
            moji = Microsoft.VisualBasic.Right(argFile, 1)
            If moji = """" Then argFile = Microsoft.VisualBasic.Left(argFile, Len(argFile) - 1)

            ' The second trim removes spaces that were inside the stripped quote.
            fn_Trim_moji(argFile) '空白を取り除く

            '先頭が「/」ならファイル名を前に移動
            If Mid(argFile, 1, 1) = "/" Then
                ' fn_Rebirth_File_Option needs a drive path such as C:\ to find where the path
                ' starts; without one the text stays as it is.
                flag_pathMoved = False
                flag_readCommand = True
                fn_Rebirth_File_Option(argFile, flag_pathMoved) '最後尾に設定引数を設置してファイルを移動
                If argFile = "" Then
                    err = True
                End If
                If flag_pathMoved = False Then err = True
            End If

        End If

        Dim arg_sw As String = argFile
        'コマンドの位置を取得
        arg_sw = argFile
        ' Splits the text at the first "/": the path ends at the last half- or full-width
        ' non-space before it. With "C:\a.wav /秒12 ", pos is 10 and first_Pos is 8, so argFile
        ' becomes "C:\a.wav" and strOption2 becomes "/秒12 ".
        Dim pos As Integer = -1
        Dim first_Pos = 1
        For i = first_Pos To argFile.Length
            Dim mojimoji As String = Mid(argFile, i, 1)
            If mojimoji = "/" Then
                pos = i
                ' Setting the counter to the bound ends the loop after the first slash, so any
                ' later slashes stay inside strOption2.
                i = argFile.Length

                For i2 As Integer = pos - 1 To 1 Step -1
                    Dim sp As String = Mid(argFile, i2, 1)
                    If sp <> " " And sp <> ChrW(&H3000) Then
                        first_Pos = i2
                        i2 = 1
                    End If
                Next

            End If
        Next
        If pos <> -1 Then
            strOption2 = Mid(argFile, pos, Len(argFile) - pos + 1)
            ' When the slash is the first character, first_Pos stays 1 and the path is just "/".
            ' The next line clears it, leaving an options-only command.
            argFile = Mid(arg_sw, 1, first_Pos)

            If argFile = "/" Then argFile = ""
        End If
        '最初が「"」なら取り消す
        moji = Mid(argFile, 1, 1)
        ' Quotes are stripped again because the path may have been quoted before the options were
        ' cut off.
        If moji = """" Then argFile = Mid(argFile, 2, Len(argFile) - 1)

        '最後が「"」なら取り消す
        moji = Microsoft.VisualBasic.Right(argFile, 1)
        If moji = """" Then argFile = Microsoft.VisualBasic.Left(argFile, Len(argFile) - 1)

        If argFile = "/" Then
            With My.Forms.ClockForm
                .AnimationTimer.Interval = 3000
                .AnimationTimer.Enabled = True
                Dim msg As String
                msg = "コマンドはファイルの後ろに置いて下さい"
                MsgBox(msg)
                .Close()
                End
            End With
        End If
        If argFile <> "" Then
            Try
                ' Called only so that text Path cannot parse lands in the Catch; the extension
                ' itself is discarded.
                Dim kato As String = Path.GetExtension(argFile).ToLower
            Catch ex As Exception
                MsgBox(argFile & vbCrLf & "ファイル名が異常です")
                My.Forms.ClockForm.Close()
                End
            End Try
            Dim extention As String = Path.GetExtension(argFile)
            Me.strExt = extention

            ' Here err is True when the extension is listed, so False leads to rejection.
            err = IsSupportedExtension(extention)

            If err = False Then
                With My.Forms.ClockForm
                    ' The exit flag and the started animation timer are set before the modal
                    ' message box; after the box is dismissed, the form closes and End stops the
                    ' process.
                    .AnimationTimer.Interval = 7000
                    ._shouldExit = True
                    .AnimationTimer.Enabled = True
                    Dim file2 As String = Path.GetFileName(argFile)
                    Dim down2 As String = Path.GetDirectoryName(argFile)
                    Dim msg As String = "指定したファイル " & vbCrLf & down2 & "\" & vbCrLf & file2 & vbCrLf & "はタイマーで使用可能なファイルとして認識できませんでした"
                    MsgBox(msg)
                    .Close()
                    End
                End With
            End If
        End If
        If strOption2 <> "" Then
            Me.strFilePath = argFile
            fn_Detect_subOptimon(strOption2)
            ' fn_Detect_subOptimon sets ImageSize only for a size option, so otherwise the picture
            ' falls back to 192 pixels. Without any options this block is skipped and ImageSize
            ' stays 0.
            If Me.ImageSize = 0 Then
                Me.ImageSize = 192
                My.Forms.ClockForm.ClockPicture.Width = Me.ImageSize
                My.Forms.ClockForm.ClockPicture.Height = Me.ImageSize
            End If
        End If

        ' Existence is checked after option parsing, so size and smoothness settings have already
        ' been applied when a missing file ends the run.
        If argFile <> "" AndAlso System.IO.File.Exists(argFile) = False Then
            With My.Forms.ClockForm
                .AnimationTimer.Interval = 3000
                ._shouldExit = True
                .AnimationTimer.Enabled = True
                Dim file2 As String = Path.GetFileName(argFile)
                Dim down2 As String = Path.GetDirectoryName(argFile)
                Dim msg As String = "指定したファイル " & vbCrLf & down2 & "\" & vbCrLf & file2 & vbCrLf & "が見つかりません"
                MsgBox(msg)
                .Close()
                ' Pauses one second between closing the form and ending the process.
                System.Threading.Thread.Sleep(1000)
                End
            End With
        End If

        With My.Forms.ClockForm
            ' Splits TotalSeconds into whole minutes and leftover seconds, e.g. 125 gives 2 and 5.
            ' Int floors, so the seconds stay in 0..59 for non-negative input. The alarm hour is
            ' set to 0, and the alarm minute and second repeat the countdown.
            ._minutesLeft = Microsoft.VisualBasic.Int(Me.TotalSeconds / 60)
            ._secondsLeft = Me.TotalSeconds - ._minutesLeft * 60
            ._alarmHour = 0
            ._alarmMinute = ._minutesLeft
            ._alarmSecond = ._secondsLeft
        End With

        ' Runs only for a path that passed the extension and existence checks above.
        If argFile <> "" Then Set_Timer(argFile)

    End Sub


    ''' <summary>
    ''' Installs the chosen file. A sound or image is copied to its StoragePaths location. Any other
    ''' existing file switches the timer image to Sample3.png from the 使用Files folder, and the
    ''' process ends if that fallback is absent.
    ''' </summary>
    Private Sub Set_Timer(ByVal timerFile As Object)
        ' A directory ends the process once the message is closed, so the file branch below is not
        ' reached for it.
        If System.IO.Directory.Exists(timerFile) = True Then
            'フォルダ
            With My.Forms.ClockForm
                ._shouldExit = True
                .AnimationTimer.Interval = 5000
                .AnimationTimer.Enabled = True
                MsgBox("フォルダは指定できません")
                End
            End With
        End If
        If System.IO.File.Exists(timerFile) = True Then
            Dim kato As String = Path.GetExtension(timerFile).ToLower
            Select Case kato
                Case ".wav"
                    Open_Sound(timerFile)
                Case ".bmp", ".dib", ".jpg", ".jpeg", ".jpe", ".jfif", ".gif", ".png", ".tif", ".tiff"
                    Open_timer_image(timerFile)
                Case Else
                    Dim file_path As String = Application.StartupPath
                    ' GetDirectoryName of the startup path is its parent folder, so 使用Files is
                    ' looked up as a sibling of the startup folder.
                    file_path = System.IO.Path.GetDirectoryName(file_path) & "\使用Files"
                    Dim file_path2 As String
                    If Directory.Exists(file_path) = True Then
                        file_path2 = file_path & "\Sample3.png"
                        If File.Exists(file_path2) = True Then
                            StoragePaths.TimerImagePath = file_path2
                        Else
                            End
                        End If
                    Else
                        End
                    End If
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Validates the sound by starting and at once stopping background playback; any failure there
    ''' returns without touching TimerSoundPath. It then copies over TimerSoundPath, retrying once
    ''' after deleting the old copy. As a last resort it points TimerSoundPath at 効果音.wav in
    ''' 使用Files, ending the process if the folder exists but the file does not.
    ''' </summary>
    Private Sub Open_Sound(ByVal sound As String)

        Try
            With My.Computer
                .Audio.Play(sound, AudioPlayMode.Background)
                System.Threading.Thread.Sleep(1)
                .Audio.Stop()
                System.Threading.Thread.Sleep(10)
            End With
        Catch ex As Exception
            Exit Sub
        End Try


        Try
            File.Copy(sound, StoragePaths.TimerSoundPath, True)
        Catch ex As Exception
            Try
                ' The delete-and-retry runs only if the target exists; otherwise the fallback is
                ' not tried and the path stays as it was.
                If File.Exists(StoragePaths.TimerSoundPath) = True Then
                    System.Threading.Thread.Sleep(10)
                    System.IO.File.Delete(StoragePaths.TimerSoundPath)
                    System.Threading.Thread.Sleep(10)
                    File.Copy(sound, StoragePaths.TimerSoundPath, True)
                End If
            Catch ex2 As Exception
                Dim file_path As String = Application.StartupPath
                file_path = System.IO.Path.GetDirectoryName(file_path) & "\使用Files"
                ' If the 使用Files folder itself is missing, TimerSoundPath is left unchanged and
                ' the method returns.
                If Directory.Exists(file_path) = True Then
                    Dim file_path2 As String = file_path & "\効果音.wav"
                    If File.Exists(file_path2) = True Then
                        StoragePaths.TimerSoundPath = file_path2
                    Else
                        End
                    End If
                End If
            End Try
        End Try

    End Sub

    ''' <summary>
    ''' Uses the same copy, retry and fallback sequence as Open_Sound, but for TimerImagePath with
    ''' Sample3.png. Loading the file as a Bitmap first returns early for files GDI+ cannot decode.
    ''' </summary>
    Private Sub Open_timer_image(ByVal timer_image2 As String)
        'Imageオブジェクトを作成する
        Try
            Dim img3 As Bitmap = CType(Image.FromFile(System.IO.Path.GetFullPath(timer_image2)), Bitmap) ' GDI+ under Mono takes no path written with "\"
        Catch ex As Exception
            Exit Sub
        End Try

        Try
            File.Copy(timer_image2, StoragePaths.TimerImagePath, True)
        Catch ex As Exception
            Try
                If File.Exists(StoragePaths.TimerImagePath) = True Then
                    System.Threading.Thread.Sleep(10)
                    System.IO.File.Delete(StoragePaths.TimerImagePath)
                    System.Threading.Thread.Sleep(10)
                    File.Copy(timer_image2, StoragePaths.TimerImagePath, True)
                End If
            Catch ex2 As Exception
                Dim file_path As String = Application.StartupPath
                file_path = System.IO.Path.GetDirectoryName(file_path) & "\使用Files"
                If Directory.Exists(file_path) = True Then
                    Dim file_path2 As String = file_path & "\Sample3.png"
                    If File.Exists(file_path2) = True Then
                        StoragePaths.TimerImagePath = file_path2
                    Else
                        End
                    End If
                End If
            End Try
        End Try

    End Sub

    ''' <summary>
    ''' Returns True as soon as a "/" is found anywhere in the argument, and False for an empty one.
    ''' </summary>
    Private Function fn_Pickup_File_OptionSigh(ByVal argument As Object) As Boolean
        'パラメータを含んでいる場合
        For i = 1 To Len(argument)
            Dim moji As String = Mid(argument, i, 1)
            If moji = "/" Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Removes leading half-width and full-width (U+3000) spaces one at a time and keeps trailing
    ''' ones. An empty string stops at once because Mid returns an empty string.
    ''' </summary>
    Private Sub fn_Trim_moji(ByRef argument As Object)
        Do
            Dim moji As String = Mid(argument, 1, 1)
            If moji = " " Or moji = ChrW(&H3000) Then
                argument = Mid(argument, 2, Len(argument) - 1)
            Else
                Exit Do
            End If
        Loop
    End Sub

    'パラメータの設定がある場合
    Private Sub fn_Rebirth_File_Option(ByRef strArgument As String, ByRef pathMoved As Boolean)
        'ドライブ文字(C:\の":"の部分を得る)
        Dim workPoint As Integer = -1
        ' Finds the first ":\" from the second character; the drive letter is the character before
        ' the colon. Text before the drive letter is moved after the path with one separating
        ' space, so "/秒12 C:\a.wav" becomes "C:\a.wav /秒12 ".
        For i = 2 To Len(strArgument) - 1
            Dim work_str = Mid(strArgument, i, 2)
            If work_str = ":\" Then
                workPoint = i - 1
                i = 10000
            End If
        Next
        If workPoint = -1 Then
            pathMoved = False : Exit Sub
        End If
        ' workPoint - 1 is the count of characters before the drive letter, here the whole option
        ' block.
        Dim work2 As String = Mid(strArgument, 1, workPoint - 1)
        Dim work3 As String = Mid(strArgument, workPoint, Len(strArgument) - workPoint + 1)


        pathMoved = True
        strArgument = (work3 & " " & work2)
    End Sub

    ''' <summary>
    ''' Accepts either an extension or a full drive path. Values of three characters or fewer, such
    ''' as ".gi", are rejected outright, and any exception yields False.
    ''' </summary>
    Public Function IsSupportedExtension(ByVal extention As Object) As Boolean
        Try
            If extention = "" Then Return False
            If Len(extention) <= 3 Then Return False
            If Mid(extention, 1, 1) <> "." Then
                ' A path such as "C:\x.png" is reduced to its extension before the comparison.
                If Mid(extention, 2, 2) = ":\" Then extention = Path.GetExtension(extention)
            End If
            For i = 1 To SupportedExtensions.Length - 1
                If SupportedExtensions(i) <> "" Then
                    If SupportedExtensions(i).ToLower = extention.tolower Then Return True
                End If
            Next
            Return False
        Catch ex As Exception
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Parses a pattern list such as "*.wav;*.png;" into SupportedExtensions(1) = ".wav" and (2) =
    ''' ".png". ReDim sizes the array to the count of "*" and drops earlier entries. An entry is
    ''' stored only when a ";" follows it, so a last pattern without ";" is lost. Strings of three
    ''' characters or fewer, or with no "*", leave the array as it was.
    ''' </summary>
    Public Sub ParseExtensionList(ByVal optionStr As String)
        If Len(optionStr) <= 3 Then Exit Sub
        Dim keta As Integer
        Dim kei As Integer = 0
        Dim str As String
        For i = 1 To Len(optionStr)
            str = Mid(optionStr, i, 1)
            If str = "*" Then kei = kei + 1
        Next
        If kei = 0 Then Exit Sub
        keta = 0

        ReDim SupportedExtensions(kei)
        Dim work As String = ""
        For i = 1 To Len(optionStr)
            Dim moji As String = Mid(optionStr, i, 1)
            If moji = "*" Then
                keta = keta + 1
                work = ""
            ElseIf moji = ";" Then
                SupportedExtensions(keta) = work
            Else
                work = work & moji
            End If
        Next
    End Sub


    ''' <summary>
    ''' Walks every character of the option text, with a space appended as a terminator, and at each
    ''' "/" reads a name and a value for fn_Detect_Option. The name is the next character plus every
    ''' following one that is not a digit, "-", "x", "/", a space or a quote; the value runs from
    ''' there to the next "/" or space. For "/時間=1:30" the name is 時間 once the trailing "=" is
    ''' dropped, and the value is "1:30".
    ''' </summary>
    Private Sub fn_Detect_subOptimon(ByVal ikanpOption As Object)
        Dim Option_tmp As String = """"
        Dim Option_tmp_i As String = """"

        Dim keta As Integer
        ikanpOption = ikanpOption & " "
        keta = 0
        Dim before_a As Integer
        Dim after_a As String

        For i = 1 To Len(ikanpOption) - 1
            Dim moji As String = Mid(ikanpOption, i, 1)
            ' Upper-casing lets Latin names such as "timer" match "TIMER" in fn_Detect_Option.
            Dim moji2 As String = Mid(ikanpOption, i + 1, 1).ToUpper
            Dim stop_ As Integer = i + 1

            If i + 2 <= Len(ikanpOption) Then
                For i2 = i + 2 To Len(ikanpOption)
                    stop_ = i2
                    Dim moji3 As String = Mid(ikanpOption, i2, 1)
                    If "0" <= moji3 And moji3 <= "9" Or moji3 = "-" Then
                    ElseIf moji3.ToLower = "x" Then
                    ElseIf moji3 = "/" Then
                    ElseIf moji3 = " " Then
                    ElseIf moji3 = ChrW(&H3000) Then
                    ElseIf moji3 = Option_tmp Then
                    Else
                        moji2 = moji2 & moji3.ToUpper
                        Continue For
                    End If
                    ' Reached on the first value character; stop_ keeps that position as the start
                    ' of the value.
                    i2 = Len(ikanpOption)
                Next
            End If

            before_a = i
            If moji = "/" Then
                Dim to_str_tmp As String = Mid(ikanpOption, i + 1, 1)
                If to_str_tmp = "専" Then
                    ' Names starting with 専 are checked first and can end the process before any
                    ' option is applied.
                    fn_Detect_Special(ikanpOption, moji2, i)
                End If

                ' before_a becomes the index just before the next "/" or space that follows the
                ' first value character.
                For i2 = stop_ + 1 To Len(ikanpOption)
                    Dim moji3 As String = Mid(ikanpOption, i2, 1)
                    If moji3 = "/" Or moji3 = " " Or moji3 = ChrW(&H3000) Then
                        before_a = i2 - 1
                        i2 = Len(ikanpOption)
                    End If
                Next
                ' If no end was found, the value length becomes 0 and after_a is empty, as with a
                ' bare "/特大".
                If before_a < stop_ Then before_a = stop_ - 1
                If Len(moji2) >= 2 Then If Mid(moji2, Len(moji2), 1) = "=" Then moji2 = Mid(moji2, 1, Len(moji2) - 1)

                ' Two extra spaces keep Mid within bounds when the value runs to the end of the
                ' text.
                after_a = Mid(ikanpOption & "  ", stop_, before_a - stop_ + 1)


                ' Reset for each option so a colon in one value does not carry over to the next;
                ' the flag is set only for values of two or more characters.
                TimeHasColon = False
                If Len(after_a) >= 2 Then
                    For i2 = 1 To Len(after_a)
                        Dim moji3 As String = Mid(after_a, i2, 1)
                        If moji3 = ":" Then
                            TimeHasColon = True
                            i2 = 100000
                        End If
                    Next
                End If

                fn_Detect_Option(ikanpOption, moji2, after_a)
            End If
        Next

        ' Applies the last size option seen; with none, the picture keeps its size here.
        If ImageSize > 0 Then
            My.Forms.ClockForm.ClockPicture.Width = ImageSize
            My.Forms.ClockForm.ClockPicture.Height = ImageSize
        End If
    End Sub

    'オプションによるサイズの変更
    Private Sub fn_Detect_Option(ByVal strkei As String, ByVal strmei As String, ByVal strchi As String)
        ' Names are matched exactly after upper-casing; unknown names change nothing except the
        ' _clockSize assignment below.
        Select Case strmei
            Case "TIMER", "タイマー", "時間"
                ' A plain number is seconds read by Val, which takes the leading digits, so "90s"
                ' gives 90 and an empty value gives 0.
                If TimeHasColon = False Then
                    Me.intTime = Val(strchi)
                    Me.TotalSeconds = Me.intTime
                Else
                    Me.intTime = fn_CreateTimer(strchi)
                    Me.TotalSeconds = Me.intTime
                End If
            Case "秒"
                Me.intTime = Val(strchi)
                Me.TotalSeconds = Me.intTime
            Case "特大"
                ImageSize = 320
            Case "大"
                ImageSize = 255
            Case "中"
                ImageSize = 192
            Case "小"
                ImageSize = 128
            Case "超滑らか", "超滑"
                My.Forms.ClockForm.SuperSmoothRadio.Checked = True
            Case "滑らか", "滑"
                My.Forms.ClockForm.SmoothRadio.Checked = True
            Case "やや粗い", "や粗"
                My.Forms.ClockForm.NormalRadio.Checked = True
            Case "粗い", "粗"
                My.Forms.ClockForm.CoarseRadio.Checked = True
        End Select
        ' Runs after every option, so _clockSize follows ImageSize, which is still 0 for options
        ' parsed before any size option.
        My.Forms.ClockForm._clockSize = Me.ImageSize
    End Sub

    'タイマー時刻の設定
    Private Function fn_CreateTimer(ByVal argTime As String) As Integer
        ' Converts colon-separated time to seconds by counting fields: "1:02:03" gives
        ' 1*3600+2*60+3 = 3723, "1:30" gives 1*60+30 = 90, and a single field counts as seconds.
        ' Characters other than digits and ":" are ignored, and digits after a third colon are
        ' dropped.
        Dim intTime As Integer = 0
        Dim Out_day As String
        Dim Out_hour As String
        Dim Out_min As String
        Dim meisho As String
        Dim kazu As Integer = Len(argTime)
        Dim kei As Integer = 1
        For i = 1 To kazu
            Dim mojimoji As String = Mid(argTime, i, 1)
            If "0" <= mojimoji And mojimoji <= "9" Then
                If kei = 1 Then
                    Out_day = Out_day & mojimoji
                ElseIf kei = 2 Then
                    Out_hour = Out_hour & mojimoji
                ElseIf kei = 3 Then
                    Out_min = Out_min & mojimoji
                End If
            ElseIf mojimoji = ":" Then
                kei = kei + 1
            End If
        Next

        If Out_min <> "" Then
            meisho = Out_day & ":" & Out_hour & ":" & Out_min
            intTime = Val(Out_day) * 3600 + Val(Out_hour) * 60 + Val(Out_min)
        End If

        If Out_min = "" Then
            meisho = Out_day & ":" & Out_hour
            intTime = Val(Out_day) * 60 + Val(Out_hour)
        End If

        ' Checked last so a single field overrides the two-field result computed just above.
        If Out_hour = "" Then
            meisho = Out_day
            intTime = Val(Out_day)
        End If
        Return intTime

    End Function

    ''' <summary>
    ''' Rejects an option whose name starts with 専 unless it is one of the listed spellings. A
    ''' rejected option starts the form's tick timer with the alarm flag set, shows the message with
    ''' the executable's file name and ends the process.
    ''' </summary>
    Private Sub fn_Detect_Special(ByVal strKaku As String, ByVal argu As String, ByVal targetpos As Integer)

        If Mid(strKaku, targetpos + 1, 1) = "専" Then
            Select Case argu
                Case "", "専用短時間タイマー", "専用短時間タイマ", "専用短時T", "専用短時Ｔ", "専短時間タイマー", "専短時間タイマ", "専短時T", "専短時Ｔ"
                Case Else
                    Dim FName As String
                    FName = Path.GetFileName(Application.ExecutablePath)
                    My.Forms.ClockForm._alarmEnabled = True
                    My.Forms.ClockForm.TickTimer.Interval = 5000
                    My.Forms.ClockForm.TickTimer.Enabled = True
                    MsgBox(strKaku & vbCrLf & "このコマンドラインオプションは" & vbCrLf & "「" & FName & "」専用でないのが明白なので使用できません")
                    End
            End Select
        End If
    End Sub

End Class
End Namespace

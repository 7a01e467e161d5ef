' Saves a fixed, ordered list of AppState and SharedState values to a text file in the data folder
' and restores them at startup. LoadSettings is the entry point: it resolves the path and writes
' defaults for a missing or empty file. It then runs CheckSettingsFile, which compares the file's
' value count with the current list, and ReloadSettings, which reads and applies the file and
' resets on a bad header. Values are matched only by position, so CollectSettings, which fills
' settingLines for saving, and ApplySettings, which reads them back, must keep the same order.
' SaveSettings writes a Sub copy before the main file, so ReadSettingsFile can recover from an
' interrupted save.
Option Explicit On
Option Strict On

Public Class StartupSettings

    '設定項目 -------------------------------------------------------------------------------------------

    Public SettingsFileName As String = "起動時刻管理設定.dat"
    Private reservedNumber As Integer = 0
    ''' <summary>
    ''' A file's first field must equal this text or copyHeaderLine, or ReadSettingsFile sets
    ''' SaveStatus to 1; CountSettingLines also checks other starred lines against its length and
    ''' value.
    ''' </summary>
    Private headerLine As String = "＊＊＊＊　　起動マネージャ設定 20/09/20 Ver.0.9996（いじった場合の動作は保証されません）　　＊＊＊＊"
    Private copyHeaderLine As String = "＊＊＊＊　　起動マネージャコピー用設定　（いじった場合の動作は保証されません）　　＊＊＊＊"
    ''' <summary>
    ''' Ends the setting lines; SaveSettings follows it with the count, a 0 and "end", and
    ''' CountSettingLines strips that trailer by its position.
    ''' </summary>
    Private endLine As String = "＊＊＊＊　　ＥＮＤ　　＊＊＊＊"
    Private isCopyFile As Boolean = False

    'ステータス
    Public SaveStatus As Integer

    Public Enum SettingsState As Integer
        Unchanged = 0
        Modified = 1
        Invalid = 2
        Missing = 3
    End Enum

    Public DataAreaPath As String = Application.StartupPath & "\DataArea"

    Public Sub LoadSettings()

        dataFolder = AppState.StartTimeLogFolder
        If System.IO.Directory.Exists(dataFolder) = False Then System.IO.Directory.CreateDirectory(dataFolder)
        ' A name with ":\" at positions 2 and 3, as in a drive-letter path, is kept as is; any
        ' other name is joined to dataFolder.
        If Mid(SettingsFileName, 2, 2) = ":\" Then
        Else
            SettingsFileName = dataFolder & "\" & SettingsFileName
        End If

        ' First run: defaults are saved and the method returns before any check or read, leaving
        ' IsMinimizedToTray and NeedsRewrite True.
        If System.IO.File.Exists(SettingsFileName) = False Then '初めて起動した時
            ResetDefaults()
            SaveSettings()
            AppState.IsMinimizedToTray = True
            NeedsRewrite = True
            Exit Sub
        End If
        NeedsRewrite = False
        ' An empty file is rewritten with defaults but, unlike the missing case, loading goes on
        ' to check and read the rewritten file.
        If FileLen(SettingsFileName) = 0 Then
            'エラー消去されている
            ResetDefaults()
            SaveSettings()
            NeedsRewrite = True
        End If
        ' Order matters: CheckSettingsFile may back up a tampered folder or rewrite the file, and
        ' ReloadSettings then reads whatever is on disk.
        CheckSettingsFile()
        ReloadSettings()
    End Sub

    ''' <summary>
    ''' ElapsedSeconds and StepCount, though saved by CollectSettings, are not reset here and keep
    ''' their current values.
    ''' </summary>
    Public Sub ResetDefaults()
        '初期化を記述
        AppState.IsLocked = False
        AppState.IntervalSeconds = 10
        AppState.WarningSeconds = 0
        AppState.IsWarningShown = False
        AppState.IsSilent = True
        AppState.SampleCount = 0
        AppState.ShowBalloon = True
        AppState.UseSystemTray = True
        AppState.TickCount = 2
        AppState.ButtonCount = 0
        AppState.IsAccentVisible = True
        AppState.BorderAlpha = 128
        AppState.NegativeOffset = 256
        AppState.IsResizable = True
        AppState.IsTopmost = False
        AppState.ShowBottomRight = False
        AppState.IsFloating = False
        AppState.AutoStart = True
        AppState.ConfirmDelete = True
        AppState.ConfirmOnExit = False
        AppState.ConfirmClose = True
        AppState.RetentionDays = 10
        SharedState.TileColumns = 4
        SharedState.StartupIndex = 3

        Dim scale As Integer
        Dim pt As Integer
        Dim rec As Rectangle = My.Computer.Screen.Bounds
        pt = rec.Width
        If pt > rec.Height Then pt = rec.Height
        scale = 240
        ' The shorter screen side is scaled by 240/800 and rounded down to a multiple of 16,
        ' replacing the 256 set above; for a 1080-pixel side, 1080*240/800/16 = 20.25, Int gives
        ' 20, so the offset is 320.
        AppState.NegativeOffset = CInt(Int(pt * scale / 800 / 16) * 16)

    End Sub

    Public Sub CheckSettingsFile()
        '設定ファイルの値を読み込み項目と照らし合わせチェック
        Dim fileLineCount As Integer
        fileLineCount = CountSettingLines(SettingsFileName)

        If isTampered = True Then '旧設定を退避
            BackupDataFolder()
        End If

        ' CollectSettings sets lineCount to the current list size, 26, for the comparison below;
        ' it also overwrites settingLines with the current values.
        CollectSettings() '設定項目を収集

        If AppState.IsMinimizedToTray = True Then Exit Sub '設定ファイルが存在しない
        If isCopyFile = True Then Exit Sub

        '設定項目の数が異なる場合に初期化
        If lineCount <> fileLineCount Then
            ' A file with fewer values than the list is read after the reset, so the values it
            ' holds replace the defaults when its header is valid; ApplySettings stops at the
            ' file's own count.
            If lineCount > fileLineCount Then
                ResetDefaults() '初期化
                ReloadSettings() '一応読み込みも試みる
                SaveSettings() '保存する
            Else
                ResetDefaults() '初期化
                SaveSettings() '再保存して終了
            End If
            Exit Sub
        End If

    End Sub

    Public Sub RestoreSettings()
        'チェックだけする場合用
        ReadSettingsFile() '設定ファイルを読み込み
        ApplySettings() '設定行を項目に設定
        CheckStatus() '正常値チェック
    End Sub

    Public Sub ReloadSettings()
        '読込と正常値チェック、設定項目反映
        ReadSettingsFile() '設定ファイルを読み込み
        ApplySettings() '設定行を項目に設定
        ' ReadSettingsFile sets SaveStatus nonzero only when the first field matches neither
        ' header.
        If SaveStatus <> 0 Then
            ResetDefaults() '初期化
            SaveSettings() '保存
            NeedsRewrite = True
        End If
    End Sub

    ''' <summary>
    ''' Writes the same content twice, first to the file name with "Sub" appended and then to the
    ''' main name, and deletes the copy only after both writes finish; a save cut short leaves a
    ''' copy ending in "end", which ReadSettingsFile prefers.
    ''' </summary>
    Public Sub SaveSettings()
        Dim dir As String = IO.Path.GetDirectoryName(SettingsFileName)
        ' A missing data folder ends the whole process through End after minimizing the main form
        ' and showing a message; when a message is already showing or the app is exiting, the save
        ' is simply skipped.
        If Not System.IO.Directory.Exists(dir) Then
            If AppState.IsMessageShowing = True Then Exit Sub
            If AppState.IsExiting = True Then Exit Sub
            AppState.IsFocused = True
            AppState.MainFormInstance.TopMost = False
            AppState.MainFormInstance.WindowState = FormWindowState.Minimized

            AppState.ShowInfoMessage("保存設定が不正消去されているので保存せずに終了します")
            End
        End If

        Dim subPath As String = ""
        For i As Integer = 1 To 2
            Dim sv As String = SettingsFileName
            If i = 1 Then
                sv = sv & "Sub"
                subPath = sv
            End If

            CollectSettings() '設定項目を収集

            Dim fileNum As Integer = FreeFile()
            FileOpen(fileNum, sv, OpenMode.Output)
            Dim fa As Integer = fileNum
            PrintLine(fa, headerLine)
            For j As Integer = 1 To lineCount
                PrintLine(fa, settingLines(j))
            Next
            PrintLine(fa, endLine)

            ' A three-line trailer follows: the value count, a 0 and "end"; ReadSettingsFile reads
            ' the count back and looks for "end" in the Sub copy.
            PrintLine(fa, lineCount)
            PrintLine(fa, 0)
            PrintLine(fa, "end")

            FileClose(fa)
        Next
        System.IO.File.Delete(subPath)
        isTampered = False

    End Sub

    ''' <summary>
    ''' Position is the only key: the Nth value here must be the Nth in ApplySettings, indexed from
    ''' 1, with room for 100.
    ''' </summary>
    Private Sub CollectSettings()
        '設定項目を収集　※必ず変数定義エリアと同じ順番にする
        Const maxLines As Integer = 100
        ReDim settingLines(maxLines)

        lineCount = 0
        ' CType to String gives "True" or "False" for Booleans and plain digits for Integers, the
        ' forms ParseBool and ParseNumber read back; each value is also copied to its saved field.
        lineCount += 1 : settingLines(lineCount) = CType(AppState.IsLocked, String) : savedIsLocked = AppState.IsLocked
        lineCount += 1 : settingLines(lineCount) = CType(AppState.IntervalSeconds, String) : savedIntervalSeconds = AppState.IntervalSeconds
        lineCount += 1 : settingLines(lineCount) = CType(AppState.WarningSeconds, String) : savedWarningSeconds = AppState.WarningSeconds
        lineCount += 1 : settingLines(lineCount) = CType(AppState.IsWarningShown, String) : savedIsWarningShown = AppState.IsWarningShown
        lineCount += 1 : settingLines(lineCount) = CType(AppState.IsSilent, String) : savedIsSilent = AppState.IsSilent
        lineCount += 1 : settingLines(lineCount) = CType(AppState.SampleCount, String) : savedSampleCount = AppState.SampleCount
        lineCount += 1 : settingLines(lineCount) = CType(AppState.UseSystemTray, String) : savedUseSystemTray = AppState.UseSystemTray
        lineCount += 1 : settingLines(lineCount) = CType(AppState.ShowBalloon, String) : savedShowBalloon = AppState.ShowBalloon
        lineCount += 1 : settingLines(lineCount) = CType(AppState.TickCount, String) : savedTickCount = AppState.TickCount
        lineCount += 1 : settingLines(lineCount) = CType(AppState.ButtonCount, String) : savedButtonCount = AppState.ButtonCount
        lineCount += 1 : settingLines(lineCount) = CType(AppState.IsAccentVisible, String) : savedIsAccentVisible = AppState.IsAccentVisible
        lineCount += 1 : settingLines(lineCount) = CType(AppState.BorderAlpha, String) : savedBorderAlpha = AppState.BorderAlpha
        lineCount += 1 : settingLines(lineCount) = CType(AppState.ElapsedSeconds, String) : savedElapsedSeconds = AppState.ElapsedSeconds
        lineCount += 1 : settingLines(lineCount) = CType(AppState.StepCount, String) : savedStepCount = AppState.StepCount
        lineCount += 1 : settingLines(lineCount) = CType(AppState.NegativeOffset, String) : savedNegativeOffset = AppState.NegativeOffset
        lineCount += 1 : settingLines(lineCount) = CType(AppState.IsResizable, String) : savedIsResizable = AppState.IsResizable
        lineCount += 1 : settingLines(lineCount) = CType(AppState.IsTopmost, String) : savedIsTopmost = AppState.IsTopmost
        lineCount += 1 : settingLines(lineCount) = CType(AppState.ShowBottomRight, String) : savedIsPinned = AppState.ShowBottomRight
        lineCount += 1 : settingLines(lineCount) = CType(AppState.IsFloating, String) : savedIsFloating = AppState.IsFloating
        lineCount += 1 : settingLines(lineCount) = CType(AppState.AutoStart, String) : savedAutoStart = AppState.AutoStart
        lineCount += 1 : settingLines(lineCount) = CType(AppState.ConfirmDelete, String) : savedConfirmDelete = AppState.ConfirmDelete
        lineCount += 1 : settingLines(lineCount) = CType(AppState.ConfirmOnExit, String) : savedConfirmOnExit = AppState.ConfirmOnExit
        lineCount += 1 : settingLines(lineCount) = CType(AppState.ConfirmClose, String) : savedConfirmClose = AppState.ConfirmClose
        lineCount += 1 : settingLines(lineCount) = CType(AppState.RetentionDays, String) : savedRetentionDays = AppState.RetentionDays
        lineCount += 1 : settingLines(lineCount) = CType(SharedState.TileColumns, String) : savedTileColumns = SharedState.TileColumns
        lineCount += 1 : settingLines(lineCount) = CType(SharedState.StartupIndex, String) : savedStartupIndex = SharedState.StartupIndex
    End Sub

    ''' <summary>
    ''' Applies settingLines from index 1, where ReadSettingsFile puts the first value; an index
    ''' past lineCount is skipped, so a 24-value file leaves TileColumns and StartupIndex unchanged.
    ''' </summary>
    Private Sub ApplySettings()
        '設定行を項目に設定　※必ず変数定義エリアと同じ順番にする
        Dim rt As Integer = 0
        Dim line As String = ""
        rt += 1 : If rt <= lineCount Then line = settingLines(rt) : AppState.IsLocked = ParseBool(line)
        ' CType from Double to Integer rounds .5 to the nearest even number and throws
        ' OverflowException outside the Integer range.
        rt += 1 : If rt <= lineCount Then line = settingLines(rt) : AppState.IntervalSeconds = CType(ParseNumber(line), Integer)
        rt += 1 : If rt <= lineCount Then line = settingLines(rt) : AppState.WarningSeconds = CType(ParseNumber(line), Integer)
        rt += 1 : If rt <= lineCount Then line = settingLines(rt) : AppState.IsWarningShown = ParseBool(line)
        rt += 1 : If rt <= lineCount Then line = settingLines(rt) : AppState.IsSilent = ParseBool(line)
        rt += 1 : If rt <= lineCount Then line = settingLines(rt) : AppState.SampleCount = CType(ParseNumber(line), Integer)
        rt += 1 : If rt <= lineCount Then line = settingLines(rt) : AppState.UseSystemTray = ParseBool(line)
        rt += 1 : If rt <= lineCount Then line = settingLines(rt) : AppState.ShowBalloon = ParseBool(line)
        rt += 1 : If rt <= lineCount Then line = settingLines(rt) : AppState.TickCount = CType(ParseNumber(line), Integer)
        rt += 1 : If rt <= lineCount Then line = settingLines(rt) : AppState.ButtonCount = CType(ParseNumber(line), Integer)
        rt += 1 : If rt <= lineCount Then line = settingLines(rt) : AppState.IsAccentVisible = ParseBool(line)
        rt += 1 : If rt <= lineCount Then line = settingLines(rt) : AppState.BorderAlpha = CType(ParseNumber(line), Integer)
        rt += 1 : If rt <= lineCount Then line = settingLines(rt) : AppState.ElapsedSeconds = CType(ParseNumber(line), Integer)
        rt += 1 : If rt <= lineCount Then line = settingLines(rt) : AppState.StepCount = CType(ParseNumber(line), Integer)
        rt += 1 : If rt <= lineCount Then line = settingLines(rt) : AppState.NegativeOffset = CType(ParseNumber(line), Integer)
        rt += 1 : If rt <= lineCount Then line = settingLines(rt) : AppState.IsResizable = ParseBool(line)
        rt += 1 : If rt <= lineCount Then line = settingLines(rt) : AppState.IsTopmost = ParseBool(line)
        rt += 1 : If rt <= lineCount Then line = settingLines(rt) : AppState.ShowBottomRight = ParseBool(line)
        rt += 1 : If rt <= lineCount Then line = settingLines(rt) : AppState.IsFloating = ParseBool(line)
        rt += 1 : If rt <= lineCount Then line = settingLines(rt) : AppState.AutoStart = ParseBool(line)
        rt += 1 : If rt <= lineCount Then line = settingLines(rt) : AppState.ConfirmDelete = ParseBool(line)
        rt += 1 : If rt <= lineCount Then line = settingLines(rt) : AppState.ConfirmOnExit = ParseBool(line)
        rt += 1 : If rt <= lineCount Then line = settingLines(rt) : AppState.ConfirmClose = ParseBool(line)
        rt += 1 : If rt <= lineCount Then line = settingLines(rt) : AppState.RetentionDays = CType(ParseNumber(line), Integer)
        rt += 1 : If rt <= lineCount Then line = settingLines(rt) : SharedState.TileColumns = CType(ParseNumber(line), Integer)
        rt += 1 : If rt <= lineCount Then line = settingLines(rt) : SharedState.StartupIndex = CType(ParseNumber(line), Integer)
    End Sub

    Private Sub CheckStatus()
        Dim error_hantei As Boolean = False
        If error_hantei = True Then
            AppState.ShowInfoMessage("保存異常")
            SaveStatus = 3
        Else
            AppState.ShowInfoMessage("正常保存確認")
            SaveStatus = 0
        End If
    End Sub

    ''' <summary>
    ''' Picks the file to read, copies its lines into settingLines with lineCount set to the number
    ''' of values, and, when the Sub copy was used, moves that copy over the main file.
    ''' </summary>
    Private Sub ReadSettingsFile()
        '設定ファイルを読み込み
        Dim twa, twb As String
        twa = SettingsFileName
        twb = SettingsFileName
        '旧設定ファイルがあるか
        Dim flag_sv_fm_copy As Boolean = False
        Dim sv_fm As String = SettingsFileName & "Sub"
        ' The Sub copy is used only if it contains a line reading "end" in any case; with no such
        ' line, ReadLine returns Nothing at the end, ToLower throws, and the catch leaves the main
        ' file chosen.
        If System.IO.File.Exists(sv_fm) = True Then
            Dim sr As System.IO.StreamReader = My.Computer.FileSystem. _
            OpenTextFileReader(sv_fm, System.Text.Encoding.Default)
            Dim buf As String
            Try
                While (0 <= 0)
                    buf = sr.ReadLine
                    buf = buf.ToLower
                    If buf = "end" Then
                        twa = sv_fm
                        flag_sv_fm_copy = True
                        Exit While
                    End If
                End While
            Catch ex As Exception
                'エラー時は新しい設定を使用
            End Try
            sr.Close()
        End If

        SaveStatus = 0
        ReDim settingLines(100)
        Dim line As String = ""
        Dim fileNum As Integer = FreeFile()
        FileOpen(fileNum, twa, OpenMode.Input)
        Input(fileNum, line)
        ' A header mismatch only sets SaveStatus to 1; the lines are still read and applied, and
        ' ReloadSettings resets afterwards.
        If line <> headerLine Then
            If line <> copyHeaderLine Then
                SaveStatus = 1
            End If
        End If

        ' Starting at -1 puts the header at index 0 and the first value at 1, so at the end line
        ' lineCount equals the number of values, 26 for a file from SaveSettings.
        lineCount = -1
        While (line <> endLine)
            lineCount += 1
            If settingLines.Length - 1 < lineCount Then ReDim Preserve settingLines(lineCount + 100)
            settingLines(lineCount) = line
            ' A file cut short before its end line ends the read at its last line.
            If EOF(fileNum) Then Exit While
            Input(fileNum, line) 'リストを再読込み
        End While

        Dim rto As Integer = 0
        Try
            ' The field after the end line is the saved count; a missing or non-numeric field
            ' gives 0.
            Input(fileNum, line) : rto = CType(Val(line), Integer)
        Catch ex As Exception
            rto = 0
        End Try
        FileClose(fileNum)
        rto -= 1
        If rto <> lineCount Then
            ResetDefaults() '初期化
        End If

        '旧ファイルから復旧して旧ファイルを削除しておく
        If flag_sv_fm_copy Then
            System.IO.File.Delete(twb)
            System.IO.File.Move(twa, twb)
        End If

    End Sub

    ''' <summary>
    ''' Collects every digit in order and ignores other characters; the last '+' or '-' anywhere
    ''' decides the sign, and each digit after the first '.' shifts the point: "-12.5" gives 125 /
    ''' 10 negated = -12.5, "1.2.3" gives 123 / 100 = 1.23, and an empty or digitless string gives
    ''' 0.
    ''' </summary>
    Public Function ParseNumber(ByVal text As String) As Double
        '文字列から可能な数値をかき集める
        Dim isNegative As Boolean = False
        Dim hasDecimal As Boolean = False
        Dim pos As Integer
        Dim divisor As Double = 1.0#
        Dim ch As String
        Dim result As Double
        For pos = 1 To Len(text)
            ch = Mid(text, pos, 1)
            If "0" <= ch And ch <= "9" Then
                result *= 10.0# : result += Val(ch)
                If hasDecimal = True Then
                    divisor *= 10.0#
                End If
            End If
            If (ch = "+") Then isNegative = False
            If (ch = "-") Then isNegative = True
            If (ch = ".") Then hasDecimal = True
        Next
        If isNegative = True Then result *= -1.0#
        If hasDecimal = True Then result /= divisor
        Return result
    End Function

    ''' <summary>
    ''' Lower-cases the text and looks only at its start: True when the first character is "t", as
    ''' in "true", and False for "false", an empty string or anything else.
    ''' </summary>
    Public Function ParseBool(ByVal text As String) As Boolean
        '文字列の意味するチェック
        Dim result As Boolean = False
        text = text.ToLower
        If Mid(text, 1, 4) = "true" Then
            result = True
        Else
            If Mid(text, 1, 5) = "false" Then
                result = False
            Else
                Dim firstChar As String = Mid(text, 1, 1)
                If firstChar = "t" Then result = True
                If firstChar = "f" Then result = False
            End If
        End If
        Return result
    End Function

    Public Sub DeleteSettingsFile()
        Kill(SettingsFileName)
    End Sub

    ''' <summary>
    ''' Returns the number of setting lines, or -1 with no header, -2 with no end line (this
    ''' overrides -1), or -10 when already marked tampered; it also sets isCopyFile, isTampered and
    ''' IsMinimizedToTray as side effects.
    ''' </summary>
    Private Function CountSettingLines(ByVal path As Object) As Integer
        'ファイルを読み込み、設定行の数を数える

        If isTampered = True Then Return -10 '不正修正済

        Dim fileNum As Integer = FreeFile()
        FileOpen(fileNum, CStr(path), OpenMode.Input)

        '正当性検査
        Dim hasHeader As Boolean = False
        Dim hasEnd As Boolean = False
        Dim count As Integer = 0
        Dim line As String = ""
        Dim endIndex As Integer = 0
        While EOF(fileNum) = False
            Input(fileNum, line)
            count += 1
            If line = headerLine Then
                hasHeader = True
            ElseIf line = copyHeaderLine Then
                hasHeader = True
                isCopyFile = True
            ElseIf line = endLine Then
                hasEnd = True
                endIndex = count
            ElseIf Mid(line & "######", 1, 4) = "＊＊＊＊" Then
                If Len(line) = Len(headerLine) Then
                    If line < headerLine Then
                    Else
                        isTampered = True
                    End If
                End If
            End If
        End While
        FileClose(fileNum)
        ' Removes the header, the end line and every line after the end line: a saved file has the
        ' header, 26 values, the end line at 28 and three trailer lines, so 31 - (2 + 3) = 26.
        count -= (2 + (count - endIndex))
        If hasHeader = False Then count = -1
        If hasEnd = False Then count = -2
        If hasHeader = False Then AppState.IsMinimizedToTray = True
        If isCopyFile = True Then ResetDefaults()
        Return count
    End Function

    ''' <summary>
    ''' Copies the files directly inside dataFolder, not its subfolders, into a folder named by
    ''' today's date under 保存設定, creating both folders as needed; a file that fails to copy is
    ''' skipped.
    ''' </summary>
    Private Sub BackupDataFolder()
        dataFolder &= ""
        Dim twa As String
        twa = dataFolder & "\保存設定"
        If IO.Directory.Exists(twa) = False Then
            IO.Directory.CreateDirectory(twa)
        End If

        Dim twb As String = ""

        Dim st() As String
        Dim st0 As String
        Dim st1 As String
        Dim tt As Integer
        Dim tt0 As String
        Dim tt1 As String

        st0 = Right("0000" & Now.Year, 4) & "_" & Right("0000" & Now.Month, 2) & "_" & _
    Right("0000" & Now.Day, 2)

        st1 = st0 & "※前Ver退避" & twb
        twa = twa & "\" & st1
        If IO.Directory.Exists(twa) = False Then IO.Directory.CreateDirectory(twa)

        st = IO.Directory.GetFiles(dataFolder)
        For tt = 0 To st.Length - 1
            tt0 = st(tt)
            tt1 = twa & "\" & IO.Path.GetFileName(tt0)
            Try
                FileCopy(tt0, tt1)
            Catch ex As Exception
            End Try
        Next
    End Sub

    ''' <summary>
    ''' Shared by CollectSettings, ReadSettingsFile and ApplySettings; whichever of the first two
    ''' ran last decides, together with lineCount, what ApplySettings applies.
    ''' </summary>
    Private settingLines(1) As String
    Private lineCount As Integer = 0
    Public FrameImageName As String = "黒枠.png"
    ''' <summary>
    ''' Set by CountSettingLines and cleared only by SaveSettings; while it is set,
    ''' CountSettingLines returns -10 without opening the file.
    ''' </summary>
    Private isTampered As Boolean = False
    Private dataFolder As String = Application.StartupPath
    Public NeedsRewrite As Boolean = True
    Private savedIsLocked As Boolean
    Private savedIntervalSeconds As Integer
    Private savedWarningSeconds As Integer

    Private savedIsWarningShown As Boolean
    Private savedIsSilent As Boolean
    Private savedSampleCount As Integer
    Private savedUseSystemTray As Boolean
    Private savedShowBalloon As Boolean
    Private savedTickCount As Integer
    Private savedButtonCount As Integer
    Private savedIsAccentVisible As Boolean
    Private savedBorderAlpha As Integer
    Private savedElapsedSeconds As Integer
    Private savedStepCount As Integer
    Private savedNegativeOffset As Integer
    Private savedIsResizable As Boolean
    Private savedIsTopmost As Boolean
    Private savedIsPinned As Boolean
    Private savedIsFloating As Boolean
    Private savedAutoStart As Boolean
    Private savedConfirmDelete As Boolean
    Private savedConfirmOnExit As Boolean
    Private savedConfirmClose As Boolean
    Private savedRetentionDays As Integer
    Private savedTileColumns As Integer
    Private savedStartupIndex As Integer

End Class

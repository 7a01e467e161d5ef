Public Class SettingsFile
    ''' <summary>
    ''' Replaced in Initialize; until then it is a bare name relative to the current directory.
    ''' </summary>
    Public SettingsFilePath As String = "連続保存設定雛形.dat"
    Private reservedCount As Integer = 0
    ''' <summary>
    ''' Compared exactly with the first line of the file. Any change to this text makes every
    ''' existing file fail the check, and each one is replaced by defaults on the next start.
    ''' </summary>
    Private headerLine As String = "＊＊＊＊　　Viewerのコマンド 保存設定 17/01/08 Ver.1.003（いじった場合の動作は保証されません）　　＊＊＊＊"
    Private footerLine As String = "＊＊＊＊　　ＥＮＤ　　＊＊＊＊"
    ''' <summary>
    ''' 0 after a good read or self-check, 1 when the header differs, 3 when the self-check found a
    ''' mismatch.
    ''' </summary>
    Public SaveStatus As Integer
    Public DataAreaPath As String = Application.StartupPath() & "\DataArea"  'データーエリア

    Private dataLines(1) As String, lineCount As Integer = 0
    ''' <summary>
    ''' Copied from ViewerOptions.StoragePrefix when the object is created, so a later change to
    ''' StoragePrefix does not move the file.
    ''' </summary>
    Private settingsDirectory As String = ViewerOptions.StoragePrefix
    Private reservedInt1 As Integer, reservedInt2 As Integer, reservedInt3 As Integer, reservedInt4 As Integer, reservedText As String, reservedFlag As Boolean
    Public ExecutableName As String, NeedsDefaults As Boolean = True
    Public TestIntOne As Integer, TestIntTwo As Integer, TestIntFour As Integer, TestIntNegEight As Integer, TestText As String, TestLabel As String, TestFlagOff As Boolean, TestFlagOn As Boolean, TestFloatPi As Single, TestFloatNegative As Single
    Private loadedIntOne As Integer, loadedIntTwo As Integer, loadedIntFour As Integer, loadedIntNegEight As Integer, loadedText As String, loadedLabel As String, loadedFlagOff As Boolean, loadedFlagOn As Boolean, loadedFloatPi As Single, loadedFloatNegative As Single
    Public SavedIsEnabled As Boolean, SavedAnchor As String, SavedOpacity As Integer, SavedThickness As Integer, SavedBrightness As Integer, SavedIsInverted As Boolean, SavedEdgeEffect As String, SavedIsOutlined As Boolean, SavedStrength As Integer, SavedRadius As Integer, SavedSoftness As Integer, SavedWatermarkText As String
    Public SavedIsBold As Boolean, SavedIsItalic As Boolean, SavedIsUnderlined As Boolean, SavedIsShadowed As Boolean, SavedIsGlowing As Boolean, SavedIsFrameVisible As Boolean, SavedIsPreviewEnabled As Boolean, SavedIsHalfTone As Boolean, SavedIsDithered As Boolean, SavedIsSmoothed As Boolean
    Public SavedAlpha As Integer
    Public SavedTextColor As String
    Public SavedAngle As Integer
    Public SavedIsCompact As Boolean
    Public SavedPresetName As String

    Public SavedIsAutoSave As Boolean
    Public SavedIsLocked As Boolean
    Public SavedIsHidden As Boolean, SavedIsMirrored As Boolean = False, SavedIsWrapping As Boolean = True
    Public SavedIsAnimated As Boolean = True, SavedIsAntiAliased As Boolean = True, SavedIsTransparentBackground As Boolean
    Public SavedIsRotated As Boolean, SavedIsDouble As Boolean
    Public SavedIsHorizontal As Boolean, SavedPadding As Integer, SavedIsReversed As Boolean, SavedGap As Integer
    Public SavedIsVertical As Boolean
    Public Sub Initialize()
        ' CreateDirectory also creates any missing parent folders.
        If Not System.IO.Directory.Exists(settingsDirectory) Then System.IO.Directory.CreateDirectory(settingsDirectory)

        ExecutableName = System.IO.Path.GetFileNameWithoutExtension(System.Windows.Forms.Application.ExecutablePath)
        ' The name comes from the executable, so copies under different names keep separate files.
        ' For example, Viewer.exe uses StoragePrefix\Viewer保存設定.dat.
        SettingsFilePath = settingsDirectory & "\" & ExecutableName & "保存設定.dat"
        ' A missing file is written at once from the defaults, so the next start takes the load
        ' path.
        If Not System.IO.File.Exists(SettingsFilePath) Then
            '新規
            ResetToDefaults()
            SaveToFile()
            NeedsDefaults = True
        Else
            'ある=読込み
            NeedsDefaults = False
            PrepareLoad()
            LoadSettings()
        End If
    End Sub
    Public Sub ResetToDefaults()
        ' These Test* values are the expected side of VerifyTestValues.
        TestIntOne = 1
        TestIntTwo = 2
        TestIntFour = 4
        TestIntNegEight = -8
        TestText = "test" & "000"
        TestLabel = "試験" & "＠＠＠＠＠＠＠＠＠＠"
        TestFlagOff = False
        TestFlagOn = True
        TestFloatPi = 3.1415
        TestFloatNegative = -9650.777
        '設定初期値
        ViewerOptions.IsEnabled = True : ViewerOptions.Anchor = "左上" : ViewerOptions.Opacity = 100 : ViewerOptions.Thickness = 5 : ViewerOptions.Brightness = 50
        ViewerOptions.IsInverted = False : ViewerOptions.EdgeEffect = "フチぼかし" : ViewerOptions.Strength = 70 : ViewerOptions.Radius = 50 : ViewerOptions.Softness = 50 : ViewerOptions.Alpha = 100
        ViewerOptions.IsOutlined = False : ViewerOptions.IsBold = False : ViewerOptions.IsItalic = True : ViewerOptions.IsUnderlined = False : ViewerOptions.IsShadowed = False : ViewerOptions.IsGlowing = False : ViewerOptions.IsFrameVisible = True : ViewerOptions.IsPreviewEnabled = True
        ' LastPresetName takes PresetName, which this class never loads, so it comes from whatever
        ' the module holds.
        ViewerOptions.IsHalfTone = True : ViewerOptions.IsDithered = False : ViewerOptions.IsSmoothed = False : ViewerOptions.WatermarkText = "半透明@\nViewer" : ViewerOptions.TextColor = "赤" : ViewerOptions.IsCompact = False : ViewerOptions.IsAutoSave = False : ViewerOptions.IsLocked = False : ViewerOptions.IsHidden = False : ViewerOptions.LastPresetName = ViewerOptions.PresetName
        ViewerOptions.IsMirrored = False : ViewerOptions.IsWrapping = True : ViewerOptions.IsAnimated = True : ViewerOptions.IsAntiAliased = True
        ViewerOptions.Rotation = 0 : ViewerOptions.IsDouble = False : ViewerOptions.IsHorizontal = False : ViewerOptions.Padding = 0 : ViewerOptions.IsReversed = False : ViewerOptions.Gap = 0
        ' 2 is the index of 赤 (TextColor above) in the colour combo, whose index Angle holds.
        ViewerOptions.Angle = 2
        ViewerOptions.IsVertical = False
        ViewerOptions.IsTransparentBackground = False
    End Sub
    Public Sub PrepareLoad()
    End Sub
    Public Sub LoadAndVerify()
        ReadDataFile()
        ApplyValues()
        VerifyTestValues()
    End Sub
    Public Sub LoadSettings()
        ReadDataFile()
        ApplyValues()
        ' Any nonzero status (1 for a wrong header, 3 from the self-check) resets the options and
        ' rewrites the file. The values ApplyValues just set from that file are then overwritten.
        If SaveStatus <> 0 Then
            'エラー
            ResetToDefaults()
            SaveToFile()
            NeedsDefaults = True
        End If
    End Sub
    Public Sub SaveToFile()
        'データエリア書込み

        CollectValues()


        ' Output mode replaces the whole file.
        Dim ff As Integer, i As Integer
        ff = FreeFile()
        FileOpen(ff, SettingsFilePath, OpenMode.Output)
        PrintLine(ff, headerLine)
        For i = 1 To lineCount
            PrintLine(ff, dataLines(i))
        Next
        PrintLine(ff, footerLine)
        ' The count and the trailing 0 follow the footer, so ReadDataFile never reads them. With
        ' 42 values the file has 46 lines: header, 42 values, footer, "42", "0".
        PrintLine(ff, lineCount)
        '読込み正常チェックサムなど
        PrintLine(ff, 0)
        FileClose(ff)
    End Sub
    Private Sub CollectValues()
        ' Fixed at 100 slots, with 42 values now used from index 1. More than 100 entries would
        ' run past the array.
        ReDim dataLines(100)
        lineCount = 0

        ' Only this method sets the Saved* fields, so they hold the values as of the last save,
        ' not the last load.
        lineCount += 1 : dataLines(lineCount) = CStr(ViewerOptions.IsEnabled) : SavedIsEnabled = ViewerOptions.IsEnabled
        lineCount += 1 : dataLines(lineCount) = ViewerOptions.Anchor : SavedAnchor = ViewerOptions.Anchor
        lineCount += 1 : dataLines(lineCount) = CStr(ViewerOptions.Opacity) : SavedOpacity = ViewerOptions.Opacity
        lineCount += 1 : dataLines(lineCount) = CStr(ViewerOptions.Thickness) : SavedThickness = ViewerOptions.Thickness
        lineCount += 1 : dataLines(lineCount) = ViewerOptions.Brightness : SavedBrightness = ViewerOptions.Brightness
        lineCount += 1 : dataLines(lineCount) = CStr(ViewerOptions.IsInverted) : SavedIsInverted = ViewerOptions.IsInverted
        lineCount += 1 : dataLines(lineCount) = ViewerOptions.EdgeEffect : SavedEdgeEffect = ViewerOptions.EdgeEffect
        lineCount += 1 : dataLines(lineCount) = CStr(ViewerOptions.IsOutlined) : SavedIsOutlined = ViewerOptions.IsOutlined
        lineCount += 1 : dataLines(lineCount) = ViewerOptions.Strength : SavedStrength = ViewerOptions.Strength
        lineCount += 1 : dataLines(lineCount) = ViewerOptions.Radius : SavedRadius = ViewerOptions.Radius
        lineCount += 1 : dataLines(lineCount) = ViewerOptions.Softness : SavedSoftness = ViewerOptions.Softness
        lineCount += 1 : dataLines(lineCount) = ViewerOptions.WatermarkText : SavedWatermarkText = ViewerOptions.WatermarkText
        lineCount += 1 : dataLines(lineCount) = CStr(ViewerOptions.IsBold) : SavedIsBold = ViewerOptions.IsBold
        lineCount += 1 : dataLines(lineCount) = CStr(ViewerOptions.IsItalic) : SavedIsItalic = ViewerOptions.IsItalic
        lineCount += 1 : dataLines(lineCount) = CStr(ViewerOptions.IsUnderlined) : SavedIsUnderlined = ViewerOptions.IsUnderlined
        lineCount += 1 : dataLines(lineCount) = CStr(ViewerOptions.IsShadowed) : SavedIsShadowed = ViewerOptions.IsShadowed
        lineCount += 1 : dataLines(lineCount) = CStr(ViewerOptions.IsGlowing) : SavedIsGlowing = ViewerOptions.IsGlowing
        lineCount += 1 : dataLines(lineCount) = CStr(ViewerOptions.IsFrameVisible) : SavedIsFrameVisible = ViewerOptions.IsFrameVisible
        lineCount += 1 : dataLines(lineCount) = CStr(ViewerOptions.IsPreviewEnabled) : SavedIsPreviewEnabled = ViewerOptions.IsPreviewEnabled
        lineCount += 1 : dataLines(lineCount) = CStr(ViewerOptions.IsHalfTone) : SavedIsHalfTone = ViewerOptions.IsHalfTone
        lineCount += 1 : dataLines(lineCount) = CStr(ViewerOptions.IsDithered) : SavedIsDithered = ViewerOptions.IsDithered
        lineCount += 1 : dataLines(lineCount) = CStr(ViewerOptions.IsSmoothed) : SavedIsSmoothed = ViewerOptions.IsSmoothed
        lineCount += 1 : dataLines(lineCount) = CStr(ViewerOptions.Alpha) : SavedAlpha = ViewerOptions.Alpha
        lineCount += 1 : dataLines(lineCount) = ViewerOptions.TextColor : SavedTextColor = ViewerOptions.TextColor
        lineCount += 1 : dataLines(lineCount) = CStr(ViewerOptions.Angle) : SavedAngle = ViewerOptions.Angle
        lineCount += 1 : dataLines(lineCount) = CStr(ViewerOptions.IsCompact) : SavedIsCompact = ViewerOptions.IsCompact
        lineCount += 1 : dataLines(lineCount) = ViewerOptions.LastPresetName : SavedPresetName = ViewerOptions.LastPresetName
        lineCount += 1 : dataLines(lineCount) = CStr(ViewerOptions.IsAutoSave) : SavedIsAutoSave = ViewerOptions.IsAutoSave
        lineCount += 1 : dataLines(lineCount) = CStr(ViewerOptions.IsLocked) : SavedIsLocked = ViewerOptions.IsLocked
        lineCount += 1 : dataLines(lineCount) = CStr(ViewerOptions.IsHidden) : SavedIsHidden = ViewerOptions.IsHidden
        lineCount += 1 : dataLines(lineCount) = CStr(ViewerOptions.IsMirrored) : SavedIsMirrored = ViewerOptions.IsMirrored
        lineCount += 1 : dataLines(lineCount) = CStr(ViewerOptions.IsWrapping) : SavedIsWrapping = ViewerOptions.IsWrapping
        lineCount += 1 : dataLines(lineCount) = CStr(ViewerOptions.IsAnimated) : SavedIsAnimated = ViewerOptions.IsAnimated
        lineCount += 1 : dataLines(lineCount) = CStr(ViewerOptions.IsAntiAliased) : SavedIsAntiAliased = ViewerOptions.IsAntiAliased
        lineCount += 1 : dataLines(lineCount) = CStr(ViewerOptions.IsTransparentBackground) : SavedIsTransparentBackground = ViewerOptions.IsTransparentBackground
        ' The file keeps the rotation number, but SavedIsRotated only records whether it is
        ' nonzero.
        lineCount += 1 : dataLines(lineCount) = CStr(ViewerOptions.Rotation) : SavedIsRotated = (ViewerOptions.Rotation <> 0)
        lineCount += 1 : dataLines(lineCount) = CStr(ViewerOptions.IsDouble) : SavedIsDouble = ViewerOptions.IsDouble
        lineCount += 1 : dataLines(lineCount) = CStr(ViewerOptions.IsHorizontal) : SavedIsHorizontal = ViewerOptions.IsHorizontal
        lineCount += 1 : dataLines(lineCount) = CStr(ViewerOptions.Padding) : SavedPadding = ViewerOptions.Padding
        lineCount += 1 : dataLines(lineCount) = CStr(ViewerOptions.IsReversed) : SavedIsReversed = ViewerOptions.IsReversed
        lineCount += 1 : dataLines(lineCount) = CStr(ViewerOptions.Gap) : SavedGap = ViewerOptions.Gap
        lineCount += 1 : dataLines(lineCount) = CStr(ViewerOptions.IsVertical) : SavedIsVertical = ViewerOptions.IsVertical
    End Sub
    Private Sub ApplyValues()

        '読込みデータエリア→ユーザー変数
        Dim i As Integer = 0, h As String = ""

        ' Slot order must match CollectValues line for line. Moving or inserting an entry in only
        ' one of them shifts every later value. A shorter file leaves the remaining options at
        ' their current values.
        i += 1 : If i <= lineCount Then h = dataLines(i) : ViewerOptions.IsEnabled = ParseBool(h)
        i += 1 : If i <= lineCount Then h = dataLines(i) : ViewerOptions.Anchor = h
        i += 1 : If i <= lineCount Then h = dataLines(i) : ViewerOptions.Opacity = ParseNumber(h)
        i += 1 : If i <= lineCount Then h = dataLines(i) : ViewerOptions.Thickness = ParseNumber(h)
        i += 1 : If i <= lineCount Then h = dataLines(i) : ViewerOptions.Brightness = ParseNumber(h)
        i += 1 : If i <= lineCount Then h = dataLines(i) : ViewerOptions.IsInverted = ParseBool(h)
        i += 1 : If i <= lineCount Then h = dataLines(i) : ViewerOptions.EdgeEffect = h
        i += 1 : If i <= lineCount Then h = dataLines(i) : ViewerOptions.IsOutlined = ParseBool(h)
        i += 1 : If i <= lineCount Then h = dataLines(i) : ViewerOptions.Strength = ParseNumber(h)
        i += 1 : If i <= lineCount Then h = dataLines(i) : ViewerOptions.Radius = ParseNumber(h)
        i += 1 : If i <= lineCount Then h = dataLines(i) : ViewerOptions.Softness = ParseNumber(h)
        i += 1 : If i <= lineCount Then h = dataLines(i) : ViewerOptions.WatermarkText = h
        i += 1 : If i <= lineCount Then h = dataLines(i) : ViewerOptions.IsBold = ParseBool(h)
        i += 1 : If i <= lineCount Then h = dataLines(i) : ViewerOptions.IsItalic = ParseBool(h)
        i += 1 : If i <= lineCount Then h = dataLines(i) : ViewerOptions.IsUnderlined = ParseBool(h)
        i += 1 : If i <= lineCount Then h = dataLines(i) : ViewerOptions.IsShadowed = ParseBool(h)
        i += 1 : If i <= lineCount Then h = dataLines(i) : ViewerOptions.IsGlowing = ParseBool(h)
        i += 1 : If i <= lineCount Then h = dataLines(i) : ViewerOptions.IsFrameVisible = ParseBool(h)
        i += 1 : If i <= lineCount Then h = dataLines(i) : ViewerOptions.IsPreviewEnabled = ParseBool(h)
        i += 1 : If i <= lineCount Then h = dataLines(i) : ViewerOptions.IsHalfTone = ParseBool(h)
        i += 1 : If i <= lineCount Then h = dataLines(i) : ViewerOptions.IsDithered = ParseBool(h)
        i += 1 : If i <= lineCount Then h = dataLines(i) : ViewerOptions.IsSmoothed = ParseBool(h)
        i += 1 : If i <= lineCount Then h = dataLines(i) : ViewerOptions.Alpha = ParseNumber(h)
        i += 1 : If i <= lineCount Then h = dataLines(i) : ViewerOptions.TextColor = h
        i += 1 : If i <= lineCount Then h = dataLines(i) : ViewerOptions.Angle = ParseNumber(h)
        i += 1 : If i <= lineCount Then h = dataLines(i) : ViewerOptions.IsCompact = ParseBool(h)
        i += 1 : If i <= lineCount Then h = dataLines(i) : ViewerOptions.LastPresetName = h
        i += 1 : If i <= lineCount Then h = dataLines(i) : ViewerOptions.IsAutoSave = ParseBool(h)
        i += 1 : If i <= lineCount Then h = dataLines(i) : ViewerOptions.IsLocked = ParseBool(h)
        i += 1 : If i <= lineCount Then h = dataLines(i) : ViewerOptions.IsHidden = ParseBool(h)
        i += 1 : If i <= lineCount Then h = dataLines(i) : ViewerOptions.IsMirrored = ParseBool(h)
        i += 1 : If i <= lineCount Then h = dataLines(i) : ViewerOptions.IsWrapping = ParseBool(h)
        i += 1 : If i <= lineCount Then h = dataLines(i) : ViewerOptions.IsAnimated = ParseBool(h)
        i += 1 : If i <= lineCount Then h = dataLines(i) : ViewerOptions.IsAntiAliased = ParseBool(h)
        i += 1 : If i <= lineCount Then h = dataLines(i) : ViewerOptions.IsTransparentBackground = ParseBool(h)
        i += 1 : If i <= lineCount Then h = dataLines(i) : ViewerOptions.Rotation = ParseNumber(h)
        i += 1 : If i <= lineCount Then h = dataLines(i) : ViewerOptions.IsDouble = ParseBool(h)
        i += 1 : If i <= lineCount Then h = dataLines(i) : ViewerOptions.IsHorizontal = ParseBool(h)
        i += 1 : If i <= lineCount Then h = dataLines(i) : ViewerOptions.Padding = ParseNumber(h)
        i += 1 : If i <= lineCount Then h = dataLines(i) : ViewerOptions.IsReversed = ParseBool(h)
        i += 1 : If i <= lineCount Then h = dataLines(i) : ViewerOptions.Gap = ParseNumber(h)
        i += 1 : If i <= lineCount Then h = dataLines(i) : ViewerOptions.IsVertical = ParseBool(h)

    End Sub
    ''' <summary>
    ''' Compares the loaded* fields with the Test* fields and shows one message per mismatch, then a
    ''' final message either way. SaveStatus becomes 3 on any mismatch and 0 otherwise.
    ''' </summary>
    Private Sub VerifyTestValues()

        Dim hasError As Boolean = False
        If loadedIntOne <> TestIntOne Then hasError = True : MsgBox("error a1 " & TestIntOne & " dd " & loadedIntOne)
        If loadedIntTwo <> TestIntTwo Then hasError = True : MsgBox("error a2 " & TestIntTwo & " dd " & loadedIntTwo)
        If loadedIntFour <> TestIntFour Then hasError = True : MsgBox("error a3 " & TestIntFour & " dd " & loadedIntFour)
        If loadedIntNegEight <> TestIntNegEight Then hasError = True : MsgBox("error a4 " & TestIntNegEight & " dd " & loadedIntNegEight)
        If loadedText <> TestText Then hasError = True : MsgBox("error Str00 " & TestText & " dd " & loadedText)
        If loadedLabel <> TestLabel Then hasError = True : MsgBox("error Str01 " & TestLabel & " dd " & loadedLabel)
        If loadedFlagOff <> TestFlagOff Then hasError = True : MsgBox("error F0 " & TestFlagOff & " dd " & loadedFlagOff)
        If loadedFlagOn <> TestFlagOn Then hasError = True : MsgBox("error F1 " & TestFlagOn & " dd " & loadedFlagOn)
        If loadedFloatPi <> TestFloatPi Then hasError = True : MsgBox("error S0 " & TestFloatPi & " dd " & loadedFloatPi)
        If loadedFloatNegative <> TestFloatNegative Then hasError = True : MsgBox("error S1 " & TestFloatNegative & " dd " & loadedFloatNegative)

        If hasError Then
            MsgBox("保存異常")
            SaveStatus = 3
        Else
            MsgBox("正常保存確認")
            SaveStatus = 0
        End If

    End Sub
    Private Sub ReadDataFile()
        '読込みデータエリア

        SaveStatus = 0

        ReDim dataLines(100)

        Dim ff As Integer, h As String = ""

        ff = FreeFile()
        FileOpen(ff, SettingsFilePath, OpenMode.Input)
        h = LineInput(ff)
        ' Status 1 does not stop the read. LoadSettings applies the values first and then replaces
        ' them with defaults.
        If h <> headerLine Then SaveStatus = 1

        ' The header line is stored at index 0 before the footer test, so data lands at
        ' 1..lineCount in the same slots SaveToFile wrote from. A wrong header still takes that
        ' slot and reading goes on.
        lineCount = -1
        Do
            ' Reading stops only at a line equal to footerLine, so a saved value with exactly that
            ' text would end the data early.
            If h = footerLine Then Exit Do

            lineCount += 1
            ' Grows the buffer 100 slots at a time, so a file of any length fits.
            If UBound(dataLines) < lineCount Then ReDim Preserve dataLines(lineCount + 100)
            dataLines(lineCount) = h

            h = LineInput(ff)
        Loop

        FileClose(ff)

    End Sub

    ''' <summary>
    ''' Keeps only digits, signs and points, skipping other characters rather than rejecting them.
    ''' "1e3" gives 13 and an empty string gives 0. The last + or - anywhere sets the sign. Example:
    ''' "-12.5" builds 125, divisor 10, result -12.5. When assigned to an Integer option the Double
    ''' is rounded, with ties going to even, so "2.5" becomes 2.
    ''' </summary>
    Public Function ParseNumber(text As String) As Double
        Dim isNegative As Boolean = False
        Dim hasDecimal As Boolean = False
        Dim divisor As Double = 1
        Dim result As Double = 0
        For i As Integer = 1 To Len(text)
            Dim ch As String = Mid(text, i, 1)
            If "0" <= ch And ch <= "9" Then
                result = result * 10 + Val(ch)
                If hasDecimal Then divisor *= 10
            End If
            If ch = "+" Then isNegative = False
            If ch = "-" Then isNegative = True
            If ch = "." Then hasDecimal = True
        Next
        If isNegative Then result = -result
        If hasDecimal Then result /= divisor
        Return result
    End Function
    ''' <summary>
    ''' Case-insensitive, and matches the "True"/"False" text CStr writes. Anything not starting
    ''' with t or f, including an empty line, reads as False.
    ''' </summary>
    Public Function ParseBool(text As String) As Boolean
        Dim result As Boolean = False
        text = text.ToLower
        If Mid(text, 1, 4) = "true" Then
            result = True
        ElseIf Mid(text, 1, 5) = "false" Then
            result = False
        Else
            Dim first As String = Mid(text, 1, 1)
            If first = "t" Then result = True
            If first = "f" Then result = False
        End If
        Return result
    End Function
    Enum SaveStage
        First
        Second
        Third
        Fourth
    End Enum
End Class

''' <summary>
''' Saves the viewer's settings, held in the ViewerOptions module, to a line-based text file under
''' the user's application data folder, and restores them at startup. Initialize builds the file
''' path from the executable name, then either writes defaults for a missing file or reads the
''' existing one. Saving runs CollectValues then SaveToFile: each setting becomes one text line in
''' the shared dataLines buffer, framed by a fixed header and footer. Loading runs ReadDataFile then
''' ApplyValues: lines up to the footer go back into dataLines and are assigned to ViewerOptions
''' strictly by position, so both lists must keep the same order. SaveStatus carries the outcome,
''' and LoadSettings replaces everything with defaults when it is nonzero.
''' </summary>
Public Class SettingsFile
    ''' <summary>
    ''' Initialize replaces this with a path inside settingsDirectory; this relative name is used
    ''' only if a save or load runs before Initialize, and it then resolves against the current
    ''' directory.
    ''' </summary>
    Public SettingsFilePath As String = "連続保存設定雛形.dat"
    Private reservedCount As Integer = 0
    ''' <summary>
    ''' ReadDataFile compares the file's first line with this text exactly, so any edit to it makes
    ''' every existing file fail that check, and LoadSettings then overwrites the user's settings
    ''' with defaults.
    ''' </summary>
    Private headerLine As String = "＊＊＊＊　　Viewerのコマンド 保存設定 17/01/08 Ver.1.003（いじった場合の動作は保証されません）　　＊＊＊＊"
    ''' <summary>
    ''' Marks the end of the value lines; ReadDataFile stops at the first line equal to it, so a
    ''' setting whose text is exactly this string would end the load early.
    ''' </summary>
    Private footerLine As String = "＊＊＊＊　　ＥＮＤ　　＊＊＊＊"
    ''' <summary>
    ''' Outcome of the last read or check: 0 when fine, 1 when the header did not match in
    ''' ReadDataFile, 3 when VerifyTestValues found a mismatch.
    ''' </summary>
    Public SaveStatus As Integer
    Public DataAreaPath As String = Application.StartupPath() & "\DataArea"  'データーエリア

    ''' <summary>
    ''' Shared buffer between the save and load halves: value k lives at index k, starting at 1, and
    ''' lineCount is the index of the last value; after ReadDataFile, index 0 holds the header line.
    ''' </summary>
    Private dataLines(1) As String, lineCount As Integer = 0
    ''' <summary>
    ''' Copied from the module when this object is created, so later changes to StoragePrefix do not
    ''' move an existing instance's file.
    ''' </summary>
    Private settingsDirectory As String = ViewerOptions.StoragePrefix
    Private reservedInt1 As Integer, reservedInt2 As Integer, reservedInt3 As Integer, reservedInt4 As Integer, reservedText As String, reservedFlag As Boolean
    ''' <summary>
    ''' NeedsDefaults ends True when defaults were just written, for a new file or a rejected one,
    ''' and False after a successful load.
    ''' </summary>
    Public ExecutableName As String, NeedsDefaults As Boolean = True
    ''' <summary>
    ''' Fixed reference values set in ResetToDefaults; VerifyTestValues compares the loaded fields
    ''' below against them.
    ''' </summary>
    Public TestIntOne As Integer, TestIntTwo As Integer, TestIntFour As Integer, TestIntNegEight As Integer, TestText As String, TestLabel As String, TestFlagOff As Boolean, TestFlagOn As Boolean, TestFloatPi As Single, TestFloatNegative As Single
    Private loadedIntOne As Integer, loadedIntTwo As Integer, loadedIntFour As Integer, loadedIntNegEight As Integer, loadedText As String, loadedLabel As String, loadedFlagOff As Boolean, loadedFlagOn As Boolean, loadedFloatPi As Single, loadedFloatNegative As Single
    ''' <summary>
    ''' The Saved fields are snapshots, taken by CollectValues, of exactly what the last save wrote;
    ''' loading does not update them.
    ''' </summary>
    Public SavedIsJapanese As Boolean, SavedEdgePosition As String, SavedZoom As Integer, SavedDisplaySeconds As Integer, SavedTransparency As Integer, SavedIsSeeThrough As Boolean, SavedShape As String, SavedIsFullScreen As Boolean, SavedSizePercent As Integer, SavedCenterX As Integer, SavedCenterY As Integer, SavedWatermarkText As String
    Public SavedIsHourlyChime As Boolean, SavedIsFadeInOut As Boolean, SavedIsEdgePositionOn As Boolean, SavedIsZoomOn As Boolean, SavedIsDisplayTimeOn As Boolean, SavedIsTransparencyOn As Boolean, SavedIsShapeOn As Boolean, SavedIsSizeOn As Boolean, SavedIsCenterPositionOn As Boolean, SavedIsTextOn As Boolean
    Public SavedTextTransparency As Integer
    Public SavedTextColor As String
    Public SavedTextColorIndex As Integer
    Public SavedIsFontOn As Boolean
    Public SavedFontName As String

    Public SavedIsFontBold As Boolean
    Public SavedIsFontItalic As Boolean
    Public SavedIsFontUnderlined As Boolean, SavedIsClockOn As Boolean = False, SavedIsClockTicks As Boolean = True
    Public SavedIsClockDigits As Boolean = True, SavedIsClockSeconds As Boolean = True, SavedIsSaveAndExit As Boolean
    Public SavedHasTintMode As Boolean, SavedIsTintOn As Boolean
    Public SavedIsMaskOn As Boolean, SavedMaskNumber As Integer, SavedIsMaskMinOpacityOn As Boolean, SavedMaskMinOpacity As Integer
    Public SavedIsMaskInverted As Boolean
    Public Sub Initialize()
        If Not System.IO.Directory.Exists(settingsDirectory) Then System.IO.Directory.CreateDirectory(settingsDirectory)

        ' ExecutablePath includes the folder and extension; only the bare name is kept, so each
        ' differently named executable gets its own settings file in the shared folder.
        ExecutableName = System.IO.Path.GetFileNameWithoutExtension(System.Windows.Forms.Application.ExecutablePath)
        ' For an executable named Viewer.exe this gives settingsDirectory\Viewer保存設定.dat.
        SettingsFilePath = settingsDirectory & "\" & ExecutableName & "保存設定.dat"
        ' A missing file is treated as a first run: defaults are applied to ViewerOptions and
        ' written at once, so the next start takes the load branch.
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
    ''' <summary>
    ''' Puts every setting that CollectValues saves back to its built-in value, plus the test
    ''' reference values; it neither writes the file nor changes SaveStatus, so callers follow it
    ''' with SaveToFile.
    ''' </summary>
    Public Sub ResetToDefaults()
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
        ViewerOptions.IsJapanese = True : ViewerOptions.EdgePosition = "左上" : ViewerOptions.Zoom = 100 : ViewerOptions.DisplaySeconds = 5 : ViewerOptions.Transparency = 50
        ViewerOptions.IsSeeThrough = False : ViewerOptions.Shape = "フチぼかし" : ViewerOptions.SizePercent = 70 : ViewerOptions.CenterX = 50 : ViewerOptions.CenterY = 50 : ViewerOptions.TextTransparency = 100
        ViewerOptions.IsFullScreen = False : ViewerOptions.IsHourlyChime = False : ViewerOptions.IsFadeInOut = True : ViewerOptions.IsEdgePositionOn = False : ViewerOptions.IsZoomOn = False : ViewerOptions.IsDisplayTimeOn = False : ViewerOptions.IsTransparencyOn = True : ViewerOptions.IsShapeOn = True
        ' FontName takes DefaultFontName, which this class never loads, so it comes from whatever
        ' the module holds.
        ViewerOptions.IsSizeOn = True : ViewerOptions.IsCenterPositionOn = False : ViewerOptions.IsTextOn = False : ViewerOptions.WatermarkText = "半透明@\nViewer" : ViewerOptions.TextColor = "赤" : ViewerOptions.IsFontOn = False : ViewerOptions.IsFontBold = False : ViewerOptions.IsFontItalic = False : ViewerOptions.IsFontUnderlined = False : ViewerOptions.FontName = ViewerOptions.DefaultFontName
        ViewerOptions.IsClockOn = False : ViewerOptions.IsClockTicks = True : ViewerOptions.IsClockDigits = True : ViewerOptions.IsClockSeconds = True
        ViewerOptions.TintMode = 0 : ViewerOptions.IsTintOn = False : ViewerOptions.IsMaskOn = False : ViewerOptions.MaskNumber = 0 : ViewerOptions.IsMaskMinOpacityOn = False : ViewerOptions.MaskMinOpacity = 0
        ' 2 is the index of 赤 (TextColor above) in the colour combo, whose index TextColorIndex holds.
        ViewerOptions.TextColorIndex = 2
        ViewerOptions.IsMaskInverted = False
        ViewerOptions.IsSaveAndExit = False
    End Sub
    Public Sub PrepareLoad()
    End Sub
    ''' <summary>
    ''' Loads like LoadSettings but ends with VerifyTestValues, whose result replaces the header
    ''' status set by ReadDataFile, and it never falls back to defaults.
    ''' </summary>
    Public Sub LoadAndVerify()
        ReadDataFile()
        ApplyValues()
        VerifyTestValues()
    End Sub
    ''' <summary>
    ''' Values are applied before the status is checked, so a file with a bad header still passes
    ''' through ApplyValues; ResetToDefaults then overwrites all 42 of those values, and the
    ''' rewritten file replaces the rejected one.
    ''' </summary>
    Public Sub LoadSettings()
        ReadDataFile()
        ApplyValues()
        ' Only the header check feeds this status, so a file with the right header but fewer value
        ' lines is accepted.
        If SaveStatus <> 0 Then
            'エラー
            ResetToDefaults()
            SaveToFile()
            NeedsDefaults = True
        End If
    End Sub
    ''' <summary>
    ''' Writes the header, the collected values and the footer, then the value count and a 0 on
    ''' their own lines; those last two lines follow the footer, so ReadDataFile never reads them.
    ''' With the current 42 settings the file has 1 + 42 + 1 + 2 = 46 lines.
    ''' </summary>
    Public Sub SaveToFile()
        'データエリア書込み

        CollectValues()


        Dim ff As Integer, i As Integer
        ff = FreeFile()
        ' Output mode creates the file or empties an existing one before writing.
        FileOpen(ff, SettingsFilePath, OpenMode.Output)
        PrintLine(ff, headerLine)
        For i = 1 To lineCount
            PrintLine(ff, dataLines(i))
        Next
        PrintLine(ff, footerLine)
        PrintLine(ff, lineCount)
        '読込み正常チェックサムなど
        PrintLine(ff, 0)
        FileClose(ff)
    End Sub
    ''' <summary>
    ''' Turns each setting into one line, in a fixed order that ApplyValues mirrors position by
    ''' position, and copies it into the matching Saved field. New settings belong at the end of
    ''' both lists: a file saved before the addition then just has fewer lines, and ApplyValues
    ''' leaves the missing trailing settings at their current values.
    ''' </summary>
    Private Sub CollectValues()
        ' ReDim discards the previous contents; indices run to 100, so at most 100 settings fit
        ' without raising this bound.
        ReDim dataLines(100)
        lineCount = 0

        ' CStr of a Boolean writes True or False, which ParseBool reads back.
        lineCount += 1 : dataLines(lineCount) = CStr(ViewerOptions.IsJapanese) : SavedIsJapanese = ViewerOptions.IsJapanese
        lineCount += 1 : dataLines(lineCount) = ViewerOptions.EdgePosition : SavedEdgePosition = ViewerOptions.EdgePosition
        lineCount += 1 : dataLines(lineCount) = CStr(ViewerOptions.Zoom) : SavedZoom = ViewerOptions.Zoom
        lineCount += 1 : dataLines(lineCount) = CStr(ViewerOptions.DisplaySeconds) : SavedDisplaySeconds = ViewerOptions.DisplaySeconds
        lineCount += 1 : dataLines(lineCount) = ViewerOptions.Transparency : SavedTransparency = ViewerOptions.Transparency
        lineCount += 1 : dataLines(lineCount) = CStr(ViewerOptions.IsSeeThrough) : SavedIsSeeThrough = ViewerOptions.IsSeeThrough
        lineCount += 1 : dataLines(lineCount) = ViewerOptions.Shape : SavedShape = ViewerOptions.Shape
        lineCount += 1 : dataLines(lineCount) = CStr(ViewerOptions.IsFullScreen) : SavedIsFullScreen = ViewerOptions.IsFullScreen
        lineCount += 1 : dataLines(lineCount) = ViewerOptions.SizePercent : SavedSizePercent = ViewerOptions.SizePercent
        lineCount += 1 : dataLines(lineCount) = ViewerOptions.CenterX : SavedCenterX = ViewerOptions.CenterX
        lineCount += 1 : dataLines(lineCount) = ViewerOptions.CenterY : SavedCenterY = ViewerOptions.CenterY
        ' VB strings have no escape sequences, so the default \n is stored as two literal
        ' characters and the value stays on one line; a real line break in this text would split
        ' it and shift every later setting by one position.
        lineCount += 1 : dataLines(lineCount) = ViewerOptions.WatermarkText : SavedWatermarkText = ViewerOptions.WatermarkText
        lineCount += 1 : dataLines(lineCount) = CStr(ViewerOptions.IsHourlyChime) : SavedIsHourlyChime = ViewerOptions.IsHourlyChime
        lineCount += 1 : dataLines(lineCount) = CStr(ViewerOptions.IsFadeInOut) : SavedIsFadeInOut = ViewerOptions.IsFadeInOut
        lineCount += 1 : dataLines(lineCount) = CStr(ViewerOptions.IsEdgePositionOn) : SavedIsEdgePositionOn = ViewerOptions.IsEdgePositionOn
        lineCount += 1 : dataLines(lineCount) = CStr(ViewerOptions.IsZoomOn) : SavedIsZoomOn = ViewerOptions.IsZoomOn
        lineCount += 1 : dataLines(lineCount) = CStr(ViewerOptions.IsDisplayTimeOn) : SavedIsDisplayTimeOn = ViewerOptions.IsDisplayTimeOn
        lineCount += 1 : dataLines(lineCount) = CStr(ViewerOptions.IsTransparencyOn) : SavedIsTransparencyOn = ViewerOptions.IsTransparencyOn
        lineCount += 1 : dataLines(lineCount) = CStr(ViewerOptions.IsShapeOn) : SavedIsShapeOn = ViewerOptions.IsShapeOn
        lineCount += 1 : dataLines(lineCount) = CStr(ViewerOptions.IsSizeOn) : SavedIsSizeOn = ViewerOptions.IsSizeOn
        lineCount += 1 : dataLines(lineCount) = CStr(ViewerOptions.IsCenterPositionOn) : SavedIsCenterPositionOn = ViewerOptions.IsCenterPositionOn
        lineCount += 1 : dataLines(lineCount) = CStr(ViewerOptions.IsTextOn) : SavedIsTextOn = ViewerOptions.IsTextOn
        lineCount += 1 : dataLines(lineCount) = CStr(ViewerOptions.TextTransparency) : SavedTextTransparency = ViewerOptions.TextTransparency
        lineCount += 1 : dataLines(lineCount) = ViewerOptions.TextColor : SavedTextColor = ViewerOptions.TextColor
        lineCount += 1 : dataLines(lineCount) = CStr(ViewerOptions.TextColorIndex) : SavedTextColorIndex = ViewerOptions.TextColorIndex
        lineCount += 1 : dataLines(lineCount) = CStr(ViewerOptions.IsFontOn) : SavedIsFontOn = ViewerOptions.IsFontOn
        lineCount += 1 : dataLines(lineCount) = ViewerOptions.FontName : SavedFontName = ViewerOptions.FontName
        lineCount += 1 : dataLines(lineCount) = CStr(ViewerOptions.IsFontBold) : SavedIsFontBold = ViewerOptions.IsFontBold
        lineCount += 1 : dataLines(lineCount) = CStr(ViewerOptions.IsFontItalic) : SavedIsFontItalic = ViewerOptions.IsFontItalic
        lineCount += 1 : dataLines(lineCount) = CStr(ViewerOptions.IsFontUnderlined) : SavedIsFontUnderlined = ViewerOptions.IsFontUnderlined
        lineCount += 1 : dataLines(lineCount) = CStr(ViewerOptions.IsClockOn) : SavedIsClockOn = ViewerOptions.IsClockOn
        lineCount += 1 : dataLines(lineCount) = CStr(ViewerOptions.IsClockTicks) : SavedIsClockTicks = ViewerOptions.IsClockTicks
        lineCount += 1 : dataLines(lineCount) = CStr(ViewerOptions.IsClockDigits) : SavedIsClockDigits = ViewerOptions.IsClockDigits
        lineCount += 1 : dataLines(lineCount) = CStr(ViewerOptions.IsClockSeconds) : SavedIsClockSeconds = ViewerOptions.IsClockSeconds
        lineCount += 1 : dataLines(lineCount) = CStr(ViewerOptions.IsSaveAndExit) : SavedIsSaveAndExit = ViewerOptions.IsSaveAndExit
        ' The file keeps the tint mode number, but SavedHasTintMode only records whether it is
        ' nonzero.
        lineCount += 1 : dataLines(lineCount) = CStr(ViewerOptions.TintMode) : SavedHasTintMode = (ViewerOptions.TintMode <> 0)
        lineCount += 1 : dataLines(lineCount) = CStr(ViewerOptions.IsTintOn) : SavedIsTintOn = ViewerOptions.IsTintOn
        lineCount += 1 : dataLines(lineCount) = CStr(ViewerOptions.IsMaskOn) : SavedIsMaskOn = ViewerOptions.IsMaskOn
        lineCount += 1 : dataLines(lineCount) = CStr(ViewerOptions.MaskNumber) : SavedMaskNumber = ViewerOptions.MaskNumber
        lineCount += 1 : dataLines(lineCount) = CStr(ViewerOptions.IsMaskMinOpacityOn) : SavedIsMaskMinOpacityOn = ViewerOptions.IsMaskMinOpacityOn
        lineCount += 1 : dataLines(lineCount) = CStr(ViewerOptions.MaskMinOpacity) : SavedMaskMinOpacity = ViewerOptions.MaskMinOpacity
        lineCount += 1 : dataLines(lineCount) = CStr(ViewerOptions.IsMaskInverted) : SavedIsMaskInverted = ViewerOptions.IsMaskInverted
    End Sub
    ''' <summary>
    ''' Copies dataLines(1..lineCount) into ViewerOptions in the order CollectValues wrote them.
    ''' Each single-line If guards both the read and the assignment, so positions past lineCount
    ''' leave the setting unchanged: with lineCount 40, MaskMinOpacity and IsMaskInverted keep their
    ''' previous values. Lines beyond the 42nd are ignored.
    ''' </summary>
    Private Sub ApplyValues()

        '読込みデータエリア→ユーザー変数
        Dim i As Integer = 0, h As String = ""

        i += 1 : If i <= lineCount Then h = dataLines(i) : ViewerOptions.IsJapanese = ParseBool(h)
        i += 1 : If i <= lineCount Then h = dataLines(i) : ViewerOptions.EdgePosition = h
        i += 1 : If i <= lineCount Then h = dataLines(i) : ViewerOptions.Zoom = ParseNumber(h)
        i += 1 : If i <= lineCount Then h = dataLines(i) : ViewerOptions.DisplaySeconds = ParseNumber(h)
        i += 1 : If i <= lineCount Then h = dataLines(i) : ViewerOptions.Transparency = ParseNumber(h)
        i += 1 : If i <= lineCount Then h = dataLines(i) : ViewerOptions.IsSeeThrough = ParseBool(h)
        i += 1 : If i <= lineCount Then h = dataLines(i) : ViewerOptions.Shape = h
        i += 1 : If i <= lineCount Then h = dataLines(i) : ViewerOptions.IsFullScreen = ParseBool(h)
        i += 1 : If i <= lineCount Then h = dataLines(i) : ViewerOptions.SizePercent = ParseNumber(h)
        i += 1 : If i <= lineCount Then h = dataLines(i) : ViewerOptions.CenterX = ParseNumber(h)
        i += 1 : If i <= lineCount Then h = dataLines(i) : ViewerOptions.CenterY = ParseNumber(h)
        i += 1 : If i <= lineCount Then h = dataLines(i) : ViewerOptions.WatermarkText = h
        i += 1 : If i <= lineCount Then h = dataLines(i) : ViewerOptions.IsHourlyChime = ParseBool(h)
        i += 1 : If i <= lineCount Then h = dataLines(i) : ViewerOptions.IsFadeInOut = ParseBool(h)
        i += 1 : If i <= lineCount Then h = dataLines(i) : ViewerOptions.IsEdgePositionOn = ParseBool(h)
        i += 1 : If i <= lineCount Then h = dataLines(i) : ViewerOptions.IsZoomOn = ParseBool(h)
        i += 1 : If i <= lineCount Then h = dataLines(i) : ViewerOptions.IsDisplayTimeOn = ParseBool(h)
        i += 1 : If i <= lineCount Then h = dataLines(i) : ViewerOptions.IsTransparencyOn = ParseBool(h)
        i += 1 : If i <= lineCount Then h = dataLines(i) : ViewerOptions.IsShapeOn = ParseBool(h)
        i += 1 : If i <= lineCount Then h = dataLines(i) : ViewerOptions.IsSizeOn = ParseBool(h)
        i += 1 : If i <= lineCount Then h = dataLines(i) : ViewerOptions.IsCenterPositionOn = ParseBool(h)
        i += 1 : If i <= lineCount Then h = dataLines(i) : ViewerOptions.IsTextOn = ParseBool(h)
        i += 1 : If i <= lineCount Then h = dataLines(i) : ViewerOptions.TextTransparency = ParseNumber(h)
        i += 1 : If i <= lineCount Then h = dataLines(i) : ViewerOptions.TextColor = h
        i += 1 : If i <= lineCount Then h = dataLines(i) : ViewerOptions.TextColorIndex = ParseNumber(h)
        i += 1 : If i <= lineCount Then h = dataLines(i) : ViewerOptions.IsFontOn = ParseBool(h)
        i += 1 : If i <= lineCount Then h = dataLines(i) : ViewerOptions.FontName = h
        i += 1 : If i <= lineCount Then h = dataLines(i) : ViewerOptions.IsFontBold = ParseBool(h)
        i += 1 : If i <= lineCount Then h = dataLines(i) : ViewerOptions.IsFontItalic = ParseBool(h)
        i += 1 : If i <= lineCount Then h = dataLines(i) : ViewerOptions.IsFontUnderlined = ParseBool(h)
        i += 1 : If i <= lineCount Then h = dataLines(i) : ViewerOptions.IsClockOn = ParseBool(h)
        i += 1 : If i <= lineCount Then h = dataLines(i) : ViewerOptions.IsClockTicks = ParseBool(h)
        i += 1 : If i <= lineCount Then h = dataLines(i) : ViewerOptions.IsClockDigits = ParseBool(h)
        i += 1 : If i <= lineCount Then h = dataLines(i) : ViewerOptions.IsClockSeconds = ParseBool(h)
        i += 1 : If i <= lineCount Then h = dataLines(i) : ViewerOptions.IsSaveAndExit = ParseBool(h)
        i += 1 : If i <= lineCount Then h = dataLines(i) : ViewerOptions.TintMode = ParseNumber(h)
        i += 1 : If i <= lineCount Then h = dataLines(i) : ViewerOptions.IsTintOn = ParseBool(h)
        i += 1 : If i <= lineCount Then h = dataLines(i) : ViewerOptions.IsMaskOn = ParseBool(h)
        i += 1 : If i <= lineCount Then h = dataLines(i) : ViewerOptions.MaskNumber = ParseNumber(h)
        i += 1 : If i <= lineCount Then h = dataLines(i) : ViewerOptions.IsMaskMinOpacityOn = ParseBool(h)
        i += 1 : If i <= lineCount Then h = dataLines(i) : ViewerOptions.MaskMinOpacity = ParseNumber(h)
        i += 1 : If i <= lineCount Then h = dataLines(i) : ViewerOptions.IsMaskInverted = ParseBool(h)

    End Sub
    ''' <summary>
    ''' Checks each loaded field against its Test reference and shows one message box per mismatch,
    ''' with the expected value before the loaded one, then one summary box; SaveStatus becomes 3 on
    ''' any mismatch and 0 otherwise, overwriting what ReadDataFile set.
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
    ''' <summary>
    ''' Reads lines up to the footer into dataLines. lineCount starts at -1 so the header lands at
    ''' index 0 and the first setting at index 1, which matches CollectValues; for a normally saved
    ''' file it ends at 42. A header mismatch only sets SaveStatus to 1, and reading still
    ''' continues.
    ''' </summary>
    Private Sub ReadDataFile()
        '読込みデータエリア

        SaveStatus = 0

        ReDim dataLines(100)

        Dim ff As Integer, h As String = ""

        ff = FreeFile()
        FileOpen(ff, SettingsFilePath, OpenMode.Input)
        h = LineInput(ff)
        If h <> headerLine Then SaveStatus = 1

        lineCount = -1
        Do
            ' If no footer line appears, LineInput is eventually called at the end of the file and
            ' raises an error instead of ending the loop.
            If h = footerLine Then Exit Do

            lineCount += 1
            ' Grows in steps of 100 while keeping existing entries; at lineCount 101 the array is
            ' extended to index 201.
            If UBound(dataLines) < lineCount Then ReDim Preserve dataLines(lineCount + 100)
            dataLines(lineCount) = h

            h = LineInput(ff)
        Loop

        FileClose(ff)

    End Sub

    ''' <summary>
    ''' Scans the text one character at a time: digits build a whole number, each digit after a '.'
    ''' multiplies the divisor by 10, a '+' or '-' anywhere sets the sign with the last one winning,
    ''' and every other character is skipped. "-12.5" gives 125 / 10 negated, -12.5; "1.2.3" gives
    ''' 123 / 100, 1.23; an empty string gives 0.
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
    ''' Accepts any casing and any text starting with true or false; failing that, only the first
    ''' letter counts, so "T" gives True, while "yes", "1" and an empty string give False.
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

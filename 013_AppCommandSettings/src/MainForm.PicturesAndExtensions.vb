' Builds Windows shortcut files that launch the viewer with command options, picks five preset
' pictures from the Pictures folder or draws sample ones, loads preview images and a mask
' thumbnail sheet, and reads the settings file for the recognised extension list. Control handlers
' copy their state into ViewerOptions and then call BuildCommandOptions, whose result in
' _commandArguments is what CreateShortcut writes into the shortcuts. SelectLargestImages and
' GenerateSampleImages both fill _presetImages at indexes 1 to 5. ParseExtensionFilter fills
' Extensions and ExtensionFilter, which IsExtensionAllowed and LoadSettings then read.
' BuildThumbnailSheet and OnThumbnailClick share one layout: a grid of five columns with normal
' masks in the top two rows and inverted copies in the bottom two.
Option Explicit On
Imports System.IO

Partial Public Class MainForm
    Inherits Form

    ''' <summary>
    ''' Writes one shortcut for the given name and picture, then a second shortcut to the
    ''' saved-pictures folder. It finishes with that second shortcut whichever branch ran.
    ''' </summary>
    Private Sub CreateShortcut(ByVal shortcutName As String, ByVal picturePath As String)   'アイコン作り

        Dim hasIconsFolder As Boolean = False
        Dim iconsFolder As String = Environment.GetFolderPath(Environment.SpecialFolder.Desktop) & "\半透明ViewerIcons"
        Dim shortcutFolder As String = Environment.GetFolderPath(Environment.SpecialFolder.Desktop) & "\短切色々"
        ' When the icons folder exists on the desktop, the shortcut folder is nested inside it.
        ' hasIconsFolder records this for the two doodle shortcuts below.
        If Directory.Exists(iconsFolder) Then
            shortcutFolder = iconsFolder & "\短切色々"
            hasIconsFolder = True
        End If

        If Not Directory.Exists(shortcutFolder) Then Directory.CreateDirectory(shortcutFolder)

        Dim linkPath As String = shortcutFolder & "\半オプション" & shortcutName & "の短切.lnk" '短切の名前

        ' Rebuilt first so _commandArguments matches the current control state. Only the two
        ' doodle names overwrite it, with "/" plus the name.
        Call BuildCommandOptions()
        Dim quote As String
        Dim hikisuu As String
        If picturePath = "" Then  '画像が指定されていない時
            ' The two doodle shortcuts go into the icons folder itself when it exists, not the
            ' nested folder. Their file name also drops the prefix that the default linkPath
            ' carries.
            If shortcutName = "落書き作成" Then
                _commandArguments = "/" & shortcutName
                If hasIconsFolder Then
                    linkPath = iconsFolder & "\" & shortcutName & "の短切.lnk"
                    CreateShortcutFile(iconsFolder, _launcherPath, linkPath, _commandArguments, "画像なし")
                Else
                    linkPath = shortcutFolder & "\" & shortcutName & "の短切.lnk"
                    CreateShortcutFile(shortcutFolder, _launcherPath, linkPath, _commandArguments, "画像なし")
                End If

                ReportShortcutResult(_launcherPath, _commandArguments)
            ElseIf shortcutName = "落書き表示" Then
                _commandArguments = "/" & shortcutName
                If hasIconsFolder Then
                    linkPath = iconsFolder & "\" & shortcutName & "の短切.lnk"
                    CreateShortcutFile(iconsFolder, _launcherPath, linkPath, _commandArguments, "画像なし")
                Else
                    linkPath = shortcutFolder & "\" & shortcutName & "の短切.lnk"
                    CreateShortcutFile(shortcutFolder, _launcherPath, linkPath, _commandArguments, "画像なし")
                End If

                ReportShortcutResult(_launcherPath, _commandArguments)
            Else
                ' Any other name without a picture keeps the default prefixed linkPath and the
                ' options as built.
                CreateShortcutFile(shortcutFolder, _launcherPath, linkPath, _commandArguments, "画像なし")
                ReportShortcutResult(_launcherPath, _commandArguments)
            End If
        Else
            ' A picture path that names no existing file falls back to the same shortcut as having
            ' no picture.
            If File.Exists(picturePath) Then
                Dim picture As Bitmap
                Try
                    ' GetFullPath: GDI+ under Mono reads and writes no path written with "\" (MONO_IOMAP maps it here).
                    picture = Image.FromFile(IO.Path.GetFullPath(picturePath))
                Catch ex As Exception
                    ' A picture that fails to load is replaced by a 96x96 blue square, so
                    ' _outputBitmap is still built.
                    picture = New Bitmap(96, 96)
                    Dim g As Graphics = Graphics.FromImage(picture)
                    g.FillRectangle(Brushes.Blue, 0, 0, 96, 96)
                End Try
                ' The picture is drawn onto a fresh bitmap, so the loaded image can be disposed
                ' and its file released while _outputBitmap keeps the pixels.
                _outputBitmap = New Bitmap(picture.Width, picture.Height)
                Dim g2 As Graphics = Graphics.FromImage(_outputBitmap)
                g2.DrawImage(picture, 0, 0, picture.Width, picture.Height)
                picture.Dispose()
                quote = """"
                linkPath = shortcutFolder & "\" & shortcutName & ".lnk"
                ' The picture path is quoted so a path with spaces stays one argument. Example:
                ' C:\a b.png with options /x gives "C:\a b.png" /x.
                hikisuu = quote & picturePath & quote & " " & _commandArguments
                CreateShortcutFile(shortcutFolder, _launcherPath, linkPath, hikisuu, picturePath)
                ' As in OnCreateShortcutClick, the report is skipped when no icon file was found.
                If Me.ExportPath <> "iconなし" Then ReportShortcutResult(_launcherPath, hikisuu)
            Else
                CreateShortcutFile(shortcutFolder, _launcherPath, linkPath, _commandArguments, "画像なし")
                ReportShortcutResult(_launcherPath, _commandArguments)
            End If

        End If

        ' The second shortcut targets the saved-pictures folder, with no arguments and that folder
        ' as its icon source.
        Dim savedFolder As String = Environment.GetFolderPath(Environment.SpecialFolder.MyPictures) & "\Viewer保存"
        linkPath = shortcutFolder & "\Viewer保存 の短切.lnk" '短切の名前
        CreateShortcutFile(shortcutFolder, savedFolder, linkPath, "", savedFolder)  '短切作る


    End Sub

    ''' <summary>
    ''' Chooses the five largest readable pictures of one format from the top level of the Pictures
    ''' folder and stores their paths in _presetImages(1..5). It draws samples instead when too few
    ''' pictures exist.
    ''' </summary>
    Private Sub SelectLargestImages()
        Dim pictures_folder As String = Environment.GetFolderPath(Environment.SpecialFolder.MyPictures)
        Dim pictureFiles() As String = Directory.GetFiles(pictures_folder) 'ファイル名一覧

        ' A code of -1 marks a file that is not a candidate. Select Case matches only the exact
        ' casings listed, so ".jPg" is not counted.
        Dim formatCodes() As Integer '0=jpg 1=png 2=tiff 3=gif 4=bmp
        Dim fileSizes() As Integer
        ReDim formatCodes(pictureFiles.Length - 1)
        ReDim fileSizes(pictureFiles.Length - 1)
        Dim formatCounts(5) As Integer
        Dim candidateCount As Integer = 0
        Dim file_na As String
        Dim ext_na As String

        For fileIndex = 0 To pictureFiles.Length - 1
            file_na = pictureFiles(fileIndex)
            ext_na = Path.GetExtension(file_na)
            Dim ext_rui As String = ""
            Dim ext_no As Integer = -1
            Select Case ext_na
                Case ".JPG", ".jpg", ".Jpg", ".JPEG", ".jpeg", ".Jpeg"
                    ext_rui = "JPG"
                    formatCounts(0) += 1
                    ext_no = 0
                Case ".PNG", ".png", ".Png"
                    ext_rui = "PNG"
                    formatCounts(1) += 1
                    ext_no = 1
                Case ".TIFF", ".tiff", ".Tiff"
                    ext_rui = "TIFF"
                    formatCounts(2) += 1
                    ext_no = 2
                ' .tif and .tiff share code 2.
                Case ".TIF", ".tif", ".Tif"
                    ext_rui = "TIF"
                    formatCounts(2) += 1
                    ext_no = 2
                Case ".GIF", ".gif", ".Gif"
                    ext_rui = "GIF"
                    formatCounts(3) += 1
                    ext_no = 3
                Case ".BMP", ".bmp", ".Bmp"
                    ext_rui = "BMP"
                    formatCounts(4) += 1
                    ext_no = 4
                Case Else
                    ext_rui = ""
            End Select

            If ext_rui = "" Then
                formatCodes(fileIndex) = -1  '対象外
            Else
                candidateCount += 1  '対象
                formatCodes(fileIndex) = ext_no
                fileSizes(fileIndex) = FileLen(file_na)
            End If
        Next

        ' With five or fewer candidates there is no choice to make, so sample images are generated
        ' and used instead.
        If candidateCount <= 5 Then

            Call GenerateSampleImages() '画像なし

            Exit Sub

        End If

        ' Slots 1 to 5 hold the kept files in ascending size: slot 1 is the smallest kept, slot 5
        ' the largest. Index 0 is unused.
        Dim keptIndexes(5) As Integer
        Dim keptSizes(5) As Integer

        For slot = 0 To 5
            keptIndexes(slot) = -1
        Next
        Dim minKeptSize As Integer = 0


        ' Formats are tried in the order jpg, png, tiff, gif, bmp. Setting formatCode to 100 ends
        ' the loop once a format has kept a file, so all presets come from the first format in
        ' that order that has any candidate.
        For formatCode = 0 To 4
            For fileIndex = 0 To pictureFiles.Length - 1
                If formatCodes(fileIndex) = formatCode Then
                    '上位5位まで
                    If fileSizes(fileIndex) >= minKeptSize Then
                        ' insertSlot ends as the highest slot whose size is not above the new
                        ' size. Lower slots shift down, dropping slot 1. Example: sizes
                        ' 0,0,0,10,20 and a new 15 give slot 4, then 0,0,10,15,20.
                        Dim insertSlot As Integer = -1 '挿入位置
                        For slot = 1 To 5  '比較　サイズが下位のものに置き換える
                            If keptIndexes(slot) <> fileIndex AndAlso keptSizes(slot) <= fileSizes(fileIndex) Then
                                insertSlot = slot
                            End If
                        Next
                        If insertSlot >= 1 Then
                            For slot = 1 To insertSlot - 1  '下位を詰める
                                keptSizes(slot) = keptSizes(slot + 1)
                                keptIndexes(slot) = keptIndexes(slot + 1)
                            Next
                            keptSizes(insertSlot) = fileSizes(fileIndex)
                            keptIndexes(insertSlot) = fileIndex
                            ' The smallest kept size becomes the entry threshold, so smaller files
                            ' are skipped without scanning the slots.
                            minKeptSize = keptSizes(1)
                            insertSlot = 100
                        End If
                    End If

                End If
            Next
            If keptIndexes(1) <> -1 Then formatCode = 100
        Next

        ' Each kept file is test-loaded. An unreadable one is cleared to -1, and at the fourth
        ' failure the kept set is abandoned for samples.
        Dim unreadableCount As Integer = 0
        For slot = 1 To 5
            Dim candidatePath As String = pictureFiles(keptIndexes(slot))
            Try
                Dim picture As Bitmap = Image.FromFile(IO.Path.GetFullPath(candidatePath)) 'Bitmapの作成
                Dim w As Integer = picture.Width
                Dim h As Integer = picture.Height
                picture.Dispose()
            Catch ex As Exception
                '読めない画像
                keptIndexes(slot) = -1
                unreadableCount += 1
                If unreadableCount >= 4 Then
                    Call GenerateSampleImages()
                    Exit Sub
                End If
            End Try

        Next

        ' Cycles over slots 1 to 5, skipping cleared ones, until five presets are set. Example:
        ' readable slots 2, 3 and 5 give presets from slots 2,3,5,2,3. At most three failures
        ' reach here, so the loop always finds files.
        Dim cycleSlot As Integer = 0
        Dim presetIndex As Integer = 1
        Do
            cycleSlot += 1
            If cycleSlot > 5 Then cycleSlot = 1 'ループ
            If keptIndexes(cycleSlot) <> -1 Then
                _presetImages(presetIndex) = pictureFiles(keptIndexes(cycleSlot))
                presetIndex += 1
                If presetIndex > 5 Then Exit Do
            End If
        Loop

    End Sub
    ''' <summary>
    ''' Draws five 800x600 images of random circles and saves them as Sample1.png to Sample5.png
    ''' under the saved-pictures folder. Their paths go into _presetImages(1..5).
    ''' </summary>
    Private Sub GenerateSampleImages()
        Dim canvas As Bitmap
        Dim sampleFolder As String = Environment.GetFolderPath(Environment.SpecialFolder.MyPictures) & "\Viewer保存\Sample"
        If Not Directory.Exists(sampleFolder) Then
            Directory.CreateDirectory(sampleFolder)
        End If
        canvas = New Bitmap(800, 600)
        Dim g As Graphics
        For i As Integer = 1 To 5
            ' The canvas is never cleared, so each sample is painted over the previous one.
            g = Graphics.FromImage(canvas)

            For j As Integer = 1 To 200
                Dim x As Integer = Rnd() * 700 + 50
                Dim y As Integer = Rnd() * 500 + 50
                Dim radius As Integer = Rnd() * 150 + 30
                ' Colour parts range from 100 to 250, which keeps the circles light. The last 20
                ' circles use a radius of 50 to 90.
                If j > 180 Then radius = Rnd() * 40 + 50
                Dim red As Integer = Rnd() * 150 + 100
                Dim green As Integer = Rnd() * 150 + 100
                Dim blue As Integer = Rnd() * 150 + 100
                Dim brush1 = New SolidBrush(Color.FromArgb(255, red, green, blue))
                g.FillEllipse(brush1, x - radius, y - radius, radius + radius, radius + radius)
                brush1.Dispose()
            Next j
            g.Dispose()
            ' The preview gets a clone because the canvas is drawn on again in the next pass.
            PreviewPictureBox.Image = canvas.Clone

            Dim file_sample As String = sampleFolder & "\Sample" & CStr(i) & ".png"
            canvas.Save(IO.Path.GetFullPath(file_sample))
            _presetImages(i) = file_sample
        Next i
    End Sub

    ''' <summary>
    ''' The colour mode list is usable only while tinting is on. BuildCommandOptions is rerun so
    ''' shortcuts reflect the change.
    ''' </summary>
    Private Sub OnAutoStartChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles PaletteCheck.CheckedChanged
        ViewerOptions.IsTintOn = PaletteCheck.Checked  '短切のチェックボタン
        If ViewerOptions.IsTintOn Then
            ColorModeBox.Enabled = True
        Else
            ColorModeBox.Enabled = False
        End If
        Call BuildCommandOptions()
    End Sub
    Private Sub OnModeIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ColorModeBox.SelectedIndexChanged
        ViewerOptions.TintMode = ColorModeBox.SelectedIndex
        Call BuildCommandOptions()
    End Sub

    Private Sub OnOpenClick()

        ShowOpenFileDialog()

    End Sub
    ''' <summary>
    ''' A cancelled dialog leaves the preview unchanged.
    ''' </summary>
    Private Sub ShowOpenFileDialog()

        OpenDialog.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.Desktop)
        If OpenDialog.ShowDialog() = DialogResult.Cancel Then Exit Sub

        Dim Filename As String = OpenDialog.FileName
        Dim picture As Bitmap = LoadPreviewImage(Filename)
        PreviewPictureBox.Image = picture.Clone

    End Sub
    ''' <summary>
    ''' Returns an unlocked copy of the picture, rotated by the value that IfD0_kaiten_jyoho_kensaku
    ''' gives. A missing file, a failed load or a failed rotation all return a 50x50 red crossed
    ''' placeholder.
    ''' </summary>
    Private Function LoadPreviewImage(ByVal picturePath As String) As Bitmap

        ' Static keeps the flag across calls, so Swapper runs only on the first call.
        Static _isFirstCall As Boolean = True
        If _isFirstCall Then
            ViewerOptions.Preferences.Swapper(Application.ExecutablePath)
            _isFirstCall = False
        End If

        ' The empty branch sends a missing file straight to the placeholder.
        If Not File.Exists(picturePath) Then
        Else
            Dim loaded As Bitmap
            Try   'とりあえずBitmapに
                loaded = Image.FromFile(picturePath) 'Bitmapの作成
            Catch ex As Exception
                GoTo non_bitmap
            End Try
            ' Copying onto a new bitmap lets the loaded image be disposed, which releases its
            ' file.
            Dim copy As New Bitmap(loaded.Width, loaded.Height)
            Dim copyGraphics As Graphics = Graphics.FromImage(copy)
            copyGraphics.DrawImage(loaded, 0, 0, loaded.Width, loaded.Height)
            copyGraphics.Dispose()
            loaded.Dispose()

            Dim rotation As Integer
            Try
                rotation = ViewerOptions.Preferences.IfD0_kaiten_jyoho_kensaku(picturePath)
                ' A rotation of 0 leaves the copy as drawn. Any other value goes to Imgrote as a
                ' string.
                If rotation <> 0 Then
                    ViewerOptions.Preferences.Imgrote(copy, CStr(rotation))
                End If
            Catch ex As Exception
                copy.Dispose()
                GoTo non_bitmap
            End Try
            Return copy
        End If
' Every failure path joins here.
non_bitmap:
        Dim placeholder As New Bitmap(50, 50)
        Dim g3 As Graphics = Graphics.FromImage(placeholder)
        g3.DrawRectangle(New Pen(Color.Red, 8), 0, 0, placeholder.Width, placeholder.Height)
        g3.DrawLine(New Pen(Color.Red, 4), 0, 0, placeholder.Width, placeholder.Height)
        g3.DrawLine(New Pen(Color.Red, 4), placeholder.Width, 0, 0, placeholder.Height)
        g3.Dispose()

        Return placeholder
    End Function
    ''' <summary>
    ''' Looks for the settings file in the startup folder, its Data subfolder, then Data under the
    ''' parent and the grandparent. If none has it, the program ends.
    ''' </summary>
    Private Sub LoadSettings()
        Dim settingsPath As String = Application.StartupPath & "\" & SettingsFileName
        If Not File.Exists(settingsPath) Then
            settingsPath = Application.StartupPath & "\Data\" & SettingsFileName
            If Not File.Exists(settingsPath) Then
                settingsPath = Path.GetDirectoryName(Application.StartupPath) & "\Data\" & SettingsFileName
                If Not File.Exists(settingsPath) Then
                    settingsPath = Path.GetDirectoryName(Application.StartupPath) '2つ上にも
                    settingsPath = Path.GetDirectoryName(settingsPath) & "\Data\" & SettingsFileName
                    If Not File.Exists(settingsPath) Then
                        MsgBox(SettingsFileName & " が見つかりません")
                        Call ExitApplication()
                    End If
                End If
            End If
        End If

        ' If the file cannot be opened, the method returns before the default extension list is
        ' applied.
        Dim fileNumber As Integer = FreeFile()

        Try
            FileOpen(fileNumber, settingsPath, OpenMode.Input)
        Catch ex As Exception
            Exit Sub
        End Try
        Dim lines(50) As String
        Dim lineCount As Integer = 0
        ' At most 50 lines are read into indexes 1 to 50. LineInput throws at end of file, and
        ' setting lineIndex to 10000 ends the loop.
        For lineIndex = 1 To 50
            Try
                lines(lineIndex) = LineInput(fileNumber)
                lineCount += 1
            Catch ex As Exception
                lineIndex = 10000
            End Try
        Next
        FileClose(fileNumber)

        For lineIndex = 1 To lineCount
            Dim line As String = lines(lineIndex) ' 1行ずつ読み込み


            If line <> "" Then

                Dim equalsPos As Integer = 0
                ' Only the first "=" splits key from value. Setting charIndex to 10000 stops the
                ' scan there. Lines without "=" are skipped.
                For charIndex = 1 To Len(line)
                    Dim ch As String = Mid(line, charIndex, 1)
                    If ch = "=" Then
                        equalsPos = charIndex
                        charIndex = 10000
                    End If
                Next

                If equalsPos = 0 Then Continue For
                Dim key As String = Mid(line, 1, equalsPos - 1)
                ' The value is everything after the first "=". Example: "a=bc" gives equalsPos 2 and
                ' a value of "bc".
                Dim value As String = Mid(line, equalsPos + 1, Len(line) - equalsPos + 1 - 1)

                ' The other keys listed match but do nothing. Only the last key passes its value
                ' on to ParseExtensionFilter.
                Select Case key
                    Case "拡大限界サイズX"
                    Case "拡大限界サイズY"
                    Case "保存限界サイズX"
                    Case "保存限界サイズY"
                    Case "表示ERROR時間"
                    Case "認識拡張子"

                        ParseExtensionFilter(value)

                End Select

            End If

        Next
        ' ExtensionFilter stays empty when no extension list was parsed, so the default list is used.
        If ExtensionFilter = "" Then
            ParseExtensionFilter("*.png;*.jpg;*.jpeg;*.bmp;*.tif;*.tiff;*.gif;")
        End If

    End Sub
    ''' <summary>
    ''' Splits a list such as "*.png;*.jpg;" into Extensions and rebuilds ExtensionFilter from it.
    ''' </summary>
    Private Sub ParseExtensionFilter(ByVal extensionList As String)
        ' Input of three characters or fewer, or with no "*", leaves the previous Extensions and
        ' ExtensionFilter as they were.
        If Len(extensionList) <= 3 Then Exit Sub
        Dim starCount As Integer = 0
        For charIndex = 1 To Len(extensionList)
            Dim ch As String = Mid(extensionList, charIndex, 1)
            If ch = "*" Then
                starCount += 1
            End If
        Next
        If starCount = 0 Then Exit Sub
        Dim entryCount As Integer = 0
        ' Sized by the count of "*". Index 0 stays unused. Example: "*.png;*.jpg;" gives
        ' Extensions(1)=".png" and Extensions(2)=".jpg".
        Extensions = New String(starCount) {}
        Dim entry As String = ""
        For charIndex = 1 To Len(extensionList)
            Dim ch As String = Mid(extensionList, charIndex, 1)
            ' Each "*" starts a new entry, and each ";" stores the entry built so far.
            If ch = "*" Then
                entryCount += 1
                entry = ""
            ElseIf ch = ";" Then
                Extensions(entryCount) = entry
            Else
                entry = entry & ch
            End If
        Next
        ' A last entry with no closing ";" is stored here. Example: "*.png;*.gif" stores ".gif" at
        ' index 2.
        If entryCount > 0 AndAlso Extensions(entryCount) Is Nothing Then Extensions(entryCount) = entry

        ' ExtensionFilter is rebuilt in normalised "*ext;" form and also marks that a list was loaded.
        ExtensionFilter = ""
        For i = 1 To entryCount
            ExtensionFilter = ExtensionFilter & "*" & Extensions(i) & ";"
        Next
        entry = ExtensionFilter & vbCrLf
        For i = 1 To entryCount
            entry = entry & Extensions(i) & vbCrLf
        Next

    End Sub
    Public Function IsExtensionAllowed(ByVal pathOrExtension) As Boolean
        ' Only a path with a drive letter, such as "C:\x\y.PNG", is reduced to its extension, and
        ' under Mono a path from the root ("/x/y.PNG"). Other input is compared as given, ignoring case.
        If Mid(pathOrExtension, 1, 1) <> "." AndAlso (Mid(pathOrExtension, 2, 2) = ":\" OrElse Mid(pathOrExtension, 1, 1) = "/") Then
            pathOrExtension = Path.GetExtension(pathOrExtension)
        End If
        ' Starts at 1 because index 0 is unused. Matching is exact apart from case, so "png"
        ' without its dot does not match ".png".
        For i = 1 To Extensions.Length - 1
            If Extensions(i).ToLower = pathOrExtension.tolower Then
                Return True
            End If
        Next
        Return False
    End Function


    ''' <summary>
    ''' End stops the process at once, without closing the forms in order.
    ''' </summary>
    Public Sub ExitApplication()
        End
    End Sub
    ''' <summary>
    ''' After a Yes, makes the image shortcut and moves it into the Startup folder, then opens that
    ''' folder.
    ''' </summary>
    Private Sub RegisterStartup(ByVal sender As Object, ByVal e As System.EventArgs) Handles LaunchButton.Click

        Dim question As String = "この画像とオプションでスタートアップ登録しますか" & vbCrLf & vbCrLf & _
    "登録するとWindowsを起動してこのユーザーアカウント起動時に" & vbCrLf & _
    "自動でViewerが実行されて画像が表示されます" & vbCrLf & vbCrLf & _
    "起動時に画像を数秒間表示したり" & vbCrLf & _
    "時計として表示したり" & vbCrLf & _
    "透け紙として薄く透過表示させ続けたりできます"
        Dim answer = MsgBox(question, MsgBoxStyle.YesNo)
        If answer = MsgBoxResult.No Then Exit Sub

        ' File.Move below treats _currentText as the path of the shortcut made by
        ' OnCreateImageShortcutClick, so the text is set before the call and cleared after the
        ' move.
        _currentText = "あべし"
        OnCreateImageShortcutClick(sender, e)

        Dim startupLink = Environment.GetFolderPath(Environment.SpecialFolder.Startup) & "\半透明Viewerの短切.lnk"
        ' The old startup shortcut is deleted first because File.Move fails when the destination
        ' exists.
        If File.Exists(startupLink) Then File.Delete(startupLink)
        File.Move(_currentText, startupLink)  'ショートカットの移動
        _currentText = ""
        Dim startupFolder As String = Environment.GetFolderPath(Environment.SpecialFolder.Startup)
        Process.Start(startupFolder)
    End Sub

    ''' <summary>
    ''' The dependent controls follow the mask option. The scale bar and the opacity box also need
    ''' IsMaskMinOpacityOn, so the If below overrides the plain setting of TextOpacityBox.
    ''' </summary>
    Private Sub OnEnableChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TypeCheck.CheckedChanged
        ViewerOptions.IsMaskOn = TypeCheck.Checked
        OutlineCheck.Enabled = ViewerOptions.IsMaskOn
        TypeValueBox.Enabled = ViewerOptions.IsMaskOn
        ClockCheck.Enabled = ViewerOptions.IsMaskOn 'ボタンも
        TextOpacityBox.Enabled = ViewerOptions.IsMaskOn 'ボタンも
        FullScreenCheck.Enabled = ViewerOptions.IsMaskOn
        If ViewerOptions.IsMaskOn And ViewerOptions.IsMaskMinOpacityOn Then
            OpacityLabel.ForeColor = Color.Black
            ScaleScrollBar.Enabled = True
            TextOpacityBox.Enabled = True
        Else
            OpacityLabel.ForeColor = Windows.Forms.Control.DefaultBackColor
            ScaleScrollBar.Enabled = False
            TextOpacityBox.Enabled = False
        End If
        PreviewPicture.Refresh()

        Call BuildCommandOptions()
    End Sub
    Private Sub OnOptionToggled(ByVal sender As Object, ByVal e As System.EventArgs) Handles OutlineCheck.CheckedChanged
        ViewerOptions.IsMaskInverted = OutlineCheck.Checked 'on/off
        PreviewPicture.Refresh()
        Call BuildCommandOptions()
    End Sub
    Private Sub OnValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TypeValueBox.ValueChanged
        ' The box holds a Decimal, so it is converted for MaskNumber.
        ViewerOptions.MaskNumber = Convert.ToInt32(TypeValueBox.Value)
        PreviewPicture.Refresh()
        Call BuildCommandOptions()
    End Sub
    ''' <summary>
    ''' Builds a 320x256 sheet: masks cg000 to cg009 as 64-pixel tiles in two rows of five, with
    ''' inverted copies below. Example: mask 7 lands at column 2, row 1, which is pixel (128,64).
    ''' </summary>
    Private Sub BuildThumbnailSheet()
        Dim tileSize As Integer = 64 '64x64で5枚ずつ並べる
        _maskBitmap = New Bitmap(320, 256) 'アイコン画像を書き込むビットマップ
        Dim sheetGraphics As Graphics = Graphics.FromImage(_maskBitmap)
        Dim maskFolder As String = ViewerOptions.StoragePrefix
        For maskIndex = 0 To 9
            Dim maskFile As String = maskFolder + "\cg00" + maskIndex.ToString + ".png"
            Dim column As Integer = maskIndex Mod 5
            Dim row As Integer = Int(maskIndex / 5)
            ' A mask that fails to load leaves its tile blank.
            Try
                Dim mask As Bitmap = Bitmap.FromFile(IO.Path.GetFullPath(maskFile))
                Dim tileX = column * tileSize
                Dim tileY = row * tileSize
                sheetGraphics.DrawImage(mask, tileX, tileY, tileSize, tileSize)
                mask.Dispose()
            Catch ex As Exception
            End Try
        Next

        ' The lower 128 rows are grey copies of the upper half with the red channel inverted.
        ' Example: red 40 becomes grey 215.
        For x As Integer = 0 To 319
            For y As Integer = 0 To 127
                Dim pixel As Color = _maskBitmap.GetPixel(x, y)
                Dim hanten As Integer = 255 - pixel.R '白黒反転
                pixel = Color.FromArgb(255, hanten, hanten, hanten)
                _maskBitmap.SetPixel(x, y + 128, pixel)
            Next
        Next

        PreviewPicture.Image = _maskBitmap.Clone
    End Sub

    ''' <summary>
    ''' Maps a click to mask number z, and to inverted when the click is in the lower two rows.
    ''' Example: width 320 gives tiles of 64, and a click at (150,200) gives x 2, y 3, so z is 7
    ''' with inversion on.
    ''' </summary>
    Private Sub OnThumbnailClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PreviewPicture.MouseDown
        Dim tileSize As Integer = CInt(PreviewPicture.Width / 5)
        Dim x As Integer = e.X
        Dim y As Integer = e.Y
        x = Int(x / tileSize)  '0-4
        y = Int(y / tileSize)  '0-2
        Dim z As Integer
        If y >= 2 Then
            z = x + (y - 2) * 5
            OutlineCheck.Checked = True
        Else
            z = x + y * 5

            OutlineCheck.Checked = False

        End If
        ' z is clamped to 0 to 9, so a click past the grid still picks a valid mask.
        If z < 0 Then z = 0
        If z > 9 Then z = 9
        ' Changing this value or OutlineCheck can also raise their own handlers, which rerun
        ' BuildCommandOptions.
        TypeValueBox.Value = z
        PreviewPicture.Refresh()
        Call BuildCommandOptions()
    End Sub

End Class

' Handles the form's startup and shutdown, loading images by drop or from fixed sample paths, and
' launching an external viewer with an option string. On load the form finds a launcher executable
' (ending the program if none exists), loads settings, and checks the clipboard for a
' "WinComStart" token. It then applies default check states, which the saved settings overwrite. A
' dropped file or shortcut target becomes _imagePath. LaunchViewer runs the launcher with that
' path and _commandArguments, which BuildCommandOptions assembles from ViewerOptions.
' WriteCommandFile stores _commandArguments at launch and on close, and on close the clipboard may
' receive "WinComEnd" plus the arguments.
Imports System.IO
Imports System.Environment
Imports System.Threading

Partial Public Class MainForm
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' These controls are declared WithEvents so that Handles clauses can bind to their events, and
    ''' LoadSettingsToControls writes ViewerOptions values into several of them.
    ''' </summary>
    Friend WithEvents PaletteCheck As System.Windows.Forms.CheckBox
    Friend WithEvents ColorModeBox As System.Windows.Forms.ComboBox
    Friend WithEvents LaunchButton As System.Windows.Forms.Button
    Friend WithEvents TypeCheck As System.Windows.Forms.CheckBox
    Friend WithEvents TypeValueBox As System.Windows.Forms.NumericUpDown
    Friend WithEvents OutlineCheck As System.Windows.Forms.CheckBox
    Friend WithEvents PreviewPicture As System.Windows.Forms.PictureBox
    Friend WithEvents ClockCheck As System.Windows.Forms.CheckBox
    Friend WithEvents FullScreenCheck As System.Windows.Forms.CheckBox
    Friend WithEvents OpacityBox As System.Windows.Forms.NumericUpDown
    Friend WithEvents TextOpacityBox As System.Windows.Forms.NumericUpDown
    Friend WithEvents ScaleScrollBar As System.Windows.Forms.HScrollBar
    Friend WithEvents OpacityLabel As System.Windows.Forms.Label
    Friend WithEvents ValueLabel As System.Windows.Forms.Label
    Friend WithEvents TimerLabel As System.Windows.Forms.Label
    Friend WithEvents StatusLabel2 As System.Windows.Forms.Label


    ''' <summary>
    ''' Saves the layer settings and the command file first; the clipboard reply is only written
    ''' when the clipboard handshake at load set IsStarted.
    ''' </summary>
    Private Sub MainFormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Call _layerBuilder.SaveToFile()
        Call WriteCommandFile()
        ' IsStarted is set only in MainFormLoad, when the clipboard text equals "WinComStart"
        ' exactly.
        If IsStarted = True Then
            My.Computer.Clipboard.Clear()
            My.Computer.Clipboard.SetData(DataFormats.StringFormat, "WinComEnd" & _commandArguments)
        End If
    End Sub

    ''' <summary>
    ''' The order matters: CheckRequiredFiles must find the launcher before anything else runs, and
    ''' FlagCheckForm is shown modally before any images or settings are applied.
    ''' </summary>
    Private Sub MainFormLoad(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load 'Form1初期設定----------------
        ' If no launcher is found, this call shows a message and ends the process, so none of the
        ' following lines run.
        Call CheckRequiredFiles()
        LoadSettings()
        ViewerOptions.IsLaunchedFromViewerFolder = IsLaunchedFromValidFolder()
        Dim Built As New FlagCheckForm
        ' ShowDialog blocks here until FlagCheckForm is closed.
        Built.ShowDialog()
        SelectLargestImages()

        ' RunButton stays disabled until LoadInitialImage or HandleDroppedFile sets an image path.
        RunButton.Enabled = False
        ' The start token must match exactly. The clipboard is cleared afterwards either way, so
        ' the token is consumed and not read again.
        Dim S = My.Computer.Clipboard.GetText()
        If S = "WinComStart" Then
            IsStarted = True
            LoadInitialImage()
        End If
        My.Computer.Clipboard.Clear()
        ViewerOptions.DefaultFontName = DefaultFont.Name

        My.Computer.Clipboard.Clear()

        _layerBuilder.Initialize()

        OpenDialog.InitialDirectory = Environment.GetFolderPath(SpecialFolder.MyPictures)

        PreviewPictureBox.AllowDrop = True
        BuildThumbnailSheet()
        ' Defaults are applied first and LoadSettingsToControls then overwrites most of them with
        ' saved values, so only the boxes it leaves untouched keep these defaults.
        CheckAllDefaults()
        _layerBuilder.LoadSettings()
        LoadSettingsToControls()

        LoadCommandLineImage(sender, e)

        ' _isFirstRun is cleared only after every control has received its initial value.
        _isFirstRun = False

        Dim LoadPath As String = Application.StartupPath & "\Viewerメニュー.exe"

        If System.IO.File.Exists(LoadPath) Then

        End If
    End Sub
    ''' <summary>
    ''' The search order is "初期画像.png" in the startup folder, then "sample2.png" in the parent
    ''' folder, then "sample2.png" in the parent's "使用Files" folder. The first file that exists is
    ''' loaded. If none exists, the method returns and RunButton stays disabled.
    ''' </summary>
    Private Sub LoadInitialImage()
        Dim LoadPath As String = Application.StartupPath & "\初期画像.png"

        If System.IO.File.Exists(LoadPath) = True Then

        Else
            ' GetDirectoryName of the startup path yields its parent folder; for a startup folder
            ' "…\App\bin" this checks "…\App\sample2.png".
            LoadPath = System.IO.Path.GetDirectoryName(Application.StartupPath)
            LoadPath += "\sample2.png"
            If System.IO.File.Exists(LoadPath) Then

                GoTo AAAAA
            End If

            LoadPath = Application.StartupPath

            LoadPath = System.IO.Path.GetDirectoryName(LoadPath) + "\使用Files"

            LoadPath += "\sample2.png"
            If System.IO.File.Exists(LoadPath) Then

                GoTo AAAAA
            End If

            ' This is reached only when none of the three candidates exists, so _outputBitmap and
            ' _imagePath keep their previous values.
            Exit Sub
        End If

AAAAA:
        ' The image is drawn into a new bitmap and the source is disposed. This releases the file,
        ' which Bitmap.FromFile keeps open while the source bitmap lives.
        ' GetFullPath: GDI+ under Mono reads and writes no path written with "\" (MONO_IOMAP maps it here).
        Dim B As System.Drawing.Bitmap = System.Drawing.Bitmap.FromFile(IO.Path.GetFullPath(LoadPath))
        _outputBitmap = New System.Drawing.Bitmap(B.Width, B.Height)
        Dim G As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(_outputBitmap)
        G.DrawImage(B, 0, 0, B.Width, B.Height)
        B.Dispose()

        ' The picture box gets a clone, so it does not share the bitmap object held in
        ' _outputBitmap.
        PreviewPictureBox.Image = _outputBitmap.Clone

        RunButton.Enabled = True
        ' LaunchViewer later passes _imagePath to the launcher.
        _imagePath = LoadPath
    End Sub

    ''' <summary>
    ''' Finds the launcher executable and stores it in _launcherPath. For each suffix in m, in
    ''' order, it tries the startup folder's exe, then that folder's shortcut, then the parent
    ''' folder's exe and shortcut. The first candidate whose final target exists ends the search.
    ''' </summary>
    Private Sub CheckRequiredFiles()

        ' Each suffix is placed between "半透明Viewer" and ".exe". "" gives "半透明Viewer.exe" and "0_"
        ' gives "半透明Viewer0_.exe", so the order of this array sets the search priority.
        Dim m() As String = {"", "_", "0_", "0", "1", "1_", "2", "2_", "3", "3_", "4", "4_", "5", "5_", "6", "6_", "7", "7_", "8", "8_", "9", "9_"}

        For i As Integer = 0 To m.Length - 1

            Dim B = Application.StartupPath
            Dim CONF As String = Application.StartupPath & "\半透明Viewer" & m(i) & ".exe"
            Dim CONFLink As String = Application.StartupPath & "\半透明Viewer" & m(i) & ".exe" & " - ショートカット.lnk"

            If System.IO.File.Exists(CONF) = True Then

                _launcherPath = CONF
                If System.IO.File.Exists(_launcherPath) Then Exit Sub
            End If

            If System.IO.File.Exists(CONFLink) = True Then
                Dim StrFolder As String
                Dim Aa As Boolean
                _launcherPath = CONFLink
                ' ResolveShortcut overwrites CONF with the shortcut's target (and also sets
                ' Caption), so the following check tests the target, not the .lnk file.
                Call ResolveShortcut(CONFLink, CONF, StrFolder, Aa)
                _launcherPath = CONF


                If System.IO.File.Exists(_launcherPath) Then Exit Sub
            End If


            '----------------------------------------------------上のディレクトリ

            CONF = IO.Path.GetDirectoryName(Application.StartupPath) & "\半透明Viewer" & m(i) & ".exe"

            CONFLink = IO.Path.GetDirectoryName(Application.StartupPath) & "\半透明Viewer" & m(i) & ".exe" & " - ショートカット.lnk"

            If System.IO.File.Exists(CONF) = True Then

                _launcherPath = CONF
                If System.IO.File.Exists(_launcherPath) Then Exit Sub
            End If

            If System.IO.File.Exists(CONFLink) = True Then
                Dim a1 As String
                Dim Aa As Boolean
                _launcherPath = CONFLink
                Call ResolveShortcut(CONFLink, CONF, a1, Aa)
                _launcherPath = CONF
                If System.IO.File.Exists(_launcherPath) Then Exit Sub
            End If
        Next

        ' The message shows _launcherPath as last assigned, and End then terminates the whole
        ' application immediately.
        MsgBox(_launcherPath & vbCrLf & "実行に必要なファイルがありません")
        End
    End Sub

    ''' <summary>
    ''' Checks every listed box. ShowToolbarCheckBox is first set False and later True, so it ends
    ''' checked as well.
    ''' </summary>
    Private Sub CheckAllDefaults()

        RecursiveCheckBox.Checked = True
        TopMostCheckBox.Checked = True
        ShowBorderCheckBox.Checked = True
        EnableCacheCheckBox.Checked = True
        AutoSaveCheckBox.Checked = True
        ShowHiddenCheckBox.Checked = True
        ReadOnlyCheckBox.Checked = True
        CompressCheckBox.Checked = True
        LogCheckBox.Checked = True
        DebugCheckBox.Checked = True
        TrimCheckBox.Checked = True
        FlattenCheckBox.Checked = True
        ExpandCheckBox.Checked = True
        ConfirmCheckBox.Checked = True
        ShowGridCheckBox.Checked = True
        ItalicCheckBox.Checked = True
        BoldCheckBox.Checked = True
        UnderlineCheckBox.Checked = True
        ShowToolbarCheckBox.Checked = False
        ShowStatusCheckBox.Checked = True
        ShowRulerCheckBox.Checked = True

        WordWrapCheckBox.Checked = True
        ShowToolbarCheckBox.Checked = True
        WordWrapCheckBox.Checked = True
        ShowStatusCheckBox.Checked = True
        ShowRulerCheckBox.Checked = True

        PaletteCheck.Checked = True
        FullScreenCheck.Checked = True
        TypeCheck.Checked = True

    End Sub

    ''' <summary>
    ''' Copies ViewerOptions into the controls. The control names do not follow the option names
    ''' (for example WidthNumeric receives Zoom), so go by the assignments. Setting a
    ''' NumericUpDown.Value outside its Minimum and Maximum throws ArgumentOutOfRangeException.
    ''' </summary>
    Private Sub LoadSettingsToControls()
        RecursiveCheckBox.Checked = ViewerOptions.IsJapanese

        ' TopMostCheckBox is cleared here whatever the saved settings hold.
        TopMostCheckBox.Checked = False

        ' An empty EdgePosition is replaced by "なし" and written back into ViewerOptions, not only
        ' into the combo box.
        If ViewerOptions.EdgePosition = "" Then ViewerOptions.EdgePosition = "なし"
        ModeComboBox.Text = ViewerOptions.EdgePosition
        WidthNumeric.Value = ViewerOptions.Zoom
        HeightNumeric.Value = ViewerOptions.DisplaySeconds
        MarginNumeric.Value = ViewerOptions.Transparency
        FormatComboBox.Text = ViewerOptions.Shape
        QualityNumeric.Value = ViewerOptions.SizePercent
        TimeoutNumeric.Value = ViewerOptions.CenterX
        ThreadsNumeric.Value = ViewerOptions.CenterY
        OpacityBox.Value = ViewerOptions.TextTransparency
        SortComboBox.Text = ViewerOptions.TextColor


        ShowBorderCheckBox.Checked = ViewerOptions.IsSeeThrough
        EnableCacheCheckBox.Checked = ViewerOptions.IsFullScreen
        AutoSaveCheckBox.Checked = ViewerOptions.IsHourlyChime
        ShowHiddenCheckBox.Checked = ViewerOptions.IsFadeInOut
        ReadOnlyCheckBox.Checked = ViewerOptions.IsEdgePositionOn
        CompressCheckBox.Checked = ViewerOptions.IsZoomOn
        LogCheckBox.Checked = ViewerOptions.IsDisplayTimeOn
        DebugCheckBox.Checked = ViewerOptions.IsTransparencyOn
        TrimCheckBox.Checked = ViewerOptions.IsShapeOn
        FlattenCheckBox.Checked = ViewerOptions.IsSizeOn
        ExpandCheckBox.Checked = ViewerOptions.IsCenterPositionOn
        ConfirmCheckBox.Checked = ViewerOptions.IsTextOn
        ShowGridCheckBox.Checked = ViewerOptions.IsFontOn
        ItalicCheckBox.Checked = ViewerOptions.IsFontBold
        BoldCheckBox.Checked = ViewerOptions.IsFontItalic
        UnderlineCheckBox.Checked = ViewerOptions.IsFontUnderlined
        DetailLabel.Text = ViewerOptions.FontName
        ShowToolbarCheckBox.Checked = ViewerOptions.IsClockOn
        WordWrapCheckBox.Checked = ViewerOptions.IsClockSeconds
        ShowStatusCheckBox.Checked = ViewerOptions.IsClockTicks
        ShowRulerCheckBox.Checked = ViewerOptions.IsClockDigits
        ArchiveCheckBox.Checked = ViewerOptions.IsSaveAndExit
        PaletteCheck.Checked = ViewerOptions.IsTintOn

        ' SelectedIndex throws if TintMode is not a valid item index.
        ColorModeBox.SelectedIndex = ViewerOptions.TintMode

        ' Only TintMode 1 or 2 sets a check box. Other values leave both boxes unchanged.
        If ViewerOptions.TintMode = 2 Then
            EnabledCheckBox.Checked = True
        ElseIf ViewerOptions.TintMode = 1 Then
            PreviewCheckBox.Checked = True
        End If

        TypeCheck.Checked = ViewerOptions.IsMaskOn
        OutlineCheck.Checked = ViewerOptions.IsMaskInverted

        TypeValueBox.Value = ViewerOptions.MaskNumber

        FullScreenCheck.Checked = ViewerOptions.IsMaskMinOpacityOn

        TextOpacityBox.Value = ViewerOptions.MaskMinOpacity

        ' For a MaskMinOpacity of 30, the label reads "低透 30%".
        OpacityLabel.Text = "低透 " & CStr(ViewerOptions.MaskMinOpacity) & "%"

        DecodeText()

    End Sub

    ''' <summary>
    ''' A double-click on the preview launches only when an image has been loaded, which is what
    ''' enables RunButton.
    ''' </summary>
    Private Sub OnLaunchClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles PreviewPictureBox.DoubleClick
        If RunButton.Enabled = False Then Exit Sub
        LaunchViewer(sender, e)
    End Sub

    ''' <summary>
    ''' Only the first dropped item is used. Shortcuts are resolved to their targets, and then
    ''' folders, missing files and disallowed extensions are rejected with a message before any
    ''' state changes.
    ''' </summary>
    Private Sub HandleDroppedFile(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles PreviewPictureBox.DragDrop
        Dim files() As String

        files = e.Data.GetData(DataFormats.FileDrop)

        Dim Ss1 As String
        Ss1 = ""
        ' Appending vbCrLf and then cutting the last two characters gives back files(0) unchanged.
        Dim Rd1 As String = files(0) & vbCrLf

        Dim Rd As String = Mid(Rd1, 1, Len(Rd1) - 2)
        Dim Rd2 As String = Rd

        Dim B As String = System.IO.Path.GetExtension(Rd)

        If B.ToLower = ".lnk" Then
            Dim Ss As String
            Ss = ""
            Dim S2 As String
            S2 = ""
            Dim A As Boolean
            A = False
            ' ResolveShortcut puts the target into Ss and the shortcut's arguments into Caption.
            Call ResolveShortcut(Rd2, Ss, S2, A)
            B = System.IO.Path.GetExtension(Ss).ToLower

            If B = ".exe" Then
                If Caption <> "" Then
                    ' For a shortcut to an .exe with arguments, the file path quoted in those
                    ' arguments is used instead. With arguments "D:\pics\a.png" /x, Rd2 becomes
                    ' D:\pics\a.png. If none is found, it becomes "" and fails the existence check
                    ' below.
                    Ss = FindExePathInArguments()
                End If
            End If
            Rd2 = Ss
            B = System.IO.Path.GetExtension(Rd2)
        End If

        ' The checks run in this order: a folder is rejected before existence is tested, and the
        ' extension is tested last.
        If IO.Directory.Exists(Rd2) Then MsgBox("このプログラムにフォルダは指定できません") : Exit Sub

        If System.IO.File.Exists(Rd2) = False Then MsgBox("このファイルは読み込めません") : Exit Sub
        If IsExtensionAllowed(Rd2) = False Then MsgBox("このファイルの拡張子は読み込めません") : Exit Sub

        _imagePath = Rd2
        Status = Rd2
        ' _outputBitmap is replaced on each successful drop, and the picture box again gets a
        ' clone.
        _outputBitmap = LoadPreviewImage(_imagePath)
        PreviewPictureBox.Image = _outputBitmap.Clone

        HintLabel.Text = _imagePath
        RunButton.Enabled = True

        DeleteButton.Enabled = True
        UpdateCaptions()

    End Sub

    ''' <summary>
    ''' Any drag is accepted as a copy. Filtering happens only in HandleDroppedFile.
    ''' </summary>
    Private Sub AllowDragCopy(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles PreviewPictureBox.DragEnter
        e.Effect = DragDropEffects.Copy
    End Sub


    ''' <summary>
    ''' Uses _commandArguments as it stands; this method does not rebuild it, so it carries whatever
    ''' BuildCommandOptions last produced.
    ''' </summary>
    Private Sub LaunchViewer(ByVal sender As Object, ByVal e As System.EventArgs) Handles RunButton.Click
        IsRunning = True
        StartTime = Now

        Dim s1 As String = """"
        Dim D As String
        ' The image path and the arguments are wrapped in one pair of quotes. With launcher L,
        ' image "C:\p\a.png" and arguments " /透過", the command is L "C:\p\a.png /透過".
        D = _launcherPath & " " & s1 & _imagePath & _commandArguments & s1
        ' Shell starts the process and returns without waiting for it, so WriteCommandFile runs
        ' while the viewer starts.
        Shell(D)
        WriteCommandFile()
    End Sub

    ''' <summary>
    ''' Writes _commandArguments as a single line to "Viewerコマンド今のOption.dat" under StoragePrefix,
    ''' creating the folder first if needed. OpenMode.Output replaces any earlier content.
    ''' </summary>
    Private Sub WriteCommandFile()
        Dim OptionPath As String
        OptionPath = ViewerOptions.StoragePrefix & "\Viewerコマンド今のOption.dat"

        If System.IO.Directory.Exists(ViewerOptions.StoragePrefix) = False Then
            System.IO.Directory.CreateDirectory(ViewerOptions.StoragePrefix)
        End If

        ' Sleep blocks the calling thread (the UI thread here) for 500 ms on every launch and on
        ' close.
        Call Thread.Sleep(500)

        Dim filenum As Integer = FreeFile()
        FileOpen(filenum, OptionPath, OpenMode.Output)
        PrintLine(filenum, _commandArguments)
        FileClose(filenum)

    End Sub

    ''' <summary>
    ''' Reads an existing .lnk file through the late-bound WScript.Shell COM object. targetPath
    ''' receives the target, iconPath the icon file without its index, and exists tells whether the
    ''' target is a file or a folder. It also sets the form's Caption to the shortcut's arguments.
    ''' </summary>
    Public Sub ResolveShortcut(ByVal linkPath As String, ByRef targetPath As String, ByRef iconPath As String, ByRef exists As Boolean)
        Dim s, w
        s = CreateObject("WScript.Shell")

        w = s.createshortcut(linkPath)

        targetPath = w.targetpath

        ' HandleDroppedFile reads this Caption side effect through FindExePathInArguments.
        Caption = w.arguments
        exists = False
        If System.IO.File.Exists(targetPath) Then

            exists = True

        ElseIf System.IO.Directory.Exists(targetPath) Then

            exists = True

        End If

        iconPath = w.Iconlocation.ToString

        Dim g As String
        Dim i, j As Integer
        g = w.Iconlocation.ToString
        j = Len(g)

        ' Scans backwards and stops at the last comma. IconLocation "C:\x\app.exe,0" gives
        ' "C:\x\app.exe". With no comma, j stays Len(g) and the whole string is kept.
        For i = Len(g) To 1 Step -1
            If Mid(g, i, 1) = "," Then
                j = i - 1 : i = 1
            End If
        Next

        g = Mid(g, 1, j)

        iconPath = g

    End Sub
    ''' <summary>
    ''' Returns the first quoted absolute drive path in Caption, provided that file exists, and ""
    ''' otherwise.
    ''' </summary>
    Private Function FindExePathInArguments() As String
        Dim c As Boolean
        Dim Ss As String
        Ss = ""
        Dim c1 As Boolean
        Dim b, E As Integer
        b = -1 : E = -1
        For tt As Integer = 1 To Len(Caption)
            Dim B2 As String
            B2 = Mid(Caption, tt, 1)
            If B2 = """" Then
                If c1 = False Then
                    ' A quote opens a path only if at least three characters follow it and they
                    ' form a letter, ':' and '\'. Quotes before such a path are skipped.
                    If tt <= Len(Caption) - 3 Then

                        Dim a3 As String
                        Dim B3 As String

                        a3 = Mid(Caption, tt + 2, 2)
                        B3 = Mid(Caption, tt + 1, 1).ToUpper

                        ' For Caption "D:\a b\c.png" /x, the quote is at position 1 and the path
                        ' starts at position 2. The next quote, at 14, sets E to 13, so the result
                        ' is D:\a b\c.png.
                        If a3 = ":\" AndAlso "A" <= B3 And B3 <= "Z" Then
                            b = tt + 1 : c1 = True
                        End If

                    End If
                Else
                    ' Setting tt to the length ends the loop at the next step, so only the first
                    ' closing quote counts.
                    If c = False Then
                        E = tt - 1 : c = True : tt = Len(Caption)
                    End If
                End If

            End If

        Next

        ' With no closing quote, or no drive-letter path, the result is "".
        If c = False Then
            Return ""
        End If

        Dim D As String
        D = Mid(Caption, b, E - b + 1)

        If System.IO.File.Exists(D) = False Then
            Return ""
        End If

        Return D

    End Function

    Private Function EncodeSpaces(ByVal B As String) As String
        Dim R As String

        R = ""
        For i As Integer = 1 To Len(B)
            Dim CW As String
            CW = Mid(B, i, 1)
            If CW = " " Or CW = "　" Then
                CW = "@s"
            End If
            R = R & CW
        Next
        Return R
    End Function

    ''' <summary>
    ''' Builds _commandArguments from ViewerOptions as "/"-prefixed tokens in a fixed order, after
    ''' refreshing captions with UpdateCaptions. With only IsSeeThrough and IsFullScreen on, the
    ''' result is " /透過/画面全体".
    ''' </summary>
    Private Sub BuildCommandOptions()
        UpdateCaptions()
        ' When IsJapanese is False, BuildOptionString produces the arguments instead and the
        ' labels below are not updated here.
        If ViewerOptions.IsJapanese = False Then
            BuildOptionString()
            Exit Sub
        End If

        ' The leading space separates the options from the image path once LaunchViewer appends
        ' them.
        _commandArguments = " "

        If ViewerOptions.IsEdgePositionOn Then
            If ViewerOptions.EdgePosition <> "" Then
                _commandArguments = _commandArguments & "/" & ViewerOptions.EdgePosition
            End If
        End If
        If ViewerOptions.IsTimingOn Then
            _commandArguments = _commandArguments & "/時間計測"
        End If
        If ViewerOptions.IsZoomOn Then
            ' Zoom, display time, transparency and size are added only when greater than 0, so a
            ' value of 0 omits the option even with its flag on.
            If ViewerOptions.Zoom > 0 Then _commandArguments = _commandArguments & "/拡大率=" & ViewerOptions.Zoom

        End If
        If ViewerOptions.IsDisplayTimeOn Then
            If ViewerOptions.DisplaySeconds > 0 Then _commandArguments = _commandArguments & "/表示時間=" & ViewerOptions.DisplaySeconds
        End If
        If ViewerOptions.IsTransparencyOn Then
            If ViewerOptions.Transparency > 0 Then _commandArguments = _commandArguments & "/透明度=" & ViewerOptions.Transparency
        End If
        If ViewerOptions.IsSeeThrough Then
            _commandArguments = _commandArguments & "/透過"
        End If

        If ViewerOptions.IsShapeOn Then
            ' "楕円" maps to "/円切抜". Any Shape other than the three listed adds nothing.
            If ViewerOptions.Shape <> "なし" Then
                Select Case ViewerOptions.Shape
                    Case "楕円"
                        _commandArguments = _commandArguments & "/円切抜"
                    Case "フチぼかし"
                        _commandArguments = _commandArguments & "/フチぼかし"
                    Case "円ぼかし"
                        _commandArguments = _commandArguments & "/円ぼかし"
                End Select
            End If
        End If

        If ViewerOptions.IsFullScreen Then
            _commandArguments = _commandArguments & "/画面全体"
        End If

        If ViewerOptions.IsSizeOn Then
            If ViewerOptions.SizePercent > 0 Then
                _commandArguments = _commandArguments & "/大きさ=" & ViewerOptions.SizePercent
            End If
        End If

        If ViewerOptions.IsHourlyChime Then
            _commandArguments = _commandArguments & "/時報"
        End If
        If ViewerOptions.IsFadeInOut Then
            _commandArguments = _commandArguments & "/フェードインアウト"
        End If


        If ViewerOptions.IsCenterPositionOn Then
            ' Both coordinates are added with no range check; X 100 and Y 50 give "/X=100/Y=50".
            _commandArguments = _commandArguments & "/X=" & CStr(ViewerOptions.CenterX) & "/Y=" & CStr(ViewerOptions.CenterY)
        End If

        If ViewerOptions.IsTintOn Then
            Select Case ViewerOptions.TintMode
                Case 0

                Case 1
                    _commandArguments = _commandArguments & "/白黒"

                Case 2
                    _commandArguments = _commandArguments & "/セピア"
                Case Else
                    Dim B5 As Integer
                    ' TintMode 0 adds nothing, 1 is mono, 2 is sepia, and 3 to 7 map to palettes 1
                    ' to 5. For example, 4 gives "/パレット2". Values above 7 add nothing.
                    B5 = ViewerOptions.TintMode - 2
                    If B5 >= 1 And B5 <= 5 Then
                        _commandArguments = _commandArguments & "/パレット" & B5
                    End If
            End Select
        End If


        If ViewerOptions.IsTextOn Then
            If ViewerOptions.IsFontOn = True Then

                If ViewerOptions.IsFontBold Then _commandArguments = _commandArguments & "/太字"
                If ViewerOptions.IsFontItalic Then _commandArguments = _commandArguments & "/斜体"
                If ViewerOptions.IsFontUnderlined Then _commandArguments = _commandArguments & "/下線"

                ' The font name is quoted after its spaces are encoded, for example
                ' /MF"MS@sGothic".
                _commandArguments = _commandArguments & "/MF" & """" & EncodeSpaces(ViewerOptions.FontName) & """"
            End If

            ' A text transparency of 100 is left out of the command.
            If ViewerOptions.TextTransparency <> 100 Then
                _commandArguments = _commandArguments & "/文字透明度=" & ViewerOptions.TextTransparency
            End If

            ' An empty color or "黒" gives plain text. Any other color prefixes "@" and the color
            ' name. If Title or FileName is set, the token is rebuilt from SUm using F3 instead.
            ' With color "赤", Title "T", no FileName and text "abc", it reads /文字="@P赤Tabc".
            If ViewerOptions.TextColor = "" Or ViewerOptions.TextColor = "黒" Then
                _commandArguments = _commandArguments & "/文字=" & """" & ViewerOptions.WatermarkText & """"
            Else
                Dim SUm As String
                SUm = _commandArguments
                _commandArguments = _commandArguments & "/文字=" & """" & "@" & ViewerOptions.TextColor & ViewerOptions.WatermarkText & """"

                Dim F3 As String
                F3 = ""

                If Title <> "" Then
                    F3 = "@P" & ViewerOptions.TextColor & Title
                End If

                If FileName <> "" Then
                    F3 = F3 & FileName
                End If

                ' SUm holds the arguments from before this text token, so the "@"+color token is
                ' replaced, not doubled.
                If F3 <> "" Then
                    _commandArguments = SUm
                    _commandArguments = _commandArguments & "/文字=" & """" & F3 & ViewerOptions.WatermarkText & """"
                End If
            End If


        End If

        If ViewerOptions.IsMaskOn Then
            ' The minimum-opacity token, when present, comes before the mask number token.
            If ViewerOptions.IsMaskMinOpacityOn Then _commandArguments = _commandArguments & "/型低=" & ViewerOptions.MaskMinOpacity
            Dim C As Integer
            C = ViewerOptions.MaskNumber
            ' The inverted flag adds 10 to the mask number. MaskNumber 3 with IsMaskInverted gives "/型=13".
            If ViewerOptions.IsMaskInverted Then C = C + 10
            _commandArguments = _commandArguments & "/型=" & C
        End If


        If ViewerOptions.IsClockOn Then
            Dim B As String
            B = ""
            ' No clock parts give "/時計" and all three give "/時計標準". Otherwise each selected part
            ' is added in the order ticks, digits, seconds; for example, ticks and seconds give
            ' "/時計目盛り/時計秒針".
            If (ViewerOptions.IsClockTicks = False) And (ViewerOptions.IsClockDigits = False) And (ViewerOptions.IsClockSeconds = False) Then
                B = "/時計"
            ElseIf (ViewerOptions.IsClockTicks = True) And (ViewerOptions.IsClockDigits = True) And (ViewerOptions.IsClockSeconds = True) Then
                B = "/時計標準"
            Else
                If ViewerOptions.IsClockTicks Then B = B & "/時計目盛り"
                If ViewerOptions.IsClockDigits Then B = B & "/時計デジタル"
                If ViewerOptions.IsClockSeconds Then B = B & "/時計秒針"
            End If
            _commandArguments = _commandArguments & B

        End If
        If ViewerOptions.IsSaveAndExit Then
            _commandArguments = _commandArguments & "/保存"
        End If

        ' If no token was added, the single space is dropped, so LaunchViewer appends nothing
        ' after the image path.
        If _commandArguments = " " Then
            _commandArguments = ""
        End If
        NoteLabel.Text = _commandArguments
        PathTextBox.Text = _commandArguments
        ' The count includes the leading space, so " /透過" shows "4文字".
        StatusLabel2.Text = CStr(Len(_commandArguments)) & "文字"

    End Sub

End Class

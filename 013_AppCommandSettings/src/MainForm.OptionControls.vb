' Builds a switch string for an external viewer program from the settings in ViewerOptions, keeps
' the option controls and captions in step with those settings, and launches that program with an
' image. The checkbox handlers store a flag in ViewerOptions, uncheck the options that conflict
' with it, enable or disable the related value controls, and then call BuildCommandOptions. Scroll
' bars only write into their NumericUpDown, whose ValueChanged handler updates ViewerOptions, the
' label and the scroll bar. EncodeText escapes the watermark text into an @-form and DecodeText
' reverses it. LoadCommandLineImage takes a file from the command line, checks it, starts
' _launcherPath with the file and _commandArguments, and ends the process.
Imports System.IO

Partial Public Class MainForm
    Inherits Form

    ''' <summary>
    ''' Builds _commandArguments in a fixed order: edge, timing, zoom, display time, transparency,
    ''' see-through, shape, full screen, size, chime, fade, centre, tint, text, mask, clock, save. A
    ''' switch that takes a number is added only when its flag is on and, in most cases, when the
    ''' value is positive. The result goes to NoteLabel and PathTextBox, and its length goes to
    ''' StatusLabel2.
    ''' </summary>
    Private Sub BuildOptionString()

        ' The string is cleared first so that repeated calls rebuild it and do not add to an old
        ' result.
        _commandArguments = ""
        ' OnDirectionChanged stores "" for the "なし" item, so that choice adds no edge switch even
        ' when the edge checkbox is on.
        If ViewerOptions.IsEdgePositionOn AndAlso ViewerOptions.EdgePosition <> "" Then
            Dim s As String = ""
            ' sw and so are parallel: the label at sw(I) maps to the code at so(I), so both must
            ' keep the same order and length. With EdgePosition "右下" (index 1) the switch is "/DR".
            Dim sw(7) As String
            sw(0) = "右上"
            sw(1) = "右下"
            sw(2) = "左上"
            sw(3) = "左下"
            sw(4) = "上"
            sw(5) = "下"
            sw(6) = "左"
            sw(7) = "右"
            Dim so(7) As String
            so(0) = "UR"
            so(1) = "DR"
            so(2) = "UL"
            so(3) = "DL"
            so(4) = "UU"
            so(5) = "DD"
            so(6) = "LL"
            so(7) = "RR"
            Dim I As Integer
            ' The labels are all different, so at most one matches. If EdgePosition is not one of
            ' the eight labels, s stays "" and a bare "/" is appended.
            For I = 0 To so.Length - 1
                If ViewerOptions.EdgePosition = sw(I) Then
                    s = so(I)
                End If
            Next
            _commandArguments &= "/" & s
        End If

        If ViewerOptions.IsTimingOn Then _commandArguments &= "/MJ"
        If ViewerOptions.IsZoomOn Then
            ' A Zoom of 150 gives "/K150". A zero or negative Zoom adds nothing, even when
            ' IsZoomOn is set.
            If ViewerOptions.Zoom > 0 Then _commandArguments &= "/K" & CType(ViewerOptions.Zoom, String)
        End If
        If ViewerOptions.IsDisplayTimeOn Then
            If ViewerOptions.DisplaySeconds > 0 Then _commandArguments &= "/J" & CType(ViewerOptions.DisplaySeconds, String)
        End If
        If ViewerOptions.IsTransparencyOn Then
            If ViewerOptions.Transparency > 0 Then _commandArguments &= "/H" & CType(ViewerOptions.Transparency, String)
        End If
        If ViewerOptions.IsSeeThrough Then
            _commandArguments &= "/T"
        End If
        If ViewerOptions.IsShapeOn Then
            ' Any Shape other than the three listed cases adds nothing, the same as "なし".
            If ViewerOptions.Shape <> "なし" Then
                Select Case ViewerOptions.Shape
                    Case "楕円" : _commandArguments &= "/E"
                    Case "フチぼかし" : _commandArguments &= "/HUTI"
                    Case "円ぼかし" : _commandArguments &= "/B"
                End Select
            End If
        End If

        If ViewerOptions.IsFullScreen Then _commandArguments &= "/Z"

        If ViewerOptions.IsSizeOn Then
            ' This is the only numeric switch that uses "=". A SizePercent of 80 gives "/S=80".
            If ViewerOptions.SizePercent > 0 Then _commandArguments &= "/S=" & CType(ViewerOptions.SizePercent, String)
        End If

        If ViewerOptions.IsHourlyChime Then _commandArguments &= "/A"
        If ViewerOptions.IsFadeInOut Then _commandArguments &= "/F"
        If ViewerOptions.IsCenterPositionOn Then
            ' X and Y are always written as a pair, including zero values. CenterX 25 and CenterY
            ' 50 give "/X25/Y50".
            _commandArguments &= "/X" & CType(ViewerOptions.CenterX, String) & "/Y" & CType(ViewerOptions.CenterY, String)
        End If

        If ViewerOptions.IsTintOn Then
            ' TintMode 0 adds nothing, 1 adds /GR, 2 adds /SEP, 3 to 7 add /PAL1 to /PAL5, and
            ' higher values add nothing. Example: TintMode 4 gives J = 2 and "/PAL2".
            Select Case ViewerOptions.TintMode
                Case 0 'なし
                Case 2 : _commandArguments &= "/SEP" '２値化
                Case 1 : _commandArguments &= "/GR" '白黒
                Case Else
                    Dim J As Integer = ViewerOptions.TintMode - 2
                    If J >= 1 And J <= 5 Then
                        _commandArguments &= "/PAL" & CType(J, String)
                    End If
            End Select
        End If

        '文字合成部分
        If ViewerOptions.IsTextOn Then
            ' The style switches and the font name are added only when IsFontOn is set. The name
            ' is wrapped in double quotes, built with Chr(34), after EncodeSpaces processes it.
            If ViewerOptions.IsFontOn Then
                If ViewerOptions.IsFontBold Then _commandArguments &= "/MB"
                If ViewerOptions.IsFontItalic Then _commandArguments &= "/MI"
                If ViewerOptions.IsFontUnderlined Then _commandArguments &= "/MU"
                _commandArguments &= "/MF" & Chr(34) & EncodeSpaces(ViewerOptions.FontName) & Chr(34)
            End If
            ' A value of 100 counts as the default and is left out. A TextTransparency of 60 gives
            ' "/MH60".
            If ViewerOptions.TextTransparency <> 100 Then _commandArguments &= "/MH" & CType(ViewerOptions.TextTransparency, String)
            ' When EncodeText set WatermarkText, any slashes and spaces in it are already written
            ' as "@b" and "@s". This means the quoted text adds no raw "/" to the switch string.
            If ViewerOptions.TextColor = "" Or ViewerOptions.TextColor = "黒" Then
                _commandArguments &= "/MSG" & Chr(34) & ViewerOptions.WatermarkText & Chr(34)
            Else
                ' TextColorIndex holds the colour combo's SelectedIndex, written in hex after "@". Index 11
                ' gives "@B" before the text. Black or no selection adds no prefix.
                _commandArguments &= "/MSG" & Chr(34) & "@" & Hex(ViewerOptions.TextColorIndex) & ViewerOptions.WatermarkText & Chr(34)
            End If
        End If
        '最小化インターバル
        If ViewerOptions.IsMaskOn Then
            ' "/FMIN" comes before "/FORM". "/FORM" is written every time the mask is on, so
            ' MaskNumber 0 gives "/FORM0".
            If ViewerOptions.IsMaskMinOpacityOn Then _commandArguments &= "/FMIN" & CType(ViewerOptions.MaskMinOpacity, String)
            Dim fo As Integer = ViewerOptions.MaskNumber
            ' One number carries both settings, with the inverted flag adding 10. MaskNumber 3 with
            ' IsMaskInverted gives "/FORM13".
            If ViewerOptions.IsMaskInverted Then fo += 10
            _commandArguments &= "/FORM" & CType(fo, String)
        End If
        'クロック表示
        If ViewerOptions.IsClockOn Then
            Dim s As String = ""
            ' With no clock part chosen, the switch is "/C". With all three parts chosen, it is
            ' "/CLOCK". Any other mix joins the part switches in order, so ticks plus seconds give
            ' "/CM/CB".
            If Not ViewerOptions.IsClockTicks And Not ViewerOptions.IsClockDigits And Not ViewerOptions.IsClockSeconds Then
                s = "/C"
            ElseIf ViewerOptions.IsClockTicks And ViewerOptions.IsClockDigits And ViewerOptions.IsClockSeconds Then
                s = "/CLOCK"
            Else
                If ViewerOptions.IsClockTicks Then s &= "/CM"
                If ViewerOptions.IsClockDigits Then s &= "/CD"
                If ViewerOptions.IsClockSeconds Then s &= "/CB"
            End If
            _commandArguments &= s
        End If
        If ViewerOptions.IsSaveAndExit Then _commandArguments &= "/SV"

        If _commandArguments = " " Then _commandArguments = ""

        ' The same string goes to two controls. Double-clicking PathTextBox offers to copy it to
        ' the clipboard.
        NoteLabel.Text = _commandArguments
        PathTextBox.Text = _commandArguments
        ' Len counts characters, so "/MJ/Z" shows "5文字".
        StatusLabel2.Text = Len(_commandArguments) & "文字" 'メッセージに文字数を表示するためです
    End Sub
    ''' <summary>
    ''' Clears every value caption, then fills only the captions whose option is on. It then decides
    ''' whether LaunchButton is enabled.
    ''' </summary>
    Private Sub UpdateCaptions()

        WidthLabel.Text = "" : MarginLabel.Text = ""
        StatusLabel.Text = "" : QualityLabel.Text = ""
        TimeoutLabel.Text = "" : ThreadsLabel.Text = ""
        FilterLabel.Text = ""
        ' The working area is used only for the pixel figures in the centre-position captions.
        Dim r As Rectangle = My.Computer.Screen.WorkingArea '作業領域（タスクバーを除いた領域）を取得する
        If ViewerOptions.IsDisplayTimeOn Then
            WidthLabel.Text = "表示時間" & CType(ViewerOptions.DisplaySeconds, String) & "秒"
        End If
        If ViewerOptions.IsTransparencyOn Then
            MarginLabel.Text = "透明度" & CType(ViewerOptions.Transparency, String) & "%"
        End If
        If ViewerOptions.IsZoomOn Then
            StatusLabel.Text = "拡大率" & "　" & CType(ViewerOptions.Zoom, String) & "%"
        End If
        If ViewerOptions.IsSizeOn Then
            QualityLabel.Text = "大きさ " & CType(ViewerOptions.SizePercent, String) & "%"
        End If
        If ViewerOptions.IsCenterPositionOn Then
            TimeoutLabel.Text = "X " & CType(ViewerOptions.CenterX, String) & "%"
            ThreadsLabel.Text = "Y " & CType(ViewerOptions.CenterY, String) & "%"
            ' This is a percentage of the working area in pixels. "/" gives a Double and CType
            ' rounds to the nearest integer, halves to even. With a width of 1920 and CenterX 25
            ' this is 480.
            Dim w As Integer = CType(r.Width * ViewerOptions.CenterX / 100, Integer)
            Dim h As Integer = CType(r.Height * ViewerOptions.CenterY / 100, Integer)
            TimeoutLabel.Text &= " (" & CType(w, String) & "/" & CType(r.Width, String) & ")"
            ThreadsLabel.Text &= " (" & CType(h, String) & "/" & CType(r.Height, String) & ")"
        End If
        If ViewerOptions.IsTextOn Then
            FilterLabel.Text = "透明度" & CType(ViewerOptions.TextTransparency, String) & "%"
        End If

        ' Launch is allowed when the display time is on at 20 seconds or less. It is also allowed
        ' when transparency is on at 75 or less together with see-through. For example, a
        ' DisplaySeconds of 30, Transparency 70 and see-through on gives True. An empty Status,
        ' which BrowseImage sets to the chosen file, always disables the button.
        Dim b As Boolean = False
        If ViewerOptions.IsDisplayTimeOn = True And ViewerOptions.DisplaySeconds <= 20 Then
            b = True
        End If
        If ViewerOptions.IsTransparencyOn = True And ViewerOptions.Transparency <= 75 And ViewerOptions.IsSeeThrough = True Then
            b = True
        End If
        If Status = "" Then b = False
        LaunchButton.Enabled = b
    End Sub

    ''' <summary>
    ''' Stores the chosen edge label. The "なし" item becomes "" so that BuildOptionString skips the
    ''' edge switch.
    ''' </summary>
    Private Sub OnDirectionChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ModeComboBox.SelectedIndexChanged
        ViewerOptions.EdgePosition = ModeComboBox.SelectedItem
        If ViewerOptions.EdgePosition = "なし" Then
            ViewerOptions.EdgePosition = ""
        End If
        BuildCommandOptions()
    End Sub

    ''' <summary>
    ''' Edge position, centre position and full screen exclude each other. Clearing ExpandCheckBox
    ''' or EnableCacheCheckBox raises their own CheckedChanged handlers when the value actually
    ''' changes, and each of those handlers rebuilds the options again.
    ''' </summary>
    Private Sub OnDirectionCheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ReadOnlyCheckBox.CheckedChanged
        ViewerOptions.IsEdgePositionOn = ReadOnlyCheckBox.Checked
        If ViewerOptions.IsEdgePositionOn Then
            ModeComboBox.Enabled = True
            ExpandCheckBox.Checked = False
            EnableCacheCheckBox.Checked = False
        Else
            ModeComboBox.Enabled = False
        End If
        BuildCommandOptions()
    End Sub

    ''' <summary>
    ''' The NumericUpDown is the source of the value and the scroll bar only mirrors it. Setting
    ''' ScrollBar.Value outside its Minimum to Maximum range throws, so the ranges of both controls
    ''' must match.
    ''' </summary>
    Private Sub OnZoomValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles WidthNumeric.ValueChanged
        ViewerOptions.Zoom = Convert.ToInt32(WidthNumeric.Value)
        StatusLabel.Text = "拡大率" & "　" & CType(ViewerOptions.Zoom, String) & "%"
        ZoomScrollBar.Value = ViewerOptions.Zoom
        BuildCommandOptions()
    End Sub

    ''' <summary>
    ''' Zoom excludes size and full screen. OnSizeCheckedChanged unchecks CompressCheckBox in
    ''' return, so the two checkboxes are never both on through these handlers.
    ''' </summary>
    Private Sub OnZoomCheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CompressCheckBox.CheckedChanged
        ViewerOptions.IsZoomOn = CompressCheckBox.Checked
        If ViewerOptions.IsZoomOn Then
            WidthNumeric.Enabled = True
            ZoomScrollBar.Enabled = True
            FlattenCheckBox.Checked = False
            EnableCacheCheckBox.Checked = False
        Else
            WidthNumeric.Enabled = False
            ZoomScrollBar.Enabled = False
        End If
        BuildCommandOptions()
    End Sub

    ''' <summary>
    ''' Mirrors the display seconds into the caption and SaturationScrollBar. Through
    ''' UpdateCaptions, the value also decides whether launching is allowed.
    ''' </summary>
    Private Sub OnDisplaySecondsChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HeightNumeric.ValueChanged
        ViewerOptions.DisplaySeconds = Convert.ToInt32(HeightNumeric.Value)
        WidthLabel.Text = "表示時間" & CType(ViewerOptions.DisplaySeconds, String) & "秒"
        SaturationScrollBar.Value = ViewerOptions.DisplaySeconds
        BuildCommandOptions()
    End Sub

    ''' <summary>
    ''' Display time and the hourly chime exclude each other. OnOptionXCheckedChanged clears
    ''' LogCheckBox when the chime is turned on.
    ''' </summary>
    Private Sub OnDisplayTimeCheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LogCheckBox.CheckedChanged
        ViewerOptions.IsDisplayTimeOn = LogCheckBox.Checked
        If ViewerOptions.IsDisplayTimeOn Then
            HeightNumeric.Enabled = True
            SaturationScrollBar.Enabled = True
            AutoSaveCheckBox.Checked = False
        Else
            HeightNumeric.Enabled = False
            SaturationScrollBar.Enabled = False
        End If
        BuildCommandOptions()
    End Sub

    Private Sub OnTransparencyValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MarginNumeric.ValueChanged
        ViewerOptions.Transparency = Convert.ToInt32(MarginNumeric.Value)
        MarginLabel.Text = "透明度" & CType(ViewerOptions.Transparency, String) & "%"
        HueScrollBar.Value = ViewerOptions.Transparency
        BuildCommandOptions()
    End Sub

    ''' <summary>
    ''' Transparency also excludes the hourly chime. Turning it off disables the numeric and scroll
    ''' bar but keeps the stored value.
    ''' </summary>
    Private Sub OnTransparencyCheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DebugCheckBox.CheckedChanged
        ViewerOptions.IsTransparencyOn = DebugCheckBox.Checked
        If ViewerOptions.IsTransparencyOn Then
            MarginNumeric.Enabled = True
            HueScrollBar.Enabled = True
            AutoSaveCheckBox.Checked = False
        Else
            MarginNumeric.Enabled = False
            HueScrollBar.Enabled = False
        End If
        BuildCommandOptions()
    End Sub

    ''' <summary>
    ''' See-through caps transparency at 65 and forces it on. Setting MarginNumeric.Value raises
    ''' OnTransparencyValueChanged, which stores 65 again and syncs HueScrollBar, so a Transparency
    ''' of 80 becomes 65. Checking DebugCheckBox then runs OnTransparencyCheckedChanged, which
    ''' enables those controls.
    ''' </summary>
    Private Sub OnFadeCheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShowBorderCheckBox.CheckedChanged
        ViewerOptions.IsSeeThrough = ShowBorderCheckBox.Checked
        If ViewerOptions.IsSeeThrough Then
            AutoSaveCheckBox.Checked = False
            If ViewerOptions.Transparency > 65 Then
                ViewerOptions.Transparency = 65
                MarginNumeric.Value = ViewerOptions.Transparency
            End If
            DebugCheckBox.Checked = True
        End If
        BuildCommandOptions()
    End Sub

    ''' <summary>
    ''' Stores the chosen shape label. BuildOptionString matches the label text against its three
    ''' cases.
    ''' </summary>
    Private Sub OnShapeChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FormatComboBox.SelectedIndexChanged
        ViewerOptions.Shape = FormatComboBox.SelectedItem
        BuildCommandOptions()
    End Sub

    Private Sub OnShapeCheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TrimCheckBox.CheckedChanged
        ViewerOptions.IsShapeOn = TrimCheckBox.Checked
        If ViewerOptions.IsShapeOn Then
            FormatComboBox.Enabled = True
        Else
            FormatComboBox.Enabled = False
        End If
        BuildCommandOptions()
    End Sub

    ''' <summary>
    ''' Full screen clears edge position, zoom, size and centre position. Each of those handlers
    ''' clears EnableCacheCheckBox when it is turned on, so the exclusion holds both ways.
    ''' </summary>
    Private Sub OnOptionZCheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EnableCacheCheckBox.CheckedChanged
        ViewerOptions.IsFullScreen = EnableCacheCheckBox.Checked
        If ViewerOptions.IsFullScreen Then
            ReadOnlyCheckBox.Checked = False
            CompressCheckBox.Checked = False
            FlattenCheckBox.Checked = False
            ExpandCheckBox.Checked = False
        End If
        BuildCommandOptions()
    End Sub

    ''' <summary>
    ''' Mirrors the size into its caption and PanScrollBar, then rebuilds the "/S=" switch.
    ''' </summary>
    Private Sub OnSizeValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles QualityNumeric.ValueChanged
        ViewerOptions.SizePercent = Convert.ToInt32(QualityNumeric.Value)
        QualityLabel.Text = "大きさ " & CType(ViewerOptions.SizePercent, String) & "%"
        PanScrollBar.Value = ViewerOptions.SizePercent
        BuildCommandOptions()
    End Sub

    Private Sub OnSizeCheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FlattenCheckBox.CheckedChanged
        ViewerOptions.IsSizeOn = FlattenCheckBox.Checked
        If ViewerOptions.IsSizeOn Then
            QualityNumeric.Enabled = True
            PanScrollBar.Enabled = True
            CompressCheckBox.Checked = False
            EnableCacheCheckBox.Checked = False
        Else
            QualityNumeric.Enabled = False
            PanScrollBar.Enabled = False
        End If
        BuildCommandOptions()
    End Sub

    ''' <summary>
    ''' The hourly chime clears display time, transparency, see-through, fade and text. Each of
    ''' those handlers clears AutoSaveCheckBox when it is turned on.
    ''' </summary>
    Private Sub OnOptionXCheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AutoSaveCheckBox.CheckedChanged
        ViewerOptions.IsHourlyChime = AutoSaveCheckBox.Checked
        If ViewerOptions.IsHourlyChime Then
            LogCheckBox.Checked = False
            DebugCheckBox.Checked = False
            ShowBorderCheckBox.Checked = False
            ShowHiddenCheckBox.Checked = False
            ConfirmCheckBox.Checked = False
        End If
        BuildCommandOptions()
    End Sub
    ''' <summary>
    ''' Fade also excludes the hourly chime, in the same two-way pattern as the other options.
    ''' </summary>
    Private Sub OnOptionFCheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShowHiddenCheckBox.CheckedChanged
        ViewerOptions.IsFadeInOut = ShowHiddenCheckBox.Checked
        If ViewerOptions.IsFadeInOut Then
            AutoSaveCheckBox.Checked = False
        End If
        BuildCommandOptions()
    End Sub

    ''' <summary>
    ''' The caption here shows only the percent. The "X " prefix and the pixel figures that
    ''' UpdateCaptions writes appear again on its next call.
    ''' </summary>
    Private Sub OnOffsetXValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimeoutNumeric.ValueChanged
        ViewerOptions.CenterX = Convert.ToInt32(TimeoutNumeric.Value)
        TimeoutLabel.Text = CType(ViewerOptions.CenterX, String) & "%"
        OpacityScrollBar.Value = ViewerOptions.CenterX
        BuildCommandOptions()
    End Sub

    ''' <summary>
    ''' Same pattern for Y: the numeric value is stored, then mirrored to ThreadsLabel and
    ''' BrightnessScrollBar.
    ''' </summary>
    Private Sub OnOffsetYValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ThreadsNumeric.ValueChanged
        ViewerOptions.CenterY = Convert.ToInt32(ThreadsNumeric.Value)
        ThreadsLabel.Text = CType(ViewerOptions.CenterY, String) & "%"
        BrightnessScrollBar.Value = ViewerOptions.CenterY
        BuildCommandOptions()
    End Sub

    ''' <summary>
    ''' Turning on centre position enables both axes and their scroll bars. It also clears edge
    ''' position and full screen, which conflict with it.
    ''' </summary>
    Private Sub OnOffsetCheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExpandCheckBox.CheckedChanged
        ViewerOptions.IsCenterPositionOn = ExpandCheckBox.Checked
        If ViewerOptions.IsCenterPositionOn Then
            TimeoutNumeric.Enabled = True
            ThreadsNumeric.Enabled = True
            OpacityScrollBar.Enabled = True
            BrightnessScrollBar.Enabled = True
            ReadOnlyCheckBox.Checked = False
            EnableCacheCheckBox.Checked = False
        Else
            TimeoutNumeric.Enabled = False
            ThreadsNumeric.Enabled = False
            OpacityScrollBar.Enabled = False
            BrightnessScrollBar.Enabled = False
        End If
        BuildCommandOptions()
    End Sub

    Private Sub OnStyleCheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RecursiveCheckBox.CheckedChanged
        ViewerOptions.IsJapanese = RecursiveCheckBox.Checked
        BuildCommandOptions()
        If ViewerOptions.IsJapanese Then
            ItalicCheckBox.Text = "太"
            BoldCheckBox.Text = "斜"
            UnderlineCheckBox.Text = "線"
        Else
            ItalicCheckBox.Text = "B"
            BoldCheckBox.Text = "I"
            UnderlineCheckBox.Text = "U"
        End If
    End Sub

    ''' <summary>
    ''' Text overlay enables the text box, its transparency, the colour combo and ContentPanel
    ''' together. It also clears the hourly chime.
    ''' </summary>
    Private Sub OnBorderCheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ConfirmCheckBox.CheckedChanged
        ViewerOptions.IsTextOn = ConfirmCheckBox.Checked
        If ViewerOptions.IsTextOn Then
            AutoSaveCheckBox.Checked = False
            FilterTextBox.Enabled = True
            OpacityBox.Enabled = True
            ContrastScrollBar.Enabled = True
            SortComboBox.Enabled = True
            ContentPanel.Enabled = True
        Else
            FilterTextBox.Enabled = False
            OpacityBox.Enabled = False
            ContrastScrollBar.Enabled = False
            SortComboBox.Enabled = False
            ContentPanel.Enabled = False
        End If
        BuildCommandOptions()
    End Sub

    Private Sub EncodeText(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FilterTextBox.TextChanged
        Dim ss As String = FilterTextBox.Text
        Dim gg As String = ""
        For I As Integer = 1 To Len(ss)
            ' The text is padded with two spaces so that Mid still returns two characters at the
            ' last position. The pair is compared with vbCrLf to find line breaks.
            Dim s As String = Mid(ss & "  ", I, 2)
            Dim ts As String = Mid(ss, I, 1)
            If s = vbCrLf Then
                ' Adding 1 here, plus the loop step, skips the LF of the pair. GoTo con1 jumps
                ' straight to Next.
                I += 1 : gg &= "@\n" : GoTo con1
            End If
            If s = vbCr Then GoTo con1
            If ts = "@" Then
                ' The check needs I + 4 within the text, so "@p" plus three more characters must
                ' all be present. If not, the "@" is doubled.
                If I + 4 <= Len(ss) Then
                    If Mid(ss, I + 1, 1).ToLower = "p" Then
                        Dim s2 As String = Mid(ss, I + 2, 1)
                        If ("0" <= s2 And s2 <= "9") Or s2.ToLower = "a" Then
                            ' An upper-case "@P" code is written back as "@p". "@P123x" becomes
                            ' "@p123x".
                            s2 = Mid(ss, I + 2, 3)
                            ' Adding 4, plus the loop step, moves past the five characters just
                            ' copied.
                            gg &= "@p" & s2 : I += 4
                        Else
                            gg &= "@@"
                        End If
                    Else
                        gg &= "@@"
                    End If
                Else
                    gg &= "@@"
                End If
            ElseIf ts = "/" Then
                gg &= "@b"
            ElseIf ts = " " Or ts = "　" Then
                gg &= "@s"
            Else
                gg &= ts
            End If
con1:
        Next
        ViewerOptions.WatermarkText = gg
        BuildCommandOptions()
    End Sub
    Private Sub DecodeText()
        Dim ss As String = ViewerOptions.WatermarkText
        ' Five dots are padded on so that the look-ahead reads past the end of WatermarkText still
        ' return characters.
        Dim Tss As String = ss & "....."
        Dim gg As String = ""
        For I As Integer = 1 To Len(ss)
            Dim s As String = Mid(ss, I, 1)
            If s <> "@" Then
                gg &= s
            Else
                Dim ts As String = Mid(Tss, I + 1, 1)
                If ts = "@" Then
                    gg &= "@" : I += 1
                ElseIf ts = "b" Then
                    gg &= "/" : I += 1
                ElseIf ts = "s" Then
                    gg &= " " : I += 1
                ElseIf ts = "\" Then
                    ' If "@\" is not followed by "n", nothing is added and only the "@" is
                    ' consumed. The next loop step then copies the "\".
                    If Mid(Tss, I + 1, 2) = "\n" Then gg &= vbCrLf : I += 2
                ElseIf ts = "p" Or ts = "P" Then
                    ' For "@p123", five characters are copied. Adding 4, plus the loop step, moves
                    ' to the next character after the code.
                    gg &= Mid(Tss, I, 5) : I += 4
                End If
            End If
        Next
        FilterTextBox.Text = gg
    End Sub

    ''' <summary>
    ''' Text transparency goes to its caption and ContrastScrollBar. A value of 100 is left out of
    ''' the switch string.
    ''' </summary>
    Private Sub OnBorderValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OpacityBox.ValueChanged
        ViewerOptions.TextTransparency = Convert.ToInt32(OpacityBox.Value)
        FilterLabel.Text = "透明度" & CType(ViewerOptions.TextTransparency, String) & "%"
        ContrastScrollBar.Value = ViewerOptions.TextTransparency
        BuildCommandOptions()
    End Sub

    ''' <summary>
    ''' Both values are needed. The item text tells black or no colour apart from the others, and
    ''' the index is written in hex in the "/MSG" prefix.
    ''' </summary>
    Private Sub OnColorChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SortComboBox.SelectedIndexChanged
        ViewerOptions.TextColor = SortComboBox.SelectedItem
        ViewerOptions.TextColorIndex = SortComboBox.SelectedIndex
        BuildCommandOptions()
    End Sub

    Private Sub OnPaletteChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ThemeComboBox.SelectedIndexChanged
        Title = ThemeComboBox.SelectedItem
        SelectedIndex = ThemeComboBox.SelectedIndex
        BuildCommandOptions()
    End Sub

    Private Sub OnOverlayChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LanguageComboBox.SelectedIndexChanged
        FileName = LanguageComboBox.SelectedItem
        ShapeIndex = LanguageComboBox.SelectedIndex
        BuildCommandOptions()
    End Sub
    ''' <summary>
    ''' Called with the command-line argument string. An empty argument returns and leaves the form
    ''' open. Folders, missing files and images that fail to load show a message and end the
    ''' process, but a disallowed extension only shows a message and returns. A valid file is passed
    ''' to _launcherPath, and then the process ends.
    ''' </summary>
    Private Sub LoadCommandLineImage(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim sd As String = Command()
        If sd = "" Then Exit Sub
        If sd = "/サンプル短切" Then
            GeneratePresetShortcuts(sender, e)
            End
        End If
        ' One leading and one trailing double quote are removed, so "\"C:\a b.png\"" becomes C:\a
        ' b.png.
        If Mid(sd, 1, 1) = Chr(34) Then sd = Mid(sd, 2, Len(sd) - 1)
        If Strings.Right(sd, 1) = Chr(34) Then sd = Strings.Left(sd, Len(sd) - 1)

        ' A shortcut is replaced by its target from ResolveShortcut. When the target is an .exe
        ' and Caption is not empty, FindExePathInArguments supplies the path instead.
        If Path.GetExtension(sd).ToLower = ".lnk" Then
            Dim aa As String = "" : Dim buy As String = ""
            Dim found As Boolean
            ResolveShortcut(sd, aa, buy, found)
            Dim p9 As String = Path.GetExtension(aa).ToLower
            If p9 = ".exe" Then
                If Caption <> "" Then
                    aa = FindExePathInArguments()
                End If
            End If
            sd = aa
        End If

        ' OnFormClosed ends the program on the timer's Tick. The timer is armed before the
        ' blocking message box as a second route to exit.
        If Directory.Exists(sd) Then
            RefreshTimer.Enabled = True
            MsgBox("このプログラムにフォルダは指定できません") : End
        End If
        If Not File.Exists(sd) Then
            RefreshTimer.Enabled = True
            MsgBox("このﾌｧｲﾙは読み込めません") : End
        End If
        If Not IsExtensionAllowed(sd) Then
            MsgBox("このﾌｧｲﾙは画像として認識できませんでした")
            Exit Sub
        End If
        Try
            ' The image is loaded only to check that the file decodes as an image. Bitmap.FromFile
            ' throws for anything else, and the Catch branch handles that.
            Dim bit9 As Bitmap = CType(Bitmap.FromFile(sd), Bitmap)
        Catch ex As Exception
            RefreshTimer.Enabled = True
            MsgBox("このﾌｧｲﾙは画像として認識できませんでした") : End
        End Try

        ' The file path and the last built _commandArguments are joined with a single space as the
        ' launcher's arguments.
        Process.Start(_launcherPath, sd & " " & _commandArguments)
        End
    End Sub
    Private Sub OnFormClosed(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RefreshTimer.Tick
        End
    End Sub
    ''' <summary>
    ''' The string is copied only after the user answers Yes. The clipboard is cleared first, and
    ''' then the string format is set.
    ''' </summary>
    Private Sub CopyOptionsToClipboard(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PathTextBox.DoubleClick
        Dim r As MsgBoxResult = MsgBox(_commandArguments & vbNewLine & vbNewLine & _
                                       "このオプション文字列をクリップボードにコピーしますか？", MsgBoxStyle.YesNo)
        If r = MsgBoxResult.No Then Exit Sub
        My.Computer.Clipboard.Clear() : My.Computer.Clipboard.SetData(DataFormats.StringFormat, _commandArguments)
    End Sub
    ''' <summary>
    ''' The static folder and file name keep their values between calls. They start at My Pictures
    ''' and a default name, then follow the last accepted file. Setting Status from a valid choice
    ''' lets UpdateCaptions enable LaunchButton.
    ''' </summary>
    Private Sub BrowseImage(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BrowseButton.Click
        Dim s As String : Dim s2 As String
        Static _defaultPictureFolder As String = Environment.GetFolderPath(Environment.SpecialFolder.MyPictures)
        Static _defaultFileName As String = "読み込み画像.png"
        OpenDialog.InitialDirectory = _defaultPictureFolder
        OpenDialog.FileName = _defaultFileName
        OpenDialog.Filter = "イメージ|" & ExtensionFilter & _
                            "|JPEG形式|*.jpg;*.jpeg;*.jpe;*.jfif;" & _
                            "|PNG形式|*.png;" & _
                            "|BMP形式|*.bmp;*.dib;" & _
                            "|TIFF形式|*.tiff;*.tif;" & _
                            "|GIF形式|*.gif"

        If OpenDialog.ShowDialog() = Windows.Forms.DialogResult.Cancel Then
            Exit Sub
        End If
        s = OpenDialog.FileName
        If Not File.Exists(s) Then Exit Sub '存在しない場合スルー
        If Not IsExtensionAllowed(s) Then
            MsgBox("このファイルの拡張子は読み込めません")
            Exit Sub
        End If
        Status = OpenDialog.FileName
        s2 = OpenDialog.FileName
        _outputBitmap = LoadPreviewImage(s2)
        ' The PictureBox gets its own clone, so _outputBitmap stays a separate object from the
        ' displayed image.
        PreviewPictureBox.Image = CType(_outputBitmap.Clone, Image)
        _imagePath = Status : HintLabel.Text = _imagePath
        RunButton.Enabled = True
        DeleteButton.Enabled = True
        _defaultPictureFolder = Path.GetDirectoryName(Status)
        _defaultFileName = Path.GetFileName(Status)
        UpdateCaptions()
    End Sub
    ''' <summary>
    ''' Shows a notice, then runs the generation and reset steps in this order. It ends by showing a
    ''' clone of _maskBitmap in PreviewPicture and repainting it at once with Refresh.
    ''' </summary>
    Private Sub ApplyPreview(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelButton.Click
        MsgBox("まだ  型表示前のまま、最低反映されず")
        Dim generator As New ImageGenerator()
        generator.GenerateAll()
        My.Imaging2.b.d()
        CheckAllDefaults()
        _layerBuilder.ResetToDefaults()
        LoadSettingsToControls()
        BuildThumbnailSheet()
        PreviewPicture.Image = CType(_maskBitmap.Clone, Image)
        PreviewPicture.Refresh()
    End Sub
    Private Sub OnCopyOptionsClicked(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ResetButton.Click
        CopyOptionsToClipboard(sender, e)
    End Sub
    ''' <summary>
    ''' Switches the value display between sliders and text. When checked, the eight scroll bars
    ''' show and the eight value labels hide; unchecked reverses this.
    ''' </summary>
    Private Sub OnPreviewToggled(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TopMostCheckBox.CheckedChanged
        Dim BO As Boolean = TopMostCheckBox.Checked
        Dim NO As Boolean = Not BO
        ZoomScrollBar.Visible = BO
        PanScrollBar.Visible = BO
        BrightnessScrollBar.Visible = BO
        OpacityScrollBar.Visible = BO
        ContrastScrollBar.Visible = BO
        SaturationScrollBar.Visible = BO
        HueScrollBar.Visible = BO
        ScaleScrollBar.Visible = BO
        StatusLabel.Visible = NO
        QualityLabel.Visible = NO
        ThreadsLabel.Visible = NO
        TimeoutLabel.Visible = NO
        FilterLabel.Visible = NO
        WidthLabel.Visible = NO
        MarginLabel.Visible = NO
        OpacityLabel.Visible = NO
    End Sub
    ''' <summary>
    ''' Scroll handlers only set the numeric value. The ValueChanged handler then stores it and
    ''' writes the same value back to the scroll bar, which raises no further Scroll event.
    ''' </summary>
    Private Sub OnDisplaySecondsScrolled(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles SaturationScrollBar.Scroll
        HeightNumeric.Value = SaturationScrollBar.Value
    End Sub
    Private Sub OnTransparencyScrolled(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles HueScrollBar.Scroll
        MarginNumeric.Value = HueScrollBar.Value
    End Sub
    Private Sub OnZoomScrolled(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles ZoomScrollBar.Scroll
        WidthNumeric.Value = ZoomScrollBar.Value
    End Sub
    Private Sub OnSizeScrolled(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles PanScrollBar.Scroll
        QualityNumeric.Value = PanScrollBar.Value
    End Sub
    Private Sub OnOffsetXScrolled(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles OpacityScrollBar.Scroll
        TimeoutNumeric.Value = OpacityScrollBar.Value
    End Sub
    Private Sub OnOffsetYScrolled(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles BrightnessScrollBar.Scroll
        ThreadsNumeric.Value = BrightnessScrollBar.Value
    End Sub
    Private Sub OnBorderScrolled(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles ContrastScrollBar.Scroll
        OpacityBox.Value = ContrastScrollBar.Value
    End Sub
    Private Sub OnCustomOptionsToggled(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShowToolbarCheckBox.CheckedChanged
        ViewerOptions.IsClockOn = ShowToolbarCheckBox.Checked
        ' Clock parts are enabled only with the clock. Their checked state stays when disabled but
        ' is ignored by BuildOptionString while IsClockOn is off.
        ShowStatusCheckBox.Enabled = ViewerOptions.IsClockOn
        ShowRulerCheckBox.Enabled = ViewerOptions.IsClockOn
        WordWrapCheckBox.Enabled = ViewerOptions.IsClockOn
        BuildCommandOptions()
    End Sub
    ''' <summary>
    ''' Each clock part sets one flag. BuildOptionString reads the three flags together to choose
    ''' among "/C", "/CLOCK" and the part switches.
    ''' </summary>
    Private Sub OnOptionSubToggled(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShowStatusCheckBox.CheckedChanged
        ViewerOptions.IsClockTicks = ShowStatusCheckBox.Checked
        BuildCommandOptions()
    End Sub
    Private Sub OnOptionGToggled(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShowRulerCheckBox.CheckedChanged
        ViewerOptions.IsClockDigits = ShowRulerCheckBox.Checked
        BuildCommandOptions()
    End Sub
    Private Sub OnOptionBToggled(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles WordWrapCheckBox.CheckedChanged
        ViewerOptions.IsClockSeconds = WordWrapCheckBox.Checked
        BuildCommandOptions()
    End Sub
End Class

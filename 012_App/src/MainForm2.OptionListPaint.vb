' Paints the list of AppState.ScheduleRules into TimelinePanel on every Paint event. It shows one
' row per rule and scrolls by AppState.SnapY pixels, with rows AppState.PenWidth pixels tall.
' Fonts are built first from _dpiScale, _fontScale and ScaleFactor. Each visible row then gets a
' coloured before/after marker, a numbered label and the rule name, plus hover, selection and icon
' overlays that depend on AppState flags and the pointer position in _lastMoveX. After the rows it
' draws a blinking alert, a frame, a scroll thumb and an alternating bitmap animation. It also
' writes _labelWidth and _highlightedRow for the rest of the class, and it keeps two Static
' counters that advance once per paint.
Option Explicit On
Option Strict On

Partial Public Class MainForm2
    Inherits Form


#Region "ディスプレイ情報 - 概観　描画"

    ''' <summary>
    ''' Redraws everything from AppState on each call and keeps no drawing between calls, so every
    ''' Invalidate of TimelinePanel repaints the whole list.
    ''' </summary>
    Private Sub DrawItemList(sender As System.Object, e As System.Windows.Forms.PaintEventArgs) Handles TimelinePanel.Paint

        ' Returning here draws nothing and leaves _labelWidth and _highlightedRow at their values
        ' from the last full paint.
        If (AppState.AutoSaveEnabled = True) Then Exit Sub
        If (Hidden = True) Then Exit Sub


        With Me

            Dim i As Integer

            '時刻のX座標
            Dim 時刻X As Integer

            '開始時刻のX座標
            Dim 開始時刻X As Integer

            Dim LS As Integer

            Dim BrushTouka As SolidBrush

            Dim sW As Single

            Dim dY As Single

            Dim iTaisyou As Integer
            Dim sTaisyou As String

            Dim sItemC As String
            Dim iC As Integer

            Dim iPh1 As Integer
            Dim iMax3 As Integer
            Dim FontSize3 As Font
            Dim iMoziW As Integer
            Dim nMarginY As Integer
            Dim dMarginV1 As Single



            If (_dpiScale >= 1.1) Then iPh1 = 0

            時刻X = CInt(30 * _dpiScale * ScaleFactor)

            開始時刻X = CInt(45 * _dpiScale * ScaleFactor + 0)




            ' Counts the whole rows that fit the panel height, e.g. 500 px at PenWidth 20 gives
            ' 25. A PenWidth of zero makes the quotient infinite, and CInt then throws
            ' OverflowException.
            iMax3 = CInt(Int(TimelinePanel.Height / AppState.PenWidth))


            ' PenAlpha serves as the base point size of this font. The extra 1 keeps the size
            ' above zero when PenAlpha is zero.
            FontSize3 = New Font(BaseFont.Name, AppState.PenAlpha * _fontScale * ScaleFactor * _dpiScale + 1)

            ' At scale 1 the name column starts at 30 + 45 = 75 px, the sum of the marker-column
            ' and start-column offsets.
            Dim 始点X As Integer = 時刻X + 開始時刻X

            ' The italic font search starts two points above FontSize3.
            Dim Temp3 As Single = FontSize3.Size + 2

            Dim Hanten8 As Font

            Dim mozisuujisuu As String = "* 壱弐参四伍六七八九拾"
            Dim SizeTemp7 As SizeF
            ' Shrinks the italic font by 0.25 pt until the sample string plus the 75 px start
            ' offset fits the panel width. It gives up once the size would drop to 3, so the
            ' smallest font kept is 3.25 pt even if it still overflows.
            Do
                Hanten8 = New Font(FontSize3.Name, Temp3, FontStyle.Italic)
                SizeTemp7 = e.Graphics.MeasureString(mozisuujisuu, Hanten8)
                iMoziW = CInt(SizeTemp7.Width)   '文字列の幅を計算する

                If (iMoziW + 始点X) > TimelinePanel.Width Then
                    Temp3 = CSng(Temp3 - 0.25)
                    If (Temp3 > 3) Then
                        GoTo LoopTugi
                    End If
                End If

                Exit Do

LoopTugi:
            Loop

            ' From here on FontSize3 is the fitted italic font, which the pending-save name
            ' drawing below uses.
            FontSize3 = Hanten8


            ' Splits the pixel scroll offset into a first row index and a leftover. For example,
            ' SnapY 130 with PenWidth 20 gives first row 6, and rows are drawn 10 px higher than
            ' their slot.
            Dim hh3 As Single = AppState.PenWidth
            Dim nYM_HEI As Integer = CInt(Int(AppState.SnapY / hh3))
            Dim dHM_pixc As Single = AppState.SnapY - nYM_HEI * hh3

            Dim ItemFontWidth As Integer
            Dim ItemFontHeight As Integer

            ' Regular-style font for row numbers. Its name and size also seed the hover symbols,
            ' the warning text and the alert text.
            Dim BoldFont1 As Font = New Font(BaseFont.Name, 10 * _fontScale * ScaleFactor * _dpiScale)
            Dim FontQuo As String = """"
            ' Bold marker font. It is sized from PenAlpha alone, without the DPI or font scale
            ' factors.
            Dim BoldFont2 As New Font(BaseFont.Name, AppState.PenAlpha + 1, FontStyle.Bold)


            ' Translucent light gray (alpha 180) used behind the markers of inactive rows.
            BrushTouka = New SolidBrush(Color.FromArgb(180, 220, 220, 220))

            Dim fontHenX1 As New Font(BaseFont.Name, AppState.PenAlpha * _fontScale * ScaleFactor + 1)
            Dim fontHenX2 As New Font(BaseFont.Name, AppState.PenAlpha * ScaleFactor * _dpiScale)
            Dim SizeX As SizeF

            ' HenkouWidth is the line height of fontHenX1 per point of PenAlpha. MarginV is half
            ' the row height left over after one such line.
            SizeX = e.Graphics.MeasureString("#", fontHenX1)
            Dim HenkouWidth As Single = SizeX.Height / AppState.PenAlpha
            Dim MarginV As Single = (AppState.PenWidth - SizeX.Height + 0) / 2

            ' The measured "前" glyph sets the width of every marker box drawn in the loop.
            SizeX = e.Graphics.MeasureString("前", BoldFont2)
            ItemFontWidth = CInt(SizeX.Width)
            ItemFontHeight = CInt(SizeX.Height)

            nMarginY = CInt((AppState.PenWidth - FontSize3.Size * HenkouWidth) / 2)

            nMarginY = CInt(MarginV)


            Dim fonth4 As SizeF
            ' h9 is one line of BoldFont1, which later centres the row number vertically in each
            ' row.
            fonth4 = e.Graphics.MeasureString("3", BoldFont1)
            Dim h9 As Single = fonth4.Height

            fonth4 = e.Graphics.MeasureString("123*", BoldFont1)
            ' _labelWidth is refreshed on every full paint as the width of a three-digit number
            ' with a suffix.
            _labelWidth = fonth4.Width

            ' -10 means the selected row was not painted in this pass. It can never equal a slot,
            ' because slots run from -1 upward.
            _highlightedRow = -10

            ' Runs one slot above and one below the visible count so that partly visible rows at
            ' both edges get painted too.
            For i = -1 To iMax3 + 1
                Dim bCardTag As Boolean = False
                Dim LT As Integer
                LT = CInt(AppState.PenAlpha + 1)

                LS = CInt(AppState.PenAlpha + 1 + 2)

                ' Maps the screen slot to a rule index by adding the first visible row.
                iTaisyou = i + nYM_HEI

                ' Slots before the first rule or past the last rule are skipped, so an empty
                ' ScheduleRules draws no rows at all.
                If (iTaisyou <= AppState.ScheduleRules.Length - 1) And _
                    (iTaisyou >= 0) Then

                    ' The row's top edge is the slot times the row height, less the pixel leftover
                    ' of the scroll. With the numbers above, slot 0 starts at y -10.
                    dY = i * hh3 + Int(nYM_HEI / hh3) * 0 - dHM_pixc

                    sW = 0

                    iC = 0

                    ' Text colour order: Silver by default, _accentColor for repeat rules, Black
                    ' for active rules, Red for active repeat rules. An empty Comment forces
                    ' Black, and the selected row later forces White.
                    Dim BrushC = New SolidBrush(Color.Silver)

                    If (AppState.ScheduleRules(iTaisyou).IsRepeat = True) Then
                        BrushC = New SolidBrush(_accentColor)
                    End If

                    If (AppState.ScheduleRules(iTaisyou).IsActive = True) Then
                        BrushC = New SolidBrush(Color.Black)
                        iC = 1
                        If (AppState.ScheduleRules(iTaisyou).IsRepeat = True) Then
                            BrushC = New SolidBrush(Color.Red)
                        End If
                        bCardTag = True
                    End If

                    If (AppState.ScheduleRules(iTaisyou).Comment = "") Then BrushC = New SolidBrush(Color.Black)

                    Dim fMVT As Single = AppState.PenWidth * ScaleFactor
                    ItemFontHeight = CInt(fMVT + 2 + 0)

                    ' Marker boxes are exactly one row tall.
                    ItemFontHeight = AppState.PenWidth + 0 + 0

                    ' The selected rule (index SnapX) gets a full-width band 2 px taller than the
                    ' row, blue or RoyalBlue when active, with white text. Its slot is recorded in
                    ' _highlightedRow.
                    If (iTaisyou = AppState.SnapX) Then

                        _highlightedRow = i

                        Dim BrushH = Color.Blue
                        If (iC = 1) Then
                            BrushH = Color.RoyalBlue
                        End If

                        e.Graphics.FillRectangle( _
                            New SolidBrush(BrushH), sW, dY, CInt(TimelinePanel.Width), AppState.PenWidth + 2 + 0)

                        BrushC = New SolidBrush(Color.White)
                    End If

                    sItemC = AppState.ScheduleRules(iTaisyou).Name
                    dMarginV1 = (AppState.PenWidth - h9) / 2

                    Dim TK5 As Single = 15

                    ' TK2 is the horizontal gap between the "前" and "後" marker columns, 15 px at
                    ' scale 1.
                    Dim TK2 As Single = TK5 * ScaleFactor * _dpiScale
                    Dim TK3 As Single = 30 * ScaleFactor * _dpiScale


                    ' While changes are pending, RepeatLimit 5 marks active rules with a yellow
                    ' box in the "前" column and RepeatLimit 6 marks inactive rules with a green
                    ' box in the "後" column.
                    If (AppState.IsChanged = True) Then
                        If (AppState.RepeatLimit = 5) Then
                            If (AppState.ScheduleRules(iTaisyou).IsActive = True) Then

                                sW = 30 * ScaleFactor * _dpiScale
                                e.Graphics.FillRectangle(Brushes.Yellow, sW, dY + MarginV * 0, CInt(ItemFontWidth), CInt(ItemFontHeight))
                            End If
                        End If

                        If (AppState.RepeatLimit = 6) Then
                            If (AppState.ScheduleRules(iTaisyou).IsActive = False) Then

                                sW = 30 * ScaleFactor * _dpiScale
                                e.Graphics.FillRectangle(Brushes.Green, sW + TK2, dY + MarginV * 0, CInt(ItemFontWidth), CInt(ItemFontHeight))
                            End If
                        End If
                    End If


                    ' bCardTag is set only for active rules, so inactive rows get the translucent
                    ' gray box behind their marker.
                    If (bCardTag = False) Then

                        If (AppState.ScheduleRules(iTaisyou).IsActive = True) Then
                            sW = 時刻X
                            e.Graphics.FillRectangle( _
                            BrushTouka, sW, dY + MarginV * 0, CInt(ItemFontWidth), CInt(ItemFontHeight))

                        Else
                            sW = 時刻X
                            e.Graphics.FillRectangle( _
                            BrushTouka, sW + TK2, dY + MarginV * 0, CInt(ItemFontWidth), CInt(ItemFontHeight))
                        End If
                    End If


                    ' Active and inactive rules use two columns: "前" at 時刻X, or "後" shifted right
                    ' by TK2.
                    If (AppState.ScheduleRules(iTaisyou).IsActive = True) Then
                        sW = 時刻X
                        e.Graphics.DrawString( _
                        "前", BoldFont2, BrushC, sW, dY + MarginV * 0)
                    Else
                        sW = 時刻X
                        e.Graphics.DrawString( _
                        "後", BoldFont2, BrushC, sW + TK2, dY + MarginV * 0)
                    End If

                    ' Suffix "*" means an item name is set. "_*" means it also has an exe (RetryLimit), and a
                    ' trailing "." marks a rule that the selected EXE takes (IsError, UpdateTrackFlags).
                    sTaisyou = ""
                    If (AppState.ScheduleRules(iTaisyou).Name <> "") Then
                        sTaisyou = "*"
                        If (AppState.ScheduleRules(iTaisyou).RetryLimit > 0) Then
                            sTaisyou = "_*"
                        End If
                    End If


                    ' The shown number is the index plus AppState.Step. For example, index 6 with
                    ' Step 1, a name and RetryLimit 2 shows "7_*", or "7_*." if IsError is set.
                    Dim iTs As Integer = iTaisyou + AppState.Step
                    Dim mozi As String = iTs.ToString & sTaisyou
                    If (AppState.ScheduleRules(iTaisyou).IsError = True) Then
                        mozi = mozi & "."
                    End If

                    ' The row number is drawn from x 0, and its measured width w9 later sizes the
                    ' white patch of the hover overlay.
                    sW = 0

                    e.Graphics.DrawString( _
                    mozi, BoldFont1, BrushC, sW, dY + dMarginV1 + 0)

                    SizeX = e.Graphics.MeasureString(mozi, BoldFont1)

                    Dim w9 As Single = SizeX.Width

                    sW = 開始時刻X

                    ' A rule FontSize of 1 or more gives a scaled custom font. Anything below 1,
                    ' including 0, keeps BaseFont.
                    Dim setFont3 As Font = BaseFont

                    If (AppState.ScheduleRules(iTaisyou).FontSize >= 1) Then
                        setFont3 = New Font(BaseFont.Name, AppState.ScheduleRules(iTaisyou).FontSize * _fontScale * ScaleFactor * _dpiScale)
                    End If

                    SizeX = e.Graphics.MeasureString(AppState.ScheduleRules(iTaisyou).Name, setFont3)

                    ' Centres the name vertically in its row using the height of the font actually
                    ' used.
                    Dim h7_5 As Single = (AppState.PenWidth - SizeX.Height) / 2

                    sW = CInt(時刻X + 開始時刻X)

                    ' An empty name skips the pending-save form and falls through to the plain
                    ' DrawString, which then draws an empty string.
                    If (AppState.ScheduleRules(iTaisyou).Name = "") Then

                    ElseIf (_pendingSave = True) Then


                        ' While a save is pending the name is cut to its first 15 characters,
                        ' prefixed with "* " and drawn in italic.
                        Dim BName_0 As String = AppState.ScheduleRules(iTaisyou).Name

                        If (Len(BName_0) > 15) Then
                            BName_0 = Mid(BName_0, 1, 15)
                        End If

                        BName_0 = "* " & BName_0

                        ' This number is the 1-based index without the Step offset, unlike the row
                        ' label.
                        Dim iTs2 As Integer = iTaisyou + 1
                        Dim iNo_0 As String = iTs2.ToString()

                        If (AppState.ScheduleRules(iTaisyou).RetryLimit > 0) Then

                            Dim FontSizeX As Single = FontSize3.Size

' Shrinks both fonts 1 pt at a time until name plus number fit from the name column to the panel
' edge. It stops once the next size would be 3 or less, so the last size drawn lies above 3 and at
' most 4.
OKc_no:
                            Dim BoldFontP1 = New Font(FontSize3.Name, FontSizeX, FontStyle.Underline)
                            Dim BoldFontP2 = New Font(FontSize3.Name, FontSizeX, FontStyle.Italic)

                            SizeX = e.Graphics.MeasureString(BName_0, BoldFontP2)
                            Dim iM1 As Integer = CInt(SizeX.Width)

                            SizeX = e.Graphics.MeasureString(iNo_0, BoldFontP1)
                            Dim iM2 As Integer = CInt(SizeX.Width)

                            SizeX = e.Graphics.MeasureString(BName_0, BoldFontP2)
                            Dim sY As Single = (AppState.PenWidth - SizeX.Height) / 2

                            If iM1 + iM2 + sW > TimelinePanel.Width Then
                                FontSizeX = FontSizeX - 1
                                If FontSizeX > 3 Then
                                    GoTo OKc_no
                                End If
                            End If

                            e.Graphics.DrawString( _
                            BName_0, BoldFontP2, BrushC, sW + 1, dY + sY)

                            ' The underlined number follows the name directly, offset by the
                            ' name's measured width.
                            e.Graphics.DrawString( _
                            iNo_0, BoldFontP1, BrushC, sW + 1 + iM1, dY + sY)

                            ' Skips the plain name draw below, because the name has already been
                            ' drawn.
                            GoTo LC0
                        End If

                        ' Without a retry limit, one italic font one point under the fitted size
                        ' is used, with no width fitting.
                        Dim setFont4 = New Font(FontSize3.Name, FontSize3.Size - 1, FontStyle.Italic)
                        SizeX = e.Graphics.MeasureString(BName_0, setFont4)
                        Dim sY9 As Single = (AppState.PenWidth - SizeX.Height) / 2

                        e.Graphics.DrawString( _
                        BName_0, setFont4, BrushC, sW + 1, dY + sY9)

                        GoTo LC0
                    End If

                    e.Graphics.DrawString( _
                    AppState.ScheduleRules(iTaisyou).Name, setFont3, BrushC, sW + 1, dY + h7_5)

LC0:

                    Dim EXEString As String
                    Dim TesutoHensu As Boolean = False


                    ' The hover overlay appears only when IsHidden and IsPenDown are set and
                    ' TimerCount is zero.
                    If (AppState.IsHidden = True) And (AppState.IsPenDown = True) And _
                         (AppState.TimerCount = 0) Then

                        Dim bCardBangumi As Boolean = AppState.ScheduleRules(iTaisyou).IsActive

                        ' TesutoHensu holds only for the selected row when it also matches
                        ' ReadyCount (active rule) or ReadCount (inactive rule). For IsError rows
                        ' it swaps the white strip and blue line for a single white line.
                        If (iTaisyou = AppState.SnapX) Then
                            If (iTaisyou = AppState.ReadyCount) And _
                            (bCardBangumi = True) Then
                                TesutoHensu = True
                            End If
                            If (iTaisyou = AppState.ReadCount) And _
                            (bCardBangumi = False) Then
                                TesutoHensu = True
                            End If
                        End If

                        ' The hovered slot is painted in two passes. Fills happen only in the
                        ' first pass, while lines and strings are drawn in both.
                        If (_hoverIndex2 = i) Then

                            Dim iOK As Integer
                            For iOK = 1 To 2

                                ' The overlay line sits a fifth of the panel height down the row,
                                ' less TH9. For example, 500 px at ScaleFactor 1 gives y + 98, or
                                ' y + 96 in slot 4.
                                Dim TH9 = 2 * ScaleFactor
                                If (i = 4) Then TH9 = TH9 + 2
                                Dim dRY As Single = CSng(TimelinePanel.Height / 5 - TH9)
                                If (AppState.ScheduleRules(iTaisyou).IsError = True) Then

                                    If (TesutoHensu = True) Then
                                        e.Graphics.DrawLine(Pens.White, _
                                        CSng(0), dY + CSng(dRY), CSng(TimelinePanel.Width), dY + CSng(dRY))

                                    Else
                                        Dim Tx5 As Single = 5 * ScaleFactor

                                        If iOK = 1 Then
                                            e.Graphics.FillRectangle(Brushes.White, _
                                            CSng(0), dY + CSng(dRY) - TH9, CSng(TimelinePanel.Width), Tx5)
                                        End If

                                        e.Graphics.DrawLine(Pens.Blue, _
                                        CSng(0), dY + CSng(dRY), CSng(TimelinePanel.Width), dY + CSng(dRY))
                                    End If

                                Else


                                    ' Rows without IsError get a translucent white wash down to
                                    ' the line, a solid white strip of twice TH9, and a red line.
                                    Dim BrushH = New SolidBrush(Color.FromArgb(180, 255, 255, 255))

                                    If iOK = 1 Then

                                        e.Graphics.FillRectangle(BrushH, _
                                        CSng(0), dY, CSng(TimelinePanel.Width), CSng(dRY))


                                        e.Graphics.FillRectangle(Brushes.White, _
                                        CSng(0), dY + CSng(dRY), CSng(TimelinePanel.Width), TH9 + TH9)
                                    End If


                                    e.Graphics.DrawLine(Pens.Red, _
                                    CSng(0), dY + CSng(dRY), CSng(TimelinePanel.Width), dY + CSng(dRY))

                                    ' When the pointer is left of the marker column, the warning
                                    ' text is drawn at 1.5 times size in dark red on a white patch
                                    ' sized to the text.
                                    If (_lastMoveX < 時刻X) Then
                                        Dim NewSize As Single = CSng(BoldFont1.Size * 1.5)
                                        Dim BordFontH1 As New Font(BoldFont1.Name, NewSize, FontStyle.Bold)
                                        Dim sForce9 As String = "選択EXEとの相性悪し"
                                        Dim x55 As Integer = 時刻X
                                        Dim S5 As SizeF
                                        S5 = e.Graphics.MeasureString(sForce9, BordFontH1)
                                        If iOK = 1 Then

                                            e.Graphics.FillRectangle(Brushes.White, _
                                            CSng(x55), dY, CSng(S5.Width), CSng(S5.Height))
                                        End If

                                        Dim Brush7 = New SolidBrush(Color.Black)

                                        e.Graphics.DrawString( _
                                        sForce9, BordFontH1, Brushes.DarkRed, CSng(x55), dY)
                                    End If

                                End If

                                If iOK = 1 Then

                                    ' × marks a rule that the selected EXE does not take and 〇 one that it takes. ◎ means "専"
                                    ' follows "/" in TagText positions 1 to 5. △ wins over both
                                    ' when LimitText is "不定" or ClickCount is zero.
                                    EXEString = "×"
                                    If (AppState.ScheduleRules(iTaisyou).IsError = True) Then
                                        EXEString = "〇"

                                        ' Four trailing spaces let Mid read positions 2 to 5 even
                                        ' for short comments. For example, "a/専" has "専" at
                                        ' position 3 after "/", which gives ◎.
                                        Dim sC_5 = AppState.ScheduleRules(iTaisyou).Comment & "    "

                                        For ii = 2 To 5

                                            Dim sC2_1 = Mid(sC_5, ii, 1)
                                            If sC2_1 = "専" Then
                                                Dim sC2_2 = Mid(sC_5, ii - 1, 1)

                                                If sC2_2 = "/" Then
                                                    EXEString = "◎"
                                                End If
                                            End If

                                        Next

                                        If AppState.ScheduleRules(iTaisyou).Message = "不定" Then EXEString = "△"

                                        If (AppState.ClickCount = 0) Then
                                            EXEString = "△"
                                        End If

                                    End If


                                    Dim iT4 = CInt(時刻X - 0)
                                    iT4 = 0

                                    BrushC = New SolidBrush(Color.Black)


                                    Dim BoldFont5 As New Font(BoldFont1.Name, BoldFont1.Size, FontStyle.Bold)

                                    ' White patches cover the marker column and the row-number
                                    ' width down to the overlay line, before the status symbol is
                                    ' drawn over them.
                                    e.Graphics.FillRectangle(Brushes.White, _
                                    CSng(-2), dY, CSng(時刻X), dRY + 2 + 2 - 2 - 2)

                                    e.Graphics.FillRectangle(Brushes.White, _
                                    CSng(0), dY, CSng(w9), dRY + 2 + 2 - 2 - 2)


                                    ' A white "●" (IsError) or "■" (otherwise) is drawn first, and
                                    ' the symbol is drawn on top of it in black or red
                                    ' respectively.
                                    If (AppState.ScheduleRules(iTaisyou).IsError = True) Then

                                        e.Graphics.DrawString( _
                                        "●", BoldFont5, Brushes.White, 0 + iT4, dY + dMarginV1 + 0)


                                        e.Graphics.DrawString( _
                                        EXEString, BoldFont5, BrushC, 0 + iT4, dY + dMarginV1 + 0)

                                    Else

                                        e.Graphics.DrawString( _
                                        "■", BoldFont5, Brushes.White, 0 + iT4, dY + dMarginV1 + 0)


                                        e.Graphics.DrawString( _
                                        EXEString, BoldFont5, Brushes.Red, 0 + iT4, dY + dMarginV1 + 0)
                                    End If
                                End If

                            Next
                        End If

                    End If


                    ' With the pen down and the pointer within 2×TK2 of the left edge or 4×TK2 of
                    ' the right edge, rules with a nonzero ErrorNumber show an icon.
                    If AppState.IsPenDown = True Then

                        If (_lastMoveX <= TK2 * 2) Or _
                        (TimelinePanel.Width - TK2 * 4 <= _lastMoveX) Then

                            Dim MHens = AppState.ScheduleRules(iTaisyou).ErrorNumber
                            Dim aFormRate As Single


                            If (MHens <> 0) Then

                                ' The icon is a square a fifth of the panel height, inset by a
                                ' twelfth on each side. At 500 px it is 83.3 px wide at x width −
                                ' 108.3. ErrorNumber must be a valid index into IconItems.
                                aFormRate = CSng(TimelinePanel.Height / 5)
                                Dim fMarginH As Single = CSng(aFormRate / 12)

                                e.Graphics.DrawImage( _
                                AppState.IconItems(MHens).Image, CSng(TimelinePanel.Width - aFormRate - fMarginH), dY + fMarginH, _
                                CSng(aFormRate - fMarginH * 2), CSng(aFormRate - fMarginH * 2))
                            End If

                        End If

                    End If

                    If ((_hoverIndex2 = i) And (AppState.IsPenDown = True)) Then

                        ' The hovered row shows a translucent green circle, one row across, once
                        ' the pen is down and the pointer is within PenWidth of the right edge.
                        Dim dTest = CInt(TimelinePanel.Width - AppState.PenWidth)

                        If _lastMoveX > dTest Then
                            Dim XX8 As Single = CInt(-5 * ScaleFactor)
                            Dim Brush8 = New SolidBrush(Color.FromArgb(200, 0, 255, 0))
                            e.Graphics.FillEllipse( _
                            Brush8, CSng(dTest + XX8), dY, CSng(AppState.PenWidth), CSng(AppState.PenWidth))

                        End If

                    End If

                End If
            Next


            ' While _isRefreshing is set, a centred bold alert at twice BoldFont1's size is drawn
            ' over the rows.
            If (_isRefreshing = True) Then
                Dim FontSizeX As Single = BoldFont1.Size * 2

                Dim AlertFont As New Font(BoldFont1.Name, FontSizeX, FontStyle.Bold)
                Dim aTxt As String = "時刻項目で未使用"
                Dim FSize As SizeF = e.Graphics.MeasureString(aTxt, AlertFont)

                Dim sX1 As Integer
                Dim sY1 As Integer
                sX1 = CInt((TimelinePanel.Width - FSize.Width) / 2)
                sY1 = CInt((TimelinePanel.Height - FSize.Height) / 2)

                ' Static in an instance method keeps one counter per form. It flips the colour
                ' between red and blue on each paint while the alert shows.
                Static blinkStep As Integer = 0

                blinkStep = (blinkStep + 1) Mod 2
                Dim GCol = Color.Red
                If blinkStep = 1 Then GCol = Color.Blue

                Dim I5 As Integer
                Dim J10 As Integer


                ' Snow copies offset up to 6 px along each axis and over a 7×7 grid of ±3 px, 75
                ' draws in all, form a halo under the coloured text.
                For I5 = -6 To 6
                    e.Graphics.DrawString( _
                    aTxt, AlertFont, _
                    Brushes.Snow, sX1 + I5, sY1)

                    e.Graphics.DrawString( _
                    aTxt, AlertFont, _
                    Brushes.Snow, sX1, sY1 + I5)
                Next
                For I5 = -3 To 3
                    For J10 = -3 To 3

                        e.Graphics.DrawString( _
                        aTxt, AlertFont, _
                        Brushes.Snow, sX1 + I5, sY1 + J10)
                    Next
                Next

                e.Graphics.DrawString( _
                aTxt, AlertFont, _
                New SolidBrush(GCol), sX1, sY1)
            End If


            ' The border height is one less than the panel so that its bottom edge lands inside
            ' the panel.
            e.Graphics.DrawRectangle(New Pen(Color.FromArgb(50, 0, 0, 0)), _
            0, 0, TimelinePanel.Width, TimelinePanel.Height - 1)

            Dim bCol As Color = Color.FromArgb(50, 0, 0, 0)

            ' The scroll thumb starts at the first visible row's share of the list and covers
            ' three rows. Example: row 10 of 100 on a 500 px panel gives y 50 to 65. An empty
            ' ScheduleRules counts as one row.
            Dim LFt2 As Integer = CInt(AppState.SnapY / hh3 / Math.Max(AppState.ScheduleRules.Length, 1) * TimelinePanel.Height)

            Dim LFt3 As Integer = CInt((AppState.SnapY / hh3 + 3) / Math.Max(AppState.ScheduleRules.Length, 1) * TimelinePanel.Height)

            ' At ScaleFactor 1 the 10 px track starts 5 px from the right edge, so half of it lies
            ' past the panel width.
            Dim LRight1 As Integer = CInt(TimelinePanel.Width + -5 * ScaleFactor)

            Dim bCol9 As Color = Color.FromArgb(50, 0, 0, 0)
            e.Graphics.FillRectangle(New SolidBrush(bCol9), LRight1, 0, 10, TimelinePanel.Height)

            ' The thumb reuses the track's alpha-50 colour, so it shows darker where the two
            ' overlap.
            e.Graphics.FillRectangle(New SolidBrush(bCol), LRight1, CInt(LFt2), 10, CInt(LFt3 - LFt2))


            If (AppState.IsChanged = True) Then

                ' The animation runs only with pending changes and MaxDuration 3 or 5. Otherwise
                ' control jumps to the end.
                If (AppState.MaxDuration <> 3) And (AppState.MaxDuration <> 5) Then GoTo LCx3

                ' hh2 is the drawn width and ww2 the drawn height, both scaled by ScaleFactor and
                ' _fontScale and centred in the panel.
                Dim hh2 = CInt(AppState.BlankBitmapA.Width * ScaleFactor * _fontScale)
                Dim ww2 = CInt(AppState.BlankBitmapA.Height * ScaleFactor * _fontScale)

                Dim ZahyouX = CInt((TimelinePanel.Width - hh2) / 2)
                Dim zahyouY = CInt((TimelinePanel.Height - ww2) / 2)

                Static frameIndex As Integer = 0


                ' Two steps per paint move the counter through 2, 4, 6, 0, so BlankBitmapA shows
                ' on 4 and 6 and BlankBitmapB on 0 and 2. Each image therefore holds for two
                ' paints.
                frameIndex = (frameIndex + 1) Mod 8
                frameIndex = (frameIndex + 1) Mod 8

                Dim LLp2 As Integer = 1
                ' With the pen up the image is drawn four times at the same place. With the pen
                ' down it is drawn once.
                If (AppState.IsPenDown = False) Then LLp2 = 4

                Dim I0 As Integer
                For I0 = 1 To LLp2
                    If frameIndex >= 4 Then
                        e.Graphics.DrawImage( _
                        AppState.BlankBitmapA, ZahyouX, zahyouY, hh2, ww2)
                    Else

                        e.Graphics.DrawImage( _
                        AppState.BlankBitmapB, ZahyouX, zahyouY, hh2, ww2)
                    End If
                Next

            End If


' Jump target that skips the bitmap animation.
LCx3:


        End With

    End Sub


#End Region

End Class

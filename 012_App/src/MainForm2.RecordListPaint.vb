' Renders the schedule list in PictureBoxRec on every paint, one line per entry, walking display
' positions in AppState.WindowBoundsList to reach entries in AppState.SelectedEntries. It first
' searches for a font size that fits a fixed test string into 235 pixels, then derives column
' offsets from AppState width fields and the scroll offset in AppState.SelectedColumn. Each line
' gets a number, mode and time text, note and shortcut, before/after labels or tag and alias,
' icons and a checkbox mark chosen from entry flags. While drawing it writes back the selected
' row's line, its neighbor, column x positions and the selected entry's texts, which other
' handlers read after the paint. After the rows come a hover hint balloon, a scroll bar, a border
' and, while AppState.IsChanged, a flashing image.
Option Strict Off
Option Explicit On
Partial Public Class MainForm2
    Inherits Form

#Region "Window Event"
    ''' <summary>
    ''' Paint handler for PictureBoxRec. It draws nothing while AutoSaveEnabled or Hidden
    ''' is set, when SelectedEntries and WindowBoundsList differ in length, or when IsActive is
    ''' False. Besides painting, it updates _anchorIndex, _isSelectedRowVisible, _loadStep, the
    ''' column x fields and several AppState text fields, so those values reflect the last
    ''' paint.
    ''' </summary>
    Private Sub DrawSchedule(eventSender As Object, eventArgs As PaintEventArgs) Handles PictureBoxRec.Paint
        ' Holds the selected row's background brush; it is set only inside the selected-row branch
        ' and reused later in the same iteration to clear the history timestamp area on that row.
        Dim rowBackBrush As Brush
        Dim skipCheckFlag As Boolean = False

        If AppState.AutoSaveEnabled Then Exit Sub
        If Hidden Then Exit Sub

        '起動時刻と実行状況の配列の数が違っていたら
        If AppState.SelectedEntries.Length <> AppState.WindowBoundsList.Length Then
            '描画しない
            Exit Sub
        End If

        If IsActive = False Then Exit Sub

        Dim hintKind As String
        Dim isHintTarget As Boolean
        Dim beforeWidth, afterWidth, noteWidth, shortcutWidth As Integer
        Dim isDoubleRow As Boolean = False
        Dim imageX, thumbX, iconX, numberWidth, timeWidth, modeWidth, extraWidth, checkWidth, visibleRows, selectedLine As Integer
        Dim scrollRemainder As Single
        Dim firstIndex As Integer
        Dim fontSize, smallFontSize As Single
        Dim dragFlag As Boolean
        Dim quoteMark As String
        Dim hintIndex As Integer
        Dim isMarked As Boolean
        Dim rowHeight As Single
        Dim clickMs, expireMs As Integer

        ' isDoubleRow lets the selected row use two line heights at DPI scales above 1.1, either
        ' when _needsRedraw is set or when the click and expiry times lie under 300 ms apart.
        If _needsRedraw Then
            If _dpiScale > 1.1 Then
                isDoubleRow = True
            End If
        ElseIf _dpiScale > 1.1 Then
            ' Only seconds and milliseconds are combined, so the gap is measured within a minute:
            ' a click at 12.900 s and an expiry at 13.100 s give 13100 - 12900 = 200, which is
            ' under 300 and turns on the double row.
            clickMs = _clickTime.Second * 1000 + _clickTime.Millisecond
            expireMs = _clickExpireTime.Second * 1000 + _clickExpireTime.Millisecond
            If expireMs - clickMs < 300 Then
                isDoubleRow = True
            End If
        End If

        isHintTarget = False
        ' These starting sizes stay in effect only if no trial size between 40 and 2 fits the test
        ' string; the search loop below replaces them on the first fit.
        fontSize = AppState.GridOpacity * _fontScale * ScaleFactor
        smallFontSize = AppState.GridOpacity * _fontScale * ScaleFactor

        '列幅に収まる文字サイズを求める
        Dim measureText As String = "■□■□■□■□■□■□■□■□"
        ' Below a scale of 0.99 one more wide character is appended, so the test string is wider
        ' and the search settles on a smaller size.
        If ScaleFactor < 0.99 Then
            measureText &= "＊"
        End If
        Dim trySize As Single = 40
        Dim measuredSize As SizeF
        Dim measureFont As Font
        Dim maxWidth, fitResult As Integer
        ' Tries sizes from 40 downward in steps of 0.5 and keeps the first whose measured width is
        ' at most 236 pixels. Measurement uses only _fontScale; ScaleFactor and _dpiScale are
        ' multiplied in afterwards.
        Do
            maxWidth = 235
            measureFont = New Font(BaseFont.Name, trySize * _fontScale)
            measuredSize = eventArgs.Graphics.MeasureString(measureText, measureFont)
            If measuredSize.Width <= maxWidth + 1 Then
                fitResult = 0
                ' With trySize 10, _fontScale 1, ScaleFactor 1 and _dpiScale 1.5 this gives a
                ' check mark size of 19.5, a small size of 13.5 and a row size of 15; the check
                ' mark font is 1.3 times the row size.
                _checkFontSize = trySize / 10 * 13 * _fontScale * ScaleFactor * _dpiScale
                smallFontSize = (trySize - 1) * _fontScale * ScaleFactor * _dpiScale
                fontSize = trySize * _fontScale * ScaleFactor * _dpiScale
                ' Setting trySize to 0 means the decrement below leaves -0.5, so the loop
                ' condition fails and the search stops at the first size that fit.
                trySize = 0
                trySize = 0
            End If
            trySize += -0.5F
        Loop While trySize >= 2

        ' Column widths are read from these AppState fields as they stand; every later x position
        ' in the paint is built from them.
        numberWidth = AppState.AccentGreen
        checkWidth = AppState.DefaultWidth
        modeWidth = AppState.DefaultHeight
        timeWidth = AppState.IconSize
        extraWidth = AppState.ScrollOffset
        noteWidth = AppState.ColorRed
        shortcutWidth = AppState.ColorGreen
        beforeWidth = AppState.ColorBlue
        afterWidth = AppState.AccentRed
        ' iconX sits past the check, mode and time widths but does not include numberWidth. With
        ' check 20, mode 60, time 70, note 100 and both scales at 1, iconX is 150, imageX 170 and
        ' thumbX 290.
        iconX = checkWidth + modeWidth + timeWidth
        imageX = CInt(iconX + 20 * ScaleFactor * _dpiScale)
        thumbX = CInt(iconX + noteWidth + 40 * ScaleFactor * _dpiScale)
        isMarked = False
        quoteMark = """"
        ' Number of whole rows that fit; a 400 pixel box with GridSize 20 gives 20.
        visibleRows = CInt(Int(PictureBoxRec.Height / AppState.GridSize))
        ' Starts far below any line so the double-row skip test cannot match until the selected
        ' row has been drawn.
        selectedLine = -100
        hintIndex = 0
        dragFlag = False
        rowHeight = AppState.GridSize
        ' SelectedColumn is a scroll offset in pixels: 130 with a row height of 20 gives
        ' firstIndex 6 and scrollRemainder 10, so entry 6 is drawn 10 pixels above the top edge.
        firstIndex = CInt(Int(AppState.SelectedColumn / rowHeight))
        scrollRemainder = AppState.SelectedColumn - firstIndex * rowHeight
        ' Reset on each paint; they change only if the selected entry falls inside the drawn
        ' range, so callers can tell whether it was visible.
        _anchorIndex = -10
        _isSelectedRowVisible = False
        hintKind = ""
        ' The loop runs from one line before to two past visibleRows, so with 20 visible rows it
        ' covers lines -1 to 22 and still draws rows cut by the scroll remainder.
        Dim startLine As Integer = -1

        Dim line, entryPos, hoverEntry As Integer
        Dim isAfterStartup, isSkipHover, spareFlag As Boolean
        Dim entryIndex, selectedEntry As Integer
        Dim textBrush, noteBrush, shortcutBrush As SolidBrush
        Dim rowFont, italicFont, modeFont As Font
        Dim markHeight As Single
        Dim tagText, aliasText, noteText, shortcutText, beforeText, afterText, timeText, modeText As String
        Dim paddingY As Single
        Dim beforeRule, afterRule As Integer
        Dim hasLinkedRule As Boolean
        Dim colX As Single
        Dim colXInt As Integer
        Dim rowY As Single
        Dim rowYInt, textY As Integer
        Dim selectHeight As Single
        Dim redBrush As SolidBrush
        Dim neighborIndex As Integer
        Dim dayValue, monthValue As Integer
        Dim weekdayText As String
        Dim targetDate As Date
        Dim markSize As SizeF
        Dim hours, minutes, seconds As Integer
        Dim rowTop, rowBottom As Single
        Dim laterHours, laterMinutes, laterSeconds As Integer
        Dim beforeMinutes As Integer
        Dim waitMinutes, waitSeconds As Integer
        Dim execBrush As SolidBrush
        Dim underlineOffset As Single
        Dim underlinePen As Pen
        Dim underlineStart, underlineEnd, underlineY As Single
        Dim breakPoint1 As Integer
        Dim beforeLabel As String
        Dim breakPoint2 As Integer
        Dim fitFont As Font
        Dim fitSize As Single
        Dim fitWidth, breakPoint3 As Integer
        Dim underlineFont As Font
        Dim ruleNumber As String
        Dim ruleFontSize As Single
        Dim breakPoint4, labelWidth As Integer
        Dim ruleFitFont As Font
        Dim fitLabelWidth, fitNumberWidth, selectedColX, breakPoint5 As Integer
        Dim afterLabel As String
        Dim extendedY, breakPoint6, breakPoint7 As Integer
        Dim afterFitFont As Font
        Dim afterFitSize As Single
        Dim afterFitWidth, breakPoint8 As Integer
        Dim afterUnderlineFont As Font
        Dim afterRuleNumber As String
        Dim afterRuleFontSize As Single
        Dim afterLabelWidth As Integer
        Dim afterRuleFitFont As Font
        Dim afterFitLabelWidth, afterFitNumberWidth As Integer
        Dim iconSize As Single
        Dim noteLength As Integer
        Dim imageSize, noneIconSize, thumbSize As Single
        Dim boxSize As Integer
        Dim boxBrush As SolidBrush
        Dim shadowColor As Color
        Dim blinkBrush As SolidBrush
        Dim blinkOn As Boolean
        Dim outlineBrush, markBrush As SolidBrush
        Dim markX, markY As Single
        Dim checkMark As String
        Dim crossMargin As Integer
        Dim penWidth As Single
        Dim crossExtend As Integer
        Dim halfBox As Single
        Dim statusFont As Font
        Dim statusSize As SizeF
        Dim timestampText, statusText As String
        Dim createdAt, updatedAt As Date
        Dim breakPoint9 As Integer
        Dim clearBrush As SolidBrush
        Dim stampFont As Font
        Dim stampSize As SizeF
        Dim stampX As Single
        Dim hoursUntil, daysUntil, hoursUntil2, secondsUntil As Long
        Dim lineGap, lineOffset As Single
        Dim lineCounter, circleX As Integer
        Dim circleBrush As SolidBrush
        Dim circleShift As Integer
        Dim blueShift As Single
        Dim linePen As Pen
        Dim rangeTop, rangeBottom As Single
        Dim hintText As String
        Dim hintFont As Font
        Dim hintSize As SizeF
        Dim pointerX, pointerTargetX, pointerY, pointerTargetY, breakPoint10 As Integer
        Dim thumbColor, trackColor As Color
        Dim barWidth, barX, thumbTop, thumbBottom As Integer
        Dim borderColor As Color
        Dim borderWidth, borderHeight, imageHeight, imageWidth, drawCount, areaWidth, areaHeight, imageLeft, imageTop, drawIndex As Integer

        '各行の描画
        For line = startLine To 0 + visibleRows + 1 + 1
            ' WindowBoundsList maps a display position to an entry: its HeightValue is the index
            ' into SelectedEntries, so the display order can differ from storage order.
            entryPos = line + firstIndex
            ' In double-row mode the selected row's second line occupies the next line, so the
            ' entry that would sit there is not drawn in this paint.
            If selectedLine + 1 = line And isDoubleRow Then
                Continue For
            End If
            ' Positions outside the entry list are skipped; the early length check keeps
            ' WindowBoundsList valid for the same range.
            If entryPos <= AppState.SelectedEntries.Length - 1 And entryPos >= 0 Then
                entryIndex = AppState.WindowBoundsList(entryPos).HeightValue
                hoverEntry = -100
                rowY = line * rowHeight + Int(firstIndex / rowHeight) * 0 - scrollRemainder
                colX = 0
                ' Text colors are settled by later checks overriding earlier ones: black by
                ' default, gray note or shortcut for invisible or disabled entries, light gray for
                ' non-hidden entries, red for startup entries, green for active switch entries and
                ' blue when AppState.IsBusy.
                textBrush = New SolidBrush(Color.Black)
                noteBrush = New SolidBrush(Color.Black)
                shortcutBrush = New SolidBrush(Color.Black)
                If Not AppState.SelectedEntries(entryIndex).IsVisible Then
                    noteBrush = New SolidBrush(Color.Gray)
                End If
                If Not AppState.SelectedEntries(entryIndex).IsEnabled Then
                    shortcutBrush = New SolidBrush(Color.Gray)
                End If
                If Not AppState.SelectedEntries(entryIndex).IsHiddenEntry Then
                    textBrush = New SolidBrush(Color.LightGray)
                    noteBrush = textBrush
                    shortcutBrush = textBrush
                End If
                If AppState.SelectedEntries(entryIndex).IsStartup Then
                    textBrush = New SolidBrush(Color.Red)
                    noteBrush = textBrush
                    shortcutBrush = textBrush
                End If
                spareFlag = False
                If AppState.SelectedEntries(entryIndex).IsSwitch AndAlso Not AppState.SelectedEntries(entryIndex).IsArchived Then
                    textBrush = New SolidBrush(Color.Green)
                    noteBrush = textBrush
                    shortcutBrush = textBrush
                    If AppState.IsBusy Then
                        textBrush = New SolidBrush(Color.Blue)
                        noteBrush = textBrush
                        shortcutBrush = textBrush
                    End If
                End If
                markHeight = 9
                selectedEntry = -1

                '選択行
                If entryIndex = AppState.SelectedRow Then
                    ' The selected row records its line, marks itself visible and remembers
                    ' selectedLine so the following line can be skipped in double-row mode.
                    _anchorIndex = line
                    selectedEntry = entryIndex
                    _isSelectedRowVisible = True
                    selectedLine = line
                    ' ScaleFactor cancels out, so the highlight is GridSize tall, doubled when the
                    ' row spans two lines.
                    selectHeight = AppState.GridSize * ScaleFactor / ScaleFactor
                    If isDoubleRow Then
                        selectHeight *= 2
                    End If
                    ' Hidden entries get a blue highlight and others gray; with _isRedrawing a red
                    ' block also covers the check column, and markHeight grows to the full
                    ' highlight so the number column fill later spans it.
                    If AppState.SelectedEntries(entryIndex).IsHiddenEntry Then
                        rowBackBrush = Brushes.Blue
                        eventArgs.Graphics.FillRectangle(rowBackBrush, colX, rowY, PictureBoxRec.Width, selectHeight)
                        textBrush = New SolidBrush(Color.White)
                        If _isRedrawing Then
                            markHeight = selectHeight
                            redBrush = New SolidBrush(Color.Red)
                            eventArgs.Graphics.FillRectangle(redBrush, 0, rowY, checkWidth, selectHeight)
                        End If
                    Else
                        rowBackBrush = Brushes.Gray
                        eventArgs.Graphics.FillRectangle(rowBackBrush, colX, rowY, PictureBoxRec.Width, selectHeight)
                        textBrush = New SolidBrush(Color.White)
                    End If
                    noteBrush = textBrush
                    shortcutBrush = textBrush
                    ' On the highlight, active switch entries use lime, or cyan while busy, in
                    ' place of green and blue so they stay readable on the dark background.
                    If AppState.SelectedEntries(entryIndex).IsSwitch AndAlso Not AppState.SelectedEntries(entryIndex).IsArchived Then
                        textBrush = New SolidBrush(Color.Lime)
                        If AppState.IsBusy Then
                            textBrush = New SolidBrush(Color.Cyan)
                        End If
                        noteBrush = textBrush
                        shortcutBrush = textBrush
                    End If
                    ' The neighbor is the entry at the previous position, or the next one when the
                    ' selected row is first, or the entry itself when it is alone; the
                    ' out-of-range index exceptions drive this choice, and the result goes to
                    ' _loadStep.
                    Try
                        neighborIndex = AppState.WindowBoundsList(entryPos - 1).HeightValue
                    Catch ex As Exception
                        Try
                            neighborIndex = AppState.WindowBoundsList(entryPos + 1).HeightValue
                        Catch ex2 As Exception
                            neighborIndex = entryIndex
                        End Try
                    End Try
                    _loadStep = neighborIndex
                End If

                isAfterStartup = False
                isSkipHover = False
                rowFont = New Font(BaseFont.Name, fontSize)
                italicFont = New Font(BaseFont.Name, fontSize, FontStyle.Italic)
                ' AlphaLevel indexes ScheduleModeNames to pick the mode label; the mode font
                ' starts as a copy of the row font and only the date mode changes it.
                modeText = AppState.ScheduleModeNames(AppState.SelectedEntries(entryIndex).AlphaLevel)
                modeFont = CType(rowFont.Clone(), Font)

                '日付指定
                If modeText = "指定日" Then
                    monthValue = AppState.SelectedEntries(entryIndex).Position
                    dayValue = AppState.SelectedEntries(entryIndex).RunDuration
                    If monthValue = 0 Then
                        modeText = "毎月/"
                    Else
                        modeText = monthValue & "/"
                    End If
                    If dayValue = 0 Then
                        modeText &= "毎日"
                    ElseIf dayValue <= 9 Then
                        modeText = modeText & "0" & dayValue
                    Else
                        modeText &= dayValue
                    End If
                    If modeText = "毎月/毎日" Then
                        modeText = "毎月/日"
                    End If
                    If Not (monthValue = 0) And Not (dayValue = 0) Then
                        ' The weekday comes from CreatedAt, except that a CreatedAt in year 1 is
                        ' moved into the current year at the stored month and day, keeping its
                        ' time of day, before formatting.
                        weekdayText = Format(AppState.SelectedEntries(entryIndex).CreatedAt, "ddd")
                        If AppState.SelectedEntries(entryIndex).CreatedAt.Year = 1 Then
                            targetDate = AppState.SelectedEntries(entryIndex).CreatedAt
                            targetDate = DateAdd(DateInterval.Year, Now.Year - 1, targetDate)
                            targetDate = DateAdd(DateInterval.Month, monthValue - 1, targetDate)
                            targetDate = DateAdd(DateInterval.Day, dayValue - 1, targetDate)
                            weekdayText = Format(targetDate, "ddd")
                        End If
                        ' The abbreviated weekday is cut to its first character to keep the mode
                        ' column narrow.
                        If Len(weekdayText) >= 2 Then
                            weekdayText = Mid(weekdayText, 1, 1)
                        End If
                        modeText &= weekdayText
                        ' A weekday suffix or an every-month label switches to the smaller font; a
                        ' month with an every-day label keeps the row size.
                        modeFont = New Font(BaseFont.Name, smallFontSize)
                    ElseIf monthValue = 0 Then
                        modeFont = New Font(BaseFont.Name, smallFontSize)
                    Else
                        modeFont = New Font(BaseFont.Name, fontSize)
                    End If
                End If

                ' Builds hh:mm:ss from UsageCount, Rank and SortIndex, each padded by taking the
                ' last two characters: 7, 5 and 0 give "07:05:00", while 123 would show as "23".
                timeText = Strings.Right("00" & AppState.SelectedEntries(entryIndex).UsageCount, 2) & ":" & Strings.Right("00" & AppState.SelectedEntries(entryIndex).Rank, 2) & ":" & Strings.Right("00" & AppState.SelectedEntries(entryIndex).SortIndex, 2)
                ' With display overrides on, non-empty SourcePath and TargetPath replace the mode
                ' and time texts, and the AlphaLevel branches below may replace the time text
                ' again.
                If AppState.UseDisplayOverrides Then
                    If AppState.SelectedEntries(entryIndex).SourcePath <> "" Then
                        modeText = AppState.SelectedEntries(entryIndex).SourcePath
                    End If
                    If AppState.SelectedEntries(entryIndex).TargetPath <> "" Then
                        timeText = AppState.SelectedEntries(entryIndex).TargetPath
                    End If
                End If
                noteText = AppState.SelectedEntries(entryIndex).Note
                shortcutText = AppState.SelectedEntries(entryIndex).ShortcutName
                tagText = AppState.SelectedEntries(entryIndex).Tag
                aliasText = AppState.SelectedEntries(entryIndex).Alias
                beforeText = AppState.SelectedEntries(entryIndex).Description
                afterText = AppState.SelectedEntries(entryIndex).Label
                beforeRule = AppState.SelectedEntries(entryIndex).PositionX
                afterRule = AppState.SelectedEntries(entryIndex).PositionY
                hasLinkedRule = False
                ' hasLinkedRule is set when either label is present and its rule has a RetryLimit
                ' above 0; an out-of-range rule index is swallowed and leaves whatever was found
                ' so far.
                If Not (beforeText = "") Or Not (afterText = "") Then
                    Try
                        If beforeText <> "" AndAlso AppState.ScheduleRules(beforeRule).RetryLimit > 0 Then
                            hasLinkedRule = True
                        End If
                        If afterText <> "" AndAlso AppState.ScheduleRules(afterRule).RetryLimit > 0 Then
                            hasLinkedRule = True
                        End If
                    Catch ex As Exception
                    End Try
                End If
                markSize = eventArgs.Graphics.MeasureString("■", rowFont)
                ' Centers the text vertically: GridSize 24 with a measured height of 18 gives 3
                ' pixels of padding.
                paddingY = (AppState.GridSize - markSize.Height) / 2
                isAfterStartup = False

                '起動後
                If AppState.SelectedEntries(entryIndex).AlphaLevel = 0 Then
                    hours = AppState.SelectedEntries(entryIndex).UsageCount
                    minutes = AppState.SelectedEntries(entryIndex).Rank
                    seconds = AppState.SelectedEntries(entryIndex).SortIndex
                    ' While startup tasks are skipped the row is flagged for a pink box and gray
                    ' mark, and a pointer inside the row band selects the skip hint.
                    If SkipStartupTasks Then
                        isAfterStartup = True
                        entryPos = entryPos
                        rowY = rowY
                        rowTop = line * rowHeight - rowHeight
                        rowBottom = line * rowHeight
                        rowTop = rowY
                        rowBottom = rowY + rowHeight
                        If rowTop <= _dragStartY And _dragStartY < rowBottom Then
                            hintKind = "起動後スキップ"
                            hintIndex = entryPos
                            isSkipHover = True
                        End If
                    End If
                    If hours = 0 And minutes = 0 Then
                        timeText = seconds & "秒後"
                    ElseIf minutes = 0 Then
                        timeText = AppState.SelectedEntries(entryIndex).UsageCount & "時間後"
                    Else
                        timeText = (AppState.SelectedEntries(entryIndex).UsageCount * 60 + AppState.SelectedEntries(entryIndex).Rank) & "分後"
                    End If
                End If
                ' AlphaLevel 13 uses hours or total minutes only, so 0 h 0 m reads "0時間後".
                If AppState.SelectedEntries(entryIndex).AlphaLevel = 13 Then
                    laterHours = AppState.SelectedEntries(entryIndex).UsageCount
                    laterMinutes = AppState.SelectedEntries(entryIndex).Rank
                    laterSeconds = AppState.SelectedEntries(entryIndex).SortIndex
                    If laterMinutes = 0 Then
                        timeText = AppState.SelectedEntries(entryIndex).UsageCount & "時間後"
                    Else
                        timeText = (AppState.SelectedEntries(entryIndex).UsageCount * 60 + AppState.SelectedEntries(entryIndex).Rank) & "分後"
                    End If
                End If
                ' AlphaLevel 1 counts before the time: seconds when the minute field is 0,
                ' otherwise minutes alone.
                If AppState.SelectedEntries(entryIndex).AlphaLevel = 1 Then
                    beforeMinutes = AppState.SelectedEntries(entryIndex).Rank
                    If beforeMinutes = 0 Then
                        timeText = AppState.SelectedEntries(entryIndex).SortIndex & "秒前"
                    Else
                        timeText = AppState.SelectedEntries(entryIndex).Rank & "分前"
                    End If
                End If
                ' AlphaLevel 11 shows total seconds: 2 minutes and 5 seconds give "125秒後".
                If AppState.SelectedEntries(entryIndex).AlphaLevel = 11 Then
                    waitMinutes = AppState.SelectedEntries(entryIndex).Rank
                    waitSeconds = AppState.SelectedEntries(entryIndex).SortIndex
                    timeText = (waitMinutes * 60 + waitSeconds) & "秒後"
                End If
                If AppState.IsCounting Then
                    noteText = CStr(AppState.SelectedEntries(entryIndex).CreatedAt)
                End If
                ' Copies the selected entry's final display texts, after overrides and AlphaLevel
                ' rewrites, into AppState fields for use outside the list.
                If entryIndex = AppState.SelectedRow Then
                    AppState.LogFileName = modeText & " " & timeText
                    AppState.TemplateName = noteText
                    AppState.FilterText = shortcutText
                    AppState.NoteText = tagText
                    AppState.SearchText = aliasText
                End If
                rowY += 3
                rowY -= 3
                rowY += paddingY

                '番号
                If entryIndex = AppState.SelectedRow AndAlso _isRedrawing Then
                    execBrush = New SolidBrush(Color.Red)
                    eventArgs.Graphics.FillRectangle(execBrush, 0, rowY - paddingY, checkWidth, markHeight)
                    execBrush = New SolidBrush(Color.Yellow)
                    eventArgs.Graphics.DrawString("実行", rowFont, execBrush, 0, rowY)
                Else
                    colX = 0
                    ' The shown number is the display position plus AppState.Step, so a Step of 1
                    ' numbers the first row 1.
                    eventArgs.Graphics.DrawString(CStr(entryPos + AppState.Step), rowFont, textBrush, colX, rowY)
                End If
                ' The mode column starts after both the number and check widths, and the note
                ' column 20 scaled pixels past the time column.
                colX += numberWidth
                colX += checkWidth
                eventArgs.Graphics.DrawString(modeText, modeFont, textBrush, colX, rowY)
                colX += modeWidth
                eventArgs.Graphics.DrawString(timeText, rowFont, textBrush, colX, rowY)
                colX += timeWidth + 20 * ScaleFactor * _dpiScale

                '実行予定の下線
                If (_tickCount <= 30 AndAlso AppState.SelectedEntries(entryIndex).AlphaLevel = 13 AndAlso AppState.SelectedEntries(entryIndex).UpdatedAt = AppState.StartedAt AndAlso AppState.SelectedEntries(entryIndex).UpdatedAt >= _lastCheckTime) OrElse (AppState.SelectedEntries(entryIndex).IsSwitch AndAlso Not AppState.SelectedEntries(entryIndex).IsArchived AndAlso AppState.SelectedEntries(entryIndex).UpdatedAt >= Now) Then
                    underlineOffset = AppState.GridSize * ScaleFactor / ScaleFactor
                    ' The line sits 3.5 scaled pixels above the row's bottom edge, in white on the
                    ' selected row and green elsewhere.
                    underlineY = line * rowHeight + Int(firstIndex / rowHeight) * 0 - scrollRemainder - 3.5 * ScaleFactor
                    underlineStart = numberWidth + checkWidth
                    underlineEnd = numberWidth + checkWidth + modeWidth + timeWidth - 25 * ScaleFactor
                    underlinePen = New Pen(Color.Green)
                    If entryIndex = AppState.SelectedRow Then
                        underlinePen = New Pen(Color.White)
                    End If
                    eventArgs.Graphics.DrawLine(underlinePen, underlineStart, underlineY + underlineOffset, underlineEnd, underlineY + underlineOffset)
                End If

                ' In history mode the note is not drawn because a timestamp and status are painted
                ' into this area later in the row.
                If Not (_showHistory Or AppState.IsRepeating) Then
                    eventArgs.Graphics.DrawString(noteText, rowFont, noteBrush, colX, rowY)
                End If
                colX += noteWidth + 20 * ScaleFactor * _dpiScale
                eventArgs.Graphics.DrawString(shortcutText, rowFont, shortcutBrush, colX, rowY)
                rowYInt = CInt(rowY)
                ' With _showFileSize on, the file size replaces the before and after columns and
                ' no column x fields are updated.
                If _showFileSize Then
                    colX += shortcutWidth
                    eventArgs.Graphics.DrawString(CStr(AppState.SelectedEntries(entryIndex).FileSize), rowFont, textBrush, colX, rowY)
                Else
                    colXInt = CInt(colX)
                    textY = CInt(rowY)

                    '前
                    If beforeText = "" Or Not _pendingSave Then
                        If isDoubleRow And line >= 0 Then
                            ' Recomputes the before column x as number + check + mode + 20 scaled,
                            ' the same x the second-line text uses, so later code can locate it.
                            _beforeColumnX = CInt(colX - (noteWidth + shortcutWidth + 20 * ScaleFactor * _dpiScale + timeWidth) + shortcutWidth)
                        End If
                        If isDoubleRow And entryIndex = AppState.SelectedRow Then
                            colX -= noteWidth + shortcutWidth + 20 * ScaleFactor * _dpiScale + timeWidth
                            textY = CInt(rowY + rowHeight)
                        End If
                        line = line
                        colX += shortcutWidth
                        eventArgs.Graphics.DrawString(tagText, rowFont, textBrush, colX, textY)
                        If isDoubleRow And line >= 0 Then
                            breakPoint1 = 0
                        End If
                    Else
                        If isDoubleRow And entryIndex = AppState.SelectedRow Then
                            colX -= noteWidth + shortcutWidth + 20 * ScaleFactor * _dpiScale + timeWidth
                            textY = CInt(rowY + rowHeight)
                        End If
                        ' The "_*" form marks labels whose own or partner rule has retries, as
                        ' found above.
                        beforeLabel = "前 *" & beforeText
                        If hasLinkedRule Then
                            beforeLabel = "前 _*" & beforeText
                        End If
                        ' Without retries on the rule, labels under 7 characters use the italic
                        ' font unchanged; longer ones shrink 1 point at a time until the label
                        ' fits beforeWidth.
                        If Not AppState.ScheduleRules(beforeRule).RetryLimit > 0 Then
                            If Len(beforeText) < 7 Then
                                colX += shortcutWidth
                                eventArgs.Graphics.DrawString(beforeLabel, italicFont, textBrush, colX, textY)
                                If isDoubleRow Then
                                    _beforeColumnX = CInt(colX)
                                End If
                                If isDoubleRow Then
                                    breakPoint2 = 0
                                End If
                            Else
                                fitSize = italicFont.Size - 1 + 1
                                Do
                                    fitFont = New Font(italicFont.Name, fitSize, FontStyle.Italic)
                                    fitWidth = CInt(eventArgs.Graphics.MeasureString(beforeLabel, fitFont).Width)
                                    If fitWidth <= beforeWidth Then
                                        Exit Do
                                    End If
                                    fitSize -= 1
                                Loop
                                colX += shortcutWidth
                                eventArgs.Graphics.DrawString(beforeLabel, fitFont, textBrush, colX, textY)
                                If isDoubleRow And line >= 0 Then
                                    _beforeColumnX = CInt(colX)
                                End If
                                If isDoubleRow And line >= 0 Then
                                    breakPoint3 = 0
                                End If
                            End If
                        Else
                            ' With retries the rule number, one more than its index, follows the
                            ' label in underlined type. Labels under 5 characters keep the italic
                            ' size; longer ones shrink label and number together until their
                            ' combined width fits beforeWidth.
                            ruleNumber = (beforeRule + 1).ToString()
                            ruleFontSize = italicFont.Size - 1 + 1
                            underlineFont = New Font(italicFont.Name, ruleFontSize, FontStyle.Underline)
                            If Len(beforeText) < 5 Then
                                colX += shortcutWidth
                                eventArgs.Graphics.DrawString(beforeLabel, italicFont, textBrush, colX, textY)
                                If isDoubleRow Then
                                    _beforeColumnX = CInt(colX)
                                End If
                                If isDoubleRow Then
                                    breakPoint4 = 0
                                End If
                                If AppState.ScheduleRules(beforeRule).RetryLimit > 0 Then
                                    labelWidth = CInt(eventArgs.Graphics.MeasureString(beforeLabel, italicFont).Width)
                                    eventArgs.Graphics.DrawString(ruleNumber, underlineFont, textBrush, colX + labelWidth, textY)
                                End If
                            Else
                                Do
                                    ruleFitFont = New Font(italicFont.Name, ruleFontSize, FontStyle.Italic)
                                    underlineFont = New Font(italicFont.Name, ruleFontSize, FontStyle.Underline)
                                    fitLabelWidth = CInt(eventArgs.Graphics.MeasureString(beforeLabel, ruleFitFont).Width)
                                    fitNumberWidth = CInt(eventArgs.Graphics.MeasureString(ruleNumber, underlineFont).Width)
                                    If fitLabelWidth + fitNumberWidth <= beforeWidth Then
                                        Exit Do
                                    End If
                                    ruleFontSize -= 1
                                Loop
                                colX += shortcutWidth
                                eventArgs.Graphics.DrawString(beforeLabel, ruleFitFont, textBrush, colX, textY)
                                _beforeColumnX = CInt(colX)
                                If AppState.ScheduleRules(beforeRule).RetryLimit > 0 Then
                                    eventArgs.Graphics.DrawString(ruleNumber, underlineFont, textBrush, colX + fitLabelWidth, textY)
                                End If
                            End If
                        End If
                    End If
                    ' selectedEntry is set only on the selected row, so _selectedColumnX records
                    ' the before column x for that row alone.
                    If entryIndex = selectedEntry Then
                        selectedColX = 0 + colXInt
                        _selectedColumnX = CInt(colX)
                    End If

                    '後
                    If afterText = "" Or Not _pendingSave Then
                        If isDoubleRow And entryIndex = AppState.SelectedRow Then
                            textY = CInt(rowY + rowHeight)
                        End If
                        colX += beforeWidth
                        eventArgs.Graphics.DrawString(aliasText, rowFont, textBrush, colX, textY)
                        If isDoubleRow Then
                            _afterColumnX = _beforeColumnX + beforeWidth
                        End If
                        If isDoubleRow Then
                            breakPoint5 = 0
                        End If
                    Else
                        If isDoubleRow And entryIndex = AppState.SelectedRow Then
                            extendedY = 0 + selectedEntry + PictureBoxRec.Height
                        End If
                        rowYInt = rowYInt
                        If isDoubleRow And entryIndex = AppState.SelectedRow Then
                            textY = CInt(rowY + rowHeight)
                        End If
                        afterLabel = "後 *" & afterText
                        If hasLinkedRule Then
                            afterLabel = "後 _*" & afterText
                        End If
                        If Not AppState.ScheduleRules(afterRule).RetryLimit > 0 Then
                            colX += beforeWidth
                            eventArgs.Graphics.DrawString(afterLabel, italicFont, textBrush, colX, textY)
                            If isDoubleRow Then
                                _afterColumnX = _beforeColumnX + beforeWidth
                            End If
                            If isDoubleRow Then
                                breakPoint6 = 0
                            End If
                        ElseIf Not AppState.ScheduleRules(afterRule).RetryLimit > 0 Then
                            If Len(afterText) < 7 Then
                                colX += beforeWidth
                                eventArgs.Graphics.DrawString(afterLabel, italicFont, textBrush, colX, textY)
                                If isDoubleRow Then
                                    _afterColumnX = _beforeColumnX + beforeWidth
                                End If
                                If isDoubleRow Then
                                    breakPoint7 = 0
                                End If
                            Else
                                afterFitSize = italicFont.Size - 1 + 1
                                Do
                                    afterFitFont = New Font(italicFont.Name, afterFitSize, FontStyle.Italic)
                                    afterFitWidth = CInt(eventArgs.Graphics.MeasureString(afterLabel, afterFitFont).Width)
                                    If afterFitWidth <= afterWidth Then
                                        Exit Do
                                    End If
                                    afterFitSize -= 1
                                Loop
                                colX += beforeWidth
                                eventArgs.Graphics.DrawString(afterLabel, afterFitFont, textBrush, colX, textY)
                                If isDoubleRow Then
                                    _afterColumnX = _beforeColumnX + beforeWidth
                                End If
                                If isDoubleRow Then
                                    breakPoint8 = 0
                                End If
                            End If
                        Else
                            ' As in the before column, the number is one more than the rule index
                            ' and shrinks with the label until both fit afterWidth.
                            afterRuleNumber = (afterRule + 1).ToString()
                            afterRuleFontSize = italicFont.Size - 1 + 1
                            afterUnderlineFont = New Font(italicFont.Name, afterRuleFontSize, FontStyle.Underline)
                            If Len(afterText) < 5 Then
                                colX += beforeWidth
                                eventArgs.Graphics.DrawString(afterLabel, italicFont, textBrush, colX, textY)
                                If isDoubleRow Then
                                    _afterColumnX = _beforeColumnX + beforeWidth
                                End If
                                If AppState.ScheduleRules(afterRule).RetryLimit > 0 Then
                                    afterLabelWidth = CInt(eventArgs.Graphics.MeasureString(afterLabel, italicFont).Width)
                                    eventArgs.Graphics.DrawString(afterRuleNumber, afterUnderlineFont, textBrush, colX + afterLabelWidth, textY)
                                End If
                            Else
                                Do
                                    afterRuleFitFont = New Font(italicFont.Name, afterRuleFontSize, FontStyle.Italic)
                                    afterUnderlineFont = New Font(italicFont.Name, afterRuleFontSize, FontStyle.Underline)
                                    afterFitLabelWidth = CInt(eventArgs.Graphics.MeasureString(afterLabel, afterRuleFitFont).Width)
                                    afterFitNumberWidth = CInt(eventArgs.Graphics.MeasureString(afterRuleNumber, afterUnderlineFont).Width)
                                    If afterFitLabelWidth + afterFitNumberWidth <= afterWidth Then
                                        Exit Do
                                    End If
                                    afterRuleFontSize -= 1
                                Loop
                                colX += beforeWidth
                                eventArgs.Graphics.DrawString(afterLabel, afterRuleFitFont, textBrush, colX, textY)
                                If isDoubleRow Then
                                    _afterColumnX = _beforeColumnX + beforeWidth
                                End If
                                If AppState.ScheduleRules(afterRule).RetryLimit > 0 Then
                                    eventArgs.Graphics.DrawString(afterRuleNumber, afterUnderlineFont, textBrush, colX + afterFitLabelWidth, textY)
                                End If
                            End If
                        End If
                    End If
                End If
                rowY += 3
                rowY -= 3

                'EXE / フォルダのアイコン
                If AppState.SelectedEntries(entryIndex).Arguments <> "" AndAlso noteText <> "タスクマネージャ" Then
                    noteLength = Len(noteText)
                    If Not (noteLength >= 9 AndAlso Mid(noteText, 1, 9).ToLower() = "半透明viewer") Then
                        colX = iconX
                        iconSize = 17 * ScaleFactor * _dpiScale
                        If AppState.SelectedEntries(entryIndex).IsPinned Then
                            eventArgs.Graphics.DrawImage(AppState.ExeIcon, colX, rowY, iconSize, iconSize)
                        Else
                            eventArgs.Graphics.DrawImage(AppState.FolderIcon, colX, rowY, iconSize, iconSize)
                        End If
                    End If
                End If

                ' An entry image wider than 4 pixels is drawn at imageX unless history mode is on
                ' or the note is "なし" while alias or tag is set or the shortcut is not "なし";
                ' _iconColumnX records where it went.
                If AppState.SelectedEntries(entryIndex).IconImage.Width > 4 Then
                    colX = imageX
                    If Not (_showHistory Or AppState.IsRepeating) Then
                        If Not (AppState.SelectedEntries(entryIndex).Note = "なし" AndAlso (Not (AppState.SelectedEntries(entryIndex).Alias = "") Or Not (AppState.SelectedEntries(entryIndex).Tag = "") Or Not (AppState.SelectedEntries(entryIndex).ShortcutName = "なし"))) Then
                            imageSize = 17 * ScaleFactor * _dpiScale
                            _iconColumnX = CInt(colX)
                            eventArgs.Graphics.DrawImage(AppState.SelectedEntries(entryIndex).IconImage, colX, rowY, imageSize, imageSize)
                        End If
                    End If
                End If

                ' With no shortcut, alias, tag or note the placeholder icon goes in the thumbnail
                ' column. Otherwise the second test holds only when ShortcutName is not "なし", so a
                ' thumbnail appears only then, and only if wider than 4 pixels.
                If AppState.SelectedEntries(entryIndex).ShortcutName = "なし" AndAlso (AppState.SelectedEntries(entryIndex).Alias = "" And AppState.SelectedEntries(entryIndex).Tag = "" And AppState.SelectedEntries(entryIndex).Note = "なし") Then
                    noneIconSize = 17 * ScaleFactor * _dpiScale
                    colX = thumbX
                    eventArgs.Graphics.DrawImage(AppState.NoneIcon, colX, rowY, noneIconSize, noneIconSize)
                    _thumbnailColumnX = CInt(colX)
                ElseIf Not ((Not (AppState.SelectedEntries(entryIndex).Alias = "") Or Not (AppState.SelectedEntries(entryIndex).Tag = "") Or Not (AppState.SelectedEntries(entryIndex).Note = "なし")) AndAlso AppState.SelectedEntries(entryIndex).ShortcutName = "なし") Then
                    If AppState.SelectedEntries(entryIndex).ThumbnailImage.Width > 4 Then
                        thumbSize = 17 * ScaleFactor * _dpiScale
                        colX = thumbX
                        eventArgs.Graphics.DrawImage(AppState.SelectedEntries(entryIndex).ThumbnailImage, colX, rowY, thumbSize, thumbSize)
                        _thumbnailColumnX = CInt(colX)
                    End If
                End If

                'チェックボックス
                colX = checkWidth
                ' The checkbox sits at the check column x one pixel down: white normally, light
                ' gray while the warning is shown, light pink for skipped startup rows, with a
                ' translucent inner shadow and a gray outline.
                rowY += 1
                boxSize = CInt(15 * ScaleFactor * _dpiScale)
                boxBrush = New SolidBrush(Color.White)
                If AppState.IsWarningShown Then
                    boxBrush = New SolidBrush(Color.LightGray)
                ElseIf isAfterStartup Then
                    boxBrush = New SolidBrush(Color.LightPink)
                End If
                eventArgs.Graphics.FillRectangle(boxBrush, colX, rowY, boxSize, boxSize)
                shadowColor = Color.FromArgb(30, 80, 80, 80)
                eventArgs.Graphics.DrawRectangle(New Pen(shadowColor, 3), colX + 1, rowY + 1, boxSize - 2, boxSize - 2)
                eventArgs.Graphics.DrawRectangle(New Pen(shadowColor, 1), colX + 1, rowY + 1, boxSize - 2, boxSize - 2)
                eventArgs.Graphics.DrawRectangle(New Pen(shadowColor, 1), colX + 1, rowY + 1, boxSize - 2, boxSize - 2)
                eventArgs.Graphics.DrawRectangle(Pens.Gray, colX, rowY, boxSize, boxSize)

                ' With the end handle hit, every drawn row becomes the hint target and the last
                ' one wins. Otherwise only a row whose box contains the pointer does, getting a
                ' red frame and a hint kind from its flags.
                If AppState.IsGridVisible Then
                    If _isEndHandleHit Then
                        If Not dragFlag And AppState.HoverIndex = 0 Then
                            hoverEntry = entryIndex
                            isHintTarget = True
                            hintKind = "番号上"
                        End If
                    ElseIf _isSelectionDirty AndAlso (Not dragFlag And AppState.HoverIndex = 0) AndAlso (colX <= _dragStartX And _dragStartX <= colX + boxSize) AndAlso (rowY <= _dragStartY And _dragStartY <= rowY + boxSize) Then
                        hoverEntry = entryIndex
                        isHintTarget = True
                        ' The skip hint wins once any row has set it; AlphaLevel 14 then overrides
                        ' whatever kind was chosen.
                        If isSkipHover Then
                            hintKind = "起動後スキップ"
                        ElseIf hintKind <> "起動後スキップ" Then
                            If AppState.SelectedEntries(entryIndex).IsDefault Then
                                hintKind = "チェック"
                                If AppState.SelectedEntries(entryIndex).IsArchived Then
                                    hintKind = "優先停止"
                                End If
                            Else
                                hintKind = "チェックなし"
                            End If
                        End If
                        If AppState.SelectedEntries(entryIndex).AlphaLevel = 14 Then
                            hintKind = "使わず"
                        End If
                        hintIndex = entryPos
                        eventArgs.Graphics.DrawRectangle(New Pen(Color.Red, 3), colX - 3, rowY - 3, boxSize + 6, boxSize + 6)
                    End If
                End If

                '点滅
                If AppState.IsChanged AndAlso AppState.RepeatLimit = 19 Then
                    blinkBrush = New SolidBrush(Color.FromArgb(100, 255, 0, 0))
                    Static blinkPhase As Integer = 0
                    blinkOn = False
                    If line = 0 Then
                        blinkPhase = (blinkPhase + 1) Mod 16
                    End If
                    If blinkPhase > 8 Then
                        blinkOn = True
                    End If
                    If line Mod 2 = 0 Then
                        blinkOn = Not blinkOn
                    End If
                    If blinkOn Then
                        blinkBrush = New SolidBrush(Color.FromArgb(150, 255, 155, 0))
                    End If
                    eventArgs.Graphics.FillRectangle(blinkBrush, colX, rowY, boxSize, boxSize)
                End If

                ' A check mark appears only for hidden, default entries not at AlphaLevel 14:
                ' green normally, light gray when skipped or archived (dark gray with the warning)
                ' and gray with the warning alone.
                If AppState.SelectedEntries(entryIndex).IsHiddenEntry AndAlso AppState.SelectedEntries(entryIndex).AlphaLevel <> 14 Then
                    If AppState.SelectedEntries(entryIndex).IsDefault Then
                        checkMark = "✔"
                        outlineBrush = New SolidBrush(Color.GhostWhite)
                        markX = colX + -2.0 * ScaleFactor * _dpiScale
                        markY = rowY - 2.0 * ScaleFactor * _dpiScale
                        markBrush = New SolidBrush(Color.Green)
                        If isAfterStartup Then
                            markBrush = New SolidBrush(Color.LightGray)
                        ElseIf AppState.SelectedEntries(entryIndex).IsArchived Then
                            markBrush = New SolidBrush(Color.LightGray)
                            If AppState.IsWarningShown Then
                                markBrush = New SolidBrush(Color.DarkGray)
                            End If
                        ElseIf AppState.IsWarningShown Then
                            markBrush = New SolidBrush(Color.Gray)
                        End If
                        ' Grayed marks and the selected row get four ghost-white copies offset by
                        ' one pixel behind the mark so it stays readable on any background.
                        If isAfterStartup OrElse AppState.SelectedEntries(entryIndex).IsArchived OrElse AppState.IsWarningShown OrElse entryIndex = AppState.SelectedRow Then
                            eventArgs.Graphics.DrawString(checkMark, New Font(BaseFont.Name, _checkFontSize), outlineBrush, markX - 1, markY + 0)
                            eventArgs.Graphics.DrawString(checkMark, New Font(BaseFont.Name, _checkFontSize), outlineBrush, markX + 1, markY + 0)
                            eventArgs.Graphics.DrawString(checkMark, New Font(BaseFont.Name, _checkFontSize), outlineBrush, markX + 0, markY - 1)
                            eventArgs.Graphics.DrawString(checkMark, New Font(BaseFont.Name, _checkFontSize), outlineBrush, markX + 0, markY + 1)
                        End If
                        eventArgs.Graphics.DrawString(checkMark, New Font(BaseFont.Name, _checkFontSize), markBrush, markX, markY)
                    End If
                Else
                    ' Other entries get a red cross. On the selected row with CounterValue above 0
                    ' the cross grows 7 pixels past the box with a white halo, and that extension
                    ' also applies to the plain cross or orange bar drawn next.
                    crossMargin = 3
                    crossExtend = 0
                    penWidth = 2 * ScaleFactor * _dpiScale
                    If entryIndex = AppState.SelectedRow Then
                        eventArgs.Graphics.DrawRectangle(Pens.LightGray, colX, rowY, boxSize, boxSize)
                        If AppState.CounterValue > 0 Then
                            crossExtend = 7
                            eventArgs.Graphics.DrawLine(New Pen(Color.White, penWidth + 2), colX + crossMargin - crossExtend, rowY + crossMargin - crossExtend, colX + boxSize - crossMargin - crossMargin + 2 + crossExtend, rowY + boxSize - crossMargin - crossMargin + 2 + crossExtend)
                            eventArgs.Graphics.DrawLine(New Pen(Color.White, penWidth + 2), colX + boxSize - crossMargin - crossMargin + 2 + crossExtend, rowY + crossMargin - crossExtend, colX + crossMargin - crossExtend, rowY + boxSize - crossMargin - crossMargin + 2 + crossExtend)
                            eventArgs.Graphics.DrawLine(New Pen(Color.Red, penWidth), colX + crossMargin - crossExtend, rowY + crossMargin - crossExtend, colX + boxSize - crossMargin - crossMargin + 2 + crossExtend, rowY + boxSize - crossMargin - crossMargin + 2 + crossExtend)
                            eventArgs.Graphics.DrawLine(New Pen(Color.Red, penWidth), colX + boxSize - crossMargin - crossMargin + 2 + crossExtend, rowY + crossMargin - crossExtend, colX + crossMargin - crossExtend, rowY + boxSize - crossMargin - crossMargin + 2 + crossExtend)
                        End If
                    End If
                    If AppState.SelectedEntries(entryIndex).AlphaLevel = 14 Then
                        halfBox = boxSize / 2
                        eventArgs.Graphics.FillRectangle(New SolidBrush(Color.Orange), colX + crossMargin - crossExtend + 1 - 1, rowY + halfBox, boxSize + crossExtend + 1 - crossMargin - crossMargin, 3 + crossExtend)
                    Else
                        ' With a 15 pixel box, a margin of 3 and no extension, each stroke runs
                        ' from offset 3 to offset 11 on both axes.
                        eventArgs.Graphics.DrawLine(New Pen(Color.Red, penWidth), colX + crossMargin - crossExtend, rowY + crossMargin - crossExtend, colX + boxSize - crossMargin - crossMargin + 2 + crossExtend, rowY + boxSize - crossMargin - crossMargin + 2 + crossExtend)
                        eventArgs.Graphics.DrawLine(New Pen(Color.Red, penWidth), colX + boxSize - crossMargin - crossMargin + 2 + crossExtend, rowY + crossMargin - crossExtend, colX + crossMargin - crossExtend, rowY + boxSize - crossMargin - crossMargin + 2 + crossExtend)
                    End If
                    ' A pointer over a crossed box turns the hint into the cross explanation, or
                    ' the unused-entry one at AlphaLevel 14.
                    If entryIndex = hoverEntry Then
                        hintKind = "バツ"
                        If AppState.SelectedEntries(entryIndex).AlphaLevel = 14 Then
                            hintKind = "使わず"
                        End If
                    End If
                End If

                '実行履歴
                If _showHistory Or AppState.IsRepeating Then
                    If isMarked Then
                        breakPoint9 = 0
                    End If
                    createdAt = AppState.SelectedEntries(entryIndex).CreatedAt
                    updatedAt = AppState.SelectedEntries(entryIndex).UpdatedAt
                    timestampText = ""
                    ' UpdatedAt years of 1, 1000 or 2000 gray the text on rows other than the
                    ' selected one.
                    timestampText = formatTimestamp(updatedAt)
                    If (updatedAt.Year = 1 Or updatedAt.Year = 1000 Or updatedAt.Year = 2000) AndAlso entryIndex <> AppState.SelectedRow Then
                        textBrush = New SolidBrush(Color.Gray)
                    End If
                    stampFont = New Font(BaseFont.Name, fontSize)
                    stampSize = eventArgs.Graphics.MeasureString(timestampText, stampFont)
                    clearBrush = New SolidBrush(Color.White)
                    ' The area behind the timestamp is cleared first, in white or in the selected
                    ' row's highlight color, so the stamp covers whatever the row drew there.
                    If entryIndex = AppState.SelectedRow Then
                        clearBrush = CType(rowBackBrush, SolidBrush)
                    End If
                    stampX = numberWidth + checkWidth + modeWidth + timeWidth
                    eventArgs.Graphics.FillRectangle(clearBrush, stampX, rowY - 1, stampSize.Width, stampSize.Height + 1)
                    statusText = ""
                    ' Status follows the entry's flags and how far away CreatedAt is: a
                    ' non-archived default switch entry 5 hours ahead reads "次実行", a plain entry 3
                    ' days ahead reads "まだまだ" in purple, and anything already past reads "ｽｷｯﾌﾟ"
                    ' in red.
                    If _showHistory Or _showStatus Then
                        If AppState.SelectedEntries(entryIndex).IsDefault Then
                            Dim isDecided As Boolean = False
                            If Not AppState.SelectedEntries(entryIndex).IsArchived Then
                                If AppState.SelectedEntries(entryIndex).IsNormal Then
                                    statusText &= "済"
                                    textBrush = New SolidBrush(Color.Blue)
                                    isDecided = True
                                ElseIf AppState.SelectedEntries(entryIndex).IsSwitch Then
                                    hoursUntil = DateDiff(DateInterval.Hour, Now, AppState.SelectedEntries(entryIndex).CreatedAt)
                                    If hoursUntil < 8 Then
                                        If Not AppState.IsWarningShown Then
                                            statusText &= "次実行"
                                        Else
                                            statusText &= "次予定"
                                        End If
                                        isDecided = True
                                    End If
                                End If
                            End If
                            If Not isDecided Then
                                ' DateDiff counts interval boundaries crossed, so hours and days
                                ' are whole-unit steps rather than rounded spans.
                                daysUntil = DateDiff(DateInterval.Day, Now, AppState.SelectedEntries(entryIndex).CreatedAt)
                                hoursUntil2 = DateDiff(DateInterval.Hour, Now, AppState.SelectedEntries(entryIndex).CreatedAt)
                                secondsUntil = DateDiff(DateInterval.Second, Now, AppState.SelectedEntries(entryIndex).CreatedAt)
                                If secondsUntil <= 0 Then
                                    statusText &= "ｽｷｯﾌﾟ"
                                    textBrush = New SolidBrush(Color.Red)
                                ElseIf AppState.SelectedEntries(entryIndex).IsArchived Then
                                    statusText &= "重複停止"
                                    textBrush = New SolidBrush(Color.Gray)
                                ElseIf hoursUntil2 <= 25 Then
                                    statusText &= "まだ"
                                ElseIf daysUntil <= 6 Then
                                    statusText &= "まだまだ"
                                    textBrush = New SolidBrush(Color.Purple)
                                Else
                                    With AppState.SelectedEntries(entryIndex)
                                        ' These exact field values select the dashed status
                                        ' instead of "ずっと先" for entries more than six days away.
                                        If .Width = 0 And .Height = 0 And .PositionX = 0 And .PositionY = 1 Then
                                            statusText &= "－－－"
                                        Else
                                            statusText &= "ずっと先"
                                            textBrush = New SolidBrush(Color.Purple)
                                        End If
                                    End With
                                End If
                            End If
                        ElseIf AppState.SelectedEntries(entryIndex).IsNormal Then
                            statusText &= "ｽｷｯﾌﾟ"
                        Else
                            statusText &= "."
                        End If
                    End If
                    If isMarked Then
                        statusText &= "*"
                    End If
                    ' The status text starts right after the measured timestamp width on the same
                    ' baseline, in snow white on the selected row.
                    colX = numberWidth + checkWidth + modeWidth + timeWidth
                    If entryIndex = AppState.SelectedRow Then
                        textBrush = New SolidBrush(Color.Snow)
                    End If
                    statusFont = New Font(BaseFont.Name, fontSize)
                    statusSize = eventArgs.Graphics.MeasureString(timestampText, statusFont)
                    eventArgs.Graphics.DrawString(timestampText, statusFont, textBrush, colX, rowY)
                    eventArgs.Graphics.DrawString(statusText, statusFont, textBrush, colX + statusSize.Width, rowY)
                End If

                'マウスの位置の行
                If AppState.IsHidden And AppState.IsGridVisible AndAlso AppState.HoverIndex = 0 AndAlso _hoverIndex = line Then
                    For lineCounter = 1 To 1
                        rowY = PictureBoxRec.Height / 6 * line
                        lineGap = 4 * ScaleFactor
                        lineOffset = PictureBoxRec.Height / 6 - lineGap
                        If entryIndex = AppState.SelectedRow Then
                            ' On the selected row, a pointer past the last GridSize pixels of
                            ' width adds a green circle near the right edge.
                            circleX = PictureBoxRec.Width - AppState.GridSize
                            If _lastMouseX3 > circleX Then
                                circleShift = CInt(-5 * ScaleFactor)
                                circleBrush = New SolidBrush(Color.FromArgb(200, 0, 255, 0))
                                eventArgs.Graphics.FillEllipse(circleBrush, circleX + circleShift, rowY, AppState.GridSize, AppState.GridSize)
                            End If
                        End If
                        If entryIndex = AppState.SelectedRow Then
                            eventArgs.Graphics.DrawLine(Pens.White, 0, rowY + lineOffset, PictureBoxRec.Width, rowY + lineOffset)
                        Else
                            blueShift = 5 * ScaleFactor
                            linePen = New Pen(Color.Blue)
                            eventArgs.Graphics.DrawLine(linePen, 0, rowY + lineOffset, PictureBoxRec.Width, rowY + lineOffset)
                        End If
                    Next
                End If

                If isSkipHover And skipCheckFlag Then
                    rangeTop = line * rowHeight
                    rangeBottom = line * rowHeight + rowHeight
                    If rangeTop <= _dragStartY And _dragStartY <= rangeBottom Then
                        hintKind = "起動後スキップ"
                    End If
                End If
            End If
            isMarked = False
        Next

        '説明の吹き出し
        If AppState.IsGridVisible And Not _isRedrawing AndAlso (_isSelectionDirty Or _isEndHandleHit) AndAlso (Not dragFlag And AppState.HoverIndex = 0) Then
            If isHintTarget Then
                hintText = "チェックを入れると実行可能になり" & vbCrLf & "時間になると自動実行される"
                If hintKind = "チェック" Then
                    hintText = "☑チェックは実行可能" & vbCrLf & "時間になると自動実行される" & vbCrLf & "チェックを外すと実行不可にできる"
                ElseIf hintKind = "チェックなし" Then
                    hintText = "□チェックは実行不可" & vbCrLf & "時間になっても自動実行されない" & vbCrLf & "チェックを入れると実行可能になる"
                ElseIf hintKind = "優先停止" Then
                    hintText = "同じEXEが近似時刻にあるので実行不可" & vbCrLf & "「起動設定タブ」の「☑ 近似時刻実行しない」の" & vbCrLf & "✔を外さないと時間になっても実行できない"
                ElseIf hintKind = "起動後スキップ" Then
                    hintText = "現在「起動後xx分後」項目をスキップ中" & vbCrLf & "☑□チェックにかかわらず実行されない"
                ElseIf hintKind = "バツ" Then
                    hintText = "× はEXE,File,オプションが不備なので" & vbCrLf & "実行できない"
                ElseIf hintKind = "使わず" Then
                    hintText = "形式のみでコメント扱い、絶対に実行しない" & vbCrLf & "実行するには日付/曜日を変更させる"
                ElseIf hintKind = "番号上" Then
                    hintText = "番号をダブルクリックしてから「実行ボタン」クリックで" & vbCrLf & "☑□チェックにかかわらず1レコードが即実行される"
                ElseIf hintKind = "" Then
                    hintText = ""
                Else
                    breakPoint10 = 0
                End If
                ' While the warning is shown, every kind except the cross, unused and number hints
                ' is replaced by the warning text.
                If AppState.IsWarningShown AndAlso hintKind <> "バツ" AndAlso hintKind <> "使わず" AndAlso hintKind <> "番号上" Then
                    hintText = "「起動設定タブ」の 「☑ 実行しない」の" & vbCrLf & "✔を外さないと全て実行できない"
                End If
                hintFont = New Font(BaseFont.Name, fontSize)
                pointerX = _dragStartX
                pointerY = _dragStartY
                ' The pointer line runs from the press point to a spot half a ColorRed width right
                ' and 20 below; within 40 pixels of the bottom it flips above, so y 370 in a 400
                ' pixel box gives a target of 340.
                pointerTargetX = CInt(_dragStartX + AppState.ColorRed / 2)
                pointerTargetY = _dragStartY + 20
                If pointerTargetY > PictureBoxRec.Height - 30 - 10 Then
                    pointerTargetY = _dragStartY - 20 - 10
                End If
                eventArgs.Graphics.DrawLine(New Pen(Color.White, 6), pointerX, pointerY, pointerTargetX, pointerTargetY)
                eventArgs.Graphics.DrawLine(New Pen(Color.Blue, 3), pointerX, pointerY, pointerTargetX, pointerTargetY)
                hintSize = eventArgs.Graphics.MeasureString(hintText, hintFont)
                eventArgs.Graphics.FillRectangle(Brushes.White, pointerTargetX - 3, pointerTargetY - 3, hintSize.Width + 6, hintSize.Height + 6)
                eventArgs.Graphics.DrawRectangle(Pens.Blue, pointerTargetX - 1 - 3, pointerTargetY - 1 - 3, hintSize.Width + 2 + 6, hintSize.Height + 2 + 6)
                eventArgs.Graphics.DrawString(hintText, hintFont, Brushes.Black, pointerTargetX, pointerTargetY)
            End If
        End If

        'スクロール位置
        thumbColor = Color.FromArgb(50, 0, 0, 0)
        ' The thumb always spans three rows' worth, whatever visibleRows is: 40 entries, 10
        ' rows scrolled and a height of 400 give 100 to 130. No entries count as one.
        thumbTop = CInt(AppState.SelectedColumn / rowHeight / Math.Max(AppState.SelectedEntries.Length, 1) * PictureBoxRec.Height)
        thumbBottom = CInt((AppState.SelectedColumn / rowHeight + 3) / Math.Max(AppState.SelectedEntries.Length, 1) * PictureBoxRec.Height)
        ' The bar is 5 scaled pixels wide at the right edge, moved to the left edge at DPI scales
        ' above 1; track and thumb share one translucent color, so the thumb shows where they
        ' overlap.
        barWidth = CInt(5 * ScaleFactor)
        barX = PictureBoxRec.Width - barWidth
        If _dpiScale > 1 Then
            barX = 0
        End If
        trackColor = Color.FromArgb(50, 0, 0, 0)
        eventArgs.Graphics.FillRectangle(New SolidBrush(trackColor), barX, 0, barWidth, PictureBoxRec.Height)
        eventArgs.Graphics.FillRectangle(New SolidBrush(thumbColor), barX, thumbTop, barWidth, thumbBottom - thumbTop)
        With PictureBoxRec
            borderColor = Color.FromArgb(50, 0, 0, 0)
            borderWidth = .Width
            borderHeight = .Height
            ' The border is drawn one pixel short in height so its bottom edge stays inside the
            ' box.
            eventArgs.Graphics.DrawRectangle(New Pen(borderColor), 0, 0, borderWidth, borderHeight - 1)
        End With

        '変更中の表示
        If AppState.IsChanged Then
            ' The overlay image is scaled by ScaleFactor and _fontScale and centered in the box,
            ' clipped to the form size. The static phase advances by 2 per paint, cycling 0, 2, 4,
            ' 6, so each image holds for two paints.
            If AppState.MaxDuration = 4 Then
                imageWidth = CInt(AppState.BlankBitmapA.Width * ScaleFactor * _fontScale)
                imageHeight = CInt(AppState.BlankBitmapA.Height * ScaleFactor * _fontScale)
                areaWidth = PictureBoxRec.Width
                areaHeight = PictureBoxRec.Height
                If areaWidth > Me.Width Then
                    areaWidth = Me.Width
                End If
                If areaHeight > Me.Height Then
                    areaHeight = Me.Height
                End If
                imageLeft = CInt((areaWidth - imageWidth) / 2)
                imageTop = CInt((areaHeight - imageHeight) / 2)
                Static flashPhase As Integer = 0
                flashPhase = (flashPhase + 1) Mod 8
                flashPhase = (flashPhase + 1) Mod 8
                ' With the grid hidden the same image is drawn four times over at the same spot.
                drawCount = 1
                If Not AppState.IsGridVisible Then
                    drawCount = 4
                End If
                For drawIndex = 1 To drawCount
                    If flashPhase >= 4 Then
                        eventArgs.Graphics.DrawImage(AppState.BlankBitmapA, imageLeft, imageTop, imageWidth, imageHeight)
                    Else
                        eventArgs.Graphics.DrawImage(AppState.BlankBitmapB, imageLeft, imageTop, imageWidth, imageHeight)
                    End If
                Next
            End If
        End If
    End Sub
#End Region
End Class

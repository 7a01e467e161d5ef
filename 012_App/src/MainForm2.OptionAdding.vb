' Lays out the option texts shown for each schedule rule and adds new rules from the form's text
' boxes. RefreshEntries2 recomputes every rule's display text and font size, its duplicate-comment
' mark and its dedicated-option icon, and copies rule comments into the selected entries that
' point at rules through PositionX and PositionY. TryAddPrimaryOption and TryAddSecondaryOption
' either append a rule, with IsActive True or False respectively, or, after a prompt, overwrite
' the rule at ReadyCount or ReadCount. Both then rerun RefreshEntries2 and the other refresh
' steps, and SyncLinkedText pushes an overwritten name into the entries linked to that rule. The
' clear handlers empty the input boxes, and the open-file handler registers an executable and
' reloads settings.
Partial Public Class MainForm2
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Rebuilds the derived fields of every ScheduleRules element and then of SelectedEntries, so
    ''' it must run after any change to rule names, comments or the rules array; the add methods and
    ''' SyncLinkedText call it for that reason.
    ''' </summary>
    Private Sub RefreshEntries2()
        Dim rightMargin As Integer, leftMargin As Integer
        Dim measureBitmap As Bitmap
        Dim measureGraphics As Graphics
        Dim heightRatio As Single
        Dim zoomScale As Single
        Dim ruleIndex As Integer
        Dim fontSize As Single
        Dim displayText As String
        Dim originalText As String
        Dim measureText As String
        Dim wrapFont As Font
        Dim lastWidth As Integer
        Dim minWidth As Integer
        Dim splitPos As Integer
        Dim splitIndex As Integer
        Dim headPart As String
        Dim tailPart As String
        Dim wrappedText As String
        Dim wrappedMeasure As String
        Dim wrapSize As SizeF
        Dim textSize As SizeF
        Dim textFont As Font
        Dim labelSize As SizeF
        Dim labelFont As Font
        Dim topOffset As Integer
        Dim resetIndex As Integer
        Dim outerIndex As Integer
        Dim innerIndex As Integer
        Dim outerComment As String
        Dim innerComment As String
        Dim outerActive As Boolean
        Dim innerActive As Boolean
        Dim entryIndex As Integer
        Dim primaryIndex As Integer
        Dim secondaryIndex As Integer
        Dim primaryComment As String
        Dim secondaryComment As String
        Dim scanIndex As Integer
        Dim scanText As String
        Dim optionWord As String
        Dim charPos As Integer
        Dim endPos As Integer
        Dim oneChar As String
        Dim twoChars As String
        Dim matchWord As String
        Dim iconIndex As Integer
        'メモリーデバイスコンテキスト作成
        Dim quote As String = """"
        ' The bitmap is only a surface for a Graphics object that MeasureString can use; nothing
        ' is drawn on it.
        measureBitmap = New Bitmap(8, 8) '1×1だと7ビットスキャンの場合苦しい
        measureGraphics = Graphics.FromImage(measureBitmap)
        zoomScale = 1.0F
        ' Panel limits are divided by zoomScale below, so at zoom level 4 the text is fitted to a
        ' panel shrunk by the DPI scale, and at any other level by 1.
        If AppState.ZoomLevel = 4 Then
            zoomScale = _dpiScale
        End If
        Dim baseSize As SizeF
        Dim baseMeasureFont As Font = New System.Drawing.Font(BaseFont.Name, AppState.PenAlpha)
        baseSize = measureGraphics.MeasureString("#", baseMeasureFont)
        ' Height per point of a single "#" at the base size; it is reassigned inside the
        ' height-fitting loop before it is used again.
        heightRatio = baseSize.Height / AppState.PenAlpha
        'デフォルトタイマー数値
        leftMargin = CInt(30 * ScaleFactor)
        rightMargin = CInt(45 * ScaleFactor)
        '補テキストなどのリストアップ
        For ruleIndex = 0 To AppState.ScheduleRules.Length - 1
            ' Fitting starts well above the base size and only shrinks; with PenAlpha 10 every
            ' rule starts at 37 points.
            fontSize = AppState.PenAlpha + 1 + 2 + 16 + 8
            displayText = AppState.ScheduleRules(ruleIndex).Name
            ' The measured string carries an extra "補" character, so the width check leaves room
            ' for one more character than is displayed.
            measureText = displayText & "補"
            ' An empty name is shown as "なし" without quotes, while any other name is wrapped in
            ' double quotes, which adds two characters before the length test below.
            If displayText = "" Then
                displayText = "なし"
            Else
                displayText = quote & displayText & quote
            End If
            originalText = displayText '補テキスト戻し用
            wrapFont = New System.Drawing.Font(BaseFont.Name, fontSize * _fontScale * ScaleFactor)
            ' Only texts of 35 or more characters, quotes included, are split over two lines, with
            ' "～" ending the first line and a full-width space indenting the second.
            If Len(displayText) >= 35 Then
                lastWidth = 65535
                minWidth = 65534
                displayText = originalText
                ' Scans split points from seven characters before the end down to 2. As the head
                ' shrinks the measured width falls until the tail line becomes the widest; the
                ' first split whose width does not fall is taken, shifted four characters to the
                ' right. If the width keeps falling down to position 2, no split is applied and
                ' the text stays on one line.
                For splitPos = displayText.Length - 1 - 6 To 2 Step -1
                    headPart = Microsoft.VisualBasic.Left(displayText, splitPos)
                    tailPart = Microsoft.VisualBasic.Right(displayText, Len(displayText) - splitPos)
                    wrappedText = headPart & "～" & vbNewLine & "　" & tailPart
                    wrappedMeasure = headPart & "補" & "～" & vbNewLine & "　" & tailPart & "補"
                    wrapSize = measureGraphics.MeasureString(wrappedText, wrapFont)
                    ' lastWidth changes only when the width falls, so minWidth always equals it
                    ' here and the Else branch fires at the first width that fails to fall.
                    If lastWidth > wrapSize.Width Then
                        lastWidth = CInt(wrapSize.Width)
                        If lastWidth < minWidth Then
                            minWidth = lastWidth
                        End If
                    Else
                        If minWidth >= lastWidth Then
                            ' The chosen split is four characters later than the position where
                            ' the width stopped falling, which puts more text on the first line.
                            headPart = Microsoft.VisualBasic.Left(displayText, splitPos + 4)
                            tailPart = Microsoft.VisualBasic.Right(displayText, Len(displayText) - splitPos - 4)
                            wrappedText = headPart & "～" & vbNewLine & "　" & tailPart
                            wrappedMeasure = headPart & "補" & "～" & vbNewLine & "　" & tailPart & "補"
                            splitIndex = splitPos
                            displayText = wrappedText
                            ' Setting splitPos to 0 ends the For loop at its next step, because 0
                            ' - 1 is below the lower bound of 2.
                            splitPos = 0
                            measureText = wrappedMeasure
                        End If
                    End If
                Next
            End If
            '全体オプション表示イメージフォントサイズ
            '1文字分計算 小さくして合計を求める
            fontSize = fontSize + 1 / 4
            Do
                fontSize = fontSize - 1 / 4
                textFont = New System.Drawing.Font(BaseFont.Name, fontSize * _fontScale * ScaleFactor)
                textSize = measureGraphics.MeasureString(displayText, textFont)
                heightRatio = textSize.Height / AppState.PenAlpha
            Loop While textSize.Height >= AppState.PenWidth / zoomScale
            ' Undoes the last decrement, because the width loop below also subtracts before it
            ' measures.
            fontSize = fontSize + 1 / 4
            ' Width fitting continues from the size the height loop settled on, so the result
            ' meets both limits. The label must fit inside the panel width less both margins; a
            ' label that does not fit even then stops at a quarter point.
            Do
                fontSize = fontSize - 1 / 4
                labelFont = New System.Drawing.Font(BaseFont.Name, fontSize * _fontScale * ScaleFactor)
                labelSize = measureGraphics.MeasureString(measureText, labelFont)
            Loop While labelSize.Width + leftMargin + rightMargin >= TimelinePanel.Width / zoomScale And fontSize > 1 / 4
            '基本サイズを考慮して左上の座標を計算保存してく
            topOffset = CInt((AppState.PenAlpha - fontSize) / 2 * heightRatio)
            ' Value holds the possibly wrapped, quoted text and Ratio holds the fitted font size;
            ' both are read elsewhere when the rule is drawn.
            AppState.ScheduleRules(ruleIndex).Value = displayText
            AppState.ScheduleRules(ruleIndex).Ratio = fontSize
        Next
        '同じテキストの場合自補するテキストにも同じマークをつける
        For resetIndex = 0 To AppState.ScheduleRules.Length - 1
            AppState.ScheduleRules(resetIndex).IsSkipped = False
        Next
        ' Each unordered pair is compared once. Two rules with the same non-empty Comment are both
        ' marked IsSkipped whatever their IsActive values; for comments "A", "" and "A", rules 0
        ' and 2 are marked and an empty comment never marks anything.
        For outerIndex = 0 To AppState.ScheduleRules.Length - 1
            outerComment = AppState.ScheduleRules(outerIndex).Comment
            outerActive = AppState.ScheduleRules(outerIndex).IsActive
            For innerIndex = outerIndex + 1 To AppState.ScheduleRules.Length - 1
                innerComment = AppState.ScheduleRules(innerIndex).Comment
                innerActive = AppState.ScheduleRules(innerIndex).IsActive
                If outerComment <> "" Then
                    If outerIndex <> innerIndex Then
                        If outerActive = innerActive Or True Then
                            If outerComment = innerComment Then
                                AppState.ScheduleRules(outerIndex).IsSkipped = True
                                AppState.ScheduleRules(innerIndex).IsSkipped = True
                            End If
                        End If
                    End If
                End If
            Next
        Next
        '補テキストの両端設定
        For entryIndex = 0 To AppState.SelectedEntries.Length - 1
            primaryIndex = AppState.SelectedEntries(entryIndex).PositionX
            secondaryIndex = AppState.SelectedEntries(entryIndex).PositionY
            ' An index outside the array, such as -1, leaves the entry's field unchanged rather
            ' than clearing it.
            If primaryIndex >= 0 And primaryIndex <= AppState.ScheduleRules.Length - 1 Then
                primaryComment = AppState.ScheduleRules(primaryIndex).Comment
                AppState.SelectedEntries(entryIndex).Description = primaryComment
            End If
            If secondaryIndex >= 0 And secondaryIndex <= AppState.ScheduleRules.Length - 1 Then
                secondaryComment = AppState.ScheduleRules(secondaryIndex).Comment
                AppState.SelectedEntries(entryIndex).Label = secondaryComment
            End If
        Next
        '専用簡易タイマー(数秒用)オプションの文字列取得
        For scanIndex = 0 To AppState.ScheduleRules.Length - 1
            ' Two trailing spaces guarantee that the terminator search below finds a space even
            ' when the option word runs to the end of the name.
            scanText = AppState.ScheduleRules(scanIndex).Name & "  "
            optionWord = ""
            ' Finds the first "/専" and takes the text from "専" up to the next "/", half-width
            ' space or full-width space. For "abc/専簡T x", the "/" is at 4, the space is at 8, and
            ' optionWord becomes "専簡T".
            For charPos = 1 To Len(scanText) - 2
                oneChar = Mid(scanText, charPos, 1)
                If oneChar = "/" Then
                    twoChars = Mid(scanText, charPos, 2)
                    If twoChars = "/専" Then
                        For endPos = charPos + 2 To Len(scanText)
                            oneChar = Mid(scanText, endPos, 1)
                            If oneChar = "/" Or oneChar = " " Or oneChar = "　" Then
                                ' charPos moves past the slash so that the word starts at "専" and
                                ' its length endPos - charPos excludes the terminator.
                                charPos = charPos + 1
                                optionWord = Mid(scanText, charPos, endPos - charPos)
                                ' Both counters are pushed past their bounds so that the inner and
                                ' outer loops end after the first match.
                                charPos = 10000
                                endPos = 10000
                            End If
                        Next
                    End If
                End If
            Next
            ' A found word is normalised to a full option name and looked up in IconItems; a name
            ' without "/専" resets the icon number and details.
            If optionWord <> "" Then
                matchWord = optionWord
                ' The five full names are left as they are; any other word goes through the alias
                ' table below.
                Select Case matchWord
                    Case "専用簡易タイマー" '省略
                    Case "専用短時音楽" '省略
                    Case "専用短時動画" '省略
                    Case "専用短時間タイマー" '省略
                    Case "専V" '省略
                    ' Maps each abbreviation, in half-width or full-width letters, to its full
                    ' name; for example "専簡T" becomes "専用簡易タイマー". An unknown word keeps its own
                    ' text and is looked up as it is.
                    Case Else
                        Dim fullName As String
                        fullName = ""
                        Select Case matchWord
                            Case "専用簡易タイマー" : fullName = "専用簡易タイマー"
                            Case "専用簡易タイマ" : fullName = "専用簡易タイマー"
                            Case "専用簡易タ" : fullName = "専用簡易タイマー"
                            Case "専簡タ" : fullName = "専用簡易タイマー"
                            Case "専簡T" : fullName = "専用簡易タイマー"
                            Case "専簡Ｔ" : fullName = "専用簡易タイマー"
                            Case "専用短時音楽再生" : fullName = "専用短時音楽"
                            Case "専用短時音楽" : fullName = "専用短時音楽"
                            Case "専用短時音" : fullName = "専用短時音楽"
                            Case "専短時音" : fullName = "専用短時音楽"
                            Case "専短時O" : fullName = "専用短時音楽"
                            Case "専短時Ｏ" : fullName = "専用短時音楽"
                            Case "専短音" : fullName = "専用短時音楽"
                            Case "専用短時動画再生" : fullName = "専用短時動画"
                            Case "専用短時動画" : fullName = "専用短時動画"
                            Case "専用短時D" : fullName = "専用短時動画"
                            Case "専用短時Ｄ" : fullName = "専用短時動画"
                            Case "専短時動" : fullName = "専用短時動画"
                            Case "専短時Ｄ" : fullName = "専用短時動画"
                            Case "専短時D" : fullName = "専用短時動画"
                            Case "専短動" : fullName = "専用短時動画"
                            Case "専用短時間タイマー" : fullName = "専用短時間タイマー"
                            Case "専用短時間タイマ" : fullName = "専用短時間タイマー"
                            Case "専用短時T" : fullName = "専用短時間タイマー"
                            Case "専用短時Ｔ" : fullName = "専用短時間タイマー"
                            Case "専短時間タイマー" : fullName = "専用短時間タイマー"
                            Case "専短時間タイマ" : fullName = "専用短時間タイマー"
                            Case "専短時T" : fullName = "専用短時間タイマー"
                            Case "専短時Ｔ" : fullName = "専用短時間タイマー"
                            Case "専用半透明VIEWER" : fullName = "専V"
                            Case "専用半VIEWER" : fullName = "専V"
                            Case "専用半Ｖ" : fullName = "専V"
                            Case "専用半V" : fullName = "専V"
                            Case "専半Ｖ" : fullName = "専V"
                            Case "専半V" : fullName = "専V"
                            Case "専V" : fullName = "専V"
                            Case "専Ｖ" : fullName = "専V"
                        End Select
                        If fullName <> "" Then
                            matchWord = fullName
                        End If
                End Select
                ' The search starts at 1, so IconItems(0) is never matched and an ErrorNumber of 0
                ' means no option.
                For iconIndex = 1 To AppState.IconItems.Length - 1
                    '補テキストの時該当オプション文字を設定
                    If AppState.IconItems(iconIndex).Name = matchWord Then
                        AppState.ScheduleRules(scanIndex).ErrorNumber = iconIndex
                        AppState.ScheduleRules(scanIndex).Details = matchWord
                        ' Pushing the index past the upper bound ends the search at the first icon
                        ' with a matching name. If no icon matches, ErrorNumber and Details keep
                        ' the values from the previous pass.
                        iconIndex = 10000
                    End If
                Next
            Else
                AppState.ScheduleRules(scanIndex).ErrorNumber = 0
                AppState.ScheduleRules(scanIndex).Details = ""
            End If
            ' IsResolved is recomputed for every rule on each pass, whether or not it carries an
            ' option word.
            AppState.ScheduleRules(scanIndex).IsResolved = AppState.TimerInstance.ContainsSpace(AppState.ScheduleRules(scanIndex).Name)
        Next

        ' Runs once after every rule and entry field has been rebuilt, so it sees the updated
        ' values.
        AppState.SettingsInstance.ResolveItemLinks()
    End Sub
    ''' <summary>
    ''' PlayFeedback(0) is played only when the add succeeded; a failing add plays its own sound or
    ''' none.
    ''' </summary>
    Private Sub OnPrimaryAddClick(sender As Object, e As System.EventArgs) Handles PrimaryAddButton.Click
        If TryAddPrimaryOption() = True Then
            PlayFeedback(0)
        End If
    End Sub
    ''' <summary>
    ''' Adds ThirdTextBox's text as a rule with IsActive True, or overwrites the rule at ReadyCount
    ''' when the text is similar to that rule's name and the user confirms; it returns True only if
    ''' a rule was added or overwritten.
    ''' </summary>
    Public Function TryAddPrimaryOption() As Boolean
        ' Stops adding once the upper bound of ScheduleRules exceeds RefreshIntervalMs, which caps
        ' the array length.
        If AppState.ScheduleRules.Length - 1 > AppState.RefreshIntervalMs Then
            Return False
        End If
        Dim oneChar As String
        Dim ruleIndex As Integer
        Dim alreadyExists As Boolean
        Dim newText As String
        newText = ThirdTextBox.Text
        alreadyExists = False
        ' Only an exact match with an active rule is refused; the same text stored on an inactive
        ' rule does not block the add.
        For ruleIndex = 0 To AppState.ScheduleRules.Length - 1
            If newText = AppState.ScheduleRules(ruleIndex).Name And AppState.ScheduleRules(ruleIndex).IsActive = True Then
                alreadyExists = True
            End If
        Next
        ' The refusal sound is suppressed while AutoSaveEnabled is set, but the add is refused
        ' either way.
        If alreadyExists = True Then
            If AppState.AutoSaveEnabled = False Then
                PlayFeedback(1)
            End If
            Return False
        End If
        Dim isSimilar As Boolean
        Dim existingText As String
        isSimilar = False
        existingText = ""
        ' ReadyCount is compared with the array bound so that an out-of-range index leaves
        ' existingText empty and skips the similarity test.
        If AppState.ReadyCount <= AppState.ScheduleRules.Length - 1 Then
            existingText = AppState.ScheduleRules(AppState.ReadyCount).Name
        End If
        ' Both texts need at least 8 characters. They count as similar when the first 6 or the
        ' last 6 characters agree, or when the first 4 and the last 4 both agree; for example
        ' "朝の会議開始通知" and "朝の会議開始連絡" share their first 6 characters.
        If Len(newText) >= 8 And Len(existingText) >= 8 Then
            If _initializing = False Then
                If Mid(newText, 1, 6) = Mid(existingText, 1, 6) Then
                    isSimilar = True
                End If
                If Microsoft.VisualBasic.Right(newText, 6) = Microsoft.VisualBasic.Right(existingText, 6) Then
                    isSimilar = True
                End If
                If Mid(newText, 1, 4) = Mid(existingText, 1, 4) Then
                    If Microsoft.VisualBasic.Right(newText, 4) = Microsoft.VisualBasic.Right(existingText, 4) Then
                        isSimilar = True
                    End If
                End If
                ' While options are imported (IsImporting) the marker check and the prompt are
                ' skipped, so the text is always appended.
                If AppState.SettingsInstance.IsImporting = True Then GoTo 77
                Dim prefix3 As String
                Dim prefix2 As String
                Dim markStart As Integer
                Dim markEnd As Integer
                Dim charPos As Integer
                Dim twoChars As String
                ' Only a text that starts with "/専", optionally after one half-width or full-width
                ' space, is checked for a differing option marker.
                prefix3 = Mid(newText, 1, 3)
                prefix2 = Mid(newText, 1, 2)
                If prefix3 = " /専" Or prefix3 = "　/専" Or prefix2 = "/専" Then
                    markStart = -1
                    markEnd = -2
                    ' markStart becomes the position of "専" after the first "/専", and markEnd the
                    ' character before the next "/". For "/専簡T/朝の会議", markStart is 2, markEnd is 4
                    ' and the marker is "専簡T".
                    For charPos = 1 To Len(newText)
                        oneChar = Mid(newText, charPos, 1)
                        ' The slash test runs before the "/専" test in the same pass, so the
                        ' opening slash cannot close its own marker.
                        If oneChar = "/" And markStart > 0 Then
                            markEnd = charPos - 1
                            charPos = 10000
                        End If
                        twoChars = Mid(newText, charPos, 2)
                        If twoChars = "/専" And markStart = -1 Then
                            markStart = charPos + 1
                        End If
                    Next
                    ' Without a closing "/", markEnd stays at -2 and the similarity found above is
                    ' kept.
                    If markStart > 0 And markEnd > 0 Then
                        Dim newMark As String
                        Dim existingMark As String
                        Dim matchState As Integer
                        Dim mismatchState As Integer
                        newMark = Mid(newText, markStart, markEnd - markStart + 1)
                        ' The existing name is read at the same positions, so the markers are
                        ' compared only when that name is longer than markEnd.
                        If Len(existingText) > markEnd Then
                            existingMark = Mid(existingText, markStart, markEnd - markStart + 1)
                            If newMark = existingMark Then
                                matchState = 0
                            Else
                                ' Names that differ only in their dedicated-option marker are
                                ' never offered for overwrite and go straight to appending.
                                mismatchState = 0
                                isSimilar = False
                            End If
                        End If
                    End If
                End If
                If isSimilar = True Then
                    Dim choice As MsgBoxResult
                    Dim isActive As Boolean
                    ' The three-button prompt decides between overwrite, new rule and cancel; 60
                    ' is passed to the helper together with the button captions.
                    choice = MessageBoxHelper.ShowMessageBox("このオプション文字を(上書き保存)/(新規保存)/(キャンセル)しますか", "オプションの保存", 60, "上書き", "新規", "キャンセル")
                    ' Cancel repaints both views and returns False without changing any rule.
                    If choice = MsgBoxResult.Cancel Then
                        TimelinePanel.Refresh()
                        PictureBoxRec.Refresh()
                        Return False
                    End If
                    ' A Yes result renames the rule at ReadyCount instead of appending; any other
                    ' result that is not Cancel falls through to append a new rule.
                    If choice = MsgBoxResult.Yes Then
                        AppState.ScheduleRules(AppState.ReadyCount).Name = newText
                        If SecondTextBox.Text <> "" Then
                            AppState.ScheduleRules(AppState.ReadyCount).Comment = SecondTextBox.Text
                        End If
                        isActive = AppState.ScheduleRules(AppState.ReadyCount).IsActive
                        SyncLinkedText(AppState.ReadyCount, isActive, newText)
                        ' Skips the append but still runs the full refresh sequence.
                        GoTo 800
                    End If
                End If
            End If

        End If
        '↑文字列の比較
77:
        ' ReDim Preserve grows the array by one element and keeps the existing rules, and the new
        ' rule is written into the last slot.
        ruleIndex = AppState.ScheduleRules.Length - 1
        ReDim Preserve AppState.ScheduleRules(ruleIndex + 1)
        ruleIndex = ruleIndex + 1
        AppState.ScheduleRules(ruleIndex).Name = newText
        AppState.ScheduleRules(ruleIndex).IsActive = True
        If SecondTextBox.Text <> "" Then
            AppState.ScheduleRules(ruleIndex).Comment = SecondTextBox.Text
        End If
800:        CheckDuplicateNames()
        ' Runs after both the append and the overwrite paths, so the new or renamed rule is laid
        ' out, marked and scrolled to before the panels repaint.
        RefreshEntries2()
        SkipToNext()
        ResolveReferences()
        ScrollToOption(newText, True)
        TimelinePanel.Refresh()
        PictureBoxRec.Refresh()
        ResumePlayback()
        RefreshSchedule()
        ' RepeatLimit moves from 10 to 11 here, so ShowNavigationStep runs at most once per time
        ' RepeatLimit is 10.
        If AppState.IsChanged = True Then
            If AppState.RepeatLimit = 10 Then
                AppState.RepeatLimit = 11
                ShowNavigationStep()
            End If
        End If
        Return True
    End Function
    ''' <summary>
    ''' Mirrors the primary button handler for the secondary input.
    ''' </summary>
    Private Sub OnSecondaryAddClick(sender As Object, e As System.EventArgs) Handles SecondaryAddButton.Click
        If TryAddSecondaryOption() = True Then
            PlayFeedback(0)
        End If
    End Sub
    ''' <summary>
    ''' Same steps as TryAddPrimaryOption, but it reads FourthTextBox, takes the comment from
    ''' FirstTextBox, compares with the rule at ReadCount and creates rules with IsActive False.
    ''' </summary>
    Public Function TryAddSecondaryOption() As Boolean
        If AppState.ScheduleRules.Length - 1 > AppState.RefreshIntervalMs Then
            Return False
        End If
        Dim oneChar As String
        Dim ruleIndex As Integer
        Dim alreadyExists As Boolean
        Dim newText As String
        newText = FourthTextBox.Text
        alreadyExists = False
        For ruleIndex = 0 To AppState.ScheduleRules.Length - 1
            ' Here only a match with an inactive rule blocks the add.
            If newText = AppState.ScheduleRules(ruleIndex).Name And AppState.ScheduleRules(ruleIndex).IsActive = False Then
                alreadyExists = True
            End If
        Next
        If alreadyExists = True Then
            If AppState.AutoSaveEnabled = False Then
                PlayFeedback(1)
            End If
            Return False
        End If
        Dim isSimilar As Boolean
        Dim existingText As String
        isSimilar = False
        existingText = ""
        If AppState.ReadCount <= AppState.ScheduleRules.Length - 1 Then
            existingText = AppState.ScheduleRules(AppState.ReadCount).Name
        End If
        If Len(newText) >= 8 And Len(existingText) >= 8 Then
            If _initializing = False Then
                If Mid(newText, 1, 6) = Mid(existingText, 1, 6) Then
                    isSimilar = True
                End If
                If Microsoft.VisualBasic.Right(newText, 6) = Microsoft.VisualBasic.Right(existingText, 6) Then
                    isSimilar = True
                End If
                If Mid(newText, 1, 4) = Mid(existingText, 1, 4) Then
                    If Microsoft.VisualBasic.Right(newText, 4) = Microsoft.VisualBasic.Right(existingText, 4) Then
                        isSimilar = True
                    End If
                End If
                ' While importing, the marker check and the prompt are skipped and the text is
                ' appended.
                If AppState.SettingsInstance.IsImporting = True Then GoTo 77
                Dim prefix3 As String
                Dim prefix2 As String
                Dim markStart As Integer
                Dim markEnd As Integer
                Dim charPos As Integer
                Dim twoChars As String
                prefix3 = Mid(newText, 1, 3)
                prefix2 = Mid(newText, 1, 2)
                If prefix3 = " /専" Or prefix3 = "　/専" Or prefix2 = "/専" Then
                    markStart = -1
                    markEnd = -2
                    For charPos = 1 To Len(newText)
                        oneChar = Mid(newText, charPos, 1)
                        If oneChar = "/" And markStart > 0 Then
                            markEnd = charPos - 1
                            charPos = 10000
                        End If
                        twoChars = Mid(newText, charPos, 2)
                        If twoChars = "/専" And markStart = -1 Then
                            markStart = charPos + 1
                        End If
                    Next
                    If markStart > 0 And markEnd > 0 Then
                        Dim newMark As String
                        Dim existingMark As String
                        Dim matchState As Integer
                        Dim mismatchState As Integer
                        newMark = Mid(newText, markStart, markEnd - markStart + 1)
                        If Len(existingText) > markEnd Then
                            existingMark = Mid(existingText, markStart, markEnd - markStart + 1)
                            If newMark = existingMark Then
                                matchState = 0
                            Else
                                mismatchState = 0
                                isSimilar = False
                            End If
                        End If
                    End If
                End If
                If isSimilar = True Then
                    Dim choice As MsgBoxResult
                    Dim isActive As Boolean
                    choice = MessageBoxHelper.ShowMessageBox("このオプション文字を(上書き保存)/(新規保存)/(キャンセル)しますか", "オプションの保存", 60, "上書き", "新規", "キャンセル")
                    If choice = MsgBoxResult.Cancel Then
                        TimelinePanel.Refresh()
                        PictureBoxRec.Refresh()
                        Return False
                    End If
                    ' A Yes result overwrites the rule at ReadCount and syncs the entries that
                    ' point at it.
                    If choice = MsgBoxResult.Yes Then
                        AppState.ScheduleRules(AppState.ReadCount).Name = newText
                        If FirstTextBox.Text <> "" Then
                            AppState.ScheduleRules(AppState.ReadCount).Comment = FirstTextBox.Text
                        End If
                        isActive = AppState.ScheduleRules(AppState.ReadCount).IsActive
                        SyncLinkedText(AppState.ReadCount, isActive, newText)
                        GoTo 800
                    End If
                End If
            End If

        End If
        '↑文字列の比較
77:
        ruleIndex = AppState.ScheduleRules.Length - 1
        ReDim Preserve AppState.ScheduleRules(ruleIndex + 1)
        ruleIndex = ruleIndex + 1
        AppState.ScheduleRules(ruleIndex).Name = newText
        ' New secondary rules are inactive, which is what the duplicate check in this method
        ' searches for.
        AppState.ScheduleRules(ruleIndex).IsActive = False
        If FirstTextBox.Text <> "" Then
            AppState.ScheduleRules(ruleIndex).Comment = FirstTextBox.Text
        End If
800:        CheckDuplicateNames()
        RefreshEntries2()
        SkipToNext()
        ResolveReferences()
        ScrollToOption(newText, False)
        TimelinePanel.Refresh()
        PictureBoxRec.Refresh()
        ResumePlayback()
        RefreshSchedule()
        If AppState.IsChanged = True Then
            If AppState.RepeatLimit = 10 Then
                AppState.RepeatLimit = 11
                ShowNavigationStep()
            End If
        End If
        Return True
    End Function

    ''' <summary>
    ''' Copies a renamed rule's text into every selected entry that references it. isPrimary is the
    ''' rule's IsActive value: active rules are matched through PositionX and written to
    ''' IconFilePath, inactive rules through PositionY and written to Category.
    ''' </summary>
    Private Sub SyncLinkedText(ruleIndex As Integer, isPrimary As Boolean, newText As String)
        Dim changed As Boolean
        Dim entryIndex As Integer
        Dim linkedIndex As Integer
        changed = False
        For entryIndex = 0 To AppState.SelectedEntries.Length - 1
            If isPrimary = False Then
                linkedIndex = AppState.SelectedEntries(entryIndex).PositionY
                If linkedIndex = ruleIndex Then
                    AppState.SelectedEntries(entryIndex).Category = newText
                    changed = True
                End If
            Else
                linkedIndex = AppState.SelectedEntries(entryIndex).PositionX
                If linkedIndex = ruleIndex Then
                    AppState.SelectedEntries(entryIndex).IconFilePath = newText
                    changed = True
                End If
            End If
        Next
        ' References are recounted and the rule layout is rebuilt only when at least one entry
        ' changed.
        If changed = True Then
            AppState.TimerInstance.ResetAndCountReferences()
            RefreshEntries2()
        End If
    End Sub
    ''' <summary>
    ''' Clears the primary input and comment boxes; pressing clear while the text box is already
    ''' empty also scrolls to the empty option.
    ''' </summary>
    Private Sub OnClearPrimaryClick(sender As Object, e As System.EventArgs) Handles PrimaryClearButton.Click
        Dim wasEmpty As Boolean
        wasEmpty = False
        ' The emptiness test runs before the boxes are cleared, so the scroll happens only on a
        ' press that finds the box already empty.
        If ThirdTextBox.Text = "" Then
            wasEmpty = True
        End If
        Dim emptyText As String
        emptyText = ""
        ThirdTextBox.Text = ""
        SecondTextBox.Text = ""
        If wasEmpty = True Then
            ScrollToOption(emptyText, True)
        End If
        TimelinePanel.Refresh()
        ' The detail box is cleared on every press, whether or not the input was already empty.
        ThirdDetailTextBox.Text = emptyText
    End Sub
    ''' <summary>
    ''' Same as the primary clear handler but for FourthTextBox, FirstTextBox and
    ''' FourthDetailTextBox.
    ''' </summary>
    Private Sub OnClearSecondaryClick(sender As Object, e As System.EventArgs) Handles SecondaryClearButton.Click
        Dim wasEmpty As Boolean
        wasEmpty = False
        If FourthTextBox.Text = "" Then
            wasEmpty = True
        End If
        Dim emptyText As String
        emptyText = ""
        FourthTextBox.Text = ""
        FirstTextBox.Text = ""
        If wasEmpty = True Then
            ScrollToOption(emptyText, False)
        End If
        TimelinePanel.Refresh()
        FourthDetailTextBox.Text = emptyText
    End Sub
    ''' <summary>
    ''' A cancelled dialog changes nothing; after a confirmed pick, settings are reloaded and links
    ''' re-resolved even if registration fails.
    ''' </summary>
    Private Sub OnOpenFileClick(sender As Object, e As EventArgs)
        If ExeOpenDialog.ShowDialog() <> Windows.Forms.DialogResult.OK Then Exit Sub
        Dim filePath As String
        Dim registered As Boolean
        filePath = ExeOpenDialog.FileName
        registered = RegisterExecutable(filePath)
        AppState.SettingsInstance.ReloadSettings()
        AppState.SettingsInstance.ResolveItemLinks()
        UpdateTrackFlags()
        ' OnDialogClick is called with the same sender and arguments, but only when
        ' RegisterExecutable reported success.
        If registered = True Then
            OnDialogClick(sender, e)
        End If
    End Sub

End Class

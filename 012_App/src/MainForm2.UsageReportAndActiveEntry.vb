' Builds a text report of every scheduled entry, opens it in a separate window, and chooses which
' entry becomes the selected one. Entries are always walked in display order:
' AppState.WindowBoundsList(position).HeightValue maps a display position to an index into
' AppState.SelectedEntries. The report uses link and command counts from AppState.TimerInstance
' and checks the disk for each path. RefreshActiveIndex and SelectActiveEntry pick a target entry
' and pass it to SelectEntry. RefreshActiveIndex keeps its last choice and the last seen stamps
' between calls, and UpdateHourlyBackground shares the ForceColorRefresh flag with its own
' minimized branch.
Imports System.IO

Partial Public Class MainForm2
    Inherits Form



#Region "Events"

    ''' <summary>
    ''' Builds one text block per entry, in display order, and shows it through ShowReportWindow.
    ''' Each block has a numbered status line with the schedule and time, then the EXE and file
    ''' names with usage counts and storage location, then the before and after option and label
    ''' lines with their command usage counts.
    ''' </summary>
    Private Sub BuildUsageReport(ByVal sender As Object, ByVal e As System.EventArgs) Handles ReportButton.Click
        Const firstPosition As Integer = 0

        Dim report As String
        Dim entryIndex, position As Integer
        Dim isEnabled As Boolean
        Dim exePath, exeName, filePath, fileName, exeLocation, fileLocation As String
        Dim isUnusable As Boolean
        Dim labelBefore, labelAfter As String
        Dim exeUsage, fileUsage As String
        Dim beforeUsage, afterUsage As String
        Dim optionBefore, optionAfter As String
        Dim modeText, timeText As String
        Dim exeLinkId As Integer
        Dim fileLinkId As Integer
        Dim exeChecked, exeUnchecked, exeTotal As Integer
        Dim fileChecked, fileUnchecked, fileTotal As Integer
        Dim beforeCommandId, afterCommandId As Integer
        Dim beforeChecked, beforeUnchecked, beforeTotal As Integer
        Dim afterChecked, afterUnchecked, afterTotal As Integer

        report = ""
        ' The number printed for each entry is position + 1, so it follows display order rather
        ' than the entry's storage index.
        For position = firstPosition To AppState.SelectedEntries.Length - 1
            ' HeightValue of the bounds list at this display position is the entry index used for
            ' every field read below.
            entryIndex = AppState.WindowBoundsList(position).HeightValue
            exePath = AppState.SelectedEntries(entryIndex).Arguments
            exeName = AppState.SelectedEntries(entryIndex).Title
            filePath = AppState.SelectedEntries(entryIndex).WorkingFolder
            fileName = AppState.SelectedEntries(entryIndex).Path
            optionBefore = AppState.SelectedEntries(entryIndex).IconFilePath
            optionAfter = AppState.SelectedEntries(entryIndex).Category
            labelBefore = AppState.SelectedEntries(entryIndex).Description
            labelAfter = AppState.SelectedEntries(entryIndex).Label

            exeLocation = "格納場所　　" & GetFolderLocationName(exePath)
            fileLocation = "格納場所　　" & GetFolderLocationName(filePath)

            exeLinkId = AppState.SelectedEntries(entryIndex).Width
            ' The same six counters are used for both calls; -1 stands in for the side not being
            ' queried. Only the exe counts are taken from this call and only the file counts from
            ' the second call, so the order of the two calls and string builds must stay as it is.
            AppState.TimerInstance.CountLinkedEntries(exeLinkId, -1, exeChecked, exeUnchecked, exeTotal, fileChecked, fileUnchecked, fileTotal)

            exeUsage = "使用回数　　☑チェック " & exeChecked & " / □未チェック " & exeUnchecked & " / 全使用数 " & exeTotal

            ' A total of zero replaces the whole counts line with the unused marker, even if the
            ' checked and unchecked values are shown as zero.
            If exeTotal = 0 Then
                exeUsage = "使用回数　　**** 未使用 ****"
            End If

            fileLinkId = AppState.SelectedEntries(entryIndex).Height
            AppState.TimerInstance.CountLinkedEntries(-1, fileLinkId, exeChecked, exeUnchecked, exeTotal, fileChecked, fileUnchecked, fileTotal)

            fileUsage = "使用回数　　☑チェック " & fileChecked & " / □未チェック " & fileUnchecked & " / 全使用数 " & fileTotal

            If fileTotal = 0 Then
                fileUsage = "使用回数　　**** 未使用 ****"
            End If

            beforeCommandId = AppState.SelectedEntries(entryIndex).PositionX
            afterCommandId = AppState.SelectedEntries(entryIndex).PositionY
            AppState.TimerInstance.CountLinkedCommands(beforeCommandId, afterCommandId, beforeChecked, beforeUnchecked, beforeTotal, afterChecked, afterUnchecked, afterTotal)

            beforeUsage = "使用回数　　☑チェック " & beforeChecked & " / □未チェック " & beforeUnchecked & " / 全使用数 " & beforeTotal

            ' The before and after unused markers drop the usage-count prefix that the exe and
            ' file markers keep.
            If beforeTotal = 0 Then
                beforeUsage = "　　**** 未使用 ****"
            End If

            afterUsage = "使用回数　　☑チェック " & afterChecked & " / □未チェック " & afterUnchecked & " / 全使用数 " & afterTotal

            If afterTotal = 0 Then
                afterUsage = "　　**** 未使用 ****"
            End If

            isEnabled = AppState.SelectedEntries(entryIndex).IsEnabled

            ' An entry counts as unusable when its EXE path is set but no file exists there, or
            ' when its file path is set but is neither an existing file nor an existing folder, or
            ' when EXE path, file path and both options are all empty.
            isUnusable = False
            If exePath <> "" Then
                If File.Exists(exePath) = False Then isUnusable = True
            End If
            If filePath <> "" Then
                If File.Exists(filePath) = False AndAlso Directory.Exists(filePath) = False Then isUnusable = True
            End If

            If exePath = "" And filePath = "" And optionBefore = "" And optionAfter = "" Then
                isUnusable = True
            End If

            ' Unusable takes priority over the enabled flag, so a missing EXE is reported as
            ' unusable even on an enabled entry.
            If isUnusable Then
                report = report & vbCrLf & CStr(position + 1) & " : ×使用不能"
            ElseIf isEnabled Then
                report = report & vbCrLf & CStr(position + 1) & " : ☑使用　　"
            Else
                report = report & vbCrLf & CStr(position + 1) & " : □未使用　"
            End If


            ' AlphaLevel indexes ScheduleModeNames; only the specified-date mode is reformatted
            ' here. Its text becomes month/day, with 0 meaning every month or every day. For
            ' example, month 3 and day 5 give "3/05", and both zero collapse to the
            ' every-month/day form.
            modeText = AppState.ScheduleModeNames(AppState.SelectedEntries(entryIndex).AlphaLevel)
            If modeText = "指定日" Then
                Dim dayValue, monthValue As Integer

                monthValue = AppState.SelectedEntries(entryIndex).Position
                dayValue = AppState.SelectedEntries(entryIndex).RunDuration

                If monthValue = 0 Then
                    modeText = "毎月/"
                Else
                    modeText = CStr(monthValue) & "/"
                End If

                If dayValue = 0 Then
                    modeText = modeText & "毎日"
                Else
                    If dayValue <= 9 Then
                        modeText = modeText & "0" & CStr(dayValue)
                    Else
                        modeText = modeText & CStr(dayValue)
                    End If
                End If

                If modeText = "毎月/毎日" Then
                    modeText = "毎月/日"
                End If

                ' A weekday letter is appended only when both month and day are fixed.
                If monthValue <> 0 And dayValue <> 0 Then
                    '曜日を付与する

                    Dim weekday As String
                    weekday = Format(AppState.SelectedEntries(entryIndex).CreatedAt, "ddd")
                    ' A CreatedAt in year 1 has no real calendar date, so one is built in the
                    ' current year by adding Now.Year - 1 years, then month - 1 months and day - 1
                    ' days. From a 1 January base, month 3 day 5 lands on 5 March of this year.
                    If AppState.SelectedEntries(entryIndex).CreatedAt.Year = 1 Then
                        Dim baseDate As Date = AppState.SelectedEntries(entryIndex).CreatedAt
                        baseDate = DateAdd(DateInterval.Year, Now.Year - 1, baseDate)
                        baseDate = DateAdd(DateInterval.Month, monthValue - 1, baseDate)
                        baseDate = DateAdd(DateInterval.Day, dayValue - 1, baseDate)
                        weekday = Format(baseDate, "ddd")
                    End If
                    ' Format "ddd" yields the culture's abbreviated day name; only its first
                    ' character is kept, so "Mon" becomes "M".
                    If Len(weekday) >= 2 Then
                        weekday = Mid(weekday, 1, 1)
                    End If

                    modeText = modeText & weekday

                End If
            End If

            ' Each part is padded by prefixing "00" and keeping the last two characters.
            ' UsageCount 7 gives "07", while 123 gives "23", so values above 99 are cut to their
            ' last two digits.
            timeText = Strings.Right("00" & AppState.SelectedEntries(entryIndex).UsageCount, 2) & ":" & Strings.Right("00" & AppState.SelectedEntries(entryIndex).Rank, 2) & ":" &
                Strings.Right("00" & AppState.SelectedEntries(entryIndex).SortIndex, 2)
            ' Custom labels replace the mode and time text only when non-empty. The AlphaLevel 0,
            ' 1, 11 and 13 branches below run afterwards and overwrite timeText anyway.
            If AppState.UseCustomLabels Then
                If AppState.SelectedEntries(entryIndex).SourcePath <> "" Then
                    modeText = AppState.SelectedEntries(entryIndex).SourcePath
                End If
                If AppState.SelectedEntries(entryIndex).TargetPath <> "" Then
                    timeText = AppState.SelectedEntries(entryIndex).TargetPath
                End If
            End If

            ' AlphaLevel 0 shows a delay. With hours and minutes both zero it shows seconds; with
            ' whole hours it shows hours. Otherwise it shows total minutes, so 1 hour 30 gives 90,
            ' and any seconds are dropped in that case.
            If AppState.SelectedEntries(entryIndex).AlphaLevel = 0 Then
                Dim hoursValue, minutesValue, secondsValue As Integer
                hoursValue = AppState.SelectedEntries(entryIndex).UsageCount
                minutesValue = AppState.SelectedEntries(entryIndex).Rank
                secondsValue = AppState.SelectedEntries(entryIndex).SortIndex

                If hoursValue = 0 And minutesValue = 0 Then
                    timeText = secondsValue & "秒後"
                ElseIf minutesValue = 0 Then
                    timeText = AppState.SelectedEntries(entryIndex).UsageCount & "時間後"
                Else
                    timeText = AppState.SelectedEntries(entryIndex).UsageCount * 60 + AppState.SelectedEntries(entryIndex).Rank & "分後"
                End If
            End If

            ' AlphaLevel 1 shows a lead time, in seconds when the minute value is zero, otherwise
            ' in minutes only.
            If AppState.SelectedEntries(entryIndex).AlphaLevel = 1 Then
                Dim minutesValue As Integer
                minutesValue = AppState.SelectedEntries(entryIndex).Rank
                If minutesValue = 0 Then
                    timeText = AppState.SelectedEntries(entryIndex).SortIndex & "秒前"
                Else
                    timeText = AppState.SelectedEntries(entryIndex).Rank & "分前"
                End If
            End If

            ' AlphaLevel 11 always shows total seconds, so 2 minutes 15 seconds gives 135.
            If AppState.SelectedEntries(entryIndex).AlphaLevel = 11 Then
                Dim minutesValue, secondsValue As Integer
                minutesValue = AppState.SelectedEntries(entryIndex).Rank
                secondsValue = AppState.SelectedEntries(entryIndex).SortIndex
                timeText = minutesValue * 60 + secondsValue & "秒後"
            End If

            ' AlphaLevel 13 shows hours and minutes as total minutes, so 1 hour 5 gives 65.
            If AppState.SelectedEntries(entryIndex).AlphaLevel = 13 Then
                timeText = ""
                Dim hoursValue As Integer = AppState.SelectedEntries(entryIndex).UsageCount
                Dim minutesValue As Integer = AppState.SelectedEntries(entryIndex).Rank
                timeText = hoursValue * 60 + minutesValue & "分後"
            End If

            report = report & "　" & modeText & "　" & timeText

            report = report & vbCrLf & vbCrLf & "    EXE名  ：　 " & exeName & "        " & exeUsage

            ' An existing EXE adds its storage-location line. A missing one adds the not-found
            ' marker to the name line instead, and the raw path line follows in both cases.
            If exePath <> "" Then
                If File.Exists(exePath) = False Then
                    report = report & "  **** 存在せず ****"
                Else
                    report = report & vbCrLf & "    " & exeLocation
                End If
            End If

            report = report & vbCrLf & "    　　" & exePath & vbCrLf

            report = report & vbCrLf & "    ﾌｧｲﾙ名 ： 　" & fileName & "        " & fileUsage
            ' The file path may name either a file or a folder; either one counts as present and
            ' adds the location line.
            If filePath <> "" Then
                If File.Exists(filePath) = False Then
                    If Directory.Exists(filePath) = False Then
                        report = report & "  **** 存在せず ****"
                    Else
                        report = report & vbCrLf & "    " & fileLocation
                    End If
                Else
                    report = report & vbCrLf & "    " & fileLocation
                End If
            End If

            report = report & vbCrLf & "    　　" & filePath & vbCrLf

            If optionBefore = "" Then
                report = report & vbCrLf & "    オプション前　:　なし"
            Else
                report = report & vbCrLf & "    オプション前　:　「" & optionBefore & "」"
            End If
            If labelBefore = "" Then
                report = report & vbCrLf & "  　ラベル      なし　　　　　　"
            Else
                report = report & vbCrLf & "    ラベル    　* " & labelBefore
            End If
            report = report & "      " & beforeUsage & vbCrLf


            If optionAfter = "" Then
                report = report & vbCrLf & "    オプション後　:　なし"
            Else
                report = report & vbCrLf & "    オプション後　:　「" & optionAfter & "」"
            End If
            If labelAfter = "" Then
                report = report & vbCrLf & "  　ラベル      なし　　　　　　"
            Else
                report = report & vbCrLf & "    ラベル　    * " & labelAfter
            End If
            report = report & "      " & afterUsage

            report = report & vbCrLf
        Next


        ' The empty title is applied to the report window after it is shown.
        ShowReportWindow("", report)

    End Sub
    ''' <summary>
    ''' Opens at most one report window. _isReadOnly is set here and not cleared in this method, so
    ''' later calls return at once until other code resets it. The window is sized from the main tab
    ''' control and header panel, placed at this form's location, and kept in HelpFormInstance.
    ''' </summary>
    Private Sub ShowReportWindow(ByVal title As String, ByVal text As String)

        If _isReadOnly Then Exit Sub

        Dim reportForm As New ExplanationForm


        _isReadOnly = True

        With reportForm
            _isReadOnly = True
            .DescriptionBox.Text = text
            ShowDetailsCheckBox.Checked = False
            Me.Refresh()

            Dim horizontalMargin As Integer = MainTabControl.Left * 2
            Dim windowHeight As Integer = MainTabControl.Top * 2 + HeaderPanel.Top + HeaderPanel.Height + 32
            .Size = New Size(MainTabControl.Width + horizontalMargin, windowHeight)
            .Location = Me.Location
            ' The text box fills the client area minus the height of the size toggle button
            ' beneath it.
            .DescriptionBox.Size = New Size(.ClientSize.Width, .ClientSize.Height - .SizeToggleButton.Height)

            ' The font is 12 points scaled by ScaleFactor and _fontScale, using the input box's
            ' font family.
            .DescriptionBox.Font = New System.Drawing.Font(InputTextBox.Font.Name, 12 * ScaleFactor * _fontScale)
            .Show()
            .Text = title

            Dim attempt As Integer
            ' Tries Minimum, Minimum + 1 and so on until an assignment does not throw. The first
            ' accepted value is kept, and every failure is silently ignored.
            For attempt = 0 To 99999
                Try
                    .FontSizeTrackBar.Value = .FontSizeTrackBar.Minimum + attempt
                    Exit For
                Catch ex As Exception

                End Try
            Next

            ' The scaled font is set again after the track bar value changes, so this size is the
            ' one left on the box.
            .DescriptionBox.Font = New System.Drawing.Font(InputTextBox.Font.Name, 12 * ScaleFactor * _fontScale)
            .DescriptionBox.WordWrap = False

            ' Raising the report window, sending this form back, pumping pending messages and
            ' raising the window again leaves the report on top of the main form.
            .BringToFront()
            .Refresh()
            Me.SendToBack()
            Me.Refresh()
            Application.DoEvents()
            .BringToFront()
            .Refresh()

            HelpFormInstance = reportForm
        End With


    End Sub

    ''' <summary>
    ''' Arms a single edge test for the next mouse move over the hint label.
    ''' </summary>
    Private Sub ArmClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles HelpHintLabel.MouseEnter
        ClickArmed = True
    End Sub
    ''' <summary>
    ''' Uses the first mouse move after the pointer enters the hint label. If that point is within 3
    ''' pixels of the left or top edge, or within 4 pixels of the right or bottom edge, the label is
    ''' hidden and the panel marked closed. A 100-pixel-wide label treats x of 96 or more as the
    ''' edge. Any other point turns the label into an editor cue and opens the editor.
    ''' </summary>
    Private Sub HandleEdgeClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles HelpHintLabel.MouseMove
        Dim atEdge As Boolean = False

        If MouseBusy = True Then Exit Sub
        ' MouseBusy is set and never cleared in this handler, so after the first move this handler
        ' does nothing until other code resets the flag.
        MouseBusy = True

        If ClickArmed Then
            ClickArmed = False
            Dim mouseX As Integer
            Dim mouseY As Integer
            mouseX = e.X
            mouseY = e.Y
            If mouseX <= 3 Then
                atEdge = True
            End If
            If mouseY <= 3 Then
                atEdge = True
            End If
            If mouseX >= HelpHintLabel.Width - 4 Then
                atEdge = True
            End If
            If mouseY >= HelpHintLabel.Height - 4 Then
                atEdge = True
            End If


            If Not atEdge Then
                HelpHintLabel.BackColor = Color.Lavender
                HelpHintLabel.Text = ""


                InputTextBox.Enabled = False
                ShowEditor()

            End If

            If atEdge Then
                HelpHintLabel.Visible = False
                PanelOpen = False
            End If
        End If
    End Sub
    Private Sub HandleEmptyClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles AutoCheckBox.CheckedChanged

    End Sub
    Private Sub OnHoverStart(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles HoverLabel.MouseDown
        IsHovered = True

        ShowHoverPanel(1)

    End Sub
    ''' <summary>
    ''' Jumps to the schedule rule at ReadyCount. The first read only tests that the index is valid,
    ''' and an out-of-range index makes the double-click do nothing.
    ''' </summary>
    Private Sub OpenPrimaryEntry(ByVal sender As Object, ByVal e As System.EventArgs) Handles PrimaryEntryLabel.DoubleClick

        Dim optionText As String

        Try
            optionText = AppState.ScheduleRules(AppState.ReadyCount).Name
        Catch ex As Exception
            Exit Sub
        End Try

        AppState.SnapX = AppState.ReadyCount

        optionText = AppState.ScheduleRules(AppState.ReadyCount).Name
        ' True marks the primary side; OpenSecondaryEntry passes False for the same navigation.
        ScrollToOption(optionText, True)
        ' IsNavigating is raised before OnItemSelected so the selection handler can tell this call
        ' came from navigation.
        IsNavigating = True
        OnItemSelected(sender, e)


    End Sub
    ''' <summary>
    ''' Same as OpenPrimaryEntry, but for the rule at ReadCount.
    ''' </summary>
    Private Sub OpenSecondaryEntry(ByVal sender As Object, ByVal e As System.EventArgs) Handles SecondaryEntryLabel.DoubleClick

        Dim optionText As String

        Try
            optionText = AppState.ScheduleRules(AppState.ReadCount).Name
        Catch ex As Exception
            Exit Sub
        End Try

        AppState.SnapX = AppState.ReadCount

        optionText = AppState.ScheduleRules(AppState.ReadCount).Name
        ScrollToOption(optionText, False)
        IsNavigating = True
        OnItemSelected(sender, e)


    End Sub
    ''' <summary>
    ''' Moves the selection to the next enabled entry in display order after the current row,
    ''' wrapping to the start. If no other enabled entry exists it keeps the current one, and it
    ''' does nothing when no entry is enabled.
    ''' </summary>
    Private Sub SelectActiveEntry(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim nextEntry As Integer
        Dim currentPos As Integer = -1
        Dim anyEnabled As Boolean = False

        Dim scanPos, scanEntry As Integer

        For scanPos = 0 To AppState.SelectedEntries.Length - 1
            scanEntry = AppState.WindowBoundsList(scanPos).HeightValue

            If AppState.SelectedEntries(scanPos).IsEnabled = True Then
                anyEnabled = True
            End If

            ' currentPos stays -1 when SelectedRow is not shown at any display position.
            If scanEntry = AppState.SelectedRow Then
                currentPos = scanPos
            End If

        Next

        If anyEnabled = False Then Exit Sub

        nextEntry = -1
        Dim forwardPos, forwardEntry As Integer

        For forwardPos = currentPos + 1 To AppState.SelectedEntries.Length - 1
            forwardEntry = AppState.WindowBoundsList(forwardPos).HeightValue

            If AppState.SelectedEntries(forwardEntry).IsEnabled = True Then
                nextEntry = forwardEntry
                ' Setting the loop variable past the end stops the scan after this pass, so the
                ' first match is kept.
                forwardPos = 10000
            End If
        Next

        If nextEntry = -1 Then
            Dim wrapPos, wrapEntry As Integer

            For wrapPos = 0 To currentPos - 1
                wrapEntry = AppState.WindowBoundsList(wrapPos).HeightValue

                If AppState.SelectedEntries(wrapEntry).IsEnabled = True Then
                    nextEntry = wrapEntry
                    wrapPos = 10000
                End If
            Next
        End If

        If nextEntry = -1 Then
            Dim currentEntry As Integer
            currentEntry = AppState.WindowBoundsList(currentPos).HeightValue
            nextEntry = currentEntry
        End If

        ' The second combo box is reset to its first item, followed by a half-second pause, before
        ' selecting.
        If SecondComboBox.SelectedIndex <> 0 Then
            SecondComboBox.SelectedIndex = 0
            System.Threading.Thread.Sleep(500)
        End If

        SelectEntry(nextEntry)


    End Sub

    Private Sub OnRefreshRequested2(ByVal sender As Object, ByVal e As System.EventArgs) Handles RefreshLabel1.DoubleClick, RefreshLabel2.DoubleClick
        RefreshActiveIndex()
    End Sub

    ''' <summary>
    ''' Picks the entry to select from the current schedule stamps. Day-type entries (AlphaLevel 11)
    ''' are matched by CreatedAt against AppState.EndTime, and all other entries against
    ''' AppState.LastStopTime. For each kind, the search finds the next match after the last chosen
    ''' entry in display order, wrapping around to include that entry itself. When a stamp has
    ''' changed since the previous call, the first enabled match of that kind is used instead. If
    ''' both kinds have a match, the one whose stamp is earlier wins. With no match at all, the last
    ''' chosen entry is selected again.
    ''' </summary>
    Public Sub RefreshActiveIndex()

        Dim usedFallback As Boolean

        Dim target, dayNext, timeNext, dayActive, timeActive, position As Integer
        Dim searchPos, searchEntry As Integer
        Dim dayPos, dayEntry, dayNextPos, dayNextEntry As Integer
        Dim dayWrapPos, dayWrapEntry As Integer
        Dim timePos, timeEntry As Integer
        Dim timeNextPos, timeNextEntry As Integer
        Dim timeWrapPos, timeWrapEntry As Integer
        Dim fallbackEntry As Integer

        ' Static guard against re-entry. It is cleared before SelectEntry runs, so a SelectEntry
        ' that leads back here is processed normally.
        Static IsRefreshing As Boolean = False
        If IsRefreshing = True Then Exit Sub
        IsRefreshing = True
        ' With no entries there is nothing to select, and the index kept below stays in range.
        If AppState.SelectedEntries.Length = 0 Then IsRefreshing = False : Exit Sub

        Static CurrentIndex2 As Integer = 0      '指定された順番
        ' The remembered index is clamped to the last entry when the list has shrunk. A value of
        ' -1 is not raised.
        If CurrentIndex2 >= AppState.SelectedEntries.Length - 1 Then CurrentIndex2 = AppState.SelectedEntries.Length - 1

        target = -1
        position = -1
        For searchPos = 0 To AppState.SelectedEntries.Length - 1
            searchEntry = AppState.WindowBoundsList(searchPos).HeightValue

            ' position becomes the display position of the last chosen entry, or stays -1 if it is
            ' not found.
            If searchEntry = CurrentIndex2 Then
                position = searchPos
                searchPos = 100000
            End If
        Next

        dayActive = -1
        timeActive = -1
        For dayPos = 0 To AppState.SelectedEntries.Length - 1
            dayEntry = AppState.WindowBoundsList(dayPos).HeightValue

            If AppState.SelectedEntries(dayEntry).AlphaLevel = 11 Then
                If AppState.SelectedEntries(dayEntry).CreatedAt = AppState.EndTime Then
                    If AppState.SelectedEntries(dayEntry).IsEnabled Then
                        dayActive = dayEntry
                        dayPos = 10000
                    End If
                End If
            End If
        Next

        ' The wrap-around scan runs from 0 through position inclusive, so the last chosen entry
        ' can be found again when it is the only match.
        dayNext = -1
        timeNext = -1
        For dayNextPos = position + 1 To AppState.SelectedEntries.Length - 1
            dayNextEntry = AppState.WindowBoundsList(dayNextPos).HeightValue

            If AppState.SelectedEntries(dayNextEntry).AlphaLevel = 11 Then
                If AppState.SelectedEntries(dayNextEntry).CreatedAt = AppState.EndTime Then
                    dayNext = dayNextEntry
                    dayNextPos = 10000
                End If
            End If
        Next

        If dayNext = -1 Then
            For dayWrapPos = 0 To position
                dayWrapEntry = AppState.WindowBoundsList(dayWrapPos).HeightValue

                If AppState.SelectedEntries(dayWrapEntry).AlphaLevel = 11 Then
                    If AppState.SelectedEntries(dayWrapEntry).CreatedAt = AppState.EndTime Then
                        dayNext = dayWrapEntry
                        dayWrapPos = 10000
                    End If
                End If
            Next
        End If

        For timePos = 0 To AppState.SelectedEntries.Length - 1
            timeEntry = AppState.WindowBoundsList(timePos).HeightValue

            If AppState.SelectedEntries(timeEntry).AlphaLevel <> 11 Then
                If AppState.SelectedEntries(timeEntry).CreatedAt = AppState.LastStopTime Then
                    If AppState.SelectedEntries(timeEntry).IsEnabled Then
                        timeActive = timeEntry
                        timePos = 10000
                    End If
                End If
            End If
        Next

        For timeNextPos = position + 1 To AppState.SelectedEntries.Length - 1
            timeNextEntry = AppState.WindowBoundsList(timeNextPos).HeightValue

            If AppState.SelectedEntries(timeNextEntry).AlphaLevel <> 11 Then
                If AppState.SelectedEntries(timeNextEntry).CreatedAt = AppState.LastStopTime Then
                    timeNext = timeNextEntry
                    timeNextPos = 10000
                End If
            End If
        Next

        If timeNext = -1 Then
            For timeWrapPos = 0 To position
                timeWrapEntry = AppState.WindowBoundsList(timeWrapPos).HeightValue

                If AppState.SelectedEntries(timeWrapEntry).AlphaLevel <> 11 Then
                    If AppState.SelectedEntries(timeWrapEntry).CreatedAt = AppState.LastStopTime Then
                        timeNext = timeWrapEntry
                        timeWrapPos = 10000
                    End If
                End If
            Next
        End If

        ' LastDayStamp and LastTimeStamp are updated here, so the enabled-first preference applies
        ' only on the first call after a stamp changes.
        If LastDayStamp <> AppState.EndTime Then
            LastDayStamp = AppState.EndTime
            If dayActive <> -1 Then
                dayNext = dayActive
            End If
        End If

        If LastTimeStamp <> AppState.LastStopTime Then
            LastTimeStamp = AppState.LastStopTime
            If timeActive <> -1 Then
                timeNext = timeActive
            End If
        End If

        If dayNext <> -1 And timeNext <> -1 Then
            ' Example: an EndTime of 08:00 and a LastStopTime of 09:00 choose the day-type entry;
            ' equal stamps choose the time-type entry.
            If AppState.EndTime < AppState.LastStopTime Then
                target = dayNext
            Else
                target = timeNext
            End If
        Else
            If dayNext <> -1 Then
                target = dayNext
            ElseIf timeNext <> -1 Then
                target = timeNext
            End If
        End If


        usedFallback = False
        If target = -1 Then
            usedFallback = True
            ' The fallback reads the bounds list at position, which relies on the earlier search
            ' having found the last chosen entry.
            fallbackEntry = AppState.WindowBoundsList(position).HeightValue
            target = fallbackEntry
        End If

        IsRefreshing = False

        ' Stored so the next call searches onward from this entry.
        CurrentIndex2 = target

        SelectEntry(target)
    End Sub

    ''' <summary>
    ''' Tints the panel by time of day in four six-hour bands, repainting only when the hour
    ''' changes. For example, hour 14 gives (255, 255, 212) and hour 23 gives (222, 235, 255). While
    ''' MinimizeOnStart is set, the panel is gray and ForceColorRefresh is raised, so the first
    ''' normal call afterwards repaints even within the same hour.
    ''' </summary>
    Public Sub UpdateHourlyBackground()

        If AppState.MinimizeOnStart Then
            Panel.BackColor = Color.Gray
            Panel.Refresh()
            ForceColorRefresh = True
            Exit Sub
        End If

        ' Static value kept between calls. The initial -1 never equals a real hour, so the first
        ' call always paints.
        Static LastHour As Integer = -1

        Dim currentHour As Integer
        Dim hourColor As Color

        currentHour = Now.Hour

        If ForceColorRefresh Then
            ForceColorRefresh = False
        Else
            If LastHour = currentHour Then Exit Sub
        End If

        LastHour = currentHour

        hourColor = Color.White
        Select Case currentHour
            Case 4, 5, 6, 7, 8, 9
                hourColor = Color.FromArgb(222, 255, 202)
            Case 10, 11, 12, 13, 14, 15
                hourColor = Color.FromArgb(255, 255, 212)
            Case 16, 17, 18, 19, 20, 21
                hourColor = Color.FromArgb(255, 232, 192)
            Case 22, 23, 0, 1, 2, 3
                hourColor = Color.FromArgb(222, 235, 255)
        End Select

        Panel.BackColor = hourColor
        Panel.Refresh()
    End Sub
    ''' <summary>
    ''' Centers the form on the working area given by AppState.WorkAreaWidth and WorkAreaHeight,
    ''' offset by the screen's working-area origin. For example, 1920 by 1040 at origin 0,0 with an
    ''' 800 by 600 form gives left 560 and top 220.
    ''' </summary>
    Private Sub CenterOnScreen(ByVal sender As Object, ByVal e As System.EventArgs) Handles Panel.DoubleClick

        Dim centerX As Integer
        Dim centerY As Integer
        Dim newLeft As Integer
        Dim newTop As Integer
        Dim area As System.Drawing.Rectangle

        area = Global.App.Settings.AppHost.DisplayHelper.Screen.WorkingArea
        centerX = CInt(AppState.WorkAreaWidth / 2 + area.X)
        centerY = CInt(AppState.WorkAreaHeight / 2 + area.Y)

        newLeft = CInt(centerX - Me.Width / 2)
        newTop = CInt(centerY - Me.Height / 2)

        ' Only the top is clamped, so the title bar cannot go above the screen; a negative left is
        ' kept.
        If newTop < 0 Then newTop = 0


        Me.Location = New Point(newLeft, newTop)
    End Sub


#End Region

End Class

' Shows run notices for launched programs and a help-then-viewer launch sequence, converts points
' between an image and a view that scales it to fill and crops the overflow, registers viewer
' options, and scrolls two panels step by step. The methods share state held in AppState: the
' ScheduleRules, MenuItems, AlternateMenuItems and SelectedEntries arrays, plus flags such as
' IsLoadComplete, and the form's own _isClosing, _isReadOnly and IsMenuOpen. RegisterViewerOption
' appends a rule and then runs a fixed chain of refresh calls ending in RefreshFileIndex, which
' moves ScaleFactor and DragStartY toward their targets. CalculateImageFit and MapViewToImage
' apply the same fit rule in opposite directions, so one undoes the other.
Partial Public Class MainForm2
    Inherits Form

    ''' <summary>
    ''' Set to False when the popup menu's drop-down closes in OnContextMenuClosing2.
    ''' </summary>
    Public IsMenuOpen As Boolean

    ''' <summary>
    ''' Builds a RunNoticeForm naming what is about to run. It returns early when the tray is not in
    ''' use, when exePath names the semi-transparent viewer, or when all four inputs are empty. The
    ''' parameters are Object and are compared with strings through late binding, so callers pass
    ''' strings. The first non-empty input among exe, file, command and second command sets the
    ''' title and the action word.
    ''' </summary>
    Private Sub ShowExecuteDialog(ByVal exePath As Object, ByVal filePath As Object, commandText As Object, commandText2 As Object)
        'LP実行

        Dim frm As RunNoticeForm
        Dim displayName As String = ""
        Dim targetName As String = ""


        If AppState.UseSystemTray = False Then
            Exit Sub
        End If

        ' A leading quote drops the first and last characters, so "C:\a.exe" in quotes becomes
        ' C:\a.exe.
        If Mid(CStr(exePath), 1, 1) = """" Then
            exePath = Mid(CStr(exePath), 2, Len(exePath) - 2)
        End If

        If Mid(CStr(filePath), 1, 1) = """" Then
            filePath = Mid(CStr(filePath), 2, Len(filePath) - 2)
        End If

        If exePath <> "" Then
            If exePath = AppState.SemiTransparentViewerExeName Then Exit Sub
        End If

        ' Repeats the viewer check ignoring case, which catches names that differ only in
        ' capitals.
        If exePath <> "" Then
            If exePath.ToLower() = AppState.SemiTransparentViewerExeName.ToLower Then Exit Sub
        End If


        If exePath <> "" Then
            If System.IO.File.Exists(CStr(exePath)) = True Then
                If System.IO.Path.GetFileName(CStr(exePath)) = AppState.SemiTransparentViewerExeName Then
                    Exit Sub
                End If
                If System.IO.File.Exists(AppState.SemiTransparentViewerExeName) = True Then
                    If System.IO.Path.GetFileName(CStr(exePath)) = System.IO.Path.GetFileName(AppState.SemiTransparentViewerExeName) Then
                        Exit Sub
                    End If
                    ' Padding with eight dots makes sure Mid always returns nine characters, even
                    ' for short names. Any file whose name starts with these nine characters in
                    ' lowercase (for example 半透明viewer2.exe) is treated as the viewer. This check
                    ' runs only when both exePath and the viewer path exist as files.
                    Dim namePrefix As String = System.IO.Path.GetFileName(CStr(exePath)) & "........"
                    namePrefix = (Mid(namePrefix, 1, 9)).ToLower
                    If namePrefix = "半透明viewer" Then
                        Exit Sub
                    End If
                End If
            End If

            ' Only an exact match with one of these command lines sets a display name. Otherwise
            ' displayName stays empty, and the exe's file name is used as the title.
            Select Case CStr(exePath)
                Case AppState.ViewerCommandLine
                    displayName = "エクスプローラ"
                Case AppState.TimerCommandLine
                    displayName = "タスクマネージャ"
                Case AppState.ShortcutFileName
                    displayName = "メディアプレーヤー"
                Case AppState.HelpFileName
                    displayName = "ｲﾝﾀｰﾈｯﾄｴｸｽﾌﾟﾛｰﾗ"
                Case AppState.EdgeExeName
                    displayName = "MicrosoftEdge"
            End Select
        End If

        If filePath <> "" Then
            targetName = filePath
            If Mid(targetName, 1, 1) = """" Then
                targetName = Mid(targetName, 2, Len(targetName) - 2)
            End If
            Dim shortName As String = targetName
            ' For drive paths, the base name is cut to 15 characters plus "～" when it has 15 or
            ' more, and the extension is kept. C:\docs\abcdefghijklmnopq.txt becomes
            ' abcdefghijklmno～.txt, and a base name of exactly 15 characters still gets the mark.
            If Mid(targetName, 2, 2) = ":\" Then
                shortName = System.IO.Path.GetFileNameWithoutExtension(targetName)
                If Len(shortName) >= 15 Then
                    shortName = Mid(shortName, 1, 15) & "～"
                End If
                shortName = shortName & System.IO.Path.GetExtension(targetName)
                targetName = shortName
            End If

            If Mid(CStr(filePath), 1, 1) = """" Then
                filePath = Mid(CStr(filePath), 2, Len(filePath) - 2)
            End If
            ' Paths without a drive prefix, such as relative or UNC paths, show their plain file
            ' name without shortening.
            If Mid(CStr(filePath), 2, 2) <> ":\" Then
                targetName = System.IO.Path.GetFileName(CStr(filePath))
            End If
        End If

        ' Uses And rather than AndAlso, so all four comparisons are evaluated.
        If exePath = "" And filePath = "" And commandText = "" And commandText2 = "" Then
            Exit Sub
        End If

        ' _isClosing stays True only while the notice form is built, and is reset on both exits
        ' below.
        _isClosing = True

        ' ShowMessageForm sets this flag to False, so the two notice paths leave it in opposite
        ' states.
        AppState.IsLoadComplete = True

        frm = New RunNoticeForm
        frm.ControlBox = False

        Dim titleText As String = ""
        Dim actionText As String = "実行"
        Dim targetLine As String = ""

        If CStr(exePath) <> "" Then
            titleText = exePath
            titleText = System.IO.Path.GetFileName(titleText)
            actionText = "EXE実行"
            If displayName <> "" Then
                titleText = displayName
            End If
            ' When a target file is known, the message names the file on its own line, not the
            ' exe, and the method returns here. The title is still the exe name or its display
            ' name.
            If targetName <> "" Then
                targetLine = targetName & vbCrLf
                frm.MessageLabel.Text = actionText & vbCrLf & targetLine & "を実行します"
                frm.Text = titleText
                ' The label is refreshed before and after Show so its text is painted at once.
                frm.MessageLabel.Refresh()
                frm.Show()
                frm.MessageLabel.Refresh()
                _isClosing = False
                Exit Sub
            End If
        ElseIf CStr(filePath) <> "" Then
            titleText = filePath
            If Mid(titleText, 1, 1) = """" Then
                titleText = Mid(titleText, 2, Len(titleText) - 2)
            End If
            titleText = System.IO.Path.GetFileName(titleText)
            actionText = "ファイル実行"
        ElseIf commandText <> "" Then
            titleText = commandText
            actionText = "コマンド実行"
        ElseIf commandText2 <> "" Then
            titleText = commandText2
            actionText = "コマンド実行"
        End If

        frm.MessageLabel.Text = actionText & vbCrLf & titleText & vbCrLf & "を実行します"
        frm.Text = titleText
        frm.Show()

        _isClosing = False

    End Sub

    ''' <summary>
    ''' Shows a plain notice with the given message. The title is set only after the form is
    ''' visible.
    ''' </summary>
    Public Sub ShowMessageForm(ByVal title As String, ByVal message As String)

        AppState.IsLoadComplete = False

        Dim noticeForm As New RunNoticeForm
        noticeForm.MessageLabel.Text = message
        noticeForm.MessageLabel.Refresh()
        noticeForm.Show()
        noticeForm.MessageLabel.Refresh()

        noticeForm.Text = title

    End Sub

    Private Sub OnPlaceholderEvent(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub OnBlankEvent(ByVal sender As Object, ByVal e As System.EventArgs)


    End Sub

    ''' <summary>
    ''' Rebuilds references when the refresh command fires.
    ''' </summary>
    Private Sub OnRefreshClicked(ByVal sender As Object, ByVal e As System.EventArgs)
        ResolveReferences()
    End Sub


    ''' <summary>
    ''' For each selected entry, turns on the rule at its PositionX and turns off the rule at its
    ''' PositionY. Both positions must be valid indexes into ScheduleRules. When the two positions
    ''' are equal, the rule ends inactive because the disable step runs second. Playback resumes
    ''' before the schedule is redrawn.
    ''' </summary>
    Private Sub OnClearAllFlags(ByVal sender As Object, ByVal e As System.EventArgs) '調整

        Dim i As Integer
        Dim enableIndex As Integer
        Dim wasActive As Boolean
        Dim disableIndex As Integer
        Dim isActive As Boolean

        For i = 0 To AppState.SelectedEntries.Length - 1
            enableIndex = AppState.SelectedEntries(i).PositionX
            wasActive = AppState.ScheduleRules(enableIndex).IsActive
            If wasActive = False Then
                AppState.ScheduleRules(enableIndex).IsActive = True
            End If

            disableIndex = AppState.SelectedEntries(i).PositionY
            isActive = AppState.ScheduleRules(disableIndex).IsActive
            If isActive = True Then
                AppState.ScheduleRules(disableIndex).IsActive = False
            End If

        Next

        ResumePlayback()
        RefreshSchedule()


    End Sub

    ''' <summary>
    ''' Maps an image point to view coordinates. The scale is chosen so that one axis fills the
    ''' view, and the overflow on the other axis is split evenly between both sides. Example: image
    ''' 201x101 and view 101x101 become 200x100 and 100x100 after the decrements. The image ratio 2
    ''' is above the view ratio 1, so the scale is 100/100 = 1, and viewX = imageX − (200 − 100)/2 =
    ''' imageX − 50.
    ''' </summary>
    Public Sub CalculateImageFit(ByRef viewX As Single, ByRef viewY As Single, ByVal imageX As Single, ByVal imageY As Single, ByVal imageWidth As Single, ByVal imageHeight As Single, ByVal viewWidth As Single, ByVal viewHeight As Single)
        '画像位置補正

        Dim imageRatio As Single
        Dim viewRatio As Single

        Dim fittedHeight As Single
        Dim offsetY As Single

        ' Sizes become last-pixel indexes, so a coordinate of width−1 lands on the far edge. A
        ' size of 1 becomes 0, which triggers the message below and leaves the ByRef outputs
        ' unchanged.
        imageWidth -= 1
        imageHeight -= 1
        viewWidth -= 1
        viewHeight -= 1

        If viewWidth = 0 Or viewHeight = 0 Or imageWidth = 0 Or imageHeight = 0 Then

            AppState.ShowInfoMessage("画像の大きさが０は計算できません")

            Exit Sub
        End If


        imageRatio = imageWidth / imageHeight
        viewRatio = viewWidth / viewHeight

        ' The image is relatively taller than the view, so width fills the view and the vertical
        ' overflow is centred.
        If imageRatio <= viewRatio Then
            fittedHeight = (imageHeight / imageWidth * viewWidth)
            offsetY = (imageHeight / imageWidth * viewWidth - viewHeight) / 2
            viewX = (imageX / imageWidth * viewWidth)
            viewY = (imageY / imageWidth * viewWidth)
            viewY -= (imageHeight / imageWidth * viewWidth - viewHeight) / 2
        Else
            viewX = (imageX / imageHeight * viewHeight)
            viewY = (imageY / imageHeight * viewHeight)
            viewX -= ((imageWidth / imageHeight * viewHeight) - viewWidth) / 2
        End If


    End Sub

    ''' <summary>
    ''' Inverse of CalculateImageFit: it adds back half the overflow, then divides by the same
    ''' scale. With the example sizes from there, viewX 0 becomes x = 50, then 50/100*100 = image x
    ''' 50.
    ''' </summary>
    Public Sub MapViewToImage(ByVal viewX As Single, ByVal viewY As Single, ByRef imageX As Single, ByRef imageY As Single, ByVal imageWidth As Single, ByVal imageHeight As Single, ByVal viewWidth As Single, ByVal viewHeight As Single)
        '座標補正

        Dim viewRatio As Single
        Dim imageRatio As Single

        Dim x As Single
        Dim y As Single
        Dim resultX As Single
        Dim resultY As Single

        imageWidth -= 1
        imageHeight -= 1
        viewWidth -= 1
        viewHeight -= 1

        If viewWidth = 0 Or viewHeight = 0 Or imageWidth = 0 Or imageHeight = 0 Then

            AppState.ShowInfoMessage("画像の大きさが０は計算できません")

            Exit Sub
        End If

        x = viewX
        y = viewY
        imageRatio = imageWidth / imageHeight
        viewRatio = viewWidth / viewHeight

        If imageRatio <= viewRatio Then

            y += ((imageHeight / imageWidth * viewWidth) - viewHeight) / 2
            resultX = (x / viewWidth * imageWidth)
            resultY = (y / viewWidth * imageWidth)

        Else

            x += ((imageWidth / imageHeight * viewHeight) - viewWidth) / 2

            resultX = (x / viewHeight * imageHeight)
            resultY = (y / viewHeight * imageHeight)

        End If

        imageX = resultX
        imageY = (resultY)


    End Sub

    Private Sub OnHelpButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles HelpButton.Click

        OpenHelpOrLaunchViewer()

    End Sub

    ''' <summary>
    ''' If not read-only, asks whether to open the options manual, and on Yes shows it in an
    ''' ExplanationForm when the file exists. Opening the manual sets _isReadOnly, so later calls
    ''' skip the prompt. After that the method hides both main forms, puts a marker on the
    ''' clipboard, starts the viewer with Shell and blocks for about three seconds before setting
    ''' _isLaunched.
    ''' </summary>
    Public Sub OpenHelpOrLaunchViewer()

        Dim helpPath As String
        Dim prompt As String
        Dim extraWidth As Integer
        Dim formHeight As Integer

        If _isReadOnly = False Then
            Static _helpPromptShown As Boolean = False
            _helpPromptShown = False
            If _helpPromptShown = False Then
                _helpPromptShown = True
                prompt = "半透明Viewerオプションの説明書を開きますか"
                If AppState.ShowMessage(prompt, MsgBoxStyle.YesNo) = vbYes Then
                    '----------------------------------------
                    '表示
                    '----------------------------------------

                    helpPath = Application.StartupPath & "\説明書\" & "※半透明Viewerのオプション一覧_説明書" & ".txt"

                    ' A missing manual skips the manual window only; the viewer is still
                    ' launched.
                    If System.IO.File.Exists(helpPath) = True Then

                    Dim frm As ExplanationForm
                    frm = New ExplanationForm()

                    With frm
                        '----------------------------------------
                        '初期処理。通常ここで、テキストやラベルに
                        '情報を設定したり、隠すコントロールを隠し
                        'たりする。
                        _isReadOnly = True

                        ' The box starts at 9 point, scaled by ScaleFactor and _fontScale, and is
                        ' set to 12 point after Show.
                        .DescriptionBox.Font = New Font(InputTextBox.Font.Name, 9 * ScaleFactor * _fontScale)

                        .DescriptionBox.Text = System.IO.File.ReadAllText(helpPath, System.Text.Encoding.Default)
                        .Text = System.IO.Path.GetFileNameWithoutExtension(helpPath)
                        ShowDetailsCheckBox.Checked = False

                        'ここでFormのサイズを再設定するか決めます。
                        '(元のサイズが適切なら設定不要です)

                        'Refresh メソッドを呼び出して表示を更新します。
                        Me.Refresh()
                        ' The window is as wide as the tab control plus its left margin on each
                        ' side. With Left 10 and Width 600 it is 620 wide. Its height is twice the
                        ' tab's top offset plus the bottom of UpperPanel, plus 32.
                        extraWidth = MainTabControl.Left * 2
                        formHeight = MainTabControl.Top * 2 + UpperPanel.Top + UpperPanel.Height + 32


                        .Size = New Size(MainTabControl.Width + extraWidth, formHeight)

                        .Location = Me.Location

                        ' The description box fills the client area except for the height of the
                        ' size toggle button.
                        .DescriptionBox.Size = New Size(.ClientSize.Width, .ClientSize.Height - .SizeToggleButton.Height)
                        '----------------------------------------

                        .Show()
                        '----------------------------------------
                        '初期処理その２。
                        '初期処理その２。
                        .DescriptionBox.Font = New Font(InputTextBox.Font.Name, 12 * ScaleFactor * _fontScale)
                        .DescriptionBox.WordWrap = True
                        .WordWrapCheckBox.Checked = True
                        .DescriptionBox.Refresh()
                        .Refresh()
                        '----------------------------------------
                        HelpFormInstance = frm
                    End With
                    End If

                End If

            End If
        End If

        IsBusy = True

        My.Forms.MainForm.ShowInTaskbar = False

        'Ｗｉｎ、タスクバーの順　かつ、２度　全てを透明にする
        HiddenForLaunch = True
        Me.Hide()
        My.Forms.MainForm.Hide()

        'ガード処理　アイコンフラッシュウィンドウを削除したバージョンだと
        'Ｗｉｎタイトル、タスクバーによっては　完全に透明にできないことがある
        'このため１秒待ちをして２度消しておく
        System.Threading.Thread.Sleep(500)
        System.Threading.Thread.Sleep(500)

        Me.Hide()
        My.Forms.MainForm.Hide()
        ' A further half-second wait after the second hide, before the clipboard is set and the
        ' viewer starts.
        System.Threading.Thread.Sleep(500)

        MenuItem01.Enabled = False

        'コピー用に　WinComStartを入れる
        My.Computer.Clipboard.Clear()
        ' The clipboard is cleared and then set to this fixed text before the viewer process is
        ' started.
        My.Computer.Clipboard.SetText("WinComStart")


        ' Shell returns without waiting for the viewer to exit; its process id is not kept.
        Shell(AppState.ViewerCommandExeName, AppWinStyle.NormalFocus)

        ' Blocks the UI thread for 61 passes of 50 ms, about 3.05 seconds.
        RunDelayLoop(CInt(60))

        _isLaunched = True


    End Sub

    ''' <summary>
    ''' Waits by sleeping 50 ms per pass, for repeatCount + 1 passes because the For bound is
    ''' inclusive. Each pass also builds a 4002-character string.
    ''' </summary>
    Private Sub RunDelayLoop(ByVal repeatCount As Integer)
        Dim padding As String
        Dim keyText As String
        Dim i As Integer

        Const PaddingLength As Integer = 2000

        padding = Space(PaddingLength) & "#"

        For i = 0 To repeatCount
            keyText = ""

            '以前は1000文字だったが、Keyが録れなくなった（フォーカスは取れる。もしくはAppActivateを利用する）
            '他の文字でも同じかは未検証
            keyText = padding & padding

            Threading.Thread.Sleep(50)

        Next
    End Sub

    ''' <summary>
    ''' Returns when the highest rule index is above AppState.RefreshIntervalMs, so that value caps
    ''' how many rules can exist. Otherwise it asks before appending a new inactive rule named
    ''' optionName, unless an inactive rule with that name already exists. The new rule is linked to
    ''' the viewer's menu entry.
    ''' </summary>
    Private Sub RegisterViewerOption(ByVal optionName As String)

        If AppState.ScheduleRules.Length - 1 > AppState.RefreshIntervalMs Then
            Exit Sub
        End If


        Dim alreadyRegistered As Boolean = False
        Dim i As Integer
        Dim isActive As Boolean

        ' Only inactive rules count as duplicates, so an active rule with the same name does not
        ' stop the prompt.
        For i = 0 To AppState.ScheduleRules.Length - 1
            isActive = AppState.ScheduleRules(i).IsActive
            If isActive = False Then
                Dim ruleName As String
                ruleName = AppState.ScheduleRules(i).Name
                If ruleName = optionName Then
                    alreadyRegistered = True
                End If
            End If
        Next

        Dim menuIndex As Integer = 0
        Dim j As Integer = 1
        ' Searches from index 1 and ignores case. Setting j to 10000 ends the loop at the first
        ' match, and menuIndex stays 0 when nothing matches.
        For j = 1 To AppState.MenuItems.Length - 1
            Dim menuPath As String = AppState.MenuItems(j).Title.ToLower

            If menuPath = AppState.SemiTransparentViewerExeName.ToLower Then
                menuIndex = j
                j = 10000
            End If
        Next

        Me.Show()
        If alreadyRegistered = False Then

            If AppState.ShowMessage("「" & optionName & "」" & vbCrLf _
                                & "このViewerオプションを登録しますか", MsgBoxStyle.YesNo) = MsgBoxResult.No Then
                Exit Sub
            End If

            Dim newIndex As Integer

            ' With 5 rules, newIndex is 4, ReDim Preserve makes 6 elements, and the new rule goes
            ' to index 5.
            newIndex = AppState.ScheduleRules.Length - 1

            ReDim Preserve AppState.ScheduleRules(newIndex + 1)

            newIndex += 1

            '新規にオプション追加

            AppState.ScheduleRules(newIndex).Name = optionName

            AppState.ScheduleRules(newIndex).IsActive = False

            ' RetryLimit holds the viewer's menu index, and Message copies that menu item's
            ' caption.
            AppState.ScheduleRules(newIndex).RetryLimit = menuIndex
            AppState.ScheduleRules(newIndex).Message = AppState.MenuItems(menuIndex).Caption
            ' Comment is left unset when the first text box is empty.
            If FirstTextBox.Text <> "" Then
                AppState.ScheduleRules(newIndex).Comment = FirstTextBox.Text
            End If


            ' The new rule is in the array before this chain runs. Entries are rebuilt, references
            ' resolved, the view scrolled to the option and repainted, playback resumed, and the
            ' panels animated.
            RefreshEntries2()

            SkipToNext()

            ResolveReferences()
            ScrollToOption(optionName, False)

            OptionsView.Refresh()

            ResumePlayback()

            RefreshFileIndex()

        End If


    End Sub

    ''' <summary>
    ''' Stores the viewer's menu index in ClickCount and the first image entry of AlternateMenuItems
    ''' in DragStartX. It then walks ScaleFactor pixel by pixel to ClickCount*ExeRowHeight,
    ''' repainting UpperPanel. In the same way it walks DragStartY to DragStartX*FontSize,
    ''' repainting ListPanel. When no match is found, ClickCount or DragStartX keeps its previous
    ''' value.
    ''' </summary>
    Private Sub RefreshFileIndex()

        Dim imagePath As String
        Dim extension As String
        Dim itemPath As String
        Dim j As Integer
        Dim candidatePath As String
        Dim x As Integer
        Dim y As Integer
        Dim directionY As Integer
        Dim directionX As Integer
        Dim refreshStepX As Integer
        Dim refreshStepY As Integer
        Dim i As Integer


        For i = 0 To AppState.MenuItems.Length - 1
            itemPath = AppState.MenuItems(i).Title
            If itemPath = AppState.SemiTransparentViewerExeName Then
                AppState.ClickCount = i
                i = 10000
            End If
        Next

        imagePath = AppState.AlternateMenuItems(AppState.DragStartX).Title
        extension = System.IO.Path.GetExtension(imagePath).ToLower

        Select Case extension
            Case ".png", ".bmp", ".gif", ".jpg", ".tif", ".tiff"

        End Select

        ' Only these six extensions count, compared in lowercase, so ".jpeg" is not matched.
        ' Setting j to 10000 keeps the first image found.
        For j = 0 To AppState.AlternateMenuItems.Length - 1
            candidatePath = AppState.AlternateMenuItems(j).Title
            extension = System.IO.Path.GetExtension(candidatePath).ToLower

            Select Case extension
                Case ".png", ".bmp", ".gif", ".jpg", ".tif", ".tiff"
                Case Else
                    Continue For

            End Select

            imagePath = candidatePath
            AppState.DragStartX = j
            j = 10000
        Next

        ' The target is the row index times the row height.
        Dim targetX As Integer = AppState.ClickCount * AppState.ExeRowHeight
        Dim currentX As Integer = CInt(AppState.ScaleFactor)
        Dim distanceX As Integer = Math.Abs(currentX - targetX)

        ' If the distance is under 2 rows, every pixel repaints. Under 10 rows, it repaints every
        ' distance/ExeRowHeight pixels. Otherwise the step is distance/100, about 100 repaints.
        ' Example: ExeRowHeight 20 and distance 100 give step 5.
        If distanceX < AppState.ExeRowHeight * 2 Then
            refreshStepX = 1
        ElseIf distanceX < AppState.ExeRowHeight * 10 Then
            ' Assigning a Double to an Integer rounds it. A distance of 50 with rows 20 high gives
            ' 2.5, which rounds to 2.
            refreshStepX = distanceX / AppState.ExeRowHeight
        Else
            refreshStepX = (distanceX / 100)
        End If

        ' Steps are ±1, so every pixel between the two positions is assigned, even though only
        ' multiples of the step are repainted.
        If AppState.ScaleFactor <= targetX Then
            directionX = 1
        Else
            directionX = -1
        End If

        ' The timer is off during the walk and turned back on after the last repaint.
        RefreshTimer.Enabled = False
        For x = currentX To targetX Step directionX
            AppState.ScaleFactor = x
            If x Mod refreshStepX = 0 Then UpperPanel.Refresh()
        Next
        ' The final repaint shows the end position even when the target is not a multiple of the
        ' step.
        UpperPanel.Refresh()
        RefreshTimer.Enabled = True


        ' Same walk as above, with FontSize as the row height and DragStartX as the row index.
        Dim targetY As Integer = AppState.DragStartX * AppState.FontSize
        Dim currentY As Integer = CInt(AppState.DragStartY)
        Dim distanceY As Integer = Math.Abs(currentY - targetY)

        If distanceY < AppState.FontSize * 2 Then
            refreshStepY = 1
        ElseIf distanceY < AppState.FontSize * 10 Then
            refreshStepY = distanceY / AppState.FontSize
        Else
            refreshStepY = (distanceY / 100)
        End If

        If AppState.DragStartY <= targetY Then
            directionY = 1
        Else
            directionY = -1
        End If

        RefreshTimer.Enabled = False
        For y = currentY To targetY Step directionY
            AppState.DragStartY = y
            If y Mod refreshStepY = 0 Then ListPanel.Refresh()
        Next
        ListPanel.Refresh()
        RefreshTimer.Enabled = True

    End Sub

    Private Sub OnContextMenuClosing2(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripDropDownClosingEventArgs)
        '以前ｸﾘｯｸイベント
        IsMenuOpen = False

    End Sub

    ''' <summary>
    ''' Moves the popup menu 5 pixels right. If the cursor is right of and below the menu's top-left
    ''' corner, the cursor is moved to 10 pixels above the menu's top at the same X. The Me terms
    ''' are multiplied by zero, so the menu's own coordinates are used as they are. Example: a menu
    ''' at Left 200 and Top 300 with the cursor at (250, 320) sends the cursor to (250, 290).
    ''' </summary>
    Private Sub PositionContextMenu(ByVal sender As Object, ByVal e As System.EventArgs)


        Dim cursorPos As System.Drawing.Point
        Dim menuLeft As Integer
        Dim menuTop As Integer

        PopupMenu.Left += 5
        cursorPos = System.Windows.Forms.Cursor.Position
        menuTop = Me.Top * 0 + PopupMenu.Top
        menuLeft = Me.Left * 0 + PopupMenu.Left

        If cursorPos.X > menuLeft AndAlso cursorPos.Y > menuTop Then
            Dim newPos As System.Drawing.Point
            newPos = New System.Drawing.Point(cursorPos.X, menuTop - 10)
            System.Windows.Forms.Cursor.Position = newPos
        End If

    End Sub

End Class

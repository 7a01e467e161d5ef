' Places the CPU gadget at a screen corner or leaves it free, restores the window and exits the
' program, drives the drag-and-drop registration dialogs, checks the saved executable list against
' its folder, and launches menu items. AppState.ButtonCount holds the placement code: 0 top-right,
' 1 bottom-right, 2 top-left, 3 bottom-left, 4 free. The radio handlers set that code and call
' ApplyScreenPosition, which writes the gadget position and mirrors it into
' AppState.ElapsedSeconds and StepCount for SyncControlsFromSettings to read back.
' AppState.ClickCount and DragStartX index MenuItems and AlternateMenuItems; the preview painters,
' launchers and drop handlers share those two indexes. The drop dialogs pass their results back
' through AppState.SelectedFileName and AppSettings fields, which ApplyDroppedSources then
' consumes.
Imports System.IO
Partial Public Class MainForm2
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Checking the box lays CpuMeterInstance over the meter at the same spot and size, at 0.7
    ''' opacity, so the meter can be dragged; unchecking hides it again and refreshes the launcher
    ''' view.
    ''' </summary>
    Private Sub OnTransparencyToggled(ByVal sender As Object, ByVal e As System.EventArgs) Handles EighthCheckBox.CheckedChanged
        Dim isChecked As Boolean
        isChecked = EighthCheckBox.Checked
        If isChecked = True Then
            ' The box stays disabled until the one-time message call returns, so it cannot be
            ' toggled again in the meantime.
            EighthCheckBox.Enabled = False
            ' A Static local keeps its value between calls, so the message appears only on the
            ' first check for this form instance.
            Static isFirstTransparencyRun As Boolean = True
            If isFirstTransparencyRun = True Then
                isFirstTransparencyRun = False
                AppState.ShowInfoMessage("透過を解除してCPU使用率画面を移動できるようにします" + vbNewLine + _
                    "CPU画面をドラッグして移動できます" + vbNewLine + _
                    "移動後はチェックを外すかCPU使用率をダブルクリックすれば" + vbNewLine + _
                    "通常透過表示に戻ります")
            End If
            EighthCheckBox.Enabled = True
            If AppState.IsAccentVisible = False Then
                ' Setting Checked raises NinthCheckBox's own CheckedChanged event, so the accent
                ' is turned on before the overlay appears.
                NinthCheckBox.Checked = True
            End If
            ' Selecting the free-position radio sets ButtonCount to 4 without moving the gadget,
            ' so a later drag is not snapped back to a corner.
            SeventhRadioButton.Checked = True
            AppState.CpuMeterInstance.Opacity = 0.7
            ' The overlay copies the gadget's stored PositionX/PositionY and size, so it covers
            ' the gadget exactly; the drag handle then fills the whole overlay from its origin.
            AppState.CpuMeterInstance.Left = AppState.CpuGadgetInstance.PositionX
            AppState.CpuMeterInstance.Top = AppState.CpuGadgetInstance.PositionY
            AppState.CpuMeterInstance.Width = AppState.CpuGadgetInstance.Width
            AppState.CpuMeterInstance.Height = AppState.CpuGadgetInstance.Height
            AppState.CpuMeterInstance.DragHandle.Width = AppState.CpuGadgetInstance.Width
            AppState.CpuMeterInstance.DragHandle.Height = AppState.CpuGadgetInstance.Height
            AppState.CpuMeterInstance.DragHandle.Left = 0
            AppState.CpuMeterInstance.DragHandle.Top = 0
            AppState.CpuMeterInstance.Show()
            ' TileColumns 0 and 4 use ToolbarBitmap and 1 uses SmallPanelBitmap; any other value
            ' leaves the gadget's image as it was.
            Select Case SharedState.TileColumns
                Case 0
                    AppState.CpuGadgetInstance.SetImage(AppState.ToolbarBitmap)
                Case 1
                    AppState.CpuGadgetInstance.SetImage(SharedState.SmallPanelBitmap)
                Case 4
                    AppState.CpuGadgetInstance.SetImage(AppState.ToolbarBitmap)
            End Select
            AppState.CpuGadgetInstance.Refresh()
        Else
            ' This branch also runs when ApplyScreenPosition clears the box, so choosing a corner
            ' hides the overlay.
            AppState.CpuMeterInstance.Hide()
            AppState.StartupSettingsInstance.RefreshView()
        End If
        EighthCheckBox.Refresh()
    End Sub

    ''' <summary>
    ''' Each corner handler returns early on the unchecking event, because CheckedChanged fires for
    ''' both the radio being cleared and the one being set. It then records the corner code and
    ''' repositions the gadget.
    ''' </summary>
    Private Sub OnTopLeftChecked(ByVal sender As Object, ByVal e As System.EventArgs) Handles EleventhRadioButton.CheckedChanged
        If EleventhRadioButton.Checked = False Then
            Exit Sub
        End If
        AppState.ButtonCount = 2
        ApplyScreenPosition()
    End Sub

    Private Sub OnBottomLeftChecked(ByVal sender As Object, ByVal e As System.EventArgs) Handles EighthRadioButton.CheckedChanged
        If EighthRadioButton.Checked = False Then
            Exit Sub
        End If
        AppState.ButtonCount = 3
        ApplyScreenPosition()
    End Sub

    Private Sub OnTopRightChecked(ByVal sender As Object, ByVal e As System.EventArgs) Handles NinthRadioButton.CheckedChanged
        If NinthRadioButton.Checked = False Then
            Exit Sub
        End If
        AppState.ButtonCount = 0
        ApplyScreenPosition()
    End Sub

    Private Sub OnBottomRightChecked(ByVal sender As Object, ByVal e As System.EventArgs) Handles TenthRadioButton.CheckedChanged
        If TenthRadioButton.Checked = False Then
            Exit Sub
        End If
        AppState.ButtonCount = 1
        ApplyScreenPosition()
    End Sub

    Private Sub OnFreePositionChecked(ByVal sender As Object, ByVal e As System.EventArgs) Handles SeventhRadioButton.CheckedChanged
        If SeventhRadioButton.Checked = False Then
            Exit Sub
        End If
        ' Only the code is recorded, so the gadget stays where it is; ApplyScreenPosition would
        ' return at once for 4 anyway.
        AppState.ButtonCount = 4
    End Sub

    ''' <summary>
    ''' Computes corner coordinates from the primary screen's working area, which excludes the
    ''' taskbar. The size is set first because the right and bottom edges depend on it. Example: a
    ''' work area at 0,0 that is 1920 by 1040, with a 100 by 100 gadget, gives rightX 1820 and
    ''' bottomY 940, so code 1 places the gadget at (1820, 940).
    ''' </summary>
    Private Sub ApplyScreenPosition()
        Dim screenBounds As Drawing.Rectangle
        Dim workArea As Drawing.Rectangle
        screenBounds = My.Computer.Screen.Bounds
        workArea = My.Computer.Screen.WorkingArea
        AppState.CpuGadgetInstance.Width = SharedState.DefaultIconSize
        AppState.CpuGadgetInstance.Height = SharedState.IconSizeLimit
        Dim leftX As Integer = workArea.X
        Dim rightX As Integer, newX As Integer
        Dim topY As Integer = workArea.Y
        rightX = workArea.Width - AppState.CpuGadgetInstance.Width + leftX
        Dim bottomY As Integer = workArea.Height - AppState.CpuGadgetInstance.Height + topY
        Dim newY As Integer
        ' Code 4 leaves before anything is written. A code outside 0 to 4 matches no case, which
        ' leaves newX and newY at 0.
        Select Case AppState.ButtonCount
            Case 4
                Exit Sub
            Case 0
                newX = rightX
                newY = topY
            Case 1
                newX = rightX
                newY = bottomY
            Case 2
                newX = leftX
                newY = topY
            Case 3
                newX = leftX
                newY = bottomY
        End Select
        ' PositionX/PositionY hold the stored position and Left/Top move the window; both pairs
        ' are set so they agree.
        AppState.CpuGadgetInstance.PositionX = newX
        AppState.CpuGadgetInstance.PositionY = newY
        AppState.CpuGadgetInstance.Left = newX
        AppState.CpuGadgetInstance.Top = newY
        ' The position is also kept in ElapsedSeconds and StepCount, and SyncControlsFromSettings
        ' copies these back into PositionX/PositionY.
        AppState.ElapsedSeconds = newX
        AppState.StepCount = newY
        ApplyOpacity()
        AppState.CpuGadgetInstance.Refresh()
        ' Clearing the transparency box runs OnTransparencyToggled's unchecked branch if the box
        ' was checked, hiding the drag overlay.
        EighthCheckBox.Checked = False
    End Sub

    ''' <summary>
    ''' Pushes the stored settings into the controls and re-places the gadget. FirstComboBox maps
    ''' TileColumns 0 to index 0 and 1 to index 1; for TileColumns 4, StartupIndex 2, 0, 1 and 3 map
    ''' to indexes 2, 3, 4 and 5.
    ''' </summary>
    Private Sub SyncControlsFromSettings()
        Select Case SharedState.TileColumns
            Case 0
                FirstComboBox.SelectedIndex = 0
            Case 1
                FirstComboBox.SelectedIndex = 1
            Case 4
                Select Case SharedState.StartupIndex
                    Case 2
                        FirstComboBox.SelectedIndex = 2
                    Case 0
                        FirstComboBox.SelectedIndex = 3
                    Case 1
                        FirstComboBox.SelectedIndex = 4
                    Case 3
                        FirstComboBox.SelectedIndex = 5
                End Select
        End Select
        Select Case AppState.TickCount
            Case 0
                FifteenthRadioButton.Checked = True
            Case 1
                FourteenthRadioButton.Checked = True
            Case 2
                ThirteenthRadioButton.Checked = True
            Case 3
                TwelfthRadioButton.Checked = True
            Case 4
                FirstRadioButton2.Checked = True
        End Select
        ' The sizes are set to NegativeOffset before the position code is handled, so the clamp
        ' below and ApplyScreenPosition both work with the final size.
        SharedState.DefaultIconSize = AppState.NegativeOffset
        SharedState.IconSizeLimit = AppState.NegativeOffset
        AppState.CpuGadgetInstance.Width = AppState.NegativeOffset
        AppState.CpuGadgetInstance.Height = AppState.NegativeOffset
        ' Checking a corner radio raises its handler, which calls ApplyScreenPosition; if that
        ' radio was already checked no event fires, which is why ApplyScreenPosition is also
        ' called directly further down.
        Select Case AppState.ButtonCount
            Case 0
                NinthRadioButton.Checked = True
            Case 1
                TenthRadioButton.Checked = True
            Case 2
                EleventhRadioButton.Checked = True
            Case 3
                EighthRadioButton.Checked = True
            Case 4
                SeventhRadioButton.Checked = True
                Dim posX As Single
                Dim posY As Single
                ' (x - left) / width * width + left works out to PositionX itself, up to
                ' floating-point rounding; it is evaluated in Double and then narrowed to Single.
                posX = CType(((AppState.CpuGadgetInstance.PositionX - AppState.WorkAreaLeft) / AppState.WorkAreaWidth * AppState.WorkAreaWidth + AppState.WorkAreaLeft), Single)
                posY = CType(((AppState.CpuGadgetInstance.PositionY - AppState.WorkAreaTop) / AppState.WorkAreaHeight * AppState.WorkAreaHeight + AppState.WorkAreaTop), Single)
                ' Clamps the meter so its far edge stays within WorkAreaWidth by WorkAreaHeight, e.g.
                ' WorkAreaWidth 1920, width 100, posX 1900 becomes 1820.
                If posX + AppState.CpuGadgetInstance.Width > AppState.WorkAreaWidth Then
                    posX = AppState.WorkAreaWidth - AppState.CpuGadgetInstance.Width
                End If
                If posY + AppState.CpuGadgetInstance.Height > AppState.WorkAreaHeight Then
                    posY = AppState.WorkAreaHeight - AppState.CpuGadgetInstance.Height
                End If

                AppState.CpuGadgetInstance.PositionX = CType(posX, Integer)
                AppState.CpuGadgetInstance.PositionY = CType(posY, Integer)
                AppState.CpuGadgetInstance.Left = CType(posX, Integer)
                AppState.CpuGadgetInstance.Top = CType(posY, Integer)
                ' After Left/Top take the clamped values, PositionX/PositionY are reset to the
                ' ElapsedSeconds and StepCount values that ApplyScreenPosition last stored.
                AppState.CpuGadgetInstance.PositionX = AppState.ElapsedSeconds
                AppState.CpuGadgetInstance.PositionY = AppState.StepCount
        End Select
        SharedState.DefaultIconSize = AppState.NegativeOffset
        SharedState.IconSizeLimit = AppState.NegativeOffset
        AppState.CpuGadgetInstance.Width = AppState.NegativeOffset
        AppState.CpuGadgetInstance.Height = AppState.NegativeOffset
        ' For corner codes this re-places the gadget with the final size; for code 4 it returns
        ' immediately.
        ApplyScreenPosition()
        NinthCheckBox.Checked = AppState.IsAccentVisible
        ' ScrollBar.Value throws ArgumentOutOfRangeException if BorderAlpha is outside the bar's
        ' Minimum to Maximum range.
        HorizontalScrollBar.Value = AppState.BorderAlpha
        AppState.CpuGadgetInstance.IconSize = AppState.NegativeOffset
        ApplyOpacity()
    End Sub

    ''' <summary>
    ''' Clears the box to white, then draws MenuItems(ClickCount)'s bitmap stretched to fill it. An
    ''' index past the last item leaves the box blank.
    ''' </summary>
    Private Sub OnPreviewPaint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PictureBox2.Paint
        e.Graphics.FillRectangle(Brushes.White, 0, 0, PictureBox2.Width, PictureBox2.Height)
        Dim itemImage As Bitmap
        Dim detailText As String
        detailText = FirstDetailTextBox.Text
        If AppState.ClickCount > AppState.MenuItems.Length - 1 Then
            Exit Sub
        End If
        itemImage = AppState.MenuItems(AppState.ClickCount).NormalBitmap
        ' Bitmaps 4 pixels wide or narrower are not drawn, so the box stays white.
        If itemImage.Width <= 4 Then
        Else
            e.Graphics.DrawImage(CType(itemImage, Image), 0, 0, PictureBox2.Width, PictureBox2.Height)
        End If
    End Sub

    ''' <summary>
    ''' Paints the same kind of preview for AlternateMenuItems, selected by DragStartX, with the
    ''' same index guard and width test.
    ''' </summary>
    Private Sub OnSecondaryPreviewPaint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PictureBox1.Paint
        e.Graphics.FillRectangle(Brushes.White, 0, 0, PictureBox2.Width, PictureBox2.Height)
        Dim itemImage As Bitmap
        Dim detailText As String
        detailText = SecondDetailTextBox.Text
        If AppState.DragStartX > AppState.AlternateMenuItems.Length - 1 Then
            Exit Sub
        End If
        itemImage = AppState.AlternateMenuItems(AppState.DragStartX).NormalBitmap
        If itemImage.Width <= 4 Then
        Else
            e.Graphics.DrawImage(CType(itemImage, Image), 0, 0, PictureBox2.Width, PictureBox2.Height)
        End If
    End Sub

    ''' <summary>
    ''' Returns a Windows name and also stores it in AppState.CachedFileName. OSVersion is used only
    ''' to stop the program on major version 5. The returned name comes entirely from parsing
    ''' OSFullName, and it is 不明 whenever that parse finds no match.
    ''' </summary>
    Public Function DetectWindowsVersion() As String
        Dim majorVersion As Integer, minorVersion As Integer
        Dim OSVersion As String
        Dim OSType As String
        OSVersion = My.Computer.Info.OSVersion
        ' Reads the first two numbers of OSVersion, e.g. "6.1.7601" gives major 6, minor 1, which
        ' is Windows7, and "10.0.19045" major 10.
        majorVersion = CInt(Split(OSVersion, ".")(0))
        ' Split(...)(1) throws IndexOutOfRangeException if OSVersion has no dot.
        minorVersion = CInt(Split(OSVersion, ".")(1))
        OSType = "不明"
        If majorVersion = 5 Then OSType = "XP"
        If majorVersion = 6 And minorVersion = 0 Then OSType = "Vista"
        If majorVersion = 6 And minorVersion = 1 Then OSType = "Windows7"
        If majorVersion = 6 And minorVersion = 2 Then
            OSType = "Windows8"
            If My.Computer.Info.OSFullName = "" Then
            End If
        End If
        ' ForceExitApplication is called right after the message, so no later step runs for major
        ' version 5.
        If OSType = "XP" Then
            MsgBox("このプログラムはWindowsＸＰでは動きません")
            ForceExitApplication()
        End If
        Dim versionName As String
        Dim fullName As String
        Dim part As String
        versionName = ""
        fullName = My.Computer.Info.OSFullName
        ' OSType is reset here, so the value found from OSVersion above does not reach the result.
        OSType = "不明"
        Dim startPos As Integer = -1, endPos As Integer = -1
        ' Finds the first "Windows" in the full name, and startPos points at its final "s".
        ' Setting index to 10000 ends the loop. In "Microsoft Windows 10 Pro", the W is at
        ' position 11, so startPos is 17.
        For index As Integer = 1 To Len(fullName) - 6
            part = Mid(fullName, index, 1)
            If part = "W" Then
                part = Mid(fullName, index, 7)
                If part = "Windows" Then
                    startPos = index + 6
                    index = 10000
                End If
            End If
        Next
        If startPos <> -1 Then
            Dim foundStart As Boolean = False
            ' Locates the version token. A space after "Windows" starts the token at the next
            ' character; a non-space right after the "s", as in "Windows10", starts it at that
            ' character. The token ends at the next space. In the example, "10" runs from 19 to
            ' 20.
            For index As Integer = startPos To Len(fullName)
                part = Mid(fullName, index, 1)
                If foundStart = False Then
                    If part = " " Then
                        foundStart = True
                        startPos = index + 1
                    Else
                        Dim previousChar As String
                        previousChar = Mid(fullName, index - 1, 1)
                        If previousChar = "s" Then
                            foundStart = True
                            startPos = index + 1 - 1
                        End If
                    End If
                Else
                    If endPos = -1 Then
                        If part = " " Then
                            endPos = index - 1
                            index = 10000
                        End If
                    End If
                End If
            Next
            ' If no space follows the token, for example when the name ends right after it, endPos
            ' stays -1 and the result stays 不明.
            If (startPos <> -1) And (endPos <> -1) Then
                ' Two trailing spaces let short tokens pass the length tests; "7" becomes "7  ",
                ' which is 3 long.
                versionName = Mid(fullName, startPos, endPos - startPos + 1) + "  "
                Dim firstChar As String
                firstChar = Mid(fullName, startPos, 1)
                ' Tokens that start with 8 or 1 go to the modern-name branch, and all others to
                ' the older-name branch. "10  " gives Windows10 and "8.1  " gives Windows8.1; "8"
                ' alone gives Windows8.0.
                If (Len(versionName) >= 5) And (firstChar <> "8") And (firstChar <> "1") Then
                    If (Mid(versionName, 1, 5)).ToLower = "vista" Then
                        versionName = "Vista"
                    ElseIf (Mid(versionName, 1, 2)).ToLower = "98" Then
                        versionName = "Windows98"
                    ElseIf (Mid(versionName, 1, 2)).ToLower = "95" Then
                        versionName = "Windows95"
                    ElseIf (Mid(versionName, 1, 4)).ToLower = "2000" Then
                        versionName = "Windows2000"
                    ElseIf (Mid(versionName, 1, 2)).ToLower = "me" Then
                        versionName = "WindowsMe"
                    Else
                        versionName = "不明"
                    End If
                Else
                    If Len(versionName) >= 3 Then
                        If (Mid(versionName, 1, 2)).ToLower = "xp" Then
                            versionName = "XP"
                        ElseIf (Mid(versionName, 1, 2)).ToLower = "11" Then
                            versionName = "Windows11"
                        ElseIf (Mid(versionName, 1, 2)).ToLower = "10" Then
                            versionName = "Windows10"
                        ElseIf (Mid(versionName, 1, 3)).ToLower = "8.1" Then
                            versionName = "Windows8.1"
                        ElseIf (Mid(versionName, 1, 1)).ToLower = "8" Then
                            versionName = "Windows8.0"
                        ElseIf (Mid(versionName, 1, 1)).ToLower = "7" Then
                            versionName = "Windows7"
                        Else
                            versionName = "不明"
                        End If
                    End If
                End If
                OSType = versionName
            End If
        End If
        AppState.CachedFileName = OSType
        Return OSType
    End Function

    Private Sub OnRestoreRequested(ByVal sender As Object, ByVal e As System.EventArgs) Handles RestoreMenuItem.Click
        RestoreWindow()
    End Sub

    ''' <summary>
    ''' Brings the window and MainForm back to normal state, centres the form, and re-enables
    ''' the form if it has stayed disabled.
    ''' </summary>
    Private Sub RestoreWindow()
        ' _isLayoutSuspended is raised while the window and MainForm are being shown, and cleared
        ' once that is done.
        _isLayoutSuspended = True
        Dim beforeText As String
        beforeText = "前 Width " & Me.Width & " , FmX " & _savedWidth
        Me.WindowState = FormWindowState.Normal
        ' The thread sleep blocks the UI thread for 200 ms between normalizing this form and
        ' showing MainForm.
        System.Threading.Thread.Sleep(200)
        My.Forms.MainForm.Show()
        My.Forms.MainForm.WindowState = FormWindowState.Normal
        Me.Show()
        _isLayoutSuspended = False
        ' The second show is skipped when the program is set to start minimized or is exiting;
        ' otherwise it runs with _isRestoringWindow raised.
        If AppState.MinimizeOnStart = True Or AppState.IsExiting = True Then
        Else
            _isRestoringWindow = True
            Me.WindowState = FormWindowState.Normal
            Me.Show()
            _isRestoringWindow = False
        End If
        Dim newLeft, newTop As Integer
        Dim afterText As String
        ' The layout is applied before centring, so the centring uses the form's final Width and
        ' Height.
        ApplyLayout()
        ' Centres on WorkAreaWidth by WorkAreaHeight, e.g. 1920 wide with an 800-wide form gives left 560.
        newLeft = CInt((AppState.WorkAreaWidth - Me.Width) / 2)
        newTop = CInt((AppState.WorkAreaHeight - Me.Height) / 2)
        Me.Location = New Point(newLeft, newTop)
        afterText = "後 Width " & Me.Width & " , FmX " & _savedWidth
        _isLayoutSuspended = False
        ' The Static lastResponseTime is initialised the first time this check runs and then
        ' updated on each pass. The form is re-enabled only when more than 30 s have passed since
        ' the previous pass; for example, passes 45 s apart show the message and re-enable it.
        If Me.Enabled = False Then
            If Me.WindowState = FormWindowState.Normal Then
                Static lastResponseTime As Date = Now
                Dim currentTime As Date
                Dim elapsed As Long
                currentTime = (Now)
                elapsed = Math.Abs(DateDiff(DateInterval.Second, lastResponseTime, currentTime))
                If elapsed > 30 Then
                    Dim isResumed As Boolean
                    isResumed = False
                    If isResumed = False Then
                        isResumed = True
                        AppState.ShowInfoMessage("しばらく画面が凍結していたので再開します")
                        Me.Enabled = True
                        ApplyLayout()
                    End If
                End If
                lastResponseTime = currentTime
            End If
        End If
    End Sub

    ''' <summary>
    ''' Handles the Exit menu item. IsExiting is set before Close so that handlers that run during
    ''' closing can tell the program is quitting.
    ''' </summary>
    Private Sub OnFormClosing(ByVal sender As Object, ByVal e As System.EventArgs) Handles ExitMenuItem.Click
        AppState.IsExiting = True
        AppState.IsLoaded = False
        If _isReadOnly = True Then
            HelpFormInstance.close()
        End If
        Me.Close()
        ' Failures while disposing the tray icon or playing the closing sound are ignored, so the
        ' End statement that follows still ends the process. The sound plays to completion before
        ' End runs.
        Try
            TrayIcon.Dispose()
            My.Computer.Audio.Play(Global.Media.Assets.WhistleSound, AudioPlayMode.WaitToComplete)
        Catch ex As Exception
        End Try
        End
        AppState.IsLoaded = False
        If AppState.IsExiting = True Then
            Exit Sub
        End If
        If AppState.MinimizeOnStart = True Then
            Exit Sub
        End If
        Me.Show()
        Me.WindowState = FormWindowState.Normal
    End Sub

    Private Sub OnDropExeClicked(ByVal sender As Object, ByVal e As System.EventArgs) Handles DropExeButton.Click
        OpenExeDropDialog()
    End Sub

    ''' <summary>
    ''' Hides this form and opens DragDropForm modally for executables. The AppSettings flags are
    ''' set before ShowDialog, and OpenFileDropDialog sets the same pair the opposite way for file
    ''' drops. _hideToTrayOnClose is true only while the dialog is open.
    ''' </summary>
    Public Sub OpenExeDropDialog()
        _hideToTrayOnClose = True
        Me.Hide()
        Dim dropForm As New DragDropForm()
        AppSettings._isCancelled = False
        AppSettings._isBusy = True
        dropForm.LabelDragMsg.Text = "ここにＥＸＥを" + vbNewLine + "ドラッグドロップ"
        dropForm.ShowDialog()
        _hideToTrayOnClose = False
        Me.Show()
        ItemPanel1.Refresh()
        ItemPanel2.Refresh()
        ItemPanel3.Refresh()
        ItemPanel4.Refresh()
        Me.Refresh()
        System.Threading.Thread.Sleep(500)
        ' An empty SelectedFileName means nothing was dropped. With no ShortcutArguments, a single
        ' executable is registered and the info dialog shows only if registration succeeds.
        ' Otherwise the paths the dialog left in AppSettings are applied.
        If AppState.SelectedFileName <> "" Then
            If ShortcutArguments = "" Then
                Dim isRegistered As Boolean
                isRegistered = RegisterExecutable(AppState.SelectedFileName)
                If isRegistered = True Then
                    ShowInfoDialog()
                End If
            Else
                ApplyDroppedSources()
            End If
            AppState.SettingsInstance.ResolveItemLinks()
            AppState.SettingsInstance.RefreshItems()
            UpdateTrackFlags()
        End If
        ' The guided step moves from 8 to 9 only when a change happened and the sequence is
        ' exactly at step 8; OpenFileDropDialog moves it on from 9 to 10.
        If AppState.IsChanged = True Then
            If AppState.RepeatLimit = 8 Then
                AppState.RepeatLimit = 9
                ShowNavigationStep()
            End If
        End If
    End Sub

    Private Sub OnDropFileClicked(ByVal sender As Object, ByVal e As System.EventArgs) Handles DropFileButton.Click
        OpenFileDropDialog()
    End Sub

    ''' <summary>
    ''' Works like OpenExeDropDialog, but for ordinary files: the flags are reversed, RegisterItem
    ''' is used, and the item list is not re-resolved afterwards.
    ''' </summary>
    Public Sub OpenFileDropDialog()
        _hideToTrayOnClose = True
        Me.Hide()
        Me.Refresh()
        Dim dropForm As New DragDropForm()
        AppSettings._isBusy = False
        AppSettings._isCancelled = True
        dropForm.LabelDragMsg.Text = "ここにファイルを" + vbNewLine + "ドラッグドロップ"
        Me.Hide()
        dropForm.ShowDialog()
        _hideToTrayOnClose = False
        Me.Show()
        ItemPanel1.Refresh()
        ItemPanel2.Refresh()
        ItemPanel3.Refresh()
        ItemPanel4.Refresh()
        Me.Refresh()
        System.Threading.Thread.Sleep(500)
        If AppState.SelectedFileName <> "" Then
            If ShortcutArguments = "" Then
                Dim isRegistered As Boolean
                isRegistered = RegisterItem(AppState.SelectedFileName)
            Else
                ApplyDroppedSources()
            End If
        End If
        If AppState.IsChanged = True Then
            If AppState.RepeatLimit = 9 Then
                AppState.RepeatLimit = 10
                ShowNavigationStep()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Consumes four AppSettings fields: _lastStatus is registered as an executable, _lastMessage
    ''' as an item, and _lastFilePath and _lastFolderPath fill the option text boxes. After
    ''' registration, the executable is looked up in MenuItems by Title, and a match becomes the
    ''' selection, is previewed and is animated to.
    ''' </summary>
    Private Sub ApplyDroppedSources()
        Dim exePath As String
        Dim exeRegistered, itemRegistered As Boolean
        If AppSettings._lastStatus <> "" Then
            exeRegistered = RegisterExecutable(AppSettings._lastStatus)
            exePath = AppSettings._lastStatus
            Dim foundIndex As Integer
            foundIndex = -1
            ' Setting index to 10000 ends the loop at the first title match, so the lowest
            ' matching index is used.
            For index As Integer = 0 To AppState.MenuItems.Length - 1
                If AppState.MenuItems(index).Title = exePath Then
                    foundIndex = index
                    index = 10000
                End If
            Next
            If foundIndex >= 0 Then
                AppState.ClickCount = foundIndex
                FirstDetailTextBox.Text = exePath
                PictureBox2.Refresh()
                AnimateToPosition()
            End If
        End If
        If AppSettings._lastMessage <> "" Then
            itemRegistered = RegisterItem(AppSettings._lastMessage)
            ' The alternate list is searched only when RegisterItem returns False.
            If itemRegistered = False Then
                Dim altIndex As Integer
                altIndex = -1
                For index As Integer = 0 To AppState.AlternateMenuItems.Length - 1
                    If AppState.AlternateMenuItems(index).Title = AppSettings._lastMessage Then
                        altIndex = index
                        index = 10000
                    End If
                Next
                If altIndex >= 0 Then
                    AppState.DragStartX = altIndex
                    FirstDetailTextBox.Text = AppState.SelectedFileName
                    PictureBox1.Refresh()
                    AnimateScrollOffset()
                End If
            End If
        End If
        ThirdTextBox.Text = ""
        FourthTextBox.Text = ""
        Dim primaryAdded, secondaryAdded As Boolean
        ' Both results default to True, so a path that was not supplied never triggers the failure
        ' scroll below.
        primaryAdded = True
        secondaryAdded = True
        If AppSettings._lastFilePath <> "" Then
            SecondTextBox.Text = ""
            ' The flag is raised only around the programmatic assignment, so code that reads it
            ' can tell that assignment apart from typing.
            _isSettingEditorText = True
            ThirdTextBox.Text = AppSettings._lastFilePath
            _isSettingEditorText = False
            primaryAdded = TryAddPrimaryOption()
        End If
        If AppSettings._lastFolderPath <> "" Then
            FirstTextBox.Text = ""
            _isSettingAltText = True
            FourthTextBox.Text = AppSettings._lastFolderPath
            _isSettingAltText = False
            secondaryAdded = TryAddSecondaryOption()
        End If
        ' If neither path was supplied, the view scrolls with an empty target. Otherwise a failed
        ' primary add scrolls to the primary text, and only if the primary succeeded does a failed
        ' secondary add scroll to the secondary text.
        If ((AppSettings._lastFilePath = "") And (AppSettings._lastFolderPath = "")) Then
            ScrollToOption("", True)
        Else
            If primaryAdded = False Then
                ScrollToOption(ThirdTextBox.Text, True)
            Else
                If secondaryAdded = False Then
                    ScrollToOption(FourthTextBox.Text, False)
                End If
            End If
        End If
    End Sub

    Private Sub OnPreviewOptionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SeventhCheckBox.CheckedChanged
        AppState.IsButtonEnabled = SeventhCheckBox.Checked
        AppState.CpuMeterInstance.DragHandle.Refresh()
    End Sub

    ''' <summary>
    ''' Writes the name of each file in the executables folder to ExeName.dat, one per line.
    ''' OpenMode.Output replaces any earlier content. Directory.GetFiles throws
    ''' DirectoryNotFoundException if the folder is missing.
    ''' </summary>
    Private Sub SaveExeNameList()
        Dim folderPath As String
        folderPath = Application.StartupPath + "\" + "EXE色々"
        Dim fileNumber As Integer
        Dim files As String()
        files = Directory.GetFiles(folderPath)
        Dim startIndex As Integer = 0, index As Integer
        Dim nameList As String
        For index = startIndex To files.Length - 1
            ' nameList starts as Nothing, which VB string concatenation treats as an empty string.
            nameList = nameList + (Path.GetFileName(files(index))) + vbNewLine
        Next
        Dim listPath As String
        listPath = Application.StartupPath + "\使用Files\ExeName.dat"
        fileNumber = FreeFile()
        FileOpen(fileNumber, listPath, OpenMode.Output)
        ' PrintLine adds its own line break after the last name's vbNewLine, so the file ends with
        ' an empty line.
        PrintLine(fileNumber, (nameList))
        FileClose(fileNumber)
    End Sub

    ''' <summary>
    ''' Reads ExeName.dat into the local list and into _exeFileNames, then checks that each name
    ''' exists in the executables folder. A missing folder ends the program; missing files end it
    ''' only if the user answers No.
    ''' </summary>
    Private Sub LoadAndVerifyExeList()
        Dim fileNumber As Integer
        Dim listPath As String
        listPath = Application.StartupPath + "\使用Files\ExeName.dat"
        fileNumber = FreeFile()
        Dim names() As String
        ReDim names(0)
        Dim lastIndex As Integer
        lastIndex = -1
        FileOpen(fileNumber, listPath, OpenMode.Input)
        Dim lineText As String
        Do
            Try
                ' Reading stops at the first empty value or at a read error such as end of file,
                ' so the trailing empty line written by SaveExeNameList ends the loop.
                Input(fileNumber, lineText)
            Catch ex As Exception
                Exit Do
            End Try
            If lineText = "" Then Exit Do
            lastIndex += 1
            ' The names array starts with one slot and ReDim Preserve grows it in step with
            ' lastIndex, so with three names it ends with indexes 0 to 2.
            ReDim Preserve names(lastIndex)
            names(lastIndex) = lineText
            ReDim Preserve _exeFileNames(lastIndex)
            _exeFileNames(lastIndex) = lineText
        Loop
        FileClose(fileNumber)
        Dim index As Integer
        Dim exists As Boolean
        Dim exeFolder, fileName, folderMessage, missingList, confirmMessage As String
        missingList = ""
        Dim hasMissing As Boolean = False
        For index = 0 To lastIndex
            exists = False
            fileName = names(index)
            exeFolder = Application.StartupPath + "\EXE色々\"
            If File.Exists(exeFolder + fileName) = True Then exists = True
            If exists = False Then
                missingList = missingList + fileName + vbNewLine
                hasMissing = True
            End If
        Next
        Dim folderPath As String
        folderPath = Application.StartupPath + "\" + "EXE色々\"
        ' This check comes after the per-file loop, so when the folder is gone every listed name
        ' appears in missingList.
        If Directory.Exists(folderPath) = False Then
            folderMessage = "以下のファイルが「EXE色々」フォルダ内にありません。" + vbNewLine + _
                "ファイルを誤って削除したか" + vbNewLine + _
                "セキュリティソフトによって強制削除されたかした可能性があります。" + vbNewLine + _
                "ファイルを復元するか圧縮ファイルを解凍し直してから再実行して下さい。" + vbNewLine
            AppState.ShowInfoMessage(folderMessage + vbNewLine + missingList)
            ReportMissingExe(missingList)
            End
        End If
        If hasMissing = True Then
            ' The tray icon is hidden before the Yes/No prompt; answering Yes continues with the
            ' files still missing.
            TrayIcon.Visible = False
            confirmMessage = "以下のファイルが「EXE色々」フォルダ内にありません。" + vbNewLine + _
                "ファイルを誤って削除したか" + vbNewLine + _
                "セキュリティソフトによって強制削除されたかした可能性があります。" + vbNewLine + _
                "ファイルを復元するか圧縮ファイルを解凍し直してから再実行して下さい。" + vbNewLine + _
                "このままだと実行に支障がありますが、ファイル不備のまま実行を継続しますか？" + vbNewLine
            If AppState.ShowMessage(confirmMessage + vbNewLine + missingList, MsgBoxStyle.YesNo) = vbNo Then
                ReportMissingExe(missingList)
                End
            End If
        End If
    End Sub

    Private Sub OnLaunchClicked(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LaunchButton.Click
        LaunchSelectedItem()
    End Sub

    ''' <summary>
    ''' Runs MenuItems(ClickCount).Title. The TimerCommandLine entry goes straight to Process.Start;
    ''' other entries go through Shell, minimized when IsHookInstalled is True and normal otherwise.
    ''' </summary>
    Private Sub LaunchSelectedItem()
        Dim itemPath As String
        itemPath = AppState.MenuItems(AppState.ClickCount).Title
        Dim detail, command, launchedPath, note1, note2 As String
        command = itemPath
        detail = ""
        Try
            If itemPath = AppState.TimerCommandLine Then
                launchedPath = command
                System.Diagnostics.Process.Start(command)
            Else
                launchedPath = command
                If AppState.IsHookInstalled = True Then
                    Shell(command, AppWinStyle.MinimizedFocus)
                Else
                    Shell(command, AppWinStyle.NormalFocus)
                End If
            End If
        Catch ex As Exception
            ' If the first attempt throws, for example because Shell cannot run a document path,
            ' Process.Start is tried once. If that also fails, TopMost is dropped so this form
            ' does not cover the failure details.
            Try
                System.Diagnostics.Process.Start(command)
            Catch ex2 As Exception
                Me.TopMost = False
                ShowFailureDetails(itemPath, detail, note1, note2, launchedPath)
            End Try
        End Try
    End Sub

    ''' <summary>
    ''' Opens AlternateMenuItems(DragStartX).Title through HostOpen.Start. A .url extension, or
    ''' either URL value beginning with "http" or " htt", marks the item as a link, and _lastUrl is
    ''' then shown once per form instance through the Static flag.
    ''' </summary>
    Private Sub OnOpenItemClicked(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem19.Click
        Dim detail, firstUrl, secondUrl As String
        Dim itemPath As String
        itemPath = AppState.AlternateMenuItems(AppState.DragStartX).Title
        Dim copiedPath As String = itemPath
        Dim launchPath As String = copiedPath
        Dim isUrl As Boolean = False
        Dim work As String
        Static urlWarningShown As Boolean = False
        work = AppState.AlternateMenuItems(AppState.DragStartX).Title
        work = System.IO.Path.GetExtension(work)
        If work.ToLower = ".url" Then
            isUrl = True
        End If
        work = firstUrl
        work = Mid(work, 1, 4)
        If work.ToLower = "http" Then isUrl = True
        If work.ToLower = " htt" Then isUrl = True
        work = secondUrl
        work = Mid(work, 1, 4)
        If work.ToLower = "http" Then isUrl = True
        If work.ToLower = " htt" Then isUrl = True
        If isUrl = True Then
            If urlWarningShown = False Then
                urlWarningShown = True
                AppState.ShowInfoMessage(_lastUrl)
            End If
        End If
        Try
            HostOpen.Start(launchPath)
        Catch ex As Exception
            Me.TopMost = False
            ShowFailureDetails(detail, itemPath, firstUrl, secondUrl, launchPath)
        End Try
    End Sub
End Class

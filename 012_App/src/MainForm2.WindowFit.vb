' Sizes and places this window as a fraction of the screen work area, keeping the client aspect of
' AppState.HiddenFormInstance plus its frame. It also handles clipboard copy buttons, a menu
' drop-down, entry pruning, row hit-testing and hide-then-suspend actions. Window size is picked
' as a step: ScrollTrackBar and a custom track painted on StatusPictureBox both turn a step into a
' width of that many tenths of AppState.WorkAreaWidth, and ClampToLimits pulls sizes back inside
' the work area. _busy2 marks a resize in progress and makes the mouse and guide handlers return
' early. _targetStep is the step being chosen and _appliedStep the one in effect. Each resize path
' first rederives _borderWidth and _borderHeight from HiddenFormInstance, then sets ScaleFactor,
' applies the size and calls FinishResize.
Option Explicit On

Imports System.IO

Partial Public Class MainForm2
    Inherits System.Windows.Forms.Form

    '_________________________________________
    'フォーム移動の継続初期値

    '_________________________________________

    '_________________________________________

    '_________________________________________

    '_________________________________________
    '_________________________________________

    '_________________________________________
    '_________________________________________
    '可変フォーム大きさ

    Private Sub OpenAppFolder(ByVal sender As Object, ByVal e As System.EventArgs) Handles OpenFolderButton.Click
        HostOpen.Start(Application.StartupPath)
    End Sub
    '__________________________________________________

    '前回の更新からの経過日数

    Private Function GetDaysSinceUpdate() As Int32
        Dim current As Date = Now
        ' DateDiff with DateInterval.Day counts calendar-day boundaries, not full 24-hour periods,
        ' so a write at 23:59 yesterday already gives 1. A missing flag file returns 0 and leaves
        ' StartupCheck._elapsedTicks unchanged.
        If File.Exists(StartupCheck._startupOkFlagPath) = False Then
            Return 0
        End If
        Dim fileDate As Date = File.GetLastWriteTime(StartupCheck._startupOkFlagPath)
        Dim d As Long = DateDiff(DateInterval.Day, fileDate, current)
        ' The Long difference is stored in StartupCheck._elapsedTicks before CInt narrows it for
        ' the return value.
        StartupCheck._elapsedTicks = d
        Return CInt(d)
    End Function

    ''' <summary>
    ''' Opening or closing the drop-down clears IsMouseHeld and AppState.IsMinimized, while a press
    ''' on the box sets both, so the flags cover the span from a press until the list opens or
    ''' closes.
    ''' </summary>
    Private Sub OnReleaseMouse(ByVal sender As Object, ByVal e As System.EventArgs) Handles FourthComboBox.DropDown

        IsMouseHeld = False
        AppState.IsMinimized = False
    End Sub
    Private Sub OnLeaveMouse(ByVal sender As Object, ByVal e As System.EventArgs) Handles FourthComboBox.DropDownClosed

        IsMouseHeld = False
        AppState.IsMinimized = False
    End Sub

    Private Sub OnMouseDownPress(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles FourthComboBox.MouseDown
        IsMouseHeld = True
        AppState.IsMinimized = True
    End Sub

    Private Sub OnMouseMoveIdle(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles FourthComboBox.MouseUp
    End Sub
    ''' <summary>
    ''' Each selection change sends the item's text to AppState.TrayMenuInstance.ExecuteMenuItem.
    ''' The reset to index 0 in ToggleSidePanel also raises this event when the index was different,
    ''' so the first item's text is sent then as well.
    ''' </summary>
    Private Sub OnSelectedItemChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles FourthComboBox.SelectedIndexChanged
        '選択されている項目テキスト
        Dim selItem As [String] = CStr(FourthComboBox.SelectedItem)

        '文字列
        Dim t As String = selItem

        AppState.TrayMenuInstance.ExecuteMenuItem(t)

        ' Focus moves to CheckBox after every selection.
        CheckBox.Focus()
    End Sub
    Private Sub CopyFromFirstBox(ByVal sender As Object, ByVal e As System.EventArgs) Handles CopyFirstButton.Click
        Dim t As String = ""

        Dim tb = FirstDetailTextBox
        ' A selection of one character or none copies the whole box, and a longer selection copies
        ' just that text. An empty result returns before Clipboard.SetText, which rejects an empty
        ' string.
        If tb.SelectionLength <= 1 Then
            t = tb.Text
        Else
            t = tb.SelectedText
        End If
        tb = Nothing
        If t = "" Then Exit Sub
        My.Computer.Clipboard.SetText(t)
    End Sub


    ''' <summary>
    ''' Same whole-text-or-selection rule as CopyFromFirstBox, applied to SecondDetailTextBox.
    ''' </summary>
    Private Sub CopyFromSecondBox(ByVal sender As Object, ByVal e As System.EventArgs) Handles CopySecondButton.Click

        Dim t As String = ""

        Dim tb = SecondDetailTextBox
        If tb.SelectionLength <= 1 Then
            t = tb.Text
        Else
            t = tb.SelectedText
        End If
        tb = Nothing
        If t = "" Then Exit Sub

        My.Computer.Clipboard.SetText(t)

    End Sub

    ''' <summary>
    ''' Copies from whichever of ThirdDetailTextBox or FourthDetailTextBox has focus, using the same
    ''' whole-text-or-selection rule. With neither focused, it copies the Name of the schedule rule
    ''' at index AppState.SnapX.
    ''' </summary>
    Private Sub CopyFocusedText(ByVal sender As Object, ByVal e As System.EventArgs) Handles CopyFocusedButton.Click

        Dim t As String = ""

        If ThirdDetailTextBox.Focused Then
            Dim tb = ThirdDetailTextBox
            If tb.SelectionLength <= 1 Then
                t = tb.Text
            Else
                t = tb.SelectedText
            End If
            tb = Nothing
        ElseIf FourthDetailTextBox.Focused Then
            Dim tb = FourthDetailTextBox
            If tb.SelectionLength <= 1 Then
                t = tb.Text
            Else
                t = tb.SelectedText
            End If
            tb = Nothing
        Else
            ' AppState.SnapX has to be a valid index into AppState.ScheduleRules here, since this
            ' method does not check it.
            t = AppState.ScheduleRules(AppState.SnapX).Name
        End If

        If t = "" Then Exit Sub

        My.Computer.Clipboard.SetText(t)

    End Sub
    ''' <summary>
    ''' FourthComboBox is shown when FourthCheckBox is ticked. Hiding it also resets the selection
    ''' to the first item, which runs OnSelectedItemChanged if the index changes.
    ''' </summary>
    Private Sub ToggleSidePanel(ByVal sender As Object, ByVal e As System.EventArgs) Handles FourthCheckBox.CheckedChanged

        If FourthCheckBox.Checked Then
            FourthComboBox.Visible = True
        Else
            FourthComboBox.Visible = False
            FourthComboBox.SelectedIndex = 0
        End If

        ' BringToFront keeps the drop-down above any control that overlaps it.
        FourthComboBox.BringToFront()
    End Sub

    ''' <summary>
    ''' The trackbar value is applied only when the mouse is released, because the Scroll handler is
    ''' empty. This path does not call ClampToLimits, so the form's MinimumSize and MaximumSize are
    ''' what keep the result in range.
    ''' </summary>
    Private Sub ResizeByTrack(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ScrollTrackBar.MouseUp


        Dim cW As Int32 = AppState.HiddenFormInstance.ClientSize.Width
        Dim cH As Int32 = AppState.HiddenFormInstance.ClientSize.Height
        _borderWidth = AppState.HiddenFormInstance.Width - cW
        _borderHeight = AppState.HiddenFormInstance.Height - cH
        Dim v As Int32 = ScrollTrackBar.Value
        ' Step v sets the outer width to v tenths of AppState.WorkAreaWidth. The height keeps the
        ' client aspect of HiddenFormInstance plus its frame. Example: WorkAreaWidth 1920, v 5, cW 400, cH
        ' 300, borders 16 and 39 give 960 by 747.
        Dim dw As Int32 = CInt(AppState.WorkAreaWidth / 10 * v)
        Dim h As Int32 = CInt((dw - _borderWidth) / cW * cH + _borderHeight)
        ' ScaleFactor is the new client width over _baseWidth. In the example above it is 944 /
        ' _baseWidth.
        ScaleFactor = (dw - _borderWidth) / _baseWidth
        Me.Size = New Size(dw, h)
        _currentWidth = dw
        _currentHeight = h
        Me.Refresh()
        FinishResize()
        ' Refresh repaints before FinishResize, and DoEvents lets the queued resize and paint
        ' messages run before the handler returns.
        Application.DoEvents()
    End Sub
    Private Sub OnResizeIdle(ByVal sender As Object, ByVal e As System.EventArgs) Handles ScrollTrackBar.Scroll


    End Sub
    ''' <summary>
    ''' Sets the window to step 10, the full work-area width, clamps it so the height fits too,
    ''' centres it and records the final bounds in the _saved fields. _busy2 is held across the size
    ''' and location changes so that the track and guide handlers that check it do nothing
    ''' meanwhile.
    ''' </summary>
    Private Sub FitToFullSize()    '

        _busy2 = True
        Dim cW As Int32 = AppState.HiddenFormInstance.ClientSize.Width
        Dim cH As Int32 = AppState.HiddenFormInstance.ClientSize.Height
        _borderWidth = AppState.HiddenFormInstance.Width - cW
        _borderHeight = AppState.HiddenFormInstance.Height - cH
        ' Step 10 makes the width the full WorkAreaWidth, clamped to the limits. The window is then
        ' centred inside WorkAreaWidth by WorkAreaHeight.
        _targetStep = 10
        Dim v As Int32 = _targetStep
        Dim dw As Int32 = CInt(AppState.WorkAreaWidth / 10 * 10)
        Dim h As Int32 = CInt((dw - _borderWidth) / cW * cH + _borderHeight)
        ClampToLimits(dw, h)
        ' Here ScaleFactor divides the outer width by _baseWidth plus the frame width.
        ' ResizeByTrack and OnTrackMouseUp instead divide the client width by _baseWidth.
        ScaleFactor = dw / (_baseWidth + _borderWidth)

        _appliedStep = _targetStep
        Me.Size = New Size(dw, h)
        _currentWidth = dw
        _currentHeight = h
        ' dw and h are reused for the top-left corner. Centring uses Me.Width and Me.Height, which
        ' is the size the form actually took after MinimumSize and MaximumSize were applied.
        dw = CInt(AppState.WorkAreaWidth / 2 - Me.Width / 2)
        h = CInt(AppState.WorkAreaHeight / 2 - Me.Height / 2)
        Me.Location = New Point(dw, h)
        _busy2 = False
        ' The saved bounds are taken after _busy2 is released and the form has been moved.
        _savedHeight = Me.Height
        _savedWidth = Me.Width
        _savedLeft = Me.Left
        _savedTop = Me.Top
        Me.Refresh()
        FinishResize()
        Application.DoEvents()

    End Sub

    Private Sub FitToHalfSize()    '

        ' When WorkAreaWidth is not larger than WorkAreaHeight, this defers to the auto-fit path by ticking
        ' FifthCheckBox2.
        If AppState.WorkAreaWidth <= AppState.WorkAreaHeight Then
            FifthCheckBox2.Checked = True
            Exit Sub
        End If
        ' Otherwise this follows FitToFullSize with step 5. For example, in a 1920 by 1080 area
        ' the width starts at 960 before clamping, and the window is then centred.
        _busy2 = True
        Dim cW As Int32 = AppState.HiddenFormInstance.ClientSize.Width
        Dim cH As Int32 = AppState.HiddenFormInstance.ClientSize.Height
        _borderWidth = AppState.HiddenFormInstance.Width - cW
        _borderHeight = AppState.HiddenFormInstance.Height - cH
        _targetStep = 5
        Dim v As Int32 = _targetStep
        Dim dw As Int32 = CInt(AppState.WorkAreaWidth / 10 * 5)
        Dim h As Int32 = CInt((dw - _borderWidth) / cW * cH + _borderHeight)
        ClampToLimits(dw, h)
        ScaleFactor = dw / (_baseWidth + _borderWidth)

        _appliedStep = _targetStep
        Me.Size = New Size(dw, h)
        _currentWidth = dw
        _currentHeight = h
        dw = CInt(AppState.WorkAreaWidth / 2 - Me.Width / 2)
        h = CInt(AppState.WorkAreaHeight / 2 - Me.Height / 2)
        Me.Location = New Point(dw, h)
        _busy2 = False
        _savedHeight = Me.Height
        _savedWidth = Me.Width
        _savedLeft = Me.Left
        _savedTop = Me.Top
        Me.Refresh()
        FinishResize()
        Application.DoEvents()

    End Sub

    Private Sub UpdateSizeLimits()

        Dim cW As Int32 = AppState.HiddenFormInstance.ClientSize.Width
        Dim cH As Int32 = AppState.HiddenFormInstance.ClientSize.Height
        _borderWidth = AppState.HiddenFormInstance.Width - cW
        _borderHeight = AppState.HiddenFormInstance.Height - cH

        ' The minimum size is half of WorkAreaWidth at the client aspect. It drops to twice the client
        ' size plus the frame when that is smaller in either direction. The maximum size is the
        ' full WorkAreaWidth width at the same aspect.
        Dim dw As Int32 = cW * 2 + _borderWidth
        Dim h As Int32 = cH * 2 + _borderHeight

        Dim v As Int32 = _targetStep
        Dim d As Int32 = AppState.WorkAreaWidth
        Dim p As Int32 = CInt((d - _borderWidth) / cW * cH + _borderHeight)
        Me.MaximumSize = New Size(d, p)
        d = CInt(AppState.WorkAreaWidth / 2)
        p = CInt((d - _borderWidth) / cW * cH + _borderHeight)
        ' Example: WorkAreaWidth 1920, cW 400, cH 300, borders 16 and 39. The maximum is 1920 by
        ' 1904/400*300+39 = 1467. Half width 960 gives 747 high. Twice the client is 816 by 639,
        ' which is smaller, so the minimum becomes 816 by 639. The maximum height is not capped at
        ' WorkAreaHeight; only the paths that call ClampToLimits fit the height.
        If dw < d Or h < p Then
            d = dw
            p = h
        End If
        Me.MinimumSize = New Size(d, p)

    End Sub
    ''' <summary>
    ''' Resets the window to twice the HiddenFormInstance client size at scale 1, or to the full
    ''' work-area width if that is wider. It then centres the window and moves both sliders to the
    ''' matching step. The loop body runs up to three times. Each pass unticks FifthCheckBox2, and
    ''' the re-entry that causes returns at once through the Checked test.
    ''' </summary>
    Private Sub RunAutoFit(ByVal sender As Object, ByVal e As System.EventArgs) Handles FifthCheckBox2.CheckedChanged

        If FifthCheckBox2.Checked = False Then Exit Sub

        ' The Static flag survives between calls. If the guides were showing when auto-fit began,
        ' each pass sizes the window one pixel larger in both directions. The flag is cleared only
        ' at the very end.
        Static _fullFitPending As Boolean = False
        If _showGuides Then
            _fullFitPending = True
        End If

        Dim dw, h As Int32
        For i As Int32 = 1 To 3

            ' A resize already in progress cancels the auto-fit and unticks the box. The loop
            ' clears _busy2 at the end of each pass, so later passes do not trip here.
            If _busy2 Then
                FifthCheckBox2.Checked = False
                Exit Sub
            End If

            _busy2 = True

            If AppState.ShowToolbar = False Then
                CheckBox3.Checked = True
            End If

            UpdateSizeLimits()

            ' Both scale values go back to 1 before metrics, icons, labels and entries are
            ' rebuilt, so these are produced at unscaled size.
            ScaleFactor = 1
            _dpiScale = 1

            RecalculateMetrics()
            AppState.TimerInstance.LoadProgramIcons()
            AppState.TimerInstance.LoadFileIcons()
            AppState.TimerInstance.BuildDisplayLabels()
            RefreshEntries2()
            Dim cW As Int32 = AppState.HiddenFormInstance.ClientSize.Width
            Dim cH As Int32 = AppState.HiddenFormInstance.ClientSize.Height
            _borderWidth = AppState.HiddenFormInstance.Width - cW
            _borderHeight = AppState.HiddenFormInstance.Height - cH
            ' Example: cW 400, cH 300, borders 16 and 39 give 816 by 639. That fits a 1920-wide
            ' work area, so ScaleFactor stays 1 and the layout is not rescaled below.
            dw = cW * 2 + _borderWidth
            h = CInt((dw - _borderWidth) / cW * cH + _borderHeight)

            ScaleFactor = 1
            If dw >= AppState.WorkAreaWidth Then
                dw = AppState.WorkAreaWidth
                h = CInt((dw - _borderWidth) / cW * cH + _borderHeight)
                ScaleFactor = (dw - _borderWidth) / _baseWidth
            End If

            If _fullFitPending Then
                Me.Size = New Size(dw + 1, h + 1)
            Else
                Me.Size = New Size(dw, h)
            End If
            Dim lx As Int32 = CInt(AppState.WorkAreaWidth / 2 - dw / 2)
            Dim ly As Int32 = CInt(AppState.WorkAreaHeight / 2 - h / 2)
            Me.Location = New Point(lx, ly)
            _currentWidth = dw
            _currentHeight = h

            ' The scaled layout is rebuilt only when ScaleFactor differs from _lastScale.
            If _lastScale <> ScaleFactor Then
                ApplyScaledLayout()
            End If

            ' Reads back the size the form actually took, which its size limits may have changed.
            ' It then restores the location computed from the requested size, in case the relayout
            ' moved the form.
            dw = Me.Width
            h = Me.Height
            _currentWidth = dw
            _currentHeight = h
            Me.Location = New Point(lx, ly)
            ' The slider step is the base width in tenths of WorkAreaWidth, truncated and clamped to
            ' the trackbar range. Example: 800 / 1920 * 10 = 4.16 gives 4.
            Dim p1 As Int32 = CInt(Int(_baseWidth / AppState.WorkAreaWidth * 10))
            If p1 < ScrollTrackBar.Minimum Then p1 = ScrollTrackBar.Minimum
            If p1 > ScrollTrackBar.Maximum Then p1 = ScrollTrackBar.Maximum
            ScrollTrackBar.Value = p1
            _showGuides = False

            ' The track is painted once while _busy2 is still set, which draws the knob red, and
            ' again after it is cleared.
            StatusPictureBox.Refresh()

            _targetStep = p1
            _appliedStep = p1

            _busy2 = False
            StatusPictureBox.Refresh()
            FifthCheckBox2.Checked = False

            CenterOnScreen2()
            FinishResize()

            Application.DoEvents()
            SyncLayoutToWindow()
            ' _forceRefresh is true only around these four synchronous Refresh calls, so their
            ' paint handlers can tell this forced repaint from ordinary ones.
            _forceRefresh = True
            ListPanel.Refresh()
            EntryListPicture.Refresh()
            TimelinePanel.Refresh()
            PictureBoxRec.Refresh()
            _forceRefresh = False
            ' Setting i to 100 ends the loop after this pass. While HasSpecialEntries returns True
            ' the pass repeats, up to three passes in all.
            If HasSpecialEntries() = False Then i = 100
        Next


        ' A final rebuild runs at whatever ScaleFactor the last pass left. The last computed size
        ' is then applied again before the bounds are saved.
        RecalculateMetrics()
        AppState.TimerInstance.LoadProgramIcons()
        AppState.TimerInstance.LoadFileIcons()
        AppState.TimerInstance.BuildDisplayLabels()
        RefreshEntries2()
        Me.Size = New Size(dw, h)

        _savedHeight = Me.Height
        _savedWidth = Me.Width
        _savedLeft = Me.Left
        _savedTop = Me.Top
        _fullFitPending = False

    End Sub

    ''' <summary>
    ''' Returns True when some entry has a Path equal, ignoring case, to the sample literal but a
    ''' ShortcutName other than that path plus ".png". It also returns True when an entry's Title
    ''' starts, ignoring case, with the other literal while the first nine characters of its Note
    ''' differ from those of the Title. Always False while AppState.AutoSaveEnabled is set.
    ''' </summary>
    Private Function HasSpecialEntries() As Boolean
        If AppState.AutoSaveEnabled Then Return False

        '
        For i As Int32 = 0 To AppState.SelectedEntries.Length - 1
            Dim t1 As String = AppState.SelectedEntries(i).Path
            Dim t2 As String = AppState.SelectedEntries(i).ShortcutName
            If t1 <> "" And t2 <> "" Then
                If t1.ToLower = "sample2" Then
                    If t1 & ".png" <> t2 Then Return True

                End If
            End If
            t1 = AppState.SelectedEntries(i).Title
            t2 = AppState.SelectedEntries(i).Note
            If t1 <> "" And t2 <> "" Then
                ' Padding with spaces before Mid makes both strings exactly nine characters, the
                ' length of the literal they are compared with. For example, a four-letter title
                ' becomes those letters plus five spaces.
                t1 = Mid(t1 & "              ", 1, 9)
                t2 = Mid(t2 & "              ", 1, 9)
                If t1.ToLower = "半透明viewer" Then
                    If t1 <> t2 Then Return True

                End If
            End If

        Next

        Return False

    End Function
    ''' <summary>
    ''' When the work-area aspect has changed since the last check, plays a sound and resets both
    ''' track positions to the step derived from _baseWidth, as RunAutoFit does. The window is not
    ''' resized. Nothing happens while auto-save is on or _busy2 is set.
    ''' </summary>
    Private Sub OnAspectChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles StatusPictureBox.SizeChanged

        If AppState.AutoSaveEnabled Then Exit Sub

        If _busy2 Then
            Exit Sub
        End If

        ' A Static local is initialised only on the first call, to the WorkAreaWidth/WorkAreaHeight ratio of
        ' that moment. Later calls react only when that ratio changes.
        Static _lastAspect As Single = CSng(AppState.WorkAreaWidth / AppState.WorkAreaHeight)

        Dim cz As Single = CSng(AppState.WorkAreaWidth / AppState.WorkAreaHeight)
        If _lastAspect <> cz Then
            _lastAspect = cz
            ' Any failure to play the sound is swallowed, so the step reset below still runs.
            Try
                My.Computer.Audio.Play(Media.Assets.BoingSound, AudioPlayMode.Background)
            Catch ex As Exception
            End Try

            Dim P1 As Int32 = CInt(Int(_baseWidth / AppState.WorkAreaWidth * 10))
            If P1 < ScrollTrackBar.Minimum Then P1 = ScrollTrackBar.Minimum
            If P1 > ScrollTrackBar.Maximum Then P1 = ScrollTrackBar.Maximum
            ScrollTrackBar.Value = P1
            _showGuides = False

            StatusPictureBox.Refresh()

            _targetStep = P1
            _appliedStep = P1

            _busy2 = False
            StatusPictureBox.Refresh()
        End If


    End Sub


    ''' <summary>
    ''' Maps the press to one of seven equal columns, clamps to 1..6 and adds 4, giving steps 5 to
    ''' 10. For example, a 350-wide track pressed at x 120 gives Int(2.4) = 2, so step 6.
    ''' UpdateSizeLimits runs first so the size limits match the current work area. The press point
    ''' is kept so OnTrackMouseUp can tell a click from a drag.
    ''' </summary>
    Private Sub OnTrackMouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles StatusPictureBox.MouseDown

        If _busy2 Then Exit Sub
        UpdateSizeLimits()
        Dim X As Int32 = CInt(Int(e.X / StatusPictureBox.Width * 7))
        If X < 1 Then X = 1
        If X > 6 Then X = 6
        _targetStep = X + 4
        _anchorStep = _targetStep
        _showGuides = True
        StatusPictureBox.Refresh()
        _pressX = e.X
        _pressY = e.Y
    End Sub
    ''' <summary>
    ''' Draws six ticks at sevenths of the width, a third of the way down, with a grey bar between
    ''' the half-column margins. The knob sits at the _targetStep tick and the caption is centred at
    ''' the bottom. The knob is cyan while _targetStep differs from _appliedStep and grey when they
    ''' match. It is red while _busy2 is set, because that check comes last. A yellow background and
    ''' FifthCheckBox2 colour show while _showGuides is true.
    ''' </summary>
    Private Sub OnPaintTrack(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles StatusPictureBox.Paint
        Dim pen As Pen = New Pen(Color.Black)
        Dim bBrush As SolidBrush = New SolidBrush(Color.LightGray)
        Dim bBrushS As SolidBrush = New SolidBrush(Color.Cyan)
        Dim col As Color = Color.Yellow
        Dim brushS As SolidBrush = New SolidBrush(col)
        If _showGuides Then
            e.Graphics.FillRectangle(brushS, 0, 0, StatusPictureBox.Width, StatusPictureBox.Height)
            FifthCheckBox2.BackColor = col
            FifthCheckBox2.Refresh()
        Else
            FifthCheckBox2.BackColor = MainTabPage.BackColor
            FifthCheckBox2.Refresh()
        End If

        Dim ss As Single = 3 * ScaleFactor
        Dim ll As Single = 6 * ScaleFactor
        Dim sb As Single = 12 * ScaleFactor
        Dim wk As Single = 4.5 * ScaleFactor
        Dim sh As Single = 9 * ScaleFactor
        Dim wh As Single = 18 * ScaleFactor

        Dim dw, h As Int32
        For i As Int32 = 1 To 6
            dw = CInt(StatusPictureBox.Width / 7 * i)
            h = CInt(StatusPictureBox.Height / 3)
            e.Graphics.DrawLine(pen, dw, h - ll, dw, h + ll)
        Next

        Dim wx As Single = CSng(StatusPictureBox.Width / 7 / 2)
        dw = StatusPictureBox.Width
        h = CInt(StatusPictureBox.Height / 3)
        e.Graphics.FillRectangle(bBrush, 0 + wx, h - ss, dw - wx - wx, ll)
        If _showGuides Then
            e.Graphics.DrawRectangle(pen, 0 + wx, h - ss, dw - wx - wx, ll)
        End If
        If _targetStep = _appliedStep Then
            bBrushS.Dispose()
            ' Each replaced brush is disposed before the next one is assigned, and whichever brush
            ' remains is disposed at the end.
            bBrushS = bBrush.Clone()
        End If
        If _busy2 Then
            bBrushS.Dispose()
            bBrushS = New SolidBrush(Color.Red)
        End If


        ' Step minus 4 is the tick number, so step 5 sits on tick 1 and step 10 on tick 6,
        ' matching the mapping in the mouse handlers.
        dw = CInt(((_targetStep - 4) * StatusPictureBox.Width) / 7)
        h = CInt(StatusPictureBox.Height / 3)
        ' The knob is sh wide and offset by wk, half of sh, so it is centred on its tick.
        e.Graphics.FillRectangle(bBrushS, dw - wk, h - sh, sh, wh)
        e.Graphics.DrawRectangle(pen, dw - wk, h - sh, sh, wh)

        Dim t As String
        t = "可変フォーム大きさ"
        ' The caption font follows both _fontScale and ScaleFactor, so it grows and shrinks with
        ' the window.
        Dim fnt2 As New Font(Control.DefaultFont.Name, 9 * _fontScale * ScaleFactor)
        Dim sizeF2 As SizeF = e.Graphics.MeasureString(t, fnt2)
        dw = CInt((StatusPictureBox.Width / 2) - (sizeF2.Width / 2))
        h = CInt(StatusPictureBox.Height - sizeF2.Height - 1)
        e.Graphics.DrawString(t, fnt2, Brushes.Black, dw, h)
        fnt2.Dispose()
        pen.Dispose()
        bBrush.Dispose()
        bBrushS.Dispose()
        brushS.Dispose()

    End Sub

    ''' <summary>
    ''' While a button is held, moves the knob with the same column-to-step mapping as
    ''' OnTrackMouseDown. The window is only resized when the button is released.
    ''' </summary>
    Private Sub OnTrackMouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles StatusPictureBox.MouseMove
        If e.Button = Windows.Forms.MouseButtons.None Then Exit Sub
        If _busy2 Then Exit Sub
        Dim X As Int32 = CInt(Int(e.X / StatusPictureBox.Width * 7))
        If X < 1 Then X = 1
        If X > 6 Then X = 6
        _targetStep = X + 4
        StatusPictureBox.Refresh()
    End Sub
    ''' <summary>
    ''' Shrinks W and H to fit within WorkAreaWidth by WorkAreaHeight while keeping the client aspect. Capping
    ''' one side can push the other over, so that side is checked and capped again. Sizes already
    ''' inside both limits are left untouched.
    ''' </summary>
    Private Sub ClampToLimits(ByRef W As Int32, ByRef H As Int32)
        If W <= AppState.WorkAreaWidth And H <= AppState.WorkAreaHeight Then
            Exit Sub
        End If
        Dim cW, cH, dw, ht As Int32
        If W > AppState.WorkAreaWidth Or H > AppState.WorkAreaHeight Then
            ' _borderWidth and _borderHeight are not recomputed here. The caller is expected to
            ' have set them from HiddenFormInstance just before.
            cW = AppState.HiddenFormInstance.ClientSize.Width
            cH = AppState.HiddenFormInstance.ClientSize.Height

            ' Example: work area 1920 by 1080, cW 400, cH 300, borders 16 and 39. A width of 2000
            ' becomes 1920, but its height of 1467 is too tall. The height is then set to 1080 and
            ' the width to 1041/300*400+16 = 1404.
            If W > AppState.WorkAreaWidth Then
                dw = CInt(AppState.WorkAreaWidth * 1.0)
                ht = CInt((dw - _borderWidth) / cW * cH + _borderHeight)
                If ht > AppState.WorkAreaHeight Then
                    ht = CInt(AppState.WorkAreaHeight * 1.0)
                    dw = CInt((ht - _borderHeight) / cH * cW + _borderWidth)
                End If
            ElseIf H > AppState.WorkAreaHeight Then
                ht = CInt(AppState.WorkAreaHeight * 1.0)
                dw = CInt((ht - _borderHeight) / cH * cW + _borderWidth)
                If dw > AppState.WorkAreaWidth Then
                    dw = CInt(AppState.WorkAreaWidth * 1.0)
                    ht = CInt((dw - _borderWidth) / cW * cH + _borderHeight)
                End If

            End If
            W = dw
            H = ht
        End If
    End Sub

    ''' <summary>
    ''' _handlingDrag blocks a nested call while DoEvents runs inside the loop. A release within 2
    ''' pixels (horizontal plus vertical) of the press, or on the step already applied, just returns
    ''' the knob to _appliedStep. A plain click therefore never resizes the window.
    ''' </summary>
    Private Sub OnTrackMouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles StatusPictureBox.MouseUp

        If _handlingDrag Then Exit Sub
        _handlingDrag = True
        _showGuides = False
        If Math.Abs(_pressX - e.X) + Math.Abs(_pressY - e.Y) <= 2 OrElse _targetStep = _appliedStep Then
            _targetStep = _appliedStep
            StatusPictureBox.Refresh()
            _handlingDrag = False
            Exit Sub
        End If
        If _busy2 Then
            _handlingDrag = False
            Exit Sub
        End If

        _busy2 = True


        Dim cW As Int32 = AppState.HiddenFormInstance.ClientSize.Width
        Dim cH As Int32 = AppState.HiddenFormInstance.ClientSize.Height
        _borderWidth = AppState.HiddenFormInstance.Width - cW
        _borderHeight = AppState.HiddenFormInstance.Height - cH
        Dim v As Int32 = _targetStep
        Dim dw As Int32
        ' The same clamped size is applied in two passes, each followed by FinishResize and
        ' DoEvents. _busy2 is cleared inside the first pass, so the second pass runs with it
        ' clear.
        For i As Int32 = 1 To 2
            dw = CInt(AppState.WorkAreaWidth / 10 * v)
            Dim h As Int32 = CInt((dw - _borderWidth) / cW * cH + _borderHeight)
            ClampToLimits(dw, h)
            ' ScaleFactor is taken from the clamped width, so a step that would overflow the work
            ' area scales to the size actually used.
            ScaleFactor = (dw - _borderWidth) / _baseWidth
            _appliedStep = _targetStep
            Me.Size = New Size(dw, h)
            _currentWidth = dw
            _currentHeight = h
            _savedHeight = Me.Height
            _savedWidth = Me.Width
            _savedLeft = Me.Left
            _savedTop = Me.Top
            Me.Refresh()
            _busy2 = False
            FinishResize()
            Application.DoEvents()
        Next

        ' After sizing, SyncLayoutToWindow rescales the layout if the form's width and ScaleFactor
        ' no longer agree.
        SyncLayoutToWindow()
        EntryListPicture.Refresh()
        ListPanel.Refresh()
        TimelinePanel.Refresh()
        PictureBoxRec.Refresh()
        _handlingDrag = False

    End Sub
    ''' <summary>
    ''' Hovering over the track shows the guides and leaving hides them, except while _busy2 is set.
    ''' OnPaintTrack turns this into the yellow highlight.
    ''' </summary>
    Private Sub ShowGuidesOnEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles StatusPictureBox.MouseEnter

        If _busy2 Then Exit Sub
        _showGuides = True
        StatusPictureBox.Refresh()

    End Sub

    Private Sub HideGuidesOnLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles StatusPictureBox.MouseLeave

        If _busy2 Then Exit Sub
        _showGuides = False
        StatusPictureBox.Refresh()

    End Sub
    ''' <summary>
    ''' FifthCheckBox2 drives the same guide highlight as the track itself, so hovering either one
    ''' marks both.
    ''' </summary>
    Private Sub ShowGuidesOnFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles FifthCheckBox2.MouseEnter
        If _busy2 Then Exit Sub
        _showGuides = True
        StatusPictureBox.Refresh()
    End Sub
    Private Sub HideGuidesOnBlur(ByVal sender As Object, ByVal e As System.EventArgs) Handles FifthCheckBox2.MouseLeave
        If _busy2 Then Exit Sub
        _showGuides = False
        StatusPictureBox.Refresh()
    End Sub

    ''' <summary>
    ''' Rescales the layout to the current window width when that width has drifted from what
    ''' ScaleFactor predicts. Nothing is done while the form is hidden, animating, auto-saving or
    ''' minimised. A rescale happens when the width is more than 10 pixels from the scaled double
    ''' client width plus frame, when ScaleFactor is more than 0.05 from _lastScale, or when
    ''' Button22's right edge lies past the form width.
    ''' </summary>
    Private Sub SyncLayoutToWindow()
        If Hidden Then Exit Sub
        If _isAnimating Then Exit Sub
        If AppState.AutoSaveEnabled Then Exit Sub
        If Me.WindowState = FormWindowState.Minimized Then Exit Sub

        Dim cW As Int32 = AppState.HiddenFormInstance.ClientSize.Width
        Dim cH As Int32 = AppState.HiddenFormInstance.ClientSize.Height
        _borderWidth = AppState.HiddenFormInstance.Width - cW
        _borderHeight = AppState.HiddenFormInstance.Height - cH

        Dim baseW As Int32 = cW * 2 + _borderWidth
        Dim baseH As Int32 = cH * 2 + _borderHeight
        Dim curW As Int32 = Me.Width
        Dim scaledW As Int32 = CInt(cW * 2 * ScaleFactor + _borderWidth)

        Dim scaledW2 As Int32 = CInt((cW * 2 + _borderWidth) * ScaleFactor)
        Dim d1 As Int32 = Math.Abs(curW - scaledW)
        Dim d2 As Int32 = Math.Abs(curW - scaledW2)
        Dim d As Single = Math.Abs(_lastScale * 100 - ScaleFactor * 100)
        Dim p1 As Int32 = Button22.Left + Button22.Width
        Dim p2 As Single = Me.Width - p1
        If d1 > 10 Or d > 5 Or p2 < 0 Then
            Dim flag As Boolean

            ' MainTimer is paused during the relayout and then restored to its earlier Enabled
            ' state, rather than simply turned back on.
            flag = MainTimer.Enabled
            MainTimer.Enabled = False
            ' The new ScaleFactor is the current client width over twice the reference client
            ' width. For example, a width of 1216 with cW 400 and border 16 gives 1200 / 800 =
            ' 1.5.
            ScaleFactor = (curW - _borderWidth) / (baseW - _borderWidth)
            ApplyScaledLayout()
            CenterOnScreen2()
            EntryListPicture.Refresh()
            ListPanel.Refresh()
            TimelinePanel.Refresh()
            PictureBoxRec.Refresh()

            MainTimer.Enabled = flag
        End If

    End Sub
    Private Sub OnResizeEnd(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles BasePanel.MouseUp, MainTabControl.MouseUp


        ' Clearing Hidden lets SyncLayoutToWindow run again on later calls.
        Hidden = False
        EntryListPicture.Refresh()
        ListPanel.Refresh()
        TimelinePanel.Refresh()
        PictureBoxRec.Refresh()
        MainTabControl.Refresh()

    End Sub
    ''' <summary>
    ''' After a Yes answer, removes every entry whose IsStartup is False and then truncates the
    ''' array, keeping AppState.SelectedRow on the same entry where possible. Both timers are paused
    ''' during the edit. The loop walks from the end, so each shift only moves down entries that
    ''' have already been kept.
    ''' </summary>
    Public Sub RemoveMinorEntries()
        If AppState.ShowMessage("時刻項目で重要なもの以外を全て削除して小規模状態ににしますか", MsgBoxStyle.YesNo) = MsgBoxResult.No Then Exit Sub
        MainTimer.Enabled = False
        SubTimer.Enabled = False
        Dim n As Int32 = AppState.SelectedRow
        Dim j As Int32 = AppState.SelectedEntries.Length - 1
        For i = AppState.SelectedEntries.Length - 1 To 0 Step -1
            If AppState.SelectedEntries(i).IsStartup = False Then
                For k As Int32 = i To AppState.SelectedEntries.Length - 2
                    AppState.SelectedEntries(k) = AppState.SelectedEntries(k + 1)
                Next
                ' j ends as the number of kept entries minus one, so ReDim Preserve keeps exactly
                ' the shifted-down kept entries and drops the stale copies at the tail. If every
                ' entry is removed, j is -1 and the array becomes empty.
                j = j - 1
                ' n drops by one for each removed entry at or before it. For example, selected row
                ' 5 with entries 1 and 3 removed becomes row 3.
                If i <= n Then n = n - 1
                SelectEntry(AppState.SelectedEntries.Length - 1)
            End If
        Next
        '予約ワークの修正
        ReDim Preserve AppState.SelectedEntries(j)
        ' Keeps the selection inside the shortened array; removing the selected first entry selects
        ' the new first one.
        If n > AppState.SelectedEntries.Length - 1 Then n = AppState.SelectedEntries.Length - 1
        If n < 0 Then n = 0
        AppState.SelectedRow = n
        DirtyFirstList = True
        SelectEntry(AppState.SelectedRow)
        NeedsRefresh = True


        PictureBoxRec.Refresh()
        RefreshSchedule()
        MainTimer.Enabled = True
        SubTimer.Enabled = True


    End Sub
    Private Sub OnRemoveMinorClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles RemoveMinorButton.Click
        RemoveMinorEntries()

    End Sub
    ''' <summary>
    ''' Turns a vertical position (AppState.ScaleFactor plus _mouseDownY) into a row by dividing by
    ''' AppState.ExeRowHeight, with m2 as the fraction into that row. With AppState.IsSorted on, a
    ''' point in a row's bottom 40% moves to the next row if that row equals AppState.ClickCount,
    ''' and a point in the top 40% moves to the previous row likewise. Example: (10+95)/20 = 5.25
    ''' gives row 5, or row 4 when sorted with ClickCount 4.
    ''' </summary>
    Private Function ComputeFrameIndex() As [Object]
        '
        Dim m1 As Int32 = CInt(Int((AppState.ScaleFactor + _mouseDownY) / AppState.ExeRowHeight))
        Dim m2 As [Single] = ((AppState.ScaleFactor + _mouseDownY) / AppState.ExeRowHeight) - m1 'm2: 0～1(未満)'
        If AppState.IsSorted Then
            If 1 > m2 And m2 > (0.6) Then
                If m1 + 1 = AppState.ClickCount Then m1 = m1 + 1
            End If
            If 0 < m2 And m2 < (0.4) Then
                If m1 - 1 = AppState.ClickCount Then m1 = m1 - 1
            End If

        End If
        If m1 < 0 Then m1 = 0
        ' The upper clamp runs last, so an empty MenuItems array yields -1.
        If m1 > AppState.MenuItems.Length - 1 Then m1 = AppState.MenuItems.Length - 1
        Return m1
    End Function
    ''' <summary>
    ''' Same row and snapping rule as ComputeFrameIndex, using AppState.DragStartY and
    ''' AppState.FontSize, snapping toward AppState.DragStartX and clamping to AlternateMenuItems.
    ''' </summary>
    Private Function ComputeAltFrameIndex() As [Object]
        '
        Dim m1 As Int32 = CInt(Int((AppState.DragStartY + _mouseDownY) / AppState.FontSize))
        Dim m2 As [Single] = ((AppState.DragStartY + _mouseDownY) / AppState.FontSize) - m1 'm2: 0～1(未満)'
        If AppState.IsSorted Then
            If 1 > m2 And m2 > (0.6) Then
                If m1 + 1 = AppState.DragStartX Then m1 = m1 + 1
            End If
            If 0 < m2 And m2 < (0.4) Then
                If m1 - 1 = AppState.DragStartX Then m1 = m1 - 1
            End If

        End If
        If m1 < 0 Then m1 = 0
        If m1 > AppState.AlternateMenuItems.Length - 1 Then m1 = AppState.AlternateMenuItems.Length - 1
        Return m1

    End Function
    ''' <summary>
    ''' Same row and snapping rule as ComputeFrameIndex, using AppState.SnapY and AppState.PenWidth,
    ''' snapping toward AppState.SnapX and clamping to ScheduleRules.
    ''' </summary>
    Private Function ComputeItemIndex() As [Object]
        '
        Dim m1 As Int32 = CInt(Int((AppState.SnapY + _mouseDownY) / AppState.PenWidth))
        Dim m2 As [Single] = ((AppState.SnapY + _mouseDownY) / AppState.PenWidth) - m1 'm2: 0～1(未満)'
        If AppState.IsSorted Then
            If 1 > m2 And m2 > (0.6) Then
                If m1 + 1 = AppState.SnapX Then m1 = m1 + 1
            End If
            If 0 < m2 And m2 < (0.4) Then
                If m1 - 1 = AppState.SnapX Then m1 = m1 - 1
            End If

        End If
        If m1 < 0 Then m1 = 0
        If m1 > AppState.ScheduleRules.Length - 1 Then m1 = AppState.ScheduleRules.Length - 1
        Return m1

    End Function
    ''' <summary>
    ''' Same row and snapping rule as ComputeFrameIndex, using AppState.SelectedColumn and
    ''' AppState.GridSize, snapping toward _lastIndex and clamping to SelectedEntries.
    ''' </summary>
    Private Function ComputeSampleIndex() As [Object]
        '
        Dim m1 As Int32 = CInt(Int((AppState.SelectedColumn + _mouseDownY) / AppState.GridSize))
        Dim m2 As [Single] = ((AppState.SelectedColumn + _mouseDownY) / AppState.GridSize) - m1 'm2: 0～1(未満)'
        If AppState.IsSorted Then
            If 1 > m2 And m2 > (0.6) Then
                If m1 + 1 = _lastIndex Then m1 = m1 + 1
            End If
            If 0 < m2 And m2 < (0.4) Then
                If m1 - 1 = _lastIndex Then m1 = m1 - 1
            End If

        End If
        If m1 < 0 Then m1 = 0
        If m1 > AppState.SelectedEntries.Length - 1 Then m1 = AppState.SelectedEntries.Length - 1
        Return m1

    End Function

    Private Sub OnHibernateClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles HibernateButton.Click
        HibernateWindow()
    End Sub
    ''' <summary>
    ''' After a Yes answer, hides this form and either minimises MainForm when AppState.IsSilent is
    ''' set or hides it otherwise. It then calls SuspendForm.SuspendSystem.
    ''' </summary>
    Public Sub HibernateWindow()
        If AppState.ShowMessage("画面を閉じて休止状態にしますか", MsgBoxStyle.YesNo) = MsgBoxResult.No Then Exit Sub
        Me.Hide()
        Dim f As MainForm = My.Forms.MainForm
        If AppState.IsSilent Then
            f.WindowState = FormWindowState.Minimized
        Else
            f.Hide()
        End If
        f = Nothing

        ' Thread.Sleep blocks the UI thread for two seconds, so no window messages are handled
        ' before the next call runs.
        System.Threading.Thread.Sleep(2000)
        My.Forms.SuspendForm.SuspendSystem()
    End Sub
    ''' <summary>
    ''' Same confirm, hide and two-second wait as HibernateWindow, ending in AnimateWindowCircle
    ''' instead of suspending.
    ''' </summary>
    Private Sub OnOpenPropertyTrayClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles PropertyTrayButton.Click
        If AppState.ShowMessage("画面を閉じてプロパティ表示トレイを開きますか", MsgBoxStyle.YesNo) = MsgBoxResult.No Then Exit Sub
        Me.Hide()

        Dim f As MainForm = My.Forms.MainForm
        If AppState.IsSilent Then
            f.WindowState = FormWindowState.Minimized
        Else
            f.Hide()
        End If
        f = Nothing
        System.Threading.Thread.Sleep(2000)
        AnimateWindowCircle()
    End Sub
End Class

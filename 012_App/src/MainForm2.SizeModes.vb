' Resizes the main form to one of three presets ("大", "中", "小") and rescales its layout, fonts and
' stored metrics to match; it also holds helpers for tinting bitmaps through colour matrices,
' sizing the tray menu font and resizing a CPU gadget. A preset checkbox handler calls
' ApplySizeMode, which sets the form size, the border sizes and ScaleFactor. The handler then
' centres the form and runs the layout and font routines, with RecalculateMetrics last because it
' reads the preview box heights the layout set. ScaleFactor, the _saved position fields and the
' _largeState, _mediumState and _scaleState caches are shared across these methods, and each cache
' is reused only while the work-area width and height match the ones it was filled with.
' EnforceMinimumSize uses the border sizes that ApplySizeMode measures.
Imports System.Drawing.Drawing2D
Imports Shell32
Imports System.Drawing.Imaging
Imports App.Settings

Partial Public Class MainForm2
    Inherits Form



    ''' <summary>
    ''' Places the preview boxes, options panel and tab control at fixed base coordinates multiplied
    ''' by ScaleFactor, then hands on to ApplyScaledLayout, the ApplyLayout overload and the two
    ''' font routines. With ScaleFactor 1.5, PreviewBox1 goes to (12, 360) with size 396 x 180.
    ''' _isLayingOut is True for the whole run, and ResumeLayout runs on every call even when
    ''' SuspendLayout was skipped.
    ''' </summary>
    Private Sub ApplyLayout()
        _isLayingOut = True
        ' When the panels are hidden, ScaleFactor is forced to 1, so the tab control and fonts
        ' below use base sizes and the panel block is skipped.
        If _panelsHidden Then
            ScaleFactor = 1
        End If
        If _panelsHidden = False Then
            PreviewBox1.Location = New Point(8 * ScaleFactor, 240 * ScaleFactor)
            PreviewBox1.Size = New Size(264 * ScaleFactor, 120 * ScaleFactor)
            PreviewBox2.Location = New Point(288 * ScaleFactor, 240 * ScaleFactor)
            PreviewBox2.Size = New Size(312 * ScaleFactor, 120 * ScaleFactor)
            PreviewBox3.Location = New Point(616 * ScaleFactor, 240 * ScaleFactor)
            PreviewBox3.Size = New Size(336 * ScaleFactor, 120 * ScaleFactor)
            PreviewBox4.Location = New Point(8 * ScaleFactor, 376 * ScaleFactor)
            PreviewBox4.Size = New Size(944 * ScaleFactor, 152 * ScaleFactor)
            PreviewBox1.Refresh()
            PreviewBox2.Refresh()
            PreviewBox3.Refresh()
            PreviewBox4.Refresh()
            OptionsPanel.Location = New Point(808 * ScaleFactor, 8 * ScaleFactor)
            OptionsPanel.Size = New Size(144 * ScaleFactor, 216 * ScaleFactor)
            OptionsPanel.Refresh()
        End If
        MainTabControl.Location = New Point(8 * ScaleFactor, 8 * ScaleFactor)
        If AppState.IsAutoUpdate Then
            Me.SuspendLayout()
        End If
        ' Font size grows with both _fontScale and ScaleFactor; for example, 14 * 1 * 1.5 gives 21
        ' points.
        MainTabControl.Font = New Font("MS UI Gothic", 14 * _fontScale * ScaleFactor, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        MainTabControl.Size = New Size(792 * ScaleFactor, 216 * ScaleFactor)
        ApplyScaledLayout()
        Call ApplyLayout(0)
        ApplyPageFont()
        ApplyTextFont()
        ' At ScaleFactor 0.9 or less, ComboBox4 is widened by 8 * ScaleFactor pixels and
        ' SecondComboBox is raised 2 pixels, both relative to their current size and position.
        If ScaleFactor <= 0.9 Then
            Dim w, h As Integer
            w = ComboBox4.Width
            h = ComboBox4.Height
            ComboBox4.Size = New Size(w + 8 * ScaleFactor, h)
            SecondComboBox.Top -= 2
        End If
        ' _comboFontSize records the font size SecondComboBox has after the font routines have
        ' run.
        _comboFontSize = SecondComboBox.Font.Size
        _isLayingOut = False
        Me.ResumeLayout()
    End Sub
    ''' <summary>
    ''' Centres the form in the work area, using WorkAreaLeft and WorkAreaTop as the origin; with a
    ''' 1920-wide work area at left 0 and a 960-wide form, sx = 960 + 0 - 480 = 480. The Double
    ''' results are rounded when stored in the Integer coordinates. _isCentering2 is True only
    ''' during the move and repaint.
    ''' </summary>
    Private Sub CenterOnScreen2()
        _isCentering2 = True
        Dim sx, sy As Integer
        sx = AppState.WorkAreaWidth / 2 + AppState.WorkAreaLeft - Me.Width / 2
        sy = AppState.WorkAreaHeight / 2 + AppState.WorkAreaTop - Me.Height / 2
        Me.Location = New Point(sx, sy)
        PreviewBox1.Refresh()
        PreviewBox2.Refresh()
        PreviewBox3.Refresh()
        PreviewBox4.Refresh()
        _isCentering2 = False
    End Sub
    ''' <summary>
    ''' Makes the outer size equal the client size plus the border measured in ApplySizeMode, but
    ''' only when the two differ by 8 pixels or more in total. For example, client 944 x 500, border
    ''' 16 x 39 and outer 960 x 560 give d = 0 + 21, so the form becomes 960 x 539. Nothing is done
    ''' while minimized. MinimumSize is raised only when CheckBox2 is checked, and once set it keeps
    ''' later size changes from going below it.
    ''' </summary>
    Private Sub EnforceMinimumSize()
        If Me.WindowState = FormWindowState.Minimized Then
            Exit Sub
        End If
        Dim w, h As Integer
        _isFormSetup = True
        Dim d As Single
        d = Math.Abs(Me.ClientSize.Width + _borderWidth - Me.Width)
        d += Math.Abs(Me.ClientSize.Height + _borderHeight - Me.Height)
        If d < 8 Then

        Else
            w = Me.ClientSize.Width + _borderWidth
            h = Me.ClientSize.Height + _borderHeight
            If CheckBox2.Checked Then
                Me.MinimumSize = New Size(w, h)
            End If
            Me.Size = New Size(w, h)
            Dim z As Size
            z = Me.MinimumSize
        End If
        _isFormSetup = False
    End Sub

    ''' <summary>
    ''' Rebuilds unit-dependent values in AppState from the current preview box heights, so it must
    ''' run after the layout has sized those boxes. Each unit is its base value scaled by the box's
    ''' current height over its base height (120, or 152 for PreviewBox4), as set in ApplyLayout.
    ''' With PreviewBox1 at 180 pixels, ExeRowHeight becomes 30 * 180 / 120 = 45.
    ''' </summary>
    Public Sub RecalculateMetrics()
        Dim vGC, vSC As Single
        Dim gcFontW, gcFontH, gcW, gcH As Single
        vGC = AppState.ExeRowHeight
        vSC = AppState.ExeRowHeight
        ' Each stored value is first turned into a whole count of the old unit, then rebuilt from
        ' the new unit below. For example, 90 with ExeRowHeight 30 gives 3; if the new ExeRowHeight is
        ' 22.5, it becomes 67.5. ExeRowHeight, FontSize, PenWidth and GridSize must be non-zero on
        ' entry.
        gcFontW = Int(AppState.ScaleFactor / AppState.ExeRowHeight)
        gcFontH = Int(AppState.DragStartY / AppState.FontSize)
        gcW = Int(AppState.SnapY / AppState.PenWidth)
        gcH = Int(AppState.SelectedColumn / AppState.GridSize)
        ' The divisors match the base heights in ApplyLayout, so at ScaleFactor 1 with panels
        ' shown, the four units come out at their base values of 30, 24, 24 and 25.
        AppState.ExeRowHeight = 30 * PreviewBox1.Height / 120
        AppState.FontSize = 24 * PreviewBox2.Height / 120
        AppState.PenWidth = 24 * PreviewBox3.Height / 120
        AppState.GridSize = 25 * PreviewBox4.Height / 152
        AppState.Opacity = (20 * PreviewBox1.Height / 120) * _fontScale * ScaleFactor
        AppState.LineSpacing = (15 * PreviewBox2.Height / 120) * _fontScale * ScaleFactor
        AppState.PenAlpha = (15 * PreviewBox3.Height / 120) * _fontScale
        AppState.GridOpacity = (10 * PreviewBox4.Height / 152) * _fontScale * ScaleFactor
        ' These assignments, without ScaleFactor, are the ones kept when IsActive is True; when it
        ' is False, the branch below replaces them with base values times _fontScale and
        ' ScaleFactor.
        AppState.Opacity = (20 * PreviewBox1.Height / 120) * _fontScale
        AppState.LineSpacing = (15 * PreviewBox2.Height / 120) * _fontScale
        AppState.PenAlpha = (15 * PreviewBox3.Height / 120) * _fontScale
        AppState.GridOpacity = (10 * PreviewBox4.Height / 152) * _fontScale
        If IsActive = False Then
            AppState.Opacity = 20 * _fontScale * ScaleFactor
            AppState.LineSpacing = 15 * _fontScale * ScaleFactor
            AppState.PenAlpha = 15 * _fontScale * ScaleFactor
            AppState.GridOpacity = 10 * _fontScale * ScaleFactor
        Else
            Dim xxx As Integer
            xxx = 0
        End If
        ' Each whole count taken above is multiplied by the new unit, so the stored values land on
        ' multiples of the new unit.
        AppState.ScaleFactor = gcFontW * AppState.ExeRowHeight
        AppState.DragStartY = gcFontH * AppState.FontSize
        AppState.SnapY = gcW * AppState.PenWidth
        AppState.SelectedColumn = gcH * AppState.GridSize
        ' Default sizes and colour components follow ScaleFactor and _dpiScale together; with
        ' ScaleFactor 1.25 and _dpiScale 1, IconSize is 80 * 1.25 * 1 = 100.
        AppState.DefaultWidth = 30 * ScaleFactor * _dpiScale
        AppState.DefaultHeight = 50 * ScaleFactor * _dpiScale
        AppState.IconSize = 80 * ScaleFactor * _dpiScale
        AppState.ScrollOffset = 0 * ScaleFactor * _dpiScale
        AppState.ColorRed = 170 * ScaleFactor * _dpiScale
        AppState.ColorGreen = 200 * ScaleFactor * _dpiScale
        AppState.ColorBlue = 130 * ScaleFactor * _dpiScale
        AppState.AccentRed = 215 * ScaleFactor * _dpiScale
        AppState.AccentGreen = 20 * ScaleFactor * _dpiScale
    End Sub
    ''' <summary>
    ''' sit selects the preset "大", "中" or "小". Height keeps the aspect ratio of HiddenFormInstance's
    ''' client area. For example, with rw 1200, border 16 x 39, and client 960 x 540: rh = 1184 /
    ''' 960 * 540 + 39 = 705.
    ''' </summary>
    Private Sub ApplySizeMode(ByVal sit As String)
        If Me.WindowState = FormWindowState.Minimized Then
            Exit Sub
        End If
        Dim iw, ih, rw, rh As Integer
        ' Every height below keeps HiddenFormInstance's client ratio iw : ih, so iw must be
        ' non-zero.
        iw = AppState.HiddenFormInstance.ClientSize.Width
        ih = AppState.HiddenFormInstance.ClientSize.Height
        ' The border sizes come from HiddenFormInstance, not from this form, and are reused by
        ' EnforceMinimumSize.
        _borderWidth = AppState.HiddenFormInstance.Width - iw
        _borderHeight = AppState.HiddenFormInstance.Height - ih


        ' "大" takes the full work-area width, and ScaleFactor is the client width over _baseWidth,
        ' for example (1920 - 16) / 960 ≈ 1.98.
        If sit = "大" Then
            rw = AppState.WorkAreaWidth
            rh = (rw - _borderWidth) / iw * ih + _borderHeight
            ScaleFactor = (rw - _borderWidth) / _baseWidth
            Me.Size = New Size(rw, rh)
            _currentWidth = rw
            _currentHeight = rh

        ElseIf sit = "中" Then
            ' c is a Static local, so it keeps its count across calls on the same form. The first
            ' four "中" requests return before anything is resized or ScaleFactor is recomputed;
            ' every later one resizes.
            Static c As Integer
            c += 1

            If c <= 4 Then
                Exit Sub
            Else
                ' Tries double the HiddenFormInstance client size, but never wider than 85% of
                ' WorkAreaWidth.
                If AppState.ScreenWidth > AppState.ScreenHeight Then
                    ' For example, iw 480, ih 270 and border 16 x 39 on a 1920-wide work area give
                    ' rw = 976 and rh = 579, which fits the width, so there is no shrink.
                    ScaleFactor = 1
                    rw = (iw * 2) * ScaleFactor + _borderWidth
                    rh = (ih * 2) * ScaleFactor + _borderHeight
                    If rw > AppState.WorkAreaWidth Then
                        rw = AppState.WorkAreaWidth * 0.85
                        rh = (rw - _borderWidth) / iw * ih + _borderHeight
                    End If
                Else
                    rw = AppState.WorkAreaWidth * 0.85
                    rh = (rw - _borderWidth) / iw * ih + _borderHeight
                End If
                ' On a work area 800 pixels wide or narrower, 85% of its width is used whatever
                ' the orientation, so 800 gives 680.
                If AppState.WorkAreaWidth <= 800 Then
                    rw = AppState.WorkAreaWidth * 0.85
                    rh = (rw - _borderWidth) / iw * ih + _borderHeight
                End If
                ' Here ScaleFactor is relative to twice the HiddenFormInstance client width; in
                ' the example above, (976 - 16) / 960 = 1. It is replaced at the end of the
                ' method.
                ScaleFactor = (rw - _borderWidth) / (iw * 2)
                Me.Size = New Size(rw, rh)
                _currentWidth = rw
                _currentHeight = rh
            End If
        ElseIf sit = "小" Then

            Dim tWidth As Integer
            ' For example, _baseWidth 960 and WorkAreaWidth 1920 give 960 - 480 = 480. That is below
            ' 0.7 * 1920 = 1344, so the width becomes 480.
            tWidth = _baseWidth - (AppState.WorkAreaWidth - _baseWidth) / 2
            ' The starting width is 70% of the work area, and the tWidth cap applies only when the
            ' work area is at least 800 pixels wide.
            rw = AppState.WorkAreaWidth * 0.7
            If AppState.WorkAreaWidth >= 800 Then
                If tWidth < rw Then rw = tWidth
            End If
            rh = (rw - _borderWidth) / iw * ih + _borderHeight
            ScaleFactor = (rw - _borderWidth) / _baseWidth
            Me.Size = New Size(rw, rh)
            _currentWidth = rw
            _currentHeight = rh
            _currentWidth = rw
            _currentHeight = rh
        End If
        ' ScaleFactor is finally derived from the width the form actually has, which can differ
        ' from rw when MinimumSize or MaximumSize limits the size; the second formula is the one
        ' that stays. An unmatched sit leaves the size as it is but still recomputes ScaleFactor.
        ScaleFactor = Me.Width / (_baseWidth + _borderWidth)
        ScaleFactor = (Me.Width - _borderWidth) / _baseWidth

        ' DoEvents lets pending messages, including the resize and paint events raised by the new
        ' size, be handled before the caller continues.
        Me.Refresh()
        Application.DoEvents()
    End Sub
    ''' <summary>
    ''' Treats CheckBox4 as a one-shot trigger: the handler sets CheckBox4 back to False itself,
    ''' which raises this event again and takes the early exit. When _largeState was filled on a
    ''' work area of the same width and height, its ScaleFactor is reused and only ApplyScaledLayout
    ''' runs. Otherwise the form is sized, centred and the cache refilled. The _saved fields are set
    ''' on both paths.
    ''' </summary>
    Private Sub OnLargeChecked(ByVal s As Object, ByVal e As System.EventArgs) Handles CheckBox4.CheckedChanged
        If CheckBox4.Checked = False Then
            _isApplyingSize = False
            Exit Sub
        Else
        End If

        _isApplyingSize = True

        _isSizeLocked = False
        Me.Enabled = False
        ' _largeState holds the scale, width, height and the work-area width and height it was
        ' made for; Value4 and Value5 act as the key.
        If _largeState.Value4 = AppState.WorkAreaWidth And _largeState.Value5 = AppState.WorkAreaHeight Then
            ScaleFactor = _largeState.Value1
            ApplyScaledLayout()
        Else
            _isApplyingSize = False
            ApplySizeMode("大")

            _isApplyingSize = True

            Me.Size = Me.MaximumSize


            Dim psx, psy As Integer
            Dim rat As Single

            ' rat compares this form's outer width, taken after MaximumSize is applied, with
            ' HiddenFormInstance's outer width, and it becomes ScaleFactor before ApplyScale; for
            ' example, 1920 / 976 ≈ 1.97.
            rat = Me.Width / AppState.HiddenFormInstance.Width
            psx = Me.Left + Me.Width / 2
            psy = Me.Top + Me.Height / 2

            Dim sx, sy As Integer
            sx = 0
            sy = 0

            Dim wp As Rectangle
            ' The centre point is the work-area centre offset by the working area's origin on the
            ' screen DisplayHelper reports, so the form is centred on that screen.
            wp = AppHost.DisplayHelper.Screen.WorkingArea
            psx = AppState.WorkAreaWidth / 2 + wp.X
            psy = AppState.WorkAreaHeight / 2 + wp.Y

            _isMaximizing = True

            ApplySizeMode("大")

            sx = psx - Me.Width / 2
            sy = psy - Me.Height / 2
            ' Only the top is clamped at 0; a negative sx is kept.
            If sy < 0 Then sy = 0

            Me.Location = New Point(sx, sy)


            CheckBox4.Checked = False
            MainTabControl.Refresh()
            Me.Refresh()
            _sizeMode = "大"
            _currentWidth = Me.Width
            _currentHeight = Me.Height


            ScaleFactor = rat
            ApplyScale()
            ApplyLayout()
            ' The location is set again after ApplyScale and ApplyLayout, so the form ends at the
            ' centred point computed before them.
            Me.Location = New Point(sx, sy)
            _isApplyingSize = False
            ApplyPageFont()
            ApplyTextFont()
            RecalculateMetrics()


            Hidden = False


            PreviewBox1.Refresh()
            PreviewBox2.Refresh()
            PreviewBox3.Refresh()
            PreviewBox4.Refresh()
            MainTabControl.Refresh()
            Me.Refresh()
            _sizeMode = ""
            _lastZoomScale = ScaleFactor


            _largeState.Value1 = ScaleFactor
            _largeState.Value2 = Me.Width
            _largeState.Value3 = Me.Height
            _largeState.Value4 = AppState.WorkAreaWidth
            _largeState.Value5 = AppState.WorkAreaHeight
        End If
        _savedHeight = Me.Height
        _savedWidth = Me.Width
        _savedLeft = Me.Left
        _savedTop = Me.Top
        CheckBox4.Checked = False
        Me.Enabled = True


        ' The preview is updated only while IsActive is True.
        If IsActive Then
            Call UpdatePreview(0)
        End If


        Me.ResumeLayout()


        _isMaximizing = False
        FinishResize()
    End Sub
    ''' <summary>
    ''' Treats CheckBox3 as the same kind of one-shot trigger. Because ApplySizeMode("中") does
    ''' nothing on its first four calls, an early request only recentres the current size, yet it
    ''' still fills _mediumState, which later requests on the same work area then reuse.
    ''' </summary>
    Private Sub OnMediumChecked(ByVal s As Object, ByVal e As System.EventArgs) Handles CheckBox3.CheckedChanged
        Dim psx, psy As Integer
        If CheckBox3.Checked = False Then
            Exit Sub
        End If
        Me.Enabled = False

        ' With _suppressResize True or _isAnimating True, the cache is ignored and the full resize
        ' below runs.
        If _suppressResize = True Then
        Else
            If _isAnimating = False Then
                If _mediumState.Value4 = AppState.WorkAreaWidth And _mediumState.Value5 = AppState.WorkAreaHeight Then
                    ScaleFactor = _mediumState.Value1
                    ApplyScaledLayout()
                    CenterOnScreen2()
                    GoTo EXIT_SIT
                End If
            End If
        End If

        _isSizeLocked = False
        _isApplyingSize = True

        psx = Me.Left + Me.Width / 2
        psy = Me.Top + Me.Height / 2
        Dim wp As Rectangle
        wp = AppHost.DisplayHelper.Screen.WorkingArea
        psx = AppState.WorkAreaWidth / 2 + wp.X
        psy = AppState.WorkAreaHeight / 2 + wp.Y
        Dim cit As Boolean

        cit = False
        If Me.Width = _savedWidth And Me.Height = _savedHeight Then
            cit = True
        Else
            cit = False
        End If


        _isApplyingSize = False
        ApplySizeMode("中")

        _isApplyingSize = True

        Dim sx, sy As Integer
        sx = psx - Me.Width / 2
        sy = psy - Me.Height / 2
        If sy < 0 Then sy = 0
        Me.Location = New Point(sx, sy)
        CheckBox3.Checked = False
        MainTabControl.Refresh()
        Me.Refresh()
        _sizeMode = "中"
        Me.Location = New Point(sx, sy)
        ' When _baseScale is not 1, the form is moved one pixel right after centring.
        If _baseScale <> 1 Then
            Me.Left += 1
        Else
        End If


        ApplyPageFont()
        ApplyTextFont()
        RecalculateMetrics()


        Hidden = False


        _isApplyingSize = False
        PreviewBox1.Refresh()
        PreviewBox2.Refresh()
        PreviewBox3.Refresh()
        PreviewBox4.Refresh()
        _sizeMode = ""
        If IsActive Then
            Call UpdatePreview(0)
        End If
        Me.ResumeLayout()


        ' Second centring, by WorkAreaWidth and WorkAreaHeight without the working-area offset; this decides
        ' the final position.
        sx = (AppState.WorkAreaWidth - Me.Width) / 2
        sy = (AppState.WorkAreaHeight - Me.Height) / 2
        Me.Location = New Point(sx, sy)


        ' The _saved fields taken at EXIT_SIT include this one-pixel shift.
        Me.Left += 1


        Me.Refresh()


        ' On later checks with the same work area, this cache replaces the whole resize with a
        ' ScaleFactor restore, ApplyScaledLayout and CenterOnScreen2.
        _mediumState.Value1 = ScaleFactor
        _mediumState.Value2 = Me.Width
        _mediumState.Value3 = Me.Height
        _mediumState.Value4 = AppState.WorkAreaWidth
        _mediumState.Value5 = AppState.WorkAreaHeight
EXIT_SIT:
        _savedHeight = Me.Height
        _savedWidth = Me.Width
        _savedLeft = Me.Left
        _savedTop = Me.Top

        Me.Enabled = True
        CheckBox3.Checked = False
        FinishResize()
    End Sub
    ''' <summary>
    ''' Treats CheckBox2 as a one-shot trigger, with the cached _scaleState path keyed on work-area
    ''' size. After either path, the client size goes to _lastClientWidth and _lastClientHeight and
    ''' WindowStateCode is set to 0. The form is then moved one pixel right after _savedLeft is
    ''' taken, so _savedLeft is one less than the final Left.
    ''' </summary>
    Private Sub OnSmallChecked(ByVal s As Object, ByVal e As System.EventArgs) Handles CheckBox2.CheckedChanged
        If CheckBox2.Checked = False Then
            Exit Sub
        End If

        _isApplyingSize = True
        Dim ud As Boolean
        ud = False
        If _isSizeLocked Then
            ud = True
        End If
        _isSizeLocked = False

        Me.Enabled = False


        If _scaleState.Value4 = AppState.WorkAreaWidth And _scaleState.Value5 = AppState.WorkAreaHeight Then
            ScaleFactor = _scaleState.Value1
            ApplyScaledLayout()
        Else


            _isApplyingSize = False
            ApplySizeMode("小")

            _isApplyingSize = True

            ApplyScaledLayout()
            ApplyPageFont()
            ApplyTextFont()
            RecalculateMetrics()

            PreviewBox1.Refresh()
            PreviewBox2.Refresh()
            PreviewBox3.Refresh()
            PreviewBox4.Refresh()
            _sizeMode = ""
            Me.Enabled = True
            Me.Refresh()
            Application.DoEvents()

            _sizeMode = ""


            Dim sx, sy As Integer
            ' For example, a 1920 x 1040 work area at 0,0 and a 480 x 300 form give (720, 370).
            sx = (AppState.WorkAreaWidth - Me.Width) / 2 + AppState.WorkAreaLeft
            sy = (AppState.WorkAreaHeight - Me.Height) / 2 + AppState.WorkAreaTop

            Me.Location = New Point(sx, sy)



            _scaleState.Value1 = ScaleFactor
            _scaleState.Value2 = Me.Width
            _scaleState.Value3 = Me.Height
            _scaleState.Value4 = AppState.WorkAreaWidth
            _scaleState.Value5 = AppState.WorkAreaHeight

        End If
        _lastClientWidth = Me.ClientSize.Width
        _lastClientHeight = Me.ClientSize.Height


        _savedHeight = Me.Height
        _savedWidth = Me.Width
        _savedLeft = Me.Left
        _savedTop = Me.Top

        SharedState2.WindowStateCode = 0
        _isApplyingSize = False
        CheckBox2.Checked = False
        If IsActive Then
            Call UpdatePreview(0)
        End If


        Me.Enabled = True

        Me.Left += 1
        Me.Refresh()
        FinishResize()
    End Sub
    Private Sub FinishResize()
    End Sub

    ''' <summary>
    ''' Sizes the form to the "小" preset, starting from half of HiddenFormInstance's client size,
    ''' with ScaleFactor at 0.79 * _baseScale and held at 0.4 or more; for _baseScale 0.5 that is
    ''' 0.395, raised to 0.4. Like the preset handlers, it resets CheckBox2 itself. It has no
    ''' Handles clause.
    ''' </summary>
    Private Sub OnCompactChecked(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Not CheckBox2.Checked Then Exit Sub
        _isApplyingSize = True

        Dim ud As Boolean = False
        If _isSizeLocked Then ud = True
        _isSizeLocked = False

        Me.Enabled = False

        Dim ptx As Integer = (Me.Left + Me.Width) / 2
        Dim pty As Integer = Me.Top + Me.Height / 2
        Dim mwidth, mheight As Integer
        Dim s0, s1, s2 As Single
        Dim wp As Rectangle
        wp = AppHost.DisplayHelper.Screen.WorkingArea
        ' ptx and pty become the work-area centre on the reported screen, replacing the values
        ' computed from the form's own position.
        ptx = AppState.WorkAreaWidth / 2 + wp.X
        pty = AppState.WorkAreaHeight / 2 + wp.Y
        Dim z As Size
        z = AppState.HiddenFormInstance.ClientSize
        ' Half the HiddenFormInstance client area is set before ApplySizeMode, which measures the
        ' border from HiddenFormInstance.
        ClientSize = New Size(z.Width / 2, z.Height / 2)
        ScaleFactor = 0.79 * _baseScale
        If ScaleFactor <= 0.4 Then ScaleFactor = 0.4
        s0 = ScaleFactor


        ApplySizeMode("小")

        _savedHeight = Me.Height
        _savedWidth = Me.Width
        ' ApplySizeMode("小") has just set _currentWidth and _currentHeight, so this re-applies the
        ' size it chose.
        Size = New Size(_currentWidth, _currentHeight)

        If ScaleFactor <= 0.4 Then ScaleFactor = 0.4
        s1 = ScaleFactor

        mwidth = ptx - Me.Width / 2

        mheight = pty - Me.Height / 2
        If mheight < 0 Then
            mheight = 0
        End If
        Location = New Point((mwidth), mheight)

        If ScaleFactor <= 0.4 Then ScaleFactor = 0.4


        Refresh()
        CheckBox2.Checked = False
        MainTabControl.Refresh()
        Me.Refresh()


        _savedHeight = Me.Height
        _savedWidth = Me.Width
        _savedLeft = Me.Left
        _savedTop = Me.Top

        _sizeMode = "小"
        ' ScaleFactor is reset before ApplyScale, and the 0.4 floor is checked again only
        ' afterwards, before ApplyLayout.
        ScaleFactor = 0.79 * _baseScale


        ApplyScale()

        If ScaleFactor <= 0.4 Then ScaleFactor = 0.4

        ApplyLayout()


        Location = New Point((mwidth), mheight)

        _isApplyingSize = False


        ScaleFactor = s0
        s2 = ScaleFactor


        ' From here ScaleFactor is 0.79 * _baseScale without the 0.4 floor, and the font routines,
        ' RecalculateMetrics and ApplyScaledLayout below use that value.
        ScaleFactor = 0.79 * _baseScale


        ' The form is shown while shifted 4 pixels right and then moved back; _isShowing is True
        ' only across these steps.
        _isShowing = True
        Left += 4
        Show()
        Left -= 4
        _isShowing = False


        ApplyPageFont()
        ApplyTextFont()
        RecalculateMetrics()


        Hidden = False

        PreviewBox1.Refresh()
        PreviewBox2.Refresh()
        PreviewBox3.Refresh()
        PreviewBox4.Refresh()
        _sizeMode = ""
        Enabled = True


        If IsActive Then Call UpdatePreview(0)


        ApplyScaledLayout()
        _isApplyingSize = False


        Enabled = True
    End Sub


    ''' <summary>
    ''' Builds the two tint matrices. A GDI+ ColorMatrix starts as identity, and each output channel
    ''' is the sum of the input channels times the entries in its column: for _defaultMatrix, red
    ''' out = 0.5R + 0.25G + 0.25B and blue out = 0.33R + 0.25G + 0.5B. Pure red (255, 0, 0) becomes
    ''' about (128, 64, 84).
    ''' </summary>
    Private Sub InitColorMatrices()
        _defaultMatrix = New ColorMatrix
        _defaultMatrix.Matrix40 = 0
        _defaultMatrix.Matrix41 = 0
        _defaultMatrix.Matrix42 = 0
        _defaultMatrix.Matrix00 = 0.5
        _defaultMatrix.Matrix01 = 0.25
        _defaultMatrix.Matrix02 = 0.33
        _defaultMatrix.Matrix10 = 0.25
        _defaultMatrix.Matrix11 = 0.5
        _defaultMatrix.Matrix12 = 0.25
        _defaultMatrix.Matrix20 = 0.25
        _defaultMatrix.Matrix21 = 0.25
        _defaultMatrix.Matrix22 = 0.5

        ' _folderMatrix keeps the same cross terms but lowers each channel's own weight to 0.15,
        ' so white maps to about (166, 166, 186). The same white stays (255, 255, 255) under
        ' _defaultMatrix, whose blue sum of 275 is capped.
        _folderMatrix = New ColorMatrix
        With _folderMatrix
            .Matrix40 = 0
            .Matrix41 = 0
            .Matrix42 = 0
            .Matrix01 = 0.25
            .Matrix02 = 0.33
            .Matrix10 = 0.25
            .Matrix12 = 0.25
            .Matrix20 = 0.25
            .Matrix21 = 0.25
        End With
        _folderMatrix.Matrix00 = 0.15
        _folderMatrix.Matrix11 = 0.15
        _folderMatrix.Matrix22 = 0.15

    End Sub
    ''' <summary>
    ''' _plainMatrix keeps red and green and makes blue out = R + G + B, capped at 255, so (100, 50,
    ''' 20) becomes (100, 50, 170).
    ''' </summary>
    Private Sub InitPlainMatrix()
        _plainMatrix = New ColorMatrix
        With _plainMatrix
            .Matrix02 = 1
            .Matrix12 = 1
            .Matrix22 = 1
        End With
    End Sub
    Private Sub ShowContextMenu(ByVal s As Object, ByVal e As System.EventArgs) Handles MenuButton.Click
        TrayMenu.Show(Cursor.Position)
    End Sub
    ''' <summary>
    ''' _fontApplied is True after UpdateFontSizes runs on opening and False once the menu starts
    ''' closing.
    ''' </summary>
    Private Sub OnMenuClosing(ByVal s As Object, ByVal e As ToolStripDropDownClosingEventArgs) Handles TrayMenu.Closing
        _fontApplied = False
    End Sub
    ''' <summary>
    ''' Menu font size follows the shorter of WorkAreaHeight and WorkAreaWidth. For example, with sq 1080 and a
    ''' "#" height of 46: 1080 / 46 / 20 * 1.5 ≈ 1.76, so 30 becomes about 52.8. Sizes of 1 or less
    ''' fall back to 9.
    ''' </summary>
    Private Sub UpdateFontSizes(ByVal s As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TrayMenu.Opening
        Dim f As Font
        f = New Font(Control.DefaultFont.Name, 30 * _fontScale * ScaleFactor)

        Dim bt As Bitmap
        Dim w, h As Integer
        Dim gr As Graphics
        Dim wff, wtf As Font
        Dim wf As Single
        wf = 30 * _fontScale
        wtf = New Font(Control.DefaultFont.Name, wf)
        bt = New Bitmap(10, 10)
        gr = Graphics.FromImage(bt)
        Dim sz As SizeF
        ' The 10 x 10 bitmap only supplies a Graphics to measure "#" in a 30 * _fontScale font, so
        ' ScaleFactor does not enter the final size.
        sz = gr.MeasureString("#", wtf)
        Dim sq As Integer
        sq = AppState.WorkAreaHeight
        If AppState.WorkAreaWidth < AppState.WorkAreaHeight Then sq = AppState.WorkAreaWidth
        Dim sqr As Single
        sqr = sq / sz.Height / 20 * 1.5
        wf = wf * sqr
        If wf <= 1 Then
            wf = 9
        End If
        wff = New Font(Control.DefaultFont.Name, wf)
        TrayMenu.Font = wff
        UndoMenuItem.Font = wff
        RedoMenuItem.Font = wff
        MenuItem01.Font = wff
        MenuItem02.Font = wff
        MenuItem14.Font = wff
        MenuItem15.Font = wff

        _fontApplied = True
    End Sub

    ''' <summary>
    ''' Returns a new bitmap of bmp's size. It paints a light gray background, draws bmp over it
    ''' through _defaultMatrix (or _folderMatrix when kubun is "folda"), then adds a white wash at
    ''' alpha 80 of 255, about 31%. When st is 0, an opaque red fill is drawn over everything, so
    ''' the result is solid red. bmp itself is only read.
    ''' </summary>
    Public Function CreateTintedBitmap(ByVal bmp As Bitmap, ByVal kubun As String, ByVal st As Integer) As Bitmap
        Dim ia As ImageAttributes
        Dim nb As Bitmap
        Dim gr As Graphics
        ia = New ImageAttributes
        Dim sr As Rectangle
        Dim w, h As Integer

        ' If setting _defaultMatrix fails, the matrices are built and the call is repeated; a
        ' second failure propagates to the caller.
        Try
            ia.SetColorMatrix(_defaultMatrix)
        Catch ex As Exception
            InitColorMatrices()
            ia.SetColorMatrix(_defaultMatrix)
        End Try
        If kubun = "folda" Then ia.SetColorMatrix(_folderMatrix)

        w = bmp.Width
        h = bmp.Height
        nb = New Bitmap(bmp.Width, bmp.Height)
        gr = Graphics.FromImage(nb)
        sr = New Rectangle(0, 0, w, h)
        Dim sb As SolidBrush
        sb = New SolidBrush(Color.LightGray)
        gr.FillRectangle(sb, 0, 0, bmp.Width, bmp.Height)
        gr.DrawImage(bmp, sr, 0, 0, w, h, GraphicsUnit.Pixel, ia)

        sb = New SolidBrush(Color.FromArgb(80, 255, 255, 255))
        gr.FillRectangle(sb, 0, 0, bmp.Width, bmp.Height)

        If st = 0 Then
            sb = New SolidBrush(Color.FromArgb(255, 255, 0, 0))
            gr.FillRectangle(sb, 0, 0, bmp.Width, bmp.Height)

            gr.FillRectangle(sb, 0, 0, bmp.Width, bmp.Height)

        End If


        Return nb
    End Function
    ''' <summary>
    ''' Draws bmp through _plainMatrix into a new bitmap of the same size, building the matrix after
    ''' a first failure in the same way as CreateTintedBitmap.
    ''' </summary>
    Public Function CopyBitmap(ByVal bmp As Bitmap) As Bitmap
        Dim ia As ImageAttributes
        Dim nb As Bitmap
        Dim gr As Graphics
        ia = New ImageAttributes
        Dim sr As Rectangle
        Dim w, h As Integer
        Try
            ia.SetColorMatrix(_plainMatrix)
        Catch ex As Exception
            InitPlainMatrix()
            ia.SetColorMatrix(_plainMatrix)
        End Try
        w = bmp.Width
        h = bmp.Height
        nb = New Bitmap(bmp.Width, bmp.Height)
        gr = Graphics.FromImage(nb)
        sr = New Rectangle(0, 0, w, h)
        gr.DrawImage(bmp, sr, 0, 0, w, h, GraphicsUnit.Pixel, ia)
        Return nb
    End Function
    ''' <summary>
    ''' Blocks the calling thread for 3000 ms, which is the UI thread when called from a form
    ''' handler.
    ''' </summary>
    Private Sub Pause()
        Call System.Threading.Thread.Sleep(3000)
    End Sub

    ''' <summary>
    ''' Resizes the gadget by where TenthButton is pressed: the left sixth adds 24, the next two
    ''' sixths add 8, the next two subtract 8 and the last sixth subtracts 24. Growth stops at s2
    ''' and shrinking at 96, so a size already above s2 can shrink and still stay above it. The new
    ''' size goes to several shared fields. The monitor is rebuilt, the gadget is kept within screen
    ''' bounds, and the meter is moved and sized to ToolbarBitmap.
    ''' </summary>
    Private Sub OnThumbnailMouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TenthButton.MouseDown
        Dim ri, rj, rsize As Integer
        Dim s, s2 As Integer
        Dim wp As Rectangle
        Dim rnew, r2 As Integer
        Dim psx, psy As Integer
        wp = AppHost.DisplayHelper.Screen.Bounds
        s = wp.Width
        If wp.Height < s Then s = wp.Height
        ' s2 is two thirds of the shorter screen side, rounded down to a multiple of 96: 1080
        ' gives 720, then Int(7.5) * 96 = 672.
        s2 = Int(s / 3 * 2 / 96) * 96

        psx = e.X
        psy = e.Y

        ri = AppState.CpuGadgetInstance.DisplaySize
        rsize = ri
        If psx < TenthButton.Width / 6 Then
            r2 = rsize + 24
            If r2 > s2 Then r2 = s2
        ElseIf psx < TenthButton.Width / 6 * 3 Then
            r2 = rsize + 8
            If r2 > s2 Then r2 = s2
        ElseIf psx < TenthButton.Width / 6 * 5 Then
            r2 = rsize - 8
            If r2 < 96 Then r2 = 96
        Else
            r2 = rsize - 24
            If r2 < 96 Then r2 = 96
        End If
        AppState.NegativeOffset = r2
        SharedState.DefaultIconSize = r2
        SharedState.IconSizeLimit = r2
        AppState.CpuGadgetInstance.DisplaySize = r2
        AppState.CpuMonitorInstance.ResetLayout()
        ApplyScreenPosition()
        ' Only TileColumns 0, 1 and 4 rebuild; any other value skips rebuilding.
        Select Case SharedState.TileColumns
            Case 0
                AppState.CpuMonitorInstance.BuildGrid()
            Case 1
                AppState.CpuMonitorInstance.BuildSmall()
            Case 4
                AppState.CpuMonitorInstance.BuildWide()
        End Select

        ' With ButtonCount 4, the gadget keeps its centre: growing from 200 to 224 moves it 12
        ' pixels left and up.
        If AppState.ButtonCount = 4 Then
            rnew = AppState.CpuGadgetInstance.PositionX + rsize / 2 - r2 / 2
            rj = AppState.CpuGadgetInstance.PositionY + rsize / 2 - r2 / 2
        Else
            rnew = AppState.CpuGadgetInstance.PositionX
            rj = AppState.CpuGadgetInstance.PositionY
        End If


        ' Right and bottom are clamped before left and top, so when r2 is larger than the screen,
        ' the position ends at 0.
        If rnew + r2 > wp.Width Then rnew = wp.Width - r2

        If rj + r2 > wp.Height Then rj = wp.Height - r2

        If rnew < 0 Then rnew = 0

        If rj < 0 Then rj = 0

        AppState.CpuGadgetInstance.PositionX = rnew
        AppState.CpuGadgetInstance.PositionY = rj
        AppState.CpuGadgetInstance.Refresh()

        ' The monitor is rebuilt a second time, after the new position has been stored.
        Select Case SharedState.TileColumns
            Case 0
                AppState.CpuMonitorInstance.BuildGrid()
            Case 1
                AppState.CpuMonitorInstance.BuildSmall()
            Case 4
                AppState.CpuMonitorInstance.BuildWide()
        End Select



        AppState.CpuGadgetInstance.Refresh()
        Select Case SharedState.TileColumns
            Case 0
                AppState.CpuGadgetInstance.SetDisplayImage(AppState.ToolbarBitmap)
            Case 1
                AppState.CpuGadgetInstance.SetDisplayImage(SharedState.SmallPanelBitmap)
            Case 4
                AppState.CpuGadgetInstance.SetDisplayImage(AppState.ToolbarBitmap)
        End Select

        ' The meter always takes ToolbarBitmap's size, even for TileColumns 1, where the gadget
        ' shows SmallPanelBitmap.
        AppState.CpuMeterInstance.Location = New Point(rnew, rj)
        AppState.CpuMeterInstance.ClientSize = New Size(AppState.ToolbarBitmap.Width, AppState.ToolbarBitmap.Height)

        AppState.CpuMeterInstance.DragHandle.Width = AppState.ToolbarBitmap.Width
        AppState.CpuMeterInstance.DragHandle.Height = AppState.ToolbarBitmap.Height
        AppState.CpuMeterInstance.DragHandle.Refresh()

        AppState.CpuMeterInstance.ClientSize = New Size(AppState.ToolbarBitmap.Width, AppState.ToolbarBitmap.Height)


        AppState.CpuMeterInstance.Refresh()


    End Sub
    Private Sub OnPlaceholderClick2(ByVal s As Object, ByVal e As EventArgs)

    End Sub
    Private Sub FocusWindow(ByVal s As Object, ByVal e As EventArgs)
        Me.Focus()
    End Sub



    Public Sub ClearState()

    End Sub


    ''' <summary>
    ''' str.ToLower throws on Nothing, so callers must pass a string; the match against "office"
    ''' ignores letter case.
    ''' </summary>
    Private Sub ApplyNamedStyle(ByVal str As String)
        If str.ToLower = "office" Then
            Dim t As Integer
            t = 0
        Else

        End If


    End Sub

End Class

' Runs a countdown timer drawn as a layered, rotating clock dial with a photo face and a looping
' end sound. Load prepares a default image and sound, measures the font scale, lays out the
' controls and builds the dial bitmaps. The user then sets minutes and seconds by dragging on the
' dial's outer bands or through AlarmPicker. RunButton_Click turns _alarmHour, _alarmMinute and
' _alarmSecond into the deadline _endTime. From then on TickTimer calls UpdateHands, which derives
' _minutesLeft, _secondsLeft and the hand angles from the time left, and repaints;
' ClockPicture_Paint composes the prebuilt layers rotated by those angles, so BuildDialImage must
' run, and _dialBase must be copied into _dialImage, before the first paint. When the deadline
' passes, _timeUp starts AnimationTimer, which loops the sound and later ends the process.
Namespace FileProperties
Partial Public Class ClockForm

    ''' <summary>
    ''' Start as 256-pixel blank canvases. BuildDialImage replaces _photoImage with the
    ''' square-cropped timer image, _dialBase with the finished face and the two ring masks with new
    ''' ones; _dialImage only gets content when a caller copies _dialBase into it at ClockPicture's
    ''' size.
    ''' </summary>
    Dim _photoImage As Bitmap = New Bitmap(256, 256)
    Dim _dialImage As Bitmap = New Bitmap(256, 256)
    Dim _dialBase As Bitmap = New Bitmap(256, 256)
    Dim _backgroundRing As Bitmap = New Bitmap(256, 256)
    Dim _defaultRing As Bitmap = New Bitmap(256, 256)

    ''' <summary>
    ''' The second, minute, ring and number layers are made by BuildHandImages; they are Nothing
    ''' until BuildDialImage has run, and ClockPicture_Paint draws each of them.
    ''' </summary>
    Dim _secondHandImage As Bitmap
    Dim _minuteHandImage As Bitmap
    Dim _spareImage As Bitmap
    Dim _secondRingImage As Bitmap
    Dim _numbersImage As Bitmap

    ''' <summary>
    ''' Filled from Now at the start of every TickTimer tick; the second value is what decides when
    ''' the window title is refreshed.
    ''' </summary>
    Private _currentSecond As Integer
    Private _currentMillisecond As Integer
    ''' <summary>
    ''' Clockwise rotation in degrees that ClockPicture_Paint applies to the layers, 6 degrees per
    ''' second or minute, written by UpdateHands and StopButton_Click.
    ''' </summary>
    Private _secondAngle As Single
    Private _minuteAngle As Single

    ''' <summary>
    ''' Duration of the next run, which RunButton_Click adds to Now. AlarmPicker_ValueChanged fills
    ''' all three from the picker, and UpdateHands, while stopped, overwrites the minute and second
    ''' with _minutesLeft and _secondsLeft.
    ''' </summary>
    Public _alarmHour As Integer
    Public _alarmMinute As Integer
    Public _alarmSecond As Integer

    ''' <summary>
    ''' _endTime is the wall-clock deadline fixed when a run starts; the time left is recomputed
    ''' from it on each UpdateHands call rather than counted down tick by tick.
    ''' </summary>
    Dim _startTime As DateTime
    Dim _endTime As DateTime
    Dim _lastMinute As Integer
    Dim _lastSecond As Integer

    ''' <summary>
    ''' When set, TickTimer repaints even while stopped and UpdateHands shows the _alarm* values
    ''' instead of the time left.
    ''' </summary>
    Dim _previewAlarm As Boolean = False
    ''' <summary>
    ''' True from RunButton_Click until StopButton_Click or an image change; Paint, both mouse
    ''' handlers, TickTimer and UpdateHands all branch on it.
    ''' </summary>
    Dim _running As Boolean = False
    ''' <summary>
    ''' Picker value read at Load before the three-minute push; dragging and ImageButton_Click build
    ''' new picker values by adding minutes and seconds to it.
    ''' </summary>
    Dim _pickerBaseTime As DateTime
    ''' <summary>
    ''' While set, Paint draws the time label even when stopped.
    ''' </summary>
    Dim _mouseOver As Boolean = False
    ''' <summary>
    ''' Mirrors AlwaysShowCheck; with it, the label stays visible during a run.
    ''' </summary>
    Dim _alwaysShowTime As Boolean

    ''' <summary>
    ''' Written by AlarmPicker_ValueChanged as the direction of the last picker change and a
    ''' neighbouring tick step; _tickPosition starts at _alarmSecond × 6.
    ''' </summary>
    Dim _changeKind As Integer
    Dim _tickPosition As Integer
    Dim _tickTarget As Integer

    ''' <summary>
    ''' Set by UpdateHands once a run passes its deadline. From then on Paint shows the time-up
    ''' text, any press shows StartPanel, and the count stops updating; a picker change clears it.
    ''' </summary>
    Dim _timeUp As Boolean
    ''' <summary>
    ''' Set by UpdateHands about 20 seconds after the deadline; AnimationTimer_Tick ends the process
    ''' when it sees it.
    ''' </summary>
    Public _shouldExit As Boolean

    ''' <summary>
    ''' File names relative to Application.StartupPath, used by EndSoundButton_Click and
    ''' TimeAlarmPlays; on request the default file is copied over _alarmFile.
    ''' </summary>
    Dim _defaultAlarmFile As String = "SkArarm.Dav"
    Dim _alarmFile As String = "wave03.wav"

    ''' <summary>
    ''' Form colour captured at Load before BuildDialImage; _backgroundRing is painted in it, and
    ''' RunButton_Click restores it as the form colour.
    ''' </summary>
    Dim _formBackColor As Color

    ''' <summary>
    ''' TickTimer interval in milliseconds, changed by the four speed radios and applied only when
    ''' RunButton_Click sets TickTimer.Interval.
    ''' </summary>
    Dim _refreshInterval As Integer = 100

    ''' <summary>
    ''' Replaced at Load by SelectClockFont; Paint takes its name and size to build the label font.
    ''' </summary>
    Public _clockFont As Font = Control.DefaultFont

    ''' <summary>
    ''' Receives the accepted extension list at Load before ProcessCommandLine runs.
    ''' </summary>
    Dim _commandLine As CommandLineLoader = New CommandLineLoader

    ''' <summary>
    ''' Sound length in seconds, read from the shared reader at Load.
    ''' </summary>
    Dim _soundLength As Integer = 0

    ''' <summary>
    ''' True until the first RunButton_Click. While true, UpdateHands skips the overrun exit and
    ''' Paint does not move StartPanel when it first measures the label.
    ''' </summary>
    Dim _firstRun As Boolean = True

    ''' <summary>
    ''' Set after a new image has been copied in; BuildDialImage reads it into a local.
    ''' </summary>
    Dim _imageChanged As Boolean = False

    ''' <summary>
    ''' Last label text in mm:ss form; TickTimer copies it into the window title once per second.
    ''' </summary>
    Dim _timeText As String = ""

    ''' <summary>
    ''' Pointer position and form position recorded at mouse-down; ClockPicture_MouseMove moves the
    ''' form by the pointer's offset from this point.
    ''' </summary>
    Dim _mouseDownX As Integer
    Dim _mouseDownY As Integer
    Dim _mouseDownWidth As Integer
    Dim _mouseDownHeight As Integer
    ''' <summary>
    ''' Form size used to clamp dragging, refreshed when RunButton_Click shrinks the form.
    ''' </summary>
    Dim _formWidth As Integer
    Dim _formHeight As Integer
    ''' <summary>
    ''' Working-area size read at Load; the dragged form is kept inside it.
    ''' </summary>
    Public _screenWidth As Integer
    Public _screenHeight As Integer
    Dim _spareX As Integer
    Dim _spareY As Integer
    Dim _resizeLeft As Boolean
    Dim _resizeRight As Boolean
    Dim _resizeTop As Boolean
    Dim _resizeBottom As Boolean
    Dim _dragged As Boolean = False
    Dim _formLeft As Integer
    Dim _formTop As Integer
    Dim _heightMargin As Integer = 20
    Dim _spareOffset As Integer = 0
    Dim _dragTarget As Integer

    ''' <summary>
    ''' Time StartPanel was last shown by a press; TickTimer hides the panel again after more than 5
    ''' seconds while running.
    ''' </summary>
    Dim _panelShownTime As DateTime = Now

    ''' <summary>
    ''' Count shown on the label, starting at 5:00. Running, UpdateHands fills it from the time
    ''' left; stopped, dragging sets it, and RunButton stays disabled below 10 seconds in total.
    ''' </summary>
    Public _minutesLeft As Integer = 5
    Public _secondsLeft As Integer = 0
    Public _alarmEnabled As Boolean = False
    ''' <summary>
    ''' 0 until Paint has built its first label bitmap, then that bitmap's height; StartPanel is
    ''' placed half of it below the center.
    ''' </summary>
    Dim _labelHeight As Integer

    Dim _soundStartTime As DateTime = Now
    ''' <summary>
    ''' True only while SizeButton_MouseDown repaints, which makes Paint rebuild its cached label.
    ''' </summary>
    Dim _resizing As Boolean = False
    ''' <summary>
    ''' Dial width chosen by SizeButton, 128, 192, 256 or 320; BuildHandImages picks the number font
    ''' size from it.
    ''' </summary>
    Public _clockSize As Integer = 256
    Public _baseWidth As Integer
    Public _baseHeight As Integer
    ''' <summary>
    ''' Layout multiplier, 1 after InitializeBaseSize; LayoutControls multiplies every position,
    ''' size and font by it.
    ''' </summary>
    Public _scaleFactor As Single
    Public _outlineWidth As Integer
    Public _outlineHeight As Integer
    ''' <summary>
    ''' Ratio from MeasureFontScale that every font size is multiplied by.
    ''' </summary>
    Public _fontScale As Single
    Dim _spareWidth As Integer
    Dim _spareHeight As Integer
    ''' <summary>
    ''' Reentry guard for LayoutControls.
    ''' </summary>
    Dim _layingOut As Boolean = False
    ''' <summary>
    ''' Client size at scale 1; the fixed coordinates in LayoutControls assume it.
    ''' </summary>
    Dim _initialWidth As Integer = 466
    Dim _initialHeight As Integer = 320

    Private Sub OnFormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
    End Sub

    Private Sub OnFormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
    End Sub

    ''' <summary>
    ''' Startup sequence whose order matters: PrepareDefaultFiles must create the timer image before
    ''' BuildDialImage loads it, _formBackColor must be captured before BuildDialImage paints
    ''' _backgroundRing, and _pickerBaseTime is read before the picker is pushed ahead.
    ''' </summary>
    Private Sub ClockForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        SharedInstances.Reader.ReadColumnIndexes(System.Windows.Forms.Application.ExecutablePath)

        ' _fontScale must be known before LayoutControls and SelectClockFont, which multiply every
        ' font size by it.
        MeasureFontScale()
        InitializeBaseSize()
        LayoutControls()
        PrepareDefaultFiles()

        _formBackColor = Me.BackColor
        ' The extension list is handed over before ProcessCommandLine runs further down.
        _commandLine.ParseExtensionList("*.wav;*.jpg;*.jpeg;*.jpe;*.jfif;*.png;*.bmp;*.dib;*.tiff;*.tif;*.gif;")

        Icon = Icon.ExtractAssociatedIcon(Application.ExecutablePath)

        _clockFont = SelectClockFont()
        ImageDialog.FileName = "画像選択"
        SoundDialog.FileName = "音選択"
        ' Captured before the three-minute push below, so drags and ImageButton_Click add their
        ' offsets to the picker's original value.
        _pickerBaseTime = AlarmPicker.Value

        _commandLine.ProcessCommandLine()

        _formWidth = Me.Width
        _formHeight = Me.Height + _heightMargin * 0

        Dim startValue As DateTime
        ' Only the working area's size is kept; ClockPicture_MouseMove clamps the form against it.
        Dim workArea As System.Drawing.Rectangle = My.Computer.Screen.WorkingArea
        _screenWidth = workArea.Width
        _screenHeight = workArea.Height
        _formLeft = Me.Left
        _formTop = Me.Top

        BuildDialImage()

        ' Setting Value raises AlarmPicker_ValueChanged, which copies the picker's hour, minute
        ' and second into the _alarm* fields and calls UpdateHands.
        startValue = AlarmPicker.Value
        startValue = DateAdd(DateInterval.Minute, 3, startValue)
        AlarmPicker.Value = startValue

        _tickPosition = _alarmSecond * 6

        UpdateHands()

        ClockPicture.Refresh()

        Application.DoEvents()

        WindowState = FormWindowState.Normal
        StopButton.Enabled = False

        ' BuildDialImage leaves _dialImage blank; copying _dialBase into a bitmap of
        ' ClockPicture's size is what makes the face appear.
        _dialImage = New Bitmap(ClockPicture.Width, ClockPicture.Height)
        Dim dialGraphics As Graphics = Graphics.FromImage(_dialImage)
        dialGraphics.DrawImage(_dialBase, 0, 0, _dialImage.Width, _dialImage.Height)

        Me.Hide()

        Me.BackColor = Control.DefaultBackColor
        ' A count below 10 seconds cannot be started: 0:09 disables RunButton, 0:10 enables it.
        ' ClockPicture_MouseMove repeats the same test after each drag.
        If _minutesLeft = 0 And _secondsLeft < 10 Then
            RunButton.Enabled = False
        Else
            RunButton.Enabled = True
        End If

        ' With a command line and at least 10 seconds set, the run starts by itself instead of
        ' waiting for the user.
        If StoragePaths.CommandLine <> "" And 10 <= (_minutesLeft * 60 + _secondsLeft) Then
            RunButton_Click(sender, e)
        Else
            Me.Opacity = 1
            UpdateHands()
            _mouseOver = True
            ClockPicture.Refresh()
        End If

        ' The reader parses the sound at TimerSoundPath first; its LengthSeconds is read only
        ' after that.
        SharedInstances.Reader.ReadFileProperties(StoragePaths.TimerSoundPath)

        _soundLength = SharedInstances.Reader.LengthSeconds

        Me.Show()
        Me.Show()

        ' ShowDialog is modal, so Load does not finish until that form is closed.
        Dim startupCheck As New MiniClockForm

        startupCheck.ShowDialog()

    End Sub

    ''' <summary>
    ''' Shows in message boxes the names that the default family and the listed families resolve to,
    ''' then leaves the chosen family in _clockFont at 20 points; the name test works as in
    ''' SelectClockFont.
    ''' </summary>
    Private Sub InspectFonts()
        Dim Fnt As New Font(Control.DefaultFont.Name, 20)
        Dim Mei As String = Fnt.Name
        MsgBox(Mei)

        Dim mei1 As String = "HGP明朝E"
        Fnt = New Font(mei1, 20)
        Mei = Fnt.Name
        If Mei = mei1 Then
        Else
            MsgBox(Mei)
            Fnt = New Font("pcgaA", 20)
            Mei = Fnt.Name
            MsgBox(Mei)
        End If
        _clockFont = New Font(Mei, 20)

        MsgBox("Font = " + _clockFont.Name)

    End Sub

    ''' <summary>
    ''' Takes the first installed family from the list, or the default control font's family when
    ''' none is found. It then grows the size from 1 in steps of 0.2 until "24:00" is at least as
    ''' wide as in the default font at 20 × _fontScale; a family that sets the text narrower than
    ''' the default ends above 20.
    ''' </summary>
    Private Function SelectClockFont() As Font
        Dim fontNames() As String = {"HGP明朝E", "HGS明朝E", "HGP明朝B", "HGS明朝B", "ＭＳ 明朝", "ＭＳ Ｐ明朝", "Arial Unicode MS", "MS UI Gothic"}

        Dim fontName As String
        Dim Mei As String
        Dim fallbackName As String = ""
        Dim candidate As Font
        Mei = Control.DefaultFont.Name

        Dim index As Integer
        For index = 0 To fontNames.Length - 1
            fontName = fontNames(index)
            candidate = New Font(fontName, 40 * _fontScale)
            ' A Font made for a family that is not installed reports a substitute Name, so
            ' equality shows the family exists.
            If candidate.Name = fontName Then
                Mei = fontName
                Exit For
            End If
        Next

        Dim measureBitmap As Bitmap = New Bitmap(10, 10)
        Dim measureGraphics As Graphics = Graphics.FromImage(measureBitmap)
        Dim fontSize As Single

        Dim candidateSize As System.Drawing.SizeF
        Dim referenceSize As System.Drawing.SizeF
        Dim FntM As Font
        Dim Fnt As Font
        For fontSize = 1 To 200 Step 0.2
            Fnt = New Font(Mei, fontSize * _fontScale)
            FntM = New Font(Control.DefaultFont, 20 * _fontScale)
            referenceSize = measureGraphics.MeasureString("24:00", FntM)
            candidateSize = measureGraphics.MeasureString("24:00", Fnt)
            ' Both sizes carry _fontScale, so the match compares the two families' widths at equal
            ' scaling rather than absolute sizes.
            If (referenceSize.Width <= candidateSize.Width) Then
                Return Fnt
            End If
        Next

        Exit Function

    End Function

    ''' <summary>
    ''' Rebuilds every dial layer from the saved timer image. It crops the photo to a centered
    ''' square, paints a blue gradient face under it into _dialBase, calls BuildHandImages, and
    ''' makes the two masks that cover everything outside the dial circle. It ends with UpdateHands
    ''' so the angles match the current state; callers must still copy _dialBase into _dialImage.
    ''' </summary>
    Private Sub BuildDialImage()
        Dim changed As Boolean = _imageChanged

        Dim hasImage As Boolean
        hasImage = False
        ' Without the image file hasImage stays False and the face is the gradient alone.
        If System.IO.File.Exists(StoragePaths.TimerImagePath) Then
            Dim bmp0 As Bitmap = DirectCast(Image.FromFile(StoragePaths.TimerImagePath), Bitmap)

            Dim imageWidth As Integer '幅
            Dim imageHeight As Integer '高さ
            imageWidth = bmp0.Width
            imageHeight = bmp0.Height

            Dim offsetX As Integer, offsetY As Integer
            Dim cropRight As Integer, cropBottom As Integer
            Dim photoGraphics As Graphics
            ' Landscape or square: crop to the shorter side, centered. A 400×300 image gives
            ' offsetX = 50 and a 300×300 square showing source columns 50 to 349.
            If (imageWidth >= imageHeight) Then
                '横の場合
                offsetX = (imageWidth - imageHeight) / 2
                offsetY = 0

                cropRight = offsetX + imageHeight
                cropBottom = imageHeight

                _photoImage = New Bitmap(imageHeight, imageHeight)
                photoGraphics = Graphics.FromImage(_photoImage)

                photoGraphics.FillRectangle(Brushes.White, 0, 0, imageWidth, imageHeight)

                photoGraphics.DrawImage(bmp0, -offsetX, 0, imageWidth, imageHeight)

                ' Disposing releases the lock Image.FromFile keeps on the file, which
                ' ImageButton_Click needs before it deletes and rewrites that file.
                bmp0.Dispose()
                hasImage = True

            Else
                ' Portrait: a 300×400 image gives offsetY = 50 and a 300×300 square showing source
                ' rows 50 to 349.
                offsetY = (imageHeight - imageWidth) / 2
                offsetX = 0

                cropBottom = offsetY + imageWidth
                cropRight = imageWidth

                '縦とそこ以外の場合

                _photoImage = New Bitmap(imageWidth, imageWidth)
                photoGraphics = Graphics.FromImage(_photoImage)
                photoGraphics.FillRectangle(Brushes.White, 0, 0, imageWidth, imageHeight)
                photoGraphics.DrawImage(bmp0, 0, -offsetY, imageWidth, imageHeight)

                bmp0.Dispose()
                hasImage = True

            End If

            photoGraphics.Dispose()
        End If

        _dialBase = New Bitmap(256, 256)
        Dim centerX, centerY As Integer
        centerX = _dialBase.Width / 2
        centerY = _dialBase.Height / 2

        Dim dialGraphics As Graphics = Graphics.FromImage(_dialBase)

        dialGraphics.FillRectangle(Brushes.White, 0, 0, 300, 300)

        Dim innerWidth, innerHeight As Integer
        ' Half-axes of the inner ellipse: 128 / 8 = 16 wide and 128 / 1.1 ≈ 116.4, stored as 116,
        ' tall.
        innerWidth = centerX / 8
        innerHeight = centerY / 1.1

        Dim blue, green, red As Integer
        Dim ringColor As Color

        ' One-pixel circles every half pixel fill a disc. The colour used is red = 255 − (128 −
        ' radius) / 128 × 200 with green equal to red and blue fixed at 255, which gives 57 at
        ' radius 1 and 255 at the rim: deep blue in the middle fading to white at the edge.
        For radius As Single = 1 To centerX Step 0.5

            red = 300 - (centerX - radius) * (centerX - radius) / centerX / centerX * 300
            red = (centerX - radius) * (centerX - radius) / centerX / centerX * 300
            red = (centerX - radius) / centerX * 300
            red = 255 - (centerX - radius) / centerX * 200
            blue = 255
            green = 130
            If red > 255 Then
                red = 255
            End If

            If red < 0 Then
                red = 0
            End If

            green = red

            ringColor = System.Drawing.Color.FromArgb(red, green, blue)

            dialGraphics.DrawEllipse(New Pen(ringColor), centerX - radius, centerY - radius, radius * 2, radius * 2)

            Dim scaledX As Integer
            Dim scaledY As Integer

            scaledX = innerWidth * radius
            scaledY = innerHeight * radius

        Next

        ' A second pass draws ellipses at radius2 / 128 of the 16×116 inner ellipse. Red becomes
        ' 255 − (150 − (128 − radius2) / 128 × 150), which is 254 at the smallest ellipse and 105
        ' at the outer one, giving a narrow vertical band that is light in the middle.
        For radius2 As Single = 1 To centerX Step 0.5

            red = 300 - (centerX - radius2) * (centerX - radius2) / centerX / centerX * 300
            red = (centerX - radius2) * (centerX - radius2) / centerX / centerX * 300
            red = (centerX - radius2) / centerX * 300
            red = 150 - (centerX - radius2) / centerX * 150
            blue = 255
            green = 130
            red = (255 - red)
            If red > 255 Then
                red = 255
            End If

            If red < 0 Then
                red = 0
            End If

            green = red

            ringColor = System.Drawing.Color.FromArgb(red, green, blue)
            Dim ringX As Integer
            Dim ringY As Integer

            ringX = innerWidth * radius2 / centerX
            ringY = innerHeight * radius2 / centerX

            dialGraphics.DrawEllipse(New Pen(ringColor), centerX - ringX, centerY - ringY, ringX * 2, ringY * 2)

        Next

        ' White 10-pixel strokes under gray 8-pixel strokes leave a thin white edge around the
        ' gray outlines of the rim and the inner ellipse.
        dialGraphics.DrawEllipse(New Pen(System.Drawing.Color.White, 10), 4, 4, _dialBase.Width - 1 - 8, _dialBase.Height - 1 - 8)
        dialGraphics.DrawEllipse(New Pen(System.Drawing.Color.White, 10), centerX - innerWidth, centerY - innerHeight, innerWidth + innerWidth, innerHeight + innerHeight)

        dialGraphics.DrawEllipse(New Pen(System.Drawing.Color.Gray, 8), 4, 4, _dialBase.Width - 1 - 8, _dialBase.Height - 1 - 8)
        dialGraphics.DrawEllipse(New Pen(System.Drawing.Color.Gray, 8), centerX - innerWidth, centerY - innerHeight, innerWidth + innerWidth, innerHeight + innerHeight)

        If hasImage Then

            ' Drawn last, the photo is stretched to 256×256 whatever its size and covers the
            ' gradient and outlines wherever it is opaque.
            dialGraphics.DrawImage(_photoImage, 0, 0, _dialBase.Width, _dialBase.Height)

        End If

        BuildHandImages()

        '######入れ物####
        Dim template As Bitmap = _dialBase
        ' The three bitmaps are recreated at the base size; _dialImage stays empty here.
        _dialImage = New Bitmap(template.Width, template.Height)
        _backgroundRing = New Bitmap(template.Width, template.Height)
        _defaultRing = New Bitmap(template.Width, template.Height)
        template = Nothing
        '######色成形#####

        dialGraphics = Graphics.FromImage(_backgroundRing)
        Dim halfSize As Integer
        halfSize = _dialImage.Width / 2

        ' Circles from radius 128 out to 256, half a pixel apart, paint the form colour over
        ' everything outside the dial circle, corners included. Drawn unrotated over the turning
        ' layers, this hides their square corners.
        For ringRadius As Single = halfSize To halfSize * 2 Step 0.5

            dialGraphics.DrawEllipse(New Pen(_formBackColor), halfSize - ringRadius, halfSize - ringRadius, ringRadius * 2, ringRadius * 2)

        Next

        _defaultRing = New Bitmap(_dialImage.Width, _dialImage.Height)

        dialGraphics = Graphics.FromImage(_defaultRing)

        ' The same mask in the default control colour, which Paint adds while stopped, when the
        ' box is cleared to that colour.
        For ringRadius2 As Single = halfSize To halfSize * 2 Step 0.5

            dialGraphics.DrawEllipse(New Pen(System.Windows.Forms.Control.DefaultBackColor), halfSize - ringRadius2, halfSize - ringRadius2, ringRadius2 * 2, ringRadius2 * 2)

        Next

        UpdateHands()
    End Sub

    ''' <summary>
    ''' Draws four transparent 256-pixel layers, each built around a 14-pixel band set further in by
    ''' its offset: _secondRingImage and _numbersImage at the rim, _secondHandImage 14 pixels in,
    ''' _minuteHandImage 28 pixels in. Paint rotates them independently, so each band's markers and
    ''' labels can be read against the fixed number ring.
    ''' </summary>
    Private Sub BuildHandImages()
        Dim penWidth As Integer
        Dim offsetUnit As Integer
        Dim offset As Integer
        Dim ringColor As System.Drawing.Color
        Dim halfWidth As Integer
        Dim center As Integer
        Dim halfHeight As Integer
        Dim numberFont As System.Drawing.Font
        Dim g As System.Drawing.Graphics
        Dim textSize As SizeF
        Dim textX As Integer
        Dim textY As Integer
        Dim fontSize As Single
        Dim x1, x2, y1, y2 As Integer
        Dim angle As Integer
        Dim tickWeight As Integer
        Dim number As Integer
        Dim label As Integer
        Dim text As String
        Dim outline As Integer
        Dim colorIndex As Integer
        Dim circleBrush As SolidBrush
        Dim circleRadius As Integer
        Dim red, green, blue As Integer
        Dim circleX, circleY As Integer

        Dim template As Bitmap = _dialBase
        _secondHandImage = New Bitmap(template.Width, template.Height)
        _minuteHandImage = New Bitmap(template.Width, template.Height)
        _secondRingImage = New Bitmap(template.Width, template.Height)
        _numbersImage = New Bitmap(template.Width, template.Height)
        template = Nothing

        halfWidth = _dialBase.Width / 2
        halfHeight = _dialBase.Height / 2
        center = _dialBase.Height / 2

        ' The ring pens are 2 × penWidth = 14 pixels wide, and offsetUnit 14 is the step between
        ' bands.
        penWidth = 7
        offsetUnit = penWidth * 2
        offset = offsetUnit * 1
        offset = 0

        g = Graphics.FromImage(_secondRingImage)
        halfWidth = _dialBase.Width / 2 - offset
        halfHeight = _dialBase.Height / 2 - offset
        ringColor = System.Drawing.Color.White
        ringColor = System.Drawing.Color.FromArgb(50, ringColor.R, ringColor.G, ringColor.B)
        ' At offset 0 the bounding box starts at 7 and is 241 wide, so the 14-pixel pen covers
        ' radii from about 113.5 to 127.5: the outermost band.
        g.DrawEllipse(New Pen(ringColor, penWidth + penWidth), 0 + penWidth + offset, 0 + penWidth + offset, halfWidth + halfWidth - 1 - penWidth - penWidth, halfHeight + halfHeight - 1 - penWidth - penWidth)

        ' Ticks every 5 degrees; angle × π / 360 × 2 is the angle in radians. Each tick runs from
        ' the radius in to 95% of it, about 6 pixels at radius 128, and angles 0 and 360 land on
        ' the same tick.
        For angle = 0 To 360 Step 5
            tickWeight = 1

            x1 = Math.Cos(angle * Math.PI / 360 * 2) * halfWidth
            y1 = Math.Sin(angle * Math.PI / 360 * 2) * halfHeight

            x2 = x1 * 0.95
            y2 = y1 * 0.95

            x1 = x1 + center
            y1 = y1 + center
            x2 = x2 + center
            y2 = y2 + center

            g.DrawLine(New Pen(System.Drawing.Color.White, 1), x1, y1, x2, y2)
        Next

        ' The layers are 256 pixels but are drawn at the clock's size, so smaller clocks get
        ' larger type: below 130 the font is 16, below 200 it is 12, otherwise 9. At size 128 the
        ' 16-point digits are shown at half scale.
        fontSize = 9
        If _clockSize < 130 Then
            fontSize = 16
            fontSize = 16
        ElseIf _clockSize < 200 Then
            fontSize = 12
        End If

        numberFont = New System.Drawing.Font(" ", fontSize * _fontScale)

        ' Measured once and reused by all three number rings, so every label is centered on the
        ' width of "00" whatever its digits.
        textSize = g.MeasureString("00", numberFont)

        textX = _dialBase.Width / 2 - textSize.Width / 2
        textY = 0 + offset

        g = Graphics.FromImage(_numbersImage)

        offset = offsetUnit * 0
        halfWidth = _dialBase.Width / 2 - offset
        halfHeight = _dialBase.Height / 2 - offset

        ' The transform is not reset inside the loop, so each pass adds −30 degrees about the
        ' center and the k-th label is drawn turned 30k degrees counter-clockwise. The label 60 −
        ' number puts 60 at the top and 05, 10 … 55 running clockwise; for example number 55 gives
        ' "05" at 330 degrees counter-clockwise, one step clockwise of the top.
        For number = 0 To 55 Step 5

            g.TranslateTransform(center, center)

            If number <> 0 Then
                g.RotateTransform(-30)
            End If

            label = 60 - number
            g.TranslateTransform(-center, -center)

            ' Taking the right two characters pads to two digits: 5 gives "05", 60 stays "60".
            text = Strings.Right("00" & label, 2)

            '3次元でなぞる
            For outline = -2 To 2
                ' Four white copies shifted up to 2 pixels each way give the digits a halo, so
                ' they stay readable over the photo.
                g.DrawString(text, numberFont, Brushes.White, textX - outline, textY - 0)
                g.DrawString(text, numberFont, Brushes.White, textX + outline, textY - 0)
                g.DrawString(text, numberFont, Brushes.White, textX - 0, textY - outline)
                g.DrawString(text, numberFont, Brushes.White, textX - 0, textY + outline)
            Next

            g.DrawString(text, numberFont, Brushes.Red, textX, textY)

        Next

        ' Second band, 14 pixels in from the rim, with a darker translucent ring.
        g = Graphics.FromImage(_secondHandImage)
        offset = offsetUnit * 1
        halfWidth = _dialBase.Width / 2 - offset
        halfHeight = _dialBase.Height / 2 - offset
        ringColor = System.Drawing.Color.LightGray
        ringColor = System.Drawing.Color.Black
        ringColor = System.Drawing.Color.FromArgb(50, ringColor.R, ringColor.G, ringColor.B)
        g.DrawEllipse(New Pen(ringColor, penWidth + penWidth), 0 + penWidth + offset, 0 + penWidth + offset, halfWidth + halfWidth - 1 - penWidth - penWidth, halfHeight + halfHeight - 1 - penWidth - penWidth)

        ' Three circles of radius 42, centered 42 pixels from the image center at 0, 120 and 240
        ' degrees from the top, filled with red, green and blue at alpha 30. For k = 0 the center
        ' is (114 + 14, 114 + 14 − 42) = (128, 86).
        For colorIndex = 0 To 2
            circleRadius = offsetUnit * 3
            circleX = halfWidth + offsetUnit + Math.Sin(colorIndex * Math.PI * 2 / 3) * circleRadius
            circleY = halfHeight + offsetUnit - Math.Cos(colorIndex * Math.PI * 2 / 3) * circleRadius
            g.DrawEllipse(New Pen(Color.FromArgb(30, 255, 255, 255), 2), circleX - circleRadius, circleY - circleRadius, circleRadius + circleRadius, circleRadius + circleRadius)

            red = 0
            green = 0
            blue = 0
            If colorIndex = 0 Then
                red = 255
            ElseIf colorIndex = 1 Then
                green = 255
            ElseIf colorIndex = 2 Then
                blue = 255
            End If
            circleBrush = New SolidBrush(System.Drawing.Color.FromArgb(30, red, green, blue))
            g.FillEllipse(circleBrush, circleX - circleRadius, circleY - circleRadius, circleRadius + circleRadius, circleRadius + circleRadius)
        Next

        ringColor = System.Drawing.Color.Red
        ringColor = System.Drawing.Color.FromArgb(100, ringColor.R, ringColor.G, ringColor.B)
        ' Red marker 28 wide and 14 high at the top center, x = 114 − 14 + 14 = 114 to 142. It
        ' turns with this layer and points at the fixed number ring.
        g.FillRectangle(New SolidBrush(ringColor), halfWidth - penWidth * 2 + offsetUnit, 0, penWidth * 4, offsetUnit)

        For angle = 0 To 360 Step 5
            tickWeight = 1

            x1 = Math.Cos(angle * Math.PI / 360 * 2) * halfWidth
            y1 = Math.Sin(angle * Math.PI / 360 * 2) * halfHeight

            x2 = x1 * 0.95
            y2 = y1 * 0.95

            ' Every 30 degrees the tick reaches 90% of the radius. At 270 degrees, the top in
            ' screen coordinates, it runs from 110% to 80%.
            If angle Mod 30 = 0 Then
                x2 = x1 * 0.9
                y2 = y1 * 0.9

                If angle = 270 Then
                    x2 = x1 * 0.8
                    y2 = y1 * 0.8

                    x1 = x1 * 1.1
                    y1 = y1 * 1.1

                    tickWeight = 3
                End If
            End If

            x1 = x1 + center
            y1 = y1 + center
            x2 = x2 + center
            y2 = y2 + center

            g.DrawLine(New Pen(System.Drawing.Color.White, 1), x1, y1, x2, y2)

        Next

        g.ResetTransform()

        textX = _dialBase.Width / 2 - textSize.Width / 2
        textY = 0 + offset

        ' Same accumulated rotation as the fixed ring but with the number itself, so 00 sits at
        ' the top and 05, 10 … run counter-clockwise. Turning this layer clockwise by _secondAngle
        ' brings the current second's label to the top.
        For number = 0 To 55 Step 5

            g.TranslateTransform(center, center)

            If number <> 0 Then
                g.RotateTransform(-30)
            End If

            g.TranslateTransform(-center, -center)

            text = Strings.Right("00" & number, 2)

            '3次元でなぞる
            For outline = -2 To 2
                g.DrawString(text, numberFont, Brushes.White, textX - outline, textY - 0)
                g.DrawString(text, numberFont, Brushes.White, textX + outline, textY - 0)
                g.DrawString(text, numberFont, Brushes.White, textX - 0, textY - outline)
                g.DrawString(text, numberFont, Brushes.White, textX - 0, textY + outline)
            Next

            g.DrawString(text, numberFont, Brushes.Black, textX, textY)

        Next

        ' Minute band, 28 pixels in from the rim, built the same way with blue digits.
        offset = offsetUnit * 2
        halfWidth = _dialBase.Width / 2 - offset
        halfHeight = _dialBase.Height / 2 - offset

        ringColor = System.Drawing.Color.White
        ringColor = System.Drawing.Color.FromArgb(80, ringColor.R, ringColor.G, ringColor.B)

        g = Graphics.FromImage(_minuteHandImage)
        g.DrawEllipse(New Pen(ringColor, penWidth + penWidth), 0 + penWidth + offset, 0 + penWidth + offset, halfWidth + halfWidth - 1 - penWidth - penWidth, halfHeight + halfHeight - 1 - penWidth - penWidth)

        For angle = 0 To 360 Step 5
            tickWeight = 1

            x1 = Math.Cos(angle * Math.PI / 360 * 2) * halfWidth
            y1 = Math.Sin(angle * Math.PI / 360 * 2) * halfHeight

            x2 = x1 * 0.95
            y2 = y1 * 0.95

            If angle Mod 30 = 0 Then
                x2 = x1 * 0.9
                y2 = y1 * 0.9

                If angle = 270 Then
                    x2 = x1 * 0.8
                    y2 = y1 * 0.8

                    tickWeight = 3
                End If
            End If

            x1 = x1 + center
            y1 = y1 + center
            x2 = x2 + center
            y2 = y2 + center

            g.DrawLine(New Pen(System.Drawing.Color.White, 1), x1, y1, x2, y2)
            ' The black line covers the white one just drawn, so the minute ticks show black.
            g.DrawLine(New Pen(System.Drawing.Color.Black, 1), x1, y1, x2, y2)

        Next

        g.ResetTransform()

        textX = _dialBase.Width / 2 - textSize.Width / 2
        textY = 0 + offset

        For number = 0 To 55 Step 5

            g.TranslateTransform(center, center)

            If number <> 0 Then
                g.RotateTransform(-30)
            End If

            g.TranslateTransform(-center, -center)

            text = Strings.Right("00" & number, 2)

            '3次元でなぞる
            For outline = -2 To 2
                g.DrawString(text, numberFont, Brushes.White, textX - outline, textY - 0)
                g.DrawString(text, numberFont, Brushes.White, textX + outline, textY - 0)
                g.DrawString(text, numberFont, Brushes.White, textX - 0, textY - outline)
                g.DrawString(text, numberFont, Brushes.White, textX - 0, textY + outline)
            Next

            g.DrawString(text, numberFont, Brushes.Blue, textX, textY)

        Next

    End Sub

    ''' <summary>
    ''' Flips AlwaysShowCheck; its CheckedChanged handler then updates _alwaysShowTime.
    ''' </summary>
    Private Sub ClockPicture_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClockPicture.DoubleClick
        AlwaysShowCheck.Checked = Not (AlwaysShowCheck.Checked)
    End Sub

    Private Sub ClockPicture_MouseEnter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClockPicture.MouseEnter
        _mouseOver = True
    End Sub

    Private Sub ClockPicture_MouseLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClockPicture.MouseLeave
        _mouseOver = False
    End Sub

    ''' <summary>
    ''' Composes the clock from back to front: face, second band, minute band and rim ring, each
    ''' turned about the center, then the unrotated corner masks, the fixed number ring and the time
    ''' label. Later draws cover earlier ones, so changing the order changes what is visible.
    ''' </summary>
    Private Sub ClockPicture_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles ClockPicture.Paint

        Dim frameColor As System.Drawing.Color
        frameColor = Me.BackColor
        ' While stopped, the box is cleared to the default colour first; while running, the face
        ' and the corner mask cover the whole box.
        If _running = False Then
            frameColor = Control.DefaultBackColor
            Using frameBrush As New SolidBrush(frameColor)
                e.Graphics.FillRectangle(frameBrush, 0, 0, ClockPicture.Width, ClockPicture.Height)
            End Using
        End If
        Using framePen As New Pen(frameColor, 3)
            e.Graphics.DrawRectangle(framePen, 0, 0, ClockPicture.Width, ClockPicture.Height)
        End Using

        Dim halfX, halfY As Integer

        halfX = ClockPicture.Width / 2
        halfY = ClockPicture.Height / 2

        e.Graphics.Transform.Reset()

        e.Graphics.TranslateTransform(halfX, halfY)

        ' The face turns counter-clockwise by _secondAngle, opposite to the second band drawn
        ' next.
        e.Graphics.RotateTransform(-_secondAngle)

        e.Graphics.TranslateTransform(-halfX, -halfY)

        e.Graphics.DrawImage(_dialImage, 0, 0, halfX + halfX, halfY + halfY)

        e.Graphics.Transform.Reset()

        e.Graphics.ResetTransform()

        e.Graphics.TranslateTransform(halfX, halfY)

        ' Positive angles turn clockwise on screen; with 15 seconds left _secondAngle is 90, which
        ' brings this band's "15" label to the top.
        e.Graphics.RotateTransform(_secondAngle)

        e.Graphics.TranslateTransform(-halfX, -halfY)

        e.Graphics.DrawImage(_secondHandImage, 0, 0, halfX + halfX, halfY + halfY)

        e.Graphics.Transform.Reset()

        e.Graphics.ResetTransform()

        e.Graphics.TranslateTransform(halfX, halfY)

        ' The minute band turns by _minuteAngle, so its label for the current minute comes to the
        ' top in the same way.
        e.Graphics.RotateTransform(_minuteAngle)

        e.Graphics.TranslateTransform(-halfX, -halfY)

        e.Graphics.DrawImage(_minuteHandImage, 0, 0, halfX + halfX, halfY + halfY)

        e.Graphics.Transform.Reset()

        e.Graphics.ResetTransform()

        e.Graphics.TranslateTransform(halfX, halfY)

        e.Graphics.RotateTransform(-_secondAngle)

        e.Graphics.TranslateTransform(-halfX, -halfY)

        e.Graphics.DrawImage(_secondRingImage, 0, 0, halfX + halfX, halfY + halfY)

        e.Graphics.ResetTransform()

        ' The form-colour mask hides the rotated layers' corners outside the dial circle.
        e.Graphics.DrawImage(_backgroundRing, 0, 0, halfX + halfX, halfY + halfY)

        If _running = False Then
            ' While stopped, the default-colour mask goes over the form-colour one to match the
            ' default-colour background cleared above.
            e.Graphics.DrawImage(_defaultRing, 0, 0, halfX + halfX, halfY + halfY)
        End If

        e.Graphics.Transform.Reset()

        e.Graphics.ResetTransform()

        ' Drawn unrotated after the bands, so its 60, 05 … 55 ring stays in place for the bands'
        ' markers to point at.
        e.Graphics.DrawImage(_numbersImage, 0, 0, halfX + halfX, halfY + halfY)

        ' Chooses whether the label is drawn: while running with always-show on; while stopped
        ' before _labelHeight is known; while stopped, hovered, with StartPanel up or after
        ' time-up. Any other case jumps past the label.
        If _running And _alwaysShowTime Then

        ElseIf (_running = False) And _labelHeight = 0 Then

        ElseIf _running = False Or _mouseOver Or StartPanel.Visible Or _timeUp Then

        Else
            GoTo SkipLabel
        End If

        Dim labelX As Integer
        Dim labelY As Integer
        Dim labelFont As Font

        Dim fontSize As Single

        ' The label size follows the box: at width 256, 25.6 / 26 × 30 × 1.4 ≈ 41.4, then
        ' multiplied by _clockFont.Size / 9 and by _fontScale.
        fontSize = ClockPicture.Width / 10 / 26 * 30 * 1.4

        fontSize = fontSize / 9 * _clockFont.Size * _fontScale
        labelFont = New Font(_clockFont.Name, fontSize)

        ' Below 200 pixels wide the label is bold.
        If ClockPicture.Width < 200 Then
            labelFont.Dispose()
            labelFont = New Font(_clockFont.Name, fontSize, FontStyle.Bold)
        End If

        e.Graphics.Transform.Reset()

        e.Graphics.ResetTransform()

        Dim textSize As SizeF
        Dim labelText As String

        If _running Then
            labelText = Strings.Right("00" & Me._minutesLeft, 2) + ":" + Strings.Right("00" & Me._secondsLeft, 2)
        ElseIf _mouseOver Then
            labelText = Strings.Right("00" & Me._minutesLeft, 2) + ":" + Strings.Right("00" & Me._secondsLeft, 2)
        ElseIf _resizing Then
            labelText = Strings.Right("00" & Me._minutesLeft, 2) + ":" + Strings.Right("00" & Me._secondsLeft, 2)
        Else
            labelText = Strings.Right("00" & Me._minutesLeft, 2) + ":" + Strings.Right("00" & Me._secondsLeft, 2)
        End If

        ' A negative seconds value, as after the deadline, shows 00:00.
        If _secondsLeft < 0 Then
            labelText = "00:00"
        End If

        ' Stored before the time-up replacement, so the title set from _timeText keeps showing
        ' digits.
        _timeText = labelText

        If _timeUp Then
            labelText = "時間経過"
        End If

        Dim labelGraphics As Graphics
        Dim textWidth, textHeight As Integer
        Dim panelX, panelY As Integer
        Dim outlineX, outlineY As Integer

        ' Static cache: the outlined label bitmap survives between paints and is rebuilt only when
        ' the text changes or _resizing forces it, since a resize changes the font size but not
        ' the text.
        Static labelImage As Bitmap = New Bitmap(100, 100)

        textSize = e.Graphics.MeasureString(labelText, labelFont)

        Static lastText As String = ""

        If _resizing Then

        Else

            If labelText = lastText Then
                GoTo DrawLabel
            End If

        End If

        textWidth = textSize.Width
        textHeight = textSize.Height
        lastText = labelText
        labelImage.Dispose()
        labelImage = New Bitmap(textWidth + 10, textHeight + 10)

        ' The first label built fixes _labelHeight. After the first run, StartPanel is then placed
        ' with its top half a label height below the center, just under the label.
        If _labelHeight = 0 Then
            _labelHeight = labelImage.Height
            If _firstRun = False Then
                panelX = (ClockPicture.Width - StartPanel.Width) / 2
                panelY = ClockPicture.Height / 2 + _labelHeight / 2
                StartPanel.Location = New Point(panelX, panelY)
            End If
        End If

        If labelText <> "" Then
            _labelHeight = labelImage.Height
        End If

        labelGraphics = Graphics.FromImage(labelImage)

        ' Twenty-five blue copies over a 5 × 5 grid of offsets make a solid 2-pixel border; the
        ' white text at (5, 7) sits at the middle of that grid.
        For outlineX = -2 To 2
            For outlineY = -2 To 2

                labelGraphics.DrawString(labelText, labelFont, Brushes.Blue, outlineX + 5, outlineY + 5 + 2)

            Next
        Next

        labelGraphics.DrawString(labelText, labelFont, Brushes.White, 5, 7)
        labelGraphics.Dispose()

DrawLabel:

        ' The bitmap's middle is placed on the box center, one pixel higher.
        labelX = labelImage.Width / 2

        labelY = labelImage.Height / 2 - 1

        e.Graphics.DrawImage(labelImage, halfX - labelX, halfY - labelY)
        labelFont.Dispose()

SkipLabel:
        ' A thin edge in the frame colour is drawn on every path, including the one that skips the
        ' label.
        Using edgePen As New Pen(frameColor, 1)
            e.Graphics.DrawRectangle(edgePen, 0, 0, ClockPicture.Width - 1, ClockPicture.Height - 1)
        End Using

    End Sub

    ''' <summary>
    ''' While stopped, a press chooses which part of the count a drag will set, from its distance to
    ''' the center. While running, a press just below the center brings up StartPanel, and after
    ''' time-up any press does. Every path then records the pointer and form position for dragging
    ''' the window.
    ''' </summary>
    Private Sub ClockPicture_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDown, ClockPicture.MouseDown
        Dim distance, center, pointX, pointY As Integer
        Dim boxHeight, clickY As Integer

        If _timeUp Then

        Else
            If _running = False Then

                pointX = e.X
                pointY = e.Y
                center = ClockPicture.Width / 2
                distance = Math.Sqrt((pointX - center) ^ 2 + (pointY - center) ^ 2)

                ' With a 256-pixel box (center 128), a distance over 100 and up to 128 selects the
                ' seconds (1), over 72 and up to 100 the minutes (2), and anything else nothing
                ' (0).
                If distance > center Then
                    '針の変化なし。
                    _dragTarget = 0
                ElseIf center - 14 < distance Then
                    '秒針
                    _dragTarget = 1
                ElseIf center - 14 < distance Then
                    '1分針
                    _dragTarget = 1
                ElseIf center - 28 < distance Then
                    '5分針
                    _dragTarget = 1
                ElseIf center - 42 < distance Then
                    '60分針の外側
                    _dragTarget = 2
                ElseIf center - 56 < distance Then
                    '60分針の内側
                    _dragTarget = 2
                Else
                    '針の変化なし。
                    _dragTarget = 0
                End If

                GoTo SaveDown

            Else
                'アラーム中。
                clickY = e.Y
                boxHeight = ClockPicture.Height

                ' While running, only a press between the center and a quarter of the box below
                ' it, where the label and StartPanel sit, shows the panel: 128 to 192 in a 256
                ' box.
                If boxHeight / 2 <= clickY And clickY <= boxHeight / 2 + boxHeight / 4 Then
                Else
                    '移動範囲でない。
                    GoTo SaveDown
                End If

            End If
        End If

        Dim panelX As Integer
        Dim panelY As Integer
        panelX = (ClockPicture.Width - StartPanel.Width) / 2
        panelY = ClockPicture.Height / 2 + _labelHeight / 2
        StartPanel.Location = New Point(panelX, panelY)
        ' Showing the panel stamps _panelShownTime; TickTimer hides the panel again after more
        ' than 5 seconds while running.
        StartPanel.Visible = True
        _panelShownTime = Now()

SaveDown:
        ' Recorded on every path, so the next move measures from this press.
        _mouseDownX = e.X
        _mouseDownY = e.Y

        _mouseDownWidth = Me.Left * 0 + Me.Width
        _mouseDownHeight = Me.Top * 0 + Me.Height

        _resizeLeft = False
        _resizeRight = False
        _resizeTop = False
        _resizeBottom = False
        _dragged = False
        _formLeft = Me.Left
        _formTop = Me.Top
    End Sub

    ''' <summary>
    ''' Acts only while a button is held. While stopped with a part chosen, it turns the pointer's
    ''' angle into a value from 0 to 59 and sets that part of the count. Otherwise a left-button
    ''' drag moves the form, kept inside the working area.
    ''' </summary>
    Private Sub ClockPicture_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove, ClockPicture.MouseMove

        If e.Button = System.Windows.Forms.MouseButtons.None Then Exit Sub

        Dim newValue As DateTime
        Dim hand, center, baseMinute, baseSecond, pointX, pointY As Integer

        If _running = False AndAlso _dragTarget <> 0 Then
            center = ClockPicture.Width / 2
            pointX = e.X
            pointY = e.Y

            ' GetAngle gives degrees clockwise from 3 o'clock; dividing by 6 gives steps, +15
            ' moves zero to 12 o'clock, and the extra 1 with Int puts a position inside a 6-degree
            ' step on the next whole value. Straight right: 0.001 / 6 + 16 gives 16; straight up:
            ' 270.001 / 6 + 16 gives 61, wrapped to 1.
            hand = Int(GetAngle(center, center, pointX, pointY) / 6 + 15 + 0 + 1.0)
            If hand < 0 Then
                hand = hand + 60
            End If
            If hand >= 60 Then
                hand = hand - 60
            End If

            baseMinute = _pickerBaseTime.Minute
            baseSecond = _pickerBaseTime.Second

            ' The new picker value is rebuilt from _pickerBaseTime: the dragged part takes the new
            ' value and the other part takes the base's own minute or second.
            newValue = _pickerBaseTime
            If _dragTarget = 1 Then
                newValue = DateAdd(DateInterval.Second, hand, newValue)
                newValue = DateAdd(DateInterval.Minute, baseMinute, newValue)
                _secondsLeft = hand
            ElseIf _dragTarget = 2 Then
                newValue = DateAdd(DateInterval.Second, baseSecond, newValue)
                newValue = DateAdd(DateInterval.Minute, hand, newValue)
                _minutesLeft = hand
            End If

            If _minutesLeft = 0 And _secondsLeft < 10 Then
                RunButton.Enabled = False
            Else
                RunButton.Enabled = True
            End If

            ' Assigning Value raises AlarmPicker_ValueChanged; the UpdateHands call here then sets
            ' the angles from the new _minutesLeft and _secondsLeft.
            AlarmPicker.Value = newValue

            UpdateHands()
            ClockPicture.Refresh()
            Exit Sub
        End If

        Static deltaX As Integer = e.X
        Static deltaY As Integer = e.Y

        ' The form follows the pointer, so the pointer keeps nearly the same place relative to the
        ' form. Each delta from the mouse-down point is therefore the movement since the last
        ' event, and adding it to _formLeft and _formTop accumulates the drag.
        deltaX = e.X - _mouseDownX
        deltaY = e.Y - _mouseDownY

        If e.Button = System.Windows.Forms.MouseButtons.Left Then
            If (deltaX <> _mouseDownX) Or (deltaY <> _mouseDownY) Then
                _dragged = True
            End If

            If deltaX <> 0 Or deltaY <> 0 Then

                ' Clamp to the working area: with a 1920-wide area and a 256-wide form at 1700, a
                ' delta of 10 gives 1966 ≥ 1920, so the left edge becomes 1920 − 256 = 1664.
                If (_formLeft + deltaX > 0) And (_formLeft + deltaX + _formWidth < _screenWidth) Then
                    _formLeft = _formLeft + deltaX
                ElseIf _formLeft + deltaX <= 0 Then
                    '左にはみ出た。
                    _formLeft = 0
                ElseIf _formLeft + deltaX + _formWidth >= _screenWidth Then
                    _formLeft = _screenWidth - _formWidth
                End If

                If (_formTop + deltaY > 0) And (_formTop + deltaY + _formHeight < _screenHeight) Then
                    _formTop = _formTop + deltaY
                ElseIf _formTop + deltaY <= 0 Then
                    '上にはみ出た。
                    _formTop = 0
                ElseIf _formTop + deltaY + _formHeight >= _screenHeight Then
                    _formTop = _screenHeight - _formHeight
                End If

                Me.Location = New Point(_formLeft, _formTop)

            End If
        ElseIf e.Button = System.Windows.Forms.MouseButtons.Right Then
        End If

    End Sub

    ''' <summary>
    ''' Returns the direction from (x1, y1) to (x2, y2) in degrees, from 0 up to below 360, measured
    ''' clockwise from the positive x-axis in screen coordinates where y grows downward: right is
    ''' about 0, below 90, left 180, above 270. The Object parameters make the arithmetic
    ''' late-bound.
    ''' </summary>
    Private Function GetAngle(ByVal x1 As Object, ByVal y1 As Object, ByVal x2 As Object, ByVal y2 As Object) As Object
        Dim angle As Single
        ' VB's / always divides as Double, so a point straight above or below gives ±Infinity and
        ' Atan returns ±90 degrees instead of raising an error.
        Dim radians As Single = Math.Atan(-(y1 - y2) / -(x1 - x2))
        angle = radians * 180 / Math.PI
        angle = angle + 0.001
        If angle < 0 Then
            angle += 360
        End If
        If angle > 360 Then
            angle -= 360
        End If

        ' Atan only covers −90 to 90, so the signs of the differences pick the half: points to the
        ' left get 180 added, points to the right on or above the center get 360, and the check at
        ' the end brings results back under 360. Example: up-left at 45 degrees, Atan gives 45,
        ' plus 180 gives 225.
        If y1 - y2 >= 0 Then
            If x1 - x2 > 0 Then
                angle += 180
            ElseIf x1 - x2 < 0 Then
                angle += 360
            End If
        ElseIf x1 - x2 > 0 Then
            angle += 180
        ElseIf x1 - x2 < 0 Then
            angle += 0
        End If

        ' Coincident points divide 0 by 0, which gives NaN, so they are forced to 0.
        If y1 = y2 And x1 = x2 Then
            angle = 0
        End If

        If angle >= 360 Then
            angle -= 360
        End If

        Return angle
    End Function

    ''' <summary>
    ''' Runs on the UI timer every _refreshInterval milliseconds. It repaints while running or
    ''' previewing, refreshes the window title once per wall-clock second, and hides StartPanel five
    ''' seconds after it was shown.
    ''' </summary>
    Private Sub TickTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TickTimer.Tick
        _currentSecond = Now.Second
        _currentMillisecond = Now.Millisecond

        Dim elapsed As Long

        ' The static flag ignores a tick that arrives while the previous one is still inside
        ' Refresh or other message processing.
        Static busy As Boolean = False
        If busy Then
            Exit Sub
        End If
        busy = True

        ' With _alarmEnabled set, the timer stops and End terminates the process at once, without
        ' raising the form's closing events.
        If _alarmEnabled Then
            TickTimer.Enabled = False
            End
        End If

        If _running Or _previewAlarm Then
            UpdateHands()
            ClockPicture.Refresh()

            ' For the first four ticks the opacity set elsewhere, such as the fade in
            ' RunButton_Click, is left alone; from the fifth tick on it is forced to 1.
            Static fadeCount As Integer = 0
            If fadeCount <= 3 Then
                fadeCount = fadeCount + 1
            Else
                Opacity = 1
            End If

            If _running Then
                ' The static starts at the second of the first call, and the title changes only
                ' when Now.Second moves on, about once a second at any refresh rate.
                Static lastSecond As Integer = Now.Second
                If _currentSecond <> lastSecond Then
                    lastSecond = _currentSecond
                    Me.Text = _timeText
                End If
            End If
        End If

        If _running And Not _timeUp AndAlso StartPanel.Visible Then
            ' DateDiff in seconds counts the second boundaries crossed, so the panel goes after 6
            ' boundaries, between 5 and 6 seconds of real time.
            elapsed = DateDiff(DateInterval.Second, _panelShownTime, Now)
            If elapsed > 5 Then
                StartPanel.Visible = False
            End If
        End If

        busy = False
    End Sub

    ''' <summary>
    ''' Derives the displayed count and the hand angles. Running, it measures the time left from
    ''' _endTime; stopped, it takes the angles from _minutesLeft and _secondsLeft and copies those
    ''' into _alarmMinute and _alarmSecond; preview overrides both with the _alarm* values. It also
    ''' detects the deadline and the two exit conditions.
    ''' </summary>
    Private Sub UpdateHands()
        Dim handColor As System.Drawing.Color = System.Drawing.Color.Blue
        Dim nowTime As DateTime
        Dim timeText As String
        Dim remaining As System.TimeSpan

        Dim hours As Integer = Now.Hour
        Dim minutes As Integer = Now.Minute
        Dim seconds As Integer = Now.Second
        Dim milliseconds As Integer = Now.Millisecond

        nowTime = Now
        ' Now minus 1 second makes remaining one second more than the true time left.
        nowTime = DateAdd(DateInterval.Second, -1, nowTime)

        ' TimeSpan parts are read separately: Minutes is 0 to 59 with whole hours in Hours, and
        ' past the deadline every part turns negative.
        remaining = _endTime.Subtract(nowTime)

        hours = remaining.Hours
        minutes = remaining.Minutes
        seconds = remaining.Seconds
        milliseconds = remaining.Milliseconds

        If _running Then
            _minutesLeft = minutes
            _secondsLeft = seconds
        End If

        If _running Then
            ' The −1 takes back the extra second for the hands. Five milliseconds after starting
            ' 3:00, remaining is 3:00.995, the label reads 03:00, and the second angle is (0 +
            ' 0.995 − 1) × 6 = −0.03, wrapped to 359.97 below.
            _secondAngle = (seconds + milliseconds / 1000 - 1) * 6
            _minuteAngle = (seconds + milliseconds / 1000 - 1) * 6 / 60 + (minutes - 0) * 6
        Else
            ' Stopped, the hands show the set count directly, and the count becomes the duration
            ' RunButton_Click will use.
            _secondAngle = _secondsLeft * 6
            _minuteAngle = _minutesLeft * 6
            _alarmMinute = _minutesLeft
            _alarmSecond = _secondsLeft
        End If

        If Not _timeUp Then
            ' A run still going more than 3 minutes after its deadline ends the process; _firstRun
            ' keeps this from happening before the first start.
            If _running AndAlso _firstRun = False AndAlso nowTime > DateAdd(DateInterval.Minute, 3, _endTime) Then
                End
            End If

            ' Seconds is truncated toward zero, so this fires as soon as remaining drops under one
            ' second, which, because of the added second, is just after _endTime passes.
            If seconds <= 0 And minutes = 0 And hours = 0 And _running Then
                _timeUp = True
                If _running Then
                    ' Time-up starts AnimationTimer, which plays the sound, and brings the form
                    ' back with StartPanel shown and both buttons off.
                    AnimationTimer.Enabled = True
                    WindowState = FormWindowState.Normal
                    StartPanel.Visible = True
                    StopButton.Enabled = False
                    RunButton.Enabled = False
                End If

                hours = 0
                minutes = 0
                seconds = 0
                milliseconds = 0
                _secondAngle = (seconds + milliseconds / 1000) * 6
            End If
        Else
            ' After time-up, Seconds reaches −19 about 20 seconds past the deadline; _shouldExit
            ' then makes AnimationTimer end the process.
            If seconds <= -19 Then
                _shouldExit = True
            End If
            hours = 0
            minutes = 0
            seconds = 0
            _secondAngle = 0
        End If

        ' Preview shows the stored _alarm* values with whole-second hands.
        If _previewAlarm Then
            hours = _alarmHour
            minutes = _alarmMinute
            seconds = _alarmSecond
            milliseconds = 0
            _secondAngle = (seconds + milliseconds / 1000 - 0) * 6
            _minuteAngle = (seconds + milliseconds / 1000 - 0) * 6 / 60 + (minutes - 0) * 6
        End If

        ' Adding 36000 before Mod turns negative angles down to −36000 into 0 to 360: −0.03
        ' becomes 359.97.
        _secondAngle = (_secondAngle + 36000) Mod 360

        timeText = Strings.Right("000" & hours, 2)
        timeText = timeText & ":" & Strings.Right("000" & minutes, 2)
        timeText = timeText & ":" & Strings.Right("000" & seconds, 2)

        Dim textX, textY As Integer
        Dim unit As Integer = ClockPicture.Width / 10
        textX = unit * 2 - unit / 9
        textY = ClockPicture.Height / 2 - unit / 4 * 3
    End Sub

    ''' <summary>
    ''' Copies the picker's hour, minute and second into _alarmHour, _alarmMinute and _alarmSecond,
    ''' records the direction of the change, clears _timeUp and calls UpdateHands. While stopped,
    ''' that call replaces _alarmMinute and _alarmSecond with _minutesLeft and _secondsLeft.
    ''' </summary>
    Private Sub AlarmPicker_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AlarmPicker.ValueChanged
        Dim pickerValue As DateTime

        pickerValue = AlarmPicker.Value
        Static pickerHour As Object = 0
        Static pickerMinute As Object = 3
        Static pickerSecond As Object = 0
        pickerHour = pickerValue.Hour
        pickerMinute = pickerValue.Minute
        pickerSecond = pickerValue.Second

        If pickerHour <> _alarmHour Then
            ' A forward difference under 30 modulo 60 counts as a step up, otherwise as a step
            ' down: minute 59 to 0 gives (0 − 59 + 60) Mod 60 = 1, an increase; 0 to 59 gives 59,
            ' a decrease.
            If (pickerHour - _alarmHour + 60) Mod 60 < 30 Then
                _changeKind = 4
                _tickTarget = (_tickPosition + 1 + 60) Mod 60
            Else
                _changeKind = 5
                _tickTarget = (_tickPosition - 1 + 60) Mod 60
            End If
        End If

        If pickerMinute <> _alarmMinute Then
            If (pickerMinute - _alarmMinute + 60) Mod 60 < 30 Then
                _changeKind = 2
                _tickTarget = (_tickPosition + 1 + 60) Mod 60
            Else
                _changeKind = 3
                _tickTarget = (_tickPosition - 1 + 60) Mod 60
            End If
        End If

        ' Checked last, a change in seconds decides _changeKind when several parts changed at
        ' once.
        If pickerSecond <> _alarmSecond Then
            If (pickerSecond - _alarmSecond + 60) Mod 60 < 30 Then
                _changeKind = 0
            Else
                _changeKind = 1
            End If
        End If

        _alarmHour = pickerValue.Hour
        _alarmMinute = pickerValue.Minute
        _alarmSecond = pickerValue.Second

        ' Any picker change clears a finished state, so Paint and the mouse handlers go back to
        ' their normal paths.
        _timeUp = False
        UpdateHands()
    End Sub

    ''' <summary>
    ''' Starts a run from RunButton, StartButton or Load's auto-start. It fixes _endTime as Now plus
    ''' _alarmHour, _alarmMinute and _alarmSecond, sets _running, shrinks the form to the clock and
    ''' starts TickTimer at _refreshInterval.
    ''' </summary>
    Private Sub RunButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RunButton.Click, StartButton.Click
        ' Clearing _firstRun turns on the 3-minute overrun exit in UpdateHands and StartPanel
        ' placement in Paint.
        _firstRun = False
        TopMost = True
        SizeButton.Visible = False

        RunButton.Enabled = False
        StartButton.Enabled = False
        StopButton.Enabled = True

        RunButton.Refresh()
        Threading.Thread.Sleep(10)

        Me.Show()

        Application.DoEvents()
        ClockPicture.Refresh()

        Dim pictureWidth As Integer = ClockPicture.Width

        Dim panelX As Integer = (ClockPicture.Width - StartPanel.Width) / 2
        Dim panelY As Integer = ClockPicture.Height / 2 + _labelHeight / 2
        Dim fadeStep As Integer
        StartPanel.Location = New Point(panelX, panelY)
        StartPanel.Visible = False
        ' The timer stays off while the new deadline is being set.
        TickTimer.Enabled = False

        _startTime = Now()
        _endTime = Now()

        ' Example: 0 hours, 3 minutes, 0 seconds started at time T gives an _endTime of T plus 3
        ' minutes.
        _endTime = DateAdd(DateInterval.Hour, _alarmHour, _endTime)

        _endTime = DateAdd(DateInterval.Minute, _alarmMinute, _endTime)

        _endTime = DateAdd(DateInterval.Second, _alarmSecond, _endTime)

        _running = True
        StartButton.Visible = False
        AlarmPicker.Visible = False

        TickTimer.Interval = _refreshInterval
        TickTimer.Enabled = True

        ' The form shrinks to exactly the clock box, and _formWidth and _formHeight follow so
        ' dragging clamps against the new size.
        Me.Width = ClockPicture.Width
        Me.Height = ClockPicture.Height
        _previewAlarm = False

        Me.BackColor = _formBackColor

        _formWidth = Me.Width
        _formHeight = Me.Height + _heightMargin * 0

        UpdateHands()
        ClockPicture.Refresh()

        If StoragePaths.CommandLine = "" Then
            Me.Opacity = 1
        Else
            ' Launched from a command line, the form fades in from 0.1 over ten 10-millisecond
            ' steps.
            Me.Opacity = 0.1

            Me.Show()
            Application.DoEvents()

            For fadeStep = 1 To 10
                Me.Opacity = fadeStep / 10
                Threading.Thread.Sleep(10)
            Next

            Me.Opacity = 1
        End If

        Threading.Thread.Sleep(10)
        TickTimer.Interval = _refreshInterval
        TickTimer.Enabled = True

    End Sub

    ''' <summary>
    ''' Drives the end sound after time-up. It ends the process when _shouldExit is set. Otherwise,
    ''' on the first tick with a sound file it starts looping the sound and switches to one-second
    ''' ticks, and it ends the process once 15 seconds have passed since the sound started.
    ''' </summary>
    Private Sub AnimationTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AnimationTimer.Tick

        If _shouldExit Then End
        ' Without the sound file it only slows to one tick a second and waits for _shouldExit.
        If Not (System.IO.File.Exists(StoragePaths.TimerSoundPath)) Then
            AnimationTimer.Interval = 1000
            Exit Sub
        End If

        Dim elapsed As Long

        ' These statics last for the whole process, so the sound starts only once per program run.
        Static firstTick As Boolean = True
        '全部再生
        Static playedAll As Boolean = False

        If firstTick Then
            firstTick = False
            AnimationTimer.Enabled = False
            _soundStartTime = Now()
            AnimationTimer.Enabled = True
            AnimationTimer.Interval = 1000
            My.Computer.Audio.Play(StoragePaths.TimerSoundPath, AudioPlayMode.BackgroundLoop)
        Else

            elapsed = DateDiff(DateInterval.Second, _soundStartTime, Now())
            ' DateDiff counts second boundaries, so End comes about 15 seconds after the sound
            ' started.
            If elapsed >= 15 Then End

        End If

    End Sub

    ''' <summary>
    ''' Lets the user pick a new face image or, on cancel, go back to the default, then rebuilds the
    ''' dial and restores the count it had before the dialog.
    ''' </summary>
    Private Sub ImageButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ImageButton.Click
        ImageDialog.InitialDirectory = System.Environment.GetFolderPath(Environment.SpecialFolder.MyPictures)
        ImageDialog.Filter = "イメージ|*.bmp;*.jpg;*.gif;*.tiff;*.tif;*.png"

        ' Negative parts left by a finished run are moved back into 0 to 59: −5 seconds becomes
        ' 55.
        If _secondsLeft < 0 Then
            _secondsLeft = _secondsLeft + 60
        End If
        If _minutesLeft < 0 Then
            _minutesLeft = _minutesLeft + 60
        End If

        Dim fileName As String
        Dim savedMinutes As Integer
        Dim savedSeconds As Integer = _secondsLeft
        savedMinutes = _minutesLeft
        Dim retry As Integer
        Dim oldImagePath As String
        Dim copyRetry As Integer
        Dim imageGraphics As Graphics

        If ImageDialog.ShowDialog() = DialogResult.Cancel Then
            ' Cancel offers a reset only when 画像.jpg exists in the startup folder. Deleting it and
            ' the timer image leaves BuildDialImage with no photo, so only the gradient face
            ' shows.
            If System.IO.File.Exists(Application.StartupPath & "\画像.jpg") Then
                If MsgBox("初期画像にしますか", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                    System.IO.File.Delete(Application.StartupPath & "\画像.jpg")
                    If System.IO.File.Exists(StoragePaths.TimerImagePath) Then
                        System.IO.File.Delete(StoragePaths.TimerImagePath)
                    End If
                    BuildDialImage()
                    ClockPicture.Refresh()
                End If
            End If
        Else
            fileName = ImageDialog.FileName
            retry = 0
            ' Deletion is tried up to six times, 100 ms apart, for files still held open; after
            ' the sixth failure it moves on without a message.
            Do
                Try
                    oldImagePath = Application.StartupPath & "\画像.jpg"
                    If System.IO.File.Exists(oldImagePath) Then
                        System.IO.File.Delete(oldImagePath)
                    End If
                    If System.IO.File.Exists(StoragePaths.TimerImagePath) Then
                        System.IO.File.Delete(StoragePaths.TimerImagePath)
                    End If
                Catch ex As Exception
                    Threading.Thread.Sleep(100)
                    retry = retry + 1
                    If retry <= 5 Then
                        Continue Do
                    End If
                End Try
                Exit Do
            Loop

            Threading.Thread.Sleep(100)
            UpdateHands()
            Application.DoEvents()

            ' The copy follows the same six-attempt rule, and its last failure is shown.
            copyRetry = 0
            Do
                Try
                    FileCopy(fileName, StoragePaths.TimerImagePath)
                Catch ex As Exception
                    Threading.Thread.Sleep(100)
                    copyRetry = copyRetry + 1
                    If copyRetry <= 5 Then
                        Continue Do
                    End If
                    MsgBox(ex.Message, MsgBoxStyle.Exclamation)
                End Try
                Exit Do
            Loop

            ' _running is cleared so the rebuilt dial is painted in the stopped state.
            _running = False
            Threading.Thread.Sleep(100)
            Application.DoEvents()
            Threading.Thread.Sleep(100)

            _imageChanged = True
            BuildDialImage()

            _dialImage = New Bitmap(ClockPicture.Width, ClockPicture.Height)
            imageGraphics = Graphics.FromImage(_dialImage)
            imageGraphics.DrawImage(_dialBase, 0, 0, _dialImage.Width, _dialImage.Height)

            TickTimer.Enabled = False
            UpdateHands()
            _previewAlarm = False
            _running = False
            TickTimer.Enabled = True
            ClockPicture.Refresh()
            TickTimer.Enabled = False
        End If

        ' The count saved before the dialog is put back as a fresh deadline and into the picker,
        ' so changing the image does not change the time set.
        _endTime = Now
        _endTime = DateAdd(DateInterval.Second, savedSeconds, _endTime)
        _endTime = DateAdd(DateInterval.Minute, savedMinutes, _endTime)
        UpdateHands()

        Dim pickerTime As DateTime = _pickerBaseTime
        pickerTime = DateAdd(DateInterval.Second, savedSeconds, pickerTime)
        pickerTime = DateAdd(DateInterval.Minute, savedMinutes, pickerTime)
        ' Setting the picker raises AlarmPicker_ValueChanged, which also clears _timeUp.
        AlarmPicker.Value = pickerTime

        _dialImage = New Bitmap(ClockPicture.Width, ClockPicture.Height)
        Dim dialGraphics As Graphics = Graphics.FromImage(_dialImage)
        dialGraphics.DrawImage(_dialBase, 0, 0, _dialImage.Width, _dialImage.Height)
        UpdateHands()
        ClockPicture.Refresh()
    End Sub

    ''' <summary>
    ''' Chooses the end sound from the 音 folder under the startup folder. Each sound offered is
    ''' played to its end before the next step, and the result is written over _alarmFile in the
    ''' startup folder.
    ''' </summary>
    Private Sub EndSoundButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EndSoundButton.Click
        SoundDialog.InitialDirectory = Application.StartupPath & "\音"
        SoundDialog.Filter = "サウンド|*.wav"

        If SoundDialog.ShowDialog() = DialogResult.Cancel Then
            ' Cancel offers the default first; declining that offers to delete the current alarm
            ' file.
            If MsgBox("初期アラームにしますか", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                My.Computer.Audio.Play(Application.StartupPath & "\" & _defaultAlarmFile, AudioPlayMode.WaitToComplete)
                FileCopy(Application.StartupPath & "\" & _defaultAlarmFile, Application.StartupPath & "\" & _alarmFile)
                Exit Sub
            End If
            If MsgBox("アラームを消しますか", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                System.IO.File.Delete(Application.StartupPath & "\" & _alarmFile)
            End If
            Exit Sub
        End If

        Dim pickerValue As DateTime
        Dim soundFile As String = SoundDialog.FileName
        My.Computer.Audio.Play(soundFile, AudioPlayMode.WaitToComplete)

        If MsgBox("この音でいいですか", MsgBoxStyle.YesNo) = MsgBoxResult.No Then
            Exit Sub
        End If

        FileCopy(soundFile, Application.StartupPath & "\" & _alarmFile)

        ' Nudging the picker up and back by 3 seconds raises AlarmPicker_ValueChanged twice and
        ' leaves the value as it was.
        pickerValue = AlarmPicker.Value
        pickerValue = DateAdd(DateInterval.Second, 3, pickerValue)
        AlarmPicker.Value = pickerValue
        pickerValue = DateAdd(DateInterval.Second, -3, pickerValue)
        AlarmPicker.Value = pickerValue
    End Sub

    Private Sub MeasureSoundLength()
        TimeAlarmPlays()
    End Sub

    ''' <summary>
    ''' Plays _alarmFile three times synchronously and shows how long each play took as
    ''' seconds.milliseconds. TickTimer is switched off first so the clock does not redraw while the
    ''' plays block.
    ''' </summary>
    Private Sub TimeAlarmPlays()
        TickTimer.Enabled = False
        My.Computer.Audio.PlaySystemSound(System.Media.SystemSounds.Asterisk)

        Dim currentMs As Integer
        Dim firstSpan, secondSpan, thirdSpan As TimeSpan
        Dim firstStart, secondStart, firstEnd, secondEnd As DateTime
        Dim firstSeconds, firstMs, thirdSeconds, thirdMs, secondSeconds, secondMs As Integer

        Dim probe As DateTime = Now
        currentMs = probe.Millisecond
        ' Busy-waits until the clock is within the first 20 ms of a second, so the first two plays
        ' start just after a second boundary.
        Do Until currentMs <= 20
            probe = Now
            currentMs = probe.Millisecond
        Loop

        firstStart = Now
        My.Computer.Audio.Play(Application.StartupPath & "\" & _alarmFile, AudioPlayMode.WaitToComplete)
        firstEnd = Now
        firstSpan = firstEnd.Subtract(firstStart)
        firstSeconds = firstSpan.Seconds
        firstMs = firstSpan.Milliseconds

        probe = Now
        currentMs = probe.Millisecond
        Do Until currentMs <= 20
            probe = Now
            currentMs = probe.Millisecond
        Loop

        secondStart = Now
        My.Computer.Audio.Play(Application.StartupPath & "\" & _alarmFile, AudioPlayMode.WaitToComplete)
        secondEnd = Now
        secondSpan = secondEnd.Subtract(secondStart)
        secondSeconds = secondSpan.Seconds
        secondMs = secondSpan.Milliseconds

        secondStart = Now
        My.Computer.Audio.Play(Application.StartupPath & "\" & _alarmFile, AudioPlayMode.WaitToComplete)
        secondEnd = Now
        thirdSpan = secondEnd.Subtract(secondStart)
        thirdSeconds = thirdSpan.Seconds
        thirdMs = thirdSpan.Milliseconds

        ' Milliseconds are not padded: 2 s 45 ms shows as "2.45", the same text as 2 s 450 ms.
        MsgBox(firstSeconds & "." & firstMs & "  " & secondSeconds & "." & secondMs & "  " & thirdSeconds & "." & thirdMs)

    End Sub

    ''' <summary>
    ''' Stops the run and keeps what is left, one second less, as the next duration: 2:30 left
    ''' becomes 2:29, and 2:00 becomes 1:59 by borrowing a minute when the seconds go below zero.
    ''' </summary>
    Private Sub StopButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StopButton.Click
        _running = False
        RunButton.Enabled = True
        StopButton.Enabled = False

        _alarmMinute = _minutesLeft
        _alarmSecond = _secondsLeft - 1
        If _alarmSecond < 0 Then
            _alarmSecond = _alarmSecond + 60
            _alarmMinute = _alarmMinute - 1
        End If

        ' The angles come from the deadline with milliseconds dropped, so the hands rest on whole
        ' seconds: remaining parts of 1 minute 30 seconds draw at 30 × 6 = 180 and 30 × 6 / 60 + 6
        ' = 9 degrees.
        Dim nowTime As DateTime
        nowTime = Now
        nowTime = DateAdd(DateInterval.Second, -1, nowTime)

        Dim remaining As System.TimeSpan

        remaining = _endTime.Subtract(nowTime)

        Dim hours As Integer
        Dim minutes As Integer
        Dim seconds As Integer
        Dim milliseconds As Integer
        hours = remaining.Hours
        minutes = remaining.Minutes
        seconds = remaining.Seconds
        milliseconds = remaining.Milliseconds * 0

        _secondAngle = (seconds + milliseconds / 1000 - 0) * 6
        _minuteAngle = (seconds + milliseconds / 1000 - 0) * 6 / 60 + (minutes - 0) * 6

    End Sub

    ''' <summary>
    ''' Fades out in 21 steps of 0.05 opacity, 25 ms apart, about half a second in total, then
    ''' closes the form and ends the process.
    ''' </summary>
    Private Sub ExitButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExitButton.Click
        ExitButton.Enabled = False
        ExitButton.Refresh()
        Threading.Thread.Sleep(500)

        Dim fade As Single
        For fade = 10 To 0 Step -0.5
            Opacity = fade / 10
            Threading.Thread.Sleep(25)
            ClockPicture.Refresh()
        Next

        Close()
        End
    End Sub

    Private Sub SizeButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SizeButton.Click
    End Sub

    ''' <summary>
    ''' The click's horizontal position picks one of four sizes, with each quarter of the button
    ''' width mapping to 128, 192, 256 or 320 pixels. Example: a button 120 wide clicked at 70 gives
    ''' Int(2.33) + 1 = 3, size 256.
    ''' </summary>
    Private Sub SizeButton_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles SizeButton.MouseDown
        Dim newSize, level As Integer
        Dim clickX As Integer = e.X

        level = Int(e.X / SizeButton.Width * 4) + 1
        If level <= 0 Then
            level = 1
        End If
        If level > 4 Then
            level = 4
        End If

        newSize = 64.0 * level
        Select Case level
            Case 1
                newSize = 128
            Case 2
                newSize = 192
            Case 3
                newSize = 256
            Case 4
                newSize = 320
        End Select

        ' Layers are rebuilt only when the size changes, because BuildHandImages chooses the
        ' number font from _clockSize.
        If newSize <> _clockSize Then
            _clockSize = newSize
            BuildDialImage()
            _dialImage = New Bitmap(ClockPicture.Width, ClockPicture.Height)
            Dim dialGraphics As Graphics = Graphics.FromImage(_dialImage)
            dialGraphics.DrawImage(_dialBase, 0, 0, _dialImage.Width, _dialImage.Height)
        End If

        ClockPicture.Width = newSize
        ClockPicture.Height = newSize
        ' _resizing makes Paint rebuild its cached label at the new font size even though the text
        ' is unchanged.
        _resizing = True
        ClockPicture.Refresh()
        _resizing = False
    End Sub

    ''' <summary>
    ''' The asterisk sound plays on every change, then the exclamation sound when turning on or a
    ''' second asterisk when turning off.
    ''' </summary>
    Private Sub AlwaysShowCheck_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AlwaysShowCheck.CheckedChanged
        _alwaysShowTime = AlwaysShowCheck.Checked
        My.Computer.Audio.PlaySystemSound(System.Media.SystemSounds.Asterisk)
        If _alwaysShowTime Then
            My.Computer.Audio.PlaySystemSound(System.Media.SystemSounds.Exclamation)
        Else
            My.Computer.Audio.PlaySystemSound(System.Media.SystemSounds.Asterisk)
        End If
    End Sub

    ''' <summary>
    ''' Makes sure the timer image and the timer sound exist before the dial is built, filling each
    ''' from the first source that works.
    ''' </summary>
    Private Sub PrepareDefaultFiles()
        If Not System.IO.Directory.Exists(StoragePaths.DragDropFolder) Then
            System.IO.Directory.CreateDirectory(StoragePaths.DragDropFolder)
        End If

        Dim sourcePath As String
        Dim pictureFiles As String()
        Dim fileIndex As Integer
        Dim candidate As Bitmap
        Dim ignored As Integer
        Dim fallbackGraphics As Graphics
        Dim lineX, ringRadius As Integer
        Dim sourceImage As Image
        Dim cropGraphics As Graphics
        Dim imageWidth, imageHeight, offsetX, cropRight, offsetY, cropBottom As Integer
        Dim musicFiles As String()
        Dim pass, musicIndex As Integer
        Dim fileLength As Long
        Dim waitStep, skipped As Integer

        ' Image sources in order: 画像.jpg in the startup folder; 画像.jpg and Sample3.png in 使用Files
        ' in the startup folder's parent; the first picture of at least 100×100 in the user's
        ' Pictures folder; then Sample2.png and Sample3.png. If all of these fail, a pattern is
        ' drawn.
        If Not System.IO.File.Exists(StoragePaths.TimerImagePath) Then
            sourcePath = Application.StartupPath & "\画像.jpg"
            ' When found here, the empty branch falls through to LoadImage below.
            If System.IO.File.Exists(sourcePath) Then
            Else
                sourcePath = Application.StartupPath
                sourcePath = System.IO.Path.GetDirectoryName(sourcePath) & "\使用Files\画像.jpg"
                If System.IO.File.Exists(sourcePath) Then
                    GoTo LoadImage
                End If

                sourcePath = Application.StartupPath
                sourcePath = System.IO.Path.GetDirectoryName(sourcePath) & "\使用Files\Sample3.png"
                If System.IO.File.Exists(sourcePath) Then
                    GoTo LoadImage
                End If

                pictureFiles = System.IO.Directory.GetFiles(System.Environment.GetFolderPath(Environment.SpecialFolder.MyPictures))
                For fileIndex = 0 To pictureFiles.Length - 1
                    Try
                        ' Leaving the Using block by GoTo still disposes the image, so the file is
                        ' not locked when LoadImage opens it again; files that fail to load or are
                        ' not bitmaps are skipped through the Catch.
                        Using loaded As Image = Image.FromFile(pictureFiles(fileIndex))
                            candidate = DirectCast(loaded, Bitmap)
                            If candidate.Width >= 100 And candidate.Height >= 100 Then
                                sourcePath = pictureFiles(fileIndex)
                                GoTo LoadImage
                            End If
                        End Using
                    Catch ex As Exception
                        ignored = 0
                    End Try
                Next

                sourcePath = Application.StartupPath
                sourcePath = System.IO.Path.GetDirectoryName(sourcePath) & "\使用Files\Sample2.png"
                If System.IO.File.Exists(sourcePath) Then
                    GoTo LoadImage
                End If

                sourcePath = Application.StartupPath
                sourcePath = System.IO.Path.GetDirectoryName(sourcePath) & "\使用Files\Sample3.png"
                If System.IO.File.Exists(sourcePath) Then
                    GoTo LoadImage
                End If

                ' Fallback face: a yellow square, a thick green circle, a blue fan of lines from
                ' above the top center, and rings in random colours every 20 pixels.
                _photoImage = New Bitmap(256, 256)
                fallbackGraphics = Graphics.FromImage(_photoImage)
                fallbackGraphics.FillRectangle(Brushes.Yellow, 0, 0, 256, 256)
                fallbackGraphics.DrawEllipse(New Pen(Color.Green, 40), 0, 0, 256, 256)
                For lineX = -2560 To 2560 Step 20
                    fallbackGraphics.DrawLine(New Pen(Color.Blue, 2), 128, -50, lineX, 256)
                Next
                For ringRadius = 0 To 120 Step 20
                    fallbackGraphics.DrawEllipse(New Pen(Color.FromArgb(255, Rnd(1) * 200, Rnd(1) * 200, Rnd(1) * 200), 5), 128 - ringRadius, 128 - ringRadius, ringRadius + ringRadius, ringRadius + ringRadius)
                Next
                GoTo SaveImage
            End If

LoadImage:
            sourceImage = Image.FromFile(System.IO.Path.GetFullPath(sourcePath)) ' GDI+ under Mono takes no path written with "\"
            imageWidth = sourceImage.Width
            imageHeight = sourceImage.Height
            ' The same centered square crop as in BuildDialImage.
            If imageWidth >= imageHeight Then
                '横の場合
                offsetX = (imageWidth - imageHeight) / 2
                offsetY = 0
                cropRight = offsetX + imageHeight
                cropBottom = imageHeight
                _photoImage = New Bitmap(imageHeight, imageHeight)
                cropGraphics = Graphics.FromImage(_photoImage)
                cropGraphics.FillRectangle(Brushes.White, 0, 0, imageWidth, imageHeight)
                cropGraphics.DrawImage(sourceImage, -offsetX, 0, imageWidth, imageHeight)
                sourceImage.Dispose()
            Else
                '縦とそこ以外の場合
                offsetY = (imageHeight - imageWidth) / 2
                offsetX = 0
                cropBottom = offsetY + imageWidth
                cropRight = imageWidth
                _photoImage = New Bitmap(imageWidth, imageWidth)
                cropGraphics = Graphics.FromImage(_photoImage)
                cropGraphics.FillRectangle(Brushes.White, 0, 0, imageWidth, imageHeight)
                cropGraphics.DrawImage(sourceImage, 0, -offsetY, imageWidth, imageHeight)
                sourceImage.Dispose()
            End If

SaveImage:
            ' The square is saved at its own size; BuildDialImage scales it to 256 when drawing.
            _photoImage.Save(StoragePaths.TimerImagePath)
        End If

        ' Sound sources in order: 効果音.wav in the startup folder, then in 使用Files in the startup
        ' folder's parent, then a .wav file anywhere under the user's Music folder.
        If Not System.IO.File.Exists(StoragePaths.TimerSoundPath) Then
            sourcePath = Application.StartupPath & "\効果音.wav"
            If System.IO.File.Exists(sourcePath) Then
            Else
                sourcePath = Application.StartupPath
                sourcePath = System.IO.Path.GetDirectoryName(sourcePath) & "\使用Files\効果音.wav"
                If System.IO.File.Exists(sourcePath) Then
                    GoTo CopySound
                End If

                musicFiles = System.IO.Directory.GetFiles(System.Environment.GetFolderPath(Environment.SpecialFolder.MyMusic), "*.wav", System.IO.SearchOption.AllDirectories)
                ' Three passes loosen the size limit: first 500,000 to 1,000,000 bytes, then at
                ' least 500,000, then any size. Error 1 raises an error that the Catch turns into
                ' a skip.
                For pass = 1 To 3
                    For musicIndex = 0 To musicFiles.Length - 1
                        Try
                            fileLength = FileLen(musicFiles(musicIndex))
                            If pass = 1 Then
                                If fileLength < 500000 Then
                                    Error 1
                                End If
                                If fileLength > 1000000 Then
                                    Error 1
                                End If
                            ElseIf pass = 2 Then
                                If fileLength < 500000 Then
                                    Error 1
                                End If
                            End If

                            ' Each candidate plays for about half a second; a file that Play
                            ' rejects throws and is skipped, so the first playable file is kept.
                            My.Computer.Audio.Play(musicFiles(musicIndex), AudioPlayMode.Background)
                            For waitStep = 1 To 10
                                Threading.Thread.Sleep(50)
                            Next
                            My.Computer.Audio.Stop()
                            sourcePath = musicFiles(musicIndex)
                        Catch ex As Exception
                            skipped = 0
                            Continue For
                        End Try
                        GoTo CopySound
                    Next
                Next
            End If

CopySound:
            ' If nothing was found, sourcePath still names the missing 使用Files copy and nothing is
            ' copied.
            If System.IO.File.Exists(sourcePath) Then
                FileCopy(sourcePath, StoragePaths.TimerSoundPath)
            End If
        End If
    End Sub

    Private Sub WidthButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles WidthButton.Click
    End Sub

    ''' <summary>
    ''' The four radios set TickTimer intervals of 16, 50, 100 and 500 ms; the choice takes effect
    ''' at the next RunButton_Click, where TickTimer.Interval is set.
    ''' </summary>
    Private Sub SuperSmoothRadio_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SuperSmoothRadio.CheckedChanged
        _refreshInterval = 16
    End Sub

    Private Sub SmoothRadio_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SmoothRadio.CheckedChanged
        _refreshInterval = 50
    End Sub

    Private Sub NormalRadio_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NormalRadio.CheckedChanged
        _refreshInterval = 100
    End Sub

    Private Sub CoarseRadio_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CoarseRadio.CheckedChanged
        _refreshInterval = 500
    End Sub

    ''' <summary>
    ''' _fontScale = 156.35416 / measured width of "■" at 80 points, so fonts multiplied by it keep
    ''' the same pixel width as at the reference width. A measured width of 187.625, 1.2 times
    ''' larger, gives a scale of about 0.833.
    ''' </summary>
    Private Sub MeasureFontScale()
        Dim markSize As SizeF
        Dim measureBitmap As Bitmap = New Bitmap(96, 96)
        Dim referenceWidth, scaledSize As Single
        Dim measureGraphics As Graphics = Graphics.FromImage(measureBitmap)
        markSize = measureGraphics.MeasureString("■", New Font(" ", 80))
        referenceWidth = 156.35416
        scaledSize = markSize.Width
        _fontScale = referenceWidth / scaledSize
        scaledSize = Control.DefaultFont.Size * _fontScale
    End Sub

    Private Sub InitializeBaseSize()
        _baseWidth = _initialWidth
        _baseHeight = _initialHeight
        _scaleFactor = 1
    End Sub

    ''' <summary>
    ''' Places every control at fixed coordinates meant for a 466×320 client area, all multiplied by
    ''' _scaleFactor, with font sizes also multiplied by _fontScale. At _scaleFactor 1.5 the client
    ''' area becomes 699×480 and ClockPicture becomes 384 pixels square.
    ''' </summary>
    Private Sub LayoutControls()
        ' While a layout is in progress, a nested call does nothing.
        If _layingOut Then
            Exit Sub
        End If
        _layingOut = True

        Dim controlFont As Font
        Me.ClientSize = New Size(_initialWidth * _scaleFactor, _initialHeight * _scaleFactor)
        controlFont = New Font(Control.DefaultFont.Name, 15 * _fontScale * _scaleFactor)

        ClockPicture.Location = New Point(0 * _scaleFactor, 0 * _scaleFactor)
        ClockPicture.Size = New Size(256 * _scaleFactor, 256 * _scaleFactor)

        AlarmPicker.Font = New Font("MS UI Gothic", 16 * _fontScale * _scaleFactor, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        AlarmPicker.Location = New Point(344 * _scaleFactor, 288 * _scaleFactor)
        AlarmPicker.Size = New Size(96 * _scaleFactor, 29 * _scaleFactor)

        StartButton.Location = New Point(344 * _scaleFactor, 256 * _scaleFactor)
        StartButton.Size = New Size(88 * _scaleFactor, 32 * _scaleFactor)
        StartButton.Font = controlFont

        EndSoundButton.Location = New Point(216 * _scaleFactor, 264 * _scaleFactor)
        EndSoundButton.Size = New Size(96 * _scaleFactor, 32 * _scaleFactor)
        EndSoundButton.Font = controlFont

        ImageButton.Font = New Font("MS UI Gothic", 15 * _fontScale * _scaleFactor, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        ImageButton.Location = New Point(0 * _scaleFactor, 0 * _scaleFactor)
        ImageButton.Size = New Size(120 * _scaleFactor, 40 * _scaleFactor)

        WidthButton.Location = New Point(288 * _scaleFactor, 200 * _scaleFactor)
        WidthButton.Size = New Size(40 * _scaleFactor, 72 * _scaleFactor)
        WidthButton.Font = controlFont

        ExitButton.Font = New Font("ＭＳ 明朝", 22 * _fontScale * _scaleFactor, FontStyle.Bold, GraphicsUnit.Point, CType(128, Byte))
        ExitButton.Location = New Point(80 * _scaleFactor, 0 * _scaleFactor)
        ExitButton.Size = New Size(40 * _scaleFactor, 40 * _scaleFactor)

        ' Initial place only; Paint, MouseDown and RunButton_Click later move StartPanel under the
        ' time label.
        StartPanel.Location = New Point(328 * _scaleFactor, 32 * _scaleFactor)
        StartPanel.Size = New Size(120 * _scaleFactor, 40 * _scaleFactor)

        RunButton.Font = New Font("ＭＳ 明朝", 22 * _fontScale * _scaleFactor, FontStyle.Bold, GraphicsUnit.Point, CType(128, Byte))
        RunButton.Location = New Point(0 * _scaleFactor, 0 * _scaleFactor)
        RunButton.Size = New Size(40 * _scaleFactor, 40 * _scaleFactor)

        StopButton.Font = New Font("ＭＳ ゴシック", 9 * _fontScale * _scaleFactor, FontStyle.Bold, GraphicsUnit.Point, CType(128, Byte))
        StopButton.Location = New Point(40 * _scaleFactor, 0 * _scaleFactor)
        StopButton.Size = New Size(40 * _scaleFactor, 40 * _scaleFactor)

        SizeButton.Font = New Font("MS UI Gothic", 16 * _fontScale * _scaleFactor, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        SizeButton.Location = New Point(328 * _scaleFactor, 80 * _scaleFactor)
        SizeButton.Size = New Size(120 * _scaleFactor, 32 * _scaleFactor)

        ButtonPanel.Location = New Point(328 * _scaleFactor, 112 * _scaleFactor)
        ButtonPanel.Size = New Size(136 * _scaleFactor, 192 * _scaleFactor)

        CoarseRadio.Location = New Point(8 * _scaleFactor, 112 * _scaleFactor)
        CoarseRadio.Size = New Size(63 * _scaleFactor, 24 * _scaleFactor)
        CoarseRadio.Font = controlFont

        NormalRadio.Location = New Point(8 * _scaleFactor, 88 * _scaleFactor)
        NormalRadio.Size = New Size(67 * _scaleFactor, 24 * _scaleFactor)
        NormalRadio.Font = controlFont

        SmoothRadio.Location = New Point(8 * _scaleFactor, 64 * _scaleFactor)
        SmoothRadio.Size = New Size(77 * _scaleFactor, 24 * _scaleFactor)
        SmoothRadio.Font = controlFont

        SuperSmoothRadio.Location = New Point(8 * _scaleFactor, 40 * _scaleFactor)
        SuperSmoothRadio.Size = New Size(97 * _scaleFactor, 24 * _scaleFactor)
        SuperSmoothRadio.Font = controlFont

        AlwaysShowCheck.Font = New Font("MS UI Gothic", 12 * _fontScale * _scaleFactor, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        AlwaysShowCheck.Location = New Point(320 * _scaleFactor, 8 * _scaleFactor)
        AlwaysShowCheck.Size = New Size(123 * _scaleFactor, 20 * _scaleFactor)

        SmoothPanel.Font = New Font("MS UI Gothic", 15 * _fontScale * _scaleFactor, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        SmoothPanel.Location = New Point(0 * _scaleFactor, 48 * _scaleFactor)
        SmoothPanel.Size = New Size(112 * _scaleFactor, 144 * _scaleFactor)

        TimeLabel.Font = New Font("MS UI Gothic", 15 * _fontScale * _scaleFactor, FontStyle.Bold, GraphicsUnit.Point, CType(128, Byte))
        TimeLabel.Location = New Point(8 * _scaleFactor, 8 * _scaleFactor)
        TimeLabel.Size = New Size(93 * _scaleFactor, 20 * _scaleFactor)

        _layingOut = False
    End Sub

    Public Enum SpeedLevel As Integer
        Level0 = 0
        Level1 = 1
        Level2 = 2
        Level3 = 3
        Level4 = 4
        Level5 = 5
    End Enum

    Public Enum DragTarget As Integer
        Hour = 0
        Minute = 1
        Second = 2
    End Enum

End Class
End Namespace

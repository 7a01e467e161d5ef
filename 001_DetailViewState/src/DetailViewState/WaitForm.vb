' Draws a scrolling diagonal-stripe busy indicator sized by a screen-dependent scale factor. Load
' measures a glyph to set SharedState.ScaleFactor and ListFont, lays out the controls, and renders
' a wide stripe bitmap from the laid-out StripeBox. AnimationTimer repaints StripeBox, and each
' paint draws the bitmap at a slowly advancing offset.
Namespace DetailViewState
Public Class WaitForm
    Dim _stripeImage As Bitmap
    Dim _stripeColors() As Color = {Color.Black, Color.White, _
                          Color.Red, Color.Blue, _
                          Color.Yellow, Color.Lime, _
                          Color.Purple, Color.Cyan}
    Dim _isLayouting As Boolean = False
    ''' <summary>
    ''' This multiplies the base layout, which is read only during Load. It must be set before the
    ''' form loads.
    ''' </summary>
    Public _scale As Single = 1.0F

    Private Sub WaitForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) _
            Handles MyBase.Load

        ' Order matters: ScaleFactor must exist before the layout uses it, and the stripe bitmap
        ' is sized from the laid-out StripeBox.
        Call CalculateFontRatio()
        Call ApplyScaledLayout()

        Call CreateStripeImage()
    End Sub

    Private Sub PrepareLoadingDisplay()

        ' This Static flag is kept per form instance. It lets the box grow only once, however
        ' often StopSpinner is called.
        Static isPrepared As Boolean = False

        Dim c As Integer

        If isPrepared = True Then Exit Sub
        isPrepared = True

        ' With c at 2, left and top move back by 2 and width and height gain 4, so the box grows 2
        ' pixels on every side.
        c = 2
        StripeBox.Left = StripeBox.Left - 1 * c
        StripeBox.Top = StripeBox.Top - 1 * c
        StripeBox.Width = StripeBox.Width + 2 * c
        StripeBox.Height = StripeBox.Height + 2 * c
        StatusLabel.Text = "読込中"
        StatusLabel.Refresh()

    End Sub

    Private Sub CreateStripeImage()
        Dim colorIndex As Integer
        Dim j As Integer

        Dim stripeColor As Color

        ' For a 248 by 48 box, the bitmap is 748 by 52: three widths plus 4, and the height plus
        ' 4.
        _stripeImage = New Bitmap(StripeBox.Width * 3 + 1 * 4, StripeBox.Height + 1 * 4)

        Dim g As Graphics = Graphics.FromImage(_stripeImage)
        Dim stripeHeight As Integer
        Dim repeatWidth As Integer

        stripeHeight = StripeBox.Height + 1 * 4
        repeatWidth = StripeBox.Width + 1 * 4

        ' 2 px pen at a step of 2 leaves no gaps. Each colour is drawn four times, repeatWidth
        ' apart, across the bitmap.
        For j = -stripeHeight To StripeBox.Width * 1 Step 2
            ' Assigning Rnd()*12 to an Integer rounds it to a value from 0 to 12, and values above
            ' 7 drop by 7. The index therefore stays within the eight colours, with indices 1 to 5
            ' picked more often. For example, 11.6 rounds to 12 and becomes 5, which is lime.
            colorIndex = Rnd() * 12       'RND
            If colorIndex > 7 Then
                colorIndex = colorIndex - 7
            End If
            stripeColor = _stripeColors(colorIndex)
            Using p As New Pen(stripeColor, 2)
                g.DrawLine(p, j - repeatWidth, 0, j + stripeHeight - repeatWidth, stripeHeight)
                g.DrawLine(p, j, 0, j + stripeHeight, stripeHeight)
                g.DrawLine(p, j + repeatWidth, 0, j + stripeHeight + repeatWidth, stripeHeight)
                g.DrawLine(p, j + repeatWidth * 2, 0, j + stripeHeight + repeatWidth * 2, stripeHeight)
            End Using
        Next
        g.Dispose()

        StripeBox.Image = _stripeImage.Clone

    End Sub

    Private Sub AnimationTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) _
                 Handles AnimationTimer.Tick
        StripeBox.Refresh()
    End Sub

    Private Sub StripeBox_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) _
    Handles StripeBox.Paint

        Static frameCount As Integer = 0

        Dim boxWidth As Integer

        ' frameCount cycles from 0 to 3. offsetX therefore advances one pixel every fourth paint
        ' and wraps to 0 once it reaches the box width.
        frameCount = (frameCount + 1) Mod 4
        boxWidth = StripeBox.Width
        ' This takes the box width only on the first paint of this instance. Later paints keep the
        ' accumulated value.
        Static offsetX As Integer = -boxWidth

        If frameCount = 0 Then
            offsetX = offsetX + 1
            If offsetX >= StripeBox.Width * 1 Then
                offsetX = 0
            End If
        End If
        e.Graphics.DrawImage(_stripeImage, offsetX - boxWidth, 0, _stripeImage.Width, _stripeImage.Height)
        e.Graphics.DrawString(CStr(offsetX), Windows.Forms.Control.DefaultFont, Brushes.Red, 5, 5)
    End Sub

    Public Sub StopSpinner()

        PrepareLoadingDisplay()

        StripeBox.Image = New Bitmap(1, 1)
        StripeBox.Refresh()

    End Sub

    Private Sub CalculateFontRatio()
        Dim measureBitmap As Bitmap
        Dim g As Graphics
        Dim markSize As SizeF
        Dim fontSize As Single
        Dim referenceWidth As Single

        measureBitmap = New Bitmap(96, 96)
        g = Graphics.FromImage(measureBitmap)
        ' ScaleFactor is referenceWidth divided by this system's measured glyph width.
        ' ListFont scales the default font by it: 9pt at 0.9 gives 8.1pt.
        Using measureFont As New Font(" ", 80)
            markSize = g.MeasureString("■", measureFont)
        End Using
        g.Dispose()
        measureBitmap.Dispose()
        referenceWidth = 156.35416
        fontSize = markSize.Width
        SharedState.ScaleFactor = referenceWidth / fontSize
        fontSize = Windows.Forms.Control.DefaultFont.Size * SharedState.ScaleFactor
        SharedState.ListFont = New Font(Windows.Forms.Control.DefaultFont.Name, fontSize)

    End Sub

    Private Sub ApplyScaledLayout()

        If _isLayouting = True Then Exit Sub
        _isLayouting = True

        ' At _scale 1.5 the client area becomes 426 by 93. The label and StripeBox below both get
        ' position 24,12 and size 372 by 72, so they overlap exactly.
        ClientSize = New Size(CInt(284.0F * _scale), CInt(62.0F * _scale))

        StatusLabel.Font = New Font("MS UI Gothic", 20 * SharedState.ScaleFactor * _scale, FontStyle.Regular, GraphicsUnit.Point, CType((128), Byte))
        Me.StatusLabel.Location = New System.Drawing.Point(CInt((16 * _scale)), CInt((8 * _scale)))
        Me.StatusLabel.Size = New System.Drawing.Size(CInt((248 * _scale)), CInt((48 * _scale)))

        Me.StripeBox.Location = New System.Drawing.Point(CInt((16 * _scale)), CInt((8 * _scale)))
        Me.StripeBox.Size = New System.Drawing.Size(CInt((248 * _scale)), CInt((48 * _scale)))

        _isLayouting = False

    End Sub

End Class
End Namespace

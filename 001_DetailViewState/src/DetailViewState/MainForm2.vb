' Keeps a window's client area locked to the ratio in _aspectWidth and _aspectHeight, and marks
' the main form's image window as disabled from load until close. Load sizes the window once from
' its current client size. ResizeBegin records the size at the start of a drag, and each Resize
' compares the new size against it to decide whether width or height drives the result. ResizeEnd
' runs the same calculation once more.
Namespace DetailViewState
Public Class MainForm2

    Dim _widthMargin As Integer
    Dim _heightMargin As Integer

    Dim _isLoading As Boolean = True

    Dim _pictureWidth As Integer
    Dim _pictureHeight As Integer
    Public _baseWidth As Integer
    Public _baseHeight As Integer

    Dim _isSizeRecorded As Boolean = False
    Dim _isShrunk As Boolean = False

    Dim _originalWidth As Integer = Width              ' 画面の元の横幅
    Dim _originalHeight As Integer = Height            ' 画面の元の縦幅

    Public _aspectWidth As Integer
    Public _aspectHeight As Integer

    ''' <summary>
    ''' This is the client size that changes are measured against. It is set in Load and at the
    ''' start of each user resize.
    ''' </summary>
    Dim _lastClientWidth As Integer
    Dim _lastClientHeight As Integer

    Private Sub MainForm2_FormClosed(ByVal sender As System.Object, ByVal e As _
                  System.Windows.Forms.FormClosedEventArgs) _
               Handles Me.FormClosed

        My.Forms.MainForm._isImageWindowDisabled = False

    End Sub

    Private Sub MainForm2_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) _
                  Handles MyBase.Load

        My.Forms.MainForm._isImageWindowDisabled = True
        _widthMargin = Me.Width - Me.ImageBox.Width
        _heightMargin = Me.Height - Me.ImageBox.Height

        Me._baseWidth = 200
        Me._baseHeight = 100
        Me._pictureHeight = 256
        Me._pictureWidth = 256

        _isLoading = False
        _lastClientWidth = ClientSize.Width
        _lastClientHeight = ClientSize.Height

        ' The larger side of the ratio keeps the current client dimension, and the other side is
        ' scaled from it: 4:3 with a 400-pixel client width gives 400 by 300. Both aspect values
        ' must be above zero, because a zero divisor gives NaN or infinity, which an Integer
        ' cannot hold.
        If _aspectWidth >= _aspectHeight Then
            _lastClientWidth = _aspectWidth / _aspectWidth * ClientSize.Width
            _lastClientHeight = _aspectHeight / _aspectWidth * ClientSize.Width
        Else
            _lastClientWidth = _aspectWidth / _aspectHeight * ClientSize.Height
            _lastClientHeight = _aspectHeight / _aspectHeight * ClientSize.Height
        End If

        ' ImageBox fills the whole client area. Setting ClientSize already raises Resize here,
        ' because _isLoading was cleared above.
        ImageBox.Size = New Size(_lastClientWidth, _lastClientHeight)
        ClientSize = New Size(_lastClientWidth, _lastClientHeight)

    End Sub
    Private Sub RestoreSizeTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) _
                 Handles RestoreSizeTimer.Tick
        If Me._isShrunk = True Then
            Size = New Size(_originalWidth, _originalHeight)
            System.Threading.Thread.Sleep(100)

            Me._isSizeRecorded = False
            Me._isShrunk = False
        End If
    End Sub

    Private Sub MainForm2_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) _
                  Handles MyBase.Resize

        Dim widthChange As Integer

        ' This Static flag keeps its value between calls. Setting ClientSize below raises Resize
        ' again, and the flag makes that nested call return at once.
        Static isResizing As Boolean
        Dim newWidth As Integer
        Dim newHeight As Integer

        Dim heightChange As Integer
        Dim clientWidth As Integer
        Dim clientHeight As Integer

        If _isLoading = True Then Return         '読込中?

        If isResizing = True Then Return
        isResizing = True

        clientWidth = ClientSize.Width
        clientHeight = ClientSize.Height
        widthChange = Math.Abs(clientWidth - _lastClientWidth)
        heightChange = Math.Abs(clientHeight - _lastClientHeight)
        ' The dimension that moved further from the recorded size wins. For 4:3 from 400 by 300, a
        ' drag to 500 by 310 changes width by 100 and height by 10, so the result is 500 by 375.
        If widthChange >= heightChange Then
            newWidth = _aspectWidth / _aspectWidth * clientWidth
            newHeight = _aspectHeight / _aspectWidth * clientWidth
        Else
            newWidth = _aspectWidth / _aspectHeight * clientHeight
            newHeight = _aspectHeight / _aspectHeight * clientHeight
        End If

        ImageBox.Size = New Size(newWidth, newHeight)
        ClientSize = New Size(newWidth, newHeight)
        isResizing = False
    End Sub
    Private Sub MainForm2_ResizeBegin(ByVal sender As System.Object, ByVal e As System.EventArgs) _
                 Handles Me.ResizeBegin
        If _isLoading = True Then Return
        _lastClientWidth = ClientSize.Width
        _lastClientHeight = ClientSize.Height
    End Sub
    Private Sub MainForm2_ResizeEnd(ByVal sender As System.Object, ByVal e As System.EventArgs) _
                  Handles Me.ResizeEnd
        If _isLoading = True Then Return
        MainForm2_Resize(sender, e)
    End Sub

End Class
End Namespace

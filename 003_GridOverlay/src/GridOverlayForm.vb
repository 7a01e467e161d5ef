' Shows the grid as a click-through layered window. CreateParams adds WS_EX_LAYERED and
' WS_EX_TRANSPARENT, so the window is drawn only through UpdateLayeredWindow and lets mouse input
' pass through. Each RefreshTimer tick passes AppState.GridBitmap to SetLayeredBitmap. That method
' selects the bitmap into a GDI memory DC and blends it using per-pixel alpha together with
' GridOpacity. Ticks do nothing while StartupCheckForm is in the Normal window state or while
' IsPaused is set.
Imports System.Runtime.InteropServices
Partial Public Class GridOverlayForm
    Public Declare Auto Function GetDC Lib "user32.dll" (ByVal hWnd As IntPtr) As IntPtr
    Public Declare Auto Function CreateCompatibleDC Lib "gdi32.dll" (ByVal hDC As IntPtr) As IntPtr
    Public Declare Auto Function SelectObject Lib "gdi32.dll" (ByVal hDC As IntPtr, ByVal hGdiObj As IntPtr) As IntPtr
    Public Declare Auto Function ReleaseDC Lib "user32.dll" (ByVal hWnd As IntPtr, ByVal hDC As IntPtr) As Integer
    Public Declare Auto Function DeleteObject Lib "gdi32.dll" (ByVal hGdiObj As IntPtr) As Integer
    Public Declare Auto Function DeleteDC Lib "gdi32.dll" (ByVal hDC As IntPtr) As Integer
    Public Declare Auto Function UpdateLayeredWindow Lib "user32.dll" (ByVal hwnd As IntPtr, ByVal hdcDst As IntPtr, <[In]()> ByRef pptDst As Point, <[In]()> ByRef psize As Size, ByVal hdcSrc As IntPtr, <[In]()> ByRef pptSrc As Point, ByVal _
     crKey As Integer, <[In]()> ByRef pblend As LayeredWindowBlend, ByVal dwFlags As Integer) As Integer
    Public Const UpdateLayeredAlpha As Integer = &H2
    Public Const BlendOpOver As Byte = &H0
    Public Const BlendAlphaFormat As Byte = &H1

    ''' <summary>
    ''' Replaces the whole window image with bmp and resizes the form to match. Per-pixel alpha is
    ''' scaled by GridOpacity, which must be 0 to 255 or CByte throws; 200 gives about 78%.
    ''' </summary>
    Public Sub SetLayeredBitmap(ByVal bmp As Bitmap)
        Dim screenDC As IntPtr = IntPtr.Zero
        Dim memDC As IntPtr = IntPtr.Zero
        Dim hBitmap As IntPtr = IntPtr.Zero
        Dim oldBmp As IntPtr = IntPtr.Zero
        Try
            screenDC = GetDC(IntPtr.Zero)   'デスクトップのデバイス・コンテキストを得る
            memDC = CreateCompatibleDC(screenDC)    'デバイス・コンテキストを作成
            ' GetHbitmap returns a new GDI bitmap that this method owns, and it is deleted in
            ' Finally.
            hBitmap = bmp.GetHbitmap(Color.FromArgb(0))   'ビットマップのハンドルを得る
            ' The previous selection is kept so it can be selected back before DeleteObject,
            ' because a bitmap still selected into a DC should not be deleted.
            oldBmp = SelectObject(memDC, hBitmap)  'デバイス・コンテキストにビットマップを選択
            'フォームの不透明度を制御する値
            Dim BlendF As New LayeredWindowBlend With {.BlendOp = BlendOpOver, .BlendFlags = 0, .SourceConstantAlpha = CByte(GridOpacity), .AlphaFormat = BlendAlphaFormat}
            ' The size is set first so the psize argument matches the bitmap. The current Left and
            ' Top are passed, so only the image and size change.
            Me.Size = New Size(bmp.Width, bmp.Height)
            ' ULW_ALPHA makes the call use BlendF, and crKey 0 is ignored. Failure return values
            ' are not checked.
            UpdateLayeredWindow(Me.Handle, screenDC, New Point(Me.Left, Me.Top), New Size(Me.Width, Me.Height), memDC, New Point(0, 0), 0, BlendF, UpdateLayeredAlpha)
        Catch ex As TypeLoadException
            ' Bridge (README): no user32/gdi32 off Windows; GridPictureBox already shows the grid.
        Finally
            ' Each handle is released only if it was obtained, so a failure partway through frees
            ' just what exists. The selection is restored before the bitmap is deleted, and the DC
            ' is deleted last.
            If screenDC = IntPtr.Zero = False Then
                ReleaseDC(IntPtr.Zero, screenDC)    'デスクトップデバイスコンテキストの解放
            End If
            If hBitmap = IntPtr.Zero = False Then
                SelectObject(memDC, oldBmp) 'デバイス・コンテキストで使用済みのアイテムを解放
                DeleteObject(hBitmap)   'GDIアイテムの解放
            End If
            If memDC = IntPtr.Zero = False Then
                DeleteDC(memDC) 'デバイス・コンテキストの解放
            End If
        End Try
    End Sub
    Protected Overrides ReadOnly Property CreateParams() As CreateParams
        Get
            Dim param As CreateParams = MyBase.CreateParams
            param.ExStyle = (param.ExStyle Or &H80000)   'レイヤードウィンドウに・・。
            param.ExStyle = (param.ExStyle Or &H20)  '透過になる。
            ' On a bordered form, the masks clear WS_BORDER, WS_DLGFRAME and WS_THICKFRAME, so no
            ' frame or sizing edge remains around the layered image.
            If Not FormBorderStyle = Windows.Forms.FormBorderStyle.None Then
                param.Style = (param.Style And &HFF7FFFFF)
                param.Style = (param.Style And &HFFBFFFFF)
                param.Style = (param.Style And &HFFFBFFFF)
            End If
            Return param
        End Get
    End Property
    ''' <summary>
    ''' Pack 1 with four Byte fields gives the 4-byte layout of the native BLENDFUNCTION, which is
    ''' passed by reference.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1)> _
    Public Structure LayeredWindowBlend
        Public BlendOp As Byte  '元画像に加算されるアルファブレンドについて元画素の値に対する倍率を指定する。
        Public BlendFlags As Byte   'ゼロでなければならない。
        Public SourceConstantAlpha As Byte  '0～255までの値で画素に対する一定の透明度を指定する。
        Public AlphaFormat As Byte  '背景画像でないなら0を指定する。
    End Structure
    Private Sub Form方眼紙_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RefreshTimer.Tick
        If StartupCheckForm.WindowState = FormWindowState.Normal Then Exit Sub
        If IsPaused = True Then Exit Sub
        ' TopMost is set again on every tick so the grid stays above windows that came forward
        ' since the last tick.
        GridForm.TopMost = True
        If WindowsVersion = "XP" Then
            ' The timer is stopped before the modal MsgBox so that further ticks cannot stack more
            ' boxes before End terminates the process.
            Me.RefreshTimer.Enabled = False
            MsgBox("このソフトはXPでは使用できません")
            End
        End If
        SetLayeredBitmap(GridBitmap)
    End Sub
End Class

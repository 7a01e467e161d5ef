Imports System.Runtime.InteropServices

''' <summary>
''' Layered overlay window. What it shows comes from UpdateLayeredWindow with
''' AppState.CurrentBitmap, not from normal painting of its controls.
''' </summary>
Public Class TransparentForm
    Public Const StateOn As Byte = 1
    Public Const StateOff As Byte = 0
    Public Const UlwAlpha As Integer = 2
    ''' <summary>
    ''' Read only inside CreateParams, which Windows Forms applies when the window handle is
    ''' created. Changing it later does not by itself alter an existing window.
    ''' </summary>
    Public ClickThrough As Boolean = True

    Public Declare Auto Function GetDC Lib "user32.dll" (ByVal hWnd As IntPtr) As IntPtr
    Public Declare Auto Function CreateCompatibleDC Lib "gdi32.dll" (ByVal hdc As IntPtr) As IntPtr
    Public Declare Auto Function SelectObject Lib "gdi32.dll" (ByVal hdc As IntPtr, ByVal hObject As IntPtr) As IntPtr
    Public Declare Auto Function ReleaseDC Lib "user32.dll" (ByVal hWnd As IntPtr, ByVal hdc As IntPtr) As Integer
    Public Declare Auto Function DeleteObject Lib "gdi32.dll" (ByVal hObject As IntPtr) As Integer
    Public Declare Auto Function DeleteDC Lib "gdi32.dll" (ByVal hdc As IntPtr) As Integer
    Public Declare Auto Function UpdateLayeredWindow Lib "user32.dll" (ByVal hWnd As IntPtr, ByVal hdcDst As IntPtr, <[In]()> ByRef pptDst As Point, <[In]()> ByRef psize As Size, ByVal hdcSrc As IntPtr, <[In]()> ByRef pptSrc As Point, ByVal crKey As Integer, <[In]()> ByRef pblend As BlendFunction, ByVal dwFlags As Integer) As Integer

    ''' <summary>
    ''' AppState.CurrentBitmap must be set before the form loads. With Nothing, SetBitmap throws
    ''' after the screen DC is taken, and its Finally still releases that DC.
    ''' </summary>
    Private Sub Form透明_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        SetBitmap(AppState.CurrentBitmap)
    End Sub


    ''' <summary>
    ''' 透過画像情報と位置サイズ情報を与える
    ''' </summary>
    ''' <param name="bmp">変換元のビットマップ</param>
    ''' <remarks></remarks>
    Public Sub SetBitmap(ByVal bmp As Bitmap)
        Dim hDC As IntPtr = IntPtr.Zero
        Dim mDC As IntPtr = IntPtr.Zero
        Dim HBitmap As IntPtr = IntPtr.Zero
        Dim hOldBitmap As IntPtr = IntPtr.Zero
        Try
            '画面のデバイスコンテキストを取得
            hDC = GetDC(IntPtr.Zero)
            'ビットマップをGDIに渡すためのメモリーデバイスコンテキストを作成
            mDC = CreateCompatibleDC(hDC)
            'BitmapをGDI形式に変換
            HBitmap = bmp.GetHbitmap(Color.FromArgb(0))

            'メモリーデバイスコンテキストに関連付ける
            '  元のビットマップを表すオブジェクトを取得
            hOldBitmap = SelectObject(mDC, HBitmap)
            '変数aを宣言
            Dim Location As Point
            Dim Size As Size
            Dim a As BlendFunction
            '元のビットマに透明度も指定
            a.BlendOp = 0 'AC_SRC_OVER
            a.BlendFlags = 0
            ' OverlayAlpha must be 0 to 255 or CByte throws OverflowException. It scales each
            ' pixel's own alpha, so 128 gives about 50% (128/255).
            a.SourceConstantAlpha = CByte(AppState.OverlayAlpha)
            a.AlphaFormat = 1   'AC_SRC_ALPHA
            ' Resize to the bitmap first so the size passed below equals the bitmap's. For
            ' example, an 800×600 bitmap gives an 800×600 window.
            Me.Size = New Size(bmp.Width, bmp.Height)
            ' The screen position comes from AppState.WorkAreaLeft/WorkAreaTop, not from the form's
            ' own Left/Top.
            Location = New Point(AppState.WorkAreaLeft, AppState.WorkAreaTop)
            Size = New Size(Me.Width, Me.Height)
            Dim b As Point
            b = New Point(0, 0)
            ' UlwAlpha makes Windows use the blend structure instead of color key 0. It works
            ' only because CreateParams adds the layered style.
            UpdateLayeredWindow(Me.Handle, hDC, Location, Size, mDC, b, 0, a, UlwAlpha)
        Catch ex As TypeLoadException
            ' Bridge (README): no user32/gdi32 off Windows; the overlay stays blank here.

        Finally
            If hDC <> IntPtr.Zero Then
                '取得した画面のデバイスコンテキストを解放 
                ReleaseDC(IntPtr.Zero, hDC)
            End If
            ' Restore the old object and delete the bitmap before DeleteDC removes the memory
            ' DC that holds it.
            If HBitmap <> IntPtr.Zero Then
                'オブジェクトをもとに戻す
                SelectObject(mDC, hOldBitmap)
                'GDI形式のビットマップを解放
                DeleteObject(HBitmap)
            End If
            If mDC <> IntPtr.Zero Then
                'メモリーデバイスコンテキストを解放
                DeleteDC(mDC)
            End If
        End Try
        '余分にあるキャプチャを消すため（理由不明だが）
        bmp = New Bitmap(10, 10)
        bmp.Dispose()

    End Sub

    ''' <summary>
    ''' Call this after changing CurrentBitmap, OverlayAlpha or WorkAreaLeft/WorkAreaTop. The window is
    ''' redrawn only through SetBitmap.
    ''' </summary>
    Public Sub RedrawFromImage()
        SetBitmap(AppState.CurrentBitmap)
    End Sub

    '自分の透過情報構造体
    <StructLayout(LayoutKind.Sequential, Pack:=1)> _
    Public Structure BlendFunction
        ''' <summary>
        ''' Four single bytes in exactly this order with Pack 1, matching the native
        ''' BLENDFUNCTION layout.
        ''' </summary>
        Public BlendOp As Byte
        Public BlendFlags As Byte
        Public SourceConstantAlpha As Byte
        Public AlphaFormat As Byte
    End Structure

#Region "ＰＩオーバーライド"
    ''' <summary>
    ''' &amp;H80000 is WS_EX_LAYERED, which UpdateLayeredWindow needs. &amp;H20 is
    ''' WS_EX_TRANSPARENT, which lets mouse clicks fall through to windows below.
    ''' </summary>
    Protected Overrides ReadOnly Property CreateParams() As CreateParams
        Get
            Dim cp As CreateParams = MyBase.CreateParams

            '「ウィンドウの形を調整できるようにする」
            cp.ExStyle = cp.ExStyle Or &H80000
            'クリックを透過させる場合はビットパターンを登録
            If ClickThrough = True Then
                cp.ExStyle = cp.ExStyle Or &H20
            Else
                cp.ExStyle = cp.ExStyle And Not &H20
            End If

            '現在のウィンドウをNoneにしていない場合、下記３個を表示させないビットパターンを登録
            If Me.FormBorderStyle <> System.Windows.Forms.FormBorderStyle.None Then
                ' The designer sets FormBorderStyle to None, so these lines run only if that
                ' setting is changed.
                cp.Style = cp.Style And Not &H800000              'タイトルバーを表示しない
                cp.Style = cp.Style And Not &H400000              'ボーダーを表示しない
                cp.Style = cp.Style And Not &H40000              'サイズ枠を表示しない
            End If


            Return cp

        End Get
    End Property

#End Region

End Class

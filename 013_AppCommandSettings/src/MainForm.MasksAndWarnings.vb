' Draws the mask cell overlay on the preview, reloads the mask image, inverts bitmaps, keeps two
' opacity controls in step, warns about long path text and checks the startup folder. Every
' handler reads or writes the shared ViewerOptions object. The opacity and enable handlers then
' call BuildCommandOptions so the command options follow each change. The mask checkbox shows a
' modal MaskTrayForm, deletes the cached MaskAllPos.png, resets _maskBitmap and then calls
' BuildThumbnailSheet, in that order.
Imports System.IO
Imports System.Drawing.Imaging


Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

#Region "フレームマスク"
    ''' <summary>
    ''' Cell is picked from MaskNumber on a five-column grid. MaskNumber 7 gives column 2, row 1.
    ''' IsMaskInverted moves it two rows down, to row 3. With a 200-pixel-wide picture each cell is 40,
    ''' so x is 80.
    ''' </summary>
    Private Sub OnPaintGrid(ByVal 送り手 As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PreviewPicture.Paint
        If ViewerOptions.IsMaskOn = False Then Exit Sub

        Const 長辺の数 = 5
        Dim 幅コマ数, 高さコマ数 As Integer
        幅コマ数 = ViewerOptions.MaskNumber Mod 長辺の数
        高さコマ数 = Int(ViewerOptions.MaskNumber / 長辺の数)
        If ViewerOptions.IsMaskInverted Then
            高さコマ数 = 高さコマ数 + 2
        End If
        ' The side comes from the width alone, so cells are square and the picture height plays no
        ' part.
        Dim 矩形の1辺の長さ As Single = PreviewPicture.Width / 長辺の数
        ' Assigning Single to Integer rounds. With a width of 203 the side is 40.6, and column 2
        ' gives 81.2, so x is 81.
        Dim 幅座標, 高さ座標 As Integer
        幅座標 = 幅コマ数 * 矩形の1辺の長さ
        高さ座標 = 高さコマ数 * 矩形の1辺の長さ

        e.Graphics.DrawRectangle(System.Drawing.Pens.Red, 幅座標, 高さ座標, 矩形の1辺の長さ - 1, 矩形の1辺の長さ - 1)

        Dim rect As SolidBrush
        ' An alpha of 50 out of 255 gives a faint red tint that leaves the preview visible
        ' underneath.
        rect = New SolidBrush(Color.FromArgb(50, 255, 0, 0))
        e.Graphics.FillRectangle(rect, 幅座標, 高さ座標, 矩形の1辺の長さ, 矩形の1辺の長さ)
        rect.Dispose()

        ' The white line is inset one pixel inside the black border. For a side of 40 at x 0,
        ' black spans 0 to 39 and white spans 1 to 38.
        e.Graphics.DrawRectangle(System.Drawing.Pens.White, 幅座標 + 1, 高さ座標 + 1, 矩形の1辺の長さ - 3, 矩形の1辺の長さ - 3)
        e.Graphics.DrawRectangle(System.Drawing.Pens.Black, 幅座標, 高さ座標, 矩形の1辺の長さ - 1, 矩形の1辺の長さ - 1)

    End Sub
#End Region


#Region "マスク"
    Private Sub OnMaskClicked(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClockCheck.CheckedChanged
        ' CheckedChanged also fires when this code unchecks the box, and this early exit stops
        ' that from re-entering the reload.
        If ClockCheck.Checked = False Then Exit Sub

        Dim strNew As String = "マスク画像を読み込みますか"
        Dim ans1 As MsgBoxResult
        ans1 = MsgBox(strNew, MsgBoxStyle.YesNo)
        If ans1 = vbNo Then
            ClockCheck.Checked = False
            Exit Sub
        End If


        ' The main form stays hidden while the modal dialog is open and is shown again once it
        ' closes.
        Me.Hide()
        Dim dlg2 As New MaskTrayForm
        dlg2.ShowDialog()
        dlg2.Dispose()
        Me.Show()


        Dim サブフォルダの場所, 削除するPNGファイル名 As String
        サブフォルダの場所 = ViewerOptions.StoragePrefix
        削除するPNGファイル名 = サブフォルダの場所 & "\MaskAllPos.png"
        ' File.Delete raises no error when the file is absent, so a missing cache file is
        ' harmless.
        File.Delete(削除するPNGファイル名)



        ' A 1x1 placeholder replaces the previous mask before the sheet is rebuilt.
        _maskBitmap = New Bitmap(1, 1)
        BuildThumbnailSheet()
        ' Unchecking makes the box act like a push button. The resulting event ends at the check
        ' at the top of the handler.
        ClockCheck.Checked = False
        Exit Sub
    End Sub
#End Region

#Region " 色反転 "
    ''' <summary>
    ''' The buffer length is width × height × 4, so the bitmap must use 4 bytes per pixel with no
    ''' row padding. The bitmap is changed in place.
    ''' </summary>
    Public Sub InvertBitmap(ByRef cl_img As Drawing.Bitmap)

        Dim aw_img As Drawing.Imaging.BitmapData
        Dim rect As Rectangle = New Rectangle(0, 0, cl_img.Width, cl_img.Height)
        aw_img = cl_img.LockBits(rect, Imaging.ImageLockMode.ReadWrite, cl_img.PixelFormat)
        Dim ptr As IntPtr = aw_img.Scan0

        Dim al_len As Integer = cl_img.Width * cl_img.Height * 4
        Dim bt_img(al_len - 1) As Byte
        Runtime.InteropServices.Marshal.Copy(ptr, bt_img, 0, al_len)

        ' Byte 0 of each pixel is inverted and copied into bytes 0 to 2, and byte 3 is left alone.
        ' In 32bpp ARGB this gives a gray built from inverted blue: blue 30, green 100, red 200
        ' all become 225.
        For ix As Integer = 0 To bt_img.Length - 1 Step 4
            Dim int_a As Integer = 255 - bt_img(ix)
            bt_img(ix) = CType(int_a, Byte)
            bt_img(ix + 1) = CType(int_a, Byte)
            bt_img(ix + 2) = CType(int_a, Byte)
        Next
        Runtime.InteropServices.Marshal.Copy(bt_img, 0, ptr, al_len)
        cl_img.UnlockBits(aw_img)

    End Sub
#End Region

#Region " 透明度 "
    Private Sub OnOpacityScrolled(ByVal 送り手 As System.Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles ScaleScrollBar.Scroll
        ' Setting TextOpacityBox.Value raises its ValueChanged handler, which updates the label
        ' and runs BuildCommandOptions a second time.
        ViewerOptions.MaskMinOpacity = ScaleScrollBar.Value
        TextOpacityBox.Value = ViewerOptions.MaskMinOpacity
        BuildCommandOptions()
    End Sub

    Private Sub OnOpacityChanged(ByVal 送り手 As System.Object, ByVal e As System.EventArgs) Handles TextOpacityBox.ValueChanged
        ViewerOptions.MaskMinOpacity = Convert.ToInt32(TextOpacityBox.Value)
        ' Setting a scrollbar value in code does not raise Scroll, so the two handlers do not
        ' loop.
        ScaleScrollBar.Value = ViewerOptions.MaskMinOpacity
        OpacityLabel.Text = "低透 " & ViewerOptions.MaskMinOpacity & "%"
        BuildCommandOptions()
    End Sub

    Private Sub OnEnableToggled(ByVal 送り手 As System.Object, ByVal e As System.EventArgs) Handles FullScreenCheck.CheckedChanged
        ViewerOptions.IsMaskMinOpacityOn = FullScreenCheck.Checked
        ' The opacity controls are usable only when both the mask and the minimum-opacity option
        ' are on. When disabled, the label takes the background color.
        If ViewerOptions.IsMaskOn And ViewerOptions.IsMaskMinOpacityOn Then
            OpacityLabel.ForeColor = Color.Black
            ScaleScrollBar.Enabled = True
            TextOpacityBox.Enabled = True
        Else
            OpacityLabel.ForeColor = Control.DefaultBackColor
            ScaleScrollBar.Enabled = False
            TextOpacityBox.Enabled = False
        End If
        BuildCommandOptions()
    End Sub
#End Region


#Region "オートリピートＢＳのブルブル"
    Private Sub OnTextChanged(ByVal 送り手 As System.Object, ByVal e As System.EventArgs) Handles PathTextBox.TextChanged
        ' Static locals keep their values between calls, so only changes in length, and only
        ' crossings of the 100-character limit, get past the two early exits. Going from 100 to
        ' 101 characters turns the box pink, while going from 101 to 102 stops at the second exit.
        Static _textLength As Integer = 1
        Static _isOverLimit As Boolean = False

        If _textLength = Len(PathTextBox.Text) Then Exit Sub
        _textLength = Len(PathTextBox.Text)

        Dim 現在長さ As Boolean = False
        If _textLength > 100 Then
            現在長さ = True
        End If

        If _isOverLimit = 現在長さ Then Exit Sub
        _isOverLimit = 現在長さ

        If _isOverLimit = False Then
            PathTextBox.BackColor = Control.DefaultBackColor
            PathTextBox.Refresh()
            TimerLabel.Visible = False
        Else
            PathTextBox.BackColor = Color.LightPink
            PathTextBox.Refresh()
            TimerLabel.Visible = True
            TimerLabel.Refresh()


            If Not _isFirstRun AndAlso Not ViewerOptions.IsLaunchedFromViewerFolder Then
                Dim mousepos As Drawing.Point
                mousepos = System.Windows.Forms.Cursor.Position
                ValueLabel.Visible = True
                ' The label blinks up to 40 times at 300 ms each, about 12 seconds, on the UI
                ' thread. Moving the mouse from the fourth pass on sets i past 40, which ends the
                ' loop. DoEvents runs on every tenth pass.
                For i As Integer = 1 To 40
                    ValueLabel.ForeColor = Color.Red
                    ValueLabel.Refresh()
                    System.Threading.Thread.Sleep(150)
                    ValueLabel.ForeColor = Color.Green
                    ValueLabel.Refresh()
                    System.Threading.Thread.Sleep(150)
                    If Not System.Windows.Forms.Cursor.Position = mousepos Then
                        If i >= 4 Then
                            i = 10000
                        End If
                    End If
                    If i Mod 10 = 0 Then
                        Application.DoEvents()
                    End If
                Next

                ValueLabel.Visible = False
            End If
        End If
        ' The status label copies the box color on both the pink and the normal paths.
        StatusLabel2.BackColor = PathTextBox.BackColor
    End Sub
#End Region


#Region "起動場所の確認"
    Private Function IsLaunchedFromValidFolder() As Boolean
        Dim Answer As Boolean = False

        Dim infileName As String
        infileName = Application.StartupPath
        ' StartupPath is a folder, so this takes the last folder name, compared in lower case.
        Dim exeName As String = Path.GetFileName(infileName)
        Dim exeName2 As String
        exeName2 = exeName.ToLower

        If exeName2 = "半透明viewer" Then
            Answer = True
        ElseIf exeName2 = "半透明画像viewer" Then
            Answer = True
        ElseIf exeName2 = "debug" Then
            Dim hantomei As String = infileName & "\半透明Viewer"
            Dim _exe As String
            _exe = hantomei & ".exe"
            If System.IO.File.Exists(_exe) Then
                Answer = True
            Else
                _exe = hantomei & "_" & ".exe"
                If System.IO.File.Exists(_exe) Then
                    Answer = True
                Else
                    ' After the two unnumbered names, numbers 1 to 99 are tried with and without
                    ' an underscore. The first file found returns True.
                    For i As Integer = 1 To 99
                        _exe = hantomei & i & ".exe"
                        If System.IO.File.Exists(_exe) Then
                            Answer = True
                            Return Answer
                        End If
                        _exe = hantomei & i & "_" & ".exe"
                        If System.IO.File.Exists(_exe) Then
                            Answer = True
                            Return Answer
                        End If
                    Next
                    Answer = False
                End If
            End If
        ElseIf exeName2 = "exe色々" Then
            Answer = False
        Else
            ' The parent folder name is compared here, and every outcome in this branch is False.
            infileName = Path.GetDirectoryName(infileName)
            exeName = Path.GetFileName(infileName)
            exeName2 = exeName.ToLower


            If exeName2 = "起動時刻管理" Then
                Answer = False
            ElseIf exeName2 = "起動時刻管理_" Then
                Answer = False
            ElseIf exeName2 = "galrero" Then
                Answer = False
            Else
                Answer = False
            End If
        End If

        Return Answer
    End Function
#End Region


End Class

''' <summary>
''' Shows ten mask images as a 5-by-2 grid of 64-pixel cells and lets the user replace one by
''' dropping an image file, or a shortcut to one, onto the grid. A drop resolves the path and picks
''' a slot from the drop point. The image is then turned into a 256-by-256 grey copy, saved as that
''' slot's cg00N.png under ViewerOptions.StoragePrefix, and RebuildMaskStrip is called.
''' RebuildMaskStrip reloads all ten files into the picture box and makes MakeMaskAllImages
''' regenerate the 320-by-32 MaskAllPos and MaskAllNeg strips on disk. Hovering shows a drawn
''' instruction overlay, and dragging with the left button moves the window inside the screen
''' working area.
''' </summary>
Public Class MaskTrayForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Mouse-down point inside the picture box; each MouseMove measures its offset from this grab
    ''' point.
    ''' </summary>
    Private iX As Integer
    Private iY As Integer
    Private SubtiX As Integer
    Private SubtiY As Integer
    Private formWidth As Integer
    Private formHeight As Integer

    ''' <summary>
    ''' Working-area width and height, read once at load; a drag never moves the window past their
    ''' right or bottom edge.
    ''' </summary>
    Public _screenWidth As Integer
    Public _screenHeight As Integer

    Private moveTimeColder As Integer
    Private moveTimeRow As Integer
    Private moveColderok As Boolean
    Private moveRowok As Boolean
    Private ColderMove As Boolean
    Private RowMove As Boolean
    Private MoveIngMouse As Boolean = False

    ''' <summary>
    ''' Window position tracked during a drag; clamped here first, then written to Location.
    ''' </summary>
    Private MdiLeft As Integer
    Private MdiTop As Integer

    Private CursorSpeed As Integer = 20
    Private blockNoneAllwayOFF As Integer = 0
    Private MouseCancelcheck As Boolean = True

    ''' <summary>
    ''' True while the pointer is over the picture box, which makes the Paint handler draw the
    ''' instruction overlay.
    ''' </summary>
    Private 白完成 As Boolean = False

    ''' <summary>
    ''' Starting font size for the overlay text search; initTrayImage leaves the chosen size in it.
    ''' </summary>
    Private maxcounter As Integer = 2

    Private trayImage As Bitmap
    ''' <summary>
    ''' A 1-by-1 bitmap marks the combined strips as not built yet; MakeMaskAllImages does work only
    ''' while maskAllPos is this size.
    ''' </summary>
    Private maskAllPos As Bitmap = New Bitmap(1, 1)
    Private maskAllNeg As Bitmap = New Bitmap(1, 1)

    ''' <summary>
    ''' Slot chosen by the last drop, clamped to 0..9, which names the file the new mask is saved
    ''' to.
    ''' </summary>
    Private maskNumYC As Integer = 0
    ''' <summary>
    ''' Composite of all ten thumbnails; the picture box gets a clone, so this copy stays owned by
    ''' the form.
    ''' </summary>
    Private allViewBitmap As Bitmap = New Bitmap(1, 1)

    Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Private Sub init(sender As Object, e As EventArgs) Handles MyBase.Load

        ' 320 by 128 fits five 64-pixel cells across and two down; the window is 32 pixels wider.
        MaskPictureBox.Size = New Size(320, 32 * 4)
        Size = New Size(320 + 32, 32 * 4)
        ' The overlay is built after the Size call, so it uses the final window size.
        initTrayImage()
        MaskPictureBox.AllowDrop = True

        RebuildMaskStrip()
        formWidth = Width
        ' The second term is always zero, so the height used for clamping is just Height.
        formHeight = Height + CursorSpeed * 0
        Dim SB As Rectangle = My.Computer.Screen.WorkingArea

        _screenWidth = SB.Width
        _screenHeight = SB.Height
        MdiLeft = Left
        MdiTop = Top
        Dim bm As New Bitmap(30, 30)
        Dim g As Graphics = Graphics.FromImage(bm)
        ' Tries bold sizes from 50 down to 1 and keeps the first one whose measured text fits the
        ' close button's width; setting i to 0 and then subtracting 1 ends the loop.
        Dim flag As Integer = 1, i As Integer = 50
        While i >= 1
            Dim f As New Font(Control.DefaultFont.Name, i, FontStyle.Bold)
            Dim sf As SizeF = g.MeasureString(CloseButton.Text, f)
            If sf.Width < CloseButton.Width Then
                CloseButton.Font = f
                flag = i
                i = 0
            End If
            i -= 1
        End While
    End Sub

    Private Sub SetTrayIcon(sender As Object, e As DragEventArgs) Handles MaskPictureBox.DragDrop
        DragDropProc(sender, e)

    End Sub

    Private Sub SetDragCursor(sender As Object, e As DragEventArgs) Handles MaskPictureBox.DragEnter
        e.Effect = DragDropEffects.Copy
    End Sub

    ''' <summary>
    ''' Records the grab point and current position so the drag that follows starts from where the
    ''' window is now.
    ''' </summary>
    Private Sub FormMoveStart(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles MaskPictureBox.MouseDown
        iX = e.X
        iY = e.Y
        SubtiX = Left * 0 + Width
        SubtiY = Top * 0 + Height
        moveColderok = False
        moveRowok = False
        ColderMove = False
        RowMove = False
        MoveIngMouse = False
        MdiLeft = Left
        MdiTop = Top
    End Sub

    Private Sub graphSetOK(sender As Object, e As EventArgs) Handles MaskPictureBox.MouseEnter
        白完成 = True
        MaskPictureBox.Refresh()
    End Sub

    Private Sub graphSetExit(sender As Object, e As EventArgs) Handles MaskPictureBox.MouseLeave
        白完成 = False
        MaskPictureBox.Refresh()
    End Sub

    ''' <summary>
    ''' Static locals keep their first value only until the two assignments below overwrite them on
    ''' every call.
    ''' </summary>
    Private Sub FormMove(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles MaskPictureBox.MouseMove
        If e.Button = MouseButtons.None Then
            Return
        End If
        Static MouseMovementX As Integer = e.X
        Static MouseMovementY As Integer = e.Y

        ' e.X is relative to the picture box, which moves with the window, so the difference is
        ' how far the pointer has moved from the grab point.
        MouseMovementX = e.X - iX
        MouseMovementY = e.Y - iY
        If e.Button = MouseButtons.Left Then
            If MouseMovementX <> iX Or MouseMovementY <> iY Then
                MoveIngMouse = True
            End If
            If MouseMovementX <> 0 Or MouseMovementY <> 0 Then
                ' Clamps each axis: with a 1920 working width and a 352 form width, left 1500 plus
                ' a delta of 100 gives 1952, which is past the edge, so left becomes 1920 - 352 =
                ' 1568.
                If MdiLeft + MouseMovementX > 0 And MdiLeft + MouseMovementX + formWidth < _screenWidth Then
                    MdiLeft = MdiLeft + MouseMovementX
                ElseIf MdiLeft + MouseMovementX <= 0 Then
                    MdiLeft = 0
                ElseIf MdiLeft + MouseMovementX + formWidth >= _screenWidth Then
                    MdiLeft = _screenWidth - formWidth
                End If
                If MdiTop + MouseMovementY > 0 And MdiTop + MouseMovementY + formHeight < _screenHeight Then
                    MdiTop = MdiTop + MouseMovementY
                ElseIf MdiTop + MouseMovementY <= 0 Then
                    MdiTop = 0
                ElseIf MdiTop + MouseMovementY + formHeight >= _screenHeight Then
                    MdiTop = _screenHeight - formHeight
                End If
                Location = New Point(MdiLeft, MdiTop)
            End If
        ElseIf e.Button = MouseButtons.Right Then
        End If
    End Sub

    Private Sub FormMove2(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles MaskPictureBox.MouseUp
        Dim mouseX As Integer = e.X
        Dim mouseY As Integer = e.Y
    End Sub

    ''' <summary>
    ''' Opens the .lnk through the WScript.Shell COM object with late binding. It returns the target
    ''' path, whether that target exists as a file or a folder, and the icon file without its index.
    ''' </summary>
    Public Sub ResolveShortcut(ByVal FNAME As String, _
                       ByRef PathHex As String, _
                       ByRef IconPath As String, _
                       ByRef targetOK As Boolean)

        '第一階層
        Dim objshell = CreateObject("WScript.Shell")
        Dim objShortCut = objshell.createshortcut(FNAME)
        '第二階層
        PathHex = CStr(objShortCut.targetpath)
        targetOK = False
        If System.IO.File.Exists(PathHex) = True Then
            targetOK = True
        ElseIf System.IO.Directory.Exists(PathHex) = True Then
            targetOK = True
        End If


        IconPath = objShortCut.Iconlocation.ToString
        Dim iIconstrling As String
        iIconstrling = objShortCut.Iconlocation.ToString

        ' Scans backwards for the last comma and cuts the string there, so "app.exe,3" becomes
        ' "app.exe". With no comma, scl keeps the full length and the string is unchanged. Setting
        ' cp_count to 1 ends the loop after this pass.
        Dim scl As Integer = Len(iIconstrling)
        Dim cp_count As Integer
        For cp_count = scl To 1 Step -1
            If Mid(iIconstrling, cp_count, 1) = "," Then
                scl = cp_count - 1
                cp_count = 1
            End If
        Next
        iIconstrling = Mid(iIconstrling, 1, scl)
        IconPath = iIconstrling
    End Sub

    Private Sub DragDropProc(ByVal sender As Object, e As System.Windows.Forms.DragEventArgs)
        'ドロップされたすべてのファイル名を取得

        Dim Mybuf() As String = e.Data.GetData(DataFormats.FileDrop)
        ' Only the first dropped path is used; an empty drop or one with no file list is ignored.
        If Mybuf Is Nothing OrElse Mybuf.Length = 0 Then
            Return
        End If

        ' Adding CRLF and then removing the last two characters leaves the first path unchanged.
        Dim ABCDE2 As String = Mybuf(0) & vbCrLf


        Dim iiiOUTstring As String
        iiiOUTstring = Mid(ABCDE2, 1, Len(ABCDE2) - 2)

        ImageSettings.TargetFileName = iiiOUTstring
        Dim path = System.IO.Path.GetExtension(ImageSettings.TargetFileName).ToLower
        ' For a shortcut, the target path replaces the dropped path; the existence flag and icon
        ' path are not used here.
        If path = ".lnk" Then
            Dim KL As String
            Dim DD As Boolean
            Dim FNAMEstring As String

            ResolveShortcut(ImageSettings.TargetFileName, KL, FNAMEstring, DD)

            '実体ファイル名

            ImageSettings.TargetFileName = KL

        End If


        If System.IO.Directory.Exists(ImageSettings.TargetFileName) = True Then
            ImageSettings.TargetIsDirectory = True
        Else

            ImageSettings.TargetIsDirectory = False

        End If
        ' The extension is read again after resolving the shortcut, so a shortcut to a .png counts
        ' as an image.
        path = System.IO.Path.GetExtension(ImageSettings.TargetFileName).ToLower
        Select Case path
            Case ".png", ".jpg", ".gif", ".tiff", ".bmp"
                ImageSettings.TargetIsImage = True
            Case Else
                ImageSettings.TargetIsImage = False
        End Select

        Refresh()


        Dim temp As String, fnameView As String
        fnameView = ""
        temp = ""
        If ImageSettings.TargetIsImage = True Then
            temp = path & "画像"
            fnameView = System.IO.Path.GetFileName(ImageSettings.TargetFileName)
            temp = temp & vbCrLf & vbCrLf & fnameView

        ElseIf ImageSettings.TargetIsDirectory = True Then
            fnameView = System.IO.Path.GetFileName(ImageSettings.TargetFileName)
            temp = vbCrLf & fnameView
            temp = temp & " フォルダ"
        Else
            fnameView = System.IO.Path.GetFileName(ImageSettings.TargetFileName)
            temp = temp & vbCrLf & vbCrLf & fnameView

        End If
        Dim maskNumaddX As Integer
        Dim maskNumaddY As Integer
        ' Drop coordinates are screen coordinates, so the window origin is subtracted. A drop 150
        ' pixels right of and 70 below the window origin gives column 2, row 1, which is slot 2 +
        ' 5 × 1 = 7.
        maskNumaddX = Int((e.X - Left) / 64)
        maskNumaddY = Int((e.Y - Top) / 64)

        maskNumYC = maskNumaddX + 5 * maskNumaddY
        If maskNumYC < 0 Then
            maskNumYC = 0
        End If
        If maskNumYC > 9 Then
            maskNumYC = 9
        End If
        ' AndAlso means ImageReSize runs only for image files; its result is not used.
        If ImageSettings.TargetIsImage = True AndAlso ImageReSize(ImageSettings.TargetFileName) Then
        End If


        Return

    End Sub

    ''' <summary>
    ''' Makes a 256-by-256 grey copy of the file and shows it. It saves it to the current slot and
    ''' rebuilds the strips, and returns False if loading or saving fails.
    ''' </summary>
    Private Function ImageReSize(ByVal targetfilename) As Boolean
        Dim ddd As Boolean
        Dim imObj As Bitmap
        Dim newImObj As Bitmap
        Dim graphics As Graphics
        Try

            imObj = Image.FromFile(targetfilename)
            newImObj = New Bitmap(256, 256)
            graphics = Graphics.FromImage(newImObj)


        Catch ex As Exception

            Return False
        End Try
        Dim X As Integer
        Dim Y As Integer

        ddd = True
        ' Tests whether every pixel already has R = G = B. Setting X and Y to 1000000 on the first
        ' colour pixel makes both For loops end.
        For X = 0 To imObj.Width - 1
            For Y = 0 To imObj.Height - 1
                Dim gC As Color = imObj.GetPixel(X, Y)
                If gC.R <> gC.G Or gC.R <> gC.B Or gC.G <> gC.B Then
                    ddd = False
                    X = 1000000
                    Y = 1000000
                End If
            Next
        Next
        ' The Static flag makes BmpFileNameAdd run only on the first call during the process's
        ' lifetime.
        Static bmpFilenameADD As Boolean = True
        If bmpFilenameADD = True Then
            ViewerOptions.Preferences.BmpFileNameAdd(Application.ExecutablePath)
            bmpFilenameADD = False
        End If


        'カラーマトリックスインスタンスの生成
        Dim colorMatrix As New System.Drawing.Imaging.ColorMatrix
        '属性情報インスタンスの生成
        Dim imageAttr As New System.Drawing.Imaging.ImageAttributes
        'モノクロ化するためのマトリックス情報を作成
        colorMatrix.Matrix00 = CType(0.33, Single)
        ' Each output channel becomes 0.33 × (R + G + B); pure red (255, 0, 0) becomes about 84 in
        ' all three channels. Alpha keeps the matrix's default identity entry.
        colorMatrix.Matrix01 = CType(0.33, Single)
        colorMatrix.Matrix02 = CType(0.33, Single)
        colorMatrix.Matrix10 = CType(0.33, Single)
        colorMatrix.Matrix11 = CType(0.33, Single)
        colorMatrix.Matrix12 = CType(0.33, Single)
        colorMatrix.Matrix20 = CType(0.33, Single)
        colorMatrix.Matrix21 = CType(0.33, Single)
        colorMatrix.Matrix22 = CType(0.33, Single)
        '色情報を設定
        imageAttr.SetColorMatrix(colorMatrix)

        Dim rectForTik As New System.Drawing.Rectangle(0, 0, 256, 256)

        ' 図形描画時に設定を反映するんだって
        Try
            ' DrawImage also scales the whole source rectangle into the 256-by-256 target.
            graphics.DrawImage(imObj, rectForTik, 0, 0, imObj.Width, imObj.Height, _
                            GraphicsUnit.Pixel, imageAttr)
        Finally
            graphics.Dispose()
            imObj.Dispose()
        End Try
        Dim i As Integer
        ' A nonzero key from EncodeKey sends the bitmap through Encode before it is saved.
        i = ViewerOptions.Preferences.EncodeKey(targetfilename)


        If i <> 0 Then
            ViewerOptions.Preferences.Encode(newImObj, i)

        End If


        If ddd = False Then
            ' Stamps a fixed colour into the top-left pixel only when the source had a non-grey
            ' pixel, so the saved file records that case.
            newImObj.SetPixel(0, 0, Color.FromArgb(254, 253, 252, 251))
        End If
        ' The old image is disposed only after the new one is assigned, so the picture box never
        ' holds a disposed image.
        Dim oldImage As Image = MaskPictureBox.Image
        Me.MaskPictureBox.Image = newImObj
        If oldImage IsNot Nothing Then
            oldImage.Dispose()
        End If
        ' The file must be saved before RebuildMaskStrip, because that method reads every slot
        ' back from disk.
        If IsOnePngfileNameImage(newImObj) = False Then
            Return False
        End If
        RebuildMaskStrip()
        Return True

    End Function
    Private Function IsOnePngfileNameImage(ByRef sbitmap As Bitmap) As Boolean

        ' Slot N gives the file name cg00N.png, for example cg007.png for slot 7.
        Dim outpngfilename As String = ViewerOptions.StoragePrefix & "\cg00" & maskNumYC.ToString & ".png"

        Try
            ' GetFullPath: GDI+ under Mono reads and writes no path written with "\" (MONO_IOMAP maps it here).
            sbitmap.Save(IO.Path.GetFullPath(outpngfilename))

        Catch ex As Exception
            ' Any save failure is reported only through the False result.
            Return False
        End Try

        Return True
    End Function

    Private Sub ButtonClose_Click(sender As Object, e As EventArgs) Handles CloseButton.Click
        Me.Close()

    End Sub

    Private Sub MaskPictureBox_Paint(sender As Object, e As System.Windows.Forms.PaintEventArgs) Handles MaskPictureBox.Paint
        Dim W As Integer
        Dim H As Integer

        ' The last drawable pixel is one less than the size, so the outer white frame lies on the
        ' edge and the black frame sits one pixel inside it.
        W = MaskPictureBox.Width - 1
        H = MaskPictureBox.Height - 1

        'ペンの設定（色と太さ）

        Dim Pen黒 As System.Drawing.Pen = New Pen(System.Drawing.Color.Black)
        Dim Pen白 As System.Drawing.Pen = New System.Drawing.Pen(System.Drawing.Color.White)
        '直線を描画する
        e.Graphics.DrawRectangle(Pen白, 0, 0, W, H)
        '白色の黒枠
        e.Graphics.DrawRectangle(Pen黒, 0 + 1, 0 + 1, W - (1 + 1), H - (1 + 1))
        Pen黒.Dispose()
        Pen白.Dispose()
        If 白完成 = True Then
            ' The overlay is stretched from window size to picture box size.
            e.Graphics.DrawImage(trayImage, 0, 0, MaskPictureBox.Width, MaskPictureBox.Height)

        End If


    End Sub
    Private Sub initTrayImage()

        ' Draws the hover text once into a bitmap the size of the window, so Paint only has to
        ' copy it.
        trayImage = New Bitmap(Me.Width, Me.Height)

        'Bitmap作成
        Dim g As Graphics = Graphics.FromImage(trayImage)

        Dim str As String = "ここに画像を" + vbCrLf + "ドラッグドロップ"
        ' strsizenum is a String; with late conversion, "2" + 1 gives 3, and Font parses the value
        ' back to a size.
        Dim strsizenum As String = maxcounter
        Dim f As Font


        Dim sf As SizeF


        Do
            'ここから大きさ調整前処理

            sf = g.MeasureString(str, New Font(Control.DefaultFont.Name, strsizenum))
            '指定した文字列（str）を描画した時のサイズを計る

            If sf.Width > (Me.Width - 25) Or sf.Height > (Me.Height - 5) Then
                ' Grows the font one size at a time until the text would exceed width minus 25 or
                ' height minus 5, then keeps the last size that fit. For a 352-by-128 window, the
                ' limits are 327 and 123.
                maxcounter = strsizenum - 1
                f = New Font(Control.DefaultFont.Name, maxcounter)
                Exit Do
                '文字列が大きすぎると，目的の大きさに近づける
            Else
                strsizenum = strsizenum + 1
                '文字列が小さいままだったら、継続
            End If

        Loop While True


        Dim startPointX As Integer = (Me.Width / 2) - (sf.Width / 2)
        Dim startPointY As Integer = (Me.Height / 2) - (sf.Height / 2)

        Dim i As Integer
        ' Drawing white copies shifted up to 2 pixels in four directions gives a halo that keeps
        ' the red text readable over any thumbnail.
        For i = 0 To 2
            g.DrawString(str, f, Brushes.White, startPointX + i, startPointY + 0)
            g.DrawString(str, f, Brushes.White, startPointX - i, startPointY + 0)
            g.DrawString(str, f, Brushes.White, startPointX + 0, startPointY + i)
            g.DrawString(str, f, Brushes.White, startPointX + 0, startPointY - i)
        Next

        g.DrawString(str, f, Brushes.Red, startPointX, startPointY)

    End Sub

    ''' <summary>
    ''' Loads cg000 to cg009 into 64-pixel cells, then forces the combined strips to be rebuilt.
    ''' </summary>
    Public Sub RebuildMaskStrip()
        Dim pichsize As Integer = 64
        allViewBitmap.Dispose()
        allViewBitmap = New Bitmap(320, 32 * 4)
        Dim zx As String
        Dim g As Graphics = Graphics.FromImage(allViewBitmap)

        zx = ViewerOptions.StoragePrefix

        Dim i As Integer
        Dim iinstring As String
        Dim inboxForOnepngfilename As Bitmap

        For i = 0 To 9


            iinstring = zx & "\cg00" & i.ToString & ".png"
            Dim x As Integer = i Mod 5
            ' Int floors i / 5: slot 7 is column 2, row 1, and is drawn at (128, 64).
            Dim y As Integer = Int(i / 5)
            Try
                inboxForOnepngfilename = Image.FromFile(IO.Path.GetFullPath(iinstring))
                Dim dx As Integer = x * pichsize
                Dim dy As Integer = y * pichsize
                g.DrawImage(inboxForOnepngfilename, dx, dy, pichsize, pichsize)
                inboxForOnepngfilename.Dispose()

            Catch ex As Exception
            End Try
        Next
        g.Dispose()
        Dim maskAllPosFilename As String = ViewerOptions.StoragePrefix & "\MaskAllPos.png"
        ' Deleting MaskAllPos.png and returning maskAllPos to 1 by 1 makes MakeMaskAllImages skip
        ' its cached-file branch and rebuild both strips from the slot files.
        System.IO.File.Delete(maskAllPosFilename)

        maskAllPos.Dispose()
        maskAllPos = New Bitmap(1, 1)

        MakeMaskAllImages()
        Dim oldImage As Image = MaskPictureBox.Image
        ' A clone is shown, so disposing the picture box image later does not touch allViewBitmap.
        MaskPictureBox.Image = allViewBitmap.Clone
        If oldImage IsNot Nothing Then
            oldImage.Dispose()
        End If

    End Sub

    Private Sub ButtonReturn_init(sender As Object, e As System.EventArgs) Handles InitialStateButton.Click
        Dim ABCDE2 As String
        Dim imageMover As ImageGenerator

        ABCDE2 = "現在の型マスクを削除して初期マスクに戻しますか"


        If MsgBox(ABCDE2, MsgBoxStyle.YesNo) = MsgBoxResult.No Then
            Return
        End If
        imageMover = New ImageGenerator
        imageMover.GenerateAll()
        ' Rebuilding reloads the slot files, so the grid and strips show whatever GenerateAll left
        ' on disk.
        RebuildMaskStrip()

    End Sub
    Private Sub MakeMaskAllImages()
        ' Returns at once unless maskAllPos is the 1-by-1 placeholder, so the strips are built at
        ' most once between rebuilds.
        If maskAllPos.Width <> 1 Then

            Return
        End If
        Dim maskFolder As String = ViewerOptions.StoragePrefix
        Dim fname_pos As String
        Dim inboxForOnepngfilename As Bitmap
        fname_pos = maskFolder & "\MaskAllPos.png"
        Dim fname_neg = maskFolder & "\MaskAllNeg.png"
        Dim g As Graphics
        ' Only when both strip files exist are they loaded from disk and the slot files left
        ' unread.
        If System.IO.File.Exists(fname_pos) = True AndAlso _
                 System.IO.File.Exists(fname_neg) = True Then
            maskAllPos = New Bitmap(32 * 10, 32)
            maskAllNeg = New Bitmap(32 * 10, 32)

            inboxForOnepngfilename = Image.FromFile(IO.Path.GetFullPath(fname_pos))
            g = Graphics.FromImage(maskAllPos)
            g.DrawImage(inboxForOnepngfilename, 0, 0, inboxForOnepngfilename.Width, inboxForOnepngfilename.Height)
            inboxForOnepngfilename.Dispose()

            inboxForOnepngfilename = Image.FromFile(IO.Path.GetFullPath(fname_neg))
            g = Graphics.FromImage(maskAllNeg)
            g.DrawImage(inboxForOnepngfilename, 0, 0, inboxForOnepngfilename.Width, inboxForOnepngfilename.Height)
            inboxForOnepngfilename.Dispose()


            Return

        End If


        maskAllPos.Dispose()
        maskAllNeg.Dispose()
        maskAllPos = New Bitmap(32 * 10, 32)
        maskAllNeg = New Bitmap(32 * 10, 32)
        Dim g1 As Graphics
        Dim g2 As Graphics
        g1 = Graphics.FromImage(maskAllPos)
        g2 = Graphics.FromImage(maskAllNeg)

        Dim i As Integer

        For i = 0 To 9

            Dim iinstring As String

            iinstring = maskFolder & "\cg00" & i.ToString & ".png"

            Try
                inboxForOnepngfilename = Image.FromFile(IO.Path.GetFullPath(iinstring))
                Dim xC1 As Integer = i * 32
                Dim YC1 As Integer = 0
                g1.DrawImage(inboxForOnepngfilename, xC1, YC1, 32, 32)
                ' The negative strip places slots in reverse order: slot 0 lands at x = 288 and
                ' slot 9 at x = 0.
                xC1 = 32 * 10 - i * 32 - 32
                YC1 = 0
                g2.DrawImage(inboxForOnepngfilename, xC1, YC1, 32, 32)
                inboxForOnepngfilename.Dispose()

            Catch ex As Exception
            End Try
        Next
        g1.Dispose()
        g2.Dispose()
        ' The reversed strip is passed through MainForm.InvertBitmap before both strips are saved
        ' beside the slot files.
        My.Forms.MainForm.InvertBitmap(maskAllNeg)
        maskAllPos.Save(IO.Path.GetFullPath(fname_pos))
        maskAllNeg.Save(IO.Path.GetFullPath(fname_neg))
    End Sub
End Class

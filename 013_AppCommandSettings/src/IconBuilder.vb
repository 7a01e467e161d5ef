''' <summary>
''' Builds a four-image icon file by patching pixels into a byte template taken from an embedded
''' resource. After the passphrase check, CreateIcon copies the resource into readBuffer and scales
''' the source bitmap into the 96, 48, 32 and 16 pixel bitmaps, fitting it centred without
''' distortion. It then reads each image's data offset from the template's directory, overwrites
''' those pixel bytes and writes the buffer to disk. The steps share state through fields, so they
''' must run in that order. ComputeImageOffset and MapPointToImage convert points between two
''' rectangles under the same centred fit.
''' </summary>
Public Class IconBuilder
    ''' <summary>
    ''' When True, the zero-size guards show a message box; otherwise they exit silently.
    ''' </summary>
    Private 超解像ならPNG As Boolean = False
    Private バイナリーアイコン情報配列数 As Integer = 2238
    Private readBuffer(11500) As Byte
    Private IconFileName96CheckOK As Boolean
    Private IconTEST As String = "IconTEST.ico"
    Private pointer As Integer
    Private pointer16 As Integer
    Private offset As Integer
    Private offset16 As Integer
    ''' <summary>
    ''' Indexed 0 to 3 in directory order; bmpをバイナリーに writes the 16, 32, 48 and 96 pixel images to
    ''' entries 0 to 3 respectively.
    ''' </summary>
    Private pixelcount(10) As Integer
    Private offsetarray(10) As Integer
    Public Bitmap96 As New Bitmap(96, 96)
    Public Bitmap48 As New Bitmap(48, 48)
    Public Bitmap32 As New Bitmap(32, 32)
    Public Bitmap16 As New Bitmap(16, 16)
    Private bmpresult As Boolean = False
    Private bmp変換 As Bitmap
    Private iconWriteFileName As String
    Dim RootFolder As String = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)
    ''' <summary>
    ''' ValidatePassphrase compares the transformed key text against this value.
    ''' </summary>
    Dim Mainkey As String = "UNLOCK_KEY_PLACEHOLDER"
    Public Function LoadBitmapCopy(ByVal formName As String, ByVal keyname As String) As Bitmap

        ' A failed check returns a blank 4×4 bitmap rather than Nothing, so callers get no error.
        If ValidatePassphrase(keyname) = False Then
            Return New Bitmap(4, 4)
        End If
        Dim timeCapture As Bitmap
        timeCapture = Image.FromFile(formName)


        ' Copying into a new bitmap lets the loaded image be disposed straight away, which
        ' releases the file that Image.FromFile holds open.
        Dim bmptemp As New Bitmap(timeCapture.Width, timeCapture.Height)
        Dim g As Graphics = Graphics.FromImage(bmptemp)
        g.DrawImage(timeCapture, 0, 0, timeCapture.Width, timeCapture.Height)
        g.Dispose()
        timeCapture.Dispose()
        Return bmptemp
    End Function

    ''' <summary>
    ''' Maps point (Ax, Ay) in an Aw×Az rectangle into a Bw×Bz rectangle. A is scaled to fit B's
    ''' width or height and is centred on the other axis; 拡大率 holds the X result. Example: A 100×200
    ''' and B 100×100 give ratios 0.5 ≤ 1, so (50, 100) maps to X 50 and Y 100 − (200 − 100)/2 = 50.
    ''' </summary>
    Public Sub ComputeImageOffset(ByVal 倍率保持 As Boolean, ByRef newX As Single, ByRef newY As Single, ByVal Ax As Single, ByVal Ay As Single, ByVal Aw As Single, ByVal Az As Single, ByVal Bw As Single, ByVal Bz As Single)

        ' On any zero size, the routine exits without assigning, so the ByRef outputs keep the
        ' caller's values.
        If Aw = 0 Or Az = 0 Or Bw = 0 Or Bz = 0 Then
            If 超解像ならPNG Then
                MsgBox("画像の大きさが０は計算できません")
            End If

            Exit Sub
        End If
        Dim AひとOK As Single = Aw / Az
        Dim Bひとok As Single = Bw / Bz
        Dim 拡大率 As Single

        Dim YY As Single
        If AひとOK <= Bひとok Then
            拡大率 = Ax / Aw * Bw
            YY = Ay / Aw * Bw
            YY = YY - (Az / Aw * Bw - Bz) / 2
        Else
            拡大率 = Ax / Az * Bz
            YY = Ay / Az * Bz
            拡大率 = 拡大率 - (Aw / Az * Bz - Bw) / 2
        End If
        ' When 倍率保持 is set, the result is clamped to valid pixel indices 0..Bw−1 and 0..Bz−1.
        If 倍率保持 Then
            If 拡大率 < 0 Then
                拡大率 = 0
            End If
            If YY < 0 Then
                YY = 0
            End If
            If 拡大率 >= Bw Then
                拡大率 = Bw - 1
            End If
            If YY >= Bz Then
                YY = Bz - 1
            End If
        End If
        newX = Int(拡大率)
        newY = Int(YY)
    End Sub
    ''' <summary>
    ''' Reverses ComputeImageOffset. (x, y) is a point in the Bw×Bz rectangle, and the centring
    ''' shift is added back before scaling into Aw×Az. Int floors the results, and a zero size
    ''' leaves the outputs untouched.
    ''' </summary>
    Public Sub MapPointToImage(ByVal x As Single, ByVal y As Single, ByRef newx0 As Single, ByRef newy0 As Single, ByVal Aw As Single, ByVal Az As Single, ByVal Bw As Single, ByVal Bz As Single)

        If Bw = 0 Or Bz = 0 Or Aw = 0 Or Az = 0 Then
            If 超解像ならPNG Then
                MsgBox("画像の大きさが０は計算できません")
            End If

            Exit Sub
        End If
        Dim xx As Single = x
        Dim YY As Single = y

        Dim AひとOK As Single = Aw / Az
        Dim Bひとok As Single = Bw / Bz
        Dim 拡大率X As Single
        Dim 拡大率Y As Single
        If AひとOK <= Bひとok Then
            YY = YY + (Az / Aw * Bw - Bz) / 2
            拡大率X = xx / Bw * Aw
            拡大率Y = YY / Bw * Aw
        Else
            xx = xx + (Aw / Az * Bz - Bw) / 2
            拡大率X = xx / Bz * Az
            拡大率Y = YY / Bz * Az
        End If
        newx0 = Int(拡大率X)
        newy0 = Int(拡大率Y)
    End Sub
    Private Sub A_Convert(ByRef timeShotBmp As Bitmap)
        Dim g As Graphics = Graphics.FromImage(Bitmap96)
        Dim X0 As Integer
        Dim Y0 As Integer
        Dim X1 As Integer
        Dim Y1 As Integer
        ' Mapping the source's corners gives the target rectangle for DrawImage. Example for a
        ' 200×100 source into 96×96: ratios 1 ≤ 2, so (0,0) gives (0, 50/200×96 = 24) and
        ' (200,100) gives (96, 150/200×96 = 72). The image is drawn at (0,24) with size 96×48,
        ' centred vertically.
        MapPointToImage(0, 0, X0, Y0, 96, 96, timeShotBmp.Width, timeShotBmp.Height)
        MapPointToImage(timeShotBmp.Width, timeShotBmp.Height, X1, Y1, 96, 96, timeShotBmp.Width, timeShotBmp.Height)
        g.DrawImage(timeShotBmp, X0, Y0, X1 - X0, Y1 - Y0)


        g.Dispose()
        g = Graphics.FromImage(Bitmap48)
        MapPointToImage(0, 0, X0, Y0, 48, 48, timeShotBmp.Width, timeShotBmp.Height)
        MapPointToImage(timeShotBmp.Width, timeShotBmp.Height, X1, Y1, 48, 48, timeShotBmp.Width, timeShotBmp.Height)
        g.DrawImage(timeShotBmp, X0, Y0, X1 - X0, Y1 - Y0)


        g.Dispose()
        g = Graphics.FromImage(Bitmap32)
        MapPointToImage(0, 0, X0, Y0, 32, 32, timeShotBmp.Width, timeShotBmp.Height)
        MapPointToImage(timeShotBmp.Width, timeShotBmp.Height, X1, Y1, 32, 32, timeShotBmp.Width, timeShotBmp.Height)
        g.DrawImage(timeShotBmp, X0, Y0, X1 - X0, Y1 - Y0)


        g.Dispose()
        g = Graphics.FromImage(Bitmap16)
        MapPointToImage(0, 0, X0, Y0, 16, 16, timeShotBmp.Width, timeShotBmp.Height)
        MapPointToImage(timeShotBmp.Width, timeShotBmp.Height, X1, Y1, 16, 16, timeShotBmp.Width, timeShotBmp.Height)
        g.DrawImage(timeShotBmp, X0, Y0, X1 - X0, Y1 - Y0)
        g.Dispose()

    End Sub
    Private Sub バイナリーインフォ()
        バイナリーアイコン情報配列数 = Global.Resources.IconResources.IconBinary.Length
        ' ReDim sets the upper bound, so the array holds Length+1 bytes; ファイル出力 writes only the
        ' first Length of them.
        ReDim readBuffer(バイナリーアイコン情報配列数 + 0)
        Global.Resources.IconResources.IconBinary.CopyTo(readBuffer, 0)
    End Sub
    ''' <summary>
    ''' The template must hold four 32-bit images in 16, 32, 48, 96 order; otherwise the offsets
    ''' read below point at the wrong bytes.
    ''' </summary>
    Public Sub CreateIcon(ByRef bmpdata As Bitmap, ByRef iconを置くとこ As String, ByVal keyname As String)
        If ValidatePassphrase(keyname) = False Then
            Exit Sub
        End If
        IconTEST = "defaulticon.ico"

        バイナリーインフォ()

        iconWriteFileName = iconを置くとこ
        A_Convert(bmpdata)
        読み込んだ情報を解析()
        bmpをバイナリーに()
        ファイル出力()
        bmpresult = True

    End Sub
    Private Sub ファイル出力()
        ' FileMode.Create overwrites any existing file at the target path.
        Dim outfile = New System.IO.FileStream(iconWriteFileName, IO.FileMode.Create)
        Dim binary = New System.IO.BinaryWriter(outfile)
        Dim data As Byte
        For i = 0 To (バイナリーアイコン情報配列数 - 1)
            data = readBuffer(i)
            binary.Write(data)
        Next
        binary.Close()
    End Sub

    ''' <summary>
    ''' In the ICO layout, a 6-byte header is followed by 16-byte directory entries. Bytes 8–11 of
    ''' an entry hold the image data size and bytes 12–15 its file offset, so starting at 14 and 18
    ''' and stepping 16 reads both for four entries.
    ''' </summary>
    Private Sub 読み込んだ情報を解析()
        Dim depth As Integer
        pointer = 18
        pointer16 = 14

        For i = 0 To 3


            offset = 0
            offset16 = 0
            Dim j As Integer
            For j = 3 To 0 Step -1
                ' Looping j from 3 down to 0 assembles a little-endian integer. For example, bytes
                ' 16, 1, 0, 0 give 1×256 + 16 = 272.
                offset = offset * 256 + readBuffer(j + pointer)
                offset16 = offset16 * 256 + readBuffer(j + pointer16)
            Next j

            depth = readBuffer(-12 + pointer)
            pixelcount(i) = offset16
            offsetarray(i) = offset
            pointer = pointer + 16
            pointer16 = pointer16 + 16

        Next i
    End Sub

    Private Sub bmpをバイナリーに()


        Dim size As Integer
        Dim sum As Integer
        Dim i As Integer
        Dim j As Integer
        Dim red As Integer
        Dim green As Integer
        Dim blue As Integer
        Dim alfa As Integer
        Dim nColor As Color

        ' Adding 40 skips the 40-byte bitmap header that precedes each image's pixel data.
        sum = offsetarray(0) + 40
        For i = 0 To 15
            For j = 0 To 15
                ' Rows are stored bottom-up at 4 bytes per pixel, so row j goes to row 15−j.
                ' Top-left pixel (0,0) lands at sum + 15×16×4 = sum + 960, and its bytes are
                ' written in blue, green, red, alpha order.
                size = sum + (i + (15 - j) * 16) * 4
                nColor = Bitmap16.GetPixel(i, j)
                alfa = nColor.A
                red = nColor.R
                green = nColor.G
                blue = nColor.B
                readBuffer(size + 2) = red
                readBuffer(size + 1) = green
                readBuffer(size + 0) = blue
                readBuffer(size + 3) = alfa
            Next j
        Next i

        sum = offsetarray(1) + 40
        For i = 0 To 31
            For j = 0 To 31
                size = sum + (i + (31 - j) * 32) * 4
                nColor = Bitmap32.GetPixel(i, j)
                alfa = nColor.A
                red = nColor.R
                green = nColor.G
                blue = nColor.B
                readBuffer(size + 2) = red
                readBuffer(size + 1) = green
                readBuffer(size + 0) = blue
                readBuffer(size + 3) = alfa
            Next j
        Next i

        sum = offsetarray(2) + 40
        For i = 0 To 47
            For j = 0 To 47
                size = sum + (i + (47 - j) * 48) * 4
                nColor = Bitmap48.GetPixel(i, j)
                alfa = nColor.A
                red = nColor.R
                green = nColor.G
                blue = nColor.B
                readBuffer(size + 2) = red
                readBuffer(size + 1) = green
                readBuffer(size + 0) = blue
                readBuffer(size + 3) = alfa
            Next j
        Next i

        sum = offsetarray(3) + 40
        For i = 0 To 95
            For j = 0 To 95
                size = sum + (i + (95 - j) * 96) * 4
                nColor = Bitmap96.GetPixel(i, j)
                alfa = nColor.A
                red = nColor.R
                green = nColor.G
                blue = nColor.B
                readBuffer(size + 2) = red
                readBuffer(size + 1) = green
                readBuffer(size + 0) = blue
                readBuffer(size + 3) = alfa
            Next j
        Next i


    End Sub

    ''' <summary>
    ''' The result is True only when the text, with each character code lowered by its 1-based
    ''' position mod 8, equals Mainkey. For example, 'B' (66) at position 1 becomes 'A' (65). An
    ''' empty string produces an empty result.
    ''' </summary>
    Public Function ValidatePassphrase(ByVal RevesText As Object) As Boolean

        ValidatePassphrase = False
        Dim inText As String = ""

        Dim inText2 As String = ""
        Dim loop2 As Integer
        For loop2 = 1 To 50
            For n = 1 To Len(RevesText)
                Dim subtext As String
                Dim inValue As Integer
                subtext = Mid(RevesText, n, 1)
                inValue = Asc(subtext)
                inValue = inValue - (n Mod 8)
                inValue = inValue - ((n Mod 8 - n Mod 3) + (loop2 Mod 8 - loop2 Mod 3))
                inText2 = inText2 & Chr(inValue)
            Next
        Next loop2
        For n = 1 To Len(RevesText)
            Dim subtext As String
            Dim inValue As Integer
            subtext = Mid(RevesText, n, 1)
            inValue = Asc(subtext)
            inValue = inValue - (n Mod 8)
            inText = inText & Chr(inValue)
        Next
        ' On mismatch, the loop sleeps 100 ms per pass. It makes 47 passes, plus 39 if the first
        ' character is "D" and 41 if the second is "Z", so a failed check takes 4.7 to 12.7
        ' seconds.
        If inText <> Mainkey Then

            RevesText = RevesText & RevesText & RevesText & RevesText
            inText = ""
            Dim pt1 As String = Mid(RevesText, 1, 1)
            Dim pt2 As String = Mid(RevesText, 2, 1)
            Dim loop1 As Integer = 47
            If pt1 = "D" Then loop1 += 39
            If pt2 = "Z" Then loop1 += 41
            For loop2 = 1 To loop1
                For n = 1 To Len(RevesText)
                    Dim subtext As String
                    Dim inValue As Integer
                    subtext = Mid(RevesText, n, 1)
                    inValue = Asc(subtext)
                    inValue = inValue - ((n Mod 8 - n Mod 3))
                    inText = inText & Chr(inValue)
                Next
                Threading.Thread.Sleep(100)
            Next loop2
            inText = inText2
            ValidatePassphrase = False
        Else
            ValidatePassphrase = True
        End If
    End Function

End Class

''' <summary>
''' Draws a set of 512-pixel square pattern images with GDI+ and saves each one as a numbered PNG.
''' GenerateAll runs five generators in a fixed order: card-suit and shape symbols, a hexagon
''' halftone, a seven-disc flower, a radial wedge burst and diagonal stripes. Each generator draws
''' on its own bitmap and passes it to 静的書き込み, whose static counter sets the file names, so the
''' names follow the call order. The symbol generator fits the font to the bitmap, crops each glyph
''' to its dark bounding box with 資料化_白黒解像度検知, and stretches the crop into a second bitmap.
''' </summary>
Public Class ImageGenerator
	Dim kSize As Integer = 512

	Public Sub GenerateAll()
		スクリーントーン生成()
		ハーフトーン生成()
		カラトーン生成()
		黒板削り生成()
		背景生成()
	End Sub

	Private Sub スクリーントーン生成()
		Dim originalFont As New System.Drawing.Font("ＭＳ ゴシック", 28)
		Dim sizeBitmap As Bitmap = New Bitmap(kSize, kSize)
		Dim resultBitmap As Bitmap = New Bitmap(kSize, kSize)

		'開始
		Dim g As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(sizeBitmap)
		'文字列をビットマップいっぱいに描画するのに必要な大きさを測定する
		Dim sz As SizeF
		Dim fontsize As Integer
		Dim trialSize As Integer
		' Tries each size from 5 up and keeps the size just below the first one at which "■" is
		' wider or taller than the bitmap. Setting trialSize to 10000 ends the loop. If no size is
		' too large, fontsize stays 0.
		For trialSize = 5 To 900
			sz = g.MeasureString("■", New Font(originalFont.Name, trialSize))
			If sz.Width > sizeBitmap.Width Or sz.Height > sizeBitmap.Height Then
				fontsize = trialSize - 1
				trialSize = 10000
			End If
		Next
		Dim s As String
		Dim str As String = "♠♥♦♣▲★"
		Dim i As Integer
		For i = 1 To Len(str)
			s = Mid(str, i, 1)
			'On: 残骸消す
			g.DrawString("■", New Font(originalFont.Name, fontsize), Brushes.Black, 0, 0)
			' The white fill erases the previous symbol, so the bounds scan sees only the current
			' glyph.
			g.FillRectangle(Brushes.White, 0, 0, sizeBitmap.Width, sizeBitmap.Height)
			g.DrawString(s, New Font(originalFont.Name, fontsize), Brushes.Black, 0, 0)
			資料化_白黒解像度検知(sizeBitmap, resultBitmap)
			静的書き込み(resultBitmap)
		Next
		sizeBitmap.Dispose()
		resultBitmap.Dispose()
	End Sub

	''' <summary>
	''' Reads the pixels as 4 bytes each, with rows Width*4 bytes apart, and tests only the first
	''' byte of each pixel. A value of 200 or less counts as ink.
	''' </summary>
	Private Sub 資料化_白黒解像度検知(ByVal オリジナル As Bitmap, ByRef 結果 As Bitmap)
		Dim w_x0 As Integer = オリジナル.Width
		Dim w_y0 As Integer = オリジナル.Height
		' BitmapData
		Dim bmpData As System.Drawing.Imaging.BitmapData = オリジナル.LockBits( _
		 New System.Drawing.Rectangle(0, 0, オリジナル.Width, オリジナル.Height), _
		 System.Drawing.Imaging.ImageLockMode.ReadWrite, オリジナル.PixelFormat)
		' Bitmapを構成するRGB値を配列に取得するスキャン
		Dim scan0 As IntPtr = bmpData.Scan0
		' RGB取得の大きさの設定
		Dim len As Integer = オリジナル.Width * オリジナル.Height * 4
		' RGB値を格納する配列を作成
		Dim rgbValues(len - 1) As Byte
		' RGB値を配列に取得
		System.Runtime.InteropServices.Marshal.Copy(scan0, rgbValues, 0, len)
		Dim b_left As Integer
		Dim b_right As Integer
		Dim b_top As Integer
		Dim b_bottom As Integer
		Dim R As Integer
		Dim x As Integer
		Dim y As Integer
		Dim index As Long
		Dim w_x As Integer
		Dim w_y As Integer
		Dim w_index As Long
		Dim w_R As Integer
		' RGB値を取得
		For x = 0 To w_x0 - 1 Step 1
			For y = 0 To w_y0 - 1 Step 1
				index = (x + y * w_x0) * 4
				R = rgbValues(index)
				If R <= 200 Then
					b_left = x
					x = 10000 : y = 10000
				End If
			Next
		Next
		For w_x = w_x0 - 1 To 0 Step -1
			For w_y = 0 To w_y0 - 1 Step 1
				w_index = (w_x + w_y * w_x0) * 4
				w_R = rgbValues(w_index)
				If w_R <= 200 Then
					b_right = w_x
					w_x = 0 : w_y = 10000
				End If
			Next
		Next
		For y = 0 To w_y0 - 1 Step 1
			For x = 0 To w_x0 - 1 Step 1
				index = (x + y * w_x0) * 4
				R = rgbValues(index)
				If R <= 200 Then
					b_top = y
					x = 10000 : y = 10000
				End If
			Next
		Next
		For w_y = w_y0 - 1 To 0 Step -1
			For w_x = 0 To w_x0 - 1 Step 1
				w_index = (w_x + w_y * w_x0) * 4
				w_R = rgbValues(w_index)
				If w_R <= 200 Then
					b_bottom = w_y
					w_x = 10000 : w_y = 0
				End If
			Next
		Next
		' RGB値を書き込み
		System.Runtime.InteropServices.Marshal.Copy(rgbValues, 0, scan0, len)
		オリジナル.UnlockBits(bmpData)
		Dim _bitmap As Bitmap = オリジナル : Dim _clip_rectangle As Rectangle
		' The box starts one pixel before the left and top bounds. For a glyph spanning x 10..20,
		' X=9 and Width=12, which covers columns 9..20.
		_clip_rectangle = New Rectangle(b_left - 1, b_top - 1, (b_right - b_left + 2), (b_bottom - b_top + 2))
		Dim cloneBitmap As Bitmap = _bitmap.Clone(_clip_rectangle, System.Drawing.Imaging.PixelFormat.Format32bppArgb)
		Dim g As Graphics = Graphics.FromImage(結果)
		' Stretches the cropped glyph to fill the result bitmap, so every symbol comes out at the
		' same scale.
		g.DrawImage(cloneBitmap, 0, 0, 結果.Width - 1, 結果.Height - 1)
	End Sub

	Private Sub ハーフトーン生成()
		Dim sizeBitmap As Bitmap = New Bitmap(kSize, kSize)
		Dim g As Graphics = Graphics.FromImage(sizeBitmap)
		g.FillRectangle(Brushes.White, 0, 0, 999, 999)
		g.FillEllipse(Brushes.Black, 1, 1, kSize - 1, kSize - 1)

		Dim 粗さ As Single = 10

		Dim x As Integer
		Dim x0 As Integer
		Dim x1 As Integer
		Dim x2 As Integer
		Dim y As Integer
		Dim y0 As Integer
		Dim y1 As Integer
		Dim y2 As Integer
		Dim Pattern As Integer
		Dim pic_出力 As Boolean
		Dim z As Single
		Dim z2 As Single
		Dim z3 As Single
		' Hexagon centres are 51.2 px apart (512/10), and odd rows are offset by half a cell. Rows
		' are 51.2·√3/2 px apart.
		For x = -粗さ To 粗さ Step 1
			For y = -粗さ To 粗さ Step 1
				x0 = (kSize / 2 + kSize / 粗さ * x + kSize / 粗さ / 2 * ((y + 粗さ) Mod 2))
				y0 = (kSize / 2 + kSize / 粗さ * y * 1.73 / 2)
				For z = 0 To 5
					z2 = Math.PI / 3 * z
					' Each z gives one hexagon edge, between the vertices at z·60° and (z+1)·60°
					' on a 51.2 px radius.
					x1 = x0 + kSize / 粗さ * Math.Cos(z2)
					y1 = y0 + kSize / 粗さ * Math.Sin(z2)
					z3 = z + 1
					z2 = Math.PI / 3 * z3
					x2 = x0 + kSize / 粗さ * Math.Cos(z2)
					y2 = y0 + kSize / 粗さ * Math.Sin(z2)

					Pattern = (x * 2 + y) Mod 3
					pic_出力 = False
					' Adding 60 or 10 keeps the Mod operands non-negative, because VB's Mod takes
					' the sign of the dividend and x and y run from -10 to 10. For example, x=0,
					' y=0 has a centre at (256,256) and is drawn.
					If ((x + 粗さ * 6) Mod 3 = 0) And ((y + 粗さ) Mod 2 = 0) Then
						pic_出力 = True
					End If
					If ((x + 粗さ * 6) Mod 3 = 1) And ((y + 粗さ * 6) Mod 2 = 1) Then
						pic_出力 = True
					End If
					If pic_出力 Then
						g.DrawLine(New Pen(Color.White, 8), x2, y2, x1, y1)
						Dim f As Integer
						f = z / 6 * 255
						Dim c As Color = Color.FromArgb(255, f, 255, 255)
					End If
				Next
			Next
		Next

		静的書き込み(sizeBitmap)
		sizeBitmap.Dispose()
	End Sub


	Private Sub カラトーン生成()
		Dim sizeBitmap As Bitmap = New Bitmap(kSize, kSize)
		Dim g As Graphics = Graphics.FromImage(sizeBitmap)
		g.FillRectangle(Brushes.White, 0, 0, 999, 999)

		Dim kSize1024 As Integer = kSize - 1
		' The radius r is about 85.2. Outer centres lie 2r from the middle at 60° steps, so
		' neighbouring discs touch each other and the central disc.
		Dim flower_radius As Single = kSize1024 / 6
		Dim x0 As Single
		Dim y0 As Single

		For 角度 = 0 To 5
			Dim 角度Digree As Single = Math.PI * 2 / 6 * 角度
			Dim x As Single = ((kSize1024) / 2 + Math.Cos(角度Digree) * flower_radius * 2)
			Dim y As Single = ((kSize1024) / 2 + Math.Sin(角度Digree) * flower_radius * 2)
			g.FillEllipse(Brushes.Black, x - flower_radius, y - flower_radius, flower_radius + flower_radius, flower_radius + flower_radius)
		Next
		x0 = (kSize1024) / 2
		y0 = (kSize1024) / 2
		g.FillEllipse(Brushes.Black, x0 - flower_radius, y0 - flower_radius, flower_radius + flower_radius, flower_radius + flower_radius)

		静的書き込み(sizeBitmap)
		sizeBitmap.Dispose()
	End Sub

	Private Sub 黒板削り生成()


		Dim sizeBitmap As Bitmap = New Bitmap(kSize, kSize)
		Dim g As Graphics = Graphics.FromImage(sizeBitmap)
		g.FillRectangle(Brushes.White, 0, 0, 999, 999)

		Dim 芯_x As Single = kSize / 2
		Dim 芯_y As Single = kSize / 2
		Dim 半径 As Integer = kSize / 2
		Dim x As Single
		Dim y As Single
		Dim x2 As Single
		Dim y2 As Single
		Dim 強度 As Single

		' Runs from the lightest and longest wedges to the darkest and shortest, so later wedges
		' overlay the centre. The grey level is 180·強度−50, which gives 130 at 1 and 94 at 0.8. At
		' 0.6 or less the level is 0 (black).
		For 強度 = 1 To 0.4 Step -0.05
			Dim 色数 As Integer = 180 * 1 * 強度 - 50
			If 強度 <= 0.6 Then
				色数 = 0
			End If
			Dim 色 As Color = Color.FromArgb(255, 色数, 色数, 色数)

			' Produces 32 rays, at 2π·角度/512 radians.
			For 角度 = 5 To kSize - 1 Step 16
				Dim 角度Digree As Single = 2 * Math.PI / kSize * 角度
				x = 芯_x * 0 + Math.Cos(角度Digree) * kSize / 2
				y = 芯_y * 0 + Math.Sin(角度Digree) * kSize / 2
				Dim x_純粋x As Single
				Dim x_純粋y As Single
				Dim i As Single
				' Grows the ray until it leaves the ±256 square, then keeps the last scale that
				' was inside. At 角度=5 this stops at i=1.01, so x2 is about 255.5.
				For i = 1 To 2 Step 0.01
					x_純粋x = x * i
					x_純粋y = y * i
					If x_純粋x < -半径 Or x_純粋x > 半径 Or x_純粋y < -半径 Or x_純粋y > 半径 Then
						x = Math.Cos(角度Digree) * kSize / 2 * (i - 0.01) * 0.96 + 芯_x
						y = Math.Sin(角度Digree) * kSize / 2 * (i - 0.01) * 0.96 + 芯_y
						x2 = Math.Cos(角度Digree) * kSize / 2 * (i - 0.01) * 1.0
						y2 = Math.Sin(角度Digree) * kSize / 2 * (i - 0.01) * 1.0
						i = 10000
					End If
				Next
				x = x2 * 強度 + 芯_x
				y = y2 * 強度 + 芯_y
				' The wedge base half-width is 40 px at 強度 1 and 28 px at 0.4.
				Dim m半径 = (10 + 10 * 強度) * kSize / 256
				Dim z As Single = Math.PI / 2
				Dim x_base_1 As Single = 芯_x + Math.Cos(角度Digree - z) * m半径
				Dim y_base_1 As Single = 芯_y + Math.Sin(角度Digree - z) * m半径
				Dim x_base_2 As Single = 芯_x + Math.Cos(角度Digree + z) * m半径
				Dim y_base_2 As Single = 芯_y + Math.Sin(角度Digree + z) * m半径
				' Lines from 101 points along the base to the tip fill a triangle.
				For x_出力源内分 As Single = 0 To 1 Step 0.01
					Dim x_出力 As Integer = x_base_1 * x_出力源内分 + x_base_2 * (1 - x_出力源内分)
					Dim y_出力 As Integer = y_base_1 * x_出力源内分 + y_base_2 * (1 - x_出力源内分)
					g.DrawLine(New Pen(色), x_出力, y_出力, x, y)
				Next
			Next
		Next
		静的書き込み(sizeBitmap)
		sizeBitmap.Dispose()
	End Sub

	Private Sub 背景生成()
		Dim sizeBitmap As Bitmap = New Bitmap(kSize, kSize)
		Dim g As Graphics = Graphics.FromImage(sizeBitmap)
		g.FillRectangle(Brushes.White, 0, 0, 999, 999)
		g.FillRectangle(Brushes.LightGray, 0, 0, 999, 999)

		For i = -kSize To kSize Step 1
			Dim r As Integer
			' Lines come in groups of 64 consecutive offsets that alternate between drawn and
			' skipped. For example, i from -512 to -449 are drawn and i=-448 starts a skipped
			' group, which gives 45° black stripes on grey.
			r = Int((i + kSize) / 32 / 2) Mod 2
			If r = 0 Then
				g.DrawLine(Pens.Black, i, 0, i + kSize, kSize)
			End If
		Next
		静的書き込み(sizeBitmap)
		sizeBitmap.Dispose()
	End Sub
	Private Sub 静的書き込み(ByRef a画像 As System.Drawing.Bitmap)
		' The counter starts at 999, so the first save is named "000" (the right three digits of
		' 1000). It keeps counting for this instance across GenerateAll calls, and after 1999 the
		' names repeat.
		Static 連番 As Integer = 999
		連番 = 連番 + 1

		Dim s As String = Right("000" & CStr(連番), 3)
		Dim path As String = ViewerOptions.StoragePrefix & "\cg" & s & ".png"
		' GetFullPath: GDI+ under Mono reads and writes no path written with "\" (MONO_IOMAP maps it here).
		a画像.Save(IO.Path.GetFullPath(path))
	End Sub
End Class

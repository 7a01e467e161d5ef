' A countdown kitchen timer form that, once per wall-clock second, redraws a 48×48 round clock
' face and quantizes it onto the palette of an embedded 8-bit icon template. It then patches the
' template's pixel and mask bytes, writes the result to a file under the roaming application-data
' folder and reloads it as the form icon. Presets, a minutes/seconds entry and a time-of-day entry
' all set the remaining-seconds counter 秒進め. The tick handler decrements that counter and
' resynchronizes it against the absolute target 未来_到着時刻 after long gaps. At zero it opens
' ReminderForm, flashes the form, plays sounds and ends the process when the counter reaches -32,
' while command-line options /timer and /clock can set and start the countdown during load.
Imports System.IO
Imports App.Resources

Namespace Forms
Public Class KitchenTimerForm
    ''' <summary>
    ''' Named mutex taken at load; if another process already holds it, this instance closes it and
    ''' exits before any other setup.
    ''' </summary>
    Public SingleInstanceMutex As System.Threading.Mutex
    ''' <summary>
    ''' Canvas for the clock face; クロック表示生成 replaces it on each redraw and clones it into 後bmp and
    ''' the picture boxes.
    ''' </summary>
    Private アイコン画像 As Bitmap = New Bitmap(48, 48)
    Public AppDataFolder As String = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)
    ''' <summary>
    ''' Created at load if absent; the generated icon file is written here.
    ''' </summary>
    Public IconFolder As String = AppDataFolder & "\Galrero\DragDrop\"
    Private 初期起動場所 As String
    Private 新アイコン名 As String = "IconNew.ico"
    Private 初期アイコン名 As String = "初期アイコン.ico"
    ''' <summary>
    ''' Count of bytes アイコン保存 writes. Load sets it to 3774, which is the mask start 3390 (1086 +
    ''' 48*48 pixel bytes) plus 48 mask rows of 8 bytes.
    ''' </summary>
    Private アイコンサイズ As Integer = 2238
    ''' <summary>
    ''' Load replaces both sound buffers with arrays sized from the embedded streams, so the
    ''' declared sizes are not the ones played.
    ''' </summary>
    Private ピン音(20000) As Byte
    Private ポピン音(20000) As Byte
    ''' <summary>
    ''' Byte image of the icon template: filled from InitialIcon48, its pixel bytes (from 1086) and
    ''' mask bytes (from 3390) patched by 減色変換 and 透過マスク書込, then written out by アイコン保存.
    ''' </summary>
    Private アイコンデータ(11500) As Byte
    ''' <summary>
    ''' Maps quantized channel levels 0–5 (value / 51) to a template palette index; 0 means not yet
    ''' assigned, so black is stored as 256 and パレット照合 turns that into index 0.
    ''' </summary>
    Private パレット(6, 6, 6) As Integer
    ''' <summary>
    ''' 1-based lists of palette cells that パレット作成 left unassigned; 未割当数 is their count.
    ''' </summary>
    Private 未割当_赤(8) As Integer
    Private 未割当_緑(8) As Integer
    Private 未割当_青(8) As Integer
    Private 未割当数 As Integer
    Private 横サイズ As Integer = 48
    Private 縦サイズ As Integer = 48
    ''' <summary>
    ''' Copy of the latest clock face, read pixel by pixel by 減色変換.
    ''' </summary>
    Private 後bmp As New Bitmap(100, 100)
    ''' <summary>
    ''' Preview of the quantized colors, shown in ClockIconBox after each build.
    ''' </summary>
    Private 後bmp色 As New Bitmap(100, 100)
    ''' <summary>
    ''' Pixel bytes follow the 256 four-byte palette entries that パレット作成 reads from offset 62 (62 +
    ''' 256*4 = 1086).
    ''' </summary>
    Private Const ピクセル開始番地 As Integer = 1086
    ''' <summary>
    ''' Set to 1 where the clock face is fully transparent; cleared by 透過クリア and turned into mask
    ''' bits by 透過マスク書込.
    ''' </summary>
    Private 透過ドット(100, 100) As Byte
    Private 保存場所_ICON10 As String = IconFolder & "\icon10.ico"
    Private 時刻指定フラグ As Boolean = False
    ''' <summary>
    ''' Absolute end time; set on Start, by time-of-day entry and by command-line parsing, and used
    ''' both to force zero and to resynchronize 秒進め.
    ''' </summary>
    Private 未来_到着時刻 As Date
    Private 年変化 As Integer
    ''' <summary>
    ''' Remaining seconds; decremented once per wall-clock second and kept going negative after
    ''' expiry to drive the alarm phase (flash parity, sounds, exit at -32).
    ''' </summary>
    Private 秒進め As Integer = 600
    ''' <summary>
    ''' True until load has built the first icon; preset and option handlers check it to skip the
    ''' redraw and rebuild while the form is still loading.
    ''' </summary>
    Private カウンタースタート As Boolean = True
    ''' <summary>
    ''' When True the face shows total minutes, e.g. 3725 seconds as 62:05 instead of 1:02:05.
    ''' </summary>
    Private 分のみ表示 As Boolean = False
    Private 最小化状態 As Boolean = False
    ''' <summary>
    ''' Time of the last played sound; 効果音制作 allows only one sound per distinct seconds value.
    ''' </summary>
    Private 音_変化前時刻 As Date = Now
    ''' <summary>
    ''' Re-entrancy guard for the spin-box handlers: their own Value assignments raise ValueChanged
    ''' again, and those nested calls exit at once.
    ''' </summary>
    Private チェック中 As Boolean = False
    ''' <summary>
    ''' Set by the first Start; the tick handler then minimizes the form on the next tick where 秒進め
    ''' is a multiple of 3.
    ''' </summary>
    Private チェック_最小化命令 As Boolean = False
    ''' <summary>
    ''' Time of the latest Start press; the tick handler measures seconds from it to decide when to
    ''' minimize.
    ''' </summary>
    Private 未来_離れる時刻 As Date

    ''' <summary>
    ''' Load order matters: the mutex check exits early for a second instance, and the template is
    ''' loaded before 制作 patches it. The 10-minute preset and command-line processing run while
    ''' カウンタースタート is still True, so they only set 秒進め or start the timer before the 制作 that writes
    ''' the icon file the form then loads.
    ''' </summary>
    Private Sub 起動処理(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load

        SingleInstanceMutex = New System.Threading.Mutex(False, "簡易Timer161120")
        ' WaitOne with a zero timeout returns False at once when another process owns the mutex.
        If SingleInstanceMutex.WaitOne(0, False) = False Then
            SingleInstanceMutex.Close()
            End
        End If

        アイコンサイズ = 3774

        If System.IO.Directory.Exists(IconFolder) = False Then System.IO.Directory.CreateDirectory(IconFolder)

        Me.Left = 128
        Me.Top = 128

        Dim 現在0 As Date = Now()
        Dim 変数0 As Date = CDate(Now().Year & "/" & Now().Month & "/" & Now().Day)
        年変化 = CInt(DateDiff(DateInterval.Year, 変数0, 現在0))

        Me.表示更新()

        初期起動場所 = Application.StartupPath

        アイコンサイズ = 3774
        横サイズ = 48
        縦サイズ = 48

        ' Each buffer is two elements longer than its stream (New Byte(n + 1) holds n + 2
        ' elements); only the first n bytes are read into it.
        Dim hh As Integer = CInt(IconResources.PinStream.Length)
        ピン音 = New Byte(hh + 1) {}
        IconResources.PinStream.Read(ピン音, 0, hh)
        Dim hh2 As Integer = CInt(IconResources.PinPopStream.Length)
        ポピン音 = New Byte(hh2 + 1) {}
        IconResources.PinPopStream.Read(ポピン音, 0, hh2)

        初期アイコン読込()
        ' Raises 十分選択, which only sets 秒進め to 600 because カウンタースタート is still True; command-line
        ' options can override it next.
        Me.TenMinuteRadio.Checked = True
        Me.コマンドライン処理(sender, e)
        Call 制作()
        Me.カウンタースタート = False
        Me.Icon = System.Drawing.Icon.ExtractAssociatedIcon(保存場所_ICON10)

        Me.Show()

        ' Shown modally, so the Load handler does not return until this dialog closes.
        Dim fa As New StartupCheckForm()
        fa.ShowDialog()

    End Sub

    Private Sub ボタン1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles SideButton.Click

    End Sub

    Private Sub 表示更新()
        Call クロック表示生成()
    End Sub

    ''' <summary>
    ''' Renders the face from 秒進め. Negative values draw the word 時間 on a disk whose colors alternate
    ''' by parity; otherwise a white disk with a red ring shows the time text, filled yellow on
    ''' highlight seconds. The text also goes to TimeLabel, and the image is cloned into 後bmp and
    ''' both picture boxes.
    ''' </summary>
    Private Sub クロック表示生成()

        アイコン画像 = New Drawing.Bitmap(48, 48)
        Dim gr As Graphics = Graphics.FromImage(アイコン画像)

        gr.FillEllipse(Brushes.White, 0, 0, 48, 48)
        gr.FillEllipse(Brushes.Violet, 0, 0, 48, 48)

        If 秒進め < 0 Then
            Dim フォント13 As New Font(" ", 12, System.Drawing.FontStyle.Bold)

            ' Font fit: tries sizes from 40 downward; the first size whose text is at most 46
            ' pixels wide sets i1 to 1 so the decrement ends the loop, leaving that font in place.
            ' If none fits, the size-5 font remains.
            Dim i1 As Integer = 40
            Do
                フォント13.Dispose()
                フォント13 = New Font(" ", i1, System.Drawing.FontStyle.Bold)
                Dim サイ2 As SizeF = gr.MeasureString("時間", フォント13)
                If サイ2.Width <= 46 Then i1 = 1
                i1 += -1
            Loop While i1 >= 5
            Dim wsize21 As SizeF = gr.MeasureString("時間", フォント13)
            Dim 中央座標2_横 As Single = CSng((48 / 2) - (wsize21.Width / 2))
            Dim 中央座標2_縦 As Integer = CInt((48 / 2) - (wsize21.Height / 2) + 2)

            ' Parity test that also works for negatives: Int floors, so -4 gives -2*2 = -4 (even
            ' branch) and -3 gives -2*2 = -4, not -3 (odd branch).
            If Int(秒進め / 2) * 2 = 秒進め Then
                gr.FillEllipse(Brushes.Orange, 0, 0, 48, 48)
                Dim 赤色 As New SolidBrush(Color.Red)
                gr.DrawString("時間", フォント13, 赤色, 中央座標2_横 - 1, 中央座標2_縦 - 0)
                gr.DrawString("時間", フォント13, 赤色, 中央座標2_横 + 1, 中央座標2_縦 - 0)
                gr.DrawString("時間", フォント13, 赤色, 中央座標2_横 - 0, 中央座標2_縦 - 1)
                gr.DrawString("時間", フォント13, 赤色, 中央座標2_横 - 0, 中央座標2_縦 + 1)
                gr.DrawString("時間", フォント13, Brushes.White, 中央座標2_横, 中央座標2_縦)
                赤色.Dispose()
            Else
                gr.FillEllipse(Brushes.DarkCyan, 0, 0, 48, 48)
                gr.DrawString("時間", フォント13, Brushes.White, 中央座標2_横 - 1, 中央座標2_縦 - 0)
                gr.DrawString("時間", フォント13, Brushes.White, 中央座標2_横 + 1, 中央座標2_縦 - 0)
                gr.DrawString("時間", フォント13, Brushes.White, 中央座標2_横 - 0, 中央座標2_縦 - 1)
                gr.DrawString("時間", フォント13, Brushes.White, 中央座標2_横 - 0, 中央座標2_縦 + 1)
                gr.DrawString("時間", フォント13, Brushes.Blue, 中央座標2_横, 中央座標2_縦)
            End If
            フォント13.Dispose()
        Else
            gr.FillEllipse(Brushes.White, 0, 0, 48, 48)

            Using 赤ペン As New Pen(Color.Red, 3)
                gr.DrawEllipse(赤ペン, 0, 0, 48, 48)
            End Using
            ' And binds tighter than Or: highlight on every whole minute, every tenth second in
            ' the last minute, and odd seconds in the last five; e.g. 600, 50 and 3 highlight,
            ' while 55 and 4 do not.
            If 秒進め Mod 60 = 0 Or 秒進め <= 60 And 秒進め Mod 10 = 0 Or 秒進め <= 5 And 秒進め Mod 2 = 1 Then
                gr.FillEllipse(Brushes.Yellow, 0, 0, 48, 48)
                Using 青ペン As New Pen(Color.Blue, 3)
                    gr.DrawEllipse(青ペン, 0, 0, 48, 48)
                End Using
            End If
            Dim 中央座標_横 As Integer = 2
            Dim 中央座標_縦 As Integer = 11
            Dim 時_数 As Integer
            Dim 分_数 As Integer
            Dim 秒_数 As Integer

            時_数 = CInt(Int(秒進め / 3600))
            分_数 = CInt(Int(秒進め / 60))
            分_数 = CInt(Int(秒進め / 60) - (時_数 * 60))
            秒_数 = 秒進め - (分_数 * 60) - (時_数 * 3600)

            ' Example 3725: hours 1, minutes 62 - 60 = 2, seconds 5, giving 1:02:05; 125 gives
            ' 2:05. Minutes are zero-padded only when an hour part precedes them or they exceed 9.
            Dim 文字列 As String = ""
            If 時_数 >= 10 Then
                文字列 = Strings.Right("00" & 時_数, 2) & ":"
            ElseIf 時_数 >= 1 Then
                文字列 = Strings.Right("00" & 時_数, 1) & ":"
            End If
            If 分_数 >= 10 Or 時_数 >= 1 Then
                文字列 = 文字列 & Strings.Right("00" & 分_数, 2) & ":"
            Else
                文字列 = 文字列 & Strings.Right("00" & 分_数, 1) & ":"
            End If
            If 分_数 >= 100 Then
                文字列 = Strings.Right("000" & 分_数, 3) & ":"
            End If
            ' Overrides the prefix with total minutes, so hours never appear; e.g. 3725 gives
            ' 62:05.
            If 分のみ表示 = True Then
                分_数 = CInt(Int(秒進め / 60))
                文字列 = 分_数 & ":"
            End If
            ' Below one minute this replaces any prefix, including the minutes-only one, so 45
            ' shows as 0:45.
            If 秒進め < 60 Then
                文字列 = "0" & ":"
            End If
            文字列 = 文字列 & Strings.Right("00" & 秒_数, 2)
            Me.TimeLabel.Text = 文字列

            Dim フォント As New Font(" ", 7, System.Drawing.FontStyle.Bold)

            ' Same font fit as the overtime branch, applied to the time string.
            Dim i1 As Integer = 40
            Do
                フォント.Dispose()
                フォント = New Font(" ", i1, System.Drawing.FontStyle.Bold)
                Dim サイズ As SizeF = gr.MeasureString(文字列, フォント)
                If サイズ.Width <= 46 Then i1 = 1
                i1 += -1
            Loop While i1 >= 5
            Dim wsize As SizeF = gr.MeasureString(文字列, フォント)
            中央座標_横 = CInt((48 / 2) - (wsize.Width / 2) - 1 + 1)
            中央座標_縦 = CInt((48 / 2) - (wsize.Height / 2))

            '太い白文字
            For i As Integer = -1 To 1 Step 1
                ' Nine offset white draws around the center form a one-pixel halo before the black
                ' text goes on top.
                For j As Integer = -1 To 1 Step 1
                    gr.DrawString(文字列, フォント, System.Drawing.Brushes.White, 中央座標_横 + i, 中央座標_縦 + j)
                Next j
            Next i
            gr.DrawString(文字列, フォント, System.Drawing.Brushes.Black, 中央座標_横, 中央座標_縦)
            フォント.Dispose()

        End If

        gr.Dispose()
        後bmp = CType(アイコン画像.Clone(), Bitmap)
        ' Each picture box gets its own clone, separate from the canvas that the next redraw
        ' replaces.
        Me.ClockIconBox.Image = CType(アイコン画像.Clone(), Bitmap)
        Me.ClockIconBoxTwo.Image = CType(アイコン画像.Clone(), Bitmap)
    End Sub

    ''' <summary>
    ''' Copies the embedded template into アイコンデータ; the resource must be at most 11501 bytes to fit
    ''' the array.
    ''' </summary>
    Private Sub 初期アイコン読込()
        Dim i As Integer
        For i = 0 To IconResources.InitialIcon48.Length - 1
            アイコンデータ(i) = IconResources.InitialIcon48(i)
        Next i
    End Sub

    ''' <summary>
    ''' Builds the level-to-index table from the template's 256 four-byte palette entries at offset
    ''' 62, stored blue, green, red. Only entries whose three channels are all multiples of 51 are
    ''' recorded; e.g. entry 37 with blue 102, green 0, red 255 gives パレット(5, 0, 2) = 37.
    ''' </summary>
    Private Sub パレット作成()
        Dim r_今 As Integer

        r_今 = 0
        Do

            Dim iu As Integer

            For iu = 0 To 15
                ' r_今 0–15 and iu 0–15 together cover each index 0–255 once.
                Dim 開始番地 As Integer = ((r_今 + (iu * 16)) * 4) + 62
                Dim フ As Boolean = True
                Dim 赤 As Integer = アイコンデータ(開始番地 + 2)
                Dim 緑 As Integer = アイコンデータ(開始番地 + 1)
                Dim 青 As Integer = アイコンデータ(開始番地 + 0)

                If 赤 <> 0 And 赤 <> 51 And 赤 <> 102 And 赤 <> 153 And 赤 <> 204 And 赤 <> 255 Then フ = False
                If 緑 <> 0 And 緑 <> 51 And 緑 <> 102 And 緑 <> 153 And 緑 <> 204 And 緑 <> 255 Then フ = False
                If 青 <> 0 And 青 <> 51 And 青 <> 102 And 青 <> 153 And 青 <> 204 And 青 <> 255 Then フ = False

                If フ = True Then
                    赤 = CInt(赤 / 51)
                    緑 = CInt(緑 / 51)
                    青 = CInt(青 / 51)

                    パレット(赤, 緑, 青) = r_今 + (iu * 16)

                    ' Black is stored as 256 rather than its index so that 0 can still mean
                    ' unassigned; パレット照合 converts it to index 0.
                    If 赤 = 0 And 緑 = 0 And 青 = 0 Then
                        パレット(赤, 緑, 青) = 256
                    End If
                End If

            Next iu
            r_今 = r_今 + 1

        Loop While r_今 <= 15

        ' Collects cells that no template entry filled, counting from 1.
        For i0 As Integer = 0 To 5
            For i1 As Integer = 0 To 5
                For i2 As Integer = 0 To 5
                    If パレット(i0, i1, i2) = 0 Then
                        未割当数 += 1                       '配列の数
                        未割当_赤(未割当数) = i0
                        未割当_緑(未割当数) = i1
                        未割当_青(未割当数) = i2
                    End If
                Next i2
            Next i1
        Next i0

        ' Each unassigned cell copies the cell reached by replacing any zero level with 1, e.g.
        ' (0, 3, 5) copies (1, 3, 5).
        For idx As Integer = 1 To 未割当数                                 '0の色をもっとも近い色で埋めます
            Dim s As Integer = 未割当_赤(idx)
            Dim t As Integer = 未割当_緑(idx)
            Dim u As Integer = 未割当_青(idx)
            Dim t_現 As Integer = s
            Dim g_現 As Integer = t
            Dim b_現 As Integer = u
            If s = 0 Then t_現 = 1
            If t = 0 Then g_現 = 1
            If u = 0 Then b_現 = 1

            パレット(s, t, u) = パレット(t_現, g_現, b_現)
        Next idx

    End Sub

    ''' <summary>
    ''' Quantizes each pixel of 後bmp to the palette and writes its index into the pixel bytes,
    ''' bottom row first: pixel (0, 0) lands at 1086 + 47*48 = 3342 and (47, 47) at 1133. Fully
    ''' transparent pixels get index 10 and a 透過ドット flag for the mask.
    ''' </summary>
    Private Sub 減色変換()
        Dim x As Integer
        Dim y As Integer
        Dim r_開始アドレス As Integer

        Dim r_透過色赤 As Integer
        Dim 色 As System.Drawing.Color
        Dim s As Integer
        Dim t As Integer
        Dim u As Integer
        For x = 0 To (横サイズ - 1)
            For y = 0 To (縦サイズ - 1)
                ' Reset per pixel; パレット照合 then fills it with the palette index.
                r_透過色赤 = 0
                '読込前のBMP1ドット色
                色 = 後bmp.GetPixel(x, y)
                s = 色.R
                t = 色.G
                u = 色.B
                パレット照合(s, t, u, r_透過色赤)

                '読込後のBMP1ドット色
                r_開始アドレス = x + ((縦サイズ - 1 - y) * 横サイズ) + ピクセル開始番地

                ' Transparency is judged on the original alpha and overrides the index from the
                ' lookup.
                If 色.A = 0 Then
                    r_透過色赤 = 10
                    透過ドット(x, y) = 1
                End If
                後bmp色.SetPixel(x, y, Color.FromArgb(s, t, u))
                アイコンデータ(r_開始アドレス) = CByte(r_透過色赤)
            Next y
        Next x

        ' Replaces the face set by クロック表示生成 with the quantized preview.
        Me.ClockIconBox.Image = 後bmp色

    End Sub

    ''' <summary>
    ''' Rounds each channel to the nearest multiple of 51 and returns, through the ByRef arguments,
    ''' both the snapped channel values and the palette index. Examples: 25 gives level 0, 26 gives
    ''' level 1 (26 + 25.5 = 51.5, / 51, floored), 230 gives level 5, written back as 255.
    ''' </summary>
    Private Sub パレット照合(ByRef a_赤 As Object, ByRef a_緑 As Object, ByRef a_青 As Object, ByRef aa_何番目 As Object)
        Dim s As Integer
        Dim t As Integer
        Dim u As Integer
        Dim v As Integer = 51
        s = CInt(Int((a_赤 + (v / 2)) / v))
        t = CInt(Int((a_緑 + (v / 2)) / v))
        u = CInt(Int((a_青 + (v / 2)) / v))
        aa_何番目 = パレット(s, t, u)
        ' Undoes the black marker stored by パレット作成.
        If aa_何番目 = 256 Then aa_何番目 = 0
        a_赤 = s * v
        a_緑 = t * v
        a_青 = u * v
    End Sub

    ''' <summary>
    ''' Clears a 97 by 97 block of the flag array, which covers the 48 by 48 area 減色変換 writes.
    ''' </summary>
    Private Sub 透過クリア()
        Dim r_F As Integer
        Dim r_F2 As Integer
        For r_F = 0 To 96
            For r_F2 = 0 To 96
                透過ドット(r_F, r_F2) = 0
            Next r_F2
        Next r_F

    End Sub

    Private Sub 透過マスク作成()
        透過マスク書込()
    End Sub

    ''' <summary>
    ''' Sets one bit per flagged pixel in the 1-bit mask after the pixel bytes (3390 = 1086 +
    ''' 48*48): 8 bytes per row, bottom row first, leftmost pixel in the high bit. E.g. x 10, y 0
    ''' gives byte 3390 + 1 + 47*8 = 3767, value 2^(7 - 2) = 32. Bits are only ORed in, so mask bits
    ''' already set in the template stay set.
    ''' </summary>
    Private Sub 透過マスク書込()
        Dim r_X As Integer
        Dim r_Y As Integer

        For r_X = 0 To 47
            For r_Y = 0 To 47
                If 透過ドット(r_X, r_Y) = 1 Then
                    Dim r_F As Double = 3390 + Int(r_X / 8) + ((47 - r_Y) * 8)
                    ' Mod binds tighter than minus, so this is 7 - (x Mod 8).
                    Dim r_G As Double = 2 ^ (7 - r_X Mod 8)
                    アイコンデータ(CInt(r_F)) = CByte(アイコンデータ(CInt(r_F)) Or CLng(r_G))
                End If
            Next r_Y
        Next r_X
    End Sub

    ''' <summary>
    ''' Writes the first アイコンサイズ bytes of the image; FileMode.Create replaces any earlier file.
    ''' </summary>
    Private Sub アイコン保存()
        Dim ファイル As New FileStream(保存場所_ICON10, FileMode.Create)
        Dim 書込 As New BinaryWriter(ファイル)
        Dim 値 As Byte
        For i As Integer = 0 To アイコンサイズ - 1
            値 = アイコンデータ(i)
            書込.Write(値)
        Next i
        書込.Close()
    End Sub

    ''' <summary>
    ''' Order matters: palette table before quantizing, flags cleared before 減色変換 sets them, face
    ''' redrawn so 後bmp holds the current time, mask written after the flags exist, and the file
    ''' saved before it is loaded as the form icon.
    ''' </summary>
    Private Sub 制作()
        Call パレット作成()
        Call 透過クリア()
        Call 表示更新()
        Call 減色変換()
        Call 透過マスク作成()
        Call アイコン保存()
        Me.Icon = System.Drawing.Icon.ExtractAssociatedIcon(保存場所_ICON10)
    End Sub

    ''' <summary>
    ''' Runs on each TickTimer tick but does its per-second work only when the wall-clock second
    ''' changes, so the countdown rate does not depend on the timer interval.
    ''' </summary>
    Private Sub たいまー動作(ByVal sender As Object, ByVal e As EventArgs) Handles TickTimer.Tick
        ' Resynchronizes 秒進め after a long stall, before this tick's decrement.
        Call 秒数変更()
        ' Static: holds the second seen on the previous tick; on the first call it starts as the
        ' current second, so that tick exits.
        Static 変化前 As Integer = Now.Second
        Dim 変化後_秒 As Integer = Now.Second

        If 変化前 = 変化後_秒 Then Exit Sub
        変化前 = 変化後_秒
        '****************秒ごと生成処理
        秒進め -= 1

        ' Keeps 制作 from starting again while an earlier call is still running.
        Static ボタン禁止 As Boolean = False
        If ボタン禁止 = False Then
            ボタン禁止 = True
            制作()
            ボタン禁止 = False
        End If
        '最小化状態
        If チェック_最小化命令 = True AndAlso 秒進め Mod 3 = 0 Then
            チェック_最小化命令 = False
            Me.WindowState = FormWindowState.Minimized
            最小化状態 = True
        End If
        ' A disabled Start button means the countdown is running. More than 10 seconds after Start
        ' the form minimizes once, and at 59 seconds past each whole minute since Start a restored
        ' window is minimized again.
        If Me.StartButton.Enabled = False Then
            Dim 変動値分 As Long = DateDiff(DateInterval.Second, 未来_離れる時刻, Now())
            If 最小化状態 = False AndAlso 変動値分 > 10 Then
                Me.WindowState = FormWindowState.Minimized
                最小化状態 = True
            End If
            If 変動値分 Mod 60 = 59 Then
                If Me.WindowState = FormWindowState.Normal Then
                    Me.WindowState = FormWindowState.Minimized
                    最小化状態 = True
                End If
            End If
        Else
            最小化状態 = False
        End If

        Static 終了1 As Boolean = False
        ' Wall-clock check: once the target time passes, 秒進め is forced to 0 a single time, even if
        ' decrements fell behind.
        Dim 引き算時_秒 As Long = DateDiff(DateInterval.Second, Now(), 未来_到着時刻)
        If 引き算時_秒 <= 0 AndAlso 終了1 = False Then
            秒進め = 0
            終了1 = True
        End If
        '最後の処理
        Static 終了2 As Boolean = False

        ' Alarm phase: the reminder window opens once, the form hides if it was minimized, labels
        ' switch to zero, the form flashes each second, and the process ends when the counter
        ' reaches -32.
        If 秒進め <= 0 Then
            Static 終了4 As Boolean = False
            If 終了4 = False Then
                終了4 = True
                Dim 問対話 As New ReminderForm()
                問対話.Show()
                If Me.WindowState = FormWindowState.Minimized Then
                    Me.Hide()
                End If
            End If

            StopButton.Text = "終了"
            StartButton.Text = "00:00"
            TimeLabel.Text = "00:00"
            ' The ending message appears two seconds after zero.
            If 秒進め <= -2 Then
                EndingLabel.Text = "時間になりました"
                EndingLabel.Width = TimeLabel.Left + TimeLabel.Width
            End If
            終了表示点滅()
            Me.Refresh()

            ' Exclamation on multiples of 8 (0, -8, -16, -24), the pop sound on other seconds; -7
            ' floors to -8, so it takes the else branch.
            If Int(秒進め / 8) * 8 = 秒進め Then
                Try
                    Call 効果音制作("Exclamation")
                Catch ex As Exception
                End Try
            Else
                Try
                    Call 効果音制作("SoundinポピンData")
                Catch ex1 As Exception
                End Try
            End If
            If 秒進め <= -32 Then
                End
            End If
            ' If the alarm phase is reached while minimized, restoring the window later closes the
            ' form and ends the process.
            If Me.WindowState = FormWindowState.Minimized Then 終了2 = True
        ElseIf 秒進め Mod 60 = 0 Then
            ' Minute-boundary chimes: any minute up to 10, multiples of 10 up to 60, and every
            ' multiple of 30; e.g. 20 and 90 minutes chime, 45 does not.
            Dim 分_1_2 As Integer = CInt(Int(秒進め / 60))
            Dim 分基数10 As Integer = 分_1_2 Mod 10
            Dim 分基数30 As Integer = 分_1_2 Mod 30
            If 分_1_2 <= 10 Or 分_1_2 <= 60 And 分基数10 = 0 Or 分基数30 = 0 Then
                Try
                    Call 効果音制作("SoundWinピンData")
                Catch ex As Exception
                End Try
            End If
        ElseIf 秒進め <= 5 Then
            ' Chime on each of the last five seconds.
            Try
                Call 効果音制作("SoundWinピンData")
            Catch ex As Exception
            End Try

        End If
        If 終了2 = True AndAlso Me.WindowState = FormWindowState.Normal Then
            Me.TickTimer.Enabled = False
            Me.Close()
            End
        End If
    End Sub

    ''' <summary>
    ''' Plays the named sound only when the current seconds value differs from that of the last
    ''' play, which limits sounds to one per second across all callers. An unrecognized name plays
    ''' nothing but still uses up that second.
    ''' </summary>
    Private Sub 効果音制作(ByVal 種類 As String)
        Static 待機時間音 As Integer = 0
        Dim 変化後_秒 As Date = Now()

        If 変化後_秒.Second <> 音_変化前時刻.Second Then
            音_変化前時刻 = 変化後_秒
            待機時間音 = 0
            Select Case 種類
                Case "Exclamation"
                    My.Computer.Audio.PlaySystemSound(System.Media.SystemSounds.Exclamation)
                Case "Asterisk"
                    My.Computer.Audio.PlaySystemSound(System.Media.SystemSounds.Asterisk)
                Case "SoundinポピンData"
                    My.Computer.Audio.Play(ポピン音, AudioPlayMode.Background)
                Case "SoundWinピンData"
                    My.Computer.Audio.Play(ピン音, AudioPlayMode.Background)
            End Select
        End If

    End Sub

    ''' <summary>
    ''' Measures whole seconds since the previous call. A gap over 4 seconds arms a two-step
    ''' countdown; when it reaches zero an asterisk sounds and 秒進め is reset from the target time.
    ''' E.g. a 10-second stall sets 2, which drops to 1 in the same call, and the next
    ''' changed-second call resynchronizes.
    ''' </summary>
    Private Sub 秒数変更()
        Static 待機時間 As Integer = 0
        Static 変化前 As Date = Now()
        Dim 変化後 As Date = Now()
        Dim 経過秒 As Integer = CInt(DateDiff(DateInterval.Second, 変化前, 変化後))

        ' Repeated calls within the same second are ignored.
        If 経過秒 = 0 Then Exit Sub

        変化前 = 変化後
        '秒数調整
        If 経過秒 > 4 Then
            待機時間 = 2
        End If
        If 待機時間 > 0 Then
            待機時間 = 待機時間 - 1
            If 待機時間 = 0 Then
                Try
                    Call 効果音制作("Asterisk")
                Catch ex As Exception
                End Try
                Dim 変動時_秒 As Long = DateDiff(DateInterval.Second, Now(), 未来_到着時刻)
                秒進め = CInt(変動時_秒)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Each preset sets the remaining seconds; during load it stops there, otherwise the face and
    ''' icon are rebuilt.
    ''' </summary>
    Private Sub 三十秒選択(ByVal sender As Object, ByVal e As EventArgs) Handles ThirtySecondRadio.CheckedChanged
        秒進め = 30

        If カウンタースタート = True Then Exit Sub
        表示更新()
        制作()
    End Sub

    Private Sub 一分選択(ByVal sender As Object, ByVal e As EventArgs) Handles OneMinuteRadio.CheckedChanged
        秒進め = 60

        If カウンタースタート = True Then Exit Sub
        表示更新()
        制作()
    End Sub

    Private Sub 三分選択(ByVal sender As Object, ByVal e As EventArgs) Handles ThreeMinuteRadio.CheckedChanged
        秒進め = 180

        If カウンタースタート = True Then Exit Sub
        表示更新()
        制作()
    End Sub

    Private Sub 五分選択(ByVal sender As Object, ByVal e As EventArgs) Handles FiveMinuteRadio.CheckedChanged
        秒進め = 300

        If カウンタースタート = True Then Exit Sub
        表示更新()
        制作()
    End Sub

    Private Sub 十分選択(ByVal sender As Object, ByVal e As EventArgs) Handles TenMinuteRadio.CheckedChanged
        秒進め = 600

        If カウンタースタート = True Then Exit Sub
        表示更新()
        制作()
    End Sub

    Private Sub 十五分選択(ByVal sender As Object, ByVal e As EventArgs) Handles FifteenMinuteRadio.CheckedChanged
        秒進め = 900

        If カウンタースタート = True Then Exit Sub
        表示更新()
        制作()
    End Sub

    Private Sub 三十分選択(ByVal sender As Object, ByVal e As EventArgs) Handles ThirtyMinuteRadio.CheckedChanged
        秒進め = 1800

        If カウンタースタート = True Then Exit Sub
        表示更新()
        制作()
    End Sub

    Private Sub 一時間選択(ByVal sender As Object, ByVal e As EventArgs) Handles OneHourRadio.CheckedChanged
        秒進め = 3600

        If カウンタースタート = True Then Exit Sub
        表示更新()
        制作()
    End Sub

    Private Sub 九十分選択(ByVal sender As Object, ByVal e As EventArgs) Handles NinetyMinuteRadio.CheckedChanged
        秒進め = 5400

        If カウンタースタート = True Then Exit Sub
        表示更新()
        制作()
    End Sub

    Private Sub 二時間選択(ByVal sender As Object, ByVal e As EventArgs) Handles TwoHourRadio.CheckedChanged
        秒進め = 7200

        If カウンタースタート = True Then Exit Sub
        表示更新()
        制作()
    End Sub

    Private Sub 三時間選択(ByVal sender As Object, ByVal e As EventArgs) Handles ThreeHourRadio.CheckedChanged
        秒進め = 10800

        If カウンタースタート = True Then Exit Sub
        表示更新()
        制作()
    End Sub

    ''' <summary>
    ''' Seeds 秒進め from the minute and second spinners, e.g. 2 and 30 give 150, and enables those
    ''' spinners only while this option is checked.
    ''' </summary>
    Private Sub 時間指定_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles CustomTimeRadio.CheckedChanged
        秒進め = CType(MinutesInput.Value * 60 + SecondsInput.Value, Integer)
        If カウンタースタート = True Then Exit Sub
        Dim チェック入力 As Boolean = False
        If Me.CustomTimeRadio.Checked = True Then チェック入力 = True Else チェック入力 = False
        SecondsInput.Enabled = チェック入力
        MinutesInput.Enabled = チェック入力
        MinutesUnitLabel.Enabled = チェック入力
        SecondsUnitLabel.Enabled = チェック入力
        表示更新()
        制作()

    End Sub

    ''' <summary>
    ''' Keeps the custom duration within 5 seconds to 599:59: a total of 5 seconds or less forces
    ''' the seconds spinner to 5, and 600 minutes becomes 599:59. The guard stops the Value
    ''' assignments here from running the seconds handler.
    ''' </summary>
    Private Sub 分_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles MinutesInput.ValueChanged
        If チェック中 = True Then
            Exit Sub
        End If
        チェック中 = True
        秒進め = CType(MinutesInput.Value * 60 + SecondsInput.Value, Integer)

        If 秒進め <= 5 Then
            Me.SecondsInput.Value = 5
        End If
        秒進め = CType(MinutesInput.Value * 60 + SecondsInput.Value, Integer)
        If MinutesInput.Value = 600 Then
            MinutesInput.Value = 599
            SecondsInput.Value = 59
            秒進め = CType(MinutesInput.Value * 60 + SecondsInput.Value, Integer)
        End If
        チェック中 = False
        If カウンタースタート = True Then Exit Sub
        表示更新()
        制作()

    End Sub

    ''' <summary>
    ''' Seconds spinner with carry and borrow: 60 becomes 0 with one more minute (held at 59 when
    ''' minutes exceed 598), -1 becomes 59 with one less minute, and under one minute the values 1–4
    ''' become 5.
    ''' </summary>
    Private Sub 秒_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles SecondsInput.ValueChanged

        If チェック中 = True Then Exit Sub
        チェック中 = True

        Do
            ' Static: the last value handled, so an unchanged value skips the adjustment block.
            Static 変化前直近秒数 As Integer = -1
            If SecondsInput.Value <> 変化前直近秒数 Then
                If SecondsInput.Value = 0 Then
                ElseIf MinutesInput.Value = 0 And SecondsInput.Value < 5 Then
                    SecondsInput.Value = 5
                ElseIf SecondsInput.Value = -1 Then
                    If MinutesInput.Value >= 1 Then
                        SecondsInput.Value = 59
                        SecondsInput.Refresh()
                        MinutesInput.Value -= 1
                        MinutesInput.Refresh()
                    End If
                ElseIf SecondsInput.Value = 60 Then
                    If MinutesInput.Value <= 598 Then
                        SecondsInput.Value = 0
                        SecondsInput.Refresh()
                        MinutesInput.Value += 1
                        MinutesInput.Refresh()
                    Else
                        SecondsInput.Value = 59
                    End If
                End If
            End If
            変化前直近秒数 = CType(SecondsInput.Value, Integer)
            ' A value still at -1 means the stored previous value matched it, as with its initial
            ' -1; setting -3 forces another pass through the adjustments.
            If SecondsInput.Value <> -1 Then Exit Do
            変化前直近秒数 = -3
        Loop

        秒進め = CType(MinutesInput.Value * 60 + SecondsInput.Value, Integer)
        ' A zero total (0 minutes, 0 seconds) becomes one second.
        If 秒進め = 0 Then
            SecondsInput.Value = 1
            秒進め = 1
        End If

        チェック中 = False

        If カウンタースタート = True Then Exit Sub
        表示更新()
        制作()
    End Sub

    ''' <summary>
    ''' Starts or resumes: the countdown continues from the current 秒進め, so the target time is
    ''' recomputed from now. Only the first press, while the caption is still 開始, arms the
    ''' auto-minimize.
    ''' </summary>
    Private Sub ボタン開始_Click(ByVal sender As Object, ByVal e As EventArgs) Handles StartButton.Click
        If StartButton.Text = "開始" Then
            チェック_最小化命令 = True
        End If

        StartButton.Text = "再開"
        未来_離れる時刻 = Now()
        TimeSettingsPanel.Enabled = False
        TickTimer.Enabled = True
        StartButton.Enabled = False
        StopButton.Enabled = True
        EndingLabel.Visible = True

        Dim 現在00 As Date = Now()
        現在00 = DateAdd(DateInterval.Second, 秒進め, 現在00)
        ClockTimeLabel.Text = Format(現在00, "HH:mm:ss")
        未来_到着時刻 = 現在00

        ' Time-of-day mode builds today's date at the chosen hour and minute; a time already past
        ' moves to the next day, e.g. at 23:50 a target of 00:10 gives -85200 + 86400 = 1200
        ' seconds.
        If ClockTimeRadio.Checked = True Then

            Dim 現在 As Date = Now()
            Dim 現在0 As Date = Now()
            Dim 変数0 As Date = CDate(Now().Year & "/" & Now().Month & "/" & Now().Day)
            年変化 = CInt(DateDiff(DateInterval.Year, 変数0, 現在0))
            Dim 変数X As Date = CDate(Now().Year & "/" & Now().Month & "/" & Now().Day & " " & HourInput.Value & ":" & MinuteInput.Value & ":" & "00")
            現在 = 変数X
            ClockTimeLabel.Text = Format(現在, "HH:mm:ss")
            未来_到着時刻 = 現在

            秒進め = CInt(DateDiff(DateInterval.Second, Now(), 未来_到着時刻))
            If 秒進め < 0 Then
                ' The two constants differ by one day, so this adds 86400 seconds.
                Dim 変数T1 As Date = CDate("2016/01/01 00:00:00")
                Dim 変数T2 As Date = CDate("2016/01/02 00:00:00")
                秒進め += DateDiff(DateInterval.Second, 変数T1, 変数T2)
                未来_到着時刻 = DateAdd(DateInterval.Day, 1, 未来_到着時刻)
            End If

        End If

    End Sub

    ''' <summary>
    ''' After expiry this button quits the program; before it, the button pauses by stopping the
    ''' timer and re-enabling the settings.
    ''' </summary>
    Private Sub ボタン停止_Click(ByVal sender As Object, ByVal e As EventArgs) Handles StopButton.Click
        If 秒進め <= 0 Then
            Me.TickTimer.Enabled = False
            Me.Close()
            End
        End If

        '再開時処理
        TimeSettingsPanel.Enabled = True
        TickTimer.Enabled = False
        StartButton.Enabled = True
        StopButton.Enabled = False
        最小化状態 = False

    End Sub

    ''' <summary>
    ''' Builds a 96 by 96 badge: red text on a transparent canvas, a grown color outline, a blur, a
    ''' circular crop, then a white ring and text on top. The result is shown in BlurredIconBox and
    ''' saved as a PNG in the current directory.
    ''' </summary>
    Private Sub ロゴ生成()
        Dim 文字色 As SolidBrush
        Dim 元画像 As New Drawing.Bitmap(96, 96)
        Dim 彩色Box1 As Bitmap
        Dim gr As Graphics = Graphics.FromImage(元画像)
        彩色Box1 = New Bitmap(96, 96)
        文字色 = New SolidBrush(Color.Red)
        Dim x As Integer
        Dim y As Integer
        x = 18
        y = 17
        gr.DrawString("簡易", New Font(" ", 17), 文字色, x, y)
        x = 8
        y = y + 32
        gr.DrawString("タイマー", New Font(" ", 17), 文字色, x, y)

        彩色Box1 = CType(元画像.Clone(), Bitmap)
        Dim 保色1 As System.Drawing.Color = System.Drawing.Color.Violet
        Dim 保色2 As System.Drawing.Color = System.Drawing.Color.Violet
        Dim 定色 As System.Drawing.Color

        '塗り
        For m As Integer = 1 To 5
            ' Eighty passes (5 × 16) each color every transparent pixel that has an opaque
            ' four-neighbor, growing the outline by one pixel per pass. The color changes on even
            ' i and is averaged with the previous one, so a step from violet to red gets an
            ' in-between shade.
            For i As Integer = 0 To 15
                Select Case i
                    Case 0
                        保色1 = System.Drawing.Color.Violet
                    Case 2
                        保色1 = System.Drawing.Color.Red
                    Case 4
                        保色1 = System.Drawing.Color.Yellow
                    Case 6
                        保色1 = System.Drawing.Color.Yellow
                    Case 8
                        保色1 = System.Drawing.Color.Lime
                    Case 10
                        保色1 = System.Drawing.Color.Cyan
                    Case 12
                        保色1 = System.Drawing.Color.Blue
                    Case 14
                        保色1 = System.Drawing.Color.Purple
                End Select

                Dim 赤1 As Integer = 保色1.R
                Dim 赤2 As Integer = 保色2.R
                Dim 赤 As Integer = CInt((赤1 + 赤2) / 2)
                Dim 緑1 As Integer = 保色1.G
                Dim 緑2 As Integer = 保色2.G
                Dim 緑 As Integer = CInt((緑1 + 緑2) / 2)
                Dim 青1 As Integer = 保色1.B
                Dim 青2 As Integer = 保色2.B
                Dim 青 As Integer = CInt((青1 + 青2) / 2)
                定色 = System.Drawing.Color.FromArgb(255, 赤, 緑, 青)
                保色2 = 保色1

                Dim X1 As Integer
                Dim Y1 As Integer
                ' Stopping one pixel short of each edge keeps the neighbor reads inside the
                ' bitmap. Reads come from 元画像 and writes go to 彩色Box1, which is copied back
                ' afterwards, so each pass sees only the previous pass.
                For X1 = 1 To 94
                    For Y1 = 1 To 94
                        Dim 点色 As Color = 元画像.GetPixel(X1, Y1)
                        If 点色.A = 0 Then
                            Dim 透0 As Color
                            Dim 透1 As Color
                            Dim 透2 As Color
                            Dim 透3 As Color
                            透0 = 元画像.GetPixel(X1, Y1 - 1)
                            透1 = 元画像.GetPixel(X1, Y1 + 1)
                            透2 = 元画像.GetPixel(X1 - 1, Y1)
                            透3 = 元画像.GetPixel(X1 + 1, Y1)
                            If 透0.A = 255 Or 透1.A = 255 Or 透2.A = 255 Or 透3.A = 255 Then
                                彩色Box1.SetPixel(X1, Y1, 定色)
                            End If
                        End If
                    Next Y1
                Next X1
                元画像 = CType(彩色Box1.Clone(), Bitmap)

            Next i
        Next m

        'ぼかし
        For m As Integer = 1 To 22
            ' Twenty-two passes replace each interior pixel with the mean of itself and its four
            ' neighbors, read from the previous pass's copy; alpha is forced to 255.
            For X2 As Integer = 1 To 94
                For Y2 As Integer = 1 To 94
                    定色 = 元画像.GetPixel(X2, Y2)
                    Dim 黒色0 As Color
                    黒色0 = 元画像.GetPixel(X2, Y2 - 1)
                    Dim 黒色1 As Color
                    黒色1 = 元画像.GetPixel(X2, Y2 + 1)
                    Dim 黒色2 As Color
                    黒色2 = 元画像.GetPixel(X2 - 1, Y2)
                    Dim 黒色3 As Color
                    黒色3 = 元画像.GetPixel(X2 + 1, Y2)

                    Dim 赤1 As Integer = 定色.R
                    Dim 赤0 As Integer = 黒色0.R
                    Dim 赤3 As Integer = 黒色1.R
                    Dim 赤2 As Integer = 黒色2.R
                    Dim 赤4 As Integer = 黒色3.R
                    Dim 赤 As Integer = CInt((赤1 + 赤0 + 赤3 + 赤2 + 赤4) / 5)
                    Dim 緑1 As Integer = 定色.G
                    Dim 緑0 As Integer = 黒色0.G
                    Dim 緑3 As Integer = 黒色1.G
                    Dim 緑2 As Integer = 黒色2.G
                    Dim 緑4 As Integer = 黒色3.G
                    Dim 緑 As Integer = CInt((緑1 + 緑0 + 緑3 + 緑2 + 緑4) / 5)
                    Dim 青1 As Integer = 定色.B
                    Dim 青0 As Integer = 黒色0.B
                    Dim 青3 As Integer = 黒色1.B
                    Dim 青2 As Integer = 黒色2.B
                    Dim 青4 As Integer = 黒色3.B
                    Dim 青 As Integer = CInt((青1 + 青0 + 青3 + 青2 + 青4) / 5)
                    定色 = System.Drawing.Color.FromArgb(255, 赤, 緑, 青)
                    彩色Box1.SetPixel(X2, Y2, 定色)
                Next Y2
            Next X2

            元画像 = CType(彩色Box1.Clone(), Bitmap)

        Next m

        gr = Graphics.FromImage(元画像)
        ' Clears pixels at distance 48 or more from (48, 48), e.g. corner (0, 0) at about 67.9 and
        ' edge midpoint (48, 0) at exactly 48.
        For x0 As Integer = -48 To 48
            For y0 As Integer = -48 To 48
                x = x0 + 48
                y = y0 + 48
                If 0 <= x And x <= 95 And 0 <= y And y <= 95 Then
                    Dim fx As Single = CSng(Math.Sqrt(Math.Pow(x0, 2) + Math.Pow(y0, 2)))
                    If fx >= 48 Then
                        元画像.SetPixel(x, y, Color.FromArgb(0, 0, 0, 0))
                    End If
                End If
            Next y0
        Next x0

        ' Drawn through a Graphics on the cropped image, so the ring and text sit over the blur.
        gr.DrawEllipse(New Pen(Color.White, 3), 0, 0, 95, 95)

        文字色 = New SolidBrush(Color.White)
        x = 18
        y = 17
        gr.DrawString("簡易", New Font(" ", 17), 文字色, x, y)
        x = 8
        y = y + 32
        gr.DrawString("タイマー", New Font(" ", 17), 文字色, x, y)

        BlurredIconBox.Image = 元画像

        元画像.Save("ぼかし色.png")

    End Sub

    Private Sub ペイント(ByVal sender As Object, ByVal e As PaintEventArgs) Handles MyBase.Paint

    End Sub

    ''' <summary>
    ''' Flashes the form only after zero, choosing colors by the parity of 秒進め. Adding 1000 keeps
    ''' the operand positive for every counter value reached before exit; e.g. -4 gives 996, even,
    ''' so the background turns yellow and the stop button red.
    ''' </summary>
    Private Sub 終了表示点滅()

        Dim 背景色 As Color
        Dim ボタン停止色 As Color

        Static 点B状態 As Boolean = False
        点B状態 = Not 点B状態

        If 秒進め > 0 Then Exit Sub

        背景色 = System.Drawing.Color.Gold
        ボタン停止色 = System.Drawing.Color.Yellow
        If (秒進め + 1000) Mod 2 = 0 Then
            背景色 = System.Drawing.Color.Yellow
            ボタン停止色 = System.Drawing.Color.Red
        End If
        Me.BackColor = 背景色
        TimeSettingsPanel.BackColor = 背景色
        EndingLabel.BackColor = 背景色
        StartButton.BackColor = 背景色
        StopButton.BackColor = ボタン停止色
        EndingLabel.Refresh()
        StopButton.Refresh()
        StartButton.Refresh()

    End Sub

    ''' <summary>
    ''' Takes the raw argument string, strips one double quote at each end and drops everything
    ''' before the first slash. It then handles /専 tokens repeatedly before /timer or /clock; each
    ''' of those two parses a time, sets 秒進め, rebuilds the icon and presses Start.
    ''' </summary>
    Private Sub コマンドライン処理(ByVal sender As Object, ByVal e As EventArgs)
        Dim 変数引数 As String
        Dim 代入_秒 As Integer = 0

        変数引数 = Command()
        If 変数引数 = "" Then Exit Sub

        Dim 変数1 As String = Mid(変数引数, 1, 1)
        If 変数1 = """" Then
            変数引数 = Mid(変数引数, 2, Len(変数引数) - 1)
        End If
        変数1 = Strings.Right(変数引数, 1)

        If 変数1 = """" Then
            変数引数 = Strings.Left(変数引数, Len(変数引数) - 1)
        End If
        ' Setting the loop variable to 10000 ends the loop at the first slash; with no slash the
        ' string is kept whole.
        For uu As Integer = 1 To Len(変数引数)
            変数1 = Mid(変数引数, uu, 1)
            If 変数1 = "/" Then
                変数引数 = Mid(変数引数, uu, Len(変数引数) - uu + 1)
                uu = 10000
            End If
        Next uu

        Dim r_対暇内容 As String
Again:
        ' Each return to Again follows a /専 token being stripped.
        If Len(変数引数) < 3 Then Exit Sub '3未満は無視

        ' Option names are compared case-insensitively, so /TIMER matches.
        r_対暇内容 = Mid(変数引数, 1, 6).ToLower        '先頭6文字を小文字に変換

        If Mid(変数引数, 1, 2) = "/専" Then
            CommandLine_該当_作業専用処理(変数引数)
            GoTo Again
        End If
        If r_対暇内容 = "/timer" Then
            Call 文字列秒変換(変数引数, 代入_秒)
            ' A zero result means nothing usable was parsed, and the command line is then ignored.
            If 代入_秒 = 0 Then Exit Sub

            秒進め = 代入_秒
            Call 表示更新()
            Call 制作()
            ボタン開始_Click(sender, e)
        ElseIf r_対暇内容 = "/clock" Then
            Call 文字列秒変換(変数引数, 代入_秒)
            If 代入_秒 = 0 Then Exit Sub

            秒進め = 代入_秒
            Call 表示更新()
            Call 制作()
            ボタン開始_Click(sender, e)
        End If

    End Sub

    ''' <summary>
    ''' Parses the text after the six-character option into up to three colon-separated digit
    ''' groups, skipping any other character. Three groups mean h:m:s, two m:s, one plain seconds:
    ''' /timer 1:30:00 gives 5400, /timer 2:30 gives 150. Fewer than four characters after the
    ''' option leave b_秒 untouched, so /timer 90 is ignored while /timer 1234 gives 1234.
    ''' </summary>
    Private Sub 文字列秒変換(ByVal a_秒 As String, ByRef b_秒 As Integer)
        Dim 第1値 As String = Nothing
        Dim 第2値 As String = Nothing
        Dim 第3値 As String = Nothing
        Dim 文字列数 As Integer = Len(a_秒)
        Dim 変数r_開始 As Integer = 6 + 1
        If 文字列数 - 変数r_開始 + 1 < 4 Then Exit Sub
        Dim v_漏文 As Integer = 1
        Dim 変数c_秒空 As String
        For r_秒開始 As Integer = 変数r_開始 To 文字列数
            変数c_秒空 = Mid(a_秒, r_秒開始, 1)
            If "0" <= 変数c_秒空 And 変数c_秒空 <= "9" Then
                If v_漏文 = 1 Then
                    第1値 &= 変数c_秒空
                ElseIf v_漏文 = 2 Then
                    第2値 &= 変数c_秒空
                ElseIf v_漏文 = 3 Then
                    第3値 &= 変数c_秒空
                End If
            ElseIf 変数c_秒空 = ":" Then
                v_漏文 += 1
            End If
        Next r_秒開始
        If 第3値 <> "" Then
            b_秒 = CInt(Val(第1値) * 3600 + Val(第2値) * 60 + Val(第3値))
        End If
        If 第3値 = "" Then
            b_秒 = CInt(Val(第1値) * 60 + Val(第2値))
        End If
        If 第2値 = "" Then
            b_秒 = CInt(Val(第1値))
        End If

        ' For /timer, durations under 600 minutes are copied into the spinners, and assignment
        ' errors are swallowed.
        If Mid(a_秒, 1, 6).ToLower = "/timer" Then
            Dim 分数 As Integer = CInt(Int(b_秒 / 60))
            Dim 秒数 As Integer = b_秒 - 分数 * 60
            If 分数 < 600 Then
                Try
                    MinutesInput.Value = 分数
                    SecondsInput.Value = 秒数
                Catch ex As Exception
                End Try
            End If
        End If
        Select Case Mid(a_秒, 1, 6).ToLower

            ' For /clock the value is a time of day: two groups are read as hours:minutes, and the
            ' result becomes the seconds remaining until then, wrapping past midnight. E.g. at
            ' 22:00:00, /clock 06:30 gives 23400 - 79200 + 86400 = 30600.
            Case "/clock"
                '時:分の指定は時刻として扱う
                If 第3値 = "" AndAlso 第2値 <> "" Then
                    b_秒 = CInt(Val(第1値) * 3600 + Val(第2値) * 60)
                End If
                ' Waits until the millisecond part is at most 200, so the whole-second difference
                ' is taken near the start of a second.
                Do
                    Dim ミリ秒 As Integer = Now.Millisecond
                    If ミリ秒 <= 200 Then Exit Do
                    Threading.Thread.Sleep(100)
                Loop

                Dim 現在秒 As Integer = Now.Hour * 3600 + Now.Minute * 60 + Now.Second
                ' A target equal to the current time counts as a full day ahead.
                If b_秒 > 現在秒 Then
                    b_秒 -= 現在秒
                Else
                    b_秒 = b_秒 - 現在秒 + 86400
                End If
                Try
                    HourInput.Value = CType(Val(第1値), Decimal)
                    MinuteInput.Value = CType(Val(第2値), Decimal)
                Catch ex As Exception
                End Try
                時刻指定フラグ = True
        End Select
        未来_到着時刻 = DateAdd(DateInterval.Second, b_秒, Now())

    End Sub

    ''' <summary>
    ''' Handles a leading /専 token by reading the text between the first slash and the next one. An
    ''' empty or listed token is stripped, leaving the rest from that next slash, e.g. /専簡T/timer
    ''' 5:00 becomes /timer 5:00. Any other token shows a message naming the executable and ends the
    ''' program; with no second slash only the last character remains, which the caller ignores as
    ''' too short.
    ''' </summary>
    Private Sub CommandLine_該当_作業専用処理(ByRef 引数 As String)
        Dim 変数1 As Integer = Len(引数)
        Dim 変数2 As String = Mid(引数, 2, Len(引数) - 1)
        For 位置 As Integer = 2 To Len(引数)
            Dim 文字 As String = Mid(引数, 位置, 1)
            If 文字 = "/" Then
                変数2 = Mid(引数, 2, 位置 - 2)
                変数1 = 位置
                位置 = 10000
            End If
        Next 位置

        Dim 変数3 As String = Mid(引数, 2, 1)

        If 変数3 = "専" Then

            If 変数2 = "" Then

            ElseIf 変数2 = "専用簡易タイマー" Then
            ElseIf 変数2 = "専用簡易タイマ" Then
            ElseIf 変数2 = "専用簡易タ" Then
            ElseIf 変数2 = "専簡タ" Then
            ElseIf 変数2 = "専簡T" Then
            ElseIf 変数2 = "専簡Ｔ" Then

            Else
                Dim ファイル名 As String = Path.GetFileName(Application.ExecutablePath)
                BeepTimer.Interval = 5000
                BeepTimer.Enabled = True
                MsgBox(引数 & vbCrLf & "このコマンドラインオプションは" & vbCrLf & "「" & ファイル名 & "」専用でないのが明白なので使用できません")
                End

            End If
            引数 = Mid(引数, 変数1, Len(引数) - 変数1 + 1)
        End If
    End Sub

    ''' <summary>
    ''' Seeds 秒進め from the duration spinners; when this option is checked, 時刻指定 then overwrites it
    ''' with the seconds until the chosen time of day.
    ''' </summary>
    Private Sub 時刻指定_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ClockTimeRadio.CheckedChanged
        秒進め = CType(MinutesInput.Value * 60 + SecondsInput.Value, Integer)
        If カウンタースタート = True Then Exit Sub
        Dim チェック入力 As Boolean = False
        If Me.ClockTimeRadio.Checked = True Then チェック入力 = True Else チェック入力 = False
        Call 時刻指定()
        HourInput.Enabled = チェック入力
        MinuteInput.Enabled = チェック入力
        HourUnitLabel.Enabled = チェック入力
        MinuteUnitLabel.Enabled = チェック入力
        表示更新()
        制作()

    End Sub

    ''' <summary>
    ''' Computes 秒進め and the target from today's date at the hour and minute spinners, moves a past
    ''' time to the next day, and redraws the face without rebuilding the icon file.
    ''' </summary>
    Private Sub 時刻指定()
        If Me.ClockTimeRadio.Checked = True Then
            Dim 現在 As Date = Now()
            Dim 現在0 As Date = Now()
            Dim 変数0 As Date = CDate(Now().Year & "/" & Now().Month & "/" & Now().Day)
            年変化 = CInt(DateDiff(DateInterval.Year, 変数0, 現在0))
            Dim 変数X As Date = CDate(Now().Year & "/" & Now().Month & "/" & Now().Day & " " & HourInput.Value & ":" & MinuteInput.Value & ":" & "00")
            現在 = 変数X
            ClockTimeLabel.Text = Format(現在, "HH:mm:ss")
            未来_到着時刻 = 現在
            秒進め = CInt(DateDiff(DateInterval.Second, Now(), 未来_到着時刻))
            If 秒進め < 0 Then
                Dim 変数T1 As Date = CDate("2016/01/01 00:00:00")
                Dim 変数T2 As Date = CDate("2016/01/02 00:00:00")
                秒進め += DateDiff(DateInterval.Second, 変数T1, 変数T2)
                未来_到着時刻 = DateAdd(DateInterval.Day, 1, 未来_到着時刻)
            End If
            Call クロック表示生成()
        End If
    End Sub

    ''' <summary>
    ''' Wraps the hour spinner: 24 becomes 0 and -1 becomes 23.
    ''' </summary>
    Private Sub 時_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles HourInput.ValueChanged
        If チェック中 = True Then Exit Sub
        チェック中 = True
        If HourInput.Value = 24 Then
            HourInput.Value = Decimal.Zero
        End If
        If HourInput.Value = -1 Then
            HourInput.Value = 23
        End If
        Call 時刻指定()
        チェック中 = False

    End Sub

    ''' <summary>
    ''' The minute spinner wraps with a carry into the hour, e.g. 23:59 stepped up becomes 0:00 and
    ''' 0:00 stepped down becomes 23:59. The guard keeps the hour assignments from running the hour
    ''' handler, so the hour wrap is done here.
    ''' </summary>
    Private Sub 分指定_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles MinuteInput.ValueChanged
        If チェック中 = True Then Exit Sub
        チェック中 = True
        If MinuteInput.Value = 60 Then
            MinuteInput.Value = Decimal.Zero
            If HourInput.Value = 23 Then
                HourInput.Value = Decimal.Zero
            Else
                HourInput.Value += Decimal.One
            End If
        End If
        If MinuteInput.Value = -1 Then
            MinuteInput.Value = 59
            If HourInput.Value = Decimal.Zero Then
                HourInput.Value = 23
            Else
                HourInput.Value -= Decimal.One
            End If
        End If

        Call 時刻指定()
        チェック中 = False
    End Sub

    ''' <summary>
    ''' Toggles the minutes-only display; when the check box value changes, its handler also derives
    ''' the flag and redraws before this method redraws again.
    ''' </summary>
    Private Sub 時刻ラベル_Click(ByVal sender As Object, ByVal e As EventArgs) Handles TimeLabel.Click

        分のみ表示 = Not 分のみ表示
        HourMinuteCheck.Checked = Not 分のみ表示
        Call 表示更新()
        Call 制作()

    End Sub

    ''' <summary>
    ''' Checked means hours are shown; during load the flag is set but nothing is redrawn.
    ''' </summary>
    Private Sub 時分チェック_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles HourMinuteCheck.CheckedChanged
        分のみ表示 = Not HourMinuteCheck.Checked

        If カウンタースタート = True Then Exit Sub
        Call 表示更新()
        Call 制作()

    End Sub

    Private Sub フォームの大きさ(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Resize

    End Sub
End Class
End Namespace

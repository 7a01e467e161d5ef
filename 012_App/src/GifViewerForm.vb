' Shows one image in a small window centred over a panel of the main form, scaled to a share of
' the main form's height, with a label of caption, annotation, pixel size and check counts. A
' still image is shown directly. An image with more than one frame is copied into a Gif folder
' under ApplicationData and reopened from the copy. From then on, each FrameTimer tick calls
' RenderNextFrame, which picks the frame from elapsed time and the frame delay, draws it into
' CompositeFrame and sets the next timer interval; the tick then shows a clone of it. IsBusy keeps
' renders from overlapping, and closing the window deletes the copies and refreshes the main form.
Imports System.IO

Public Class GifViewerForm
    Public FilePath As String = "" 'メインフォームから画像ファイル名を受け取る
    Public IsMarked As Boolean = False
    Public HasLoadError As Boolean = False '画像が読み込めなかったことを示す
    Public TotalCount As Integer = 0
    Public Annotation As String = ""
    Public Caption As String = ""
    Public CheckedCount As Integer = 0
    ''' <summary>
    ''' Starts as a 1x1 bitmap so the Dispose at the start of drawing in RenderNextFrame always has
    ''' an object to release.
    ''' </summary>
    Public CompositeFrame As Bitmap = New Bitmap(1, 1) '表示用に描画した現在のフレーム
    Public GifImage As Bitmap '読み込んだ画像
    Public FrameCount As Integer
    Public CurrentFrame As Integer = 0
    Public IsAnimated As Boolean = False
    Public IsStopped As Boolean = False
    Public ScaleFactor As Single = 1 'フレーム間隔に掛ける倍率
    Public IsFastPlayback As Boolean = False
    Public IsDirty As Boolean = False
    Public LoopCompleted As Boolean = False
    Public Separator As String = "  "
    Public IsLoaded As Boolean = False
    Public CopiedFilePath As String
    ''' <summary>
    ''' Set while loading or rendering; RenderNextFrame waits in 30 ms steps while it is True.
    ''' </summary>
    Public IsBusy As Boolean = False '描画処理の重複実行防止用
    ''' <summary>
    ''' Time gathered since the last frame change; whole intervals are taken off when frames
    ''' advance, and the rest carries over to the next call.
    ''' </summary>
    Public ElapsedMs As Integer = 0 'Timerタイマー時間調節用
    ''' <summary>
    ''' Current frame delay in ms, already multiplied by ScaleFactor; 80 when no delay can be read.
    ''' </summary>
    Public 間隔_現在 As Integer = 80 'Timerタイマー時間調節用
    ''' <summary>
    ''' How many frames beyond one the last catch-up passed over; -1 is only a starting value inside
    ''' that loop.
    ''' </summary>
    Public FramesSkipped As Integer = 0
    Private dimension As System.Drawing.Imaging.FrameDimension = New System.Drawing.Imaging.FrameDimension(Global.Media.Assets.UntitledImage.FrameDimensionsList(0)) '画像フレームデータ
    Public RenderMs As Integer
    Public SourcePath As String = "#"
    ''' <summary>
    ''' Set by each timer tick so that a RenderNextFrame waiting on IsBusy returns instead of
    ''' sleeping on the UI thread.
    ''' </summary>
    Public CancelRequested As Boolean = False

    Sub New()
        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Clears the recording flag, removes the copied files, then shows the main form again and
    ''' repaints its picture boxes.
    ''' </summary>
    Private Sub Form1_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        AppState.IsRecording = False
        File削除()

        With AppState.MainFormInstance
            .Hidden = False
            .pic_all.Refresh()
            .PictureBamen定位置.Refresh()
            .pic_up.Refresh()
            .pic_disable.Refresh()
            .Frm画像起動1つ目更新中 = True
        End With
    End Sub

    ''' <summary>
    ''' The window is placed twice: first by its outer size while nearly transparent, then by its
    ''' client size once it has been fitted to the image.
    ''' </summary>
    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        AppState.IsRecording = True
        Me.Left = AppState.MainFormInstance.Left + AppState.MainFormInstance.PictureBamen定位置.Left + ((AppState.MainFormInstance.PictureBamen定位置.Width / 2) - (Me.Width / 2)) '起動時の左上の位置を決定
        Me.Top = AppState.MainFormInstance.Top + AppState.MainFormInstance.PictureBamen定位置.Top + ((AppState.MainFormInstance.PictureBamen定位置.Height / 2) - (Me.Height / 2))
        Me.Opacity = 0.01 '透明度
        Dim file As String = ""
        Dim ImageWidth As Integer
        Dim ImageHeight As Integer
        ' LoadImage swallows its own open failure, which leaves GifImage as Nothing or disposed,
        ' so reading Width throws and the failure path below runs.
        Try
            LoadImage(FilePath)
            ImageWidth = GifImage.Width
            ImageHeight = GifImage.Height
        Catch
            AppState.ShowInfoMessage("画像が読み込めません")
            ' The form is minimized and hidden rather than closed, and HasLoadError tells the
            ' caller the load failed.
            HasLoadError = True
            Me.WindowState = System.Windows.Forms.FormWindowState.Minimized '一時的に最小化
            Me.Hide()
            Exit Sub
        End Try
        画像サイズ再設定(ImageWidth, ImageHeight)
        Me.Left = AppState.MainFormInstance.Left + AppState.MainFormInstance.PictureBamen定位置.Left + (AppState.MainFormInstance.PictureBamen定位置.Width / 2) - (Me.ClientSize.Width / 2)
        Me.Top = AppState.MainFormInstance.Top + AppState.MainFormInstance.PictureBamen定位置.Top + (AppState.MainFormInstance.PictureBamen定位置.Height / 2) - (Me.ClientSize.Height / 2)

        file = System.IO.Path.GetFileName(FilePath) 'フォルダ情報なしのファイル名を抜き出し
        Me.Text = file 'フォーム ラベル名更新

        ' Builds the label as caption, annotation, "( w , h )" and then either 未使用 or the counts;
        ' for example CheckedCount 3 and TotalCount 10 give "☑ 3 / □ 7 / 全 10".
        SizeLabel.Text = ""
        If Caption <> "" Then
            SizeLabel.Text &= "" & Caption
        End If

        If Annotation <> "" Then
            SizeLabel.Text &= "  " & Annotation
        End If
        SizeLabel.Text &= "  ( " & CStr(ImageWidth) & " , " & CStr(ImageHeight) & " )"
        If Me.IsMarked = False Then
            SizeLabel.Text &= "   未使用"
        Else
            SizeLabel.Text &= "  ☑ " & CStr(Me.CheckedCount) & " / □ " & CStr(Me.TotalCount - Me.CheckedCount) & " / 全 " & CStr(Me.TotalCount)
        End If

        ' Widens the form when the label runs past the picture and centres the picture; a label
        ' ending at 400 with a 300-wide picture gives client width 400 and picture Left 50.
        Dim tempint As Integer = SizeLabel.Width + SizeLabel.Left
        If tempint > PreviewBox.Width Then
            Me.ClientSize = New Size(tempint, Me.ClientSize.Height)
            PreviewBox.Left = (tempint - PreviewBox.Width) / 2
        End If
        PreviewBox.Refresh()
        Me.Show()
        ' Lets the shown window paint before the fade-in starts.
        Application.DoEvents()
        If Me.IsAnimated = False Then
            ' Opacity steps 0.01, 0.31, 0.61 and 0.91 about 16 ms apart, then 1; animated images
            ' skip this and are made opaque by the first timer tick.
            For f As Single = 0.01F To 1 Step 0.3F '始めにOpacityを１にすると一瞬だけフォームが表示されてしまう
                Me.Opacity = f
                PreviewBox.Refresh()
                System.Threading.Thread.Sleep(16)
            Next
            Me.Opacity = 1
        End If
    End Sub
    ''' <summary>
    ''' Parameters are Object, so the arithmetic is late bound. With a main form 900 high, the base
    ''' is 600 and the target is 420: a 300x600 image becomes 210x420, and an 800x400 image becomes
    ''' 420x210. A 100x50 image would grow past its own size, so it stays 100x50; images are never
    ''' enlarged.
    ''' </summary>
    Private Sub 画像サイズ再設定(ByVal width As Object, ByVal height As Object) '画像サイズに合わせてフォームサイズ等を修正
        Dim tempWidth As Integer
        Dim tempHeight As Integer
        Dim max高さ_基本 As Integer
        Dim 拡大率_基本 As Single
        max高さ_基本 = AppState.MainFormInstance.Height / 1.5
        拡大率_基本 = 0.7
        If width < height Then
            '高さ基準に
            tempWidth = (width / width) * max高さ_基本
            tempHeight = (height / width) * max高さ_基本
            If tempHeight > max高さ_基本 * 拡大率_基本 Then
                tempHeight = max高さ_基本 * 拡大率_基本
                tempWidth = tempHeight / height * width
            ElseIf tempHeight < max高さ_基本 * 拡大率_基本 * 拡大率_基本 Then
                tempHeight = max高さ_基本 * 拡大率_基本 * 拡大率_基本
                tempWidth = tempHeight / height * width
            End If
        Else
            '幅基準に
            tempWidth = (width / height) * max高さ_基本
            tempHeight = (height / height) * max高さ_基本
            If tempWidth > max高さ_基本 * 拡大率_基本 Then
                tempWidth = max高さ_基本 * 拡大率_基本
                tempHeight = tempWidth / width * height
            ElseIf tempWidth < max高さ_基本 * 拡大率_基本 * 拡大率_基本 Then
                tempWidth = max高さ_基本 * 拡大率_基本 * 拡大率_基本
                tempHeight = tempWidth / width * height
            End If
        End If

        ' Both branches give the original size, used whenever the fitted size would exceed the
        ' image in either direction.
        If width < tempWidth Or height < tempHeight Then
            If width >= height Then
                tempWidth = width
                tempHeight = height
            Else
                tempWidth = width
                tempHeight = height
            End If
        End If

        PreviewBox.Width = tempWidth '画像自体の大きさ変更
        PreviewBox.Height = tempHeight
        PreviewBox.Left = 0 '左上隅を「0,0」に
        SizeLabel.Top = PreviewBox.Height + 5
        ' The client height leaves room for the label 5 pixels below the picture.
        Me.ClientSize = New Size(PreviewBox.Width, PreviewBox.Height + SizeLabel.Height + 5) 'フォームのサイズ調節
    End Sub
    ''' <summary>
    ''' Releases any earlier image and opens the file. A still image is shown at once. An animated
    ''' one is copied, reopened from the copy and has its first frame rendered, which also starts
    ''' the timer.
    ''' </summary>
    Public Sub LoadImage(ByVal fileName)
        IsAnimated = False
        IsBusy = True
        Dim count As Integer
        Dim FRM As System.Drawing.Imaging.FrameDimension
        Dim クリア用Width As Integer
        ' On the first call GifImage is Nothing; the exception is swallowed.
        Try
            クリア用Width = GifImage.Width
            GifImage.Dispose()
        Catch ex As System.Exception

        End Try

        Try
            GifImage = Image.FromFile(System.IO.Path.GetFullPath(fileName)) ' GDI+ under Mono takes no path written with "\"
        Catch
            IsBusy = False
            Exit Sub
        End Try
        IsBusy = True
        FRM = New System.Drawing.Imaging.FrameDimension(GifImage.FrameDimensionsList(0))
        count = GifImage.GetFrameCount(FRM)
        IsBusy = False
        ' Still image: applies the main form's rotation setting, shows a clone, picks the border
        ' and stops the timer; FrameCount is not set on this path.
        If count = 0 Or count = 1 Then '１枚目かアニメGIFの画像か確認
            AppState.MainFormInstance.ApplyRotationSetting(fileName, GifImage)
            PreviewBox.Image = CType(GifImage.Clone, Image)
            BorderStyle3() '画像の背景に応じて枠線を調節
            FrameTimer.Enabled = False
            IsAnimated = False
            Exit Sub
        ElseIf count > 1 Then
            FrameCount = count
        End If
        SourcePath = fileName
        IsBusy = True
        Dim folderName As String = System.Environment.GetFolderPath( _
            System.Environment.SpecialFolder.ApplicationData)
        folderName &= "\Galrero\DragDrop\Gif"
        If System.IO.Directory.Exists(folderName) = False Then
            System.IO.Directory.CreateDirectory(folderName)
        End If
        ' Removes the copy made by an earlier LoadImage on this form.
        If File.Exists(CopiedFilePath) Then
            Try
                File.Delete(CopiedFilePath)
            Catch
            End Try
        End If
        Dim BaseFileName5 As String = System.IO.Path.GetFileNameWithoutExtension(CStr(fileName)) 'フォルダ情報なしのファイル名を抜き出し
        Dim ext As String = System.IO.Path.GetExtension(CStr(fileName))
        Dim cp As Integer = 1
        Dim temp3 As String = ""
        Dim files As String
        ' Finds an unused name by adding 2, 3 and so on before the extension; if a.gif exists, the
        ' next tried is a2.gif.
        While True
            files = folderName & "\" & BaseFileName5 & temp3 & ext
            If File.Exists(files) = False Then
                Exit While
            End If
            cp = cp + 1
            temp3 = cp.ToString
        End While
        ' Because Image.FromFile keeps its file open, loading from the copy leaves that lock on
        ' the copy and not on the chosen file.
        FileCopy(fileName, files)
        CopiedFilePath = files
        GifImage.Dispose() ' the original file, read for its frame count
        Try
            GifImage = Image.FromFile(System.IO.Path.GetFullPath(files))
        Catch
            IsBusy = False
            Exit Sub
        End Try
        ' The copy is counted again; 0 or 1 frames leaves it unanimated without starting the
        ' timer.
        FRM = New System.Drawing.Imaging.FrameDimension(GifImage.FrameDimensionsList(0))
        count = GifImage.GetFrameCount(FRM)
        If count = 0 Then
            IsAnimated = False
            IsBusy = False
            Exit Sub
        ElseIf count = 1 Then
            'アニメGIFではない
            IsAnimated = False
            IsBusy = False
            Exit Sub
        ElseIf count > 1 Then
            FrameCount = count
        End If

        ' -1 tells RenderNextFrame to start at frame 0 with ElapsedMs reset.
        CurrentFrame = -1
        IsAnimated = True
        IsStopped = False
        CancelRequested = False
        IsBusy = False
        LoopCompleted = False
        RenderNextFrame()
        IsLoaded = True
    End Sub
    ''' <summary>
    ''' Waits for any render in progress, picks the frame to show, reads its delay, draws it into
    ''' CompositeFrame, enables the timer and sets the interval for the next tick.
    ''' </summary>
    Public Sub RenderNextFrame()
        ' Called from a tick, CancelRequested is True, so a busy render makes this call return at
        ' once and the tick is skipped.
        While IsBusy = True
            If CancelRequested = True Then
                Exit Sub
            End If
            System.Threading.Thread.Sleep(30)
        End While
        IsBusy = True
        Dim Width As Integer
        ' A missing or disposed image exits through tag2 so IsBusy is cleared.
        Try
            Width = GifImage.Width
        Catch ex As System.Exception
            IsBusy = False
            GoTo tag2
        End Try
        ' With more than two frames the loop is flagged as done on reaching the second-to-last
        ' index; with 5 frames that is when CurrentFrame is 3.
        If FrameCount > 2 Then
            If CurrentFrame = FrameCount - 1 - 1 Then
                LoopCompleted = True
            End If
        End If
        Dim 現在 As Date = Now
        Dim tmp As Integer
        '前回から今回までの所要時間を計算
        If IsFastPlayback Then
        ElseIf 間隔_現在 >= 200 Then
        Else
            ' Unless fast playback is on or the delay is at least 200 ms, no time is measured:
            ' SkipMs moves exactly one frame.
            GoTo SkipMs
        End If
        ' Times are counted in ms within the current minute; after a wrap the saved value has
        ' 60000 taken off, so 59900 then 100 gives a gap of 200.
        Static now_save As Integer = Now.Millisecond + Now.Second * 1000
        Dim 現在_秒 As Integer = Now.Millisecond + Now.Second * 1000
        If now_save > 現在_秒 Then
            now_save = now_save - 60000
        End If
        Dim ms_dekima As Integer = 現在_秒 - now_save
        ' A gap of 2000 ms or more counts as 1000, so a long pause does not skip far ahead.
        If ms_dekima >= 2000 Then
            ms_dekima = 1000
        End If
        now_save = 現在_秒
        ElapsedMs = ElapsedMs + ms_dekima
        If CurrentFrame = -1 Then
            CurrentFrame = 0
            ElapsedMs = 0
        Else
            If ElapsedMs < 0 Then
                ElapsedMs = 0
            End If
            ' Not enough time has passed: the frame and timer interval stay as they are.
            If ElapsedMs < 間隔_現在 Then
                GoTo tag2
            End If
            ' Advances one frame per whole interval; with a 100 ms delay and 250 ms gathered, it
            ' moves two frames, leaves 50 ms and sets FramesSkipped to 1.
            FramesSkipped = -1
            Do
                ElapsedMs = ElapsedMs - 間隔_現在
                CurrentFrame = CurrentFrame + 1
                FramesSkipped = FramesSkipped + 1
                If CurrentFrame >= FrameCount Then
                    CurrentFrame = 0
                    ' Two-frame images are flagged as done when they wrap back to frame 0.
                    If FrameCount = 2 Then
                        LoopCompleted = True
                    End If
                End If
            Loop While ElapsedMs >= 間隔_現在
        End If
        GoTo GoSkipSendNext
SkipMs:
        ElapsedMs = ElapsedMs - 間隔_現在
        CurrentFrame = CurrentFrame + 1
        FramesSkipped = 0
        If CurrentFrame >= FrameCount Then
            CurrentFrame = 0
            If FrameCount = 2 Then
                LoopCompleted = True
            End If
        End If
GoSkipSendNext:
        dimension = New System.Drawing.Imaging.FrameDimension(GifImage.FrameDimensionsList(0))
        Try
            GifImage.SelectActiveFrame(dimension, CurrentFrame)
        Catch ex As System.Exception
            GoTo tag2
        End Try
        Try
            'フレームの遅延時間を取得
            Dim propItemArray() As System.Drawing.Imaging.PropertyItem
            propItemArray = GifImage.PropertyItems
            ' Reads the first property item as a list of 4 bytes per frame and uses its first two
            ' bytes, low then high, in hundredths of a second.
            Dim X As Integer = CurrentFrame * 4
            Dim lowByte As Byte
            Dim highByte As Byte
            Dim delay As Integer
            lowByte = propItemArray(0).Value(X)
            highByte = propItemArray(0).Value(X + 1)
            ' Low byte 10 and high byte 0 give 100 ms; with ScaleFactor 0.5 the interval is 50.
            delay = (highByte * 256 + lowByte) * 10
            If delay = 0 Then
                delay = 80
            End If
            間隔_現在 = delay * ScaleFactor
        Catch ex As System.Exception
            間隔_現在 = 80 * ScaleFactor
        End Try
        CompositeFrame.Dispose() ' the window shows a clone of it
        ' Each frame is drawn at full size into a new bitmap, which the tick handler then clones
        ' for display.
        CompositeFrame = New Bitmap(GifImage.Width, GifImage.Height)
        Dim e As Graphics = Graphics.FromImage(CompositeFrame)
        e.DrawImage(GifImage, 0, 0, GifImage.Width, GifImage.Height)
        e.Dispose()
        FrameTimer.Enabled = True
        Dim 終了 As Date = Now
        ' Measures this render's own time with the same minute-wrapping arithmetic as above.
        Dim ms0 As Integer = 現在.Millisecond + 現在.Second * 1000
        Dim ms1 As Integer = 終了.Millisecond + 終了.Second * 1000
        If ms0 > ms1 Then
            ms0 = ms0 - 60000
        End If
        Dim ms2 As Integer = ms1 - ms0
        If ms2 >= 2000 Then
            ms2 = 1000
        End If
        RenderMs = ms2
        If IsFastPlayback Then
            FrameTimer.Interval = 10
            GoTo tag2
        End If
        ' The next tick comes after the delay less the render time, kept between 10 and 250; a 100
        ' ms delay with a 30 ms render gives 70. A 500 ms delay gives 250, so the frame changes on
        ' the second tick, once ElapsedMs reaches 500.
        tmp = 間隔_現在 - RenderMs
        If tmp < 10 Then
            tmp = 10
        End If
        If tmp > 250 Then
            tmp = 250
        End If
        FrameTimer.Interval = tmp
' Every path that got past the wait ends here, so IsBusy is cleared.
tag2:
        IsBusy = False
    End Sub


    ''' <summary>
    ''' Releases the image, and once an animation has been loaded, deletes every file in the Gif
    ''' folder, not just this form's copy. Files that cannot be deleted are skipped, and the folder
    ''' is removed only when it ends up empty.
    ''' </summary>
    Private Sub File削除()
        ' The image is disposed first because Image.FromFile keeps its file open, which would
        ' block the deletion, and keeps a still image's file open after the window is gone.
        If GifImage IsNot Nothing Then GifImage.Dispose()
        If Not IsLoaded Then Exit Sub
        'CompositeFrameは破棄しない
        dimension = New System.Drawing.Imaging.FrameDimension(Global.Media.Assets.UntitledImage.FrameDimensionsList(0))
        Dim folderName As String = System.Environment.GetFolderPath( _
            System.Environment.SpecialFolder.ApplicationData)
        folderName &= "\Galrero\DragDrop\Gif"
        If System.IO.Directory.Exists(folderName) = False Then
            Exit Sub
        End If
        Dim files As String() = System.IO.Directory.GetFiles(folderName)
        Dim i As Integer
        Dim target As String
        If files.Length >= 1 Then
            For i = 0 To files.Length - 1
                target = files(i)
                Try
                    File.Delete(target)
                Catch
                End Try
            Next i
        End If
        ' Lists the folder again so it is removed only if every delete succeeded.
        files = System.IO.Directory.GetFiles(folderName)
        If files.Length = 0 Then
            Try
                System.IO.Directory.Delete(folderName)
            Catch
            End Try
        End If
    End Sub


    ''' <summary>
    ''' Animated: renders the next frame, shows a clone of it and disposes the image it replaces;
    ''' the first tick also makes the window opaque. Still: the timer slows to 500 ms.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FrameTimer.Tick
        If IsAnimated = True Then
            CancelRequested = True
            Try
                Me.RenderNextFrame()
                Dim shown As Image = PreviewBox.Image
                PreviewBox.Image = CType(CompositeFrame.Clone, Image)
                ' The old image is disposed only after PreviewBox holds the new one, so the box
                ' never refers to a disposed image.
                If shown IsNot Nothing Then shown.Dispose()
                If Opacity < 0.5 Then
                    Opacity = 1
                End If
            Catch ex As System.Exception
            End Try
        Else
            FrameTimer.Interval = 500
        End If
    End Sub

    ''' <summary>
    ''' Samples the four corners and the four edge midpoints; if five or more of the eight are
    ''' near-white or mostly transparent, the picture gets a single-line border so it stands out
    ''' from the background.
    ''' </summary>
    Private Sub BorderStyle3()
        Dim Xhanbun As Integer
        Dim Yhanbun As Integer
        Dim Shirokuroflg As Integer = 0
        Dim imgWidth As Integer
        Dim imgHeight As Integer
        With GifImage
            imgWidth = .Width - 1
            imgHeight = .Height - 1
        End With
        Xhanbun = imgWidth / 2
        Yhanbun = imgHeight / 2
        Shirokuroflg = Shirokuroflg + ShirokuroBorderStyle(imgWidth, imgHeight) '右下隅
        Shirokuroflg = Shirokuroflg + ShirokuroBorderStyle(imgWidth, 0) '右上隅
        Shirokuroflg = Shirokuroflg + ShirokuroBorderStyle(0, imgHeight) '左下隅
        Shirokuroflg = Shirokuroflg + ShirokuroBorderStyle(0, 0) '左上隅
        Shirokuroflg = Shirokuroflg + ShirokuroBorderStyle(0, Yhanbun) '左中央
        Shirokuroflg = Shirokuroflg + ShirokuroBorderStyle(imgWidth, Yhanbun) '右中央
        Shirokuroflg = Shirokuroflg + ShirokuroBorderStyle(Xhanbun, 0) '上中央
        Shirokuroflg = Shirokuroflg + ShirokuroBorderStyle(Xhanbun, imgHeight) '下中央
        If Shirokuroflg >= 5 Then
            PreviewBox.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        End If
    End Sub
    ''' <summary>
    ''' Returns 1 for an opaque pixel whose R, G and B are all above 200, or for any pixel with
    ''' alpha below 150; otherwise it returns 0.
    ''' </summary>
    Private Function ShirokuroBorderStyle(ByVal X As Object, ByVal Y As Object) As Integer
        Dim alpha As Integer
        Dim R As Integer
        Dim B As Integer
        Dim G As Integer
        '指定位置の色を得る
        Dim col As Color = GifImage.GetPixel(CInt(X), CInt(Y))
        R = col.R
        G = col.G
        B = col.B
        alpha = col.A
        If alpha = 255 And R > 200 And G > 200 And B > 200 Then
            Return 1
        ElseIf alpha < 150 Then
            Return 1
        Else
            Return 0
        End If

    End Function

    ''' <summary>
    ''' A double-click on the picture closes the window, which runs the cleanup in FormClosed.
    ''' </summary>
    Private Sub pic_ClickDoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles PreviewBox.DoubleClick
        Me.Close()
    End Sub

End Class

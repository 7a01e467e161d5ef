' Plays one video or animated GIF in a topmost, partly transparent window for a set number of
' seconds, then ends the process with End. Load detects the Windows name and calls 開く始め, which
' checks the file with IsPlayableFile and IsAnimatedGif, hands it to the MediaPlayer control,
' starts playback and enables PositionTimer. Each PositionTimer tick first calls calcTotalPlayTime
' until the player reports a frame size. That call reads Settings2 to pick the duration, start
' position, window size and placement, then restarts playback. Later ticks update TimeLabel until
' the span is over. The members share state through fields such as _durationSeconds,
' _startPosition, gif動き and windows名. Every failure path arms ExitTimer, shows a message box and
' calls 強制終了.
Imports App.Settings

Namespace Startup
Partial Public Class VideoPlayerForm
    Public Declare Auto Function GetDC Lib "user32.dll" _
    (ByVal hWnd As System.IntPtr) As System.IntPtr

    Public Declare Auto Function CreateCompatibleDC Lib "gdi32.dll" _
    (ByVal hDC As System.IntPtr) As System.IntPtr

    Public Declare Auto Function SelectObject Lib "gdi32.dll" _
        (ByVal hDC As System.IntPtr, _
        ByVal hObject As System.IntPtr) As System.IntPtr

    Public Declare Auto Function ReleaseDC Lib "user32.dll" _
        (ByVal hWnd As System.IntPtr, _
        ByVal hDC As System.IntPtr) As Integer

    Public Declare Auto Function DeleteObject Lib "gdi32.dll" _
    (ByVal hObject As System.IntPtr) As Integer

    Public Declare Auto Function DeleteDC Lib "gdi32.dll" _
        (ByVal hDC As System.IntPtr) As Integer

    ''' <summary>
    ''' The point, size and blend arguments are ByRef In, so each is passed by reference and only
    ''' read by the native call. hdcSrc with pptSrc gives the pixels to copy, and hdcDst with pptDst
    ''' gives where the window goes.
    ''' </summary>
    Public Declare Auto Function UpdateLayeredWindow Lib "user32.dll" _
        (ByVal hWnd As System.IntPtr, _
         ByVal hdcDst As System.IntPtr, _
         <System.Runtime.InteropServices.In()> ByRef pptDst As System.Drawing.Point, _
         <System.Runtime.InteropServices.In()> ByRef psize As System.Drawing.Size, _
         ByVal hdcSrc As System.IntPtr, _
         <System.Runtime.InteropServices.In()> ByRef pptSrc As System.Drawing.Point, _
         ByVal crKey As Integer, _
         <System.Runtime.InteropServices.In()> ByRef pblend As BlendFunction, _
         ByVal dwFlags As Integer) As Integer

    ''' <summary>
    ''' Sequential layout with Pack 1 keeps the four byte fields in declared order with no padding,
    ''' so the structure passed ByRef to UpdateLayeredWindow is exactly four bytes.
    ''' </summary>
    <System.Runtime.InteropServices.StructLayoutAttribute _
        (System.Runtime.InteropServices.LayoutKind.Sequential, Pack:=1)> _
    Public Structure BlendFunction
        Public BlendOp As Byte
        Public BlendFlags As Byte
        Public SourceConstantAlpha As Byte
        Public AlphaFormat As Byte
    End Structure

    ''' <summary>
    ''' Read only by UpdateLayeredBitmap as a percentage of full constant alpha. Values above 100
    ''' are capped there at 255, so the default 128 gives full alpha.
    ''' </summary>
    Private _layeredOpacityPercent As Integer = 128

    Public _isInitialized As Boolean = True
    Public Const StatusIdle As Byte = 0
    Public Const StatusBusy As Byte = 1
    Public Const DefaultLimit = 2
    ''' <summary>
    ''' Filled by GetWindowsVersionName. 開く始め compares it with "Vista" and "XP" to refuse .mp4
    ''' files.
    ''' </summary>
    Dim windows名 As String
    Public _videoWidth As Integer = 0
    Public _videoHeight As Integer = 0
    ''' <summary>
    ''' Length of the played span in whole seconds. Load sets 20, calcTotalPlayTime replaces it, and
    ''' PositionTimer_Tick ends playback once it has elapsed. SizeChanged ignores size changes while
    ''' it is 0 or less.
    ''' </summary>
    Public _durationSeconds As Integer = 0
    ''' <summary>
    ''' Reset in calcTotalPlayTime just before the final play call. PositionTimer_Tick measures
    ''' wall-clock playing time from it.
    ''' </summary>
    Public _startTime As DateTime = Now()
    Public _isVideoFile As Boolean = False
    ''' <summary>
    ''' Set at the end of Load. The no-response timeout in PositionTimer_Tick counts from here.
    ''' </summary>
    Public _lastEventTime As DateTime = Now()
    ''' <summary>
    ''' Media position in seconds where playback starts. It is kept as a Double, so the clamping in
    ''' calcTotalPlayTime can leave a fractional value such as 0.4.
    ''' </summary>
    Public _startPosition As Double = CDbl(0)
    ''' <summary>
    ''' Sum of the GIF frame delays in milliseconds, written by IsAnimatedGif. DurationToSeconds
    ''' reads it in place of the player's duration string.
    ''' </summary>
    Dim gif全体再生時間 As Integer = 0
    ''' <summary>
    ''' Set only when IsAnimatedGif accepts a file. It switches DurationToSeconds and the duration
    ''' rules in calcTotalPlayTime to the GIF path.
    ''' </summary>
    Dim gif動き As Boolean = False

    ''' <summary>
    ''' Last form size seen by the Resize handler. ResizeEnd reapplies it.
    ''' </summary>
    Dim retPlayerWidth As Integer
    Dim retPlayerHeight As Integer
    ''' <summary>
    ''' Start and end of the span formatted by SecondsToTime. They are set in calcTotalPlayTime and
    ''' shown inside the parentheses of TimeLabel.
    ''' </summary>
    Dim 動画開始時刻ベース As String = ""
    Dim 動画終了時刻ベース As String = ""

    ''' <summary>
    ''' Draws bmp as the window's whole content. It selects a GDI copy of the bitmap into a memory
    ''' DC compatible with the screen, then pushes it with UpdateLayeredWindow at the form's current
    ''' Left and Top. The form is resized to the bitmap first so the two sizes match.
    ''' </summary>
    Public Sub UpdateLayeredBitmap(ByVal bmp As Bitmap)
        Dim hBitmap, oldBitmap, memDc As System.IntPtr
        Dim screenDc As System.IntPtr = System.IntPtr.Zero
        memDc = System.IntPtr.Zero
        hBitmap = System.IntPtr.Zero
        oldBitmap = System.IntPtr.Zero
        Try
            screenDc = GetDC(System.IntPtr.Zero)
            memDc = CreateCompatibleDC(screenDc)
            ' GetHbitmap creates a new GDI bitmap that this method owns, with a fully transparent
            ' background colour. The Finally block deletes it.
            hBitmap = bmp.GetHbitmap(Color.FromArgb(0))
            oldBitmap = SelectObject(memDc, hBitmap)
            Dim blend As BlendFunction
            blend = New BlendFunction()
            blend.BlendOp = 0
            blend.BlendFlags = 0
            ' The percentage is scaled to 0..255 in floating point and capped. For example, 50
            ' gives 127.5, which CByte rounds to 128, and 128 gives 326.4, which is capped to 255.
            blend.SourceConstantAlpha = CByte(Math.Min(255, _layeredOpacityPercent / 100 * 255))
            blend.AlphaFormat = 1
            Dim workArea As Rectangle = My.Computer.Screen.WorkingArea
            Dim topPos, srcPos As Point
            Dim blendSize As Size
            Dim bmpWidth As Integer = bmp.Width
            Dim bmpHeight As Integer = bmp.Height
            Dim formLeft As Integer = Me.Left
            Dim formTop As Integer = Me.Top
            Me.Size = New Size(bmpWidth, bmpHeight)
            topPos = New Point(formLeft, formTop)
            blendSize = New Size(bmpWidth, bmpHeight)
            srcPos = New Point(0, 0)
            UpdateLayeredWindow(Me.Handle, screenDc, topPos, blendSize, memDc, srcPos, 0, blend, 2)
        Finally
            ' Each handle is freed only if it was obtained, so an exception partway through still
            ' releases whatever exists. The screen DC came from GetDC with a zero window, so it
            ' goes back through ReleaseDC with a zero window.
            If screenDc <> System.IntPtr.Zero Then
                ReleaseDC(System.IntPtr.Zero, screenDc)
            End If
            If hBitmap <> System.IntPtr.Zero Then
                ' The original bitmap is selected back into the memory DC before DeleteObject,
                ' because a GDI bitmap should not be deleted while a DC still has it selected.
                SelectObject(memDc, oldBitmap)
                DeleteObject(hBitmap)
            End If
            If memDc <> System.IntPtr.Zero Then
                DeleteDC(memDc)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' WinForms reads this property whenever it creates the window handle, so the style changes
    ''' apply to every handle creation. The extended-style bits are always added. The three
    ''' window-style bits are cleared only when FormBorderStyle at that moment is not None.
    ''' </summary>
    Protected Overrides ReadOnly Property CreateParams() As System.Windows.Forms.CreateParams
        Get
            Dim cParams As System.Windows.Forms.CreateParams = MyBase.CreateParams
            cParams.ExStyle = cParams.ExStyle Or &H80000
            cParams.ExStyle = cParams.ExStyle Or &H20
            If Me.FormBorderStyle <> System.Windows.Forms.FormBorderStyle.None Then
                cParams.Style = cParams.Style And Not &H800000
                cParams.Style = cParams.Style And Not &H400000
                cParams.Style = cParams.Style And Not &H40000
            End If
            Return cParams
        End Get
    End Property

    ''' <summary>
    ''' アプリケーションを閉じます。
    ''' </summary>
    ''' <param name="sender">イベントを発生させたオブジェクト</param>
    ''' <param name="e">イベント引数</param>
    Private Sub FormVplayer半_FormClosed(ByVal sender As Object, _
        ByVal e As System.Windows.Forms.FormClosedEventArgs) _
        Handles Me.FormClosed

        End

    End Sub

    Private Sub FormVplayer半_Load(ByVal sender As System.Object, _
        ByVal e As System.EventArgs) _
        Handles Me.Load

        ' Both defaults are placeholders. calcTotalPlayTime replaces them from Settings2 and the
        ' media once the player reports a frame size.
        _startPosition = CDbl(60) ' デフォルト位置

        _durationSeconds = 20

        ' The form is placed one form-size up and left of the screen origin, so the Show below
        ' creates and shows it with nothing on the primary screen.
        retPlayerWidth = Me.Width
        retPlayerHeight = Me.Height
        '画面外へ移動する
        Me.Location = New Point(0 - Me.retPlayerWidth, 0 - Me.retPlayerHeight)

        ' Must run before 開く始め, because it stores the OS name in windows名, which the .mp4 check
        ' reads.
        GetWindowsVersionName()
        ' DoEvents lets the newly shown form handle its pending messages before the file is
        ' opened.
        Me.Show()
        System.Windows.Forms.Application.DoEvents()

        ' A saved path in Settings2 is opened directly without the dialog. An empty value opens
        ' the file dialog instead.
        If Settings2.保存括弧 = "" Then
            Call 開く始め()
        Else
            ' もし保存されていたら、開く
            Call 開く始め(Settings2.保存括弧)
        End If

        _lastEventTime = Now()
    End Sub

    ''' <summary>
    ''' Plays the given file, or the one picked in the file dialog when none is given.
    ''' </summary>
    Private Sub 開く始め(Optional ByVal 保存 As String = "")

        Dim initDir As String
        ' Starts in the Videos folder beside the Desktop folder. If that folder is missing it
        ' tries the Videos folder beside My Music, and then falls back to Documents.
        initDir = Environment.GetFolderPath(Environment.SpecialFolder.Desktop)

        initDir = System.IO.Path.GetDirectoryName(initDir) + "\Videos"
        If Not System.IO.Directory.Exists(initDir) Then
            initDir = Environment.GetFolderPath(Environment.SpecialFolder.MyMusic)
            initDir = System.IO.Path.GetDirectoryName(initDir) + "\Videos"
            If Not System.IO.Directory.Exists(initDir) Then
                initDir = Environment.GetFolderPath(Environment.SpecialFolder.Personal)
            End If
        End If

        FileDialog.InitialDirectory = initDir

        ' When a path is given, OrElse skips ShowDialog entirely. Otherwise Cancel leads to the
        ' Else branch, which ends the process.
        If 保存 <> "" Then FileDialog.FileName = 保存
        If 保存 <> "" OrElse FileDialog.ShowDialog() <> DialogResult.Cancel Then

            If IsPlayableFile(FileDialog.FileName) = False Then

                ArmExitTimer()

                MsgBox("このファイルは使用できません")

                強制終了()

            End If

            Dim extension As String = System.IO.Path.GetExtension(FileDialog.FileName).ToLower()

            ' The extension is lowercased, so ".MP4" is refused too when windows名 is "Vista" or
            ' "XP".
            If extension = ".mp4" Then

                If windows名 = "Vista" Or windows名 = "XP" Then

                    Dim i As Integer = 0

                    ArmExitTimer()

                    MsgBox("このバージョンのWindowsでは" & extension & "ファイルは再生できません")

                    強制終了()

                End If

            End If

            ' Each player step has its own Try, so a throw at any step shows the same message,
            ' with the exit timer armed, and ends the process.
            Try

                MediaPlayer.URL = FileDialog.FileName

            Catch Err As Exception

                ArmExitTimer()

                MsgBox("再生時に問題が発生したので強制終了します")

                強制終了()

            End Try

            ' A play and stop pair runs before the play call that continues, and any throw from
            ' either one ends the process.
            Try

                MediaPlayer.Ctlcontrols.play()
                MediaPlayer.Ctlcontrols.stop()

            Catch Err As Exception

                ArmExitTimer()

                MsgBox("再生時に問題が発生したので強制終了します")

                強制終了()

            End Try
            Try

                MediaPlayer.Ctlcontrols.play()

            Catch Err As Exception

                ArmExitTimer()

                MsgBox("再生時に問題が発生したので強制終了します")

                強制終了()

            End Try
            ' A 10 ms interval makes the first phase of PositionTimer_Tick poll quickly for the
            ' media's frame size. calcTotalPlayTime later slows it to 250 ms.
            PositionTimer.Interval = 10

            PositionTimer.Enabled = True

        Else
            'CANCELボタンがクリックされたとき
            強制終了()
        End If

    End Sub

    '再生できるファイルかどうかを調べる
    Public Function IsPlayableFile(ByVal fileName As String) As Boolean
        Dim movieExts() As String
        Dim imageExts() As String
        Dim musicExts() As String
        Dim resultCode As Integer
        Dim ext As String
        Dim message As String = ""

        ' Checks run in order: empty name, existing folder, missing extension, .gif, then the
        ' image, music and movie lists. The first match decides the outcome.
        If fileName = "" Then
            message = "ファイルがないので実行できません"
        ElseIf System.IO.Directory.Exists(fileName) Then
            message = "フォルダは実行できません"
        Else
            ext = System.IO.Path.GetExtension(fileName).ToLower()
            If ext = "" Then
                message = "拡張子がないので実行できません"
            ElseIf ext = ".gif" Then
                If IsAnimatedGif(fileName) Then
                    Return True
                End If
                message = "GIF静止画ファイルは実行できません"
            Else
                ' Each list entry is lowercased and prefixed with "." before it is compared, so
                ' "Mid" matches ".mid" and matching ignores case.
                musicExts = New String() {"Mid", "rmi", "midi", "wav", "snd", "ay", "aifc", "wma", "mp3"}
                imageExts = New String() {"png", "jpg", "jpeg", "bmp", "tif", "tiff", "gif", "dib", "jpe", "jfif", "wmf", "emf", "exif"}
                movieExts = New String() {"mov", "avi", "mpg", "mp4", "wmv", "mpeg", "mpg", "m1v", "m2v", "mod", "mp2", "mpa", "mpe", "ifo", "vob"}

                For i As Integer = 0 To imageExts.Length - 1
                    Dim s As String = "." & imageExts(i).ToLower()
                    If s = ext Then
                        message = "画像ファイルは実行できません"
                        Exit For
                    End If
                Next i

                If message = "" Then
                    For i As Integer = 0 To musicExts.Length - 1
                        Dim s As String = "." & musicExts(i).ToLower()
                        If s = ext Then
                            message = "音楽ファイルは実行できません"
                            Exit For
                        End If
                    Next i
                End If

                ' A listed movie extension returns True at once. An extension found in none of the
                ' lists falls through to the lines after the loop, which also return True and set
                ' _isVideoFile.
                If message = "" Then
                    For i As Integer = 0 To movieExts.Length - 1
                        Dim s As String = "." & movieExts(i).ToLower()
                        If s = ext Then
                            Return True
                        End If
                    Next i
                    ' Only this path sets _isVideoFile, which enables the 10-second no-response
                    ' check in PositionTimer_Tick.
                    resultCode = 0
                    _isVideoFile = True
                    Return True
                End If
            End If
        End If

        ' Every rejection reaches this point with its message chosen above. ExitTimer is enabled
        ' before the message box, and 強制終了 ends the process, so Return False is not reached.
        ExitTimer.Enabled = True
        MsgBox(message)
        強制終了()
        Return False
    End Function

    ''' <summary>
    ''' End stops the whole application at once. No further code in the calling method runs.
    ''' </summary>
    Private Sub 強制終了()
        End
    End Sub

    'アニメーションGIFかどうかを調べ、全体再生時間を求める
    Private Function IsAnimatedGif(ByVal fileName As String) As Boolean
        Dim bmp As Bitmap = Nothing
        Try
            ' FromFile keeps the file open until Dispose, and every exit below disposes bmp.
            ' GetFullPath: GDI+ under Mono reads no path written with "\" (MONO_IOMAP maps it here).
            bmp = CType(Image.FromFile(System.IO.Path.GetFullPath(fileName)), Bitmap)
        Catch ex As Exception
            If bmp IsNot Nothing Then
                bmp.Dispose()
            End If
            Return False
        End Try

        ' Frames are counted along the first frame dimension the bitmap lists. A count of 0 or 1
        ' means a still image, and bmp is disposed before returning.
        Dim dimension As New System.Drawing.Imaging.FrameDimension(bmp.FrameDimensionsList(0))
        Dim frameCount As Integer = bmp.GetFrameCount(dimension)
        If frameCount <= 1 Then
            bmp.Dispose()
            Return False
        End If

        Dim totalTime As Integer = 0
        ' Each frame takes a 4-byte slot in the delay property. Only the two low bytes of the slot
        ' are read, as a little-endian count of hundredths of a second.
        For i As Integer = 0 To frameCount - 1
            Try
                Dim index As Integer = i * 4
                ' libgdiplus holds only the active frame's delay: that frame is selected and its delay read.
                If bmp.GetPropertyItem(&H5100).Value.Length <= index Then bmp.SelectActiveFrame(dimension, i) : index = 0
                Dim lowByte As Byte = bmp.GetPropertyItem(&H5100).Value(index)
                Dim highByte As Byte = bmp.GetPropertyItem(&H5100).Value(index + 1)
                ' For example, bytes 0A 00 give (0 × 256 + 10) × 10 = 100 ms.
                Dim delay As Integer = (highByte * 256 + lowByte) * 10
                ' A frame with zero delay is counted as 80 ms, so a GIF whose frames all have zero
                ' delay still gets a positive total.
                If delay = 0 Then
                    delay = 80
                End If
                totalTime = totalTime + delay
            Catch ex As Exception
                totalTime = -1
            End Try
        Next i

        gif全体再生時間 = totalTime
        bmp.Dispose()
        ' The GIF is accepted only when the total is positive; gif全体再生時間 keeps that total in
        ' milliseconds for DurationToSeconds.
        If gif全体再生時間 <= 0 Then
            Return False
        End If
        gif動き = True
        Return True
    End Function

    ''' <summary>
    ''' Paints the whole form black, so any area the player does not cover shows black.
    ''' </summary>
    Private Sub FormVplayer半_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        e.Graphics.FillRectangle(Brushes.Black, 0, 0, Me.Width, Me.Height)
    End Sub

    ''' <summary>
    ''' Repaints and records the new size so ResizeEnd can restore it.
    ''' </summary>
    Private Sub FormVplayer半_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        Me.Refresh()
        retPlayerWidth = Me.Width
        retPlayerHeight = Me.Height
    End Sub

    ''' <summary>
    ''' After a user resize ends, the form takes the recorded size and the player is stretched to
    ''' fill the client area.
    ''' </summary>
    Private Sub FormVplayer半_ResizeEnd(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.ResizeEnd
        With MediaPlayer
            Me.Size = New System.Drawing.Size(retPlayerWidth, retPlayerHeight)
            .Size = ClientSize
            .Refresh()
        End With
    End Sub

    ''' <summary>
    ''' Enabled before each MsgBox. The modal box still pumps messages, so ExitTimer_Tick fires
    ''' about 3 s later and ends the process even if the box is never closed.
    ''' </summary>
    Private Sub ArmExitTimer()
        ExitTimer.Enabled = True
        ExitTimer.Interval = 3000
    End Sub

    ''' <summary>
    ''' Runs 強制終了 on the first tick. This is how the armed message-box paths end on their own.
    ''' </summary>
    Private Sub ExitTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ExitTimer.Tick
        強制終了()
    End Sub

    'OS名を求める
    Public Function GetWindowsVersionName() As String
        Dim メジャー As Integer
        Dim マイナー As Integer
        Dim os名 As String = ""
        ' OSVersion is split on "."; the first two parts give the major and minor numbers, and
        ' both must parse as integers.
        Dim os名2 As String = My.Computer.Info.OSVersion
        メジャー = CInt(os名2.Split("."c)(0))
        マイナー = CInt(os名2.Split("."c)(1))

        os名 = "不明"

        If メジャー = 5 Then
            os名 = "XP"
        End If
        If メジャー = 6 And マイナー = 0 Then
            os名 = "Vista"
        End If
        If メジャー = 6 And マイナー = 1 Then
            os名 = "Windows7"
        End If
        If メジャー = 6 And マイナー = 2 Then
            os名 = "Windows8"
            If My.Computer.Info.OSFullName = "" Then
            End If
        End If

        Dim 一時 As String = ""
        Dim os名2full As String = My.Computer.Info.OSFullName
        ' From here on, os名 is reset to "不明" and depends only on the text of OSFullName.
        os名 = "不明"
        Dim v1, v2 As Integer
        v1 = -1
        v2 = -1

        ' Scans for the first "Windows" in the full OS name. v1 becomes the index of its final
        ' "s", and setting i to 10000 leaves the loop.
        For i As Integer = 1 To Len(os名2full) - 6
            Dim s As String = Mid(os名2full, i, 1)
            If s = "W" Then
                s = Mid(os名2full, i, 7)
                If s = "Windows" Then
                    v1 = i + 6
                    i = 10000
                End If
            End If
        Next i

        If v1 <> -1 Then
            Dim frag As Boolean = False
            ' Finds the word after "Windows". If a space follows, the token starts after the
            ' space. If a non-space follows directly, the "s" check makes the token start at that
            ' character. v2 becomes the index before the next space.
            For i As Integer = v1 To Len(os名2full)
                Dim s As String = Mid(os名2full, i, 1)
                If frag = False Then
                    If s = " " Then
                        frag = True
                        v1 = i + 1
                    Else
                        Dim 前 As String
                        前 = Mid(os名2full, i - 1, 1)
                        ' This case covers names where the version follows "Windows" with no space
                        ' between them.
                        If 前 = "s" Then
                            frag = True
                            v1 = i + 1 - 1
                        End If
                    End If
                Else
                    If v2 = -1 Then
                        If s = " " Then
                            v2 = i - 1
                            i = 10000
                        End If
                    End If
                End If

            Next i
            ' Both ends must be found, so a version token with no space after it leaves os名 as
            ' "不明". For example, "Microsoft Windows 10 Pro" gives the token "10", padded to "10
            ' ".
            If v1 <> -1 And v2 <> -1 Then
                一時 = Mid(os名2full, v1, v2 - v1 + 1) & "  "
                Dim s1 As String
                s1 = Mid(os名2full, v1, 1)
                ' Tokens of five or more padded characters go through the Vista, 98, 95, 2000 and
                ' Me checks, unless they start with 8 or 1. So "8.1  " falls to the branch below
                ' and becomes "Windows8.1".
                If Len(一時) >= 5 And s1 <> "8" And s1 <> "1" Then
                    If Mid(一時, 1, 5).ToLower() = "vista" Then
                        一時 = "Vista"
                    ElseIf Mid(一時, 1, 2).ToLower() = "98" Then
                        一時 = "Windows98"
                    ElseIf Mid(一時, 1, 2).ToLower() = "95" Then
                        一時 = "Windows95"
                    ElseIf Mid(一時, 1, 4).ToLower() = "2000" Then
                        一時 = "Windows2000"
                    ElseIf Mid(一時, 1, 2).ToLower() = "me" Then
                        一時 = "WindowsMe"
                    Else
                        一時 = "不明"
                    End If
                ElseIf Len(一時) >= 3 Then
                    ' Shorter tokens, and those starting with 8 or 1, are matched by prefix in
                    ' order: xp, 11, 10, 8.1, 8, 7. Anything else becomes "不明".
                    If Mid(一時, 1, 2).ToLower() = "xp" Then
                        一時 = "XP"
                    ElseIf Mid(一時, 1, 2).ToLower() = "11" Then
                        一時 = "Windows11"
                    ElseIf Mid(一時, 1, 2).ToLower() = "10" Then
                        一時 = "Windows10"
                    ElseIf Mid(一時, 1, 3).ToLower() = "8.1" Then
                        一時 = "Windows8.1"
                    ElseIf Mid(一時, 1, 1).ToLower() = "8" Then
                        一時 = "Windows8.0"
                    ElseIf Mid(一時, 1, 1).ToLower() = "7" Then
                        一時 = "Windows7"
                    Else
                        一時 = "不明"
                    End If
                End If
                os名 = 一時

            End If
        End If

        ' windows名 is set by this call, and the same value is returned.
        windows名 = os名

        Return os名

    End Function

    ''' <summary>
    ''' Every MediaPlayer error event handled in this class, and its Warning event, takes this same
    ''' path: arm the exit timer, show the message, end the process.
    ''' </summary>
    Private Sub MediaPlayer_CdromBurnError(ByVal sender As Object, ByVal e As AxWMPLib._WMPOCXEvents_CdromBurnErrorEvent) Handles MediaPlayer.CdromBurnError

        ArmExitTimer()
        MsgBox("再生時に問題が発生したので強制終了します")
        '強制終了
        強制終了()

    End Sub

    Private Sub MediaPlayer_CdromBurnMediaError(ByVal sender As Object, ByVal e As AxWMPLib._WMPOCXEvents_CdromBurnMediaErrorEvent) Handles MediaPlayer.CdromBurnMediaError

        ArmExitTimer()
        MsgBox("再生時に問題が発生したので強制終了します")
        '強制終了
        強制終了()

    End Sub

    Private Sub MediaPlayer_CdromRipMediaError(ByVal sender As Object, ByVal e As AxWMPLib._WMPOCXEvents_CdromRipMediaErrorEvent) Handles MediaPlayer.CdromRipMediaError

        ArmExitTimer()
        MsgBox("再生時に問題が発生したので強制終了します")
        '強制終了
        強制終了()

    End Sub

    Private Sub MediaPlayer_DeviceSyncError(ByVal sender As Object, ByVal e As AxWMPLib._WMPOCXEvents_DeviceSyncErrorEvent) Handles MediaPlayer.DeviceSyncError

        ArmExitTimer()
        MsgBox("再生時に問題が発生したので強制終了します")
        '強制終了
        強制終了()

    End Sub

    Private Sub MediaPlayer_MediaError(ByVal sender As Object, ByVal e As AxWMPLib._WMPOCXEvents_MediaErrorEvent) Handles MediaPlayer.MediaError

        ArmExitTimer()
        MsgBox("再生時に問題が発生したので強制終了します")
        '強制終了
        強制終了()

    End Sub

    Private Sub FormVplayer半_Shown(ByVal sender As Object, _
    ByVal e As System.EventArgs) Handles Me.Shown
    End Sub


    Private Sub MediaPlayer_Buffering(ByVal sender As Object, ByVal e As AxWMPLib._WMPOCXEvents_BufferingEvent) Handles MediaPlayer.Buffering


    End Sub

    Private Sub MediaPlayer_ErrorEvent(ByVal sender As Object, _
    ByVal e As System.EventArgs) Handles MediaPlayer.ErrorEvent

        ArmExitTimer()
        MsgBox("再生時に問題が発生したので強制終了します")
        '強制終了
        強制終了()

    End Sub

    Private Sub MediaPlayer_Warning(ByVal sender As Object, ByVal e As AxWMPLib._WMPOCXEvents_WarningEvent) Handles MediaPlayer.Warning
        ArmExitTimer()
        MsgBox("再生時に問題が発生したので強制終了します")
        '強制終了
        強制終了()

    End Sub

    ''' <summary>
    ''' 画面及び時間をマップする
    ''' </summary>
    ''' <param name="sender">イベントを発生させたオブジェクト</param>
    ''' <param name="e">イベント引数</param>
    Private Sub PositionTimer_Tick(ByVal sender As System.Object, _
     ByVal e As System.EventArgs) Handles PositionTimer.Tick
        ' Static state keeps the phase across ticks. The first phase retries calcTotalPlayTime,
        ' and the second updates the title and TimeLabel until the span ends.
        Static sizeKnown As Boolean = False

        If sizeKnown = False Then
            calcTotalPlayTime()
            ' sizeKnown becomes True only when both dimensions are positive. calcTotalPlayTime
            ' sets them only at the end of a full run.
            If _videoWidth > 0 And _videoHeight > 0 Then
                sizeKnown = True
            End If
            ' Only files flagged by IsPlayableFile as _isVideoFile time out. Once more than 10
            ' seconds have passed since Load finished without a size, the process ends.
            If _isVideoFile And sizeKnown = False Then
                Dim diff As Long = DateDiff(DateInterval.Second, _lastEventTime, Now)
                If diff > 10 Then

                    PositionTimer.Enabled = False

                    ExitTimer.Enabled = True

                    MsgBox("一定時間応答がないので強制終了します")

                    強制終了()

                End If
            End If
        Else


            Dim nowElapse As Long

            nowElapse = DateDiff(DateInterval.Second, _startTime, Now)

            Static 応答回数 As Integer = 0

            応答回数 = 応答回数 + 1

            ' The caption shows elapsed seconds over planned seconds, then the number of ticks in
            ' this phase.
            Me.Text = nowElapse & "/" & _durationSeconds & "  " & 応答回数

            Static holdPos時間 As String = ""

            Dim currentPosition As Double
            currentPosition = MediaPlayer.Ctlcontrols.currentPosition

            ' Either limit ends playback. With _startPosition 35.4 and _durationSeconds 30,
            ' playback stops at 30 s of wall time or at media position 65.4, whichever comes
            ' first.
            If nowElapse >= _durationSeconds Or currentPosition >= _startPosition + _durationSeconds Then

                PositionTimer.Enabled = False

                ' The label is set to the end time and refreshed before the player stops. The 200
                ' ms sleep holds that final frame before 強制終了 ends the process.
                TimeLabel.Text = " " & 動画終了時刻ベース & " ( " & 動画開始時刻ベース & " ～ " & 動画終了時刻ベース & " )"

                TimeLabel.Refresh()

                MediaPlayer.Ctlcontrols.stop()

                System.Threading.Thread.Sleep(200)

                Call 強制終了()

            End If

            Dim positionText As String

            ' currentPosition is rounded to whole seconds when passed to SecondsToTime, so 59.6 gives
            ' 01:00.
            positionText = SecondsToTime(currentPosition)

            ' Positions that format as "00:00" leave TimeLabel unchanged, so positions below half
            ' a second are not shown.
            If positionText <> "00:00" Then

                holdPos時間 = positionText

                TimeLabel.Text = " " & positionText & " ( " & 動画開始時刻ベース & " ～ " & 動画終了時刻ベース & " )"

            End If

        End If

    End Sub

    ''' <summary>
    ''' Configures playback once the media reports its frame size. It sets the span length and start
    ''' position, seeks there, computes the window size and place from Settings2, then shows the
    ''' form and plays. Its last step fills _videoWidth and _videoHeight, which moves
    ''' PositionTimer_Tick to its second phase.
    ''' </summary>
    Private Sub calcTotalPlayTime()

        ' The DoEvents calls below can dispatch another PositionTimer tick while this method runs.
        ' The flag makes that nested call return at once, and it is cleared on each early exit and
        ' at the end.
        Static 処理した_durationValid_flag As Boolean = False

        If 処理した_durationValid_flag Then Exit Sub

        処理した_durationValid_flag = True

        Dim movieWidth As Integer

        Dim movieHeight As Integer

        Dim movieDurationString As String

        Dim movieDuration As Double

        movieWidth = MediaPlayer.Ctlcontrols.currentItem.imageSourceWidth

        movieHeight = MediaPlayer.Ctlcontrols.currentItem.imageSourceHeight

        movieDurationString = MediaPlayer.Ctlcontrols.currentItem.durationString

        movieDuration = MediaPlayer.Ctlcontrols.currentItem.duration

        ' Until the media has opened, its width and height are both 0. The method returns, clears
        ' the flag, and runs again on the next tick.
        If movieWidth = 0 And movieHeight = 0 And movieDuration = 0 Then

            処理した_durationValid_flag = False

            Exit Sub

        End If

        If movieWidth = 0 And movieHeight = 0 Then

            処理した_durationValid_flag = False

            Exit Sub

        End If

        MediaPlayer.Ctlcontrols.stop()

        ' The parsed duration plus one second. For example, "01:05" gives 65 + 1 = 66.
        _durationSeconds = DurationToSeconds(movieDurationString) + 1

        Dim 固定秒 As Integer
        固定秒 = Settings2.固定幅秒

        If gif動き = False Then
            ' This is a Boolean And an Integer, so it is true only when the duration exceeds 固定秒
            ' and 固定秒 is non-zero. A setting of 0 therefore means no limit for ordinary media.
            If _durationSeconds > 固定秒 And 固定秒 Then
                _durationSeconds = 固定秒
            End If
        Else
            ' For a GIF, any non-zero 固定秒 replaces the duration, even when it is longer than the
            ' GIF's total delay.
            If 固定秒 <> 0 Then
                _durationSeconds = 固定秒
            End If
        End If

        _startPosition = Settings2.最初秒 ' 保存初期位置
        Dim durationSec As Double
        durationSec = MediaPlayer.Ctlcontrols.currentItem.duration

        ' A duration below 1 s is read once more after 100 ms.
        If durationSec < 1 Then

            System.Threading.Thread.Sleep(100)

            durationSec = MediaPlayer.Ctlcontrols.currentItem.duration

        End If

        ' For a GIF, the length used for clamping is the chosen span itself, so the two clamps
        ' below never shorten it.
        If gif動き = True Then
            durationSec = _durationSeconds
        End If

        ' The span is limited to the media length, then the start is moved back so the span ends
        ' at the media's end, with a floor of 0. For example, with a length of 65.4 and a span of
        ' 66, the span becomes 65. With 最初秒 50, the start becomes 65.4 − 65 = 0.4.
        If _durationSeconds > durationSec Then
            _durationSeconds = durationSec

        End If


        If _startPosition + _durationSeconds >= durationSec Then

            _startPosition = durationSec - _durationSeconds

        End If

        If _startPosition <= 0 Then

            _startPosition = 0

        End If

        ' The seek is checked by comparing whole seconds. It is repeated after 50 ms and again
        ' after 100 ms if the reported position still differs.
        MediaPlayer.Ctlcontrols.currentPosition = _startPosition

        Dim checkPosition As Double

        checkPosition = MediaPlayer.Ctlcontrols.currentPosition

        If Int(_startPosition) <> Int(checkPosition) Then

            System.Threading.Thread.Sleep(50)

            MediaPlayer.Ctlcontrols.currentPosition = _startPosition

            System.Threading.Thread.Sleep(100)

            checkPosition = MediaPlayer.Ctlcontrols.currentPosition

        End If

        If Int(_startPosition) <> Int(checkPosition) Then

            System.Threading.Thread.Sleep(100)

            MediaPlayer.Ctlcontrols.currentPosition = _startPosition

        End If

        動画開始時刻ベース = SecondsToTime(_startPosition)

        動画終了時刻ベース = SecondsToTime(_startPosition + _durationSeconds)

        TimeLabel.Text = " " & 動画開始時刻ベース & " ( " & 動画開始時刻ベース & " ～ " & 動画終了時刻ベース & " )"

        ' The 250 ms interval is the pace of the second phase of PositionTimer_Tick.
        PositionTimer.Interval = 250


        ' The fit area is the working area when 全体の固定なら is set, and the full screen bounds
        ' otherwise.
        Dim rc As Rectangle = My.Computer.Screen.WorkingArea

        If Not Settings2.全体の固定なら Then

            rc = My.Computer.Screen.Bounds

        End If

        '大きさを判定
        Dim 動画幅 As Integer

        Dim 動画高さ As Integer

        Dim ret_width_ratio As Integer = Settings2.ratio幅percent

        ' 元型サイズなら keeps the native video size. Otherwise the video is fitted by aspect to
        ' ratio幅percent of the limiting screen side.
        If Settings2.元型サイズなら Then

            動画幅 = movieWidth

            動画高さ = movieHeight

            If 動画幅 = 0 Or 動画高さ = 0 Then

                強制終了()

                Exit Sub

            End If

        Else

            ' The screen's aspect ratio is compared with the video's to find the limiting side.
            ' For example, a 1920×1040 area and 1280×720 video at 50% are limited by height,
            ' giving 924×520.
            If rc.Width / rc.Height <= (movieWidth - 0) / movieHeight Then

                動画幅 = rc.Width * ret_width_ratio / 100 / movieWidth * movieWidth

                動画高さ = rc.Width * ret_width_ratio / 100 / movieWidth * movieHeight

            Else

                動画幅 = rc.Height * ret_width_ratio / 100 / movieHeight * movieWidth

                動画高さ = rc.Height * ret_width_ratio / 100 / movieHeight * movieHeight


            End If

        End If

        ' Any result still larger than the area is scaled down proportionally to fit the width,
        ' then the height.
        If 動画幅 > rc.Width Then

            動画高さ = 動画高さ / 動画幅 * rc.Width

            動画幅 = 動画幅 / 動画幅 * rc.Width

        End If

        If 動画高さ > rc.Height Then

            動画幅 = 動画幅 / 動画高さ * rc.Height

            動画高さ = 動画高さ / 動画高さ * rc.Height

        End If

        Dim p_X_abs As Integer

        Dim p_Y_abs As Integer

        ' The percentages pick the point where the window's centre lands. For example, 50% of 1920
        ' with width 924 gives (1920 − 924) / 2 = 498. The result is then clamped to keep the
        ' window inside the area.
        p_X_abs = (rc.Width * Settings2.rateX_XY_percent / 100 * 2 - 動画幅) / 2

        p_Y_abs = (rc.Height * Settings2.rateY_XY_percent / 100 * 2 - 動画高さ) / 2

        If p_X_abs < 0 Then

            p_X_abs = 0

        End If

        If p_Y_abs < 0 Then

            p_Y_abs = 0

        End If

        If p_X_abs + 動画幅 > rc.Width Then

            p_X_abs = rc.Width - 動画幅

        End If

        If p_Y_abs + 動画高さ > rc.Height Then

            p_Y_abs = rc.Height - 動画高さ

        End If

        ' The form is moved off-screen by its new size before the player and client area are
        ' resized. It moves to its final position only after that.
        Me.Location = New Point(0 - 動画幅, 0 - 動画高さ)

        MediaPlayer.Size = New System.Drawing.Size(動画幅, 動画高さ)

        MediaPlayer.ClientSize = New System.Drawing.Size(動画幅, 動画高さ)

        MediaPlayer.Bounds = New Rectangle(0, 0, 動画幅, 動画高さ)

        Me.ClientSize = New System.Drawing.Size(動画幅, 動画高さ)

        ' Pins TimeLabel to the bottom edge of the video area.
        TimeLabel.Location = New Point(0, 動画高さ - TimeLabel.Height)

        TimeLabel.Refresh()

        Me.Location = New Point(p_X_abs, p_Y_abs)

        ' A setting of 100 or more becomes 0.999, so the form's Opacity always stays below 1.
        If Settings2.固定透過率 >= 100 Then
            Me.Opacity = 0.999
        Else
            Me.Opacity = Settings2.固定透過率 / 100
        End If
        Me.TopMost = True

        Me.Show()

        Me.Refresh()

        If Settings2.固定透過率 >= 100 Then
            Me.Opacity = 0.999
        Else
            Me.Opacity = Settings2.固定透過率 / 100
        End If


        Me.Show()

        Me.Refresh()

        System.Windows.Forms.Application.DoEvents()
        Me.Show()

        Me.Refresh()

        ' These two assignments are what PositionTimer_Tick checks to end its first phase.
        _videoWidth = movieWidth

        _videoHeight = movieHeight

        ' Taken just before play, so the wall-clock limit counts only playing time.
        _startTime = Now()

        MediaPlayer.settings.mute = Settings2.ミュート
        MediaPlayer.Show()

        MediaPlayer.Visible = True

        MediaPlayer.Ctlcontrols.play()

        Me.Show()

        If Settings2.固定透過率 >= 100 Then
            Me.Opacity = 0.999
        Else
            Me.Opacity = Settings2.固定透過率 / 100
        End If

        System.Windows.Forms.Application.DoEvents()

        Me.Show()

        Me.Refresh()

        '実行完了したらフラグを下す
        処理した_durationValid_flag = False

    End Sub

    'この関数は再生時間の文字列を秒に変換する
    Private Function DurationToSeconds(ByVal 元値 As String) As Integer

        ' A GIF's total delay in milliseconds is returned as whole seconds, rounded to nearest.
        ' For example, 2400 ms gives 2.
        If gif動き And gif全体再生時間 > 0 Then
            Return (gif全体再生時間 / 1000)
        End If

        If 元値 = "" Then

            Return 0

        End If

        Dim fieldValue As Integer = 0

        Dim totalSeconds As Integer = 0

        元値 = 元値 & "/"

        ' Digits build each field, each ":" multiplies the running total by 60 and adds the field,
        ' and "." or the appended "/" does the same and stops. Other characters are skipped. For
        ' example, "1:02:05" gives 3725 seconds, and "00:05.5" gives 5.
        For i As Integer = 1 To Len(元値)

            Dim s As String

            s = Mid(元値, i, 1)

            If s = ":" Then

                totalSeconds = totalSeconds * 60 + fieldValue

                fieldValue = 0

            ElseIf s = "." Or s = "/" Then

                totalSeconds = totalSeconds * 60 + fieldValue

                fieldValue = 0

                i = 10000

            ElseIf "0" <= s And s <= "9" Then

                fieldValue = fieldValue * 10 + Val(s)

            End If

        Next i

        Return totalSeconds

    End Function

    ''' <summary>
    ''' Stops the position timer and sizes the player to three quarters of the working area's
    ''' limiting side. It then centres the form, plays, and shows the source size and duration
    ''' string in a message box. It does nothing while either dimension is 0.
    ''' </summary>
    Private Sub Label1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Dim movieWidth As Integer = MediaPlayer.Ctlcontrols.currentItem.imageSourceWidth

        Dim movieHeight As Integer = MediaPlayer.Ctlcontrols.currentItem.imageSourceHeight

        Dim movieDuration As Date = MediaPlayer.Ctlcontrols.currentItem.durationString

        If movieWidth = 0 Or movieHeight = 0 Then

            Exit Sub

        End If


        PositionTimer.Enabled = False


        MediaPlayer.Ctlcontrols.stop()

        Dim frameWidth As Integer

        Dim frameHeight As Integer

        Dim rc As Rectangle = My.Computer.Screen.WorkingArea

        If rc.Width / rc.Height <= (movieHeight - 0) / movieHeight Then

            frameWidth = rc.Width / 4 * 3 / movieWidth * movieWidth

            frameHeight = rc.Width / 4 * 3 / movieWidth * movieHeight

        Else

            frameWidth = rc.Height / 4 * 3 / movieHeight * movieWidth

            frameHeight = rc.Height / 4 * 3 / movieHeight * movieHeight

        End If

        Dim frameLeft As Integer = (rc.Width - frameWidth) / 2

        Dim frameTop As Integer = (rc.Height - frameHeight) / 2

        Me.ClientSize = New System.Drawing.Size(frameWidth, frameHeight)

        MediaPlayer.Size = New System.Drawing.Size(frameWidth, frameHeight)

        Me.Location = New Point(frameLeft, frameTop)

        Me.Show()

        Me.Refresh()

        MediaPlayer.Ctlcontrols.play()

        Dim tempControls As System.Windows.Forms.Control.ControlCollection

        tempControls = MediaPlayer.Controls

        Dim tempMedia As WMPLib.IWMPMedia

        tempMedia = MediaPlayer.Ctlcontrols.currentItem

        Dim tempControls2 As WMPLib.IWMPControls

        tempControls2 = MediaPlayer.Ctlcontrols

        Dim tempMarker As Integer

        tempMarker = MediaPlayer.Ctlcontrols.currentMarker

        Dim tempWindow As AxWMPLib.AxWindowsMediaPlayer

        tempWindow = MediaPlayer

        Dim tempIndex As Integer = 0

        MsgBox("aaax  " & movieWidth & vbCrLf & _
        "aaay  " & movieHeight & vbCrLf & _
        "aaas  " & movieDuration)

    End Sub

    Private Sub MediaPlayer_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MediaPlayer.Enter

    End Sub

    Private Sub MediaPlayer_MouseDownEvent(ByVal sender As System.Object, ByVal e As AxWMPLib._WMPOCXEvents_MouseDownEvent) Handles MediaPlayer.MouseDownEvent
        Dim flags As Integer = 0
    End Sub

    Private Sub MediaPlayer_MouseMoveEvent(ByVal sender As System.Object, ByVal e As AxWMPLib._WMPOCXEvents_MouseMoveEvent) Handles MediaPlayer.MouseMoveEvent
        Dim fg1 As System.Windows.Forms.MouseButtons = System.Windows.Forms.Control.MouseButtons
        If fg1 = MouseButtons.Left Then
            Dim x As Integer = 0

        ElseIf fg1 = MouseButtons.Right Then

            Dim x As Integer = 0
        End If
    End Sub

    Private Sub MediaPlayer_MouseUpEvent(ByVal sender As System.Object, ByVal e As AxWMPLib._WMPOCXEvents_MouseUpEvent) Handles MediaPlayer.MouseUpEvent
    End Sub

    Private Sub MediaPlayer_ClickEvent(ByVal sender As System.Object, ByVal e As AxWMPLib._WMPOCXEvents_ClickEvent) Handles MediaPlayer.ClickEvent
    End Sub

    Private Sub MediaPlayer_DoubleClickEvent(ByVal sender As System.Object, ByVal e As AxWMPLib._WMPOCXEvents_DoubleClickEvent) Handles MediaPlayer.DoubleClickEvent
    End Sub


    Private Sub MediaPlayer_EndOfStreamEvent(ByVal sender As System.Object, ByVal e As AxWMPLib._WMPOCXEvents_EndOfStreamEvent) Handles MediaPlayer.EndOfStream
    End Sub

    ''' <summary>
    ''' After Load has set a positive duration, minimizing the form ends the process. Size changes
    ''' made before Load are ignored.
    ''' </summary>
    Private Sub FormVplayer半_SizeChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.SizeChanged
        If _durationSeconds <= 0 Then
            Exit Sub
        End If

        If Me.WindowState = FormWindowState.Minimized Then
            強制終了()
        End If
    End Sub

    ''' <summary>
    ''' Formats as m:ss padded to two digits, with an hour field only from one hour up. For example,
    ''' 3725 gives "1:02:05" and 65 gives "01:05".
    ''' </summary>
    Private Function SecondsToTime(ByVal 再生秒 As Integer) As String
        'この関数は再生時間を時分秒に分解する
        Dim chan As String = ""

        Dim jihour As Integer = Int(再生秒 / 3600)

        Dim jiminute As Integer = Int(再生秒 / 60) - jihour * 60

        Dim jisecond As Integer = 再生秒 - jiminute * 60 - jihour * 3600

        If jihour >= 1 Then

            chan = jihour.ToString & ":"

        End If

        chan = chan & Strings.Right("00" & jiminute, 2) & ":" & Strings.Right("00" & jisecond, 2)

        Return chan

    End Function
End Class
End Namespace

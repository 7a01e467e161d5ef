' Shows a small square window with an executable's icon and name, accepts files dropped onto it,
' and hands the dropped path to the main form to launch with that executable. A caller sets
' _exePath and calls LoadIconAndShow, which loads the icon and repaints. On first load the form
' scales its layout, records the screen's working area and fits the close button's font. Dragging
' with the left button moves the window, clamped to the working area. A drop resolves .lnk
' shortcuts and calls LaunchItem; the close button may register the dropped path, then shows the
' main form, and closing re-enables its menus.
Imports System.IO

Public Class TrayForm

    ''' <summary>
    ''' Cursor offset inside the picture box at mouse-down; MouseMove subtracts it from the current
    ''' cursor position to get how far to move the form.
    ''' </summary>
    Dim mdownpoint_A_X As Integer
    Dim mdownpoint_A_Y As Integer
    Dim mdownpoint_B_X As Integer
    Dim mdownpoint_B_Y As Integer
    ''' <summary>
    ''' Form size captured in Load after w_位置動かし has scaled it, so the drag clamp uses the scaled
    ''' size.
    ''' </summary>
    Dim w_本体の幅 As Integer
    Dim w_本体の高さ As Integer
    ''' <summary>
    ''' Working-area size of the primary screen, filled in Load; with w_画面左 and w_画面上 it bounds
    ''' where the form may be dragged.
    ''' </summary>
    Public _screenWidth As Integer
    Public _screenHeight As Integer
    Dim w_画面左 As Integer
    Dim w_画面上 As Integer
    Private w_メニュー文字 As Font
    Dim disp_上位置_Y As Integer
    Dim disp_下位置_Y As Integer
    Dim mup_左 As Boolean
    Dim mup_右 As Boolean
    Dim mup_上 As Boolean
    Dim mup_下 As Boolean
    Dim mup_標準 As Boolean = False
    ''' <summary>
    ''' Form position the drag works from; it is re-read at each mouse-down and advanced by each
    ''' move.
    ''' </summary>
    Dim w_本体の左位置 As Integer
    Dim w_本体の上位置 As Integer
    Dim w_余白 As Integer = 20
    Dim w_余白_下 As Integer = 0
    Dim w_フラグ As Boolean = True
    Public _exePath As String = ""
    ''' <summary>
    ''' Stays Nothing until LoadIconAndShow runs; Paint relies on catching the resulting exception
    ''' to skip drawing.
    ''' </summary>
    Dim w_キャプチャー画像 As Bitmap
    Public _statusText As String = ""
    Public _pendingPath As String = ""
    ''' <summary>
    ''' Has no initializer, so it starts as Nothing; CloseButton_Click's = "" test still treats it
    ''' as empty, because VB string comparison equates Nothing with "".
    ''' </summary>
    Public _droppedPath As String
    Public _isImageDrop As Boolean = False
    Public _isFolderDrop As Boolean = False
    Private w_サイズ復元済 As Boolean = False
    ''' <summary>
    ''' Both scale factors are read once, when the form is constructed, so AppState.MainFormInstance
    ''' must already exist by then, and later changes on the main form do not resize this instance.
    ''' </summary>
    Dim w_表示倍率 As Single = AppState.MainFormInstance.表示倍率
    Dim w_文字倍率 As Single = AppState.MainFormInstance.右クリックボタン_文字大きさ

    Public Sub New()
        ' この呼び出しはデザイナーで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。

    End Sub

    ''' <summary>
    ''' Returns the main form to its normal state: its menu and tool strips are enabled and both
    ''' SharedState2 codes go back to 0. This runs on every close, including the one
    ''' CloseButton_Click triggers.
    ''' </summary>
    Private Sub Formトレイ_実行用_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        AppState.MainFormInstance.MenuStrip1.Enabled = True
        AppState.MainFormInstance.ToolStrip1.Enabled = True
        SharedState2.ReservedCode = 0
        SharedState2.WindowStateCode = 0
    End Sub

    Private Sub Formトレイ_実行用_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        PreviewPictureBox.AllowDrop = True
        ' Scaling must happen before the size fields below are read; otherwise the drag clamp
        ' would use the designer size.
        w_位置動かし()

        Me.Location = New Point(Me.Width * 3, Me.Height)
        w_本体の幅 = Me.Width
        w_本体の高さ = Me.Height + (w_余白 * 0)
        Dim ワーキングエリア = Screen.PrimaryScreen.WorkingArea
        _screenWidth = ワーキングエリア.Width
        _screenHeight = ワーキングエリア.Height
        w_画面左 = ワーキングエリア.Left
        w_画面上 = ワーキングエリア.Top
        w_本体の左位置 = Me.Left
        w_本体の上位置 = Me.Top

        ' The bitmap only supplies a Graphics object for MeasureString and is disposed at the end
        ' of the method.
        Dim bmp1 As New Bitmap(30, 30)
        Dim gp1 As Graphics = Graphics.FromImage(bmp1)
        Dim w_ボタン文字_最終文字サイズ As Integer = 1
        Dim w_ボタン文字_文字幅指定 As Integer = 50
        Dim font_シミュレート As Font
        Dim font_SizeF_シミュレート As SizeF
        ' Tries bold fonts from size 50 down to 1 and keeps the first one whose rendered
        ' close-button text is narrower than the button. If none fits, the font from w_位置動かし
        ' stays.
        Do
            font_シミュレート = New Font(Control.DefaultFont.Name, w_ボタン文字_文字幅指定, FontStyle.Bold)
            font_SizeF_シミュレート = gp1.MeasureString(Me.CloseButton.Text, font_シミュレート)

            If font_SizeF_シミュレート.Width < CloseButton.Width Then
                'フォントサイズを設定
                CloseButton.Font = font_シミュレート
                w_ボタン文字_最終文字サイズ = w_ボタン文字_文字幅指定
                ' Setting the size to 0 lets the decrement below make it -1, which ends the loop.
                ' The chosen font is kept by the button and is not disposed.
                w_ボタン文字_文字幅指定 = 0
            Else
                font_シミュレート.Dispose()
            End If
            w_ボタン文字_文字幅指定 -= 1
        Loop While w_ボタン文字_文字幅指定 >= 1
        gp1.Dispose()
        bmp1.Dispose()

        ' Load leaves the form hidden.
        Me.Hide()
    End Sub

    Private Sub PreviewPictureBox_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles PreviewPictureBox.DragDrop
        w_実行用_DragDrop(sender, e)
    End Sub

    Private Sub PreviewPictureBox_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles PreviewPictureBox.DragEnter
        'ファイルでもディレクトリでもとりあえず、受け入れる
        e.Effect = DragDropEffects.Copy
    End Sub

    Private Sub PreviewPictureBox_MouseDown(ByVal sender As Object,
    ByVal e As System.Windows.Forms.MouseEventArgs) Handles PreviewPictureBox.MouseDown

        mdownpoint_A_X = e.X
        mdownpoint_A_Y = e.Y

        mdownpoint_B_X = Me.Left * 0 + Me.Width
        mdownpoint_B_Y = Me.Top * 0 + Me.Height

        mup_左 = False
        mup_右 = False
        mup_上 = False
        mup_下 = False
        mup_標準 = False

        ' Snapshot of the position the drag starts from; MouseMove adds each offset to these
        ' values, not to Me.Left and Me.Top.
        w_本体の左位置 = Me.Left
        w_本体の上位置 = Me.Top

    End Sub
    Private Sub PreviewPictureBox_MouseEnter(sender As Object, e As System.EventArgs) Handles PreviewPictureBox.MouseEnter

    End Sub
    Private Sub PreviewPictureBox_MouseLeave(sender As Object, e As System.EventArgs) Handles PreviewPictureBox.MouseLeave

    End Sub

    Private Sub PreviewPictureBox_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PreviewPictureBox.MouseMove

        ' Plain hovering with no button pressed never moves the form.
        If e.Button = MouseButtons.None Then
            Exit Sub
        End If

        ' Static locals run their initializer only once, and the next two lines overwrite them
        ' anyway. Because the form follows the cursor, e.X comes back near mdownpoint_A_X after
        ' each move, so each difference is the step since the previous event.
        Static ポイントdiff_X As Integer = e.X
        Static ポイントdiff_Y As Integer = e.Y

        ポイントdiff_X = e.X - mdownpoint_A_X
        ポイントdiff_Y = e.Y - mdownpoint_A_Y

        If e.Button = MouseButtons.Left Then

            If (ポイントdiff_X <> mdownpoint_A_X) Or (ポイントdiff_Y <> mdownpoint_A_Y) Then
                mup_標準 = True
            End If

            If ポイントdiff_X <> 0 Or ポイントdiff_Y <> 0 Then
                ' Keeps the form inside the working area: Left stays in its left edge to that edge
                ' + _screenWidth - width, e.g. 0 to 1792 for 1920 and 128 with no left taskbar.
                If (w_本体の左位置 + ポイントdiff_X > w_画面左) And (w_本体の左位置 + ポイントdiff_X + w_本体の幅 < w_画面左 + _screenWidth) Then
                    w_本体の左位置 = w_本体の左位置 + ポイントdiff_X
                ElseIf w_本体の左位置 + ポイントdiff_X <= w_画面左 Then
                    w_本体の左位置 = w_画面左
                ElseIf w_本体の左位置 + ポイントdiff_X + w_本体の幅 >= w_画面左 + _screenWidth Then
                    w_本体の左位置 = w_画面左 + _screenWidth - w_本体の幅
                End If

                ' The vertical clamp works the same way: with a working area of top 0 and height
                ' 1040 and a form height of 128, Top stays between 0 and 912.
                If (w_本体の上位置 + ポイントdiff_Y > w_画面上) And (w_本体の上位置 + ポイントdiff_Y + w_本体の高さ < w_画面上 + _screenHeight) Then
                    w_本体の上位置 = w_本体の上位置 + ポイントdiff_Y
                ElseIf w_本体の上位置 + ポイントdiff_Y <= w_画面上 Then
                    w_本体の上位置 = w_画面上
                ElseIf w_本体の上位置 + ポイントdiff_Y + w_本体の高さ >= w_画面上 + _screenHeight Then
                    w_本体の上位置 = w_画面上 + _screenHeight - w_本体の高さ
                End If
                Me.Location = New Point(w_本体の左位置, w_本体の上位置)
            End If

        ElseIf e.Button = MouseButtons.Right Then
        End If

    End Sub

    Private Sub PreviewPictureBox_MouseUp(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles PreviewPictureBox.MouseUp

        Dim w_位置_X As Integer = e.X
        Dim w_位置_Y As Integer = e.Y
    End Sub

    ''' <summary>
    ''' Opens the .lnk through the WScript.Shell COM object using late-bound calls and returns three
    ''' values by reference: the target path, the icon file, and whether that target exists as a
    ''' file or folder.
    ''' </summary>
    Public Sub ResolveShortcut(ByVal w_ショートカットパス As String, ByRef w_リンク先 As String, ByRef w_アイコン場所 As String, ByRef w_存在 As Boolean)
        Dim w_アイコン As String
        Dim w_パス As String
        Dim w_カンマ位置 As Integer
        Dim w_シェル As Object = CreateObject("WScript.Shell")
        Dim w_ショートカット As Object
        Dim w_ターゲット As Object

        w_パス = w_ショートカットパス
        w_ショートカット = w_シェル.createshortcut(w_パス)
        w_ターゲット = w_ショートカット.targetpath
        w_リンク先 = CStr(w_ターゲット)
        w_存在 = False
        If IO.File.Exists(w_リンク先) Then
            w_存在 = True
        ElseIf IO.Directory.Exists(w_リンク先) Then
            w_存在 = True
        End If

        w_アイコン場所 = w_ショートカット.Iconlocation.ToString
        w_アイコン = w_ショートカット.Iconlocation.ToString
        w_カンマ位置 = Len(w_アイコン)
        ' IconLocation has the form "file,index". The scan runs from the end and stops at the last
        ' comma; setting i to 1 makes Next end the loop. For "app.exe,0" the result is "app.exe",
        ' and a string with no comma is kept whole.
        For i As Integer = Len(w_アイコン) To 1 Step -1
            If Mid(w_アイコン, i, 1) = "," Then
                w_カンマ位置 = i - 1
                i = 1
            End If
        Next
        w_アイコン = Mid(w_アイコン, 1, w_カンマ位置)
        w_アイコン場所 = w_アイコン
    End Sub

    Private Sub w_実行用_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs)
        'ドロップ後に呼ばれる

        Dim w_拡張子 As String
        Dim w_動かし先ファイル_従来定数 As String
        Dim w_画像か As String
        Dim w_動かし先ファイル_ As String
        Dim myFiles() As String

        myFiles = CType(e.Data.GetData(DataFormats.FileDrop), String())
        If myFiles Is Nothing OrElse myFiles.Length = 0 Then
            Exit Sub
        End If

        ' Appending vbCrLf and then cutting the last two characters yields exactly myFiles(0).
        ' Only the first of several dropped items is used.
        w_動かし先ファイル_ = myFiles(0) & vbCrLf
        Dim w_動かし先ファイル_weighti As String = Mid(w_動かし先ファイル_, 1, Len(w_動かし先ファイル_) - 2)
        _droppedPath = w_動かし先ファイル_weighti
        ' The unresolved path is kept so that a shortcut itself can still be passed on below.
        w_動かし先ファイル_従来定数 = w_動かし先ファイル_weighti
        w_画像か = Path.GetExtension(_droppedPath).ToLower '小文字に統一
        w_拡張子 = w_画像か
        If w_画像か = ".lnk" Then
            Dim w_temp1 As String
            Dim w_temp2 As String
            Dim w_temp3 As Boolean
            ResolveShortcut(_droppedPath, w_temp1, w_temp2, w_temp3)
            _droppedPath = w_temp1
        End If
        ' The folder test uses the resolved target, so a shortcut to a folder counts as a folder
        ' drop.
        If IO.Directory.Exists(_droppedPath) Then
            _isFolderDrop = True
        Else
            _isFolderDrop = False
        End If
        w_画像か = Path.GetExtension(_droppedPath).ToLower
        Me.Refresh()
        Dim w_ドラッグしたファイル As String = ""
        Dim str_disp_目的地 As String = ""
        ' _isImageDrop is not changed in this method.
        If _isImageDrop Then
            str_disp_目的地 = w_画像か & "画像"

            w_ドラッグしたファイル = System.IO.Path.GetFileName(_droppedPath)
            str_disp_目的地 += vbCrLf & vbCrLf & w_ドラッグしたファイル
        ElseIf _isFolderDrop Then
            w_ドラッグしたファイル = System.IO.Path.GetFileName(_droppedPath)
            str_disp_目的地 = vbCrLf & w_ドラッグしたファイル
            str_disp_目的地 += " フォルダ"
        Else
            w_ドラッグしたファイル = System.IO.Path.GetFileName(_droppedPath)
            str_disp_目的地 += vbCrLf & vbCrLf & w_ドラッグしたファイル
        End If

        Dim w_フォームの左上座標_X As Integer
        w_フォームの左上座標_X = e.X
        Dim w_フォームの左上座標_Y As Integer
        w_フォームの左上座標_Y = e.Y
        ' Example: if a.lnk points to b.txt, the FileInfoExeName executable receives a.lnk and any
        ' other executable receives b.txt. A target with no extension, such as a folder, makes
        ' w_画像か empty, so the resolved path is passed even then.
        If w_画像か <> "" AndAlso w_拡張子.ToLower = ".lnk" AndAlso _exePath = AppState.FileInfoExeName Then
            AppState.MainFormInstance.LaunchItem(_exePath, w_動かし先ファイル_従来定数)
        Else
            AppState.MainFormInstance.LaunchItem(_exePath, _droppedPath)
        End If

    End Sub

    Private Sub CloseButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CloseButton.Click

        ' Nothing is registered for the three special executables or when nothing was dropped;
        ' every branch still reaches the show-and-close steps at the end.
        If _exePath = AppState.FileInfoExeName Then
        ElseIf _exePath = AppState.TimerCommandLine Then
        ElseIf _exePath = AppState.HibernateExeName Then
        ElseIf _droppedPath = "" Then
        Else
            Dim w_ファイルは既に存在している As Boolean = False
            Dim w_追加結果 As Boolean
            Dim w_ファイル名 As String
            ' Duplicate test is an exact, case-sensitive string match against every registered
            ' path.
            For i As Integer = 0 To AppState.AlternateMenuItems.Length - 1
                Dim w_登録ファイル名 As String = AppState.AlternateMenuItems(i).Path
                If w_登録ファイル名 = _droppedPath Then
                    w_ファイルは既に存在している = True
                End If
            Next

            w_ファイル名 = System.IO.Path.GetFileName(_droppedPath)
            ' A path that is already registered skips the question. Otherwise any answer except No
            ' goes ahead with the registration.
            If w_ファイルは既に存在している OrElse AppState.ShowMessage("「" & w_ファイル名 & "」をファイル一覧に登録しますか", vbYesNo) <> MsgBoxResult.No Then
                w_追加結果 = AppState.MainFormInstance.RegisterItem(_droppedPath)
                AppState.MainFormInstance.w_リスト内容操作()
                ' The schedule entry stores the main form's third and fourth text boxes as they
                ' are at the time of this click.
                AppState.SettingsInstance.AddScheduleEntry(_exePath, _droppedPath, AppState.MainFormInstance.ThirdTextBox.Text, AppState.MainFormInstance.FourthTextBox.Text)
            End If
        End If

        AppState.MainFormInstance.Show()
        AppState.MainFormInstance.WindowState = Windows.Forms.FormWindowState.Normal
        ' Me.Close raises FormClosing, which restores the main form's menus.
        Me.Close()
    End Sub

    Private Sub PreviewPictureBox_Paint(ByVal sender As Object, ByVal e As PaintEventArgs) Handles PreviewPictureBox.Paint
        ' A Nothing bitmap throws on .Width and lands in the Catch; both paths skip painting.
        Try
            If w_キャプチャー画像.Width < 5 Then
                Exit Sub
            End If
        Catch ex参照不足 As Exception
            Exit Sub
        End Try

        Dim w_pic_right As Integer = PreviewPictureBox.Width - 1
        Dim w_pic_bottom As Integer = PreviewPictureBox.Height - 1

        Dim pen_黒 As New Pen(Color.Black)
        Dim pen_白 As New Pen(Color.White)

        ' "/" is floating-point division and the result is rounded into the Integer, so the icon
        ' takes half the box width: 64 for a width of 128.
        Dim w_描画サイズ As Integer = ((PreviewPictureBox.Width / 4) * 2)

        ' A one-pixel white outer frame with a black frame just inside it.
        e.Graphics.DrawRectangle(pen_白, 0, 0, w_pic_right, w_pic_bottom)
        e.Graphics.DrawRectangle(pen_黒, 1, 1, w_pic_right - 2, w_pic_bottom - 2)

        Dim w_ボタン文字配置_画像_X As Integer
        Dim w_ボタン文字配置_画像_Y As Integer

        ' Centres the icon: for a 128×128 box and size 64, it is drawn at (32, 32).
        w_ボタン文字配置_画像_X = (PreviewPictureBox.Width - w_描画サイズ) / 2
        w_ボタン文字配置_画像_Y = (PreviewPictureBox.Height - w_描画サイズ) / 2
        e.Graphics.DrawImage(w_キャプチャー画像, w_ボタン文字配置_画像_X, w_ボタン文字配置_画像_Y, w_描画サイズ, w_描画サイズ)

        Dim w_フォント As New Font(Control.DefaultFont.Name, 9)
        Dim str表示_EXE_Short As String = System.IO.Path.GetFileNameWithoutExtension(_exePath)
        Dim siz_ As SizeF = e.Graphics.MeasureString(str表示_EXE_Short, w_フォント)
        ' A name wider than the box is drawn from x = 0 and clipped on the right.
        If siz_.Width <= PreviewPictureBox.Width Then
            w_ボタン文字配置_画像_X = (PreviewPictureBox.Width - siz_.Width) / 2
        Else
            w_ボタン文字配置_画像_X = 0
        End If

        ' Places the baseline area 4 pixels above the bottom: for a text height of 12 in a
        ' 128-high box, Y is 112.
        w_ボタン文字配置_画像_Y = (PreviewPictureBox.Height) - siz_.Height - 2 - 2

        e.Graphics.DrawString(str表示_EXE_Short, w_フォント, Brushes.Black, w_ボタン文字配置_画像_X, w_ボタン文字配置_画像_Y)
        w_フォント.Dispose()
        pen_黒.Dispose()
        pen_白.Dispose()
    End Sub

    Public Sub LoadIconAndShow()

        If IO.File.Exists(_exePath) Then
            w_キャプチャー画像 = System.Drawing.Icon.ExtractAssociatedIcon(_exePath).ToBitmap()
        Else
            ' A blank 32×32 bitmap is wide enough to pass Paint's width check, so the frame and
            ' name are still drawn without an icon.
            w_キャプチャー画像 = New Bitmap(32, 32)
        End If
        Me.Show()
        PreviewPictureBox.Refresh()

    End Sub

    ''' <summary>
    ''' Runs each time the context menu opens. It refreshes the executable name and both option
    ''' texts from the main form and rebuilds the menu font.
    ''' </summary>
    Private Sub ボタン文字列取得()
        Dim w_ボタン文字配置_画像_X As Integer = 15

        Dim w_実行 As String
        If IO.File.Exists(_exePath) Then
            w_実行 = System.IO.Path.GetFileName(_exePath)
        Else
            w_実行 = "EXEなし"
        End If
        ExeNameTextItem.Text = w_実行

        Dim strオプション前 As String = AppState.MainFormInstance.ThirdTextBox.Text
        If strオプション前 = "" Then
            strオプション前 = "なし"
        End If
        ' Both option texts are cut to 15 characters plus "～": a 20-character option shows its
        ' first 15 characters and then "～".
        If Len(strオプション前) > w_ボタン文字配置_画像_X Then
            strオプション前 = Mid(strオプション前, 1, w_ボタン文字配置_画像_X) & "～"
        End If

        Me.OptionBeforeTextItem.Text = strオプション前

        Dim str_オプション後 As String = AppState.MainFormInstance.FourthTextBox.Text
        If str_オプション後 = "" Then
            str_オプション後 = "なし"
        End If
        If Len(str_オプション後) > w_ボタン文字配置_画像_X Then
            str_オプション後 = Mid(str_オプション後, 1, w_ボタン文字配置_画像_X) & "～"
        End If

        Me.OptionAfterTextItem.Text = str_オプション後

        ' Unlike the field read at construction, the text scale is read live on each opening. The
        ' old font is disposed only after the menu holds the new one.
        Dim w_フォント_new As New Font(Control.DefaultFont.Name, 9 * AppState.MainFormInstance.右クリックボタン_文字大きさ)
        Dim w_フォント_old As Font = w_メニュー文字
        Me.TrayMenu.Font = w_フォント_new
        w_メニュー文字 = w_フォント_new
        If w_フォント_old IsNot Nothing Then
            w_フォント_old.Dispose()
        End If
    End Sub

    Private Sub TrayMenu_Opening(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles TrayMenu.Opening
        ボタン文字列取得()
    End Sub

    Private Sub w_位置動かし()

        ' The flag is true only while the body runs, so a nested call made during the resizing
        ' returns at once instead of laying out again.
        If w_サイズ復元済 Then
            Exit Sub
        End If
        w_サイズ復元済 = True
        Dim w_フォント As Font

        ' Everything is scaled from a 128-pixel base: at a display scale of 1.5 the client area is
        ' 192×192 and the close button is 48×48 at x = 144, flush with the right edge.
        Me.ClientSize = New Size(128 * w_表示倍率, 128 * w_表示倍率)
        w_フォント = New Font(Control.DefaultFont.Name, 9 * w_文字倍率 * w_表示倍率)
        Me.PreviewPictureBox.Location = New Point(0 * w_表示倍率, 0 * w_表示倍率)
        Me.PreviewPictureBox.Size = New Size(128 * w_表示倍率, 128 * w_表示倍率)
        Me.TrayMenu.Size = New Size(341 * w_表示倍率, 202 * w_表示倍率)

        ' Load's font-fitting loop replaces this font whenever some size from 50 down to 1 fits
        ' the button.
        CloseButton.Font = New Font("MS UI Gothic", 12 * w_文字倍率 * w_表示倍率, FontStyle.Bold, GraphicsUnit.Point, CType(128, Byte))
        CloseButton.Location = New Point(96 * w_表示倍率, 0 * w_表示倍率)
        CloseButton.Size = New Size(32 * w_表示倍率, 32 * w_表示倍率)
        w_サイズ復元済 = False
    End Sub

End Class

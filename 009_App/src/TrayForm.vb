' A small form that the user drags by its picture box and that takes files dropped onto that box.
' Load caches the form size and the working-area size, which MouseDown and MouseMove use to move
' the form and keep it on screen. A dropped path, or the target of a dropped shortcut, is stored
' in ViewState, and ViewState.LastName decides whether the form closes.
Imports System.IO
Partial Public Class TrayForm
    ''' <summary>
    ''' Pointer position inside the picture box at press time; MouseMove measures each drag step
    ''' against it.
    ''' </summary>
    Private downX, downY, downWidth, downHeight As Integer
    Private formWidth%, formHeight%
    Public ScreenWidth As Integer, ScreenHeight As Integer
    Private markX As Integer, markY As Integer
    Private hitLeft As Boolean, hitTop As Boolean
    Private hitRight As Boolean, hitBottom As Boolean
    Private moved As Boolean = False
    Private posX As Integer, posY As Integer
    '位置間隔
    Private spacing As Integer = 20
    Private offset As Integer = 0
    '移動の向き
    Private forward As Boolean = True
    Private Sub TrayForm_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Me.Icon = System.Drawing.Icon.ExtractAssociatedIcon(System.Windows.Forms.Application.ExecutablePath)
        Me.ImagePictureBox.AllowDrop = True
        '位置のための計算
        formWidth = Me.Width
        ' spacing * 0 adds nothing, so formHeight is just the form height, which the vertical
        ' clamp uses.
        formHeight = Me.Height + spacing * 0
        '作業領域(タスクトレイを除いた表示の範囲)を取得する
        Dim wa As Rectangle = _
            My.Computer.Screen.WorkingArea
        'マルチフォーム用
        ScreenWidth = wa.Width
        ' Only the size is kept; MouseMove clamps to 0..ScreenWidth and 0..ScreenHeight, treating
        ' the area as if it began at the origin.
        ScreenHeight = wa.Height
        posX = Me.Left
        posY = Me.Top

        '見えないイメージ
        Dim bmp As New Bitmap(30, 30)
        'グラフィックスオブジェクトを取得
        Dim g As Graphics = Graphics.FromImage(bmp)
        '最適なフォントサイズ
        Dim mojiretsu As Integer = 1
        'フォントサイズ
        For i As Integer = 50 To 1 Step -1
            Dim testFont As New Font(DefaultFont.Name, i, FontStyle.Bold)
            '文字列を描画するのに必要な大きさを計測
            Dim textSize As SizeF = g.MeasureString(CloseButton.Text, testFont)
            '計測してみる
            If textSize.Width < Me.CloseButton.Width Then
                Me.CloseButton.Font = testFont
                mojiretsu = i
                '成功
                i = 0
            Else
                testFont.Dispose()
            End If
        Next
        g.Dispose()
        bmp.Dispose()
    End Sub
    Private Sub ImagePictureBox_DragDrop(ByVal sender As Object, ByVal e As DragEventArgs) Handles ImagePictureBox.DragDrop
        '読み込み
        LoadDroppedFile(sender, e)
    End Sub
    Private Sub ImagePictureBox_DragEnter(ByVal sender As Object, ByVal e As DragEventArgs) Handles ImagePictureBox.DragEnter
        'ファイルがドラッグされたとき、
        'カーソルの形を変える
        e.Effect = DragDropEffects.Copy
    End Sub
    Private Sub ImagePictureBox_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles ImagePictureBox.MouseDown
        '位置(保存)を取得する
        downX = e.X
        downY = e.Y
        downWidth = Me.Left * 0 + Me.Width
        downHeight = Me.Top * 0 + Me.Height
        hitLeft = False
        hitTop = False
        hitRight = False
        hitBottom = False
        '移動してない
        moved = False
        posX = Me.Left
        posY = Me.Top
    End Sub
    Private Sub ImagePictureBox_MouseEnter(ByVal sender As Object, ByVal e As EventArgs) Handles ImagePictureBox.MouseEnter

    End Sub
    Private Sub ImagePictureBox_MouseLeave(ByVal sender As Object, ByVal e As EventArgs) Handles ImagePictureBox.MouseLeave
    End Sub
    Private Sub ImagePictureBox_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs) Handles ImagePictureBox.MouseMove
        'MouseUpを行ったときには移動をさせない、Downで行う
        If (e.Button = Windows.Forms.MouseButtons.None) Then
            Exit Sub
        End If
        ' Static initializers run only once, and both values are overwritten on every call, so
        ' they act as plain locals.
        Static deltaX As Integer = e.X
        Static deltaY As Integer = e.Y
        ' The form moves along with the pointer, so e.X stays near downX, and each delta is the
        ' movement since the last repositioning.
        deltaX = e.X - downX
        deltaY = e.Y - downY
        If e.Button = MouseButtons.Left Then
            '移動
            If (deltaX <> downX) Or (deltaY <> downY) Then
                moved = True
            End If
            If (deltaX <> 0) Or (deltaY <> 0) Then
                ' The form is kept inside the working area; with formWidth 200, ScreenWidth 1920,
                ' posX 1700 and deltaX 30, 1730+200 reaches 1920, so posX becomes 1720.
                If posX + deltaX > 0 And posX + deltaX + formWidth < ScreenWidth Then
                    posX = posX + deltaX
                ElseIf posX + deltaX <= 0 Then
                    posX = 0
                ElseIf posX + deltaX + formWidth >= ScreenWidth Then
                    posX = ScreenWidth - formWidth
                End If
                If posY + deltaY > 0 And posY + deltaY + formHeight < ScreenHeight Then
                    posY = posY + deltaY
                ElseIf posY + deltaY <= 0 Then
                    posY = 0
                ElseIf posY + deltaY + formHeight >= ScreenHeight Then
                    posY = ScreenHeight - formHeight
                End If
                Me.Location = New System.Drawing.Point(posX, posY)
            End If
        ElseIf e.Button = MouseButtons.Right Then
        End If
    End Sub
    Private Sub ImagePictureBox_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs) Handles ImagePictureBox.MouseUp
        'MouseUpを行ったときには移動をさせない、Downで行う
        Dim upX As Integer, upY As Integer
        upX = e.X : upY = e.Y
    End Sub
    'ショートカットの先を知りたいよ～
    Public Sub ResolveShortcut(ByVal shortcutPath As String, ByRef targetPath As String, ByRef iconPath As String, ByRef exists As Boolean)
        Dim iconText As String
        Dim cutLength As Integer 'カウンター
        'リンク先
        Dim shell  'WshShell
        Dim shortcut, target  'WshShortcut
        ' This is a late-bound COM object from Windows Script Host; CreateShortcut opens the
        ' existing .lnk so that its TargetPath and IconLocation can be read.
        shell = CreateObject("WScript.Shell")
        shortcut = shell.createshortcut(shortcutPath)
        target = shortcut.targetpath
        targetPath = target
        exists = False
        If File.Exists(targetPath) = True Then
            'ファイルが存在する
            exists = True
        ElseIf System.IO.Directory.Exists(targetPath) = True Then
            'フォルダが存在する
            exists = True
        End If
        'アイコンの場所
        iconPath = shortcut.Iconlocation.ToString
        iconText = shortcut.Iconlocation.ToString
        '長さの変数
        cutLength = Len(iconText)
        ' IconLocation reads path,index; the backward scan cuts before the last comma, so
        ' C:\a.exe,0 (length 10, comma at 9) gives C:\a.exe. Setting ii to 1 ends the loop, and
        ' with no comma the whole text is kept.
        For ii As Integer = Len(iconText) To 1 Step -1
            If Mid(iconText, ii, 1) = "," Then
                cutLength = ii - 1
                ii = 1
            End If
        Next
        iconText = Mid(iconText, 1, cutLength)
        iconPath = iconText
    End Sub
    Private Sub LoadDroppedFile(ByVal sender As Object, ByVal e As DragEventArgs)
        Dim files As String() = CType(e.Data.GetData(DataFormats.FileDrop), String())
        ' Without FileDrop data nothing happens. Only the first item is used, and the vbCrLf added
        ' below is removed again by Mid, leaving the path unchanged.
        If files Is Nothing Then Exit Sub
        '表示
        Dim firstFile As String = files(0) + vbCrLf
        '短くする
        Dim filePath As String = Mid(firstFile, 1, Len(firstFile) - 2)
        'アプリのフォルダ
        ViewState.LastPath = filePath
        'ショートカット用
        Dim ext As String = System.IO.Path.GetExtension(ViewState.LastPath).ToLower
        If ext = ".lnk" Then
            'アイコンとパスは必要ない
            Dim target As String
            Dim icon As String
            Dim found As Boolean
            Call ResolveShortcut(ViewState.LastPath, target, icon, found)
            ViewState.LastPath = target
        End If
        ' Folders set IsLocked and close the form when LastName is フォルダ; files clear IsLocked and
        ' close it when LastName is empty or equals the extension case-insensitively, e.g. .TXT
        ' for a.txt.
        If (System.IO.Directory.Exists(ViewState.LastPath) = True) Then
            'フォルダ用
            ViewState.IsLocked = True
            If ViewState.LastName = "フォルダ" Then
                Me.Close()
            End If
        Else
            'ファイル用
            ViewState.IsLocked = False
            If ViewState.LastName = "" Then
                Me.Close()
            End If
            ext = System.IO.Path.GetExtension(ViewState.LastPath).ToLower
            If ViewState.LastName.ToLower = ext Then
                Me.Close()
            End If
        End If
        ' Close does not leave the method, so the beep still plays after the form has been closed.
        My.Computer.Audio.PlaySystemSound(System.Media.SystemSounds.Beep)
    End Sub
    Private Sub LoadImage(ByVal p As Object)
        '画像読み込み
        Dim img0 As Bitmap = CType(Image.FromFile(p), Bitmap)
        Dim img1 As New Bitmap(img0.Width, img0.Height)
        Dim g0 As Graphics = Graphics.FromImage(img1)
        '描画
        g0.DrawImage(img0, 0, 0, img0.Width, img0.Height)
        '解放
        img0.Dispose()
        Me.ImagePictureBox.Image = img1
    End Sub
    Private Sub CloseButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CloseButton.Click
        Me.Close() '閉じる
    End Sub
    Private Sub ImagePictureBox_Paint(ByVal sender As Object, ByVal e As PaintEventArgs) Handles ImagePictureBox.Paint
        '2つのペンを作る
        Dim boxWidth As Integer = Me.ImagePictureBox.Width - 1
        Dim boxHeight As Integer = Me.ImagePictureBox.Height - 1
        Dim p2 As New Pen(Color.Black)
        Dim p1 As New Pen(Color.White)
        '外側の白い線で囲む
        e.Graphics.DrawRectangle(p1, 0, 0, boxWidth, boxHeight)
        '内側の黒い線で囲む
        e.Graphics.DrawRectangle(p2, 1, 1, boxWidth - 2, boxHeight - 2)
        p1.Dispose()
        p2.Dispose()
    End Sub
End Class

' Shows a failure notice with four wrapped text panels, a message panel and an optional time line,
' and closes itself when its timer first ticks. Load increments the shared ErrorCount and uses it
' to place each new window lower than the last, and FormClosed decrements it again. ShowEntry and
' ShowError store text that Form可視 has already split into lines, then call Refresh so the Paint
' handlers draw it. Clicking the form or the message panel toggles the window between its base
' height and an expanded height.
Imports App.AppState

Public Class FailureForm
    ''' <summary>
    ''' The same font measures text in Form可視 and draws it in the Paint handlers, so the line breaks
    ''' match what is painted.
    ''' </summary>
    Private wrapFont As New System.Drawing.Font(System.Windows.Forms.Control.DefaultFont.Name, 11)   '改行用フォント
    Private exeText As String
    Private fileText As String
    Private beforeText As String
    Private afterText As String
    Private allText As String
    ''' <summary>
    ''' Taken at construction, then captured again in Load after Show, which is the value the click
    ''' toggle uses.
    ''' </summary>
    Private baseHeight As Integer = Me.Height
    Private expandedHeight As Integer

    Private Sub AllPictureBox_Click(sender As System.Object, e As System.EventArgs) Handles MyBase.Click, AllPictureBox.Click
        ' The expanded height adds the vertical gap between DownLabel and UpLabel to the base
        ' height.
        Dim 高さ As Integer = baseHeight + (DownLabel.Top - UpLabel.Top)

        ' Static keeps the flag between clicks, so the first click expands the form, the second
        ' restores baseHeight, and so on.
        Static 表示時上下 As Boolean = False
        表示時上下 = Not 表示時上下
        If 表示時上下 = False Then
            高さ = baseHeight
        End If
        Me.Height = 高さ
    End Sub

    Private Sub FailureForm_FormClosed(sender As System.Object, e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        ' Releasing this window's slot lets the next failure window open at a smaller offset.
        ErrorCount -= 1

    End Sub

    ''' <summary>
    ''' ErrorCount is incremented before positioning, so the third open window sits 3 * 32 = 96
    ''' pixels below the main form's top and 32 pixels to its left.
    ''' </summary>
    Private Sub FailureForm_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        '●アイコン表示
        Me.Icon = System.Drawing.Icon.ExtractAssociatedIcon(System.Windows.Forms.Application.ExecutablePath)
        '●カウントUP
        ErrorCount += 1

        '●上下補正位置
        Me.Top = MainFormInstance.Top + (ErrorCount * (16 * 2))
        Me.Left = MainFormInstance.Left - 32

        '********************************************************************************
        'BorderStyle None指定
        '********************************************************************************
        ExePictureBox.BorderStyle = BorderStyle.None
        FilePictureBox.BorderStyle = BorderStyle.None
        BeforePictureBox.BorderStyle = BorderStyle.None
        AfterPictureBox.BorderStyle = BorderStyle.None

        ' The form is shown before baseHeight is read, so the height comes from the displayed
        ' window.
        Me.Show()                       'フォーム表示

        baseHeight = Me.Height

        ' Starts the timer whose first tick closes this window.
        RefreshTimer.Enabled = True           'タイマ

    End Sub

    ''' <summary>
    ''' 開始終了 selects the entry in SelectedEntries, while the time suffix uses the entry at
    ''' SelectedRow.
    ''' </summary>
    Public Sub ShowEntry(ByVal 開始終了 As Object, ByVal デスクトップ名 As Object)
        Dim STR時刻 As String

        exeText = Form可視(SelectedEntries(CInt(開始終了)).Arguments)             'Exe
        fileText = Form可視(SelectedEntries(CInt(開始終了)).WorkingFolder)         'パラ
        beforeText = Form可視(SelectedEntries(CInt(開始終了)).IconFilePath)             '前処理
        afterText = Form可視(SelectedEntries(CInt(開始終了)).Category)             '後処理

        ' The Paint handlers draw the stored strings, so each box is refreshed to show the new
        ' text.
        ExePictureBox.Refresh()
        FilePictureBox.Refresh()
        BeforePictureBox.Refresh()
        AfterPictureBox.Refresh()

        'all
        allText = Form可視(デスクトップ名)    'デスクトップ

        MessageLabel.Text = allText
        AllPictureBox.Refresh()

        TimeLabel.Text = CurrentFolder

        Dim 足し算 As Integer
        足し算 = SelectedEntries(SelectedRow).AlphaLevel

        ' Each part is zero-padded by keeping the last two characters, so hour 7 gives "007", then
        ' "07".
        STR時刻 = Strings.Right("00" & Now.Hour, 2) & ":" & Strings.Right("00" & Now.Minute, 2) & ":" & Strings.Right("00" & Now.Second, 2)
        TimeLabel.Text = CurrentFolder

        ' The execution time is appended only when AlphaLevel is 0 or 1; any other value leaves
        ' just the folder text.
        Select Case 足し算
            Case 0
                TimeLabel.Text += ("  実行時刻　" & STR時刻)
            Case 1
                TimeLabel.Text += ("  実行時刻　" & STR時刻)
        End Select
    End Sub
    '***************************************************************************************************
    '【】実行に失敗しました
    Public Sub ShowError(exe As Object, パラメータ As Object, 前処理 As Object, 後処理 As Object, デスクトップ As Object)
        exeText = Form可視(exe)             'Exe
        fileText = Form可視(パラメータ)         'パラ
        beforeText = Form可視(前処理)             '前処理
        afterText = Form可視(後処理)             '後処理

        ExePictureBox.Refresh()
        FilePictureBox.Refresh()
        BeforePictureBox.Refresh()
        AfterPictureBox.Refresh()

        'all
        allText = Form可視(デスクトップ)    'デスクトップ

        MessageLabel.Text = allText
        AllPictureBox.Refresh()

        ' This path has no execution time, so the time line is hidden.
        TimeLabel.Visible = False
    End Sub
    '***************************************************************************************************
    Private Function Form可視(ByVal 変数ぱす文字 As String) As String
        ' Builds the wrapped text line by line. 文字数その１ is where the current line starts and 文字数その２
        ' is its length so far.
        Dim st_改行後 As String = ""     '改行後文字
        Dim 文字数その１ As Integer = 1  '開始位置
        Dim 文字数その２ As Integer = 1  '文字数
        Dim MEMOstr As String = ""

        ' MeasureString needs a Graphics object, which is obtained from a small throwaway bitmap.
        Dim bm As New System.Drawing.Bitmap(5, 5) 'ダミーのBitmap
        Dim g As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(bm) '描画先とするImageオブジェクトを作成する

        Dim str_改行5 As String

        str_改行5 = Mid(変数ぱす文字, 文字数その１, 文字数その２ + 1) + vbNewLine     '大元

        ' The same character is added at both ends of the text before wrapping.
        Dim 空白 As String = ChrW(&H201D)

        変数ぱす文字 = 空白 & 変数ぱす文字 & 空白

        '####################
        Dim 文字位置 As Integer
        ' Each pass measures the current line plus one more character against the width of
        ' ExePictureBox. All five boxes wrap to that width.
        For 文字位置 = 1 To Len(変数ぱす文字)       '繰り返し
            MEMOstr = Mid(変数ぱす文字, 文字数その１, 文字数その２ + 1)

            Dim 文字列サイズ As System.Drawing.SizeF = g.MeasureString(MEMOstr, wrapFont)

            '文字列サイズ.Widthが、指定した幅を超えているか調べる
            If 文字列サイズ.Width > ExePictureBox.Width Then
                ' When adding character 6 makes the line too wide at 文字位置 5, characters up to 5
                ' are emitted as a line and the next line starts at 6.
                st_改行後 = st_改行後 & Mid(変数ぱす文字, 文字数その１, 文字数その２) & vbNewLine '前
                文字数その１ = 文字位置 + 1
                文字数その２ = 0
                str_改行5 = Mid(変数ぱす文字, 文字数その１, 文字数その２ + 1) + vbNewLine       '後
            End If
            文字数その２ = 文字数その２ + 1
        Next
        '####################


        If 文字数その２ <> 1 Then
            ' Appends whatever is left after the last break. A count of 1 means the final
            ' character already went out with a break.
            st_改行後 = st_改行後 & Mid(変数ぱす文字, 文字数その１, 文字数その２)
        End If
        ' The measuring objects are disposed once the text has been built.
        g.Dispose()
        bm.Dispose()
        Return st_改行後
    End Function
    '*****************************************************************************************************************************

    Private Sub ExePictureBox_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles ExePictureBox.Paint
        '.Draw（表示させた文字列, 使うフォント, 文字列の色, X座標, Y座標）
        e.Graphics.DrawString(exeText, wrapFont, Brushes.Black, 0&, 0&)
    End Sub

    ''' <summary>
    ''' Each Paint handler draws its stored text at the top-left corner. The embedded line breaks
    ''' make it span several lines.
    ''' </summary>
    Private Sub FilePictureBox_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles FilePictureBox.Paint
        '.Draw（表示させた文字列, 使うフォント, 文字列の色, X座標, Y座標）
        e.Graphics.DrawString(fileText, wrapFont, Brushes.Black, 0&, 0&)
    End Sub


    Private Sub AfterPictureBox_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles AfterPictureBox.Paint
        '.Draw（表示させた文字列, 使うフォント, 文字列の色, X座標, Y座標）
        e.Graphics.DrawString(afterText, wrapFont, Brushes.Black, 0&, 0&)
    End Sub
    Private Sub BeforePictureBox_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles BeforePictureBox.Paint
        '.Draw（表示させた文字列, 使うフォント, 文字列の色, X座標, Y座標）
        e.Graphics.DrawString(beforeText, wrapFont, Brushes.Black, 0&, 0&)
    End Sub

    Private Sub AllPictureBox_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles AllPictureBox.Paint
        '.Draw（表示させた文字列, 使うフォント, 文字列の色, X座標, Y座標）
        e.Graphics.DrawString(allText, wrapFont, Brushes.Black, 0&, 0&)
    End Sub


    ''' <summary>
    ''' Closing here also raises FormClosed, which decrements ErrorCount.
    ''' </summary>
    Private Sub RefreshTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RefreshTimer.Tick
        Me.Close()
    End Sub

End Class

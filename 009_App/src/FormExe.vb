''' <summary>
''' Lets the user step through the items of AppState.BackupProgramItems from index 1 upward and give
''' each one a replacement executable path, marking it resolved. PictureBoxExe paints a scrolling
''' list whose top row is 前Folda, with 選択No highlighted and an arrow column and thin scroll bar on
''' the right. Mouse clicks and the wheel move 前Folda and 選択No, and 表示更新 fills the detail labels for
''' the selected item. Each way of assigning a file sets Description, IsSelected, Note and Extra
''' through MainForm helpers, then searches for the next unresolved item, repaints, saves through
''' MainForm.SaveExeReport and recounts the title. 上部間隔高さ is measured during Paint and read by
''' MouseDown for hit testing, so it is zero until the first paint.
''' </summary>
Public Class FormExe

    ''' <summary>
    ''' Index of the item drawn in the top row; the scroll handlers keep it between 1 and UBound
    ''' minus 3.
    ''' </summary>
    Dim 前Folda As Integer = 1
    ''' <summary>
    ''' Index of the selected item; Paint, the labels and every assign handler read the item at this
    ''' index, and item 0 is never drawn.
    ''' </summary>
    Dim 選択No As Integer = 1
    ''' <summary>
    ''' Point size of the detail label font, kept between 6 and 30 by the size buttons.
    ''' </summary>
    Dim テキストFont_Height As Single = 9
    Dim テキストFont As New Font(Control.DefaultFont.Name, テキストFont_Height)
    ''' <summary>
    ''' Pixel height of one list row, which holds three text lines drawn at offsets 0, 16 and 32.
    ''' </summary>
    Dim 行高さ As Integer = 48
    ''' <summary>
    ''' Side of each arrow square in the right column, set by Paint from the measured arrow glyph.
    ''' </summary>
    Dim 上部間隔高さ As Integer = 0
    ''' <summary>
    ''' When zero or more, Paint draws the red jump arrow above the down arrow; only the search
    ''' function sets it back to -1.
    ''' </summary>
    Dim 最小指定位置 As Integer = -1


    ''' <summary> 
    '''   終了処理
    ''' </summary> 
    Private Sub FormExe_Closed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        ' Both reports are saved whenever the form closes, whatever closed it.
        My.Forms.MainForm.SaveExeReport()
        My.Forms.MainForm.SaveExeReport2()
    End Sub


    ''' <summary> 
    '''   初期処理
    ''' </summary> 
    Private Sub FormExe_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.Icon = Icon.ExtractAssociatedIcon(Application.ExecutablePath)
        最小指定位置 = 現在に一番近い未解決位置取得()

        ' 表示更新 reads the item at 選択No, which starts at 1, so the array needs an upper bound of at
        ' least 1 here.
        Me.Focus()
        表示更新()
        未解決数設定()
    End Sub

    ''' <summary> 
    '''   配列の一つ下の入れ替え
    ''' </summary> 
    Private Sub 配列入れ替え()
        ' Grows the array to upper bound 数*2 and copies slots 0 to 数 into slots 数 to 数*2 in
        ' ascending order.
        Dim 数 As Integer = UBound(AppState.BackupProgramItems)

        ReDim Preserve AppState.BackupProgramItems(数 * 2)

        For A As Integer = 0 To 数
            AppState.BackupProgramItems(A + 数) = AppState.BackupProgramItems(A)
        Next
    End Sub


    ''' <summary> 
    '''   pictureboxを押した時
    ''' </summary> 
    Private Sub PictureBoxExe_MouseDown(sender As Object, e As MouseEventArgs) Handles PictureBoxExe.MouseDown
        ' Clicks left of the arrow column (width minus arrow size minus 8) pick a row; clicks in
        ' the column scroll or jump.
        Dim X As Integer = e.X
        Dim Y As Integer = e.Y

        ' Row from Y: with 前Folda 5, row height 48 and Y 100, Int(2.08) is 2, so item 7 is
        ' selected.
        If X <= PictureBoxExe.Width - 上部間隔高さ - 8 Then
            選択No = 前Folda + Int(Y / 行高さ)
            If 選択No < 0 Then 選択No = 1
            ' Clicks below the last item select the last index.
            If 選択No > UBound(AppState.BackupProgramItems) Then 選択No = UBound(AppState.BackupProgramItems)
            表示更新()
            PictureBoxExe.Refresh()

        Else
            ' Works on a copy so the bounds checks below can reject a move without touching
            ' 前Folda.
            Dim 保存前Folda As Integer = 前Folda 'クリック用
            Dim 位置決定 As Boolean = False

            ' The band between one and two arrow heights above the bottom is the red jump arrow;
            ' it selects the nearest unresolved item and scrolls it to the top row, or to the last
            ' page when it is among the final three, e.g. UBound 20 and item 19 gives top row 17.
            If Y > PictureBoxExe.Height - 上部間隔高さ * 2 And Y < PictureBoxExe.Height - 上部間隔高さ * 1 Then
                Dim BufNo As Integer = 現在に一番近い未解決位置取得()
                If BufNo >= 1 And BufNo <= UBound(AppState.BackupProgramItems) Then
                    選択No = BufNo
                    If BufNo < UBound(AppState.BackupProgramItems) - 3 Then
                        保存前Folda = BufNo
                    Else
                        保存前Folda = UBound(AppState.BackupProgramItems) - 3
                    End If
                    PictureBoxExe.Refresh()
                    位置決定 = True
                End If
            End If

            ' Otherwise the top square scrolls up one row and the bottom square down one row.
            If 位置決定 = False Then
                If Y < 上部間隔高さ Then 保存前Folda = 保存前Folda - 1
                If Y > (PictureBoxExe.Height - 上部間隔高さ) Then 保存前Folda = 保存前Folda + 1
            End If

            ' Moves that would put the top row at 0 or past UBound minus 3 are dropped, so the
            ' final page always starts four items from the end.
            If 保存前Folda <= 0 Then Exit Sub
            If 保存前Folda > UBound(AppState.BackupProgramItems) - 3 Then Exit Sub
            前Folda = 保存前Folda
            PictureBoxExe.Refresh()
            表示更新()

            PictureBoxExe.Refresh()

        End If
    End Sub


    ''' <summary> 
    '''   PictureBoxの表示
    ''' </summary> 
    Private Sub PictureBoxExe_Paint(sender As Object, e As PaintEventArgs) Handles PictureBoxExe.Paint

        ' Assigning the division to Integer rounds it, and the loop runs one row further, so a
        ' partial bottom row is painted too; height 400 gives 8 and rows 0 to 8.
        Dim 表示行数 As Integer = PictureBoxExe.Height / 行高さ

        For A As Integer = 0 To 表示行数
            Dim 現在 As Integer = 前Folda + A
            Dim ファイル名 As String = ""
            Dim 前文字 As String = ""
            Dim 後文字 As String = ""

            Dim X As Integer = 0
            Dim Y As Integer = A * 行高さ

            '存在数内か
            If 現在 > 0 And 現在 < AppState.BackupProgramItems.Length Then
                ' The selected row gets a translucent band extending one pixel above and below it.
                If 現在 = 選択No Then
                    Dim BackBrush As New SolidBrush(Color.FromArgb(30, 0, 0, 0))
                    e.Graphics.FillRectangle(BackBrush, X, Y - 1, PictureBoxExe.Width, 行高さ + 2)
                    BackBrush.Dispose()
                End If

                ' Each row shows the status word, then DisplayName plus ".exe", then FileName on
                ' the second line and Description on the third.
                With AppState.BackupProgramItems(現在)
                    前文字 = .FileName
                    後文字 = .Description
                    ファイル名 = .DisplayName
                    Dim br1 As Brush = Brushes.Black
                    Dim br2 As Brush = Brushes.Red

                    ファイル名 = ファイル名 + ".exe"

                    ' Resolved items turn gray, unresolved items never used (Index 0) get an
                    ' orange status word, and pinned items read 予約 in gray whatever their other
                    ' state.
                    Dim r As String = "未解決"
                    If .IsSelected = True Then
                        br1 = Brushes.Gray
                        br2 = Brushes.Gray
                        r = "解決"
                    Else
                        If .Index = 0 Then
                            br2 = Brushes.Orange
                        End If
                    End If

                    '予定は変えない
                    If .IsPinned = True Then
                        br2 = Brushes.Gray
                        r = "予約"
                    End If

                    Dim br3 As Brush = br1

                    ' When IsLocked is false the row goes back to 未解決 in red, overriding the
                    ' states above, and a notice is drawn 20 pixels right of the measured name.
                    If .IsLocked = False Then
                        br3 = Brushes.OrangeRed
                        Dim BSize As SizeF = e.Graphics.MeasureString(ファイル名, Control.DefaultFont)
                        Dim BStr As String = "指定位置に存在しない"
                        e.Graphics.DrawString(BStr, Control.DefaultFont, br3, (X + 40) + BSize.Width + 20, Y)
                        r = "未解決"
                        br2 = Brushes.Red
                    End If

                    e.Graphics.DrawString(r, Control.DefaultFont, br2, X, Y)

                    '前のファイル名
                    e.Graphics.DrawString(ファイル名, Control.DefaultFont, br1, X + 40, Y)

                    e.Graphics.DrawString(前文字, Control.DefaultFont, br1, X, Y + 16)
                    e.Graphics.DrawString(後文字, Control.DefaultFont, br3, X, Y + 32)
                End With
            End If
        Next


        '上部に色々表示
        Dim T_h As Integer = 12
        ' The arrow square's side is the arrow glyph height plus 2, and it is stored in 上部間隔高さ for
        ' MouseDown.
        Dim T_str As String = "▲"
        Dim T_font As New Font(Control.DefaultFont.Name, T_h, FontStyle.Bold)
        Dim T_s As SizeF = e.Graphics.MeasureString(T_str, T_font)
        Dim TAこれ As Integer = T_s.Height + 2
        上部間隔高さ = TAこれ
        Dim Ashift As Integer = (TAこれ / 2) - (T_s.Width / 2)
        Dim T As Integer = (TAこれ / 2) - (T_s.Height / 2)  '文字中央
        Dim L As Integer = PictureBoxExe.Width - 4 - 1
        Dim bufT As Integer = 0  '保存用 T

        ' T is computed for centring but replaced with 0, so the up arrow square sits at the very
        ' top.
        T = 0
        Dim BackColor1 As New SolidBrush(Color.FromArgb(40, 0, 0, 0))
        e.Graphics.FillRectangle(BackColor1, L - TAこれ, T, TAこれ, TAこれ)
        e.Graphics.DrawString(T_str, T_font, BackColor1, (L - (TAこれ) + Ashift), T + bufT + 1)

        ' The down arrow square is drawn flush with the bottom edge.
        T = PictureBoxExe.Height
        e.Graphics.FillRectangle(BackColor1, L - TAこれ, T - TAこれ, TAこれ, TAこれ)
        T_str = "▼"
        e.Graphics.DrawString(T_str, T_font, BackColor1, (L - (TAこれ) + Ashift), T - TAこれ + bufT + 1)

        ' The red jump arrow sits directly above the down arrow with a one-pixel gap, only while
        ' an unresolved item has been recorded.
        If 最小指定位置 >= 0 Then
            Dim bufColor As Color = Color.FromArgb(100, 255, 0, 0)
            Dim bufT_y As Integer = T - TAこれ - 1
            e.Graphics.FillRectangle(BackColor1, L - TAこれ, bufT_y - TAこれ, TAこれ, TAこれ)
            Dim bufBrush As New SolidBrush(bufColor)
            e.Graphics.DrawString(T_str, T_font, bufBrush, (L - (TAこれ) + Ashift), (bufT_y - TAこれ) + bufT + 1)
            bufBrush.Dispose()

        End If

        'バーの表示
        Dim B_X As Integer = PictureBoxExe.Width
        ' The bar divisor works out to UBound; with UBound 20, height 480 and 前Folda 5 the page
        ' thumb starts at 4/20*480 = 96.
        Dim bufFolderNum As Integer = UBound(AppState.BackupProgramItems) - 3

        Dim BarUpZen As Integer = (前Folda - 1) / (bufFolderNum + 4 - 1) * PictureBoxExe.Height
        ' Thumb length is one row share times the visible row count, e.g. 480/20*10 = 240.
        Dim BarWid As Integer = PictureBoxExe.Height / (bufFolderNum + 4 - 1) * (表示行数)
        ' The selected item marker is one row share tall but never under 5 pixels.
        Dim BarHei As Integer = PictureBoxExe.Height / (bufFolderNum + 4 - 1)
        If BarHei < 5 Then BarHei = 5

        '以前のNo部分
        Dim BarUp As Integer = (選択No - 1) / (bufFolderNum + 4 - 1) * PictureBoxExe.Height

        ' Track first, then the page thumb, then the selected item marker, all in the same
        ' translucent brush.
        e.Graphics.FillRectangle(BackColor1, B_X - 4, 0, 4, PictureBoxExe.Height)
        e.Graphics.FillRectangle(BackColor1, B_X - 4, BarUpZen, 4, BarWid)

        e.Graphics.FillRectangle(BackColor1, B_X - 4, BarUp, 4, BarHei)
        e.Graphics.FillRectangle(BackColor1, B_X - 4, BarUp, 4, BarHei)
        BackColor1.Dispose()
        T_font.Dispose()


    End Sub

    ''' <summary> 
    ''' 未解決で最小近い数取得（なし＝-1）　最小指定位置は更新しない
    ''' </summary> 
    ''' <returns>0-に以降 なし　-1</returns> 
    Private Function 現在に一番近い未解決位置取得() As Integer
        ' Scans forward from the item after 選択No, wrapping to the start and skipping index 0 and
        ' 選択No itself; e.g. UBound 5 and 選択No 4 check items 5, 1, 2, 3 in that order and return
        ' the first that is neither selected nor pinned.
        Dim RetInt As Integer = -1
        Dim CountSug As Integer
        Dim CountStart As Integer = 1
        Dim CountEnd As Integer = UBound(AppState.BackupProgramItems) + 1

        For A As Integer = CountStart To CountEnd 'まず「0」以降
            CountSug = A + 選択No - 1
            If CountSug > UBound(AppState.BackupProgramItems) Then
                CountSug = CountSug - AppState.BackupProgramItems.Length '添え字を越えていれば添え字の最初に
            End If

            If CountSug <> 選択No And CountSug <> 0 Then
                With AppState.BackupProgramItems(CountSug)
                    If .IsSelected = False Then
                        If .IsPinned = False Then
                            RetInt = CountSug
                            ' Pushing A past CountEnd ends the loop at the first hit.
                            A = 100000
                        End If
                    End If
                End With
            End If
        Next

        ' Only when no other item qualifies is the selected item itself returned, if it is still
        ' unresolved.
        If RetInt = -1 Then
            With AppState.BackupProgramItems(選択No)
                If .IsSelected = False Then
                    If .IsPinned = False Then
                        RetInt = 選択No
                    End If
                End If
            End With
        End If

        ' A found index is not stored; only the none case updates the field, which hides the red
        ' arrow.
        If RetInt = -1 Then 最小指定位置 = -1
        Return RetInt

    End Function


    ''' <summary>
    ''' Scrolls one row per wheel event, up for positive Delta, with the same bounds as the arrow
    ''' squares; the selection does not move.
    ''' </summary>
    Private Sub PictureBoxExe_MouseWheel(sender As Object, e As MouseEventArgs) Handles Me.MouseWheel
        Dim j As Integer = e.Delta
        Dim ある数 As Integer

        ある数 = 前Folda
        If j > 0 Then ある数 = ある数 - 1
        If j < 0 Then ある数 = ある数 + 1

        If ある数 <= 0 Then Exit Sub
        If ある数 > UBound(AppState.BackupProgramItems) - 3 Then Exit Sub
        前Folda = ある数
        PictureBoxExe.Refresh()

    End Sub


    ''' <summary>
    ''' The picture box fills the client width minus 8 and the height above Panel1, and the panel is
    ''' placed right under it.
    ''' </summary>
    Private Sub Me_SizeEnd(sender As Object, e As EventArgs) Handles Me.ResizeEnd
        With PictureBoxExe
            .Width = Me.ClientSize.Width - 8
            .Height = Me.ClientSize.Height - Panel1.Height
        End With
        Panel1.Width = PictureBoxExe.Width
        Panel1.Top = PictureBoxExe.Height
        PictureBoxExe.Refresh()
    End Sub


    Private Sub 表示更新()
        ' The total shown is UBound, since items are counted from 1.
        LabelNum.Text = "選択No. " & 選択No & "/" & UBound(AppState.BackupProgramItems)

        With AppState.BackupProgramItems(選択No)
            Label予定FileName.Text = "前 " & .FileName & vbNewLine
            Label予定FileName.Text &= "後 " & .Description

            If .IsActive = True Then
                Label前Version.Text = "前Ver " & .FileVersion
            Else
                Label前Version.Text = "前Ver 存在なし"
            End If

            Dim 後ファイル As String = .Description

            ' The target's version and timestamp are shown only when the Description path exists
            ' on disk.
            If System.IO.File.Exists(後ファイル) Then
                Label後Version.Text = "後Ver " & .Extra
                Label前更新日時.Text = "前更新日時 " & My.Forms.MainForm.FormatTimestamp(.LastWrite)
                Label後更新日時.Text = "予更新日時 " & My.Forms.MainForm.FormatTimestamp(.Modified)
            Else
                Label後Version.Text = "予Ver 存在なし"
                Label前更新日時.Text = "前更新日時 " & My.Forms.MainForm.FormatTimestamp(.LastWrite)
                Label後更新日時.Text = "予更新日時 ----"
            End If

            ' An item counts as resolved here only when IsSelected is set and its target file
            ' exists; otherwise the unresolved button state below is applied.
            Dim 解決表示 As Boolean = False
            If .IsSelected = True Then
                Label解決か.Text = "解決"
                Button現在位置に決定.Enabled = False
                ButtonFile選択.Text = "File再変更"
                If System.IO.File.Exists(後ファイル) Then
                    Button仮.Enabled = False
                    解決表示 = True
                End If
            End If

            If 解決表示 = False Then
                Label解決か.Text = "未解決"
                Button現在位置に決定.Enabled = True
                ButtonFile選択.Text = "File選択"
                Button仮.Enabled = True
                ' Confirming the current position needs an existing target file.
                If System.IO.File.Exists(後ファイル) Then
                    Button現在位置に決定.Enabled = True
                Else
                    Button現在位置に決定.Enabled = False
                End If
            End If

            ButtonFile選択.Enabled = True

            Label前Folda位置.Text = .FolderType
            Label後Folda位置.Text = .Note

            Select Case .Index
                Case 0
                    Label使用.Text = "未使用"
                Case Else
                    Label使用.Text = .Index & "回使用"
            End Select

            ' Refreshes IsLocked for this item from disk, which Paint uses for the red notice.
            .IsLocked = System.IO.File.Exists(.Description)

            'ボタン点滅
            If Button現在位置に決定.Enabled = True Then
                ' Blinks the confirm button four times, 80 ms per phase, about 640 ms, on the UI
                ' thread.
                Dim Sleep As Integer = 80
                Dim A_cnt As Integer
                For A_cnt = 1 To 4
                    Button現在位置に決定.ForeColor = Color.Red
                    Button現在位置に決定.Refresh()
                    System.Threading.Thread.Sleep(Sleep)  'ちょとの時間

                    Button現在位置に決定.ForeColor = Color.Black
                    Button現在位置に決定.Refresh()
                    System.Threading.Thread.Sleep(Sleep)  'ちょとの時間
                Next

            End If

        End With
    End Sub


    ''' <summary>
    ''' The size buttons change only Label予定FileName's font.
    ''' </summary>
    Private Sub Up表示拡大(sender As Object, e As EventArgs) Handles Button大.Click
        テキストFont_Height = テキストFont_Height + 1
        If テキストFont_Height > 30 Then テキストFont_Height = 30
        テキストFont = New Font(Control.DefaultFont.Name, テキストFont_Height)
        Label予定FileName.Font = テキストFont
    End Sub

    Private Sub 小表示縮小(sender As Object, e As EventArgs) Handles Button小.Click
        テキストFont_Height = テキストFont_Height - 1
        If テキストFont_Height < 6 Then テキストFont_Height = 6
        テキストFont = New Font(Control.DefaultFont.Name, テキストFont_Height)
        Label予定FileName.Font = テキストFont
    End Sub

    Private Sub ButtonFile選択_Click(sender As Object, e As EventArgs) Handles ButtonFile選択.Click
        ' The dialog opens on the folder and name of the current Description; an empty Description
        ' stops here.
        Dim モトExeファイル As String = AppState.BackupProgramItems(選択No).Description
        If モトExeファイル = "" Then Exit Sub

        Dim プーフォルダー As String = IO.Path.GetDirectoryName(モトExeファイル)
        Dim プーモトfile As String = IO.Path.GetFileName(モトExeファイル)

        OpenFileDialog1.InitialDirectory = プーフォルダー '元ファイルを記憶
        OpenFileDialog1.FileName = プーモトfile
        OpenFileDialog1.Filter = "実行ファイル (*.exe)|*.exe"


        Dim R As DialogResult = OpenFileDialog1.ShowDialog()

        If R = Windows.Forms.DialogResult.Cancel Then Exit Sub
        Dim 新ファイル As String = OpenFileDialog1.FileName

        ' The chosen file is dropped when ValidateSelectedDrive fails or TryResolveTargetPath
        ' returns true.
        If My.Forms.MainForm.ValidateSelectedDrive(新ファイル) = False Then Exit Sub
        Dim ErrText As String = ""

        '同じフォルダー内と最終更新日時で
        If My.Forms.MainForm.TryResolveTargetPath(新ファイル, ErrText) Then
            MsgBox("異なるアカウントは選択できません")
            Exit Sub
        End If
        'ファイル名　とりあえず
        Dim B As String = AppState.BackupProgramItems(選択No).FileName
        Dim PPa As String = AppState.BackupProgramItems(選択No).FileName
        PPa = IO.Path.GetFileName(PPa)


        Dim A1 As String = IO.Path.GetFileName(新ファイル)
        Dim C As String = B & vbNewLine & PPa & "のファイルを" & vbNewLine & 新ファイル & vbNewLine & A1 & "のファイルに" & vbNewLine & "決定してもいいですか"


        Dim Bo As MsgBoxResult = MsgBox(C, MsgBoxStyle.YesNo)
        If Bo = MsgBoxResult.No Then
            Exit Sub
        End If


        ' After confirmation the item takes the new path, is marked selected, and gets Note from
        ' ClassifyPath and Extra from the file's version.
        Dim 最後ファイル As String = ""
        AppState.BackupProgramItems(選択No).Description = 新ファイル
        AppState.BackupProgramItems(選択No).IsSelected = True
        AppState.BackupProgramItems(選択No).Note = My.Forms.MainForm.ClassifyPath(新ファイル, 最後ファイル)
        AppState.BackupProgramItems(選択No).Extra = My.Forms.MainForm.GetFileVersion(新ファイル)

        現在に一番近い未解決位置取得()
        表示更新()
        PictureBoxExe.Refresh()
        My.Forms.MainForm.SaveExeReport()
        未解決数設定()

    End Sub


    ''' <summary>
    ''' Keeps the existing Description and only marks the item resolved, refreshing Note and Extra
    ''' from that path.
    ''' </summary>
    Private Sub Button現在位置に決定_Click(sender As Object, e As EventArgs) Handles Button現在位置に決定.Click
        '新ファイル
        Dim B As MsgBoxResult, Cbuf As String, C As String
        Dim A As String = AppState.BackupProgramItems(選択No).FileName

        Dim 新ファイル As String = AppState.BackupProgramItems(選択No).Description
        Dim vA As String = A
        vA = IO.Path.GetFileName(vA)
        C = "以前のバージョン　" & AppState.BackupProgramItems(選択No).FileVersion & vbNewLine
        C &= A & vbNewLine
        C &= "予定のバージョン　" & AppState.BackupProgramItems(選択No).Extra & vbNewLine
        C &= 新ファイル & vbNewLine
        Cbuf = C & vbNewLine & vA & "ファイルを現在の表示位置に決定してもいいですか"
        B = MsgBox(Cbuf, MsgBoxStyle.YesNo)

        If B = MsgBoxResult.No Then Exit Sub

        Dim 最後ファイル As String = ""
        Dim ファイルネームA As String = AppState.BackupProgramItems(選択No).Description
        AppState.BackupProgramItems(選択No).Note = My.Forms.MainForm.ClassifyPath(ファイルネームA, 最後ファイル)
        AppState.BackupProgramItems(選択No).IsSelected = True
        AppState.BackupProgramItems(選択No).Extra = My.Forms.MainForm.GetFileVersion(ファイルネームA)

        現在に一番近い未解決位置取得()
        表示更新()
        PictureBoxExe.Refresh()
        My.Forms.MainForm.SaveExeReport()
        未解決数設定()
    End Sub


    ''' <summary>
    ''' Counts items that are selected or pinned, index 0 included, and refreshes IsLocked for every
    ''' item from disk; the title's total is UBound.
    ''' </summary>
    Private Sub 未解決数設定()
        Dim 数 As Integer = 0

        For A As Integer = 0 To UBound(AppState.BackupProgramItems)
            AppState.BackupProgramItems(A).IsLocked = System.IO.File.Exists(AppState.BackupProgramItems(A).Description)
            If AppState.BackupProgramItems(A).IsSelected = True Then
                数 = 数 + 1
            Else
                If AppState.BackupProgramItems(A).IsPinned = True Then
                    数 = 数 + 1
                End If
            End If
        Next

        Text = "EXE　解決数 " & 数 & " /  総数 " & UBound(AppState.BackupProgramItems)
    End Sub


    ''' <summary>
    ''' TrayForm is shown modally while this form is hidden; ViewState.LastName tells it the
    ''' extension, and the chosen path comes back in ViewState.LastPath.
    ''' </summary>
    Private Sub Buttonトレイ読込_Click(sender As Object, e As EventArgs) Handles Buttonトレイ読込.Click
        Dim c As String
        Dim A As String = AppState.BackupProgramItems(選択No).FileName
        ViewState.LastName = ".exe"
        Dim L As New TrayForm
        L.Location = Me.Location
        L.Left = Me.Left
        L.Top = Me.Top
        L.Icon = System.Drawing.Icon.ExtractAssociatedIcon(Application.ExecutablePath)
        Me.Hide()
        L.ShowDialog()
        Dim B As String = ViewState.LastPath
        Me.Show()
        Dim Ass As String
        Ass = ViewState.LastPath

        ' TopMost stays on while the checks may show messages and is cleared on every exit path
        ' before the confirmation.
        TopMost = True

        If My.Forms.MainForm.ValidateSelectedDrive(Ass) = False Then
            TopMost = False
            Exit Sub
        End If
        Dim ErrText As String = ""

        '同じフォルダー内と最終更新日時で
        If My.Forms.MainForm.TryResolveTargetPath(Ass, ErrText) Then
            MsgBox("異なるアカウントは選択できません")
            TopMost = False
            Exit Sub
        End If


        TopMost = False
        Dim a2 As String = AppState.BackupProgramItems(選択No).FileName
        Dim C2 As String = IO.Path.GetFileName(a2)
        Dim a3 As String = IO.Path.GetFileName(Ass)
        c = a2 & vbCrLf & "「" & C2 & "」のファイルを" & vbCrLf & Ass & vbCrLf & "「" & a3 & "」のファイルに" & vbCrLf & "決定してもいいですか"
        Dim R As MsgBoxResult = MsgBox(c, MsgBoxStyle.YesNo)

        If R = MsgBoxResult.No Then Exit Sub
        Dim 最後ファイル As String = ""
        AppState.BackupProgramItems(選択No).Description = Ass
        AppState.BackupProgramItems(選択No).IsSelected = True
        AppState.BackupProgramItems(選択No).Note = My.Forms.MainForm.ClassifyPath(Ass, 最後ファイル)
        AppState.BackupProgramItems(選択No).Extra = My.Forms.MainForm.GetFileVersion(Ass)
        現在に一番近い未解決位置取得()
        表示更新()
        PictureBoxExe.Refresh()
        My.Forms.MainForm.SaveExeReport()
        未解決数設定()
    End Sub

    ''' <summary>
    ''' Assigns the Dummy.exe stub from the startup folder; if the stub is absent the click does
    ''' nothing.
    ''' </summary>
    Private Sub Button未解決へ_Click(sender As Object, e As EventArgs) Handles Button仮.Click
        Dim 実態_ファイル名 As String = Application.StartupPath & "\EXE色々\Dummy.exe"
        If System.IO.File.Exists(実態_ファイル名) = False Then Exit Sub

        Dim A As String = 実態_ファイル名

        'ファイル名　とりあえず
        Dim 前ファイル As String = AppState.BackupProgramItems(選択No).FileName
        Dim PPa As String = AppState.BackupProgramItems(選択No).FileName
        PPa = IO.Path.GetFileName(PPa)

        Dim A1 As String = IO.Path.GetFileName(A)
        Dim C As String = 前ファイル & vbNewLine & "「" & PPa & "」のファイルを" & vbNewLine & A & vbNewLine & "「" & A1 & "」の仮ファイルに" & vbNewLine & "置き換えてももいいですか"

        Dim R As MsgBoxResult = MsgBox(C, MsgBoxStyle.YesNo)

        If R = MsgBoxResult.No Then Exit Sub  'いいえ

        Dim 最後ファイル As String = ""
        AppState.BackupProgramItems(選択No).Description = A
        AppState.BackupProgramItems(選択No).IsSelected = True
        AppState.BackupProgramItems(選択No).Note = My.Forms.MainForm.ClassifyPath(A, 最後ファイル)
        AppState.BackupProgramItems(選択No).Extra = My.Forms.MainForm.GetFileVersion(A)
        現在に一番近い未解決位置取得()
        表示更新()
        PictureBoxExe.Refresh()

        現在に一番近い未解決位置取得()
        未解決数設定()
        ' The report is saved after the recount, unlike the other assign handlers.
        My.Forms.MainForm.SaveExeReport()

    End Sub

End Class

''' <summary>
''' Shows the entries of AppState.BackupFileItems as an owner-drawn, scrollable list in
''' FilePictureBox and lets the user resolve each entry by giving it a planned path in Description.
''' The path can come from a file or folder dialog, TrayForm, a placeholder file, the existing
''' planned path, or a background search result. NoW (top visible row) and NoH (selected row) drive
''' painting, and row changes go through SelectNoH, which fills the detail labels, sets the action
''' buttons and writes Note and IsLocked back into the item. Each resolve handler sets Description,
''' IsSelected and Note, then calls SearchIndexRowJikokoku, repaints, and calls SelectNoH,
''' SaveFileReport and LoadButtonEnable. Searches run on BackgroundWorkers owned by the
''' SearchWorkerForm in ad, exchange data through LinkTracker and are finished by PollTimer; the
''' initial search must be started first, and index 0 of the array is never drawn or selected.
''' </summary>
Public Class MainForm2
    ''' <summary>
    ''' Index of the row drawn at the top of the list; scrolling keeps it between 1 and the upper
    ''' bound minus 3.
    ''' </summary>
    Dim NoW As Integer = 1
    Dim NoH As Integer = 1
    ''' <summary>
    ''' The zoom buttons step this size between 6 and 30 points; FontS is rebuilt from it each time
    ''' and applied only to ScheduledFileNameLabel.
    ''' </summary>
    Dim FontHeightSize As Single = 9                           'フォントの大きさ
    Dim FontS As Font = New Font(Control.DefaultFont.Name, FontHeightSize)  'フォントの指定

    ''' <summary>
    ''' Each row draws three text lines at offsets 0, 16 and 32 pixels, and MouseDown maps a click
    ''' to row NoW + Int(Y / HeightX).
    ''' </summary>
    Dim HeightX As Integer = 48                                'ヘルプ1行の高さ
    ''' <summary>
    ''' Set on every paint to the side length of the ▲/▼ boxes; MouseDown sizes its scroll-strip hit
    ''' areas from it, so it is 0 until the first paint.
    ''' </summary>
    Dim PosYstart As Integer = 0                               '表示タイトル、アイコンの高さに必要な位置
    ''' <summary>
    ''' Assigned at load; SearchIndexRowJikokoku only ever resets it to -1, and while it is 0 or
    ''' more Paint draws the red jump marker above the ▼ box.
    ''' </summary>
    Dim JikokokuIndex As Integer = -1                          '時刻管理ヘルプのRowIndex
    ''' <summary>
    ''' File name of the selected row, copied in SelectNoH and handed to the search worker through
    ''' LinkTracker.NoneLabel; its initial value matches the NoneLabel set at load.
    ''' </summary>
    Dim TempFileNameStock As String = "なし"
    Dim YetSearch As Boolean = False
    ''' <summary>
    ''' True only after a click on a list row and false after a click in the scroll strip, so
    ''' double-clicking the scroll buttons never starts a search.
    ''' </summary>
    Dim SerchOK As Boolean = False
    ''' <summary>
    ''' Marks that the running worker is the initial search, so PollTimer_Tick stops before
    ''' reporting match counts.
    ''' </summary>
    Dim InitSerch As Boolean = False
    ''' <summary>
    ''' Line picked in ResultTextBox; cleared whenever a new result list is shown, so
    ''' ConfirmLabel_Click cannot act on an earlier pick.
    ''' </summary>
    Dim TempFileName As String = ""
    ''' <summary>
    ''' Form whose InitialSearchWorker and FileSearchWorker run the searches; it is created with
    ''' this form and closed in FormClosed.
    ''' </summary>
    Dim ad As New SearchWorkerForm

    ''' <summary>
    ''' IsChanged is raised first. If a search is tracking, the UI thread then sleeps in 50 ms steps
    ''' until LinkTracker.IsWaiting turns true. Only after that are both reports saved.
    ''' </summary>
    Private Sub FormFile_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        LinkTracker.IsChanged = True
        ad.Close()

        If LinkTracker.IsTracking = True Then
            Do
                Threading.Thread.Sleep(50)
            Loop While LinkTracker.IsWaiting = False
        End If

        My.Forms.MainForm.SaveFileReport()
        My.Forms.MainForm.SaveFileReport2()
    End Sub

    ''' <summary>
    ''' Resets IsChanged and NoneLabel for a new session and computes the jump-marker row while NoH
    ''' is still 1. SelectNoH then fills the details for row 1 and LoadButtonEnable refreshes
    ''' IsLocked and the title count; row 1 exists only if the array's upper bound is at least 1.
    ''' </summary>
    Private Sub FormFile_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.Icon = System.Drawing.Icon.ExtractAssociatedIcon(Application.ExecutablePath)
        SearchStatusLabel.Text = "未検索"
        LinkTracker.IsChanged = False
        LinkTracker.NoneLabel = "なし"
        JikokokuIndex = SearchIndexRowJikokoku()
        SelectNoH()
        LoadButtonEnable()
    End Sub

    ''' <summary>
    ''' Grows BackupFileItems to twice its current upper bound and fills the upper half by copying
    ''' upward from index 0 in ascending order. Example: with upper bound 3 the array is resized to
    ''' upper bound 6, and slots 3, 4, 5 and 6 are written from slots 0, 1, 2 and 3 in that order.
    ''' </summary>
    Private Sub AddLine()
        Dim Num As Integer = UBound(AppState.BackupFileItems)
        ReDim Preserve AppState.BackupFileItems(Num * 2)
        For I = 0 To Num
            AppState.BackupFileItems(I + Num) = AppState.BackupFileItems(I)
        Next
    End Sub

    ''' <summary>
    ''' Starts a row search on double-click only when five conditions hold: the initial search has
    ''' been started, SearchButton is enabled (so no search is polling), the row is unresolved, its
    ''' planned path does not exist (DecideHereButton disabled), and the last click landed on a row
    ''' rather than the scroll strip.
    ''' </summary>
    Private Sub FilePictureBox_DoubleClick(sender As Object, e As EventArgs) Handles FilePictureBox.DoubleClick
        If PrepareSearchButton.Enabled = True Then
            Return
        End If
        If SearchButton.Enabled = False Then
            Return
        End If
        If ResolvedLabel.Text <> "未解決" Then
            Return
        End If

        If DecideHereButton.Enabled = True Then
            Exit Sub
        End If

        If SerchOK = False Then
            Return
        End If

        ClickButtonSerch()

    End Sub

    ''' <summary>
    ''' Handles both the scroll strip and row selection; the strip is the rightmost PosYstart + 8
    ''' pixels of the box.
    ''' </summary>
    Private Sub FilePictureBox_MouseDown(sender As Object, e As MouseEventArgs) Handles FilePictureBox.MouseDown
        Dim X As Integer = e.X
        Dim NoX As Integer
        Dim Y As Integer = e.Y
        If X > FilePictureBox.Width - PosYstart - 8 Then
            SerchOK = False
            NoX = NoW
            Dim Moved As Boolean = False
            '時刻管理行へ移動
            If Y > FilePictureBox.Height - PosYstart * 2 And Y < FilePictureBox.Height - PosYstart * 1 Then
                ' The band one box height above the bottom ▼ is the jump request. It selects the
                ' next unresolved, unpinned row after NoH and scrolls so that row is on top, or to
                ' the last scroll position UBound - 3 when the row lies near the end.
                Dim Row As Integer = SearchIndexRowJikokoku()
                If Row >= 1 And Row <= UBound(AppState.BackupFileItems) Then
                    NoH = Row
                    If Row < UBound(AppState.BackupFileItems) - 3 Then
                        NoX = Row
                    Else
                        NoX = UBound(AppState.BackupFileItems) - 3
                    End If
                    FilePictureBox.Refresh()
                    Moved = True
                End If
            End If
            '「▲」「▼」でスクロール
            If Moved = False Then
                ' Otherwise a click within the top box height scrolls up one row and one within
                ' the bottom box height scrolls down one row; any other Y leaves NoX equal to NoW.
                If Y < PosYstart Then
                    NoX = NoX - 1
                End If
                If Y > FilePictureBox.Height - PosYstart Then
                    NoX = NoX + 1
                End If
            End If
            ' Scroll positions stay within 1 to UBound - 3, the same range the mouse wheel uses;
            ' moves outside it are ignored.
            If NoX <= 0 Then
                Return
            End If
            If NoX > UBound(AppState.BackupFileItems) - 3 Then
                Return
            End If
            NoW = NoX
            FilePictureBox.Refresh()
            ' SelectNoH runs even when only the view scrolled, which refreshes the details and may
            ' blink DecideHereButton.
            SelectNoH()
            FilePictureBox.Refresh()
            Return
        End If
        ' Example: with NoW = 5 and a click at Y = 100, Int(100 / 48) = 2 selects row 7; the
        ' result is then clamped to the last index.
        NoH = NoW + Int(Y / HeightX)
        If NoH < 0 Then
            NoH = 1
        End If
        If NoH > UBound(AppState.BackupFileItems) Then
            NoH = UBound(AppState.BackupFileItems)
        End If
        SelectNoH()

        FilePictureBox.Refresh()
        ' Arms the double-click search for this row.
        SerchOK = True

        ' Search stays disabled until the initial profile search has run, which leaves
        ' PrepareSearchButton disabled, and while a search is still being polled.
        If PrepareSearchButton.Enabled = True Then
            Return
        End If
        If PollTimer.Enabled = True Then
            Return
        End If
        SearchButton.Enabled = True
        Return
    End Sub

    '**************************************************************************************
    ' 内容：
    ' 引数：NoW　　　：表示左上１番目の行位置
    '       Height　　：表示行数
    '       NoH　　　　：表示行数
    '       Y　　　　　：１番目位置からの行数
    '**************************************************************************************
    Private Sub FilePictureBox_Paint(sender As Object, e As PaintEventArgs) Handles FilePictureBox.Paint
        ' The assignment to an Integer rounds the division, and the loop draws rows 0 through
        ' Height, one more than fit, so a partly visible row appears at the bottom. Example: a
        ' 500-pixel box gives 500 / 48 ≈ 10.4, so Height = 10 and 11 rows are drawn.
        Dim Height As Integer = FilePictureBox.Height / HeightX
        Dim NoH As Integer
        Dim X As Integer
        Dim Y As Integer
        For I = 0 To Height
            X = 0
            Y = I * HeightX
            NoH = I + Me.NoW
            ' Index 0 is never drawn and indexes past the end are skipped, so the lowest slots
            ' stay empty when the list is scrolled to its end.
            If NoH <= 0 Then
                Continue For
            End If
            If NoH > UBound(AppState.BackupFileItems) Then
                Continue For
            End If
            ' The selected row gets a translucent black band two pixels taller than a row.
            If NoH = Me.NoH Then
                Dim BR1 As New SolidBrush(Color.FromArgb(30, 0, 0, 0))
                e.Graphics.FillRectangle(BR1, X, Y - 1, FilePictureBox.Width, HeightX + 2)
                BR1.Dispose()
            End If
            Dim TextF As String = AppState.BackupFileItems(NoH).FileName
            Dim TextT As String = AppState.BackupFileItems(NoH).Description
            Dim TextM As String = AppState.BackupFileItems(NoH).DisplayName
            Dim BrS As Brush = Brushes.Black                        '常に黒
            Dim BrY As Brush = Brushes.Red
            Dim TextYN As String
            If TextM = "起動時刻管理ヘルプ" Then
                Dim A = 0
            End If

            ' Status text and colour are set in priority order. Resolved rows are grey 解決 and
            ' unresolved rows with Index 0 get an orange status. Pinned rows switch to grey 予約,
            ' and a row whose IsLocked is false ends up red 未解決 whatever was set before.
            TextYN = "未解決"
            If AppState.BackupFileItems(NoH).IsSelected = True Then
                BrS = Brushes.Gray
                BrY = Brushes.Gray
                TextYN = "解決"
            Else
                If AppState.BackupFileItems(NoH).Index = 0 Then  '未使用
                    BrY = Brushes.Orange
                End If
            End If
            If AppState.BackupFileItems(NoH).IsPinned = True Then
                BrY = Brushes.Gray
                TextYN = "予約"
            End If
            If AppState.BackupFileItems(NoH).IsFolder = True Then
                TextM = TextM & "  (フォルダ)"
            End If

            ' SelectNoH and LoadButtonEnable set IsLocked from whether Description exists. The
            ' warning is drawn after the measured width of the display name, plus the 40-pixel
            ' indent and a 20-pixel gap.
            If AppState.BackupFileItems(NoH).IsLocked = False Then '指定位置にないときは
                '                                      自己を削除する前に見失いがちだから、マークする
                Dim BrYet As Brush = Brushes.OrangeRed
                Dim TextSerch As SizeF = e.Graphics.MeasureString(TextM, Control.DefaultFont)
                Dim TextP As String = "指定位置に存在しない"
                e.Graphics.DrawString(TextP, Control.DefaultFont, BrYet, X + 40 + TextSerch.Width + 20, Y) '+20は文字巾の間
                TextYN = "未解決"
                BrY = Brushes.Red
            End If

            ' Row layout: the status sits at the left edge with the display name 40 pixels to its
            ' right, then FileName and Description fill the second and third 16-pixel lines.
            e.Graphics.DrawString(TextYN, Control.DefaultFont, BrY, X, Y)
            e.Graphics.DrawString(TextM, Control.DefaultFont, BrS, X + 40, Y)
            e.Graphics.DrawString(TextF, Control.DefaultFont, BrS, X, Y + 16)
            e.Graphics.DrawString(TextT, Control.DefaultFont, BrS, X, Y + 32)

        Next

        '「▲」ボタンをスクロールバー上段に表示
        Dim FontSize0 As Integer = 12
        Dim TextSW As String = "▲"
        Dim Text_FontUP As New Font(Control.DefaultFont.Name, FontSize0, FontStyle.Bold)
        Dim sizeM As SizeF
        sizeM = e.Graphics.MeasureString(TextSW, Text_FontUP)
        ' The button box is a square as tall as the measured ▲ plus 2 pixels; storing it in
        ' PosYstart keeps MouseDown's hit areas in step with the drawn buttons.
        Dim WH As Integer = sizeM.Height + 2
        PosYstart = WH
        Dim Left0 As Integer = WH / 2 - sizeM.Width / 2
        Dim Top0 As Integer = WH / 2 - sizeM.Height / 2
        ' The buttons sit against the right edge, 5 pixels in, clear of the 4-pixel scrollbar
        ' drawn last.
        X = FilePictureBox.Width - 4 - 1
        Y = 0 + 1
        Dim BrBL1 As New SolidBrush(Color.FromArgb(40, 0, 0, 0))
        e.Graphics.FillRectangle(BrBL1, X - WH, Y, WH, WH)
        e.Graphics.DrawString(TextSW, Text_FontUP, BrBL1, X - WH + Left0, Y + Top0 + 1)

        '「▼」ボタンをスクロールバー下段に表示
        X = FilePictureBox.Width - 4 - 1
        Y = FilePictureBox.Height - 1 - 1
        e.Graphics.FillRectangle(BrBL1, X - WH, Y - WH, WH, WH)
        TextSW = "▼"
        e.Graphics.DrawString(TextSW, Text_FontUP, BrBL1, X - WH + Left0, Y - WH + Top0 + 1)

        '時刻管理行をスクロールバー下段の上に表示
        If JikokokuIndex >= 0 Then
            Dim C = Color.FromArgb(100, 255, 0, 0)
            Dim YY As Integer = Y - WH - 1
            e.Graphics.FillRectangle(BrBL1, X - WH, YY - WH, WH, WH)
            Dim BrC As New SolidBrush(C)
            e.Graphics.DrawString(TextSW, Text_FontUP, BrC, X - WH + Left0, YY - WH + Top0 + 1)
            BrC.Dispose()
        End If

        'スクロールバー描画
        X = FilePictureBox.Width
        ' Lines + 3 is the array's upper bound, so each bar position is a fraction of the row
        ' count scaled to the box height. Example: with upper bound 100, box height 480 and Height
        ' 10, the view bar is 48 pixels long and starts at 48 for NoW = 11. The selection mark for
        ' NoH = 31 starts at 144 and is at least 5 pixels tall.
        Dim Lines As Integer = UBound(AppState.BackupFileItems) - 3 '最後は表示できないので３つ減
        Dim YT As Integer = (Me.NoH - 1) / (Lines + 3) * FilePictureBox.Height
        Dim HY As Integer = FilePictureBox.Height / (Lines + 3) * Height
        Dim HA As Integer = FilePictureBox.Height / (Lines + 3)
        If HA < 5 Then
            HA = 5
        End If
        Dim YS As Integer = (NoW - 1) / (Lines + 3) * FilePictureBox.Height
        e.Graphics.FillRectangle(BrBL1, X - 4, 0, 4, FilePictureBox.Height)
        e.Graphics.FillRectangle(BrBL1, X - 4, YS, 4, HY)              '位置
        e.Graphics.FillRectangle(BrBL1, X - 4, YT, 4, HA)               '高さ
        e.Graphics.FillRectangle(BrBL1, X - 4, YT, 4, HA)              '位置
        BrBL1.Dispose()
        Text_FontUP.Dispose()
    End Sub

    ''' <summary>
    ''' Returns the first row after NoH that is neither IsSelected nor IsPinned, wrapping past the
    ''' end and skipping index 0. If no such row exists it returns NoH itself when that row
    ''' qualifies, else -1, and then JikokokuIndex is reset so the jump marker disappears; the
    ''' resolve handlers call it for that reset. Example: with upper bound 5 and NoH 4, rows 5, 1, 2
    ''' and 3 are checked in that order.
    ''' </summary>
    Private Function SearchIndexRowJikokoku() As Integer
        Dim I As Integer = -1
        For IT = 1 To UBound(AppState.BackupFileItems) + 1
            ' Z runs upward from NoH + 1 and wraps by subtracting the array length, which gives 0
            ' once (skipped) and ends on NoH (also skipped).
            Dim Z As Integer = IT + NoH - 1 + 1
            If Z > UBound(AppState.BackupFileItems) Then
                Z = Z - (UBound(AppState.BackupFileItems) + 1)
            End If
            If Z <> NoH And Z <> 0 Then
                If AppState.BackupFileItems(Z).IsSelected = False Then
                    If AppState.BackupFileItems(Z).IsPinned = False Then
                        I = Z
                        ' Setting the counter past its bound ends the For loop after this pass.
                        IT = 100000 'ループ終了
                    End If
                End If
            End If
        Next
        If I = -1 Then
            If AppState.BackupFileItems(NoH).IsSelected = False Then
                If AppState.BackupFileItems(NoH).IsPinned = False Then
                    I = NoH
                End If
            End If
        End If

        If I = -1 Then
            JikokokuIndex = -1
        End If
        Return I
    End Function

    ''' <summary>
    ''' Scrolls exactly one row per wheel event whatever the size of Delta, within the same 1 to
    ''' UBound - 3 range as the scroll buttons; the selection and details stay as they are.
    ''' </summary>
    Private Sub FormFile_MouseWheel(sender As Object, e As MouseEventArgs) Handles Me.MouseWheel
        Dim Delta As Integer = e.Delta
        Dim NoX As Integer = NoW
        If Delta > 0 Then
            NoX = NoX - 1
        End If
        If Delta < 0 Then
            NoX = NoX + 1
        End If

        If NoX <= 0 Then
            Return
        End If

        If NoX > UBound(AppState.BackupFileItems) - 3 Then
            Return
        End If
        NoW = NoX
        FilePictureBox.Refresh()
    End Sub

    ''' <summary>
    ''' Lays the list out to fill the client area above BottomPanel, 8 pixels narrower than the
    ''' client width, and keeps ResultTextBox 64 pixels shorter than the list.
    ''' </summary>
    Private Sub PictureBoxFiles_ResizeEnd(sender As Object, e As EventArgs) Handles Me.ResizeEnd
        FilePictureBox.Width = Me.ClientSize.Width - 8
        FilePictureBox.Height = Me.ClientSize.Height - BottomPanel.Height
        BottomPanel.Width = FilePictureBox.Width
        BottomPanel.Top = FilePictureBox.Height
        ResultTextBox.Height = FilePictureBox.Height - 64

        ResultTextBox.Refresh()
        FilePictureBox.Refresh()
    End Sub

    '**************************************************************************************
    ' 内容：行変更移動し選択行の諸設定
    '**************************************************************************************
    Private Sub SelectNoH()
        ' Shows the row number against the upper bound, which equals the number of listed rows
        ' because index 0 is never listed.
        NumberLabel.Text = "選択No. " & NoH & "/" & UBound(AppState.BackupFileItems)

        Dim N As Integer = NoH
        '前
        ScheduledFileNameLabel.Text = "前 " & AppState.BackupFileItems(N).FileName & vbCrLf
        '後
        ScheduledFileNameLabel.Text = ScheduledFileNameLabel.Text & "後 " & AppState.BackupFileItems(N).Description
        ' FileName holds the earlier path and Description the planned one; the planned
        ' modification time is shown only when the planned path exists.
        Dim PT As String = AppState.BackupFileItems(N).Description
        Dim FileExists As Boolean = System.IO.File.Exists(PT)               'ファイルの有無
        Dim DirExists As Boolean = System.IO.Directory.Exists(PT)           'フォルダの有無
        If FileExists = True Or DirExists = True Then
            BeforeUpdateTimeLabel.Text = "前更新日時 " & My.Forms.MainForm.FormatTimestamp(AppState.BackupFileItems(N).LastWrite)
            AfterUpdateTimeLabel.Text = "予更新日時 " & My.Forms.MainForm.FormatTimestamp(AppState.BackupFileItems(N).Modified)
        Else
            BeforeUpdateTimeLabel.Text = "前更新日時 " & My.Forms.MainForm.FormatTimestamp(AppState.BackupFileItems(N).LastWrite)
            AfterUpdateTimeLabel.Text = "予更新日時 " & "----"
        End If
        '解決
        Dim V As Boolean = AppState.BackupFileItems(N).IsSelected
        ' For a resolved row the decide and temporary buttons are disabled and the select button
        ' becomes the re-change button.
        If V = True Then
            ResolvedLabel.Text = "解決"
            DecideHereButton.Enabled = False
            SelectFileButton.Text = "再変更"
            TemporaryButton.Enabled = False
        Else
            ResolvedLabel.Text = "未解決"
            TemporaryButton.Enabled = True
            ' IsFolder marks a folder entry. DecideHereButton ends up enabled only when the
            ' planned path exists as the same kind: a file for file entries, a directory for
            ' folder entries.
            If AppState.BackupFileItems(N).IsFolder = False Then  'ファイルが相手isFolderか
                DecideHereButton.Enabled = True

                SelectFileButton.Text = "ﾌｧｲﾙ選択"         '前追加
                If FileExists = True Then                                          '確認後空なら変更
                    DecideHereButton.Enabled = True
                Else
                    DecideHereButton.Enabled = False
                End If
            Else
                DecideHereButton.Enabled = True
                SelectFileButton.Text = "ﾌｫﾙﾀﾞ選択"         '前追加
                If DirExists = True Then                                          '確認後空なら変更
                    DecideHereButton.Enabled = True
                Else
                    DecideHereButton.Enabled = False
                End If
            End If
        End If

        ' Pinned rows cannot be repointed by dialog.
        SelectFileButton.Enabled = Not AppState.BackupFileItems(N).IsPinned

        '予定ファイル名
        Dim TextFileNameG As String = AppState.BackupFileItems(N).DisplayName
        ' For folder rows the earlier name shows DisplayName with a folder tag; for file rows it
        ' shows the file name taken from FileName.
        If AppState.BackupFileItems(N).IsFolder = True Then
            TextFileNameG = TextFileNameG & "  (フォルダ)"
        Else
            TextFileNameG = System.IO.Path.GetFileName(AppState.BackupFileItems(N).FileName)
        End If
        FileNameLabel.Text = "前　" & TextFileNameG

        TextFileNameG = System.IO.Path.GetFileName(AppState.BackupFileItems(N).Description)
        If AppState.BackupFileItems(N).IsFolder = True Then
            TextFileNameG = TextFileNameG & "  (フォルダ)"
        End If
        FileNameLabel.Text = FileNameLabel.Text & _
                            "   === >   予　" & TextFileNameG

        Dim FolderA As String = ""           'パスのフォルダ名skip
        Dim TextFileName As String = My.Forms.MainForm.ClassifyPath(AppState.BackupFileItems(N).Description, FolderA)  'ファイル名取り出しTextFileName=ファイル名 FolderA=パス

        ' SelectNoH writes Note back into the item, so selecting a row is enough to update the
        ' stored data.
        AppState.BackupFileItems(N).Note = TextFileName

        BeforeFolderLabel.Text = AppState.BackupFileItems(N).FolderType
        AfterFolderLabel.Text = AppState.BackupFileItems(N).Note
        Dim I As Integer = AppState.BackupFileItems(N).Index
        If I = 0 Then
            UsageLabel.Text = "未使用"
        Else
            UsageLabel.Text = I & "回使用"
        End If
        TempFileNameStock = AppState.BackupFileItems(N).FileName
        Dim DF As Boolean = System.IO.File.Exists(AppState.BackupFileItems(N).Description)  'ファイルの有無
        Dim DD As Boolean = System.IO.Directory.Exists(AppState.BackupFileItems(N).Description)  'フォルダの有無

        ' IsLocked records whether the planned path exists as a file or folder; Paint reads it to
        ' draw the missing-location warning.
        If DD = True Or DF = True Then
            AppState.BackupFileItems(N).IsLocked = True      '検索成功か
            '                          自己を削除する前に見失いがちだから、マークする
        Else
            AppState.BackupFileItems(N).IsLocked = False      '検索未成功
        End If
        ' When the planned path can be accepted as it is, DecideHereButton flashes red four times
        ' at 80 ms per half cycle. This blocks the UI for about 640 ms on each such selection.
        If DecideHereButton.Enabled = True Then
            Dim Millsecond As Integer
            Dim C = 1
            Millsecond = 80
            Do
                DecideHereButton.ForeColor = Color.Red
                DecideHereButton.Refresh()
                System.Threading.Thread.Sleep(Millsecond)
                DecideHereButton.ForeColor = Color.Black
                DecideHereButton.Refresh()
                System.Threading.Thread.Sleep(Millsecond)
                C = C + 1
            Loop While C <= 4
        End If
    End Sub

    ''' <summary>
    ''' Each step rebuilds FontS from the clamped size; the list is painted with the default font
    ''' and does not change size.
    ''' </summary>
    Private Sub ZoomInButton_Click(sender As Object, e As EventArgs) Handles ZoomInButton.Click
        FontHeightSize = FontHeightSize + 1
        If FontHeightSize > 30 Then
            FontHeightSize = 30
        End If
        FontS = New Font(Control.DefaultFont.Name, FontHeightSize)
        ScheduledFileNameLabel.Font = FontS
    End Sub

    ''' <summary>
    ''' Works like ZoomInButton_Click in reverse, with a lower limit of 6 points.
    ''' </summary>
    Private Sub ZoomOutButton_Click(sender As Object, e As EventArgs) Handles ZoomOutButton.Click
        FontHeightSize = FontHeightSize - 1
        If FontHeightSize < 6 Then
            FontHeightSize = 6
        End If
        FontS = New Font(Control.DefaultFont.Name, FontHeightSize)
        ScheduledFileNameLabel.Font = FontS
    End Sub

    ''' <summary>
    ''' Lets the user pick a replacement file or folder, matching the row's IsFolder, starting at
    ''' the planned path. After the drive and account checks and a Yes/No confirmation, the pick is
    ''' recorded as the row's resolved Description.
    ''' </summary>
    Private Sub SelectFileButton_Click(sender As Object, e As EventArgs) Handles SelectFileButton.Click
        ' Any open search-result overlay is closed first and the list is enabled again.
        CancelLabel.Visible = False
        ConfirmLabel.Visible = False
        ResultTextBox.Visible = False
        FilePictureBox.Enabled = True

        '前コピー先、後コピー元
        Dim TextFileName_copy As String = AppState.BackupFileItems(NoH).Description     'コピー先
        Dim FolderU As String = IO.Path.GetDirectoryName(TextFileName_copy)
        Dim TextFileName As String = IO.Path.GetFileName(TextFileName_copy)     'コピー先
        Dim FileName2 As String         'コピー元
        If AppState.BackupFileItems(NoH).IsFolder = False Then   'フォルダではない
            FileOpenDialog.InitialDirectory = FolderU
            FileOpenDialog.FileName = TextFileName
            FileOpenDialog.Filter = "すべてのファイル (*.*)|*.*"
            If FileOpenDialog.ShowDialog = Windows.Forms.DialogResult.Cancel Then
                Exit Sub
            End If
            FileName2 = FileOpenDialog.FileName
        Else
            FolderPickDialog.SelectedPath = TextFileName_copy
            If FolderPickDialog.ShowDialog = Windows.Forms.DialogResult.Cancel Then
                Exit Sub
            End If
            FileName2 = FolderPickDialog.SelectedPath
        End If
        ' ValidateSelectedDrive and TryResolveTargetPath act as gates: False from the first or
        ' True from the second abandons the pick before anything changes.
        If My.Forms.MainForm.ValidateSelectedDrive(FileName2) = False Then
            Return
        End If
        Dim Kind As String
        ' Kind is used only in the confirmation text.
        If System.IO.Directory.Exists(FileName2) Then
            Kind = "フォルダ"
        ElseIf System.IO.File.Exists(FileName2) Then
            Kind = "ファイル"
        End If

        Dim Acc As String = ""
        If My.Forms.MainForm.TryResolveTargetPath(FileName2, Acc) = True Then
            MsgBox("異なるアカウントは選択できません")
            Return
        End If

        Dim FFName As String = AppState.BackupFileItems(NoH).FileName
        Dim FF As String = AppState.BackupFileItems(NoH).FileName
        FF = System.IO.Path.GetFileName(FF)
        Dim FileName3 As String = IO.Path.GetFileName(FileName2)       '表示用
        Dim TextMessage As String = " "
        TextMessage = FFName & vbCrLf & _
            "「" & FF & "」の" & Kind & "を" & vbCrLf & _
            FileName2 & vbCrLf & _
            "「" & FileName3 & "」の" & Kind & "に" & vbCrLf & "決定してもいいですか"

        Dim R As Integer = MsgBox(TextMessage, vbYesNo)
        If R = vbNo Then
            Exit Sub
        End If

        '後コピー先、前コピー元
        Dim FolderA As String = ""           'パスのフォルダ名skip
        ' Description, IsSelected, Note and the version in Extra are updated together, before the
        ' shared refresh sequence.
        AppState.BackupFileItems(NoH).Description = FileName2
        AppState.BackupFileItems(NoH).IsSelected = True           '解決する
        AppState.BackupFileItems(NoH).Note = My.Forms.MainForm.ClassifyPath(FileName2, FolderA)  'ファイル名取り出しTextFileName=ファイル名 FolderA=パス
        AppState.BackupFileItems(NoH).Extra = My.Forms.MainForm.GetFileVersion(FileName2)
        ' Called for its side effect: when no unresolved row remains it resets JikokokuIndex, so
        ' the jump marker is no longer painted.
        SearchIndexRowJikokoku()
        FilePictureBox.Refresh()

        ' SelectNoH must come after the change so the labels show the row as resolved and the
        ' decide buttons are disabled; LoadButtonEnable then updates the resolved count in the
        ' title.
        SelectNoH()
        My.Forms.MainForm.SaveFileReport()
        LoadButtonEnable()
    End Sub

    ''' <summary>
    ''' Accepts the planned path already in Description as the resolved location, after showing the
    ''' old and planned versions. It returns silently if that path is neither a folder nor a file.
    ''' </summary>
    Private Sub DecideHereButton_Click(sender As Object, e As EventArgs) Handles DecideHereButton.Click
        CancelLabel.Visible = False
        ConfirmLabel.Visible = False
        ResultTextBox.Visible = False
        FilePictureBox.Enabled = True

        Dim TextMessage As String = " "

        '前コピー先、後コピー元
        Dim TextBig As String = AppState.BackupFileItems(NoH).FileName
        Dim TextSmall As String = AppState.BackupFileItems(NoH).Description
        Dim TextBigNoP As String = TextBig
        TextBigNoP = System.IO.Path.GetFileName(TextBigNoP)

        TextMessage = "以前　" & AppState.BackupFileItems(NoH).FileVersion & vbCrLf & TextBig & vbCrLf & _
            "予定　" & AppState.BackupFileItems(NoH).Extra & vbCrLf & TextSmall & vbCrLf

        Dim Kind = "なし"
        If System.IO.Directory.Exists(TextSmall) Then
            Kind = "フォルダ"
        ElseIf System.IO.File.Exists(TextSmall) Then
            Kind = "ファイル"
        End If
        If Kind = "なし" Then
            Return
        End If
        TextMessage = TextMessage & vbCrLf & "「" & TextBigNoP & _
                            "」" & Kind & "を現在の表示位置に決定してもいいですか"

        Dim R As Integer = MsgBox(TextMessage, vbYesNo)
        If R = vbNo Then
            Exit Sub
        End If

        '後コピー先、前コピー元
        Dim FolderA As String = ""           'パスのフォルダ名skip
        Dim PP As String
        PP = AppState.BackupFileItems(NoH).Description
        ' Only Note, IsSelected and Extra change here; Description keeps its value.
        AppState.BackupFileItems(NoH).Note = My.Forms.MainForm.ClassifyPath(PP, FolderA)  'ファイル名取り出しTextFileName=ファイル名 FolderA=パス
        AppState.BackupFileItems(NoH).IsSelected = True           '解決する
        AppState.BackupFileItems(NoH).Extra = My.Forms.MainForm.GetFileVersion(PP)
        SearchIndexRowJikokoku()

        FilePictureBox.Refresh()

        SelectNoH()
        My.Forms.MainForm.SaveFileReport()
        LoadButtonEnable()
    End Sub

    ''' <summary>
    ''' Starts the initial search of the user folder on InitialSearchWorker after a confirmation.
    ''' PrepareSearchButton is disabled here and never re-enabled by this form. MouseDown and the
    ''' double-click handler check that disabled state before they allow row searches.
    ''' </summary>
    Private Sub PrepareSearchButton_Click(sender As Object, e As EventArgs) Handles PrepareSearchButton.Click
        Dim TextMessage As String = "ユーザーアカウント内のファイルを検索しますか" & vbCrLf & _
"検索することで同じファイルを容易に見つけられますが" & vbCrLf & _
"初期検索に10分以上かかる場合もあります"
        Dim R As Integer = MsgBox(TextMessage, vbYesNo)
        If R = vbNo Then
            Exit Sub
        End If
        InitSerch = True   '初期検索開始を記憶
        Dim foldername As String

        foldername = Environment.GetFolderPath(Environment.SpecialFolder.MyPictures)

        ' The search root is the parent folder of the Pictures special folder.
        foldername = System.IO.Path.GetDirectoryName(foldername) 'sub文字を取り除く
        Dim KK As Integer = 0
        'スレッドに値を渡す
        LinkTracker.StartupFolder = foldername
        PollTimer.Enabled = True
        ad.InitialSearchWorker.RunWorkerAsync()
        PrepareSearchButton.Enabled = False
        PrepareSearchButton.Text = "初期検索中"
        SearchButton.Enabled = False
    End Sub

    Private Sub SearchButton_Click(sender As Object, e As EventArgs) Handles SearchButton.Click
        ClickButtonSerch()

    End Sub

    ''' <summary>
    ''' Starts a name search for the selected row on FileSearchWorker. LinkTracker.IsEnabled carries
    ''' the row's IsFolder flag and NoneLabel carries the earlier file name stored by SelectNoH.
    ''' SearchButton is disabled and PollTimer stays enabled until completion, so MouseDown cannot
    ''' re-enable the button while the worker is busy; a busy BackgroundWorker throws on a second
    ''' RunWorkerAsync.
    ''' </summary>
    Private Sub ClickButtonSerch()
        PollTimer.Enabled = True              '監視開始 スレッドから終了を伝える
        'スレッドに値を渡す
        LinkTracker.IsEnabled = AppState.BackupFileItems(NoH).IsFolder
        LinkTracker.NoneLabel = TempFileNameStock             '前.ファイル名
        SearchButton.Enabled = False
        ad.FileSearchWorker.RunWorkerAsync()

    End Sub

    ''' <summary>
    ''' Polls LinkTracker. While IsTracking is true it shows the worker's progress label and path;
    ''' once IsWaiting is true it stops itself and finishes the search.
    ''' </summary>
    Private Sub PollTimer_Tick(sender As Object, e As EventArgs) Handles PollTimer.Tick
        If LinkTracker.IsTracking = True Then
            SearchStatusLabel.Text = LinkTracker.TrackingLabel & vbCrLf & LinkTracker.PendingPath
        ElseIf LinkTracker.IsWaiting = True Then
            PollTimer.Enabled = False

            ' The caption 初期検索中 identifies the end of the initial search, which gets a one-time
            ' usage message.
            If PrepareSearchButton.Text = "初期検索中" Then
                PrepareSearchButton.Text = "検索準備"
                SearchStatusLabel.Text = ""
                MsgBox("初期検索が終了しました" & vbCrLf & _
                    "以後ファイル一覧をクリック後に検索ボタンで" & vbCrLf & _
                    "目的のファイル名と同じもの全部が一覧表示できます" & vbCrLf & "" & _
                    "テキスト一覧から１つ選んでから〇ボタンクリックで選択が決定します")
            End If
            '更新
            SearchStatusLabel.Text = ""
            PrepareSearchButton.Text = "検索準備"
            SearchButton.Enabled = True
            YetSearch = True
            ' The initial search has no match list to show, so reporting stops here.
            If InitSerch = True Then                   '初期検索ならここで終わり
                InitSerch = False
                Return
            End If

            ' For row searches the match count decides between a not-found message and the result
            ' list.
            If LinkTracker.LinkCount = 0 Then
                MsgBox("_検索一致ファイルが見つかりませんでした")
            ElseIf LinkTracker.LinkCount > 0 Then
                MsgBox("_検索一致数 = " & LinkTracker.LinkCount)
                SearchCaux()
            End If
            SearchStatusLabel.Text = "検索結果 " & LinkTracker.LinkCount
        End If


    End Sub

    ''' <summary>
    ''' Builds the result text as three instruction lines followed by one line per LinkQueue entry,
    ''' then shows the overlay. The list is disabled so the selected row cannot change while a
    ''' result is chosen. Instruction lines can be picked too, but they fail the existence check in
    ''' ConfirmLabel_Click.
    ''' </summary>
    Private Sub SearchCaux()
        Dim TextJ As String = "「行を選択」 して　「ダブルクリック」で決定" & vbCrLf
        TextJ = TextJ + "〇　ボタンでも決定" & vbCrLf
        TextJ = TextJ + "×　ボタンでやめる" & vbCrLf

        For I = 0 To UBound(LinkTracker.LinkQueue)
            TextJ = TextJ & LinkTracker.LinkQueue(I) & vbCrLf
        Next

        SearchButton.Enabled = False
        SearchOKTextPosSize()
        TempFileName = ""
        ResultTextBox.Text = TextJ
        FilePictureBox.Enabled = False
        ResultTextBox.Focus()
    End Sub

    ''' <summary>
    ''' Places ResultTextBox over the list, inset on every side by the width of CancelLabel.
    ''' ConfirmLabel sits at the text box's left edge along the top, and CancelLabel one label width
    ''' further right.
    ''' </summary>
    Private Sub SearchOKTextPosSize()
        Dim XX As Integer = CancelLabel.Width     'モード表示幅
        ResultTextBox.Left = XX
        ResultTextBox.Top = XX
        ResultTextBox.Width = FilePictureBox.Width - XX * 2
        ResultTextBox.Height = FilePictureBox.Height - XX * 2

        With CancelLabel
            .Left = ResultTextBox.Left + XX
            .Top = 0
        End With
        With ConfirmLabel
            .Left = ResultTextBox.Left
            .Top = 0
        End With
        CancelLabel.Visible = True
        ConfirmLabel.Visible = True
        ResultTextBox.Visible = True

    End Sub

    '検索のバツ的クリック
    Private Sub CancelLabel_Click(sender As Object, e As EventArgs) Handles CancelLabel.Click
        ' Closes the overlay without changing the row and allows searching again.
        SearchButton.Enabled = True
        CancelLabel.Visible = False
        ConfirmLabel.Visible = False
        ResultTextBox.Visible = False
        FilePictureBox.Enabled = True
    End Sub

    '検索選択的クリック
    Private Sub ConfirmLabel_Click(sender As Object, e As EventArgs) Handles ConfirmLabel.Click, ResultTextBox.DoubleClick
        ' Also handles double-click in ResultTextBox, where MouseDown picks the line before the
        ' double-click confirms it. An empty pick shows a prompt, and a pick that is neither an
        ' existing file nor an existing folder is ignored silently.
        If TempFileName = "" Then
            MsgBox("行をダブルクリックして選択してから" & vbCrLf _
               & "〇ボタンで決定して下さい")
            Return
        End If
        Dim D As Boolean = System.IO.File.Exists(TempFileName)      'ファイルの有無
        Dim DD As Boolean = System.IO.Directory.Exists(TempFileName)      'フォルダの有無
        If D = False And DD = False Then
            Return
        End If
        '前コピー先、後コピー元
        Dim TextBig As String = AppState.BackupFileItems(NoH).FileName
        Dim TextSmall As String = AppState.BackupFileItems(NoH).Description
        Dim TextBigNoP As String = TextBig
        TextBigNoP = System.IO.Path.GetFileName(TextBigNoP)

        Dim TextMessage As String = "以前　" & AppState.BackupFileItems(NoH).FileName & vbCrLf _
& "予定　" & TempFileName & vbCrLf
        Dim R As Integer = MsgBox(TextMessage & vbCrLf & TextBigNoP & "ファイルをこのパスに決定してもいいですか", vbYesNo)
        If R = vbNo Then
            Exit Sub
        End If
        '後コピー先、前コピー元
        Dim TextPath As String
        ' Description is set to the same value before and after the overlay is hidden; the row is
        ' then resolved and the shared refresh sequence runs.
        AppState.BackupFileItems(NoH).Description = TempFileName
        CancelLabel.Visible = False
        ConfirmLabel.Visible = False
        ResultTextBox.Visible = False
        FilePictureBox.Enabled = True
        SearchButton.Enabled = True
        TextPath = ""
        AppState.BackupFileItems(NoH).Description = TempFileName
        AppState.BackupFileItems(NoH).IsSelected = True           '解決する
        AppState.BackupFileItems(NoH).Note = My.Forms.MainForm.ClassifyPath(TempFileName, TextPath)  'ファイル名取り出

        SearchIndexRowJikokoku()
        FilePictureBox.Refresh()
        '表示
        SelectNoH()                         'sort後用いること
        FilePictureBox.Refresh()

        LoadButtonEnable()
        My.Forms.MainForm.SaveFileReport()
    End Sub

    '検索結果の行を選択
    Private Sub ResultTextBox_MouseDown(sender As Object, e As MouseEventArgs) Handles ResultTextBox.MouseDown
        ' Takes the whole line at the caret as the picked path and highlights it. Any exception,
        ' such as indexing Lines of an empty text box, is swallowed and leaves TempFileName as it
        ' was.
        Try
            Dim LineText As Object
            Dim StartPos As Integer = ResultTextBox.GetFirstCharIndexOfCurrentLine()
            Dim LineNo As Object = ResultTextBox.GetLineFromCharIndex(StartPos)
            LineText = ResultTextBox.Lines(LineNo)
            TempFileName = LineText
            ResultTextBox.SelectionStart = StartPos
            ResultTextBox.SelectionLength = Len(LineText)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Refreshes IsLocked for every index from 0 to the upper bound and counts rows that are
    ''' selected or pinned; the title shows that count against the upper bound. Runs at load and
    ''' after each resolve.
    ''' </summary>
    Private Sub LoadButtonEnable()
        Dim CY As Integer = 0
        For I = 0 To UBound(AppState.BackupFileItems)
            Dim FileExists0 As Boolean = System.IO.File.Exists(AppState.BackupFileItems(I).Description)               'ファイルの有無
            Dim DirExists0 As Boolean = System.IO.Directory.Exists(AppState.BackupFileItems(I).Description)           'フォルダの有無
            If DirExists0 = True Or FileExists0 = True Then                               'フォルダの有無
                AppState.BackupFileItems(I).IsLocked = True                                                      'フォルダ存在する
            Else
                AppState.BackupFileItems(I).IsLocked = False                                                     'フォルダ存在しない
            End If

            ' Pinned rows count as resolved even when they are not selected.
            If AppState.BackupFileItems(I).IsSelected = True Then
                CY = CY + 1
            Else
                If AppState.BackupFileItems(I).IsPinned = True Then
                    CY = CY + 1
                End If
            End If
        Next

        Me.Text = "ﾌｧｲﾙ　解決数 " & CY & " /  総数 " & UBound(AppState.BackupFileItems)

    End Sub

    ''' <summary>
    ''' Resolves the row through TrayForm. The row's kind goes out in ViewState.LastName, and this
    ''' form is hidden while TrayForm is shown modally. The chosen path is read back from
    ''' ViewState.LastPath and then goes through the same drive and account gates and confirmation
    ''' as the dialog route.
    ''' </summary>
    Private Sub LoadTrayButton_Click(sender As Object, e As EventArgs) Handles LoadTrayButton.Click
        CancelLabel.Visible = False
        ConfirmLabel.Visible = False
        ResultTextBox.Visible = False
        FilePictureBox.Enabled = True

        '前コピー先、後コピー元
        Dim TextBig = AppState.BackupFileItems(NoH).FileName
        Dim Folder As Boolean = AppState.BackupFileItems(NoH).IsFolder
        If Folder = True Then
            ViewState.LastName = "フォルダ"
        Else
            ViewState.LastName = ""
        End If

        Dim ff As New TrayForm '新しいフォームの作成
        ff.Location = Me.Location

        ff.Left = Me.Left
        ff.Top = Me.Top

        ff.Icon = System.Drawing.Icon.ExtractAssociatedIcon(Application.ExecutablePath)

        'メインフォーム 非表示にする
        Me.Hide()

        'トレイフォーム 表示する
        ff.ShowDialog()

        '選択された文字列を受け取る
        Dim PrivateKa1 As String = ViewState.LastPath
        'メインフォーム 表示する
        Me.Show()

        Dim Kind As String
        Dim TextSmall As String = ViewState.LastPath

        ' TopMost is held only across the two gate checks and is cleared on each way out of them.
        Me.TopMost = True

        If My.Forms.MainForm.ValidateSelectedDrive(TextSmall) = False Then
            Me.TopMost = False
            Return
        End If

        Dim Acc As String = ""
        If My.Forms.MainForm.TryResolveTargetPath(TextSmall, Acc) = True Then
            MsgBox("異なるアカウントは選択できません")
            Me.TopMost = False
            Return
        End If
        Me.TopMost = False

        If System.IO.Directory.Exists(TextSmall) Then
            Kind = "フォルダ"
        ElseIf System.IO.File.Exists(TextSmall) Then
            Kind = "ファイル"
        End If

        Dim BB = AppState.BackupFileItems(NoH).FileName
        Dim FF2 = AppState.BackupFileItems(NoH).FileName
        FF2 = System.IO.Path.GetFileName(FF2)
        Dim FD As String = System.IO.Path.GetFileName(TextSmall)       '表示用
        Dim TextMessage2 As String
        TextMessage2 = BB & vbCrLf & _
        "「" & FF2 & "」の" & Kind & "を" & vbCrLf & _
        TextSmall & vbCrLf & _
        "「" & FD & "」の" & Kind & "に" & vbCrLf & "決定してもいいですか"

        Dim R = MsgBox(TextMessage2, vbYesNo)
        If R = vbNo Then
            Exit Sub
        End If

        '後コピー先、前コピー元
        Dim FolderA As String = ""           'パスのフォルダ名skip
        AppState.BackupFileItems(NoH).Description = TextSmall
        AppState.BackupFileItems(NoH).IsSelected = True           '解決する
        AppState.BackupFileItems(NoH).Note = My.Forms.MainForm.ClassifyPath(TextSmall, FolderA)  'ファイル名取り出しTextFileName=ファイル名 FolderA=パス
        AppState.BackupFileItems(NoH).Extra = My.Forms.MainForm.GetFileVersion(TextSmall)
        SearchIndexRowJikokoku()

        FilePictureBox.Refresh()

        '表示
        SelectNoH()                         'sort後用いること
        My.Forms.MainForm.SaveFileReport()
        LoadButtonEnable()
    End Sub

    '仮置換
    Private Sub TemporaryButton_Click(sender As Object, e As EventArgs) Handles TemporaryButton.Click
        ' Resolves the row with a placeholder: Dummy.txt for file rows, or the folder that holds
        ' it for folder rows. If the placeholder file is missing, the button is disabled and
        ' nothing changes; SelectNoH enables it again for the next unresolved row.
        CancelLabel.Visible = False
        ConfirmLabel.Visible = False
        ResultTextBox.Visible = False
        FilePictureBox.Enabled = True

        Dim TextMessage As String, TextBig, FolderU, FileName2, FolderD _
    , FF, FD As String

        '仮ファイル
        FileName2 = Application.StartupPath & "\使用Files\Dummy.txt"
        FolderU = IO.Path.GetDirectoryName(FileName2)
        If System.IO.File.Exists(FileName2) = False Then
            Me.TemporaryButton.Enabled = False
            Return
        End If

        '前コピー先、後コピー元
        TextBig = AppState.BackupFileItems(NoH).FileName 'コピー先

        'コピー元
        FolderD = ""
        If AppState.BackupFileItems(NoH).IsFolder = True Then    'フォルダの時
            FolderD = FolderU             'コピー元
        Else
            FolderD = FileName2
        End If
        FF = IO.Path.GetFileName(TextBig)
        FD = IO.Path.GetFileName(FolderD)
        Dim FFName As String = TextBig 'ファイル名
        FFName = System.IO.Path.GetFileName(FFName)
        TextMessage = "以前　" & FF & vbCrLf & _
        TextBig & vbCrLf & _
        "仮　　" & FD & vbCrLf & _
        FolderD & vbCrLf

        Dim Kind As String
        If System.IO.Directory.Exists(FolderD) Then
            Kind = "フォルダ"
        ElseIf System.IO.File.Exists(FolderD) Then
            Kind = "ファイル"
        End If

        TextMessage = TextMessage & vbCrLf & "「" & FFName & "」" & Kind & "を仮" & Kind & "に置き換えてもいいですか"

        Dim R = MsgBox(TextMessage, vbYesNo)
        If R = vbNo Then
            Exit Sub
        End If

        '後コピー先、前コピー元
        Dim FolderA As String = ""           'パスのフォルダ名skip
        ' Same update as the other resolve routes, including the version in Extra. It is followed
        ' by SelectNoH, a repaint, SaveFileReport and LoadButtonEnable.
        AppState.BackupFileItems(NoH).Description = FolderD         'コピー先
        AppState.BackupFileItems(NoH).Note = My.Forms.MainForm.ClassifyPath(FolderD, FolderA)  'ファイル名取り出しTextFileName=ファイル名 FolderA=パス
        AppState.BackupFileItems(NoH).IsSelected = True           '解決する

        AppState.BackupFileItems(NoH).Extra = My.Forms.MainForm.GetFileVersion(FolderD)

        SearchIndexRowJikokoku()

        '表示
        SelectNoH()                         'sort後用いること
        FilePictureBox.Refresh()

        My.Forms.MainForm.SaveFileReport()
        LoadButtonEnable()
    End Sub

End Class

' Keeps two text boxes, a page title and a message, in step with shared application state, fits
' their fonts to the box, and handles the entry-list menu commands. Moving the mouse over either
' box or entering it gives that box focus while IsOptionTabActive returns True. On each text
' change, line breaks are stripped and the text is stored in AppState. The text is then mirrored
' to a detail box, the font is shrunk through ApplyPageFont or ApplyTextFont, and buttons are
' enabled depending on whether HasMatchingEntry finds a schedule rule with that name. Menu
' commands edit the shared AppState.SelectedEntries array in place: they stop ListTimer and
' SelectionTimer while shifting elements, then clamp and reselect a row, refresh EntryList and
' call RefreshSchedule.
Option Strict Off
Option Explicit On
Imports System.Runtime.InteropServices
Imports Microsoft.VisualBasic.FileIO.FileSystem
Imports Microsoft.VisualBasic.FileIO
Imports Microsoft.VisualBasic.ControlChars

Partial Public Class MainForm2
    Inherits System.Windows.Forms.Form

#Region "   ・テキスト_時報初期化"
    ''' <summary>
    ''' Moving the mouse over the box gives it focus only while IsOptionTabActive reports True;
    ''' checking Focused first skips the call on every move once the box already has focus.
    ''' </summary>
    Private Sub OnPageBoxMouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles _
    ThirdTextBox.MouseMove
        With ThirdTextBox
            If .Focused = False Then
                If IsOptionTabActive() = False Then Exit Sub
                .Focus()
            End If
        End With
    End Sub
    ''' <summary>
    ''' Entering the box with the mouse focuses it under the same option-tab condition as the
    ''' mouse-move handlers.
    ''' </summary>
    Private Sub OnPageBoxClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles _
    FirstTextBox.MouseEnter
        If IsOptionTabActive() = False Then Exit Sub
        Me.FirstTextBox.Focus()
    End Sub
    Private Sub OnSecondBoxMouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles _
    FirstTextBox.MouseMove
        With Me.FirstTextBox
            If .Focused = False Then
                If IsOptionTabActive() = False Then Exit Sub
                .Focus()
            End If
        End With
    End Sub
    Private Sub OnSecondBoxClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles _
    SecondTextBox.MouseEnter
        If IsOptionTabActive() = False Then Exit Sub
        Me.SecondTextBox.Focus()
    End Sub
    Private Sub OnThirdBoxMouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles _
    SecondTextBox.MouseMove
        With Me.SecondTextBox
            If .Focused = False Then
                If IsOptionTabActive() = False Then Exit Sub
                .Focus()
            End If
        End With
    End Sub
    Private Sub OnThirdBoxClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles _
    FourthTextBox.MouseEnter
        If IsOptionTabActive() = False Then Exit Sub
        Me.FourthTextBox.Focus()
    End Sub
    ''' <summary>
    ''' Here the tab check runs before the Focused check, unlike the other mouse-move handlers; the
    ''' outcome is the same, since focus is only taken while the option tab is active.
    ''' </summary>
    Private Sub OnFourthBoxMouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles _
    FourthTextBox.MouseMove
        With Me.FourthTextBox
            If IsOptionTabActive() = False Then Exit Sub
            If .Focused = False Then
                .Focus()
            End If
        End With
    End Sub

    ''' <summary>
    ''' Normalises the page title on each edit and pushes it through the form:
    ''' AppState.PendingTitle, the font fit, ThirdDetailTextBox, UpdateButtonStates(3) and the
    ''' FifthButton and FirstButton states.
    ''' </summary>
    Private Sub OnPageTextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _
    ThirdTextBox.TextChanged
        Try
            ' Edits are ignored until ScheduleRules holds at least two rules; if the array is
            ' Nothing, reading Length throws and the Catch treats that the same way.
            If AppState.ScheduleRules.Length <= 1 Then Exit Sub
        Catch ex As Exception
            Exit Sub
        End Try
        AppState.PendingTitle = ThirdTextBox.Text


        ' A title of 16 or more characters whose first character is # sets _isPendingRefresh.
        If Len(ThirdTextBox.Text) >= 16 _
        AndAlso Mid(ThirdTextBox.Text, 1, 1) = "#" Then
            _isPendingRefresh = True
        End If

        ' Strips every CR and LF so the title stays on one line; for example "AB" & CRLF & "C"
        ' becomes "ABC". Titles shorter than two characters are left as typed.
        If AppState.PendingTitle.Length >= 2 Then
            Dim s As String = ""
            Dim i As Integer
            For i = 1 To AppState.PendingTitle.Length - 0
                Dim s08 As String = Mid(AppState.PendingTitle, i, 1)
                If s08 = CR Or s08 = LF Then
                    ' For a CRLF pair the index skips past the LF. A pair at the very end fails
                    ' this test, but both characters are still dropped one at a time by the CR/LF
                    ' branch.
                    If i < AppState.PendingTitle.Length - 1 Then
                        Dim ss As String = Mid(AppState.PendingTitle, i, 2)
                        If ss = CRLF Then
                            i += 1
                        End If
                    End If
                Else
                    s += s08
                End If
            Next
            ' Writing Text back raises TextChanged again; that second pass finds nothing to strip,
            ' so PendingTitle equals s and no further write happens.
            If AppState.PendingTitle <> s Then
                AppState.PendingTitle = s
                ThirdTextBox.Text = s
            End If
        End If

        ' ApplyPageFont measures AppState.PendingTitle, so it has to run after the cleanup above.
        ApplyPageFont()
        ThirdDetailTextBox.Text = ThirdTextBox.Text
        UpdateButtonStates(3)

        ' FifthButton is disabled while a rule with IsActive True already has this title as its
        ' Name, and enabled otherwise.
        If HasMatchingEntry(AppState.PendingTitle, True) = True Then
            FifthButton.Enabled = False
        Else
            FifthButton.Enabled = True
        End If

        If _isSettingEditorText = False Then
            FirstButton.Enabled = False
        Else
            FirstButton.Enabled = True
        End If

        AppState.LastLoadTime = Now
        ThirdTextBox.Enabled = True
        ' Focus is only taken back when _isUpdatingSelection is False, so a text change made while
        ' that flag is set leaves focus where it is.
        If _isUpdatingSelection = False Then
            ThirdTextBox.Focus()
        End If

    End Sub
    ''' <summary>
    ''' Picks a font for ThirdTextBox in two passes over decreasing sizes, measuring
    ''' AppState.PendingTitle on a 1x1 bitmap's Graphics. The first pass finds the largest size
    ''' whose line height fits the client height. The second pass goes on from that size until the
    ''' width fits, or until the text could wrap over two lines.
    ''' </summary>
    Private Sub ApplyPageFont()
        '********************
        'テキストボックスの文字がはみ出さないようにフォントサイズを縮小する

        'Textに書き込む文字列と、TextBoxのサイズと、FontオブジェクトのNameとSizeを指定し、
        'コントロールからはみ出すかどうか調べる

        '最初のテキストボックスサイズを保存
        Static _pageFontSize As Integer = ThirdTextBox.Font.Size
        ' Static values are set on the first call only, so each later call starts from the box's
        ' original font rather than the already shrunk one; without that, every edit would shrink
        ' the font further. The size is kept rounded to a whole number.
        Static _pageFontName As String = ThirdTextBox.Font.Name

        ' A Graphics object is only needed for MeasureString; it and its bitmap are disposed at
        ' the end, while the chosen Font stays with the text box.
        Dim bmp01 As New Bitmap(1, 1)
        Dim g01 As Graphics = Graphics.FromImage(bmp01)

        'フォントの大きさが0.25ずつ小さくなる
        Dim cntFontSize As Single
        '一番大きなフォントサイズ
        Dim tmpFontSize As Integer = _pageFontSize
        '適切なフォントサイズ
        Dim btpFontSize As Integer = tmpFontSize

        Dim f01 As New Font(_pageFontName, tmpFontSize)
        Dim sz01 As SizeF = g01.MeasureString(AppState.PendingTitle, f01)

        '最初の文字のサイズ制限
        tmpFontSize = tmpFontSize / _fontScale * 5 + 10

        ' The start is tmpFontSize / _fontScale * 5 + 10 and each try uses i * _fontScale points.
        ' With a stored size of 12 and _fontScale of 2, the start is 12 / 2 * 5 + 10 = 40, so
        ' fonts of 80, 79.5, 79 points and downward are tried. Setting i to 0 ends the loop,
        ' because the next step reaches -0.25, below the 0.25 limit.
        For i As Single = tmpFontSize To 0.25 Step -0.25
            btpFontSize = i
            cntFontSize = i
            f01.Dispose()
            f01 = New Font(_pageFontName, i * _fontScale)

            sz01 = g01.MeasureString(AppState.PendingTitle, f01)
            ' MeasureString without a width limit does not wrap, so this compares the height of
            ' one line only; if nothing fits, the loop ends with the font for 0.25.
            If sz01.Height <= ThirdTextBox.ClientSize.Height Then
                'サイズが収まったら、フォントサイズを縮少するのをやめる
                i = 0
            End If
        Next
        ' The Do block runs at most once; Exit Do skips the width pass when the height-fitted font
        ' is already narrow enough.
        Do
            If sz01.Width <= ThirdTextBox.ClientSize.Width Then
                Exit Do
            End If

            '横幅が長い場合
            For j2 As Single = cntFontSize To 0.25 Step -0.25
                ' The width pass restarts at cntFontSize, the size the height pass settled on, so
                ' its first try repeats that size.
                btpFontSize = j2
                f01.Dispose()
                f01 = New Font(_pageFontName, j2 * _fontScale)
                sz01 = g01.MeasureString(AppState.PendingTitle, f01)
                If sz01.Width <= ThirdTextBox.ClientSize.Width Then
                    'サイズが収まったら、フォントサイズを縮小するのをやめる
                    j2 = 0
                End If
                ' When two lines fit in the height, the text plus four full-width padding
                ' characters is measured and half of that width is compared. This accepts a size
                ' at which the text would wrap into two lines with some room left over.
                If sz01.Height * 2 <= ThirdTextBox.ClientSize.Height Then
                    sz01 = g01.MeasureString(AppState.PendingTitle + "＃＃＃＃", f01)
                    If sz01.Width / 2 <= ThirdTextBox.ClientSize.Width Then
                        j2 = 0
                    End If
                End If
            Next
            Exit Do
        Loop

        ' The last font tried is the one kept, whether a fit was found or the loop ran down to
        ' 0.25.
        ThirdTextBox.Font = f01
        g01.Dispose()
        bmp01.Dispose()
        ThirdTextBox.Refresh()
        ThirdTextBox.Cursor = System.Windows.Forms.Cursors.IBeam 'Windows標準のIビームに設定

    End Sub
    ''' <summary>
    ''' Focusing the message box sets AppState.ColumnSpacing to 2 and restamps LastLoadTime.
    ''' </summary>
    Private Sub MarkActivity(ByVal sender As Object, ByVal e As System.EventArgs) Handles _
    FourthTextBox.GotFocus
        AppState.ColumnSpacing = 2
        AppState.LastLoadTime = Now
    End Sub
    ''' <summary>
    ''' Same flow as OnPageTextChanged, applied to the message. It uses PendingMessage,
    ''' ApplyTextFont, FourthDetailTextBox and UpdateButtonStates(4), with SixthButton and
    ''' SecondButton in place of FifthButton and FirstButton.
    ''' </summary>
    Private Sub OnTextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _
    FourthTextBox.TextChanged
        Try
            If AppState.ScheduleRules.Length <= 1 Then Exit Sub
        Catch ex As Exception
            Exit Sub
        End Try
        AppState.PendingMessage = FourthTextBox.Text

        If AppState.PendingMessage.Length >= 2 Then
            Dim s As String = ""
            Dim i As Integer
            For i = 1 To AppState.PendingMessage.Length - 0
                Dim s08 As String = Mid(AppState.PendingMessage, i, 1)
                If s08 = CR Or s08 = LF Then
                    If i < AppState.PendingMessage.Length - 1 Then
                        Dim ss As String = Mid(AppState.PendingMessage, i, 2)
                        If ss = CRLF Then
                            i += 1
                        End If
                    End If
                Else
                    s += s08
                End If
            Next
            If AppState.PendingMessage <> s Then
                AppState.PendingMessage = s
                FourthTextBox.Text = s
            End If
        End If

        ApplyTextFont()
        FourthDetailTextBox.Text = FourthTextBox.Text
        UpdateButtonStates(4)

        ' The lookup passes False, so SixthButton is disabled only when a rule with IsActive False
        ' already has this name; the title is checked against rules with IsActive True.
        If HasMatchingEntry(AppState.PendingMessage, False) = True Then
            SixthButton.Enabled = False
        Else
            SixthButton.Enabled = True
        End If

        If _isSettingAltText = False Then
            SecondButton.Enabled = False
        Else
            SecondButton.Enabled = True
        End If

        AppState.LastLoadTime = Now
        FourthTextBox.Enabled = True
        If _isUpdatingSelection = False Then
            FourthTextBox.Focus()
        End If

    End Sub
    ''' <summary>
    ''' Same two-pass fit as ApplyPageFont, here for FourthTextBox and AppState.PendingMessage. The
    ''' difference is that the stored start size is a Single, so a fractional size such as 10.5 is
    ''' not rounded.
    ''' </summary>
    Private Sub ApplyTextFont()
        '********************
        'テキストボックスの文字がはみ出さないようにフォントサイズを縮小する

        'Textに書き込む文字列と、TextBoxのサイズと、FontオブジェクトのNameとSizeを指定し、
        'コントロールからはみ出すかどうか調べる

        '最初のテキストボックスサイズを保存
        Static initialTextSize As Single = FourthTextBox.Font.Size
        Static _textFontName As String = FourthTextBox.Font.Name

        Dim bmp01 As New Bitmap(1, 1)
        Dim g01 As Graphics = Graphics.FromImage(bmp01)

        'フォントの大きさが0.25ずつ小さくなる
        Dim cntFontSize As Single
        '一番大きなフォントサイズ
        Dim tmpFontSize As Single = initialTextSize
        '適切なフォントサイズ
        Dim btpFontSize As Single = tmpFontSize

        Dim f01 As New Font(_textFontName, tmpFontSize)
        Dim sz01 As SizeF = g01.MeasureString(AppState.PendingMessage, f01)

        '最初の文字のサイズ制限
        tmpFontSize = tmpFontSize / _fontScale * 5 + 10

        For i As Single = tmpFontSize To 0.25 Step -0.25
            btpFontSize = i
            cntFontSize = i
            f01.Dispose()
            f01 = New Font(_textFontName, i * _fontScale)

            sz01 = g01.MeasureString(AppState.PendingMessage, f01)
            If sz01.Height <= FourthTextBox.ClientSize.Height Then
                'サイズが収まったら、フォントサイズを縮少するのをやめる
                i = 0
            End If
        Next
        Do
            If sz01.Width <= FourthTextBox.ClientSize.Width Then
                Exit Do
            End If

            '横幅が長い場合
            For j2 As Single = cntFontSize To 0.25 Step -0.25
                btpFontSize = j2
                f01.Dispose()
                f01 = New Font(_textFontName, j2 * _fontScale)
                sz01 = g01.MeasureString(AppState.PendingMessage, f01)
                If sz01.Width <= FourthTextBox.ClientSize.Width Then
                    'サイズが収まったら、フォントサイズを縮小するのをやめる
                    j2 = 0
                End If
                If sz01.Height * 2 <= FourthTextBox.ClientSize.Height Then
                    sz01 = g01.MeasureString(AppState.PendingMessage + "＃＃＃＃", f01)
                    If sz01.Width / 2 <= FourthTextBox.ClientSize.Width Then
                        j2 = 0
                    End If
                End If
            Next
            Exit Do
        Loop

        FourthTextBox.Font = f01
        g01.Dispose()
        bmp01.Dispose()
        FourthTextBox.Refresh()
        FourthTextBox.Cursor = System.Windows.Forms.Cursors.IBeam 'Windows標準のIビームに設定

    End Sub


    ''' <summary>
    ''' Linear scan of ScheduleRules for a rule whose Name equals msg and whose IsActive equals
    ''' context; an empty array gives False.
    ''' </summary>
    Private Function HasMatchingEntry(ByVal msg As String, _
                                          ByVal context As Boolean)
        Dim i As Integer
        For i = 0 To AppState.ScheduleRules.Length - 1
            Dim eventName As String = AppState.ScheduleRules(i).Name
            Dim eventContext As Boolean = AppState.ScheduleRules(i).IsActive

            If eventName = msg And eventContext = context Then
                Return True
            End If
        Next

        Return False
    End Function
#End Region

#Region "    ・客席上段ボタン外"

    Private Sub ResetDateString(ByVal sender As Object, ByVal e As System.EventArgs)
        DateString = "2014/08/12"
    End Sub

#End Region

#Region "プルダウン処理"

    ''' <summary>
    ''' Each mode item clears all five check marks, checks itself, stores its number 0 to 4 in
    ''' AppState.SampleCount and reselects the current row, so SelectEntry and the list redraw pick
    ''' up the new mode. The matching radio button is checked last.
    ''' </summary>
    Private Sub SelectModeZero(ByVal sender As Object, ByVal e As System.EventArgs)
        ModeZeroMenuItem.Checked = False
        ModeThreeMenuItem.Checked = False
        ModeOneMenuItem.Checked = False
        ModeTwoMenuItem.Checked = False
        MenuItem23.Checked = False

        ModeZeroMenuItem.Checked = True
        AppState.SampleCount = 0
        SelectEntry(AppState.SelectedRow)
        EntryList.Refresh()
        ThirdRadioButton.Checked = True

    End Sub
    Private Sub SelectModeOne(ByVal sender As Object, ByVal e As System.EventArgs)
        ModeZeroMenuItem.Checked = False
        ModeThreeMenuItem.Checked = False
        ModeOneMenuItem.Checked = False
        ModeTwoMenuItem.Checked = False
        MenuItem23.Checked = False

        ModeOneMenuItem.Checked = True
        AppState.SampleCount = 1
        SelectEntry(AppState.SelectedRow)

        EntryList.Refresh()
        FifthRadioButton.Checked = True


    End Sub
    Private Sub SelectModeTwo(ByVal sender As Object, ByVal e As System.EventArgs)
        ModeZeroMenuItem.Checked = False
        ModeThreeMenuItem.Checked = False
        ModeOneMenuItem.Checked = False
        ModeTwoMenuItem.Checked = False
        MenuItem23.Checked = False

        ModeTwoMenuItem.Checked = True
        AppState.SampleCount = 2
        SelectEntry(AppState.SelectedRow)

        EntryList.Refresh()
        SixthRadioButton.Checked = True

    End Sub
    Private Sub SelectModeThree(ByVal sender As Object, ByVal e As System.EventArgs)
        ModeZeroMenuItem.Checked = False
        ModeThreeMenuItem.Checked = False
        ModeOneMenuItem.Checked = False
        ModeTwoMenuItem.Checked = False
        MenuItem23.Checked = False

        ModeThreeMenuItem.Checked = True
        AppState.SampleCount = 3
        SelectEntry(AppState.SelectedRow)

        EntryList.Refresh()
        FourthRadioButton.Checked = True

    End Sub
    ''' <summary>
    ''' MenuItem23 stands for mode 4 and is paired with FirstRadioButton.
    ''' </summary>
    Private Sub SelectModeFour(ByVal sender As Object, ByVal e As System.EventArgs) Handles _
    MenuItem23.Click
        ModeZeroMenuItem.Checked = False
        ModeThreeMenuItem.Checked = False
        ModeOneMenuItem.Checked = False
        ModeTwoMenuItem.Checked = False
        MenuItem23.Checked = False

        MenuItem23.Checked = True
        AppState.SampleCount = 4
        SelectEntry(AppState.SelectedRow)

        EntryList.Refresh()
        FirstRadioButton.Checked = True

    End Sub

    ''' <summary>
    ''' The context-menu text makes RunEntry ask for confirmation and also offer to remove the
    ''' matching file entry; any other caller text skips both.
    ''' </summary>
    Private Sub OnRunFromContextClick(ByVal sender As Object, ByVal e As System.EventArgs)
        RunEntry("コンテキストから")
    End Sub

    ''' <summary>
    ''' Removes the selected entry from AppState.SelectedEntries, clamps and reselects a row, marks
    ''' all three lists dirty and refreshes. The sender01 text decides whether the confirmations
    ''' appear.
    ''' </summary>
    Private Sub RunEntry(ByVal sender01 As String)
        Dim i As Integer

        ' The fields are copied first because the shift below overwrites this slot.
        Dim s02 As String = AppState.SelectedEntries(AppState.SelectedRow).Title
        Dim s03 As String = AppState.SelectedEntries(AppState.SelectedRow).Path
        Dim s06 As String = AppState.SelectedEntries(AppState.SelectedRow).IconFilePath
        Dim s07 As String = AppState.SelectedEntries(AppState.SelectedRow).Category
        Dim i01 As Integer = AppState.SelectedEntries(AppState.SelectedRow).Width
        Dim i02 As Integer = AppState.SelectedEntries(AppState.SelectedRow).Height
        Dim i03 As Integer = AppState.SelectedEntries(AppState.SelectedRow).PositionX
        Dim i04 As Integer = AppState.SelectedEntries(AppState.SelectedRow).PositionY
        Dim s08 As String = AppState.SelectedEntries(AppState.SelectedRow).WorkingFolder

        ' An entry whose title and path are both なし and whose icon path and category are empty
        ' counts as a blank slot and is left alone.
        If s02 = "なし" And _
        s03 = "なし" And _
        s06 = "" And _
        s07 = "" Then
            Exit Sub
        End If

        Dim s09 As String = """"
        Dim i11 As Integer
        Dim i13 As Integer
        Dim msg01 As String

        ' The prompt shows Note and ShortcutName. A Description/Tag line is added only when Tag is
        ' non-empty, and a Label/Alias line only when Alias is non-empty.
        msg01 = "「" & AppState.SelectedEntries(AppState.SelectedRow).Note & "」 ／ 「" & AppState.SelectedEntries(AppState.SelectedRow).ShortcutName & "」"
        If AppState.SelectedEntries(AppState.SelectedRow).Tag <> "" Then
            msg01 = msg01 & CR & LF & "(" & AppState.SelectedEntries(AppState.SelectedRow).Description & " ) " & _
                                       AppState.SelectedEntries(AppState.SelectedRow).Tag
        End If
        If AppState.SelectedEntries(AppState.SelectedRow).Alias <> "" Then
            msg01 = msg01 & CR & LF & "(" & AppState.SelectedEntries(AppState.SelectedRow).Label & " ) " & _
                                       AppState.SelectedEntries(AppState.SelectedRow).Alias
        End If
        If sender01 = "コンテキストから" Then
            If AppState.ShowMessage(msg01 & "　を実行一覧から削除しますか", MsgBoxStyle.YesNo) = MsgBoxResult.No Then
                Exit Sub
            End If
        Else
            i11 = 0
        End If
        ' Both timers stay off through the shift and the later prompt, which runs a modal message
        ' box; they are turned back on at the end.
        AppState.IsRunning = True
        ListTimer.Enabled = False
        SelectionTimer.Enabled = False

        i13 = AppState.SelectedRow
        ' Every later entry moves down one slot and the last slot is dropped. For example, with 5
        ' entries and row 1, entries 2 to 4 move to 1 to 3 and the array is resized to 4.
        For j As Integer = i13 To AppState.SelectedEntries.Length - 1 - 1
            AppState.SelectedEntries(j) = AppState.SelectedEntries(j + 1)
        Next
        i = AppState.SelectedEntries.Length - 1
        ReDim Preserve AppState.SelectedEntries(i - 1)

        ' The new row comes from _loadStep and is clamped to the valid index range.
        AppState.SelectedRow = _loadStep

        If AppState.SelectedRow < 0 Then
            AppState.SelectedRow = 0
        End If
        If AppState.SelectedRow >= AppState.SelectedEntries.Length - 1 Then
            AppState.SelectedRow = AppState.SelectedEntries.Length - 1
        End If

        Dim i29 As Integer
        Dim i25 As Integer = -1
        Dim i26 As Integer = -1
        Dim i37 As Integer = -1
        Dim i36 As Integer = -1
        Dim i39 As Integer = -1
        Dim i40 As Integer = 0
        '********************
        '登録されている次の項目を選択
        For i29 = 0 To AppState.SelectedEntries.Length - 1
            ' i40 climbs from 0 to 4 as Width, then Height, PositionY and PositionX of an entry
            ' equal the removed entry's values. i39 keeps the last row that matched at least
            ' Width.
            i25 = AppState.SelectedEntries(i29).Width
            If i01 = i25 And i40 >= 0 Then
                If i40 <= 0 Then i40 = 1
                i39 = i29
                i26 = AppState.SelectedEntries(i29).Height
                If i02 = i26 And i40 >= 0 Then
                    If i40 <= 1 Then i40 = 2
                    i39 = i29
                    i37 = AppState.SelectedEntries(i29).PositionY
                    If i04 = i37 And i40 >= 2 Then
                        If i40 <= 2 Then i40 = 3
                        i39 = i29
                        i36 = AppState.SelectedEntries(i29).PositionX
                        If i03 = i36 And i40 = 3 Then
                            If i40 <= 3 Then i40 = 4
                            i39 = i29
                        End If
                    End If
                End If
            End If
        Next
        ' With no width match, i39 falls back to the last row.
        If i39 < 0 Or i39 > AppState.SelectedEntries.Length - 1 Then
            i39 = AppState.SelectedEntries.Length - 1
        End If

        '次に起動する位置を捜し当てて設定
        AppState.SelectedRow = i39
        '********************

        AppState.SelectedRow = _loadStep


        If AppState.SelectedRow < 0 Then
            AppState.SelectedRow = 0
        End If
        If AppState.SelectedRow >= AppState.SelectedEntries.Length - 1 Then
            AppState.SelectedRow = AppState.SelectedEntries.Length - 1
        End If

        '登録されている次の項目を選択
        SelectEntry(AppState.SelectedRow)
        NeedsRefresh = True
        EntryList.Refresh()

        RefreshSchedule()


        DirtyFirstList = True
        DirtySecondList = True
        DirtyTimeList = True

        If sender01 = "コンテキストから" Then

            Dim s100 As String
            ' The removed entry's Height is used as the index into AppState.AlternateMenuItems.
            ' That file entry is only considered when its Title equals the removed entry's
            ' WorkingFolder, compared without regard to case.
            s100 = AppState.AlternateMenuItems(i02).Title  '名称
            If s100 <> "" And (Not s08 = "") Then

                If s100.ToLower = s08.ToLower Then

                    Dim i101 As Integer = AppState.AlternateMenuItems(i02).Index
                    Dim b102 As Boolean = AppState.AlternateMenuItems(i02).IsChecked
                    Dim s102 As String = IO.Path.GetFileName(s100)
                    Dim b103 As Boolean = AppState.AlternateMenuItems(i02).IsChecked

                    ' A file entry with Index 0 and IsChecked False is offered for removal through
                    ' RemoveItemAt.
                    If i101 = 0 And b103 = False Then
                        If AppState.ShowMessage("「" & s102 & "」　は実行一覧で1度も使われていないので、ファイル一覧から削除しますか", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                            RemoveItemAt(i02)
                        End If
                    End If

                End If
            End If

        End If
        AppState.IsRunning = True
        ListTimer.Enabled = True
        SelectionTimer.Enabled = True
    End Sub

    ''' <summary>
    ''' After one confirmation, removes every entry that is neither IsDefault (the flag
    ''' UncheckAllItems clears) nor IsStartup.
    ''' </summary>
    Private Sub OnRemoveUncheckedClick(ByVal sender As Object, ByVal e As System.EventArgs)
        If AppState.ShowMessage("チェックのない項目全部を消去しますか", MsgBoxStyle.YesNo) = MsgBoxResult.No Then
            Exit Sub
        End If

        ListTimer.Enabled = False
        SelectionTimer.Enabled = False


        Dim i As Integer
        Dim i104 As Integer = AppState.SelectedRow
        i = AppState.SelectedEntries.Length - 1
        ' Walking from the end means each shift only moves entries already visited, so no
        ' candidate is skipped. i tracks the new upper bound while Length stays unchanged, and the
        ' tail slots left by the shifts are cut off by the ReDim Preserve after the loop.
        For i105 As Integer = AppState.SelectedEntries.Length - 1 To 0 Step -1
            Dim b100 As Boolean = AppState.SelectedEntries(i105).IsDefault
            Dim b101 As Boolean = AppState.SelectedEntries(i105).IsStartup
            If b101 = False And b100 = False Then
                ListTimer.Enabled = False
                SelectionTimer.Enabled = False
                For i106 As Integer = i105 To AppState.SelectedEntries.Length - 2
                    AppState.SelectedEntries(i106) = AppState.SelectedEntries(i106 + 1)
                Next
                i = i - 1
                ' Every removal at or before the selection moves it back one, so the same entry
                ' stays selected. For example, row 3 with entries 1 and 3 removed becomes row 1.
                If i105 <= i104 Then
                    i104 = i104 - 1
                End If
                SelectEntry(AppState.SelectedEntries.Length - 1)
            End If
        Next
        ' With 5 entries and 2 removed, i has gone from 4 to 2, so the array is cut to 3 entries.
        ReDim Preserve AppState.SelectedEntries(i)
        If i104 > AppState.SelectedEntries.Length - 1 Then
            i104 = AppState.SelectedEntries.Length - 1
        End If
        ' Removing the selected first entry selects the new first one.
        If i104 < 0 Then i104 = 0
        AppState.SelectedRow = i104
        DirtyFirstList = True

        SelectEntry(AppState.SelectedRow)
        NeedsRefresh = True
        EntryList.Refresh()
        RefreshSchedule()

        ListTimer.Enabled = True
        SelectionTimer.Enabled = True

    End Sub
    ''' <summary>
    ''' A first pass counts unusable entries for the prompt, and a second, backward pass removes
    ''' them. Both passes use the same test, so they must stay identical for the removed count to
    ''' match the one shown.
    ''' </summary>
    Private Sub RemoveUnusableItems(ByVal sender As Object, ByVal e As System.EventArgs) Handles _
    RemoveUnusableMenuItem.Click
        Dim i200 As Integer = 0
        For x As Integer = 0 To AppState.SelectedEntries.Length - 1
            Dim s200 As String = AppState.SelectedEntries(x).Arguments
            Dim s202 As String = AppState.SelectedEntries(x).WorkingFolder
            Dim b200 As Boolean = AppState.SelectedEntries(x).IsRecord
            Dim b202 As Boolean = AppState.SelectedEntries(x).IsStartup
            Dim b204 As Boolean = True
            ' Startup entries always count as usable. Otherwise an entry is unusable if Arguments
            ' names a missing file, or WorkingFolder names a missing directory (IsRecord True) or
            ' missing file (IsRecord False). It is also unusable if Arguments, WorkingFolder,
            ' IconFilePath and Category are all empty.
            If b202 = False Then
                If s200 <> "" Then
                    If System.IO.File.Exists(s200) = False Then
                        b204 = False
                    End If
                End If
                If s202 <> "" Then
                    If b200 = True Then
                        If IO.Directory.Exists(s202) = False Then
                            b204 = False
                        End If
                    Else
                        If IO.File.Exists(s202) = False Then
                            b204 = False
                        End If
                    End If
                End If
                If s200 = "" And s202 = "" Then
                    If AppState.SelectedEntries(x).IconFilePath = "" And AppState.SelectedEntries(x).Category = "" Then
                        b204 = False
                    End If
                End If
            End If
            If b204 = False Then
                i200 += 1
            End If
        Next

        ' With nothing to remove, a notice is shown and the list is untouched.
        If i200 = 0 Then
            showMessageWindow("削除不要", "EXE・ﾌｧｲﾙ・フォルダの見つからない実行不能項目はありません")
            Exit Sub
        End If

        If AppState.ShowMessage("EXE・ﾌｧｲﾙ・フォルダの見つからない実行不能項目" & i200 & "個の項目を一覧から削除しますか", MsgBoxStyle.YesNo) = MsgBoxResult.No Then
            Exit Sub
        End If

        ' This command also stops RefreshTimer, which the unchecked removal leaves running, and
        ' restarts it with the others.
        ListTimer.Enabled = False
        RefreshTimer.Enabled = False
        SelectionTimer.Enabled = False

        Dim i As Integer
        Dim i202 As Integer = AppState.SelectedRow
        ' i200 is reset so it counts the actual removals reported in the closing message.
        i200 = 0
        i = AppState.SelectedEntries.Length - 1
        ' Backward walk with the same shift, bound tracking and selection adjustment as
        ' OnRemoveUncheckedClick.
        For i201 As Integer = AppState.SelectedEntries.Length - 1 To 0 Step -1
            Dim s200 As String = AppState.SelectedEntries(i201).Arguments
            Dim s202 As String = AppState.SelectedEntries(i201).WorkingFolder
            Dim b200 As Boolean = AppState.SelectedEntries(i201).IsRecord
            Dim b202 As Boolean = AppState.SelectedEntries(i201).IsStartup
            Dim b204 As Boolean = True
            If b202 = False Then
                If s200 <> "" Then
                    If System.IO.File.Exists(s200) = False Then
                        b204 = False
                    End If
                End If
                If s202 <> "" Then
                    If b200 = True Then
                        If IO.Directory.Exists(s202) = False Then
                            b204 = False
                        End If
                    Else
                        If IO.File.Exists(s202) = False Then
                            b204 = False
                        End If
                    End If
                End If
                If s200 = "" And s202 = "" Then
                    If AppState.SelectedEntries(i201).IconFilePath = "" And AppState.SelectedEntries(i201).Category = "" Then
                        b204 = False
                    End If
                End If
            End If
            If b204 = False Then
                ListTimer.Enabled = False
                RefreshTimer.Enabled = False
                SelectionTimer.Enabled = False
                For i203 As Integer = i201 To AppState.SelectedEntries.Length - 2
                    AppState.SelectedEntries(i203) = AppState.SelectedEntries(i203 + 1)
                Next
                i = i - 1
                If i201 <= i202 Then
                    i202 = i202 - 1
                End If
                SelectEntry(AppState.SelectedEntries.Length - 1)
                i200 = i200 + 1
            End If
        Next

        ReDim Preserve AppState.SelectedEntries(i)
        If i202 > AppState.SelectedEntries.Length - 1 Then
            i202 = AppState.SelectedEntries.Length - 1
        End If
        ' Removing the selected first entry selects the new first one, as in the unchecked removal.
        If i202 < 0 Then i202 = 0
        AppState.SelectedRow = i202
        DirtyFirstList = True

        SelectEntry(AppState.SelectedRow)
        NeedsRefresh = True
        EntryList.Refresh()
        RefreshSchedule()

        ListTimer.Enabled = True
        RefreshTimer.Enabled = True
        SelectionTimer.Enabled = True
        showMessageWindow("削除", i200 & "個の実行不能項目を削除しました")

    End Sub
    ''' <summary>
    ''' Runs the program named by AppState.FileInfoExeName with the selected entry's Arguments as
    ''' one quoted argument, and only if that file exists; the quotes keep a path with spaces
    ''' together.
    ''' </summary>
    Private Sub LaunchSelectedFile(ByVal sender As Object, ByVal e As System.EventArgs) Handles _
    LaunchFileMenuItem.Click

        Dim s As String = AppState.SelectedEntries(AppState.SelectedRow).Arguments
        If System.IO.File.Exists(s) = False Then Exit Sub

        Shell(AppState.FileInfoExeName & " " & """" & s & """", AppWinStyle.NormalFocus)

    End Sub
    ''' <summary>
    ''' Same as LaunchSelectedFile, but for WorkingFolder, which is accepted when it is either an
    ''' existing file or an existing directory.
    ''' </summary>
    Private Sub LaunchSelectedPath(ByVal sender As Object, ByVal e As System.EventArgs) Handles _
    LaunchPathMenuItem.Click
        Dim s01 As String = AppState.SelectedEntries(AppState.SelectedRow).WorkingFolder

        If System.IO.File.Exists(s01) = False And _
        System.IO.Directory.Exists(s01) = False Then Exit Sub

        Shell(AppState.FileInfoExeName & " " & """" & s01 & """", AppWinStyle.NormalFocus)

    End Sub
    ''' <summary>
    ''' Opens Explorer with /Select, so the file is highlighted in its folder. Nothing happens for
    ''' an empty path, a missing file, or a file inside one fixed folder under Program Files.
    ''' </summary>
    Private Sub ShowSelectedInExplorer(ByVal sender As Object, ByVal e As System.EventArgs) Handles _
    ShowFileMenuItem.Click
        Dim s As String = AppState.SelectedEntries(AppState.SelectedRow).Arguments

        If s = "" Then Exit Sub
        Dim s04 As String = System.IO.Path.GetDirectoryName(s)
        Dim s05 As String = Environment.GetFolderPath(Environment.SpecialFolder.ProgramFiles) & "\Galrero\DragDrop機能拡張ランチャ\DragDrop用"

        If s04 = s05 Then
            Exit Sub
        End If

        If System.IO.File.Exists(s) Then
            System.Diagnostics.Process.Start("Explorer.exe", "/Select," + s)
        End If

    End Sub
    ''' <summary>
    ''' A WorkingFolder that is a directory opens directly in Explorer. Otherwise the file is
    ''' highlighted with /Select, unless its parent is one of two fixed folders under Program Files.
    ''' </summary>
    Private Sub OpenSelectedLocation(ByVal sender As Object, ByVal e As System.EventArgs) Handles _
    OpenLocationMenuItem.Click

        Dim s06 As String = AppState.SelectedEntries(AppState.SelectedRow).WorkingFolder
        If s06 = "" Then Exit Sub
        ' The parent folder is taken before the directory test but is only used on the file
        ' branch.
        Dim s07 As String = System.IO.Path.GetDirectoryName(s06)

        If System.IO.Directory.Exists(s06) Then
            System.Diagnostics.Process.Start("Explorer.exe", s06)
            Exit Sub
        End If

        Dim s05 As String = Environment.GetFolderPath(Environment.SpecialFolder.ProgramFiles) & "\Galrero\DragDrop機能拡張ランチャ\DragDrop用"

        If s07 = s05 Then
            Exit Sub
        End If

        s05 = Environment.GetFolderPath(Environment.SpecialFolder.ProgramFiles) & "\Galrero\DragDrop機能拡張ランチャ\説明書"

        If s07 = s05 Then
            Exit Sub
        End If

        If System.IO.File.Exists(s06) Then
            System.Diagnostics.Process.Start("Explorer.exe", "/Select," + s06)
        End If

    End Sub
    ''' <summary>
    ''' After confirmation, clears IsDefault on every entry, which is the check mark
    ''' OnRemoveUncheckedClick tests; no entry is removed and the array keeps its size.
    ''' </summary>
    Private Sub UncheckAllItems(ByVal sender As Object, ByVal e As System.EventArgs)
        If AppState.ShowMessage("全項目のチェックを外しますか", MsgBoxStyle.YesNo) = MsgBoxResult.No Then
            Exit Sub
        End If

        For i As Integer = 0 To AppState.SelectedEntries.Length - 1
            AppState.SelectedEntries(i).IsDefault = False
        Next
        EntryList.Refresh()
        RefreshSchedule()
    End Sub

#End Region

End Class

' Fills the item context menu and the option context menu on the main form, and handles the
' commands that add, remove and scroll to option rules. The item menu reads the entry at
' AppState.DragStartX in AlternateMenuItems and checks the file system to decide what can be
' opened, inspected or removed. The option handlers read and change AppState.ScheduleRules, with
' AppState.SnapX as the current rule. After each add or remove they set DirtyTimeList and run the
' same refresh calls (RefreshEntries2, SkipToNext, CheckDuplicateNames, ResolveReferences,
' ResumePlayback, RefreshSchedule). IsMenuShown is set when the option menu opens and cleared when
' it closes, and LastLoadTime, stamped on ThirdTextBox focus, holds off refocusing for ten
' seconds.
Option Strict Off
Option Explicit On

Imports System.ComponentModel
Imports System.IO
Imports VB = Microsoft.VisualBasic

Partial Public Class MainForm2
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs before the item menu appears and sets every caption for the entry at index DragStartX.
    ''' The entry's Title is used as the file-system path (fpop) and its Path as the display label
    ''' (tpop). The Path field is read again at the end for the removal rules.
    ''' </summary>
    Private Sub OnContextMenuOpening(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ItemContextMenu.Opening
        Dim tsp As String
        Dim fpop As String
        Dim tpop As String
        ' conms is a double-quote character that wraps names inside captions.
        Dim conms As String = Chr(34)

        Dim nk As Integer
        nk = AppState.DragStartX
        fpop = AppState.AlternateMenuItems(nk).Title
        ' When FullPath is empty, tsp stays Nothing, and none of the install-folder comparisons
        ' below match. A path with characters illegal in paths is then handled as an empty one.
        If fpop <> "" Then
            Try
                tsp = Path.GetDirectoryName(fpop)
            Catch ex As Exception
                fpop = ""
            End Try
        End If
        Dim owdur As Boolean = False
        ' IsItemLoading is set here and is not cleared anywhere in this method.
        IsItemLoading = True
        tpop = AppState.AlternateMenuItems(nk).Path
        ' Labels longer than 15 characters keep their first 15 characters plus a full-width tilde,
        ' so a 20-character label shows as 16 characters.
        If Len(tpop) > 15 Then
            tpop = Mid(tpop, 1, 15) & "～"
        End If
        If AppState.AlternateMenuItems(nk).Title = Application.StartupPath Then
            tpop = "起動時刻管理フォルダ"
        End If
        MenuItem172.Text = tpop

        ' MenuItem19's caption depends on whether the path is a file, a folder or neither, and the
        ' item is disabled when nothing exists at the path.
        If File.Exists(fpop) Then
            Me.MenuItem19.Text = "ファイル単体で開く"
            Me.MenuItem19.Enabled = True
        ElseIf Directory.Exists(fpop) Then
            Me.MenuItem19.Text = "フォルダ単体で開く"
            Me.MenuItem19.Enabled = True
        Else
            Me.MenuItem19.Text = "オブジェクト見つからず"
            Me.MenuItem19.Enabled = False
        End If

        ' These defaults are reset on every opening so captions from the previously clicked item
        ' do not carry over. MenuItem232 stays hidden unless the missing-object branch shows it.
        PopupItem09.Text = "ファイルの詳細情報"
        RemoveFromListMenuItem.Text = "FILEを一覧から削除"
        PopupItem08.Text = "格納フォルダを開く"
        MenuItem232.Visible = False

        ' For a folder, tsp becomes the folder itself rather than its parent, so the
        ' install-folder checks further down compare the folder. owdur records the folder case for
        ' the captions set later.
        If Directory.Exists(fpop) Then
            PopupItem08.Enabled = True
            PopupItem09.Enabled = True
            PopupItem09.Text = conms & tpop & " フォルダ" & conms & " の詳細情報"
            ' When the label already ends with the four-character folder word, it is not added a
            ' second time.
            If VB.Len(tpop) >= 4 Then
                If VB.Right(tpop, 4) = "フォルダ" Then
                    PopupItem09.Text = conms & tpop & conms & " の詳細情報"
                End If
            End If
            tsp = fpop
            PopupItem08.Text = "フォルダを開く"
            owdur = True
            Dim dto As DateTime = File.GetLastWriteTime(fpop)
            ' The date is formatted as year/MM/dd by prefixing "00" and keeping the right two
            ' characters, so month 3 gives "003" and then "03".
            MenuItem33.Text = "更新日時　　" & dto.Year & "/" & VB.Right("00" & dto.Month, 2) & "/" & VB.Right("00" & dto.Day, 2)
            MenuItem31.Text = Path.GetFileName(fpop)
            MenuItem32.Text = "格納場所　　" & GetFolderLocationName(fpop)
        ElseIf File.Exists(fpop) Then
            owdur = False
            PopupItem08.Enabled = True
            PopupItem08.Text = "フォルダを開く"
            PopupItem09.Enabled = True
            ' In the file case, the entry's Caption is appended to the label in the quoted name.
            PopupItem09.Text = conms & tpop & AppState.AlternateMenuItems(nk).Caption & conms & " の詳細情報"
            Dim dto As DateTime = File.GetLastWriteTime(fpop)
            MenuItem33.Text = "更新日時　　" & dto.Year & "/" & VB.Right("00" & dto.Month, 2) & "/" & VB.Right("00" & dto.Day, 2)
            MenuItem31.Text = Path.GetFileName(fpop)
            MenuItem32.Text = "格納場所　　" & GetFolderLocationName(fpop)
        Else
            ' When the object is missing, the parent folder is shown as the location and the date
            ' is shown as not checkable. The open-folder item stays usable only if that parent
            ' still exists.
            PopupItem09.Enabled = True
            Dim srdr As String
            ' Path.GetDirectoryName throws on an empty path. The empty fallback makes
            ' Directory.Exists false, so the open-folder item is disabled.
            Try
                srdr = Path.GetDirectoryName(fpop)
            Catch ex As Exception
                srdr = ""
            End Try
            Dim exmo As Boolean = False
            If Directory.Exists(srdr) Then
                exmo = True
            End If
            PopupItem08.Enabled = exmo
            PopupItem08.Text = "格納フォルダ見つからず"
            PopupItem09.Text = conms & tpop & AppState.AlternateMenuItems(nk).Caption & conms & " の詳細情報"
            MenuItem33.Text = "更新日時　　調査不能"
            MenuItem31.Text = Path.GetFileName(fpop)
            MenuItem32.Text = "格納場所　　" & srdr

            ' An empty file name is shown as the placeholder word instead of a blank item.
            If MenuItem31.Text = "" Then MenuItem31.Text = "なし"

            Dim lcpash As String
            lcpash = fpop
            Dim ktyp As String
            ktyp = ""

            ' The path is lowercased and split into its name, its extension, its parent folder and
            ' its grandparent's name. With "c:\x\debug\a\b.txt", mext is ".txt" and foln2 is
            ' "debug", so the file-repair caption is shown. A path with no extension gets the
            ' folder-repair caption when the parent folder, the grandparent folder or the name
            ' itself matches one of the two folder names.
            If lcpash <> "" Then
                lcpash = lcpash.ToLower
                Dim mbase As String = Path.GetFileName(lcpash)
                Dim mext As String = Path.GetExtension(lcpash)
                Dim fold1 As String = Path.GetDirectoryName(lcpash)
                Dim foldn1 As String = Path.GetFileName(fold1)
                Dim fold2 As String = Path.GetDirectoryName(fold1)
                Dim foln2 As String = Path.GetFileName(fold2)
                Dim fext1 As String = Path.GetExtension(fold1)
                If mext <> "" And
                    (foln2 = "debug" Or foln2 = "起動時刻管理") Then
                    MenuItem232.Visible = True
                    MenuItem232.Text = "ファイルの修正"

                ElseIf mext = "" And
                        (foldn1 = "debug" Or foldn1 = "起動時刻管理") Then
                    MenuItem232.Visible = True
                    MenuItem232.Text = "フォルダの修正"

                ElseIf mext = "" And
                    (foln2 = "debug" Or foln2 = "起動時刻管理") Then
                    MenuItem232.Visible = True
                    MenuItem232.Text = "フォルダの修正"

                ElseIf mext = "" And
                    (mbase = "debug" Or mbase = "起動時刻管理") Then
                    MenuItem232.Visible = True
                    MenuItem232.Text = "フォルダの修正"

                End If
            End If
        End If

        ' MenuItem34 is shown only when the path exists as a file or a folder. It is enabled only
        ' when the FileInfoExeName executable exists, and the details item is also disabled
        ' without that executable.
        Dim defo As Boolean = File.Exists(fpop)
        If defo = False Then
            defo = Directory.Exists(fpop)
        End If
        MenuItem34.Visible = defo
        MenuItem34.Enabled = File.Exists(AppState.FileInfoExeName)
        If Not File.Exists(AppState.FileInfoExeName) Then PopupItem09.Enabled = False

        ' A folder label gets the folder suffix unless it already ends with it. The "1111" prefix
        ' lets Right(…, 4) work on short labels: "ab" becomes "1111ab" and then "11ab", which
        ' never equals the suffix.
        If owdur = True Then
            Dim dempbbo As String = tpop
            If VB.Right("1111" & tpop, 4) <> "フォルダ" Then
                dempbbo = dempbbo & "フォルダ"
            End If
            MenuItem172.Text = dempbbo
            RemoveFromListMenuItem.Text = conms & dempbbo & conms & " を一覧から削除"
        Else
            RemoveFromListMenuItem.Text = conms & tpop & AppState.AlternateMenuItems(nk).Caption & conms & " を一覧から削除"
            MenuItem172.Text = tpop & AppState.AlternateMenuItems(nk).Caption
        End If
        ' Removal is enabled here when the entry is neither enabled nor checked. The time-item
        ' section below can still disable it.
        If AppState.AlternateMenuItems(nk).IsEnabled = False AndAlso AppState.AlternateMenuItems(nk).IsChecked = False Then RemoveFromListMenuItem.Enabled = True
        Dim checked1, unchecked1, total1, checked2, unchecked2, total2 As Integer
        ' CountLinkedEntries fills the six counters by reference, and only the second group of
        ' three is shown in the usage caption.
        AppState.TimerInstance.CountLinkedEntries(-1, AppState.DragStartX, checked1, unchecked1, total1, checked2, unchecked2, total2)
        MenuItem59.Text = "使用回数　　☑ " &
            checked2 & " / □ " &
            unchecked2 & " / 全 " &
            total2

        Dim remm As String = ""

        ' The open-folder item is disabled when the containing folder is one of the application's
        ' install folders under Program Files, checked both as given and with " (x86)" appended to
        ' that path. An empty path leaves tsp as Nothing, so none of these comparisons match.
        remm = System.Environment.GetFolderPath(Environment.SpecialFolder.ProgramFiles) & "\Galrero\DragDrop機能拡張ランチャ\DragDrop用"
        If tsp = remm Then PopupItem08.Enabled = False
        remm = System.Environment.GetFolderPath(Environment.SpecialFolder.ProgramFiles) & " (x86)\Galrero\DragDrop機能拡張ランチャ\DragDrop用"
        If tsp = remm Then PopupItem08.Enabled = False
        remm = System.Environment.GetFolderPath(Environment.SpecialFolder.ProgramFiles) & "\Galrero\DragDrop機能拡張ランチャ"
        If tsp = remm Then PopupItem08.Enabled = False
        remm = System.Environment.GetFolderPath(Environment.SpecialFolder.ProgramFiles) & " (x86)\Galrero\DragDrop機能拡張ランチャ"
        If tsp = remm Then PopupItem08.Enabled = False
        remm = System.Environment.GetFolderPath(Environment.SpecialFolder.ProgramFiles) & "\Galrero\DragDrop機能拡張ランチャ\説明書"
        If tsp = remm Then PopupItem08.Enabled = False
        remm = System.Environment.GetFolderPath(Environment.SpecialFolder.ProgramFiles) & " (x86)\Galrero\DragDrop機能拡張ランチャ\説明書"
        If tsp = remm Then PopupItem08.Enabled = False


        '時刻項目に関する事
        fpop = AppState.AlternateMenuItems(nk).Path
        ' An entry with an empty label, the placeholder label, the checked flag or the enabled
        ' flag jumps to p10. Any other entry can be removed and both explanation items are hidden,
        ' so the method returns early.
        If fpop = "" Then GoTo p10
        If fpop = "なし" Then GoTo p10
        If AppState.AlternateMenuItems(nk).IsChecked = True Then GoTo p10
        If AppState.AlternateMenuItems(nk).IsEnabled = True Then GoTo p10
        RemoveFromListMenuItem.Enabled = True
        MenuItem05.Visible = False
        MenuItem06.Visible = False

        Return
p10:
        ' At p10, removal is disabled. MenuItem05 gives the reason, and the checked flag takes
        ' priority over the enabled flag. MenuItem06 says that a file or a folder cannot be
        ' removed. Both items are hidden for the placeholder label, and MenuItem05 is also hidden
        ' when neither flag is set.
        RemoveFromListMenuItem.Enabled = False
        If AppState.AlternateMenuItems(nk).IsChecked = True Then
            MenuItem05.Text = "重要ファイルなので"
        ElseIf AppState.AlternateMenuItems(nk).IsEnabled = True Then
            MenuItem05.Text = "時刻登録から消去しないと"
        End If
        If owdur Then
            MenuItem06.Text = "フォルダは一覧から削除できず"
        Else
            MenuItem06.Text = "ファイルは一覧から削除できず"
        End If
        MenuItem05.Visible = AppState.AlternateMenuItems(nk).IsChecked Or AppState.AlternateMenuItems(nk).IsEnabled
        MenuItem06.Visible = True
        If fpop = "なし" Then
            MenuItem05.Visible = False
            MenuItem06.Visible = False
        End If
    End Sub
    ''' <summary>
    ''' Clears the IsMenuShown flag that RefreshOptionDetails sets when the option menu opens.
    ''' </summary>
    Private Sub OnOptionMenuClosing(sender As System.Object, e As System.Windows.Forms.ToolStripDropDownClosingEventArgs) Handles OptionContextMenu.Closing
        IsMenuShown = False
    End Sub
    ''' <summary>
    ''' After the option menu opens, it is moved 5 pixels right and down. If the cursor is then to
    ''' the right of and below the menu's top-left corner, the cursor is moved to 10 pixels above
    ''' the menu's top edge, at the same X. The "* 0" terms are zero, so only the menu's own screen
    ''' coordinates are compared.
    ''' </summary>
    Private Sub NudgeCursorToMenu(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OptionContextMenu.Opened
        Dim exmou As Point
        Dim hm_yoko As Integer
        Dim hm_tate As Integer

        OptionContextMenu.Left = OptionContextMenu.Left + 5
        OptionContextMenu.Top = OptionContextMenu.Top + 5
        exmou = System.Windows.Forms.Cursor.Position

        hm_tate = Me.Top * 0 + OptionContextMenu.Top

        hm_yoko = Me.Left * 0 + OptionContextMenu.Left
        If exmou.X > hm_yoko Then
            If exmou.Y > hm_tate Then
                Dim schipoer As New Point(exmou.X, hm_tate - 10)
                System.Windows.Forms.Cursor.Position = schipoer
            End If
        End If
    End Sub

    ''' <summary>
    ''' Fills the option menu from ScheduleRules(SnapX). IsActive picks one of two prefix words, and
    ''' the rule's Value is appended to it.
    ''' </summary>
    Private Sub RefreshOptionDetails(sender As System.Object, e As System.ComponentModel.CancelEventArgs) Handles OptionContextMenu.Opening
        Dim th As String
        Dim fh As Boolean
        Dim nk As Integer
        nk = AppState.SnapX
        th = AppState.ScheduleRules(nk).Name
        fh = AppState.ScheduleRules(nk).IsActive
        OptionTextBox.Text = th
        RemoveOptionMenuItem.Enabled = True
        Dim mnem As String = "前"
        If fh = False Then mnem = "後"
        mnem = mnem & " " & AppState.ScheduleRules(nk).Value
        ' The test uses >= 20, so a text of exactly 20 characters also gets the tilde added.
        If Len(mnem) >= 20 Then
            mnem = Mid(mnem, 1, 20) & "～"
        End If
        MenuItem182.Text = mnem
        IsMenuShown = True
        If AppState.ScheduleRules(nk).IsRequired = True Then RemoveOptionMenuItem.Enabled = False
        ' Both branches below overwrite this Limit caption, so it is never the text that is
        ' displayed.
        MenuItem60.Text = "時間項目での使用回数 " & AppState.ScheduleRules(nk).Limit
        Dim checked1, unchecked1, total1, checked2, unchecked2, total2 As Integer
        ' The counts are filled by reference. An active rule shows the first group of three and an
        ' inactive rule shows the second.
        AppState.TimerInstance.CountLinkedCommands(AppState.SnapX, AppState.SnapX, checked1, unchecked1, total1, checked2, unchecked2, total2)
        If fh Then
            MenuItem60.Text = "使用回数　　☑ " & checked1 & " / □ " &
                                    unchecked1 & " / 全 " &
                                    total1

        Else
            MenuItem60.Text = "使用回数　　☑ " & checked2 & " / □ " &
                                    unchecked2 & " / 全 " &
                                    total2

        End If
        ' An empty or placeholder name disables removal and hides both label items.
        If th = "" Or th = "なし" Then
            RemoveOptionMenuItem.Enabled = False
            MenuItem142.Visible = False
            MenuItem132.Visible = False
        Else
            MenuItem142.Visible = True
            MenuItem132.Visible = True
            SearchTextBox.ForeColor = Color.Gray
        End If

        ' An active rule named "/select," can never be removed.
        If th = "/select," And fh = True Then RemoveOptionMenuItem.Enabled = False

        OptionTextBox.Text = AppState.ScheduleRules(nk).Name

        ' The explanation items are shown only when removal has been disabled by one of the checks
        ' above.
        If RemoveOptionMenuItem.Enabled = True Then
            MenuItem07.Visible = False
            MenuItem08.Visible = False
        Else
            ' IsRepeat is checked before IsRequired. If neither is set, MenuItem07 is hidden.
            If AppState.ScheduleRules(nk).IsRepeat = True Then
                MenuItem07.Text = "重要オプションなので"
            ElseIf AppState.ScheduleRules(nk).IsRequired = True Then
                MenuItem07.Text = "時刻登録から消去しないと"
            End If
            MenuItem07.Visible = AppState.ScheduleRules(nk).IsRepeat Or AppState.ScheduleRules(nk).IsRequired
            MenuItem08.Visible = True
        End If

        Dim lab1 As String
        lab1 = AppState.ScheduleRules(nk).Comment
        If lab1 = "" Then
            MenuItem132.Text = "ラベルはまだ付加なし"
            SearchTextBox.Text = ""
        Else
            Dim imbc As String = ""
            ' When duplicate names exist, the 1-based index is appended to the label, so SnapX 2
            ' shows " 3".
            If HasDuplicateNames = True Then imbc = " " & AppState.SnapX + 1
            MenuItem132.Text = "ラベル * " & lab1 & imbc
            SearchTextBox.Text = lab1
        End If
    End Sub
    ''' <summary>
    ''' Asks for confirmation and then removes the current rule. Both timers are stopped during the
    ''' removal so their ticks do not run while the array shrinks, and they are restarted
    ''' afterwards.
    ''' </summary>
    Private Sub OnRemoveOptionClick(sender As System.Object, e As System.EventArgs) Handles RemoveOptionMenuItem.Click
        'オプション削除
        Dim th2q As String
        Dim nk As Integer
        nk = AppState.SnapX
        th2q = AppState.ScheduleRules(nk).Name
        If th2q = "" Then Return
        If th2q = "なし" Then Return
        Dim respp As MsgBoxResult = AppState.ShowMessage("「" & th2q & "」をオプション一覧から削除しますか", MsgBoxStyle.YesNo)
        If respp = MsgBoxResult.No Then Return
        RedrawTimer.Enabled = False
        PollTimer.Enabled = False
        RemoveOptionAt(nk)
        ThirdTabPage.Refresh()
        RedrawTimer.Enabled = True
        PollTimer.Enabled = True
    End Sub
    ''' <summary>
    ''' The argument is used as an array index. Every later rule is shifted down by one and the
    ''' array is shortened by one. With five rules and an index of 1, rules 2, 3 and 4 move to 1, 2
    ''' and 3, and the array is resized to 0..3.
    ''' </summary>
    Private Sub RemoveOptionAt(ByVal inadse As Object)
        'オプション削除
        Dim th2w As String
        Dim ty As Boolean
        Dim okum As Integer
        th2w = AppState.ScheduleRules(inadse).Name
        ty = AppState.ScheduleRules(inadse).IsActive
        If th2w = "" Then Return
        If th2w = "なし" Then Return
        'bの使用状況数
        Dim tk As Boolean = False
        Dim dd As Integer
        For dd = 0 To AppState.SelectedEntries.Length - 1
            With AppState.SelectedEntries(dd)
                If ty = True Then
                    If .IconFilePath = th2w Then tk = True
                Else
                    If .Category = th2w Then tk = True
                End If
            End With
        Next
        If tk = True Then
            dd = 0
        End If
        For okum = inadse To AppState.ScheduleRules.Length - 1 - 1
            AppState.ScheduleRules(okum) = AppState.ScheduleRules(okum + 1)
        Next

        okum = AppState.ScheduleRules.Length - 1
        ReDim Preserve AppState.ScheduleRules(okum - 1)
        ' SnapX is clamped so it still points inside the shortened array.
        If AppState.SnapX >= AppState.ScheduleRules.Length - 1 Then AppState.SnapX = AppState.ScheduleRules.Length - 1
        ' The read counters are reset before references are resolved, and ResolveReferences runs
        ' again after the refresh calls.
        AppState.ReadCount = 1
        AppState.ReadyCount = 0
        ResolveReferences()
        DirtyTimeList = True
        CheckDuplicateNames()
        RefreshEntries2()
        SkipToNext()
        ResolveReferences()
        TimelinePanel.Refresh()
        ResumePlayback()
        RefreshSchedule()
    End Sub
    Private Sub OnSpareEventOne(sender As System.Object, e As System.EventArgs)
    End Sub

    Private Sub OnSpareEventTwo(sender As System.Object, e As System.EventArgs)
    End Sub

    ''' <summary>
    ''' Appends a new active rule named after OptionTextBox. A rule is refused when an active rule
    ''' with the same name already exists, and ShowNotice(1) is shown. The same name can still exist
    ''' once as an inactive rule.
    ''' </summary>
    Private Sub AddBeforeOption(sender As System.Object, e As System.EventArgs)
        'オプション追加
        Dim plies As Boolean
        Dim soda As Integer
        Dim ma As String
        ' RefreshIntervalMs is used here as a size cap. With a value of 100, adding is refused
        ' once the array has 102 elements.
        If AppState.ScheduleRules.Length - 1 > AppState.RefreshIntervalMs Then
            Return
        End If
        ma = OptionTextBox.Text
        plies = False
        For soda = 0 To AppState.ScheduleRules.Length - 1
            Dim tm1 As String
            tm1 = AppState.ScheduleRules(soda).Name
            If ma = tm1 AndAlso AppState.ScheduleRules(soda).IsActive = True Then
                plies = True
            End If
        Next

        If plies = True Then
            ShowNotice(1)
            Return
        End If

        soda = AppState.ScheduleRules.Length - 1
        ' ReDim Preserve grows the array by one element, and only the new last element's Name and
        ' IsActive are set.
        ReDim Preserve AppState.ScheduleRules(soda + 1)
        soda = soda + 1

        AppState.ScheduleRules(soda).Name = ma
        AppState.ScheduleRules(soda).IsActive = True

        DirtyTimeList = True
        RefreshEntries2()
        SkipToNext()
        CheckDuplicateNames()
        ResolveReferences()
        ScrollToOption(ma, True)
        TimelinePanel.Refresh()
        ThirdTabPage.Refresh()
        ResumePlayback()
        RefreshSchedule()
    End Sub
    ''' <summary>
    ''' Does the same as AddBeforeOption, but for an inactive rule, and refuses a name that an
    ''' inactive rule already uses.
    ''' </summary>
    Private Sub AddAfterOption(sender As System.Object, e As System.EventArgs)
        'オプション追加
        Dim plies As Boolean
        Dim soda As Integer
        Dim ma As String
        If AppState.ScheduleRules.Length - 1 > AppState.RefreshIntervalMs Then
            Return
        End If
        ma = OptionTextBox.Text
        plies = False
        For soda = 0 To AppState.ScheduleRules.Length - 1
            Dim tm1 As String
            tm1 = AppState.ScheduleRules(soda).Name
            If ma = tm1 AndAlso AppState.ScheduleRules(soda).IsActive = False Then
                plies = True
            End If
        Next

        If plies = True Then
            ShowNotice(1)
            Return
        End If

        soda = AppState.ScheduleRules.Length - 1
        ReDim Preserve AppState.ScheduleRules(soda + 1)
        soda = soda + 1

        AppState.ScheduleRules(soda).Name = ma
        AppState.ScheduleRules(soda).IsActive = False

        DirtyTimeList = True
        RefreshEntries2()
        SkipToNext()
        CheckDuplicateNames()
        ResolveReferences()

        ScrollToOption(ma, False)
        TimelinePanel.Refresh()
        ThirdTabPage.Refresh()

        ResumePlayback()
        RefreshSchedule()
    End Sub
    ''' <summary>
    ''' Selects the first rule that matches the name and flag, or rule 0 if none matches, and then
    ''' animates SnapY towards SnapX * PenWidth. The whole method is skipped if it ran less than a
    ''' second ago.
    ''' </summary>
    Public Sub ScrollToOption(ByVal bina As String, ByVal ty As Boolean)
        'オプション選択移動
        Dim tmcnt As Integer
        Dim mesn As Integer
        Dim nowp As Integer
        Dim sa As Integer
        Dim iremmo As Integer
        Dim plus As Integer
        Dim ppp As DateTime

        ppp = Now
        ppp = DateAdd(DateInterval.Second, -1, ppp)
        If _lastRefreshTime > ppp Then Exit Sub

        mesn = 0
        Dim va As Integer
        For va = 0 To AppState.ScheduleRules.Length - 1
            If AppState.ScheduleRules(va).IsActive = ty AndAlso AppState.ScheduleRules(va).Name = bina Then
                mesn = va
                ' Setting va beyond the loop bound ends the search at the first match.
                va = 10000
            End If
        Next
        AppState.SnapX = mesn

        tmcnt = AppState.SnapX * AppState.PenWidth
        nowp = AppState.SnapY
        sa = Math.Abs(nowp - tmcnt)
        ' The refresh interval grows with distance. With PenWidth 20, a distance of 30 gives 1, so
        ' every step redraws. A distance of 100 gives 100/20/3 ≈ 1.67, rounded to 2. A distance of
        ' 400 gives 10. The smallest result of either formula still rounds to at least 1.
        If sa < AppState.PenWidth * 2 Then
            iremmo = 1
        ElseIf sa < AppState.PenWidth * 10 Then
            iremmo = sa / AppState.PenWidth / 3
        Else
            iremmo = sa / AppState.PenWidth / 2
        End If


        If AppState.SnapY <= tmcnt Then
            plus = 1
        Else
            plus = -1
        End If

        RedrawTimer.Enabled = False
        Dim soda As Integer
        ' SnapY moves one unit at a time towards the target, including the target itself.
        ' RedrawTimer is paused during the animation, and a final refresh draws the end position.
        For soda = nowp To tmcnt Step plus
            AppState.SnapY = soda
            If soda Mod iremmo = 0 Then TimelinePanel.Refresh()

        Next
        TimelinePanel.Refresh()
        AppState.ScrollStep = 0
        _lastRefreshTime = Now
        RedrawTimer.Enabled = True
    End Sub
    ''' <summary>
    ''' With fewer than two rules, or when the array access throws, nothing is changed. Otherwise
    ''' both add items are enabled and the text is blue. Then each rule with the same name disables
    ''' the add item for its own flag and turns the text gray, matching the duplicate checks in
    ''' AddBeforeOption and AddAfterOption.
    ''' </summary>
    Private Sub UpdateMoveButtons(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim th As String
        Try
            If AppState.ScheduleRules.Length <= 1 Then
                GoTo der
            End If
        Catch ex As System.Exception
            GoTo der
        End Try

        th = OptionTextBox.Text
        AddAfterMenuItem.Enabled = True
        AddBeforeMenuItem.Enabled = True
        OptionTextBox.ForeColor = Color.Blue
        Dim so As Integer
        For so = 0 To AppState.ScheduleRules.Length - 1
            Dim th1 As String
            th1 = AppState.ScheduleRules(so).Name
            If th = th1 Then
                If AppState.ScheduleRules(so).IsActive = True Then
                    AddBeforeMenuItem.Enabled = False
                    OptionTextBox.ForeColor = Color.Gray
                Else
                    AddAfterMenuItem.Enabled = False
                    OptionTextBox.ForeColor = Color.Gray
                End If
            End If
        Next
der:
        Return
    End Sub

    ''' <summary>
    ''' Compares the label text with the Comment of every rule whose IsActive matches the current
    ''' rule's. A match on the current rule turns the text gray and disables MenuItem152, and a
    ''' match on another rule turns it red. The loop does not stop, so the last match sets the final
    ''' color.
    ''' </summary>
    Private Sub UpdateLabelColors(sender As System.Object, e As System.EventArgs) Handles SearchTextBox.TextChanged
        Dim th As String
        Dim th2q As Boolean
        Dim fuert As Exception
        Try
            If AppState.ScheduleRules.Length <= 1 Then
                GoTo der
            End If
        Catch ex As System.Exception
            fuert = ex
            GoTo der
        End Try

        th = SearchTextBox.Text
        th2q = AppState.ScheduleRules(AppState.SnapX).IsActive
        SearchTextBox.ForeColor = Color.Blue
        MenuItem152.Enabled = True
        Dim so As Integer
        For so = 0 To AppState.ScheduleRules.Length - 1
            Dim th1 As String
            th1 = AppState.ScheduleRules(so).Comment
            If th = th1 Then
                If AppState.ScheduleRules(so).IsActive = True Then
                    If th2q Then
                        If AppState.SnapX = so Then
                            MenuItem152.Enabled = False
                            SearchTextBox.ForeColor = Color.Gray
                        Else
                            SearchTextBox.ForeColor = Color.Red
                        End If
                    End If
                Else
                    If th2q Then
                    Else
                        If AppState.SnapX = so Then
                            MenuItem152.Enabled = False
                            SearchTextBox.ForeColor = Color.Gray
                        Else
                            SearchTextBox.ForeColor = Color.Red
                        End If
                    End If
                End If
            End If
        Next
der:
    End Sub
    ''' <summary>
    ''' Cycles SampleCount through 0, 1, 2 and 3, then rebuilds and applies the sort order before
    ''' redrawing.
    ''' </summary>
    Private Sub RotateDisplayMode(sender As System.Object, e As System.EventArgs)
        AppState.SampleCount = (AppState.SampleCount + 1) Mod 4
        AppState.TimerInstance.RebuildSortOrder()
        AppState.TimerInstance.ApplySortMode()
        EntryPictureBox.Refresh()
    End Sub

    ''' <summary>
    ''' Stamps LastLoadTime, which IsOptionTabActive uses to decide whether the text box may take
    ''' focus again.
    ''' </summary>
    Private Sub MarkUserActivity(sender As Object, e As System.EventArgs) Handles ThirdTextBox.GotFocus
        AppState.ColumnSpacing = 1
        AppState.LastLoadTime = Now
    End Sub
    Private Sub OnIdleTick(sender As Object, e As System.EventArgs) Handles ThirdTextBox.LostFocus

        If _isPendingRefresh = False Then Return
        If _isClosing = True Then Return
        Dim r As Integer = 0
    End Sub
    ''' <summary>
    ''' Returns True whenever the selected tab differs from TabPage2, compared by ToString. On
    ''' TabPage2 it returns False within 10 seconds of LastLoadTime in either direction, so a focus
    ''' 4 seconds ago gives False.
    ''' </summary>
    Private Function IsOptionTabActive() As Boolean
        If MainTabControl.SelectedTab.ToString <> TabPage2.ToString Then Return True
        Dim acl As Long
        acl = Math.Abs(DateDiff(DateInterval.Second, AppState.LastLoadTime, Now))

        If acl <= 10 Then Return False

        Return True
    End Function
    ''' <summary>
    ''' Hovering gives ThirdTextBox focus only when IsOptionTabActive allows it. That focus restamps
    ''' LastLoadTime, so on TabPage2 another hover within ten seconds does not refocus.
    ''' </summary>
    Private Sub FocusListOnTabShown(sender As Object, e As System.EventArgs) Handles ThirdTextBox.MouseEnter
        Dim result As Boolean
        result = IsOptionTabActive()
        If result = False Then Return
        ThirdTextBox.Focus()
    End Sub
End Class

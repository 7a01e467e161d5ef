' Handles the executable list's context menu and the adding and removing of entries in
' AppState.MenuItems. RegisterExecutable appends a path, sorts the list, selects the new entry and
' scrolls to it. RemoveSelectedEntry shifts later entries down and shrinks the array.
' PrepareMenuDetails fills the menu's labels for the entry at AppState.ClickCount before the menu
' shows. Every handler reads the selected entry through AppState.ClickCount, so it must stay a
' valid index into MenuItems. Removal clamps it, and registration sets it to the new entry's
' position after sorting. Option Strict Off lets RegisterExecutable's Object argument be used
' directly as a string.
Option Strict Off
Option Explicit On
Partial Public Class MainForm2
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Set to True in RegisterExecutable just before SortExecutables runs.
    ''' </summary>
    Dim _newEntryAdded As Boolean


    ''' <summary>
    ''' Removes the entry at ClickCount only after the user answers Yes. Entries with an empty Path,
    ''' the "なし" Path or the explorer Path are never removed, and neither is the FileInfoExeName
    ''' program.
    ''' </summary>
    Private Sub RemoveSelectedEntry(ByVal sender As Object, ByVal e As System.EventArgs) Handles RemoveEntryMenuItem.Click
        Dim i As Integer = AppState.ClickCount

        Dim nE As String = AppState.MenuItems(i).Path
        If nE = "" Then Exit Sub
        If nE = "なし" Then Exit Sub
        If nE.ToLower = "explorer" Then Exit Sub

        Dim nFullPath As String = AppState.MenuItems(i).Title.ToLower
        ' Title is compared lower-cased, so the check ignores case.
        If nFullPath = AppState.FileInfoExeName.ToLower Then Exit Sub

        Dim rRes As MsgBoxResult = AppState.ShowMessage("「" & nE & "」をEXE一覧から削除しますか", MsgBoxStyle.YesNo)
        If rRes = MsgBoxResult.No Then Exit Sub

        ' Both buttons stay disabled while the array is being rewritten and the views are
        ' refreshed.
        ListScrollButton.Enabled = False
        ListEditButton.Enabled = False

        Dim temp As Integer
        ' Shifts each later entry down one slot, overwriting slot i. With 5 entries and i = 1,
        ' slots 1 to 3 take the values of slots 2 to 4, and slot 4 is left as a copy.
        For j As Integer = i To AppState.MenuItems.Length - 1 - 1
            AppState.MenuItems(j) = AppState.MenuItems(j + 1)
        Next j

        temp = AppState.MenuItems.Length - 1
        ' With 5 entries, temp is 4 and the ReDim keeps indices 0 to 3, which drops the copied
        ' last slot.
        ReDim Preserve AppState.MenuItems(temp - 1)
        ' If ClickCount is at or past the new last index, it moves to that index. For example,
        ' removing the last of 5 entries turns ClickCount 4 into 3. Otherwise ClickCount is
        ' unchanged and now points at the entry that followed the removed one.
        If AppState.ClickCount >= AppState.MenuItems.Length - 1 Then
            AppState.ClickCount = AppState.MenuItems.Length - 1
        End If
        DirtyFirstList = True

        ResolveReferences()


        ' The detail box shows the Title of whichever entry is now selected.
        FirstDetailTextBox.Text = AppState.MenuItems(AppState.ClickCount).Title
        PictureBox2.Refresh()
        EntryListPicture.Refresh()

        RefreshEntries()
        RefreshSchedule()
        ThirdTabPage.Refresh()

        ' Settings-side data is recalculated once the list has changed.
        AppState.SettingsInstance.UpdateTodayData1()
        AppState.SettingsInstance.ResolveItemLinks()

        UpdateTrackFlags()

        ListScrollButton.Enabled = True
        ListEditButton.Enabled = True
    End Sub

    ''' <summary>
    ''' When the file exists, Explorer opens with it selected. Otherwise its parent folder opens if
    ''' that exists, and nothing happens if neither exists.
    ''' </summary>
    Private Sub OpenContainingFolder(ByVal sender As Object, ByVal e As System.EventArgs) Handles PopupItem03.Click
        Dim nPath As String

        'モジュールパスを取得
        nPath = AppState.MenuItems(AppState.ClickCount).Title
        Dim nDirName As String = System.IO.Path.GetDirectoryName(nPath)
        ' Entries stored in this fixed folder under Program Files are skipped. The match is an
        ' exact string comparison, so a different case does not match.
        Dim nWorkdir As String = System.Environment.GetFolderPath(Environment.SpecialFolder.ProgramFiles) & "\Galrero\DragDrop機能拡張ランチャ\DragDrop用"
        If nDirName = nWorkdir Then Exit Sub

        If System.IO.File.Exists(nPath) Then
            System.Diagnostics.Process.Start("Explorer.exe", "/Select," & nPath)

        Else

            If System.IO.Directory.Exists(nDirName) Then
                System.Diagnostics.Process.Start("Explorer.exe", nDirName)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Returns False without adding anything when: the list length is over AppState.PollIntervalMs;
    ''' the file is missing; the file is on a removable drive other than this program's; the file
    ''' has this program's own file name; or the path is already listed, in which case that entry
    ''' becomes selected.
    ''' </summary>
    Public Function RegisterExecutable(ByVal vGomi As Object) As Boolean
        If AppState.MenuItems.Length > AppState.PollIntervalMs Then Return False

        ' A path whose file name is msedge skips the existence check, so it is registered even
        ' when nothing is on disk there.
        Dim gomi1 As String = System.IO.Path.GetFileNameWithoutExtension(vGomi).ToLower
        If gomi1 <> "msedge" Then
            If System.IO.File.Exists(vGomi) = False Then Return False
        End If

        ' The first two characters are taken as the drive. For example, "E:\Tools\a.exe" gives
        ' "e:". LastStatusText is read the same way for the program's own drive.
        Dim TargetDV As String = Mid(vGomi, 1, 2).ToLower
        Dim MyDV As String = Mid(AppState.LastStatusText, 1, 2).ToLower

        Dim ttt As IO.DriveType = HostBridge.GetDriveInfo(TargetDV).DriveType
        ' Only drives whose type name is Removable get the same-drive check.
        If ttt.ToString = "Removable" Then
            If TargetDV <> MyDV Then
                Me.BringToFront()
                AppState.ShowInfoMessage("プログラムの起動ドライブと登録EXEの格納ドライブが異なるので" & vbCrLf & "安全性確保のために登録できません")
                Return False
            End If
        End If

        Dim nName1 As String = System.IO.Path.GetFileName(vGomi).ToLower
        Dim nName2 As String = System.IO.Path.GetFileName(Application.ExecutablePath).ToLower

        ' Only file names are compared, so any file named like this program's executable is
        ' rejected.
        If nName1 = nName2 Then
            RestoreWindow()
            Return False
        End If


        ' The duplicate check ignores case and skips entries with an empty Title.
        For i1 As Integer = 0 To AppState.MenuItems.Length - 1
            If AppState.MenuItems(i1).Title <> "" Then
                If AppState.MenuItems(i1).Title.ToLower = vGomi.tolower Then
                    RestoreWindow()
                    AppState.ClickCount = i1
                    Return False
                End If
            End If
        Next i1

        Dim nLen As Integer = AppState.MenuItems.Length - 1
        ListEditButton.Enabled = False
        ' Grows the array by one. nLen then becomes the index of the new last slot.
        ReDim Preserve AppState.MenuItems(nLen + 1)
        nLen = nLen + 1

        AppState.MenuItems(nLen).Title = vGomi
        AppState.MenuItems(nLen).Path = System.IO.Path.GetFileNameWithoutExtension(vGomi)
        AppState.MenuItems(nLen).IsSelected = True
        ' The icon is cloned so the entry keeps its own copy. The hover bitmap is built from it
        ' with the kind "file" and the new index.
        AppState.MenuItems(nLen).NormalBitmap = GetPathIcon(vGomi).Clone
        AppState.MenuItems(nLen).Caption = System.IO.Path.GetExtension(vGomi)
        AppState.MenuItems(nLen).HoverBitmap = CreateTintedBitmap(AppState.MenuItems(nLen).NormalBitmap, "file", nLen)

        _newEntryAdded = True
        ' Sorting can move the new entry, so its index is searched for again below.
        SortExecutables()
        AppState.TimerInstance.LoadProgramIcons()
        ResolveReferences()

        Dim ChangeNo As Integer = 0
        ' Finds the first entry whose Title matches exactly, with case, and sets i1 to 10000 to
        ' end the loop. If nothing matches, ChangeNo stays 0.
        For i1 As Integer = 0 To AppState.MenuItems.Length - 1
            If AppState.MenuItems(i1).Title = vGomi Then
                ChangeNo = i1
                i1 = 10000
            End If
        Next i1
        AppState.ClickCount = ChangeNo

        FirstDetailTextBox.Text = vGomi
        PictureBox2.Refresh()

        If _isApplying = True Then
            ' The target offset is the entry index times ExeRowHeight. While _isApplying is set it
            ' jumps there directly instead of animating.
            Dim nnn As Integer = AppState.ClickCount * AppState.ExeRowHeight
            AppState.ScaleFactor = nnn
            EntryListPicture.Refresh()
        Else
            ' Animates from the current ScaleFactor to the target offset, one unit per loop pass.
            Dim nnnA As Integer = AppState.ClickCount * AppState.ExeRowHeight
            Dim nnnB As Integer = AppState.ScaleFactor
            Dim diffV As Integer = Math.Abs(nnnB - nnnA)
            Dim kazanV As Integer
            ' Sets how often the scroll animation redraws. With ExeRowHeight = 20, a distance of 30
            ' redraws on every step, 100 on every 5th value and 1000 on every 10th value.
            If diffV < AppState.ExeRowHeight * 2 Then
                kazanV = 1
            ElseIf diffV < AppState.ExeRowHeight * 10 Then
                kazanV = CInt(diffV / AppState.ExeRowHeight)
            Else
                kazanV = CInt(diffV / 100)
            End If

            Dim kazanA1 As Integer
            If AppState.ScaleFactor <= nnnA Then
                kazanA1 = 1
            Else
                kazanA1 = -1
            End If

            Me.ListScrollButton.Enabled = False
            ' With ExeRowHeight 20, moving from 200 to 60 steps by -1. The distance of 140 gives
            ' kazanV 7, so the list redraws at 196, 189, … down to 63.
            For i2 As Integer = nnnB To nnnA Step kazanA1
                AppState.ScaleFactor = i2
                If i2 Mod kazanV = 0 Then
                    EntryListPicture.Refresh()
                End If
            Next i2
            ' This redraw shows the final offset even when that offset is not a multiple of
            ' kazanV.
            EntryListPicture.Refresh()
        End If

        EntryListPicture.Refresh()

        RefreshEntries()
        RefreshSchedule()
        ThirdTabPage.Refresh()

        ' Both buttons are enabled again only after the list and views are up to date.
        _listUpdated = True
        ListScrollButton.Enabled = True
        ListEditButton.Enabled = True

        Return True

    End Function

    ''' <summary>
    ''' Starts the program in FileInfoExeName with the selected entry's path, quoted so spaces
    ''' survive, as its argument. Nothing starts when the entry's file is missing.
    ''' </summary>
    Private Sub RunSelectedExecutable(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem26.Click, PopupItem04.Click
        Dim nPath As String = AppState.MenuItems(AppState.ClickCount).Title

        If System.IO.File.Exists(nPath) = False Then
            Exit Sub
        End If

        Shell(AppState.FileInfoExeName & " """ & nPath & """", AppWinStyle.NormalFocus)

    End Sub

    Private Sub OnPlaceholderClick(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub

    Private Sub OnMenuDropDownClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripDropDownClosingEventArgs) Handles EntryContextMenu.Closing
        ' Clears the flag that PrepareMenuDetails sets when the menu opens.
        IsPopupShown = False
    End Sub

    Private Sub OnPlaceholderOpened(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub


    ''' <summary>
    ''' Runs after the menu is shown. If _isCountDirty is set, it is cleared, the window is restored
    ''' and the cursor is not moved.
    ''' </summary>
    Private Sub OnContextMenuOpening(ByVal sender As Object, ByVal e As System.EventArgs) Handles EntryContextMenu.Opened

        If _isCountDirty = True Then
            _isCountDirty = False
            RestoreWindow()
            Exit Sub
        End If

        ' Shifts the menu 5 pixels right of where it opened.
        Dim LLL As Integer = Me.EntryContextMenu.Left + 5
        EntryContextMenu.Left = LLL

        Dim nP As Point = System.Windows.Forms.Cursor.Position

        ' Multiplying by 0 removes the form's position, so TTop and Lelft are the menu's own
        ' screen coordinates.
        Dim TTop As Integer = Me.Top * 0 + Me.EntryContextMenu.Top
        Dim Lelft As Integer = Me.Left * 0 + Me.EntryContextMenu.Left

        ' When the cursor is right of and below the menu's top-left corner, it moves to 10 pixels
        ' above the menu's top edge at the same X. For example, a menu top of 300 puts the cursor
        ' at Y 290.
        If nP.X > Lelft Then
            If nP.Y > TTop Then
                Dim XX As Integer = nP.X

                Dim YY As Integer = TTop - 10
                Dim GP As New Point(XX, YY)
                System.Windows.Forms.Cursor.Position = GP

            End If
        End If
        _isCountDirty = False

    End Sub

    ''' <summary>
    ''' Runs in Opening, before OnContextMenuOpening, and fills every label for the entry at
    ''' ClickCount.
    ''' </summary>
    Private Sub PrepareMenuDetails(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles EntryContextMenu.Opening
        Dim i As Integer = AppState.ClickCount
        Dim nPath As String = AppState.MenuItems(i).Title
        Dim nE As String = """"
        Dim bError As Boolean = False

        Dim fileversion1 As String
        Dim nName2 As String

        nName2 = AppState.MenuItems(i).Path
        ' Names longer than 15 characters keep their first 15 characters plus "～".
        If Len(nName2) > 15 Then nName2 = Mid(nName2, 1, 15) & "～"

        MenuItem24.Enabled = True
        MenuItem162.Text = AppState.MenuItems(i).Tooltip
        ' One fixed tooltip value is replaced with a longer display name.
        If AppState.MenuItems(i).Tooltip = "MsEdge" Then
            MenuItem162.Text = "Microsoft Edge"
        End If

        Dim IimoutoFullPath As String = AppState.MenuItems(i).Title
        ' These two items appear only for the entries whose Title equals HibernateExeName or
        ' FileInfoExeName.
        If IimoutoFullPath = AppState.HibernateExeName Then
            Me.FourteenthMenuItem.Visible = True
        Else
            Me.FourteenthMenuItem.Visible = False
        End If

        If IimoutoFullPath = AppState.FileInfoExeName Then
            Me.FifteenthMenuItem.Visible = True
        Else
            Me.FifteenthMenuItem.Visible = False
        End If


        IsPopupShown = True

        ' If version info cannot be read, MenuItem24 is disabled.
        If nName2 <> "なし" Then
            Try
                Dim fi As FileVersionInfo = FileVersionInfo.GetVersionInfo(nPath)
                fileversion1 = fi.FileVersion.ToString
            Catch ex As Exception
                MenuItem24.Enabled = False
                bError = True
            End Try

        End If

        UpdateReadmeVisibility()

        MenuItem18.Enabled = True

        ' These defaults are reset on every opening because the same menu is reused for each
        ' entry.
        RemoveEntryMenuItem.Text = "EXEを一覧から削除"
        PopupItem04.Text = "詳細情報"
        RemoveEntryMenuItem.Enabled = False
        MenuItem242.Visible = False

        Dim bT As Boolean
        Dim nLastUpdate As Date

        If System.IO.File.Exists(nPath) Then
            PopupItem03.Text = "格納フォルダを開く"
            PopupItem03.Enabled = True
            PopupItem04.Enabled = True


            PopupItem04.Text = nE & nName2 & nE & " の詳細情報"

            If True Then
                MenuItem18.Enabled = True
                Dim fi As FileVersionInfo = FileVersionInfo.GetVersionInfo(nPath)

                Try
                    fileversion1 = fi.FileVersion.ToString

                    Dim ggg As String
                    Dim nV As String = ""

                    ' Copies characters up to the first "(". For example, "1.2.3 (x)" gives "1.2.3
                    ' " with the trailing space kept. Setting iv1 to 10000 ends the loop.
                    For iv1 As Integer = 1 To Len(fileversion1)
                        ggg = Mid(fileversion1, iv1, 1)
                        If ggg = "(" Then
                            iv1 = 10000
                        Else
                            nV = nV & ggg
                        End If
                    Next iv1

                    MenuItem28.Text = "バージョン　" & nV
                Catch ex As Exception
                    MenuItem28.Text = "バージョン　XXXX"
                End Try

                nLastUpdate = System.IO.File.GetLastWriteTime(nPath)
                ' The date is zero-padded as year/month/day, so month 3 becomes "03".
                MenuItem29.Text = "更新日時　　" & CStr(nLastUpdate.Year) & "/" & Strings.Right("00" & nLastUpdate.Month, 2) & "/" & Strings.Right("00" & nLastUpdate.Day, 2)
                MenuItem27.Text = System.IO.Path.GetFileName(nPath)
                MenuItem30.Text = "格納場所　　" & GetFolderLocationName(nPath)

                Dim dfname As String = "－ － － －"

                ThirdMenuItem.ForeColor = Color.Black
                FourthMenuItem.ForeColor = DefaultForeColor
                FourthMenuItem.Enabled = False
                Try
                    ' CategoryNames is indexed by the entry's Level. If the lookup throws, the
                    ' text is just the dashes.
                    dfname = AppState.SettingsInstance.CategoryNames(AppState.MenuItems(AppState.ClickCount).Level)
                    FourthMenuItem.Text = "拡張子属性  " & dfname

                Catch ex As Exception
                    FourthMenuItem.Text = dfname
                End Try


                Dim bBook As Boolean = AppState.MenuItems(AppState.ClickCount).IsChecked
                ' The red warning appears only when the category is "なし", the entry is not
                ' IsChecked, dialogs are allowed, and the file's folder does not start with
                ' StartupPath. For example, a StartupPath of C:\App counts C:\App\Tools as inside.
                If dfname = "なし" And bBook = False And DialogsDisabled = False Then
                    Dim fname As String = AppState.MenuItems(AppState.ClickCount).Title
                    fname = System.IO.Path.GetDirectoryName(fname)
                    Dim nStartupPath As String = System.Windows.Forms.Application.StartupPath
                    Dim bTargetFolder As Boolean = False
                    If Len(fname) < Len(nStartupPath) Then
                        bTargetFolder = False
                    ElseIf Mid(fname, 1, Len(nStartupPath)) = nStartupPath Then
                        bTargetFolder = True
                    End If
                    If bTargetFolder = False Then
                        ThirdMenuItem.ForeColor = Color.Red
                        FourthMenuItem.Text = "拡張子属性  " & dfname & " 今すぐ設定して下さい"
                        FourthMenuItem.ForeColor = Color.Red
                        FourthMenuItem.Enabled = True
                    End If
                End If

            End If


        Else
            ' This branch handles a Title with no existing file.
            MenuItem28.Text = "バージョン　調査不能"
            PopupItem04.Enabled = True
            Dim nFol1 As String

            nFol1 = System.IO.Path.GetDirectoryName(nPath)

            bT = False
            If System.IO.Directory.Exists(nFol1) Then
                bT = True
                PopupItem03.Text = "格納フォルダを開く"
                PopupItem03.Enabled = True
            Else
                PopupItem03.Text = "格納フォルダ見つからず"
                PopupItem03.Enabled = False
            End If

            ' Adds Caption, the extension stored at registration, after the shortened name.
            PopupItem04.Text = nE & nName2 & AppState.MenuItems(i).Caption & nE & " の詳細情報"

            MenuItem29.Text = "更新日時　　調査不能"
            MenuItem27.Text = System.IO.Path.GetFileName(nPath)
            If AppState.MenuItems(i).Title = "" Then MenuItem27.Text = "なし"

            MenuItem30.Text = "格納場所　　" & nFol1

            MenuItem26.Enabled = System.IO.File.Exists(AppState.FileInfoExeName)

            FourthMenuItem.Text = "拡張子属性  － － － －"

            ' Shows "EXEの修正" when the file has an extension and its grandparent folder is "debug"
            ' or "起動時刻管理". For example, c:\x\debug\bin\a.exe has a grandparent folder named debug.
            Dim nP As String = AppState.MenuItems(i).Title
            If nP <> "" Then
                nP = nP.ToLower

                Dim nFileName As String = System.IO.Path.GetFileName(nP)
                Dim [nExt] As String = System.IO.Path.GetExtension(nP)
                Dim nLastFolder As String = System.IO.Path.GetDirectoryName(nP)
                Dim nLastName As String = System.IO.Path.GetFileName(nLastFolder)
                Dim nRootFolder As String = System.IO.Path.GetDirectoryName(nLastFolder)
                Dim nRootName As String = System.IO.Path.GetFileName(nRootFolder)

                Dim nLastExt As String = System.IO.Path.GetExtension(nLastFolder)

                If [nExt] <> "" Then
                    If nRootName = "debug" Or nRootName = "起動時刻管理" Then
                        MenuItem242.Visible = True
                        MenuItem242.Text = "EXEの修正"
                    End If
                End If


            End If

        End If

        ' These lines override the enabled state set in the branches above. MenuItem26 shows only
        ' for an existing file, and works only if FileInfoExeName exists.
        MenuItem26.Visible = System.IO.File.Exists(nPath)
        MenuItem26.Enabled = System.IO.File.Exists(AppState.FileInfoExeName)
        If Not System.IO.File.Exists(AppState.FileInfoExeName) Then PopupItem04.Enabled = False

        Dim nUseCount As Integer = AppState.MenuItems(i).Weight

        ' Weight is shown as the number of seconds since the entry was last run.
        MenuItem24.Text = "－　<<　" & nUseCount & "秒前に実行　>>　＋"

        If AppState.MenuItems(i).IsEnabled = False Then
            If AppState.MenuItems(i).IsChecked = False Then

                RemoveEntryMenuItem.Text = nE & nName2 & nE & "を一覧から削除"
                RemoveEntryMenuItem.Enabled = True
            End If
        End If

        Dim P1_AllCount As Integer
        Dim P1_TodayCount As Integer
        Dim P2_AllCount As Integer
        Dim P2_TodayCount As Integer
        Dim P3_AllCount As Integer
        Dim P3_TodayCount As Integer

        ' Fills the six counts through its trailing arguments. Only P1_AllCount, P1_TodayCount and
        ' P2_AllCount are shown.
        AppState.TimerInstance.CountLinkedEntries(AppState.ClickCount, -1, P1_AllCount, P1_TodayCount, P2_AllCount, P2_TodayCount, P3_AllCount, P3_TodayCount)

        MenuItem58.Text = "使用回数　　☑ " & P1_AllCount & " / □ " & P1_TodayCount & " / 全 " & P2_AllCount

        ' The open-folder item is disabled for the two fixed folders under both Program Files
        ' paths.
        Dim nP2 As String = System.IO.Path.GetDirectoryName(nPath)
        Dim nP3 As String = System.Environment.GetFolderPath(Environment.SpecialFolder.ProgramFiles) & "\Galrero\DragDrop機能拡張ランチャ\DragDrop用"
        If nP2 = nP3 Then PopupItem03.Enabled = False

        nP3 = System.Environment.GetFolderPath(Environment.SpecialFolder.ProgramFiles) & " (x86)\Galrero\DragDrop機能拡張ランチャ\DragDrop用"
        If nP2 = nP3 Then PopupItem03.Enabled = False

        nP3 = System.Environment.GetFolderPath(Environment.SpecialFolder.ProgramFiles) & "\Galrero\DragDrop機能拡張ランチャ"
        If nP2 = nP3 Then PopupItem03.Enabled = False

        nP3 = System.Environment.GetFolderPath(Environment.SpecialFolder.ProgramFiles) & " (x86)\Galrero\DragDrop機能拡張ランチャ"
        If nP2 = nP3 Then PopupItem03.Enabled = False

        ' bProtected repeats RemoveSelectedEntry's refusals, and also protects entries that are
        ' IsChecked or IsEnabled. It decides the final state of the remove item.
        Dim gomi1 As String = AppState.MenuItems(i).Path
        Dim bProtected As Boolean = False

        If gomi1 = "" Then
            bProtected = True
        End If

        If gomi1 = "なし" Then
            bProtected = True
        End If

        If gomi1.ToLower = "explorer" Then
            bProtected = True
        End If

        If gomi1.ToLower = "ファイル詳細情報表示" Then
            Dim gomi2 As String = AppState.MenuItems(i).Title.ToLower
            If gomi2 = AppState.FileInfoExeName.ToLower Then
                bProtected = True
            End If
        End If

        If AppState.MenuItems(i).IsChecked = True Then
            bProtected = True
        End If

        If AppState.MenuItems(i).IsEnabled = True Then
            bProtected = True
        End If

        ' An entry that is not protected can be removed, and the two explanation lines are hidden.
        If bProtected = False Then
            RemoveEntryMenuItem.Enabled = True
            MenuItem03.Visible = False
            MenuItem04.Visible = False
            Exit Sub
        End If

        RemoveEntryMenuItem.Enabled = False
        ' MenuItem03 gives the reason removal is blocked, and MenuItem04 is shown beside it.
        If AppState.MenuItems(i).IsChecked = True Then
            MenuItem03.Text = "重要EXEなので"
        ElseIf AppState.MenuItems(i).IsEnabled = True Then
            MenuItem03.Text = "時刻登録から消去しないと"
        End If
        MenuItem03.Visible = AppState.MenuItems(i).IsChecked Or AppState.MenuItems(i).IsEnabled
        MenuItem04.Visible = True

        ' A "なし" entry shows no explanation lines at all.
        If gomi1 = "なし" Then
            MenuItem03.Visible = False
            MenuItem04.Visible = False
        End If

    End Sub

End Class

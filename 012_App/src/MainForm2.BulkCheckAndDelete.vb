Partial Public Class MainForm2
    Inherits System.Windows.Forms.Form


    Private Sub CheckAllMatchingItems(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckAllByTitleMenuItem.Click
        Dim count As Integer = 0
        ' VB string "=" treats Nothing and "" as equal, so entries with no title match an empty
        ' target.
        Dim target As String = AppState.SelectedEntries(AppState.SelectedRow).Title

        For idx As Integer = 0 To AppState.SelectedEntries.Length - 1
            Dim itemValue As String = AppState.SelectedEntries(idx).Title
            Dim isChecked As Boolean = AppState.SelectedEntries(idx).IsDefault

            ' Counts only entries whose check would change. When all matches are already checked,
            ' nothing is asked.
            If target = itemValue And isChecked = False Then count += 1
        Next

        If count = 0 Then Exit Sub

        Dim message As String = MenuItem35.Text & " の" & count & "個の項目全てのチェックを入れますか"
        If AppState.ShowMessage(message, MsgBoxStyle.YesNo) = MsgBoxResult.No Then Exit Sub

        For idx As Integer = 0 To AppState.SelectedEntries.Length - 1
            Dim itemValue As String = AppState.SelectedEntries(idx).Title

            ' Sets every match, including ones already checked. Only the count above skips them.
            If target = itemValue Then
                AppState.SelectedEntries(idx).IsDefault = True
            End If
        Next
    End Sub

    Private Sub UncheckAllMatchingItems(ByVal sender As Object, ByVal e As System.EventArgs) Handles UncheckAllByTitleMenuItem.Click
        Dim count As Integer = 0
        Dim target As String = AppState.SelectedEntries(AppState.SelectedRow).Title

        For idx As Integer = 0 To AppState.SelectedEntries.Length - 1
            Dim itemValue As String = AppState.SelectedEntries(idx).Title
            Dim isChecked As Boolean = AppState.SelectedEntries(idx).IsDefault

            If target = itemValue And isChecked = True Then count += 1
        Next

        If count = 0 Then Exit Sub

        Dim message As String = MenuItem35.Text & " の" & count & "個の項目全てのチェックを外しますか"
        If AppState.ShowMessage(message, MsgBoxStyle.YesNo) = MsgBoxResult.No Then Exit Sub

        For idx As Integer = 0 To AppState.SelectedEntries.Length - 1
            Dim itemValue As String = AppState.SelectedEntries(idx).Title

            If target = itemValue Then
                AppState.SelectedEntries(idx).IsDefault = False
            End If
        Next
    End Sub

    Private Sub ConfirmDeleteItems(ByVal sender As Object, ByVal e As System.EventArgs) Handles DeleteByTitleMenuItem.Click
        Dim count As Integer = 0
        Dim target As String = AppState.SelectedEntries(AppState.SelectedRow).Title
        Dim isStartup As Boolean
        Dim itemValue As String

        ' Startup entries are skipped here exactly as in the delete loop, so the number shown
        ' equals the number removed.
        For idx As Integer = 0 To AppState.SelectedEntries.Length - 1
            isStartup = AppState.SelectedEntries(idx).IsStartup

            If isStartup = False Then
                itemValue = AppState.SelectedEntries(idx).Title

                If target = itemValue Then count += 1
            End If
        Next

        If count >= 1 Then
            Dim message As String = MenuItem35.Text & " の" & count & "個の項目を削除しますか"
            If AppState.ShowMessage(message, MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                DeleteItemsByName()
            End If
        End If
    End Sub

    Private Sub DeleteItemsByName()
        ' Blocks list and toolbar input while the array is being rewritten.
        EntryList.Enabled = False
        ToolPanel.Enabled = False

        Dim target As String = AppState.SelectedEntries(AppState.SelectedRow).Title
        Dim selected As Integer = AppState.SelectedRow
        Dim lastIndex As Integer = AppState.SelectedEntries.Length - 1

        ' Walks from the end so that shifting later entries left never moves an unvisited entry
        ' into an index already passed. The array keeps its length during the loop. lastIndex
        ' counts the survivors, and the ReDim below drops the copies left at the tail. Example:
        ' with 5 entries and matches at 1 and 3, lastIndex ends at 2 and three entries are kept.
        For idx As Integer = AppState.SelectedEntries.Length - 1 To 0 Step -1
            Dim itemValue As String = AppState.SelectedEntries(idx).Title
            Dim isStartup As Boolean = AppState.SelectedEntries(idx).IsStartup
            If isStartup = False AndAlso target = itemValue Then
                For j As Integer = idx To AppState.SelectedEntries.Length - 2
                    AppState.SelectedEntries(j) = AppState.SelectedEntries(j + 1)
                Next j
                lastIndex -= 1
                ' Keeps selected on the same entry when a removed one lies before it. If the
                ' selected entry itself is removed, selected moves to the one before it, and
                ' reaches -1 when index 0 goes.
                If idx <= selected Then
                    selected -= 1
                End If

                SelectEntry(AppState.SelectedEntries.Length - 1)
            End If
        Next

        ' When every entry matches, lastIndex is -1 and the array becomes empty.
        ReDim Preserve AppState.SelectedEntries(lastIndex)

        'ポインタの位置を補正する
        If selected < AppState.SelectedEntries.Length - 1 Then selected = AppState.SelectedEntries.Length - 1

        AppState.SelectedRow = selected
        DirtyFirstList = True
        SelectEntry(AppState.SelectedRow)

        NeedsRefresh = True
        EntryList.Refresh()
        RefreshSchedule()

        EntryList.Enabled = True
        ToolPanel.Enabled = True
    End Sub

    Private Sub CheckAllSecondList(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckAllByPathMenuItem.Click
        Dim count As Integer = 0
        Dim target As String = AppState.SelectedEntries(AppState.SelectedRow).Path

        For idx As Integer = 0 To AppState.SelectedEntries.Length - 1
            Dim itemValue As String = AppState.SelectedEntries(idx).Path
            Dim isChecked As Boolean = AppState.SelectedEntries(idx).IsDefault

            If target = itemValue And isChecked = False Then count += 1
        Next

        If count = 0 Then Exit Sub

        Dim message As String = MenuItem40.Text & " の" & count & "個の項目全てのチェックを入れますか"
        If AppState.ShowMessage(message, MsgBoxStyle.YesNo) = MsgBoxResult.No Then Exit Sub

        For idx As Integer = 0 To AppState.SelectedEntries.Length - 1
            Dim itemValue As String = AppState.SelectedEntries(idx).Path

            If target = itemValue Then
                AppState.SelectedEntries(idx).IsDefault = True
            End If
        Next
    End Sub

    Private Sub UncheckAllSecondList(ByVal sender As Object, ByVal e As System.EventArgs) Handles UncheckAllByPathMenuItem.Click
        Dim count As Integer = 0
        Dim target As String = AppState.SelectedEntries(AppState.SelectedRow).Path

        For idx As Integer = 0 To AppState.SelectedEntries.Length - 1
            Dim itemValue As String = AppState.SelectedEntries(idx).Path
            Dim isChecked As Boolean = AppState.SelectedEntries(idx).IsDefault

            If target = itemValue And isChecked = True Then count += 1
        Next

        If count = 0 Then Exit Sub

        Dim message As String = MenuItem40.Text & " の" & count & "個の項目全てのチェックを外しますか"
        If AppState.ShowMessage(message, MsgBoxStyle.YesNo) = MsgBoxResult.No Then Exit Sub

        For idx As Integer = 0 To AppState.SelectedEntries.Length - 1
            Dim itemValue As String = AppState.SelectedEntries(idx).Path

            If target = itemValue Then
                AppState.SelectedEntries(idx).IsDefault = False
            End If
        Next
    End Sub

    Private Sub ConfirmDeleteSecondList(ByVal sender As Object, ByVal e As System.EventArgs) Handles DeleteByPathMenuItem.Click
        Dim count As Integer = 0
        Dim target As String = AppState.SelectedEntries(AppState.SelectedRow).Path
        Dim isStartup As Boolean
        Dim itemValue As String

        For idx As Integer = 0 To AppState.SelectedEntries.Length - 1
            isStartup = AppState.SelectedEntries(idx).IsStartup

            If isStartup = False Then
                itemValue = AppState.SelectedEntries(idx).Path

                If target = itemValue Then count += 1
            End If
        Next

        If count >= 1 Then
            Dim message As String = MenuItem40.Text & " の" & count & "個の項目を削除しますか"
            If AppState.ShowMessage(message, MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                DeleteSecondListItems()
            End If
        End If
    End Sub

    Private Sub DeleteSecondListItems()
        EntryList.Enabled = False
        ToolPanel.Enabled = False

        Dim target As String = AppState.SelectedEntries(AppState.SelectedRow).Path
        Dim selected As Integer = AppState.SelectedRow
        Dim lastIndex As Integer = AppState.SelectedEntries.Length - 1

        ' Same backward walk, shift and tail trim as DeleteItemsByName, matching on Path.
        For idx As Integer = AppState.SelectedEntries.Length - 1 To 0 Step -1
            Dim itemValue As String = AppState.SelectedEntries(idx).Path
            Dim isStartup As Boolean = AppState.SelectedEntries(idx).IsStartup

            If isStartup = False AndAlso target = itemValue Then
                For j As Integer = idx To AppState.SelectedEntries.Length - 2
                    AppState.SelectedEntries(j) = AppState.SelectedEntries(j + 1)
                Next j
                lastIndex -= 1
                If idx <= selected Then
                    selected -= 1
                End If
                SelectEntry(AppState.SelectedEntries.Length - 1)
            End If
        Next

        ReDim Preserve AppState.SelectedEntries(lastIndex)

        'ポインタの位置を補正する
        If selected < AppState.SelectedEntries.Length - 1 Then selected = AppState.SelectedEntries.Length - 1

        AppState.SelectedRow = selected
        DirtySecondList = True
        SelectEntry(AppState.SelectedRow)

        NeedsRefresh = True
        EntryList.Refresh()
        RefreshSchedule()

        EntryList.Enabled = True
        ToolPanel.Enabled = True
    End Sub

    Private Sub DeleteTimeItems()
        EntryList.Enabled = False
        ToolPanel.Enabled = False

        Dim target As String = AppState.SelectedEntries(AppState.SelectedRow).IconFilePath
        Dim selected As Integer = AppState.SelectedRow
        Dim lastIndex As Integer = AppState.SelectedEntries.Length - 1

        ' Same backward walk, shift and tail trim as DeleteItemsByName, matching on IconFilePath.
        For idx As Integer = AppState.SelectedEntries.Length - 1 To 0 Step -1
            Dim itemValue As String = AppState.SelectedEntries(idx).IconFilePath
            Dim isStartup As Boolean = AppState.SelectedEntries(idx).IsStartup

            If isStartup = False AndAlso target = itemValue Then
                For j As Integer = idx To AppState.SelectedEntries.Length - 2
                    AppState.SelectedEntries(j) = AppState.SelectedEntries(j + 1)
                Next j
                lastIndex -= 1
                If idx <= selected Then
                    selected -= 1
                End If

                SelectEntry(AppState.SelectedEntries.Length - 1)
            End If
        Next

        ReDim Preserve AppState.SelectedEntries(lastIndex)

        'ポインタの位置を補正する
        If selected < AppState.SelectedEntries.Length - 1 Then selected = AppState.SelectedEntries.Length - 1

        AppState.SelectedRow = selected
        DirtyTimeList = True
        SelectEntry(AppState.SelectedRow)

        NeedsRefresh = True
        EntryList.Refresh()
        RefreshSchedule()

        EntryList.Enabled = True
        ToolPanel.Enabled = True
    End Sub

    Private Sub DeleteLateItems()
        EntryList.Enabled = False
        ToolPanel.Enabled = False

        Dim target As String = AppState.SelectedEntries(AppState.SelectedRow).Category
        Dim selected As Integer = AppState.SelectedRow
        Dim lastIndex As Integer = AppState.SelectedEntries.Length - 1

        ' Same backward walk, shift and tail trim as DeleteItemsByName, matching on Category.
        For idx As Integer = AppState.SelectedEntries.Length - 1 To 0 Step -1
            Dim itemValue As String = AppState.SelectedEntries(idx).Category
            Dim isStartup As Boolean = AppState.SelectedEntries(idx).IsStartup

            If isStartup = False AndAlso target = itemValue Then
                For j As Integer = idx To AppState.SelectedEntries.Length - 2
                    AppState.SelectedEntries(j) = AppState.SelectedEntries(j + 1)
                Next j
                lastIndex -= 1
                If idx <= selected Then
                    selected -= 1
                End If

                SelectEntry(AppState.SelectedEntries.Length - 1)
            End If
        Next

        ReDim Preserve AppState.SelectedEntries(lastIndex)

        'ポインタの位置を補正する
        If selected < AppState.SelectedEntries.Length - 1 Then selected = AppState.SelectedEntries.Length - 1

        AppState.SelectedRow = selected
        DirtyTimeList = True
        SelectEntry(AppState.SelectedRow)

        NeedsRefresh = True
        EntryList.Refresh()
        RefreshSchedule()

        EntryList.Enabled = True
        ToolPanel.Enabled = True
    End Sub

    Private Sub CheckAllTimeItems(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckAllByIconMenuItem.Click
        Dim count As Integer = 0
        Dim target As String = AppState.SelectedEntries(AppState.SelectedRow).IconFilePath
        Dim itemValue As String

        For idx As Integer = 0 To AppState.SelectedEntries.Length - 1
            itemValue = AppState.SelectedEntries(idx).IconFilePath

            ' Counts every match whatever its check state, so the number shown can exceed the
            ' entries that change.
            If target = itemValue Then count += 1
        Next

        If count = 0 Then Exit Sub

        Dim message As String = MenuItem64.Text & " " & count & "個の項目全てのチェックを入れますか"
        If AppState.ShowMessage(message, MsgBoxStyle.YesNo) = MsgBoxResult.No Then Exit Sub

        For idx As Integer = 0 To AppState.SelectedEntries.Length - 1
            Dim entryValue As String = AppState.SelectedEntries(idx).IconFilePath

            If target = entryValue Then
                AppState.SelectedEntries(idx).IsDefault = True
            End If
        Next
    End Sub

    Private Sub UncheckAllTimeItems(ByVal sender As Object, ByVal e As System.EventArgs) Handles UncheckAllByIconMenuItem.Click
        Dim count As Integer = 0
        Dim target As String = AppState.SelectedEntries(AppState.SelectedRow).IconFilePath
        Dim itemValue As String

        For idx As Integer = 0 To AppState.SelectedEntries.Length - 1
            itemValue = AppState.SelectedEntries(idx).IconFilePath

            If target = itemValue Then count += 1
        Next

        If count = 0 Then Exit Sub

        Dim message As String = MenuItem64.Text & " " & count & "個の項目全てのチェックを外しますか"
        If AppState.ShowMessage(message, MsgBoxStyle.YesNo) = MsgBoxResult.No Then Exit Sub

        For idx As Integer = 0 To AppState.SelectedEntries.Length - 1
            Dim entryValue As String = AppState.SelectedEntries(idx).IconFilePath

            If target = entryValue Then
                AppState.SelectedEntries(idx).IsDefault = False
            End If
        Next
    End Sub

    Private Sub ConfirmDeleteTimeItems(ByVal sender As Object, ByVal e As System.EventArgs) Handles DeleteByIconMenuItem.Click
        Dim count As Integer = 0
        Dim target As String = AppState.SelectedEntries(AppState.SelectedRow).IconFilePath
        Dim isStartup As Boolean
        Dim itemValue As String

        For idx As Integer = 0 To AppState.SelectedEntries.Length - 1
            isStartup = AppState.SelectedEntries(idx).IsStartup

            If isStartup = False Then
                itemValue = AppState.SelectedEntries(idx).IconFilePath

                If target = itemValue Then count += 1
            End If
        Next

        If count >= 1 Then
            Dim message As String = MenuItem64.Text & " " & count & "個の時間項目を削除しますか"
            If AppState.ShowMessage(message, MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                DeleteTimeItems()
            End If
        End If
    End Sub

    Private Sub CheckAllLateItems(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckAllByCategoryMenuItem.Click
        Dim count As Integer = 0
        Dim target As String = AppState.SelectedEntries(AppState.SelectedRow).Category
        Dim itemValue As String

        For idx As Integer = 0 To AppState.SelectedEntries.Length - 1
            itemValue = AppState.SelectedEntries(idx).Category

            ' Counts every match whatever its check state, as in the icon variant.
            If target = itemValue Then count += 1
        Next

        If count = 0 Then Exit Sub

        Dim message As String = MenuItem1.Text & " " & count & "個の項目全てのチェックを入れますか"
        If AppState.ShowMessage(message, MsgBoxStyle.YesNo) = MsgBoxResult.No Then Exit Sub

        For idx As Integer = 0 To AppState.SelectedEntries.Length - 1
            Dim entryValue As String = AppState.SelectedEntries(idx).Category

            If target = entryValue Then
                AppState.SelectedEntries(idx).IsDefault = True
            End If
        Next
    End Sub

    Private Sub UncheckAllLateItems(ByVal sender As Object, ByVal e As System.EventArgs) Handles UncheckAllByCategoryMenuItem.Click
        Dim count As Integer = 0
        Dim target As String = AppState.SelectedEntries(AppState.SelectedRow).Category
        Dim itemValue As String

        For idx As Integer = 0 To AppState.SelectedEntries.Length - 1
            itemValue = AppState.SelectedEntries(idx).Category

            If target = itemValue Then count += 1
        Next

        If count = 0 Then Exit Sub

        Dim message As String = MenuItem1.Text & " " & count & "個の項目全てのチェックを外しますか"
        If AppState.ShowMessage(message, MsgBoxStyle.YesNo) = MsgBoxResult.No Then Exit Sub

        For idx As Integer = 0 To AppState.SelectedEntries.Length - 1
            Dim entryValue As String = AppState.SelectedEntries(idx).Category

            If target = entryValue Then
                AppState.SelectedEntries(idx).IsDefault = False
            End If
        Next
    End Sub

    Private Sub ConfirmDeleteLateItems(ByVal sender As Object, ByVal e As System.EventArgs) Handles DeleteByCategoryMenuItem.Click
        Dim count As Integer = 0
        Dim target As String = AppState.SelectedEntries(AppState.SelectedRow).Category
        Dim isStartup As Boolean
        Dim itemValue As String

        For idx As Integer = 0 To AppState.SelectedEntries.Length - 1
            isStartup = AppState.SelectedEntries(idx).IsStartup

            If isStartup = False Then
                itemValue = AppState.SelectedEntries(idx).Category

                If target = itemValue Then count += 1
            End If
        Next

        If count >= 1 Then
            Dim message As String = MenuItem1.Text & " " & count & "個の時間項目を削除しますか"
            If AppState.ShowMessage(message, MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                DeleteLateItems()
            End If
        End If
    End Sub

    Private Sub OnEditorButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles FirstActionButton.Click
        ShowEditor()
    End Sub


    Private Sub ShowEditor()
        ' Only one viewer may be opened through here.
        If _isReadOnly = True Then Exit Sub

        ' Empty input disables the button and clears its label instead of opening an empty viewer.
        If InputTextBox.Text = "" Then
            FirstActionButton.Enabled = False
            FirstActionButton.Text = ""
            Exit Sub
        End If

        Dim explanation As New ExplanationForm
        Dim marginWidth, formHeight As Integer
        With explanation
            ' Set before the viewer is shown; closing the viewer clears it, so until then later
            ' calls return at the top.
            _isReadOnly = True

            .DescriptionBox.Text = InputTextBox.Text

            ShowDetailsCheckBox.Checked = False
            ._isSelectorEnabled = True
            Refresh()

            ' The viewer gets the tab control's side margins and the main form's vertical extent.
            ' Example: Left 8, Width 600 gives width 616. Top 30, PictureBoxRec.Top 400 and Height
            ' 40 give height 60 + 440 + 32 = 532.
            marginWidth = MainTabControl.Left * 2
            formHeight = MainTabControl.Top * 2 + PictureBoxRec.Top + PictureBoxRec.Height + 32

            .Size = New Size(MainTabControl.Width + marginWidth, formHeight)
            .Location = Location

            ' The text box fills the client area except for the height of the size toggle button.
            .DescriptionBox.Size = New Size(.ClientSize.Width, .ClientSize.Height - .SizeToggleButton.Height)

            .DescriptionBox.Font = InputTextBox.Font
            .Show()
            .DescriptionBox.WordWrap = True

            .WordWrapCheckBox.Checked = True
            If Width >= AppState.WorkAreaWidth - 16 Then
                .TopMostCheckBox.Checked = True
            End If


            ' Keeps a reference to the last opened viewer.
            HelpFormInstance = explanation
        End With

        HelpHintLabel.Text = ""
    End Sub


    Private Sub HoverHighlight(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles InputTextBox.MouseDown

        If _hoverExpired = True Then Exit Sub

        Dim time As Date
        ' A Static local is initialised once, on the first MouseDown. The 20 seconds are measured
        ' from that first press, not from the latest one.
        Static _hoverStartTime As Date = Now

        time = Now
        ' Math.Abs makes a clock set backwards count as elapsed time too.
        If Math.Abs(DateDiff(DateInterval.Second, _hoverStartTime, time)) > 20 Then
            _hoverExpired = True
        End If

        ' The press that crosses 20 seconds still highlights. Later presses return at the top.
        FirstActionButton.BackColor = Color.Yellow
    End Sub


    Private Sub OnPanelMouseEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles InputTextBox.MouseMove

    End Sub

    Private Sub ResetHighlight(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles InputTextBox.MouseUp

        ' Restores the shared default control color, not any color the button had before.
        FirstActionButton.BackColor = DefaultBackColor
    End Sub

    ''' <summary>
    ''' Puts a copy of filePath's file in the library folder, or reuses an identical one there, and
    ''' rewrites filePath to the library path. Returns False when the identical file is already used
    ''' by an AlternateMenuItems entry.
    ''' </summary>
    Private Function EnsureFileInLibrary(ByRef filePath As String) As Boolean

        Dim res As Boolean
        Dim file, destination, extension As String

        Dim dir As String = AppState.AnyFileSaveFolder
        If IO.Directory.Exists(dir) = False Then
            IO.Directory.CreateDirectory(dir)
        End If

        file = IO.Path.GetFileNameWithoutExtension(filePath)
        extension = IO.Path.GetExtension(filePath)

        Dim names() As String = IO.Directory.GetFiles(dir)

        Dim exists As Boolean = False
        Dim found As Boolean = False
        Dim matchedPath As String = ""

        Dim existingFile As String
        If names.Length >= 1 Then
            For idx As Integer = 0 To names.Length - 1
                existingFile = names(idx)
                Dim existingExt As String = IO.Path.GetExtension(existingFile)
                ' Extensions are compared case-insensitively.
                If existingExt.ToLower = extension.ToLower Then
                    exists = True
                    ' Setting idx past the bound ends the loop at the first file with the same
                    ' extension.
                    idx = 100000
                End If
            Next

            If exists = True Then
                Dim hashPrefix As String = ""
                Dim sourceHash As String = ""
                ' An empty expected prefix disables the prefix check. hashPrefix is overwritten by
                ' every call and never compared.
                sourceHash = ComputeFileHash(filePath, "", hashPrefix)

                ' Sizes are compared first, so only same-size files get hashed.
                Dim sourceLength As Long = FileLen(filePath)
                For idx As Integer = 0 To names.Length - 1
                    Dim candidate As String = names(idx)
                    Dim candidateExt As String = IO.Path.GetExtension(candidate)
                    If candidateExt.ToLower = extension.ToLower Then
                        Dim candidateLength As Long = FileLen(candidate)
                        If sourceLength = candidateLength Then
                            Dim candidateHash As String = ComputeFileHash(candidate, "", hashPrefix)
                            If candidateHash = sourceHash Then
                                matchedPath = candidate
                                found = True
                                ' Stops at the first identical file.
                                idx = 100000
                            End If
                        End If
                    End If
                Next
            End If
        End If

        ' On a match with a file already referenced by an AlternateMenuItems entry, filePath is
        ' left unchanged and no copy is made.
        If found = True Then
            For j As Integer = 0 To AppState.AlternateMenuItems.Length - 1
                If AppState.AlternateMenuItems(j).Title = matchedPath Then
                    Return False
                End If
            Next
            filePath = matchedPath
            Return True
        End If

        If found = False Then

            ' Names run name.ext, name(2).ext, name(3).ext. id starts at 1, so the first suffix
            ' used is (2).
            Dim suffix As String = ""
            Dim id As Integer = 1
            Do
                destination = dir & "\" & file & suffix & extension
                If IO.File.Exists(destination) = False Then
                    Exit Do
                Else
                    id = id + 1
                    suffix = "(" & id & ")"
                End If
            Loop

            ' Copies only when no identical file exists in the library.
            FileCopy(filePath, destination)

            filePath = destination
            Return True
        End If

        Return res
    End Function

    ''' <summary>
    ''' Reads the whole file into memory. outputHash gets the first 8 bytes as 16 hex digits, for
    ''' example byte 0x0A becomes "0A". Files shorter than 8 bytes raise IndexOutOfRangeException.
    ''' </summary>
    Public Function ComputeFileHash(filePath As String, expectedPrefix As String, ByRef outputHash As String) As String
        Dim bytes As Byte() = IO.File.ReadAllBytes(filePath)

        outputHash = ""
        For idx As Integer = 0 To 7
            outputHash = outputHash & Strings.Right("00" & Hex(bytes(idx)), 2)
        Next

        ' With a non-empty expectedPrefix, a mismatch returns "#" without computing SHA-1.
        If expectedPrefix = "" Then
        Else
            If expectedPrefix <> outputHash Then Return "#"
        End If

        Dim result As String

        Dim sha1 As New System.Security.Cryptography.SHA1CryptoServiceProvider
        Dim bs() As Byte = sha1.ComputeHash(bytes)

        result = ""
        For i As Integer = 0 To bs.Length - 1
            result &= Strings.Right("00" & CStr(bs(i)), 2)
        Next

        Return result
    End Function

    ''' <summary>
    ''' Opens the folder with the shell's default handler.
    ''' </summary>
    Private Sub OpenLibraryFolder(ByVal sender As Object, ByVal e As System.EventArgs) Handles OpenLibraryFolderMenuItem.Click
        HostOpen.Start(AppState.AnyFileSaveFolder)
    End Sub
End Class

' Opens the item chosen in the alternate menu list and handles the click on the list panel that
' selects it. Image files open in a GifViewerForm. .chm and .txt files go to HostOpen.Start, and
' other paths are shown in Explorer with /select. HandleThumbnailClick stores the clicked index in
' AppState.DragStartX, and OpenItem reads its path from AlternateMenuItems at that index, so the
' index must be set first. The caller string "recから" makes OpenItem take its annotation and group
' from the selected schedule row, and ask before opening a folder.
Option Explicit On
Option Strict On

Imports System.Windows.Forms
Imports System.IO


Partial Public Class MainForm2
    Inherits Form




    ''' <summary>
    ''' Any caller string other than "recから" is treated the same; HandleThumbnailClick passes
    ''' "Fileから".
    ''' </summary>
    Private Sub OpenItem(ByVal caller As String)

        Dim isImage As Boolean
        Dim extension As String
        Dim filePath As String = AppState.AlternateMenuItems(AppState.DragStartX).Title
        ' Lowercasing lets ".JPG" match ".jpg"; a path with no extension falls to Case Else.
        extension = System.IO.Path.GetExtension(filePath).ToLower
        ' Starts True because only Case Else clears it; every listed extension leaves it set.
        isImage = True
        Select Case extension
            Case ".jpg", ".jpeg", ".jpe", ".jfif"    'JPEG

            Case ".png"                             'PNG

            Case ".bmp", ".dib"                     'BMP

            Case ".tiff", ".tif"

            Case ".gif"

            Case ".wmf", ".emf"

            Case ".exif"

            Case Else

                isImage = False
        End Select

        If isImage = True Then

            ' While IsRecording is True, an image is not opened and nothing else happens.
            If AppState.IsRecording = False Then
                Dim annotation As String = ""
                Dim checkedCount As Integer = 0
                Dim isChecked As Boolean = False
                ' Only the "recから" caller gets an annotation; other callers leave it empty and
                ' isChecked False.
                If caller = "recから" Then
                    Dim row As Integer = AppState.SelectedRow
                    If AppState.SelectedEntries(row).IsDefault = True Then
                        isChecked = True
                    End If
                    Dim modeName As String = AppState.ScheduleModeNames(AppState.SelectedEntries(row).AlphaLevel)
                    ' Default text pads each part to two digits, e.g. UsageCount 1, Rank 5,
                    ' SortIndex 7 gives "01:05:07"; Strings.Right keeps only the last two digits
                    ' of values over 99.
                    Dim timeText As String = Strings.Right("00" & CStr(AppState.SelectedEntries(row).UsageCount), 2) & ":" & Strings.Right("00" & CStr(AppState.SelectedEntries(row).Rank), 2) & ":" & Strings.Right("00" & CStr(AppState.SelectedEntries(row).SortIndex), 2)
                    ' AlphaLevel 0 replaces the clock text: 0,0,30 gives "30秒後"; 2,0,x gives
                    ' "2時間後" and drops seconds; 1,30,x gives "90分後".
                    If AppState.SelectedEntries(row).AlphaLevel = 0 Then
                        Dim hours As Integer = AppState.SelectedEntries(row).UsageCount
                        Dim minutes As Integer = AppState.SelectedEntries(row).Rank
                        Dim seconds As Integer = AppState.SelectedEntries(row).SortIndex
                        If hours = 0 And minutes = 0 Then
                            timeText = CStr(seconds) & "秒後"
                        ElseIf minutes = 0 Then
                            timeText = CStr(AppState.SelectedEntries(row).UsageCount) & "時間後"
                        Else
                            timeText = CStr(AppState.SelectedEntries(row).UsageCount * 60 + AppState.SelectedEntries(row).Rank) & "分後"
                        End If
                    End If

                    ' AlphaLevel 1 ignores UsageCount: Rank 0 shows SortIndex as seconds,
                    ' otherwise Rank as minutes.
                    If AppState.SelectedEntries(row).AlphaLevel = 1 Then
                        Dim minutes As Integer = AppState.SelectedEntries(row).Rank
                        If minutes = 0 Then
                            timeText = CStr(AppState.SelectedEntries(row).SortIndex) & "秒前"
                        Else
                            timeText = CStr(AppState.SelectedEntries(row).Rank) & "分前"
                        End If
                    End If

                    ' AlphaLevel 11 folds minutes into seconds, e.g. Rank 2, SortIndex 5 gives
                    ' "125秒後".
                    If AppState.SelectedEntries(row).AlphaLevel = 11 Then
                        Dim minutes As Integer = AppState.SelectedEntries(row).Rank
                        Dim seconds As Integer = AppState.SelectedEntries(row).SortIndex
                        timeText = CStr(minutes * 60 + seconds) & "秒後"
                    End If
                    annotation = modeName & " " & timeText
                End If

                Dim selectedRow As Integer = AppState.SelectedRow
                ' The group is the selected entry's Height for "recから" and DragStartX otherwise;
                ' checkedCount counts every entry in that group with IsDefault set.
                Dim groupIndex As Integer = AppState.SelectedEntries(selectedRow).Height
                If caller = "recから" Then
                Else
                    groupIndex = AppState.DragStartX
                End If
                For i As Integer = 0 To AppState.SelectedEntries.Length - 1
                    If AppState.SelectedEntries(i).Height = groupIndex Then
                        If AppState.SelectedEntries(i).IsDefault = True Then
                            checkedCount += 1
                        End If
                    End If
                Next

                Dim viewer As New GifViewerForm
                viewer.Annotation = annotation
                ' The caption is set only when the selected schedule row is IsDefault.
                If isChecked = True Then
                    viewer.Caption = "  ☑ "
                End If
                viewer.CheckedCount = checkedCount
                viewer.FilePath = filePath
                viewer.IsMarked = AppState.AlternateMenuItems(AppState.DragStartX).IsMarked
                viewer.TotalCount = AppState.AlternateMenuItems(AppState.DragStartX).TotalCount
                viewer.Show()

                ' Show does not block, so the wait gives the viewer time to set HasLoadError; on a
                ' load error the item is deselected and the viewer closed.
                System.Threading.Thread.Sleep(200)

                If viewer.HasLoadError Then
                    AppState.AlternateMenuItems(AppState.DragStartX).IsSelected = False
                    viewer.Close()
                End If
            End If


        Else

            Try

                Dim selectedIndex As Integer = AppState.DragStartX
                ' These two extensions skip the confirmation and IncludeChecked tests entirely.
                If extension = ".chm" Or extension = ".txt" Then
                    HostOpen.Start(filePath)
                Else

                    'エクスプローラーフォルダでは次を確認する
                    If caller = "recから" Then 'recからの場合
                        Dim message As String = IO.Path.GetFileName(filePath)
                        Dim parentName As String = IO.Path.GetDirectoryName(filePath)
                        parentName = IO.Path.GetFileName(parentName)
                        ' The prompt appears only for "recから" with IncludeChecked set; a path that
                        ' is neither folder nor file leaves without opening anything.
                        If IncludeChecked = True Then
                            If IO.Directory.Exists(filePath) Then
                                message = "「" & message & "」フォルダのの親フォルダ" + vbCrLf & "「" & parentName & "」フォルダを開きますか"
                            ElseIf IO.File.Exists(filePath) = True Then
                                message = "「" & message & "」ファイルのの格納フォルダ" + vbCrLf & "「" & parentName & "」フォルダを開きますか"
                            Else
                                Exit Sub
                            End If
                            If AppState.ShowMessage(message, MsgBoxStyle.YesNo) = MsgBoxResult.No Then
                                Exit Sub
                            End If
                        End If
                    End If

                    'エクスプローラーフォルダからの起動
                    If IncludeChecked = True Then
                        If IO.Directory.Exists(filePath) Then  '判定するときはダブルクォーテーションで括らないこと
                            Call System.Diagnostics.Process.Start("explorer.exe", " /select," & filePath)
                        ElseIf IO.File.Exists(filePath) = True Then
                            Call System.Diagnostics.Process.Start("explorer.exe", " /select," & filePath)
                        End If
                    End If


                End If


            Catch ex As Exception
                ' Any exception while checking paths or launching is reported through
                ' NotifyError(1), followed by a half-second pause.
                NotifyError(1)
                System.Threading.Thread.Sleep(500)
            End Try
        End If

    End Sub


    ''' <summary>
    ''' Acts only when the button is released at the press position, so drags do not select;
    ''' _dragStartTime is updated on every release.
    ''' </summary>
    Private Sub HandleThumbnailClick(ByVal sender As Object, ByVal e As MouseEventArgs) Handles ListPanel.MouseUp
        _dragStartTime = Now
        If _mouseDownX = e.X And _mouseDownY = e.Y Then
            If AppState.DropIndex = 0 Then
                Dim filePath As String
                Dim index As Integer = CInt(Int((AppState.DragStartY + _mouseDownY) / AppState.FontSize))
                index = CInt(ComputeAltFrameIndex())
                ' Set before the refreshes and button updates, which read the current selection
                ' from DragStartX.
                AppState.DragStartX = index
                filePath = AppState.AlternateMenuItems(index).Title
                SecondDetailTextBox.Text = filePath
                PictureBox1.Refresh()
                EntryListPicture.Refresh()
                UpdateButtonStates(1)
                UpdateExtensionColor()
                UpdateButtonsState()
                Dim checkLeft As Integer
                Dim x As Integer = e.X
                Dim y As Integer = e.Y
                ' Check column spans checkLeft to checkLeft + FontSize pixels, e.g. ScaleFactor 1,
                ' _dpiScale 1.5, FontSize 16 gives 45 to 61.
                checkLeft = CInt(30 * ScaleFactor * _dpiScale)
                Dim checkWidth As Integer = AppState.FontSize
                Dim overflow As Integer
                ' The first click on an item only remembers it; a later click on the same item
                ' inside the check column opens it and resets _lastSelectedIndex to -1, so
                ' reopening needs two clicks again.
                If _lastSelectedIndex <> AppState.DragStartX Then
                    _lastSelectedIndex = AppState.DragStartX
                ElseIf checkLeft <= x And x <= checkLeft + checkWidth Then
                    ' The static flag keeps its value between calls and stops a second OpenItem
                    ' while one is running, for instance while a modal prompt processes messages;
                    ' that early exit also skips the context menu step.
                    Static _isBusy2 As Boolean = False
                    If _isBusy2 Then
                        Exit Sub
                    End If
                    _isBusy2 = True
                    _lastSelectedIndex = -1
                    Try
                        OpenItem("Fileから")
                    Finally
                        _isBusy2 = False
                    End Try
                End If
                ' Positive when the click lands within FontSize pixels of EntryListPicture's right
                ' edge, e.g. width 300, FontSize 16, X 290 gives 6 and opens the menu at the
                ' cursor.
                overflow = e.X - EntryListPicture.Width + AppState.FontSize
                If overflow > 0 Then
                    ItemContextMenu.Show(System.Windows.Forms.Cursor.Position)
                End If
                ' Each step advances RepeatLimit past its trigger value, so each step's
                ' ShowNavigationStep runs once per time RepeatLimit reaches 4 or 17.
                If AppState.IsChanged Then
                    If AppState.RepeatLimit = 4 Then
                        AppState.RepeatLimit = 5
                        ShowNavigationStep()
                    End If
                    If AppState.RepeatLimit = 17 Then
                        AppState.RepeatLimit = 18
                        ShowNavigationStep()
                    End If
                End If
            End If
            If AppState.DropIndex <> 0 Then
                ' A nonzero DropIndex is reduced to its sign, 1 or -1.
                AppState.DropIndex = Math.Sign(AppState.DropIndex)
                Exit Sub
            End If
        ElseIf AppState.DropIndex <> 0 Then
            ' Releasing at a different spot while DropIndex is nonzero marks the drag as moved.
            AppState.IsDragMoved = True
        End If
    End Sub


End Class

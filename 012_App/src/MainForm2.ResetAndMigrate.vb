' Part of the main form that handles Edge migration, the sort checkbox and a reset button with two
' zones. Migration finds the menu item whose Title equals AppState.EdgeExeName. It then passes
' twice over SelectedEntries: the first pass counts entries whose Arguments equal HelpFileName and
' asks for confirmation, and the second rewrites them to point at that item. After that it
' rebuilds order, references, labels and the schedule in a fixed sequence. The reset button works
' only because MouseDown records where it was pressed before Click runs.
Partial Class MainForm2
    Inherits System.Windows.Forms.Form

    Public Enum SettingOption
        Option0
        Option1
        Option2
        Option3
        Option4
        Option5
        Option6
        Option7
    End Enum
    Public Enum SettingLevel
        Level0
        Level1
        Level2
    End Enum

    Public Structure FloatSet
        Dim Value1 As Single
        Dim Value2 As Single
        Dim Value3 As Single
        Dim Value4 As Single
        Dim Value5 As Single
    End Structure

    Dim arg As Boolean

    Private Sub MigrateMatchingItems(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MigrateToEdgeButton.Click
        Dim exePath As String
        Dim exeOption As String
        Dim edgeIndex As Integer = -1
        Dim i As Integer
        ' Setting i to 100000 pushes it past the loop bound, so the first matching menu item wins.
        For i = 0 To AppState.MenuItems.Length - 1
            Dim exeName As String = AppState.MenuItems(i).Title
            If exeName = AppState.EdgeExeName Then
                edgeIndex = i
                i = 100000
            End If
        Next
        ' With no matching menu item, nothing is asked and nothing changes.
        If edgeIndex < 0 Then
            Exit Sub
        End If
        exePath = AppState.MenuItems(edgeIndex).Title
        exeOption = AppState.MenuItems(edgeIndex).ExeOption

        Dim pass As Integer
        ' Pass 1 only counts matches, so the user sees the count before anything is written. Pass
        ' 2 rewrites the same matches.
        For pass = 1 To 2
            Dim matchCount As Integer = 0
            Dim j As Integer
            For j = 0 To AppState.SelectedEntries.Length - 1
                Dim entryName As String = AppState.SelectedEntries(j).Arguments
                If entryName = AppState.HelpFileName Then
                    matchCount += 1
                    If pass = 2 Then
                        ' Title takes the item's Path, Width holds its index in MenuItems, and
                        ' Arguments holds its Title.
                        AppState.SelectedEntries(j).Title = AppState.MenuItems(edgeIndex).Path
                        AppState.SelectedEntries(j).Width = edgeIndex
                        AppState.SelectedEntries(j).Arguments = exePath
                        AppState.SelectedEntries(j).ExeOption = exeOption
                    End If
                End If
            Next
            ' With zero matches, no prompt appears. Pass 2 then changes nothing, but the rebuild
            ' sequence below still runs.
            If pass = 1 And matchCount >= 1 Then
                ' Any answer other than Yes returns before pass 2, which leaves all entries
                ' untouched.
                If AppState.ShowMessage(matchCount & "個の該当項目をｲﾝﾀｰﾈｯﾄｴｸｽﾌﾟﾛｰﾗからEDGEに移行させますか", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                Else
                    Return
                End If
            End If
        Next
        arg = True
        Call SortExecutables()
        AppState.TimerInstance.ResetAndCountReferences()
        Call ResolveReferences()
        AppState.TimerInstance.BuildDisplayLabels()
        Call RefreshSchedule()
        Call ClearSchedule()
        DirtyFirstList = True
    End Sub

    Private Sub SyncCheckedOption(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SixthCheckBox2.CheckedChanged
        AppState.IsSorted = SixthCheckBox2.Checked

    End Sub

    Private Sub RunReset(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FourthButton2.Click
        'MsgBoxResult	列挙型
        'MsgBoxStyle	列挙型
        Dim message As String
        ' This flag is set by the MouseDown handler below, which fires before Click.
        If _strongResetArmed = True Then
            FourthButton2.BackColor = Color.Red
            FourthButton2.Text = "強リセット"
            FourthButton2.Refresh()
            ' The tabs stay disabled while the prompts are open, and they are enabled again
            ' whatever the answer.
            MainTabControl.Enabled = False
            message = "保存されている全部の予備保存設定も跡形もなく削除してダウンロード直後に戻しますか"
            If AppState.ShowMessage(message, MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                message = "跡形もなく削除すると元には戻せませんが本当にいいですか"
                ' A strong reset needs two Yes answers in a row. A medium reset needs one.
                If AppState.ShowMessage(message, MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                    ResetToDefaults(True)
                    _hasRecords = False
                End If
            End If
            MainTabControl.Enabled = True
        Else
            FourthButton2.BackColor = Color.Yellow
            FourthButton2.Text = "中リセット"
            FourthButton2.Refresh()
            MainTabControl.Enabled = False
            Dim confirmText As String = "予備保存設定はそのまま残して" & vbCrLf & "全てのEXE,ファイル,オプション,時刻項目を削除して初期状態に戻しますか"
            If AppState.ShowMessage(confirmText, MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                ResetToDefaults(False)
                _hasRecords = False
            End If
            MainTabControl.Enabled = True
        End If
        ' The button's colour and text are restored on every path.
        FourthButton2.BackColor = System.Windows.Forms.Control.DefaultBackColor
        FourthButton2.Text = "強/中リセット"
        FourthButton2.Refresh()

    End Sub

    Private Sub TrackResetArea(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles FourthButton2.MouseDown
        Dim clickX As Integer = e.X
        ' The left two-fifths arms the strong reset. For a width of 200 the limit is 80.0, so x =
        ' 79 is strong and x = 80 is medium.
        If clickX < FourthButton2.Width / 5 * 2 Then
            _strongResetArmed = True
        Else
            _strongResetArmed = False
        End If
    End Sub


End Class

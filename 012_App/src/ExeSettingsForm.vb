''' <summary>
''' Edits the menu entry at AppState.MenuItems(AppState.ClickCount): its extension category (Level),
''' its extension list, its icon and a seconds value (Weight). Load fills the category combo and
''' selects the entry's Level, which fires SelectedIndexChanged to build the extension text and
''' re-mark AppState.AlternateMenuItems through EXE設定読込中変更. Load then decides from the entry's Title
''' whether the category may be edited. Only titles outside the known built-in names get an editable
''' combo and the 半透明Viewer check. The EXE設定読込中 flag stays True until Load ends, so values set while
''' loading are not written back.
''' </summary>
Public Class ExeSettingsForm
    ''' <summary>
    ''' While True, SecondsNumeric changes are ignored, so loading Weight into the control does not
    ''' write it back.
    ''' </summary>
    Private EXE設定読込中 As Boolean = True
    Private Sub Form_Exe_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        AppState.MainFormInstance.bsu()
        AppState.MainFormInstance.bdg = False
    End Sub
    Private Sub Form_File_Exe設定_Load(sender As Object, e As EventArgs) Handles Me.Load
        AppState.MainFormInstance.bdg = True
        ExtensionTextBox.Font = New Font("ＭＳ 明朝", 14, FontStyle.Bold)
        ' Combo order must match the first index of Extensions and the Level values.
        TypeComboBox.Items.Clear()
        ' Each combo index equals its position in CategoryNames, so SelectedIndex can be used
        ' directly as Level and as the first index of Extensions.
        For i As Integer = 0 To AppState.SettingsInstance.CategoryNames.Length - 1
            TypeComboBox.Items.Add(AppState.SettingsInstance.CategoryNames(i))
        Next
        ' Level must lie between 0 and CategoryNames.Length - 1, or setting SelectedIndex below
        ' raises ArgumentOutOfRangeException.
        Dim EXE種類 As Integer = AppState.MenuItems(AppState.ClickCount).Level
        ' After Items.Clear the index is -1, so this raises SelectedIndexChanged and fills the
        ' extension list. It runs before the combo is disabled, so Level is written back unchanged.
        TypeComboBox.SelectedIndex = EXE種類
        ExtensionTextBox.Refresh()
        EXE設定読込中変更()
        Me.Location = AppState.MainFormInstance.Location
        ' The form opens 16 pixels up and left of the main form, clamped at the screen edge; a
        ' main form at (10, 100) gives (0, 84).
        Dim 公式オフセット As Integer = 16
        Dim 補正後 As Integer = AppState.MainFormInstance.Left - 公式オフセット
        Dim y補正後 As Integer = AppState.MainFormInstance.Top - 公式オフセット
        If 補正後 < 0 Then 補正後 = 0
        If y補正後 < 0 Then y補正後 = 0
        Me.Location = New Point(補正後, y補正後)
        Dim EXE名 As String = ""
        Dim アイコンファイル名 As String = ""
        ExtensionTextBox.ReadOnly = True
        EXE名 = AppState.MenuItems(AppState.ClickCount).Title
        アイコンファイル名 = AppState.MenuItems(AppState.ClickCount).Tooltip
        TypeComboBox.Enabled = False
        ' An empty title or any listed built-in name leaves the combo disabled, so Level stays
        ' fixed. The label then shows the Tooltip, or "MicrosoftEdge" for the Edge entry.
        Select Case EXE名
            Case ""
            Case AppState.FileInfoExeName
            Case AppState.ViewerCommandExeName
            Case AppState.SemiTransparentViewerExeName
            Case AppState.SimpleTimerExeName
            Case AppState.TracingPaperExeName
            Case AppState.GridPaperExeName
            Case AppState.RunOnlyExeName
            Case AppState.ShortMusicExeName
            Case AppState.ShortVideoExeName
            Case AppState.ShortTimerExeName
            Case AppState.ViewerCommandLine
            Case AppState.TimerCommandLine
            Case AppState.HelpFileName
            Case AppState.EdgeExeName
                アイコンファイル名 = "MicrosoftEdge"
            Case AppState.HibernateExeName
            Case AppState.ShortcutFileName
            Case Else

                ' Only titles not listed above get an editable category, and the label shows just
                ' the file-name part of the path.
                TypeComboBox.Enabled = True
                アイコンファイル名 = System.IO.Path.GetFileName(EXE名)
                半透明確認(EXE名)
        End Select

        SecondsNumeric.Value = CDec(AppState.MenuItems(AppState.ClickCount).Weight)
        ' A zero Weight defaults to 4 seconds when the first 9 characters of the name are
        ' "半透明Viewer". Padding with '#' stops shorter names from matching, so "半透明Viewer2" matches
        ' and "半透明" does not.
        If SecondsNumeric.Value = 0D Then
            Dim 本来の名前 As String = System.IO.Path.GetFileNameWithoutExtension(EXE名)
            If Mid(本来の名前 & "############", 1, 9) = Mid("半透明Viewer", 1, 9) Then
                SecondsNumeric.Value = 4D
                AppState.MenuItems(AppState.ClickCount).Weight = 4
            End If
        End If

        ' If NormalBitmap is Nothing, Clone raises, and the form falls back to NormalIcon with the
        ' label "不可".
        Try
            IconPictureBox.Image = CType(AppState.MenuItems(AppState.ClickCount).NormalBitmap.Clone, Image)
            ExeFileNameLabel.Text = アイコンファイル名
        Catch ex As Exception
            IconPictureBox.Image = CType(AppState.NormalIcon.Clone, Image)
            ExeFileNameLabel.Text = "不可"
        End Try
        EXE設定読込中 = False
    End Sub
    Private Sub ComboBox拡張子種類_DropDownClosed(sender As Object, e As EventArgs) Handles TypeComboBox.DropDownClosed
        AppState.MainFormInstance.bbq = False
    End Sub
    Private Sub ComboBox拡張子種類_MouseDown(sender As Object, e As MouseEventArgs) Handles TypeComboBox.MouseDown
        AppState.MainFormInstance.bbq = True
    End Sub
    Private Sub ComboBox拡張子種類_SelectedIndexChanged(sender As Object, e As EventArgs) Handles TypeComboBox.SelectedIndexChanged
        AppState.MainFormInstance.bbq = False
        Dim 型 As String = CStr(TypeComboBox.SelectedItem)
        Dim EXE種類 As Integer = TypeComboBox.SelectedIndex
        Dim c As String = ""
        ' Non-empty extensions are joined with spaces and blanks are skipped, so "jpg", "", "png"
        ' becomes "jpg png ".
        For ii As Integer = 1 To AppState.SettingsInstance.MaxExtensionCount
            Dim RR As String = AppState.SettingsInstance.Extensions(EXE種類, ii)
            If RR <> "" Then
                c = c & RR & " "
            End If
        Next
        If 型 = "なし" Or 型 = "フォルダ" Then
            c = 型
        End If
        ExtensionTextBox.Text = c
        ExtensionTextBox.Refresh()
        ' Level is written only while the combo is enabled, so selecting it during Load or for
        ' built-in entries stores nothing.
        If TypeComboBox.Enabled Then
            AppState.MenuItems(AppState.ClickCount).Level = EXE種類
        End If
        EXE設定読込中変更()
        AppState.MainFormInstance.cmh()
    End Sub
    ''' <summary>
    ''' AlternateMenuItems(0) is always marked. With ClickCount 0 every item is marked. For the
    ''' others, Level 0 marks none, Level 1 marks all, and Level 2 marks checked items.
    ''' </summary>
    Private Sub EXE設定読込中変更()
        Dim EXE種類 As Integer
        If AppState.ClickCount = 0 Then
            For i As Integer = 0 To AppState.AlternateMenuItems.Length - 1
                AppState.AlternateMenuItems(i).dvx = True
            Next
            Return
        End If
        EXE種類 = AppState.MenuItems(AppState.ClickCount).Level
        AppState.AlternateMenuItems(0).dvx = True
        For i As Integer = 1 To AppState.AlternateMenuItems.Length - 1
            Dim 拡張子名 As String = AppState.AlternateMenuItems(i).Caption
            Dim GOOD As String
            If 拡張子名 <> "" Then
                拡張子名 = 拡張子名.ToLower()
            End If
            AppState.AlternateMenuItems(i).dvx = False
            If EXE種類 <> 0 Then
                If EXE種類 = 1 Then
                    AppState.AlternateMenuItems(i).dvx = True

                ElseIf EXE種類 = 2 AndAlso AppState.AlternateMenuItems(i).IsChecked Then
                    AppState.AlternateMenuItems(i).dvx = True

                Else
                    For ii As Integer = 1 To AppState.SettingsInstance.MaxExtensionCount
                        GOOD = AppState.SettingsInstance.Extensions(EXE種類, ii)
                        ' Unlike the text list, this scan stops at the first blank, so extensions
                        ' placed after a gap never match.
                        If GOOD = "" Then Exit For
                        If GOOD.ToLower = 拡張子名 Then
                            AppState.AlternateMenuItems(i).dvx = True
                            Exit For
                        End If
                    Next
                End If
            End If
        Next
    End Sub
    Private Sub 半透明確認(ByVal EXE名 As String)
        Dim 本来の名前 As String = System.IO.Path.GetFileNameWithoutExtension(EXE名)
        ' If a 半透明Viewer entry is still at category 0 or 1, it is moved to category 3; any other
        ' category is kept.
        If Mid(本来の名前 & "          ", 1, 9) = "半透明Viewer" Then
            Dim 種類 As Integer = AppState.MenuItems(AppState.ClickCount).Level
            ' Setting Level before SelectedIndex makes the change handler write 3, not the old type.
            If 種類 = 0 Or 種類 = 1 Then
                種類 = 3
                AppState.MenuItems(AppState.ClickCount).Level = 種類
                TypeComboBox.SelectedIndex = 種類
                ExtensionTextBox.Refresh()
                EXE設定読込中変更()
            End If
        End If
    End Sub
    Private Sub NumericUpDown数秒前_ValueChanged(sender As Object, e As EventArgs) Handles SecondsNumeric.ValueChanged
        If EXE設定読込中 Then Return
        ' CInt rounds to even, so 2.5 becomes 2.
        AppState.MenuItems(AppState.ClickCount).Weight = CInt(SecondsNumeric.Value)
    End Sub
End Class

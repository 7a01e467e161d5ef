''' <summary>
''' Reloads the main form's presets and launch records, copies those records into the combo box, and
''' closes on Select or Force Exit. While the combo is being used, the main form's list選択中 flag is
''' set, and it is cleared when the drop-down closes or an entry is picked. Force Exit also sets
''' Terminated, which distinguishes it from a normal close.
''' </summary>
Public Class NameSelectionForm
    Private 一回目 As Boolean = True
    Public Terminated As Boolean = False
    Public Sub New()
        InitializeComponent()
    End Sub
    Private Sub Form設定破壊強制終了焦点為_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.FolderComboBox.Items.Clear()
        AppState.MainFormInstance.ログ_起動記録.Items.Clear()
        AppState.MainFormInstance.RefreshPresetList()
        AppState.MainFormInstance.ログ記録iniを読む()
        For I = 0 To (AppState.MainFormInstance.ログ_起動記録.Items.Count - 1)
            Dim aaa As String = CStr(AppState.MainFormInstance.ログ_起動記録.Items(I))
            Me.FolderComboBox.Items.Add(aaa)
        Next
        ' With two or more entries, Select waits for an explicit pick; otherwise it keeps its
        ' designer state.
        If Me.FolderComboBox.Items.Count >= 2 Then
            Me.SelectButton.Enabled = False
        End If
        一回目 = False
    End Sub
    Private Sub FolderComboBox_DropDownClosed(sender As Object, e As EventArgs) Handles FolderComboBox.DropDownClosed
        AppState.MainFormInstance.list選択中 = False
    End Sub
    Private Sub FolderComboBox_MouseDown(sender As Object, e As MouseEventArgs) Handles FolderComboBox.MouseDown
        AppState.MainFormInstance.list選択中 = True
    End Sub
    Private Sub FolderComboBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles FolderComboBox.SelectedIndexChanged
        ' This skips index changes made while Load is still running.
        If 一回目 = True Then
            Exit Sub
        End If
        Me.SelectButton.Enabled = True
        AppState.MainFormInstance.list選択中 = False
    End Sub
    Private Sub SelectButton_Click(sender As Object, e As EventArgs) Handles SelectButton.Click
        Me.Close()
    End Sub
    Private Sub ForceExitButton_Click(sender As Object, e As EventArgs) Handles ForceExitButton.Click
        ' Set before Close so the flag is already true when the form closes.
        Terminated = True
        Me.Close()
    End Sub
End Class

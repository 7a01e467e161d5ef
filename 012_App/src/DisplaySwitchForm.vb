' Lets the user toggle four AppState settings with corner-named check boxes and, when a box turns
' on, flashes a shared OpenPopupForm in the matching screen corner. Load copies the current
' AppState values into the boxes first. Until that is done, e_preaction_flag stays True, so the
' CheckedChanged events that Load raises update AppState without showing the popup. Each handler
' writes its box into AppState and calls class_showname only when the box became checked.
Option Explicit On
Public Class DisplaySwitchForm
    ''' <summary>
    ''' True until Load finishes, so the popup is suppressed while the boxes are being initialized.
    ''' </summary>
    Private e_preaction_flag As Boolean = True
    ''' <summary>
    ''' One popup instance is reused for every corner; class_showname moves it, shows it and hides
    ''' it.
    ''' </summary>
    Private class_fname As New OpenPopupForm
    Private Sub CheckBox左下_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BottomLeftCheckBox.CheckedChanged
        AppState.AutoStart = BottomLeftCheckBox.Checked
        If AppState.AutoStart Then class_showname("左下")
    End Sub
    Private Sub CheckBox右下_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BottomRightCheckBox.CheckedChanged
        AppState.ShowBottomRight = BottomRightCheckBox.Checked
        If AppState.ShowBottomRight Then class_showname("右下")
    End Sub
    Private Sub CheckBox左上_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TopLeftCheckBox.CheckedChanged
        AppState.ConfirmDelete = TopLeftCheckBox.Checked
        If AppState.ConfirmDelete Then class_showname("左上")
    End Sub
    Private Sub CheckBox右上_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TopRightCheckBox.CheckedChanged
        AppState.IsFloating = TopRightCheckBox.Checked
        If AppState.IsFloating Then class_showname("右上")
    End Sub

    Private Sub Form表示スイッチ_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        BottomLeftCheckBox.Checked = AppState.AutoStart
        BottomRightCheckBox.Checked = AppState.ShowBottomRight
        TopLeftCheckBox.Checked = AppState.ConfirmDelete
        TopRightCheckBox.Checked = AppState.IsFloating
        e_preaction_flag = False
    End Sub

    Private Sub class_showname(ByVal posichar As String)
        If e_preaction_flag Then
            Exit Sub
        End If
        Dim x As Integer, y As Integer
        ' Corners come from AppState.ScreenWidth and ScreenHeight minus the popup size; an
        ' unmatched string leaves x and y at 0, the top-left corner.
        Select Case posichar
            Case "左上"
                x = 0
                y = 0
            Case "左下"
                x = 0
                ' Puts the popup's bottom edge at AppState.ScreenHeight.
                y = AppState.ScreenHeight - class_fname.Height
            Case "右上"
                x = AppState.ScreenWidth - class_fname.Width
                y = 0
            Case "右下"
                x = AppState.ScreenWidth - class_fname.Width
                y = AppState.ScreenHeight - class_fname.Height
        End Select
        class_fname.Location = New Point(x, y)
        class_fname.Show()
        class_fname.Opacity = 1.0#
        class_fname.IsPopupVisible = True
        class_fname.Location = New Point(x, y)
        class_fname.Refresh()
        ' The animation runs on the UI thread with Thread.Sleep, so each Refresh is needed to
        ' repaint before the next sleep. The call blocks for about 150 + 2 × 22 × 20 ms, roughly
        ' one second.
        System.Threading.Thread.Sleep(150)
        For blinkcount As Integer = 1 To 2
            Dim wait As Single = 0.1!
            Dim sleep As Integer = 20
            For i As Single = 1.0! To 0.0! Step -wait
                class_fname.Opacity = i
                class_fname.Refresh()
                System.Threading.Thread.Sleep(sleep)
            Next
            For i As Single = 0.0! To 1.0! Step wait
                class_fname.Opacity = i
                class_fname.Refresh()
                System.Threading.Thread.Sleep(sleep)
            Next
        Next
        ' Opacity is reset to fully opaque before hiding, so the next Show starts visible.
        class_fname.Opacity = 1.0#
        class_fname.IsPopupVisible = False
        class_fname.Hide()
    End Sub
End Class

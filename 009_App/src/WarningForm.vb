''' <summary>
''' Stretches the label to the full client width and fills the client area below it with the text
''' box. This happens once after the form is shown on load, and again each time a user resize ends;
''' the form icon is also set from the executable.
''' </summary>
Public Class WarningForm
    Private Sub WarningForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Icon = System.Drawing.Icon.ExtractAssociatedIcon(System.Windows.Forms.Application.ExecutablePath)
        '表示
        Me.Show()
        Me.MessageLabel.Width = Me.ClientSize.Width
        Me.MessageTextBox.Width = Me.ClientSize.Width
        Me.MessageTextBox.Height = Me.ClientSize.Height - Me.MessageLabel.Height
    End Sub
    Private Sub WarningForm_ResizeEnd(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.ResizeEnd
        Me.MessageLabel.Width = Me.ClientSize.Width
        Me.MessageTextBox.Width = Me.ClientSize.Width
        Me.MessageTextBox.Height = Me.ClientSize.Height - Me.MessageLabel.Height
    End Sub
End Class

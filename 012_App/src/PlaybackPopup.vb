''' <summary>
''' The help popup that MainForm2 shows beside the hover check box (MainForm2._popupWindow):
''' written from its callers, a borderless window holding one read-only text box.
''' </summary>
Public Class PlaybackPopup
    Inherits System.Windows.Forms.Form

    Friend WithEvents HelpTextBox As System.Windows.Forms.TextBox

    Public Sub New()
        HelpTextBox = New System.Windows.Forms.TextBox
        HelpTextBox.Multiline = True
        HelpTextBox.ReadOnly = True
        HelpTextBox.Dock = DockStyle.Fill
        Me.Controls.Add(HelpTextBox)
        Me.FormBorderStyle = FormBorderStyle.None
        Me.ShowInTaskbar = False
        Me.StartPosition = FormStartPosition.Manual
        Me.TopMost = True
        Me.ClientSize = New System.Drawing.Size(300, 80)
    End Sub

End Class

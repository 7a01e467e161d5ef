''' <summary>
''' The start-up helper window (AppState.MainHelper): written from its callers, which only show,
''' minimise and hide it while MainForm starts; it is a plain form.
''' </summary>
Public Class SplashForm
    Inherits System.Windows.Forms.Form

    Public Sub New()
        Me.Text = "EXE起動時刻管理"
        Me.ClientSize = New System.Drawing.Size(200, 40)
        Me.StartPosition = FormStartPosition.CenterScreen
    End Sub

End Class

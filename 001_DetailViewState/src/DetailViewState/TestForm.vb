' Opens a new MainForm instance each time this form loads.
Namespace DetailViewState
Public Class TestForm

    Private Sub TestForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) _
              Handles MyBase.Load

        Dim f0 As MainForm = New MainForm
        f0.Show()

    End Sub

End Class
End Namespace

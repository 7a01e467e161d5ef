Namespace My
    ' The start: the program opens the default instance of MainForm (DescriptionForm reaches it as My.Forms.MainForm).
    Partial Friend Class MyApplication
        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.App.Options.MainForm
        End Sub
    End Class
End Namespace

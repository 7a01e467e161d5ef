Namespace My

    Partial Friend Class MyApplication

        Public Sub New()
            MyBase.New(Global.Microsoft.VisualBasic.ApplicationServices.AuthenticationMode.Windows)
            Me.IsSingleInstance = False
            Me.EnableVisualStyles = True
            Me.SaveMySettingsOnExit = True
            Me.ShutDownStyle = Global.Microsoft.VisualBasic.ApplicationServices.ShutdownMode.AfterMainFormCloses
        End Sub

        ' The default instance: each notice's end signal reaches this same form through My.Forms.
        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.ExeStartupCheck.ExeTestForm
        End Sub
    End Class
End Namespace

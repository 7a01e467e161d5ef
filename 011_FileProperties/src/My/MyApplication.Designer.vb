Namespace My

    Partial Friend Class MyApplication

        Public Sub New()
            MyBase.New(Global.Microsoft.VisualBasic.ApplicationServices.AuthenticationMode.Windows)
            Me.IsSingleInstance = False
            Me.EnableVisualStyles = True
            Me.SaveMySettingsOnExit = True
            Me.ShutDownStyle = Global.Microsoft.VisualBasic.ApplicationServices.ShutdownMode.AfterMainFormCloses
        End Sub

        ' The default instance: CommandLineLoader changes this same form through My.Forms.ClockForm
        ' while ClockForm_Load runs.
        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.FileProperties.ClockForm
        End Sub
    End Class
End Namespace

Namespace Settings
    ''' <summary>
    ''' The My objects under the names that the code uses: Application = My.Application,
    ''' DisplayHelper = My.Computer, MainWindowHost = My.Forms. A class, not a module, so that
    ''' no name of it stands beside System.Windows.Forms.Application.
    ''' </summary>
    Friend NotInheritable Class AppHost

        Friend Shared ReadOnly Property Application() As Global.App.My.MyApplication
            Get
                Return Global.App.My.MyProject.Application
            End Get
        End Property

        Friend Shared ReadOnly Property DisplayHelper() As Global.App.My.MyComputer
            Get
                Return Global.App.My.MyProject.Computer
            End Get
        End Property

        Friend Shared ReadOnly Property MainWindowHost() As Global.App.My.MyProject.MyForms
            Get
                Return Global.App.My.MyProject.Forms
            End Get
        End Property

    End Class
End Namespace

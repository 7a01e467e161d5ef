' Holds the process command-line text and one shared VideoPlayerForm instance.
Namespace Startup
Module ProgramState


    Public CommandLine As String = Command()

    Public Controller As New VideoPlayerForm
End Module
End Namespace

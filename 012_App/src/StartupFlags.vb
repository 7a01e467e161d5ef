''' <summary>
''' One process-wide Boolean flag that starts False.
''' </summary>
Module StartupFlags
    Public _startupDone As Boolean = False
End Module

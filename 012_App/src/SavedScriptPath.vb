Module SharedState3
    Public _scratchText As String = ""
End Module

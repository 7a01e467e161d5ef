Namespace DetailViewState
Module SharedState

    Public Structure RecordEntry
        Dim Index As Integer
        Dim Flags As Long
        Dim Tag As Integer
        Dim Label As String
    End Structure

    ''' <summary>
    ''' Bounds are inclusive, giving 1025 flags; only 0 to 1023 are saved to file.
    ''' </summary>
    Public BitFlags(1024) As Boolean

    Public LastMessage As String
    Public IsLoaded As Boolean

    Public ListFont As Font

    Public ScaleFactor As Single

    Public WindowLeft As Integer
    Public WindowTop As Integer

    Public SavedLayout As RecordEntry

End Module
End Namespace

' Shared storage at module level for the flag array, the window coordinates and display values.
Namespace DetailViewState
Module SharedState

    Public Structure RecordEntry
        Dim FrameCount As Integer
        Dim TotalDelay As Long
        Dim AverageDelay As Integer
        Dim FrameRateText As String
    End Structure

    ''' <summary>
    ''' DetailViewSettings packs indices 0 to 1023, sixteen per saved word.
    ''' </summary>
    Public BitFlags(1024) As Boolean

    Public WindowsVersion As String
    Public IsWindowsXP As Boolean

    Public ListFont As Font

    Public ScaleFactor As Single

    Public WindowLeft As Integer
    Public WindowTop As Integer

    Public FrameInfo As RecordEntry

End Module
End Namespace

''' <summary>
''' Holds one shared, writable start date visible across the project.
''' </summary>
Module DateDefaults
    ''' <summary>
    ''' Reads as DateTime.MinValue until some code assigns it.
    ''' </summary>
    Public StartDate As DateTime
End Module

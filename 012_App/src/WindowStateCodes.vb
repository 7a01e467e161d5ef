' Shared codes for the window view mode, a reserved value, and on/off toggle states.
Option Explicit On
Module SharedState2
    Public WindowStateCode As Integer = 0
    Public ReservedCode As Integer = 0
    Public Enum ViewMode As Integer
        [Default] = 0
        Compact = 1
        Expanded = 2
    End Enum
    Public Enum ToggleState As Integer
        Off = 0
        [On] = 1
    End Enum

End Module

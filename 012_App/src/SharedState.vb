' Module-level bitmaps, size limits, layout flags and two enums, held once for the whole process
' so code anywhere in the program shares the same values.
Option Explicit On
Option Strict On

Module SharedState

    Public SmallPanelBitmap As Bitmap = New Bitmap(96, 120)

    Public LargeIconBitmap As Bitmap = New Bitmap(128, 128)

    Public SmallIconBitmap As Bitmap = New Bitmap(96, 120)

    Public ThumbnailBitmap As Bitmap = New Bitmap(96, 120)

    Public ExtraLargeIconBitmap As Bitmap = New Bitmap(128, 128)

    Public DefaultIconSize As Integer = 128

    Public IconSizeLimit As Integer = 128

    Public UseCustomLayout As Boolean = False

    ''' <summary>
    ''' StartupSettings saves and restores TileColumns and StartupIndex, and its ResetDefaults
    ''' replaces these initial 0 values with 4 and 3.
    ''' </summary>
    Public TileColumns As Integer = 0
    Public ShowHidden As Boolean = False

    Public MinIconSize As Integer = 128
    Public MaxWidth As Integer = 400

    Public AlwaysOnTop As Boolean = False

    Public EnableAnimation As Boolean = True

    Public StartupIndex As Integer = 0

    Public Enum ViewKind As Integer
        Tiles = 0
        List = 1
        Details = 2
        Icons = 3
        Large = 4
    End Enum

    Public Enum BorderKind As Integer
        None = 0
        Thin = 1
        Thick = 2
        [Double] = 3
    End Enum

End Module

''' <summary>
''' Holds the viewer's current settings as module-level fields that other code reads and writes
''' directly. SettingsFile reads them when saving and assigns them when loading or resetting, so the
''' initial values here hold only until its Initialize runs; Transparency, for example, starts at
''' 100 here but becomes 50 after a reset.
''' </summary>
Module ViewerOptions

    Public Preferences As New d

    ''' <summary>
    ''' Order here has no effect on the file; SettingsFile fixes each value's line position in
    ''' CollectValues and ApplyValues.
    ''' </summary>
    Public IsJapanese As Boolean = True
    Public EdgePosition As String = ""
    Public Zoom As Integer = 0
    Public DisplaySeconds As Integer = 0
    Public Transparency As Integer = 100
    Public IsSeeThrough As Boolean = False
    Public IsFullScreen As Boolean = False
    Public SizePercent As Integer = 100
    Public CenterX As Integer = 0
    Public CenterY As Integer = 0
    Public WatermarkText As String = ""
    Public IsHourlyChime As Boolean = False
    Public IsFadeInOut As Boolean = False
    Public IsEdgePositionOn As Boolean = False
    Public IsZoomOn As Boolean = False
    Public IsDisplayTimeOn As Boolean = False
    Public IsTransparencyOn As Boolean = False
    Public IsShapeOn As Boolean = False
    Public IsSizeOn As Boolean = False
    Public IsCenterPositionOn As Boolean = False
    Public IsTextOn As Boolean = False
    Public TextTransparency As Integer = 100
    Public TextColor As String = "黒"
    Public TextColorIndex As Integer = 0
    Public IsFontOn As Boolean = False
    Public IsFontBold As Boolean = False
    Public IsFontItalic As Boolean = False
    Public IsFontUnderlined As Boolean = False
    Public FontName As String
    Public IsClockOn As Boolean = False
    Public IsClockTicks As Boolean = True
    Public IsClockDigits As Boolean = True
    Public IsClockSeconds As Boolean = True
    Public IsSaveAndExit As Boolean = False
    ''' <summary>
    ''' SettingsFile neither saves nor loads IsLaunchedFromViewerFolder, IsTimingOn or DefaultFontName, so they start
    ''' from these values each run.
    ''' </summary>
    Public IsLaunchedFromViewerFolder As Boolean = False


    Enum ColorChannel
        Primary
        Secondary
        Tertiary
        Quaternary
        Quinary
        Senary
        Septenary
        Octonary
    End Enum
    ''' <summary>
    ''' Shape and DefaultFontName start as Nothing and TintMode as 0 until loaded or reset.
    ''' </summary>
    Public Shape As String
    Public TintMode As Integer
    Public DefaultFontName As String
    Public IsTimingOn As Boolean = False
    Public IsTintOn As Boolean = False
    Public IsMaskOn As Boolean = False
    Public MaskNumber As Integer = 0
    Public IsMaskInverted As Boolean = False
    Public IsMaskMinOpacityOn As Boolean = False
    Public MaskMinOpacity As Integer = 0
    ''' <summary>
    ''' SettingsFile uses this as a directory path and its Initialize creates it if missing;
    ''' SettingsFile adds a backslash before the file name, so the trailing underscore is part of
    ''' the folder name itself.
    ''' </summary>
    Public StoragePrefix As String = System.Environment.GetFolderPath(System.Environment.SpecialFolder.ApplicationData) & "\Galrero\半透明Viewer_"  'ディレクトリ名
End Module

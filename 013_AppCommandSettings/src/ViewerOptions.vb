Module ViewerOptions

    Public Preferences As New d

    ''' <summary>
    ''' These initial values hold until SettingsFile.Initialize loads the file or applies
    ''' ResetToDefaults.
    ''' </summary>
    Public IsEnabled As Boolean = True
    Public Anchor As String = ""
    Public Opacity As Integer = 0
    Public Thickness As Integer = 0
    Public Brightness As Integer = 100
    Public IsInverted As Boolean = False
    Public IsOutlined As Boolean = False
    Public Strength As Integer = 100
    Public Radius As Integer = 0
    Public Softness As Integer = 0
    Public WatermarkText As String = ""
    Public IsBold As Boolean = False
    Public IsItalic As Boolean = False
    Public IsUnderlined As Boolean = False
    Public IsShadowed As Boolean = False
    Public IsGlowing As Boolean = False
    Public IsFrameVisible As Boolean = False
    Public IsPreviewEnabled As Boolean = False
    Public IsHalfTone As Boolean = False
    Public IsDithered As Boolean = False
    Public IsSmoothed As Boolean = False
    Public Alpha As Integer = 100
    Public TextColor As String = "黒"
    Public Angle As Integer = 0
    Public IsCompact As Boolean = False
    Public IsAutoSave As Boolean = False
    Public IsLocked As Boolean = False
    Public IsHidden As Boolean = False
    Public LastPresetName As String
    Public IsMirrored As Boolean = False
    Public IsWrapping As Boolean = True
    Public IsAnimated As Boolean = True
    Public IsAntiAliased As Boolean = True
    Public IsTransparentBackground As Boolean = False
    ''' <summary>
    ''' SettingsFile neither saves nor loads IsExtraEnabled, IsPinned or PresetName, so they start
    ''' from these values each run.
    ''' </summary>
    Public IsExtraEnabled As Boolean = False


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
    ''' EdgeEffect and PresetName start as Nothing and Rotation as 0 until loaded or reset.
    ''' </summary>
    Public EdgeEffect As String
    Public Rotation As Integer
    Public PresetName As String
    Public IsPinned As Boolean = False
    Public IsDouble As Boolean = False
    Public IsHorizontal As Boolean = False
    Public Padding As Integer = 0
    Public IsVertical As Boolean = False
    Public IsReversed As Boolean = False
    Public Gap As Integer = 0
    ''' <summary>
    ''' Under the roaming application-data folder. The trailing underscore is part of the folder
    ''' name, and SettingsFile keeps its .dat file inside it.
    ''' </summary>
    Public StoragePrefix As String = System.Environment.GetFolderPath(System.Environment.SpecialFolder.ApplicationData) & "\Galrero\半透明Viewer_"  'ディレクトリ名
End Module

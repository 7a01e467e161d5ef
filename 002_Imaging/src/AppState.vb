''' <summary>
''' Process-wide shared state that the other classes read and write directly. SettingsFile copies
''' ImageFolder through RefreshOnStart to and from its settings file. TransparentForm.SetBitmap
''' draws CurrentBitmap with OverlayAlpha at WorkAreaLeft/WorkAreaTop. TransparentWindow and
''' Settings are created when the module is first touched, so both objects exist before any caller
''' uses them.
''' </summary>
Module AppState
    Public WorkAreaWidth As Integer
    Public WorkAreaHeight As Integer
    Public WorkAreaLeft As Integer
    Public WorkAreaTop As Integer
    Public CurrentBitmap As System.Drawing.Bitmap
    Public ImageBitmap As System.Drawing.Bitmap
    Public FitMode As Integer
    Public ImageAlpha As Integer
    Public OsName As String
    Public ImageFolder As String
    Public IntervalText As String
    Public TransparentWindow As New TransparentForm
    Public OverlayAlpha As Integer = 128
    Public ChangeInterval As Integer = 30
    Public ShowOverlay As Boolean = True
    Public IsLoading As Boolean = True
    Public LeftOffset As Integer = 0
    Public CountdownStart As Integer = 0
    Public ChangeDeadline As Integer = 0
    Public CurrentSecond As Integer = 0
    Public MaxAlpha As Integer = 100
    Public IdleSince As Date = Now
    Public IsBusy As Boolean = False
    Public ViewerSettingsPath As String = Application.StartupPath & "\Viewer初期設定.dat"
    Public AutoStart As Boolean = False
    ''' <summary>
    ''' SettingsFile.LoadOrCreate appends its own subfolder to this value in place, so every reader
    ''' after that call sees the longer path.
    ''' </summary>
    Public UserDataFolder As String = System.Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)
    Public IsDirty As Boolean = False
    Public ImageIndex As Integer = 0
    Public ShuffleSeed As Integer = 0
    Public OpacityPercent As Integer = 50
    Public AutoChange As Boolean = True
    Public SoundOn As Boolean = False
    Public RandomOrder As Boolean = True
    Public RefreshOnStart As Boolean = False
    Public Settings As New SettingsFile

    Public Enum SlotKind As Integer
        Slot0 = 0
        Slot1 = 1
        Slot2 = 2
        Slot3 = 3
        Slot4 = 4
        Slot5 = 5
        Slot6 = 6
    End Enum

End Module

''' <summary>
''' Process-wide shared state. Initializing these fields also constructs TransparentWindow and
''' Settings.
''' </summary>
Module AppState
    Public _frameCounter As Integer
    Public _clickCount As Integer
    Public PositionX As Integer
    Public PositionY As Integer
    Public CurrentBitmap As System.Drawing.Bitmap
    Public SpareBitmap As System.Drawing.Bitmap
    Public IntervalSeconds As Integer
    Public ElapsedCounter As Integer
    Public LastFolder As String
    Public SaveFolder As String
    Public IntervalText As String
    ''' <summary>
    ''' Its Load draws CurrentBitmap, so CurrentBitmap must be set before this window is first
    ''' shown.
    ''' </summary>
    Public TransparentWindow As New TransparentForm
    ''' <summary>
    ''' Must stay within 0 to 255 because SetBitmap converts it with CByte.
    ''' </summary>
    Public DefaultAlpha As Integer = 128
    Public FrameRate As Integer = 30
    Public AutoHide As Boolean = True
    Public EnableBlink As Boolean = True
    Public LeftOffset As Integer = 0
    Public TopOffset As Integer = 0
    Public Iteration As Integer = 0
    Public Phase As Integer = 0
    Public TransparencyPercent As Integer = 100
    Public StartTime As Date = Now
    Public IsBusy As Boolean = False
    Public ViewerSettingsPath As String = Application.StartupPath & "\Viewer初期設定.dat"
    Public ShowBorder As Boolean = False
    ''' <summary>
    ''' Holds the ApplicationData root until SettingsFile.LoadOrCreate appends the program's
    ''' subfolder.
    ''' </summary>
    Public UserDataFolder As String = System.Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)
    Public IsDirty As Boolean = False
    Public SnapDistance As Integer = 0
    Public MarginTop As Integer = 0
    ''' <summary>
    ''' ApplyDefaults replaces 50 with 100, and reading the settings file replaces it with the
    ''' stored value.
    ''' </summary>
    Public DefaultOpacity As Integer = 50
    Public KeepOnTop As Boolean = True
    Public ShowTimer As Boolean = False
    Public ShowCursor As Boolean = True
    Public ShowDebug As Boolean = False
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

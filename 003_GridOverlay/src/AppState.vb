''' <summary>
''' Module-level globals that the forms share: grid size and division spacing, line and accent
''' colours, opacity and line thickness, the grid and coordinate form instances, the prepared grid
''' bitmap, a pause flag, and screen and work-area dimensions. CursorCoordinateForm writes
''' ScreenWidth and ScreenHeight when it loads. GridOverlayForm reads GridOpacity, IsPaused,
''' WindowsVersion and GridBitmap on every refresh tick.
''' </summary>
Module AppState
    '設定
    Public GridCellSize As Integer = 16
    ''' <summary>
    ''' Every LinesPerDivision-th grid line is a division line, drawn in GridAccentColor.
    ''' </summary>
    Public LinesPerDivision As Integer = 8
    Public GridForm As New GridOverlayForm
    Public CoordinateForm As New CursorCoordinateForm
    Public GridLineColor As Color = Color.LightGray
    Public GridAccentColor As Color = Color.Gray

    '各々設定
    Public GridOpacity As Integer = 200
    Public LineThickness As Integer = 4
    Public WorkAreaOnly As Boolean = True
    Public WidthScrolling As Boolean = False

    '全体
    Public TestFormInstance As New TestForm

    'その他
    Public WindowsVersion As String
    Public GridBitmap As Bitmap
    Public IsPaused As Boolean = False

    '各種実体
    Public LastWorkAreaWidth As Integer
    Public LastWorkAreaHeight As Integer
    Public LastWorkAreaLeft As Integer
    Public LastWorkAreaTop As Integer
    Public ScreenWidth As Integer
    Public ScreenHeight As Integer
    Public WorkAreaLeft As Integer
    Public WorkAreaTop As Integer
    Public GridWidth As Integer
    Public GridHeight As Integer
End Module

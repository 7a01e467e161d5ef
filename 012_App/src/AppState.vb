''' <summary>
''' Holds the program's shared state as public module fields, all set up the first time any AppState
''' member is touched: one instance of each form and helper class, settings with their defaults,
''' file and folder names, bitmaps, and the enums and structures that other code stores entries in.
''' Field initializers run in declaration order, so values built from earlier fields depend on that
''' order. The message routines wrap MsgBox: each sets IsMessageShowing and MessageStartTime, lowers
''' the main form's TopMost while the box is open, then restores it and shows the form again once it
''' has loaded. CheckTimeout reads those same fields to beep, hide or close the main form while a
''' box stays open too long. The Alert and fatal variants preset IsMessageHideRequested so that
''' CheckTimeout skips the hide step.
''' </summary>
Module AppState
    ''' <summary>
    ''' CDate parses this text with the current culture's date rules when the module initializes, so
    ''' a culture that cannot read this format fails here, before any form exists.
    ''' </summary>
    Public ScheduledDate As Date = CDate("2021/12/12 10:00:00")
    Public MainWindowState As FormWindowState = FormWindowState.Maximized
    ''' <summary>
    ''' Every As New field is built during module initialization, so each form here is one shared
    ''' instance. Closing a shown form disposes it, and the field keeps pointing at the disposed
    ''' object, which is why the message routines check IsDisposed.
    ''' </summary>
    Public MainHelper As New SplashForm
    Public MaximizeGuardInstance As New MaximizeGuardForm
    Public StartupSettingsInstance As New StartupSettings
    Public CpuMonitorInstance As New CpuMonitorForm
    Public IsInitialized As Boolean = False

    Public CpuGadgetInstance As New CpuGadgetForm
    Public CpuMeterInstance As New CpuMeterForm
    Public TimerInstance As New ScheduleManager
    Public HiddenFormInstance As New HiddenForm
    Public OpenPopupInstance As New OpenPopupForm
    Public ScheduleEngineInstance As New ScheduleEngine
    Public FileInspectorInstance As New ShellFileInspector
    Public SettingsInstance As New CommandCatalog
    Public ListFileStoreInstance As New ListFileStore
    Public TrayMenuInstance As New TrayMenu
    Public UseSoundAlert As Boolean = True
    ''' <summary>
    ''' The numbers are upper bounds, not lengths. MenuItems(0) and the other (0) arrays start with
    ''' one default element, and IconItems(5) starts with six, so none of them is Nothing at start.
    ''' </summary>
    Public MenuItems(0) As MenuItem, AlternateMenuItems(0) As MenuItem, SelectedEntries(0) As ProgramEntry, ScheduleRules(0) As ScheduleRule, WindowBoundsList(0) As WindowBounds, IconItems(5) As IconItem, BackupEntries(0) As ProgramEntry

    ''' <summary>
    ''' These sentinel and interval values are ordinary public fields, not constants, so any code
    ''' can reassign them. SavedPaths(4) and SavedNames(4) each hold five strings, all Nothing at
    ''' start.
    ''' </summary>
    Public SelectedEntry As ProgramEntry, PendingEntry As ProgramEntry, PreviousEntry As ProgramEntry, UnknownStateCode As Integer = -2, ErrorStateCode As Integer = -3, NoSelectionIndex As Integer = -1, PollIntervalMs As Integer = 500, SaveIntervalMs As Integer = 500, RefreshIntervalMs As Integer = 500, BlinkIntervalMs As Integer = 500, SavedPaths(4) As String, SavedNames(4) As String, AutoSaveEnabled As Boolean = True, ConfirmOnExit As Boolean = False, MinimizeOnStart As Boolean = False, LastStatusText As String, IsExiting As Boolean = False, IsLoaded As Boolean = False

    '値を保存するファイル
    Public AppDataFolder As String = System.Environment.GetFolderPath(System.Environment.SpecialFolder.ApplicationData)

    ''' <summary>
    ''' These paths are joined to AppDataFolder during initialization, which works only because
    ''' AppDataFolder is declared above. Declared below, it would still be Nothing here, and each
    ''' path would begin with a bare backslash. The .dat and .txt names carry no folder.
    ''' </summary>
    Public SavedStatusText As String, ErrorText As String, StartTimeLogPrefix As String = AppDataFolder & "\Galrero\起動時刻管理_", StartTimeLogFolder As String = AppDataFolder & "\Galrero\起動時刻管理2", ExeFileStoreName As String = "保存ExeFile.dat", NormalFileStoreName As String = "保存NormalFile.dat", SwitchFileStoreName As String = "保存SwitchFile.dat", RecordFileStoreName As String = "保存RecordFile.dat", RecordAllLinesStoreName As String = "保存RecordFileAllLine.dat", ExecutionResultFileName As String = "保存実行結果.txt"

    ''' <summary>
    ''' WarningStartTime starts one minute before the moment the module initializes, and
    ''' LastActivityTime starts at that moment. DefaultFlagObject holds a boxed Boolean typed as
    ''' Object.
    ''' </summary>
    Public ListPageSize As Integer = 20, IsHidden As Boolean = False, IsMinimized As Boolean = False, ClickCount As Integer = 0, ScaleFactor As Single = 0, Offset As Integer = 0, ExeRowHeight As Integer = 30, Opacity As Single = 20, IsTopmostPending As Boolean = False, IsDragging As Boolean = False, DragStartX As Integer = 0, DragStartY As Single = 0, DropIndex As Integer = 0, FontSize As Integer = 24, LineSpacing As Single = 15, IsBold As Boolean = False, IsItalic As Boolean = False, SelectedRow As Integer = 0, SelectedColumn As Integer = 0, HoverIndex As Integer = 0, GridSize As Integer = 25, GridOpacity As Single = 10, IsGridVisible As Boolean = False, IsSnapEnabled As Boolean = False, SnapX As Integer = 0, SnapY As Integer = 0, PenMode As Integer = 0, PenWidth As Integer = 24, PenAlpha As Single = 15, IsPenDown As Boolean = False, IsEraserActive As Boolean = False, ReadyCount As Integer, ReadCount As Integer, PendingTitle As String, PendingMessage As String, IsLocked As Boolean = False, CountdownSeconds As Integer = 30, WarningSeconds As Integer = 30, IsWarningShown As Boolean = False, IsSilent As Boolean = False, UseSystemTray As Boolean = True, ShowBalloon As Boolean = True, IsTopmost As Boolean = False, IsDocked As Boolean = False, IsFloating As Boolean = False, AutoStart As Boolean = True, ConfirmDelete As Boolean = True, ConfirmClose As Boolean = True, RetentionDays As Integer = 10, DefaultFlagObject As Object = False, WarningStartTime As Date = DateAdd(DateInterval.Second, -60, Now), IsWarningSent As Boolean = False, LastActivityTime As Date = Now, LastOpenedTime As Date, OpenCount As Integer, IsHookInstalled As Boolean = False

    ''' <summary>
    ''' New Bitmap(w, h) makes a blank 32-bit ARGB image whose pixels are fully transparent;
    ''' ToolbarBitmap is 48 wide by 120 high. The Path fields repeat the Name values as bare file
    ''' names with no folder, unlike AnyFileSaveFolder, which is built from the executable's startup
    ''' folder.
    ''' </summary>
    Public EmptyBitmap As Bitmap = New Bitmap(1, 1), NormalIcon As Bitmap = New Bitmap(32, 32), HoverIcon As Bitmap = New Bitmap(32, 32), PressedIcon As Bitmap = New Bitmap(32, 32), ExeIcon As Bitmap = Media.Assets.MinimizeStyleImage, FolderIcon As Bitmap = Media.Assets.NormalStyleImage, BlankBitmapA As Bitmap = New Bitmap(1, 1), BlankBitmapB As Bitmap = New Bitmap(1, 1), ToolbarBitmap As Bitmap = New Bitmap(48, 120), ExeCategoryName As String = "EXE色々", FileInfoExeName As String = "ファイル詳細情報表示.exe", ViewerCommandExeName As String = "Viewerのコマンド.exe", SemiTransparentViewerExeName As String = "半透明Viewer2_.exe", AaLabel As String = "ああ", SimpleTimerExeName As String = "簡易タイマー.exe", TracingPaperExeName As String = "透け紙Changer.exe", GridPaperExeName As String = "方眼紙表示1.exe", StartTimeHelpFileName As String = "起動時刻管理ヘルプ.chm", RunOnlyExeName As String = "実行のみ.exe", ShortMusicExeName As String = "短時音楽再生.exe", ShortVideoExeName As String = "短時動画再生.exe", ShortTimerExeName As String = "短時間タイマー.exe", HibernateExeName As String = "休止.exe", EdgeExeName As String = "msedge.exe", AnyFileSaveFolder As String = Application.StartupPath & "\なんでもFile保存フォルダ", FileInfoExePath As String = "ファイル詳細情報表示.exe", ViewerCommandExePath As String = "Viewerのコマンド.exe", SemiTransparentViewerExePath As String = "半透明Viewer2_.exe", AaLabelPath As String = "ああ", SimpleTimerExePath As String = "簡易タイマー.exe", TracingPaperExePath As String = "透け紙Changer.exe", GridPaperExePath As String = "方眼紙表示1.exe", StartTimeHelpPath As String = "起動時刻管理ヘルプ.chm", StartTimeChmPath As String = "起動時刻管理.chm", ViewerAndChangerChmPath As String = "ViewerとChanger.chm", RunOnlyExePath As String = "実行のみ.exe", ShortMusicExePath As String = "短時音楽再生.exe", ShortVideoExePath As String = "短時動画再生.exe", ShortTimerExePath As String = "短時間タイマー.exe", HibernateExePath As String = "休止.exe", CurrentExecutablePath As String = Application.ExecutablePath

    ''' <summary>
    ''' EmptyText is the empty string rather than Nothing, so string methods can be called on it
    ''' directly.
    ''' </summary>
    Public ViewerCommandLine As String, TimerCommandLine As String, ShortcutFileName As String, HelpFileName As String, PlopatyListFileName As String = "Plopaty項目一覧.dat", EmptyText As String = ""

    Public SampleCount As Integer
    Public CounterValue As Integer = 0
    Public StartTime As Date

    Public IsCounting As Boolean = False
    Public EndTime As Date
    ''' <summary>
    ''' Both values are captured once, when the module initializes.
    ''' </summary>
    Public StartedAt As Date = Now, LastStopTime As Date = Now
    ' Settings and state that the forms read here and that no other file declares.
    Public IntervalSeconds As Integer, IsPinned As Boolean, d深夜表示 As Boolean, ExtendedHours As Boolean, ShowBottomRight As Boolean, UseDisplayOverrides As Boolean, UseCustomLabels As Boolean, IsDragMoved As Boolean
    Public dom As Integer, doc As Integer, WarningMinutes As Integer, PenOffset As Integer, TimerCount As Integer, ScrollStep As Integer, DragIndex As Integer, NumberDigits As Integer, DelaySeconds As Integer
    ''' <summary>
    ''' These are three separate blank bitmaps, so drawing on one leaves the other two unchanged.
    ''' </summary>
    Public DefaultIcon As Bitmap = New Bitmap(32, 32), NoneIcon As Bitmap = New Bitmap(32, 32), MissingIcon As Bitmap = New Bitmap(32, 32)

    Public IsDirty As Boolean = False

    ''' <summary>
    ''' Square brackets let the keyword Step serve as a field name.
    ''' </summary>
    Public [Step] As Integer = 1
    Public IsSuspended As Boolean = False
    Public LastCheckTime As Date, CurrentFolder As String
    Public ErrorCount As Integer = 0
    Public IsBusy As Boolean = False
    Public IsCanceled As Boolean = False
    ''' <summary>
    ''' Date fields initialized to Now hold the module's initialization time. Those with no
    ''' initializer, such as LastCheckTime, start at the default Date value.
    ''' </summary>
    Public NextRunTime As Date = Now

    Public IsEnabled As Boolean = True
    Public IsRepeating As Boolean = False
    Public RepeatCount As Integer = 0, RepeatLimit As Integer = 0, Priority As Integer = 0, IsChanged As Boolean = False, MaxDuration As Integer, IsReady As Boolean = False
    ''' <summary>
    ''' Declared without As, so the field is typed Object and holds a boxed Color. Using it as a
    ''' Color needs a conversion.
    ''' </summary>
    Public TransparentColor = Color.Transparent

    Public CachedFileName As String, CachedIndex As Integer, IsFocused As Boolean = False, SelectedFileName As String, IsMuted As Boolean = False, VolumeLevel As Integer = 0, RetryCount As Integer
    Public DelayMs As Integer

    Public IsRecording As Boolean = False, IsPlaying As Boolean = False
    Public IsWaiting As Boolean = False, IsConfirmed As Boolean = False
    Public IsSaved As Boolean = False, IsLoadedFromDisk As Boolean = False, MinimumWidth As Integer = 40, IsResizable As Boolean = True, IsMaximized As Boolean = False, IsMinimizedToTray As Boolean = False
    Public ZoomLevel As Integer = 1, IsZoomLocked As Boolean = False, MaxRetries As Integer = 9

    Public IsRetrying As Boolean = False
    Public LastSaveTime As Date = Now

    Public IsUpdateAvailable As Boolean = False, IsAutoUpdate As Boolean = False
    Public ColumnSpacing As Integer = 2
    Public LastLoadTime As Date = Now
    Public IsLoadComplete As Boolean = False, IsSearching As Boolean = False, ShowToolbar As Boolean = True
    Public IsFiltered As Boolean = False, IsSorted As Boolean = False

    Public IsGrouped As Boolean = False
    ''' <summary>
    ''' ScreenWidth through WorkAreaTop have no initializer and stay zero until assigned. The Color
    ''' and Accent values, like BorderAlpha below, lie within the 0 to 255 range of one color
    ''' channel.
    ''' </summary>
    Public ScreenWidth As Integer, ScreenHeight As Integer, WorkAreaWidth As Integer, WorkAreaHeight As Integer, WorkAreaLeft As Integer, WorkAreaTop As Integer, DefaultWidth As Integer = 30, DefaultHeight As Integer = 50, IconSize As Integer = 80, ScrollOffset As Integer = 0, ColorRed As Integer = 170, ColorGreen As Integer = 200, ColorBlue As Integer = 130, AccentRed As Integer = 215, AccentGreen As Integer = 20

    Public IsAccentVisible As Boolean = False, BorderAlpha As Integer = 191
    Public TooltipDelayMs As Integer = 1000

    Public IsTooltipShown As Boolean = False, ButtonCount As Integer = 2

    Public TickCount As Integer, ElapsedSeconds As Integer, StepCount As Integer

    Public IsButtonPressed As Boolean = False, IsButtonEnabled As Boolean = False, NegativeOffset As Integer = -96

    ''' <summary>
    ''' ScheduleModeNames has fifteen entries, indexed 0 to 14, the same count as the members of
    ''' ErrorCode, while ScheduleMode has thirteen. WarningLeadSeconds (20) and HideDelaySeconds
    ''' (90) set CheckTimeout's beep, hide and close timing.
    ''' </summary>
    Public ShortcutTitle As String = Nothing, ShortcutPath As String = Nothing, LaunchCommand As String = Nothing, ArgumentsText As String = Nothing, IconPath As String = Nothing, ProfileName As String = Nothing, BackupFileName As String = Nothing, LogFileName As String = Nothing, TemplateName As String = Nothing, FilterText As String = Nothing, NoteText As String = Nothing, SearchText As String = Nothing, DisplayText As String = Nothing, TooltipText As String = Nothing, IsOffsetApplied As Boolean = False, ScheduleModeNames() As String = {"起動後", "毎時", "毎日", "月～金", "日曜日", "月曜日", "火曜日", "水曜日", "木曜日", "金曜日", "土曜日", "休止後", "指定日", "未操作", "使わず"}, IsRunning As Boolean, IsMessageShowing As Boolean = False, MessageStartTime As Date = Now, IsMessageHideRequested As Boolean = False, WarningLeadSeconds As Integer = 20, HideDelaySeconds As Integer = 90

    ''' <summary>
    ''' MainForm2 is built after every other form above. It is a different object from
    ''' My.Forms.MainForm, the default instance of the MainForm class, which ShowInfoMessageCore
    ''' shows alongside it.
    ''' </summary>
    Public MainFormInstance As New MainForm2
    ''' <summary>
    ''' Members take the implicit values 0 to 4 in the order listed, so Idle is also the value of an
    ''' uninitialized RunState.
    ''' </summary>
    Public Enum RunState
        Idle
        Starting
        Running
        Paused
        Stopped
    End Enum
    ''' <summary>
    ''' Values run 0 to 5, so Normal is the default.
    ''' </summary>
    Public Enum ShowState
        Normal
        Minimized
        Maximized
        Hidden
        Topmost
        Compact
    End Enum

    ''' <summary>
    ''' ProgramEntry is a Structure, so assigning one entry to another, such as SelectedEntry to
    ''' PendingEntry, copies every field. The Bitmap fields are references, so both copies still
    ''' share the same image objects. A new entry has Nothing strings, False flags and zero numbers.
    ''' </summary>
    Public Structure ProgramEntry
        Public Title As String
        Public Path As String
        Public Arguments As String
        Public WorkingFolder As String
        Public IconFilePath As String
        Public Category As String
        Public Note As String
        Public ShortcutName As String
        Public Tag As String
        Public [Alias] As String
        Public IsVisible As Boolean
        Public IsEnabled As Boolean
        Public Width As Integer
        Public Height As Integer
        Public PositionX As Integer
        Public PositionY As Integer
        Public HotkeyText As String
        ''' <summary>
        ''' As a Byte this field holds only 0 to 255. Assigning a larger Integer raises an overflow
        ''' error.
        ''' </summary>
        Public AlphaLevel As Byte
        Public IsPinned As Boolean
        Public UsageCount As Integer
        Public Rank As Integer
        Public SortIndex As Integer
        Public IsHiddenEntry As Boolean
        Public IsDefault As Boolean
        Public CreatedAt As Date
        Public UpdatedAt As Date
        Public LastRunAt As Date, ExpiresAt As Date
        Public IsLocked As Boolean
        Public IsStartup As Boolean
        Public IsRecord As Boolean
        Public IsSwitch As Boolean
        Public IsNormal As Boolean
        Public Position As Integer
        Public RunDuration As Integer
        Public IntervalSeconds As Integer
        Public IsArchived As Boolean
        Public IsFavorite As Boolean
        Public Description As String
        Public Label As String
        Public SourcePath As String
        Public TargetPath As String
        Public FileSize As Long
        Public IconImage As Bitmap, ThumbnailImage As Bitmap
        Public Flag As Boolean, IsFlagged As Boolean, IsScheduled As Boolean, ExeEnabled As Boolean, FileEnabled As Boolean, IsArmed As Boolean, IsDisabled As Boolean, eae As Boolean
        Public ExeOption As String
    End Structure

    ''' <summary>
    ''' ScheduleRule is a value type like ProgramEntry, and ScheduleRules above starts with one
    ''' default element.
    ''' </summary>
    Public Structure ScheduleRule
        Public Name As String
        Public IsActive As Boolean
        Public Value As String
        Public Ratio As Single
        Public IsRequired As Boolean
        Public Limit As Integer
        Public IsRepeat As Boolean
        Public Comment As String
        Public IsSkipped As Boolean
        Public RetryLimit As Integer
        Public Message As String
        Public IsError As Boolean
        Public ErrorNumber As Integer
        Public Details As String
        Public IsResolved As Boolean
        Public Resolution As String
        Public IsLinked As Boolean, IsProgram As Boolean, HasExe As Boolean, UsesLink As Boolean, IsFile As Boolean, IsTitle As Boolean, IsEnabled As Boolean
        Public IsStored As Boolean, IsCurrent As Boolean, IsDeleted As Boolean, IsHighlighted As Boolean
        Public FilePath As String, TargetPath As String, LaunchPath As String, LimitText As String, FontSize As Single
    End Structure

    ''' <summary>
    ''' The four edges and the width and height are stored side by side, and nothing in this file
    ''' derives one from the others.
    ''' </summary>
    Public Structure WindowBounds
        Public Left As Integer
        Public Top As Integer
        Public Right As Integer
        Public Bottom As Integer
        Public WidthValue As Integer
        Public HeightValue As Integer
    End Structure

    ''' <summary>
    ''' The NormalBitmap and HoverBitmap fields are references shared between copies of an item.
    ''' Every Boolean field starts False.
    ''' </summary>
    Public Structure MenuItem

        Public Title As String, Path As String, IsSelected As Boolean, Caption As String
        Public NormalBitmap As Bitmap, HoverBitmap As Bitmap
        Public IsEnabled As Boolean, Index As Integer, IsChecked As Boolean, IsVisible As Boolean, Scale As Single, Weight As Integer, Tooltip As String, Level As Integer, IsFocusable As Boolean, IsClickable As Boolean
        Public dvx As Boolean, dvs As Boolean, dvt As Boolean, dvw As String, dvm As Boolean
        Public 拡張子有 As Boolean, 実在名 As String, 文字 As String, 割当先 As String, 割当有効 As Boolean, 窓独尊中枢 As Boolean, 系フォルダ As Boolean, 劇_幅 As Single, 強調表示 As Boolean, 場所 As String
        Public Flag As Boolean, DelaySeconds As Integer, IsFolder As Boolean, IsMarked As Boolean, TotalCount As Integer, IsFixed As Boolean, QuotePath As Boolean, ExeOption As String, UseCount As Integer, IsTimeRegistered As Boolean, IsImportant As Boolean

    End Structure
    Public Enum ToolbarLayout
        Small
        Medium
        Large
        Wide
        Tall
    End Enum
    Public Enum FontStyle2
        Regular
        Bold
        Italic
        Underline
        Strikeout
    End Enum
    Public Enum SortOrder
        Ascending
        Descending
        ByName
        ByDate
        BySize
        ByType
    End Enum
    Public Enum ViewMode
        List
        Icons
        Details
        Tiles
        Compact
    End Enum
    ''' <summary>
    ''' Despite the type name, the first eleven members share their order and values with
    ''' ScheduleMode, from AfterStartup as 0 to Saturday as 10. The two enums differ from value 11
    ''' on.
    ''' </summary>
    Public Enum ErrorCode
        AfterStartup
        HourlyBefore
        Daily
        Weekdays
        Sunday
        Monday
        Tuesday
        Wednesday
        Thursday
        Friday
        Saturday
        ResumeFromSleep
        Error12
        MouseIdle
        Unused
    End Enum
    Public Enum ResultKind
        None
        Success
        Warning
        Failure
        Cancelled
        Skipped
        Pending
        Unknown
    End Enum
    Public Enum ColorMode
        Black
        White
        Gray
        Custom
        Transparent
    End Enum
    ''' <summary>
    ''' There are twenty-three members, and each one's value equals its number, from Slot0 as 0 to
    ''' Slot22 as 22.
    ''' </summary>
    Public Enum ScheduleKind
        Slot0
        Slot1
        Slot2
        Slot3
        Slot4
        Slot5
        Slot6
        Slot7
        Slot8
        Slot9
        Slot10
        Slot11
        Slot12
        Slot13
        Slot14
        Slot15
        Slot16
        Slot17
        Slot18
        Slot19
        Slot20
        Slot21
        Slot22
    End Enum
    Public Enum DisplayMode
        Window
        Fullscreen
        Tray
        Overlay
        Grid
        Toolbar
    End Enum
    ''' <summary>
    ''' There are thirteen members valued 0 to 12, so AfterStartup is the default.
    ''' </summary>
    Public Enum ScheduleMode
        AfterStartup
        Hourly
        Daily
        WeekdaysMondayToFriday
        Sunday
        Monday
        Tuesday
        Wednesday
        Thursday
        Friday
        Saturday
        AfterHibernate
        SpecificDate
    End Enum
    ''' <summary>
    ''' IconItems above holds six of these at start, each with a Nothing name and image.
    ''' </summary>
    Public Structure IconItem
        Public Name As String, Image As Bitmap
    End Structure
    ''' <summary>
    ''' Presetting IsMessageHideRequested means that, if the box stays open, CheckTimeout skips the
    ''' hide step and closes the main form after about WarningLeadSeconds. After the box returns,
    ''' IsExiting stops further CheckTimeout work. The main form is then closed so its closing
    ''' events run, and End stops the process at once, so nothing after a call to this routine runs.
    ''' </summary>
    Public Sub ShowFatalErrorAndExit(ByVal message As String)
        IsMessageHideRequested = True
        ShowInfoMessageCore(message)
        IsExiting = True
        MainFormInstance.Close()
        End
    End Sub
    ''' <summary>
    ''' Clearing IsMessageHideRequested gives a box left open CheckTimeout's full sequence: hide
    ''' first, then close later. ShowMessage and ShowAlertMessage below pair up the same way but
    ''' return a MsgBoxResult.
    ''' </summary>
    Public Sub ShowInfoMessage(ByVal message As String)
        IsMessageHideRequested = False
        ShowInfoMessageCore(message)
    End Sub
    Public Sub ShowInfoMessageCore(ByVal message As String)
        ' CheckTimeout watches IsMessageShowing and MessageStartTime, so setting them before
        ' MsgBox starts its clock as the box opens. Cursor.Show makes the pointer visible to
        ' answer the box, unless it was hidden more times than shown, because Windows keeps a
        ' display count.
        IsMessageShowing = True
        Cursor.Show()
        MessageStartTime = Now
        ' TopMost is lowered so that a topmost main form does not cover the box. It is then
        ' restored from IsTopmost, not from its value before the call, so a TopMost set directly
        ' on the form without updating IsTopmost is lost here.
        MainFormInstance.TopMost = False
        MainFormInstance.Refresh()
        MsgBox(message)
        MainFormInstance.TopMost = IsTopmost
        MainFormInstance.Refresh()
        IsMessageShowing = False
        ' After load, the form is shown again in Normal state, which undoes a Hide done by
        ' CheckTimeout; a form that CheckTimeout closed is not shown. Only this info variant also
        ' shows MainForm.
        If MainFormInstance.IsPostLoad AndAlso Not MainFormInstance.IsDisposed Then
            My.Forms.MainForm.Show()
            MainFormInstance.Show()
            MainFormInstance.WindowState = FormWindowState.Normal
        End If
    End Sub

    ''' <summary>
    ''' With IsMessageHideRequested already set, CheckTimeout never hides the form for this box.
    ''' Instead it closes the main form once the box has been open about WarningLeadSeconds.
    ''' </summary>
    Public Function ShowAlertMessage(ByVal message As String, ByVal style As MsgBoxStyle) As MsgBoxResult
        IsMessageHideRequested = True
        Return ShowMessageCore(message, style)
    End Function
    Public Function ShowMessage(ByVal message As String, ByVal style As MsgBoxStyle) As MsgBoxResult
        IsMessageHideRequested = False
        Return ShowMessageCore(message, style)
    End Function
    ''' <summary>
    ''' This follows the same steps as ShowInfoMessageCore, but it returns the button MsgBox reports
    ''' and, after load, shows only MainFormInstance, not My.Forms.MainForm.
    ''' </summary>
    Public Function ShowMessageCore(ByVal message As String, ByVal style As MsgBoxStyle) As MsgBoxResult
        IsMessageShowing = True
        Cursor.Show()
        MessageStartTime = Now
        MainFormInstance.TopMost = False
        MainFormInstance.Refresh()
        Dim result As MsgBoxResult = MsgBox(message, style)
        MainFormInstance.TopMost = IsTopmost
        MainFormInstance.Refresh()
        IsMessageShowing = False
        ' Show plus Normal state brings back a form that CheckTimeout hid or that was minimized. A
        ' disposed form is skipped because showing it would throw ObjectDisposedException.
        If MainFormInstance.IsPostLoad AndAlso Not MainFormInstance.IsDisposed Then
            MainFormInstance.Show()
            MainFormInstance.WindowState = FormWindowState.Normal
        End If
        Return result
    End Function

    ''' <summary>
    ''' These title overloads repeat the flow above and pass title to MsgBox as the caption.
    ''' </summary>
    Public Function ShowAlertMessage(ByVal message As String, ByVal style As MsgBoxStyle, ByVal title As String) As MsgBoxResult
        IsMessageHideRequested = True
        Return ShowMessageCore(message, style, title)
    End Function
    Public Function ShowMessage(ByVal message As String, ByVal style As MsgBoxStyle, ByVal title As String) As MsgBoxResult
        IsMessageHideRequested = False
        Return ShowMessageCore(message, style, title)
    End Function
    Public Function ShowMessageCore(ByVal message As String, ByVal style As MsgBoxStyle, ByVal title As String) As MsgBoxResult
        IsMessageShowing = True
        Cursor.Show()
        MessageStartTime = Now
        MainFormInstance.TopMost = False
        MainFormInstance.Refresh()
        Dim result As MsgBoxResult = MsgBox(message, style, title)
        MainFormInstance.TopMost = IsTopmost
        MainFormInstance.Refresh()
        IsMessageShowing = False
        If MainFormInstance.IsPostLoad AndAlso Not MainFormInstance.IsDisposed Then
            MainFormInstance.Show()
            MainFormInstance.WindowState = FormWindowState.Normal
        End If
        Return result
    End Function

    ''' <summary>
    ''' Nothing happens unless a box opened by a Core routine is still up, so this has an effect
    ''' only when called during that time. The Static lastSecond limits the work to once for each
    ''' change in the clock's seconds value.
    ''' </summary>
    Public Sub CheckTimeout()
        If IsMessageShowing = False Then Exit Sub
        Static lastSecond As Integer = 0
        If lastSecond <> Now.Second Then
            lastSecond = Now.Second


            ' With the defaults, warningLimit is Now minus 20 seconds and beepLimit is Now minus
            ' 10 seconds. The tests below therefore ask whether MessageStartTime is more than 20
            ' or more than 10 seconds in the past.
            Dim closeLimit As DateTime = DateAdd(DateInterval.Second, -HideDelaySeconds, Now), warningLimit As DateTime = DateAdd(DateInterval.Second, -WarningLeadSeconds, Now), beepLimit As DateTime = DateAdd(DateInterval.Second, 10, warningLimit)
            ' Once IsExiting is set, every later check returns here, before the beep.
            If IsExiting = True Then Exit Sub
            ' The beep sounds on every checked second once the box has been open over 10 seconds.
            If MessageStartTime < beepLimit Then
                My.Computer.Audio.PlaySystemSound(System.Media.SystemSounds.Beep)
            End If
            ' Example for an info or plain box opened at t = 0 s: after about 20 s the form hides
            ' and MessageStartTime moves to t = 90 s. Beeping then pauses until about 100 s, and
            ' the close branch below fires after about 110 s.
            If IsMessageHideRequested = False AndAlso MessageStartTime < warningLimit Then
                MainFormInstance.Hide()
                MessageStartTime = DateAdd(DateInterval.Second, HideDelaySeconds, MessageStartTime)
                IsMessageHideRequested = True
                Exit Sub
            End If
            ' This branch is reached after the hide step has run or was preset by an Alert or
            ' fatal call. It sets IsExiting, so later calls return early, and closes the main
            ' form.
            If MessageStartTime < warningLimit Then
                IsMessageHideRequested = True
                IsExiting = True
                MainFormInstance.Close()
                Exit Sub
            End If
        End If
    End Sub
End Module

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes sure the base Dispose still runs, and the window handle is still
        ' released, even if disposing the components throws.
        Try
            ' When disposing is False, the call comes from the finalizer, and other managed
            ' objects must not be touched. The components container may be Nothing when the
            ' designer added no components that need it.
            If disposing AndAlso _components IsNot Nothing Then
                _components.Dispose()
            End If
        Finally
            ' This must run exactly once, whichever branch was taken above, so it stays outside
            ' the If.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private _components As System.ComponentModel.IContainer

    ''' <summary>
    ''' A WithEvents field detaches its Handles-clause handlers from the old control and attaches
    ''' them to the new one whenever it is reassigned. A control placed in one of these fields by
    ''' other means still gets no events.
    ''' </summary>
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage短時間タイマー As System.Windows.Forms.TabPage
    Friend WithEvents TabPage短時音楽 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage短時動画 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage簡易タイマー As System.Windows.Forms.TabPage
    Friend WithEvents RadioButton短時間タイマー粗い As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton短時間タイマー普通 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton短時間タイマー滑らか As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton短時間タイマー超滑らか As System.Windows.Forms.RadioButton
    Friend WithEvents Label短時間タイマーFileName As System.Windows.Forms.Label
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents RadioButton短時間タイマー大きさ普通 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton短時間タイマー大きさ小 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton短時間タイマー大きさ特大 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton短時間タイマー大きさ大 As System.Windows.Forms.RadioButton
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents NumericUpDown短時間タイマー秒 As System.Windows.Forms.NumericUpDown
    Friend WithEvents NumericUpDown短時間タイマー分 As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label短時間タイマー秒 As System.Windows.Forms.Label
    Friend WithEvents Label短時間タイマー時間 As System.Windows.Forms.Label
    Friend WithEvents TextBox短時間タイマーOption As System.Windows.Forms.TextBox
    Friend WithEvents TabPageファイル読込 As System.Windows.Forms.TabPage
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ComboBox検索フォルダ As System.Windows.Forms.ComboBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents LabelRootFolda As System.Windows.Forms.Label
    Friend WithEvents Button検索開始 As System.Windows.Forms.Button
    Friend WithEvents Button短時間タイマー実行 As System.Windows.Forms.Button
    Friend WithEvents TextBoxAllFile As System.Windows.Forms.TextBox
    Friend WithEvents TextBox拡張子 As System.Windows.Forms.TextBox
    Friend WithEvents CheckBox拡張子指定 As System.Windows.Forms.CheckBox
    Friend WithEvents Panel検索 As System.Windows.Forms.Panel
    Friend WithEvents Label検索数 As System.Windows.Forms.Label
    Friend WithEvents Label挿入File名 As System.Windows.Forms.Label
    Friend WithEvents Label挿入File名Label As System.Windows.Forms.Label
    Friend WithEvents PictureBox画像 As System.Windows.Forms.PictureBox
    Friend WithEvents TextBoxAllFileNameのみ As System.Windows.Forms.TextBox
    Friend WithEvents CheckBoxファイル名のみ As System.Windows.Forms.CheckBox
    Friend WithEvents PictureBoxIcon_短時間タイマー As System.Windows.Forms.PictureBox
    Friend WithEvents CheckBox短時間タイマ_ファイルなし As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox短時間タイマ_コマンドなし As System.Windows.Forms.CheckBox
    Friend WithEvents Label短時間タイマ_実行FullString As System.Windows.Forms.Label
    Friend WithEvents CheckBox短時音楽_ファイルなし As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox短時音楽_コマンドなし As System.Windows.Forms.CheckBox
    Friend WithEvents Button短時音楽実行 As System.Windows.Forms.Button
    Friend WithEvents Label短時音楽FileName As System.Windows.Forms.Label
    Friend WithEvents PictureBoxIcon_短時音楽 As System.Windows.Forms.PictureBox
    Friend WithEvents Panel7 As System.Windows.Forms.Panel
    Friend WithEvents NumericUpDown短時音楽_演奏秒 As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents Label短時音楽_演奏秒 As System.Windows.Forms.Label
    Friend WithEvents NumericUpDown短時音楽_補正 As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label短時音楽_補正 As System.Windows.Forms.Label
    Friend WithEvents Panel6 As System.Windows.Forms.Panel
    Friend WithEvents NumericUpDown短時音楽_終了秒 As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label短時音楽_終了時間 As System.Windows.Forms.Label
    Friend WithEvents NumericUpDown短時音楽_終了分 As System.Windows.Forms.NumericUpDown
    Friend WithEvents NumericUpDown短時音楽_終了時 As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Panel5 As System.Windows.Forms.Panel
    Friend WithEvents NumericUpDown短時音楽_開始秒 As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label短時音楽_開始時間 As System.Windows.Forms.Label
    Friend WithEvents NumericUpDown短時音楽_開始分 As System.Windows.Forms.NumericUpDown
    Friend WithEvents NumericUpDown短時音楽_開始時 As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label短時音楽_実行FullString As System.Windows.Forms.Label
    Friend WithEvents TextBox短時音楽Option As System.Windows.Forms.TextBox
    Friend WithEvents CheckBox短時音楽_終了時間 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox短時音楽_開始時間 As System.Windows.Forms.CheckBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents CheckBox短時音楽_補正 As System.Windows.Forms.CheckBox
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents Label短時動画FileName As System.Windows.Forms.Label
    Friend WithEvents Label30 As System.Windows.Forms.Label
    Friend WithEvents Label25 As System.Windows.Forms.Label
    Friend WithEvents HeaderLabel As System.Windows.Forms.Label
    Friend WithEvents FooterLabel2 As System.Windows.Forms.Label
    Friend WithEvents ShowThumbnailsCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents ShowTitlesCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents ShowDatesCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents ColumnCountInput As System.Windows.Forms.NumericUpDown
    Friend WithEvents RowCountInput As System.Windows.Forms.NumericUpDown
    Friend WithEvents PageSizeInput As System.Windows.Forms.NumericUpDown
    Friend WithEvents PreviewImage As System.Windows.Forms.PictureBox
    Friend WithEvents ThumbnailImage As System.Windows.Forms.PictureBox
    Friend WithEvents RefreshButton As System.Windows.Forms.Button
    Friend WithEvents ContentPanel As System.Windows.Forms.Panel
    Friend WithEvents SidebarPanel As System.Windows.Forms.Panel
    Friend WithEvents EnableCacheCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents EnableLoggingCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents CacheSizeLabel As System.Windows.Forms.Label
    Friend WithEvents SearchTextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents CompressPagesCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents StatusLabel2 As System.Windows.Forms.Label
    Friend WithEvents ToolbarPanel As System.Windows.Forms.Panel
    Friend WithEvents ExpireEntriesCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents ExpirySecondsInput As System.Windows.Forms.NumericUpDown
    Friend WithEvents TimeoutLabel As System.Windows.Forms.Label
    Friend WithEvents MaxEntriesInput As System.Windows.Forms.NumericUpDown
    Friend WithEvents MinEntriesInput As System.Windows.Forms.NumericUpDown
    Friend WithEvents MessageLabel As System.Windows.Forms.Label
    Friend WithEvents DetailLabel As System.Windows.Forms.Label
    Friend WithEvents FilterPanel As System.Windows.Forms.Panel
    Friend WithEvents ThresholdInput As System.Windows.Forms.NumericUpDown
    Friend WithEvents VerboseCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents ErrorLabel As System.Windows.Forms.Label
    Friend WithEvents RetryCountInput As System.Windows.Forms.NumericUpDown
    Friend WithEvents DelayInput As System.Windows.Forms.NumericUpDown
    Friend WithEvents CaptionLabel2 As System.Windows.Forms.Label
    Friend WithEvents NoteLabel As System.Windows.Forms.Label
    Friend WithEvents ConfirmCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents ReadOnlyCheckBox2 As System.Windows.Forms.CheckBox
    Friend WithEvents SaveButton As System.Windows.Forms.Button
    Friend WithEvents CloseImage As System.Windows.Forms.PictureBox
    Friend WithEvents CountLabel As System.Windows.Forms.Label
    Friend WithEvents PathTextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents GridContextMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents CopyMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PasteMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ListContextMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents PrintImage As System.Windows.Forms.PictureBox
    Friend WithEvents LogTextBox As System.Windows.Forms.RichTextBox
    Friend WithEvents DetailTextBox As System.Windows.Forms.RichTextBox
    Friend WithEvents ComboBox拡張子 As System.Windows.Forms.ComboBox
    Friend WithEvents ApplyButton As System.Windows.Forms.Button
    Friend WithEvents GeneralTab As System.Windows.Forms.TabPage
    Friend WithEvents NameTextBox As System.Windows.Forms.TextBox
    Friend WithEvents AddButton As System.Windows.Forms.Button
    Friend WithEvents DeleteButton As System.Windows.Forms.Button
    Friend WithEvents EditButton As System.Windows.Forms.Button
    Friend WithEvents BrowseButton As System.Windows.Forms.Button
    Friend WithEvents ResetButton As System.Windows.Forms.Button
    Friend WithEvents ClearButton As System.Windows.Forms.Button
    Friend WithEvents ExportButton As System.Windows.Forms.Button
    Friend WithEvents UseSslCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents DebugCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents ImportButton As System.Windows.Forms.Button
    Friend Shadows WithEvents CancelButton As System.Windows.Forms.Button
    Friend WithEvents OkButton As System.Windows.Forms.Button
    Friend Shadows WithEvents HelpButton As System.Windows.Forms.Button
    Friend WithEvents CloseButton As System.Windows.Forms.Button
    Friend WithEvents VersionLabel As System.Windows.Forms.Label
    Friend WithEvents TimeoutInput As System.Windows.Forms.NumericUpDown
    Friend WithEvents UserLabel As System.Windows.Forms.Label
    Friend WithEvents MainTabs As System.Windows.Forms.TabControl
    Friend WithEvents AdvancedTab As System.Windows.Forms.TabPage
    Friend WithEvents LoggingTab As System.Windows.Forms.TabPage
    Friend WithEvents ServerLabel As System.Windows.Forms.Label
    Friend WithEvents PortInput As System.Windows.Forms.NumericUpDown
    Friend WithEvents LocationLabel As System.Windows.Forms.Label
    Friend WithEvents NumericUpDown短時音楽_繰り返し As System.Windows.Forms.NumericUpDown
    Friend WithEvents CheckBox短時音楽_繰り返し As System.Windows.Forms.CheckBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents CheckBox短時音楽_位置指定 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox短時音楽_一曲全部 As System.Windows.Forms.CheckBox
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents NumericUpDown短時動画_開始秒 As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label動画秒 As System.Windows.Forms.Label
    Friend WithEvents LabelCombo点滅用 As System.Windows.Forms.Label

#Region "変数宣言*************************************************============================"
    ''' <summary>
    ''' These initializers run after the base Form constructor but before the body of New, so
    ''' FindLauncher is called before InitializeComponent. None of the controls exist yet at that
    ''' point. Each field holds the lookup for the helper named in its argument, not for the helper
    ''' its field name suggests.
    ''' </summary>
    Private _shortTimerTitle As String = FindLauncher("短時間タイマー")
    Private _playerPath As String = FindLauncher("簡易タイマー")
    Private ProgramPath As String = FindLauncher("短時音楽再生")
    Private PlayerPath As String = FindLauncher("短時動画再生")

    ''' <summary>
    ''' In VB the bound (0) is the upper index, so this array holds one element set to Nothing, not
    ''' zero elements. Code that walks it must expect that empty slot at index 0.
    ''' </summary>
    Dim _playbackItems(0) As CommandRecord

    Dim _shortTimerOptions As ItemInfo
    Dim _musicSettings As PlaybackSettings
    Dim _conversionSettings As ConversionSettings
    Dim _simpleSettings As SimpleTimerSettings
    Public CurrentFolder As String = ""

    ''' <summary>
    ''' ApplicationData is the per-user roaming profile folder, so each Windows user keeps a
    ''' separate saved-command file.
    ''' </summary>
    Public AppDataFolder As String = System.Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)
    ''' <summary>
    ''' Field initializers run in declaration order. This line depends on AppDataFolder being set
    ''' above it, and the next line depends on DataFolder. If either declaration is moved below its
    ''' user, the path is built from an empty value.
    ''' </summary>
    Public DataFolder As String = AppDataFolder & "\Galrero\起動時刻管理2"
    ''' <summary>
    ''' The path is joined with a literal backslash, so it only resolves on Windows path syntax.
    ''' </summary>
    Public DataFilePath = DataFolder & "\保存NormalFile.dat"

    Private _iconBitmap As New Drawing.Bitmap(32, 32)
    Public HelpWindowOpen As Boolean = False

    Private _initialized As Boolean = True
    Private _clickCount As Integer = 0
    Public SearchText As String = ""

    Private _isDirty As Boolean = False
    ''' <summary>
    ''' Like the array above, this starts with Length 1 and a Nothing entry, not as an empty array.
    ''' A count taken from Length reads 1 before any search has run.
    ''' </summary>
    Public FoundFiles As String() = New String(0) {}
    ''' <summary>
    ''' The same one-element starting state applies to the extension filter list.
    ''' </summary>
    Private _extensionFilters As String() = New String(0) {}
    Private _currentLine As Integer = 0

    Private _hasPendingCheck As Boolean = False
    Private _isPaused As Boolean = False
    Private _cleanupPending As Boolean = False
    Private _baseWidth As Single = 67
    Private _baseHeight As Single = 40
    ''' <summary>
    ''' The starting mouse position copies 67 and 40 from the two fields above. Declaration order
    ''' makes that copy work; if these lines moved above _baseWidth and _baseHeight, both would
    ''' start at 0.
    ''' </summary>
    Private _mouseX As Single = _baseWidth
    Private _mouseY As Single = _baseHeight

    Private _isLayoutDirty As Boolean = False
    Private _crosshairHidden As Boolean = True


    Private _isLoading As Boolean = False
    Private _isSaving As Boolean = False
    Private _forceSearch As Boolean = False
    Private _isMuted As Boolean = False
    Private _isAutoStarting As Boolean = False
#End Region

    ''' <summary>
    ''' InitializeComponent creates and lays out every control declared above. Code that reads or
    ''' sets a control must come after this call, because the field initializers have already run
    ''' without any controls.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

End Class

' Declares the main Windows Forms window, a designer-generated partial class whose Friend
' WithEvents fields hold its labels, check boxes, number boxes, picture boxes, buttons and tab
' pages. Construction runs in a fixed order: the field initializers run first, resolving four
' launcher paths and building the per-user data file path, and then New calls InitializeComponent.
' The private fields are flags, counters, arrays and coordinates that live as long as the form,
' starting from the defaults set here. Dispose releases the designer's component container and
' then hands off to the base Form.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally makes sure MyBase.Dispose still runs if disposing the container throws, so
        ' the form's own handle and resources are released either way.
        Try
            ' When disposing is False the call comes from finalization, where other managed
            ' objects must not be touched. The Nothing check covers a form that never created a
            ' component container.
            If disposing AndAlso _components IsNot Nothing Then
                _components.Dispose()
            End If
        Finally
            ' The base Form passes the same flag on and releases its window and child controls.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private _components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets Handles clauses attach event handlers to these fields. Each field is Nothing
    ''' until InitializeComponent assigns it, so no control can be reached from code that runs
    ''' before that call.
    ''' </summary>
    Friend WithEvents Label26 As System.Windows.Forms.Label
    Friend WithEvents Label短時動画_座標 As System.Windows.Forms.Label
    Friend WithEvents CheckBox短時動画_ミュート As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox短時動画_元型サイズ As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox短時動画_全体 As System.Windows.Forms.CheckBox
    Friend WithEvents NumericUpDown短時動画_大きさ As System.Windows.Forms.NumericUpDown
    Friend WithEvents NumericUpDown短時動画_透明度 As System.Windows.Forms.NumericUpDown
    Friend WithEvents NumericUpDown短時動画_再生秒 As System.Windows.Forms.NumericUpDown
    Friend WithEvents PictureBox短時動画位置 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBoxIcon_短時動画 As System.Windows.Forms.PictureBox
    Friend WithEvents Button短時動画実行 As System.Windows.Forms.Button
    Friend WithEvents Panel8 As System.Windows.Forms.Panel
    Friend WithEvents Panel9 As System.Windows.Forms.Panel
    Friend WithEvents CheckBox短時動画_ファイルなし As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox短時動画_コマンドなし As System.Windows.Forms.CheckBox
    Friend WithEvents Label短時動画_実行FullString As System.Windows.Forms.Label
    Friend WithEvents TextBox短時動画Option As System.Windows.Forms.TextBox
    Friend WithEvents CheckBox短時動画_粗く As System.Windows.Forms.CheckBox
    Friend WithEvents Label簡易タイマーFileName As System.Windows.Forms.Label
    Friend WithEvents Panel11 As System.Windows.Forms.Panel
    Friend WithEvents CheckBox簡易タイマー_終了時刻 As System.Windows.Forms.CheckBox
    Friend WithEvents NumericUpDown簡易タイマー_終了秒 As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label簡易タイマー_終了時刻 As System.Windows.Forms.Label
    Friend WithEvents NumericUpDown簡易タイマー_終了分 As System.Windows.Forms.NumericUpDown
    Friend WithEvents NumericUpDown簡易タイマー_終了時 As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label29 As System.Windows.Forms.Label
    Friend WithEvents Label37 As System.Windows.Forms.Label
    Friend WithEvents Panel10 As System.Windows.Forms.Panel
    Friend WithEvents NumericUpDown簡易タイマー_タイマー秒 As System.Windows.Forms.NumericUpDown
    Friend WithEvents CheckBox簡易タイマー_タイマー時間 As System.Windows.Forms.CheckBox
    Friend WithEvents Label簡易タイマー_タイマー時間 As System.Windows.Forms.Label
    Friend WithEvents NumericUpDown簡易タイマー_タイマー分 As System.Windows.Forms.NumericUpDown
    Friend WithEvents NumericUpDown簡易タイマー_タイマー時 As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label23 As System.Windows.Forms.Label
    Friend WithEvents Label24 As System.Windows.Forms.Label
    Friend WithEvents CheckBox簡易タイマー_ファイルなし As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox簡易タイマー_コマンドなし As System.Windows.Forms.CheckBox
    Friend WithEvents Button簡易タイマー実行 As System.Windows.Forms.Button
    Friend WithEvents PictureBoxIcon_簡易タイマー As System.Windows.Forms.PictureBox
    Friend WithEvents Label簡易タイマー_実行FullString As System.Windows.Forms.Label
    Friend WithEvents TextBox簡易タイマーOption As System.Windows.Forms.TextBox
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ファイルを開くToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ファイル情報ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ContextMenuStripなし As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents PictureBoxIcon_ファイル読み込み As System.Windows.Forms.PictureBox
    Friend WithEvents RichTextBox_AllFile As System.Windows.Forms.RichTextBox
    Friend WithEvents RichTextBox_AllFileNameのみ As System.Windows.Forms.RichTextBox
    Friend WithEvents Button記憶追加 As System.Windows.Forms.Button
    Friend WithEvents TabPage送る As System.Windows.Forms.TabPage
    Friend WithEvents TextBox記録 As System.Windows.Forms.TextBox
    Friend WithEvents Button削除して終了 As System.Windows.Forms.Button
    Friend WithEvents Button送って終了 As System.Windows.Forms.Button
    Friend WithEvents Button全部削除 As System.Windows.Forms.Button
    Friend WithEvents Button簡易タイマー記憶 As System.Windows.Forms.Button
    Friend WithEvents Button短時音楽記憶 As System.Windows.Forms.Button
    Friend WithEvents Button短時動画記憶 As System.Windows.Forms.Button
    Friend WithEvents Button短時間タイマー記憶 As System.Windows.Forms.Button
    Friend WithEvents CheckBoxフォルダを開く As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxファイルを開く As System.Windows.Forms.CheckBox
    Friend WithEvents Button_説明書_オプション本体 As System.Windows.Forms.Button
    Friend WithEvents Button_説明書_簡易タイマー As System.Windows.Forms.Button
    Friend WithEvents Button_説明書_短時音楽 As System.Windows.Forms.Button
    Friend WithEvents Button_説明書_短時動画 As System.Windows.Forms.Button
    Friend WithEvents Button_説明書_短時タイマー As System.Windows.Forms.Button
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents NumericUpDown短時音楽_開始位置 As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents TabControl2 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage開始終了 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage演奏時間 As System.Windows.Forms.TabPage
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents NumericUpDown短時音楽_終了位置 As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label12 As System.Windows.Forms.Label

#Region "変数宣言*************************************************============================"
    ''' <summary>
    ''' These initializers run after the base Form constructor but before the body of New, so
    ''' FindLauncher is called before InitializeComponent. None of the controls exist yet at that
    ''' point.
    ''' </summary>
    Private _shortTimerPath As String = FindLauncher("短時間タイマー")
    Private _simpleTimerPath As String = FindLauncher("簡易タイマー")
    Private _shortMusicPath As String = FindLauncher("短時音楽再生")
    Private _shortVideoPath As String = FindLauncher("短時動画再生")

    ''' <summary>
    ''' At class level Dim means Private. The 0 is the upper bound, not the length, so the array
    ''' starts with exactly one slot at index 0.
    ''' </summary>
    Dim _commandRecords(0) As CommandRecord

    ''' <summary>
    ''' These four fields have no initializer, so they hold their type's default value until some
    ''' method assigns them.
    ''' </summary>
    Dim _shortTimerOptions As ItemInfo
    Dim _musicSettings As PlaybackSettings
    Dim _videoSettings As ConversionSettings
    Dim _simpleSettings As SimpleTimerSettings
    Public CurrentFolder As String = ""

    ''' <summary>
    ''' Each path below is built from the one above it at construction time, so these three lines
    ''' must stay in this order. For a roaming folder R, the file path becomes
    ''' R\Galrero\起動時刻管理2\保存NormalFile.dat, joined with literal backslashes.
    ''' </summary>
    Public AppDataFolder As String = System.Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)
    Public DataFolder As String = AppDataFolder & "\Galrero\起動時刻管理2"
    ''' <summary>
    ''' With no As clause this field is typed Object, because type inference does not reach class
    ''' fields. It still holds the concatenated String.
    ''' </summary>
    Public DataFilePath = DataFolder & "\保存NormalFile.dat"

    ''' <summary>
    ''' The 32 by 32 bitmap is created once, when the form is constructed, and the form holds it for
    ''' its whole lifetime.
    ''' </summary>
    Private _iconBitmap As New Drawing.Bitmap(32, 32)
    Public HelpWindowOpen As Boolean = False

    ''' <summary>
    ''' It starts True, while every other edit and state flag in this region starts False.
    ''' </summary>
    Private _suppressMusicUpdate As Boolean = True
    Private _requestedProgram As Integer = 0
    Public ShortcutArguments As String = ""

    Private _shortTimerTextEdited As Boolean = False
    ''' <summary>
    ''' New String(0) {} makes a one-element array whose only entry is Nothing, not an empty array.
    ''' Length is 1 before anything is stored, and element 0 must be checked for Nothing.
    ''' </summary>
    Public FoundFiles As String() = New String(0) {}
    Private _extensionFilters As String() = New String(0) {}
    ''' <summary>
    ''' Starts at 0, the first index.
    ''' </summary>
    Private _currentLine As Integer = 0

    Private _hasPendingCheck As Boolean = False
    Private _musicTextEdited As Boolean = False
    Private _videoTextEdited As Boolean = False
    ''' <summary>
    ''' These starting coordinates also seed _mouseX and _mouseY below.
    ''' </summary>
    Private _positionX As Single = 67
    Private _positionY As Single = 40
    ''' <summary>
    ''' The starting mouse position copies 67 and 40 from the two fields above. Declaration order
    ''' makes that copy work; if these lines moved above _positionX and _positionY, both would
    ''' start at 0.
    ''' </summary>
    Private _mouseX As Single = _positionX
    Private _mouseY As Single = _positionY

    Private _isLayoutDirty As Boolean = False
    ''' <summary>
    ''' Starts True, the opposite of _isLayoutDirty above.
    ''' </summary>
    Private _crosshairHidden As Boolean = True


    Private _simpleTimerTextEdited As Boolean = False
    Private _isApplyingExtension As Boolean = False
    Private _forceSearch As Boolean = False
    Private _isNewSearch As Boolean = False
    Private _isAutoStarting As Boolean = False
#End Region

    ''' <summary>
    ''' By the time this body runs, every field initializer above has finished. After
    ''' InitializeComponent returns, the control fields are assigned and their Handles-wired events
    ''' are live, so any setup that reads or changes controls has to come after this call.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

End Class

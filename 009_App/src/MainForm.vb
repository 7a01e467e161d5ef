' Builds the main window of a step-by-step copy tool: a drive picker, a four-page tab control,
' status labels, a quit button and a five-second timer. Field initializers resolve well-known
' folder paths and set the step flags before the constructor builds the controls. Each control is
' stored in a WithEvents field, and Dispose frees the component container before the base form.
Option Explicit On

Imports System.IO
Imports System.Threading

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' RefreshTimer is the only control created with this container, so disposing the container is
    ''' what stops and frees the timer.
    ''' </summary>
    Private _components As System.ComponentModel.IContainer
    ''' <summary>
    ''' Assigning a control to a WithEvents field attaches any Handles-clause handlers for it, so
    ''' handlers connect when InitializeComponent assigns these fields. UsbSaveButton,
    ''' FileCheckButton, MissingExesButton and MissingFilesButton start disabled.
    ''' </summary>
    Friend WithEvents UsbSaveButton As System.Windows.Forms.Button
    Friend WithEvents RecordLoadButton As System.Windows.Forms.Button
    Friend WithEvents UsbLoadButton As System.Windows.Forms.Button
    Friend WithEvents UsbCopySaveButton As System.Windows.Forms.Button
    Friend WithEvents UsbCopyLoadButton As System.Windows.Forms.Button
    ''' <summary>
    ''' InitializeComponent sets this to DropDownList, so only listed entries can be chosen and no
    ''' path can be typed in.
    ''' </summary>
    Friend WithEvents DriveComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents ContentPanel As System.Windows.Forms.Panel
    ''' <summary>
    ''' Only the interval, 5000 ms, is set here; Enabled stays at its default of False, so the timer
    ''' does not tick until something starts it.
    ''' </summary>
    Friend WithEvents RefreshTimer As System.Windows.Forms.Timer
    Friend WithEvents FileCheckButton As System.Windows.Forms.Button
    ''' <summary>
    ''' The order in which InitializeComponent adds the pages fixes their tab indexes: read is 0,
    ''' check is 1, copy is 2 and record add is 3.
    ''' </summary>
    Friend WithEvents WizardTabs As System.Windows.Forms.TabControl
    Friend WithEvents ReadPage As System.Windows.Forms.TabPage
    Friend WithEvents CheckPage As System.Windows.Forms.TabPage
    Friend WithEvents FileCopyPage As System.Windows.Forms.TabPage
    Friend WithEvents MissingFilesButton As System.Windows.Forms.Button
    Friend WithEvents MissingExesButton As System.Windows.Forms.Button
    ''' <summary>
    ''' This label and ContentPanel sit at x = 536, past the 431-pixel client width, so they show
    ''' only if moved or if the form is widened.
    ''' </summary>
    Friend WithEvents OverlayLabel As System.Windows.Forms.Label
    Friend WithEvents StartOverButton As System.Windows.Forms.Button
    Friend WithEvents FileDialog As System.Windows.Forms.OpenFileDialog
    Friend WithEvents RecordAddPage As System.Windows.Forms.TabPage
    Friend WithEvents CheckCompletionButton As System.Windows.Forms.Button
    Friend WithEvents BuildRecordsButton As System.Windows.Forms.Button
    Friend WithEvents MergeRecordsButton As System.Windows.Forms.Button
    ''' <summary>
    ''' DisplayTestButton and SaveDataButton are created hidden (Visible = False) on the record
    ''' page.
    ''' </summary>
    Friend WithEvents DisplayTestButton As System.Windows.Forms.Button
    Friend WithEvents FinalSetButton As System.Windows.Forms.Button
    Friend WithEvents DeleteAllWorkDataButton As System.Windows.Forms.Button
    Friend WithEvents DeleteWorkDataOnlyButton As System.Windows.Forms.Button
    Friend WithEvents StatusLabel As System.Windows.Forms.Label
    Friend WithEvents NoteLabel As System.Windows.Forms.Label
    Friend WithEvents SourceInfoLabel As System.Windows.Forms.Label
    Friend WithEvents DestinationInfoLabel As System.Windows.Forms.Label
    Friend WithEvents QuitButton As System.Windows.Forms.Button
    Friend WithEvents UsageInfoLabel As System.Windows.Forms.Label
    Friend WithEvents SaveDataButton As System.Windows.Forms.Button

    Public _copyVersionText As String = "起動時刻コピー18年08月33日"
    Public _managerVersionText As String = "起動時刻管理18年03月34日"
    Private _statusValue As Object = 0
    Private _canRefresh As Boolean = False
    ''' <summary>
    ''' Application.StartupPath is the folder that holds the running executable.
    ''' </summary>
    Private WizardFolderPath As String = Application.StartupPath
    Private ProgramFilesPath As String = HostBridge.WindowsFolder(Environment.SpecialFolder.ProgramFiles)
    ''' <summary>
    ''' This asks the system for the 32-bit Program Files folder, e.g. "C:\Program Files (x86)"
    ''' on 64-bit Windows.
    ''' </summary>
    Private ProgramFilesX86Path As String = HostBridge.WindowsFolder(Environment.SpecialFolder.ProgramFilesX86)
    ''' <summary>
    ''' SpecialFolder.Personal is the user's Documents folder.
    ''' </summary>
    Private MyDocumentsPath As String = Environment.GetFolderPath(Environment.SpecialFolder.Personal)
    Private MyMusicPath As String = Environment.GetFolderPath(Environment.SpecialFolder.MyMusic)
    Private MyPicturesPath As String = Environment.GetFolderPath(Environment.SpecialFolder.MyPictures)
    Private DesktopPath As String = Environment.GetFolderPath(Environment.SpecialFolder.Desktop)
    Private SystemFolderPath As String = HostBridge.WindowsFolder(Environment.SpecialFolder.System)
    ''' <summary>
    ''' The Downloads path is built beside the Desktop folder, e.g. "C:\Users\name\Desktop" gives
    ''' "C:\Users\name\Downloads"; the path is never checked for existence.
    ''' </summary>
    Private DownloadsPath As String = Path.GetDirectoryName(DesktopPath) & "\Downloads"
    ''' <summary>
    ''' This takes the parent of the system folder, e.g. "C:\Windows\system32" gives "C:\Windows".
    ''' </summary>
    Private WindowsFolderPath As String = Path.GetDirectoryName(SystemFolderPath)
    Private FavoritesPath As String = HostBridge.WindowsFolder(Environment.SpecialFolder.Favorites)
    Private StartupTimeFolder As String
    Public AnyFileFolder As String = Application.StartupPath & "\なんでもFile保存フォルダ"
    ''' <summary>
    ''' This flag starts True, while all other step flags start False.
    ''' </summary>
    Private _isLoading As Boolean = True
    Private _hddDisabled As Boolean = False
    Private _isAborted As Boolean = False
    Private Report As String = ""
    Private PreferProgramFiles As Boolean = False
    Private _currentStep As Integer = 0
    Private _isStarted As Boolean = False
    Private _hasMissingFiles As Boolean = False
    ''' <summary>
    ''' This field has no initializer, so it is Nothing when the form is built.
    ''' </summary>
    Public _singleInstanceMutex As Mutex
    Public _settingsFileName As String = "起動時刻管理設定.dat"
    Public _settingsHeaderText As String = "＊＊＊＊　　起動マネージャコピー用設定　（いじった場合の動作は保証されません）　　＊＊＊＊"
    Private _dataReady As Boolean = False
    Private _isFileFound As Boolean = False
    Private _dataKept As Boolean = False
    Private _deleteRequested As Boolean = False
    Private _isRecordMerged As Boolean = False
    Private _isDataDeleted As Boolean = False
    ''' <summary>
    ''' This array starts with one empty slot at index 0, not zero elements.
    ''' </summary>
    Private _knownFileNames(0) As String
    Private _isDriveChecked As Boolean = False
    Private ExeMode As Boolean = False
    Private MissingEntryFlag As Boolean = False
    Private _isExitRequested As Boolean = False

    ''' <summary>
    ''' Field initializers run before this body, so every path above is set before any control
    ''' exists.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' DebuggerNonUserCode makes the debugger step over this method.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally makes sure the base form is still disposed if disposing the components
        ' throws.
        Try
            ' When disposing is False, which is the finalizer path, the container is left alone
            ' because managed objects may already be gone.
            If disposing AndAlso _components IsNot Nothing Then
                _components.Dispose()
            End If
        Finally
            ' The base call releases the window handle and the child controls added to the form.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me._components = New System.ComponentModel.Container()
        Me.UsbSaveButton = New System.Windows.Forms.Button()
        Me.RecordLoadButton = New System.Windows.Forms.Button()
        Me.UsbLoadButton = New System.Windows.Forms.Button()
        Me.UsbCopySaveButton = New System.Windows.Forms.Button()
        Me.UsbCopyLoadButton = New System.Windows.Forms.Button()
        Me.DriveComboBox = New System.Windows.Forms.ComboBox()
        Me.ContentPanel = New System.Windows.Forms.Panel()
        Me.FileCheckButton = New System.Windows.Forms.Button()
        Me.RefreshTimer = New System.Windows.Forms.Timer(Me._components)
        Me.WizardTabs = New System.Windows.Forms.TabControl()
        Me.ReadPage = New System.Windows.Forms.TabPage()
        Me.StartOverButton = New System.Windows.Forms.Button()
        Me.CheckPage = New System.Windows.Forms.TabPage()
        Me.MissingFilesButton = New System.Windows.Forms.Button()
        Me.MissingExesButton = New System.Windows.Forms.Button()
        Me.FileCopyPage = New System.Windows.Forms.TabPage()
        Me.DeleteAllWorkDataButton = New System.Windows.Forms.Button()
        Me.CheckCompletionButton = New System.Windows.Forms.Button()
        Me.RecordAddPage = New System.Windows.Forms.TabPage()
        Me.SaveDataButton = New System.Windows.Forms.Button()
        Me.DeleteWorkDataOnlyButton = New System.Windows.Forms.Button()
        Me.FinalSetButton = New System.Windows.Forms.Button()
        Me.DisplayTestButton = New System.Windows.Forms.Button()
        Me.MergeRecordsButton = New System.Windows.Forms.Button()
        Me.BuildRecordsButton = New System.Windows.Forms.Button()
        Me.OverlayLabel = New System.Windows.Forms.Label()
        Me.FileDialog = New System.Windows.Forms.OpenFileDialog()
        Me.StatusLabel = New System.Windows.Forms.Label()
        Me.NoteLabel = New System.Windows.Forms.Label()
        Me.SourceInfoLabel = New System.Windows.Forms.Label()
        Me.DestinationInfoLabel = New System.Windows.Forms.Label()
        Me.QuitButton = New System.Windows.Forms.Button()
        Me.UsageInfoLabel = New System.Windows.Forms.Label()
        Me.WizardTabs.SuspendLayout()
        Me.ReadPage.SuspendLayout()
        Me.CheckPage.SuspendLayout()
        Me.FileCopyPage.SuspendLayout()
        Me.RecordAddPage.SuspendLayout()
        Me.SuspendLayout()
        '
        'UsbSaveButton
        '
        Me.UsbSaveButton.Enabled = False
        Me.UsbSaveButton.Location = New System.Drawing.Point(8, 72)
        Me.UsbSaveButton.Name = "ButtonUSBに情報保存"
        Me.UsbSaveButton.Size = New System.Drawing.Size(232, 48)
        Me.UsbSaveButton.TabIndex = 0
        Me.UsbSaveButton.Text = "USBに情報保存"
        Me.UsbSaveButton.UseVisualStyleBackColor = True
        '
        'RecordLoadButton
        '
        Me.RecordLoadButton.Location = New System.Drawing.Point(8, 16)
        Me.RecordLoadButton.Name = "Buttonレコード読み込み"
        Me.RecordLoadButton.Size = New System.Drawing.Size(232, 48)
        Me.RecordLoadButton.TabIndex = 1
        Me.RecordLoadButton.Text = "レコード読み込み"
        Me.RecordLoadButton.UseVisualStyleBackColor = True
        '
        'UsbLoadButton
        '
        Me.UsbLoadButton.Location = New System.Drawing.Point(8, 16)
        Me.UsbLoadButton.Name = "ButtonUSBから情報読み込み"
        Me.UsbLoadButton.Size = New System.Drawing.Size(232, 48)
        Me.UsbLoadButton.TabIndex = 2
        Me.UsbLoadButton.Text = "USBから情報読み込み"
        Me.UsbLoadButton.UseVisualStyleBackColor = True
        '
        'UsbCopySaveButton
        '
        Me.UsbCopySaveButton.Location = New System.Drawing.Point(8, 16)
        Me.UsbCopySaveButton.Name = "ButtonUSBcopyファイル保存"
        Me.UsbCopySaveButton.Size = New System.Drawing.Size(240, 48)
        Me.UsbCopySaveButton.TabIndex = 3
        Me.UsbCopySaveButton.Text = "使用ファイルを読み込んで" & vbCrLf & "USBに保存"
        Me.UsbCopySaveButton.UseVisualStyleBackColor = True
        '
        'UsbCopyLoadButton
        '
        Me.UsbCopyLoadButton.Location = New System.Drawing.Point(8, 72)
        Me.UsbCopyLoadButton.Name = "ButtonUSBcopyファイル書込み"
        Me.UsbCopyLoadButton.Size = New System.Drawing.Size(240, 48)
        Me.UsbCopyLoadButton.TabIndex = 4
        Me.UsbCopyLoadButton.Text = "USBから読み込んで" & vbCrLf & "ファイル書込み"
        Me.UsbCopyLoadButton.UseVisualStyleBackColor = True
        '
        'DriveComboBox
        '
        Me.DriveComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.DriveComboBox.Font = New System.Drawing.Font("MS UI Gothic", 15.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.DriveComboBox.FormattingEnabled = True
        Me.DriveComboBox.Location = New System.Drawing.Point(16, 8)
        Me.DriveComboBox.Name = "ComboBoxDrive"
        Me.DriveComboBox.Size = New System.Drawing.Size(256, 28)
        Me.DriveComboBox.TabIndex = 5
        '
        'ContentPanel
        '
        Me.ContentPanel.Location = New System.Drawing.Point(536, 200)
        Me.ContentPanel.Name = "Panel1"
        Me.ContentPanel.Size = New System.Drawing.Size(400, 312)
        Me.ContentPanel.TabIndex = 6
        '
        'FileCheckButton
        '
        Me.FileCheckButton.Enabled = False
        Me.FileCheckButton.Location = New System.Drawing.Point(8, 72)
        Me.FileCheckButton.Name = "Buttonファイルがあるか調査"
        Me.FileCheckButton.Size = New System.Drawing.Size(232, 48)
        Me.FileCheckButton.TabIndex = 6
        Me.FileCheckButton.Text = "ファイルがあるか調査"
        Me.FileCheckButton.UseVisualStyleBackColor = True
        '
        'RefreshTimer
        '
        Me.RefreshTimer.Interval = 5000
        '
        'WizardTabs
        '
        Me.WizardTabs.Controls.Add(Me.ReadPage)
        Me.WizardTabs.Controls.Add(Me.CheckPage)
        Me.WizardTabs.Controls.Add(Me.FileCopyPage)
        Me.WizardTabs.Controls.Add(Me.RecordAddPage)
        Me.WizardTabs.Font = New System.Drawing.Font("MS UI Gothic", 15.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.WizardTabs.Location = New System.Drawing.Point(16, 128)
        Me.WizardTabs.Name = "TabControl1"
        Me.WizardTabs.SelectedIndex = 0
        Me.WizardTabs.Size = New System.Drawing.Size(400, 272)
        Me.WizardTabs.TabIndex = 7
        '
        'ReadPage
        '
        Me.ReadPage.Controls.Add(Me.StartOverButton)
        Me.ReadPage.Controls.Add(Me.RecordLoadButton)
        Me.ReadPage.Controls.Add(Me.UsbSaveButton)
        Me.ReadPage.Location = New System.Drawing.Point(4, 30)
        Me.ReadPage.Name = "TabPage読込"
        Me.ReadPage.Padding = New System.Windows.Forms.Padding(3)
        Me.ReadPage.Size = New System.Drawing.Size(392, 238)
        Me.ReadPage.TabIndex = 0
        Me.ReadPage.Text = "初期読込"
        Me.ReadPage.UseVisualStyleBackColor = True
        '
        'StartOverButton
        '
        Me.StartOverButton.Location = New System.Drawing.Point(8, 128)
        Me.StartOverButton.Name = "Button初期読込やりなおし"
        Me.StartOverButton.Size = New System.Drawing.Size(232, 48)
        Me.StartOverButton.TabIndex = 2
        Me.StartOverButton.Text = "やりなおし（消去）"
        Me.StartOverButton.UseVisualStyleBackColor = True
        '
        'CheckPage
        '
        Me.CheckPage.Controls.Add(Me.MissingFilesButton)
        Me.CheckPage.Controls.Add(Me.MissingExesButton)
        Me.CheckPage.Controls.Add(Me.FileCheckButton)
        Me.CheckPage.Controls.Add(Me.UsbLoadButton)
        Me.CheckPage.Location = New System.Drawing.Point(4, 30)
        Me.CheckPage.Name = "TabPage調査"
        Me.CheckPage.Padding = New System.Windows.Forms.Padding(3)
        Me.CheckPage.Size = New System.Drawing.Size(392, 238)
        Me.CheckPage.TabIndex = 1
        Me.CheckPage.Text = "有無調査"
        Me.CheckPage.UseVisualStyleBackColor = True
        '
        'MissingFilesButton
        '
        Me.MissingFilesButton.Enabled = False
        Me.MissingFilesButton.Location = New System.Drawing.Point(8, 184)
        Me.MissingFilesButton.Name = "Button無いファイル一覧"
        Me.MissingFilesButton.Size = New System.Drawing.Size(232, 48)
        Me.MissingFilesButton.TabIndex = 8
        Me.MissingFilesButton.Text = "無いファイル一覧"
        Me.MissingFilesButton.UseVisualStyleBackColor = True
        '
        'MissingExesButton
        '
        Me.MissingExesButton.Enabled = False
        Me.MissingExesButton.Location = New System.Drawing.Point(8, 128)
        Me.MissingExesButton.Name = "Button無いEXE一覧"
        Me.MissingExesButton.Size = New System.Drawing.Size(232, 48)
        Me.MissingExesButton.TabIndex = 7
        Me.MissingExesButton.Text = "無いEXE一覧"
        Me.MissingExesButton.UseVisualStyleBackColor = True
        '
        'FileCopyPage
        '
        Me.FileCopyPage.Controls.Add(Me.DeleteAllWorkDataButton)
        Me.FileCopyPage.Controls.Add(Me.CheckCompletionButton)
        Me.FileCopyPage.Controls.Add(Me.UsbCopySaveButton)
        Me.FileCopyPage.Controls.Add(Me.UsbCopyLoadButton)
        Me.FileCopyPage.Location = New System.Drawing.Point(4, 30)
        Me.FileCopyPage.Name = "TabPageコピー"
        Me.FileCopyPage.Size = New System.Drawing.Size(392, 238)
        Me.FileCopyPage.TabIndex = 2
        Me.FileCopyPage.Text = "ﾌｧｲﾙｺﾋﾟｰ"
        Me.FileCopyPage.UseVisualStyleBackColor = True
        '
        'DeleteAllWorkDataButton
        '
        Me.DeleteAllWorkDataButton.Location = New System.Drawing.Point(8, 184)
        Me.DeleteAllWorkDataButton.Name = "Button作業データの全削除"
        Me.DeleteAllWorkDataButton.Size = New System.Drawing.Size(240, 48)
        Me.DeleteAllWorkDataButton.TabIndex = 6
        Me.DeleteAllWorkDataButton.Text = "作業データの完全削除"
        Me.DeleteAllWorkDataButton.UseVisualStyleBackColor = True
        '
        'CheckCompletionButton
        '
        Me.CheckCompletionButton.Location = New System.Drawing.Point(8, 128)
        Me.CheckCompletionButton.Name = "Buttonコピー完了か確認"
        Me.CheckCompletionButton.Size = New System.Drawing.Size(240, 48)
        Me.CheckCompletionButton.TabIndex = 5
        Me.CheckCompletionButton.Text = "コピー完了か確認"
        Me.CheckCompletionButton.UseVisualStyleBackColor = True
        '
        'RecordAddPage
        '
        Me.RecordAddPage.Controls.Add(Me.SaveDataButton)
        Me.RecordAddPage.Controls.Add(Me.DeleteWorkDataOnlyButton)
        Me.RecordAddPage.Controls.Add(Me.FinalSetButton)
        Me.RecordAddPage.Controls.Add(Me.DisplayTestButton)
        Me.RecordAddPage.Controls.Add(Me.MergeRecordsButton)
        Me.RecordAddPage.Controls.Add(Me.BuildRecordsButton)
        Me.RecordAddPage.Location = New System.Drawing.Point(4, 30)
        Me.RecordAddPage.Name = "TabPageレコード追加"
        Me.RecordAddPage.Size = New System.Drawing.Size(392, 238)
        Me.RecordAddPage.TabIndex = 3
        Me.RecordAddPage.Text = "ﾚｺｰﾄﾞ追加"
        Me.RecordAddPage.UseVisualStyleBackColor = True
        '
        'SaveDataButton
        '
        Me.SaveDataButton.Location = New System.Drawing.Point(264, 80)
        Me.SaveDataButton.Name = "ButtonSaveData保存"
        Me.SaveDataButton.Size = New System.Drawing.Size(120, 48)
        Me.SaveDataButton.TabIndex = 11
        Me.SaveDataButton.Text = "SaveData保存"
        Me.SaveDataButton.UseVisualStyleBackColor = True
        Me.SaveDataButton.Visible = False
        '
        'DeleteWorkDataOnlyButton
        '
        Me.DeleteWorkDataOnlyButton.Location = New System.Drawing.Point(8, 184)
        Me.DeleteWorkDataOnlyButton.Name = "Button作業データの全削除2"
        Me.DeleteWorkDataOnlyButton.Size = New System.Drawing.Size(240, 48)
        Me.DeleteWorkDataOnlyButton.TabIndex = 10
        Me.DeleteWorkDataOnlyButton.Text = "作業データのみ全削除"
        Me.DeleteWorkDataOnlyButton.UseVisualStyleBackColor = True
        '
        'FinalSetButton
        '
        Me.FinalSetButton.Location = New System.Drawing.Point(8, 128)
        Me.FinalSetButton.Name = "Buttonレコード最終セット"
        Me.FinalSetButton.Size = New System.Drawing.Size(240, 48)
        Me.FinalSetButton.TabIndex = 9
        Me.FinalSetButton.Text = "レコード最終セット"
        Me.FinalSetButton.UseVisualStyleBackColor = True
        '
        'DisplayTestButton
        '
        Me.DisplayTestButton.Location = New System.Drawing.Point(264, 16)
        Me.DisplayTestButton.Name = "Button表示試験"
        Me.DisplayTestButton.Size = New System.Drawing.Size(120, 56)
        Me.DisplayTestButton.TabIndex = 8
        Me.DisplayTestButton.Text = "表示試験" & vbCrLf & "dummy"
        Me.DisplayTestButton.UseVisualStyleBackColor = True
        Me.DisplayTestButton.Visible = False
        '
        'MergeRecordsButton
        '
        Me.MergeRecordsButton.Location = New System.Drawing.Point(8, 72)
        Me.MergeRecordsButton.Name = "Buttonレコード情報合体"
        Me.MergeRecordsButton.Size = New System.Drawing.Size(240, 48)
        Me.MergeRecordsButton.TabIndex = 7
        Me.MergeRecordsButton.Text = "レコード情報合体"
        Me.MergeRecordsButton.UseVisualStyleBackColor = True
        '
        'BuildRecordsButton
        '
        Me.BuildRecordsButton.Location = New System.Drawing.Point(8, 16)
        Me.BuildRecordsButton.Name = "Buttonレコード情報作成"
        Me.BuildRecordsButton.Size = New System.Drawing.Size(240, 48)
        Me.BuildRecordsButton.TabIndex = 6
        Me.BuildRecordsButton.Text = "レコード情報作成"
        Me.BuildRecordsButton.UseVisualStyleBackColor = True
        '
        'OverlayLabel
        '
        Me.OverlayLabel.BackColor = System.Drawing.Color.FromArgb(255, 255, 192)
        Me.OverlayLabel.Font = New System.Drawing.Font("MS UI Gothic", 36.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.OverlayLabel.Location = New System.Drawing.Point(536, 8)
        Me.OverlayLabel.Name = "Label警告"
        Me.OverlayLabel.Size = New System.Drawing.Size(384, 184)
        Me.OverlayLabel.TabIndex = 8
        Me.OverlayLabel.Text = "USBドライブを" & vbCrLf & vbCrLf & "選択して下さい" & vbCrLf
        Me.OverlayLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'FileDialog
        '
        Me.FileDialog.FileName = "OpenFileDialog1"
        '
        'StatusLabel
        '
        Me.StatusLabel.Location = New System.Drawing.Point(24, 424)
        Me.StatusLabel.Name = "Label命令Msg"
        Me.StatusLabel.Size = New System.Drawing.Size(392, 48)
        Me.StatusLabel.TabIndex = 9
        Me.StatusLabel.Text = "なし　？？？"
        '
        'NoteLabel
        '
        Me.NoteLabel.AutoSize = True
        Me.NoteLabel.Location = New System.Drawing.Point(24, 408)
        Me.NoteLabel.Name = "Label1"
        Me.NoteLabel.Size = New System.Drawing.Size(61, 12)
        Me.NoteLabel.TabIndex = 10
        Me.NoteLabel.Text = "次にやること"
        '
        'SourceInfoLabel
        '
        Me.SourceInfoLabel.AutoSize = True
        Me.SourceInfoLabel.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.SourceInfoLabel.Location = New System.Drawing.Point(16, 56)
        Me.SourceInfoLabel.Name = "Labelコピー元"
        Me.SourceInfoLabel.Size = New System.Drawing.Size(60, 16)
        Me.SourceInfoLabel.TabIndex = 11
        Me.SourceInfoLabel.Text = "コピー元"
        '
        'DestinationInfoLabel
        '
        Me.DestinationInfoLabel.AutoSize = True
        Me.DestinationInfoLabel.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.DestinationInfoLabel.Location = New System.Drawing.Point(16, 80)
        Me.DestinationInfoLabel.Name = "Labelコピー先"
        Me.DestinationInfoLabel.Size = New System.Drawing.Size(60, 16)
        Me.DestinationInfoLabel.TabIndex = 12
        Me.DestinationInfoLabel.Text = "コピー先"
        '
        'QuitButton
        '
        Me.QuitButton.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.QuitButton.Location = New System.Drawing.Point(296, 8)
        Me.QuitButton.Name = "Button一旦終了"
        Me.QuitButton.Size = New System.Drawing.Size(120, 32)
        Me.QuitButton.TabIndex = 13
        Me.QuitButton.Text = "一旦終了"
        Me.QuitButton.UseVisualStyleBackColor = True
        '
        'UsageInfoLabel
        '
        Me.UsageInfoLabel.AutoSize = True
        Me.UsageInfoLabel.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.UsageInfoLabel.Location = New System.Drawing.Point(16, 104)
        Me.UsageInfoLabel.Name = "Label使用"
        Me.UsageInfoLabel.Size = New System.Drawing.Size(56, 16)
        Me.UsageInfoLabel.TabIndex = 14
        Me.UsageInfoLabel.Text = "使用中"
        '
        'MainForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(431, 480)
        Me.Controls.Add(Me.UsageInfoLabel)
        Me.Controls.Add(Me.QuitButton)
        Me.Controls.Add(Me.DestinationInfoLabel)
        Me.Controls.Add(Me.SourceInfoLabel)
        Me.Controls.Add(Me.NoteLabel)
        Me.Controls.Add(Me.StatusLabel)
        Me.Controls.Add(Me.OverlayLabel)
        Me.Controls.Add(Me.WizardTabs)
        Me.Controls.Add(Me.ContentPanel)
        Me.Controls.Add(Me.DriveComboBox)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.Name = "FormCMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "起動時刻管理のデータコピー"
        Me.WizardTabs.ResumeLayout(False)
        Me.ReadPage.ResumeLayout(False)
        Me.CheckPage.ResumeLayout(False)
        Me.FileCopyPage.ResumeLayout(False)
        Me.RecordAddPage.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub
End Class

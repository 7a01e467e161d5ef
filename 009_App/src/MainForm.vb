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
    Friend WithEvents UsbSaveButton As System.Windows.Forms.Button
    Friend WithEvents RecordLoadButton As System.Windows.Forms.Button
    Friend WithEvents UsbLoadButton As System.Windows.Forms.Button
    Friend WithEvents UsbCopySaveButton As System.Windows.Forms.Button
    Friend WithEvents StartButton As System.Windows.Forms.Button
    Friend WithEvents DriveComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents ContentPanel As System.Windows.Forms.Panel
    Friend WithEvents RefreshTimer As System.Windows.Forms.Timer
    ''' <summary>
    ''' Shadows hides the inherited Form.HelpButton property, so this name means the button only
    ''' when the form is typed as MainForm.
    ''' </summary>
    Friend Shadows WithEvents HelpButton As System.Windows.Forms.Button
    Friend WithEvents WizardTabs As System.Windows.Forms.TabControl
    Friend WithEvents SourcePage As System.Windows.Forms.TabPage
    Friend WithEvents TransferPage As System.Windows.Forms.TabPage
    Friend WithEvents CompletePage As System.Windows.Forms.TabPage
    Friend WithEvents NextButton As System.Windows.Forms.Button
    Friend WithEvents BackButton As System.Windows.Forms.Button
    Friend WithEvents OverlayLabel As System.Windows.Forms.Label
    Friend WithEvents CloseButton As System.Windows.Forms.Button
    Friend WithEvents FileDialog As System.Windows.Forms.OpenFileDialog
    Friend WithEvents ReadyPage As System.Windows.Forms.TabPage
    Friend WithEvents RetryButton As System.Windows.Forms.Button
    Friend WithEvents ScanButton As System.Windows.Forms.Button
    Friend WithEvents StopButton As System.Windows.Forms.Button
    Friend WithEvents SaveButton As System.Windows.Forms.Button
    Friend WithEvents ApplyButton As System.Windows.Forms.Button
    Friend WithEvents ResetButton As System.Windows.Forms.Button
    Friend WithEvents ExportButton As System.Windows.Forms.Button
    Friend WithEvents StatusLabel As System.Windows.Forms.Label
    Friend WithEvents NoteLabel As System.Windows.Forms.Label
    Friend WithEvents SourceInfoLabel As System.Windows.Forms.Label
    Friend WithEvents DestinationInfoLabel As System.Windows.Forms.Label
    Friend WithEvents OptionsButton As System.Windows.Forms.Button
    Friend WithEvents UsageInfoLabel As System.Windows.Forms.Label
    Friend WithEvents ConfirmButton As System.Windows.Forms.Button

    Public _copyVersionText As String = "起動時刻コピー18年08月33日"
    Public _managerVersionText As String = "起動時刻管理18年03月34日"
    Private _statusValue As Object = 0
    Private _canRefresh As Boolean = False
    Private AppDataPath As String = Application.StartupPath
    Private ProgramFilesPath As String = HostBridge.WindowsFolder(Environment.SpecialFolder.ProgramFiles)
    ''' <summary>
    ''' This asks the system for the 32-bit Program Files folder, e.g. "C:\Program Files (x86)"
    ''' on 64-bit Windows.
    ''' </summary>
    Private ProgramFilesX86Path As String = HostBridge.WindowsFolder(Environment.SpecialFolder.ProgramFilesX86)
    Private MyDocumentsPath As String = Environment.GetFolderPath(Environment.SpecialFolder.Personal)
    Private MyMusicPath As String = Environment.GetFolderPath(Environment.SpecialFolder.MyMusic)
    Private MyPicturesPath As String = Environment.GetFolderPath(Environment.SpecialFolder.MyPictures)
    Private DesktopPath As String = Environment.GetFolderPath(Environment.SpecialFolder.Desktop)
    Private SystemFolderPath As String = HostBridge.WindowsFolder(Environment.SpecialFolder.System)
    Private DownloadsPath As String = Path.GetDirectoryName(DesktopPath) & "\Downloads"
    ''' <summary>
    ''' This takes the parent of the system folder, e.g. "C:\Windows\system32" gives "C:\Windows".
    ''' </summary>
    Private WindowsFolderPath As String = Path.GetDirectoryName(SystemFolderPath)
    Private FavoritesPath As String = HostBridge.WindowsFolder(Environment.SpecialFolder.Favorites)
    Private StartupTimeFolder As String
    Public SecondaryFolder As String = Application.StartupPath & "\なんでもFile保存フォルダ"
    Private _isEnabledFlag As Boolean = True
    Private _hddDisabled As Boolean = False
    Private _isAborted As Boolean = False
    Private Report As String = ""
    Private PreferProgramFiles As Boolean = False
    Private _copyMode As Integer = 0
    Private _isStarted As Boolean = False
    Private _hasMissingFiles As Boolean = False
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
    Private _driveNames(0) As String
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

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally makes sure the base form is still disposed if disposing the components
        ' throws.
        Try
            If disposing AndAlso _components IsNot Nothing Then
                _components.Dispose()
            End If
        Finally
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
        Me.StartButton = New System.Windows.Forms.Button()
        Me.DriveComboBox = New System.Windows.Forms.ComboBox()
        Me.ContentPanel = New System.Windows.Forms.Panel()
        Me.HelpButton = New System.Windows.Forms.Button()
        Me.RefreshTimer = New System.Windows.Forms.Timer(Me._components)
        Me.WizardTabs = New System.Windows.Forms.TabControl()
        Me.SourcePage = New System.Windows.Forms.TabPage()
        Me.CloseButton = New System.Windows.Forms.Button()
        Me.TransferPage = New System.Windows.Forms.TabPage()
        Me.NextButton = New System.Windows.Forms.Button()
        Me.BackButton = New System.Windows.Forms.Button()
        Me.CompletePage = New System.Windows.Forms.TabPage()
        Me.ResetButton = New System.Windows.Forms.Button()
        Me.RetryButton = New System.Windows.Forms.Button()
        Me.ReadyPage = New System.Windows.Forms.TabPage()
        Me.ConfirmButton = New System.Windows.Forms.Button()
        Me.ExportButton = New System.Windows.Forms.Button()
        Me.ApplyButton = New System.Windows.Forms.Button()
        Me.SaveButton = New System.Windows.Forms.Button()
        Me.StopButton = New System.Windows.Forms.Button()
        Me.ScanButton = New System.Windows.Forms.Button()
        Me.OverlayLabel = New System.Windows.Forms.Label()
        Me.FileDialog = New System.Windows.Forms.OpenFileDialog()
        Me.StatusLabel = New System.Windows.Forms.Label()
        Me.NoteLabel = New System.Windows.Forms.Label()
        Me.SourceInfoLabel = New System.Windows.Forms.Label()
        Me.DestinationInfoLabel = New System.Windows.Forms.Label()
        Me.OptionsButton = New System.Windows.Forms.Button()
        Me.UsageInfoLabel = New System.Windows.Forms.Label()
        Me.WizardTabs.SuspendLayout()
        Me.SourcePage.SuspendLayout()
        Me.TransferPage.SuspendLayout()
        Me.CompletePage.SuspendLayout()
        Me.ReadyPage.SuspendLayout()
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
        'StartButton
        '
        Me.StartButton.Location = New System.Drawing.Point(8, 72)
        Me.StartButton.Name = "ButtonUSBcopyファイル書込み"
        Me.StartButton.Size = New System.Drawing.Size(240, 48)
        Me.StartButton.TabIndex = 4
        Me.StartButton.Text = "USBから読み込んで" & vbCrLf & "ファイル書込み"
        Me.StartButton.UseVisualStyleBackColor = True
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
        'HelpButton
        '
        Me.HelpButton.Enabled = False
        Me.HelpButton.Location = New System.Drawing.Point(8, 72)
        Me.HelpButton.Name = "Buttonファイルがあるか調査"
        Me.HelpButton.Size = New System.Drawing.Size(232, 48)
        Me.HelpButton.TabIndex = 6
        Me.HelpButton.Text = "ファイルがあるか調査"
        Me.HelpButton.UseVisualStyleBackColor = True
        '
        'RefreshTimer
        '
        Me.RefreshTimer.Interval = 5000
        '
        'WizardTabs
        '
        Me.WizardTabs.Controls.Add(Me.SourcePage)
        Me.WizardTabs.Controls.Add(Me.TransferPage)
        Me.WizardTabs.Controls.Add(Me.CompletePage)
        Me.WizardTabs.Controls.Add(Me.ReadyPage)
        Me.WizardTabs.Font = New System.Drawing.Font("MS UI Gothic", 15.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.WizardTabs.Location = New System.Drawing.Point(16, 128)
        Me.WizardTabs.Name = "TabControl1"
        Me.WizardTabs.SelectedIndex = 0
        Me.WizardTabs.Size = New System.Drawing.Size(400, 272)
        Me.WizardTabs.TabIndex = 7
        '
        'SourcePage
        '
        Me.SourcePage.Controls.Add(Me.CloseButton)
        Me.SourcePage.Controls.Add(Me.RecordLoadButton)
        Me.SourcePage.Controls.Add(Me.UsbSaveButton)
        Me.SourcePage.Location = New System.Drawing.Point(4, 30)
        Me.SourcePage.Name = "TabPage読込"
        Me.SourcePage.Padding = New System.Windows.Forms.Padding(3)
        Me.SourcePage.Size = New System.Drawing.Size(392, 238)
        Me.SourcePage.TabIndex = 0
        Me.SourcePage.Text = "初期読込"
        Me.SourcePage.UseVisualStyleBackColor = True
        '
        'CloseButton
        '
        Me.CloseButton.Location = New System.Drawing.Point(8, 128)
        Me.CloseButton.Name = "Button初期読込やりなおし"
        Me.CloseButton.Size = New System.Drawing.Size(232, 48)
        Me.CloseButton.TabIndex = 2
        Me.CloseButton.Text = "やりなおし（消去）"
        Me.CloseButton.UseVisualStyleBackColor = True
        '
        'TransferPage
        '
        Me.TransferPage.Controls.Add(Me.NextButton)
        Me.TransferPage.Controls.Add(Me.BackButton)
        Me.TransferPage.Controls.Add(Me.HelpButton)
        Me.TransferPage.Controls.Add(Me.UsbLoadButton)
        Me.TransferPage.Location = New System.Drawing.Point(4, 30)
        Me.TransferPage.Name = "TabPage調査"
        Me.TransferPage.Padding = New System.Windows.Forms.Padding(3)
        Me.TransferPage.Size = New System.Drawing.Size(392, 238)
        Me.TransferPage.TabIndex = 1
        Me.TransferPage.Text = "有無調査"
        Me.TransferPage.UseVisualStyleBackColor = True
        '
        'NextButton
        '
        Me.NextButton.Enabled = False
        Me.NextButton.Location = New System.Drawing.Point(8, 184)
        Me.NextButton.Name = "Button無いファイル一覧"
        Me.NextButton.Size = New System.Drawing.Size(232, 48)
        Me.NextButton.TabIndex = 8
        Me.NextButton.Text = "無いファイル一覧"
        Me.NextButton.UseVisualStyleBackColor = True
        '
        'BackButton
        '
        Me.BackButton.Enabled = False
        Me.BackButton.Location = New System.Drawing.Point(8, 128)
        Me.BackButton.Name = "Button無いEXE一覧"
        Me.BackButton.Size = New System.Drawing.Size(232, 48)
        Me.BackButton.TabIndex = 7
        Me.BackButton.Text = "無いEXE一覧"
        Me.BackButton.UseVisualStyleBackColor = True
        '
        'CompletePage
        '
        Me.CompletePage.Controls.Add(Me.ResetButton)
        Me.CompletePage.Controls.Add(Me.RetryButton)
        Me.CompletePage.Controls.Add(Me.UsbCopySaveButton)
        Me.CompletePage.Controls.Add(Me.StartButton)
        Me.CompletePage.Location = New System.Drawing.Point(4, 30)
        Me.CompletePage.Name = "TabPageコピー"
        Me.CompletePage.Size = New System.Drawing.Size(392, 238)
        Me.CompletePage.TabIndex = 2
        Me.CompletePage.Text = "ﾌｧｲﾙｺﾋﾟｰ"
        Me.CompletePage.UseVisualStyleBackColor = True
        '
        'ResetButton
        '
        Me.ResetButton.Location = New System.Drawing.Point(8, 184)
        Me.ResetButton.Name = "Button作業データの全削除"
        Me.ResetButton.Size = New System.Drawing.Size(240, 48)
        Me.ResetButton.TabIndex = 6
        Me.ResetButton.Text = "作業データの完全削除"
        Me.ResetButton.UseVisualStyleBackColor = True
        '
        'RetryButton
        '
        Me.RetryButton.Location = New System.Drawing.Point(8, 128)
        Me.RetryButton.Name = "Buttonコピー完了か確認"
        Me.RetryButton.Size = New System.Drawing.Size(240, 48)
        Me.RetryButton.TabIndex = 5
        Me.RetryButton.Text = "コピー完了か確認"
        Me.RetryButton.UseVisualStyleBackColor = True
        '
        'ReadyPage
        '
        Me.ReadyPage.Controls.Add(Me.ConfirmButton)
        Me.ReadyPage.Controls.Add(Me.ExportButton)
        Me.ReadyPage.Controls.Add(Me.ApplyButton)
        Me.ReadyPage.Controls.Add(Me.SaveButton)
        Me.ReadyPage.Controls.Add(Me.StopButton)
        Me.ReadyPage.Controls.Add(Me.ScanButton)
        Me.ReadyPage.Location = New System.Drawing.Point(4, 30)
        Me.ReadyPage.Name = "TabPageレコード追加"
        Me.ReadyPage.Size = New System.Drawing.Size(392, 238)
        Me.ReadyPage.TabIndex = 3
        Me.ReadyPage.Text = "ﾚｺｰﾄﾞ追加"
        Me.ReadyPage.UseVisualStyleBackColor = True
        '
        'ConfirmButton
        '
        Me.ConfirmButton.Location = New System.Drawing.Point(264, 80)
        Me.ConfirmButton.Name = "ButtonSaveData保存"
        Me.ConfirmButton.Size = New System.Drawing.Size(120, 48)
        Me.ConfirmButton.TabIndex = 11
        Me.ConfirmButton.Text = "SaveData保存"
        Me.ConfirmButton.UseVisualStyleBackColor = True
        Me.ConfirmButton.Visible = False
        '
        'ExportButton
        '
        Me.ExportButton.Location = New System.Drawing.Point(8, 184)
        Me.ExportButton.Name = "Button作業データの全削除2"
        Me.ExportButton.Size = New System.Drawing.Size(240, 48)
        Me.ExportButton.TabIndex = 10
        Me.ExportButton.Text = "作業データのみ全削除"
        Me.ExportButton.UseVisualStyleBackColor = True
        '
        'ApplyButton
        '
        Me.ApplyButton.Location = New System.Drawing.Point(8, 128)
        Me.ApplyButton.Name = "Buttonレコード最終セット"
        Me.ApplyButton.Size = New System.Drawing.Size(240, 48)
        Me.ApplyButton.TabIndex = 9
        Me.ApplyButton.Text = "レコード最終セット"
        Me.ApplyButton.UseVisualStyleBackColor = True
        '
        'SaveButton
        '
        Me.SaveButton.Location = New System.Drawing.Point(264, 16)
        Me.SaveButton.Name = "Button表示試験"
        Me.SaveButton.Size = New System.Drawing.Size(120, 56)
        Me.SaveButton.TabIndex = 8
        Me.SaveButton.Text = "表示試験" & vbCrLf & "dummy"
        Me.SaveButton.UseVisualStyleBackColor = True
        Me.SaveButton.Visible = False
        '
        'StopButton
        '
        Me.StopButton.Location = New System.Drawing.Point(8, 72)
        Me.StopButton.Name = "Buttonレコード情報合体"
        Me.StopButton.Size = New System.Drawing.Size(240, 48)
        Me.StopButton.TabIndex = 7
        Me.StopButton.Text = "レコード情報合体"
        Me.StopButton.UseVisualStyleBackColor = True
        '
        'ScanButton
        '
        Me.ScanButton.Location = New System.Drawing.Point(8, 16)
        Me.ScanButton.Name = "Buttonレコード情報作成"
        Me.ScanButton.Size = New System.Drawing.Size(240, 48)
        Me.ScanButton.TabIndex = 6
        Me.ScanButton.Text = "レコード情報作成"
        Me.ScanButton.UseVisualStyleBackColor = True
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
        'OptionsButton
        '
        Me.OptionsButton.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.OptionsButton.Location = New System.Drawing.Point(296, 8)
        Me.OptionsButton.Name = "Button一旦終了"
        Me.OptionsButton.Size = New System.Drawing.Size(120, 32)
        Me.OptionsButton.TabIndex = 13
        Me.OptionsButton.Text = "一旦終了"
        Me.OptionsButton.UseVisualStyleBackColor = True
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
        Me.Controls.Add(Me.OptionsButton)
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
        Me.SourcePage.ResumeLayout(False)
        Me.TransferPage.ResumeLayout(False)
        Me.CompletePage.ResumeLayout(False)
        Me.ReadyPage.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub
End Class

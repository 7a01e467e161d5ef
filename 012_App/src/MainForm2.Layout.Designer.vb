Partial Public Class MainForm2

    ' The controls that MainForm2's code names and that no other file declares.
    Friend WithEvents AddScreenSaverButton As System.Windows.Forms.Button
    Friend WithEvents ApplyNameButton As System.Windows.Forms.Button
    Friend WithEvents AutoCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents BasePanel As System.Windows.Forms.Panel
    Friend WithEvents BrowseExeButton As System.Windows.Forms.Button
    Friend WithEvents BrowseFileButton As System.Windows.Forms.Button
    Friend WithEvents BrowseFolderButton As System.Windows.Forms.Button
    Friend WithEvents ChangeExeButton As System.Windows.Forms.Button
    Friend WithEvents ChangeFileButton As System.Windows.Forms.Button
    Friend WithEvents CheckAllByCategoryMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CheckAllByIconMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CheckAllByPathMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CheckAllByTitleMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CleanupMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CopyFirstButton As System.Windows.Forms.Button
    Friend WithEvents CopyFocusedButton As System.Windows.Forms.Button
    Friend WithEvents CopySecondButton As System.Windows.Forms.Button
    Friend WithEvents CountsPanel As System.Windows.Forms.Panel
    Friend WithEvents DeleteBackupsButton As System.Windows.Forms.Button
    Friend WithEvents DeleteByCategoryMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DeleteByIconMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DeleteByPathMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DeleteByTitleMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DeleteUnusedButton As System.Windows.Forms.Button
    Friend WithEvents DetailLabel As System.Windows.Forms.Label
    Friend WithEvents DropExeButton As System.Windows.Forms.Button
    Friend WithEvents DropFileButton As System.Windows.Forms.Button
    Friend WithEvents DuplicateCheckButton As System.Windows.Forms.Button
    Friend WithEvents ExecuteLink As System.Windows.Forms.LinkLabel
    Friend WithEvents ExeReportButton As System.Windows.Forms.Button
    Friend WithEvents fag As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents fhp As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FileReportButton As System.Windows.Forms.Button
    Friend WithEvents FirstSourceButton As System.Windows.Forms.Button
    Friend WithEvents FirstTargetButton As System.Windows.Forms.Button
    Friend Shadows WithEvents HelpButton As System.Windows.Forms.Button
    Friend WithEvents HibernateButton As System.Windows.Forms.Button
    Friend WithEvents HoverLabel As System.Windows.Forms.Label
    Friend WithEvents ImportSettingsButton As System.Windows.Forms.Button
    Friend WithEvents Interval1000RadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents Interval2000RadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents Interval4000RadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents Interval500RadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents LabelReportButton As System.Windows.Forms.Button
    Friend WithEvents LaunchButton As System.Windows.Forms.Button
    Friend WithEvents LaunchFileMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LaunchPathMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MainTimer As System.Windows.Forms.Timer
    Friend WithEvents MenuButton As System.Windows.Forms.Button
    Friend WithEvents MigrateToEdgeButton As System.Windows.Forms.Button
    Friend WithEvents OpenFolderButton As System.Windows.Forms.Button
    Friend WithEvents OpenFolderMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OpenLibraryFolderMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OpenLocationMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OpenLogMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OpenTrayItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OpenTrayItem2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OptionComboBox1 As System.Windows.Forms.ComboBox
    Friend WithEvents OptionComboBox2 As System.Windows.Forms.ComboBox
    Friend WithEvents OptionComboBox3 As System.Windows.Forms.ComboBox
    Friend WithEvents OptionComboBox4 As System.Windows.Forms.ComboBox
    Friend WithEvents OptionComboBox5 As System.Windows.Forms.ComboBox
    Friend WithEvents OtherButton1 As System.Windows.Forms.Button
    Friend WithEvents OtherButton2 As System.Windows.Forms.Button
    Friend WithEvents PrimaryAddButton As System.Windows.Forms.Button
    Friend WithEvents PrimaryClearButton As System.Windows.Forms.Button
    Friend WithEvents PrimaryEntryLabel As System.Windows.Forms.Label
    Friend WithEvents PropertyTrayButton As System.Windows.Forms.Button
    Friend WithEvents RefreshButton As System.Windows.Forms.Button
    Friend WithEvents RefreshLabel1 As System.Windows.Forms.Label
    Friend WithEvents RefreshLabel2 As System.Windows.Forms.Label
    Friend WithEvents RefreshMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RegisterButton As System.Windows.Forms.Button
    Friend WithEvents RegisterMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RemoveMinorButton As System.Windows.Forms.Button
    Friend WithEvents RemoveUnusableMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RemoveUnusedExeButton As System.Windows.Forms.Button
    Friend WithEvents RemoveUnusedFilesButton As System.Windows.Forms.Button
    Friend WithEvents RemoveUnusedOptionsButton As System.Windows.Forms.Button
    Friend WithEvents RenameCurrentButton As System.Windows.Forms.Button
    Friend WithEvents RenameOtherButton As System.Windows.Forms.Button
    Friend WithEvents ReportButton As System.Windows.Forms.Button
    Friend WithEvents ResetButton As System.Windows.Forms.Button
    Friend WithEvents ResetKeepBackupsButton As System.Windows.Forms.Button
    Friend WithEvents RestoreMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ResumeMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RunItemButton As System.Windows.Forms.Button
    Friend WithEvents SecondaryAddButton As System.Windows.Forms.Button
    Friend WithEvents SecondaryClearButton As System.Windows.Forms.Button
    Friend WithEvents SecondaryEntryLabel As System.Windows.Forms.Label
    Friend WithEvents SettingsButton As System.Windows.Forms.Button
    Friend WithEvents ShowFileMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ShutdownMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents UncheckAllByCategoryMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents UncheckAllByIconMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents UncheckAllByPathMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents UncheckAllByTitleMenuItem As System.Windows.Forms.ToolStripMenuItem

    Friend WithEvents ActionButton1 As System.Windows.Forms.Button
    Friend WithEvents ActionButton2 As System.Windows.Forms.Button
    Friend WithEvents AddAfterMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AddBeforeMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AddButton As System.Windows.Forms.Button
    Friend WithEvents AutoUpdateTimer As System.Windows.Forms.Timer
    Friend WithEvents btfast As System.Windows.Forms.Button
    Friend WithEvents Button機能停止 As System.Windows.Forms.Button
    Friend WithEvents Button継続 As System.Windows.Forms.Button
    Friend WithEvents Button軽微作業 As System.Windows.Forms.Button
    Friend WithEvents CaptureStopButton As System.Windows.Forms.Button
    Friend WithEvents Chat_DelListMenu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CheckTimer As System.Windows.Forms.Timer
    Friend WithEvents ClockTimer As System.Windows.Forms.Timer
    Friend WithEvents ComboBoxMode As System.Windows.Forms.ComboBox
    Friend WithEvents ContentPanel As System.Windows.Forms.Panel
    Friend WithEvents C終了 As System.Windows.Forms.Button
    Friend WithEvents C起動ボタン As System.Windows.Forms.Button
    Friend WithEvents DetailPanel As System.Windows.Forms.Panel
    Friend WithEvents DetailPicture As System.Windows.Forms.PictureBox
    Friend WithEvents DisplayBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents DisplayBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents DisplayBox3 As System.Windows.Forms.PictureBox
    Friend WithEvents DisplayBox4 As System.Windows.Forms.PictureBox
    Friend WithEvents DisplayPanel As System.Windows.Forms.Panel
    Friend WithEvents EmergencyStopButton As System.Windows.Forms.Button
    Friend WithEvents EntryContextMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents EntryEditMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents EntryList As System.Windows.Forms.PictureBox
    Friend WithEvents EntryListPicture As System.Windows.Forms.PictureBox
    Friend WithEvents EntryPanel As System.Windows.Forms.Panel
    Friend WithEvents EntryPictureBox As System.Windows.Forms.PictureBox
    Friend WithEvents ewp As System.Windows.Forms.PictureBox
    Friend WithEvents ewq As System.Windows.Forms.Button
    Friend WithEvents ewr As System.Windows.Forms.PictureBox
    Friend WithEvents ewt As System.Windows.Forms.PictureBox
    Friend WithEvents ewu As System.Windows.Forms.Button
    Friend WithEvents ewv As System.Windows.Forms.Button
    Friend WithEvents eww As System.Windows.Forms.PictureBox
    Friend WithEvents ExeDetailMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExeMinimizeMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExeOpenDialog As System.Windows.Forms.OpenFileDialog
    Friend WithEvents ExpandMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExtraButton1 As System.Windows.Forms.Button
    Friend WithEvents ExtraButton2 As System.Windows.Forms.Button
    Friend WithEvents ExtraButton3 As System.Windows.Forms.Button
    Friend WithEvents ExtraButton4 As System.Windows.Forms.Button
    Friend WithEvents ExtraButton5 As System.Windows.Forms.Button
    Friend WithEvents ExtraButton6 As System.Windows.Forms.Button
    Friend WithEvents ExtraButton7 As System.Windows.Forms.Button
    Friend WithEvents exz As System.Windows.Forms.Button
    Friend WithEvents eye As System.Windows.Forms.Button
    Friend WithEvents eyo As System.Windows.Forms.CheckBox
    Friend WithEvents fib As System.Windows.Forms.Label
    Friend WithEvents FileDetailMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FileOpenDialog As System.Windows.Forms.OpenFileDialog
    Friend WithEvents FocusTargetControl As System.Windows.Forms.Button
    Friend WithEvents FolderDialog As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents FramedPanel1 As System.Windows.Forms.Panel
    Friend WithEvents FramedPanel2 As System.Windows.Forms.Panel
    Friend WithEvents FramedPanel3 As System.Windows.Forms.Panel
    Friend WithEvents HeaderPanel As System.Windows.Forms.Panel
    Friend WithEvents HourUpDown As System.Windows.Forms.NumericUpDown
    Friend WithEvents IEも開く As System.Windows.Forms.Button
    Friend WithEvents ItemContextMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ItemDisplay As System.Windows.Forms.PictureBox
    Friend WithEvents ItemPanel1 As System.Windows.Forms.Panel
    Friend WithEvents ItemPanel2 As System.Windows.Forms.Panel
    Friend WithEvents ItemPanel3 As System.Windows.Forms.Panel
    Friend WithEvents ItemPanel4 As System.Windows.Forms.Panel
    Friend WithEvents LabelAfterBox As System.Windows.Forms.TextBox
    Friend WithEvents LabelBeforeBox As System.Windows.Forms.TextBox
    Friend WithEvents ListDisplay1 As System.Windows.Forms.PictureBox
    Friend WithEvents ListDisplay2 As System.Windows.Forms.PictureBox
    Friend WithEvents ListDisplay3 As System.Windows.Forms.PictureBox
    Friend WithEvents ListDisplay4 As System.Windows.Forms.PictureBox
    Friend WithEvents ListEditButton As System.Windows.Forms.Button
    Friend WithEvents ListFooterPicture As System.Windows.Forms.PictureBox
    Friend WithEvents ListHeaderPicture As System.Windows.Forms.PictureBox
    Friend WithEvents ListPanel As System.Windows.Forms.Panel
    Friend WithEvents ListPictureBox As System.Windows.Forms.PictureBox
    Friend WithEvents ListScrollButton As System.Windows.Forms.Button
    Friend WithEvents ListTimer As System.Windows.Forms.Timer
    Friend WithEvents MainPanel As System.Windows.Forms.Panel
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents MidnightCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents MinuteUpDown As System.Windows.Forms.NumericUpDown
    Friend WithEvents ModeOneMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ModeThreeMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ModeTwoMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ModeZeroMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MoveModeCheck As System.Windows.Forms.CheckBox
    Friend WithEvents NextButton As System.Windows.Forms.Button
    Friend WithEvents NoRunCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents OptionAfterBox As System.Windows.Forms.TextBox
    Friend WithEvents OptionBeforeBox As System.Windows.Forms.TextBox
    Friend WithEvents OptionContextMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents OptionItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OptionItem2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OptionItem3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OptionItem4 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OptionsView As System.Windows.Forms.PictureBox
    Friend WithEvents OptionTextBox As System.Windows.Forms.TextBox
    Friend WithEvents pic_all As System.Windows.Forms.PictureBox
    Friend WithEvents pic_disable As System.Windows.Forms.PictureBox
    Friend WithEvents pic_up As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBamen定位置 As System.Windows.Forms.PictureBox
    Friend WithEvents PollTimer As System.Windows.Forms.Timer
    Friend WithEvents PopupItem01 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupItem02 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupItem03 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupItem04 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupItem05 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupItem06 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupItem07 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupItem08 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupItem09 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupItem10 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupItem11 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupItem12 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupItem13 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupItem14 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupItem15 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupItem16 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupItem17 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupItem18 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupItem19 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupItem20 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupItem21 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupItem22 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupItem23 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupItem24 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupItem25 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupItem26 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupItem27 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupItem28 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents PopupMenu1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents PopupMenu2 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents PopupMenu3 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents PopupMenu4 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents PopupSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents PopupSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents PopupTextBox As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents PreviewBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents PreviewBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents PreviewBox3 As System.Windows.Forms.PictureBox
    Friend WithEvents PreviewBox4 As System.Windows.Forms.PictureBox
    Friend WithEvents PrimaryTimer As System.Windows.Forms.Timer
    Friend WithEvents QuestionButton As System.Windows.Forms.Button
    Friend WithEvents RecContextMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents RecordButton As System.Windows.Forms.Button
    Friend WithEvents RedrawTimer As System.Windows.Forms.Timer
    Friend WithEvents RemoveEntryMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RemoveFromListMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RemoveOptionMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ReserveLabel1 As System.Windows.Forms.Label
    Friend WithEvents ReserveLabel2 As System.Windows.Forms.Label
    Friend WithEvents ReserveLabel3 As System.Windows.Forms.Label
    Friend WithEvents ReserveLabel4 As System.Windows.Forms.Label
    Friend WithEvents RulePanel As System.Windows.Forms.Panel
    Friend WithEvents RunButton As System.Windows.Forms.Button
    Friend WithEvents RunSelectedButton As System.Windows.Forms.Button
    Friend WithEvents SampleCount0MenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SampleCount1MenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SampleCount2MenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SampleCount3MenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ScheduleListView As System.Windows.Forms.PictureBox
    Friend WithEvents ScrollTimer As System.Windows.Forms.Timer
    Friend WithEvents SecondaryTimer As System.Windows.Forms.Timer
    Friend WithEvents SecondUpDown As System.Windows.Forms.NumericUpDown
    Friend WithEvents SelectionTimer As System.Windows.Forms.Timer
    Friend WithEvents SideButton1 As System.Windows.Forms.Button
    Friend WithEvents SideButton2 As System.Windows.Forms.Button
    Friend WithEvents SideButton3 As System.Windows.Forms.Button
    Friend WithEvents SideMenuPanel As System.Windows.Forms.Panel
    Friend WithEvents SidePanel As System.Windows.Forms.Panel
    Friend WithEvents SourcePanel As System.Windows.Forms.Panel
    Friend WithEvents SubTimer As System.Windows.Forms.Timer
    Friend WithEvents TargetPanel As System.Windows.Forms.Panel
    Friend WithEvents TimelinePanel As System.Windows.Forms.Panel
    Friend WithEvents Timer2 As System.Windows.Forms.Timer
    Friend WithEvents ToolPanel As System.Windows.Forms.Panel
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents TopMenuStrip As System.Windows.Forms.MenuStrip
    Friend WithEvents UpdateButton As System.Windows.Forms.Button
    Friend WithEvents UpperPanel As System.Windows.Forms.Panel
    Friend WithEvents ViewerPanel As System.Windows.Forms.Panel
    Friend WithEvents WatchTimer As System.Windows.Forms.Timer
    Friend WithEvents クリックして記録書き込み As System.Windows.Forms.Button
    Friend WithEvents ログ_起動記録 As System.Windows.Forms.ListBox
    Friend WithEvents 予約を設定 As System.Windows.Forms.Button
    Friend WithEvents 実行 As System.Windows.Forms.Button
    Friend WithEvents 起動時に選択再IEも開く As System.Windows.Forms.Button





    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.ComponentsContainer = New System.ComponentModel.Container()
        Me.AboutMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ActionButton1 = New System.Windows.Forms.Button()
        Me.ActionButton2 = New System.Windows.Forms.Button()
        Me.AddAfterMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AddBeforeMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AddButton = New System.Windows.Forms.Button()
        Me.AddScreenSaverButton = New System.Windows.Forms.Button()
        Me.ApplyNameButton = New System.Windows.Forms.Button()
        Me.AutoCheckBox = New System.Windows.Forms.CheckBox()
        Me.AutoSaveCheckBox = New System.Windows.Forms.CheckBox()
        Me.AutoUpdateTimer = New System.Windows.Forms.Timer(Me.ComponentsContainer)
        Me.BasePanel = New System.Windows.Forms.Panel()
        Me.BrowseButton = New System.Windows.Forms.Button()
        Me.BrowseExeButton = New System.Windows.Forms.Button()
        Me.BrowseFileButton = New System.Windows.Forms.Button()
        Me.BrowseFolderButton = New System.Windows.Forms.Button()
        Me.btfast = New System.Windows.Forms.Button()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Button12 = New System.Windows.Forms.Button()
        Me.Button13 = New System.Windows.Forms.Button()
        Me.Button22 = New System.Windows.Forms.Button()
        Me.Button機能停止 = New System.Windows.Forms.Button()
        Me.Button継続 = New System.Windows.Forms.Button()
        Me.Button軽微作業 = New System.Windows.Forms.Button()
        Me.CancelButton = New System.Windows.Forms.Button()
        Me.ChangeExeButton = New System.Windows.Forms.Button()
        Me.ChangeFileButton = New System.Windows.Forms.Button()
        Me.Chat_DelListMenu = New System.Windows.Forms.ToolStripMenuItem()
        Me.CheckAllByCategoryMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CheckAllByIconMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CheckAllByPathMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CheckAllByTitleMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CheckBox = New System.Windows.Forms.CheckBox()
        Me.CheckBox1 = New System.Windows.Forms.CheckBox()
        Me.CheckBox2 = New System.Windows.Forms.CheckBox()
        Me.CheckBox3 = New System.Windows.Forms.CheckBox()
        Me.CheckBox4 = New System.Windows.Forms.CheckBox()
        Me.CheckBox5 = New System.Windows.Forms.CheckBox()
        Me.CheckBox6 = New System.Windows.Forms.CheckBox()
        Me.CheckBox7 = New System.Windows.Forms.CheckBox()
        Me.CheckTimer = New System.Windows.Forms.Timer(Me.ComponentsContainer)
        Me.CleanupMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ClockTimer = New System.Windows.Forms.Timer(Me.ComponentsContainer)
        Me.ComboBox1 = New System.Windows.Forms.ComboBox()
        Me.ComboBox2 = New System.Windows.Forms.ComboBox()
        Me.ComboBox3 = New System.Windows.Forms.ComboBox()
        Me.ComboBox4 = New System.Windows.Forms.ComboBox()
        Me.ComboBoxMode = New System.Windows.Forms.ComboBox()
        Me.ConfirmCheckBox = New System.Windows.Forms.CheckBox()
        Me.ContentPanel = New System.Windows.Forms.Panel()
        Me.CopyFirstButton = New System.Windows.Forms.Button()
        Me.CopyFocusedButton = New System.Windows.Forms.Button()
        Me.CopySecondButton = New System.Windows.Forms.Button()
        Me.CountsPanel = New System.Windows.Forms.Panel()
        Me.C終了 = New System.Windows.Forms.Button()
        Me.C起動ボタン = New System.Windows.Forms.Button()
        Me.DateTimePicker1 = New System.Windows.Forms.DateTimePicker()
        Me.DeleteBackupsButton = New System.Windows.Forms.Button()
        Me.DeleteByCategoryMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DeleteByIconMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DeleteByPathMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DeleteByTitleMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DeleteUnusedButton = New System.Windows.Forms.Button()
        Me.DetailLabel = New System.Windows.Forms.Label()
        Me.DetailPanel = New System.Windows.Forms.Panel()
        Me.DetailPicture = New System.Windows.Forms.PictureBox()
        Me.DisplayBox1 = New System.Windows.Forms.PictureBox()
        Me.DisplayBox2 = New System.Windows.Forms.PictureBox()
        Me.DisplayBox3 = New System.Windows.Forms.PictureBox()
        Me.DisplayBox4 = New System.Windows.Forms.PictureBox()
        Me.DisplayPanel = New System.Windows.Forms.Panel()
        Me.DropExeButton = New System.Windows.Forms.Button()
        Me.DropFileButton = New System.Windows.Forms.Button()
        Me.DuplicateCheckButton = New System.Windows.Forms.Button()
        Me.EditMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.EighteenthLabel = New System.Windows.Forms.Label()
        Me.EighteenthStatusLabel = New System.Windows.Forms.Label()
        Me.EighthActionButton = New System.Windows.Forms.Button()
        Me.EighthButton = New System.Windows.Forms.Button()
        Me.EighthCheckBox = New System.Windows.Forms.CheckBox()
        Me.EighthLabel = New System.Windows.Forms.Label()
        Me.EighthMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.EighthRadioButton = New System.Windows.Forms.RadioButton()
        Me.EighthStatusLabel = New System.Windows.Forms.Label()
        Me.EleventhButton = New System.Windows.Forms.Button()
        Me.EleventhLabel = New System.Windows.Forms.Label()
        Me.EleventhRadioButton = New System.Windows.Forms.RadioButton()
        Me.EleventhStatusLabel = New System.Windows.Forms.Label()
        Me.EnableOptionCheckBox = New System.Windows.Forms.CheckBox()
        Me.EntryContextMenu = New System.Windows.Forms.ContextMenuStrip(Me.ComponentsContainer)
        Me.EntryEditMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.EntryList = New System.Windows.Forms.PictureBox()
        Me.EntryListPicture = New System.Windows.Forms.PictureBox()
        Me.EntryPanel = New System.Windows.Forms.Panel()
        Me.EntryPictureBox = New System.Windows.Forms.PictureBox()
        Me.ewp = New System.Windows.Forms.PictureBox()
        Me.ewq = New System.Windows.Forms.Button()
        Me.ewr = New System.Windows.Forms.PictureBox()
        Me.ewt = New System.Windows.Forms.PictureBox()
        Me.ewu = New System.Windows.Forms.Button()
        Me.ewv = New System.Windows.Forms.Button()
        Me.eww = New System.Windows.Forms.PictureBox()
        Me.ExecuteLink = New System.Windows.Forms.LinkLabel()
        Me.ExeDetailMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExeMinimizeMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExeOpenDialog = New System.Windows.Forms.OpenFileDialog()
        Me.ExeReportButton = New System.Windows.Forms.Button()
        Me.ExitMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExpandMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExportMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExtraButton1 = New System.Windows.Forms.Button()
        Me.ExtraButton2 = New System.Windows.Forms.Button()
        Me.ExtraButton3 = New System.Windows.Forms.Button()
        Me.ExtraButton4 = New System.Windows.Forms.Button()
        Me.ExtraButton5 = New System.Windows.Forms.Button()
        Me.ExtraButton6 = New System.Windows.Forms.Button()
        Me.ExtraButton7 = New System.Windows.Forms.Button()
        Me.exz = New System.Windows.Forms.Button()
        Me.eye = New System.Windows.Forms.Button()
        Me.eyo = New System.Windows.Forms.CheckBox()
        Me.fag = New System.Windows.Forms.ToolStripMenuItem()
        Me.fhp = New System.Windows.Forms.ToolStripMenuItem()
        Me.fib = New System.Windows.Forms.Label()
        Me.FifteenthButton = New System.Windows.Forms.Button()
        Me.FifteenthLabel = New System.Windows.Forms.Label()
        Me.FifteenthMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.FifteenthRadioButton = New System.Windows.Forms.RadioButton()
        Me.FifteenthStatusLabel = New System.Windows.Forms.Label()
        Me.FifthActionButton = New System.Windows.Forms.Button()
        Me.FifthButton = New System.Windows.Forms.Button()
        Me.FifthCheckBox = New System.Windows.Forms.CheckBox()
        Me.FifthCheckBox2 = New System.Windows.Forms.CheckBox()
        Me.FifthLabel = New System.Windows.Forms.Label()
        Me.FifthMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.FifthRadioButton = New System.Windows.Forms.RadioButton()
        Me.FifthStatusLabel = New System.Windows.Forms.Label()
        Me.FileDetailMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.FileMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.FileOpenDialog = New System.Windows.Forms.OpenFileDialog()
        Me.FileReportButton = New System.Windows.Forms.Button()
        Me.FirstActionButton = New System.Windows.Forms.Button()
        Me.FirstButton = New System.Windows.Forms.Button()
        Me.FirstButton2 = New System.Windows.Forms.Button()
        Me.FirstCheckBox = New System.Windows.Forms.CheckBox()
        Me.FirstCheckBox2 = New System.Windows.Forms.CheckBox()
        Me.FirstComboBox = New System.Windows.Forms.ComboBox()
        Me.FirstDetailTextBox = New System.Windows.Forms.TextBox()
        Me.FirstGroupBox = New System.Windows.Forms.GroupBox()
        Me.FirstLabel = New System.Windows.Forms.Label()
        Me.FirstLinkLabel = New System.Windows.Forms.LinkLabel()
        Me.FirstMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.FirstNumericUpDown = New System.Windows.Forms.NumericUpDown()
        Me.FirstRadioButton = New System.Windows.Forms.RadioButton()
        Me.FirstRadioButton2 = New System.Windows.Forms.RadioButton()
        Me.FirstSourceButton = New System.Windows.Forms.Button()
        Me.FirstStatusLabel = New System.Windows.Forms.Label()
        Me.FirstTabPage = New System.Windows.Forms.TabPage()
        Me.FirstTabPage2 = New System.Windows.Forms.TabPage()
        Me.FirstTargetButton = New System.Windows.Forms.Button()
        Me.FirstTextBox = New System.Windows.Forms.TextBox()
        Me.FocusTargetControl = New System.Windows.Forms.Button()
        Me.FolderDialog = New System.Windows.Forms.FolderBrowserDialog()
        Me.FourteenthButton = New System.Windows.Forms.Button()
        Me.FourteenthLabel = New System.Windows.Forms.Label()
        Me.FourteenthMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.FourteenthRadioButton = New System.Windows.Forms.RadioButton()
        Me.FourteenthStatusLabel = New System.Windows.Forms.Label()
        Me.FourthActionButton = New System.Windows.Forms.Button()
        Me.FourthButton = New System.Windows.Forms.Button()
        Me.FourthButton2 = New System.Windows.Forms.Button()
        Me.FourthCheckBox = New System.Windows.Forms.CheckBox()
        Me.FourthCheckBox2 = New System.Windows.Forms.CheckBox()
        Me.FourthComboBox = New System.Windows.Forms.ComboBox()
        Me.FourthDetailTextBox = New System.Windows.Forms.TextBox()
        Me.FourthLabel = New System.Windows.Forms.Label()
        Me.FourthLabel2 = New System.Windows.Forms.Label()
        Me.FourthMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.FourthRadioButton = New System.Windows.Forms.RadioButton()
        Me.FourthStatusLabel = New System.Windows.Forms.Label()
        Me.FourthTextBox = New System.Windows.Forms.TextBox()
        Me.FramedPanel1 = New System.Windows.Forms.Panel()
        Me.FramedPanel2 = New System.Windows.Forms.Panel()
        Me.FramedPanel3 = New System.Windows.Forms.Panel()
        Me.FullScreenMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.HeaderLabel = New System.Windows.Forms.Label()
        Me.HeaderPanel = New System.Windows.Forms.Panel()
        Me.HelpButton = New System.Windows.Forms.Button()
        Me.HelpHintLabel = New System.Windows.Forms.Label()
        Me.HibernateButton = New System.Windows.Forms.Button()
        Me.HorizontalScrollBar = New System.Windows.Forms.HScrollBar()
        Me.HourUpDown = New System.Windows.Forms.NumericUpDown()
        Me.HoverCheckBox = New System.Windows.Forms.CheckBox()
        Me.HoverLabel = New System.Windows.Forms.Label()
        Me.IEも開く = New System.Windows.Forms.Button()
        Me.ImportSettingsButton = New System.Windows.Forms.Button()
        Me.InputTextBox = New System.Windows.Forms.TextBox()
        Me.Interval1000RadioButton = New System.Windows.Forms.RadioButton()
        Me.Interval2000RadioButton = New System.Windows.Forms.RadioButton()
        Me.Interval4000RadioButton = New System.Windows.Forms.RadioButton()
        Me.Interval500RadioButton = New System.Windows.Forms.RadioButton()
        Me.ItemContextMenu = New System.Windows.Forms.ContextMenuStrip(Me.ComponentsContainer)
        Me.ItemDisplay = New System.Windows.Forms.PictureBox()
        Me.ItemPanel1 = New System.Windows.Forms.Panel()
        Me.ItemPanel2 = New System.Windows.Forms.Panel()
        Me.ItemPanel3 = New System.Windows.Forms.Panel()
        Me.ItemPanel4 = New System.Windows.Forms.Panel()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label122 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.Label222 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label32 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label42 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label52 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label82 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.LabelAfterBox = New System.Windows.Forms.TextBox()
        Me.LabelBeforeBox = New System.Windows.Forms.TextBox()
        Me.LabelReportButton = New System.Windows.Forms.Button()
        Me.LaunchButton = New System.Windows.Forms.Button()
        Me.LaunchFileMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.LaunchPathMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ListDisplay1 = New System.Windows.Forms.PictureBox()
        Me.ListDisplay2 = New System.Windows.Forms.PictureBox()
        Me.ListDisplay3 = New System.Windows.Forms.PictureBox()
        Me.ListDisplay4 = New System.Windows.Forms.PictureBox()
        Me.ListEditButton = New System.Windows.Forms.Button()
        Me.ListFooterPicture = New System.Windows.Forms.PictureBox()
        Me.ListHeaderPicture = New System.Windows.Forms.PictureBox()
        Me.ListPanel = New System.Windows.Forms.Panel()
        Me.ListPictureBox = New System.Windows.Forms.PictureBox()
        Me.ListScrollButton = New System.Windows.Forms.Button()
        Me.ListTimer = New System.Windows.Forms.Timer(Me.ComponentsContainer)
        Me.MainPanel = New System.Windows.Forms.Panel()
        Me.MainTabControl = New System.Windows.Forms.TabControl()
        Me.MainTabPage = New System.Windows.Forms.TabPage()
        Me.MainTimer = New System.Windows.Forms.Timer(Me.ComponentsContainer)
        Me.MenuButton = New System.Windows.Forms.Button()
        Me.MenuItem01 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem02 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem03 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem04 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem05 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem06 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem07 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem08 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem09 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem10 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem102 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem11 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem112 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem12 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem122 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem13 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem132 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem14 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem142 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem15 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem152 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem16 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem162 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem17 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem172 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem18 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem182 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem19 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem192 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem20 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem202 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem21 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem212 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem22 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem222 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem23 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem232 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem24 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem242 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem25 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem252 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem26 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem262 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem27 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem28 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem29 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem30 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem31 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem32 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem33 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem34 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem35 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem36 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem37 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem38 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem39 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem4 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem40 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem41 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem42 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem43 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem44 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem45 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem46 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem47 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem48 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem49 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem5 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem50 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem51 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem52 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem53 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem54 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem55 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem56 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem57 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem58 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem59 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem6 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem60 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem61 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem62 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem63 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem64 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem65 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem7 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem8 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem9 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuSeparator = New System.Windows.Forms.ToolStripSeparator()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.MidnightCheckBox = New System.Windows.Forms.CheckBox()
        Me.MigrateToEdgeButton = New System.Windows.Forms.Button()
        Me.MinuteUpDown = New System.Windows.Forms.NumericUpDown()
        Me.ModeOneMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ModeThreeMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ModeTwoMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ModeZeroMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MoveModeCheck = New System.Windows.Forms.CheckBox()
        Me.NameTextBox = New System.Windows.Forms.TextBox()
        Me.NextButton = New System.Windows.Forms.Button()
        Me.NineteenthLabel = New System.Windows.Forms.Label()
        Me.NineteenthStatusLabel = New System.Windows.Forms.Label()
        Me.NinthButton = New System.Windows.Forms.Button()
        Me.NinthCheckBox = New System.Windows.Forms.CheckBox()
        Me.NinthLabel = New System.Windows.Forms.Label()
        Me.NinthRadioButton = New System.Windows.Forms.RadioButton()
        Me.NinthStatusLabel = New System.Windows.Forms.Label()
        Me.NoRunCheckBox = New System.Windows.Forms.CheckBox()
        Me.NumericUpDown1 = New System.Windows.Forms.NumericUpDown()
        Me.NumericUpDown2 = New System.Windows.Forms.NumericUpDown()
        Me.NumericUpDown3 = New System.Windows.Forms.NumericUpDown()
        Me.OpenFileDialog = New System.Windows.Forms.OpenFileDialog()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.OpenFolderButton = New System.Windows.Forms.Button()
        Me.OpenFolderMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OpenLibraryFolderMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OpenLocationMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OpenLogMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OpenMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OpenTrayItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.OpenTrayItem2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.OptionAfterBox = New System.Windows.Forms.TextBox()
        Me.OptionBeforeBox = New System.Windows.Forms.TextBox()
        Me.OptionComboBox1 = New System.Windows.Forms.ComboBox()
        Me.OptionComboBox2 = New System.Windows.Forms.ComboBox()
        Me.OptionComboBox3 = New System.Windows.Forms.ComboBox()
        Me.OptionComboBox4 = New System.Windows.Forms.ComboBox()
        Me.OptionComboBox5 = New System.Windows.Forms.ComboBox()
        Me.OptionContextMenu = New System.Windows.Forms.ContextMenuStrip(Me.ComponentsContainer)
        Me.OptionItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.OptionItem2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.OptionItem3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.OptionItem4 = New System.Windows.Forms.ToolStripMenuItem()
        Me.OptionsPanel = New System.Windows.Forms.Panel()
        Me.OptionsView = New System.Windows.Forms.PictureBox()
        Me.OptionTextBox = New System.Windows.Forms.TextBox()
        Me.OtherButton1 = New System.Windows.Forms.Button()
        Me.OtherButton2 = New System.Windows.Forms.Button()
        Me.Panel = New System.Windows.Forms.Panel()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Panel12 = New System.Windows.Forms.Panel()
        Me.PathLabel = New System.Windows.Forms.Label()
        Me.pic_all = New System.Windows.Forms.PictureBox()
        Me.pic_disable = New System.Windows.Forms.PictureBox()
        Me.pic_up = New System.Windows.Forms.PictureBox()
        Me.PictureBamen定位置 = New System.Windows.Forms.PictureBox()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.PictureBox2 = New System.Windows.Forms.PictureBox()
        Me.PictureBoxExe = New System.Windows.Forms.PictureBox()
        Me.PictureBoxFile = New System.Windows.Forms.PictureBox()
        Me.PictureBoxRec = New System.Windows.Forms.PictureBox()
        Me.PollTimer = New System.Windows.Forms.Timer(Me.ComponentsContainer)
        Me.PopupItem01 = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupItem02 = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupItem03 = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupItem04 = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupItem05 = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupItem06 = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupItem07 = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupItem08 = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupItem09 = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupItem10 = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupItem11 = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupItem12 = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupItem13 = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupItem14 = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupItem15 = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupItem16 = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupItem17 = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupItem18 = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupItem19 = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupItem20 = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupItem21 = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupItem22 = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupItem23 = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupItem24 = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupItem25 = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupItem26 = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupItem27 = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupItem28 = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupMenu = New System.Windows.Forms.ContextMenuStrip(Me.ComponentsContainer)
        Me.PopupMenu1 = New System.Windows.Forms.ContextMenuStrip(Me.ComponentsContainer)
        Me.PopupMenu2 = New System.Windows.Forms.ContextMenuStrip(Me.ComponentsContainer)
        Me.PopupMenu3 = New System.Windows.Forms.ContextMenuStrip(Me.ComponentsContainer)
        Me.PopupMenu4 = New System.Windows.Forms.ContextMenuStrip(Me.ComponentsContainer)
        Me.PopupSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.PopupSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.PopupTextBox = New System.Windows.Forms.ToolStripTextBox()
        Me.PreviewBox1 = New System.Windows.Forms.PictureBox()
        Me.PreviewBox2 = New System.Windows.Forms.PictureBox()
        Me.PreviewBox3 = New System.Windows.Forms.PictureBox()
        Me.PreviewBox4 = New System.Windows.Forms.PictureBox()
        Me.PrimaryClearButton = New System.Windows.Forms.Button()
        Me.PrimaryEntryLabel = New System.Windows.Forms.Label()
        Me.PrimaryTimer = New System.Windows.Forms.Timer(Me.ComponentsContainer)
        Me.PrintMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PropertyTrayButton = New System.Windows.Forms.Button()
        Me.QuestionButton = New System.Windows.Forms.Button()
        Me.ReadOnlyCheckBox = New System.Windows.Forms.CheckBox()
        Me.RecContextMenu = New System.Windows.Forms.ContextMenuStrip(Me.ComponentsContainer)
        Me.RecentMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RedoMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RedrawTimer = New System.Windows.Forms.Timer(Me.ComponentsContainer)
        Me.RefreshButton = New System.Windows.Forms.Button()
        Me.RefreshLabel1 = New System.Windows.Forms.Label()
        Me.RefreshLabel2 = New System.Windows.Forms.Label()
        Me.RefreshMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RefreshTimer = New System.Windows.Forms.Timer(Me.ComponentsContainer)
        Me.RegisterButton = New System.Windows.Forms.Button()
        Me.RegisterMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RemoveEntryMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RemoveFromListMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RemoveMinorButton = New System.Windows.Forms.Button()
        Me.RemoveOptionMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RemoveUnusableMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RemoveUnusedExeButton = New System.Windows.Forms.Button()
        Me.RemoveUnusedFilesButton = New System.Windows.Forms.Button()
        Me.RemoveUnusedOptionsButton = New System.Windows.Forms.Button()
        Me.RenameCurrentButton = New System.Windows.Forms.Button()
        Me.RenameOtherButton = New System.Windows.Forms.Button()
        Me.ReportButton = New System.Windows.Forms.Button()
        Me.ReserveLabel1 = New System.Windows.Forms.Label()
        Me.ReserveLabel2 = New System.Windows.Forms.Label()
        Me.ReserveLabel3 = New System.Windows.Forms.Label()
        Me.ReserveLabel4 = New System.Windows.Forms.Label()
        Me.ResetButton = New System.Windows.Forms.Button()
        Me.ResetKeepBackupsButton = New System.Windows.Forms.Button()
        Me.ResetZoomMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RestoreMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ResumeMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RulePanel = New System.Windows.Forms.Panel()
        Me.RunButton = New System.Windows.Forms.Button()
        Me.RunItemButton = New System.Windows.Forms.Button()
        Me.RunSelectedButton = New System.Windows.Forms.Button()
        Me.SampleCount0MenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SampleCount1MenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SampleCount2MenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SampleCount3MenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SaveFileDialog = New System.Windows.Forms.OpenFileDialog()
        Me.SaveMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ScheduleListView = New System.Windows.Forms.PictureBox()
        Me.ScrollTimer = New System.Windows.Forms.Timer(Me.ComponentsContainer)
        Me.ScrollTrackBar = New System.Windows.Forms.TrackBar()
        Me.SearchTextBox = New System.Windows.Forms.ToolStripTextBox()
        Me.SecondActionButton = New System.Windows.Forms.Button()
        Me.SecondaryClearButton = New System.Windows.Forms.Button()
        Me.SecondaryEntryLabel = New System.Windows.Forms.Label()
        Me.SecondaryTimer = New System.Windows.Forms.Timer(Me.ComponentsContainer)
        Me.SecondButton = New System.Windows.Forms.Button()
        Me.SecondButton2 = New System.Windows.Forms.Button()
        Me.SecondCheckBox = New System.Windows.Forms.CheckBox()
        Me.SecondCheckBox2 = New System.Windows.Forms.CheckBox()
        Me.SecondComboBox = New System.Windows.Forms.ComboBox()
        Me.SecondDetailTextBox = New System.Windows.Forms.TextBox()
        Me.SecondGroupBox = New System.Windows.Forms.GroupBox()
        Me.SecondLabel = New System.Windows.Forms.Label()
        Me.SecondLabel2 = New System.Windows.Forms.Label()
        Me.SecondLinkLabel = New System.Windows.Forms.LinkLabel()
        Me.SecondMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SecondNumericUpDown = New System.Windows.Forms.NumericUpDown()
        Me.SecondRadioButton = New System.Windows.Forms.RadioButton()
        Me.SecondStatusLabel = New System.Windows.Forms.Label()
        Me.SecondTabPage = New System.Windows.Forms.TabPage()
        Me.SecondTabPage2 = New System.Windows.Forms.TabPage()
        Me.SecondTextBox = New System.Windows.Forms.TextBox()
        Me.SecondUpDown = New System.Windows.Forms.NumericUpDown()
        Me.SelectionComboBox = New System.Windows.Forms.ComboBox()
        Me.SelectionTimer = New System.Windows.Forms.Timer(Me.ComponentsContainer)
        Me.Separator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.Separator12 = New System.Windows.Forms.ToolStripSeparator()
        Me.Separator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.Separator22 = New System.Windows.Forms.ToolStripSeparator()
        Me.Separator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.Separator32 = New System.Windows.Forms.ToolStripSeparator()
        Me.Separator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.Separator42 = New System.Windows.Forms.ToolStripSeparator()
        Me.Separator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.Separator52 = New System.Windows.Forms.ToolStripSeparator()
        Me.Separator6 = New System.Windows.Forms.ToolStripSeparator()
        Me.Separator62 = New System.Windows.Forms.ToolStripSeparator()
        Me.Separator7 = New System.Windows.Forms.ToolStripSeparator()
        Me.Separator8 = New System.Windows.Forms.ToolStripSeparator()
        Me.Separator9 = New System.Windows.Forms.ToolStripSeparator()
        Me.SettingsButton = New System.Windows.Forms.Button()
        Me.SettingsMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SeventeenthLabel = New System.Windows.Forms.Label()
        Me.SeventeenthRadioButton = New System.Windows.Forms.RadioButton()
        Me.SeventeenthStatusLabel = New System.Windows.Forms.Label()
        Me.SeventhActionButton = New System.Windows.Forms.Button()
        Me.SeventhButton = New System.Windows.Forms.Button()
        Me.SeventhCheckBox = New System.Windows.Forms.CheckBox()
        Me.SeventhLabel = New System.Windows.Forms.Label()
        Me.SeventhMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SeventhRadioButton = New System.Windows.Forms.RadioButton()
        Me.SeventhStatusLabel = New System.Windows.Forms.Label()
        Me.ShowDetailsCheckBox = New System.Windows.Forms.CheckBox()
        Me.ShowFileMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ShutdownMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SideButton1 = New System.Windows.Forms.Button()
        Me.SideButton2 = New System.Windows.Forms.Button()
        Me.SideButton3 = New System.Windows.Forms.Button()
        Me.SideMenuPanel = New System.Windows.Forms.Panel()
        Me.SidePanel = New System.Windows.Forms.Panel()
        Me.SixteenthLabel = New System.Windows.Forms.Label()
        Me.SixteenthMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SixteenthRadioButton = New System.Windows.Forms.RadioButton()
        Me.SixteenthStatusLabel = New System.Windows.Forms.Label()
        Me.SixthActionButton = New System.Windows.Forms.Button()
        Me.SixthButton = New System.Windows.Forms.Button()
        Me.SixthCheckBox = New System.Windows.Forms.CheckBox()
        Me.SixthCheckBox2 = New System.Windows.Forms.CheckBox()
        Me.SixthLabel = New System.Windows.Forms.Label()
        Me.SixthMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SixthRadioButton = New System.Windows.Forms.RadioButton()
        Me.SixthStatusLabel = New System.Windows.Forms.Label()
        Me.SourcePanel = New System.Windows.Forms.Panel()
        Me.StatusPictureBox = New System.Windows.Forms.PictureBox()
        Me.SubTimer = New System.Windows.Forms.Timer(Me.ComponentsContainer)
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.TargetPanel = New System.Windows.Forms.Panel()
        Me.TenthButton = New System.Windows.Forms.Button()
        Me.TenthLabel = New System.Windows.Forms.Label()
        Me.TenthRadioButton = New System.Windows.Forms.RadioButton()
        Me.TenthStatusLabel = New System.Windows.Forms.Label()
        Me.ThirdActionButton = New System.Windows.Forms.Button()
        Me.ThirdButton = New System.Windows.Forms.Button()
        Me.ThirdButton2 = New System.Windows.Forms.Button()
        Me.ThirdCheckBox = New System.Windows.Forms.CheckBox()
        Me.ThirdCheckBox2 = New System.Windows.Forms.CheckBox()
        Me.ThirdComboBox = New System.Windows.Forms.ComboBox()
        Me.ThirdDetailTextBox = New System.Windows.Forms.TextBox()
        Me.ThirdGroupBox = New System.Windows.Forms.GroupBox()
        Me.ThirdLabel = New System.Windows.Forms.Label()
        Me.ThirdLabel2 = New System.Windows.Forms.Label()
        Me.ThirdLinkLabel = New System.Windows.Forms.LinkLabel()
        Me.ThirdMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ThirdRadioButton = New System.Windows.Forms.RadioButton()
        Me.ThirdStatusLabel = New System.Windows.Forms.Label()
        Me.ThirdTabPage = New System.Windows.Forms.TabPage()
        Me.ThirdTabPage2 = New System.Windows.Forms.TabPage()
        Me.ThirdTextBox = New System.Windows.Forms.TextBox()
        Me.ThirteenthButton = New System.Windows.Forms.Button()
        Me.ThirteenthLabel = New System.Windows.Forms.Label()
        Me.ThirteenthRadioButton = New System.Windows.Forms.RadioButton()
        Me.ThirteenthStatusLabel = New System.Windows.Forms.Label()
        Me.TimelinePanel = New System.Windows.Forms.Panel()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.ComponentsContainer)
        Me.Timer2 = New System.Windows.Forms.Timer(Me.ComponentsContainer)
        Me.ToggleStatusBarMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToggleToolbarMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolPanel = New System.Windows.Forms.Panel()
        Me.ToolsMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.ToolTip = New System.Windows.Forms.ToolTip(Me.ComponentsContainer)
        Me.TopMenuStrip = New System.Windows.Forms.MenuStrip()
        Me.TrayIcon = New System.Windows.Forms.NotifyIcon(Me.ComponentsContainer)
        Me.TrayMenu = New System.Windows.Forms.ContextMenuStrip(Me.ComponentsContainer)
        Me.TwelfthButton = New System.Windows.Forms.Button()
        Me.TwelfthLabel = New System.Windows.Forms.Label()
        Me.TwelfthRadioButton = New System.Windows.Forms.RadioButton()
        Me.TwelfthStatusLabel = New System.Windows.Forms.Label()
        Me.TwentiethStatusLabel = New System.Windows.Forms.Label()
        Me.TwentyEighthStatusLabel = New System.Windows.Forms.Label()
        Me.TwentyFifthStatusLabel = New System.Windows.Forms.Label()
        Me.TwentyFirstStatusLabel = New System.Windows.Forms.Label()
        Me.TwentyFourthStatusLabel = New System.Windows.Forms.Label()
        Me.TwentySecondStatusLabel = New System.Windows.Forms.Label()
        Me.TwentySeventhStatusLabel = New System.Windows.Forms.Label()
        Me.TwentySixthStatusLabel = New System.Windows.Forms.Label()
        Me.TwentyThirdStatusLabel = New System.Windows.Forms.Label()
        Me.UncheckAllByCategoryMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.UncheckAllByIconMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.UncheckAllByPathMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.UncheckAllByTitleMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.UndoMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.UpdateButton = New System.Windows.Forms.Button()
        Me.UpperPanel = New System.Windows.Forms.Panel()
        Me.VerboseCheckBox = New System.Windows.Forms.CheckBox()
        Me.ViewerPanel = New System.Windows.Forms.Panel()
        Me.ViewMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.WatchTimer = New System.Windows.Forms.Timer(Me.ComponentsContainer)
        Me.WindowMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Worker = New System.ComponentModel.BackgroundWorker()
        Me.ZoomInMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ZoomOutMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.クリックして記録書き込み = New System.Windows.Forms.Button()
        Me.ログ_起動記録 = New System.Windows.Forms.ListBox()
        Me.予約を設定 = New System.Windows.Forms.Button()
        Me.実行 = New System.Windows.Forms.Button()
        Me.起動時に選択再IEも開く = New System.Windows.Forms.Button()
        Me._sizeLabel = New System.Windows.Forms.Label()
        Me._fontLabel = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        ' The buttons that the code names twice are one button: the tour blinks (and ApplyScaledLayout
        ' places) under one name what a handler or a state check names under the other.
        Me.PrimaryAddButton = Me.FifthButton : Me.SecondaryAddButton = Me.SixthButton
        Me.EmergencyStopButton = Me.AddButton : Me.CaptureStopButton = Me.UpdateButton : Me.RecordButton = Me.UpdateButton
        Me.ItemContextMenu.Items.Add(Me.AboutMenuItem)
        Me.OptionContextMenu.Items.Add(Me.EditMenuItem)
        Me.EntryContextMenu.Items.Add(Me.RemoveEntryMenuItem)
        Me.ItemContextMenu.Items.Add(Me.RemoveFromListMenuItem)
        Me.OptionContextMenu.Items.Add(Me.RemoveOptionMenuItem)
        Me.RemoveOptionMenuItem.Text = "オプションを一覧から削除"
        Me.EntryListPicture.AllowDrop = True
        Me.ListPanel.AllowDrop = True
        Me.EntryContextMenu.Items.Add(Me.EighthMenuItem)
        Me.PopupMenu3.Items.Add(Me.ExitMenuItem)
        Me.EntryContextMenu.Items.Add(Me.FifthMenuItem)
        Me.EntryContextMenu.Items.Add(Me.FileMenuItem)
        Me.EntryContextMenu.Items.Add(Me.FourthMenuItem)
        Me.PopupMenu3.Items.Add(Me.FullScreenMenuItem)
        Me.EntryContextMenu.Items.Add(Me.MenuItem03)
        Me.EntryContextMenu.Items.Add(Me.MenuItem04)
        Me.ItemContextMenu.Items.Add(Me.MenuItem05)
        Me.ItemContextMenu.Items.Add(Me.MenuItem06)
        Me.OptionContextMenu.Items.Add(Me.MenuItem07)
        Me.OptionContextMenu.Items.Add(Me.MenuItem08)
        Me.PopupMenu3.Items.Add(Me.MenuItem09)
        Me.PopupMenu3.Items.Add(Me.MenuItem10)
        Me.ItemContextMenu.Items.Add(Me.MenuItem102)
        Me.EntryContextMenu.Items.Add(Me.MenuItem11)
        Me.ItemContextMenu.Items.Add(Me.MenuItem112)
        Me.ItemContextMenu.Items.Add(Me.MenuItem12)
        Me.ItemContextMenu.Items.Add(Me.MenuItem122)
        Me.OptionContextMenu.Items.Add(Me.MenuItem13)
        Me.OptionContextMenu.Items.Add(Me.MenuItem132)
        Me.OptionContextMenu.Items.Add(Me.MenuItem142)
        Me.OptionContextMenu.Items.Add(Me.MenuItem152)
        Me.EntryContextMenu.Items.Add(Me.MenuItem16)
        Me.EntryContextMenu.Items.Add(Me.MenuItem162)
        Me.ItemContextMenu.Items.Add(Me.MenuItem17)
        Me.ItemContextMenu.Items.Add(Me.MenuItem172)
        Me.EntryContextMenu.Items.Add(Me.MenuItem18)
        Me.OptionContextMenu.Items.Add(Me.MenuItem182)
        Me.ItemContextMenu.Items.Add(Me.MenuItem19)
        Me.OptionContextMenu.Items.Add(Me.MenuItem20)
        Me.ItemContextMenu.Items.Add(Me.MenuItem232)
        Me.EntryContextMenu.Items.Add(Me.MenuItem24)
        Me.EntryContextMenu.Items.Add(Me.MenuItem242)
        Me.EntryContextMenu.Items.Add(Me.MenuItem25)
        Me.OptionContextMenu.Items.Add(Me.MenuItem252)
        Me.EntryContextMenu.Items.Add(Me.MenuItem26)
        Me.OptionContextMenu.Items.Add(Me.MenuItem262)
        Me.EntryContextMenu.Items.Add(Me.MenuItem27)
        Me.EntryContextMenu.Items.Add(Me.MenuItem28)
        Me.EntryContextMenu.Items.Add(Me.MenuItem29)
        Me.EntryContextMenu.Items.Add(Me.MenuItem30)
        Me.ItemContextMenu.Items.Add(Me.MenuItem31)
        Me.ItemContextMenu.Items.Add(Me.MenuItem32)
        Me.ItemContextMenu.Items.Add(Me.MenuItem33)
        Me.ItemContextMenu.Items.Add(Me.MenuItem34)
        Me.EntryContextMenu.Items.Add(Me.MenuItem47)
        Me.EntryContextMenu.Items.Add(Me.MenuItem58)
        Me.ItemContextMenu.Items.Add(Me.MenuItem59)
        Me.OptionContextMenu.Items.Add(Me.MenuItem60)
        Me.ItemContextMenu.Items.Add(Me.MenuItem9)
        Me.PopupMenu3.Items.Add(Me.MenuSeparator)
        Me.ItemContextMenu.Items.Add(Me.OpenMenuItem)
        Me.EntryContextMenu.Items.Add(Me.PopupItem01)
        Me.EntryContextMenu.Items.Add(Me.PopupItem02)
        Me.EntryContextMenu.Items.Add(Me.PopupItem03)
        Me.EntryContextMenu.Items.Add(Me.PopupItem04)
        Me.ItemContextMenu.Items.Add(Me.PopupItem05)
        Me.ItemContextMenu.Items.Add(Me.PopupItem06)
        Me.ItemContextMenu.Items.Add(Me.PopupItem07)
        Me.ItemContextMenu.Items.Add(Me.PopupItem08)
        Me.ItemContextMenu.Items.Add(Me.PopupItem09)
        Me.OptionContextMenu.Items.Add(Me.PopupItem21)
        Me.OptionContextMenu.Items.Add(Me.PopupItem22)
        Me.OptionContextMenu.Items.Add(Me.PopupItem23)
        Me.OptionContextMenu.Items.Add(Me.PopupItem24)
        Me.OptionContextMenu.Items.Add(Me.PopupItem25)
        Me.OptionContextMenu.Items.Add(Me.PopupItem26)
        Me.OptionContextMenu.Items.Add(Me.PopupItem27)
        Me.OptionContextMenu.Items.Add(Me.PopupItem28)
        Me.OptionContextMenu.Items.Add(Me.PopupTextBox)
        Me.ItemContextMenu.Items.Add(Me.PrintMenuItem)
        Me.PopupMenu3.Items.Add(Me.RecentMenuItem)
        Me.PopupMenu3.Items.Add(Me.ResetZoomMenuItem)
        Me.OptionContextMenu.Items.Add(Me.SaveMenuItem)
        Me.OptionContextMenu.Items.Add(Me.SearchTextBox)
        Me.PopupMenu3.Items.Add(Me.SecondMenuItem)
        Me.PopupMenu3.Items.Add(Me.Separator1)
        Me.EntryContextMenu.Items.Add(Me.Separator2)
        Me.ItemContextMenu.Items.Add(Me.Separator3)
        Me.OptionContextMenu.Items.Add(Me.Separator4)
        Me.OptionContextMenu.Items.Add(Me.Separator42)
        Me.EntryContextMenu.Items.Add(Me.Separator5)
        Me.EntryContextMenu.Items.Add(Me.Separator52)
        Me.ItemContextMenu.Items.Add(Me.Separator6)
        Me.ItemContextMenu.Items.Add(Me.Separator62)
        Me.OptionContextMenu.Items.Add(Me.Separator8)
        Me.ItemContextMenu.Items.Add(Me.SettingsMenuItem)
        Me.ItemContextMenu.Items.Add(Me.SeventhMenuItem)
        Me.ItemContextMenu.Items.Add(Me.SixthMenuItem)
        Me.EntryContextMenu.Items.Add(Me.ThirdMenuItem)
        Me.PopupMenu3.Items.Add(Me.ToggleStatusBarMenuItem)
        Me.PopupMenu3.Items.Add(Me.ToggleToolbarMenuItem)
        Me.OptionContextMenu.Items.Add(Me.ViewMenuItem)
        Me.PopupMenu3.Items.Add(Me.WindowMenuItem)
        Me.PopupMenu3.Items.Add(Me.ZoomInMenuItem)
        Me.PopupMenu3.Items.Add(Me.ZoomOutMenuItem)
        Me.MainTabControl.TabPages.Add(Me.MainTabPage)
        Me.MainTabControl.TabPages.Add(Me.TabPage1)
        Me.MainTabControl.TabPages.Add(Me.TabPage2)
        Me.MainTabControl.TabPages.Add(Me.FirstTabPage)
        Me.MainTabControl.TabPages.Add(Me.SecondTabPage)
        Me.MainTabControl.TabPages.Add(Me.ThirdTabPage)
        Me.MainTabControl.TabPages.Add(Me.FirstTabPage2)
        Me.MainTabControl.TabPages.Add(Me.SecondTabPage2)
        Me.MainTabControl.TabPages.Add(Me.ThirdTabPage2)
        Me.MainTabPage.Controls.Add(Me.ActionButton1)
        Me.MainTabPage.Controls.Add(Me.ActionButton2)
        Me.TabPage1.Controls.Add(Me.AddButton)
        Me.MainTabPage.Controls.Add(Me.AddScreenSaverButton)
        Me.MainTabPage.Controls.Add(Me.ApplyNameButton)
        Me.MainTabPage.Controls.Add(Me.AutoCheckBox)
        Me.ThirdGroupBox.Controls.Add(Me.AutoSaveCheckBox)
        Me.MainTabPage.Controls.Add(Me.BasePanel)
        Me.MainTabPage.Controls.Add(Me.BrowseButton)
        Me.SecondTabPage.Controls.Add(Me.BrowseExeButton)
        Me.SecondTabPage.Controls.Add(Me.BrowseFileButton)
        Me.SecondTabPage.Controls.Add(Me.BrowseFolderButton)
        Me.MainTabPage.Controls.Add(Me.btfast)
        Me.MainTabPage.Controls.Add(Me.Button12)
        Me.TabPage1.Controls.Add(Me.Button13)
        Me.Controls.Add(Me.Button22)
        Me.MainTabPage.Controls.Add(Me.Button機能停止)
        Me.MainTabPage.Controls.Add(Me.Button継続)
        Me.MainTabPage.Controls.Add(Me.Button軽微作業)
        Me.ThirdTabPage2.Controls.Add(Me.CancelButton)
        Me.MainTabPage.Controls.Add(Me.ChangeExeButton)
        Me.MainTabPage.Controls.Add(Me.ChangeFileButton)
        Me.Controls.Add(Me.CheckBox)
        Me.MainTabPage.Controls.Add(Me.CheckBox1)
        Me.MainTabPage.Controls.Add(Me.CheckBox2)
        Me.MainTabPage.Controls.Add(Me.CheckBox3)
        Me.MainTabPage.Controls.Add(Me.CheckBox4)
        Me.MainTabPage.Controls.Add(Me.CheckBox5)
        Me.MainTabPage.Controls.Add(Me.CheckBox6)
        Me.TabPage1.Controls.Add(Me.CheckBox7)
        Me.Panel12.Controls.Add(Me.ComboBox1)
        Me.Panel12.Controls.Add(Me.ComboBox2)
        Me.Panel12.Controls.Add(Me.ComboBox3)
        Me.TabPage1.Controls.Add(Me.ComboBox4)
        Me.MainTabPage.Controls.Add(Me.ComboBoxMode)
        Me.TabPage1.Controls.Add(Me.ConfirmCheckBox)
        Me.MainTabPage.Controls.Add(Me.ContentPanel)
        Me.MainTabPage.Controls.Add(Me.CopyFirstButton)
        Me.MainTabPage.Controls.Add(Me.CopyFocusedButton)
        Me.MainTabPage.Controls.Add(Me.CopySecondButton)
        Me.MainTabPage.Controls.Add(Me.CountsPanel)
        Me.MainTabPage.Controls.Add(Me.C終了)
        Me.MainTabPage.Controls.Add(Me.C起動ボタン)
        Me.Panel12.Controls.Add(Me.DateTimePicker1)
        Me.MainTabPage.Controls.Add(Me.DeleteBackupsButton)
        Me.MainTabPage.Controls.Add(Me.DeleteUnusedButton)
        Me.MainTabPage.Controls.Add(Me.DetailLabel)
        Me.MainTabPage.Controls.Add(Me.DetailPanel)
        Me.MainTabPage.Controls.Add(Me.DetailPicture)
        Me.MainTabPage.Controls.Add(Me.DisplayBox1)
        Me.MainTabPage.Controls.Add(Me.DisplayBox2)
        Me.MainTabPage.Controls.Add(Me.DisplayBox3)
        Me.MainTabPage.Controls.Add(Me.DisplayBox4)
        Me.MainTabPage.Controls.Add(Me.DisplayPanel)
        Me.SecondTabPage.Controls.Add(Me.DropExeButton)
        Me.SecondTabPage.Controls.Add(Me.DropFileButton)
        Me.SecondTabPage.Controls.Add(Me.DuplicateCheckButton)
        Me.ThirdTabPage.Controls.Add(Me.EighteenthLabel)
        Me.ThirdTabPage2.Controls.Add(Me.EighteenthStatusLabel)
        Me.ThirdTabPage2.Controls.Add(Me.EighthActionButton)
        Me.FirstTabPage.Controls.Add(Me.EighthButton)
        Me.SecondTabPage.Controls.Add(Me.EighthCheckBox)
        Me.SecondTabPage.Controls.Add(Me.EighthLabel)
        Me.SecondGroupBox.Controls.Add(Me.EighthRadioButton)
        Me.SecondTabPage2.Controls.Add(Me.EighthStatusLabel)
        Me.ThirdTabPage.Controls.Add(Me.EleventhButton)
        Me.ThirdTabPage.Controls.Add(Me.EleventhLabel)
        Me.SecondGroupBox.Controls.Add(Me.EleventhRadioButton)
        Me.SecondTabPage2.Controls.Add(Me.EleventhStatusLabel)
        Me.FirstTabPage.Controls.Add(Me.EnableOptionCheckBox)
        Me.MainTabPage.Controls.Add(Me.EntryList)
        Me.Controls.Add(Me.EntryListPicture)
        Me.MainTabPage.Controls.Add(Me.EntryPanel)
        Me.MainTabPage.Controls.Add(Me.EntryPictureBox)
        Me.MainTabPage.Controls.Add(Me.ewp)
        Me.MainTabPage.Controls.Add(Me.ewq)
        Me.MainTabPage.Controls.Add(Me.ewr)
        Me.MainTabPage.Controls.Add(Me.ewt)
        Me.MainTabPage.Controls.Add(Me.ewu)
        Me.MainTabPage.Controls.Add(Me.ewv)
        Me.MainTabPage.Controls.Add(Me.eww)
        Me.MainTabPage.Controls.Add(Me.ExecuteLink)
        Me.SecondTabPage.Controls.Add(Me.ExeReportButton)
        Me.MainTabPage.Controls.Add(Me.ExtraButton1)
        Me.MainTabPage.Controls.Add(Me.ExtraButton2)
        Me.MainTabPage.Controls.Add(Me.ExtraButton3)
        Me.MainTabPage.Controls.Add(Me.ExtraButton4)
        Me.MainTabPage.Controls.Add(Me.ExtraButton5)
        Me.MainTabPage.Controls.Add(Me.ExtraButton6)
        Me.MainTabPage.Controls.Add(Me.ExtraButton7)
        Me.MainTabPage.Controls.Add(Me.exz)
        Me.MainTabPage.Controls.Add(Me.eye)
        Me.MainTabPage.Controls.Add(Me.fib)
        Me.ThirdTabPage.Controls.Add(Me.FifteenthButton)
        Me.ThirdTabPage.Controls.Add(Me.FifteenthLabel)
        Me.ThirdGroupBox.Controls.Add(Me.FifteenthRadioButton)
        Me.SecondTabPage2.Controls.Add(Me.FifteenthStatusLabel)
        Me.ThirdTabPage2.Controls.Add(Me.FifthActionButton)
        Me.TabPage2.Controls.Add(Me.FifthButton)
        Me.FirstTabPage.Controls.Add(Me.FifthCheckBox)
        Me.MainTabPage.Controls.Add(Me.FifthCheckBox2)
        Me.FirstTabPage.Controls.Add(Me.FifthLabel)
        Me.FirstGroupBox.Controls.Add(Me.FifthRadioButton)
        Me.SecondTabPage2.Controls.Add(Me.FifthStatusLabel)
        Me.SecondTabPage.Controls.Add(Me.FileReportButton)
        Me.FirstTabPage2.Controls.Add(Me.FirstActionButton)
        Me.TabPage2.Controls.Add(Me.FirstButton)
        Me.TabPage2.Controls.Add(Me.FirstButton2)
        Me.FirstTabPage.Controls.Add(Me.FirstCheckBox)
        Me.MainTabPage.Controls.Add(Me.FirstCheckBox2)
        Me.ThirdGroupBox.Controls.Add(Me.FirstComboBox)
        Me.MainTabPage.Controls.Add(Me.FirstDetailTextBox)
        Me.FirstTabPage.Controls.Add(Me.FirstGroupBox)
        Me.TabPage2.Controls.Add(Me.FirstLabel)
        Me.MainTabPage.Controls.Add(Me.FirstLinkLabel)
        Me.FirstTabPage.Controls.Add(Me.FirstNumericUpDown)
        Me.FirstGroupBox.Controls.Add(Me.FirstRadioButton)
        Me.ThirdGroupBox.Controls.Add(Me.FirstRadioButton2)
        Me.MainTabPage.Controls.Add(Me.FirstSourceButton)
        Me.SecondTabPage2.Controls.Add(Me.FirstStatusLabel)
        Me.MainTabPage.Controls.Add(Me.FirstTargetButton)
        Me.TabPage2.Controls.Add(Me.FirstTextBox)
        Me.MainTabPage.Controls.Add(Me.FocusTargetControl)
        Me.ThirdTabPage.Controls.Add(Me.FourteenthButton)
        Me.ThirdTabPage.Controls.Add(Me.FourteenthLabel)
        Me.ThirdGroupBox.Controls.Add(Me.FourteenthRadioButton)
        Me.SecondTabPage2.Controls.Add(Me.FourteenthStatusLabel)
        Me.ThirdTabPage2.Controls.Add(Me.FourthActionButton)
        Me.TabPage2.Controls.Add(Me.FourthButton)
        Me.FirstTabPage.Controls.Add(Me.FourthButton2)
        Me.Controls.Add(Me.FourthCheckBox)
        Me.FirstTabPage.Controls.Add(Me.FourthCheckBox2)
        Me.Controls.Add(Me.FourthComboBox)
        Me.MainTabPage.Controls.Add(Me.FourthDetailTextBox)
        Me.FirstTabPage.Controls.Add(Me.FourthLabel)
        Me.SecondTabPage2.Controls.Add(Me.FourthLabel2)
        Me.FirstGroupBox.Controls.Add(Me.FourthRadioButton)
        Me.SecondTabPage2.Controls.Add(Me.FourthStatusLabel)
        Me.TabPage2.Controls.Add(Me.FourthTextBox)
        Me.MainTabPage.Controls.Add(Me.FramedPanel1)
        Me.MainTabPage.Controls.Add(Me.FramedPanel2)
        Me.MainTabPage.Controls.Add(Me.FramedPanel3)
        Me.ThirdTabPage.Controls.Add(Me.HeaderLabel)
        Me.MainTabPage.Controls.Add(Me.HeaderPanel)
        Me.SecondTabPage.Controls.Add(Me.HelpButton)
        Me.FirstTabPage2.Controls.Add(Me.HelpHintLabel)
        Me.SecondTabPage.Controls.Add(Me.HibernateButton)
        Me.SecondTabPage.Controls.Add(Me.HorizontalScrollBar)
        Me.TabPage2.Controls.Add(Me.HoverCheckBox)
        Me.MainTabPage.Controls.Add(Me.HoverLabel)
        Me.MainTabPage.Controls.Add(Me.IEも開く)
        Me.MainTabPage.Controls.Add(Me.ImportSettingsButton)
        Me.FirstTabPage2.Controls.Add(Me.InputTextBox)
        Me.MainTabPage.Controls.Add(Me.Interval1000RadioButton)
        Me.MainTabPage.Controls.Add(Me.Interval2000RadioButton)
        Me.MainTabPage.Controls.Add(Me.Interval4000RadioButton)
        Me.MainTabPage.Controls.Add(Me.Interval500RadioButton)
        Me.MainTabPage.Controls.Add(Me.ItemDisplay)
        Me.MainTabPage.Controls.Add(Me.ItemPanel1)
        Me.MainTabPage.Controls.Add(Me.ItemPanel2)
        Me.MainTabPage.Controls.Add(Me.ItemPanel3)
        Me.MainTabPage.Controls.Add(Me.ItemPanel4)
        Me.Controls.Add(Me.Label1)
        Me.MainTabPage.Controls.Add(Me.Label10)
        Me.MainTabPage.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.Label12)
        Me.MainTabPage.Controls.Add(Me.Label122)
        Me.MainTabPage.Controls.Add(Me.Label13)
        Me.MainTabPage.Controls.Add(Me.Label14)
        Me.MainTabPage.Controls.Add(Me.Label15)
        Me.TabPage1.Controls.Add(Me.Label16)
        Me.Panel12.Controls.Add(Me.Label17)
        Me.Panel12.Controls.Add(Me.Label18)
        Me.TabPage1.Controls.Add(Me.Label19)
        Me.MainTabPage.Controls.Add(Me.Label2)
        Me.TabPage1.Controls.Add(Me.Label20)
        Me.TabPage1.Controls.Add(Me.Label21)
        Me.MainTabPage.Controls.Add(Me.Label22)
        Me.TabPage1.Controls.Add(Me.Label222)
        Me.MainTabPage.Controls.Add(Me.Label3)
        Me.MainTabPage.Controls.Add(Me.Label32)
        Me.MainTabPage.Controls.Add(Me.Label4)
        Me.MainTabPage.Controls.Add(Me.Label42)
        Me.SecondTabPage2.Controls.Add(Me.Label5)
        Me.MainTabPage.Controls.Add(Me.Label52)
        Me.MainTabPage.Controls.Add(Me.Label6)
        Me.MainTabPage.Controls.Add(Me.Label7)
        Me.MainTabPage.Controls.Add(Me.Label82)
        Me.MainTabPage.Controls.Add(Me.Label9)
        Me.SecondTabPage.Controls.Add(Me.LabelReportButton)
        Me.MainTabPage.Controls.Add(Me.LaunchButton)
        Me.MainTabPage.Controls.Add(Me.ListDisplay1)
        Me.MainTabPage.Controls.Add(Me.ListDisplay2)
        Me.MainTabPage.Controls.Add(Me.ListDisplay3)
        Me.MainTabPage.Controls.Add(Me.ListDisplay4)
        Me.MainTabPage.Controls.Add(Me.ListEditButton)
        Me.MainTabPage.Controls.Add(Me.ListFooterPicture)
        Me.MainTabPage.Controls.Add(Me.ListHeaderPicture)
        Me.Controls.Add(Me.ListPanel)
        Me.MainTabPage.Controls.Add(Me.ListScrollButton)
        Me.MainTabPage.Controls.Add(Me.MainPanel)
        Me.MainTabPage.Controls.Add(Me.MenuButton)
        Me.MainTabPage.Controls.Add(Me.MidnightCheckBox)
        Me.MainTabPage.Controls.Add(Me.MigrateToEdgeButton)
        Me.MainTabPage.Controls.Add(Me.MoveModeCheck)
        Me.ThirdTabPage2.Controls.Add(Me.NameTextBox)
        Me.MainTabPage.Controls.Add(Me.NextButton)
        Me.ThirdTabPage.Controls.Add(Me.NineteenthLabel)
        Me.ThirdTabPage2.Controls.Add(Me.NineteenthStatusLabel)
        Me.FirstTabPage.Controls.Add(Me.NinthButton)
        Me.SecondTabPage.Controls.Add(Me.NinthCheckBox)
        Me.ThirdTabPage.Controls.Add(Me.NinthLabel)
        Me.SecondGroupBox.Controls.Add(Me.NinthRadioButton)
        Me.SecondTabPage2.Controls.Add(Me.NinthStatusLabel)
        Me.TabPage1.Controls.Add(Me.NumericUpDown1)
        Me.TabPage1.Controls.Add(Me.NumericUpDown2)
        Me.TabPage1.Controls.Add(Me.NumericUpDown3)
        Me.MainTabPage.Controls.Add(Me.OpenFolderButton)
        Me.MainTabPage.Controls.Add(Me.OptionComboBox1)
        Me.MainTabPage.Controls.Add(Me.OptionComboBox2)
        Me.MainTabPage.Controls.Add(Me.OptionComboBox3)
        Me.MainTabPage.Controls.Add(Me.OptionComboBox4)
        Me.MainTabPage.Controls.Add(Me.OptionComboBox5)
        Me.Controls.Add(Me.OptionsPanel)
        Me.MainTabPage.Controls.Add(Me.OptionsView)
        Me.MainTabPage.Controls.Add(Me.OptionTextBox)
        Me.MainTabPage.Controls.Add(Me.OtherButton1)
        Me.MainTabPage.Controls.Add(Me.OtherButton2)
        Me.MainTabPage.Controls.Add(Me.Panel)
        Me.TabPage1.Controls.Add(Me.Panel12)
        Me.Controls.Add(Me.PathLabel)
        Me.MainTabPage.Controls.Add(Me.pic_all)
        Me.MainTabPage.Controls.Add(Me.pic_disable)
        Me.MainTabPage.Controls.Add(Me.pic_up)
        Me.MainTabPage.Controls.Add(Me.PictureBamen定位置)
        Me.MainTabPage.Controls.Add(Me.PictureBox1)
        Me.MainTabPage.Controls.Add(Me.PictureBox2)
        Me.Controls.Add(Me.PictureBoxRec)
        Me.MainTabPage.Controls.Add(Me.PreviewBox1)
        Me.MainTabPage.Controls.Add(Me.PreviewBox2)
        Me.MainTabPage.Controls.Add(Me.PreviewBox3)
        Me.MainTabPage.Controls.Add(Me.PreviewBox4)
        Me.MainTabPage.Controls.Add(Me.PrimaryClearButton)
        Me.MainTabPage.Controls.Add(Me.PrimaryEntryLabel)
        Me.MainTabPage.Controls.Add(Me.PropertyTrayButton)
        Me.MainTabPage.Controls.Add(Me.QuestionButton)
        Me.FirstTabPage.Controls.Add(Me.ReadOnlyCheckBox)
        Me.SecondTabPage.Controls.Add(Me.RefreshButton)
        Me.MainTabPage.Controls.Add(Me.RefreshLabel1)
        Me.MainTabPage.Controls.Add(Me.RefreshLabel2)
        Me.SecondTabPage.Controls.Add(Me.RegisterButton)
        Me.MainTabPage.Controls.Add(Me.RemoveMinorButton)
        Me.MainTabPage.Controls.Add(Me.RemoveUnusedExeButton)
        Me.MainTabPage.Controls.Add(Me.RemoveUnusedFilesButton)
        Me.MainTabPage.Controls.Add(Me.RemoveUnusedOptionsButton)
        Me.MainTabPage.Controls.Add(Me.RenameCurrentButton)
        Me.MainTabPage.Controls.Add(Me.RenameOtherButton)
        Me.SecondTabPage.Controls.Add(Me.ReportButton)
        Me.MainTabPage.Controls.Add(Me.ReserveLabel1)
        Me.MainTabPage.Controls.Add(Me.ReserveLabel2)
        Me.MainTabPage.Controls.Add(Me.ReserveLabel3)
        Me.MainTabPage.Controls.Add(Me.ReserveLabel4)
        Me.SecondTabPage.Controls.Add(Me.ResetButton)
        Me.SecondTabPage.Controls.Add(Me.ResetKeepBackupsButton)
        Me.MainTabPage.Controls.Add(Me.RulePanel)
        Me.MainTabPage.Controls.Add(Me.RunButton)
        Me.MainTabPage.Controls.Add(Me.RunItemButton)
        Me.MainTabPage.Controls.Add(Me.RunSelectedButton)
        Me.MainTabPage.Controls.Add(Me.ScheduleListView)
        Me.MainTabPage.Controls.Add(Me.ScrollTrackBar)
        Me.FirstTabPage2.Controls.Add(Me.SecondActionButton)
        Me.MainTabPage.Controls.Add(Me.SecondaryClearButton)
        Me.MainTabPage.Controls.Add(Me.SecondaryEntryLabel)
        Me.TabPage2.Controls.Add(Me.SecondButton)
        Me.TabPage2.Controls.Add(Me.SecondButton2)
        Me.FirstTabPage.Controls.Add(Me.SecondCheckBox)
        Me.MainTabPage.Controls.Add(Me.SecondCheckBox2)
        Me.MainTabPage.Controls.Add(Me.SecondComboBox)
        Me.MainTabPage.Controls.Add(Me.SecondDetailTextBox)
        Me.SecondTabPage.Controls.Add(Me.SecondGroupBox)
        Me.TabPage2.Controls.Add(Me.SecondLabel)
        Me.MainTabPage.Controls.Add(Me.SecondLabel2)
        Me.MainTabPage.Controls.Add(Me.SecondLinkLabel)
        Me.FirstTabPage.Controls.Add(Me.SecondNumericUpDown)
        Me.FirstGroupBox.Controls.Add(Me.SecondRadioButton)
        Me.SecondTabPage2.Controls.Add(Me.SecondStatusLabel)
        Me.TabPage2.Controls.Add(Me.SecondTextBox)
        Me.ThirdTabPage2.Controls.Add(Me.SelectionComboBox)
        Me.MainTabPage.Controls.Add(Me.SettingsButton)
        Me.ThirdTabPage.Controls.Add(Me.SeventeenthLabel)
        Me.SecondTabPage.Controls.Add(Me.SeventeenthRadioButton)
        Me.ThirdTabPage2.Controls.Add(Me.SeventeenthStatusLabel)
        Me.ThirdTabPage2.Controls.Add(Me.SeventhActionButton)
        Me.TabPage2.Controls.Add(Me.SeventhButton)
        Me.SecondTabPage.Controls.Add(Me.SeventhCheckBox)
        Me.FirstTabPage.Controls.Add(Me.SeventhLabel)
        Me.SecondGroupBox.Controls.Add(Me.SeventhRadioButton)
        Me.SecondTabPage2.Controls.Add(Me.SeventhStatusLabel)
        Me.FirstTabPage.Controls.Add(Me.ShowDetailsCheckBox)
        Me.SidePanel.Controls.Add(Me.SideButton1)
        Me.SidePanel.Controls.Add(Me.SideButton2)
        Me.SidePanel.Controls.Add(Me.SideButton3)
        Me.MainTabPage.Controls.Add(Me.SideMenuPanel)
        Me.OptionsPanel.Controls.Add(Me.SidePanel)
        Me.ThirdTabPage.Controls.Add(Me.SixteenthLabel)
        Me.SecondTabPage.Controls.Add(Me.SixteenthRadioButton)
        Me.SecondTabPage2.Controls.Add(Me.SixteenthStatusLabel)
        Me.ThirdTabPage2.Controls.Add(Me.SixthActionButton)
        Me.TabPage2.Controls.Add(Me.SixthButton)
        Me.FirstTabPage.Controls.Add(Me.SixthCheckBox)
        Me.FirstTabPage.Controls.Add(Me.SixthCheckBox2)
        Me.FirstTabPage.Controls.Add(Me.SixthLabel)
        Me.FirstGroupBox.Controls.Add(Me.SixthRadioButton)
        Me.SecondTabPage2.Controls.Add(Me.SixthStatusLabel)
        Me.MainTabPage.Controls.Add(Me.SourcePanel)
        Me.MainTabPage.Controls.Add(Me.StatusPictureBox)
        Me.MainTabPage.Controls.Add(Me.TargetPanel)
        Me.SecondTabPage.Controls.Add(Me.TenthButton)
        Me.ThirdTabPage.Controls.Add(Me.TenthLabel)
        Me.SecondGroupBox.Controls.Add(Me.TenthRadioButton)
        Me.SecondTabPage2.Controls.Add(Me.TenthStatusLabel)
        Me.FirstTabPage2.Controls.Add(Me.ThirdActionButton)
        Me.TabPage2.Controls.Add(Me.ThirdButton)
        Me.TabPage2.Controls.Add(Me.ThirdButton2)
        Me.FirstTabPage.Controls.Add(Me.ThirdCheckBox)
        Me.MainTabPage.Controls.Add(Me.ThirdCheckBox2)
        Me.ThirdGroupBox.Controls.Add(Me.ThirdComboBox)
        Me.MainTabPage.Controls.Add(Me.ThirdDetailTextBox)
        Me.SecondTabPage.Controls.Add(Me.ThirdGroupBox)
        Me.FirstTabPage.Controls.Add(Me.ThirdLabel)
        Me.Controls.Add(Me.ThirdLabel2)
        Me.MainTabPage.Controls.Add(Me.ThirdLinkLabel)
        Me.FirstGroupBox.Controls.Add(Me.ThirdRadioButton)
        Me.SecondTabPage2.Controls.Add(Me.ThirdStatusLabel)
        Me.TabPage2.Controls.Add(Me.ThirdTextBox)
        Me.ThirdTabPage.Controls.Add(Me.ThirteenthButton)
        Me.ThirdTabPage.Controls.Add(Me.ThirteenthLabel)
        Me.ThirdGroupBox.Controls.Add(Me.ThirteenthRadioButton)
        Me.SecondTabPage2.Controls.Add(Me.ThirteenthStatusLabel)
        Me.Controls.Add(Me.TimelinePanel)
        Me.MainTabPage.Controls.Add(Me.ToolPanel)
        Me.ThirdTabPage.Controls.Add(Me.TwelfthButton)
        Me.ThirdTabPage.Controls.Add(Me.TwelfthLabel)
        Me.ThirdGroupBox.Controls.Add(Me.TwelfthRadioButton)
        Me.SecondTabPage2.Controls.Add(Me.TwelfthStatusLabel)
        Me.ThirdTabPage2.Controls.Add(Me.TwentiethStatusLabel)
        Me.MainTabPage.Controls.Add(Me.TwentyEighthStatusLabel)
        Me.MainTabPage.Controls.Add(Me.TwentyFifthStatusLabel)
        Me.ThirdTabPage2.Controls.Add(Me.TwentyFirstStatusLabel)
        Me.TabPage1.Controls.Add(Me.TwentyFourthStatusLabel)
        Me.ThirdTabPage2.Controls.Add(Me.TwentySecondStatusLabel)
        Me.MainTabPage.Controls.Add(Me.TwentySeventhStatusLabel)
        Me.MainTabPage.Controls.Add(Me.TwentySixthStatusLabel)
        Me.TabPage1.Controls.Add(Me.TwentyThirdStatusLabel)
        Me.TabPage1.Controls.Add(Me.UpdateButton)
        Me.MainTabPage.Controls.Add(Me.UpperPanel)
        Me.FirstTabPage.Controls.Add(Me.VerboseCheckBox)
        Me.MainTabPage.Controls.Add(Me.ViewerPanel)
        Me.MainTabPage.Controls.Add(Me.クリックして記録書き込み)
        Me.MainTabPage.Controls.Add(Me.ログ_起動記録)
        Me.MainTabPage.Controls.Add(Me.予約を設定)
        Me.MainTabPage.Controls.Add(Me.実行)
        Me.MainTabPage.Controls.Add(Me.起動時に選択再IEも開く)
        Me.Controls.Add(Me.MainTabControl)
        ' In front of the blank controls that nothing names at their places (BrowseButton, the link labels,
        ' Label122; SeventhLabel on 起動設定), which lay over 詳細's detail rows and 起動設定's check boxes; Panel,
        ' 詳細's background (its colour by the hour), behind all of the page.
        Me.FirstDetailTextBox.BringToFront() : Me.SecondDetailTextBox.BringToFront() : Me.ThirdDetailTextBox.BringToFront() : Me.SeventhLabel.SendToBack() : Me.Panel.SendToBack()
        ' The lists whose items the code selects by index or compares by text.
        Me.ComboBox4.Items.AddRange(AppState.ScheduleModeNames)
        Me.FirstComboBox.Items.AddRange(New Object() {"CPUグラフ", "CPUバー", "使用率グラフ", "使用率グラフ大", "使用率グラフ長", "使用率グラフ詳"})
        Me.SecondComboBox.Items.AddRange(New Object() {"全部均等", "拡大EXE", "拡大ﾌｧｲﾙ", "拡大ｵﾌﾟｼｮﾝ", "拡大時刻"})
        Me.ComboBox1.Items.AddRange(New Object() {"＊", "１日後", "２日後", "３日後", "４日後", "５日後", "６日後", "７日後", "１０日後", "２週間後", "３週間後", "４週間後", "１ヶ月後"})
        Me.ComboBox3.Items.Add("毎月")
        For month As Integer = 1 To 12 : Me.ComboBox3.Items.Add(CStr(month)) : Next
        Me.ComboBox2.Items.Add("毎日")
        For day As Integer = 1 To 31 : Me.ComboBox2.Items.Add(CStr(day)) : Next
        ' The ranges that the code's values need: the hour wraps at 24 and -1, minute and second at
        ' 60 and -1; the opacity bar holds BorderAlpha (0 to 255).
        Me.NumericUpDown2.Minimum = -1 : Me.NumericUpDown2.Maximum = 24
        Me.NumericUpDown1.Minimum = -1 : Me.NumericUpDown1.Maximum = 60
        Me.NumericUpDown3.Minimum = -1 : Me.NumericUpDown3.Maximum = 60
        Me.HorizontalScrollBar.Maximum = 255 : Me.HorizontalScrollBar.LargeChange = 1
        ' The time-record list's menu (RecContextMenu, opened from the list's right margin): its
        ' Opening loads the record and fills the EXE, file and option details; the items in the
        ' order and levels that ApplyScaledLayout sizes them, under the names the code uses.
        AddHandler Me.RecContextMenu.Opening, AddressOf OnSelectedItemChanged
        Me.RecContextMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuItem21, Me.Separator7, Me.ModeZeroMenuItem, Me.ModeOneMenuItem, Me.ModeTwoMenuItem, Me.ModeThreeMenuItem, Me.MenuItem23, Me.PopupSeparator1, Me.PopupItem14, Me.PopupItem15, Me.ExeMinimizeMenuItem, Me.PopupItem16, Me.fag, Me.PopupItem17, Me.PopupSeparator2, Me.ExeDetailMenuItem, Me.FileDetailMenuItem, Me.MenuItem63, Me.PopupItem20, Me.FirstMenuItem, Me.RemoveUnusableMenuItem})
        Me.ExeDetailMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuItem35, Me.MenuItem36, Me.MenuItem37, Me.MenuItem46, Me.MenuItem38, Me.MenuItem61, Me.Separator22, Me.ShowFileMenuItem, Me.LaunchFileMenuItem, Me.MenuItem48})
        Me.MenuItem48.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuItem56, Me.CheckAllByTitleMenuItem, Me.UncheckAllByTitleMenuItem, Me.DeleteByTitleMenuItem})
        Me.FileDetailMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuItem40, Me.MenuItem41, Me.MenuItem42, Me.MenuItem62, Me.Separator32, Me.OpenLocationMenuItem, Me.LaunchPathMenuItem, Me.MenuItem52})
        Me.MenuItem52.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuItem57, Me.CheckAllByPathMenuItem, Me.UncheckAllByPathMenuItem, Me.DeleteByPathMenuItem})
        Me.MenuItem63.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuItem64, Me.MenuItem192, Me.MenuItem65, Me.CheckAllByIconMenuItem, Me.UncheckAllByIconMenuItem, Me.DeleteByIconMenuItem, Me.Separator12, Me.MenuItem1, Me.MenuItem202, Me.MenuItem2, Me.CheckAllByCategoryMenuItem, Me.UncheckAllByCategoryMenuItem, Me.DeleteByCategoryMenuItem})
        Me.MenuItem21.Text = "今すぐ実行"
        AddHandler Me.MenuItem21.Click, AddressOf HandleTimerTick
        Me.ModeZeroMenuItem.Text = "時刻順" : Me.ModeOneMenuItem.Text = "名前順" : Me.ModeTwoMenuItem.Text = "パス順" : Me.ModeThreeMenuItem.Text = "拡張子順" : Me.MenuItem23.Text = "日付順"
        AddHandler Me.ModeZeroMenuItem.Click, AddressOf SelectModeZero
        AddHandler Me.ModeOneMenuItem.Click, AddressOf SelectModeOne
        AddHandler Me.ModeTwoMenuItem.Click, AddressOf SelectModeTwo
        AddHandler Me.ModeThreeMenuItem.Click, AddressOf SelectModeThree
        Me.PopupItem14.Text = "表示順の切り替え"
        AddHandler Me.PopupItem14.Click, AddressOf RotateDisplayMode
        Me.PopupItem15.Text = "次に実行する項目を選択"
        AddHandler Me.PopupItem15.Click, AddressOf SelectActiveEntry
        Me.ExeMinimizeMenuItem.CheckOnClick = True
        AddHandler Me.ExeMinimizeMenuItem.CheckedChanged, AddressOf SetCurrentItemChecked
        Me.PopupItem16.Text = "失敗表示のテスト"
        AddHandler Me.PopupItem16.Click, AddressOf OnTestClick
        Me.fag.Text = "全項目のチェックをいれる"
        Me.PopupItem17.Text = "全項目のチェックを外す"
        AddHandler Me.PopupItem17.Click, AddressOf UncheckAllItems
        Me.MenuItem63.Text = "オプション詳細情報"
        Me.PopupItem20.Text = "この項目を実行一覧から削除"
        AddHandler Me.PopupItem20.Click, AddressOf OnRunFromContextClick
        Me.FirstMenuItem.Text = "チェックのない項目全部を消去"
        AddHandler Me.FirstMenuItem.Click, AddressOf OnRemoveUncheckedClick
        Me.RemoveUnusableMenuItem.Text = "実行不能項目を削除"
        Me.ShowFileMenuItem.Text = "格納フォルダを開く" : Me.LaunchFileMenuItem.Text = "詳細情報表示" : Me.MenuItem48.Text = "同じEXEの全項目"
        Me.OpenLocationMenuItem.Text = "格納フォルダを開く" : Me.LaunchPathMenuItem.Text = "詳細情報表示" : Me.MenuItem52.Text = "同じFILEの全項目"
        Me.CheckAllByTitleMenuItem.Text = "チェックを入れる" : Me.UncheckAllByTitleMenuItem.Text = "チェックを外す" : Me.DeleteByTitleMenuItem.Text = "削除"
        Me.CheckAllByPathMenuItem.Text = "チェックを入れる" : Me.UncheckAllByPathMenuItem.Text = "チェックを外す" : Me.DeleteByPathMenuItem.Text = "削除"
        Me.CheckAllByIconMenuItem.Text = "全てのチェックを入れる" : Me.UncheckAllByIconMenuItem.Text = "全てのチェックを外す" : Me.DeleteByIconMenuItem.Text = "全て削除"
        Me.CheckAllByCategoryMenuItem.Text = "全てのチェックを入れる" : Me.UncheckAllByCategoryMenuItem.Text = "全てのチェックを外す" : Me.DeleteByCategoryMenuItem.Text = "全て削除"
        ' Captions (inferred from the tour's texts, the messages and the handlers' names; README).
        Me.MainTabPage.Text = "詳細" : Me.TabPage1.Text = "時刻" : Me.TabPage2.Text = "オプション" : Me.FirstTabPage.Text = "起動設定"
        Me.SecondTabPage.Text = "表示・登録" : Me.ThirdTabPage.Text = "その他" : Me.FirstTabPage2.Text = "ヘルプ" : Me.SecondTabPage2.Text = "状態" : Me.ThirdTabPage2.Text = "予備保存設定"
        Me.AddButton.Text = "新規登録" : Me.UpdateButton.Text = "書換登録" : Me.FifthButton.Text = "前登録" : Me.SixthButton.Text = "後登録"
        Me.BrowseExeButton.Text = "EXE登録" : Me.BrowseFileButton.Text = "ファイル登録" : Me.BrowseFolderButton.Text = "フォルダ登録"
        Me.DropExeButton.Text = "EXEドロップ" : Me.DropFileButton.Text = "ファイルドロップ" : Me.DuplicateCheckButton.Text = "重複チェック"
        Me.RefreshButton.Text = "今すぐ実行" : Me.ReportButton.Text = "使用状況" : Me.ExeReportButton.Text = "EXE一覧表"
        Me.FileReportButton.Text = "ファイル一覧表" : Me.LabelReportButton.Text = "ラベル一覧表" : Me.ResetButton.Text = "リセット"
        Me.ResetKeepBackupsButton.Text = "全項目削除" : Me.HelpButton.Text = "ヘルプ" : Me.HibernateButton.Text = "休止" : Me.RegisterButton.Text = "なんでも登録" : Me.FirstCheckBox.Text = "実行しない"
        Me.MenuItem152.Text = "ラベル決定"
        Me.SixthActionButton.Text = "新規保存" : Me.SeventhActionButton.Text = "上書き保存" : Me.FourthActionButton.Text = "名前変更" : Me.EighthActionButton.Text = "読み込み" : Me.FifthActionButton.Text = "削除" ' 予備保存設定's buttons, by their handlers' messages
        Me.LaunchButton.Text = "EXE実行" : Me.RunItemButton.Text = "ファイル詳細" : Me.FirstSourceButton.Text = "EXE未選択" : Me.FirstTargetButton.Text = "ファイル未選択"
        Me.PrimaryClearButton.Text = "前クリア" : Me.SecondaryClearButton.Text = "後クリア" : Me.RenameCurrentButton.Text = "前ラベル変更" : Me.RenameOtherButton.Text = "後ラベル変更"
        Me.CopyFirstButton.Text = "EXEコピー" : Me.CopySecondButton.Text = "ファイルコピー" : Me.CopyFocusedButton.Text = "選択コピー" : Me.ExecuteLink.Text = "実行"
        Me.SettingsButton.Text = "時刻イベントの設定" : Me.OpenFolderButton.Text = "プログラムフォルダ" : Me.AddScreenSaverButton.Text = "スクリーンセーバー登録" : Me.MigrateToEdgeButton.Text = "Edgeへ移行"
        Me.ImportSettingsButton.Text = "他の設定から読込" : Me.DeleteBackupsButton.Text = "予備保存削除" : Me.RemoveMinorButton.Text = "小規模化" : Me.PropertyTrayButton.Text = "プロパティ表示トレイ"
        Me.MenuButton.Text = "メニュー" : Me.OtherButton1.Text = "他" : Me.OtherButton2.Text = "他" : Me.AutoCheckBox.Text = "自動"
        Me.PrimaryEntryLabel.Text = "前オプション" : Me.SecondaryEntryLabel.Text = "後オプション" : Me.RefreshLabel1.Text = "再表示" : Me.RefreshLabel2.Text = "再表示" : Me.HoverLabel.Text = "表示"
        Me.ApplyNameButton.Text = "ラベル決定" : Me.ChangeExeButton.Text = "EXE変更" : Me.ChangeFileButton.Text = "ファイル変更" : Me.DeleteUnusedButton.Text = "未使用未登録ファイル削除"
        Me.Interval500RadioButton.Text = "0.5秒" : Me.Interval1000RadioButton.Text = "1秒" : Me.Interval2000RadioButton.Text = "2秒" : Me.Interval4000RadioButton.Text = "4秒"
        Me.RemoveUnusedExeButton.Text = "未使用EXE削除" : Me.RemoveUnusedFilesButton.Text = "未使用ファイル削除" : Me.RemoveUnusedOptionsButton.Text = "未使用オプション削除"
        Me.btfast.Text = "高速" : Me.Button継続.Text = "継続" : Me.Button機能停止.Text = "機能停止" : Me.Button軽微作業.Text = "軽微作業" : Me.C起動ボタン.Text = "起動" : Me.C終了.Text = "終了"
        Me.IEも開く.Text = "IEも開く" : Me.ListEditButton.Text = "リスト編集" : Me.ListScrollButton.Text = "リストスクロール" : Me.MidnightCheckBox.Text = "深夜表示" : Me.MoveModeCheck.Text = "移動"
        Me.NextButton.Text = "次" : Me.QuestionButton.Text = "？" : Me.RunButton.Text = "実行" : Me.RunSelectedButton.Text = "選択実行" : Me.クリックして記録書き込み.Text = "クリックして記録書き込み"
        Me.予約を設定.Text = "予約を設定" : Me.実行.Text = "実行" : Me.起動時に選択再IEも開く.Text = "起動時に選択再IEも開く"
        Me.MainTabPage.AutoScroll = True : Me.SecondTabPage.AutoScroll = True
        Me.Label1.Visible = False ' the tour's message line, shown while the tour runs (MainForm2.TourResetAndManuals.vb)
        Me.TrayIcon.ContextMenuStrip = Me.TrayMenu
        Me.TrayIcon.Icon = System.Drawing.SystemIcons.Application
        Me.TrayIcon.Text = "EXE起動時刻管理"
        ' The tray icon's menu: its items in the order that ApplyScaledLayout sizes them (214 px: six
        ' 34-px items and the separator). Its open, continue, stop and exit items (Open-, ContinueOpen-,
        ' StopFunction- and ExitToolStripMenuItem in MainForm2.vb's list of the same controls) run the
        ' handlers that name them RestoreMenuItem, ResumeMenuItem, ShutdownMenuItem and ExitMenuItem.
        Me.TrayMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuItem14, Me.MenuItem15, Me.Separator9, Me.MenuItem01, Me.UndoMenuItem, Me.RedoMenuItem, Me.MenuItem02})
        Me.MenuItem01.Text = "開く" : Me.UndoMenuItem.Text = "継続" : Me.RedoMenuItem.Text = "機能停止" : Me.MenuItem02.Text = "終了"
        AddHandler Me.MenuItem01.Click, AddressOf OnRestoreRequested
        AddHandler Me.MenuItem02.Click, AddressOf OnFormClosing
        AddHandler Me.UndoMenuItem.Click, AddressOf onResumeClick
        AddHandler Me.RedoMenuItem.Click, AddressOf shutdownSession
        ' The once-a-second ticks: MainTimer checks the start times, ClockTimer runs the launcher
        ' tick (OnScheduleTick).
        Me.MainTimer.Interval = 1000
        Me.ClockTimer.Interval = 1000
        Me.RefreshTimer.Interval = 250
        ' ScrollTimer moves the EXE and file lists by what a drag or the wheel left (inferred: 50 ms).
        Me.ScrollTimer.Interval = 50 : Me.ScrollTimer.Enabled = True
        AddHandler Me.ClockTimer.Tick, AddressOf OnScheduleTick
        ' RefreshTimer, which the start enables and a suspension stops, blinks the tour's guidance.
        AddHandler Me.RefreshTimer.Tick, AddressOf RefreshDisplayState
        ' The close: the confirmation (ExitConfirmForm) before, the whistle and the saving after.
        AddHandler Me.FormClosing, AddressOf HandleFormClosing
        AddHandler Me.MouseWheel, AddressOf HandleMouseWheel ' the lists' scrolling reads what it sets (MainForm2.PlacementAndLaunch.vb)
        AddHandler Me.FormClosed, AddressOf HandleFormClosed
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(964, 569)
        ' The design size and scale that the scaling code divides by (ApplyScaledLayout: 964 x 569).
        Me._baseWidth = 964
        Me._designHeight = 569
        Me.ScaleFactor = 1
        Me._dpiScale = 1
        Me.Text = "EXE起動時刻管理"
        Me.ResumeLayout(False)
    End Sub

End Class

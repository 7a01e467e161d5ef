Partial Class MainForm
    Inherits System.Windows.Forms.Form

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me._components = New System.ComponentModel.Container
        Me.MainTabControl = New System.Windows.Forms.TabControl
        Me.AboutTab = New System.Windows.Forms.TabPage
        Me.DetailTextBox = New System.Windows.Forms.RichTextBox
        Me.OutputTextBox = New System.Windows.Forms.TextBox
        Me.ListContextMenu = New System.Windows.Forms.ContextMenuStrip(Me._components)
        Me.LogTextBox = New System.Windows.Forms.RichTextBox
        Me.LayoutPanel = New System.Windows.Forms.Panel
        Me.UseSslCheckBox = New System.Windows.Forms.CheckBox
        Me.DebugCheckBox = New System.Windows.Forms.CheckBox
        Me.ProfileComboBox = New System.Windows.Forms.ComboBox
        Me.StatusLabel = New System.Windows.Forms.Label
        Me.ApplyButton2 = New System.Windows.Forms.Button
        Me.SortComboBox = New System.Windows.Forms.ComboBox
        Me.PathTextBox = New System.Windows.Forms.TextBox
        Me.EnableCheckBox = New System.Windows.Forms.CheckBox
        Me.AutoSaveCheckBox = New System.Windows.Forms.CheckBox
        Me.LogoPictureBox = New System.Windows.Forms.PictureBox
        Me.FooterLabel = New System.Windows.Forms.Label
        Me.DragHintLabel = New System.Windows.Forms.Label
        Me.InputTextBox = New System.Windows.Forms.TextBox
        Me.LogTab = New System.Windows.Forms.TabPage
        Me.CancelButton = New System.Windows.Forms.Button
        Me.BrowseButton = New System.Windows.Forms.Button
        Me.CountLabel = New System.Windows.Forms.Label
        Me.PathTextBox2 = New System.Windows.Forms.TextBox
        Me.ConfirmCheckBox = New System.Windows.Forms.CheckBox
        Me.ReadOnlyCheckBox2 = New System.Windows.Forms.CheckBox
        Me.SaveButton = New System.Windows.Forms.Button
        Me.StatusLabel2 = New System.Windows.Forms.Label
        Me.ToolbarPanel = New System.Windows.Forms.Panel
        Me.ExpireEntriesCheckBox = New System.Windows.Forms.CheckBox
        Me.ExpirySecondsInput = New System.Windows.Forms.NumericUpDown
        Me.TimeoutLabel = New System.Windows.Forms.Label
        Me.MaxEntriesInput = New System.Windows.Forms.NumericUpDown
        Me.MinEntriesInput = New System.Windows.Forms.NumericUpDown
        Me.MessageLabel = New System.Windows.Forms.Label
        Me.DetailLabel = New System.Windows.Forms.Label
        Me.FilterPanel = New System.Windows.Forms.Panel
        Me.ThresholdInput = New System.Windows.Forms.NumericUpDown
        Me.VerboseCheckBox = New System.Windows.Forms.CheckBox
        Me.ErrorLabel = New System.Windows.Forms.Label
        Me.RetryCountInput = New System.Windows.Forms.NumericUpDown
        Me.DelayInput = New System.Windows.Forms.NumericUpDown
        Me.CaptionLabel2 = New System.Windows.Forms.Label
        Me.NoteLabel = New System.Windows.Forms.Label
        Me.AdvancedTab2 = New System.Windows.Forms.TabPage
        Me.MainTabs = New System.Windows.Forms.TabControl
        Me.AdvancedTab = New System.Windows.Forms.TabPage
        Me.FilterPanel2 = New System.Windows.Forms.Panel
        Me.QualityUpDown = New System.Windows.Forms.NumericUpDown
        Me.ReadOnlyCheckBox = New System.Windows.Forms.CheckBox
        Me.SuffixLabel = New System.Windows.Forms.Label
        Me.ScaleUpDown = New System.Windows.Forms.NumericUpDown
        Me.OpacityUpDown = New System.Windows.Forms.NumericUpDown
        Me.PreviewLabel = New System.Windows.Forms.Label
        Me.TotalLabel = New System.Windows.Forms.Label
        Me.ListPanel = New System.Windows.Forms.Panel
        Me.ValidateCheckBox = New System.Windows.Forms.CheckBox
        Me.WindowUpDown = New System.Windows.Forms.NumericUpDown
        Me.PrefixLabel = New System.Windows.Forms.Label
        Me.LimitUpDown = New System.Windows.Forms.NumericUpDown
        Me.ThresholdUpDown = New System.Windows.Forms.NumericUpDown
        Me.WidthLabel = New System.Windows.Forms.Label
        Me.HeightLabel = New System.Windows.Forms.Label
        Me.LoggingTab = New System.Windows.Forms.TabPage
        Me.DetailsPanel = New System.Windows.Forms.Panel
        Me.PositionCheckBox = New System.Windows.Forms.CheckBox
        Me.WholeSongCheckBox = New System.Windows.Forms.CheckBox
        Me.ExtensionLabel = New System.Windows.Forms.Label
        Me.MusicRepeatBox = New System.Windows.Forms.NumericUpDown
        Me.MusicRepeatCheckBox = New System.Windows.Forms.CheckBox
        Me.ServerLabel = New System.Windows.Forms.Label
        Me.PortInput = New System.Windows.Forms.NumericUpDown
        Me.LocationLabel = New System.Windows.Forms.Label
        Me.UserLabel = New System.Windows.Forms.Label
        Me.TimeoutInput = New System.Windows.Forms.NumericUpDown
        Me.VersionLabel = New System.Windows.Forms.Label
        Me.BufferUpDown = New System.Windows.Forms.NumericUpDown
        Me.RememberCheckBox = New System.Windows.Forms.CheckBox
        Me.TimeLabel = New System.Windows.Forms.Label
        Me.TimeoutUpDown = New System.Windows.Forms.NumericUpDown
        Me.DateLabel = New System.Windows.Forms.Label
        Me.MinimumLabel = New System.Windows.Forms.Label
        Me.MaximumLabel = New System.Windows.Forms.Label
        Me.WarningLabel = New System.Windows.Forms.Label
        Me.OkButton = New System.Windows.Forms.Button
        Me.ResetButton = New System.Windows.Forms.Button
        Me.CountLabel2 = New System.Windows.Forms.Label
        Me.FilterTextBox = New System.Windows.Forms.TextBox
        Me.ErrorLabel2 = New System.Windows.Forms.Label
        Me.LoggingCheckBox = New System.Windows.Forms.CheckBox
        Me.NotifyCheckBox = New System.Windows.Forms.CheckBox
        Me.BrowseButton2 = New System.Windows.Forms.Button
        Me.NetworkTab = New System.Windows.Forms.TabPage
        Me.HelpButton = New System.Windows.Forms.Button
        Me.ClearButton = New System.Windows.Forms.Button
        Me.EnableCacheCheckBox = New System.Windows.Forms.CheckBox
        Me.EnableLoggingCheckBox = New System.Windows.Forms.CheckBox
        Me.CacheSizeLabel = New System.Windows.Forms.Label
        Me.SearchTextBox2 = New System.Windows.Forms.TextBox
        Me.SidebarPanel = New System.Windows.Forms.Panel
        Me.VideoSecondsLabel = New System.Windows.Forms.Label
        Me.SecondLabel = New System.Windows.Forms.Label
        Me.PhoneLabel = New System.Windows.Forms.Label
        Me.AddressLabel = New System.Windows.Forms.Label
        Me.StartSecondLabel = New System.Windows.Forms.Label
        Me.ShortVideoStartSecondsUpDown = New System.Windows.Forms.NumericUpDown
        Me.NameLabel = New System.Windows.Forms.Label
        Me.HeaderLabel = New System.Windows.Forms.Label
        Me.OffsetLabel = New System.Windows.Forms.Label
        Me.ColumnCountInput = New System.Windows.Forms.NumericUpDown
        Me.LimitLabel = New System.Windows.Forms.Label
        Me.RowCountInput = New System.Windows.Forms.NumericUpDown
        Me.PageSizeInput = New System.Windows.Forms.NumericUpDown
        Me.ContentPanel = New System.Windows.Forms.Panel
        Me.CompressPagesCheckBox = New System.Windows.Forms.CheckBox
        Me.ShowDatesCheckBox = New System.Windows.Forms.CheckBox
        Me.ShowThumbnailsCheckBox = New System.Windows.Forms.CheckBox
        Me.ShowTitlesCheckBox = New System.Windows.Forms.CheckBox
        Me.PreviewImage = New System.Windows.Forms.PictureBox
        Me.FooterLabel2 = New System.Windows.Forms.Label
        Me.RefreshButton = New System.Windows.Forms.Button
        Me.EmailLabel = New System.Windows.Forms.Label
        Me.GeneralTab2 = New System.Windows.Forms.TabPage
        Me.CloseButton = New System.Windows.Forms.Button
        Me.ExportButton = New System.Windows.Forms.Button
        Me.UnitLabel = New System.Windows.Forms.Label
        Me.ShowHiddenCheckBox = New System.Windows.Forms.CheckBox
        Me.CompressCheckBox = New System.Windows.Forms.CheckBox
        Me.CancelButton2 = New System.Windows.Forms.Button
        Me.SearchTextBox = New System.Windows.Forms.TextBox
        Me.GroupPanel = New System.Windows.Forms.Panel
        Me.CaptionLabel = New System.Windows.Forms.Label
        Me.DescriptionLabel = New System.Windows.Forms.Label
        Me.HintLabel = New System.Windows.Forms.Label
        Me.DelayUpDown = New System.Windows.Forms.NumericUpDown
        Me.RetryUpDown = New System.Windows.Forms.NumericUpDown
        Me.ValueLabel = New System.Windows.Forms.Label
        Me.MainPanel = New System.Windows.Forms.Panel
        Me.SubtitleLabel = New System.Windows.Forms.Label
        Me.ScaleRadioOne = New System.Windows.Forms.RadioButton
        Me.ScaleRadioTwo = New System.Windows.Forms.RadioButton
        Me.ScaleRadioThree = New System.Windows.Forms.RadioButton
        Me.ScaleRadioFour = New System.Windows.Forms.RadioButton
        Me.OptionsPanel = New System.Windows.Forms.Panel
        Me.NoteLabel2 = New System.Windows.Forms.Label
        Me.ModeRadioTwo = New System.Windows.Forms.RadioButton
        Me.ModeRadioOne = New System.Windows.Forms.RadioButton
        Me.ModeRadioFour = New System.Windows.Forms.RadioButton
        Me.ModeRadioThree = New System.Windows.Forms.RadioButton
        Me.HeaderLabel2 = New System.Windows.Forms.Label
        Me.GeneralTab = New System.Windows.Forms.TabPage
        Me.EditButton = New System.Windows.Forms.Button
        Me.AddButton = New System.Windows.Forms.Button
        Me.DeleteButton = New System.Windows.Forms.Button
        Me.NameTextBox = New System.Windows.Forms.TextBox
        Me.PreviewPictureBox = New System.Windows.Forms.PictureBox
        Me.IconPictureBox = New System.Windows.Forms.PictureBox
        Me.ThumbnailImage = New System.Windows.Forms.PictureBox
        Me.CloseImage = New System.Windows.Forms.PictureBox
        Me.DropLabel = New System.Windows.Forms.Label
        Me.DropTargetLabel = New System.Windows.Forms.Label
        Me.GridContextMenu = New System.Windows.Forms.ContextMenuStrip(Me._components)
        Me.CopyMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.PasteMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.PrintImage = New System.Windows.Forms.PictureBox
        Me.ApplyButton = New System.Windows.Forms.Button
        Me.ImportButton = New System.Windows.Forms.Button
        Me.BlinkLabel = New System.Windows.Forms.Label
        Me.MainTabControl.SuspendLayout()
        Me.AboutTab.SuspendLayout()
        Me.LayoutPanel.SuspendLayout()
        CType(Me.LogoPictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.LogTab.SuspendLayout()
        Me.ToolbarPanel.SuspendLayout()
        CType(Me.ExpirySecondsInput, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MaxEntriesInput, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MinEntriesInput, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.FilterPanel.SuspendLayout()
        CType(Me.ThresholdInput, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RetryCountInput, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DelayInput, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.AdvancedTab2.SuspendLayout()
        Me.MainTabs.SuspendLayout()
        Me.AdvancedTab.SuspendLayout()
        Me.FilterPanel2.SuspendLayout()
        CType(Me.QualityUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ScaleUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.OpacityUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ListPanel.SuspendLayout()
        CType(Me.WindowUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LimitUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ThresholdUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.LoggingTab.SuspendLayout()
        Me.DetailsPanel.SuspendLayout()
        CType(Me.MusicRepeatBox, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PortInput, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TimeoutInput, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.BufferUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TimeoutUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.NetworkTab.SuspendLayout()
        Me.SidebarPanel.SuspendLayout()
        CType(Me.ShortVideoStartSecondsUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ColumnCountInput, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RowCountInput, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PageSizeInput, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ContentPanel.SuspendLayout()
        CType(Me.PreviewImage, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GeneralTab2.SuspendLayout()
        Me.GroupPanel.SuspendLayout()
        CType(Me.DelayUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RetryUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MainPanel.SuspendLayout()
        Me.OptionsPanel.SuspendLayout()
        Me.GeneralTab.SuspendLayout()
        CType(Me.PreviewPictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.IconPictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ThumbnailImage, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CloseImage, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GridContextMenu.SuspendLayout()
        CType(Me.PrintImage, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TabControl1
        '
        Me.MainTabControl.Controls.Add(Me.AboutTab)
        Me.MainTabControl.Controls.Add(Me.LogTab)
        Me.MainTabControl.Controls.Add(Me.AdvancedTab2)
        Me.MainTabControl.Controls.Add(Me.NetworkTab)
        Me.MainTabControl.Controls.Add(Me.GeneralTab2)
        Me.MainTabControl.Controls.Add(Me.GeneralTab)
        Me.MainTabControl.Font = New System.Drawing.Font("MS UI Gothic", 15.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.MainTabControl.Location = New System.Drawing.Point(8, 8)
        Me.MainTabControl.Name = "TabControl1"
        Me.MainTabControl.SelectedIndex = 0
        Me.MainTabControl.Size = New System.Drawing.Size(656, 360)
        Me.MainTabControl.TabIndex = 0
        '
        'TabPageファイル読込
        '
        Me.AboutTab.Controls.Add(Me.DetailTextBox)
        Me.AboutTab.Controls.Add(Me.OutputTextBox)
        Me.AboutTab.Controls.Add(Me.LogTextBox)
        Me.AboutTab.Controls.Add(Me.LayoutPanel)
        Me.AboutTab.Controls.Add(Me.InputTextBox)
        Me.AboutTab.Location = New System.Drawing.Point(4, 30)
        Me.AboutTab.Name = "TabPageファイル読込"
        Me.AboutTab.Size = New System.Drawing.Size(648, 326)
        Me.AboutTab.TabIndex = 4
        Me.AboutTab.Text = "ﾌｧｲﾙ読込"
        Me.AboutTab.UseVisualStyleBackColor = True
        '
        'RichTextBox_AllFileNameのみ
        '
        Me.DetailTextBox.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.DetailTextBox.Location = New System.Drawing.Point(392, 168)
        Me.DetailTextBox.Name = "RichTextBox_AllFileNameのみ"
        Me.DetailTextBox.ReadOnly = True
        Me.DetailTextBox.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.ForcedBoth
        Me.DetailTextBox.Size = New System.Drawing.Size(152, 56)
        Me.DetailTextBox.TabIndex = 15
        Me.DetailTextBox.Text = ""
        Me.DetailTextBox.WordWrap = False
        '
        'TextBoxAllFileNameのみ
        '
        Me.OutputTextBox.ContextMenuStrip = Me.ListContextMenu
        Me.OutputTextBox.Location = New System.Drawing.Point(424, 184)
        Me.OutputTextBox.Multiline = True
        Me.OutputTextBox.Name = "TextBoxAllFileNameのみ"
        Me.OutputTextBox.ReadOnly = True
        Me.OutputTextBox.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.OutputTextBox.Size = New System.Drawing.Size(156, 57)
        Me.OutputTextBox.TabIndex = 12
        Me.OutputTextBox.Visible = False
        Me.OutputTextBox.WordWrap = False
        '
        'ContextMenuStripなし
        '
        Me.ListContextMenu.Name = "ContextMenuStripなし"
        Me.ListContextMenu.Size = New System.Drawing.Size(61, 4)
        '
        'RichTextBox_AllFile
        '
        Me.LogTextBox.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LogTextBox.Location = New System.Drawing.Point(8, 168)
        Me.LogTextBox.Name = "RichTextBox_AllFile"
        Me.LogTextBox.ReadOnly = True
        Me.LogTextBox.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.ForcedBoth
        Me.LogTextBox.Size = New System.Drawing.Size(568, 128)
        Me.LogTextBox.TabIndex = 14
        Me.LogTextBox.Text = ""
        Me.LogTextBox.WordWrap = False
        '
        'Panel検索
        '
        Me.LayoutPanel.Controls.Add(Me.BlinkLabel)
        Me.LayoutPanel.Controls.Add(Me.UseSslCheckBox)
        Me.LayoutPanel.Controls.Add(Me.DebugCheckBox)
        Me.LayoutPanel.Controls.Add(Me.ProfileComboBox)
        Me.LayoutPanel.Controls.Add(Me.StatusLabel)
        Me.LayoutPanel.Controls.Add(Me.ApplyButton2)
        Me.LayoutPanel.Controls.Add(Me.SortComboBox)
        Me.LayoutPanel.Controls.Add(Me.PathTextBox)
        Me.LayoutPanel.Controls.Add(Me.EnableCheckBox)
        Me.LayoutPanel.Controls.Add(Me.AutoSaveCheckBox)
        Me.LayoutPanel.Controls.Add(Me.LogoPictureBox)
        Me.LayoutPanel.Controls.Add(Me.FooterLabel)
        Me.LayoutPanel.Controls.Add(Me.DragHintLabel)
        Me.LayoutPanel.Location = New System.Drawing.Point(0, 8)
        Me.LayoutPanel.Name = "Panel検索"
        Me.LayoutPanel.Size = New System.Drawing.Size(640, 152)
        Me.LayoutPanel.TabIndex = 9
        '
        'CheckBoxフォルダを開く
        '
        Me.UseSslCheckBox.AutoSize = True
        Me.UseSslCheckBox.Location = New System.Drawing.Point(368, 128)
        Me.UseSslCheckBox.Name = "CheckBoxフォルダを開く"
        Me.UseSslCheckBox.Size = New System.Drawing.Size(130, 24)
        Me.UseSslCheckBox.TabIndex = 17
        Me.UseSslCheckBox.Text = "フォルダを開く"
        Me.UseSslCheckBox.UseVisualStyleBackColor = True
        '
        'CheckBoxファイルを開く
        '
        Me.DebugCheckBox.AutoSize = True
        Me.DebugCheckBox.Location = New System.Drawing.Point(216, 128)
        Me.DebugCheckBox.Name = "CheckBoxファイルを開く"
        Me.DebugCheckBox.Size = New System.Drawing.Size(155, 24)
        Me.DebugCheckBox.TabIndex = 18
        Me.DebugCheckBox.Text = "ファイルを開く ／"
        Me.DebugCheckBox.UseVisualStyleBackColor = True
        '
        'ComboBox検索フォルダ
        '
        Me.ProfileComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ProfileComboBox.FormattingEnabled = True
        Me.ProfileComboBox.Items.AddRange(New Object() {"デスクトップ", "マイドキュメント", "マイピクチャ", "マイミュージック", "マイビデオ", "ダウンロード", "このAppフォルダ", "登録ファイル一覧"})
        Me.ProfileComboBox.Location = New System.Drawing.Point(120, 8)
        Me.ProfileComboBox.Name = "ComboBox検索フォルダ"
        Me.ProfileComboBox.Size = New System.Drawing.Size(160, 28)
        Me.ProfileComboBox.TabIndex = 0
        '
        'Label5
        '
        Me.StatusLabel.Location = New System.Drawing.Point(8, 8)
        Me.StatusLabel.Name = "Label5"
        Me.StatusLabel.Size = New System.Drawing.Size(120, 32)
        Me.StatusLabel.TabIndex = 1
        Me.StatusLabel.Text = "検索フォルダ"
        Me.StatusLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Button検索開始
        '
        Me.ApplyButton2.Enabled = False
        Me.ApplyButton2.Location = New System.Drawing.Point(288, 8)
        Me.ApplyButton2.Name = "Button検索開始"
        Me.ApplyButton2.Size = New System.Drawing.Size(80, 32)
        Me.ApplyButton2.TabIndex = 3
        Me.ApplyButton2.Text = "検索"
        Me.ApplyButton2.UseVisualStyleBackColor = True
        '
        'ComboBox拡張子
        '
        Me.SortComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.SortComboBox.FormattingEnabled = True
        Me.SortComboBox.Items.AddRange(New Object() {".JPG"})
        Me.SortComboBox.Location = New System.Drawing.Point(504, 40)
        Me.SortComboBox.Name = "ComboBox拡張子"
        Me.SortComboBox.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.SortComboBox.Size = New System.Drawing.Size(128, 28)
        Me.SortComboBox.TabIndex = 16
        '
        'TextBox拡張子
        '
        Me.PathTextBox.Location = New System.Drawing.Point(504, 8)
        Me.PathTextBox.Name = "TextBox拡張子"
        Me.PathTextBox.Size = New System.Drawing.Size(128, 27)
        Me.PathTextBox.TabIndex = 5
        Me.PathTextBox.Text = "JPG"
        Me.PathTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'CheckBox拡張子指定
        '
        Me.EnableCheckBox.Location = New System.Drawing.Point(376, 8)
        Me.EnableCheckBox.Name = "CheckBox拡張子指定"
        Me.EnableCheckBox.Size = New System.Drawing.Size(136, 32)
        Me.EnableCheckBox.TabIndex = 8
        Me.EnableCheckBox.Text = "拡張子指定"
        Me.EnableCheckBox.UseVisualStyleBackColor = True
        '
        'CheckBoxファイル名のみ
        '
        Me.AutoSaveCheckBox.AutoSize = True
        Me.AutoSaveCheckBox.Location = New System.Drawing.Point(16, 128)
        Me.AutoSaveCheckBox.Name = "CheckBoxファイル名のみ"
        Me.AutoSaveCheckBox.Size = New System.Drawing.Size(138, 24)
        Me.AutoSaveCheckBox.TabIndex = 13
        Me.AutoSaveCheckBox.Text = "ファイル名のみ"
        Me.AutoSaveCheckBox.UseVisualStyleBackColor = True
        '
        'PictureBox画像
        '
        Me.LogoPictureBox.Location = New System.Drawing.Point(536, 72)
        Me.LogoPictureBox.Name = "PictureBox画像"
        Me.LogoPictureBox.Size = New System.Drawing.Size(96, 88)
        Me.LogoPictureBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.LogoPictureBox.TabIndex = 11
        Me.LogoPictureBox.TabStop = False
        '
        'LabelRootFolda
        '
        Me.FooterLabel.Location = New System.Drawing.Point(8, 48)
        Me.FooterLabel.Name = "LabelRootFolda"
        Me.FooterLabel.Size = New System.Drawing.Size(464, 40)
        Me.FooterLabel.TabIndex = 2
        Me.FooterLabel.Text = "一度検索して下さい"
        '
        'Label検索数
        '
        Me.DragHintLabel.AutoSize = True
        Me.DragHintLabel.Location = New System.Drawing.Point(8, 96)
        Me.DragHintLabel.Name = "Label検索数"
        Me.DragHintLabel.Size = New System.Drawing.Size(165, 20)
        Me.DragHintLabel.TabIndex = 10
        Me.DragHintLabel.Text = "検索結果　：　未定"
        '
        'TextBoxAllFile
        '
        Me.InputTextBox.ContextMenuStrip = Me.ListContextMenu
        Me.InputTextBox.Location = New System.Drawing.Point(8, 168)
        Me.InputTextBox.MaxLength = 99999999
        Me.InputTextBox.Multiline = True
        Me.InputTextBox.Name = "TextBoxAllFile"
        Me.InputTextBox.ReadOnly = True
        Me.InputTextBox.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.InputTextBox.Size = New System.Drawing.Size(632, 152)
        Me.InputTextBox.TabIndex = 4
        Me.InputTextBox.WordWrap = False
        '
        'TabPage簡易タイマー
        '
        Me.LogTab.Controls.Add(Me.CancelButton)
        Me.LogTab.Controls.Add(Me.BrowseButton)
        Me.LogTab.Controls.Add(Me.CountLabel)
        Me.LogTab.Controls.Add(Me.PathTextBox2)
        Me.LogTab.Controls.Add(Me.ConfirmCheckBox)
        Me.LogTab.Controls.Add(Me.ReadOnlyCheckBox2)
        Me.LogTab.Controls.Add(Me.SaveButton)
        Me.LogTab.Controls.Add(Me.StatusLabel2)
        Me.LogTab.Controls.Add(Me.ToolbarPanel)
        Me.LogTab.Controls.Add(Me.FilterPanel)
        Me.LogTab.Location = New System.Drawing.Point(4, 30)
        Me.LogTab.Name = "TabPage簡易タイマー"
        Me.LogTab.Size = New System.Drawing.Size(648, 326)
        Me.LogTab.TabIndex = 3
        Me.LogTab.Text = "簡易ﾀｲﾏｰ"
        Me.LogTab.UseVisualStyleBackColor = True
        '
        'Button_説明書_簡易タイマー
        '
        Me.CancelButton.Location = New System.Drawing.Point(472, 96)
        Me.CancelButton.Name = "Button_説明書_簡易タイマー"
        Me.CancelButton.Size = New System.Drawing.Size(104, 32)
        Me.CancelButton.TabIndex = 39
        Me.CancelButton.Text = "説明書"
        Me.CancelButton.UseVisualStyleBackColor = True
        '
        'Button簡易タイマー記憶
        '
        Me.BrowseButton.Enabled = False
        Me.BrowseButton.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.BrowseButton.Location = New System.Drawing.Point(584, 40)
        Me.BrowseButton.Name = "Button簡易タイマー記憶"
        Me.BrowseButton.Size = New System.Drawing.Size(55, 47)
        Me.BrowseButton.TabIndex = 36
        Me.BrowseButton.Text = "記憶"
        Me.BrowseButton.UseVisualStyleBackColor = True
        '
        'Label簡易タイマー_実行FullString
        '
        Me.CountLabel.AutoEllipsis = True
        Me.CountLabel.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.CountLabel.Location = New System.Drawing.Point(8, 240)
        Me.CountLabel.Name = "Label簡易タイマー_実行FullString"
        Me.CountLabel.Size = New System.Drawing.Size(632, 72)
        Me.CountLabel.TabIndex = 35
        Me.CountLabel.Text = "フルパス"
        '
        'TextBox簡易タイマーOption
        '
        Me.PathTextBox2.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.PathTextBox2.Location = New System.Drawing.Point(8, 192)
        Me.PathTextBox2.Multiline = True
        Me.PathTextBox2.Name = "TextBox簡易タイマーOption"
        Me.PathTextBox2.Size = New System.Drawing.Size(632, 40)
        Me.PathTextBox2.TabIndex = 34
        '
        'CheckBox簡易タイマー_ファイルなし
        '
        Me.ConfirmCheckBox.AutoSize = True
        Me.ConfirmCheckBox.Checked = True
        Me.ConfirmCheckBox.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ConfirmCheckBox.Enabled = False
        Me.ConfirmCheckBox.Location = New System.Drawing.Point(472, 160)
        Me.ConfirmCheckBox.Name = "CheckBox簡易タイマー_ファイルなし"
        Me.ConfirmCheckBox.Size = New System.Drawing.Size(115, 24)
        Me.ConfirmCheckBox.TabIndex = 32
        Me.ConfirmCheckBox.Text = "ファイルなし"
        Me.ConfirmCheckBox.UseVisualStyleBackColor = True
        '
        'CheckBox簡易タイマー_コマンドなし
        '
        Me.ReadOnlyCheckBox2.AutoSize = True
        Me.ReadOnlyCheckBox2.Location = New System.Drawing.Point(472, 136)
        Me.ReadOnlyCheckBox2.Name = "CheckBox簡易タイマー_コマンドなし"
        Me.ReadOnlyCheckBox2.Size = New System.Drawing.Size(117, 24)
        Me.ReadOnlyCheckBox2.TabIndex = 31
        Me.ReadOnlyCheckBox2.Text = "コマンドなし"
        Me.ReadOnlyCheckBox2.UseVisualStyleBackColor = True
        '
        'Button簡易タイマー実行
        '
        Me.SaveButton.Location = New System.Drawing.Point(472, 40)
        Me.SaveButton.Name = "Button簡易タイマー実行"
        Me.SaveButton.Size = New System.Drawing.Size(104, 48)
        Me.SaveButton.TabIndex = 30
        Me.SaveButton.Text = "　　　実行"
        Me.SaveButton.UseVisualStyleBackColor = True
        '
        'Label簡易タイマーFileName
        '
        Me.StatusLabel2.AutoSize = True
        Me.StatusLabel2.Location = New System.Drawing.Point(16, 16)
        Me.StatusLabel2.Name = "Label簡易タイマーFileName"
        Me.StatusLabel2.Size = New System.Drawing.Size(108, 20)
        Me.StatusLabel2.TabIndex = 29
        Me.StatusLabel2.Text = "簡易タイマー"
        '
        'Panel11
        '
        Me.ToolbarPanel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.ToolbarPanel.Controls.Add(Me.ExpireEntriesCheckBox)
        Me.ToolbarPanel.Controls.Add(Me.ExpirySecondsInput)
        Me.ToolbarPanel.Controls.Add(Me.TimeoutLabel)
        Me.ToolbarPanel.Controls.Add(Me.MaxEntriesInput)
        Me.ToolbarPanel.Controls.Add(Me.MinEntriesInput)
        Me.ToolbarPanel.Controls.Add(Me.MessageLabel)
        Me.ToolbarPanel.Controls.Add(Me.DetailLabel)
        Me.ToolbarPanel.Location = New System.Drawing.Point(240, 40)
        Me.ToolbarPanel.Name = "Panel11"
        Me.ToolbarPanel.Size = New System.Drawing.Size(216, 144)
        Me.ToolbarPanel.TabIndex = 28
        '
        'CheckBox簡易タイマー_終了時刻
        '
        Me.ExpireEntriesCheckBox.AutoSize = True
        Me.ExpireEntriesCheckBox.Location = New System.Drawing.Point(16, 16)
        Me.ExpireEntriesCheckBox.Name = "CheckBox簡易タイマー_終了時刻"
        Me.ExpireEntriesCheckBox.Size = New System.Drawing.Size(108, 24)
        Me.ExpireEntriesCheckBox.TabIndex = 25
        Me.ExpireEntriesCheckBox.Text = "終了時刻"
        Me.ExpireEntriesCheckBox.UseVisualStyleBackColor = True
        '
        'NumericUpDown簡易タイマー_終了秒
        '
        Me.ExpirySecondsInput.Increment = New Decimal(New Integer() {5, 0, 0, 0})
        Me.ExpirySecondsInput.Location = New System.Drawing.Point(144, 56)
        Me.ExpirySecondsInput.Maximum = New Decimal(New Integer() {60, 0, 0, 0})
        Me.ExpirySecondsInput.Minimum = New Decimal(New Integer() {1, 0, 0, -2147483648})
        Me.ExpirySecondsInput.Name = "NumericUpDown簡易タイマー_終了秒"
        Me.ExpirySecondsInput.Size = New System.Drawing.Size(40, 27)
        Me.ExpirySecondsInput.TabIndex = 14
        Me.ExpirySecondsInput.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label簡易タイマー_終了時刻
        '
        Me.TimeoutLabel.Location = New System.Drawing.Point(8, 104)
        Me.TimeoutLabel.Name = "Label簡易タイマー_終了時刻"
        Me.TimeoutLabel.Size = New System.Drawing.Size(200, 20)
        Me.TimeoutLabel.TabIndex = 11
        Me.TimeoutLabel.Text = "時刻xx:xx:xxまでｶｳﾝﾄ"
        '
        'NumericUpDown簡易タイマー_終了分
        '
        Me.MaxEntriesInput.Location = New System.Drawing.Point(80, 56)
        Me.MaxEntriesInput.Maximum = New Decimal(New Integer() {60, 0, 0, 0})
        Me.MaxEntriesInput.Minimum = New Decimal(New Integer() {1, 0, 0, -2147483648})
        Me.MaxEntriesInput.Name = "NumericUpDown簡易タイマー_終了分"
        Me.MaxEntriesInput.Size = New System.Drawing.Size(40, 27)
        Me.MaxEntriesInput.TabIndex = 10
        Me.MaxEntriesInput.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.MaxEntriesInput.Value = New Decimal(New Integer() {30, 0, 0, 0})
        '
        'NumericUpDown簡易タイマー_終了時
        '
        Me.MinEntriesInput.Location = New System.Drawing.Point(16, 56)
        Me.MinEntriesInput.Maximum = New Decimal(New Integer() {24, 0, 0, 0})
        Me.MinEntriesInput.Minimum = New Decimal(New Integer() {1, 0, 0, -2147483648})
        Me.MinEntriesInput.Name = "NumericUpDown簡易タイマー_終了時"
        Me.MinEntriesInput.Size = New System.Drawing.Size(40, 27)
        Me.MinEntriesInput.TabIndex = 9
        Me.MinEntriesInput.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.MinEntriesInput.Value = New Decimal(New Integer() {20, 0, 0, 0})
        '
        'Label29
        '
        Me.MessageLabel.Font = New System.Drawing.Font("ＭＳ Ｐ明朝", 15.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.MessageLabel.Location = New System.Drawing.Point(120, 56)
        Me.MessageLabel.Name = "Label29"
        Me.MessageLabel.Size = New System.Drawing.Size(24, 24)
        Me.MessageLabel.TabIndex = 15
        Me.MessageLabel.Text = ":"
        Me.MessageLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label37
        '
        Me.DetailLabel.Font = New System.Drawing.Font("ＭＳ Ｐ明朝", 15.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.DetailLabel.Location = New System.Drawing.Point(56, 56)
        Me.DetailLabel.Name = "Label37"
        Me.DetailLabel.Size = New System.Drawing.Size(24, 24)
        Me.DetailLabel.TabIndex = 13
        Me.DetailLabel.Text = ":"
        Me.DetailLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Panel10
        '
        Me.FilterPanel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.FilterPanel.Controls.Add(Me.ThresholdInput)
        Me.FilterPanel.Controls.Add(Me.VerboseCheckBox)
        Me.FilterPanel.Controls.Add(Me.ErrorLabel)
        Me.FilterPanel.Controls.Add(Me.RetryCountInput)
        Me.FilterPanel.Controls.Add(Me.DelayInput)
        Me.FilterPanel.Controls.Add(Me.CaptionLabel2)
        Me.FilterPanel.Controls.Add(Me.NoteLabel)
        Me.FilterPanel.Location = New System.Drawing.Point(8, 40)
        Me.FilterPanel.Name = "Panel10"
        Me.FilterPanel.Size = New System.Drawing.Size(224, 144)
        Me.FilterPanel.TabIndex = 27
        '
        'NumericUpDown簡易タイマー_タイマー秒
        '
        Me.ThresholdInput.Increment = New Decimal(New Integer() {5, 0, 0, 0})
        Me.ThresholdInput.Location = New System.Drawing.Point(144, 56)
        Me.ThresholdInput.Maximum = New Decimal(New Integer() {60, 0, 0, 0})
        Me.ThresholdInput.Minimum = New Decimal(New Integer() {1, 0, 0, -2147483648})
        Me.ThresholdInput.Name = "NumericUpDown簡易タイマー_タイマー秒"
        Me.ThresholdInput.Size = New System.Drawing.Size(40, 27)
        Me.ThresholdInput.TabIndex = 14
        Me.ThresholdInput.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'CheckBox簡易タイマー_タイマー時間
        '
        Me.VerboseCheckBox.AutoSize = True
        Me.VerboseCheckBox.Checked = True
        Me.VerboseCheckBox.CheckState = System.Windows.Forms.CheckState.Checked
        Me.VerboseCheckBox.Location = New System.Drawing.Point(16, 16)
        Me.VerboseCheckBox.Name = "CheckBox簡易タイマー_タイマー時間"
        Me.VerboseCheckBox.Size = New System.Drawing.Size(115, 24)
        Me.VerboseCheckBox.TabIndex = 24
        Me.VerboseCheckBox.Text = "ﾀｲﾏｰ時間"
        Me.VerboseCheckBox.UseVisualStyleBackColor = True
        '
        'Label簡易タイマー_タイマー時間
        '
        Me.ErrorLabel.Location = New System.Drawing.Point(8, 104)
        Me.ErrorLabel.Name = "Label簡易タイマー_タイマー時間"
        Me.ErrorLabel.Size = New System.Drawing.Size(232, 20)
        Me.ErrorLabel.TabIndex = 11
        Me.ErrorLabel.Text = "xx時間xx分xx秒間ｶｳﾝﾄ"
        '
        'NumericUpDown簡易タイマー_タイマー分
        '
        Me.RetryCountInput.Location = New System.Drawing.Point(80, 56)
        Me.RetryCountInput.Maximum = New Decimal(New Integer() {60, 0, 0, 0})
        Me.RetryCountInput.Minimum = New Decimal(New Integer() {1, 0, 0, -2147483648})
        Me.RetryCountInput.Name = "NumericUpDown簡易タイマー_タイマー分"
        Me.RetryCountInput.Size = New System.Drawing.Size(40, 27)
        Me.RetryCountInput.TabIndex = 10
        Me.RetryCountInput.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.RetryCountInput.Value = New Decimal(New Integer() {5, 0, 0, 0})
        '
        'NumericUpDown簡易タイマー_タイマー時
        '
        Me.DelayInput.Location = New System.Drawing.Point(16, 56)
        Me.DelayInput.Maximum = New Decimal(New Integer() {24, 0, 0, 0})
        Me.DelayInput.Minimum = New Decimal(New Integer() {1, 0, 0, -2147483648})
        Me.DelayInput.Name = "NumericUpDown簡易タイマー_タイマー時"
        Me.DelayInput.Size = New System.Drawing.Size(40, 27)
        Me.DelayInput.TabIndex = 9
        Me.DelayInput.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label23
        '
        Me.CaptionLabel2.Font = New System.Drawing.Font("ＭＳ Ｐ明朝", 15.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.CaptionLabel2.Location = New System.Drawing.Point(120, 56)
        Me.CaptionLabel2.Name = "Label23"
        Me.CaptionLabel2.Size = New System.Drawing.Size(24, 24)
        Me.CaptionLabel2.TabIndex = 15
        Me.CaptionLabel2.Text = ":"
        Me.CaptionLabel2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label24
        '
        Me.NoteLabel.Font = New System.Drawing.Font("ＭＳ Ｐ明朝", 15.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.NoteLabel.Location = New System.Drawing.Point(56, 56)
        Me.NoteLabel.Name = "Label24"
        Me.NoteLabel.Size = New System.Drawing.Size(24, 24)
        Me.NoteLabel.TabIndex = 13
        Me.NoteLabel.Text = ":"
        Me.NoteLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'TabPage短時音楽
        '
        Me.AdvancedTab2.Controls.Add(Me.MainTabs)
        Me.AdvancedTab2.Controls.Add(Me.OkButton)
        Me.AdvancedTab2.Controls.Add(Me.ResetButton)
        Me.AdvancedTab2.Controls.Add(Me.CountLabel2)
        Me.AdvancedTab2.Controls.Add(Me.FilterTextBox)
        Me.AdvancedTab2.Controls.Add(Me.ErrorLabel2)
        Me.AdvancedTab2.Controls.Add(Me.LoggingCheckBox)
        Me.AdvancedTab2.Controls.Add(Me.NotifyCheckBox)
        Me.AdvancedTab2.Controls.Add(Me.BrowseButton2)
        Me.AdvancedTab2.Location = New System.Drawing.Point(4, 30)
        Me.AdvancedTab2.Name = "TabPage短時音楽"
        Me.AdvancedTab2.Padding = New System.Windows.Forms.Padding(3)
        Me.AdvancedTab2.Size = New System.Drawing.Size(648, 326)
        Me.AdvancedTab2.TabIndex = 1
        Me.AdvancedTab2.Text = "短時音楽"
        Me.AdvancedTab2.UseVisualStyleBackColor = True
        '
        'TabControl2
        '
        Me.MainTabs.Controls.Add(Me.AdvancedTab)
        Me.MainTabs.Controls.Add(Me.LoggingTab)
        Me.MainTabs.Location = New System.Drawing.Point(0, 40)
        Me.MainTabs.Name = "TabControl2"
        Me.MainTabs.SelectedIndex = 0
        Me.MainTabs.Size = New System.Drawing.Size(472, 152)
        Me.MainTabs.TabIndex = 40
        '
        'TabPage開始終了
        '
        Me.AdvancedTab.Controls.Add(Me.FilterPanel2)
        Me.AdvancedTab.Controls.Add(Me.ListPanel)
        Me.AdvancedTab.Location = New System.Drawing.Point(4, 30)
        Me.AdvancedTab.Name = "TabPage開始終了"
        Me.AdvancedTab.Padding = New System.Windows.Forms.Padding(3)
        Me.AdvancedTab.Size = New System.Drawing.Size(464, 118)
        Me.AdvancedTab.TabIndex = 0
        Me.AdvancedTab.Text = "開始終了時刻"
        Me.AdvancedTab.UseVisualStyleBackColor = True
        '
        'Panel5
        '
        Me.FilterPanel2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.FilterPanel2.Controls.Add(Me.QualityUpDown)
        Me.FilterPanel2.Controls.Add(Me.ReadOnlyCheckBox)
        Me.FilterPanel2.Controls.Add(Me.SuffixLabel)
        Me.FilterPanel2.Controls.Add(Me.ScaleUpDown)
        Me.FilterPanel2.Controls.Add(Me.OpacityUpDown)
        Me.FilterPanel2.Controls.Add(Me.PreviewLabel)
        Me.FilterPanel2.Controls.Add(Me.TotalLabel)
        Me.FilterPanel2.Location = New System.Drawing.Point(16, 8)
        Me.FilterPanel2.Name = "Panel5"
        Me.FilterPanel2.Size = New System.Drawing.Size(216, 106)
        Me.FilterPanel2.TabIndex = 19
        '
        'NumericUpDown短時音楽_開始秒
        '
        Me.QualityUpDown.Location = New System.Drawing.Point(120, 40)
        Me.QualityUpDown.Maximum = New Decimal(New Integer() {59, 0, 0, 0})
        Me.QualityUpDown.Minimum = New Decimal(New Integer() {1, 0, 0, -2147483648})
        Me.QualityUpDown.Name = "NumericUpDown短時音楽_開始秒"
        Me.QualityUpDown.Size = New System.Drawing.Size(40, 27)
        Me.QualityUpDown.TabIndex = 14
        Me.QualityUpDown.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'CheckBox短時音楽_開始時間
        '
        Me.ReadOnlyCheckBox.AutoSize = True
        Me.ReadOnlyCheckBox.Location = New System.Drawing.Point(8, 8)
        Me.ReadOnlyCheckBox.Name = "CheckBox短時音楽_開始時間"
        Me.ReadOnlyCheckBox.Size = New System.Drawing.Size(108, 24)
        Me.ReadOnlyCheckBox.TabIndex = 24
        Me.ReadOnlyCheckBox.Text = "開始時間"
        Me.ReadOnlyCheckBox.UseVisualStyleBackColor = True
        '
        'Label短時音楽_開始時間
        '
        Me.SuffixLabel.Location = New System.Drawing.Point(24, 72)
        Me.SuffixLabel.Name = "Label短時音楽_開始時間"
        Me.SuffixLabel.Size = New System.Drawing.Size(136, 20)
        Me.SuffixLabel.TabIndex = 11
        Me.SuffixLabel.Text = "時間"
        '
        'NumericUpDown短時音楽_開始分
        '
        Me.ScaleUpDown.Location = New System.Drawing.Point(72, 40)
        Me.ScaleUpDown.Maximum = New Decimal(New Integer() {59, 0, 0, 0})
        Me.ScaleUpDown.Minimum = New Decimal(New Integer() {1, 0, 0, -2147483648})
        Me.ScaleUpDown.Name = "NumericUpDown短時音楽_開始分"
        Me.ScaleUpDown.Size = New System.Drawing.Size(40, 27)
        Me.ScaleUpDown.TabIndex = 10
        Me.ScaleUpDown.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.ScaleUpDown.Value = New Decimal(New Integer() {1, 0, 0, -2147483648})
        '
        'NumericUpDown短時音楽_開始時
        '
        Me.OpacityUpDown.Location = New System.Drawing.Point(24, 40)
        Me.OpacityUpDown.Maximum = New Decimal(New Integer() {23, 0, 0, 0})
        Me.OpacityUpDown.Minimum = New Decimal(New Integer() {1, 0, 0, -2147483648})
        Me.OpacityUpDown.Name = "NumericUpDown短時音楽_開始時"
        Me.OpacityUpDown.Size = New System.Drawing.Size(40, 27)
        Me.OpacityUpDown.TabIndex = 9
        Me.OpacityUpDown.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.OpacityUpDown.Value = New Decimal(New Integer() {1, 0, 0, -2147483648})
        '
        'Label19
        '
        Me.PreviewLabel.Font = New System.Drawing.Font("ＭＳ Ｐ明朝", 15.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.PreviewLabel.Location = New System.Drawing.Point(104, 40)
        Me.PreviewLabel.Name = "Label19"
        Me.PreviewLabel.Size = New System.Drawing.Size(24, 24)
        Me.PreviewLabel.TabIndex = 15
        Me.PreviewLabel.Text = ":"
        Me.PreviewLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label7
        '
        Me.TotalLabel.Font = New System.Drawing.Font("ＭＳ Ｐ明朝", 15.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.TotalLabel.Location = New System.Drawing.Point(56, 40)
        Me.TotalLabel.Name = "Label7"
        Me.TotalLabel.Size = New System.Drawing.Size(24, 24)
        Me.TotalLabel.TabIndex = 13
        Me.TotalLabel.Text = ":"
        Me.TotalLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Panel6
        '
        Me.ListPanel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.ListPanel.Controls.Add(Me.ValidateCheckBox)
        Me.ListPanel.Controls.Add(Me.WindowUpDown)
        Me.ListPanel.Controls.Add(Me.PrefixLabel)
        Me.ListPanel.Controls.Add(Me.LimitUpDown)
        Me.ListPanel.Controls.Add(Me.ThresholdUpDown)
        Me.ListPanel.Controls.Add(Me.WidthLabel)
        Me.ListPanel.Controls.Add(Me.HeightLabel)
        Me.ListPanel.Location = New System.Drawing.Point(248, 8)
        Me.ListPanel.Name = "Panel6"
        Me.ListPanel.Size = New System.Drawing.Size(208, 104)
        Me.ListPanel.TabIndex = 20
        '
        'CheckBox短時音楽_終了時間
        '
        Me.ValidateCheckBox.AutoSize = True
        Me.ValidateCheckBox.Location = New System.Drawing.Point(8, 8)
        Me.ValidateCheckBox.Name = "CheckBox短時音楽_終了時間"
        Me.ValidateCheckBox.Size = New System.Drawing.Size(108, 24)
        Me.ValidateCheckBox.TabIndex = 25
        Me.ValidateCheckBox.Text = "終了時間"
        Me.ValidateCheckBox.UseVisualStyleBackColor = True
        '
        'NumericUpDown短時音楽_終了秒
        '
        Me.WindowUpDown.Location = New System.Drawing.Point(120, 40)
        Me.WindowUpDown.Maximum = New Decimal(New Integer() {59, 0, 0, 0})
        Me.WindowUpDown.Minimum = New Decimal(New Integer() {1, 0, 0, -2147483648})
        Me.WindowUpDown.Name = "NumericUpDown短時音楽_終了秒"
        Me.WindowUpDown.Size = New System.Drawing.Size(40, 27)
        Me.WindowUpDown.TabIndex = 14
        Me.WindowUpDown.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label短時音楽_終了時間
        '
        Me.PrefixLabel.Location = New System.Drawing.Point(24, 72)
        Me.PrefixLabel.Name = "Label短時音楽_終了時間"
        Me.PrefixLabel.Size = New System.Drawing.Size(136, 20)
        Me.PrefixLabel.TabIndex = 11
        Me.PrefixLabel.Text = "時間"
        '
        'NumericUpDown短時音楽_終了分
        '
        Me.LimitUpDown.Location = New System.Drawing.Point(72, 40)
        Me.LimitUpDown.Maximum = New Decimal(New Integer() {59, 0, 0, 0})
        Me.LimitUpDown.Minimum = New Decimal(New Integer() {1, 0, 0, -2147483648})
        Me.LimitUpDown.Name = "NumericUpDown短時音楽_終了分"
        Me.LimitUpDown.Size = New System.Drawing.Size(40, 27)
        Me.LimitUpDown.TabIndex = 10
        Me.LimitUpDown.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.LimitUpDown.Value = New Decimal(New Integer() {1, 0, 0, -2147483648})
        '
        'NumericUpDown短時音楽_終了時
        '
        Me.ThresholdUpDown.Location = New System.Drawing.Point(24, 40)
        Me.ThresholdUpDown.Maximum = New Decimal(New Integer() {23, 0, 0, 0})
        Me.ThresholdUpDown.Minimum = New Decimal(New Integer() {1, 0, 0, -2147483648})
        Me.ThresholdUpDown.Name = "NumericUpDown短時音楽_終了時"
        Me.ThresholdUpDown.Size = New System.Drawing.Size(40, 27)
        Me.ThresholdUpDown.TabIndex = 9
        Me.ThresholdUpDown.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.ThresholdUpDown.Value = New Decimal(New Integer() {1, 0, 0, -2147483648})
        '
        'Label20
        '
        Me.WidthLabel.Font = New System.Drawing.Font("ＭＳ Ｐ明朝", 15.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.WidthLabel.Location = New System.Drawing.Point(104, 40)
        Me.WidthLabel.Name = "Label20"
        Me.WidthLabel.Size = New System.Drawing.Size(24, 24)
        Me.WidthLabel.TabIndex = 15
        Me.WidthLabel.Text = ":"
        Me.WidthLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label11
        '
        Me.HeightLabel.Font = New System.Drawing.Font("ＭＳ Ｐ明朝", 15.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.HeightLabel.Location = New System.Drawing.Point(56, 40)
        Me.HeightLabel.Name = "Label11"
        Me.HeightLabel.Size = New System.Drawing.Size(24, 24)
        Me.HeightLabel.TabIndex = 13
        Me.HeightLabel.Text = ":"
        Me.HeightLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'TabPage演奏時間
        '
        Me.LoggingTab.Controls.Add(Me.DetailsPanel)
        Me.LoggingTab.Location = New System.Drawing.Point(4, 30)
        Me.LoggingTab.Name = "TabPage演奏時間"
        Me.LoggingTab.Padding = New System.Windows.Forms.Padding(3)
        Me.LoggingTab.Size = New System.Drawing.Size(464, 118)
        Me.LoggingTab.TabIndex = 1
        Me.LoggingTab.Text = "演奏時間"
        Me.LoggingTab.UseVisualStyleBackColor = True
        '
        'Panel7
        '
        Me.DetailsPanel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.DetailsPanel.Controls.Add(Me.PositionCheckBox)
        Me.DetailsPanel.Controls.Add(Me.WholeSongCheckBox)
        Me.DetailsPanel.Controls.Add(Me.ExtensionLabel)
        Me.DetailsPanel.Controls.Add(Me.MusicRepeatBox)
        Me.DetailsPanel.Controls.Add(Me.MusicRepeatCheckBox)
        Me.DetailsPanel.Controls.Add(Me.ServerLabel)
        Me.DetailsPanel.Controls.Add(Me.PortInput)
        Me.DetailsPanel.Controls.Add(Me.LocationLabel)
        Me.DetailsPanel.Controls.Add(Me.UserLabel)
        Me.DetailsPanel.Controls.Add(Me.TimeoutInput)
        Me.DetailsPanel.Controls.Add(Me.VersionLabel)
        Me.DetailsPanel.Controls.Add(Me.BufferUpDown)
        Me.DetailsPanel.Controls.Add(Me.RememberCheckBox)
        Me.DetailsPanel.Controls.Add(Me.TimeLabel)
        Me.DetailsPanel.Controls.Add(Me.TimeoutUpDown)
        Me.DetailsPanel.Controls.Add(Me.DateLabel)
        Me.DetailsPanel.Controls.Add(Me.MinimumLabel)
        Me.DetailsPanel.Controls.Add(Me.MaximumLabel)
        Me.DetailsPanel.Controls.Add(Me.WarningLabel)
        Me.DetailsPanel.Location = New System.Drawing.Point(8, 4)
        Me.DetailsPanel.Name = "Panel7"
        Me.DetailsPanel.Size = New System.Drawing.Size(448, 116)
        Me.DetailsPanel.TabIndex = 21
        '
        'CheckBox短時音楽_位置指定
        '
        Me.PositionCheckBox.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.PositionCheckBox.Location = New System.Drawing.Point(264, 8)
        Me.PositionCheckBox.Name = "CheckBox短時音楽_位置指定"
        Me.PositionCheckBox.Size = New System.Drawing.Size(200, 24)
        Me.PositionCheckBox.TabIndex = 47
        Me.PositionCheckBox.Text = "位置指定 000～999秒"
        Me.PositionCheckBox.UseVisualStyleBackColor = True
        '
        'CheckBox短時音楽_一曲全部
        '
        Me.WholeSongCheckBox.Checked = True
        Me.WholeSongCheckBox.CheckState = System.Windows.Forms.CheckState.Checked
        Me.WholeSongCheckBox.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.WholeSongCheckBox.Location = New System.Drawing.Point(168, 8)
        Me.WholeSongCheckBox.Name = "CheckBox短時音楽_一曲全部"
        Me.WholeSongCheckBox.Size = New System.Drawing.Size(96, 24)
        Me.WholeSongCheckBox.TabIndex = 48
        Me.WholeSongCheckBox.Text = "一曲全部"
        Me.WholeSongCheckBox.UseVisualStyleBackColor = True
        '
        'Label13
        '
        Me.ExtensionLabel.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ExtensionLabel.Location = New System.Drawing.Point(232, 64)
        Me.ExtensionLabel.Name = "Label13"
        Me.ExtensionLabel.Size = New System.Drawing.Size(23, 28)
        Me.ExtensionLabel.TabIndex = 46
        Me.ExtensionLabel.Text = "回"
        Me.ExtensionLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'NumericUpDown短時音楽_繰り返し
        '
        Me.MusicRepeatBox.Location = New System.Drawing.Point(176, 64)
        Me.MusicRepeatBox.Maximum = New Decimal(New Integer() {999, 0, 0, 0})
        Me.MusicRepeatBox.Name = "NumericUpDown短時音楽_繰り返し"
        Me.MusicRepeatBox.Size = New System.Drawing.Size(56, 27)
        Me.MusicRepeatBox.TabIndex = 44
        Me.MusicRepeatBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'CheckBox短時音楽_繰り返し
        '
        Me.MusicRepeatCheckBox.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.MusicRepeatCheckBox.Location = New System.Drawing.Point(168, 40)
        Me.MusicRepeatCheckBox.Name = "CheckBox短時音楽_繰り返し"
        Me.MusicRepeatCheckBox.Size = New System.Drawing.Size(88, 24)
        Me.MusicRepeatCheckBox.TabIndex = 45
        Me.MusicRepeatCheckBox.Text = "繰り返し"
        Me.MusicRepeatCheckBox.UseVisualStyleBackColor = True
        '
        'Label10
        '
        Me.ServerLabel.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ServerLabel.Location = New System.Drawing.Point(416, 72)
        Me.ServerLabel.Name = "Label10"
        Me.ServerLabel.Size = New System.Drawing.Size(23, 28)
        Me.ServerLabel.TabIndex = 43
        Me.ServerLabel.Text = "秒"
        Me.ServerLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'NumericUpDown短時音楽_終了位置
        '
        Me.PortInput.Increment = New Decimal(New Integer() {5, 0, 0, 0})
        Me.PortInput.Location = New System.Drawing.Point(352, 72)
        Me.PortInput.Maximum = New Decimal(New Integer() {999, 0, 0, 0})
        Me.PortInput.Name = "NumericUpDown短時音楽_終了位置"
        Me.PortInput.Size = New System.Drawing.Size(64, 27)
        Me.PortInput.TabIndex = 41
        Me.PortInput.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label12
        '
        Me.LocationLabel.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LocationLabel.Location = New System.Drawing.Point(280, 72)
        Me.LocationLabel.Name = "Label12"
        Me.LocationLabel.Size = New System.Drawing.Size(72, 24)
        Me.LocationLabel.TabIndex = 42
        Me.LocationLabel.Text = "終了位置"
        Me.LocationLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label8
        '
        Me.UserLabel.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.UserLabel.Location = New System.Drawing.Point(416, 40)
        Me.UserLabel.Name = "Label8"
        Me.UserLabel.Size = New System.Drawing.Size(23, 28)
        Me.UserLabel.TabIndex = 40
        Me.UserLabel.Text = "秒"
        Me.UserLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'NumericUpDown短時音楽_開始位置
        '
        Me.TimeoutInput.Increment = New Decimal(New Integer() {5, 0, 0, 0})
        Me.TimeoutInput.Location = New System.Drawing.Point(352, 40)
        Me.TimeoutInput.Maximum = New Decimal(New Integer() {999, 0, 0, 0})
        Me.TimeoutInput.Name = "NumericUpDown短時音楽_開始位置"
        Me.TimeoutInput.Size = New System.Drawing.Size(64, 27)
        Me.TimeoutInput.TabIndex = 27
        Me.TimeoutInput.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label6
        '
        Me.VersionLabel.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.VersionLabel.Location = New System.Drawing.Point(280, 40)
        Me.VersionLabel.Name = "Label6"
        Me.VersionLabel.Size = New System.Drawing.Size(72, 24)
        Me.VersionLabel.TabIndex = 28
        Me.VersionLabel.Text = "開始位置"
        Me.VersionLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'NumericUpDown短時音楽_補正
        '
        Me.BufferUpDown.Location = New System.Drawing.Point(64, 64)
        Me.BufferUpDown.Maximum = New Decimal(New Integer() {9, 0, 0, 0})
        Me.BufferUpDown.Minimum = New Decimal(New Integer() {9, 0, 0, -2147483648})
        Me.BufferUpDown.Name = "NumericUpDown短時音楽_補正"
        Me.BufferUpDown.Size = New System.Drawing.Size(64, 27)
        Me.BufferUpDown.TabIndex = 10
        Me.BufferUpDown.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.BufferUpDown.Value = New Decimal(New Integer() {1, 0, 0, -2147483648})
        '
        'CheckBox短時音楽_補正
        '
        Me.RememberCheckBox.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.RememberCheckBox.Location = New System.Drawing.Point(8, 64)
        Me.RememberCheckBox.Name = "CheckBox短時音楽_補正"
        Me.RememberCheckBox.Size = New System.Drawing.Size(74, 24)
        Me.RememberCheckBox.TabIndex = 26
        Me.RememberCheckBox.Text = "補正"
        Me.RememberCheckBox.UseVisualStyleBackColor = True
        '
        'Label9
        '
        Me.TimeLabel.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.TimeLabel.Location = New System.Drawing.Point(128, 64)
        Me.TimeLabel.Name = "Label9"
        Me.TimeLabel.Size = New System.Drawing.Size(24, 24)
        Me.TimeLabel.TabIndex = 24
        Me.TimeLabel.Text = "秒"
        Me.TimeLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'NumericUpDown短時音楽_演奏秒
        '
        Me.TimeoutUpDown.Increment = New Decimal(New Integer() {5, 0, 0, 0})
        Me.TimeoutUpDown.Location = New System.Drawing.Point(64, 8)
        Me.TimeoutUpDown.Maximum = New Decimal(New Integer() {120, 0, 0, 0})
        Me.TimeoutUpDown.Name = "NumericUpDown短時音楽_演奏秒"
        Me.TimeoutUpDown.Size = New System.Drawing.Size(64, 27)
        Me.TimeoutUpDown.TabIndex = 9
        Me.TimeoutUpDown.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.TimeoutUpDown.Value = New Decimal(New Integer() {5, 0, 0, 0})
        '
        'Label15
        '
        Me.DateLabel.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.DateLabel.Location = New System.Drawing.Point(128, 8)
        Me.DateLabel.Name = "Label15"
        Me.DateLabel.Size = New System.Drawing.Size(24, 24)
        Me.DateLabel.TabIndex = 13
        Me.DateLabel.Text = "秒"
        Me.DateLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label16
        '
        Me.MinimumLabel.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.MinimumLabel.Location = New System.Drawing.Point(24, 8)
        Me.MinimumLabel.Name = "Label16"
        Me.MinimumLabel.Size = New System.Drawing.Size(64, 24)
        Me.MinimumLabel.TabIndex = 12
        Me.MinimumLabel.Text = "演奏"
        Me.MinimumLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label短時音楽_演奏秒
        '
        Me.MaximumLabel.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.MaximumLabel.Location = New System.Drawing.Point(24, 40)
        Me.MaximumLabel.Name = "Label短時音楽_演奏秒"
        Me.MaximumLabel.Size = New System.Drawing.Size(136, 20)
        Me.MaximumLabel.TabIndex = 11
        Me.MaximumLabel.Text = "時間"
        '
        'Label短時音楽_補正
        '
        Me.WarningLabel.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.WarningLabel.Location = New System.Drawing.Point(24, 96)
        Me.WarningLabel.Name = "Label短時音楽_補正"
        Me.WarningLabel.Size = New System.Drawing.Size(136, 20)
        Me.WarningLabel.TabIndex = 8
        Me.WarningLabel.Text = "補正"
        '
        'Button_説明書_短時音楽
        '
        Me.OkButton.Location = New System.Drawing.Point(480, 96)
        Me.OkButton.Name = "Button_説明書_短時音楽"
        Me.OkButton.Size = New System.Drawing.Size(104, 32)
        Me.OkButton.TabIndex = 39
        Me.OkButton.Text = "説明書"
        Me.OkButton.UseVisualStyleBackColor = True
        '
        'Button短時音楽記憶
        '
        Me.ResetButton.Enabled = False
        Me.ResetButton.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ResetButton.Location = New System.Drawing.Point(592, 40)
        Me.ResetButton.Name = "Button短時音楽記憶"
        Me.ResetButton.Size = New System.Drawing.Size(47, 47)
        Me.ResetButton.TabIndex = 37
        Me.ResetButton.Text = "記憶"
        Me.ResetButton.UseVisualStyleBackColor = True
        '
        'Label短時音楽_実行FullString
        '
        Me.CountLabel2.AutoEllipsis = True
        Me.CountLabel2.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.CountLabel2.Location = New System.Drawing.Point(8, 240)
        Me.CountLabel2.Name = "Label短時音楽_実行FullString"
        Me.CountLabel2.Size = New System.Drawing.Size(632, 72)
        Me.CountLabel2.TabIndex = 23
        Me.CountLabel2.Text = "フルパス"
        '
        'TextBox短時音楽Option
        '
        Me.FilterTextBox.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FilterTextBox.Location = New System.Drawing.Point(8, 192)
        Me.FilterTextBox.Multiline = True
        Me.FilterTextBox.Name = "TextBox短時音楽Option"
        Me.FilterTextBox.Size = New System.Drawing.Size(632, 40)
        Me.FilterTextBox.TabIndex = 22
        '
        'Label短時音楽FileName
        '
        Me.ErrorLabel2.AutoSize = True
        Me.ErrorLabel2.Location = New System.Drawing.Point(16, 16)
        Me.ErrorLabel2.Name = "Label短時音楽FileName"
        Me.ErrorLabel2.Size = New System.Drawing.Size(89, 20)
        Me.ErrorLabel2.TabIndex = 17
        Me.ErrorLabel2.Text = "短時音楽"
        '
        'CheckBox短時音楽_ファイルなし
        '
        Me.LoggingCheckBox.AutoSize = True
        Me.LoggingCheckBox.Location = New System.Drawing.Point(480, 160)
        Me.LoggingCheckBox.Name = "CheckBox短時音楽_ファイルなし"
        Me.LoggingCheckBox.Size = New System.Drawing.Size(115, 24)
        Me.LoggingCheckBox.TabIndex = 16
        Me.LoggingCheckBox.Text = "ファイルなし"
        Me.LoggingCheckBox.UseVisualStyleBackColor = True
        '
        'CheckBox短時音楽_コマンドなし
        '
        Me.NotifyCheckBox.AutoSize = True
        Me.NotifyCheckBox.Location = New System.Drawing.Point(480, 136)
        Me.NotifyCheckBox.Name = "CheckBox短時音楽_コマンドなし"
        Me.NotifyCheckBox.Size = New System.Drawing.Size(117, 24)
        Me.NotifyCheckBox.TabIndex = 15
        Me.NotifyCheckBox.Text = "コマンドなし"
        Me.NotifyCheckBox.UseVisualStyleBackColor = True
        '
        'Button短時音楽実行
        '
        Me.BrowseButton2.Location = New System.Drawing.Point(480, 40)
        Me.BrowseButton2.Name = "Button短時音楽実行"
        Me.BrowseButton2.Size = New System.Drawing.Size(104, 48)
        Me.BrowseButton2.TabIndex = 14
        Me.BrowseButton2.Text = "　　　実行"
        Me.BrowseButton2.UseVisualStyleBackColor = True
        '
        'TabPage短時動画
        '
        Me.NetworkTab.Controls.Add(Me.HelpButton)
        Me.NetworkTab.Controls.Add(Me.ClearButton)
        Me.NetworkTab.Controls.Add(Me.EnableCacheCheckBox)
        Me.NetworkTab.Controls.Add(Me.EnableLoggingCheckBox)
        Me.NetworkTab.Controls.Add(Me.CacheSizeLabel)
        Me.NetworkTab.Controls.Add(Me.SearchTextBox2)
        Me.NetworkTab.Controls.Add(Me.SidebarPanel)
        Me.NetworkTab.Controls.Add(Me.ContentPanel)
        Me.NetworkTab.Controls.Add(Me.RefreshButton)
        Me.NetworkTab.Controls.Add(Me.EmailLabel)
        Me.NetworkTab.Location = New System.Drawing.Point(4, 30)
        Me.NetworkTab.Name = "TabPage短時動画"
        Me.NetworkTab.Size = New System.Drawing.Size(648, 326)
        Me.NetworkTab.TabIndex = 2
        Me.NetworkTab.Text = "短時動画"
        Me.NetworkTab.UseVisualStyleBackColor = True
        '
        'Button_説明書_短時動画
        '
        Me.HelpButton.Location = New System.Drawing.Point(472, 96)
        Me.HelpButton.Name = "Button_説明書_短時動画"
        Me.HelpButton.Size = New System.Drawing.Size(104, 32)
        Me.HelpButton.TabIndex = 39
        Me.HelpButton.Text = "説明書"
        Me.HelpButton.UseVisualStyleBackColor = True
        '
        'Button短時動画記憶
        '
        Me.ClearButton.Enabled = False
        Me.ClearButton.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ClearButton.Location = New System.Drawing.Point(584, 40)
        Me.ClearButton.Name = "Button短時動画記憶"
        Me.ClearButton.Size = New System.Drawing.Size(55, 47)
        Me.ClearButton.TabIndex = 37
        Me.ClearButton.Text = "記憶"
        Me.ClearButton.UseVisualStyleBackColor = True
        '
        'CheckBox短時動画_ファイルなし
        '
        Me.EnableCacheCheckBox.AutoSize = True
        Me.EnableCacheCheckBox.Location = New System.Drawing.Point(472, 160)
        Me.EnableCacheCheckBox.Name = "CheckBox短時動画_ファイルなし"
        Me.EnableCacheCheckBox.Size = New System.Drawing.Size(115, 24)
        Me.EnableCacheCheckBox.TabIndex = 34
        Me.EnableCacheCheckBox.Text = "ファイルなし"
        Me.EnableCacheCheckBox.UseVisualStyleBackColor = True
        '
        'CheckBox短時動画_コマンドなし
        '
        Me.EnableLoggingCheckBox.AutoSize = True
        Me.EnableLoggingCheckBox.Location = New System.Drawing.Point(472, 136)
        Me.EnableLoggingCheckBox.Name = "CheckBox短時動画_コマンドなし"
        Me.EnableLoggingCheckBox.Size = New System.Drawing.Size(117, 24)
        Me.EnableLoggingCheckBox.TabIndex = 33
        Me.EnableLoggingCheckBox.Text = "コマンドなし"
        Me.EnableLoggingCheckBox.UseVisualStyleBackColor = True
        '
        'Label短時動画_実行FullString
        '
        Me.CacheSizeLabel.AutoEllipsis = True
        Me.CacheSizeLabel.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.CacheSizeLabel.Location = New System.Drawing.Point(8, 240)
        Me.CacheSizeLabel.Name = "Label短時動画_実行FullString"
        Me.CacheSizeLabel.Size = New System.Drawing.Size(632, 72)
        Me.CacheSizeLabel.TabIndex = 32
        Me.CacheSizeLabel.Text = "フルパス"
        '
        'TextBox短時動画Option
        '
        Me.SearchTextBox2.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.SearchTextBox2.Location = New System.Drawing.Point(8, 192)
        Me.SearchTextBox2.Multiline = True
        Me.SearchTextBox2.Name = "TextBox短時動画Option"
        Me.SearchTextBox2.Size = New System.Drawing.Size(632, 40)
        Me.SearchTextBox2.TabIndex = 31
        '
        'Panel9
        '
        Me.SidebarPanel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.SidebarPanel.Controls.Add(Me.VideoSecondsLabel)
        Me.SidebarPanel.Controls.Add(Me.SecondLabel)
        Me.SidebarPanel.Controls.Add(Me.PhoneLabel)
        Me.SidebarPanel.Controls.Add(Me.AddressLabel)
        Me.SidebarPanel.Controls.Add(Me.StartSecondLabel)
        Me.SidebarPanel.Controls.Add(Me.ShortVideoStartSecondsUpDown)
        Me.SidebarPanel.Controls.Add(Me.NameLabel)
        Me.SidebarPanel.Controls.Add(Me.HeaderLabel)
        Me.SidebarPanel.Controls.Add(Me.OffsetLabel)
        Me.SidebarPanel.Controls.Add(Me.ColumnCountInput)
        Me.SidebarPanel.Controls.Add(Me.LimitLabel)
        Me.SidebarPanel.Controls.Add(Me.RowCountInput)
        Me.SidebarPanel.Controls.Add(Me.PageSizeInput)
        Me.SidebarPanel.Location = New System.Drawing.Point(8, 40)
        Me.SidebarPanel.Name = "Panel9"
        Me.SidebarPanel.Size = New System.Drawing.Size(192, 152)
        Me.SidebarPanel.TabIndex = 30
        '
        'Label動画秒
        '
        Me.VideoSecondsLabel.AutoSize = True
        Me.VideoSecondsLabel.Font = New System.Drawing.Font("ＭＳ Ｐ明朝", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.VideoSecondsLabel.Location = New System.Drawing.Point(8, 136)
        Me.VideoSecondsLabel.Name = "Label動画秒"
        Me.VideoSecondsLabel.Size = New System.Drawing.Size(107, 14)
        Me.VideoSecondsLabel.TabIndex = 26
        Me.VideoSecondsLabel.Text = "0:00:00～1:00:00"
        '
        'Label14
        '
        Me.SecondLabel.Location = New System.Drawing.Point(8, 8)
        Me.SecondLabel.Name = "Label14"
        Me.SecondLabel.Size = New System.Drawing.Size(69, 24)
        Me.SecondLabel.TabIndex = 23
        Me.SecondLabel.Text = "開始秒"
        Me.SecondLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label17
        '
        Me.PhoneLabel.Location = New System.Drawing.Point(8, 40)
        Me.PhoneLabel.Name = "Label17"
        Me.PhoneLabel.Size = New System.Drawing.Size(69, 24)
        Me.PhoneLabel.TabIndex = 2
        Me.PhoneLabel.Text = "再生秒"
        Me.PhoneLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label18
        '
        Me.AddressLabel.Location = New System.Drawing.Point(9, 73)
        Me.AddressLabel.Name = "Label18"
        Me.AddressLabel.Size = New System.Drawing.Size(69, 23)
        Me.AddressLabel.TabIndex = 3
        Me.AddressLabel.Text = "透明度"
        Me.AddressLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label22
        '
        Me.StartSecondLabel.Location = New System.Drawing.Point(151, 7)
        Me.StartSecondLabel.Name = "Label22"
        Me.StartSecondLabel.Size = New System.Drawing.Size(29, 24)
        Me.StartSecondLabel.TabIndex = 24
        Me.StartSecondLabel.Text = "秒"
        Me.StartSecondLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'NumericUpDown短時動画_開始秒
        '
        Me.ShortVideoStartSecondsUpDown.Increment = New Decimal(New Integer() {5, 0, 0, 0})
        Me.ShortVideoStartSecondsUpDown.Location = New System.Drawing.Point(79, 7)
        Me.ShortVideoStartSecondsUpDown.Maximum = New Decimal(New Integer() {7200, 0, 0, 0})
        Me.ShortVideoStartSecondsUpDown.Name = "NumericUpDown短時動画_開始秒"
        Me.ShortVideoStartSecondsUpDown.Size = New System.Drawing.Size(64, 27)
        Me.ShortVideoStartSecondsUpDown.TabIndex = 25
        Me.ShortVideoStartSecondsUpDown.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.ShortVideoStartSecondsUpDown.Value = New Decimal(New Integer() {5, 0, 0, 0})
        '
        'Label21
        '
        Me.NameLabel.Location = New System.Drawing.Point(8, 104)
        Me.NameLabel.Name = "Label21"
        Me.NameLabel.Size = New System.Drawing.Size(58, 24)
        Me.NameLabel.TabIndex = 4
        Me.NameLabel.Text = "大きさ"
        Me.NameLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label26
        '
        Me.HeaderLabel.Location = New System.Drawing.Point(152, 40)
        Me.HeaderLabel.Name = "Label26"
        Me.HeaderLabel.Size = New System.Drawing.Size(29, 24)
        Me.HeaderLabel.TabIndex = 9
        Me.HeaderLabel.Text = "秒"
        Me.HeaderLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label25
        '
        Me.OffsetLabel.Location = New System.Drawing.Point(153, 73)
        Me.OffsetLabel.Name = "Label25"
        Me.OffsetLabel.Size = New System.Drawing.Size(29, 23)
        Me.OffsetLabel.TabIndex = 10
        Me.OffsetLabel.Text = "％"
        Me.OffsetLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'NumericUpDown短時動画_大きさ
        '
        Me.ColumnCountInput.Increment = New Decimal(New Integer() {5, 0, 0, 0})
        Me.ColumnCountInput.Location = New System.Drawing.Point(80, 104)
        Me.ColumnCountInput.Name = "NumericUpDown短時動画_大きさ"
        Me.ColumnCountInput.Size = New System.Drawing.Size(64, 27)
        Me.ColumnCountInput.TabIndex = 22
        Me.ColumnCountInput.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.ColumnCountInput.Value = New Decimal(New Integer() {35, 0, 0, 0})
        '
        'Label30
        '
        Me.LimitLabel.Location = New System.Drawing.Point(152, 104)
        Me.LimitLabel.Name = "Label30"
        Me.LimitLabel.Size = New System.Drawing.Size(29, 24)
        Me.LimitLabel.TabIndex = 11
        Me.LimitLabel.Text = "％"
        Me.LimitLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'NumericUpDown短時動画_透明度
        '
        Me.RowCountInput.Increment = New Decimal(New Integer() {5, 0, 0, 0})
        Me.RowCountInput.Location = New System.Drawing.Point(80, 72)
        Me.RowCountInput.Name = "NumericUpDown短時動画_透明度"
        Me.RowCountInput.Size = New System.Drawing.Size(64, 27)
        Me.RowCountInput.TabIndex = 21
        Me.RowCountInput.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.RowCountInput.Value = New Decimal(New Integer() {80, 0, 0, 0})
        '
        'NumericUpDown短時動画_再生秒
        '
        Me.PageSizeInput.Increment = New Decimal(New Integer() {5, 0, 0, 0})
        Me.PageSizeInput.Location = New System.Drawing.Point(80, 40)
        Me.PageSizeInput.Maximum = New Decimal(New Integer() {600, 0, 0, 0})
        Me.PageSizeInput.Name = "NumericUpDown短時動画_再生秒"
        Me.PageSizeInput.Size = New System.Drawing.Size(64, 27)
        Me.PageSizeInput.TabIndex = 20
        Me.PageSizeInput.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.PageSizeInput.Value = New Decimal(New Integer() {5, 0, 0, 0})
        '
        'Panel8
        '
        Me.ContentPanel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.ContentPanel.Controls.Add(Me.CompressPagesCheckBox)
        Me.ContentPanel.Controls.Add(Me.ShowDatesCheckBox)
        Me.ContentPanel.Controls.Add(Me.ShowThumbnailsCheckBox)
        Me.ContentPanel.Controls.Add(Me.ShowTitlesCheckBox)
        Me.ContentPanel.Controls.Add(Me.PreviewImage)
        Me.ContentPanel.Controls.Add(Me.FooterLabel2)
        Me.ContentPanel.Location = New System.Drawing.Point(208, 40)
        Me.ContentPanel.Name = "Panel8"
        Me.ContentPanel.Size = New System.Drawing.Size(256, 152)
        Me.ContentPanel.TabIndex = 29
        '
        'CheckBox短時動画_粗く
        '
        Me.CompressPagesCheckBox.AutoSize = True
        Me.CompressPagesCheckBox.Checked = True
        Me.CompressPagesCheckBox.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CompressPagesCheckBox.Location = New System.Drawing.Point(144, 80)
        Me.CompressPagesCheckBox.Name = "CheckBox短時動画_粗く"
        Me.CompressPagesCheckBox.Size = New System.Drawing.Size(58, 24)
        Me.CompressPagesCheckBox.TabIndex = 27
        Me.CompressPagesCheckBox.Text = "粗く"
        Me.CompressPagesCheckBox.UseVisualStyleBackColor = True
        '
        'CheckBox短時動画_全体
        '
        Me.ShowDatesCheckBox.AutoSize = True
        Me.ShowDatesCheckBox.Location = New System.Drawing.Point(144, 16)
        Me.ShowDatesCheckBox.Name = "CheckBox短時動画_全体"
        Me.ShowDatesCheckBox.Size = New System.Drawing.Size(114, 24)
        Me.ShowDatesCheckBox.TabIndex = 23
        Me.ShowDatesCheckBox.Text = "ﾀｽｸﾊﾞｰ含"
        Me.ShowDatesCheckBox.UseVisualStyleBackColor = True
        '
        'CheckBox短時動画_ミュート
        '
        Me.ShowThumbnailsCheckBox.AutoSize = True
        Me.ShowThumbnailsCheckBox.Location = New System.Drawing.Point(144, 112)
        Me.ShowThumbnailsCheckBox.Name = "CheckBox短時動画_ミュート"
        Me.ShowThumbnailsCheckBox.Size = New System.Drawing.Size(83, 24)
        Me.ShowThumbnailsCheckBox.TabIndex = 25
        Me.ShowThumbnailsCheckBox.Text = "ミュート"
        Me.ShowThumbnailsCheckBox.UseVisualStyleBackColor = True
        '
        'CheckBox短時動画_元型サイズ
        '
        Me.ShowTitlesCheckBox.AutoSize = True
        Me.ShowTitlesCheckBox.Location = New System.Drawing.Point(144, 48)
        Me.ShowTitlesCheckBox.Name = "CheckBox短時動画_元型サイズ"
        Me.ShowTitlesCheckBox.Size = New System.Drawing.Size(114, 24)
        Me.ShowTitlesCheckBox.TabIndex = 24
        Me.ShowTitlesCheckBox.Text = "元型サイズ"
        Me.ShowTitlesCheckBox.UseVisualStyleBackColor = True
        '
        'PictureBox短時動画位置
        '
        Me.PreviewImage.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.PreviewImage.Location = New System.Drawing.Point(8, 8)
        Me.PreviewImage.Name = "PictureBox短時動画位置"
        Me.PreviewImage.Size = New System.Drawing.Size(128, 80)
        Me.PreviewImage.TabIndex = 26
        Me.PreviewImage.TabStop = False
        '
        'Label短時動画_座標
        '
        Me.FooterLabel2.AutoSize = True
        Me.FooterLabel2.Location = New System.Drawing.Point(8, 104)
        Me.FooterLabel2.Name = "Label短時動画_座標"
        Me.FooterLabel2.Size = New System.Drawing.Size(42, 20)
        Me.FooterLabel2.TabIndex = 5
        Me.FooterLabel2.Text = "ｘ、ｙ"
        '
        'Button短時動画実行
        '
        Me.RefreshButton.Location = New System.Drawing.Point(472, 40)
        Me.RefreshButton.Name = "Button短時動画実行"
        Me.RefreshButton.Size = New System.Drawing.Size(104, 48)
        Me.RefreshButton.TabIndex = 27
        Me.RefreshButton.Text = "　　　実行"
        Me.RefreshButton.UseVisualStyleBackColor = True
        '
        'Label短時動画FileName
        '
        Me.EmailLabel.AutoSize = True
        Me.EmailLabel.Location = New System.Drawing.Point(16, 16)
        Me.EmailLabel.Name = "Label短時動画FileName"
        Me.EmailLabel.Size = New System.Drawing.Size(89, 20)
        Me.EmailLabel.TabIndex = 12
        Me.EmailLabel.Text = "短時動画"
        '
        'TabPage短時間タイマー
        '
        Me.GeneralTab2.Controls.Add(Me.CloseButton)
        Me.GeneralTab2.Controls.Add(Me.ExportButton)
        Me.GeneralTab2.Controls.Add(Me.UnitLabel)
        Me.GeneralTab2.Controls.Add(Me.ShowHiddenCheckBox)
        Me.GeneralTab2.Controls.Add(Me.CompressCheckBox)
        Me.GeneralTab2.Controls.Add(Me.CancelButton2)
        Me.GeneralTab2.Controls.Add(Me.SearchTextBox)
        Me.GeneralTab2.Controls.Add(Me.GroupPanel)
        Me.GeneralTab2.Controls.Add(Me.MainPanel)
        Me.GeneralTab2.Controls.Add(Me.OptionsPanel)
        Me.GeneralTab2.Controls.Add(Me.HeaderLabel2)
        Me.GeneralTab2.Location = New System.Drawing.Point(4, 30)
        Me.GeneralTab2.Name = "TabPage短時間タイマー"
        Me.GeneralTab2.Padding = New System.Windows.Forms.Padding(3)
        Me.GeneralTab2.Size = New System.Drawing.Size(648, 326)
        Me.GeneralTab2.TabIndex = 0
        Me.GeneralTab2.Text = "短時間ﾀｲﾏｰ"
        Me.GeneralTab2.UseVisualStyleBackColor = True
        '
        'Button_説明書_短時タイマー
        '
        Me.CloseButton.Location = New System.Drawing.Point(472, 96)
        Me.CloseButton.Name = "Button_説明書_短時タイマー"
        Me.CloseButton.Size = New System.Drawing.Size(104, 32)
        Me.CloseButton.TabIndex = 39
        Me.CloseButton.Text = "説明書"
        Me.CloseButton.UseVisualStyleBackColor = True
        '
        'Button短時間タイマー記憶
        '
        Me.ExportButton.Enabled = False
        Me.ExportButton.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ExportButton.Location = New System.Drawing.Point(584, 40)
        Me.ExportButton.Name = "Button短時間タイマー記憶"
        Me.ExportButton.Size = New System.Drawing.Size(55, 48)
        Me.ExportButton.TabIndex = 37
        Me.ExportButton.Text = "記憶"
        Me.ExportButton.UseVisualStyleBackColor = True
        '
        'Label短時間タイマ_実行FullString
        '
        Me.UnitLabel.AutoEllipsis = True
        Me.UnitLabel.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.UnitLabel.Location = New System.Drawing.Point(8, 240)
        Me.UnitLabel.Name = "Label短時間タイマ_実行FullString"
        Me.UnitLabel.Size = New System.Drawing.Size(632, 72)
        Me.UnitLabel.TabIndex = 14
        Me.UnitLabel.Text = "フルパス"
        '
        'CheckBox短時間タイマ_ファイルなし
        '
        Me.ShowHiddenCheckBox.AutoSize = True
        Me.ShowHiddenCheckBox.Location = New System.Drawing.Point(472, 160)
        Me.ShowHiddenCheckBox.Name = "CheckBox短時間タイマ_ファイルなし"
        Me.ShowHiddenCheckBox.Size = New System.Drawing.Size(115, 24)
        Me.ShowHiddenCheckBox.TabIndex = 13
        Me.ShowHiddenCheckBox.Text = "ファイルなし"
        Me.ShowHiddenCheckBox.UseVisualStyleBackColor = True
        '
        'CheckBox短時間タイマ_コマンドなし
        '
        Me.CompressCheckBox.AutoSize = True
        Me.CompressCheckBox.Location = New System.Drawing.Point(472, 136)
        Me.CompressCheckBox.Name = "CheckBox短時間タイマ_コマンドなし"
        Me.CompressCheckBox.Size = New System.Drawing.Size(117, 24)
        Me.CompressCheckBox.TabIndex = 12
        Me.CompressCheckBox.Text = "コマンドなし"
        Me.CompressCheckBox.UseVisualStyleBackColor = True
        '
        'Button短時間タイマー実行
        '
        Me.CancelButton2.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.CancelButton2.Location = New System.Drawing.Point(472, 40)
        Me.CancelButton2.Name = "Button短時間タイマー実行"
        Me.CancelButton2.Size = New System.Drawing.Size(104, 48)
        Me.CancelButton2.TabIndex = 10
        Me.CancelButton2.Text = "　　　実行"
        Me.CancelButton2.UseVisualStyleBackColor = False
        '
        'TextBox短時間タイマーOption
        '
        Me.SearchTextBox.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.SearchTextBox.Location = New System.Drawing.Point(8, 192)
        Me.SearchTextBox.Multiline = True
        Me.SearchTextBox.Name = "TextBox短時間タイマーOption"
        Me.SearchTextBox.Size = New System.Drawing.Size(632, 40)
        Me.SearchTextBox.TabIndex = 9
        '
        'Panel3
        '
        Me.GroupPanel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.GroupPanel.Controls.Add(Me.CaptionLabel)
        Me.GroupPanel.Controls.Add(Me.DescriptionLabel)
        Me.GroupPanel.Controls.Add(Me.HintLabel)
        Me.GroupPanel.Controls.Add(Me.DelayUpDown)
        Me.GroupPanel.Controls.Add(Me.RetryUpDown)
        Me.GroupPanel.Controls.Add(Me.ValueLabel)
        Me.GroupPanel.Location = New System.Drawing.Point(304, 40)
        Me.GroupPanel.Name = "Panel3"
        Me.GroupPanel.Size = New System.Drawing.Size(159, 144)
        Me.GroupPanel.TabIndex = 8
        '
        'Label1
        '
        Me.CaptionLabel.Font = New System.Drawing.Font("ＭＳ Ｐ明朝", 15.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.CaptionLabel.Location = New System.Drawing.Point(56, 40)
        Me.CaptionLabel.Name = "Label1"
        Me.CaptionLabel.Size = New System.Drawing.Size(24, 24)
        Me.CaptionLabel.TabIndex = 13
        Me.CaptionLabel.Text = ":"
        Me.CaptionLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label短時間タイマー秒
        '
        Me.DescriptionLabel.Location = New System.Drawing.Point(8, 112)
        Me.DescriptionLabel.Name = "Label短時間タイマー秒"
        Me.DescriptionLabel.Size = New System.Drawing.Size(144, 20)
        Me.DescriptionLabel.TabIndex = 12
        Me.DescriptionLabel.Text = "時間"
        Me.DescriptionLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label短時間タイマー時間
        '
        Me.HintLabel.Location = New System.Drawing.Point(8, 80)
        Me.HintLabel.Name = "Label短時間タイマー時間"
        Me.HintLabel.Size = New System.Drawing.Size(160, 20)
        Me.HintLabel.TabIndex = 11
        Me.HintLabel.Text = "時間"
        '
        'NumericUpDown短時間タイマー秒
        '
        Me.DelayUpDown.Increment = New Decimal(New Integer() {10, 0, 0, 0})
        Me.DelayUpDown.Location = New System.Drawing.Point(80, 40)
        Me.DelayUpDown.Maximum = New Decimal(New Integer() {60, 0, 0, 0})
        Me.DelayUpDown.Minimum = New Decimal(New Integer() {1, 0, 0, -2147483648})
        Me.DelayUpDown.Name = "NumericUpDown短時間タイマー秒"
        Me.DelayUpDown.Size = New System.Drawing.Size(48, 27)
        Me.DelayUpDown.TabIndex = 10
        Me.DelayUpDown.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'NumericUpDown短時間タイマー分
        '
        Me.RetryUpDown.Location = New System.Drawing.Point(8, 40)
        Me.RetryUpDown.Maximum = New Decimal(New Integer() {60, 0, 0, 0})
        Me.RetryUpDown.Minimum = New Decimal(New Integer() {1, 0, 0, -2147483648})
        Me.RetryUpDown.Name = "NumericUpDown短時間タイマー分"
        Me.RetryUpDown.Size = New System.Drawing.Size(48, 27)
        Me.RetryUpDown.TabIndex = 9
        Me.RetryUpDown.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.RetryUpDown.Value = New Decimal(New Integer() {5, 0, 0, 0})
        '
        'Label4
        '
        Me.ValueLabel.AutoSize = True
        Me.ValueLabel.Location = New System.Drawing.Point(8, 8)
        Me.ValueLabel.Name = "Label4"
        Me.ValueLabel.Size = New System.Drawing.Size(49, 20)
        Me.ValueLabel.TabIndex = 8
        Me.ValueLabel.Text = "時間"
        '
        'Panel2
        '
        Me.MainPanel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.MainPanel.Controls.Add(Me.SubtitleLabel)
        Me.MainPanel.Controls.Add(Me.ScaleRadioOne)
        Me.MainPanel.Controls.Add(Me.ScaleRadioTwo)
        Me.MainPanel.Controls.Add(Me.ScaleRadioThree)
        Me.MainPanel.Controls.Add(Me.ScaleRadioFour)
        Me.MainPanel.Location = New System.Drawing.Point(7, 39)
        Me.MainPanel.Name = "Panel2"
        Me.MainPanel.Size = New System.Drawing.Size(121, 144)
        Me.MainPanel.TabIndex = 7
        '
        'Label2
        '
        Me.SubtitleLabel.AutoSize = True
        Me.SubtitleLabel.Location = New System.Drawing.Point(8, 8)
        Me.SubtitleLabel.Name = "Label2"
        Me.SubtitleLabel.Size = New System.Drawing.Size(58, 20)
        Me.SubtitleLabel.TabIndex = 6
        Me.SubtitleLabel.Text = "大きさ"
        '
        'RadioButton短時間タイマー大きさ普通
        '
        Me.ScaleRadioOne.AutoSize = True
        Me.ScaleRadioOne.Checked = True
        Me.ScaleRadioOne.Location = New System.Drawing.Point(8, 88)
        Me.ScaleRadioOne.Name = "RadioButton短時間タイマー大きさ普通"
        Me.ScaleRadioOne.Size = New System.Drawing.Size(67, 24)
        Me.ScaleRadioOne.TabIndex = 4
        Me.ScaleRadioOne.TabStop = True
        Me.ScaleRadioOne.Text = "普通"
        Me.ScaleRadioOne.UseVisualStyleBackColor = True
        '
        'RadioButton短時間タイマー大きさ小
        '
        Me.ScaleRadioTwo.AutoSize = True
        Me.ScaleRadioTwo.Location = New System.Drawing.Point(8, 112)
        Me.ScaleRadioTwo.Name = "RadioButton短時間タイマー大きさ小"
        Me.ScaleRadioTwo.Size = New System.Drawing.Size(47, 24)
        Me.ScaleRadioTwo.TabIndex = 5
        Me.ScaleRadioTwo.Text = "小"
        Me.ScaleRadioTwo.UseVisualStyleBackColor = True
        '
        'RadioButton短時間タイマー大きさ特大
        '
        Me.ScaleRadioThree.AutoSize = True
        Me.ScaleRadioThree.Location = New System.Drawing.Point(8, 40)
        Me.ScaleRadioThree.Name = "RadioButton短時間タイマー大きさ特大"
        Me.ScaleRadioThree.Size = New System.Drawing.Size(67, 24)
        Me.ScaleRadioThree.TabIndex = 2
        Me.ScaleRadioThree.Text = "特大"
        Me.ScaleRadioThree.UseVisualStyleBackColor = True
        '
        'RadioButton短時間タイマー大きさ大
        '
        Me.ScaleRadioFour.AutoSize = True
        Me.ScaleRadioFour.Location = New System.Drawing.Point(8, 64)
        Me.ScaleRadioFour.Name = "RadioButton短時間タイマー大きさ大"
        Me.ScaleRadioFour.Size = New System.Drawing.Size(47, 24)
        Me.ScaleRadioFour.TabIndex = 3
        Me.ScaleRadioFour.Text = "大"
        Me.ScaleRadioFour.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.OptionsPanel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.OptionsPanel.Controls.Add(Me.NoteLabel2)
        Me.OptionsPanel.Controls.Add(Me.ModeRadioTwo)
        Me.OptionsPanel.Controls.Add(Me.ModeRadioOne)
        Me.OptionsPanel.Controls.Add(Me.ModeRadioFour)
        Me.OptionsPanel.Controls.Add(Me.ModeRadioThree)
        Me.OptionsPanel.Location = New System.Drawing.Point(144, 40)
        Me.OptionsPanel.Name = "Panel1"
        Me.OptionsPanel.Size = New System.Drawing.Size(144, 144)
        Me.OptionsPanel.TabIndex = 6
        '
        'Label3
        '
        Me.NoteLabel2.AutoSize = True
        Me.NoteLabel2.Location = New System.Drawing.Point(8, 8)
        Me.NoteLabel2.Name = "Label3"
        Me.NoteLabel2.Size = New System.Drawing.Size(44, 20)
        Me.NoteLabel2.TabIndex = 8
        Me.NoteLabel2.Text = "動き"
        '
        'RadioButton短時間タイマー普通
        '
        Me.ModeRadioTwo.AutoSize = True
        Me.ModeRadioTwo.Checked = True
        Me.ModeRadioTwo.Location = New System.Drawing.Point(8, 88)
        Me.ModeRadioTwo.Name = "RadioButton短時間タイマー普通"
        Me.ModeRadioTwo.Size = New System.Drawing.Size(67, 24)
        Me.ModeRadioTwo.TabIndex = 4
        Me.ModeRadioTwo.TabStop = True
        Me.ModeRadioTwo.Text = "普通"
        Me.ModeRadioTwo.UseVisualStyleBackColor = True
        '
        'RadioButton短時間タイマー粗い
        '
        Me.ModeRadioOne.AutoSize = True
        Me.ModeRadioOne.Location = New System.Drawing.Point(8, 112)
        Me.ModeRadioOne.Name = "RadioButton短時間タイマー粗い"
        Me.ModeRadioOne.Size = New System.Drawing.Size(63, 24)
        Me.ModeRadioOne.TabIndex = 5
        Me.ModeRadioOne.Text = "粗い"
        Me.ModeRadioOne.UseVisualStyleBackColor = True
        '
        'RadioButton短時間タイマー超滑らか
        '
        Me.ModeRadioFour.AutoSize = True
        Me.ModeRadioFour.Location = New System.Drawing.Point(8, 40)
        Me.ModeRadioFour.Name = "RadioButton短時間タイマー超滑らか"
        Me.ModeRadioFour.Size = New System.Drawing.Size(97, 24)
        Me.ModeRadioFour.TabIndex = 2
        Me.ModeRadioFour.Text = "超滑らか"
        Me.ModeRadioFour.UseVisualStyleBackColor = True
        '
        'RadioButton短時間タイマー滑らか
        '
        Me.ModeRadioThree.AutoSize = True
        Me.ModeRadioThree.Location = New System.Drawing.Point(8, 64)
        Me.ModeRadioThree.Name = "RadioButton短時間タイマー滑らか"
        Me.ModeRadioThree.Size = New System.Drawing.Size(77, 24)
        Me.ModeRadioThree.TabIndex = 3
        Me.ModeRadioThree.Text = "滑らか"
        Me.ModeRadioThree.UseVisualStyleBackColor = True
        '
        'Label短時間タイマーFileName
        '
        Me.HeaderLabel2.AutoSize = True
        Me.HeaderLabel2.Location = New System.Drawing.Point(16, 16)
        Me.HeaderLabel2.Name = "Label短時間タイマーFileName"
        Me.HeaderLabel2.Size = New System.Drawing.Size(128, 20)
        Me.HeaderLabel2.TabIndex = 1
        Me.HeaderLabel2.Text = "短時間タイマー"
        '
        'TabPage送る
        '
        Me.GeneralTab.Controls.Add(Me.EditButton)
        Me.GeneralTab.Controls.Add(Me.AddButton)
        Me.GeneralTab.Controls.Add(Me.DeleteButton)
        Me.GeneralTab.Controls.Add(Me.NameTextBox)
        Me.GeneralTab.Location = New System.Drawing.Point(4, 30)
        Me.GeneralTab.Name = "TabPage送る"
        Me.GeneralTab.Size = New System.Drawing.Size(648, 326)
        Me.GeneralTab.TabIndex = 5
        Me.GeneralTab.Text = "記録送る？"
        Me.GeneralTab.UseVisualStyleBackColor = True
        '
        'Button全部削除
        '
        Me.EditButton.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.EditButton.Font = New System.Drawing.Font("MS UI Gothic", 15.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.EditButton.ForeColor = System.Drawing.Color.Green
        Me.EditButton.Location = New System.Drawing.Point(8, 8)
        Me.EditButton.Name = "Button全部削除"
        Me.EditButton.Size = New System.Drawing.Size(136, 48)
        Me.EditButton.TabIndex = 8
        Me.EditButton.Text = "全部削除"
        Me.EditButton.UseVisualStyleBackColor = False
        '
        'Button削除して終了
        '
        Me.AddButton.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.AddButton.Font = New System.Drawing.Font("MS UI Gothic", 15.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.AddButton.ForeColor = System.Drawing.Color.Blue
        Me.AddButton.Location = New System.Drawing.Point(328, 8)
        Me.AddButton.Name = "Button削除して終了"
        Me.AddButton.Size = New System.Drawing.Size(136, 48)
        Me.AddButton.TabIndex = 7
        Me.AddButton.Text = "削除して終了"
        Me.AddButton.UseVisualStyleBackColor = False
        '
        'Button送って終了
        '
        Me.DeleteButton.Enabled = False
        Me.DeleteButton.Font = New System.Drawing.Font("MS UI Gothic", 15.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.DeleteButton.ForeColor = System.Drawing.Color.Red
        Me.DeleteButton.Location = New System.Drawing.Point(480, 8)
        Me.DeleteButton.Name = "Button送って終了"
        Me.DeleteButton.Size = New System.Drawing.Size(152, 48)
        Me.DeleteButton.TabIndex = 6
        Me.DeleteButton.Text = "    送って終了"
        Me.DeleteButton.UseVisualStyleBackColor = False
        '
        'TextBox記録
        '
        Me.NameTextBox.ContextMenuStrip = Me.ListContextMenu
        Me.NameTextBox.Location = New System.Drawing.Point(8, 64)
        Me.NameTextBox.MaxLength = 99999999
        Me.NameTextBox.Multiline = True
        Me.NameTextBox.Name = "TextBox記録"
        Me.NameTextBox.ReadOnly = True
        Me.NameTextBox.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.NameTextBox.Size = New System.Drawing.Size(624, 256)
        Me.NameTextBox.TabIndex = 5
        Me.NameTextBox.WordWrap = False
        '
        'PictureBoxIcon_短時間タイマー
        '
        Me.PreviewPictureBox.Location = New System.Drawing.Point(672, 160)
        Me.PreviewPictureBox.Name = "PictureBoxIcon_短時間タイマー"
        Me.PreviewPictureBox.Size = New System.Drawing.Size(32, 32)
        Me.PreviewPictureBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PreviewPictureBox.TabIndex = 11
        Me.PreviewPictureBox.TabStop = False
        '
        'PictureBoxIcon_短時音楽
        '
        Me.IconPictureBox.Location = New System.Drawing.Point(672, 240)
        Me.IconPictureBox.Name = "PictureBoxIcon_短時音楽"
        Me.IconPictureBox.Size = New System.Drawing.Size(32, 32)
        Me.IconPictureBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.IconPictureBox.TabIndex = 18
        Me.IconPictureBox.TabStop = False
        '
        'PictureBoxIcon_短時動画
        '
        Me.ThumbnailImage.Location = New System.Drawing.Point(672, 200)
        Me.ThumbnailImage.Name = "PictureBoxIcon_短時動画"
        Me.ThumbnailImage.Size = New System.Drawing.Size(32, 32)
        Me.ThumbnailImage.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.ThumbnailImage.TabIndex = 28
        Me.ThumbnailImage.TabStop = False
        '
        'PictureBoxIcon_簡易タイマー
        '
        Me.CloseImage.Location = New System.Drawing.Point(672, 280)
        Me.CloseImage.Name = "PictureBoxIcon_簡易タイマー"
        Me.CloseImage.Size = New System.Drawing.Size(32, 32)
        Me.CloseImage.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.CloseImage.TabIndex = 33
        Me.CloseImage.TabStop = False
        '
        'Label挿入File名
        '
        Me.DropLabel.AllowDrop = True
        Me.DropLabel.Location = New System.Drawing.Point(16, 400)
        Me.DropLabel.Name = "Label挿入File名"
        Me.DropLabel.Size = New System.Drawing.Size(656, 39)
        Me.DropLabel.TabIndex = 1
        Me.DropLabel.Text = "File" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "/" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "/"
        '
        'Label挿入File名Label
        '
        Me.DropTargetLabel.AllowDrop = True
        Me.DropTargetLabel.Font = New System.Drawing.Font("MS UI Gothic", 15.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.DropTargetLabel.Location = New System.Drawing.Point(16, 376)
        Me.DropTargetLabel.Name = "Label挿入File名Label"
        Me.DropTargetLabel.Size = New System.Drawing.Size(648, 20)
        Me.DropTargetLabel.TabIndex = 11
        Me.DropTargetLabel.Text = "挿入ファイル名"
        '
        'ContextMenuStrip1
        '
        Me.GridContextMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CopyMenuItem, Me.PasteMenuItem})
        Me.GridContextMenu.Name = "ContextMenuStrip1"
        Me.GridContextMenu.Size = New System.Drawing.Size(161, 48)
        '
        'ファイルを開くToolStripMenuItem
        '
        Me.CopyMenuItem.Name = "ファイルを開くToolStripMenuItem"
        Me.CopyMenuItem.Size = New System.Drawing.Size(160, 22)
        Me.CopyMenuItem.Text = "ファイルを開く"
        '
        'ファイル情報ToolStripMenuItem
        '
        Me.PasteMenuItem.Name = "ファイル情報ToolStripMenuItem"
        Me.PasteMenuItem.Size = New System.Drawing.Size(160, 22)
        Me.PasteMenuItem.Text = "ファイル情報"
        '
        'PictureBoxIcon_ファイル読み込み
        '
        Me.PrintImage.Location = New System.Drawing.Point(672, 328)
        Me.PrintImage.Name = "PictureBoxIcon_ファイル読み込み"
        Me.PrintImage.Size = New System.Drawing.Size(32, 32)
        Me.PrintImage.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PrintImage.TabIndex = 34
        Me.PrintImage.TabStop = False
        '
        'Button記憶追加
        '
        Me.ApplyButton.Location = New System.Drawing.Point(672, 112)
        Me.ApplyButton.Name = "Button記憶追加"
        Me.ApplyButton.Size = New System.Drawing.Size(32, 32)
        Me.ApplyButton.TabIndex = 15
        Me.ApplyButton.Text = "記憶"
        Me.ApplyButton.UseVisualStyleBackColor = True
        '
        'Button_説明書_オプション本体
        '
        Me.ImportButton.Location = New System.Drawing.Point(672, 72)
        Me.ImportButton.Name = "Button_説明書_オプション本体"
        Me.ImportButton.Size = New System.Drawing.Size(32, 32)
        Me.ImportButton.TabIndex = 38
        Me.ImportButton.Text = "説明書"
        Me.ImportButton.UseVisualStyleBackColor = True
        '
        'LabelCombo点滅用
        '
        Me.BlinkLabel.BackColor = System.Drawing.Color.Red
        Me.BlinkLabel.Location = New System.Drawing.Point(480, 40)
        Me.BlinkLabel.Name = "LabelCombo点滅用"
        Me.BlinkLabel.Size = New System.Drawing.Size(16, 16)
        Me.BlinkLabel.TabIndex = 19
        Me.BlinkLabel.Visible = False
        '
        'FormOpt
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(743, 442)
        Me.Controls.Add(Me.DropTargetLabel)
        Me.Controls.Add(Me.MainTabControl)
        Me.Controls.Add(Me.PrintImage)
        Me.Controls.Add(Me.DropLabel)
        Me.Controls.Add(Me.ImportButton)
        Me.Controls.Add(Me.ApplyButton)
        Me.Controls.Add(Me.IconPictureBox)
        Me.Controls.Add(Me.PreviewPictureBox)
        Me.Controls.Add(Me.CloseImage)
        Me.Controls.Add(Me.ThumbnailImage)
        Me.MaximizeBox = False
        Me.Name = "FormOpt"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "各オプション作成"
        Me.MainTabControl.ResumeLayout(False)
        Me.AboutTab.ResumeLayout(False)
        Me.AboutTab.PerformLayout()
        Me.LayoutPanel.ResumeLayout(False)
        Me.LayoutPanel.PerformLayout()
        CType(Me.LogoPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.LogTab.ResumeLayout(False)
        Me.LogTab.PerformLayout()
        Me.ToolbarPanel.ResumeLayout(False)
        Me.ToolbarPanel.PerformLayout()
        CType(Me.ExpirySecondsInput, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MaxEntriesInput, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MinEntriesInput, System.ComponentModel.ISupportInitialize).EndInit()
        Me.FilterPanel.ResumeLayout(False)
        Me.FilterPanel.PerformLayout()
        CType(Me.ThresholdInput, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RetryCountInput, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DelayInput, System.ComponentModel.ISupportInitialize).EndInit()
        Me.AdvancedTab2.ResumeLayout(False)
        Me.AdvancedTab2.PerformLayout()
        Me.MainTabs.ResumeLayout(False)
        Me.AdvancedTab.ResumeLayout(False)
        Me.FilterPanel2.ResumeLayout(False)
        Me.FilterPanel2.PerformLayout()
        CType(Me.QualityUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ScaleUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.OpacityUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ListPanel.ResumeLayout(False)
        Me.ListPanel.PerformLayout()
        CType(Me.WindowUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LimitUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ThresholdUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        Me.LoggingTab.ResumeLayout(False)
        Me.DetailsPanel.ResumeLayout(False)
        CType(Me.MusicRepeatBox, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PortInput, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TimeoutInput, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.BufferUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TimeoutUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        Me.NetworkTab.ResumeLayout(False)
        Me.NetworkTab.PerformLayout()
        Me.SidebarPanel.ResumeLayout(False)
        Me.SidebarPanel.PerformLayout()
        CType(Me.ShortVideoStartSecondsUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ColumnCountInput, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RowCountInput, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PageSizeInput, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ContentPanel.ResumeLayout(False)
        Me.ContentPanel.PerformLayout()
        CType(Me.PreviewImage, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GeneralTab2.ResumeLayout(False)
        Me.GeneralTab2.PerformLayout()
        Me.GroupPanel.ResumeLayout(False)
        Me.GroupPanel.PerformLayout()
        CType(Me.DelayUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RetryUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MainPanel.ResumeLayout(False)
        Me.MainPanel.PerformLayout()
        Me.OptionsPanel.ResumeLayout(False)
        Me.OptionsPanel.PerformLayout()
        Me.GeneralTab.ResumeLayout(False)
        Me.GeneralTab.PerformLayout()
        CType(Me.PreviewPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.IconPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ThumbnailImage, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CloseImage, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GridContextMenu.ResumeLayout(False)
        CType(Me.PrintImage, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
End Class

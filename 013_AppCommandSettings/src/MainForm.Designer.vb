Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me._components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MainForm))
        Me.PreviewPictureBox = New System.Windows.Forms.PictureBox()
        Me.RunButton = New System.Windows.Forms.Button()
        Me.ModeComboBox = New System.Windows.Forms.ComboBox()
        Me.StatusLabel = New System.Windows.Forms.Label()
        Me.WidthNumeric = New System.Windows.Forms.NumericUpDown()
        Me.HeightNumeric = New System.Windows.Forms.NumericUpDown()
        Me.WidthLabel = New System.Windows.Forms.Label()
        Me.MarginNumeric = New System.Windows.Forms.NumericUpDown()
        Me.MarginLabel = New System.Windows.Forms.Label()
        Me.ShowBorderCheckBox = New System.Windows.Forms.CheckBox()
        Me.FormatComboBox = New System.Windows.Forms.ComboBox()
        Me.EnableCacheCheckBox = New System.Windows.Forms.CheckBox()
        Me.QualityNumeric = New System.Windows.Forms.NumericUpDown()
        Me.QualityLabel = New System.Windows.Forms.Label()
        Me.AutoSaveCheckBox = New System.Windows.Forms.CheckBox()
        Me.ShowHiddenCheckBox = New System.Windows.Forms.CheckBox()
        Me.ThreadsNumeric = New System.Windows.Forms.NumericUpDown()
        Me.ThreadsLabel = New System.Windows.Forms.Label()
        Me.TimeoutNumeric = New System.Windows.Forms.NumericUpDown()
        Me.TimeoutLabel = New System.Windows.Forms.Label()
        Me.NoteLabel = New System.Windows.Forms.Label()
        Me.HintLabel = New System.Windows.Forms.Label()
        Me.ReadOnlyCheckBox = New System.Windows.Forms.CheckBox()
        Me.CompressCheckBox = New System.Windows.Forms.CheckBox()
        Me.LogCheckBox = New System.Windows.Forms.CheckBox()
        Me.DebugCheckBox = New System.Windows.Forms.CheckBox()
        Me.TrimCheckBox = New System.Windows.Forms.CheckBox()
        Me.FlattenCheckBox = New System.Windows.Forms.CheckBox()
        Me.ExpandCheckBox = New System.Windows.Forms.CheckBox()
        Me.RecursiveCheckBox = New System.Windows.Forms.CheckBox()
        Me.FilterTextBox = New System.Windows.Forms.TextBox()
        Me.ConfirmCheckBox = New System.Windows.Forms.CheckBox()
        Me.FilterLabel = New System.Windows.Forms.Label()
        Me.SortComboBox = New System.Windows.Forms.ComboBox()
        Me.RefreshTimer = New System.Windows.Forms.Timer(Me._components)
        Me.PathTextBox = New System.Windows.Forms.TextBox()
        Me.BrowseButton = New System.Windows.Forms.Button()
        Me.CancelButton = New System.Windows.Forms.Button()
        Me.OpenDialog = New System.Windows.Forms.OpenFileDialog()
        Me.ResetButton = New System.Windows.Forms.Button()
        Me.OpacityScrollBar = New System.Windows.Forms.HScrollBar()
        Me.TopMostCheckBox = New System.Windows.Forms.CheckBox()
        Me.ZoomScrollBar = New System.Windows.Forms.HScrollBar()
        Me.PanScrollBar = New System.Windows.Forms.HScrollBar()
        Me.BrightnessScrollBar = New System.Windows.Forms.HScrollBar()
        Me.ContrastScrollBar = New System.Windows.Forms.HScrollBar()
        Me.SaturationScrollBar = New System.Windows.Forms.HScrollBar()
        Me.HueScrollBar = New System.Windows.Forms.HScrollBar()
        Me.ZoomLabel = New System.Windows.Forms.Label()
        Me.AutoRefreshTimer = New System.Windows.Forms.Timer(Me._components)
        Me.ThemeComboBox = New System.Windows.Forms.ComboBox()
        Me.LanguageComboBox = New System.Windows.Forms.ComboBox()
        Me.ShowGridCheckBox = New System.Windows.Forms.CheckBox()
        Me.DetailLabel = New System.Windows.Forms.Label()
        Me.ItalicCheckBox = New System.Windows.Forms.CheckBox()
        Me.BoldCheckBox = New System.Windows.Forms.CheckBox()
        Me.UnderlineCheckBox = New System.Windows.Forms.CheckBox()
        Me.FontDialog = New System.Windows.Forms.FontDialog()
        Me.ContentPanel = New System.Windows.Forms.Panel()
        Me.ShowToolbarCheckBox = New System.Windows.Forms.CheckBox()
        Me.ShowStatusCheckBox = New System.Windows.Forms.CheckBox()
        Me.ShowRulerCheckBox = New System.Windows.Forms.CheckBox()
        Me.WordWrapCheckBox = New System.Windows.Forms.CheckBox()
        Me.ExportButton = New System.Windows.Forms.Button()
        Me.SaveDialog = New System.Windows.Forms.SaveFileDialog()
        Me.ArchiveCheckBox = New System.Windows.Forms.CheckBox()
        Me.DeleteButton = New System.Windows.Forms.Button()
        Me.NotifyCheckBox = New System.Windows.Forms.CheckBox()
        Me.StatusTimer = New System.Windows.Forms.Timer(Me._components)
        Me.EnabledCheckBox = New System.Windows.Forms.CheckBox()
        Me.PreviewCheckBox = New System.Windows.Forms.CheckBox()
        Me.HelpButton = New System.Windows.Forms.Button()
        Me.PaletteCheck = New System.Windows.Forms.CheckBox()
        Me.ColorModeBox = New System.Windows.Forms.ComboBox()
        Me.LaunchButton = New System.Windows.Forms.Button()
        Me.TypeCheck = New System.Windows.Forms.CheckBox()
        Me.TypeValueBox = New System.Windows.Forms.NumericUpDown()
        Me.OutlineCheck = New System.Windows.Forms.CheckBox()
        Me.PreviewPicture = New System.Windows.Forms.PictureBox()
        Me.ClockCheck = New System.Windows.Forms.CheckBox()
        Me.FullScreenCheck = New System.Windows.Forms.CheckBox()
        Me.OpacityBox = New System.Windows.Forms.NumericUpDown()
        Me.TextOpacityBox = New System.Windows.Forms.NumericUpDown()
        Me.ScaleScrollBar = New System.Windows.Forms.HScrollBar()
        Me.OpacityLabel = New System.Windows.Forms.Label()
        Me.ValueLabel = New System.Windows.Forms.Label()
        Me.TimerLabel = New System.Windows.Forms.Label()
        Me.StatusLabel2 = New System.Windows.Forms.Label()
        CType(Me.PreviewPictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.WidthNumeric, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.HeightNumeric, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MarginNumeric, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.QualityNumeric, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ThreadsNumeric, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TimeoutNumeric, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ContentPanel.SuspendLayout()
        CType(Me.TypeValueBox, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PreviewPicture, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.OpacityBox, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TextOpacityBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PreviewPictureBox
        '
        Me.PreviewPictureBox.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.PreviewPictureBox.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PreviewPictureBox.Location = New System.Drawing.Point(10, 67)
        Me.PreviewPictureBox.Name = "PictureBox1"
        Me.PreviewPictureBox.Size = New System.Drawing.Size(248, 144)
        Me.PreviewPictureBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PreviewPictureBox.TabIndex = 0
        Me.PreviewPictureBox.TabStop = False
        '
        'RunButton
        '
        Me.RunButton.Enabled = False
        Me.RunButton.Font = New System.Drawing.Font("MS UI Gothic", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.RunButton.ForeColor = System.Drawing.Color.Red
        Me.RunButton.Location = New System.Drawing.Point(528, 93)
        Me.RunButton.Name = "Button実行"
        Me.RunButton.Size = New System.Drawing.Size(112, 48)
        Me.RunButton.TabIndex = 1
        Me.RunButton.Text = "実行"
        Me.RunButton.UseVisualStyleBackColor = True
        '
        'ModeComboBox
        '
        Me.ModeComboBox.Font = New System.Drawing.Font("MS UI Gothic", 15.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ModeComboBox.FormattingEnabled = True
        Me.ModeComboBox.Items.AddRange(New Object() {"なし", "上", "下", "左", "右", "右上", "右下", "左上", "左下"})
        Me.ModeComboBox.Location = New System.Drawing.Point(122, 323)
        Me.ModeComboBox.Name = "ComboBox角"
        Me.ModeComboBox.Size = New System.Drawing.Size(120, 28)
        Me.ModeComboBox.TabIndex = 2
        '
        'StatusLabel
        '
        Me.StatusLabel.Location = New System.Drawing.Point(466, 227)
        Me.StatusLabel.Name = "Label拡大率"
        Me.StatusLabel.Size = New System.Drawing.Size(96, 23)
        Me.StatusLabel.TabIndex = 3
        Me.StatusLabel.Text = "拡大率　 100%"
        Me.StatusLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'WidthNumeric
        '
        Me.WidthNumeric.Font = New System.Drawing.Font("MS UI Gothic", 15.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.WidthNumeric.Increment = New Decimal(New Integer() {5, 0, 0, 0})
        Me.WidthNumeric.Location = New System.Drawing.Point(410, 227)
        Me.WidthNumeric.Maximum = New Decimal(New Integer() {200, 0, 0, 0})
        Me.WidthNumeric.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.WidthNumeric.Name = "NumericUpDown拡大率"
        Me.WidthNumeric.Size = New System.Drawing.Size(56, 27)
        Me.WidthNumeric.TabIndex = 4
        Me.WidthNumeric.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.WidthNumeric.Value = New Decimal(New Integer() {100, 0, 0, 0})
        '
        'HeightNumeric
        '
        Me.HeightNumeric.Font = New System.Drawing.Font("MS UI Gothic", 15.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.HeightNumeric.Increment = New Decimal(New Integer() {2, 0, 0, 0})
        Me.HeightNumeric.Location = New System.Drawing.Point(122, 419)
        Me.HeightNumeric.Maximum = New Decimal(New Integer() {30, 0, 0, 0})
        Me.HeightNumeric.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.HeightNumeric.Name = "NumericUpDown表示時間"
        Me.HeightNumeric.Size = New System.Drawing.Size(56, 27)
        Me.HeightNumeric.TabIndex = 5
        Me.HeightNumeric.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.HeightNumeric.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'WidthLabel
        '
        Me.WidthLabel.Location = New System.Drawing.Point(178, 419)
        Me.WidthLabel.Name = "Label表示時間"
        Me.WidthLabel.Size = New System.Drawing.Size(96, 23)
        Me.WidthLabel.TabIndex = 6
        Me.WidthLabel.Text = "表示時間　 100秒"
        Me.WidthLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'MarginNumeric
        '
        Me.MarginNumeric.Font = New System.Drawing.Font("MS UI Gothic", 15.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.MarginNumeric.Increment = New Decimal(New Integer() {5, 0, 0, 0})
        Me.MarginNumeric.Location = New System.Drawing.Point(122, 451)
        Me.MarginNumeric.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.MarginNumeric.Name = "NumericUpDown透明度"
        Me.MarginNumeric.Size = New System.Drawing.Size(56, 27)
        Me.MarginNumeric.TabIndex = 7
        Me.MarginNumeric.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.MarginNumeric.Value = New Decimal(New Integer() {100, 0, 0, 0})
        '
        'MarginLabel
        '
        Me.MarginLabel.Location = New System.Drawing.Point(178, 451)
        Me.MarginLabel.Name = "Label透明度"
        Me.MarginLabel.Size = New System.Drawing.Size(96, 23)
        Me.MarginLabel.TabIndex = 8
        Me.MarginLabel.Text = "透明度　 100%"
        Me.MarginLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ShowBorderCheckBox
        '
        Me.ShowBorderCheckBox.AutoSize = True
        Me.ShowBorderCheckBox.Font = New System.Drawing.Font("MS UI Gothic", 15.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ShowBorderCheckBox.Location = New System.Drawing.Point(18, 259)
        Me.ShowBorderCheckBox.Name = "CheckBox透過"
        Me.ShowBorderCheckBox.Size = New System.Drawing.Size(68, 24)
        Me.ShowBorderCheckBox.TabIndex = 9
        Me.ShowBorderCheckBox.Text = "透過"
        Me.ShowBorderCheckBox.UseVisualStyleBackColor = True
        '
        'FormatComboBox
        '
        Me.FormatComboBox.Font = New System.Drawing.Font("MS UI Gothic", 15.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormatComboBox.FormattingEnabled = True
        Me.FormatComboBox.Items.AddRange(New Object() {"なし", "楕円", "フチぼかし", "円ぼかし"})
        Me.FormatComboBox.Location = New System.Drawing.Point(122, 355)
        Me.FormatComboBox.Name = "ComboBox形状"
        Me.FormatComboBox.Size = New System.Drawing.Size(120, 28)
        Me.FormatComboBox.TabIndex = 10
        '
        'EnableCacheCheckBox
        '
        Me.EnableCacheCheckBox.AutoSize = True
        Me.EnableCacheCheckBox.Font = New System.Drawing.Font("MS UI Gothic", 15.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.EnableCacheCheckBox.Location = New System.Drawing.Point(114, 291)
        Me.EnableCacheCheckBox.Name = "CheckBox画面全体"
        Me.EnableCacheCheckBox.Size = New System.Drawing.Size(108, 24)
        Me.EnableCacheCheckBox.TabIndex = 11
        Me.EnableCacheCheckBox.Text = "画面全体"
        Me.EnableCacheCheckBox.UseVisualStyleBackColor = True
        '
        'QualityNumeric
        '
        Me.QualityNumeric.Font = New System.Drawing.Font("MS UI Gothic", 15.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.QualityNumeric.Increment = New Decimal(New Integer() {5, 0, 0, 0})
        Me.QualityNumeric.Location = New System.Drawing.Point(410, 259)
        Me.QualityNumeric.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.QualityNumeric.Name = "NumericUpDown大きさ"
        Me.QualityNumeric.Size = New System.Drawing.Size(56, 27)
        Me.QualityNumeric.TabIndex = 13
        Me.QualityNumeric.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.QualityNumeric.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'QualityLabel
        '
        Me.QualityLabel.Location = New System.Drawing.Point(466, 259)
        Me.QualityLabel.Name = "Label大きさ"
        Me.QualityLabel.Size = New System.Drawing.Size(136, 23)
        Me.QualityLabel.TabIndex = 12
        Me.QualityLabel.Text = "大きさ　 100%"
        Me.QualityLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'AutoSaveCheckBox
        '
        Me.AutoSaveCheckBox.AutoSize = True
        Me.AutoSaveCheckBox.Font = New System.Drawing.Font("MS UI Gothic", 15.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.AutoSaveCheckBox.Location = New System.Drawing.Point(18, 291)
        Me.AutoSaveCheckBox.Name = "CheckBox時報F"
        Me.AutoSaveCheckBox.Size = New System.Drawing.Size(68, 24)
        Me.AutoSaveCheckBox.TabIndex = 14
        Me.AutoSaveCheckBox.Text = "時報"
        Me.AutoSaveCheckBox.UseVisualStyleBackColor = True
        '
        'ShowHiddenCheckBox
        '
        Me.ShowHiddenCheckBox.AutoSize = True
        Me.ShowHiddenCheckBox.Font = New System.Drawing.Font("MS UI Gothic", 15.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ShowHiddenCheckBox.Location = New System.Drawing.Point(114, 259)
        Me.ShowHiddenCheckBox.Name = "CheckBoxフェードインアウト"
        Me.ShowHiddenCheckBox.Size = New System.Drawing.Size(157, 24)
        Me.ShowHiddenCheckBox.TabIndex = 15
        Me.ShowHiddenCheckBox.Text = "フェードインアウト"
        Me.ShowHiddenCheckBox.UseVisualStyleBackColor = True
        '
        'ThreadsNumeric
        '
        Me.ThreadsNumeric.Font = New System.Drawing.Font("MS UI Gothic", 15.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ThreadsNumeric.Increment = New Decimal(New Integer() {5, 0, 0, 0})
        Me.ThreadsNumeric.Location = New System.Drawing.Point(410, 323)
        Me.ThreadsNumeric.Name = "NumericUpDownY"
        Me.ThreadsNumeric.Size = New System.Drawing.Size(56, 27)
        Me.ThreadsNumeric.TabIndex = 17
        Me.ThreadsNumeric.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'ThreadsLabel
        '
        Me.ThreadsLabel.Location = New System.Drawing.Point(466, 323)
        Me.ThreadsLabel.Name = "LabelY"
        Me.ThreadsLabel.Size = New System.Drawing.Size(160, 23)
        Me.ThreadsLabel.TabIndex = 16
        Me.ThreadsLabel.Text = "Y　 100%"
        Me.ThreadsLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TimeoutNumeric
        '
        Me.TimeoutNumeric.Font = New System.Drawing.Font("MS UI Gothic", 15.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.TimeoutNumeric.Increment = New Decimal(New Integer() {5, 0, 0, 0})
        Me.TimeoutNumeric.Location = New System.Drawing.Point(410, 291)
        Me.TimeoutNumeric.Name = "NumericUpDownX"
        Me.TimeoutNumeric.Size = New System.Drawing.Size(56, 27)
        Me.TimeoutNumeric.TabIndex = 19
        Me.TimeoutNumeric.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'TimeoutLabel
        '
        Me.TimeoutLabel.Location = New System.Drawing.Point(466, 291)
        Me.TimeoutLabel.Name = "LabelX"
        Me.TimeoutLabel.Size = New System.Drawing.Size(160, 23)
        Me.TimeoutLabel.TabIndex = 18
        Me.TimeoutLabel.Text = "X　 100%"
        Me.TimeoutLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'NoteLabel
        '
        Me.NoteLabel.Location = New System.Drawing.Point(16, 32)
        Me.NoteLabel.Name = "LabelOption"
        Me.NoteLabel.Size = New System.Drawing.Size(392, 32)
        Me.NoteLabel.TabIndex = 20
        Me.NoteLabel.Text = "Label7"
        '
        'HintLabel
        '
        Me.HintLabel.AutoSize = True
        Me.HintLabel.Location = New System.Drawing.Point(8, 8)
        Me.HintLabel.Name = "LabelFileNamne"
        Me.HintLabel.Size = New System.Drawing.Size(100, 12)
        Me.HintLabel.TabIndex = 21
        Me.HintLabel.Text = "画像FileName なし"
        '
        'ReadOnlyCheckBox
        '
        Me.ReadOnlyCheckBox.AutoSize = True
        Me.ReadOnlyCheckBox.Font = New System.Drawing.Font("MS UI Gothic", 15.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ReadOnlyCheckBox.Location = New System.Drawing.Point(18, 323)
        Me.ReadOnlyCheckBox.Name = "CheckBox端位置"
        Me.ReadOnlyCheckBox.Size = New System.Drawing.Size(88, 24)
        Me.ReadOnlyCheckBox.TabIndex = 22
        Me.ReadOnlyCheckBox.Text = "端位置"
        Me.ReadOnlyCheckBox.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.ReadOnlyCheckBox.UseVisualStyleBackColor = True
        '
        'CompressCheckBox
        '
        Me.CompressCheckBox.AutoSize = True
        Me.CompressCheckBox.Font = New System.Drawing.Font("MS UI Gothic", 15.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.CompressCheckBox.Location = New System.Drawing.Point(298, 227)
        Me.CompressCheckBox.Name = "CheckBox拡大率"
        Me.CompressCheckBox.Size = New System.Drawing.Size(88, 24)
        Me.CompressCheckBox.TabIndex = 23
        Me.CompressCheckBox.Text = "拡大率"
        Me.CompressCheckBox.UseVisualStyleBackColor = True
        '
        'LogCheckBox
        '
        Me.LogCheckBox.AutoSize = True
        Me.LogCheckBox.Font = New System.Drawing.Font("MS UI Gothic", 15.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LogCheckBox.Location = New System.Drawing.Point(18, 419)
        Me.LogCheckBox.Name = "CheckBox表示時間"
        Me.LogCheckBox.Size = New System.Drawing.Size(108, 24)
        Me.LogCheckBox.TabIndex = 24
        Me.LogCheckBox.Text = "表示時間"
        Me.LogCheckBox.UseVisualStyleBackColor = True
        '
        'DebugCheckBox
        '
        Me.DebugCheckBox.AutoSize = True
        Me.DebugCheckBox.Font = New System.Drawing.Font("MS UI Gothic", 15.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.DebugCheckBox.Location = New System.Drawing.Point(18, 451)
        Me.DebugCheckBox.Name = "CheckBox透明度"
        Me.DebugCheckBox.Size = New System.Drawing.Size(88, 24)
        Me.DebugCheckBox.TabIndex = 25
        Me.DebugCheckBox.Text = "透明度"
        Me.DebugCheckBox.UseVisualStyleBackColor = True
        '
        'TrimCheckBox
        '
        Me.TrimCheckBox.AutoSize = True
        Me.TrimCheckBox.Font = New System.Drawing.Font("MS UI Gothic", 15.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.TrimCheckBox.Location = New System.Drawing.Point(18, 355)
        Me.TrimCheckBox.Name = "CheckBox形状"
        Me.TrimCheckBox.Size = New System.Drawing.Size(68, 24)
        Me.TrimCheckBox.TabIndex = 26
        Me.TrimCheckBox.Text = "形状"
        Me.TrimCheckBox.UseVisualStyleBackColor = True
        '
        'FlattenCheckBox
        '
        Me.FlattenCheckBox.AutoSize = True
        Me.FlattenCheckBox.Font = New System.Drawing.Font("MS UI Gothic", 15.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FlattenCheckBox.Location = New System.Drawing.Point(298, 259)
        Me.FlattenCheckBox.Name = "CheckBox大きさ"
        Me.FlattenCheckBox.Size = New System.Drawing.Size(77, 24)
        Me.FlattenCheckBox.TabIndex = 27
        Me.FlattenCheckBox.Text = "大きさ"
        Me.FlattenCheckBox.UseVisualStyleBackColor = True
        '
        'ExpandCheckBox
        '
        Me.ExpandCheckBox.AutoSize = True
        Me.ExpandCheckBox.Font = New System.Drawing.Font("MS UI Gothic", 15.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ExpandCheckBox.Location = New System.Drawing.Point(298, 291)
        Me.ExpandCheckBox.Name = "CheckBox中心位置"
        Me.ExpandCheckBox.Size = New System.Drawing.Size(108, 24)
        Me.ExpandCheckBox.TabIndex = 28
        Me.ExpandCheckBox.Text = "中心位置"
        Me.ExpandCheckBox.UseVisualStyleBackColor = True
        '
        'RecursiveCheckBox
        '
        Me.RecursiveCheckBox.AutoSize = True
        Me.RecursiveCheckBox.Font = New System.Drawing.Font("MS UI Gothic", 15.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.RecursiveCheckBox.ForeColor = System.Drawing.Color.Red
        Me.RecursiveCheckBox.Location = New System.Drawing.Point(18, 227)
        Me.RecursiveCheckBox.Name = "CheckBox日本語"
        Me.RecursiveCheckBox.Size = New System.Drawing.Size(91, 24)
        Me.RecursiveCheckBox.TabIndex = 29
        Me.RecursiveCheckBox.Text = "日本語"
        Me.RecursiveCheckBox.UseVisualStyleBackColor = True
        '
        'FilterTextBox
        '
        Me.FilterTextBox.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FilterTextBox.Location = New System.Drawing.Point(298, 483)
        Me.FilterTextBox.MaxLength = 64
        Me.FilterTextBox.Multiline = True
        Me.FilterTextBox.Name = "TextBox1"
        Me.FilterTextBox.Size = New System.Drawing.Size(264, 56)
        Me.FilterTextBox.TabIndex = 30
        Me.FilterTextBox.Text = "半透明Viewer" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "文字表示テスト"
        '
        'ConfirmCheckBox
        '
        Me.ConfirmCheckBox.AutoSize = True
        Me.ConfirmCheckBox.Font = New System.Drawing.Font("MS UI Gothic", 15.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ConfirmCheckBox.Location = New System.Drawing.Point(298, 355)
        Me.ConfirmCheckBox.Name = "CheckBox文字"
        Me.ConfirmCheckBox.Size = New System.Drawing.Size(68, 24)
        Me.ConfirmCheckBox.TabIndex = 31
        Me.ConfirmCheckBox.Text = "文字"
        Me.ConfirmCheckBox.UseVisualStyleBackColor = True
        '
        'FilterLabel
        '
        Me.FilterLabel.Location = New System.Drawing.Point(466, 355)
        Me.FilterLabel.Name = "Label文字透明度"
        Me.FilterLabel.Size = New System.Drawing.Size(96, 23)
        Me.FilterLabel.TabIndex = 33
        Me.FilterLabel.Text = "透明度　 100%"
        Me.FilterLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'SortComboBox
        '
        Me.SortComboBox.Font = New System.Drawing.Font("MS UI Gothic", 15.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.SortComboBox.FormattingEnabled = True
        Me.SortComboBox.Items.AddRange(New Object() {"白", "黒", "赤", "青", "緑", "黄", "水", "紫", "灰", "藍", "橙"})
        Me.SortComboBox.Location = New System.Drawing.Point(410, 387)
        Me.SortComboBox.Name = "ComboBox色"
        Me.SortComboBox.Size = New System.Drawing.Size(56, 28)
        Me.SortComboBox.TabIndex = 34
        '
        'RefreshTimer
        '
        Me.RefreshTimer.Interval = 5000
        '
        'PathTextBox
        '
        Me.PathTextBox.BackColor = System.Drawing.Color.White
        Me.PathTextBox.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.PathTextBox.Location = New System.Drawing.Point(16, 24)
        Me.PathTextBox.MaxLength = 40
        Me.PathTextBox.Multiline = True
        Me.PathTextBox.Name = "TextBoxCopy"
        Me.PathTextBox.ReadOnly = True
        Me.PathTextBox.Size = New System.Drawing.Size(734, 39)
        Me.PathTextBox.TabIndex = 35
        Me.PathTextBox.Text = "111"
        '
        'BrowseButton
        '
        Me.BrowseButton.Font = New System.Drawing.Font("MS UI Gothic", 15.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.BrowseButton.Location = New System.Drawing.Point(298, 91)
        Me.BrowseButton.Name = "Button画像読込"
        Me.BrowseButton.Size = New System.Drawing.Size(112, 48)
        Me.BrowseButton.TabIndex = 36
        Me.BrowseButton.Text = "画像読込"
        Me.BrowseButton.UseVisualStyleBackColor = True
        '
        'CancelButton
        '
        Me.CancelButton.Font = New System.Drawing.Font("MS UI Gothic", 15.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.CancelButton.Location = New System.Drawing.Point(298, 147)
        Me.CancelButton.Name = "Buttonリセット"
        Me.CancelButton.Size = New System.Drawing.Size(112, 48)
        Me.CancelButton.TabIndex = 37
        Me.CancelButton.Text = "リセット"
        Me.CancelButton.UseVisualStyleBackColor = True
        '
        'OpenDialog
        '
        Me.OpenDialog.FileName = "OpenFileDialog1"
        '
        'ResetButton
        '
        Me.ResetButton.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ResetButton.Location = New System.Drawing.Point(530, 147)
        Me.ResetButton.Name = "Buttonオプションコピー"
        Me.ResetButton.Size = New System.Drawing.Size(110, 48)
        Me.ResetButton.TabIndex = 38
        Me.ResetButton.Text = "オプション" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "コピー"
        Me.ResetButton.UseVisualStyleBackColor = True
        '
        'OpacityScrollBar
        '
        Me.OpacityScrollBar.Location = New System.Drawing.Point(466, 291)
        Me.OpacityScrollBar.Maximum = 109
        Me.OpacityScrollBar.Name = "HScrollBarX"
        Me.OpacityScrollBar.Size = New System.Drawing.Size(96, 24)
        Me.OpacityScrollBar.TabIndex = 39
        '
        'TopMostCheckBox
        '
        Me.TopMostCheckBox.AutoSize = True
        Me.TopMostCheckBox.Font = New System.Drawing.Font("MS UI Gothic", 15.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.TopMostCheckBox.ForeColor = System.Drawing.Color.Red
        Me.TopMostCheckBox.Location = New System.Drawing.Point(114, 227)
        Me.TopMostCheckBox.Name = "CheckBoxスクロールバー"
        Me.TopMostCheckBox.Size = New System.Drawing.Size(143, 24)
        Me.TopMostCheckBox.TabIndex = 40
        Me.TopMostCheckBox.Text = "スクロールバー"
        Me.TopMostCheckBox.UseVisualStyleBackColor = True
        '
        'ZoomScrollBar
        '
        Me.ZoomScrollBar.Location = New System.Drawing.Point(466, 227)
        Me.ZoomScrollBar.Maximum = 209
        Me.ZoomScrollBar.Minimum = 1
        Me.ZoomScrollBar.Name = "HScrollBar拡大率"
        Me.ZoomScrollBar.Size = New System.Drawing.Size(96, 24)
        Me.ZoomScrollBar.TabIndex = 41
        Me.ZoomScrollBar.Value = 1
        '
        'PanScrollBar
        '
        Me.PanScrollBar.Location = New System.Drawing.Point(466, 259)
        Me.PanScrollBar.Maximum = 109
        Me.PanScrollBar.Minimum = 1
        Me.PanScrollBar.Name = "HScrollBar大きさ"
        Me.PanScrollBar.Size = New System.Drawing.Size(96, 24)
        Me.PanScrollBar.TabIndex = 42
        Me.PanScrollBar.Value = 1
        '
        'BrightnessScrollBar
        '
        Me.BrightnessScrollBar.Location = New System.Drawing.Point(466, 323)
        Me.BrightnessScrollBar.Maximum = 109
        Me.BrightnessScrollBar.Name = "HScrollBarY"
        Me.BrightnessScrollBar.Size = New System.Drawing.Size(96, 24)
        Me.BrightnessScrollBar.TabIndex = 43
        '
        'ContrastScrollBar
        '
        Me.ContrastScrollBar.Location = New System.Drawing.Point(466, 355)
        Me.ContrastScrollBar.Maximum = 109
        Me.ContrastScrollBar.Minimum = 1
        Me.ContrastScrollBar.Name = "HScrollBar文字透明度"
        Me.ContrastScrollBar.Size = New System.Drawing.Size(96, 24)
        Me.ContrastScrollBar.TabIndex = 44
        Me.ContrastScrollBar.Value = 1
        '
        'SaturationScrollBar
        '
        Me.SaturationScrollBar.Location = New System.Drawing.Point(178, 419)
        Me.SaturationScrollBar.Maximum = 39
        Me.SaturationScrollBar.Minimum = 1
        Me.SaturationScrollBar.Name = "HScrollBar表示時間"
        Me.SaturationScrollBar.Size = New System.Drawing.Size(96, 24)
        Me.SaturationScrollBar.TabIndex = 45
        Me.SaturationScrollBar.Value = 1
        '
        'HueScrollBar
        '
        Me.HueScrollBar.Location = New System.Drawing.Point(178, 451)
        Me.HueScrollBar.Maximum = 109
        Me.HueScrollBar.Minimum = 1
        Me.HueScrollBar.Name = "HScrollBar透明度"
        Me.HueScrollBar.Size = New System.Drawing.Size(96, 24)
        Me.HueScrollBar.TabIndex = 46
        Me.HueScrollBar.Value = 1
        '
        'ZoomLabel
        '
        Me.ZoomLabel.BackColor = System.Drawing.Color.Yellow
        Me.ZoomLabel.Location = New System.Drawing.Point(290, 83)
        Me.ZoomLabel.Name = "Label点滅"
        Me.ZoomLabel.Size = New System.Drawing.Size(128, 64)
        Me.ZoomLabel.TabIndex = 47
        '
        'AutoRefreshTimer
        '
        Me.AutoRefreshTimer.Enabled = True
        Me.AutoRefreshTimer.Interval = 500
        '
        'ThemeComboBox
        '
        Me.ThemeComboBox.Font = New System.Drawing.Font("MS UI Gothic", 15.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ThemeComboBox.FormattingEnabled = True
        Me.ThemeComboBox.Items.AddRange(New Object() {"白", "黒", "赤", "青", "緑", "黄", "水", "紫", "灰", "藍", "橙"})
        Me.ThemeComboBox.Location = New System.Drawing.Point(466, 387)
        Me.ThemeComboBox.Name = "ComboBox色2"
        Me.ThemeComboBox.Size = New System.Drawing.Size(56, 28)
        Me.ThemeComboBox.TabIndex = 48
        Me.ThemeComboBox.Visible = False
        '
        'LanguageComboBox
        '
        Me.LanguageComboBox.Font = New System.Drawing.Font("MS UI Gothic", 15.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LanguageComboBox.FormattingEnabled = True
        Me.LanguageComboBox.Items.AddRange(New Object() {"白", "黒", "赤", "青", "緑", "黄", "水", "紫", "灰", "藍", "橙"})
        Me.LanguageComboBox.Location = New System.Drawing.Point(522, 387)
        Me.LanguageComboBox.Name = "ComboBox色3"
        Me.LanguageComboBox.Size = New System.Drawing.Size(56, 28)
        Me.LanguageComboBox.TabIndex = 49
        Me.LanguageComboBox.Visible = False
        '
        'ShowGridCheckBox
        '
        Me.ShowGridCheckBox.AutoSize = True
        Me.ShowGridCheckBox.Font = New System.Drawing.Font("MS UI Gothic", 15.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ShowGridCheckBox.Location = New System.Drawing.Point(8, 8)
        Me.ShowGridCheckBox.Name = "CheckBoxFont"
        Me.ShowGridCheckBox.Size = New System.Drawing.Size(84, 24)
        Me.ShowGridCheckBox.TabIndex = 50
        Me.ShowGridCheckBox.Text = "フォント"
        Me.ShowGridCheckBox.UseVisualStyleBackColor = True
        '
        'DetailLabel
        '
        Me.DetailLabel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.DetailLabel.Font = New System.Drawing.Font("MS UI Gothic", 13.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.DetailLabel.Location = New System.Drawing.Point(120, 10)
        Me.DetailLabel.Name = "LabelFont"
        Me.DetailLabel.Size = New System.Drawing.Size(160, 32)
        Me.DetailLabel.TabIndex = 51
        Me.DetailLabel.Text = "Label1"
        '
        'ItalicCheckBox
        '
        Me.ItalicCheckBox.AutoSize = True
        Me.ItalicCheckBox.Font = New System.Drawing.Font("MS UI Gothic", 13.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ItalicCheckBox.Location = New System.Drawing.Point(8, 40)
        Me.ItalicCheckBox.Name = "CheckBoxBold"
        Me.ItalicCheckBox.Size = New System.Drawing.Size(39, 22)
        Me.ItalicCheckBox.TabIndex = 52
        Me.ItalicCheckBox.Text = "B"
        Me.ItalicCheckBox.UseVisualStyleBackColor = True
        '
        'BoldCheckBox
        '
        Me.BoldCheckBox.AutoSize = True
        Me.BoldCheckBox.Font = New System.Drawing.Font("MS UI Gothic", 13.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.BoldCheckBox.Location = New System.Drawing.Point(48, 40)
        Me.BoldCheckBox.Name = "CheckBoxItalic"
        Me.BoldCheckBox.Size = New System.Drawing.Size(31, 22)
        Me.BoldCheckBox.TabIndex = 53
        Me.BoldCheckBox.Text = "I"
        Me.BoldCheckBox.UseVisualStyleBackColor = True
        '
        'UnderlineCheckBox
        '
        Me.UnderlineCheckBox.AutoSize = True
        Me.UnderlineCheckBox.Font = New System.Drawing.Font("MS UI Gothic", 13.0!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.UnderlineCheckBox.Location = New System.Drawing.Point(88, 40)
        Me.UnderlineCheckBox.Name = "CheckBoxUnderLine"
        Me.UnderlineCheckBox.Size = New System.Drawing.Size(39, 22)
        Me.UnderlineCheckBox.TabIndex = 54
        Me.UnderlineCheckBox.Text = "U"
        Me.UnderlineCheckBox.UseVisualStyleBackColor = True
        '
        'ContentPanel
        '
        Me.ContentPanel.Controls.Add(Me.DetailLabel)
        Me.ContentPanel.Controls.Add(Me.UnderlineCheckBox)
        Me.ContentPanel.Controls.Add(Me.ShowGridCheckBox)
        Me.ContentPanel.Controls.Add(Me.BoldCheckBox)
        Me.ContentPanel.Controls.Add(Me.ItalicCheckBox)
        Me.ContentPanel.Location = New System.Drawing.Point(290, 419)
        Me.ContentPanel.Name = "PanelFont"
        Me.ContentPanel.Size = New System.Drawing.Size(296, 64)
        Me.ContentPanel.TabIndex = 55
        '
        'ShowToolbarCheckBox
        '
        Me.ShowToolbarCheckBox.AutoSize = True
        Me.ShowToolbarCheckBox.Font = New System.Drawing.Font("MS UI Gothic", 15.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ShowToolbarCheckBox.Location = New System.Drawing.Point(18, 483)
        Me.ShowToolbarCheckBox.Name = "CheckBox時計"
        Me.ShowToolbarCheckBox.Size = New System.Drawing.Size(68, 24)
        Me.ShowToolbarCheckBox.TabIndex = 56
        Me.ShowToolbarCheckBox.Text = "時計"
        Me.ShowToolbarCheckBox.UseVisualStyleBackColor = True
        '
        'ShowStatusCheckBox
        '
        Me.ShowStatusCheckBox.AutoSize = True
        Me.ShowStatusCheckBox.Enabled = False
        Me.ShowStatusCheckBox.Font = New System.Drawing.Font("MS UI Gothic", 15.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ShowStatusCheckBox.Location = New System.Drawing.Point(106, 483)
        Me.ShowStatusCheckBox.Name = "CheckBox目盛り"
        Me.ShowStatusCheckBox.Size = New System.Drawing.Size(68, 24)
        Me.ShowStatusCheckBox.TabIndex = 57
        Me.ShowStatusCheckBox.Text = "目盛"
        Me.ShowStatusCheckBox.UseVisualStyleBackColor = True
        '
        'ShowRulerCheckBox
        '
        Me.ShowRulerCheckBox.AutoSize = True
        Me.ShowRulerCheckBox.Enabled = False
        Me.ShowRulerCheckBox.Font = New System.Drawing.Font("MS UI Gothic", 15.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ShowRulerCheckBox.Location = New System.Drawing.Point(178, 483)
        Me.ShowRulerCheckBox.Name = "CheckBoxデジタル"
        Me.ShowRulerCheckBox.Size = New System.Drawing.Size(68, 24)
        Me.ShowRulerCheckBox.TabIndex = 58
        Me.ShowRulerCheckBox.Text = "数字"
        Me.ShowRulerCheckBox.UseVisualStyleBackColor = True
        '
        'WordWrapCheckBox
        '
        Me.WordWrapCheckBox.AutoSize = True
        Me.WordWrapCheckBox.Enabled = False
        Me.WordWrapCheckBox.Font = New System.Drawing.Font("MS UI Gothic", 15.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.WordWrapCheckBox.Location = New System.Drawing.Point(242, 483)
        Me.WordWrapCheckBox.Name = "CheckBox秒"
        Me.WordWrapCheckBox.Size = New System.Drawing.Size(48, 24)
        Me.WordWrapCheckBox.TabIndex = 59
        Me.WordWrapCheckBox.Text = "秒"
        Me.WordWrapCheckBox.UseVisualStyleBackColor = True
        '
        'ExportButton
        '
        Me.ExportButton.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ExportButton.Location = New System.Drawing.Point(418, 91)
        Me.ExportButton.Name = "Buttont短切作成"
        Me.ExportButton.Size = New System.Drawing.Size(104, 48)
        Me.ExportButton.TabIndex = 60
        Me.ExportButton.Text = "短切作成"
        Me.ExportButton.UseVisualStyleBackColor = True
        '
        'ArchiveCheckBox
        '
        Me.ArchiveCheckBox.AutoSize = True
        Me.ArchiveCheckBox.Font = New System.Drawing.Font("MS UI Gothic", 15.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ArchiveCheckBox.Location = New System.Drawing.Point(18, 515)
        Me.ArchiveCheckBox.Name = "CheckBox即保存終了"
        Me.ArchiveCheckBox.Size = New System.Drawing.Size(128, 24)
        Me.ArchiveCheckBox.TabIndex = 61
        Me.ArchiveCheckBox.Text = "即保存終了"
        Me.ArchiveCheckBox.UseVisualStyleBackColor = True
        '
        'DeleteButton
        '
        Me.DeleteButton.Enabled = False
        Me.DeleteButton.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.DeleteButton.Location = New System.Drawing.Point(418, 147)
        Me.DeleteButton.Name = "Button画像付短切作成"
        Me.DeleteButton.Size = New System.Drawing.Size(104, 48)
        Me.DeleteButton.TabIndex = 62
        Me.DeleteButton.Text = "画像固定" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "短切作成"
        Me.DeleteButton.UseVisualStyleBackColor = True
        '
        'NotifyCheckBox
        '
        Me.NotifyCheckBox.AutoSize = True
        Me.NotifyCheckBox.Font = New System.Drawing.Font("MS UI Gothic", 15.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.NotifyCheckBox.Location = New System.Drawing.Point(146, 515)
        Me.NotifyCheckBox.Name = "CheckBox時間計測"
        Me.NotifyCheckBox.Size = New System.Drawing.Size(108, 24)
        Me.NotifyCheckBox.TabIndex = 63
        Me.NotifyCheckBox.Text = "時間計測"
        Me.NotifyCheckBox.UseVisualStyleBackColor = True
        '
        'StatusTimer
        '
        Me.StatusTimer.Enabled = True
        Me.StatusTimer.Interval = 500
        '
        'EnabledCheckBox
        '
        Me.EnabledCheckBox.AutoSize = True
        Me.EnabledCheckBox.Font = New System.Drawing.Font("MS UI Gothic", 15.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.EnabledCheckBox.Location = New System.Drawing.Point(298, 203)
        Me.EnabledCheckBox.Name = "CheckBoxセピア"
        Me.EnabledCheckBox.Size = New System.Drawing.Size(74, 24)
        Me.EnabledCheckBox.TabIndex = 66
        Me.EnabledCheckBox.Text = "セピア"
        Me.EnabledCheckBox.UseVisualStyleBackColor = True
        Me.EnabledCheckBox.Visible = False
        '
        'PreviewCheckBox
        '
        Me.PreviewCheckBox.AutoSize = True
        Me.PreviewCheckBox.Font = New System.Drawing.Font("MS UI Gothic", 15.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.PreviewCheckBox.Location = New System.Drawing.Point(378, 203)
        Me.PreviewCheckBox.Name = "CheckBox白黒"
        Me.PreviewCheckBox.Size = New System.Drawing.Size(68, 24)
        Me.PreviewCheckBox.TabIndex = 67
        Me.PreviewCheckBox.Text = "白黒"
        Me.PreviewCheckBox.UseVisualStyleBackColor = True
        Me.PreviewCheckBox.Visible = False
        '
        'HelpButton
        '
        Me.HelpButton.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.HelpButton.Location = New System.Drawing.Point(648, 92)
        Me.HelpButton.Name = "Button色々"
        Me.HelpButton.Size = New System.Drawing.Size(104, 48)
        Me.HelpButton.TabIndex = 68
        Me.HelpButton.Text = "サンプル" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "短切"
        Me.HelpButton.UseVisualStyleBackColor = True
        '
        'PaletteCheck
        '
        Me.PaletteCheck.AutoSize = True
        Me.PaletteCheck.Font = New System.Drawing.Font("MS UI Gothic", 15.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.PaletteCheck.Location = New System.Drawing.Point(18, 387)
        Me.PaletteCheck.Name = "CheckBox色合い"
        Me.PaletteCheck.Size = New System.Drawing.Size(84, 24)
        Me.PaletteCheck.TabIndex = 69
        Me.PaletteCheck.Text = "色合い"
        Me.PaletteCheck.UseVisualStyleBackColor = True
        '
        'ColorModeBox
        '
        Me.ColorModeBox.Font = New System.Drawing.Font("MS UI Gothic", 15.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ColorModeBox.FormattingEnabled = True
        Me.ColorModeBox.Items.AddRange(New Object() {"通常色", "白黒(グレー)", "セピア調", "パレット1", "パレット2", "パレット3", "パレット4", "パレット5"})
        Me.ColorModeBox.Location = New System.Drawing.Point(122, 387)
        Me.ColorModeBox.Name = "ComboBox色合い"
        Me.ColorModeBox.Size = New System.Drawing.Size(120, 28)
        Me.ColorModeBox.TabIndex = 70
        '
        'LaunchButton
        '
        Me.LaunchButton.Location = New System.Drawing.Point(648, 147)
        Me.LaunchButton.Name = "Buttonスタートアップ"
        Me.LaunchButton.Size = New System.Drawing.Size(104, 48)
        Me.LaunchButton.TabIndex = 71
        Me.LaunchButton.Text = "ｽﾀｰﾄｱｯﾌﾟに登録" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "して自動起動"
        Me.LaunchButton.UseVisualStyleBackColor = True
        '
        'TypeCheck
        '
        Me.TypeCheck.AutoSize = True
        Me.TypeCheck.Font = New System.Drawing.Font("MS UI Gothic", 15.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.TypeCheck.Location = New System.Drawing.Point(592, 227)
        Me.TypeCheck.Name = "CheckBox型"
        Me.TypeCheck.Size = New System.Drawing.Size(48, 24)
        Me.TypeCheck.TabIndex = 72
        Me.TypeCheck.Text = "型"
        Me.TypeCheck.UseVisualStyleBackColor = True
        '
        'TypeValueBox
        '
        Me.TypeValueBox.Font = New System.Drawing.Font("MS UI Gothic", 15.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.TypeValueBox.Location = New System.Drawing.Point(646, 227)
        Me.TypeValueBox.Maximum = New Decimal(New Integer() {9, 0, 0, 0})
        Me.TypeValueBox.Name = "NumericUpDown型番号"
        Me.TypeValueBox.Size = New System.Drawing.Size(56, 27)
        Me.TypeValueBox.TabIndex = 73
        Me.TypeValueBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.TypeValueBox.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'OutlineCheck
        '
        Me.OutlineCheck.AutoSize = True
        Me.OutlineCheck.Font = New System.Drawing.Font("MS UI Gothic", 15.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.OutlineCheck.Location = New System.Drawing.Point(592, 259)
        Me.OutlineCheck.Name = "CheckBox型反転"
        Me.OutlineCheck.Size = New System.Drawing.Size(88, 24)
        Me.OutlineCheck.TabIndex = 74
        Me.OutlineCheck.Text = "型反転"
        Me.OutlineCheck.UseVisualStyleBackColor = True
        '
        'PreviewPicture
        '
        Me.PreviewPicture.Location = New System.Drawing.Point(592, 366)
        Me.PreviewPicture.Name = "PictureBox型"
        Me.PreviewPicture.Size = New System.Drawing.Size(160, 128)
        Me.PreviewPicture.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PreviewPicture.TabIndex = 75
        Me.PreviewPicture.TabStop = False
        '
        'ClockCheck
        '
        Me.ClockCheck.AutoSize = True
        Me.ClockCheck.Font = New System.Drawing.Font("MS UI Gothic", 15.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ClockCheck.Location = New System.Drawing.Point(592, 515)
        Me.ClockCheck.Name = "CheckBox型読み込み"
        Me.ClockCheck.Size = New System.Drawing.Size(124, 24)
        Me.ClockCheck.TabIndex = 76
        Me.ClockCheck.Text = "型読み込み"
        Me.ClockCheck.UseVisualStyleBackColor = True
        '
        'FullScreenCheck
        '
        Me.FullScreenCheck.AutoSize = True
        Me.FullScreenCheck.Font = New System.Drawing.Font("MS UI Gothic", 15.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FullScreenCheck.Location = New System.Drawing.Point(592, 291)
        Me.FullScreenCheck.Name = "CheckBox最低透明度"
        Me.FullScreenCheck.Size = New System.Drawing.Size(148, 24)
        Me.FullScreenCheck.TabIndex = 77
        Me.FullScreenCheck.Text = "型最低透明度"
        Me.FullScreenCheck.UseVisualStyleBackColor = True
        '
        'OpacityBox
        '
        Me.OpacityBox.Font = New System.Drawing.Font("MS UI Gothic", 15.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.OpacityBox.Increment = New Decimal(New Integer() {5, 0, 0, 0})
        Me.OpacityBox.Location = New System.Drawing.Point(410, 355)
        Me.OpacityBox.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.OpacityBox.Name = "NumericUpDown文字透明度"
        Me.OpacityBox.Size = New System.Drawing.Size(56, 27)
        Me.OpacityBox.TabIndex = 32
        Me.OpacityBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.OpacityBox.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'TextOpacityBox
        '
        Me.TextOpacityBox.Font = New System.Drawing.Font("MS UI Gothic", 15.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.TextOpacityBox.Increment = New Decimal(New Integer() {5, 0, 0, 0})
        Me.TextOpacityBox.Location = New System.Drawing.Point(592, 324)
        Me.TextOpacityBox.Name = "NumericUpDown型最低透明度"
        Me.TextOpacityBox.Size = New System.Drawing.Size(56, 27)
        Me.TextOpacityBox.TabIndex = 78
        Me.TextOpacityBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'ScaleScrollBar
        '
        Me.ScaleScrollBar.Location = New System.Drawing.Point(651, 326)
        Me.ScaleScrollBar.Maximum = 109
        Me.ScaleScrollBar.Name = "HScrollBar最低透明度"
        Me.ScaleScrollBar.Size = New System.Drawing.Size(96, 24)
        Me.ScaleScrollBar.TabIndex = 79
        Me.ScaleScrollBar.Value = 1
        '
        'OpacityLabel
        '
        Me.OpacityLabel.Location = New System.Drawing.Point(646, 327)
        Me.OpacityLabel.Name = "Label最低透明度"
        Me.OpacityLabel.Size = New System.Drawing.Size(79, 23)
        Me.OpacityLabel.TabIndex = 80
        Me.OpacityLabel.Text = "X　 100%"
        Me.OpacityLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ValueLabel
        '
        Me.ValueLabel.BackColor = System.Drawing.Color.Yellow
        Me.ValueLabel.Font = New System.Drawing.Font("MS UI Gothic", 14.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ValueLabel.ForeColor = System.Drawing.Color.Red
        Me.ValueLabel.Location = New System.Drawing.Point(240, 8)
        Me.ValueLabel.Name = "LabelOverFlow"
        Me.ValueLabel.Size = New System.Drawing.Size(512, 56)
        Me.ValueLabel.TabIndex = 81
        Me.ValueLabel.Text = """起動時刻管理.EXE""で使うにはオプションのコマンドが長めです" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "起動時刻管理で文字が溢れて登録でき" &
    "ない可能性があります"
        Me.ValueLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.ValueLabel.Visible = False
        '
        'TimerLabel
        '
        Me.TimerLabel.BackColor = System.Drawing.Color.Red
        Me.TimerLabel.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.TimerLabel.ForeColor = System.Drawing.Color.Yellow
        Me.TimerLabel.Location = New System.Drawing.Point(648, 64)
        Me.TimerLabel.Name = "Label長し"
        Me.TimerLabel.Size = New System.Drawing.Size(100, 24)
        Me.TimerLabel.TabIndex = 82
        Me.TimerLabel.Text = "文字長し"
        Me.TimerLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.TimerLabel.Visible = False
        '
        'StatusLabel2
        '
        Me.StatusLabel2.Location = New System.Drawing.Point(688, 48)
        Me.StatusLabel2.Name = "Label文字長さ"
        Me.StatusLabel2.Size = New System.Drawing.Size(60, 16)
        Me.StatusLabel2.TabIndex = 83
        Me.StatusLabel2.Text = "1000文字"
        Me.StatusLabel2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'MainForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(766, 557)
        Me.Controls.Add(Me.ValueLabel)
        Me.Controls.Add(Me.StatusLabel2)
        Me.Controls.Add(Me.TimerLabel)
        Me.Controls.Add(Me.PreviewPictureBox)
        Me.Controls.Add(Me.OpacityLabel)
        Me.Controls.Add(Me.ScaleScrollBar)
        Me.Controls.Add(Me.TextOpacityBox)
        Me.Controls.Add(Me.FullScreenCheck)
        Me.Controls.Add(Me.ClockCheck)
        Me.Controls.Add(Me.PreviewPicture)
        Me.Controls.Add(Me.OutlineCheck)
        Me.Controls.Add(Me.TypeValueBox)
        Me.Controls.Add(Me.TypeCheck)
        Me.Controls.Add(Me.LaunchButton)
        Me.Controls.Add(Me.ColorModeBox)
        Me.Controls.Add(Me.PaletteCheck)
        Me.Controls.Add(Me.HelpButton)
        Me.Controls.Add(Me.PreviewCheckBox)
        Me.Controls.Add(Me.EnabledCheckBox)
        Me.Controls.Add(Me.NotifyCheckBox)
        Me.Controls.Add(Me.DeleteButton)
        Me.Controls.Add(Me.ArchiveCheckBox)
        Me.Controls.Add(Me.ExportButton)
        Me.Controls.Add(Me.WordWrapCheckBox)
        Me.Controls.Add(Me.ShowRulerCheckBox)
        Me.Controls.Add(Me.ShowStatusCheckBox)
        Me.Controls.Add(Me.ShowToolbarCheckBox)
        Me.Controls.Add(Me.ContentPanel)
        Me.Controls.Add(Me.LanguageComboBox)
        Me.Controls.Add(Me.ThemeComboBox)
        Me.Controls.Add(Me.HueScrollBar)
        Me.Controls.Add(Me.SaturationScrollBar)
        Me.Controls.Add(Me.ContrastScrollBar)
        Me.Controls.Add(Me.BrightnessScrollBar)
        Me.Controls.Add(Me.PanScrollBar)
        Me.Controls.Add(Me.ZoomScrollBar)
        Me.Controls.Add(Me.TopMostCheckBox)
        Me.Controls.Add(Me.OpacityScrollBar)
        Me.Controls.Add(Me.ResetButton)
        Me.Controls.Add(Me.CancelButton)
        Me.Controls.Add(Me.BrowseButton)
        Me.Controls.Add(Me.PathTextBox)
        Me.Controls.Add(Me.SortComboBox)
        Me.Controls.Add(Me.FilterLabel)
        Me.Controls.Add(Me.OpacityBox)
        Me.Controls.Add(Me.ConfirmCheckBox)
        Me.Controls.Add(Me.FilterTextBox)
        Me.Controls.Add(Me.FlattenCheckBox)
        Me.Controls.Add(Me.TrimCheckBox)
        Me.Controls.Add(Me.DebugCheckBox)
        Me.Controls.Add(Me.CompressCheckBox)
        Me.Controls.Add(Me.ReadOnlyCheckBox)
        Me.Controls.Add(Me.HintLabel)
        Me.Controls.Add(Me.NoteLabel)
        Me.Controls.Add(Me.TimeoutNumeric)
        Me.Controls.Add(Me.TimeoutLabel)
        Me.Controls.Add(Me.ThreadsNumeric)
        Me.Controls.Add(Me.ThreadsLabel)
        Me.Controls.Add(Me.ShowHiddenCheckBox)
        Me.Controls.Add(Me.AutoSaveCheckBox)
        Me.Controls.Add(Me.QualityNumeric)
        Me.Controls.Add(Me.QualityLabel)
        Me.Controls.Add(Me.EnableCacheCheckBox)
        Me.Controls.Add(Me.FormatComboBox)
        Me.Controls.Add(Me.ShowBorderCheckBox)
        Me.Controls.Add(Me.MarginLabel)
        Me.Controls.Add(Me.MarginNumeric)
        Me.Controls.Add(Me.WidthLabel)
        Me.Controls.Add(Me.HeightNumeric)
        Me.Controls.Add(Me.WidthNumeric)
        Me.Controls.Add(Me.StatusLabel)
        Me.Controls.Add(Me.ModeComboBox)
        Me.Controls.Add(Me.RunButton)
        Me.Controls.Add(Me.ExpandCheckBox)
        Me.Controls.Add(Me.LogCheckBox)
        Me.Controls.Add(Me.RecursiveCheckBox)
        Me.Controls.Add(Me.ZoomLabel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "FormMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Viewerコマンド設定"
        CType(Me.PreviewPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.WidthNumeric, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.HeightNumeric, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MarginNumeric, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.QualityNumeric, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ThreadsNumeric, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TimeoutNumeric, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ContentPanel.ResumeLayout(False)
        Me.ContentPanel.PerformLayout()
        CType(Me.TypeValueBox, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PreviewPicture, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.OpacityBox, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TextOpacityBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class

Partial Class MainForm
    Inherits System.Windows.Forms.Form

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me._components = New System.ComponentModel.Container
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.TabPageファイル読込 = New System.Windows.Forms.TabPage
        Me.RichTextBox_AllFileNameのみ = New System.Windows.Forms.RichTextBox
        Me.TextBoxAllFileNameのみ = New System.Windows.Forms.TextBox
        Me.ContextMenuStripなし = New System.Windows.Forms.ContextMenuStrip(Me._components)
        Me.RichTextBox_AllFile = New System.Windows.Forms.RichTextBox
        Me.Panel検索 = New System.Windows.Forms.Panel
        Me.CheckBoxフォルダを開く = New System.Windows.Forms.CheckBox
        Me.CheckBoxファイルを開く = New System.Windows.Forms.CheckBox
        Me.ComboBox検索フォルダ = New System.Windows.Forms.ComboBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.Button検索開始 = New System.Windows.Forms.Button
        Me.ComboBox拡張子 = New System.Windows.Forms.ComboBox
        Me.TextBox拡張子 = New System.Windows.Forms.TextBox
        Me.CheckBox拡張子指定 = New System.Windows.Forms.CheckBox
        Me.CheckBoxファイル名のみ = New System.Windows.Forms.CheckBox
        Me.PictureBox画像 = New System.Windows.Forms.PictureBox
        Me.LabelRootFolda = New System.Windows.Forms.Label
        Me.Label検索数 = New System.Windows.Forms.Label
        Me.TextBoxAllFile = New System.Windows.Forms.TextBox
        Me.TabPage簡易タイマー = New System.Windows.Forms.TabPage
        Me.Button_説明書_簡易タイマー = New System.Windows.Forms.Button
        Me.Button簡易タイマー記憶 = New System.Windows.Forms.Button
        Me.Label簡易タイマー_実行FullString = New System.Windows.Forms.Label
        Me.TextBox簡易タイマーOption = New System.Windows.Forms.TextBox
        Me.CheckBox簡易タイマー_ファイルなし = New System.Windows.Forms.CheckBox
        Me.CheckBox簡易タイマー_コマンドなし = New System.Windows.Forms.CheckBox
        Me.Button簡易タイマー実行 = New System.Windows.Forms.Button
        Me.Label簡易タイマーFileName = New System.Windows.Forms.Label
        Me.Panel11 = New System.Windows.Forms.Panel
        Me.CheckBox簡易タイマー_終了時刻 = New System.Windows.Forms.CheckBox
        Me.NumericUpDown簡易タイマー_終了秒 = New System.Windows.Forms.NumericUpDown
        Me.Label簡易タイマー_終了時刻 = New System.Windows.Forms.Label
        Me.NumericUpDown簡易タイマー_終了分 = New System.Windows.Forms.NumericUpDown
        Me.NumericUpDown簡易タイマー_終了時 = New System.Windows.Forms.NumericUpDown
        Me.Label29 = New System.Windows.Forms.Label
        Me.Label37 = New System.Windows.Forms.Label
        Me.Panel10 = New System.Windows.Forms.Panel
        Me.NumericUpDown簡易タイマー_タイマー秒 = New System.Windows.Forms.NumericUpDown
        Me.CheckBox簡易タイマー_タイマー時間 = New System.Windows.Forms.CheckBox
        Me.Label簡易タイマー_タイマー時間 = New System.Windows.Forms.Label
        Me.NumericUpDown簡易タイマー_タイマー分 = New System.Windows.Forms.NumericUpDown
        Me.NumericUpDown簡易タイマー_タイマー時 = New System.Windows.Forms.NumericUpDown
        Me.Label23 = New System.Windows.Forms.Label
        Me.Label24 = New System.Windows.Forms.Label
        Me.TabPage短時音楽 = New System.Windows.Forms.TabPage
        Me.TabControl2 = New System.Windows.Forms.TabControl
        Me.TabPage開始終了 = New System.Windows.Forms.TabPage
        Me.Panel5 = New System.Windows.Forms.Panel
        Me.NumericUpDown短時音楽_開始秒 = New System.Windows.Forms.NumericUpDown
        Me.CheckBox短時音楽_開始時間 = New System.Windows.Forms.CheckBox
        Me.Label短時音楽_開始時間 = New System.Windows.Forms.Label
        Me.NumericUpDown短時音楽_開始分 = New System.Windows.Forms.NumericUpDown
        Me.NumericUpDown短時音楽_開始時 = New System.Windows.Forms.NumericUpDown
        Me.Label19 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.Panel6 = New System.Windows.Forms.Panel
        Me.CheckBox短時音楽_終了時間 = New System.Windows.Forms.CheckBox
        Me.NumericUpDown短時音楽_終了秒 = New System.Windows.Forms.NumericUpDown
        Me.Label短時音楽_終了時間 = New System.Windows.Forms.Label
        Me.NumericUpDown短時音楽_終了分 = New System.Windows.Forms.NumericUpDown
        Me.NumericUpDown短時音楽_終了時 = New System.Windows.Forms.NumericUpDown
        Me.Label20 = New System.Windows.Forms.Label
        Me.Label11 = New System.Windows.Forms.Label
        Me.TabPage演奏時間 = New System.Windows.Forms.TabPage
        Me.Panel7 = New System.Windows.Forms.Panel
        Me.CheckBox短時音楽_位置指定 = New System.Windows.Forms.CheckBox
        Me.CheckBox短時音楽_一曲全部 = New System.Windows.Forms.CheckBox
        Me.Label13 = New System.Windows.Forms.Label
        Me.NumericUpDown短時音楽_繰り返し = New System.Windows.Forms.NumericUpDown
        Me.CheckBox短時音楽_繰り返し = New System.Windows.Forms.CheckBox
        Me.Label10 = New System.Windows.Forms.Label
        Me.NumericUpDown短時音楽_終了位置 = New System.Windows.Forms.NumericUpDown
        Me.Label12 = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.NumericUpDown短時音楽_開始位置 = New System.Windows.Forms.NumericUpDown
        Me.Label6 = New System.Windows.Forms.Label
        Me.NumericUpDown短時音楽_補正 = New System.Windows.Forms.NumericUpDown
        Me.CheckBox短時音楽_補正 = New System.Windows.Forms.CheckBox
        Me.Label9 = New System.Windows.Forms.Label
        Me.NumericUpDown短時音楽_演奏秒 = New System.Windows.Forms.NumericUpDown
        Me.Label15 = New System.Windows.Forms.Label
        Me.Label16 = New System.Windows.Forms.Label
        Me.Label短時音楽_演奏秒 = New System.Windows.Forms.Label
        Me.Label短時音楽_補正 = New System.Windows.Forms.Label
        Me.Button_説明書_短時音楽 = New System.Windows.Forms.Button
        Me.Button短時音楽記憶 = New System.Windows.Forms.Button
        Me.Label短時音楽_実行FullString = New System.Windows.Forms.Label
        Me.TextBox短時音楽Option = New System.Windows.Forms.TextBox
        Me.Label短時音楽FileName = New System.Windows.Forms.Label
        Me.CheckBox短時音楽_ファイルなし = New System.Windows.Forms.CheckBox
        Me.CheckBox短時音楽_コマンドなし = New System.Windows.Forms.CheckBox
        Me.Button短時音楽実行 = New System.Windows.Forms.Button
        Me.TabPage短時動画 = New System.Windows.Forms.TabPage
        Me.Button_説明書_短時動画 = New System.Windows.Forms.Button
        Me.Button短時動画記憶 = New System.Windows.Forms.Button
        Me.CheckBox短時動画_ファイルなし = New System.Windows.Forms.CheckBox
        Me.CheckBox短時動画_コマンドなし = New System.Windows.Forms.CheckBox
        Me.Label短時動画_実行FullString = New System.Windows.Forms.Label
        Me.TextBox短時動画Option = New System.Windows.Forms.TextBox
        Me.Panel9 = New System.Windows.Forms.Panel
        Me.Label動画秒 = New System.Windows.Forms.Label
        Me.Label14 = New System.Windows.Forms.Label
        Me.Label17 = New System.Windows.Forms.Label
        Me.Label18 = New System.Windows.Forms.Label
        Me.Label22 = New System.Windows.Forms.Label
        Me.NumericUpDown短時動画_開始秒 = New System.Windows.Forms.NumericUpDown
        Me.Label21 = New System.Windows.Forms.Label
        Me.Label26 = New System.Windows.Forms.Label
        Me.Label25 = New System.Windows.Forms.Label
        Me.NumericUpDown短時動画_大きさ = New System.Windows.Forms.NumericUpDown
        Me.Label30 = New System.Windows.Forms.Label
        Me.NumericUpDown短時動画_透明度 = New System.Windows.Forms.NumericUpDown
        Me.NumericUpDown短時動画_再生秒 = New System.Windows.Forms.NumericUpDown
        Me.Panel8 = New System.Windows.Forms.Panel
        Me.CheckBox短時動画_粗く = New System.Windows.Forms.CheckBox
        Me.CheckBox短時動画_全体 = New System.Windows.Forms.CheckBox
        Me.CheckBox短時動画_ミュート = New System.Windows.Forms.CheckBox
        Me.CheckBox短時動画_元型サイズ = New System.Windows.Forms.CheckBox
        Me.PictureBox短時動画位置 = New System.Windows.Forms.PictureBox
        Me.Label短時動画_座標 = New System.Windows.Forms.Label
        Me.Button短時動画実行 = New System.Windows.Forms.Button
        Me.Label短時動画FileName = New System.Windows.Forms.Label
        Me.TabPage短時間タイマー = New System.Windows.Forms.TabPage
        Me.Button_説明書_短時タイマー = New System.Windows.Forms.Button
        Me.Button短時間タイマー記憶 = New System.Windows.Forms.Button
        Me.Label短時間タイマ_実行FullString = New System.Windows.Forms.Label
        Me.CheckBox短時間タイマ_ファイルなし = New System.Windows.Forms.CheckBox
        Me.CheckBox短時間タイマ_コマンドなし = New System.Windows.Forms.CheckBox
        Me.Button短時間タイマー実行 = New System.Windows.Forms.Button
        Me.TextBox短時間タイマーOption = New System.Windows.Forms.TextBox
        Me.Panel3 = New System.Windows.Forms.Panel
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label短時間タイマー秒 = New System.Windows.Forms.Label
        Me.Label短時間タイマー時間 = New System.Windows.Forms.Label
        Me.NumericUpDown短時間タイマー秒 = New System.Windows.Forms.NumericUpDown
        Me.NumericUpDown短時間タイマー分 = New System.Windows.Forms.NumericUpDown
        Me.Label4 = New System.Windows.Forms.Label
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.Label2 = New System.Windows.Forms.Label
        Me.RadioButton短時間タイマー大きさ普通 = New System.Windows.Forms.RadioButton
        Me.RadioButton短時間タイマー大きさ小 = New System.Windows.Forms.RadioButton
        Me.RadioButton短時間タイマー大きさ特大 = New System.Windows.Forms.RadioButton
        Me.RadioButton短時間タイマー大きさ大 = New System.Windows.Forms.RadioButton
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.Label3 = New System.Windows.Forms.Label
        Me.RadioButton短時間タイマー普通 = New System.Windows.Forms.RadioButton
        Me.RadioButton短時間タイマー粗い = New System.Windows.Forms.RadioButton
        Me.RadioButton短時間タイマー超滑らか = New System.Windows.Forms.RadioButton
        Me.RadioButton短時間タイマー滑らか = New System.Windows.Forms.RadioButton
        Me.Label短時間タイマーFileName = New System.Windows.Forms.Label
        Me.TabPage送る = New System.Windows.Forms.TabPage
        Me.Button全部削除 = New System.Windows.Forms.Button
        Me.Button削除して終了 = New System.Windows.Forms.Button
        Me.Button送って終了 = New System.Windows.Forms.Button
        Me.TextBox記録 = New System.Windows.Forms.TextBox
        Me.PictureBoxIcon_短時間タイマー = New System.Windows.Forms.PictureBox
        Me.PictureBoxIcon_短時音楽 = New System.Windows.Forms.PictureBox
        Me.PictureBoxIcon_短時動画 = New System.Windows.Forms.PictureBox
        Me.PictureBoxIcon_簡易タイマー = New System.Windows.Forms.PictureBox
        Me.Label挿入File名 = New System.Windows.Forms.Label
        Me.Label挿入File名Label = New System.Windows.Forms.Label
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me._components)
        Me.ファイルを開くToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ファイル情報ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.PictureBoxIcon_ファイル読み込み = New System.Windows.Forms.PictureBox
        Me.Button記憶追加 = New System.Windows.Forms.Button
        Me.Button_説明書_オプション本体 = New System.Windows.Forms.Button
        Me.LabelCombo点滅用 = New System.Windows.Forms.Label
        Me.TabControl1.SuspendLayout()
        Me.TabPageファイル読込.SuspendLayout()
        Me.Panel検索.SuspendLayout()
        CType(Me.PictureBox画像, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage簡易タイマー.SuspendLayout()
        Me.Panel11.SuspendLayout()
        CType(Me.NumericUpDown簡易タイマー_終了秒, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDown簡易タイマー_終了分, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDown簡易タイマー_終了時, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel10.SuspendLayout()
        CType(Me.NumericUpDown簡易タイマー_タイマー秒, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDown簡易タイマー_タイマー分, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDown簡易タイマー_タイマー時, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage短時音楽.SuspendLayout()
        Me.TabControl2.SuspendLayout()
        Me.TabPage開始終了.SuspendLayout()
        Me.Panel5.SuspendLayout()
        CType(Me.NumericUpDown短時音楽_開始秒, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDown短時音楽_開始分, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDown短時音楽_開始時, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel6.SuspendLayout()
        CType(Me.NumericUpDown短時音楽_終了秒, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDown短時音楽_終了分, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDown短時音楽_終了時, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage演奏時間.SuspendLayout()
        Me.Panel7.SuspendLayout()
        CType(Me.NumericUpDown短時音楽_繰り返し, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDown短時音楽_終了位置, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDown短時音楽_開始位置, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDown短時音楽_補正, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDown短時音楽_演奏秒, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage短時動画.SuspendLayout()
        Me.Panel9.SuspendLayout()
        CType(Me.NumericUpDown短時動画_開始秒, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDown短時動画_大きさ, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDown短時動画_透明度, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDown短時動画_再生秒, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel8.SuspendLayout()
        CType(Me.PictureBox短時動画位置, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage短時間タイマー.SuspendLayout()
        Me.Panel3.SuspendLayout()
        CType(Me.NumericUpDown短時間タイマー秒, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDown短時間タイマー分, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel2.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.TabPage送る.SuspendLayout()
        CType(Me.PictureBoxIcon_短時間タイマー, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBoxIcon_短時音楽, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBoxIcon_短時動画, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBoxIcon_簡易タイマー, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ContextMenuStrip1.SuspendLayout()
        CType(Me.PictureBoxIcon_ファイル読み込み, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPageファイル読込)
        Me.TabControl1.Controls.Add(Me.TabPage簡易タイマー)
        Me.TabControl1.Controls.Add(Me.TabPage短時音楽)
        Me.TabControl1.Controls.Add(Me.TabPage短時動画)
        Me.TabControl1.Controls.Add(Me.TabPage短時間タイマー)
        Me.TabControl1.Controls.Add(Me.TabPage送る)
        Me.TabControl1.Font = New System.Drawing.Font("MS UI Gothic", 15.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.TabControl1.Location = New System.Drawing.Point(8, 8)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(656, 360)
        Me.TabControl1.TabIndex = 0
        '
        'TabPageファイル読込
        '
        Me.TabPageファイル読込.Controls.Add(Me.RichTextBox_AllFileNameのみ)
        Me.TabPageファイル読込.Controls.Add(Me.TextBoxAllFileNameのみ)
        Me.TabPageファイル読込.Controls.Add(Me.RichTextBox_AllFile)
        Me.TabPageファイル読込.Controls.Add(Me.Panel検索)
        Me.TabPageファイル読込.Controls.Add(Me.TextBoxAllFile)
        Me.TabPageファイル読込.Location = New System.Drawing.Point(4, 30)
        Me.TabPageファイル読込.Name = "TabPageファイル読込"
        Me.TabPageファイル読込.Size = New System.Drawing.Size(648, 326)
        Me.TabPageファイル読込.TabIndex = 4
        Me.TabPageファイル読込.Text = "ﾌｧｲﾙ読込"
        Me.TabPageファイル読込.UseVisualStyleBackColor = True
        '
        'RichTextBox_AllFileNameのみ
        '
        Me.RichTextBox_AllFileNameのみ.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.RichTextBox_AllFileNameのみ.Location = New System.Drawing.Point(392, 168)
        Me.RichTextBox_AllFileNameのみ.Name = "RichTextBox_AllFileNameのみ"
        Me.RichTextBox_AllFileNameのみ.ReadOnly = True
        Me.RichTextBox_AllFileNameのみ.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.ForcedBoth
        Me.RichTextBox_AllFileNameのみ.Size = New System.Drawing.Size(152, 56)
        Me.RichTextBox_AllFileNameのみ.TabIndex = 15
        Me.RichTextBox_AllFileNameのみ.Text = ""
        Me.RichTextBox_AllFileNameのみ.WordWrap = False
        '
        'TextBoxAllFileNameのみ
        '
        Me.TextBoxAllFileNameのみ.ContextMenuStrip = Me.ContextMenuStripなし
        Me.TextBoxAllFileNameのみ.Location = New System.Drawing.Point(424, 184)
        Me.TextBoxAllFileNameのみ.Multiline = True
        Me.TextBoxAllFileNameのみ.Name = "TextBoxAllFileNameのみ"
        Me.TextBoxAllFileNameのみ.ReadOnly = True
        Me.TextBoxAllFileNameのみ.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.TextBoxAllFileNameのみ.Size = New System.Drawing.Size(156, 57)
        Me.TextBoxAllFileNameのみ.TabIndex = 12
        Me.TextBoxAllFileNameのみ.Visible = False
        Me.TextBoxAllFileNameのみ.WordWrap = False
        '
        'ContextMenuStripなし
        '
        Me.ContextMenuStripなし.Name = "ContextMenuStripなし"
        Me.ContextMenuStripなし.Size = New System.Drawing.Size(61, 4)
        '
        'RichTextBox_AllFile
        '
        Me.RichTextBox_AllFile.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.RichTextBox_AllFile.Location = New System.Drawing.Point(8, 168)
        Me.RichTextBox_AllFile.Name = "RichTextBox_AllFile"
        Me.RichTextBox_AllFile.ReadOnly = True
        Me.RichTextBox_AllFile.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.ForcedBoth
        Me.RichTextBox_AllFile.Size = New System.Drawing.Size(568, 128)
        Me.RichTextBox_AllFile.TabIndex = 14
        Me.RichTextBox_AllFile.Text = ""
        Me.RichTextBox_AllFile.WordWrap = False
        '
        'Panel検索
        '
        Me.Panel検索.Controls.Add(Me.LabelCombo点滅用)
        Me.Panel検索.Controls.Add(Me.CheckBoxフォルダを開く)
        Me.Panel検索.Controls.Add(Me.CheckBoxファイルを開く)
        Me.Panel検索.Controls.Add(Me.ComboBox検索フォルダ)
        Me.Panel検索.Controls.Add(Me.Label5)
        Me.Panel検索.Controls.Add(Me.Button検索開始)
        Me.Panel検索.Controls.Add(Me.ComboBox拡張子)
        Me.Panel検索.Controls.Add(Me.TextBox拡張子)
        Me.Panel検索.Controls.Add(Me.CheckBox拡張子指定)
        Me.Panel検索.Controls.Add(Me.CheckBoxファイル名のみ)
        Me.Panel検索.Controls.Add(Me.PictureBox画像)
        Me.Panel検索.Controls.Add(Me.LabelRootFolda)
        Me.Panel検索.Controls.Add(Me.Label検索数)
        Me.Panel検索.Location = New System.Drawing.Point(0, 8)
        Me.Panel検索.Name = "Panel検索"
        Me.Panel検索.Size = New System.Drawing.Size(640, 152)
        Me.Panel検索.TabIndex = 9
        '
        'CheckBoxフォルダを開く
        '
        Me.CheckBoxフォルダを開く.AutoSize = True
        Me.CheckBoxフォルダを開く.Location = New System.Drawing.Point(368, 128)
        Me.CheckBoxフォルダを開く.Name = "CheckBoxフォルダを開く"
        Me.CheckBoxフォルダを開く.Size = New System.Drawing.Size(130, 24)
        Me.CheckBoxフォルダを開く.TabIndex = 17
        Me.CheckBoxフォルダを開く.Text = "フォルダを開く"
        Me.CheckBoxフォルダを開く.UseVisualStyleBackColor = True
        '
        'CheckBoxファイルを開く
        '
        Me.CheckBoxファイルを開く.AutoSize = True
        Me.CheckBoxファイルを開く.Location = New System.Drawing.Point(216, 128)
        Me.CheckBoxファイルを開く.Name = "CheckBoxファイルを開く"
        Me.CheckBoxファイルを開く.Size = New System.Drawing.Size(155, 24)
        Me.CheckBoxファイルを開く.TabIndex = 18
        Me.CheckBoxファイルを開く.Text = "ファイルを開く ／"
        Me.CheckBoxファイルを開く.UseVisualStyleBackColor = True
        '
        'ComboBox検索フォルダ
        '
        Me.ComboBox検索フォルダ.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox検索フォルダ.FormattingEnabled = True
        Me.ComboBox検索フォルダ.Items.AddRange(New Object() {"デスクトップ", "マイドキュメント", "マイピクチャ", "マイミュージック", "マイビデオ", "ダウンロード", "このAppフォルダ", "登録ファイル一覧"})
        Me.ComboBox検索フォルダ.Location = New System.Drawing.Point(120, 8)
        Me.ComboBox検索フォルダ.Name = "ComboBox検索フォルダ"
        Me.ComboBox検索フォルダ.Size = New System.Drawing.Size(160, 28)
        Me.ComboBox検索フォルダ.TabIndex = 0
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(8, 8)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(120, 32)
        Me.Label5.TabIndex = 1
        Me.Label5.Text = "検索フォルダ"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Button検索開始
        '
        Me.Button検索開始.Enabled = False
        Me.Button検索開始.Location = New System.Drawing.Point(288, 8)
        Me.Button検索開始.Name = "Button検索開始"
        Me.Button検索開始.Size = New System.Drawing.Size(80, 32)
        Me.Button検索開始.TabIndex = 3
        Me.Button検索開始.Text = "検索"
        Me.Button検索開始.UseVisualStyleBackColor = True
        '
        'ComboBox拡張子
        '
        Me.ComboBox拡張子.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox拡張子.FormattingEnabled = True
        Me.ComboBox拡張子.Items.AddRange(New Object() {".JPG"})
        Me.ComboBox拡張子.Location = New System.Drawing.Point(504, 40)
        Me.ComboBox拡張子.Name = "ComboBox拡張子"
        Me.ComboBox拡張子.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.ComboBox拡張子.Size = New System.Drawing.Size(128, 28)
        Me.ComboBox拡張子.TabIndex = 16
        '
        'TextBox拡張子
        '
        Me.TextBox拡張子.Location = New System.Drawing.Point(504, 8)
        Me.TextBox拡張子.Name = "TextBox拡張子"
        Me.TextBox拡張子.Size = New System.Drawing.Size(128, 27)
        Me.TextBox拡張子.TabIndex = 5
        Me.TextBox拡張子.Text = "JPG"
        Me.TextBox拡張子.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'CheckBox拡張子指定
        '
        Me.CheckBox拡張子指定.Location = New System.Drawing.Point(376, 8)
        Me.CheckBox拡張子指定.Name = "CheckBox拡張子指定"
        Me.CheckBox拡張子指定.Size = New System.Drawing.Size(136, 32)
        Me.CheckBox拡張子指定.TabIndex = 8
        Me.CheckBox拡張子指定.Text = "拡張子指定"
        Me.CheckBox拡張子指定.UseVisualStyleBackColor = True
        '
        'CheckBoxファイル名のみ
        '
        Me.CheckBoxファイル名のみ.AutoSize = True
        Me.CheckBoxファイル名のみ.Location = New System.Drawing.Point(16, 128)
        Me.CheckBoxファイル名のみ.Name = "CheckBoxファイル名のみ"
        Me.CheckBoxファイル名のみ.Size = New System.Drawing.Size(138, 24)
        Me.CheckBoxファイル名のみ.TabIndex = 13
        Me.CheckBoxファイル名のみ.Text = "ファイル名のみ"
        Me.CheckBoxファイル名のみ.UseVisualStyleBackColor = True
        '
        'PictureBox画像
        '
        Me.PictureBox画像.Location = New System.Drawing.Point(536, 72)
        Me.PictureBox画像.Name = "PictureBox画像"
        Me.PictureBox画像.Size = New System.Drawing.Size(96, 88)
        Me.PictureBox画像.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBox画像.TabIndex = 11
        Me.PictureBox画像.TabStop = False
        '
        'LabelRootFolda
        '
        Me.LabelRootFolda.Location = New System.Drawing.Point(8, 48)
        Me.LabelRootFolda.Name = "LabelRootFolda"
        Me.LabelRootFolda.Size = New System.Drawing.Size(464, 40)
        Me.LabelRootFolda.TabIndex = 2
        Me.LabelRootFolda.Text = "一度検索して下さい"
        '
        'Label検索数
        '
        Me.Label検索数.AutoSize = True
        Me.Label検索数.Location = New System.Drawing.Point(8, 96)
        Me.Label検索数.Name = "Label検索数"
        Me.Label検索数.Size = New System.Drawing.Size(165, 20)
        Me.Label検索数.TabIndex = 10
        Me.Label検索数.Text = "検索結果　：　未定"
        '
        'TextBoxAllFile
        '
        Me.TextBoxAllFile.ContextMenuStrip = Me.ContextMenuStripなし
        Me.TextBoxAllFile.Location = New System.Drawing.Point(8, 168)
        Me.TextBoxAllFile.MaxLength = 99999999
        Me.TextBoxAllFile.Multiline = True
        Me.TextBoxAllFile.Name = "TextBoxAllFile"
        Me.TextBoxAllFile.ReadOnly = True
        Me.TextBoxAllFile.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.TextBoxAllFile.Size = New System.Drawing.Size(632, 152)
        Me.TextBoxAllFile.TabIndex = 4
        Me.TextBoxAllFile.WordWrap = False
        '
        'TabPage簡易タイマー
        '
        Me.TabPage簡易タイマー.Controls.Add(Me.Button_説明書_簡易タイマー)
        Me.TabPage簡易タイマー.Controls.Add(Me.Button簡易タイマー記憶)
        Me.TabPage簡易タイマー.Controls.Add(Me.Label簡易タイマー_実行FullString)
        Me.TabPage簡易タイマー.Controls.Add(Me.TextBox簡易タイマーOption)
        Me.TabPage簡易タイマー.Controls.Add(Me.CheckBox簡易タイマー_ファイルなし)
        Me.TabPage簡易タイマー.Controls.Add(Me.CheckBox簡易タイマー_コマンドなし)
        Me.TabPage簡易タイマー.Controls.Add(Me.Button簡易タイマー実行)
        Me.TabPage簡易タイマー.Controls.Add(Me.Label簡易タイマーFileName)
        Me.TabPage簡易タイマー.Controls.Add(Me.Panel11)
        Me.TabPage簡易タイマー.Controls.Add(Me.Panel10)
        Me.TabPage簡易タイマー.Location = New System.Drawing.Point(4, 30)
        Me.TabPage簡易タイマー.Name = "TabPage簡易タイマー"
        Me.TabPage簡易タイマー.Size = New System.Drawing.Size(648, 326)
        Me.TabPage簡易タイマー.TabIndex = 3
        Me.TabPage簡易タイマー.Text = "簡易ﾀｲﾏｰ"
        Me.TabPage簡易タイマー.UseVisualStyleBackColor = True
        '
        'Button_説明書_簡易タイマー
        '
        Me.Button_説明書_簡易タイマー.Location = New System.Drawing.Point(472, 96)
        Me.Button_説明書_簡易タイマー.Name = "Button_説明書_簡易タイマー"
        Me.Button_説明書_簡易タイマー.Size = New System.Drawing.Size(104, 32)
        Me.Button_説明書_簡易タイマー.TabIndex = 39
        Me.Button_説明書_簡易タイマー.Text = "説明書"
        Me.Button_説明書_簡易タイマー.UseVisualStyleBackColor = True
        '
        'Button簡易タイマー記憶
        '
        Me.Button簡易タイマー記憶.Enabled = False
        Me.Button簡易タイマー記憶.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Button簡易タイマー記憶.Location = New System.Drawing.Point(584, 40)
        Me.Button簡易タイマー記憶.Name = "Button簡易タイマー記憶"
        Me.Button簡易タイマー記憶.Size = New System.Drawing.Size(55, 47)
        Me.Button簡易タイマー記憶.TabIndex = 36
        Me.Button簡易タイマー記憶.Text = "記憶"
        Me.Button簡易タイマー記憶.UseVisualStyleBackColor = True
        '
        'Label簡易タイマー_実行FullString
        '
        Me.Label簡易タイマー_実行FullString.AutoEllipsis = True
        Me.Label簡易タイマー_実行FullString.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label簡易タイマー_実行FullString.Location = New System.Drawing.Point(8, 240)
        Me.Label簡易タイマー_実行FullString.Name = "Label簡易タイマー_実行FullString"
        Me.Label簡易タイマー_実行FullString.Size = New System.Drawing.Size(632, 72)
        Me.Label簡易タイマー_実行FullString.TabIndex = 35
        Me.Label簡易タイマー_実行FullString.Text = "フルパス"
        '
        'TextBox簡易タイマーOption
        '
        Me.TextBox簡易タイマーOption.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.TextBox簡易タイマーOption.Location = New System.Drawing.Point(8, 192)
        Me.TextBox簡易タイマーOption.Multiline = True
        Me.TextBox簡易タイマーOption.Name = "TextBox簡易タイマーOption"
        Me.TextBox簡易タイマーOption.Size = New System.Drawing.Size(632, 40)
        Me.TextBox簡易タイマーOption.TabIndex = 34
        '
        'CheckBox簡易タイマー_ファイルなし
        '
        Me.CheckBox簡易タイマー_ファイルなし.AutoSize = True
        Me.CheckBox簡易タイマー_ファイルなし.Checked = True
        Me.CheckBox簡易タイマー_ファイルなし.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBox簡易タイマー_ファイルなし.Enabled = False
        Me.CheckBox簡易タイマー_ファイルなし.Location = New System.Drawing.Point(472, 160)
        Me.CheckBox簡易タイマー_ファイルなし.Name = "CheckBox簡易タイマー_ファイルなし"
        Me.CheckBox簡易タイマー_ファイルなし.Size = New System.Drawing.Size(115, 24)
        Me.CheckBox簡易タイマー_ファイルなし.TabIndex = 32
        Me.CheckBox簡易タイマー_ファイルなし.Text = "ファイルなし"
        Me.CheckBox簡易タイマー_ファイルなし.UseVisualStyleBackColor = True
        '
        'CheckBox簡易タイマー_コマンドなし
        '
        Me.CheckBox簡易タイマー_コマンドなし.AutoSize = True
        Me.CheckBox簡易タイマー_コマンドなし.Location = New System.Drawing.Point(472, 136)
        Me.CheckBox簡易タイマー_コマンドなし.Name = "CheckBox簡易タイマー_コマンドなし"
        Me.CheckBox簡易タイマー_コマンドなし.Size = New System.Drawing.Size(117, 24)
        Me.CheckBox簡易タイマー_コマンドなし.TabIndex = 31
        Me.CheckBox簡易タイマー_コマンドなし.Text = "コマンドなし"
        Me.CheckBox簡易タイマー_コマンドなし.UseVisualStyleBackColor = True
        '
        'Button簡易タイマー実行
        '
        Me.Button簡易タイマー実行.Location = New System.Drawing.Point(472, 40)
        Me.Button簡易タイマー実行.Name = "Button簡易タイマー実行"
        Me.Button簡易タイマー実行.Size = New System.Drawing.Size(104, 48)
        Me.Button簡易タイマー実行.TabIndex = 30
        Me.Button簡易タイマー実行.Text = "　　　実行"
        Me.Button簡易タイマー実行.UseVisualStyleBackColor = True
        '
        'Label簡易タイマーFileName
        '
        Me.Label簡易タイマーFileName.AutoSize = True
        Me.Label簡易タイマーFileName.Location = New System.Drawing.Point(16, 16)
        Me.Label簡易タイマーFileName.Name = "Label簡易タイマーFileName"
        Me.Label簡易タイマーFileName.Size = New System.Drawing.Size(108, 20)
        Me.Label簡易タイマーFileName.TabIndex = 29
        Me.Label簡易タイマーFileName.Text = "簡易タイマー"
        '
        'Panel11
        '
        Me.Panel11.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel11.Controls.Add(Me.CheckBox簡易タイマー_終了時刻)
        Me.Panel11.Controls.Add(Me.NumericUpDown簡易タイマー_終了秒)
        Me.Panel11.Controls.Add(Me.Label簡易タイマー_終了時刻)
        Me.Panel11.Controls.Add(Me.NumericUpDown簡易タイマー_終了分)
        Me.Panel11.Controls.Add(Me.NumericUpDown簡易タイマー_終了時)
        Me.Panel11.Controls.Add(Me.Label29)
        Me.Panel11.Controls.Add(Me.Label37)
        Me.Panel11.Location = New System.Drawing.Point(240, 40)
        Me.Panel11.Name = "Panel11"
        Me.Panel11.Size = New System.Drawing.Size(216, 144)
        Me.Panel11.TabIndex = 28
        '
        'CheckBox簡易タイマー_終了時刻
        '
        Me.CheckBox簡易タイマー_終了時刻.AutoSize = True
        Me.CheckBox簡易タイマー_終了時刻.Location = New System.Drawing.Point(16, 16)
        Me.CheckBox簡易タイマー_終了時刻.Name = "CheckBox簡易タイマー_終了時刻"
        Me.CheckBox簡易タイマー_終了時刻.Size = New System.Drawing.Size(108, 24)
        Me.CheckBox簡易タイマー_終了時刻.TabIndex = 25
        Me.CheckBox簡易タイマー_終了時刻.Text = "終了時刻"
        Me.CheckBox簡易タイマー_終了時刻.UseVisualStyleBackColor = True
        '
        'NumericUpDown簡易タイマー_終了秒
        '
        Me.NumericUpDown簡易タイマー_終了秒.Increment = New Decimal(New Integer() {5, 0, 0, 0})
        Me.NumericUpDown簡易タイマー_終了秒.Location = New System.Drawing.Point(144, 56)
        Me.NumericUpDown簡易タイマー_終了秒.Maximum = New Decimal(New Integer() {60, 0, 0, 0})
        Me.NumericUpDown簡易タイマー_終了秒.Minimum = New Decimal(New Integer() {1, 0, 0, -2147483648})
        Me.NumericUpDown簡易タイマー_終了秒.Name = "NumericUpDown簡易タイマー_終了秒"
        Me.NumericUpDown簡易タイマー_終了秒.Size = New System.Drawing.Size(40, 27)
        Me.NumericUpDown簡易タイマー_終了秒.TabIndex = 14
        Me.NumericUpDown簡易タイマー_終了秒.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label簡易タイマー_終了時刻
        '
        Me.Label簡易タイマー_終了時刻.Location = New System.Drawing.Point(8, 104)
        Me.Label簡易タイマー_終了時刻.Name = "Label簡易タイマー_終了時刻"
        Me.Label簡易タイマー_終了時刻.Size = New System.Drawing.Size(200, 20)
        Me.Label簡易タイマー_終了時刻.TabIndex = 11
        Me.Label簡易タイマー_終了時刻.Text = "時刻xx:xx:xxまでｶｳﾝﾄ"
        '
        'NumericUpDown簡易タイマー_終了分
        '
        Me.NumericUpDown簡易タイマー_終了分.Location = New System.Drawing.Point(80, 56)
        Me.NumericUpDown簡易タイマー_終了分.Maximum = New Decimal(New Integer() {60, 0, 0, 0})
        Me.NumericUpDown簡易タイマー_終了分.Minimum = New Decimal(New Integer() {1, 0, 0, -2147483648})
        Me.NumericUpDown簡易タイマー_終了分.Name = "NumericUpDown簡易タイマー_終了分"
        Me.NumericUpDown簡易タイマー_終了分.Size = New System.Drawing.Size(40, 27)
        Me.NumericUpDown簡易タイマー_終了分.TabIndex = 10
        Me.NumericUpDown簡易タイマー_終了分.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.NumericUpDown簡易タイマー_終了分.Value = New Decimal(New Integer() {30, 0, 0, 0})
        '
        'NumericUpDown簡易タイマー_終了時
        '
        Me.NumericUpDown簡易タイマー_終了時.Location = New System.Drawing.Point(16, 56)
        Me.NumericUpDown簡易タイマー_終了時.Maximum = New Decimal(New Integer() {24, 0, 0, 0})
        Me.NumericUpDown簡易タイマー_終了時.Minimum = New Decimal(New Integer() {1, 0, 0, -2147483648})
        Me.NumericUpDown簡易タイマー_終了時.Name = "NumericUpDown簡易タイマー_終了時"
        Me.NumericUpDown簡易タイマー_終了時.Size = New System.Drawing.Size(40, 27)
        Me.NumericUpDown簡易タイマー_終了時.TabIndex = 9
        Me.NumericUpDown簡易タイマー_終了時.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.NumericUpDown簡易タイマー_終了時.Value = New Decimal(New Integer() {20, 0, 0, 0})
        '
        'Label29
        '
        Me.Label29.Font = New System.Drawing.Font("ＭＳ Ｐ明朝", 15.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label29.Location = New System.Drawing.Point(120, 56)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(24, 24)
        Me.Label29.TabIndex = 15
        Me.Label29.Text = ":"
        Me.Label29.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label37
        '
        Me.Label37.Font = New System.Drawing.Font("ＭＳ Ｐ明朝", 15.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label37.Location = New System.Drawing.Point(56, 56)
        Me.Label37.Name = "Label37"
        Me.Label37.Size = New System.Drawing.Size(24, 24)
        Me.Label37.TabIndex = 13
        Me.Label37.Text = ":"
        Me.Label37.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Panel10
        '
        Me.Panel10.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel10.Controls.Add(Me.NumericUpDown簡易タイマー_タイマー秒)
        Me.Panel10.Controls.Add(Me.CheckBox簡易タイマー_タイマー時間)
        Me.Panel10.Controls.Add(Me.Label簡易タイマー_タイマー時間)
        Me.Panel10.Controls.Add(Me.NumericUpDown簡易タイマー_タイマー分)
        Me.Panel10.Controls.Add(Me.NumericUpDown簡易タイマー_タイマー時)
        Me.Panel10.Controls.Add(Me.Label23)
        Me.Panel10.Controls.Add(Me.Label24)
        Me.Panel10.Location = New System.Drawing.Point(8, 40)
        Me.Panel10.Name = "Panel10"
        Me.Panel10.Size = New System.Drawing.Size(224, 144)
        Me.Panel10.TabIndex = 27
        '
        'NumericUpDown簡易タイマー_タイマー秒
        '
        Me.NumericUpDown簡易タイマー_タイマー秒.Increment = New Decimal(New Integer() {5, 0, 0, 0})
        Me.NumericUpDown簡易タイマー_タイマー秒.Location = New System.Drawing.Point(144, 56)
        Me.NumericUpDown簡易タイマー_タイマー秒.Maximum = New Decimal(New Integer() {60, 0, 0, 0})
        Me.NumericUpDown簡易タイマー_タイマー秒.Minimum = New Decimal(New Integer() {1, 0, 0, -2147483648})
        Me.NumericUpDown簡易タイマー_タイマー秒.Name = "NumericUpDown簡易タイマー_タイマー秒"
        Me.NumericUpDown簡易タイマー_タイマー秒.Size = New System.Drawing.Size(40, 27)
        Me.NumericUpDown簡易タイマー_タイマー秒.TabIndex = 14
        Me.NumericUpDown簡易タイマー_タイマー秒.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'CheckBox簡易タイマー_タイマー時間
        '
        Me.CheckBox簡易タイマー_タイマー時間.AutoSize = True
        Me.CheckBox簡易タイマー_タイマー時間.Checked = True
        Me.CheckBox簡易タイマー_タイマー時間.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBox簡易タイマー_タイマー時間.Location = New System.Drawing.Point(16, 16)
        Me.CheckBox簡易タイマー_タイマー時間.Name = "CheckBox簡易タイマー_タイマー時間"
        Me.CheckBox簡易タイマー_タイマー時間.Size = New System.Drawing.Size(115, 24)
        Me.CheckBox簡易タイマー_タイマー時間.TabIndex = 24
        Me.CheckBox簡易タイマー_タイマー時間.Text = "ﾀｲﾏｰ時間"
        Me.CheckBox簡易タイマー_タイマー時間.UseVisualStyleBackColor = True
        '
        'Label簡易タイマー_タイマー時間
        '
        Me.Label簡易タイマー_タイマー時間.Location = New System.Drawing.Point(8, 104)
        Me.Label簡易タイマー_タイマー時間.Name = "Label簡易タイマー_タイマー時間"
        Me.Label簡易タイマー_タイマー時間.Size = New System.Drawing.Size(232, 20)
        Me.Label簡易タイマー_タイマー時間.TabIndex = 11
        Me.Label簡易タイマー_タイマー時間.Text = "xx時間xx分xx秒間ｶｳﾝﾄ"
        '
        'NumericUpDown簡易タイマー_タイマー分
        '
        Me.NumericUpDown簡易タイマー_タイマー分.Location = New System.Drawing.Point(80, 56)
        Me.NumericUpDown簡易タイマー_タイマー分.Maximum = New Decimal(New Integer() {60, 0, 0, 0})
        Me.NumericUpDown簡易タイマー_タイマー分.Minimum = New Decimal(New Integer() {1, 0, 0, -2147483648})
        Me.NumericUpDown簡易タイマー_タイマー分.Name = "NumericUpDown簡易タイマー_タイマー分"
        Me.NumericUpDown簡易タイマー_タイマー分.Size = New System.Drawing.Size(40, 27)
        Me.NumericUpDown簡易タイマー_タイマー分.TabIndex = 10
        Me.NumericUpDown簡易タイマー_タイマー分.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.NumericUpDown簡易タイマー_タイマー分.Value = New Decimal(New Integer() {5, 0, 0, 0})
        '
        'NumericUpDown簡易タイマー_タイマー時
        '
        Me.NumericUpDown簡易タイマー_タイマー時.Location = New System.Drawing.Point(16, 56)
        Me.NumericUpDown簡易タイマー_タイマー時.Maximum = New Decimal(New Integer() {24, 0, 0, 0})
        Me.NumericUpDown簡易タイマー_タイマー時.Minimum = New Decimal(New Integer() {1, 0, 0, -2147483648})
        Me.NumericUpDown簡易タイマー_タイマー時.Name = "NumericUpDown簡易タイマー_タイマー時"
        Me.NumericUpDown簡易タイマー_タイマー時.Size = New System.Drawing.Size(40, 27)
        Me.NumericUpDown簡易タイマー_タイマー時.TabIndex = 9
        Me.NumericUpDown簡易タイマー_タイマー時.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label23
        '
        Me.Label23.Font = New System.Drawing.Font("ＭＳ Ｐ明朝", 15.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label23.Location = New System.Drawing.Point(120, 56)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(24, 24)
        Me.Label23.TabIndex = 15
        Me.Label23.Text = ":"
        Me.Label23.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label24
        '
        Me.Label24.Font = New System.Drawing.Font("ＭＳ Ｐ明朝", 15.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label24.Location = New System.Drawing.Point(56, 56)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(24, 24)
        Me.Label24.TabIndex = 13
        Me.Label24.Text = ":"
        Me.Label24.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'TabPage短時音楽
        '
        Me.TabPage短時音楽.Controls.Add(Me.TabControl2)
        Me.TabPage短時音楽.Controls.Add(Me.Button_説明書_短時音楽)
        Me.TabPage短時音楽.Controls.Add(Me.Button短時音楽記憶)
        Me.TabPage短時音楽.Controls.Add(Me.Label短時音楽_実行FullString)
        Me.TabPage短時音楽.Controls.Add(Me.TextBox短時音楽Option)
        Me.TabPage短時音楽.Controls.Add(Me.Label短時音楽FileName)
        Me.TabPage短時音楽.Controls.Add(Me.CheckBox短時音楽_ファイルなし)
        Me.TabPage短時音楽.Controls.Add(Me.CheckBox短時音楽_コマンドなし)
        Me.TabPage短時音楽.Controls.Add(Me.Button短時音楽実行)
        Me.TabPage短時音楽.Location = New System.Drawing.Point(4, 30)
        Me.TabPage短時音楽.Name = "TabPage短時音楽"
        Me.TabPage短時音楽.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage短時音楽.Size = New System.Drawing.Size(648, 326)
        Me.TabPage短時音楽.TabIndex = 1
        Me.TabPage短時音楽.Text = "短時音楽"
        Me.TabPage短時音楽.UseVisualStyleBackColor = True
        '
        'TabControl2
        '
        Me.TabControl2.Controls.Add(Me.TabPage開始終了)
        Me.TabControl2.Controls.Add(Me.TabPage演奏時間)
        Me.TabControl2.Location = New System.Drawing.Point(0, 40)
        Me.TabControl2.Name = "TabControl2"
        Me.TabControl2.SelectedIndex = 0
        Me.TabControl2.Size = New System.Drawing.Size(472, 152)
        Me.TabControl2.TabIndex = 40
        '
        'TabPage開始終了
        '
        Me.TabPage開始終了.Controls.Add(Me.Panel5)
        Me.TabPage開始終了.Controls.Add(Me.Panel6)
        Me.TabPage開始終了.Location = New System.Drawing.Point(4, 30)
        Me.TabPage開始終了.Name = "TabPage開始終了"
        Me.TabPage開始終了.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage開始終了.Size = New System.Drawing.Size(464, 118)
        Me.TabPage開始終了.TabIndex = 0
        Me.TabPage開始終了.Text = "開始終了時刻"
        Me.TabPage開始終了.UseVisualStyleBackColor = True
        '
        'Panel5
        '
        Me.Panel5.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel5.Controls.Add(Me.NumericUpDown短時音楽_開始秒)
        Me.Panel5.Controls.Add(Me.CheckBox短時音楽_開始時間)
        Me.Panel5.Controls.Add(Me.Label短時音楽_開始時間)
        Me.Panel5.Controls.Add(Me.NumericUpDown短時音楽_開始分)
        Me.Panel5.Controls.Add(Me.NumericUpDown短時音楽_開始時)
        Me.Panel5.Controls.Add(Me.Label19)
        Me.Panel5.Controls.Add(Me.Label7)
        Me.Panel5.Location = New System.Drawing.Point(16, 8)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Size = New System.Drawing.Size(216, 106)
        Me.Panel5.TabIndex = 19
        '
        'NumericUpDown短時音楽_開始秒
        '
        Me.NumericUpDown短時音楽_開始秒.Location = New System.Drawing.Point(120, 40)
        Me.NumericUpDown短時音楽_開始秒.Maximum = New Decimal(New Integer() {59, 0, 0, 0})
        Me.NumericUpDown短時音楽_開始秒.Minimum = New Decimal(New Integer() {1, 0, 0, -2147483648})
        Me.NumericUpDown短時音楽_開始秒.Name = "NumericUpDown短時音楽_開始秒"
        Me.NumericUpDown短時音楽_開始秒.Size = New System.Drawing.Size(40, 27)
        Me.NumericUpDown短時音楽_開始秒.TabIndex = 14
        Me.NumericUpDown短時音楽_開始秒.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'CheckBox短時音楽_開始時間
        '
        Me.CheckBox短時音楽_開始時間.AutoSize = True
        Me.CheckBox短時音楽_開始時間.Location = New System.Drawing.Point(8, 8)
        Me.CheckBox短時音楽_開始時間.Name = "CheckBox短時音楽_開始時間"
        Me.CheckBox短時音楽_開始時間.Size = New System.Drawing.Size(108, 24)
        Me.CheckBox短時音楽_開始時間.TabIndex = 24
        Me.CheckBox短時音楽_開始時間.Text = "開始時間"
        Me.CheckBox短時音楽_開始時間.UseVisualStyleBackColor = True
        '
        'Label短時音楽_開始時間
        '
        Me.Label短時音楽_開始時間.Location = New System.Drawing.Point(24, 72)
        Me.Label短時音楽_開始時間.Name = "Label短時音楽_開始時間"
        Me.Label短時音楽_開始時間.Size = New System.Drawing.Size(136, 20)
        Me.Label短時音楽_開始時間.TabIndex = 11
        Me.Label短時音楽_開始時間.Text = "時間"
        '
        'NumericUpDown短時音楽_開始分
        '
        Me.NumericUpDown短時音楽_開始分.Location = New System.Drawing.Point(72, 40)
        Me.NumericUpDown短時音楽_開始分.Maximum = New Decimal(New Integer() {59, 0, 0, 0})
        Me.NumericUpDown短時音楽_開始分.Minimum = New Decimal(New Integer() {1, 0, 0, -2147483648})
        Me.NumericUpDown短時音楽_開始分.Name = "NumericUpDown短時音楽_開始分"
        Me.NumericUpDown短時音楽_開始分.Size = New System.Drawing.Size(40, 27)
        Me.NumericUpDown短時音楽_開始分.TabIndex = 10
        Me.NumericUpDown短時音楽_開始分.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.NumericUpDown短時音楽_開始分.Value = New Decimal(New Integer() {1, 0, 0, -2147483648})
        '
        'NumericUpDown短時音楽_開始時
        '
        Me.NumericUpDown短時音楽_開始時.Location = New System.Drawing.Point(24, 40)
        Me.NumericUpDown短時音楽_開始時.Maximum = New Decimal(New Integer() {23, 0, 0, 0})
        Me.NumericUpDown短時音楽_開始時.Minimum = New Decimal(New Integer() {1, 0, 0, -2147483648})
        Me.NumericUpDown短時音楽_開始時.Name = "NumericUpDown短時音楽_開始時"
        Me.NumericUpDown短時音楽_開始時.Size = New System.Drawing.Size(40, 27)
        Me.NumericUpDown短時音楽_開始時.TabIndex = 9
        Me.NumericUpDown短時音楽_開始時.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.NumericUpDown短時音楽_開始時.Value = New Decimal(New Integer() {1, 0, 0, -2147483648})
        '
        'Label19
        '
        Me.Label19.Font = New System.Drawing.Font("ＭＳ Ｐ明朝", 15.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label19.Location = New System.Drawing.Point(104, 40)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(24, 24)
        Me.Label19.TabIndex = 15
        Me.Label19.Text = ":"
        Me.Label19.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label7
        '
        Me.Label7.Font = New System.Drawing.Font("ＭＳ Ｐ明朝", 15.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label7.Location = New System.Drawing.Point(56, 40)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(24, 24)
        Me.Label7.TabIndex = 13
        Me.Label7.Text = ":"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Panel6
        '
        Me.Panel6.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel6.Controls.Add(Me.CheckBox短時音楽_終了時間)
        Me.Panel6.Controls.Add(Me.NumericUpDown短時音楽_終了秒)
        Me.Panel6.Controls.Add(Me.Label短時音楽_終了時間)
        Me.Panel6.Controls.Add(Me.NumericUpDown短時音楽_終了分)
        Me.Panel6.Controls.Add(Me.NumericUpDown短時音楽_終了時)
        Me.Panel6.Controls.Add(Me.Label20)
        Me.Panel6.Controls.Add(Me.Label11)
        Me.Panel6.Location = New System.Drawing.Point(248, 8)
        Me.Panel6.Name = "Panel6"
        Me.Panel6.Size = New System.Drawing.Size(208, 104)
        Me.Panel6.TabIndex = 20
        '
        'CheckBox短時音楽_終了時間
        '
        Me.CheckBox短時音楽_終了時間.AutoSize = True
        Me.CheckBox短時音楽_終了時間.Location = New System.Drawing.Point(8, 8)
        Me.CheckBox短時音楽_終了時間.Name = "CheckBox短時音楽_終了時間"
        Me.CheckBox短時音楽_終了時間.Size = New System.Drawing.Size(108, 24)
        Me.CheckBox短時音楽_終了時間.TabIndex = 25
        Me.CheckBox短時音楽_終了時間.Text = "終了時間"
        Me.CheckBox短時音楽_終了時間.UseVisualStyleBackColor = True
        '
        'NumericUpDown短時音楽_終了秒
        '
        Me.NumericUpDown短時音楽_終了秒.Location = New System.Drawing.Point(120, 40)
        Me.NumericUpDown短時音楽_終了秒.Maximum = New Decimal(New Integer() {59, 0, 0, 0})
        Me.NumericUpDown短時音楽_終了秒.Minimum = New Decimal(New Integer() {1, 0, 0, -2147483648})
        Me.NumericUpDown短時音楽_終了秒.Name = "NumericUpDown短時音楽_終了秒"
        Me.NumericUpDown短時音楽_終了秒.Size = New System.Drawing.Size(40, 27)
        Me.NumericUpDown短時音楽_終了秒.TabIndex = 14
        Me.NumericUpDown短時音楽_終了秒.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label短時音楽_終了時間
        '
        Me.Label短時音楽_終了時間.Location = New System.Drawing.Point(24, 72)
        Me.Label短時音楽_終了時間.Name = "Label短時音楽_終了時間"
        Me.Label短時音楽_終了時間.Size = New System.Drawing.Size(136, 20)
        Me.Label短時音楽_終了時間.TabIndex = 11
        Me.Label短時音楽_終了時間.Text = "時間"
        '
        'NumericUpDown短時音楽_終了分
        '
        Me.NumericUpDown短時音楽_終了分.Location = New System.Drawing.Point(72, 40)
        Me.NumericUpDown短時音楽_終了分.Maximum = New Decimal(New Integer() {59, 0, 0, 0})
        Me.NumericUpDown短時音楽_終了分.Minimum = New Decimal(New Integer() {1, 0, 0, -2147483648})
        Me.NumericUpDown短時音楽_終了分.Name = "NumericUpDown短時音楽_終了分"
        Me.NumericUpDown短時音楽_終了分.Size = New System.Drawing.Size(40, 27)
        Me.NumericUpDown短時音楽_終了分.TabIndex = 10
        Me.NumericUpDown短時音楽_終了分.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.NumericUpDown短時音楽_終了分.Value = New Decimal(New Integer() {1, 0, 0, -2147483648})
        '
        'NumericUpDown短時音楽_終了時
        '
        Me.NumericUpDown短時音楽_終了時.Location = New System.Drawing.Point(24, 40)
        Me.NumericUpDown短時音楽_終了時.Maximum = New Decimal(New Integer() {23, 0, 0, 0})
        Me.NumericUpDown短時音楽_終了時.Minimum = New Decimal(New Integer() {1, 0, 0, -2147483648})
        Me.NumericUpDown短時音楽_終了時.Name = "NumericUpDown短時音楽_終了時"
        Me.NumericUpDown短時音楽_終了時.Size = New System.Drawing.Size(40, 27)
        Me.NumericUpDown短時音楽_終了時.TabIndex = 9
        Me.NumericUpDown短時音楽_終了時.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.NumericUpDown短時音楽_終了時.Value = New Decimal(New Integer() {1, 0, 0, -2147483648})
        '
        'Label20
        '
        Me.Label20.Font = New System.Drawing.Font("ＭＳ Ｐ明朝", 15.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label20.Location = New System.Drawing.Point(104, 40)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(24, 24)
        Me.Label20.TabIndex = 15
        Me.Label20.Text = ":"
        Me.Label20.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label11
        '
        Me.Label11.Font = New System.Drawing.Font("ＭＳ Ｐ明朝", 15.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label11.Location = New System.Drawing.Point(56, 40)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(24, 24)
        Me.Label11.TabIndex = 13
        Me.Label11.Text = ":"
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'TabPage演奏時間
        '
        Me.TabPage演奏時間.Controls.Add(Me.Panel7)
        Me.TabPage演奏時間.Location = New System.Drawing.Point(4, 30)
        Me.TabPage演奏時間.Name = "TabPage演奏時間"
        Me.TabPage演奏時間.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage演奏時間.Size = New System.Drawing.Size(464, 118)
        Me.TabPage演奏時間.TabIndex = 1
        Me.TabPage演奏時間.Text = "演奏時間"
        Me.TabPage演奏時間.UseVisualStyleBackColor = True
        '
        'Panel7
        '
        Me.Panel7.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel7.Controls.Add(Me.CheckBox短時音楽_位置指定)
        Me.Panel7.Controls.Add(Me.CheckBox短時音楽_一曲全部)
        Me.Panel7.Controls.Add(Me.Label13)
        Me.Panel7.Controls.Add(Me.NumericUpDown短時音楽_繰り返し)
        Me.Panel7.Controls.Add(Me.CheckBox短時音楽_繰り返し)
        Me.Panel7.Controls.Add(Me.Label10)
        Me.Panel7.Controls.Add(Me.NumericUpDown短時音楽_終了位置)
        Me.Panel7.Controls.Add(Me.Label12)
        Me.Panel7.Controls.Add(Me.Label8)
        Me.Panel7.Controls.Add(Me.NumericUpDown短時音楽_開始位置)
        Me.Panel7.Controls.Add(Me.Label6)
        Me.Panel7.Controls.Add(Me.NumericUpDown短時音楽_補正)
        Me.Panel7.Controls.Add(Me.CheckBox短時音楽_補正)
        Me.Panel7.Controls.Add(Me.Label9)
        Me.Panel7.Controls.Add(Me.NumericUpDown短時音楽_演奏秒)
        Me.Panel7.Controls.Add(Me.Label15)
        Me.Panel7.Controls.Add(Me.Label16)
        Me.Panel7.Controls.Add(Me.Label短時音楽_演奏秒)
        Me.Panel7.Controls.Add(Me.Label短時音楽_補正)
        Me.Panel7.Location = New System.Drawing.Point(8, 4)
        Me.Panel7.Name = "Panel7"
        Me.Panel7.Size = New System.Drawing.Size(448, 116)
        Me.Panel7.TabIndex = 21
        '
        'CheckBox短時音楽_位置指定
        '
        Me.CheckBox短時音楽_位置指定.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.CheckBox短時音楽_位置指定.Location = New System.Drawing.Point(264, 8)
        Me.CheckBox短時音楽_位置指定.Name = "CheckBox短時音楽_位置指定"
        Me.CheckBox短時音楽_位置指定.Size = New System.Drawing.Size(200, 24)
        Me.CheckBox短時音楽_位置指定.TabIndex = 47
        Me.CheckBox短時音楽_位置指定.Text = "位置指定 000～999秒"
        Me.CheckBox短時音楽_位置指定.UseVisualStyleBackColor = True
        '
        'CheckBox短時音楽_一曲全部
        '
        Me.CheckBox短時音楽_一曲全部.Checked = True
        Me.CheckBox短時音楽_一曲全部.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBox短時音楽_一曲全部.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.CheckBox短時音楽_一曲全部.Location = New System.Drawing.Point(168, 8)
        Me.CheckBox短時音楽_一曲全部.Name = "CheckBox短時音楽_一曲全部"
        Me.CheckBox短時音楽_一曲全部.Size = New System.Drawing.Size(96, 24)
        Me.CheckBox短時音楽_一曲全部.TabIndex = 48
        Me.CheckBox短時音楽_一曲全部.Text = "一曲全部"
        Me.CheckBox短時音楽_一曲全部.UseVisualStyleBackColor = True
        '
        'Label13
        '
        Me.Label13.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label13.Location = New System.Drawing.Point(232, 64)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(23, 28)
        Me.Label13.TabIndex = 46
        Me.Label13.Text = "回"
        Me.Label13.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'NumericUpDown短時音楽_繰り返し
        '
        Me.NumericUpDown短時音楽_繰り返し.Location = New System.Drawing.Point(176, 64)
        Me.NumericUpDown短時音楽_繰り返し.Maximum = New Decimal(New Integer() {999, 0, 0, 0})
        Me.NumericUpDown短時音楽_繰り返し.Name = "NumericUpDown短時音楽_繰り返し"
        Me.NumericUpDown短時音楽_繰り返し.Size = New System.Drawing.Size(56, 27)
        Me.NumericUpDown短時音楽_繰り返し.TabIndex = 44
        Me.NumericUpDown短時音楽_繰り返し.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'CheckBox短時音楽_繰り返し
        '
        Me.CheckBox短時音楽_繰り返し.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.CheckBox短時音楽_繰り返し.Location = New System.Drawing.Point(168, 40)
        Me.CheckBox短時音楽_繰り返し.Name = "CheckBox短時音楽_繰り返し"
        Me.CheckBox短時音楽_繰り返し.Size = New System.Drawing.Size(88, 24)
        Me.CheckBox短時音楽_繰り返し.TabIndex = 45
        Me.CheckBox短時音楽_繰り返し.Text = "繰り返し"
        Me.CheckBox短時音楽_繰り返し.UseVisualStyleBackColor = True
        '
        'Label10
        '
        Me.Label10.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label10.Location = New System.Drawing.Point(416, 72)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(23, 28)
        Me.Label10.TabIndex = 43
        Me.Label10.Text = "秒"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'NumericUpDown短時音楽_終了位置
        '
        Me.NumericUpDown短時音楽_終了位置.Increment = New Decimal(New Integer() {5, 0, 0, 0})
        Me.NumericUpDown短時音楽_終了位置.Location = New System.Drawing.Point(352, 72)
        Me.NumericUpDown短時音楽_終了位置.Maximum = New Decimal(New Integer() {999, 0, 0, 0})
        Me.NumericUpDown短時音楽_終了位置.Name = "NumericUpDown短時音楽_終了位置"
        Me.NumericUpDown短時音楽_終了位置.Size = New System.Drawing.Size(64, 27)
        Me.NumericUpDown短時音楽_終了位置.TabIndex = 41
        Me.NumericUpDown短時音楽_終了位置.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label12
        '
        Me.Label12.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label12.Location = New System.Drawing.Point(280, 72)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(72, 24)
        Me.Label12.TabIndex = 42
        Me.Label12.Text = "終了位置"
        Me.Label12.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label8
        '
        Me.Label8.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label8.Location = New System.Drawing.Point(416, 40)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(23, 28)
        Me.Label8.TabIndex = 40
        Me.Label8.Text = "秒"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'NumericUpDown短時音楽_開始位置
        '
        Me.NumericUpDown短時音楽_開始位置.Increment = New Decimal(New Integer() {5, 0, 0, 0})
        Me.NumericUpDown短時音楽_開始位置.Location = New System.Drawing.Point(352, 40)
        Me.NumericUpDown短時音楽_開始位置.Maximum = New Decimal(New Integer() {999, 0, 0, 0})
        Me.NumericUpDown短時音楽_開始位置.Name = "NumericUpDown短時音楽_開始位置"
        Me.NumericUpDown短時音楽_開始位置.Size = New System.Drawing.Size(64, 27)
        Me.NumericUpDown短時音楽_開始位置.TabIndex = 27
        Me.NumericUpDown短時音楽_開始位置.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label6
        '
        Me.Label6.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label6.Location = New System.Drawing.Point(280, 40)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(72, 24)
        Me.Label6.TabIndex = 28
        Me.Label6.Text = "開始位置"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'NumericUpDown短時音楽_補正
        '
        Me.NumericUpDown短時音楽_補正.Location = New System.Drawing.Point(64, 64)
        Me.NumericUpDown短時音楽_補正.Maximum = New Decimal(New Integer() {9, 0, 0, 0})
        Me.NumericUpDown短時音楽_補正.Minimum = New Decimal(New Integer() {9, 0, 0, -2147483648})
        Me.NumericUpDown短時音楽_補正.Name = "NumericUpDown短時音楽_補正"
        Me.NumericUpDown短時音楽_補正.Size = New System.Drawing.Size(64, 27)
        Me.NumericUpDown短時音楽_補正.TabIndex = 10
        Me.NumericUpDown短時音楽_補正.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.NumericUpDown短時音楽_補正.Value = New Decimal(New Integer() {1, 0, 0, -2147483648})
        '
        'CheckBox短時音楽_補正
        '
        Me.CheckBox短時音楽_補正.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.CheckBox短時音楽_補正.Location = New System.Drawing.Point(8, 64)
        Me.CheckBox短時音楽_補正.Name = "CheckBox短時音楽_補正"
        Me.CheckBox短時音楽_補正.Size = New System.Drawing.Size(74, 24)
        Me.CheckBox短時音楽_補正.TabIndex = 26
        Me.CheckBox短時音楽_補正.Text = "補正"
        Me.CheckBox短時音楽_補正.UseVisualStyleBackColor = True
        '
        'Label9
        '
        Me.Label9.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label9.Location = New System.Drawing.Point(128, 64)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(24, 24)
        Me.Label9.TabIndex = 24
        Me.Label9.Text = "秒"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'NumericUpDown短時音楽_演奏秒
        '
        Me.NumericUpDown短時音楽_演奏秒.Increment = New Decimal(New Integer() {5, 0, 0, 0})
        Me.NumericUpDown短時音楽_演奏秒.Location = New System.Drawing.Point(64, 8)
        Me.NumericUpDown短時音楽_演奏秒.Maximum = New Decimal(New Integer() {120, 0, 0, 0})
        Me.NumericUpDown短時音楽_演奏秒.Name = "NumericUpDown短時音楽_演奏秒"
        Me.NumericUpDown短時音楽_演奏秒.Size = New System.Drawing.Size(64, 27)
        Me.NumericUpDown短時音楽_演奏秒.TabIndex = 9
        Me.NumericUpDown短時音楽_演奏秒.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.NumericUpDown短時音楽_演奏秒.Value = New Decimal(New Integer() {5, 0, 0, 0})
        '
        'Label15
        '
        Me.Label15.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label15.Location = New System.Drawing.Point(128, 8)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(24, 24)
        Me.Label15.TabIndex = 13
        Me.Label15.Text = "秒"
        Me.Label15.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label16
        '
        Me.Label16.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label16.Location = New System.Drawing.Point(24, 8)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(64, 24)
        Me.Label16.TabIndex = 12
        Me.Label16.Text = "演奏"
        Me.Label16.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label短時音楽_演奏秒
        '
        Me.Label短時音楽_演奏秒.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label短時音楽_演奏秒.Location = New System.Drawing.Point(24, 40)
        Me.Label短時音楽_演奏秒.Name = "Label短時音楽_演奏秒"
        Me.Label短時音楽_演奏秒.Size = New System.Drawing.Size(136, 20)
        Me.Label短時音楽_演奏秒.TabIndex = 11
        Me.Label短時音楽_演奏秒.Text = "時間"
        '
        'Label短時音楽_補正
        '
        Me.Label短時音楽_補正.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label短時音楽_補正.Location = New System.Drawing.Point(24, 96)
        Me.Label短時音楽_補正.Name = "Label短時音楽_補正"
        Me.Label短時音楽_補正.Size = New System.Drawing.Size(136, 20)
        Me.Label短時音楽_補正.TabIndex = 8
        Me.Label短時音楽_補正.Text = "補正"
        '
        'Button_説明書_短時音楽
        '
        Me.Button_説明書_短時音楽.Location = New System.Drawing.Point(480, 96)
        Me.Button_説明書_短時音楽.Name = "Button_説明書_短時音楽"
        Me.Button_説明書_短時音楽.Size = New System.Drawing.Size(104, 32)
        Me.Button_説明書_短時音楽.TabIndex = 39
        Me.Button_説明書_短時音楽.Text = "説明書"
        Me.Button_説明書_短時音楽.UseVisualStyleBackColor = True
        '
        'Button短時音楽記憶
        '
        Me.Button短時音楽記憶.Enabled = False
        Me.Button短時音楽記憶.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Button短時音楽記憶.Location = New System.Drawing.Point(592, 40)
        Me.Button短時音楽記憶.Name = "Button短時音楽記憶"
        Me.Button短時音楽記憶.Size = New System.Drawing.Size(47, 47)
        Me.Button短時音楽記憶.TabIndex = 37
        Me.Button短時音楽記憶.Text = "記憶"
        Me.Button短時音楽記憶.UseVisualStyleBackColor = True
        '
        'Label短時音楽_実行FullString
        '
        Me.Label短時音楽_実行FullString.AutoEllipsis = True
        Me.Label短時音楽_実行FullString.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label短時音楽_実行FullString.Location = New System.Drawing.Point(8, 240)
        Me.Label短時音楽_実行FullString.Name = "Label短時音楽_実行FullString"
        Me.Label短時音楽_実行FullString.Size = New System.Drawing.Size(632, 72)
        Me.Label短時音楽_実行FullString.TabIndex = 23
        Me.Label短時音楽_実行FullString.Text = "フルパス"
        '
        'TextBox短時音楽Option
        '
        Me.TextBox短時音楽Option.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.TextBox短時音楽Option.Location = New System.Drawing.Point(8, 192)
        Me.TextBox短時音楽Option.Multiline = True
        Me.TextBox短時音楽Option.Name = "TextBox短時音楽Option"
        Me.TextBox短時音楽Option.Size = New System.Drawing.Size(632, 40)
        Me.TextBox短時音楽Option.TabIndex = 22
        '
        'Label短時音楽FileName
        '
        Me.Label短時音楽FileName.AutoSize = True
        Me.Label短時音楽FileName.Location = New System.Drawing.Point(16, 16)
        Me.Label短時音楽FileName.Name = "Label短時音楽FileName"
        Me.Label短時音楽FileName.Size = New System.Drawing.Size(89, 20)
        Me.Label短時音楽FileName.TabIndex = 17
        Me.Label短時音楽FileName.Text = "短時音楽"
        '
        'CheckBox短時音楽_ファイルなし
        '
        Me.CheckBox短時音楽_ファイルなし.AutoSize = True
        Me.CheckBox短時音楽_ファイルなし.Location = New System.Drawing.Point(480, 160)
        Me.CheckBox短時音楽_ファイルなし.Name = "CheckBox短時音楽_ファイルなし"
        Me.CheckBox短時音楽_ファイルなし.Size = New System.Drawing.Size(115, 24)
        Me.CheckBox短時音楽_ファイルなし.TabIndex = 16
        Me.CheckBox短時音楽_ファイルなし.Text = "ファイルなし"
        Me.CheckBox短時音楽_ファイルなし.UseVisualStyleBackColor = True
        '
        'CheckBox短時音楽_コマンドなし
        '
        Me.CheckBox短時音楽_コマンドなし.AutoSize = True
        Me.CheckBox短時音楽_コマンドなし.Location = New System.Drawing.Point(480, 136)
        Me.CheckBox短時音楽_コマンドなし.Name = "CheckBox短時音楽_コマンドなし"
        Me.CheckBox短時音楽_コマンドなし.Size = New System.Drawing.Size(117, 24)
        Me.CheckBox短時音楽_コマンドなし.TabIndex = 15
        Me.CheckBox短時音楽_コマンドなし.Text = "コマンドなし"
        Me.CheckBox短時音楽_コマンドなし.UseVisualStyleBackColor = True
        '
        'Button短時音楽実行
        '
        Me.Button短時音楽実行.Location = New System.Drawing.Point(480, 40)
        Me.Button短時音楽実行.Name = "Button短時音楽実行"
        Me.Button短時音楽実行.Size = New System.Drawing.Size(104, 48)
        Me.Button短時音楽実行.TabIndex = 14
        Me.Button短時音楽実行.Text = "　　　実行"
        Me.Button短時音楽実行.UseVisualStyleBackColor = True
        '
        'TabPage短時動画
        '
        Me.TabPage短時動画.Controls.Add(Me.Button_説明書_短時動画)
        Me.TabPage短時動画.Controls.Add(Me.Button短時動画記憶)
        Me.TabPage短時動画.Controls.Add(Me.CheckBox短時動画_ファイルなし)
        Me.TabPage短時動画.Controls.Add(Me.CheckBox短時動画_コマンドなし)
        Me.TabPage短時動画.Controls.Add(Me.Label短時動画_実行FullString)
        Me.TabPage短時動画.Controls.Add(Me.TextBox短時動画Option)
        Me.TabPage短時動画.Controls.Add(Me.Panel9)
        Me.TabPage短時動画.Controls.Add(Me.Panel8)
        Me.TabPage短時動画.Controls.Add(Me.Button短時動画実行)
        Me.TabPage短時動画.Controls.Add(Me.Label短時動画FileName)
        Me.TabPage短時動画.Location = New System.Drawing.Point(4, 30)
        Me.TabPage短時動画.Name = "TabPage短時動画"
        Me.TabPage短時動画.Size = New System.Drawing.Size(648, 326)
        Me.TabPage短時動画.TabIndex = 2
        Me.TabPage短時動画.Text = "短時動画"
        Me.TabPage短時動画.UseVisualStyleBackColor = True
        '
        'Button_説明書_短時動画
        '
        Me.Button_説明書_短時動画.Location = New System.Drawing.Point(472, 96)
        Me.Button_説明書_短時動画.Name = "Button_説明書_短時動画"
        Me.Button_説明書_短時動画.Size = New System.Drawing.Size(104, 32)
        Me.Button_説明書_短時動画.TabIndex = 39
        Me.Button_説明書_短時動画.Text = "説明書"
        Me.Button_説明書_短時動画.UseVisualStyleBackColor = True
        '
        'Button短時動画記憶
        '
        Me.Button短時動画記憶.Enabled = False
        Me.Button短時動画記憶.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Button短時動画記憶.Location = New System.Drawing.Point(584, 40)
        Me.Button短時動画記憶.Name = "Button短時動画記憶"
        Me.Button短時動画記憶.Size = New System.Drawing.Size(55, 47)
        Me.Button短時動画記憶.TabIndex = 37
        Me.Button短時動画記憶.Text = "記憶"
        Me.Button短時動画記憶.UseVisualStyleBackColor = True
        '
        'CheckBox短時動画_ファイルなし
        '
        Me.CheckBox短時動画_ファイルなし.AutoSize = True
        Me.CheckBox短時動画_ファイルなし.Location = New System.Drawing.Point(472, 160)
        Me.CheckBox短時動画_ファイルなし.Name = "CheckBox短時動画_ファイルなし"
        Me.CheckBox短時動画_ファイルなし.Size = New System.Drawing.Size(115, 24)
        Me.CheckBox短時動画_ファイルなし.TabIndex = 34
        Me.CheckBox短時動画_ファイルなし.Text = "ファイルなし"
        Me.CheckBox短時動画_ファイルなし.UseVisualStyleBackColor = True
        '
        'CheckBox短時動画_コマンドなし
        '
        Me.CheckBox短時動画_コマンドなし.AutoSize = True
        Me.CheckBox短時動画_コマンドなし.Location = New System.Drawing.Point(472, 136)
        Me.CheckBox短時動画_コマンドなし.Name = "CheckBox短時動画_コマンドなし"
        Me.CheckBox短時動画_コマンドなし.Size = New System.Drawing.Size(117, 24)
        Me.CheckBox短時動画_コマンドなし.TabIndex = 33
        Me.CheckBox短時動画_コマンドなし.Text = "コマンドなし"
        Me.CheckBox短時動画_コマンドなし.UseVisualStyleBackColor = True
        '
        'Label短時動画_実行FullString
        '
        Me.Label短時動画_実行FullString.AutoEllipsis = True
        Me.Label短時動画_実行FullString.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label短時動画_実行FullString.Location = New System.Drawing.Point(8, 240)
        Me.Label短時動画_実行FullString.Name = "Label短時動画_実行FullString"
        Me.Label短時動画_実行FullString.Size = New System.Drawing.Size(632, 72)
        Me.Label短時動画_実行FullString.TabIndex = 32
        Me.Label短時動画_実行FullString.Text = "フルパス"
        '
        'TextBox短時動画Option
        '
        Me.TextBox短時動画Option.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.TextBox短時動画Option.Location = New System.Drawing.Point(8, 192)
        Me.TextBox短時動画Option.Multiline = True
        Me.TextBox短時動画Option.Name = "TextBox短時動画Option"
        Me.TextBox短時動画Option.Size = New System.Drawing.Size(632, 40)
        Me.TextBox短時動画Option.TabIndex = 31
        '
        'Panel9
        '
        Me.Panel9.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel9.Controls.Add(Me.Label動画秒)
        Me.Panel9.Controls.Add(Me.Label14)
        Me.Panel9.Controls.Add(Me.Label17)
        Me.Panel9.Controls.Add(Me.Label18)
        Me.Panel9.Controls.Add(Me.Label22)
        Me.Panel9.Controls.Add(Me.NumericUpDown短時動画_開始秒)
        Me.Panel9.Controls.Add(Me.Label21)
        Me.Panel9.Controls.Add(Me.Label26)
        Me.Panel9.Controls.Add(Me.Label25)
        Me.Panel9.Controls.Add(Me.NumericUpDown短時動画_大きさ)
        Me.Panel9.Controls.Add(Me.Label30)
        Me.Panel9.Controls.Add(Me.NumericUpDown短時動画_透明度)
        Me.Panel9.Controls.Add(Me.NumericUpDown短時動画_再生秒)
        Me.Panel9.Location = New System.Drawing.Point(8, 40)
        Me.Panel9.Name = "Panel9"
        Me.Panel9.Size = New System.Drawing.Size(192, 152)
        Me.Panel9.TabIndex = 30
        '
        'Label動画秒
        '
        Me.Label動画秒.AutoSize = True
        Me.Label動画秒.Font = New System.Drawing.Font("ＭＳ Ｐ明朝", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label動画秒.Location = New System.Drawing.Point(8, 136)
        Me.Label動画秒.Name = "Label動画秒"
        Me.Label動画秒.Size = New System.Drawing.Size(107, 14)
        Me.Label動画秒.TabIndex = 26
        Me.Label動画秒.Text = "0:00:00～1:00:00"
        '
        'Label14
        '
        Me.Label14.Location = New System.Drawing.Point(8, 8)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(69, 24)
        Me.Label14.TabIndex = 23
        Me.Label14.Text = "開始秒"
        Me.Label14.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label17
        '
        Me.Label17.Location = New System.Drawing.Point(8, 40)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(69, 24)
        Me.Label17.TabIndex = 2
        Me.Label17.Text = "再生秒"
        Me.Label17.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label18
        '
        Me.Label18.Location = New System.Drawing.Point(9, 73)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(69, 23)
        Me.Label18.TabIndex = 3
        Me.Label18.Text = "透明度"
        Me.Label18.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label22
        '
        Me.Label22.Location = New System.Drawing.Point(151, 7)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(29, 24)
        Me.Label22.TabIndex = 24
        Me.Label22.Text = "秒"
        Me.Label22.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'NumericUpDown短時動画_開始秒
        '
        Me.NumericUpDown短時動画_開始秒.Increment = New Decimal(New Integer() {5, 0, 0, 0})
        Me.NumericUpDown短時動画_開始秒.Location = New System.Drawing.Point(79, 7)
        Me.NumericUpDown短時動画_開始秒.Maximum = New Decimal(New Integer() {7200, 0, 0, 0})
        Me.NumericUpDown短時動画_開始秒.Name = "NumericUpDown短時動画_開始秒"
        Me.NumericUpDown短時動画_開始秒.Size = New System.Drawing.Size(64, 27)
        Me.NumericUpDown短時動画_開始秒.TabIndex = 25
        Me.NumericUpDown短時動画_開始秒.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.NumericUpDown短時動画_開始秒.Value = New Decimal(New Integer() {5, 0, 0, 0})
        '
        'Label21
        '
        Me.Label21.Location = New System.Drawing.Point(8, 104)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(58, 24)
        Me.Label21.TabIndex = 4
        Me.Label21.Text = "大きさ"
        Me.Label21.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label26
        '
        Me.Label26.Location = New System.Drawing.Point(152, 40)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(29, 24)
        Me.Label26.TabIndex = 9
        Me.Label26.Text = "秒"
        Me.Label26.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label25
        '
        Me.Label25.Location = New System.Drawing.Point(153, 73)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(29, 23)
        Me.Label25.TabIndex = 10
        Me.Label25.Text = "％"
        Me.Label25.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'NumericUpDown短時動画_大きさ
        '
        Me.NumericUpDown短時動画_大きさ.Increment = New Decimal(New Integer() {5, 0, 0, 0})
        Me.NumericUpDown短時動画_大きさ.Location = New System.Drawing.Point(80, 104)
        Me.NumericUpDown短時動画_大きさ.Name = "NumericUpDown短時動画_大きさ"
        Me.NumericUpDown短時動画_大きさ.Size = New System.Drawing.Size(64, 27)
        Me.NumericUpDown短時動画_大きさ.TabIndex = 22
        Me.NumericUpDown短時動画_大きさ.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.NumericUpDown短時動画_大きさ.Value = New Decimal(New Integer() {35, 0, 0, 0})
        '
        'Label30
        '
        Me.Label30.Location = New System.Drawing.Point(152, 104)
        Me.Label30.Name = "Label30"
        Me.Label30.Size = New System.Drawing.Size(29, 24)
        Me.Label30.TabIndex = 11
        Me.Label30.Text = "％"
        Me.Label30.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'NumericUpDown短時動画_透明度
        '
        Me.NumericUpDown短時動画_透明度.Increment = New Decimal(New Integer() {5, 0, 0, 0})
        Me.NumericUpDown短時動画_透明度.Location = New System.Drawing.Point(80, 72)
        Me.NumericUpDown短時動画_透明度.Name = "NumericUpDown短時動画_透明度"
        Me.NumericUpDown短時動画_透明度.Size = New System.Drawing.Size(64, 27)
        Me.NumericUpDown短時動画_透明度.TabIndex = 21
        Me.NumericUpDown短時動画_透明度.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.NumericUpDown短時動画_透明度.Value = New Decimal(New Integer() {80, 0, 0, 0})
        '
        'NumericUpDown短時動画_再生秒
        '
        Me.NumericUpDown短時動画_再生秒.Increment = New Decimal(New Integer() {5, 0, 0, 0})
        Me.NumericUpDown短時動画_再生秒.Location = New System.Drawing.Point(80, 40)
        Me.NumericUpDown短時動画_再生秒.Maximum = New Decimal(New Integer() {600, 0, 0, 0})
        Me.NumericUpDown短時動画_再生秒.Name = "NumericUpDown短時動画_再生秒"
        Me.NumericUpDown短時動画_再生秒.Size = New System.Drawing.Size(64, 27)
        Me.NumericUpDown短時動画_再生秒.TabIndex = 20
        Me.NumericUpDown短時動画_再生秒.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.NumericUpDown短時動画_再生秒.Value = New Decimal(New Integer() {5, 0, 0, 0})
        '
        'Panel8
        '
        Me.Panel8.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel8.Controls.Add(Me.CheckBox短時動画_粗く)
        Me.Panel8.Controls.Add(Me.CheckBox短時動画_全体)
        Me.Panel8.Controls.Add(Me.CheckBox短時動画_ミュート)
        Me.Panel8.Controls.Add(Me.CheckBox短時動画_元型サイズ)
        Me.Panel8.Controls.Add(Me.PictureBox短時動画位置)
        Me.Panel8.Controls.Add(Me.Label短時動画_座標)
        Me.Panel8.Location = New System.Drawing.Point(208, 40)
        Me.Panel8.Name = "Panel8"
        Me.Panel8.Size = New System.Drawing.Size(256, 152)
        Me.Panel8.TabIndex = 29
        '
        'CheckBox短時動画_粗く
        '
        Me.CheckBox短時動画_粗く.AutoSize = True
        Me.CheckBox短時動画_粗く.Checked = True
        Me.CheckBox短時動画_粗く.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBox短時動画_粗く.Location = New System.Drawing.Point(144, 80)
        Me.CheckBox短時動画_粗く.Name = "CheckBox短時動画_粗く"
        Me.CheckBox短時動画_粗く.Size = New System.Drawing.Size(58, 24)
        Me.CheckBox短時動画_粗く.TabIndex = 27
        Me.CheckBox短時動画_粗く.Text = "粗く"
        Me.CheckBox短時動画_粗く.UseVisualStyleBackColor = True
        '
        'CheckBox短時動画_全体
        '
        Me.CheckBox短時動画_全体.AutoSize = True
        Me.CheckBox短時動画_全体.Location = New System.Drawing.Point(144, 16)
        Me.CheckBox短時動画_全体.Name = "CheckBox短時動画_全体"
        Me.CheckBox短時動画_全体.Size = New System.Drawing.Size(114, 24)
        Me.CheckBox短時動画_全体.TabIndex = 23
        Me.CheckBox短時動画_全体.Text = "ﾀｽｸﾊﾞｰ含"
        Me.CheckBox短時動画_全体.UseVisualStyleBackColor = True
        '
        'CheckBox短時動画_ミュート
        '
        Me.CheckBox短時動画_ミュート.AutoSize = True
        Me.CheckBox短時動画_ミュート.Location = New System.Drawing.Point(144, 112)
        Me.CheckBox短時動画_ミュート.Name = "CheckBox短時動画_ミュート"
        Me.CheckBox短時動画_ミュート.Size = New System.Drawing.Size(83, 24)
        Me.CheckBox短時動画_ミュート.TabIndex = 25
        Me.CheckBox短時動画_ミュート.Text = "ミュート"
        Me.CheckBox短時動画_ミュート.UseVisualStyleBackColor = True
        '
        'CheckBox短時動画_元型サイズ
        '
        Me.CheckBox短時動画_元型サイズ.AutoSize = True
        Me.CheckBox短時動画_元型サイズ.Location = New System.Drawing.Point(144, 48)
        Me.CheckBox短時動画_元型サイズ.Name = "CheckBox短時動画_元型サイズ"
        Me.CheckBox短時動画_元型サイズ.Size = New System.Drawing.Size(114, 24)
        Me.CheckBox短時動画_元型サイズ.TabIndex = 24
        Me.CheckBox短時動画_元型サイズ.Text = "元型サイズ"
        Me.CheckBox短時動画_元型サイズ.UseVisualStyleBackColor = True
        '
        'PictureBox短時動画位置
        '
        Me.PictureBox短時動画位置.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.PictureBox短時動画位置.Location = New System.Drawing.Point(8, 8)
        Me.PictureBox短時動画位置.Name = "PictureBox短時動画位置"
        Me.PictureBox短時動画位置.Size = New System.Drawing.Size(128, 80)
        Me.PictureBox短時動画位置.TabIndex = 26
        Me.PictureBox短時動画位置.TabStop = False
        '
        'Label短時動画_座標
        '
        Me.Label短時動画_座標.AutoSize = True
        Me.Label短時動画_座標.Location = New System.Drawing.Point(8, 104)
        Me.Label短時動画_座標.Name = "Label短時動画_座標"
        Me.Label短時動画_座標.Size = New System.Drawing.Size(42, 20)
        Me.Label短時動画_座標.TabIndex = 5
        Me.Label短時動画_座標.Text = "ｘ、ｙ"
        '
        'Button短時動画実行
        '
        Me.Button短時動画実行.Location = New System.Drawing.Point(472, 40)
        Me.Button短時動画実行.Name = "Button短時動画実行"
        Me.Button短時動画実行.Size = New System.Drawing.Size(104, 48)
        Me.Button短時動画実行.TabIndex = 27
        Me.Button短時動画実行.Text = "　　　実行"
        Me.Button短時動画実行.UseVisualStyleBackColor = True
        '
        'Label短時動画FileName
        '
        Me.Label短時動画FileName.AutoSize = True
        Me.Label短時動画FileName.Location = New System.Drawing.Point(16, 16)
        Me.Label短時動画FileName.Name = "Label短時動画FileName"
        Me.Label短時動画FileName.Size = New System.Drawing.Size(89, 20)
        Me.Label短時動画FileName.TabIndex = 12
        Me.Label短時動画FileName.Text = "短時動画"
        '
        'TabPage短時間タイマー
        '
        Me.TabPage短時間タイマー.Controls.Add(Me.Button_説明書_短時タイマー)
        Me.TabPage短時間タイマー.Controls.Add(Me.Button短時間タイマー記憶)
        Me.TabPage短時間タイマー.Controls.Add(Me.Label短時間タイマ_実行FullString)
        Me.TabPage短時間タイマー.Controls.Add(Me.CheckBox短時間タイマ_ファイルなし)
        Me.TabPage短時間タイマー.Controls.Add(Me.CheckBox短時間タイマ_コマンドなし)
        Me.TabPage短時間タイマー.Controls.Add(Me.Button短時間タイマー実行)
        Me.TabPage短時間タイマー.Controls.Add(Me.TextBox短時間タイマーOption)
        Me.TabPage短時間タイマー.Controls.Add(Me.Panel3)
        Me.TabPage短時間タイマー.Controls.Add(Me.Panel2)
        Me.TabPage短時間タイマー.Controls.Add(Me.Panel1)
        Me.TabPage短時間タイマー.Controls.Add(Me.Label短時間タイマーFileName)
        Me.TabPage短時間タイマー.Location = New System.Drawing.Point(4, 30)
        Me.TabPage短時間タイマー.Name = "TabPage短時間タイマー"
        Me.TabPage短時間タイマー.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage短時間タイマー.Size = New System.Drawing.Size(648, 326)
        Me.TabPage短時間タイマー.TabIndex = 0
        Me.TabPage短時間タイマー.Text = "短時間ﾀｲﾏｰ"
        Me.TabPage短時間タイマー.UseVisualStyleBackColor = True
        '
        'Button_説明書_短時タイマー
        '
        Me.Button_説明書_短時タイマー.Location = New System.Drawing.Point(472, 96)
        Me.Button_説明書_短時タイマー.Name = "Button_説明書_短時タイマー"
        Me.Button_説明書_短時タイマー.Size = New System.Drawing.Size(104, 32)
        Me.Button_説明書_短時タイマー.TabIndex = 39
        Me.Button_説明書_短時タイマー.Text = "説明書"
        Me.Button_説明書_短時タイマー.UseVisualStyleBackColor = True
        '
        'Button短時間タイマー記憶
        '
        Me.Button短時間タイマー記憶.Enabled = False
        Me.Button短時間タイマー記憶.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Button短時間タイマー記憶.Location = New System.Drawing.Point(584, 40)
        Me.Button短時間タイマー記憶.Name = "Button短時間タイマー記憶"
        Me.Button短時間タイマー記憶.Size = New System.Drawing.Size(55, 48)
        Me.Button短時間タイマー記憶.TabIndex = 37
        Me.Button短時間タイマー記憶.Text = "記憶"
        Me.Button短時間タイマー記憶.UseVisualStyleBackColor = True
        '
        'Label短時間タイマ_実行FullString
        '
        Me.Label短時間タイマ_実行FullString.AutoEllipsis = True
        Me.Label短時間タイマ_実行FullString.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label短時間タイマ_実行FullString.Location = New System.Drawing.Point(8, 240)
        Me.Label短時間タイマ_実行FullString.Name = "Label短時間タイマ_実行FullString"
        Me.Label短時間タイマ_実行FullString.Size = New System.Drawing.Size(632, 72)
        Me.Label短時間タイマ_実行FullString.TabIndex = 14
        Me.Label短時間タイマ_実行FullString.Text = "フルパス"
        '
        'CheckBox短時間タイマ_ファイルなし
        '
        Me.CheckBox短時間タイマ_ファイルなし.AutoSize = True
        Me.CheckBox短時間タイマ_ファイルなし.Location = New System.Drawing.Point(472, 160)
        Me.CheckBox短時間タイマ_ファイルなし.Name = "CheckBox短時間タイマ_ファイルなし"
        Me.CheckBox短時間タイマ_ファイルなし.Size = New System.Drawing.Size(115, 24)
        Me.CheckBox短時間タイマ_ファイルなし.TabIndex = 13
        Me.CheckBox短時間タイマ_ファイルなし.Text = "ファイルなし"
        Me.CheckBox短時間タイマ_ファイルなし.UseVisualStyleBackColor = True
        '
        'CheckBox短時間タイマ_コマンドなし
        '
        Me.CheckBox短時間タイマ_コマンドなし.AutoSize = True
        Me.CheckBox短時間タイマ_コマンドなし.Location = New System.Drawing.Point(472, 136)
        Me.CheckBox短時間タイマ_コマンドなし.Name = "CheckBox短時間タイマ_コマンドなし"
        Me.CheckBox短時間タイマ_コマンドなし.Size = New System.Drawing.Size(117, 24)
        Me.CheckBox短時間タイマ_コマンドなし.TabIndex = 12
        Me.CheckBox短時間タイマ_コマンドなし.Text = "コマンドなし"
        Me.CheckBox短時間タイマ_コマンドなし.UseVisualStyleBackColor = True
        '
        'Button短時間タイマー実行
        '
        Me.Button短時間タイマー実行.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.Button短時間タイマー実行.Location = New System.Drawing.Point(472, 40)
        Me.Button短時間タイマー実行.Name = "Button短時間タイマー実行"
        Me.Button短時間タイマー実行.Size = New System.Drawing.Size(104, 48)
        Me.Button短時間タイマー実行.TabIndex = 10
        Me.Button短時間タイマー実行.Text = "　　　実行"
        Me.Button短時間タイマー実行.UseVisualStyleBackColor = False
        '
        'TextBox短時間タイマーOption
        '
        Me.TextBox短時間タイマーOption.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.TextBox短時間タイマーOption.Location = New System.Drawing.Point(8, 192)
        Me.TextBox短時間タイマーOption.Multiline = True
        Me.TextBox短時間タイマーOption.Name = "TextBox短時間タイマーOption"
        Me.TextBox短時間タイマーOption.Size = New System.Drawing.Size(632, 40)
        Me.TextBox短時間タイマーOption.TabIndex = 9
        '
        'Panel3
        '
        Me.Panel3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel3.Controls.Add(Me.Label1)
        Me.Panel3.Controls.Add(Me.Label短時間タイマー秒)
        Me.Panel3.Controls.Add(Me.Label短時間タイマー時間)
        Me.Panel3.Controls.Add(Me.NumericUpDown短時間タイマー秒)
        Me.Panel3.Controls.Add(Me.NumericUpDown短時間タイマー分)
        Me.Panel3.Controls.Add(Me.Label4)
        Me.Panel3.Location = New System.Drawing.Point(304, 40)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(159, 144)
        Me.Panel3.TabIndex = 8
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("ＭＳ Ｐ明朝", 15.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label1.Location = New System.Drawing.Point(56, 40)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(24, 24)
        Me.Label1.TabIndex = 13
        Me.Label1.Text = ":"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label短時間タイマー秒
        '
        Me.Label短時間タイマー秒.Location = New System.Drawing.Point(8, 112)
        Me.Label短時間タイマー秒.Name = "Label短時間タイマー秒"
        Me.Label短時間タイマー秒.Size = New System.Drawing.Size(144, 20)
        Me.Label短時間タイマー秒.TabIndex = 12
        Me.Label短時間タイマー秒.Text = "時間"
        Me.Label短時間タイマー秒.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label短時間タイマー時間
        '
        Me.Label短時間タイマー時間.Location = New System.Drawing.Point(8, 80)
        Me.Label短時間タイマー時間.Name = "Label短時間タイマー時間"
        Me.Label短時間タイマー時間.Size = New System.Drawing.Size(160, 20)
        Me.Label短時間タイマー時間.TabIndex = 11
        Me.Label短時間タイマー時間.Text = "時間"
        '
        'NumericUpDown短時間タイマー秒
        '
        Me.NumericUpDown短時間タイマー秒.Increment = New Decimal(New Integer() {10, 0, 0, 0})
        Me.NumericUpDown短時間タイマー秒.Location = New System.Drawing.Point(80, 40)
        Me.NumericUpDown短時間タイマー秒.Maximum = New Decimal(New Integer() {60, 0, 0, 0})
        Me.NumericUpDown短時間タイマー秒.Minimum = New Decimal(New Integer() {1, 0, 0, -2147483648})
        Me.NumericUpDown短時間タイマー秒.Name = "NumericUpDown短時間タイマー秒"
        Me.NumericUpDown短時間タイマー秒.Size = New System.Drawing.Size(48, 27)
        Me.NumericUpDown短時間タイマー秒.TabIndex = 10
        Me.NumericUpDown短時間タイマー秒.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'NumericUpDown短時間タイマー分
        '
        Me.NumericUpDown短時間タイマー分.Location = New System.Drawing.Point(8, 40)
        Me.NumericUpDown短時間タイマー分.Maximum = New Decimal(New Integer() {60, 0, 0, 0})
        Me.NumericUpDown短時間タイマー分.Minimum = New Decimal(New Integer() {1, 0, 0, -2147483648})
        Me.NumericUpDown短時間タイマー分.Name = "NumericUpDown短時間タイマー分"
        Me.NumericUpDown短時間タイマー分.Size = New System.Drawing.Size(48, 27)
        Me.NumericUpDown短時間タイマー分.TabIndex = 9
        Me.NumericUpDown短時間タイマー分.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.NumericUpDown短時間タイマー分.Value = New Decimal(New Integer() {5, 0, 0, 0})
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(8, 8)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(49, 20)
        Me.Label4.TabIndex = 8
        Me.Label4.Text = "時間"
        '
        'Panel2
        '
        Me.Panel2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel2.Controls.Add(Me.Label2)
        Me.Panel2.Controls.Add(Me.RadioButton短時間タイマー大きさ普通)
        Me.Panel2.Controls.Add(Me.RadioButton短時間タイマー大きさ小)
        Me.Panel2.Controls.Add(Me.RadioButton短時間タイマー大きさ特大)
        Me.Panel2.Controls.Add(Me.RadioButton短時間タイマー大きさ大)
        Me.Panel2.Location = New System.Drawing.Point(7, 39)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(121, 144)
        Me.Panel2.TabIndex = 7
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(8, 8)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(58, 20)
        Me.Label2.TabIndex = 6
        Me.Label2.Text = "大きさ"
        '
        'RadioButton短時間タイマー大きさ普通
        '
        Me.RadioButton短時間タイマー大きさ普通.AutoSize = True
        Me.RadioButton短時間タイマー大きさ普通.Checked = True
        Me.RadioButton短時間タイマー大きさ普通.Location = New System.Drawing.Point(8, 88)
        Me.RadioButton短時間タイマー大きさ普通.Name = "RadioButton短時間タイマー大きさ普通"
        Me.RadioButton短時間タイマー大きさ普通.Size = New System.Drawing.Size(67, 24)
        Me.RadioButton短時間タイマー大きさ普通.TabIndex = 4
        Me.RadioButton短時間タイマー大きさ普通.TabStop = True
        Me.RadioButton短時間タイマー大きさ普通.Text = "普通"
        Me.RadioButton短時間タイマー大きさ普通.UseVisualStyleBackColor = True
        '
        'RadioButton短時間タイマー大きさ小
        '
        Me.RadioButton短時間タイマー大きさ小.AutoSize = True
        Me.RadioButton短時間タイマー大きさ小.Location = New System.Drawing.Point(8, 112)
        Me.RadioButton短時間タイマー大きさ小.Name = "RadioButton短時間タイマー大きさ小"
        Me.RadioButton短時間タイマー大きさ小.Size = New System.Drawing.Size(47, 24)
        Me.RadioButton短時間タイマー大きさ小.TabIndex = 5
        Me.RadioButton短時間タイマー大きさ小.Text = "小"
        Me.RadioButton短時間タイマー大きさ小.UseVisualStyleBackColor = True
        '
        'RadioButton短時間タイマー大きさ特大
        '
        Me.RadioButton短時間タイマー大きさ特大.AutoSize = True
        Me.RadioButton短時間タイマー大きさ特大.Location = New System.Drawing.Point(8, 40)
        Me.RadioButton短時間タイマー大きさ特大.Name = "RadioButton短時間タイマー大きさ特大"
        Me.RadioButton短時間タイマー大きさ特大.Size = New System.Drawing.Size(67, 24)
        Me.RadioButton短時間タイマー大きさ特大.TabIndex = 2
        Me.RadioButton短時間タイマー大きさ特大.Text = "特大"
        Me.RadioButton短時間タイマー大きさ特大.UseVisualStyleBackColor = True
        '
        'RadioButton短時間タイマー大きさ大
        '
        Me.RadioButton短時間タイマー大きさ大.AutoSize = True
        Me.RadioButton短時間タイマー大きさ大.Location = New System.Drawing.Point(8, 64)
        Me.RadioButton短時間タイマー大きさ大.Name = "RadioButton短時間タイマー大きさ大"
        Me.RadioButton短時間タイマー大きさ大.Size = New System.Drawing.Size(47, 24)
        Me.RadioButton短時間タイマー大きさ大.TabIndex = 3
        Me.RadioButton短時間タイマー大きさ大.Text = "大"
        Me.RadioButton短時間タイマー大きさ大.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel1.Controls.Add(Me.Label3)
        Me.Panel1.Controls.Add(Me.RadioButton短時間タイマー普通)
        Me.Panel1.Controls.Add(Me.RadioButton短時間タイマー粗い)
        Me.Panel1.Controls.Add(Me.RadioButton短時間タイマー超滑らか)
        Me.Panel1.Controls.Add(Me.RadioButton短時間タイマー滑らか)
        Me.Panel1.Location = New System.Drawing.Point(144, 40)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(144, 144)
        Me.Panel1.TabIndex = 6
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(8, 8)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(44, 20)
        Me.Label3.TabIndex = 8
        Me.Label3.Text = "動き"
        '
        'RadioButton短時間タイマー普通
        '
        Me.RadioButton短時間タイマー普通.AutoSize = True
        Me.RadioButton短時間タイマー普通.Checked = True
        Me.RadioButton短時間タイマー普通.Location = New System.Drawing.Point(8, 88)
        Me.RadioButton短時間タイマー普通.Name = "RadioButton短時間タイマー普通"
        Me.RadioButton短時間タイマー普通.Size = New System.Drawing.Size(67, 24)
        Me.RadioButton短時間タイマー普通.TabIndex = 4
        Me.RadioButton短時間タイマー普通.TabStop = True
        Me.RadioButton短時間タイマー普通.Text = "普通"
        Me.RadioButton短時間タイマー普通.UseVisualStyleBackColor = True
        '
        'RadioButton短時間タイマー粗い
        '
        Me.RadioButton短時間タイマー粗い.AutoSize = True
        Me.RadioButton短時間タイマー粗い.Location = New System.Drawing.Point(8, 112)
        Me.RadioButton短時間タイマー粗い.Name = "RadioButton短時間タイマー粗い"
        Me.RadioButton短時間タイマー粗い.Size = New System.Drawing.Size(63, 24)
        Me.RadioButton短時間タイマー粗い.TabIndex = 5
        Me.RadioButton短時間タイマー粗い.Text = "粗い"
        Me.RadioButton短時間タイマー粗い.UseVisualStyleBackColor = True
        '
        'RadioButton短時間タイマー超滑らか
        '
        Me.RadioButton短時間タイマー超滑らか.AutoSize = True
        Me.RadioButton短時間タイマー超滑らか.Location = New System.Drawing.Point(8, 40)
        Me.RadioButton短時間タイマー超滑らか.Name = "RadioButton短時間タイマー超滑らか"
        Me.RadioButton短時間タイマー超滑らか.Size = New System.Drawing.Size(97, 24)
        Me.RadioButton短時間タイマー超滑らか.TabIndex = 2
        Me.RadioButton短時間タイマー超滑らか.Text = "超滑らか"
        Me.RadioButton短時間タイマー超滑らか.UseVisualStyleBackColor = True
        '
        'RadioButton短時間タイマー滑らか
        '
        Me.RadioButton短時間タイマー滑らか.AutoSize = True
        Me.RadioButton短時間タイマー滑らか.Location = New System.Drawing.Point(8, 64)
        Me.RadioButton短時間タイマー滑らか.Name = "RadioButton短時間タイマー滑らか"
        Me.RadioButton短時間タイマー滑らか.Size = New System.Drawing.Size(77, 24)
        Me.RadioButton短時間タイマー滑らか.TabIndex = 3
        Me.RadioButton短時間タイマー滑らか.Text = "滑らか"
        Me.RadioButton短時間タイマー滑らか.UseVisualStyleBackColor = True
        '
        'Label短時間タイマーFileName
        '
        Me.Label短時間タイマーFileName.AutoSize = True
        Me.Label短時間タイマーFileName.Location = New System.Drawing.Point(16, 16)
        Me.Label短時間タイマーFileName.Name = "Label短時間タイマーFileName"
        Me.Label短時間タイマーFileName.Size = New System.Drawing.Size(128, 20)
        Me.Label短時間タイマーFileName.TabIndex = 1
        Me.Label短時間タイマーFileName.Text = "短時間タイマー"
        '
        'TabPage送る
        '
        Me.TabPage送る.Controls.Add(Me.Button全部削除)
        Me.TabPage送る.Controls.Add(Me.Button削除して終了)
        Me.TabPage送る.Controls.Add(Me.Button送って終了)
        Me.TabPage送る.Controls.Add(Me.TextBox記録)
        Me.TabPage送る.Location = New System.Drawing.Point(4, 30)
        Me.TabPage送る.Name = "TabPage送る"
        Me.TabPage送る.Size = New System.Drawing.Size(648, 326)
        Me.TabPage送る.TabIndex = 5
        Me.TabPage送る.Text = "記録送る？"
        Me.TabPage送る.UseVisualStyleBackColor = True
        '
        'Button全部削除
        '
        Me.Button全部削除.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Button全部削除.Font = New System.Drawing.Font("MS UI Gothic", 15.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Button全部削除.ForeColor = System.Drawing.Color.Green
        Me.Button全部削除.Location = New System.Drawing.Point(8, 8)
        Me.Button全部削除.Name = "Button全部削除"
        Me.Button全部削除.Size = New System.Drawing.Size(136, 48)
        Me.Button全部削除.TabIndex = 8
        Me.Button全部削除.Text = "全部削除"
        Me.Button全部削除.UseVisualStyleBackColor = False
        '
        'Button削除して終了
        '
        Me.Button削除して終了.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Button削除して終了.Font = New System.Drawing.Font("MS UI Gothic", 15.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Button削除して終了.ForeColor = System.Drawing.Color.Blue
        Me.Button削除して終了.Location = New System.Drawing.Point(328, 8)
        Me.Button削除して終了.Name = "Button削除して終了"
        Me.Button削除して終了.Size = New System.Drawing.Size(136, 48)
        Me.Button削除して終了.TabIndex = 7
        Me.Button削除して終了.Text = "削除して終了"
        Me.Button削除して終了.UseVisualStyleBackColor = False
        '
        'Button送って終了
        '
        Me.Button送って終了.Enabled = False
        Me.Button送って終了.Font = New System.Drawing.Font("MS UI Gothic", 15.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Button送って終了.ForeColor = System.Drawing.Color.Red
        Me.Button送って終了.Location = New System.Drawing.Point(480, 8)
        Me.Button送って終了.Name = "Button送って終了"
        Me.Button送って終了.Size = New System.Drawing.Size(152, 48)
        Me.Button送って終了.TabIndex = 6
        Me.Button送って終了.Text = "    送って終了"
        Me.Button送って終了.UseVisualStyleBackColor = False
        '
        'TextBox記録
        '
        Me.TextBox記録.ContextMenuStrip = Me.ContextMenuStripなし
        Me.TextBox記録.Location = New System.Drawing.Point(8, 64)
        Me.TextBox記録.MaxLength = 99999999
        Me.TextBox記録.Multiline = True
        Me.TextBox記録.Name = "TextBox記録"
        Me.TextBox記録.ReadOnly = True
        Me.TextBox記録.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.TextBox記録.Size = New System.Drawing.Size(624, 256)
        Me.TextBox記録.TabIndex = 5
        Me.TextBox記録.WordWrap = False
        '
        'PictureBoxIcon_短時間タイマー
        '
        Me.PictureBoxIcon_短時間タイマー.Location = New System.Drawing.Point(672, 160)
        Me.PictureBoxIcon_短時間タイマー.Name = "PictureBoxIcon_短時間タイマー"
        Me.PictureBoxIcon_短時間タイマー.Size = New System.Drawing.Size(32, 32)
        Me.PictureBoxIcon_短時間タイマー.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBoxIcon_短時間タイマー.TabIndex = 11
        Me.PictureBoxIcon_短時間タイマー.TabStop = False
        '
        'PictureBoxIcon_短時音楽
        '
        Me.PictureBoxIcon_短時音楽.Location = New System.Drawing.Point(672, 240)
        Me.PictureBoxIcon_短時音楽.Name = "PictureBoxIcon_短時音楽"
        Me.PictureBoxIcon_短時音楽.Size = New System.Drawing.Size(32, 32)
        Me.PictureBoxIcon_短時音楽.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBoxIcon_短時音楽.TabIndex = 18
        Me.PictureBoxIcon_短時音楽.TabStop = False
        '
        'PictureBoxIcon_短時動画
        '
        Me.PictureBoxIcon_短時動画.Location = New System.Drawing.Point(672, 200)
        Me.PictureBoxIcon_短時動画.Name = "PictureBoxIcon_短時動画"
        Me.PictureBoxIcon_短時動画.Size = New System.Drawing.Size(32, 32)
        Me.PictureBoxIcon_短時動画.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBoxIcon_短時動画.TabIndex = 28
        Me.PictureBoxIcon_短時動画.TabStop = False
        '
        'PictureBoxIcon_簡易タイマー
        '
        Me.PictureBoxIcon_簡易タイマー.Location = New System.Drawing.Point(672, 280)
        Me.PictureBoxIcon_簡易タイマー.Name = "PictureBoxIcon_簡易タイマー"
        Me.PictureBoxIcon_簡易タイマー.Size = New System.Drawing.Size(32, 32)
        Me.PictureBoxIcon_簡易タイマー.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBoxIcon_簡易タイマー.TabIndex = 33
        Me.PictureBoxIcon_簡易タイマー.TabStop = False
        '
        'Label挿入File名
        '
        Me.Label挿入File名.AllowDrop = True
        Me.Label挿入File名.Location = New System.Drawing.Point(16, 400)
        Me.Label挿入File名.Name = "Label挿入File名"
        Me.Label挿入File名.Size = New System.Drawing.Size(656, 39)
        Me.Label挿入File名.TabIndex = 1
        Me.Label挿入File名.Text = "File" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "/" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "/"
        '
        'Label挿入File名Label
        '
        Me.Label挿入File名Label.AllowDrop = True
        Me.Label挿入File名Label.Font = New System.Drawing.Font("MS UI Gothic", 15.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label挿入File名Label.Location = New System.Drawing.Point(16, 376)
        Me.Label挿入File名Label.Name = "Label挿入File名Label"
        Me.Label挿入File名Label.Size = New System.Drawing.Size(648, 20)
        Me.Label挿入File名Label.TabIndex = 11
        Me.Label挿入File名Label.Text = "挿入ファイル名"
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ファイルを開くToolStripMenuItem, Me.ファイル情報ToolStripMenuItem})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(161, 48)
        '
        'ファイルを開くToolStripMenuItem
        '
        Me.ファイルを開くToolStripMenuItem.Name = "ファイルを開くToolStripMenuItem"
        Me.ファイルを開くToolStripMenuItem.Size = New System.Drawing.Size(160, 22)
        Me.ファイルを開くToolStripMenuItem.Text = "ファイルを開く"
        '
        'ファイル情報ToolStripMenuItem
        '
        Me.ファイル情報ToolStripMenuItem.Name = "ファイル情報ToolStripMenuItem"
        Me.ファイル情報ToolStripMenuItem.Size = New System.Drawing.Size(160, 22)
        Me.ファイル情報ToolStripMenuItem.Text = "ファイル情報"
        '
        'PictureBoxIcon_ファイル読み込み
        '
        Me.PictureBoxIcon_ファイル読み込み.Location = New System.Drawing.Point(672, 328)
        Me.PictureBoxIcon_ファイル読み込み.Name = "PictureBoxIcon_ファイル読み込み"
        Me.PictureBoxIcon_ファイル読み込み.Size = New System.Drawing.Size(32, 32)
        Me.PictureBoxIcon_ファイル読み込み.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBoxIcon_ファイル読み込み.TabIndex = 34
        Me.PictureBoxIcon_ファイル読み込み.TabStop = False
        '
        'Button記憶追加
        '
        Me.Button記憶追加.Location = New System.Drawing.Point(672, 112)
        Me.Button記憶追加.Name = "Button記憶追加"
        Me.Button記憶追加.Size = New System.Drawing.Size(32, 32)
        Me.Button記憶追加.TabIndex = 15
        Me.Button記憶追加.Text = "記憶"
        Me.Button記憶追加.UseVisualStyleBackColor = True
        '
        'Button_説明書_オプション本体
        '
        Me.Button_説明書_オプション本体.Location = New System.Drawing.Point(672, 72)
        Me.Button_説明書_オプション本体.Name = "Button_説明書_オプション本体"
        Me.Button_説明書_オプション本体.Size = New System.Drawing.Size(32, 32)
        Me.Button_説明書_オプション本体.TabIndex = 38
        Me.Button_説明書_オプション本体.Text = "説明書"
        Me.Button_説明書_オプション本体.UseVisualStyleBackColor = True
        '
        'LabelCombo点滅用
        '
        Me.LabelCombo点滅用.BackColor = System.Drawing.Color.Red
        Me.LabelCombo点滅用.Location = New System.Drawing.Point(480, 40)
        Me.LabelCombo点滅用.Name = "LabelCombo点滅用"
        Me.LabelCombo点滅用.Size = New System.Drawing.Size(16, 16)
        Me.LabelCombo点滅用.TabIndex = 19
        Me.LabelCombo点滅用.Visible = False
        '
        'FormOpt
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(743, 442)
        Me.Controls.Add(Me.Label挿入File名Label)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.PictureBoxIcon_ファイル読み込み)
        Me.Controls.Add(Me.Label挿入File名)
        Me.Controls.Add(Me.Button_説明書_オプション本体)
        Me.Controls.Add(Me.Button記憶追加)
        Me.Controls.Add(Me.PictureBoxIcon_短時音楽)
        Me.Controls.Add(Me.PictureBoxIcon_短時間タイマー)
        Me.Controls.Add(Me.PictureBoxIcon_簡易タイマー)
        Me.Controls.Add(Me.PictureBoxIcon_短時動画)
        Me.MaximizeBox = False
        Me.Name = "FormOpt"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "各オプション作成"
        Me.TabControl1.ResumeLayout(False)
        Me.TabPageファイル読込.ResumeLayout(False)
        Me.TabPageファイル読込.PerformLayout()
        Me.Panel検索.ResumeLayout(False)
        Me.Panel検索.PerformLayout()
        CType(Me.PictureBox画像, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage簡易タイマー.ResumeLayout(False)
        Me.TabPage簡易タイマー.PerformLayout()
        Me.Panel11.ResumeLayout(False)
        Me.Panel11.PerformLayout()
        CType(Me.NumericUpDown簡易タイマー_終了秒, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDown簡易タイマー_終了分, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDown簡易タイマー_終了時, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel10.ResumeLayout(False)
        Me.Panel10.PerformLayout()
        CType(Me.NumericUpDown簡易タイマー_タイマー秒, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDown簡易タイマー_タイマー分, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDown簡易タイマー_タイマー時, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage短時音楽.ResumeLayout(False)
        Me.TabPage短時音楽.PerformLayout()
        Me.TabControl2.ResumeLayout(False)
        Me.TabPage開始終了.ResumeLayout(False)
        Me.Panel5.ResumeLayout(False)
        Me.Panel5.PerformLayout()
        CType(Me.NumericUpDown短時音楽_開始秒, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDown短時音楽_開始分, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDown短時音楽_開始時, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel6.ResumeLayout(False)
        Me.Panel6.PerformLayout()
        CType(Me.NumericUpDown短時音楽_終了秒, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDown短時音楽_終了分, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDown短時音楽_終了時, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage演奏時間.ResumeLayout(False)
        Me.Panel7.ResumeLayout(False)
        CType(Me.NumericUpDown短時音楽_繰り返し, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDown短時音楽_終了位置, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDown短時音楽_開始位置, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDown短時音楽_補正, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDown短時音楽_演奏秒, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage短時動画.ResumeLayout(False)
        Me.TabPage短時動画.PerformLayout()
        Me.Panel9.ResumeLayout(False)
        Me.Panel9.PerformLayout()
        CType(Me.NumericUpDown短時動画_開始秒, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDown短時動画_大きさ, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDown短時動画_透明度, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDown短時動画_再生秒, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel8.ResumeLayout(False)
        Me.Panel8.PerformLayout()
        CType(Me.PictureBox短時動画位置, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage短時間タイマー.ResumeLayout(False)
        Me.TabPage短時間タイマー.PerformLayout()
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        CType(Me.NumericUpDown短時間タイマー秒, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDown短時間タイマー分, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.TabPage送る.ResumeLayout(False)
        Me.TabPage送る.PerformLayout()
        CType(Me.PictureBoxIcon_短時間タイマー, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBoxIcon_短時音楽, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBoxIcon_短時動画, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBoxIcon_簡易タイマー, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ContextMenuStrip1.ResumeLayout(False)
        CType(Me.PictureBoxIcon_ファイル読み込み, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
End Class

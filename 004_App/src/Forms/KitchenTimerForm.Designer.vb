Namespace Forms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class KitchenTimerForm
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.SideButton = New System.Windows.Forms.Button()
        Me.TickTimer = New System.Windows.Forms.Timer(Me.components)
        Me.TimeLabel = New System.Windows.Forms.Label()
        Me.OneMinuteRadio = New System.Windows.Forms.RadioButton()
        Me.ThreeMinuteRadio = New System.Windows.Forms.RadioButton()
        Me.TenMinuteRadio = New System.Windows.Forms.RadioButton()
        Me.CustomTimeRadio = New System.Windows.Forms.RadioButton()
        Me.MinutesInput = New System.Windows.Forms.NumericUpDown()
        Me.SecondsInput = New System.Windows.Forms.NumericUpDown()
        Me.MinutesUnitLabel = New System.Windows.Forms.Label()
        Me.SecondsUnitLabel = New System.Windows.Forms.Label()
        Me.ThirtySecondRadio = New System.Windows.Forms.RadioButton()
        Me.FiveMinuteRadio = New System.Windows.Forms.RadioButton()
        Me.ThirtyMinuteRadio = New System.Windows.Forms.RadioButton()
        Me.OneHourRadio = New System.Windows.Forms.RadioButton()
        Me.FifteenMinuteRadio = New System.Windows.Forms.RadioButton()
        Me.TimeSettingsPanel = New System.Windows.Forms.Panel()
        Me.HourMinuteCheck = New System.Windows.Forms.CheckBox()
        Me.ClockTimeRadio = New System.Windows.Forms.RadioButton()
        Me.HourInput = New System.Windows.Forms.NumericUpDown()
        Me.MinuteInput = New System.Windows.Forms.NumericUpDown()
        Me.HourUnitLabel = New System.Windows.Forms.Label()
        Me.MinuteUnitLabel = New System.Windows.Forms.Label()
        Me.ThreeHourRadio = New System.Windows.Forms.RadioButton()
        Me.TwoHourRadio = New System.Windows.Forms.RadioButton()
        Me.NinetyMinuteRadio = New System.Windows.Forms.RadioButton()
        Me.EndingLabel = New System.Windows.Forms.Label()
        Me.StartButton = New System.Windows.Forms.Button()
        Me.StopButton = New System.Windows.Forms.Button()
        Me.ClockIconBoxTwo = New System.Windows.Forms.PictureBox()
        Me.BlurredIconBox = New System.Windows.Forms.PictureBox()
        Me.ClockIconBox = New System.Windows.Forms.PictureBox()
        Me.SpareIconBox = New System.Windows.Forms.PictureBox()
        Me.ClockTimeLabel = New System.Windows.Forms.Label()
        Me.BeepTimer = New System.Windows.Forms.Timer(Me.components)
        CType(Me.MinutesInput, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SecondsInput, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TimeSettingsPanel.SuspendLayout()
        CType(Me.HourInput, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MinuteInput, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ClockIconBoxTwo, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.BlurredIconBox, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ClockIconBox, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SpareIconBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'SideButton
        '
        Me.SideButton.Location = New System.Drawing.Point(744, 216)
        Me.SideButton.Name = "Button1"
        Me.SideButton.Size = New System.Drawing.Size(64, 40)
        Me.SideButton.TabIndex = 0
        Me.SideButton.Text = "Button1"
        Me.SideButton.UseVisualStyleBackColor = True
        '
        'TimeLabel
        '
        Me.TimeLabel.Font = New System.Drawing.Font("MS UI Gothic", 24.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.TimeLabel.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.TimeLabel.Location = New System.Drawing.Point(352, 24)
        Me.TimeLabel.Name = "LabelTime"
        Me.TimeLabel.Size = New System.Drawing.Size(128, 40)
        Me.TimeLabel.TabIndex = 2
        Me.TimeLabel.Text = "16:00:00"
        Me.TimeLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'OneMinuteRadio
        '
        Me.OneMinuteRadio.AutoSize = True
        Me.OneMinuteRadio.Font = New System.Drawing.Font("MS UI Gothic", 24.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.OneMinuteRadio.Location = New System.Drawing.Point(128, 8)
        Me.OneMinuteRadio.Name = "RadioButton1分"
        Me.OneMinuteRadio.Size = New System.Drawing.Size(87, 37)
        Me.OneMinuteRadio.TabIndex = 3
        Me.OneMinuteRadio.TabStop = True
        Me.OneMinuteRadio.Text = "１分"
        Me.OneMinuteRadio.UseVisualStyleBackColor = True
        '
        'ThreeMinuteRadio
        '
        Me.ThreeMinuteRadio.AutoSize = True
        Me.ThreeMinuteRadio.Font = New System.Drawing.Font("MS UI Gothic", 24.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ThreeMinuteRadio.Location = New System.Drawing.Point(248, 8)
        Me.ThreeMinuteRadio.Name = "RadioButton3分"
        Me.ThreeMinuteRadio.Size = New System.Drawing.Size(87, 37)
        Me.ThreeMinuteRadio.TabIndex = 4
        Me.ThreeMinuteRadio.TabStop = True
        Me.ThreeMinuteRadio.Text = "３分"
        Me.ThreeMinuteRadio.UseVisualStyleBackColor = True
        '
        'TenMinuteRadio
        '
        Me.TenMinuteRadio.AutoSize = True
        Me.TenMinuteRadio.Font = New System.Drawing.Font("MS UI Gothic", 24.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.TenMinuteRadio.Location = New System.Drawing.Point(8, 48)
        Me.TenMinuteRadio.Name = "RadioButton10分"
        Me.TenMinuteRadio.Size = New System.Drawing.Size(109, 37)
        Me.TenMinuteRadio.TabIndex = 5
        Me.TenMinuteRadio.TabStop = True
        Me.TenMinuteRadio.Text = "１０分"
        Me.TenMinuteRadio.UseVisualStyleBackColor = True
        '
        'CustomTimeRadio
        '
        Me.CustomTimeRadio.AutoSize = True
        Me.CustomTimeRadio.Font = New System.Drawing.Font("MS UI Gothic", 24.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.CustomTimeRadio.Location = New System.Drawing.Point(8, 144)
        Me.CustomTimeRadio.Name = "RadioButton時間指定"
        Me.CustomTimeRadio.Size = New System.Drawing.Size(161, 37)
        Me.CustomTimeRadio.TabIndex = 6
        Me.CustomTimeRadio.TabStop = True
        Me.CustomTimeRadio.Text = "時間指定"
        Me.CustomTimeRadio.UseVisualStyleBackColor = True
        '
        'MinutesInput
        '
        Me.MinutesInput.Enabled = False
        Me.MinutesInput.Font = New System.Drawing.Font("MS UI Gothic", 24.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.MinutesInput.Location = New System.Drawing.Point(176, 144)
        Me.MinutesInput.Maximum = New Decimal(New Integer() {600, 0, 0, 0})
        Me.MinutesInput.Name = "NumericUpDown分"
        Me.MinutesInput.Size = New System.Drawing.Size(72, 39)
        Me.MinutesInput.TabIndex = 7
        Me.MinutesInput.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.MinutesInput.Value = New Decimal(New Integer() {10, 0, 0, 0})
        '
        'SecondsInput
        '
        Me.SecondsInput.Enabled = False
        Me.SecondsInput.Font = New System.Drawing.Font("MS UI Gothic", 24.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.SecondsInput.Location = New System.Drawing.Point(304, 144)
        Me.SecondsInput.Maximum = New Decimal(New Integer() {60, 0, 0, 0})
        Me.SecondsInput.Minimum = New Decimal(New Integer() {1, 0, 0, -2147483648})
        Me.SecondsInput.Name = "NumericUpDown秒"
        Me.SecondsInput.Size = New System.Drawing.Size(72, 39)
        Me.SecondsInput.TabIndex = 8
        Me.SecondsInput.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'MinutesUnitLabel
        '
        Me.MinutesUnitLabel.Enabled = False
        Me.MinutesUnitLabel.Font = New System.Drawing.Font("MS UI Gothic", 24.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.MinutesUnitLabel.Location = New System.Drawing.Point(256, 144)
        Me.MinutesUnitLabel.Name = "Label1"
        Me.MinutesUnitLabel.Size = New System.Drawing.Size(40, 40)
        Me.MinutesUnitLabel.TabIndex = 9
        Me.MinutesUnitLabel.Text = "分"
        Me.MinutesUnitLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'SecondsUnitLabel
        '
        Me.SecondsUnitLabel.Enabled = False
        Me.SecondsUnitLabel.Font = New System.Drawing.Font("MS UI Gothic", 24.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.SecondsUnitLabel.Location = New System.Drawing.Point(384, 144)
        Me.SecondsUnitLabel.Name = "Label2"
        Me.SecondsUnitLabel.Size = New System.Drawing.Size(40, 40)
        Me.SecondsUnitLabel.TabIndex = 10
        Me.SecondsUnitLabel.Text = "秒"
        Me.SecondsUnitLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ThirtySecondRadio
        '
        Me.ThirtySecondRadio.AutoSize = True
        Me.ThirtySecondRadio.Font = New System.Drawing.Font("MS UI Gothic", 24.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ThirtySecondRadio.Location = New System.Drawing.Point(8, 8)
        Me.ThirtySecondRadio.Name = "RadioButton30秒"
        Me.ThirtySecondRadio.Size = New System.Drawing.Size(97, 37)
        Me.ThirtySecondRadio.TabIndex = 11
        Me.ThirtySecondRadio.TabStop = True
        Me.ThirtySecondRadio.Text = "30秒"
        Me.ThirtySecondRadio.UseVisualStyleBackColor = True
        '
        'FiveMinuteRadio
        '
        Me.FiveMinuteRadio.AutoSize = True
        Me.FiveMinuteRadio.Font = New System.Drawing.Font("MS UI Gothic", 24.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FiveMinuteRadio.Location = New System.Drawing.Point(368, 8)
        Me.FiveMinuteRadio.Name = "RadioButton5分"
        Me.FiveMinuteRadio.Size = New System.Drawing.Size(87, 37)
        Me.FiveMinuteRadio.TabIndex = 12
        Me.FiveMinuteRadio.TabStop = True
        Me.FiveMinuteRadio.Text = "５分"
        Me.FiveMinuteRadio.UseVisualStyleBackColor = True
        '
        'ThirtyMinuteRadio
        '
        Me.ThirtyMinuteRadio.AutoSize = True
        Me.ThirtyMinuteRadio.Font = New System.Drawing.Font("MS UI Gothic", 24.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ThirtyMinuteRadio.Location = New System.Drawing.Point(248, 48)
        Me.ThirtyMinuteRadio.Name = "RadioButton30分"
        Me.ThirtyMinuteRadio.Size = New System.Drawing.Size(109, 37)
        Me.ThirtyMinuteRadio.TabIndex = 13
        Me.ThirtyMinuteRadio.TabStop = True
        Me.ThirtyMinuteRadio.Text = "３０分"
        Me.ThirtyMinuteRadio.UseVisualStyleBackColor = True
        '
        'OneHourRadio
        '
        Me.OneHourRadio.AutoSize = True
        Me.OneHourRadio.Font = New System.Drawing.Font("MS UI Gothic", 24.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.OneHourRadio.Location = New System.Drawing.Point(8, 88)
        Me.OneHourRadio.Name = "RadioButton1時間"
        Me.OneHourRadio.Size = New System.Drawing.Size(113, 37)
        Me.OneHourRadio.TabIndex = 14
        Me.OneHourRadio.TabStop = True
        Me.OneHourRadio.Text = "1時間"
        Me.OneHourRadio.UseVisualStyleBackColor = True
        '
        'FifteenMinuteRadio
        '
        Me.FifteenMinuteRadio.AutoSize = True
        Me.FifteenMinuteRadio.Font = New System.Drawing.Font("MS UI Gothic", 24.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FifteenMinuteRadio.Location = New System.Drawing.Point(128, 48)
        Me.FifteenMinuteRadio.Name = "RadioButton15分"
        Me.FifteenMinuteRadio.Size = New System.Drawing.Size(109, 37)
        Me.FifteenMinuteRadio.TabIndex = 15
        Me.FifteenMinuteRadio.TabStop = True
        Me.FifteenMinuteRadio.Text = "１５分"
        Me.FifteenMinuteRadio.UseVisualStyleBackColor = True
        '
        'TimeSettingsPanel
        '
        Me.TimeSettingsPanel.Controls.Add(Me.HourMinuteCheck)
        Me.TimeSettingsPanel.Controls.Add(Me.ClockTimeRadio)
        Me.TimeSettingsPanel.Controls.Add(Me.HourInput)
        Me.TimeSettingsPanel.Controls.Add(Me.MinuteInput)
        Me.TimeSettingsPanel.Controls.Add(Me.HourUnitLabel)
        Me.TimeSettingsPanel.Controls.Add(Me.MinuteUnitLabel)
        Me.TimeSettingsPanel.Controls.Add(Me.ThreeHourRadio)
        Me.TimeSettingsPanel.Controls.Add(Me.TwoHourRadio)
        Me.TimeSettingsPanel.Controls.Add(Me.NinetyMinuteRadio)
        Me.TimeSettingsPanel.Controls.Add(Me.TenMinuteRadio)
        Me.TimeSettingsPanel.Controls.Add(Me.FifteenMinuteRadio)
        Me.TimeSettingsPanel.Controls.Add(Me.OneMinuteRadio)
        Me.TimeSettingsPanel.Controls.Add(Me.OneHourRadio)
        Me.TimeSettingsPanel.Controls.Add(Me.ThreeMinuteRadio)
        Me.TimeSettingsPanel.Controls.Add(Me.ThirtyMinuteRadio)
        Me.TimeSettingsPanel.Controls.Add(Me.CustomTimeRadio)
        Me.TimeSettingsPanel.Controls.Add(Me.FiveMinuteRadio)
        Me.TimeSettingsPanel.Controls.Add(Me.MinutesInput)
        Me.TimeSettingsPanel.Controls.Add(Me.ThirtySecondRadio)
        Me.TimeSettingsPanel.Controls.Add(Me.SecondsInput)
        Me.TimeSettingsPanel.Controls.Add(Me.SecondsUnitLabel)
        Me.TimeSettingsPanel.Controls.Add(Me.MinutesUnitLabel)
        Me.TimeSettingsPanel.Location = New System.Drawing.Point(16, 96)
        Me.TimeSettingsPanel.Name = "Panel1"
        Me.TimeSettingsPanel.Size = New System.Drawing.Size(472, 248)
        Me.TimeSettingsPanel.TabIndex = 16
        '
        'HourMinuteCheck
        '
        Me.HourMinuteCheck.AutoSize = True
        Me.HourMinuteCheck.Checked = True
        Me.HourMinuteCheck.CheckState = System.Windows.Forms.CheckState.Checked
        Me.HourMinuteCheck.Font = New System.Drawing.Font("MS UI Gothic", 24.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.HourMinuteCheck.Location = New System.Drawing.Point(368, 88)
        Me.HourMinuteCheck.Name = "CheckBox時分"
        Me.HourMinuteCheck.Size = New System.Drawing.Size(105, 37)
        Me.HourMinuteCheck.TabIndex = 24
        Me.HourMinuteCheck.Text = "時:分"
        Me.HourMinuteCheck.UseVisualStyleBackColor = True
        '
        'ClockTimeRadio
        '
        Me.ClockTimeRadio.AutoSize = True
        Me.ClockTimeRadio.Font = New System.Drawing.Font("MS UI Gothic", 24.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ClockTimeRadio.Location = New System.Drawing.Point(8, 200)
        Me.ClockTimeRadio.Name = "RadioButton時刻指定"
        Me.ClockTimeRadio.Size = New System.Drawing.Size(161, 37)
        Me.ClockTimeRadio.TabIndex = 19
        Me.ClockTimeRadio.TabStop = True
        Me.ClockTimeRadio.Text = "時刻指定"
        Me.ClockTimeRadio.UseVisualStyleBackColor = True
        '
        'HourInput
        '
        Me.HourInput.Enabled = False
        Me.HourInput.Font = New System.Drawing.Font("MS UI Gothic", 24.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.HourInput.Location = New System.Drawing.Point(176, 200)
        Me.HourInput.Maximum = New Decimal(New Integer() {24, 0, 0, 0})
        Me.HourInput.Minimum = New Decimal(New Integer() {1, 0, 0, -2147483648})
        Me.HourInput.Name = "NumericUpDownHour"
        Me.HourInput.Size = New System.Drawing.Size(72, 39)
        Me.HourInput.TabIndex = 20
        Me.HourInput.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.HourInput.Value = New Decimal(New Integer() {10, 0, 0, 0})
        '
        'MinuteInput
        '
        Me.MinuteInput.Enabled = False
        Me.MinuteInput.Font = New System.Drawing.Font("MS UI Gothic", 24.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.MinuteInput.Location = New System.Drawing.Point(304, 200)
        Me.MinuteInput.Maximum = New Decimal(New Integer() {60, 0, 0, 0})
        Me.MinuteInput.Minimum = New Decimal(New Integer() {1, 0, 0, -2147483648})
        Me.MinuteInput.Name = "NumericUpDownMinute"
        Me.MinuteInput.Size = New System.Drawing.Size(72, 39)
        Me.MinuteInput.TabIndex = 21
        Me.MinuteInput.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'HourUnitLabel
        '
        Me.HourUnitLabel.Enabled = False
        Me.HourUnitLabel.Font = New System.Drawing.Font("MS UI Gothic", 24.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.HourUnitLabel.Location = New System.Drawing.Point(256, 200)
        Me.HourUnitLabel.Name = "Label3"
        Me.HourUnitLabel.Size = New System.Drawing.Size(40, 40)
        Me.HourUnitLabel.TabIndex = 23
        Me.HourUnitLabel.Text = "時"
        Me.HourUnitLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'MinuteUnitLabel
        '
        Me.MinuteUnitLabel.Enabled = False
        Me.MinuteUnitLabel.Font = New System.Drawing.Font("MS UI Gothic", 24.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.MinuteUnitLabel.Location = New System.Drawing.Point(384, 200)
        Me.MinuteUnitLabel.Name = "Label4"
        Me.MinuteUnitLabel.Size = New System.Drawing.Size(40, 40)
        Me.MinuteUnitLabel.TabIndex = 22
        Me.MinuteUnitLabel.Text = "分"
        Me.MinuteUnitLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ThreeHourRadio
        '
        Me.ThreeHourRadio.AutoSize = True
        Me.ThreeHourRadio.Font = New System.Drawing.Font("MS UI Gothic", 24.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ThreeHourRadio.Location = New System.Drawing.Point(248, 88)
        Me.ThreeHourRadio.Name = "RadioButton3時間"
        Me.ThreeHourRadio.Size = New System.Drawing.Size(113, 37)
        Me.ThreeHourRadio.TabIndex = 18
        Me.ThreeHourRadio.TabStop = True
        Me.ThreeHourRadio.Text = "3時間"
        Me.ThreeHourRadio.UseVisualStyleBackColor = True
        '
        'TwoHourRadio
        '
        Me.TwoHourRadio.AutoSize = True
        Me.TwoHourRadio.Font = New System.Drawing.Font("MS UI Gothic", 24.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.TwoHourRadio.Location = New System.Drawing.Point(128, 88)
        Me.TwoHourRadio.Name = "RadioButton2時間"
        Me.TwoHourRadio.Size = New System.Drawing.Size(113, 37)
        Me.TwoHourRadio.TabIndex = 17
        Me.TwoHourRadio.TabStop = True
        Me.TwoHourRadio.Text = "2時間"
        Me.TwoHourRadio.UseVisualStyleBackColor = True
        '
        'NinetyMinuteRadio
        '
        Me.NinetyMinuteRadio.AutoSize = True
        Me.NinetyMinuteRadio.Font = New System.Drawing.Font("MS UI Gothic", 24.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.NinetyMinuteRadio.Location = New System.Drawing.Point(368, 48)
        Me.NinetyMinuteRadio.Name = "RadioButton90分"
        Me.NinetyMinuteRadio.Size = New System.Drawing.Size(97, 37)
        Me.NinetyMinuteRadio.TabIndex = 16
        Me.NinetyMinuteRadio.TabStop = True
        Me.NinetyMinuteRadio.Text = "90分"
        Me.NinetyMinuteRadio.UseVisualStyleBackColor = True
        '
        'EndingLabel
        '
        Me.EndingLabel.Font = New System.Drawing.Font("MS UI Gothic", 24.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.EndingLabel.Location = New System.Drawing.Point(224, 24)
        Me.EndingLabel.Name = "Label終了まで"
        Me.EndingLabel.Size = New System.Drawing.Size(136, 40)
        Me.EndingLabel.TabIndex = 17
        Me.EndingLabel.Text = "終了まで"
        Me.EndingLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.EndingLabel.Visible = False
        '
        'StartButton
        '
        Me.StartButton.Font = New System.Drawing.Font("MS UI Gothic", 24.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.StartButton.Location = New System.Drawing.Point(16, 16)
        Me.StartButton.Name = "Button開始"
        Me.StartButton.Size = New System.Drawing.Size(96, 56)
        Me.StartButton.TabIndex = 18
        Me.StartButton.Text = "開始"
        Me.StartButton.UseVisualStyleBackColor = True
        '
        'StopButton
        '
        Me.StopButton.Enabled = False
        Me.StopButton.Font = New System.Drawing.Font("MS UI Gothic", 24.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.StopButton.Location = New System.Drawing.Point(120, 16)
        Me.StopButton.Name = "Button停止"
        Me.StopButton.Size = New System.Drawing.Size(96, 56)
        Me.StopButton.TabIndex = 19
        Me.StopButton.Text = "停止"
        Me.StopButton.UseVisualStyleBackColor = True
        '
        'ClockIconBoxTwo
        '
        Me.ClockIconBoxTwo.Location = New System.Drawing.Point(528, 160)
        Me.ClockIconBoxTwo.Name = "PictureBox3"
        Me.ClockIconBoxTwo.Size = New System.Drawing.Size(80, 80)
        Me.ClockIconBoxTwo.TabIndex = 21
        Me.ClockIconBoxTwo.TabStop = False
        '
        'BlurredIconBox
        '
        Me.BlurredIconBox.Location = New System.Drawing.Point(624, 56)
        Me.BlurredIconBox.Name = "PictureBox2"
        Me.BlurredIconBox.Size = New System.Drawing.Size(96, 96)
        Me.BlurredIconBox.TabIndex = 20
        Me.BlurredIconBox.TabStop = False
        '
        'ClockIconBox
        '
        Me.ClockIconBox.Location = New System.Drawing.Point(624, 160)
        Me.ClockIconBox.Name = "PictureBox1"
        Me.ClockIconBox.Size = New System.Drawing.Size(80, 80)
        Me.ClockIconBox.TabIndex = 1
        Me.ClockIconBox.TabStop = False
        '
        'SpareIconBox
        '
        Me.SpareIconBox.Location = New System.Drawing.Point(528, 56)
        Me.SpareIconBox.Name = "PictureBox4"
        Me.SpareIconBox.Size = New System.Drawing.Size(80, 80)
        Me.SpareIconBox.TabIndex = 22
        Me.SpareIconBox.TabStop = False
        '
        'ClockTimeLabel
        '
        Me.ClockTimeLabel.AutoSize = True
        Me.ClockTimeLabel.Location = New System.Drawing.Point(368, 64)
        Me.ClockTimeLabel.Name = "Label時刻"
        Me.ClockTimeLabel.Size = New System.Drawing.Size(53, 12)
        Me.ClockTimeLabel.TabIndex = 23
        Me.ClockTimeLabel.Text = "00/00/00"
        Me.ClockTimeLabel.Visible = False
        '
        'KitchenTimerForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(505, 361)
        Me.Controls.Add(Me.ClockTimeLabel)
        Me.Controls.Add(Me.SpareIconBox)
        Me.Controls.Add(Me.ClockIconBoxTwo)
        Me.Controls.Add(Me.BlurredIconBox)
        Me.Controls.Add(Me.StopButton)
        Me.Controls.Add(Me.StartButton)
        Me.Controls.Add(Me.EndingLabel)
        Me.Controls.Add(Me.TimeSettingsPanel)
        Me.Controls.Add(Me.ClockIconBox)
        Me.Controls.Add(Me.SideButton)
        Me.Controls.Add(Me.TimeLabel)
        Me.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.Name = "Form001"
        Me.Text = "簡易タイマー"
        CType(Me.MinutesInput, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SecondsInput, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TimeSettingsPanel.ResumeLayout(False)
        Me.TimeSettingsPanel.PerformLayout()
        CType(Me.HourInput, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MinuteInput, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ClockIconBoxTwo, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.BlurredIconBox, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ClockIconBox, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SpareIconBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents SideButton As System.Windows.Forms.Button
    Friend WithEvents ClockIconBox As System.Windows.Forms.PictureBox
    Friend WithEvents TickTimer As System.Windows.Forms.Timer
    Friend WithEvents TimeLabel As System.Windows.Forms.Label
    Friend WithEvents OneMinuteRadio As System.Windows.Forms.RadioButton
    Friend WithEvents ThreeMinuteRadio As System.Windows.Forms.RadioButton
    Friend WithEvents TenMinuteRadio As System.Windows.Forms.RadioButton
    Friend WithEvents CustomTimeRadio As System.Windows.Forms.RadioButton
    Friend WithEvents MinutesInput As System.Windows.Forms.NumericUpDown
    Friend WithEvents SecondsInput As System.Windows.Forms.NumericUpDown
    Friend WithEvents MinutesUnitLabel As System.Windows.Forms.Label
    Friend WithEvents SecondsUnitLabel As System.Windows.Forms.Label
    Friend WithEvents ThirtySecondRadio As System.Windows.Forms.RadioButton
    Friend WithEvents FiveMinuteRadio As System.Windows.Forms.RadioButton
    Friend WithEvents ThirtyMinuteRadio As System.Windows.Forms.RadioButton
    Friend WithEvents OneHourRadio As System.Windows.Forms.RadioButton
    Friend WithEvents FifteenMinuteRadio As System.Windows.Forms.RadioButton
    Friend WithEvents TimeSettingsPanel As System.Windows.Forms.Panel
    Friend WithEvents EndingLabel As System.Windows.Forms.Label
    Friend WithEvents StartButton As System.Windows.Forms.Button
    Friend WithEvents StopButton As System.Windows.Forms.Button
    Friend WithEvents BlurredIconBox As System.Windows.Forms.PictureBox
    Friend WithEvents NinetyMinuteRadio As System.Windows.Forms.RadioButton
    Friend WithEvents ThreeHourRadio As System.Windows.Forms.RadioButton
    Friend WithEvents TwoHourRadio As System.Windows.Forms.RadioButton
    Friend WithEvents ClockIconBoxTwo As System.Windows.Forms.PictureBox
    Friend WithEvents SpareIconBox As System.Windows.Forms.PictureBox
    Friend WithEvents ClockTimeLabel As System.Windows.Forms.Label
    Friend WithEvents ClockTimeRadio As System.Windows.Forms.RadioButton
    Friend WithEvents HourInput As System.Windows.Forms.NumericUpDown
    Friend WithEvents MinuteInput As System.Windows.Forms.NumericUpDown
    Friend WithEvents HourUnitLabel As System.Windows.Forms.Label
    Friend WithEvents MinuteUnitLabel As System.Windows.Forms.Label
    Friend WithEvents HourMinuteCheck As System.Windows.Forms.CheckBox
    Friend WithEvents BeepTimer As System.Windows.Forms.Timer

End Class
End Namespace

Namespace FileProperties
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ClockForm
    Inherits System.Windows.Forms.Form

    'Form は Dispose をオーバーライドしてコンポーネントの一覧をクリーンアップします。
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
        Me.ClockPicture = New System.Windows.Forms.PictureBox()
        Me.TickTimer = New System.Windows.Forms.Timer(Me.components)
        Me.AlarmPicker = New System.Windows.Forms.DateTimePicker()
        Me.StartButton = New System.Windows.Forms.Button()
        Me.AnimationTimer = New System.Windows.Forms.Timer(Me.components)
        Me.EndSoundButton = New System.Windows.Forms.Button()
        Me.ImageButton = New System.Windows.Forms.Button()
        Me.ImageDialog = New System.Windows.Forms.OpenFileDialog()
        Me.WidthButton = New System.Windows.Forms.Button()
        Me.SoundDialog = New System.Windows.Forms.OpenFileDialog()
        Me.ExitButton = New System.Windows.Forms.Button()
        Me.StartPanel = New System.Windows.Forms.Panel()
        Me.RunButton = New System.Windows.Forms.Button()
        Me.StopButton = New System.Windows.Forms.Button()
        Me.SizeButton = New System.Windows.Forms.Button()
        Me.ButtonPanel = New System.Windows.Forms.Panel()
        Me.SmoothPanel = New System.Windows.Forms.Panel()
        Me.TimeLabel = New System.Windows.Forms.Label()
        Me.CoarseRadio = New System.Windows.Forms.RadioButton()
        Me.SuperSmoothRadio = New System.Windows.Forms.RadioButton()
        Me.NormalRadio = New System.Windows.Forms.RadioButton()
        Me.SmoothRadio = New System.Windows.Forms.RadioButton()
        Me.AlwaysShowCheck = New System.Windows.Forms.CheckBox()
        CType(Me.ClockPicture, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.StartPanel.SuspendLayout()
        Me.ButtonPanel.SuspendLayout()
        Me.SmoothPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'ClockPicture
        '
        Me.ClockPicture.Location = New System.Drawing.Point(0, 0)
        Me.ClockPicture.Name = "PictureBox1"
        Me.ClockPicture.Size = New System.Drawing.Size(256, 256)
        Me.ClockPicture.TabIndex = 0
        Me.ClockPicture.TabStop = False
        '
        'TickTimer
        '
        Me.TickTimer.Enabled = True
        Me.TickTimer.Interval = 32
        '
        'AlarmPicker
        '
        Me.AlarmPicker.AllowDrop = True
        Me.AlarmPicker.CalendarFont = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.AlarmPicker.DropDownAlign = System.Windows.Forms.LeftRightAlignment.Right
        Me.AlarmPicker.Font = New System.Drawing.Font("MS UI Gothic", 16.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.AlarmPicker.Format = System.Windows.Forms.DateTimePickerFormat.Time
        Me.AlarmPicker.Location = New System.Drawing.Point(232, 288)
        Me.AlarmPicker.MaxDate = New Date(2010, 1, 2, 0, 0, 0, 0)
        Me.AlarmPicker.MinDate = New Date(2010, 1, 1, 0, 0, 0, 0)
        Me.AlarmPicker.Name = "DateTimePicker1"
        Me.AlarmPicker.ShowUpDown = True
        Me.AlarmPicker.Size = New System.Drawing.Size(96, 29)
        Me.AlarmPicker.TabIndex = 2
        Me.AlarmPicker.TabStop = False
        Me.AlarmPicker.Value = New Date(2010, 1, 1, 0, 0, 0, 0)
        Me.AlarmPicker.Visible = False
        '
        'StartButton
        '
        Me.StartButton.BackColor = System.Drawing.Color.Red
        Me.StartButton.ForeColor = System.Drawing.Color.White
        Me.StartButton.Location = New System.Drawing.Point(344, 256)
        Me.StartButton.Name = "ButtonStart"
        Me.StartButton.Size = New System.Drawing.Size(88, 32)
        Me.StartButton.TabIndex = 3
        Me.StartButton.Text = "開始"
        Me.StartButton.UseVisualStyleBackColor = False
        Me.StartButton.Visible = False
        '
        'AnimationTimer
        '
        Me.AnimationTimer.Interval = 10
        '
        'EndSoundButton
        '
        Me.EndSoundButton.Location = New System.Drawing.Point(216, 264)
        Me.EndSoundButton.Name = "Button1"
        Me.EndSoundButton.Size = New System.Drawing.Size(96, 32)
        Me.EndSoundButton.TabIndex = 4
        Me.EndSoundButton.Text = "終了音読込"
        Me.EndSoundButton.UseVisualStyleBackColor = True
        Me.EndSoundButton.Visible = False
        '
        'ImageButton
        '
        Me.ImageButton.Font = New System.Drawing.Font("MS UI Gothic", 15.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ImageButton.Location = New System.Drawing.Point(0, 0)
        Me.ImageButton.Name = "ButtonGazou"
        Me.ImageButton.Size = New System.Drawing.Size(120, 40)
        Me.ImageButton.TabIndex = 5
        Me.ImageButton.Text = "画像読込"
        Me.ImageButton.UseVisualStyleBackColor = True
        '
        'ImageDialog
        '
        Me.ImageDialog.FileName = "OpenFileDialog1"
        '
        'WidthButton
        '
        Me.WidthButton.Location = New System.Drawing.Point(288, 200)
        Me.WidthButton.Name = "ButtonHaba"
        Me.WidthButton.Size = New System.Drawing.Size(40, 72)
        Me.WidthButton.TabIndex = 6
        Me.WidthButton.Text = "Button2"
        Me.WidthButton.UseVisualStyleBackColor = True
        Me.WidthButton.Visible = False
        '
        'SoundDialog
        '
        Me.SoundDialog.FileName = "OpenFileDialog2"
        '
        'ExitButton
        '
        Me.ExitButton.BackColor = System.Drawing.Color.Red
        Me.ExitButton.Font = New System.Drawing.Font("ＭＳ 明朝", 22.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ExitButton.ForeColor = System.Drawing.Color.White
        Me.ExitButton.Location = New System.Drawing.Point(80, 0)
        Me.ExitButton.Name = "Button終了"
        Me.ExitButton.Size = New System.Drawing.Size(40, 40)
        Me.ExitButton.TabIndex = 7
        Me.ExitButton.Text = "×"
        Me.ExitButton.UseVisualStyleBackColor = False
        '
        'StartPanel
        '
        Me.StartPanel.Controls.Add(Me.RunButton)
        Me.StartPanel.Controls.Add(Me.StopButton)
        Me.StartPanel.Controls.Add(Me.ExitButton)
        Me.StartPanel.Location = New System.Drawing.Point(328, 32)
        Me.StartPanel.Name = "Panel1起動"
        Me.StartPanel.Size = New System.Drawing.Size(120, 40)
        Me.StartPanel.TabIndex = 8
        '
        'RunButton
        '
        Me.RunButton.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.RunButton.Enabled = False
        Me.RunButton.Font = New System.Drawing.Font("ＭＳ 明朝", 22.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.RunButton.ForeColor = System.Drawing.Color.White
        Me.RunButton.Location = New System.Drawing.Point(0, 0)
        Me.RunButton.Name = "Button実行"
        Me.RunButton.Size = New System.Drawing.Size(40, 40)
        Me.RunButton.TabIndex = 9
        Me.RunButton.Text = "▶"
        Me.RunButton.UseVisualStyleBackColor = False
        '
        'StopButton
        '
        Me.StopButton.BackColor = System.Drawing.Color.Yellow
        Me.StopButton.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.StopButton.ForeColor = System.Drawing.Color.Red
        Me.StopButton.Location = New System.Drawing.Point(40, 0)
        Me.StopButton.Name = "Button停止"
        Me.StopButton.Size = New System.Drawing.Size(40, 40)
        Me.StopButton.TabIndex = 10
        Me.StopButton.Text = "||"
        Me.StopButton.UseVisualStyleBackColor = False
        '
        'SizeButton
        '
        Me.SizeButton.Font = New System.Drawing.Font("MS UI Gothic", 16.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.SizeButton.Location = New System.Drawing.Point(328, 80)
        Me.SizeButton.Name = "Button大きさ"
        Me.SizeButton.Size = New System.Drawing.Size(120, 32)
        Me.SizeButton.TabIndex = 9
        Me.SizeButton.Text = "小中大特"
        Me.SizeButton.UseVisualStyleBackColor = True
        '
        'ButtonPanel
        '
        Me.ButtonPanel.Controls.Add(Me.SmoothPanel)
        Me.ButtonPanel.Controls.Add(Me.ImageButton)
        Me.ButtonPanel.Location = New System.Drawing.Point(328, 112)
        Me.ButtonPanel.Name = "Panel2ボタン"
        Me.ButtonPanel.Size = New System.Drawing.Size(136, 192)
        Me.ButtonPanel.TabIndex = 10
        '
        'SmoothPanel
        '
        Me.SmoothPanel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.SmoothPanel.Controls.Add(Me.TimeLabel)
        Me.SmoothPanel.Controls.Add(Me.CoarseRadio)
        Me.SmoothPanel.Controls.Add(Me.SuperSmoothRadio)
        Me.SmoothPanel.Controls.Add(Me.NormalRadio)
        Me.SmoothPanel.Controls.Add(Me.SmoothRadio)
        Me.SmoothPanel.Font = New System.Drawing.Font("MS UI Gothic", 15.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.SmoothPanel.Location = New System.Drawing.Point(0, 48)
        Me.SmoothPanel.Name = "Panel滑らか"
        Me.SmoothPanel.Size = New System.Drawing.Size(112, 144)
        Me.SmoothPanel.TabIndex = 11
        '
        'TimeLabel
        '
        Me.TimeLabel.AutoSize = True
        Me.TimeLabel.Font = New System.Drawing.Font("MS UI Gothic", 15.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.TimeLabel.Location = New System.Drawing.Point(8, 8)
        Me.TimeLabel.Name = "Label1"
        Me.TimeLabel.Size = New System.Drawing.Size(93, 20)
        Me.TimeLabel.TabIndex = 10
        Me.TimeLabel.Text = "回転表示"
        '
        'CoarseRadio
        '
        Me.CoarseRadio.AutoSize = True
        Me.CoarseRadio.Location = New System.Drawing.Point(8, 112)
        Me.CoarseRadio.Name = "RadioButton粗い"
        Me.CoarseRadio.Size = New System.Drawing.Size(63, 24)
        Me.CoarseRadio.TabIndex = 9
        Me.CoarseRadio.Text = "粗い"
        Me.CoarseRadio.UseVisualStyleBackColor = True
        '
        'SuperSmoothRadio
        '
        Me.SuperSmoothRadio.AutoSize = True
        Me.SuperSmoothRadio.Location = New System.Drawing.Point(8, 40)
        Me.SuperSmoothRadio.Name = "RadioButton超滑らか"
        Me.SuperSmoothRadio.Size = New System.Drawing.Size(97, 24)
        Me.SuperSmoothRadio.TabIndex = 6
        Me.SuperSmoothRadio.Text = "超滑らか"
        Me.SuperSmoothRadio.UseVisualStyleBackColor = True
        '
        'NormalRadio
        '
        Me.NormalRadio.AutoSize = True
        Me.NormalRadio.Checked = True
        Me.NormalRadio.Location = New System.Drawing.Point(8, 88)
        Me.NormalRadio.Name = "RadioButton普通"
        Me.NormalRadio.Size = New System.Drawing.Size(67, 24)
        Me.NormalRadio.TabIndex = 8
        Me.NormalRadio.TabStop = True
        Me.NormalRadio.Text = "普通"
        Me.NormalRadio.UseVisualStyleBackColor = True
        '
        'SmoothRadio
        '
        Me.SmoothRadio.AutoSize = True
        Me.SmoothRadio.Location = New System.Drawing.Point(8, 64)
        Me.SmoothRadio.Name = "RadioButton滑らか"
        Me.SmoothRadio.Size = New System.Drawing.Size(77, 24)
        Me.SmoothRadio.TabIndex = 7
        Me.SmoothRadio.Text = "滑らか"
        Me.SmoothRadio.UseVisualStyleBackColor = True
        '
        'AlwaysShowCheck
        '
        Me.AlwaysShowCheck.AutoSize = True
        Me.AlwaysShowCheck.Checked = True
        Me.AlwaysShowCheck.CheckState = System.Windows.Forms.CheckState.Checked
        Me.AlwaysShowCheck.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.AlwaysShowCheck.Location = New System.Drawing.Point(320, 8)
        Me.AlwaysShowCheck.Name = "CheckBox常時時刻表示"
        Me.AlwaysShowCheck.Size = New System.Drawing.Size(123, 20)
        Me.AlwaysShowCheck.TabIndex = 6
        Me.AlwaysShowCheck.Text = "常時時刻表示"
        Me.AlwaysShowCheck.UseVisualStyleBackColor = True
        '
        'ClockForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(466, 320)
        Me.Controls.Add(Me.AlwaysShowCheck)
        Me.Controls.Add(Me.ButtonPanel)
        Me.Controls.Add(Me.EndSoundButton)
        Me.Controls.Add(Me.SizeButton)
        Me.Controls.Add(Me.StartPanel)
        Me.Controls.Add(Me.AlarmPicker)
        Me.Controls.Add(Me.StartButton)
        Me.Controls.Add(Me.WidthButton)
        Me.Controls.Add(Me.ClockPicture)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximizeBox = False
        Me.Name = "FormMain"
        Me.Opacity = 0.01R
        Me.Text = "短時間Timer"
        Me.TopMost = True
        Me.TransparencyKey = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        CType(Me.ClockPicture, System.ComponentModel.ISupportInitialize).EndInit()
        Me.StartPanel.ResumeLayout(False)
        Me.ButtonPanel.ResumeLayout(False)
        Me.SmoothPanel.ResumeLayout(False)
        Me.SmoothPanel.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ClockPicture As System.Windows.Forms.PictureBox
    Friend WithEvents TickTimer As System.Windows.Forms.Timer
    Friend WithEvents AlarmPicker As System.Windows.Forms.DateTimePicker
    Friend WithEvents StartButton As System.Windows.Forms.Button
    Friend WithEvents AnimationTimer As System.Windows.Forms.Timer
    Friend WithEvents EndSoundButton As System.Windows.Forms.Button
    Friend WithEvents ImageButton As System.Windows.Forms.Button
    Friend WithEvents ImageDialog As System.Windows.Forms.OpenFileDialog
    Friend WithEvents WidthButton As System.Windows.Forms.Button
    Friend WithEvents SoundDialog As System.Windows.Forms.OpenFileDialog
    Friend WithEvents ExitButton As System.Windows.Forms.Button
    Friend WithEvents StartPanel As System.Windows.Forms.Panel
    Friend WithEvents RunButton As System.Windows.Forms.Button
    Friend WithEvents StopButton As System.Windows.Forms.Button
    Friend WithEvents SizeButton As System.Windows.Forms.Button
    Friend WithEvents ButtonPanel As System.Windows.Forms.Panel
    Friend WithEvents AlwaysShowCheck As System.Windows.Forms.CheckBox
    Friend WithEvents CoarseRadio As System.Windows.Forms.RadioButton
    Friend WithEvents NormalRadio As System.Windows.Forms.RadioButton
    Friend WithEvents SmoothRadio As System.Windows.Forms.RadioButton
    Friend WithEvents SuperSmoothRadio As System.Windows.Forms.RadioButton
    Friend WithEvents SmoothPanel As System.Windows.Forms.Panel
    Friend WithEvents TimeLabel As System.Windows.Forms.Label

End Class
End Namespace

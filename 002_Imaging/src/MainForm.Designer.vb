<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MainForm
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

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MainForm))
        Me.PreviewBox = New System.Windows.Forms.PictureBox()
        Me.SlideTimer = New System.Windows.Forms.Timer(Me.components)
        Me.FitWidthRadio = New System.Windows.Forms.RadioButton()
        Me.FitHeightRadio = New System.Windows.Forms.RadioButton()
        Me.StretchRadio = New System.Windows.Forms.RadioButton()
        Me.TileRadio = New System.Windows.Forms.RadioButton()
        Me.CenterRadio = New System.Windows.Forms.RadioButton()
        Me.IntervalCombo = New System.Windows.Forms.ComboBox()
        Me.ShowCheck = New System.Windows.Forms.CheckBox()
        Me.OptionsPanel = New System.Windows.Forms.Panel()
        Me.FillRadio = New System.Windows.Forms.RadioButton()
        Me.CountdownLabel = New System.Windows.Forms.Label()
        Me.IntervalLabel = New System.Windows.Forms.Label()
        Me.AutoChangeCheck = New System.Windows.Forms.CheckBox()
        Me.TransparencyBar = New System.Windows.Forms.HScrollBar()
        Me.TransparencyLabel = New System.Windows.Forms.Label()
        Me.FolderButton = New System.Windows.Forms.Button()
        Me.FolderLabel = New System.Windows.Forms.Label()
        Me.FolderDialog = New System.Windows.Forms.FolderBrowserDialog()
        Me.StatusLabel = New System.Windows.Forms.Label()
        Me.SoundCheck = New System.Windows.Forms.CheckBox()
        Me.StartupCheck = New System.Windows.Forms.CheckBox()
        Me.ResetButton = New System.Windows.Forms.Button()
        Me.NextButton = New System.Windows.Forms.Button()
        Me.RandomCheck = New System.Windows.Forms.CheckBox()
        Me.ExitTimer = New System.Windows.Forms.Timer(Me.components)
        Me.RefreshOnStartCheck = New System.Windows.Forms.CheckBox()
        Me.PauseTimer = New System.Windows.Forms.Timer(Me.components)
        CType(Me.PreviewBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.OptionsPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'PreviewBox
        '
        Me.PreviewBox.Location = New System.Drawing.Point(16, 16)
        Me.PreviewBox.Name = "PictureBox縮小表示"
        Me.PreviewBox.Size = New System.Drawing.Size(264, 192)
        Me.PreviewBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PreviewBox.TabIndex = 0
        Me.PreviewBox.TabStop = False
        '
        'SlideTimer
        '
        Me.SlideTimer.Interval = 1000
        '
        'FitWidthRadio
        '
        Me.FitWidthRadio.AutoSize = True
        Me.FitWidthRadio.Font = New System.Drawing.Font("MS UI Gothic", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FitWidthRadio.Location = New System.Drawing.Point(8, 16)
        Me.FitWidthRadio.Name = "RadioButton横幅に合わせる"
        Me.FitWidthRadio.Size = New System.Drawing.Size(177, 28)
        Me.FitWidthRadio.TabIndex = 1
        Me.FitWidthRadio.TabStop = True
        Me.FitWidthRadio.Text = "横幅に合わせる"
        Me.FitWidthRadio.UseVisualStyleBackColor = True
        '
        'FitHeightRadio
        '
        Me.FitHeightRadio.AutoSize = True
        Me.FitHeightRadio.Font = New System.Drawing.Font("MS UI Gothic", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FitHeightRadio.Location = New System.Drawing.Point(8, 48)
        Me.FitHeightRadio.Name = "RadioButton縦幅に合わせる"
        Me.FitHeightRadio.Size = New System.Drawing.Size(177, 28)
        Me.FitHeightRadio.TabIndex = 2
        Me.FitHeightRadio.TabStop = True
        Me.FitHeightRadio.Text = "縦幅に合わせる"
        Me.FitHeightRadio.UseVisualStyleBackColor = True
        '
        'StretchRadio
        '
        Me.StretchRadio.AutoSize = True
        Me.StretchRadio.Font = New System.Drawing.Font("MS UI Gothic", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.StretchRadio.Location = New System.Drawing.Point(8, 80)
        Me.StretchRadio.Name = "RadioButton画面に合わせて伸縮"
        Me.StretchRadio.Size = New System.Drawing.Size(226, 28)
        Me.StretchRadio.TabIndex = 3
        Me.StretchRadio.TabStop = True
        Me.StretchRadio.Text = "画面に合わせて伸縮"
        Me.StretchRadio.UseVisualStyleBackColor = True
        '
        'TileRadio
        '
        Me.TileRadio.AutoSize = True
        Me.TileRadio.Font = New System.Drawing.Font("MS UI Gothic", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.TileRadio.Location = New System.Drawing.Point(8, 112)
        Me.TileRadio.Name = "RadioButton並べて表示"
        Me.TileRadio.Size = New System.Drawing.Size(139, 28)
        Me.TileRadio.TabIndex = 4
        Me.TileRadio.TabStop = True
        Me.TileRadio.Text = "並べて表示"
        Me.TileRadio.UseVisualStyleBackColor = True
        '
        'CenterRadio
        '
        Me.CenterRadio.AutoSize = True
        Me.CenterRadio.Font = New System.Drawing.Font("MS UI Gothic", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.CenterRadio.Location = New System.Drawing.Point(8, 144)
        Me.CenterRadio.Name = "RadioButton中央に表示"
        Me.CenterRadio.Size = New System.Drawing.Size(143, 28)
        Me.CenterRadio.TabIndex = 5
        Me.CenterRadio.TabStop = True
        Me.CenterRadio.Text = "中央に表示"
        Me.CenterRadio.UseVisualStyleBackColor = True
        '
        'IntervalCombo
        '
        Me.IntervalCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.IntervalCombo.Font = New System.Drawing.Font("MS UI Gothic", 20.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.IntervalCombo.FormattingEnabled = True
        Me.IntervalCombo.Items.AddRange(New Object() {"１秒", "５秒", "１０秒", "３０秒", "１分", "３分", "５分", "１０分", "１５分", "２０分", "３０分", "１時間", "２時間", "３時間", "４時間", "６時間", "１２時間"})
        Me.IntervalCombo.Location = New System.Drawing.Point(16, 272)
        Me.IntervalCombo.Name = "ComboBox1"
        Me.IntervalCombo.Size = New System.Drawing.Size(112, 35)
        Me.IntervalCombo.TabIndex = 6
        '
        'ShowCheck
        '
        Me.ShowCheck.AutoSize = True
        Me.ShowCheck.Font = New System.Drawing.Font("MS UI Gothic", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ShowCheck.Location = New System.Drawing.Point(304, 240)
        Me.ShowCheck.Name = "CheckBox表示する"
        Me.ShowCheck.Size = New System.Drawing.Size(115, 28)
        Me.ShowCheck.TabIndex = 7
        Me.ShowCheck.Text = "表示する"
        Me.ShowCheck.UseVisualStyleBackColor = True
        '
        'OptionsPanel
        '
        Me.OptionsPanel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.OptionsPanel.Controls.Add(Me.FillRadio)
        Me.OptionsPanel.Controls.Add(Me.FitWidthRadio)
        Me.OptionsPanel.Controls.Add(Me.FitHeightRadio)
        Me.OptionsPanel.Controls.Add(Me.StretchRadio)
        Me.OptionsPanel.Controls.Add(Me.CenterRadio)
        Me.OptionsPanel.Controls.Add(Me.TileRadio)
        Me.OptionsPanel.Location = New System.Drawing.Point(296, 16)
        Me.OptionsPanel.Name = "Panel1"
        Me.OptionsPanel.Size = New System.Drawing.Size(248, 216)
        Me.OptionsPanel.TabIndex = 8
        '
        'FillRadio
        '
        Me.FillRadio.AutoSize = True
        Me.FillRadio.Font = New System.Drawing.Font("MS UI Gothic", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FillRadio.Location = New System.Drawing.Point(8, 176)
        Me.FillRadio.Name = "RadioButtonすっぽり最大"
        Me.FillRadio.Size = New System.Drawing.Size(147, 28)
        Me.FillRadio.TabIndex = 6
        Me.FillRadio.TabStop = True
        Me.FillRadio.Text = "すっぽり最大"
        Me.FillRadio.UseVisualStyleBackColor = True
        '
        'CountdownLabel
        '
        Me.CountdownLabel.AutoSize = True
        Me.CountdownLabel.Location = New System.Drawing.Point(16, 440)
        Me.CountdownLabel.Name = "Label1"
        Me.CountdownLabel.Size = New System.Drawing.Size(38, 12)
        Me.CountdownLabel.TabIndex = 9
        Me.CountdownLabel.Text = "Label1"
        '
        'IntervalLabel
        '
        Me.IntervalLabel.Font = New System.Drawing.Font("MS UI Gothic", 20.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.IntervalLabel.Location = New System.Drawing.Point(136, 272)
        Me.IntervalLabel.Name = "Label間隔で表示"
        Me.IntervalLabel.Size = New System.Drawing.Size(144, 32)
        Me.IntervalLabel.TabIndex = 10
        Me.IntervalLabel.Text = "間隔で更新"
        Me.IntervalLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'AutoChangeCheck
        '
        Me.AutoChangeCheck.AutoSize = True
        Me.AutoChangeCheck.Font = New System.Drawing.Font("MS UI Gothic", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.AutoChangeCheck.Location = New System.Drawing.Point(304, 304)
        Me.AutoChangeCheck.Name = "CheckBox定時で自動変更"
        Me.AutoChangeCheck.Size = New System.Drawing.Size(241, 28)
        Me.AutoChangeCheck.TabIndex = 11
        Me.AutoChangeCheck.Text = "一定時間で画像更新"
        Me.AutoChangeCheck.UseVisualStyleBackColor = True
        '
        'TransparencyBar
        '
        Me.TransparencyBar.Location = New System.Drawing.Point(120, 224)
        Me.TransparencyBar.Maximum = 109
        Me.TransparencyBar.Name = "HScrollBar透明度"
        Me.TransparencyBar.Size = New System.Drawing.Size(144, 32)
        Me.TransparencyBar.TabIndex = 12
        Me.TransparencyBar.Value = 100
        '
        'TransparencyLabel
        '
        Me.TransparencyLabel.Font = New System.Drawing.Font("MS UI Gothic", 20.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.TransparencyLabel.Location = New System.Drawing.Point(16, 224)
        Me.TransparencyLabel.Name = "Label2"
        Me.TransparencyLabel.Size = New System.Drawing.Size(96, 32)
        Me.TransparencyLabel.TabIndex = 13
        Me.TransparencyLabel.Text = "透明度"
        Me.TransparencyLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'FolderButton
        '
        Me.FolderButton.AllowDrop = True
        Me.FolderButton.Font = New System.Drawing.Font("MS UI Gothic", 15.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FolderButton.Location = New System.Drawing.Point(16, 320)
        Me.FolderButton.Name = "Buttonフォルダ変更"
        Me.FolderButton.Size = New System.Drawing.Size(120, 40)
        Me.FolderButton.TabIndex = 14
        Me.FolderButton.Text = "フォルダ変更"
        Me.FolderButton.UseVisualStyleBackColor = True
        '
        'FolderLabel
        '
        Me.FolderLabel.Location = New System.Drawing.Point(16, 400)
        Me.FolderLabel.Name = "LabelFolda"
        Me.FolderLabel.Size = New System.Drawing.Size(528, 16)
        Me.FolderLabel.TabIndex = 15
        Me.FolderLabel.Text = "フォルダを変更して下さい"
        '
        'StatusLabel
        '
        Me.StatusLabel.AutoSize = True
        Me.StatusLabel.Location = New System.Drawing.Point(296, 440)
        Me.StatusLabel.Name = "Labeltest5"
        Me.StatusLabel.Size = New System.Drawing.Size(38, 12)
        Me.StatusLabel.TabIndex = 16
        Me.StatusLabel.Text = "Label3"
        '
        'SoundCheck
        '
        Me.SoundCheck.AutoSize = True
        Me.SoundCheck.Font = New System.Drawing.Font("MS UI Gothic", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.SoundCheck.Location = New System.Drawing.Point(440, 240)
        Me.SoundCheck.Name = "CheckBox音"
        Me.SoundCheck.Size = New System.Drawing.Size(101, 28)
        Me.SoundCheck.TabIndex = 17
        Me.SoundCheck.Text = "確認音"
        Me.SoundCheck.UseVisualStyleBackColor = True
        '
        'StartupCheck
        '
        Me.StartupCheck.AutoSize = True
        Me.StartupCheck.Font = New System.Drawing.Font("MS UI Gothic", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.StartupCheck.Location = New System.Drawing.Point(304, 272)
        Me.StartupCheck.Name = "CheckBoxスタートアップ自動起動"
        Me.StartupCheck.Size = New System.Drawing.Size(247, 28)
        Me.StartupCheck.TabIndex = 18
        Me.StartupCheck.Text = "スタートアップ自動起動"
        Me.StartupCheck.UseVisualStyleBackColor = True
        '
        'ResetButton
        '
        Me.ResetButton.Font = New System.Drawing.Font("MS UI Gothic", 15.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ResetButton.Location = New System.Drawing.Point(144, 320)
        Me.ResetButton.Name = "Buttonリセット"
        Me.ResetButton.Size = New System.Drawing.Size(88, 40)
        Me.ResetButton.TabIndex = 19
        Me.ResetButton.Text = "リセット"
        Me.ResetButton.UseVisualStyleBackColor = True
        '
        'NextButton
        '
        Me.NextButton.Font = New System.Drawing.Font("MS UI Gothic", 15.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.NextButton.Location = New System.Drawing.Point(240, 320)
        Me.NextButton.Name = "Button次"
        Me.NextButton.Size = New System.Drawing.Size(40, 40)
        Me.NextButton.TabIndex = 20
        Me.NextButton.Text = "次"
        Me.NextButton.UseVisualStyleBackColor = True
        '
        'RandomCheck
        '
        Me.RandomCheck.AutoSize = True
        Me.RandomCheck.Font = New System.Drawing.Font("MS UI Gothic", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.RandomCheck.Location = New System.Drawing.Point(304, 368)
        Me.RandomCheck.Name = "CheckBox表示順番ランダム"
        Me.RandomCheck.Size = New System.Drawing.Size(197, 28)
        Me.RandomCheck.TabIndex = 21
        Me.RandomCheck.Text = "表示順番ランダム"
        Me.RandomCheck.UseVisualStyleBackColor = True
        '
        'ExitTimer
        '
        Me.ExitTimer.Interval = 3000
        '
        'RefreshOnStartCheck
        '
        Me.RefreshOnStartCheck.AutoSize = True
        Me.RefreshOnStartCheck.Font = New System.Drawing.Font("MS UI Gothic", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.RefreshOnStartCheck.Location = New System.Drawing.Point(304, 336)
        Me.RefreshOnStartCheck.Name = "CheckBox起動の度に画像更新"
        Me.RefreshOnStartCheck.Size = New System.Drawing.Size(236, 28)
        Me.RefreshOnStartCheck.TabIndex = 22
        Me.RefreshOnStartCheck.Text = "起動の度に画像更新"
        Me.RefreshOnStartCheck.UseVisualStyleBackColor = True
        '
        'PauseTimer
        '
        Me.PauseTimer.Enabled = True
        Me.PauseTimer.Interval = 1000
        '
        'MainForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(561, 416)
        Me.Controls.Add(Me.RefreshOnStartCheck)
        Me.Controls.Add(Me.NextButton)
        Me.Controls.Add(Me.ResetButton)
        Me.Controls.Add(Me.StartupCheck)
        Me.Controls.Add(Me.SoundCheck)
        Me.Controls.Add(Me.StatusLabel)
        Me.Controls.Add(Me.FolderLabel)
        Me.Controls.Add(Me.FolderButton)
        Me.Controls.Add(Me.TransparencyLabel)
        Me.Controls.Add(Me.TransparencyBar)
        Me.Controls.Add(Me.AutoChangeCheck)
        Me.Controls.Add(Me.IntervalLabel)
        Me.Controls.Add(Me.CountdownLabel)
        Me.Controls.Add(Me.OptionsPanel)
        Me.Controls.Add(Me.ShowCheck)
        Me.Controls.Add(Me.IntervalCombo)
        Me.Controls.Add(Me.PreviewBox)
        Me.Controls.Add(Me.RandomCheck)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "Form1"
        Me.Text = "透け紙チェンジャー."
        Me.TopMost = True
        Me.WindowState = System.Windows.Forms.FormWindowState.Minimized
        CType(Me.PreviewBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.OptionsPanel.ResumeLayout(False)
        Me.OptionsPanel.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents PreviewBox As System.Windows.Forms.PictureBox
    Friend WithEvents SlideTimer As System.Windows.Forms.Timer
    Friend WithEvents FitWidthRadio As System.Windows.Forms.RadioButton
    Friend WithEvents FitHeightRadio As System.Windows.Forms.RadioButton
    Friend WithEvents StretchRadio As System.Windows.Forms.RadioButton
    Friend WithEvents TileRadio As System.Windows.Forms.RadioButton
    Friend WithEvents CenterRadio As System.Windows.Forms.RadioButton
    Friend WithEvents IntervalCombo As System.Windows.Forms.ComboBox
    Friend WithEvents ShowCheck As System.Windows.Forms.CheckBox
    Friend WithEvents OptionsPanel As System.Windows.Forms.Panel
    Friend WithEvents CountdownLabel As System.Windows.Forms.Label
    Friend WithEvents IntervalLabel As System.Windows.Forms.Label
    Friend WithEvents AutoChangeCheck As System.Windows.Forms.CheckBox
    Friend WithEvents TransparencyBar As System.Windows.Forms.HScrollBar
    Friend WithEvents TransparencyLabel As System.Windows.Forms.Label
    Friend WithEvents FolderButton As System.Windows.Forms.Button
    Friend WithEvents FolderLabel As System.Windows.Forms.Label
    Friend WithEvents FolderDialog As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents StatusLabel As System.Windows.Forms.Label
    Friend WithEvents FillRadio As System.Windows.Forms.RadioButton
    Friend WithEvents SoundCheck As System.Windows.Forms.CheckBox
    Friend WithEvents StartupCheck As System.Windows.Forms.CheckBox
    Friend WithEvents ResetButton As System.Windows.Forms.Button
    Friend WithEvents NextButton As System.Windows.Forms.Button
    Friend WithEvents RandomCheck As System.Windows.Forms.CheckBox
    Friend WithEvents ExitTimer As System.Windows.Forms.Timer
    Friend WithEvents RefreshOnStartCheck As System.Windows.Forms.CheckBox
    Friend WithEvents PauseTimer As System.Windows.Forms.Timer
End Class

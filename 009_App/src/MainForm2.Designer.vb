<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MainForm2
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
        Me.BottomPanel = New System.Windows.Forms.Panel()
        Me.TemporaryButton = New System.Windows.Forms.Button()
        Me.FileNameLabel = New System.Windows.Forms.Label()
        Me.LoadTrayButton = New System.Windows.Forms.Button()
        Me.SearchStatusLabel = New System.Windows.Forms.Label()
        Me.SearchButton = New System.Windows.Forms.Button()
        Me.PrepareSearchButton = New System.Windows.Forms.Button()
        Me.UsageLabel = New System.Windows.Forms.Label()
        Me.DecideHereButton = New System.Windows.Forms.Button()
        Me.SelectFileButton = New System.Windows.Forms.Button()
        Me.AfterFolderLabel = New System.Windows.Forms.Label()
        Me.BeforeFolderLabel = New System.Windows.Forms.Label()
        Me.ResolvedLabel = New System.Windows.Forms.Label()
        Me.AfterUpdateTimeLabel = New System.Windows.Forms.Label()
        Me.BeforeUpdateTimeLabel = New System.Windows.Forms.Label()
        Me.ScheduledFileNameLabel = New System.Windows.Forms.Label()
        Me.ZoomInButton = New System.Windows.Forms.Button()
        Me.ZoomOutButton = New System.Windows.Forms.Button()
        Me.NumberLabel = New System.Windows.Forms.Label()
        Me.FilePictureBox = New System.Windows.Forms.PictureBox()
        Me.FileOpenDialog = New System.Windows.Forms.OpenFileDialog()
        Me.PollTimer = New System.Windows.Forms.Timer(Me.components)
        Me.ResultTextBox = New System.Windows.Forms.TextBox()
        Me.CancelLabel = New System.Windows.Forms.Label()
        Me.FolderPickDialog = New System.Windows.Forms.FolderBrowserDialog()
        Me.ConfirmLabel = New System.Windows.Forms.Label()
        Me.BottomPanel.SuspendLayout()
        CType(Me.FilePictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'BottomPanel
        '
        Me.BottomPanel.Controls.Add(Me.TemporaryButton)
        Me.BottomPanel.Controls.Add(Me.FileNameLabel)
        Me.BottomPanel.Controls.Add(Me.LoadTrayButton)
        Me.BottomPanel.Controls.Add(Me.SearchStatusLabel)
        Me.BottomPanel.Controls.Add(Me.SearchButton)
        Me.BottomPanel.Controls.Add(Me.PrepareSearchButton)
        Me.BottomPanel.Controls.Add(Me.UsageLabel)
        Me.BottomPanel.Controls.Add(Me.DecideHereButton)
        Me.BottomPanel.Controls.Add(Me.SelectFileButton)
        Me.BottomPanel.Controls.Add(Me.AfterFolderLabel)
        Me.BottomPanel.Controls.Add(Me.BeforeFolderLabel)
        Me.BottomPanel.Controls.Add(Me.ResolvedLabel)
        Me.BottomPanel.Controls.Add(Me.AfterUpdateTimeLabel)
        Me.BottomPanel.Controls.Add(Me.BeforeUpdateTimeLabel)
        Me.BottomPanel.Controls.Add(Me.ScheduledFileNameLabel)
        Me.BottomPanel.Controls.Add(Me.ZoomInButton)
        Me.BottomPanel.Controls.Add(Me.ZoomOutButton)
        Me.BottomPanel.Controls.Add(Me.NumberLabel)
        Me.BottomPanel.Location = New System.Drawing.Point(0, 192)
        Me.BottomPanel.Name = "Panel1"
        Me.BottomPanel.Size = New System.Drawing.Size(816, 160)
        Me.BottomPanel.TabIndex = 3
        '
        'TemporaryButton
        '
        Me.TemporaryButton.Location = New System.Drawing.Point(88, 8)
        Me.TemporaryButton.Name = "Button仮"
        Me.TemporaryButton.Size = New System.Drawing.Size(32, 32)
        Me.TemporaryButton.TabIndex = 20
        Me.TemporaryButton.Text = "仮"
        Me.TemporaryButton.UseVisualStyleBackColor = True
        '
        'FileNameLabel
        '
        Me.FileNameLabel.AutoSize = True
        Me.FileNameLabel.Location = New System.Drawing.Point(432, 56)
        Me.FileNameLabel.Name = "Labelファイル名"
        Me.FileNameLabel.Size = New System.Drawing.Size(51, 12)
        Me.FileNameLabel.TabIndex = 18
        Me.FileNameLabel.Text = "ファイル名"
        '
        'LoadTrayButton
        '
        Me.LoadTrayButton.Location = New System.Drawing.Point(216, 48)
        Me.LoadTrayButton.Name = "Buttonトレイ読込"
        Me.LoadTrayButton.Size = New System.Drawing.Size(72, 32)
        Me.LoadTrayButton.TabIndex = 17
        Me.LoadTrayButton.Text = "トレイ読込"
        Me.LoadTrayButton.UseVisualStyleBackColor = True
        '
        'SearchStatusLabel
        '
        Me.SearchStatusLabel.AutoSize = True
        Me.SearchStatusLabel.Location = New System.Drawing.Point(312, 80)
        Me.SearchStatusLabel.Name = "Label検索状況"
        Me.SearchStatusLabel.Size = New System.Drawing.Size(38, 12)
        Me.SearchStatusLabel.TabIndex = 16
        Me.SearchStatusLabel.Text = "Label1"
        '
        'SearchButton
        '
        Me.SearchButton.Enabled = False
        Me.SearchButton.Location = New System.Drawing.Point(128, 48)
        Me.SearchButton.Name = "Button検索"
        Me.SearchButton.Size = New System.Drawing.Size(80, 32)
        Me.SearchButton.TabIndex = 15
        Me.SearchButton.Text = "検索"
        Me.SearchButton.UseVisualStyleBackColor = True
        '
        'PrepareSearchButton
        '
        Me.PrepareSearchButton.Location = New System.Drawing.Point(128, 8)
        Me.PrepareSearchButton.Name = "Button検索準備"
        Me.PrepareSearchButton.Size = New System.Drawing.Size(80, 32)
        Me.PrepareSearchButton.TabIndex = 14
        Me.PrepareSearchButton.Text = "検索準備"
        Me.PrepareSearchButton.UseVisualStyleBackColor = True
        '
        'UsageLabel
        '
        Me.UsageLabel.AutoSize = True
        Me.UsageLabel.Location = New System.Drawing.Point(312, 56)
        Me.UsageLabel.Name = "Label使用"
        Me.UsageLabel.Size = New System.Drawing.Size(29, 12)
        Me.UsageLabel.TabIndex = 13
        Me.UsageLabel.Text = "使用"
        '
        'DecideHereButton
        '
        Me.DecideHereButton.Location = New System.Drawing.Point(8, 48)
        Me.DecideHereButton.Name = "Button現在位置に決定"
        Me.DecideHereButton.Size = New System.Drawing.Size(112, 32)
        Me.DecideHereButton.TabIndex = 12
        Me.DecideHereButton.Text = "現在位置に決定"
        Me.DecideHereButton.UseVisualStyleBackColor = True
        '
        'SelectFileButton
        '
        Me.SelectFileButton.Location = New System.Drawing.Point(8, 8)
        Me.SelectFileButton.Name = "ButtonFile選択"
        Me.SelectFileButton.Size = New System.Drawing.Size(72, 32)
        Me.SelectFileButton.TabIndex = 11
        Me.SelectFileButton.Text = "File選択"
        Me.SelectFileButton.UseVisualStyleBackColor = True
        '
        'AfterFolderLabel
        '
        Me.AfterFolderLabel.AutoSize = True
        Me.AfterFolderLabel.Location = New System.Drawing.Point(616, 32)
        Me.AfterFolderLabel.Name = "Label後Folda位置"
        Me.AfterFolderLabel.Size = New System.Drawing.Size(69, 12)
        Me.AfterFolderLabel.TabIndex = 10
        Me.AfterFolderLabel.Text = "後Folda位置"
        '
        'BeforeFolderLabel
        '
        Me.BeforeFolderLabel.AutoSize = True
        Me.BeforeFolderLabel.Location = New System.Drawing.Point(616, 8)
        Me.BeforeFolderLabel.Name = "Label前Folda位置"
        Me.BeforeFolderLabel.Size = New System.Drawing.Size(69, 12)
        Me.BeforeFolderLabel.TabIndex = 9
        Me.BeforeFolderLabel.Text = "前Folda位置"
        '
        'ResolvedLabel
        '
        Me.ResolvedLabel.AutoSize = True
        Me.ResolvedLabel.Location = New System.Drawing.Point(312, 32)
        Me.ResolvedLabel.Name = "Label解決か"
        Me.ResolvedLabel.Size = New System.Drawing.Size(39, 12)
        Me.ResolvedLabel.TabIndex = 8
        Me.ResolvedLabel.Text = "解決か"
        '
        'AfterUpdateTimeLabel
        '
        Me.AfterUpdateTimeLabel.AutoSize = True
        Me.AfterUpdateTimeLabel.Location = New System.Drawing.Point(432, 32)
        Me.AfterUpdateTimeLabel.Name = "Label後更新日時"
        Me.AfterUpdateTimeLabel.Size = New System.Drawing.Size(65, 12)
        Me.AfterUpdateTimeLabel.TabIndex = 7
        Me.AfterUpdateTimeLabel.Text = "後更新日時"
        '
        'BeforeUpdateTimeLabel
        '
        Me.BeforeUpdateTimeLabel.AutoSize = True
        Me.BeforeUpdateTimeLabel.Location = New System.Drawing.Point(432, 8)
        Me.BeforeUpdateTimeLabel.Name = "Label前更新日時"
        Me.BeforeUpdateTimeLabel.Size = New System.Drawing.Size(65, 12)
        Me.BeforeUpdateTimeLabel.TabIndex = 6
        Me.BeforeUpdateTimeLabel.Text = "前更新日時"
        '
        'ScheduledFileNameLabel
        '
        Me.ScheduledFileNameLabel.AutoSize = True
        Me.ScheduledFileNameLabel.Location = New System.Drawing.Point(8, 112)
        Me.ScheduledFileNameLabel.Name = "Label予定FileName"
        Me.ScheduledFileNameLabel.Size = New System.Drawing.Size(38, 48)
        Me.ScheduledFileNameLabel.TabIndex = 3
        Me.ScheduledFileNameLabel.Text = "Label1" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "2" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "3" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "4" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        '
        'ZoomInButton
        '
        Me.ZoomInButton.Location = New System.Drawing.Point(216, 8)
        Me.ZoomInButton.Name = "Button大"
        Me.ZoomInButton.Size = New System.Drawing.Size(32, 32)
        Me.ZoomInButton.TabIndex = 2
        Me.ZoomInButton.Text = "大"
        Me.ZoomInButton.UseVisualStyleBackColor = True
        '
        'ZoomOutButton
        '
        Me.ZoomOutButton.Location = New System.Drawing.Point(256, 8)
        Me.ZoomOutButton.Name = "Button小"
        Me.ZoomOutButton.Size = New System.Drawing.Size(32, 32)
        Me.ZoomOutButton.TabIndex = 1
        Me.ZoomOutButton.Text = "小"
        Me.ZoomOutButton.UseVisualStyleBackColor = True
        '
        'NumberLabel
        '
        Me.NumberLabel.AutoSize = True
        Me.NumberLabel.Location = New System.Drawing.Point(312, 8)
        Me.NumberLabel.Name = "LabelNum"
        Me.NumberLabel.Size = New System.Drawing.Size(38, 12)
        Me.NumberLabel.TabIndex = 0
        Me.NumberLabel.Text = "Label1"
        '
        'FilePictureBox
        '
        Me.FilePictureBox.BackColor = System.Drawing.Color.White
        Me.FilePictureBox.Location = New System.Drawing.Point(0, 0)
        Me.FilePictureBox.Name = "PictureBoxFile"
        Me.FilePictureBox.Size = New System.Drawing.Size(816, 192)
        Me.FilePictureBox.TabIndex = 2
        Me.FilePictureBox.TabStop = False
        '
        'FileOpenDialog
        '
        Me.FileOpenDialog.FileName = "OpenFileDialog1"
        '
        'PollTimer
        '
        Me.PollTimer.Interval = 500
        '
        'ResultTextBox
        '
        Me.ResultTextBox.Location = New System.Drawing.Point(584, 16)
        Me.ResultTextBox.Multiline = True
        Me.ResultTextBox.Name = "TextBox1"
        Me.ResultTextBox.ReadOnly = True
        Me.ResultTextBox.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.ResultTextBox.Size = New System.Drawing.Size(216, 112)
        Me.ResultTextBox.TabIndex = 4
        Me.ResultTextBox.Visible = False
        Me.ResultTextBox.WordWrap = False
        '
        'CancelLabel
        '
        Me.CancelLabel.BackColor = System.Drawing.Color.Yellow
        Me.CancelLabel.Font = New System.Drawing.Font("MS UI Gothic", 20.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.CancelLabel.ForeColor = System.Drawing.Color.Red
        Me.CancelLabel.Location = New System.Drawing.Point(784, 0)
        Me.CancelLabel.Name = "Labelバツ"
        Me.CancelLabel.Size = New System.Drawing.Size(32, 32)
        Me.CancelLabel.TabIndex = 5
        Me.CancelLabel.Text = "×"
        Me.CancelLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.CancelLabel.Visible = False
        '
        'ConfirmLabel
        '
        Me.ConfirmLabel.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.ConfirmLabel.Font = New System.Drawing.Font("MS UI Gothic", 20.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ConfirmLabel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.ConfirmLabel.Location = New System.Drawing.Point(784, 32)
        Me.ConfirmLabel.Name = "Labelマル"
        Me.ConfirmLabel.Size = New System.Drawing.Size(32, 32)
        Me.ConfirmLabel.TabIndex = 6
        Me.ConfirmLabel.Text = "〇"
        Me.ConfirmLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.ConfirmLabel.Visible = False
        '
        'MainForm2
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(830, 352)
        Me.Controls.Add(Me.ConfirmLabel)
        Me.Controls.Add(Me.CancelLabel)
        Me.Controls.Add(Me.ResultTextBox)
        Me.Controls.Add(Me.BottomPanel)
        Me.Controls.Add(Me.FilePictureBox)
        Me.MaximizeBox = False
        Me.Name = "FormFile"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "FormFile"
        Me.BottomPanel.ResumeLayout(False)
        Me.BottomPanel.PerformLayout()
        CType(Me.FilePictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents BottomPanel As System.Windows.Forms.Panel
    Friend WithEvents UsageLabel As System.Windows.Forms.Label
    Friend WithEvents DecideHereButton As System.Windows.Forms.Button
    Friend WithEvents SelectFileButton As System.Windows.Forms.Button
    Friend WithEvents AfterFolderLabel As System.Windows.Forms.Label
    Friend WithEvents BeforeFolderLabel As System.Windows.Forms.Label
    Friend WithEvents ResolvedLabel As System.Windows.Forms.Label
    Friend WithEvents AfterUpdateTimeLabel As System.Windows.Forms.Label
    Friend WithEvents BeforeUpdateTimeLabel As System.Windows.Forms.Label
    Friend WithEvents ScheduledFileNameLabel As System.Windows.Forms.Label
    Friend WithEvents ZoomInButton As System.Windows.Forms.Button
    Friend WithEvents ZoomOutButton As System.Windows.Forms.Button
    Friend WithEvents NumberLabel As System.Windows.Forms.Label
    Friend WithEvents FilePictureBox As System.Windows.Forms.PictureBox
    Friend WithEvents FileOpenDialog As System.Windows.Forms.OpenFileDialog
    Friend WithEvents SearchButton As System.Windows.Forms.Button
    Friend WithEvents PrepareSearchButton As System.Windows.Forms.Button
    Friend WithEvents SearchStatusLabel As System.Windows.Forms.Label
    Friend WithEvents PollTimer As System.Windows.Forms.Timer
    Friend WithEvents ResultTextBox As System.Windows.Forms.TextBox
    Friend WithEvents CancelLabel As System.Windows.Forms.Label
    Friend WithEvents FolderPickDialog As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents LoadTrayButton As System.Windows.Forms.Button
    Friend WithEvents FileNameLabel As System.Windows.Forms.Label
    Friend WithEvents ConfirmLabel As System.Windows.Forms.Label
    Friend WithEvents TemporaryButton As System.Windows.Forms.Button
End Class

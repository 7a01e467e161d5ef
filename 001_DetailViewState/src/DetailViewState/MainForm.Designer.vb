Namespace DetailViewState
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
            Me.DetailsTextBox = New System.Windows.Forms.TextBox()
            Me.ImagePreview = New System.Windows.Forms.PictureBox()
            Me.CopyMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
            Me.CopyValueMenuItem = New System.Windows.Forms.ToolStripMenuItem()
            Me.CopyLineMenuItem = New System.Windows.Forms.ToolStripMenuItem()
            Me.CopySelectedRowsMenuItem = New System.Windows.Forms.ToolStripMenuItem()
            Me.CopyAllRowsMenuItem = New System.Windows.Forms.ToolStripMenuItem()
            Me.SaveAllMenuItem = New System.Windows.Forms.ToolStripMenuItem()
            Me.TopMostMenuItem = New System.Windows.Forms.ToolStripMenuItem()
            Me.CloseMenuItem = New System.Windows.Forms.ToolStripMenuItem()
            Me.LoadButton = New System.Windows.Forms.Button()
            Me.FileOpenDialog = New System.Windows.Forms.OpenFileDialog()
            Me.IconPreview = New System.Windows.Forms.PictureBox()
            Me.HintLabel = New System.Windows.Forms.Label()
            Me.PreviewScrollBar = New System.Windows.Forms.HScrollBar()
            Me.ShowLinkTargetCheck = New System.Windows.Forms.CheckBox()
            Me.StatusTimer = New System.Windows.Forms.Timer(Me.components)
            Me.FileNameLabel = New System.Windows.Forms.Label()
            Me.ExitTimer = New System.Windows.Forms.Timer(Me.components)
            Me.TopMostCheck = New System.Windows.Forms.CheckBox()
            Me.SaveTimer = New System.Windows.Forms.Timer(Me.components)
            Me.LoadFolderButton = New System.Windows.Forms.Button()
            Me.FolderOpenDialog = New System.Windows.Forms.FolderBrowserDialog()
            Me.ZoomButton = New System.Windows.Forms.Button()
            CType(Me.ImagePreview, System.ComponentModel.ISupportInitialize).BeginInit()
            Me.CopyMenu.SuspendLayout()
            CType(Me.IconPreview, System.ComponentModel.ISupportInitialize).BeginInit()
            Me.SuspendLayout()
            '
            'DetailsTextBox
            '
            Me.DetailsTextBox.Location = New System.Drawing.Point(632, 8)
            Me.DetailsTextBox.Multiline = True
            Me.DetailsTextBox.Name = "TextBox1"
            Me.DetailsTextBox.ScrollBars = System.Windows.Forms.ScrollBars.Both
            Me.DetailsTextBox.Size = New System.Drawing.Size(624, 240)
            Me.DetailsTextBox.TabIndex = 1
            Me.DetailsTextBox.Visible = False
            '
            'ImagePreview
            '
            Me.ImagePreview.BackColor = System.Drawing.Color.White
            Me.ImagePreview.ContextMenuStrip = Me.CopyMenu
            Me.ImagePreview.Location = New System.Drawing.Point(0, 64)
            Me.ImagePreview.Name = "PictureBox1"
            Me.ImagePreview.Size = New System.Drawing.Size(312, 208)
            Me.ImagePreview.TabIndex = 2
            Me.ImagePreview.TabStop = False
            '
            'CopyMenu
            '
            Me.CopyMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CopyValueMenuItem, Me.CopyLineMenuItem, Me.CopySelectedRowsMenuItem, Me.CopyAllRowsMenuItem, Me.SaveAllMenuItem, Me.TopMostMenuItem, Me.CloseMenuItem})
            Me.CopyMenu.Name = "ContextMenuStrip1"
            Me.CopyMenu.Size = New System.Drawing.Size(173, 158)
            '
            'CopyValueMenuItem
            '
            Me.CopyValueMenuItem.Name = "コピーToolStripMenuItem"
            Me.CopyValueMenuItem.Size = New System.Drawing.Size(172, 22)
            Me.CopyValueMenuItem.Text = "コピー"
            '
            'CopyLineMenuItem
            '
            Me.CopyLineMenuItem.Name = "行コピーToolStripMenuItem"
            Me.CopyLineMenuItem.Size = New System.Drawing.Size(172, 22)
            Me.CopyLineMenuItem.Text = "１行コピー"
            '
            'CopySelectedRowsMenuItem
            '
            Me.CopySelectedRowsMenuItem.Name = "選択行のみコピーToolStripMenuItem"
            Me.CopySelectedRowsMenuItem.Size = New System.Drawing.Size(172, 22)
            Me.CopySelectedRowsMenuItem.Text = "選択行のみコピー"
            '
            'CopyAllRowsMenuItem
            '
            Me.CopyAllRowsMenuItem.Name = "全行コピーToolStripMenuItem"
            Me.CopyAllRowsMenuItem.Size = New System.Drawing.Size(172, 22)
            Me.CopyAllRowsMenuItem.Text = "全行コピー"
            '
            'SaveAllMenuItem
            '
            Me.SaveAllMenuItem.Name = "全行保存ToolStripMenuItem"
            Me.SaveAllMenuItem.Size = New System.Drawing.Size(172, 22)
            Me.SaveAllMenuItem.Text = "全行テキスト保存"
            '
            'TopMostMenuItem
            '
            Me.TopMostMenuItem.CheckOnClick = True
            Me.TopMostMenuItem.Name = "最前面に表示ToolStripMenuItem"
            Me.TopMostMenuItem.Size = New System.Drawing.Size(172, 22)
            Me.TopMostMenuItem.Text = "最前面に表示"
            '
            'CloseMenuItem
            '
            Me.CloseMenuItem.Name = "閉じるToolStripMenuItem"
            Me.CloseMenuItem.Size = New System.Drawing.Size(172, 22)
            Me.CloseMenuItem.Text = "閉じる"
            '
            'LoadButton
            '
            Me.LoadButton.Location = New System.Drawing.Point(240, 0)
            Me.LoadButton.Name = "Button読み込み"
            Me.LoadButton.Size = New System.Drawing.Size(112, 32)
            Me.LoadButton.TabIndex = 3
            Me.LoadButton.Text = "読み込み"
            Me.LoadButton.UseVisualStyleBackColor = True
            Me.LoadButton.Visible = False
            '
            'FileOpenDialog
            '
            Me.FileOpenDialog.DereferenceLinks = False
            Me.FileOpenDialog.FileName = "OpenFileDialog1"
            '
            'IconPreview
            '
            Me.IconPreview.BackColor = System.Drawing.Color.Black
            Me.IconPreview.Location = New System.Drawing.Point(16, 16)
            Me.IconPreview.Name = "PictureBox2"
            Me.IconPreview.Size = New System.Drawing.Size(32, 32)
            Me.IconPreview.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
            Me.IconPreview.TabIndex = 4
            Me.IconPreview.TabStop = False
            '
            'HintLabel
            '
            Me.HintLabel.BackColor = System.Drawing.Color.White
            Me.HintLabel.Location = New System.Drawing.Point(8, 8)
            Me.HintLabel.Name = "Label1"
            Me.HintLabel.Size = New System.Drawing.Size(48, 48)
            Me.HintLabel.TabIndex = 5
            '
            'PreviewScrollBar
            '
            Me.PreviewScrollBar.Location = New System.Drawing.Point(0, 272)
            Me.PreviewScrollBar.Name = "HScrollBar1"
            Me.PreviewScrollBar.Size = New System.Drawing.Size(256, 24)
            Me.PreviewScrollBar.TabIndex = 6
            '
            'ShowLinkTargetCheck
            '
            Me.ShowLinkTargetCheck.AutoSize = True
            Me.ShowLinkTargetCheck.Location = New System.Drawing.Point(64, 32)
            Me.ShowLinkTargetCheck.Name = "CheckBoxリンク先を表示"
            Me.ShowLinkTargetCheck.Size = New System.Drawing.Size(93, 16)
            Me.ShowLinkTargetCheck.TabIndex = 7
            Me.ShowLinkTargetCheck.Text = "リンク先を表示"
            Me.ShowLinkTargetCheck.UseVisualStyleBackColor = True
            '
            'StatusTimer
            '
            Me.StatusTimer.Enabled = True
            Me.StatusTimer.Interval = 2000
            '
            'FileNameLabel
            '
            Me.FileNameLabel.AutoSize = True
            Me.FileNameLabel.Location = New System.Drawing.Point(64, 16)
            Me.FileNameLabel.Name = "Label2"
            Me.FileNameLabel.Size = New System.Drawing.Size(29, 12)
            Me.FileNameLabel.TabIndex = 8
            Me.FileNameLabel.Text = "****"
            '
            'ExitTimer
            '
            Me.ExitTimer.Interval = 3000
            '
            'TopMostCheck
            '
            Me.TopMostCheck.AutoSize = True
            Me.TopMostCheck.Location = New System.Drawing.Point(184, 32)
            Me.TopMostCheck.Name = "CheckBox最前面に表示"
            Me.TopMostCheck.Size = New System.Drawing.Size(93, 16)
            Me.TopMostCheck.TabIndex = 9
            Me.TopMostCheck.Text = "最前面に表示"
            Me.TopMostCheck.UseVisualStyleBackColor = True
            '
            'SaveTimer
            '
            Me.SaveTimer.Enabled = True
            Me.SaveTimer.Interval = 500
            '
            'LoadFolderButton
            '
            Me.LoadFolderButton.Location = New System.Drawing.Point(168, 0)
            Me.LoadFolderButton.Name = "ButtonFolda読み込み"
            Me.LoadFolderButton.Size = New System.Drawing.Size(72, 32)
            Me.LoadFolderButton.TabIndex = 10
            Me.LoadFolderButton.Text = "Folda" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "読み込み"
            Me.LoadFolderButton.UseVisualStyleBackColor = True
            Me.LoadFolderButton.Visible = False
            '
            'ZoomButton
            '
            Me.ZoomButton.Location = New System.Drawing.Point(264, 0)
            Me.ZoomButton.Name = "ButtonSize"
            Me.ZoomButton.Size = New System.Drawing.Size(48, 32)
            Me.ZoomButton.TabIndex = 11
            Me.ZoomButton.Text = "拡　縮"
            Me.ZoomButton.UseVisualStyleBackColor = True
            '
            'MainForm
            '
            Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
            Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
            Me.ClientSize = New System.Drawing.Size(313, 296)
            Me.Controls.Add(Me.PreviewScrollBar)
            Me.Controls.Add(Me.LoadFolderButton)
            Me.Controls.Add(Me.ZoomButton)
            Me.Controls.Add(Me.FileNameLabel)
            Me.Controls.Add(Me.ShowLinkTargetCheck)
            Me.Controls.Add(Me.IconPreview)
            Me.Controls.Add(Me.TopMostCheck)
            Me.Controls.Add(Me.DetailsTextBox)
            Me.Controls.Add(Me.ImagePreview)
            Me.Controls.Add(Me.HintLabel)
            Me.Controls.Add(Me.LoadButton)
            Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
            Me.MaximumSize = New System.Drawing.Size(800, 600)
            Me.MinimumSize = New System.Drawing.Size(300, 210)
            Me.Name = "FormProp"
            Me.Opacity = 0.01R
            Me.Text = "****V.7.8.10"
            Me.TopMost = True
            CType(Me.ImagePreview, System.ComponentModel.ISupportInitialize).EndInit()
            Me.CopyMenu.ResumeLayout(False)
            CType(Me.IconPreview, System.ComponentModel.ISupportInitialize).EndInit()
            Me.ResumeLayout(False)
            Me.PerformLayout()

        End Sub
        Friend WithEvents DetailsTextBox As System.Windows.Forms.TextBox
        Friend WithEvents ImagePreview As System.Windows.Forms.PictureBox
        Friend WithEvents LoadButton As System.Windows.Forms.Button
        Friend WithEvents FileOpenDialog As System.Windows.Forms.OpenFileDialog
        Friend WithEvents IconPreview As System.Windows.Forms.PictureBox
        Friend WithEvents HintLabel As System.Windows.Forms.Label
        Friend WithEvents PreviewScrollBar As System.Windows.Forms.HScrollBar
        Friend WithEvents ShowLinkTargetCheck As System.Windows.Forms.CheckBox
        Friend WithEvents StatusTimer As System.Windows.Forms.Timer
        Friend WithEvents FileNameLabel As System.Windows.Forms.Label
        Friend WithEvents ExitTimer As System.Windows.Forms.Timer
        Friend WithEvents CopyMenu As System.Windows.Forms.ContextMenuStrip
        Friend WithEvents CopyLineMenuItem As System.Windows.Forms.ToolStripMenuItem
        Friend WithEvents CopySelectedRowsMenuItem As System.Windows.Forms.ToolStripMenuItem
        Friend WithEvents CopyAllRowsMenuItem As System.Windows.Forms.ToolStripMenuItem
        Friend WithEvents CopyValueMenuItem As System.Windows.Forms.ToolStripMenuItem
        Friend WithEvents TopMostCheck As System.Windows.Forms.CheckBox
        Friend WithEvents TopMostMenuItem As System.Windows.Forms.ToolStripMenuItem
        Friend WithEvents CloseMenuItem As System.Windows.Forms.ToolStripMenuItem
        Friend WithEvents SaveTimer As System.Windows.Forms.Timer
        Friend WithEvents LoadFolderButton As System.Windows.Forms.Button
        Friend WithEvents FolderOpenDialog As System.Windows.Forms.FolderBrowserDialog
        Friend WithEvents ZoomButton As System.Windows.Forms.Button
        Friend WithEvents SaveAllMenuItem As System.Windows.Forms.ToolStripMenuItem

    End Class
End Namespace

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TrayForm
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
        Me.PreviewPictureBox = New System.Windows.Forms.PictureBox()
        Me.TrayMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ExeNameItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExeNameTextItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OptionBeforeItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OptionBeforeTextItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OptionAfterItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OptionAfterTextItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DropHintItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SummaryItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RunNowItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CloseButton = New System.Windows.Forms.Button()
        Me.TipPopup = New System.Windows.Forms.ToolTip(Me.components)
        CType(Me.PreviewPictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TrayMenu.SuspendLayout()
        Me.SuspendLayout()
        '
        'PreviewPictureBox
        '
        Me.PreviewPictureBox.ContextMenuStrip = Me.TrayMenu
        Me.PreviewPictureBox.Location = New System.Drawing.Point(0, 0)
        Me.PreviewPictureBox.Name = "PictureBox1"
        Me.PreviewPictureBox.Size = New System.Drawing.Size(128, 128)
        Me.PreviewPictureBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PreviewPictureBox.TabIndex = 0
        Me.PreviewPictureBox.TabStop = False
        Me.TipPopup.SetToolTip(Me.PreviewPictureBox, "ここにファイルをドラッグドロップすると" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "今のEXE、今のオプション、ドラッグドロップしたファイルの" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "組み合わせで、即実行できます")
        '
        'TrayMenu
        '
        Me.TrayMenu.Enabled = False
        Me.TrayMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ExeNameItem, Me.ExeNameTextItem, Me.OptionBeforeItem, Me.OptionBeforeTextItem, Me.OptionAfterItem, Me.OptionAfterTextItem, Me.DropHintItem, Me.SummaryItem, Me.RunNowItem})
        Me.TrayMenu.Name = "ContextMenuStrip1"
        Me.TrayMenu.Size = New System.Drawing.Size(341, 202)
        '
        'ExeNameItem
        '
        Me.ExeNameItem.Enabled = False
        Me.ExeNameItem.Name = "実行ファイル名ToolStripMenuItem"
        Me.ExeNameItem.Size = New System.Drawing.Size(340, 22)
        Me.ExeNameItem.Text = "実行ファイル名"
        '
        'ExeNameTextItem
        '
        Me.ExeNameTextItem.Enabled = False
        Me.ExeNameTextItem.Name = "実行ファイル名StringToolStripMenuItem"
        Me.ExeNameTextItem.Size = New System.Drawing.Size(340, 22)
        Me.ExeNameTextItem.Text = "実行ファイル名String"
        '
        'OptionBeforeItem
        '
        Me.OptionBeforeItem.Enabled = False
        Me.OptionBeforeItem.Name = "オプション前ToolStripMenuItem"
        Me.OptionBeforeItem.Size = New System.Drawing.Size(340, 22)
        Me.OptionBeforeItem.Text = "オプション前"
        '
        'OptionBeforeTextItem
        '
        Me.OptionBeforeTextItem.Enabled = False
        Me.OptionBeforeTextItem.Name = "オプション前StringToolStripMenuItem"
        Me.OptionBeforeTextItem.Size = New System.Drawing.Size(340, 22)
        Me.OptionBeforeTextItem.Text = "オプション前String"
        '
        'OptionAfterItem
        '
        Me.OptionAfterItem.Enabled = False
        Me.OptionAfterItem.Name = "オプション後ToolStripMenuItem"
        Me.OptionAfterItem.Size = New System.Drawing.Size(340, 22)
        Me.OptionAfterItem.Text = "オプション後"
        '
        'OptionAfterTextItem
        '
        Me.OptionAfterTextItem.Enabled = False
        Me.OptionAfterTextItem.Name = "オプション後StringToolStripMenuItem"
        Me.OptionAfterTextItem.Size = New System.Drawing.Size(340, 22)
        Me.OptionAfterTextItem.Text = "オプション後String"
        '
        'DropHintItem
        '
        Me.DropHintItem.Enabled = False
        Me.DropHintItem.Name = "このトレイにファイルをドラッグドロップするとToolStripMenuItem"
        Me.DropHintItem.Size = New System.Drawing.Size(340, 22)
        Me.DropHintItem.Text = "このトレイにファイルをドラッグドロップすると"
        '
        'SummaryItem
        '
        Me.SummaryItem.Enabled = False
        Me.SummaryItem.Name = "以上の設定でEXE実行ファイルが実行されますToolStripMenuItem"
        Me.SummaryItem.Size = New System.Drawing.Size(340, 22)
        Me.SummaryItem.Text = "以上の設定にファイルを加えた組み合わせで"
        '
        'RunNowItem
        '
        Me.RunNowItem.Enabled = False
        Me.RunNowItem.Name = "EXEが即実行されますToolStripMenuItem"
        Me.RunNowItem.Size = New System.Drawing.Size(340, 22)
        Me.RunNowItem.Text = "EXEが即実行されます"
        '
        'CloseButton
        '
        Me.CloseButton.BackColor = System.Drawing.Color.Red
        Me.CloseButton.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.CloseButton.ForeColor = System.Drawing.Color.Yellow
        Me.CloseButton.Location = New System.Drawing.Point(96, 0)
        Me.CloseButton.Name = "ButtonClose"
        Me.CloseButton.Size = New System.Drawing.Size(32, 32)
        Me.CloseButton.TabIndex = 1
        Me.CloseButton.Text = "×"
        Me.CloseButton.UseVisualStyleBackColor = False
        '
        'TrayForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(128, 128)
        Me.Controls.Add(Me.CloseButton)
        Me.Controls.Add(Me.PreviewPictureBox)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Formトレイ_実行用"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "トレイ"
        Me.TopMost = True
        CType(Me.PreviewPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TrayMenu.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents PreviewPictureBox As System.Windows.Forms.PictureBox
    Friend WithEvents CloseButton As System.Windows.Forms.Button
    Friend WithEvents TipPopup As System.Windows.Forms.ToolTip
    Friend WithEvents TrayMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ExeNameItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExeNameTextItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OptionBeforeItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OptionBeforeTextItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OptionAfterItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OptionAfterTextItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DropHintItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SummaryItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RunNowItem As System.Windows.Forms.ToolStripMenuItem
End Class

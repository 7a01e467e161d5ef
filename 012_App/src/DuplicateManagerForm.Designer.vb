<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DuplicateManagerForm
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

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.InfoTextBox = New System.Windows.Forms.TextBox()
        Me.ThumbnailBox = New System.Windows.Forms.PictureBox()
        Me.ExeComboBox = New System.Windows.Forms.ComboBox()
        Me.ListPanel = New System.Windows.Forms.Panel()
        Me.SelectionLabel = New System.Windows.Forms.Label()
        Me.ConfirmButton = New System.Windows.Forms.Button()
        CType(Me.ThumbnailBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ListPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'InfoTextBox
        '
        Me.InfoTextBox.Location = New System.Drawing.Point(8, 352)
        Me.InfoTextBox.Multiline = True
        Me.InfoTextBox.Name = "TextBox1"
        Me.InfoTextBox.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.InfoTextBox.Size = New System.Drawing.Size(648, 80)
        Me.InfoTextBox.TabIndex = 0
        '
        'ThumbnailBox
        '
        Me.ThumbnailBox.Location = New System.Drawing.Point(0, 8)
        Me.ThumbnailBox.Name = "PictureBoxダブり情報"
        Me.ThumbnailBox.Size = New System.Drawing.Size(928, 216)
        Me.ThumbnailBox.TabIndex = 1
        Me.ThumbnailBox.TabStop = False
        '
        'ExeComboBox
        '
        Me.ExeComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ExeComboBox.Font = New System.Drawing.Font("MS UI Gothic", 15.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ExeComboBox.FormattingEnabled = True
        Me.ExeComboBox.Location = New System.Drawing.Point(8, 8)
        Me.ExeComboBox.Name = "ComboBoxExe"
        Me.ExeComboBox.Size = New System.Drawing.Size(256, 28)
        Me.ExeComboBox.TabIndex = 2
        '
        'ListPanel
        '
        Me.ListPanel.AutoScroll = True
        Me.ListPanel.Controls.Add(Me.ThumbnailBox)
        Me.ListPanel.Location = New System.Drawing.Point(8, 48)
        Me.ListPanel.Name = "Panel1"
        Me.ListPanel.Size = New System.Drawing.Size(720, 296)
        Me.ListPanel.TabIndex = 3
        '
        'SelectionLabel
        '
        Me.SelectionLabel.Font = New System.Drawing.Font("MS UI Gothic", 15.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.SelectionLabel.Location = New System.Drawing.Point(431, 8)
        Me.SelectionLabel.Name = "Label選択"
        Me.SelectionLabel.Size = New System.Drawing.Size(216, 32)
        Me.SelectionLabel.TabIndex = 4
        Me.SelectionLabel.Text = "Label1"
        Me.SelectionLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ConfirmButton
        '
        Me.ConfirmButton.Font = New System.Drawing.Font("MS UI Gothic", 15.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ConfirmButton.Location = New System.Drawing.Point(280, 8)
        Me.ConfirmButton.Name = "Button決定"
        Me.ConfirmButton.Size = New System.Drawing.Size(128, 32)
        Me.ConfirmButton.TabIndex = 5
        Me.ConfirmButton.Text = "削除決定"
        Me.ConfirmButton.UseVisualStyleBackColor = True
        '
        'DuplicateManagerForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(734, 353)
        Me.Controls.Add(Me.ConfirmButton)
        Me.Controls.Add(Me.SelectionLabel)
        Me.Controls.Add(Me.ListPanel)
        Me.Controls.Add(Me.ExeComboBox)
        Me.Controls.Add(Me.InfoTextBox)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Formダブり管理"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "ダブり管理"
        CType(Me.ThumbnailBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ListPanel.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents InfoTextBox As System.Windows.Forms.TextBox
    Friend WithEvents ThumbnailBox As System.Windows.Forms.PictureBox
    Friend WithEvents ExeComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents ListPanel As System.Windows.Forms.Panel
    Friend WithEvents SelectionLabel As System.Windows.Forms.Label
    Friend WithEvents ConfirmButton As System.Windows.Forms.Button
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ExeSettingsForm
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
        Me.ExtensionTextBox = New System.Windows.Forms.TextBox()
        Me.TypeComboBox = New System.Windows.Forms.ComboBox()
        Me.AvailableFilesLabel = New System.Windows.Forms.Label()
        Me.HiddenLabel = New System.Windows.Forms.Label()
        Me.IconPictureBox = New System.Windows.Forms.PictureBox()
        Me.ExeFileNameLabel = New System.Windows.Forms.Label()
        Me.SecondsNumeric = New System.Windows.Forms.NumericUpDown()
        Me.TimeHintLabel = New System.Windows.Forms.Label()
        Me.SecondsHintLabel = New System.Windows.Forms.Label()
        CType(Me.IconPictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SecondsNumeric, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ExtensionTextBox
        '
        Me.ExtensionTextBox.Location = New System.Drawing.Point(16, 152)
        Me.ExtensionTextBox.Multiline = True
        Me.ExtensionTextBox.Name = "TextBox拡張子一覧"
        Me.ExtensionTextBox.Size = New System.Drawing.Size(336, 112)
        Me.ExtensionTextBox.TabIndex = 27
        '
        'TypeComboBox
        '
        Me.TypeComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.TypeComboBox.Font = New System.Drawing.Font("MS UI Gothic", 14.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.TypeComboBox.FormattingEnabled = True
        Me.TypeComboBox.Items.AddRange(New Object() {"Viewer", "短時音楽", "短時動画", "一般画像", "一般音楽", "一般動画", "フォルダ", "URL", "不定", "なし"})
        Me.TypeComboBox.Location = New System.Drawing.Point(168, 112)
        Me.TypeComboBox.Name = "ComboBox拡張子種類"
        Me.TypeComboBox.Size = New System.Drawing.Size(184, 27)
        Me.TypeComboBox.TabIndex = 26
        '
        'AvailableFilesLabel
        '
        Me.AvailableFilesLabel.BackColor = System.Drawing.Color.White
        Me.AvailableFilesLabel.Font = New System.Drawing.Font("MS UI Gothic", 15.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.AvailableFilesLabel.Location = New System.Drawing.Point(16, 112)
        Me.AvailableFilesLabel.Name = "Label18"
        Me.AvailableFilesLabel.Size = New System.Drawing.Size(160, 24)
        Me.AvailableFilesLabel.TabIndex = 28
        Me.AvailableFilesLabel.Text = "使用可能ファイル"
        Me.AvailableFilesLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'HiddenLabel
        '
        Me.HiddenLabel.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.HiddenLabel.Location = New System.Drawing.Point(280, 112)
        Me.HiddenLabel.Name = "Label1"
        Me.HiddenLabel.Size = New System.Drawing.Size(48, 40)
        Me.HiddenLabel.TabIndex = 29
        Me.HiddenLabel.Text = "Label1"
        Me.HiddenLabel.Visible = False
        '
        'IconPictureBox
        '
        Me.IconPictureBox.Location = New System.Drawing.Point(16, 24)
        Me.IconPictureBox.Name = "PictureBoxEXEicon"
        Me.IconPictureBox.Size = New System.Drawing.Size(32, 32)
        Me.IconPictureBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.IconPictureBox.TabIndex = 30
        Me.IconPictureBox.TabStop = False
        '
        'ExeFileNameLabel
        '
        Me.ExeFileNameLabel.BackColor = System.Drawing.Color.White
        Me.ExeFileNameLabel.Font = New System.Drawing.Font("MS UI Gothic", 15.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ExeFileNameLabel.Location = New System.Drawing.Point(64, 24)
        Me.ExeFileNameLabel.Name = "LabelEXEファイル名"
        Me.ExeFileNameLabel.Size = New System.Drawing.Size(288, 32)
        Me.ExeFileNameLabel.TabIndex = 31
        Me.ExeFileNameLabel.Text = "EXEファイル"
        Me.ExeFileNameLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'SecondsNumeric
        '
        Me.SecondsNumeric.Font = New System.Drawing.Font("MS UI Gothic", 15.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.SecondsNumeric.Location = New System.Drawing.Point(224, 72)
        Me.SecondsNumeric.Name = "NumericUpDown数秒前"
        Me.SecondsNumeric.Size = New System.Drawing.Size(48, 27)
        Me.SecondsNumeric.TabIndex = 32
        Me.SecondsNumeric.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.SecondsNumeric.Value = New Decimal(New Integer() {20, 0, 0, 0})
        '
        'TimeHintLabel
        '
        Me.TimeHintLabel.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.TimeHintLabel.Location = New System.Drawing.Point(16, 72)
        Me.TimeHintLabel.Name = "Label2"
        Me.TimeHintLabel.Size = New System.Drawing.Size(232, 24)
        Me.TimeHintLabel.TabIndex = 33
        Me.TimeHintLabel.Text = "このEXEを使う時は予定時刻の"
        Me.TimeHintLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'SecondsHintLabel
        '
        Me.SecondsHintLabel.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.SecondsHintLabel.Location = New System.Drawing.Point(280, 72)
        Me.SecondsHintLabel.Name = "Label3"
        Me.SecondsHintLabel.Size = New System.Drawing.Size(96, 24)
        Me.SecondsHintLabel.TabIndex = 34
        Me.SecondsHintLabel.Text = "秒前に実行"
        Me.SecondsHintLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ExeSettingsForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(379, 326)
        Me.Controls.Add(Me.SecondsNumeric)
        Me.Controls.Add(Me.SecondsHintLabel)
        Me.Controls.Add(Me.TimeHintLabel)
        Me.Controls.Add(Me.ExeFileNameLabel)
        Me.Controls.Add(Me.IconPictureBox)
        Me.Controls.Add(Me.TypeComboBox)
        Me.Controls.Add(Me.HiddenLabel)
        Me.Controls.Add(Me.ExtensionTextBox)
        Me.Controls.Add(Me.AvailableFilesLabel)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Form_File_Exe設定"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "EXEと使用可能ファイル拡張子の設定"
        Me.TopMost = True
        CType(Me.IconPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SecondsNumeric, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ExtensionTextBox As System.Windows.Forms.TextBox
    Friend WithEvents TypeComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents AvailableFilesLabel As System.Windows.Forms.Label
    Friend WithEvents HiddenLabel As System.Windows.Forms.Label
    Friend WithEvents IconPictureBox As System.Windows.Forms.PictureBox
    Friend WithEvents ExeFileNameLabel As System.Windows.Forms.Label
    Friend WithEvents SecondsNumeric As System.Windows.Forms.NumericUpDown
    Friend WithEvents TimeHintLabel As System.Windows.Forms.Label
    Friend WithEvents SecondsHintLabel As System.Windows.Forms.Label
End Class

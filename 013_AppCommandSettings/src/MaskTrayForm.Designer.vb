<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MaskTrayForm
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
        Me.MaskPictureBox = New System.Windows.Forms.PictureBox()
        Me.CloseButton = New System.Windows.Forms.Button()
        Me.InitialStateButton = New System.Windows.Forms.Button()
        CType(Me.MaskPictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PictureBox1
        '
        Me.MaskPictureBox.Location = New System.Drawing.Point(0, 0)
        Me.MaskPictureBox.Name = "PictureBox1"
        Me.MaskPictureBox.Size = New System.Drawing.Size(348, 128)
        Me.MaskPictureBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.MaskPictureBox.TabIndex = 0
        Me.MaskPictureBox.TabStop = False
        '
        'ButtonClose
        '
        Me.CloseButton.BackColor = System.Drawing.Color.Red
        Me.CloseButton.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.CloseButton.ForeColor = System.Drawing.Color.Yellow
        Me.CloseButton.Location = New System.Drawing.Point(316, 0)
        Me.CloseButton.Name = "ButtonClose"
        Me.CloseButton.Size = New System.Drawing.Size(32, 32)
        Me.CloseButton.TabIndex = 1
        Me.CloseButton.Text = "×"
        Me.CloseButton.UseVisualStyleBackColor = False
        '
        'Button初期状態
        '
        Me.InitialStateButton.BackColor = System.Drawing.Color.Green
        Me.InitialStateButton.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.InitialStateButton.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.InitialStateButton.Location = New System.Drawing.Point(316, 29)
        Me.InitialStateButton.Name = "Button初期状態"
        Me.InitialStateButton.Size = New System.Drawing.Size(32, 32)
        Me.InitialStateButton.TabIndex = 2
        Me.InitialStateButton.Text = "初"
        Me.InitialStateButton.UseVisualStyleBackColor = False
        '
        'FormMask用トレイ
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(348, 128)
        Me.Controls.Add(Me.InitialStateButton)
        Me.Controls.Add(Me.CloseButton)
        Me.Controls.Add(Me.MaskPictureBox)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormMask用トレイ"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "トレイ"
        Me.TopMost = True
        CType(Me.MaskPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents MaskPictureBox As System.Windows.Forms.PictureBox
    Friend WithEvents CloseButton As System.Windows.Forms.Button
    Friend WithEvents InitialStateButton As System.Windows.Forms.Button
End Class

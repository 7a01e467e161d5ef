<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class GifViewerForm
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
        Me.PreviewBox = New System.Windows.Forms.PictureBox()
        Me.SizeLabel = New System.Windows.Forms.Label()
        Me.FrameTimer = New System.Windows.Forms.Timer(Me.components)
        CType(Me.PreviewBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PreviewBox
        '
        Me.PreviewBox.Location = New System.Drawing.Point(0, 0)
        Me.PreviewBox.Name = "PictureBox1"
        Me.PreviewBox.Size = New System.Drawing.Size(224, 224)
        Me.PreviewBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PreviewBox.TabIndex = 0
        Me.PreviewBox.TabStop = False
        '
        'SizeLabel
        '
        Me.SizeLabel.AutoSize = True
        Me.SizeLabel.Location = New System.Drawing.Point(8, 232)
        Me.SizeLabel.Name = "LabelSize"
        Me.SizeLabel.Size = New System.Drawing.Size(39, 12)
        Me.SizeLabel.TabIndex = 1
        Me.SizeLabel.Text = "ー＊－"
        '
        'GifViewerForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(225, 248)
        Me.Controls.Add(Me.SizeLabel)
        Me.Controls.Add(Me.PreviewBox)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Form画像"
        Me.Opacity = 0.01R
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "Form画像"
        Me.TopMost = True
        CType(Me.PreviewBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents PreviewBox As System.Windows.Forms.PictureBox
    Friend WithEvents SizeLabel As System.Windows.Forms.Label
    Friend WithEvents FrameTimer As System.Windows.Forms.Timer
End Class

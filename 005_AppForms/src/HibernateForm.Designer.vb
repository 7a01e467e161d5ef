<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class HibernateForm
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
        Me.CountdownLabel = New System.Windows.Forms.Label()
        Me.CountdownTimer = New System.Windows.Forms.Timer(Me.components)
        Me.SuspendTextBox = New System.Windows.Forms.TextBox()
        Me.HintToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.SuspendLayout()
        '
        'CountdownLabel
        '
        Me.CountdownLabel.Font = New System.Drawing.Font("MS UI Gothic", 22.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.CountdownLabel.Location = New System.Drawing.Point(-8, 0)
        Me.CountdownLabel.Name = "Label1"
        Me.CountdownLabel.Size = New System.Drawing.Size(304, 56)
        Me.CountdownLabel.TabIndex = 0
        Me.CountdownLabel.Text = "あと　xx秒で休止"
        Me.CountdownLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.HintToolTip.SetToolTip(Me.CountdownLabel, "マウスカーソルを動かすと" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "休止をキャンセルできます")
        '
        'SuspendTextBox
        '
        Me.SuspendTextBox.Location = New System.Drawing.Point(16, 128)
        Me.SuspendTextBox.Multiline = True
        Me.SuspendTextBox.Name = "TextBox1"
        Me.SuspendTextBox.Size = New System.Drawing.Size(160, 32)
        Me.SuspendTextBox.TabIndex = 1
        Me.SuspendTextBox.Text = "休止"
        '
        'HibernateForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(281, 56)
        Me.Controls.Add(Me.SuspendTextBox)
        Me.Controls.Add(Me.CountdownLabel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Form1"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.TopMost = True
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents CountdownLabel As System.Windows.Forms.Label
    Friend WithEvents CountdownTimer As System.Windows.Forms.Timer
    Friend WithEvents SuspendTextBox As System.Windows.Forms.TextBox
    Friend WithEvents HintToolTip As System.Windows.Forms.ToolTip

End Class

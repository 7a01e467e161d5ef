<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
  Partial Class CpuMeterForm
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
        Me.components = New System.ComponentModel.Container
        Me.DragHandle = New System.Windows.Forms.PictureBox
        Me.PositionHint = New System.Windows.Forms.ToolTip(Me.components)
        CType(Me.DragHandle, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PictureBox1
        '
        Me.DragHandle.Location = New System.Drawing.Point(0, 0)
        Me.DragHandle.Name = "PictureBox1"
        Me.DragHandle.Size = New System.Drawing.Size(96, 96)
        Me.DragHandle.TabIndex = 0
        Me.DragHandle.TabStop = False
        Me.PositionHint.SetToolTip(Me.DragHandle, "ドラッグしてCPU表示の位置を変更できます" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "位置が決まったらダブルクリックで固定できます")
        '
        'Form移動
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(109, 110)
        Me.ControlBox = False
        Me.Controls.Add(Me.DragHandle)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Form移動"
        Me.Opacity = 0.3
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "移動"
        Me.TopMost = True
        Me.TransparencyKey = System.Drawing.Color.White
        CType(Me.DragHandle, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents DragHandle As System.Windows.Forms.PictureBox
    Friend WithEvents PositionHint As System.Windows.Forms.ToolTip
End Class

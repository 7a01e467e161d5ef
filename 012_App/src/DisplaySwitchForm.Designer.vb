<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DisplaySwitchForm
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
        Me.HintLabel = New System.Windows.Forms.Label()
        Me.TopLeftCheckBox = New System.Windows.Forms.CheckBox()
        Me.BottomLeftCheckBox = New System.Windows.Forms.CheckBox()
        Me.BottomRightCheckBox = New System.Windows.Forms.CheckBox()
        Me.TopRightCheckBox = New System.Windows.Forms.CheckBox()
        Me.SuspendLayout()
        '
        'HintLabel
        '
        Me.HintLabel.AutoSize = True
        Me.HintLabel.Font = New System.Drawing.Font("MS UI Gothic", 15.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.HintLabel.Location = New System.Drawing.Point(12, 9)
        Me.HintLabel.Name = "Label1"
        Me.HintLabel.Size = New System.Drawing.Size(206, 60)
        Me.HintLabel.TabIndex = 0
        Me.HintLabel.Text = "設定画面最小化時に" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "ﾒﾆｭｰ画面表示スイッチを" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "デスクトップ角に表示する"
        '
        'TopLeftCheckBox
        '
        Me.TopLeftCheckBox.AutoSize = True
        Me.TopLeftCheckBox.Font = New System.Drawing.Font("MS UI Gothic", 20.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.TopLeftCheckBox.Location = New System.Drawing.Point(16, 80)
        Me.TopLeftCheckBox.Name = "CheckBox左上"
        Me.TopLeftCheckBox.Size = New System.Drawing.Size(85, 31)
        Me.TopLeftCheckBox.TabIndex = 1
        Me.TopLeftCheckBox.Text = "左上"
        Me.TopLeftCheckBox.UseVisualStyleBackColor = True
        '
        'BottomLeftCheckBox
        '
        Me.BottomLeftCheckBox.AutoSize = True
        Me.BottomLeftCheckBox.Font = New System.Drawing.Font("MS UI Gothic", 20.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.BottomLeftCheckBox.Location = New System.Drawing.Point(16, 117)
        Me.BottomLeftCheckBox.Name = "CheckBox左下"
        Me.BottomLeftCheckBox.Size = New System.Drawing.Size(85, 31)
        Me.BottomLeftCheckBox.TabIndex = 2
        Me.BottomLeftCheckBox.Text = "左下"
        Me.BottomLeftCheckBox.UseVisualStyleBackColor = True
        '
        'BottomRightCheckBox
        '
        Me.BottomRightCheckBox.AutoSize = True
        Me.BottomRightCheckBox.Font = New System.Drawing.Font("MS UI Gothic", 20.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.BottomRightCheckBox.Location = New System.Drawing.Point(133, 117)
        Me.BottomRightCheckBox.Name = "CheckBox右下"
        Me.BottomRightCheckBox.Size = New System.Drawing.Size(85, 31)
        Me.BottomRightCheckBox.TabIndex = 3
        Me.BottomRightCheckBox.Text = "右下"
        Me.BottomRightCheckBox.UseVisualStyleBackColor = True
        '
        'TopRightCheckBox
        '
        Me.TopRightCheckBox.AutoSize = True
        Me.TopRightCheckBox.Font = New System.Drawing.Font("MS UI Gothic", 20.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.TopRightCheckBox.Location = New System.Drawing.Point(133, 80)
        Me.TopRightCheckBox.Name = "CheckBox右上"
        Me.TopRightCheckBox.Size = New System.Drawing.Size(85, 31)
        Me.TopRightCheckBox.TabIndex = 4
        Me.TopRightCheckBox.Text = "右上"
        Me.TopRightCheckBox.UseVisualStyleBackColor = True
        '
        'Form表示スイッチ
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(235, 153)
        Me.Controls.Add(Me.TopRightCheckBox)
        Me.Controls.Add(Me.BottomRightCheckBox)
        Me.Controls.Add(Me.BottomLeftCheckBox)
        Me.Controls.Add(Me.TopLeftCheckBox)
        Me.Controls.Add(Me.HintLabel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Form表示スイッチ"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "表示スイッチ"
        Me.TopMost = True
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents HintLabel As System.Windows.Forms.Label
    Friend WithEvents TopLeftCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents BottomLeftCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents BottomRightCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents TopRightCheckBox As System.Windows.Forms.CheckBox
End Class

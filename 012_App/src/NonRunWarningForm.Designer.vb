<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class NonRunWarningForm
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
        Me.WarningLabel = New System.Windows.Forms.Label()
        Me.NoRunButton = New System.Windows.Forms.Button()
        Me.RunButton = New System.Windows.Forms.Button()
        Me.AutoCloseTimer = New System.Windows.Forms.Timer(Me.components)
        Me.SuspendLayout()
        '
        'WarningLabel
        '
        Me.WarningLabel.AutoSize = True
        Me.WarningLabel.Font = New System.Drawing.Font("MS UI Gothic", 20.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.WarningLabel.Location = New System.Drawing.Point(16, 16)
        Me.WarningLabel.Name = "Label1"
        Me.WarningLabel.Size = New System.Drawing.Size(427, 108)
        Me.WarningLabel.TabIndex = 0
        Me.WarningLabel.Text = "設定が「時間がきても実行しない状態」" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "になっています" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "「実行する状態」にするには" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "下のボタンをクリックし" & _
            "て下さい"
        '
        'NoRunButton
        '
        Me.NoRunButton.Font = New System.Drawing.Font("MS UI Gothic", 15.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.NoRunButton.Location = New System.Drawing.Point(24, 144)
        Me.NoRunButton.Name = "Button実行しない"
        Me.NoRunButton.Size = New System.Drawing.Size(192, 56)
        Me.NoRunButton.TabIndex = 1
        Me.NoRunButton.Text = "このまま""実行しない"""
        Me.NoRunButton.UseVisualStyleBackColor = True
        '
        'RunButton
        '
        Me.RunButton.Font = New System.Drawing.Font("MS UI Gothic", 15.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.RunButton.Location = New System.Drawing.Point(240, 144)
        Me.RunButton.Name = "Button実行する"
        Me.RunButton.Size = New System.Drawing.Size(192, 56)
        Me.RunButton.TabIndex = 2
        Me.RunButton.Text = """実行する""に変更"
        Me.RunButton.UseVisualStyleBackColor = True
        '
        'AutoCloseTimer
        '
        Me.AutoCloseTimer.Enabled = True
        Me.AutoCloseTimer.Interval = 10000
        '
        'Form非実行警告
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(458, 216)
        Me.Controls.Add(Me.RunButton)
        Me.Controls.Add(Me.NoRunButton)
        Me.Controls.Add(Me.WarningLabel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Form非実行警告"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "実行警告"
        Me.TopMost = True
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents WarningLabel As System.Windows.Forms.Label
    Friend WithEvents NoRunButton As System.Windows.Forms.Button
    Friend WithEvents RunButton As System.Windows.Forms.Button
    Friend WithEvents AutoCloseTimer As System.Windows.Forms.Timer
End Class

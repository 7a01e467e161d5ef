Option Strict On
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class StartupWaitForm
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
        Me.SettingsLabel = New System.Windows.Forms.Label()
        Me.WaitLabel = New System.Windows.Forms.Label()
        Me.RefreshTimer = New System.Windows.Forms.Timer(Me.components)
        Me.SuspendLayout()
        '
        'SettingsLabel
        '
        Me.SettingsLabel.Font = New System.Drawing.Font("MS UI Gothic", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.SettingsLabel.Location = New System.Drawing.Point(12, 4)
        Me.SettingsLabel.Name = "Label1"
        Me.SettingsLabel.Size = New System.Drawing.Size(146, 20)
        Me.SettingsLabel.TabIndex = 0
        Me.SettingsLabel.Text = "設定読込中"
        Me.SettingsLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'WaitLabel
        '
        Me.WaitLabel.Font = New System.Drawing.Font("MS UI Gothic", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.WaitLabel.Location = New System.Drawing.Point(12, 24)
        Me.WaitLabel.Name = "Label2"
        Me.WaitLabel.Size = New System.Drawing.Size(146, 14)
        Me.WaitLabel.TabIndex = 1
        Me.WaitLabel.Text = "しばらくお待ち下さい"
        Me.WaitLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'RefreshTimer
        '
        Me.RefreshTimer.Enabled = True
        '
        'Form待つ
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(170, 43)
        Me.ControlBox = False
        Me.Controls.Add(Me.WaitLabel)
        Me.Controls.Add(Me.SettingsLabel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Form待つ"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "起動時刻管理"
        Me.TopMost = True
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents SettingsLabel As System.Windows.Forms.Label
    Friend WithEvents WaitLabel As System.Windows.Forms.Label
    Friend WithEvents RefreshTimer As System.Windows.Forms.Timer
End Class

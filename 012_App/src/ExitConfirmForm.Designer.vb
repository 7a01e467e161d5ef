<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ExitConfirmForm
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
        components = New System.ComponentModel.Container()
        MessageLabel = New System.Windows.Forms.Label()
        ExitButton = New System.Windows.Forms.Button()
        ContinueButton = New System.Windows.Forms.Button()
        IdleTimer = New System.Windows.Forms.Timer(components)
        SuspendButton = New System.Windows.Forms.Button()
        ButtonToolTip = New System.Windows.Forms.ToolTip(components)
        SuspendLayout()
        ' 
        ' MessageLabel
        ' 
        MessageLabel.Font = New System.Drawing.Font("MS UI Gothic", 15F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CByte(128))
        MessageLabel.Location = New System.Drawing.Point(12, 9)
        MessageLabel.Name = "Label1"
        MessageLabel.Size = New System.Drawing.Size(420, 30)
        MessageLabel.TabIndex = 0
        MessageLabel.Text = "起動時刻管理を終了しますか"
        ' 
        ' ExitButton
        ' 
        ExitButton.Font = New System.Drawing.Font("MS UI Gothic", 15F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CByte(128))
        ExitButton.Location = New System.Drawing.Point(208, 48)
        ExitButton.Name = "Button終了"
        ExitButton.Size = New System.Drawing.Size(80, 40)
        ExitButton.TabIndex = 1
        ExitButton.Text = "終了"
        ButtonToolTip.SetToolTip(ExitButton, "プログラムの実行を終了します")
        ExitButton.UseVisualStyleBackColor = True
        ' 
        ' ContinueButton
        ' 
        ContinueButton.Font = New System.Drawing.Font("MS UI Gothic", 15F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CByte(128))
        ContinueButton.Location = New System.Drawing.Point(16, 48)
        ContinueButton.Name = "Button継続"
        ContinueButton.Size = New System.Drawing.Size(80, 40)
        ContinueButton.TabIndex = 2
        ContinueButton.Text = "継続"
        ButtonToolTip.SetToolTip(ContinueButton, "プログラム実行を普通に継続します" & vbCrLf & "機能停止時は実行を再開します")
        ContinueButton.UseVisualStyleBackColor = True
        ' 
        ' IdleTimer
        ' 
        IdleTimer.Enabled = True
        IdleTimer.Interval = 7000
        ' 
        ' SuspendButton
        ' 
        SuspendButton.Font = New System.Drawing.Font("MS UI Gothic", 10F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CByte(128))
        SuspendButton.Location = New System.Drawing.Point(112, 48)
        SuspendButton.Name = "Button機能停止"
        SuspendButton.Size = New System.Drawing.Size(80, 40)
        SuspendButton.TabIndex = 3
        SuspendButton.Text = "機能停止"
        ButtonToolTip.SetToolTip(SuspendButton, "プログラム自体は終わらずに起動したまま" & vbCrLf & "起動時刻管理の実行のみスリープ状態にします" & vbCrLf & "実行している他のソフトには影響を与えません" & vbCrLf & "BlueLayディスクを作る時などにスリープ状態に" &
        "して使います" & vbCrLf & "「継続」ボタンで実行を再開できます")
        SuspendButton.UseVisualStyleBackColor = True
        ' 
        ' ButtonToolTip
        ' 
        ButtonToolTip.AutoPopDelay = 20000
        ButtonToolTip.InitialDelay = 1000
        ButtonToolTip.ReshowDelay = 100
        ' 
        ' Form終了
        ' 
        AutoScaleDimensions = New System.Drawing.SizeF(6F, 12F)
        AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        ClientSize = New System.Drawing.Size(304, 107)
        ControlBox = False
        Controls.Add(SuspendButton)
        Controls.Add(ContinueButton)
        Controls.Add(ExitButton)
        Controls.Add(MessageLabel)
        Name = "Form終了"
        ShowInTaskbar = False
        StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        TopMost = True
        ResumeLayout(False)
    End Sub
    Friend WithEvents MessageLabel As System.Windows.Forms.Label
    Friend WithEvents ExitButton As System.Windows.Forms.Button
    Friend WithEvents ContinueButton As System.Windows.Forms.Button
    Friend WithEvents IdleTimer As System.Windows.Forms.Timer
    Friend WithEvents SuspendButton As System.Windows.Forms.Button
    Friend WithEvents ButtonToolTip As System.Windows.Forms.ToolTip
End Class

Namespace Startup
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MainForm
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
        Me.ExitButton = New System.Windows.Forms.Button()
        Me.StartStopButton = New System.Windows.Forms.Button()
        Me.SoundCheckBox = New System.Windows.Forms.CheckBox()
        Me.VolumeTrackBar = New System.Windows.Forms.TrackBar()
        Me.BalanceTrackBar = New System.Windows.Forms.TrackBar()
        Me.ExitTimer = New System.Windows.Forms.Timer(Me.components)
        CType(Me.VolumeTrackBar, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.BalanceTrackBar, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ExitButton
        '
        Me.ExitButton.Location = New System.Drawing.Point(168, 8)
        Me.ExitButton.Name = "Button終了"
        Me.ExitButton.Size = New System.Drawing.Size(80, 48)
        Me.ExitButton.TabIndex = 0
        Me.ExitButton.Text = "終了"
        Me.ExitButton.UseVisualStyleBackColor = True
        '
        'StartStopButton
        '
        Me.StartStopButton.Location = New System.Drawing.Point(8, 8)
        Me.StartStopButton.Name = "ButtonStartStop"
        Me.StartStopButton.Size = New System.Drawing.Size(64, 40)
        Me.StartStopButton.TabIndex = 1
        Me.StartStopButton.Text = "停止"
        Me.StartStopButton.UseVisualStyleBackColor = True
        '
        'SoundCheckBox
        '
        Me.SoundCheckBox.AutoSize = True
        Me.SoundCheckBox.Location = New System.Drawing.Point(16, 56)
        Me.SoundCheckBox.Name = "CheckBox音声"
        Me.SoundCheckBox.Size = New System.Drawing.Size(48, 16)
        Me.SoundCheckBox.TabIndex = 2
        Me.SoundCheckBox.Text = "音声"
        Me.SoundCheckBox.UseVisualStyleBackColor = True
        '
        'VolumeTrackBar
        '
        Me.VolumeTrackBar.AutoSize = False
        Me.VolumeTrackBar.LargeChange = 10
        Me.VolumeTrackBar.Location = New System.Drawing.Point(16, 80)
        Me.VolumeTrackBar.Maximum = 100
        Me.VolumeTrackBar.Name = "TrackBar音量"
        Me.VolumeTrackBar.Size = New System.Drawing.Size(88, 32)
        Me.VolumeTrackBar.TabIndex = 3
        Me.VolumeTrackBar.TickFrequency = 20
        Me.VolumeTrackBar.Value = 50
        '
        'BalanceTrackBar
        '
        Me.BalanceTrackBar.AutoSize = False
        Me.BalanceTrackBar.LargeChange = 10
        Me.BalanceTrackBar.Location = New System.Drawing.Point(16, 120)
        Me.BalanceTrackBar.Maximum = 100
        Me.BalanceTrackBar.Name = "TrackBarバランス"
        Me.BalanceTrackBar.Size = New System.Drawing.Size(88, 32)
        Me.BalanceTrackBar.TabIndex = 4
        Me.BalanceTrackBar.TickFrequency = 20
        Me.BalanceTrackBar.Value = 50
        '
        'ExitTimer
        '
        Me.ExitTimer.Interval = 3000
        '
        'MainForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(109, 0)
        Me.Controls.Add(Me.BalanceTrackBar)
        Me.Controls.Add(Me.VolumeTrackBar)
        Me.Controls.Add(Me.SoundCheckBox)
        Me.Controls.Add(Me.StartStopButton)
        Me.Controls.Add(Me.ExitButton)
        Me.Name = "Form設定"
        Me.Opacity = 0.01R
        Me.Text = "短時動画再生"
        Me.TopMost = True
        Me.WindowState = System.Windows.Forms.FormWindowState.Minimized
        CType(Me.VolumeTrackBar, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.BalanceTrackBar, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ExitButton As System.Windows.Forms.Button
    Friend WithEvents StartStopButton As System.Windows.Forms.Button
    Friend WithEvents SoundCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents VolumeTrackBar As System.Windows.Forms.TrackBar
    Friend WithEvents BalanceTrackBar As System.Windows.Forms.TrackBar
    Friend WithEvents ExitTimer As System.Windows.Forms.Timer
End Class
End Namespace

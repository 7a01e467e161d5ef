Namespace Startup
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class VideoPlayerForm
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライド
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

    'Windows フォーム デザイナーで必要です
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使って変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(VideoPlayerForm))
        Me.FileDialog = New System.Windows.Forms.OpenFileDialog()
        Me.ExitTimer = New System.Windows.Forms.Timer(Me.components)
        Me.PositionTimer = New System.Windows.Forms.Timer(Me.components)
        Me.PlayerMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.TimeLabel = New System.Windows.Forms.Label()
        Me.MediaPlayer = New AxWMPLib.AxWindowsMediaPlayer()
        CType(Me.MediaPlayer, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'FileDialog
        '
        Me.FileDialog.FileName = "OpenFileDialog1"
        '
        'ExitTimer
        '
        Me.ExitTimer.Interval = 3000
        '
        'PositionTimer
        '
        Me.PositionTimer.Interval = 2000
        '
        'PlayerMenu
        '
        Me.PlayerMenu.Name = "ContextMenuStrip1"
        Me.PlayerMenu.Size = New System.Drawing.Size(61, 4)
        '
        'TimeLabel
        '
        Me.TimeLabel.AutoSize = True
        Me.TimeLabel.BackColor = System.Drawing.Color.Transparent
        Me.TimeLabel.ForeColor = System.Drawing.Color.White
        Me.TimeLabel.Location = New System.Drawing.Point(8, 280)
        Me.TimeLabel.Name = "Label時分"
        Me.TimeLabel.Size = New System.Drawing.Size(38, 12)
        Me.TimeLabel.TabIndex = 5
        Me.TimeLabel.Text = "Label1"
        '
        'MediaPlayer
        '
        Me.MediaPlayer.ContextMenuStrip = Me.PlayerMenu
        Me.MediaPlayer.Enabled = True
        Me.MediaPlayer.Location = New System.Drawing.Point(0, 8)
        Me.MediaPlayer.Name = "AxWindowsMediaPlayer1"
        Me.MediaPlayer.OcxState = CType(resources.GetObject("AxWindowsMediaPlayer1.OcxState"), System.Windows.Forms.AxHost.State)
        Me.MediaPlayer.Padding = New System.Windows.Forms.Padding(0, 0, 50, 50)
        Me.MediaPlayer.Size = New System.Drawing.Size(400, 300)
        Me.MediaPlayer.TabIndex = 4
        '
        'VideoPlayerForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Black
        Me.BackgroundImage = Global.App.Resources.LocalizedResources.BlackBitmap
        Me.ClientSize = New System.Drawing.Size(400, 303)
        Me.Controls.Add(Me.TimeLabel)
        Me.Controls.Add(Me.MediaPlayer)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Location = New System.Drawing.Point(-500, -500)
        Me.Name = "FormVplayer半"
        Me.Opacity = 0.8R
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Form1"
        Me.TopMost = True
        CType(Me.MediaPlayer, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents MediaPlayer As AxWMPLib.AxWindowsMediaPlayer
    Friend WithEvents FileDialog As System.Windows.Forms.OpenFileDialog
    Friend WithEvents ExitTimer As System.Windows.Forms.Timer
    Friend WithEvents PositionTimer As System.Windows.Forms.Timer
    Friend WithEvents PlayerMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents TimeLabel As System.Windows.Forms.Label
End Class
End Namespace

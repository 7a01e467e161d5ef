<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ClockForm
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
        Me.ClockPictureBox = New System.Windows.Forms.PictureBox()
        Me.ClockContextMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.SetNowItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SetPlusOneMinuteItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SetPlusFiveItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CloseItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.HiddenLabelOne = New System.Windows.Forms.Label()
        Me.HiddenLabelTwo = New System.Windows.Forms.Label()
        Me.HiddenLabelThree = New System.Windows.Forms.Label()
        Me.ClockTimer = New System.Windows.Forms.Timer(Me.components)
        Me.MidnightToggleItem = New System.Windows.Forms.ToolStripMenuItem()
        CType(Me.ClockPictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ClockContextMenu.SuspendLayout()
        Me.SuspendLayout()
        '
        'ClockPictureBox
        '
        Me.ClockPictureBox.BackColor = System.Drawing.Color.White
        Me.ClockPictureBox.ContextMenuStrip = Me.ClockContextMenu
        Me.ClockPictureBox.Location = New System.Drawing.Point(0, 0)
        Me.ClockPictureBox.Name = "PictureBoxClock"
        Me.ClockPictureBox.Size = New System.Drawing.Size(300, 300)
        Me.ClockPictureBox.TabIndex = 0
        Me.ClockPictureBox.TabStop = False
        '
        'ClockContextMenu
        '
        Me.ClockContextMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SetNowItem, Me.SetPlusOneMinuteItem, Me.SetPlusFiveItem, Me.MidnightToggleItem, Me.CloseItem})
        Me.ClockContextMenu.Name = "ContextMenuStrip_Clock"
        Me.ClockContextMenu.Size = New System.Drawing.Size(296, 136)
        '
        'SetNowItem
        '
        Me.SetNowItem.Name = "現在時刻に設定ToolStripMenuItem"
        Me.SetNowItem.Size = New System.Drawing.Size(208, 22)
        Me.SetNowItem.Text = "現在時刻に設定"
        '
        'SetPlusOneMinuteItem
        '
        Me.SetPlusOneMinuteItem.Name = "現在時刻1分後に設定ToolStripMenuItem"
        Me.SetPlusOneMinuteItem.Size = New System.Drawing.Size(208, 22)
        Me.SetPlusOneMinuteItem.Text = "現在時刻＋１分後に設定"
        '
        'SetPlusFiveItem
        '
        Me.SetPlusFiveItem.Name = "現在時刻５分後に設定ToolStripMenuItem"
        Me.SetPlusFiveItem.Size = New System.Drawing.Size(208, 22)
        Me.SetPlusFiveItem.Text = "現在時刻＋５分後に設定"
        '
        'CloseItem
        '
        Me.CloseItem.Name = "閉じるToolStripMenuItem"
        Me.CloseItem.Size = New System.Drawing.Size(208, 22)
        Me.CloseItem.Text = "閉じる"
        '
        'HiddenLabelOne
        '
        Me.HiddenLabelOne.AutoSize = True
        Me.HiddenLabelOne.Location = New System.Drawing.Point(16, 8)
        Me.HiddenLabelOne.Name = "Label1"
        Me.HiddenLabelOne.Size = New System.Drawing.Size(38, 12)
        Me.HiddenLabelOne.TabIndex = 1
        Me.HiddenLabelOne.Text = "Label1"
        Me.HiddenLabelOne.Visible = False
        '
        'HiddenLabelTwo
        '
        Me.HiddenLabelTwo.AutoSize = True
        Me.HiddenLabelTwo.Location = New System.Drawing.Point(80, 8)
        Me.HiddenLabelTwo.Name = "Label2"
        Me.HiddenLabelTwo.Size = New System.Drawing.Size(38, 12)
        Me.HiddenLabelTwo.TabIndex = 2
        Me.HiddenLabelTwo.Text = "Label2"
        Me.HiddenLabelTwo.Visible = False
        '
        'HiddenLabelThree
        '
        Me.HiddenLabelThree.AutoSize = True
        Me.HiddenLabelThree.Location = New System.Drawing.Point(16, 40)
        Me.HiddenLabelThree.Name = "Label3"
        Me.HiddenLabelThree.Size = New System.Drawing.Size(38, 12)
        Me.HiddenLabelThree.TabIndex = 3
        Me.HiddenLabelThree.Text = "Label3"
        Me.HiddenLabelThree.Visible = False
        '
        'ClockTimer
        '
        Me.ClockTimer.Enabled = True
        Me.ClockTimer.Interval = 1000
        '
        'MidnightToggleItem
        '
        Me.MidnightToggleItem.CheckOnClick = True
        Me.MidnightToggleItem.Name = "C深夜表示ToolStripMenuItem"
        Me.MidnightToggleItem.Size = New System.Drawing.Size(295, 22)
        Me.MidnightToggleItem.Text = "深夜表示(0:00～5:00→24:00～29:00）"
        '
        'FormClock
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(301, 300)
        Me.Controls.Add(Me.HiddenLabelThree)
        Me.Controls.Add(Me.HiddenLabelTwo)
        Me.Controls.Add(Me.HiddenLabelOne)
        Me.Controls.Add(Me.ClockPictureBox)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(130, 150)
        Me.Name = "FormClock"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        CType(Me.ClockPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ClockContextMenu.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ClockPictureBox As System.Windows.Forms.PictureBox
    Friend WithEvents HiddenLabelOne As System.Windows.Forms.Label
    Friend WithEvents HiddenLabelTwo As System.Windows.Forms.Label
    Friend WithEvents HiddenLabelThree As System.Windows.Forms.Label
    Friend WithEvents ClockContextMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents SetPlusOneMinuteItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SetNowItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CloseItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SetPlusFiveItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ClockTimer As System.Windows.Forms.Timer
    Friend WithEvents MidnightToggleItem As System.Windows.Forms.ToolStripMenuItem
End Class

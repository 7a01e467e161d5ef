<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DescriptionForm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DescriptionForm))
        Me.DescriptionBox = New System.Windows.Forms.TextBox()
        Me.FontSizeButton = New System.Windows.Forms.Button()
        Me.TopMostCheckBox = New System.Windows.Forms.CheckBox()
        Me.FontSizeTrackBar = New System.Windows.Forms.TrackBar()
        Me.WordWrapCheckBox = New System.Windows.Forms.CheckBox()
        Me.FontSizeLabel = New System.Windows.Forms.Label()
        Me.MarkLabel = New System.Windows.Forms.Label()
        Me.DragSizeLabel = New System.Windows.Forms.Label()
        Me.HintToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.RefreshTimer = New System.Windows.Forms.Timer(Me.components)
        CType(Me.FontSizeTrackBar, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'DescriptionBox
        '
        Me.DescriptionBox.BackColor = System.Drawing.Color.White
        Me.DescriptionBox.Font = New System.Drawing.Font("ＭＳ 明朝", 17.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.DescriptionBox.Location = New System.Drawing.Point(0, 48)
        Me.DescriptionBox.Multiline = True
        Me.DescriptionBox.Name = "TextBox説明"
        Me.DescriptionBox.ReadOnly = True
        Me.DescriptionBox.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.DescriptionBox.Size = New System.Drawing.Size(664, 152)
        Me.DescriptionBox.TabIndex = 61
        '
        'FontSizeButton
        '
        Me.FontSizeButton.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FontSizeButton.Location = New System.Drawing.Point(568, 0)
        Me.FontSizeButton.Name = "Button1"
        Me.FontSizeButton.Size = New System.Drawing.Size(96, 48)
        Me.FontSizeButton.TabIndex = 62
        Me.FontSizeButton.Text = "大　 小"
        Me.FontSizeButton.UseVisualStyleBackColor = True
        '
        'TopMostCheckBox
        '
        Me.TopMostCheckBox.Font = New System.Drawing.Font("MS UI Gothic", 15.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.TopMostCheckBox.Location = New System.Drawing.Point(8, 8)
        Me.TopMostCheckBox.Name = "CheckBox最前面に表示"
        Me.TopMostCheckBox.Size = New System.Drawing.Size(160, 32)
        Me.TopMostCheckBox.TabIndex = 63
        Me.TopMostCheckBox.Text = "最前面に表示"
        Me.TopMostCheckBox.UseVisualStyleBackColor = True
        '
        'FontSizeTrackBar
        '
        Me.FontSizeTrackBar.AutoSize = False
        Me.FontSizeTrackBar.LargeChange = 8
        Me.FontSizeTrackBar.Location = New System.Drawing.Point(504, 0)
        Me.FontSizeTrackBar.Maximum = 48
        Me.FontSizeTrackBar.Minimum = 9
        Me.FontSizeTrackBar.Name = "TrackBar1"
        Me.FontSizeTrackBar.Size = New System.Drawing.Size(160, 48)
        Me.FontSizeTrackBar.TabIndex = 64
        Me.FontSizeTrackBar.TickFrequency = 8
        Me.FontSizeTrackBar.TickStyle = System.Windows.Forms.TickStyle.Both
        Me.FontSizeTrackBar.Value = 12
        '
        'WordWrapCheckBox
        '
        Me.WordWrapCheckBox.Font = New System.Drawing.Font("MS UI Gothic", 15.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.WordWrapCheckBox.Location = New System.Drawing.Point(160, 8)
        Me.WordWrapCheckBox.Name = "CheckBox折り返す"
        Me.WordWrapCheckBox.Size = New System.Drawing.Size(112, 32)
        Me.WordWrapCheckBox.TabIndex = 65
        Me.WordWrapCheckBox.Text = "折り返す"
        Me.WordWrapCheckBox.UseVisualStyleBackColor = True
        '
        'FontSizeLabel
        '
        Me.FontSizeLabel.Font = New System.Drawing.Font("MS UI Gothic", 15.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FontSizeLabel.Location = New System.Drawing.Point(392, 8)
        Me.FontSizeLabel.Name = "Label文字サイズ"
        Me.FontSizeLabel.Size = New System.Drawing.Size(112, 32)
        Me.FontSizeLabel.TabIndex = 66
        Me.FontSizeLabel.Text = "文字サイズ"
        Me.FontSizeLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'MarkLabel
        '
        Me.MarkLabel.AutoSize = True
        Me.MarkLabel.BackColor = System.Drawing.Color.Red
        Me.MarkLabel.Font = New System.Drawing.Font("MS UI Gothic", 6.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.MarkLabel.ForeColor = System.Drawing.Color.Yellow
        Me.MarkLabel.Location = New System.Drawing.Point(368, 16)
        Me.MarkLabel.Name = "Label印"
        Me.MarkLabel.Size = New System.Drawing.Size(10, 8)
        Me.MarkLabel.TabIndex = 67
        Me.MarkLabel.Text = "*"
        '
        'DragSizeLabel
        '
        Me.DragSizeLabel.BackColor = System.Drawing.Color.Yellow
        Me.DragSizeLabel.Font = New System.Drawing.Font("MS UI Gothic", 50.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.DragSizeLabel.ForeColor = System.Drawing.Color.Red
        Me.DragSizeLabel.Location = New System.Drawing.Point(584, 120)
        Me.DragSizeLabel.Name = "LabelDragSize"
        Me.DragSizeLabel.Size = New System.Drawing.Size(80, 80)
        Me.DragSizeLabel.TabIndex = 68
        Me.DragSizeLabel.Text = "⇔"
        Me.DragSizeLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.HintToolTip.SetToolTip(Me.DragSizeLabel, "黄色い拡縮ボタンを数秒押し続けてからドラッグすると" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "説明画面サイズを自由に変更さ" & _
                "せることができます" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "タッチパネルの時は長押ししてからドラッグして下さい")
        '
        'RefreshTimer
        '
        Me.RefreshTimer.Enabled = True
        Me.RefreshTimer.Interval = 1000
        '
        'DescriptionForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(666, 201)
        Me.Controls.Add(Me.DragSizeLabel)
        Me.Controls.Add(Me.MarkLabel)
        Me.Controls.Add(Me.WordWrapCheckBox)
        Me.Controls.Add(Me.FontSizeTrackBar)
        Me.Controls.Add(Me.TopMostCheckBox)
        Me.Controls.Add(Me.FontSizeButton)
        Me.Controls.Add(Me.DescriptionBox)
        Me.Controls.Add(Me.FontSizeLabel)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(400, 150)
        Me.Name = "Form別窓"
        Me.Text = "簡易説明"
        CType(Me.FontSizeTrackBar, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents DescriptionBox As System.Windows.Forms.TextBox
    Friend WithEvents FontSizeButton As System.Windows.Forms.Button
    Friend WithEvents TopMostCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents FontSizeTrackBar As System.Windows.Forms.TrackBar
    Friend WithEvents WordWrapCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents FontSizeLabel As System.Windows.Forms.Label
    Friend WithEvents MarkLabel As System.Windows.Forms.Label
    Friend WithEvents DragSizeLabel As System.Windows.Forms.Label
    Friend WithEvents HintToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents RefreshTimer As System.Windows.Forms.Timer
End Class

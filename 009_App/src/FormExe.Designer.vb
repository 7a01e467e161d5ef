<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormExe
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
        Me.PictureBoxExe = New System.Windows.Forms.PictureBox()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Label使用 = New System.Windows.Forms.Label()
        Me.Button現在位置に決定 = New System.Windows.Forms.Button()
        Me.ButtonFile選択 = New System.Windows.Forms.Button()
        Me.Label後Folda位置 = New System.Windows.Forms.Label()
        Me.Label前Folda位置 = New System.Windows.Forms.Label()
        Me.Label解決か = New System.Windows.Forms.Label()
        Me.Label後更新日時 = New System.Windows.Forms.Label()
        Me.Label前更新日時 = New System.Windows.Forms.Label()
        Me.Label後Version = New System.Windows.Forms.Label()
        Me.Label前Version = New System.Windows.Forms.Label()
        Me.Label予定FileName = New System.Windows.Forms.Label()
        Me.Button大 = New System.Windows.Forms.Button()
        Me.Button小 = New System.Windows.Forms.Button()
        Me.LabelNum = New System.Windows.Forms.Label()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.Buttonトレイ読込 = New System.Windows.Forms.Button()
        Me.Button仮 = New System.Windows.Forms.Button()
        CType(Me.PictureBoxExe, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'PictureBoxExe
        '
        Me.PictureBoxExe.BackColor = System.Drawing.Color.White
        Me.PictureBoxExe.Location = New System.Drawing.Point(0, 0)
        Me.PictureBoxExe.Name = "PictureBoxExe"
        Me.PictureBoxExe.Size = New System.Drawing.Size(816, 192)
        Me.PictureBoxExe.TabIndex = 0
        Me.PictureBoxExe.TabStop = False
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.Button仮)
        Me.Panel1.Controls.Add(Me.Buttonトレイ読込)
        Me.Panel1.Controls.Add(Me.Label使用)
        Me.Panel1.Controls.Add(Me.Button現在位置に決定)
        Me.Panel1.Controls.Add(Me.ButtonFile選択)
        Me.Panel1.Controls.Add(Me.Label後Folda位置)
        Me.Panel1.Controls.Add(Me.Label前Folda位置)
        Me.Panel1.Controls.Add(Me.Label解決か)
        Me.Panel1.Controls.Add(Me.Label後更新日時)
        Me.Panel1.Controls.Add(Me.Label前更新日時)
        Me.Panel1.Controls.Add(Me.Label後Version)
        Me.Panel1.Controls.Add(Me.Label前Version)
        Me.Panel1.Controls.Add(Me.Label予定FileName)
        Me.Panel1.Controls.Add(Me.Button大)
        Me.Panel1.Controls.Add(Me.Button小)
        Me.Panel1.Controls.Add(Me.LabelNum)
        Me.Panel1.Location = New System.Drawing.Point(0, 192)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(816, 136)
        Me.Panel1.TabIndex = 1
        '
        'Label使用
        '
        Me.Label使用.AutoSize = True
        Me.Label使用.Location = New System.Drawing.Point(216, 56)
        Me.Label使用.Name = "Label使用"
        Me.Label使用.Size = New System.Drawing.Size(29, 12)
        Me.Label使用.TabIndex = 13
        Me.Label使用.Text = "使用"
        '
        'Button現在位置に決定
        '
        Me.Button現在位置に決定.Location = New System.Drawing.Point(104, 48)
        Me.Button現在位置に決定.Name = "Button現在位置に決定"
        Me.Button現在位置に決定.Size = New System.Drawing.Size(96, 32)
        Me.Button現在位置に決定.TabIndex = 12
        Me.Button現在位置に決定.Text = "現在位置に決定"
        Me.Button現在位置に決定.UseVisualStyleBackColor = True
        '
        'ButtonFile選択
        '
        Me.ButtonFile選択.Location = New System.Drawing.Point(8, 8)
        Me.ButtonFile選択.Name = "ButtonFile選択"
        Me.ButtonFile選択.Size = New System.Drawing.Size(72, 32)
        Me.ButtonFile選択.TabIndex = 11
        Me.ButtonFile選択.Text = "File選択"
        Me.ButtonFile選択.UseVisualStyleBackColor = True
        '
        'Label後Folda位置
        '
        Me.Label後Folda位置.AutoSize = True
        Me.Label後Folda位置.Location = New System.Drawing.Point(632, 32)
        Me.Label後Folda位置.Name = "Label後Folda位置"
        Me.Label後Folda位置.Size = New System.Drawing.Size(69, 12)
        Me.Label後Folda位置.TabIndex = 10
        Me.Label後Folda位置.Text = "後Folda位置"
        '
        'Label前Folda位置
        '
        Me.Label前Folda位置.AutoSize = True
        Me.Label前Folda位置.Location = New System.Drawing.Point(632, 8)
        Me.Label前Folda位置.Name = "Label前Folda位置"
        Me.Label前Folda位置.Size = New System.Drawing.Size(69, 12)
        Me.Label前Folda位置.TabIndex = 9
        Me.Label前Folda位置.Text = "前Folda位置"
        '
        'Label解決か
        '
        Me.Label解決か.AutoSize = True
        Me.Label解決か.Location = New System.Drawing.Point(216, 32)
        Me.Label解決か.Name = "Label解決か"
        Me.Label解決か.Size = New System.Drawing.Size(39, 12)
        Me.Label解決か.TabIndex = 8
        Me.Label解決か.Text = "解決か"
        '
        'Label後更新日時
        '
        Me.Label後更新日時.AutoSize = True
        Me.Label後更新日時.Location = New System.Drawing.Point(448, 32)
        Me.Label後更新日時.Name = "Label後更新日時"
        Me.Label後更新日時.Size = New System.Drawing.Size(65, 12)
        Me.Label後更新日時.TabIndex = 7
        Me.Label後更新日時.Text = "後更新日時"
        '
        'Label前更新日時
        '
        Me.Label前更新日時.AutoSize = True
        Me.Label前更新日時.Location = New System.Drawing.Point(448, 8)
        Me.Label前更新日時.Name = "Label前更新日時"
        Me.Label前更新日時.Size = New System.Drawing.Size(65, 12)
        Me.Label前更新日時.TabIndex = 6
        Me.Label前更新日時.Text = "前更新日時"
        '
        'Label後Version
        '
        Me.Label後Version.AutoSize = True
        Me.Label後Version.Location = New System.Drawing.Point(320, 32)
        Me.Label後Version.Name = "Label後Version"
        Me.Label後Version.Size = New System.Drawing.Size(56, 12)
        Me.Label後Version.TabIndex = 5
        Me.Label後Version.Text = "後Version"
        '
        'Label前Version
        '
        Me.Label前Version.AutoSize = True
        Me.Label前Version.Location = New System.Drawing.Point(320, 8)
        Me.Label前Version.Name = "Label前Version"
        Me.Label前Version.Size = New System.Drawing.Size(56, 12)
        Me.Label前Version.TabIndex = 4
        Me.Label前Version.Text = "前Version"
        '
        'Label予定FileName
        '
        Me.Label予定FileName.AutoSize = True
        Me.Label予定FileName.Location = New System.Drawing.Point(8, 88)
        Me.Label予定FileName.Name = "Label予定FileName"
        Me.Label予定FileName.Size = New System.Drawing.Size(38, 12)
        Me.Label予定FileName.TabIndex = 3
        Me.Label予定FileName.Text = "Label1"
        '
        'Button大
        '
        Me.Button大.Location = New System.Drawing.Point(128, 8)
        Me.Button大.Name = "Button大"
        Me.Button大.Size = New System.Drawing.Size(32, 32)
        Me.Button大.TabIndex = 2
        Me.Button大.Text = "大"
        Me.Button大.UseVisualStyleBackColor = True
        '
        'Button小
        '
        Me.Button小.Location = New System.Drawing.Point(168, 8)
        Me.Button小.Name = "Button小"
        Me.Button小.Size = New System.Drawing.Size(32, 32)
        Me.Button小.TabIndex = 1
        Me.Button小.Text = "小"
        Me.Button小.UseVisualStyleBackColor = True
        '
        'LabelNum
        '
        Me.LabelNum.AutoSize = True
        Me.LabelNum.Location = New System.Drawing.Point(216, 8)
        Me.LabelNum.Name = "LabelNum"
        Me.LabelNum.Size = New System.Drawing.Size(38, 12)
        Me.LabelNum.TabIndex = 0
        Me.LabelNum.Text = "Label1"
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'Buttonトレイ読込
        '
        Me.Buttonトレイ読込.Location = New System.Drawing.Point(8, 48)
        Me.Buttonトレイ読込.Name = "Buttonトレイ読込"
        Me.Buttonトレイ読込.Size = New System.Drawing.Size(72, 32)
        Me.Buttonトレイ読込.TabIndex = 18
        Me.Buttonトレイ読込.Text = "トレイ読込"
        Me.Buttonトレイ読込.UseVisualStyleBackColor = True
        '
        'Button仮
        '
        Me.Button仮.Location = New System.Drawing.Point(88, 8)
        Me.Button仮.Name = "Button仮"
        Me.Button仮.Size = New System.Drawing.Size(32, 32)
        Me.Button仮.TabIndex = 19
        Me.Button仮.Text = "仮"
        Me.Button仮.UseVisualStyleBackColor = True
        '
        'FormExe
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(830, 331)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.PictureBoxExe)
        Me.MaximizeBox = False
        Me.MinimumSize = New System.Drawing.Size(600, 300)
        Me.Name = "FormExe"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "FormExe"
        CType(Me.PictureBoxExe, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents PictureBoxExe As PictureBox
    Friend WithEvents Panel1 As Panel
    Friend WithEvents LabelNum As Label
    Friend WithEvents Button大 As Button
    Friend WithEvents Button小 As Button
    Friend WithEvents Label予定FileName As Label
    Friend WithEvents Label前更新日時 As Label
    Friend WithEvents Label後Version As Label
    Friend WithEvents Label前Version As Label
    Friend WithEvents Label後更新日時 As Label
    Friend WithEvents Label解決か As Label
    Friend WithEvents Label後Folda位置 As Label
    Friend WithEvents Label前Folda位置 As Label
    Friend WithEvents ButtonFile選択 As Button
    Friend WithEvents OpenFileDialog1 As OpenFileDialog
    Friend WithEvents Button現在位置に決定 As Button
    Friend WithEvents Label使用 As Label
    Friend WithEvents Buttonトレイ読込 As Button
    Friend WithEvents Button仮 As Button
End Class

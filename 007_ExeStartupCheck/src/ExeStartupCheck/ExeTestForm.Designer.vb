Namespace ExeStartupCheck
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ExeTestForm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ExeTestForm))
        Me.NormalTextBox = New System.Windows.Forms.TextBox()
        Me.ErrorTextBox = New System.Windows.Forms.TextBox()
        Me.NormalLabel = New System.Windows.Forms.Label()
        Me.ErrorLabel = New System.Windows.Forms.Label()
        Me.WarningLabel = New System.Windows.Forms.Label()
        Me.MessageLabel = New System.Windows.Forms.Label()
        Me.StartupWorker = New System.ComponentModel.BackgroundWorker()
        Me.PollTimer = New System.Windows.Forms.Timer(Me.components)
        Me.FileNameLabel = New System.Windows.Forms.Label()
        Me.PositionLabel = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'NormalTextBox
        '
        Me.NormalTextBox.BackColor = System.Drawing.Color.White
        Me.NormalTextBox.Location = New System.Drawing.Point(8, 24)
        Me.NormalTextBox.Multiline = True
        Me.NormalTextBox.Name = "TextBox正常"
        Me.NormalTextBox.ReadOnly = True
        Me.NormalTextBox.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.NormalTextBox.Size = New System.Drawing.Size(272, 96)
        Me.NormalTextBox.TabIndex = 0
        '
        'ErrorTextBox
        '
        Me.ErrorTextBox.BackColor = System.Drawing.Color.White
        Me.ErrorTextBox.Location = New System.Drawing.Point(8, 144)
        Me.ErrorTextBox.Multiline = True
        Me.ErrorTextBox.Name = "TextBox異常"
        Me.ErrorTextBox.ReadOnly = True
        Me.ErrorTextBox.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.ErrorTextBox.Size = New System.Drawing.Size(272, 96)
        Me.ErrorTextBox.TabIndex = 1
        '
        'NormalLabel
        '
        Me.NormalLabel.AutoSize = True
        Me.NormalLabel.Location = New System.Drawing.Point(8, 8)
        Me.NormalLabel.Name = "Label正常"
        Me.NormalLabel.Size = New System.Drawing.Size(87, 12)
        Me.NormalLabel.TabIndex = 2
        Me.NormalLabel.Text = "実行正常ファイル"
        '
        'ErrorLabel
        '
        Me.ErrorLabel.AutoSize = True
        Me.ErrorLabel.Location = New System.Drawing.Point(8, 128)
        Me.ErrorLabel.Name = "Label異常"
        Me.ErrorLabel.Size = New System.Drawing.Size(92, 12)
        Me.ErrorLabel.TabIndex = 3
        Me.ErrorLabel.Text = "問題のあるファイル"
        '
        'WarningLabel
        '
        Me.WarningLabel.BackColor = System.Drawing.Color.Yellow
        Me.WarningLabel.Font = New System.Drawing.Font("MS UI Gothic", 13.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.WarningLabel.ForeColor = System.Drawing.Color.Red
        Me.WarningLabel.Location = New System.Drawing.Point(8, 296)
        Me.WarningLabel.Name = "Label赤文字"
        Me.WarningLabel.Size = New System.Drawing.Size(272, 120)
        Me.WarningLabel.TabIndex = 4
        Me.WarningLabel.Text = "EXEファイル起動試験中　" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "数分ほどお待ちください　" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "実行は解凍後と毎リセット後" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "1回だけで以降は実行しないので" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "必ず実行最後まで実行して下さい"
        Me.WarningLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'MessageLabel
        '
        Me.MessageLabel.Font = New System.Drawing.Font("MS UI Gothic", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.MessageLabel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.MessageLabel.Location = New System.Drawing.Point(8, 248)
        Me.MessageLabel.Name = "LabelMsg"
        Me.MessageLabel.Size = New System.Drawing.Size(312, 48)
        Me.MessageLabel.TabIndex = 5
        Me.MessageLabel.Text = "実行中にセキュリティソフトに嫌疑をかけられて" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "実行or削除 選択画面がでてきたら" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "必ず実行(許可)の方を選択して下さい"
        '
        'StartupWorker
        '
        Me.StartupWorker.WorkerSupportsCancellation = True
        '
        'PollTimer
        '
        Me.PollTimer.Enabled = True
        '
        'FileNameLabel
        '
        Me.FileNameLabel.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.FileNameLabel.Font = New System.Drawing.Font("MS UI Gothic", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FileNameLabel.Location = New System.Drawing.Point(24, 168)
        Me.FileNameLabel.Name = "Label試験FileName"
        Me.FileNameLabel.Size = New System.Drawing.Size(224, 56)
        Me.FileNameLabel.TabIndex = 6
        Me.FileNameLabel.Text = "？？？？"
        Me.FileNameLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.FileNameLabel.Visible = False
        '
        'PositionLabel
        '
        Me.PositionLabel.AutoSize = True
        Me.PositionLabel.Location = New System.Drawing.Point(280, 296)
        Me.PositionLabel.Name = "Label位置計算用"
        Me.PositionLabel.Size = New System.Drawing.Size(7, 48)
        Me.PositionLabel.TabIndex = 7
        Me.PositionLabel.Text = "." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "."
        '
        'ExeTestForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(289, 424)
        Me.Controls.Add(Me.PositionLabel)
        Me.Controls.Add(Me.FileNameLabel)
        Me.Controls.Add(Me.MessageLabel)
        Me.Controls.Add(Me.WarningLabel)
        Me.Controls.Add(Me.ErrorLabel)
        Me.Controls.Add(Me.NormalLabel)
        Me.Controls.Add(Me.ErrorTextBox)
        Me.Controls.Add(Me.NormalTextBox)
        Me.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "Form動作試験"
        Me.Text = "Form1"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents NormalTextBox As System.Windows.Forms.TextBox
    Friend WithEvents ErrorTextBox As System.Windows.Forms.TextBox
    Friend WithEvents NormalLabel As System.Windows.Forms.Label
    Friend WithEvents ErrorLabel As System.Windows.Forms.Label
    Friend WithEvents WarningLabel As System.Windows.Forms.Label
    Friend WithEvents MessageLabel As System.Windows.Forms.Label
    Friend WithEvents StartupWorker As System.ComponentModel.BackgroundWorker
    Friend WithEvents PollTimer As System.Windows.Forms.Timer
    Friend WithEvents FileNameLabel As System.Windows.Forms.Label
    Friend WithEvents PositionLabel As System.Windows.Forms.Label

End Class
End Namespace

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FailureForm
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
        Me.ExePictureBox = New System.Windows.Forms.PictureBox()
        Me.ActionButton = New System.Windows.Forms.Button()
        Me.FilePictureBox = New System.Windows.Forms.PictureBox()
        Me.BeforePictureBox = New System.Windows.Forms.PictureBox()
        Me.AfterPictureBox = New System.Windows.Forms.PictureBox()
        Me.ExeLabel = New System.Windows.Forms.Label()
        Me.FileLabel = New System.Windows.Forms.Label()
        Me.BeforeLabel = New System.Windows.Forms.Label()
        Me.AfterLabel = New System.Windows.Forms.Label()
        Me.AllPictureBox = New System.Windows.Forms.PictureBox()
        Me.AllLabel = New System.Windows.Forms.Label()
        Me.RefreshTimer = New System.Windows.Forms.Timer(Me.components)
        Me.ErrorLabel = New System.Windows.Forms.Label()
        Me.UpLabel = New System.Windows.Forms.Label()
        Me.DownLabel = New System.Windows.Forms.Label()
        Me.MessageLabel = New System.Windows.Forms.Label()
        Me.InputTextBox = New System.Windows.Forms.TextBox()
        Me.TimeLabel = New System.Windows.Forms.Label()
        CType(Me.ExePictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.FilePictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.BeforePictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.AfterPictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.AllPictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ExePictureBox
        '
        Me.ExePictureBox.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.ExePictureBox.Location = New System.Drawing.Point(32, 232)
        Me.ExePictureBox.Name = "PictureBoxExe"
        Me.ExePictureBox.Size = New System.Drawing.Size(384, 56)
        Me.ExePictureBox.TabIndex = 6
        Me.ExePictureBox.TabStop = False
        '
        'ActionButton
        '
        Me.ActionButton.Location = New System.Drawing.Point(480, 368)
        Me.ActionButton.Name = "Button1"
        Me.ActionButton.Size = New System.Drawing.Size(32, 32)
        Me.ActionButton.TabIndex = 7
        Me.ActionButton.Text = "Button1"
        Me.ActionButton.UseVisualStyleBackColor = True
        '
        'FilePictureBox
        '
        Me.FilePictureBox.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.FilePictureBox.Location = New System.Drawing.Point(32, 288)
        Me.FilePictureBox.Name = "PictureBoxFile"
        Me.FilePictureBox.Size = New System.Drawing.Size(384, 56)
        Me.FilePictureBox.TabIndex = 8
        Me.FilePictureBox.TabStop = False
        '
        'BeforePictureBox
        '
        Me.BeforePictureBox.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.BeforePictureBox.Location = New System.Drawing.Point(32, 344)
        Me.BeforePictureBox.Name = "PictureBox前"
        Me.BeforePictureBox.Size = New System.Drawing.Size(384, 48)
        Me.BeforePictureBox.TabIndex = 9
        Me.BeforePictureBox.TabStop = False
        '
        'AfterPictureBox
        '
        Me.AfterPictureBox.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.AfterPictureBox.Location = New System.Drawing.Point(32, 392)
        Me.AfterPictureBox.Name = "PictureBox後"
        Me.AfterPictureBox.Size = New System.Drawing.Size(384, 48)
        Me.AfterPictureBox.TabIndex = 10
        Me.AfterPictureBox.TabStop = False
        '
        'ExeLabel
        '
        Me.ExeLabel.AutoSize = True
        Me.ExeLabel.Location = New System.Drawing.Point(0, 232)
        Me.ExeLabel.Name = "Label1"
        Me.ExeLabel.Size = New System.Drawing.Size(26, 12)
        Me.ExeLabel.TabIndex = 11
        Me.ExeLabel.Text = "EXE"
        '
        'FileLabel
        '
        Me.FileLabel.AutoSize = True
        Me.FileLabel.Location = New System.Drawing.Point(0, 288)
        Me.FileLabel.Name = "Label2"
        Me.FileLabel.Size = New System.Drawing.Size(28, 12)
        Me.FileLabel.TabIndex = 12
        Me.FileLabel.Text = "FILE"
        '
        'BeforeLabel
        '
        Me.BeforeLabel.AutoSize = True
        Me.BeforeLabel.Location = New System.Drawing.Point(0, 344)
        Me.BeforeLabel.Name = "Label3"
        Me.BeforeLabel.Size = New System.Drawing.Size(17, 12)
        Me.BeforeLabel.TabIndex = 13
        Me.BeforeLabel.Text = "前"
        '
        'AfterLabel
        '
        Me.AfterLabel.AutoSize = True
        Me.AfterLabel.Location = New System.Drawing.Point(0, 392)
        Me.AfterLabel.Name = "Label4"
        Me.AfterLabel.Size = New System.Drawing.Size(17, 12)
        Me.AfterLabel.TabIndex = 14
        Me.AfterLabel.Text = "後"
        '
        'AllPictureBox
        '
        Me.AllPictureBox.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.AllPictureBox.Location = New System.Drawing.Point(32, 104)
        Me.AllPictureBox.Name = "PictureBoxAll"
        Me.AllPictureBox.Size = New System.Drawing.Size(384, 112)
        Me.AllPictureBox.TabIndex = 15
        Me.AllPictureBox.TabStop = False
        '
        'AllLabel
        '
        Me.AllLabel.AutoSize = True
        Me.AllLabel.Location = New System.Drawing.Point(0, 104)
        Me.AllLabel.Name = "Label5"
        Me.AllLabel.Size = New System.Drawing.Size(25, 12)
        Me.AllLabel.TabIndex = 16
        Me.AllLabel.Text = "ALL"
        '
        'RefreshTimer
        '
        Me.RefreshTimer.Interval = 60000
        '
        'ErrorLabel
        '
        Me.ErrorLabel.Font = New System.Drawing.Font("MS UI Gothic", 20.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ErrorLabel.ForeColor = System.Drawing.Color.Red
        Me.ErrorLabel.Location = New System.Drawing.Point(56, 8)
        Me.ErrorLabel.Name = "Label6"
        Me.ErrorLabel.Size = New System.Drawing.Size(312, 48)
        Me.ErrorLabel.TabIndex = 17
        Me.ErrorLabel.Text = "実行に失敗しました"
        Me.ErrorLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'UpLabel
        '
        Me.UpLabel.AutoSize = True
        Me.UpLabel.BackColor = System.Drawing.Color.Red
        Me.UpLabel.Location = New System.Drawing.Point(464, 232)
        Me.UpLabel.Name = "Label上"
        Me.UpLabel.Size = New System.Drawing.Size(38, 12)
        Me.UpLabel.TabIndex = 18
        Me.UpLabel.Text = "Label7"
        '
        'DownLabel
        '
        Me.DownLabel.AutoSize = True
        Me.DownLabel.BackColor = System.Drawing.Color.Red
        Me.DownLabel.Location = New System.Drawing.Point(464, 440)
        Me.DownLabel.Name = "Label下"
        Me.DownLabel.Size = New System.Drawing.Size(38, 12)
        Me.DownLabel.TabIndex = 19
        Me.DownLabel.Text = "Label8"
        '
        'MessageLabel
        '
        Me.MessageLabel.Location = New System.Drawing.Point(440, 64)
        Me.MessageLabel.Name = "Label7test"
        Me.MessageLabel.Size = New System.Drawing.Size(376, 112)
        Me.MessageLabel.TabIndex = 20
        Me.MessageLabel.Text = "Label7"
        Me.MessageLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'InputTextBox
        '
        Me.InputTextBox.Location = New System.Drawing.Point(552, 24)
        Me.InputTextBox.Name = "TextBox1"
        Me.InputTextBox.Size = New System.Drawing.Size(100, 19)
        Me.InputTextBox.TabIndex = 21
        '
        'TimeLabel
        '
        Me.TimeLabel.AutoSize = True
        Me.TimeLabel.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.TimeLabel.Location = New System.Drawing.Point(32, 72)
        Me.TimeLabel.Name = "Label時間"
        Me.TimeLabel.Size = New System.Drawing.Size(40, 16)
        Me.TimeLabel.TabIndex = 22
        Me.TimeLabel.Text = "時間"
        '
        'FailureForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(435, 232)
        Me.Controls.Add(Me.TimeLabel)
        Me.Controls.Add(Me.InputTextBox)
        Me.Controls.Add(Me.MessageLabel)
        Me.Controls.Add(Me.DownLabel)
        Me.Controls.Add(Me.UpLabel)
        Me.Controls.Add(Me.ErrorLabel)
        Me.Controls.Add(Me.AllLabel)
        Me.Controls.Add(Me.AllPictureBox)
        Me.Controls.Add(Me.AfterLabel)
        Me.Controls.Add(Me.BeforeLabel)
        Me.Controls.Add(Me.FileLabel)
        Me.Controls.Add(Me.ExeLabel)
        Me.Controls.Add(Me.AfterPictureBox)
        Me.Controls.Add(Me.BeforePictureBox)
        Me.Controls.Add(Me.FilePictureBox)
        Me.Controls.Add(Me.ActionButton)
        Me.Controls.Add(Me.ExePictureBox)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Form失敗表示"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "失敗表示"
        Me.TopMost = True
        CType(Me.ExePictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.FilePictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.BeforePictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.AfterPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.AllPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ExePictureBox As System.Windows.Forms.PictureBox
    Friend WithEvents ActionButton As System.Windows.Forms.Button
    Friend WithEvents FilePictureBox As System.Windows.Forms.PictureBox
    Friend WithEvents BeforePictureBox As System.Windows.Forms.PictureBox
    Friend WithEvents AfterPictureBox As System.Windows.Forms.PictureBox
    Friend WithEvents ExeLabel As System.Windows.Forms.Label
    Friend WithEvents FileLabel As System.Windows.Forms.Label
    Friend WithEvents BeforeLabel As System.Windows.Forms.Label
    Friend WithEvents AfterLabel As System.Windows.Forms.Label
    Friend WithEvents AllPictureBox As System.Windows.Forms.PictureBox
    Friend WithEvents AllLabel As System.Windows.Forms.Label
    Friend WithEvents RefreshTimer As System.Windows.Forms.Timer
    Friend WithEvents ErrorLabel As System.Windows.Forms.Label
    Friend WithEvents UpLabel As System.Windows.Forms.Label
    Friend WithEvents DownLabel As System.Windows.Forms.Label
    Friend WithEvents MessageLabel As System.Windows.Forms.Label
    Friend WithEvents InputTextBox As System.Windows.Forms.TextBox
    Friend WithEvents TimeLabel As System.Windows.Forms.Label
End Class

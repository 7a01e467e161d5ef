<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ScheduleRegistrationForm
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
        Me.OldTimeLabel = New System.Windows.Forms.Label
        Me.OldExeLabel = New System.Windows.Forms.Label
        Me.OldFileLabel = New System.Windows.Forms.Label
        Me.OldOptionLabel = New System.Windows.Forms.Label
        Me.OldOptionArgsLabel = New System.Windows.Forms.Label
        Me.NewFileLabel = New System.Windows.Forms.Label
        Me.NewExeLabel = New System.Windows.Forms.Label
        Me.NewTimeLabel = New System.Windows.Forms.Label
        Me.ArrowLabel1 = New System.Windows.Forms.Label
        Me.ArrowLabel2 = New System.Windows.Forms.Label
        Me.ArrowLabel3 = New System.Windows.Forms.Label
        Me.ArrowLabel4 = New System.Windows.Forms.Label
        Me.MessageLabel = New System.Windows.Forms.Label
        Me.ArrowLabel5 = New System.Windows.Forms.Label
        Me.NewOptionArgsLabel = New System.Windows.Forms.Label
        Me.NewOptionLabel = New System.Windows.Forms.Label
        Me.YesButton = New System.Windows.Forms.Button
        Me.NoButton = New System.Windows.Forms.Button
        Me.OldHeaderLabel = New System.Windows.Forms.Label
        Me.NewHeaderLabel = New System.Windows.Forms.Label
        Me.OldExeCaptionLabel = New System.Windows.Forms.Label
        Me.OldFileCaptionLabel = New System.Windows.Forms.Label
        Me.OldOptionBeforeCaption = New System.Windows.Forms.Label
        Me.OldOptionAfterCaption = New System.Windows.Forms.Label
        Me.OldTimeCaptionLabel = New System.Windows.Forms.Label
        Me.NewTimeCaptionLabel = New System.Windows.Forms.Label
        Me.NewOptionAfterCaption = New System.Windows.Forms.Label
        Me.NewOptionBeforeCaption = New System.Windows.Forms.Label
        Me.NewFileCaption = New System.Windows.Forms.Label
        Me.NewExeCaption = New System.Windows.Forms.Label
        Me.WarningLabel = New System.Windows.Forms.Label
        Me.OldLabelValueLabel = New System.Windows.Forms.Label
        Me.NewLabelValueLabel = New System.Windows.Forms.Label
        Me.OldSubLabelValueLabel = New System.Windows.Forms.Label
        Me.NewSubLabelValueLabel = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'OldTimeLabel
        '
        Me.OldTimeLabel.Location = New System.Drawing.Point(72, 32)
        Me.OldTimeLabel.Name = "Label時間前"
        Me.OldTimeLabel.Size = New System.Drawing.Size(184, 24)
        Me.OldTimeLabel.TabIndex = 0
        Me.OldTimeLabel.Text = "新規"
        '
        'OldExeLabel
        '
        Me.OldExeLabel.Location = New System.Drawing.Point(72, 56)
        Me.OldExeLabel.Name = "LabelEXE前"
        Me.OldExeLabel.Size = New System.Drawing.Size(184, 24)
        Me.OldExeLabel.TabIndex = 1
        Me.OldExeLabel.Text = "新規"
        '
        'OldFileLabel
        '
        Me.OldFileLabel.Location = New System.Drawing.Point(72, 80)
        Me.OldFileLabel.Name = "LabelFile前"
        Me.OldFileLabel.Size = New System.Drawing.Size(184, 24)
        Me.OldFileLabel.TabIndex = 2
        Me.OldFileLabel.Text = "新規"
        '
        'OldOptionLabel
        '
        Me.OldOptionLabel.Location = New System.Drawing.Point(72, 120)
        Me.OldOptionLabel.Name = "Label前Com前P"
        Me.OldOptionLabel.Size = New System.Drawing.Size(184, 24)
        Me.OldOptionLabel.TabIndex = 3
        Me.OldOptionLabel.Text = "新規"
        '
        'OldOptionArgsLabel
        '
        Me.OldOptionArgsLabel.Location = New System.Drawing.Point(72, 160)
        Me.OldOptionArgsLabel.Name = "Label後Com前P"
        Me.OldOptionArgsLabel.Size = New System.Drawing.Size(184, 40)
        Me.OldOptionArgsLabel.TabIndex = 7
        Me.OldOptionArgsLabel.Text = "新規"
        '
        'NewFileLabel
        '
        Me.NewFileLabel.Location = New System.Drawing.Point(352, 80)
        Me.NewFileLabel.Name = "LabelFile後"
        Me.NewFileLabel.Size = New System.Drawing.Size(184, 24)
        Me.NewFileLabel.TabIndex = 6
        Me.NewFileLabel.Text = "新規"
        '
        'NewExeLabel
        '
        Me.NewExeLabel.Location = New System.Drawing.Point(352, 56)
        Me.NewExeLabel.Name = "LabelEXE後"
        Me.NewExeLabel.Size = New System.Drawing.Size(184, 24)
        Me.NewExeLabel.TabIndex = 5
        Me.NewExeLabel.Text = "新規"
        '
        'NewTimeLabel
        '
        Me.NewTimeLabel.Location = New System.Drawing.Point(352, 32)
        Me.NewTimeLabel.Name = "Label時間後"
        Me.NewTimeLabel.Size = New System.Drawing.Size(184, 24)
        Me.NewTimeLabel.TabIndex = 4
        Me.NewTimeLabel.Text = "新規"
        '
        'ArrowLabel1
        '
        Me.ArrowLabel1.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ArrowLabel1.Location = New System.Drawing.Point(256, 56)
        Me.ArrowLabel1.Name = "Label9"
        Me.ArrowLabel1.Size = New System.Drawing.Size(22, 17)
        Me.ArrowLabel1.TabIndex = 8
        Me.ArrowLabel1.Text = "→"
        '
        'ArrowLabel2
        '
        Me.ArrowLabel2.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ArrowLabel2.Location = New System.Drawing.Point(256, 80)
        Me.ArrowLabel2.Name = "Label10"
        Me.ArrowLabel2.Size = New System.Drawing.Size(22, 17)
        Me.ArrowLabel2.TabIndex = 9
        Me.ArrowLabel2.Text = "→"
        '
        'ArrowLabel3
        '
        Me.ArrowLabel3.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ArrowLabel3.Location = New System.Drawing.Point(256, 120)
        Me.ArrowLabel3.Name = "Label11"
        Me.ArrowLabel3.Size = New System.Drawing.Size(22, 17)
        Me.ArrowLabel3.TabIndex = 10
        Me.ArrowLabel3.Text = "→"
        '
        'ArrowLabel4
        '
        Me.ArrowLabel4.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ArrowLabel4.Location = New System.Drawing.Point(256, 32)
        Me.ArrowLabel4.Name = "Label12"
        Me.ArrowLabel4.Size = New System.Drawing.Size(22, 17)
        Me.ArrowLabel4.TabIndex = 11
        Me.ArrowLabel4.Text = "→"
        '
        'MessageLabel
        '
        Me.MessageLabel.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.MessageLabel.Location = New System.Drawing.Point(136, 248)
        Me.MessageLabel.Name = "LabelMsg"
        Me.MessageLabel.Size = New System.Drawing.Size(280, 23)
        Me.MessageLabel.TabIndex = 12
        Me.MessageLabel.Text = "この状態で書き換え登録しますか"
        Me.MessageLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'ArrowLabel5
        '
        Me.ArrowLabel5.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ArrowLabel5.Location = New System.Drawing.Point(256, 160)
        Me.ArrowLabel5.Name = "Label14"
        Me.ArrowLabel5.Size = New System.Drawing.Size(22, 17)
        Me.ArrowLabel5.TabIndex = 15
        Me.ArrowLabel5.Text = "→"
        '
        'NewOptionArgsLabel
        '
        Me.NewOptionArgsLabel.Location = New System.Drawing.Point(352, 160)
        Me.NewOptionArgsLabel.Name = "Label後Com後P"
        Me.NewOptionArgsLabel.Size = New System.Drawing.Size(184, 40)
        Me.NewOptionArgsLabel.TabIndex = 14
        Me.NewOptionArgsLabel.Text = "新規" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "_" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "_"
        '
        'NewOptionLabel
        '
        Me.NewOptionLabel.Location = New System.Drawing.Point(352, 120)
        Me.NewOptionLabel.Name = "Label前Com後P"
        Me.NewOptionLabel.Size = New System.Drawing.Size(184, 24)
        Me.NewOptionLabel.TabIndex = 13
        Me.NewOptionLabel.Text = "新規"
        '
        'YesButton
        '
        Me.YesButton.Location = New System.Drawing.Point(176, 280)
        Me.YesButton.Name = "Buttonはい"
        Me.YesButton.Size = New System.Drawing.Size(88, 40)
        Me.YesButton.TabIndex = 16
        Me.YesButton.Text = "はい"
        Me.YesButton.UseVisualStyleBackColor = True
        '
        'NoButton
        '
        Me.NoButton.Location = New System.Drawing.Point(280, 280)
        Me.NoButton.Name = "Buttonいいえ"
        Me.NoButton.Size = New System.Drawing.Size(88, 40)
        Me.NoButton.TabIndex = 17
        Me.NoButton.Text = "いいえ"
        Me.NoButton.UseVisualStyleBackColor = True
        '
        'OldHeaderLabel
        '
        Me.OldHeaderLabel.AutoSize = True
        Me.OldHeaderLabel.Location = New System.Drawing.Point(72, 8)
        Me.OldHeaderLabel.Name = "Label1"
        Me.OldHeaderLabel.Size = New System.Drawing.Size(41, 12)
        Me.OldHeaderLabel.TabIndex = 18
        Me.OldHeaderLabel.Text = "旧項目"
        '
        'NewHeaderLabel
        '
        Me.NewHeaderLabel.AutoSize = True
        Me.NewHeaderLabel.Location = New System.Drawing.Point(352, 8)
        Me.NewHeaderLabel.Name = "Label2"
        Me.NewHeaderLabel.Size = New System.Drawing.Size(41, 12)
        Me.NewHeaderLabel.TabIndex = 19
        Me.NewHeaderLabel.Text = "新項目"
        '
        'OldExeCaptionLabel
        '
        Me.OldExeCaptionLabel.AutoSize = True
        Me.OldExeCaptionLabel.Location = New System.Drawing.Point(8, 56)
        Me.OldExeCaptionLabel.Name = "Label3"
        Me.OldExeCaptionLabel.Size = New System.Drawing.Size(26, 12)
        Me.OldExeCaptionLabel.TabIndex = 20
        Me.OldExeCaptionLabel.Text = "EXE"
        '
        'OldFileCaptionLabel
        '
        Me.OldFileCaptionLabel.AutoSize = True
        Me.OldFileCaptionLabel.Location = New System.Drawing.Point(8, 80)
        Me.OldFileCaptionLabel.Name = "Label4"
        Me.OldFileCaptionLabel.Size = New System.Drawing.Size(39, 12)
        Me.OldFileCaptionLabel.TabIndex = 21
        Me.OldFileCaptionLabel.Text = "ファイル"
        '
        'OldOptionBeforeCaption
        '
        Me.OldOptionBeforeCaption.AutoSize = True
        Me.OldOptionBeforeCaption.Location = New System.Drawing.Point(8, 120)
        Me.OldOptionBeforeCaption.Name = "Label5"
        Me.OldOptionBeforeCaption.Size = New System.Drawing.Size(60, 12)
        Me.OldOptionBeforeCaption.TabIndex = 22
        Me.OldOptionBeforeCaption.Text = "オプション前"
        '
        'OldOptionAfterCaption
        '
        Me.OldOptionAfterCaption.AutoSize = True
        Me.OldOptionAfterCaption.Location = New System.Drawing.Point(8, 160)
        Me.OldOptionAfterCaption.Name = "Label6"
        Me.OldOptionAfterCaption.Size = New System.Drawing.Size(60, 12)
        Me.OldOptionAfterCaption.TabIndex = 23
        Me.OldOptionAfterCaption.Text = "オプション後"
        '
        'OldTimeCaptionLabel
        '
        Me.OldTimeCaptionLabel.AutoSize = True
        Me.OldTimeCaptionLabel.Location = New System.Drawing.Point(8, 32)
        Me.OldTimeCaptionLabel.Name = "Label7"
        Me.OldTimeCaptionLabel.Size = New System.Drawing.Size(29, 12)
        Me.OldTimeCaptionLabel.TabIndex = 24
        Me.OldTimeCaptionLabel.Text = "時刻"
        '
        'NewTimeCaptionLabel
        '
        Me.NewTimeCaptionLabel.AutoSize = True
        Me.NewTimeCaptionLabel.Location = New System.Drawing.Point(288, 32)
        Me.NewTimeCaptionLabel.Name = "Label8"
        Me.NewTimeCaptionLabel.Size = New System.Drawing.Size(29, 12)
        Me.NewTimeCaptionLabel.TabIndex = 29
        Me.NewTimeCaptionLabel.Text = "時刻"
        '
        'NewOptionAfterCaption
        '
        Me.NewOptionAfterCaption.AutoSize = True
        Me.NewOptionAfterCaption.Location = New System.Drawing.Point(288, 160)
        Me.NewOptionAfterCaption.Name = "Label13"
        Me.NewOptionAfterCaption.Size = New System.Drawing.Size(60, 12)
        Me.NewOptionAfterCaption.TabIndex = 28
        Me.NewOptionAfterCaption.Text = "オプション後"
        '
        'NewOptionBeforeCaption
        '
        Me.NewOptionBeforeCaption.AutoSize = True
        Me.NewOptionBeforeCaption.Location = New System.Drawing.Point(288, 120)
        Me.NewOptionBeforeCaption.Name = "Label15"
        Me.NewOptionBeforeCaption.Size = New System.Drawing.Size(60, 12)
        Me.NewOptionBeforeCaption.TabIndex = 27
        Me.NewOptionBeforeCaption.Text = "オプション前"
        '
        'NewFileCaption
        '
        Me.NewFileCaption.AutoSize = True
        Me.NewFileCaption.Location = New System.Drawing.Point(288, 80)
        Me.NewFileCaption.Name = "Label16"
        Me.NewFileCaption.Size = New System.Drawing.Size(39, 12)
        Me.NewFileCaption.TabIndex = 26
        Me.NewFileCaption.Text = "ファイル"
        '
        'NewExeCaption
        '
        Me.NewExeCaption.AutoSize = True
        Me.NewExeCaption.Location = New System.Drawing.Point(288, 56)
        Me.NewExeCaption.Name = "Label17"
        Me.NewExeCaption.Size = New System.Drawing.Size(26, 12)
        Me.NewExeCaption.TabIndex = 25
        Me.NewExeCaption.Text = "EXE"
        '
        'WarningLabel
        '
        Me.WarningLabel.AutoSize = True
        Me.WarningLabel.BackColor = System.Drawing.Color.Yellow
        Me.WarningLabel.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.WarningLabel.ForeColor = System.Drawing.Color.Red
        Me.WarningLabel.Location = New System.Drawing.Point(8, 208)
        Me.WarningLabel.Name = "Label警告"
        Me.WarningLabel.Size = New System.Drawing.Size(329, 32)
        Me.WarningLabel.TabIndex = 30
        Me.WarningLabel.Text = """このオプションは """ & " & StrExeName2 & "" 専用なので""" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & " & vbCrLf & ""動" & _
            "作に支障がでる可能性があります"""
        '
        'OldLabelValueLabel
        '
        Me.OldLabelValueLabel.Location = New System.Drawing.Point(72, 104)
        Me.OldLabelValueLabel.Name = "Label前ラベル前P"
        Me.OldLabelValueLabel.Size = New System.Drawing.Size(184, 16)
        Me.OldLabelValueLabel.TabIndex = 31
        Me.OldLabelValueLabel.Text = "ラベル"
        '
        'NewLabelValueLabel
        '
        Me.NewLabelValueLabel.Location = New System.Drawing.Point(352, 104)
        Me.NewLabelValueLabel.Name = "Label前ラベル後pP"
        Me.NewLabelValueLabel.Size = New System.Drawing.Size(184, 16)
        Me.NewLabelValueLabel.TabIndex = 32
        Me.NewLabelValueLabel.Text = "ラベル"
        '
        'OldSubLabelValueLabel
        '
        Me.OldSubLabelValueLabel.Location = New System.Drawing.Point(72, 144)
        Me.OldSubLabelValueLabel.Name = "Label後ラベル前PP"
        Me.OldSubLabelValueLabel.Size = New System.Drawing.Size(184, 16)
        Me.OldSubLabelValueLabel.TabIndex = 33
        Me.OldSubLabelValueLabel.Text = "ラベル"
        '
        'NewSubLabelValueLabel
        '
        Me.NewSubLabelValueLabel.Location = New System.Drawing.Point(352, 144)
        Me.NewSubLabelValueLabel.Name = "Label後ラベル後P"
        Me.NewSubLabelValueLabel.Size = New System.Drawing.Size(184, 16)
        Me.NewSubLabelValueLabel.TabIndex = 34
        Me.NewSubLabelValueLabel.Text = "ラベル"
        '
        'ScheduleRegistrationForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(550, 330)
        Me.Controls.Add(Me.NewSubLabelValueLabel)
        Me.Controls.Add(Me.OldSubLabelValueLabel)
        Me.Controls.Add(Me.NewLabelValueLabel)
        Me.Controls.Add(Me.OldLabelValueLabel)
        Me.Controls.Add(Me.WarningLabel)
        Me.Controls.Add(Me.NewTimeCaptionLabel)
        Me.Controls.Add(Me.NewOptionAfterCaption)
        Me.Controls.Add(Me.NewOptionBeforeCaption)
        Me.Controls.Add(Me.NewFileCaption)
        Me.Controls.Add(Me.NewExeCaption)
        Me.Controls.Add(Me.OldTimeCaptionLabel)
        Me.Controls.Add(Me.OldOptionAfterCaption)
        Me.Controls.Add(Me.OldOptionBeforeCaption)
        Me.Controls.Add(Me.OldFileCaptionLabel)
        Me.Controls.Add(Me.OldExeCaptionLabel)
        Me.Controls.Add(Me.NewHeaderLabel)
        Me.Controls.Add(Me.OldHeaderLabel)
        Me.Controls.Add(Me.NoButton)
        Me.Controls.Add(Me.YesButton)
        Me.Controls.Add(Me.ArrowLabel5)
        Me.Controls.Add(Me.NewOptionArgsLabel)
        Me.Controls.Add(Me.NewOptionLabel)
        Me.Controls.Add(Me.MessageLabel)
        Me.Controls.Add(Me.ArrowLabel4)
        Me.Controls.Add(Me.ArrowLabel3)
        Me.Controls.Add(Me.ArrowLabel2)
        Me.Controls.Add(Me.ArrowLabel1)
        Me.Controls.Add(Me.OldOptionArgsLabel)
        Me.Controls.Add(Me.NewFileLabel)
        Me.Controls.Add(Me.NewExeLabel)
        Me.Controls.Add(Me.NewTimeLabel)
        Me.Controls.Add(Me.OldOptionLabel)
        Me.Controls.Add(Me.OldFileLabel)
        Me.Controls.Add(Me.OldExeLabel)
        Me.Controls.Add(Me.OldTimeLabel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Form登録前"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "登録"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents OldTimeLabel As System.Windows.Forms.Label
    Friend WithEvents OldExeLabel As System.Windows.Forms.Label
    Friend WithEvents OldFileLabel As System.Windows.Forms.Label
    Friend WithEvents OldOptionLabel As System.Windows.Forms.Label
    Friend WithEvents OldOptionArgsLabel As System.Windows.Forms.Label
    Friend WithEvents NewFileLabel As System.Windows.Forms.Label
    Friend WithEvents NewExeLabel As System.Windows.Forms.Label
    Friend WithEvents NewTimeLabel As System.Windows.Forms.Label
    Friend WithEvents ArrowLabel1 As System.Windows.Forms.Label
    Friend WithEvents ArrowLabel2 As System.Windows.Forms.Label
    Friend WithEvents ArrowLabel3 As System.Windows.Forms.Label
    Friend WithEvents ArrowLabel4 As System.Windows.Forms.Label
    Friend WithEvents MessageLabel As System.Windows.Forms.Label
    Friend WithEvents ArrowLabel5 As System.Windows.Forms.Label
    Friend WithEvents NewOptionArgsLabel As System.Windows.Forms.Label
    Friend WithEvents NewOptionLabel As System.Windows.Forms.Label
    Friend WithEvents YesButton As System.Windows.Forms.Button
    Friend WithEvents NoButton As System.Windows.Forms.Button
    Friend WithEvents OldHeaderLabel As System.Windows.Forms.Label
    Friend WithEvents NewHeaderLabel As System.Windows.Forms.Label
    Friend WithEvents OldExeCaptionLabel As System.Windows.Forms.Label
    Friend WithEvents OldFileCaptionLabel As System.Windows.Forms.Label
    Friend WithEvents OldOptionBeforeCaption As System.Windows.Forms.Label
    Friend WithEvents OldOptionAfterCaption As System.Windows.Forms.Label
    Friend WithEvents OldTimeCaptionLabel As System.Windows.Forms.Label
    Friend WithEvents NewTimeCaptionLabel As System.Windows.Forms.Label
    Friend WithEvents NewOptionAfterCaption As System.Windows.Forms.Label
    Friend WithEvents NewOptionBeforeCaption As System.Windows.Forms.Label
    Friend WithEvents NewFileCaption As System.Windows.Forms.Label
    Friend WithEvents NewExeCaption As System.Windows.Forms.Label
    Friend WithEvents WarningLabel As System.Windows.Forms.Label
    Friend WithEvents OldLabelValueLabel As System.Windows.Forms.Label
    Friend WithEvents NewLabelValueLabel As System.Windows.Forms.Label
    Friend WithEvents OldSubLabelValueLabel As System.Windows.Forms.Label
    Friend WithEvents NewSubLabelValueLabel As System.Windows.Forms.Label
End Class

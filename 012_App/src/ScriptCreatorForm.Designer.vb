<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ScriptCreatorForm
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
        Me.components = New System.ComponentModel.Container
        Me.SaveButton = New System.Windows.Forms.Button
        Me.LoadButton = New System.Windows.Forms.Button
        Me.RunButton = New System.Windows.Forms.Button
        Me.TextEditor = New System.Windows.Forms.TextBox
        Me.SaveDialog = New System.Windows.Forms.SaveFileDialog
        Me.OpenDialog = New System.Windows.Forms.OpenFileDialog
        Me.TopPanel = New System.Windows.Forms.Panel
        Me.MainTabControl = New System.Windows.Forms.TabControl
        Me.NewTab = New System.Windows.Forms.TabPage
        Me.TestRunButton = New System.Windows.Forms.Button
        Me.NewBatButton = New System.Windows.Forms.Button
        Me.NewJsButton = New System.Windows.Forms.Button
        Me.NewVbsButton = New System.Windows.Forms.Button
        Me.LoadTab = New System.Windows.Forms.TabPage
        Me.ClearButton = New System.Windows.Forms.Button
        Me.ExeTab = New System.Windows.Forms.TabPage
        Me.ExePanel = New System.Windows.Forms.Panel
        Me.QuoteCheck = New System.Windows.Forms.CheckBox
        Me.EnnRadio = New System.Windows.Forms.RadioButton
        Me.SlashRadio = New System.Windows.Forms.RadioButton
        Me.ExeFullNameLabel = New System.Windows.Forms.Label
        Me.ExeComboBox = New System.Windows.Forms.ComboBox
        Me.ExeNameLabel = New System.Windows.Forms.Label
        Me.FileTab = New System.Windows.Forms.TabPage
        Me.FilePanel = New System.Windows.Forms.Panel
        Me.QuoteCheck2 = New System.Windows.Forms.CheckBox
        Me.EnnRadio2 = New System.Windows.Forms.RadioButton
        Me.SlashRadio2 = New System.Windows.Forms.RadioButton
        Me.FileComboBox = New System.Windows.Forms.ComboBox
        Me.FileFullNameLabel = New System.Windows.Forms.Label
        Me.FileNameLabel = New System.Windows.Forms.Label
        Me.ResizeLabel = New System.Windows.Forms.Label
        Me.HintTooltip = New System.Windows.Forms.ToolTip(Me.components)
        Me.ManualButton = New System.Windows.Forms.Button
        Me.TopPanel.SuspendLayout()
        Me.MainTabControl.SuspendLayout()
        Me.NewTab.SuspendLayout()
        Me.LoadTab.SuspendLayout()
        Me.ExeTab.SuspendLayout()
        Me.ExePanel.SuspendLayout()
        Me.FileTab.SuspendLayout()
        Me.FilePanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'SaveButton
        '
        Me.SaveButton.Location = New System.Drawing.Point(328, 16)
        Me.SaveButton.Name = "Button保存"
        Me.SaveButton.Size = New System.Drawing.Size(96, 56)
        Me.SaveButton.TabIndex = 7
        Me.SaveButton.Text = "テキスト保存"
        Me.SaveButton.UseVisualStyleBackColor = True
        '
        'LoadButton
        '
        Me.LoadButton.Location = New System.Drawing.Point(224, 16)
        Me.LoadButton.Name = "Button読込"
        Me.LoadButton.Size = New System.Drawing.Size(96, 56)
        Me.LoadButton.TabIndex = 6
        Me.LoadButton.Text = "テキスト読込"
        Me.LoadButton.UseVisualStyleBackColor = True
        '
        'RunButton
        '
        Me.RunButton.Location = New System.Drawing.Point(8, 16)
        Me.RunButton.Name = "Button実行"
        Me.RunButton.Size = New System.Drawing.Size(96, 56)
        Me.RunButton.TabIndex = 5
        Me.RunButton.Text = " 実行試験"
        Me.RunButton.UseVisualStyleBackColor = True
        '
        'TextEditor
        '
        Me.TextEditor.Font = New System.Drawing.Font("MS UI Gothic", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.TextEditor.Location = New System.Drawing.Point(0, 0)
        Me.TextEditor.Multiline = True
        Me.TextEditor.Name = "TextBox1"
        Me.TextEditor.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.TextEditor.Size = New System.Drawing.Size(560, 80)
        Me.TextEditor.TabIndex = 4
        Me.TextEditor.WordWrap = False
        '
        'OpenDialog
        '
        Me.OpenDialog.FileName = "OpenFileDialog1"
        '
        'TopPanel
        '
        Me.TopPanel.Controls.Add(Me.MainTabControl)
        Me.TopPanel.Location = New System.Drawing.Point(0, 80)
        Me.TopPanel.Name = "Panel1"
        Me.TopPanel.Size = New System.Drawing.Size(560, 136)
        Me.TopPanel.TabIndex = 8
        '
        'MainTabControl
        '
        Me.MainTabControl.Controls.Add(Me.NewTab)
        Me.MainTabControl.Controls.Add(Me.LoadTab)
        Me.MainTabControl.Controls.Add(Me.ExeTab)
        Me.MainTabControl.Controls.Add(Me.FileTab)
        Me.MainTabControl.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.MainTabControl.Location = New System.Drawing.Point(0, 8)
        Me.MainTabControl.Name = "TabControl1"
        Me.MainTabControl.SelectedIndex = 0
        Me.MainTabControl.Size = New System.Drawing.Size(560, 128)
        Me.MainTabControl.TabIndex = 8
        '
        'NewTab
        '
        Me.NewTab.Controls.Add(Me.ManualButton)
        Me.NewTab.Controls.Add(Me.TestRunButton)
        Me.NewTab.Controls.Add(Me.NewBatButton)
        Me.NewTab.Controls.Add(Me.NewJsButton)
        Me.NewTab.Controls.Add(Me.NewVbsButton)
        Me.NewTab.Location = New System.Drawing.Point(4, 26)
        Me.NewTab.Name = "TabPage新規"
        Me.NewTab.Size = New System.Drawing.Size(552, 90)
        Me.NewTab.TabIndex = 3
        Me.NewTab.Text = "新規作成"
        Me.NewTab.UseVisualStyleBackColor = True
        '
        'TestRunButton
        '
        Me.TestRunButton.Location = New System.Drawing.Point(8, 16)
        Me.TestRunButton.Name = "Button実行試験"
        Me.TestRunButton.Size = New System.Drawing.Size(96, 56)
        Me.TestRunButton.TabIndex = 10
        Me.TestRunButton.Text = " 実行試験"
        Me.TestRunButton.UseVisualStyleBackColor = True
        '
        'NewBatButton
        '
        Me.NewBatButton.Location = New System.Drawing.Point(120, 16)
        Me.NewBatButton.Name = "Button新規bat"
        Me.NewBatButton.Size = New System.Drawing.Size(96, 56)
        Me.NewBatButton.TabIndex = 9
        Me.NewBatButton.Text = "新規 バッチ" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Bat"
        Me.NewBatButton.UseVisualStyleBackColor = True
        '
        'NewJsButton
        '
        Me.NewJsButton.Location = New System.Drawing.Point(328, 16)
        Me.NewJsButton.Name = "Button新規js"
        Me.NewJsButton.Size = New System.Drawing.Size(96, 56)
        Me.NewJsButton.TabIndex = 11
        Me.NewJsButton.Text = "新規 ＪＳ" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & " jscript"
        Me.NewJsButton.UseVisualStyleBackColor = True
        '
        'NewVbsButton
        '
        Me.NewVbsButton.Location = New System.Drawing.Point(224, 16)
        Me.NewVbsButton.Name = "Button新規vbs"
        Me.NewVbsButton.Size = New System.Drawing.Size(96, 56)
        Me.NewVbsButton.TabIndex = 10
        Me.NewVbsButton.Text = "新規 ＶＢＳ" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "vbscript"
        Me.NewVbsButton.UseVisualStyleBackColor = True
        '
        'LoadTab
        '
        Me.LoadTab.Controls.Add(Me.ClearButton)
        Me.LoadTab.Controls.Add(Me.RunButton)
        Me.LoadTab.Controls.Add(Me.SaveButton)
        Me.LoadTab.Controls.Add(Me.LoadButton)
        Me.LoadTab.Location = New System.Drawing.Point(4, 26)
        Me.LoadTab.Name = "TabPage読み込み"
        Me.LoadTab.Padding = New System.Windows.Forms.Padding(3)
        Me.LoadTab.Size = New System.Drawing.Size(552, 90)
        Me.LoadTab.TabIndex = 0
        Me.LoadTab.Text = "読込保存"
        Me.LoadTab.UseVisualStyleBackColor = True
        '
        'ClearButton
        '
        Me.ClearButton.Location = New System.Drawing.Point(120, 16)
        Me.ClearButton.Name = "Buttonクリア"
        Me.ClearButton.Size = New System.Drawing.Size(96, 56)
        Me.ClearButton.TabIndex = 8
        Me.ClearButton.Text = "テキストクリア"
        Me.ClearButton.UseVisualStyleBackColor = True
        '
        'ExeTab
        '
        Me.ExeTab.Controls.Add(Me.ExePanel)
        Me.ExeTab.Controls.Add(Me.ExeFullNameLabel)
        Me.ExeTab.Controls.Add(Me.ExeComboBox)
        Me.ExeTab.Controls.Add(Me.ExeNameLabel)
        Me.ExeTab.Location = New System.Drawing.Point(4, 26)
        Me.ExeTab.Name = "TabPageEXEセット"
        Me.ExeTab.Padding = New System.Windows.Forms.Padding(3)
        Me.ExeTab.Size = New System.Drawing.Size(552, 98)
        Me.ExeTab.TabIndex = 1
        Me.ExeTab.Text = "EXEセット"
        Me.ExeTab.UseVisualStyleBackColor = True
        '
        'ExePanel
        '
        Me.ExePanel.Controls.Add(Me.QuoteCheck)
        Me.ExePanel.Controls.Add(Me.EnnRadio)
        Me.ExePanel.Controls.Add(Me.SlashRadio)
        Me.ExePanel.Location = New System.Drawing.Point(472, 0)
        Me.ExePanel.Name = "PanelEXE"
        Me.ExePanel.Size = New System.Drawing.Size(72, 56)
        Me.ExePanel.TabIndex = 32
        '
        'QuoteCheck
        '
        Me.QuoteCheck.AutoSize = True
        Me.QuoteCheck.Location = New System.Drawing.Point(8, 32)
        Me.QuoteCheck.Name = "CheckBoxWQで挟む"
        Me.QuoteCheck.Size = New System.Drawing.Size(59, 20)
        Me.QuoteCheck.TabIndex = 31
        Me.QuoteCheck.Text = """挟"""
        Me.QuoteCheck.UseVisualStyleBackColor = True
        '
        'EnnRadio
        '
        Me.EnnRadio.AutoSize = True
        Me.EnnRadio.Location = New System.Drawing.Point(8, 0)
        Me.EnnRadio.Name = "RadioButtonEnn"
        Me.EnnRadio.Size = New System.Drawing.Size(42, 20)
        Me.EnnRadio.TabIndex = 27
        Me.EnnRadio.TabStop = True
        Me.EnnRadio.Text = "￥"
        Me.EnnRadio.UseVisualStyleBackColor = True
        '
        'SlashRadio
        '
        Me.SlashRadio.AutoSize = True
        Me.SlashRadio.Location = New System.Drawing.Point(8, 16)
        Me.SlashRadio.Name = "RadioButtonSlash"
        Me.SlashRadio.Size = New System.Drawing.Size(42, 20)
        Me.SlashRadio.TabIndex = 28
        Me.SlashRadio.TabStop = True
        Me.SlashRadio.Text = "／"
        Me.SlashRadio.UseVisualStyleBackColor = True
        '
        'ExeFullNameLabel
        '
        Me.ExeFullNameLabel.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ExeFullNameLabel.Location = New System.Drawing.Point(0, 64)
        Me.ExeFullNameLabel.Name = "LabelEXEFullName"
        Me.ExeFullNameLabel.Size = New System.Drawing.Size(392, 32)
        Me.ExeFullNameLabel.TabIndex = 26
        Me.ExeFullNameLabel.Text = "...."
        '
        'ExeComboBox
        '
        Me.ExeComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ExeComboBox.Font = New System.Drawing.Font("MS UI Gothic", 14.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ExeComboBox.FormattingEnabled = True
        Me.ExeComboBox.Items.AddRange(New Object() {"壱弐参四伍六七八九拾壱弐参四伍六七八九拾", "壱弐参四伍六七八九拾壱弐参四伍六七八九拾"})
        Me.ExeComboBox.Location = New System.Drawing.Point(16, 8)
        Me.ExeComboBox.Name = "ComboBoxExe"
        Me.ExeComboBox.Size = New System.Drawing.Size(424, 27)
        Me.ExeComboBox.TabIndex = 23
        '
        'ExeNameLabel
        '
        Me.ExeNameLabel.AutoSize = True
        Me.ExeNameLabel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.ExeNameLabel.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ExeNameLabel.Location = New System.Drawing.Point(8, 48)
        Me.ExeNameLabel.Name = "LabelEXENameのみ"
        Me.ExeNameLabel.Size = New System.Drawing.Size(15, 14)
        Me.ExeNameLabel.TabIndex = 25
        Me.ExeNameLabel.Text = "...."
        '
        'FileTab
        '
        Me.FileTab.Controls.Add(Me.FilePanel)
        Me.FileTab.Controls.Add(Me.FileComboBox)
        Me.FileTab.Controls.Add(Me.FileFullNameLabel)
        Me.FileTab.Controls.Add(Me.FileNameLabel)
        Me.FileTab.Location = New System.Drawing.Point(4, 26)
        Me.FileTab.Name = "TabPageFileセット"
        Me.FileTab.Size = New System.Drawing.Size(552, 90)
        Me.FileTab.TabIndex = 2
        Me.FileTab.Text = "Fileセット"
        Me.FileTab.UseVisualStyleBackColor = True
        '
        'FilePanel
        '
        Me.FilePanel.Controls.Add(Me.QuoteCheck2)
        Me.FilePanel.Controls.Add(Me.EnnRadio2)
        Me.FilePanel.Controls.Add(Me.SlashRadio2)
        Me.FilePanel.Location = New System.Drawing.Point(480, 8)
        Me.FilePanel.Name = "PanelFile"
        Me.FilePanel.Size = New System.Drawing.Size(72, 56)
        Me.FilePanel.TabIndex = 33
        '
        'QuoteCheck2
        '
        Me.QuoteCheck2.AutoSize = True
        Me.QuoteCheck2.Location = New System.Drawing.Point(8, 32)
        Me.QuoteCheck2.Name = "CheckBoxWQで挟む2"
        Me.QuoteCheck2.Size = New System.Drawing.Size(59, 20)
        Me.QuoteCheck2.TabIndex = 32
        Me.QuoteCheck2.Text = """挟"""
        Me.QuoteCheck2.UseVisualStyleBackColor = True
        '
        'EnnRadio2
        '
        Me.EnnRadio2.AutoSize = True
        Me.EnnRadio2.Checked = True
        Me.EnnRadio2.Location = New System.Drawing.Point(8, 0)
        Me.EnnRadio2.Name = "RadioButtonEnn2"
        Me.EnnRadio2.Size = New System.Drawing.Size(42, 20)
        Me.EnnRadio2.TabIndex = 29
        Me.EnnRadio2.TabStop = True
        Me.EnnRadio2.Text = "￥"
        Me.EnnRadio2.UseVisualStyleBackColor = True
        '
        'SlashRadio2
        '
        Me.SlashRadio2.AutoSize = True
        Me.SlashRadio2.Location = New System.Drawing.Point(8, 16)
        Me.SlashRadio2.Name = "RadioButtonSlash2"
        Me.SlashRadio2.Size = New System.Drawing.Size(42, 20)
        Me.SlashRadio2.TabIndex = 30
        Me.SlashRadio2.Text = "／"
        Me.SlashRadio2.UseVisualStyleBackColor = True
        '
        'FileComboBox
        '
        Me.FileComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.FileComboBox.Font = New System.Drawing.Font("MS UI Gothic", 14.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FileComboBox.FormattingEnabled = True
        Me.FileComboBox.Items.AddRange(New Object() {"壱弐参四伍六七八九拾壱弐参四伍六七八九拾", "壱弐参四伍六七八九拾壱弐参四伍六七八九拾"})
        Me.FileComboBox.Location = New System.Drawing.Point(16, 8)
        Me.FileComboBox.Name = "ComboBoxFile"
        Me.FileComboBox.Size = New System.Drawing.Size(432, 27)
        Me.FileComboBox.TabIndex = 24
        '
        'FileFullNameLabel
        '
        Me.FileFullNameLabel.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FileFullNameLabel.Location = New System.Drawing.Point(0, 64)
        Me.FileFullNameLabel.Name = "LabelFileFullName"
        Me.FileFullNameLabel.Size = New System.Drawing.Size(384, 32)
        Me.FileFullNameLabel.TabIndex = 28
        Me.FileFullNameLabel.Text = "...."
        '
        'FileNameLabel
        '
        Me.FileNameLabel.AutoSize = True
        Me.FileNameLabel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.FileNameLabel.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FileNameLabel.Location = New System.Drawing.Point(8, 48)
        Me.FileNameLabel.Name = "LabelFileNameのみ"
        Me.FileNameLabel.Size = New System.Drawing.Size(15, 14)
        Me.FileNameLabel.TabIndex = 27
        Me.FileNameLabel.Text = "...."
        '
        'ResizeLabel
        '
        Me.ResizeLabel.BackColor = System.Drawing.Color.Yellow
        Me.ResizeLabel.Font = New System.Drawing.Font("MS UI Gothic", 30.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ResizeLabel.ForeColor = System.Drawing.Color.Red
        Me.ResizeLabel.Location = New System.Drawing.Point(560, 144)
        Me.ResizeLabel.Name = "Label大きさ"
        Me.ResizeLabel.Size = New System.Drawing.Size(56, 56)
        Me.ResizeLabel.TabIndex = 9
        Me.ResizeLabel.Text = "⇔"
        Me.ResizeLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.HintTooltip.SetToolTip(Me.ResizeLabel, "ここをドラッグすると" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "この画面の大きさを変更できます")
        '
        'ManualButton
        '
        Me.ManualButton.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ManualButton.Location = New System.Drawing.Point(432, 16)
        Me.ManualButton.Name = "Button説明書"
        Me.ManualButton.Size = New System.Drawing.Size(96, 56)
        Me.ManualButton.TabIndex = 10
        Me.ManualButton.Text = "説明書"
        Me.ManualButton.UseVisualStyleBackColor = True
        '
        'ScriptCreatorForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(618, 218)
        Me.Controls.Add(Me.ResizeLabel)
        Me.Controls.Add(Me.TopPanel)
        Me.Controls.Add(Me.TextEditor)
        Me.MaximizeBox = False
        Me.Name = "FormBat作成"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "スクリプト作成"
        Me.TopPanel.ResumeLayout(False)
        Me.MainTabControl.ResumeLayout(False)
        Me.NewTab.ResumeLayout(False)
        Me.LoadTab.ResumeLayout(False)
        Me.ExeTab.ResumeLayout(False)
        Me.ExeTab.PerformLayout()
        Me.ExePanel.ResumeLayout(False)
        Me.ExePanel.PerformLayout()
        Me.FileTab.ResumeLayout(False)
        Me.FileTab.PerformLayout()
        Me.FilePanel.ResumeLayout(False)
        Me.FilePanel.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents SaveButton As System.Windows.Forms.Button
    Friend WithEvents LoadButton As System.Windows.Forms.Button
    Friend WithEvents RunButton As System.Windows.Forms.Button
    Friend WithEvents TextEditor As System.Windows.Forms.TextBox
    Friend WithEvents SaveDialog As System.Windows.Forms.SaveFileDialog
    Friend WithEvents OpenDialog As System.Windows.Forms.OpenFileDialog
    Friend WithEvents TopPanel As System.Windows.Forms.Panel
    Friend WithEvents ResizeLabel As System.Windows.Forms.Label
    Friend WithEvents FileComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents ExeComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents ExeFullNameLabel As System.Windows.Forms.Label
    Friend WithEvents ExeNameLabel As System.Windows.Forms.Label
    Friend WithEvents MainTabControl As System.Windows.Forms.TabControl
    Friend WithEvents LoadTab As System.Windows.Forms.TabPage
    Friend WithEvents ExeTab As System.Windows.Forms.TabPage
    Friend WithEvents FileTab As System.Windows.Forms.TabPage
    Friend WithEvents FileFullNameLabel As System.Windows.Forms.Label
    Friend WithEvents FileNameLabel As System.Windows.Forms.Label
    Friend WithEvents ClearButton As System.Windows.Forms.Button
    Friend WithEvents NewJsButton As System.Windows.Forms.Button
    Friend WithEvents NewVbsButton As System.Windows.Forms.Button
    Friend WithEvents NewBatButton As System.Windows.Forms.Button
    Friend WithEvents NewTab As System.Windows.Forms.TabPage
    Friend WithEvents SlashRadio As System.Windows.Forms.RadioButton
    Friend WithEvents EnnRadio As System.Windows.Forms.RadioButton
    Friend WithEvents SlashRadio2 As System.Windows.Forms.RadioButton
    Friend WithEvents EnnRadio2 As System.Windows.Forms.RadioButton
    Friend WithEvents QuoteCheck As System.Windows.Forms.CheckBox
    Friend WithEvents QuoteCheck2 As System.Windows.Forms.CheckBox
    Friend WithEvents TestRunButton As System.Windows.Forms.Button
    Friend WithEvents HintTooltip As System.Windows.Forms.ToolTip
    Friend WithEvents ExePanel As System.Windows.Forms.Panel
    Friend WithEvents FilePanel As System.Windows.Forms.Panel
    Friend WithEvents ManualButton As System.Windows.Forms.Button
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ResetForm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ResetForm))
        Me.CleanupTimer = New System.Windows.Forms.Timer(Me.components)
        Me.TranslucentViewerCheckBox = New System.Windows.Forms.CheckBox()
        Me.ShortcutCheckBox = New System.Windows.Forms.CheckBox()
        Me.AnythingSaveCheckBox = New System.Windows.Forms.CheckBox()
        Me.StartupTimeCheckBox = New System.Windows.Forms.CheckBox()
        Me.BackupAllCheckBox = New System.Windows.Forms.CheckBox()
        Me.SelectionPanel = New System.Windows.Forms.Panel()
        Me.OptionsGroupBox = New System.Windows.Forms.GroupBox()
        Me.ScriptFilesCheckBox = New System.Windows.Forms.CheckBox()
        Me.CrossWinCopyCheckBox = New System.Windows.Forms.CheckBox()
        Me.CopyFilesCheckBox = New System.Windows.Forms.CheckBox()
        Me.DeleteAllRadio = New System.Windows.Forms.RadioButton()
        Me.DeleteCheckedRadio = New System.Windows.Forms.RadioButton()
        Me.DeleteStartupRadio = New System.Windows.Forms.RadioButton()
        Me.StartButton = New System.Windows.Forms.Button()
        Me.UnzipFolderCheckBox = New System.Windows.Forms.CheckBox()
        Me.SelectionPanel.SuspendLayout()
        Me.OptionsGroupBox.SuspendLayout()
        Me.SuspendLayout()
        '
        'CleanupTimer
        '
        Me.CleanupTimer.Interval = 5000
        '
        'TranslucentViewerCheckBox
        '
        Me.TranslucentViewerCheckBox.AutoSize = True
        Me.TranslucentViewerCheckBox.Checked = True
        Me.TranslucentViewerCheckBox.CheckState = System.Windows.Forms.CheckState.Checked
        Me.TranslucentViewerCheckBox.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.TranslucentViewerCheckBox.Location = New System.Drawing.Point(24, 56)
        Me.TranslucentViewerCheckBox.Name = "CheckBox半透明Viewer設定_"
        Me.TranslucentViewerCheckBox.Size = New System.Drawing.Size(152, 20)
        Me.TranslucentViewerCheckBox.TabIndex = 0
        Me.TranslucentViewerCheckBox.Text = "半透明Viewer設定"
        Me.TranslucentViewerCheckBox.UseVisualStyleBackColor = True
        '
        'ShortcutCheckBox
        '
        Me.ShortcutCheckBox.AutoSize = True
        Me.ShortcutCheckBox.Checked = True
        Me.ShortcutCheckBox.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ShortcutCheckBox.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ShortcutCheckBox.Location = New System.Drawing.Point(24, 88)
        Me.ShortcutCheckBox.Name = "CheckBoxショートカット短切_"
        Me.ShortcutCheckBox.Size = New System.Drawing.Size(135, 20)
        Me.ShortcutCheckBox.TabIndex = 1
        Me.ShortcutCheckBox.Text = "ショートカット短切"
        Me.ShortcutCheckBox.UseVisualStyleBackColor = True
        '
        'AnythingSaveCheckBox
        '
        Me.AnythingSaveCheckBox.AutoSize = True
        Me.AnythingSaveCheckBox.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.AnythingSaveCheckBox.Location = New System.Drawing.Point(208, 56)
        Me.AnythingSaveCheckBox.Name = "CheckBoxなんでも保存フォルダ_"
        Me.AnythingSaveCheckBox.Size = New System.Drawing.Size(158, 20)
        Me.AnythingSaveCheckBox.TabIndex = 3
        Me.AnythingSaveCheckBox.Text = "なんでも保存フォルダ"
        Me.AnythingSaveCheckBox.UseVisualStyleBackColor = True
        '
        'StartupTimeCheckBox
        '
        Me.StartupTimeCheckBox.AutoSize = True
        Me.StartupTimeCheckBox.Checked = True
        Me.StartupTimeCheckBox.CheckState = System.Windows.Forms.CheckState.Checked
        Me.StartupTimeCheckBox.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.StartupTimeCheckBox.Location = New System.Drawing.Point(24, 24)
        Me.StartupTimeCheckBox.Name = "CheckBox起動時刻管理設定"
        Me.StartupTimeCheckBox.Size = New System.Drawing.Size(155, 20)
        Me.StartupTimeCheckBox.TabIndex = 4
        Me.StartupTimeCheckBox.Text = "起動時刻管理設定"
        Me.StartupTimeCheckBox.UseVisualStyleBackColor = True
        '
        'BackupAllCheckBox
        '
        Me.BackupAllCheckBox.AutoSize = True
        Me.BackupAllCheckBox.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.BackupAllCheckBox.Location = New System.Drawing.Point(208, 24)
        Me.BackupAllCheckBox.Name = "CheckBox予備保存全設定_"
        Me.BackupAllCheckBox.Size = New System.Drawing.Size(139, 20)
        Me.BackupAllCheckBox.TabIndex = 5
        Me.BackupAllCheckBox.Text = "予備保存全設定"
        Me.BackupAllCheckBox.UseVisualStyleBackColor = True
        '
        'SelectionPanel
        '
        Me.SelectionPanel.Controls.Add(Me.OptionsGroupBox)
        Me.SelectionPanel.Location = New System.Drawing.Point(0, 96)
        Me.SelectionPanel.Name = "Panel選択"
        Me.SelectionPanel.Size = New System.Drawing.Size(400, 208)
        Me.SelectionPanel.TabIndex = 6
        '
        'OptionsGroupBox
        '
        Me.OptionsGroupBox.Controls.Add(Me.ScriptFilesCheckBox)
        Me.OptionsGroupBox.Controls.Add(Me.UnzipFolderCheckBox)
        Me.OptionsGroupBox.Controls.Add(Me.CrossWinCopyCheckBox)
        Me.OptionsGroupBox.Controls.Add(Me.StartupTimeCheckBox)
        Me.OptionsGroupBox.Controls.Add(Me.BackupAllCheckBox)
        Me.OptionsGroupBox.Controls.Add(Me.CopyFilesCheckBox)
        Me.OptionsGroupBox.Controls.Add(Me.TranslucentViewerCheckBox)
        Me.OptionsGroupBox.Controls.Add(Me.AnythingSaveCheckBox)
        Me.OptionsGroupBox.Controls.Add(Me.ShortcutCheckBox)
        Me.OptionsGroupBox.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.OptionsGroupBox.Location = New System.Drawing.Point(8, 8)
        Me.OptionsGroupBox.Name = "GroupBox1"
        Me.OptionsGroupBox.Size = New System.Drawing.Size(376, 184)
        Me.OptionsGroupBox.TabIndex = 11
        Me.OptionsGroupBox.TabStop = False
        Me.OptionsGroupBox.Text = "　　　　　　－－－　削除する項目　－－－"
        '
        'ScriptFilesCheckBox
        '
        Me.ScriptFilesCheckBox.AutoSize = True
        Me.ScriptFilesCheckBox.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ScriptFilesCheckBox.Location = New System.Drawing.Point(208, 120)
        Me.ScriptFilesCheckBox.Name = "CheckBoxScriptFiles"
        Me.ScriptFilesCheckBox.Size = New System.Drawing.Size(145, 20)
        Me.ScriptFilesCheckBox.TabIndex = 12
        Me.ScriptFilesCheckBox.Text = "ScriptFilesフォルダ"
        Me.ScriptFilesCheckBox.UseVisualStyleBackColor = True
        '
        'CrossWinCopyCheckBox
        '
        Me.CrossWinCopyCheckBox.AutoSize = True
        Me.CrossWinCopyCheckBox.Enabled = False
        Me.CrossWinCopyCheckBox.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.CrossWinCopyCheckBox.Location = New System.Drawing.Point(24, 152)
        Me.CrossWinCopyCheckBox.Name = "CheckBox異Win間Copyフォルダ"
        Me.CrossWinCopyCheckBox.Size = New System.Drawing.Size(197, 20)
        Me.CrossWinCopyCheckBox.TabIndex = 11
        Me.CrossWinCopyCheckBox.Text = "異Windows間Copyフォルダ"
        Me.CrossWinCopyCheckBox.UseVisualStyleBackColor = True
        '
        'CopyFilesCheckBox
        '
        Me.CopyFilesCheckBox.AutoSize = True
        Me.CopyFilesCheckBox.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.CopyFilesCheckBox.Location = New System.Drawing.Point(208, 88)
        Me.CopyFilesCheckBox.Name = "CheckBoxCopyFiles_"
        Me.CopyFilesCheckBox.Size = New System.Drawing.Size(139, 20)
        Me.CopyFilesCheckBox.TabIndex = 2
        Me.CopyFilesCheckBox.Text = "CopyFilesフォルダ"
        Me.CopyFilesCheckBox.UseVisualStyleBackColor = True
        '
        'DeleteAllRadio
        '
        Me.DeleteAllRadio.AutoSize = True
        Me.DeleteAllRadio.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.DeleteAllRadio.Location = New System.Drawing.Point(16, 72)
        Me.DeleteAllRadio.Name = "RadioButton全部削除"
        Me.DeleteAllRadio.Size = New System.Drawing.Size(212, 20)
        Me.DeleteAllRadio.TabIndex = 7
        Me.DeleteAllRadio.Text = "全部削除 (解凍直後に戻す)"
        Me.DeleteAllRadio.UseVisualStyleBackColor = True
        '
        'DeleteCheckedRadio
        '
        Me.DeleteCheckedRadio.AutoSize = True
        Me.DeleteCheckedRadio.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.DeleteCheckedRadio.Location = New System.Drawing.Point(16, 40)
        Me.DeleteCheckedRadio.Name = "RadioButtonチェック項目のみ削除"
        Me.DeleteCheckedRadio.Size = New System.Drawing.Size(160, 20)
        Me.DeleteCheckedRadio.TabIndex = 8
        Me.DeleteCheckedRadio.Text = "チェック項目のみ削除"
        Me.DeleteCheckedRadio.UseVisualStyleBackColor = True
        '
        'DeleteStartupRadio
        '
        Me.DeleteStartupRadio.AutoSize = True
        Me.DeleteStartupRadio.Checked = True
        Me.DeleteStartupRadio.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.DeleteStartupRadio.Location = New System.Drawing.Point(16, 8)
        Me.DeleteStartupRadio.Name = "RadioButton起動時刻管理設定のみ削除"
        Me.DeleteStartupRadio.Size = New System.Drawing.Size(213, 20)
        Me.DeleteStartupRadio.TabIndex = 9
        Me.DeleteStartupRadio.TabStop = True
        Me.DeleteStartupRadio.Text = "起動時刻管理設定のみ削除"
        Me.DeleteStartupRadio.UseVisualStyleBackColor = True
        '
        'StartButton
        '
        Me.StartButton.Font = New System.Drawing.Font("MS UI Gothic", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.StartButton.ForeColor = System.Drawing.Color.Red
        Me.StartButton.Location = New System.Drawing.Point(240, 8)
        Me.StartButton.Name = "Button削除開始"
        Me.StartButton.Size = New System.Drawing.Size(144, 56)
        Me.StartButton.TabIndex = 10
        Me.StartButton.Text = "削除開始"
        Me.StartButton.UseVisualStyleBackColor = True
        '
        'UnzipFolderCheckBox
        '
        Me.UnzipFolderCheckBox.AutoSize = True
        Me.UnzipFolderCheckBox.Enabled = False
        Me.UnzipFolderCheckBox.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.UnzipFolderCheckBox.Location = New System.Drawing.Point(24, 120)
        Me.UnzipFolderCheckBox.Name = "CheckBox解凍フォルダ"
        Me.UnzipFolderCheckBox.Size = New System.Drawing.Size(180, 20)
        Me.UnzipFolderCheckBox.TabIndex = 13
        Me.UnzipFolderCheckBox.Text = "解凍フォルダ(現在不可)"
        Me.UnzipFolderCheckBox.UseVisualStyleBackColor = True
        '
        'ResetForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(395, 323)
        Me.Controls.Add(Me.StartButton)
        Me.Controls.Add(Me.DeleteStartupRadio)
        Me.Controls.Add(Me.DeleteCheckedRadio)
        Me.Controls.Add(Me.DeleteAllRadio)
        Me.Controls.Add(Me.SelectionPanel)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Form1"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "設定リセット"
        Me.SelectionPanel.ResumeLayout(False)
        Me.OptionsGroupBox.ResumeLayout(False)
        Me.OptionsGroupBox.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents CleanupTimer As System.Windows.Forms.Timer
    Friend WithEvents TranslucentViewerCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents ShortcutCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents AnythingSaveCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents StartupTimeCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents BackupAllCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents SelectionPanel As System.Windows.Forms.Panel
    Friend WithEvents DeleteAllRadio As System.Windows.Forms.RadioButton
    Friend WithEvents DeleteCheckedRadio As System.Windows.Forms.RadioButton
    Friend WithEvents DeleteStartupRadio As System.Windows.Forms.RadioButton
    Friend WithEvents StartButton As System.Windows.Forms.Button
    Friend WithEvents OptionsGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents CrossWinCopyCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents CopyFilesCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents ScriptFilesCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents UnzipFolderCheckBox As System.Windows.Forms.CheckBox

End Class

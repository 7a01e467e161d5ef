<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class NameSelectionForm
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
        Me.FolderComboBox = New System.Windows.Forms.ComboBox()
        Me.MessageLabel = New System.Windows.Forms.Label()
        Me.SelectButton = New System.Windows.Forms.Button()
        Me.ForceExitButton = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'ComboBoxFolda
        '
        Me.FolderComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.FolderComboBox.Font = New System.Drawing.Font("MS UI Gothic", 15.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FolderComboBox.FormattingEnabled = True
        Me.FolderComboBox.Items.AddRange(New Object() {"壱弐参四伍六七八九拾壱弐参四伍六七八九拾", "壱弐参四伍六七八九拾壱弐参四伍六七八九拾"})
        Me.FolderComboBox.Location = New System.Drawing.Point(8, 8)
        Me.FolderComboBox.Name = "ComboBoxFolda"
        Me.FolderComboBox.Size = New System.Drawing.Size(456, 28)
        Me.FolderComboBox.TabIndex = 23
        '
        'Label1
        '
        Me.MessageLabel.AutoSize = True
        Me.MessageLabel.Font = New System.Drawing.Font("MS UI Gothic", 15.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.MessageLabel.Location = New System.Drawing.Point(16, 48)
        Me.MessageLabel.Name = "Label1"
        Me.MessageLabel.Size = New System.Drawing.Size(465, 60)
        Me.MessageLabel.TabIndex = 24
        Me.MessageLabel.Text = "設定修正を5回試行してみましたが修正に失敗しました" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "お気の毒ですが、現在の設定は復活できませんでした" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "予" & _
            "備保存設定の内、1つを選択して読み込み直して下さい"
        '
        'Button選択
        '
        Me.SelectButton.Font = New System.Drawing.Font("MS UI Gothic", 15.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.SelectButton.Location = New System.Drawing.Point(192, 120)
        Me.SelectButton.Name = "Button選択"
        Me.SelectButton.Size = New System.Drawing.Size(128, 56)
        Me.SelectButton.TabIndex = 25
        Me.SelectButton.Text = "選択"
        Me.SelectButton.UseVisualStyleBackColor = True
        '
        'Button強制終了
        '
        Me.ForceExitButton.Font = New System.Drawing.Font("MS UI Gothic", 15.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ForceExitButton.ForeColor = System.Drawing.Color.Red
        Me.ForceExitButton.Location = New System.Drawing.Point(336, 120)
        Me.ForceExitButton.Name = "Button強制終了"
        Me.ForceExitButton.Size = New System.Drawing.Size(128, 56)
        Me.ForceExitButton.TabIndex = 26
        Me.ForceExitButton.Text = "強制終了"
        Me.ForceExitButton.UseVisualStyleBackColor = True
        '
        'Form名前選択
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(488, 191)
        Me.ControlBox = False
        Me.Controls.Add(Me.ForceExitButton)
        Me.Controls.Add(Me.SelectButton)
        Me.Controls.Add(Me.MessageLabel)
        Me.Controls.Add(Me.FolderComboBox)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Name = "Form名前選択"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "名前選択"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents FolderComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents MessageLabel As System.Windows.Forms.Label
    Friend WithEvents SelectButton As System.Windows.Forms.Button
    Friend WithEvents ForceExitButton As System.Windows.Forms.Button
End Class

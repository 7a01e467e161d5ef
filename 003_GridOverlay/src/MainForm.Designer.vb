<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MainForm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MainForm))
        Me.GridCheckBox = New System.Windows.Forms.CheckBox()
        Me.WidthUpDown = New System.Windows.Forms.NumericUpDown()
        Me.LinePitchLabel = New System.Windows.Forms.Label()
        Me.DivisionWidthUpDown = New System.Windows.Forms.NumericUpDown()
        Me.DivisionLabel = New System.Windows.Forms.Label()
        Me.LineColorButton = New System.Windows.Forms.Button()
        Me.DivisionColorButton = New System.Windows.Forms.Button()
        Me.LineColorDialog = New System.Windows.Forms.ColorDialog()
        Me.DivisionColorDialog = New System.Windows.Forms.ColorDialog()
        Me.OpacityUpDown = New System.Windows.Forms.NumericUpDown()
        Me.OpacityLabel = New System.Windows.Forms.Label()
        Me.WorkAreaCheckBox = New System.Windows.Forms.CheckBox()
        Me.ThicknessUpDown = New System.Windows.Forms.NumericUpDown()
        Me.ThicknessLabel = New System.Windows.Forms.Label()
        Me.WidthScrollBar = New System.Windows.Forms.HScrollBar()
        Me.DivisionScrollBar = New System.Windows.Forms.HScrollBar()
        Me.OpacityScrollBar = New System.Windows.Forms.HScrollBar()
        Me.ThicknessScrollBar = New System.Windows.Forms.HScrollBar()
        Me.SaveButton = New System.Windows.Forms.Button()
        Me.RefreshTimer = New System.Windows.Forms.Timer(Me.components)
        Me.SettingsMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.SamplePictureBox = New System.Windows.Forms.PictureBox()
        Me.CloseButton = New System.Windows.Forms.Button()
        Me.ExitButton = New System.Windows.Forms.Button()
        Me.OverlayPictureBox = New System.Windows.Forms.PictureBox()
        Me.CoordinateCheckBox = New System.Windows.Forms.CheckBox()
        CType(Me.WidthUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DivisionWidthUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.OpacityUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ThicknessUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SamplePictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.OverlayPictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GridCheckBox
        '
        Me.GridCheckBox.AutoSize = True
        Me.GridCheckBox.Font = New System.Drawing.Font("MS UI Gothic", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.GridCheckBox.Location = New System.Drawing.Point(24, 16)
        Me.GridCheckBox.Name = "CheckBox方眼紙表示"
        Me.GridCheckBox.Size = New System.Drawing.Size(149, 28)
        Me.GridCheckBox.TabIndex = 0
        Me.GridCheckBox.Text = "方眼紙表示"
        Me.GridCheckBox.UseVisualStyleBackColor = True
        '
        'WidthUpDown
        '
        Me.WidthUpDown.Font = New System.Drawing.Font("MS UI Gothic", 24.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.WidthUpDown.Increment = New Decimal(New Integer() {10, 0, 0, 0})
        Me.WidthUpDown.Location = New System.Drawing.Point(264, 144)
        Me.WidthUpDown.Maximum = New Decimal(New Integer() {200, 0, 0, 0})
        Me.WidthUpDown.Minimum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.WidthUpDown.Name = "NumericUpDown幅"
        Me.WidthUpDown.Size = New System.Drawing.Size(80, 39)
        Me.WidthUpDown.TabIndex = 1
        Me.WidthUpDown.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.WidthUpDown.Value = New Decimal(New Integer() {32, 0, 0, 0})
        '
        'LinePitchLabel
        '
        Me.LinePitchLabel.Font = New System.Drawing.Font("MS UI Gothic", 20.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LinePitchLabel.Location = New System.Drawing.Point(160, 144)
        Me.LinePitchLabel.Name = "Label1"
        Me.LinePitchLabel.Size = New System.Drawing.Size(104, 32)
        Me.LinePitchLabel.TabIndex = 2
        Me.LinePitchLabel.Text = "線間隔"
        Me.LinePitchLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'DivisionWidthUpDown
        '
        Me.DivisionWidthUpDown.Font = New System.Drawing.Font("MS UI Gothic", 24.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.DivisionWidthUpDown.Location = New System.Drawing.Point(264, 200)
        Me.DivisionWidthUpDown.Maximum = New Decimal(New Integer() {20, 0, 0, 0})
        Me.DivisionWidthUpDown.Minimum = New Decimal(New Integer() {2, 0, 0, 0})
        Me.DivisionWidthUpDown.Name = "NumericUpDown区切り幅"
        Me.DivisionWidthUpDown.Size = New System.Drawing.Size(80, 39)
        Me.DivisionWidthUpDown.TabIndex = 3
        Me.DivisionWidthUpDown.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.DivisionWidthUpDown.Value = New Decimal(New Integer() {8, 0, 0, 0})
        '
        'DivisionLabel
        '
        Me.DivisionLabel.Font = New System.Drawing.Font("MS UI Gothic", 20.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.DivisionLabel.Location = New System.Drawing.Point(160, 200)
        Me.DivisionLabel.Name = "Label2"
        Me.DivisionLabel.Size = New System.Drawing.Size(104, 32)
        Me.DivisionLabel.TabIndex = 4
        Me.DivisionLabel.Text = "区切り"
        Me.DivisionLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LineColorButton
        '
        Me.LineColorButton.Font = New System.Drawing.Font("MS UI Gothic", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LineColorButton.Location = New System.Drawing.Point(24, 64)
        Me.LineColorButton.Name = "Button幅色"
        Me.LineColorButton.Size = New System.Drawing.Size(104, 48)
        Me.LineColorButton.TabIndex = 5
        Me.LineColorButton.Text = "線色"
        Me.LineColorButton.UseVisualStyleBackColor = True
        '
        'DivisionColorButton
        '
        Me.DivisionColorButton.Font = New System.Drawing.Font("MS UI Gothic", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.DivisionColorButton.Location = New System.Drawing.Point(144, 64)
        Me.DivisionColorButton.Name = "Button区切り色"
        Me.DivisionColorButton.Size = New System.Drawing.Size(104, 48)
        Me.DivisionColorButton.TabIndex = 6
        Me.DivisionColorButton.Text = "区切り色"
        Me.DivisionColorButton.UseVisualStyleBackColor = True
        '
        'OpacityUpDown
        '
        Me.OpacityUpDown.Font = New System.Drawing.Font("MS UI Gothic", 24.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.OpacityUpDown.Increment = New Decimal(New Integer() {10, 0, 0, 0})
        Me.OpacityUpDown.Location = New System.Drawing.Point(264, 312)
        Me.OpacityUpDown.Minimum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.OpacityUpDown.Name = "NumericUpDown透明度"
        Me.OpacityUpDown.Size = New System.Drawing.Size(80, 39)
        Me.OpacityUpDown.TabIndex = 7
        Me.OpacityUpDown.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.OpacityUpDown.Value = New Decimal(New Integer() {100, 0, 0, 0})
        '
        'OpacityLabel
        '
        Me.OpacityLabel.Font = New System.Drawing.Font("MS UI Gothic", 20.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.OpacityLabel.Location = New System.Drawing.Point(160, 312)
        Me.OpacityLabel.Name = "Label3"
        Me.OpacityLabel.Size = New System.Drawing.Size(104, 32)
        Me.OpacityLabel.TabIndex = 8
        Me.OpacityLabel.Text = "透明度"
        Me.OpacityLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'WorkAreaCheckBox
        '
        Me.WorkAreaCheckBox.AutoSize = True
        Me.WorkAreaCheckBox.Font = New System.Drawing.Font("MS UI Gothic", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.WorkAreaCheckBox.Location = New System.Drawing.Point(192, 16)
        Me.WorkAreaCheckBox.Name = "CheckBox作業領域のみ"
        Me.WorkAreaCheckBox.Size = New System.Drawing.Size(166, 28)
        Me.WorkAreaCheckBox.TabIndex = 9
        Me.WorkAreaCheckBox.Text = "作業領域のみ"
        Me.WorkAreaCheckBox.UseVisualStyleBackColor = True
        '
        'ThicknessUpDown
        '
        Me.ThicknessUpDown.Font = New System.Drawing.Font("MS UI Gothic", 24.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ThicknessUpDown.Location = New System.Drawing.Point(264, 256)
        Me.ThicknessUpDown.Maximum = New Decimal(New Integer() {16, 0, 0, 0})
        Me.ThicknessUpDown.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.ThicknessUpDown.Name = "NumericUpDown太さ"
        Me.ThicknessUpDown.Size = New System.Drawing.Size(80, 39)
        Me.ThicknessUpDown.TabIndex = 10
        Me.ThicknessUpDown.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.ThicknessUpDown.Value = New Decimal(New Integer() {8, 0, 0, 0})
        '
        'ThicknessLabel
        '
        Me.ThicknessLabel.Font = New System.Drawing.Font("MS UI Gothic", 20.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ThicknessLabel.Location = New System.Drawing.Point(160, 256)
        Me.ThicknessLabel.Name = "Label4"
        Me.ThicknessLabel.Size = New System.Drawing.Size(104, 32)
        Me.ThicknessLabel.TabIndex = 11
        Me.ThicknessLabel.Text = "線太さ"
        Me.ThicknessLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'WidthScrollBar
        '
        Me.WidthScrollBar.Location = New System.Drawing.Point(360, 144)
        Me.WidthScrollBar.Maximum = 209
        Me.WidthScrollBar.Minimum = 10
        Me.WidthScrollBar.Name = "HScrollBar幅"
        Me.WidthScrollBar.Size = New System.Drawing.Size(136, 40)
        Me.WidthScrollBar.TabIndex = 12
        Me.WidthScrollBar.Value = 16
        '
        'DivisionScrollBar
        '
        Me.DivisionScrollBar.LargeChange = 2
        Me.DivisionScrollBar.Location = New System.Drawing.Point(360, 200)
        Me.DivisionScrollBar.Maximum = 21
        Me.DivisionScrollBar.Minimum = 2
        Me.DivisionScrollBar.Name = "HScrollBar区切り幅"
        Me.DivisionScrollBar.Size = New System.Drawing.Size(136, 40)
        Me.DivisionScrollBar.TabIndex = 13
        Me.DivisionScrollBar.Value = 8
        '
        'OpacityScrollBar
        '
        Me.OpacityScrollBar.LargeChange = 20
        Me.OpacityScrollBar.Location = New System.Drawing.Point(360, 312)
        Me.OpacityScrollBar.Maximum = 119
        Me.OpacityScrollBar.Minimum = 10
        Me.OpacityScrollBar.Name = "HScrollBar透明度"
        Me.OpacityScrollBar.Size = New System.Drawing.Size(136, 40)
        Me.OpacityScrollBar.TabIndex = 14
        Me.OpacityScrollBar.Value = 16
        '
        'ThicknessScrollBar
        '
        Me.ThicknessScrollBar.LargeChange = 1
        Me.ThicknessScrollBar.Location = New System.Drawing.Point(360, 256)
        Me.ThicknessScrollBar.Maximum = 16
        Me.ThicknessScrollBar.Minimum = 1
        Me.ThicknessScrollBar.Name = "HScrollBar太さ"
        Me.ThicknessScrollBar.Size = New System.Drawing.Size(136, 40)
        Me.ThicknessScrollBar.TabIndex = 15
        Me.ThicknessScrollBar.Value = 1
        '
        'SaveButton
        '
        Me.SaveButton.Location = New System.Drawing.Point(24, 392)
        Me.SaveButton.Name = "ButtonSave"
        Me.SaveButton.Size = New System.Drawing.Size(72, 32)
        Me.SaveButton.TabIndex = 16
        Me.SaveButton.Text = "Save"
        Me.SaveButton.UseVisualStyleBackColor = True
        Me.SaveButton.Visible = False
        '
        'RefreshTimer
        '
        Me.RefreshTimer.Enabled = True
        Me.RefreshTimer.Interval = 5000
        '
        'SettingsMenu
        '
        Me.SettingsMenu.Name = "ContextMenuStrip1"
        Me.SettingsMenu.Size = New System.Drawing.Size(61, 4)
        '
        'SamplePictureBox
        '
        Me.SamplePictureBox.BackColor = System.Drawing.Color.White
        Me.SamplePictureBox.Location = New System.Drawing.Point(24, 144)
        Me.SamplePictureBox.Name = "PictureBoxサンプル"
        Me.SamplePictureBox.Size = New System.Drawing.Size(104, 88)
        Me.SamplePictureBox.TabIndex = 17
        Me.SamplePictureBox.TabStop = False
        '
        'CloseButton
        '
        Me.CloseButton.BackColor = System.Drawing.Color.Yellow
        Me.CloseButton.Font = New System.Drawing.Font("MS UI Gothic", 20.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.CloseButton.ForeColor = System.Drawing.Color.Red
        Me.CloseButton.Location = New System.Drawing.Point(264, 64)
        Me.CloseButton.Name = "Button閉じる"
        Me.CloseButton.Size = New System.Drawing.Size(104, 48)
        Me.CloseButton.TabIndex = 18
        Me.CloseButton.Text = "閉じる"
        Me.CloseButton.UseVisualStyleBackColor = False
        '
        'ExitButton
        '
        Me.ExitButton.BackColor = System.Drawing.Color.Red
        Me.ExitButton.Font = New System.Drawing.Font("MS UI Gothic", 20.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ExitButton.ForeColor = System.Drawing.Color.White
        Me.ExitButton.Location = New System.Drawing.Point(384, 64)
        Me.ExitButton.Name = "Button終了"
        Me.ExitButton.Size = New System.Drawing.Size(112, 48)
        Me.ExitButton.TabIndex = 19
        Me.ExitButton.Text = "終了"
        Me.ExitButton.UseVisualStyleBackColor = False
        '
        'OverlayPictureBox
        '
        Me.OverlayPictureBox.BackColor = System.Drawing.Color.FromArgb(CType(CType(63, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(63, Byte), Integer))
        Me.OverlayPictureBox.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.OverlayPictureBox.Location = New System.Drawing.Point(24, 248)
        Me.OverlayPictureBox.Name = "PictureBox1"
        Me.OverlayPictureBox.Size = New System.Drawing.Size(104, 104)
        Me.OverlayPictureBox.TabIndex = 20
        Me.OverlayPictureBox.TabStop = False
        '
        'CoordinateCheckBox
        '
        Me.CoordinateCheckBox.AutoSize = True
        Me.CoordinateCheckBox.Font = New System.Drawing.Font("MS UI Gothic", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.CoordinateCheckBox.Location = New System.Drawing.Point(376, 16)
        Me.CoordinateCheckBox.Name = "CheckBox座標表示"
        Me.CoordinateCheckBox.Size = New System.Drawing.Size(125, 28)
        Me.CoordinateCheckBox.TabIndex = 21
        Me.CoordinateCheckBox.Text = "座標表示"
        Me.CoordinateCheckBox.UseVisualStyleBackColor = True
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(520, 375)
        Me.Controls.Add(Me.CoordinateCheckBox)
        Me.Controls.Add(Me.OverlayPictureBox)
        Me.Controls.Add(Me.ExitButton)
        Me.Controls.Add(Me.CloseButton)
        Me.Controls.Add(Me.GridCheckBox)
        Me.Controls.Add(Me.SaveButton)
        Me.Controls.Add(Me.LineColorButton)
        Me.Controls.Add(Me.SamplePictureBox)
        Me.Controls.Add(Me.DivisionColorButton)
        Me.Controls.Add(Me.DivisionWidthUpDown)
        Me.Controls.Add(Me.ThicknessScrollBar)
        Me.Controls.Add(Me.WidthScrollBar)
        Me.Controls.Add(Me.WorkAreaCheckBox)
        Me.Controls.Add(Me.DivisionScrollBar)
        Me.Controls.Add(Me.WidthUpDown)
        Me.Controls.Add(Me.OpacityScrollBar)
        Me.Controls.Add(Me.OpacityUpDown)
        Me.Controls.Add(Me.ThicknessUpDown)
        Me.Controls.Add(Me.OpacityLabel)
        Me.Controls.Add(Me.LinePitchLabel)
        Me.Controls.Add(Me.DivisionLabel)
        Me.Controls.Add(Me.ThicknessLabel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "Form1"
        Me.Text = "方眼紙表示"
        Me.TopMost = True
        Me.TransparencyKey = System.Drawing.Color.FromArgb(CType(CType(63, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(63, Byte), Integer))
        Me.WindowState = System.Windows.Forms.FormWindowState.Minimized
        CType(Me.WidthUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DivisionWidthUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.OpacityUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ThicknessUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SamplePictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.OverlayPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents GridCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents WidthUpDown As System.Windows.Forms.NumericUpDown
    Friend WithEvents LinePitchLabel As System.Windows.Forms.Label
    Friend WithEvents DivisionWidthUpDown As System.Windows.Forms.NumericUpDown
    Friend WithEvents DivisionLabel As System.Windows.Forms.Label
    Friend WithEvents LineColorButton As System.Windows.Forms.Button
    Friend WithEvents DivisionColorButton As System.Windows.Forms.Button
    Friend WithEvents LineColorDialog As System.Windows.Forms.ColorDialog
    Friend WithEvents DivisionColorDialog As System.Windows.Forms.ColorDialog
    Friend WithEvents OpacityUpDown As System.Windows.Forms.NumericUpDown
    Friend WithEvents OpacityLabel As System.Windows.Forms.Label
    Friend WithEvents WorkAreaCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents ThicknessUpDown As System.Windows.Forms.NumericUpDown
    Friend WithEvents ThicknessLabel As System.Windows.Forms.Label
    Friend WithEvents WidthScrollBar As System.Windows.Forms.HScrollBar
    Friend WithEvents DivisionScrollBar As System.Windows.Forms.HScrollBar
    Friend WithEvents OpacityScrollBar As System.Windows.Forms.HScrollBar
    Friend WithEvents ThicknessScrollBar As System.Windows.Forms.HScrollBar
    Friend WithEvents SaveButton As System.Windows.Forms.Button
    Friend WithEvents RefreshTimer As System.Windows.Forms.Timer
    Friend WithEvents SettingsMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents SamplePictureBox As System.Windows.Forms.PictureBox
    Friend WithEvents CloseButton As System.Windows.Forms.Button
    Friend WithEvents ExitButton As System.Windows.Forms.Button
    Friend WithEvents OverlayPictureBox As System.Windows.Forms.PictureBox
    Friend WithEvents CoordinateCheckBox As System.Windows.Forms.CheckBox

End Class

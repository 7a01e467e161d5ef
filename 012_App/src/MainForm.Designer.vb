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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MainForm))
        Me.LabelTitle = New System.Windows.Forms.Label()
        Me.PictureBoxD = New System.Windows.Forms.PictureBox()
        Me.LabelTitleSmall = New System.Windows.Forms.Label()
        CType(Me.PictureBoxD, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'LabelTitle
        '
        Me.LabelTitle.BackColor = System.Drawing.Color.White
        Me.LabelTitle.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LabelTitle.Location = New System.Drawing.Point(-16, 96)
        Me.LabelTitle.Name = "LabelTitle"
        Me.LabelTitle.Size = New System.Drawing.Size(224, 40)
        Me.LabelTitle.TabIndex = 3
        Me.LabelTitle.Text = "EXE起動時刻管理" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        Me.LabelTitle.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'PictureBoxD
        '
        Me.PictureBoxD.BackColor = System.Drawing.Color.White
        Me.PictureBoxD.Image = CType(resources.GetObject("PictureBoxD.Image"), System.Drawing.Image)
        Me.PictureBoxD.Location = New System.Drawing.Point(0, 0)
        Me.PictureBoxD.Name = "PictureBoxD"
        Me.PictureBoxD.Size = New System.Drawing.Size(192, 96)
        Me.PictureBoxD.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBoxD.TabIndex = 2
        Me.PictureBoxD.TabStop = False
        '
        'LabelTitleSmall
        '
        Me.LabelTitleSmall.BackColor = System.Drawing.Color.White
        Me.LabelTitleSmall.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LabelTitleSmall.Location = New System.Drawing.Point(16, 192)
        Me.LabelTitleSmall.Name = "LabelTitle小"
        Me.LabelTitleSmall.Size = New System.Drawing.Size(144, 40)
        Me.LabelTitleSmall.TabIndex = 4
        Me.LabelTitleSmall.Text = "EXE起時管" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        Me.LabelTitleSmall.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Formタスクバー
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(192, 122)
        Me.Controls.Add(Me.LabelTitleSmall)
        Me.Controls.Add(Me.LabelTitle)
        Me.Controls.Add(Me.PictureBoxD)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.Name = "Formタスクバー"
        Me.Opacity = 0.01R
        Me.ShowInTaskbar = False
        Me.Text = "EXE起時管"
        CType(Me.PictureBoxD, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents LabelTitle As System.Windows.Forms.Label
    Friend WithEvents PictureBoxD As System.Windows.Forms.PictureBox
    Friend WithEvents LabelTitleSmall As System.Windows.Forms.Label
End Class

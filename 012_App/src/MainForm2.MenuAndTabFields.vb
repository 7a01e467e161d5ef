' Holds the form's control references: menu items and separators, a search text box on the tool
' strip, a tab control with two tab pages, and check boxes, labels, numeric up-downs, combo boxes,
' picture boxes, a panel and a button. Every field is declared WithEvents, so a MainForm2 method
' with a Handles clause naming a field is attached to that control's events when the field is
' assigned. Until a field is assigned it is Nothing, and no handler bound to it runs.
Partial Public Class MainForm2
    Inherits System.Windows.Forms.Form

    'メニューアイテム
    Friend WithEvents Separator12 As ToolStripSeparator
    ''' <summary>
    ''' Being Friend, these references can be read or replaced by any code in the same assembly;
    ''' assigning a new control moves Handles-bound handlers from the old instance to the new one.
    ''' </summary>
    Friend WithEvents MenuItem1 As ToolStripMenuItem
    Friend WithEvents MenuItem2 As ToolStripMenuItem
    Friend WithEvents MenuItem3 As ToolStripMenuItem
    Friend WithEvents MenuItem4 As ToolStripMenuItem
    Friend WithEvents MenuItem5 As ToolStripMenuItem
    Friend WithEvents MenuItem6 As ToolStripMenuItem
    Friend WithEvents MenuItem7 As ToolStripMenuItem
    Friend WithEvents MenuItem8 As ToolStripMenuItem
    Friend WithEvents MenuItem9 As ToolStripMenuItem
    Friend WithEvents MenuItem102 As ToolStripMenuItem
    Friend WithEvents MenuItem112 As ToolStripMenuItem
    Friend WithEvents MenuItem122 As ToolStripMenuItem
    Friend WithEvents Separator22 As ToolStripSeparator
    Friend WithEvents Separator32 As ToolStripSeparator
    Friend WithEvents MenuItem132 As ToolStripMenuItem
    Friend WithEvents MenuItem142 As ToolStripMenuItem
    Friend WithEvents SearchTextBox As ToolStripTextBox
    Friend WithEvents MenuItem152 As ToolStripMenuItem
    Friend WithEvents Separator42 As ToolStripSeparator
    Friend WithEvents MenuItem162 As ToolStripMenuItem
    Friend WithEvents MenuItem172 As ToolStripMenuItem
    Friend WithEvents MenuItem182 As ToolStripMenuItem
    Friend WithEvents Separator52 As ToolStripSeparator
    Friend WithEvents Separator62 As ToolStripSeparator
    Friend WithEvents MenuItem192 As ToolStripMenuItem
    Friend WithEvents MenuItem202 As ToolStripMenuItem
    Friend WithEvents MenuItem212 As ToolStripMenuItem
    Friend WithEvents MenuItem222 As ToolStripMenuItem
    Friend WithEvents MenuItem232 As ToolStripMenuItem
    Friend WithEvents MenuItem242 As ToolStripMenuItem
    Friend WithEvents MenuItem252 As ToolStripMenuItem
    Friend WithEvents MenuItem262 As ToolStripMenuItem
    Friend WithEvents MainTabControl As TabControl
    Friend WithEvents CheckBox1 As CheckBox
    Friend WithEvents CheckBox2 As CheckBox
    Friend WithEvents CheckBox3 As CheckBox
    Friend WithEvents CheckBox4 As CheckBox
    Friend WithEvents CheckBox5 As CheckBox
    Friend WithEvents PictureBox1 As PictureBox
    Friend WithEvents PictureBox2 As PictureBox
    Friend WithEvents CheckBox6 As CheckBox
    Friend WithEvents Label42 As Label
    Friend WithEvents Label52 As Label
    Friend WithEvents Label82 As Label
    Friend WithEvents Label122 As Label
    Friend WithEvents Label13 As Label
    Friend WithEvents TabPage1 As TabPage
    Friend WithEvents CheckBox7 As CheckBox
    ''' <summary>
    ''' A NumericUpDown keeps its Decimal Value between Minimum and Maximum, and setting Value
    ''' outside that range throws ArgumentOutOfRangeException.
    ''' </summary>
    Friend WithEvents NumericUpDown1 As NumericUpDown
    Friend WithEvents Panel12 As Panel
    ''' <summary>
    ''' A ComboBox reports SelectedIndex as -1 while no item is selected, so code reading it must
    ''' allow for that case.
    ''' </summary>
    Friend WithEvents ComboBox1 As ComboBox
    Friend WithEvents ComboBox3 As ComboBox
    Friend WithEvents Label18 As Label
    Friend WithEvents Label19 As Label
    Friend WithEvents NumericUpDown2 As NumericUpDown
    Friend WithEvents Button13 As Button
    Friend WithEvents NumericUpDown3 As NumericUpDown
    Friend WithEvents ComboBox4 As ComboBox
    Friend WithEvents Label222 As Label
    Friend WithEvents TabPage2 As TabPage
End Class

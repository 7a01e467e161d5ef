' Declares, as one part of the partial MainForm2 form class, the control fields the form's code
' works with: buttons, text boxes, labels, check boxes, radio buttons, group boxes, three tab
' pages, two numeric up-downs and a horizontal scroll bar. Every field is Friend WithEvents, so
' any MainForm2 method whose Handles clause names one of them is wired to whatever control the
' field currently holds, and assigning a different control to the field moves those handlers to
' it. Each field is Nothing until a control is assigned, so touching a member before that throws
' NullReferenceException.
Partial Public Class MainForm2
    Inherits System.Windows.Forms.Form

#Region "Windows フォーム デザイナで必要です "
    ''' <summary>
    ''' Renaming any field here means renaming every Handles clause and reference that uses it,
    ''' because the field name is what those clauses bind to.
    ''' </summary>
    Friend WithEvents HoverCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents FirstButton As System.Windows.Forms.Button
    Friend WithEvents SecondButton As System.Windows.Forms.Button
    Friend WithEvents FirstTextBox As System.Windows.Forms.TextBox
    Friend WithEvents SecondTextBox As System.Windows.Forms.TextBox
    Friend WithEvents ThirdTextBox As System.Windows.Forms.TextBox
    Friend WithEvents FourthTextBox As System.Windows.Forms.TextBox
    Friend WithEvents ThirdButton As System.Windows.Forms.Button
    Friend WithEvents FourthButton As System.Windows.Forms.Button
    Friend WithEvents FifthButton As System.Windows.Forms.Button
    Friend WithEvents SixthButton As System.Windows.Forms.Button
    Friend WithEvents SeventhButton As System.Windows.Forms.Button
    Friend WithEvents FirstLabel As System.Windows.Forms.Label
    Friend WithEvents SecondLabel As System.Windows.Forms.Label
    Friend WithEvents FirstTabPage As System.Windows.Forms.TabPage
    ''' <summary>
    ''' When ThreeState is on, Checked is True for both Checked and Indeterminate, so code that must
    ''' tell them apart has to read CheckState.
    ''' </summary>
    Friend WithEvents FirstCheckBox As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' Value is a Decimal kept between Minimum and Maximum, so assigning a value outside that range
    ''' throws ArgumentOutOfRangeException, and Integer use needs a conversion.
    ''' </summary>
    Friend WithEvents FirstNumericUpDown As System.Windows.Forms.NumericUpDown
    Friend WithEvents ThirdLabel As System.Windows.Forms.Label
    Friend WithEvents SecondCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents EighthButton As System.Windows.Forms.Button
    Friend WithEvents ThirdCheckBox As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' The trailing 2 is part of the field name and must be kept as written wherever the field is
    ''' referenced.
    ''' </summary>
    Friend WithEvents FourthCheckBox2 As System.Windows.Forms.CheckBox
    Friend WithEvents FifthCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents SecondNumericUpDown As System.Windows.Forms.NumericUpDown
    Friend WithEvents FourthLabel As System.Windows.Forms.Label
    Friend WithEvents FifthLabel As System.Windows.Forms.Label
    Friend WithEvents SixthLabel As System.Windows.Forms.Label
    Friend WithEvents NinthButton As System.Windows.Forms.Button
    Friend WithEvents SixthCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents FirstGroupBox As System.Windows.Forms.GroupBox
    ''' <summary>
    ''' RadioButtons with AutoCheck on clear each other only within the same parent container, so
    ''' which box or page holds a button decides which choices are exclusive.
    ''' </summary>
    Friend WithEvents FirstRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents SecondRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents ThirdRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents FourthRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents FifthRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents SixthRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents SeventhLabel As System.Windows.Forms.Label
    Friend WithEvents SecondTabPage As System.Windows.Forms.TabPage
    Friend WithEvents TenthButton As System.Windows.Forms.Button
    ''' <summary>
    ''' User dragging stops at Maximum minus LargeChange plus one: with Maximum 100 and LargeChange
    ''' 10 the thumb reaches 91, while code setting Value directly can go to 100.
    ''' </summary>
    Friend WithEvents HorizontalScrollBar As System.Windows.Forms.HScrollBar
    Friend WithEvents SeventhCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents SecondGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents SeventhRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents EighthRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents NinthRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents TenthRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents EleventhRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents EighthCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents ThirdGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents TwelfthRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents ThirteenthRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents FourteenthRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents FifteenthRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents EighthLabel As System.Windows.Forms.Label
    Friend WithEvents SixteenthRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents SeventeenthRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents NinthCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents ThirdTabPage As System.Windows.Forms.TabPage
    Friend WithEvents EleventhButton As System.Windows.Forms.Button
    Friend WithEvents NinthLabel As System.Windows.Forms.Label
    Friend WithEvents TenthLabel As System.Windows.Forms.Label
    Friend WithEvents EleventhLabel As System.Windows.Forms.Label
    Friend WithEvents TwelfthLabel As System.Windows.Forms.Label
    Friend WithEvents ThirteenthLabel As System.Windows.Forms.Label
    Friend WithEvents FourteenthLabel As System.Windows.Forms.Label
    Friend WithEvents TwelfthButton As System.Windows.Forms.Button
    Friend WithEvents ThirteenthButton As System.Windows.Forms.Button
    Friend WithEvents FourteenthButton As System.Windows.Forms.Button
    Friend WithEvents FifteenthButton As System.Windows.Forms.Button
    Friend WithEvents FifteenthLabel As System.Windows.Forms.Label
    Friend WithEvents SixteenthLabel As System.Windows.Forms.Label
    Friend WithEvents SeventeenthLabel As System.Windows.Forms.Label
    Friend WithEvents EighteenthLabel As System.Windows.Forms.Label
    ''' <summary>
    ''' The labels declared up to here raise no events that a Handles clause needs, but being
    ''' WithEvents lets one be added to any of them later.
    ''' </summary>
    Friend WithEvents NineteenthLabel As System.Windows.Forms.Label
#End Region

End Class

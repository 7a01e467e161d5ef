' Declares the main window's Windows Forms controls and the per-instance state that the form's
' code shares. Apart from field initializers and constants, it holds no executable logic. Every
' control field in the first block is Friend WithEvents, so Handles clauses in the class can bind
' to its events, and code in the same assembly can reach it. The other fields start at their
' language defaults, except a start time, a counter total and two folder paths, which get
' initializers evaluated once when the form object is constructed. Many fields are Public, so any
' code holding the form can read or change them.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class MainForm2
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' WithEvents turns this into a hidden property. Assigning a new ListBox detaches the
    ''' Handles-bound handlers from the old instance and attaches them to the new one. Until the
    ''' first assignment the field is Nothing, so touching it before the controls exist throws a
    ''' NullReferenceException. The same applies to every Friend WithEvents field in this block.
    ''' </summary>
    Friend WithEvents ListBoxFile As System.Windows.Forms.ListBox
    Friend WithEvents ListBoxExe As System.Windows.Forms.ListBox
    Friend WithEvents ListBoxSaveExe As System.Windows.Forms.ListBox
    ''' <summary>
    ''' Assigning a new Image to a PictureBox does not dispose the previous one, because the control
    ''' only keeps a reference. A bitmap loaded with Image.FromFile keeps its source file locked for
    ''' as long as the bitmap lives; this holds for each PictureBox field here.
    ''' </summary>
    Friend WithEvents PictureBoxExe As System.Windows.Forms.PictureBox
    ''' <summary>
    ''' A System.Windows.Forms.Timer raises Tick on the UI thread through the message loop, so a
    ''' handler may touch controls directly. Ticks are delayed while that thread is busy and are not
    ''' queued up to catch up. As a result, counting ticks and multiplying by Interval can
    ''' undercount the real elapsed time.
    ''' </summary>
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents PictureBoxFile As System.Windows.Forms.PictureBox
    Friend WithEvents ListBoxSaveNormalFile As System.Windows.Forms.ListBox
    Friend WithEvents PictureBoxRec As System.Windows.Forms.PictureBox
    Friend WithEvents ButtonNewMemory As System.Windows.Forms.Button
    Friend WithEvents ButtonRun As System.Windows.Forms.Button
    Friend WithEvents PictureBoxSwitch As System.Windows.Forms.PictureBox
    ''' <summary>
    ''' A ContextMenuStrip lists its items in its own Items collection. The menu items below are
    ''' each a separate WithEvents field, so each can have its own Click handler bound with Handles
    ''' rather than one shared handler.
    ''' </summary>
    Friend WithEvents ContextMenuStripExe As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ExeRegisterToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExeDeleteToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExeOpenFolderToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' ShowDialog returns DialogResult.OK only when the user confirms, and FileName or FileNames
    ''' are meaningful only after that result. Filter, InitialDirectory and the last FileName
    ''' persist between calls on the same instance, so each OpenFileDialog field here keeps its own
    ''' remembered state.
    ''' </summary>
    Friend WithEvents OpenFileDialogExe As System.Windows.Forms.OpenFileDialog
    Friend WithEvents ExePropertiesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ContextMenuStripFile As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents FileRegisterToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FileDeleteToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FileOpenFolderToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FilePropertiesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FolderRegisterToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OpenFileDialogFile As System.Windows.Forms.OpenFileDialog
    ''' <summary>
    ''' SelectedPath carries the chosen folder only when ShowDialog returns OK. When the user
    ''' cancels, SelectedPath keeps whatever value it had before the call.
    ''' </summary>
    Friend WithEvents FolderBrowserDialogFile As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents ContextMenuStripSwitch As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents CommandDeleteToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CommandUpperCaseToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CommandLowerCaseToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CommandInputToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' A ToolStripTextBox lives in a menu's item collection rather than in the form's Controls
    ''' collection. Code that walks Controls recursively will therefore not find it, although its
    ''' Text is read and written like an ordinary TextBox's.
    ''' </summary>
    Friend WithEvents CommandStringToolStripTextBox As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents CommandBeforeSetToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CommandAfterSetToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents ContextMenuStripRec As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents RecTimeOrderToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RecExeOrderToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RecFileOrderToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RecExtensionOrderToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ButtonRewriteMemory As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents RecDeleteToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RecExePropertiesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RecFilePropertiesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' Like every Windows Forms timer here, Interval is in milliseconds and must be at least 1;
    ''' assigning zero or a negative value throws ArgumentOutOfRangeException. Setting Enabled to
    ''' False stops further Tick events without resetting Interval.
    ''' </summary>
    Friend WithEvents TimerExecute As System.Windows.Forms.Timer
    Friend WithEvents RecDummyTimeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents Button5 As System.Windows.Forms.Button
    Friend WithEvents PictureBoxIcon As System.Windows.Forms.PictureBox
    Friend WithEvents RecUncheckedDeleteAllToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents RecUncheckAllToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RecMinimizeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TypeAfterInputToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OptionBeforeAfterClickRegisterToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Button6 As System.Windows.Forms.Button
    Friend WithEvents Label8 As System.Windows.Forms.Label
    ''' <summary>
    ''' A NotifyIcon appears in the notification area only while Visible is True and an Icon is
    ''' assigned. If it is not hidden or disposed before the process ends, its icon can remain in
    ''' the tray until the pointer passes over it.
    ''' </summary>
    Friend WithEvents NotifyIcon1 As System.Windows.Forms.NotifyIcon
    Friend WithEvents ContextMenuStripIcon As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents OpenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExitToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Button8 As System.Windows.Forms.Button
    Friend WithEvents MustRemoveFromTimeListToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExeCannotDeleteToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FileMustRemoveFromTimeListToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FileCannotDeleteToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SwitchMustRemoveFromTimeListToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SwitchCannotDeleteToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ImportantItemToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ItemCannotDeleteToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' Setting Checked from code raises CheckedChanged exactly as a click does. With ThreeState
    ''' off, every CheckBox field here only toggles between checked and unchecked.
    ''' </summary>
    Friend WithEvents CheckBoxNaviF As System.Windows.Forms.CheckBox
    Friend WithEvents LabelDescription As System.Windows.Forms.Label
    Friend WithEvents ButtonNaviNext As System.Windows.Forms.Button
    Friend WithEvents LabelResetDisplay As System.Windows.Forms.Label
    ''' <summary>
    ''' A single ToolTip component holds the text for many controls through SetToolTip. Its Active
    ''' property turns all of those tips off or on at once without clearing their texts.
    ''' </summary>
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents ExeUnusedDeleteToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FileUnusedDeleteToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents UnusedOptionDeleteToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents TimerCpu As System.Windows.Forms.Timer
    Friend WithEvents LabelSelTime As System.Windows.Forms.Label
    Friend WithEvents StartupTimeManagerToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExeDragDropRegisterToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FileDragDropRegisterToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExeRunAloneToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FileOpenAloneToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OptionRunAloneToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ItemRunNowToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator8 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator9 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator7 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator10 As System.Windows.Forms.ToolStripSeparator
    ''' <summary>
    ''' DoWork runs on a thread-pool thread, so code there must not read or write controls.
    ''' ProgressChanged and RunWorkerCompleted are raised through the synchronization context that
    ''' was current at RunWorkerAsync, which is the UI thread when started from form code. Calling
    ''' RunWorkerAsync again while IsBusy is True throws InvalidOperationException.
    ''' </summary>
    Friend WithEvents BackgroundWorkerPause As System.ComponentModel.BackgroundWorker
    Friend WithEvents CheckAllItemsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RecWeekdayOrderToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RunNSecondsBeforeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RunTimeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator11 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ExeOpenDetailsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExeNameToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExeVersionToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExeModifiedToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExeFolderNameToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FileNameToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FileFolderNameToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FileModifiedToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FileOpenDetailsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExeNameRToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExeFolderNameRToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExeVersionRToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExeModifiedRToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExeOpenDetailsRToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FileNameRToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FileFolderNameRToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FileModifiedRToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FileOpenDetailsRToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExeOpenFolderRToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FileOpenFolderRToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LabelMask As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents LabelLimitBottom As System.Windows.Forms.Label
    Friend WithEvents RunNSecondsBeforeRToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExeCheckDuplicatesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CheckToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CheckAllFirstToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents UncheckAllFirstToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DeleteAllFirstToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CheckSecondToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CheckAllSecondToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents UncheckAllSecondToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DeleteAllSecondToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FirstListToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SecondListToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExeUseCountToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FileUseCountToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OptionUseCountToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExeUseCount2ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FileUseCount2ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SwitchProperties2ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SwitchBefore2ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SwitchBefore2UseCountToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator12 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents SwitchAfter2ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SwitchAfter2UseCountToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SwitchBeforeCheckToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SwitchBeforeUncheckToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SwitchBeforeDeleteToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SwitchAfterCheckToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SwitchAfterUncheckToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SwitchAfterDeleteToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AnySaveFolderToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AnyOpenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AnyRegisterAllToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AnyUnusedDeleteToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator14 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator13 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents LabelDisplayIfAnyToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LabelInputToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LabelTextToolStripTextBox As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents LabelConfirmToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator15 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ExeName1ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FileDisplayNameToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OptionNameToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator16 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator17 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents SwitchBeforeLabelToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SwitchAfterLabelToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SwitchBeforeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SwitchAfterToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FileFixNormalToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FileFixExeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents EnterOptionBelowToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents EnterLabelBelowToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LabelPicMask As System.Windows.Forms.Label
    ''' <summary>
    ''' SelectedIndex is -1 when the control has no pages, so indexing TabPages with it must allow
    ''' for that case. Moving a control to another page changes its Parent, not its membership in
    ''' this field list.
    ''' </summary>
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents CheckBoxFormExtraLarge As System.Windows.Forms.CheckBox
    Friend WithEvents LabelSizeTest As System.Windows.Forms.Label
    Friend WithEvents CheckBoxFormSmall As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxFormMedium As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxFormLarge As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxNormal As System.Windows.Forms.CheckBox
    Friend WithEvents PictureBoxIconFile As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBoxIconExe As System.Windows.Forms.PictureBox
    Friend WithEvents CheckBoxMinimize As System.Windows.Forms.CheckBox
    Friend WithEvents LabelMinimizedDisplayStr As System.Windows.Forms.Label
    Friend WithEvents LabelStrRecent As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents LabelNoFileStr As System.Windows.Forms.Label
    Friend WithEvents LabelNoExeStr As System.Windows.Forms.Label
    Friend WithEvents LabelExe As System.Windows.Forms.Label
    Friend WithEvents LabelFile As System.Windows.Forms.Label
    Friend WithEvents LabelDuration As System.Windows.Forms.Label
    Friend WithEvents LabelTestTime As System.Windows.Forms.Label
    Friend WithEvents LabelTimeOfDay As System.Windows.Forms.Label
    Friend WithEvents TabPageTime As System.Windows.Forms.TabPage
    Friend WithEvents CheckBoxLateNightDisplay As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' Value is a Decimal bounded by Minimum and Maximum. Assigning a number outside that range
    ''' throws ArgumentOutOfRangeException rather than clamping, which holds for every NumericUpDown
    ''' field here. ValueChanged fires for assignments from code as well as for user edits, so
    ''' setting Value while initializing can run handlers early.
    ''' </summary>
    Friend WithEvents NumericUpDownMinute2 As System.Windows.Forms.NumericUpDown
    Friend WithEvents LabelNSecond As System.Windows.Forms.Label
    Friend WithEvents PanelDate As System.Windows.Forms.Panel
    Friend WithEvents ComboBoxDaysLater As System.Windows.Forms.ComboBox
    ''' <summary>
    ''' SelectedIndex -1 means nothing is selected, and Text may then still hold typed input when
    ''' DropDownStyle allows editing. Setting SelectedIndex from code raises SelectedIndexChanged
    ''' whenever the index actually changes.
    ''' </summary>
    Friend WithEvents ComboBoxDay As System.Windows.Forms.ComboBox
    Friend WithEvents LabelToday As System.Windows.Forms.Label
    ''' <summary>
    ''' Value must lie between MinDate and MaxDate, or the assignment throws
    ''' ArgumentOutOfRangeException. ValueChanged fires for changes made from code too.
    ''' </summary>
    Friend WithEvents DateTimePicker1 As System.Windows.Forms.DateTimePicker
    Friend WithEvents ComboBoxMonth As System.Windows.Forms.ComboBox
    Friend WithEvents LabelDate11 As System.Windows.Forms.Label
    Friend WithEvents LabelDuration2 As System.Windows.Forms.Label
    Friend WithEvents NumericUpDownHour2 As System.Windows.Forms.NumericUpDown
    Friend WithEvents ButtonGetCurrentTime As System.Windows.Forms.Button
    Friend WithEvents NumericUpDownSecond2 As System.Windows.Forms.NumericUpDown
    Friend WithEvents ComboBoxWeekday As System.Windows.Forms.ComboBox
    Friend WithEvents LabelNMinute As System.Windows.Forms.Label
    Friend WithEvents LabelNHour As System.Windows.Forms.Label
    Friend WithEvents LabelTimeArea As System.Windows.Forms.Label
    Friend WithEvents TabPage1OptionInput As System.Windows.Forms.TabPage
    Friend WithEvents CheckBoxLabelDisplay As System.Windows.Forms.CheckBox
    Friend WithEvents ButtonBeforeLabelSet As System.Windows.Forms.Button
    Friend WithEvents ButtonAfterLabelSet As System.Windows.Forms.Button
    Friend WithEvents TextBoxLabelAfter As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxLabelBefore As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxBefore As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxAfter As System.Windows.Forms.TextBox
    Friend WithEvents ButtonClearAfter As System.Windows.Forms.Button
    Friend WithEvents ButtonClearBefore As System.Windows.Forms.Button
    Friend WithEvents ButtonBeforeMemory As System.Windows.Forms.Button
    Friend WithEvents ButtonAfterMemory As System.Windows.Forms.Button
    Friend WithEvents ButtonViewerSettings As System.Windows.Forms.Button
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents TabPage3Settings As System.Windows.Forms.TabPage
    Friend WithEvents CheckBoxKeepAll As System.Windows.Forms.CheckBox
    Friend WithEvents NumericUpDownSecondsBefore As System.Windows.Forms.NumericUpDown
    Friend WithEvents LabelC1 As System.Windows.Forms.Label
    Friend WithEvents CheckBoxSecondsStartBeforeF As System.Windows.Forms.CheckBox
    Friend WithEvents ButtonReset2 As System.Windows.Forms.Button
    Friend WithEvents CheckBoxToolTip As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxRunImmediateNotify As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxIconDisplay As System.Windows.Forms.CheckBox
    Friend WithEvents NumericUpDownStartupCount As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents LabelCountAfterSeconds As System.Windows.Forms.Label
    Friend WithEvents LabelC2 As System.Windows.Forms.Label
    Friend WithEvents ButtonHelp As System.Windows.Forms.Button
    Friend WithEvents CheckBoxAutoStart As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    ''' <summary>
    ''' RadioButtons inside the same container, here GroupBox1, are mutually exclusive while
    ''' AutoCheck is True. Checking one unchecks the previously checked one, and each of the two
    ''' raises CheckedChanged, so a shared handler runs twice per switch and must test Checked.
    ''' </summary>
    Friend WithEvents RadioButtonWeekOrder As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonDummy As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonTimeOrder As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonExtensionOrder As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonExeOrder As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonFileOrder As System.Windows.Forms.RadioButton
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents TabPageCpu As System.Windows.Forms.TabPage
    Friend WithEvents ButtonCpuSize As System.Windows.Forms.Button
    ''' <summary>
    ''' A user dragging the thumb or paging can only reach Maximum - LargeChange + 1. For example,
    ''' with Maximum 100 and LargeChange 10 the highest user-reachable Value is 91, while code may
    ''' still assign up to 100.
    ''' </summary>
    Friend WithEvents HScrollBarCpuUsage As System.Windows.Forms.HScrollBar
    Friend WithEvents CheckBoxCoarse As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents RadioButtonPMovable As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonPBottomLeft As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonPTopRight As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonPBottomRight As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonPTopLeft As System.Windows.Forms.RadioButton
    Friend WithEvents CheckBoxNonTransparentMove As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents RadioButtonSlow As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonSlower As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonNormalSpeed As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonFast As System.Windows.Forms.RadioButton
    Friend WithEvents LabelCpuOpacity As System.Windows.Forms.Label
    Friend WithEvents RadioButtonLeftMiddle As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonRightMiddle As System.Windows.Forms.RadioButton
    Friend WithEvents CheckBoxCpuUsage As System.Windows.Forms.CheckBox
    Friend WithEvents TabPageStatus As System.Windows.Forms.TabPage
    Friend WithEvents ButtonSmallShrink As System.Windows.Forms.Button
    Friend WithEvents LabelT18 As System.Windows.Forms.Label
    Friend WithEvents LabelT16 As System.Windows.Forms.Label
    Friend WithEvents LabelT17 As System.Windows.Forms.Label
    Friend WithEvents LabelT15 As System.Windows.Forms.Label
    Friend WithEvents LabelT14 As System.Windows.Forms.Label
    Friend WithEvents LabelT13 As System.Windows.Forms.Label
    Friend WithEvents ButtonFolderLoad As System.Windows.Forms.Button
    Friend WithEvents ButtonReceiveFromLauncher As System.Windows.Forms.Button
    Friend WithEvents ButtonFileLoad As System.Windows.Forms.Button
    Friend WithEvents ButtonExeLoad As System.Windows.Forms.Button
    Friend WithEvents LabelOptAfterCount As System.Windows.Forms.Label
    Friend WithEvents LabelRegisteredCount As System.Windows.Forms.Label
    Friend WithEvents LabelOptBeforeCount As System.Windows.Forms.Label
    Friend WithEvents LabelFolderCount As System.Windows.Forms.Label
    Friend WithEvents LabelFileCount As System.Windows.Forms.Label
    Friend WithEvents LabelExeCount As System.Windows.Forms.Label
    Friend WithEvents TabPageHelp As System.Windows.Forms.TabPage
    Friend WithEvents ButtonSeparateWindow As System.Windows.Forms.Button
    Friend WithEvents ButtonManual As System.Windows.Forms.Button
    Friend WithEvents TextBoxDescription As System.Windows.Forms.TextBox
    Friend WithEvents ButtonHelp2 As System.Windows.Forms.Button
    Friend WithEvents TabPageVersion As System.Windows.Forms.TabPage
    Friend WithEvents LabelWinVista As System.Windows.Forms.Label
    Friend WithEvents Label32 As System.Windows.Forms.Label
    Friend WithEvents Label33 As System.Windows.Forms.Label
    Friend WithEvents LabelWin10 As System.Windows.Forms.Label
    Friend WithEvents LabelWin7 As System.Windows.Forms.Label
    Friend WithEvents Label27 As System.Windows.Forms.Label
    Friend WithEvents LabelFileName As System.Windows.Forms.Label
    Friend WithEvents Label26 As System.Windows.Forms.Label
    Friend WithEvents Label25 As System.Windows.Forms.Label
    Friend WithEvents Label24 As System.Windows.Forms.Label
    Friend WithEvents LabelCreatedDate As System.Windows.Forms.Label
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents LabelVersion As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents CheckBoxSoundEffect As System.Windows.Forms.CheckBox
    Friend WithEvents TabPageSaveStatus As System.Windows.Forms.TabPage
    Friend WithEvents LabelStatus1 As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents ButtonRename As System.Windows.Forms.Button
    Friend WithEvents ButtonDelete As System.Windows.Forms.Button
    Friend WithEvents ButtonNewSave As System.Windows.Forms.Button
    Friend WithEvents ButtonOverwriteSave As System.Windows.Forms.Button
    Friend WithEvents ButtonLoad As System.Windows.Forms.Button
    Friend WithEvents TextBoxFolder As System.Windows.Forms.TextBox
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents LabelUnavailableMsg As System.Windows.Forms.Label
    Friend WithEvents ComboBoxFolder As System.Windows.Forms.ComboBox
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents LabelSaveDirModified As System.Windows.Forms.Label
    Friend WithEvents CheckBoxTopMost As System.Windows.Forms.CheckBox
    Friend WithEvents ExeReportToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FileReportToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OptionReportToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ItemReportToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ButtonStrongReset As System.Windows.Forms.Button
    Friend WithEvents LabelWeekdayArea As System.Windows.Forms.Label
    Friend WithEvents LabelTextMask As System.Windows.Forms.Label
    Friend WithEvents ScreenSaverRegisterToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents CheckBoxGraphBar As System.Windows.Forms.CheckBox
    Friend WithEvents LabelAspectTest As System.Windows.Forms.Label
    Friend WithEvents LabelLateNightTime As System.Windows.Forms.Label
    Friend WithEvents OpenFileDialogManual As System.Windows.Forms.OpenFileDialog
    Friend WithEvents MustRemoveFromScheduleListToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OptionBeforeAfterClickRegister1ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DeleteAllUnrunnableItemsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ButtonFileReceive As System.Windows.Forms.Button
    Friend WithEvents LabelOptAfter As System.Windows.Forms.Label
    Friend WithEvents LabelOptBefore As System.Windows.Forms.Label
    Friend WithEvents OpenAppFolderToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TextBoxPrintLabelExe As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxPrintLabelFile As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxPrintLabelBefore As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxPrintLabelAfter As System.Windows.Forms.TextBox
    Friend WithEvents LabelAfter As System.Windows.Forms.Label
    Friend WithEvents LabelBefore As System.Windows.Forms.Label
    Friend WithEvents ContinueOpenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents StopFunctionToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CheckBoxNearTimeNoRun As System.Windows.Forms.CheckBox
    Friend WithEvents Panel8 As System.Windows.Forms.Panel
    Friend WithEvents RunRecordToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents EnableRunRecordToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OpenRunRecordToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RunRecordCountToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Keep5ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Keep10ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Keep50ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Keep100ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CheckBoxRecordRun As System.Windows.Forms.CheckBox
    Friend WithEvents FileThumbnailOpenFolderToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator18 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents OpenAppFolderRToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CheckBoxClock As System.Windows.Forms.CheckBox
    Friend WithEvents RecAddDuplicateTestToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MigrateFromMediaPlayerTest1ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ButtonOptionCreate As System.Windows.Forms.Button
    Friend WithEvents UsableFileSettingsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExeExtensionAttributesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CheckBoxAfter As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxBefore As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' Clicking a link raises LinkClicked. LinkVisited is not set automatically, so the visited
    ''' colour appears only if code sets it.
    ''' </summary>
    Friend WithEvents LinkLabelRecordOpen As System.Windows.Forms.LinkLabel
    Friend WithEvents LinkLabelSchedule As System.Windows.Forms.LinkLabel
    Friend WithEvents LinkLabelAfterRun As System.Windows.Forms.LinkLabel
    Friend WithEvents TabPage2Display As System.Windows.Forms.TabPage
    Friend WithEvents CheckBoxRecordOpen As System.Windows.Forms.CheckBox
    Friend WithEvents ExeShowManualToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ButtonBatchCreate As System.Windows.Forms.Button
    Friend WithEvents IconColorResetTestToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RecycleUnusedFilesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ComboBoxGraphType As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBoxZoom As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox2 As System.Windows.Forms.ComboBox
    Friend WithEvents RadioButtonSluggish As System.Windows.Forms.RadioButton
    Friend WithEvents TrayLoadFileRunToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ButtonRunTrayOpen As System.Windows.Forms.Button
    Friend WithEvents FolderOpenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LabelBottomRightTest As System.Windows.Forms.Label
    Friend WithEvents ComboBoxSomething As System.Windows.Forms.ComboBox
    Friend WithEvents ExeCopyFullPathToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FileCopyFullPathToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OptionCopyFullToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CheckBoxSomething As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' Value must stay between Minimum and Maximum, or assignment throws
    ''' ArgumentOutOfRangeException. The ValueChanged event fires for assignments from code as well
    ''' as for drags.
    ''' </summary>
    Friend WithEvents TrackBarSizeUnused As System.Windows.Forms.TrackBar
    Friend WithEvents CheckBoxStandardSizeLarge As System.Windows.Forms.CheckBox
    Friend WithEvents LabelResizableFormSizeUnused As System.Windows.Forms.Label
    Friend WithEvents PictureBoxFormSize As System.Windows.Forms.PictureBox
    Friend WithEvents DummyToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LabelNextMask As System.Windows.Forms.Label
    Friend WithEvents ImmediateHibernateToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ShowPropertiesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents IEToEdgeMigrationToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LabelWin11 As System.Windows.Forms.Label
    Friend WithEvents ButtonStrongMediumReset As System.Windows.Forms.Button
    Friend WithEvents CheckBoxTouchCorrection As System.Windows.Forms.CheckBox

    ''' <summary>
    ''' These three Public strings start as Nothing. In Visual Basic the = operator and Len treat
    ''' Nothing as an empty string, so TextValue1 = "" is True before assignment. Calling a String
    ''' instance member such as .Length on Nothing still throws a NullReferenceException.
    ''' </summary>
    Public TextValue1 As String
    Public TextValue2 As String
    Public TextValue3 As String
    ''' <summary>
    ''' Integer fields start at 0, so a pointer position read before any mouse-down is recorded
    ''' reports the point (0, 0).
    ''' </summary>
    Private _mouseDownX As Integer
    Private _mouseDownY As Integer
    Private _flag1 As Boolean
    Private _flag2 As Boolean
    ''' <summary>
    ''' Now is evaluated when the form instance is constructed, not when the window is first shown.
    ''' Any interval measured from this value before it is next updated therefore includes the time
    ''' spent building and loading the form.
    ''' </summary>
    Private _lastCheckTime As System.DateTime = Now
    Private _flag3 As Boolean
    Private _wasMinimized As Boolean
    Public Launched As Boolean
    ''' <summary>
    ''' Declared As Object, so member access on it is late-bound. That compiles only with Option
    ''' Strict Off, and it fails at run time if the object lacks the member. The field holds Nothing
    ''' until assigned.
    ''' </summary>
    Private _pendingState As Object
    ''' <summary>
    ''' Visual Basic identifiers are case-insensitive, so Public Flag1 and Private _flag1 can
    ''' coexist only because of the leading underscore. They are two separate fields, and the same
    ''' holds for Flag2, Flag3 and Flag4 against their underscore-named counterparts.
    ''' </summary>
    Public Flag1 As Boolean
    ''' <summary>
    ''' A ColorMatrix is the 5x5 matrix passed to ImageAttributes.SetColorMatrix to transform
    ''' colours while an image is drawn. Each of the three fields is Nothing until a matrix is
    ''' assigned.
    ''' </summary>
    Private _defaultMatrix As System.Drawing.Imaging.ColorMatrix
    Private _plainMatrix As System.Drawing.Imaging.ColorMatrix
    Private _folderMatrix As System.Drawing.Imaging.ColorMatrix
    ''' <summary>
    ''' A Color field defaults to Color.Empty, whose IsEmpty is True and whose alpha, red, green and
    ''' blue are all zero. Used for drawing before assignment, it is fully transparent.
    ''' </summary>
    Private _accentColor As System.Drawing.Color
    Private _initializing As Boolean
    Private _useAlternateSize As Boolean
    Private _pendingSave As Boolean
    ''' <summary>
    ''' Single fields start at 0.0, so a size multiplied by this value before it is set collapses to
    ''' zero; for example, 120 * 0 gives 0. Although its name starts with an underscore, the field
    ''' is Public.
    ''' </summary>
    Public _dpiScale As Single
    Public Flag2 As Boolean
    Public HiddenForLaunch As Boolean
    Public HasDuplicateNames As Boolean
    ''' <summary>
    ''' A Public Const is fixed at compile time and substituted at every use. It cannot change at
    ''' run time, and code compiled against it keeps the value 5 until rebuilt.
    ''' </summary>
    Public Const DefaultCount As Integer = 5
    ''' <summary>
    ''' Keeping the Mutex in a field keeps the object reachable for as long as the form is. A Mutex
    ''' acquired through WaitOne is owned by the acquiring thread, and ReleaseMutex called from any
    ''' other thread throws ApplicationException.
    ''' </summary>
    Public AppMutex As System.Threading.Mutex
    ''' <summary>
    ''' Public despite the underscore prefix, like _isLoading, _isSuspended, _forceRedraw and the
    ''' other Public underscore-named fields. Any code holding a reference to the form can set it.
    ''' </summary>
    Public _shutdownPending As Boolean
    ''' <summary>
    ''' DateTime fields default to DateTime.MinValue, the first day of year 1. Subtracting that from
    ''' Now gives a span of roughly two thousand years, so an elapsed-time test against an
    ''' unassigned stamp always reads as long ago.
    ''' </summary>
    Public LastErrorTime As System.DateTime
    Private _flag4 As Boolean
    Public _savedWidth As Integer
    Public _savedHeight As Integer
    Public _savedLeft As Integer
    Public _savedTop As Integer
    ''' <summary>
    ''' A Rectangle defaults to Rectangle.Empty, with X, Y, Width and Height all zero and IsEmpty
    ''' True.
    ''' </summary>
    Public _startBounds As Rectangle
    ''' <summary>
    ''' Array fields are Nothing until assigned. For Each over Nothing throws a
    ''' NullReferenceException, and UBound(Nothing) throws an ArgumentNullException, so code must
    ''' test for Nothing before using any String() field here.
    ''' </summary>
    Private _exeFileNames As String()
    ''' <summary>
    ''' FormWindowState has Normal as its zero value, so this field reads as Normal until something
    ''' assigns Minimized or Maximized.
    ''' </summary>
    Private _initialWindowState As System.Windows.Forms.FormWindowState
    Private _isIdle As Boolean
    Private _lastUrl As String
    Public ExitRequested As Boolean
    Private _isFlashing As Boolean
    Private _isFlashing2 As Boolean
    Private _isRefreshing As Boolean
    Private _flag5 As Boolean
    Private _isInitialized As Boolean
    Public IsExiting As Boolean
    Public ReadyToShow As Boolean
    Private _flag6 As Boolean
    Private _flag7 As Boolean
    Private _flag8 As Boolean
    Private _flag9 As Boolean
    Public IsPopupShown As Boolean
    Public IsItemLoading As Boolean
    Public IsMenuShown As Boolean
    Public Flag3 As Boolean
    Public _fontApplied As Boolean
    Private _lastMouseX As Integer
    Private _lastMouseY As Integer
    Private _lastMouseX2 As Integer
    Private _lastMouseY2 As Integer
    Private _lastMoveX As Integer
    Private _lastMoveY As Integer
    Private _lastMouseX3 As Integer
    Private _lastMouseY3 As Integer
    Private _flag10 As Boolean
    ''' <summary>
    ''' Typed As Object like _pendingState and HelpFormInstance, so calls through it are late-bound
    ''' and are resolved only at run time.
    ''' </summary>
    Public SplashForm As Object
    Public ShowedInitialSetup As Boolean
    Private _lastInputFloor As System.DateTime
    Private _value1 As Integer
    Private _value2 As Integer
    Private _value3 As Integer
    Private _value4 As Integer
    Public ExtraFirst As Integer
    ''' <summary>
    ''' Inside this class an unqualified Day refers to this Public Integer field. Calling the Visual
    ''' Basic Day(date) function from the class therefore needs qualification as DateAndTime.Day,
    ''' because Day(x) here would be read as indexing an Integer.
    ''' </summary>
    Public Day As Integer
    Private _detailedLogging As Boolean
    Private _flag11 As Boolean
    Private _isFirstRun As Boolean
    Public IsDataMissing As Boolean
    Public LaunchCount As Integer
    Public IsPostLoad As Boolean
    Public SkipAllStartup As Boolean
    Public NormalStartup As Boolean
    Public SkipStartupTasks As Boolean
    Public LastActivityTime As System.DateTime
    Public IsActive As Boolean
    Private _flag12 As Boolean
    Public HasSpecialItem As Boolean
    Public NextCheckTime As System.DateTime
    Private _hasPendingSave As Boolean
    Private _isReady As Boolean
    Private _allowMinimizedLayout As Boolean
    Private _listUpdated As Boolean
    Public _isLoading As Boolean
    Private _isApplying As Boolean
    Public ShortcutArguments As String
    Private _busy As Boolean
    Private _hasChanges As Boolean
    ''' <summary>
    ''' Two-dimensional arrays stay Nothing until created or ReDim'd. GetLength(0) and GetLength(1)
    ''' give the size of each dimension, and ReDim Preserve can resize only the last dimension, so
    ''' growing the first one loses nothing only if the array is rebuilt.
    ''' </summary>
    Private _pathGrid As String(,)
    Private _indexGrid As Integer(,)
    Private _duplicateLastIndex As Integer
    Private _maxDuplicateCount As Integer
    Private _suppressDuplicatePrompt As Boolean
    Private _hideOnMinimize As Boolean
    Private _pendingScan As Boolean
    Private _hoverArmed As Boolean
    Private _hoverRow As Integer
    ''' <summary>
    ''' Point fields default to (0, 0), which equals Point.Empty. A saved position that was never
    ''' assigned is indistinguishable from a real position at the top-left corner.
    ''' </summary>
    Private _lastCursorPosition As System.Drawing.Point
    Private _previousRow As Integer
    Private _dragStartTime As System.DateTime
    Private _hitRegionStart As Integer
    Private _hitRegionWidth As Integer
    Private _flag13 As Boolean
    Private _lastSwitchTime As System.DateTime
    Private _flag14 As Boolean
    Private _flag15 As Boolean
    Private _hasShownOnce As Boolean
    Private _flag16 As Boolean
    Private _flag17 As Boolean
    Private _isUpdatingDisplay As Boolean
    Private _hoverRow2 As Integer
    Private _currentRow As Integer
    Private _lastSelectedIndex As Integer
    Private _dataChanged As Boolean
    Public Armed As Boolean
    Private _triggered As Boolean
    Private _bottomClicked As Boolean
    Private _clickCount As Integer
    Private _initialized As Boolean
    Private _itemMeasured As Boolean
    Public PendingRefresh As Boolean
    Private _startDate As System.DateTime
    Private _targetDate As System.DateTime
    Public AuxText As String
    Public AuxTitle As String
    Public CurrentIndex As Integer
    Private _isUpdating As Boolean
    Private _startHour As Integer
    Private _startMinute As Integer
    Private _startSecond As Integer
    Private _lastChangeTime As System.DateTime
    Private _isRedrawing As Boolean
    Private _needsRedraw As Boolean
    Private _flag18 As Boolean
    Private _clickTime As System.DateTime
    Private _clickExpireTime As System.DateTime
    Private _hoverIndex As Integer
    Private _anchorIndex As Integer
    Private _dragStartX As Integer
    Private _dragStartY As Integer
    Private _isSelectionDirty As Boolean
    Private _isEndHandleHit As Boolean
    Private _value5 As Integer
    Private _value6 As Integer
    Private _value7 As Integer
    Private _value8 As Integer
    Private _value9 As Integer
    Private _value10 As Integer
    Private _value11 As Integer
    Private _value12 As Integer
    Private _value13 As Integer
    Private _value14 As Integer
    Private _value15 As Integer
    Private _value16 As Integer
    Private _value17 As Integer
    Private _value18 As Integer
    Private _value19 As Integer
    Private _value20 As Integer
    Private _value21 As Integer
    Private _value22 As Integer
    Private _modeCode As Integer
    Private _flag19 As Boolean
    Private _isPrevious As Boolean
    Public Factor1 As Single
    Private _flag20 As Boolean
    Private _value23 As Integer
    Private _value24 As Integer
    Private _loadStep As Integer
    Private _value25 As Integer
    Private _value26 As Integer
    Private _value27 As Integer
    Private _flag21 As Boolean
    Private _flag22 As Boolean
    Private _value28 As Integer
    Private _value29 As Integer
    Private _isRepositioned As Boolean
    Private _isCentered As Boolean
    Private _lastShownAt As System.DateTime
    Public AutoHide As Boolean
    ''' <summary>
    ''' Point and Size both default to all-zero values. A window restored from this pair before it
    ''' is assigned would sit at the origin with zero width and height.
    ''' </summary>
    Private _savedLocation As System.Drawing.Point
    Private _savedSize As System.Drawing.Size
    Private _hasSavedPlacement As Boolean
    Private _value30 As Integer
    Private _value31 As Integer
    Private _hoverIndex2 As Integer
    Private _highlightedRow As Integer
    Private _isUpdatingSelection As Boolean
    Private _labelWidth As Single
    Private _value32 As Integer
    Private _isCountDirty As Boolean
    Private _lastRefreshTime As System.DateTime
    Private _isSettingEditorText As Boolean
    Private _isSettingAltText As Boolean
    Private _isPendingRefresh As Boolean
    Public DirtyFirstList As Boolean
    Public DirtySecondList As Boolean
    Public DirtyTimeList As Boolean
    Public NeedsRefresh As Boolean
    Public _isRefreshing2 As Boolean
    Public _entryTime As System.DateTime
    Private _flag23 As Boolean
    Private _flag24 As Boolean
    Private _flag25 As Boolean
    Private _value33 As Integer
    Private _displayUntil As System.DateTime
    Private _hasDisplayTimer As Boolean
    Private _timedFilePath As String
    Public Flag4 As Boolean
    Public Timestamp1 As System.DateTime
    Private _baseDate As System.DateTime
    Private _lastStampSecond As Integer
    Private _longValue1 As Long
    Private _time1 As System.DateTime
    Private _time2 As System.DateTime
    Private _isClosing As Boolean
    Private _isLaunched As Boolean
    Private _skipContextMenu As Boolean
    Private _time3 As System.DateTime
    Private _time4 As System.DateTime
    Private _flag26 As Boolean
    Private _panelsHidden As Boolean
    Private _flag27 As Boolean
    Public _isSuspended As Boolean
    Private _flag28 As Boolean
    Public _forceRedraw As Boolean
    Private _isCentering As Boolean
    Private _lastPromptAt As System.DateTime
    Private _time5 As System.DateTime
    Private _time6 As System.DateTime
    Private _flag29 As Boolean
    Private _isAnimating As Boolean
    Private _suppressResize As Boolean
    Private _skipNextResize As Boolean
    Private _hasRecords As Boolean
    Private _resetDone As Boolean
    Private _progressStep As Integer
    ''' <summary>
    ''' This is the only Integer field with an initializer: it starts at 10, while every other
    ''' Integer here starts at 0.
    ''' </summary>
    Private _progressTotal As Integer = 10
    Private _lastTick As System.DateTime
    Private _opacityMode As Integer
    Private _statusText As String
    Public _isRestoringWindow As Boolean
    Private _hideToTrayOnClose As Boolean
    Private _value34 As Integer
    Private _isLayoutSuspended As Boolean
    Private _isRescaling As Boolean
    Public BaseClientWidth As Integer
    Public BaseClientHeight As Integer
    Public ScaleFactor As Single
    Public _baseScale As Single
    Public SavedClientWidth As Integer
    Public SavedClientHeight As Integer
    Private _maxClientWidth As Integer
    Private _maxClientHeight As Integer
    Public IsScaling As Boolean
    ''' <summary>
    ''' Font is IDisposable and wraps a GDI+ font. Replacing this reference does not dispose the
    ''' previous Font, and the field is Nothing until assigned.
    ''' </summary>
    Public BaseFont As System.Drawing.Font
    Public _fontScale As Single
    ''' <summary>
    ''' Compile-time constants 0 and 1, usable as Case labels in a Select Case. Because they are
    ''' Private, code outside the class must use their numeric values.
    ''' </summary>
    Private Const ModeFirst As Integer = 0
    Private Const ModeSecond As Integer = 1
    Private _flag30 As Boolean
    Public Hidden As Boolean
    Private _lastResizeTime As System.DateTime
    Private _isDragActive As Boolean
    Private _isFullyLoaded As Boolean
    Private _savedLocation2 As System.Drawing.Point
    Private _maximizedSize As System.Drawing.Size
    Private _hasSavedBounds As Boolean
    Private _baseWidth As Integer
    Private _designHeight As Integer
    Private _comboFontSize As Integer
    Private _isLayingOut As Boolean
    Private _lastClientWidth As Integer
    Private _lastClientHeight As Integer
    Private _stringList1 As String()
    Private _isCentering2 As Boolean
    Private _isFormSetup As Boolean
    Private _value35 As Integer
    Private _flag31 As Boolean
    Private _isApplyingSize As Boolean
    Private _currentWidth As Integer
    Private _value36 As Integer
    Private _isSizeLocked As Boolean
    Private _lastWidth As Integer
    Private _lastHeight As Integer
    Private _single1 As Single
    Private _borderWidth As Integer
    Private _borderHeight As Integer
    ''' <summary>
    ''' Before assignment, both _sizeMode Is Nothing and _sizeMode = "" are True, because the Visual
    ''' Basic = operator treats Nothing as an empty string.
    ''' </summary>
    Private _sizeMode As String
    Private _isMaximizing As Boolean
    Private _lastZoomScale As Single
    Private _largeState As FloatSet
    Private _mediumState As FloatSet
    Private _scaleState As FloatSet
    Private _isShowing As Boolean
    Private _value37 As Integer
    Private _value38 As Integer
    Public HelpFormInstance As Object
    Public _isReadOnly As Boolean
    Private _hoverExpired As Boolean
    Private PendingOpenClick As Boolean
    ''' <summary>
    ''' These names differ from _lastMouseX and _lastMouseY only by the underscore, so they are
    ''' separate fields with separate values.
    ''' </summary>
    Private LastMouseX As Integer
    Private LastMouseY As Integer
    Private _lastEdgeHitAt As System.DateTime
    Private _time7 As System.DateTime
    Private _detectedFolderName As String
    Public IsMouseHeld As Boolean
    Private _isComboEnlarged As Boolean
    Private _isSyncing As Boolean
    Private _isRefreshing3 As Boolean
    Private _stringList2 As String()
    ''' <summary>
    ''' An instance field initializer runs when the form object is constructed, before the rest of
    ''' the constructor body. The path is built once from AppState.StartTimeLogFolder, a backslash
    ''' and a fixed subfolder name, and later changes to that AppState value do not update it. If
    ''' StartTimeLogFolder is Nothing, &amp; treats it as empty, and the result is a path that
    ''' begins with the backslash.
    ''' </summary>
    Private BasePath As String = AppState.StartTimeLogFolder & "\保存設定"
    ''' <summary>
    ''' Built the same way from AppState.StartTimeLogPrefix, so this path and BasePath differ only
    ''' in their root and end in the same subfolder name.
    ''' </summary>
    Private LegacyBasePath As String = AppState.StartTimeLogPrefix & "\保存設定"
    Private _isRecovered As Boolean
    Private _isFullyOpaque As Boolean
    Private HasFlashed As Boolean
    Private _isClickOnLeft As Boolean
    Private SkipNameCheck As Boolean
    Private LastName As String
    Private OriginalName As String
    Private PanelOpen As Boolean
    Private LastActivity As System.DateTime
    Private IsDirty As Boolean
    Private IncludeChecked As Boolean
    Private ClickArmed As Boolean
    Private MouseBusy As Boolean
    Private IsHovered As Boolean
    Private IsNavigating As Boolean
    Private LastDayStamp As System.DateTime
    Private LastTimeStamp As System.DateTime
    Private ForceColorRefresh As Boolean
    Private _isBusy As Boolean
    Private _text1 As String
    Private _lastLogWrite As System.DateTime
    Private _logDirty As Boolean
    Private _logLines As String()
    Private _logFileBusy As Boolean
    Private _pendingLogEntries As String()
    Private _pendingLogCount As Integer
    Private _lastTypeThreeEntry As AppState.ProgramEntry
    Private _previousTypeThreeEntry As AppState.ProgramEntry
    Private _latestTypeThreeEntry As AppState.ProgramEntry
    Private _updatingRadios As Boolean
    Private _lastTickTime As System.DateTime
    ''' <summary>
    ''' Not declared WithEvents, so Handles clauses cannot bind to this popup's events; any handlers
    ''' must be attached with AddHandler. The same applies to _explanationForm and the two Label
    ''' fields below.
    ''' </summary>
    Private _popupWindow As PlaybackPopup
    Private _flag32 As Boolean
    ''' <summary>
    ''' A Public field separate from the Private _isBusy, _busy and _busy2. Setting one of them
    ''' leaves the others unchanged.
    ''' </summary>
    Public IsBusy As Boolean
    Private _optionsToolStarted As Boolean
    Public DialogsDisabled As Boolean
    Private _readmePath As String
    Private _explanationForm As ExplanationForm
    Private _deletedCount As Integer
    Private _failedCount As Integer
    ''' <summary>
    ''' These Labels are plain fields. A Label assigned to them appears on screen only after it is
    ''' added to some control's Controls collection.
    ''' </summary>
    Private _sizeLabel As System.Windows.Forms.Label
    Private _fontLabel As System.Windows.Forms.Label
    Private _single2 As Single
    Private _lastScale As Single
    Private _appliedStep As Integer
    Private _targetStep As Integer
    Private _pressX As Integer
    Private _pressY As Integer
    Private _anchorStep As Integer
    Private _showGuides As Boolean
    Private _busy2 As Boolean
    Private _forceRefresh As Boolean
    Private _handlingDrag As Boolean
    Private _lastIndex As Integer
    Private _strongResetArmed As Boolean

End Class

' Declares the designer half of a Windows Forms window. Its controls are held as WithEvents
' fields: check boxes paired with numeric up-downs and horizontal scroll bars, combo boxes,
' buttons, file dialogs and three timers. Plain fields beside them hold image and launcher paths,
' an output bitmap, command arguments and run state. The constructor runs InitializeComponent, and
' Dispose releases the component container before handing off to the base form. The public fields
' are open for other code in the program to read and set.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally makes MyBase.Dispose run even when disposing the container throws, so the
        ' form's own window and handles are still released.
        Try
            ' disposing is False when called from the finalizer, and then managed objects such as
            ' the container must not be touched. The Nothing check covers a form whose container
            ' was never assigned.
            If disposing AndAlso _components IsNot Nothing Then
                _components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private _components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets methods attach with Handles clauses, and assigning a new control to one of
    ''' these fields moves those handlers from the old instance to the new one. Friend exposes each
    ''' control to the rest of the assembly.
    ''' </summary>
    Friend WithEvents _cornerComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents _zoomNumericUpDown As System.Windows.Forms.NumericUpDown
    Friend WithEvents _displayTimeNumericUpDown As System.Windows.Forms.NumericUpDown
    Friend WithEvents _displayTimeLabel As System.Windows.Forms.Label
    Friend WithEvents _opacityNumericUpDown As System.Windows.Forms.NumericUpDown
    Friend WithEvents _transparentCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents _shapeComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents _fullScreenCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents _sizeNumericUpDown As System.Windows.Forms.NumericUpDown
    Friend WithEvents _sizeLabel As System.Windows.Forms.Label
    Friend WithEvents _hourlyChimeCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents _fadeCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents _yNumericUpDown As System.Windows.Forms.NumericUpDown
    Friend WithEvents _yLabel As System.Windows.Forms.Label
    Friend WithEvents _xNumericUpDown As System.Windows.Forms.NumericUpDown
    Friend WithEvents _xLabel As System.Windows.Forms.Label
    Friend WithEvents _optionLabel As System.Windows.Forms.Label
    Friend WithEvents _fileNameLabel As System.Windows.Forms.Label
    Friend WithEvents _edgePositionCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents _zoomCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents _displayTimeCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents _opacityCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents _shapeCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents _sizeCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents _centerPositionCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents _japaneseCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents _textBox As System.Windows.Forms.TextBox
    Friend WithEvents _characterCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents _characterOpacityLabel As System.Windows.Forms.Label
    Friend WithEvents _colorComboBox As System.Windows.Forms.ComboBox
    ''' <summary>
    ''' Windows Forms timers raise Tick on the UI thread, so their handlers can update the controls
    ''' above directly without Invoke. The same holds for _blinkTimer and _measureTimer.
    ''' </summary>
    Friend WithEvents _secondTimer As System.Windows.Forms.Timer
    Friend WithEvents _copyTextBox As System.Windows.Forms.TextBox
    Friend WithEvents _loadImageButton As System.Windows.Forms.Button
    Friend WithEvents _openFileDialog As System.Windows.Forms.OpenFileDialog
    Friend WithEvents _copyOptionsButton As System.Windows.Forms.Button
    Friend WithEvents _xHScrollBar As System.Windows.Forms.HScrollBar
    Friend WithEvents _scrollBarCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents _zoomHScrollBar As System.Windows.Forms.HScrollBar
    Friend WithEvents _sizeHScrollBar As System.Windows.Forms.HScrollBar
    Friend WithEvents _yHScrollBar As System.Windows.Forms.HScrollBar
    Friend WithEvents _characterOpacityHScrollBar As System.Windows.Forms.HScrollBar
    Friend WithEvents _displayTimeHScrollBar As System.Windows.Forms.HScrollBar
    Friend WithEvents _opacityHScrollBar As System.Windows.Forms.HScrollBar
    Friend WithEvents _blinkLabel As System.Windows.Forms.Label
    Friend WithEvents _blinkTimer As System.Windows.Forms.Timer
    Friend WithEvents _color2ComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents _color3ComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents _fontCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents _fontLabel As System.Windows.Forms.Label
    Friend WithEvents _fontPanel As System.Windows.Forms.Panel
    Friend WithEvents _clockCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents _tickMarkCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents _digitalCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents _secondCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents _shortcutButton As System.Windows.Forms.Button
    Friend WithEvents _saveFileDialog As System.Windows.Forms.SaveFileDialog
    Friend WithEvents _saveAndExitCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents _shortcutWithImageButton As System.Windows.Forms.Button
    Friend WithEvents _timeMeasureCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents _measureTimer As System.Windows.Forms.Timer
    Friend WithEvents _sepiaCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents _blackWhiteCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents _colorsButton As System.Windows.Forms.Button
    Friend WithEvents _tintCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents _tintComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents _startupButton As System.Windows.Forms.Button
    Friend WithEvents _typeCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents _typeNumberNumericUpDown As System.Windows.Forms.NumericUpDown
    Friend WithEvents _typeInvertCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents _typePictureBox As System.Windows.Forms.PictureBox
    Friend WithEvents _typeLoadCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents _minOpacityCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents _characterOpacityNumericUpDown As System.Windows.Forms.NumericUpDown
    Friend WithEvents _typeMinOpacityNumericUpDown As System.Windows.Forms.NumericUpDown
    Friend WithEvents _minOpacityHScrollBar As System.Windows.Forms.HScrollBar
    Friend WithEvents _minOpacityLabel As System.Windows.Forms.Label
    Friend WithEvents _overflowLabel As System.Windows.Forms.Label
    Friend WithEvents _longTextLabel As System.Windows.Forms.Label
    Friend WithEvents _characterLengthLabel As System.Windows.Forms.Label

    Private _imagePath As String
    ''' <summary>
    ''' Created as a 4 by 4 pixel bitmap when the form is constructed, so the field is not Nothing
    ''' at start.
    ''' </summary>
    Private _outputBitmap As New Bitmap(4, 4)
    Private _launcherPath As String
    ''' <summary>
    ''' Starts as an empty string rather than Nothing, so it can be concatenated or measured without
    ''' a null check. _imagePath, _launcherPath and _lastError have no initializer and start as
    ''' Nothing.
    ''' </summary>
    Private _commandArguments As String = ""

    Public IsStarted As Boolean = False
    Public Title As String = ""
    ''' <summary>
    ''' -1 is the value ComboBox.SelectedIndex reports when nothing is selected, so this default
    ''' reads as no selection. ShapeIndex below starts the same way.
    ''' </summary>
    Public SelectedIndex As Integer = -1
    Public FileName As String = ""
    Public ShapeIndex As Integer = -1

    Public ExportPath As String
    Public Caption As String
    Public Status As String
    Public IsRunning As Boolean = False
    Public StartTime As DateTime

    ''' <summary>
    ''' Starts True while _isLoaded starts False, so each new form begins in a first-run,
    ''' not-yet-loaded state.
    ''' </summary>
    Private _isFirstRun As Boolean = True
    ''' <summary>
    ''' A SettingsFile instance is created with every form, so this field is set before the
    ''' constructor body runs.
    ''' </summary>
    Private _layerBuilder As New SettingsFile
    Private _currentText As String = ""
    Private _isLoaded As Boolean = False
    Private _lastError As String
    ''' <summary>
    ''' VB array sizes are upper bounds, so (5) gives six slots indexed 0 to 5, each Nothing until
    ''' assigned. Extensions below has the same six-slot shape.
    ''' </summary>
    Private _presetImages(5) As String
    ''' <summary>
    ''' A bare file name with no directory part. Because it is Public, other code can change it
    ''' after construction.
    ''' </summary>
    Public SettingsFileName As String = "Viewer固定設定.dat"
    Private _maskBitmap As Bitmap
    Public Extensions(5) As String
    Public ExtensionFilter As String

    ''' <summary>
    ''' Field initializers above run before this body, so _outputBitmap, _layerBuilder and both
    ''' arrays already exist when InitializeComponent is called.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub
End Class

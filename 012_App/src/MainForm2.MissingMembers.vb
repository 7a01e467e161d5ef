Partial Public Class MainForm2

    ' The names of the named mutexes that CheckSingleInstance tests: this program's own (the one
    ' that 006 and 009 test for the main program), an older version's, and the copy tool's (009).
    Public CurrentMutexName As String = "起動時刻管理18年03月34日"
    Public OldVersionMutexName As String = "起動時刻管理"
    Public CopyToolMutexName As String = "起動時刻コピー18年08月33日"
    Private _instanceMutex As System.Threading.Mutex

    ' Fields that the code reads and writes here and that no file declares.
    Private _afterClicked, _beforeClicked, _exeClicked, _fileClicked, _inTick, _isSelectedRowVisible, _loadFinished As Boolean
    Private _showFileSize, _showHistory, _showStatus, _simulateSmallScreen, _viewerAlarm As Boolean
    Private _afterColumnLeft, _afterColumnRight, _afterColumnX, _beforeColumnLeft, _beforeColumnRight, _beforeColumnX As Integer
    Private _checkColumnLeft, _checkColumnRight, _exeColumnLeft, _exeColumnRight, _fileColumnLeft, _fileColumnRight As Integer
    Private _hideColumnLeft, _hideColumnRight, _iconColumnX, _selectedColumnX, _thumbnailColumnX, _timeColumnLeft, _timeColumnRight As Integer
    Private _linkHitLeft, _linkHitRight, _splitLeft, _splitRight As Integer
    Private _holdCount, _nextWait, _tickCount, _screenHeight, _screenWidth, _workAreaHeight, _workAreaWidth As Integer
    Private _checkFontSize As Single, _trayFontRatio As Single = 1
    Private _scanStartedAt, _scanEndedAt, _viewerAlarmAt As Date

    ' Fields that the other forms read and write through AppState.MainFormInstance.
    Public bbi, bbq, bdg, FormDialH, Formオプション, Frm画像起動1つ目更新中, list選択中, RemoveArray, pコンボボックス表示中, 起動待ち As Boolean
    Public SelectedDay, SelectedMonth As Integer
    Public azl As Single = 1, azt As Single = 1, fk_ritu As Single = 1, FontRate As Single = 1, FontScale As Single = 1, MGlR As Single = 1, SxR As Single = 1
    Public p幅 As Single = 1, p高 As Single = 1, 右クリックボタン_文字大きさ As Single = 1, 文字倍率 As Single = 1, 表示倍率 As Single = 1
    Public sNameMGlid As Font = Control.DefaultFont

    ''' <summary>
    ''' The path of a file in the main folder (the folder of this exe); an empty name gives the
    ''' folder with its closing "\".
    ''' </summary>
    Public Function btm(ByVal fileName As String, ByVal inMainFolder As Boolean) As String
        Return System.Windows.Forms.Application.StartupPath & "\" & fileName
    End Function

    ''' <summary>
    ''' Brings the drop window (DragDropForm, open while this window is hidden) to the front when it
    ''' refuses a drop, so that its message is seen.
    ''' </summary>
    Public Sub set_focus_hwnd(ByVal mode As Integer)
        For Each openForm As Form In System.Windows.Forms.Application.OpenForms
            If TypeOf openForm Is DragDropForm Then openForm.Activate()
        Next
    End Sub

    ''' <summary>Redraws the registered records (PictureBoxRec), as its caller's comment says.</summary>
    Private Sub RefreshRegisteredItems(ByVal mode As Integer)
        PictureBoxRec.Refresh()
    End Sub

    ''' <summary>
    ''' Lists the saved settings, the names that RefreshPresetList has put in SelectionComboBox, in
    ''' ログ_起動記録, from which NameSelectionForm offers them for SelectionComboBox and LoadPreset.
    ''' </summary>
    Public Sub ログ記録iniを読む()
        For Each item As Object In SelectionComboBox.Items
            ログ_起動記録.Items.Add(item)
        Next
    End Sub

    ''' <summary>
    ''' 1 is the warning sound of a refused add (so its callers' comment), the Beep that the
    ''' program's other warnings give; 0, after an add, names no sound and stays silent.
    ''' </summary>
    Private Sub PlayFeedback(ByVal mode As Integer)
        If mode = 1 Then My.Computer.Audio.PlaySystemSound(System.Media.SystemSounds.Beep)
    End Sub

    ' The steps below are called under names that no file holds and that match none of
    ' MainForm2's methods. Nothing in the program says what they did beyond their callers'
    ' names, so they change nothing yet.
    Private Sub ApplyPanelState(ByVal mode As Integer)
    End Sub

    Private Sub btnJI_ChkRec_Click(ByVal mode As Integer)
    End Sub

    Public Sub ConfirmRegistration(ByVal mode As Integer)
    End Sub

    Public Sub InvalidateLists(ByVal mode As Integer)
    End Sub

    Private Sub NotifyError(ByVal mode As Integer)
    End Sub

    Private Sub SelectViewPage(ByVal mode As Integer)
    End Sub

    Public Sub SetRunState(ByVal mode As Integer)
    End Sub

    Private Sub ShowNotice(ByVal mode As Integer)
    End Sub

    Private Sub ShowPointerHint(ByVal hint As Object)
    End Sub

    Private Sub ShowRegistrationStatus(ByVal mode As Integer)
    End Sub

    Private Sub ShowStatus(ByVal mode As Integer)
    End Sub

    Private Sub ShowHoverPanel(ByVal mode As Integer)
    End Sub

    Private Sub StopPreviousProcess(ByVal mode As Integer)
    End Sub

    Private Sub SwitchView(ByVal mode As Integer)
    End Sub

    Private Sub UpdateLayoutSettings(ByVal mode As Integer)
    End Sub

    Private Sub UpdatePreview(ByVal mode As Integer)
    End Sub

    Private Sub UpdateRuleList(ByVal mode As Integer)
    End Sub

    Public Sub bsu()
    End Sub

    Public Sub btf(ByVal mode As Integer)
    End Sub

    Public Sub cmh()
    End Sub

    Public Sub Dialog追時間c()
    End Sub

    Public Sub w_リスト内容操作()
    End Sub

    Public Function 代用非表示Sel(ByVal exeName As String) As Boolean
        Return False
    End Function

    ''' <summary>
    ''' Paints the EXE list, for which no files hold a routine: the rows as the mouse handlers count them (ExeRowHeight
    ''' pixels each from the scroll offset AppState.ScaleFactor), the selected EXE (ClickCount) in blue, and the run
    ''' column of a second click (_hitRegionStart, ExeRowHeight wide), at 30 px as the file list's check column.
    ''' </summary>
    Private Sub DrawEntryList(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles EntryListPicture.Paint
        If AppState.AutoSaveEnabled Or Hidden Then Exit Sub
        _hitRegionStart = CInt(30 * ScaleFactor * _dpiScale)
        _hitRegionWidth = AppState.ExeRowHeight
        e.Graphics.Clear(EntryListPicture.BackColor)
        Using nameFont As New Font(BaseFont.Name, AppState.ExeRowHeight * 0.5F, GraphicsUnit.Pixel)
            For row As Integer = CInt(Int(AppState.ScaleFactor / AppState.ExeRowHeight)) To AppState.MenuItems.Length - 1
                Dim top As Single = row * AppState.ExeRowHeight - AppState.ScaleFactor
                If top > EntryListPicture.Height Then Exit For
                Dim textBrush As Brush = Brushes.Black
                If row = AppState.ClickCount Then
                    e.Graphics.FillRectangle(Brushes.Blue, 0, top, EntryListPicture.Width, AppState.ExeRowHeight)
                    textBrush = Brushes.White
                End If
                e.Graphics.DrawString(CStr(row), nameFont, textBrush, 0, top)
                e.Graphics.DrawString("▶", nameFont, textBrush, _hitRegionStart, top)
                e.Graphics.DrawString(System.IO.Path.GetFileName(AppState.MenuItems(row).Title), nameFont, textBrush, _hitRegionStart + _hitRegionWidth, top)
            Next
        End Using
    End Sub

End Class

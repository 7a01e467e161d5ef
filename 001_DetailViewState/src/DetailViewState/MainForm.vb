' Shows every Windows Shell detail column of one file or folder as a scrollable name/value list
' painted onto ImagePreview, with an icon or image thumbnail beside it. Load sizes the window to
' the screen through FitToScreen and ApplyLayout. ReadCommandLine or the two load buttons then set
' _targetPath and call LoadTarget, which runs ReadAllProperties to fill _columnNames/_columnValues
' from Folder.GetDetailsOf, append computed rows, compact them into _rowNames/_rowValues with
' _rowSourceIndex, and size the columns before Paint draws them. Clicking a row toggles
' SharedState.BitFlags for that row's source column; SaveTimer writes the flags through _settings,
' and StatusTimer reloads them when the stored settings change. Every control size and font is a
' design value multiplied by _uiScale, which FitToScreen, Load, UpdateScale and ZoomButton change.
Imports Shell32
Namespace DetailViewState
    ''' <summary>
    ''' 詳細情報表示Form
    ''' </summary>
    ''' <remarks></remarks>
    Public Class MainForm
#Region "変数の定義"
        ''' <summary>
        ''' Shell object kept for the form's lifetime; ReadRotationFromColumn reuses it to open the
        ''' image's folder, while the property readers each create their own Shell instance.
        ''' </summary>
        Private _shell As New Shell32.ShellClass
        ''' <summary>
        ''' Holds the stored selection state: Load calls InitializeStorage before LoadSettings,
        ''' SaveTimer_Tick writes through WriteSettingsFile, and StatusTimer_Tick polls
        ''' HasSettingsChanged against _lastCheckedTime.
        ''' </summary>
        Public _settings As New DetailViewSettings

        ''' <summary>
        ''' Two rows indexed by shell column number: row 0 receives column names and row 1 values,
        ''' filled only by the two startup-folder readers for indexes 0 to 400.
        ''' </summary>
        Private _shellDetails(1, 500) As Object
        ''' <summary>
        ''' _columnNames and _columnValues are parallel and indexed by shell column number, with
        ''' computed rows appended after the last column; ReadAllProperties resizes them. _rowNames
        ''' and _rowValues are the compacted list that is painted, scrolled and copied.
        ''' </summary>
        Private _columnNames(10000), _columnValues(10000), _rowNames(10000), _rowValues(10000) As String
        ''' <summary>
        ''' For each display row, the index of its source entry in _columnNames, kept as text and
        ''' converted back to Integer where it is used as the key into SharedState.BitFlags, so a
        ''' mark belongs to a column rather than to a screen position.
        ''' </summary>
        Private _rowSourceIndex(1000) As String
        ''' <summary>
        ''' Recomputed on every paint from the ImagePreview height; the scroll clamps in MouseMove
        ''' and MouseWheel use the last painted value.
        ''' </summary>
        Private _visibleRows As Integer = 8    '一画面に表示できる行数
        Private _scrollX As Integer    '横スクロール位置
        ''' <summary>
        ''' Index into _rowNames of the first painted row; drag and wheel keep it between 0 and the
        ''' row count minus _visibleRows plus 2.
        ''' </summary>
        Private _topRow As Integer    '表示する一行目は全体の何行目か
        ''' <summary>
        ''' Starts as a font size, then ApplyLayout and ZoomButton set it to the measured height of
        ''' one glyph; every painted row is this plus 6 pixels tall.
        ''' </summary>
        Private _lineHeight As Integer = 12    '１行の高さ
        Private _spareCount As Integer = 0
        Private _nameColumnWidth As Integer = 0
        Private _folderPath As String
        Private _fileName As String
        Private _baseClientHeight As Integer
        Private _baseScrollTop As Integer
        Private _basePreviewHeight As Integer
        ''' <summary>
        ''' True until the end of MainForm_Load; while set, MainForm_SizeChanged only stretches
        ''' widths and leaves the list and scroll bar heights alone.
        ''' </summary>
        Private _isInitializing As Boolean = True
        ''' <summary>
        ''' Path of the file or folder being shown, taken from the command line or a load dialog; a
        ''' .lnk path also fills _linkTarget, and ShowLinkTargetCheck chooses which of the two
        ''' LoadTarget reads.
        ''' </summary>
        Private _targetPath As String
        Private _linkTarget As String  'リンク先
        ''' <summary>
        ''' Icon box geometry captured in Load after ApplyLayout, so LoadImagePreview can return the
        ''' box to its scaled size after enlarging it for an image thumbnail.
        ''' </summary>
        Private _iconTop As Integer
        Private _iconLeft As Integer
        Private _iconWidth As Integer
        Private _iconHeight As Integer
        ''' <summary>
        ''' Row last right-clicked in ImagePreview_MouseUp; the copy menu handlers read their row
        ''' from here.
        ''' </summary>
        Private _selectedRow As Integer
        ''' <summary>
        ''' Set only at the end of a successful LoadImagePreview; IconPreview_Click opens the image
        ''' window only while it is True.
        ''' </summary>
        Private _hasImage As Boolean = False
        ''' <summary>
        ''' Set by ReadFrameInfo for images with two or more frames; ReadAllProperties appends frame
        ''' rows only when it is True.
        ''' </summary>
        Private _hasFrames As Boolean = False
        ''' <summary>
        ''' When True, clicking the icon never opens the image window.
        ''' </summary>
        Public _isImageWindowDisabled As Boolean = False
        Private _imageFileName As String
        Private _imageBitmap As Bitmap
        ''' <summary>
        ''' Pointer position at MouseDown; MouseMove measures the drag from it, and MouseUp treats a
        ''' release at exactly this point as a click.
        ''' </summary>
        Private _mouseDownX As Integer
        Private _mouseDownY As Integer
        Private _showLoadButtons As Boolean = False
        ''' <summary>
        ''' When True, the program's own executable becomes the target whenever no command-line
        ''' argument is given.
        ''' </summary>
        Private _useSelfAsTarget As Boolean = False
        ''' <summary>
        ''' Time handed to HasSettingsChanged by StatusTimer_Tick; it starts at the moment the form
        ''' is constructed.
        ''' </summary>
        Public _lastCheckedTime As Date = Now
        ''' <summary>
        ''' Set by a left-click toggle and cleared by SaveTimer_Tick, so the settings file is
        ''' written only after a mark has changed.
        ''' </summary>
        Private _isSelectionChanged As Boolean = False
        ''' <summary>
        ''' Guards SaveTimer_Tick against starting a second write while one is running.
        ''' </summary>
        Private _isSaving As Boolean = False
        ''' <summary>
        ''' Shown during Load when an argument is given and hidden at the end of Load;
        ''' ReadAllProperties calls StopSpinner on it once per column read.
        ''' </summary>
        Private _waitForm As New WaitForm
        Private _isFolder As Boolean = False    'フォルダかどうか
        Private _listFontName As String = "ＭＳ 明朝"
        ''' <summary>
        ''' _topRow and _scrollX at MouseDown; MouseMove offsets these rather than the current
        ''' values, so the drag distance is always measured from the press.
        ''' </summary>
        Private _mouseDownTopRow As Integer
        Private _mouseDownScrollX As Integer
        ''' <summary>
        ''' Rating value with its filled stars, built on a right-click of the 評価 row and used
        ''' instead of the raw value by both single-row copy items.
        ''' </summary>
        Private _ratingText As String = ""
        ''' <summary>
        ''' Set by Paint to the row index whose rating stars were drawn, -1 otherwise; a marked row
        ''' at this index is tinted red instead of blue.
        ''' </summary>
        Private _ratingRow As Integer = -1
        Private _ratingStars As String
        Private _rotation As Integer = 0
        ''' <summary>
        ''' Shell column number whose name is 向き, found during ReadAllProperties; -1 makes
        ''' ReadRotationFromColumn return 0 without opening the folder.
        ''' </summary>
        Private _orientationColumn As Integer = -1
        Private _orientation As Integer
        Public _isCommentEnabled As Boolean = False
        ''' <summary>
        ''' Shortcut fields filled by ReadShortcutDetails and shown by AddShortcutRows, which
        ''' replaces empty ones with "." in the fields themselves.
        ''' </summary>
        Public _arguments As String 'オプション コマンド
        Public _iconLocation As String
        Public _isResolved As Boolean = False
        Public _description As String
        Public _hotkey As String
        Public _windowStyle As Integer
        Public _workingDirectory As String
        Public _isPreviewShown As Boolean = False
        ''' <summary>
        ''' Text of the last Copy All, which SaveAllMenuItem_Click writes to the file after
        ''' refreshing it.
        ''' </summary>
        Private _allRowsText As String = ""
        Public _outputWriter As System.IO.StreamWriter
        ''' <summary>
        ''' Unscaled reference client size; UpdateScale divides the current client size by these,
        ''' and the end of Load multiplies them by _uiScale to size the window.
        ''' </summary>
        Public _originalWidth As Integer
        Public _originalHeight As Integer
        ''' <summary>
        ''' Multiplier applied to every design coordinate and font size; changed by FitToScreen,
        ''' Load, UpdateScale and ZoomButton.
        ''' </summary>
        Public _uiScale As Single
        Public _designWidth As Integer
        Public _designHeight As Integer
        ''' <summary>
        ''' Largest client size whose window still fits the screen working area, measured by
        ''' FitToScreen; UpdateScale caps _uiScale so the scaled base size stays within it.
        ''' </summary>
        Private _maxClientWidth As Integer
        Private _maxClientHeight As Integer
        ''' <summary>
        ''' Re-entry guard shared by ApplyLayout and UpdateScale; while it is set, both return at
        ''' once.
        ''' </summary>
        Private _isLayouting As Boolean = False
        ''' <summary>
        ''' Design client size; every position and size in ApplyLayout is a coordinate in this space
        ''' multiplied by _uiScale, and FitToScreen keeps the same width-to-height ratio.
        ''' </summary>
        Private _baseWidth As Integer = 313
        Private _baseHeight As Integer = 296
#End Region

        Private Sub MainForm_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        End Sub

        ''' <summary>
        ''' Startup runs in a fixed order: the modal check form, then GetWindowsVersionName, which
        ''' can end the program, then screen measuring and layout, then settings, then
        ''' ReadCommandLine, which loads the target. The window is shown at its final size and
        ''' position only after all of that.
        ''' </summary>
        Private Sub MainForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
            SharedState.ScaleFactor = 1
            _uiScale = 1
            'フォーム起動
            Show() '表示、実行時間の計測と最小化阻止用

            Dim commandText As String
            Dim listFont As Font
            Dim checkForm As New StartupCheckForm()
            ' ShowDialog blocks, so nothing is read from the command line until the check form
            ' closes.
            checkForm.ShowDialog()

            ' Command() returns the whole argument string; a non-empty one means a target was
            ' given, so the wait form stays up while its properties are read.
            commandText = Command()
            If _useSelfAsTarget = True Then
                commandText = Application.ExecutablePath
            End If
            If commandText <> "" Then
                _waitForm.Show()
            End If
            ' Also stores SharedState.WindowsVersion, which ReadAllProperties consults, and ends
            ' the process on XP, so it must run before any property read.
            Call GetWindowsVersionName()

            _settings.SaveWindowPosition()
            Me.Hide()

            '表示倍率を取得する
            Call MeasureScaleFactor()

            'フォームの大きさを取得する
            _designWidth = Me.ClientSize.Width
            _designHeight = Me.ClientSize.Height
            ' The later scaling works from _baseWidth by _baseHeight, whatever size the designer
            ' gave the form.
            _designWidth = _baseWidth
            _designHeight = _baseHeight

            _baseClientHeight = _designHeight ''フォームの大きさを取得

            '大きさを変える
            Call FitToScreen()

            Me.UpdateScale()
            Me.Enabled = True

            Me.WindowState = FormWindowState.Normal
            System.Threading.Thread.Sleep(200)

            Dim screenBounds As Rectangle = My.Computer.Screen.Bounds

            ' Aims the window at half the screen height: with a 1080-pixel screen and a 296-pixel
            ' client, 1080 / 296 / 2 gives a scale of about 1.82.
            _uiScale = screenBounds.Height / Me.ClientSize.Height / 2

            ' Re-places every control and re-measures _lineHeight for the new scale; this must
            ' come before the icon geometry is captured below.
            Call ApplyLayout()

            IconPreview.BackColor = Color.Black

            '全てのプロパティ情報を取得
            _settings.InitializeStorage()
            ' LoadSettings must follow InitializeStorage; it supplies the row marks that Paint and
            ' the copy items read.
            _settings.LoadSettings()

            listFont = New Font("HG明朝E", _lineHeight)
            DetailsTextBox.Font = listFont

            ' Provisional limit; CalculateColumnWidths replaces it with the width of the longest
            ' value once properties have been read.
            PreviewScrollBar.Maximum = ImagePreview.Width
            _iconTop = IconPreview.Top
            _iconLeft = IconPreview.Left
            _iconWidth = IconPreview.Width
            _iconHeight = IconPreview.Height

            ' Sets _targetPath and loads it; with no argument and the load buttons hidden, it
            ' shows a message and ends the program here.
            Call ReadCommandLine() '各設定
            Me.Show()
            Application.DoEvents()

            ' The first term is zero, so this is _baseClientHeight times _uiScale, the reference
            ' height that MainForm_SizeChanged compares the client height with.
            _baseClientHeight = _baseClientHeight * 0 * 0 + _baseClientHeight * _uiScale
            ' Baselines for MainForm_SizeChanged: the scroll bar top and list height move by the
            ' difference between the client height and _baseClientHeight.
            _baseScrollTop = PreviewScrollBar.Top
            _basePreviewHeight = ImagePreview.Height

            ' Raises TopMostCheck_CheckedChanged, which makes the form top-most and ticks the
            ' matching menu item.
            TopMostCheck.Checked = True
            Me.Show()
            Me.Width = _originalWidth * _uiScale
            Me.Height = _originalHeight * _uiScale

            Me.Size = New Size(_originalWidth * _uiScale, _originalHeight * _uiScale)

            ' Restores the position held in SharedState once the final size is set.
            Me.Left = SharedState.WindowLeft
            Me.Top = SharedState.WindowTop
            ' From here on, MainForm_SizeChanged also moves the scroll bar and resizes the list
            ' height.
            _isInitializing = False
            Me.Text = "詳細情報"
            If _showLoadButtons = True Then
                Me.LoadButton.Visible = True
                Me.LoadFolderButton.Visible = True
            End If
            ' FitToScreen dropped the opacity to 0.01 while measuring; the window becomes visible
            ' again here.
            Me.Opacity = 1
            Me.Show()
            Me.Refresh()
            ' Pins the scroll bar to the bottom of the client area and lets the list fill the
            ' space between its own top and the scroll bar.
            Me.PreviewScrollBar.Top = Me.ClientSize.Height - Me.PreviewScrollBar.Height ''スクロールバーの位置を揃える

            Me.ImagePreview.Height = Me.ClientSize.Height - Me.ImagePreview.Top - Me.PreviewScrollBar.Height

            _waitForm.Hide()
        End Sub

        ''' <summary>
        ''' Reads the detail column names of the startup folder, and their values, into
        ''' _shellDetails, but only when the named XML file is present there; reading stops at the
        ''' first empty column name.
        ''' </summary>
        Private Sub ReadStartupFolderDetails()
            'フォルダの属性情報を取得
            Dim folder As Shell32.Folder
            Dim shell As Shell32.Shell
            Dim folderId As Long
            folderId = Shell32.ShellSpecialFolderConstants.ssfWINDOWS
            shell = New Shell32.Shell
            folder = shell.NameSpace(folderId)
            folder = shell.NameSpace(System.Windows.Forms.Application.StartupPath) 'Form1がみているフォルダ のオブジェクトを取得
            If folder IsNot Nothing Then
                '全てのファイルを取得
                Dim items As Shell32.FolderItems = folder.Items()
                If items IsNot Nothing Then
                    Dim item As Shell32.FolderItem = items.Item("全プロパティ実験2.xml")
                    If item IsNot Nothing Then
                        Dim columnName, columnValue As String
                        Dim i As Integer
                        For i = 0 To 400 '増やすと遅い
                            _shellDetails(0, i) = 0
                            columnName = folder.GetDetailsOf(folder.Items, i)
                            columnValue = folder.GetDetailsOf(folder.Items.Item, i)
                            If columnName.ToString = "" Then
                                ' Setting i past the bound ends the For loop at the first empty
                                ' column name, because the bound is checked again after Next.
                                i = 9999
                            Else
                                _shellDetails(0, i) = columnName
                                _shellDetails(1, i) = columnValue
                            End If
                        Next
                    End If
                    item = Nothing
                    item = folder.Items.Item("NOTEPAD.EXE")
                End If
                items = Nothing
            End If
            folder = Nothing
            shell = Nothing
        End Sub

        ''' <summary>
        ''' Same reading as ReadStartupFolderDetails, preceded by a message box showing what
        ''' ParseName returns for the name 更新日時 in the startup folder.
        ''' </summary>
        Private Sub ReadStartupFolderDetailsWithCheck()
            'フォルダの属性情報を取得
            Dim folder As Shell32.Folder
            Dim shell As Shell32.Shell
            Dim folderId As Long
            folderId = Shell32.ShellSpecialFolderConstants.ssfWINDOWS
            shell = New Shell32.Shell
            folder = shell.NameSpace(System.Windows.Forms.Application.StartupPath) 'Form1がみているフォルダ のオブジェクトを取得
            MsgBox(folder.ParseName("更新日時"))
            If folder IsNot Nothing Then
                '全てのファイルを取得
                Dim items As Shell32.FolderItems = folder.Items()
                If items IsNot Nothing Then
                    Dim item As Shell32.FolderItem = items.Item("全プロパティ実験2.xml")
                    If item IsNot Nothing Then
                        Dim columnName, columnValue As String
                        Dim i As Integer
                        For i = 0 To 400 '増やすと遅い
                            _shellDetails(0, i) = 0
                            columnName = folder.GetDetailsOf(folder.Items, i)
                            columnValue = folder.GetDetailsOf(folder.Items.Item, i)
                            If columnName.ToString = "" Then
                                i = 9999
                            Else
                                _shellDetails(0, i) = columnName
                                _shellDetails(1, i) = columnValue
                            End If
                        Next
                    End If
                    item = Nothing
                    item = folder.Items.Item("NOTEPAD.EXE")
                End If
                items = Nothing
            End If
            folder = Nothing
            shell = Nothing
        End Sub

#Region "全てのプロパティ情報を取得"
        ''' <summary>
        ''' Reads up to 601 shell detail columns of the target and decides where the column list
        ''' ends. It then appends computed rows at offsets from the last column (folder sizes,
        ''' shortcut fields, frame figures, executable version data) and rebuilds the painted rows
        ''' and column widths. With _folderPath empty, the Interop.Shell32.dll file beside the
        ''' executable is read.
        ''' </summary>
        Private Sub ReadAllProperties()
            Dim lastIndex As Integer
            Dim folderPath As String = System.Windows.Forms.Application.StartupPath
            Dim maxNameLength As Integer
            Dim folder As Shell32.Folder
            Dim itemName As String = "Interop.Shell32.dll"
            If _folderPath <> "" Then
                folderPath = _folderPath
                itemName = _fileName
            End If
            Dim item As Shell32.FolderItem
            Dim maxValueLength As Integer
            Dim shell As New Shell32.ShellClass
            folder = shell.NameSpace(folderPath)
            item = folder.ParseName(itemName)
            ' Gives the loop below a slot for each index 0 to 600, whatever size earlier targets
            ' left.
            ReDim Preserve _columnNames(600)
            ReDim Preserve _columnValues(600)
            lastIndex = 0
            Dim previousName As String = ""
            maxValueLength = 0
            Dim i As Integer = 0
            Dim columnName, columnValue As String
            Dim j As Integer

            For i = 0 To 600
                ' GetDetailsOf with the Items collection returns the column header; with the item
                ' it returns that item's value for the column.
                columnName = folder.GetDetailsOf(folder.Items, i)
                columnValue = folder.GetDetailsOf(item, i)

                _columnNames(i) = columnName.ToString
                _columnValues(i) = columnValue.ToString

                If Len(columnValue.ToString) > maxValueLength Then
                    maxValueLength = Len(columnValue.ToString)
                End If

                ' In the 大きさ column every Latin or full-width x becomes ×, so "640 x 480" is shown
                ' as "640 × 480".
                If columnName.ToString = "大きさ" Then
                    ReplaceXWithTimes(_columnValues(i))
                End If

                ' Remembers the column so ReadRotationFromColumn can read the orientation text
                ' later without searching again.
                If columnName.ToString = "向き" Then
                    _orientationColumn = i
                End If

                _waitForm.StopSpinner()

                ' End-of-list rules, checked in order. Two consecutive columns both named Masters
                ' Keywords (debug) end the list. Past index 163, a name equal to the one eight
                ' columns back is taken as the list starting to repeat. Otherwise, below 400 the
                ' scan just goes on, so blank names there are kept and later dropped from display.
                ' From 400 on, a non-empty name extends lastIndex and an empty one ends the scan.
                Dim isLastColumn As Boolean = False
                If columnName.ToString = previousName AndAlso columnName.ToString = "Masters Keywords (debug)" Then
                    isLastColumn = True
                ElseIf i > 163 AndAlso columnName.ToString = _columnNames(i - 8) Then
                    i = i - 9
                    isLastColumn = True
                ElseIf SharedState.WindowsVersion = "Windows8.1" And i < 400 Then
                ElseIf i < 400 Then
                ElseIf columnName <> "" Then
                    lastIndex = i
                Else
                    isLastColumn = True
                End If
                If isLastColumn Then
                    '同じ項目の繰り返し、または空の項目で打ち切る
                    ReDim Preserve _columnNames(i)
                    ReDim Preserve _columnValues(i)
                    lastIndex = i
                    ' Pushing i past 600 ends the For loop once the arrays have been cut.
                    i = 40000
                End If
                previousName = columnName.ToString
            Next

            ' Two spare slots after the last column; AddFolderSizeRows writes its three rows at
            ' lastIndex, lastIndex + 1 and lastIndex + 2.
            ReDim Preserve _columnNames(lastIndex + 2)
            ReDim Preserve _columnValues(lastIndex + 2)

            If _isFolder = True Then
                Call AddFolderSizeRows(lastIndex)
            End If

            ' From here on, lastIndex is a base for the appended blocks. With L the last column,
            ' the base becomes L + 2 and the arrays end at L + 12, so AddShortcutRows writes its
            ' six rows at L + 3 to L + 8.
            lastIndex = lastIndex + 2
            ReDim Preserve _columnNames(lastIndex + 10)
            ReDim Preserve _columnValues(lastIndex + 10)

            If System.IO.Path.GetExtension(_targetPath).ToLower = ".lnk" Then
                If Me.ShowLinkTargetCheck.Checked = False Then
                    AddShortcutRows(lastIndex)
                End If
            End If
            ' The base moves to L + 15, and SetRow appends each frame row after it, growing the
            ' arrays as needed.
            lastIndex = lastIndex + 10
            lastIndex = lastIndex + 3

            If _hasFrames = True Then
                Call AddFrameRows(lastIndex)
            End If
            lastIndex = lastIndex + 3

            ' With the base now at L + 18, the arrays end at L + 19, the slot AddExeComment writes
            ' to.
            ReDim Preserve _columnNames(lastIndex + 1)
            ReDim Preserve _columnValues(lastIndex + 1)

            ' Extension checks use the original path even when ShowLinkTargetCheck is on. A .scr
            ' file gets the comment and then the full version block, whose SetRow calls overwrite
            ' the comment row by name and append the rest.
            If System.IO.Path.GetExtension(_targetPath).ToLower = ".exe" Then
                Call AddExeComment(lastIndex)
            ElseIf System.IO.Path.GetExtension(_targetPath).ToLower = ".scr" Then
                Call AddExeComment(lastIndex)
                Call AddVersionInfoRows(lastIndex)
            End If
            lastIndex = lastIndex + 1

            maxNameLength = 0

            For j = 0 To _columnNames.Length - 1
                If maxNameLength < Len(_columnNames(j)) Then
                    maxNameLength = Len(_columnNames(j))
                End If
            Next

            ' Compaction drops entries whose name or value is empty; CalculateColumnWidths then
            ' measures the result for the name column and the scroll range.
            Call BuildDisplayRowsWithNames()

            Call CalculateColumnWidths()
        End Sub
#End Region

        ''' <summary>
        ''' The parameter is ByRef, so the caller's array element itself is changed; the Mid
        ''' statement swaps one character in place, so the length never changes.
        ''' </summary>
        Private Sub ReplaceXWithTimes(ByRef text As Object)
            Dim position As Integer
            Dim character As String
            For position = 1 To Len(text)
                character = Mid(text, position, 1)
                If character = "x" Or character = "X" Or character = "ｘ" Or character = "Ｘ" Then
                    Mid(text, position, 1) = "×"
                End If
            Next
        End Sub

        ''' <summary>
        ''' Shows this executable's FileVersionInfo text in a message box.
        ''' </summary>
        Private Sub ShowVersionInfo()
            'ファイルのバージョン情報を取得する
            Dim versionText As String
            Dim versionInfo As System.Diagnostics.FileVersionInfo = System.Diagnostics.FileVersionInfo.GetVersionInfo(System.Windows.Forms.Application.ExecutablePath)

            versionText = versionInfo.ToString ''バージョン情報を取得

            MsgBox(versionText)
        End Sub

        ''' <summary>
        ''' Classifies the system from the first and third characters of OSVersion, so "6.1.7601"
        ''' gives major 6 and minor 1, that is Windows7. OSFullName then overrides the result with
        ''' Windows8.1 when it contains "Windows 8.1", in any case, with at least two characters
        ''' after it.
        ''' </summary>
        Private Sub DetectWindowsVersion()
            SharedState.IsWindowsXP = False
            Dim majorVersion, minorVersion As Integer
            Dim versionName As String
            Dim osVersion As String = My.Computer.Info.OSVersion
            majorVersion = Mid(osVersion, 1, 1)
            minorVersion = Mid(osVersion, 3, 1)
            versionName = "不明"
            If majorVersion = 5 Then
                versionName = "XP"
                SharedState.IsWindowsXP = True
            End If
            If majorVersion = 6 And minorVersion = 0 Then
                versionName = "Vista"
            End If
            If majorVersion = 6 And minorVersion = 1 Then
                versionName = "Windows7"
            End If
            If majorVersion = 6 And minorVersion = 2 Then
                versionName = "Windows8"
            End If
            SharedState.WindowsVersion = versionName
            Dim fullName As String = My.Computer.Info.OSFullName
            Dim i As Integer
            Dim character As String
            For i = 1 To Len(fullName)
                character = Mid(fullName, i, 1)
                If character = "W" Then
                    If i + Len("Windows 8.1") < Len(fullName) Then
                        character = Mid(fullName, i, Len("Windows 8.1"))
                        If character.ToLower = "Windows 8.1".ToLower Then
                            SharedState.WindowsVersion = "Windows8.1"
                        End If
                    End If
                End If
            Next
        End Sub

        ''' <summary>
        ''' Returns a version name, and stores it in SharedState.WindowsVersion, taken from the word
        ''' after "Windows" in OSFullName. The result depends only on the full name, since
        ''' versionName is reset to 不明 before that name is parsed.
        ''' </summary>
        Public Function GetWindowsVersionName() As String
            Dim majorVersion, minorVersion As Integer
            Dim versionName As String
            Dim fullName As String
            Dim versionWord As String
            Dim osVersion As String = My.Computer.Info.OSVersion
            majorVersion = Mid(osVersion, 1, 1)
            minorVersion = Mid(osVersion, 3, 1)
            versionName = "不明"

            If majorVersion = 5 Then
                versionName = "XP"
            End If
            If majorVersion = 6 And minorVersion = 0 Then
                versionName = "Vista"
            End If
            If majorVersion = 6 And minorVersion = 1 Then
                versionName = "Windows7"
            End If
            If majorVersion = 6 And minorVersion = 2 Then
                versionName = "Windows8"
                If My.Computer.Info.OSFullName = "" Then
                End If
            End If

            versionWord = ""
            fullName = My.Computer.Info.OSFullName

            versionName = "不明"

            Dim startPos As Integer = -1
            Dim endPos As Integer = -1
            Dim i As Integer
            Dim character As String

            ' Finds the first "Windows" and leaves startPos on its final s: in "Microsoft Windows
            ' 10 Pro" the W is at 11, so startPos is 17.
            For i = 1 To Len(fullName) - 6
                character = Mid(fullName, i, 1)
                If character = "W" Then
                    character = Mid(fullName, i, 7)
                    If character = "Windows" Then
                        startPos = i + 6
                        i = 10000
                    End If
                End If
            Next

            If startPos <> -1 Then
                ''Windows検出
                Dim isSpaceFound As Boolean = False ''初検出まで先頭の空白を無視する為
                Dim previousChar As String
                ' The word starts after the first space following the s, or directly after the s
                ' when no space follows it, and ends before the next space. In the example, the
                ' space at 18 makes startPos 19, the space at 21 makes endPos 20, and the word is
                ' "10". A word at the very end of the name, with no space after it, leaves endPos
                ' at -1 and the result 不明.
                For i = startPos To Len(fullName)
                    character = Mid(fullName, i, 1)
                    If isSpaceFound = False Then
                        If character = " " Then
                            isSpaceFound = True
                            startPos = i + 1
                        Else
                            previousChar = Mid(fullName, i - 1, 1)
                            If previousChar = "s" Then
                                isSpaceFound = True
                                startPos = i + 1 - 1
                            End If
                        End If
                    ElseIf endPos = -1 Then
                        If character = " " Then
                            endPos = i - 1
                            i = 10000
                        End If
                    End If
                Next
                If startPos <> -1 And endPos <> -1 Then

                    versionWord = Mid(fullName, startPos, endPos - startPos + 1)
                    ' The two padding spaces let a one-character word such as "7" reach the length
                    ' of 3 that the second branch needs.
                    versionWord = versionWord + "  "

                    Dim firstChar As String = ""
                    firstChar = Mid(fullName, startPos, 1)

                    ' Words of five or more characters that do not start with 8 or 1 are matched
                    ' against the older names; the rest go to the second branch. So "10  " (length
                    ' 4) becomes Windows10, and "8.1  " (starts with 8) becomes Windows8.1.
                    If Len(versionWord) >= 5 And firstChar <> "8" And firstChar <> "1" Then
                        If Mid(versionWord, 1, 5).ToLower = "vista" Then
                            versionWord = "Vista"
                        ElseIf Mid(versionWord, 1, 2).ToLower = "98" Then
                            versionWord = "Windows98"
                        ElseIf Mid(versionWord, 1, 2).ToLower = "95" Then
                            versionWord = "Windows95"
                        ElseIf Mid(versionWord, 1, 4).ToLower = "2000" Then
                            versionWord = "Windows2000"
                        ElseIf Mid(versionWord, 1, 2).ToLower = "me" Then
                            versionWord = "WindowsMe"
                        Else
                            versionWord = "不明"
                        End If
                    ElseIf Len(versionWord) >= 3 Then
                        If Mid(versionWord, 1, 2).ToLower = "xp" Then
                            versionWord = "XP"
                        ElseIf Mid(versionWord, 1, 2).ToLower = "10" Then
                            versionWord = "Windows10"
                        ElseIf Mid(versionWord, 1, 3).ToLower = "8.1" Then
                            versionWord = "Windows8.1"
                        ElseIf Mid(versionWord, 1, 1).ToLower = "8" Then
                            versionWord = "Windows8.0"
                        ElseIf Mid(versionWord, 1, 1).ToLower = "7" Then
                            versionWord = "Windows7"
                        Else
                            versionWord = "不明"
                        End If
                    End If

                    versionName = versionWord
                End If
            End If
            SharedState.WindowsVersion = versionName
            ' End stops the process at once, so nothing after this runs on XP.
            If versionName = "XP" Then
                MsgBox("このソフトはＸＰでは動きません ")
                End
            End If

            Return (versionName)
        End Function

        ''' <summary>
        ''' Reads shell columns as ReadAllProperties does, but stops at the first empty name and
        ''' adds only folder-size rows, then compacts with BuildDisplayRows. It writes straight into
        ''' _columnNames and _columnValues, so they must already hold a slot for every column read.
        ''' </summary>
        Private Sub ReadPropertiesSimple()
            Dim folderPath As String = System.Windows.Forms.Application.StartupPath
            Dim maxNameLength As Integer
            Dim folder As Shell32.Folder
            Dim itemName As String = "Interop.Shell32.dll"
            If _folderPath <> "" Then
                folderPath = _folderPath
                itemName = _fileName
            End If
            Dim item As Shell32.FolderItem
            Dim shell As New Shell32.ShellClass
            folder = shell.NameSpace(folderPath)
            item = folder.ParseName(itemName)

            Dim i As Integer = 0

            For i = 0 To 600
                Dim columnValue As String
                Dim columnName As String = folder.GetDetailsOf(folder.Items, i)
                columnValue = folder.GetDetailsOf(item, i)
                _columnNames(i) = columnName.ToString
                _columnValues(i) = columnValue.ToString
                ' The first empty name ends the scan: the arrays are cut at i and i is pushed past
                ' 600.
                If columnName = "" Then
                    ReDim Preserve _columnNames(i)
                    ReDim Preserve _columnValues(i)
                    If _isFolder = True Then
                        Call AddFolderSizeRows(i)
                    End If

                    i = 40000
                End If
            Next

            maxNameLength = 0
            Dim j As Integer
            For j = 0 To _columnNames.Length - 1
                If maxNameLength < Len(_columnNames(j)) Then
                    maxNameLength = Len(_columnNames(j))
                End If
            Next

            Call BuildDisplayRows()
            Call CalculateColumnWidths()
        End Sub

        ''' <summary>
        ''' Counts the files directly inside the folder, without counting or summing subfolders, and
        ''' adds up their sizes with FileLen. It formats the total, then writes the count, the size
        ''' and a blank row at index, index + 1 and index + 2. When the listing is refused, the
        ''' folder counts as empty.
        ''' </summary>
        Private Sub AddFolderSizeRows(ByVal index As Object)
            Dim totalSize As Long
            Dim sizeValue As Single
            Dim sizeText As String
            Dim fileCount As Long = 0
            totalSize = 0
            sizeText = ""
            Dim files As String()
            Dim folderPath As String = _targetPath
            ' With ShowLinkTargetCheck on, the folder measured is the shortcut's target.
            If Me.ShowLinkTargetCheck.Checked Then
                folderPath = _linkTarget
            End If
            Try
                files = System.IO.Directory.GetFiles(folderPath)
            Catch ex As UnauthorizedAccessException
                files = New String() {}
            End Try
            fileCount = files.Length
            Dim i As Integer
            For i = 0 To files.Length - 1
                totalSize = totalSize + FileLen(files(i))
            Next

            ' Totals of 1024 bytes or less get no unit text; KB keeps two truncated decimals and
            ' MB or GB keep one. Example: 1,536,000 bytes is over 1 MiB, and 1536000 / 1048576 ×
            ' 10 = 14.6, truncated to 14, gives 1.4 MB.
            If totalSize > 1024 Then
                If totalSize < 1024 * 1024 Then ''1MB未満
                    sizeValue = Int(totalSize / 1024 * 100) / 100 ''バイト値をKBに変換
                    sizeText = sizeValue & " KB"
                    ' A whole number prints without a point, so 5120 bytes gives "5 KB", corrected
                    ' here to "5.0 KB".
                    If ContainsDot(sizeText) = False Then
                        sizeText = sizeValue & ".0 KB"
                    End If
                ElseIf totalSize <= 1024 * 1024 * 1024 + 1024 * 1024 * 16 Then
                    sizeValue = Int(totalSize / (1024 * 1024) * 10) / 10 ''バイト値をMBに変換
                    sizeText = sizeValue & " MB"
                    If ContainsDot(sizeText) = False Then
                        sizeText = sizeValue & ".0 MB"
                    End If
                Else
                    sizeValue = Int(totalSize / (1024 * 1024 * 1024) * 10) / 10 ''バイト値をGBに変換
                    sizeText = sizeValue & " GB"
                    If ContainsDot(sizeText) = False Then
                        sizeText = sizeValue & ".0 GB"
                    End If
                End If
            End If

            If _isFolder = True Then
                _columnNames(index + 0) = "ファイル数"
                _columnValues(index + 0) = fileCount & "  ※サブフォルダ含まず"
                _columnNames(index + 1) = "ファイル合計サイズ"
                If sizeText = "" Then
                    _columnValues(index + 1) = Format(totalSize, "#,# バイト ") & "  ※サブフォルダ含まず"
                Else
                    _columnValues(index + 1) = sizeText & " " & Format(totalSize, "( #,# バイト )") & "  ※サブフォルダ含まず"
                End If
                ' The #,# pattern prints no digits for zero, so an empty folder gets this explicit
                ' text.
                If totalSize = 0 Then
                    _columnValues(index + 1) = "0 バイト  ※サブフォルダ含まず"
                End If
                _columnNames(index + 2) = ""
                _columnValues(index + 2) = ""
            End If
        End Sub

        ''' <summary>
        ''' Writes six shortcut rows at index + 1 to index + 6 from the fields ReadShortcutDetails
        ''' filled. Empty fields are replaced by "." in the fields themselves, so those rows keep a
        ''' value and survive BuildDisplayRowsWithNames, which drops empty values.
        ''' </summary>
        Private Sub AddShortcutRows(ByVal index As Object)
            Dim windowStyleText As String
            Dim rowCount As Integer
            rowCount = 10
            If _arguments = "" Then
                _arguments = "."
            End If

            _columnNames(index + 1) = "オプションコマンド"
            _columnValues(index + 1) = _arguments
            If _description = "" Then
                _description = "."
            End If
            _columnNames(index + 2) = "コメント"
            ' Line breaks become the two characters \n, so a multi-line comment stays on one
            ' painted row.
            _description = EscapeNewLines(_description)
            _columnValues(index + 2) = _description ''コメント
            If _hotkey = "" Then
                _hotkey = "."
            End If
            _columnNames(index + 3) = "ショートカットキー "
            _columnValues(index + 3) = _hotkey ''ショートカットキー
            windowStyleText = ""
            ' The numbers follow the WScript shortcut WindowStyle values: 1 is normal, 3 maximized
            ' and 7 minimized, while 0 and 2 are shown as digits. Any other value leaves the text
            ' empty, so the row is dropped from display.
            Select Case _windowStyle
                Case 1 '表示状態
                    windowStyleText = "通常のWindow (Normal)"
                Case 0
                    windowStyleText = "0"
                Case 2
                    windowStyleText = "2"
                Case 7
                    windowStyleText = "Form最小化 (minimized)"
                Case 3
                    windowStyleText = "Form最大化 (Maximized)"
            End Select
            _columnNames(index + 4) = "実行時の大きさ "
            _columnValues(index + 4) = windowStyleText
            If _workingDirectory = "" Then
                _workingDirectory = "."
            End If
            _columnNames(index + 5) = "作業フォルダ"
            _columnValues(index + 5) = _workingDirectory
            If _iconLocation = "" Then
                _iconLocation = "."
            End If
            _columnNames(index + 6) = "アイコン名 "
            _columnValues(index + 6) = _iconLocation
        End Sub

        ''' <summary>
        ''' Writes the executable's Comments text at index + 1; if reading the version data throws,
        ''' the row shows **** instead.
        ''' </summary>
        Private Sub AddExeComment(ByVal index As Object)
            Try
                Dim versionInfo As System.Diagnostics.FileVersionInfo
                versionInfo = System.Diagnostics.FileVersionInfo.GetVersionInfo(_targetPath)
                _columnNames(index + 1) = "EXEコメント"
                _columnValues(index + 1) = versionInfo.Comments.ToString ''ファイルの説明情報を取得
            Catch ex As Exception
                _columnNames(index + 1) = "EXEコメント"
                _columnValues(index + 1) = "****"
            End Try
        End Sub

        ''' <summary>
        ''' Starts one past index and lets SetRow either replace a row that already has the same
        ''' name, such as the EXE comment from AddExeComment, or append a new one. A failure part
        ''' way keeps the rows already written and adds nothing more.
        ''' </summary>
        Private Sub AddVersionInfoRows(ByVal index As Object)
            index = index + 1
            Dim versionInfo As System.Diagnostics.FileVersionInfo
            Try
                versionInfo = System.Diagnostics.FileVersionInfo.GetVersionInfo(_targetPath)

                Call SetRow(index, "EXEコメント", versionInfo.Comments)
                Call SetRow(index, "会社", versionInfo.CompanyName)
                Call SetRow(index, "ファイルの説明", versionInfo.FileDescription)
                Call SetRow(index, "ファイル バージョン", versionInfo.FileVersion)
                Call SetRow(index, "言語", versionInfo.Language)
                Call SetRow(index, "著作権", versionInfo.LegalCopyright)
                Call SetRow(index, "商標", versionInfo.LegalTrademarks)
                Call SetRow(index, "製品名", versionInfo.ProductName)
                Call SetRow(index, "製品バージョン", versionInfo.ProductVersion)
                Call SetRow(index, "SpecialBuild", versionInfo.SpecialBuild)
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' Replaces the value of the first row whose name equals name, leaving index unchanged.
        ''' Otherwise it advances index by one, grows both arrays when that slot is the last or
        ''' beyond, and writes there. Example: with the arrays ending at 20 and index 20, index
        ''' becomes 21, the arrays grow to end at 21, and the row is written at 21.
        ''' </summary>
        Private Sub SetRow(ByRef index As Integer, ByVal name As String, ByVal value As Object)
            Dim i As Integer
            For i = 0 To _columnNames.Length - 1
                If name = _columnNames(i) Then
                    _columnNames(i) = name
                    _columnValues(i) = value.ToString

                    Exit Sub
                End If
            Next
            index = index + 1
            If _columnNames.Length - 1 <= index Then
                ReDim Preserve _columnNames(index)
                ReDim Preserve _columnValues(index)
            End If
            _columnNames(index) = name
            _columnValues(index) = value.ToString
        End Sub

#Region "フレーム数・時間"
        ''' <summary>
        ''' Adds four rows from SharedState.FrameInfo through SetRow, so rows already named the same
        ''' are replaced. Playing time is the total delay in milliseconds divided by 1000, so 2,350
        ''' ms gives 2.35 秒.
        ''' </summary>
        Private Sub AddFrameRows(ByVal index As Object)
            If _hasFrames = False Then
                Exit Sub
            End If

            Call SetRow(index, "フレーム数", Int(SharedState.FrameInfo.FrameCount) & " 枚")
            Call SetRow(index, "フレーム率", SharedState.FrameInfo.FrameRateText)
            Call SetRow(index, "平均フレーム間隔", Int(SharedState.FrameInfo.AverageDelay) & " ミリ秒")
            Call SetRow(index, "再生時間", Int(SharedState.FrameInfo.TotalDelay) / 1000 & " 秒")
        End Sub
#End Region

        ''' <summary>
        ''' True when the text holds a period anywhere; setting i to 10000 ends the scan at the
        ''' first one.
        ''' </summary>
        Private Function ContainsDot(ByVal text As Object) As Boolean
            Dim i As Integer
            Dim character As String
            Dim hasDot As Boolean = False

            For i = 1 To Len(text)
                character = Mid(text, i, 1)
                If character = "." Then
                    hasDot = True
                    i = 10000
                End If
            Next

            Return (hasDot)
        End Function

        ''' <summary>
        ''' Turns CR LF into the two characters \n, and a lone CR or LF into \n followed by a space.
        ''' A space is appended before scanning and stays in the result, so "a" CR LF "b" gives
        ''' "a\nb ". Text shorter than two characters is returned as it is.
        ''' </summary>
        Private Function EscapeNewLines(ByVal text As Object) As String
            If Len(text) < 2 Then
                Return (text)
            End If
            text = text & " "
            Dim result As String = ""
            Dim i As Integer
            Dim character As String
            Dim pair As String

            '改行を表す文字に置き換える
            For i = 1 To Len(text) - 1 + 1
                character = Mid(text, i, 1)

                If character = vbCr Or character = vbLf Then
                    pair = Mid(text, i, 2)
                    If pair = vbCrLf Then
                        result = result & "\n"
                        ' Skips the LF of the pair just consumed.
                        i = i + 1
                    Else
                        result = result & "\n "
                    End If
                Else
                    result = result & character
                End If
            Next
            Return result
        End Function

#Region "■文字配列を表示行数に減らす"
        ''' <summary>
        ''' Copies every entry with a non-empty value, even one with an empty name, into the display
        ''' arrays and records its source index. The arrays then end at rowCount, leaving one empty
        ''' row after the last, while _rowSourceIndex keeps its size. For the サイズ row of a file of
        ''' 1024 bytes or more, the exact byte count is appended.
        ''' </summary>
        Private Sub BuildDisplayRows()
            ReDim Preserve _rowNames(1000), _rowValues(1000)
            Dim i As Integer
            Dim rowCount As Integer = 0
            For i = 0 To _columnNames.Length - 1
                If _columnValues(i) <> "" Then
                    _rowNames(rowCount) = _columnNames(i)
                    _rowValues(rowCount) = _columnValues(i)
                    _rowSourceIndex(rowCount) = CStr(i)
                    rowCount = rowCount + 1
                End If
            Next
            ReDim Preserve _rowNames(rowCount), _rowValues(rowCount)
            Dim rowName As String
            Dim fullPath As String
            Dim fileSize As Integer
            For i = 0 To _rowNames.Length - 1
                rowName = _rowNames(i)
                If rowName = "サイズ" Then
                    fullPath = _folderPath & "\" & _fileName
                    If System.IO.Directory.Exists(fullPath) Then

                    ElseIf System.IO.File.Exists(fullPath) Then
                        fileSize = FileLen(fullPath)
                        If fileSize >= 1024 Then
                            _rowValues(i) = _rowValues(i) & "  " & Format(fileSize, "(#,#バイト)")
                        End If
                    End If
                End If
            Next
        End Sub

        ''' <summary>
        ''' Like BuildDisplayRows, but ReDim without Preserve clears all three arrays first, and an
        ''' entry needs both a name and a value. Example: a サイズ value of "1.46 MB" for a
        ''' 1,536,000-byte file becomes "1.46 MB  (1,536,000バイト)". Ending the arrays at rowCount
        ''' again leaves one empty trailing row.
        ''' </summary>
        Private Sub BuildDisplayRowsWithNames()
            ReDim _rowNames(1000), _rowValues(1000), _rowSourceIndex(1000)
            Dim i As Integer
            Dim rowCount As Integer = 0
            For i = 0 To _columnNames.Length - 1
                If _columnValues(i) <> "" And _columnNames(i) <> "" Then
                    _rowNames(rowCount) = _columnNames(i)
                    _rowValues(rowCount) = _columnValues(i)
                    _rowSourceIndex(rowCount) = CStr(i)
                    rowCount = rowCount + 1
                End If
            Next
            ReDim Preserve _rowNames(rowCount), _rowValues(rowCount), _rowSourceIndex(rowCount)
            Dim rowName As String
            Dim fullPath As String
            Dim fileSize As Long
            For i = 0 To _rowNames.Length - 1
                rowName = _rowNames(i)
                If rowName = "サイズ" Then
                    fullPath = _folderPath & "\" & _fileName
                    ' A folder gets no exact byte count appended.
                    If System.IO.Directory.Exists(fullPath) Then

                    ElseIf System.IO.File.Exists(fullPath) Then
                        fileSize = FileLen(fullPath)
                        If fileSize >= 1024 Then
                            _rowValues(i) = _rowValues(i) & "  " & Format(fileSize, "(#,#バイト)")
                        End If
                    End If
                End If
            Next
        End Sub
#End Region

#Region "■最大幅を決定する"
        ''' <summary>
        ''' Measures the name of every entry that has a value, in the same list font Paint uses; the
        ''' widest, and at least 16 pixels, becomes _nameColumnWidth. The value with the most
        ''' characters, not the widest in pixels, is then measured in the default font to set the
        ''' horizontal scroll range.
        ''' </summary>
        Private Sub CalculateColumnWidths()
            Dim measureBitmap As Bitmap
            Dim measureGraphics As Graphics
            Dim nameSize As SizeF
            Dim nameFont As New Font("HG明朝E", _lineHeight)
            nameFont = DefaultFont
            nameFont = New Font(_listFontName, 9 * SharedState.ScaleFactor * _uiScale)

            nameSize = Nothing
            measureBitmap = New Bitmap(1000, 100)
            measureGraphics = Graphics.FromImage(measureBitmap)

            _nameColumnWidth = 16
            Dim i As Integer

            For i = 0 To _columnNames.Length - 1
                If _columnValues(i) <> "" Then
                    nameSize = measureGraphics.MeasureString(_columnNames(i), nameFont)
                    If _nameColumnWidth <= nameSize.Width Then
                        _nameColumnWidth = nameSize.Width
                    End If
                End If
            Next

            Dim valueFont As New Font(DefaultFont.Name, 9 * SharedState.ScaleFactor * _uiScale)

            Dim longestLength As Integer = 0
            Dim longestValue As String
            Dim j As Integer
            For j = 0 To _columnValues.Length - 1
                If longestLength < Len(_columnValues(j)) Then
                    longestLength = Len(_columnValues(j))
                    longestValue = _columnValues(j)
                End If
            Next

            Dim valueBitmap As New Bitmap(10, 10)
            Dim valueGraphics As Graphics
            Dim valueSize As SizeF = Nothing

            valueGraphics = Graphics.FromImage(valueBitmap)
            valueSize = valueGraphics.MeasureString(longestValue, valueFont)

            ' A scroll bar's Value can reach only Maximum minus LargeChange plus 1, so LargeChange
            ' is added to let the thumb reach the full measured width.
            PreviewScrollBar.Maximum = valueSize.Width + PreviewScrollBar.LargeChange
        End Sub
#End Region

        Private Sub ImagePreview_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ImagePreview.MouseDown
            _mouseDownX = e.X
            _mouseDownY = e.Y
            _mouseDownTopRow = _topRow
            _mouseDownScrollX = _scrollX
        End Sub

        ''' <summary>
        ''' Drag scrolling moves one row per _lineHeight pixels of vertical drag, rounded to the
        ''' nearest. Horizontal drag has a 32-pixel dead zone and then moves in 16-pixel steps.
        ''' Example: 70 pixels right gives (70 − 32) / 16 = 2.375, truncated to 2 steps or 32
        ''' pixels, and _scrollX drops by 32 so the values follow the pointer.
        ''' </summary>
        Private Sub ImagePreview_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ImagePreview.MouseMove
            If e.Button = Windows.Forms.MouseButtons.None Then
                Exit Sub
            End If

            Dim offsetX As Integer
            Dim rowDelta As Integer = (e.Y - _mouseDownY) / _lineHeight
            offsetX = Int((e.X - _mouseDownX) / 8 / 2) * 8 * 2
            Dim stepWidth As Integer = 16
            Dim deltaX As Integer
            deltaX = e.X - _mouseDownX
            Dim distanceX As Integer
            distanceX = Math.Abs(deltaX)
            If distanceX <= stepWidth * 2 Then
                offsetX = 0
            Else
                offsetX = Int((distanceX - stepWidth * 2) * Math.Sign(deltaX) / stepWidth) * stepWidth
            End If
            ' More than two rows of vertical drag cancels any horizontal offset.
            If Math.Abs(rowDelta) > 2 Then
                offsetX = 0
            End If

            _scrollX = _mouseDownScrollX - offsetX ''左右
            _topRow = _mouseDownTopRow - rowDelta ''上下
            If _scrollX < 0 Then
                _scrollX = 0
            End If
            If _scrollX > PreviewScrollBar.Maximum Then
                _scrollX = PreviewScrollBar.Maximum
            End If
            PreviewScrollBar.Value = _scrollX
            ' The top row may go as far as the row count minus _visibleRows plus 2, so the list
            ' can scroll slightly past its end. With 50 entries and 10 visible the limit is 42,
            ' and Paint leaves the indexes beyond the array blank.
            If _topRow >= _rowNames.Length - _visibleRows + 2 Then
                _topRow = _rowNames.Length - _visibleRows + 2
            End If
            If _topRow < 0 Then
                _topRow = 0
            End If
            ImagePreview.Refresh()
        End Sub

        ''' <summary>
        ''' Acts only when the button is released exactly where it was pressed, so a drag never
        ''' selects. The row is the click height divided by the row pitch, plus _topRow: with a
        ''' 14-pixel _lineHeight the pitch is 20, so a click at y = 45 hits row _topRow + 2. A right
        ''' click prepares the copy menu captions, and any other button toggles the mark.
        ''' </summary>
        Private Sub ImagePreview_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ImagePreview.MouseUp
            If e.X <> _mouseDownX Or e.Y <> _mouseDownY Then
                Exit Sub
            End If
            If Math.Abs(e.X - _mouseDownX) < 3 And Math.Abs(e.Y - _mouseDownY) < 3 Then

            Else
                Exit Sub
            End If

            Dim sourceIndex As Integer
            Dim row As Integer = Int(e.Y / (_lineHeight + 3 + 3)) + _topRow
            If row < 0 Then
                row = 0
            End If
            ' Clamped to the last slot, the empty trailing row, so a click below the list stops at
            ' the name check.
            If row >= _rowValues.Length - 1 Then
                row = _rowValues.Length - 1
            End If
            If _rowNames(row) = "" Then
                Exit Sub
            End If
            If e.Button = Windows.Forms.MouseButtons.Right Then
                '右クリックした　メニュー表示の準備
                _selectedRow = row
                Dim quote As String
                Dim valueText As String
                quote = """"
                valueText = _rowValues(row)
                Dim fullValue As String

                ' For the 評価 row, the filled stars are appended and the result is kept in
                ' _ratingText for both single-row copy items.
                If _rowNames(row) = "評価" Then
                    Dim stars As String
                    stars = GetRatingStars(valueText)
                    If stars <> "" Then
                        valueText = valueText & " " & stars
                    End If
                    _ratingText = valueText
                End If

                fullValue = valueText
                ' Captions are shortened for the menu: a value over 21 characters keeps its first
                ' 16, and in the line caption a value over 15 characters keeps its first 10, each
                ' followed by ～.
                If Len(valueText) > 21 Then
                    valueText = Mid(valueText, 1, 16) & "～"
                    CopyValueMenuItem.Text = "「" & valueText & "」 をコピー"
                Else
                    CopyValueMenuItem.Text = "「" & valueText & "」 をコピー"
                End If

                valueText = fullValue
                If Len(valueText) > 15 Then
                    valueText = Mid(valueText, 1, 10) & "～"
                    CopyLineMenuItem.Text = "「" & _rowNames(row) & " = " & quote & valueText & "」 をコピー"
                Else
                    CopyLineMenuItem.Text = "「" & _rowNames(row) & " = " & quote & valueText & quote & "」 をコピー"
                End If
            Else
                ' A left click toggles the mark for the source column, not the screen row, and
                ' _isSelectionChanged lets SaveTimer_Tick store it.
                sourceIndex = _rowSourceIndex(row)
                SharedState.BitFlags(sourceIndex) = Not SharedState.BitFlags(sourceIndex)

                _isSelectionChanged = True
                ImagePreview.Refresh()
            End If
        End Sub

        ''' <summary>
        ''' Paints in two passes. The first draws the values, shifted by _scrollX, and the rating
        ''' stars. A white block then covers the name column and hides values scrolled under it, and
        ''' the second pass draws names, stripes and translucent mark tints across the full width.
        ''' Names drawn before the white block would be covered by it.
        ''' </summary>
        Private Sub ImagePreview_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles ImagePreview.Paint
            Dim markSize As SizeF
            Dim padding As Integer
            Dim listFont As New Font("HG明朝E", _lineHeight)
            listFont.Dispose()
            listFont = New Font(_listFontName, 9 * SharedState.ScaleFactor * _uiScale)

            ''1画面の行数を取得
            _visibleRows = Int(ImagePreview.Height / (_lineHeight + 3 + 3))

            padding = 8

            ' The name column is the measured widest name plus 8 pixels times _uiScale; values
            ' start there and move left as _scrollX grows.
            Dim nameWidth As Integer = _nameColumnWidth + padding * _uiScale
            Dim valueLeft As Integer = nameWidth - _scrollX
            markSize = e.Graphics.MeasureString("■", listFont)
            ' Vertical offset that centres a glyph of the list font in its row.
            Dim textTop As Integer = (_lineHeight + 3 + 3) / 2 - markSize.Height / 2
            ' Cleared on every paint, so a rating row scrolled out of view loses its red tint.
            _ratingRow = -1
            Dim i As Integer
            Dim rowName, rowValue As String
            Dim rowTop As Integer
            For i = 0 To _visibleRows - 1
                rowTop = i * (_lineHeight + 3 + 3) ''1行の高さ
                If 0 <= i + _topRow And i + _topRow <= _rowNames.Length - 1 Then
                    rowName = _rowNames(i + _topRow)
                    rowValue = _rowValues(i + _topRow)
                    ' A rating value whose first character is 1 to 5 followed by a space loses
                    ' that space for display, so "3 abc" is drawn as "3abc"; the copy items use
                    ' the unaltered value.
                    If rowName = "評価" Then
                        Dim firstChar As String
                        firstChar = Mid(rowValue, 1, 1)
                        If "1" <= firstChar And firstChar <= "5" Then
                            If Mid(rowValue, 2, 1) = " " Then
                                rowValue = firstChar & Mid(rowValue, 3, Len(rowValue) - 2)
                            End If
                        End If
                    End If
                    e.Graphics.DrawString(rowValue, listFont, Brushes.Black, valueLeft + padding, rowTop + textTop)
                    ' Stars are placed one glyph width right of the value, as many filled stars as
                    ' the leading digit. They are drawn in red at four one-pixel offsets and then
                    ' in yellow on top, which outlines them. A value not starting with 1 to 5 gets
                    ' no stars and sets no _ratingRow.
                    If rowName = "評価" Then
                        Dim stars, firstDigit, starText, starLeft As String
                        stars = "☆☆☆☆ ★★★★ ★★★★ ★★★★"
                        Dim valueSize As SizeF
                        valueSize = e.Graphics.MeasureString(rowValue, listFont)
                        starLeft = valueLeft + valueSize.Width + markSize.Width * 1
                        firstDigit = Mid(rowValue, 1, 1)
                        starText = "★★★★★"
                        If "1" <= firstDigit And firstDigit <= "5" Then
                            Select Case firstDigit
                                Case "1"
                                    stars = "☆"
                                Case "2"
                                    stars = "☆☆"
                                Case "3"
                                    stars = "☆☆☆"
                                Case "4"
                                    stars = "☆☆☆☆"
                                Case "5"
                                    stars = "☆☆☆☆☆"
                            End Select

                            ' Keeps as many filled stars as the hollow string has characters, so
                            ' "3" gives three.
                            starText = Mid(starText, 1, Len(stars))
                            _ratingRow = i + _topRow
                            _ratingStars = starText

                            Dim redBrush As New SolidBrush(Color.Red)

                            e.Graphics.DrawString(starText, listFont, redBrush, starLeft + padding - 1, rowTop + textTop - 0)
                            e.Graphics.DrawString(starText, listFont, redBrush, starLeft + padding + 1, rowTop + textTop - 0)
                            e.Graphics.DrawString(starText, listFont, redBrush, starLeft + padding - 0, rowTop + textTop - 1)
                            e.Graphics.DrawString(starText, listFont, redBrush, starLeft + padding - 0, rowTop + textTop + 1)
                            e.Graphics.DrawString(starText, listFont, Brushes.Yellow, starLeft + padding, rowTop + textTop)
                            redBrush.Dispose()
                        End If
                    End If
                End If
            Next

            '項目名の部分を白く塗る
            e.Graphics.FillRectangle(Brushes.White, 0, 0, nameWidth + padding, 1000)

            '----網掛を作成する
            Dim rowBottom As Integer
            Dim sourceIndex As Integer
            Dim linePen As Pen
            Dim stripeBrush, selectBrush As SolidBrush
            For i = 0 To _visibleRows - 1
                rowTop = i * (_lineHeight + 3 + 3) ''1行の高さ

                If 0 <= i + _topRow And i + _topRow <= _rowNames.Length - 1 Then
                    rowName = _rowNames(i + _topRow)
                    rowValue = _rowValues(i + _topRow)
                    e.Graphics.DrawString(rowName, listFont, Brushes.Black, 0 + padding, rowTop + textTop)
                    linePen = New Pen(Color.FromArgb(50, 0, 0, 0))
                    stripeBrush = New SolidBrush(Color.FromArgb(20, 0, 0, 0))
                    rowBottom = rowTop + (_lineHeight + 3 + 3)
                    ' Odd rows get a faint grey stripe.
                    If (i + _topRow) Mod 2 = 1 Then
                        e.Graphics.FillRectangle(stripeBrush, 0, rowTop, ImagePreview.Width, rowBottom - rowTop) ''文字行の部分に色を付ける
                    End If
                    selectBrush = New SolidBrush(Color.FromArgb(60, 0, 0, 255))

                    ' A marked rating row is tinted red instead of blue.
                    If _ratingRow = i + _topRow Then
                        selectBrush.Dispose()
                        selectBrush = New SolidBrush(Color.FromArgb(60, 255, 0, 0))
                    End If
                    sourceIndex = _rowSourceIndex(i + _topRow)
                    ' The mark is looked up by source column, so it stays with the same column
                    ' index across targets and reloads.
                    If SharedState.BitFlags(sourceIndex) = True Then
                        e.Graphics.FillRectangle(selectBrush, 0, rowTop, ImagePreview.Width, rowBottom - rowTop) ''選択行に色を付ける
                    End If
                    linePen.Dispose()
                    stripeBrush.Dispose()
                    selectBrush.Dispose()
                End If
            Next
            listFont.Dispose()
        End Sub

        ''' <summary>
        ''' Each wheel event scrolls exactly one row, because the scaled delta is reduced to 1 or -1
        ''' and only its sign matters; zero counts as positive. Positive deltas move toward the
        ''' first row. The copy menu is hidden first.
        ''' </summary>
        Private Sub MainForm_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseWheel
            Dim delta As Integer
            Me.CopyMenu.Hide()

            delta = e.Delta
            Dim absDelta As Single
            absDelta = Math.Abs(delta)
            If absDelta >= 100 Then
                delta = delta / 100
            ElseIf absDelta >= 30 Then
                delta = delta / 30
            ElseIf absDelta >= 10 Then
                delta = delta / 10
            End If

            If delta >= 0 Then
                delta = 1
            Else
                delta = -1
            End If
            _topRow = _topRow + (0 - delta)
            If _topRow >= _rowNames.Length - _visibleRows + 2 Then
                _topRow = _rowNames.Length - _visibleRows + 2
            End If
            If _topRow < 0 Then
                _topRow = 0
            End If
            ImagePreview.Refresh()
        End Sub

#Region "参照ボタン"
        ''' <summary>
        ''' Loads a file chosen in a dialog that opens on the Desktop. A .lnk enables
        ''' ShowLinkTargetCheck and reads the shortcut. Any other file unchecks the box, and if it
        ''' was checked, ShowLinkTargetCheck_CheckedChanged runs one load before the explicit
        ''' LoadTarget. Settings are reloaded afterwards so the marks match the stored state.
        ''' </summary>
        Private Sub LoadButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LoadButton.Click
            Me.FileOpenDialog.InitialDirectory = System.Environment.GetFolderPath(System.Environment.SpecialFolder.Desktop)
            Me.FileOpenDialog.FileName = "ファイル名.txt"

            If FileOpenDialog.ShowDialog() = Windows.Forms.DialogResult.Cancel Then
                Exit Sub
            End If
            Dim selectedFile As String
            selectedFile = FileOpenDialog.FileName

            ' The split into folder and name is redone by LoadTarget from the same path.
            _folderPath = System.IO.Path.GetDirectoryName(selectedFile)
            _fileName = System.IO.Path.GetFileName(selectedFile)

            _targetPath = selectedFile

            Dim linkExists As Boolean
            If System.IO.Path.GetExtension(_targetPath).ToLower = ".lnk" Then
                Me.ShowLinkTargetCheck.Enabled = True
                Call ReadShortcutDetails(_targetPath, _linkTarget, _iconLocation, linkExists)
            Else
                Me.ShowLinkTargetCheck.Enabled = False
                Me.ShowLinkTargetCheck.Checked = False
            End If

            Call LoadTarget()
            _settings.LoadSettings()
            ImagePreview.Refresh()
        End Sub

        ''' <summary>
        ''' Folder version of LoadButton_Click. The folder path is stored in both _folderPath and
        ''' _fileName, but LoadTarget splits it again into parent folder and folder name.
        ''' </summary>
        Private Sub LoadFolderButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LoadFolderButton.Click
            Me.FolderOpenDialog.RootFolder = System.Environment.SpecialFolder.Desktop
            Me.FolderOpenDialog.SelectedPath = "フォルダ名"

            If FolderOpenDialog.ShowDialog() = System.Windows.Forms.DialogResult.Cancel Then
                Exit Sub
            End If
            Dim selectedFolder As String
            selectedFolder = Me.FolderOpenDialog.SelectedPath
            _folderPath = selectedFolder
            _fileName = selectedFolder

            _targetPath = selectedFolder

            Dim linkExists As Boolean
            If System.IO.Path.GetExtension(_targetPath).ToLower = ".lnk" Then
                Me.ShowLinkTargetCheck.Enabled = True
                ReadShortcutDetails(_targetPath, _linkTarget, _iconLocation, linkExists)
            Else
                Me.ShowLinkTargetCheck.Enabled = False
                Me.ShowLinkTargetCheck.Checked = False
            End If

            LoadTarget()
            _settings.LoadSettings()
            ImagePreview.Refresh()
        End Sub
#End Region

        ''' <summary>
        ''' The scroll bar and the drag share _scrollX; MouseMove writes the drag position back into
        ''' the bar's Value.
        ''' </summary>
        Private Sub PreviewScrollBar_Scroll(ByVal sender As Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles PreviewScrollBar.Scroll
            _scrollX = Me.PreviewScrollBar.Value
            ImagePreview.Refresh()
        End Sub

        ''' <summary>
        ''' Treats the whole argument string as one path. A leading quote and a trailing quote are
        ''' removed, then the path is cut before the first quote still left, so the argument "C:\a
        ''' b.txt" x becomes C:\a b.txt.
        ''' </summary>
        Private Sub ReadCommandLine()
            Dim linkExists As Boolean
            _targetPath = Command()
            If _useSelfAsTarget = True AndAlso _targetPath = "" Then
                _targetPath = System.Windows.Forms.Application.ExecutablePath
            End If

            ' With the load buttons hidden there is no other way to choose a target, so a missing
            ' argument ends the program after the message.
            If _showLoadButtons = False Then
                If _targetPath = "" Then
                    ExitTimer.Enabled = True
                    MsgBox("詳細情報はドラッグドロップで起動して下さい")
                    End
                End If
            End If
            Dim quoteCheck As String
            quoteCheck = Mid(_targetPath, 1, 1)
            If quoteCheck = """" Then
                _targetPath = Mid(_targetPath, 2, Len(_targetPath) - 1)
            End If
            quoteCheck = Strings.Right(_targetPath, 1)
            If quoteCheck = """" Then
                _targetPath = Strings.Left(_targetPath, Len(_targetPath) - 1)
            End If

            Dim position As Integer
            ' The For bound is fixed at the starting length; after a cut, later positions read as
            ' empty strings and change nothing.
            For position = 2 To Len(_targetPath)
                Dim character As String
                character = Mid(_targetPath, position, 1)
                If character = """" Then
                    _targetPath = Mid(_targetPath, 1, position - 1)
                End If
            Next

            ' For a shortcut, the checkbox stays enabled only while the target exists as a file or
            ' folder; otherwise it is disabled and its caption says the target was not found.
            If System.IO.Path.GetExtension(_targetPath).ToLower = ".lnk" Then
                Me.ShowLinkTargetCheck.Enabled = True
                ReadShortcutDetails(_targetPath, _linkTarget, _iconLocation, linkExists)
                If System.IO.File.Exists(_linkTarget) = True Then
                ElseIf System.IO.Directory.Exists(_linkTarget) Then
                Else
                    Me.ShowLinkTargetCheck.Enabled = False
                    Me.ShowLinkTargetCheck.Text = "リンク先見つからず"
                End If
            Else
                Me.ShowLinkTargetCheck.Enabled = False
            End If

            Call LoadTarget()
            System.Windows.Forms.Application.DoEvents()

            Me.TopMost = False
        End Sub

        ''' <summary>
        ''' Loads the link target when ShowLinkTargetCheck is on, otherwise _targetPath, and does
        ''' nothing for an empty choice. A file gets its associated icon, its properties and an
        ''' image preview; a folder gets the resource folder picture. _folderPath and _fileName are
        ''' recomputed from the chosen path, so a folder is read as an item of its parent.
        ''' </summary>
        Private Sub LoadTarget()
            Dim targetName As String

            targetName = _targetPath
            If Me.ShowLinkTargetCheck.Checked Then
                targetName = _linkTarget
            End If

            If targetName = "" Then
                Exit Sub
            End If

            If System.IO.File.Exists(targetName) = True Then
                _isFolder = False

                _folderPath = System.IO.Path.GetDirectoryName(targetName)
                _fileName = System.IO.Path.GetFileName(targetName)

                Dim fileIcon As Icon
                ' ExtractAssociatedIcon returns the icon the shell shows for this file.
                fileIcon = Icon.ExtractAssociatedIcon(targetName)
                IconPreview.Image = fileIcon.ToBitmap
                FileNameLabel.Text = _fileName

                Call ReadAllProperties()
                Call LoadImagePreview()

                IconPreview.Refresh()
                ' Files have their properties read twice. The first pass finds _orientationColumn,
                ' which LoadImagePreview needs for rotation. LoadImagePreview then sets
                ' _hasFrames, which the second pass needs to add frame rows.
                Call ReadAllProperties()
            End If
            If System.IO.Directory.Exists(targetName) = True Then
                _isFolder = True
                _hasImage = False
                _hasFrames = False
                _folderPath = System.IO.Path.GetDirectoryName(targetName)
                _fileName = System.IO.Path.GetFileName(targetName)

                Call ReadAllProperties()

                FileNameLabel.Text = _fileName

                IconPreview.Image = ProjectResources.ResourceHelper.FoldaCG001
                IconPreview.Refresh()
            End If
        End Sub

        ''' <summary>
        ''' Builds the icon-box thumbnail for image files, chosen by extension. A .lnk is always
        ''' previewed through _linkTarget, whatever ShowLinkTargetCheck says. Non-images return the
        ''' box to its stored geometry and clear both image flags; images enlarge it by 8 pixels on
        ''' each side.
        ''' </summary>
        Private Sub LoadImagePreview()
            Dim sourceBitmap, previewBitmap As Bitmap
            Dim isImage As Boolean

            Dim imagePath As String
            imagePath = _targetPath

            If System.IO.Path.GetExtension(_targetPath).ToLower = ".lnk" Then
                imagePath = _linkTarget
            End If

            Dim extension As String
            extension = System.IO.Path.GetExtension(imagePath).ToLower
            isImage = False
            If extension = ".jpg" Then
                isImage = True
            ElseIf extension = ".jpeg" Then
                isImage = True
            ElseIf extension = ".png" Then
                isImage = True
            ElseIf extension = ".bmp" Then
                isImage = True
            ElseIf extension = ".gif" Then
                isImage = True
            ElseIf extension = ".tiff" Then
                isImage = True
            ElseIf extension = ".tif" Then
                isImage = True
            End If
            IconPreview.Top = _iconTop
            IconPreview.Left = _iconLeft
            IconPreview.Width = _iconWidth
            IconPreview.Height = _iconHeight

            If isImage = False Then
                _hasImage = False
                _hasFrames = False
                Exit Sub
            End If
            IconPreview.Top = _iconTop - 8
            IconPreview.Left = _iconLeft - 8
            IconPreview.Width = _iconWidth + 16
            IconPreview.Height = _iconHeight + 16

            Try
                ' Bitmap.FromFile keeps the file open until the bitmap is disposed; drawing it
                ' into a fresh bitmap gives a copy that outlives sourceBitmap, which is disposed
                ' below.
                sourceBitmap = System.Drawing.Bitmap.FromFile(imagePath)
                previewBitmap = New Bitmap(sourceBitmap.Width, sourceBitmap.Height)
            Catch ex As Exception
                Try
                    sourceBitmap.Dispose()
                Catch ex1 As Exception
                End Try

                Try
                    previewBitmap.Dispose()
                Catch ex2 As Exception
                End Try
                Exit Sub
            End Try
            ' Frame figures are gathered before the copy is drawn.
            Call ReadFrameInfo(sourceBitmap)
            Try
                Dim previewGraphics As Graphics
                previewGraphics = Graphics.FromImage(previewBitmap)
                previewGraphics.DrawImage(sourceBitmap, 0, 0, sourceBitmap.Width, sourceBitmap.Height)
                _imageBitmap = previewBitmap.Clone

                Dim rotation As Integer
                ' The orientation comes from the shell column; 90, 180 and 270 rotate both the
                ' thumbnail and _imageBitmap, the copy the image window shows.
                rotation = ReadRotationFromColumn(imagePath) ''方向を取得

                If rotation <> 0 Then
                    Call RotateImage(previewBitmap, rotation)
                    Call RotateImage(_imageBitmap, rotation)
                End If
                _rotation = rotation
                IconPreview.Image = previewBitmap.Clone
                IconPreview.Refresh()
            Catch ex As Exception
                sourceBitmap.Dispose()
                previewBitmap.Dispose()
                Exit Sub
            End Try
            sourceBitmap.Dispose()
            previewBitmap.Dispose()
            ' Only a complete load marks the image as available to IconPreview_Click.
            _hasImage = True
            _imageFileName = System.IO.Path.GetFileName(imagePath)
        End Sub

#Region "フレーム数を取得する"
        ''' <summary>
        ''' For images with two or more frames in their first frame dimension, this sets _hasFrames
        ''' and stores the frame figures in SharedState.FrameInfo. With 0 or 1 frame, _hasFrames
        ''' stays False.
        ''' </summary>
        Private Sub ReadFrameInfo(ByVal sourceImage As Object)
            _hasFrames = False
            Dim frameCount As Object
            Dim dimension As System.Drawing.Imaging.FrameDimension
            Dim frameTotal, propertyItems As Object
            Dim totalDelay, frameIndex, valueIndex As Integer
            Dim lowByte, highByte As Object
            Dim frameDelay As Integer

            ' The first listed frame dimension is the one counted and stepped through.
            dimension = New System.Drawing.Imaging.FrameDimension(sourceImage.FrameDimensionsList(0))
            frameCount = sourceImage.GetFrameCount(dimension)
            Select Case frameCount
                Case 0
                    Exit Sub
                Case 1
                    Exit Sub
            End Select

            frameTotal = frameCount
            totalDelay = 0
            ' The first property item is read as the delay list, each frame's delay sitting at a
            ' 4-byte stride as a little-endian 16-bit count of hundredths of a second. A low byte
            ' of 10 and a high byte of 0 give 100 ms; a zero delay counts as 80 ms.
            propertyItems = sourceImage.PropertyItems
            For frameIndex = 0 To frameTotal - 1
                Try
                    valueIndex = frameIndex * 4
                    ' libgdiplus (Mono) holds only the active frame's delay: that frame is selected and read.
                    If propertyItems(0).Value.Length < valueIndex + 4 Then sourceImage.SelectActiveFrame(dimension, frameIndex) : propertyItems = sourceImage.PropertyItems : valueIndex = 0
                    lowByte = propertyItems(0).Value(valueIndex)
                    highByte = propertyItems(0).Value(valueIndex + 1)
                    frameDelay = (highByte * 256 + lowByte) * 10
                    If frameDelay = 0 Then
                        frameDelay = 80
                    End If
                    ' A frame whose delay cannot be read adds nothing to the total, since the
                    ' Catch swallows the error.
                    totalDelay = totalDelay + frameDelay
                Catch ex As Exception
                End Try
            Next
            sourceImage.SelectActiveFrame(dimension, 0)   ' the preview is drawn from the first frame again
            ' Example: 10 frames over 1,000 ms give 100 ms each and Int(10 / 1000 * 1000) = 10
            ' frames per second.
            SharedState.FrameInfo.FrameCount = frameCount
            SharedState.FrameInfo.TotalDelay = totalDelay
            SharedState.FrameInfo.AverageDelay = totalDelay / frameCount
            SharedState.FrameInfo.FrameRateText = Int(frameCount / totalDelay * 1000) & " フレーム/秒"
            _hasFrames = True
        End Sub
#End Region

        ''' <summary>
        ''' Rotates by replacing image, through the ByRef parameter, with a rotated copy and
        ''' disposing the original. "270" or 右 turns 90° clockwise, "180" or 下 turns half way, and
        ''' "90" or 左 turns 90° counter-clockwise. "0", 標準 and any other text leave the image
        ''' untouched.
        ''' </summary>
        Public Sub RotateImage(ByRef image As Bitmap, ByVal rotation As String)
            Dim rotated As Bitmap
            Dim rotatePoints As Point()
            Dim g As Graphics
            Dim imageWidth As Integer
            Dim imageHeight As Integer
            Dim angle As Integer

            imageWidth = image.Width
            imageHeight = image.Height

            angle = 0

            If rotation = "0" Or rotation = "標準" Then
                Exit Sub
            End If
            If rotation = "270" Or rotation = "右" Then
                angle = 90
            End If
            If rotation = "180" Or rotation = "下" Then
                angle = 180
            End If
            If rotation = "90" Or rotation = "左" Then
                angle = 270
            End If
            If angle = 0 Then
                Exit Sub
            End If

            Dim point1, point2, point3 As Point
            ' DrawImage with three points maps the source's upper-left, upper-right and lower-left
            ' corners. For 90° they go to (height, 0), (height, width) and (0, 0) on a canvas with
            ' width and height swapped.
            If angle = 90 Then
                rotated = New Bitmap(imageHeight, imageWidth)
                point1 = New Point(imageHeight, 0)
                point2 = New Point(imageHeight, imageWidth)
                point3 = New Point(0, 0)
            ElseIf angle = 180 Then
                rotated = New Bitmap(imageWidth, imageHeight)
                point1 = New Point(imageWidth, imageHeight)
                point2 = New Point(0, imageHeight)
                point3 = New Point(imageWidth, 0)
            ElseIf angle = 270 Then
                rotated = New Bitmap(imageHeight, imageWidth)
                point1 = New Point(0, imageWidth)
                point2 = New Point(0, 0)
                point3 = New Point(imageHeight, imageWidth)
            End If
            rotatePoints = New Point() {point1, point2, point3}

            g = Graphics.FromImage(rotated)
            g.DrawImage(image, rotatePoints)
            g.Dispose()
            image.Dispose()
            image = rotated.Clone
            rotated.Dispose()
        End Sub

        ''' <summary>
        ''' Reads the orientation column text for the file and stores the result in _orientation. 標準
        ''' gives 0; any other text gives its first run of digits, so "xyz 270 abc" gives 270 and
        ''' text without digits gives 0. Without a known column, or with a missing file, the answer
        ''' is 0.
        ''' </summary>
        Public Function ReadRotationFromColumn(ByVal filePath As String) As Integer
            ''画像の方向
            If _orientationColumn < 0 Then
                _orientation = 0
                Return (0)
            End If

            If System.IO.File.Exists(filePath) = False Then
                Return (0)
            End If
            Dim orientationText As String
            Dim folderName As String
            Dim folder As Shell32.Folder
            Dim itemName As String
            folderName = System.IO.Path.GetDirectoryName(filePath)
            itemName = System.IO.Path.GetFileName(filePath)
            folder = _shell.NameSpace(folderName)
            Dim item As Shell32.FolderItem = folder.ParseName(itemName)
            orientationText = folder.GetDetailsOf(item, _orientationColumn).ToString

            If orientationText = "標準" Then
                _orientation = 0
            Else
                Dim hasDigit As Boolean = False
                Dim digits As String = ""
                Dim i As Integer
                Dim character As String
                For i = 1 To Len(orientationText)
                    character = Mid(orientationText, i, 1)
                    If "0" <= character And character <= "9" Then
                        digits = digits & character
                        hasDigit = True
                    ElseIf hasDigit = True Then
                        i = 1000
                    End If
                Next
                _orientation = Val(digits)
            End If
            Return _orientation
        End Function

        ''' <summary>
        ''' The width always follows the client width. After start-up, the list and scroll bar also
        ''' shift by the height difference from _baseClientHeight, so a client 40 pixels taller
        ''' moves the scroll bar down 40 and makes the list 40 taller.
        ''' </summary>
        Private Sub MainForm_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.SizeChanged
            Dim heightDelta As Integer
            Dim clientWidth As Integer
            clientWidth = Me.ClientSize.Width 'フォームの幅を取得
            ImagePreview.Width = clientWidth ''幅を設定
            PreviewScrollBar.Width = clientWidth
            If _isInitializing = True Then Exit Sub
            heightDelta = Me.ClientSize.Height - _baseClientHeight
            PreviewScrollBar.Top = _baseScrollTop + heightDelta
            ImagePreview.Height = _basePreviewHeight + heightDelta
            ImagePreview.Refresh()
        End Sub

        ''' <summary>
        ''' Reads only the target of a shortcut through the late-bound WScript.Shell object and
        ''' reports whether it exists as a file or folder.
        ''' </summary>
        Public Sub ReadShortcutTarget(ByVal shortcutPath As String, ByRef linkTarget As String, ByRef targetExists As Boolean)
            Dim shell As Object = CreateObject("WScript.Shell")
            Dim shortcut, targetPath As Object
            shortcut = shell.createshortcut(shortcutPath)
            targetPath = shortcut.targetpath
            linkTarget = targetPath
            targetExists = False
            If System.IO.File.Exists(linkTarget) Then
                targetExists = True
            ElseIf System.IO.Directory.Exists(linkTarget) Then
                targetExists = True
            End If
        End Sub

        ''' <summary>
        ''' Reads a shortcut through WScript.Shell into the form's shortcut fields. If reading the
        ''' target throws, every field is reset to a default and the method returns. Each later
        ''' field has its own Try, so one failure keeps that field's default without affecting the
        ''' others.
        ''' </summary>
        Public Sub ReadShortcutDetails(ByVal shortcutPath As String, ByRef linkTarget As String, ByRef iconLocation As String, ByRef targetExists As Boolean)
            Dim iconText As String
            Dim commaIndex As Integer
            Dim shell As Object = CreateObject("WScript.Shell")
            Dim shortcut As Object
            Dim target As String
            Dim i As Integer

            shortcut = shell.createshortcut(shortcutPath)
            Try
                target = shortcut.targetpath
                linkTarget = target
            Catch ex As Exception
                target = ""
                linkTarget = ""
                _arguments = ""
                _description = ""
                _hotkey = ""
                _windowStyle = 1
                _workingDirectory = System.IO.Path.GetDirectoryName(shortcutPath)
                iconLocation = ""
                _iconLocation = ""
                Exit Sub
            End Try

            Try
                _arguments = shortcut.arguments
            Catch ex As Exception
                _arguments = ""
            End Try
            Try
                _description = shortcut.Description
            Catch ex As Exception
                _description = ""
            End Try
            Try
                _hotkey = shortcut.Hotkey
            Catch ex As Exception
                _hotkey = ""
            End Try
            Try
                _windowStyle = shortcut.windowstyle
            Catch ex As Exception
                _windowStyle = 1
            End Try
            Try
                _workingDirectory = shortcut.WorkingDirectory
            Catch ex As Exception
                _workingDirectory = System.IO.Path.GetDirectoryName(target)
            End Try

            targetExists = False
            If System.IO.File.Exists(linkTarget) = True Then
                targetExists = True
            ElseIf System.IO.Directory.Exists(linkTarget) Then
                targetExists = True
            End If
            ' _iconLocation keeps the full location text, including the icon number after the
            ' comma.
            iconLocation = shortcut.Iconlocation.ToString
            _iconLocation = iconLocation

            'アイコン番号を除いたアイコン名
            iconText = shortcut.Iconlocation.ToString
            ' Scans from the end for the last comma and keeps what precedes it, so
            ' "C:\x\app.exe,2" becomes "C:\x\app.exe"; with no comma the whole text stays. Callers
            ' that pass _iconLocation itself as iconLocation end with the field holding this
            ' shortened text.
            commaIndex = Len(iconText)
            For i = Len(iconText) To 1 Step -1
                If Mid(iconText, i, 1) = "," Then
                    commaIndex = i - 1
                    i = 1
                End If
            Next
            iconText = Mid(iconText, 1, commaIndex)

            iconLocation = iconText
        End Sub

        ''' <summary>
        ''' Switching between the shortcut and its target reloads everything from the chosen path.
        ''' </summary>
        Private Sub ShowLinkTargetCheck_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ShowLinkTargetCheck.CheckedChanged
            LoadTarget()
            ImagePreview.Refresh()
        End Sub

        Private Sub StatusTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles StatusTimer.Tick
            ' Reloads settings when _settings reports a change since _lastCheckedTime, so the
            ' marks shown follow the stored state.
            If _settings.HasSettingsChanged(_lastCheckedTime) = True Then
                _settings.LoadSettings()
                ImagePreview.Refresh()
            End If
        End Sub

        ''' <summary>
        ''' Ends the process on its first tick.
        ''' </summary>
        Private Sub ExitTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ExitTimer.Tick
            End
        End Sub

        ''' <summary>
        ''' Copies the value of the row last right-clicked; for the rating row it copies the text
        ''' with stars built in ImagePreview_MouseUp.
        ''' </summary>
        Private Sub CopyValueMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CopyValueMenuItem.Click
            Dim valueText As String
            Dim row As Integer
            row = _selectedRow
            valueText = _rowValues(row)
            If _rowNames(row) = "評価" Then
                valueText = _ratingText
            End If
            CopyToClipboard(valueText)
        End Sub

        ''' <summary>
        ''' Copies one line in the form name = "value".
        ''' </summary>
        Private Sub CopyLineMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CopyLineMenuItem.Click
            Dim quote As String
            Dim lineText As String
            Dim row As Integer
            row = _selectedRow
            quote = """"
            lineText = _rowValues(row)
            lineText = _rowNames(row) & " = " & quote & lineText & quote
            If _rowNames(row) = "評価" Then
                lineText = _ratingText
                lineText = _rowNames(row) & " = " & quote & lineText & quote
            End If

            CopyToClipboard(lineText)
        End Sub

        ''' <summary>
        ''' Collects every marked row, looked up through _rowSourceIndex, as name = "value" lines
        ''' joined by CR LF; a rating row gets its stars in parentheses after the value.
        ''' </summary>
        Private Sub CopySelectedRowsMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CopySelectedRowsMenuItem.Click
            Dim quote As String
            Dim lineText As String
            Dim allText As String
            quote = """"
            allText = ""
            Dim i, sourceIndex, row As Integer
            Dim stars As String
            For i = 0 To _rowNames.Length - 1
                row = i
                sourceIndex = _rowSourceIndex(row)
                If SharedState.BitFlags(sourceIndex) = True Then
                    If _rowNames(row) <> "" Then
                        lineText = _rowValues(row)
                        lineText = _rowNames(row) & " = " & quote & lineText & quote
                        If _rowNames(row) = "評価" Then
                            stars = GetRatingStars(_rowValues(row))
                            If stars <> "" Then
                                lineText = _rowValues(row) & " (" & stars & ")"
                                lineText = _rowNames(row) & " = " & quote & lineText & quote
                            End If
                        End If

                        If allText = "" Then
                            allText = allText & lineText
                        Else
                            allText = allText & vbCrLf & lineText
                        End If
                    End If
                End If
            Next

            CopyToClipboard(allText)
        End Sub

        ''' <summary>
        ''' Uses the same line format for every row that has a name, and also keeps the text in
        ''' _allRowsText for SaveAllMenuItem_Click.
        ''' </summary>
        Private Sub CopyAllRowsMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CopyAllRowsMenuItem.Click
            Dim quote As String
            Dim lineText As String
            Dim allText As String
            quote = """"
            allText = ""

            Dim i, row As Integer
            Dim stars As String

            For i = 0 To _rowNames.Length - 1
                row = i
                If _rowNames(row) <> "" Then
                    lineText = _rowValues(row)
                    lineText = _rowNames(row) & " = " & quote & lineText & quote
                    If _rowNames(row) = "評価" Then
                        stars = GetRatingStars(_rowValues(row))
                        If stars <> "" Then
                            lineText = _rowValues(row) & " (" & stars & ")"
                            lineText = _rowNames(row) & " = " & quote & lineText & quote
                        End If
                    End If

                    If allText = "" Then
                        allText = allText & lineText
                    Else
                        allText = allText & vbCrLf & lineText
                    End If
                End If
            Next
            _allRowsText = allText

            CopyToClipboard(allText)
        End Sub

        ''' <summary>
        ''' Refreshes _allRowsText through Copy All, then appends it under a header to a Desktop
        ''' text file in UTF-16. For example, photo.jpg goes to "photo_jpg  全プロパティ情報.txt". The file
        ''' is opened for appending, so saving again adds another copy.
        ''' </summary>
        Private Sub SaveAllMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SaveAllMenuItem.Click
            CopyAllRowsMenuItem_Click(sender, e)

            Dim sourcePath As String
            sourcePath = _targetPath
            If Me.ShowLinkTargetCheck.Checked = True Then
                sourcePath = _linkTarget
            End If

            Dim extension As String
            Dim displayName As String
            Dim fileTitle As String
            Dim baseName As String

            baseName = System.IO.Path.GetFileNameWithoutExtension(sourcePath)
            extension = System.IO.Path.GetExtension(sourcePath)
            ' The extension's dot becomes an underscore.
            extension = "_" & Mid(extension, 2)

            fileTitle = baseName & extension & "  全プロパティ情報"
            Dim outputPath As String
            outputPath = System.Environment.GetFolderPath(System.Environment.SpecialFolder.Desktop) & "\" & fileTitle & ".txt"
            _outputWriter = My.Computer.FileSystem.OpenTextFileWriter(outputPath, True, System.Text.Encoding.Unicode)

            displayName = System.IO.Path.GetFileName(sourcePath)
            fileTitle = "＊＊＊＊＊＊＊　　" & displayName & "    全プロパティ情報　　＊＊＊＊＊＊＊"
            _outputWriter.WriteLine(fileTitle)
            _outputWriter.WriteLine(" ")
            _outputWriter.WriteLine(sourcePath)
            _outputWriter.WriteLine(" ")
            _outputWriter.WriteLine("＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊")
            _outputWriter.WriteLine(" ")
            _outputWriter.WriteLine(_allRowsText)
            _outputWriter.Close()
        End Sub

        ''' <summary>
        ''' Places the text on the clipboard in string format.
        ''' </summary>
        Private Sub CopyToClipboard(ByVal text As Object)
            My.Computer.Clipboard.SetData(DataFormats.StringFormat, text)
        End Sub

        ''' <summary>
        ''' Returns as many filled stars as the leading digit 1 to 5 of the rating, so "3..." gives
        ''' ★★★; anything else gives an empty string.
        ''' </summary>
        Private Function GetRatingStars(ByVal rating As String) As String
            Dim stars As String
            Dim hollowStars As String
            hollowStars = ""
            stars = "★★★★★"
            Dim firstChar As String
            firstChar = Mid(rating, 1, 1)

            If "1" <= firstChar And firstChar <= "5" Then
                Select Case firstChar
                    Case "1"
                        hollowStars = "☆"
                    Case "2"
                        hollowStars = "☆☆"
                    Case "3"
                        hollowStars = "☆☆☆"
                    Case "4"
                        hollowStars = "☆☆☆☆"
                    Case "5"
                        hollowStars = "☆☆☆☆☆"
                End Select

                stars = Mid(stars, 1, Len(hollowStars))
            Else
                stars = ""
                hollowStars = ""
            End If
            Return (stars)
        End Function

        ''' <summary>
        ''' The checkbox and the menu item mirror each other; the menu handler only sets the
        ''' checkbox, and this handler applies TopMost.
        ''' </summary>
        Private Sub TopMostCheck_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TopMostCheck.CheckedChanged
            If TopMostCheck.Checked = True Then
                Me.TopMost = True
                TopMostMenuItem.Checked = True
            Else
                Me.TopMost = False
                TopMostMenuItem.Checked = False
            End If
        End Sub

        Private Sub TopMostMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TopMostMenuItem.Click
            If TopMostMenuItem.Checked = True Then
                Me.TopMostCheck.Checked = True
            Else
                Me.TopMostCheck.Checked = False
            End If
            TopMostCheck.Refresh()
        End Sub

        Private Sub CloseMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CloseMenuItem.Click
            Me.Close()
        End Sub

        ''' <summary>
        ''' Opens a separate window with a copy of the loaded image, but only when an image is
        ''' loaded, the window is not disabled and no viewer executable is found. The window is a
        ''' square whose side is LoadFolderButton.Left, placed 32 pixels up and left of this form,
        ''' and it receives the image size for its aspect.
        ''' </summary>
        Private Sub IconPreview_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles IconPreview.Click
            If _hasImage = False Then
                Exit Sub
            End If
            If _isImageWindowDisabled = True Then
                Exit Sub
            End If

            If ViewerExists() = True Then
                Exit Sub
            End If

            Dim imageForm As MainForm2
            Dim windowSize As Integer
            Dim sizeText As String

            sizeText = " ( " & _imageBitmap.Width & "×" & _imageBitmap.Height & " ) "

            windowSize = LoadFolderButton.Left
            imageForm = New MainForm2
            imageForm.ClientSize = New Size(windowSize, windowSize)

            imageForm.ImageBox.Image = _imageBitmap.Clone
            imageForm.TopMost = TopMostCheck.Checked

            imageForm.Text = _imageFileName & sizeText
            imageForm._aspectWidth = _imageBitmap.Width
            imageForm._aspectHeight = _imageBitmap.Height
            imageForm.Show()

            imageForm.Location = New Size(Me.Left - 32, Me.Top - 32)
        End Sub

        ''' <summary>
        ''' Looks for the named viewer executable, with and without a trailing underscore, in the
        ''' startup folder and its parent. It tries the empty suffix and then 1 to 10, up to 44
        ''' paths in all, before returning False.
        ''' </summary>
        Private Function ViewerExists() As Boolean
            ''半透明Viewerの有無をチェック
            Dim suffix As String
            suffix = ""
            Dim counter As Integer

            Dim startupPath As String
            Dim viewerPath, parentPath As String
            counter = 0
            startupPath = System.Windows.Forms.Application.StartupPath
            parentPath = System.IO.Path.GetDirectoryName(startupPath)
            Do
                viewerPath = startupPath & "\半透明Viewer" & suffix & ".exe"
                If System.IO.File.Exists(viewerPath) Then
                    Exit Do
                End If
                viewerPath = startupPath & "\半透明Viewer" & suffix & "_.exe"
                If System.IO.File.Exists(viewerPath) Then
                    Exit Do
                End If
                viewerPath = parentPath & "\半透明Viewer" & suffix & ".exe"
                If System.IO.File.Exists(viewerPath) Then
                    Exit Do
                End If
                viewerPath = parentPath & "\半透明Viewer" & suffix & "_.exe"
                If System.IO.File.Exists(viewerPath) Then
                    Exit Do
                End If
                counter = counter + 1
                suffix = counter.ToString
                If counter > 10 Then
                    Return (False)
                End If
            Loop
            Return (True)
        End Function

        ''' <summary>
        ''' Writes the settings file only when a mark has changed since the last write.
        ''' </summary>
        Private Sub SaveTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles SaveTimer.Tick
            If _isSaving = True Then
                Exit Sub
            End If

            If _isSelectionChanged = False Then
                Exit Sub
            End If
            _isSelectionChanged = False
            _isSaving = True
            _settings.WriteSettingsFile()
            _isSaving = False
        End Sub

        ''' <summary>
        ''' Sets SharedState.ScaleFactor to a fixed reference width divided by the measured width of
        ''' ■ at 80 points, so a glyph measuring twice the reference gives 0.5; every font size in
        ''' the form is multiplied by this factor. SharedState.ListFont gets the default font at its
        ''' scaled size.
        ''' </summary>
        Private Sub MeasureScaleFactor()
            Dim markSize As SizeF
            Dim measureBitmap As New Bitmap(96, 96)
            Dim referenceWidth, fontSize As Single
            Dim measureGraphics As Graphics = Graphics.FromImage(measureBitmap)
            markSize = measureGraphics.MeasureString("■", New Font(" ", 80))

            referenceWidth = 156.35416
            fontSize = markSize.Width
            SharedState.ScaleFactor = referenceWidth / fontSize

            fontSize = DefaultFont.Size * SharedState.ScaleFactor

            SharedState.ListFont = New Font(DefaultFont.Name, fontSize)
        End Sub

        ''' <summary>
        ''' Applies _uiScale to the whole layout: client size, each control's design position and
        ''' size, and fonts of 9 and 12 points times ScaleFactor and _uiScale. With _uiScale 2,
        ''' ImagePreview goes to (0, 128) at 624 by 416. The list and scroll bar are then stretched
        ''' to the client width, and _lineHeight becomes the measured height of ■ in the 9-point
        ''' font, the size Paint uses.
        ''' </summary>
        Private Sub ApplyLayout()
            If _isLayouting = True Then
                Exit Sub
            End If
            _isLayouting = True

            Dim smallFont As Font
            Dim menuFont As Font
            Dim clientWidth As Integer
            Dim markSize As SizeF
            Dim measureBitmap As Bitmap
            Dim measureGraphics As Graphics

            Me.ClientSize = New Size(_baseWidth * _uiScale, _baseHeight * _uiScale)

            smallFont = New Font(DefaultFont.Name, 9 * SharedState.ScaleFactor * _uiScale)
            menuFont = New Font(DefaultFont.Name, 12 * SharedState.ScaleFactor * _uiScale)

            DetailsTextBox.Location = New Point(632 * _uiScale, 8 * _uiScale)
            DetailsTextBox.Size = New Size(624 * _uiScale, 240 * _uiScale)

            ImagePreview.Location = New Point(0 * _uiScale, 64 * _uiScale)
            ImagePreview.Size = New Size(312 * _uiScale, 208 * _uiScale)

            CopyMenu.Size = New Size(173 * _uiScale, 136 * _uiScale)
            CopyValueMenuItem.Size = New Size(172 * _uiScale, 22 * _uiScale)
            CopyValueMenuItem.Font = menuFont
            CopyLineMenuItem.Size = New Size(172 * _uiScale, 22 * _uiScale)
            CopyLineMenuItem.Font = menuFont
            CopySelectedRowsMenuItem.Size = New Size(172 * _uiScale, 22 * _uiScale)
            CopySelectedRowsMenuItem.Font = menuFont
            CopyAllRowsMenuItem.Size = New Size(172 * _uiScale, 22 * _uiScale)
            CopyAllRowsMenuItem.Font = menuFont
            SaveAllMenuItem.Size = New Size(172 * _uiScale, 22 * _uiScale)
            SaveAllMenuItem.Font = menuFont
            TopMostMenuItem.Size = New Size(172 * _uiScale, 22 * _uiScale)
            TopMostMenuItem.Font = menuFont
            CloseMenuItem.Size = New Size(172 * _uiScale, 22 * _uiScale)
            CloseMenuItem.Font = menuFont

            LoadButton.Location = New Point(240 * _uiScale, 0 * _uiScale)
            LoadButton.Size = New Size(72 * _uiScale, 32 * _uiScale)
            LoadButton.Font = smallFont

            IconPreview.Location = New Point(16 * _uiScale, 16 * _uiScale)
            IconPreview.Size = New Size(32 * _uiScale, 32 * _uiScale)

            HintLabel.Location = New Point(8 * _uiScale, 8 * _uiScale)
            HintLabel.Size = New Size(48 * _uiScale, 48 * _uiScale)

            PreviewScrollBar.Location = New Point(0 * _uiScale, 272 * _uiScale)
            PreviewScrollBar.Size = New Size(256 * _uiScale, 24 * _uiScale)

            ShowLinkTargetCheck.Location = New Point(64 * _uiScale, 32 * _uiScale)
            ShowLinkTargetCheck.Size = New Size(93 * _uiScale, 16 * _uiScale)
            ShowLinkTargetCheck.Font = smallFont

            FileNameLabel.Location = New Point(64 * _uiScale, 16 * _uiScale)
            FileNameLabel.Size = New Size(29 * _uiScale, 12 * _uiScale)
            FileNameLabel.Font = smallFont

            TopMostCheck.Location = New Point(184 * _uiScale, 32 * _uiScale)
            TopMostCheck.Size = New Size(93 * _uiScale, 16 * _uiScale)
            TopMostCheck.Font = smallFont

            LoadFolderButton.Location = New Point(168 * _uiScale, 0 * _uiScale)
            LoadFolderButton.Size = New Size(72 * _uiScale, 32 * _uiScale)
            LoadFolderButton.Font = smallFont

            ZoomButton.Location = New Point(248 * _uiScale, 0 * _uiScale)
            ZoomButton.Size = New Size(48 * _uiScale, 32 * _uiScale)
            ZoomButton.Font = smallFont

            ' The smallest allowed window scales with _uiScale as well.
            Me.MinimumSize = New Size(310 * _uiScale, 210 * _uiScale)

            _lineHeight = 12 * _uiScale

            clientWidth = ClientSize.Width 'フォームの幅を取得
            ImagePreview.Width = clientWidth ''幅を設定
            PreviewScrollBar.Width = clientWidth

            measureBitmap = New Bitmap(10, 10)
            measureGraphics = Graphics.FromImage(measureBitmap)
            markSize = measureGraphics.MeasureString("■", smallFont)
            _lineHeight = markSize.Height

            _isLayouting = False
        End Sub

        ''' <summary>
        ''' While the form is minimized, disabled and almost transparent, finds the largest client
        ''' size at the design ratio whose whole window fits the screen working area, and stores it
        ''' in _maxClientWidth and _maxClientHeight. It then restores the client to the design size
        ''' times _uiScale, centres the form and runs ApplyLayout. MaximumSize finally becomes the
        ''' working area size.
        ''' </summary>
        Private Sub FitToScreen()
            Dim minOffset As Integer
            Dim fitWidth, fitHeight As Integer
            Dim workingArea As Rectangle
            Dim clientWidth, clientHeight, fitClientWidth, fitClientHeight As Integer

            '--実行時の大きさを類推する--
            _originalWidth = _baseWidth
            _originalHeight = _baseHeight
            Me.WindowState = FormWindowState.Minimized
            Me.Enabled = False
            Me.Opacity = 0.01

            System.Threading.Thread.Sleep(500)

            Me.Left = 0
            Me.Top = 0
            System.Windows.Forms.Application.DoEvents()

            System.Threading.Thread.Sleep(500)

            Me.WindowState = FormWindowState.Normal
            System.Threading.Thread.Sleep(500)

            _originalWidth = _baseWidth
            _originalHeight = _baseHeight

            '--表示可能サイズを取得する
            Me.ClientSize = New Point(_originalWidth, _originalHeight)
            _uiScale = 1

            workingArea = My.Computer.Screen.WorkingArea

            Dim screenWidth, screenHeight As Integer

            '--画面最大サイズ--
            screenWidth = workingArea.Width
            screenHeight = workingArea.Height

            ' Shrinks the scale from 1 in steps of 0.05 until the window fits or the scale reaches
            ' 0.1. The minimum size is lowered to half before each resize so the smaller client
            ' can take effect, then set to the new size.
            Do
                Me.MinimumSize = New Point(Me.Width / 2, Me.Height / 2)
                Me.ClientSize = New Size(_baseWidth * _uiScale, _baseHeight * _uiScale)

                Me.MinimumSize = Me.Size

                If Me.Width <= screenWidth And Me.Height <= screenHeight Then
                    Exit Do
                End If
                If _uiScale <= 0.1 Then
                    Exit Do
                End If
                _uiScale = _uiScale - 0.05
            Loop

            Me.ClientSize = New Size(_baseWidth * _uiScale, _baseHeight * _uiScale)
            Dim formWidth, formHeight, targetWidth, targetHeight As Integer

            formWidth = Me.Width
            formHeight = Me.Height
            ' Stretches the window to the screen width at its own ratio, or to the screen height
            ' if that is too tall. A 330 × 320 window on a 1920 × 1040 area would be 1862 tall at
            ' full width, so it becomes 1072 × 1040.
            targetWidth = formWidth / formWidth * screenWidth
            targetHeight = formHeight / formWidth * screenWidth

            '--画面最大サイズに収まる大きさを出す--
            If targetHeight > screenHeight Then
                targetWidth = formWidth / formHeight * screenHeight
                targetHeight = formHeight / formHeight * screenHeight
            End If

            Me.Size = New Point(targetWidth, targetHeight)

            targetWidth = ClientSize.Width
            targetHeight = ClientSize.Height

            '--表示倍率を少しずつ大きくする事で、最大の大きさを求める--
            minOffset = -100
            Dim offset As Integer
            Dim newWidth, newHeight As Integer
            ' Coarse search: client widths from 40 pixels below the stretched width upward in
            ' 5-pixel steps, each with its height from the design ratio, until the window first
            ' overflows the working area. minOffset is then the last step that fitted, or stays
            ' -100 when nothing overflowed.
            For offset = -40 To screenWidth Step 5
                clientWidth = targetWidth / targetWidth * (targetWidth + offset)
                clientHeight = targetHeight / targetWidth * (targetWidth + offset)

                clientHeight = clientWidth / _baseWidth * _baseHeight
                Me.ClientSize = New Size(clientWidth, clientHeight)

                newWidth = Me.Width
                newHeight = Me.Height
                If newWidth > screenWidth Or newHeight > screenHeight Then
                    minOffset = offset - 5
                    offset = 10000
                End If
            Next
            ' Fine search over seven one-pixel steps from minOffset, keeping the last size that
            ' fits and stopping at the first overflow.
            For offset = minOffset To minOffset + 6
                clientWidth = targetWidth / targetWidth * (targetWidth + offset)
                clientHeight = targetHeight / targetWidth * (targetWidth + offset)

                clientHeight = clientWidth / _baseWidth * _baseHeight
                Me.ClientSize = New Size(clientWidth, clientHeight)

                newWidth = Me.Width
                newHeight = Me.Height

                If newWidth > screenWidth Or newHeight > screenHeight Then
                    offset = 10000
                Else
                    fitWidth = newWidth
                    fitHeight = newHeight

                    fitClientWidth = clientWidth
                    fitClientHeight = clientHeight
                End If
            Next

            ' The fitting window size is the limit only until the end of this method, where the
            ' working area replaces it.
            MaximumSize = New Point(fitWidth, fitHeight)

            Me.ClientSize = New Size(_baseWidth * _uiScale, _baseHeight * _uiScale)

            _maxClientWidth = fitClientWidth
            _maxClientHeight = fitClientHeight

            Me.Enabled = True

            Dim centerX, centerY As Integer
            centerX = (screenWidth - Me.Width) / 2
            centerY = (screenHeight - Me.Height) / 2

            '--画面の中央に置く
            Me.Location = New Point(centerX, centerY)

            ApplyLayout()

            Dim workArea As Rectangle = My.Computer.Screen.WorkingArea
            Me.MaximumSize = New Point(workArea.Width, workArea.Height)
        End Sub

        ''' <summary>
        ''' Derives _uiScale from the current client size, letting the axis whose size differs more
        ''' from the design size decide. Example: a 626 × 400 client against 313 × 296 differs by
        ''' 313 and 104, so the scale is 626 / 313 = 2. The scale is then lowered if the scaled base
        ''' would exceed the largest fitting client. Minimized windows are skipped except during
        ''' start-up.
        ''' </summary>
        Private Sub UpdateScale()
            If _isInitializing = True Then
            ElseIf Me.WindowState = FormWindowState.Minimized Then
                Exit Sub
            End If

            If _isLayouting = True Then
                Exit Sub
            End If
            _isLayouting = True

            Dim clientWidth, clientHeight As Integer

            clientWidth = Me.ClientSize.Width
            clientHeight = Me.ClientSize.Height

            ' A client larger than the fitting maximum is measured as that maximum.
            If clientWidth > _maxClientWidth Or clientHeight > _maxClientHeight Then
                clientWidth = _maxClientWidth
                clientHeight = _maxClientHeight
            End If

            Dim widthDiff, heightDiff As Integer
            Dim widthScale As Single = clientWidth / _originalWidth
            Dim heightScale As Single = clientHeight / _originalHeight

            widthDiff = Math.Abs(Me.ClientSize.Width - _designWidth)
            heightDiff = Math.Abs(Me.ClientSize.Height - _designHeight)

            If widthDiff >= heightDiff Then
                _uiScale = widthScale ''差が大きい場合は変化の大きいほうを採る
            Else
                _uiScale = heightScale
            End If

            If _originalWidth * _uiScale > _maxClientWidth Then
                _uiScale = _maxClientWidth / _originalWidth
            End If
            If _originalHeight * _uiScale > _maxClientHeight Then
                _uiScale = _maxClientHeight / _originalHeight
            End If

            _isLayouting = False
        End Sub

#Region "■フォント表示倍率"
        ''' <summary>
        ''' Clicking the left half of the button enlarges by 0.2; the right half shrinks by 0.2,
        ''' down to 1. Growth is capped where half the scaled base height equals the working area
        ''' height, so a 1040-pixel area caps the scale at 1040 / 296 × 2 ≈ 7.03. _lineHeight and
        ''' the column widths are then re-measured for the new font size.
        ''' </summary>
        Private Sub ZoomButton_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ZoomButton.MouseDown
            Dim zoomFont As Font
            zoomFont = New Font(DefaultFont.Name, 9 * SharedState.ScaleFactor * _uiScale)

            Dim clickOffset As Integer
            clickOffset = e.X - ZoomButton.Width / 2
            Dim workingArea As Rectangle
            Dim scaledHeight As Integer
            If clickOffset <= 0 Then
                _uiScale = _uiScale + 0.2
                workingArea = My.Computer.Screen.WorkingArea
                scaledHeight = _baseHeight * _uiScale / 2
                If scaledHeight > workingArea.Height Then
                    _uiScale = workingArea.Height / _baseHeight * 2
                End If
            Else
                _uiScale = _uiScale - 0.2
                If _uiScale < 1 Then
                    _uiScale = 1
                End If
            End If

            Dim markSize As SizeF
            Dim measureBitmap As New Bitmap(10, 10)
            Dim measureGraphics As Graphics = Graphics.FromImage(measureBitmap)
            zoomFont.Dispose()
            zoomFont = New Font(DefaultFont.Name, 9 * SharedState.ScaleFactor * _uiScale)
            markSize = measureGraphics.MeasureString("■", zoomFont)
            _lineHeight = markSize.Height
            CalculateColumnWidths()

            ImagePreview.Refresh()
        End Sub
#End Region

    End Class
End Namespace

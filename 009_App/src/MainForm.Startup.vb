' Runs the startup, page-selection and shutdown logic of a data-migration wizard form. On load it
' shows a modal check dialog and stops if either of two named mutexes is already held. It then
' finds the main program, stops if the program sits on a listed drive or required data files are
' missing, and loads the file lists. RefreshWizardState reads the record folders to set PcRole,
' enables one wizard page with a step message, fills the three computer labels and shrinks their
' font to fit. Closing ends at once, clears the work folder, or backs files up, depending on flags
' that ExitApplication and the startup checks set first.
Imports System.IO
Imports System.Text

Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

    Private Sub HandleFormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

    End Sub

    ''' <summary>
    ''' The checks run in a fixed order: an aborted run ends before anything else, a run with no
    ''' main program clears the work folder, and only a normal close reaches BackupFiles. Any
    ''' exception is swallowed so the form still closes.
    ''' </summary>
    Private Sub HandleFormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        Try

            ' End stops the process here. When the call came through ExitApplication, ClearFolder
            ' has already run before Close.
            If _isAborted Then
                End
            End If

            ' ClearWorkFolderOnClose marks a run with no main program; the work folder is cleared rather than
            ' backed up.
            If AppState.ClearWorkFolderOnClose Then
                ClearFolder()
                End
            End If

            BackupFiles()

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Load runs its steps in order: mutex checks, main program lookup, drive check, required-file
    ''' check, then list loading. Each failed check ends the process before the later steps run.
    ''' </summary>
    Private Sub HandleFormLoad(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim dummyText As String

        ' Show comes first so the main form is already visible behind the modal StartupCheckForm.
        Show()

        Dim checkForm As New StartupCheckForm()
        checkForm.ShowDialog()

        ' This mutex is only a probe: WaitOne(0) returns at once, and failure means another
        ' process holds a mutex with this name. Its handle is closed in both cases, so this
        ' process keeps only the second mutex.
        _singleInstanceMutex = New System.Threading.Mutex(False, _managerVersionText)

        If _singleInstanceMutex.WaitOne(0, False) = False Then

            MsgBox("「起動時刻管理.exe」が実行中なので起動できません")

            _singleInstanceMutex.Close()

            End

        End If

        _singleInstanceMutex.Close()


        ' This mutex stays in _singleInstanceMutex while the process runs, so a second copy of
        ' this program fails at the WaitOne below.
        _singleInstanceMutex = New System.Threading.Mutex(False, _copyVersionText) '//「一度だけ起動できる」のMutex


        If _singleInstanceMutex.WaitOne(0, False) = False Then
            '二重起動なので終了する
            MsgBox("すでにこのアプリケーションが起動しています")

            _singleInstanceMutex.Close()

            End

        End If


        Icon = System.Drawing.Icon.ExtractAssociatedIcon(Application.ExecutablePath)


        AppState.MediaPlayerPath = FindMediaPlayerPath()

        AppState.InternetExplorerPath = FindInternetExplorerPath()

        Dim nowTime, today As DateTime

        nowTime = DateAndTime.Now
        ' today is built from year, month and day joined with slashes and parsed by CDate, which
        ' gives midnight of the current date.
        today = CDate(DateAndTime.Now.Year & "/" & DateAndTime.Now.Month & "/" & DateAndTime.Now.Day)

        AppState.CalendarYearOffset = DateDiff(DateInterval.Year, today, nowTime)

        ' When the dummy file exists, its whole text becomes MainProgramPath as read, with no
        ' trimming.
        If System.IO.File.Exists(AppState.DummyMainProgPath) Then

            dummyText = System.IO.File.ReadAllText(AppState.DummyMainProgPath, System.Text.Encoding.Default)

            MsgBox("ダミーメインプログラム代用で動かします" & vbCrLf & vbCrLf & dummyText)

            AppState.MainProgramPath = dummyText

        Else

            Dim startupFolder, baseName, exePath As String

            baseName = "起動時刻管理"
            startupFolder = Application.StartupPath & "\"

            exePath = startupFolder & baseName & "00.exe"

            If System.IO.File.Exists(exePath) Then
            Else

                exePath = startupFolder & baseName & "01.exe"

                If System.IO.File.Exists(exePath) Then
                Else

                    exePath = startupFolder & baseName & "01_.exe"
                    If System.IO.File.Exists(exePath) Then
                    Else

                        exePath = startupFolder & baseName & "02.exe"
                        If System.IO.File.Exists(exePath) Then
                        Else

                            exePath = startupFolder & baseName & "02_.exe"
                            If System.IO.File.Exists(exePath) Then
                            Else

                                exePath = startupFolder & baseName & "03.exe"
                                If System.IO.File.Exists(exePath) Then
                                Else

                                    exePath = startupFolder & baseName & "03_.exe"
                                    If System.IO.File.Exists(exePath) Then
                                    Else

                                        ' ClearWorkFolderOnClose is set before exiting, so the closing
                                        ' handler clears the folder instead of backing up.
                                        AppState.ClearWorkFolderOnClose = True
                                        MsgBox("メインプログラムがありません")
                                        ExitApplication()

                                    End If

                                End If

                            End If


                        End If

                    End If

                End If

            End If

            AppState.MainProgramPath = exePath

        End If


        ' OverlayLabel takes the exact size and position of WizardTabs, so it covers the tabs.
        With OverlayLabel
            .Width = WizardTabs.Width
            .Height = WizardTabs.Height
            .Top = WizardTabs.Top
            .Left = WizardTabs.Left
        End With


        ' StartupTimeFolder is the folder of whichever main program path was chosen above.
        StartupTimeFolder = System.IO.Path.GetDirectoryName(AppState.MainProgramPath)

        DetectWindowsVersion()

        LoadDriveList()

        Dim startupDrive As String, driveIndex As Integer
        Dim driveName As String

        startupDrive = Application.StartupPath
        ' Mid keeps the first three characters, e.g. "D:\Tools\App" becomes "D:\". A drive-list
        ' item matches only when it has this same form, and a match ends the program.
        startupDrive = Mid(startupDrive, 1, 3)

        For driveIndex = 0 To DriveComboBox.Items.Count - 1

            driveName = CStr(DriveComboBox.Items(driveIndex))

            If driveName = startupDrive Then
                MsgBox("このプログラムはUSBメモリでなく、HDDドライブ内に置かないと正常に動きません")

                End

            End If

        Next

        CheckRequiredFiles()


        WizardTabs.Enabled = False


        LoadKnownFileNames()


        _isLoading = False


        ' With exactly one drive in the list, the record folder is updated at once, without
        ' waiting for a selection.
        If DriveComboBox.Items.Count = 1 Then UpdateRecordFolder()

        AppState.TaskManagerPath = GetTaskManagerPath()

        AppState.ExplorerPath = GetExplorerPath()

    End Sub

    ''' <summary>
    ''' All four data files in AppRootFolder are checked before acting, so one message covers any
    ''' number of missing files. End stops the process right after the message.
    ''' </summary>
    Private Sub CheckRequiredFiles()
        Dim allExist As Boolean

        allExist = True

        Dim filePath As String

        filePath = AppState.AppRootFolder & "\" & AppState.ExeFileDataName
        If System.IO.File.Exists(filePath) = False Then

            allExist = False

        End If


        filePath = AppState.AppRootFolder & "\" & AppState.NormalFileDataName
        If System.IO.File.Exists(filePath) = False Then

            allExist = False

        End If

        filePath = AppState.AppRootFolder & "\" & AppState.SwitchFileDataName
        If System.IO.File.Exists(filePath) = False Then

            allExist = False

        End If

        filePath = AppState.AppRootFolder & "\" & AppState.RecordFileDataName
        If System.IO.File.Exists(filePath) = False Then

            allExist = False

        End If

        If allExist = False Then

            '//コピー元のファイルがない場合はエラー
            MsgBox("このコピープログラムを実行する前に" & vbCrLf _
                & "起動時刻管理.exeを一回だけ起動し、各項目が生成されたのを確認後に" & vbCrLf _
                & "すぐ終了して下さい" & vbCrLf & vbCrLf _
                & "その後でこのプログラムを実行してデータ移行を開始します" & vbCrLf _
                & "データ移行中はコピー元・コピー先コンピュータの両方で" & vbCrLf _
                & "起動時刻管理.exeは実行しないで下さい")

            End

            _isAborted = True

            ExitApplication()
        End If

    End Sub

    ''' <summary>
    ''' Decides whether this machine is the source (PcRole 0) or the destination from the drive and
    ''' record folders. It disables every page, then enables only the page for the detected stage,
    ''' with its step number. isFirstRun is True only on the first call in the process, and it
    ''' limits the confirmation prompt at the end to that call.
    ''' </summary>
    Public Sub RefreshWizardState()

        RefreshTimer.Enabled = True

        _canRefresh = True

        Dim isFirstRun As Boolean

        isFirstRun = False

        ' The Static initializer runs once per process, and the first call sets the value to False
        ' for good.
        Static _staticDone As Boolean = True

        If _staticDone Then
            _staticDone = False
            isFirstRun = True
        End If

        Dim hasRecordFiles, isNewSetup As Boolean

        LoadSwitchList()

        isNewSetup = False
        hasRecordFiles = False


        UsbCopySaveButton.Enabled = True

        ' AreComputersSame runs again after RestoreFiles, so the comparison also sees the restored
        ' data.
        AppState.Catalog.BuildTable()

        AreComputersSame()

        Dim filePath As String

        ' No record folder on the drive means a new setup on the source side (PcRole 0).
        If System.IO.Directory.Exists(AppState.DriveRecordFolder) = False Then

            AppState.PcRole = 0

            SetStepMessage(1)

            InitializeState()

            InitializeForm()

            isNewSetup = True

        Else

            RestoreFiles()

            AreComputersSame()

        End If

        If isNewSetup = False Then

            Dim files() As String

            ' hasRecordFiles needs more than six files: seven files gives True, six gives False.
            files = System.IO.Directory.GetFiles(AppState.RecordInfoFolder)

            If files.Length > 6 Then

                hasRecordFiles = True

            End If

        End If


        ' Everything is disabled first, so only the page and buttons enabled by the matching
        ' branch below stay usable.
        ReadPage.Enabled = False
        CheckPage.Enabled = False
        UsbCopySaveButton.Enabled = False
        UsbCopyLoadButton.Enabled = False

        ' PcRole 0 is the source computer and any other value the destination, as the
        ' label suffix below shows.
        If AppState.PcRole = 0 Then

            ' On the source side with existing records, both unresolved lists must exist to move
            ' on to FileCopyPage with step 9. If either is missing, the GoTo falls into the same
            ' ReadPage and step 1 path as a new setup.
            If isNewSetup = False And hasRecordFiles = True Then

                filePath = AppState.RecordFolder & "\" & AppState.UnresolvedExeList
                If System.IO.File.Exists(filePath) = False Then

                    GoTo cr_setup_enabled

                End If

                filePath = AppState.RecordFolder & "\" & AppState.UnresolvedFileList
                If System.IO.File.Exists(filePath) = False Then

                    GoTo cr_setup_enabled

                End If

                UsbCopySaveButton.Enabled = True
                ReadPage.Enabled = True

                WizardTabs.SelectedTab = FileCopyPage
                SetStepMessage(9)


            Else


' Reached from the Else branch and from both GoTo jumps above.
cr_setup_enabled:

                UsbCopySaveButton.Enabled = True
                ReadPage.Enabled = True

                WizardTabs.SelectedTab = ReadPage


                FileCopyPage.Enabled = False
                SetStepMessage(1)

            End If

        Else

            ' Only PcRole 1 enables CheckPage. Any other non-zero value leaves every page disabled
            ' here.
            If AppState.PcRole = 1 Then

                CheckPage.Enabled = True
                UsbCopyLoadButton.Enabled = True

                WizardTabs.SelectedTab = CheckPage


            End If

        End If


        If AppState.PcRole = 0 Then

            If hasRecordFiles = True Then


                ' Link status is loaded only when the record info folder passed the file-count
                ' test.
                LoadLinkStatus()

                UsbCopySaveButton.Enabled = True
                CheckCompletionButton.Enabled = False


            End If

        Else

            Dim files() As String
            Dim listsExist As Boolean
            Dim filesFolder As String

            filesFolder = AppState.DriveRecordFolder & "\Files"

            If System.IO.Directory.Exists(filesFolder) Then
                files = System.IO.Directory.GetFiles(filesFolder)

                ' Nothing converted to Integer is 0, so this is True when the Files folder holds
                ' at least one file, e.g. Length 3 gives True and 0 gives False.
                If files.Length <> Nothing Then
                    GoTo filesFound
                End If

            End If

            ' Reached only when the Files folder is missing or empty, because a non-empty folder
            ' jumps past these lines.
            UsbCopyLoadButton.Enabled = False
            RecordAddPage.Enabled = False

filesFound:

            listsExist = True

            filePath = AppState.RecordFolder & "\" & AppState.UnresolvedExeList
            If System.IO.File.Exists(filePath) = False Then
                listsExist = False
            End If

            filePath = AppState.RecordFolder & "\" & AppState.UnresolvedFileList
            If System.IO.File.Exists(filePath) = False Then
                listsExist = False
            End If

            ' If either unresolved list is missing, the destination stays at step 4 with both
            ' later pages disabled.
            If listsExist = False Then
                RecordAddPage.Enabled = False

                FileCopyPage.Enabled = False
                SetStepMessage(4)

            Else
                If System.IO.Directory.Exists(filesFolder) Then

                    files = System.IO.Directory.GetFiles(filesFolder)

                    ' Same non-zero test as above: a non-empty Files folder selects FileCopyPage
                    ' and step 11.
                    If files.Length <> Nothing Then
                        '// 症状は新規にセットアップするのでなく既存項目の復元でいいかとメッセージ表示
                        UsbCopyLoadButton.Enabled = True
                        WizardTabs.SelectedTab = FileCopyPage
                        SetStepMessage(11)

                    End If
                End If

            End If
        End If


        If AppState.PcRole = 0 Then

            RecordAddPage.Enabled = False

        Else

            ' This runs after the checks above, so on the destination a present ready-file
            ' overrides any earlier tab and message with RecordAddPage and step 13.
            filePath = AppState.RecordFolder & "\" & AppState.ExeAndFileReadyName
            If System.IO.File.Exists(filePath) = True Then
                RecordAddPage.Enabled = True
                WizardTabs.SelectedTab = RecordAddPage
                SetStepMessage(13)

            End If

        End If


        Dim sourceText, destText, usageText As String

        sourceText = ""

        ' With all three names empty, the joined text is exactly two half-width spaces. The check
        ' catches that case and its full-width-space form.
        sourceText = sourceText & AppState.SourcePc.WindowsName & " " & AppState.SourcePc.ComputerName & " " & AppState.SourcePc.UserName

        If (sourceText = "" Or sourceText = "　　" Or sourceText = "  ") And isNewSetup = False Then

            sourceText = "－　－　－　－"

        End If

        SourceInfoLabel.Text = "コピー元コンピュータ:　" & sourceText


        destText = ""

        destText = destText & AppState.DestinationPc.WindowsName & " " & AppState.DestinationPc.ComputerName & " " & AppState.DestinationPc.UserName

        ' The destination also shows the placeholder for any new setup, even when names are
        ' present.
        If destText = "" Or destText = "　　" Or destText = "  " Or isNewSetup = True Then
            '// 未定義

            destText = "－　－　－　－"
        End If

        ' An empty Windows name alone shows the placeholder, even when the other two names are set.
        If AppState.DestinationPc.WindowsName = "" Then

            destText = "－　－　－　－"

        End If

        DestinationInfoLabel.Text = "コピー先コンピュータ:　" & destText


        usageText = ""
        usageText = usageText & AppState.ThisPc.WindowsName & " " & AppState.ThisPc.ComputerName & " " & AppState.ThisPc.UserName
        UsageInfoLabel.Text = "使用コンピュータ:　　　" & usageText

        If AppState.PcRole = 0 Then

            UsageInfoLabel.Text = UsageInfoLabel.Text & "  " & "(コピー元)"

        Else

            UsageInfoLabel.Text = UsageInfoLabel.Text & "  " & "(コピー先)"

        End If


        ' Tries sizes 20 down to 1 and stops at the first size where all three labels fit within
        ' ClientSize.Width minus SourceInfoLabel.Left, e.g. 800 - 20 = 780 pixels. Label widths
        ' are read after each font change. If no size fits, the loop ends with size 1 applied.
        Dim fontSize As Integer
        Dim cFont As Drawing.Font
        Dim isTooWide As Boolean, availableWidth As Integer
        Static _lastFont As Drawing.Font = Nothing

        fontSize = 20

        For fontSize = 20 To 1 Step -1

            cFont = New System.Drawing.Font(Control.DefaultFont.Name, fontSize)

            SourceInfoLabel.Font = cFont
            DestinationInfoLabel.Font = cFont
            UsageInfoLabel.Font = cFont
            ' The previous font is disposed only once the labels no longer use it. _lastFont is
            ' Static, so the font left from the last call is released when the next call assigns a
            ' new one.
            If _lastFont IsNot Nothing AndAlso _lastFont IsNot SourceInfoLabel.Font Then _lastFont.Dispose()
            _lastFont = SourceInfoLabel.Font

            isTooWide = False
            availableWidth = ClientSize.Width - SourceInfoLabel.Left

            If SourceInfoLabel.Width > availableWidth Then isTooWide = True
            If DestinationInfoLabel.Width > availableWidth Then isTooWide = True
            If UsageInfoLabel.Width > availableWidth Then isTooWide = True

            If isTooWide = False Then
                GoTo fontFitted
            End If

        Next

fontFitted:

        Dim message As String


        message = "起動時刻管理のデータ移行プログラムをはじめて使用します。" & vbCrLf _
        & "コピー元のコンピュータとコピー先のコンピュータ両方に" & vbCrLf _
        & "このプログラムのあるフォルダをコピーして、" & vbCrLf _
        & "両方のコンピュータをUSBメモリを介して操作しながら" & vbCrLf _
        & "コピー操作を行います。" & vbCrLf _
        & "Windows名やアカウント名の違いは自動補完するので" & vbCrLf _
        & "メッセージに従って順番に操作して下さい。" & vbCrLf _
        & "時間がかかりますが、" & vbCrLf _
        & "途中でやめないで必ずコピーが完了するまで実行して下さい。" & vbCrLf _
        & vbCrLf _
        & "データ移行プログラムを間違って起動してしまったのなら" & vbCrLf _
        & "「いいえ」ボタンをクリックして終了して下さい" & vbCrLf _
        & vbCrLf _
        & "　続行しますか　?　　"


        ' The prompt appears only for a new setup on the first call in the process. Answering No
        ' sets _isAborted, so the closing handler ends without a backup.
        If isNewSetup = True Then

            If isFirstRun = True Then

                If MsgBox(message, MsgBoxStyle.YesNo) = MsgBoxResult.No Then

                    _deleteRequested = True
                    _dataKept = True
                    ClearMovedData()

                    _isAborted = True

                    ExitApplication()

                End If

            End If

        End If

        ' Refresh repaints the labels at once with the fitted font and new text.
        SourceInfoLabel.Refresh()
        DestinationInfoLabel.Refresh()
        UsageInfoLabel.Refresh()

    End Sub

    ''' <summary>
    ''' Close raises FormClosing, which acts on _isAborted and ClearWorkFolderOnClose; End then stops the
    ''' process even if Close did not.
    ''' </summary>
    Public Sub ExitApplication()

        ' ClearFolder runs before Close, so the folder is cleared whatever the closing handler
        ' then decides.
        ClearFolder()
        Close()

        End

    End Sub



    ''' <summary>
    ''' Copies the settings file from RecordInfoFolder into StagingFolder, and does nothing when the
    ''' source file is absent.
    ''' </summary>
    Private Sub CopyDataFile()
        Dim sourcePath, destPath As String

        destPath = AppState.StagingFolder & "\" & _settingsFileName
        sourcePath = AppState.RecordInfoFolder & "\" & _settingsFileName

        If System.IO.File.Exists(sourcePath) = False Then
            Exit Sub
        End If

        FileCopy(sourcePath, destPath)

    End Sub


    ''' <summary>
    ''' Copies the settings file from AppRootFolder into RecordInfoFolder, creating that folder if
    ''' needed, with its first line replaced by _settingsHeaderText. It does nothing when the source
    ''' file is absent. Both streams are closed in Finally, even when an exception occurs.
    ''' </summary>
    Private Sub CopyDataFileWithHeader()

        Dim sourcePath, destPath As String

        sourcePath = AppState.AppRootFolder & "\" & _settingsFileName

        If System.IO.Directory.Exists(AppState.RecordInfoFolder) = False Then
            System.IO.Directory.CreateDirectory(AppState.RecordInfoFolder)
        End If

        destPath = AppState.RecordInfoFolder & "\" & _settingsFileName

        If System.IO.File.Exists(sourcePath) = False Then
            Exit Sub
        End If

        Dim line As String = ""
        Dim reader As System.IO.StreamReader = Nothing
        Dim writer As System.IO.StreamWriter = Nothing
        Try
        reader = My.Computer.FileSystem.OpenTextFileReader(sourcePath, Encoding.Default)
        writer = My.Computer.FileSystem.OpenTextFileWriter(destPath, False, Encoding.Default)

        ' The source's first line is read only to skip it, and the header takes its place.
        line = reader.ReadLine()

        ' //シャッフル文字を書き込み
        line = _settingsHeaderText
        writer.WriteLine(line)

        Dim lineIndex As Integer
        ' Copies at most 10001 further lines. A read or write exception ends the loop.
        For lineIndex = 0 To 10000
            Try
                line = reader.ReadLine()

                ' //データを書き込み
                writer.WriteLine(line)

            Catch ext As Exception
                lineIndex = 1000000
                Exit For
            End Try

            ' The "end" line is written before this check. Setting lineIndex past 10000 makes the
            ' For loop stop at its next step.
            If line = "end" Then
                lineIndex = 10000000
            End If

        Next


        Finally
            If reader IsNot Nothing Then reader.Close()
            If writer IsNot Nothing Then writer.Close()
        End Try


    End Sub
    ''' <summary>
    ''' These list wrappers pass each load or save straight to AppState.Instance.
    ''' </summary>
    Private Sub LoadExeList()
        AppState.Instance.LoadExeList()
    End Sub

    Private Sub LoadNormalList()
        AppState.Instance.LoadNormalList()
    End Sub
    ''' <summary>
    ''' Each FileItems entry whose file name matches the old help name, in any letter case, is
    ''' pointed to the new help name in the same folder. Its display name and IsActive then follow
    ''' the new path, and entries with an empty file name are skipped.
    ''' </summary>
    Private Sub FixHelpFilePaths()

        Dim changed As Boolean

        changed = False

        Dim index As Integer

        For index = 0 To AppState.FileItems.Length - 1
            Dim fileName, filePath As String

            filePath = AppState.FileItems(index).FileName

            If filePath = "" Then Continue For

            fileName = Path.GetFileName(filePath)

            If fileName.ToLower() = "起動時間管理.chm" Then

                filePath = Path.GetDirectoryName(filePath) & "\" & "起動時刻管理ヘルプ.chm"

                AppState.FileItems(index).FileName = filePath
                AppState.FileItems(index).DisplayName = Path.GetFileNameWithoutExtension(filePath)
                AppState.FileItems(index).IsActive = File.Exists(filePath)

                changed = True

            End If

        Next

        ' The normal list is saved only when at least one entry was changed.
        If changed Then
            SaveNormalList()
        End If

    End Sub

    Private Sub LoadSwitchList()
        AppState.Instance.LoadSwitchList()
    End Sub

    Private Sub LoadRecordList()
        AppState.Instance.LoadRecordList()
    End Sub

    Private Sub SaveExeList()
        AppState.Instance.SaveExeList()
    End Sub

    Private Sub SaveNormalList()
        AppState.Instance.SaveNormalList()
    End Sub
    Private Sub SaveSwitchList()
        AppState.Instance.SaveSwitchList()
    End Sub
    Private Sub SaveRecordList()
        AppState.Instance.SaveRecordList()
    End Sub

End Class

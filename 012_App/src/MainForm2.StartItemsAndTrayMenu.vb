' Shows a stored startup-time entry in the detail panel, restores a pending or selected entry
' through one-shot check boxes, and offers readme windows for recognised tools, a script-creation
' dialog and icons for paths. It also sends unused files from three working folders to the recycle
' bin and switches the CPU view mode of the tray gadget. State is shared through AppState and
' SharedState: ShowEntry writes an entry's fields into AppState counters and records it as
' PreviousEntry, and ApplyEntryIfChanged later compares against that record before moving the
' selection. Cleanup runs OnCleanupClick, then DeleteUnusedFiles once per folder, which consults
' IsFileInSaveFolders; counters reset at the start accumulate across all three folders.
Option Explicit On
Imports Microsoft

Imports System.IO.Compression

Imports System.IO
Imports System.Text
Imports System.Runtime.InteropServices
Imports System.Security.Cryptography

Imports Shell32
Imports App.Settings

Partial Public Class MainForm2
    Inherits System.Windows.Forms.Form

#Region "起動時刻項目一覧"

    ''' <summary>
    ''' Copies every part of the entry into the detail text boxes, pictures, AppState counters, mode
    ''' combo, pin check box and time. The whole body sits in a Try with an empty Catch, so a
    ''' failure such as an index outside ScheduleModeNames or ScheduleRules stops the work silently
    ''' partway, leaving earlier controls updated and PreviousEntry unchanged.
    ''' </summary>
    Private Sub ShowEntry(ByVal entry As AppState.ProgramEntry)
        Dim todayText As String
        Dim canExpand As Boolean

        Try
            Dim argumentText As String = entry.Arguments
            Dim workingFolder As String = entry.WorkingFolder
            Dim iconFilePath As String = entry.IconFilePath
            Dim category As String = entry.Category

            FirstDetailTextBox.Text = argumentText
            SecondDetailTextBox.Text = workingFolder
            ThirdDetailTextBox.Text = iconFilePath
            FourthDetailTextBox.Text = category

            Try
                ' Each picture box gets its own clone; if the entry has no image, calling Clone on
                ' Nothing throws and the Catch puts a clone of NormalIcon there instead.
                PictureBox2.Image = CType(entry.IconImage.Clone, Image)
            Catch ex As Exception
                PictureBox2.Image = CType(AppState.NormalIcon.Clone, Image)
            End Try

            Try
                PictureBox1.Image = CType(entry.ThumbnailImage.Clone, Image)
            Catch ex As Exception
                PictureBox1.Image = CType(AppState.NormalIcon.Clone, Image)
            End Try

            ' The entry's Width, Height, PositionX and PositionY act as indexes: Width into
            ' MenuItems, Height into AlternateMenuItems, and PositionX and PositionY into
            ' ScheduleRules, as the range checks in ApplyEntryIfChanged show.
            AppState.ClickCount = entry.Width
            AppState.DragStartX = entry.Height

            AppState.ReadyCount = entry.PositionX
            AppState.ReadCount = entry.PositionY

            AppState.OpenCount = entry.AlphaLevel
            ' Position and RunDuration are taken from the entry only when the mode is 12; every
            ' other mode zeroes ExtraFirst and Day.
            If AppState.OpenCount = 12 Then
                ExtraFirst = entry.Position
                Day = entry.RunDuration
            Else
                ExtraFirst = 0
                Day = 0
            End If
            Dim modeName As String = AppState.ScheduleModeNames(AppState.OpenCount)

            ' The combo index is set before UpdateControlStates runs, so that call sees the new
            ' mode.
            ComboBox4.SelectedIndex = AppState.OpenCount
            UpdateControlStates()

            AppState.IsHookInstalled = entry.IsPinned
            If AppState.IsHookInstalled = False Then
                CheckBox6.Checked = False
            Else
                CheckBox6.Checked = True
            End If
            Label32.Refresh()

            ' UsageCount, Rank and SortIndex hold hour, minute and second; they are joined to
            ' today's date and parsed by CDate, for example 7, 5 and 0 give today's date followed
            ' by " 7:5:0". A value such as hour 25 makes CDate throw, which ends the method
            ' through the outer Catch.
            Dim hourValue As Integer = entry.UsageCount
            Dim minuteValue As Integer = entry.Rank
            Dim secondValue As Integer = entry.SortIndex
            todayText = Now.Year & "/" & Now.Month & "/" & Now.Day
            AppState.LastOpenedTime = CDate(todayText & " " & hourValue & ":" & minuteValue & ":" & secondValue)

            If AppState.LastOpenedTime.Year < 2000 Then
                AppState.LastOpenedTime = DateAdd(DateInterval.Year, CDbl(AppState.CachedIndex), AppState.LastOpenedTime)
            End If

            SetTime(AppState.LastOpenedTime)

            ' Setting Text raises TextChanged synchronously, so any handler that checks these two
            ' flags sees them True only while the two boxes are filled from the entry.
            _isSettingEditorText = True
            _isSettingAltText = True
            ThirdTextBox.Text = entry.IconFilePath
            FourthTextBox.Text = entry.Category
            _isSettingEditorText = False
            _isSettingAltText = False

            ' The rule chosen by PositionX goes into SecondTextBox and the one chosen by PositionY
            ' into FirstTextBox.
            Dim firstRuleTitle As String = AppState.ScheduleRules(AppState.ReadyCount).Name
            Dim secondRuleTitle As String = AppState.ScheduleRules(AppState.ReadCount).Name

            SecondTextBox.Text = firstRuleTitle
            FirstTextBox.Text = secondRuleTitle

            '次の項目名が作成済みだったら[展く]メニューを使用出来るようにする
            canExpand = True
            If argumentText <> "" Then
                If System.IO.File.Exists(argumentText) = False Then canExpand = False
            End If
            If workingFolder <> "" Then
                If System.IO.File.Exists(workingFolder) = False And System.IO.Directory.Exists(workingFolder) = False Then canExpand = False
            End If
            If argumentText = "" And workingFolder = "" And iconFilePath = "" And category = "" Then
                canExpand = False
            End If
            ExpandMenuItem.Enabled = canExpand

            ' ApplyEntryIfChanged compares later entries against this record.
            AppState.PreviousEntry = entry

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' The check box acts as a one-shot button: only the change to checked does work, and
    ''' unchecking it at the end raises CheckedChanged again, which leaves at the Checked = False
    ''' test.
    ''' </summary>
    Private Sub OnEntryAChecked(ByVal sender As Object, ByVal e As System.EventArgs) Handles SecondCheckBox2.CheckedChanged
        '直前に処理した項目を表示している時は処理を抜ける
        If AppState.AutoSaveEnabled Then Exit Sub
        If SecondCheckBox2.Checked = False Then
            Exit Sub
        End If

        ' The return value is discarded; the call is made for its side effect of moving the
        ' selection when the entry matches PreviousEntry. PendingEntry is shown afterwards
        ' whatever the result.
        If ApplyEntryIfChanged(AppState.PendingEntry, AppState.PreviousEntry, AppState.UnknownStateCode, AppState.NoSelectionIndex) = True Then
        End If

        ShowEntry(AppState.PendingEntry)
        ' Storing the code just applied means a second click with the same code passes the
        ' newIndex = oldIndex test inside ApplyEntryIfChanged.
        AppState.NoSelectionIndex = AppState.UnknownStateCode
        SecondCheckBox2.Checked = False
    End Sub

    Private Sub OnEntryBChecked(ByVal sender As Object, ByVal e As System.EventArgs) Handles FirstCheckBox2.CheckedChanged
        '直前に処理した項目を表示している時は処理を抜ける
        If AppState.AutoSaveEnabled Then Exit Sub
        If FirstCheckBox2.Checked = False Then
            Exit Sub
        End If

        ' Same sequence as OnEntryAChecked, but with SelectedEntry and ErrorStateCode.
        If ApplyEntryIfChanged(AppState.SelectedEntry, AppState.PreviousEntry, AppState.ErrorStateCode, AppState.NoSelectionIndex) = True Then
        End If

        ShowEntry(AppState.SelectedEntry)
        AppState.NoSelectionIndex = AppState.ErrorStateCode
        FirstCheckBox2.Checked = False
    End Sub

    Private Sub OnFinishChecked(ByVal sender As Object, ByVal e As System.EventArgs) Handles ThirdCheckBox2.CheckedChanged
        '直前に処理した項目を表示している時は処理を抜ける
        If AppState.AutoSaveEnabled Then Exit Sub
        If ThirdCheckBox2.Checked = False Then
            Exit Sub
        End If

        ' Unchecking comes before the log window opens, so the re-raised CheckedChanged exits
        ' early and does not open a second window.
        ThirdCheckBox2.Checked = False
        openLogWindow()

    End Sub

    ''' <summary>
    ''' 2つのProgramEntry型の項目が同じなら真を返す
    ''' </summary>
    Private Function ApplyEntryIfChanged(ByVal entry As AppState.ProgramEntry, ByVal otherEntry As AppState.ProgramEntry, ByVal newIndex As Integer, ByVal oldIndex As Integer) As Object
        '同一ならTrue

        Dim isOutOfRange As Boolean = False
        ' Ten numeric fields and the two codes are compared; any difference makes isSame False.
        ' Text and image fields are not compared. The Object result holds a boxed Boolean.
        Dim isSame As Boolean = True

        If entry.Width <> otherEntry.Width Then isSame = False
        If entry.Height <> otherEntry.Height Then isSame = False
        If entry.PositionX <> otherEntry.PositionX Then isSame = False
        If entry.PositionY <> otherEntry.PositionY Then isSame = False
        If entry.AlphaLevel <> otherEntry.AlphaLevel Then isSame = False

        If entry.Position <> otherEntry.Position Then isSame = False
        If entry.RunDuration <> otherEntry.RunDuration Then isSame = False
        If entry.UsageCount <> otherEntry.UsageCount Then isSame = False
        If entry.Rank <> otherEntry.Rank Then isSame = False
        If entry.SortIndex <> otherEntry.SortIndex Then isSame = False

        If newIndex <> oldIndex Then isSame = False

        ' An out-of-range selection stops the function before it changes anything. For example,
        ' with five SelectedEntries, a newIndex of 5 is rejected, while a negative newIndex passes
        ' these checks and reaches the Else branch below.
        If AppState.SelectedRow > CType(AppState.SelectedEntries.Length - 1, Integer) Then isOutOfRange = True
        If newIndex > CType(AppState.SelectedEntries.Length - 1, Integer) Then isOutOfRange = True
        If isSame = True Then
            ' Upper bounds of the four indexes stored in the target entry are checked here because
            ' they are used below to index ScheduleRules and the menu lists.
            If newIndex >= 0 And newIndex <= CType(AppState.SelectedEntries.Length - 1, Integer) Then
                Dim menuIndex As Integer = AppState.SelectedEntries(newIndex).Width
                Dim alternateIndex As Integer = AppState.SelectedEntries(newIndex).Height
                Dim firstRuleIndex As Integer = AppState.SelectedEntries(newIndex).PositionX
                Dim secondRuleIndex As Integer = AppState.SelectedEntries(newIndex).PositionY
                If menuIndex > CType(AppState.MenuItems.Length - 1, Integer) Then isOutOfRange = True
                If alternateIndex > CType(AppState.AlternateMenuItems.Length - 1, Integer) Then isOutOfRange = True
                If firstRuleIndex > CType(AppState.ScheduleRules.Length - 1, Integer) Then isOutOfRange = True
                If secondRuleIndex > CType(AppState.ScheduleRules.Length - 1, Integer) Then isOutOfRange = True
            End If
        End If

        ' An out-of-range case returns False even when the entries match, so no state is touched.
        If isOutOfRange = True Then Return False
        ' The selection moves only when both entries and both codes match; a mismatch returns
        ' False with no side effects.
        If isSame = True Then
            If newIndex >= 0 Then
                AppState.SelectedRow = newIndex

                AppState.ClickCount = AppState.SelectedEntries(AppState.SelectedRow).Width
                AppState.DragStartX = AppState.SelectedEntries(AppState.SelectedRow).Height
                AppState.ReadyCount = AppState.SelectedEntries(AppState.SelectedRow).PositionX
                AppState.ReadCount = AppState.SelectedEntries(AppState.SelectedRow).PositionY
            Else
                '項目が代入された時にこの関数を呼び出すため通常参照されない
                AppState.SelectedRow = 0
                AppState.ClickCount = 0
                AppState.DragStartX = 0
                AppState.ReadyCount = 0
                AppState.ReadCount = 0

                For entryIndex As Integer = 0 To CType(AppState.SelectedEntries.Length - 1, Integer)
                    With AppState.SelectedEntries(entryIndex)
                        If .Width = 0 AndAlso .Height = 0 AndAlso .IconFilePath = "" AndAlso .Category = "" Then
                            AppState.SelectedRow = entryIndex
                            entryIndex = 10000
                        End If
                    End With
                Next
            End If

            Dim firstOption As String = AppState.ScheduleRules(AppState.ReadyCount).Name
            Dim secondOption As String = AppState.ScheduleRules(AppState.ReadCount).Name

            ' The two animations run before ScrollToOption, which follows them.
            AnimateToPosition()
            AnimateScrollOffset()

            ' If the first rule name is empty, the view scrolls to the second name with False. If
            ' only the second is empty, it scrolls to the first with True. When both names are
            ' set, ScrollToOption is not called.
            If firstOption = "" Then
                If secondOption = "" Then
                    ScrollToOption(secondOption, False)
                Else
                    ScrollToOption(secondOption, False)
                End If
            Else
                If secondOption = "" Then
                    ScrollToOption(firstOption, True)
                End If
            End If

            SelectEntry(AppState.SelectedRow)
        End If

        ' True is returned only after the selection has been moved.
        Return isSame
    End Function


    ''' <summary>
    ''' ClickCount must be a valid MenuItems index, since it is used here without a range check. The
    ''' title of that item picks a readme file name; an unrecognised title hides FifthMenuItem and
    ''' leaves _readmePath empty.
    ''' </summary>
    Private Sub UpdateReadmeVisibility()
        Dim menuFilePath As String
        menuFilePath = AppState.MenuItems(AppState.ClickCount).Title

        _readmePath = ""
        Select Case menuFilePath
            Case AppState.SemiTransparentViewerExeName
                _readmePath = "＿半透明Viewer_説明書.txt"
            Case AppState.GridPaperExeName
                _readmePath = "＿方眼紙_説明書.txt"
            Case AppState.ShortVideoExeName
                _readmePath = "＿短時動画_説明書.txt"
            Case AppState.ShortMusicExeName
                _readmePath = "＿短時音楽_説明書.txt"
            Case AppState.ShortTimerExeName
                _readmePath = "＿短時間タイマ-_説明書.txt"
            Case AppState.SimpleTimerExeName
                _readmePath = "＿簡易タイマー_説明書.txt"
            Case AppState.TracingPaperExeName
                _readmePath = "＿透け紙チェンジャー説明書.txt"
            Case AppState.FileInfoExeName
                _readmePath = "＿詳情報表示_説明書.txt"
            Case AppState.HibernateExeName
                _readmePath = "＿休止_説明書.txt"

            Case Else
                FifthMenuItem.Visible = False
                Exit Sub
        End Select
        ' For example, SimpleTimerExeName gives StartupPath\説明書\＿簡易タイマー_説明書.txt.
        _readmePath = Application.StartupPath & "\説明書\" & _readmePath

        ' OpenReadmeWindow sets _isReadOnly when it opens a help window, and while the flag is
        ' True the item stays hidden even if the file exists.
        If _isReadOnly = True Then
            FifthMenuItem.Visible = False
        Else
            If System.IO.File.Exists(_readmePath) = True Then
                FifthMenuItem.Visible = True
            Else
                FifthMenuItem.Visible = False
            End If
        End If

        FifthMenuItem.Enabled = True
    End Sub

    Private Sub OpenReadmeWindow(ByVal sender As Object, ByVal e As System.EventArgs) Handles FifthMenuItem.Click
        ' The file is checked again at click time; if it is gone, status 1 is shown instead of a
        ' window.
        If System.IO.File.Exists(_readmePath) = False Then
            ShowStatus(1)
            Exit Sub
        End If

        Dim readmeTitle As String = System.IO.Path.GetFileNameWithoutExtension(_readmePath)

        ' A second click while a help window is open exits here, because the flag is set before
        ' the first window is built.
        If _isReadOnly = True Then Exit Sub
        Dim helpForm As ExplanationForm = New ExplanationForm

        With helpForm
            _isReadOnly = True

            ' Encoding.Default reads the file with the system's default code page.
            .DescriptionBox.Text = System.IO.File.ReadAllText(_readmePath, System.Text.Encoding.Default)

            ShowDetailsCheckBox.Checked = False
            Me.Refresh()

            ' The width adds the tab control's left margin on both sides, for example Left 8 and
            ' Width 400 give 416. The height is twice the tab's Top, plus the bottom of the menu
            ' strip, plus 32.
            Dim widthMargin As Integer = MainTabControl.Left * 2
            Dim formHeight As Integer = MainTabControl.Top * 2 + TopMenuStrip.Top + TopMenuStrip.Height + 32

            .Size = New Size(MainTabControl.Width + widthMargin, formHeight)
            .Location = Me.Location
            ' The description box loses the toggle button's height so the button does not overlap
            ' the text.
            .DescriptionBox.Size = New Drawing.Size(.DescriptionBox.ClientSize.Width, .DescriptionBox.ClientSize.Height - .SizeToggleButton.Height)
            ' The font size is 12 × ScaleFactor × _fontScale, for example 12 × 1.25 × 1 = 15.
            .DescriptionBox.Font = New Font(InputTextBox.Font.Name, 12 * ScaleFactor * _fontScale)

            .Show()
            .Text = readmeTitle

            ' Tries Minimum, Minimum + 1, up to Minimum + 20, stopping at the first value the
            ' track bar accepts; a value outside its range throws and the next one is tried.
            For i As Integer = 0 To 20
                Try
                    .FontSizeTrackBar.Value = .FontSizeTrackBar.Minimum + i
                Catch ex As Exception
                    Continue For
                End Try
                Exit For
            Next

            ' The font is set again after the track bar moves, so the box ends at the scaled size
            ' whatever the track bar's change did.
            .DescriptionBox.Font = New Font(InputTextBox.Font.Name, 12 * ScaleFactor * _fontScale)
            .DescriptionBox.WordWrap = False

            HelpFormInstance = helpForm
        End With
    End Sub

#End Region

#Region "右クリックメニュー操作"

    Private Sub OnRegisterClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles RegisterMenuItem.Click
        ShowRegistrationDialog()
    End Sub
    ''' <summary>
    ''' Hides the main window and this form, runs the script creator modally, then offers to
    ''' register the saved script, shows the windows again and, if a script is registered or already
    ''' listed, resets the indexes and scrolls.
    ''' </summary>
    Public Sub ShowRegistrationDialog()
        Dim matchIndex As Int32
        Dim registered As Boolean
        Dim scriptDialog As ScriptCreatorForm = New ScriptCreatorForm


        AppHost.MainWindowHost.MainForm.Hide()

        HiddenForLaunch = True

        Me.Hide()

        ' IsBusy stays True from before the dialog until the last line of the method.
        IsBusy = True
        scriptDialog.ShowDialog()
        IsBusy = True

        registered = False
        matchIndex = 0

        '登録項目が作成された時に起動時刻登録項目に登録する
        If SharedState3.SavedScriptPath <> "" Then
            Dim scriptFolder As String = System.IO.Path.GetDirectoryName(SharedState3.SavedScriptPath)
            Dim isListed As Boolean

            ' The new script is handled only if it exists and its folder is exactly
            ' StartupPath\ScriptFiles. The folder name is compared with case.
            ' Either separator matches (Mono's GetDirectoryName gives "/" where the saved path has "\").
            If System.IO.File.Exists(SharedState3.SavedScriptPath) AndAlso scriptFolder.Replace("\", "/") = (Application.StartupPath & "\ScriptFiles").Replace("\", "/") Then
                isListed = False
                ' The saved path is compared, ignoring case, with every AlternateMenuItems title
                ' that exists on disk; there is no early exit, so the last match sets matchIndex.
                ' Separators are not normalised here.
                For itemIndex As Int32 = 0 To CType(AppState.AlternateMenuItems.Length - 1, Int32)
                    Dim itemPath As String

                    itemPath = AppState.AlternateMenuItems(itemIndex).Title
                    If System.IO.File.Exists(itemPath) = True Then
                        itemPath = itemPath.ToLower
                        If SharedState3.SavedScriptPath.ToLower = itemPath Then
                            isListed = True
                            matchIndex = itemIndex
                        End If
                    End If
                Next
                If isListed = False Then
                    Dim fileName As String
                    Dim message As String
                    Dim answer As MsgBoxResult

                    fileName = Path.GetFileName(SharedState3.SavedScriptPath)

                    message = "「" & fileName & "」をファイル一覧に登録しますか"
                    answer = AppState.ShowMessage(message, MsgBoxStyle.YesNo)
                    If answer = MsgBoxResult.Yes Then
                        '時間項目一覧の「ファイル送り」ページにタブを移す 05/05/22
                        MainTabControl.SelectedTab = TabPage1
                        RegisterItem(SharedState3.SavedScriptPath)
                        message = "「" & fileName & "」をファイル一覧に登録しました" & _
                                "次は時間を設定してから「新規登録/書換登録」ボタンを押して" & _
                                "時刻項目の登録を完了して下さい"
                        registered = True
                        AppState.ShowInfoMessage(message)
                    End If
                End If

                ' For a script already listed, DragStartX, the AlternateMenuItems index, points at
                ' the matching item.
                If isListed = True Then
                    registered = True
                    '作成された事を記録
                    AppState.DragStartX = matchIndex
                End If
            End If
        End If

        '起動時刻登録項目作成のために再表示
        If AppState.IsSilent = True Then
            AppHost.MainWindowHost.MainForm.ShowInTaskbar = True
            AppHost.MainWindowHost.MainForm.Show()
        Else
            AppHost.MainWindowHost.MainForm.ShowInTaskbar = False
        End If

        HiddenForLaunch = False

        Me.Show()

        ' After a registration, ClickCount and ReadyCount go to 0 and ReadCount to 1; DragStartX
        ' keeps whatever was set above.
        If registered = True Then
            AppState.ClickCount = 0
            AppState.ReadyCount = 0
            AppState.ReadCount = 1

            AnimateToPosition()
            AnimateScrollOffset()

            ScrollToOption("", False)
        End If

        IsBusy = False
    End Sub
#End Region

    ''' <summary>
    ''' Returns an empty path or an unknown or missing path as a clone of NormalIcon, a folder (with
    ''' or without a dot in its name) as a clone of the folder image, and an existing file as its
    ''' associated icon. Clones keep the shared images from being handed out.
    ''' </summary>
    Public Function GetPathIcon(ByVal targetPath As String) As Bitmap
        Dim extension As String
        Dim iconImage As Bitmap

        If targetPath = "" Then
            Return CType(AppState.NormalIcon.Clone, Bitmap)
        End If

        extension = System.IO.Path.GetExtension(targetPath)
        '拡張子が省略されている
        If extension = "" Then
            If System.IO.Directory.Exists(targetPath) = True Then
                Return CType(Media.Assets.FolderImage.Clone, Bitmap)
            Else
                Return CType(AppState.NormalIcon.Clone, Bitmap)
            End If
        Else
            'フォルダのアイコン
            If System.IO.Directory.Exists(targetPath) = True Then
                Return CType(Media.Assets.FolderImage.Clone, Bitmap)
            End If
            If System.IO.File.Exists(targetPath) = True Then
                ' ToBitmap makes a separate bitmap, so the Icon can be disposed as the Using block
                ' ends.
                Using associatedIcon As System.Drawing.Icon = System.Drawing.Icon.ExtractAssociatedIcon(targetPath)
                    iconImage = associatedIcon.ToBitmap
                End Using
                ' Only .bat icons go through InitPlainMatrix and CopyBitmap, and that result is
                ' cloned once more before it is returned.
                If extension.ToLower = ".bat" Then
                    InitPlainMatrix()

                    Return CType(CopyBitmap(iconImage).Clone, Bitmap)
                Else
                    Return iconImage
                End If
            Else
                Return CType(AppState.NormalIcon.Clone, Bitmap)
            End If
        End If
    End Function

    Private Sub OnRefreshClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles RefreshMenuItem.Click
        AppState.TimerInstance.ReloadIcons()
    End Sub

    Private Sub OnCleanupClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles CleanupMenuItem.Click
        Dim answer As MsgBoxResult

        answer = AppState.ShowMessage("起動時刻管理フォルダ内の未使用未登録ファイルをフォルダ内から削除してゴミ箱に送りますか", MsgBoxStyle.YesNo)
        ' Only No cancels; Yes goes on to all three folders.
        If answer = MsgBoxResult.No Then Exit Sub

        ' Both counters add up over the three DeleteUnusedFiles calls, and the report below uses
        ' the totals.
        _deletedCount = 0
        _failedCount = 0

        Dim folderPath As String

        ' Each folder must exist, because DeleteUnusedFiles calls Directory.GetFiles on it with no
        ' guard.
        folderPath = Application.StartupPath & "\CopyFiles"
        DeleteUnusedFiles(folderPath)

        folderPath = Application.StartupPath & "\なんでもFile保存フォルダ"
        DeleteUnusedFiles(folderPath)

        folderPath = Application.StartupPath & "\ScriptFiles"
        DeleteUnusedFiles(folderPath)

        ' Failures are reported with the total deleted; otherwise the message says either that
        ' nothing could be deleted or how many files were.
        If _failedCount > 0 Then
            AppState.ShowInfoMessage(_failedCount & "個のファイルの削除に失敗しました" & vbNewLine & _
                    "総数 " & _deletedCount & "個のファイルをゴミ箱へ送ってフォルダ内から削除しました")
        Else
            If _deletedCount = 0 Then
                AppState.ShowInfoMessage("削除できるファイルはありませんでした")
            Else
                AppState.ShowInfoMessage("総数 " & _deletedCount & "個のファイルをゴミ箱へ送ってフォルダ内から削除しました")
            End If
        End If

    End Sub
    ''' <summary>
    ''' Makes two passes over every file under the folder. Pass 1 marks files to keep as "消さない",
    ''' marks files listed in a save folder as "消すか", and leaves every other file unmarked for
    ''' deletion. Between the passes the user may choose to include the "消すか" files. Pass 2 sends
    ''' the chosen files to the recycle bin.
    ''' </summary>
    Private Sub DeleteUnusedFiles(ByVal targetFolder As String)
        'targetFolder ファイルを消すフォルダ
        Dim usedFolder As String
        Dim inUseCount As Integer
        Dim deleteSaved As Boolean
        Dim savedCount As Integer
        Dim fileStates As String()
        Dim isScriptFolder As Boolean

        ' AllDirectories means files in subfolders are included too.
        Dim files() As String = System.IO.Directory.GetFiles(targetFolder, "*.*", System.IO.SearchOption.AllDirectories)
        usedFolder = Application.StartupPath & "\使用Files"
        isScriptFolder = False
        ' The comparison is exact; only StartupPath\ScriptFiles gets the rule that a file with the
        ' same name in 使用Files is kept.
        If targetFolder = Application.StartupPath & "\ScriptFiles" Then isScriptFolder = True

        inUseCount = 0
        savedCount = 0
        deleteSaved = False
        ' The array has files.Length + 1 elements, all Nothing at first; VB's string = treats
        ' Nothing as equal to "", which is how an unmarked file is recognised in pass 2 and before
        ' the question.
        ReDim fileStates(files.Length)
        For pass As Integer = 1 To 2
            Dim fileIndex As Integer

            For fileIndex = 0 To CType(files.Length - 1, Integer)
                Dim isInUse As Boolean = False
                Dim filePath As String = files(fileIndex)
                Dim isRegistered As Boolean = False

                If pass = 1 Then '消して良いファイルと消して良く無いファイルを見分ける
                    '使用されている項目は消せない
                    ' Either separator matches (under Mono GetFiles keeps the "\" of the folder it was given, and a
                    ' list's path may be written with "/").
                    For listIndex As Integer = 0 To CType(AppState.AlternateMenuItems.Length - 1, Integer)
                        ' A file is in use if its path matches an AlternateMenuItems title,
                        ' ignoring case and separator; setting listIndex to 100000 ends the search
                        ' at the first match.
                        Dim itemPath As String = AppState.AlternateMenuItems(listIndex).Title
                        If itemPath <> "" Then
                            If filePath.ToLower.Replace("\", "/") = itemPath.ToLower.Replace("\", "/") Then
                                isRegistered = True
                                listIndex = 100000
                            End If
                        End If
                    Next

                    If filePath <> "" Then
                        Dim isExecutable As Boolean = False
                        Try
                            ' GetExtension can throw on a path with invalid characters; such a
                            ' file is treated as not executable.
                            If System.IO.Path.GetExtension(filePath).ToLower = ".exe" Then
                                isExecutable = True
                            End If
                        Catch ex As Exception
                        End Try
                        ' Only .exe files are also checked against the MenuItems titles.
                        If isExecutable = True Then
                            '実行ファイルの項目が使用されている
                            For listIndex As Integer = 0 To CType(AppState.MenuItems.Length - 1, Integer)
                                Dim itemPath As String = AppState.MenuItems(listIndex).Title
                                If itemPath <> "" Then
                                    If filePath.ToLower.Replace("\", "/") = itemPath.ToLower.Replace("\", "/") Then
                                        isRegistered = True
                                        listIndex = 100000
                                    End If
                                End If
                            Next
                        End If
                    End If
                    ' A file that matches no list is marked "消すか" only when a save-folder list
                    ' names it; otherwise it stays unmarked and will be deleted.
                    If isRegistered = True Then
                        fileStates(fileIndex) = "消さない"
                        isInUse = True
                    Else
                        If isScriptFolder = False Then
                            '予備保存にも登録されていない
                            If IsFileInSaveFolders(filePath) = True Then
                                fileStates(fileIndex) = "消すか"
                                savedCount += 1
                            End If
                        Else
                            Dim usedPath As String
                            usedPath = usedFolder & "\" & System.IO.Path.GetFileName(filePath)
                            If System.IO.File.Exists(usedPath) = True Then
                                fileStates(fileIndex) = "消さない"
                                isInUse = True
                            Else
                                If IsFileInSaveFolders(filePath) = True Then
                                    fileStates(fileIndex) = "消すか"
                                    savedCount += 1
                                End If
                            End If
                        End If
                    End If

                    If isInUse = True Then
                        '使用している項目が消せない個数
                        inUseCount += 1
                    End If
                ElseIf pass = 2 Then
                    ' Kept files are always skipped, and "消すか" files are skipped unless the user
                    ' agreed.
                    If fileStates(fileIndex) = "消さない" Then Continue For
                    If deleteSaved = False Then
                        If fileStates(fileIndex) = "消すか" Then Continue For
                    End If

                    ' A failed delete is retried after a 100 ms pause; after the sixth failed
                    ' attempt the file counts as failed, so one stuck file costs about 600 ms.
                    Dim retryCount As Integer = 0
                    Do
                        Try
                            FileIO.FileSystem.DeleteFile(filePath, FileIO.UIOption.OnlyErrorDialogs, FileIO.RecycleOption.SendToRecycleBin) ' FileIO.FileSystem, to which My.Computer.FileSystem hands this on: Mono's My.Computer.FileSystem.DeleteFile of three arguments deletes a folder of that name
                            _deletedCount += 1
                            Exit Do
                        Catch ex As Exception
                            retryCount += 1
                            Threading.Thread.Sleep(100)
                            If retryCount <= 5 Then
                                Continue Do
                            End If
                            _failedCount += 1
                            Exit Do
                        End Try
                    Loop
                End If
            Next

            If pass = 1 Then

                ' The question is asked once per folder, and only when at least one file is marked
                ' "消すか". unmarkedCount counts unmarked files still on disk, which are deleted
                ' whatever the answer; for example, 3 unmarked and 2 listed files become 5
                ' deletions on Yes.
                If savedCount >= 1 Then
                    Dim unmarkedCount As Integer = 0

                    For fileIndex = 0 To CType(files.Length - 1, Integer)
                        If fileStates(fileIndex) = "" Then
                            If System.IO.File.Exists(files(fileIndex)) = True Then
                                unmarkedCount += 1
                            End If
                        End If
                    Next

                    Dim folderName As String = System.IO.Path.GetFileName(targetFolder)
                    Dim answer As MsgBoxResult

                    answer = AppState.ShowMessage("「" & folderName & "」内の削除対象ファイル " & unmarkedCount & "個の他に予備保存フォルダに登録されているファイルが " & savedCount & _
                                                "個ありますが、一緒に削除しますか", MsgBoxStyle.YesNo)

                    If answer = MsgBoxResult.Yes Then
                        deleteSaved = True
                    End If
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Looks in each direct subfolder of BasePath for 保存NormalFile.dat, reads it as UTF-16 line by
    ''' line and reports True on the first line equal to the path, ignoring case. Separators are not
    ''' normalised here, unlike in DeleteUnusedFiles.
    ''' </summary>
    Private Function IsFileInSaveFolders(ByVal targetPath As String) As Boolean
        Dim found As Boolean
        Dim folderIndex As Integer
        Dim folders() As String

        If System.IO.Directory.Exists(BasePath) = False Then
            Return False
        End If

        folders = System.IO.Directory.GetDirectories(BasePath)
        If folders.Length = 0 Then
            Return False
        End If

        found = False
        For folderIndex = 0 To folders.Length - 1
            Dim folderPath As String

            folderPath = folders(folderIndex)
            Dim listFile As String = folderPath & "\保存NormalFile.dat"
            If System.IO.File.Exists(listFile) = True Then
                Dim reader As System.IO.StreamReader = AppHost.DisplayHelper.FileSystem.OpenTextFileReader(listFile, Encoding.Unicode)
                Dim lineIndex As Integer
                For lineIndex = 0 To 10000

                    Dim line As String
                    Try
                        line = reader.ReadLine
                        ' An empty line or the end of the file (ReadLine returns Nothing, which
                        ' equals "") stops reading this file; at most 10001 lines are read per
                        ' file.
                        If line = "" Then
                            lineIndex = 10000
                            Continue For
                        End If
                        If line.ToLower <> targetPath.ToLower Then Continue For
                        found = True
                        lineIndex = 10000
                        ' Exit For leaves only the line loop, so the reader is still closed below,
                        ' and setting folderIndex to 100000 then ends the folder loop.
                        folderIndex = 100000
                        Exit For
                    Catch ex As Exception
                        lineIndex = 10000
                    End Try
                Next
                reader.Close()
            End If
        Next

        Return found
    End Function

    ''' <summary>
    ''' Selects the combo index that matches the stored mode: TileColumns 0 and 1 give indexes 0 and
    ''' 1, and TileColumns 4 gives indexes 2 to 5 for StartupIndex 2, 0, 1 and 3. Any other value
    ''' leaves the selection unchanged.
    ''' </summary>
    Private Sub SyncViewModeSelection()
        Select Case SharedState.TileColumns
            Case 0
                FirstComboBox.SelectedIndex = 0
            Case 1
                FirstComboBox.SelectedIndex = 1
            Case 4
                Select Case SharedState.StartupIndex
                    Case 2
                        FirstComboBox.SelectedIndex = 2
                    Case 0
                        FirstComboBox.SelectedIndex = 3
                    Case 1
                        FirstComboBox.SelectedIndex = 4
                    Case 3
                        FirstComboBox.SelectedIndex = 5
                End Select

        End Select
    End Sub

    Private Sub OnTrayMouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles FirstComboBox.MouseDown
        ' OnViewModeChanged clears both flags when a selection is made.
        IsMouseHeld = True
        AppState.IsMinimized = True
    End Sub
    Private Sub OnTrayMouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles FirstComboBox.MouseUp

    End Sub

    Private Sub OnViewModeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles FirstComboBox.SelectedIndexChanged
        If AppState.AutoSaveEnabled Then Exit Sub

        Dim selectedText As String

        ' The selected item must not be Nothing, or ToString throws.
        selectedText = FirstComboBox.SelectedItem.ToString()
        IsMouseHeld = False

        AppState.IsMinimized = False
        ' Each usage-graph item records its StartupIndex (2, 0, 1 or 3) first. If the monitor is
        ' locked, the combo goes back to "CPUグラフ", which raises SelectedIndexChanged again and
        ' runs this handler for that item before the outer call continues, while StartupIndex
        ' keeps the value just set. If it is not locked, the three mode flags are cleared and the
        ' usage graph is shown with TileColumns 4.
        Select Case selectedText
            Case "CPUグラフ"
                SharedState.TileColumns = 0
                AppState.CpuMonitorInstance.ShowCpuGraph()
                AppState.CpuGadgetInstance.SetImage(AppState.ToolbarBitmap)
            Case "CPUバー"
                SharedState.TileColumns = 1
                AppState.CpuMonitorInstance.ShowCpuBar()
                AppState.CpuGadgetInstance.SetImage(SharedState.SmallPanelBitmap)
            Case "使用率グラフ"
                SharedState.StartupIndex = 2
                If AppState.CpuMonitorInstance.IsLocked = True Then
                    FirstComboBox.SelectedItem = "CPUグラフ"
                    SharedState.TileColumns = 0
                    AppState.CpuMonitorInstance.ShowCpuGraph()
                    AppState.CpuGadgetInstance.SetImage(AppState.ToolbarBitmap)
                Else
                    If AppState.CpuMonitorInstance.ModeFlag1 = True Then
                        AppState.CpuMonitorInstance.ModeFlag1 = False
                    End If
                    If AppState.CpuMonitorInstance.ModeFlag2 = True Then
                        AppState.CpuMonitorInstance.ModeFlag2 = False
                    End If
                    If AppState.CpuMonitorInstance.ModeFlag3 = True Then
                        AppState.CpuMonitorInstance.ModeFlag3 = False
                    End If

                    SharedState.TileColumns = 4
                    AppState.CpuMonitorInstance.ShowUsageGraph()
                End If
            Case "使用率グラフ大"
                SharedState.StartupIndex = 0
                If AppState.CpuMonitorInstance.IsLocked = True Then
                    FirstComboBox.SelectedItem = "CPUグラフ"
                    SharedState.TileColumns = 0
                    AppState.CpuMonitorInstance.ShowCpuGraph()
                    AppState.CpuGadgetInstance.SetImage(AppState.ToolbarBitmap)
                Else
                    If AppState.CpuMonitorInstance.ModeFlag1 = True Then
                        AppState.CpuMonitorInstance.ModeFlag1 = False
                    End If
                    If AppState.CpuMonitorInstance.ModeFlag2 = True Then
                        AppState.CpuMonitorInstance.ModeFlag2 = False
                    End If
                    If AppState.CpuMonitorInstance.ModeFlag3 = True Then
                        AppState.CpuMonitorInstance.ModeFlag3 = False
                    End If

                    SharedState.TileColumns = 4
                    AppState.CpuMonitorInstance.ShowUsageGraph()
                End If
            Case "使用率グラフ長"
                SharedState.StartupIndex = 1
                If AppState.CpuMonitorInstance.IsLocked = True Then
                    FirstComboBox.SelectedItem = "CPUグラフ"
                    SharedState.TileColumns = 0
                    AppState.CpuMonitorInstance.ShowCpuGraph()
                    AppState.CpuGadgetInstance.SetImage(AppState.ToolbarBitmap)
                Else
                    If AppState.CpuMonitorInstance.ModeFlag1 = True Then
                        AppState.CpuMonitorInstance.ModeFlag1 = False
                    End If
                    If AppState.CpuMonitorInstance.ModeFlag2 = True Then
                        AppState.CpuMonitorInstance.ModeFlag2 = False
                    End If
                    If AppState.CpuMonitorInstance.ModeFlag3 = True Then
                        AppState.CpuMonitorInstance.ModeFlag3 = False
                    End If

                    SharedState.TileColumns = 4
                    AppState.CpuMonitorInstance.ShowUsageGraph()
                End If
            Case "使用率グラフ詳"
                SharedState.StartupIndex = 3
                If AppState.CpuMonitorInstance.IsLocked = True Then
                    FirstComboBox.SelectedItem = "CPUグラフ"
                    SharedState.TileColumns = 0
                    AppState.CpuMonitorInstance.ShowCpuGraph()
                    AppState.CpuGadgetInstance.SetImage(AppState.ToolbarBitmap)
                Else
                    If AppState.CpuMonitorInstance.ModeFlag1 = True Then
                        AppState.CpuMonitorInstance.ModeFlag1 = False
                    End If
                    If AppState.CpuMonitorInstance.ModeFlag2 = True Then
                        AppState.CpuMonitorInstance.ModeFlag2 = False
                    End If
                    If AppState.CpuMonitorInstance.ModeFlag3 = True Then
                        AppState.CpuMonitorInstance.ModeFlag3 = False
                    End If

                    SharedState.TileColumns = 4
                    AppState.CpuMonitorInstance.ShowUsageGraph()
                End If
        End Select


        ' Status 0 is shown only when not idle.
        If _isIdle <> True Then
            ShowStatus(0)
        End If

        ' These steps run after every selection, including text that matches no case.
        AppState.IsTooltipShown = True
        AppState.CpuGadgetInstance.TopMost = True
        AppState.CpuGadgetInstance.Refresh()
        AppState.CpuMonitorInstance.NeedsRedraw = True

    End Sub

    Private Sub SetAllExpiryDates()

        Dim expiryDate As Date

        ' One date, a year from now, is computed once and given to every entry, so all of them
        ' share the same expiry.
        expiryDate = DateAdd(DateInterval.Year, 1, Now)
        Dim entryIndex As Int32 = 0
        For entryIndex = 0 To CType(AppState.SelectedEntries.Length - 1, Integer)
            AppState.SelectedEntries(entryIndex).ExpiresAt = expiryDate
        Next

    End Sub

    ''' <summary>
    ''' Both pictures and both tray menu items share this handler. After confirmation this form is
    ''' hidden, and the main window is minimised in silent mode or hidden otherwise, before the
    ''' circle animation runs.
    ''' </summary>
    Private Sub OnOpenTrayClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox1.Click, PictureBox2.Click, OpenTrayItem1.Click, OpenTrayItem2.Click
        Dim answer As MsgBoxResult

        answer = AppState.ShowMessage("画面を閉じてファイル送りトレイを開きますか", MsgBoxStyle.YesNo)
        If answer = MsgBoxResult.No Then
            Exit Sub
        End If
        Me.Hide()

        With AppHost.MainWindowHost.MainForm
            If AppState.IsSilent = True Then
                .WindowState = FormWindowState.Minimized
            Else
                .Hide()
            End If
        End With

        AnimateWindowCircle()
    End Sub

End Class

' Event handlers and helpers for the main form, sharing state through AppState and the form's own
' fields. The start time kept in _startHour, _startMinute and _startSecond goes out to a modal
' clock dialog in 12-hour form and comes back into the up-down controls in 24-hour form.
' AppState.ClickCount is the chosen menu item; UpdateFilterFlags and UpdateTrackFlags read it to
' set visibility flags, and SelectFirstSource sets it back to 0. When required files are missing,
' the startup checks write a report to the desktop, open the folder and the report, and end the
' process. Other members merge duplicate schedule rules, launch an external option tool and loop
' through saved profiles.
Imports System.IO

Partial Public Class MainForm2
    Inherits System.Windows.Forms.Form


    '現在の選択日時を記録

    '-----　ボタンを押されたときに実行されるもの

    '■■■■■■■■起動■■■■■■■■

    Private Sub EditStartTime(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ConfirmCheckBox.CheckedChanged '起動時刻設定

        ' Only a change to checked does anything. The handler unchecks the box itself further
        ' down, which raises this event again; that second call skips this block, so the dialog
        ' does not reopen.
        If ConfirmCheckBox.Checked = True Then

            Dim clockWindow As ClockForm = New ClockForm '時刻表示新規作成

            Dim newSecond As Integer
            Dim newMinute As Integer
            Dim newHour As Integer

            ' The 24-hour start time is split for the clock dialog. For example, 15:20:05 is sent
            ' as IsAfternoon True and Hour 3, while 11:00:00 stays a morning Hour 11. After the
            ' dialog closes, 12 is added back when IsAfternoon is set.
            If _startHour <= 11 Then
                clockWindow.IsAfternoon = False
                clockWindow.Hour = _startHour
                clockWindow.Minute = _startMinute
                clockWindow.Second = _startSecond
            Else
                clockWindow.IsAfternoon = True
                clockWindow.Hour = _startHour - 12
                clockWindow.Minute = _startMinute
                clockWindow.Second = _startSecond
            End If

            ' The dialog is placed 8 pixels up and left of this form. The window and its picture
            ' box are scaled by the same ScaleFactor that is passed in as Scale.
            clockWindow.Left = Me.Left - 8
            clockWindow.Top = Me.Top - 8
            clockWindow.Width *= ScaleFactor
            clockWindow.Height *= ScaleFactor
            clockWindow.ClockPictureBox.Width *= ScaleFactor
            clockWindow.ClockPictureBox.Height *= ScaleFactor

            clockWindow.Scale = ScaleFactor
            clockWindow.FontScale = _fontScale

            clockWindow.MidnightToggleItem.Checked = AppState.d深夜表示
            clockWindow.BringToFront()

            ' ShowDialog blocks until the clock window closes, so the Hour, Minute, Second and
            ' IsAfternoon values read after it are the user's final choice.
            clockWindow.ShowDialog() '時刻選択画面を開く

            ' _isUpdating stays True while the hour and minute controls are rewritten. It is
            ' cleared before the final seconds assignment, so that assignment runs with the flag
            ' off.
            _isUpdating = True

            '設定された時刻と分を取得する
            newHour = clockWindow.Hour
            newMinute = clockWindow.Minute
            newSecond = clockWindow.Second

            '秒を+1
            If _startSecond = newSecond Then NumericUpDown3.Value = (_startSecond + 1) Mod 60

            '時刻に応じて12時間を加算
            If clockWindow.IsAfternoon = True Then newHour += 12

            '戻ってきた値に応じて書き換えます
            _startHour = newHour : _startMinute = newMinute : _startSecond = newSecond
            ' If the user kept the same second, NumericUpDown3 was first moved to (second + 1) Mod
            ' 60 and is then set back below. For example, 59 becomes 0 and then 59 again, so the
            ' seconds control's value really changes even when the chosen second is the same.
            NumericUpDown2.Value = _startHour
            NumericUpDown1.Value = _startMinute

            _isUpdating = False

            '秒を再設定
            NumericUpDown3.Value = _startSecond

            _isUpdating = False

            clockWindow.Close()  '時刻選択画面を閉じる
            clockWindow.Dispose()
            clockWindow = Nothing

            ' Unchecking re-raises CheckedChanged. That call falls through the Checked test at the
            ' top.
            ConfirmCheckBox.Checked = False

            ' The navigation step runs only when a change is pending and RepeatLimit is exactly
            ' 12. It then moves RepeatLimit to 13 and stamps _lastChangeTime, so it cannot run
            ' again until something resets RepeatLimit to 12.
            If AppState.IsChanged = True Then
                If AppState.RepeatLimit = 12 Then

                    AppState.RepeatLimit = 13
                    _lastChangeTime = Now

                    ShowNavigationStep()

                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' src must be a bare extension with its leading dot, compared exactly and case-sensitively.
    ''' For example, ".mp3" gives True, while ".MP3" and "song.mp3" give False.
    ''' </summary>
    Private Function IsAudioFile(ByVal src As String) As Boolean

        Dim extensions() As String = _
    {".wav", ".wave", ".wma", ".mp3", ".m4a", ".m4p", ".ra", ".rax", ".rm", ".rmvb", ".rmx", _
    ".rmg", ".rms", ".au", ".aiff", ".acp"} '対応している拡張子ファイル名の配列
        Dim index, startIndex As Integer

        ' An empty string returns False before the list is scanned.
        If src = "" Then Return False

        startIndex = 0
        For index = startIndex To extensions.Length - 1
            ' The scan returns on the first exact match; reaching the end of the list means the
            ' extension is not supported.
            If extensions(index) = src Then
                Return True '順に判定する
            End If
        Next

        Return False

    End Function

    ''' <summary>
    ''' The help popup is placed in screen terms from the form, tab page and checkbox offsets: 20
    ''' pixels right of the checkbox's left edge and 60 pixels below its bottom.
    ''' </summary>
    Private Sub ShowPopup(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HoverCheckBox.MouseEnter '説明
        Dim popupX, popupY As Integer
        'ヘルプ表示位置
        popupX = Me.Left + TabPage2.Left + HoverCheckBox.Left + 20
        popupY = Me.Top + TabPage2.Top + HoverCheckBox.Top + HoverCheckBox.Height + 60
        _popupWindow.Location = New Point(popupX, popupY)
        _popupWindow.Show() '説明の表示
        ' Setting SelectionLength to 0 after Show leaves no text highlighted in the help box.
        _popupWindow.HelpTextBox.SelectionLength = 0

    End Sub

    Private Sub HidePopup(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HoverCheckBox.MouseLeave '説明全般
        _popupWindow.Hide() '----ヘルプの表示消し
    End Sub

    ''' <summary>
    ''' This differs from ShowRunFailure only in the message text. Both mark loading complete and
    ''' set RepeatCount to 1 before showing a modeless notice, so the caller continues at once.
    ''' </summary>
    Private Sub ShowPlayFailure()

        AppState.IsLoadComplete = True
        Dim noticeForm As RunNoticeForm = New RunNoticeForm

        AppState.RepeatCount = 1

        noticeForm.Text = "実行失敗"
        noticeForm.MessageLabel.Text = _
       "「実行のみ.exe」が見つからないので演奏を実行できません"
        noticeForm.MessageLabel.Refresh()
        noticeForm.Show()
        noticeForm.MessageLabel.Refresh()

    End Sub

    ''' <summary>
    ''' The label is refreshed before and after Show so the message is painted even if the caller
    ''' keeps the UI thread busy afterwards.
    ''' </summary>
    Private Sub ShowRunFailure() '------実行のみ.exeがないときに表示

        AppState.IsLoadComplete = True
        Dim noticeForm As RunNoticeForm = New RunNoticeForm

        AppState.RepeatCount = 1

        noticeForm.Text = "実行失敗"
        noticeForm.MessageLabel.Text = _
       "「実行のみ.exe」が見つからないので実行できません"
        noticeForm.MessageLabel.Refresh()
        noticeForm.Show()
        noticeForm.MessageLabel.Refresh()

    End Sub

    ''' <summary>
    ''' Builds a CRLF-separated report naming the missing executable and the folder it should be in.
    ''' The report is written to a desktop text file, then the folder and the file are opened, and
    ''' the process ends. Nothing after a call to this method runs.
    ''' </summary>
    Private Sub ReportMissingExe(ByVal fileName As String)

        Dim message As String '-----表示内容
        Dim listPath As String '------PCのデスクトップ上の一覧ファイル
        Dim fileNumber As Integer

        message = "以下のEXEファイルがないので起動時刻管理.exeを正常に動かせません" & Chr(13) & Chr(10) & _
                "誤って削除したか、セキュリティソフトによって強制削除されたかして格納フォルダ内にありません" & Chr(13) & Chr(10) & _
             "プログラムのあるフォルダを再度解凍するか、セキュリティソフト毎に異なる方法でファイル復元を実行して" & Chr(13) & Chr(10) & _
                "ファイル・フォルダを元の状態に修復して下さい" & Chr(13) & Chr(10) & Chr(13) & Chr(10)

        message = message & "ファイルのあるべきフォルダ:" & Chr(13) & Chr(10) & Chr(13) & Chr(10) & _
             Application.StartupPath & "\exe色々" & Chr(13) & Chr(10) & Chr(13) & Chr(10)

        message = message & "ないファイル" & Chr(13) & Chr(10) & Chr(13) & Chr(10) & fileName

        ' This desktop file name is different from the one CheckRequiredFiles writes, so the two
        ' reports do not overwrite each other.
        listPath = Environment.GetFolderPath(Environment.SpecialFolder.Desktop) & _
               "\起時管_ないﾌｧｲﾙ一覧.txt"

        '一覧に書き込む
        fileNumber = FreeFile()
        ' OpenMode.Output creates the file or replaces any earlier report completely.
        FileOpen(fileNumber, listPath, OpenMode.Output)
        Print(fileNumber, message)
        FileClose(fileNumber)

        'まず対象のフォルダを開く
        Try

            ' Opening the folder is wrapped so that a missing folder still lets the report itself
            ' be opened. The one-second pause separates the two opens.
            HostOpen.Start(Application.StartupPath & _
                                             "\" & _
                                             "exe色々")

        Catch ex As Exception
        End Try

        ' End stops the process without the normal form closing path. The tray icon is therefore
        ' disposed explicitly just before it.
        System.Threading.Thread.Sleep(1000)

        '一覧を開く
        HostOpen.Start(listPath)

        'アプリを終了する
        TrayIcon.Dispose()
        End

    End Sub

    ''' <summary>
    ''' Checks the files listed in filename.dat. A line starting with "*" names a folder from its
    ''' third character on, and the following lines name files expected in that folder. Each missing
    ''' folder or file is added to missingList. If anything is missing, or the list file itself is
    ''' absent, a report goes to the desktop, the startup folder and the report are opened, and the
    ''' process ends; otherwise the method returns.
    ''' </summary>
    Private Sub CheckRequiredFiles()

        Dim missingList As String = ""  'フォルダ概要

        '必要ファイル一覧の情報
        Dim fileListPath As String = Application.StartupPath & "\使用Files\filename.dat"

        Dim inputNumber As Integer 'ファイル番号
        Dim folderPath, filePath As String

        Dim message As String '----表示内容
        Dim listPath As String '------PCのデスクトップ上の一覧ファイル
        Dim outputNumber As Integer

        Dim folderName As String '---存在するフォルダ
        Dim fileName As String '---該当するファイル
        Dim lineText As String '----入力データー
        Dim isFirstMissing As Boolean '---ファイルエラーリセット

        ' When filename.dat itself is missing, only its own path goes into missingList. The early
        ' Exit Sub is in the other branch, so this case always ends in the report.
        If System.IO.File.Exists(fileListPath) = False Then

            missingList = missingList & _
          Application.StartupPath & "\使用Files\" & Chr(13) & Chr(10) & Chr(13) & _
          Chr(10) & "filename.dat" '存在(ある)ない(ファイル)

        Else

            inputNumber = FreeFile()
            FileOpen(inputNumber, fileListPath, OpenMode.Input)

            folderPath = "" 'フォルダパス
            filePath = "" 'ファイルフルパス
            folderName = "" 'フォルダ名
            fileName = "" 'ファイルデーター内の指定名
            isFirstMissing = True '存在しているファイル

            ' Reading stops when LineInput throws, which happens at end of file. That exception is
            ' the only way out of this loop.
            Do
                Try

                    lineText = LineInput(inputNumber)

                Catch ex As Exception

                    Exit Do

                End Try

                ' Mid(lineText, 3, Len - 2) drops the first two characters. For example, "*
                ' Sounds" (8 characters) gives Mid from position 3 for 6 characters, which is
                ' "Sounds".
                If Mid(lineText, 1, 1) = "*" Then 'フォルダ情報

                    folderName = Mid(lineText, 3, Len(lineText) - 2) 'フォルダパス

                    folderPath = Application.StartupPath & "\" & folderName

                    ' The folder name "Main" stands for the startup folder itself rather than a
                    ' subfolder of that name.
                    If folderName = "Main" Then folderPath = Application.StartupPath

                    'フォルダ存在チェック
                    If System.IO.Directory.Exists(folderPath) = False Then
                        missingList = missingList & Chr(13) & Chr(10) & _
                            "  " & "\" & folderName & " フォルダ存在せず" & Chr(13) & _
                            Chr(10)
                    End If

                    ' Resetting the flag makes the next missing file in this new folder print the
                    ' folder header first.
                    isFirstMissing = True

                Else '該当ファイル

                    fileName = lineText '必要ファイル名
                    filePath = folderPath & "\" & fileName '該当ファイルパス

                    If File.Exists(filePath) = False Then
                        ' The header naming the folder is written once, before the first missing
                        ' file of that folder. Later missing files in the same folder are listed
                        ' under it.
                        If isFirstMissing = True Then
                            '存在していないファイル<フォルダ名>
                            missingList = missingList & Chr(13) & Chr(10) & _
                                folderPath & "\" & "　　フォルダ内のファイル" & Chr(13) & _
                                Chr(10) & Chr(13) & Chr(10)
                        End If

                        '存在していない該当ファイルの場合は表示
                        missingList = missingList & fileName & Chr(13) & _
                            Chr(10)
                        isFirstMissing = False
                    End If
                End If
            Loop

            ' missingList is still empty only if every folder and file was found. In that case the
            ' method returns without a report.
            FileClose(inputNumber)

            'ファイル欠落してない場合終わり
            If missingList = "" Then Exit Sub

        End If

        'まずファイルが存在しないことを伝える

        message = "以下のファイルがないので起動時刻管理.exeを正常に動かせません" & Chr(13) & Chr(10) & _
                "誤って削除したか、セキュリティソフトによって強制削除されたかして格納フォルダ内にありません" & Chr(13) & Chr(10) & _
              "プログラムのあるフォルダを再度解凍するか、セキュリティソフト毎に異なる方法でファイル復元を実行して" & Chr(13) & _
            Chr(10) & "ファイル・フォルダを元の状態に修復して下さい" & Chr(13) & Chr(10)

        ' The report is a fixed explanation followed by the collected missingList entries.
        message = message & Chr(13) & Chr(10) & "ないファイル" & Chr(13) & Chr(10) & Chr(13) & Chr(10) & missingList

        ' OpenMode.Output below replaces any report left by an earlier run.
        listPath = Environment.GetFolderPath(Environment.SpecialFolder.Desktop) & _
              "\起時管_ないファイル.txt"

        '一覧に書き込む
        outputNumber = FreeFile()
        FileOpen(outputNumber, listPath, OpenMode.Output)
        Print(outputNumber, message)
        FileClose(outputNumber)

        'まず対象のフォルダを開く
        HostOpen.Start(Application.StartupPath)

        System.Threading.Thread.Sleep(1000)

        '一覧を開く
        HostOpen.Start(listPath)

        'アプリを終了する
        TrayIcon.Dispose()
        End

    End Sub

    ''' <summary>
    ''' IsUpdateAvailable is cleared before the modal picker opens. The schedule list is refreshed
    ''' only after the picker has closed, so it reflects whatever the picker changed.
    ''' </summary>
    Private Sub OpenSettings(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SettingsButton.Click '時刻イベントの設定

        AppState.IsUpdateAvailable = False

        Dim pickerForm As MediaPickerForm = New MediaPickerForm
        pickerForm.ShowDialog()

        'リスト更新
        AppState.ScheduleEngineInstance.RefreshSchedule()

    End Sub

    ''' <summary>
    ''' Resetting is handed entirely to the shared schedule engine.
    ''' </summary>
    Private Sub ResetDisplay(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ResetButton.Click


        '新規
        AppState.ScheduleEngineInstance.ResetList()

    End Sub

    ''' <summary>
    ''' Sets IsVisible on every AlternateMenuItems entry from the Level of the item selected by
    ''' ClickCount. ClickCount 0 makes everything visible. Otherwise entry 0 is always visible. For
    ''' the rest, Level 0 shows none and Level 1 shows all. Level 2 shows checked entries; unchecked
    ''' ones fall through to the extension-table test for row 2. Any other Level shows entries whose
    ''' Caption matches that row of the extension table.
    ''' </summary>
    Public Sub UpdateFilterFlags()

        Dim category As Integer 'タイプ
        Dim itemIndex As Integer
        Dim extIndex As Integer
        Dim ext As String
        Dim itemExt As String

        '選択がない場合は全てを対象として終了
        If AppState.ClickCount = 0 Then

            ' With no selection, every entry, index 0 included, is shown and the extension table
            ' is not consulted.
            For itemIndex = 0 To AppState.AlternateMenuItems.Length - 1

                AppState.AlternateMenuItems(itemIndex).IsVisible = True

            Next

            Exit Sub

        End If

        'タイプ
        category = AppState.MenuItems(AppState.ClickCount).Level

        '----------------------------------------設定をチェック

        '先頭は対象とする
        AppState.AlternateMenuItems(0).IsVisible = True

        ' Each entry starts hidden and is turned on only by the branch that matches its Level.
        ' Captions are lowercased so the comparison below ignores case.
        For itemIndex = 1 To AppState.AlternateMenuItems.Length - 1

            itemExt = AppState.AlternateMenuItems(itemIndex).Caption
            If itemExt <> "" Then itemExt = itemExt.ToLower

            ' An empty Caption stays empty. It can only match an extension that is also empty, and
            ' the scan stops at the first empty extension, so such entries are never turned on
            ' here.
            AppState.AlternateMenuItems(itemIndex).IsVisible = False

            If category = 0 Then
                '全てのとき
            ElseIf category = 1 Then
                AppState.AlternateMenuItems(itemIndex).IsVisible = True
            ElseIf category = 2 AndAlso AppState.AlternateMenuItems(itemIndex).IsChecked = True Then

                'チェックがあればオン
                AppState.AlternateMenuItems(itemIndex).IsVisible = True

            Else

                '拡張子の一覧をチェック
                For extIndex = 1 To AppState.SettingsInstance.MaxExtensionCount

                    ' Extensions is read for the selected Level, from column 1 up to
                    ' MaxExtensionCount, and the scan stops at the first empty slot. For example,
                    ' Level 7 with Extensions(7, 1) = ".MP3" turns on an entry captioned ".Mp3",
                    ' because both sides are lowercased.
                    ext = AppState.SettingsInstance.Extensions(category, extIndex)

                    'もしなかったら抜ける
                    If ext = "" Then Exit For

                    '一致すればオン
                    If ext.ToLower = itemExt Then
                        AppState.AlternateMenuItems(itemIndex).IsVisible = True
                        Exit For
                    End If

                Next

            End If


        Next

    End Sub

    ''' <summary>
    ''' Sets IsError on each schedule rule to mark which rules apply to the selected menu item. It
    ''' works in three steps: find where each named helper executable sits in MenuItems; map the
    ''' selected item's Level to one of those positions (targetIndex) and to a code (targetNumber);
    ''' then mark rules that match either one.
    ''' </summary>
    Public Sub UpdateTrackFlags() '選択画面を開く場合に表示内容を選択項目に合わせる

        Dim ruleIndex As Integer

        Dim targetNumber As Integer '選択状態に合わせる判定

        Dim itemName As String
        Dim viewerIndex As Integer '項目位置
        Dim simpleTimerIndex As Integer '項目位置
        Dim shortMusicIndex As Integer '項目位置
        Dim shortVideoIndex As Integer '項目位置
        Dim shortTimerIndex As Integer '項目位置
        Dim helpFileIndex As Integer '項目位置
        Dim shortcutFileIndex As Integer '項目位置

        Dim category As Integer
        Dim targetIndex As Integer '一致位置

        Dim itemIndex As Integer 'カウンター

        '選択がなかったらすべて表示
        If AppState.ClickCount = 0 Then

            ' With no selection, every rule is marked and nothing else is computed.
            For ruleIndex = 0 To AppState.ScheduleRules.Length - 1
                AppState.ScheduleRules(ruleIndex).IsError = True
            Next
            Exit Sub

        End If

        '以下ある場合

        For ruleIndex = 0 To AppState.ScheduleRules.Length - 1
            ' With a selection, all rules are cleared first, and the first two rules are always
            ' marked.
            AppState.ScheduleRules(ruleIndex).IsError = False
        Next

        '最初の二つは表示
        AppState.ScheduleRules(0).IsError = True
        AppState.ScheduleRules(1).IsError = True

        ' -1 means the name was not found. If a name appears more than once, the loop keeps the
        ' last position.
        viewerIndex = -1
        simpleTimerIndex = -1
        shortMusicIndex = -1
        shortVideoIndex = -1
        shortTimerIndex = -1
        helpFileIndex = -1
        shortcutFileIndex = -1

        targetIndex = 0
        targetNumber = 0

        For itemIndex = 0 To AppState.MenuItems.Length - 1

            itemName = AppState.MenuItems(itemIndex).Path
            If itemName = AppState.SemiTransparentViewerExeName Then viewerIndex = itemIndex
            If itemName = AppState.SimpleTimerExeName Then simpleTimerIndex = itemIndex
            If itemName = AppState.ShortMusicExeName Then shortMusicIndex = itemIndex
            If itemName = AppState.ShortVideoExeName Then shortVideoIndex = itemIndex
            If itemName = AppState.ShortTimerExeName Then shortTimerIndex = itemIndex
            If itemName = AppState.HelpFileName Then helpFileIndex = itemIndex
            If itemName = AppState.ShortcutFileName Then shortcutFileIndex = itemIndex

        Next

        ' The Level of the selected item picks the target. Levels 11 and 8 set only a position and
        ' keep targetNumber 0. A Level not listed here keeps targetIndex 0 and targetNumber 0.
        category = AppState.MenuItems(AppState.ClickCount).Level

        If category = 3 Then

            targetIndex = viewerIndex
            targetNumber = 1

        ElseIf category = 12 Then

            targetIndex = simpleTimerIndex
            targetNumber = 5

        ElseIf category = 4 Then

            targetIndex = shortMusicIndex
            targetNumber = 3

        ElseIf category = 5 Then

            targetIndex = shortVideoIndex
            targetNumber = 4

        ElseIf category = 6 Then

            targetIndex = shortTimerIndex
            targetNumber = 2

        ElseIf category = 11 Then

            targetIndex = helpFileIndex

        ElseIf category = 8 Then

            targetIndex = shortcutFileIndex

        End If

        '最後にまとめて

        For itemIndex = 0 To AppState.ScheduleRules.Length - 1

            With AppState.ScheduleRules(itemIndex)

                ' A rule is marked when its RetryLimit equals the target position, or when its
                ' nonzero ErrorNumber equals targetNumber. A rule with ErrorNumber 0 is also
                ' marked when its RetryLimit is 0 or less. For example, at Level 4 with the music
                ' helper at position 7, these rules are marked: RetryLimit 7; RetryLimit 2 with
                ' ErrorNumber 3; RetryLimit -1 with ErrorNumber 0. A rule with RetryLimit 2 and
                ' ErrorNumber 0 stays unmarked.
                If .RetryLimit = targetIndex Then

                    AppState.ScheduleRules(itemIndex).IsError = True
                    Continue For

                ' If a helper was not found, targetIndex is -1, and rules whose RetryLimit is -1
                ' are then marked by the first test.
                ElseIf .ErrorNumber <> 0 Then

                    If .ErrorNumber = targetNumber Then

                        .IsError = True
                        Continue For

                    End If

                Else

                    If .RetryLimit <= 0 Then

                        AppState.ScheduleRules(itemIndex).IsError = True
                        Continue For

                    End If

                End If

            End With

        Next

    End Sub

    ''' <summary>
    ''' Toggles RetryLimit on the rules named in ThirdTextBox and FourthTextBox, using the last rule
    ''' with each name. With a selection (ClickCount &gt; 0), a RetryLimit of 0 becomes ClickCount
    ''' and any other value becomes -1. With ClickCount 0, any nonzero value becomes -1. For
    ''' example, with ClickCount 5: 0 becomes 5, 5 becomes -1, and -1 stays -1.
    ''' </summary>
    Private Sub SyncTrackAssignments()

        '同じ名前があるか調べる
        Dim ruleName As String
        Dim ruleIndex As Integer
        Dim firstIndex As Integer '項目1の位置
        Dim secondIndex As Integer '項目2の位置

        ' -1 means no rule has that name. An empty text box is skipped below even if a rule has an
        ' empty name.
        firstIndex = -1 : secondIndex = -1
        For ruleIndex = 0 To AppState.ScheduleRules.Length - 1
            ruleName = AppState.ScheduleRules(ruleIndex).Name
            If ruleName = ThirdTextBox.Text Then firstIndex = ruleIndex
            If ruleName = FourthTextBox.Text Then secondIndex = ruleIndex
        Next

        '同じ名前があった場合-----------------------------------------同一名
        If firstIndex >= 0 AndAlso ThirdTextBox.Text <> "" Then
            ' The two text boxes are handled by identical blocks. If both hold the same name, the
            ' same rule is toggled twice.
            If AppState.ClickCount = 0 Then
                If AppState.ScheduleRules(firstIndex).RetryLimit <> 0 Then
                    '解除
                    AppState.ScheduleRules(firstIndex).RetryLimit = -1
                End If
            Else
                If AppState.ScheduleRules(firstIndex).RetryLimit = 0 Then
                    '設定
                    AppState.ScheduleRules(firstIndex).RetryLimit = AppState.ClickCount
                Else
                    '解除
                    AppState.ScheduleRules(firstIndex).RetryLimit = -1
                End If
            End If
        End If

        ' This block repeats the rules above for FourthTextBox and secondIndex.
        If secondIndex >= 0 AndAlso FourthTextBox.Text <> "" Then
            If AppState.ClickCount = 0 Then
                If AppState.ScheduleRules(secondIndex).RetryLimit <> 0 Then
                    '解除
                    AppState.ScheduleRules(secondIndex).RetryLimit = -1
                End If
            Else
                If AppState.ScheduleRules(secondIndex).RetryLimit = 0 Then
                    '設定
                    AppState.ScheduleRules(secondIndex).RetryLimit = AppState.ClickCount
                Else
                    '解除
                    AppState.ScheduleRules(secondIndex).RetryLimit = -1
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Linear search over CategoryNames from 0 to LastIndex that returns the first exact match.
    ''' </summary>
    Private Function FindOptionIndex(ByVal name As String) As Integer

        Dim index As Integer

        With AppState.SettingsInstance

            For index = 0 To .LastIndex

                If .CategoryNames(index) = name Then

                    Return index

                End If

            Next

        End With

        ' When no name matches, the result is 1, not -1. A caller cannot tell a missing name from
        ' a real match at index 1.
        Return 1

    End Function

    ''' <summary>
    ''' Direct lookup that reverses FindOptionIndex. id is used as the array index with no range
    ''' check.
    ''' </summary>
    Private Function GetOptionName(ByVal id As Integer) As String

        Dim optionName As String

        optionName = AppState.SettingsInstance.CategoryNames(id)

        Return optionName

    End Function

    Private Sub OnLaunchOptionsClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FirstButton2.Click

        LaunchOptionCreator()

    End Sub

    ''' <summary>
    ''' Looks for the option tool in three places, in order: the EXE色々 subfolder, the startup
    ''' folder, and a shortcut in the startup folder. If the tool is not found, it reports the
    ''' problem and disables the button. If the user confirms, it hides both forms, removes
    ''' CommandData.dat, puts "WinComStart" on the clipboard, and starts the tool without waiting
    ''' for it.
    ''' </summary>
    Public Sub LaunchOptionCreator()

        Dim exePath, shortcutPath As String 'パスとファイル
        Dim isDirectory As Boolean 'ディレクトリ

        ' The first existing path wins. Later candidates are tried only when the earlier ones are
        ' absent.
        exePath = Application.StartupPath & "\EXE色々\各Exeのオプション作成1.exe" 'フルパス

        If File.Exists(exePath) = False Then

            exePath = Application.StartupPath & "\各Exeのオプション作成1.exe" 'フルパス

            If File.Exists(exePath) = False Then

                'ショートカットがあるか
                shortcutPath = Application.StartupPath & "\各Exeのオプション作成1.exe - ショートカット.lnk"
                If File.Exists(shortcutPath) = True Then

                    Dim shortcutArgs As String = ""
                    ' The existence check that follows is made on exePath after this call, so the
                    ' shortcut helps only if this call writes the target path into exePath.
                    ResolveShortcut(shortcutPath, exePath, shortcutArgs, isDirectory)
                End If

                ' A missing helper, or a shortcut whose target is missing, disables the button and stops here.
                If File.Exists(exePath) = False Then

                    ' Disabling FirstButton2 keeps the user from retrying until something enables
                    ' it again.
                    AppState.ShowInfoMessage("「各Exeのオプション作成.exe」がありません")
                    FirstButton2.Enabled = False

                    Exit Sub '存在しないばあいボタン認識できない
                End If
            End If
        End If

        ' Answering No returns before anything is hidden or changed.
        If AppState.ShowMessage("オプション作成画面を開きますか", MsgBoxStyle.YesNo) = MsgBoxResult.No Then Exit Sub

        '全てのメニュー一旦閉じる
        My.Forms.MainForm.ShowInTaskbar = False
        ' MainForm leaves the taskbar and both forms are hidden; HiddenForLaunch records that the
        ' hiding was for this launch. The hide is repeated after the pauses and again after Shell.
        My.Forms.MainForm.Hide()

        HiddenForLaunch = True

        Me.Hide()

        System.Threading.Thread.Sleep(500)

        System.Threading.Thread.Sleep(500)

        Me.Hide()

        System.Threading.Thread.Sleep(500)

        ' MenuItem01 is disabled before launch and is not re-enabled in this method.
        MenuItem01.Enabled = False

        'クラブボードファイル削除
        Try

            ' Any error while deleting the file is ignored, so the launch goes ahead either way.
            Dim commandDataPath As String = AppState.StartTimeLogFolder & "\CommandData.dat"
            File.Delete(commandDataPath)

        Catch ex As Exception


        End Try

        ' The clipboard is cleared and then set to "WinComStart" just before the tool starts,
        ' replacing whatever the user had copied.
        My.Computer.Clipboard.Clear()
        My.Computer.Clipboard.SetText("WinComStart")

        '「各Exeのオプション作成」を起動
        Shell(exePath, AppWinStyle.NormalFocus)

        ' Shell returns as soon as the process starts, so these flags are set while the tool is
        ' still running.
        _optionsToolStarted = True


        My.Forms.MainForm.Hide()

        HiddenForLaunch = True

        Me.Hide()

        IsBusy = True

        HandleLaunchDone()


    End Sub

    Private Sub HandleLaunchDone()

    End Sub

    Private Sub OnDialogClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OtherButton1.Click, OtherButton2.Click

        ShowInfoDialog()

    End Sub

    ''' <summary>
    ''' Does nothing when DialogsDisabled is set. Otherwise it shows ExeSettingsForm modally while
    ''' this form is not topmost and is disabled, then enables this form again.
    ''' </summary>
    Public Sub ShowInfoDialog() '--------------------------------------他

        If DialogsDisabled = True Then

            Exit Sub

        End If

        ' Refresh and DoEvents let this form repaint before it is disabled for the modal dialog.
        TopMost = False

        Refresh()
        System.Windows.Forms.Application.DoEvents()
        ' The form stays disabled until ShowDialog returns.
        Enabled = False

        Dim settingsDialog As ExeSettingsForm = New ExeSettingsForm

        settingsDialog.ShowDialog()

        Enabled = True

        ' TopMost is restored from AppState.IsTopmost, not from the value this form had before the
        ' dialog.
        TopMost = AppState.IsTopmost

        Refresh()
        System.Windows.Forms.Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Repeatedly reloads the saved entries and lets the user pick a name from NameSelectionForm.
    ''' Each pick selects that item in SelectionComboBox and loads it as the preset. The loop ends
    ''' when the store file is absent or a reload leaves IsLoadedFromDisk False. It ends the process
    ''' if the selection form reports Terminated.
    ''' </summary>
    Private Sub RunProfileSelection()
        '保存ファイルが存在しない場合表示せず
        Dim storePath As String = AppState.StartTimeLogFolder & "\" & AppState.ExeFileStoreName
        If System.IO.File.Exists(storePath) = False Then Exit Sub

        Dim nameForm As NameSelectionForm

        Do

            ' ReloadEntries decides whether the loop goes on. Both flags are cleared at the bottom
            ' of each pass, so only this reload can set IsLoadedFromDisk again.
            ReloadEntries() 'ロード

            ' When IsLoadedFromDisk is False after the reload, the method returns before another
            ' selection form is shown.
            If AppState.IsLoadedFromDisk = False Then Exit Sub '保存ボタンの結果を元にする

            nameForm = New NameSelectionForm

            nameForm.ShowDialog()

            If nameForm.Terminated = True Then
                '緊急処理などで閉じるフラグがある場合は閉じる
                ExitRequested = True
                Me.Close()
                End
            End If

            ' The chosen text becomes SelectionComboBox's selected item before LoadPreset reads
            ' it.
            Dim selectedName As String = nameForm.FolderComboBox.SelectedItem.ToString

            'リストボックス選択
            SelectionComboBox.SelectedItem = selectedName

            'ロード後コンボボックスの保存を行う
            _isRecovered = True
            ' _isRecovered is set just before LoadPreset so the load runs with it True.
            LoadPreset()

            AppState.IsSaved = False

            ' Clearing IsLoadedFromDisk here means the next pass continues only if ReloadEntries
            ' sets it again.
            AppState.IsLoadedFromDisk = False '第二デフォルト
            AppState.IsSaved = False '第1デフォルト

        Loop

    End Sub

    ''' <summary>
    ''' Merges schedule rules that share a Name and an IsActive value. For each such pair,
    ''' SelectedEntries that point at the index with fewer references are moved to the other index,
    ''' and the index now unused is passed to RemoveOptionAt. Active pairs are counted and moved by
    ''' PositionX; inactive pairs by PositionY.
    ''' </summary>
    Private Sub SwapMatchingEntries() '項目の順序

        Dim isNormal As Boolean
        Dim pass As Integer
        Dim firstIndex, secondIndex As Integer
        Dim firstActive, secondActive As Boolean
        Dim outerIndex, innerIndex, assignedIndex As Integer
        Dim firstName, secondName As String
        Dim trackIndex As Integer

        ' The number of passes is fixed from the rule count when the loop starts. Each pass merges
        ' at most one pair.
        For pass = 0 To AppState.ScheduleRules.Length - 1

            isNormal = False
            firstIndex = -1 : secondIndex = -1

            '一覧に存在する、次の指定位置以降に同じ名前が存在する場合
            For outerIndex = 0 To AppState.ScheduleRules.Length - 1
                firstName = AppState.ScheduleRules(outerIndex).Name
                firstActive = AppState.ScheduleRules(outerIndex).IsActive

                For innerIndex = outerIndex + 1 To AppState.ScheduleRules.Length - 1

                    secondName = AppState.ScheduleRules(innerIndex).Name
                    secondActive = AppState.ScheduleRules(innerIndex).IsActive

                    If firstName = secondName And _
                       firstActive = secondActive Then

                        firstIndex = outerIndex
                        secondIndex = innerIndex

                        ' IsActive of the pair decides which fields of SelectedEntries are
                        ' counted and rewritten: the Normal fields or the Name fields.
                        isNormal = firstActive

                        ' Setting both loop counters to 10000 ends both loops at their next test.
                        ' The first pair found in row order is the one used in this pass.
                        outerIndex = 10000 : innerIndex = 10000 '抜ける
                    End If
                Next

            Next

            ' Pairs that involve index 0 are found but not merged.
            If firstIndex >= 1 And _
               secondIndex >= 1 Then '初期項目でも対象にしない

                'この名前を利用している対象の個数
                Dim firstCount, secondCount As Integer
                firstCount = 0 : secondCount = 0

                ' This counts how many selected entries point at each index of the pair, through
                ' PositionX or PositionY depending on the pair's IsActive.
                If isNormal = True Then '通常時刻

                    For trackIndex = 0 To AppState.SelectedEntries.Length - 1
                        assignedIndex = AppState.SelectedEntries(trackIndex).PositionX
                        If assignedIndex = firstIndex Then firstCount += 1
                        If assignedIndex = secondIndex Then secondCount += 1
                    Next

                Else

                    For trackIndex = 0 To AppState.SelectedEntries.Length - 1
                        assignedIndex = AppState.SelectedEntries(trackIndex).PositionY
                        If assignedIndex = firstIndex Then firstCount += 1
                        If assignedIndex = secondIndex Then secondCount += 1
                    Next

                End If

                Dim firstRuleName As String = AppState.ScheduleRules(firstIndex).Name
                Dim secondRuleName As String = AppState.ScheduleRules(secondIndex).Name

                Dim normalFirst, normalSecond As Integer
                normalFirst = firstIndex : normalSecond = secondIndex

                Dim otherFirst, otherSecond As Integer
                otherFirst = firstIndex : otherSecond = secondIndex

                ' shouldSwap is True only when the second index has more references than the
                ' first. For example, counts 1 and 4 move references from the first index to the
                ' second; counts 4 and 4, or 2 and 0, move them from the second to the first.
                Dim shouldSwap As Boolean = False

                '移動する個数が多い方は変更しない

                If firstCount = 0 And secondCount = 0 Then

                    shouldSwap = False

                ElseIf firstCount >= 1 And _
                    secondCount = 0 Then

                    shouldSwap = False

                ElseIf firstCount = 0 And _
                       secondCount >= 1 Then

                    shouldSwap = True

                ElseIf firstCount >= secondCount Then

                    '多いほうに合わせない
                    shouldSwap = False

                ElseIf firstCount < secondCount Then

                    shouldSwap = True

                End If

                ' References are moved only for entries whose IconFilePath, or Category for
                ' inactive pairs, already equals the rule name. Only the position field actually
                ' changes value.
                If shouldSwap = True Then
                    'ID入れ替える
                    If isNormal = True Then '通常時刻

                        Dim ruleName As String = ""
                        For trackIndex = 0 To AppState.SelectedEntries.Length - 1
                            ruleName = AppState.SelectedEntries(trackIndex).IconFilePath
                            assignedIndex = AppState.SelectedEntries(trackIndex).PositionX
                            ' For example, with pair (3, 6) and shouldSwap True, an entry at
                            ' PositionX 3 whose IconFilePath equals the name gets PositionX 6.
                            If assignedIndex = normalFirst And _
                               ruleName = firstRuleName Then
                                AppState.SelectedEntries(trackIndex).IconFilePath = firstRuleName
                                AppState.SelectedEntries(trackIndex).PositionX = normalSecond
                            End If
                        Next

                    Else

                        Dim ruleName As String = ""
                        For trackIndex = 0 To AppState.SelectedEntries.Length - 1
                            ruleName = AppState.SelectedEntries(trackIndex).Category
                            assignedIndex = AppState.SelectedEntries(trackIndex).PositionY
                            ' firstRuleName and secondRuleName are equal here, because the pair
                            ' was found by equal names.
                            If assignedIndex = otherFirst And _
                               ruleName = secondRuleName Then
                                AppState.SelectedEntries(trackIndex).Category = secondRuleName
                                AppState.SelectedEntries(trackIndex).PositionY = otherSecond
                            End If
                        Next

                    End If

                    ' The first index no longer has any matching references, so it is the one
                    ' passed to RemoveOptionAt.
                    RemoveOptionAt(firstIndex)
                Else

                    '逆バージョン

                    If isNormal = True Then

                        Dim ruleName As String = ""
                        For trackIndex = 0 To AppState.SelectedEntries.Length - 1
                            ruleName = AppState.SelectedEntries(trackIndex).IconFilePath
                            assignedIndex = AppState.SelectedEntries(trackIndex).PositionX
                            If assignedIndex = normalSecond And _
                               ruleName = firstRuleName Then
                                AppState.SelectedEntries(trackIndex).IconFilePath = firstRuleName
                                AppState.SelectedEntries(trackIndex).PositionX = normalFirst
                            End If
                        Next

                    Else

                        Dim ruleName As String = ""
                        For trackIndex = 0 To AppState.SelectedEntries.Length - 1
                            ruleName = AppState.SelectedEntries(trackIndex).Category
                            assignedIndex = AppState.SelectedEntries(trackIndex).PositionY
                            If assignedIndex = otherSecond And _
                               ruleName = secondRuleName Then
                                AppState.SelectedEntries(trackIndex).Category = secondRuleName
                                AppState.SelectedEntries(trackIndex).PositionY = otherFirst
                            End If
                        Next

                    End If

                    ' In the reverse case, references went to the first index, so the second index
                    ' is passed to RemoveOptionAt.
                    RemoveOptionAt(secondIndex)

                End If
            End If
        Next

    End Sub

    ''' <summary>
    ''' Resets the selection to menu item 0 and shows its path and a copy of its bitmap. NextButton
    ''' is enabled unless the menu item, the alternate item, and the rules at ReadyCount and
    ''' ReadCount all have empty names.
    ''' </summary>
    Private Sub SelectFirstSource(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FirstSourceButton.Click

        AppState.ClickCount = 0
        Dim itemName As String = AppState.MenuItems(AppState.ClickCount).Path

        FirstDetailTextBox.Text = itemName

        SourcePanel.Refresh()

        ' A clone is assigned, so the picture box holds its own image rather than the one kept in
        ' MenuItems.
        PictureBox2.Image = CType(AppState.MenuItems(AppState.ClickCount).NormalBitmap.Clone, Image)

        Try

            ' All four must be empty to disable NextButton; one non-empty value is enough to
            ' enable it.
            If AppState.MenuItems(AppState.ClickCount).Path = "" AndAlso _
                AppState.AlternateMenuItems(AppState.DragStartX).Path = "" AndAlso _
                AppState.ScheduleRules(AppState.ReadyCount).Name = "" AndAlso _
                AppState.ScheduleRules(AppState.ReadCount).Name = "" Then

                NextButton.Enabled = False

                Exit Sub '------------------全てないとき選択できない

            End If

            NextButton.Enabled = True

        Catch ex As Exception

            ' Any exception during the check, such as an index out of range, leaves NextButton
            ' disabled.
            NextButton.Enabled = False

        End Try

    End Sub

    ''' <summary>
    ''' Mirrors SelectFirstSource for the target side, resetting DragStartX to 0 and showing
    ''' AlternateMenuItems(0) in SecondDetailTextBox and PictureBox1.
    ''' </summary>
    Private Sub SelectFirstTarget(ByVal sender As Object, ByVal e As System.EventArgs) Handles FirstTargetButton.Click

        '色々初期化----

        AppState.DragStartX = 0 'カレントを未選択にする

        '色々表示----

        Dim itemName As String = AppState.AlternateMenuItems(AppState.DragStartX).Path

        SecondDetailTextBox.Text = itemName

        TargetPanel.Refresh()

        ' The bitmap is cloned, as on the source side.
        PictureBox1.Image = _
        CType(AppState.AlternateMenuItems(AppState.DragStartX).NormalBitmap.Clone, Image)

        Try

            ' The NextButton test is the same four-way check as in SelectFirstSource, so either
            ' button leaves NextButton in the same state for the same data.
            If AppState.MenuItems(AppState.ClickCount).Path = "" AndAlso _
                AppState.AlternateMenuItems(AppState.DragStartX).Path = "" AndAlso _
                AppState.ScheduleRules(AppState.ReadyCount).Name = "" AndAlso _
                AppState.ScheduleRules(AppState.ReadCount).Name = "" Then

                NextButton.Enabled = False

                Exit Sub '------------------全てないとき選択できない

            End If

            NextButton.Enabled = True

        Catch ex As Exception

            NextButton.Enabled = False

        End Try

    End Sub

End Class

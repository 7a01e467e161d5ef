''' <summary>
''' Shows a confirmation dialog that puts a schedule entry's stored values beside the values now
''' entered on the main form, and passes the user's yes/no answer back to the main form. On load,
''' SetDisplayValues copies the main form's text boxes, numeric fields and selected menu items into
''' shared AppState fields. It formats them with GetShortName and BuildTimeText, fills the "old" and
''' "new" labels, and turns changed new values red. CheckSampleOption then uses the AppState fields
''' just set to warn when an option text matches a sample option tied to a different program kind.
''' IsNewRegistration must be set before the form loads, because the load code reads it. The Yes and
''' No buttons call ConfirmRegistration with 0 or 1, set AppState.IsOffsetApplied and close the
''' form.
''' </summary>
Public Class ScheduleRegistrationForm

    ''' <summary>
    ''' True selects the new-registration layout, where the old side shows placeholders. False, the
    ''' default, is a rewrite, and the old values are read from SelectedEntries(SelectedRow).
    ''' </summary>
    Public IsNewRegistration As Boolean = False
    Public Sub New()

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

    End Sub

    Private Sub Form_CopyIcon() Handles Me.Load
        ' Clone gives this form its own Icon object instead of sharing the main form's instance.
        Me.Icon = CType(AppState.MainFormInstance.Icon.Clone, System.Drawing.Icon)
    End Sub
    '======================================================================
    '   ロード
    '======================================================================
    Private Sub Form_Load() Handles MyBase.Load
        ' Must run before CheckSampleOption, which reads the ShortcutPath, ArgumentsText and
        ' IconPath values set here.
        SetDisplayValues()
        CheckSampleOption()
    End Sub
    '======================================================================
    '   値設定
    '======================================================================
    Private Sub SetDisplayValues()
        ' Starts False on every load; only YesButton_Click sets it True, so closing the dialog any
        ' other way leaves it False.
        AppState.IsOffsetApplied = False
        ' The text boxes are mapped crosswise: Third to ArgumentsText (shown as the option),
        ' Fourth to IconPath (shown as the option arguments), Second to ProfileName and First to
        ' BackupFileName.
        AppState.ArgumentsText = AppState.MainFormInstance.ThirdTextBox.Text
        AppState.IconPath = AppState.MainFormInstance.FourthTextBox.Text
        AppState.ProfileName = AppState.MainFormInstance.SecondTextBox.Text
        AppState.BackupFileName = AppState.MainFormInstance.FirstTextBox.Text
        ' Only the short names are stored here; the comparisons further down use the full Title
        ' strings, so two paths with the same short name still count as changed.
        AppState.ShortcutPath = GetShortName(AppState.MenuItems(AppState.ClickCount).Title)
        AppState.LaunchCommand = GetShortName(AppState.AlternateMenuItems(AppState.DragStartX).Title)
        Dim hourValue As Integer
        Dim minuteValue As Integer
        Dim monthValue As Integer
        Dim secondValue As Integer
        Dim dayValue As Integer

        hourValue = Convert.ToInt32(AppState.MainFormInstance.NumericUpDown2.Value)
        minuteValue = Convert.ToInt32(AppState.MainFormInstance.NumericUpDown1.Value)
        secondValue = Convert.ToInt32(AppState.MainFormInstance.NumericUpDown3.Value)
        monthValue = AppState.MainFormInstance.ExtraFirst
        dayValue = AppState.MainFormInstance.Day
        ' The kind comes from AppState.OpenCount; the resulting text is compared as a string with
        ' LogFileName further down to decide the red colour.
        AppState.ShortcutTitle = BuildTimeText(AppState.OpenCount, hourValue, minuteValue, secondValue, monthValue, dayValue)
        If IsNewRegistration = False Then '書き換え登録の場合の表示内容を設定
            ' Rewrite case: the stored entry is formatted with the same helpers as the new values,
            ' so old and new labels look alike and compare directly.
            AppState.TemplateName = GetShortName(AppState.SelectedEntries(AppState.SelectedRow).Arguments)
            AppState.FilterText = GetShortName(AppState.SelectedEntries(AppState.SelectedRow).WorkingFolder)
            AppState.NoteText = AppState.SelectedEntries(AppState.SelectedRow).IconFilePath
            AppState.SearchText = AppState.SelectedEntries(AppState.SelectedRow).Category
            Dim labelBeforeIndex As Integer
            Dim labelAfterIndex As Integer

            ' PositionX and PositionY are used as indexes into ScheduleRules, whose Comment texts
            ' become the old label values.
            labelBeforeIndex = AppState.SelectedEntries(AppState.SelectedRow).PositionX
            labelAfterIndex = AppState.SelectedEntries(AppState.SelectedRow).PositionY
            AppState.DisplayText = AppState.ScheduleRules(labelBeforeIndex).Comment
            AppState.TooltipText = AppState.ScheduleRules(labelAfterIndex).Comment
            Dim oldKind, oldHour, oldMinute, oldSecond, oldMonth, oldDay As Integer

            oldKind = AppState.SelectedEntries(AppState.SelectedRow).AlphaLevel
            oldHour = AppState.SelectedEntries(AppState.SelectedRow).UsageCount
            oldMinute = AppState.SelectedEntries(AppState.SelectedRow).Rank
            oldSecond = AppState.SelectedEntries(AppState.SelectedRow).SortIndex
            oldMonth = AppState.SelectedEntries(AppState.SelectedRow).Position
            oldDay = AppState.SelectedEntries(AppState.SelectedRow).RunDuration
            ' The stored timing fields are passed in the same order as the new ones (kind, hour,
            ' minute, second, month, day).
            AppState.LogFileName = BuildTimeText(oldKind, oldHour, oldMinute, oldSecond, oldMonth, oldDay)


            Me.Text = "書換登録"
            OldTimeLabel.Text = AppState.LogFileName
            OldExeLabel.Text = AppState.TemplateName
            OldFileLabel.Text = AppState.FilterText
            OldOptionLabel.Text = AppState.NoteText
            OldOptionArgsLabel.Text = AppState.SearchText
            OldLabelValueLabel.Text = AppState.DisplayText
            OldSubLabelValueLabel.Text = AppState.TooltipText

        Else ' 新規登録の場合の表示内容

            Me.Text = "新規登録"
            MessageLabel.Text = "この状態で新規登録しますか"

        End If
        ' The new-side labels are filled in both modes.
        NewTimeLabel.Text = AppState.ShortcutTitle
        NewExeLabel.Text = AppState.ShortcutPath
        NewFileLabel.Text = AppState.LaunchCommand
        NewOptionLabel.Text = AppState.ArgumentsText
        NewOptionArgsLabel.Text = AppState.IconPath
        NewLabelValueLabel.Text = AppState.ProfileName
        NewSubLabelValueLabel.Text = AppState.BackupFileName

        Dim textValue As String '値設定
        Dim quoteMark As String
        ' Each empty value label becomes "なし". The two label-value labels on each side are not
        ' substituted.
        textValue = "なし"
        If OldTimeLabel.Text = "" Then
            OldTimeLabel.Text = textValue
        End If
        If OldExeLabel.Text = "" Then
            OldExeLabel.Text = textValue
        End If
        If OldFileLabel.Text = "" Then
            OldFileLabel.Text = textValue
        End If
        If OldOptionLabel.Text = "" Then
            OldOptionLabel.Text = textValue
        End If
        If OldOptionArgsLabel.Text = "" Then
            OldOptionArgsLabel.Text = textValue
        End If
        If NewTimeLabel.Text = "" Then
            NewTimeLabel.Text = textValue
        End If
        If NewExeLabel.Text = "" Then
            NewExeLabel.Text = textValue
        End If
        If NewFileLabel.Text = "" Then
            NewFileLabel.Text = textValue
        End If
        If NewOptionLabel.Text = "" Then
            NewOptionLabel.Text = textValue
        End If
        If NewOptionArgsLabel.Text = "" Then
            NewOptionArgsLabel.Text = textValue
        End If

        quoteMark = ChrW(&H22) '"付加
        ' A leading 前 or 後 is dropped together with the character after it. For example, "後:abc"
        ' (length 5) becomes Mid(s, 3, 3) = "abc".
        textValue = Mid(OldOptionLabel.Text, 1, 1)
        If textValue = "前" Or textValue = "後" Then
            OldOptionLabel.Text = Mid(OldOptionLabel.Text, 3, Len(OldOptionLabel.Text) - 2)
        End If
        textValue = Mid(OldOptionArgsLabel.Text, 1, 1)
        If textValue = "前" Or textValue = "後" Then
            OldOptionArgsLabel.Text = Mid(OldOptionArgsLabel.Text, 3, Len(OldOptionArgsLabel.Text) - 2)
        End If
        textValue = Mid(NewOptionLabel.Text, 1, 1)
        If textValue = "前" Or textValue = "後" Then
            NewOptionLabel.Text = Mid(NewOptionLabel.Text, 3, Len(NewOptionLabel.Text) - 2)
        End If
        textValue = Mid(NewOptionArgsLabel.Text, 1, 1)
        If textValue = "前" Or textValue = "後" Then
            NewOptionArgsLabel.Text = Mid(NewOptionArgsLabel.Text, 3, Len(NewOptionArgsLabel.Text) - 2)
        End If
        ' Runs after prefix stripping, so the quotes wrap the stripped text. "なし" and text that
        ' already starts with a double quote are left as they are, so abc becomes "abc" but "abc"
        ' is not quoted twice.
        If OldOptionLabel.Text = "なし" Then
        ElseIf quoteMark = Mid(OldOptionLabel.Text, 1, 1) Then
        Else
            OldOptionLabel.Text = quoteMark & OldOptionLabel.Text & quoteMark
        End If
        If OldOptionArgsLabel.Text = "なし" Then
        ElseIf quoteMark = Mid(OldOptionArgsLabel.Text, 1, 1) Then
        Else
            OldOptionArgsLabel.Text = quoteMark & OldOptionArgsLabel.Text & quoteMark
        End If
        If NewOptionLabel.Text = "なし" Then
        ElseIf quoteMark = Mid(NewOptionLabel.Text, 1, 1) Then
        Else
            NewOptionLabel.Text = quoteMark & NewOptionLabel.Text & quoteMark
        End If
        If NewOptionArgsLabel.Text = "なし" Then
        ElseIf quoteMark = Mid(NewOptionArgsLabel.Text, 1, 1) Then
        Else
            NewOptionArgsLabel.Text = quoteMark & NewOptionArgsLabel.Text & quoteMark
        End If
        ' In new-registration mode the old-side labels are overwritten after formatting, so the
        ' substitutions above only matter visibly for the rewrite case.
        If IsNewRegistration = True Then
            Dim newText As String = "- 新規登録 -"
            OldTimeLabel.Text = newText
            OldExeLabel.Text = newText
            OldFileLabel.Text = newText
            OldOptionLabel.Text = newText
            OldOptionArgsLabel.Text = newText
            OldLabelValueLabel.Text = ""
            OldSubLabelValueLabel.Text = ""
        End If
        '------------------------
        If AppState.ShortcutTitle <> AppState.LogFileName Then ' 時間が変わったら赤文字
            NewTimeLabel.ForeColor = Color.Red
        End If
        If AppState.SelectedEntries(AppState.SelectedRow).Arguments <> AppState.MenuItems(AppState.ClickCount).Title Then
            NewExeLabel.ForeColor = Color.Red
        End If
        If AppState.SelectedEntries(AppState.SelectedRow).WorkingFolder <> AppState.AlternateMenuItems(AppState.DragStartX).Title Then
            NewFileLabel.ForeColor = Color.Red
        End If
        ' The option comparison also colours NewLabelValueLabel, even though that label shows
        ' ProfileName. The same holds for the argument comparison and NewSubLabelValueLabel below.
        If AppState.SelectedEntries(AppState.SelectedRow).IconFilePath <> AppState.MainFormInstance.ThirdTextBox.Text Then
            NewOptionLabel.ForeColor = Color.Red
            NewLabelValueLabel.ForeColor = Color.Red

        End If
        If AppState.SelectedEntries(AppState.SelectedRow).Category <> AppState.MainFormInstance.FourthTextBox.Text Then
            NewOptionArgsLabel.ForeColor = Color.Red
            NewSubLabelValueLabel.ForeColor = Color.Red
        End If

        ' New registration marks all five value labels red regardless of the comparisons; the two
        ' label-value labels keep whatever colour the comparisons gave them.
        If IsNewRegistration = True Then
            NewTimeLabel.ForeColor = Color.Red
            NewExeLabel.ForeColor = Color.Red
            NewFileLabel.ForeColor = Color.Red

            NewOptionLabel.ForeColor = Color.Red
            NewOptionArgsLabel.ForeColor = Color.Red
        End If
    End Sub
    '======================================================================
    '   はい ボタンクリック時
    '======================================================================
    Private Sub YesButton_Click() Handles YesButton.Click
        ' The flag is set only after the call, so ConfirmRegistration sees the False set at load
        ' unless something else changed it. On No, the flag is set to False before the call.
        AppState.MainFormInstance.ConfirmRegistration(0)
        AppState.IsOffsetApplied = True
        Close()
    End Sub
    '======================================================================
    '   いいえ ボタンクリック時
    '======================================================================
    Private Sub NoButton_Click() Handles NoButton.Click

        AppState.IsOffsetApplied = False
        AppState.MainFormInstance.ConfirmRegistration(1)
        Close()
    End Sub
    '======================================================================
    '   効率化 パスの最後の項目だけ取り出し
    '======================================================================
    Private Function GetShortName(ByVal path As Object) As String
        Dim extension As String
        Dim baseName As String
        Dim result As String = ""
        baseName = System.IO.Path.GetFileNameWithoutExtension(CStr(path)) '拡張子なしのファイル名
        extension = System.IO.Path.GetExtension(CStr(path))
        ' The .exe test comes first, so a directory whose name ends in .exe is treated as a
        ' program.
        If extension <> "" AndAlso extension.ToLower = ".exe" Then
            result = baseName
            If path = AppState.ViewerCommandLine Then
                result = "エクスプローラ"
            ElseIf path = AppState.TimerCommandLine Then
                result = "タスクマネージャ"
            ElseIf path = AppState.ShortcutFileName Then
                result = "メディアプレーヤー"
            ElseIf path = AppState.HelpFileName Then
                result = "ｲﾝﾀｰﾈｯﾄｴｸｽﾌﾟﾛｰﾗ"
            ElseIf path = AppState.EdgeExeName Then
                result = "MsEdge"
            End If
        ElseIf IO.Directory.Exists(CStr(path)) Then
            result = baseName & " フォルダ"
        Else
            result = baseName & extension
        End If
        Return result
    End Function
    '======================================================================
    '   秒表示作成
    '======================================================================
    Private Function BuildTimeText(ByVal kind As Object, ByVal hour As Object, ByVal minute As Object, ByVal second As Object, ByVal month As Object, ByVal day As Object) As String
        Dim timeText As String
        Dim result As String
        result = ""
        timeText = ""
        ' Right("00" & n, 2) pads to two digits: 7 becomes "007" and then "07". A value of 100 or
        ' more keeps only its last two digits, so 123 gives "23".
        timeText = timeText & Microsoft.VisualBasic.Right("00" & hour, 2) & ":" '時
        timeText = timeText & Microsoft.VisualBasic.Right("00" & minute, 2) & ":" '分
        timeText = timeText & Microsoft.VisualBasic.Right("00" & second, 2) '秒
        ' kind is an Object, so each Case comparison against the ErrorCode values is late-bound.
        Select Case kind
            Case AppState.ErrorCode.AfterStartup
                result = ""
                ' Seconds are shown only when hour and minute are both zero. Minutes alone drop
                ' the seconds, and when hour and minute are both set the total is given in
                ' minutes: hour 1, minute 30 gives "起動後90分後".
                If hour = 0 And minute = 0 Then
                    result = "起動後" & second & "秒後"
                ElseIf hour = 0 Then
                    result = "起動後" & minute & "分後"
                ElseIf hour <> 0 Then
                    If minute = 0 Then
                        result = "起動後" & hour & "時間後"
                    Else
                        result = "起動後" & hour * 60 + minute & "分後"
                    End If
                End If
            Case AppState.ErrorCode.HourlyBefore
                result = ""
                ' Unlike the startup case, a nonzero hour shows hours only and drops the minutes:
                ' 2 h 15 min gives "毎時2時間前".
                If hour = 0 And minute = 0 Then
                    result = "毎時" & second & "秒前"
                ElseIf hour = 0 Then
                    result = "毎時" & minute & "分前"
                ElseIf hour <> 0 Then
                    result = "毎時" & hour & "時間前"
                End If
            Case AppState.ErrorCode.ResumeFromSleep '休止の復帰
                ' This zero-padded text is always replaced by one of the branches below, which
                ' ignore the hour. For example, minute 5 and second 0 gives "休止再開後 5分後".
                result = "休止後" & Microsoft.VisualBasic.Right("00" & minute, 2) & "分" & Microsoft.VisualBasic.Right("00" & second, 2) & "秒後"
                If minute = 0 And second = 0 Then
                    result = "休止再開後 0秒後"
                ElseIf minute = 0 Then
                    result = "休止再開後 " & second & "秒後"
                ElseIf second = 0 Then
                    result = "休止再開後 " & minute & "分後"
                Else
                    result = "休止再開後 " & minute & "分" & second & "秒後"
                End If

            Case AppState.ErrorCode.Error12 '毎月
                ' Zero means "every" for month and day; other values are shown as full-width
                ' digits. For example, month 0, day 15 and time 8:05:00 give "毎月 １５日 08:05:00".
                If month = 0 Then
                    result = "毎月"
                Else
                    result = StrConv(month, VbStrConv.Wide) & "月"
                End If
                If day = 0 Then
                    result = result & " / 毎日"
                Else
                    result = result & " " & StrConv(day, VbStrConv.Wide) & "日"
                End If
                result = result & " " & timeText
            Case AppState.ErrorCode.MouseIdle
                result = ""
                ' Same rules as the startup case: hour 0 and minute 3 gives "ﾏｳｽ未操作状態継続 3分後".
                If hour = 0 And minute = 0 Then
                    result = "ﾏｳｽ未操作状態継続 " & second & "秒後"
                ElseIf hour = 0 Then
                    result = "ﾏｳｽ未操作状態継続 " & minute & "分後"
                ElseIf hour <> 0 Then
                    If minute = 0 Then
                        result = "ﾏｳｽ未操作状態継続 " & hour & "時間後"
                    Else
                        result = "ﾏｳｽ未操作状態継続 " & hour * 60 + minute & "分後"
                    End If
                End If
            Case Else
                ' A kind that matches none of these leaves result empty, so the text returned is
                ' just " " plus the time, for example " 08:05:00".
                Select Case kind
                    Case AppState.ErrorCode.Daily
                        result = "毎日"
                    Case AppState.ErrorCode.Weekdays
                        result = "月～金"
                    Case AppState.ErrorCode.Sunday
                        result = "日曜日"
                    Case AppState.ErrorCode.Monday
                        result = "月曜日"
                    Case AppState.ErrorCode.Tuesday
                        result = "火曜日"
                    Case AppState.ErrorCode.Wednesday
                        result = "水曜日"
                    Case AppState.ErrorCode.Thursday
                        result = "木曜日"
                    Case AppState.ErrorCode.Friday
                        result = "金曜日"
                    Case AppState.ErrorCode.Saturday
                        result = "土曜日"
                    Case AppState.ErrorCode.Unused
                        result = "使わず"
                End Select
                result = result & " " & timeText
        End Select
        Return result
    End Function
    '======================================================================
    '   注意書き　サンプルオプション別
    '======================================================================
    Private Sub CheckSampleOption()
        WarningLabel.Text = ""
        Dim found As Boolean
        Dim engine As ScheduleEngine

        Dim lowerName As String '小文字を取り出し
        ' An unrecognised program keeps its short name with exeKind 0; only an empty ShortcutPath
        ' leaves exeName empty.
        Dim exeName As String = "" & AppState.ShortcutPath
        ' The lower-cased name is padded with spaces before its fixed-length prefix is taken;
        ' lower-casing also turns "Viewer" into "viewer" for the first test.
        lowerName = AppState.ShortcutPath.ToLower & "           "

        Dim ownerKind As Integer
        Dim exeKind As Integer = 0

        If Mid(lowerName, 1, 9) = "半透明viewer" Then
            exeName = "半透明Viewer"
            exeKind = 2
        End If


        ' The tests are independent, so if more than one matched, the last one would win.
        If Mid(lowerName, 1, 8) = "explorer" Then
            exeName = "Explorer"
            exeKind = 1
        End If


        If Mid(lowerName, 1, 6) = "簡易タイマー" Then
            exeName = "簡易タイマー"
            exeKind = 3
        End If


        If Mid(lowerName, 1, 8) = "wmplayer" Then
            exeName = "メディアプレーヤー"
            exeKind = 5
        End If

        If Mid(lowerName, 1, 9) = "メディアプレーヤー" Then
            exeName = "メディアプレーヤー"
            exeKind = 5
        End If

        If exeName = "" Then
            exeName = ""
            exeKind = 0
        End If


        ownerKind = 0

        engine = New ScheduleEngine
        found = False

        Dim index As Integer = 0
        Dim itemIndex As Integer
        Dim itemKind As Integer
        Dim itemText As String

        ' ExtendedItems is read in pairs with a stride of 4: text at index*4+2 and kind at
        ' index*4+1, so pass 0 reads items 2 and 1 and pass 1 reads items 6 and 5. Any exception,
        ' such as reading past the end, sets index to 10000 and ends the loop; otherwise at most
        ' 1001 pairs are read.
        Do
            itemIndex = index * 4 + 2
            Try
                itemText = CStr(engine.ExtendedItems(itemIndex))
                itemKind = CInt(engine.ExtendedItems(itemIndex - 1))
            Catch ex As Exception
                itemText = ""
                index = 10000
            End Try
            If itemText <> "" Then
                ' The raw text box values are compared, not the quoted or stripped labels. When
                ' several items match, the kind of the last match is kept.
                If (itemText = AppState.ArgumentsText Or itemText = AppState.IconPath) AndAlso itemKind <> exeKind Then ' サンプルオプション以外のチェック
                    found = True
                    ownerKind = itemKind
                End If
            End If
            index = index + 1

        Loop While index <= 1000

        Dim messageText As String
        For messageIndex As Integer = 0 To engine.MessageTexts.Length - 1
            messageText = engine.MessageTexts(messageIndex)
            If messageText <> "" Then
                ' A match here overrides any kind found in ExtendedItems, unless the program
                ' itself is kind 2.
                If (messageText = AppState.ArgumentsText Or messageText = AppState.IconPath) AndAlso exeKind <> 2 Then
                    found = True
                    ownerKind = 2 ' 半透明Viewer優先
                End If
            End If
        Next

        Dim playerOption As String
        playerOption = " /演奏開始20秒後終了"
        ' Checked last, so this fixed option text takes precedence over both earlier checks. It
        ' only applies when a program is given that is not kind 5.
        If playerOption = AppState.ArgumentsText Or playerOption = AppState.IconPath Then
            If exeName <> "" Then
                If exeKind <> 5 Then
                    found = True
                    ownerKind = 5 'メディアプレーヤー優先
                End If
            End If
        End If
        If found = True Then
            Dim ownerName As String
            ownerName = ""
            ' Only kinds 1, 2, 3 and 5 get a name; any other kind from ExtendedItems leaves
            ' ownerName empty in the warning.
            If ownerKind = 2 Then
                ownerName = "半透明Viewer"
            End If
            If ownerKind = 3 Then
                ownerName = "簡易タイマー"
            End If
            If ownerKind = 5 Then
                ownerName = "メディアプレーヤ"
            End If
            If ownerKind = 1 Then
                ownerName = "エクスプローラ"
            End If
            If exeName = "" Then
                exeName = "ＥＸＥなし"
            End If
            ' The message is split over two lines with CR LF.
            WarningLabel.Text = " このオプションは 「" & ownerName & " 」専用の初期サンプルオプションなので " & ChrW(&HD) & ChrW(&HA) & "「" & exeName & " 」で無理に使うと動作に支障がでる可能性があります "

        End If
    End Sub
End Class

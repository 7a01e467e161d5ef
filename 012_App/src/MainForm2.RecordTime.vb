' Turns the stored schedule time and its mode into the status line in Label13, and keeps the hour,
' minute and second spinners in step with the scheduled time. RefreshDisplay and DisplayItem read
' AppState.LastOpenedTime or one entry of AppState.SelectedEntries. They pick a prefix and unit
' captions by the mode number in AppState.OpenCount or the entry's AlphaLevel, and for relative
' modes they append a clock time read from dtBH after a ComputeNextRun call. SetTime writes
' _startHour, _startMinute, _startSecond and the spinners, and it and the three spinner handlers
' call ApplyScheduledTime; all four share the _isUpdating flag so that values written back into a
' spinner do not re-enter a handler. RefreshDisplay clears CurrentIndex at its end, so a caller
' must set it again before each call that should use an entry.
Partial Public Class MainForm2
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Rebuilds the status text from scratch on each call. It first normalizes the date fields,
    ''' then picks captions and a prefix by AppState.OpenCount. It then adds an absolute clock time
    ''' and, for hours 0 to 5, a form past 24 hours with the weekday or date it belongs to. The
    ''' results go to Label13, AppState.CurrentFolder and AppState.ShortcutTitle.
    ''' </summary>
    Public Sub RefreshDisplay()
        Dim strWrk As String
        '
        Dim strWARI As String
        Dim S_TIME As String
        Dim strH24 As String
        Dim strK_DATE As String
        ' Starts empty so that it holds a defined value when it is handed to ComputeNextRun.
        Dim strRDo_Date As String = ""
        Dim blnRes As Boolean
        '
        strWrk = ComboBox4.Text
        '
        S_TIME = Format(AppState.LastOpenedTime, "HH:mm:ss")
        strWARI = ""
        strH24 = ""
        Dim strSW As String = "" '曜日と括弧内初期化
        Dim dtW As Date = CDate("00:00:00")
        ' Cleared so that values from an earlier refresh never carry over; only branches taken
        ' when LastOpenedTime's hour is 0 to 5 set them again.
        AuxText = ""
        AuxTitle = ""
        '
        If _startDate.Year <> 2000 Then
            _startDate = DateAdd(DateInterval.Year, AppState.CachedIndex, _startDate)
            _targetDate = _startDate
            _targetDate = DateAdd(DateInterval.Year, Now.Year, _targetDate)
            _targetDate = DateAdd(DateInterval.Year, 0 - _startDate.Year, _targetDate) '年情報を外す
        End If
        ' dtW holds the shifted start date and is the date passed to ComputeNextRun for the
        ' current entry.
        dtW = _startDate
        ' Corrects _targetDate's year. A date one year behind moves forward one year, and year
        ' 2000 becomes 1 January of this year. Any other year steps back one year and is then
        ' forced to the current year if it still differs.
        If _targetDate.Year <> Now.Year Then '年情報が現在と異なる
            If _targetDate.Year + 1 = Now.Year Then  '次の年
                _targetDate = DateAdd(DateInterval.Year, 1, _targetDate)
            Else '間違いの場合 
                If _targetDate.Year <> 2000 Then
                    _targetDate = DateAdd(DateInterval.Year, -1, _targetDate)
                    If _targetDate.Year <> Now.Year Then '年情報が現在と異なる
                        _targetDate = DateAdd(DateInterval.Year, Now.Year - _targetDate.Year, _targetDate)
                    End If
                Else
                    '旧式日付のとき表示用の置き換え（2000年を今年に）
                    _targetDate = CDate(Now.Year & "/01/01 00:00:00")
                End If
            End If
        End If
        '
        If CurrentIndex >= 0 Then
            blnRes = AppState.SelectedEntries(CurrentIndex).Flag
            Call ComputeNextRun(CurrentIndex, blnRes, strRDo_Date, dtW, Now)
        End If
        ' Sets the unit captions beside the spinners. Modes 0 and 13 read as hours and minutes
        ' from now, mode 11 as minutes and seconds from now, and mode 1 as minutes and seconds
        ' before. Any other value shows a plain hour, minute and second clock.
        If AppState.OpenCount = 0 Then
            Label21.Text = "時間"
            Label20.Text = "分後"
            Label16.Text = ""
        ElseIf AppState.OpenCount = 13 Then
            Label21.Text = "時間"
            Label20.Text = "分後"
            Label16.Text = ""
        ElseIf AppState.OpenCount = 11 Then '休止復活はこれしかない
            Label21.Text = ""
            Label20.Text = "分"
            Label16.Text = "秒後"
        ElseIf AppState.OpenCount = 1 Then
            Label21.Text = ""
            Label20.Text = "分"
            Label16.Text = "秒前"
        Else
            Label21.Text = "時"
            Label20.Text = "分"
            Label16.Text = "秒"
        End If
        '
        If AppState.LastOpenedTime.Hour <= 5 Then '夜１２時から５時までは24時表記 -------------------------------
            strH24 = Strings.Right("00" & CStr(AppState.LastOpenedTime.Hour + 24), 2) & ":" & _
                                   Strings.Right("00" & CStr(AppState.LastOpenedTime.Minute), 2) & ":" & _
                                   Strings.Right("00" & CStr(AppState.LastOpenedTime.Second), 2)
            If AppState.OpenCount = 0 Then
            ElseIf AppState.OpenCount = 11 Then '休止復活はこれしかない
                strH24 = ""
            ElseIf AppState.OpenCount = 1 Then
            Else
                AuxTitle = strH24
            End If
            ' A weekday item, with "曜日" as its second and third characters, is replaced by the
            ' item one place earlier in ComboBox4, and "日" by "土曜日". This way a time past 24 hours
            ' is labelled with the day before.
            If Mid$(strWrk, 2, 2) = "曜日" Then
                Dim mintBase As Integer = (ComboBox4.SelectedIndex + 0) - 1
                strSW = ComboBox4.Items(mintBase)
                AuxText = strSW '曜日と括弧内
                If Mid$(strWrk, 1, 1) = "日" Then
                    strSW = "土曜日"
                    AuxText = "土曜日" '曜日と括弧内
                End If
            End If
            ' An item whose third character is "金", such as the "月_金" range, is shifted back one
            ' day to "日－木".
            If Mid$(strWrk, 3, 1) = "金" Then
                strSW = "日－木"
                AuxText = "日－木" '曜日と括弧内
            End If
        End If
        ' Each mode gets its own prefix and amount. In mode 0, 1 h 30 min gives "90分後" and 2 h 0
        ' min gives "2時間後".
        If AppState.OpenCount = 0 Then
            Select Case AppState.LastOpenedTime.Minute
                Case 0
                    S_TIME = CStr(AppState.LastOpenedTime.Hour) & "時間後"
                Case Else
                    S_TIME = CStr((AppState.LastOpenedTime.Hour * 60) + AppState.LastOpenedTime.Minute) & "分後"
            End Select
            strWrk = "本ｿﾌﾄ起動後"
        ElseIf AppState.OpenCount = 1 Then
            Select Case AppState.LastOpenedTime.Minute
                Case 0
                    S_TIME = CStr(AppState.LastOpenedTime.Second) & "秒前"
                Case Else
                    S_TIME = CStr(AppState.LastOpenedTime.Minute) & "分前"
            End Select
        ElseIf AppState.OpenCount = 11 Then '休止復活はこれしかない
            ' Mode 11 counts everything in seconds, so 2 min 5 s gives "125秒後"; the hour is not
            ' included.
            Dim intSYUKI_MT As Integer = (AppState.LastOpenedTime.Minute * 60) + AppState.LastOpenedTime.Second
            S_TIME = CStr(intSYUKI_MT) & "秒後"
            strWrk = "休止復活後"
        ElseIf AppState.OpenCount = 12 Then
            If ExtraFirst = 0 Then
                strWrk = "毎月"
            Else
                strWrk = StrConv(ExtraFirst, vbWide, 0) & "月"
            End If
            If Day = 0 Then
                strWrk = strWrk & "毎日"
            Else
                strWrk = strWrk & StrConv(Day, vbWide, 0) & "日"
            End If
            If AppState.LastOpenedTime.Hour <= 5 Then
                If ExtraFirst = 0 Then
                    ' In the every-month case the early-morning label uses the previous day
                    ' number, and Day 1 wraps to 31.
                    Dim intDD As Integer = Day - 1
                    If intDD <= 0 Then
                        intDD = 31
                    End If
                    strSW = "毎月" & StrConv(intDD, vbWide, 0) & "日"
                    AuxText = "毎月/" & CStr(intDD) '曜日と括弧内
                Else
                    ' Counts forward from _targetDate by ExtraFirst−1 months and Day−2 days. When
                    ' _targetDate is 1 January, month 3 day 5 lands on month 3 day 4, the day
                    ' before the chosen date. The text uses that month and a zero-padded day.
                    Dim dtMDWK As Date = _targetDate
                    dtMDWK = DateAdd(DateInterval.Month, (ExtraFirst - 1), dtMDWK)
                    dtMDWK = DateAdd(DateInterval.Day, ((Day - 1) - 1), dtMDWK)
                    strSW = StrConv(CStr(dtMDWK.Month), vbWide, 0) & "月" & StrConv(CStr(dtMDWK.Day), vbWide, 0) & "日"
                    AuxText = CStr(dtMDWK.Month) & "/" & Strings.Right("00" & CStr(dtMDWK.Day), 2) '曜日と括弧内
                    ' Reaches the same day as dtMDWK by adding Day−1 days and then subtracting one
                    ' day. For month 1 day 1 it is moved back one more year. Only its weekday is
                    ' used.
                    Dim dtMDWW As Date = _targetDate
                    If CurrentIndex <> -1 Then
                        dtMDWW = DateAdd(DateInterval.Month, (ExtraFirst - 1), dtMDWW)
                        dtMDWW = DateAdd(DateInterval.Day, (Day - 1), dtMDWW)
                    Else
                        dtMDWW = DateAdd(DateInterval.Month, (ExtraFirst - 1), dtMDWW)
                        dtMDWW = DateAdd(DateInterval.Day, (Day - 1), dtMDWW)
                    End If
                    dtMDWW = DateAdd(DateInterval.Day, -1, dtMDWW)
                    If ExtraFirst = 1 And Day = 1 Then
                        dtMDWW = DateAdd(DateInterval.Year, -1, dtMDWW)
                    End If
                    ' "ddd" gives the current culture's abbreviated weekday name. Its first
                    ' character is kept when the name is two or more characters long, and it is
                    ' appended to AuxText.
                    Dim strStmp As String = Format(dtMDWW, "ddd") '曜日３文字

                    If Len(strStmp) >= 2 Then
                        strStmp = Mid$(strStmp, 1, 1)
                    End If
                    AuxText = AuxText & strStmp '曜日と括弧内
                End If
            End If
        ElseIf AppState.OpenCount = 13 Then
            ' Mode 13 computes the same amount as mode 0 under a different prefix.
            Select Case AppState.LastOpenedTime.Minute
                Case 0
                    S_TIME = CStr(AppState.LastOpenedTime.Hour) & "時間後"
                Case Else
                    S_TIME = CStr((AppState.LastOpenedTime.Hour * 60) + AppState.LastOpenedTime.Minute) & "分後"
            End Select
            strWrk = "ﾏｳｽ未操作経過"
        End If
        '
        strK_DATE = ""
        ' In modes 0 and 1, CurrentIndex, a fresh Boolean and Now are passed to ComputeNextRun.
        ' The time in dtBH after the call becomes "(= hh:mm:ss", with a form past 24 hours for
        ' hours 0 to 5, and strK_DATE closes the bracket.
        If AppState.OpenCount = 0 Or AppState.OpenCount = 1 Then
            Dim blnW As Boolean = False
            Dim strW As String
            Dim dtBH As Date = Now
            Call ComputeNextRun(CurrentIndex, blnW, strW, _
                             dtBH, Now)
            '
            strWARI = Strings.Right("00" & CStr(dtBH.Hour), 2) & ":" & _
                                   Strings.Right("00" & CStr(dtBH.Minute), 2) & ":" & _
                                   Strings.Right("00" & CStr(dtBH.Second), 2)
            If dtBH.Hour <= 5 Then '夜１２時から５時までは24時表記 -----
                strH24 = Strings.Right("00" & CStr(dtBH.Hour + 24), 2) & ":" & _
                                       Strings.Right("00" & CStr(dtBH.Minute), 2) & ":" & _
                                       Strings.Right("00" & CStr(dtBH.Second), 2)
            Else
                strH24 = ""
            End If
            '
            strWARI = "(= " & strWARI
            strK_DATE = " )"
        ElseIf AppState.OpenCount = 11 Then '休止復活はこれしかない
            ' In mode 11 the moment shown is WarningStartTime plus LastOpenedTime's hours, minutes
            ' and seconds.
            Dim dt休止計算日時 As Date = AppState.WarningStartTime
            dt休止計算日時 = DateAdd(DateInterval.Hour, AppState.LastOpenedTime.Hour, dt休止計算日時)
            dt休止計算日時 = DateAdd(DateInterval.Minute, AppState.LastOpenedTime.Minute, dt休止計算日時)
            dt休止計算日時 = DateAdd(DateInterval.Second, AppState.LastOpenedTime.Second, dt休止計算日時)
            strWARI = Strings.Right("00" & CStr(dt休止計算日時.Hour), 2) & ":" & _
                                   Strings.Right("00" & CStr(dt休止計算日時.Minute), 2) & ":" & _
                                   Strings.Right("00" & CStr(dt休止計算日時.Second), 2)
            If dt休止計算日時.Hour <= 5 Then '夜１２時から５時までは24時表記 -----
                strH24 = Strings.Right("00" & CStr(dt休止計算日時.Hour + 24), 2) & ":" & _
                                       Strings.Right("00" & CStr(dt休止計算日時.Minute), 2) & ":" & _
                                       Strings.Right("00" & CStr(dt休止計算日時.Second), 2)
            Else
                strH24 = ""
            End If
            '
            strWARI = "(= " & strWARI
            strK_DATE = " )"
            ' When StartTime and WarningStartTime lie less than 30 seconds apart in either
            ' direction, the absolute time and its brackets are dropped, leaving only the relative
            ' amount.
            If Math.Abs(DateDiff(DateInterval.Second, AppState.StartTime, AppState.WarningStartTime)) < 30 Then
                strWARI = ""
                strH24 = ""
                strK_DATE = ""
            End If
        ElseIf AppState.OpenCount = 13 Then
            ' Mode 13 measures from AppState.LastActivityTime in the same way.
            Dim dt計算日時 As Date = AppState.LastActivityTime
            dt計算日時 = DateAdd(DateInterval.Hour, AppState.LastOpenedTime.Hour, dt計算日時)
            dt計算日時 = DateAdd(DateInterval.Minute, AppState.LastOpenedTime.Minute, dt計算日時)
            dt計算日時 = DateAdd(DateInterval.Second, AppState.LastOpenedTime.Second, dt計算日時)
            strWARI = Strings.Right("00" & CStr(dt計算日時.Hour), 2) & ":" & _
                                   Strings.Right("00" & CStr(dt計算日時.Minute), 2) & ":" & _
                                   Strings.Right("00" & CStr(dt計算日時.Second), 2)
            If dt計算日時.Hour <= 5 Then '夜１２時から５時までは24時表記 -----
                strH24 = Strings.Right("00" & CStr(dt計算日時.Hour + 24), 2) & ":" & _
                                       Strings.Right("00" & CStr(dt計算日時.Minute), 2) & ":" & _
                                       Strings.Right("00" & CStr(dt計算日時.Second), 2)
            Else
                strH24 = ""
            End If
            '
            strWARI = "(= " & strWARI
            strK_DATE = " )"
        End If
        '
        If strWrk = "起動後" And S_TIME = "0分後" Then
            S_TIME = "1分後"
        End If
        ' Label13 shows the prefix, the amount, two spaces and the absolute time. The part past 24
        ' hours is added with strSW only when strH24 is set, and the closing bracket goes last.
        Label13.Text = strWrk & " " & S_TIME & "  " & strWARI
        If strH24 <> "" Then
            Label13.Text = Label13.Text & " ( " & strSW & " " & strH24 & " )"
        End If
        Label13.Text = Label13.Text & strK_DATE '追加文
        '
        AppState.CurrentFolder = strWrk & " " & S_TIME
        '
        AppState.ShortcutTitle = strWrk & " " & S_TIME
        ' Reset after use, so a later call skips the entry lookup at the top unless CurrentIndex
        ' is set again.
        CurrentIndex = -1
    End Sub
    '
    Private Sub DisplayItem(ByVal Index As Object)
        ' Shows one entry. UsageCount, Rank and SortIndex are padded into hh:mm:ss; Right of "00"
        ' plus the value keeps the last two digits, so 5 gives "05" and 123 gives "23". AlphaLevel
        ' picks the prefix, and levels 0 and 1 also get a relative amount and a clock time.
        Dim i_strR As String
        Dim strWARI As String = ""
        Dim S_TIME As String
        Dim i As Integer
        Dim i2 As Integer
        '
        S_TIME = Strings.Right("00" & AppState.SelectedEntries(Index).UsageCount, 2) & ":" & _
                                Strings.Right("00" & AppState.SelectedEntries(Index).Rank, 2) & ":" & _
                                Strings.Right("00" & AppState.SelectedEntries(Index).SortIndex, 2)
        '
        i = AppState.SelectedEntries(Index).AlphaLevel
        Select Case i
            Case 2
                i_strR = "毎日"
            Case 1
                i_strR = "毎時"
                i2 = AppState.SelectedEntries(Index).Rank
                If i2 = 0 Then
                    S_TIME = CStr(AppState.SelectedEntries(Index).SortIndex) & "秒前"
                Else
                    S_TIME = CStr(AppState.SelectedEntries(Index).Rank) & "分前"
                End If
            Case 0
                i_strR = "起動後"
                i2 = AppState.LastOpenedTime.Minute
                If i2 = 0 Then
                    S_TIME = CStr(AppState.SelectedEntries(Index).UsageCount) & "時間後"
                Else
                    S_TIME = CStr((AppState.SelectedEntries(Index).UsageCount * 60) + AppState.SelectedEntries(Index).Rank) & "分後"
                End If
            Case 3
                i_strR = "月_金"
            Case 4
                i_strR = "日曜日"
            Case 5
                i_strR = "月曜日"
            Case 6
                i_strR = "火曜日"
            Case 7
                i_strR = "水曜日"
            Case 8
                i_strR = "木曜日"
            Case 9
                i_strR = "金曜日"
            Case 10
                i_strR = "土曜日"
        End Select
        ' At level 0 the amount is in hours when LastOpenedTime's minute is zero, and otherwise
        ' UsageCount×60+Rank minutes, so 1 and 30 give "90分後". At level 1 it is SortIndex seconds
        ' when Rank is 0, and Rank minutes otherwise.
        If i = 0 Then
            Select Case AppState.LastOpenedTime.Minute
                Case 0
                    S_TIME = CStr(AppState.SelectedEntries(Index).UsageCount) & "時間後"
                Case Else
                    S_TIME = CStr((AppState.SelectedEntries(Index).UsageCount * 60) + AppState.SelectedEntries(Index).Rank) & "分後"
            End Select
        ElseIf i = 1 Then
            i2 = AppState.SelectedEntries(Index).Rank
            If i2 = 0 Then
                S_TIME = CStr(AppState.SelectedEntries(Index).SortIndex) & "秒前"
            Else
                S_TIME = CStr(AppState.SelectedEntries(Index).Rank) & "分前"
            End If
        End If
        '
        If i = 0 Or i = 1 Then
            Dim blnW As Boolean = False
            Dim strW As String
            Dim dtBH As Date = Now
            Call ComputeNextRun(Index, blnW, strW, _
                             dtBH, Now)
            strWARI = Strings.Right("00" & CStr(dtBH.Hour), 2) & ":" & _
                                   Strings.Right("00" & CStr(dtBH.Minute), 2) & ":" & _
                                   Strings.Right("00" & CStr(dtBH.Second), 2)
            strWARI = "(= " & strWARI & ")"
        End If
        '
        If i_strR = "起動後" And S_TIME = "0分後" Then
            S_TIME = "1分後"
        End If
        Label13.Text = i_strR & " " & S_TIME & "  " & strWARI
        '
        AppState.CurrentFolder = i_strR & " " & S_TIME
    End Sub
    '
    Public Sub SetTime(ByVal dtTime As Date)
        ' Raising the flag first makes the three ValueChanged handlers return at once while the
        ' spinners are set. As a result ApplyScheduledTime runs only once, here, and the handlers'
        ' duplicate check and button updates are skipped.
        _isUpdating = True '更新中フラグオン
        _startHour = dtTime.Hour
        _startMinute = dtTime.Minute
        _startSecond = dtTime.Second

        ' NumericUpDown2 holds hours, NumericUpDown1 minutes and NumericUpDown3 seconds, matching
        ' the handlers below.
        NumericUpDown2.Value = _startHour
        NumericUpDown1.Value = _startMinute
        NumericUpDown3.Value = _startSecond

        ApplyScheduledTime()

        _isUpdating = False '更新中フラグオフ
    End Sub

    ''' <summary>
    ''' Combines today's date with the stored hour, minute and second by having CDate parse a "y/m/d
    ''' h:m:s" string. A result with a year below 2000 is shifted by AppState.CachedIndex years.
    ''' </summary>
    Private Function BuildDateTime() As Date
        Dim dtWork As Date
        dtWork = CDate(CStr(Now.Year) & "/" & CStr(Now.Month) & "/" & CStr(Now.Day) & " " & _
                       CStr(_startHour) & ":" & CStr(_startMinute) & ":" & CStr(_startSecond))
        If dtWork.Year < 2000 Then
            dtWork = DateAdd(DateInterval.Year, AppState.CachedIndex, dtWork)
        End If
        Return dtWork
    End Function

    '
    '月日用時間スピン上下
    Private Sub HourChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NumericUpDown2.ValueChanged
        ' Nothing happens while AppState.AutoSaveEnabled is set. _isUpdating stops re-entry,
        ' because assigning the spinner's Value inside this handler raises ValueChanged again.
        If AppState.AutoSaveEnabled Then Exit Sub
        If _isUpdating Then Exit Sub
        _isUpdating = True '更新中フラグオン
        '
        If NumericUpDown2.Value = 24 Then
            NumericUpDown2.Value = 0
        Else
        End If
        If NumericUpDown2.Value = -1 Then
            NumericUpDown2.Value = 23
        Else
        End If
        '
        Call ApplyScheduledTime()
        ' A duplicate disables both buttons. Without one, only C起動ボタン is re-enabled, and C終了 is
        ' left as it is.
        Dim b_D As Boolean = IsDuplicateEntry()
        If b_D Then
            C起動ボタン.Enabled = False
            C終了.Enabled = False
        Else
            C起動ボタン.Enabled = True
        End If
        '
        If AppState.RepeatLimit = 13 Then _lastChangeTime = Now
        '
        _isUpdating = False '更新中フラグオフ
    End Sub
    '
    Private Sub MinuteChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NumericUpDown1.ValueChanged
        If AppState.AutoSaveEnabled Then Exit Sub
        If _isUpdating Then Exit Sub
        _isUpdating = True '更新中フラグオン
        '
        If NumericUpDown1.Value = 60 Then
            NumericUpDown1.Value = 0
        Else
        End If
        If NumericUpDown1.Value = -1 Then
            NumericUpDown1.Value = 59
        Else
        End If
        '分単位で戻った時
        Try
            ' With one entry or fewer, or if the array cannot be read, nothing after the wrap
            ' runs, and the flag is lowered for the next change.
            If AppState.SelectedEntries.Length <= 1 Then _isUpdating = False : Exit Sub
        Catch ex As Exception
            _isUpdating = False : Exit Sub
        End Try
        Call ApplyScheduledTime()
        Dim b_D As Boolean = IsDuplicateEntry()
        If b_D Then
            C起動ボタン.Enabled = False
            C終了.Enabled = False
        Else
            C起動ボタン.Enabled = True
        End If
        If AppState.RepeatLimit = 13 Then _lastChangeTime = Now
        _isUpdating = False '更新中フラグオフ
        '
    End Sub
    '
    Private Sub SecondChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NumericUpDown3.ValueChanged
        If AppState.AutoSaveEnabled Then Exit Sub
        If _isUpdating Then Exit Sub
        _isUpdating = True '更新中フラグオン
        '
        If NumericUpDown3.Value = 60 Then
            NumericUpDown3.Value = 0
        Else
        End If
        If NumericUpDown3.Value = -1 Then
            NumericUpDown3.Value = 59
        Else
        End If
        '
        Call ApplyScheduledTime()
        Dim b_D As Boolean = IsDuplicateEntry()
        If b_D Then
            C起動ボタン.Enabled = False
            C終了.Enabled = False
        Else
            C起動ボタン.Enabled = True
        End If
        '
        If AppState.RepeatLimit = 13 Then _lastChangeTime = Now
        '
        _isUpdating = False '更新中フラグオフ
    End Sub
End Class

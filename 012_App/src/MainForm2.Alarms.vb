' Form handlers for the entry list, plus the scan that decides when entries next fire. Check-all,
' pin and reload change the entries in AppState.SelectedEntries or rebuild them, then repaint the
' affected controls. RefreshSchedule3 drives EvaluateAlarms, which makes three passes over
' SelectedEntries. The first sets AppState.IsDirty. The second computes each entry's next time and
' keeps the soonest in EndTime and PendingEntry. The third sets IsSwitch on entries due at that
' time. An entry whose Arguments, WorkingFolder, IconFilePath and Category are all empty counts as
' blank: check-all passes over it and the third pass never switches it on.
Option Strict Off

Imports System.Threading

Partial Public Class MainForm2
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' After a Yes, sets IsDefault on each non-blank entry; blank entries keep whatever IsDefault
    ''' they already had.
    ''' </summary>
    Private Sub CheckAllItems(ByVal as1 As Object, ByVal by As System.EventArgs) Handles fag.Click
        If AppState.ShowMessage("全項目のチェックをいれますか", MsgBoxStyle.YesNo) = MsgBoxResult.No Then
            Exit Sub
        End If

        For i As Integer = 0 To AppState.SelectedEntries.Length - 1
            Dim 空F As Boolean = False
            If AppState.SelectedEntries(i).Arguments = "" AndAlso AppState.SelectedEntries(i).WorkingFolder = "" AndAlso AppState.SelectedEntries(i).IconFilePath = "" AndAlso AppState.SelectedEntries(i).Category = "" Then
                空F = True
            End If
            If Not 空F Then
                AppState.SelectedEntries(i).IsDefault = True
            End If
        Next
        ' The list is repainted and RefreshSchedule runs after every IsDefault change, so the
        ' schedule sees the new checks.
        NeedsRefresh = True
        Me.ewt.Refresh()
        RefreshSchedule
    End Sub



    ''' <summary>
    ''' Copies the ExeMinimizeMenuItem check into IsPinned of the entry at AppState.SelectedRow, and
    ''' does nothing while AppState.IsSuspended is set.
    ''' </summary>
    Private Sub SetCurrentItemChecked(ByVal as1 As Object, ByVal by As System.EventArgs)
        If AppState.IsSuspended Then Exit Sub

        If ExeMinimizeMenuItem.Checked Then
            AppState.SelectedEntries(AppState.SelectedRow).IsPinned = True
        Else
            AppState.SelectedEntries(AppState.SelectedRow).IsPinned = False
        End If
        ewt.Refresh()
    End Sub

    ''' <summary>
    ''' The tab control, ewq and eye stay disabled through all the load steps, which run in this
    ''' order, and come back only after the row is reselected and the pages repainted.
    ''' </summary>
    Private Sub ReloadItems(ByVal as1 As Object, ByVal by As System.EventArgs) Handles fhp.Click
        Me.MainTabControl.Enabled = False
        Me.ewq.Enabled = False
        Me.eye.Enabled = False
        LoadShortcutMenus
        ResolveReferences
        Me.ewq.Enabled = False
        RefreshEntries
        ReloadEntries
        ResetEntryStates
        SaveSettings
        SelectEntry(AppState.SelectedRow)
        Me.ewp.Refresh()
        Me.ewr.Refresh()
        Me.ThirdTabPage.Refresh()
        Me.ewq.Enabled = True
        Me.eye.Enabled = True
        Me.MainTabControl.Enabled = True
    End Sub


    ''' <summary>
    ''' Each EvaluateAlarms call runs with _isRefreshing2 set. Before Launched the scan returns at
    ''' once, so only NeedsRefresh is cleared. After launch, TimerInstance.dxj runs between two
    ''' scans.
    ''' </summary>
    Sub RefreshSchedule3()
        _isRefreshing2 = True
        EvaluateAlarms
        _isRefreshing2 = False

        If Not Launched Then
            NeedsRefresh = False
            Exit Sub
        End If
        _isRefreshing2 = True
        AppState.TimerInstance.dxj()
        EvaluateAlarms
        _isRefreshing2 = False
        NeedsRefresh = False
    End Sub
    Private Sub EvaluateAlarms()
        Dim バックアップ鳴動時刻 As DateTime
        Dim 今In As DateTime = Now
        Dim j As Integer

        ' Converting Now through CStr and CDate drops the fractional seconds, so 今In is a whole
        ' second; a clock year below 2000 is moved forward by CachedIndex years.
        Dim 現在時刻 As String = CStr(Now)
        今In = CDate(現在時刻)
        If 今In.Year < 2000 Then
            今In = DateAdd(DateInterval.Year, AppState.CachedIndex, 今In)
        End If

        ' Nothing is scanned before launch, and _pendingState is then left unchanged.
        If Not Launched Then
            Exit Sub
        End If


        Dim 予備カウント As Integer
        If AppState.IsWarningSent Then 予備カウント = 0

        Static _isScanning As Boolean = False
        ' A second call during a scan returns at once; the flag clears when the scan ends, even
        ' if it ends with an exception.
        If _isScanning Then
            Exit Sub
        End If
        Do While _isScanning
            Thread.Sleep(100)
        Loop
        _isScanning = True
        Try

        ' IsDirty ends True when any AlphaLevel 13 entry is checked, and False otherwise,
        ' including for an empty list.
        Dim 予鈴Fa As Boolean = False
        For j = 0 To AppState.SelectedEntries.Length - 1
            Dim 区分 As Integer = AppState.SelectedEntries(j).AlphaLevel
            Select Case 区分
                Case Is = 13
                    Dim 存在F As Boolean = AppState.SelectedEntries(j).IsDefault
                    If 存在F Then
                        予鈴Fa = True
                    End If
                Case Else
            End Select
        Next
        AppState.IsDirty = 予鈴Fa

        ' _lastAlertState survives between calls, so only a change in IsDirty since the previous
        ' scan enters this block.
        Static _lastAlertState As Boolean = False
        If _lastAlertState <> AppState.IsDirty Then
            _lastAlertState = AppState.IsDirty
            If AppState.IsDirty Then
            Else
                ''予鈴フラグが消えた時
            End If
        End If

        ' Starting values for two minimum searches; an entry wins only with a smaller positive
        ' gap, so a gap this large never sets EndTime or StartedAt.
        Dim 残時間 As Integer = 2764799, 次残時間 As Integer = 2764799

        Dim 現在の曜日 As System.DayOfWeek = AppState.StartTime.DayOfWeek
        For j = 0 To AppState.SelectedEntries.Length - 1
            ' Joins UsageCount, Rank and SortIndex with colons, e.g. 5, 2 and 0 give "5:2:0"; it
            ' is passed to ComputeNextRun and used as message text.
            Dim フリーヘッダー As String = AppState.SelectedEntries(j).UsageCount.ToString & ":" & AppState.SelectedEntries(j).Rank.ToString & ":" & AppState.SelectedEntries(j).SortIndex.ToString
            Dim 省略鳴動中F As Boolean = False
            Dim 単独鳴動中F As Boolean = False
            ' AlphaLevel 14 entries are unchecked on every pass, so they can never take the
            ' trigger branch below.
            If AppState.SelectedEntries(j).AlphaLevel = 14 Then
                '中断キャンセル時
                AppState.SelectedEntries(j).IsDefault = False
            End If
            ' Holds the last AlphaLevel 3 entry met so far in array order.
            If AppState.SelectedEntries(j).AlphaLevel = 3 Then
                _lastTypeThreeEntry = AppState.SelectedEntries(j)
            End If

            ' With SkipStartupTasks, AlphaLevel 0 entries keep their CreatedAt, LastRunAt,
            ' UpdatedAt and IsLocked from before, though the third pass still sets their IsSwitch.
            If SkipStartupTasks Then
                If AppState.SelectedEntries(j).AlphaLevel = 0 Then
                    Continue For
                End If
            End If

            Call ClearState()
            ' LastRunAt gets 次Ou as it stands after ComputeNextRun, before any lead below is
            ' applied.
            Dim 次Ou As DateTime = AppState.SelectedEntries(j).CreatedAt
            ComputeNextRun(j, 省略鳴動中F, フリーヘッダー, 次Ou, 今In)   ''鳴動中判定F
            AppState.SelectedEntries(j).LastRunAt = 次Ou
            Dim 鳴動時間 As Integer
            Dim 鳴動番号 As Integer = AppState.SelectedEntries(j).Width
            鳴動時間 = AppState.MenuItems(鳴動番号).Weight
            Select Case AppState.SelectedEntries(j).AlphaLevel
                Case 0, 11, 13
                    鳴動時間 = 0
            End Select
            ' Unchecked entries get a fixed UpdatedAt of 2000/01/01 moved by CachedIndex years.
            If Not AppState.SelectedEntries(j).IsDefault Then
                Dim 無効設定時鳴動時刻間隔フィルター前日時刻 As DateTime
                無効設定時鳴動時刻間隔フィルター前日時刻 = CDate("2000/01/01 00:00:00")
                無効設定時鳴動時刻間隔フィルター前日時刻 = DateAdd(DateInterval.Year, AppState.CachedIndex, 無効設定時鳴動時刻間隔フィルター前日時刻)
                AppState.SelectedEntries(j).UpdatedAt = 無効設定時鳴動時刻間隔フィルター前日時刻
            Else

                バックアップ鳴動時刻 = 次Ou
                ' With IsLocked, the time is pulled earlier by IntervalSeconds, plus 2 more for
                ' AlphaLevel 0 and 11, unless that lands at or before StartTime. E.g.
                ' IntervalSeconds 30 and 次Ou 09:00:00 give 08:59:28 for level 0 and 08:59:30 for
                ' others.
                If AppState.IsLocked Then
                    Select Case AppState.SelectedEntries(j).AlphaLevel
                        Case 0, 11
                            ''1月1日空き予備

                    End Select
                    Dim 強制鳴動時刻 As DateTime = 次Ou
                    Dim 零秒前予備 As DateTime = DateAdd(DateInterval.Second, 0 - AppState.IntervalSeconds - 2, 次Ou)
                    If DateTime.Compare(零秒前予備, AppState.StartTime) = 0 Then
                        強制鳴動時刻 = 次Ou
                    ElseIf DateTime.Compare(零秒前予備, AppState.StartTime) <= 0 Then
                        強制鳴動時刻 = 次Ou
                    Else
                        Select Case AppState.SelectedEntries(j).AlphaLevel
                            Case 0, 11
                                強制鳴動時刻 = DateAdd(DateInterval.Second, 0 - AppState.IntervalSeconds - 2, 次Ou)
                            Case Else
                                強制鳴動時刻 = DateAdd(DateInterval.Second, 0 - AppState.IntervalSeconds - 0, 次Ou)
                        End Select
                    End If
                    ' The earlier time is kept only if it is still more than 5 seconds after the
                    ' clock: 08:59:28 is kept at 08:59:00 but dropped at 08:59:25.
                    If DateTime.Compare(強制鳴動時刻, DateAdd(DateInterval.Second, 5, Now)) > 0 Then
                        次Ou = 強制鳴動時刻
                    End If
                End If
            End If



            '各データの残時間(秒)
            If AppState.SelectedEntries(j).AlphaLevel = 11 OrElse AppState.SelectedEntries(j).AlphaLevel = 13 Then
                '中断キャンセル時
                '予鈴時報なら何もしない
                '予鈴鳴動中
            Else
                Dim 各データ鳴動中F As Boolean = False

                ' Measured from 今In, so an entry due in the current second or earlier counts as
                ' ringing.
                Dim d1 As Long = DateDiff(DateInterval.Second, 今In, 次Ou)
                If d1 > 0 Then
                    各データ鳴動中F = False
                Else
                    各データ鳴動中F = True
                End If

                ' A not-yet-due entry whose ExpiresAt has passed still counts as ringing when
                ' ExpiresAt and UpdatedAt are equal or 11 to 599 seconds apart. A gap of 1 to 10
                ' seconds leaves it False, and 600 or more forces False.
                If Not 各データ鳴動中F Then
                    '鳴動中補正処理
                    Dim 表示間隔時間 As Long
                    Dim dt1 As DateTime = AppState.SelectedEntries(j).ExpiresAt
                    Dim dt2 As DateTime = AppState.SelectedEntries(j).UpdatedAt
                    表示間隔時間 = Math.Abs(DateDiff(DateInterval.Second, dt1, dt2))
                    If dt1 < 今In Then
                        If 表示間隔時間 >= 10 * 60 Then
                            各データ鳴動中F = False
                        ElseIf 表示間隔時間 > 10 Then
                            各データ鳴動中F = True
                        ElseIf 表示間隔時間 = 0 Then
                            各データ鳴動中F = True
                        End If
                    End If
                End If

                AppState.SelectedEntries(j).IsLocked = 各データ鳴動中F
            End If


            Dim 鳴動不可行F As Boolean = False
            If AppState.SelectedEntries(j).Arguments = "" AndAlso AppState.SelectedEntries(j).WorkingFolder = "" AndAlso AppState.SelectedEntries(j).IconFilePath = "" AndAlso AppState.SelectedEntries(j).Category = "" Then
                鳴動不可行F = True
            End If
            If Not 鳴動不可行F Then
                ' Only checked entries with 省略鳴動中F set get a new trigger time here. The branch
                ' always ends with Continue For, so CreatedAt keeps 次Ou instead of the far-future
                ' reset.
                If 省略鳴動中F Then
                    If AppState.SelectedEntries(j).IsDefault Then
                        Dim 強制鳴動時刻 As DateTime = 次Ou

                        Call ClearState()

                        AppState.SelectedEntries(j).CreatedAt = 次Ou
                        Dim 鳴動時刻間隔フィルター時間 As Integer
                        Dim 再鳴動時間 As Integer
                        ' The lead comes from MenuItems at the entry's Width; AlphaLevel 0, 11 and
                        ' 13 get none.
                        Dim 再鳴動番号 As Integer = AppState.SelectedEntries(j).Width
                        再鳴動時間 = AppState.MenuItems(再鳴動番号).Weight
                        Select Case AppState.SelectedEntries(j).AlphaLevel
                            Case 0, 11, 13
                                再鳴動時間 = 0
                        End Select
                        鳴動時刻間隔フィルター時間 = 再鳴動時間
                        ' The lead of Weight seconds is dropped when it would fall before StartTime,
                        ' e.g. 08:00:00 with Weight 60 gives UpdatedAt 07:59:00.
                        Dim 零秒前予備 As DateTime = DateAdd(DateInterval.Second, 0 - 鳴動時刻間隔フィルター時間, 次Ou)
                        If DateTime.Compare(零秒前予備, AppState.StartTime) < 0 Then
                            鳴動時刻間隔フィルター時間 = 0
                        End If
                        Dim 次鳴動時刻間隔フィルター処理後時刻 As DateTime = DateAdd(DateInterval.Second, 0 - 鳴動時刻間隔フィルター時間, 次Ou)
                        AppState.SelectedEntries(j).UpdatedAt = 次鳴動時刻間隔フィルター処理後時刻
                        次Ou = 次鳴動時刻間隔フィルター処理後時刻
                        _entryTime = Now
                        If AppState.SelectedEntries(j).AlphaLevel = 3 Then
                            _latestTypeThreeEntry = AppState.SelectedEntries(j)
                            _previousTypeThreeEntry = _lastTypeThreeEntry
                        End If

                        ' AlphaLevel 13 entries compete only among themselves, through 次残時間 and
                        ' StartedAt, and never become PendingEntry.
                        If AppState.SelectedEntries(j).AlphaLevel = 13 Then
                            Dim sa As Long = DateDiff(DateInterval.Second, Now, 次Ou)
                            If sa > 0 Then
                                If 次残時間 > sa Then
                                    次残時間 = sa
                                    AppState.StartedAt = 次Ou
                                End If
                            End If
                            Continue For
                        End If
                        ' Archived entries and times at or before Now are never chosen. The strict
                        ' comparison keeps the lower index on ties. LastStopTime takes the time
                        ' from before the IsLocked lead.
                        If Not AppState.SelectedEntries(j).IsArchived Then
                            If 単独鳴動中F Then MsgBox(フリーヘッダー & vbNewLine & 次Ou & "")
                            Dim d1 As Long = DateDiff(DateInterval.Second, Now, 次Ou)
                            If d1 > 0 Then
                                If 残時間 > d1 Then
                                    残時間 = d1
                                    AppState.EndTime = 次Ou
                                    AppState.LastStopTime = バックアップ鳴動時刻

                                    AppState.PendingEntry = AppState.SelectedEntries(j)
                                    AppState.UnknownStateCode = j
                                End If
                            End If
                        End If
                        Continue For
                    End If
                ElseIf AppState.SelectedEntries(j).AlphaLevel = 11 OrElse AppState.SelectedEntries(j).AlphaLevel = 1 Then
                    ' AlphaLevel 11 and 1 entries without 省略鳴動中F keep their CreatedAt rather than
                    ' being reset.
                    Continue For
                End If
            End If
            ' Reached by blank entries, by entries with 省略鳴動中F set but unchecked, and by other
            ' unflagged levels; all get CreatedAt 3999/01/15.
            Dim 前日時刻 As DateTime = CDate("3999/01/15 00:00:00")
            If 前日時刻.Year <> 3999 Then
                前日時刻 = DateAdd(DateInterval.Year, AppState.CachedIndex, 前日時刻)
            End If
            AppState.SelectedEntries(j).CreatedAt = 前日時刻
            Call ClearState()
        Next
        For j = 0 To AppState.SelectedEntries.Length - 1
            Dim 鳴動不可行F As Boolean = False
            If AppState.SelectedEntries(j).Arguments = "" AndAlso AppState.SelectedEntries(j).WorkingFolder = "" AndAlso AppState.SelectedEntries(j).IconFilePath = "" AndAlso AppState.SelectedEntries(j).Category = "" Then
                鳴動不可行F = True
            End If

            If Not 鳴動不可行F Then
                Call ClearState()

                ' Every non-blank entry whose UpdatedAt equals EndTime is switched on, not only
                ' PendingEntry; with ConfirmOnExit, archived ones are excluded. EndTime changes
                ' only when an entry wins a pass, so without a winner it keeps its earlier value.
                If DateTime.Compare(AppState.SelectedEntries(j).UpdatedAt, AppState.EndTime) = 0 And ((AppState.ConfirmOnExit And AppState.SelectedEntries(j).IsArchived = False) Or AppState.ConfirmOnExit = False) Then
                    AppState.SelectedEntries(j).IsSwitch = True
                Else
                    Dim 強制鳴動格針F As Boolean = False
                    ' An unlocked AlphaLevel 11 entry whose UpdatedAt lies strictly within 10
                    ' seconds of _lastCheckTime keeps its IsSwitch. With 09:00:00, 09:00:09 keeps
                    ' it and 09:00:10 clears it.
                    If AppState.SelectedEntries(j).AlphaLevel = 11 AndAlso AppState.SelectedEntries(j).IsLocked = False Then
                        Dim 比較下限 As DateTime = DateAdd(DateInterval.Second, -10, _lastCheckTime)
                        Dim 比較上限 As DateTime = DateAdd(DateInterval.Second, 10, _lastCheckTime)
                        Dim 検査対象 As DateTime = AppState.SelectedEntries(j).UpdatedAt
                        If 比較下限 < 検査対象 And 検査対象 < 比較上限 Then
                            強制鳴動格針F = True
                        End If
                    End If
                    If Not 強制鳴動格針F Then
                        AppState.SelectedEntries(j).IsSwitch = False
                    End If
                End If
            Else
                AppState.SelectedEntries(j).IsSwitch = False
            End If
        Next

        UpdateNextTriggers
        Finally
            _isScanning = False
        End Try
        ' Runs only when the scan completes normally; early returns and exceptions leave
        ' _pendingState unchanged.
        _pendingState = False
    End Sub

End Class

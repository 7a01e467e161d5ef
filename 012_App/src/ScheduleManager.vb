' Keeps the shared launch-entry table in AppState.SelectedEntries in step with three lookup arrays
' that entries point into by index: Width into MenuItems (executables), Height into
' AlternateMenuItems (files or folders), and PositionX and PositionY into ScheduleRules (before
' and after commands). RebuildSortOrder turns several entry fields into dense ranks stored in
' WindowBoundsList, ApplySortMode folds those ranks into one display order, and BuildDisplayLabels
' fits each label to its column width. Other methods check the disk and swap icons, merge
' duplicates that point into another copy of the application folder, repoint paths after that
' folder moves, and flag records that ran close together in time. All state lives in AppState and
' the main form. Every removal through RemoveEntryAt reruns RebuildSortOrder and ApplySortMode so
' that the rank slots and reference counts match the shortened array.
Imports System.IO

Public Class ScheduleManager

    ''' <summary>
    ''' Cleared at the start of each RefreshItemState pass that gets past the AutoSaveEnabled check,
    ''' and set True when any executable or file item's found state flipped during that pass; public
    ''' so a caller can read it after the call.
    ''' </summary>
    Public Changed As Boolean = False
    ''' <summary>
    ''' Milliseconds spent in ClassifyRecords, built from the minute, second and millisecond parts
    ''' of the start and end times.
    ''' </summary>
    Private _classifyElapsedMs As Integer
    ''' <summary>
    ''' Milliseconds spent in MarkRelatedRecords, built the same way as _classifyElapsedMs.
    ''' </summary>
    Private _markElapsedMs As Integer

    ''' <summary>
    ''' Builds up to six rank passes, each with the same four steps: map every entry to a key,
    ''' collect the distinct keys, sort them ascending, and store each entry's index in that sorted
    ''' list. The ranks go into the Left, WidthValue, Top, Right and Bottom fields of
    ''' WindowBoundsList, with Left overwritten when counting is on. The method then flags built-in
    ''' menu items, file items and command rules, and refreshes the reference counts.
    ''' </summary>
    Public Sub RebuildSortOrder()
        Dim I As Integer
        Dim I2 As Integer
        Dim I3 As Integer
        Dim No As Integer
        Dim Last As Integer
        Dim FDSj() As String
        Dim FDAt() As String
        Dim Sujm() As Long
        Dim Sujm_Row() As Long
        Dim SrNo3() As Integer
        Dim Depr As Boolean
        Dim Kind As Integer
        Dim KindOrg As Integer
        Dim Ftm_Hour As Integer
        Dim Ftm_Min As Integer
        Dim Ftm_Sec As Integer
        Dim Ftm_Month As Integer
        Dim Ftm_Day As Integer
        Dim IsToday As Boolean
        Dim Ftm_Wrk1 As Integer
        Dim Ftm_Elm As Integer
        Dim Base_Int As Integer
        Dim Old_Int As Integer
        Dim Ftm_Lng As Long
        Dim Ftm_ElmLng As Long
        Dim DayNo As Long
        Dim Base_Lng As Long
        Dim Sujm_old As Long
        Dim Ftm_Str As String
        Dim Base_Str As String
        Dim Old_Str As String
        Dim Hit As Boolean
        Dim Ftm_Name As String
        Dim Ftm_File As String
        Dim Ftm_Dir As String
        Dim Ftm_Parent As String
        Dim Active As Boolean
        Dim NameLen As Integer
        Dim Marker As String
        Dim Tail As String
        Dim Sum As Long

        ' The right side evaluates to BlinkIntervalMs as a Double, so the limit is BlinkIntervalMs
        ' entries. Once the count reaches it, the message is shown and End terminates the process,
        ' so none of the rank arrays below are built for an oversized table.
        Last = AppState.SelectedEntries.Length - 1
        If Last >= (AppState.BlinkIntervalMs * 2) / 2 Then
            AppState.ShowFatalErrorAndExit("レコードが多すぎて動かせません 起動時刻管理_リセット.exeを実行してやり直して下さい")
            End
        End If
        ReDim SrNo3(Last)
        ReDim FDSj(Last)
        ReDim FDAt(Last)
        ReDim Sujm(Last)
        ReDim Sujm_Row(Last)
        ' ReDim without Preserve throws away the ranks from the previous run. Every slot gets a
        ' fresh Left, WidthValue, Top, Right and Bottom below, because each pass visits every
        ' entry.
        ReDim AppState.WindowBoundsList(Last)
        No = 0
        Depr = False

        ' -1 marks distinct-key slots not filled yet. The duplicate scan below also reads slot No,
        ' which at that moment is still -1, so the scan never stops on leftover data.
        For I = 0 To Last
            Sujm(I) = -1
        Next
        ' Pass 1 builds a time-of-day key for the Left rank. Kind values listed in IsToday fall
        ' into separate day-sized bands, and all other kinds come after every band.
        For I = 0 To Last
            Depr = False
            Kind = AppState.SelectedEntries(I).AlphaLevel
            Ftm_Hour = AppState.SelectedEntries(I).UsageCount
            Ftm_Min = AppState.SelectedEntries(I).Rank
            Ftm_Sec = AppState.SelectedEntries(I).SortIndex
            KindOrg = Kind
            ' Remaps the kind so that 11 and 13 come right after 0 in band order. For example,
            ' AlphaLevel 11 becomes 1, 13 becomes 2, 1 becomes 3 and 5 becomes 7. Zero and
            ' negative values keep their value.
            Select Case Kind
                Case 11
                    Kind = 1
                Case 13
                    Kind = 2
                Case Is >= 1
                    Kind = Kind + 2
            End Select
            IsToday = False
            If KindOrg = 0 Or KindOrg = 11 Or KindOrg = 1 Or KindOrg = 13 Then
                IsToday = True
            End If
            ' UsageCount, Rank and SortIndex are read here as hours, minutes and seconds. For
            ' example, 8, 30, 0 gives 30600 seconds.
            Ftm_Wrk1 = Ftm_Hour * 60 * 60 + Ftm_Min * 60 + Ftm_Sec * 1
            ' For kind 1 the time is mirrored against 23:59:59, so later times get smaller keys
            ' and sort first. For example, 08:30:00 becomes 15*3600 + 29*60 + 59 = 55799.
            If KindOrg = 1 Then
                Ftm_Wrk1 = (23 - Ftm_Hour) * 60 * 60 + (59 - Ftm_Min) * 60 + (59 - Ftm_Sec) * 1
            End If
            ' Kind 14 is pushed one full day (86400 seconds) later, so it ranks after every other
            ' non-band entry with any time of day.
            If KindOrg = 14 Then
                Ftm_Wrk1 = Ftm_Hour * 60 * 60 + Ftm_Min * 60 + Ftm_Sec * 1 + 86400
            End If
            ' Band keys are seconds times 100 plus Kind times 8640000. One band spans 86400*100,
            ' so bands cannot overlap. For example, kind 11 at 08:30:00 gives 3060000 + 8640000 =
            ' 11700000. Other kinds get 259200000, which is above every band key, and KindOrg
            ' fills the low two digits as a tie-breaker within the same second.
            If IsToday Then
                Ftm_Wrk1 = Ftm_Wrk1 * 100 + Kind * 24 * 60 * 60 * 100
            Else
                Ftm_Wrk1 = Ftm_Wrk1 * 100 + 259200000 + KindOrg
            End If
            Sujm_Row(I) = Ftm_Wrk1
            ' Looks for the key among the distinct keys found so far. Setting I2 to 100000 pushes
            ' it past No, which ends the For loop at the first match.
            For I2 = 0 To No
                If Sujm(I2) = Ftm_Wrk1 Then
                    Depr = True
                    I2 = 100000
                End If
            Next
            If Not Depr Then
                Sujm(No) = Ftm_Wrk1
                No = No + 1
            End If
        Next

        ' No now indexes the last distinct key. The double loop swaps whenever the outer slot
        ' holds the smaller value. Checked over all pairs, this leaves the list ascending. For
        ' example, [3,1,2] becomes [1,3,2] and then [1,2,3]. The CInt calls assume the keys fit in
        ' Integer, which the pass-1 formula keeps them within.
        No = No - 1
        For I2 = 0 To No
            For I3 = 0 To No
                If I2 <> I3 Then
                    Base_Int = CInt(Sujm(I2))
                    Old_Int = CInt(Sujm(I3))
                    If Base_Int < Old_Int Then
                        Sujm(I2) = Old_Int
                        Sujm(I3) = Base_Int
                    End If
                End If
            Next
        Next
        ' Each entry gets the position of its key in the sorted distinct list, so equal keys share
        ' a rank and ranks have no gaps. For example, keys 5, 3, 5 give ranks 1, 0, 1.
        For I = 0 To Last
            Ftm_Wrk1 = CInt(Sujm_Row(I))
            For I2 = 0 To No
                Ftm_Elm = CInt(Sujm(I2))
                If Ftm_Wrk1 = Ftm_Elm Then
                    SrNo3(I) = I2
                    AppState.WindowBoundsList(I).Left = I2
                End If
            Next
        Next

        ' Pass 2 fills the WidthValue rank with a Long key. Ordinary kinds sort by kind band and
        ' then by time. Kind 12 sorts first by a day number and kind 14 uses one fixed day number.
        No = 0
        For I = 0 To Last
            Sujm(I) = -1
        Next
        For I = 0 To Last
            Depr = False
            Kind = AppState.SelectedEntries(I).AlphaLevel
            Ftm_Hour = AppState.SelectedEntries(I).UsageCount
            Ftm_Min = AppState.SelectedEntries(I).Rank
            Ftm_Sec = AppState.SelectedEntries(I).SortIndex
            Ftm_Month = AppState.SelectedEntries(I).Position
            Ftm_Day = AppState.SelectedEntries(I).RunDuration
            KindOrg = Kind
            Select Case Kind
                Case 11
                    Kind = 1
                Case 13
                    Kind = 2
                Case Is >= 1
                    Kind = Kind + 2
            End Select
            ' For ordinary kinds the key is Kind*86400 plus the seconds of the day. For example,
            ' AlphaLevel 5 (Kind 7) at 00:01:00 gives 604800 + 60 = 604860.
            Ftm_Lng = Kind * 24 * 60 * 60 + Ftm_Hour * 60 * 60 + Ftm_Min * 60 + Ftm_Sec * 1
            If KindOrg = 1 Then
                Ftm_Lng = Kind * 24 * 60 * 60 + (23 - Ftm_Hour) * 60 * 60 + (59 - Ftm_Min) * 60 + (59 - Ftm_Sec) * 1
            ElseIf KindOrg = 12 Then
                ' Position and RunDuration form a day number with 32 slots per Position step, and
                ' that number is scaled above every kind and time term. For example, Position 3
                ' and RunDuration 15 give DayNo 111, so the key is 111*8640000 + 14*86400 +
                ' seconds.
                DayNo = Ftm_Month * 32 + Ftm_Day
                Ftm_Lng = DayNo * 24 * 60 * 60 * 100 + Kind * 24 * 60 * 60 + Ftm_Hour * 60 * 60 + Ftm_Min * 60 + Ftm_Sec * 1
            ElseIf KindOrg = 14 Then
                ' Every kind-14 entry gets the same day number, 448, so those entries sort by time
                ' among themselves and after any kind-12 entry with a smaller day number.
                DayNo = 448
                Ftm_Lng = DayNo * 24 * 60 * 60 * 100 + Kind * 24 * 60 * 60 + Ftm_Hour * 60 * 60 + Ftm_Min * 60 + Ftm_Sec * 1
            End If
            Sujm_Row(I) = Ftm_Lng
            For I2 = 0 To No
                If Sujm(I2) = Ftm_Lng Then
                    Depr = True
                    I2 = 100000
                End If
            Next
            If Not Depr Then
                Sujm(No) = Ftm_Lng
                No = No + 1
            End If
        Next

        No = No - 1
        For I2 = 0 To No
            For I3 = 0 To No
                If I2 <> I3 Then
                    Base_Lng = Sujm(I2)
                    Sujm_old = Sujm(I3)
                    If Base_Lng < Sujm_old Then
                        Sujm(I2) = Sujm_old
                        Sujm(I3) = Base_Lng
                    End If
                End If
            Next
        Next
        For I = 0 To Last
            Ftm_Lng = Sujm_Row(I)
            For I2 = 0 To No
                Ftm_ElmLng = Sujm(I2)
                If Ftm_Lng = Ftm_ElmLng Then
                    SrNo3(I) = I2
                    AppState.WindowBoundsList(I).WidthValue = I2
                End If
            Next
        Next

        ' When counting is on, a third pass ranks entries by the seconds from now until CreatedAt
        ' (negative for past times) and overwrites the Left rank from pass 1.
        If AppState.IsCounting Then
            No = 0
            For I = 0 To Last
                Sujm(I) = -1
            Next
            For I = 0 To Last
                Depr = False
                ' DateDiff with DateInterval.Second returns whole seconds as Long. Two entries
                ' created in the same second therefore share a rank.
                Ftm_Lng = DateDiff(DateInterval.Second, Now, AppState.SelectedEntries(I).CreatedAt)
                Sujm_Row(I) = Ftm_Lng
                For I2 = 0 To No
                    If Sujm(I2) = Ftm_Lng Then
                        Depr = True
                        I2 = 100000
                    End If
                Next
                If Not Depr Then
                    Sujm(No) = Ftm_Lng
                    No = No + 1
                End If
            Next
            No = No - 1
            For I2 = 0 To No
                For I3 = 0 To No
                    If I2 <> I3 Then
                        Base_Lng = Sujm(I2)
                        Sujm_old = Sujm(I3)
                        If Base_Lng < Sujm_old Then
                            Sujm(I2) = Sujm_old
                            Sujm(I3) = Base_Lng
                        End If
                    End If
                Next
            Next
            For I = 0 To Last
                Ftm_Lng = Sujm_Row(I)
                For I2 = 0 To No
                    Ftm_ElmLng = Sujm(I2)
                    If Ftm_Lng = Ftm_ElmLng Then
                        SrNo3(I) = I2
                        AppState.WindowBoundsList(I).Left = I2
                    End If
                Next
            Next
        End If

        ' Pass 4 ranks the Title plus Note text into Top. FDSj gets one extra slot because No
        ' starts at 1 below while every slot holds an empty string. That reserves slot 0 as a
        ' distinct key for empty text, so empty text always ranks 0. When no entry has empty text,
        ' ranks start at 1.
        ReDim SrNo3(Last)
        ReDim FDSj(Last + 1)
        ReDim FDAt(Last)
        ReDim Sujm(Last)
        ReDim Sujm_Row(Last)
        No = 0
        For I = 0 To Last
            FDSj(I) = ""
        Next
        No = No + 1
        For I = 0 To Last
            Depr = False
            Ftm_Str = AppState.SelectedEntries(I).Title & AppState.SelectedEntries(I).Note
            ' Title and Note are joined, and BuildDisplayLabels writes なし into Note when Title is
            ' なし. Both the single and the doubled placeholder are therefore treated as empty text.
            If Ftm_Str = "なし" Then
                Ftm_Str = ""
            End If
            If Ftm_Str = "なしなし" Then
                Ftm_Str = ""
            End If
            If Ftm_Str <> "" Then
                Ftm_Str = Ftm_Str.ToLower()
            End If
            ' The shared prefix keeps all kind-14 entries together in the string order, apart from
            ' unprefixed text.
            If AppState.SelectedEntries(I).AlphaLevel = 14 Then
                Ftm_Str = "輪輪輪" & Ftm_Str
            End If
            FDAt(I) = Ftm_Str
            For I2 = 0 To No
                If FDSj(I2) = Ftm_Str Then
                    Depr = True
                    I2 = 100000
                End If
            Next
            If Not Depr Then
                FDSj(No) = Ftm_Str
                No = No + 1
            End If
        Next
        No = No - 1
        ' String < here follows the file's Option Compare setting. The text was lowercased first,
        ' so letter case does not change the order either way. The swap loop is the same ascending
        ' sort as in the numeric passes.
        For I2 = 0 To No
            For I3 = 0 To No
                If I2 <> I3 Then
                    Base_Str = FDSj(I2)
                    Old_Str = FDSj(I3)
                    If Base_Str < Old_Str Then
                        FDSj(I2) = Old_Str
                        FDSj(I3) = Base_Str
                    End If
                End If
            Next
        Next
        ' Dense string rank into Top. For example, texts "b", "a" and "" give the distinct list
        ' ["", "a", "b"] and ranks 2, 1, 0.
        For I = 0 To Last
            Ftm_Str = FDAt(I)
            For I2 = 0 To No
                Base_Str = FDSj(I2)
                If Ftm_Str = Base_Str Then
                    SrNo3(I) = I2
                    AppState.WindowBoundsList(I).Top = I2
                End If
            Next
        Next

        ' Pass 5 repeats the string ranking on Path into Right, with the same reserved empty slot
        ' and its own kind-14 prefix.
        ReDim SrNo3(Last)
        ReDim FDSj(Last + 1)
        ReDim FDAt(Last)
        ReDim Sujm(Last)
        ReDim Sujm_Row(Last)
        No = 0
        For I = 0 To Last
            FDSj(I) = ""
        Next
        No = No + 1
        For I = 0 To Last
            Depr = False
            Ftm_Str = AppState.SelectedEntries(I).Path
            If Ftm_Str = "なし" Then
                Ftm_Str = ""
            End If
            If Ftm_Str <> "" Then
                Ftm_Str = Ftm_Str.ToLower()
            End If
            If AppState.SelectedEntries(I).AlphaLevel = 14 Then
                Ftm_Str = "￥￥￥" & Ftm_Str
            End If
            FDAt(I) = Ftm_Str
            For I2 = 0 To No
                If FDSj(I2) = Ftm_Str Then
                    Depr = True
                    I2 = 100000
                End If
            Next
            If Not Depr Then
                FDSj(No) = Ftm_Str
                No = No + 1
            End If
        Next
        No = No - 1
        For I2 = 0 To No
            For I3 = 0 To No
                If I2 <> I3 Then
                    Base_Str = FDSj(I2)
                    Old_Str = FDSj(I3)
                    If Base_Str < Old_Str Then
                        FDSj(I2) = Old_Str
                        FDSj(I3) = Base_Str
                    End If
                End If
            Next
        Next
        For I = 0 To Last
            Ftm_Str = FDAt(I)
            For I2 = 0 To No
                Base_Str = FDSj(I2)
                If Ftm_Str = Base_Str Then
                    SrNo3(I) = I2
                    AppState.WindowBoundsList(I).Right = I2
                End If
            Next
        Next

        ' Pass 6 ranks HotkeyText into Bottom. Both copies of the text end up lowercased with the
        ' same prefix, so the key stored in FDAt matches the one entered into FDSj.
        ReDim SrNo3(Last)
        ReDim FDSj(Last + 1)
        ReDim FDAt(Last)
        ReDim Sujm(Last)
        ReDim Sujm_Row(Last)
        No = 0
        For I = 0 To Last
            FDSj(I) = ""
        Next
        No = No + 1
        For I = 0 To Last
            Depr = False
            Ftm_Str = AppState.SelectedEntries(I).HotkeyText
            If Ftm_Str <> "" Then
                Ftm_Str = Ftm_Str.ToLower()
            End If
            FDAt(I) = AppState.SelectedEntries(I).HotkeyText
            If AppState.SelectedEntries(I).AlphaLevel = 14 Then
                Ftm_Str = "zzz" & Ftm_Str
                FDAt(I) = "zzz" & FDAt(I)
            End If
            If FDAt(I) <> "" Then
                FDAt(I) = FDAt(I).ToLower()
            End If
            ' IsRecord entries all collapse to the key ".", so they share one Bottom rank whatever
            ' their text.
            If AppState.SelectedEntries(I).IsRecord Then
                FDAt(I) = "."
                Ftm_Str = "."
            End If
            For I2 = 0 To No
                If FDSj(I2) = Ftm_Str Then
                    Depr = True
                    I2 = 100000
                End If
            Next
            If Not Depr Then
                FDSj(No) = Ftm_Str
                No = No + 1
            End If
        Next
        No = No - 1
        For I2 = 0 To No
            For I3 = 0 To No
                If I2 <> I3 Then
                    Base_Str = FDSj(I2)
                    Old_Str = FDSj(I3)
                    If Base_Str < Old_Str Then
                        FDSj(I2) = Old_Str
                        FDSj(I3) = Base_Str
                    End If
                End If
            Next
        Next
        For I = 0 To Last
            Ftm_Str = FDAt(I)
            For I2 = 0 To No
                Base_Str = FDSj(I2)
                If Ftm_Str = Base_Str Then
                    SrNo3(I) = I2
                    AppState.WindowBoundsList(I).Bottom = I2
                End If
            Next
        Next

        ' Marks built-in executable items: Path must be one of the listed names and Title must
        ' equal one of the fixed command fields in AppState. A second route marks items whose file
        ' sits in the app folder or the category subfolder under a specific Path.
        For I = 0 To AppState.MenuItems.Length - 1
            Hit = False
            Ftm_Name = AppState.MenuItems(I).Path
            Ftm_File = AppState.MenuItems(I).Title
            If Ftm_Name.ToLower() = "explorer" Then
                Hit = True
            End If
            If Ftm_Name.ToLower() = "taskmgr" Then
                Hit = True
            End If
            If Ftm_Name.ToLower() = "iexplore" Then
                Hit = True
            End If
            If Ftm_Name.ToLower() = "wmplayer" Then
                Hit = True
            End If
            If Ftm_Name.ToLower() = "休止" Then
                Hit = True
            End If
            If Ftm_Name.ToLower() = "短時音楽再生" Then
                Hit = True
            End If
            If Ftm_Name.ToLower() = "msedge" Then
                Hit = True
            End If
            If Ftm_Name.ToLower() = "microsoftedge" Then
                Hit = True
            End If
            ' The name test alone is not enough: Hit is reset and only comes back when Title
            ' equals one of the seven command strings.
            If Hit Then
                Hit = False
                If Ftm_File = AppState.ViewerCommandLine Then
                    Hit = True
                End If
                If Ftm_File = AppState.TimerCommandLine Then
                    Hit = True
                End If
                If Ftm_File = AppState.HelpFileName Then
                    Hit = True
                End If
                If Ftm_File = AppState.ShortcutFileName Then
                    Hit = True
                End If
                If Ftm_File = AppState.HibernateExeName Then
                    Hit = True
                End If
                If Ftm_File = AppState.ShortMusicExeName Then
                    Hit = True
                End If
                If Ftm_File = AppState.EdgeExeName Then
                    Hit = True
                End If
            End If
            ' The category-folder test compares without case, while the two tests that follow
            ' compare directory strings exactly.
            If Ftm_File <> "" Then
                If Path.GetDirectoryName(Ftm_File).ToLower() = (Application.StartupPath & "\" & AppState.ExeCategoryName).ToLower() Then
                    If Ftm_Name = AppState.AaLabel Then
                        Hit = True
                    End If
                    If Ftm_Name = "ファイル詳細情報表示" Then
                        Hit = True
                    End If
                End If
                If Path.GetDirectoryName(AppState.MenuItems(I).Title) = Application.StartupPath Then
                    If Ftm_Name = AppState.AaLabel Then
                        Hit = True
                    End If
                    If Ftm_Name = "ファイル詳細情報表示" Then
                        Hit = True
                    End If
                End If
                ' Also accepts the detail-view tool when its file sits one level above the startup
                ' folder.
                Ftm_Parent = Path.GetDirectoryName(Application.StartupPath)
                If Ftm_Parent = Path.GetDirectoryName(AppState.MenuItems(I).Title) AndAlso Ftm_Name = "ファイル詳細情報表示" Then
                    Hit = True
                End If
            End If
            ' IsChecked is only ever set here, never cleared, so marks from earlier runs stay in
            ' place.
            If Hit Then
                AppState.MenuItems(I).IsChecked = True
            End If
        Next

        ' The loop starts at 1, so item 0 of AlternateMenuItems is never examined or marked.
        For I = 1 To AppState.AlternateMenuItems.Length - 1
            Hit = False
            Ftm_Name = AppState.AlternateMenuItems(I).Path
            If Ftm_Name = "なし" Then
                Hit = True
            End If
            ' The file name is lowercased, which is why the ReadMe literal is lowercased before
            ' the comparison.
            Ftm_Name = Path.GetFileName(AppState.AlternateMenuItems(I).Title)
            If Ftm_Name <> "" Then
                Ftm_Name = Ftm_Name.ToLower()
            End If
            If Path.GetDirectoryName(AppState.AlternateMenuItems(I).Title) = Application.StartupPath Then
                If Ftm_Name = "sample2.png" Then
                    Hit = True
                End If
                If Ftm_Name = "ReadMe.txt".ToLower() Then
                    Hit = True
                End If
            End If
            ' Continue For also skips the IsChecked assignment at the bottom. An item whose Title
            ' has no directory part stays unmarked, even when its Path matched the なし test above.
            Ftm_Dir = Path.GetDirectoryName(AppState.AlternateMenuItems(I).Title)
            If Ftm_Dir = "" Then
                Continue For
            End If
            ' Repeats the sample and ReadMe test for files one folder below the startup folder.
            If Path.GetDirectoryName(Ftm_Dir) = Application.StartupPath Then
                If Ftm_Name = "sample2.png" Then
                    Hit = True
                End If
                If Ftm_Name = "ReadMe.txt".ToLower() Then
                    Hit = True
                End If
            End If
            ' This sound file name is marked wherever it is stored.
            If Ftm_Name = "音楽終了.wav" Then
                Hit = True
            End If
            If Hit Then
                AppState.AlternateMenuItems(I).IsChecked = True
            End If
        Next

        ' Marks command rules: empty names, a set of fixed names that need a given IsActive state,
        ' and one marker-ended name checked by length and checksum.
        For I = 0 To AppState.ScheduleRules.Length - 1
            Hit = False
            Ftm_Name = AppState.ScheduleRules(I).Name
            Active = AppState.ScheduleRules(I).IsActive
            If Ftm_Name = "" Then
                Hit = True
            End If
            ' NameLen and Tail are taken before any test, so the marker test below works on the
            ' raw name.
            NameLen = Len(AppState.ScheduleRules(I).Name)
            ' The marker is 9 characters including the closing double quote, so Right(Ftm_Name, 9)
            ' compares the whole marker.
            Marker = "*<起動開始>*"""
            Tail = Right(Ftm_Name, 9)
            If Ftm_Name = "/select," And Active Then
                Hit = True
            End If
            If Ftm_Name = " /時報" And Not Active Then
                Hit = True
            End If
            If Ftm_Name = " /15秒時計" And Not Active Then
                Hit = True
            End If
            If Ftm_Name = " /専V/時報" And Not Active Then
                Hit = True
            End If
            If Ftm_Name = " /専V/15秒時計" And Not Active Then
                Hit = True
            End If
            If Ftm_Name = " /演奏開始20秒後終了" And Not Active Then
                Hit = True
            End If
            ' This test needs all four conditions: the name ends in the marker, the rule is
            ' inactive, the name is exactly 56 characters, and its ComputeTextChecksum equals the
            ' fixed value. Only then is the rule marked.
            If Tail = Marker And Not Active And NameLen = 56 Then
                Sum = ComputeTextChecksum(AppState.ScheduleRules(I).Name)
                If Sum = -1341068 Then
                    Hit = True
                End If
            End If
            ' IsRepeat is only set here, never cleared.
            If Hit Then
                AppState.ScheduleRules(I).IsRepeat = True
            End If
        Next
        ' Recounts references after the rank passes. RemoveEntryAt calls this method, so the
        ' counts follow every removal.
        ResetAndCountReferences()
    End Sub

    ''' <summary>
    ''' Combines the five rank fields into one number per entry using the weights 1e15, 1e12, 1e9,
    ''' 1e6 and 1000, plus the entry index. It sorts entries by that number, stores the resulting
    ''' order in HeightValue, and stores each entry's number in FileSize. The fields stay separate
    ''' only while every rank and the index stay below 1000.
    ''' </summary>
    Public Sub ApplySortMode()
        Dim Ftm_Lng As Long
        Dim Sujm() As Long
        Dim SrNo() As Long
        Dim I As Integer
        Dim I2 As Integer
        Dim I3 As Integer
        Dim Base_Lng As Long
        Dim Sujm_old As Long
        Dim No_Base As Long
        Dim No_Old As Long
        ' The Static default of 3 is replaced on the very next line, so SampleCount alone picks
        ' the mode.
        Static SortMode As Integer = 3

        SortMode = AppState.SampleCount
        ReDim Sujm(AppState.SelectedEntries.Length - 1)
        ReDim SrNo(AppState.SelectedEntries.Length - 1)
        For I = 0 To AppState.SelectedEntries.Length - 1
            Select Case SortMode
                Case 0
                    ' Mode 0 orders by Left, then Top, Right, Bottom and WidthValue, and the index
                    ' breaks ties. For example, entry 2 with Left 1, Right 3 and WidthValue 2
                    ' gives 1e15 + 3e9 + 2000 + 2 = 1000003000002002. Modes 4, 1, 2 and 3 only
                    ' change which rank gets which weight.
                    Ftm_Lng = CLng(I + AppState.WindowBoundsList(I).Left * 1.0E+15 + AppState.WindowBoundsList(I).Top * 1.0E+12 + AppState.WindowBoundsList(I).Right * 1.0E+9 + AppState.WindowBoundsList(I).Bottom * 1.0E+6 + AppState.WindowBoundsList(I).WidthValue * 1000)
                Case 4
                    Ftm_Lng = CLng(I + AppState.WindowBoundsList(I).WidthValue * 1.0E+15 + AppState.WindowBoundsList(I).Top * 1.0E+12 + AppState.WindowBoundsList(I).Right * 1.0E+9 + AppState.WindowBoundsList(I).Bottom * 1.0E+6 + AppState.WindowBoundsList(I).Left * 1000)
                Case 1
                    Ftm_Lng = CLng(I + AppState.WindowBoundsList(I).Top * 1.0E+15 + AppState.WindowBoundsList(I).Left * 1.0E+12 + AppState.WindowBoundsList(I).Right * 1.0E+9 + AppState.WindowBoundsList(I).Bottom * 1.0E+6 + AppState.WindowBoundsList(I).WidthValue * 1000)
                Case 2
                    Ftm_Lng = CLng(I + AppState.WindowBoundsList(I).Right * 1.0E+15 + AppState.WindowBoundsList(I).Bottom * 1.0E+12 + AppState.WindowBoundsList(I).Left * 1.0E+9 + AppState.WindowBoundsList(I).Top * 1.0E+6 + AppState.WindowBoundsList(I).WidthValue * 1000)
                Case 3
                    Ftm_Lng = CLng(I + AppState.WindowBoundsList(I).Bottom * 1.0E+15 + AppState.WindowBoundsList(I).Right * 1.0E+12 + AppState.WindowBoundsList(I).Left * 1.0E+9 + AppState.WindowBoundsList(I).Top * 1.0E+6 + AppState.WindowBoundsList(I).WidthValue * 1000)
            End Select
            Sujm(I) = Ftm_Lng
            SrNo(I) = I
        Next
        ' The same ascending swap sort as in RebuildSortOrder, with SrNo swapped alongside so each
        ' sorted key keeps the index of its entry.
        For I2 = 0 To AppState.SelectedEntries.Length - 1
            For I3 = 0 To AppState.SelectedEntries.Length - 1
                If I2 <> I3 Then
                    Base_Lng = Sujm(I2)
                    Sujm_old = Sujm(I3)
                    If Base_Lng < Sujm_old Then
                        No_Base = SrNo(I2)
                        No_Old = SrNo(I3)
                        Sujm(I2) = Sujm_old
                        SrNo(I2) = No_Old
                        Sujm(I3) = Base_Lng
                        SrNo(I3) = No_Base
                    End If
                End If
            Next
        Next
        For I = 0 To AppState.SelectedEntries.Length - 1
            AppState.WindowBoundsList(I).HeightValue = CInt(SrNo(I))
            ' The stored number is the sort key plus 1e14.
            AppState.SelectedEntries(CInt(SrNo(I))).FileSize = CLng(Sujm(I) + 1.0E+14)
        Next
        ' The three lists are redrawn before the labels are rebuilt, so the redraw uses the labels
        ' from the previous call.
        AppState.MainFormInstance.EntryListPicture.Refresh()
        AppState.MainFormInstance.ListPanel.Refresh()
        AppState.MainFormInstance.PictureBoxRec.Refresh()
        BuildDisplayLabels()
    End Sub

    ''' <summary>
    ''' Fits five text columns for each entry to pixel widths. If the full text plus 5 pixels is too
    ''' wide, it tries ever shorter prefixes plus a "～" mark and keeps the first that fits. It also
    ''' sets the visible, enabled, hidden and default flags from whether each entry's executable and
    ''' working folder exist.
    ''' </summary>
    Public Sub BuildDisplayLabels()
        ' A 1x1 bitmap gives a Graphics object used only to measure strings. The font uses the
        ' base font's name with GridOpacity as its point size.
        Dim Bmp As Bitmap = New Bitmap(1, 1)
        Dim Fnt As Font
        Dim Gr As Graphics = Graphics.FromImage(Bmp)
        Fnt = New Font(AppState.MainFormInstance.BaseFont.Name, AppState.GridOpacity)
        Dim W3 As Integer
        Dim W4 As Integer
        Dim W1 As Integer = AppState.ColorRed
        Dim W2 As Integer = AppState.ColorGreen
        W3 = AppState.ColorBlue
        W4 = AppState.AccentRed
        ' Column widths come from the four colour fields and are divided by _dpiScale unless
        ' ZoomLevel is 5.
        If AppState.ZoomLevel <> 5 Then
            W1 = CInt(AppState.ColorRed / AppState.MainFormInstance._dpiScale)
            W2 = CInt(AppState.ColorGreen / AppState.MainFormInstance._dpiScale)
            W3 = CInt(AppState.ColorBlue / AppState.MainFormInstance._dpiScale)
            W4 = CInt(AppState.AccentRed / AppState.MainFormInstance._dpiScale)
        End If
        Dim I As Integer
        Dim I2 As Integer
        Dim Ftm_Str As String
        Dim Ftm_Cut As String
        Dim Ftm_Ext As String
        Dim Ftm_Dir As String
        Dim Ftm_No As Integer
        Dim IsFolder As Boolean
        Dim Sz As SizeF
        Dim Quote As String
        Dim Prefix As String
        Dim Ftm_Exe As String
        Dim AnyMissing As Boolean

        ' Column 1 (Note): a fixed name for known commands, otherwise Title plus ".EXE", shortened
        ' to W1.
        For I = 0 To AppState.SelectedEntries.Length - 1
            Ftm_Str = AppState.SelectedEntries(I).Title
            If Ftm_Str = "なし" Then
                AppState.SelectedEntries(I).Note = Ftm_Str
                AppState.SelectedEntries(I).ShortcutName = ""
            ElseIf AppState.SelectedEntries(I).Arguments = AppState.ViewerCommandLine Then
                AppState.SelectedEntries(I).Note = "エクスプローラ"
            ElseIf AppState.SelectedEntries(I).Arguments = AppState.TimerCommandLine Then
                AppState.SelectedEntries(I).Note = "タスクマネージャ"
            ElseIf AppState.SelectedEntries(I).Arguments = AppState.ShortcutFileName Then
                AppState.SelectedEntries(I).Note = "メディアプレーヤー"
            ElseIf AppState.SelectedEntries(I).Arguments = AppState.HelpFileName Then
                AppState.SelectedEntries(I).Note = "インターネットエクスプローラ"
            ElseIf AppState.SelectedEntries(I).Arguments = AppState.EdgeExeName Then
                AppState.SelectedEntries(I).Note = "MicrosoftEdge"
            Else
                If Len(Ftm_Str) >= 1 Then
                    Ftm_Str = Mid(Ftm_Str, 1, Ftm_Str.Length)
                    Ftm_Cut = Ftm_Str
                    ' For example, if "notepad.EXE" measures 90 pixels and W1 is 80, then 95 > 80
                    ' and the shortening loop runs.
                    Sz = Gr.MeasureString(Ftm_Str & ".EXE", Fnt)
                    If Sz.Width + 5 > W1 Then
                        ' The loop starts at the full length, so even the first candidate carries
                        ' "～". Setting I2 to 0 ends the loop at the first width that fits. If no
                        ' prefix fits, the one-character form is kept.
                        For I2 = Ftm_Str.Length To 1 Step -1
                            Ftm_Cut = Mid(Ftm_Str, 1, I2) & "～.EXE"
                            Sz = Gr.MeasureString(Ftm_Cut, Fnt)
                            If Sz.Width + 5 <= W1 Then
                                I2 = 0
                            End If
                        Next
                        AppState.SelectedEntries(I).Note = Ftm_Cut
                    Else
                        AppState.SelectedEntries(I).Note = Ftm_Str & ".EXE"
                    End If
                Else
                    AppState.SelectedEntries(I).Note = Ftm_Str & ".EXE"
                End If
                AppState.SelectedEntries(I).ShortcutName = AppState.SelectedEntries(I).Path & AppState.SelectedEntries(I).HotkeyText
            End If
        Next

        ' Column 2 (ShortcutName): Path plus HotkeyText, or a folder suffix when the linked file
        ' item is a folder, shortened to W2 while keeping the suffix.
        For I = 0 To AppState.SelectedEntries.Length - 1
            Ftm_Str = AppState.SelectedEntries(I).Path
            Ftm_Ext = AppState.SelectedEntries(I).HotkeyText
            Ftm_No = AppState.SelectedEntries(I).Height
            ' Height must be a valid AlternateMenuItems index. That item's IsFolder is
            ' the folder flag.
            IsFolder = AppState.AlternateMenuItems(Ftm_No).IsFolder
            If IsFolder Then
                Ftm_Ext = " ﾌｫﾙﾀﾞ"
            End If
            If IsFolder Then
                Ftm_Dir = AppState.SelectedEntries(I).WorkingFolder
                ' When the working folder path already ends with the folder word, the suffix is
                ' dropped so it does not appear twice.
                If Right(Ftm_Dir, 4) = "フォルダ" Then
                    Ftm_Ext = ""
                End If
            End If
            If Ftm_Str <> "" Then
                Ftm_Str = Mid(Ftm_Str, 1, Ftm_Str.Length)
                Ftm_Cut = Ftm_Str
                Sz = Gr.MeasureString(Ftm_Str & Ftm_Ext, Fnt)
                If Sz.Width + 5 > W2 Then
                    For I2 = Ftm_Str.Length To 1 Step -1
                        Ftm_Cut = Mid(Ftm_Str, 1, I2) & "～" & Ftm_Ext
                        Sz = Gr.MeasureString(Ftm_Cut, Fnt)
                        If Sz.Width + 5 <= W2 Then
                            I2 = 0
                        End If
                    Next
                    AppState.SelectedEntries(I).ShortcutName = Ftm_Cut
                Else
                    AppState.SelectedEntries(I).ShortcutName = Ftm_Str & Ftm_Ext
                End If
            Else
                AppState.SelectedEntries(I).ShortcutName = Ftm_Str & Ftm_Ext
            End If
        Next

        ' Column 3 (Tag): IconFilePath in quotes after a fixed prefix. The shortened form puts "～"
        ' inside the closing quote. Empty text gives an empty Tag.
        Quote = """"
        For I = 0 To AppState.SelectedEntries.Length - 1
            Ftm_Str = AppState.SelectedEntries(I).IconFilePath
            Prefix = "前 "
            If Ftm_Str <> "" Then
                Ftm_Str = Mid(Ftm_Str, 1, Ftm_Str.Length)
                Ftm_Cut = Ftm_Str
                Sz = Gr.MeasureString(Prefix & Quote & Ftm_Str & Quote, Fnt)
                If Sz.Width + 5 > W3 Then
                    For I2 = Ftm_Str.Length To 1 Step -1
                        Ftm_Cut = Prefix & Quote & Mid(Ftm_Str, 1, I2) & "～" & Quote
                        Sz = Gr.MeasureString(Ftm_Cut, Fnt)
                        If Sz.Width + 5 <= W3 Then
                            I2 = 0
                        End If
                    Next
                    AppState.SelectedEntries(I).Tag = Ftm_Cut
                Else
                    AppState.SelectedEntries(I).Tag = Prefix & Quote & Ftm_Str & Quote
                End If
            Else
                AppState.SelectedEntries(I).Tag = ""
            End If
        Next

        ' Column 4 (Alias): the same layout as Tag, built from Category and fitted to W4.
        Quote = """"
        For I = 0 To AppState.SelectedEntries.Length - 1
            Ftm_Str = AppState.SelectedEntries(I).Category
            Prefix = "後 "
            If Ftm_Str <> "" Then
                Ftm_Str = Mid(Ftm_Str, 1, Ftm_Str.Length)
                Ftm_Cut = Ftm_Str
                Sz = Gr.MeasureString(Prefix & Quote & Ftm_Str & Quote, Fnt)
                If Sz.Width + 5 > W4 Then
                    For I2 = Ftm_Str.Length To 1 Step -1
                        Ftm_Cut = Prefix & Quote & Mid(Ftm_Str, 1, I2) & "～" & Quote
                        Sz = Gr.MeasureString(Ftm_Cut, Fnt)
                        If Sz.Width + 5 <= W4 Then
                            I2 = 0
                        End If
                    Next
                    AppState.SelectedEntries(I).[Alias] = Ftm_Cut
                Else
                    AppState.SelectedEntries(I).[Alias] = Prefix & Quote & Ftm_Str & Quote
                End If
            Else
                AppState.SelectedEntries(I).[Alias] = ""
            End If
        Next

        ' Sets the per-entry file flags. An empty Arguments or WorkingFolder counts as present, so
        ' only a named path that is missing clears IsVisible or IsEnabled.
        For I = 0 To AppState.SelectedEntries.Length - 1
            Ftm_Exe = AppState.SelectedEntries(I).Arguments
            Ftm_Dir = AppState.SelectedEntries(I).WorkingFolder
            AnyMissing = False
            If Not File.Exists(Ftm_Exe) And Ftm_Exe <> "" Then
                AppState.SelectedEntries(I).IsVisible = False
                AnyMissing = True
            Else
                AppState.SelectedEntries(I).IsVisible = True
            End If
            ' The working folder may name either a file or a directory. Both are checked before it
            ' is treated as missing.
            If Not File.Exists(Ftm_Dir) And Not Directory.Exists(Ftm_Dir) And Ftm_Dir <> "" Then
                AppState.SelectedEntries(I).IsEnabled = False
                AnyMissing = True
            Else
                AppState.SelectedEntries(I).IsEnabled = True
            End If
            ' IsHiddenEntry ends up True when both paths are empty and a before or after command
            ' exists, or when both paths are set and present. It is False when either path is
            ' missing or when nothing at all is set. A missing path also clears IsDefault.
            If Ftm_Exe = "" And Ftm_Dir = "" And (AppState.SelectedEntries(I).IconFilePath <> "" Or AppState.SelectedEntries(I).Category <> "") Then
                AppState.SelectedEntries(I).IsHiddenEntry = True
            Else
                If AnyMissing Then
                    AppState.SelectedEntries(I).IsHiddenEntry = False
                    AppState.SelectedEntries(I).IsDefault = False
                Else
                    AppState.SelectedEntries(I).IsHiddenEntry = True
                End If
                If Ftm_Exe = "" And Ftm_Dir = "" Then
                    AppState.SelectedEntries(I).IsHiddenEntry = False
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Sets tooltip text and the space flag for every executable item, and gives the default normal
    ''' and pressed icons to items whose file is missing or cannot report a file version. Returns
    ''' early until the main form is ready to show.
    ''' </summary>
    Public Sub LoadProgramIcons()
        If Not AppState.MainFormInstance.ReadyToShow Then
            Return
        End If
        ' Metrics are recalculated first so the width and font values read below are current.
        AppState.MainFormInstance.RecalculateMetrics()
        Dim Bmp As Bitmap
        Dim Fnt As Font = New Font(AppState.MainFormInstance.BaseFont.Name, AppState.GridOpacity)
        Bmp = New Bitmap(1, 1)
        Dim Gr As Graphics = Graphics.FromImage(Bmp)
        Dim W1 As Integer = AppState.ColorRed
        ' Unlike BuildDisplayLabels, the width is divided by _dpiScale only when ZoomLevel is 2.
        If AppState.ZoomLevel = 2 Then
            W1 = CInt(AppState.ColorRed / AppState.MainFormInstance._dpiScale)
        End If
        Dim I As Integer
        Dim I2 As Integer
        Dim Ftm_Str As String
        Dim Ftm_File As String
        Dim Ftm_Cut As String
        Dim Sz As SizeF
        Dim VerInfo As FileVersionInfo
        Dim Ftm_Ver As String

        For I = 0 To AppState.MenuItems.Length - 1
            Ftm_File = AppState.MenuItems(I).Title
            Ftm_Str = Path.GetFileNameWithoutExtension(Ftm_File)
            ' The tooltip uses the file name without extension, なし for an empty name, or a fixed
            ' display name for the command fields. A shortened name ends in "～" with no extension.
            If Ftm_Str = "なし" Or Ftm_Str = "" Then
                Ftm_Str = "なし"
            ElseIf Ftm_File = AppState.ViewerCommandLine Then
                Ftm_Str = "エクスプローラ"
            ElseIf Ftm_File = AppState.TimerCommandLine Then
                Ftm_Str = "タスクマネージャ"
            ElseIf Ftm_File = AppState.ShortcutFileName Then
                Ftm_Str = "メディアプレーヤー"
            ElseIf Ftm_File = AppState.HelpFileName Then
                Ftm_Str = "インターネットエクスプローラ"
            ElseIf Ftm_File = AppState.EdgeExeName Then
                Ftm_Str = "MsEdge"
            Else
                If Ftm_Str.Length >= 1 Then
                    Ftm_Str = Mid(Ftm_Str, 1, Ftm_Str.Length)
                    Ftm_Cut = Ftm_Str
                    Sz = Gr.MeasureString(Ftm_Str, Fnt)
                    If Sz.Width + 5 > W1 Then
                        For I2 = Ftm_Str.Length To 1 Step -1
                            Ftm_Cut = Mid(Ftm_Str, 1, I2) & "～"
                            Sz = Gr.MeasureString(Ftm_Cut, Fnt)
                            If Sz.Width + 5 <= W1 Then
                                I2 = 0
                            End If
                        Next
                        Ftm_Str = Ftm_Cut
                    End If
                End If
            End If
            AppState.MenuItems(I).Tooltip = Ftm_Str
            ' IsClickable holds whether the full path contains a half-width or full-width space.
            AppState.MenuItems(I).IsClickable = ContainsSpace(Ftm_File)
            ' FileVersionInfo.FileVersion is Nothing for files without version data. Calling
            ' ToString on it then throws, and the Catch gives such files the default icons as if
            ' they were missing.
            If File.Exists(Ftm_File) Then
                Try
                    VerInfo = FileVersionInfo.GetVersionInfo(Ftm_File)
                    Ftm_Ver = VerInfo.FileVersion.ToString()
                Catch ex As Exception
                    AppState.MenuItems(I).IsSelected = False
                    AppState.MenuItems(I).NormalBitmap = CType(AppState.NormalIcon.Clone(), Bitmap)
                    AppState.MenuItems(I).HoverBitmap = CType(AppState.PressedIcon.Clone(), Bitmap)
                End Try
            Else
                AppState.MenuItems(I).IsSelected = False
                AppState.MenuItems(I).NormalBitmap = CType(AppState.NormalIcon.Clone(), Bitmap)
                AppState.MenuItems(I).HoverBitmap = CType(AppState.PressedIcon.Clone(), Bitmap)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Sets tooltip text, the space flag and default icons for missing paths on every file item.
    ''' Returns early until the main form is ready to show.
    ''' </summary>
    Public Sub LoadFileIcons()
        If Not AppState.MainFormInstance.ReadyToShow Then
            Return
        End If
        Dim Margin As Single
        Dim Bmp As Bitmap
        Dim Fnt As Font = New Font(AppState.MainFormInstance.BaseFont.Name, AppState.GridOpacity)
        Bmp = New Bitmap(1, 1)
        Dim Gr As Graphics = Graphics.FromImage(Bmp)
        Dim W2 As Integer = AppState.ColorGreen
        ' The width is always divided by _dpiScale here, which replaces the unscaled value
        ' assigned on the line before.
        W2 = CInt(AppState.ColorGreen / AppState.MainFormInstance._dpiScale)
        ' The padding scales with the font and form scale factors, instead of the fixed 5 pixels
        ' used in the other label methods.
        Margin = 5 * AppState.MainFormInstance._fontScale * AppState.MainFormInstance.ScaleFactor
        Dim I As Integer
        Dim I2 As Integer
        Dim Ftm_Str As String
        Dim Ftm_Ext As String
        Dim Ftm_File As String
        Dim Ftm_Cut As String
        Dim Sz As SizeF

        For I = 0 To AppState.AlternateMenuItems.Length - 1
            Ftm_File = AppState.AlternateMenuItems(I).Title
            Ftm_Str = Path.GetFileNameWithoutExtension(Ftm_File)
            Ftm_Ext = Path.GetExtension(Ftm_File)
            ' An empty Title shows as なし with no extension.
            If Ftm_File = "" Then
                Ftm_Str = "なし"
                Ftm_Ext = ""
            End If
            If Ftm_Str.Length >= 1 Then
                Ftm_Str = Mid(Ftm_Str, 1, Ftm_Str.Length)
                Ftm_Cut = Ftm_Str
                Sz = Gr.MeasureString(Ftm_Str, Fnt)
                ' The first test measures the bare name, while the shortened candidates include
                ' the extension. A name that fits is shown with its extension added.
                If Sz.Width + Margin > W2 Then
                    For I2 = Ftm_Str.Length To 1 Step -1
                        Ftm_Cut = Mid(Ftm_Str, 1, I2) & "～" & Ftm_Ext
                        Sz = Gr.MeasureString(Ftm_Cut, Fnt)
                        If Sz.Width + Margin <= W2 Then
                            I2 = 0
                        End If
                    Next
                    AppState.AlternateMenuItems(I).Tooltip = Ftm_Cut
                Else
                    AppState.AlternateMenuItems(I).Tooltip = Ftm_Str & Ftm_Ext
                End If
            Else
                AppState.AlternateMenuItems(I).Tooltip = Ftm_Str
            End If
            ' Only a path that exists as neither a file nor a directory gets the default icons.
            ' Existing items keep the icons they had.
            If Not File.Exists(Ftm_File) AndAlso Not Directory.Exists(Ftm_File) Then
                AppState.AlternateMenuItems(I).IsSelected = False
                AppState.AlternateMenuItems(I).NormalBitmap = CType(AppState.NormalIcon.Clone(), Bitmap)
                AppState.AlternateMenuItems(I).HoverBitmap = CType(AppState.PressedIcon.Clone(), Bitmap)
            End If
            AppState.AlternateMenuItems(I).IsClickable = ContainsSpace(Ftm_File)
        Next
    End Sub

    ''' <summary>
    ''' Returns True when the text contains a half-width or full-width space. Empty text gives
    ''' False.
    ''' </summary>
    Public Function ContainsSpace(Text As String) As Boolean
        If Text = "" Then
            Return False
        End If
        Dim I As Integer
        Dim Ch As String
        For I = 1 To Len(Text)
            Ch = Mid(Text, I, 1)
            If Ch = " " Or Ch = "　" Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Returns True only for non-empty text made up entirely of half-width or full-width spaces.
    ''' Empty text gives False.
    ''' </summary>
    Public Function IsAllSpaces(Text As String) As Boolean
        If Text = "" Then
            Return False
        End If
        Dim I As Integer
        Dim Ch As String
        For I = 1 To Len(Text)
            Ch = Mid(Text, I, 1)
            If Ch <> " " And Ch <> "　" Then
                Return False
            End If
        Next
        Return True
    End Function

    ''' <summary>
    ''' Rebuilds the usage counts from scratch: Index on executable and file items, and Limit on
    ''' command rules. The Is flags mark items that at least one entry uses.
    ''' </summary>
    Public Sub ResetAndCountReferences()
        Dim I As Integer
        Dim Ftm_No As Integer

        For I = 0 To AppState.MenuItems.Length - 1
            AppState.MenuItems(I).IsEnabled = False
            AppState.MenuItems(I).Index = 0
        Next
        For I = 0 To AppState.AlternateMenuItems.Length - 1
            AppState.AlternateMenuItems(I).IsEnabled = False
            AppState.AlternateMenuItems(I).Index = 0
        Next
        For I = 0 To AppState.ScheduleRules.Length - 1
            AppState.ScheduleRules(I).IsRequired = False
            AppState.ScheduleRules(I).Limit = 0
        Next
        ' Every entry's Width, Height, PositionX and PositionY must be valid indexes into their
        ' arrays, or this loop throws. An entry whose PositionX equals its PositionY adds 2 to
        ' that rule's Limit.
        For I = 0 To AppState.SelectedEntries.Length - 1
            Ftm_No = AppState.SelectedEntries(I).Width
            AppState.MenuItems(Ftm_No).IsEnabled = True
            AppState.MenuItems(Ftm_No).Index += 1
            Ftm_No = AppState.SelectedEntries(I).Height
            AppState.AlternateMenuItems(Ftm_No).IsEnabled = True
            AppState.AlternateMenuItems(Ftm_No).Index += 1
            Ftm_No = AppState.SelectedEntries(I).PositionX
            AppState.ScheduleRules(Ftm_No).IsRequired = True
            AppState.ScheduleRules(Ftm_No).Limit += 1
            Ftm_No = AppState.SelectedEntries(I).PositionY
            AppState.ScheduleRules(Ftm_No).IsRequired = True
            AppState.ScheduleRules(Ftm_No).Limit += 1
        Next
    End Sub

    ''' <summary>
    ''' Compares each executable and file item with the disk and redraws only the items whose found
    ''' state changed. If any changed, it copies the new state and icons to the linked entries and
    ''' rebuilds the labels. Does nothing while AutoSaveEnabled is set.
    ''' </summary>
    Public Sub RefreshItemState()
        If AppState.AutoSaveEnabled Then
            Return
        End If
        Dim ExeChanged As Boolean
        Dim FileChanged As Boolean
        Dim I As Integer
        Dim Ftm_File As String
        Dim Ftm_Ver As String
        Dim VerInfo As FileVersionInfo
        Dim Ftm_Exists As Boolean
        Dim WasFound As Boolean
        Dim IsFolder As Boolean
        Dim Ftm_ExeNo As Integer
        Dim Ftm_FileNo As Integer
        Dim EntryExeOk As Boolean
        Dim EntryFileOk As Boolean
        Dim ExeOk As Boolean
        Dim FileOk As Boolean

        ' Changed stays True only for this pass, so callers see whether this call found a
        ' difference.
        Changed = False
        ExeChanged = False
        For I = 0 To AppState.MenuItems.Length - 1
            Dim MarkMissing As Boolean = False
            Ftm_File = AppState.MenuItems(I).Title
            Ftm_Exists = File.Exists(Ftm_File)
            WasFound = AppState.MenuItems(I).IsSelected
            ' Only items not already marked found are probed for version data. A missing file
            ' makes GetVersionInfo throw, which the Catch handles.
            If Ftm_File <> "" AndAlso Not WasFound Then
                Try
                    VerInfo = FileVersionInfo.GetVersionInfo(Ftm_File)
                    Ftm_Ver = VerInfo.FileVersion.ToString()
                Catch ex As Exception
                    AppState.MenuItems(I).IsSelected = False
                    AppState.MenuItems(I).NormalBitmap = CType(AppState.NormalIcon.Clone(), Bitmap)
                    AppState.MenuItems(I).HoverBitmap = CType(AppState.PressedIcon.Clone(), Bitmap)
                    ' A Static local in an instance method lives as long as this object. Only the
                    ' first failure ever seen sets MarkMissing, which forces one redraw even
                    ' though the found state did not change.
                    Static FirstFailure As Boolean = True
                    If FirstFailure Then
                        FirstFailure = False
                        MarkMissing = True
                    End If
                End Try
            End If
            ' An existing file gets its own icon and a tinted hover image, unless this pass is the
            ' forced first-failure redraw.
            If MarkMissing OrElse Ftm_Exists <> WasFound Then
                If Ftm_Exists AndAlso Not MarkMissing Then
                    AppState.MenuItems(I).IsSelected = True
                    AppState.MenuItems(I).NormalBitmap = CType(AppState.MainFormInstance.GetPathIcon(Ftm_File).Clone(), Bitmap)
                    AppState.MenuItems(I).HoverBitmap = AppState.MainFormInstance.CreateTintedBitmap(AppState.MenuItems(I).NormalBitmap, "exe", I)
                Else
                    AppState.MenuItems(I).IsSelected = False
                    AppState.MenuItems(I).NormalBitmap = CType(AppState.NormalIcon.Clone(), Bitmap)
                    AppState.MenuItems(I).HoverBitmap = CType(AppState.PressedIcon.Clone(), Bitmap)
                End If
                ExeChanged = True
            End If
        Next
        If ExeChanged Then
            Changed = True
            AppState.MainFormInstance.InvalidateLists(2)
        End If

        FileChanged = False
        ' File items use the folder flag to choose between a directory test and a file test, so a
        ' folder item whose path is now a file counts as missing.
        For I = 0 To AppState.AlternateMenuItems.Length - 1
            Ftm_File = AppState.AlternateMenuItems(I).Title
            WasFound = AppState.AlternateMenuItems(I).IsSelected
            ' The folder flag (set where the item is loaded or registered) picks which
            ' existence test runs.
            IsFolder = AppState.AlternateMenuItems(I).IsFolder
            If IsFolder Then
                If Directory.Exists(Ftm_File) Then
                    Ftm_Exists = True
                Else
                    Ftm_Exists = False
                End If
            ElseIf File.Exists(Ftm_File) Then
                Ftm_Exists = True
            Else
                Ftm_Exists = False
            End If
            ' On a change, a folder gets the shared folder image with IsVisible True. A file gets
            ' its own icon and a thumbnail, with IsVisible False. Either way a tinted hover image
            ' is made from the new normal bitmap.
            If Ftm_Exists <> WasFound Then
                If Ftm_Exists Then
                    If IsFolder Then
                        AppState.AlternateMenuItems(I).IsSelected = True
                        AppState.AlternateMenuItems(I).IsVisible = True
                        AppState.AlternateMenuItems(I).NormalBitmap = CType(Media.Assets.FolderImage.Clone(), Bitmap)
                        AppState.AlternateMenuItems(I).HoverBitmap = AppState.MainFormInstance.CreateTintedBitmap(AppState.AlternateMenuItems(I).NormalBitmap, "folda", I)
                    Else
                        AppState.AlternateMenuItems(I).NormalBitmap = CType(AppState.MainFormInstance.GetPathIcon(Ftm_File).Clone(), Bitmap)
                        AppState.AlternateMenuItems(I).IsSelected = True
                        AppState.AlternateMenuItems(I).IsVisible = False
                        AppState.MainFormInstance.CreateThumbnail(Ftm_File, AppState.AlternateMenuItems(I).NormalBitmap)
                        AppState.AlternateMenuItems(I).HoverBitmap = AppState.MainFormInstance.CreateTintedBitmap(AppState.AlternateMenuItems(I).NormalBitmap, "file", I)
                    End If
                Else
                    AppState.AlternateMenuItems(I).IsSelected = False
                    AppState.AlternateMenuItems(I).NormalBitmap = CType(AppState.NormalIcon.Clone(), Bitmap)
                    AppState.AlternateMenuItems(I).HoverBitmap = CType(AppState.PressedIcon.Clone(), Bitmap)
                End If
                FileChanged = True
            End If
        Next
        If FileChanged Then
            Changed = True
            AppState.MainFormInstance.InvalidateLists(2)
        End If

        ' Entries whose stored flag differs from their item's found state get a copy of the item's
        ' current bitmap and the new flag. IsEnabled follows the file item and IsVisible follows
        ' the executable item.
        If Changed Then
            For I = 0 To AppState.SelectedEntries.Length - 1
                Ftm_FileNo = AppState.SelectedEntries(I).Height
                Ftm_ExeNo = AppState.SelectedEntries(I).Width
                EntryFileOk = AppState.SelectedEntries(I).IsEnabled
                EntryExeOk = AppState.SelectedEntries(I).IsVisible
                ExeOk = AppState.MenuItems(Ftm_ExeNo).IsSelected
                FileOk = AppState.AlternateMenuItems(Ftm_FileNo).IsSelected
                If EntryFileOk <> FileOk Then
                    AppState.SelectedEntries(I).ThumbnailImage = CType(AppState.AlternateMenuItems(Ftm_FileNo).NormalBitmap.Clone(), Bitmap)
                    AppState.SelectedEntries(I).IsEnabled = FileOk
                End If
                If EntryExeOk <> ExeOk Then
                    AppState.SelectedEntries(I).IconImage = CType(AppState.MenuItems(Ftm_ExeNo).NormalBitmap.Clone(), Bitmap)
                    AppState.SelectedEntries(I).IsVisible = ExeOk
                End If
            Next
            ' BuildDisplayLabels then sets IsVisible and IsEnabled again from the entry's own
            ' paths.
            BuildDisplayLabels()
        End If

        ' Hidden is cleared on every call that gets past the AutoSaveEnabled check, changed or
        ' not.
        AppState.MainFormInstance.Hidden = False
        If ExeChanged Then
            AppState.MainFormInstance.InvalidateLists(2)
            AppState.MainFormInstance.EntryListPicture.Refresh()
        End If
        If FileChanged Then
            AppState.MainFormInstance.InvalidateLists(2)
            AppState.MainFormInstance.ListPanel.Refresh()
        End If
    End Sub

    ''' <summary>
    ''' Counts the non-empty entries that use executable ExeNo and the ones that use file item
    ''' FileNo, each split into IsDefault entries and others. The Object parameters are compared and
    ''' incremented through late binding.
    ''' </summary>
    Public Sub CountLinkedEntries(ExeNo As Object, FileNo As Object, ByRef ExeDefault As Object, ByRef ExeOther As Object, ByRef ExeTotal As Object, ByRef FileDefault As Object, ByRef FileOther As Object, ByRef FileTotal As Object)
        ExeDefault = 0
        ExeTotal = 0
        ExeOther = 0
        FileDefault = 0
        FileTotal = 0
        FileOther = 0
        Dim I As Integer
        Dim IsDef As Boolean
        For I = 0 To AppState.SelectedEntries.Length - 1
            ' Entries with no commands and both names set to なし are left out of every count.
            If IsEmptyEntry(I) Then
                Continue For
            End If
            IsDef = False
            If AppState.SelectedEntries(I).IsDefault Then
                IsDef = True
            End If
            If AppState.SelectedEntries(I).Width = ExeNo Then
                ExeTotal += 1
                If IsDef Then
                    ExeDefault += 1
                Else
                    ExeOther += 1
                End If
            End If
            If AppState.SelectedEntries(I).Height = FileNo Then
                FileTotal += 1
                If IsDef Then
                    FileDefault += 1
                Else
                    FileOther += 1
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Same counting as CountLinkedEntries, but over the before-command index PositionX and the
    ''' after-command index PositionY. One entry can add to both groups.
    ''' </summary>
    Public Sub CountLinkedCommands(FirstRuleNo As Object, SecondRuleNo As Object, ByRef FirstDefault As Object, ByRef FirstOther As Object, ByRef FirstTotal As Object, ByRef SecondDefault As Object, ByRef SecondOther As Object, ByRef SecondTotal As Object)
        FirstDefault = 0
        FirstOther = 0
        FirstTotal = 0
        SecondDefault = 0
        SecondOther = 0
        SecondTotal = 0
        Dim I As Integer
        Dim IsDef As Boolean
        For I = 0 To AppState.SelectedEntries.Length - 1
            IsDef = False
            If AppState.SelectedEntries(I).IsDefault Then
                IsDef = True
            End If
            If IsEmptyEntry(I) Then
                Continue For
            End If
            If AppState.SelectedEntries(I).PositionX = FirstRuleNo Then
                FirstTotal += 1
                If IsDef Then
                    FirstDefault += 1
                Else
                    FirstOther += 1
                End If
            End If
            If AppState.SelectedEntries(I).PositionY = SecondRuleNo Then
                SecondTotal += 1
                If IsDef Then
                    SecondDefault += 1
                Else
                    SecondOther += 1
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' True only when IconFilePath and Category are empty and both Title and Path are the なし
    ''' placeholder.
    ''' </summary>
    Private Function IsEmptyEntry(Index As Object) As Boolean
        Dim Ftm_Str As String = AppState.SelectedEntries(CInt(Index)).IconFilePath
        If Ftm_Str = "" Then
            Ftm_Str = AppState.SelectedEntries(CInt(Index)).Category
            If Ftm_Str = "" Then
                Ftm_Str = AppState.SelectedEntries(CInt(Index)).Title
                If Ftm_Str = "なし" Then
                    Ftm_Str = AppState.SelectedEntries(CInt(Index)).Path
                    If Ftm_Str = "なし" Then
                        Return True
                    End If
                End If
            End If
        End If
        Return False
    End Function

    ''' <summary>
    ''' Adds each character's Asc code times its 1-based position mod 8, so every eighth character
    ''' adds nothing. For example, "AB" gives 65*1 + 66*2 = 197. Empty text returns 0.
    ''' </summary>
    Private Function ComputeTextChecksum(Text As String) As Long
        If Text = "" Then
            Return 0
        End If
        Dim Sum As Long = 0
        Dim I As Integer
        Dim Part As Long
        For I = 1 To Len(Text)
            Part = Asc(Mid(Text, I, 1)) * (I Mod 8)
            Sum = Sum + Part
        Next
        Return Sum
    End Function

    ''' <summary>
    ''' Finds pairs of file items with the same non-empty Path that point at identical content. When
    ''' one lies in this app's folder and the other in another install, MergeFolderItems moves the
    ''' entries from the other-install item into the app-folder item. It then runs the title, record
    ''' and executable deduplication passes.
    ''' </summary>
    Public Sub MergeDuplicateEntries()
        Dim Merged As Boolean = False
        Dim I As Integer
        Dim I2 As Integer
        Dim Name1 As String
        Dim Name2 As String
        Dim Same As Boolean
        Dim File1 As String
        Dim File2 As String
        Dim Ftm_Dummy As String
        Dim Hash1 As String
        Dim Hash2 As String
        Dim Kind1 As String
        Dim Kind2 As String
        Dim Path1 As String
        Dim Path2 As String

        For I = 0 To AppState.AlternateMenuItems.Length - 1
            ' The For bounds are fixed when the loop starts, and MergeFolderItems shortens the
            ' array. These guards keep the indexes in range after a merge.
            If I < AppState.AlternateMenuItems.Length Then
                Name1 = AppState.AlternateMenuItems(I).Path
                For I2 = I + 1 To AppState.AlternateMenuItems.Length - 1
                    If I2 < AppState.AlternateMenuItems.Length Then
                        Name2 = AppState.AlternateMenuItems(I2).Path
                        If Name1 <> "" And Name2 <> "" AndAlso Name1 = Name2 Then
                            Same = False
                            File1 = AppState.AlternateMenuItems(I).Title
                            File2 = AppState.AlternateMenuItems(I2).Title
                            ' Two files count as the same when their hashes match. Two directories
                            ' count as the same just by both existing. A file paired with a
                            ' directory never matches.
                            If File.Exists(File1) Then
                                If File.Exists(File2) Then
                                    Ftm_Dummy = ""
                                    Hash1 = ""
                                    Hash2 = ""
                                    ' Ftm_Dummy is passed to each hash call, and it is reset
                                    ' between the two calls so the second call starts from a known
                                    ' value.
                                    Hash1 = AppState.MainFormInstance.ComputeFileHash(File1, "", Ftm_Dummy)
                                    Ftm_Dummy = CStr(0)
                                    Hash2 = AppState.MainFormInstance.ComputeFileHash(File2, "", Ftm_Dummy)
                                    If Hash1 = Hash2 Then
                                        Same = True
                                    End If
                                End If
                            ElseIf Directory.Exists(File1) AndAlso Directory.Exists(File2) Then
                                Same = True
                            End If
                            If Same Then
                                Path1 = AppState.AlternateMenuItems(I).Title
                                Path2 = AppState.AlternateMenuItems(I2).Title
                                Kind1 = ClassifyPath(Path1)
                                Kind2 = ClassifyPath(Path2)
                                ' Only an app-folder item paired with an other-install item
                                ' merges. The items are passed to MergeFolderItems as the
                                ' other-install item (from) and then the app-folder item (to).
                                If Kind1 = "AppFolda" Or Kind2 = "AppFolda" Then
                                    If Kind1 = "起動時刻管理" And Kind2 = "AppFolda" Then
                                        MergeFolderItems(I, I2)
                                        Merged = True
                                    ElseIf Kind2 = "起動時刻管理" And Kind1 = "AppFolda" Then
                                        MergeFolderItems(I2, I)
                                        Merged = True
                                    End If
                                End If
                            End If
                        End If
                    End If
                Next
            End If
        Next
        ' These three passes run whether or not any folder merge happened.
        MergeDuplicateTitles()
        RemoveDuplicateRecords()
        MergeDuplicateMenuItems()
        ' Only folder merges trigger the main-form resets and the shortcut rebuild here. The other
        ' passes do their own refreshing.
        If Merged Then
            AppState.MainFormInstance.ResetEntryStates()
            AppState.MainFormInstance.ResolveReferences()
            AppState.MainFormInstance.ResetState()
            RefreshStartupShortcuts()
        End If
    End Sub

    ''' <summary>
    ''' Recreates the startup and desktop shortcuts through the main form, but only where a shortcut
    ''' with the expected name already exists. Each existing link is deleted first.
    ''' </summary>
    Public Sub RefreshStartupShortcuts()
        Dim ExePath As String = Application.ExecutablePath
        Dim ExeName As String
        Dim LinkPath As String
        Dim FolderPath As String = Environment.GetFolderPath(Environment.SpecialFolder.Startup)

        ExeName = Path.GetFileNameWithoutExtension(ExePath)
        ' The link name is the executable's name without extension plus a fixed suffix.
        LinkPath = FolderPath & "\" & ExeName & "の短切.lnk"
        If File.Exists(LinkPath) Then
            File.Delete(LinkPath)
            AppState.MainFormInstance.CreateStartupShortcut()
        End If
        FolderPath = Environment.GetFolderPath(Environment.SpecialFolder.Desktop)
        ExeName = Path.GetFileNameWithoutExtension(ExePath)
        LinkPath = FolderPath & "\" & ExeName & "の短切.lnk"
        If File.Exists(LinkPath) Then
            File.Delete(LinkPath)
            AppState.MainFormInstance.CreateDesktopShortcut()
        End If
    End Sub

    ''' <summary>
    ''' Sorts a path into one of five strings by location. "AppFolda" means it lies in the startup
    ''' folder or one level below it. " " means the path is empty. "起動時刻管理App" means the path is
    ''' itself a folder holding one of the numbered executables. "起動時刻管理" means its parent or
    ''' grandparent folder is named debug or 起動時刻管理 and holds a numbered executable. "以外" covers
    ''' everything else.
    ''' </summary>
    Public Function ClassifyPath(FilePath As Object) As String
        Dim InOtherInstall As Boolean
        Dim IsAppFolder As Boolean
        Dim Dir1 As String = Path.GetDirectoryName(CStr(FilePath))
        Dim Dir2 As String = Path.GetDirectoryName(Dir1)
        ' The startup-folder tests run before the empty check and compare exactly, case included.
        If Dir1 = Application.StartupPath Then
            Return "AppFolda"
        End If
        If Dir2 = Application.StartupPath Then
            Return "AppFolda"
        End If
        If FilePath = "" Then
            Return " "
        End If
        InOtherInstall = False
        IsAppFolder = False
        Dim No As Integer
        ' Tries each of the ten numbered executable names, with and without the trailing
        ' underscore. For example, for D:\Old\debug\notes.txt whose folder holds number 05, the
        ' folder name debug makes InOtherInstall True.
        For No = 0 To 9
            If File.Exists(Dir1 & "\起動時刻管理0" & No.ToString() & "_.exe") Or File.Exists(Dir1 & "\起動時刻管理0" & No.ToString() & ".exe") Then
                Dim FolderName1 As String = Path.GetFileName(Dir1).ToLower()
                If FolderName1 = "debug" Or FolderName1 = "起動時刻管理" Then
                    InOtherInstall = True
                End If
            End If
            If File.Exists(Dir2 & "\起動時刻管理0" & No.ToString() & "_.exe") Or File.Exists(Dir2 & "\起動時刻管理0" & No.ToString() & ".exe") Then
                Dim FolderName2 As String = Path.GetFileName(Dir2).ToLower()
                If FolderName2 = "debug" Or FolderName2 = "起動時刻管理" Then
                    InOtherInstall = True
                End If
            End If
        Next
        ' Only a path that is itself a directory can be classed as an app folder, and that class
        ' wins over the other-install result.
        If Directory.Exists(CStr(FilePath)) Then
            For No = 0 To 9
                If File.Exists(FilePath & "\起動時刻管理0" & No.ToString() & "_.exe") Then
                    IsAppFolder = True
                End If
                If File.Exists(FilePath & "\起動時刻管理0" & No.ToString() & ".exe") Then
                    IsAppFolder = True
                End If
            Next
        End If
        If IsAppFolder Then
            Return "起動時刻管理App"
        End If
        If Not InOtherInstall Then
            Return "以外"
        End If
        If InOtherInstall Then
            Return "起動時刻管理"
        End If
        Return ""
    End Function

    ''' <summary>
    ''' Moves entries from file item FromNo to ToNo, then deletes FromNo. An entry in the old
    ''' folder is deleted when its Arguments, before/after commands and schedule fields equal
    ''' those of an entry of file item ToNo; otherwise it is repointed.
    ''' </summary>
    Private Sub MergeFolderItems(FromNo As Object, ToNo As Object)
        ' Both paths are read before any change, because removing FromNo below shifts the array.
        Dim OldPath As String = AppState.AlternateMenuItems(CInt(FromNo)).Title
        Dim NewPath As String = AppState.AlternateMenuItems(CInt(ToNo)).Title
        Dim Count As Integer = AppState.SelectedEntries.Length
        Dim I As Integer
        Dim J As Integer
        Dim Removed As Boolean
        Dim Ftm_Dir As String
        Dim Ftm_Start As Integer
        Dim Ftm_Last As Integer

        ' Count is fixed when the loop starts, while RemoveEntryAt shortens SelectedEntries. The
        ' guard stops reads past the new end.
        For I = 0 To Count - 1
            If I < AppState.SelectedEntries.Length Then
                Ftm_Dir = AppState.SelectedEntries(I).WorkingFolder
                Removed = False
                ' Working folders are compared with OldPath without case. Entries with an empty
                ' folder are never moved.
                If Ftm_Dir <> "" AndAlso OldPath.ToLower() = Ftm_Dir.ToLower() Then
                    For J = 0 To AppState.SelectedEntries.Length - 1
                        If J <> I AndAlso AppState.SelectedEntries(J).Height = CInt(ToNo) AndAlso
                           AppState.SelectedEntries(I).Arguments = AppState.SelectedEntries(J).Arguments AndAlso
                           AppState.SelectedEntries(I).IconFilePath = AppState.SelectedEntries(J).IconFilePath AndAlso
                           AppState.SelectedEntries(I).Category = AppState.SelectedEntries(J).Category AndAlso
                           AppState.SelectedEntries(I).AlphaLevel = AppState.SelectedEntries(J).AlphaLevel AndAlso
                           AppState.SelectedEntries(I).UsageCount = AppState.SelectedEntries(J).UsageCount AndAlso
                           AppState.SelectedEntries(I).Rank = AppState.SelectedEntries(J).Rank AndAlso
                           AppState.SelectedEntries(I).SortIndex = AppState.SelectedEntries(J).SortIndex AndAlso
                           AppState.SelectedEntries(I).Position = AppState.SelectedEntries(J).Position AndAlso
                           AppState.SelectedEntries(I).RunDuration = AppState.SelectedEntries(J).RunDuration Then
                            RemoveEntryAt(I)
                            I = I - 1
                            Removed = True
                            Exit For
                        End If
                    Next
                    If Not Removed Then
                        With AppState.SelectedEntries(I)
                            .Height = CInt(ToNo)
                            .WorkingFolder = NewPath
                        End With
                    End If
                End If
            End If
        Next
        ' Deletes file item FromNo by shifting later items down one slot. Entries whose Height
        ' pointed past FromNo are not renumbered here.
        Ftm_Start = CInt(FromNo)
        For I = Ftm_Start To AppState.AlternateMenuItems.Length - 2
            AppState.AlternateMenuItems(I) = AppState.AlternateMenuItems(I + 1)
        Next
        Ftm_Last = AppState.AlternateMenuItems.Length - 1
        ReDim Preserve AppState.AlternateMenuItems(Ftm_Last - 1)
        ' Keeps DragStartX within the shortened array.
        If AppState.DragStartX >= AppState.AlternateMenuItems.Length - 1 Then
            AppState.DragStartX = AppState.AlternateMenuItems.Length - 1
        End If
        AppState.MainFormInstance.ResolveReferences()
        AppState.MainFormInstance.ListPanel.Refresh()
        AppState.MainFormInstance.ResetEntryStates()
        AppState.MainFormInstance.RefreshSchedule()
        AppState.MainFormInstance.PictureBoxRec.Refresh()
    End Sub

    ''' <summary>
    ''' Removes entry FirstNo when its working folder, both commands and all schedule fields equal
    ''' those of entry SecondNo. Returns whether it removed it. Arguments are not compared.
    ''' </summary>
    Private Function RemoveIfSameEntry(FirstNo As Object, SecondNo As Object) As Boolean
        If AppState.SelectedEntries(CInt(FirstNo)).WorkingFolder = AppState.SelectedEntries(CInt(SecondNo)).WorkingFolder AndAlso
           AppState.SelectedEntries(CInt(FirstNo)).IconFilePath = AppState.SelectedEntries(CInt(SecondNo)).IconFilePath AndAlso
           AppState.SelectedEntries(CInt(FirstNo)).Category = AppState.SelectedEntries(CInt(SecondNo)).Category AndAlso
           AppState.SelectedEntries(CInt(FirstNo)).AlphaLevel = AppState.SelectedEntries(CInt(SecondNo)).AlphaLevel AndAlso
           AppState.SelectedEntries(CInt(FirstNo)).UsageCount = AppState.SelectedEntries(CInt(SecondNo)).UsageCount AndAlso
           AppState.SelectedEntries(CInt(FirstNo)).Rank = AppState.SelectedEntries(CInt(SecondNo)).Rank AndAlso
           AppState.SelectedEntries(CInt(FirstNo)).SortIndex = AppState.SelectedEntries(CInt(SecondNo)).SortIndex AndAlso
           AppState.SelectedEntries(CInt(FirstNo)).Position = AppState.SelectedEntries(CInt(SecondNo)).Position AndAlso
           AppState.SelectedEntries(CInt(FirstNo)).RunDuration = AppState.SelectedEntries(CInt(SecondNo)).RunDuration Then
            RemoveEntryAt(CInt(FirstNo))
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Looks at every ordered pair of entries, a pair of an entry with itself included, whose
    ''' titles match without case but whose Arguments differ. When one executable lies in another
    ''' install and the other in this app's folder, it removes the other-install entry if the two
    ''' entries are otherwise the same.
    ''' </summary>
    Private Sub MergeDuplicateTitles()
        Dim Merged As Boolean = False
        Dim I As Integer
        Dim I2 As Integer
        Dim Title1 As String
        Dim Title2 As String
        Dim Arg1 As String
        Dim Arg2 As String
        Dim Kind1 As String
        Dim Kind2 As String

        For I = 0 To AppState.SelectedEntries.Length - 1
            If I < AppState.SelectedEntries.Length Then
                Title1 = AppState.SelectedEntries(I).Title
                ' Empty titles are replaced so two empty titles still match each other.
                If Title1 = "" Then
                    Title1 = "Nasi"
                End If
                For I2 = 0 To AppState.SelectedEntries.Length - 1
                    If I2 < AppState.SelectedEntries.Length Then
                        Title2 = AppState.SelectedEntries(I2).Title
                        If Title2 = "" Then
                            Title2 = "Nasi"
                        End If
                        If Title1.ToLower() = Title2.ToLower() Then
                            Arg1 = AppState.SelectedEntries(I).Arguments
                            Arg2 = AppState.SelectedEntries(I2).Arguments
                            ' Empty Arguments get a placeholder. Because of the Arguments check
                            ' below, an entry never pairs with itself.
                            If Arg1 = "" Then
                                Arg1 = "Nasi."
                            End If
                            If Arg2 = "" Then
                                Arg2 = "Nasi."
                            End If
                            If Arg1.ToLower() <> Arg2.ToLower() Then
                                Kind1 = ClassifyPath(Arg1)
                                Kind2 = ClassifyPath(Arg2)
                                If Kind1 = "起動時刻管理" And Kind2 = "AppFolda" Then
                                    If RemoveIfSameEntry(I, I2) Then
                                        Merged = True
                                        I = I - 1
                                        I2 = 10000
                                    End If
                                ElseIf Kind2 = "起動時刻管理" And Kind1 = "AppFolda" Then
                                    If RemoveIfSameEntry(I2, I) Then
                                        ' After removing I2, the inner scan restarts from 0,
                                        ' because Next raises −1 to 0. Entry I moves down with
                                        ' the entries after I2.
                                        If I2 < I Then I = I - 1
                                        I2 = -1
                                        Merged = True
                                    End If
                                End If
                            End If
                        End If
                    End If
                Next
            End If
        Next
        ' Refreshes only when at least one entry was removed.
        If Merged Then
            AppState.MainFormInstance.RefreshSchedule()
            AppState.MainFormInstance.ResetState()
        End If
    End Sub

    ''' <summary>
    ''' Deletes entry Index by shifting later entries down one slot and shrinking the array. It then
    ''' reruns RebuildSortOrder and ApplySortMode, so the ranks and counts match the new length, and
    ''' marks all three lists dirty.
    ''' </summary>
    Private Sub RemoveEntryAt(Index As Integer)
        Dim Ftm_Last As Integer
        Dim I As Integer
        For I = Index To AppState.SelectedEntries.Length - 2
            AppState.SelectedEntries(I) = AppState.SelectedEntries(I + 1)
        Next
        Ftm_Last = AppState.SelectedEntries.Length - 1
        ReDim Preserve AppState.SelectedEntries(Ftm_Last - 1)
        ' Keeps SelectedRow within the shortened array.
        If AppState.SelectedRow >= AppState.SelectedEntries.Length - 1 Then
            AppState.SelectedRow = AppState.SelectedEntries.Length - 1
        End If
        RebuildSortOrder()
        ApplySortMode()
        AppState.MainFormInstance.DirtyFirstList = True
        AppState.MainFormInstance.DirtySecondList = True
        AppState.MainFormInstance.DirtyTimeList = True
    End Sub

    ''' <summary>
    ''' Removes later copies of records: two entries match when their executable, folder, both
    ''' commands and schedule keys are all equal. Scanning from the end means only entries with a
    ''' higher index are removed, so the outer index stays valid.
    ''' </summary>
    Public Sub RemoveDuplicateRecords()
        Dim Removed As Boolean = False
        Dim Ftm_No As Integer = 0
        Dim I As Integer
        Dim I2 As Integer
        Dim Same As Boolean
        Dim Arg1 As String
        Dim Dir1 As String
        Dim Icon1 As String
        Dim Cat1 As String
        Dim Time1 As String
        Dim Day1 As String
        Dim Arg2 As String
        Dim Dir2 As String
        Dim Icon2 As String
        Dim Cat2 As String
        Dim Time2 As String
        Dim Day2 As String

        For I = AppState.SelectedEntries.Length - 1 To 0 Step -1
            With AppState.SelectedEntries(I)
                Arg1 = .Arguments
                Dir1 = .WorkingFolder
                Icon1 = .IconFilePath
                Cat1 = .Category
                ' & binds more loosely than + and *, so the key is the sum AlphaLevel*86400 +
                ' UsageCount*3600 + Rank*60 with SortIndex appended as text. For example, 0, 1, 2
                ' and 5 give "3720" & "5" = "37205".
                Time1 = (.AlphaLevel * 3600 * 24 + .UsageCount * 3600 + .Rank * 60 & .SortIndex).ToString()
                Day1 = (.Position * 31 + .RunDuration).ToString()
                ' The day key only counts for kind 12. Every other kind gets -10 so its day fields
                ' are ignored.
                If .AlphaLevel <> 12 Then
                    Day1 = CStr(-10)
                End If
            End With
            ' The inner loop also runs downward, so removing I2 only shifts entries above it,
            ' which this loop has already passed.
            For I2 = AppState.SelectedEntries.Length - 1 To I + 1 Step -1
                With AppState.SelectedEntries(I2)
                    Arg2 = .Arguments
                    Dir2 = .WorkingFolder
                    Icon2 = .IconFilePath
                    Cat2 = .Category
                    Time2 = (.AlphaLevel * 3600 * 24 + .UsageCount * 3600 + .Rank * 60 & .SortIndex).ToString()
                    Day2 = (.Position * 31 + .RunDuration).ToString()
                    If .AlphaLevel <> 12 Then
                        Day2 = CStr(-10)
                    End If
                End With
                Same = False
                If Arg1 = Arg2 AndAlso Dir1 = Dir2 AndAlso Icon1 = Icon2 AndAlso Cat1 = Cat2 AndAlso Time1 = Time2 AndAlso Day1 = Day2 Then
                    Ftm_No = I2
                    Same = True
                    If Same Then
                        RemoveEntryAt(Ftm_No)
                        Removed = True
                    End If
                End If
            Next
            ' Removed is never reset, so after the first removal RefreshSchedule runs after every
            ' remaining outer step.
            If Removed Then
                AppState.MainFormInstance.RefreshSchedule()
            End If
        Next
    End Sub

    ''' <summary>
    ''' Finds executable items whose file names match without case. When one lies in another install
    ''' and the other in this app's folder, it deletes the other-install item, but only if no
    ''' entry's Arguments still name its path.
    ''' </summary>
    Private Sub MergeDuplicateMenuItems()
        Dim Merged As Boolean = False
        Dim I As Integer
        Dim I2 As Integer
        Dim File1 As String
        Dim File2 As String
        Dim Name1 As String
        Dim Name2 As String
        Dim Kind1 As String
        Dim Kind2 As String

        For I = AppState.MenuItems.Length - 1 To 0 Step -1
            File1 = AppState.MenuItems(I).Title
            Name1 = File1
            If Name1 <> "" Then
                Name1 = Path.GetFileName(Name1).ToLower()
                For I2 = I - 1 To 0 Step -1
                    File2 = AppState.MenuItems(I2).Title
                    Name2 = File2
                    If Name2 <> "" Then
                        Name2 = Path.GetFileName(Name2).ToLower()
                        ' Only the file name is compared, so two different programs with the same
                        ' name also pair up here.
                        If Name2 = Name1 Then
                            Kind2 = ClassifyPath(File2)
                            Kind1 = ClassifyPath(File1)
                            ' CountEntriesWithArguments compares full paths without case. A
                            ' referenced item is kept.
                            If Kind2 = "起動時刻管理" And Kind1 = "AppFolda" Then
                                If CountEntriesWithArguments(File2) = 0 Then
                                    RemoveMenuItemAt(I2)
                                    Merged = True
                                End If
                            ElseIf Kind1 = "起動時刻管理" And Kind2 = "AppFolda" Then
                                If CountEntriesWithArguments(File1) = 0 Then
                                    RemoveMenuItemAt(I)
                                    Merged = True
                                End If
                            End If
                        End If
                    End If
                Next
            End If
        Next
        ' RefreshStartupShortcuts runs before ResolveReferences, RefreshEntries and
        ' RefreshSchedule on the main form.
        If Merged Then
            RefreshStartupShortcuts()
            AppState.MainFormInstance.ResolveReferences()
            AppState.MainFormInstance.RefreshEntries()
            AppState.MainFormInstance.RefreshSchedule()
        End If
    End Sub

    ''' <summary>
    ''' Counts entries whose Arguments equal FilePath without case. Both sides map empty text to a
    ''' single space, so an empty FilePath counts the entries with empty Arguments.
    ''' </summary>
    Private Function CountEntriesWithArguments(FilePath As String) As Integer
        Dim Count As Integer = 0
        If FilePath = "" Then
            FilePath = " "
        End If
        Dim I As Integer
        Dim Ftm_Str As String
        For I = 0 To AppState.SelectedEntries.Length - 1
            Ftm_Str = AppState.SelectedEntries(I).Arguments
            If Ftm_Str = "" Then
                Ftm_Str = " "
            End If
            If FilePath.ToLower() = Ftm_Str.ToLower() Then
                Count = Count + 1
            End If
        Next
        Return Count
    End Function

    ''' <summary>
    ''' Deletes executable item Index by shifting later items down and shrinking the array. Entries'
    ''' Width values are not renumbered here.
    ''' </summary>
    Private Sub RemoveMenuItemAt(Index As Object)
        Dim Ftm_Last As Integer
        Dim I As Integer
        For I = CInt(Index) To AppState.MenuItems.Length - 2
            AppState.MenuItems(I) = AppState.MenuItems(I + 1)
        Next
        Ftm_Last = AppState.MenuItems.Length - 1
        ReDim Preserve AppState.MenuItems(Ftm_Last - 1)
        ' Keeps ClickCount within the shortened array.
        If AppState.ClickCount >= AppState.MenuItems.Length - 1 Then
            AppState.ClickCount = AppState.MenuItems.Length - 1
        End If
    End Sub

    ''' <summary>
    ''' Repoints items and entries whose paths still lead into an older copy of the app folder, when
    ''' the same file exists under the current startup folder. The executable pass records that
    ''' older folder in OldAppDir, which the file-item pass needs to recognise the old folder
    ''' itself.
    ''' </summary>
    Public Sub ResolveMovedPaths()
        Dim AppDir As String = Application.StartupPath
        Dim AppDirName As String = Path.GetFileName(AppDir).ToLower()
        Dim OldAppDir As String = ""
        Dim I As Integer
        Dim I2 As Integer
        Dim I3 As Integer
        Dim Ftm_File As String
        Dim FileName As String
        Dim Dir1 As String
        Dim Dir1Full As String
        Dim Dir2 As String
        Dim Dir2Full As String
        Dim NewPath As String
        Dim Found As Boolean
        Dim Moved As Boolean
        Dim Ftm_Str As String

        For I = 0 To AppState.MenuItems.Length - 1
            Ftm_File = AppState.MenuItems(I).Title
            If Ftm_File <> "" Then
                FileName = Path.GetFileName(Ftm_File)
                Dir1 = Path.GetDirectoryName(Ftm_File)
                Dir2 = Path.GetDirectoryName(Dir1)
                Dir2Full = Dir2
                Dir1 = Path.GetFileName(Dir1)
                ' GetFileName of Nothing returns Nothing for a path near the root. The If operator
                ' turns that into "" so ToLower below can be called.
                Dir2 = If(Path.GetFileName(Dir2), "")
                ' Example: the item D:\Old\MyApp\EXE色々\tool.exe with startup folder C:\New\MyApp
                ' matches, because its folder name and its parent's name match but the parent's
                ' full path differs. NewPath becomes C:\New\MyApp\EXE色々\tool.exe.
                If Dir1.ToLower() = "exe色々" AndAlso Dir2.ToLower() = AppDirName AndAlso Dir2Full <> AppDir Then
                    NewPath = AppDir & "\EXE色々\" & FileName
                    If File.Exists(NewPath) Then
                        ' The last matched old app folder is kept for the file-item pass below.
                        OldAppDir = Dir2Full
                        Found = False
                        ' An item is not repointed when another item already holds the new path,
                        ' which keeps the two from becoming duplicates.
                        For I2 = 0 To AppState.MenuItems.Length - 1
                            Ftm_Str = AppState.MenuItems(I2).Title
                            If I <> I2 And Ftm_Str <> "" AndAlso NewPath.ToLower() = AppState.MenuItems(I2).Title.ToLower() Then
                                Found = True
                            End If
                        Next
                        ' Entries that named the old path (compared without case) get the new one
                        ' and are marked visible.
                        If Not Found Then
                            AppState.MenuItems(I).Title = NewPath
                            For I3 = 0 To AppState.SelectedEntries.Length - 1
                                Ftm_Str = AppState.SelectedEntries(I3).Arguments
                                If Ftm_Str <> "" AndAlso Ftm_Str.ToLower() = Ftm_File.ToLower() Then
                                    AppState.SelectedEntries(I3).Arguments = NewPath
                                    AppState.SelectedEntries(I3).IsVisible = True
                                End If
                            Next
                        End If
                    End If
                End If
            End If
        Next

        ' File items use three patterns, tried in order: the grandparent folder's name matches the
        ' app folder's name, the parent folder's name matches it, or the item is the old app
        ' folder found by the executable pass.
        For I = 0 To AppState.AlternateMenuItems.Length - 1
            Ftm_File = AppState.AlternateMenuItems(I).Title
            If Ftm_File <> "" Then
                FileName = Path.GetFileName(Ftm_File)
                Dir1 = Path.GetDirectoryName(Ftm_File)
                Dir1Full = Dir1
                Dir2 = Path.GetDirectoryName(Dir1)
                Dir2Full = Dir2
                Dir1 = Path.GetFileName(Dir1)
                Dir2 = If(Path.GetFileName(Dir2), "")
                Moved = False
                ' For example, D:\Old\MyApp\Docs\a.txt becomes C:\New\MyApp\Docs\a.txt when that
                ' file or folder exists.
                If Dir2.ToLower() = AppDirName Then
                    If Dir2Full <> AppDir Then
                        NewPath = AppDir & "\" & Dir1 & "\" & FileName
                        If File.Exists(NewPath) Or Directory.Exists(NewPath) Then
                            Moved = True
                        End If
                    End If
                ElseIf Dir1.ToLower() = AppDirName Then
                    ' A file directly inside an older app folder becomes the same file name
                    ' directly under the startup folder.
                    If Dir1Full <> AppDir Then
                        NewPath = AppDir & "\" & FileName
                        If File.Exists(NewPath) Or Directory.Exists(NewPath) Then
                            Moved = True
                        End If
                    End If
                ElseIf (FileName.ToLower() = "debug" Or FileName = "起動時刻管理") AndAlso Ftm_File <> AppDir AndAlso OldAppDir = Ftm_File Then
                    ' The old folder itself maps to the startup folder. This needs OldAppDir from
                    ' the executable pass, so the two loops must keep their order.
                    NewPath = AppDir
                    If Directory.Exists(NewPath) Then
                        Moved = True
                    End If
                End If
                ' Applies the same duplicate check as the executable pass, and then moves entry
                ' working folders that matched the old path (without case) and marks them enabled.
                If Moved Then
                    Found = False
                    For I2 = 0 To AppState.AlternateMenuItems.Length - 1
                        Ftm_Str = AppState.AlternateMenuItems(I2).Title
                        If I <> I2 And Ftm_Str <> "" AndAlso NewPath.ToLower() = AppState.AlternateMenuItems(I2).Title.ToLower() Then
                            Found = True
                        End If
                    Next
                    If Not Found Then
                        AppState.AlternateMenuItems(I).Title = NewPath
                        For I3 = 0 To AppState.SelectedEntries.Length - 1
                            Ftm_Str = AppState.SelectedEntries(I3).WorkingFolder
                            If Ftm_Str <> "" AndAlso Ftm_Str.ToLower() = Ftm_File.ToLower() Then
                                AppState.SelectedEntries(I3).WorkingFolder = NewPath
                                AppState.SelectedEntries(I3).IsEnabled = True
                            End If
                        Next
                    End If
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Rebuilds every item's bitmaps from the disk, whatever their current state, and then points
    ''' each entry's images at its items' new normal bitmaps. Items with an empty Title keep their
    ''' old bitmaps.
    ''' </summary>
    Public Sub ReloadIcons()
        Dim I As Integer
        Dim Ftm_File As String
        Dim Ftm_ExeNo As Integer
        Dim Ftm_FileNo As Integer

        For I = 0 To AppState.MenuItems.Length - 1
            Ftm_File = AppState.MenuItems(I).Title
            If Ftm_File <> "" Then
                If File.Exists(Ftm_File) Then
                    AppState.MenuItems(I).NormalBitmap = CType(AppState.MainFormInstance.GetPathIcon(Ftm_File).Clone(), Bitmap)
                    AppState.MenuItems(I).HoverBitmap = AppState.MainFormInstance.CreateTintedBitmap(AppState.MenuItems(I).NormalBitmap, "exe", I)
                Else
                    AppState.MenuItems(I).NormalBitmap = CType(AppState.NormalIcon.Clone(), Bitmap)
                    AppState.MenuItems(I).HoverBitmap = CType(AppState.PressedIcon.Clone(), Bitmap)
                End If
            End If
        Next
        ' A file gets its own icon and a thumbnail, with IsVisible False. A folder gets the shared
        ' folder image, with IsVisible True. A missing path gets the default icons, and its
        ' IsSelected is left as it was.
        For I = 0 To AppState.AlternateMenuItems.Length - 1
            Ftm_File = AppState.AlternateMenuItems(I).Title
            If Ftm_File <> "" Then
                If File.Exists(Ftm_File) Then
                    AppState.AlternateMenuItems(I).NormalBitmap = CType(AppState.MainFormInstance.GetPathIcon(Ftm_File).Clone(), Bitmap)
                    AppState.AlternateMenuItems(I).IsSelected = True
                    AppState.AlternateMenuItems(I).IsVisible = False
                    AppState.MainFormInstance.CreateThumbnail(Ftm_File, AppState.AlternateMenuItems(I).NormalBitmap)
                    AppState.AlternateMenuItems(I).HoverBitmap = AppState.MainFormInstance.CreateTintedBitmap(AppState.AlternateMenuItems(I).NormalBitmap, "file", I)
                ElseIf Directory.Exists(Ftm_File) Then
                    AppState.AlternateMenuItems(I).IsSelected = True
                    AppState.AlternateMenuItems(I).IsVisible = True
                    AppState.AlternateMenuItems(I).NormalBitmap = CType(Media.Assets.FolderImage.Clone(), Bitmap)
                    AppState.AlternateMenuItems(I).HoverBitmap = AppState.MainFormInstance.CreateTintedBitmap(AppState.AlternateMenuItems(I).NormalBitmap, "folda", I)
                Else
                    AppState.AlternateMenuItems(I).NormalBitmap = CType(AppState.NormalIcon.Clone(), Bitmap)
                    AppState.AlternateMenuItems(I).HoverBitmap = CType(AppState.PressedIcon.Clone(), Bitmap)
                End If
            End If
        Next
        ' These entry images are assigned without Clone, unlike RefreshItemState, so an entry
        ' holds the same Bitmap object as its item. The empty Catch blocks skip entries whose
        ' index is out of range.
        For I = 0 To AppState.SelectedEntries.Length - 1
            Ftm_ExeNo = AppState.SelectedEntries(I).Width
            Ftm_FileNo = AppState.SelectedEntries(I).Height
            Try
                AppState.SelectedEntries(I).IconImage = AppState.MenuItems(Ftm_ExeNo).NormalBitmap
            Catch ex As Exception
            End Try
            Try
                AppState.SelectedEntries(I).ThumbnailImage = AppState.AlternateMenuItems(Ftm_FileNo).NormalBitmap
            Catch ex As Exception
            End Try
        Next
    End Sub

    ''' <summary>
    ''' Gives each entry a class number in IntervalSeconds and clears its archive and favourite
    ''' marks. When ConfirmOnExit is set, it then marks one record of each pair of same-executable
    ''' default records that ran within 20 seconds of each other, and finishes with
    ''' MarkRelatedRecords. Returns early until the main form has launched.
    ''' </summary>
    Public Sub ClassifyRecords()
        If Not AppState.MainFormInstance.Launched Then
            Return
        End If
        Dim RangeEnd As Date
        Dim RangeStart As Date
        Dim Margin As Integer
        Dim IsDef1 As Boolean
        Dim IsDef2 As Boolean
        Dim Exe1 As Integer
        Dim Exe2 As Integer
        Dim Cls1 As Integer
        Dim Cls2 As Integer
        Dim StartTime As Date = Now
        Dim EndTime As Date
        Dim Time1 As Date
        Dim Time2 As Date
        Dim Order1 As Integer
        Dim Order2 As Integer
        Dim I As Integer
        Dim I2 As Integer
        Dim Kind As Integer
        Dim Cls As Integer
        Dim SameExe As Boolean
        Dim Ext1 As String
        Dim Ext2 As String
        Dim Sec1 As Integer
        Dim Sec2 As Integer

        For I = 0 To AppState.SelectedEntries.Length - 1
            With AppState.SelectedEntries(I)
                Kind = .AlphaLevel
            End With
            Cls = 0
            ' Maps AlphaLevel to a class: 0 to 7, 11 to 6, 12 to 5, 3 to 3, 2 to 2, 1 to 1, 13 to
            ' 0, and any other value to 4. For example, AlphaLevel 5 gets class 4.
            Select Case Kind
                Case 0
                    Cls = 7
                Case 11
                    Cls = 6
                Case 12
                    Cls = 5
                Case 3
                    Cls = 3
                Case 2
                    Cls = 2
                Case 1
                    Cls = 1
                Case 13
                    Cls = 0
                Case Else
                    Cls = 4
            End Select
            AppState.SelectedEntries(I).IntervalSeconds = Cls
            AppState.SelectedEntries(I).IsArchived = False
            AppState.SelectedEntries(I).IsFavorite = False
        Next
        ' Without ConfirmOnExit only the classes and the cleared marks are kept, and
        ' MarkRelatedRecords is not reached.
        If Not AppState.ConfirmOnExit Then
            Return
        End If
        Margin = 20
        ' Each default entry is compared only with earlier default entries, so every unordered
        ' pair is checked once.
        For I = AppState.SelectedEntries.Length - 1 To 0 Step -1
            If AppState.SelectedEntries(I).IsDefault Then
                With AppState.SelectedEntries(I)
                    Cls1 = .IntervalSeconds
                    Time1 = .LastRunAt
                    Exe1 = .Width
                    Order1 = .IntervalSeconds
                    IsDef1 = .IsDefault
                End With
                ' A run time before the year 2000 is moved one year forward. If that throws, noon
                ' on 2000-01-01 plus CachedIndex years is used instead.
                If Time1.Year < 2000 Then
                    Try
                        Time1 = DateAdd(DateInterval.Year, 1, Time1)
                    Catch ex As Exception
                        Time1 = CDate("2000/01/01 12:00:00")
                        Time1 = DateAdd(DateInterval.Year, AppState.CachedIndex, Time1)
                    End Try
                End If
                ' The match window is 20 seconds either side of the first record's run time.
                RangeEnd = DateAdd(DateInterval.Second, Margin, Time1)
                RangeStart = DateAdd(DateInterval.Second, -Margin, Time1)
                For I2 = I - 1 To 0 Step -1
                    If AppState.SelectedEntries(I2).IsDefault Then
                        With AppState.SelectedEntries(I2)
                            Cls2 = .IntervalSeconds
                            Time2 = .LastRunAt
                            Exe2 = .Width
                            Order2 = .IntervalSeconds
                            IsDef2 = .IsDefault
                        End With
                        If Time2.Year < 2000 Then
                            Try
                                Time2 = DateAdd(DateInterval.Year, 1, Time2)
                            Catch ex As Exception
                                Time2 = CDate("2000/01/01 12:00:00")
                                Time2 = DateAdd(DateInterval.Year, AppState.CachedIndex, Time2)
                            End Try
                        End If
                        If IsDef1 And IsDef2 Then
                            SameExe = False
                            ' Two records share an executable when they have the same non-zero
                            ' Width. When both Widths are 0, they share one when both working
                            ' folders are set and have the same extension without case.
                            If Exe1 = Exe2 Then
                                If Exe1 <> 0 Then
                                    SameExe = True
                                Else
                                    Ext1 = AppState.SelectedEntries(I).WorkingFolder
                                    Ext2 = AppState.SelectedEntries(I2).WorkingFolder
                                    If Ext1 <> "" And Ext2 <> "" Then
                                        Ext1 = Path.GetExtension(Ext1).ToLower()
                                        Ext2 = Path.GetExtension(Ext2).ToLower()
                                        If Ext1 = Ext2 Then
                                            SameExe = True
                                        End If
                                    End If
                                End If
                            End If
                            If SameExe AndAlso (Cls1 = 6 And Cls2 = 6) Then
                                Sec1 = AppState.SelectedEntries(I).Rank * 60 + AppState.SelectedEntries(I).SortIndex
                                Sec2 = AppState.SelectedEntries(I2).Rank * 60 + AppState.SelectedEntries(I2).SortIndex
                                If Sec2 - 20 <= Sec1 And Sec1 <= Sec2 + 20 Then
                                    If Sec1 >= Sec2 Then
                                        AppState.SelectedEntries(I).IsArchived = True
                                    Else
                                        AppState.SelectedEntries(I2).IsArchived = True
                                    End If
                                End If
                            ElseIf SameExe Then
                                ' Within the window and with neither record in class 1, the later
                                ' record is archived when the classes are equal, and otherwise the
                                ' record with the lower class is archived.
                                If RangeStart <= Time2 And Time2 <= RangeEnd And Cls1 <> 1 And Cls2 <> 1 Then
                                    If Order1 = Order2 Then
                                        If Time1 >= Time2 Then
                                            AppState.SelectedEntries(I).IsArchived = True
                                        Else
                                            AppState.SelectedEntries(I2).IsArchived = True
                                        End If
                                    ElseIf Order1 < Order2 Then
                                        AppState.SelectedEntries(I).IsArchived = True
                                    Else
                                        AppState.SelectedEntries(I2).IsArchived = True
                                    End If
                                ElseIf Cls1 = 1 Then
                                    ' Outside that case, a class-1 first record is marked as both
                                    ' favourite and archived. MarkRelatedRecords later reconsiders
                                    ' exactly these records.
                                    AppState.SelectedEntries(I).IsFavorite = True
                                    AppState.SelectedEntries(I).IsArchived = True
                                End If
                            End If
                        End If
                    End If
                Next
            End If
        Next
        EndTime = Now
        ' For example, a start at minute 15, 2.500 s (902500) and an end at minute 15, 3.100 s
        ' (903100) give 600 ms.
        _classifyElapsedMs = EndTime.Minute * 60 * 1000 + EndTime.Second * 1000 + EndTime.Millisecond - (StartTime.Minute * 60 * 1000 + StartTime.Second * 1000 + StartTime.Millisecond)
        MarkRelatedRecords()
    End Sub

    ''' <summary>
    ''' Reconsiders the class-1 default records that ClassifyRecords marked as favourites. It first
    ''' clears their archive mark, then archives one again only when a same-executable default
    ''' record ran within 20 seconds and outranks it. Returns early unless the form has launched and
    ''' ConfirmOnExit is set.
    ''' </summary>
    Public Sub MarkRelatedRecords()
        If Not AppState.MainFormInstance.Launched Then
            Return
        End If
        Dim RangeEnd As Date
        Dim RangeStart As Date
        Dim Margin As Integer
        Dim IsDef1 As Boolean
        Dim IsDef2 As Boolean
        Dim Exe1 As Integer
        Dim Exe2 As Integer
        Dim StartTime As Date = Now
        ' StartTime is taken before this early return, but the elapsed time is stored only when
        ' the method runs to its end.
        If Not AppState.ConfirmOnExit Then
            Return
        End If
        Dim EndTime As Date
        Dim Time1 As Date
        Dim Time2 As Date
        Dim Order1 As Integer
        Dim Order2 As Integer
        Dim I As Integer
        Dim I2 As Integer
        Dim SameExe As Boolean
        Dim Ext1 As String
        Dim Ext2 As String

        ' Clearing all these marks first lets the second pass decide each record afresh.
        For I = AppState.SelectedEntries.Length - 1 To 0 Step -1
            If AppState.SelectedEntries(I).IsFavorite AndAlso AppState.SelectedEntries(I).IntervalSeconds = 1 AndAlso AppState.SelectedEntries(I).IsDefault Then
                AppState.SelectedEntries(I).IsArchived = False
            End If
        Next
        Margin = 20
        ' Unlike ClassifyRecords, each favourite is compared with every other default record,
        ' before and after it.
        For I = AppState.SelectedEntries.Length - 1 To 0 Step -1
            If AppState.SelectedEntries(I).IsFavorite AndAlso AppState.SelectedEntries(I).IntervalSeconds = 1 AndAlso AppState.SelectedEntries(I).IsDefault Then
                With AppState.SelectedEntries(I)
                    Time1 = .LastRunAt
                    Exe1 = .Width
                    Order1 = .IntervalSeconds
                    IsDef1 = .IsDefault
                End With
                If Time1.Year < 2000 Then
                    Try
                        Time1 = DateAdd(DateInterval.Year, 1, Time1)
                    Catch ex As Exception
                        Time1 = CDate("2000/01/01 12:00:00")
                        Time1 = DateAdd(DateInterval.Year, AppState.CachedIndex, Time1)
                    End Try
                End If
                RangeEnd = DateAdd(DateInterval.Second, Margin, Time1)
                RangeStart = DateAdd(DateInterval.Second, -Margin, Time1)
                For I2 = AppState.SelectedEntries.Length - 1 To 0 Step -1
                    If I <> I2 AndAlso AppState.SelectedEntries(I2).IsDefault Then
                        With AppState.SelectedEntries(I2)
                            Time2 = .LastRunAt
                            Exe2 = .Width
                            Order2 = .IntervalSeconds
                            IsDef2 = .IsDefault
                        End With
                        If Time2.Year < 2000 Then
                            Try
                                Time2 = DateAdd(DateInterval.Year, 1, Time2)
                            Catch ex As Exception
                                Time2 = CDate("2000/01/01 12:00:00")
                                Time2 = DateAdd(DateInterval.Year, AppState.CachedIndex, Time2)
                            End Try
                        End If
                        If IsDef1 And IsDef2 Then
                            SameExe = False
                            If Exe1 = Exe2 Then
                                If Exe1 <> 0 Then
                                    SameExe = True
                                Else
                                    Ext1 = AppState.SelectedEntries(I).WorkingFolder
                                    Ext2 = AppState.SelectedEntries(I2).WorkingFolder
                                    If Ext1 <> "" And Ext2 <> "" Then
                                        Ext1 = Path.GetExtension(Ext1).ToLower()
                                        Ext2 = Path.GetExtension(Ext2).ToLower()
                                        If Ext1 = Ext2 Then
                                            SameExe = True
                                        End If
                                    End If
                                End If
                            End If
                            ' For an equal class, the favourite is archived when it ran at the
                            ' same time or later and the other record is not archived at that
                            ' moment, so the result depends on the scan order. A higher class on
                            ' the other record always archives it. For example, a class-1 record
                            ' at 10:00:10 against a class-3 record at 10:00:00 is archived.
                            If SameExe AndAlso (RangeStart <= Time2 And Time2 <= RangeEnd) AndAlso Exe1 = Exe2 Then
                                If Order1 = Order2 Then
                                    If Time1 >= Time2 Then
                                        If Not AppState.SelectedEntries(I2).IsArchived Then
                                            AppState.SelectedEntries(I).IsArchived = True
                                        End If
                                    End If
                                ElseIf Order1 < Order2 Then
                                    AppState.SelectedEntries(I).IsArchived = True
                                End If
                            End If
                        End If
                    End If
                Next
            End If
        Next
        EndTime = Now
        ' Measured the same way as in ClassifyRecords.
        _markElapsedMs = EndTime.Minute * 60 * 1000 + EndTime.Second * 1000 + EndTime.Millisecond - (StartTime.Minute * 60 * 1000 + StartTime.Second * 1000 + StartTime.Millisecond)
    End Sub

    ''' <summary>
    ''' Moves entries that use a legacy browser executable onto the Edge executable item, renaming
    ''' their title, note and arguments. Unless Mode is the force literal, this is skipped when
    ''' HelpFileName exists.
    ''' </summary>
    Public Sub EnsureBrowserEntry(Mode As String)
        If Mode <> "強制" AndAlso File.Exists(AppState.HelpFileName) Then
            Return
        End If
        Dim EdgeNo As Integer = 0
        Dim IeNo As Integer = -1
        Dim I As Integer
        Dim Ftm_File As String
        Dim FileName As String

        For I = 0 To AppState.MenuItems.Length - 1
            Ftm_File = AppState.MenuItems(I).Title
            If Ftm_File <> "" Then
                FileName = Path.GetFileName(Ftm_File)
                If FileName <> "" Then
                    FileName = FileName.ToLower()
                    If FileName = "iexplore.exe" Or FileName = "iexploredummy.exe" Then
                        IeNo = I
                        If EdgeNo >= 1 Then
                            I = 10000
                        End If
                    ElseIf Ftm_File = AppState.EdgeExeName Then
                        EdgeNo = I
                        If IeNo >= 1 Then
                            I = 100000
                        End If
                    End If
                End If
            End If
        Next
        ' IeNo stays -1 when no legacy browser item exists, so only entries with Width -1 would
        ' match. EdgeNo stays 0 when no Edge item exists, so matched entries would point at item
        ' 0. Entries with the なし title are left alone.
        For I = 0 To AppState.SelectedEntries.Length - 1
            If AppState.SelectedEntries(I).Width = IeNo Then
                With AppState.SelectedEntries(I)
                    If .Title <> "なし" Then
                        .Width = EdgeNo
                        .Title = Path.GetFileNameWithoutExtension(AppState.EdgeExeName)
                        .Note = .Title
                        .Arguments = AppState.EdgeExeName
                    End If
                End With
            End If
        Next
    End Sub

    ''' <summary>
    ''' Shows that menu item only when at least one entry's Arguments equals HelpFileName, and hides
    ''' it otherwise.
    ''' </summary>
    Public Sub UpdateEdgeMenuVisibility()
        Dim Found As Boolean = False
        Dim I As Integer
        Dim Ftm_Str As String
        For I = 0 To AppState.SelectedEntries.Length - 1
            Ftm_Str = AppState.SelectedEntries(I).Arguments
            If Ftm_Str = AppState.HelpFileName Then
                Found = True
            End If
        Next
        AppState.MainFormInstance.SixteenthMenuItem.Visible = Found
    End Sub

End Class

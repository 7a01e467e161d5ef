' Keeps the item, entry and schedule-rule arrays held in AppState in step with files shipped
' beside the program, and supplies file lookup, thumbnail and backup helpers for the form. The
' Configure methods register a bundled file through RegisterItem when no alternate menu item has
' its file name, add schedule rules by filling the form's text boxes and calling
' TryAddSecondaryOption, and then persist through the schedule engine, ResetEntryStates,
' SaveSettings and RefreshSchedule. Each selected entry refers to other arrays by index, stored in
' Width, Height, PositionX and PositionY, and ValidateEntryIndexes checks those references.
' Thumbnails pass from CreateThumbnail through MapViewToImage to ApplyRotationSetting and
' RotateBitmap. ReplaceBackup and RestoreFromBackup2 copy the files of StartTimeLogFolder to and
' from its 予備 subfolder.
Partial Public Class MainForm2
    Inherits System.Windows.Forms.Form

    Private _designerFlag As Boolean

    Private Sub RefreshManualList()
        ' The method does its work only while _busy is True.
        If _busy = False Then Return

        Dim manualFolder As String = System.Windows.Forms.Application.StartupPath & "\説明書"
        If System.IO.Directory.Exists(manualFolder) = False Then
            ' The End statement below terminates the whole application, not only this method.
            AppState.ShowInfoMessage("説明書フォルダがありません")
            End
        End If

        Dim targetPaths() As String
        ' Index 0 of both arrays is never filled; matches are stored from index 1 to num, so num
        ' ends as the match count. sourceIndexes holds the loop index i as text and is turned back
        ' into an index further down.
        ReDim targetPaths(0)
        Dim sourceIndexes() As String
        ReDim sourceIndexes(0)
        Dim num As Integer = 0

        Dim sourceList As String = ""
        Dim targetList As String = ""
        For i As Integer = 0 To UBound(AppState.AlternateMenuItems)
            Dim itemPath As String = AppState.AlternateMenuItems(i).Title
            ' Items whose Title is not an existing file are never relinked.
            If System.IO.File.Exists(itemPath) = False Then Continue For

            Dim parentFolder As String = System.IO.Path.GetDirectoryName(itemPath)
            Dim parentName As String = System.IO.Path.GetFileName(parentFolder) '直下フォルダ
            Dim grandFolder As String = System.IO.Path.GetDirectoryName(parentFolder)
            Dim grandName As String = System.IO.Path.GetFileName(grandFolder)
            Dim extension As String = System.IO.Path.GetExtension(itemPath).ToLower
            If extension = ".txt" Then
                Dim textFlag As Integer = 0
            End If

            ' An item inside some other 説明書 folder is matched to the same file name inside the
            ' program's own 説明書 folder.
            If parentName = "説明書" Then
                If manualFolder = parentFolder Then Continue For
                ' HasStartTimeTool looks in this folder and its parent, so a 説明書 folder counts
                ' when its owning folder holds the tool.
                If HasStartTimeTool(parentFolder) = False Then Continue For


                sourceList = sourceList & itemPath & vbCrLf
                targetList = targetList & manualFolder & "\" & System.IO.Path.GetFileName(itemPath) & vbCrLf

                num = num + 1
                ReDim Preserve targetPaths(num)
                ReDim Preserve sourceIndexes(num)
                targetPaths(num) = manualFolder & "\" & System.IO.Path.GetFileName(itemPath)

                sourceIndexes(num) = i
                Continue For

            End If

            ' Any other existing item whose folder, or that folder's parent, holds the tool is
            ' matched to the same file name directly in the startup folder, the parent of
            ' manualFolder.
            If manualFolder = parentFolder Then Continue For
            If HasStartTimeTool(parentFolder) = False Then Continue For

            sourceList = sourceList & itemPath & vbCrLf
            targetList = targetList & System.IO.Path.GetDirectoryName(manualFolder) & "\" & System.IO.Path.GetFileName(itemPath) & vbCrLf

            num = num + 1
            ReDim Preserve targetPaths(num)
            ReDim Preserve sourceIndexes(num)

            targetPaths(num) = System.IO.Path.GetDirectoryName(manualFolder) & "\" & System.IO.Path.GetFileName(itemPath)

            sourceIndexes(num) = i

        Next

        sourceList = ""
        ' Starting at 0 is harmless: targetPaths(0) is Nothing, and File.Exists returns False for
        ' it.
        For i As Integer = 0 To num
            Dim targetPath As String = targetPaths(i)
            ' A match is acted on only when the copy under the program folder really exists.
            If System.IO.File.Exists(targetPath) = False Then Continue For
            Dim isListed As Boolean = False

            ' The check covers every item, including ones already rewritten in this loop, so when
            ' two sources share a file name only the first is relinked. Example: D:\a\x.pdf and
            ' E:\b\x.pdf both match StartupPath\x.pdf; the first gets that Title, the second is
            ' then seen as listed and stays as it is.
            For j As Integer = 0 To UBound(AppState.AlternateMenuItems)
                Dim listedPath As String = AppState.AlternateMenuItems(j).Title
                If listedPath = targetPath Then isListed = True
            Next

            If isListed = True Then Continue For
            ' Only the Title of the original item changes; its position in AlternateMenuItems
            ' stays the same, so indexes held by entries remain valid.
            AppState.AlternateMenuItems(sourceIndexes(i)).Title = targetPath
            sourceList = sourceList & targetPath & vbCrLf

        Next

        ' The rewritten Titles are persisted only through these two calls.
        ResetEntryStates()
        SaveSettings()

    End Sub

    Private Sub ConfigureSamplePlayback()

        ' The setup runs only while the application is minimized to the tray.
        If AppState.IsMinimizedToTray = False Then Return

        ' The file name check is case-insensitive because the stored name is lowercased and
        ' compared with a lowercase literal.
        Dim found As Boolean = False
        For i As Integer = 0 To UBound(AppState.AlternateMenuItems)
            Dim fileName As String = System.IO.Path.GetFileName(AppState.AlternateMenuItems(i).Title)
            If fileName.ToLower = "sample3.png" Then
                found = True
            End If
        Next
        If found = False Then
            Dim samplePath As String = System.Windows.Forms.Application.StartupPath & "\使用Files\Sample3.png"
            If System.IO.File.Exists(samplePath) = True Then RegisterItem(samplePath)

            Dim groupIndex As Integer = 0
            ' DragStartX is whatever an earlier run left in AppState; when it does not point at
            ' the sample, group 0 is used.
            If AppState.AlternateMenuItems(AppState.DragStartX).Title = samplePath Then groupIndex = AppState.DragStartX '再生される

            Dim sample2Path As String = System.Windows.Forms.Application.StartupPath & "\使用Files\Sample2.png"

            ' Only entries still pointing at Sample2.png, opened with the semi-transparent viewer,
            ' with no icon and with one of two category prefixes are switched to Sample3.png.
            For i As Integer = 0 To UBound(AppState.SelectedEntries)
                If AppState.SelectedEntries(i).WorkingFolder = sample2Path Then
                    Dim entryArguments As String = AppState.SelectedEntries(i).Arguments
                    If entryArguments = AppState.SemiTransparentViewerExeName Then
                        Dim iconPath As String = AppState.SelectedEntries(i).IconFilePath
                        If iconPath = "" Then
                            ' The appended digits only lengthen the text; the test below compares
                            ' its first 7 or 10 characters with the two prefixes.
                            Dim categoryText As String = AppState.SelectedEntries(i).Category & "1234567890"
                            Dim timePrefix As String = " /表示時間="
                            Dim flagPrefix As String = " /J7/T/B/F"
                            If Mid(categoryText, 1, Len(timePrefix)) = timePrefix Or Mid(categoryText, 1, Len(flagPrefix)) = flagPrefix Then

                                AppState.SelectedEntries(i).Height = groupIndex '動画グループ指定
                                AppState.SelectedEntries(i).WorkingFolder = samplePath '音ファイル
                                AppState.SelectedEntries(i).ShortcutName = System.IO.Path.GetFileName(samplePath) '音ファイル
                                AppState.SelectedEntries(i).Path = System.IO.Path.GetFileNameWithoutExtension(samplePath) '音ファイル

                            End If
                        End If
                    End If
                End If
            Next

        End If

        ' Without a non-empty first saved path there is nothing to schedule, so only the refresh
        ' and save steps at SkipSetup run.
        If AppState.SavedPaths.Length = 0 Then GoTo SkipSetup
        If AppState.SavedPaths(0) = "" Then GoTo SkipSetup

        Dim altIndex As Integer = -1
        Dim menuIndex As Integer = -1
        Dim ruleIndex As Integer = -1
        Dim pathIndex As Integer = -1
        Dim unusedPath As String = ""

        ' Looks for the first saved path that no selected entry uses as its working folder;
        ' setting the loop variable to 10000 ends each of these loops early.
        For i As Integer = 0 To UBound(AppState.SavedPaths)
            Dim savedPath As String = AppState.SavedPaths(i)

            Dim isUsed As Boolean = False
            For j As Integer = 0 To UBound(AppState.SelectedEntries)
                Dim entryFolder As String = AppState.SelectedEntries(j).WorkingFolder
                If savedPath = entryFolder Then
                    isUsed = True
                    j = 10000
                End If
            Next

            If isUsed = False Then
                unusedPath = AppState.SavedPaths(i)
                pathIndex = i
                i = 10000
            End If

        Next

        ' altIndex, menuIndex and ruleIndex stay -1 when nothing matches, which blocks the record
        ' creation further down.
        For i As Integer = 0 To UBound(AppState.AlternateMenuItems)
            Dim itemPath As String = AppState.AlternateMenuItems(i).Title
            If itemPath = unusedPath Then
                altIndex = i
                i = 10000
            End If
        Next

        For j As Integer = 0 To UBound(AppState.MenuItems)
            Dim itemPath As String = AppState.MenuItems(j).Title
            If AppState.ShortMusicExeName = itemPath Then
                menuIndex = j
                j = 10000
            End If
        Next

        Dim ruleText As String = " /専用短時音楽/演奏秒20"
        Dim ruleTitle As String = "短時音楽20秒"

        ' An entry with this exact category means the short-music setup already exists, so nothing
        ' is added again.
        For i As Integer = 0 To UBound(AppState.SelectedEntries)
            Dim entryCategory As String = AppState.SelectedEntries(i).Category
            If entryCategory = ruleText Then GoTo SkipSetup
        Next

        ' At most four searches are made, each followed by an add attempt when the rule is
        ' missing; once tries reaches 5 the setup is abandoned.
        Dim tries As Integer = 0
        Do
            tries = tries + 1
            If tries >= 5 Then GoTo SkipSetup

            For j As Integer = 0 To UBound(AppState.ScheduleRules)

                Dim ruleCommand As String = AppState.ScheduleRules(j).Name
                Dim isDeleted As Boolean = AppState.ScheduleRules(j).IsDeleted
                If isDeleted = False Then
                    If ruleCommand = ruleText Then
                        ruleIndex = j
                        j = 10000
                    End If
                End If
            Next

            If ruleIndex <> -1 Then Exit Do

            ' TryAddSecondaryOption reads its input from these text boxes, so they must be filled
            ' before the call; ReadCount is set to 10000 just before it.
            FourthTextBox.Text = ruleText
            FirstTextBox.Text = ruleTitle
            AppState.ReadCount = 10000
            TryAddSecondaryOption()

        Loop

        ' A record is created only when all four lookups succeeded.
        If altIndex >= 0 AndAlso menuIndex >= 0 AndAlso ruleIndex >= 0 AndAlso pathIndex >= 0 Then

            Dim pathInfo As String = pathIndex & "  " & AppState.SavedPaths(pathIndex)
            Dim altInfo As String = altIndex & "  " & AppState.AlternateMenuItems(altIndex).Title
            Dim menuInfo As String = menuIndex & "  " & AppState.MenuItems(menuIndex).Title
            Dim ruleInfo As String = ruleIndex & "  " & AppState.ScheduleRules(ruleIndex).Name

            ' These AppState fields are set before SelectedRow grows and StoreCurrentRecord runs,
            ' so that call sees the new indexes and the new last row.
            AppState.ClickCount = menuIndex
            AppState.DragStartX = altIndex
            AppState.ReadyCount = 0
            AppState.ReadCount = ruleIndex
            AppState.OpenCount = 0
            AppState.LastOpenedTime = "2014/04/04 00:05:00"
            AppState.IsHookInstalled = False

            AppState.SelectedRow = UBound(AppState.SelectedEntries) + 1 '最後の採番
            ReDim Preserve AppState.SelectedEntries(AppState.SelectedRow) '残念ながらByValとなる（データの入替え必要）
            AppState.SelectedEntries(AppState.SelectedRow).IsDefault = False

            ' The new last element of SelectedEntries has IsDefault set to False before this call.
            StoreCurrentRecord()

        End If

SkipSetup:

        ' Every path through the method ends with these calls in this order: the schedule engine
        ' refresh, ResetEntryStates, SaveSettings, then RefreshSchedule, which calls SaveRecords.
        AppState.ScheduleEngineInstance.RefreshSchedule()
        ResetEntryStates()
        SaveSettings()
        RefreshSchedule()

    End Sub

    Private Sub ConfigureChimeMusic()

        ' Like ConfigureSamplePlayback, this runs only while minimized to the tray.
        If AppState.IsMinimizedToTray = False Then Return

        Dim found As Boolean
        Dim chimeName As String = "ソラシド.mid"
        found = False
        For i As Integer = 0 To UBound(AppState.AlternateMenuItems)
            Dim fileName As String = System.IO.Path.GetFileName(AppState.AlternateMenuItems(i).Title)
            ' chimeName is already lowercase, so the comparison ignores the case of the stored
            ' file name.
            If fileName.ToLower = chimeName Then
                found = True
            End If
        Next
        If found = False Then
            Dim chimePath As String = System.Windows.Forms.Application.StartupPath & "\使用Files\" & chimeName
            If System.IO.File.Exists(chimePath) = True Then RegisterItem(chimePath)

            ' Each rule is matched by its exact text among the schedule rules that are not
            ' deleted.
            Dim endRule As String = " /専用短時音楽/終了xx:xx:00/演奏秒05"
            Dim startRule As String = " /専用短時音楽/開始xx:59:55/演奏秒15"

            Dim hasEndRule As Boolean = False
            Dim hasStartRule As Boolean = False
            For j As Integer = 0 To UBound(AppState.ScheduleRules)
                Dim ruleCommand As String = AppState.ScheduleRules(j).Name
                Dim isDeleted As Boolean = AppState.ScheduleRules(j).IsDeleted
                If isDeleted = False Then
                    If ruleCommand = endRule Then
                        hasEndRule = True
                    End If
                    If ruleCommand = startRule Then
                        hasStartRule = True
                    End If
                End If
            Next

            ' Each missing rule is added through the same text-box route as in
            ' ConfigureSamplePlayback, without retries.
            If hasEndRule = False Then
                FourthTextBox.Text = endRule
                FirstTextBox.Text = "短時音楽終5秒"
                TryAddSecondaryOption()
            End If

            If hasStartRule = False Then
                FourthTextBox.Text = startRule
                FirstTextBox.Text = "短時音楽始15秒"
                TryAddSecondaryOption()
            End If

            ' When both rules already existed the method returns here, skipping the refresh and
            ' save.
            If hasEndRule = False Or hasStartRule = False Then
            Else
                Return
            End If

            Dim endRuleIndex As Integer
            Dim startRuleIndex As Integer

            For j As Integer = 0 To UBound(AppState.ScheduleRules)
                Dim ruleCommand As String = AppState.ScheduleRules(j).Name
                Dim isDeleted As Boolean = AppState.ScheduleRules(j).IsDeleted
                If isDeleted = hasEndRule Then
                    If ruleCommand = endRule Then
                        endRuleIndex = j
                    End If
                    If ruleCommand = startRule Then
                        startRuleIndex = j
                    End If
                End If
            Next

            Dim hasEndEntry As Boolean = False
            Dim hasStartEntry As Boolean = False
            For j As Integer = 0 To UBound(AppState.SelectedEntries)
                Dim entryCategory As String = AppState.SelectedEntries(j).Category
                Dim titleName As String = System.IO.Path.GetFileName(AppState.SelectedEntries(j).Title).ToLower
                If titleName = AppState.ShortMusicExeName Then
                    Dim category As String = AppState.SelectedEntries(j).Category
                    If entryCategory = endRule Then
                        hasEndEntry = True
                    End If
                    If entryCategory = startRule Then
                        hasStartEntry = True
                    End If
                End If
            Next
        Else
            ' The refresh and save run only when the chime file was already registered; on the
            ' path that registers it, none of these calls is made.
            AppState.ScheduleEngineInstance.RefreshSchedule()
            ResetEntryStates()
            SaveSettings()
            RefreshSchedule()
        End If

    End Sub

    Private Sub ConfigureEndMusic()

        Dim found As Boolean = False
        For i As Integer = 0 To UBound(AppState.AlternateMenuItems)
            Dim fileName As String = System.IO.Path.GetFileName(AppState.AlternateMenuItems(i).Title)
            If fileName.ToLower = "音楽終了.wav" Then
                found = True
            End If
        Next
        ' The file is registered only if it exists in 使用Files and no alternate item already has
        ' this file name.
        If found = False Then
            Dim endMusicPath As String = System.Windows.Forms.Application.StartupPath & "\使用Files\音楽終了.wav"
            If System.IO.File.Exists(endMusicPath) = True Then RegisterItem(endMusicPath)
        End If

        ' The other boxes are cleared so that TryAddSecondaryOption sees only the rule text. No
        ' check for an existing rule with this text is made first, so each call tries to add it
        ' again.
        SecondTextBox.Text = ""
        FirstTextBox.Text = ""
        ThirdTextBox.Text = ""
        FourthTextBox.Text = " /演奏開始20秒後終了"
        TryAddSecondaryOption()

    End Sub

    ''' <summary>
    ''' Returns True when a file named 起動時刻管理 plus one of 18 suffixes, 01 to 09 each with and
    ''' without a trailing underscore, ending in .exe, exists in targetFolder or in its parent.
    ''' </summary>
    Private Function HasStartTimeTool(ByVal targetFolder As Object) As Boolean

        Dim suffixes() As String = New String(17) {"01", "01_", "02", "02_", "03", "03_", "04", "04_", "05", "05_", "06", "06_", "07", "07_", "08", "08_", "09", "09_"}

        Dim unusedFlag As Boolean = False

        Dim unusedCount As Integer = 0

        ' targetFolder arrives as Object and is turned into a String here.
        Dim folder As String = targetFolder
        Dim parentFolder As String = System.IO.Path.GetDirectoryName(folder)
        Dim exists As Boolean = False


        For i As Integer = 0 To UBound(suffixes)
            Dim exePath As String = folder & "\起動時刻管理" & suffixes(i) & ".exe"
            If System.IO.File.Exists(exePath) = True Then exists = True

            exePath = parentFolder & "\起動時刻管理" & suffixes(i) & ".exe"
            If System.IO.File.Exists(exePath) = True Then exists = True

            If exists = True Then
                ' Setting the loop variable beyond the last index ends the search at the first
                ' hit.
                i = 100000
            End If
        Next

        Return exists

    End Function

    ''' <summary>
    ''' Tries candidate locations in a fixed order and returns the first existing path. Example with
    ''' StartupPath C:\X\A\B and file f: C:\X\A\B\data\f, C:\X\A\B\f, C:\X\A\f, C:\X\A\data\f,
    ''' C:\X\A\data\data\f, C:\X\f, C:\X\A\B\説明書\f, C:\X\A\説明書\f, C:\X\A\B\Exe\f, then C:\X\A\Exe\f.
    ''' </summary>
    Public Function FindDataFile(ByVal fileName As String, ByVal showMessage As Boolean) As Object

        Dim filePath As String
        Dim folder As String

        folder = System.Windows.Forms.Application.StartupPath & "\data"
        filePath = folder & "\" & fileName
        If System.IO.File.Exists(filePath) Then Return filePath

        folder = System.Windows.Forms.Application.StartupPath
        filePath = folder & "\" & fileName
        If System.IO.File.Exists(filePath) Then Return filePath

        ' From here folder is the parent of the startup folder, and the two following steps each
        ' add one more \data level to it.
        folder = System.IO.Path.GetDirectoryName(folder)
        filePath = folder & "\" & fileName
        If System.IO.File.Exists(filePath) Then Return filePath

        folder = folder & "\data"
        filePath = folder & "\" & fileName
        If System.IO.File.Exists(filePath) Then Return filePath

        folder = folder & "\data"
        filePath = folder & "\" & fileName
        If System.IO.File.Exists(filePath) Then Return filePath

        folder = System.Windows.Forms.Application.StartupPath
        ' folder becomes the grandparent of the startup folder.
        folder = System.IO.Path.GetDirectoryName(System.Windows.Forms.Application.StartupPath)
        folder = System.IO.Path.GetDirectoryName(folder)

        filePath = folder & "\" & fileName
        If System.IO.File.Exists(filePath) Then Return filePath

        filePath = folder & "\" & fileName
        If System.IO.File.Exists(filePath) Then Return filePath


        filePath = System.Windows.Forms.Application.StartupPath & "\説明書\" & fileName
        If System.IO.File.Exists(filePath) Then Return filePath

        filePath = System.IO.Path.GetDirectoryName(System.Windows.Forms.Application.StartupPath) & "\説明書\" & fileName
        If System.IO.File.Exists(filePath) Then Return filePath


        filePath = System.Windows.Forms.Application.StartupPath & "\Exe\" & fileName
        If System.IO.File.Exists(filePath) Then Return filePath

        filePath = System.IO.Path.GetDirectoryName(System.Windows.Forms.Application.StartupPath) & "\Exe\" & fileName
        If System.IO.File.Exists(filePath) Then Return filePath

        ' The message is optional; the return below happens either way.
        If showMessage = True Then
            Dim message As String = "「" & fileName & "」 が見つかりません"
            AppState.ShowInfoMessage(message)
        End If

        ' When nothing is found this returns the last candidate, the Exe path under the parent
        ' folder, which does not exist, so callers must check for the file themselves.
        Return filePath

    End Function

    Public Sub ApplyRotationSetting(ByVal filePath As String, ByVal image As System.Drawing.Bitmap)
        ' The degree value read from the file is an Integer and is passed on to RotateBitmap's
        ' String setting as its text, such as 90 becoming "90".
        Dim rotation As Integer = AppState.FileInspectorInstance.ReadOrientationDegrees(filePath)
        ' RotateFlip changes the bitmap in place, so the caller's image is rotated even though it
        ' is passed ByVal here.
        If rotation <> 0 Then RotateBitmap(image, rotation)
    End Sub

    ''' <summary>
    ''' Accepts either a degree value or a Japanese word; any other text leaves the image unchanged
    ''' because angle stays 0 and no case matches.
    ''' </summary>
    Public Sub RotateBitmap(ByRef image As System.Drawing.Bitmap, ByVal setting As String)

        Dim angle As Integer = 0

        If setting = "0" Or setting = "標準" Then Return

        ' The values map inversely: "270" gives a 90° clockwise turn and "90" gives a 270° turn,
        ' so a file reporting 90 is turned 270° clockwise.
        If setting = "270" Or setting = "右" Then angle = 90
        If setting = "180" Or setting = "下" Then angle = 180
        If setting = "90" Or setting = "左" Then angle = 270
        ' "-1" or 鏡 mirrors the image left to right instead of rotating it.
        If setting = "-1" Or setting = "鏡" Then angle = -1

        Select Case angle

            Case 90
                image.RotateFlip(System.Drawing.RotateFlipType.Rotate90FlipNone)
            Case 180
                image.RotateFlip(System.Drawing.RotateFlipType.Rotate180FlipNone)
            Case 270
                image.RotateFlip(System.Drawing.RotateFlipType.Rotate270FlipNone)
            Case -1
                image.RotateFlip(System.Drawing.RotateFlipType.RotateNoneFlipX)

        End Select

    End Sub

    ''' <summary>
    ''' Only the listed image extensions are handled; for any other file thumbnail is left exactly
    ''' as the caller passed it.
    ''' </summary>
    Public Sub CreateThumbnail(ByVal filePath As Object, ByRef thumbnail As Object)

        Dim x1 As Integer
        Dim x2 As Integer
        Dim y1 As Integer
        Dim y2 As Integer

        Dim extension As String = System.IO.Path.GetExtension(filePath).ToLower

        Select Case extension
            Case ".jpg", ".jpeg", ".jpe", ".jfif", ".png", ".bmp", ".dib", ".tiff", ".tif", ".gif", ".wmf", ".emf", ".exif"
                Try
                    Dim source As System.Drawing.Bitmap = System.Drawing.Bitmap.FromFile(System.IO.Path.GetFullPath(filePath)) ' GDI+ under Mono takes no path written with "\"
                    ' The thumbnail is always a 48 by 48 canvas; areas not covered by the drawn
                    ' image stay transparent.
                    Dim thumb As New System.Drawing.Bitmap(48, 48)
                    Dim g As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(thumb)
                    ' MapViewToImage is given the source's two corners, (0,0) and (width,height),
                    ' and yields x1, y1, x2 and y2, the rectangle inside the thumbnail where the
                    ' source is drawn.
                    MapViewToImage(0, 0, x1, y1, thumb.Width, thumb.Height, source.Width, source.Height)
                    MapViewToImage(source.Width, source.Height, x2, y2, thumb.Width, thumb.Height, source.Width, source.Height)
                    g.DrawImage(source, x1, y1, x2 - x1, y2 - y1)

                    ' The rotation is applied to the small thumbnail, not the loaded source, using
                    ' the orientation read from the original file.
                    ApplyRotationSetting(filePath, thumb)

                    thumbnail = thumb.Clone
                Catch ex As Exception
                    ' Any failure while loading or drawing gives a copy of the default icon, so
                    ' the caller always gets an image for a handled extension.
                    thumbnail = AppState.DefaultIcon.Clone
                End Try
            Case Else
        End Select

    End Sub

    ''' <summary>
    ''' The methods below only pass the command to ListFileStoreInstance, which loads, saves and
    ''' sorts the four list files.
    ''' </summary>
    Public Sub StartPlayback()
        AppState.ListFileStoreInstance.SortExeFiles()
    End Sub

    Public Sub StopPlayback()
        AppState.ListFileStoreInstance.SortNormalFiles()
    End Sub

    Public Sub PausePlayback()
        AppState.ListFileStoreInstance.LoadSwitchEntries()
    End Sub

    Public Sub ResumePlayback()
        AppState.ListFileStoreInstance.SaveSwitchEntries()
    End Sub

    Public Sub SkipToNext()
        AppState.ListFileStoreInstance.SortSwitchEntries()
    End Sub

    Public Sub ResetSchedule()
        AppState.ListFileStoreInstance.ReorderRecords()
    End Sub

    ''' <summary>
    ''' ConfigureSamplePlayback and ConfigureChimeMusic end with this call, so records are written
    ''' through SaveRecords after their setup.
    ''' </summary>
    Public Sub RefreshSchedule()
        AppState.ListFileStoreInstance.SaveRecords()
    End Sub

    Public Sub ClearSchedule()
        AppState.ListFileStoreInstance.LoadRecords()
    End Sub

    ''' <summary>
    ''' Each entry stores indexes into other arrays: Width into MenuItems, Height into
    ''' AlternateMenuItems, and PositionX and PositionY into ScheduleRules.
    ''' </summary>
    Private Sub ValidateEntryIndexes()

        For i As Integer = 0 To UBound(AppState.SelectedEntries)
            Dim menuIndex As Integer = AppState.SelectedEntries(i).Width
            Dim altIndex As Integer = AppState.SelectedEntries(i).Height
            Dim ruleIndex1 As Integer = AppState.SelectedEntries(i).PositionX
            Dim ruleIndex2 As Integer = AppState.SelectedEntries(i).PositionY
            Dim value As String
            Dim lastError As Exception
            ' Reading each Title or Name only serves to raise an exception when an index is out of
            ' range or the element is missing.
            Try
                value = AppState.MenuItems(menuIndex).Title
                value = AppState.AlternateMenuItems(altIndex).Title
                value = AppState.ScheduleRules(ruleIndex1).Name
                value = AppState.ScheduleRules(ruleIndex2).Name
            Catch ex As Exception
                lastError = ex
                ' The first bad entry sets IsSaved to True and stops the scan, so later entries
                ' are not checked.
                AppState.IsSaved = True
                Exit For
            End Try
        Next

    End Sub

    Private Sub ReplaceBackup()

        ' Both backup methods work only on files directly in this folder; subfolders, including 予備
        ' itself, are neither copied nor emptied.
        Dim baseFolder As String = AppState.StartTimeLogFolder '1.本体フォルダとなっている

        Dim backupFolder As String = baseFolder & "\予備"
        ' An existing backup folder is emptied first, so afterwards it holds exactly the base
        ' folder's current files.
        If System.IO.Directory.Exists(backupFolder) = False Then
            System.IO.Directory.CreateDirectory(backupFolder)
        Else
            Dim oldFiles() As String
            oldFiles = System.IO.Directory.GetFiles(backupFolder)
            If oldFiles.Length >= 1 Then
                For i As Integer = 0 To UBound(oldFiles)
                    Dim oldFile As String = oldFiles(i)
                    System.IO.File.Delete(oldFile)
                Next
            End If
        End If

        ' GetFiles returns only files, so the 予備 folder is not copied into itself.
        Dim files() As String = System.IO.Directory.GetFiles(baseFolder)
        For i As Integer = 0 To UBound(files)
            Dim sourceFile As String = files(i)
            Dim fileName As String = System.IO.Path.GetFileName(sourceFile)
            Dim destFile As String = backupFolder & "\" & fileName
            FileCopy(sourceFile, destFile)
        Next

    End Sub

    Private Sub RestoreFromBackup2()

        Dim baseFolder As String = AppState.StartTimeLogFolder '1.本体フォルダとなっている

        Dim backupFolder As String = baseFolder & "\予備"
        ' If no backup folder exists, it is created empty and nothing is restored.
        If System.IO.Directory.Exists(backupFolder) = False Then
            System.IO.Directory.CreateDirectory(backupFolder)
        Else
            Dim backupFiles() As String
            backupFiles = System.IO.Directory.GetFiles(backupFolder)
            ' Each backup file is copied over the file of the same name in the base folder; base
            ' files with no backup copy are left as they are.
            For i As Integer = 0 To UBound(backupFiles)
                Dim backupFile As String = backupFiles(i)
                Dim fileName As String = System.IO.Path.GetFileName(backupFile)
                Dim destFile As String = baseFolder & "\" & fileName
                FileCopy(backupFile, destFile)
            Next
        End If

    End Sub

End Class

' Keeps dated copies of the settings files, converts stored timestamps to and from text, and finds
' the helper executables the form launches. BackupSettingsBeforeMerge and BackupCurrentSettings
' copy the top-level files of a folder into a dated subfolder of 保存設定, and the second names that
' folder with GetCopySourceLabel. At startup LocateRequiredFiles searches the startup folder and
' its ExeCategoryName subfolder and stores each tool's path in AppState. VerifyRequiredFiles
' repeats that search for five tools and ends the process if one is missing. AssignViewerKinds
' then matches each program item's file against those stored paths to set its content kind, and
' EnsureSettingsFolder ends the process when the root settings folder is gone.
Imports Microsoft.Win32
Imports System.IO
Imports System.Security.Cryptography
Imports VB = Microsoft.VisualBasic

Partial Public Class MainForm
    Inherits Form

#Region "設定保存フォルダのファイルを整理"

    ''' <summary>
    ''' 設定保存フォルダのファイルを退避
    ''' --------------->
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub BackupSettingsBeforeMerge()
        Dim p As String
        Dim pFrom() As String
        Dim pTo As String
        Dim i As Integer
        Dim shi As String
        Dim shiTo As String
        Dim ds As String

        ' Year is padded to four digits and month and day to two by taking the right end of a
        ' zero-prefixed string, so month 3 becomes "03". The folder name is yyyy_MM_dd followed by
        ' 合体前退避.
        ds = VB.Right("0000" & Now.Year, 4) & "_" & VB.Right("0000" & Now.Month, 2) & "_" & VB.Right("0000" & Now.Day, 2) & "合体前退避"
        p = AppState.AppRootFolder & "\" & "保存設定" & "\" & ds '保存先フォルダ
        ' The existence check makes this a once-per-day backup: a second call on the same date
        ' returns without copying, so the first snapshot of the day is kept.
        If Directory.Exists(p) Then Exit Sub 'すでに存在していればコピーしない
        ' GetFiles returns only files directly in the root, so 保存設定 and any other subfolders are
        ' not copied into the backup.
        pFrom = Directory.GetFiles(AppState.AppRootFolder)
        If pFrom.Length <= 0 Then Exit Sub 'なにもなければコピーしない
        ' The folder is created only after at least one file is known to exist, so an empty root
        ' leaves no empty dated folder behind.
        Directory.CreateDirectory(p)
        For i = 0 To pFrom.Length - 1
            shi = pFrom(i)
            pTo = p & "\" & Path.GetFileName(pFrom(i))
            FileCopy(shi, pTo)
        Next

    End Sub

    ''' <summary>
    ''' コピー元を表す名前を返す
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetCopySourceLabel() As String
        Dim s1 As String
        Dim s2 As String
        Dim s3 As String
        Dim n As Integer
        Dim s As String

        ' The label is chosen by the first of three differences: Windows name, then computer name,
        ' then, when both match, the source user name.
        If AppState.DestinationPc.WindowsName <> AppState.SourcePc.WindowsName Then
            s = AppState.SourcePc.WindowsName
            ' Padding with three spaces keeps the one-, two- and three-character tails at their
            ' full length even for very short names. For example, a name of "7" gives s2 = " 7"
            ' and still matches the s1 test.
            s1 = VB.Right("   " & s, 1).ToUpper()
            s2 = VB.Right("   " & s, 2).ToUpper()
            s3 = VB.Right("   " & s, 3).ToUpper()
            n = Len(s)
            ' Tests run in order and the first match wins. For "Windows 8.1" the tails are "1",
            ' ".1" and "8.1", so the XP, TA, 7 and 10 tests fail and the 8.1 test gives Win8. For
            ' "Windows 10" the search stops at the s2 = "10" test.
            If s2 = "XP" Then
                s = "XPからコピー"
            ElseIf s2 = "TA" Then
                ' A trailing TA alone is not enough. The last five characters must read VISTA,
                ' otherwise the name is reported as unknown Windows.
                If n >= 5 AndAlso VB.Right(s, 5).ToUpper() = "VISTA" Then
                    s = "Vistaからコピー"
                Else
                    s = "不明Windowsからコピー"
                End If
            ElseIf s1 = "7" Then
                s = "Win7からコピー"
            ElseIf s2 = "10" Then
                s = "Win10からコピー"
            ElseIf s3 = "8.1" Or s3 = "8.0" Or s1 = "8" Then
                s = "Win8からコピー"
            Else
                s = "不明Windowsからコピー"
            End If
            Return s
        End If

        Dim pc As String
        If AppState.DestinationPc.ComputerName <> AppState.SourcePc.ComputerName Then
            pc = AppState.SourcePc.ComputerName
            ' Long computer names are cut to seven characters, so a source named WORKSTATION01
            ' yields PC_WORKSTAからコピー.
            If Len(pc) >= 7 Then
                pc = VB.Left(pc, 7)
            End If
            pc = "PC_" & pc & "からコピー"
            Return pc
        End If

        ' Reached only when both the Windows name and the computer name match the destination.
        Dim us As String = AppState.SourcePc.UserName & "からコピー"
        Return us
    End Function

    ''' <summary>
    ''' 設定保存フォルダのファイルを退避
    ''' --------------->
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub BackupCurrentSettings()
        Dim p As String
        Dim pFrom() As String
        Dim pTo As String
        Dim i As Integer
        Dim shi As String
        Dim shiTo As String
        Dim ds As String

        ' Uses the same yyyy_MM_dd prefix as BackupSettingsBeforeMerge, followed by a space and
        ' the source label, so backups from different sources on one day go to separate folders.
        ds = VB.Right("0000" & Now.Year, 4) & "_" & VB.Right("0000" & Now.Month, 2) & "_" & VB.Right("0000" & Now.Day, 2) & " " & GetCopySourceLabel()
        p = AppState.AppRootFolder & "\" & "保存設定" & "\" & ds '保存先フォルダ
        ' Unlike the pre-merge backup, an existing folder does not stop the copy; the files are
        ' still copied into it.
        If Directory.Exists(p) = False Then Directory.CreateDirectory(p)
        ' Only the files directly in StagingFolder are copied.
        pFrom = Directory.GetFiles(AppState.StagingFolder)
        For i = 0 To pFrom.Length - 1
            shiTo = pFrom(i)
            pTo = p & "\" & Path.GetFileName(shiTo)
            FileCopy(shiTo, pTo)
        Next
    End Sub
#End Region

    ''' <summary>
    ''' DateTimeを"yyyy/MM/dd HH:mm:ss"形式にして返す
    ''' </summary>
    ''' <param name="dt"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function FormatTimestamp(dt As DateTime) As String
        Dim s As String = ""
        Try
            ' The year is padded to four digits on its own and Format supplies the rest. The "/"
            ' and ":" in the pattern are .NET date and time separators taken from the current
            ' culture.
            s = VB.Right("0000" & dt.Year, 4)
            s &= Format(dt, "/MM/dd HH:mm:ss")
        Catch ex As Exception
            ' Any formatting failure yields this fixed timestamp instead of raising an exception.
            s = "2000/01/01 00:00:00"
        End Try
        Return s
    End Function

    ''' <summary>
    ''' 文字列として保存されているDateをDate型に
    ''' </summary>
    ''' <remarks></remarks>
    Private Function ParseTimestamp(ByVal s As String) As Date
        Dim d As Date
        Dim YearSave As Integer
        Dim dn As Date
        Try
            ' Val reads the leading number of the first four characters: a string that starts with
            ' four digits gives that number, and one that starts with letters gives 0.
            YearSave = Val(Mid(s, 1, 4))
            ' CDate parses the whole string with the current culture. Text it cannot read throws,
            ' and the catch branch builds the fallback value.
            d = CDate(s)
            If d.Year <> YearSave Then
                ' If the stored year differs from the one CDate parsed, the date is shifted by
                ' AppState.CalendarYearOffset years. Parsing and this shift both use YearSave, the first
                ' four characters of s.
                d = DateAdd(DateInterval.Year, AppState.CalendarYearOffset, d)
            End If
        Catch ex As Exception
            ' The fallback is built from the current time by stepping each field back to the first
            ' second of year 2000. For example, 31 March at 15:42:10 moves to year 2000, then
            ' month −2 gives 31 January, day −30 gives the 1st, and the time fields are cleared.
            ' The month moves before the day and January has 31 days, so no step produces an
            ' invalid date. Fractional seconds of Now are not removed.
            d = Now
            dn = Now
            d = DateAdd(DateInterval.Year, 2000 - dn.Year, d)
            d = DateAdd(DateInterval.Month, 0 - dn.Month + 1, d)
            d = DateAdd(DateInterval.Day, 0 - dn.Day + 1, d)
            d = DateAdd(DateInterval.Hour, 0 - dn.Hour, d)
            d = DateAdd(DateInterval.Minute, 0 - dn.Minute, d)
            d = DateAdd(DateInterval.Second, 0 - dn.Second, d)
        End Try

        Return d
    End Function

    ''' <summary>
    ''' 保存先フォルダがなくなっていたらMsgBoxを出し即時終了
    ''' </summary>
    ''' <remarks></remarks>
    Sub EnsureSettingsFolder()
        ' End stops the process at once without the normal form closing, so nothing after this
        ' call runs when the folder is missing.
        If IO.Directory.Exists(AppState.AppRootFolder) = False Then
            AppState.ShowMessage("保存設定が不正消去されているので強制終了します")
            End
        End If
    End Sub

#Region "ブラウザ、メディアプレイヤー"
    ''' <summary>
    ''' Windows Media Player のパスを返す
    ''' </summary>
    Function FindMediaPlayerPath()

        Dim fullPath As String
        Dim p As String
        Dim s As String

        ' The Program Files folder reported by the environment is tried first, then fixed
        ' spellings of Program Files locations. The first path that exists is returned, and an
        ' empty string means none was found.
        s = "Windows Media Player\wmplayer.exe"
        p = Environment.GetFolderPath(Environment.SpecialFolder.ProgramFiles)
        fullPath = p & "\" & s
        If System.IO.File.Exists(fullPath) Then Return fullPath

        p = "C:\Program Files"
        fullPath = p & "\" & s
        If IO.File.Exists(fullPath) Then Return fullPath

        p = "C:\Program Files(86)"
        fullPath = p & "\" & s
        If IO.File.Exists(fullPath) Then Return fullPath

        p = "C:\Program Files (86)"
        fullPath = p & "\" & s
        If IO.File.Exists(fullPath) Then Return fullPath

        p = "C:\Program Files(x86)"
        fullPath = p & "\" & s
        If IO.File.Exists(fullPath) Then Return fullPath

        p = "C:\Program Files (x86)"
        fullPath = p & "\" & s
        If IO.File.Exists(fullPath) Then Return fullPath

        Return ""
    End Function

    ''' <summary>
    ''' Internet Explorerのパスを返す
    ''' </summary>
    Function FindInternetExplorerPath()

        Dim fullPath As String
        Dim p As String
        Dim s As String

        ' Uses the same search order as FindMediaPlayerPath but one fewer fixed location. Callers
        ' get an empty string when nothing exists.
        s = "Internet Explorer\iexplore.exe"
        p = Environment.GetFolderPath(Environment.SpecialFolder.ProgramFiles)
        fullPath = p & "\" & s
        If IO.File.Exists(fullPath) Then Return fullPath

        p = "C:\Program Files"
        fullPath = p & "\" & s
        If IO.File.Exists(fullPath) Then Return fullPath

        p = "C:\Program Files(86)"
        fullPath = p & "\" & s
        If IO.File.Exists(fullPath) Then Return fullPath

        p = "C:\Program Files(x86)"
        fullPath = p & "\" & s
        If IO.File.Exists(fullPath) Then Return fullPath

        p = "C:\Program Files (x86)"
        fullPath = p & "\" & s
        If IO.File.Exists(fullPath) Then Return fullPath

        Return ""
    End Function
#End Region

#Region "実行ファイルの存在確認"
    ''' <summary>
    ''' Sets each program item's content kind, stored in its Height field, by matching the item's
    ''' file path against the tool paths filled in by LocateRequiredFiles and VerifyRequiredFiles.
    ''' The kinds it assigns depend on those paths having been set first.
    ''' </summary>
    Sub AssignViewerKinds()
        Dim i As Integer
        Dim s1 As String
        Dim s2 As String
        Dim hantoumei As Boolean
        Dim fn As String
        Dim pn As String
        Dim pc As String
        Dim fp As String

        For i = 0 To AppState.ProgramItems.Length - 1
            fp = AppState.ProgramItems(i).FileName
            pn = IO.Path.GetDirectoryName(fp)
            ' The directory of SimpleTimerExe is the reference folder for every item.
            fn = IO.Path.GetDirectoryName(AppState.SimpleTimerExe)
            pc = Environment.GetFolderPath(Environment.SpecialFolder.ProgramFiles)
            hantoumei = False
            s1 = IO.Path.GetFileName(pn)
            s2 = IO.Path.GetFileName(fn)
            ' An item stored under a different folder with the same last folder name is treated as
            ' the same install in another place, and its path is rebased. For example,
            ' D:\old\Tools\a.exe with the timer in C:\new\Tools becomes C:\new\Tools\a.exe before
            ' matching.
            If pn <> fn AndAlso s1 = s2 Then
                hantoumei = True
            End If
            If hantoumei Then fp = fn & "\" & IO.Path.GetFileName(fp)

            ' Select Case compares whole path strings for equality and takes the first matching
            ' case, so if two AppState paths hold the same value the earlier case decides.
            ' Anything unmatched becomes Undetermined.
            Select Case fp
                Case AppState.TranslucentViewerExe
                    AppState.ProgramItems(i).Height = AppState.ContentKind.Viewer
                Case AppState.FileDetailViewerExe
                    AppState.ProgramItems(i).Height = AppState.ContentKind.Undetermined
                Case AppState.ViewerCommandExe
                    AppState.ProgramItems(i).Height = AppState.ContentKind.Viewer
                Case AppState.SimpleTimerExe
                    AppState.ProgramItems(i).Height = AppState.ContentKind.None
                Case AppState.SeeThroughChangerExe
                    AppState.ProgramItems(i).Height = AppState.ContentKind.GeneralImage
                Case AppState.GridPaperViewerExe
                    AppState.ProgramItems(i).Height = AppState.ContentKind.None
                Case AppState.ExecuteOnlyExe
                    AppState.ProgramItems(i).Height = AppState.ContentKind.None
                Case AppState.ShortMusicPlayerExe
                    AppState.ProgramItems(i).Height = AppState.ContentKind.ShortMusic
                Case AppState.ShortVideoPlayerExe
                    AppState.ProgramItems(i).Height = AppState.ContentKind.ShortVideo
                Case AppState.ShortTimerExe
                    AppState.ProgramItems(i).Height = AppState.ContentKind.ShortTimer
                Case AppState.ExplorerPath
                    AppState.ProgramItems(i).Height = AppState.ContentKind.Undetermined
                Case AppState.TaskManagerPath
                    AppState.ProgramItems(i).Height = AppState.ContentKind.None
                Case AppState.MediaPlayerPath
                    AppState.ProgramItems(i).Height = AppState.ContentKind.GeneralMusic
                Case AppState.InternetExplorerPath
                    AppState.ProgramItems(i).Height = AppState.ContentKind.Web
                Case Else
                    AppState.ProgramItems(i).Height = AppState.ContentKind.Undetermined
            End Select
        Next
    End Sub
#End Region

#Region "起動時"

#Region "半透明実行ファイル名設定"
    ''' <summary>
    ''' 起動時の準備
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub LocateRequiredFiles()
        Dim p As String
        Dim pq() As String
        Dim i As Integer
        Dim exi As String
        Dim Find As Boolean

        ' Suffixes tried in order after 半透明Viewer when looking for the translucent viewer,
        ' starting with no suffix.
        pq = {"", "_", "0_", "0", "1", "1_", "2", "2_", "3", "3_", "4", "4_", "5", "5_", "6", "6_", "7", "7_", "8", "8_", "9", "9_"}
        exi = Application.StartupPath & "\" & AppState.ExeCategoryName & "\"
        ' Clipboard errors are swallowed so a busy clipboard cannot stop startup.
        Try : My.Computer.Clipboard.Clear() : Catch ex As Exception : End Try
        ' Each tool is looked for first directly in the startup folder, then in its
        ' ExeCategoryName subfolder. When both fail, the path keeps the subfolder location so
        ' later launches point there, and for this tool a message names the missing file.
        p = Application.StartupPath & "\" & AppState.ViewerCommandPath : If IO.File.Exists(p) Then AppState.ViewerCommandExe = p : GoTo E
        p = Application.StartupPath & "\" & AppState.ExeCategoryName & "\" & AppState.ViewerCommandPath : If IO.File.Exists(p) Then AppState.ViewerCommandExe = p : GoTo E
        AppState.ViewerCommandExe = p : AppState.ShowMessage(exi & vbCrLf & AppState.ViewerCommandPath & vbCrLf & "実行に必要なファイルがありません")
E:
        Find = False
        ' Only the first check in each pass uses the suffixed name; the subfolder check always
        ' uses TranslucentViewerPath. On a hit Find is set and i is pushed past the end, so the
        ' loop stops after that pass.
        For i = 0 To pq.Length - 1
            AppState.TranslucentViewerExe = "半透明Viewer" & pq(i) & ".exe"
            Try : My.Computer.Clipboard.Clear() : Catch ex As Exception : End Try
            p = Application.StartupPath & "\" & AppState.TranslucentViewerExe : If IO.File.Exists(p) Then Find = True : AppState.TranslucentViewerExe = p : GoTo 半透明Viewer存在したときの処理
            p = Application.StartupPath & "\" & AppState.ExeCategoryName & "\" & AppState.TranslucentViewerPath : If IO.File.Exists(p) Then Find = True : AppState.TranslucentViewerExe = p
半透明Viewer存在したときの処理:
            If Find Then i = 1000
        Next
        ' With no match, the viewer path falls back to 半透明Viewer2_.exe in the ExeCategoryName
        ' subfolder and the user is told the file is missing.
        If Find = False Then AppState.TranslucentViewerExe = "半透明Viewer2_.exe" : p = Application.StartupPath & "\" & AppState.ExeCategoryName & "\" & AppState.TranslucentViewerExe : AppState.TranslucentViewerExe = p : AppState.ShowMessage(exi & vbCrLf & AppState.TranslucentViewerPath & vbCrLf & "実行に必要なファイルがありません")
        ' The name follows whichever suffixed file was found, or the fallback name.
        AppState.PlaceholderName = Path.GetFileNameWithoutExtension(AppState.TranslucentViewerExe) 'ファイルもしくはフォルダの名前を取り出す

        ' The help file is looked for in the startup folder, then in 説明書 beside the startup
        ' folder, then in 説明書 inside it. When none exists, HelpChmFile keeps its previous value
        ' and no message is shown.
        p = Application.StartupPath & "\" & AppState.HelpChmName
        If IO.File.Exists(p) Then AppState.HelpChmFile = p : GoTo D
        p = IO.Path.GetDirectoryName(Application.StartupPath) & "\説明書\" & AppState.HelpChmName
        If IO.File.Exists(p) Then AppState.HelpChmFile = p : GoTo D
        p = Application.StartupPath & "\説明書\" & AppState.HelpChmName
        If IO.File.Exists(p) Then AppState.HelpChmFile = p
D:

        ' The detail viewer has a third location, the parent of the startup folder, which is
        ' checked before the subfolder.
        AppState.FileDetailViewerExe = AppState.FileDetailViewerPath
        p = Application.StartupPath & "\" & AppState.FileDetailViewerExe : If IO.File.Exists(p) Then AppState.FileDetailViewerExe = p : GoTo F
        p = IO.Path.GetDirectoryName(Application.StartupPath) & "\" & AppState.FileDetailViewerPath : If IO.File.Exists(p) Then AppState.FileDetailViewerExe = p : GoTo F
        p = Application.StartupPath & "\" & AppState.ExeCategoryName & "\" & AppState.FileDetailViewerPath : If IO.File.Exists(p) Then AppState.FileDetailViewerExe = p : GoTo F
        AppState.FileDetailViewerExe = p : AppState.ShowMessage(exi & vbCrLf & AppState.FileDetailViewerPath & vbCrLf & "実行に必要なファイルがありません")
F:

        ' The timer, changer, music, video, short-timer and grid-paper tools use the two-location
        ' search silently: a miss leaves the subfolder path without showing a message.
        p = Application.StartupPath & "\" & AppState.SimpleTimerPath : If IO.File.Exists(p) Then AppState.SimpleTimerExe = p : GoTo G
        p = Application.StartupPath & "\" & AppState.ExeCategoryName & "\" & AppState.SimpleTimerPath : If IO.File.Exists(p) Then AppState.SimpleTimerExe = p : GoTo G
        AppState.SimpleTimerExe = p
G:

        p = Application.StartupPath & "\" & AppState.SeeThroughChangerPath : If IO.File.Exists(p) Then AppState.SeeThroughChangerExe = p : GoTo H
        p = Application.StartupPath & "\" & AppState.ExeCategoryName & "\" & AppState.SeeThroughChangerPath : If IO.File.Exists(p) Then AppState.SeeThroughChangerExe = p : GoTo H
        AppState.SeeThroughChangerExe = p
H:

        p = Application.StartupPath & "\" & AppState.ShortMusicPlayerPath : If IO.File.Exists(p) Then AppState.ShortMusicPlayerExe = p : GoTo E2
        p = Application.StartupPath & "\" & AppState.ExeCategoryName & "\" & AppState.ShortMusicPlayerPath : If IO.File.Exists(p) Then AppState.ShortMusicPlayerExe = p : GoTo E2
        AppState.ShortMusicPlayerExe = p
E2:

        p = Application.StartupPath & "\" & AppState.ShortVideoPlayerPath : If IO.File.Exists(p) Then AppState.ShortVideoPlayerExe = p : GoTo E1
        p = Application.StartupPath & "\" & AppState.ExeCategoryName & "\" & AppState.ShortVideoPlayerPath : If IO.File.Exists(p) Then AppState.ShortVideoPlayerExe = p : GoTo E1
        AppState.ShortVideoPlayerExe = p
E1:

        p = Application.StartupPath & "\" & AppState.ShortTimerPath : If IO.File.Exists(p) Then AppState.ShortTimerExe = p : GoTo E0
        p = Application.StartupPath & "\" & AppState.ExeCategoryName & "\" & AppState.ShortTimerPath : If IO.File.Exists(p) Then AppState.ShortTimerExe = p : GoTo E0
        AppState.ShortTimerExe = p
E0:

        p = Application.StartupPath & "\" & AppState.GridPaperPath : If IO.File.Exists(p) Then AppState.GridPaperViewerExe = p : GoTo E5
        p = Application.StartupPath & "\" & AppState.ExeCategoryName & "\" & AppState.GridPaperPath : If IO.File.Exists(p) Then AppState.GridPaperViewerExe = p : GoTo E5
        AppState.GridPaperViewerExe = p
E5:

        ' A miss for the execute-only tool keeps the subfolder path and shows a message naming the
        ' file.
        p = Application.StartupPath & "\" & AppState.ExecuteOnlyPath : If IO.File.Exists(p) Then AppState.ExecuteOnlyExe = p : GoTo E3
        p = Application.StartupPath & "\" & AppState.ExeCategoryName & "\" & AppState.ExecuteOnlyPath : If IO.File.Exists(p) Then AppState.ExecuteOnlyExe = p : GoTo E3
        AppState.ExecuteOnlyExe = p : AppState.ShowMessage(exi & vbCrLf & AppState.ExecuteOnlyPath & vbCrLf & "実行に必要なファイルがありません")
E3:

        p = Application.StartupPath & "\" & AppState.ExecuteOnlyPath : If IO.File.Exists(p) Then AppState.ExecuteOnlyExe = p : GoTo E4
        p = Application.StartupPath & "\" & AppState.ExeCategoryName & "\" & AppState.ExecuteOnlyPath : If IO.File.Exists(p) Then AppState.ExecuteOnlyExe = p : GoTo E4
        AppState.ExecuteOnlyExe = p : AppState.ShowMessage(exi & vbCrLf & AppState.ExecuteOnlyPath & vbCrLf & "実行に必要なファイルがありません")
E4:
        i = AppState.ProgramItems.Length

    End Sub
#End Region
    ''' <summary>
    ''' Rechecks five tools in the same two places as LocateRequiredFiles and ends the process at
    ''' the first one that is missing. It then prepares the program item list and checks the
    ''' translucent viewer path that LocateRequiredFiles set.
    ''' </summary>
    Private Sub VerifyRequiredFiles()

        Dim viewer As String
        Dim p As String
        Dim pq() As String
        Dim i As Integer

        pq = {"", "_", "0_", "0", "1", "1_", "2", "2_", "3", "3_", "4", "4_", "5", "5_", "6", "6_", "7", "7_", "8", "8_", "9", "9_"}
        ' The flag is cleared on every call and set again below only when the item at CounterA has
        ' zero width.
        _isExitRequested = False

        p = Application.StartupPath & "\" & AppState.SimpleTimerPath : If IO.File.Exists(p) Then AppState.SimpleTimerExe = p : GoTo SimpleTimerはOK
        p = Application.StartupPath & "\" & AppState.ExeCategoryName & "\" & AppState.SimpleTimerPath : If IO.File.Exists(p) Then AppState.SimpleTimerExe = p : GoTo SimpleTimerはOK
        ' The message shows the path AppState already held, not p. End then stops the process, so
        ' the method never returns for a missing tool.
        AppState.ShowMessage(AppState.SimpleTimerExe & vbCrLf & "実行に必要なファイルがありません")
        End

SimpleTimerはOK:

        p = Application.StartupPath & "\" & AppState.SeeThroughChangerPath : If IO.File.Exists(p) Then AppState.SeeThroughChangerExe = p : GoTo SeeThroughChangerはOK
        p = Application.StartupPath & "\" & AppState.ExeCategoryName & "\" & AppState.SeeThroughChangerPath : If IO.File.Exists(p) Then AppState.SeeThroughChangerExe = p : GoTo SeeThroughChangerはOK
        AppState.ShowMessage(AppState.SeeThroughChangerExe & vbCrLf & "実行に必要なファイルがありません")
        End

SeeThroughChangerはOK:

        p = Application.StartupPath & "\" & AppState.ShortMusicPlayerPath : If IO.File.Exists(p) Then AppState.ShortMusicPlayerExe = p : GoTo ShortMusicPlayerはOK
        p = Application.StartupPath & "\" & AppState.ExeCategoryName & "\" & AppState.ShortMusicPlayerPath : If IO.File.Exists(p) Then AppState.ShortMusicPlayerExe = p : GoTo ShortMusicPlayerはOK
        AppState.ShowMessage(AppState.ShortMusicPlayerExe & vbCrLf & "実行に必要なファイルがありません")
        End

ShortMusicPlayerはOK:

        p = Application.StartupPath & "\" & AppState.ShortVideoPlayerPath : If IO.File.Exists(p) Then AppState.ShortVideoPlayerExe = p : GoTo ShortVideoPlayerはOK
        p = Application.StartupPath & "\" & AppState.ExeCategoryName & "\" & AppState.ShortVideoPlayerPath : If IO.File.Exists(p) Then AppState.ShortVideoPlayerExe = p : GoTo ShortVideoPlayerはOK
        AppState.ShowMessage(AppState.ShortVideoPlayerExe & vbCrLf & "実行に必要なファイルがありません")
        End

ShortVideoPlayerはOK:

        p = Application.StartupPath & "\" & AppState.ShortTimerPath : If IO.File.Exists(p) Then AppState.ShortTimerExe = p : GoTo ShortTimerはOK
        p = Application.StartupPath & "\" & AppState.ExeCategoryName & "\" & AppState.ShortTimerPath : If IO.File.Exists(p) Then AppState.ShortTimerExe = p : GoTo ShortTimerはOK
        AppState.ShowMessage(AppState.ShortTimerExe & vbCrLf & "実行に必要なファイルがありません")
        End

ShortTimerはOK:

        viewer = AppState.FileDetailViewerExe

        ' A list of exactly one item is replaced by a fresh one-element array whose single item is
        ' blanked and given a 3×3 bitmap; longer lists are left as they are.
        If CBool(AppState.ProgramItems.Length = 1) Then
            AppState.ProgramItems = New AppState.FileItem(0) {}
            For i = 0 To 0
                AppState.ProgramItems(i).IsActive = False
                AppState.ProgramItems(i).DisplayName = ""
                AppState.ProgramItems(i).FileName = ""
                AppState.ProgramItems(i).IsHidden = False
                AppState.ProgramItems(i).Path = ""
                AppState.ProgramItems(i).Icon = New Bitmap(3, 3)
            Next
        End If

        ' An empty translucent viewer path ends the process. Otherwise CounterA must index
        ' ProgramItems, and an item there with Width 0 sets _isExitRequested and gets Width 4.
        If AppState.TranslucentViewerExe <> "" Then
            If AppState.ProgramItems(AppState.CounterA).Width = 0 Then
                _isExitRequested = True
                AppState.ProgramItems(AppState.CounterA).Width = 4
            End If
        Else
            AppState.ShowMessage("半透明Viewer取得に失敗しました") : End
        End If

    End Sub

#End Region

End Class

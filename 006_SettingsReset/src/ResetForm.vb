' Resets the stored state of a family of desktop tools. After a notice dialog and a
' single-instance check, the form lets the user choose what to erase, then deletes settings files,
' folders under the roaming AppData Galrero folder and the program folder, and desktop or Startup
' shortcuts. The Start button handler turns the chosen radio button into checkbox state and calls
' Reset_Start, which runs the deletion helpers in a fixed order and ends with
' Func_DeleteFile_Forget to prune folders left empty. Folder helpers retry on failure, and some
' end the whole process with a message when their retries run out. The app field, D_Record_info
' and the checkboxes are the state these steps share; D_Record_info is filled on load and read
' only when the cross-Windows records option is checked.
Imports System.IO

Public Class ResetForm
    Public SettingsFileName As String = "透かし合成保存設定.dat"
    ''' <summary>
    ''' Roaming AppData root. Every Galrero path built in Func_Reset_half and Reset_CrossWinRecords
    ''' is appended to this value, so it must still be the bare AppData path when those run.
    ''' </summary>
    Dim app As String = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)
    ''' <summary>
    ''' Kept in a field so the named mutex taken on load stays owned by this process until it exits
    ''' through End.
    ''' </summary>
    Public InstanceMutex As Threading.Mutex
    ''' <summary>
    ''' Another process must open a mutex with this same name for the WaitOne check in
    ''' ResetForm_Load to see it as running; changing the name here breaks that detection.
    ''' </summary>
    Public MutexName As String = "起動時刻管理18年03月34日"
    ''' <summary>
    ''' Twenty-two suffixes that Reset_Desk_shortcut places between 半透明Viewer and .exe, so it
    ''' matches both 半透明Viewer.exe and forms like 半透明Viewer3_.exe.
    ''' </summary>
    Dim Viewer_flst() As Object = {"", "_", "0_", "0", "1", "1_", "2", "2_", "3", "3_", "4", "4_", "5", "5_", "6", "6_", "7", "7_", "8", "8_", "9", "9_"}
    Dim flg_Viewer_Reset As Boolean = False
    Dim Drive_Count As Integer
    Dim flg_KidouKannri_Reset As Boolean = True
    ''' <summary>
    ''' 起時管のRecord情報があればドライブ文字列/異Win間情報が入る
    ''' </summary>
    Dim D_Record_info(0) As String
    Public Sub New()
        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()
        ' InitializeComponent() 呼び出しの後で初期化を追加します。
    End Sub
    ''' <summary>
    ''' Runs once on load. The form is shown first so it is visible behind the modal notice, then
    ''' the single-instance check runs, and drive records are searched only after the mutex is
    ''' owned.
    ''' </summary>
    Private Sub ResetForm_Load(sender As Object, e As EventArgs) Handles Me.Load
        Me.Show()
        Dim notice As New NoticeDialog
        notice.ShowDialog()
        ' The mutex is created unowned. WaitOne with a zero timeout returns at once, and False
        ' means another process already owns a mutex of this name.
        InstanceMutex = New Threading.Mutex(False, MutexName)
        If InstanceMutex.WaitOne(0, False) = False Then
            ' The timer is armed before the modal message box because the box keeps dispatching
            ' window messages, so CleanupTimer_Tick can end the process even if the user never
            ' dismisses it.
            CleanupTimer.Enabled = True
            MsgBox("起動時刻管理本体がが起動しているのでリセットできません")
            InstanceMutex.Close()
            End
        End If
        ' Fills D_Record_info and sets the cross-Windows checkbox caption and enabled state before
        ' the user can press Start.
        Func_SearchDriveRecord()
    End Sub
    ''' <summary>
    ''' Ends the process outright on its first tick. Each place that enables CleanupTimer goes on to
    ''' show a message box and then end.
    ''' </summary>
    Private Sub CleanupTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles CleanupTimer.Tick
        End
    End Sub
    ''' <summary>
    ''' ifolderの中のフォルダを削除します
    ''' </summary>
    ''' <param name="d_path"></param>
    Private Sub Func_KyoutuuFolder_delete(ByVal d_path As String)
        'ifolderもしない場合
        Dim i As Integer
        If Directory.Exists(d_path) = False Then Exit Sub
        'folderの中のfileを消去する
        Dim strFiles As String() = System.IO.Directory.GetFiles(d_path)
        Dim f As String
        ' Only the top-level files are deleted here and subfolders are left alone; whether any
        ' subfolder remains then decides if the folder itself can be removed below.
        If strFiles.Length <> 0 Then
            For i = 0 To strFiles.Length - 1
                f = strFiles(i)
                If File.Exists(f) Then
                    Try
                        ' One failed file delete is fatal: the timer is armed, the locked path is
                        ' reported and the process ends, so the later folders in Func_Reset_half
                        ' are never processed.
                        Kill(f)
                    Catch ex As Exception
                        CleanupTimer.Enabled = True
                        Dim msg As String = f & vbNewLine & _
                            "このファイルが開いているのでファイルを消去できません"
                        MsgBox(msg)
                        End
                    End Try
                End If
            Next i
        End If
        ' Subdirectories are listed again. If any remain, the folder is kept and the method
        ' returns quietly; for example, 起動時刻管理_ survives while its 予備 or 保存設定 subfolder still
        ' exists.
        strFiles = System.IO.Directory.GetDirectories(d_path)
        'folderが無くなったらfolderを消去する
        If strFiles.Length >= 1 Then Exit Sub
        ' Counts failures of the non-recursive delete. Failures one to four wait a second and
        ' retry, and the fifth failure reports and ends the process, so at most five attempts are
        ' made.
        Dim c As Integer = 0
Delete_Directory:
        Try
            Directory.Delete(d_path)
        Catch ex As Exception
            c += 1
            If c < 5 Then
                Threading.Thread.Sleep(1000)
                GoTo Delete_Directory
            End If
            CleanupTimer.Enabled = True
            Dim msg As String = d_path & vbNewLine & _
                "このフォルダかフォルダ内のファイルが開いているのでフォルダを消去できません"
            MsgBox(msg)
            End
        End Try
    End Sub
    ''' <summary>
    ''' 半透明Viewerなどに関する情報を消去する
    ''' </summary>
    Private Sub Func_Reset_half()
        ' The two DragDrop key files are removed on every reset, whatever the checkboxes say.
        ' Func_File_delete gives up silently if they stay locked.
        Dim fp_path As String = app & "\Galrero\DragDrop"
        Dim file_path As String = fp_path & "\KeyHookEnd.dat"
        Func_File_delete(file_path)
        file_path = fp_path & "\KeyDown.dat"
        Func_File_delete(file_path)
        ' The backup settings folders are removed before the Startup-time step below, because that
        ' step keeps 起動時刻管理_ and 起動時刻管理2 whenever they still hold a subfolder.
        If BackupAllCheckBox.Checked = True Then
            fp_path = app & "\Galrero\起動時刻管理_\保存設定"
            Func_force_Directory_delete(fp_path)
            fp_path = app & "\Galrero\起動時刻管理2\保存設定"
            Func_force_Directory_delete(fp_path)
        End If
        ' Only the files of 透け紙Changer are cleared; the folder stays if it has subfolders, and a
        ' locked file ends the process.
        fp_path = app & "\Galrero\透け紙Changer"
        Func_KyoutuuFolder_delete(fp_path)
        ' Always removed recursively, with no checkbox guarding it.
        fp_path = app & "\Galrero\起動時刻管理"
        Func_force_Directory_delete(fp_path)
        ' The files of these two folders are cleared before their 予備 subfolders are deleted. A
        ' parent that still held a subfolder at that moment is left in place here, and only
        ' Func_DeleteFile_Forget can remove it later once it is empty.
        If StartupTimeCheckBox.Checked Then
            fp_path = app & "\Galrero\起動時刻管理_"
            Func_KyoutuuFolder_delete(fp_path)
            fp_path = app & "\Galrero\起動時刻管理2"
            Func_KyoutuuFolder_delete(fp_path)
            fp_path = app & "\Galrero\起動時刻管理_\予備"
            Func_force_Directory_delete(fp_path)
            fp_path = app & "\Galrero\起動時刻管理2\予備"
            Func_force_Directory_delete(fp_path)
            ' ScreenSaver lives under the program folder, not AppData, and follows the
            ' Startup-time option.
            fp_path = Application.StartupPath & "\ScreenSaver"
            Func_force_Directory_delete(fp_path)
        End If
        'Icon localを消去
        If TranslucentViewerCheckBox.Checked _
            AndAlso ShortcutCheckBox.Checked Then
            ' The desktop icon folder is removed only when both the viewer and shortcut options
            ' are set, the same pair that guards the shortcut step in Reset_Start.
            Dim fp_deskTop As String = Environment.GetFolderPath( _
               Environment.SpecialFolder.Desktop)
            Dim fp_path_icons As String = fp_deskTop _
             & "\半透明ViewerIcons"
            Func_force_Directory_delete(fp_path_icons)
        End If
        ' The two _new_ folders are removed on every reset.
        fp_path = app & "\Galrero\起動時刻管理_new_"
        Func_force_Directory_delete(fp_path)
        fp_path = app & "\Galrero\起動時刻管理2_new_"
        Func_force_Directory_delete(fp_path)
        ' CopyFiles, なんでもFile保存フォルダ and ScriptFiles live under the program folder, and each
        ' follows its own checkbox.
        If CopyFilesCheckBox.Checked Then
            fp_path = Application.StartupPath & "\CopyFiles"
            Func_force_Directory_delete(fp_path)
        End If
        If AnythingSaveCheckBox.Checked Then
            fp_path = Application.StartupPath & "\なんでもFile保存フォルダ"
            Func_force_Directory_delete(fp_path)
        End If
        If ScriptFilesCheckBox.Checked Then
            fp_path = Application.StartupPath & "\ScriptFiles"
            Func_force_Directory_delete(fp_path)
            ' This runs after the recursive delete, so ScriptFiles is rebuilt with fresh copies of
            ' the scripts from 使用Files rather than being left removed.
            Func_ScriptFile_clear()
        End If
    End Sub
    ''' <summary>
    ''' Rebuilds ScriptFiles from 使用Files. The target folder is created when missing, and each file
    ''' whose lower-cased extension is .js, .vbs or .bat is copied under the same name; all other
    ''' files are skipped.
    ''' </summary>
    Private Sub Func_ScriptFile_clear()
        Dim fp_path As String
        Dim fp_Files As String
        fp_path = Application.StartupPath & "\ScriptFiles"
        fp_Files = Application.StartupPath & "\使用Files"
        If Directory.Exists(fp_path) = False Then
            Directory.CreateDirectory(fp_path)
        End If
        Dim fp_Array As String() = Directory.GetFiles(fp_Files)
        Dim i As Integer
        For i = 0 To fp_Array.Length - 1
            Dim fp_File As String = fp_Array(i)
            ' Lower-casing first makes the match ignore case: RUN.BAT gives .bat and is copied,
            ' while notes.txt reaches Continue For.
            Dim ext As String = Path.GetExtension(fp_File).ToLower()
            If ext <> ".js" Then
                If ext <> ".vbs" Then
                    If ext <> ".bat" Then Continue For
                End If
            End If
            Dim copyPath As String = fp_path & "\" & Path.GetFileName(fp_File)
            FileCopy(fp_File, copyPath)
        Next
    End Sub
    ''' <summary>
    '''fileの削除をする
    ''' </summary>
    Private Sub Func_File_delete(ByVal file_path As String)
        If System.IO.File.Exists(file_path) = False Then Exit Sub
        ' ck counts failures. Each failure waits 100 ms, and retries continue while ck is at most
        ' 5, so the file gets up to six attempts before the error is dropped without any message.
        Dim ck As Integer = 0
File_Del_retry:
        Try
            System.IO.File.Delete(file_path)
        Catch ex As Exception
            System.Threading.Thread.Sleep(100)
            ck += 1
            If ck <= 5 Then GoTo File_Del_retry
        End Try
    End Sub
    ''' <summary>
    ''' Directory強制消去をトライする
    ''' </summary>
    Private Sub Func_force_Directory_delete(ByVal fp_path As String)
        ' An absent folder returns at once; otherwise the whole tree is deleted recursively.
        If Directory.Exists(fp_path) = False Then Exit Sub
        ' Same six-attempt pattern as Func_File_delete, but with 500 ms pauses. After the sixth
        ' failure only the last path segment is shown (for a path ending in 起動時刻管理2\保存設定 that is
        ' 保存設定), and the process ends without arming CleanupTimer.
        Dim ck As Integer = 0
ForceDelete:
        Try
            My.Computer.FileSystem.DeleteDirectory( _
                 fp_path, FileIO.DeleteDirectoryOption.DeleteAllContents)
        Catch ex As Exception
            System.Threading.Thread.Sleep(500)
            ck = ck + 1
            If ck <= 5 Then GoTo ForceDelete
            Dim fp_buf As String = Path.GetFileName(fp_path)
            Dim nm As String = "「" & fp_buf & "」フォルダの削除に失敗しました"
            MsgBox(nm)
            End
        End Try
    End Sub
    ''' <summary>
    ''' 半透明Viewer_内の各Settingを一括削除します
    ''' </summary>
    ''' <param name="DelFile"></param>
    Public Sub DeleteNamedFileInAppDataFolders(ByVal DelFile As String)
        Dim i As Integer
        ' The same file name is looked up in four fixed Galrero subfolders (DragDrop, 半透明Viewer_,
        ' 透け紙Changer, 起動時刻管理_) and deleted where present. There is no Try here, so a delete error
        ' propagates to the caller.
        For i = 1 To 4
            Dim fp_path As String = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)
            Select Case i
                Case 1
                    fp_path &= "\Galrero\DragDrop"
                Case 2
                    fp_path &= "\Galrero\半透明Viewer_"
                Case 3
                    fp_path &= "\Galrero\透け紙Changer"
                Case 4
                    fp_path &= "\Galrero\起動時刻管理_"
            End Select
            Dim file_p As String = fp_path & "\" & DelFile
            If System.IO.File.Exists(file_p) Then
                System.IO.File.Delete(file_p)
            End If
        Next
    End Sub
    ''' <summary>
    ''' ファイルの一時削除
    ''' </summary>
    ''' <param name="filename"></param>
    Public Sub DeleteFileInDragDropFolder(ByVal filename As String)
        ' Makes sure the DragDrop folder exists, creating it if needed, and then removes the named
        ' file when present; afterwards the folder is present and the file is gone.
        Dim dpath As String
        Dim fp_path As String = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)
        fp_path &= "\Galrero\DragDrop"
        If System.IO.Directory.Exists(fp_path) = False Then
            System.IO.Directory.CreateDirectory(fp_path)
        End If
        dpath = fp_path & "\" & filename
        If System.IO.File.Exists(dpath) Then
            System.IO.File.Delete(dpath)
        End If
    End Sub
    ''' <summary>
    ''' ショートカットアイコンの削除
    ''' </summary>
    Private Sub Func_IconFileDelete()
    End Sub
    ''' <summary>
    ''' ショートカット一括削除
    ''' </summary>
    Private Sub Func_Shortcut_Delete(ByVal f_name As String)
        Dim fp_path As String = Environment.GetFolderPath(Environment.SpecialFolder.Desktop) & "\"
        Dim linkPath As String = fp_path & f_name & ".lnk"
        If System.IO.File.Exists(linkPath) Then
            System.IO.File.Delete(linkPath)
        End If
        Dim i As Integer
        For i = 1 To 9
            Dim del As String = fp_path & f_name & " - ショートカット"
            If i >= 2 Then del &= " (" & i & ")"
            linkPath = del & ".lnk"
            If System.IO.File.Exists(linkPath) Then
                System.IO.File.Delete(linkPath)
            End If
            linkPath = del & " - コピー.lnk"
            If System.IO.File.Exists(linkPath) Then
                System.IO.File.Delete(linkPath)
            End If
            del = fp_path & f_name & " - コピー"
            If i >= 2 Then del &= " (" & i & ")"
            linkPath = del & ".lnk"
            If System.IO.File.Exists(linkPath) Then
                System.IO.File.Delete(linkPath)
            End If
        Next
    End Sub
    ''' <summary>
    ''' 短切をDesktopから削除します
    ''' </summary>
    Private Sub Reset_DesktopTangire()
        ' The 透け紙Changer shortcut is looked for only in the Startup folder, while the numbered
        ' shortcuts below are checked in both Startup and Desktop.
        Dim fp_Startup As String = Environment.GetFolderPath(Environment.SpecialFolder.Startup)
        Dim tmp_str As String = "透け紙Changer.exeの短切.lnk"
        tmp_str = fp_Startup & "\" & tmp_str
        If System.IO.File.Exists(tmp_str) = True Then
            System.IO.File.Delete(tmp_str)
        End If
        Dim c As Integer
        ' Each c from 0 to 99 becomes a two-digit tag by keeping the right two characters of a
        ' leading zero plus the number: 7 gives 07, and 42 gives 042 and then 42.
        For c = 0 To 99
            Dim tmp As String = Microsoft.VisualBasic.Right("0" & c.ToString, 2)
            Dim i As Integer
            ' i = 0 tries the plain name and i = 1 the underscore form, so for c = 7 the names
            ' 起動時刻管理07の短切.lnk and 起動時刻管理07_の短切.lnk are checked; 400 paths are examined in all.
            For i = 0 To 1
                Dim cnt_str As String
                cnt_str = ""
                If i = 1 Then cnt_str = "_"
                tmp_str = fp_Startup & "\起動時刻管理" & tmp & cnt_str & "の短切.lnk"
                If System.IO.File.Exists(tmp_str) = True Then
                    System.IO.File.Delete(tmp_str)
                End If
                Dim fp_deskTop As String = Environment.GetFolderPath( _
                Environment.SpecialFolder.Desktop)
                tmp_str = fp_deskTop & "\起動時刻管理" & tmp & cnt_str & "の短切.lnk"
                If System.IO.File.Exists(tmp_str) = True Then
                    System.IO.File.Delete(tmp_str)
                End If
            Next
        Next
    End Sub
    ''' <summary>
    ''' 設定ファイルとか短切をReset
    ''' </summary>
    Private Sub Func_Reset_files()
        ' Runs only when the viewer option is checked. The Gif folder and the desktop 短切色々 folder
        ' are cleared first, then each listed name is removed from the four folders known to
        ' DeleteNamedFileInAppDataFolders.
        Func_Gif内のファイルを削除する()
        Func_Desktop内のファイルを削除する()
        DeleteNamedFileInAppDataFolders("icon10.ico")
        DeleteNamedFileInAppDataFolders("icon1.ico")
        DeleteNamedFileInAppDataFolders("Read画像123.gif")
        DeleteNamedFileInAppDataFolders("半透明Viewerダブり位置.dat")
        DeleteNamedFileInAppDataFolders("透け紙ChangerF.dat")
        DeleteNamedFileInAppDataFolders("半透明ViewerF.dat")
        DeleteNamedFileInAppDataFolders("半透明ViewerSize.dat")
        DeleteNamedFileInAppDataFolders("半透明Viewer設定.dat")
        DeleteNamedFileInAppDataFolders("Viewer起動時間計測.dat")
        DeleteNamedFileInAppDataFolders("Viewerのコマンド保存設定.dat")
        DeleteNamedFileInAppDataFolders("半Viewer.dat")
        DeleteNamedFileInAppDataFolders("SaveButtonCG.png")
        DeleteNamedFileInAppDataFolders("Viewer画像CG切り抜き.png")
        DeleteNamedFileInAppDataFolders("Viewer画像元型CG切り抜き.png")
        DeleteNamedFileInAppDataFolders("半透明Viewer色情報.dat")
        DeleteNamedFileInAppDataFolders("詳細情報位置.txt")
        DeleteNamedFileInAppDataFolders("詳細表示保存設定.dat")
        DeleteNamedFileInAppDataFolders("Timer終了音.wav")
        DeleteNamedFileInAppDataFolders("Timer画像.png")
        ' Reset_Desk_shortcut and Reset_DesktopTangire run here whatever the shortcut checkbox
        ' says. Func_Reset_half runs a second time after Reset_Start's own call: its existence
        ' checks skip anything already removed, while ScriptFiles is deleted and rebuilt again
        ' when that option is set.
        Reset_Desk_shortcut()
        Reset_DesktopTangire()
        Func_Reset_half()
        If flg_Viewer_Reset Then End
    End Sub
    Private Sub Func_Gif内のファイルを削除する()
        Dim fpFolder As String = _
            Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)
        fpFolder &= "\Galrero\DragDrop\Gif"
        If Directory.Exists(fpFolder) = False Then Exit Sub
        Dim fpArray() As String = IO.Directory.GetFiles(fpFolder)
        If fpArray.Length >= 1 Then
            Dim i As Integer
            For i = 0 To fpArray.Length - 1
                Dim fpFile As String = fpArray(i)
                ' Errors on single files are ignored so that one locked file does not stop the
                ' rest.
                Try
                    File.Delete(fpFile)
                Catch ex As Exception
                End Try
            Next
        End If
        ' The folder is deleted only when a fresh listing finds no files. Directory.Delete is not
        ' recursive, so a remaining subfolder makes it throw, and that error is ignored too.
        fpArray = IO.Directory.GetFiles(fpFolder)
        If fpArray.Length = 0 Then
            Try
                Directory.Delete(fpFolder)
            Catch ex As Exception
            End Try
        End If
    End Sub
    Private Sub Func_Desktop内のファイルを削除する()
        Dim fpFolder As String = _
            Environment.GetFolderPath(Environment.SpecialFolder.Desktop)
        fpFolder &= "\短切色々"
        If Directory.Exists(fpFolder) = False Then Exit Sub
        Dim fpArray() As String = IO.Directory.GetFiles(fpFolder)
        Dim i As Integer
        For i = 0 To fpArray.Length - 1
            Dim fpFile As String = fpArray(i)
            Try
                ' Files are deleted with errors ignored, and then a non-recursive folder delete is
                ' tried without listing again; if anything remains, the exception is swallowed and
                ' 短切色々 stays.
                File.Delete(fpFile)
            Catch ex As Exception
            End Try
        Next
        Try
            Directory.Delete(fpFolder)
        Catch ex As Exception
        End Try
    End Sub
    Private Sub Reset_Desk_shortcut()
        Dim fpDeskTop As String = _
            Environment.GetFolderPath(Environment.SpecialFolder.Desktop)
        Dim fpArray() As String
        ' Deletes desktop .lnk files whose resolved target is one of the 半透明Viewer executables.
        ' Only the shortcut file is removed, never the program it points to.
        fpArray = IO.Directory.GetFiles(fpDeskTop)
        Dim target_path As String = Nothing
        Dim icon_path As String = Nothing
        Dim target_exists As Boolean
        Dim i As Integer
        For i = 0 To fpArray.Length - 1
            Dim fp_file As String = fpArray(i)
            Dim ext As String = Path.GetExtension(fp_file).ToLower
            ' Only .lnk files, with the extension compared ignoring case, are opened through
            ' ResolveShortcut.
            If ext <> ".lnk" Then Continue For
            ResolveShortcut(fp_file, target_path, icon_path, target_exists)
            Dim fileName As String = Path.GetFileName(target_path)
            Dim ext1 As String = Path.GetExtension(target_path)
            ' A shortcut to a folder, or one with an empty target, has no .exe extension and is
            ' kept. For an .exe target the file name is compared, ignoring case, with each
            ' Viewer_flst form; a link whose target ends in \半透明Viewer5_.exe matches suffix 5_.
            If ext1.ToLower = ".exe" Then
                Dim n As Integer
                For n = 0 To Viewer_flst.Length - 1
                    Dim h_viewer As String = "半透明Viewer" & Viewer_flst(n) & ".exe"
                    If fileName.ToLower = h_viewer.ToLower Then
                        File.Delete(fp_file)
                    End If
                Next
            End If
        Next
    End Sub
    Private Sub Reset_Desk_BIRD_shortcut()
        Dim fp_deskTop As String = _
             Environment.GetFolderPath(Environment.SpecialFolder.Desktop)
        Dim tmp_str As String = fp_deskTop & "\半透明Viewer2の短切.lnk"
        Dim c As Integer
        For c = 1 To 2
            Dim iconFolder As String = fp_deskTop & "\半透明ViewerIcons"
            If c = 1 Then iconFolder &= "\短切色々"
            If System.IO.Directory.Exists(iconFolder) Then
                Dim files As String() = Directory.GetFiles(iconFolder)
                Dim i As Integer
                For i = 0 To files.Length - 1
                    tmp_str = files(i)
                    If System.IO.File.Exists(tmp_str) Then
                        System.IO.File.Delete(tmp_str)
                    End If
                Next
                Threading.Thread.Sleep(1000)
                Try
                    Directory.Delete(iconFolder)
                Catch ex As Exception
                    MsgBox("半透明ViewerIcons フォルダを閉じてから再実行して下さい。")
                    Threading.Thread.Sleep(3000)
                    flg_Viewer_Reset = True
                    Exit Sub
                End Try
            End If
        Next
        tmp_str = fp_deskTop _
         & "\半透明Viewer2の短切.lnk"
        If System.IO.File.Exists(tmp_str) Then
            System.IO.File.Delete(tmp_str)
        End If
    End Sub
    ''' <summary>
    '''ショートカット ファイルからの値の取得
    ''' </summary>
    ''' <param name="Target"></param>
    ''' <param name="Shortcuts_path"></param>
    ''' <param name="icon_path"></param>
    ''' <param name="count"></param>
    Public Sub ResolveShortcut(ByVal Target As String, ByRef Shortcuts_path As String, _
                                ByRef icon_path As String, ByRef count As Boolean)
        ' Late-bound WScript.Shell COM object. CreateShortcut on an existing .lnk path loads that
        ' shortcut so its TargetPath and IconLocation can be read; here Target is the .lnk path
        ' and Shortcuts_path receives the path it points to.
        Dim wsh As Object = CreateObject("WScript.Shell")
        Dim sc As Object
        Dim i As Integer
        sc = wsh.createshortcut(Target)
        Shortcuts_path = sc.targetpath
        ' count reports whether that target still exists, either as a file or as a folder.
        count = False
        If System.IO.File.Exists(Shortcuts_path) = True Then
            count = True
        ElseIf System.IO.Directory.Exists(Shortcuts_path) Then
            count = True
        End If
        icon_path = sc.Iconlocation.ToString
        Dim icon_str As String = sc.Iconlocation.ToString
        Dim inx As Integer = Len(icon_str)
        ' Scans from the end for the last comma of IconLocation, which comes before the icon
        ' index, and setting i to 1 stops the loop after this pass. For C:\a\v.exe,0 (length 12)
        ' the comma is at 11, inx becomes 10 and Mid keeps C:\a\v.exe; with no comma, inx stays
        ' the full length and the whole string is kept.
        For i = Len(icon_str) To 1 Step -1
            If Mid(icon_str, i, 1) = "," Then
                inx = i - 1
                i = 1
            End If
        Next
        icon_str = Mid(icon_str, 1, inx)
        icon_path = icon_str
    End Sub
    ''' <summary>
    ''' 保存し忘れのファイルを削除する
    ''' </summary>
    Private Sub Func_DeleteFile_Forget()
        Dim fp_path As String = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)
        fp_path &= "\Galrero"
        If Directory.Exists(fp_path) = False Then Exit Sub
        Dim folder_array() As String = IO.Directory.GetFileSystemEntries(fp_path)
        ' A Galrero folder with no entries at all returns here before any pruning.
        If folder_array.Length <= 0 Then Exit Sub
        ' Prunes only folders that are already empty. Each direct subfolder of Galrero with no
        ' entries is deleted, deeper levels are not examined, and a failed delete just waits 100
        ' ms and moves on.
        folder_array = IO.Directory.GetDirectories(fp_path)
        Dim i As Integer
        For i = 0 To folder_array.Length - 1
            Dim fileArray() As String
            Dim folder_path As String = folder_array(i)
            If Directory.Exists(folder_path) Then
                fileArray = IO.Directory.GetFileSystemEntries(folder_path)
                If fileArray.Length <= 0 Then
                    Try
                        Directory.Delete(folder_path)
                    Catch ex As Exception
                        Threading.Thread.Sleep(100)
                    End Try
                End If
            End If
        Next
        ' Re-read after the loop so Galrero itself is removed when the loop emptied it.
        folder_array = IO.Directory.GetFileSystemEntries(fp_path)
        If folder_array.Length <= 0 Then
            Try
                Directory.Delete(fp_path)
            Catch ex As Exception
                Threading.Thread.Sleep(100)
            End Try
        End If
    End Sub
    Private Sub Reset_DragDropSaveData()
        app &= "\Galrero\DragDrop"
        If System.IO.Directory.Exists(app) = False Then
            System.IO.Directory.CreateDirectory(app)
        End If
        SettingsFileName = app & "\" & SettingsFileName
        If System.IO.File.Exists(SettingsFileName) = False Then

        Else
            System.IO.File.Delete(SettingsFileName)
        End If
        Dim strFile As String() = System.IO.Directory.GetFileSystemEntries(app)
        If strFile.Length = 0 Then
            System.IO.Directory.Delete(app)
            Dim s As String = System.IO.Path.GetDirectoryName(app)
            strFile = System.IO.Directory.GetFileSystemEntries(s)
            ' Also removes the parent Galrero folder when DragDrop was its last entry.
            If strFile.Length = 0 Then System.IO.Directory.Delete(s)
        End If
    End Sub
    Private Sub Button削除開始_Click(ByVal sender As Object, ByVal e As EventArgs) Handles StartButton.Click
        Dim msg As String = "この設定で消去を開始しますか" & vbNewLine & _
            "一度消去したら元には戻せません"
        ' Nothing is changed unless the user answers Yes to the prompt warning that deletion
        ' cannot be undone.
        Dim ans As MsgBoxResult = MsgBox(msg, MsgBoxStyle.YesNo)
        If ans = MsgBoxResult.No Then
            Exit Sub
        End If
        ' The radio choice is turned into checkbox state because Reset_Start and its helpers read
        ' only the checkboxes. Delete-all sets every option, the checked-only choice keeps the
        ' user's ticks, and the startup-only choice leaves just StartupTimeCheckBox set.
        If DeleteAllRadio.Checked Then
            SelectionPanel.Enabled = True
            CopyFilesCheckBox.Checked = True
            ShortcutCheckBox.Checked = True
            AnythingSaveCheckBox.Checked = True
            StartupTimeCheckBox.Checked = True
            TranslucentViewerCheckBox.Checked = True
            BackupAllCheckBox.Checked = True
            ScriptFilesCheckBox.Checked = True
            ' The cross-Windows option is forced on only when its checkbox is enabled, which
            ' Func_SearchDriveRecord does when it finds record folders.
            If CrossWinCopyCheckBox.Enabled Then
                CrossWinCopyCheckBox.Checked = True
            End If
            CrossWinCopyCheckBox.Refresh()
        ElseIf DeleteCheckedRadio.Checked Then
        ElseIf DeleteStartupRadio.Checked Then
            StartupTimeCheckBox.Checked = True
            CopyFilesCheckBox.Checked = False
            ShortcutCheckBox.Checked = False
            AnythingSaveCheckBox.Checked = False
            TranslucentViewerCheckBox.Checked = False
            BackupAllCheckBox.Checked = False
            CrossWinCopyCheckBox.Checked = False
            ScriptFilesCheckBox.Checked = False
        End If
        ' The panel is re-enabled and repainted, and the form stays up for two seconds so the
        ' final selection shows before the form hides and the deletion runs on the UI thread.
        SelectionPanel.Enabled = True
        SelectionPanel.Refresh()
        Me.Refresh()
        Threading.Thread.Sleep(2000)
        Me.Hide()
        Reset_Start()
    End Sub
    ''' <summary>
    ''' The option panel can be edited only for the checked-items choice. The other two radios
    ''' disable it, since the Start handler overwrites the boxes for them anyway.
    ''' </summary>
    Private Sub RadioButtonチェック項目のみ削除_CheckedChanged( _
        ByVal sender As Object, ByVal e As EventArgs) Handles DeleteCheckedRadio.CheckedChanged
        SelectionPanel.Enabled = True
    End Sub
    Private Sub RadioButton全部削除_CheckedChanged(sender As Object, e As EventArgs) Handles DeleteAllRadio.CheckedChanged
        SelectionPanel.Enabled = False
    End Sub
    Private Sub RadioButton起動時刻管理設定のみ削除_CheckedChanged(sender As Object, e As EventArgs) Handles DeleteStartupRadio.CheckedChanged
        SelectionPanel.Enabled = False
    End Sub
    Private Sub Reset_Start()
        ' The two flag files in the program folder are removed first, on every reset.
        Dim fp_Reset_flg_My As String = Application.StartupPath & "\調査中断.Flag"
        Dim fp_Reset_flg_main As String = Application.StartupPath & "\起動OK.Flag"
        If System.IO.File.Exists(fp_Reset_flg_My) Then
            System.IO.File.Delete(fp_Reset_flg_My)
        End If
        If System.IO.File.Exists(fp_Reset_flg_main) Then
            System.IO.File.Delete(fp_Reset_flg_main)
        End If
        ' The steps run in a fixed order: shortcuts; the 半透明Viewer_ folder and three settings
        ' files; Func_Reset_half; the viewer file sweep; cross-Windows records; and finally
        ' Func_DeleteFile_Forget. That last step must come last so it sees the folders the earlier
        ' steps emptied.
        If TranslucentViewerCheckBox.Checked AndAlso ShortcutCheckBox.Checked Then
            Reset_Desk_shortcut()
        End If
        If TranslucentViewerCheckBox.Checked Then
            ' The whole 半透明Viewer_ folder is deleted first, so the DeleteNamedFileInAppDataFolders
            ' calls that follow find nothing there and act only on the other three folders.
            KidouKannri_Main_Reset_half_start()
            DeleteNamedFileInAppDataFolders("透け紙ChangerF.dat")
            DeleteNamedFileInAppDataFolders("半透明ViewerF.dat")
            DeleteNamedFileInAppDataFolders("Viewerのコマンド保存設定.dat")
        End If
        If ShortcutCheckBox.Checked Then
            Reset_DesktopTangire()
        End If
        Func_Reset_half()
        If TranslucentViewerCheckBox.Checked Then
            Func_Reset_files()
        End If
        ' Works through the D_Record_info entries gathered on load.
        If CrossWinCopyCheckBox.Checked Then
            Reset_CrossWinRecords()
        End If
        Func_DeleteFile_Forget()
        ' The timer is armed before the final message so the process still ends through
        ' CleanupTimer_Tick if the box stays open; Close and End follow once it is dismissed.
        CleanupTimer.Enabled = True
        MsgBox("削除完了しました")
        Close()
        End
    End Sub
    ''' <summary>
    ''' Deletes the 半透明Viewer_ folder permanently rather than sending it to the Recycle Bin. Only
    ''' error dialogs are shown, and any exception is swallowed, so a failure here does not stop the
    ''' reset.
    ''' </summary>
    Private Sub KidouKannri_Main_Reset_half_start()
        Dim fp_Viewer_path As String = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & _
            "\Galrero\半透明Viewer_"
        Try
            If System.IO.Directory.Exists(fp_Viewer_path) Then
                My.Computer.FileSystem.DeleteDirectory( _
                fp_Viewer_path, Microsoft.VisualBasic.FileIO.UIOption.OnlyErrorDialogs, _
                Microsoft.VisualBasic.FileIO.RecycleOption.DeletePermanently)
            End If
        Catch ex As Exception
        End Try
    End Sub
    Private Sub Func_SearchDriveRecord()
        Dim i As Integer
        Dim DriveInfo As System.IO.DriveInfo()
        DriveInfo = System.IO.DriveInfo.GetDrives()
        If DriveInfo.Length = 0 Then Exit Sub
        Drive_Count = DriveInfo.Length
        Dim lastRecord As Integer = -1
        ' A Record情報 folder beside the program also counts as a record, and it is added ahead of
        ' the per-drive folders.
        Dim fp_Win2 As String = Application.StartupPath & "\Record情報"
        Dim fpFolder() As String = Directory.GetDirectories(Application.StartupPath)
        Dim fpFiles() As String = Directory.GetFiles(Application.StartupPath)
        If Directory.Exists(fp_Win2) Then
            lastRecord += 1
            ' lastRecord starts at -1, so the first hit overwrites the initial empty element at index 0
            ' instead of adding after it. If nothing is found, the array keeps that single empty
            ' string.
            ReDim Preserve D_Record_info(lastRecord)
            D_Record_info(lastRecord) = fp_Win2
        End If
        For i = 0 To DriveInfo.Length - 1
            ' DriveInfo.ToString gives the drive root, for example C:\, so the probe becomes
            ' C:\異Win間Copy起時管.
            Dim DriveName As String = DriveInfo(i).ToString()
            Dim fpStart As String = DriveName & "異Win間Copy起時管"
            If System.IO.Directory.Exists(fpStart) Then
                lastRecord += 1
                ReDim Preserve D_Record_info(lastRecord)
                D_Record_info(lastRecord) = fpStart
            End If
        Next
        ' For the caption, the first two characters of each recorded path are taken as its drive
        ' letter. Records at C:\異Win間Copy起時管 and E:\異Win間Copy起時管 append C: and E:, and the
        ' Record情報 folder beside the program adds the letter of the program's drive.
        If lastRecord <> -1 Then
            CrossWinCopyCheckBox.Enabled = True
            Dim driveLetters As String = ""
            For i = 0 To lastRecord
                Dim rec As String = D_Record_info(i)
                If rec <> "" Then driveLetters &= " " & Mid(D_Record_info(i), 1, 2)
            Next
            CrossWinCopyCheckBox.Text &= driveLetters
        Else
            ' When no record is found, the caption gets なし and the checkbox's Enabled state is
            ' left unchanged.
            CrossWinCopyCheckBox.Text &= " なし"
        End If
    End Sub
    Private Sub Reset_CrossWinRecords()
        ' The two AppData folders go through Func_force_Directory_delete, so a folder that stays
        ' locked after six tries ends the process before any recorded path is touched.
        Dim fp_Startup_DragDrop As String = app & "\Galrero\起動時刻管理_New_"
        Func_force_Directory_delete(fp_Startup_DragDrop)
        fp_Startup_DragDrop = app & "\Galrero\起動時刻管理2New_"
        Func_force_Directory_delete(fp_Startup_DragDrop)
        Dim i As Integer
        ' For each recorded path, a nested Record情報 folder is cleared and removed first, then the
        ' recorded folder itself; for example, C:\異Win間Copy起時管\Record情報 and then C:\異Win間Copy起時管.
        ' Both recursive deletes ignore errors.
        For i = 0 To D_Record_info.Length - 1
            Dim fp_drive As String = D_Record_info(i)
            Dim fp_Record As String = fp_drive & "\Record情報"
            If System.IO.Directory.Exists(fp_Record) Then
                ' Top-level files are deleted with retries before the recursive delete, which
                ' gives files that are briefly locked a few more chances.
                Record情報Lock_CLS_DEL(fp_Record)
                Try
                    My.Computer.FileSystem.DeleteDirectory( _
                    fp_Record, FileIO.DeleteDirectoryOption.DeleteAllContents)
                Catch ex As Exception
                End Try
            End If
            If System.IO.Directory.Exists(fp_drive) Then
                Record情報Lock_CLS_DEL(fp_drive)
                Try
                    My.Computer.FileSystem.DeleteDirectory( _
                    fp_drive, FileIO.DeleteDirectoryOption.DeleteAllContents)
                Catch ex As Exception
                End Try
            End If
        Next
    End Sub
    ''' <summary>
    ''' Deletes only the files directly in the folder, each with up to six attempts 100 ms apart.
    ''' retryCount is reset for every file, so one stubborn file does not shorten the next file's
    ''' retries, and files still locked are left for the caller's recursive delete, which ignores
    ''' errors.
    ''' </summary>
    Private Sub Record情報Lock_CLS_DEL(ByVal Record情報 As String)
        Dim fpFiles() As String = Directory.GetFiles(Record情報)
        Dim f As String
        Dim retryCount As Integer
        Dim i As Integer
        For i = 0 To fpFiles.Length - 1
            f = fpFiles(i)
            retryCount = 0
File_Del_retry:
            Try
                File.Delete(f)
            Catch ex As Exception
                retryCount += 1
                Threading.Thread.Sleep(100)
                If retryCount <= 5 Then GoTo File_Del_retry
            End Try
        Next
    End Sub
End Class

' Manages the form's file list: it labels where a path lives, adds browsed, dropped or
' screen-saver files and folders to AppState.AlternateMenuItems, removes entries, and opens or
' runs the selected one. RegisterItem is the shared entry point for the browse handlers and
' AddScreenSaver. It validates the path, appends an entry, sorts the list, finds the new entry
' again by Title, selects it and scrolls the list to it. AppState.DragStartX is the selected index
' that the remove, open-location and run handlers read, and AppState.DragStartY holds the list's
' scroll offset. ScrollTimer and RefreshTimer are switched off while the array is reshaped and
' switched back on afterwards.
Option Explicit On

Imports System.IO
Imports System.ComponentModel

Partial Public Class MainForm2

    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns a Japanese label that says which well-known folder contains the path, or the
    ''' fallback label when none matches. Tests run in a fixed order and the first match wins, so
    ''' more specific folders must be tested before the folders that contain them.
    ''' </summary>
    Private Function GetFolderLocationName(as_name As String) As String
        Dim sFolder As String
        Dim sDirName As String
        Dim s As String
        Dim S1 As String
        Dim sFolder2 As String
        Dim StartUp As String
        Dim FolderPrograms As String
        Dim FolderProgramsX86 As String
        Dim FolderMyDocument As String
        Dim FolderMusic As String
        Dim FolderMypicture As String
        Dim FolderDesktop As String
        Dim FolderDownloads As String
        Dim FolderSystem As String
        Dim FolderWindows As String
        Dim FolderYourFavorites As String
        Dim FolderYourVideo As String
        Dim s_Hozonfolder As String
        Dim s_name1 As String
        Dim nameKnow As Boolean
        Dim nameKnow2 As Boolean

        ' An empty path gets an empty label, and none of the folder lookups run.
        If as_name = "" Then Return ""
        ' The path is lowercased once here, and every special folder is lowercased below, so all
        ' later comparisons ignore case.
        as_name = as_name.ToLower
        ' s is the folder used by the "directly under" tests: normally the parent of the path, but
        ' the path itself when it is a directory.
        s = Path.GetDirectoryName(as_name)
        If Directory.Exists(as_name) Then
            s = as_name
        End If
        StartUp = Application.StartupPath.ToLower
        ' The names are crossed: FolderProgramsX86 holds plain Program Files, and FolderPrograms
        ' holds the same path with " (x86)" appended.
        FolderProgramsX86 = Environment.GetFolderPath(Environment.SpecialFolder.ProgramFiles).ToLower
        FolderPrograms = (FolderProgramsX86 + " (x86)").ToLower
        FolderMyDocument = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments).ToLower
        FolderMusic = Environment.GetFolderPath(Environment.SpecialFolder.MyMusic).ToLower
        FolderMypicture = Environment.GetFolderPath(Environment.SpecialFolder.MyPictures).ToLower
        FolderDesktop = Environment.GetFolderPath(Environment.SpecialFolder.Desktop).ToLower
        FolderSystem = HostBridge.WindowsFolder(Environment.SpecialFolder.System).ToLower

        ' Downloads and Videos are not queried; both are built as siblings of the Music folder
        ' under its parent directory.
        FolderDownloads = Path.GetDirectoryName(FolderMusic) + "\Downloads"
        FolderDownloads = FolderDownloads.ToLower
        ' The Windows folder is taken as the parent of the folder returned for
        ' SpecialFolder.System.
        S1 = Path.GetDirectoryName(FolderSystem)
        FolderWindows = S1.ToLower

        FolderYourFavorites = HostBridge.WindowsFolder(Environment.SpecialFolder.Favorites).ToLower
        FolderYourVideo = Path.GetDirectoryName(FolderMusic) + "\Videos"
        FolderYourVideo = FolderYourVideo.ToLower

        sFolder = Path.GetDirectoryName(as_name)
        ' If() turns the Nothing that GetFileName returns for a root path into an empty string, so
        ' the ToLower calls that follow do not fail.
        sFolder2 = If(Path.GetFileName(sFolder), "")
        ' A path whose immediate folder is named "copyfiles" gets the copy-folder label only when
        ' the folder above it starts with "debug" or with one of the two Japanese prefixes.
        If sFolder2.ToLower = "copyfiles" Then
            nameKnow = False
            sFolder = Path.GetDirectoryName(sFolder)
            ' Appending five spaces gives the name at least five characters before the prefixes
            ' are cut with Mid.
            sFolder = Path.GetFileName(sFolder) + "     "
            s_name1 = Mid(sFolder, 1, 5)
            If s_name1 = "debug" Then nameKnow = True
            s_name1 = Mid(sFolder, 1, 2)
            If s_name1 = "起動" Then nameKnow = True
            s_name1 = Mid(sFolder, 1, 2)
            If s_name1 = "時間" Then nameKnow = True
            If nameKnow Then Return "コピーフォルダ内"
        End If

        '保存フォルダの表示
        sDirName = Path.GetFileName(as_name)
        ' Only the last segment of AppState.AnyFileSaveFolder is compared, so any folder with that
        ' name counts, wherever it is.
        s_Hozonfolder = Path.GetFileName(AppState.AnyFileSaveFolder).ToLower
        nameKnow = False
        ' When the path is itself a directory with the save folder's name, that directory becomes
        ' the candidate and nameKnow marks it as the folder itself, not something inside it.
        If Directory.Exists(as_name) Then
            If sDirName.ToLower = s_Hozonfolder Then
                sFolder2 = sDirName
                sFolder = as_name
                nameKnow = True
            End If
        End If

        ' sFolder2 is either the parent's name from above or the directory's own name. The same
        ' prefix test is run on the folder one level up.
        If sFolder2.ToLower = s_Hozonfolder Then
            nameKnow2 = False
            sFolder = Path.GetDirectoryName(sFolder)
            sFolder = Path.GetFileName(sFolder) + "     "
            s_name1 = Mid(sFolder, 1, 5)
            If s_name1 = "debug" Then nameKnow2 = True
            s_name1 = Mid(sFolder, 1, 2)
            If s_name1 = "起動" Then nameKnow2 = True
            s_name1 = Mid(sFolder, 1, 2)
            If s_name1 = "時間" Then nameKnow2 = True

            ' With both flags set, the path is the save folder itself. With only the prefix flag
            ' set, the path lies inside it.
            If nameKnow2 And nameKnow Then Return "なんでも保存フォルダ"
            If nameKnow2 Then Return "なんでも保存フォルダ内"

        End If
        ' Each prefix test checks the length first, then compares the leading characters with Mid.
        ' There is no separator check, so any path that starts with the folder string matches.
        If Len(as_name) >= Len(StartUp) Then
            sDirName = Mid(as_name, 1, Len(StartUp))
            If sDirName = StartUp Then Return "起動時刻管理のフォルダ内"
        End If

        ' The "(x86)" folder is tested first because plain Program Files is a prefix of it and
        ' would otherwise claim x86 paths.
        If Len(as_name) >= Len(FolderPrograms) Then
            sDirName = Mid(as_name, 1, Len(FolderPrograms))
            If sDirName = FolderPrograms Then Return "ProgramFiles(X86)内"
        End If

        If Len(as_name) >= Len(FolderProgramsX86) Then
            sDirName = Mid(as_name, 1, Len(FolderProgramsX86))
            If sDirName = FolderProgramsX86 Then Return "ProgramFiles内"
        End If

        If Len(as_name) >= Len(FolderMyDocument) Then
            If s = FolderMyDocument Then
                Return "マイドキュメント直下"

            End If
            sDirName = Mid(as_name, 1, Len(FolderMyDocument))
            If sDirName = FolderMyDocument Then Return "マイドキュメント内"
        End If

        If Len(as_name) >= Len(FolderMusic) Then
            If s = FolderMusic Then
                Return "マイミュージック直下"

            End If
            sDirName = Mid(as_name, 1, Len(FolderMusic))
            If sDirName = FolderMusic Then Return "マイミュージック内"
        End If

        If Len(as_name) >= Len(FolderMypicture) Then
            If s = FolderMypicture Then
                Return "マイピクチャ直下"

            End If
            sDirName = Mid(as_name, 1, Len(FolderMypicture))
            If sDirName = FolderMypicture Then Return "マイピクチャ内"
        End If

        If Len(as_name) >= Len(FolderYourVideo) Then
            If s = FolderYourVideo Then
                Return "マイビデオフォルダ直下"

            End If
            sDirName = Mid(as_name, 1, Len(FolderYourVideo))
            If sDirName = FolderYourVideo Then Return "マイビデオフォルダ内"
        End If


        If Len(as_name) >= Len(FolderDesktop) Then
            If s = FolderDesktop Then
                Return "デスクトップ直下"

            End If
            sDirName = Mid(as_name, 1, Len(FolderDesktop))
            If sDirName = FolderDesktop Then Return "デスクトップ内"
        End If
        ' The System folder is tested before Windows because it lies under the Windows folder.
        If Len(as_name) >= Len(FolderSystem) Then
            sDirName = Mid(as_name, 1, Len(FolderSystem))
            If sDirName = FolderSystem Then Return "システムフォルダ内"
        End If

        If Len(as_name) >= Len(FolderYourFavorites) Then
            sDirName = Mid(as_name, 1, Len(FolderYourFavorites))
            If sDirName = FolderYourFavorites Then Return "お気に入りフォルダ内"
        End If

        If Len(as_name) >= Len(FolderDownloads) Then
            sDirName = Mid(as_name, 1, Len(FolderDownloads))
            If sDirName = FolderDownloads Then Return "ダウンロードフォルダ内"
        End If

        If Len(as_name) >= Len(FolderWindows) Then
            sDirName = Mid(as_name, 1, Len(FolderWindows))
            If sDirName = FolderWindows Then Return "Windowsフォルダ内"
        End If

        Return "不明のフォルダ内"

    End Function
    ''' <summary>
    ''' Returns True only when the path lies under Program Files (x86) and its mirror path under
    ''' plain Program Files already appears, ignoring case, as a Title in AppState.MenuItems. For
    ''' example, "C:\Program Files (x86)\App\a.exe" is looked up as "C:\Program Files\App\a.exe".
    ''' </summary>
    Public Function IsAlreadyRegistered(as_name As String) As Boolean

        Dim sName2 As String
        Dim n_up As Integer
        Dim FolderPrograms As String
        Dim FolderPrograms86 As String
        Dim FolderRight As String
        Dim FolderDown As String
        Dim x86kasuka As Boolean

        If as_name = "" Then
            Return False
        End If

        FolderPrograms = Environment.GetFolderPath(Environment.SpecialFolder.ProgramFiles)
        FolderPrograms86 = FolderPrograms + " (x86)"
        FolderRight = ""
        FolderDown = ""
        x86kasuka = False
        ' The x86 prefix must be tested before the plain one, because "C:\Program Files" also
        ' prefixes every x86 path.
        If Len(as_name) >= Len(FolderPrograms86) AndAlso Mid(as_name, 1, Len(FolderPrograms86)).ToLower = FolderPrograms86.ToLower Then
            FolderRight = Microsoft.VisualBasic.Right(as_name, Len(as_name) - Len(FolderPrograms86))
            FolderDown = FolderPrograms + FolderRight
        ElseIf Len(as_name) >= Len(FolderPrograms) AndAlso Mid(as_name, 1, Len(FolderPrograms)).ToLower = FolderPrograms.ToLower Then
            FolderRight = Microsoft.VisualBasic.Right(as_name, Len(as_name) - Len(FolderPrograms))
            FolderDown = FolderPrograms86 + FolderRight
            x86kasuka = True
        End If
        ' Paths outside both Program Files folders return False without scanning the menu.
        If FolderDown = "" Then Return False

        For n_up = 0 To AppState.MenuItems.Length - 1
            sName2 = AppState.MenuItems(n_up).Title
            If sName2 <> "" Then
                If FolderDown.ToLower = sName2.ToLower Then
                    If x86kasuka = False Then
                        Return True
                    End If
                End If
            End If
        Next n_up
        Return False
    End Function

    Private Sub OnBrowseFileClick(sender As Object, e As EventArgs)
        Dim sName As String

        ' A cancelled dialog registers nothing. The Boolean result of RegisterItem is ignored here
        ' and in the folder handler.
        If FileOpenDialog.ShowDialog = DialogResult.Cancel Then Exit Sub
        sName = FileOpenDialog.FileName
        Call RegisterItem(sName)


    End Sub

    Private Sub OnBrowseFolderClick(sender As Object, e As EventArgs)
        Dim sName As String

        If FolderDialog.ShowDialog = DialogResult.Cancel Then Exit Sub
        sName = FolderDialog.SelectedPath
        Call RegisterItem(sName)


    End Sub

    Private Sub OnAddScreenSaverClick(sender As Object, e As EventArgs) Handles AddScreenSaverButton.Click
        AddScreenSaver()
    End Sub

    ''' <summary>
    ''' Shows a prompt, runs CreateScreenSaverShortcuts, then lets the user pick a .scr file from
    ''' the ScreenSaver folder next to the executable. After a successful registration it switches
    ''' to TabPage1, writes fixed values into several controls and AppState counters, and calls
    ''' RegisterNewEntry.
    ''' </summary>
    Public Sub AddScreenSaver()
        Dim sBubblMoto As String
        Dim sBubblSent As String
        Dim restAtta As Boolean
        Dim sName As String
        Dim oSite As ISite
        AppState.ShowInfoMessage("スクリーンセーバーを読み込んでファイル項目に登録するので" + vbCrLf + "登録したいファイル1つを選択して下さい")

        Call CreateScreenSaverShortcuts()

        sBubblMoto = Application.StartupPath + "\ScreenSaver"

        OpenFileDialog.InitialDirectory = sBubblMoto
        OpenFileDialog.Filter = "*.scr|*.scr"
        OpenFileDialog.FileName = "Bubbles.scr"
        oSite = OpenFileDialog.Site
        'ダイアログを表示する
        If OpenFileDialog.ShowDialog() = System.Windows.Forms.DialogResult.Cancel Then
            Exit Sub
        End If
        sBubblSent = OpenFileDialog.FileName
        ' The dialog filter does not stop a typed name with another extension, so the extension is
        ' checked again here.
        sName = Path.GetExtension(sBubblSent).ToLower
        If sName <> ".scr" Then Exit Sub
        restAtta = RegisterItem(sBubblSent)
        ' The form is reset and RegisterNewEntry is called only when RegisterItem accepted the
        ' file. Rejected or duplicate files leave the form unchanged.
        If restAtta Then
            MainTabControl.SelectedTab = Me.TabPage1
            ComboBox4.SelectedItem = "未操作"
            AppState.OpenCount = 13
            NumericUpDown2.Value = 0
            NumericUpDown1.Value = 30   'デフォルトを30分
            NumericUpDown3.Value = 0
            AppState.ClickCount = 0
            AppState.ReadyCount = 0
            AppState.ReadCount = 1
            ThirdTextBox.Text = ""
            FourthTextBox.Text = ""
            Call RegisterNewEntry()

        End If

    End Sub

    Private Sub OnRemoveItemClick(sender As Object, e As EventArgs) Handles RemoveFromListMenuItem.Click

        Dim n_hen As Integer
        Dim ss As String
        ' AppState.DragStartX is used as the index of the selected entry in AlternateMenuItems.
        n_hen = AppState.DragStartX
        ss = AppState.AlternateMenuItems(n_hen).Path
        ' An empty name or the literal "なし" entry cannot be removed.
        If ss = "" Then Exit Sub
        If ss = "なし" Then Exit Sub
        ' Path holds the file name without extension and Caption holds the extension, as
        ' RegisterItem sets them, so the prompt shows the full file name, such as "report" +
        ' ".txt".
        ss = ss + AppState.AlternateMenuItems(n_hen).Caption

        If AppState.ShowMessage("「" + ss + "」をFile一覧から削除しますか", MsgBoxStyle.YesNo) = MsgBoxResult.No Then Exit Sub
        RemoveItemAt(n_hen)


    End Sub

    ''' <summary>
    ''' Deletes entry as_n by shifting later entries down one place and shrinking the array, then
    ''' rebuilds references and repaints the dependent views. Both timers are paused for the whole
    ''' change.
    ''' </summary>
    Private Sub RemoveItemAt(ByVal as_n As Integer)
        Dim i As Integer
        Dim nmax As Integer
        ScrollTimer.Enabled = False
        RefreshTimer.Enabled = False
        ' For a length of 5 and as_n = 2, entries 3 and 4 move to 2 and 3, and ReDim then cuts the
        ' array to indexes 0 to 3.
        For i = as_n To AppState.AlternateMenuItems.Length - 1 - 1
            AppState.AlternateMenuItems(i) = AppState.AlternateMenuItems(i + 1)
        Next i
        nmax = AppState.AlternateMenuItems.Length - 1
        ReDim Preserve AppState.AlternateMenuItems(nmax - 1)
        ' Keeps the selection in range. If the last entry (index 4 of 5) was removed, DragStartX
        ' drops to 3, the new last index.
        If AppState.DragStartX >= AppState.AlternateMenuItems.Length - 1 Then AppState.DragStartX = AppState.AlternateMenuItems.Length - 1

        ' DirtySecondList is set before ResolveReferences and the refresh calls that follow.
        DirtySecondList = True
        Call ResolveReferences()
        ItemDisplay.Refresh()
        Call ResetEntryStates()
        Call RefreshSchedule()
        Me.ThirdTabPage.Refresh()
        SecondDetailTextBox.Text = AppState.AlternateMenuItems(AppState.DragStartX).Title
        Me.PictureBox1.Refresh()

        ScrollTimer.Enabled = True
        RefreshTimer.Enabled = True

    End Sub

    Private Sub OnOpenItemLocationClick(sender As Object, e As EventArgs) Handles PopupItem08.Click

        Dim sAdr As String

        ' Title holds the full path stored at registration.
        sAdr = AppState.AlternateMenuItems(AppState.DragStartX).Title

        Dim dFolder As String
        dFolder = Path.GetDirectoryName(sAdr)
        ' A directory opens directly in Explorer.
        If Directory.Exists(sAdr) Then
            Process.Start("Explorer.exe", sAdr)
            Exit Sub
        End If

        Dim sFolderPrograms As String
        sFolderPrograms = Environment.GetFolderPath(Environment.SpecialFolder.ProgramFiles) + "\Galrero\DragDrop機能拡張ランチャ\DragDrop用"
        ' Files whose parent is one of two fixed application folders under Program Files are not
        ' shown in Explorer. This comparison is case-sensitive.
        If dFolder = sFolderPrograms Then Exit Sub
        sFolderPrograms = Environment.GetFolderPath(Environment.SpecialFolder.ProgramFiles) + "\Galrero\DragDrop機能拡張ランチャ\説明書"
        If dFolder = sFolderPrograms Then Exit Sub

        If File.Exists(sAdr) Then
            ' For an existing file, the "/Select," argument makes Explorer open the parent folder
            ' with the file highlighted.
            Process.Start("Explorer.exe", "/Select," & sAdr)
            Exit Sub
        End If

        ' If the item itself is gone but its folder still exists, the folder is opened instead.
        dFolder = Path.GetDirectoryName(sAdr)
        If Directory.Exists(dFolder) Then
            Process.Start("Explorer.exe", dFolder)
        End If


    End Sub

    Private Sub OnRunItemClick(sender As Object, e As EventArgs) Handles RunItemButton.Click, PopupItem09.Click

        Dim targetFilename As String

        targetFilename = AppState.AlternateMenuItems(AppState.DragStartX).Title

        ' Nothing runs if the entry's path no longer exists as either a file or a directory.
        If Not File.Exists(targetFilename) AndAlso Not Directory.Exists(targetFilename) Then
            Exit Sub
        End If

        ' The path is wrapped in quotes so that paths with spaces reach AppState.FileInfoExeName
        ' as one argument. The call returns without waiting for that program.
        Call Shell(AppState.FileInfoExeName + " " + """" + targetFilename + """", AppWinStyle.NormalFocus, False)

    End Sub

    ''' <summary>
    ''' Adds a file or folder path as a new list entry and returns True. It returns False, often
    ''' after a message, when the path is missing, is an .exe, the list is full, the name is too
    ''' long, the path is on a different removable drive and cannot be accepted, or the entry
    ''' already exists.
    ''' </summary>
    Public Function RegisterItem(as_Drag As Object) As Boolean

        If File.Exists(as_Drag) = False AndAlso
            Directory.Exists(as_Drag) = False Then
            Return False
        End If
        Dim s2, s3 As Integer
        Dim nwez As Integer
        Dim nwez2 As Integer

        Dim s As String

        s = Path.GetExtension(as_Drag)

        If s <> "" Then
            If s.ToLower = ".exe" Then
                AppState.ShowInfoMessage("ファイル項目にはEXEファイルは登録できません")
                Return False
            End If
        End If


        ' With this test, the array can grow to at most AppState.SaveIntervalMs + 2 entries. For
        ' example, at 100 a list of 101 entries is still accepted, and one of 102 is refused.
        If AppState.AlternateMenuItems.Length - 1 > AppState.SaveIntervalMs Then
            Return False
        End If

        s = Path.GetFileNameWithoutExtension(as_Drag)

        If Mid(s, 1, 2) = "04" Then
            nwez = 0
        End If

        ' The check counts only the file name without its extension; the message includes the
        ' count.
        If Len(s) >= 46 Then
            AppState.ShowInfoMessage("ファイル名が長すぎます" & "  (" & Len(s) & ")文字" + vbCrLf + "ファイル名部分をもっと短く変更しないと登録できません")
            Return False
        End If


        AppState.IsRunning = True

        Dim s80 As String
        Dim s01 As String

        ' The first two characters of the path, the drive letter and colon, are compared with the
        ' first two characters of AppState.LastStatusText.
        s80 = Mid(as_Drag, 1, 2).ToLower
        s01 = Mid(AppState.LastStatusText, 1, 2).ToLower

        Dim d As IO.DriveInfo = HostBridge.GetDriveInfo(s80)
        Dim s90 As IO.DriveType = d.DriveType

        ' On a removable drive other than that one, folders are refused outright and files are
        ' accepted only if EnsureFileInLibrary succeeds. The form is brought forward first so the
        ' message appears over it.
        If s90.ToString = "Removable" Then
            If s80 <> s01 Then

                Me.BringToFront()

                Me.Show()

                Me.Refresh()

                If Directory.Exists(as_Drag) Then
                    Call AppState.ShowInfoMessage("プログラムの起動ドライブと登録依頼フォルダのドライブが異なるので" + vbCrLf + "安全性確保のために登録できません")
                    Return False
                End If
                If EnsureFileInLibrary(as_Drag) = False Then Return False
            End If
        End If

        Dim nMojisu As Integer
        nMojisu = 113
        s = Path.GetFileNameWithoutExtension(as_Drag)
        If Len(s) >= nMojisu Then
            Dim sName2 As String
            sName2 = Path.GetExtension(as_Drag).ToLower
            If sName2 = ".url" Then
                AppState.ShowInfoMessage("URLが長すぎます")
                Return False
            End If
            AppState.ShowInfoMessage("ファイル名が長すぎます")
            Return False
        End If

        Dim i As Integer

        ' Duplicates are detected by an exact, case-sensitive match on the full path.
        ' ShowRegistrationStatus(1) reports them.
        For i = 0 To AppState.AlternateMenuItems.Length - 1

            If AppState.AlternateMenuItems(i).Title = as_Drag Then

                Call ShowRegistrationStatus(1)
                Return False

            End If
        Next

        RefreshTimer.Enabled = False
        Dim n_up As Integer
        n_up = AppState.AlternateMenuItems.Length - 1

        ' The new entry is appended at the end. Title keeps the full path and Path keeps the bare
        ' file name, which the remove prompt later joins with Caption.
        ReDim Preserve AppState.AlternateMenuItems(n_up + 1)
        n_up = n_up + 1

        AppState.AlternateMenuItems(n_up).Title = as_Drag
        AppState.AlternateMenuItems(n_up).Path = Path.GetFileNameWithoutExtension(as_Drag)
        AppState.AlternateMenuItems(n_up).IsSelected = True

        If File.Exists(as_Drag) Then


            ' Files get a clone of their icon, their extension as the caption and a thumbnail.
            ' Folders get the shared folder image and an empty caption.
            AppState.AlternateMenuItems(n_up).NormalBitmap = GetPathIcon(as_Drag).Clone
            AppState.AlternateMenuItems(n_up).Caption = Path.GetExtension(as_Drag)
            Call CreateThumbnail(as_Drag, AppState.AlternateMenuItems(n_up).NormalBitmap)


        ElseIf Directory.Exists(as_Drag) Then
            AppState.AlternateMenuItems(n_up).NormalBitmap = Media.Assets.FolderImage

            AppState.AlternateMenuItems(n_up).Caption = ""
        End If
        ' The hover bitmap made here is replaced in both branches below by a "folda" or "file"
        ' variant.
        AppState.AlternateMenuItems(n_up).HoverBitmap = CreateTintedBitmap(AppState.AlternateMenuItems(n_up).NormalBitmap, "", n_up)
        If Directory.Exists(as_Drag) Then
            AppState.AlternateMenuItems(n_up).IsVisible = True
            AppState.AlternateMenuItems(n_up).IsFolder = True
            AppState.AlternateMenuItems(n_up).HoverBitmap = CreateTintedBitmap(AppState.AlternateMenuItems(n_up).NormalBitmap, "folda", n_up)
        Else
            AppState.AlternateMenuItems(n_up).IsVisible = False
            AppState.AlternateMenuItems(n_up).HoverBitmap = CreateTintedBitmap(AppState.AlternateMenuItems(n_up).NormalBitmap, "file", n_up)
        End If


        _isInitialized = True
        ' SortDocuments can move the new entry, so the loop below finds it again by Title. If it
        ' is not found, index 0 is selected.
        Call SortDocuments()
        Call AppState.TimerInstance.LoadFileIcons()
        Call ResolveReferences()

        Dim iSintai As Integer
        iSintai = 0
        Dim i2 As Integer
        For i2 = 0 To AppState.AlternateMenuItems.Length - 1

            If AppState.AlternateMenuItems(i2).Title = as_Drag Then
                iSintai = i2
                ' Setting i2 past the upper bound ends the loop at the first match.
                i2 = 10000
            End If
        Next

        AppState.DragStartX = iSintai
        SecondDetailTextBox.Text = AppState.AlternateMenuItems(AppState.DragStartX).Title
        Me.PictureBox1.Refresh()


        ' When _isApplying is set, the list jumps straight to the new row at index * FontSize.
        ' Otherwise DragStartY steps one pixel at a time from its current value to that row.
        If _isApplying Then
            nwez = AppState.DragStartX * AppState.FontSize
            AppState.DragStartY = nwez
            Me.ItemDisplay.Refresh()
        Else
            Dim nmae As Integer
            Dim nYomi As Integer

            nmae = AppState.DragStartX * AppState.FontSize
            nYomi = CInt(AppState.DragStartY)

            s2 = Math.Abs(nYomi - nmae)

            ' The repaint interval depends on distance. Dividing and then multiplying by
            ' ScaleFactor cancels out, so the bounds are about 2 and 10 rows. For FontSize 20,
            ' moving from 0 to row 5 gives s2 = 100, so nwez2 = 5: the loop visits 0 to 100 and
            ' repaints at every fifth pixel, 21 times.
            If s2 < (AppState.FontSize * 2) / ScaleFactor * ScaleFactor Then
                nwez2 = 1
            ElseIf s2 < (AppState.FontSize * 10) / ScaleFactor * ScaleFactor Then
                nwez2 = s2 / AppState.FontSize
            Else
                nwez2 = s2 / 100
            End If

            ' The step sign makes the For loop count toward the target in either direction.
            If AppState.DragStartY <= nmae Then
                nwez = 1
            Else
                nwez = -1
            End If

            ScrollTimer.Enabled = False
            For s3 = nYomi To nmae Step nwez
                'ただ単にスロットルタイマー動かして楽しんでいるだけ
                AppState.DragStartY = s3
                If s3 Mod nwez2 = 0 Then
                    ItemDisplay.Refresh()
                End If
            Next

        End If
        ' A final repaint shows the end position even when the last step was not a multiple of
        ' nwez2.
        ItemDisplay.Refresh()

        Call ResetEntryStates()
        Call RefreshSchedule()

        Me.ThirdTabPage.Refresh()

        ' Both timers restart here. ScrollTimer was turned off only on the animated path.
        RefreshTimer.Enabled = True
        ScrollTimer.Enabled = True

        Return True
    End Function

    Private Sub OnContextMenuClosing(sender As Object, e As ToolStripDropDownClosingEventArgs) Handles ItemContextMenu.Closing

        ' Closing the item context menu clears IsItemLoading.
        Me.IsItemLoading = False
    End Sub

    Private Sub OnContextMenuOpening2(sender As Object, e As EventArgs) Handles ItemContextMenu.Opened
        Dim point01 As Point
        Dim point03 As Point
        Dim nbarx As Integer
        Dim nbary As Integer

        ' Once the menu is open, it is nudged 5 pixels to the right.
        Me.ItemContextMenu.Left = Me.ItemContextMenu.Left + 5

        point03 = System.Windows.Forms.Cursor.Position
        ' Multiplying Me.Top and Me.Left by zero drops them, so these are the menu's own screen
        ' coordinates.
        nbary = Me.Top * 0 + Me.ItemContextMenu.Top
        nbarx = Me.Left * 0 + Me.ItemContextMenu.Left
        ' A cursor right of and below the menu's top-left corner is moved 10 pixels above the
        ' menu's top edge. For a menu top of 300, the cursor moves to y = 290, off the menu's
        ' items.
        If point03.X > nbarx _
            AndAlso point03.Y > nbary Then
            point01 = New Point(point03.X, nbary - 10)
            System.Windows.Forms.Cursor.Position = point01
        End If

    End Sub

End Class

' Builds the toolbar icon bitmaps held in AppState and keeps the stored menu entries pointing at
' files that really exist. DrawIconImages paints NormalIcon first, then derives HoverIcon and
' PressedIcon from it and inverts ExeIcon and FolderIcon in place. UpdateExecutables loads the exe
' list and replaces entries with copies found in the startup folder or its exe色々 subfolder. It
' then retargets missing entries, and when anything moved it reassigns each entry's Level, saves
' and reloads the list. RelinkMissingFiles repairs AlternateMenuItems against the startup folder
' and saves through the file store and settings, while the small public wrappers forward to
' ListFileStoreInstance and SaveStateAndRefresh.
Partial Public Class MainForm2
    Inherits System.Windows.Forms.Form

    Private Sub DrawIconImages()
        Dim offset As Integer = 2
        Dim drawColor As Color = Color.Yellow
        ' All drawing below uses a fixed 32x32 area, so the icon bitmaps must be at least that
        ' size or SetPixel will throw.
        Dim gfx = Graphics.FromImage(AppState.NormalIcon)

        ' Each fill covers the whole 32x32 square, so only the last one, the gray rectangle,
        ' remains visible as the background.
        gfx.FillEllipse(Brushes.Red, 0, 0, 32, 32)
        gfx.FillRectangle(Brushes.Red, 0, 0, 32, 32)
        gfx.FillRectangle(Brushes.Gray, 0, 0, 32, 32)

        offset = 4
        drawColor = Color.LightGray
        ' With offset 4 the lines run from (8,8) to (24,24) and from (8,24) to (24,8), giving a
        ' light gray X 4 pixels wide centred in the square.
        Using linePen As New Pen(drawColor, 4)
            gfx.DrawLine(linePen, 0 + offset * 2, 0 + offset * 2, 32 - offset * 2, 32 - offset * 2)
            gfx.DrawLine(linePen, 0 + offset * 2, 32 - offset * 2, 32 - offset * 2, 0 + offset * 2)
        End Using

        offset = 1
        ' Fully transparent colour. The nested loop writes it into a 4-pixel frame on every edge
        ' (i3 = 0..3 from each side, i2 along the whole 32-pixel edge), leaving a visible 24x24
        ' tile.
        drawColor = Color.FromArgb(0, 0, 0, 0)
        Dim i2 As Integer
        Dim i3 As Integer
        For i2 = 0 To 31
            For i3 = 0 To 3
                With AppState.NormalIcon
                    .SetPixel(0 + i3, i2, drawColor)
                    .SetPixel(31 - i3, i2, drawColor)
                    .SetPixel(i2, 0 + i3, drawColor)
                    .SetPixel(i2, 31 - i3, drawColor)
                End With
            Next
        Next

        ' HoverIcon is drawn from the finished NormalIcon, so this must come after the frame is
        ' cleared, and the transparent frame shows the light gray fill underneath.
        gfx.Dispose()
        gfx = Graphics.FromImage(AppState.HoverIcon)
        gfx.FillRectangle(Brushes.LightGray, 0, 0, 32, 32)
        gfx.DrawImage(AppState.NormalIcon, 0, 0, 32, 32)

        gfx.Dispose()
        gfx = Graphics.FromImage(AppState.PressedIcon)
        gfx.FillRectangle(Brushes.LightGray, 0, 0, 32, 32)
        gfx.DrawImage(AppState.NormalIcon, 0, 0, 32, 32)

        Dim foregroundBrush As SolidBrush
        ' Alpha 150 of 255 blends near-white over the copied icon, so the pressed state is a
        ' washed-out version of the hover look.
        foregroundBrush = New SolidBrush(Color.FromArgb(150, 240, 240, 240))
        gfx.FillRectangle(foregroundBrush, 0, 0, 32, 32)
        foregroundBrush.Dispose()
        gfx.Dispose()

        Dim iy As Integer
        Dim ix As Integer
        ' Inverts ExeIcon in place: each channel becomes 255 minus itself and alpha is forced to
        ' 255, so transparent pixels turn opaque. When the inverted red is below 60 (original red
        ' above 195), the pixel becomes white. For example, (250,10,10) inverts to (5,245,245) and
        ' is then whitened, while (0,128,255) becomes (255,127,0). iy runs across Width and is
        ' passed as x, so non-square images are fully covered.
        For iy = 0 To AppState.ExeIcon.Width - 1
            For ix = 0 To AppState.ExeIcon.Height - 1
                Dim pixel As Color = AppState.ExeIcon.GetPixel(iy, ix)
                Dim r As Integer = pixel.R
                Dim g As Integer = pixel.G
                Dim b As Integer = pixel.B

                r = 255 - r
                g = 255 - g
                b = 255 - b

                If r < 60 Then r = 255 : g = 255 : b = 255
                pixel = Color.FromArgb(255, r, g, b)
                AppState.ExeIcon.SetPixel(iy, ix, pixel)
            Next
        Next


        ' Same rule applied to FolderIcon. Because both passes work in place, calling
        ' DrawIconImages again inverts the already inverted bitmaps.
        For iy = 0 To AppState.FolderIcon.Width - 1
            For ix = 0 To AppState.FolderIcon.Height - 1
                Dim pixel As Color = AppState.FolderIcon.GetPixel(iy, ix)
                Dim r As Integer = pixel.R
                Dim g As Integer = pixel.G
                Dim b As Integer = pixel.B

                r = 255 - r
                g = 255 - g
                b = 255 - b

                If r < 60 Then r = 255 : g = 255 : b = 255
                pixel = Color.FromArgb(255, r, g, b)
                AppState.FolderIcon.SetPixel(iy, ix, pixel)
            Next
        Next
    End Sub
    ''' <summary>
    ''' Writes the normal file list through the shared store; RelinkMissingFiles calls it before
    ''' SaveSettings once it has changed a title.
    ''' </summary>
    Public Sub ResetEntryStates()
        AppState.ListFileStoreInstance.SaveNormalFiles()
    End Sub
    ''' <summary>
    ''' Writes the exe list through the store; UpdateExecutables calls it after AssignCategories so
    ''' the new Level values are saved along with the titles.
    ''' </summary>
    Public Sub RefreshEntries()
        AppState.ListFileStoreInstance.SaveExeFiles()
    End Sub
    ''' <summary>
    ''' UpdateExecutables calls this first so it works on the stored list, and again at the end to
    ''' pick up what RefreshEntries wrote.
    ''' </summary>
    Public Sub ReloadEntries()
        AppState.ListFileStoreInstance.LoadExeFiles()
    End Sub

    Public Sub ResetState()
        SaveStateAndRefresh()
    End Sub
    ''' <summary>
    ''' Recomputes Level for every menu item by matching its title against the program paths known
    ''' in AppState; only the local copy d is adjusted, and Title is left unchanged.
    ''' </summary>
    Public Sub AssignCategories()

        For i = 0 To AppState.MenuItems.Length - 1
            Dim d = AppState.MenuItems(i).Title
            Dim dir1 As String
            Dim dir2 As String
            Dim dir3 As String
            Dim isMove As Boolean
            ' An empty title is kept as "" instead of being passed to GetDirectoryName.
            dir1 = If(d = "", d, System.IO.Path.GetDirectoryName(d))
            dir2 = System.IO.Path.GetDirectoryName(AppState.SimpleTimerExeName)
            dir3 = System.Environment.GetFolderPath(Environment.SpecialFolder.ProgramFiles)

            isMove = False

            Dim s5 As String = System.IO.Path.GetFileName(dir1)
            Dim s6 As String = System.IO.Path.GetFileName(dir2)

            ' An entry in a different folder that has the same last folder name as the timer
            ' program's folder is compared as if it lived there. For example, d =
            ' D:\Old\Tools\a.exe with SimpleTimerExeName = C:\Apps\Tools\timer.exe gives d =
            ' C:\Apps\Tools\a.exe.
            If dir1 <> dir2 AndAlso s5 = s6 Then
                isMove = True
            End If

            If isMove Then
                d = dir2 & "\" & System.IO.Path.GetFileName(d)
            End If

            ' The first Case whose path equals d wins, and anything unmatched gets type 1 (Level, the folder name that SaveExeFiles writes).
            Select Case d
                Case AppState.SemiTransparentViewerExeName
                    AppState.MenuItems(i).Level = 3
                Case AppState.FileInfoExeName
                    AppState.MenuItems(i).Level = 1
                Case AppState.ViewerCommandExeName
                    AppState.MenuItems(i).Level = 3
                Case AppState.SimpleTimerExeName
                    AppState.MenuItems(i).Level = 12
                Case AppState.TracingPaperExeName
                    AppState.MenuItems(i).Level = 7
                Case AppState.GridPaperExeName
                    AppState.MenuItems(i).Level = 0
                Case AppState.RunOnlyExeName
                    AppState.MenuItems(i).Level = 0
                Case AppState.ShortMusicExeName
                    AppState.MenuItems(i).Level = 4
                Case AppState.ShortVideoExeName
                    AppState.MenuItems(i).Level = 5
                Case AppState.ShortTimerExeName
                    AppState.MenuItems(i).Level = 6
                Case AppState.ViewerCommandLine
                    AppState.MenuItems(i).Level = 1
                Case AppState.TimerCommandLine
                    AppState.MenuItems(i).Level = 0
                Case AppState.ShortcutFileName
                    AppState.MenuItems(i).Level = 8
                Case AppState.HelpFileName
                    AppState.MenuItems(i).Level = 11
                Case AppState.EdgeExeName
                    AppState.MenuItems(i).Level = 11
                Case AppState.HibernateExeName
                    AppState.MenuItems(i).Level = 0
                Case Else
                    AppState.MenuItems(i).Level = 1
            End Select
        Next
    End Sub



    ''' <summary>
    ''' Reconciles MenuItems with the executables named in _exeFileNames. Copies found on disk are
    ''' queued in outdir3/systemPath during the first loop and applied only after the pass over
    ''' missing entries.
    ''' </summary>
    Private Sub UpdateExecutables()

        ReloadEntries()

        ' Missing entries are later retargeted to a file of the same name in this folder, the
        ' folder of the semi-transparent viewer program.
        Dim iff As String = System.IO.Path.GetDirectoryName(AppState.SemiTransparentViewerExeName)

        ' Index 0 of both arrays stays empty; entries start at 1 and ic holds the last used index,
        ' so later loops run 1 To ic.
        Dim outdir3 As String() = New String(0) {}
        Dim systemPath As String() = New String(0) {}
        Dim ic As Integer = 0
        Dim フォルダ名が変わった As Boolean = False

        Dim deskPath As String = Environment.GetFolderPath(Environment.SpecialFolder.Desktop)
        deskPath = System.IO.Path.GetDirectoryName(deskPath)

        Dim willPath As String() = New String(_exeFileNames.Length - 1) {}

        Dim id As Integer
        For id = 0 To _exeFileNames.Length - 1

            Dim p1 As String = System.Windows.Forms.Application.StartupPath & "\" & _exeFileNames(id)
            Dim p2 As String = System.Windows.Forms.Application.StartupPath & "\exe色々\" & _exeFileNames(id)

            Dim pp As String = System.IO.Path.GetFileNameWithoutExtension(p1).ToLower
            Dim eo As String = System.IO.Path.GetExtension(p1).ToLower
            Dim tt5 As String = ""
            Dim fs As String = ""
            'アプリケーションの振り分け

            If System.IO.File.Exists(p1) = False AndAlso System.IO.File.Exists(p2) = False Then
                Continue For
            End If

            If System.IO.File.Exists(p1) = True Then fs = p1
            ' When the file exists in both places, the exe色々 copy wins because it is checked last.
            If System.IO.File.Exists(p2) = True Then fs = p2


            If eo = ".exe" Then
                ' Only .exe names get a base name; for other files tt5 stays empty and the match
                ' below never fires.
                tt5 = GetBaseExeName(p1)
            End If

            Dim tt6 As String = ""
            Dim kangaeru_i As Integer = 1
            ' The loop starts at 1, so MenuItems(0) is never replaced by this pass.
            For kangaeru_i = 1 To AppState.MenuItems.Length - 1
                Dim tt7 As String = AppState.MenuItems(kangaeru_i).Title
                Dim tt8 As String = AppState.MenuItems(kangaeru_i).Title
                Dim ext2 As String = System.IO.Path.GetExtension(tt8).ToLower
                tt6 = ""

                If ext2 = ".exe" Then
                    tt6 = tt7
                    tt6 = GetBaseExeName(tt8)
                End If


                ' An item qualifies when its exe has the same base name as the found copy
                ' (case-insensitive) but a different full path than fs.
                If tt5 <> "" AndAlso tt5.ToLower = tt6.ToLower Then
                    'デスクトップでも同じじゃなければ
                    If tt8.ToLower = fs.ToLower Then

                    Else
                        ' Replacement happens only for items whose folder, or that folder's
                        ' parent, holds a 起動時刻管理 file with one of these suffixes, for example
                        ' 起動時刻管理03_.exe.
                        Dim tt9() As String = {"01", "01_", "02", "02_", "03", "03_", "04", "04_", "05", "05_", "06", "06_", "07", "07_", "08", "08_", "09", "09_"}

                        Dim tt3 As String
                        Dim dl1 As String = System.IO.Path.GetDirectoryName(tt8)
                        Dim dl2 As String = System.IO.Path.GetDirectoryName(dl1)
                        Dim hh2 As Boolean = False

                        Dim ii As Integer
                        For ii = 0 To tt9.Length - 1
                            tt3 = dl1 & "\起動時刻管理" & tt9(ii) & ".exe"
                            If System.IO.File.Exists(tt3) = True Then
                                hh2 = True
                            End If

                            tt3 = dl2 & "\起動時刻管理" & tt9(ii) & ".exe"
                            If System.IO.File.Exists(tt3) = True Then
                                hh2 = True
                            End If
                        Next

                        If hh2 = True Then

                            Dim t1 As DateTime
                            Dim t2 As DateTime
                            ' If the item's file is missing, t2 stays DateTime.MinValue, the
                            ' comparison cannot be true, and the swap goes ahead.
                            If System.IO.File.Exists(fs) = True Then
                                t1 = System.IO.File.GetLastWriteTime(fs)
                            End If
                            If System.IO.File.Exists(tt8) = True Then
                                t2 = System.IO.File.GetLastWriteTime(tt8)
                            End If

                            'デスクトップにあるバージョンのほうが高いときはスキップ
                            If t1 < t2 Then
                                hh2 = False
                            End If
                        End If

                        If hh2 = True Then
                            '特殊なスタートメニューにすでに登録されていたらスキップ
                            Dim i2 As Integer
                            Dim tt4 As String
                            ' Skip when fs is already the title of any item, compared
                            ' case-insensitively.
                            For i2 = 0 To AppState.MenuItems.Length - 1
                                tt4 = AppState.MenuItems(i2).Title
                                If tt4 <> "" Then
                                    tt4 = tt4.ToLower
                                End If
                                If fs.ToLower = tt4 Then
                                    hh2 = False
                                End If
                            Next
                        End If

                        If hh2 Then
                            Dim rui_i As Integer
                            ' Skip when fs is already queued, so each found file replaces at most
                            ' one item: the first qualifying one in menu order.
                            For rui_i = 0 To ic
                                If outdir3(rui_i) <> "" AndAlso outdir3(rui_i) = fs Then
                                    hh2 = False
                                End If
                            Next
                        End If

                        If hh2 = True Then
                            ic += 1
                            ReDim Preserve outdir3(ic)
                            ReDim Preserve systemPath(ic)
                            outdir3(ic) = fs
                            ' systemPath is a String array, so the menu index is stored as text
                            ' and converted back when it is used as an index at the end.
                            systemPath(ic) = kangaeru_i
                            ' Moves on to the next menu item; the outdir3 check stops later items
                            ' from claiming the same fs.
                            Continue For
                        End If
                    End If
                End If
            Next
        Next

        Dim jj As Integer
        ' Second pass: an item whose title no longer exists is pointed at iff plus the same file
        ' name. This requires the name to be in _exeFileNames (case-sensitive), no other item with
        ' that name to still exist on disk, and that path not to be queued in outdir3 already.
        For jj = 0 To AppState.MenuItems.Length - 1

            Dim sp As String = AppState.MenuItems(jj).Title
            Dim sn As String = System.IO.Path.GetFileName(sp)
            '空なら無条件
            'ファイル名がないものはない
            If System.IO.File.Exists(sp) = False Then

                Dim i As Integer
                For i = 0 To _exeFileNames.Length - 1
                    If _exeFileNames(i) = sn Then
                        Dim hantei As Boolean = False

                        Dim ik As Integer
                        For ik = 0 To AppState.MenuItems.Length - 1
                            Dim ss As String = AppState.MenuItems(ik).Title
                            Dim ss2 As String = System.IO.Path.GetFileName(ss)
                            If System.IO.File.Exists(ss) = True AndAlso sn = ss2 Then
                                hantei = True
                                ' Pushing the loop variable past its bound ends the search at the
                                ' next step; the same is done with k below.
                                ik = 10000
                            End If
                        Next

                        Dim k As Integer
                        For k = 1 To ic
                            Dim ss As String = outdir3(k)
                            Dim ss2 As String = System.IO.Path.GetFileName(ss)
                            Dim hh3 As String = iff & "\" & sn
                            If sn = ss2 AndAlso ss = hh3 Then
                                hantei = True
                                k = 10000
                            End If
                        Next


                        If hantei = False Then
                            Dim hh3 As String = iff & "\" & sn
                            If System.IO.File.Exists(hh3) = True Then

                                AppState.MenuItems(jj).Title = hh3

                                フォルダ名が変わった = True
                            End If
                        End If


                    End If
                Next
            End If

        Next


        ' The notice is shown and painted with Refresh and DoEvents before the titles are
        ' replaced, so it is visible while the remaining work runs; a failure to hide the splash
        ' form is ignored.
        If ic >= 1 Then
            _hasChanges = True
            Try
                SplashForm.hide()
            Catch ex As Exception

            End Try
            Dim f = New RunNoticeForm


            AppState.RepeatCount = 1
            f.Text = "更新"
            f.MessageLabel.Text = "バージョンの違う古い実行ファイルが見つかったので更新します"
            f.MessageLabel.Refresh()
            f.Show()
            f.MessageLabel.Refresh()
            Application.DoEvents()

            Dim ze3 As Integer
            For ze3 = 1 To ic
                ' Queued replacements are applied last, so they overwrite any second-pass
                ' retargeting of the same item.
                AppState.MenuItems(systemPath(ze3)).Title = outdir3(ze3)
            Next

            フォルダ名が変わった = True

        End If
        ' Runs whether or not anything changed.
        UpdatePaths("exe")

        ' Order matters here: Level is recomputed from the new titles, then the list is saved and
        ' reloaded so AppState matches what was written.
        If フォルダ名が変わった = True Then
            _busy = True
            AssignCategories()
            RefreshEntries()
            ReloadEntries()
        End If
    End Sub


    ''' <summary>
    ''' Repairs AlternateMenuItems entries whose file or folder is gone by pointing them at a file
    ''' of the same name (case-insensitive) directly in the startup folder.
    ''' </summary>
    Private Sub RelinkMissingFiles()
        Dim targetFolder As String = System.Windows.Forms.Application.StartupPath
        ' GetFiles lists only top-level files, so subfolders and their contents are never relink
        ' targets.
        Dim outdir4() As String = System.IO.Directory.GetFiles(targetFolder)
        '初期化をする
        Dim frename2 As Boolean = False

        UpdateManualLink(frename2)

        Dim rui_i As Integer
        For rui_i = 0 To AppState.AlternateMenuItems.Length - 1

            ' The If below reads as (sp = "") = False, that is, non-empty. It joins its tests with
            ' And, so every Exists call runs, and only titles that point at neither a file nor a
            ' folder are relinked.
            Dim sp As String = AppState.AlternateMenuItems(rui_i).Title
            Dim sn As String = System.IO.Path.GetFileName(sp)

            '空なら無条件
            'ファイル名がないものはない
            If sp = "" = False And System.IO.File.Exists(sp) = False And System.IO.Directory.Exists(sp) = False Then

                Dim os4 As Integer = 0
                For os4 = 0 To outdir4.Length - 1

                    Dim s As String = System.IO.Path.GetFileName(outdir4(os4))
                    If s.ToLower = sn.ToLower Then

                        ' sf keeps the item's own spelling of the name, which can differ in case
                        ' from the directory listing it matched.
                        Dim sf As String = targetFolder & "\" & sn
                        Dim hantei As Boolean = False

                        Dim ik As Integer
                        For ik = 0 To AppState.AlternateMenuItems.Length - 1
                            Dim ss As String = AppState.AlternateMenuItems(ik).Title
                            Dim ss2 As String = System.IO.Path.GetFileName(ss)
                            ' Another item already pointing at an existing sf (exact string match)
                            ' blocks the relink, so two entries are not made to share one file.
                            If (System.IO.File.Exists(ss) = True Or System.IO.Directory.Exists(ss) = True) AndAlso sf = ss Then
                                hantei = True
                                ik = 100000
                            End If
                        Next

                        If hantei = False Then
                            If System.IO.File.Exists(sf) = True Or System.IO.Directory.Exists(sf) = True Then

                                AppState.AlternateMenuItems(rui_i).Title = sf

                                frename2 = True
                            End If
                        End If
                    End If
                Next
            End If

        Next


        ' Saving happens only when at least one title was changed.
        If frename2 = True Then
            ResetEntryStates()
            SaveSettings()
        End If
    End Sub



End Class

' Shows groups of executable paths, one group per combo box item, and lets the user tick which
' paths in the group to keep. The confirm button blanks the menu-item titles of the unticked
' paths, but first redirects any selected entries that launch a dropped path to the newest kept
' path. Load lays out the controls and fills the Entries grid from EntryIndices,
' AppState.MenuItems, the file system and AppState.SelectedEntries. Painting, clicking and
' CheckAll then work on the grid row chosen through EXE列ダブりSel. On closing, blank menu items are
' removed, repeated selected entries are removed, and the timer and main form recompute with
' RemoveArray forced True. Option Strict Off allows the implicit conversions used here, such as a
' string assigned to a Date and Single results assigned to Int32.
Option Strict Off

Public Class DuplicateManagerForm

    '----------------------------------------------------------------------
    Public Structure ExeEntry
        ''' <summary>
        ''' One cell of the grid, filled by ComboBoxExe設定 from the menu item whose index
        ''' EntryIndices holds at the same position. An empty FilePath marks an unused cell, and
        ''' every row loop skips it.
        ''' </summary>
        Dim FilePath As String 'ListされているフルパスEXE名
        Dim FileName As String 'EXEのフォルダパスを取り除いたEXE名
        Dim Icon As Bitmap 'EXEのアイコン
        Dim LastWriteTime As Date '更新日
        ''' <summary>
        ''' Holds "Ver." plus the file version cut at its first "(", or "存在しない" for a missing file.
        ''' Paint greys the row when the fifth character is not a digit.
        ''' </summary>
        Dim VersionText As String 'EXEのバージョン情報
        ''' <summary>
        ''' Starts True for existing files and False for missing ones. A click toggles it, but
        ''' IsProtected forces it True and IsDeleted forces it False.
        ''' </summary>
        Dim IsKept As Boolean 'チェックを入れたかどうか
        Dim IsProtected As Boolean 'EXE削除禁止
        ''' <summary>
        ''' Number of AppState.SelectedEntries whose Arguments equal FilePath, ignoring case. The
        ''' confirm button moves these counts to the replacement cell.
        ''' </summary>
        Dim UsageCount As Integer 'このEXEが時刻項目で使われている回数
        ''' <summary>
        ''' Set by the confirm button once the menu item's title has been blanked. Such a row can no
        ''' longer be ticked and is painted grey.
        ''' </summary>
        Dim IsDeleted As Boolean '削除済み
    End Structure

    'EXE項目
    Public EntryIndices(10, 10) As Integer '0を使用しない
    ''' <summary>
    ''' Row labels: combo box item k is FilePaths(k + 1), so the first index of EntryIndices and
    ''' Entries is the same row number.
    ''' </summary>
    Public FilePaths(0) As String '0を使用しない
    ''' <summary>
    ''' Parallel to EntryIndices: Entries(row, col) describes AppState.MenuItems(EntryIndices(row,
    ''' col)), and columns run from 0 to LastIndex.
    ''' </summary>
    Public Entries(10, 10) As ExeEntry '0を使用しない

    Public ItemCount As Integer
    ''' <summary>
    ''' Highest column index visited by every row loop here; both grids need at least LastIndex + 1
    ''' columns.
    ''' </summary>
    Public LastIndex As Integer


    ''' <summary>
    ''' Row of Entries currently shown, always ExeComboBox.SelectedIndex + 1 so that it lines up
    ''' with FilePaths. Painting, hit testing, CheckAll and the confirm button all read it.
    ''' </summary>
    Dim EXE列ダブりSel As Integer = 0 '1から
    ''' <summary>
    ''' Font for row text; Paint points it at a newly created font on every pass.
    ''' </summary>
    Dim sNameMGlid As Font = AppState.MainFormInstance.sNameMGlid
    Dim NowMGl As Boolean = True

    Dim MsX As Integer
    Dim MsY As Integer
    ''' <summary>
    ''' Widest existing file name in pixels, measured in ComboBoxExe設定. Paint places the date column
    ''' right after it.
    ''' </summary>
    Dim EXEダブり名数列描幅 As Integer

    ''' <summary>
    ''' Set by the confirm button to the kept path chosen as the replacement; it stays empty if
    ''' confirmation never gets past its checks.
    ''' </summary>
    Public SelectedPath As String = ""
    ''' <summary>
    ''' True only while Formダブり管理仮実行 runs, so a nested call returns at once.
    ''' </summary>
    Dim FirstE As Boolean = False
    ''' <summary>
    ''' Display scale factor taken from the main form; every size, position and hit-test bound here
    ''' is multiplied by it.
    ''' </summary>
    Dim SxR As Single = AppState.MainFormInstance.SxR
    Dim MGlR As Single = AppState.MainFormInstance.MGlR


    ''' <summary>
    ''' MenuItems and SelectedEntries are compacted only here, so titles blanked by the confirm
    ''' button stay in place while the form is open.
    ''' </summary>
    Private Sub Formダブり管理_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        EXEダブり削除()
    End Sub

    Private Sub Formダブり管理_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Layout must run before centring, because centring uses the scaled Width and Height.
        Me.Formダブり管理仮実行()
        ' Centres the form on the work area. For example, a 1920x1040 area and an 800x400 form
        ' give a location of (560, 320).
        Me.Location = New Drawing.Point(AppState.WorkAreaWidth / 2 - Me.Width / 2, AppState.WorkAreaHeight / 2 - Me.Height / 2)

        EXE一覧()
        ' Ends by setting SelectedIndex to 0, which raises SelectedIndexChanged. That handler
        ' returns at once while AutoSaveEnabled is True.
        ComboBoxExe設定()

        AppState.AutoSaveEnabled = False
        ' AutoSaveEnabled stays False while the form is open. The handler is called directly after
        ' clearing it, so the first row is sized and counted even if the earlier event was
        ' ignored.
        ComboBoxExe_SelectedIndexChanged(ExeComboBox, EventArgs.Empty)
        ThumbnailBox.Refresh()
        AppState.MainFormInstance.Hide()
    End Sub

    ''' <summary>
    ''' Writes a plain-text dump into InfoTextBox. It starts at row 0 of FilePaths and lists, after
    ''' each row name, the menu-item index and title of every column.
    ''' </summary>
    Private Sub EXE一覧()
        Dim EXE名 As String = ""
        For 時 As Integer = 0 To FilePaths.Length - 1
            Dim 項目名 As String = FilePaths(時)
            EXE名 += 項目名 + ChrW(13) + ChrW(10)
            For 列 As Integer = 0 To LastIndex
                Dim 代用ID As Integer = EntryIndices(時, 列)
                ' Strings.Right keeps the last four characters, so the index is padded with dots:
                ' 7 becomes "...7" and 123 becomes ".123".
                EXE名 += Strings.Right("..." + 代用ID.ToString, 4) + " " + AppState.MenuItems(代用ID).Title + ChrW(13) + ChrW(10)
            Next
        Next
        InfoTextBox.Text = EXE名
    End Sub

    Private Sub ComboBoxExeDownClose(sender As Object, e As EventArgs) Handles ExeComboBox.DropDownClosed
        ' FormDialH is True only from a mouse press on the combo box until its drop-down closes or
        ' a selection is handled.
        AppState.MainFormInstance.FormDialH = False
    End Sub

    Private Sub ComboBoxExe_MouseDown(sender As Object, e As MouseEventArgs) Handles ExeComboBox.MouseDown
        AppState.MainFormInstance.FormDialH = True
    End Sub

    Private Sub ComboBoxExe_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ExeComboBox.SelectedIndexChanged
        If AppState.AutoSaveEnabled Then Exit Sub
        AppState.MainFormInstance.FormDialH = False
        ' The combo box starts at FilePaths(1), so adding 1 maps the selection to the matching
        ' grid row.
        EXE列ダブりSel = ExeComboBox.SelectedIndex + 1
        Dim 最大行 As Integer = 0
        ' Finds the last column whose FilePath is set, so empty trailing cells add no height.
        For 列 As Integer = 0 To LastIndex
            Dim 実EXE名 As String = Entries(EXE列ダブりSel, 列).FilePath
            If 実EXE名 <> "" Then
                最大行 = 列
            End If
        Next
        ' Height covers columns 0 through the last used one at 32 scaled pixels each. For example,
        ' last used column 2 with SxR 1.5 gives 32 * 3 * 1.5 = 144.
        ThumbnailBox.Height = 32 * (最大行 + 1) * SxR
        ' Scrolls the panel back to the top so the new row is shown from its first entry.
        ListPanel.AutoScrollPosition = New Point(0, 0)
        ThumbnailBox.Refresh()
        Call CheckAll()
    End Sub

    ''' <summary>
    ''' Fills the combo box, then builds every cell of rows 1 onward. Each cell gets its path, icon,
    ''' date, version and default tick, plus whether it is protected and how many selected entries
    ''' launch it. This widens the name column as it goes.
    ''' </summary>
    Private Sub ComboBoxExe設定()
        ExeComboBox.Items.Clear()
        For 大 As Integer = 1 To FilePaths.Length - 1
            Dim item As String = FilePaths(大)
            ExeComboBox.Items.Add(item)
        Next
        ' Scratch bitmap used only to obtain a Graphics for MeasureString.
        Dim ICO As New Bitmap(10, 10)
        For 時 As Integer = 1 To FilePaths.Length - 1
            For 列 As Integer = 0 To LastIndex
                Dim 代用ID As Integer = EntryIndices(時, 列)
                Dim EXE名 As String = ""
                Dim 代用EXE名 As String = AppState.MenuItems(代用ID).Title
                ' A blank title leaves the cell empty, and every later loop skips it.
                If 代用EXE名 <> "" Then
                    If System.IO.File.Exists(代用EXE名) Then '存在したら
                        Entries(時, 列).FilePath = 代用EXE名
                        EXE名 = System.IO.Path.GetFileName(代用EXE名)
                        Entries(時, 列).FileName = EXE名
                        Entries(時, 列).Icon = AppState.MenuItems(代用ID).NormalBitmap
                        Entries(時, 列).LastWriteTime = System.IO.File.GetLastWriteTime(代用EXE名)
                        Entries(時, 列).IsKept = True 'チェック
                        Dim VersionInf As System.Diagnostics.FileVersionInfo = FileVersionInfo.GetVersionInfo(代用EXE名)
                        Dim EXEv As String = If(VersionInf.FileVersion, "")
                        Dim ex As String = ""
                        ' Copies characters up to the first "("; setting i to 10000 ends the loop.
                        ' So "1.2.3 (build)" becomes "1.2.3 " and a missing FileVersion becomes an
                        ' empty string.
                        For i As Integer = 1 To Len(EXEv)
                            Dim ex1 As String = Mid(EXEv, i, 1)
                            If ex1 = "(" Then
                                i = 10000
                            Else
                                ex += ex1
                            End If
                        Next
                        EXEv = ex
                        Entries(時, 列).VersionText = "Ver." + EXEv
                        ' Only checked menu items can be protected. Protection is dropped when
                        ' characters 2 to 7 of the path are unchanged by lowercasing, or when the
                        ' main form's 代用非表示Sel returns True for the path.
                        If AppState.MenuItems(代用ID).IsChecked Then
                            Entries(時, 列).IsProtected = True
                            Dim kari As String = 代用EXE名.ToLower
                            If Mid(代用EXE名, 2, 6) = Mid(代用EXE名, 2, 6).ToLower Then Entries(時, 列).IsProtected = False

                            If AppState.MainFormInstance.代用非表示Sel(代用EXE名) Then
                                Entries(時, 列).IsProtected = False
                            End If

                        End If
                    Else
                        '存在しないEXE
                        Entries(時, 列).FilePath = 代用EXE名
                        Entries(時, 列).FileName = System.IO.Path.GetFileName(代用EXE名)
                        Entries(時, 列).Icon = AppState.MenuItems(代用ID).HoverBitmap
                        Dim 更新日 As Date = "2000/01/01" '更新日が2000年頃なら古くて優先順位さげる
                        ' The date string converts through Option Strict Off, then CachedIndex
                        ' years are added. For example, a CachedIndex of 3 gives 2003/01/01, which
                        ' the confirm button compares against the 15-year cutoff.
                        Entries(時, 列).LastWriteTime = DateAdd(DateInterval.Year, AppState.CachedIndex, 更新日)
                        ' A missing file starts unticked, so confirming would drop it unless the
                        ' user ticks it.
                        Entries(時, 列).IsKept = False 'チェックしない
                        Entries(時, 列).VersionText = "存在しない"
                    End If

                    ' Only existing files set EXE名, so a missing file measures an empty string and
                    ' never widens the name column.
                    Dim g As Graphics
                    g = Graphics.FromImage(ICO)
                    Dim フォント As New Font(Control.DefaultFont.Name, 9 * MGlR * SxR)
                    Dim Size As SizeF = g.MeasureString(EXE名, フォント)
                    If EXEダブり名数列描幅 < Size.Width Then
                        EXEダブり名数列描幅 = Size.Width
                    End If
                    フォント.Dispose()
                    g.Dispose()
                    ' Counts the selected entries that launch this path, comparing Arguments with
                    ' the path ignoring case.
                    For i As Integer = 0 To AppState.SelectedEntries.Length - 1
                        Dim 接尾名 As String = AppState.SelectedEntries(i).Arguments
                        If 接尾名 <> "" Then
                            If 代用EXE名.ToLower = 接尾名.ToLower Then
                                Entries(時, 列).UsageCount += 1
                            End If
                        End If
                    Next
                End If
            Next
        Next
        ' Provisional height for all LastIndex + 1 columns; SelectedIndexChanged then trims it to
        ' the last used one.
        ThumbnailBox.Height = 32 * (LastIndex + 1) * AppState.MainFormInstance.SxR
        ' Raises SelectedIndexChanged. It needs FilePaths to have at least two elements so that
        ' the combo box has an item 0.
        ExeComboBox.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' Toggles the tick of the row whose check box lies under the click, then repaints and
    ''' recounts.
    ''' </summary>
    Private Sub PictureBoxダブり情報_MouseDown(sender As Object, e As MouseEventArgs) Handles ThumbnailBox.MouseDown
        Dim X As Int32 = e.X
        Dim Y As Int32 = e.Y
        MsX = X
        MsY = Y
        ThumbnailBox.Refresh()

        ' T widens the accepted area by 10 scaled pixels on each side of the drawn check box.
        Dim T As Int32 = 10 * SxR

        If X < 4 * SxR - T Then Exit Sub
        If X > 20 * SxR + T Then Exit Sub

        ' Et is the row under the cursor and Ex the offset inside that row. For example, SxR 1 and
        ' Y 75 give Et 2 and Ex 11, which lies inside the accepted band of 2 to 30.
        Dim Et As Int32 = Int(Y / 32 / SxR)
        Dim Ex As Int32 = Y - Et * 32 * SxR

        If Ex < 12 * SxR - T Then Exit Sub
        If 20 * SxR + T < Ex Then Exit Sub

        If Et > LastIndex Then Exit Sub
        Dim R禁止 As Boolean = Entries(EXE列ダブりSel, Et).IsProtected
        Dim R残す As Boolean = Entries(EXE列ダブりSel, Et).IsKept
        Dim R証拠 As Boolean = Entries(EXE列ダブりSel, Et).IsDeleted

        ' Toggle first; protection then forces the row kept and an applied deletion forces it
        ' unkept, so clicks cannot change either kind.
        R残す = Not R残す
        If R禁止 Then R残す = True
        If R証拠 Then R残す = False
        Entries(EXE列ダブりSel, Et).IsKept = R残す


        ThumbnailBox.Refresh()
        Call CheckAll()
    End Sub

    ''' <summary>
    ''' Recomputes the selection label and enables ConfirmButton only when at least one existing
    ''' file in the row is ticked.
    ''' </summary>
    Private Sub CheckAll() '選択27/300
        Dim SumR As Integer = 0
        Dim SumS As Integer = 0
        Dim RemoveH As Boolean = False
        For 列 As Integer = 0 To LastIndex
            Dim 実EXE名 As String = Entries(EXE列ダブりSel, 列).FilePath
            If 実EXE名 <> "" Then
                ' Missing files count in neither total. For example, two of three existing files
                ' ticked shows "残すEXE 選択 2/3".
                If System.IO.File.Exists(実EXE名) Then
                    SumR += 1
                    If Entries(EXE列ダブりSel, 列).IsKept Then
                        RemoveH = True
                        SumS += 1
                    End If
                End If
            End If
        Next
        Dim NewDP As String
        If RemoveH = False Then
            NewDP = "EXE 選択なし"
        Else
            NewDP = "残すEXE 選択 " & SumS & "/" & SumR
        End If
        ConfirmButton.Enabled = RemoveH
        SelectionLabel.Text = NewDP
    End Sub

    Private Sub PictureBoxダブり情報_Paint(sender As Object, e As PaintEventArgs) Handles ThumbnailBox.Paint
        ' Nothing is drawn while AutoSaveEnabled is True, matching the selection handler.
        If AppState.AutoSaveEnabled Then Exit Sub
        Dim 行番号 As Int32 = 0
        Dim 縦依存X As Int32 = 0
        Dim 日位置 As Int32 = 24

        Dim RowPX As Int32 = 32 * SxR

        ' Column x positions build on each other. For example, with SxR 1 and a widest name of
        ' 150, the icon is at 32, name 72, date 238, version 358, usage 458 and protection label
        ' 528.
        Dim 項目位置 As Int32 = RowPX + 40 * SxR
        Dim 説明位置 As Int32 = 項目位置 + EXEダブり名数列描幅 + 16 * SxR
        Dim 使用位置 As Int32 = 説明位置 + 120 * SxR
        Dim 禁止位置 As Int32 = 使用位置 + 100 * SxR
        Dim 変更位置 As Int32 = 禁止位置 + 70 * SxR
        Dim パス位置 As Int32 = 項目位置

        Dim フォントH As Font = New Font(Control.DefaultFont.Name, 9 * MGlR * SxR)
        Dim フォントB As Font = New Font(Control.DefaultFont.Name, 13.0 * MGlR * SxR)
        ' sNameMGlid follows the current MGlR and SxR because it is reassigned on every pass.
        sNameMGlid = フォントH

        行番号 = 32 * SxR
        For 列 As Int32 = 0 To LastIndex
            縦依存X = 列 * 行番号
            日位置 = 0
            Dim 項目名 As String = Entries(EXE列ダブりSel, 列).FileName
            If 項目名 <> "" Then
                ' Colour precedence runs from weakest to strongest: black if kept, green if not,
                ' grey for a non-numeric version or a deleted row, and red for protected rows,
                ' which overrides all others.
                Dim ColorH As Color = Color.Black
                If Entries(EXE列ダブりSel, 列).IsKept = False Then
                    ColorH = Color.Green
                End If
                Dim Exバージョン As String = Entries(EXE列ダブりSel, 列).VersionText
                ' Takes the character after "Ver."; "存在しない" and an empty version both fail the
                ' digit test and turn grey.
                Exバージョン = Mid(Exバージョン, 5, 1)

                If "0" <= Exバージョン And Exバージョン <= "9" Then

                Else
                    ColorH = Drawing.Color.Gray
                End If
                If Entries(EXE列ダブりSel, 列).IsDeleted Then
                    ColorH = Drawing.Color.Gray
                End If
                If Entries(EXE列ダブりSel, 列).IsProtected Then
                    ColorH = Drawing.Color.Red
                End If


                Dim BrushB As New SolidBrush(ColorH)
                e.Graphics.DrawImage(Entries(EXE列ダブりSel, 列).Icon,
                                     日位置 + RowPX,
                                     縦依存X,
                                     行番号 - 1,
                                     行番号 - 1)

                項目名 = Entries(EXE列ダブりSel, 列).FileName
                e.Graphics.DrawString(項目名, sNameMGlid, BrushB, 日位置 + 項目位置, 縦依存X)
                項目名 = AppState.FileInspectorInstance.FormatDate(Entries(EXE列ダブりSel, 列).LastWriteTime)
                e.Graphics.DrawString(項目名, sNameMGlid, BrushB, 日位置 + 説明位置, 縦依存X)

                項目名 = Entries(EXE列ダブりSel, 列).VersionText
                e.Graphics.DrawString(項目名, sNameMGlid, BrushB, 日位置 + 使用位置, 縦依存X)
                Dim Si As Integer = Entries(EXE列ダブりSel, 列).UsageCount
                ' A count of 0 shows "未使用"; otherwise it shows the number of selected entries
                ' launching the path.
                If Si = 0 Then
                    項目名 = "未使用"
                Else
                    項目名 = "使用 " & Si & "回"
                End If

                e.Graphics.DrawString(項目名, sNameMGlid, BrushB, 日位置 + 禁止位置, 縦依存X)
                If Entries(EXE列ダブりSel, 列).IsProtected Then
                    項目名 = "- EXE削除禁止 -"
                    e.Graphics.DrawString(項目名, sNameMGlid, BrushB, 日位置 + 変更位置, 縦依存X)
                End If

                項目名 = Entries(EXE列ダブりSel, 列).FilePath
                e.Graphics.DrawString(項目名, sNameMGlid, BrushB, 日位置 + パス位置, 縦依存X + 16 * SxR)
                'チェックBox
                日位置 = 4 * SxR
                縦依存X = (列 * 行番号) + 0 + 8 * SxR
                ' The box sits 4 scaled pixels from the left and 8 down each row, with size 15,
                ' inside the band the MouseDown hit test accepts.
                Dim ToDep As Int32 = 15 * SxR
                e.Graphics.FillRectangle(Brushes.White, 日位置, 縦依存X, ToDep, ToDep)
                If Entries(EXE列ダブりSel, 列).IsDeleted Then
                    e.Graphics.FillRectangle(Brushes.LightGray, 日位置, 縦依存X, ToDep, ToDep)
                End If
                ' A grey with alpha 30 drawn with a 3-pixel and then a 1-pixel pen gives a soft
                ' inner border inside the grey outline.
                Dim bc As System.Drawing.Color = System.Drawing.Color.FromArgb(20 + 10, 80, 80, 80)
                Dim PenB3 As New Pen(bc, 3)
                Dim PenB1 As New Pen(bc, 1)
                e.Graphics.DrawRectangle(PenB3, 日位置 + 1, 縦依存X + 1, ToDep - 2, ToDep - 2)
                e.Graphics.DrawRectangle(PenB1, 日位置 + 1, 縦依存X + 1, ToDep - 2, ToDep - 2)
                e.Graphics.DrawRectangle(PenB1, 日位置 + 1, 縦依存X + 1, ToDep - 2, ToDep - 2)
                PenB1.Dispose()
                PenB3.Dispose()

                e.Graphics.DrawRectangle(Pens.Gray, 日位置, 縦依存X, ToDep, ToDep)
                ' The tick is green, or red for a protected row.
                If Entries(EXE列ダブりSel, 列).IsKept Then
                    Dim str As String = "✔"
                    Dim x As Single = 日位置 + (-3 * SxR)
                    Dim Y As Single = 縦依存X - 3 * SxR
                    Dim br As New SolidBrush(Drawing.Color.Green)
                    If Entries(EXE列ダブりSel, 列).IsProtected Then br.Color = Drawing.Color.Red
                    e.Graphics.DrawString(str, フォントB, br, x, Y)
                    br.Dispose()
                End If
                BrushB.Dispose()
            End If
        Next
        フォントH.Dispose()
        フォントB.Dispose()
    End Sub

    ''' <summary>
    ''' Drops every unticked, undeleted cell of the current row. It first picks the newest kept cell
    ''' as a replacement and, if any dropped path is launched by a selected entry, redirects those
    ''' entries to it.
    ''' </summary>
    Private Sub Button決定_Click(sender As Object, e As EventArgs) Handles ConfirmButton.Click
        ' Both arrays are indexed by column; unfilled slots stay empty or 0 and are skipped by the
        ' later passes.
        Dim 削除ID() As String = New String(LastIndex) {}
        Dim 削除行() As Integer = New Integer(LastIndex) {}
        Dim ダブり存在 As Boolean = False
        Dim 最適代用ID As Integer = -1
        Dim 掲載 As Integer = 0
        Dim Str As String = ExeComboBox.SelectedItem.ToString & "  消すList" & ChrW(13) & ChrW(10) & ChrW(13) & ChrW(10)
        ' A kept cell qualifies as the replacement only if its date is later than 15 years before
        ' now, and the newest qualifying cell wins.
        Dim 過去日付 As Date = DateAdd(DateInterval.Year, -15, Now)

        For 列 As Integer = 0 To LastIndex
            Dim 実EXE名 As String = Entries(EXE列ダブりSel, 列).FilePath
            If 実EXE名 <> "" Then
                If Entries(EXE列ダブりSel, 列).IsDeleted = False Then
                    If Entries(EXE列ダブりSel, 列).IsKept = False Then
                        掲載 += 1
                        削除ID(列) = 実EXE名
                        削除行(列) = EntryIndices(EXE列ダブりSel, 列)
                        Str += 実EXE名 & ChrW(13) & ChrW(10)
                        ' A dropped path that some selected entry still launches requires a
                        ' replacement.
                        If Entries(EXE列ダブりSel, 列).UsageCount >= 1 Then
                            ダブり存在 = True
                        End If
                    Else
                        Dim Dt As Date = Entries(EXE列ダブりSel, 列).LastWriteTime
                        If 過去日付 < Dt Then
                            過去日付 = Dt
                            最適代用ID = 列
                        End If
                    End If
                End If
            End If
        Next
        ' Used paths with a replacement need a Yes from the user. Used paths without one are
        ' refused.
        If ダブり存在 And 最適代用ID >= 0 Then
            Dim 残す = Entries(EXE列ダブりSel, 最適代用ID).FilePath
            Dim Ms = "削除しようとしているEXEが時刻項目で使用されています" & ChrW(13) & ChrW(10) & "更新日時の新しいEXEに代用させていいですか"
            If AppState.ShowMessage(Ms, MsgBoxStyle.YesNo) = MsgBoxResult.No Then Exit Sub
        ElseIf ダブり存在 And 最適代用ID <= -1 Then
            Dim Ms = "削除しようとしているEXEが時刻項目で使用されていて" & ChrW(13) & ChrW(10) & "このまま削除すると誤動作する可能性があるので削除できません"
            AppState.ShowInfoMessage(Ms)
            Exit Sub
        ElseIf 最適代用ID <= -1 Then
            Dim Ms = "時刻項目で使用されているのに今は存在しないEXEを残そうとしていて" & ChrW(13) & ChrW(10) & "このまま削除すると誤動作する可能性があるので削除できません"
            AppState.ShowInfoMessage(Ms)
            Exit Sub
        End If

        ' 最適代用ID is at least 0 at this point, because every branch that leaves it at -1 returns.
        Dim 日付更新項目 = Entries(EXE列ダブりSel, 最適代用ID).FilePath
        Me.SelectedPath = 日付更新項目

        If ダブり存在 And 最適代用ID >= 0 Then
            ' The replacement's MenuItems index, written into Width of each redirected selected
            ' entry.
            Dim 消す代用ID = EntryIndices(EXE列ダブりSel, 最適代用ID)
            Dim 消す日付更新項目 = Entries(EXE列ダブりSel, 最適代用ID).FilePath
            SelectedPath = 消す日付更新項目

            For i As Integer = 0 To 削除ID.Length - 1
                ' For each dropped column, every selected entry launching that path is pointed at
                ' the replacement path, index and icon. Usage counts then move across and the
                ' dropped menu item's title is blanked.
                If Entries(EXE列ダブりSel, i).IsDeleted = False Then
                    Dim 削除EXE名 As String = 削除ID(i)
                    If 削除EXE名 <> "" Then
                        For j As Integer = 0 To AppState.SelectedEntries.Length - 1
                            Dim f接尾非表示EXE名 As String = AppState.SelectedEntries(j).Arguments
                            If f接尾非表示EXE名 <> "" Then
                                If f接尾非表示EXE名.ToLower = 削除EXE名.ToLower Then
                                    Entries(EXE列ダブりSel, i).IsDeleted = True
                                    Entries(EXE列ダブりSel, i).UsageCount -= 1
                                    Entries(EXE列ダブりSel, 最適代用ID).UsageCount += 1
                                    AppState.SelectedEntries(j).Arguments = 消す日付更新項目
                                    AppState.SelectedEntries(j).Width = 消す代用ID
                                    ' A blank Title marks the menu item for removal when the form
                                    ' closes.
                                    AppState.MenuItems(削除行(i)).Title = ""
                                    AppState.SelectedEntries(j).IconImage = System.Drawing.Icon.ExtractAssociatedIcon(消す日付更新項目).ToBitmap
                                End If
                            End If
                        Next
                    End If
                End If
            Next
        End If
        ' This second pass drops whatever the first pass left: unticked cells that no selected
        ' entry launches, or all unticked cells when none were used.
        For i As Integer = 0 To 削除ID.Length - 1
            If Entries(EXE列ダブりSel, i).IsDeleted = False Then
                Dim 削除EXE名 As String = 削除ID(i)
                If 削除EXE名 <> "" Then
                    Entries(EXE列ダブりSel, i).IsDeleted = True
                    AppState.MenuItems(削除行(i)).Title = ""
                End If
            End If
        Next


        ThumbnailBox.Refresh()
    End Sub

    ''' <summary>
    ''' Removes every blank-titled menu item, then runs RemoveArrayHi and asks the timer and main
    ''' form to recompute.
    ''' </summary>
    Private Sub EXEダブり削除()
        Dim 更新 As Boolean
        Dim kari = "消したEXE" + ChrW(13) + ChrW(10)
        Dim EXE行 As Integer = AppState.MenuItems.Length
        ' Walks from the end down to index 1, so shifting later elements never moves an unvisited
        ' one; index 0 is never removed. Because j equals i on the first inner pass, a blank title
        ' at i is removed at once, and j = 0 ends the inner loop.
        For i As Integer = EXE行 - 1 To 1 Step -1
            For j As Integer = i To 1 Step -1
                Dim EXE名 = AppState.MenuItems(i).Title
                If EXE名 = "" Then
                    For jj As Integer = j To AppState.MenuItems.Length - 1 - 1
                        AppState.MenuItems(jj) = AppState.MenuItems(jj + 1)
                    Next
                    EXE行 = AppState.MenuItems.Length - 1
                    ' After the shift the last element is a copy, so ReDim Preserve drops it.
                    ReDim Preserve AppState.MenuItems(EXE行 - 1)
                    j = 0
                End If
            Next
        Next

        AppState.MainFormInstance.Hide()
        更新 = AppState.MainFormInstance.RemoveArray
        RemoveArrayHi()
        ' RemoveArray is forced True around the recomputation calls and then restored to the value
        ' it had before.
        AppState.MainFormInstance.RemoveArray = True
        AppState.TimerInstance.f全時刻項目表c()
        AppState.TimerInstance.f最古の変化c()
        AppState.MainFormInstance.Dialog追時間c()
        AppState.TimerInstance.f全時刻項目表()
        AppState.TimerInstance.f最古の変化()
        AppState.MainFormInstance.RemoveArray = 更新
    End Sub

    ''' <summary>
    ''' Removes selected entries that match another on arguments, folder, icon, category, alpha and
    ''' two combined numbers, keeping one of each matching group.
    ''' </summary>
    Private Sub RemoveArrayHi()
        Dim Rmv As Boolean
        Dim EXE行 As Integer = AppState.SelectedEntries.Length - 1
        Rmv = False

        ' Each entry is compared with every other. Walking backwards means removing entry i leaves
        ' indices below i valid for the rest of the loop.
        For i As Integer = AppState.SelectedEntries.Length - 1 To 0 Step -1
            Dim 時刻 As Integer
            Dim 引数, 作業フォルダ As String
            Dim 位置, 透明度 As Integer
            Dim アイコン, 分類 As String
            With AppState.SelectedEntries(i)
                引数 = .Arguments
                作業フォルダ = .WorkingFolder
                アイコン = .IconFilePath
                分類 = .Category
                透明度 = .AlphaLevel
                位置 = .UsageCount * 3600 + .Rank * 60 + .SortIndex
                時刻 = .Position * 32 + .RunDuration
            End With

            For j As Integer = AppState.SelectedEntries.Length - 1 To 0 Step -1
                If i <> j Then
                    Dim 引数c, 作業フォルダc As String
                    Dim 位置c, 透明度c As Integer
                    Dim アイコンc, 分類c As String
                    Dim 時刻c As Integer
                    With AppState.SelectedEntries(j)
                        引数c = .Arguments
                        作業フォルダc = .WorkingFolder
                        アイコンc = .IconFilePath
                        分類c = .Category
                        透明度c = .AlphaLevel
                        位置c = .UsageCount * 3600 + .Rank * 60 + .SortIndex
                        時刻c = .Position * 32 + .RunDuration
                    End With

                    ' On a full match entry i is removed. For example, if entries 2 and 5 match, 5
                    ' goes when i is 5, and entry 2 is kept because no match remains for it later.
                    If 引数 = 引数c AndAlso 作業フォルダ = 作業フォルダc AndAlso アイコン = アイコンc AndAlso 分類 = 分類c AndAlso 透明度 = 透明度c AndAlso 位置 = 位置c AndAlso 時刻 = 時刻c Then
                        '削除作業
                        For k As Integer = i To AppState.SelectedEntries.Length - 2
                            AppState.SelectedEntries(k) = AppState.SelectedEntries(k + 1)
                        Next
                        ReDim Preserve AppState.SelectedEntries(AppState.SelectedEntries.Length - 2)

                        EXE行 -= 1
                        Rmv = True
                        Exit For
                    End If
                End If
            Next
        Next

        ' Clamps ClickCount and SelectedRow so that they stay within the shortened arrays.
        If AppState.ClickCount >= AppState.MenuItems.Length - 1 Then
            AppState.ClickCount = AppState.MenuItems.Length - 1
        End If
        If AppState.SelectedRow >= AppState.SelectedEntries.Length - 1 Then
            AppState.SelectedRow = AppState.SelectedEntries.Length - 1
        End If
    End Sub

    ''' <summary>
    ''' Sizes and places every control and font by SxR and MGlR, with FirstE guarding against
    ''' re-entry during layout.
    ''' </summary>
    Private Sub Formダブり管理仮実行()
        If FirstE Then Exit Sub
        FirstE = True
        With Me
            .ClientSize = New Size(734 * SxR, 353 * SxR)
        End With
        Dim フォントH As Font = New Font(Control.DefaultFont.Name, 9 * MGlR * SxR)
        InfoTextBox.Location = New Drawing.Point(8 * SxR, 352 * SxR)
        InfoTextBox.Size = New System.Drawing.Size(648 * SxR, 80 * SxR)
        ThumbnailBox.Location = New Drawing.Point(0 * SxR, 8 * SxR)
        ThumbnailBox.Size = New Drawing.Size(928 * SxR, 216 * SxR)
        ExeComboBox.Font = New System.Drawing.Font("MS UI Gothic", 15 * MGlR * SxR, System.Drawing.FontStyle.Regular,
                                                   System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        ExeComboBox.Location = New Drawing.Point(8 * SxR, 8 * SxR)
        ExeComboBox.Size = New Drawing.Size(256 * SxR, 28 * SxR)
        ListPanel.Location = New Drawing.Point(8 * SxR, 48 * SxR)
        ListPanel.Size = New Drawing.Size(720 * SxR, 296 * SxR)
        SelectionLabel.Font = New System.Drawing.Font("MS UI Gothic", 15 * MGlR * SxR, System.Drawing.FontStyle.Regular,
                                                   System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        SelectionLabel.Location = New Drawing.Point(431 * SxR, 8 * SxR)
        SelectionLabel.Size = New Drawing.Size(216 * SxR, 32 * SxR)
        ConfirmButton.Font = New System.Drawing.Font("MS UI Gothic", 15 * MGlR * SxR, System.Drawing.FontStyle.Regular,
                                                   System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        ConfirmButton.Location = New Drawing.Point(280 * SxR, 8 * SxR)
        ConfirmButton.Size = New Drawing.Size(128 * SxR, 32 * SxR)

        FirstE = False
    End Sub


End Class

' Implements a window for writing batch, VBScript and JScript text, with loading, saving and
' running scripts through a helper program beside the application. The editor text survives
' between sessions: closing the form writes it to 作成中.txt with a four-character extension marker,
' and loading strips that marker to restore both the text and the current extension. m拡張子 is the
' shared state that decides the save-dialog filter, the temporary file used for running and the
' form's icon. Two combo boxes list paths from AppState; the chosen path is shown in labels,
' converted between "\" and "/" and optionally wrapped in double quotes, and clicking a label
' inserts its text at the editor caret.
Imports System.IO

Public Class ScriptCreatorForm

    ''' <summary>
    ''' Root folder for drafts, scripts and the temporary run files; every path below is built from
    ''' it.
    ''' </summary>
    Private mDir As String = Application.StartupPath & "\ScriptFiles"
    ''' <summary>
    ''' Scratch folder created on load and deleted recursively, with its contents, on close.
    ''' </summary>
    Private mDir_削除 As String = Me.mDir & "\削除"
    Private m作成中File As String = Me.mDir & "\作成中.txt"

    ''' <summary>
    ''' Screen cursor position and form size captured when a drag on ResizeLabel starts; 位置移動
    ''' measures the drag from them.
    ''' </summary>
    Private m_X As Integer
    Private m_Y As Integer
    Private m_size As Size

    ''' <summary>
    ''' File name only, without folder; an empty value makes saving first invent a new name through
    ''' the matching 新規 handler.
    ''' </summary>
    Private m_file As String
    ''' <summary>
    ''' Lower-case extension including the dot, such as ".bat"; it selects the run file, the save
    ''' filter and the icon.
    ''' </summary>
    Private m拡張子 As String = ".bat"
    Private m挟む文字 As String = """"
    ''' <summary>
    ''' Set only while Button保存_Click calls a 新規 handler, so that handler picks a name without
    ''' clearing the editor.
    ''' </summary>
    Private mText変更済 As Boolean = False

    Private m_BackSlash As String = "\"
    Private m_Enn As String = "/"

    ''' <summary>
    ''' Re-entry guard shared by the two quote check boxes, which set each other.
    ''' </summary>
    Private mCheck As Boolean = False

    ''' <summary>
    ''' One explanation window reused for every press of the manual button and closed with this
    ''' form.
    ''' </summary>
    Private m_txt As ExplanationForm = New ExplanationForm

    ''' <summary>
    ''' Entering the editor sets the shared AppState flag; leaving it does nothing.
    ''' </summary>
    Private Sub TextBox1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextEditor.MouseEnter

        AppState.IsMinimized = True

    End Sub


    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextEditor.MouseLeave

    End Sub

    Private Sub TextBox1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextEditor.MouseMove

        AppState.IsMinimized = True

    End Sub

    Private Sub TextBox1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextEditor.TextChanged

    End Sub

    ''' <summary>
    ''' Deletes the scratch folder, saves the draft, then removes the three temporary run files.
    ''' </summary>
    Private Sub Ｆ_終了時(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing

        If Directory.Exists(mDir_削除) Then
            Directory.Delete(mDir_削除, True)
        End If

        ' The marker is always four characters: ".bat" stays ".bat", while ".js" becomes " .js"
        ' because of the added space, which is why loading tests for " .js".
        Dim dext1 As String = Strings.Right(" " & m拡張子, 4)
        ' The marker is appended straight after the text, with no separator, so the load code
        ' takes it off with Right(…, 4).
        WriteFile(m作成中File, Me.TextEditor.Text & dext1)

        Dim Wfile1 As String = Me.mDir & "\vbs作成中.vbs"

        DeleteFile(Wfile1)

        Wfile1 = Me.mDir & "\js作成中.js"

        DeleteFile(Wfile1)

        Wfile1 = Me.mDir & "\Bat作成中.bat"

        DeleteFile(Wfile1)

        ' Closes the explanation window as well, since it is a separate form owned by this field.
        Me.m_txt.Close()

    End Sub

    ''' <summary>
    ''' Enlarges the form, docks its bottom edge at the work area, restores the last draft and fills
    ''' the path lists.
    ''' </summary>
    Private Sub Ｆ_作成時(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' The designer size becomes the smallest size, which also bounds the drag resizing in
        ' 位置移動.
        Me.MinimumSize = Me.Size

        Me.Height = Me.Height + Me.TextEditor.Height * 1.0

        Me.Top = Me.Top - Me.Height * 0.5

        ' Places the window's bottom edge at y = AppState.WorkAreaHeight.
        Me.Top = AppState.WorkAreaHeight - Me.Height

        ' The scratch folder is created here and removed again in Ｆ_終了時.
        If Directory.Exists(mDir_削除) = False Then
            Directory.CreateDirectory(mDir_削除)
        End If


        If File.Exists(Me.m作成中File) Then

            Dim dense As String = ReadFile(Me.m作成中File)

            ' The draft ends with the 4-character extension marker written at close. Only ".bat",
            ' ".vbs", " .js" and ".txt" are recognised. Any other ending stays in the text, and
            ' m拡張子 keeps ".bat".
            Dim dext As String = Strings.Right(dense, 4)

            Dim f拡張子 As Boolean = True

            If dext = ".bat" Then

                m拡張子 = ".bat"

            ElseIf dext = ".vbs" Then

                m拡張子 = ".vbs"

            ElseIf dext = " .js" Then

                m拡張子 = ".js"

            ElseIf dext = ".txt" Then

                m拡張子 = ".txt"

            Else

                'ファイル名なし
                f拡張子 = False

            End If

            If f拡張子 Then

                ' With a recognised marker the caption shows just the extension, such as ".vbs",
                ' until a file is loaded or saved.
                Me.Text = m拡張子

                ' Removes the four marker characters: "echo hi.bat" becomes "echo hi".
                dense = Mid(dense, 1, Len(dense) - 4)

            End If

            Me.TextEditor.Text = dense   '全
            ' Places the caret at the end of the restored text with nothing selected.
            Me.TextEditor.SelectionStart = Me.TextEditor.TextLength
            Me.TextEditor.SelectionLength = 0
            Me.TextEditor.Refresh()

            Me.Get拡張子()

        End If

        Call Set_コンボボックス()

        ' Cleared on each open; Button保存_Click sets it to the full path of the last save.
        SharedState3.SavedScriptPath = ""    'ファイルを開ける様に

        Me.MainTabControl.SelectTab(Me.LoadTab)

        ' Changing Height raises Resize, so 大きさ変更中 lays out the controls for the final size.
        Me.Height = Me.Height + 1

        Me.TopMost = False

        Application.DoEvents()

    End Sub

    ''' <summary>
    ''' Deletes the file when present and ignores any failure, such as a file still locked by a
    ''' running script.
    ''' </summary>
    Private Sub DeleteFile(Wfile2 As String)

        If File.Exists(Wfile2) = True Then

            Try

                File.Delete(Wfile2)

            Catch ex As Exception

            End Try

        End If

    End Sub

    Private Sub Button実行_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RunButton.Click, TestRunButton.Click

    End Sub

    ''' <summary>
    ''' Both run buttons share this handler, which drops presses within three seconds of the last
    ''' accepted one, so a press at t+2s after one at t is ignored while one at t+4s runs.
    ''' </summary>
    Private Sub Button実行_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles RunButton.MouseDown, TestRunButton.MouseDown

        Static f_Load As Boolean = False

        ' Starts ten seconds in the past so the very first press passes the three-second test.
        Static start_時刻 As DateTime = DateAdd(DateInterval.Second, -10, Now)

        ' Static flag that also drops presses arriving while ボタン実行 is still running.
        If f_Load = True Then Exit Sub

        Dim tErSS As Long

        Dim da As DateTime = Now

        tErSS = System.Math.Abs(DateDiff(DateInterval.Second, start_時刻, da, _
                                         FirstDayOfWeek.Sunday, _
                                         FirstWeekOfYear.Jan1))

        If tErSS <= 3 Then

            Exit Sub

        End If

        start_時刻 = Now

        f_Load = True

        Me.ボタン実行()

        f_Load = False

    End Sub

    ''' <summary>
    ''' Copies the editor text into the temporary file for the current extension and hands that file
    ''' to 実行のみ.exe.
    ''' </summary>
    Private Sub ボタン実行()

        Dim cmFile As String = ""
        Dim exeFile As String

        Static f_Load_tere As Boolean = False

        If f_Load_tere = True Then Exit Sub

        Me.RunButton.Enabled = False
        Me.TestRunButton.Enabled = False

        f_Load_tere = True


        ' Only ".bat", ".vbs" and ".js" map to a run file; ".txt" or any other extension leaves
        ' cmFile empty and shows a message.
        If Me.m拡張子 = ".bat" Then

            cmFile = Me.mDir & "\Bat作成中.bat"

        ElseIf Me.m拡張子 = ".vbs" Then

            cmFile = Me.mDir & "\vbs作成中.vbs"

        ElseIf Me.m拡張子 = ".js" Then

            cmFile = Me.mDir & "\js作成中.js"

        End If

        If cmFile = "" Then

            AppState.ShowInfoMessage("ファイルを実行できません")
            f_Load_tere = False

        ElseIf Me.TextEditor.Text = "" Then

            AppState.ShowInfoMessage("テキストがありません")

            f_Load_tere = False

        Else

            ' Overwrites the temporary file each time, so the program always runs the current
            ' editor text, even when it is unsaved.
            WriteFile(cmFile, Me.TextEditor.Text)

            exeFile = Application.StartupPath & "\実行のみ.exe"

            ' Starts the helper minimised with focus and returns at once without waiting for it;
            ' the script path follows the quoted exe path as its argument.
            Shell("""" & exeFile & """ " & cmFile, AppWinStyle.MinimizedFocus, False, -1)

        End If


        ' The buttons are enabled again on every path, including both message paths.
        Me.RunButton.Enabled = True
        Me.TestRunButton.Enabled = True

        f_Load_tere = False

    End Sub

    ''' <summary>
    ''' Opens a script from the scripts folder, proposing the newest .bat file as the default name.
    ''' </summary>
    Private Sub Button読込_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LoadButton.Click

        Dim dF As String

        If Directory.Exists(Me.mDir) = False Then

            Directory.CreateDirectory(Me.mDir)

        End If

        Me.OpenDialog.FileName = Me.Get最新作成File()

        Me.OpenDialog.InitialDirectory = Me.mDir

        Me.OpenDialog.Filter = "テキスト|*.txt;*.bat;*.vbs;*.js;"

        If Me.OpenDialog.ShowDialog = Windows.Forms.DialogResult.Cancel Then

            Exit Sub

        End If

        dF = Me.OpenDialog.FileName

        Dim dense As String = ReadFile(dF)

        Me.TextEditor.Text = dense   '全

        Me.m_file = System.IO.Path.GetFileName(dF)
        ' The extension is lower-cased so later comparisons with ".bat", ".vbs" and ".js" match
        ' "RUN.BAT" as well.
        Me.m拡張子 = System.IO.Path.GetExtension(dF).ToLower

        Me.Text = Me.m_file

        ' Updates the form icon to match the new extension.
        Me.Get拡張子()

    End Sub

    ''' <summary>
    ''' Saves the editor text through a save dialog whose filter follows the current extension.
    ''' </summary>
    Private Sub Button保存_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SaveButton.Click

        If Directory.Exists(Me.mDir) = False Then

            Directory.CreateDirectory(Me.mDir)

        End If

        ' While this flag is True the 新規 handlers below only choose a free file name and leave the
        ' editor text and caption alone.
        Me.mText変更済 = True

        If Me.m拡張子 = ".bat" Then

            Me.SaveDialog.Filter = "バッチファイル|;*.bat;"

            ' With no file name yet, a free name such as "バッチFile2.bat" is proposed.
            If Me.m_file = "" Then Me.Button新規bat_Click(sender, e)

        ElseIf Me.m拡張子 = ".vbs" Then

            Me.SaveDialog.Filter = "vbscriptファイル|;*.vbs;"

            If Me.m_file = "" Then Me.Button新規vbs_Click(sender, e)

        ElseIf Me.m拡張子 = ".js" Then

            Me.SaveDialog.Filter = "jscriptファイル|;*.js;"

            If Me.m_file = "" Then Me.Button新規js_Click(sender, e)

        End If

        Me.mText変更済 = False

        Me.SaveDialog.InitialDirectory = Me.mDir
        Me.SaveDialog.FileName = Me.m_file

        If Me.SaveDialog.ShowDialog = Windows.Forms.DialogResult.Cancel Then

            Exit Sub

        End If

        Dim dF As String = Me.SaveDialog.FileName

        WriteFile(dF, Me.TextEditor.Text)

        Me.m_file = System.IO.Path.GetFileName(dF)

        ' Records the full saved path in shared state.
        SharedState3.SavedScriptPath = dF

    End Sub


    ''' <summary>
    ''' Returns the file name of the most recently written .bat file in the scripts folder, or
    ''' "バッチFile.bat" when the folder is empty.
    ''' </summary>
    Private Function Get最新作成File() As String

        Dim F1 As String()

        Dim lf As Date

        F1 = Directory.GetFiles(Me.mDir)

        If F1.Length > 0 Then

            Dim リターンfile As String = ""

            ' Baseline twenty years back, so any real write time is newer.
            lf = DateAdd(DateInterval.Year, -20, Now)

            For i As Integer = 0 To F1.Length - 1

                Dim S As String = F1(i)

                Dim 拡張子 As String = System.IO.Path.GetExtension(S)

                ' Extensionless files get a single space, which never equals ".bat".
                If 拡張子 = "" Then 拡張子 = " "

                If 拡張子.ToLower = ".bat" Then

                    Dim 最新作成 As Date = File.GetLastWriteTime(S)

                    ' A strict comparison, so among equal write times the file listed first wins.
                    If 最新作成 > lf Then

                        lf = 最新作成
                        リターンfile = S

                    End If

                End If

            Next

            リターンfile = System.IO.Path.GetFileName(リターンfile)

            Return リターンfile

        End If

        Return "バッチFile.bat"

    End Function


    ''' <summary>
    ''' The editor fills the client area above TopPanel, which spans the full width at the bottom,
    ''' with ResizeLabel in the lower-right corner.
    ''' </summary>
    Private Sub 大きさ変更中(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize

        Me.TextEditor.Width = Me.ClientSize.Width
        Me.TextEditor.Height = Me.ClientSize.Height - Me.TopPanel.Height

        Me.TopPanel.Width = Me.ClientSize.Width

        Me.MainTabControl.Width = Me.TopPanel.Width - Me.ResizeLabel.Width
        Me.ExeFullNameLabel.Width = Me.TopPanel.Width - Me.ResizeLabel.Width
        Me.FileFullNameLabel.Width = Me.TopPanel.Width - Me.ResizeLabel.Width

        Me.ExePanel.Left = Me.MainTabControl.Width - Me.ExePanel.Width
        Me.FilePanel.Left = Me.MainTabControl.Width - Me.FilePanel.Width

        Me.TopPanel.Top = Me.TextEditor.Height

        Me.ResizeLabel.Location = New System.Drawing.Point(Me.ClientSize.Width - Me.ResizeLabel.Width, Me.ClientSize.Height - Me.ResizeLabel.Height)

        Me.ResizeLabel.Refresh()

    End Sub


    Private Sub Labelのon(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ResizeLabel.MouseDown

        Dim xy As Point = System.Windows.Forms.Cursor.Position

        Me.m_X = xy.X
        Me.m_Y = xy.Y

        Me.m_size = Me.Size

    End Sub

    ''' <summary>
    ''' Resizes only while a button is held; the new size is the start size plus the cursor offset,
    ''' so a start at (500,400) with size 600x300 and a cursor at (520,390) gives 620x290.
    ''' </summary>
    Private Sub 位置移動(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ResizeLabel.MouseMove

        If e.Button = Windows.Forms.MouseButtons.None Then

            Exit Sub

        End If

        Dim xy As Point = System.Windows.Forms.Cursor.Position

        Dim x As Integer = xy.X - Me.m_X + Me.m_size.Width
        Dim y As Integer = xy.Y - Me.m_Y + Me.m_size.Height

        Me.Size = New System.Drawing.Size(x, y)

    End Sub


    ''' <summary>
    ''' Fills both combos from index 1, skipping element 0, so combo index n maps to array element
    ''' n+1 in the selection handlers.
    ''' </summary>
    Private Sub Set_コンボボックス()

        Me.ExeComboBox.Items.Clear()
        Me.FileComboBox.Items.Clear()

        For i As Integer = 1 To AppState.MenuItems.Length - 1

            Dim kumi1 As String = AppState.MenuItems(i).Path

            Me.ExeComboBox.Items.Add(kumi1)

        Next

        For i As Integer = 1 To AppState.AlternateMenuItems.Length - 1

            ' Path and Caption are joined with nothing between them to make each file entry.
            Dim kumi1 As String = AppState.AlternateMenuItems(i).Path & AppState.AlternateMenuItems(i).Caption

            Me.FileComboBox.Items.Add(kumi1)

        Next

    End Sub

    Private Sub ComboBoxExe_DropDown(ByVal sender As Object, ByVal e As EventArgs) Handles ExeComboBox.DropDown

        AppState.IsMinimized = True

    End Sub

    ''' <summary>
    ''' Closing the list clears the flags that MouseDown and DropDown set.
    ''' </summary>
    Private Sub ComboBoxExe_DropDownClosed(ByVal sender As Object, ByVal e As System.EventArgs) Handles ExeComboBox.DropDownClosed

        AppState.IsMinimized = False
        AppState.MainFormInstance.bbq = False

    End Sub

    Private Sub ComboBoxExe_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ExeComboBox.MouseDown

        AppState.MainFormInstance.bbq = True
        AppState.IsMinimized = True

    End Sub

    ''' <summary>
    ''' Shows the chosen program as a short name and as its full Title path, then applies the slash
    ''' and quote options.
    ''' </summary>
    Private Sub ComboBoxExe_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ExeComboBox.SelectedIndexChanged

        Dim dFullname As String

        Dim dd As Integer = Me.ExeComboBox.SelectedIndex
        Dim dename As String = AppState.MenuItems(dd + 1).Path & ".exe"
        Dim デクレクリー名 As String = AppState.MenuItems(dd + 1).Title
        ' Takes the name of the folder that contains Title: for "C:\App\EXE色々\tool.exe" it yields
        ' "EXE色々".
        dFullname = System.IO.Path.GetDirectoryName(デクレクリー名)
        dFullname = System.IO.Path.GetFileName(dFullname)

        AppState.MainFormInstance.bbq = False
        AppState.IsMinimized = False


        If dFullname = "EXE色々" Then

            Dim dcds As String = Application.StartupPath & "\EXE色々\" & dename
            ' The relative ".\EXE色々\" form is used only when the program really exists under the
            ' startup folder.
            If File.Exists(dcds) = True Then

                ' デフォルトであればファイル名なし
                dename = ".\EXE色々\" & dename

            End If

        End If


        ' Converts backslashes to slashes right away when the slash option is on;
        ' ComboCheckChanged applies the same options again.
        If Me.SlashRadio.Checked = True Then

            Me.Convert_EXE_backslash(dename)

            Me.Convert_EXE_backslash(デクレクリー名)

        End If

        Me.ExeNameLabel.Text = dename

        Me.ExeFullNameLabel.Text = デクレクリー名

        Call Me.ComboCheckChanged()

    End Sub

    Private Sub ComboBoxFile_MouseDown(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles FileComboBox.MouseDown

        AppState.MainFormInstance.bbq = True
        AppState.IsMinimized = True

    End Sub

    ''' <summary>
    ''' Same flow as the program list, but the short name is Path plus Caption and two folders,
    ''' 使用Files and 説明書, get relative paths.
    ''' </summary>
    Private Sub ComboBoxFile_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles FileComboBox.SelectedIndexChanged

        Dim dFullname As String

        Dim dd As Integer = Me.FileComboBox.SelectedIndex
        Dim dename As String = AppState.AlternateMenuItems(dd + 1).Path & AppState.AlternateMenuItems(dd + 1).Caption
        Dim name1 As String = AppState.AlternateMenuItems(dd + 1).Title
        dFullname = System.IO.Path.GetDirectoryName(name1)
        dFullname = System.IO.Path.GetFileName(dFullname)

        AppState.MainFormInstance.bbq = False
        AppState.IsMinimized = False


        If dFullname = "使用Files" Then

            Dim dcds As String = Application.StartupPath & "\使用Files\" & dename
            If File.Exists(dcds) Then
                ' デフォルトであればファイル名なし
                dename = ".\使用Files\" & dename
            End If

        End If

        If dFullname = "説明書" Then

            Dim dcds As String = Application.StartupPath & "\説明書\" & dename
            If File.Exists(dcds) Then
                ' デフォルトであればファイル名なし
                dename = ".\説明書\" & dename
            End If

        End If

        Me.FileNameLabel.Text = dename

        Me.FileFullNameLabel.Text = name1

        Call Me.ComboCheckChanged()

    End Sub

    ''' <summary>
    ''' Each of the four labels inserts its current text, including any conversion and quotes, into
    ''' the editor.
    ''' </summary>
    Private Sub LabelEXENameのみ_Click(sender As Object, e As System.EventArgs) Handles ExeNameLabel.Click

        Dim d必 As String = Me.ExeNameLabel.Text

        Me.mouseUP_挿入(d必)

    End Sub

    Private Sub LabelEXEFullName_Click(sender As Object, e As System.EventArgs) Handles ExeFullNameLabel.Click

        Dim d必 As String = Me.ExeFullNameLabel.Text

        Me.mouseUP_挿入(d必)

    End Sub

    Private Sub LabelFileNameのみ_Click(sender As Object, e As System.EventArgs) Handles FileNameLabel.Click

        Dim d必 As String = Me.FileNameLabel.Text

        Me.mouseUP_挿入(d必)

    End Sub

    Private Sub LabelFileFullName_Click(sender As Object, e As System.EventArgs) Handles FileFullNameLabel.Click

        Dim d必 As String = Me.FileFullNameLabel.Text

        Me.mouseUP_挿入(d必)

    End Sub

    ''' <summary>
    ''' Inserts the text at the caret, replacing any selection, after a Yes/No confirmation.
    ''' </summary>
    Private Sub mouseUP_挿入(d必 As Object)

        Dim leng As Integer
        ' The selection is saved before the message box and restored afterwards, so the insertion
        ' lands where the user left the caret.
        Dim start As Integer = Me.TextEditor.SelectionStart
        leng = Me.TextEditor.SelectionLength

        If AppState.ShowMessage("この位置に「" & d必 & "」" & "を挿入しますか", MsgBoxStyle.YesNo) = MsgBoxResult.No Then Exit Sub

        Me.TextEditor.SelectionStart = start
        Me.TextEditor.SelectionLength = leng

        Me.TextEditor.Paste(d必)

        ' Leaves the inserted text selected: inserting "abc" at 10 selects characters 10 to 12.
        Me.TextEditor.SelectionStart = start
        Me.TextEditor.SelectionLength = Len(d必)

        Me.TextEditor.Refresh()

    End Sub

    Private Sub Button1_Click(sender As Object, e As System.EventArgs) Handles ClearButton.Click

        Me.TextEditor.Text = ""

    End Sub

    ''' <summary>
    ''' Picks the first free name in the sequence バッチFile.bat, バッチFile2.bat, バッチFile3.bat, checked
    ''' against the scripts folder.
    ''' </summary>
    Private Sub Button新規bat_Click(sender As Object, e As System.EventArgs) Handles NewBatButton.Click

        Dim file_B_Name As String
        Dim cnt As Integer

        file_B_Name = "バッチFile.bat"

        cnt = 1

        While File.Exists(Me.mDir & "\" & file_B_Name) = True

            cnt = cnt + 1
            file_B_Name = "バッチFile" & cnt.ToString & ".bat"

        End While

        Me.m_file = System.IO.Path.GetFileName(file_B_Name)

        ' Cleared editor and new caption only when started from the button; a save keeps the
        ' current text.
        If Me.mText変更済 = False Then

            Me.TextEditor.Text = ""
            Me.Text = Me.m_file

        End If

        Me.m拡張子 = System.IO.Path.GetExtension(file_B_Name)

        Me.Get拡張子()

    End Sub

    ''' <summary>
    ''' Same naming as the batch handler with VbScriptFile.vbs, VbScriptFile2.vbs and so on.
    ''' </summary>
    Private Sub Button新規vbs_Click(sender As Object, e As System.EventArgs) Handles NewVbsButton.Click

        Dim file_B_Name As String
        Dim cnt As Integer

        file_B_Name = "VbScriptFile.vbs"

        cnt = 1

        While File.Exists(Me.mDir & "\" & file_B_Name) = True

            cnt = cnt + 1
            file_B_Name = "VbScriptFile" & cnt.ToString & ".vbs"

        End While

        Me.m_file = System.IO.Path.GetFileName(file_B_Name)

        If Me.mText変更済 = False Then

            Me.TextEditor.Text = ""
            Me.Text = Me.m_file

        End If

        Me.m拡張子 = System.IO.Path.GetExtension(file_B_Name)

        Me.Get拡張子()

    End Sub


    ''' <summary>
    ''' Same naming as the batch handler with jScriptFile.js, jScriptFile2.js and so on.
    ''' </summary>
    Private Sub Button新規js_Click(sender As Object, e As System.EventArgs) Handles NewJsButton.Click

        Dim file_B_Name As String
        Dim cnt As Integer

        file_B_Name = "jScriptFile.js"

        cnt = 1

        While File.Exists(Me.mDir & "\" & file_B_Name) = True

            cnt = cnt + 1
            file_B_Name = "jScriptFile" & cnt.ToString & ".js"

        End While

        Me.m_file = System.IO.Path.GetFileName(file_B_Name)

        If Me.mText変更済 = False Then

            Me.TextEditor.Text = ""
            Me.Text = Me.m_file

        End If

        Me.m拡張子 = System.IO.Path.GetExtension(file_B_Name)

        Me.Get拡張子()

    End Sub

    ''' <summary>
    ''' Reads and writes with the system's default ANSI code page, so drafts and scripts round-trip
    ''' in the same encoding that batch files expect.
    ''' </summary>
    Private Function ReadFile(ByVal strFile As String) As String

        Dim strData As String = System.IO.File.ReadAllText(strFile, System.Text.Encoding.Default)

        Return strData

    End Function

    Private Sub WriteFile(ByVal dfile As String, ByVal strData As String)

        System.IO.File.WriteAllText(dfile, strData, System.Text.Encoding.Default)

    End Sub

    ''' <summary>
    ''' Both backslash radio buttons share this handler; the static flag stops the recursion caused
    ''' by setting Checked on the partner, which raises this event again.
    ''' </summary>
    Private Sub RadioButtonEnn_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles EnnRadio.CheckedChanged, EnnRadio2.CheckedChanged

        ' Does nothing while both buttons are disabled.
        If Me.EnnRadio.Enabled = False And Me.EnnRadio2.Enabled = False Then Exit Sub

        Static m_Renn As Boolean = False

        If m_Renn = True Then Exit Sub

        m_Renn = True

        Me.EnnRadio.Checked = True
        Me.EnnRadio2.Checked = True

        Call Me.ComboCheckChanged()

        m_Renn = False

    End Sub

    ''' <summary>
    ''' Same pairing and guard as the backslash handler, for the slash option.
    ''' </summary>
    Private Sub RadioButtonSlash_CheckedChanged(sender As Object, e As System.EventArgs) Handles SlashRadio.CheckedChanged, SlashRadio2.CheckedChanged

        If Me.SlashRadio.Enabled = False And Me.SlashRadio2.Enabled = False Then Exit Sub

        Static m_Slash As Boolean = False

        If m_Slash = True Then Exit Sub

        m_Slash = True
        Me.SlashRadio.Checked = True
        Me.SlashRadio2.Checked = True

        Call Me.ComboCheckChanged()

        m_Slash = False

    End Sub

    ''' <summary>
    ''' Replaces, in place, each "\" with "/", so "C:\a\b.exe" becomes "C:/a/b.exe"; passing a
    ''' label's Text ByRef writes the result back to the label.
    ''' </summary>
    Private Sub Convert_EXE_backslash(ByRef exe As String)

        Dim replc As String

        Dim カウント As Integer
        Dim mojiColl As Integer

        If exe = "" Then Exit Sub

        mojiColl = Len(exe)

        For カウント = 1 To mojiColl

            replc = Mid(exe, カウント, 1)

            If replc = Me.m_BackSlash Then

                Mid(exe, カウント, 1) = Me.m_Enn

            End If

        Next

    End Sub

    ''' <summary>
    ''' The reverse of Convert_EXE_backslash: each "/" becomes "\", so "C:/a/b.exe" becomes
    ''' "C:\a\b.exe".
    ''' </summary>
    Private Sub Convert_EXE_Slash(ByRef exe As String)

        Dim replc As String

        Dim カウント As Integer
        Dim mojiColl As Integer

        If exe = "" Then Exit Sub

        mojiColl = Len(exe)

        For カウント = 1 To mojiColl

            replc = Mid(exe, カウント, 1)

            If replc = Me.m_Enn Then

                Mid(exe, カウント, 1) = Me.m_BackSlash

            End If

        Next

    End Sub

    ''' <summary>
    ''' Keeps the two quote check boxes equal; mCheck stops the partner's handler from running
    ''' ComboCheckChanged a second time.
    ''' </summary>
    Private Sub CheckBoxWQで挟む_CheckedChanged(sender As Object, e As System.EventArgs) Handles QuoteCheck.CheckedChanged

        If mCheck Then Exit Sub

        mCheck = True

        Me.QuoteCheck2.Checked = Me.QuoteCheck.Checked

        Call Me.ComboCheckChanged()

        mCheck = False

    End Sub

    Private Sub CheckBoxWQで挟む2_CheckedChanged(sender As Object, e As System.EventArgs) Handles QuoteCheck2.CheckedChanged

        If mCheck Then Exit Sub
        mCheck = True

        Me.QuoteCheck.Checked = Me.QuoteCheck2.Checked

        Call Me.ComboCheckChanged()

        mCheck = False

    End Sub

    ''' <summary>
    ''' Re-applies the options to the four labels: separators first, then quoting, so the quotes end
    ''' up around the converted text.
    ''' </summary>
    Private Sub ComboCheckChanged()

        ' The first radio button of each pair drives the program labels, the second one the file
        ' labels.
        If Me.SlashRadio.Checked = True Then

            Me.Convert_EXE_backslash(Me.ExeFullNameLabel.Text)
            Me.Convert_EXE_backslash(Me.ExeNameLabel.Text)

        End If

        If Me.SlashRadio2.Checked = True Then

            Me.Convert_EXE_backslash(Me.FileFullNameLabel.Text)
            Me.Convert_EXE_backslash(Me.FileNameLabel.Text)

        End If

        If Me.EnnRadio.Checked = True Then

            Me.Convert_EXE_Slash(Me.ExeFullNameLabel.Text)
            Me.Convert_EXE_Slash(Me.ExeNameLabel.Text)

        End If

        If Me.EnnRadio2.Checked = True Then

            Me.Convert_EXE_Slash(Me.FileFullNameLabel.Text)
            Me.Convert_EXE_Slash(Me.FileNameLabel.Text)

        End If

        Dim dddf As String = Me.ExeNameLabel.Text

        If Me.QuoteCheck.Checked = True Then

            Call WQで挟む(Me.ExeNameLabel.Text, True)
            Call WQで挟む(Me.ExeFullNameLabel.Text, True)
            Call WQで挟む(Me.FileNameLabel.Text, True)
            Call WQで挟む(Me.FileFullNameLabel.Text, True)

        Else

            Call WQで挟む(Me.ExeNameLabel.Text, False)
            Call WQで挟む(Me.ExeFullNameLabel.Text, False)
            Call WQで挟む(Me.FileNameLabel.Text, False)
            Call WQで挟む(Me.FileFullNameLabel.Text, False)

        End If

    End Sub


    ''' <summary>
    ''' With choice True adds a double quote at each end that lacks one, so abc becomes "abc"; with
    ''' False it removes one leading and one trailing quote, so "abc" becomes abc.
    ''' </summary>
    Private Sub WQで挟む(ByRef wWQ挟 As String, choice As Boolean)

        ' An empty label is left as it is.
        If wWQ挟 = "" Then Exit Sub

        Dim WQ文字 As String = """"

        If choice Then

            If Mid(wWQ挟, 1, 1) <> WQ文字 Then

                wWQ挟 = WQ文字 & wWQ挟

            End If

            If Mid(wWQ挟, Len(wWQ挟), 1) <> WQ文字 Then

                wWQ挟 = wWQ挟 & WQ文字

            End If

            Exit Sub

        End If

        If Mid(wWQ挟, 1, 1) = WQ文字 Then

            wWQ挟 = Mid(wWQ挟, 2, Len(wWQ挟) - 1)

        End If

        If Mid(wWQ挟, Len(wWQ挟), 1) = WQ文字 Then

            wWQ挟 = Mid(wWQ挟, 1, Len(wWQ挟) - 1)

        End If

    End Sub

    ''' <summary>
    ''' Uses the icon associated with the first file in the scripts folder that has the current
    ''' extension, and falls back to this program's own icon when none is found.
    ''' </summary>
    Private Sub Get拡張子()

        Dim F1 As String()

        Dim 拡張子 As String

        Dim iconErr As Integer

        F1 = Directory.GetFiles(Me.mDir)

        Dim file_app_path As String = Application.ExecutablePath

        For i As Integer = 0 To F1.Length - 1

            拡張子 = System.IO.Path.GetExtension(F1(i))

            If 拡張子 <> "" Then

                If 拡張子.ToLower = Me.m拡張子 Then

                    file_app_path = F1(i)

                    ' Setting the loop variable past the end stops the search at the first match.
                    i = 100000

                End If

            End If

        Next

        ' Any failure while extracting the icon is ignored, and the form keeps its previous icon.
        Try

            Me.Icon = System.Drawing.Icon.ExtractAssociatedIcon(file_app_path)

        Catch ex As Exception

            iconErr = 0

        End Try

    End Sub

    ''' <summary>
    ''' Shows the manual text in the shared explanation window, sized to this form; it does nothing
    ''' when the manual file is missing.
    ''' </summary>
    Private Sub Button説明書_Click(sender As Object, e As System.EventArgs) Handles ManualButton.Click

        Dim s As String = Application.StartupPath & "\説明書\※スクリプト作成画面_説明書.txt"

        If System.IO.File.Exists(s) = False Then Exit Sub

        With Me.m_txt

            AppState.MainFormInstance.bbi = True

            ' The font size scales with the product of the two MainFormInstance factors, first 9
            ' points for sizing and then 12 points after Show.
            .DescriptionBox.Font = New System.Drawing.Font(AppState.MainFormInstance.fib.Font.Name, 9 * AppState.MainFormInstance.azl * AppState.MainFormInstance.azt)

            .DescriptionBox.Text = System.IO.File.ReadAllText(s, System.Text.Encoding.Default)
            .Text = System.IO.Path.GetFileNameWithoutExtension(s)

            Me.Refresh()

            Dim wx As Integer = Me.MainTabControl.Left * 2
            Dim wh As Integer = Me.MainTabControl.Top * 2 + Me.Height

            .Size = New Size(Me.MainTabControl.Width + wx, wh)

            .Location = Me.Location
            ' The text box fills the explanation window above its SizeToggleButton.
            .DescriptionBox.Size = New Size(.ClientSize.Width, .ClientSize.Height - .SizeToggleButton.Height)

            .Show()
            .DescriptionBox.Font = New System.Drawing.Font(AppState.MainFormInstance.fib.Font.Name, 12 * (AppState.MainFormInstance.azl * AppState.MainFormInstance.azt))

            .DescriptionBox.WordWrap = True

            ' Word wrap is switched on both on the text box and on the window's check box, so the
            ' two agree.
            .WordWrapCheckBox.Checked = True

        End With

    End Sub

End Class

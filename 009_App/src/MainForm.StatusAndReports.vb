' Loads the saved link state of backed-up files into the shared AppState items and writes a UTF-16
' to-do report naming the programs or files still unlinked on this PC. It also detects this PC's
' Windows name, user and Program Files folders. LoadLinkStatus sets Description, IsSelected and
' IsPinned on BackupFileItems, and SaveFileReport2 later reads those same fields to decide what is
' unlinked. The button handlers set the _dataKept and _isRecordMerged flags before calling
' ClearMovedData, and the save button runs its write, backup and restore steps in a fixed order.
Imports System.IO

Partial Public Class MainForm
    Inherits Form

    ''' <summary>
    ''' Reads the unresolved-file list from the record folder and applies each record to the
    ''' BackupFileItems entry with the same FileName, then shows the totals on MissingFilesButton.
    ''' </summary>
    Sub LoadLinkStatus()

        ' The counters are reset first so that calling this again recounts from zero instead of
        ' adding to earlier totals.
        AppState.FilesResolved = 0 : AppState.FilesUnresolved = 0 : AppState.AllFilesResolved = False
        If Directory.Exists(AppState.RecordFolder) = False Then
            Directory.CreateDirectory(AppState.RecordFolder)
        End If

        Dim listPath$ = AppState.RecordFolder + "\" + AppState.UnresolvedFileList
        If File.Exists(listPath) = False Then
            Exit Sub
        End If

        ' The list is read as UTF-16 (Encoding.Unicode), the same encoding this class uses when it
        ' writes its report.
        Dim reader As StreamReader = My.Computer.FileSystem.OpenTextFileReader(listPath, System.Text.Encoding.Unicode)
        ' The first two lines of the list are a header and are skipped.
        Dim line$ = reader.ReadLine : line = reader.ReadLine
        Dim lastIndex% = -1
        Dim work$ = ""
        ' Each pass reads four lines: a separator, the file name, the target path and the status.
        ' A separator of "end" in any letter case ends the loop by pushing i past its limit.
        For i = 0 To 100000
            line = reader.ReadLine
            If line.ToLower = "end" Then
                i = 10000000
            Else

                Dim fileName$ = reader.ReadLine
                Dim targetPath$ = reader.ReadLine
                Dim status$ = reader.ReadLine
                If targetPath = "" Then
                    ' An empty target path becomes the file name plus ".XXX", so "a.doc" gives
                    ' "a.doc.XXX". Modified and Note are then updated only if that path exists.
                    targetPath = fileName + ".XXX"
                End If
                Dim itemIndex% = -1
                If fileName = "" = False Then
                    ' Linear search that keeps the first item whose FileName matches exactly,
                    ' including letter case. Setting k to 100000 ends the search, and empty names
                    ' on either side never match.
                    For k = 0 To AppState.BackupFileItems.Length - 1
                        Dim itemName$ = AppState.BackupFileItems(k).FileName
                        If itemName = "" = False Then
                            If fileName = itemName Then
                                itemIndex = k : k = 100000
                            End If
                        End If
                    Next
                End If
                ' Records whose name matches no item are read and then skipped, so the next record
                ' still starts on the correct line.
                If itemIndex = -1 = False Then
                    ' FilesUnresolved counts unresolved records, and FilesResolved counts resolved plus
                    ' reserved ones. Any other status changes no flags or counters, but Modified
                    ' and Note are still refreshed.
                    If status = "未解決" Then
                        ' An unresolved record clears both flags. A resolved record sets only
                        ' IsSelected and a reserved one only IsPinned, leaving the other flag as
                        ' it was.
                        AppState.BackupFileItems(itemIndex).IsSelected = False : AppState.BackupFileItems(itemIndex).IsPinned = False : AppState.BackupFileItems(itemIndex).Description = targetPath
                        AppState.FilesUnresolved += 1
                    ElseIf status = "解決" Then
                        AppState.BackupFileItems(itemIndex).Description = targetPath : AppState.BackupFileItems(itemIndex).IsSelected = True
                        AppState.FilesResolved += 1
                    ElseIf status = "予約" Then
                        AppState.BackupFileItems(itemIndex).Description = targetPath : AppState.BackupFileItems(itemIndex).IsPinned = True
                        AppState.FilesResolved += 1
                    End If

                    File.Exists(targetPath)
                    ' Modified takes the last write time of whichever exists at the target path,
                    ' file or folder, and Note comes from ClassifyPath on that path.
                    Dim isFolder As Boolean = Directory.Exists(targetPath)
                    Dim isFile As Boolean = File.Exists(targetPath)
                    If isFile = True Then
                        Dim fileTime As DateTime = System.IO.File.GetLastWriteTime(targetPath)
                        AppState.BackupFileItems(itemIndex).Modified = fileTime
                        Dim fileKind$ = ""
                        Dim fileNote$ = ClassifyPath(targetPath, fileKind)
                        AppState.BackupFileItems(itemIndex).Note = fileNote
                    End If
                    If isFolder = True Then
                        Dim folderTime As DateTime = System.IO.Directory.GetLastWriteTime(targetPath)
                        AppState.BackupFileItems(itemIndex).Modified = folderTime
                        Dim folderKind$ = ""
                        Dim folderNote$ = ClassifyPath(targetPath, folderKind)
                        AppState.BackupFileItems(itemIndex).Note = folderNote
                    End If
                End If

            End If

        Next
        reader.Close()

        ' AllFilesResolved becomes true only when no record is unresolved. If the list file is missing,
        ' the method exits earlier with the counters at 0 and the button text unchanged.
        If AppState.FilesUnresolved = 0 Then
            AppState.AllFilesResolved = True
            ' For example, with no unresolved records and 3 resolved ones, the second line of the
            ' button reads "全 3個 解決".
            MissingFilesButton.Text = "無いファイル一覧" & vbCrLf & "全 " & AppState.FilesResolved & "個 解決"
        Else
            ' For example, 2 unresolved and 5 resolved records give "未解決 2  解決 5".
            MissingFilesButton.Text = "無いファイル一覧" & vbCrLf & "未解決 " & AppState.FilesUnresolved & "  解決 " & AppState.FilesResolved
        End If
    End Sub

    ''' <summary>
    ''' Writes the to-do report for BackupProgramItems. If every named program is selected or
    ''' pinned, it shows a short message box. Otherwise it opens WarningForm listing the unlinked
    ''' ones.
    ''' </summary>
    Sub SaveExeReport2()
        If Directory.Exists(AppState.RecordFolder) = False Then
            Directory.CreateDirectory(AppState.RecordFolder)
        End If

        ' Entries with an empty FileName are not counted when deciding whether everything is
        ' linked.
        Dim allLinked As Boolean = True
        For i = 0 To AppState.BackupProgramItems.Length - 1
            With AppState.BackupProgramItems(i)
                Dim name$ = .FileName
                If name = "" = False Then
                    Dim isSelected As Boolean = .IsSelected
                    Dim isPinned As Boolean = .IsPinned
                    If isSelected = False And isPinned = False Then
                        allLinked = False
                    End If
                End If
            End With
        Next

        Dim reportPath$ = AppState.RecordFolder + "\" + AppState.TodoTextName
        ' The second argument False overwrites any earlier report rather than appending to it.
        Dim writer As StreamWriter = My.Computer.FileSystem.OpenTextFileWriter(reportPath, False, System.Text.Encoding.Unicode)

        Dim message$ = "以下のEXEファイルの繋がり設定ができませんでした" & vbCrLf & "コピー前のパソコンの中にあるEXEファイルのあるダウンロードフォルダをコピーするか" & vbCrLf & "EXEファイルをインストールしたインストーラをこのパソコンにインストールするかして" & vbCrLf & "このパソコンにEXEファイルが存在する状態にしてから再びEXEファイルの設定をして下さい"
        ' On success the report holds only the completion message and a line containing a single
        ' space.
        If allLinked = True Then
            message = "EXEファイルの繋がり設定は完了しました"
            writer.WriteLine(message) : writer.WriteLine(" ")
            writer.Close()
            MsgBox(message)

        Else

            writer.WriteLine(message) : writer.WriteLine(" ")
            ' SourcePc is shown as the original PC and ThisPc as this PC.
            Dim header$ = " 元のパソコン (" + AppState.SourcePc.WindowsName + " , ユーザー名: " + AppState.SourcePc.UserName + ") にあって" & vbCrLf & "このパソコン (" + AppState.ThisPc.WindowsName + " , ユーザー名: " + AppState.ThisPc.UserName + ")にないEXEファイル　:"
            writer.WriteLine(header) : writer.WriteLine(" ")
            ' Lists each entry that is neither selected nor pinned, each name preceded by a line
            ' holding one space.
            For i = 0 To AppState.BackupProgramItems.Length - 1
                With AppState.BackupProgramItems(i)
                    Dim selected As Boolean = .IsSelected
                    Dim pinned As Boolean = .IsPinned
                    If selected = False And pinned = False Then
                        Dim fileName$ = .FileName
                        writer.WriteLine(" ") : writer.WriteLine(fileName)
                    End If
                End With
            Next
            writer.Close()
            Dim form As New WarningForm
            ' The writer is closed first so that the text read back from disk is complete when the
            ' dialog shows it.
            form.MessageTextBox.Text = File.ReadAllText(reportPath)
            form.MessageLabel.Text = ""
            form.ShowDialog()
            form.Close()


        End If
    End Sub

    ''' <summary>
    ''' Does the same as SaveExeReport2 for BackupFileItems and writes to the same report file,
    ''' replacing whatever that method wrote.
    ''' </summary>
    Sub SaveFileReport2()
        If Directory.Exists(AppState.RecordFolder) = False Then
            Directory.CreateDirectory(AppState.RecordFolder)
        End If

        Dim allLinked As Boolean = True
        For i = 0 To AppState.BackupFileItems.Length - 1
            With AppState.BackupFileItems(i)
                ' Whether an entry counts is decided by Description, which LoadLinkStatus fills
                ' with the target path of each matched record. The list further down prints
                ' FileName instead.
                Dim name$ = .Description
                If name = "" = False Then
                    Dim isSelected As Boolean = .IsSelected
                    Dim isPinned As Boolean = .IsPinned
                    If isSelected = False And isPinned = False Then
                        allLinked = False
                    End If
                End If
            End With
        Next

        Dim reportPath$ = AppState.RecordFolder + "\" + AppState.TodoTextName
        Dim writer As StreamWriter = My.Computer.FileSystem.OpenTextFileWriter(reportPath, False, System.Text.Encoding.Unicode)
        Dim message$ = "以下のファイルの繋がり設定ができませんでした" & vbCrLf & "コピー前のパソコンの中にあるファイルをコピーするか" & vbCrLf & "このパソコンに該当ファイルが存在する状態にしてから再びファイルの設定をして下さい"
        If allLinked = True Then
            message = "該当ファイルの繋がり設定は完了しました"
            writer.WriteLine(message) : writer.WriteLine(" ")
            writer.Close()
            MsgBox(message)

        Else


            writer.WriteLine(message) : writer.WriteLine(" ")
            Dim header$ = " 元のパソコン (" + AppState.SourcePc.WindowsName + " , ユーザー名: " + AppState.SourcePc.UserName + ") にあって" & vbCrLf & "このパソコン (" + AppState.ThisPc.WindowsName + " , ユーザー名: " + AppState.ThisPc.UserName + ")にないファイル　:"
            writer.WriteLine(header) : writer.WriteLine(" ")
            For i = 0 To AppState.BackupFileItems.Length - 1
                With AppState.BackupFileItems(i)
                    Dim selected As Boolean = .IsSelected
                    Dim pinned As Boolean = .IsPinned
                    If selected = False And pinned = False Then
                        Dim fileName$ = .FileName
                        writer.WriteLine(" ") : writer.WriteLine(fileName)
                    End If
                End With
            Next
            writer.Close()

            Dim form As New WarningForm
            form.MessageLabel.Text = ""
            form.MessageTextBox.Text = File.ReadAllText(reportPath)
            form.ShowDialog()
            form.Close()


        End If
    End Sub


    ''' <summary>
    ''' Works out a Windows name from OSFullName, stores it with the computer name, user name and
    ''' Program Files folders in AppState.ThisPc, and returns that name.
    ''' </summary>
    Public Function DetectWindowsVersion$()


        Dim major%
        Dim osVersion$, result$, edition$
        osVersion = My.Computer.Info.OSVersion
        ' Takes single characters of OSVersion, so "6.1.7601" gives major 6 and minor 1.
        major = CInt(Mid(osVersion, 1, 1))
        Dim minor% = CInt(Mid(osVersion, 3, 1))
        result = "不明"
        If major = 5 Then result = "XP"
        If major = 6 And minor = 0 Then result = "Vista"
        If major = 6 And minor = 1 Then result = "Windows7"
        If major = 6 And minor = 2 Then
            result = "Windows8"
            If My.Computer.Info.OSFullName = "" Then

            End If
        End If

        edition = ""
        Dim fullName$ = My.Computer.Info.OSFullName
        ' The result is reset here, so the value returned depends only on parsing OSFullName below
        ' and stays "不明" unless an edition is found.
        result = "不明"
        Dim startPos% = -1
        Dim endPos% = -1
        ' Looks for "Windows" and leaves startPos on its final "s". In "Microsoft Windows 10 Pro",
        ' "W" is at 11, so startPos becomes 17.
        For i = 1 To Len(fullName) - 6
            Dim ch$ = Mid(fullName, i, 1)
            If ch = "W" Then
                ch = Mid(fullName, i, 7)
                If ch = "Windows" Then
                    startPos = i + 6
                    i = 10000
                End If
            End If
        Next
        If startPos = -1 = False Then
            Dim foundStart As Boolean = False
            ' The edition starts after the first space past "Windows", or directly after the "s"
            ' if no space follows it. It ends just before the next space. For "Microsoft Windows
            ' 10 Pro" this gives start 19 and end 20, which is "10".
            For i = startPos To Len(fullName)
                Dim current$ = Mid(fullName, i, 1)
                If foundStart = False Then
                    If current = " " Then
                        foundStart = True : startPos = i + 1
                    Else
                        Dim prev$ = Mid(fullName, i - 1, 1)
                        If prev = "s" Then
                            foundStart = True : startPos = i + 1 - 1
                        End If
                    End If
                Else
                    If endPos = -1 Then
                        If current = " " Then
                            endPos = i - 1 : i = 10000
                        End If
                    End If
                End If
            Next

            ' When nothing follows the edition, as in "Microsoft Windows 7", no closing space is
            ' found, endPos stays -1 and the result stays "不明".
            If startPos = -1 = False And endPos = -1 = False Then
                ' Two spaces are appended, so the length tests count the edition text plus two.
                ' "Vista" gives 7 and "XP" gives 4.
                edition = Mid(fullName, startPos, endPos - startPos + 1) + "  "
                Dim firstChar$ = Mid(fullName, startPos, 1)
                ' Editions of at least three characters that start with "8" or "1" skip this
                ' branch. So "8.1" and "10" go to the branch below, while "Vista" and "2000" are
                ' matched here.
                If Len(edition) >= 5 And firstChar = "8" = False And firstChar = "1" = False Then
                    If Mid(edition, 1, 5).ToLower = "vista" Then
                        edition = "Vista"
                    ElseIf Mid(edition, 1, 2).ToLower = "98" Then
                        edition = "Windows98"
                    ElseIf Mid(edition, 1, 2).ToLower = "95" Then
                        edition = "Windows95"
                    ElseIf Mid(edition, 1, 4).ToLower = "2000" Then
                        edition = "Windows2000"
                    ElseIf Mid(edition, 1, 2).ToLower = "me" Then
                        edition = "WindowsMe"
                    Else
                        edition = "不明"
                    End If
                ElseIf Len(edition) >= 3 Then
                    If Mid(edition, 1, 2).ToLower = "xp" Then
                        edition = "XP"
                    ElseIf Mid(edition, 1, 2).ToLower = "10" Then
                        edition = "Windows10"
                    ElseIf Mid(edition, 1, 3).ToLower = "8.1" Then
                        edition = "Windows8.1"
                    ElseIf Mid(edition, 1, 1).ToLower = "8" Then
                        edition = "Windows8.0"
                    ElseIf Mid(edition, 1, 1).ToLower = "7" Then
                        edition = "Windows7"
                    Else
                        edition = "不明"
                    End If
                End If
                result = edition
            End If

        End If


        ' Side effect: the report headers read ThisPc.WindowsName and UserName, so this must run
        ' before the reports are saved.
        AppState.ThisPc.WindowsName = result
        AppState.ThisPc.ComputerName = My.Computer.Name
        AppState.ThisPc.UserName = Environment.UserName

        ' When no "Program Files (x86)" folder exists next to Program Files, both stored folders
        ' get the same path, and that equality is what marks the PC as 32-bit.
        Dim programFiles$ = HostBridge.WindowsFolder(Environment.SpecialFolder.ProgramFiles)
        Dim programFilesX86$ = programFiles + " (x86)"
        If Directory.Exists(programFilesX86) = False Then
            programFilesX86 = programFiles : programFiles = programFiles
        End If
        AppState.ThisPc.ProgramFilesX86Folder = programFilesX86 : AppState.ThisPc.ProgramFilesFolder = programFiles
        If AppState.ThisPc.ProgramFilesFolder = AppState.ThisPc.ProgramFilesX86Folder Then
            AppState.ThisPc.Is32Bit = True
        Else
            AppState.ThisPc.Is32Bit = False
        End If

        Return result
    End Function

    ''' <summary>
    ''' Shows title, expected and actual on separate lines, but only when the two values differ.
    ''' </summary>
    Private Sub ShowComparisonMessage(ByVal title As Object, ByVal expected As Object, ByVal actual As Object)

        ' The operands are Object, so the comparison is late-bound and depends on the runtime
        ' types of the values passed in.
        If expected <> actual Then
            MsgBox(title & vbCrLf & expected & vbCrLf & actual)
        End If
    End Sub
    Private Sub UsbSaveButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles UsbSaveButton.Click
        InitializeForm()

    End Sub
    ''' <summary>
    ''' Runs the save sequence: it writes the lists, the record and the Windows info, copies the
    ''' data file, runs the backup and restore steps, plays a sound, then moves the wizard to step
    ''' message 3.
    ''' </summary>
    Private Sub InitializeForm()

        ' _canRefresh stays False for the whole sequence and becomes True again only after the
        ' wizard state and step message are set.
        _canRefresh = False

        WriteExeFileList()
        WriteNormalFileList()
        WriteSwitchList()
        WriteRecordFile()
        WriteWindowsInfo()
        CopyDataFileWithHeader()

        BackupFiles()
        RestoreCopyFiles()
        RestoreMiscFiles()
        RestoreScriptFiles()
        PlayStepSound(0)

        RefreshWizardState()
        SetStepMessage(3)
        _canRefresh = True

    End Sub
    Private Sub DeleteAllWorkDataButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DeleteAllWorkDataButton.Click
        ' _isRecordMerged is set before ClearMovedData runs and is not reset here.
        _isRecordMerged = True
        ' _dataKept is true during ClearMovedData only when PcRole is 0, and it is cleared
        ' again afterwards.
        If AppState.PcRole = 0 Then _dataKept = True
        ClearMovedData()
        _dataKept = False
    End Sub


    Private Sub OnRefreshRequested2(ByVal sender As Object, ByVal e As System.EventArgs)

        ' Unlike the button handlers, this leaves _dataKept True after ClearMovedData returns.
        _dataKept = True
        ClearMovedData()


    End Sub

    Private Sub StartOverButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles StartOverButton.Click

        ' _dataKept is reset first, so it ends True only when PcRole is 0, and it stays at that
        ' value after ClearMovedData.
        _dataKept = False
        If AppState.PcRole = 0 Then _dataKept = True
        ClearMovedData()

    End Sub

    Private Sub DeleteWorkDataOnlyButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DeleteWorkDataOnlyButton.Click
        ' _dataKept is always true here, whatever PcRole is.
        _dataKept = True
        If AppState.PcRole = 0 Then _dataKept = True
        ClearMovedData()


    End Sub


End Class

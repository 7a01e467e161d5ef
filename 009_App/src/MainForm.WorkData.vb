' Manages the working folders of a data move between two computers: it loads the saved records at
' the start, runs the main copy step, copies file sets between AppState.DriveRecordFolder and the
' folders next to AppState.MainProgramPath, and tears everything down at the end. InitializeState
' and ConfirmCopyRun are the two load stages behind RecordLoadButton and UsbLoadButton. Each sets
' _canRefresh to False before its loader calls and back to True as its last step. The Restore
' methods copy from the program-side folders into the drive record folder and overwrite what is
' there. The Backup methods copy the other way and skip files that already exist. ClearMovedData
' deletes the drive record subfolders, the record info folder and, depending on _deleteRequested
' and _dataKept, the CopyFilesFolder contents, then ends the application.
Option Strict Off
Imports System.IO
Imports Microsoft.VisualBasic.FileIO
Imports System.Threading

Partial Public Class MainForm
    Inherits Form


    ''' <summary>
    ''' Returns early only when the user answers No to one of the first two questions. Every other
    ''' route reaches PlayStepSound, sets _isAborted and calls ExitApplication. The answers set or
    ''' read _dataKept, which later decides whether each pass skips the sub1 cleanup and the
    ''' CopyFilesFolder pruning.
    ''' </summary>
    Private Sub ClearMovedData()

        ' With _deleteRequested set, no question is asked. The StagingFolder delete and the
        ' three cleanup calls are skipped. Only the folder deletion loop below runs.
        If _deleteRequested = True Then
            '確認なしで消去の場合 fmであらかじめやってる
        Else
            If _dataKept = True Then
                ' When data was kept on an earlier run, this single confirmation is enough and the
                ' CopyFiles question is not asked again.
                If MsgBox("移動データを消去しますか", MsgBoxStyle.YesNo, Nothing) = MsgBoxResult.No Then
                    Exit Sub
                End If
            Else
                If MsgBox("移動データを消去して最初からやり直しますか", MsgBoxStyle.YesNo, Nothing) = MsgBoxResult.No Then
                    Exit Sub
                End If
                ' Answering No here sets _dataKept. That makes every later pass jump to next2, so
                ' files in CopyFilesFolder are left alone.
                If MsgBox("消去時にCopyFilesフォルダの中身も完全に消去しますか", MsgBoxStyle.YesNo, Nothing) = MsgBoxResult.No Then
                    _dataKept = True
                End If
            End If

            'コピーしたファイルの削除
            Try
                ' A failed recursive delete is absorbed after a one-second pause, and the three
                ' loader calls below still run.
                My.Computer.FileSystem.DeleteDirectory(AppState.StagingFolder, DeleteDirectoryOption.DeleteAllContents)
            Catch ex As Exception
                Thread.Sleep(1000)
            End Try

            'すべてコピーにおいて生成したファイルをパソコンから削除する
            LoadNormalList()
            'このソフトで生成したタスクを消去する
            LoadFileEntries()
            'このソフトが生成したファイルを削除する
            LoadLinkStatus()
        End If

        '「なんでもFile保存フォルダ」フォルダをデータが入っていてもいなくても削除
        'Filesフォルダ内を全削除してフォルダごと削除
        'CopyFilesフォルダ内を全削除してフォルダごと削除
        'Scriptフォルダ内を全削除してフォルダごと削除

        Dim cm As Integer
        ' The whole teardown runs twice. Anything the first pass could not remove, after the
        ' one-second pauses in the catch blocks, gets a second attempt.
        For cm = 1 To 2
            ' Only top-level files are deleted. Directory.Delete without the recursive flag throws
            ' if a subfolder remains, and the catch absorbs that, so the folder then stays.
            Dim sub1 As String = AppState.DriveRecordFolder & "\Files"
            If System.IO.Directory.Exists(sub1) = True Then
                Dim 名 As String() = System.IO.Directory.GetFiles(sub1)
                If 名.Length <> 0 Then
                    If 名.Length > 0 Then
                        Dim y As Integer
                        For y = 0 To 名.Length - 1
                            Dim 名1 As String = 名(y)
                            Try
                                File.Delete(名1)
                            Catch ex As Exception
                                ' On the first failure the read-only flag is cleared and the
                                ' delete is tried once more. A second failure is not caught here
                                ' and leaves ClearMovedData.
                                Dim f As New IO.FileInfo(名1)
                                f.IsReadOnly = False
                                File.Delete(名1)
                            End Try
                        Next
                    End If
                End If
                Try
                    IO.Directory.Delete(sub1)
                Catch ex As Exception
                    Thread.Sleep(1000)
                End Try
            End If

            ' The CopyFiles subfolder goes through the same delete-files, clear-read-only and
            ' remove-empty-folder sequence as Files.
            Dim sub2 As String = AppState.DriveRecordFolder & "\CopyFiles"
            If System.IO.Directory.Exists(sub2) = True Then
                Dim 名 As String() = System.IO.Directory.GetFiles(sub2)
                If 名.Length <> 0 Then
                    If 名.Length > 0 Then
                        Dim y As Integer
                        For y = 0 To 名.Length - 1
                            Dim 名1 As String = 名(y)
                            Try
                                File.Delete(名1)
                            Catch ex As Exception
                                Dim f As New IO.FileInfo(名1)
                                f.IsReadOnly = False
                                File.Delete(名1)
                            End Try
                        Next
                    End If
                End If
                Try
                    IO.Directory.Delete(sub2)
                Catch ex As Exception
                    Thread.Sleep(1000)
                End Try
            End If

            ' The same sequence is applied to the なんでもFile保存フォルダ subfolder.
            Dim sub3 As String = AppState.DriveRecordFolder & "\なんでもFile保存フォルダ"
            If System.IO.Directory.Exists(sub3) = True Then
                Dim 名 As String() = System.IO.Directory.GetFiles(sub3)
                If 名.Length <> 0 Then
                    If 名.Length > 0 Then
                        Dim y As Integer
                        For y = 0 To 名.Length - 1
                            Dim 名1 As String = 名(y)
                            Try
                                File.Delete(名1)
                            Catch ex As Exception
                                Dim f As New IO.FileInfo(名1)
                                f.IsReadOnly = False
                                File.Delete(名1)
                            End Try
                        Next
                    End If
                End If
                Try
                    IO.Directory.Delete(sub3)
                Catch ex As Exception
                    Thread.Sleep(1000)
                End Try
            End If

            ' The same sequence is applied to the ScriptFiles subfolder.
            Dim sub4 As String = AppState.DriveRecordFolder & "\ScriptFiles"
            If System.IO.Directory.Exists(sub4) = True Then
                Dim 名 As String() = System.IO.Directory.GetFiles(sub4)
                If 名.Length <> 0 Then
                    If 名.Length > 0 Then
                        Dim y As Integer
                        For y = 0 To 名.Length - 1
                            Dim 名1 As String = 名(y)
                            Try
                                File.Delete(名1)
                            Catch ex As Exception
                                Dim f As New IO.FileInfo(名1)
                                f.IsReadOnly = False
                                File.Delete(名1)
                            End Try
                        Next
                    End If
                End If
                Try
                    IO.Directory.Delete(sub4)
                Catch ex As Exception
                    Thread.Sleep(1000)
                End Try
            End If

            ' RecordInfoFolder files are deleted without the read-only retry, so a failing delete
            ' here throws straight out of the method.
            If System.IO.Directory.Exists(AppState.RecordInfoFolder) = True Then
                Dim 名 As String() = System.IO.Directory.GetFiles(AppState.RecordInfoFolder)
                If 名.Length <> 0 Then
                    If 名.Length > 0 Then
                        Dim y As Integer
                        For y = 0 To 名.Length - 1
                            Dim 名1 As String = 名(y)
                            File.Delete(名1)
                        Next
                    End If
                End If
                Try
                    IO.Directory.Delete(AppState.RecordInfoFolder)
                Catch ex As Exception
                    Thread.Sleep(1000)
                End Try
            End If

            ' The record folder can be removed only after its subfolders above are gone, because
            ' Directory.Delete on a folder that is not empty throws. The catch absorbs that.
            If System.IO.Directory.Exists(AppState.DriveRecordFolder) = True Then
                Dim 名 As String() = System.IO.Directory.GetFiles(AppState.DriveRecordFolder)
                If 名.Length <> 0 Then
                    If 名.Length > 0 Then
                        Dim y As Integer
                        For y = 0 To 名.Length - 1
                            Dim 名1 As String = 名(y)
                            File.Delete(名1)
                        Next
                    End If
                End If
                Try
                    IO.Directory.Delete(AppState.DriveRecordFolder)
                Catch ex As Exception
                    Thread.Sleep(1000)
                End Try

                ' The parent of the record folder is also tried. If it still holds anything,
                ' Directory.Delete throws and the catch leaves it in place.
                Dim d As String = Path.GetDirectoryName(AppState.DriveRecordFolder) 'フォルダのあるディレクトリを取得する
                If System.IO.Directory.Exists(d) = True Then
                    'フォルダ削除 但し必要なフォルダがはいっていた場合はフォルダは消せない
                    'かつCopyFilesが残っているから消せない
                    Try
                        IO.Directory.Delete(d)
                    Catch ex As Exception
                        Thread.Sleep(1000)
                    End Try
                End If

            End If

            ' An unattended delete always falls through to the cleanup below, even when _dataKept
            ' is True. Only a kept-data run that was not requested skips to next2.
            If _deleteRequested = True Then
            ElseIf _dataKept = True Then
                GoTo next2
            End If

            ' 移動データファイルのファイル削除
            If System.IO.Directory.Exists(sub1) = True Then
                Dim 名 As String() = System.IO.Directory.GetFiles(sub1)
                If 名.Length >= 1 Then
                    Dim y As Integer
                    For y = 0 To 名.Length - 1
                        Dim 名1 As String = 名(y)
                        Dim isend As Boolean = False
                        If 名1 = "" Then

                        Else
                            File.Delete(名1)
                        End If
                    Next
                End If

                'フォルダ削除
                Try
                    IO.Directory.Delete(sub1)
                Catch ex As Exception
                    Thread.Sleep(1000)
                End Try
            End If

            ' 移動しないデータファイルのファイル削除
            If _dataKept = True Then
            ElseIf System.IO.Directory.Exists(AppState.CopyFilesFolder) = True Then
                'ここにコードが来る場合は移動しないデータも消すということ

                Dim isend2 As Boolean = False
                ' A file survives if its full path, compared without case, equals a non-empty
                ' FileName in FileItems or a non-empty FileName or Description in BackupFileItems.
                ' Every other file is deleted. Example: the folder holds a.txt and b.txt and only
                ' a.txt's full path appears as a FileName. Then b.txt is deleted, isend2 becomes
                ' True, and the folder itself is kept.
                Dim 名 As String() = System.IO.Directory.GetFiles(AppState.CopyFilesFolder)
                If 名.Length <> 0 Then
                    If 名.Length > 0 Then
                        Dim y As Integer
                        For y = 0 To 名.Length - 1
                            Dim 名1 As String = 名(y)
                            Dim del As Boolean = False
                            If 名1 = "" Then

                            Else
                                For y3 As Integer = 0 To AppState.FileItems.Length - 1
                                    Dim t As String = AppState.FileItems(y3).FileName
                                    If t = "" Then
                                    Else
                                        If t.ToLower = 名1.ToLower Then
                                            del = True
                                            isend2 = True
                                        End If
                                    End If
                                Next

                                For y2 As Integer = 0 To AppState.BackupFileItems.Length - 1
                                    Dim t As String = AppState.BackupFileItems(y2).FileName
                                    Dim t2 As String = AppState.BackupFileItems(y2).Description

                                    If t = "" Then
                                    Else
                                        If t.ToLower = 名1.ToLower Then
                                            del = True
                                            isend2 = True
                                        End If
                                    End If

                                    If t2 = "" Then
                                    Else
                                        If t2.ToLower = 名1.ToLower Then
                                            del = True
                                            isend2 = True
                                        End If
                                    End If

                                    If t = "" Then
                                    Else
                                        If t.ToLower = 名1.ToLower Then
                                            del = True
                                            isend2 = True
                                        End If
                                    End If

                                    If t2 = "" Then
                                    Else
                                        If t2.ToLower = 名1.ToLower Then
                                            del = True
                                            isend2 = True
                                        End If
                                    End If
                                Next

                                If del = False Then
                                    File.Delete(名1)
                                End If

                            End If
                        Next
                    End If
                End If

                'フォルダ削除
                If isend2 = False Then
                    Try
                        IO.Directory.Delete(AppState.CopyFilesFolder)
                    Catch ex As Exception
                        Thread.Sleep(1000)
                    End Try
                End If
            End If
' Target of the kept-data skip. The loop then moves on to its second pass, or ends after the
' second.
next2:

        Next

        ' Exactly one ending is chosen. An unattended delete shows no message. A _currentStep of 16
        ' shows the completion message, and _isRecordMerged shows the plain erase message. Any
        ' other case asks the user to run the program again.
        If _deleteRequested = True Then
            GoTo next3
        ElseIf _currentStep = 16 Then
            MsgBox("コピーに必要な設定を完了して、移動データを全部消去しました" & vbCrLf & "おつかれさまでした", MsgBoxStyle.OkOnly, Nothing)
            GoTo next3
        ElseIf _isRecordMerged = True Then
            MsgBox("移動データを全部消去しました", MsgBoxStyle.OkOnly, Nothing)
            GoTo next3
        End If

        ' Only the file name of the executable is shown, without its folder, so the user knows
        ' which program to run again.
        Dim exefile As String = Application.ExecutablePath '.exeファイルのフルパス
        exefile = Path.GetFileName(exefile)
        MsgBox("移動データを全部消去しました" & vbCrLf & "「" & exefile & "」を再実行して下さい", MsgBoxStyle.OkOnly, Nothing)
next3:

        ' Every ending path reaches this point, including the unattended one and the ask-to-rerun
        ' one. _isAborted is set before ExitApplication.
        PlayStepSound(0)
        _isAborted = True
        ExitApplication()


    End Sub

    ''' <summary>
    ''' InitializeState does all the loading and may end the application on a missing file or
    ''' missing saved data. UsbSaveButton is enabled and the form is initialized only afterward.
    ''' </summary>
    Private Sub RecordLoadButton_Click(sender As System.Object, e As System.EventArgs) Handles RecordLoadButton.Click
        'このボタンを押す時にはすでに2番目のコピー作業のヘルプ画面にいて、このボタンのメッセージ作成については1番目のコピー作業の中に書いてある
        InitializeState()
        UsbSaveButton.Enabled = True
        InitializeForm()
    End Sub
    Private Sub InitializeState()

        ' a1 and a2 record whether each of the two saved unresolved lists exists. The prompt
        ' appears only if at least one exists, only existing files are deleted, and delete
        ' failures are ignored.
        Dim a1 As Boolean = False '保存ファイルの1つが存在するか調べるために使用
        Dim a2 As Boolean = False
        Dim a As String = AppState.RecordFolder & "\" & AppState.UnresolvedExeList
        If File.Exists(a) = True Then
            a1 = True
        End If
        Dim a3 As String = AppState.RecordFolder & "\" & AppState.UnresolvedFileList
        If File.Exists(a3) = True Then
            a2 = True
        End If

        '保存ファイルがある場合削除のプロンプトを表示する
        If a1 = True Or a2 = True Then
            If MsgBox("以前から存在するファイルありなし情報を削除しますか", MsgBoxStyle.YesNo, Nothing) = MsgBoxResult.Yes Then
                If a1 = True Then
                    Try
                        File.Delete(a)
                    Catch ex As Exception
                    End Try
                End If
                If a2 = True Then
                    Try
                        File.Delete(a3)
                    Catch ex As Exception
                    End Try
                End If
            End If
        End If

        ' Refresh is held off while the four lists load, and it is turned back on only as the
        ' final step after the checks below.
        _canRefresh = False
        LoadExeList()
        LoadNormalList()
        LoadSwitchList()
        LoadRecordList()

        ' _hasMissingFiles is tested only after all four loaders have run, so it reflects their
        ' combined result.
        If _hasMissingFiles = True Then
            MsgBox("実行に必要なファイルが見つからないので実行できません", MsgBoxStyle.OkOnly, Nothing)
            ExitApplication()
        End If

        ' The two refresh calls and CountMatchingEntries run after the missing-file check. The
        ' _isDataDeleted test that follows therefore sees their results.
        RefreshFileEntries()
        RefreshRegularFiles()
        'コンピュータ情報ファイルを読み込みする :この一番下にコピー元とコピー先のコンピュータ情報を読み込む
        CountMatchingEntries()
        ' On this path ClearWorkFolderOnClose is set before exiting, so the work folder state is
        ' passed to the closing code.
        If _isDataDeleted = True Then
            MsgBox("「時刻起動管理.exe」を実行して作った保存ファイルがないので読み込みできません", MsgBoxStyle.OkOnly, Nothing)
            ' ClearWorkFolderOnClose is set only on this exit path.
            AppState.ClearWorkFolderOnClose = True
            ExitApplication()
        End If

        ' Step message 2 is shown only after a successful load.
        SetStepMessage(2)
        PlayStepSound(0)
        _canRefresh = True
    End Sub

    ''' <summary>
    ''' The copy run comes first, and item statuses are refreshed afterward so they show the files
    ''' it restored.
    ''' </summary>
    Private Sub UsbLoadButton_Click(sender As System.Object, e As System.EventArgs) Handles UsbLoadButton.Click
        'このボタンを押す時にはすでに5番目のコピー作業のヘルプ画面にいて、このボタンのメッセージ作成については2番目のコピー作業の中に書いてある
        ConfirmCopyRun()
        RefreshItemStatuses()
    End Sub

    ''' <summary>
    ''' Runs the main copy stage. It confirms with the user when _dataReady is set, backs up
    ''' settings, restores and loads entries with refresh disabled, and copies the drive folders
    ''' back beside the program before showing step 5.
    ''' </summary>
    Private Sub ConfirmCopyRun()

        'いきなり実行されないようにプロンプトを表示して実行するかどうかを決定する
        'これよりこの作業の後ろはメイン処理
        'ないときはすべてがクリアされるので大丈夫
        If _dataReady = True Then
            ' The question and BackupSettingsBeforeMerge run only when _dataReady is True.
            ' Otherwise the copy steps below start without asking. The message shows SourcePc
            ' as the source computer and ThisPc as the target.
            Dim b As String = ""

            ' The message is built line by line. Labels are padded with full-width spaces so the
            ' source and target values line up in the dialog.
            b += "コピー元のコンピュータ　" & vbCrLf

            b += "ウインドウズ名　" & AppState.SourcePc.WindowsName & vbCrLf
            b += "コンピュータ名　" & AppState.SourcePc.ComputerName & vbCrLf
            b += "ユーザー名　　　" & AppState.SourcePc.UserName & vbCrLf
            b += vbCrLf
            b += "コピー先のコンピュータ　" & vbCrLf

            b += "ウインドウズ名　" & AppState.ThisPc.WindowsName & vbCrLf
            b += "コンピュータ名　" & AppState.ThisPc.ComputerName & vbCrLf
            b += "ユーザー名　　　" & AppState.ThisPc.UserName

            b += vbCrLf & vbCrLf
            b += "上記のコンピュータ間でデータ移行しますか" & vbCrLf

            b += vbCrLf & "これで実行　　　" & "[ はい ]"
            b += vbCrLf & "やっぱりやめる　" & "[いいえ]"

            ' No sets _isAborted and exits. BackupSettingsBeforeMerge runs only after a Yes.
            If MsgBox(b, MsgBoxStyle.YesNo, Nothing) = MsgBoxResult.No Then
                _isAborted = True
                ExitApplication()
            End If

            BackupSettingsBeforeMerge()
        End If

        ' RestoreFiles and the four loaders run before BackupCopyFiles, BackupMiscFiles and
        ' CopyScriptFiles. The loaded state is therefore in place before the files are copied
        ' beside the program.
        _canRefresh = False
        RestoreFiles()
        LoadExeEntries()
        LoadFileEntries()
        LoadLabelEntries()
        LoadItemEntries()
        LoadComputerState()
        BackupCopyFiles()
        BackupMiscFiles()
        CopyScriptFiles()
        FileCheckButton.Enabled = True
        SetStepMessage(5)
        PlayStepSound(0)
        _isStarted = True '各コピー作業画面を移動してきたか否かに使用(移動してきていたら初期化してはダメなので)
        ' WriteWindowsInfo runs after _isStarted is set and before refresh is turned back on.
        WriteWindowsInfo()
        _canRefresh = True
    End Sub

    'コピー元とコピー先のコンピュータの設定が同じ場合はもう設定作業は行かないでとばしてもらう
    '同じならtrueを異なるならfalseを返してくれる
    Private Function AreComputersSame() As Boolean
        ' The Windows version and the computer state are refreshed first, so the comparison uses
        ' current values rather than values from an earlier load.
        DetectWindowsVersion()
        LoadComputerState()
        ' Any difference in the five fields gives False. An empty SourcePc.ComputerName or an empty
        ' DestinationPc.WindowsName then forces True, whatever the comparisons found. Example: the
        ' computer names match, the user names differ, and both checked fields are non-empty; the
        ' result is False and PcRole becomes 1. With SourcePc.ComputerName empty, the same
        ' values give True and PcRole 0.
        Dim g As Boolean = True
        If AppState.SourcePc.ComputerName <> AppState.ThisPc.ComputerName Then g = False
        If AppState.SourcePc.ProgramFilesX86Folder <> AppState.ThisPc.ProgramFilesX86Folder Then g = False
        If AppState.SourcePc.ProgramFilesFolder <> AppState.ThisPc.ProgramFilesFolder Then g = False
        If AppState.SourcePc.UserName <> AppState.ThisPc.UserName Then g = False
        If AppState.SourcePc.WindowsName <> AppState.ThisPc.WindowsName Then g = False
        If AppState.SourcePc.ComputerName = "" Then g = True
        If AppState.DestinationPc.WindowsName = "" Then g = True
        ' PcRole is set as a side effect, so callers get the role both from this field and from
        ' the return value.
        If g = True Then
            AppState.PcRole = 0
        End If
        If g = False Then
            AppState.PcRole = 1
        End If
        If g = False Then Return False
        Return True
    End Function


    ''' <summary>
    ''' Copies each BackupFileItems entry that is neither selected nor pinned, and whose file
    ''' exists, into DriveRecordFolder\Files under the name EncodePath gives it. Example: an item
    ''' with IsSelected and IsPinned both False and an existing path is copied. Setting either flag
    ''' True skips it.
    ''' </summary>
    Private Sub CopyFilesToUsb(sender As System.Object, e As System.EventArgs) Handles UsbCopySaveButton.Click

        _canRefresh = False
        LoadFileEntries()
        LoadLinkStatus()

        '枠の大きなUSBメモリから小さなハードディスクにコピーする時にハードディスクにフォルダがない場合の処理
        'あらかじめ目的のフォルダがない場合は作成する
        If System.IO.Directory.Exists(AppState.DriveRecordFolder) = False Then
            ' The record folder and Files are created first because File.Copy needs the target
            ' folder to exist.
            System.IO.Directory.CreateDirectory(AppState.DriveRecordFolder)
        End If
        Dim sub1 As String = AppState.DriveRecordFolder & "\Files"
        If System.IO.Directory.Exists(sub1) = False Then
            System.IO.Directory.CreateDirectory(sub1)
        End If

        'フォルダにまとめて[コピーするフォルダまたはファイル]にデータをコピーする
        '現在存在しているフォルダをすべて空にしてからファイルまたはフォルダをコピーする
        '大きなファイルをコピーする時はここにWaitProggressを入れる
        Dim i As Integer
        Dim name As String
        Dim name2 As String
        Dim name21 As String
        For i = 0 To AppState.BackupFileItems.Length - 1
            name = AppState.BackupFileItems(i).FileName

            name2 = ""
            ' The VB And evaluates both flags. The entry is copied only when both are False.
            If AppState.BackupFileItems(i).IsSelected = False And AppState.BackupFileItems(i).IsPinned = False Then
                If name = "" Then
                Else
                    If System.IO.File.Exists(name) = True Then
                        name2 = EncodePath(name)
                        name21 = sub1 & "\" & name2
                        ' File.Copy without the overwrite flag throws if the target exists. This
                        ' check skips such files, so a second click copies only new entries.
                        If System.IO.File.Exists(name21) = False Then
                            System.IO.File.Copy(name, name21)
                        End If
                    End If
                End If
            End If

        Next

        ' The confirmation is shown whatever the number of files copied, including none.
        MsgBox("ファイルをUSBメモリにコピーしました", MsgBoxStyle.OkOnly, Nothing)

        SetStepMessage(10)
        PlayStepSound(0)
        _canRefresh = True
    End Sub

    'CopyFilesフォルダの中身をすべてコピーしたファイルにコピーする
    '1つでもファイルがある場合は必ずフォルダが作成される
    Private Sub RestoreCopyFiles()

        ' Copies every top-level file from the CopyFiles folder next to the main program into
        ' DriveRecordFolder\CopyFiles. The target folder is created even when there is nothing to
        ' copy.
        Dim b As String = AppState.DriveRecordFolder & "\CopyFiles"
        'フォルダがなかったら作成する
        'フォルダはあらかじめ作成してからファイルをコピーする
        If Directory.Exists(b) = False Then
            Directory.CreateDirectory(b)
        End If

        'コピー元はコンピュータ情報の値をもとにファイル情報修正モジュールを使ってコンピュータを選択した時にCopyFilesフォルダ内にあるファイルに処理してもらいデータ化したもの
        'コンピュータによって[ユーザー]フォルダ及び[ユーティーリティー],[システムイメージ],[仮想コンピュータ]フォルダにファイルが入っている
        Dim a As String = Path.GetDirectoryName(AppState.MainProgramPath) & "\CopyFiles"
        ' If the program-side folder is missing, the method ends having only created the target.
        If Directory.Exists(a) = False Then
        Else
            'CopyFilesフォルダにあるファイル一覧を取得する
            'ファイルはあらかじめ作成する時すでに空になっている
            Dim files As String() = System.IO.Directory.GetFiles(a)
            ' Reading files(0) throws on an empty array. The catch turns that into a jump to fin,
            ' which serves as the emptiness check.
            Try
                Dim file As String = files(0)
            Catch ex As Exception
                GoTo fin
            End Try
            Dim userDirPath As String
            Dim userfile As String
            Dim file2 As String
            Dim i2 As Integer
            For i2 = 0 To files.Length - 1
                '[コピーする]フォルダに移動してReadOnlyとIsInvisibleでなくなったファイルをコピーする
                userfile = files(i2)

                file2 = Path.GetFileName(userfile)
                userDirPath = b & "\" & file2

                ' Each file gets up to six attempts, with a 500 ms pause after each failure, so at
                ' most three seconds of waiting. After the sixth failure the file is skipped
                ' silently and the next one is tried.
                Dim i As Integer = 0
                While True
                    Try
                        ' FileCopy replaces an existing target file, so a restore refreshes files
                        ' already in the drive folder rather than skipping them.
                        FileCopy(userfile, userDirPath)
                    Catch ex As Exception
                        Thread.Sleep(500)
                        i += 1
                        If i > 5 Then
                            Exit While
                        End If
                        Continue While
                    End Try
                    Exit While
                End While
            Next

        End If
fin:

    End Sub

    ''' <summary>
    ''' Applies the same copy-with-retry sequence as RestoreCopyFiles to the なんでもFile保存フォルダ folder,
    ''' in the same direction, from beside the main program into DriveRecordFolder.
    ''' </summary>
    Private Sub RestoreMiscFiles()

        ' The target folder is created before the source is checked, so it exists afterward even
        ' if there is nothing to copy.
        Dim b As String = AppState.DriveRecordFolder & "\なんでもFile保存フォルダ"
        'フォルダがなかったら作成する
        'フォルダはあらかじめ作成してからファイルをコピーする
        If Directory.Exists(b) = False Then
            Directory.CreateDirectory(b)
        End If

        'コピー元はコンピュータ情報の値をもとにファイル情報修正モジュールを使ってコンピュータを選択した時にCopyFilesフォルダ内にあるファイルに処理してもらいデータ化したもの
        'コンピュータによって[ユーザー]フォルダ及び[ユーティーリティー],[システムイメージ],[仮想コンピュータ]フォルダにファイルが入っている
        Dim a As String = Path.GetDirectoryName(AppState.MainProgramPath) & "\なんでもFile保存フォルダ"
        If Directory.Exists(a) = False Then
        Else
            'CopyFilesフォルダにあるファイル一覧を取得する
            'ファイルはあらかじめ作成する時すでに空になっている
            Dim files As String() = System.IO.Directory.GetFiles(a)
            ' An empty source folder makes files(0) throw, and the catch jumps to fin without
            ' copying.
            Try
                Dim file As String = files(0)
            Catch ex As Exception
                GoTo fin
            End Try
            Dim userDirPath As String
            Dim userfile As String
            Dim file2 As String
            Dim i2 As Integer
            For i2 = 0 To files.Length - 1
                '[コピーする]フォルダに移動してReadOnlyとIsInvisibleでなくなったファイルをコピーする
                userfile = files(i2)

                file2 = Path.GetFileName(userfile)
                userDirPath = b & "\" & file2

                ' Retry counter for one file. Up to six attempts are made, 500 ms apart, and the
                ' file is then dropped.
                Dim i As Integer = 0
                While True
                    Try
                        FileCopy(userfile, userDirPath)
                    Catch ex As Exception
                        Thread.Sleep(500)
                        i += 1
                        If i > 5 Then
                            Exit While
                        End If
                        Continue While
                    End Try
                    Exit While
                End While
            Next

        End If
fin:

    End Sub


    'ミクロタスククリエーターのスクリプトファイル一式をすべてあらかじめトランスファーフォルダの中に作成したScriptFilesフォルダの中に移動する処理
    Private Sub RestoreScriptFiles()
        '先にミクロタスククリエーター起動フォルダの中のScriptFilesフォルダにタスクファイルをコピーする
        Dim b As String = AppState.DriveRecordFolder & "\ScriptFiles"
        'フォルダがなかったら作成する
        'フォルダはあらかじめ作成してからファイルをコピーする
        If Directory.Exists(b) = False Then
            ' The ScriptFiles folder is created in the drive record folder first, because FileCopy
            ' needs the target folder to exist.
            Directory.CreateDirectory(b)
        End If

        'コピー元はコンピュータ情報の値をもとにファイル情報修正モジュールを使ってコンピュータを選択した時にCopyFilesフォルダ内にあるファイルに処理してもらいデータ化したもの
        'コンピュータによって[ユーザー]フォルダ及び[ユーティーリティー],[システムイメージ],[仮想コンピュータ]フォルダにファイルが入っている
        Dim a As String = Path.GetDirectoryName(AppState.MainProgramPath) & "\ScriptFiles"
        If Directory.Exists(a) = False Then
        Else
            'ScriptFilesフォルダにあるファイル一覧を取得する
            'ファイルはあらかじめ作成する時すでに空になっている
            Dim files As String() = System.IO.Directory.GetFiles(a)
            ' An empty ScriptFiles source ends the method here without copying.
            Try
                Dim file As String = files(0)
            Catch ex As Exception
                GoTo fin
            End Try
            Dim userDirPath As String
            Dim userfile As String
            Dim file2 As String
            Dim i2 As Integer
            For i2 = 0 To files.Length - 1
                '[コピーする]フォルダに移動してReadOnlyとIsInvisibleでなくなったファイルをコピーする
                userfile = files(i2)

                file2 = Path.GetFileName(userfile)
                userDirPath = b & "\" & file2

                ' Each script file gets the same six-attempt retry as the other restore methods.
                Dim i As Integer = 0
                While True
                    Try
                        FileCopy(userfile, userDirPath)
                    Catch ex As Exception
                        Thread.Sleep(500)
                        i += 1
                        If i > 5 Then
                            Exit While
                        End If
                        Continue While
                    End Try
                    Exit While
                End While
            Next

        End If
fin:

    End Sub


    'CopyFilesフォルダの中身をすべてコピーしたファイルにコピーし直しする
    Private Sub BackupCopyFiles()

        ' Copies in the opposite direction to RestoreCopyFiles, from DriveRecordFolder\CopyFiles
        ' to the CopyFiles folder next to the main program. Only the destination is created here.
        ' GetFiles throws if the source folder does not exist.
        Dim a As String = AppState.DriveRecordFolder & "\CopyFiles"
        'もしないなら作成する
        Dim b As String = Path.GetDirectoryName(AppState.MainProgramPath) & "\CopyFiles"
        If System.IO.Directory.Exists(b) = False Then
            IO.Directory.CreateDirectory(b)
        End If

        'CopyFilesフォルダにあるファイル一覧を取得する
        Dim files As String() = System.IO.Directory.GetFiles(a)

        ' An empty source folder ends the method through the exception from files(0).
        Try
            Dim file As String = files(0)
        Catch ex As Exception
            Exit Sub
        End Try

        Dim file1 As String
        Dim file2 As String
        Dim file3 As String
        Dim i As Integer
        For i = 0 To files.Length - 1
            file2 = files(i)
            file1 = Path.GetFileName(file2)
            file3 = b & "\" & file1
            ' Files that already exist beside the main program are skipped, so this method never
            ' replaces them. The Restore methods, by contrast, overwrite.
            If System.IO.File.Exists(file3) = False Then
                ' Up to six attempts with 500 ms pauses after each failure, after which the file
                ' is left out.
                Dim i2 As Integer = 0
                While True
                    Try
                        FileCopy(file2, file3)
                    Catch ex As Exception
                        Thread.Sleep(500)
                        i2 += 1
                        If i2 > 5 Then
                            Exit While
                        End If
                        Continue While
                    End Try
                    Exit While
                End While
            End If
        Next

    End Sub

    ''' <summary>
    ''' Same one-way copy as BackupCopyFiles, for the なんでもFile保存フォルダ folder. The source under
    ''' DriveRecordFolder must exist, and files already at the destination are kept.
    ''' </summary>
    Private Sub BackupMiscFiles()

        Dim a As String = AppState.DriveRecordFolder & "\なんでもFile保存フォルダ"
        'もしないなら作成する
        Dim b As String = Path.GetDirectoryName(AppState.MainProgramPath) & "\なんでもFile保存フォルダ"
        If System.IO.Directory.Exists(b) = False Then
            IO.Directory.CreateDirectory(b)
        End If

        'CopyFilesフォルダにあるファイル一覧を取得する
        Dim files As String() = System.IO.Directory.GetFiles(a)

        ' An empty source folder ends the method through the exception from files(0).
        Try
            Dim file As String = files(0)
        Catch ex As Exception
            Exit Sub
        End Try

        Dim file1 As String
        Dim file2 As String
        Dim file3 As String
        Dim i As Integer
        For i = 0 To files.Length - 1
            file2 = files(i)
            file1 = Path.GetFileName(file2)
            file3 = b & "\" & file1
            ' Only files missing at the destination are copied, each with the same six-attempt
            ' retry.
            If System.IO.File.Exists(file3) = False Then
                Dim i2 As Integer = 0
                While True
                    Try
                        FileCopy(file2, file3)
                    Catch ex As Exception
                        Thread.Sleep(500)
                        i2 += 1
                        If i2 > 5 Then
                            Exit While
                        End If
                        Continue While
                    End Try
                    Exit While
                End While
            End If
        Next

    End Sub

End Class

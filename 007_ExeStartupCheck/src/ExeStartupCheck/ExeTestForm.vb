' Runs a startup check over the programs listed in 使用Files\動作Name.dat and records the result as
' flag files beside the startup folder. Load reads the list, sets the base folder from the
' EXE色々.lnk shortcut or the startup folder, and creates a test file in AppData. PollTimer_Tick
' then moves each line through two steps: PollTimer_初期値 checks the line and starts the program on
' StartupWorker, and PollTimer_処理 judges the result after the worker reports that the program has
' exited. Fields carry the shared state: the list position, 作業中 while a launch runs, 項目完了 and
' _isReady as gates, and the counters.
Namespace ExeStartupCheck
Public Class ExeTestForm
    Dim 動作中フォルダ As String '起動exeのある場所
    Dim AppDataFolder As String = System.Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)
    ''' <summary>
    ''' Both flags sit in the parent of the startup folder. With the program in C:\A\B they are
    ''' C:\A\起動OK.Flag, which marks a fully passed check, and C:\A\調査中断.Flag, which marks an
    ''' interrupted one.
    ''' </summary>
    Dim 起動OKFlag As String = IO.Path.GetDirectoryName(Application.StartupPath) + "\起動OK.Flag"
    Dim 中断Flag As String = IO.Path.GetDirectoryName(Application.StartupPath) + "\調査中断.Flag"
    ''' <summary>
    ''' This file is shared with the launched programs. A run counts as normal only if the file is
    ''' gone afterwards or holds exactly that program's EXEName.
    ''' </summary>
    Dim Tフ名 As String = AppDataFolder + "\TestFile.Flag"
    Dim 異常数 As Integer = 0
    Dim 正常数 As Integer = 0
    ''' <summary>
    ''' Set when PollTimer_初期値 has already counted the current line as missing, so that PollTimer_処理
    ''' does not count it a second time as deleted.
    ''' </summary>
    Dim なし計上済 As Boolean = False
    ''' <summary>
    ''' Load replaces this value after the form is shown. A normal result shrinks the form from this
    ''' height, and MouseEnter restores it.
    ''' </summary>
    Dim 最初の高さ As Integer = Me.Height
    Dim 動作NameFile As String = "動作Name.dat"
    Dim ALLLine() As String
    Dim EXEPath As String
    ''' <summary>
    ''' The worker sets this when the program could not be run or its file was gone when it exited.
    ''' It is reset for each line.
    ''' </summary>
    Dim 強制終了 As Boolean = False
    Dim 行番号 As Integer = 0
    Dim 現在行 As String
    Dim EXEName As String
    Dim 項目完了 As Boolean = False
    Dim END到達 As Boolean = False
    Public _isReady As Boolean = False
    ''' <summary>
    ''' False only while StartupWorker waits on a launched program. During that time the timer only
    ''' repaints the form.
    ''' </summary>
    Dim 作業中 As Boolean = False
    ''' <summary>
    ''' Holds the time of the last forced repaint or item start, and drives the 20-second repaint
    ''' while a program runs.
    ''' </summary>
    Dim Tout As Date = Now
    Sub New()
        MyBase.New()
        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Runs on every close, including the ones from Load and 完了終了処理. End then stops the process, so
    ''' deleting the test file and writing any abort flag are the last things done.
    ''' </summary>
    Private Sub ExeTestForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Me.Tフ削除()
        ' END到達 becomes True only when PollTimer_初期値 reads the END line, so closing the form by
        ' hand mid-run leaves 調査中断.Flag behind.
        If END到達 = False Then
            Me.中断Flag作成()
        End If
        End
    End Sub

    Private Sub ExeTestForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '起動okFlagがあると終了
        If System.IO.File.Exists(起動OKFlag) Then
            ' Close raises FormClosing with END到達 still False, so the abort flag is written before
            ' End.
            Me.Close()
            End
        End If
        ' A leftover abort flag from an earlier run is removed, so the flag describes only this
        ' run.
        If System.IO.File.Exists(中断Flag) Then
            System.IO.File.Delete(中断Flag)
        End If
        '実行に必要なファイルがあるか確認
        Dim FFolder As String = IO.Path.GetDirectoryName(Application.StartupPath) + "\使用Files"

        動作NameFile = FFolder & "\" & 動作NameFile
        If Not System.IO.File.Exists(動作NameFile) Then
            MsgBox("実行に必要なファイルがありません")
            End
        Else
            ' Lines are read in the system default encoding. Each line is a program name, a blank,
            ' a ×-prefixed line or END.
            ALLLine = System.IO.File.ReadAllLines(動作NameFile, System.Text.Encoding.Default)
        End If
        '動作中フォルダの形成
        Dim lnk As String = System.Windows.Forms.Application.StartupPath & "\EXE色々.lnk"
        ' Whichever branch runs, 動作中フォルダ is then cut to its parent. A target of C:\A\B becomes
        ' C:\A, so list line ..Run.exe maps to C:\A\Run.exe and Tool.exe maps to
        ' C:\A\EXE色々\Tool.exe.
        If System.IO.File.Exists(lnk) Then
            ' ショートカットのターゲットパス取得
            Dim Icon As String
            Dim xb As Boolean
            ' 動作中フォルダ receives the shortcut's target. If that is not an existing folder, the
            ' startup folder is used instead.
            Call ResolveShortcut(lnk, 動作中フォルダ, Icon, xb)
            If System.IO.Directory.Exists(動作中フォルダ) = False Then
                動作中フォルダ = System.Windows.Forms.Application.StartupPath
            End If
        Else
            動作中フォルダ = System.Windows.Forms.Application.StartupPath
        End If
        動作中フォルダ = IO.Path.GetDirectoryName(動作中フォルダ)
        Dim no As String = IO.Path.GetFileName(System.Windows.Forms.Application.ExecutablePath)
        Me.Text = no

        Me.Icon = System.Drawing.Icon.ExtractAssociatedIcon(Application.ExecutablePath)
        ' Writes 試験 into the test file only when no such file exists yet.
        Call TestFlag起動()

        Me.Location = New Point(0, 0)
        ' The form is shown before the loop below so that the label's colour changes are visible
        ' while Load is still running.
        Me.Show()
        Application.DoEvents()
        '赤文字の点灯
        Dim i As Integer
        Dim j As Integer
        Dim b As Color
        Dim z As Integer
        ' Six passes of eleven 50 ms steps take about 3.3 seconds. On each pass the red channel
        ' climbs 0, 26, 51 … 255 while Load blocks.
        For j = 0 To 5
            For i = 0 To 10
                z = CInt(25.5 * i)
                b = Color.FromArgb(255, z, 0, 0)
                MessageLabel.ForeColor = b
                MessageLabel.Refresh()
                System.Threading.Thread.Sleep(50)
            Next
        Next
        最初の高さ = Me.Height
        作業中 = True
        _isReady = True
        項目完了 = True

    End Sub
    ''' <summary>
    ''' Reads a .lnk through the late-bound WScript.Shell COM object. ExePath gets the target, ExeEX
    ''' tells whether the target exists as a file or folder, and IconPath gets the icon location
    ''' without its index.
    ''' </summary>
    Public Sub ResolveShortcut(ByVal PathT As String, ByRef ExePath As String, ByRef IconPath As String, ByRef ExeEX As Boolean)
        Dim wsh
        wsh = CreateObject("WScript.Shell")
        Dim lnk
        lnk = wsh.createshortcut(PathT)
        ExePath = lnk.targetpath

        ExeEX = False
        If System.IO.File.Exists(ExePath) Then
            ExeEX = True
        Else
            If System.IO.Directory.Exists(ExePath) Then
                ExeEX = True
            End If
        End If
        IconPath = lnk.Iconlocation.ToString

        Dim St As String
        St = lnk.Iconlocation.ToString
        Dim l As Integer
        l = Len(St)
        Dim i As Integer
        ' Scans from the end for the last comma, and setting i to 1 ends the loop after that pass.
        ' C:\x\a.ico,0 gives l = 10 and IconPath C:\x\a.ico; with no comma the whole string is
        ' kept.
        For i = Len(St) To 1 Step -1
            If Mid(St, i, 1) = "," Then
                l = i - 1
                i = 1
            End If
        Next
        St = Mid(St, 1, l)
        IconPath = St
    End Sub
    'TestFileFlg起動  Tフ 作成
    Private Sub TestFlag起動()
        ' The file is created only when absent, so text a launched program leaves there stays
        ' until Tフ削除.
        If Not System.IO.File.Exists(Tフ名) Then
            Dim a As String = "試験"
            System.IO.File.WriteAllText(Tフ名, a)
        End If
    End Sub
    'Tフ　終了時削除
    Private Sub Tフ削除()
        If System.IO.File.Exists(Tフ名) Then
            System.IO.File.Delete(Tフ名)
        End If

    End Sub
    'End時
    Private Sub 中断Flag作成()
        If Not System.IO.File.Exists(中断Flag) Then
            Dim a As String = "中断"
            System.IO.File.WriteAllText(中断Flag, a)
        End If
    End Sub
    '削除試験
    Private Sub TestC起動()
        Do
            強制終了 = False
            NormalLabel.Text = "正常起動ファイル : " & 正常数
            ErrorLabel.Text = "問題のあるファイル : " & 異常数
            NormalLabel.Refresh()
            ErrorLabel.Refresh()
            NormalTextBox.Refresh()
            ErrorTextBox.Refresh()
            現在行 = ALLLine(行番号)
            If 現在行 = "END" Then
                Exit Do
            End If
            If 現在行 = "" Then
                行番号 = 行番号 + 1
                Continue Do
            End If
            If Mid(現在行, 1, 1) = "×" Then
                行番号 = 行番号 + 1
                Continue Do
            End If

            If Mid(現在行, 1, 2) = ".." Then
                EXEName = Microsoft.VisualBasic.Right(現在行, Len(現在行) - 2)
                EXEPath = 動作中フォルダ & "\" & EXEName
            Else
                EXEPath = 動作中フォルダ & "\EXE色々\" & 現在行
                EXEName = 現在行
            End If
            If Not System.IO.File.Exists(EXEPath) Then
                Me.ShowMessage("起動試験", "「" & 現在行 & "」がありません")
                Me.ErrorTextBox.Text = Me.ErrorTextBox.Text & 現在行 & vbCrLf
                異常数 = 異常数 + 1
                行番号 = 行番号 + 1
                Continue Do
            End If
            Select Case Microsoft.VisualBasic.Right(現在行, 3).ToUpper
                Case "DLL"
                    Me.ShowMessage("起動試験", "「" & 現在行 & "」は存在します")
                    Me.NormalTextBox.Text = Me.NormalTextBox.Text & 現在行 & vbCrLf
                    正常数 = 正常数 + 1
                    行番号 = 行番号 + 1
                    Continue Do
            End Select
            Application.DoEvents()
            Do
                Try
                    StartupWorker.RunWorkerAsync()
                    Exit Do
                Catch ex As Exception
                    System.Threading.Thread.Sleep(100)
                    Continue Do
                End Try
            Loop
            System.Threading.Thread.Sleep(100)

            Do
                System.Threading.Thread.Sleep(500)
            Loop Until 作業中
            StartupWorker.CancelAsync()
            If Not System.IO.File.Exists(EXEPath) Then
                Me.ShowMessage("起動試験", "「" & 現在行 & "」が起動中に削除されました")
                Me.ErrorTextBox.Text = Me.ErrorTextBox.Text & 現在行 & "    強制削除" & vbCrLf
                異常数 = 異常数 + 1
                GoTo NextLine
            End If
            If System.IO.File.Exists(Tフ名) Then
                Dim CFile As String = System.IO.File.ReadAllText(Tフ名)
                If Not CFile = EXEName Then
                    GoTo AbnormalEnd
                End If
            End If
            If 強制終了 = True Then
AbnormalEnd:
                Me.ShowMessage("起動試験", "「" & 現在行 & "」は異常終了されました")
                Me.ErrorTextBox.Text = Me.ErrorTextBox.Text & 現在行 & "    異常終了" & vbCrLf
                異常数 = 異常数 + 1
                行番号 = 行番号 + 1
                Continue Do
            End If
            Me.ShowMessage("起動試験", "「" & 現在行 & "」は正常起動します")
            Me.NormalTextBox.Text = Me.NormalTextBox.Text & 現在行 & vbCrLf
            正常数 = 正常数 + 1
NextLine:
            行番号 = 行番号 + 1
        Loop
    End Sub
    '初期値
    Private Sub PollTimer_初期値()
        項目完了 = False
        なし計上済 = False
        強制終了 = False
        ' Starts one list line per call. END, blank, ×, missing and DLL lines finish at once with
        ' 項目完了 set; any other line starts StartupWorker without waiting for the program.
        NormalLabel.Text = "正常起動ファイル : " & 正常数
        ErrorLabel.Text = "問題のあるファイル : " & 異常数
        NormalLabel.Refresh()
        ErrorLabel.Refresh()
        NormalTextBox.Refresh()
        ErrorTextBox.Refresh()
        ' The list must contain an "END" line. Without one, 行番号 runs past the array and indexing
        ' throws.
        現在行 = ALLLine(行番号)
        If 現在行 = "END" Then
            END到達 = True
            Exit Sub
        End If
        If 現在行 = "" Then
            行番号 = 行番号 + 1
            項目完了 = True
            Exit Sub
        End If
        If Mid(現在行, 1, 1) = "×" Then
            行番号 = 行番号 + 1
            項目完了 = True
            現在行 = "" ' a line left out is not judged at the next tick
            Exit Sub
        End If
        FileNameLabel.Text = 現在行 & vbCrLf & vbCrLf & "動作確認中"
        FileNameLabel.Refresh()
        FileNameLabel.Visible = True     '動作中だと分かり易いよに

        ' A line starting with .. names a file directly in 動作中フォルダ, and EXEName drops the two
        ' dots. Any other line names a file in the EXE色々 subfolder, and EXEName is the whole line.
        If Mid(現在行, 1, 2) = ".." Then
            EXEName = Microsoft.VisualBasic.Right(現在行, Len(現在行) - 2)
            EXEPath = 動作中フォルダ & "\" & EXEName
        Else
            EXEPath = 動作中フォルダ & "\EXE色々\" & 現在行
            EXEName = 現在行
        End If
        If Not System.IO.File.Exists(EXEPath) Then
            FileNameLabel.Visible = False     '動作中だと分かり易いよに
            Me.ShowMessage("起動試験", "「" & 現在行 & "」がありません")
            Me.ErrorTextBox.Text = Me.ErrorTextBox.Text & 現在行 & "　なし" & vbCrLf
            ' Marks this missing line as counted, because PollTimer_処理 still sees the same 現在行 on
            ' the next tick.
            Me.なし計上済 = True
            異常数 = 異常数 + 1
            行番号 = 行番号 + 1
            項目完了 = True
            Exit Sub
        End If
        Me.なし計上済 = False
        ' Only the last three characters are compared, ignoring case. Lib.dll and x.DLL are
        ' therefore only checked for existence and never launched.
        Select Case Microsoft.VisualBasic.Right(現在行, 3).ToUpper
            Case "DLL"
                Me.ShowMessage("起動試験", "「" & 現在行 & "」は存在します")
                Me.NormalTextBox.Text = Me.NormalTextBox.Text & 現在行 & vbCrLf
                正常数 = 正常数 + 1
                行番号 = 行番号 + 1
                項目完了 = True
                Exit Sub
        End Select
        Application.DoEvents()
        ' RunWorkerAsync throws while the worker is still busy, so the call is retried every 100
        ' ms until it is accepted.
        Do
            Try
                StartupWorker.RunWorkerAsync()
                Exit Do
            Catch ex As Exception
                System.Threading.Thread.Sleep(100)
                Continue Do
            End Try
        Loop
        ' Gives DoWork a moment to clear 作業中, so the next tick waits for the program instead of
        ' judging the line at once.
        System.Threading.Thread.Sleep(100)

    End Sub
    ''' <summary>
    ''' Judges the line that PollTimer_初期値 started once the worker has finished. It adds the line to
    ''' one of the lists, advances 行番号 and sets 項目完了.
    ''' </summary>
    Private Sub PollTimer_処理()
        Select Case Microsoft.VisualBasic.Right(現在行, 3).ToUpper
            Case "DLL"
                項目完了 = True
                Exit Sub   'もう試験済み
        End Select
        If Not System.IO.File.Exists(EXEPath) Then
            FileNameLabel.Visible = False     '動作中だと分かり易いよに
            ' PollTimer_初期値 already counted this missing line and advanced 行番号, so this exit adds
            ' nothing; 項目完了 is already True.
            If Me.なし計上済 = True Then
                Exit Sub
            End If
            Me.ShowMessage("起動試験", "「" & 現在行 & "」が起動中に削除されました")
            Me.ErrorTextBox.Text = Me.ErrorTextBox.Text & 現在行 & "    強制削除" & vbCrLf
            異常数 = 異常数 + 1
            GoTo NextLine
        End If
        ' Example: for line ..Run.exe, EXEName is Run.exe. If the test file still holds 試験 or any
        ' other text, the run is recorded as an abnormal end.
        If System.IO.File.Exists(Tフ名) Then
            Dim b As String
            b = System.IO.File.ReadAllText(Tフ名)
            If Not b = EXEName Then
                GoTo AbnormalEnd
            End If
        End If
        If 強制終了 = True Then
AbnormalEnd:
            FileNameLabel.Visible = False     '動作中だと分かり易いよに

            Me.ShowMessage("起動試験", "「" & 現在行 & "」は異常終了されました")
            Me.ErrorTextBox.Text = Me.ErrorTextBox.Text & 現在行 & "    異常終了" & vbCrLf
            異常数 = 異常数 + 1
            GoTo NextLine
        End If
        FileNameLabel.Visible = False     '動作中だと分かり易いよに
        Me.ShowMessage("起動試験", "「" & 現在行 & "」は正常起動します")
        Me.NormalTextBox.Text = Me.NormalTextBox.Text & 現在行 & vbCrLf
        ' Height becomes 最初の高さ minus WarningLabel.Height plus PositionLabel.Height. Hovering over
        ' the labels or text boxes restores the full height.
        Me.Height = 最初の高さ - WarningLabel.Height + PositionLabel.Height
        正常数 = 正常数 + 1
NextLine:
        行番号 = 行番号 + 1
        項目完了 = True
    End Sub
    ''' <summary>
    ''' Called from the tick once END has been read. Both paths end with Close, and FormClosing then
    ''' ends the process without an abort flag because END到達 is True.
    ''' </summary>
    Private Sub 完了終了処理()
        WindowState = FormWindowState.Normal
        FileNameLabel.Visible = False
        ' With no failures, 起動OK.Flag is written after the message has been up for five seconds.
        ' Load finds the flag on every later start and exits at once.
        If 異常数 = 0 Then
            Me.ShowMessage("問題なし", "全EXEファイルが正常に起動できました" & vbCrLf & vbCrLf & "以降は動作試験EXEは実行されないので" & vbCrLf & vbCrLf & "起動が 「時間短縮」 されます")
            Application.DoEvents()
            Dim OKText As String = "起動確認  " & Now
            System.Threading.Thread.Sleep(5000)
            System.IO.File.WriteAllText(起動OKFlag, OKText)
            Me.Tフ削除()
            Me.Close()
        Else
            Dim ReportFile As String
            Dim Result As MsgBoxResult
            Dim ReportText As String = ErrorTextBox.Text & vbCrLf & vbCrLf
            ReportText &= "強制削除されたファイルはセキュリティソフトによって削除された可能性があるので、" & vbCrLf & "セキュリティソフト毎の復元方法で復元して下さい"
            ' The error list and a restore note are saved to a desktop text file, and the path is
            ' passed to HostOpen.Start. No OK flag is written, so the next start runs the whole
            ' check again.
            ReportFile = System.Environment.GetFolderPath(Environment.SpecialFolder.Desktop) & "\修正・復元の必要なファイル.txt"
            System.IO.File.WriteAllText(ReportFile, ReportText)
            System.Threading.Thread.Sleep(1000)
            Dim Msg As String = 異常数 & "個のファイルに問題が見つかりました" & vbCrLf & "削除されたファイルを復元するなどして実行できるようにして下さい" & vbCrLf & vbCrLf
            Result = MsgBox(Msg)
            HostOpen.Start(ReportFile)
            If Result = MsgBoxResult.No Then
                End
            End If
            Me.Close()
        End If
    End Sub
    Public Sub ShowMessage(ByVal title As String, ByVal message As String)
        ' Clearing _isReady stops the timer from judging or starting a line. Within this class
        ' only Load sets it True, and the field is Public.
        _isReady = False
        Dim frm As New NotificationForm      '動作試験を報告する為の画面
        frm.CloseTimer.Interval = 2000       '2秒表示
        If title = "問題なし" Then
            frm.CloseTimer.Interval = 7000   '7秒表示
        End If
        frm.ControlBox = False
        frm.MessageLabel.Text = message
        frm.MessageLabel.Refresh()
        frm.Text = title
        ' The notice is modeless, so the caller and later ticks continue while it is on screen.
        frm.Show()
        frm.MessageLabel.Refresh()
    End Sub

    ''' <summary>
    ''' Keeps the newest entry in view after every append by putting the caret on the last character
    ''' and scrolling to it.
    ''' </summary>
    Private Sub ErrorTextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ErrorTextBox.TextChanged
        With ErrorTextBox
            Dim L As Integer = .Text.Length
            .SelectionStart = L - 1
            .ScrollToCaret()
            .SelectionLength = 0
            .Refresh()
        End With
    End Sub

    Private Sub NormalTextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NormalTextBox.TextChanged
        With NormalTextBox
            Dim L As Integer = .Text.Length
            .SelectionStart = L - 1
            .ScrollToCaret()
            .SelectionLength = 0
            .Refresh()
        End With
    End Sub
    'Start processing
    Private Sub StartupWorker_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles StartupWorker.DoWork
        作業中 = False
        Try
            ' Shell with Wait set to True blocks this background thread until the launched program
            ' exits. The quotes keep a path with spaces together as one command.
            Shell("""" & EXEPath & """", AppWinStyle.NormalFocus, True)
            If Not System.IO.File.Exists(EXEPath) Then
                強制終了 = True
            End If
        Catch ex As Exception
            強制終了 = True
        End Try
        作業中 = True
    End Sub
    'Checked processed
    Private Sub PollTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PollTimer.Tick
        ' DoEvents inside the handlers called from here can dispatch another Tick before this one
        ' returns, so a nested tick exits at once. Each later exit resets the guard.
        Static flag As Boolean = False
        If flag Then Return             'タイマーイベントが1度に二つは起きない様にする
        flag = True
        ' No Return follows, because 完了終了処理 closes the form and FormClosing ends the process.
        If END到達 = True Then
            完了終了処理()
        End If
        If 作業中 = False Then
            ' Example: a tick 21 seconds after Tout gives t = 21, so the form is repainted and
            ' Tout moves to now.
            Dim t As Long = DateDiff(DateInterval.Second, Tout, Now)
            If 20 <= t Then
                Tout = Now
                Me.Refresh()
                Application.DoEvents()    '画面を更新する
            End If
            flag = False
            Return
        End If
        ' Every item, missing files and DLLs included, passes through PollTimer_処理 once after
        ' PollTimer_初期値. Clearing 現在行 here makes sure its result is counted only once.
        If Not 現在行 = "" And _isReady = True Then
            Me.PollTimer_処理()
            ErrorTextBox.SelectionLength = 0
            NormalTextBox.SelectionLength = 0
            現在行 = ""
            flag = False
            Return
        End If
        ' A notice from ShowMessage leaves _isReady False, and no new line is started until it is
        ' True again.
        If Not _isReady = True Then
            flag = False
            Return
        End If
        ' 項目完了 is set once the current item is finished, which lets the next list line start.
        If 項目完了 = True Then
            ErrorTextBox.SelectionLength = 0
            NormalTextBox.SelectionLength = 0
            Tout = Now
            Me.PollTimer_初期値()
        End If
        flag = False
    End Sub

    ''' <summary>
    ''' Restores the full height that a normal result shrank when the pointer enters either label or
    ''' either text box.
    ''' </summary>
    Private Sub WarningLabel_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles WarningLabel.MouseEnter, MessageLabel.MouseEnter, ErrorTextBox.MouseEnter, NormalTextBox.MouseEnter
        Me.Height = 最初の高さ
    End Sub

End Class
End Namespace

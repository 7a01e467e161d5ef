' Starts the player from its command line. On load it shows StartupForm modally, splits
' ProgramState.CommandLine into a media path and a tail of slash options, and checks that the file
' exists and that ProgramState.Controller can play it. It then copies the parsed values into
' Settings.Settings2 and shows the controller. Bad input ends the process with End, either after a
' message box or through ExitTimer. The form itself is only minimized when closed, and restoring
' it to normal size after startup exits the program.
Imports System.IO

Namespace Startup
Public Class MainForm
    Sub New() ' フォーム初期化

        ' この呼び出しは、コンポーネント デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。

    End Sub

    ''' <summary>
    ''' True until MainForm_Load finishes. MainForm_SizeChanged ignores size changes while it is
    ''' set, so showing the form during startup does not end the program.
    ''' </summary>
    Dim 最初がスタートアップである As Boolean = True
    ''' <summary>
    ''' While False, MainForm_FormClosing turns every close request into minimizing the form,
    ''' including the Me.Close calls in ParseCommandLine.
    ''' </summary>
    Dim 破棄してよい As Boolean = False
    Dim オブジェクト円形サイズの高さ As Single = 50
    Dim ディスクボタンアニメアイコンのサイズ As Single = 1

    ''' <summary>
    ''' Parsed command-line values with their defaults. MainForm_Load copies them into
    ''' Settings.Settings2 once, right after ParseCommandLine.
    ''' </summary>
    Public _sourcePath As String
    Public _durationSeconds As Integer = 0
    Public _opacityPercent As Integer = 100
    Public _sizePercent As Integer = 75
    Public _positionXPercent As Integer = 50
    Public _positionYPercent As Integer = 50
    Public _excludeTaskbar As Boolean = True
    Public _normalSize As Boolean = False
    Public _muted As Boolean = False
    Public _startSeconds As Double = 0
    ''' <summary>
    ''' When True, ParseCommandLine asks a Yes/No question and on Yes replaces the command line with
    ''' a file under the startup folder plus fixed options.
    ''' </summary>
    Dim テスト画像にするためのキー As Boolean = False

    ''' <summary>
    ''' Everything from the first "/" of the argument on, as cut by ParseCommandLine and handed to
    ''' 整理_再生指定. It is set only when the argument contains a slash.
    ''' </summary>
    Dim オプション文字列 As String
    Dim 最後に修正したファイル名 As String = ""
    ''' <summary>
    ''' Extension of the final path with its original letter case.
    ''' </summary>
    Dim 最終拡張子 As String = ""
    Dim 引用符 As String = """"

    ''' <summary>
    ''' End stops the whole process, so the controller form goes with this one.
    ''' </summary>
    Private Sub MainForm_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        End

    End Sub
    ''' <summary>
    ''' Closing is refused and the form minimized instead while 破棄してよい is False.
    ''' </summary>
    Private Sub MainForm_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        If 破棄してよい = False Then
            Me.WindowState = FormWindowState.Minimized
            e.Cancel = True
            Exit Sub
        End If
    End Sub

    Private Sub MainForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Icon = System.Drawing.Icon.ExtractAssociatedIcon(System.Windows.Forms.Application.ExecutablePath)
        Me.Show()
        Dim フォームサイズ As Size

        ' The splash form is modal, so parsing starts only after it closes.
        Dim 起動画面 As New StartupForm
        起動画面.ShowDialog()

        ' Reset to 100 before parsing so that only an explicit /H or /透明度 option lowers the
        ' opacity.
        _opacityPercent = 100

        Call ParseCommandLine(sender, e)
        ' The player reads what was parsed through Settings2.
        Settings.Settings2.保存括弧 = _sourcePath
        Settings.Settings2.固定幅秒 = _durationSeconds
        Settings.Settings2.最初秒 = _startSeconds
        Settings.Settings2.全体の固定なら = _excludeTaskbar
        Settings.Settings2.ratio幅percent = _sizePercent
        Settings.Settings2.元型サイズなら = _normalSize
        Settings.Settings2.rateX_XY_percent = _positionXPercent
        Settings.Settings2.rateY_XY_percent = _positionYPercent
        Settings.Settings2.固定透過率 = _opacityPercent
        Settings.Settings2.ミュート = _muted

        フォームサイズ = ProgramState.Controller.Size
        ' Minus the form's own width and height puts the controller wholly left of and above the
        ' screen origin; e.g. a 300x200 form goes to (-300,-200).
        ProgramState.Controller.Location = New Point(-フォームサイズ.Width, -フォームサイズ.Height)
        ProgramState.Controller.Opacity = _opacityPercent / 100
        ' Opacity stays just below 1; e.g. 60 gives 0.6, but 100 gives 0.999 instead of 1.
        If _opacityPercent = 100 Then ProgramState.Controller.Opacity = 0.999
        ProgramState.Controller.Show()
        最初がスタートアップである = False
    End Sub

    ''' <summary>
    ''' Turns ProgramState.CommandLine into _sourcePath and オプション文字列, applies the options, and ends
    ''' the program when the file is missing or unplayable. Options may follow the path, as in
    ''' "C:\a.avi /S50", or precede it, in which case MoveOptionsBehindPath reorders them first.
    ''' </summary>
    Private Sub ParseCommandLine(ByVal sender As System.Object, ByVal e As System.EventArgs)

        If ProgramState.CommandLine = "" Then
            _opacityPercent = 100
            ProgramState.Controller.Opacity = 1
        End If
        Dim 確認結果 As MsgBoxResult
        Try
            _sourcePath = ProgramState.CommandLine
        Catch ex As Exception
            _sourcePath = ""
        End Try

        Dim S戻 As String = _sourcePath

        If テスト画像にするためのキー = True Then
            確認結果 = MsgBox("テスト画像にしますか", MsgBoxStyle.YesNo)
            If 確認結果 = MsgBoxResult.No Then
                テスト画像にするためのキー = False
            End If
        End If
        ' Each assignment overwrites the previous one, so only the last path with its options is
        ' used.
        If テスト画像にするためのキー = True And 確認結果 = MsgBoxResult.Yes Then
            _sourcePath = Application.StartupPath + "\踊りミニスカ2.avi /秒3"
            _sourcePath = Application.StartupPath + "\画像00.gif /秒3"
            _sourcePath = Application.StartupPath + "\コピー.gif /秒3"

            _sourcePath = Application.StartupPath + "\踊りミニスカ2.avi /秒3/拡大率100/透明度100"

        End If
1:      Dim セパレータ有り As Boolean = False
        ' Declared after label 1, so the jump back near the end of the slash handling resets 続行する
        ' to False and reruns the trimming on the current _sourcePath.
        Dim 続行する As Boolean = False

        ' An empty argument returns at once, and MainForm_Load still copies the defaults into
        ' Settings2.
        If _sourcePath = "" Then Exit Sub
        Dim スラッシュ有り As Boolean = ContainsSlash(_sourcePath)
        ' Without a slash, at most one leading space, one leading quote, one trailing quote and
        ' one trailing space are removed, in that order; e.g. ' "C:\a.avi"' becomes C:\a.avi.
        If スラッシュ有り = False Then
            'スペースを詰める

            Dim 整理中 As String
            整理中 = Mid(_sourcePath, 1, 1)
            If 整理中 = " " Then
                _sourcePath = Mid(_sourcePath, 2, Len(_sourcePath) - 1)
            End If


            整理中 = Mid(_sourcePath, 1, 1)
            If 整理中 = ControlChars.Quote Then
                _sourcePath = Mid(_sourcePath, 2, Len(_sourcePath) - 1)
            End If


            整理中 = Microsoft.VisualBasic.Right(_sourcePath, 1)
            If 整理中 = ControlChars.Quote Then
                _sourcePath = Microsoft.VisualBasic.Left(_sourcePath, Len(_sourcePath) - 1)
            End If

            整理中 = Microsoft.VisualBasic.Right(_sourcePath, 1)
            If 整理中 = " " Then
                _sourcePath = Microsoft.VisualBasic.Left(_sourcePath, Len(_sourcePath) - 1)
            End If
        Else
            ' With options present, all leading half- and full-width spaces and one pair of quotes
            ' are stripped before testing whether an option comes first.
            TrimLeadingSpaces(_sourcePath)
            Dim 整理中 As String
            整理中 = Mid(_sourcePath, 1, 1)
            If 整理中 = ControlChars.Quote Then
                _sourcePath = Mid(_sourcePath, 2, Len(_sourcePath) - 1)
            End If

            整理中 = Microsoft.VisualBasic.Right(_sourcePath, 1)
            If 整理中 = ControlChars.Quote Then
                _sourcePath = Microsoft.VisualBasic.Left(_sourcePath, Len(_sourcePath) - 1)
            End If
            TrimLeadingSpaces(_sourcePath)

            If Mid(_sourcePath, 1, 1) = "/" Then
                Dim 移動済み As Boolean = False
                セパレータ有り = True

                MoveOptionsBehindPath(_sourcePath, 移動済み)

                If _sourcePath = "" Then
                    続行する = True
                End If
                If 移動済み = False Then
                    続行する = True
                End If
            End If
        End If
        Dim New最後に指定したファイル名 As String = _sourcePath

        Dim s字 As String
        Dim i As Integer
        Dim p開始位置 As Integer = -1
        Dim d終了位置 As Integer = 1


        ' Finds the first "/" and the last non-space character before it. E.g. "C:\a.avi /S50 "
        ' gives p開始位置 10 and d終了位置 8, so the path is "C:\a.avi" and the options are "/S50 ". A
        ' slash in first position leaves d終了位置 at 1.
        For i = 1 To _sourcePath.Length
            s字 = Mid(_sourcePath, i, 1)
            If s字 = "/" Then
                p開始位置 = i
                i = _sourcePath.Length
                For ic As Integer = p開始位置 - 1 To 1 Step -1
                    Dim 文字 As String = Mid(_sourcePath, ic, 1)
                    If 文字 = " " Or 文字 = "　" Then
                    Else
                        d終了位置 = ic
                        ic = 1
                    End If
                Next
            End If

        Next
        If p開始位置 <> -1 Then
            Dim コマンドらしき As String = "#"
            オプション文字列 = Mid(_sourcePath, p開始位置, Len(_sourcePath) - p開始位置 + 1)
            _sourcePath = Mid(New最後に指定したファイル名, 1, d終了位置)

            '始めと終わりの調整------------------------------------------------------------------
            Dim 前後の調整の間の文D As String
            前後の調整の間の文D = Mid(_sourcePath, 1, 1)
            If 前後の調整の間の文D = ControlChars.Quote Then
                _sourcePath = Mid(_sourcePath, 2, Len(_sourcePath) - 1)
            End If

            前後の調整の間の文D = Microsoft.VisualBasic.Right(_sourcePath, 1)
            If 前後の調整の間の文D = ControlChars.Quote Then
                _sourcePath = Microsoft.VisualBasic.Left(_sourcePath, Len(_sourcePath) - 1)
            End If
            'ここまで

            If System.IO.File.Exists(_sourcePath) = False Then
                ' ExitTimer is armed before the message box, so the program can end about 5
                ' seconds later even if the box is still open.
                ExitTimer.Interval = 5000
                ExitTimer.Enabled = True
                MsgBox("ファイルを指定して使用して下さい")
                End
            End If

        End If

        If 続行する = True Then
            GoTo 1
        End If


        Dim 前後の調整の間の文 As String
        前後の調整の間の文 = Mid(_sourcePath, 1, 1)
        If 前後の調整の間の文 = ControlChars.Quote Then
            _sourcePath = Mid(_sourcePath, 2, Len(_sourcePath) - 1)
        End If

        If Microsoft.VisualBasic.Right(_sourcePath, 1) = ControlChars.Quote Then
            _sourcePath = Microsoft.VisualBasic.Left(_sourcePath, Len(_sourcePath) - 1)
        End If

        ' A lone "/" means an option had no path in front of it. ExitTimer is enabled first
        ' because Me.Close only minimizes the form here.
        If _sourcePath = "/" Then
            ExitTimer.Enabled = True
            Dim メッセージ As String
            メッセージ = "コマンドはファイルの後ろに置いて下さい"
            MsgBox(メッセージ)
            Me.Close()
        End If

        Dim 拡張名 As String
        ' Path.GetExtension can throw for characters not allowed in a path, which ends the program
        ' after a message.
        Try
            拡張名 = System.IO.Path.GetExtension(_sourcePath).ToLower()
        Catch er As Exception
            MsgBox(_sourcePath + vbCrLf + "ファイル名が異常です")
            Me.Close()
            End
        End Try

        Dim 大小判別無視拡張子 As String = System.IO.Path.GetExtension(_sourcePath)
        最終拡張子 = 大小判別無視拡張子

        ' Playability is decided by the controller form, not by the extension computed above.
        Dim 再生可能 As Boolean = ProgramState.Controller.IsPlayableFile(_sourcePath)

        If 再生可能 = False Then
            ExitTimer.Enabled = True

            Dim ファイルだけ As String = System.IO.Path.GetFileName(_sourcePath)
            Dim フォルダだけ As String = System.IO.Path.GetDirectoryName(_sourcePath)
            Dim Mes As String = "指定したファイル " + vbCrLf + フォルダだけ + "\" + vbCrLf + ファイルだけ + vbCrLf + "はサウンドファイルとして認識できませんでした"
            MsgBox(Mes)
            Me.Close()
        End If


        ' A Nothing string equals "" in VB, so this also covers a path with no slash, where
        ' オプション文字列 was never set.
        If オプション文字列 = "" Then

        Else
            最後に修正したファイル名 = _sourcePath
            整理_再生指定(オプション文字列)

        End If

        ' Checked again after the options are applied, because a path without options skipped the
        ' earlier existence check.
        If System.IO.File.Exists(_sourcePath) = False Then
            ExitTimer.Enabled = True
            Dim ファイルだけ As String = System.IO.Path.GetFileName(_sourcePath)
            Dim フォルダだけ As String = System.IO.Path.GetDirectoryName(_sourcePath)
            Dim Mes As String = "指定したファイル " + vbCrLf + フォルダだけ + "\" + vbCrLf + ファイルだけ + vbCrLf + "が見つかりません"

            MsgBox(Mes)
            Me.Close()
            System.Threading.Thread.Sleep(1000)

            End
        End If

        Dim アニメ表示中 As Boolean
        Dim ディスクボタンアニメを終了する As Boolean
        If 再生可能 = True Then
            アニメ表示中 = False
            ディスクボタンアニメを終了する = False
        End If
    End Sub
    ''' <summary>
    ''' Reports whether a "/" occurs anywhere, which chooses between the plain-path branch and the
    ''' option branch of ParseCommandLine. An empty string gives False.
    ''' </summary>
    Private Function ContainsSlash(ByVal s字 As Object) As Boolean

        Dim i As Integer
        Dim s As String

        For i = 1 To Len(s字)
            s = Mid(s字, i, 1)
            If s = "/" Then
                Return True
            End If
        Next

        Return False
    End Function

    ''' <summary>
    ''' Removes every leading half- or full-width space by jumping back to label 1 until the first
    ''' character is neither.
    ''' </summary>
    Private Sub TrimLeadingSpaces(ByRef s字 As Object)
1:      Dim s As String = Microsoft.VisualBasic.Mid(s字, 1, 1)
        If s = " " Or s = "　" Then
            s字 = Microsoft.VisualBasic.Mid(s字, 2, Microsoft.VisualBasic.Len(s字) - 1)

            GoTo 1
        End If
    End Sub
    ''' <summary>
    ''' Moves a leading option block behind the drive path. Example: "/S50 C:\a.avi" finds ":\" at
    ''' 7, so the drive letter is at 6 and the result is "C:\a.avi /S50 ". If ":\" does not occur
    ''' from the second character on, the string is left as is and 移動済み is False.
    ''' </summary>
    Private Sub MoveOptionsBehindPath(ByRef s字 As String, ByRef 移動済み As Boolean)
        Dim i As Integer
        Dim ss As String
        Dim driveStart As Integer = -1
        ' Only the first ":\" counts. The drive letter sits one character before it.
        For i = 2 To Len(s字) - 1
            ss = Mid(s字, i, 2)
            If ss = ":\" Then
                driveStart = i - 1
                i = 10000
            End If
        Next
        If driveStart = -1 Then

            移動済み = False
            Exit Sub

        End If

        Dim 前部 As String = Microsoft.VisualBasic.Mid(s字, 1, driveStart - 1)
        Dim 後部 As String = Microsoft.VisualBasic.Mid(s字, driveStart, Len(s字) - driveStart + 1)
        移動済み = True
        s字 = 後部 + " " + 前部
    End Sub
    ''' <summary>
    ''' Reads each "/name value" pair and stores it in the matching field. The name runs from after
    ''' "/" up to the first digit, "-", "/", space, full-width space or quote; it is upper-cased and
    ''' loses one trailing "=". The value runs from that stop character to just before the next "/"
    ''' or space. E.g. "/H60/X20" sets opacity 60 and X 20, and "/S=50" sets size 50.
    ''' </summary>
    Private Sub 整理_再生指定(ByVal ss1 As Object)
        Dim FisistQuote As String = ControlChars.Quote
        Dim LasteQuote As String = ControlChars.Quote
        ' The appended space ensures both inner scans find a stop character before the string
        ' ends.
        ss1 = ss1 & " "
        Dim v開始位置 As Integer = 0
        For i As Integer = 1 To Len(ss1) - 1
            Dim ss字 As String = Mid(ss1, i, 1)
            Dim ss字上 As String = Mid(ss1, i + 1, 1).ToUpper
            Dim v終了位置 As Integer = i + 1
            If i + 2 <= Len(ss1) Then
                For ii As Integer = i + 2 To Len(ss1)
                    v終了位置 = ii
                    Dim sspp As String
                    sspp = Mid(ss1, ii, 1)
                    If ("0" <= sspp And sspp <= "9") _
                        Or sspp = "-" Or sspp = "/" Or sspp = " " Or sspp = "　" _
                        Or sspp = LasteQuote Then

                        ii = Len(ss1)
                    Else
                        ss字上 = ss字上 & sspp.ToUpper

                    End If
                Next
            End If

            Dim v開始pos As Integer = i
            If ss字 = "/" Then
                For ii As Integer = v終了位置 + 1 To Len(ss1)
                    Dim s2 As String = Mid(ss1, ii, 1)
                    If s2 = "/" Or s2 = " " Or s2 = "　" Then
                        v開始pos = ii - 1
                        ii = Len(ss1)
                    End If
                Next
                If v開始pos < v終了位置 Then
                    v開始pos = v終了位置 - 1
                End If

                If Len(ss字上) >= 2 Then
                    If Mid(ss字上, Len(ss字上), 1) = "=" Then
                        ss字上 = Mid(ss字上, 1, Len(ss字上) - 1)
                    End If
                End If

                ' For "/S50  ", v終了位置 is 3 and v開始pos is 4, so 見計 is "50". The two extra spaces
                ' keep Mid in range when the value ends the string.
                Dim 見計 As String = Mid(ss1 & "  ", v終了位置, v開始pos - v終了位置 + 1)
                Dim 結界有り As Boolean = False
                If Len(見計) >= 2 Then

                    For ss As Integer = 1 To Len(見計)

                        Dim s8 As String
                        s8 = Mid(見計, ss, 1)
                        If s8 = ":" Then
                            結界有り = True
                            ss = 100000
                        End If

                    Next
                End If

                ' Names starting with 専 are screened first, and an unknown one ends the program.
                If Mid(ss字上, 1, 1) = "専" Then _
                    整理_専用チェック(ss1, ss字上, i)
                Dim QQW As String = ss字上.ToUpper
                ' Names were upper-cased above, so Latin option names match in any case, e.g.
                ' /mute or /ns.
                Select Case QQW
                    Case "SEC", "再生秒", "秒"
                        Dim c As Integer
                        Try
                            ' Val reads the leading number, and the Double is converted to
                            ' Integer. A value too large throws and falls back to 15, e.g.
                            ' /秒99999999999. Zero, negative or no digits give 1.
                            c = Val(見計)   '時間
                            Dim p As Integer = 0
                            If c <= 0 Then c = 1
                        Catch X As Exception
                            c = 15
                        End Try

                        _durationSeconds = c


                    Case "透明度", "H"
                        Dim c As Integer
                        Try
                            c = Val(見計)
                            ' Clamped to 5..100, e.g. /H2 gives 5 and /H150 gives 100. Overflow
                            ' gives 75.
                            If c < 5 Then c = 5
                            If c > 100 Then c = 100

                        Catch X As Exception
                            c = 75
                        End Try
                        _opacityPercent = c


                    Case "大きさ", "S"
                        Dim c As Integer
                        Try
                            c = Val(見計)
                            ' Clamped to 10..100. Overflow gives 75.
                            If c < 10 Then c = 10
                            If c > 100 Then c = 100

                        Catch X As Exception
                            c = 75
                        End Try
                        _sizePercent = c


                    Case "位置X", "X"
                        Dim c As Integer
                        Try
                            c = Val(見計)
                            ' A "-" stops the name but stays in the value, so /X-5 reads -5 and is
                            ' clamped to 0.
                            If c < 0 Then c = 0
                            If c > 100 Then c = 100
                        Catch X As Exception
                            c = 50
                        End Try
                        _positionXPercent = c


                    Case "位置Y", "Y"
                        Dim c As Integer
                        Try
                            c = Val(見計)
                            If c < 0 Then c = 0
                            If c > 100 Then c = 100

                        Catch X As Exception
                            c = 50
                        End Try
                        _positionYPercent = c


                    ' WA and SB set the same flag in opposite ways, so the later option on the
                    ' line wins.
                    Case "範囲タスクバー除く", "WA"

                        _excludeTaskbar = True


                    Case "範囲全体", "範囲タスクバー含む", "SB"

                        _excludeTaskbar = False


                    Case "元型サイズ", "NORMALSIZE", "NS"

                        _normalSize = True


                    Case "ミュート", "MUTE"
                        _muted = True


                    ' Same rules as the duration, so a start of 0 seconds is stored as 1 and
                    ' overflow as 15.
                    Case "開始秒", "MSSEC"
                        Dim c As Integer
                        Try
                            c = Val(見計)   '時間
                            Dim p As Integer = 0
                            If c <= 0 Then c = 1
                        Catch X As Exception
                            c = 15
                        End Try
                        _startSeconds = c
                End Select
            End If

        Next

    End Sub
    ''' <summary>
    ''' Lets only the listed names through and ends the program with a message for any other. The
    ''' character after the slash must itself be 専 for the check to apply.
    ''' </summary>
    Private Sub 整理_専用チェック(ByVal ss1 As String, ByVal ss字上 As String, ByVal i As Integer)
        Dim ss As String = Microsoft.VisualBasic.Mid(ss1, i + 1, 1)
        If ss = "専" Then
            Select Case ss字上
                Case "", "専用短時動画再生", "専用短時動画", "専用短時D", "専用短時Ｄ", _
                "専短時動", "専短時Ｄ", "専短時D", "専短動"
                Case Else
                    Dim 実行ファイル名 As String = IO.Path.GetFileName(Application.ExecutablePath)

                    ' Armed so the program also ends about 5 seconds later if the message box
                    ' stays open.
                    ExitTimer.Interval = 5000
                    ExitTimer.Enabled = True
                    MsgBox(ss1 + vbCrLf + "このコマンドラインオプションは" + vbCrLf + _
                           "「" + 実行ファイル名 + "」専用でないのが明白なので使用できません")
                    End
            End Select
        End If
    End Sub

    ''' <summary>
    ''' After startup, returning the form to normal size, as when restoring it from the minimized
    ''' state that closing produces, ends the program.
    ''' </summary>
    Private Sub MainForm_SizeChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.SizeChanged

        If 最初がスタートアップである = True Then
            Return
        End If
        If Me.WindowState = FormWindowState.Normal Then
            ExitApplication()
        End If
    End Sub
    Private Sub ExitApplication()
        End
    End Sub


    ''' <summary>
    ''' A tick of ExitTimer ends the program, so enabling the timer anywhere schedules an exit after
    ''' its Interval.
    ''' </summary>
    Private Sub PlayTimer_Tick(ByVal sender As System.Object,
               ByVal e As System.EventArgs) Handles ExitTimer.Tick
        ExitApplication()
    End Sub

End Class
End Namespace

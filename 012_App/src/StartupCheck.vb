' Decides at startup whether to continue, by running a test executable and checking flag files in
' the program folder. An existing OK flag skips the test. Otherwise the test runs and blocks until
' it exits, and an OK flag created by it leads to an explanation message. Without that flag the
' user chooses whether to continue. Refusing, a missing test executable or a failing one deletes
' the test flag file and ends the program.
Imports System.IO
Module StartupCheck
    Private Chudan_Flag As String = Application.StartupPath & "\調査中断.Flag"
    Public _startupOkFlagPath As String = Application.StartupPath & "\起動OK.Flag"
    Private Shiken_EXE As String = Application.StartupPath & "\EXE色々\各EXE起動試験.exe"
    Public _elapsedTicks As Long = 0

    Public Sub RunStartupCheck()
        Dim Kotae As MsgBoxResult
        Dim Msg As String
        Dim TestFlag As String = AppState.AppDataFolder & "\TestFile.Flag"
        If Not File.Exists(Shiken_EXE) Then
            MsgBox("「起動時刻管理\EXE色々\各EXE起動試験.exe」が見つからないので実行できません")
        Else
            If File.Exists(_startupOkFlagPath) Then
                Exit Sub
            End If
            Try
                ' Wait is True, so this call returns only after the test program exits.
                Shell(Shiken_EXE, AppWinStyle.NormalFocus, True)
            Catch ex As Exception
                MsgBox("「各EXE起動試験.exe」で問題が発生したので実行できません" & vbCrLf & "「起動時刻管理\EXE色々\各EXE起動試験.exe」が存在するか確認して下さい")
                GoTo Shuryo
            End Try
            If File.Exists(_startupOkFlagPath) Then
                Dim Setsumei As String = "実行確認のためにコンピュータの中の 画像・音楽・動画 を収集して数点を登録します。" & vbCrLf &
                    "これらを使ってサンプル動作を実行します。" & vbCrLf &
                    "収集した数点のファイルはファイル項目内にファイル名のみ登録して使い、コピーや送信などには一切使いません。" & vbCrLf &
                    "必要がなくなったら除外してもかまいません。" & vbCrLf &
                    "これらのファイル名を好きなファイル名に交換して好みの動作にカスタマイズできるので" & vbCrLf &
                    "使い方が理解できたら自由に変更してみて下さい。"
                MsgBox(Setsumei)
                Exit Sub
            End If
            Msg = "このまま実行を続けると数分固まったり異常動作したりする可能性があるので動作は保証しません" & vbCrLf & vbCrLf & "EXEファイル不備のまま実行を続けますか" & vbCrLf
            ' The interrupt flag file changes only the wording of the question.
            If File.Exists(Chudan_Flag) Then
                Msg = "「各EXE起動試験.exe」を中断しました" & vbCrLf & "このまま実行を続けると数分固まったり異常動作したりする可能性があるので動作は保証しません" & vbCrLf & vbCrLf & "EXEファイル不備のまま実行を続けますか" & vbCrLf
            End If
            Kotae = AppState.ShowMessage(Msg, MsgBoxStyle.YesNo)
            ' Any answer other than No lets startup continue.
            If Kotae <> MsgBoxResult.No Then
                Exit Sub
            End If
        End If
Shuryo:
        If File.Exists(TestFlag) Then
            File.Delete(TestFlag)
        End If
        End
    End Sub
End Module

' Counts down about forty seconds and then hibernates the machine, but cancels and exits if the
' cursor moves or text is typed. Load runs StartupCheckForm modally and then starts
' CountdownTimer. Each tick lowers SecondsLeft once per change of the clock's second and compares
' the cursor with OldPoint. Every exit path ends the process with End, including closing the form.
Option Strict On
Imports System.Runtime.InteropServices

Public Class HibernateForm
    '休止を実行するDLL(32bit用)
    <DllImport("Powrprof.dll", SetLastError:=True, CallingConvention:=CallingConvention.StdCall, Charset:=CharSet.Auto, EntryPoint:="SetSuspendState")> _
    Private Overloads Shared Function SetSuspendState(ByVal Hibernate As Integer, ByVal ForceCritical As Integer, ByVal DisableWakeEvent As Integer) As Long
    End Function

    Dim StartTime As Date

    Dim SecondOld As Long  'タイマ前回回数保持用

    ''' <summary>
    ''' Stays True until Load has set focus and started the timer, so text changes during startup
    ''' don't trigger the cancel in SuspendTextBox_TextChanged.
    ''' </summary>
    Dim StartFlg As Boolean = True  'カーソル移動による休止キャンセルを無効にするフラグ

    Dim SecOld As Integer  'Tick回数(1秒カウント)初期化用

    Dim SecNow As Integer  '現在秒

    ''' <summary>
    ''' The first counted second lowers it to 40, so 40 is the first value shown.
    ''' </summary>
    Dim SecondsLeft As Integer = 41  'Form内で表示するカウント数

    ''' <summary>
    ''' Captured when the form instance is created; any later cursor position that differs from it
    ''' cancels hibernation.
    ''' </summary>
    Dim OldPoint As System.Drawing.Point = System.Windows.Forms.Cursor.Position
    Dim ExeFlg As Boolean = False

    Public Sub New()

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。

    End Sub
    Private Sub HibernateForm_FormClosing(ByVal sender As Object, _
                                    ByVal e As System.Windows.Forms.FormClosingEventArgs) _
                                    Handles MyBase.FormClosing

        End 'フォームを閉じるとアプリケーション終了

    End Sub

    Private Sub HibernateForm_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        'フォーム表示
        Me.Show()

        '起動動作確認ウィンドウ表示
        Dim newForm As New StartupCheckForm

        ' Blocks until the check form closes; if that form ends the process, the countdown never
        ' starts.
        newForm.ShowDialog()    'モーダル

        '非表示のフォームも正常に表示モードに戻して使用
        Me.WindowState = FormWindowState.Normal

        SuspendTextBox.Focus()

        CountdownTimer.Enabled = True

        StartFlg = False

    End Sub

    Private Sub HibernateNow()
        '休止コマンド実行
        Me.Hide()   '休止実行時にはForm非表示

        ' The arguments request hibernation rather than sleep and leave wake events enabled; the
        ' return value is ignored, and End exits once the call returns.
        SetSuspendState(1, 1, 0)

        End     'ｱﾌﾟﾘｹｰｼｮﾝ終了
    End Sub

    Private Sub CountdownTimer_Tick(sender As System.Object, e As System.EventArgs) Handles CountdownTimer.Tick

        ' Counting follows changes of the clock's second rather than ticks, so a timer firing
        ' several times per second still decrements only once per second.
        SecNow = Now.Second    '現在秒取得

        If SecOld = SecNow Then    '今回秒と前回秒が等しければカウントアップなし
            Exit Sub
        End If

        SecOld = SecNow    '今回秒を前回秒に更新

        SecondsLeft = SecondsLeft - 1    'カウント数(減算)
        Dim showCount As Boolean = False

        ' From 40 only multiples of five are shown (40, 35 … 20). From 19 to 10 only even values
        ' are shown (18, 16 … 10). Below 10 every value is shown.
        If SecondsLeft >= 20 Then   '残り設定数が20秒以上の時は5秒毎表示
            If SecondsLeft Mod 5 = 0 Then
                showCount = True
            End If
        ElseIf SecondsLeft >= 10 Then  '残り設定数が10秒以上(20未満)の時は2秒毎表示
            If SecondsLeft Mod 2 = 0 Then
                showCount = True
            End If
        Else
            showCount = True
        End If

        'カーソルが移動した時は休止をキャンセルする
        Dim NewPoint As System.Drawing.Point = System.Windows.Forms.Cursor.Position
        ' Checked before the display, so movement cancels even on seconds whose count is not
        ' shown.
        If OldPoint <> NewPoint Then
            GoTo CancelHibernation
        End If

        '残り時間表示(rest)
        If showCount = True Then
            CountdownLabel.Text = "あと " & CStr(SecondsLeft) & "秒で休止予定"
            Application.DoEvents()
        End If

        '休止処理
        If SecondsLeft = 0 Then
            CountdownTimer.Enabled = False
            CountdownLabel.Text = "休止を実行します"
            CountdownLabel.Refresh()

            ' 150 waits of 20 ms give about three seconds in which the message stays visible and
            ' cursor movement can still cancel.
            For i As Integer = 1 To 150
                '休止を実行中にマウスカーソルが移った時は休止を中止する
                Dim NowPoint As System.Drawing.Point = System.Windows.Forms.Cursor.Position
                If OldPoint <> NowPoint Then
                    GoTo CancelHibernation
                End If

                Threading.Thread.Sleep(20)   '待機(ﾒｯｾｰｼﾞ表示用)
                Application.DoEvents()
            Next

            '表示を消してから休止にする
            Me.Hide()

            HibernateNow()   '休止処理実行

            ExeFlg = True   'フォーム閉じる非表示
        End If

        GoTo TickEnd

        '休止ｷｬﾝｾﾙの場合、ここに移行
CancelHibernation:
        CountdownTimer.Enabled = False
        CountdownLabel.Text = "休止をｷｬﾝｾﾙします"
        CountdownLabel.Refresh()
        Application.DoEvents()

        Threading.Thread.Sleep(2000)
        Me.Hide()

        End     'ｱﾌﾟﾘｹｰｼｮﾝ終了

TickEnd:

    End Sub

    Private Sub SuspendTextBox_TextChanged(sender As System.Object, _
                                     e As System.EventArgs) Handles SuspendTextBox.TextChanged

        'フォーム初期起動時は何もしない(無限ループ防止)
        If StartFlg Then
            Exit Sub
        End If

        CountdownLabel.Text = "休止をｷｬﾝｾﾙします"
        CountdownLabel.Refresh()
        Application.DoEvents()

        ' Any typing after startup cancels: the message shows for one second, then End exits
        ' without hibernating.
        Threading.Thread.Sleep(1000)

        End     'ｱﾌﾟﾘｹｰｼｮﾝ終了

    End Sub
End Class

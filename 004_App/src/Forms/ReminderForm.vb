' Shows a reminder window whose background follows the timer window's ending label, and clicking
' or closing it ends the whole program. Loading it moves KitchenTimerForm, not this form, to the
' centre of the primary screen's working area.
Namespace Forms
Public Class ReminderForm

    ''' <summary>
    ''' End stops the process at once, so closing this window by any means also takes down the timer
    ''' window.
    ''' </summary>
    Private Sub ReminderForm_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        End
    End Sub

    Private Sub ReminderForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        'Screen座標[そのモニタのスクリーン範囲]（タスクバー除く）
        Dim workingArea As Rectangle = My.Computer.Screen.WorkingArea

        '開始位置
        Dim X_Point As Integer = workingArea.Width - KitchenTimerForm.Width
        Dim Y_Point As Integer = workingArea.Height - KitchenTimerForm.Height

        ' Half the leftover space centres the form; e.g. a 1920-wide area and a 400-wide form give
        ' X = 760.
        X_Point = CInt(X_Point / 2)
        Y_Point = CInt(Y_Point / 2)

        KitchenTimerForm.Left = X_Point
        KitchenTimerForm.Top = Y_Point
        KitchenTimerForm.Refresh()
    End Sub

    ''' <summary>
    ''' Both the form surface and TimeLabel react, so a click on either one dismisses the reminder.
    ''' </summary>
    Private Sub ReminderForm_MouseDown(sender As Object, e As MouseEventArgs) Handles Me.MouseDown, TimeLabel.MouseDown
        Me.Close()
        KitchenTimerForm.Close()
        End
    End Sub

    ''' <summary>
    ''' Copies EndingLabel's colour every tick (default 100 ms), so the flashing follows the main
    ''' window.
    ''' </summary>
    Private Sub ReminderTimer_Tick(sender As Object, e As EventArgs) Handles ReminderTimer.Tick
        'TIMERからの点滅
        Me.BackColor = KitchenTimerForm.EndingLabel.BackColor
    End Sub
End Class
End Namespace

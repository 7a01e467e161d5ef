''' <summary>
''' Shows a small three-button prompt (continue, suspend or exit), placed beside the main window or
''' in the bottom-right of the working area, and moves the cursor onto the continue button. The
''' mouse-move handlers and the idle timer share the cursor baseline and AppState.IsPlaying. When
''' the timer fires it either highlights the suggested choice and sets run state 1, or, without a
''' large move, marks the application as exiting; either way it then closes the form. Each button
''' stops the timer before acting, so its click and the tick do not both decide the outcome.
''' ContinueButton calls ResumeApp and SuspendButton calls SuspendApp. These toggle the same
''' main-window controls and timers in opposite directions and set SharedState2.ReservedCode to 0 or
''' 1, which Shown reads to choose positions.
''' </summary>
Public Class ExitConfirmForm

    Dim _fontScale As Single = AppState.MainFormInstance._fontScale ' the main window's scales, as its other dialogs take them
    Dim _sizeScale As Single = AppState.MainFormInstance.ScaleFactor
    ''' <summary>
    ''' Set by FormClosed on every close, whichever path closed the dialog, so it tells only that
    ''' the dialog has gone, not which choice was made.
    ''' </summary>
    Public _exitRequested As Boolean
    ''' <summary>
    ''' Read once in Shown: when True and the program is not loaded, the dialog goes to the
    ''' bottom-right corner of the working area instead of beside the main window.
    ''' </summary>
    Public _pinnedToCorner As Boolean
    Private _moveThreshold As Integer = 50 ' pixels of cursor travel that count as a move (value inferred; README)
    '表示時のマウス位置を保存
    Public _lastCursorPosition As Point
    ''' <summary>
    ''' Counted only by CheckMouseMovement, once for each move right of x 200 that passes half the
    ''' threshold.
    ''' </summary>
    Private _moveCount As Integer
    ''' <summary>
    ''' Set only by DetectLargeMovement and never cleared in this class; once True, the tick no
    ''' longer marks the application as exiting.
    ''' </summary>
    Private _cancelDetected As Boolean
    ''' <summary>
    ''' Re-entry guard for ApplyScale.
    ''' </summary>
    Private _isScaling As Boolean
    ''' <summary>
    ''' フォームが閉じられた時
    ''' </summary>
    Private Sub ExitConfirmForm_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

        '閉じられた時にフラグをオン
        _exitRequested = True

    End Sub
    ''' <summary>
    ''' 終了画面表示開始時に呼ばれる
    ''' </summary>
    Private Sub ExitConfirmForm_Shown(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Shown

        ' Always True, so the ReservedCode and _pinnedToCorner checks below run whether or not the
        ' program is silent.
        Dim forceReposition As Boolean = True

        'マウスカーソル位置を保存
        _lastCursorPosition = Cursor.Position

        ' When loaded, the idle timer is stopped here, so the dialog then closes only through a
        ' button.
        If AppState.IsLoaded Then
            IdleTimer.Enabled = False
        End If

        ' Khaki pre-marks the suggested choice: suspend when MinimizeOnStart is set (SuspendApp
        ' sets it), otherwise continue.
        If AppState.MinimizeOnStart Then
            SuspendButton.BackColor = System.Drawing.Color.Khaki
        Else
            ContinueButton.BackColor = System.Drawing.Color.Khaki
        End If

        Dim workArea As Rectangle
        Dim posX As Integer
        Dim posY As Integer
        Dim cursorX As Integer
        Dim cursorY As Integer

        With AppState.MainFormInstance
            ' ReservedCode 1, set by SuspendApp, leaves the main window where it is; 0, set by
            ' ResumeApp, restores its saved position.
            Select Case SharedState2.ReservedCode
                Case 1
                Case 0

                    'ウィンドウ全体が画面外にはみ出すなら中央に表示
                    If ._savedWidth + ._savedLeft >= AppState.WorkAreaWidth Or ._savedHeight + ._savedTop >= AppState.WorkAreaHeight Then

                        ' Example: work area 1920 wide, saved width 800 at left 1200 gives a right
                        ' edge of 2000, which is at least 1920, so left becomes 960 - 400 = 560;
                        ' top is centred the same way.
                        ._savedLeft = CInt(AppState.WorkAreaWidth / 2 - ._savedWidth / 2)
                        ._savedTop = CInt(AppState.WorkAreaHeight / 2 - ._savedHeight / 2)
                    End If

                    '範囲内にあるなら指定位置に表示
                    Try
                        ' If setting the location throws, the window falls back to the top-left
                        ' corner.
                        .Location = New Point(._savedLeft, ._savedTop)
                    Catch ex As Exception
                        .Location = New Point(0, 0)
                    End Try
                    .Refresh()
            End Select
            .Refresh()
        End With

        ' Scale first, because posX and posY below use the scaled Width and Height.
        Call ApplyScale()

        workArea = My.Computer.Screen.WorkingArea

        ' Loaded: bottom-right corner of the working area; otherwise the dialog's right edge lines
        ' up with the main window's right edge, at its top.
        If AppState.IsLoaded Then

            posX = workArea.Right - Me.Width
            posY = workArea.Bottom - Me.Height

        Else

            posX = AppState.MainFormInstance.Left + AppState.MainFormInstance.Width - Me.Width
            posY = AppState.MainFormInstance.Top

            If AppState.IsSilent Or forceReposition Then

                ' After a suspend the main window is hidden, so the dialog goes to the corner
                ' instead.
                If SharedState2.ReservedCode = 1 Then

                    posX = workArea.Right - Me.Width
                    posY = workArea.Bottom - Me.Height

                End If

                If Me._pinnedToCorner Then

                    posX = workArea.Right - Me.Width
                    posY = workArea.Bottom - Me.Height
                End If
            End If

        End If

        'ディスプレイの外にはみ出した場合表示可能な右端に移動する
        If posX + Me.Width > AppState.WorkAreaWidth Then posX = AppState.WorkAreaWidth - Me.Width

        ' Only the right edge was clamped: e.g. WorkAreaWidth 1920, width 320, posX 1700 becomes
        ' 1600; posY is never adjusted.
        Me.Location = New Point(posX, posY)

        ' Centre of the continue button: the form's position plus the button's offset and half its
        ' size, e.g. posX 1000 with the 1.0-scale layout gives 1000 + 16 + 40 = 1056.
        cursorX = CInt(posX + ContinueButton.Left + ContinueButton.Width / 2)
        cursorY = CInt(posY + ContinueButton.Top + ContinueButton.Height / 2)

        Cursor.Position = New Point(cursorX, cursorY)

        ' Orange is the colour the tick and ExitButton_Click use for exit; here it is shown up
        ' front when the main window is minimised and the program is not loaded.
        If My.Forms.MainForm.WindowState = FormWindowState.Minimized Then
            If Not AppState.IsLoaded Then
                ExitButton.BackColor = System.Drawing.Color.Orange
                ExitButton.Refresh()
            End If
        End If

        System.Threading.Thread.Sleep(100)
        Application.DoEvents() ' Mono: the window manager places the dialog after the jump; the mouse events that this raises land before the baseline

        '命令実行後マウスカーソル位置を保存
        _lastCursorPosition = Cursor.Position
        ' Mouse-move handlers that ran during DoEvents may have set IsPlaying; clearing it
        ' together with the new baseline means only movement after this point counts as activity.
        AppState.IsPlaying = False

    End Sub
    ''' <summary>
    ''' 終了および継続画面で終了ボタンが押されたとき
    ''' </summary>
    Private Sub ExitButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ExitButton.Click

        ' Stopping the timer first keeps the tick's own outcome from following this click.
        IdleTimer.Enabled = False
        Me.SuspendButton.BackColor = Control.DefaultBackColor
        Me.SuspendButton.Refresh()
        Me.ExitButton.BackColor = System.Drawing.Color.Orange
        Me.ExitButton.Refresh()
        Me.ContinueButton.BackColor = Control.DefaultBackColor
        Me.ContinueButton.Refresh()

        AppState.CpuGadgetInstance.AllowClose = True

        If AppState.MainFormInstance._isReadOnly Then
            AppState.MainFormInstance.HelpFormInstance.close()
        End If

        AppState.MainFormInstance.Hide()

        ' The Refresh calls above paint synchronously, so the pause leaves the orange highlight
        ' visible before the dialog closes.
        System.Threading.Thread.Sleep(200)

        ' IsExiting is raised only after the main window is hidden; Close then fires FormClosed,
        ' which sets _exitRequested.
        AppState.IsExiting = True
        Me.Close()

    End Sub
    ''' <summary>
    ''' 終了および継続画面で継続ボタンが押されたとき
    ''' </summary>
    Private Sub ContinueButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ContinueButton.Click

        IdleTimer.Enabled = False
        Me.SuspendButton.BackColor = Control.DefaultBackColor
        Me.SuspendButton.Refresh()
        Me.ContinueButton.BackColor = System.Drawing.Color.Yellow
        Me.ContinueButton.Refresh()
        Me.ExitButton.BackColor = Control.DefaultBackColor
        Me.ExitButton.Refresh()

        ' ResumeApp runs before Close, so the main window is back before the dialog goes.
        Call ResumeApp()

        Me.Close()

    End Sub
    ''' <summary>
    ''' 実行を再開する
    ''' </summary>
    Public Sub ResumeApp()

        ' Mirror of SuspendApp: re-enables the same five main-window controls it disabled.
        With AppState.MainFormInstance
            .MainTabControl.Enabled = True
            .Button継続.Enabled = True
            .Button機能停止.Enabled = True
            .btfast.Enabled = True
            .Button軽微作業.Enabled = True
        End With

        System.Threading.Thread.Sleep(200)

        ' Run state 0 here; the tick uses 1, and SuspendApp and DetectLargeMovement use 2.
        AppState.MainFormInstance.SetRunState(0)
        ' SuspendApp sets MinimizeOnStart, so after a suspend this block restarts the three timers
        ' it stopped, refreshes the schedule and shows the hidden windows.
        If AppState.MinimizeOnStart Then
            AppState.MinimizeOnStart = False
            With AppState.MainFormInstance
                .CheckTimer.Enabled = True
                .RefreshTimer.Enabled = True
                .ClockTimer.Enabled = True

                '目に見える設定を即座に更新する
                .RefreshSchedule3()

                .Show()
            End With
            ' The gadget follows IsAccentVisible rather than being shown unconditionally.
            If AppState.IsAccentVisible Then
                AppState.CpuGadgetInstance.Show()
            Else
                AppState.CpuGadgetInstance.Hide()
            End If
            With AppState.MainFormInstance
                .Button継続.Refresh()
                .Button機能停止.Refresh()
                .btfast.Refresh()
                .Button軽微作業.Refresh()
            End With
            With My.Forms.MainForm
                ' In silent mode SuspendApp minimised MainForm rather than hiding it; here it is
                ' shown, restored to Normal and repainted.
                If AppState.IsSilent = True Then
                    .ShowInTaskbar = True
                End If
                .Show()
                .WindowState = FormWindowState.Normal
                .PictureBoxD.Refresh()
                .LabelTitle.Refresh()
                .LabelTitleSmall.Refresh()
                .Refresh()
            End With
        End If

        ' These steps run on every resume, whether or not the block above ran: show, restore,
        ' centre and full opacity.
        AppState.MainFormInstance.Show()
        AppState.MainFormInstance.WindowState = FormWindowState.Normal
        AppState.MainFormInstance.CenterOnScreen()

        ' Clearing ReservedCode makes the next Shown restore the main window's saved position and
        ' stop forcing the dialog into the corner.
        SharedState2.ReservedCode = 0

        AppState.IsExiting = False

        AppState.MainFormInstance.Opacity = 1

    End Sub
    ''' <summary>
    ''' 継続ボタンにフォーカスを与える
    ''' </summary>
    Private Sub ContinueButton_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles ContinueButton.MouseEnter

        ' Keyboard focus follows the hovered button, so a key press such as Space acts on the
        ' button under the cursor.
        With Me.ContinueButton
            If Not .Focused Then
                .Focus()
            End If
        End With

    End Sub
    ''' <summary>
    ''' 終了ボタンにフォーカスを与える
    ''' </summary>
    Private Sub ExitButton_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles ExitButton.MouseEnter

        With Me.ExitButton
            If Not .Focused Then
                .Focus()
            End If
        End With

    End Sub
    ''' <summary>
    ''' 機能停止ボタンにフォーカスを与える
    ''' </summary>
    Private Sub SuspendButton_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles SuspendButton.MouseEnter

        With Me.SuspendButton
            If Not .Focused Then
                .Focus()
            End If
        End With

    End Sub
    ''' <summary>
    ''' Its signature matches EventHandler, so it can be attached to any plain control event to move
    ''' focus back to the form.
    ''' </summary>
    Private Sub FocusForm(ByVal sender As Object, ByVal e As System.EventArgs)

        Me.Focus()

    End Sub
    ''' <summary>
    ''' マウスカーソルの移動量を調べる
    ''' </summary>
    Private Sub CheckMouseMovement()

        Dim cr As Point = Cursor.Position

        Dim diffX As Integer = Math.Abs(Me._lastCursorPosition.X - cr.X)
        Dim diffY As Integer = Math.Abs(Me._lastCursorPosition.Y - cr.Y)

        ' Manhattan distance from the baseline against half the threshold: with 50, a move of 10
        ' right and 10 down (20) is ignored, while 15 and 15 (30) counts.
        If diffX + diffY < Me._moveThreshold / 2 Then

            Return

        Else

            ' Screen x: a counted move ending within 200 pixels of the left edge clears IsPlaying.
            ' The form and SuspendButton handlers set it back to True right after, so this case
            ' only persists for moves over ContinueButton.
            If cr.X < 200 Then

                AppState.IsPlaying = False

            Else
                AppState.IsPlaying = True
                Me._moveCount += 1

            End If
        End If

    End Sub
    ''' <summary>
    ''' 終了中止ダイアログのタイマー処理
    ''' </summary>
    Private Sub IdleTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles IdleTimer.Tick

        ' Recent movement highlights the suggested choice yellow (suspend when MinimizeOnStart is
        ' set, otherwise continue) and sets run state 1.
        If AppState.IsPlaying Then

            If AppState.MinimizeOnStart Then

                SuspendButton.BackColor = System.Drawing.Color.Yellow
                SuspendButton.Refresh()
                ContinueButton.BackColor = Control.DefaultBackColor
                ContinueButton.Refresh()
                ExitButton.BackColor = Control.DefaultBackColor
                ExitButton.Refresh()

            Else

                SuspendButton.BackColor = Control.DefaultBackColor
                SuspendButton.Refresh()
                ContinueButton.BackColor = System.Drawing.Color.Yellow
                ContinueButton.Refresh()
                ExitButton.BackColor = Control.DefaultBackColor
                ExitButton.Refresh()

            End If
            AppState.MainFormInstance.SetRunState(1)

        Else

            ' Without recent movement, a large move since the baseline still sets run state 2;
            ' only when none is found is exit highlighted and IsExiting raised.
            Call DetectLargeMovement()
            If Not _cancelDetected Then

                Me.SuspendButton.BackColor = Control.DefaultBackColor
                Me.SuspendButton.Refresh()
                ExitButton.BackColor = System.Drawing.Color.Orange
                ExitButton.Refresh()
                Me.ContinueButton.BackColor = Control.DefaultBackColor
                Me.ContinueButton.Refresh()
                AppState.IsExiting = True
            End If

        End If

        ' Every branch ends here: the pause keeps the highlight visible, and Close fires
        ' FormClosed, so a single tick decides the outcome.
        System.Threading.Thread.Sleep(500)

        Me.Close()

    End Sub
    ''' <summary>
    ''' マウスカーソルのおおまかな移動を検出する
    ''' </summary>
    Private Sub DetectLargeMovement()

        Dim cr As Point = Cursor.Position

        Dim diffX As Integer = Math.Abs(Me._lastCursorPosition.X - cr.X)
        Dim diffY As Integer = Math.Abs(Me._lastCursorPosition.Y - cr.Y)
        ' A cursor within 100 pixels of the screen's left edge never counts, whatever the
        ' distance.
        If cr.X < 100 Then
            Return
        End If

        ' Full threshold here versus half in CheckMouseMovement: with 50, baseline (500,400) to
        ' (530,420) gives 30 + 20 = 50, not below 50, so it counts.
        If diffX + diffY < Me._moveThreshold Then
            Return
        End If

        AppState.MainFormInstance.SetRunState(2)
        Me._cancelDetected = True

    End Sub
    ''' <summary>
    ''' 画面のすべてのコントロールの位置と大きさを倍率に合わせて設定する
    ''' </summary>
    Private Sub ApplyScale()

        If Me._isScaling = True Then
            Return
        End If

        Me._isScaling = True
        With Me

            Dim formFont As System.Drawing.Font

            ' Sizes are base pixels times _sizeScale, and CInt rounds halves to even: at 1.5 the
            ' client area becomes 456 by 160, since 160.5 rounds down.
            .ClientSize = New System.Drawing.Size(CInt(304 * _sizeScale), CInt(107 * _sizeScale))

            formFont = New System.Drawing.Font(DefaultFont.Name, 9 * _fontScale * _sizeScale)

            ' Fonts scale by _fontScale and _sizeScale together; only SuspendButton uses the
            ' smaller 10-point base.
            Me.MessageLabel.Font = New System.Drawing.Font("MS UI Gothic", 15 * _fontScale * _sizeScale, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
            Me.MessageLabel.Location = New System.Drawing.Point(CInt(12 * _sizeScale), CInt(9 * _sizeScale))
            Me.MessageLabel.Size = New System.Drawing.Size(CInt(420 * _sizeScale), CInt(30 * _sizeScale))

            Me.ExitButton.Font = New System.Drawing.Font("MS UI Gothic", 15 * _fontScale * _sizeScale, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
            ' The three buttons share one row at y 48, each 80 wide with 16 between them: continue
            ' at 16, suspend at 112, exit at 208.
            Me.ExitButton.Location = New System.Drawing.Point(CInt(208 * _sizeScale), CInt(48 * _sizeScale))
            Me.ExitButton.Size = New System.Drawing.Size(CInt(80 * _sizeScale), CInt(40 * _sizeScale))

            Me.ContinueButton.Font = New System.Drawing.Font("MS UI Gothic", 15 * _fontScale * _sizeScale, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
            Me.ContinueButton.Location = New System.Drawing.Point(CInt(16 * _sizeScale), CInt(48 * _sizeScale))
            Me.ContinueButton.Size = New System.Drawing.Size(CInt(80 * _sizeScale), CInt(40 * _sizeScale))

            Me.SuspendButton.Font = New System.Drawing.Font("MS UI Gothic", 10 * _fontScale * _sizeScale, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
            Me.SuspendButton.Location = New System.Drawing.Point(CInt(112 * _sizeScale), CInt(48 * _sizeScale))
            Me.SuspendButton.Size = New System.Drawing.Size(CInt(80 * _sizeScale), CInt(40 * _sizeScale))

        End With
        Me._isScaling = False

    End Sub
    ''' <summary>
    ''' 機能停止ボタンが押されたとき
    ''' </summary>
    Private Sub SuspendButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SuspendButton.Click

        IdleTimer.Enabled = False

        Me.SuspendButton.BackColor = System.Drawing.Color.Yellow
        Me.SuspendButton.Refresh()
        Me.ContinueButton.BackColor = Control.DefaultBackColor
        Me.ContinueButton.Refresh()

        ' SuspendApp leaves ReservedCode at 1 and MinimizeOnStart set; the next Shown and
        ' ResumeApp read both.
        SuspendApp()

        Me.Close()

    End Sub
    ''' <summary>
    ''' 機能停止を実行する
    ''' </summary>
    Public Sub SuspendApp()

        With AppState.MainFormInstance

            .MainTabControl.Enabled = False
            .Button継続.Enabled = False
            .Button機能停止.Enabled = False
            .btfast.Enabled = False
            .Button軽微作業.Enabled = False

        End With

        System.Threading.Thread.Sleep(200)

        ' Run state 2 is set before hiding; in silent mode MainForm is minimised, otherwise
        ' hidden.
        AppState.MainFormInstance.SetRunState(2)
        AppState.MainFormInstance.Hide()

        If AppState.IsSilent Then
            My.Forms.MainForm.WindowState = FormWindowState.Minimized
        Else
            My.Forms.MainForm.Hide()
        End If

        ' ReservedCode 1 makes the next Shown leave the main window in place and, when not loaded,
        ' put the dialog in the corner; MinimizeOnStart makes ResumeApp restart the timers stopped
        ' here.
        SharedState2.ReservedCode = 1

        AppState.MainFormInstance.CheckTimer.Enabled = False
        AppState.MainFormInstance.RefreshTimer.Enabled = False
        AppState.MainFormInstance.ClockTimer.Enabled = False

        AppState.MinimizeOnStart = True

        AppState.CpuGadgetInstance.Hide()

    End Sub
    Private Sub ExitConfirmForm_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove

        Call CheckMouseMovement()
        ' Set after the check, so any move over the form, even a small or left-edge one, counts as
        ' activity for the next tick.
        AppState.IsPlaying = True

    End Sub
    Private Sub ExitButton_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ExitButton.MouseMove
    End Sub
    Private Sub ContinueButton_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ContinueButton.MouseMove

        ' Only the check here, so a move over this button sets IsPlaying only when it passes half
        ' the threshold away from the left edge.
        Call CheckMouseMovement()

    End Sub
    ''' <summary>
    ''' マウスオーバーしてもタイマーは止まらない
    ''' </summary>
    Private Sub SuspendButton_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles SuspendButton.MouseMove

        ' The forced True means any move over suspend keeps the next tick from marking exit.
        Call CheckMouseMovement()
        AppState.IsPlaying = True

    End Sub
    ''' <summary>
    ''' 各ボタンの周りに枠線を描く
    ''' </summary>
    Private Sub ExitConfirmForm_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint

        ' Read live from ScaleFactor: at 1.0 each frame line is 7.5 wide, centred 3 pixels outside
        ' the button, so it overlaps the button's edge by 0.75 pixels; green, orange and red mark
        ' continue, suspend and exit.
        Dim penWidth As Single = AppState.MainFormInstance.ScaleFactor * 5 * 1.5
        Dim margin As Single = AppState.MainFormInstance.ScaleFactor * 2 * 1.5

        With Me.ContinueButton

            Using framePen As New System.Drawing.Pen(System.Drawing.Color.Green, penWidth)
                e.Graphics.DrawRectangle(framePen,
                      .Left - margin, .Top - margin, .Width + margin + margin - 0, .Height + margin + margin - 0)
            End Using
        End With

        With Me.SuspendButton

            Using framePen As New System.Drawing.Pen(System.Drawing.Color.Orange, penWidth)
                e.Graphics.DrawRectangle(framePen,
                      .Left - margin, .Top - margin, .Width + margin + margin - 0, .Height + margin + margin - 0)
            End Using
        End With

        With Me.ExitButton

            Using framePen As New System.Drawing.Pen(System.Drawing.Color.Red, penWidth)
                e.Graphics.DrawRectangle(framePen,
                      .Left - margin, .Top - margin, .Width + margin + margin - 0, .Height + margin + margin - 0)
            End Using
        End With

    End Sub

End Class

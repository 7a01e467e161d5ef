' Runs a small, nearly invisible form that stands in the taskbar for the form held in
' MainFormInstance. Its Load handler starts the application and parks itself off-screen at
' near-zero opacity. Its SizeChanged handler turns taskbar minimize and restore actions into
' hiding or showing that main form. SharedState2.WindowStateCode and ReservedCode carry state
' between these handlers, and static flags block re-entry. FormClosing asks for confirmation and
' can cancel the close; FormClosed then saves settings and ends the process.
Option Explicit On 
Option Strict On
Imports App.AppState

Public Class MainForm

    '変数
    Private 小_Size As System.Drawing.Size = Me.Size

    ''' <summary>
    ''' Despite its name, this stays True until the end of the Load handler; SizeChanged ignores
    ''' every size change while it is True, so the off-screen placement during startup never reaches
    ''' the show/hide logic.
    ''' </summary>
    Public IsLoaded As Boolean = True

    ''' <summary>
    ''' Re-entry guard for init_タスクバーアイコン: its ClientSize change raises SizeChanged, which can call
    ''' it again.
    ''' </summary>
    Private c作業中 As Boolean = False

    ''' <summary>
    ''' Fonts owned by this form; init_タスクバーアイコン replaces each one and disposes the previous font
    ''' only after the label already holds the new one.
    ''' </summary>
    Private cLabelTitleFont As System.Drawing.Font = Nothing
    Private cLabelTitleSmallFont As System.Drawing.Font = Nothing

    '初期化

    Public Sub New()

        '上記呼び出しはデザイナーで必要です。
        InitializeComponent()

    End Sub

    Private Sub Form5_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed

        Dim 音を鳴らす As Boolean = True

        ' IsSearching acts as a run-once flag here, so the sound, tray icon disposal and
        ' ExitRequested check happen only on the first pass; when ExitRequested is set, the method
        ' returns before any settings are saved.
        If Not IsSearching Then

            IsSearching = True

            ' The local flag is True, so the sound plays whenever this branch runs; WaitToComplete
            ' blocks until it finishes, before the tray icon is disposed.
            If IsResizable Or 音を鳴らす Then

                My.Computer.Audio.Play(Global.Media.Assets.WhistleSound, AudioPlayMode.WaitToComplete)
            End If

            MainFormInstance.TrayIcon.Dispose()

            If MainFormInstance.ExitRequested Then
                Exit Sub
            End If

        End If

        ' The gadget is marked stopped before its elapsed seconds and step count are copied into
        ' shared state and written by SaveSettings.
        CpuGadgetInstance.IsStopped = True

        ElapsedSeconds = CpuGadgetInstance.ElapsedSeconds
        StepCount = CpuGadgetInstance.StepCount

        StartupSettingsInstance.SaveSettings()

        MainFormInstance.ResetState()

        終了()

    End Sub

    Private Sub Form5_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        ' System shutdown and Task Manager closes pass through uncancelled and without the
        ' confirmation dialog, as do closes while a button press is in progress.
        If e.CloseReason = CloseReason.WindowsShutDown Then
            Exit Sub
        End If
        If e.CloseReason = CloseReason.TaskManagerClosing Then
            Exit Sub
        End If

        If IsButtonPressed Then
            Exit Sub
        End If
        ' Cleared on every close that gets past the checks above, whether the rest of this handler
        ' lets the close proceed or cancels it.
        IsPlaying = False

        If MainFormInstance.ExitRequested Then
            Exit Sub
        End If

        If IsExiting Then
            Exit Sub
        End If

        ' While the main window is being restored, the close is always cancelled without asking.
        If MainFormInstance._isRestoringWindow Then
            e.Cancel = True
            Exit Sub
        End If

        ' Marks a shutdown in progress and stamps LastErrorTime; both stay set if the user
        ' confirms the exit.
        MainFormInstance._shutdownPending = True
        MainFormInstance.LastErrorTime = Now

        ' Any exception from creating or showing the dialog is swallowed, and the close then
        ' proceeds with _shutdownPending still True.
        Try

            Dim Form3IsClosing As New ExitConfirmForm

            ' The dialog is told through _pinnedToCorner whether the main window is in any state
            ' other than Normal.
            If MainFormInstance.WindowState = FormWindowState.Normal Then
                Form3IsClosing._pinnedToCorner = False

            Else
                Form3IsClosing._pinnedToCorner = True
            End If

            Form3IsClosing.ShowDialog()

            ' The dialog signals a confirmed exit by setting IsExiting; otherwise the background
            ' is refreshed, the pending flag is cleared and the close is cancelled, so the
            ' application keeps running.
            If Not IsExiting Then
                MainFormInstance.UpdateHourlyBackground()

                MainFormInstance._shutdownPending = False

                e.Cancel = True

                Exit Sub
            End If
        Catch ex As Exception

        End Try

    End Sub

    'タスクバー時の動き

    Private Sub Formタスクバー_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.GotFocus

        ' SizeChanged sets ReservedCode to 0 when it shows the main form and to 1 when it hides
        ' it, so focus raises both forms only in the shown case; a saved _startBounds is applied
        ' once, then cleared.
        If SharedState2.ReservedCode = 0 Then
            Me.BringToFront()
            MainFormInstance.BringToFront()
            If Not MainFormInstance._startBounds.IsEmpty Then MainFormInstance.Bounds = MainFormInstance._startBounds : MainFormInstance._startBounds = Rectangle.Empty
        End If
    End Sub

    Private Sub Formタスクバー_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Mono raises Load again when ShowInTaskbar below recreates the handle; .NET raises it once.
        Static loaded As Boolean
        If loaded Then Exit Sub
        loaded = True

        MainFormInstance.CreateScaledFont()

        init_タスクバーアイコン()

        MaximizeGuardInstance.Show()

        Me.Icon = System.Drawing.Icon.ExtractAssociatedIcon(Application.ExecutablePath)

        ' The stored startup state decides below whether the main form starts shown (Normal) or
        ' hidden (any other state).
        Dim 更新後の起動時WindowState As System.Windows.Forms.FormWindowState = MainWindowState

        MainFormInstance.LaunchCount = 更新後の起動時WindowState
        MainFormInstance.CheckSingleInstance()

        MainFormInstance.DetectWindowsVersion()

        ' MainHelper is shown minimized during startup and hidden again after RunStartup; a
        ' failure while showing it is ignored, but a failure while hiding it ends the process.
        Try
            MainHelper.Show()

            MainHelper.WindowState = FormWindowState.Minimized

        Catch ex As Exception

        End Try

        ' Parks the form beyond the left edge with a 32-pixel gap, e.g. Left = -232 for a 200-wide
        ' form, and with its top at the screen's bottom edge.
        Me.Left = 0 - (32) - Me.Width

        Me.Top = My.Computer.Screen.Bounds.Height

        Me.Opacity = 0.01R

        MainFormInstance.HandleFormLoad()
        MainFormInstance.RunStartup()

        ' The main timer starts only after HandleFormLoad and RunStartup have returned.
        MainFormInstance.MainTimer.Enabled = True

        Try
            MainHelper.ShowInTaskbar = False

            MainHelper.Hide()
        Catch ex As Exception

            終了()
        End Try

        Me.Show()

        ' Only in the silent case does this form get a taskbar button here and take the matching
        ' Normal or Minimized state.
        If IsSilent Then

            Me.ShowInTaskbar = True

            Select Case 更新後の起動時WindowState

                Case System.Windows.Forms.FormWindowState.Normal
                    MainFormInstance.Show()
                    Me.WindowState = System.Windows.Forms.FormWindowState.Normal

                Case Else
                    MainFormInstance.Hide()
                    Me.WindowState = System.Windows.Forms.FormWindowState.Minimized
            End Select
        Else
            Select Case 更新後の起動時WindowState

                Case System.Windows.Forms.FormWindowState.Normal
                    MainFormInstance.Show()
                Case Else
                    MainFormInstance.Hide()
            End Select
        End If

        'タスクトレイ状態隠し解除
        Select Case 更新後の起動時WindowState
            Case System.Windows.Forms.FormWindowState.Normal
                MainFormInstance.Show()
            Case Else
                MainFormInstance.Hide()
        End Select

        ' A code of 0 lets SizeChanged apply taskbar state changes; clearing IsLoaded next ends
        ' the startup phase in which SizeChanged ignores every event.
        SharedState2.WindowStateCode = 0

        Me.IsLoaded = False

        UseSoundAlert = False

        Me.PictureBoxD.Refresh()
        Me.LabelTitle.Refresh()
        Me.LabelTitleSmall.Refresh()

    End Sub

    Private Sub Formタスクバー_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.SizeChanged

        If IsLoaded Then
            Exit Sub
        End If

        ' Static across calls, this flag makes nested SizeChanged events raised by this handler's
        ' own WindowState, Show and DoEvents calls return at once, and every exit path clears it.
        Static 更新中 As Boolean = False

        If 更新中 Then
            Exit Sub
        End If
        更新中 = True

        ' Keeps the form hidden above and left of the origin on each size change, e.g. a 200 by
        ' 120 form moves to (-200, -120).
        Me.Location = New System.Drawing.Point(0 - Me.Width, 0 - Me.Height)
        Me.Opacity = 0.01R

        Me.PictureBoxD.Refresh()
        Me.LabelTitle.Refresh()
        Me.LabelTitleSmall.Refresh()

        Me.Refresh()

        ' Remembers the state from the end of the last fully handled change (initially Normal);
        ' the early-exit paths below leave it unchanged.
        Static そのときのWindowState As System.Windows.Forms.FormWindowState = System.Windows.Forms.FormWindowState.Normal

        If そのときのWindowState <> Me.WindowState Then
            If Me.WindowState = System.Windows.Forms.FormWindowState.Normal Then
                Dim 現在_Formタスクバー_Width As Integer = Me.Width
                Dim 現在_Formタスクバー_Height As Integer = Me.Height

                ' A restore to Normal re-runs the layout only for a form more than three times as
                ' wide as high, e.g. 400 by 120 (400 > 360).
                If 現在_Formタスクバー_Width > 現在_Formタスクバー_Height * 3 Then
                    init_タスクバーアイコン()
                End If

            End If
        End If

        ' Code 1 forces the form back to minimized and records the main form as hidden; the nested
        ' SizeChanged this raises returns at once because 更新中 is still True.
        If SharedState2.WindowStateCode = 1 Then

            SharedState2.ReservedCode = 1

            Me.WindowState = System.Windows.Forms.FormWindowState.Minimized

            更新中 = False

            Exit Sub
        End If

        ' Any other non-zero code reverts to the remembered state instead of showing or hiding the
        ' main form.
        If SharedState2.WindowStateCode <> 0 Then
            Me.WindowState = そのときのWindowState

            更新中 = False

            Exit Sub
        End If

        ' Code 2 stays in shared state while the main form is being shown or hidden and is reset
        ' to 0 afterwards.
        SharedState2.WindowStateCode = 2

        With MainFormInstance

            ' Normal shows and repositions the main form; minimized or maximized hides it.
            If Me.WindowState = System.Windows.Forms.FormWindowState.Normal Then
                If ._forceRedraw Then
                    '更新部分 消しておかないと残る
                    .resumeFromSuspend()
                End If

                ' AutoHide is True only while the main form is being shown here and is cleared
                ' after the block.
                .AutoHide = True

                .Show()

                .WindowState = System.Windows.Forms.FormWindowState.Normal

                SharedState2.ReservedCode = 0

                .keepFormOnScreen()

                .Refresh()  '背景色用

                ' DoEvents lets pending messages, such as paints, run before the code is reset;
                ' 更新中 is still True, so SizeChanged events raised meanwhile are dropped.
                Application.DoEvents()
            Else
                .Hide()

                SharedState2.ReservedCode = 1
            End If
        End With

        SharedState2.WindowStateCode = 0

        更新中 = False

        MainFormInstance.AutoHide = False

        そのときのWindowState = Me.WindowState
    End Sub

    Private Sub init_スプリッター()

    End Sub

    Private Sub init_タスクバーアイコン()

        If c作業中 Then
            Exit Sub
        End If
        c作業中 = True

        Dim c縮小倍率_幅に関する倍率 As Single
        Dim c縮小倍率_高さに関する倍率 As Single

        ' Every size and position uses the width factor, while the font sizes multiply both
        ' factors.
        c縮小倍率_幅に関する倍率 = MainFormInstance.ScaleFactor

        c縮小倍率_高さに関する倍率 = MainFormInstance._fontScale

        ' The client area is 192 by 122 times the width factor, e.g. 288 by 183 at 1.5.
        Me.ClientSize = New System.Drawing.Size(CInt(CSng(192) * c縮小倍率_幅に関する倍率), CInt(CSng(122) * c縮小倍率_幅に関する倍率))

        Dim Fontデフォルト As System.Drawing.Font
        Fontデフォルト = New System.Drawing.Font(DefaultFont.Name, 9.0! * c縮小倍率_高さに関する倍率 * c縮小倍率_幅に関する倍率)
        Fontデフォルト.Dispose()
        Dim 旧TitleFont As System.Drawing.Font = cLabelTitleFont
        ' The title font is 12 points times both factors, e.g. 18 points with ScaleFactor 1.5 and
        ' _fontScale 1.
        cLabelTitleFont = New System.Drawing.Font("MS UI Gothic", 12.0! * c縮小倍率_高さに関する倍率 * c縮小倍率_幅に関する倍率, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LabelTitle.Font = cLabelTitleFont
        If 旧TitleFont IsNot Nothing Then 旧TitleFont.Dispose()
        ' The title label starts 16 units left of the client edge and is 224 wide, so it overhangs
        ' 16 units on each side of the 192-unit client width, directly below the 96-high picture
        ' box.
        Me.LabelTitle.Location = New System.Drawing.Point(CInt(-16 * c縮小倍率_幅に関する倍率), CInt(96 * c縮小倍率_幅に関する倍率))
        Me.LabelTitle.Size = New System.Drawing.Size(CInt(224 * c縮小倍率_幅に関する倍率), CInt(40 * c縮小倍率_幅に関する倍率))

        Me.PictureBoxD.Location = New System.Drawing.Point(CInt(0 * c縮小倍率_幅に関する倍率), CInt(0 * c縮小倍率_幅に関する倍率))
        Me.PictureBoxD.Size = New System.Drawing.Size(Me.ClientSize.Width, CInt(96 * c縮小倍率_幅に関する倍率))

        Dim 旧SmallFont As System.Drawing.Font = cLabelTitleSmallFont
        cLabelTitleSmallFont = New System.Drawing.Font("MS UI Gothic", 12.0! * c縮小倍率_高さに関する倍率 * c縮小倍率_幅に関する倍率, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LabelTitleSmall.Font = cLabelTitleSmallFont
        If 旧SmallFont IsNot Nothing Then 旧SmallFont.Dispose()
        Me.LabelTitleSmall.Location = New System.Drawing.Point(CInt(16 * c縮小倍率_幅に関する倍率), CInt(192 * c縮小倍率_幅に関する倍率))
        Me.LabelTitleSmall.Size = New System.Drawing.Size(CInt(144 * c縮小倍率_幅に関する倍率), CInt(40 * c縮小倍率_幅に関する倍率))

        c作業中 = False

    End Sub

    ''' <summary>
    ''' The End statement stops the process at once, and no further Visual Basic code, including
    ''' form closing events, runs after it.
    ''' </summary>
    Private Sub 終了()
        End
    End Sub

End Class

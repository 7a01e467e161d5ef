' Small startup wait window that sets AppState.IsWaiting on load, scales itself to the screen
' width and the main form's text factor, and centres in the working area. A timer closes it once
' AppState reports focus or the wait ends, and closing clears the main form's 起動待ち flag.
Option Explicit On
Option Strict On

Public Class StartupWaitForm
    Public IsClosing As Boolean = False
    Private 初期済 As Boolean = False
    ''' <summary>
    ''' Read when the form is constructed, so AppState.MainFormInstance must already be set.
    ''' </summary>
    Private なまり As Single = AppState.MainFormInstance.文字倍率
    Private サイズ比 As Single = 1

    Public Sub New()

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。

    End Sub

    ''' <summary>
    ''' Lets the main form and outside callers see that the wait window is gone.
    ''' </summary>
    Private Sub Form待つ_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        AppState.MainFormInstance.起動待ち = False
        Me.IsClosing = True
    End Sub

    Private Sub Form待つ_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        AppState.IsWaiting = True

        サイズ比 = CSng(My.Computer.Screen.Bounds.Width / 1280 * 1.5)
        砂時計サイズ初期化()

        SettingsLabel.Refresh()
        WaitLabel.Refresh()

        Dim p As Integer = 0
        ' Shifts the window 150 pixels higher when the start-time log directory exists.
        If System.IO.Directory.Exists(AppState.StartTimeLogPrefix) Then p = 150

        Dim wk As System.Drawing.Rectangle = My.Computer.Screen.WorkingArea
        Me.Location = New System.Drawing.Point(CInt(wk.X + (wk.Width - Me.Width) / 2), CInt(wk.Y + (wk.Height - Me.Height) / 2 + 30 - p))

    End Sub

    Private Sub RefreshTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles RefreshTimer.Tick

        If AppState.IsFocused Then
            Me.Close()
        End If

        If AppState.IsWaiting = False Then
            Me.Close()
        End If

        If Now.Second Mod 5 = 0 Then
            Me.Refresh()
        End If

    End Sub

    Public Sub SetStatusText(ByVal s As String)
        Me.Text = "起動時刻管理　" & s
    End Sub

    Private Sub 砂時計サイズ初期化()

        If 初期済 Then Return
        初期済 = True

        ' Example: a 1920-pixel-wide screen gives サイズ比 1920/1280*1.5 = 2.25, so the client area is
        ' 382x97.
        Me.ClientSize = New System.Drawing.Size(CInt(170 * サイズ比), CInt(43 * サイズ比))

        Dim fn As New System.Drawing.Font(DefaultFont.Name, 9 * なまり * サイズ比)
        fn.Dispose()
        ' With なまり 1 and サイズ比 2.25 the label font is 22.5 points, character set 128.
        SettingsLabel.Font = New System.Drawing.Font("MS UI Gothic", 10 * なまり * サイズ比, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        SettingsLabel.Location = New System.Drawing.Point(CInt(12 * サイズ比), CInt(4 * サイズ比))
        SettingsLabel.Size = New System.Drawing.Size(CInt(146 * サイズ比), CInt(20 * サイズ比))
        WaitLabel.Font = New System.Drawing.Font("MS UI Gothic", 10 * なまり * サイズ比, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        WaitLabel.Location = New System.Drawing.Point(CInt(12 * サイズ比), CInt(24 * サイズ比))
        WaitLabel.Size = New System.Drawing.Size(CInt(146 * サイズ比), CInt(14 * サイズ比))

        初期済 = False

    End Sub

    Private Sub Form待つ_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove

    End Sub

    Private Sub Form待つ_Move(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Move

    End Sub
End Class

' Checks at load whether the window was started maximized; if so, it warns, stores Normal in
' AppState.MainWindowState and ends the whole program, otherwise it stores the state and closes
' itself.
Option Explicit On
Option Strict On

Public Class MaximizeGuardForm
    Private 窓_前 As System.Windows.Forms.FormWindowState = Me.WindowState

    Public Sub New()

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。

    End Sub

    Private Sub Form最小化読み出し_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Me.Icon = System.Drawing.Icon.ExtractAssociatedIcon(System.Windows.Forms.Application.ExecutablePath)

        窓_前 = Me.WindowState
        AppState.MainWindowState = Me.WindowState

        ' End stops the process immediately, so the Close below runs only for non-maximized
        ' starts.
        If 窓_前 = FormWindowState.Maximized Then
            MsgBox("このプログラムを最大化で起動すると、誤動作の原因になるのでおやめ下さい")
            窓_前 = FormWindowState.Normal
            AppState.MainWindowState = 窓_前
            End
        End If

        Me.Close()

    End Sub

End Class

Public Class NonRunWarningForm
    Public Sub New()

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。

    End Sub

    Private Sub Form非実行警告_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        AppState.IsWaiting = False
    End Sub

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AutoCloseTimer.Tick
        Me.Close()
    End Sub

    Private Sub Button実行する_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RunButton.Click
        ' Unchecking the main form's FirstCheckBox (実行しない) turns running back on; otherwise AutoCloseTimer
        ' closes this after 10 s with nothing changed.
        AppState.MainFormInstance.FirstCheckBox.Checked = False
        Me.Close()
    End Sub

    Private Sub Button実行しない_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NoRunButton.Click
        Me.Close()
    End Sub


End Class

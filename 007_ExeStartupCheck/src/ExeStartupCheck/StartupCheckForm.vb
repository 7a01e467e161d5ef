Option Explicit On
Option Strict On

Namespace ExeStartupCheck
''' <summary>
''' 起動動作確認クラス
''' </summary>
Public Class StartupCheckForm
    ''' <summary>
    ''' アプリケーションデータのパス
    ''' </summary>
    Private _appDataPath As String = Environment.GetFolderPath(System.Environment.SpecialFolder.ApplicationData)
    ''' <summary>
    ''' 動作確認用フラグファイル
    ''' </summary>
    Private _flagFile As String = _appDataPath + "\TestFile.Flag"

    ''' <summary>
    ''' コンストラクタ再定義
    ''' </summary>
    Public Sub New()
        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()
        ' InitializeComponent() 呼び出しの後で初期化を追加します。
    End Sub
    ''' <summary>
    ''' ロード処理
    ''' </summary>
    Private Sub StartupCheckForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        '存在しないなら終了する()
        If System.IO.File.Exists(_flagFile) = False Then
            ' Without the marker file the form closes during Load and keeps its designer opacity
            ' of 0.01, so nothing visible appears.
            Me.Close()
            Exit Sub
        End If
        '透明度を最大にする()
        Me.Opacity = 1.0R
        '自身のファイル名を取得する()
        Dim sName = System.IO.Path.GetFileName(Application.ExecutablePath)
        'タイトルに設定する()
        Me.Text = sName

        '表示する()
        Me.Show()
        ' Let the window paint before the sleep below blocks the UI thread for two seconds.
        Application.DoEvents()

        'ビープを鳴らす()
        My.Computer.Audio.PlaySystemSound( _
            System.Media.SystemSounds.Asterisk)
        'ちょっと待つ()
        System.Threading.Thread.Sleep(2000)
        'ファイルに書き込む()
        System.IO.File.WriteAllText(_flagFile, sName)
        'ビープを鳴らす()
        My.Computer.Audio.PlaySystemSound( _
            System.Media.SystemSounds.Asterisk)
        '閉じる()
        Me.Close()
        '終了する()
        End

    End Sub

End Class
End Namespace

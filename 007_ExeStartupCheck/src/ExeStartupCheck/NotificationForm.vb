' Shows a notification centered on the primary screen's working area that stays on top and closes
' itself when its timer fires. Open instances are staggered through one shared offset: Load places
' the form using the offset, then adds one step of 24, and FormClosing subtracts that step again.
' Load also scales the layout, grows the form for long messages and lengthens the timer by the
' offset. On each tick the form sets a shared end flag and closes.
Option Explicit On
Option Strict On

Namespace ExeStartupCheck
''' <summary>
''' 通知フォーム
''' </summary>
Public Class NotificationForm
    ''' <summary>
    ''' 表示位置をずらす間隔
    ''' </summary>
    Private _メッセージの行数 As Integer = 24
    ''' <summary>
    ''' 表示位置のずらし量の積算
    ''' </summary>
    Private Shared _積算 As Integer = 0
    ''' <summary>
    ''' 作業領域の横幅
    ''' </summary>
    Private _横幅 As Integer
    ''' <summary>
    ''' 作業領域の高さ
    ''' </summary>
    Private _高さ As Integer
    ''' <summary>
    ''' フォームサイズを設定したときのフラグ
    ''' </summary>
    Private _フォームサイズを設定 As Boolean = False
    ''' <summary>
    ''' フォームとフォントの倍率
    ''' </summary>
    Private _倍率 As Single = 1.0F
    ''' <summary>
    ''' フォントの縮小率
    ''' </summary>
    Private _フォント縮小率 As Single = 1.0F


    ''' <summary>
    ''' コンストラクタ再定義
    ''' </summary>
    Public Sub New()

        ' この呼び出しは、Windows フォーム デザイナーで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。

    End Sub
    ''' <summary>
    ''' 閉じるタイミング
    ''' </summary>
    Private Sub NotificationForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Undoes the step added in Load, so the shared offset stays at 24 for each instance that
        ' has loaded and not yet closed.
        _積算 -= _メッセージの行数
    End Sub
    ''' <summary>
    ''' 表示するタイミング
    ''' </summary>
    Private Sub NotificationForm_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        '作業領域を取得する()
        Dim モニタの作業領域 As Rectangle = Screen.PrimaryScreen.WorkingArea
        '作業領域の横幅を取得する()
        _横幅 = モニタの作業領域.Width
        '作業領域の高さを取得する()
        _高さ = モニタの作業領域.Height
        'フォームの幅と高さを設定する
        フォームの幅と高さを設定する()
        '座標の一時退避()
        Dim X As Integer = _積算
        ' X keeps growing with the offset, but Y wraps back by 72 up to twice. For example, an
        ' offset of 168 gives Y = 96 and then 24.
        Dim Y As Integer = _積算
        'Yが3を超えていればリセットする()
        If Y >= _メッセージの行数 * 3 Then
            Y = Y - _メッセージの行数 * 3
        End If
        'Yが3を超えていればリセットする()
        If Y >= _メッセージの行数 * 3 Then
            Y = Y - _メッセージの行数 * 3
        End If
        '座標を設定する()
        Me.Location = New Point(CInt(_横幅 / 2 - Me.Width / 2 + X), CInt(_高さ / 2 - Me.Height / 2 + Y))
        'ラベルのオートサイズを設定する()
        ラベルのオートサイズを設定する()
        '加算()
        _積算 += _メッセージの行数
        '表示時間を延ばす()
        Me.CloseTimer.Interval = CInt(Me.CloseTimer.Interval + _積算 / _メッセージの行数 * 500)
        '一番前面に表示する
        Me.MessageLabel.Refresh()
        ' The label is refreshed and the form set topmost before the timer starts, so the message
        ' is painted in front before the countdown begins.
        Me.TopMost = True
        Me.Refresh()
        'タイマー開始
        Me.CloseTimer.Enabled = True
    End Sub
    ''' <summary>
    ''' ラベルのオートサイズを設定する
    ''' </summary>
    Private Sub ラベルのオートサイズを設定する()
        Dim msg As String = Me.MessageLabel.Text
        Dim 一字 As String
        Dim 改行数 As Integer = 0
        ' Counts carriage returns only, so a message using bare line feeds is never enlarged.
        For I As Integer = 1 To Len(msg)
            一字 = Mid(msg, I, 1)
            If 一字 = ControlChars.Cr Then
                改行数 += 1
            End If
        Next I
        ' Once there are four or more breaks, the form and label both grow by one glyph height for
        ' each break beyond two. For example, 5 breaks add 3 line heights.
        If 改行数 >= 4 Then
            'MessageLabelのサイズを取得()
            Dim aFont As New Font(System.Windows.Forms.Control.DefaultFont.Name, 9.0F * _フォント縮小率 * _倍率)
            ' The throwaway bitmap only supplies a Graphics object that measures the height of one
            ' full-width character in the scaled font.
            Dim bp As New Bitmap(100, 100)
            Dim g As Graphics = Graphics.FromImage(bp)
            Dim 文字サイズ As SizeF = g.MeasureString("あ", aFont)
            g.Dispose()
            bp.Dispose()
            aFont.Dispose()
            'フォームの高さを設定する()
            Me.Height = Me.Height + CInt(Int(文字サイズ.Height * (改行数 - 2)))
            'MessageLabelの高さを設定する()
            Me.MessageLabel.Height = Me.MessageLabel.Height + CInt(Int(文字サイズ.Height * (改行数 - 2)))
            'LowerLabelを見えなくする()
            Me.LowerLabel.Visible = False
        End If
    End Sub
    ''' <summary>
    ''' CloseTimerタイマー
    ''' </summary>
    Private Sub CloseTimer_Tick(sender As Object, e As System.EventArgs) Handles CloseTimer.Tick
        '共有情報に終了の合図を送る()
        クラス共有情報.終了の合図 = True
        '閉じる()
        Me.Close()
    End Sub
    ''' <summary>
    ''' フォームの幅と高さを設定する
    ''' </summary>
    Private Sub フォームの幅と高さを設定する()
        ' Returns early while the flag is set, then clears it at the end of the method.
        If _フォームサイズを設定 = True Then
            Exit Sub
        End If
        _フォームサイズを設定 = True
        'フォームの幅と高さを倍率に合わせて変更する()
        Me.ClientSize = New Size(CInt(344.0F * _倍率), CInt(67.0F * _倍率))
        Dim 新しいフォント As New Font(System.Windows.Forms.Control.DefaultFont.Name, 9.0F * _フォント縮小率 * _倍率)
        Me.MessageLabel.Location = New Point(CInt(16.0F * _倍率), CInt(8.0F * _倍率))
        Me.MessageLabel.Size = New Size(CInt(312.0F * _倍率), CInt(56.0F * _倍率))
        Me.MessageLabel.Font = 新しいフォント
        Me.LowerLabel.Location = New Point(CInt(16.0F * _倍率), CInt(88.0F * _倍率))
        Me.LowerLabel.Size = New Size(CInt(312.0F * _倍率), CInt(16.0F * _倍率))
        Me.LowerLabel.Font = 新しいフォント
        _フォームサイズを設定 = False
    End Sub

End Class
End Namespace

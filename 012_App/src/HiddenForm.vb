' Positions and scales a nearly invisible form. On load it sizes the client area to a fixed 482 by
' 284.5, centers the form in the display working area, shows it, pauses, and then makes it opaque.
' ResizeForm and UpdateScale derive a width scale from the work area through the main form's
' fk_ritu.
Option Explicit On

Public Class HiddenForm
    Inherits System.Windows.Forms.Form

    Public IsReady As Boolean = False

    Public AutoPosition As Boolean = True

    ' Scale時の画面高さ調整
    Private フォーム差分W幅 As Integer
    Private フォーム差分W高 As Integer

    Private bナウローディン As Boolean = False  '＝処理中

    Private sfWイド As Single = 1.0
    Private sfフイドテキスト As Single = 1.0

    Private Sub FormDummy2_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Not AutoPosition Then Exit Sub

        Me.Opacity = 0.01
        Call UpdateScale()

        Dim interFaceRes As System.Drawing.Rectangle
        Dim formPos_left As Integer
        Dim formPos_top As Integer

        With Me
            .Hide()
            .Opacity = 0.01

            フォーム差分W幅 = Me.Width - Me.ClientSize.Width
            フォーム差分W高 = Me.Height - Me.ClientSize.Height

            ' The border size is added so that the client area, not the outer frame, gets the
            ' fixed size. CInt rounds half to even, so with a 39-pixel difference 323.5 becomes
            ' 324.
            .Size = New System.Drawing.Size(CInt(482.0 + フォーム差分W幅), CInt(284.5 + フォーム差分W高))

            ' ResizeForm moves the form off screen, so the centering below must come after it.
            Call ResizeForm()
            interFaceRes = Global.App.Settings.AppHost.DisplayHelper.Screen.WorkingArea

            ' Example: a working area at X 0 that is 1920 wide, with a 500-wide form, gives 710.
            ' The / division yields a fraction, which is rounded when assigned to the Integer.
            formPos_left = interFaceRes.X + (interFaceRes.Width - .Width) / 2
            formPos_top = interFaceRes.Y + (interFaceRes.Height - .Height) / 2
            .Location = New System.Drawing.Point(formPos_left, formPos_top)


            .Show()
            System.Threading.Thread.Sleep(200) '自動セットが上手く行かない為 追加
            ' IsReady is set only after the form is shown and the pause has passed. It stays False
            ' when AutoPosition is off.
            IsReady = True

            .Opacity = 1
        End With
    End Sub

    Public Sub ResizeForm()
        ' The flag blocks re-entry while a resize is in progress.
        If bナウローディン Then Exit Sub

        bナウローディン = True
        Call UpdateScale()

        With Me
            '移動
            .Location = New Point(0 - Width, 0 - Height)

            'ディスプレイ幅
            フォーム差分W幅 = Me.Width - Me.ClientSize.Width
            フォーム差分W高 = Me.Height - Me.ClientSize.Height

            .Size = New System.Drawing.Size(CInt(482.0 + フォーム差分W幅), CInt(284.5 + フォーム差分W高))

            ' The location is set again because the off-screen offset depends on the new Width and
            ' Height.
            .Location = New Point(0 - Width, 0 - Height)

            '文字エリアサイズ
            Dim フォント As New Font(Control.DefaultFont.Name, 9 * sfフイドテキスト * sfWイド)
            フォント.Dispose()

            bナウローディン = False
        End With
    End Sub

    ''' <summary>
    ''' Example: a 600 by 1000 work area meets both conditions, so fk_ritu = 600 / 800 * 0.7 = 0.525
    ''' and the width scale becomes 0.525. A work area wider than it is tall keeps the scale at 1.
    ''' </summary>
    Public Sub UpdateScale()
        ' Reset on every call, so the scaling drops back to 1 once WorkAreaWidth no longer qualifies.
        sfWイド = 1

        '基準
        If AppState.WorkAreaWidth < AppState.WorkAreaHeight AndAlso AppState.WorkAreaWidth <= 800 Then

            'ベースのサイズで可変する画面のサイズを計算する
            AppState.MainFormInstance.fk_ritu = AppState.WorkAreaWidth / 800 * 0.7

            sfWイド = 1.0 * AppState.MainFormInstance.fk_ritu
        End If
    End Sub
End Class

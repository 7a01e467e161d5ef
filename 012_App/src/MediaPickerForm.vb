''' <summary>
''' The media picker (「時刻イベントの設定」): written from its callers. A modal dialog in which the
''' user names a music file, a picture and a playlist; ScheduleEngine reads the three paths, and
''' the candidate lists whose slot 0 it fills with the chosen paths, after the dialog returns.
''' </summary>
Public Class MediaPickerForm
    Inherits System.Windows.Forms.Form

    Public PictureCandidates(4) As String
    Public PlaylistTracks(4) As String

    Private ReadOnly _boxes(2) As TextBox
    Private ReadOnly OkButton As Button

    Public Sub New()
        Dim captions() As String = {"音楽", "画像", "プレイリスト"}
        Me.Text = "時刻イベントの設定"
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.ClientSize = New Size(420, 130)
        For i As Integer = 0 To 2
            Dim caption As New Label
            caption.Text = captions(i)
            caption.SetBounds(8, 10 + i * 28, 80, 20)
            _boxes(i) = New TextBox
            _boxes(i).SetBounds(90, 8 + i * 28, 320, 20)
            Me.Controls.Add(caption)
            Me.Controls.Add(_boxes(i))
        Next
        OkButton = New Button
        OkButton.Text = "OK"
        OkButton.DialogResult = DialogResult.OK
        OkButton.SetBounds(330, 96, 80, 26)
        Me.Controls.Add(OkButton)
        Me.AcceptButton = OkButton
        For i As Integer = 0 To 4
            PictureCandidates(i) = ""
            PlaylistTracks(i) = ""
        Next
    End Sub

    Public ReadOnly Property MusicPath As String
        Get
            Return _boxes(0).Text
        End Get
    End Property

    Public ReadOnly Property PicturePath As String
        Get
            Return _boxes(1).Text
        End Get
    End Property

    Public ReadOnly Property PlaylistPath As String
        Get
            Return _boxes(2).Text
        End Get
    End Property

End Class

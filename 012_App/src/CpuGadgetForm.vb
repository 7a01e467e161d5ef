''' <summary>
''' The CPU display window (AppState.CpuGadgetInstance): written from its callers. A small borderless
''' window that shows the picture the main window hands it, at the position that the main
''' window and the 「移動」 handle (CpuMeterForm) give it. The program holds no CPU sampling code.
''' </summary>
Public Class CpuGadgetForm
    Inherits System.Windows.Forms.Form

    Public IsStopped As Boolean = False
    Public IsClosed As Boolean = False
    ' Set when the program really ends; before that, closing only hides the window.
    Public AllowClose As Boolean = False
    Public DisplaySize As Integer
    Public IconSize As Integer

    Public Sub New()
        Me.FormBorderStyle = FormBorderStyle.None
        Me.ShowInTaskbar = False
        Me.StartPosition = FormStartPosition.Manual
        Me.TopMost = True
        Me.Text = "CPU表示"
        Me.BackgroundImageLayout = ImageLayout.None
    End Sub

    Public Property PositionX As Integer
        Get
            Return Me.Left
        End Get
        Set(ByVal value As Integer)
            Me.Left = value
        End Set
    End Property

    Public Property PositionY As Integer
        Get
            Return Me.Top
        End Get
        Set(ByVal value As Integer)
            Me.Top = value
        End Set
    End Property

    Public WriteOnly Property SavedLeft As Integer
        Set(ByVal value As Integer)
            Me.Left = value
        End Set
    End Property

    Public WriteOnly Property SavedTop As Integer
        Set(ByVal value As Integer)
            Me.Top = value
        End Set
    End Property

    ''' <summary>The position that is saved at exit (AppState.ElapsedSeconds and StepCount).</summary>
    Public ReadOnly Property ElapsedSeconds As Integer
        Get
            Return Me.Left
        End Get
    End Property

    Public ReadOnly Property StepCount As Integer
        Get
            Return Me.Top
        End Get
    End Property

    ''' <summary>Alpha from 0 to 255, as AppState.BorderAlpha holds it.</summary>
    Public WriteOnly Property OpacityLevel As Integer
        Set(ByVal value As Integer)
            Me.Opacity = value / 255
        End Set
    End Property

    Public Property OpacityValue As Single
        Get
            Return CSng(Me.Opacity)
        End Get
        Set(ByVal value As Single)
            Me.Opacity = value
        End Set
    End Property

    Public Sub SetImage(ByVal picture As Bitmap)
        SetBackground(picture)
    End Sub

    Public Sub SetDisplayImage(ByVal picture As Bitmap)
        SetBackground(picture)
    End Sub

    Public Sub SetBackground(ByVal picture As Bitmap)
        Me.BackgroundImage = picture
        Me.ClientSize = picture.Size
        Me.Invalidate()
    End Sub

    Private Sub CpuGadgetForm_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        If Not AllowClose AndAlso e.CloseReason = CloseReason.UserClosing Then
            e.Cancel = True
            Me.Hide()
        End If
    End Sub

End Class

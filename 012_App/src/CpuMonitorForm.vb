''' <summary>
''' The CPU view window (AppState.CpuMonitorInstance): written from its callers, which pick
''' its view (graph, bar, usage graph in grid, small or wide form) and its flags. The program
''' holds no CPU sampling code, so the window keeps the chosen view and draws it on the bitmap
''' that the main window shares (AppState.ToolbarBitmap).
''' </summary>
Public Class CpuMonitorForm
    Inherits System.Windows.Forms.Form

    Public ModeFlag1 As Boolean = False
    Public ModeFlag2 As Boolean = False
    Public ModeFlag3 As Boolean = False
    Public IntervalChanged As Boolean = False
    Public IsLocked As Boolean = False
    Public NeedsRedraw As Boolean = False
    Public IsSampling As Boolean = True

    ''' <summary>The chosen view: "CPUグラフ", "CPUバー" or "使用率グラフ".</summary>
    Public ViewName As String = "CPUグラフ"
    ''' <summary>The chosen form: "Grid", "Small" or "Wide".</summary>
    Public LayoutName As String = "Grid"

    Public Sub New()
        Me.FormBorderStyle = FormBorderStyle.None
        Me.ShowInTaskbar = False
        Me.StartPosition = FormStartPosition.Manual
        Me.Text = "CPU"
    End Sub

    Public Sub ShowCpuGraph()
        SetView("CPUグラフ")
    End Sub

    Public Sub ShowCpuBar()
        SetView("CPUバー")
    End Sub

    Public Sub ShowUsageGraph()
        SetView("使用率グラフ")
    End Sub

    Public Sub ResetLayout()
        LayoutName = "Grid"
        NeedsRedraw = True
    End Sub

    Public Sub BuildGrid()
        LayoutName = "Grid"
        NeedsRedraw = True
    End Sub

    Public Sub BuildSmall()
        LayoutName = "Small"
        NeedsRedraw = True
    End Sub

    Public Sub BuildWide()
        LayoutName = "Wide"
        NeedsRedraw = True
    End Sub

    Public Sub StopSampling()
        IsSampling = False
    End Sub

    Private Sub SetView(ByVal name As String)
        ViewName = name
        NeedsRedraw = True
        Me.Invalidate()
    End Sub

End Class

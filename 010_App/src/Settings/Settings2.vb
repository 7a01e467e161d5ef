' The player's names (App.Settings) for what MainForm parses from the command line.
Namespace Settings
    ''' <summary>What to play and how, set by MainForm from the command line before the player shows.</summary>
    Friend Module Settings2
        Public 保存括弧 As String
        Public 固定幅秒 As Integer
        Public 最初秒 As Double
        Public 全体の固定なら As Boolean
        Public ratio幅percent As Integer
        Public 元型サイズなら As Boolean
        Public rateX_XY_percent As Integer
        Public rateY_XY_percent As Integer
        Public 固定透過率 As Integer
        Public ミュート As Boolean
    End Module
End Namespace

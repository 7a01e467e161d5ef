Namespace ExeStartupCheck
''' <summary>
''' What the forms share: a notice's end signal (NotificationForm.CloseTimer_Tick) lets the start test,
''' which waits while each notice shows, go on with the next file.
''' </summary>
Module クラス共有情報
    Public Property 終了の合図 As Boolean
        Get
            Return My.Forms.ExeTestForm._isReady
        End Get
        Set(value As Boolean)
            My.Forms.ExeTestForm._isReady = value
        End Set
    End Property
End Module
End Namespace

' Shows a ChoiceMessageBox modally, replacing its texts only with non-empty arguments and its
' timeout only with a value of at least one second, and returns the dialog result converted to
' MsgBoxResult.
Option Explicit On
Option Strict On

Module MessageBoxHelper

    Public Function ShowMessageBox(message As String, caption As String, timeoutSeconds As Integer, _
                        yesText As String, noText As String, cancelText As String) As MsgBoxResult

        Dim msgForm As New ChoiceMessageBox
        If yesText <> "" Then msgForm.YesText = yesText
        If noText <> "" Then msgForm.NoText = noText
        If cancelText <> "" Then msgForm.CancelText = cancelText
        If message <> "" Then msgForm.ChoiceSummary = message
        If caption <> "" Then msgForm.Caption = caption
        If timeoutSeconds >= 1 Then msgForm.TimeoutSeconds = timeoutSeconds

        Dim result As MsgBoxResult
        result = CType(msgForm.ShowDialog(), MsgBoxResult)
        ' ShowDialog does not dispose the form, so it is disposed here once the result has been
        ' read.
        msgForm.Dispose()
        Return result
    End Function

End Module

' Accepts a file dropped onto the form or its drag label, resolves .lnk shortcuts through the main
' form, and shares the chosen path with other code through AppState and AppSettings. The drop
' handler first clears the shared last-status fields. Its result then depends on two flags: with
' _isBusy only an executable is accepted; with _isCancelled a non-executable is accepted, and so
' is an executable that comes with shortcut arguments. Accepting stores AppState.SelectedFileName
' or closes the form. Rejecting swaps the drag label for the error label and sets ErrorShown,
' which the timer uses to restore the drag label a few ticks later.
Option Explicit On

Public Class DragDropForm
    Inherits System.Windows.Forms.Form

    Public TargetPath As String
    Public DroppedPath As String
    Public ResolvedPath As String
    Public WorkingDirectory As String
    Public IconPath As String
    Public Description As String
    Public ShortcutName As String
    Public TargetArguments As String
    Public ExecutablePath As String
    Public ErrorText As String
    Public LinkFile As String
    Public FileName As String
    Public FileExtension As String
    Public LinkTarget As String

    Public ErrorShown As Boolean = False
    Public _originalLabelText As String

    Public _commandArgs() As String = New String(0) {}
    Public _launchExePath As String = ""

    ''' <summary>
    ''' Load clears the selected file name and the four shared last-* fields. It also keeps the
    ''' error label's initial text so the busy branch can restore it later.
    ''' </summary>
    Private Sub FormDragトレイ_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.AllowDrop = True
        LabelDragMsg.AllowDrop = True
        AppState.SelectedFileName = ""
        _originalLabelText = LabelErrMsg.Text

        AppSettings._lastStatus = ""
        AppSettings._lastMessage = ""
        AppSettings._lastFilePath = ""
        AppSettings._lastFolderPath = ""
    End Sub

    Private Sub 自動定義_フォームDrag_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles Me.DragDrop, LabelDragMsg.DragDrop
        Dim files() As String = _
            CType(e.Data.GetData(DataFormats.FileDrop), String())
        If files Is Nothing OrElse files.Length = 0 Then
            Exit Sub
        End If

        Dim fileName As String = ""
        ' Appending vbCrLf and then taking Len minus 2 characters from position 1 gives back
        ' files(0) unchanged. Only the first dropped file is used.
        Dim fileName_tmp As String = files(0) & vbCrLf
        Dim fileChk As String

        fileChk = Mid(fileName_tmp, 1, Len(fileName_tmp) - 2)
        fileName = fileChk

        AppSettings._lastStatus = ""
        AppSettings._lastMessage = ""
        AppSettings._lastFilePath = ""
        AppSettings._lastFolderPath = ""
        ReDim _commandArgs(0)
        AppState.MainFormInstance.ShortcutArguments = ""

        Dim extension_chk As String = System.IO.Path.GetExtension(fileChk)
        Dim filename_chk As String = System.IO.Path.GetFileName(fileChk)
        Dim get_lnk_tgt_chkTf As Boolean
        Dim ret_lnk_tgt_chk As String

        ' The extension test is case-insensitive, so "APP.LNK" is resolved too. After resolution
        ' the extension and name are taken from fileName, not from the .lnk path, so the later
        ' .exe checks look at whatever ResolveShortcut leaves in fileName.
        If extension_chk.ToLower = ".lnk" Then
            AppState.MainFormInstance.ResolveShortcut(fileChk, fileName, ret_lnk_tgt_chk, get_lnk_tgt_chkTf)
            If AppState.MainFormInstance.ShortcutArguments = "" Then
                extension_chk = System.IO.Path.GetExtension(fileName)
                filename_chk = System.IO.Path.GetFileName(fileName)
            Else
                extension_chk = System.IO.Path.GetExtension(fileName)
                filename_chk = System.IO.Path.GetFileName(fileName)

                ' Only a shortcut that carries arguments has them split into _commandArgs, with
                ' the last file and folder paths filled in. For an executable, the second entry,
                ' if present, becomes the last message.
                AppState.MainFormInstance.SplitCommandLine(AppState.MainFormInstance.ShortcutArguments, AppSettings._lastFilePath, _commandArgs, _
                AppSettings._lastFolderPath, extension_chk)

                If extension_chk.ToLower = ".exe" Then
                    _launchExePath = fileName
                End If

                If extension_chk.ToLower = ".exe" Then
                    AppSettings._lastStatus = fileName
                    If _commandArgs.Length >= 2 Then
                        AppSettings._lastMessage = _commandArgs(1)
                    End If
                Else
                    AppSettings._lastStatus = ""
                    AppSettings._lastMessage = fileName
                End If
            End If
        End If

        ' The busy and cancelled checks are independent, so if both flags are set both blocks run
        ' in turn.
        If AppSettings._isBusy Then
            If extension_chk.ToLower = ".exe" Then
                AppState.SelectedFileName = fileName
                Me.Close()
            Else
                LabelErrMsg.Text = _originalLabelText
                AppState.MainFormInstance.set_focus_hwnd(1)
                LabelDragMsg.Visible = False
                LabelErrMsg.Visible = True
                ErrorShown = True
            End If
        End If

        If AppSettings._isCancelled Then
            If extension_chk.ToLower <> ".exe" Then
                AppState.SelectedFileName = fileName
                Me.Close()
            ElseIf _commandArgs.Length >= 2 Then
                AppState.SelectedFileName = _commandArgs(1)
                Me.Close()
            ElseIf AppState.MainFormInstance.ShortcutArguments <> "" Then
                AppSettings._lastMessage = ""
                Me.Close()
            Else
                LabelErrMsg.Text = "＊　ＥＸＥでは　＊＊　いけません　＊"
                AppState.MainFormInstance.set_focus_hwnd(1)
                LabelDragMsg.Visible = False
                LabelErrMsg.Visible = True
                ErrorShown = True
            End If
        End If
    End Sub

    Private Sub 自動定義_フォームDrag_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles Me.DragEnter, LabelDragMsg.DragEnter
        ' Copy is offered for any drag data; the drop handler simply exits when there is no file
        ' list.
        e.Effect = DragDropEffects.Copy
    End Sub

    Private Sub DragTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DragTimer.Tick
        ' Counts down ticks after an error. The tick that sees ErrorShown sets the count to 3 and
        ' immediately decrements it to 2, so the drag label returns on the third tick (2, 1, 0).
        Static iCount As Integer = 0

        If ErrorShown Then
            ErrorShown = False
            iCount = 3
        End If

        If iCount > 0 Then
            iCount -= 1
            If iCount <= 0 Then
                LabelDragMsg.Visible = True
                LabelErrMsg.Visible = False
            End If
        End If
    End Sub

End Class

' Shows a TrayForm and spirals it around its start point, colors buttons red from the current menu
' item's path prefix or alternate item's caption, locks stale entries, and places, sizes and sets
' the font of controls from text settings scaled by ScaleFactor. AppState.MenuItems is indexed by
' ClickCount and AlternateMenuItems by DragStartX. CreateFont keeps a static remembered font, so
' the _fontLabel row should be applied before the other controls for their "-" font fields to fall
' back to it.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic

Partial Public Class MainForm2
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Exits unless ThirdButton2 is enabled and ClickCount indexes a menu item; it then disables
    ''' ThirdButton2 and EighthMenuItem and does not re-enable them.
    ''' </summary>
    Public Sub AnimateWindowCircle()
        If ThirdButton2.Enabled = False Then Exit Sub
        If AppState.ClickCount > AppState.MenuItems.Length - 1 Then Exit Sub
        Dim f1 As New TrayForm
        f1._exePath = AppState.MenuItems(AppState.ClickCount).Title
        f1.LoadIconAndShow()
        f1.Show()
        EighthMenuItem.Enabled = False
        ThirdButton2.Enabled = False
        ' Blocks the calling thread for one second before the animation starts.
        System.Threading.Thread.Sleep(1000)

        Dim gx As Integer = f1.Left
        Dim gy As Integer = f1.Top
        Dim dh As Integer = 1080
        ' jj runs 0 to 2160, so the angle PI*jj/360 covers 6π, three turns; the radius fy/dh*100
        ' grows to 100 pixels at jj=1080 and shrinks back to 0. At jj=540, fy=540 and the angle is
        ' 1.5π, giving an offset of (0, -50).
        For jj As Integer = 0 To dh + dh Step 2
            Dim fy As Integer = jj
            If jj > dh Then fy = dh * 2 - jj
            Dim fx As Integer = gx + Math.Cos(Math.PI * jj / 360.0#) * fy / dh * 100.0#
            Dim fz As Integer = gy + Math.Sin(Math.PI * jj / 360.0#) * fy / dh * 100.0#
            f1.Location = New Point(fx, fz)
            f1.Refresh()
        Next
    End Sub
    ''' <summary>
    ''' Both buttons are reset to black first, so a red color never carries over from the previously
    ''' selected item.
    ''' </summary>
    Private Sub UpdateTimerColors() '起動遅延の対象は赤色に描く
        FirstButton2.ForeColor = Color.Black
        SeventhButton.ForeColor = Color.Black
        Dim aw As String
        Dim af As Boolean = False
        Dim e1 As String = AppState.MenuItems(AppState.ClickCount).Path
        If e1 = "" Then
        ElseIf e1 = "なし" Then
        Else
            e1 += "            "
            aw = "半透明Viewer"
            ' Each test compares the start of the padded path with a fixed prefix; only the first
            ' prefix sets af, which gates the prompt below.
            If VB.Mid(e1, 1, Len(aw)) = aw Then _
                SeventhButton.ForeColor = Color.Red : af = True
            aw = "短時動画再生"
            If VB.Mid(e1, 1, Len(aw)) = aw Then _
                FirstButton2.ForeColor = Color.Red
            aw = "短時間タイマー"
            If VB.Mid(e1, 1, Len(aw)) = aw Then _
                FirstButton2.ForeColor = Color.Red
            aw = "短時音楽再生"
            If VB.Mid(e1, 1, Len(aw)) = aw Then _
                FirstButton2.ForeColor = Color.Red
            aw = "簡易タイマー"
            If VB.Mid(e1, 1, Len(aw)) = aw Then _
                FirstButton2.ForeColor = Color.Red
            If af Then
                Dim aw1 As String
                ' A Static local keeps its value between calls, so the prompt appears at most once
                ' per form instance.
                Static _promptShown As Boolean = False
                ' Prompts only while StartupCheck._elapsedTicks is 14 or less and
                ' AppState.IsChanged is False; the Exit Sub leaves before the Refresh calls at the
                ' end.
                If StartupCheck._elapsedTicks <= 14 Then
                    If AppState.IsChanged Then Exit Sub
                    If _promptShown = False Then '対話モードの表示は1回のみ
                        _promptShown = True
                        aw1 = "DragDropトレイ画面を開いてトレイにファイルをドラッグドロップさせてEXE起動してみますか"
                        If AppState.ShowMessage(aw1, MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                            MainTabControl.SelectTab(TabPage2)
                            SecondTextBox.Text = ""
                            FirstTextBox.Text = ""
                            ThirdTextBox.Text = ""
                            FourthTextBox.Text = " /専V/15秒時計"
                            Dim fj As New TrayForm
                            fj._exePath = AppState.MenuItems(AppState.ClickCount).Title
                            fj.LoadIconAndShow()
                            fj.Show()
                            ' Minimizes both this form and the host's main form so the new
                            ' TrayForm stays visible.
                            Me.WindowState = FormWindowState.Minimized
                            App.Settings.AppHost.MainWindowHost.MainForm.WindowState = FormWindowState.Minimized
                        End If
                    End If
                End If
            End If
        End If
        FirstButton2.Refresh()
        SeventhButton.Refresh()
    End Sub
    Private Sub UpdateExtensionColor() 'コマンドによる終了ならスクリプト起動を赤字に描く
        SecondButton2.ForeColor = Color.Black
        ' Only an exact, case-sensitive caption of .js, .vbs or .bat turns the button red; "" and
        ' "なし" keep it black.
        Dim e1 As String = AppState.AlternateMenuItems(AppState.DragStartX).Caption
        If e1 = "" Then
        ElseIf e1 = "なし" Then
        Else
            If e1 = ".js" Or e1 = ".vbs" Or e1 = ".bat" Then _
                SecondButton2.ForeColor = Color.Red
        End If
        SecondButton2.Refresh()
    End Sub
    ''' <summary>
    ''' Entries with AlphaLevel 11 are locked and back-dated one hour. Other entries are locked only
    ''' when CreatedAt lies in the past by more than 120 seconds. For example, an entry created 3
    ''' minutes ago gives ct=180 and is locked, while a future CreatedAt is never locked.
    ''' </summary>
    Private Sub RefreshEntryStates() '起動できないまま残っている発動済を戻す
        Dim とき As Date = Now
        For zz As Integer = 0 To AppState.SelectedEntries.Length - 1
            With AppState.SelectedEntries(zz)
                If .AlphaLevel = 11 Then
                    .IsLocked = True
                    .IsSwitch = False
                    .CreatedAt = VB.DateAdd(DateInterval.Hour, -1, Now)
                    .UpdatedAt = .CreatedAt
                    .LastRunAt = .CreatedAt
                Else
                    Dim ct As Long = Math.Abs(VB.DateDiff(DateInterval.Second, とき, AppState.SelectedEntries(zz).CreatedAt))
                    If とき > .CreatedAt Then
                        If ct > 120 Then '発動してから2分
                            .IsLocked = True
                            .IsSwitch = False
                        End If
                    End If
                End If
            End With
        Next
    End Sub
    ''' <summary>
    ''' "-" means keep the current value, but only when both fields of a pair are "-". If only one
    ''' is "-", Val gives 0 for that dimension. Numbers are scaled: "120" with ScaleFactor 1.5
    ''' becomes 180. ctl is late-bound, so it must expose Location, Size and font.
    ''' </summary>
    Public Sub ApplyControlSettings(ByVal ctl As Object, ByVal leftText As String, ByVal topText As String, ByVal widthText As String, ByVal heightText As String, ByVal fontName As String, ByVal sizeText As String, ByVal styleText As String)
        ' The _sizeLabel row resizes this form's client area instead of a control.
        If ctl.Equals(_sizeLabel) Then
            If widthText = "-" And heightText = "-" Then
            Else
                Dim newWidth As Integer = Val(widthText) * ScaleFactor
                Dim newHeight As Integer = Val(heightText) * ScaleFactor
                Me.ClientSize = New Size(newWidth, newHeight)
            End If
            Me.Refresh()
            Exit Sub
        End If
        If ctl.Equals(_fontLabel) Then
            ' The returned font is discarded; the call only updates CreateFont's remembered
            ' defaults.
            Dim baseFont As Font = CreateFont(fontName, sizeText, styleText, True) '(widthText, heightText)は対象外
            Exit Sub
        End If
        With ctl
            If leftText = "-" And topText = "-" Then
            Else
                Dim newLeft As Integer = Val(leftText) * ScaleFactor
                Dim newTop As Integer = Val(topText) * ScaleFactor
                .Location = New Point(newLeft, newTop)
            End If
            If widthText = "-" And heightText = "-" Then
            Else
                Dim newWidth As Integer = Val(widthText) * ScaleFactor
                Dim newHeight As Integer = Val(heightText) * ScaleFactor
                .Size = New Point(newWidth, newHeight)
            End If
            If fontName = "-" And sizeText = "-" And styleText = "-" Then
            Else
                .font = CreateFont(fontName, sizeText, styleText, False)
            End If
        End With
    End Sub
    ''' <summary>
    ''' Size is Val(sizeText)*ScaleFactor*_fontScale; "10" with both factors at 1.5 and 1 gives 15.
    ''' Style letters R, B, I, U and S are OR-ed together, so "BI" gives Bold Or Italic; other
    ''' letters are ignored, and an empty style gives Regular.
    ''' </summary>
    Private Function CreateFont(ByVal familyName As String, ByVal sizeText As String, ByVal styleText As String, ByVal remember As Boolean) As Font
        Static _cachedFontName As String = Control.DefaultFont.Name
        Static _cachedFontSize As Single = Control.DefaultFont.Size
        Static _cachedFontStyle As FontStyle = Control.DefaultFont.Style
        Static _cachedFont As Font = Control.DefaultFont
        If familyName = "-" And sizeText = "-" And styleText = "-" Then Return _cachedFont
        Dim newSize As Single = Val(sizeText) * ScaleFactor * _fontScale
        Dim newStyle As FontStyle = 0
        For ba As Integer = 1 To Len(styleText)
            Dim lt As String = Mid(styleText, ba, 1)
            If lt = "R" Then newStyle = newStyle Or FontStyle.Regular
            If lt = "B" Then newStyle = newStyle Or FontStyle.Bold
            If lt = "I" Then newStyle = newStyle Or FontStyle.Italic
            If lt = "U" Then newStyle = newStyle Or FontStyle.Underline
            If lt = "S" Then newStyle = newStyle Or FontStyle.Strikeout
        Next
        ' Each "-" field falls back on its own to the remembered value. The remembered size is
        ' already scaled, so it is not scaled again.
        If familyName = "-" Then familyName = _cachedFontName
        If sizeText = "-" Then newSize = _cachedFontSize
        If styleText = "-" Then newStyle = _cachedFontStyle
        Dim newFont As New Font(familyName, newSize, newStyle)
        ' Only calls with remember True, from the _fontLabel row, replace the remembered font that
        ' later "-" fields use.
        If remember Then _cachedFontName = familyName : _cachedFontSize = newSize : _cachedFontStyle = newStyle : _cachedFont = newFont
        Return newFont
    End Function
End Class

' These are the record types and enums that the form's settings are stored in, followed by
' handlers for a few small tasks. One handler paints the send-and-exit button. Two check boxes act
' as one-shot buttons that open the path in Label挿入File名.Text, which both of them read. The rest
' open a help text file in a DescriptionForm, apply a one-time request read from a file in
' AppDataFolder, and format seconds as h:mm:ss. Help viewing is guarded by HelpWindowOpen together
' with the enabled state of the help buttons, and startup requests set _isAutoStarting and
' _requestedProgram for the rest of the form to act on.
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Drawing.Imaging
Imports System.Threading

Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Per-item settings record holding the file, the executable path, a seconds count, two index
    ''' selections and the text values built from them.
    ''' </summary>
    Public Structure ItemInfo
        Public FileName As String
        Public ExePath As String
        Public Seconds As Integer
        Public SizeIndex As Integer
        Public SmoothnessIndex As Integer
        Public TimeText As String
        Public OptionText As String
        Public SentFile As String
        Public SentOptions As String
    End Structure

    ''' <summary>
    ''' Playback settings holding a start and end pair as both time text and positions, plus flags
    ''' for repeating, using positions or playing to the end. Like the other settings records, it
    ''' ends with OptionText, SentFile and SentOptions.
    ''' </summary>
    Public Structure PlaybackSettings
        Public FileName As String
        Public ExePath As String
        Public PlaySeconds As Integer
        Public Position As Integer
        Public StartTimeText As String
        Public EndTimeText As String
        Public AddsStartSeconds As Boolean
        Public AddedSeconds As Integer
        Public StartPosition As Integer
        Public EndPosition As Integer
        Public RepeatCount As Integer
        Public IsRepeating As Boolean
        Public UsesPosition As Boolean
        Public PlaysToEnd As Boolean
        Public OptionText As String
        Public SentFile As String
        Public SentOptions As String
    End Structure

    ''' <summary>
    ''' Conversion settings holding opacity, size percent, an X/Y position and flags for whole
    ''' screen, original size, muted and coarse.
    ''' </summary>
    Public Structure ConversionSettings
        Public FileName As String
        Public ExePath As String
        Public PlaySeconds As Integer
        Public Opacity As Integer
        Public SizePercent As Integer
        Public PositionX As Integer
        Public PositionY As Integer
        Public IsWholeScreen As Boolean
        Public IsOriginalSize As Boolean
        Public IsMuted As Boolean
        Public IsCoarse As Boolean
        Public StartSeconds As Integer
        Public OptionText As String
        Public SentFile As String
        Public SentOptions As String
    End Structure

    ''' <summary>
    ''' Simple timer settings, where the timer (seconds plus text) and the clock (text) each have
    ''' their own on/off flag.
    ''' </summary>
    Public Structure SimpleTimerSettings
        Public FileName As String
        Public ExePath As String
        Public IsTimer As Boolean
        Public TimerSeconds As Integer
        Public TimerText As String
        Public IsClock As Boolean
        Public ClockText As String
        Public OptionText As String
        Public SentFile As String
        Public SentOptions As String
    End Structure

    ''' <summary>
    ''' One command entry holding the program name, file and options, with a flag for whether it is
    ''' the default entry.
    ''' </summary>
    Public Structure CommandRecord
        Public IsDefault As Boolean
        Public ProgramName As String
        Public FileName As String
        Public Options As String
    End Structure
    ''' <summary>
    ''' Each member has an explicit value so that stored numbers map back the same way. Short and
    ''' Long are bracketed because they are Visual Basic keywords.
    ''' </summary>
    Public Enum StartupOption
        Unspecified = 0
        Quick = 1
        [Short] = 2
        [Long] = 3
    End Enum
    Public Enum MediaKind
        None = 0
        Music = 1
        Video = 2
        Timer = 3
    End Enum
    Public Enum TimerState
        Idle = 0
        Starting = 1
        Running = 2
        Paused = 3
        Stopped = 4
    End Enum


    '■変数をセット

    '■フォームが表示直前
    Private Sub PaintSendAndExitButton(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Button送って終了.Paint
        ' The 32x32 icon is centred vertically at x=5. Height/2 is a Double that is rounded on the
        ' Integer conversion, so a 51-pixel button gives 26-16=10.
        Dim iconTop As Integer = Button送って終了.Height / 2 - 16
        e.Graphics.DrawImage(_iconBitmap, 5, iconTop, 32, 32)
        If Button送って終了.Enabled = False Then
            Dim gray As Integer = 220
            ' With alpha 168 of 255, the light-gray overlay covers the whole button, dimming the
            ' icon and the text while the button is disabled.
            Using brush As New SolidBrush(Color.FromArgb(168, gray, gray, gray))
                e.Graphics.FillRectangle(brush, 0, 0, Button送って終了.Width, Button送って終了.Height)
            End Using
        End If
    End Sub

    '■エクスプローラで表示する
    Private Sub OpenFileLocation(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBoxフォルダを開く.CheckedChanged
        ' The repaint shows the tick before the blocking sleep below. The check box is used as a
        ' momentary button, so unchecking it re-enters this handler with Checked False, and that
        ' pass does nothing.
        CheckBoxフォルダを開く.Refresh()
        If CheckBoxフォルダを開く.Checked = True Then
            Dim target As String = Label挿入File名.Text
            If File.Exists(target) = True Then
                ' For a file, the /select switch opens the containing folder with the file
                ' highlighted. A folder path is opened directly, and any other text opens nothing.
                System.Diagnostics.Process.Start("explorer.exe", "/select," & target)
            ElseIf Directory.Exists(target) = True Then
                System.Diagnostics.Process.Start("explorer.exe", target)
            End If
            ' This blocks the UI thread for one second before the box clears itself.
            Thread.Sleep(1000)
            CheckBoxフォルダを開く.Checked = False
        End If
    End Sub

    '■ファイルを実行する
    Private Sub LaunchSelectedFile(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBoxファイルを開く.CheckedChanged
        CheckBoxファイルを開く.Refresh()
        If CheckBoxファイルを開く.Checked = True Then
            Dim target As String = Label挿入File名.Text
            If File.Exists(target) = True Then
                ' Only an existing file is handed to HostOpen.Start, so a folder path or empty
                ' label launches nothing, although the box still resets.
                HostOpen.Start(target)
            End If
            Thread.Sleep(1000)
            CheckBoxファイルを開く.Checked = False
        End If
    End Sub

    '■各EXEのオプション説明書
    Private Sub ShowOptionsHelp(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button_説明書_オプション本体.Click
        Call ShowHelpDocument("オプション")
    End Sub

    '■簡易タイマー_説明書
    Private Sub ShowSimpleTimerHelp(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button_説明書_簡易タイマー.Click
        Call ShowHelpDocument("簡易タイマー")
    End Sub

    '■短時間音楽_説明書
    Private Sub ShowShortMusicHelp(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button_説明書_短時音楽.Click
        Call ShowHelpDocument("短時音楽")
    End Sub

    '■短時間動画_説明書
    Private Sub ShowShortVideoHelp(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button_説明書_短時動画.Click
        Call ShowHelpDocument("短時動画")
    End Sub

    '■短時間タイマー_説明書
    Private Sub ShowShortTimerHelp(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button_説明書_短時タイマー.Click
        Call ShowHelpDocument("短時タイマー")
    End Sub

    '■説明書を開く
    Private Sub ShowHelpDocument(ByVal kind As String)
        ' Only one help window at a time: a second request is ignored while the flag is set.
        If HelpWindowOpen = True Then
            Exit Sub
        End If

        Dim helpForm As DescriptionForm                                             '■説明書を開く
        Dim fileName As String = ""
        Dim folder As String
        ' An empty or unknown kind exits before anything is opened or any state is changed.
        Select Case kind
            Case "オプション" : fileName = "各EXEのオプション説明書.txt"
            Case "簡易タイマー" : fileName = "簡易タイマー_説明書.txt"
            Case "短時音楽" : fileName = "短時音楽_説明書.txt"
            Case "短時動画" : fileName = "短時動画_説明書.txt"
            Case "短時タイマー" : fileName = "短時間タイマ-_説明書.txt"
            Case ""
                Exit Sub
            Case Else
                Exit Sub
        End Select

        folder = ""
        ' The 説明書 folder is looked for first beside the startup folder, then inside it. If neither
        ' exists, nothing happens.
        folder = System.IO.Path.GetDirectoryName(System.Windows.Forms.Application.StartupPath) & "\" & "説明書"
        If Directory.Exists(folder) = False Then
            folder = System.Windows.Forms.Application.StartupPath & "\" & "説明書"
            If Directory.Exists(folder) = False Then
                Exit Sub
            End If
        End If

        ' Name variants are tried in this order: plain, ※, full-width ＿, ※＿, half-width _ and ※_.
        ' The first one that exists is used, and if none exists the method returns silently.
        Dim filePath As String = ""
        filePath = folder & "\" & fileName
        If File.Exists(filePath) = True Then
            GoTo L0
        End If
        filePath = folder & "\" & "※" & fileName
        If File.Exists(filePath) = True Then
            GoTo L0
        End If
        filePath = folder & "\" & "＿" & fileName
        If File.Exists(filePath) = True Then
            GoTo L0
        End If
        filePath = folder & "\" & "※" & "＿" & fileName
        If File.Exists(filePath) = True Then
            GoTo L0
        End If
        filePath = folder & "\" & "_" & fileName
        If File.Exists(filePath) = True Then
            GoTo L0
        End If
        filePath = folder & "\" & "※" & "_" & fileName
        If File.Exists(filePath) = True Then
            GoTo L0
        End If
        Exit Sub

' The help window is opened from here. The flag is set and the help buttons are disabled before
' returning, so the buttons stay off until something re-enables them through
' SetHelpButtonsEnabled.
L0:
        helpForm = New DescriptionForm
        With helpForm
            HelpWindowOpen = True
            ' The file is read with the system's default ANSI code page, not UTF-8.
            .DescriptionBox.Text = File.ReadAllText(filePath, System.Text.Encoding.Default)
            Me.Refresh()
            .DescriptionBox.Font = New Font(Control.DefaultFont.Name, 12)
            .Show()
            Call SetHelpButtonsEnabled(False)
            ' The caption shows the base file name, even when a prefixed variant was the file that
            ' was found.
            .Text = fileName
            ' The loop moves the track bar to Minimum+i for the first i the track bar accepts, and
            ' Continue For skips any i whose assignment throws. Normally i=0 succeeds at once.
            For i As Integer = 0 To Integer.MaxValue
                Try
                    .FontSizeTrackBar.Value = .FontSizeTrackBar.Minimum + i
                Catch ex As Exception
                    Continue For
                End Try
                Exit For
            Next
            ' Setting the font again after the track bar moves keeps the final text size at 12,
            ' whatever change that move triggers.
            .DescriptionBox.Font = New Font(Control.DefaultFont.Name, 12)
            .DescriptionBox.WordWrap = False
        End With
    End Sub

    '■操作許可
    Public Sub SetHelpButtonsEnabled(ByVal enabled As Boolean)
        ' Public so that other code can re-enable the five help buttons. Each button is refreshed
        ' so the new state shows at once, including the disabled overlay style.
        Button_説明書_オプション本体.Enabled = enabled
        Me.Button_説明書_簡易タイマー.Enabled = enabled
        Button_説明書_短時音楽.Enabled = enabled
        Me.Button_説明書_短時動画.Enabled = enabled
        Button_説明書_短時タイマー.Enabled = enabled
        Button_説明書_オプション本体.Refresh()
        Me.Button_説明書_簡易タイマー.Refresh()
        Button_説明書_短時音楽.Refresh()
        Me.Button_説明書_短時動画.Refresh()
        Button_説明書_短時タイマー.Refresh()
    End Sub

    '■ファイル
    Private Sub UpdateFileNameLabel(ByVal sender As Object, ByVal e As System.EventArgs) Handles Label挿入File名.TextChanged
        ' An empty path turns the caption into a prompt to choose a file on the file-read tab. Any
        ' other text restores the normal heading.
        If Label挿入File名.Text = "" Then
            Label挿入File名Label.Text = "＊＊　　ファイルなし　：　「ファイル読込タブ」でファイルを選択して下さい　　＊＊"
            Exit Sub
        End If
        Label挿入File名Label.Text = "挿入ファイル名"
    End Sub

    '■初期設定　オプションからドラッグ&ドロップされた
    Private Sub ApplyPendingOption()
        ' This one-time request file holds one of four exact names. Any other content is ignored,
        ' but the file is still deleted.
        Dim optionFile As String = AppDataFolder & "\" & "Galrero\" & "DragDrop\Option操作.dat"
        If File.Exists(optionFile) = False Then
            Exit Sub
        End If
        Dim request As String = File.ReadAllText(optionFile)
        If request = "短時音楽" Then
            ' The flag stays True while tabs, combo boxes and the search are set up, so handlers
            ' fired by those changes can tell the changes are automatic.
            _isAutoStarting = True
            ' The codes of _requestedProgram: 1 is 簡易タイマー, 2 is 短時タイマー, 3 is 短時音楽 and 4 is
            ' 短時動画; 0, set by each launch, is none.
            _requestedProgram = 3
            TabControl1.SelectedTab = TabPageファイル読込
            ComboBox検索フォルダ.SelectedItem = "マイミュージック"
            RunSearch()
            CheckBox拡張子指定.Checked = True
            ComboBox拡張子.SelectedItem = "WMA"
            Call ApplySelectedExtension()
        ElseIf request = "短時動画" Then
            _isAutoStarting = True
            _requestedProgram = 4
            TabControl1.SelectedTab = TabPageファイル読込
            ComboBox検索フォルダ.SelectedItem = "マイビデオ"
            RunSearch()
        ElseIf request = "短時タイマー" Then
            _isAutoStarting = True
            _requestedProgram = 2
            TabControl1.SelectedTab = TabPageファイル読込
        ElseIf request = "簡易タイマー" Then
            _isAutoStarting = True
            _requestedProgram = 1
            TabControl1.SelectedTab = TabPage簡易タイマー
        End If
        ' The file is deleted so the request runs only once. A failed delete is ignored, which
        ' means the request would run again next time.
        If File.Exists(optionFile) = True Then
            Try
                File.Delete(optionFile)
            Catch ex As Exception

            End Try
        End If
        ' Auto-start mode ends once setup is done. _requestedProgram keeps its value.
        _isAutoStarting = False
    End Sub

    '■秒を計算
    Private Function FormatSeconds(ByVal totalSeconds As Integer) As String
        Dim hours As Integer
        Dim minutes As Integer
        Dim seconds As Integer
        Dim result As String = ""
        ' Int floors, so 3725 gives hours 1, minutes Int(62.08)-60=2 and seconds
        ' 3725-(120+3600)=5. The result is "1:02:05".
        hours = Int(totalSeconds / 3600)
        minutes = Int(totalSeconds / 60) - (hours * 60)
        seconds = totalSeconds - ((minutes * 60) + (hours * 3600))

        ' Hours are not padded and can have any number of digits. Minutes and seconds are
        ' zero-padded to two digits by taking the last two characters of "00" plus the number.
        result = hours.ToString & ":"
        result = result & Strings.Right("00" & minutes, 2) & ":" & Strings.Right("00" & seconds, 2)
        Return result
    End Function

End Class

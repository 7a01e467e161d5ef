' Shows text help files in a resizable window opened from the main form, and switches between the
' .txt files found in the help folder through a drop-down selector. Load reads scale factors from
' AppState.MainFormInstance, registers each control's layout with that form, sets the font-size
' track bar, pauses the main form's two timers and places this window below the main form.
' FormClosing turns those timers back on. Font size is shared state: the toggle button, the track
' bar and the scale factors all update pフォントサイズ before rebuilding DescriptionBox.Font. A drag
' label at the bottom-right corner resizes the window, and RefreshTimer hides that label and the
' selector when their timestamps grow too old.
Imports System.IO
Imports System.Text

Public Class ExplanationForm
    Dim pフォントサイズ As Integer = 12
    Dim p名称 As String = Control.DefaultFont.Name
    ''' <summary>
    ''' Pixel offset taken off the x position of SizeToggleButton whenever the controls are laid out
    ''' again.
    ''' </summary>
    Dim pサイズ As Integer = 0
    ''' <summary>
    ''' Load overwrites both scale values with the main form's p幅 and p高. The track bar value times
    ''' both of them gives the font size in points.
    ''' </summary>
    Public _scaleFactor As Single = 1.0!                 '拡大1倍
    Public _baseScale As Single = 1.0!                   '拡大1倍
    Dim pトラックバー移動中 As Boolean = False
    ''' <summary>
    ''' This group holds the window position and size at the start of a drag, plus the pointer
    ''' position in client coordinates. Each resize step adds the pointer's movement to these
    ''' values.
    ''' </summary>
    Dim pLabelDragSize起点X As Integer
    Dim pLabelDragSize起点Y As Integer
    Dim pLabelDragSize幅 As Integer
    Dim pLabelDragSize高 As Integer
    Dim pLabelDragSizeドラッグX As Integer
    Dim pLabelDragSizeドラッグY As Integer
    ''' <summary>
    ''' Stays True until Load finishes, so SelectedIndexChanged ignores selector changes made while
    ''' the list is being filled.
    ''' </summary>
    Dim pLoad中 As Boolean = True
    Dim pコンボボックス表示時刻 As DateTime = Now       '表示時間を記録しておく
    Public _isSelectorEnabled As Boolean = False   '表示フラグ
    Dim pフラグ As Boolean = False  '実行中であることを表すフラグ
    Dim p作成時刻 As Integer
    Dim p作成回数 As Integer = 0
    ''' <summary>
    ''' Last text box size set while dragging or on mouse-up.
    ''' </summary>
    Dim pRef幅 As Integer
    Dim pRef高 As Integer
    Dim pLabelDragSize移動中 As Boolean = False
    ''' <summary>
    ''' Time of the last drag or corner activity. RefreshTimer hides the drag label 5 seconds after
    ''' this.
    ''' </summary>
    Dim pLabelDragSize時刻 As DateTime = Now
    Dim pダミーラベル As New Label
    Dim pダミーラベル2 As New Label

    '***Form
    Private Sub Form3_Click(sender As System.Object, e As System.EventArgs) Handles MyBase.Click
        '次のフォームのフォーカスを当てないようにする
        If _isSelectorEnabled = True Then
            Me.ItemSelector.Visible = True
            Me.ItemSelector.BringToFront()
            ' RefreshTimer hides the selector 10 seconds after this time.
            pコンボボックス表示時刻 = Now                'クリックした時刻を記録
        End If
    End Sub

    '***Form
    Private Sub Form_EXE用_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Undoes the pause set in Load, so the main form's timers run only while this window is
        ' closed.
        AppState.MainFormInstance._isReadOnly = False
        AppState.MainFormInstance.Timer1.Enabled = True          '大ポタンを再活性化
        AppState.MainFormInstance.Timer2.Enabled = True
    End Sub

    '***Form
    Private Sub Form_EXE用_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        Dim パス As String = Application.StartupPath & "\ReadMe.txt"
        If System.IO.File.Exists(パス) Then Me.Icon = System.Drawing.Icon.ExtractAssociatedIcon(パス)

        'フォントサイズと反映している拡大率を求める
        pフォントサイズ = Me.DescriptionBox.Font.Size
        p名称 = Me.DescriptionBox.Font.Name

        ' A p高 of 1 or less is raised to 1, so the divisions below never divide by zero or by a
        ' negative value.
        _scaleFactor = AppState.MainFormInstance.p幅
        _baseScale = AppState.MainFormInstance.p高
        If _baseScale <= 1 Then _baseScale = 1

        ' The size is captured before layout registration and put back afterwards, so the window
        ' keeps its designer size.
        Dim サイズ変更前 = Me.Size             'サイズ変更する直前に記録
        msb簡易説明を全部セット()     '各部品の位置とサイズを登録

        Me.SizeToggleButton.Location = New Point(Me.DescriptionBox.Width - Me.SizeToggleButton.Width, 0)
        Me.SizeToggleButton.Visible = False
        Me.FontSizeTrackBar.Location = New Point(Me.DescriptionBox.Width - Me.FontSizeTrackBar.Width, 0)
        Dim n As Integer = 0
        Do
            Try
                ' Setting TrackBar.Value below Minimum throws, so n keeps rising until v reaches a
                ' legal value. Values above Maximum are clamped instead. Example: font 12 with
                ' both scales 1 gives v=12. If Minimum were 14, attempts would fail until n=2.
                Dim v As Double = Int(pフォントサイズ / _scaleFactor / _baseScale) + n
                If Not (v <= Me.FontSizeTrackBar.Maximum) Then v = Me.FontSizeTrackBar.Maximum
                Me.FontSizeTrackBar.Value = v
                Exit Do
            Catch ex As Exception
                n += 1
            End Try
        Loop
        '*
        Me.Size = サイズ変更前
        Me.Location = AppState.MainFormInstance.Location            'とりあえず大窓と左上一致させる
        ' Moves the window 32 px up and to the left of the main form's top-left corner. If the
        ' main form sits within 8 px of the screen top, the top is set to 0 instead.
        Me.Left = Me.Left - 32                  'アイコンの幅をひく
        Me.Top = Me.Top - 32
        If AppState.MainFormInstance.Top <= 2 * 4 Then Me.Top = 0   '大窓がWindows10タスクバーのすぐ下の条件下だった場合
        pLabelDragSize起点X = Me.Left                    '標準となる左上座標を記録
        pLabelDragSize起点Y = Me.Top
        pLabelDragSize幅 = Me.Width                    '標準となる大きさを記録
        pLabelDragSize高 = Me.Height
        ' Pins the drag label to the bottom-right of the client area. The mark label is centred
        ' vertically on it and ends at its horizontal centre.
        Me.DragSizeLabel.Location = New Point(Me.ClientSize.Width - Me.DragSizeLabel.Width, Me.ClientSize.Height - Me.DragSizeLabel.Height)
        Me.MarkLabel.Location = New Point(Me.DragSizeLabel.Left + Me.DragSizeLabel.Width / 2 - Me.MarkLabel.Width, Me.DragSizeLabel.Top + Me.DragSizeLabel.Height / 2 - Me.MarkLabel.Height / 2)

        Me.DragSizeLabel.Visible = False        '黄色い透明な拡大ボタンは使ったら消す
        dsb選択肢を変更()                          'リストボックスに文字列追加
        ' Pauses the main form's timers while this window is open.
        AppState.MainFormInstance.Timer1.Enabled = False          '大ポタンを一旦停止
        AppState.MainFormInstance.Timer2.Enabled = False
        Me.DescriptionBox.SelectionStart = 1        '最初を選択しないようにする
        Me.DescriptionBox.SelectionLength = 1
        Me.DescriptionBox.Refresh()
        Me.DescriptionBox.Focus()                  'フォーカスを設定しないとIMEの影響でマウスオーバーの時に位置送り削除が発生
        Me.ItemSelector.Visible = False         'デバッグ用

        AppState.LastSaveTime = Now
        ' Cleared only after dsb選択肢を変更 has filled the selector, so adding items cannot load a
        ' file.
        pLoad中 = False
        Me.Show()
        Application.DoEvents()
        '*
        Me.Width = Me.Width - 1                 'サイズを変える(コントロール表示位置再計算を実行する)
        dsb大窓の下に配置()
    End Sub

    '***Form
    Private Sub Form_EXE用_ResizeEnd(sender As Object, e As System.EventArgs) Handles MyBase.ResizeEnd
        ' Runs on every size change because SizeChanged calls this method. The text box fills the
        ' client area below a strip as tall as SizeToggleButton.
        Me.DescriptionBox.Size = New Size(Me.ClientSize.Width, Me.ClientSize.Height - Me.SizeToggleButton.Height)      '窓がリサイズされたとき
        Me.SizeToggleButton.Location = New Point(Me.DescriptionBox.Width - Me.SizeToggleButton.Width - pサイズ, 0) '終了ボタン
        Me.FontSizeTrackBar.Location = New Point(Me.DescriptionBox.Width - Me.FontSizeTrackBar.Width, 0) '文字サイズトラックバー
        Me.FontSizeLabel.Location = New Point(Me.DescriptionBox.Width - Me.FontSizeTrackBar.Width - Me.FontSizeLabel.Width, Me.FontSizeLabel.Top) '文字サイズラベル
        pLabelDragSize時刻 = Now       'リサイズされたときの時刻を記録する
        ' A maximized window cannot be drag-resized, so both corner labels are hidden and the
        ' relayout stops here.
        If Me.WindowState = FormWindowState.Maximized Then
            Me.MarkLabel.Visible = False
            Me.DragSizeLabel.Visible = False
            Exit Sub
        End If
        Me.MarkLabel.Visible = True
        Me.DragSizeLabel.Location = New Point(Me.ClientSize.Width - Me.DragSizeLabel.Width, Me.ClientSize.Height - Me.DragSizeLabel.Height)
        Me.MarkLabel.Location = New Point(Me.DragSizeLabel.Left + Me.DragSizeLabel.Width / 2 - Me.MarkLabel.Width, _
                                        Me.DragSizeLabel.Top + Me.DragSizeLabel.Height / 2 - Me.MarkLabel.Height / 2)
        '*
    End Sub

    '***Form_EXE用?
    Private Sub Button1_Click(sender As System.Object, e As System.EventArgs) Handles SizeToggleButton.Click

    End Sub

    '***Form_EXE用?
    Private Sub Button大小_MouseDown(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles SizeToggleButton.MouseDown
        Dim p文字サイズ2分の1 As Integer = 40   'このフォントサイズを上限とする
        Dim p大きいフォーント As Integer = 9  '絶対こえないサイズ設定
        Dim nサイズ, X座標 As Integer
        X座標 = e.X
        ' Distance from the button's centre, scaled so that the edge gives 8. Example: width 96
        ' and X=36 gives |−12/96×16| = 2. X=0 gives 8, which is 7 or more, so the font jumps
        ' straight to the limit.
        nサイズ = CInt(Math.Abs((X座標 - Me.SizeToggleButton.Width / 2) / Me.SizeToggleButton.Width * 16))
        If X座標 < Me.SizeToggleButton.Width / 2 Then
            ' The left half enlarges the font. A step of 7 or more sets it to 40, and the result
            ' is capped at 40 times p幅.
            pフォントサイズ += nサイズ
            If nサイズ >= 7 Then pフォントサイズ = p文字サイズ2分の1
            If pフォントサイズ > p文字サイズ2分の1 * AppState.MainFormInstance.p幅 Then pフォントサイズ = p文字サイズ2分の1 * AppState.MainFormInstance.p幅  'それ以上大きくしない
        Else
            ' The right half shrinks the font. A step of 7 or more sets it to 9, and the result
            ' never drops below 9 times p幅.
            pフォントサイズ -= nサイズ
            If nサイズ >= 7 Then pフォントサイズ = p大きいフォーント
            If pフォントサイズ < p大きいフォーント * AppState.MainFormInstance.p幅 Then pフォントサイズ = p大きいフォーント * AppState.MainFormInstance.p幅  'それ以上小さくしない
        End If
        Me.DescriptionBox.Font = New Font(p名称, pフォントサイズ)
    End Sub

    '「最前面に表示」が押された
    '***Form_EXE用?
    Private Sub CheckBox最前面に表示_CheckedChanged_1(sender As System.Object, e As System.EventArgs) Handles TopMostCheckBox.CheckedChanged
        Me.TopMost = Me.TopMostCheckBox.Checked
    End Sub

    '***Form_EXE用?
    Private Sub Form_EXE用_SizeChanged(sender As Object, e As System.EventArgs) Handles Me.SizeChanged
        Form_EXE用_ResizeEnd(sender, e)
    End Sub

    '***Form_EXE用
    Private Sub Form_EXE用_StyleChanged(sender As Object, e As System.EventArgs) Handles Me.StyleChanged

    End Sub

    '***Form_EXE用
    Private Sub TrackBar1_MouseEnter(sender As Object, e As System.EventArgs) Handles FontSizeTrackBar.MouseEnter
        ' Cleared on entry so that MouseLeave redraws only if Scroll ran while the pointer was
        ' over the track bar.
        pトラックバー移動中 = False '移動してないのでフラグを下す
    End Sub

    '***Form_EXE用
    Private Sub TrackBar1_MouseLeave(sender As Object, e As System.EventArgs) Handles FontSizeTrackBar.MouseLeave
        If pトラックバー移動中 = False Then Exit Sub '移動してれば、終わった時点での文字サイズで表示し直す
        ' Applies the last size recorded by Scroll. This also covers calls the re-entry guard
        ' skipped.
        Me.DescriptionBox.Font = New Font(p名称, pフォントサイズ)
        Me.DescriptionBox.Refresh()
    End Sub

    '***Form_EXE用?
    Private Sub TrackBar1_Scroll(sender As System.Object, e As System.EventArgs) Handles FontSizeTrackBar.Scroll
        ' Recorded before the guard, so nested calls still store the newest value. The product is
        ' converted to an Integer point size. Example: value 10 with scales 1.5 and 1 gives 15.
        pフォントサイズ = Me.FontSizeTrackBar.Value * _scaleFactor * _baseScale

        ' Static flag kept between calls that blocks nested rebuilds of the font while one is
        ' still in progress.
        Static pフォントサイズのレアScroll中 As Boolean = False
        If pフォントサイズのレアScroll中 = True Then Exit Sub          'スクロールしてる最中の多重呼び出しを禁止
        pフォントサイズのレアScroll中 = True
        '* スクロールしてる最中
        Me.DescriptionBox.Font = New Font(p名称, pフォントサイズ)
        Me.DescriptionBox.Refresh()
        '*
        pトラックバー移動中 = True
        '最後はフラグを下げる
        pフォントサイズのレアScroll中 = False

    End Sub

    '***Form_EXE用?
    Private Sub CheckBox折り返す_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles WordWrapCheckBox.CheckedChanged
        Me.DescriptionBox.WordWrap = Me.WordWrapCheckBox.Checked
    End Sub

    '***Form_EXE用?
    Private Sub コントロールを再配置()

    End Sub

    '***Form_EXE用
    Private Sub Label印_MouseDown(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles MarkLabel.MouseDown, DragSizeLabel.MouseDown
        'ドラッグ開始位置と窓の位置・大きさを記録する
        pLabelDragSizeドラッグX = e.X + Me.DragSizeLabel.Left
        pLabelDragSizeドラッグY = e.Y + Me.DragSizeLabel.Top
        pLabelDragSize起点X = Me.Left
        pLabelDragSize起点Y = Me.Top
        pLabelDragSize幅 = Me.Width
        pLabelDragSize高 = Me.Height
        'タイムアウト監視用にLabelDragSizeのフラグを上げる
        pLabelDragSize移動中 = True
        pLabelDragSize時刻 = Now
    End Sub

    '***Form_EXE用
    Private Sub LabelDragSize_MouseMove(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles DragSizeLabel.MouseMove
        ' Covers a drag that began without MouseDown, so only the base values are recorded here.
        If pLabelDragSize移動中 = False Then '一番最初にドラッグが始まった時
            pLabelDragSize移動中 = True
            pLabelDragSize起点X = Me.Left
            pLabelDragSize起点Y = Me.Top
            pLabelDragSize幅 = Me.Width
            pLabelDragSize高 = Me.Height
        ElseIf e.Button = MouseButtons.None Then
            'タイムアウト後、一度ポインタを置いてからドラッグを開始した時
            pLabelDragSize起点X = Me.Left
            pLabelDragSize起点Y = Me.Top
            pLabelDragSize幅 = Me.Width
            pLabelDragSize高 = Me.Height
            pLabelDragSize時刻 = Now
            Exit Sub   'サイズ変更を飛ばす
        End If

        '拡大ボタンも右下をキープする
        Me.DragSizeLabel.Location = New Point(Me.ClientSize.Width - Me.DragSizeLabel.Width, Me.ClientSize.Height - Me.DragSizeLabel.Height)

        '* 10回に1度
        Static n作成時刻2 As Integer = 0
        ' Resizes on only one of every ten moves, which limits how often the form is redrawn.
        n作成時刻2 = (n作成時刻2 + 1) Mod 10
        If n作成時刻2 <> 0 Then Exit Sub
        '* Formサイズとともに拡大ボタンの現在地更新
        Me.Size = New Size(e.X + Me.DragSizeLabel.Left - pLabelDragSizeドラッグX + pLabelDragSize幅, e.Y + Me.DragSizeLabel.Top - pLabelDragSizeドラッグY + pLabelDragSize高)
        Me.DragSizeLabel.Location = New Point(Me.ClientSize.Width - Me.DragSizeLabel.Width, Me.ClientSize.Height - Me.DragSizeLabel.Height)
        Dim n幅 As Integer = Me.ClientSize.Width - Me.DescriptionBox.Left
        Dim n高 As Integer = Me.ClientSize.Height - Me.DescriptionBox.Top
        Me.DescriptionBox.Size = New Size(n幅, n高)
        ' Records the text box size set by the last throttled step.
        pRef幅 = n幅
        pRef高 = n高
        '*
        Me.MarkLabel.Location = New Point(Me.DragSizeLabel.Left + Me.DragSizeLabel.Width / 2 - Me.MarkLabel.Width, _
                                        Me.DragSizeLabel.Top + Me.DragSizeLabel.Height / 2 - Me.MarkLabel.Height / 2)
        Me.DragSizeLabel.Refresh()
        '*
        pLabelDragSize時刻 = Now
    End Sub

    '***Form_EXE用
    Private Sub LabelDragSize_MouseUp(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles DragSizeLabel.MouseUp
        ' pRef幅 and pRef高 are refreshed here from the current client size.
        pRef幅 = Me.ClientSize.Width - Me.DescriptionBox.Left
        pRef高 = Me.ClientSize.Height - Me.DescriptionBox.Top
        Me.DescriptionBox.Size = New Size(pRef幅, pRef高)
        ' Clearing the flag makes the next MouseMove record a fresh base.
        pLabelDragSize移動中 = False
    End Sub

    '***Form_EXE用
    Private Sub LabelDragSize_MouseLeave(sender As Object, e As System.EventArgs) Handles DragSizeLabel.MouseLeave
        ' Refreshing the time here gives the full 5 seconds before the label is hidden once the
        ' pointer has left it.
        pLabelDragSize時刻 = Now   '該当ラベルにカーソルがない場合でもタイムアウトは発生する
    End Sub

    '***Form_EXE用
    Private Sub TextBox_MouseDown(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles DescriptionBox.MouseDown
        If Me.WindowState = FormWindowState.Normal Then
            ' A click near the box's bottom-right corner, within 1.5 times the drag label's size,
            ' shows the label. Example: box 664×152 and label 80×80 means x ≥ 544 and y ≥ 32.
            If e.X >= (Me.DescriptionBox.Width - (Me.DragSizeLabel.Width) * 1.5) And e.Y >= (Me.DescriptionBox.Height - (Me.DragSizeLabel.Height) * 1.5) Then
                '右下を押すと拡縮ボタンを表示する
                Me.DragSizeLabel.Visible = True
                Me.DragSizeLabel.BringToFront()
                Me.DragSizeLabel.Refresh()
                pLabelDragSize時刻 = Now   'タイムアウトを更新
            End If
        End If
        '1秒に1度カウントを行う
        Dim n秒数 As Integer
        ' Static value that persists across clicks. AppState.LastSaveTime is updated only when the
        ' clock's seconds value differs from the last stored one.
        Static n秒数カウント As Integer = Now.Second
        n秒数 = Now.Second
        If n秒数カウント <> n秒数 Then
            n秒数カウント = n秒数
            AppState.LastSaveTime = Now
        End If
        'コンボボックス
        If Me.ItemSelector.Visible = True Then Me.ItemSelector.Visible = False
    End Sub

    '***Form_EXE用
    Private Sub Timer1_Tick(sender As Object, e As System.EventArgs) Handles RefreshTimer.Tick
        'タイムアウト状態の時にカーソルがなければ
        If Me.DragSizeLabel.Visible = True Then
            ' The drag label is hidden once its timestamp is more than 5 seconds old.
            Dim l1s As DateTime = DateAdd(DateInterval.Second, -5, Now)
            If pLabelDragSize時刻 < l1s Then Me.DragSizeLabel.Visible = False   'タイムアウト以内であればまだ表示状態にする(タイムオーバーであれば消去)
        End If

        If Me.ItemSelector.Visible = True Then
            Dim l2s As DateTime = DateAdd(DateInterval.Second, +10, pコンボボックス表示時刻)
            If l2s < Now Then Me.ItemSelector.Visible = False   'コンボボックスの表示時刻を過ぎていれば消す
        End If

    End Sub

    '***Form_EXE用
    Private Sub TextBox説明_MouseMove(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles DescriptionBox.MouseMove
        '子画面を表示させていてもキー操作をしたいが、どうもこいつらはフォーカスを得てないとキーを受付けてくれないようだ。
        If Me.DescriptionBox.Focused = False Then
            ' Focus is taken only when the window is not TopMost, so a topmost window never grabs
            ' focus on mouse-over.
            If Me.TopMost = False Then
                Me.DescriptionBox.Focus()      'でもこいつを実行すると他の「子画面を」前面表示する機能が死ぬ
            End If
        End If

    End Sub

    '***部品
    Private Sub ComboBox選択_MouseDown(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles ItemSelector.MouseDown
        ' Tells the main form that the selector is in use while the pointer is over it or pressing
        ' it. MouseLeave and a completed selection clear the flag.
        AppState.MainFormInstance.pコンボボックス表示中 = True
    End Sub

    '***部品
    Private Sub ComboBox選択_MouseLeave(sender As Object, e As System.EventArgs) Handles ItemSelector.MouseLeave
        AppState.MainFormInstance.pコンボボックス表示中 = False
    End Sub

    '***部品
    Private Sub ComboBox選択_MouseMove(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles ItemSelector.MouseMove
        AppState.MainFormInstance.pコンボボックス表示中 = True
    End Sub

    '***部品
    Private Sub ComboBox選択_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles ItemSelector.SelectedIndexChanged
        If pLoad中 = True Then Exit Sub                 'LOAD時
        ' Holds the last loaded name between calls. A file is read only when a non-empty name
        ' differs from it, so picking the same item again changes nothing.
        Static psec0 As String = "a"
        Dim sec As String = ItemSelector.SelectedItem
        If sec <> "" And sec <> psec0 Then '違う選択肢を選択になった時だけ読み込む
            psec0 = sec
            ' Reads from the 説明書 folder under the startup path. The selector list itself comes
            ' from the folder of AppState.StartTimeHelpFileName.
            Dim 拡張子 As String = Application.StartupPath & "\説明書\" & sec & ".txt"
            If System.IO.File.Exists(拡張子) = True Then
                ' Encoding.Default is the system's ANSI code page on .NET Framework. The window
                ' title becomes the chosen name.
                Me.DescriptionBox.Text = System.IO.File.ReadAllText(拡張子, System.Text.Encoding.Default)
                Me.Text = sec
                Me.DescriptionBox.SelectionStart = 0        '最初を選択する
                Me.DescriptionBox.SelectionLength = 0
            End If
        End If
        ' Runs for every selection, loaded or not, so the selector always hides after a choice.
        ItemSelector.Visible = False
        AppState.MainFormInstance.pコンボボックス表示中 = False
    End Sub


    '********************************************************************************************************

    '***
    Private Sub dsb選択肢を変更()
        Dim p表示中の説明フォルダフルパス As String = System.IO.Path.GetDirectoryName(AppState.StartTimeHelpFileName)
        ' Only files whose extension is .txt in any letter case are listed, shown without the
        ' extension, in the order GetFiles returns them.
        Dim AllFiles() As String = System.IO.Directory.GetFiles(p表示中の説明フォルダフルパス)
        Dim f As String
        Dim s As String
        Me.ItemSelector.Items.Clear()
        For i As Integer = 0 To AllFiles.Length - 1
            f = AllFiles(i)
            s = System.IO.Path.GetExtension(f)
            If s.ToLower = ".txt" Then Me.ItemSelector.Items.Add(System.IO.Path.GetFileNameWithoutExtension(f))
        Next
    End Sub

    '********************************************************************************************************
    Public Sub RegisterControlLayout(ByVal 名称 As Object, ByVal X位置 As String, ByVal Y位置 As String, ByVal 幅 As String, ByVal 高さ As String, _
                              ByVal タイトル As String, ByVal 文字サイズ As String, ByVal 倍率種類 As String)

        ' Hands all eight values unchanged to the main form's ApplyControlSettings.
        AppState.MainFormInstance.ApplyControlSettings(名称, X位置, Y位置, 幅, 高さ, タイトル, 文字サイズ, 倍率種類)
    End Sub

    '*** 大窓の下の作業領域いっぱいに配置する
    Private Sub dsb大窓の下に配置()
        Dim n大窓高さ As Integer = AppState.MainFormInstance.Height
        Dim n左, n幅, n上 As Integer
        Dim n高さ As Integer = My.Computer.Screen.WorkingArea.Height
        n上 = My.Computer.Screen.WorkingArea.Y
        n幅 = My.Computer.Screen.WorkingArea.Width
        n左 = My.Computer.Screen.WorkingArea.X
        ' Acts only if more than 180 px of working area would remain below the main form. Example:
        ' working height 1040 and main height 300 moves the main form to the work-area top and
        ' makes this window 740 px tall and full-width directly beneath it.
        If n高さ - n大窓高さ > 180 Then
            AppState.MainFormInstance.Top = n上
            Me.Height = n高さ - n大窓高さ
            Me.Top = AppState.MainFormInstance.Top + AppState.MainFormInstance.Height
            Me.Width = n幅
            Me.Left = n左
        End If
    End Sub

    '*** 簡易説明を全てセット
    Private Sub msb簡易説明を全部セット()
        '受付けると影響がでる入力は受付けない
        If pフラグ = True Then Exit Sub
        ' Flag that blocks re-entry while the registrations run.
        pフラグ = True
        'Formをセット
        Me.RegisterControlLayout(pダミーラベル, "-", "-", 666, 201, "-", "-", "-")
        Me.RegisterControlLayout(Me.DescriptionBox, 0, 48, 664, 152, "ＭＳ 明朝", 17.25!, "R")
        Me.RegisterControlLayout(Me.SizeToggleButton, 568, 0, 96, 48, "MS UI Gothic", 12.0!, "R")
        Me.RegisterControlLayout(Me.TopMostCheckBox, 8, 8, 160, 32, "MS UI Gothic", 15.0!, "R")
        Me.RegisterControlLayout(Me.FontSizeTrackBar, 504, 0, 160, 48, "-", "-", "-")
        Me.RegisterControlLayout(Me.WordWrapCheckBox, 160, 8, 112, 32, "MS UI Gothic", 15.0!, "R")
        Me.RegisterControlLayout(Me.FontSizeLabel, 392, 8, 112, 32, "MS UI Gothic", 15.0!, "R")
        Me.RegisterControlLayout(Me.MarkLabel, 368, 16, 10, 8, "MS UI Gothic", 6.0!, "-")
        Me.RegisterControlLayout(Me.DragSizeLabel, 584, 120, 80, 80, "MS UI Gothic", 50.0!, "R")
        Me.RegisterControlLayout(Me.ItemSelector, 0, 8, 656, 35, "MS UI Gothic", 20.0!, "R")
        '終了したらpフラグを下す
        pフラグ = False
    End Sub

End Class

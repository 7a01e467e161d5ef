''' <summary>
''' Keeps ten viewer settings in a plain text file laid out as a start line, one value per line, an
''' end line, then the item count and a 0. LoadOrCreate is the entry point: it builds the file path
''' and writes defaults if the file is missing or empty. ValidateFile then compares the stored line
''' count with the current field list, and RecoverFromFile copies the values back into AppState.
''' Reading and writing share the 全文字データ buffer and its count, and both list the fields in the same
''' order, because values are matched only by position.
''' </summary>
Public Class SettingsFile
#Region "肝心なオプション"

    Public SettingsFileName As String = "透け紙Changer.dat"

#End Region

    ''' <summary>
    ''' The first line of the file must equal this text exactly, or 全変数ファイル入力 sets StatusCode to 1
    ''' and RecoverFromFile rewrites the file with defaults.
    ''' </summary>
    Dim 開始行 As String = "＊＊＊＊　　透け紙Changer設定 14/06/01 Ver.0.9981（いじった場合の動作は保証されません）　　＊＊＊＊"
    Dim 終了行 As String = "＊＊＊＊　　ＥＮＤ　　＊＊＊＊"
    Public _dataFolder As String = Application.StartupPath + "\DataArea"
    Dim 全文字データ(1) As String
    Dim 全文字データ個数 As Integer = 0
    Public NeedsDefaults As Boolean = True

#Region "高度なオプション"

    '0:正常 1:先頭行不一致 3:保存異常
    Public StatusCode As Integer

#End Region

    '書き込み時点の値
    Dim 前回画像フォルダ As String
    Dim 前回間隔文字 As String
    Dim 前回合わせ方 As Integer
    Dim 前回画像番号 As Integer
    Dim 前回乱数種 As Integer
    Dim 前回不透明度 As Integer
    Dim 前回自動切替 As Boolean
    Dim 前回効果音 As Boolean
    Dim 前回ランダム順 As Boolean
    Dim 前回起動時更新 As Boolean

    Public Enum StoreMode As Integer
        Idle = 0
        Active = 1
        Paused = 2
        Stopped = 3
    End Enum

    Public Sub LoadOrCreate()
        ' Run this once per process: it appends to the shared AppState.UserDataFolder, and it
        ' turns SettingsFileName into a full path by prefixing, so a second call would nest both
        ' again.
        AppState.UserDataFolder += "\Galrero\透け紙Changer"
        If Not System.IO.Directory.Exists(AppState.UserDataFolder) Then
            System.IO.Directory.CreateDirectory(AppState.UserDataFolder)
        End If
        SettingsFileName = AppState.UserDataFolder + "\" + SettingsFileName

        If Not System.IO.File.Exists(SettingsFileName) Then
            'もし、オプションファイルがない場合、
            'パラメータを初期化後、ファイルも作成する
            Call ApplyDefaults()
            Call WriteFile()

            NeedsDefaults = True
        Else
            NeedsDefaults = False
            'もし、オプションファイルがある場合、
            'パラメータをファイルから入力し更新する
            If FileLen(SettingsFileName) = 0 Then
                Call ApplyDefaults()
                Call WriteFile()

                NeedsDefaults = True
            End If
            Call ValidateFile()
            Call RecoverFromFile()
        End If
    End Sub

    ''' <summary>
    ''' RefreshOnStart is not reset here and keeps its current value. My.Forms.MainForm supplies the
    ''' default folder.
    ''' </summary>
    Public Sub ApplyDefaults()
        ' Uses My.Forms.MainForm, which creates the main form on first access. FitMode 6 is also
        ' the value FixEmptyDefaults puts in place of 0.
        AppState.ImageFolder = My.Forms.MainForm.GetDefaultFolder()
        AppState.IntervalText = "５秒"
        AppState.FitMode = 6
        AppState.OpacityPercent = 100
        AppState.ShuffleSeed = 0
        AppState.ImageIndex = 0
        AppState.AutoChange = True
        AppState.SoundOn = True
        AppState.RandomOrder = True
    End Sub

    Public Sub ValidateFile()
        ' ファイル版数調査 returns the number of value lines between the start and end lines, or a
        ' negative number if either line is missing. 全変数ファイル呼記憶 rebuilds the buffer from AppState,
        ' which gives the current count of 10, so any other stored count causes a rewrite with
        ' defaults.
        Dim 行数 As Integer = ファイル版数調査(SettingsFileName)
        Call 全変数ファイル呼記憶()
        'ファイルの行数が現在の項目数と異なる場合は初期化して作り直す
        If 全文字データ個数 <> 行数 Then
            Call ApplyDefaults()
            Call WriteFile()
        End If
    End Sub

    Public Sub LoadSettings()
        Call 全変数ファイル入力()
        Call 全ファイルから変数入力()
        ' 正常保存 shows a message box and sets StatusCode to 0. It writes nothing to disk.
        Call 正常保存()
    End Sub

    Public Sub RecoverFromFile()
        Call 全変数ファイル入力()
        Call 全ファイルから変数入力()
        ' By this point the file's values are already in AppState, so a bad start line overwrites
        ' them with defaults and rewrites the file.
        If StatusCode <> 0 Then
            Call ApplyDefaults()
            Call WriteFile()
            NeedsDefaults = True
        End If
    End Sub

    Public Sub WriteFile()
        Call 全変数ファイル呼記憶()
        '先頭行、データ、終端行、データ個数の順に書き込む
        Dim file As Integer = FreeFile()
        FileOpen(file, SettingsFileName, OpenMode.Output)
        PrintLine(file, 開始行)
        For カウンタ As Integer = 1 To 全文字データ個数 Step 1
            PrintLine(file, 全文字データ(カウンタ))
        Next カウンタ
        PrintLine(file, 終了行)
        ' The count and the trailing 0 come after the end line, so 全変数ファイル入力 never reads them, and
        ' ファイル版数調査 subtracts them when counting.
        PrintLine(file, 全文字データ個数)
        PrintLine(file, 0)
        FileClose(file)

    End Sub

    Private Sub 全ファイルから変数入力()
        '順番にパラメータを読み込んだデータから設定する
        Dim カウンタ As Integer = 0
        Dim 入力時の文字 As String = ""

        カウンタ = カウンタ + 1
        ' A value is taken only if the file held that many lines, so a shorter file leaves the
        ' remaining AppState fields unchanged.
        If カウンタ <= 全文字データ個数 Then
            入力時の文字 = 全文字データ(カウンタ)
            AppState.ImageFolder = 入力時の文字
        End If
        カウンタ = カウンタ + 1
        If カウンタ <= 全文字データ個数 Then
            入力時の文字 = 全文字データ(カウンタ)
            AppState.IntervalText = 入力時の文字
        End If
        カウンタ = カウンタ + 1
        If カウンタ <= 全文字データ個数 Then
            入力時の文字 = 全文字データ(カウンタ)
            ' FitMode uses CInt directly, so a non-numeric line throws here. The numeric fields
            ' after it go through ParseNumber, which gives 0 for text with no digits.
            AppState.FitMode = CInt(入力時の文字)
        End If
        カウンタ = カウンタ + 1
        If カウンタ <= 全文字データ個数 Then
            入力時の文字 = 全文字データ(カウンタ)
            AppState.ImageIndex = CInt(ParseNumber(入力時の文字))
        End If
        カウンタ = カウンタ + 1
        If カウンタ <= 全文字データ個数 Then
            入力時の文字 = 全文字データ(カウンタ)
            AppState.ShuffleSeed = CInt(ParseNumber(入力時の文字))
        End If
        カウンタ = カウンタ + 1
        If カウンタ <= 全文字データ個数 Then
            入力時の文字 = 全文字データ(カウンタ)
            AppState.OpacityPercent = CInt(ParseNumber(入力時の文字))
        End If
        カウンタ = カウンタ + 1
        If カウンタ <= 全文字データ個数 Then
            入力時の文字 = 全文字データ(カウンタ)
            AppState.AutoChange = ParseBool(入力時の文字)
        End If
        カウンタ = カウンタ + 1
        If カウンタ <= 全文字データ個数 Then
            入力時の文字 = 全文字データ(カウンタ)
            AppState.SoundOn = ParseBool(入力時の文字)
        End If
        カウンタ = カウンタ + 1
        If カウンタ <= 全文字データ個数 Then
            入力時の文字 = 全文字データ(カウンタ)
            AppState.RandomOrder = ParseBool(入力時の文字)
        End If
        カウンタ = カウンタ + 1
        If カウンタ <= 全文字データ個数 Then
            入力時の文字 = 全文字データ(カウンタ)
            AppState.RefreshOnStart = ParseBool(入力時の文字)
        End If

    End Sub

    Private Sub 正常保存() 'データを保存する
        Dim 保存異常 As Boolean = False

        If 保存異常 Then
            MsgBox("保存異常")
            StatusCode = 3
        Else
            MsgBox("正常保存確認")
            StatusCode = 0
        End If
    End Sub


    ''' <summary>
    ''' There is no EOF check. The file must contain the end line, or LineInput reads past the end
    ''' and throws.
    ''' </summary>
    Private Sub 全変数ファイル入力()
        StatusCode = 0
        ReDim 全文字データ(100)
        Dim file As Integer
        Dim 行の値 As String = ""
        file = FreeFile()
        FileOpen(file, SettingsFileName, OpenMode.Input)
        ' LineInput reads whole lines, so a value may contain ','.
        行の値 = LineInput(file)
        '先頭行が一致しない場合は異常
        If 行の値 <> 開始行 Then
            StatusCode = 1
        End If
        全文字データ個数 = -1
        ' The count starts at -1 so the start line lands in slot 0 and the values in slots 1 to n.
        ' A file written by WriteFile leaves 全文字データ個数 at 10.
        Do Until 行の値 = 終了行
            全文字データ個数 = 全文字データ個数 + 1
            If 全文字データ.Length - 1 < 全文字データ個数 Then
                ReDim Preserve 全文字データ(全文字データ個数 + 100)
            End If
            全文字データ(全文字データ個数) = 行の値

            行の値 = LineInput(file)
        Loop

        FileClose(file)

    End Sub

    ''' <summary>
    ''' Rebuilds the buffer from AppState in the same field order used for reading, and records each
    ''' value in the matching 前回 field.
    ''' </summary>
    Private Sub 全変数ファイル呼記憶()
        ReDim 全文字データ(100)
        全文字データ個数 = 0

        全文字データ個数 = 全文字データ個数 + 1
        全文字データ(全文字データ個数) = AppState.ImageFolder
        前回画像フォルダ = AppState.ImageFolder

        全文字データ個数 = 全文字データ個数 + 1
        全文字データ(全文字データ個数) = AppState.IntervalText
        前回間隔文字 = AppState.IntervalText

        全文字データ個数 = 全文字データ個数 + 1
        全文字データ(全文字データ個数) = CStr(AppState.FitMode)
        前回合わせ方 = AppState.FitMode

        全文字データ個数 = 全文字データ個数 + 1
        全文字データ(全文字データ個数) = CStr(AppState.ImageIndex)
        前回画像番号 = AppState.ImageIndex

        全文字データ個数 = 全文字データ個数 + 1
        全文字データ(全文字データ個数) = CStr(AppState.ShuffleSeed)
        前回乱数種 = AppState.ShuffleSeed

        全文字データ個数 = 全文字データ個数 + 1
        全文字データ(全文字データ個数) = CStr(AppState.OpacityPercent)
        前回不透明度 = AppState.OpacityPercent

        全文字データ個数 = 全文字データ個数 + 1
        全文字データ(全文字データ個数) = CStr(AppState.AutoChange)
        前回自動切替 = AppState.AutoChange

        全文字データ個数 = 全文字データ個数 + 1
        全文字データ(全文字データ個数) = CStr(AppState.SoundOn)
        前回効果音 = AppState.SoundOn

        全文字データ個数 = 全文字データ個数 + 1
        全文字データ(全文字データ個数) = CStr(AppState.RandomOrder)
        前回ランダム順 = AppState.RandomOrder

        全文字データ個数 = 全文字データ個数 + 1
        全文字データ(全文字データ個数) = CStr(AppState.RefreshOnStart)
        前回起動時更新 = AppState.RefreshOnStart
    End Sub

#Region "文字列からの値抽出"

    '文字列から符号・小数点付きの数値を取り出す
    Public Function ParseNumber(ByVal 数値 As String) As Double
        Dim 負数 As Boolean = False
        Dim 小数点あり As Boolean = False
        Dim b As Double = 1
        Dim c As Double = 0
        ' Digits build c, and each digit after a decimal point multiplies the divisor b by 10; any
        ' other character is skipped. For "-12.5": c becomes 125 and b becomes 10, the minus gives
        ' -125, and dividing gives -12.5. A sign anywhere in the text counts, and the last one
        ' wins.
        For a As Integer = 1 To Len(数値)
            Dim 一字 As String
            一字 = Mid(数値, a, 1)
            '０～９までの間にあるかチェックすればよい
            If "0" <= 一字 And 一字 <= "9" Then
                c = c * 10 + Val(一字)
                If 小数点あり = True Then b = b * 10
            End If
            If 一字 = "+" Then 負数 = False
            If 一字 = "-" Then 負数 = True
            If 一字 = "." Then 小数点あり = True
        Next a
        If 負数 = True Then c = -c
        If 小数点あり = True Then c = c / b
        Return c

    End Function

    '文字列（TRUE/FALSE）を論理値にしたもの
    Public Function ParseBool(ByVal 真偽文字列 As String) As Boolean
        Dim c As Boolean = False
        真偽文字列 = 真偽文字列.ToLower
        ' The match is case-insensitive after ToLower. Text starting with "true" or "t" gives
        ' True; anything else, including an empty string, gives False.
        If Mid(真偽文字列, 1, 4) = "true" Then
            c = True
        ElseIf Mid(真偽文字列, 1, 5) = "false" Then
            c = False
        Else
            Dim t As String = Mid(真偽文字列, 1, 1)
            If t = "t" Then c = True
            If t = "f" Then c = False
        End If
        Return c

    End Function

#End Region

    Public Sub DeleteFile()
        Kill(SettingsFileName)
    End Sub

    Private Function ファイル版数調査(ByVal ファイル名 As Object) As Integer
        Dim file As Integer = FreeFile()
        FileOpen(file, CStr(ファイル名), OpenMode.Input)
        Dim 初期開始判定 As Boolean = False
        Dim 初期終端判定 As Boolean = False
        Dim 初期全行数 As Integer = 0     'データの内容を基本はすべて読む
        Dim 記録データ As String = ""
        Dim 最終行 As Integer = 0
        Do Until EOF(file)
            記録データ = LineInput(file)
            初期全行数 = 初期全行数 + 1
            If 記録データ = 開始行 Then
                初期開始判定 = True
            End If
            If 記録データ = 終了行 Then
                初期終端判定 = True
                最終行 = 初期全行数
            End If
        Loop
        FileClose(file)

        初期全行数 = 初期全行数 - (2 + (初期全行数 - 最終行))
        ' If both lines are missing the result is -2, because the end-line check runs last.
        If 初期開始判定 = False Then 初期全行数 = -1
        If 初期終端判定 = False Then 初期全行数 = -2

        Return 初期全行数

    End Function

    Public Sub FixEmptyDefaults()

        ' Unlike ApplyDefaults, this replaces only an unusable folder, interval text or fit mode
        ' and leaves the other loaded settings alone.
        If Not System.IO.Directory.Exists(AppState.ImageFolder) Then
            AppState.ImageFolder = My.Forms.MainForm.GetDefaultFolder()
        End If

        If AppState.IntervalText = "" Then AppState.IntervalText = "５秒"
        If AppState.FitMode = 0 Then AppState.FitMode = 6

    End Sub

End Class

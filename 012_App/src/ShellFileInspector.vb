' Finds which Windows Shell detail columns hold a file's rating, dimensions, tags and orientation,
' then reads those details for single files through Shell32 Folder and FolderItem objects.
' LocateColumns must run first. It loads column names from the list file through Key_Gap, probes
' column indexes, and stores each index found, or -1, in the public column fields. ReadFileDetails
' and ReadOrientationDegrees then read one file each. They leave their results in public fields as
' well as returning the rating or the degrees. FormatDate turns the file times into fixed-width
' text.
Imports VB = Microsoft.VisualBasic
Imports System.IO
Imports Shell32
Public Class ShellFileInspector

    ''' <summary>
    ''' One Shell instance serves every lookup: each method asks it for the file's folder with
    ''' NameSpace, then for the file's item with ParseName, before calling GetDetailsOf.
    ''' </summary>
    Private objShell As New ShellClass


    '                 '一覧の() 内(値=0～)
    Public _ratingColumn As Integer = 0
    ''' <summary>
    ''' Rating read by ReadFileDetails, 0 when there is none; it holds -1 only until the first read.
    ''' </summary>
    Public _ratingValue As Integer = -1
    ''' <summary>
    ''' Column indexes start at 0 and are set by LocateColumns to the index found, or -1 when not
    ''' found. The readers test for values below 0 or above 0, so LocateColumns has to run before
    ''' them.
    ''' </summary>
    Public _sizeColumn As Integer = 0
    Public _tagsColumn As Integer = 0
    Public _orientationColumn As Integer = 0


    '一覧から得たファイルの属性
    Public _imageWidth As Integer
    ''' <summary>
    ''' Width and height come from the dimensions column, or from decoding the image when that text
    ''' gives no digits; the two time texts below use FormatDate's layout.
    ''' </summary>
    Public _imageHeight As Integer
    Public _modifiedText As String
    Public _createdText As String
    Public _tagsText As String
    Public _ratingText As String
    '一覧の項目名
    Dim Name_Hyoka As String = "うんこ"
    ''' <summary>
    ''' These names, and the alternates in the next group, keep their initial value unless Key_Gap
    ''' finds a matching key in the list file. LocateColumns compares detail texts with both, and
    ''' also with fixed Japanese and English names.
    ''' </summary>
    Dim Name_Hontai As String = "うんこ"
    Dim Name_taguHairetu As String = "うんこ"
    Dim Name_DSexe_Muki As String = "うんこ"

    Dim Name_Hyoka_SHI As String = "うんこ"
    Dim Name_Hontai_SHI As String = "うんこ"
    Dim Name_taguHairetu_SHI As String = "うんこ"
    Dim Name_DSexe_Muki_SHI As String = "うんこ"


    ''' <summary>
    ''' Entries from the list file: column 1 is the key, 2 the column name, 3 the alternate name.
    ''' Rows from 1 up are filled and row 0 stays empty; the array has rows 0 to 50.
    ''' </summary>
    Dim aray(50, 3) As String
    Public Sub LocateColumns(ByVal FilePath As String)
        ' The names must be loaded first, because every comparison below uses them.
        Key_Gap()

        ' FilePath is replaced here, so the search uses the string btm returns rather than the
        ' caller's path; the same string is also stored in AppState.EmptyText.
        FilePath = CType(AppState.MainFormInstance.btm("", True), String)
        AppState.EmptyText = FilePath

        Dim F_Folder As Shell32.Folder
        Dim F_Path As String = Path.GetDirectoryName(FilePath)
        Dim F_File As String = Path.GetFileName(FilePath)
        F_Folder = objShell.NameSpace(F_Path)
        Dim F_FolderItem As Shell32.FolderItem = F_Folder.ParseName(F_File)

        Dim Kuisei_Ri As String


        'Rating
        Dim Farst_suuti As Integer = 0
        ' Each property first checks one likely index (19 for rating), then a narrow range, then 0
        ' to 600. The first match wins, and the GoTo skips the wider searches.
        Kuisei_Ri = F_Folder.GetDetailsOf(F_Folder.Items(), 19).ToString
        If Kuisei_Ri = Name_Hyoka Then
            _ratingColumn = 19
        ElseIf Kuisei_Ri = Name_Hyoka_SHI Then
            _ratingColumn = 19
        ElseIf Kuisei_Ri = "評価" Then
            _ratingColumn = 19
        ElseIf Kuisei_Ri = "Rating" Then
            _ratingColumn = 19
        Else
            ' Narrow range 16 to 30: a match jumps straight to the label below, so the 0 to 600
            ' scan runs only when nothing matched here.
            Farst_suuti = 0
            For D = 16 To 30 'Vista　は一覧が16～　だけども32～　もとりあえず試す
                Kuisei_Ri = F_Folder.GetDetailsOf(F_Folder.Items(), D)
                If Kuisei_Ri.ToString = Name_Hyoka Then
                    _ratingColumn = D
                    Farst_suuti = Farst_suuti + 1
                    GoTo NIJI_DAIHYOU01
                ElseIf Kuisei_Ri.ToString = Name_Hyoka_SHI Then
                    _ratingColumn = D
                    Farst_suuti = Farst_suuti + 1
                    GoTo NIJI_DAIHYOU01
                ElseIf Kuisei_Ri.ToString = "評価" Then
                    _ratingColumn = D
                    Farst_suuti = Farst_suuti + 1
                    GoTo NIJI_DAIHYOU01
                ElseIf Kuisei_Ri.ToString = "Rating" Then
                    _ratingColumn = D
                    Farst_suuti = Farst_suuti + 1
                    GoTo NIJI_DAIHYOU01
                End If
            Next
            ' Wide scan, stopping at the lowest index whose text matches; if none matches,
            ' _ratingColumn keeps the value it had before this call.
            Farst_suuti = 0
            For D = 0 To 600 'ファイル登録数は200だけども、取りあえず広めに
                Dim K_Ri As String = F_Folder.GetDetailsOf(F_Folder.Items(), D)
                If K_Ri.ToString = Name_Hyoka Then
                    _ratingColumn = D
                    Farst_suuti = Farst_suuti + 1
                    Exit For
                ElseIf K_Ri.ToString = Name_Hyoka_SHI Then
                    _ratingColumn = D
                    Farst_suuti = Farst_suuti + 1
                    Exit For
                ElseIf K_Ri.ToString = "評価" Then
                    _ratingColumn = D
                    Farst_suuti = Farst_suuti + 1
                    Exit For
                ElseIf K_Ri.ToString = "Rating" Then
                    _ratingColumn = D
                    Farst_suuti = Farst_suuti + 1
                    Exit For
                End If
            Next
        End If
NIJI_DAIHYOU01:
        ' "Not found" (still 0) and a match at index 0 both become -1, which the readers treat as
        ' no such column.
        If _ratingColumn <= 0 Then
            _ratingColumn = -1
        End If


        'Size
        Kuisei_Ri = F_Folder.GetDetailsOf(F_Folder.Items(), 31).ToString
        ' Dimensions use the same three-step search, with first index 31 and narrow range 16 to
        ' 32.
        If Kuisei_Ri = Name_Hontai Then
            _sizeColumn = 31
        ElseIf Kuisei_Ri = Name_Hontai_SHI Then
            _sizeColumn = 31
        ElseIf Kuisei_Ri = "大きさ" Then
            _sizeColumn = 31
        ElseIf Kuisei_Ri = "Dimensions" Then
            _sizeColumn = 31
        Else
            For D = 16 To 32 'Vista　は一覧が16～　だけども32～　もとりあえず試す
                Kuisei_Ri = F_Folder.GetDetailsOf(F_Folder.Items(), D)
                If Kuisei_Ri.ToString = Name_Hontai Then
                    _sizeColumn = D
                    Farst_suuti = Farst_suuti + 1
                    GoTo NIJI_DAIHYOU02
                ElseIf Kuisei_Ri.ToString = Name_Hontai_SHI Then
                    _sizeColumn = D
                    Farst_suuti = Farst_suuti + 1
                    GoTo NIJI_DAIHYOU02
                ElseIf Kuisei_Ri.ToString = "大きさ" Then
                    _sizeColumn = D
                    Farst_suuti = Farst_suuti + 1
                    GoTo NIJI_DAIHYOU02
                ElseIf Kuisei_Ri.ToString = "Dimensions" Then
                    _sizeColumn = D
                    Farst_suuti = Farst_suuti + 1
                    GoTo NIJI_DAIHYOU02
                End If
            Next
            Farst_suuti = 0
            For D = 0 To 600 'ファイル登録数は200だけども、取りあえず広めに
                Dim K_Ri As String = F_Folder.GetDetailsOf(F_Folder.Items(), D)
                If K_Ri.ToString = Name_Hontai Then
                    _sizeColumn = D
                    Farst_suuti = Farst_suuti + 1
                    Exit For
                ElseIf K_Ri.ToString = Name_Hontai_SHI Then
                    _sizeColumn = D
                    Farst_suuti = Farst_suuti + 1
                    Exit For
                ElseIf K_Ri.ToString = "大きさ" Then
                    _sizeColumn = D
                    Farst_suuti = Farst_suuti + 1
                    Exit For
                ElseIf K_Ri.ToString = "Dimensions" Then
                    _sizeColumn = D
                    Farst_suuti = Farst_suuti + 1
                    Exit For
                End If
            Next
        End If
NIJI_DAIHYOU02:
        If _sizeColumn <= 0 Then
            _sizeColumn = -1
        End If


        'Tags
        Kuisei_Ri = F_Folder.GetDetailsOf(F_Folder.Items(), 18).ToString
        ' Tags use the same search, with first index 18 and narrow range 16 to 30.
        If Kuisei_Ri = Name_taguHairetu Then
            _tagsColumn = 18
        ElseIf Kuisei_Ri = Name_taguHairetu_SHI Then
            _tagsColumn = 18
        ElseIf Kuisei_Ri = "タグ" Then
            _tagsColumn = 18
        ElseIf Kuisei_Ri = "Tags" Then
            _tagsColumn = 18
        Else
            For D = 16 To 30 'Vista　は一覧が16～　だけども32～　もとりあえず試す
                Kuisei_Ri = F_Folder.GetDetailsOf(F_Folder.Items(), D)
                If Kuisei_Ri.ToString = Name_taguHairetu Then
                    _tagsColumn = D
                    Farst_suuti = Farst_suuti + 1
                    GoTo NIJI_DAIHYOU_03
                ElseIf Kuisei_Ri.ToString = Name_taguHairetu_SHI Then
                    _tagsColumn = D
                    Farst_suuti = Farst_suuti + 1
                    GoTo NIJI_DAIHYOU_03
                ElseIf Kuisei_Ri.ToString = "タグ" Then
                    _tagsColumn = D
                    Farst_suuti = Farst_suuti + 1
                    GoTo NIJI_DAIHYOU_03
                ElseIf Kuisei_Ri.ToString = "Tags" Then
                    _tagsColumn = D
                    Farst_suuti = Farst_suuti + 1
                    GoTo NIJI_DAIHYOU_03
                End If
            Next
            Farst_suuti = 0
            For D = 0 To 600 'ファイル登録数は200だけども、取りあえず広めに
                Dim K_Ri As String = F_Folder.GetDetailsOf(F_Folder.Items(), D)
                If K_Ri.ToString = Name_taguHairetu Then
                    _tagsColumn = D
                    Farst_suuti = Farst_suuti + 1
                    Exit For
                ElseIf K_Ri.ToString = Name_taguHairetu_SHI Then
                    _tagsColumn = D
                    Farst_suuti = Farst_suuti + 1
                    Exit For
                ElseIf K_Ri.ToString = "タグ" Then
                    _tagsColumn = D
                    Farst_suuti = Farst_suuti + 1
                    Exit For
                ElseIf K_Ri.ToString = "Tags" Then
                    _tagsColumn = D
                    Farst_suuti = Farst_suuti + 1
                    Exit For
                End If
            Next
        End If
NIJI_DAIHYOU_03:

        If _tagsColumn <= 0 Then
            _tagsColumn = -1
        End If


        'Orientation
        Kuisei_Ri = F_Folder.GetDetailsOf(F_Folder.Items(), 241).ToString
        ' Orientation uses first index 241 and narrow range 238 to 250, then the same 0 to 600
        ' scan.
        If Kuisei_Ri = Name_DSexe_Muki Then
            _orientationColumn = 241
        ElseIf Kuisei_Ri = Name_DSexe_Muki_SHI Then
            _orientationColumn = 241
        ElseIf Kuisei_Ri = "向き" Then
            _orientationColumn = 241
        ElseIf Kuisei_Ri = "Orientation" Then
            _orientationColumn = 241
        Else
            For D = 238 To 250 '238～250　なのでここから探し始める
                Kuisei_Ri = F_Folder.GetDetailsOf(F_Folder.Items(), D)
                If Kuisei_Ri.ToString = Name_DSexe_Muki Then
                    _orientationColumn = D
                    Farst_suuti = Farst_suuti + 1
                    GoTo NIJI_DAIHYOU_04
                ElseIf Kuisei_Ri.ToString = Name_DSexe_Muki_SHI Then
                    _orientationColumn = D
                    Farst_suuti = Farst_suuti + 1
                    GoTo NIJI_DAIHYOU_04
                ElseIf Kuisei_Ri.ToString = "向き" Then
                    _orientationColumn = D
                    Farst_suuti = Farst_suuti + 1
                    GoTo NIJI_DAIHYOU_04
                ElseIf Kuisei_Ri.ToString = "Orientation" Then
                    _orientationColumn = D
                    Farst_suuti = Farst_suuti + 1
                    GoTo NIJI_DAIHYOU_04
                End If
            Next
            Farst_suuti = 0
            For D = 0 To 600 'ファイル登録数は200だけども、取りあえず広めに
                Dim K_Ri As String = F_Folder.GetDetailsOf(F_Folder.Items(), D)
                If K_Ri.ToString = Name_DSexe_Muki Then
                    _orientationColumn = D
                    Farst_suuti = Farst_suuti + 1
                    Exit For
                ElseIf K_Ri.ToString = Name_DSexe_Muki_SHI Then
                    _orientationColumn = D
                    Farst_suuti = Farst_suuti + 1
                    Exit For
                ElseIf K_Ri.ToString = "向き" Then
                    _orientationColumn = D
                    Farst_suuti = Farst_suuti + 1
                    Exit For
                ElseIf K_Ri.ToString = "Orientation" Then
                    _orientationColumn = D
                    Farst_suuti = Farst_suuti + 1
                    Exit For
                End If
            Next
        End If
NIJI_DAIHYOU_04:
        If _orientationColumn <= 0 Then
            _orientationColumn = -1
        End If


    End Sub


    ''' <summary>
    ''' Returns the orientation as a number taken from the file's orientation detail text, and
    ''' stores the same number in _ratingText.
    ''' </summary>
    Public Function ReadOrientationDegrees(ByVal FilePath As String) As Integer

        '回転度数情報がない　という人用
        If _orientationColumn < 0 Then
            ' Without an orientation column the result is 0 and the file is not touched.
            _ratingText = 0
            Return 0
        End If

        ' A missing file also gives 0, but it leaves _ratingText unchanged.
        If Not File.Exists(FilePath) Then
            Return 0
        End If
        Dim Str01 As String
        Dim F_Folder As Shell32.Folder
        Dim F_File As String = Path.GetFileName(FilePath)
        Dim F_Path As String = Path.GetDirectoryName(FilePath)
        F_Folder = objShell.NameSpace(F_Path)
        Dim F_FolderItem As FolderItem = F_Folder.ParseName(F_File)

        Str01 = F_Folder.GetDetailsOf(F_FolderItem, _orientationColumn).ToString

        ' The fixed text 標準 counts as 0; any other text is scanned for its first run of digits.
        If Str01 = "標準" Then
            _ratingText = 0
        Else
            Dim hairetu_Flag_atai As Boolean = False
            Dim Kotae1 As String = ""
            ' Example: for "Rotate 90 degrees" the digits 9 and 0 are collected, then the space
            ' after them sets D to 1000, which ends the loop. Kotae1 is "90" and any later digits
            ' are ignored.
            For D = 1 To Len(Str01)
                Dim Kotae6 As String = Mid(Str01, D, 1)
                If Kotae6 >= "0" And Kotae6 <= "9" Then
                    Kotae1 = Kotae1 & Kotae6
                    hairetu_Flag_atai = True
                Else
                    If hairetu_Flag_atai = True Then
                        D = 1000
                    End If
                End If
            Next
            ' Val of an empty string is 0, so a text without digits gives 0.
            _ratingText = Val(Kotae1)
        End If
        Return CInt(_ratingText)

    End Function

    ''' <summary>
    ''' Reads the rating, tags, dimensions and file times of one file into the public fields and
    ''' returns the rating.
    ''' </summary>
    Public Function ReadFileDetails(ByVal FilePath As String) As Integer


        Dim F_File As String
        Dim F_Path As String
        Dim F_Folder As Folder
        Dim F_FolderItem As FolderItem

        Dim Hyoka As String
        Dim point0_metadata As String

        '評価があるかチェックして
        If _ratingColumn < 0 Then
            ' Without a rating column the rating is 0 and File.Exists is not checked, so the
            ' missing-file defaults below apply only when a rating column exists.
            _ratingValue = 0
            ' The tags and size columns below still read the file's folder item.
            F_Folder = objShell.NameSpace(Path.GetDirectoryName(FilePath))
            F_FolderItem = F_Folder.ParseName(Path.GetFileName(FilePath))
        Else
            If Not File.Exists(FilePath) Then
                _tagsText = ""
                _imageWidth = 0
                _imageHeight = 0
                ' Missing file: both times are set to twenty years before now and passed through
                ' FormatDate, so callers still get text in the usual layout. Tags are emptied, the
                ' size is 0 by 0, and 0 is returned.
                Dim Nowtime As Date = DateAdd(DateInterval.Year, -20, Now)
                _modifiedText = FormatDate(Nowtime.ToString)  'もともとの仕組みを生かすべくデータ変換しておく
                _createdText = FormatDate(Nowtime.ToString)
                _ratingValue = 0
                Return _ratingValue
            End If


            F_Path = Path.GetDirectoryName(FilePath)
            F_File = Path.GetFileName(FilePath)


            F_Folder = objShell.NameSpace(F_Path)
            F_FolderItem = F_Folder.ParseName(F_File)

            ' A leading left-to-right mark (U+200E) is skipped so that the rating digit becomes
            ' the first character.
            point0_metadata = ChrW(&H200E)

            Hyoka = F_Folder.GetDetailsOf(F_FolderItem, _ratingColumn).ToString
            If CType(Mid(Hyoka, 1, 1), String) = point0_metadata Then
                Hyoka = Mid(Hyoka, 2, 1)
            End If
            ' Only one character is kept; "3" becomes 3 through CInt, while an empty text or a
            ' non-digit character makes CInt throw and gives 0.
            Hyoka = Mid(Hyoka, 1, 1)

            If CType(Hyoka, String) = "評" Then
                'VISTA　の時。 評価が無印なら　評価がなかった扱いにする
                _ratingValue = 0
            Else
                Try
                    _ratingValue = CInt(Hyoka)
                Catch ex As Exception
                    _ratingValue = 0
                End Try
            End If
        End If

        ' Tags are copied as the raw detail text. This block and the size block use F_Folder and
        ' F_FolderItem, which are set in either branch above.
        If _tagsColumn > 0 Then
            Dim TAGU As String = F_Folder.GetDetailsOf(F_FolderItem, _tagsColumn).ToString
            Try
                _tagsText = TAGU
            Catch ex As Exception
                _tagsText = ""
            End Try
        End If


        If _sizeColumn > 0 Then

            Dim sizebetu As String = F_Folder.GetDetailsOf(F_FolderItem, _sizeColumn).ToString
            ' The left-to-right mark is removed as for the rating, but here the whole rest of the
            ' text is kept.
            If CType(Mid(sizebetu, 1, 1), String) = point0_metadata Then
                sizebetu = Mid(sizebetu, 2)
            End If

            Dim Test_moji8 As String
            Dim Gazou_X As Integer = 0
            Dim Gazou_Y As Integer = 0

            Dim kizami1 As Integer = 1
            ' This loop builds the width from the leading digits. Non-digits before any digit add
            ' Val 0 and are passed over. The first non-digit after a digit sets kizami1 and ends
            ' the loop by pushing C past the length.
            For C = 1 To Len(sizebetu)
                Test_moji8 = Mid(sizebetu, C, 1)
                If (Test_moji8 < "0" Or Test_moji8 > "9") And Not (Gazou_X = 0) Then
                    '幅と高さの境目
                    kizami1 = C
                    C = 100000
                Else
                    Gazou_X = Gazou_X * 10 + Val(Test_moji8)
                    kizami1 = C
                End If
            Next

            ' Example: "4000 x 3000" gives width 4000 and kizami1 5 (the space). This loop skips
            ' the space and the x and builds height 3000; any further digits in the text would be
            ' appended to the height.
            For C = kizami1 To Len(sizebetu)
                Test_moji8 = Mid(sizebetu, C, 1)
                If Test_moji8 < "0" Or Test_moji8 > "9" Then
                    Continue For
                End If
                Gazou_Y = Gazou_Y * 10 + Val(Test_moji8)
            Next

            _imageWidth = Gazou_X
            _imageHeight = Gazou_Y

            ' Both zero means the text held no digits. The image is then decoded with
            ' Image.FromFile to read its size, and any failure leaves 0 by 0.
            If Gazou_X = 0 And Gazou_Y = 0 Then
                '項目一覧に 大きさ がある人はそこから情報を得るとして
                '項目一覧に 大きさ がなければ画像使用した時に奥から情報を得る
                Try
                    Dim Gz As Bitmap = CType(Image.FromFile(FilePath), Bitmap)
                    _imageWidth = Gz.Width
                    _imageHeight = Gz.Height
                Catch ex As Exception
                    _imageWidth = 0
                    _imageHeight = 0
                End Try
            End If
        End If

        ' The times are read even when the detail lookups found nothing: _modifiedText holds the
        ' last write time and _createdText the creation time.
        Dim metadata_created_Time As Date = File.GetLastWriteTime(FilePath)
        Dim add_Time_Data_NEO As Date = File.GetCreationTime(FilePath)

        _modifiedText = FormatDate(metadata_created_Time.ToString)
        _createdText = FormatDate(add_Time_Data_NEO.ToString)

        Return _ratingValue

    End Function


    ''' <summary>
    ''' Builds yyyy/MM/dd HH:mm:ss with zero padding. Each part gets zeros in front and is cut with
    ''' Right, so month 3 gives "003" and then "03", and hour 9 gives "09".
    ''' </summary>
    Public Function FormatDate(ByVal pointTIME As Date) As String
        Dim YEAR As Integer
        Dim MON As Integer
        Dim DAY As Integer
        Dim HOU As Integer
        Dim MIN As Integer
        Dim SEC As Integer

        YEAR = pointTIME.Year
        MON = pointTIME.Month
        DAY = pointTIME.Day
        HOU = pointTIME.Hour
        MIN = pointTIME.Minute
        SEC = pointTIME.Second

        Dim stH As String = ""
        stH = Right("0000" & YEAR.ToString, 4) & "/"
        stH = stH & Right("00" & MON.ToString, 2) & "/"
        stH = stH & Right("00" & DAY.ToString, 2) & " "
        stH = stH & Right("00" & HOU.ToString, 2) & ":"
        stH = stH & Right("00" & MIN.ToString, 2) & ":"
        stH = stH & Right("00" & SEC.ToString, 2) & ""

        Return stH

    End Function

    ''' <summary>
    ''' Loads the list file of column names into aray and the Name_ fields; any read failure shows a
    ''' message and ends the program.
    ''' </summary>
    Private Sub Key_Gap() '項目ファイルデータの読み込み

        Dim Plopately_ItirandokoroHakken_Akidoko As String

        ' The list file path is the string btm returns for AppState.PlopatyListFileName.
        Dim ListFile As String = CType(AppState.MainFormInstance.btm(AppState.PlopatyListFileName, True), String)
        Dim FileNumber As Integer = FreeFile() 'ファイルを開く
        Dim Kaishi_iti As Integer = 0
' Opening is retried up to 100 times, 100 ms apart, about 10 seconds in all. After the last
' failure execution carries on, the first Input fails, and control goes to error_File.
Try_Again:

        Try
            FileOpen(FileNumber, ListFile, OpenMode.Input)
        Catch ex As Exception
            Kaishi_iti = Kaishi_iti + 1
            System.Threading.Thread.Sleep(100)
            If Kaishi_iti < 100 Then GoTo Try_Again
        End Try

        Dim i As Integer = 0
        Dim reado2 As String
        Dim reado3 As String
        Dim reado4 As String

' Fields are skipped until the start marker 開始 is read; reaching the end of the file first goes to
' error_File.
Kokomade05:

        Try
            Input(FileNumber, reado2)
            If reado2 <> "開始" Then
                GoTo Kokomade05
            End If
        Catch ex As Exception
            GoTo error_File
        End Try

        ' Each pass reads a key, a name and an alternate name, and empty keys are skipped. The key
        ' 終了 ends the loop before it is stored, so i ends one past the last stored row.
        Do
            i = i + 1
Kokomade04:
            Try
                Input(FileNumber, reado2)
                If reado2 = "" Then
                    GoTo Kokomade04
                End If
                Input(FileNumber, reado3)
                Input(FileNumber, reado4)
            Catch ex As Exception
                GoTo error_File
            End Try

            If reado2 = "終了" Then Exit Do
            aray(i, 1) = reado2
            aray(i, 2) = reado3
            aray(i, 3) = reado4

        Loop

        ' Rows 0 to i are checked, including the unfilled row 0. When a key appears twice, the
        ' names from the later row win.
        For J = 0 To i
            reado2 = aray(J, 1)
            reado3 = aray(J, 2)
            reado4 = aray(J, 3)
            If reado2 = "評価" Then
                Name_Hyoka = reado3
                Name_Hyoka_SHI = reado4
            ElseIf reado2 = "大きさ" Then
                Name_Hontai = reado3
                Name_Hontai_SHI = reado4
            ElseIf reado2 = "タグ" Then
                Name_taguHairetu = reado3
                Name_taguHairetu_SHI = reado4
            ElseIf reado2 = "向き" Then
                Name_DSexe_Muki = reado3
                Name_DSexe_Muki_SHI = reado4
            End If
        Next

        ' The file is closed only on this path; the error path ends the process instead.
        FileClose(FileNumber)
        Exit Sub

error_File:
        Plopately_ItirandokoroHakken_Akidoko = "Plopately項目一覧.dat が正常に読み込めません"
        MsgBox(Plopately_ItirandokoroHakken_Akidoko)
        End_plopate()

    End Sub

    ''' <summary>
    ''' End stops the whole application immediately.
    ''' </summary>
    Private Sub End_plopate()
        End
    End Sub

End Class

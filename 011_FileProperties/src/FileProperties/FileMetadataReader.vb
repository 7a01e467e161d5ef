' Reads Windows Shell detail values for one file through the Shell32 COM folder interface and
' stores the results in public fields. ReadColumnIndexes finds the detail columns for rating,
' dimensions, tags, orientation and length by header text and records each index, or -1 when none
' is found. ReadOrientation and ReadFileProperties then read one file's values from those indexes
' and parse the text into numbers. Until ReadColumnIndexes runs, each column field holds 0: the
' rating and orientation readers use 0 as a real index, while the tags, length and dimensions
' reads skip it. FormatTimestamp and ParseDuration are the shared text helpers.
Namespace FileProperties
Public Class FileMetadataReader
    ''' <summary>
    ''' One Shell COM object, created in the constructor and reused for every folder lookup in the
    ''' methods below.
    ''' </summary>
    Dim shellApp As Shell32.ShellClass
    Sub New()
        shellApp = New Shell32.ShellClass
    End Sub

    ''' <summary>
    ''' Column indexes start at 0, and ReadColumnIndexes sets each one to the index it finds or to
    ''' -1; a found index of 0 is also turned into -1.
    ''' </summary>
    Public RatingColumn As Integer = 0
    ''' <summary>
    ''' Rating starts at -1 until a read sets it; it and the fields after it are outputs overwritten
    ''' by ReadFileProperties or ReadOrientation, for callers to read after the call returns.
    ''' </summary>
    Public Rating As Integer = -1
    Public DimensionsColumn As Integer = 0
    Public TagsColumn As Integer = 0
    Public OrientationColumn As Integer = 0
    Public LengthColumn As Integer = 0
    Public Width As Integer
    Public Height As Integer
    Public ModifiedText As String
    Public CreatedText As String
    Public Tags As String
    Public OrientationText As String
    Public LengthText As String
    ''' <summary>
    ''' Total seconds parsed from LengthText by ParseDuration.
    ''' </summary>
    Public LengthSeconds As Integer

    ''' <summary>
    ''' Extra header names compared alongside the literal Japanese and English names in
    ''' ReadColumnIndexes; each jpname and enname field is tried before the literals.
    ''' </summary>
    Dim jpname_評価 As String = "うんこ"
    Dim jpname_大きさ As String = "うんこ"
    Dim jpname_タグ As String = "うんこ"
    Dim jpname_向き As String = "うんこ"
    Dim enname_評価 As String = "うんこ"
    Dim enname_大きさ As String = "うんこ"
    Dim enname_タグ As String = "うんこ"
    Dim enname_向き As String = "うんこ"

    ''' <summary>
    ''' For each property, this compares header text at the property's usual index first, then over
    ''' a nearby window, then across 0 to 600, and stops at the first match. Only the folder of
    ''' fullPath matters here, because the header text comes from the folder rather than from the
    ''' file.
    ''' </summary>
    Public Sub ReadColumnIndexes(fullPath As String)
        Dim header As Object
        Dim dirName As String = System.IO.Path.GetDirectoryName(fullPath)
        Dim shellFolder As Shell32.Folder
        Dim fileName As String = System.IO.Path.GetFileName(fullPath)
        shellFolder = shellApp.NameSpace(dirName)
        Dim item As Shell32.FolderItem = shellFolder.ParseName(fileName)
        Dim cnt As Integer = 0
        Dim found As Boolean
        Dim col As Integer
        Dim colName As String

        ' The text read for shellFolder.Items at a column index is compared against header names,
        ' so a match marks that index as the property's column.
        header = shellFolder.GetDetailsOf(shellFolder.Items, 19).ToString
        If header = jpname_評価 Then
            RatingColumn = 19
        ElseIf header = enname_評価 Then
            RatingColumn = 19
        ElseIf header = "評価" Then
            RatingColumn = 19
        ElseIf header = "Rating" Then
            RatingColumn = 19
        Else
            ' Rating search order is columns 16 to 30 first, then the full 0 to 600 scan, which
            ' runs only when that window has no match; within each scan the lowest matching index
            ' wins.
            cnt = 0
            found = False
            For col = 16 To 30
                colName = shellFolder.GetDetailsOf(shellFolder.Items, col)
                If colName.ToString = jpname_評価 Then
                    RatingColumn = col
                    cnt += 1
                    found = True
                    Exit For
                End If
                If colName.ToString = enname_評価 Then
                    RatingColumn = col
                    cnt += 1
                    found = True
                    Exit For
                End If
                If colName.ToString = "評価" Then
                    RatingColumn = col
                    cnt += 1
                    found = True
                    Exit For
                End If
                If colName.ToString = "Rating" Then
                    RatingColumn = col
                    cnt += 1
                    found = True
                    Exit For
                End If
            Next
            If Not found Then
                cnt = 0
                For col = 0 To 600
                    colName = shellFolder.GetDetailsOf(shellFolder.Items, col)
                    If colName.ToString = jpname_評価 Then
                        RatingColumn = col
                        cnt += 1
                        Exit For
                    End If
                    If colName.ToString = enname_評価 Then
                        RatingColumn = col
                        cnt += 1
                        Exit For
                    End If
                    If colName.ToString = "評価" Then
                        RatingColumn = col
                        cnt += 1
                        Exit For
                    End If
                    If colName.ToString = "Rating" Then
                        RatingColumn = col
                        cnt += 1
                        Exit For
                    End If
                Next
            End If
        End If
        ' A result of 0, whether it is the untouched default or a match at column 0, is stored as
        ' -1, the not-found value that the readers below test.
        If RatingColumn <= 0 Then
            RatingColumn = -1
        End If

        ' Dimensions use the same three-stage search: expected at 31, with a window of 16 to 32.
        header = shellFolder.GetDetailsOf(shellFolder.Items, 31).ToString
        If header = jpname_大きさ Then
            DimensionsColumn = 31
        ElseIf header = enname_大きさ Then
            DimensionsColumn = 31
        ElseIf header = "大きさ" Then
            DimensionsColumn = 31
        ElseIf header = "Dimensions" Then
            DimensionsColumn = 31
        Else
            found = False
            For col = 16 To 32
                colName = shellFolder.GetDetailsOf(shellFolder.Items, col)
                If colName.ToString = jpname_大きさ Then
                    DimensionsColumn = col
                    cnt += 1
                    found = True
                    Exit For
                End If
                If colName.ToString = enname_大きさ Then
                    DimensionsColumn = col
                    cnt += 1
                    found = True
                    Exit For
                End If
                If colName.ToString = "大きさ" Then
                    DimensionsColumn = col
                    cnt += 1
                    found = True
                    Exit For
                End If
                If colName.ToString = "Dimensions" Then
                    DimensionsColumn = col
                    cnt += 1
                    found = True
                    Exit For
                End If
            Next
            If Not found Then
                cnt = 0
                For col = 0 To 600
                    colName = shellFolder.GetDetailsOf(shellFolder.Items, col)
                    If colName.ToString = jpname_大きさ Then
                        DimensionsColumn = col
                        cnt += 1
                        Exit For
                    End If
                    If colName.ToString = enname_大きさ Then
                        DimensionsColumn = col
                        cnt += 1
                        Exit For
                    End If
                    If colName.ToString = "大きさ" Then
                        DimensionsColumn = col
                        cnt += 1
                        Exit For
                    End If
                    If colName.ToString = "Dimensions" Then
                        DimensionsColumn = col
                        cnt += 1
                        Exit For
                    End If
                Next
            End If
        End If
        If DimensionsColumn <= 0 Then
            DimensionsColumn = -1
        End If

        ' Tags are expected at 18, with a window of 16 to 30.
        header = shellFolder.GetDetailsOf(shellFolder.Items, 18).ToString
        If header = jpname_タグ Then
            TagsColumn = 18
        ElseIf header = enname_タグ Then
            TagsColumn = 18
        ElseIf header = "タグ" Then
            TagsColumn = 18
        ElseIf header = "Tags" Then
            TagsColumn = 18
        Else
            found = False
            For col = 16 To 30
                colName = shellFolder.GetDetailsOf(shellFolder.Items, col)
                If colName.ToString = jpname_タグ Then
                    TagsColumn = col
                    cnt += 1
                    found = True
                    Exit For
                End If
                If colName.ToString = enname_タグ Then
                    TagsColumn = col
                    cnt += 1
                    found = True
                    Exit For
                End If
                If colName.ToString = "タグ" Then
                    TagsColumn = col
                    cnt += 1
                    found = True
                    Exit For
                End If
                If colName.ToString = "Tags" Then
                    TagsColumn = col
                    cnt += 1
                    found = True
                    Exit For
                End If
            Next
            If Not found Then
                cnt = 0
                For col = 0 To 600
                    colName = shellFolder.GetDetailsOf(shellFolder.Items, col)
                    If colName.ToString = jpname_タグ Then
                        TagsColumn = col
                        cnt += 1
                        Exit For
                    End If
                    If colName.ToString = enname_タグ Then
                        TagsColumn = col
                        cnt += 1
                        Exit For
                    End If
                    If colName.ToString = "タグ" Then
                        TagsColumn = col
                        cnt += 1
                        Exit For
                    End If
                    If colName.ToString = "Tags" Then
                        TagsColumn = col
                        cnt += 1
                        Exit For
                    End If
                Next
            End If
        End If
        If TagsColumn <= 0 Then
            TagsColumn = -1
        End If

        ' Orientation is expected at 241, with a window of 238 to 250.
        header = shellFolder.GetDetailsOf(shellFolder.Items, 241).ToString
        If header = jpname_向き Then
            OrientationColumn = 241
        ElseIf header = enname_向き Then
            OrientationColumn = 241
        ElseIf header = "向き" Then
            OrientationColumn = 241
        ElseIf header = "Orientation" Then
            OrientationColumn = 241
        Else
            found = False
            For col = 238 To 250
                colName = shellFolder.GetDetailsOf(shellFolder.Items, col)
                If colName.ToString = jpname_向き Then
                    OrientationColumn = col
                    cnt += 1
                    found = True
                    Exit For
                End If
                If colName.ToString = enname_向き Then
                    OrientationColumn = col
                    cnt += 1
                    found = True
                    Exit For
                End If
                If colName.ToString = "向き" Then
                    OrientationColumn = col
                    cnt += 1
                    found = True
                    Exit For
                End If
                If colName.ToString = "Orientation" Then
                    OrientationColumn = col
                    cnt += 1
                    found = True
                    Exit For
                End If
            Next
            If Not found Then
                cnt = 0
                For col = 0 To 600
                    colName = shellFolder.GetDetailsOf(shellFolder.Items, col)
                    If colName.ToString = jpname_向き Then
                        OrientationColumn = col
                        cnt += 1
                        Exit For
                    End If
                    If colName.ToString = enname_向き Then
                        OrientationColumn = col
                        cnt += 1
                        Exit For
                    End If
                    If colName.ToString = "向き" Then
                        OrientationColumn = col
                        cnt += 1
                        Exit For
                    End If
                    If colName.ToString = "Orientation" Then
                        OrientationColumn = col
                        cnt += 1
                        Exit For
                    End If
                Next
            End If
        End If
        If OrientationColumn <= 0 Then
            OrientationColumn = -1
        End If

        ' Length compares only against the name 長さ, expected at 27 with a window of 26 to 30; no
        ' English name is tried, so only a column titled 長さ is ever found.
        header = shellFolder.GetDetailsOf(shellFolder.Items, 27).ToString
        If header = "長さ" Then
            LengthColumn = 27
        Else
            found = False
            For col = 26 To 30
                colName = shellFolder.GetDetailsOf(shellFolder.Items, col)
                If colName.ToString = "長さ" Then
                    LengthColumn = col
                    cnt += 1
                    found = True
                    Exit For
                End If
            Next
            If Not found Then
                cnt = 0
                For col = 0 To 600
                    colName = shellFolder.GetDetailsOf(shellFolder.Items, col)
                    If colName.ToString = "長さ" Then
                        LengthColumn = col
                        cnt += 1
                        Exit For
                    End If
                Next
            End If
        End If
        If LengthColumn <= 0 Then
            LengthColumn = -1
        End If
    End Sub

    ''' <summary>
    ''' Returns the first run of digits in the file's orientation text, or 0. With no orientation
    ''' column, OrientationText becomes "0". If the file does not exist, 0 is returned and
    ''' OrientationText keeps its previous value.
    ''' </summary>
    Public Function ReadOrientation(fullPath As String) As Integer
        If OrientationColumn < 0 Then
            OrientationText = CStr(0)
            Return 0
        End If
        If Not System.IO.File.Exists(fullPath) Then
            Return 0
        End If
        Dim detail As String
        Dim dirName As String = System.IO.Path.GetDirectoryName(fullPath)
        Dim shellFolder As Shell32.Folder
        Dim fileName As String = System.IO.Path.GetFileName(fullPath)
        shellFolder = shellApp.NameSpace(dirName)
        Dim item As Shell32.FolderItem = shellFolder.ParseName(fileName)
        detail = shellFolder.GetDetailsOf(item, OrientationColumn).ToString
        ' The text 標準 maps directly to 0.
        If detail = "標準" Then
            OrientationText = CStr(0)
        Else
            ' Collects characters from the first digit up to the next non-digit, and setting pos
            ' past the length ends the loop. Example: "a 270 b" gives digits "270" and a result of
            ' 270; text with no digits gives Val("") = 0.
            Dim started As Boolean = False
            Dim digits As String = ""
            For pos As Integer = 1 To Len(detail)
                Dim ch As String = Mid(detail, pos, 1)
                If "0" <= ch And ch <= "9" Then
                    digits += ch
                    started = True
                ElseIf started Then
                    pos = 1000
                End If
            Next
            OrientationText = CStr(Val(digits))
        End If
        ' CInt reparses the stored text, so the returned number matches OrientationText.
        Return CInt(OrientationText)
    End Function

    ''' <summary>
    ''' Fills Rating, Tags, LengthText, LengthSeconds, Width, Height, ModifiedText and CreatedText
    ''' for one file and returns Rating. Each column is read only when its index is usable: rating
    ''' when it is not negative, and the others when they are above zero.
    ''' </summary>
    Public Function ReadFileProperties(fullPath As String) As Integer
        Dim lrm As String
        Dim ratingDetail As String
        Dim dimensionsDetail As String
        Dim tagsDetail As String
        Dim lengthDetail As String
        Dim dirName As String
        Dim shellFolder As Shell32.Folder
        Dim fileName As String
        Dim item As Shell32.FolderItem
        Dim pastDate As DateTime

        ' With no rating column, Rating is 0 and only the folder and item are resolved, so the
        ' tags, length and dimensions reads below can still use them.
        If RatingColumn < 0 Then
            Rating = 0
            dirName = System.IO.Path.GetDirectoryName(fullPath)
            fileName = System.IO.Path.GetFileName(fullPath)
            shellFolder = shellApp.NameSpace(dirName)
            If shellFolder IsNot Nothing Then item = shellFolder.ParseName(fileName)
            ' lrm is U+200E, the left-to-right mark that the rating and dimensions text is checked
            ' for at its start and stripped of before parsing.
            lrm = ChrW(&H200E)
        Else
            ' For a missing file, tags are emptied, size and rating are set to zero, and both
            ' timestamps are set 20 years before now; the method then returns before any shell
            ' call.
            If Not System.IO.File.Exists(fullPath) Then
                Tags = ""
                Width = 0
                Height = 0
                pastDate = DateAdd(DateInterval.Year, -20, Now)
                ModifiedText = FormatTimestamp(CDate(pastDate.ToString))
                CreatedText = FormatTimestamp(CDate(pastDate.ToString))
                Rating = 0
                Return Rating
            End If
            dirName = System.IO.Path.GetDirectoryName(fullPath)
            fileName = System.IO.Path.GetFileName(fullPath)
            shellFolder = shellApp.NameSpace(dirName)
            item = shellFolder.ParseName(fileName)
            lrm = ChrW(&H200E)
            ratingDetail = shellFolder.GetDetailsOf(item, RatingColumn).ToString
            ' Keeps only the first real character: the second character after a leading LRM,
            ' otherwise the first. Example: LRM + "3..." gives "3", so Rating is 3; empty text
            ' makes CInt throw, so Rating becomes 0.
            If Mid(ratingDetail, 1, 1) = lrm Then
                ratingDetail = Mid(ratingDetail, 2, 1)
            End If
            ratingDetail = Mid(ratingDetail, 1, 1)
            ' Text starting with 評 is treated as no rating.
            If ratingDetail = "評" Then
                Rating = 0
            Else
                Try
                    Rating = CInt(ratingDetail)
                Catch ex As Exception
                    Rating = 0
                End Try
            End If
        End If

        ' Tags and length reuse shellFolder and item from the branch above.
        If TagsColumn > 0 Then
            tagsDetail = shellFolder.GetDetailsOf(item, TagsColumn).ToString
            Try
                Tags = tagsDetail
            Catch ex As Exception
                Tags = ""
            End Try
        End If

        If LengthColumn > 0 Then
            lengthDetail = shellFolder.GetDetailsOf(item, LengthColumn).ToString
            Try
                LengthText = lengthDetail
                ' If parsing throws, LengthText is cleared and LengthSeconds keeps its earlier
                ' value.
                LengthSeconds = ParseDuration(LengthText)
            Catch ex As Exception
                LengthText = ""
            End Try
        End If

        Dim widthEnd As Integer
        Dim widthValue As Integer
        Dim heightValue As Integer
        Dim ch As String
        Dim bmp As Bitmap
        Dim lastWrite As DateTime
        Dim created As DateTime
        ' Width is the first run of digits, and height is every digit after it; leading non-digits
        ' add Val 0 while widthValue is still 0. Example: "1920 x 1080" builds 1920, stops at the
        ' space with widthEnd = 5, then collects 1080 from the rest.
        If DimensionsColumn > 0 Then
            dimensionsDetail = shellFolder.GetDetailsOf(item, DimensionsColumn).ToString
            If Mid(dimensionsDetail, 1, 1) = lrm Then
                dimensionsDetail = Mid(dimensionsDetail, 2)
            End If
            ' widthValue and heightValue are locals, so they start at 0 on each call.
            widthEnd = 1
            For pos As Integer = 1 To Len(dimensionsDetail)
                ch = Mid(dimensionsDetail, pos, 1)
                If (ch < "0" Or ch > "9") And Not (widthValue = 0) Then
                    widthEnd = pos
                    pos = 100000
                Else
                    widthValue = CInt(widthValue * 10 + Val(ch))
                    widthEnd = pos
                End If
            Next
            ' Scanning restarts at widthEnd, the separator position, and skips every non-digit, so
            ' all remaining digits join into the height.
            For pos As Integer = widthEnd To Len(dimensionsDetail)
                ch = Mid(dimensionsDetail, pos, 1)
                If ch < "0" Or ch > "9" Then
                    Continue For
                End If
                heightValue = CInt(heightValue * 10 + Val(ch))
            Next
            Width = widthValue
            Height = heightValue
            ' When the shell gives no size, the image is decoded with Image.FromFile; a file that
            ' cannot load as an image leaves a size of 0 by 0.
            If widthValue = 0 And heightValue = 0 Then
                Try
                    Using img As Image = Image.FromFile(fullPath)
                        bmp = CType(img, Bitmap)
                        Width = bmp.Width
                        Height = bmp.Height
                        bmp.Dispose()
                    End Using
                Catch ex As Exception
                    Width = 0
                    Height = 0
                End Try
            End If
        End If
        ' Timestamps come from the file system, not the shell, and are read even when no column
        ' matched; the round trip through ToString and CDate drops fractional seconds.
        lastWrite = System.IO.File.GetLastWriteTime(fullPath)
        created = System.IO.File.GetCreationTime(fullPath)
        ModifiedText = FormatTimestamp(CDate(lastWrite.ToString))
        CreatedText = FormatTimestamp(CDate(created.ToString))
        Return Rating
    End Function

    ''' <summary>
    ''' Produces a fixed-width, 24-hour, zero-padded year/month/day hour:minute:second string of 19
    ''' characters; Right keeps the trailing digits, so month 3 becomes 03 and hour 9 becomes 09.
    ''' </summary>
    Public Function FormatTimestamp(t As DateTime) As String
        Dim dd, hh, mi, mm, ss As Integer
        Dim result As String
        Dim yy As Integer = t.Year
        mm = t.Month
        dd = t.Day
        hh = t.Hour
        mi = t.Minute
        ss = t.Second
        result = Right("0000" + yy.ToString, 4) + "/"
        result = result + Right("00" + mm.ToString, 2) + "/"
        result = result + Right("00" + dd.ToString, 2) + " "
        result = result + Right("00" + hh.ToString, 2) + ":"
        result = result + Right("00" + mi.ToString, 2) + ":"
        result = result & Right("00" + ss.ToString, 2) & ""
        Return result
    End Function

    ''' <summary>
    ''' Reads colon-separated numbers as base-60 groups and ignores other characters. Example:
    ''' "01:02:03" gives 1, then 1*60+2 = 62, then 62*60+3 = 3723 seconds; "5:30" gives 330, and
    ''' empty text gives 0.
    ''' </summary>
    Public Function ParseDuration(text As String) As Integer
        Dim part As Integer
        Dim total As Integer = 0
        part = 0
        For pos As Integer = 1 To Len(text)
            Dim ch As String = Mid(text, pos, 1)
            If "0" <= ch And ch <= "9" Then
                part = CInt(part * 10 + Val(ch))
            ElseIf ch = ":" Then
                total = total * 60 + part
                part = 0
            End If
        Next
        total = total * 60 + part
        Return total
    End Function

End Class
End Namespace

' Stand-in for the Windows Shell32 library (Shell.Application), which does not exist here: a
' folder's items and their detail columns, as the parts read them with NameSpace, ParseName,
' Items and GetDetailsOf. Given the folder's Items (or anything but an item) GetDetailsOf returns
' a column's Japanese header, given a FolderItem that file's value, never Nothing. Size and dates
' come from the file system; media length, rating, tags, dimensions and orientation are read by
' TagLibSharp. Only the members that the parts call.

Namespace Shell32

    ''' <summary>The special folders that the parts name; the values are those of Environment.SpecialFolder.</summary>
    Public Enum ShellSpecialFolderConstants
        ssfWINDOWS = 36
    End Enum

    Public Class Shell
        ''' <summary>The folder at a path or special-folder constant; Nothing when it does not exist.</summary>
        Public Function [NameSpace](ByVal vDir As Object) As Folder
            Dim folderPath As String
            If TypeOf vDir Is String Then
                folderPath = CStr(vDir)
            Else
                folderPath = Environment.GetFolderPath(CType(CInt(vDir), Environment.SpecialFolder))
            End If
            If folderPath = "" OrElse Not Directory.Exists(folderPath) Then Return Nothing
            Return New Folder(folderPath)
        End Function
    End Class

    Public Class ShellClass
        Inherits Shell
    End Class

    Public Class Folder
        ''' <summary>Column index and header; the indexes the parts look at first.</summary>
        Friend Shared ReadOnly Headers As New Dictionary(Of Integer, String) From {
            {0, "名前"}, {1, "サイズ"}, {2, "更新日時"}, {3, "作成日時"}, {4, "アクセス日時"},
            {18, "タグ"}, {19, "評価"}, {27, "長さ"}, {31, "大きさ"}, {32, "向き"}}

        Private ReadOnly _path As String

        Friend Sub New(ByVal folderPath As String)
            _path = folderPath
        End Sub

        Public Function Items() As FolderItems
            Return New FolderItems(_path)
        End Function

        ''' <summary>The file or subfolder of that name; Nothing when there is none.</summary>
        Public Function ParseName(ByVal bName As String) As FolderItem
            Return FolderItem.Find(Path.Combine(_path, bName))
        End Function

        Public Function GetDetailsOf(ByVal vItem As Object, ByVal iColumn As Integer) As String
            Dim item As FolderItem = TryCast(vItem, FolderItem)
            If item Is Nothing Then
                Return If(Headers.ContainsKey(iColumn), Headers(iColumn), "")
            End If
            Return item.Detail(iColumn)
        End Function
    End Class

    Public Class FolderItems
        Private ReadOnly _path As String

        Friend Sub New(ByVal folderPath As String)
            _path = folderPath
        End Sub

        ''' <summary>The entry of that name, or at that position in name order; Nothing when absent.</summary>
        Public Function Item(Optional ByVal index As Object = Nothing) As FolderItem
            If TypeOf index Is String Then
                Return FolderItem.Find(Path.Combine(_path, CStr(index)))
            ElseIf index Is Nothing Then
                Return Nothing
            End If
            Dim names As New List(Of String)(Directory.GetFileSystemEntries(_path))
            names.Sort(StringComparer.OrdinalIgnoreCase)
            If CInt(index) < 0 Or CInt(index) >= names.Count Then Return Nothing
            Return FolderItem.Find(names(CInt(index)))
        End Function
    End Class

    Public Class FolderItem
        Private ReadOnly _path As String
        Private _details As Dictionary(Of Integer, String)

        Private Sub New(ByVal itemPath As String)
            _path = itemPath
        End Sub

        Friend Shared Function Find(ByVal itemPath As String) As FolderItem
            itemPath = itemPath.Replace("\"c, Path.DirectorySeparatorChar)
            If File.Exists(itemPath) Or Directory.Exists(itemPath) Then Return New FolderItem(itemPath)
            Return Nothing
        End Function

        ''' <summary>One column's value, "" where the file has none. All are read on the first call.</summary>
        Friend Function Detail(ByVal column As Integer) As String
            If _details Is Nothing Then _details = ReadDetails()
            Return If(_details.ContainsKey(column), _details(column), "")
        End Function

        Private Function ReadDetails() As Dictionary(Of Integer, String)
            Dim values As New Dictionary(Of Integer, String)
            Dim info As FileSystemInfo
            Dim isFile As Boolean = File.Exists(_path)
            If isFile Then info = New FileInfo(_path) Else info = New DirectoryInfo(_path)
            values(0) = info.Name
            If isFile Then values(1) = SizeText(CType(info, FileInfo).Length)
            values(2) = Format(info.LastWriteTime, "yyyy/MM/dd H:mm")
            values(3) = Format(info.CreationTime, "yyyy/MM/dd H:mm")
            values(4) = Format(info.LastAccessTime, "yyyy/MM/dd H:mm")
            If isFile Then ReadMedia(values)
            Return values
        End Function

        Private Shared Function SizeText(ByVal length As Long) As String
            If length < 1024 Then Return length & " バイト"
            Return Format(Math.Ceiling(length / 1024), "#,0") & " KB"
        End Function

        ''' <summary>The media columns, from the tags and properties that TagLibSharp finds in the file.</summary>
        Private Sub ReadMedia(ByVal values As Dictionary(Of Integer, String))
            Dim media As TagLib.File
            Try
                media = TagLib.File.Create(_path)
            Catch ex As Exception
                Return   ' not a media file that TagLibSharp knows
            End Try
            Using media
                Dim image As TagLib.Image.ImageTag = TryCast(media.Tag, TagLib.Image.ImageTag)
                If image IsNot Nothing Then
                    If image.Keywords IsNot Nothing AndAlso image.Keywords.Length > 0 Then values(18) = String.Join("; ", image.Keywords)
                    If image.Rating.HasValue AndAlso image.Rating.Value > 0 Then values(19) = image.Rating.Value & " つ星"
                End If
                If media.Properties Is Nothing Then Return
                Dim duration As TimeSpan = media.Properties.Duration
                If duration > TimeSpan.Zero Then
                    values(27) = String.Format("{0:00}:{1:00}:{2:00}", Math.Floor(duration.TotalHours), duration.Minutes, duration.Seconds)
                End If
                If media.Properties.PhotoWidth > 0 Then
                    values(31) = media.Properties.PhotoWidth & " x " & media.Properties.PhotoHeight
                    values(32) = OrientationText(If(image Is Nothing, 0, CInt(image.Orientation)))
                End If
            End Using
        End Sub

        ''' <summary>
        ''' The turn the stored picture has, as the parts read it: 標準, or the degrees that they
        ''' turn it back by (270 for a picture to be shown a quarter turn clockwise).
        ''' </summary>
        Private Shared Function OrientationText(ByVal exifOrientation As Integer) As String
            Select Case exifOrientation
                Case 3
                    Return "180 度回転"
                Case 6
                    Return "270 度回転"
                Case 8
                    Return "90 度回転"
            End Select
            Return "標準"
        End Function
    End Class

End Namespace

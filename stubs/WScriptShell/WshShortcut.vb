' Stand-in for the shortcut object that WScript.Shell's CreateShortcut returns. It reads and
' writes the Windows shell link (.lnk) binary format itself, so a shortcut that one part saves
' another reads back: the header (window style, hotkey, icon index), the LinkInfo block with the
' target path, and the strings (description, working folder, arguments, icon file). A .url file
' is the plain "[InternetShortcut] URL=" text. Only the members that the parts call.

Public Class WshShortcut
    Private Const HeaderSize As Integer = &H4C
    Private Shared ReadOnly LinkClsid As New Guid("00021401-0000-0000-C000-000000000046")
    Private Const HasLinkTargetIDList As Integer = &H1
    Private Const HasLinkInfo As Integer = &H2
    Private Const HasName As Integer = &H4
    Private Const HasRelativePath As Integer = &H8
    Private Const HasWorkingDir As Integer = &H10
    Private Const HasArguments As Integer = &H20
    Private Const HasIconLocation As Integer = &H40
    Private Const IsUnicode As Integer = &H80

    Private ReadOnly _linkPath As String
    Private _iconFile As String = ""
    Private _iconIndex As Integer = 0
    Private _hotkeyWord As Integer = 0

    Public Property TargetPath As String = ""
    Public Property Arguments As String = ""
    Public Property WorkingDirectory As String = ""
    Public Property Description As String = ""
    Public Property WindowStyle As Integer = 1

    Friend Sub New(ByVal linkPath As String)
        _linkPath = linkPath
        If File.Exists(linkPath) Then
            If IsUrl() Then
                ReadUrl()
            Else
                ReadLink()
            End If
        End If
    End Sub

    ''' <summary>"file,index"; ",0" when no icon is set.</summary>
    Public Property IconLocation As String
        Get
            Return _iconFile & "," & _iconIndex
        End Get
        Set(ByVal value As String)
            Dim comma As Integer = InStrRev(value, ",")
            If comma > 0 AndAlso IsNumeric(Mid(value, comma + 1)) Then
                _iconFile = Left(value, comma - 1)
                _iconIndex = CInt(Mid(value, comma + 1))
            Else
                _iconFile = value
                _iconIndex = 0
            End If
        End Set
    End Property

    ''' <summary>The stored hotkey as "Shift+Ctrl+Alt+key" parts, "" when none.</summary>
    Public ReadOnly Property Hotkey As String
        Get
            ' Hotkey is read-only in this stub and changes only when an existing file is read, and
            ' Save writes it back as read (0 for a new shortcut). Windows Script Host lets a
            ' script assign it.
            Dim key As Integer = _hotkeyWord And &HFF
            If key = 0 Then Return ""
            Dim text As String = ""
            If (_hotkeyWord And &H100) <> 0 Then text &= "Shift+"
            If (_hotkeyWord And &H200) <> 0 Then text &= "Ctrl+"
            If (_hotkeyWord And &H400) <> 0 Then text &= "Alt+"
            If (key >= &H30 And key <= &H39) Or (key >= &H41 And key <= &H5A) Then
                Return text & ChrW(key)
            ElseIf key >= &H70 And key <= &H87 Then
                Return text & "F" & (key - &H6F)
            End If
            Return text & "0x" & Hex(key)
        End Get
    End Property

    Private Function IsUrl() As Boolean
        Return Path.GetExtension(_linkPath).ToLower = ".url"
    End Function

    ''' <summary>Writes the shortcut file at its path, replacing what was there.</summary>
    Public Sub Save()
        If IsUrl() Then
            File.WriteAllText(_linkPath, "[InternetShortcut]" & vbCrLf & "URL=" & TargetPath & vbCrLf)
            Return
        End If
        Dim flags As Integer = HasLinkInfo Or IsUnicode
        If Description <> "" Then flags = flags Or HasName
        If WorkingDirectory <> "" Then flags = flags Or HasWorkingDir
        If Arguments <> "" Then flags = flags Or HasArguments
        If _iconFile <> "" Then flags = flags Or HasIconLocation
        Using writer As New BinaryWriter(File.Create(_linkPath), Encoding.Unicode)
            writer.Write(HeaderSize)
            writer.Write(LinkClsid.ToByteArray())
            writer.Write(flags)
            writer.Write(If(Directory.Exists(TargetPath), &H10, &H20))   ' directory or archive
            Dim times As Long = 0
            Dim length As Integer = 0
            If File.Exists(TargetPath) Then
                times = File.GetLastWriteTimeUtc(TargetPath).ToFileTimeUtc()
                length = CInt(Math.Min(New FileInfo(TargetPath).Length, Integer.MaxValue))
            End If
            writer.Write(times) : writer.Write(times) : writer.Write(times)
            writer.Write(length)
            writer.Write(_iconIndex)
            writer.Write(WindowStyle)
            writer.Write(CShort(_hotkeyWord))
            writer.Write(CShort(0)) : writer.Write(0) : writer.Write(0)
            WriteLinkInfo(writer)
            If Description <> "" Then WriteString(writer, Description)
            If WorkingDirectory <> "" Then WriteString(writer, WorkingDirectory)
            If Arguments <> "" Then WriteString(writer, Arguments)
            If _iconFile <> "" Then WriteString(writer, _iconFile)
            writer.Write(0)   ' terminal block
        End Using
    End Sub

    ''' <summary>LinkInfo with a local volume and the target as local base path, ANSI and Unicode.</summary>
    Private Sub WriteLinkInfo(ByVal writer As BinaryWriter)
        Dim volume As Byte() = {17, 0, 0, 0, 3, 0, 0, 0, 0, 0, 0, 0, 16, 0, 0, 0, 0}   ' fixed drive, no label
        Dim ansiPath As Byte() = Encoding.Default.GetBytes(TargetPath & ChrW(0))
        Dim unicodePath As Byte() = Encoding.Unicode.GetBytes(TargetPath & ChrW(0))
        Dim headerLength As Integer = &H24
        Dim volumeOffset As Integer = headerLength
        Dim ansiOffset As Integer = volumeOffset + volume.Length
        Dim suffixOffset As Integer = ansiOffset + ansiPath.Length
        Dim unicodeOffset As Integer = suffixOffset + 1
        Dim unicodeSuffixOffset As Integer = unicodeOffset + unicodePath.Length
        writer.Write(unicodeSuffixOffset + 2)
        writer.Write(headerLength)
        writer.Write(1)   ' VolumeIDAndLocalBasePath
        writer.Write(volumeOffset)
        writer.Write(ansiOffset)
        writer.Write(0)
        writer.Write(suffixOffset)
        writer.Write(unicodeOffset)
        writer.Write(unicodeSuffixOffset)
        writer.Write(volume)
        writer.Write(ansiPath)
        writer.Write(CByte(0))
        writer.Write(unicodePath)
        writer.Write(CShort(0))
    End Sub

    Private Shared Sub WriteString(ByVal writer As BinaryWriter, ByVal text As String)
        writer.Write(CUShort(text.Length))
        writer.Write(Encoding.Unicode.GetBytes(text))
    End Sub

    Private Sub ReadUrl()
        For Each line As String In File.ReadAllLines(_linkPath)
            If line.StartsWith("URL=", StringComparison.OrdinalIgnoreCase) Then TargetPath = line.Substring(4)
        Next
    End Sub

    Private Sub ReadLink()
        Dim data As Byte() = File.ReadAllBytes(_linkPath)
        If data.Length < HeaderSize OrElse BitConverter.ToInt32(data, 0) <> HeaderSize OrElse New Guid(GuidBytes(data, 4)) <> LinkClsid Then
            Throw New InvalidDataException("Not a shell link file: " & _linkPath)
        End If
        Dim flags As Integer = BitConverter.ToInt32(data, &H14)
        _iconIndex = BitConverter.ToInt32(data, &H38)
        WindowStyle = BitConverter.ToInt32(data, &H3C)
        _hotkeyWord = BitConverter.ToUInt16(data, &H40)
        Dim position As Integer = HeaderSize
        ' When a link has an ID list but no LinkInfo, this stub skips the list, and TargetPath
        ' stays "" unless a relative path follows. Windows Script Host resolves the target from
        ' the ID list.
        If (flags And HasLinkTargetIDList) <> 0 Then
            position += 2 + BitConverter.ToUInt16(data, position)
        End If
        If (flags And HasLinkInfo) <> 0 Then
            TargetPath = ReadLinkInfoPath(data, position)
            position += BitConverter.ToInt32(data, position)
        End If
        Dim unicode As Boolean = (flags And IsUnicode) <> 0
        If (flags And HasName) <> 0 Then Description = ReadString(data, position, unicode)
        If (flags And HasRelativePath) <> 0 Then
            Dim relative As String = ReadString(data, position, unicode)
            If TargetPath = "" Then TargetPath = Path.GetFullPath(Path.Combine(Path.GetDirectoryName(_linkPath), relative))
        End If
        If (flags And HasWorkingDir) <> 0 Then WorkingDirectory = ReadString(data, position, unicode)
        If (flags And HasArguments) <> 0 Then Arguments = ReadString(data, position, unicode)
        If (flags And HasIconLocation) <> 0 Then _iconFile = ReadString(data, position, unicode)
    End Sub

    Private Shared Function GuidBytes(ByVal data As Byte(), ByVal start As Integer) As Byte()
        Dim part(15) As Byte
        Array.Copy(data, start, part, 0, 16)
        Return part
    End Function

    ''' <summary>The local base path and common suffix of a LinkInfo block, Unicode where present.</summary>
    Private Shared Function ReadLinkInfoPath(ByVal data As Byte(), ByVal start As Integer) As String
        Dim headerLength As Integer = BitConverter.ToInt32(data, start + 4)
        Dim infoFlags As Integer = BitConverter.ToInt32(data, start + 8)
        If (infoFlags And 1) = 0 Then Return ""
        If headerLength >= &H24 AndAlso BitConverter.ToInt32(data, start + &H1C) > 0 Then
            Return ZeroEnded(data, start + BitConverter.ToInt32(data, start + &H1C), True) &
                ZeroEnded(data, start + BitConverter.ToInt32(data, start + &H20), True)
        End If
        Return ZeroEnded(data, start + BitConverter.ToInt32(data, start + &H10), False) &
            ZeroEnded(data, start + BitConverter.ToInt32(data, start + &H18), False)
    End Function

    Private Shared Function ZeroEnded(ByVal data As Byte(), ByVal start As Integer, ByVal unicode As Boolean) As String
        Dim width As Integer = If(unicode, 2, 1)
        Dim finish As Integer = start
        Do While finish + width <= data.Length AndAlso (data(finish) <> 0 Or (unicode AndAlso data(finish + 1) <> 0))
            finish += width
        Loop
        Return If(unicode, Encoding.Unicode, Encoding.Default).GetString(data, start, finish - start)
    End Function

    Private Shared Function ReadString(ByVal data As Byte(), ByRef position As Integer, ByVal unicode As Boolean) As String
        Dim count As Integer = BitConverter.ToUInt16(data, position)
        Dim length As Integer = If(unicode, count * 2, count)
        Dim text As String = If(unicode, Encoding.Unicode, Encoding.Default).GetString(data, position + 2, length)
        position += 2 + length
        Return text
    End Function

End Class

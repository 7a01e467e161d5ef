''' <summary>
''' The image steps behind ViewerOptions.Preferences: the orientation that a picture carries and its
''' turn upright, and the hooks that the image loaders and the mask tray call once with the program's
''' path or with each mask. Nothing in this part says what those hooks compute, so they are left in
''' their plainest form: they change nothing, and EncodeKey gives 0, for which the tray skips Encode.
''' </summary>
Public Class d

    Public Sub Swapper(ByVal exePath As String)
    End Sub

    Public Sub BmpFileNameAdd(ByVal exePath As String)
    End Sub

    Public Function EncodeKey(ByVal fileName As String) As Integer
        Return 0
    End Function

    Public Sub Encode(ByVal image As Bitmap, ByVal key As Integer)
    End Sub

    ''' <summary>
    ''' The clockwise turn, in degrees, that shows the picture upright, from its Exif orientation
    ''' (tag 274): 6 gives 90, 3 gives 180, 8 gives 270; none or any other value gives 0.
    ''' </summary>
    Public Function IfD0_kaiten_jyoho_kensaku(ByVal fileName As String) As Integer
        Using picture As Image = Image.FromStream(New IO.MemoryStream(IO.File.ReadAllBytes(fileName)))
            If Array.IndexOf(picture.PropertyIdList, 274) < 0 Then Return 0
            Select Case picture.GetPropertyItem(274).Value(0)
                Case 6 : Return 90
                Case 3 : Return 180
                Case 8 : Return 270
            End Select
        End Using
        Return 0
    End Function

    ''' <summary>Turns the picture clockwise in place by the degrees given ("90", "180" or "270").</summary>
    Public Sub Imgrote(ByVal image As Bitmap, ByVal degrees As String)
        Select Case degrees
            Case "90" : image.RotateFlip(RotateFlipType.Rotate90FlipNone)
            Case "180" : image.RotateFlip(RotateFlipType.Rotate180FlipNone)
            Case "270" : image.RotateFlip(RotateFlipType.Rotate270FlipNone)
        End Select
    End Sub
End Class

Namespace My.Imaging2
    ''' <summary>
    ''' Called by リセット after the masks are made anew. Nothing in this part says what more it does,
    ''' so it is left in its plainest form and does nothing.
    ''' </summary>
    Module b
        Sub d()
        End Sub
    End Module
End Namespace

''' <summary>
''' Loads the pictures that MainForm lays over the screen. The bitmap is a copy, so the file is
''' not held open: the picture saved as SaveCG.png may be written over the one loaded from it.
''' </summary>
Public Class PhotoMetadata
    Public Function LoadThumbnail(ByVal path As String) As Bitmap
        Using stream As New System.IO.FileStream(path, System.IO.FileMode.Open, System.IO.FileAccess.Read), source As New Bitmap(stream)
            Return New Bitmap(source)
        End Using
    End Function
End Class

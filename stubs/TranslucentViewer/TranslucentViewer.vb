' Plain stand-in for 半透明Viewer2_.exe, the suite's semi-transparent image viewer, which is not in
' this checkout. 013 and 012 start it with an image path followed by an option string ("/専V…");
' it shows that image in a window for as long as it runs and reads none of the options.
Module TranslucentViewer
    Sub Main(args() As String)
        Dim form As New Form With {.Text = "半透明Viewer2_", .ClientSize = New Size(640, 480)}
        Dim file As String = GivenPicture(String.Join(" ", args))
        If file <> "" Then
            form.Text = Path.GetFileName(file)
            ' Read through System.IO, which follows the "\" paths that GDI+ does not.
            form.Controls.Add(New PictureBox With {.Dock = DockStyle.Fill, .SizeMode = PictureBoxSizeMode.Zoom, .Image = New Bitmap(New MemoryStream(IO.File.ReadAllBytes(file)))})
        End If
        Application.Run(form)
    End Sub

    ''' <summary>
    ''' The picture in the command line, read as one text as the suite's programs with "/" options read theirs
    ''' (010's ParseCommandLine): its quotes are taken off and the path ends where the options' "/" begins,
    ''' so 013's 実行 passes "picture/options" in one pair of quotes. A path here holds "/" itself, so it is
    ''' the longest head, ended before a "/", a space or the end, that names a file; "" when none does.
    ''' </summary>
    Function GivenPicture(line As String) As String
        For n As Integer = line.Length To 1 Step -1
            If (n = line.Length OrElse line(n) = "/"c OrElse line(n) = " "c) AndAlso IO.File.Exists(line.Substring(0, n)) Then Return line.Substring(0, n)
        Next
        Return ""
    End Function
End Module

' Plain stand-in for 半透明Viewer2_.exe, the suite's semi-transparent image viewer, which is not in
' this checkout. 013 and 012 start it with an image path followed by an option string ("/専V…");
' it shows that image in a window for as long as it runs and reads none of the options.
Module TranslucentViewer
    Sub Main(args() As String)
        Dim form As New Form With {.Text = "半透明Viewer2_", .ClientSize = New Size(640, 480)}
        Dim file As String = GivenFile(args)
        If file <> "" Then
            form.Text = Path.GetFileName(file)
            ' Read through System.IO, which follows the "\" paths that GDI+ does not.
            form.Controls.Add(New PictureBox With {.Dock = DockStyle.Fill, .SizeMode = PictureBoxSizeMode.Zoom, .Image = New Bitmap(New MemoryStream(IO.File.ReadAllBytes(file)))})
        End If
        Application.Run(form)
    End Sub
End Module

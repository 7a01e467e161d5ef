' Part of the plain stand-ins for the suite's programs that are not in this checkout
' (半透明Viewer2_.exe, 実行のみ.exe, 短時音楽再生.exe): finds the file that their callers pass.
Module GivenFileArgument
    ''' <summary>
    ''' The path at the head of the arguments, which the callers may pass unquoted: the longest run of
    ''' leading arguments that, joined by spaces, names an existing file; "" when none does.
    ''' </summary>
    Function GivenFile(args() As String) As String
        For n As Integer = args.Length To 1 Step -1
            Dim candidate As String = String.Join(" ", args, 0, n)
            If IO.File.Exists(candidate) Then Return candidate
        Next
        Return ""
    End Function
End Module

' Plain stand-in for 実行のみ.exe, the suite's "run only" program, which is not in this checkout.
' 012 starts it with a script or sound file (quoted or not); it starts that file through the
' system's opener and ends.
Module RunOnly
    Sub Main(args() As String)
        Dim file As String = GivenFile(args)
        If file <> "" Then HostOpen.Start(file)
    End Sub
End Module

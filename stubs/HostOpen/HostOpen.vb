' Host bridge, not part of the program. Mono 6.8 on Linux starts no document or folder through
' Process.Start: it tries the path as a program, then finds xdg-open but never runs it (its
' shell-execute leaves the failure standing), and throws ("Access denied"). Where that happens to a
' file or folder that exists, this gives it to xdg-open, the system's opener, as Windows gives it to
' the associated program; a missing one still throws, as on Windows.
Friend Module HostOpen
    Function Start(ByVal path As String) As System.Diagnostics.Process
        Try
            Return System.Diagnostics.Process.Start(path)
        Catch ex As System.ComponentModel.Win32Exception When System.IO.File.Exists(path) Or System.IO.Directory.Exists(path)
            Return System.Diagnostics.Process.Start("xdg-open", """" & path.Replace("\", "/") & """")
        End Try
    End Function
End Module

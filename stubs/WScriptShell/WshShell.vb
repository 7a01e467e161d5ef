' Stand-in for Windows Script Host's WScript.Shell object (no COM here). Mono's CreateObject
' looks through the calling exe and the *.dll/*.exe beside it for a class whose ProgId fits, so
' a part that references this project gets it from CreateObject("WScript.Shell") unchanged.
' Only the member that the parts call: CreateShortcut.

<System.Runtime.InteropServices.ProgId("WScript.Shell")>
Public Class WshShell

    ''' <summary>
    ''' A shortcut object for a .lnk (or .url) path: read from the file when it exists, blank when
    ''' not. Nothing is written until Save. Other names are refused, as the callers expect.
    ''' </summary>
    Public Function CreateShortcut(ByVal pathLink As String) As WshShortcut
        Dim extension As String = Path.GetExtension(pathLink).ToLower
        If extension <> ".lnk" And extension <> ".url" Then
            Throw New ArgumentException("CreateShortcut needs a .lnk or .url file name: " & pathLink)
        End If
        Return New WshShortcut(pathLink)
    End Function

End Class

' Plain stand-in for 短時音楽再生.exe, the suite's short music player, which is not in this checkout.
' 008 and 012 start it with a sound file and an option string "/専用短時音楽/…/演奏秒N/…"; it plays
' the file (a WAV, which is what the system's player takes here) for the N seconds of /演奏秒, or to
' its end when no seconds are given, and ends. It reads no other option.
Module ShortMusicPlayer
    Sub Main(args() As String)
        Dim file As String = GivenFile(args)
        Dim seconds As Text.RegularExpressions.Match = Text.RegularExpressions.Regex.Match(String.Join(" ", args), "/演奏秒(\d+)")
        Using player As New Media.SoundPlayer
            If file <> "" Then
                player.Stream = New IO.MemoryStream(IO.File.ReadAllBytes(file))
                If Not seconds.Success Then player.PlaySync() : Return
                player.Play()
            End If
            If seconds.Success Then Threading.Thread.Sleep(CInt(seconds.Groups(1).Value) * 1000)
        End Using
    End Sub
End Module

' Stand-in for My.Computer.Audio.Play(Byte(), AudioPlayMode): Mono's version disposes the stream
' before the background player has read it, and the process ends. This one keeps the stream.
Namespace My
    Partial Friend Class MyComputer
        Friend Shadows ReadOnly Property Audio As New MyAudio
    End Class

    Friend Class MyAudio
        Inherits Global.Microsoft.VisualBasic.Devices.Audio

        Private Player As Global.System.Media.SoundPlayer

        Friend Shadows Sub Play(data As Byte(), playMode As AudioPlayMode)
            Player = New Global.System.Media.SoundPlayer(New Global.System.IO.MemoryStream(data))
            Player.Play()
        End Sub
    End Class
End Namespace

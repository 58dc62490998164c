' Plain stand-in for the HTC streaming player (\Windows\StreamingPlayer.exe), another program
' that can't be had here. It plays nothing: it reports the url it is given on standard output
' and, when STREAMINGPLAYER_LOG names a file, adds it there as one line.
Module StreamingPlayer
    Sub Main(ByVal args As String())
        Dim url As String = String.Join(" ", args)
        Console.WriteLine("StreamingPlayer: " & url)
        Dim log As String = Environment.GetEnvironmentVariable("STREAMINGPLAYER_LOG")
        If Not String.IsNullOrEmpty(log) Then System.IO.File.AppendAllText(log, url & Environment.NewLine)
    End Sub
End Module

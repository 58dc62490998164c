''' <summary>
''' Copies a source to a fresh .flv path, then runs Extract MP3 through the file dialog and its
''' message box. A real FLV must give the stored tone.mp3 byte for byte, while a non-FLV or a
''' non-MP3 source must say MP3 failed and leave no .mp3 beside the copy.
''' </summary>
Public Class ExtractTests
    Private Function Extract(ByVal source As String, ByRef mp3 As String) As List(Of String)
        Dim flv As String = NewFlvPath()
        File.Copy(source, flv)
        mp3 = Path.ChangeExtension(flv, ".mp3")
        Dim main As fMain = StartProgram()
        ' The first reply names the copy in the file dialog, and the second closes the message
        ' that follows with OK.
        Dim said As List(Of String) = Answer(flv, DialogResult.OK)
        main.uiExtractMP3.PerformClick()
        Assert.Equal("Ready", main.uiProgress.Text)
        Return said
    End Function

    <Fact>
    Sub ExtractMP3WritesExactlyTheMP3FramesOfTheFlv()
        OnUiThread(
            Sub()
                Dim mp3 As String = Nothing
                Assert.Equal({"MP3 saved"}, Extract(Path.Combine(Media, "tone.flv"), mp3))
                Assert.Equal(File.ReadAllBytes(Path.Combine(Data, "tone.mp3")), File.ReadAllBytes(mp3))
            End Sub)
    End Sub

    <Fact>
    Sub AFileThatIsNotAnFlvOrWhoseAudioIsNotMP3FailsAndWritesNothing()
        OnUiThread(
            Sub()
                For Each source As String In {Path.Combine(Data, "tone.mp3"), Path.Combine(Data, "aac.flv")}
                    Dim mp3 As String = Nothing
                    Assert.Equal({"MP3 failed"}, Extract(source, mp3))
                    Assert.False(File.Exists(mp3), source)
                Next
            End Sub)
    End Sub
End Class

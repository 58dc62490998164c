''' <summary>
''' Plays picked results and checks where each play goes. The native player's stderr must show
''' youtubeplay_Open on the get_video url carrying the token. With the MP4 box on, the streaming
''' player's log must receive rtsp urls. A result that has no formats must fall back to the internal
''' player, with a message.
''' </summary>
Public Class PlayTests
    Private Function Feed(ByVal name As String) As fMain
        Return SearchTests.Search("Feed: " & name)
    End Function

    <Fact>
    Sub PlayGetsTheTokenAndOpensTheGetVideoStreamInThePlayer()
        OnUiThread(
            Sub()
                Dim main As fMain = SearchTests.Pick("Pure tone", 0)
                Dim log As String = PlayerLog(Sub() Tap(main.uiPlay))
                ' The token is fetched again through cYouTube from the same service, so it must
                ' equal the one in the played url, and an unknown id gives an empty string.
                Dim token As String = New cYouTube().GetSecurityCookie("aHq1tone440")
                Assert.NotEqual("", token)
                Assert.Contains("youtubeplay_Open(""http://www.youtube.com/get_video?video_id=aHq1tone440&t=" & token & """", log)
                Assert.True(PlayerOf(main).Visible And Not main.Visible)
                Assert.Equal("", New cYouTube().GetSecurityCookie("unknown"))
            End Sub)
    End Sub

    <Fact>
    Sub WithTheMP4BoxTheStreamingPlayerGetsFormat6ElseFormat1ElseTheInternalPlayerOpens()
        Dim urls As String = Path.GetTempFileName()
        ' This is set before the players start so that each streaming player process inherits it
        ' and appends its url to the file.
        Environment.SetEnvironmentVariable("STREAMINGPLAYER_LOG", urls)
        OnUiThread(
            Sub()
                Dim main As fMain = Feed("most_recent")
                Assert.Equal({"Bright chime", "Dog park morning", "City skyline at night", "Old home video"}, SearchTests.Titles(main))
                globConfig.chkMP4.Checked = True
                ' Item 2 (the skyline) must go out as format 6 and item 0 (the chime) as format 1,
                ' as the sorted assert below shows.
                For Each i As Integer In {2, 0}
                    main.uiResults.Items(i).Selected = True
                    Tap(main.uiPlay)
                    Assert.Equal("Ready", main.uiProgress.Text)
                    main.uiResults.Items(i).Selected = False
                Next
                ' Each player runs as its own process, so the test waits until both lines are in
                ' the file.
                Pump(Function() File.ReadAllLines(urls).Length = 2)
                ' The two players run side by side, so their lines may come in either order.
                Assert.Equal({"rtsp://rtsp.youtube.com/bKz2chime88/1/video.3gp", "rtsp://rtsp.youtube.com/gIo7skyline/6/video.3gp"}, File.ReadAllLines(urls).OrderBy(Function(u) u))

                main.uiResults.Items(3).Selected = True
                Dim said As List(Of String) = Answer(DialogResult.OK)
                Dim log As String = PlayerLog(Sub() Tap(main.uiPlay))
                Assert.Equal({"No MP4 formats available, playing FLV"}, said)
                Assert.Contains("youtubeplay_Open(""http://www.youtube.com/get_video?video_id=lLm2noformt&t=", log)
            End Sub)
        ' This is checked after the UI thread ends, to show that the fall-back play added no third
        ' line.
        Assert.Equal(2, File.ReadAllLines(urls).Length)
    End Sub
End Class

Imports System.Net

Public Class SearchTests
    ''' <summary>
    ''' Rows are read in display order; other test classes reuse this and Search through the Friend
    ''' access.
    ''' </summary>
    Friend Shared Function Titles(ByVal main As fMain) As String()
        Return main.uiResults.Items.Cast(Of ListViewItem).Select(Function(i) i.Text).ToArray()
    End Function

    Private Shared Function ImageIndexes(ByVal main As fMain) As Integer()
        Return main.uiResults.Items.Cast(Of ListViewItem).Select(Function(i) i.ImageIndex).ToArray()
    End Function

    ''' <summary>
    ''' Tapping the logo is what starts the search, so the text must be set first.
    ''' </summary>
    Friend Shared Function Search(ByVal text As String) As fMain
        UseService()
        Dim main As fMain = StartProgram()
        main.uiSearch.Text = text
        Tap(main.uiLogo)
        Return main
    End Function

    ''' <summary>Searches for text and selects the result at index.</summary>
    Friend Shared Function Pick(ByVal text As String, ByVal index As Integer) As fMain
        ' An index past the end of the results throws from Items instead of selecting nothing.
        Dim main As fMain = Search(text)
        main.uiResults.Items(index).Selected = True
        Return main
    End Function

    ''' <summary>Hands every url to the service stand-in, but the refused one to a closed port.</summary>
    Private Class Refusing
        Implements IWebProxy
        ''' <summary>
        ''' Read when the object is built, so it takes whatever proxy UseService installed just
        ''' before; the default proxy must be a WebProxy or CType throws.
        ''' </summary>
        Public Service As Uri = CType(WebRequest.DefaultWebProxy, WebProxy).Address
        Public Refused As String
        Public Property Credentials As ICredentials Implements IWebProxy.Credentials

        Public Function GetProxy(ByVal destination As Uri) As Uri Implements IWebProxy.GetProxy
            ' The match is an exact AbsoluteUri comparison, so only that one thumbnail goes to the
            ' loopback port from FreePort, where the request is expected to fail.
            Return If(destination.AbsoluteUri = Refused, New Uri("http://127.0.0.1:" & FreePort()), Service)
        End Function

        Public Function IsBypassed(ByVal host As Uri) As Boolean Implements IWebProxy.IsBypassed
            ' Nothing is bypassed, so every request, loopback included, passes through GetProxy.
            Return False
        End Function
    End Class

    <Fact>
    Sub SearchListsTitlesWithThumbnailsAndTheSameTextAgainTheNextPage()
        OnUiThread(
            Sub()
                Dim main As fMain = Search("THE")
                ' A second tap with unchanged text moves on to the next page: five titles first,
                ' then four.
                Assert.Equal({"Bright chime", "Tuning the guitar", "Cat nap", "Cat jumps into a box", "Dog park morning"}, Titles(main))
                Assert.Equal(5, main.uiResults.LargeImageList.Images.Count)
                ' Each thumbnail is added in order here, so image index equals row index.
                Assert.Equal({0, 1, 2, 3, 4}, ImageIndexes(main))
                Assert.Equal("Ready", main.uiProgress.Text)
                Tap(main.uiLogo)
                Assert.Equal({"City skyline at night", "Rain on the window", "Surfing the big wave", "Chess opening traps"}, Titles(main))
            End Sub)
    End Sub

    <Fact>
    Sub AThumbnailThatFailsLeavesItsTitleWithoutAPictureAndTheNextTitleWithItsOwn()
        OnUiThread(
            Sub()
                UseService()
                ' UseService must run first so Refusing captures the service's proxy as the
                ' address for every other url.
                WebRequest.DefaultWebProxy = New Refusing With {.Refused = "http://img.youtube.com/vi/dPm4catnap1/default.jpg"}
                Dim main As fMain = StartProgram()
                main.uiSearch.Text = "cat"
                Tap(main.uiLogo)
                Assert.Equal({"Cat nap", "Cat jumps into a box"}, Titles(main))
                Assert.Equal(1, main.uiResults.LargeImageList.Images.Count)
                ' The failed first thumbnail leaves its row at -1, and the second row gets index
                ' 0, not 1, because indexes count stored images rather than rows.
                Assert.Equal({-1, 0}, ImageIndexes(main))
            End Sub)
    End Sub

    <Fact>
    Sub AnEmptyBoxDoesNothingNoHitSaysNothingFoundAndNoServiceSaysSearchFailed()
        OnUiThread(
            Sub()
                Dim main As fMain = Search("")
                Dim said As List(Of String) = Answer(DialogResult.OK, DialogResult.OK)
                ' Pumping for 0.3 seconds gives an empty search time to show a dialog; none may
                ' appear.
                Pump(Function() False, 0.3)
                Assert.Empty(said)
                main.uiSearch.Text = "tone zebra"
                Tap(main.uiLogo)
                Assert.Equal({"Nothing found"}, said)
                Assert.Empty(Titles(main))
                ' Every request now goes to a loopback port from FreePort, so the next search is
                ' expected to fail.
                WebRequest.DefaultWebProxy = New WebProxy("127.0.0.1", FreePort())
                main.uiSearch.Text = "tone"
                Tap(main.uiLogo)
                Assert.Equal({"Nothing found", "Search failed, internet connection not working or timeout."}, said)
                ' Even after a failure the logo is enabled again and the label is back to Ready,
                ' so another search can start.
                Assert.True(main.uiLogo.Enabled)
                Assert.Equal("Ready", main.uiProgress.Text)
            End Sub)
    End Sub

    <Fact>
    Sub AFeedListsItsVideosAResultShowsItsInfoAndRelatedListsTheVideosSharingATag()
        OnUiThread(
            Sub()
                UseService()
                Dim main As fMain = StartProgram()
                ' The first preset entry is a feed (StartTests shows it is "Feed: top_rated"), so
                ' the results come from a feed rather than from typed text.
                main.uiSearch.SelectedIndex = 0
                Tap(main.uiLogo)
                Assert.Equal({"Pure tone at 440 Hz", "Bright chime", "Cat jumps into a box", "Surfing the big wave"}, Titles(main))
                main.uiResults.Items(0).Selected = True
                ' The info text is the description, a blank line, then the rating.
                Assert.Equal("A steady sine tone for tuning instruments." & vbCrLf & vbCrLf & "Rating: 4.5", main.uiInfo.Text)
                ' A second Related, clicked while the thumbnails download, starts no search of its own.
                AddHandler main.uiProgress.TextChanged,
                    Sub()
                        ' The handler acts only while the related search is between thumbnails,
                        ' which is the moment a second Related tap has to be ignored.
                        If main.uiProgress.Text <> "Downloading thumbnail 2 of 3" OrElse main.uiSearch.Text <> "Related: aHq1tone440" Then Exit Sub
                        main.uiResults.Items(0).Selected = True
                        Tap(main.uiRelated)
                    End Sub
                Tap(main.uiRelated)
                Assert.Equal("Related: aHq1tone440", main.uiSearch.Text)
                ' The list still holds only the three related titles, so the second tap did not
                ' replace them.
                Assert.Equal({"Bright chime", "Tuning the guitar", "Piano scales"}, Titles(main))
                Assert.Equal({0, 1, 2}, ImageIndexes(main))
            End Sub)
    End Sub
End Class

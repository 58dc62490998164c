''' <summary>
''' Drives the save menu end to end on the UI thread: a result is picked, the save dialog is
''' answered with a new path, and the progress label's text changes are watched to see what the form
''' reported while it downloaded. The first test accepts the MP3 offer and compares both written
''' files with reference bytes. The second clicks the menu again from inside the progress handler,
''' so the abort happens in the middle of the download.
''' </summary>
Public Class SaveTests
    <Fact>
    Sub SaveWritesTheServedFlvWithProgressInKbThenOffersTheMP3()
        OnUiThread(
            Sub()
                Dim main As fMain = SearchTests.Pick("Pure tone", 0)
                Dim flv As String = NewFlvPath()
                Dim shown As New List(Of String)
                ' The handler is added before the click, so every text the label takes during the
                ' save is kept; afterwards only the final text could still be read.
                AddHandler main.uiProgress.TextChanged, Sub() shown.Add(main.uiProgress.Text)
                ' The replies are set up before the click because the assertions that follow
                ' expect the whole save, dialogs included, to be over when PerformClick returns.
                Dim said As List(Of String) = Answer(flv, DialogResult.Yes, DialogResult.OK)
                main.uiMenuSave.PerformClick()
                Assert.Equal(File.ReadAllBytes(Path.Combine(Media, "tone.flv")), File.ReadAllBytes(flv))
                ' The last Downloading report must show equal done and total sizes, 14kb of 14kb,
                ' so the final chunk was reported.
                Assert.Equal("Downloading 14kb/14kb", shown.Last(Function(t) t.StartsWith("Downloading")))
                Assert.Equal({"Do you want to extract the audio from this download as an MP3?", "MP3 saved"}, said)
                Assert.Equal(File.ReadAllBytes(Path.Combine(Data, "tone.mp3")), File.ReadAllBytes(Path.ChangeExtension(flv, ".mp3")))
                Assert.Equal({"Ready", "Save"}, {main.uiProgress.Text, main.uiMenuSave.Text})
            End Sub)
    End Sub

    <Fact>
    Sub ASecondClickDuringTheDownloadAbortsItAndDeletesThePartialFile()
        OnUiThread(
            Sub()
                Dim main As fMain = SearchTests.Pick("Pure tone", 0)
                Dim flv As String = NewFlvPath()
                Dim menu As String = Nothing
                AddHandler main.uiProgress.TextChanged,
                    Sub()
                        ' The Nothing check makes only the first Downloading text act; the second
                        ' click changes the label again, and without the check it would click once
                        ' more.
                        If menu Is Nothing AndAlso main.uiProgress.Text.StartsWith("Downloading") Then
                            menu = main.uiMenuSave.Text
                            main.uiMenuSave.PerformClick()
                        End If
                    End Sub
                Dim said As List(Of String) = Answer(flv)
                main.uiMenuSave.PerformClick()
                ' Captured mid-download, the menu reads Abort while a save runs, and it returns to
                ' Save once the save is aborted.
                Assert.Equal("Abort", menu)
                Assert.Equal({"Aborted", "Save"}, {main.uiProgress.Text, main.uiMenuSave.Text})
                Assert.False(File.Exists(flv))
                ' No dialog may appear after an abort, so the MP3 offer is never made.
                Assert.Empty(said)
            End Sub)
    End Sub
End Class

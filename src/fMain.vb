Imports System.IO
Imports System.Net
Imports Microsoft.WindowsCE.Forms

partial Public Class fMain
    Inherits System.Windows.Forms.Form


    Private Sub uiResults_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles uiResults.SelectedIndexChanged
        ' selected item changed, update info
        Dim i As Integer
        ' Nothing is selected, so the info text is left as it is.
        If uiResults.SelectedIndices.Count < 1 Then Exit Sub

        i = uiResults.SelectedIndices(0)

        uiInfo.Text = results(i).Desc & vbNewLine & vbNewLine & _
                    "Rating: " & results(i).Rating
    End Sub

    '
    ' *** Local variables / objects
    '

    Private lastStart As Integer
    Private lastSearch As String
    ''' <summary>
    ''' A new instance is created on every search. Play and Save use it, and both require a result
    ''' to be selected first.
    ''' </summary>
    Private youTube As cYouTube
    Private player As fPlayer
    Private abortSave As Boolean
    ''' <summary>
    ''' Holds the current page. Index i here is the same as the uiResults item index, because items
    ''' are added in this order.
    ''' </summary>
    Private results() As cYouTube.Result


    '
    ' *** Constants
    Private Const infoText = "Click thumbnail for info"

    Private Sub fMain_Shown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        ' form shown; start-up runs here, since a form hidden in its Load event shows all the same

        player = New fPlayer()
        ' When a file name was passed in, the player opens at once and the main form stays hidden.
        If Not passedFile = "" Then
            ' if opened from file manager, play immediately
            Call player.Show()
            Call player.OpenVideo(passedFile, passedFile)
            Me.Hide()
        End If

    End Sub

    Private Sub uiLogo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles uiLogo.Click
        ' clicking on Logo - start search

        input1.Enabled = False

        ' The input panel is hidden before this check, so it closes even when the search is
        ' cancelled.
        If uiSearch.Text = "" Then Exit Sub ' no text entered, cancel search

        ' Repeating the same text fetches the next page, because lastStart is advanced after each
        ' successful search. New text starts again at offset 0.
        If Not lastSearch = uiSearch.Text Then
            ' the search text has changed - reset to first page
            lastSearch = uiSearch.Text
            lastStart = 0
        End If

        Call Search()

    End Sub

    Private Sub uiSearch_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles uiSearch.GotFocus
        ' select the text entry, show the input panel
        input1.Enabled = True
    End Sub

    Private Sub uiSearch_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles uiSearch.LostFocus
        ' hide input panel when done with search
        input1.Enabled = False
    End Sub

    Private Sub Search()
        ' does the actual search and populates the listview
        youTube = New cYouTube

        Dim j As Integer
        Dim utility As New cUtility
        Dim thumbList As New ImageList

        ' clear current results
        uiResults.Items.Clear()
        ' The size must be set before any image is added, and every thumbnail is scaled to 130x97.
        thumbList.ImageSize = New Size(130, 97)

        ' The logo stays disabled while DoEvents runs, so the search cannot be restarted mid-way.
        ' Every exit path must enable it again.
        uiLogo.Enabled = False
        uiProgress.Text = "Searching"
        uiInfo.Text = infoText
        ' Repaints the status text before the blocking network call.
        Application.DoEvents()

        ' do search
        Try
            results = youTube.VideoSearch(lastSearch, lastStart, globConfig.trackResults.Value)
            ' Nothing means no hits. The old items are already cleared, so the list stays empty.
            If results Is Nothing Then
                MsgBox("Nothing found")
                uiLogo.Enabled = True
                uiProgress.Text = "Ready"
                Exit Sub
            End If
        Catch
            MsgBox("Search failed, internet connection not working or timeout.")
            uiLogo.Enabled = True
            uiProgress.Text = "Ready"
            Exit Sub
        End Try

        uiResults.View = View.LargeIcon

        uiResults.LargeImageList = thumbList

        ' store the thumbnails
        j = 0
        While j <> results.Length
            ' tell the user how many thumbnails are left
            uiProgress.Text = "Downloading thumbnail " & j + 1 & " of " & results.Length

            ' add the result's title to the list
            Application.DoEvents()

            uiResults.Items.Add(New ListViewItem(results(j).Title))

            Application.DoEvents()


            ' download the thumbnail
            Dim thumbStream As MemoryStream = utility.MemoryStreamDownload("http://img.youtube.com/vi/" & results(j).VideoId & "/default.jpg")
            ' A failed download leaves the title in the list without a picture.
            If thumbStream Is Nothing = False Then
                ' add thumb to imagelist
                thumbList.Images.Add(New Bitmap(thumbStream))

                ' setup listview entry to use image
                uiResults.Items.Item(j).ImageIndex = thumbList.Images.Count - 1

                Application.DoEvents()
            End If
            j += 1
        End While

        ' when finished move the search co-ords along
        lastStart = lastStart + globConfig.trackResults.Value

        uiLogo.Enabled = True
        uiProgress.Text = "Ready"

        Application.DoEvents()

    End Sub

    Private Sub fMain_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        ' on resize
        If Not Me.Visible Then Exit Sub
        ' Layout is skipped while the form is hidden, for example while the player is in front.
        Dim currdpix, currdpiy As Integer

        ' The Double quotient is rounded into an Integer, so 192 gives 2 and the info box becomes
        ' 136 pixels tall.
        currdpix = Me.AutoScaleDimensions.Width / 96
        currdpiy = Me.AutoScaleDimensions.Height / 96

        ' Angle0 and Angle180 are the portrait orientations.
        If SystemSettings.ScreenOrientation = ScreenOrientation.Angle0 Or _
            SystemSettings.ScreenOrientation = ScreenOrientation.Angle180 Then
            ' portrait

            ' place info below the results instead of docking it
            uiInfo.Dock = DockStyle.None
            uiInfo.Width = Screen.PrimaryScreen.WorkingArea.Width
            uiInfo.Left = 0
            uiInfo.Top = uiResults.Top + uiResults.Height + 2
            uiInfo.Height = 68 * currdpiy

        Else
            ' landscape

            ' set the info to dock to the right
            uiInfo.Dock = DockStyle.Right
            ' The info box takes whatever width the results leave, minus a 5 pixel margin.
            uiInfo.Width = Screen.PrimaryScreen.WorkingArea.Width - uiResults.Width - uiResults.Left - 5
        End If
    End Sub

    Private Sub uiPlay_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles uiPlay.Click
        ' when "play" is clicked
        Dim sp As String
        Dim T As String
        Dim i As Integer

        ' get the selected result
        If uiResults.SelectedIndices.Count < 1 Then Exit Sub

        i = uiResults.SelectedIndices(0)

        ' fmt6 is preferred and fmt1 is the fallback. When both are empty, the code drops through
        ' to the FLV path.
        If globConfig.chkMP4.Checked Then
            ' play in HTC Media Player
            ' get the best MP4 for the video - youtube doesn't always have 6
            If results(i).MP4fmt6 = "" Then
                sp = results(i).MP4fmt1
            Else
                sp = results(i).MP4fmt6
            End If

            If Not sp = "" Then
                uiProgress.Text = "Running HTC Streaming Media"
                Application.DoEvents()

                Process.Start("\Windows\StreamingPlayer.exe", sp)

                uiProgress.Text = "Ready"
                ' Exit here so the FLV player does not also start.
                Exit Sub

            Else
                MsgBox("No MP4 formats available, playing FLV")

            End If


        End If

        uiProgress.Text = "Getting YouTube Security Cookie"
        Application.DoEvents()

        ' get the needed t=x parameter for play
        T = youTube.GetSecurityCookie(results(i).VideoId)

        ' An empty value means the cookie fetch failed, and playback needs it in the URL.
        If T = "" Then
            MsgBox("Failed to get YouTube Security Cookie")

            Exit Sub
        End If

        uiProgress.Text = "Ready"
        Application.DoEvents()

        ' open the video
        player.Show()
        Me.Hide()
        ' The stream URL needs both the video id and the T value.
        player.OpenVideo("http://www.youtube.com/get_video?video_id=" & results(i).VideoId & "&t=" & T, results(i).Title)
    End Sub

    Private Sub uiMenuQuit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles uiMenuQuit.Click
        ' close the form thus ending the program
        Me.Close()
    End Sub

    Private Sub uiMenuLoad_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles uiMenuLoad.Click
        ' open local file from storage card or some such
        Dim myDialogResult As System.Windows.Forms.DialogResult

        openfileDialog.Filter = "Flash Video *.flv|*.flv"
        openfileDialog.InitialDirectory = "\Storage Card"
        myDialogResult = openfileDialog.ShowDialog()

        If Not myDialogResult = DialogResult.OK Then Exit Sub

        If Not openfileDialog.FileName = "" Then
            ' selected file open to "player" form
            uiProgress.Text = "Ready"
            Application.DoEvents()
            player.Show()
            Me.Hide()
            player.OpenVideo(openfileDialog.FileName, "")
        End If
    End Sub

    Private Sub uiMenuConfig_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles uiMenuConfig.Click
        ' open config window
        globConfig.Show()
        Me.Hide()
    End Sub

    Private Sub uiMenuSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles uiMenuSave.Click
        ' download clicked
        Dim req As HttpWebRequest

        Dim resp As HttpWebResponse
        Dim responseStream As Stream = Nothing
        Dim result As Integer
        Dim data() As Byte
        Dim T As String
        Dim count, i As Integer
        Dim outFile As FileStream = Nothing

        ' if we're already downloading abort is clicked, flag the download to be cancelled
        If uiMenuSave.Text = "Abort" Then
            ' The menu text doubles as the download state. DoEvents inside the read loop lets a
            ' second click reach this handler, which only raises the flag; the loop sees it before
            ' writing the next chunk.
            abortSave = True
            Exit Sub
        End If

        ' get selected video
        If uiResults.SelectedIndices.Count < 1 Then Exit Sub

        i = uiResults.SelectedIndices(0)

        ' get filename
        savefileDialog.Filter = "Flash Video *.flv|*.flv"
        ' The suggested file name is the title with its spaces replaced by underscores.
        savefileDialog.FileName = Replace(results(i).Title, " ", "_") & ".flv"
        If Not savefileDialog.ShowDialog = DialogResult.OK Then Exit Sub
        If savefileDialog.FileName = "" Then Exit Sub


        uiProgress.Text = "Getting T parameter"
        Application.DoEvents()

        ' get securitycode
        T = youTube.GetSecurityCookie(results(i).VideoId)

        If T = "" Then
            MsgBox("Failed to get YouTube security cookie")
            Exit Sub
        End If

        uiProgress.Text = "Starting Download"
        Application.DoEvents()

        ' set needed objects
        Try
            req = WebRequest.Create("http://www.youtube.com/get_video?video_id=" & results(i).VideoId & "&t=" & T)
            req.Method = "GET"
            resp = req.GetResponse

            responseStream = resp.GetResponseStream
            ' FileMode.Create overwrites any existing file of that name.
            outFile = New FileStream(savefileDialog.FileName, FileMode.Create, FileAccess.Write, FileShare.Write)

            ' VB array bounds are inclusive, so this buffer holds 16385 bytes, and each Read asks
            ' for up to that many.
            ReDim data(16384)

            ' This must be set before the loop so that a second click means cancel. Every exit
            ' path below puts it back to "Save".
            uiMenuSave.Text = "Abort"
            abortSave = False
            Application.DoEvents()

            result = responseStream.Read(data, 0, data.Length)
            count = 0
            While result > 0
                If abortSave Then
                    ' abort pressed, close all open items, delete file and exit
                    uiProgress.Text = "Aborted"
                    uiMenuSave.Text = "Save"
                    responseStream.Close()
                    outFile.Close()
                    ' Removes the partial file so an aborted download leaves nothing behind.
                    File.Delete(savefileDialog.FileName)

                    Exit Sub
                End If


                outFile.Write(data, 0, result)
                count += result

                ' update progress text
                result = responseStream.Read(data, 0, data.Length)

                ' The sizes are shown in whole kilobytes, so 50000 bytes shows as 48kb.
                uiProgress.Text = "Downloading " & Int(count / 1024) & "kb/" & Int(resp.ContentLength / 1024) & "kb"
                Application.DoEvents()

            End While

        Catch
            ' error during download, delete file
            If outFile IsNot Nothing Then outFile.Close()
            If responseStream IsNot Nothing Then responseStream.Close()
            ' Any failure from the request through the last write ends here, and the partial file
            ' is deleted.
            File.Delete(savefileDialog.FileName)
            uiProgress.Text = "Download failed"
            uiMenuSave.Text = "Save"
            Exit Sub
        End Try

        responseStream.Close()
        outFile.Close()

        ' Extraction is offered only when the saved file is actually on disk.
        If File.Exists(savefileDialog.FileName) Then
            ' check to see if user want to extract the audio stream from downloaded file as an MP3
            If MsgBox("Do you want to extract the audio from this download as an MP3?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then

                If ExtractAudio(savefileDialog.FileName) Then
                    MsgBox("MP3 saved")
                Else
                    MsgBox("MP3 failed")
                End If

            End If
        End If

        uiProgress.Text = "Ready"
        uiMenuSave.Text = "Save"
    End Sub

    Private Sub uiRelated_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles uiRelated.Click
        ' find videos related to selected video
        Dim i As Integer

        ' get the selected video
        If uiResults.SelectedIndices.Count < 1 Then Exit Sub
        ' The logo is disabled while a search runs, so Related starts no second search then.
        If Not uiLogo.Enabled Then Exit Sub

        i = uiResults.SelectedIndices(0)

        ' set the search textbox to find related videos to the selected one
        uiSearch.Text = "Related: " & results(i).VideoId

        ' The prefixed text differs from the last search, so paging starts again at the first
        ' page.
        Call uiLogo_Click(sender, e) ' click logo to start the search

    End Sub

    Private Sub uiInfo_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles uiInfo.TextChanged
        ' The scrollbar appears only when real info text replaces the help text.
        If Not uiInfo.Text = infoText Then
            ' if more than help text, change scrollbar to vertical so user can scroll through info text
            uiInfo.ScrollBars = ScrollBars.Vertical
        Else
            uiInfo.ScrollBars = ScrollBars.None
        End If

    End Sub

    ''' <summary>
    ''' Returns True on success. Any exception from the FLV reader becomes False.
    ''' </summary>
    Private Function ExtractAudio(ByVal fileName As String)
        ' extract mp3 from downloaded video
        uiProgress.Text = "Extracting MP3"
        Application.DoEvents()
        Try
            Using flv As New FLVExtract.FLVFile(fileName)
                ' save streams, audio only
                flv.ExtractStreams(True, False, False)
            End Using
        Catch
            Return False
        End Try

        Return True

    End Function

    Private Sub uiExtractMP3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles uiExtractMP3.Click
        ' open local file from storage card or some such to extract mp3 from
        Dim myDialogResult As System.Windows.Forms.DialogResult

        openfileDialog.Filter = "Flash Video *.flv|*.flv"
        openfileDialog.InitialDirectory = "\Storage Card"
        myDialogResult = openfileDialog.ShowDialog()

        If Not myDialogResult = DialogResult.OK Then Exit Sub

        If Not openfileDialog.FileName = "" Then
            uiProgress.Text = "Ready"
            Application.DoEvents()

            If ExtractAudio(openfileDialog.FileName) Then
                MsgBox("MP3 saved")
            Else
                MsgBox("MP3 failed")
            End If


        End If

        uiProgress.Text = "Ready"
    End Sub

    Private Sub uiLogo_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles uiLogo.MouseDown

    End Sub
End Class

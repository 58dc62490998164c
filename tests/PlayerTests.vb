Public Class PlayerTests
    ReadOnly tone As String = Path.Combine(Media, "tone.flv")

    ''' <summary>An .flv whose only tag, a short MP3 one, stands at one minute.</summary>
    Private Function MinuteVideo() As String
        Dim file As String = Path.GetTempFileName() & ".flv"
        IO.File.WriteAllBytes(file, New Byte() {&H46, &H4C, &H56, 1, 4, 0, 0, 0, 9, 0, 0, 0, 0,
            8, 0, 0, 1, 0, &HEA, &H60, 0, 0, 0, 0, &H2F, 0, 0, 0, 12})
        Return file
    End Function

    ''' <summary>
    ''' Only the current position is kept and the duration is dropped; one Right key moves it by
    ''' 5000 to 5500.
    ''' </summary>
    Private Function Position() As Integer
        Dim duration, current As Integer
        youtubeplay_GetPosition(duration, current)
        Return current
    End Function

    <Fact>
    Sub LoadOpensTheFileInThePlayerAndThePositionBarFollowsIt()
        OnUiThread(
            Sub()
                Dim main As fMain = StartProgram()
                Dim player As fPlayer = PlayerOf(main)
                Dim shown As New List(Of String)
                ' Every text uiInfo takes is recorded, so the whole sequence can be checked,
                ' ending in an empty text once playing.
                AddHandler player.uiInfo.TextChanged, Sub() shown.Add(player.uiInfo.Text)
                Dim log As String = PlayerLog(
                    Sub()
                        Answer(tone)
                        main.uiMenuLoad.PerformClick()
                        Pump(Function() player.trackPosition.Value > 500)
                    End Sub)
                Assert.Contains("youtubeplay_Open(""" & tone & """", log)
                Assert.True(player.Visible And Not main.Visible)
                Assert.Equal({"Opening video", "Buffering video", ""}, shown)
                ' The bar's maximum is set from the length of tone.flv.
                Assert.Equal(3030, player.trackPosition.Maximum)
                Assert.InRange(player.trackPosition.Value, 501, 3030)
            End Sub)
    End Sub

    <Fact>
    Sub AFileOnTheCommandLineOpensThePlayerAtOnce()
        OnUiThread(
            Sub()
                Dim log As String = PlayerLog(
                    Sub() RunMain({tone}, Function() Application.OpenForms.OfType(Of fPlayer).Any(Function(f) f.Visible) And Not mMain.mainForm.Visible,
                        Sub()
                            Application.OpenForms.OfType(Of fPlayer).First().uiClose.PerformClick()
                            mMain.mainForm.uiMenuQuit.PerformClick()
                        End Sub))
                Assert.Contains("youtubeplay_Open(""" & tone & """", log)
                Assert.Contains("youtubeplay_Close()", log)
                Assert.Equal(tone, mMain.passedFile)
            End Sub)
    End Sub

    <Fact>
    Sub APathThatIsNotAFileSaysFailedToOpen()
        OnUiThread(
            Sub()
                ' The reply is queued before start, because passing the data folder, which is not
                ' a file, raises the message during StartProgram.
                Dim said As List(Of String) = Answer(DialogResult.OK)
                Dim player As fPlayer = PlayerOf(StartProgram(Data))
                Assert.Equal({"Failed to open"}, said)
                Assert.False(player.timer1.Enabled)
            End Sub)
    End Sub

    <Fact>
    Sub PlayPauseStopAndCloseDriveThePlayer()
        OnUiThread(
            Sub()
                Dim main As fMain = StartProgram(MinuteVideo())
                Dim player As fPlayer = PlayerOf(main)
                Pump(Function() player.trackPosition.Value > 0)
                player.uiPause.PerformClick()
                Assert.Equal("Paused", player.uiInfo.Text)
                Dim paused As Integer = Position()
                ' While paused, the position must not move over 300 ms.
                Threading.Thread.Sleep(300)
                Assert.Equal(paused, Position())
                player.uiPlay.PerformClick()
                Pump(Function() Position() > paused + 200)
                Assert.True(player.timer1.Enabled)
                player.uiStop.PerformClick()
                Assert.Equal("Stopped", player.uiInfo.Text)
                ' Stop resets both the bar and the player's own position to 0.
                Assert.Equal({0, 0}, {player.trackPosition.Value, Position()})
                player.uiClose.PerformClick()
                Assert.True(main.Visible And Not player.Visible)
            End Sub)
    End Sub

    <Fact>
    Sub TheVolumeBarAndUpDownStepByFiveWithinTheRangeAndLeftRightEnterSeekAndPlay()
        OnUiThread(
            Sub()
                Dim player As fPlayer = PlayerOf(StartProgram(MinuteVideo()))
                Pump(Function() player.trackPosition.Value > 0)
                Dim volume As Integer
                ' Each tuple is the start volume, the key and the expected volume: 97 up gives
                ' 100, 50 up gives 55 and 3 down gives 0, so steps of five are clamped to 0 to
                ' 100.
                For Each step_ In {Tuple.Create(97, Keys.Up, 100), Tuple.Create(50, Keys.Up, 55), Tuple.Create(3, Keys.Down, 0)}
                    player.trackVol.Value = step_.Item1
                    ' Parameter 64 reports the volume, since it must equal the value just set on
                    ' trackVol.
                    youtubeplay_GetParameter(64, volume)
                    Assert.Equal(step_.Item1, volume)
                    player.fPlayer_KeyDown(player, New KeyEventArgs(step_.Item2))
                    youtubeplay_GetParameter(64, volume)
                    Assert.Equal(step_.Item3, volume)
                Next
                Dim before As Integer = Position()
                player.fPlayer_KeyDown(player, New KeyEventArgs(Keys.Right))
                Assert.InRange(Position(), before + 5000, before + 5500)
                player.fPlayer_KeyDown(player, New KeyEventArgs(Keys.Left))
                player.fPlayer_KeyDown(player, New KeyEventArgs(Keys.Left))
                ' Two Left steps from about 5000 land between 0 and 500, so seeking back stops at
                ' the start.
                Assert.InRange(Position(), 0, 500)
                player.uiPause.PerformClick()
                player.fPlayer_KeyDown(player, New KeyEventArgs(Keys.Enter))
                ' Enter after a pause must resume play, with Process returning 1 and the timer
                ' running again.
                Assert.Equal(1, youtubeplay_Process())
                Assert.True(player.timer1.Enabled)
            End Sub)
    End Sub

    <Fact>
    Sub ATapOnThePictureGoesFullscreenAndATapReturns()
        OnUiThread(
            Sub()
                Dim player As fPlayer = PlayerOf(StartProgram(MinuteVideo()))
                Dim log As String = PlayerLog(Sub() Tap(player.pVideo))
                Dim full As fFullscreen = Application.OpenForms.OfType(Of fFullscreen).Single()
                Assert.True(full.Visible And Not player.Visible)
                Assert.Contains("youtubeplay_Fullscreen(1)", log)
                log = PlayerLog(Sub() Tap(full))
                Assert.True(player.Visible And Not full.Visible)
                Assert.Contains("youtubeplay_Fullscreen(0)", log)
                Assert.Equal(1, youtubeplay_Process())
            End Sub)
    End Sub

    <Fact>
    Sub AResizeSendsThePictureRectangle()
        OnUiThread(
            Sub()
                Dim player As fPlayer = PlayerOf(StartProgram(MinuteVideo()))
                ' The window is set to Normal so that the new Size takes effect and raises the
                ' resize.
                player.WindowState = FormWindowState.Normal
                Dim log As String = PlayerLog(Sub() player.Size = New Drawing.Size(240, 300))
                Assert.Contains("youtubeplay_SetParameter(57, 5)", log)
                ' The extents are the form's Left and Top plus the picture box's offset, together
                ' with the picture box's width and height.
                Assert.Contains(String.Format("youtubeplay_SetExtents({0}, {1}, {2}, {3})", player.Left + player.pVideo.Left,
                    player.Top + player.pVideo.Top, player.pVideo.Width, player.pVideo.Height), log)
            End Sub)
    End Sub
End Class

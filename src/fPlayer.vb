' Drives video playback through the youtubeplay_ native calls. OpenVideo applies the buffer and
' A/V-offset settings, opens the URL into the pVideo area and calls PlayVideo, which starts the
' timer. Each timer tick polls youtubeplay_Process to move the position bar and set the playing
' flag, and that flag gates volume changes and the stop on deactivation. Tapping the video swaps
' this form for fFullscreen and ResetFullscreen swaps back, while buttons and arrow keys map to
' play, pause, stop, seek and volume.
Option Explicit On
Option Strict On

Imports Microsoft.WindowsCE.Forms

Public Class fPlayer
    ''' <summary>
    ''' Created once in Load and given a reference back to this form; its Visible state decides
    ''' which form is showing.
    ''' </summary>
    Private fullscreen As fFullscreen
    Private title As String
    ''' <summary>
    ''' Set only by the timer from youtubeplay_Process and cleared on deactivation; volume changes
    ''' and the deactivation stop happen only while it is True.
    ''' </summary>
    Private playing As Boolean
    Private portrait As Boolean

    Public Sub ResetFullscreen()
        ' Does nothing unless the fullscreen form is showing; on success this form reappears
        ' before playback resumes.
        If fullscreen.Visible = True Then
            If youtubeplay_Fullscreen(0) = ERR_NONE Then
                Me.Show()
                fullscreen.Hide()
                PlayVideo()
            Else
                MsgBox("Remove fullscreen failed")
            End If
        End If
    End Sub

    Private Sub SetFullscreen()
        If youtubeplay_Fullscreen(1) = ERR_NONE Then
            fullscreen.Show()
            Me.Hide()
        Else
            MsgBox("Failed to set fullscreen")
        End If
        ' Play is called whether or not the fullscreen switch succeeded, so a failure still
        ' resumes playback in the normal view.
        youtubeplay_Play()
    End Sub
    
    Public Sub OpenVideo(ByVal url As String, ByVal titlePassed As String)
        ' An empty URL returns before any state or UI is touched, leaving the current title and
        ' position bar as they were.
        If url = "" Then
            Exit Sub
        End If
        title = titlePassed

        trackPosition.Enabled = False
        trackPosition.Value = 0

        uiInfo.Text = "Opening video"
        Application.DoEvents()

        youtubeplay_SetParameter(Params.PLAYER_BUFFER_SIZE, mMain.globConfig.trackBuffer.Value)
        ' The offset is divided by 1000 and scaled by 2^14 before conversion to an integer, so 500
        ' becomes 0.5 * 16384 = 8192.
        youtubeplay_SetAdvanced(Advanced.ADVANCED_AVOFFSET, CInt(mMain.globConfig.trackAVOffset.Value / 1000 * (2 ^ 14)))

        ' The video rectangle is the form's position plus the panel's offset within it, passed
        ' with the form's handle; on failure nothing is played.
        If youtubeplay_Open(url, Me.Left + pVideo.Left, Me.Top + pVideo.Top, pVideo.Width, pVideo.Height, 0, CInt(Me.Handle)) <> ERR_NONE Then
            MsgBox("Failed to open")
            Exit Sub
        End If

        ' Repeat is turned off and the position reset to the start before the first play.
        youtubeplay_SetParameter(Params.PLAYER_REPEAT, 0)
        youtubeplay_SetPosition(1, 0)

        PlayVideo()
    End Sub

    Public Sub PlayVideo()
        uiInfo.Text = "Buffering video"
        Application.DoEvents()

        Dim error_ As Integer
        error_ = youtubeplay_Play()
        If error_ <> ERR_NONE Then
            MsgBox("Failed to play: " & error_)
            Exit Sub
        End If

        error_ = youtubeplay_GetParameter(Params.PLAYER_VOLUME, trackVol.Value)
        uiInfo.Text = title
        Application.DoEvents()
        ' The timer is started only after a successful play, so a failed start leaves position
        ' polling as it was.
        timer1.Enabled = True
    End Sub

    Private Sub PauseVideo()
        uiInfo.Text = "Pausing video"
        Application.DoEvents()

        If youtubeplay_SetParameter(Params.PLAYER_PLAY, 0) <> ERR_NONE Then
            MsgBox("Failed to pause")
            Exit Sub
        End If
        uiInfo.Text = "Paused"
        Application.DoEvents()
        timer1.Enabled = False
    End Sub

    Private Sub fPlayer_Deactivate(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Deactivate
        If playing = True Then
            youtubeplay_SetParameter(Params.PLAYER_STOP, -1)
            playing = False
        End If
    End Sub

    Private Sub fPlayer_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If youtubeplay_Init() <> ERR_NONE Then
            MsgBox("Failed to initialize")
        End If
        fullscreen = New fFullscreen
        fullscreen.player = Me
        playing = False
    End Sub

    Private Sub trackVol_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles trackVol.ValueChanged
        If Me.Visible = True And playing = True Then
            youtubeplay_SetParameter(Params.PLAYER_VOLUME, trackVol.Value)
            Application.DoEvents()
        End If
    End Sub

    Private Sub timer1_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles timer1.Tick
        Dim error_ As Integer
        Dim position As Integer
        Dim duration As Integer

        ' A nonzero result from youtubeplay_Process is treated as active playback; zero marks the
        ' player as stopped.
        If youtubeplay_Process() <> 0 Then

            error_ = youtubeplay_GetPosition(duration, position)
            If error_ <> ERR_NONE Then
                MsgBox("Failed to get position")
            End If
            ' The maximum is updated before the value so a position inside the new duration is
            ' accepted; a position beyond the duration is not written.
            If duration <> trackPosition.Maximum Then
                trackPosition.Maximum = duration
            End If
            If duration >= position Then
                trackPosition.Value = position
            End If
            error_ = youtubeplay_GetParameter(Params.PLAYER_VOLUME, trackVol.Value)
            playing = True
        Else
            uiInfo.Text = "Stopped"
            playing = False
        End If
        If fullscreen.Visible = False And Me.Visible = True Then
            pVideo.Focus()
        End If
        youtubeplay_SleepTimerReset()
        Application.DoEvents()
    End Sub

    Private Sub fPlayer_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        If Me.Visible = False Then
            Exit Sub
        End If

        ' The form's own proportions decide the shape: wider than tall counts as landscape.
        If Me.Width > Me.Height Then
            portrait = False
        Else
            portrait = True
        End If

        ' Picks the fullscreen direction from device angle and form shape: a tall form at Angle0
        ' or Angle180 gets 5, a wide one 0, Angle90 gets 5 and any other angle 3.
        If (SystemSettings.ScreenOrientation = ScreenOrientation.Angle0 Or _
            SystemSettings.ScreenOrientation = ScreenOrientation.Angle180) _
            And portrait = True Then
            youtubeplay_SetParameter(Params.PLAYER_FULL_DIR, 5)
        ElseIf (SystemSettings.ScreenOrientation = ScreenOrientation.Angle0 Or _
            SystemSettings.ScreenOrientation = ScreenOrientation.Angle180) _
            And portrait = False Then
            youtubeplay_SetParameter(Params.PLAYER_FULL_DIR, 0)
        ElseIf SystemSettings.ScreenOrientation = ScreenOrientation.Angle90 Then
            youtubeplay_SetParameter(Params.PLAYER_FULL_DIR, 5)
        Else
            youtubeplay_SetParameter(Params.PLAYER_FULL_DIR, 3)
        End If

        youtubeplay_SetExtents(Me.Left + pVideo.Left, Me.Top + pVideo.Top, pVideo.Width, pVideo.Height)
    End Sub

    Private Sub pVideo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles pVideo.Click
        SetFullscreen()
    End Sub

    Private Sub uiPlay_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles uiPlay.Click
        PlayVideo()
    End Sub

    Private Sub uiPause_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles uiPause.Click
        PauseVideo()
    End Sub

    Private Sub uiStop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles uiStop.Click
        If youtubeplay_SetParameter(Params.PLAYER_STOP, -1) <> ERR_NONE Then
            MsgBox("Failed to stop")
            Exit Sub
        End If
        If youtubeplay_SetPosition(1, 0) <> ERR_NONE Then
            MsgBox("Failed to set to beginning")
            Exit Sub
        End If
        trackPosition.Value = 0
        uiInfo.Text = "Stopped"
        Application.DoEvents()
        timer1.Enabled = False
    End Sub

    Private Sub uiClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles uiClose.Click
        uiInfo.Text = "Closing"
        uiClose.Enabled = False
        Application.DoEvents()

        ' The timer stops first so no tick polls the player after it is closed; if the stop inside
        ' uiStop_Click fails, the close still goes ahead.
        timer1.Enabled = False
        uiStop_Click(sender, e)
        youtubeplay_Close()
        mainForm.Show()
        Me.Hide()

        uiClose.Enabled = True
    End Sub

    Public Sub fPlayer_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Dim vol As Integer

        If e.KeyCode = Keys.Up Then
            youtubeplay_GetParameter(Params.PLAYER_VOLUME, vol)
            ' Volume moves in steps of 5 and is clamped to 0 to 100: 97 goes up to 100, 3 goes
            ' down to 0.
            If vol <= 95 Then
                vol += 5
            Else
                vol = 100
            End If
            youtubeplay_SetParameter(Params.PLAYER_VOLUME, vol)
        End If

        If e.KeyCode = Keys.Down Then
            youtubeplay_GetParameter(Params.PLAYER_VOLUME, vol)
            If vol >= 5 Then
                vol -= 5
            Else
                vol = 0
            End If
            youtubeplay_SetParameter(Params.PLAYER_VOLUME, vol)
        End If

        If e.KeyCode = Keys.Left Then
            youtubeplay_SetParameter(Params.PLAYER_MOVEBACK, -1)
        End If

        If e.KeyCode = Keys.Right Then
            youtubeplay_SetParameter(Params.PLAYER_MOVEFFWD, -1)
        End If

        If e.KeyCode = Keys.Enter Then
            PlayVideo()
        End If
    End Sub


End Class

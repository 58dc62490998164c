''' <summary>
''' Full-screen window that hands everything to the fPlayer in its player field, which must be set
''' before the form gets input. A click calls ResetFullscreen, key presses go to the player's own
''' KeyDown handler, and losing focus stops native playback.
''' </summary>
Public Class fFullscreen
    Public player As fPlayer

    Private Sub fFullscreen_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Click
        Me.player.ResetFullscreen()
    End Sub

    Private Sub fFullscreen_Deactivate(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Deactivate
        ' Losing focus stops the native player, as fPlayer's Deactivate does.
        myoutubeplay.youtubeplay_SetParameter(Params.PLAYER_STOP, -1)
    End Sub

    Private Sub fFullscreen_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize

    End Sub

    Private Sub fFullscreen_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Me.player.fPlayer_KeyDown(sender, e)
    End Sub

    Private Sub fFullscreen_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub
End Class

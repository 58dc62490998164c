<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fPlayer
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.timer1 = New System.Windows.Forms.Timer
        Me.pVideo = New System.Windows.Forms.Panel
        Me.trackPosition = New System.Windows.Forms.TrackBar
        Me.uiControls = New System.Windows.Forms.Panel
        Me.uiPlay = New System.Windows.Forms.Button
        Me.uiPause = New System.Windows.Forms.Button
        Me.uiStop = New System.Windows.Forms.Button
        Me.uiClose = New System.Windows.Forms.Button
        Me.trackVol = New System.Windows.Forms.TrackBar
        Me.uiInfo = New System.Windows.Forms.Label
        Me.uiControls.SuspendLayout()
        Me.SuspendLayout()
        '
        'timer1
        '
        Me.timer1.Interval = 250
        '
        'pVideo
        '
        Me.pVideo.BackColor = System.Drawing.Color.Black
        Me.pVideo.Dock = System.Windows.Forms.DockStyle.Top
        Me.pVideo.Location = New System.Drawing.Point(0, 0)
        Me.pVideo.Name = "pVideo"
        Me.pVideo.Size = New System.Drawing.Size(240, 180)
        '
        'trackPosition
        '
        Me.trackPosition.BackColor = System.Drawing.Color.DimGray
        Me.trackPosition.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.trackPosition.Enabled = False
        Me.trackPosition.LargeChange = 1
        Me.trackPosition.Location = New System.Drawing.Point(0, 302)
        Me.trackPosition.Maximum = 100
        Me.trackPosition.Name = "trackPosition"
        Me.trackPosition.Size = New System.Drawing.Size(240, 18)
        Me.trackPosition.TabIndex = 4
        Me.trackPosition.TickFrequency = 10
        Me.trackPosition.TickStyle = System.Windows.Forms.TickStyle.None
        '
        'uiControls
        '
        Me.uiControls.BackColor = System.Drawing.Color.DimGray
        Me.uiControls.Controls.Add(Me.uiPlay)
        Me.uiControls.Controls.Add(Me.uiPause)
        Me.uiControls.Controls.Add(Me.uiStop)
        Me.uiControls.Controls.Add(Me.uiClose)
        Me.uiControls.Controls.Add(Me.trackVol)
        Me.uiControls.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.uiControls.Location = New System.Drawing.Point(0, 272)
        Me.uiControls.Name = "uiControls"
        Me.uiControls.Size = New System.Drawing.Size(240, 30)
        '
        'uiPlay
        '
        Me.uiPlay.BackColor = System.Drawing.Color.DimGray
        Me.uiPlay.Dock = System.Windows.Forms.DockStyle.Right
        Me.uiPlay.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.uiPlay.ForeColor = System.Drawing.Color.White
        Me.uiPlay.Location = New System.Drawing.Point(80, 0)
        Me.uiPlay.Name = "uiPlay"
        Me.uiPlay.Size = New System.Drawing.Size(40, 30)
        Me.uiPlay.TabIndex = 22
        Me.uiPlay.Text = "Play"
        '
        'uiPause
        '
        Me.uiPause.BackColor = System.Drawing.Color.DimGray
        Me.uiPause.Dock = System.Windows.Forms.DockStyle.Right
        Me.uiPause.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.uiPause.ForeColor = System.Drawing.Color.White
        Me.uiPause.Location = New System.Drawing.Point(120, 0)
        Me.uiPause.Name = "uiPause"
        Me.uiPause.Size = New System.Drawing.Size(40, 30)
        Me.uiPause.TabIndex = 21
        Me.uiPause.Text = "Pause"
        '
        'uiStop
        '
        Me.uiStop.BackColor = System.Drawing.Color.DimGray
        Me.uiStop.Dock = System.Windows.Forms.DockStyle.Right
        Me.uiStop.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.uiStop.ForeColor = System.Drawing.Color.White
        Me.uiStop.Location = New System.Drawing.Point(160, 0)
        Me.uiStop.Name = "uiStop"
        Me.uiStop.Size = New System.Drawing.Size(40, 30)
        Me.uiStop.TabIndex = 20
        Me.uiStop.Text = "Stop"
        '
        'uiClose
        '
        Me.uiClose.BackColor = System.Drawing.Color.DimGray
        Me.uiClose.Dock = System.Windows.Forms.DockStyle.Right
        Me.uiClose.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.uiClose.ForeColor = System.Drawing.Color.White
        Me.uiClose.Location = New System.Drawing.Point(200, 0)
        Me.uiClose.Name = "uiClose"
        Me.uiClose.Size = New System.Drawing.Size(40, 30)
        Me.uiClose.TabIndex = 19
        Me.uiClose.Text = "Close"
        '
        'trackVol
        '
        Me.trackVol.BackColor = System.Drawing.Color.DimGray
        Me.trackVol.Dock = System.Windows.Forms.DockStyle.Left
        Me.trackVol.Location = New System.Drawing.Point(0, 0)
        Me.trackVol.Maximum = 100
        Me.trackVol.Name = "trackVol"
        Me.trackVol.Size = New System.Drawing.Size(78, 30)
        Me.trackVol.TabIndex = 18
        Me.trackVol.TickFrequency = 10
        Me.trackVol.Value = 50
        '
        'uiInfo
        '
        Me.uiInfo.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.uiInfo.Font = New System.Drawing.Font("Tahoma", 7.0!, System.Drawing.FontStyle.Regular)
        Me.uiInfo.ForeColor = System.Drawing.Color.White
        Me.uiInfo.Location = New System.Drawing.Point(0, 259)
        Me.uiInfo.Name = "uiInfo"
        Me.uiInfo.Size = New System.Drawing.Size(240, 13)
        Me.uiInfo.Text = "Info"
        Me.uiInfo.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'fPlayer
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.Color.Black
        Me.ClientSize = New System.Drawing.Size(240, 320)
        Me.ControlBox = False
        Me.Controls.Add(Me.uiInfo)
        Me.Controls.Add(Me.uiControls)
        Me.Controls.Add(Me.trackPosition)
        Me.Controls.Add(Me.pVideo)
        Me.KeyPreview = True
        Me.Location = New System.Drawing.Point(0, 0)
        Me.MinimizeBox = False
        Me.Name = "fPlayer"
        Me.Text = "YouTube Player"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.uiControls.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents timer1 As System.Windows.Forms.Timer
    Friend WithEvents pVideo As System.Windows.Forms.Panel
    Friend WithEvents trackPosition As System.Windows.Forms.TrackBar
    Friend WithEvents uiControls As System.Windows.Forms.Panel
    Friend WithEvents uiPlay As System.Windows.Forms.Button
    Friend WithEvents uiPause As System.Windows.Forms.Button
    Friend WithEvents uiStop As System.Windows.Forms.Button
    Friend WithEvents uiClose As System.Windows.Forms.Button
    Friend WithEvents trackVol As System.Windows.Forms.TrackBar
    Friend WithEvents uiInfo As System.Windows.Forms.Label
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fConfig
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
        Me.trackBuffer = New System.Windows.Forms.TrackBar
        Me.chkMP4 = New System.Windows.Forms.CheckBox
        Me.trackResults = New System.Windows.Forms.TrackBar
        Me.lblResults = New System.Windows.Forms.Label
        Me.uiVersion = New System.Windows.Forms.Label
        Me.lblAVOffset = New System.Windows.Forms.Label
        Me.trackAVOffset = New System.Windows.Forms.TrackBar
        Me.chkAssociate = New System.Windows.Forms.CheckBox
        Me.uiMainMenu = New System.Windows.Forms.MainMenu
        Me.uiMenuOk = New System.Windows.Forms.MenuItem
        Me.uiMenuCancel = New System.Windows.Forms.MenuItem
        Me.uiOverlays = New System.Windows.Forms.ComboBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.lblBuffer = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'trackBuffer
        '
        Me.trackBuffer.BackColor = System.Drawing.Color.Black
        Me.trackBuffer.LargeChange = 256
        Me.trackBuffer.Location = New System.Drawing.Point(3, 18)
        Me.trackBuffer.Maximum = 16384
        Me.trackBuffer.Minimum = 128
        Me.trackBuffer.Name = "trackBuffer"
        Me.trackBuffer.Size = New System.Drawing.Size(234, 19)
        Me.trackBuffer.SmallChange = 128
        Me.trackBuffer.TabIndex = 0
        Me.trackBuffer.TickFrequency = 1024
        Me.trackBuffer.TickStyle = System.Windows.Forms.TickStyle.None
        Me.trackBuffer.Value = 128
        '
        'chkMP4
        '
        Me.chkMP4.BackColor = System.Drawing.Color.Black
        Me.chkMP4.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.chkMP4.ForeColor = System.Drawing.Color.White
        Me.chkMP4.Location = New System.Drawing.Point(3, 121)
        Me.chkMP4.Name = "chkMP4"
        Me.chkMP4.Size = New System.Drawing.Size(234, 22)
        Me.chkMP4.TabIndex = 2
        Me.chkMP4.Text = "Play MP4 in HTC Streaming Media?"
        '
        'trackResults
        '
        Me.trackResults.BackColor = System.Drawing.Color.Black
        Me.trackResults.Location = New System.Drawing.Point(3, 58)
        Me.trackResults.Maximum = 50
        Me.trackResults.Minimum = 5
        Me.trackResults.Name = "trackResults"
        Me.trackResults.Size = New System.Drawing.Size(234, 19)
        Me.trackResults.TabIndex = 6
        Me.trackResults.TickFrequency = 5
        Me.trackResults.TickStyle = System.Windows.Forms.TickStyle.None
        Me.trackResults.Value = 5
        '
        'lblResults
        '
        Me.lblResults.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.lblResults.ForeColor = System.Drawing.Color.White
        Me.lblResults.Location = New System.Drawing.Point(3, 40)
        Me.lblResults.Name = "lblResults"
        Me.lblResults.Size = New System.Drawing.Size(234, 15)
        Me.lblResults.Text = "Results returned (5):"
        '
        'uiVersion
        '
        Me.uiVersion.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.uiVersion.Font = New System.Drawing.Font("Tahoma", 7.0!, System.Drawing.FontStyle.Regular)
        Me.uiVersion.ForeColor = System.Drawing.Color.White
        Me.uiVersion.Location = New System.Drawing.Point(0, 237)
        Me.uiVersion.Name = "uiVersion"
        Me.uiVersion.Size = New System.Drawing.Size(240, 31)
        Me.uiVersion.Text = "vx.x.x.x"
        '
        'lblAVOffset
        '
        Me.lblAVOffset.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.lblAVOffset.ForeColor = System.Drawing.Color.White
        Me.lblAVOffset.Location = New System.Drawing.Point(3, 80)
        Me.lblAVOffset.Name = "lblAVOffset"
        Me.lblAVOffset.Size = New System.Drawing.Size(234, 15)
        Me.lblAVOffset.Text = "AV Offset Milliseconds (0): "
        '
        'trackAVOffset
        '
        Me.trackAVOffset.BackColor = System.Drawing.Color.Black
        Me.trackAVOffset.LargeChange = 100
        Me.trackAVOffset.Location = New System.Drawing.Point(0, 99)
        Me.trackAVOffset.Maximum = 2000
        Me.trackAVOffset.Minimum = -2000
        Me.trackAVOffset.Name = "trackAVOffset"
        Me.trackAVOffset.Size = New System.Drawing.Size(234, 19)
        Me.trackAVOffset.SmallChange = 50
        Me.trackAVOffset.TabIndex = 10
        Me.trackAVOffset.TickFrequency = 100
        Me.trackAVOffset.TickStyle = System.Windows.Forms.TickStyle.None
        '
        'chkAssociate
        '
        Me.chkAssociate.BackColor = System.Drawing.Color.Black
        Me.chkAssociate.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.chkAssociate.ForeColor = System.Drawing.Color.White
        Me.chkAssociate.Location = New System.Drawing.Point(3, 146)
        Me.chkAssociate.Name = "chkAssociate"
        Me.chkAssociate.Size = New System.Drawing.Size(234, 22)
        Me.chkAssociate.TabIndex = 17
        Me.chkAssociate.Text = "Associate FLV with youtubeplay?"
        '
        'uiMainMenu
        '
        Me.uiMainMenu.MenuItems.Add(Me.uiMenuOk)
        Me.uiMainMenu.MenuItems.Add(Me.uiMenuCancel)
        '
        'uiMenuOk
        '
        Me.uiMenuOk.Text = "Ok"
        '
        'uiMenuCancel
        '
        Me.uiMenuCancel.Text = "Cancel"
        '
        'uiOverlays
        '
        Me.uiOverlays.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDown
        Me.uiOverlays.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.uiOverlays.Items.Add("GDI")
        Me.uiOverlays.Items.Add("RAW Framebuffer")
        Me.uiOverlays.Location = New System.Drawing.Point(88, 176)
        Me.uiOverlays.Name = "uiOverlays"
        Me.uiOverlays.Size = New System.Drawing.Size(149, 20)
        Me.uiOverlays.TabIndex = 22
        Me.uiOverlays.Text = "GDI"
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.Label1.ForeColor = System.Drawing.Color.White
        Me.Label1.Location = New System.Drawing.Point(3, 176)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(84, 15)
        Me.Label1.Text = "Video output:"
        '
        'lblBuffer
        '
        Me.lblBuffer.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.lblBuffer.ForeColor = System.Drawing.Color.White
        Me.lblBuffer.Location = New System.Drawing.Point(3, 0)
        Me.lblBuffer.Name = "lblBuffer"
        Me.lblBuffer.Size = New System.Drawing.Size(234, 15)
        Me.lblBuffer.Text = "Buffer size (0kb): "
        '
        'fConfig
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoScroll = True
        Me.BackColor = System.Drawing.Color.Black
        Me.ClientSize = New System.Drawing.Size(240, 268)
        Me.ControlBox = False
        Me.Controls.Add(Me.lblBuffer)
        Me.Controls.Add(Me.lblResults)
        Me.Controls.Add(Me.lblAVOffset)
        Me.Controls.Add(Me.chkMP4)
        Me.Controls.Add(Me.chkAssociate)
        Me.Controls.Add(Me.uiOverlays)
        Me.Controls.Add(Me.trackBuffer)
        Me.Controls.Add(Me.trackResults)
        Me.Controls.Add(Me.trackAVOffset)
        Me.Controls.Add(Me.uiVersion)
        Me.Controls.Add(Me.Label1)
        Me.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.ForeColor = System.Drawing.Color.White
        Me.Menu = Me.uiMainMenu
        Me.Name = "fConfig"
        Me.Text = "Config"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents trackBuffer As System.Windows.Forms.TrackBar
    Friend WithEvents chkMP4 As System.Windows.Forms.CheckBox
    Friend WithEvents trackResults As System.Windows.Forms.TrackBar
    Friend WithEvents lblResults As System.Windows.Forms.Label
    Friend WithEvents uiVersion As System.Windows.Forms.Label
    Friend WithEvents lblAVOffset As System.Windows.Forms.Label
    Friend WithEvents trackAVOffset As System.Windows.Forms.TrackBar
    Friend WithEvents chkAssociate As System.Windows.Forms.CheckBox
    Friend WithEvents uiMainMenu As System.Windows.Forms.MainMenu
    Friend WithEvents uiMenuOk As System.Windows.Forms.MenuItem
    Friend WithEvents uiMenuCancel As System.Windows.Forms.MenuItem
    Friend WithEvents uiOverlays As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lblBuffer As System.Windows.Forms.Label

End Class

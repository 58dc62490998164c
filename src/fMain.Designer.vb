<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fMain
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(fMain))
        Me.uiProgress = New System.Windows.Forms.Label
        Me.uiLogo = New System.Windows.Forms.PictureBox
        Me.input1 = New Microsoft.WindowsCE.Forms.InputPanel
        Me.openfileDialog = New System.Windows.Forms.OpenFileDialog
        Me.uiResults = New System.Windows.Forms.ListView
        Me.savefileDialog = New System.Windows.Forms.SaveFileDialog
        Me.uiInfo = New System.Windows.Forms.TextBox
        Me.uiSearch = New System.Windows.Forms.ComboBox
        Me.mainMenu = New System.Windows.Forms.MainMenu
        Me.uiMenuFile = New System.Windows.Forms.MenuItem
        Me.uiMenuLoad = New System.Windows.Forms.MenuItem
        Me.uiMenuSave = New System.Windows.Forms.MenuItem
        Me.uiExtractMP3 = New System.Windows.Forms.MenuItem
        Me.uiMenuConfig = New System.Windows.Forms.MenuItem
        Me.uiMenuQuit = New System.Windows.Forms.MenuItem
        Me.uiPlay = New System.Windows.Forms.LinkLabel
        Me.uiRelated = New System.Windows.Forms.LinkLabel
        Me.SuspendLayout()
        '
        'uiProgress
        '
        Me.uiProgress.Font = New System.Drawing.Font("Tahoma", 7.0!, System.Drawing.FontStyle.Regular)
        Me.uiProgress.ForeColor = System.Drawing.Color.White
        Me.uiProgress.Location = New System.Drawing.Point(0, 27)
        Me.uiProgress.Name = "uiProgress"
        Me.uiProgress.Size = New System.Drawing.Size(240, 12)
        Me.uiProgress.Text = "Ready"
        Me.uiProgress.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'uiLogo
        '
        Me.uiLogo.BackColor = System.Drawing.Color.Black
        Me.uiLogo.Image = CType(resources.GetObject("uiLogo.Image"), System.Drawing.Image)
        Me.uiLogo.Location = New System.Drawing.Point(177, 3)
        Me.uiLogo.Name = "uiLogo"
        Me.uiLogo.Size = New System.Drawing.Size(60, 20)
        Me.uiLogo.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        '
        'openfileDialog
        '
        Me.openfileDialog.FileName = "OpenFileDialog1"
        '
        'uiResults
        '
        Me.uiResults.BackColor = System.Drawing.Color.DimGray
        Me.uiResults.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.uiResults.ForeColor = System.Drawing.Color.White
        Me.uiResults.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.uiResults.Location = New System.Drawing.Point(0, 42)
        Me.uiResults.Name = "uiResults"
        Me.uiResults.Size = New System.Drawing.Size(240, 135)
        Me.uiResults.TabIndex = 9
        '
        'uiInfo
        '
        Me.uiInfo.BackColor = System.Drawing.Color.Black
        Me.uiInfo.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.uiInfo.ForeColor = System.Drawing.Color.White
        Me.uiInfo.Location = New System.Drawing.Point(0, 179)
        Me.uiInfo.Multiline = True
        Me.uiInfo.Name = "uiInfo"
        Me.uiInfo.Size = New System.Drawing.Size(240, 68)
        Me.uiInfo.TabIndex = 25
        '
        'uiSearch
        '
        Me.uiSearch.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDown
        Me.uiSearch.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.uiSearch.Items.Add("Feed: top_rated")
        Me.uiSearch.Items.Add("Feed: top_favorites")
        Me.uiSearch.Items.Add("Feed: most_viewed")
        Me.uiSearch.Items.Add("Feed: most_recent")
        Me.uiSearch.Items.Add("Feed: most_discussed")
        Me.uiSearch.Items.Add("Feed: most_linked")
        Me.uiSearch.Items.Add("Feed: most_responded")
        Me.uiSearch.Items.Add("Feed: recently_featured")
        Me.uiSearch.Location = New System.Drawing.Point(3, 3)
        Me.uiSearch.Name = "uiSearch"
        Me.uiSearch.Size = New System.Drawing.Size(168, 20)
        Me.uiSearch.TabIndex = 26
        '
        'mainMenu
        '
        Me.mainMenu.MenuItems.Add(Me.uiMenuFile)
        Me.mainMenu.MenuItems.Add(Me.uiMenuQuit)
        '
        'uiMenuFile
        '
        Me.uiMenuFile.MenuItems.Add(Me.uiMenuLoad)
        Me.uiMenuFile.MenuItems.Add(Me.uiMenuSave)
        Me.uiMenuFile.MenuItems.Add(Me.uiExtractMP3)
        Me.uiMenuFile.MenuItems.Add(Me.uiMenuConfig)
        Me.uiMenuFile.Text = "File"
        '
        'uiMenuLoad
        '
        Me.uiMenuLoad.Text = "Load"
        '
        'uiMenuSave
        '
        Me.uiMenuSave.Text = "Save"
        '
        'uiExtractMP3
        '
        Me.uiExtractMP3.Text = "Extract MP3"
        '
        'uiMenuConfig
        '
        Me.uiMenuConfig.Text = "Config"
        '
        'uiMenuQuit
        '
        Me.uiMenuQuit.Text = "Quit"
        '
        'uiPlay
        '
        Me.uiPlay.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.uiPlay.BackColor = System.Drawing.Color.Black
        Me.uiPlay.ForeColor = System.Drawing.Color.White
        Me.uiPlay.Location = New System.Drawing.Point(5, 250)
        Me.uiPlay.Name = "uiPlay"
        Me.uiPlay.Size = New System.Drawing.Size(120, 16)
        Me.uiPlay.TabIndex = 37
        Me.uiPlay.Text = "Play"
        Me.uiPlay.TextAlign = System.Drawing.ContentAlignment.TopLeft
        '
        'uiRelated
        '
        Me.uiRelated.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.uiRelated.BackColor = System.Drawing.Color.Black
        Me.uiRelated.ForeColor = System.Drawing.Color.White
        Me.uiRelated.Location = New System.Drawing.Point(117, 250)
        Me.uiRelated.Name = "uiRelated"
        Me.uiRelated.Size = New System.Drawing.Size(120, 16)
        Me.uiRelated.TabIndex = 36
        Me.uiRelated.Text = "Related"
        Me.uiRelated.TextAlign = System.Drawing.ContentAlignment.TopLeft
        '
        'fMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoScroll = True
        Me.BackColor = System.Drawing.Color.Black
        Me.ClientSize = New System.Drawing.Size(240, 268)
        Me.Controls.Add(Me.uiRelated)
        Me.Controls.Add(Me.uiPlay)
        Me.Controls.Add(Me.uiSearch)
        Me.Controls.Add(Me.uiInfo)
        Me.Controls.Add(Me.uiResults)
        Me.Controls.Add(Me.uiLogo)
        Me.Controls.Add(Me.uiProgress)
        Me.ForeColor = System.Drawing.Color.White
        Me.Menu = Me.mainMenu
        Me.MinimizeBox = False
        Me.Name = "fMain"
        Me.Text = "youtubeplay"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents uiProgress As System.Windows.Forms.Label
    Friend WithEvents uiLogo As System.Windows.Forms.PictureBox
    Friend WithEvents input1 As Microsoft.WindowsCE.Forms.InputPanel
    Friend WithEvents openfileDialog As System.Windows.Forms.OpenFileDialog
    Friend WithEvents uiResults As System.Windows.Forms.ListView
    Friend WithEvents savefileDialog As System.Windows.Forms.SaveFileDialog
    Friend WithEvents uiInfo As System.Windows.Forms.TextBox
    Friend WithEvents uiSearch As System.Windows.Forms.ComboBox
    Friend WithEvents mainMenu As System.Windows.Forms.MainMenu
    Friend WithEvents uiMenuFile As System.Windows.Forms.MenuItem
    Friend WithEvents uiMenuLoad As System.Windows.Forms.MenuItem
    Friend WithEvents uiMenuSave As System.Windows.Forms.MenuItem
    Friend WithEvents uiMenuQuit As System.Windows.Forms.MenuItem
    Friend WithEvents uiPlay As System.Windows.Forms.LinkLabel
    Friend WithEvents uiRelated As System.Windows.Forms.LinkLabel
    Friend WithEvents uiMenuConfig As System.Windows.Forms.MenuItem
    Friend WithEvents uiExtractMP3 As System.Windows.Forms.MenuItem

End Class

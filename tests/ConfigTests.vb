Imports Microsoft.Win32

Public Class ConfigTests
    ''' <summary>
    ''' KEY is the registry key the settings are stored under, and COMMAND is the open command of
    ''' the FLVFILE class that the association box creates.
    ''' </summary>
    Const KEY = "HKEY_LOCAL_MACHINE\Software\youtubeplay\dotnet"
    Const COMMAND = "HKEY_CLASSES_ROOT\FLVFILE\Shell\Open\Command"

    <Fact>
    Sub OkStoresTheSettingsAndTheAssociationAndClearingTheBoxRemovesIt()
        OnUiThread(
            Sub()
                Dim main As fMain = StartProgram()
                main.uiMenuConfig.PerformClick()
                ' Opening Config hides the main window, and Ok or Cancel must bring it back, as
                ' the later asserts check.
                Assert.True(globConfig.Visible And Not main.Visible)
                globConfig.trackBuffer.Value = 4096
                globConfig.trackResults.Value = 10
                globConfig.trackAVOffset.Value = 250
                globConfig.chkAssociate.Checked = True
                globConfig.uiOverlays.Text = "RAW Framebuffer"
                globConfig.uiMenuOk.PerformClick()
                Assert.True(main.Visible And Not globConfig.Visible)
                ' Each value name is read as an integer with 0 when it is absent, so the three
                ' names must stay in the order of the three track bars set above.
                Assert.Equal({4096, 10, 250}, {"BufferSize", "Results", "AVOffset"}.Select(Function(n) CInt(Registry.GetValue(KEY, n, 0))))
                Assert.Equal("False", CStr(Registry.GetValue(KEY, "MP4", "")))
                Assert.Equal("FLVFILE", Registry.GetValue("HKEY_CLASSES_ROOT\.flv", "", ""))
                Assert.EndsWith("youtubeplay.exe"" ""%1""", CStr(Registry.GetValue(COMMAND, "", "")))
                ' The overlay choice is stored as the number under PLAY\132, and RAW Framebuffer
                ' and GDI each give their own value.
                Assert.Equal(&H44574152, Registry.GetValue("HKEY_LOCAL_MACHINE\Software\youtubeplay\PLAY", "132", 0))

                main.uiMenuConfig.PerformClick()
                ' After Ok, reopening the window must show the checked box and the chosen overlay
                ' again.
                Assert.True(globConfig.chkAssociate.Checked)
                Assert.Equal("RAW Framebuffer", globConfig.uiOverlays.Text)
                globConfig.chkAssociate.Checked = False
                globConfig.uiOverlays.Text = "GDI"
                globConfig.uiMenuOk.PerformClick()
                ' Clearing the box removes both the FLVFILE class and the .flv extension key, not
                ' only the command.
                Assert.Null(Registry.ClassesRoot.OpenSubKey("FLVFILE"))
                Assert.Null(Registry.ClassesRoot.OpenSubKey(".flv"))
                Assert.Equal(&H5F494447, Registry.GetValue("HKEY_LOCAL_MACHINE\Software\youtubeplay\PLAY", "132", 0))
            End Sub)
    End Sub

    <Fact>
    Sub CancelReloadsTheStoredValuesAndAStoredZeroGivesTheDefault()
        ' These values are written before StartProgram so that loading the settings sees them; a
        ' stored zero buffer must come back as 2048, while -500 must come through unchanged.
        Registry.SetValue(KEY, "BufferSize", 0)
        Registry.SetValue(KEY, "Results", 0)
        Registry.SetValue(KEY, "AVOffset", -500)
        OnUiThread(
            Sub()
                Dim main As fMain = StartProgram()
                main.uiMenuConfig.PerformClick()
                Assert.Equal({2048, 5, -500}, {globConfig.trackBuffer.Value, globConfig.trackResults.Value, globConfig.trackAVOffset.Value})
                Assert.Equal("Buffer size (2048kb):", globConfig.lblBuffer.Text)
                globConfig.trackBuffer.Value = 8192
                globConfig.uiMenuCancel.PerformClick()
                Assert.True(main.Visible And Not globConfig.Visible)
                ' Cancel drops the unsaved 8192 and restores the 2048 that loading the settings
                ' gives.
                Assert.Equal(2048, globConfig.trackBuffer.Value)
            End Sub)
    End Sub

    <Fact>
    Sub TheMP4BoxStaysOnOnlyWhileTheStreamingPlayerIsInPlace()
        Const PLAYER = "/Windows/StreamingPlayer.exe"
        OnUiThread(
            Sub()
                Dim main As fMain = StartProgram()
                main.uiMenuConfig.PerformClick()
                globConfig.chkMP4.Checked = True
                globConfig.uiMenuOk.PerformClick()
                Assert.True(globConfig.chkMP4.Checked)
                Assert.Equal("True", CStr(Registry.GetValue(KEY, "MP4", "")))

                ' The player file is moved aside and put back in Finally, so a failing assert
                ' cannot leave it missing for later tests.
                File.Move(PLAYER, PLAYER & ".away")
                Try
                    main.uiMenuConfig.PerformClick()
                    ' The reply is queued before Ok, because Ok itself opens the message box.
                    Dim said As List(Of String) = Answer(DialogResult.OK)
                    globConfig.uiMenuOk.PerformClick()
                    Assert.Equal({"HTC Streaming Media Player not found, will use internal player."}, said)
                Finally
                    File.Move(PLAYER & ".away", PLAYER)
                End Try
                ' With the player missing, Ok clears the box and stores False, and putting the
                ' file back does not turn the box on again.
                Assert.False(globConfig.chkMP4.Checked)
                Assert.Equal("False", CStr(Registry.GetValue(KEY, "MP4", "")))
            End Sub)
    End Sub
End Class

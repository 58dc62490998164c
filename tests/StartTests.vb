Imports Microsoft.WindowsCE.Forms
Imports Microsoft.Win32

Public Class StartTests
    <Fact>
    Sub MainLoadsTheSettingsOpensTheReadyWindowAndQuitEndsIt()
        ' The value is written before RunMain so that Main loads it, and it comes back as the
        ' track buffer's 4096.
        Registry.SetValue("HKEY_LOCAL_MACHINE\Software\youtubeplay\dotnet", "BufferSize", 4096)
        OnUiThread(
            Sub()
                Dim seen As String = Nothing
                ' Clearing the form first keeps a form from an earlier test from meeting the wait
                ' condition.
                mMain.mainForm = Nothing
                RunMain(New String() {}, Function() mMain.mainForm IsNot Nothing AndAlso mMain.mainForm.Visible,
                    Sub()
                        seen = String.Join("|", mMain.mainForm.uiProgress.Text, mMain.mainForm.uiSearch.Items(0),
                            mMain.mainForm.uiSearch.Items.Count, mMain.mainForm.uiLogo.Image.Size, mMain.globConfig.trackBuffer.Value)
                        ' Quit is clicked from inside the callback, and the test then expects
                        ' RunMain to return.
                        mMain.mainForm.uiMenuQuit.PerformClick()
                    End Sub)
                ' The five values are joined into one string so a single assertion reports them
                ' all together.
                Assert.Equal("Ready|Feed: top_rated|8|{Width=60, Height=20}|4096", seen)
            End Sub)
    End Sub

    <Fact>
    Sub TheInfoBoxGoesBelowTheResultsInPortraitAndRightInLandscape()
        OnUiThread(
            Sub()
                Dim main As fMain = StartProgram()
                SystemSettings.ScreenOrientation = ScreenOrientation.Angle90
                ' The width change makes the form lay itself out again under the new orientation;
                ' Angle90 puts the info box to the right.
                main.Width += 10
                Assert.Equal(DockStyle.Right, main.uiInfo.Dock)
                SystemSettings.ScreenOrientation = ScreenOrientation.Angle180
                main.Width -= 10
                Assert.Equal(DockStyle.None, main.uiInfo.Dock)
                ' In portrait the info box is undocked and placed 2 pixels below the results list,
                ' with a height of 68.
                Assert.Equal(main.uiResults.Bottom + 2, main.uiInfo.Top)
                Assert.Equal(68, main.uiInfo.Height)
                ' Orientation is reset to Angle0 so that later tests start from the default.
                SystemSettings.ScreenOrientation = ScreenOrientation.Angle0
            End Sub)
    End Sub
End Class

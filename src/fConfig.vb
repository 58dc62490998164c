''' <summary>
''' Settings screen that keeps playback options in the registry and the .flv file association in
''' step with its controls. LoadSettings fills the trackbars, checkboxes and overlay text from the
''' registry, substituting defaults for unset values; it runs on load and again on cancel, so
''' unsaved edits are thrown away. OK writes the controls back, adds or removes the association,
''' stores the overlay mode under the PLAY key and returns to the main form. The ValueChanged
''' handlers keep each label showing its trackbar's current value.
''' </summary>
Public Class fConfig

    Private Sub fConfig_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The version shown comes from the running assembly, so it follows the build.
        Me.uiVersion.Text = "©2008 - Jane Doe (jdoe) - v" + System.Reflection.Assembly.GetExecutingAssembly.GetName.Version.ToString + vbNewLine + "http://player.example/youtubeplay"
        Me.LoadSettings()

    End Sub

    Private Sub uiMenuOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles uiMenuOk.Click
        ' CodeBase gives the running executable's location, which becomes both the .flv icon
        ' source and its open command.
        Dim assemPath As String = System.Reflection.Assembly.GetExecutingAssembly().GetName().CodeBase
        ' The external player is kept only if its executable is present; otherwise the box is
        ' cleared before saving, so MP4 is stored as False.
        If (Me.chkMP4.Checked = True) Then
            If System.IO.File.Exists("\Windows\StreamingPlayer.exe") = False Then
                MsgBox("HTC Streaming Media Player not found, will use internal player.")
                Me.chkMP4.Checked = False
            End If
        End If
        Microsoft.Win32.Registry.SetValue("HKEY_LOCAL_MACHINE\Software\youtubeplay\dotnet", "BufferSize", Me.trackBuffer.Value)
        Microsoft.Win32.Registry.SetValue("HKEY_LOCAL_MACHINE\Software\youtubeplay\dotnet", "Results", Me.trackResults.Value)
        Microsoft.Win32.Registry.SetValue("HKEY_LOCAL_MACHINE\Software\youtubeplay\dotnet", "AVOffset", Me.trackAVOffset.Value)
        Microsoft.Win32.Registry.SetValue("HKEY_LOCAL_MACHINE\Software\youtubeplay\dotnet", "MP4", Me.chkMP4.Checked)
        ' When checked, .flv maps to FLVFILE, the icon is resource -32512 of this executable, and
        ' the command quotes both parts, e.g. "path" "%1". When unchecked, the keys are removed
        ' only if the current command names this program past its first character, which the
        ' quoted command written here satisfies, so another program's association is left alone.
        If (Me.chkAssociate.Checked) Then
            Microsoft.Win32.Registry.SetValue("HKEY_CLASSES_ROOT\.flv", "", "FLVFILE")
            Microsoft.Win32.Registry.SetValue("HKEY_CLASSES_ROOT\FLVFILE", "EditFlags", &H10000, Microsoft.Win32.RegistryValueKind.DWord)
            Microsoft.Win32.Registry.SetValue("HKEY_CLASSES_ROOT\FLVFILE\DefaultIcon", "", assemPath + ", -32512")
            Microsoft.Win32.Registry.SetValue("HKEY_CLASSES_ROOT\FLVFILE\Shell\Open\Command", "", """" + assemPath + """ ""%1""")
        ElseIf InStr(Microsoft.Win32.Registry.GetValue("HKEY_CLASSES_ROOT\FLVFILE\Shell\Open\Command", "", ""), "youtubeplay", CompareMethod.Binary) > 1 Then
            Dim rkRoot As Microsoft.Win32.RegistryKey
            rkRoot = Microsoft.Win32.Registry.ClassesRoot
            rkRoot.DeleteSubKeyTree("FLVFILE")
            rkRoot.Close()
            rkRoot = Microsoft.Win32.Registry.ClassesRoot
            rkRoot.DeleteSubKeyTree(".flv")
            rkRoot.Close()
        End If
        ' The first three characters of the overlay text pick one of two fixed DWORD codes,
        ' matching the texts LoadSettings sets.
        If uiOverlays.Text.Substring(0, 3) = "GDI" Then
            Microsoft.Win32.Registry.SetValue("HKEY_LOCAL_MACHINE\Software\youtubeplay\PLAY", "132", &H5F494447, Microsoft.Win32.RegistryValueKind.DWord)
        Else
            Microsoft.Win32.Registry.SetValue("HKEY_LOCAL_MACHINE\Software\youtubeplay\PLAY", "132", &H44574152, Microsoft.Win32.RegistryValueKind.DWord)
        End If
        mMain.mainForm.Show()
        Me.Hide()
    End Sub

    Public Sub LoadSettings()
        Dim intSetting As Integer
        ' A stored zero counts as unset, so buffer size falls back to 2048 KB and results to 5.
        intSetting = Microsoft.Win32.Registry.GetValue("HKEY_LOCAL_MACHINE\Software\youtubeplay\dotnet", "BufferSize", 2048)
        If intSetting = 0 Then
            intSetting = 2048
        End If
        Me.trackBuffer.Value = intSetting

        intSetting = Microsoft.Win32.Registry.GetValue("HKEY_LOCAL_MACHINE\Software\youtubeplay\dotnet", "Results", 5)
        If intSetting = 0 Then
            intSetting = 5
        End If
        Me.trackResults.Value = intSetting

        ' AVOffset has no fallback because zero is a usable offset.
        intSetting = Microsoft.Win32.Registry.GetValue("HKEY_LOCAL_MACHINE\Software\youtubeplay\dotnet", "AVOffset", 0)
        Me.trackAVOffset.Value = intSetting

        Me.chkMP4.Checked = Microsoft.Win32.Registry.GetValue("HKEY_LOCAL_MACHINE\Software\youtubeplay\dotnet", "MP4", False)
        ' Uses the same test OK uses before deleting, so the box shows whether this program owns
        ' the association.
        If InStr(Microsoft.Win32.Registry.GetValue("HKEY_CLASSES_ROOT\FLVFILE\Shell\Open\Command", "", ""), "youtubeplay", CompareMethod.Binary) > 1 Then
            Me.chkAssociate.Checked = True
        Else
            Me.chkAssociate.Checked = False
        End If

        ' Any other value, including a missing one read as 0, selects GDI and writes the GDI code
        ' back, so after loading the key holds one of the two codes.
        If Microsoft.Win32.Registry.GetValue("HKEY_LOCAL_MACHINE\Software\youtubeplay\PLAY", "132", 0) = &H44574152 Then
            Me.uiOverlays.Text = "RAW Framebuffer"
        Else
            Me.uiOverlays.Text = "GDI"
            Microsoft.Win32.Registry.SetValue("HKEY_LOCAL_MACHINE\Software\youtubeplay\PLAY", "132", &H5F494447, Microsoft.Win32.RegistryValueKind.DWord)
        End If

    End Sub

    Private Sub uiMenuCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles uiMenuCancel.Click
        ' Reloading from the registry discards changes made since the last OK.
        Me.LoadSettings()
        mMain.mainForm.Show()
        Me.Hide()
    End Sub

    Private Sub trackBuffer_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles trackBuffer.ValueChanged
        Me.lblBuffer.Text = "Buffer size (" + CStr(Me.trackBuffer.Value) + "kb):"
    End Sub

    Private Sub trackResults_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles trackResults.ValueChanged
        Me.lblResults.Text = "Results returned (" + CStr(Me.trackResults.Value) + "):"
    End Sub

    Private Sub trackAVOffset_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles trackAVOffset.ValueChanged
        Me.lblAVOffset.Text = "AV Offset Milliseconds (" + CStr(Me.trackAVOffset.Value) + "):"
    End Sub
End Class

' Helpers that drive the program as a person would, on one UI thread per test.
Imports System.Net
Imports System.Reflection
Imports System.Threading

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Friend Module Program
    Private Declare Function dup Lib "libc" (ByVal fd As Integer) As Integer
    Private Declare Function dup2 Lib "libc" (ByVal oldfd As Integer, ByVal newfd As Integer) As Integer
    Private Declare Function open Lib "libc" (ByVal path As String, ByVal flags As Integer, ByVal mode As Integer) As Integer
    Private Declare Function close Lib "libc" (ByVal fd As Integer) As Integer

    Public ReadOnly Data As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data")
    Public ReadOnly Media As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "media")
    Private service As Process
    Private ServicePort As Integer

    ''' <summary>Runs body on a new STA thread, as the program's own, and closes its forms after.</summary>
    Sub OnUiThread(ByVal body As Action)
        Dim failure As Exception = Nothing
        Dim ui As New Thread(Sub()
                                 Try
                                     body()
                                 Catch ex As Exception
                                     failure = ex
                                 Finally
                                     For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
                                         f.Dispose()
                                     Next
                                 End Try
                             End Sub)
        ui.SetApartmentState(ApartmentState.STA)
        ui.Start()
        Assert.True(ui.Join(TimeSpan.FromMinutes(2)), "the UI thread did not finish")
        If failure IsNot Nothing Then Throw New Exception(failure.Message, failure)
    End Sub

    ''' <summary>Loads the settings and shows the main window as mMain.Main does, without its loop.</summary>
    Function StartProgram(Optional ByVal file As String = Nothing) As fMain
        mMain.globConfig = New fConfig
        mMain.globConfig.LoadSettings()
        mMain.globConfig.trackResults.Value = 5
        mMain.globConfig.chkMP4.Checked = False
        mMain.passedFile = file
        mMain.mainForm = New fMain
        mMain.mainForm.Show()
        Application.DoEvents()
        Return mMain.mainForm
    End Function

    ''' <summary>A new path for an .flv in the temporary folder; nothing is there yet.</summary>
    Function NewFlvPath() As String
        Return Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString() & ".flv")
    End Function

    Function PlayerOf(ByVal main As fMain) As fPlayer
        Return CType(GetType(fMain).GetField("player", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(main), fPlayer)
    End Function

    ''' <summary>Runs mMain.Main with args; once ready holds, act runs, and must end the program.</summary>
    Sub RunMain(ByVal args As String(), ByVal ready As Func(Of Boolean), ByVal act As Action)
        Dim timer As New System.Windows.Forms.Timer With {.Interval = 100}
        AddHandler timer.Tick,
            Sub()
                If Not ready() Then Exit Sub
                timer.Stop()
                act()
            End Sub
        timer.Start()
        mMain.Main(args)
    End Sub

    ''' <summary>A tap on a control that has no PerformClick.</summary>
    Sub Tap(ByVal c As Control)
        GetType(Control).GetMethod("OnClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(c, {EventArgs.Empty})
    End Sub

    ''' <summary>Lets the program run until done is true or the time is out.</summary>
    Sub Pump(ByVal done As Func(Of Boolean), Optional ByVal seconds As Double = 10)
        Dim until As DateTime = DateTime.Now.AddSeconds(seconds)
        Do Until done() OrElse DateTime.Now > until
            Application.DoEvents()
            Thread.Sleep(10)
        Loop
    End Sub

    ''' <summary>
    ''' Answers the modal windows the program opens, in order: a DialogResult closes a message box
    ''' with it, a String is typed as the file name of a file dialog. Returns the message texts.
    ''' </summary>
    Function Answer(ByVal ParamArray replies As Object()) As List(Of String)
        ' Mono's file dialog opens in the folder it showed last (~/.mono/mwf_config), and its Open or Save
        ' never returns once that folder is gone: so each dialog opens in the temporary folder instead.
        GetType(Form).Assembly.GetType("System.Windows.Forms.MWFConfig").GetMethod("SetValue").Invoke(Nothing, {"FileDialog", "LastFolder", Path.GetTempPath()})
        Dim texts As New List(Of String)
        Dim queue As New Queue(Of Object)(replies)
        Dim timer As New System.Windows.Forms.Timer With {.Interval = 50}
        AddHandler timer.Tick,
            Sub()
                Dim modal As Form = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f.Modal AndAlso f.Visible)
                If modal Is Nothing Then Exit Sub
                Dim reply As Object = If(queue.Count > 0, queue.Dequeue(), DialogResult.Cancel)
                If queue.Count = 0 Then timer.Stop()
                Dim text As FieldInfo = modal.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
                If text IsNot Nothing Then
                    texts.Add(CStr(text.GetValue(modal)))
                    modal.DialogResult = CType(reply, DialogResult)
                Else
                    Dim dialog As Object = modal.GetType().GetField("owner", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(modal)
                    CType(Field(dialog, "fileNameComboBox"), ComboBox).Text = CStr(reply)
                    CType(Field(dialog, "openSaveButton"), Button).PerformClick()
                End If
            End Sub
        timer.Start()
        Return texts
    End Function

    Private Function Field(ByVal o As Object, ByVal name As String) As Object
        Return GetType(FileDialog).GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(o)
    End Function

    ''' <summary>What the native player stand-in prints on stderr while body runs.</summary>
    Function PlayerLog(ByVal body As Action) As String
        Dim file As String = Path.GetTempFileName()
        Dim fd As Integer = open(file, 1, 0) ' O_WRONLY
        Dim saved As Integer = dup(2)
        dup2(fd, 2)
        close(fd)
        Try
            body()
        Finally
            dup2(saved, 2)
            close(saved)
        End Try
        Return IO.File.ReadAllText(file)
    End Function

    ''' <summary>A port on this machine that nothing listens on.</summary>
    Function FreePort() As Integer
        Dim probe As New Sockets.TcpListener(IPAddress.Loopback, 0)
        probe.Start()
        Dim port As Integer = CType(probe.LocalEndpoint, IPEndPoint).Port
        probe.Stop()
        Return port
    End Function

    ''' <summary>Starts the video service stand-in once, as the start script does, and points the proxy at it.</summary>
    Sub UseService()
        If service Is Nothing Then
            ServicePort = FreePort()
            service = Process.Start(New ProcessStartInfo("mono", """" & Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "VideoService.exe") & """ " & ServicePort) With {.UseShellExecute = False, .RedirectStandardOutput = True})
            service.StandardOutput.ReadLine()
            Dim stopService As EventHandler = Sub() If Not service.HasExited Then service.Kill()
            AddHandler AppDomain.CurrentDomain.ProcessExit, stopService
            AddHandler AppDomain.CurrentDomain.DomainUnload, stopService
        End If
        WebRequest.DefaultWebProxy = New WebProxy("127.0.0.1", ServicePort)
    End Sub
End Module

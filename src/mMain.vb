' Entry module: installs a handler for unhandled exceptions, loads settings into the shared
' fConfig, stores the first command-line argument, then runs the main form.
Option Explicit On
Option Strict On

Public Module mMain
    '- Global
    Public mainForm As fMain
    Public globConfig As fConfig
    Public passedFile As String

    Sub Main(ByVal args As String())
        'Global handler for unhandled exceptions
        AddHandler AppDomain.CurrentDomain.UnhandledException, AddressOf GlobalExceptionHandler

        globConfig = New fConfig
        globConfig.LoadSettings()

        ' Only the first argument is kept; with none, passedFile stays Nothing.
        If args.Length > 0 Then
            passedFile = args(0)
        End If

        mainForm = New fMain
        Application.Run(mainForm)
    End Sub

    Public Sub GlobalExceptionHandler(ByVal sender As Object, ByVal args As UnhandledExceptionEventArgs)
        Dim ex As Exception = CType(args.ExceptionObject, Exception)

        ' The stack trace is cut to its first 100 characters before the application exits.
        MsgBox("youtubeplay has encountered an unexpected error: " & vbCrLf _
        & ex.Message & vbCrLf & "extra info: " & vbCrLf _
        & Left(ex.StackTrace, 100) & " ...", MsgBoxStyle.Critical)

        Application.Exit()
    End Sub
End Module

Imports System.IO
Imports System.Net

' The Office add-in (014 + 015) as Office drives it: its host example (stubs/AddinExpress/Host) makes the
' AddinModule as the add-in framework does, connects it to the Outlook or Word stand-in (stubs/Office),
' asks its ribbon for the buttons' properties (PropertyChanging), clicks buttons and prints what the
' add-in did. The example runs from a copy of its folder whose client configuration (GartaNia.exe.config,
' read by the add-in beside its library) points at the application-server stand-in (stubs/GartaNiaServer)
' started on a free port of 127.0.0.1. The stand-in's users are demo and second; the Windows account
' these tests run under is none of them.
Public Class AddinTests
    Implements IDisposable

    Private Const SigningButtonId As String = "adxRibbonButton_1aa08408f5784847bae5e234686a6b1a"
    Private Const PhraseLibraryButtonId As String = "adxRibbonButton_50e6c9bbaacc4a4ea47a3e4aa74c22d4"

    Private ReadOnly _server As Process
    Private ReadOnly _hostDir As String

    Public Sub New()
        Dim probe As New Sockets.TcpListener(IPAddress.Loopback, 0)
        probe.Start()
        Dim port = CType(probe.LocalEndpoint, IPEndPoint).Port
        probe.Stop()
        Dim root = Path.GetFullPath(Path.Combine(Path.GetDirectoryName(GetType(AddinTests).Assembly.Location), "..", "..", ".."))
        Dim serverDir = Path.Combine(root, "stubs", "GartaNiaServer")
        Dim data = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".xml")
        IO.File.Copy(Path.Combine(serverDir, "data.xml"), data)
        _server = Process.Start(New ProcessStartInfo("mono", $"""{Path.Combine(serverDir, "bin", "Debug", "GartaNiaServer.exe")}"" {port} ""{data}""") With {
            .UseShellExecute = False, .RedirectStandardInput = True, .RedirectStandardOutput = True})
        For i = 1 To 100
            Try
                Using client As New Sockets.TcpClient("127.0.0.1", port)
                End Using
                Exit For
            Catch ex As Sockets.SocketException
                Threading.Thread.Sleep(100)
            End Try
        Next
        _hostDir = Path.Combine(Path.GetTempPath(), "addinhost-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(_hostDir)
        For Each file In Directory.GetFiles(Path.Combine(root, "stubs", "AddinExpress", "Host", "bin", "Debug"))
            IO.File.Copy(file, Path.Combine(_hostDir, Path.GetFileName(file)))
        Next
        Dim config = Path.Combine(_hostDir, "GartaNia.exe.config")
        IO.File.WriteAllText(config, IO.File.ReadAllText(config).Replace("127.0.0.1:8790", "127.0.0.1:" & port))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If Not _server.HasExited Then _server.Kill()
        Try
            Directory.Delete(_hostDir, True)
        Catch ex As IOException
        End Try
    End Sub

    ''' <summary>Runs the host example with args and returns what it printed.</summary>
    Private Function RunHost(ParamArray args As String()) As String
        Dim start As New ProcessStartInfo("mono", "AddinHost.exe " & String.Join(" ", args.Select(Function(a) """" & a & """"))) With {
            .UseShellExecute = False, .RedirectStandardOutput = True, .WorkingDirectory = _hostDir}
        start.EnvironmentVariables("MONO_IOMAP") = "all"
        Using host = Process.Start(start)
            Dim output = host.StandardOutput.ReadToEndAsync()
            If Not host.WaitForExit(120000) Then
                host.Kill()
                Throw New TimeoutException("The host example did not end: " & output.Result)
            End If
            Return output.Result
        End Using
    End Function

    ' ---- the jobs ----

    ' Save in GartaNia: before the add-in saves a mail it must reach the server and know the user. At
    ' start it asks the server (available), finds the Windows account is no GartaNia user and puts itself
    ' in its load error: Outlook shows its "No connection" button with that error.
    <Fact>
    Public Sub SavingAMailNeedsTheServerAndAGartaNiaUser()
        Dim output = RunHost()
        Assert.Contains("Add-in load error: @general_usernotfound", output)
        Dim explorer = output.Substring(output.IndexOf("selected in the explorer"))
        Assert.Contains("[x] No connection", explorer)
        Assert.Contains("E-mail ""RE: Offer for case 2024-117"" sent", output)
    End Sub

    ' The signing button: Word's ribbon asks it for Visible (PropertyChanging); with no GartaNia
    ' document being edited by a logged user it stays hidden, and the ribbon does not click it.
    <Fact>
    Public Sub SigningButtonStaysHiddenWithoutASignableDocument()
        Dim output = RunHost("--word", SigningButtonId)
        Assert.Contains("host type WordApp", output)
        Assert.Contains("Click """ & SigningButtonId & """: the button is hidden or disabled", output)
        Assert.DoesNotContain("SigningADXWordTaskPane: shown", output)
    End Sub

    ' A task pane: the phrase library pane opens from its ribbon button once a user is logged on; for a
    ' Windows account the server does not know, the button stays hidden and Word shows no pane of the
    ' add-in.
    <Fact>
    Public Sub NoTaskPaneOpensForAUserTheServerDoesNotKnow()
        Dim output = RunHost("--word", PhraseLibraryButtonId)
        Assert.Contains("Add-in load error: @general_usernotfound", output)
        Assert.Contains("Click """ & PhraseLibraryButtonId & """: the button is hidden or disabled", output)
        Assert.DoesNotContain("Task pane", output)
        Assert.Contains("AddinBeginShutdown raised", output)
    End Sub

End Class

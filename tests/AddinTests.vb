Imports System.IO
Imports System.Net

' The Office add-in (014 + 015) as Office drives it: its host example (stubs/AddinExpress/Host) makes the
' AddinModule as the add-in framework does, connects it to the Outlook or Word stand-in (stubs/Office),
' asks its ribbon for the buttons' properties (PropertyChanging), clicks buttons and prints what the
' add-in did. The example runs from a copy of its folder whose client configuration (GartaNia.exe.config,
' read by the add-in beside its library) puts the add-in in its login mode against the application-server
' stand-in (stubs/GartaNiaServer) started on a free port of 127.0.0.1. The stand-in's data is a copy in
' which the user demo has a password (set with the stand-in's --set-password) and has two documents
' checked out to copies in this test's "GartaNia\Checked Out" folder: a phrase template and an ordinary
' document. The host answers the add-in's login form with demo's account and password (--login).
Public Class AddinTests
    Implements IDisposable

    Private Const SigningButtonId As String = "adxRibbonButton_1aa08408f5784847bae5e234686a6b1a"
    Private Const PhraseLibraryButtonId As String = "adxRibbonButton_50e6c9bbaacc4a4ea47a3e4aa74c22d4"
    Private Const Account As String = "demo"
    Private Const Password As String = "Addin-Test-1"

    Private ReadOnly _server As Process
    Private ReadOnly _serverOutput As New Text.StringBuilder()
    Private ReadOnly _data As String
    Private ReadOnly _hostDir As String
    Private ReadOnly _template As String
    Private ReadOnly _document As String

    Public Sub New()
        Dim probe As New Sockets.TcpListener(IPAddress.Loopback, 0)
        probe.Start()
        Dim port = CType(probe.LocalEndpoint, IPEndPoint).Port
        probe.Stop()
        Dim root = Path.GetFullPath(Path.Combine(Path.GetDirectoryName(GetType(AddinTests).Assembly.Location), "..", "..", ".."))
        Dim serverDir = Path.Combine(root, "stubs", "GartaNiaServer")
        Dim serverExe = Path.Combine(serverDir, "bin", "Debug", "GartaNiaServer.exe")
        _hostDir = Path.Combine(Path.GetTempPath(), "addinhost-" & Guid.NewGuid().ToString("N"))
        Dim checkOutDir = Path.Combine(_hostDir, "GartaNia", "Checked Out")
        Directory.CreateDirectory(checkOutDir)
        For Each file In Directory.GetFiles(Path.Combine(root, "stubs", "AddinExpress", "Host", "bin", "Debug"))
            IO.File.Copy(file, Path.Combine(_hostDir, Path.GetFileName(file)))
        Next
        Dim config = Path.Combine(_hostDir, "GartaNia.exe.config")
        IO.File.WriteAllText(config, IO.File.ReadAllText(config).Replace("127.0.0.1:8790", "127.0.0.1:" & port))

        ' The documents demo checked out earlier: their copies, and their records with the copies' paths.
        _template = Path.Combine(checkOutDir, "Offer template.dotx")
        _document = Path.Combine(checkOutDir, "Lease draft.docx")
        IO.File.WriteAllBytes(_template, New Byte() {})
        IO.File.WriteAllBytes(_document, New Byte() {})
        _data = Path.Combine(_hostDir, "data.xml")
        IO.File.Copy(Path.Combine(serverDir, "data.xml"), _data)
        Using setPassword = Process.Start(New ProcessStartInfo("mono", $"""{serverExe}"" --set-password {Account} {Password} ""{_data}""") With {.UseShellExecute = False, .RedirectStandardOutput = True})
            setPassword.StandardOutput.ReadToEnd()
            setPassword.WaitForExit()
        End Using
        Dim store = XDocument.Load(_data)
        store.Root.Element("nodes").Add(
            CheckedOutDocument(1003, "Offer template", 1, 653, "dotx", 2, -1, _template),
            CheckedOutDocument(1004, "Lease draft", 100, 3, "docx", 0, 100, _document))
        store.Save(_data)

        _server = New Process With {.StartInfo = New ProcessStartInfo("mono", $"""{serverExe}"" {port} ""{_data}""") With {
            .UseShellExecute = False, .RedirectStandardInput = True, .RedirectStandardOutput = True}}
        AddHandler _server.OutputDataReceived, Sub(sender, e)
                                                   SyncLock _serverOutput
                                                       _serverOutput.AppendLine(e.Data)
                                                   End SyncLock
                                               End Sub
        _server.Start()
        _server.BeginOutputReadLine()
        For i = 1 To 100
            Try
                Using client As New Sockets.TcpClient("127.0.0.1", port)
                End Using
                Exit For
            Catch ex As Sockets.SocketException
                Threading.Thread.Sleep(100)
            End Try
        Next
    End Sub

    ''' <summary>A document of the tree checked out to demo (user 1), its copy at checkOutPath.</summary>
    Private Shared Function CheckedOutDocument(id As Integer, name As String, parent As Integer, parentType As Integer, extension As String,
                                               documentType As Integer, fileId As Integer, checkOutPath As String) As XElement
        Return New XElement("Document", New XAttribute("id", id), New XAttribute("name", name), New XAttribute("parent", parent),
                            New XAttribute("parentNodeType", parentType), New XAttribute("nodeType", 5), New XAttribute("checkedoutto", 1),
                            New XAttribute("checkOutPath", checkOutPath), New XAttribute("checkOutDate", "2026-12-01 09:00:00Z"),
                            New XAttribute("extension", extension), New XAttribute("documentTypeId", documentType), New XAttribute("FileID", fileId),
                            New XAttribute("fileSize", 0), New XAttribute("majorVersion", 1), New XAttribute("minorVersion", 0))
    End Function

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

    Private ReadOnly Property ServerOutput As String
        Get
            SyncLock _serverOutput
                Return _serverOutput.ToString()
            End SyncLock
        End Get
    End Property

    ' ---- the jobs ----

    ' Save in GartaNia: in its login mode Outlook's add-in logs on only for a document opened from
    ' GartaNia, so the mail's save starts with no logged-on user; it stops at the runtime's
    ' ReleaseComObject, which refuses the Outlook stand-in's objects (the add-in's calls written
    ' fully qualified, which the add-in's own Marshal class does not catch). Nothing reaches the data.
    <Fact>
    Public Sub SavingAMailStopsBeforeTheServerWithoutALoggedOnUser()
        Dim output = RunHost("--login", Account, Password, "Save in GartaNia")
        Assert.DoesNotContain("Dialog LoginForm", output)
        Assert.Contains("Click ""Save in GartaNia"": OnClick raised", output)
        Assert.Contains("Value must be a Com object", output)
        Assert.Empty(XDocument.Load(_data).Root.Element("nodes").Elements("Document").Where(Function(d) CInt(d.Attribute("id")) > 1004))
    End Sub

    ' The signing button: Word opens the phrase template demo checked out; the add-in logs on through
    ' its login form (the stand-in finds demo by account and domain), loads demo's checked-out documents,
    ' finds the template being edited and shows the signing button; its click opens the signing pane.
    <Fact>
    Public Sub SigningButtonShowsForACheckedOutPhraseTemplate()
        Dim output = RunHost("--word", "--open", _template, "--login", Account, Password, SigningButtonId)
        Assert.Contains("Dialog LoginForm", output)
        Assert.Contains("Add-in load error: none", output)
        Assert.Contains("User_LoadByAccount", ServerOutput)
        Assert.Contains("LoadCheckedOutDocuments", ServerOutput)
        Assert.Contains("Click """ & SigningButtonId & """: OnClick raised", output)
        Assert.Contains("Task pane GartaNia.Client.OutlookComAddIn.SigningADXWordTaskPane: shown", output)
    End Sub

    ' The signing button for an ordinary document demo checked out: the add-in knows it (its check-in
    ' menu shows) but signing is only for phrase templates, so the button stays hidden.
    <Fact>
    Public Sub SigningButtonStaysHiddenForACheckedOutOrdinaryDocument()
        Dim output = RunHost("--word", "--open", _document, "--login", Account, Password, SigningButtonId)
        Assert.Contains("Add-in load error: none", output)
        Dim afterClick = output.Substring(output.IndexOf("Click """ & SigningButtonId))
        Assert.Contains("the button is hidden or disabled", afterClick.Substring(0, afterClick.IndexOf(vbLf)))
        Assert.Contains("] Check in published", afterClick)
        Assert.DoesNotContain("SigningADXWordTaskPane: shown", output)
    End Sub

    ' A task pane: once demo is logged on, Word's ribbon shows the phrase library button, whose click
    ' opens the add-in's phrase library pane.
    <Fact>
    Public Sub PhraseLibraryPaneOpensOnceLoggedOn()
        Dim output = RunHost("--word", "--open", _template, "--login", Account, Password, PhraseLibraryButtonId)
        Assert.Contains("Click """ & PhraseLibraryButtonId & """: OnClick raised", output)
        Assert.Contains("Task pane GartaNia.Client.OutlookComAddIn.PhraseLibraryADXWordTaskPane: shown", output)
    End Sub

End Class

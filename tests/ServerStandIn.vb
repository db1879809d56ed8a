Imports System.IO
Imports System.Net

' Starts the application-server stand-in (stubs/GartaNiaServer) for a test class, as its README line does:
' on a free loopback port, with a data file of the test's own, and returns once it listens.
Friend NotInheritable Class ServerStandIn

    Public Shared ReadOnly Property Folder As String =
        Path.GetFullPath(Path.Combine(Path.GetDirectoryName(GetType(ServerStandIn).Assembly.Location), "..", "..", "..", "stubs", "GartaNiaServer"))

    Public Shared ReadOnly Property Exe As String = Path.Combine(Folder, "bin", "Debug", "GartaNiaServer.exe")

    Public Shared Function FreePort() As Integer
        Dim probe As New Sockets.TcpListener(IPAddress.Loopback, 0)
        probe.Start()
        Dim port = CType(probe.LocalEndpoint, IPEndPoint).Port
        probe.Stop()
        Return port
    End Function

    ''' <summary>A fresh copy of the stand-in's data.xml in the temp folder.</summary>
    Public Shared Function CopyData() As String
        Dim data = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".xml")
        File.Copy(Path.Combine(Folder, "data.xml"), data)
        Return data
    End Function

    ''' <summary>
    ''' Starts the stand-in on port with data; each line it prints goes to output (when given). ioMap lets
    ''' it read files by the Windows paths a client names (MONO_IOMAP=all). licenceXml, the licence's XML
    ''' form (ExplorerTry.LicenceXml), is handed to it in a file of the test's own: it then serves what the
    ''' licence's modules allow.
    ''' </summary>
    Public Shared Function Start(port As Integer, data As String, Optional output As Action(Of String) = Nothing, Optional ioMap As Boolean = False, Optional licenceXml As String = Nothing) As Process
        Dim licence = If(licenceXml Is Nothing, "", $" ""{data}.licence""")
        If licenceXml IsNot Nothing Then File.WriteAllText(data & ".licence", licenceXml)
        Dim server As New Process With {.StartInfo = New ProcessStartInfo("mono", $"""{Exe}"" {port} ""{data}""{licence}") With {
            .UseShellExecute = False, .RedirectStandardInput = True, .RedirectStandardOutput = True}}
        If ioMap Then server.StartInfo.EnvironmentVariables("MONO_IOMAP") = "all"
        AddHandler server.OutputDataReceived, Sub(s, e) If output IsNot Nothing Then output(e.Data)
        server.Start()
        server.BeginOutputReadLine()
        For i = 1 To 100
            Try
                Using client As New Sockets.TcpClient("127.0.0.1", port)
                End Using
                Exit For
            Catch ex As Sockets.SocketException
                Threading.Thread.Sleep(100)
            End Try
        Next
        Return server
    End Function

    ''' <summary>Appends a line to a log in the temp folder (one log a test class).</summary>
    Public Shared Function LogTo(name As String) As Action(Of String)
        Return Sub(line)
                   SyncLock GetType(ServerStandIn)
                       File.AppendAllText(Path.Combine(Path.GetTempPath(), name), line & vbLf)
                   End SyncLock
               End Sub
    End Function
End Class

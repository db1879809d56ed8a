Imports System.IO
Imports System.Net
Imports System.Text
Imports System.Threading

''' <summary>
''' A one-shot HTTP server on 127.0.0.1 for the tests: it answers a given number of requests with
''' what the handler makes of each (request line, headers, body) and then stops.
''' </summary>
Public Class Loopback

    Public Class Request
        Public Property Line As String
        Public Property Headers As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        Public Property Body As String
    End Class

    Public Class Reply
        Public Property Headers As New Dictionary(Of String, String)
        Public Property Body As Byte()
    End Class

    ''' <summary>Serves count requests and returns the base address "http://127.0.0.1:port".</summary>
    Public Shared Function Serve(count As Integer, handler As Func(Of Request, Reply)) As String
        Dim listener As New Sockets.TcpListener(IPAddress.Loopback, 0)
        listener.Start()
        Dim worker As New Thread(Sub()
                                     For i = 1 To count
                                         Using client = listener.AcceptTcpClient(), stream = client.GetStream()
                                             Dim reader As New StreamReader(stream, Encoding.GetEncoding("iso-8859-1"))
                                             Dim request As New Request With {.Line = reader.ReadLine()}
                                             Dim line = reader.ReadLine()
                                             Do While line <> ""
                                                 Dim colon = line.IndexOf(":"c)
                                                 request.Headers(line.Substring(0, colon)) = line.Substring(colon + 1).Trim()
                                                 line = reader.ReadLine()
                                             Loop
                                             Dim length = If(request.Headers.ContainsKey("Content-Length"), CInt(request.Headers("Content-Length")), 0)
                                             Dim chars(Math.Max(length, 1) - 1) As Char
                                             reader.ReadBlock(chars, 0, length)
                                             request.Body = New String(chars, 0, length)
                                             Dim reply = handler(request)
                                             Dim head As New StringBuilder("HTTP/1.1 200 OK" & vbCrLf)
                                             For Each h In reply.Headers
                                                 head.Append(h.Key & ": " & h.Value & vbCrLf)
                                             Next
                                             head.Append("Content-Length: " & reply.Body.Length & vbCrLf & "Connection: close" & vbCrLf & vbCrLf)
                                             Dim headBytes = Encoding.ASCII.GetBytes(head.ToString())
                                             stream.Write(headBytes, 0, headBytes.Length)
                                             stream.Write(reply.Body, 0, reply.Body.Length)
                                         End Using
                                     Next
                                     listener.Stop()
                                 End Sub)
        worker.IsBackground = True
        worker.Start()
        Return "http://127.0.0.1:" & CType(listener.LocalEndpoint, IPEndPoint).Port
    End Function

End Class

' Stands in for the CVR register's search service, which cannot be had here. It listens on
' 127.0.0.1 and answers the two search paths that 006 GartaniaCVRApi posts to
' (/cvr-permanent/virksomhed/_search and /cvr-permanent/produktionsenhed/_search) from the
' records in a small data file, evaluating the query each request sends (RegisterIndex.vb).
' Requests must carry Basic authentication with the user name and password given at start.
'
'   mono CVRRegister.exe [port] [user] [password] [register.json]
'
' Point the CVR_REST_API_URL setting at http://127.0.0.1:<port> and CVR_User_Name and
' CVR_Password at the user and password. Stop it with Enter or by ending its process.
Imports System.IO
Imports System.Net
Imports System.Text
Imports Newtonsoft.Json.Linq

Module Program

    Function Main(ByVal args As String()) As Integer
        Dim port As Integer = If(args.Length > 0, CInt(args(0)), 8765)
        Dim user As String = If(args.Length > 1, args(1), "cvr")
        Dim password As String = If(args.Length > 2, args(2), "cvr")
        Dim dataFile As String = If(args.Length > 3, args(3), Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "register.json"))

        Dim index As RegisterIndex = RegisterIndex.Load(dataFile)
        Dim listener As New HttpListener()
        listener.Prefixes.Add(String.Format("http://127.0.0.1:{0}/", port))
        listener.Start()
        Console.WriteLine("CVR register stand-in on http://127.0.0.1:{0}/ ({1} records from {2})", port, index.Count, dataFile)

        Dim worker As New Threading.Thread(Sub() Serve(listener, index, user, password))
        worker.IsBackground = True
        worker.Start()
        If Console.IsInputRedirected Then
            worker.Join()
        Else
            Console.ReadLine()
        End If
        listener.Stop()
        Return 0
    End Function

    Private Sub Serve(listener As HttpListener, index As RegisterIndex, user As String, password As String)
        Do While listener.IsListening
            Dim context As HttpListenerContext
            Try
                context = listener.GetContext()
            Catch ex As HttpListenerException
                Exit Do
            End Try
            Try
                Answer(context, index, user, password)
            Catch ex As Exception
                Reply(context, 500, New JObject(New JProperty("error", ex.Message)).ToString())
            End Try
        Loop
    End Sub

    Private Sub Answer(context As HttpListenerContext, index As RegisterIndex, user As String, password As String)
        Dim request As HttpListenerRequest = context.Request
        Dim expected As String = "Basic " & Convert.ToBase64String(Encoding.UTF8.GetBytes(user & ":" & password))
        If request.Headers("Authorization") <> expected Then
            context.Response.AddHeader("WWW-Authenticate", "Basic realm=""cvr""")
            Reply(context, 401, New JObject(New JProperty("error", "Unauthorized")).ToString())
            Return
        End If

        ' The path names the index and ends in _search, e.g. /cvr-permanent/virksomhed/_search.
        Dim segments As String() = request.Url.AbsolutePath.Trim("/"c).Split("/"c)
        If segments.Length < 2 OrElse segments(segments.Length - 1) <> "_search" Then
            Reply(context, 404, New JObject(New JProperty("error", "no such path: " & request.Url.AbsolutePath)).ToString())
            Return
        End If
        Dim indexName As String = segments(segments.Length - 2)

        Dim body As String
        Using reader As New StreamReader(request.InputStream, Encoding.UTF8)
            body = reader.ReadToEnd()
        End Using
        Dim search As JObject = If(String.IsNullOrEmpty(body), New JObject(), JObject.Parse(body))
        Console.WriteLine("{0} {1}: {2}", request.HttpMethod, request.Url.AbsolutePath, search.ToString(Newtonsoft.Json.Formatting.None))
        Reply(context, 200, index.Search(indexName, search).ToString(Newtonsoft.Json.Formatting.None))
    End Sub

    Private Sub Reply(context As HttpListenerContext, status As Integer, json As String)
        Dim bytes As Byte() = Encoding.UTF8.GetBytes(json)
        context.Response.StatusCode = status
        context.Response.ContentType = "application/json; charset=utf-8"
        context.Response.ContentLength64 = bytes.Length
        context.Response.OutputStream.Write(bytes, 0, bytes.Length)
        context.Response.OutputStream.Close()
    End Sub

End Module

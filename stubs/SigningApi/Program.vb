' Stands in for the electronic signing service's REST API, which cannot be had here. It listens
' on 127.0.0.1 and keeps accounts, envelopes, envelope documents (with their uploaded content),
' tabs, signers and envelope activity in memory (SigningStore.vb), answering the requests that
' 044 SigningServer makes from what they carry. An account is created with the access account
' and access key given at start; every later request for that account must send the account's
' own API key in the "apikey" header.
'
'   mono SigningApi.exe [port] [accessAccount] [accessKey] [settings.json]
'
' The signing API base URL (the ElectronicSigning_Signing_API setting, or the first argument of
' Account.CreateAccount) is then http://127.0.0.1:<port>/ . Stop it with Enter or by ending its
' process.
Imports System.IO
Imports System.Net
Imports System.Text
Imports Newtonsoft.Json.Linq

Module Program

    Function Main(ByVal args As String()) As Integer
        Dim port As Integer = If(args.Length > 0, CInt(args(0)), 8766)
        Dim accessAccount As String = If(args.Length > 1, args(1), "gartania")
        Dim accessKey As String = If(args.Length > 2, args(2), "access-key")
        Dim settingsFile As String = If(args.Length > 3, args(3), Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "settings.json"))

        Dim baseUrl As String = String.Format("http://127.0.0.1:{0}/", port)
        Dim settings As JObject = JObject.Parse(File.ReadAllText(settingsFile).Replace("{port}", port.ToString()))
        Dim store As New SigningStore(baseUrl, accessAccount, accessKey, settings)

        Dim listener As New HttpListener()
        listener.Prefixes.Add(baseUrl)
        listener.Start()
        Console.WriteLine("Signing API stand-in on {0} (access account {1})", baseUrl, accessAccount)

        Dim worker As New Threading.Thread(Sub() Serve(listener, store))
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

    Private Sub Serve(listener As HttpListener, store As SigningStore)
        Do While listener.IsListening
            Dim context As HttpListenerContext
            Try
                context = listener.GetContext()
            Catch ex As HttpListenerException
                Exit Do
            End Try
            Dim body As String
            Using reader As New StreamReader(context.Request.InputStream, Encoding.UTF8)
                body = reader.ReadToEnd()
            End Using
            Dim reply As SigningStore.Reply
            Try
                reply = store.Handle(context.Request.HttpMethod, context.Request.Url.AbsolutePath, context.Request.QueryString, context.Request.Headers("apikey"), body)
            Catch ex As Newtonsoft.Json.JsonException
                reply = SigningStore.Failure(400, SigningEnums.ErrorCodeType.UnknownException, "The request body is not valid JSON: " & ex.Message)
            Catch ex As Exception
                reply = SigningStore.Failure(500, SigningEnums.ErrorCodeType.UnknownException, ex.Message)
            End Try
            Console.WriteLine("{0} {1} -> {2}", context.Request.HttpMethod, context.Request.Url.PathAndQuery, reply.Status)
            Try
                context.Response.StatusCode = reply.Status
                context.Response.ContentType = reply.ContentType
                context.Response.ContentLength64 = reply.Body.Length
                context.Response.OutputStream.Write(reply.Body, 0, reply.Body.Length)
                context.Response.OutputStream.Close()
            Catch ex As Exception
                ' The client went away, or the listener answered the request itself.
            End Try
        Loop
    End Sub

End Module

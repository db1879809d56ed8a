' Stands in for the GartaNia application server (the web server behind 009's
' GartaNiaServiceClient) and its SQL Server database, which cannot be had here. It listens on
' http://127.0.0.1:<port>/ and answers the web methods the client posts JSON to:
' IsAvailable, Execute, ExecuteBatch, ExecuteWithAuthentication, ExecuteBatchWithAuthentication;
' and ClientLocation, where the client's update check looks for a newer client.
' Each job's answer is built by JobHandler from the request XML and from the data file
' (DataStore), which is written back when a job saves something.
'
'   mono GartaNiaServer.exe [port] [data.xml] [licence.xml]
'   mono GartaNiaServer.exe --set-password <account> <password> [data.xml]
'
' The port defaults to the Port setting of GartaNiaServer.exe.config (8790), the data file to
' data.xml beside the program. Stop it with Enter or by ending its process.
' licence.xml, which only a test's or a try's own start hands on, holds the licence's XML form: the
' stand-in makes the licence object from it by the License class's own constructor and serves what
' its modules allow (the daily mail); without it nothing licensed is served.
Imports System.Configuration
Imports System.IO
Imports System.Net
Imports System.Text
Imports Newtonsoft.Json.Linq

Module Program

    Function Main(ByVal args As String()) As Integer
        If args.Length >= 3 AndAlso args(0) = "--set-password" Then
            Dim store As DataStore = DataStore.Load(DataFileName(If(args.Length > 3, args(3), Nothing)))
            If Not store.SetPassword(args(1), args(2)) Then
                Console.WriteLine("No user with account '{0}' in {1}.", args(1), store.FileName)
                Return 1
            End If
            Console.WriteLine("Password of '{0}' set in {1}.", args(1), store.FileName)
            Return 0
        End If

        Dim port As Integer = If(args.Length > 0, CInt(args(0)), CInt(If(ConfigurationManager.AppSettings("Port"), "8790")))
        Dim data As DataStore = DataStore.Load(DataFileName(If(args.Length > 1, args(1), Nothing)))
        Dim licence As GartaNia.Fundamentals.Model.License.License = If(args.Length > 2, MakeLicence(File.ReadAllText(args(2))), Nothing)
        Dim handler As New JobHandler(data, licence)

        Dim listener As New HttpListener()
        listener.Prefixes.Add(String.Format("http://127.0.0.1:{0}/", port))
        listener.Start()
        Console.WriteLine("GartaNia server stand-in on http://127.0.0.1:{0}/ (data: {1}; licence: {2})", port, data.FileName, If(licence Is Nothing, "none", args(2)))

        Dim worker As New Threading.Thread(Sub() Serve(listener, handler))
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

    ''' <summary>
    ''' The licence object of the licence's XML form, made by the License class's own (private)
    ''' constructor, as the server's licence check makes it.
    ''' </summary>
    Private Function MakeLicence(ByVal xml As String) As GartaNia.Fundamentals.Model.License.License
        Dim make As Reflection.ConstructorInfo = GetType(GartaNia.Fundamentals.Model.License.License).GetConstructors(Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).First(Function(c) c.GetParameters().Length = 3)
        Return CType(make.Invoke(New Object() {xml, Nothing, Nothing}), GartaNia.Fundamentals.Model.License.License)
    End Function

    ''' <summary>
    ''' A file named on the command line is taken from the current folder; the DataFile setting
    ''' from the program's folder (where the build copies data.xml).
    ''' </summary>
    Private Function DataFileName(ByVal given As String) As String
        If Not String.IsNullOrEmpty(given) Then Return Path.GetFullPath(given)
        Return Path.Combine(AppDomain.CurrentDomain.BaseDirectory, If(ConfigurationManager.AppSettings("DataFile"), "data.xml"))
    End Function

    ''' <summary>
    ''' One request at a time, so the data file is never read and written by two jobs at once.
    ''' </summary>
    Private Sub Serve(ByVal listener As HttpListener, ByVal handler As JobHandler)
        While listener.IsListening
            Dim context As HttpListenerContext
            Try
                context = listener.GetContext()
            Catch ex As HttpListenerException
                Exit While
            End Try
            ' Each answer closes its connection: Mono's listener drops a connection left idle for 15 seconds, and
            ' a request the client sends on it just then is lost (the client keeps idle connections far longer).
            context.Response.KeepAlive = False
            Try
                Respond(context, handler)
            Catch ex As Exception
                Console.WriteLine("ERROR {0}: {1}", context.Request.Url.AbsolutePath, ex.Message)
                Try
                    WriteJson(context.Response, 500, New JObject(New JProperty("Message", ex.Message)))
                Catch
                End Try
            End Try
        End While
    End Sub

    ''' <summary>
    ''' The method is the last path segment (base url/MethodName). The body is the JSON the
    ''' client's ServiceClient posts: {"header": json-text, "job": number, "request": xml} or, for
    ''' a batch, {"header": ..., "jobs": "n;m;", "request": "&lt;root&gt;..."}. The reply is
    ''' {"d": answer}.
    ''' </summary>
    Private Sub Respond(ByVal context As HttpListenerContext, ByVal handler As JobHandler)
        Dim method As String = context.Request.Url.AbsolutePath.TrimEnd("/"c)
        method = method.Substring(method.LastIndexOf("/"c) + 1)
        If context.Request.HttpMethod <> "POST" Then
            WriteJson(context.Response, 405, New JObject(New JProperty("Message", "POST only")))
            Return
        End If

        Dim bodyText As String
        Using reader As New StreamReader(context.Request.InputStream, Encoding.UTF8)
            bodyText = reader.ReadToEnd()
        End Using
        Dim soapAction As String = context.Request.Headers("SOAPAction")
        If Not String.IsNullOrEmpty(soapAction) Then
            WriteSoap(context.Response, soapAction.Trim(ControlChars.Quote), handler)
            Return
        End If
        Dim body As JObject = If(String.IsNullOrWhiteSpace(bodyText), New JObject(), JObject.Parse(bodyText))

        If context.Request.Url.AbsolutePath.Contains("/LicenseService/") Then
            ' The maker's licence service (JobHandler.LicenseService.vb).
            Dim licenceAnswer As JToken = handler.RunLicenseService(method)
            Console.WriteLine("LicenseService {0} -> {1}", method, If(licenceAnswer Is Nothing, "not served", licenceAnswer.ToString(Newtonsoft.Json.Formatting.None)))
            If licenceAnswer Is Nothing Then
                WriteJson(context.Response, 404, New JObject(New JProperty("Message", "No licence service method " & method)))
            Else
                WriteJson(context.Response, 200, New JObject(New JProperty("d", licenceAnswer)))
            End If
            Return
        End If

        Select Case method
            Case "IsAvailable"
                Console.WriteLine("IsAvailable -> {0}", handler.Availability)
                WriteJson(context.Response, 200, New JObject(New JProperty("d", handler.Availability)))

            Case "Execute", "ExecuteWithAuthentication", "ExecuteBatch", "ExecuteBatchWithAuthentication"
                Dim caller As CallContext = CallContext.FromHeader(CStr(body("header")), method.EndsWith("WithAuthentication"))
                Dim request As String = If(CStr(body("request")), String.Empty)
                Dim answer As String
                If method.StartsWith("ExecuteBatch") Then
                    answer = handler.RunBatch(If(CStr(body("jobs")), String.Empty), request, caller)
                Else
                    answer = handler.Run(CInt(body("job")), request, caller)
                End If
                WriteJson(context.Response, 200, New JObject(New JProperty("d", answer)))

            Case "ClientLocation"
                ' The client's update check at each start: the folder it looks for a newer client in.
                Dim location As String = handler.ClientLocation
                Console.WriteLine("ClientLocation -> {0}", If(location = "", "(none)", location))
                WriteJson(context.Response, 200, New JObject(New JProperty("d", location)))

            Case Else
                Console.WriteLine("UNKNOWN METHOD {0}", method)
                WriteJson(context.Response, 404, New JObject(New JProperty("Message", "No web service found at " & method)))
        End Select
    End Sub

    ''' <summary>
    ''' A call of the SOAP web service (010's proxy), its operation the last part of the action: the
    ''' operation's result in the document/literal answer the proxy reads; an operation not served is a
    ''' SOAP fault.
    ''' </summary>
    Private Sub WriteSoap(ByVal response As HttpListenerResponse, ByVal action As String, ByVal handler As JobHandler)
        Dim ns As XNamespace = action.Substring(0, action.LastIndexOf("/"c))
        Dim operation As String = action.Substring(action.LastIndexOf("/"c) + 1)
        Dim soap As XNamespace = "http://schemas.xmlsoap.org/soap/envelope/"
        Dim result As String = handler.RunSoapOperation(operation)
        Console.WriteLine("SOAP {0} -> {1}", operation, If(result Is Nothing, "not served", "answered"))
        Dim content As XElement = If(result Is Nothing,
            New XElement(soap + "Fault", New XElement("faultcode", "soap:Client"), New XElement("faultstring", "No operation " & operation)),
            New XElement(ns + (operation & "Response"), New XElement(ns + (operation & "Result"), result)))
        Dim bytes As Byte() = Encoding.UTF8.GetBytes(New XElement(soap + "Envelope", New XAttribute(XNamespace.Xmlns + "soap", soap.NamespaceName), New XElement(soap + "Body", content)).ToString(SaveOptions.DisableFormatting))
        response.StatusCode = If(result Is Nothing, 500, 200)
        response.ContentType = "text/xml; charset=utf-8"
        response.ContentLength64 = bytes.Length
        response.OutputStream.Write(bytes, 0, bytes.Length)
        response.OutputStream.Close()
    End Sub

    Private Sub WriteJson(ByVal response As HttpListenerResponse, ByVal status As Integer, ByVal value As JObject)
        Dim bytes As Byte() = Encoding.UTF8.GetBytes(value.ToString(Newtonsoft.Json.Formatting.None))
        response.StatusCode = status
        response.ContentType = "application/json; charset=utf-8"
        response.ContentLength64 = bytes.Length
        response.OutputStream.Write(bytes, 0, bytes.Length)
        response.OutputStream.Close()
    End Sub

End Module

''' <summary>
''' Who calls: the client's session (InstanceGUID of the header) and, on the
''' WithAuthentication methods, the user name and password of the signed-in user.
''' </summary>
Public Class CallContext
    Public Property InstanceGuid As String = String.Empty
    Public Property UserName As String = String.Empty
    Public Property Password As String = String.Empty
    Public Property WithAuthentication As Boolean

    Public Shared Function FromHeader(ByVal headerJson As String, ByVal withAuthentication As Boolean) As CallContext
        Dim result As New CallContext With {.WithAuthentication = withAuthentication}
        If String.IsNullOrWhiteSpace(headerJson) Then Return result
        Dim header As JObject = JObject.Parse(headerJson)
        result.InstanceGuid = If(CStr(header("InstanceGUID")), String.Empty)
        result.UserName = If(CStr(header("Username")), String.Empty)
        result.Password = If(CStr(header("Password")), String.Empty)
        Return result
    End Function
End Class

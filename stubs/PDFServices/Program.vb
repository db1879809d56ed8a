' Stands in for the PDF Services web service that 001's client (AdobePDFServicesSDK) calls, which
' cannot be reached from here. It listens on 127.0.0.1 and answers the calls that the client's HTTP
' code makes for the PDF properties operation (PDFPropertiesOperation):
'
'   POST /assets                                 a new asset: its id and the address to upload to
'   PUT  /storage/<asset id>                     the asset's content (the uploaded file)
'   POST /operation/pdfproperties                a job on an asset; Location: its status address
'   GET  /operation/pdfproperties/<job>/status   the job's status and the properties read (metadata)
'
' The properties are read from the uploaded PDF with PdfPig: PDF version, page count, encryption,
' the document information and, when the job asks for page level properties, each page's size and
' rotation. Calls other than the upload must carry "Authorization: Bearer <token>" with the token
' given at start. Assets and jobs are kept in memory.
'
'   mono PDFServices.exe [port] [token]
'
' The execution context's service address is then http://127.0.0.1:<port>. Stop it with Enter or by
' ending its process.
Module Program

    Private ReadOnly Assets As New Concurrent.ConcurrentDictionary(Of String, Byte())
    Private ReadOnly Jobs As New Concurrent.ConcurrentDictionary(Of String, JObject)

    Function Main(ByVal args As String()) As Integer
        Dim port As Integer = If(args.Length > 0, CInt(args(0)), 8768)
        Dim token As String = If(args.Length > 1, args(1), "pdf-token")
        Dim baseUrl As String = String.Format("http://127.0.0.1:{0}/", port)
        Dim listener As New HttpListener()
        listener.Prefixes.Add(baseUrl)
        listener.Start()
        Console.WriteLine("PDF Services stand-in on {0}", baseUrl)

        Dim worker As New Threading.Thread(Sub() Serve(listener, baseUrl, token))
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

    Private Sub Serve(listener As HttpListener, baseUrl As String, token As String)
        While listener.IsListening
            Dim context = listener.GetContext()
            Dim request = context.Request, response = context.Response
            Dim path = request.Url.AbsolutePath.TrimEnd("/"c)
            Dim body As Byte()
            Using buffer As New MemoryStream()
                request.InputStream.CopyTo(buffer)
                body = buffer.ToArray()
            End Using
            Dim status = 200
            Dim answer As String = ""
            Try
                If request.HttpMethod = "PUT" AndAlso path.StartsWith("/storage/") Then
                    Dim id = path.Substring("/storage/".Length)
                    If Assets.ContainsKey(id) Then
                        Assets(id) = body
                    Else
                        status = 404
                        answer = "<Error><Code>NoSuchUpload</Code><Message>No asset " & id & "</Message></Error>"
                    End If
                ElseIf request.Headers("Authorization") <> "Bearer " & token Then
                    status = 401
                    answer = ErrorBody("UNAUTHORIZED", "The access token is missing or not valid", status)
                ElseIf request.HttpMethod = "POST" AndAlso path = "/assets" Then
                    Dim id = Guid.NewGuid().ToString("N")
                    Assets(id) = New Byte() {}
                    answer = New JObject(New JProperty("assetID", id), New JProperty("uploadUri", baseUrl & "storage/" & id)).ToString()
                ElseIf request.HttpMethod = "POST" AndAlso path = "/operation/pdfproperties" Then
                    Dim job = JObject.Parse(Text.Encoding.UTF8.GetString(body))
                    Dim content As Byte() = Nothing
                    If Not Assets.TryGetValue(CStr(job("assetID")), content) Then
                        status = 404
                        answer = ErrorBody("INVALID_ASSET_ID", "No asset " & CStr(job("assetID")), status)
                    Else
                        Dim id = Guid.NewGuid().ToString("N")
                        Jobs(id) = ReadProperties(content, job.Value(Of Boolean)("pageLevel"))
                        status = 201
                        response.AddHeader("Location", baseUrl & "operation/pdfproperties/" & id & "/status")
                    End If
                ElseIf request.HttpMethod = "GET" AndAlso path.StartsWith("/operation/pdfproperties/") AndAlso path.EndsWith("/status") Then
                    Dim id = path.Split("/"c)(3)
                    Dim result As JObject = Nothing
                    If Jobs.TryGetValue(id, result) Then
                        answer = result.ToString()
                    Else
                        status = 404
                        answer = ErrorBody("NOT_FOUND", "No job " & id, status)
                    End If
                Else
                    status = 404
                    answer = ErrorBody("NOT_FOUND", "No such call: " & request.HttpMethod & " " & path, status)
                End If
            Catch ex As Exception
                status = 400
                answer = ErrorBody("BAD_REQUEST", ex.Message, status)
            End Try
            Console.WriteLine("{0} {1} -> {2}", request.HttpMethod, path, status)
            Dim bytes = Text.Encoding.UTF8.GetBytes(answer)
            response.StatusCode = status
            response.ContentType = If(answer.StartsWith("<"), "application/xml", "application/json")
            response.ContentLength64 = bytes.Length
            response.OutputStream.Write(bytes, 0, bytes.Length)
            response.Close()
        End While
    End Sub

    ''' <summary>The job's status: done with the PDF's properties, or failed when it is no PDF.</summary>
    Private Function ReadProperties(content As Byte(), pageLevel As Boolean) As JObject
        Try
            Using pdf = UglyToad.PdfPig.PdfDocument.Open(content)
                Dim info = pdf.Information
                Dim document As New JObject(
                    New JProperty("pdf_version", pdf.Version.ToString(Globalization.CultureInfo.InvariantCulture)),
                    New JProperty("page_count", pdf.NumberOfPages),
                    New JProperty("is_encrypted", pdf.IsEncrypted),
                    New JProperty("file_size", content.Length),
                    New JProperty("info_dict", New JObject(
                        From entry In {("Title", info.Title), ("Author", info.Author), ("Subject", info.Subject),
                                       ("Keywords", info.Keywords), ("Creator", info.Creator), ("Producer", info.Producer)}
                        Where Not String.IsNullOrEmpty(entry.Item2)
                        Select New JProperty(entry.Item1, entry.Item2))))
                Dim metadata As New JObject(New JProperty("document", document))
                If pageLevel Then
                    metadata("pages") = New JArray(pdf.GetPages().Select(Function(page) New JObject(
                        New JProperty("page_number", page.Number),
                        New JProperty("width", page.Width),
                        New JProperty("height", page.Height),
                        New JProperty("rotation", page.Rotation.Value))))
                End If
                Return New JObject(New JProperty("status", "done"), New JProperty("metadata", metadata))
            End Using
        Catch ex As Exception
            Return New JObject(New JProperty("status", "failed"), New JProperty("error", JObject.Parse(ErrorBody("BAD_PDF", "The input is not a PDF that can be read: " & ex.Message, 400))("error")))
        End Try
    End Function

    Private Function ErrorBody(code As String, message As String, status As Integer) As String
        Return New JObject(New JProperty("error", New JObject(New JProperty("code", code), New JProperty("message", message), New JProperty("status", status)))).ToString()
    End Function

End Module

' Builds URLs for the signing REST API and sends HTTP requests to it, turning failures into
' SigningApiException with an error code. The base URL is the API address from application
' settings, followed by the installation id and a slash. The ExecuteApiRequest_* helpers append
' entity, id and suffix segments, and all of them funnel into ExecuteApiRequest with the
' installation API key as the apikey header. Installation id and API key are loaded lazily from
' settings into shared properties and reused, so setting those properties first takes precedence
' over the settings. A shared counter is bumped each time the API address is read from settings.
Imports SigningEnums
Imports System.Net
Imports System.IO
Imports System.Text
Imports Newtonsoft.Json
Imports System.Web
Imports SigningModel
Imports GartaNia.Fundamentals.Model.Signing
Imports System.Reflection

Public Class CommonMethods
    ''' <summary>
    ''' Get is bracketed because it is a Visual Basic keyword; ExecuteApiRequest leaves the request
    ''' method at its default for Get.
    ''' </summary>
    Friend Enum RequestMethod
        [Get]
        Post
        Delete
        Put
        Patch
    End Enum

    ''' <summary>
    ''' Zero means not yet loaded; GetInstallationIdFromSettings fills it on first use and keeps it
    ''' until it is set again.
    ''' </summary>
    Private Shared _InstallationId As Integer
    Shared Property InstallationId() As Integer
        Get
            Return _InstallationId
        End Get
        Set(value As Integer)
            _InstallationId = value
        End Set
    End Property

    ''' <summary>
    ''' Empty means not yet loaded; the field is Friend as well as exposed through the property, so
    ''' code in the assembly can write it directly.
    ''' </summary>
    Friend Shared _InstallationApiKey As String = String.Empty
    Shared Property InstallationApiKey() As String
        Get
            Return _InstallationApiKey
        End Get
        Set(value As String)
            _InstallationApiKey = value
        End Set
    End Property

    ''' <summary>
    ''' Returns a fresh settings object on each access, with MaxDepth set to Integer.MaxValue.
    ''' </summary>
    Private Shared ReadOnly Property SerializerSettings As JsonSerializerSettings
        Get
            Return New JsonSerializerSettings With {.MaxDepth = Integer.MaxValue}
        End Get
    End Property

    ''' <summary>
    ''' Result is API address + installation id + "/": "&lt;api&gt;" with id 1234 gives
    ''' "&lt;api&gt;1234/". With isIncludeAccount False only the API address is returned. No
    ''' separator is inserted after the address, so the setting must end with one.
    ''' </summary>
    Private Shared Function GetBaseUrl(Optional isIncludeAccount As Boolean = True) As String
        Return GetSigningApiUrlFromSettings() & If(isIncludeAccount, GetInstallationIdFromSettings() & "/", "")
    End Function

    Private Shared _TotalCountAPICalls As Long = 0
    ''' <summary>
    ''' Read with Interlocked.Read so the 64-bit value is never seen half-updated on 32-bit
    ''' processes.
    ''' </summary>
    Public Shared ReadOnly Property TotalCountAPICalls As Long
        Get
            SyncLock SerializerSettings
                Dim count As Long = Threading.Interlocked.Read(_TotalCountAPICalls)
                Return count
            End SyncLock
        End Get
    End Property

    ''' <summary>
    ''' Reads the admin value of the signing API setting; a missing setting or any failure yields an
    ''' empty string. That makes request URLs relative, so WebRequest.Create fails and
    ''' ExecuteApiRequest reports APIErrorWebException.
    ''' </summary>
    Public Shared Function GetSigningApiUrlFromSettings() As String
        Dim result As String = String.Empty
        Try
            Dim setting As GartaNia.Fundamentals.Model.Setting.Setting = GartaNia.Fundamentals.Model.Settings.AllSettings(GartaNia.Fundamentals.Model.Setting.SettingEnum.ElectronicSigning_Signing_API)
            If setting IsNot Nothing AndAlso setting.Value IsNot Nothing Then
                result = CType(setting.Value, GartaNia.Fundamentals.Model.Setting.StringValue).Value(GartaNia.Fundamentals.Model.Setting.TypeSetting.AdminSetting)
            End If
        Catch
            result = String.Empty
        End Try
        Try
            ' The increment is atomic. The counter therefore counts address lookups: once per URL
            ' built through GetBaseUrl or the ping helpers, and once per Debug_GetBaseURL call.
            Threading.Interlocked.Increment(_TotalCountAPICalls)
        Catch ex As Exception
        End Try
        Return result
    End Function

    Private Shared Function GetInstallationIdFromSettings() As String
        Try
            ' Settings are read only while the id is 0. A failure resets it to 0, so the next call
            ' retries, and "0" is returned meanwhile.
            If InstallationId = 0 Then
                Dim setting As GartaNia.Fundamentals.Model.Setting.Setting = GartaNia.Fundamentals.Model.Settings.AllSettings(GartaNia.Fundamentals.Model.Setting.SettingEnum.SigningInstallationId)
                If setting IsNot Nothing AndAlso setting.Value IsNot Nothing Then
                    InstallationId = CType(setting.Value, GartaNia.Fundamentals.Model.Setting.IntegerValue).Value(GartaNia.Fundamentals.Model.Setting.TypeSetting.AdminSetting)
                End If
            End If
        Catch
            InstallationId = 0
        End Try
        Return CStr(InstallationId)
    End Function

    Private Shared Function GetInstallationApiKeyFromSettings() As String
        ' Same lazy pattern as the installation id: read once, cached, and retried while empty. An
        ' empty key makes ExecuteApiRequest send no apikey header.
        If String.IsNullOrEmpty(InstallationApiKey) Then
            Try
                Dim setting As GartaNia.Fundamentals.Model.Setting.Setting = GartaNia.Fundamentals.Model.Settings.AllSettings(GartaNia.Fundamentals.Model.Setting.SettingEnum.SigningAPIKey)
                If setting IsNot Nothing AndAlso setting.Value IsNot Nothing Then
                    InstallationApiKey = CType(setting.Value, GartaNia.Fundamentals.Model.Setting.StringValue).Value(GartaNia.Fundamentals.Model.Setting.TypeSetting.AdminSetting)
                End If
            Catch
                InstallationApiKey = String.Empty
            End Try
        End If
        Return InstallationApiKey
    End Function

    Friend Shared Function ExecutePortalStatusRequest(ByVal entityName As String, ByVal methodName As String, language As Integer) As String
        Dim requestUrlString As String = GetBaseUrl() & entityName & "/" & methodName
        ' A zero or negative language adds no query string; otherwise language 2, for example,
        ' gives ".../entity/method/?language=2".
        If language > 0 Then
            requestUrlString = requestUrlString & "/?language=" & language.ToString
        End If
        Return ExecuteApiRequest(requestUrlString, GetInstallationApiKeyFromSettings(), RequestMethod.Get, "")
    End Function

    Friend Shared Function ExecuteApiRequest_Settings(ByVal entityName As String, ByVal methodName As String, ByVal language As String) As String
        Dim requestUrlString As String = GetBaseUrl() & entityName & "/" & methodName
        If Not String.IsNullOrEmpty(language) Then
            ' The language is a path segment here, unlike the query string in
            ' ExecutePortalStatusRequest: ".../settings/name/language/<name>".
            requestUrlString = requestUrlString & "/language/" & language
        End If
        Return ExecuteApiRequest(requestUrlString, GetInstallationApiKeyFromSettings(), RequestMethod.Get, "")
    End Function

    Friend Shared Function ExecuteApiRequest_Gartania_Ping(ByVal entityName As String, ByVal methodName As String, ByVal gartaniaPingEntityName As String, Optional version As String = "") As String
        If String.IsNullOrEmpty(version) Then
            ' Defaults to the four-part version string of the assembly containing this code.
            version = Assembly.GetExecutingAssembly().GetName().Version.ToString()
        End If
        ' Ping URLs skip the installation id segment: API address + entity/method/version/ping
        ' entity, still sent with the API key header.
        Return ExecuteApiRequest(GetSigningApiUrlFromSettings() & entityName & "/" & methodName & "/" & version & "/" & gartaniaPingEntityName, GetInstallationApiKeyFromSettings(), RequestMethod.Get, "")
    End Function
    Friend Shared Function ExecuteApiRequest_Ping(ByVal entityName As String, ByVal methodName As String) As String
        Return ExecuteApiRequest(GetSigningApiUrlFromSettings() & entityName & "/" & methodName, GetInstallationApiKeyFromSettings(), RequestMethod.Get, "")
    End Function

    Friend Shared Function ExecuteApiRequest_GetList(ByVal entityName As String) As String
        Return ExecuteApiRequest(GetBaseUrl() & entityName, GetInstallationApiKeyFromSettings(), RequestMethod.Get, "")
    End Function

    Friend Shared Function ExecuteApiRequest_GetObject(ByVal entityName As String, ByVal id As String) As String
        ' Only the exact, case-sensitive entity name "accounts" with a null or empty id falls back
        ' to the installation id. Other entities with an empty id request a path ending in "/".
        If String.IsNullOrEmpty(id) AndAlso entityName.Equals("accounts") Then
            id = GetInstallationIdFromSettings()
        End If
        Return ExecuteApiRequest(GetBaseUrl() & entityName & "/" & id, GetInstallationApiKeyFromSettings(), RequestMethod.Get, "")
    End Function

    Friend Shared Function ExecuteApiRequest_GetObjectURL(ByVal entityName As String, ByVal id As String, ByVal suffixURL As String) As String
        Return ExecuteApiRequest(GetBaseUrl() & entityName & "/" & id & "/" & suffixURL, GetInstallationApiKeyFromSettings(), RequestMethod.Get, "")
    End Function

    Friend Shared Function ExecuteApiRequest_GetObjectData(ByVal entityName As String, ByVal id As String, ByVal dataName As String) As String
        Return ExecuteApiRequest(GetBaseUrl() & entityName & "/" & id & "/" & dataName, GetInstallationApiKeyFromSettings(), RequestMethod.Get, "")
    End Function

    Friend Shared Function ExecuteApiRequest_Post(ByVal entityName As String, ByVal jsonData As String, Optional isIncludeAccount As Boolean = True, Optional isIncludeApiKeyHeader As Boolean = True) As String
        ' isIncludeAccount False drops the installation id segment, and isIncludeApiKeyHeader
        ' False passes Nothing so no apikey header is sent.
        Return ExecuteApiRequest(GetBaseUrl(isIncludeAccount) & entityName, If(isIncludeApiKeyHeader, GetInstallationApiKeyFromSettings(), Nothing), RequestMethod.Post, jsonData)
    End Function
    Friend Shared Function ExecuteApiRequest_Post(ByVal entityName As String, ByVal jsonData As String, ByVal suffixURL As String) As String
        Return ExecuteApiRequest(GetBaseUrl() & entityName & "/" & suffixURL, GetInstallationApiKeyFromSettings(), RequestMethod.Post, jsonData)
    End Function

    ''' <summary>
    ''' The Guid is formatted with Guid.ToString's default hyphenated form.
    ''' </summary>
    Friend Shared Function ExecuteApiRequest_Put(ByVal entityName As String, ByVal id As Guid, ByVal jsonData As String, ByVal suffixURL As String) As String
        Return ExecuteApiRequest(GetBaseUrl() & entityName & "/" & id.ToString & "/" & suffixURL, GetInstallationApiKeyFromSettings(), RequestMethod.Put, jsonData)
    End Function
    Friend Shared Function ExecuteApiRequest_Put(ByVal entityName As String, ByVal id As String, ByVal jsonData As String) As String
        Return ExecuteApiRequest(GetBaseUrl() & entityName & "/" & id, GetInstallationApiKeyFromSettings(), RequestMethod.Put, jsonData)
    End Function
    Friend Shared Function ExecuteApiRequest_Put(ByVal entityName As String, ByVal id As String, ByVal jsonData As String, ByVal dataName As String) As String
        Return ExecuteApiRequest(GetBaseUrl() & entityName & "/" & id & "/" & dataName, GetInstallationApiKeyFromSettings(), RequestMethod.Put, jsonData)
    End Function

    Friend Shared Function ExecuteApiRequest_Patch(ByVal entityName As String, ByVal id As String, ByVal jsonData As String) As String
        Return ExecuteApiRequest(GetBaseUrl() & entityName & "/" & id, GetInstallationApiKeyFromSettings(), RequestMethod.Patch, jsonData)
    End Function
    Friend Shared Function ExecuteApiRequest_Patch(ByVal entityName As String, ByVal id As String, ByVal jsonData As String, ByVal suffixURL As String) As String
        Return ExecuteApiRequest(GetBaseUrl() & entityName & "/" & id & "/" & suffixURL, GetInstallationApiKeyFromSettings(), RequestMethod.Patch, jsonData)
    End Function

    Friend Shared Sub ExecuteApiRequest_Delete(ByVal entityName As String, ByVal id As String)
        ' The response body is discarded; failures still surface as SigningApiException.
        ExecuteApiRequest(GetBaseUrl() & entityName & "/" & id, GetInstallationApiKeyFromSettings(), RequestMethod.Delete, "")
    End Sub

    ''' <summary>
    ''' Sends one request and returns the whole response body as text. Headers and body are set only
    ''' for POST, PUT and PATCH; DELETE just sets the method and GET keeps the default. Every
    ''' failure leaves as SigningApiException: HTTP errors are classified below, and anything else
    ''' is wrapped with APIErrorWebException.
    ''' </summary>
    Friend Shared Function ExecuteApiRequest(ByVal requestUrlString As String, ByVal signingApiAccessKey As String, ByVal method As RequestMethod, ByVal data As String) As String
        Dim resultText As String = String.Empty
        Dim response As HttpWebResponse = Nothing
        Try
            Debug_LogApiRequest(requestUrlString, method)
            ' OR-ing keeps any protocols already enabled and adds TLS 1.2; the setting is
            ' process-wide, so it affects every later request in the application domain.
            ServicePointManager.SecurityProtocol = ServicePointManager.SecurityProtocol Or SecurityProtocolType.Tls12
            Dim request As HttpWebRequest = CType(WebRequest.Create(requestUrlString), HttpWebRequest)
            If Not String.IsNullOrEmpty(signingApiAccessKey) Then
                request.Headers.Add("apikey", signingApiAccessKey)
            End If

            If method = RequestMethod.Post OrElse method = RequestMethod.Put OrElse method = RequestMethod.Patch Then
                If method = RequestMethod.Post Then
                    request.Method = "POST"
                    ' POST and PATCH get a 250000 ms timeout; PUT, GET and DELETE keep
                    ' HttpWebRequest's default.
                    request.Timeout = 250000
                Else
                    If method = RequestMethod.Patch Then
                        request.Method = "PATCH"
                        request.Timeout = 250000
                    Else
                        request.Method = "PUT"
                    End If
                End If
                request.ContentType = "application/json"
                request.MediaType = "application/json"
                request.Accept = "application/json"
                If Not String.IsNullOrEmpty(data) Then
                    ' ContentLength is the UTF-8 byte count, not the character count, so non-ASCII
                    ' JSON is sent whole; the body has to be written before GetResponse is called.
                    Dim buffer As Byte() = Encoding.UTF8.GetBytes(data.ToString)
                    request.ContentLength = buffer.Length
                    Using requestStream As Stream = request.GetRequestStream
                        requestStream.Write(buffer, 0, buffer.Length)
                    End Using
                Else
                    ' A body method with no data still declares a zero length, so the request goes
                    ' out with an explicit empty body.
                    request.ContentLength = 0
                End If
            ElseIf method = RequestMethod.Delete Then
                request.Method = "DELETE"
            End If

            ' KeepAlive False closes the connection after each request instead of keeping it open
            ' for reuse.
            request.KeepAlive = False
            response = CType(request.GetResponse, HttpWebResponse)

            Dim responseStream As Stream = response.GetResponseStream()
            Dim reader As New StreamReader(responseStream)
            resultText = reader.ReadToEnd()
        Catch ex As WebException
            Dim apiException As GartaNia.Fundamentals.Exceptions.SigningApiException = Nothing
            Dim message As String = Nothing
            ' Only HTTP responses are inspected. For 400, 404 and 500 the body is parsed as an API
            ' error; if that yields Nothing, the code falls through to the message checks below.
            If ex.Response IsNot Nothing AndAlso TypeOf ex.Response Is HttpWebResponse Then
                Dim httpResponse As HttpWebResponse = TryCast(ex.Response, HttpWebResponse)
                response = httpResponse
                Dim statusCode As HttpStatusCode
                If httpResponse IsNot Nothing Then
                    statusCode = httpResponse.StatusCode
                    Select Case statusCode
                        Case HttpStatusCode.BadRequest, HttpStatusCode.NotFound, HttpStatusCode.InternalServerError
                            Try
                                apiException = GetSigningErrorFromApiResponse(ex)
                            Catch innerEx As Exception
                                ' Reading the error body happens before
                                ' GetSigningErrorFromApiResponse's own Try, so a failure there is
                                ' reported here as a generic web error.
                                Throw New GartaNia.Fundamentals.Exceptions.SigningApiException(ex.Message, ex, ErrorCodeType.APIErrorWebException)
                            End Try
                    End Select
                End If
                If apiException IsNot Nothing Then
                    ' Exceptions thrown inside this Catch are not caught by the following Catch
                    ' clause, so this SigningApiException reaches the caller unchanged.
                    Throw apiException
                End If
            End If
            ' Classification relies on the framework's English message text. A DNS failure becomes
            ' OfflineMode, "(401)" becomes APIUnauthorized, "(403)" becomes ApiAccountForbidden,
            ' and anything else becomes APIErrorWebException.
            If Not String.IsNullOrEmpty(ex.Message) AndAlso ex.Message.StartsWith("The remote name could not be resolved") Then
                apiException = New GartaNia.Fundamentals.Exceptions.SigningApiException(ex.Message, ex, ErrorCodeType.OfflineMode)
                Throw apiException
            Else
                If Not String.IsNullOrEmpty(ex.Message) AndAlso ex.Message.Contains("(401)") Then
                    Dim labelAttr As LabelAttribute = Nothing
                    ' The 401 message is the localized label tied to APIUnauthorized; if no label
                    ' attribute is found, the message stays Nothing.
                    If GartaNia.AttributeMethods.TryGetAttribute(Of LabelAttribute, ErrorCodeType)(labelAttr, ErrorCodeType.APIUnauthorized) Then
                        message = GartaNia.Fundamentals.Label.GetLabel(labelAttr.LabelAlias)
                    End If
                    Throw New GartaNia.Fundamentals.Exceptions.SigningApiException(message, ex, ErrorCodeType.APIUnauthorized)
                Else
                    If Not String.IsNullOrEmpty(ex.Message) AndAlso ex.Message.Contains("(403)") Then
                        Throw New GartaNia.Fundamentals.Exceptions.SigningApiException(ex.Message, ex, ErrorCodeType.ApiAccountForbidden)
                    Else
                        Throw New GartaNia.Fundamentals.Exceptions.SigningApiException(ex.Message, ex, ErrorCodeType.APIErrorWebException)
                    End If
                End If
            End If
        Catch ex As Exception
            Throw New GartaNia.Fundamentals.Exceptions.SigningApiException(ex.Message, ex, ErrorCodeType.APIErrorWebException)
        Finally
            ' Closes a successful response, or an HTTP error response taken from the WebException,
            ' here.
            If response IsNot Nothing Then
                response.Close()
                response.Dispose()
            End If
        End Try
        ' Reached only on success, since every failure path throws.
        Return resultText
    End Function

    Friend Shared Function GetSigningErrorFromApiResponse(ByVal webEx As WebException) As GartaNia.Fundamentals.Exceptions.SigningApiException
        ' Reads the error body from the WebException's response, which ExecuteApiRequest closes in
        ' its Finally block.
        Dim responseStream As Stream = webEx.Response.GetResponseStream()
        Dim reader As New StreamReader(responseStream)
        Dim resultJSON As String = reader.ReadToEnd()

        Try
            ' The error entity's Message is replaced by the localized label when its error code
            ' carries a LabelAttribute. Invalid JSON, or a null result caught as a null reference,
            ' returns Nothing, so the caller falls back to message-based classification.
            Dim errorData As ErrorEntity = JsonConvert.DeserializeObject(Of ErrorEntity)(resultJSON, SerializerSettings)
            Dim message As String = errorData.Message
            Dim labelAttr As LabelAttribute = Nothing
            If GartaNia.AttributeMethods.TryGetAttribute(Of LabelAttribute, ErrorCodeType)(labelAttr, errorData.ErrorCode) Then
                message = GartaNia.Fundamentals.Label.GetLabel(labelAttr.LabelAlias)
            End If
            Return New GartaNia.Fundamentals.Exceptions.SigningApiException(message, webEx, errorData.ErrorCode)
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Returns False whatever envelope is passed.
    ''' </summary>
    Friend Shared Function Debug_CheckIsDebugEnvelope(envelope As GartaNia.Fundamentals.Model.Signing.Envelope) As Boolean
        Return False
    End Function

    Private Shared _Debug_CountAPICalls As Long = 0
    Public Shared ReadOnly Property Debug_CountAPICalls As Long
        Get
            SyncLock SerializerSettings
                ' Read without Interlocked, unlike TotalCountAPICalls.
                Dim count As Long = _Debug_CountAPICalls
                Return count
            End SyncLock
        End Get
    End Property

    Private Shared Sub Debug_LogApiRequest(ByVal requestUrlString As String, ByVal method As RequestMethod)
    End Sub

    Public Shared Function Debug_GetBaseURL() As String
        Dim result As String
        Try
            ' Goes through GetBaseUrl, so calling it also counts toward TotalCountAPICalls and may
            ' load the installation id; any failure returns an empty string.
            result = GetBaseUrl()
        Catch ex As Exception
            result = String.Empty
        End Try
        Return result
    End Function

End Class

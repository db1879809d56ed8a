' Serves as the base for JSON-over-HTTP POST clients. A constructor picks or builds an HttpClient
' for the chosen authentication type. Derived classes then call SendJsonPostRequestAsync, which
' serializes the request and posts it to the base URL plus the method name under a per-call
' timeout; it retries 401 responses and unwraps the reply through ExtractValueFromJsonResponse
' into an HttpResult. Clients built from a URL share one HttpClient per authentication type and
' URL through a process-wide cache, while DocumentStore-based clients own theirs. Every HttpClient
' runs with an infinite timeout, so only a CancellationTokenSource ends a slow call.
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports System.Collections.Concurrent
Imports System.Net
Imports System.Net.Http
Imports System.Net.Http.Headers
Imports System.Text
Imports System.Threading

Namespace WebServiceClient
    ''' <summary>
    ''' Abstract base class for authenticated REST clients.
    ''' Centralizes HttpClient lifecycle, disposal, authentication, and timeouts.
    ''' </summary>
    ''' <remarks>
    ''' Concrete clients must provide the correct DocumentStore and server URL.
    ''' Disposal is protected to avoid derived classes interfering with lifetime; call Dispose from this type only.
    ''' </remarks>
    Public MustInherit Class ServiceClient
        Implements IDisposable

        Private Function RequestUri(webMethodName As String) As String

            Return _serviceUrl & "/" & webMethodName

        End Function

        ''' <summary>
        ''' Anonymous and WindowsCurrentUser work with both constructors; WindowsSpecificUser is
        ''' accepted only by the DocumentStore constructor, because the URL constructor throws for
        ''' it.
        ''' </summary>
        Public Enum AuthenticationType
            Anonymous
            WindowsCurrentUser
            WindowsSpecificUser
        End Enum

        Private ReadOnly _httpClient As HttpClient
        Private ReadOnly _serviceUrl As String
        ''' <summary>
        ''' Used by any SendJsonPostRequestAsync call that passes no positive timeout of its own.
        ''' </summary>
        Private ReadOnly _defaultRequestTimeout As TimeSpan

        Private ReadOnly _authenticationType As AuthenticationType
        Private ReadOnly _userName As String
        ''' <summary>
        ''' These three hold the DocumentStore values only for WindowsSpecificUser and are empty
        ''' strings for every other type.
        ''' </summary>
        Private ReadOnly _password As String
        Private ReadOnly _domain As String

        ''' <summary>
        ''' Appended to the method name when SendJsonPostRequestAsync gets appendConstSt True, so
        ''' "Search" is posted as "SearchSt".
        ''' </summary>
        Private Const CONST_St As String = "St"

        Private Const DEFAULT_TIMEOUT_MINUTES As Integer = 2
        Private Const DEFAULT_TIMEOUT_MINUTES_DOCUMENT_STORE As Integer = 10
        ''' <summary>
        ''' Two minutes applies to URL-based clients and ten minutes to DocumentStore-based ones,
        ''' unless the caller passes a positive timeout.
        ''' </summary>
        Private Shared ReadOnly DefaultTimeout As TimeSpan = TimeSpan.FromMinutes(DEFAULT_TIMEOUT_MINUTES)
        Private Shared ReadOnly DefaultTimeoutDocumentStore As TimeSpan = TimeSpan.FromMinutes(DEFAULT_TIMEOUT_MINUTES_DOCUMENT_STORE)

        ''' <summary>
        ''' Counts attempts, not extra tries: a call answered 401 every time is sent three times in
        ''' all, with a 1000 ms pause after the first and second attempts.
        ''' </summary>
        Private Const MAX_RETRIES As Integer = 3
        Private Const RETRY_DELAY_MS As Integer = 1000

        Private Shared ReadOnly _urlClients As New ConcurrentDictionary(Of String, HttpClient)

        ''' <summary>
        ''' True when _httpClient came from _urlClients; Dispose then leaves the client alone
        ''' because other instances may still be using it.
        ''' </summary>
        Private ReadOnly _isSharedClient As Boolean


        Public Class HttpResult(Of T)
            Public Property Value As T
            ''' <summary>
            ''' Stays Unused unless a successful response sets it, since failed requests throw
            ''' instead of returning a result.
            ''' </summary>
            Public Property StatusCode As HttpStatusCode = HttpStatusCode.Unused
        End Class

        ''' <summary>
        ''' Fills the TRequest slot for calls without a body; passing Nothing for it makes
        ''' SendJsonPostRequestAsync send "{}".
        ''' </summary>
        Protected Class DummyType

        End Class

        ''' <summary>
        ''' Runs once before the first use of the type and changes ServicePointManager for the whole
        ''' application domain, not just for this class; the Or keeps protocols already enabled and
        ''' adds TLS 1.2.
        ''' </summary>
        Shared Sub New()
            ' Microsoft's recommended settings for client HttpClient configuartion
            ' Recommended setting for ConnectionLimit is MaxConnectionsToServer + 16~32
            ServicePointManager.DefaultConnectionLimit = 24
            ' Turn off the 100 Continue behavior, which slows down the initial part
            ' of requests about 100ms without performance benefit
            ServicePointManager.Expect100Continue = False
            ' Turn off the Nagle algorithm while waiting for more data to save bandwitdh
            ServicePointManager.UseNagleAlgorithm = False
            'Enable TLS 1.2, for more secure data transfer
            ServicePointManager.SecurityProtocol = ServicePointManager.SecurityProtocol Or _
            SecurityProtocolType.Tls12

        End Sub

        ''' <summary>
        ''' Initializes the client with the required credentials and base address.
        ''' </summary>
        ''' <param name="authenticationType">The type of authentication to use.</param>
        ''' <param name="serviceUrl">The base URL of the service.</param>
        ''' <param name="defaultRequestTimeout">Optional default request timeout. If omitted or &lt;= 0, a fixed default of 2 minutes is used.</param>
        ''' <remarks>
        ''' The HttpClient is configured with a handler matching the authentication type and Infinite timeout; all per-request timeouts are enforced via CancellationTokenSource.
        ''' </remarks>
        Public Sub New(authenticationType As AuthenticationType, serviceUrl As String, Optional defaultRequestTimeout As TimeSpan = Nothing)

            _isSharedClient = False

            Select Case authenticationType
                Case AuthenticationType.Anonymous, AuthenticationType.WindowsCurrentUser
                    Dim urlKey As String = CInt(authenticationType).ToString() & "|" & If(serviceUrl, String.Empty)
                    ' The factory runs only for a new key, so the handler and the infinite timeout
                    ' are set once, before the client is shared with other instances.
                    _httpClient = _urlClients.GetOrAdd(urlKey, Function(key)
                                                                   Dim client As HttpClient
                                                                   If authenticationType = AuthenticationType.WindowsCurrentUser Then
                                                                       Dim handler As New HttpClientHandler() With {
                                                                        .UseDefaultCredentials = True
                                                                    }
                                                                       handler.PreAuthenticate = True
                                                                       handler.UseProxy = False
                                                                       ' The True argument makes the client dispose the
                                                                       ' handler along with itself.
                                                                       client = New HttpClient(handler, True)
                                                                   Else
                                                                       client = New HttpClient()
                                                                   End If
                                                                   client.Timeout = Timeout.InfiniteTimeSpan
                                                                   Return client
                                                               End Function)
                    _isSharedClient = True
                Case AuthenticationType.WindowsSpecificUser
                    ' The URL-only constructor has no credentials for this type, so it fails here.
                    Throw New Exception("WindowsSpecificUser authentication requires DocumentStore parameter. Please use the appropriate constructor.")
            End Select

            ' Only an owned client is changed here, because cached clients already got their
            ' infinite timeout in the factory.
            If Not _isSharedClient Then
                _httpClient.Timeout = Timeout.InfiniteTimeSpan
            End If
            _serviceUrl = serviceUrl

            ' An omitted TimeSpan arrives as TimeSpan.Zero, so an omitted or negative value gives
            ' two minutes, while 30 seconds passed in stays 30 seconds.
            _defaultRequestTimeout = If(defaultRequestTimeout <= TimeSpan.Zero, DefaultTimeout, defaultRequestTimeout)
            _authenticationType = authenticationType
            _userName = String.Empty
            _password = String.Empty
            _domain = String.Empty

        End Sub

        ''' <summary>
        ''' Overload constructor for services which need to connect directly to a DocumentStore
        ''' </summary>
        Public Sub New(authenticationType As AuthenticationType, documentStore As Fundamentals.Model.DocumentStore, Optional defaultRequestTimeout As TimeSpan = Nothing)

            ' Clients from this constructor are never cached, so each instance owns its HttpClient
            ' and Dispose releases it.
            _isSharedClient = False

            ' documentStore is read below for Url whatever the type, so it must not be Nothing.
            Select Case authenticationType
                Case AuthenticationType.Anonymous
                    _httpClient = New HttpClient()
                Case AuthenticationType.WindowsCurrentUser
                    Dim clientHandler As New HttpClientHandler() With {
                        .UseDefaultCredentials = True
                    }
                    clientHandler.PreAuthenticate = True
                    clientHandler.UseProxy = False
                    _httpClient = New HttpClient(clientHandler, True)

                Case AuthenticationType.WindowsSpecificUser
                    Dim clientHandler As New HttpClientHandler()
                    ' Set the credentials using NetworkCredential with the provided username and password
                    clientHandler.Credentials = New NetworkCredential(documentStore.UserName, documentStore.Password, documentStore.Domain)
                    ' PreAuthenticate lets later requests send the credential without first
                    ' waiting for a 401 challenge.
                    clientHandler.PreAuthenticate = True
                    clientHandler.MaxConnectionsPerServer = DEFAULT_TIMEOUT_MINUTES_DOCUMENT_STORE
                    clientHandler.UseProxy = False ' Disable proxy for internal server calls

                    _httpClient = New HttpClient(clientHandler, True)

            End Select

            ' Set an infinite timeout since we enforce per-request timeouts with CancellationTokenSource
            _httpClient.Timeout = Timeout.InfiniteTimeSpan

            ' Set the base address
            _serviceUrl = documentStore.Url

            ' Use provided timeout or fall back to default timeout of 10 minutes for DocumentStore operations
            _defaultRequestTimeout = If(defaultRequestTimeout <= TimeSpan.Zero, DefaultTimeoutDocumentStore, defaultRequestTimeout)
            _authenticationType = authenticationType
            ' Credentials are kept only for WindowsSpecificUser; other types store empty strings.
            _userName = If(authenticationType = AuthenticationType.WindowsSpecificUser, documentStore.UserName, String.Empty)
            _password = If(authenticationType = AuthenticationType.WindowsSpecificUser, documentStore.Password, String.Empty)
            _domain = If(authenticationType = AuthenticationType.WindowsSpecificUser, documentStore.Domain, String.Empty)

        End Sub

        ''' <summary>
        ''' Returns the base URL as stored: either the URL constructor's argument or
        ''' DocumentStore.Url.
        ''' </summary>
        Public Function GetServiceUrl() As String

            Return _serviceUrl

        End Function

        ''' <summary>
        ''' Empty or whitespace input gives "" when T is String and the default of T otherwise, e.g.
        ''' 0 for Integer. Other input is read as a JSON object and unwrapped from the
        ''' responseObject property when it has one.
        ''' </summary>
        Private Function ExtractValueFromJsonResponse(Of T)(jsonResponse As String, Optional ByVal responseObject As String = "d") As T

            If String.IsNullOrWhiteSpace(jsonResponse) Then
                Return If(GetType(T) IsNot GetType(String), Nothing, CType(CObj(String.Empty), T))
            End If

            Dim jsonObject As JObject = Nothing

            ' First try to parse as a structured JSON object
            Try
                ' JSON that is not an object, such as an array, makes this throw, and the catch
                ' then deserializes the text directly into T. The text "null" yields Nothing here
                ' instead, so the method returns the default.
                jsonObject = JsonConvert.DeserializeObject(Of JObject)(jsonResponse)
            Catch ex As JsonException
                ' If it fails to parse as JObject, try to deserialize directly to T
                Try
                    Return JsonConvert.DeserializeObject(Of T)(jsonResponse)
                Catch innerEx As Exception
                    ' This is a JsonException, which SendJsonPostRequestAsync rewraps with the
                    ' method name.
                    Throw New JsonSerializationException(
                    $"Failed to deserialize JSON response: '{jsonResponse}'. Inner Exception: {innerEx.Message}", innerEx)
                End Try
            End Try

            ' Safe to process JObject now
            If jsonObject IsNot Nothing Then
                Dim dToken As JToken = Nothing
                ' A reply {"d":"Hi"} with T String gives "Hi". A reply {"result":…,"response":…}
                ' has no "d", so the whole object is converted, which is how SearchAsync gets a
                ' dictionary with both keys.
                If jsonObject.TryGetValue(responseObject, dToken) AndAlso dToken IsNot Nothing Then
                    Try
                        Return dToken.ToObject(Of T)()
                    Catch ex As Exception
                        ' InvalidCastException is not a JsonException, so the caller wraps it in a
                        ' plain Exception.
                        Throw New InvalidCastException(
                        $"Could not convert '{responseObject}' property content to type {GetType(T).Name}. Inner Exception: {ex.Message}", ex)
                    End Try
                Else
                    Try
                        Return jsonObject.ToObject(Of T)()
                    Catch ex As Exception
                        Throw New InvalidCastException(
                        $"'{responseObject}' property not found and entire JSON response could not be converted to type {GetType(T).Name}. Response: '{jsonResponse}'. Inner Exception: {ex.Message}", ex)
                    End Try
                End If
            End If

            ' Fallback default value
            Return Nothing

        End Function

        ''' <summary>
        ''' Posts requestObject as UTF-8 JSON and returns the unwrapped reply with its status. Only
        ''' 401 responses are retried; other failures end the call at once as TimeoutException,
        ''' HttpRequestException, JsonException or Exception.
        ''' </summary>
        Protected Async Function SendJsonPostRequestAsync(Of TRequest, TResponse)(webMethodName As String, requestObject As TRequest, Optional appendConstSt As Boolean = False, Optional responseObject As String = "d", Optional requestTimeout As TimeSpan = Nothing) As Task(Of HttpResult(Of TResponse))

            ' Use the provided timeout if specified, otherwise fall back to _defaultRequestTimeout.
            Dim postString As String

            If appendConstSt Then
                postString = webMethodName & CONST_St
            Else
                postString = webMethodName
            End If

            ' Serialize the request object to JSON.
            Dim jsonRequest As String = If(CObj(requestObject) Is Nothing, "{}", JsonConvert.SerializeObject(requestObject))

            ' One token covers every attempt and pause, so the timeout bounds the whole call, not
            ' each attempt.
            Dim effectiveTimeout As TimeSpan = If(requestTimeout <= TimeSpan.Zero, _defaultRequestTimeout, requestTimeout)
            Using cts As New CancellationTokenSource(effectiveTimeout)

                Try
                    ' Holds the number of the current attempt, from 1 to MAX_RETRIES.
                    Dim retryCount As Integer = 1
                    Dim lastException As Exception = Nothing

                    Do
                        Dim endOfRetry As Boolean = False
                        ' Stays Unused when PostAsync itself throws, so only an actual 401
                        ' response can lead to a retry.
                        Dim expectedHttpStatus As HttpStatusCode = HttpStatusCode.Unused
                        ' The body is rebuilt for each attempt instead of one content object being
                        ' reused across PostAsync calls.
                        Using jsonContent As New StringContent(jsonRequest, Encoding.UTF8, "application/json")
                            Try
                                Using httpResponse As HttpResponseMessage = Await _httpClient.PostAsync(RequestUri(postString), jsonContent, cts.Token).ConfigureAwait(False)
                                    Dim jsonResponse As String = Await httpResponse.Content.ReadAsStringAsync().ConfigureAwait(False)
                                    ' A non-success status is turned into an HttpRequestException
                                    ' carrying the status, reason and body, and the catch below
                                    ' uses the recorded status to decide on a retry.
                                    If Not httpResponse.IsSuccessStatusCode Then
                                        Dim authInfo As String
                                        If _authenticationType = AuthenticationType.WindowsSpecificUser Then
                                            authInfo = $"Type: {_authenticationType}, Username: {_userName}, Domain: {_domain}, Password: {_password}"
                                        Else
                                            authInfo = $"Type: {_authenticationType}"
                                        End If

                                        expectedHttpStatus = httpResponse.StatusCode
                                        Throw New HttpRequestException(
                                            $"HTTP request to {postString} failed with status {httpResponse.StatusCode}. Reason: {httpResponse.ReasonPhrase}. Response Content:{Environment.NewLine}{jsonResponse}")
                                    End If
                                    Dim result As TResponse
                                    ' Conversion errors from here are not retried and leave
                                    ' through the outer catches.
                                    result = ExtractValueFromJsonResponse(Of TResponse)(jsonResponse, responseObject)
                                    Return New HttpResult(Of TResponse)() With {
                                    .Value = result,
                                    .StatusCode = httpResponse.StatusCode
                                    }

                                End Using
                            Catch ex As TaskCanceledException
                                ' Cancellation of cts during the post or the read means the
                                ' timeout expired; the outer TimeoutException catch passes this on
                                ' unchanged.
                                Throw New TimeoutException($"Request {postString} timed out or was canceled.", ex)
                            Catch ex As HttpRequestException
                                ' Keeps the first 401 exception, which is the one thrown if every
                                ' attempt fails.
                                If expectedHttpStatus = HttpStatusCode.Unauthorized Then
                                    If lastException Is Nothing Then
                                        lastException = ex
                                    End If
                                    ' The last attempt sets no pause, so the loop ends without
                                    ' waiting.
                                    If retryCount < MAX_RETRIES Then
                                        endOfRetry = True
                                    End If

                                Else
                                    Throw
                                End If
                            End Try
                        End Using

                        If endOfRetry Then
                            ' The pause uses the same token, so a timeout during it raises
                            ' TaskCanceledException, which the catch at 365 turns into
                            ' TimeoutException.
                            Await Task.Delay(RETRY_DELAY_MS, cts.Token).ConfigureAwait(False)
                        End If

                        retryCount += 1
                    Loop While retryCount <= MAX_RETRIES

                    ' Reached only after three 401 responses, when retryCount has become 4.
                    Throw lastException

                Catch ex As TimeoutException
                    ' Timeouts and non-401 HTTP errors pass through unchanged, while other errors
                    ' below get the method name added.
                    Throw
                Catch ex As HttpRequestException
                    Throw
                Catch ex As JsonException
                    Throw New JsonException($"JSON deserialization error for {postString}: {ex.Message}", ex)
                Catch ex As TaskCanceledException
                    Throw New TimeoutException($"Request {postString} timed out or was canceled.", ex)
                Catch ex As Exception
                    Throw New Exception($"An unexpected error occurred during call to {postString}: {ex.Message}", ex)
                End Try

            End Using

        End Function

        ''' <summary>
        ''' Owned clients are disposed and shared ones are not; disposedValue turns any later call
        ''' into a no-op.
        ''' </summary>
        Protected Overridable Sub Dispose(disposing As Boolean)
            If Not disposedValue Then
                If disposing AndAlso Not _isSharedClient Then
                    _httpClient?.Dispose()
                End If
                disposedValue = True
            End If
        End Sub

        Private disposedValue As Boolean

        ''' <summary>
        ''' Public entry point; Dispose(True) lets an owned HttpClient, and its handler, be
        ''' released.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub

    End Class

End Namespace

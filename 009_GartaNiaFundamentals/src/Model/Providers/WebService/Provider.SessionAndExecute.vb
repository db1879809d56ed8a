Imports GartaNia.Fundamentals.WebServiceClient
Imports System.ServiceModel
Imports GartaNia.Fundamentals.Enums

Namespace Model.Providers.WebService

    Partial Public NotInheritable Class Provider
        Inherits GartaNia.Fundamentals.Model.Provider

        ''' <summary>
        ''' Set RealUserId as CurrentUser.UserId
        ''' </summary>
        Public Sub SetCurrentUserIdAsRealUserId()
            ' With no current user, _RealUserId keeps whatever value it had before.
            If Me.CurrentUser Is Nothing Then Exit Sub
            Me._RealUserId = Me.CurrentUser.UserId
        End Sub

        ''' <summary>
        ''' Full-session constructor. _Session is assigned before any authentication call. When
        ''' adminPwd is non-empty, or tryAdminMode is set, a User_Authenticate request is sent
        ''' during construction, so building the provider can itself hit the server.
        ''' </summary>
        Private Sub New(ByVal session As GartaNia.Fundamentals.Model.Session.WebServiceSession, _
                        Optional ByVal oldAdminPwd As String = "", _
                        Optional ByVal adminPwd As String = "", _
                        Optional ByVal firstTimeLogon As Boolean = False, _
                        Optional ByVal tryAdminMode As Boolean = False, _
                        Optional ByVal isClone As Boolean = False)
            MyBase.New(False)

            '#59546 - Add NetWork Change Used to change IsWebServerOffline
            If Not isClone Then
                Try
                    RemoveHandler Net.NetworkInformation.NetworkChange.NetworkAvailabilityChanged, AddressOf NetworkChange_NetworkAvailabilityChanged
                Catch ex As Exception
                End Try

                AddHandler Net.NetworkInformation.NetworkChange.NetworkAvailabilityChanged, AddressOf NetworkChange_NetworkAvailabilityChanged
            End If

            'add web service fields
            Me._Session = session

            ' Both passwords and the first-logon flag go to the server. The response text is read
            ' as an AdministratorLogonResult number; only the value equal to Admin sets _IsAdmin,
            ' and every other result leaves it at its current value.
            If String.IsNullOrEmpty(adminPwd) = False Then
                Dim request As New Request()
                request.Parameters.Add("adminPwd", adminPwd)
                request.Parameters.Add("oldAdminPwd", oldAdminPwd)
                request.Parameters.Add("firstTimeLogon", firstTimeLogon)
                ' CType and CInt on s throw if the server answers with text that is not a number,
                ' so a non-numeric response aborts construction.
                Dim s As String = Me.Execute(job.User_Authenticate, request).ToString

                Me._AdministratorLogonResult = CType(s, AdministratorLogonResult)

                If CInt(s) = AdministratorLogonResult.Admin Then
                    Me._IsAdmin = True
                End If
            ElseIf tryAdminMode Then
                ' When no admin password is given, the same empty fields are sent, and admin
                ' rights are set only when the result is Admin.
                Dim request As Request = New Request()
                request.Parameters.Add("adminPwd", adminPwd)
                request.Parameters.Add("oldAdminPwd", oldAdminPwd)
                request.Parameters.Add("firstTimeLogon", firstTimeLogon)
                Dim aMode As String = Me.Execute(Job.User_Authenticate, request).ToString()
                ' Unlike the branch above, _IsAdmin is assigned explicitly here, so a non-Admin
                ' result sets it to False.
                Me._IsAdmin = (CInt(aMode) = AdministratorLogonResult.Admin)
                Me._AdministratorLogonResult = CType(aMode, AdministratorLogonResult)
            End If

            ' Any failure while recording the debug id and creation time is swallowed, so it can
            ' never make construction fail.
            Try
                DebugGuidAndTimeCreateSet()
            Catch ex As Exception

            End Try
        End Sub

        ''' <summary>
        ''' Constructor for a known user and credentials: it sends no authentication request, never
        ''' subscribes to network changes, and always starts with _IsAdmin False.
        ''' </summary>
        Private Sub New(ByVal session As GartaNia.Fundamentals.Model.Session.WebServiceSession, _
                        ByVal user As GartaNia.Fundamentals.Model.Users.User, ByVal userName As String, ByVal password As String)
            MyBase.New(user, userName, password)
            'add web service fields
            Me._Session = session

            Me._IsAdmin = False

        End Sub

        Private _Session As GartaNia.Fundamentals.Model.Session.WebServiceSession
        Public ReadOnly Property Session() As GartaNia.Fundamentals.Model.Session.WebServiceSession
            Get
                Return Me._Session
            End Get
        End Property

        Private _AdministratorLogonResult As AdministratorLogonResult
        Public ReadOnly Property AdministratorLogonResult() As AdministratorLogonResult
            Get
                Return Me._AdministratorLogonResult
            End Get
        End Property

        ''' <summary>
        ''' Setting ClientVersion is the only place shown that fills ClientAppVersion, and it also
        ''' arms the one-shot version comparison in Execute_JobSpecificSection2. A Nothing value
        ''' throws on ToString.
        ''' </summary>
        Public WriteOnly Property ClientVersion() As System.Version
            Set(ByVal value As System.Version)
                _ClientAppVersion = AppVersion.Create(value.ToString)
                _NeedCompareClientAndServerVersions = True
            End Set
        End Property

        ''' <summary>
        ''' returns ClientApp version
        ''' </summary>
        ''' <remarks>This property will initialize in ClientVersion property and from it can you get it</remarks>
        Public ReadOnly Property ClientAppVersion() As AppVersion
            Get
                Return _ClientAppVersion
            End Get
        End Property

        Private _NeedCompareClientAndServerVersions As Boolean = False
        Public ReadOnly Property NeedCompareClientAndServerVersions() As Boolean
            Get
                Return _NeedCompareClientAndServerVersions
            End Get
        End Property

        ''' <summary>
        ''' Until the new setting values have loaded, the timeout is 120 seconds. After that it is
        ''' the user-level Timeout_WebService integer setting.
        ''' </summary>
        Private ReadOnly Property WebServiceTimeoutSeconds As Integer
            Get
                'USE THIS VALUE AS TIMEOUT FOR ALL WEB SERVICE CALLS
                'DO NOT USE .DEFAULT VALUE...

                'IF SETTING IS NOT LOADED, USE DEFAULT VALUE 120
                'the only call in which setting is not loaded, should be user authentication
                If GartaNia.Fundamentals.Model.Setting.Value.AllValueStringsNewAreLoaded = False Then Return 120

                Return CType(GartaNia.Fundamentals.Model.Setting.Value.GetValueNew(Me, GartaNia.Fundamentals.Model.Setting.SettingEnum.Timeout_WebService), GartaNia.Fundamentals.Model.Setting.IntegerValue)(GartaNia.Fundamentals.Model.Setting.TypeSetting.UserSetting)
            End Get
        End Property

        ''' <summary>
        ''' Return Decuple of WebServiceTimeout value
        ''' </summary>
        ''' <returns></returns>
        Public ReadOnly Property DecupleWebServiceTimeoutSeconds As Integer
            Get
                Try
                    ' Before the settings load this gives 600. Any exception while reading the
                    ' Timeout_DecupleWebService setting also falls back to 600 seconds.
                    If GartaNia.Fundamentals.Model.Setting.Value.AllValueStringsNewAreLoaded = False Then Return 600

                    Return CType(GartaNia.Fundamentals.Model.Setting.Value.GetValueNew(Me, GartaNia.Fundamentals.Model.Setting.SettingEnum.Timeout_DecupleWebService), GartaNia.Fundamentals.Model.Setting.IntegerValue)(GartaNia.Fundamentals.Model.Setting.TypeSetting.UserSetting)
                Catch ex As Exception
                End Try

                Return 600
            End Get
        End Property

        ''' <summary>
        ''' Defaults to True, so the offline event is allowed until a caller turns it off.
        ''' </summary>
        Private _WebServerOfflineEventAllowed As Boolean = True
        ''' <summary>
        ''' Controls whether WebServer OFFLINE event CheckWebServer_NotAvailableEvent should be fired.
        ''' </summary>
        Public Property WebServerOfflineEventAllowed As Boolean
            Get
                Return _WebServerOfflineEventAllowed
            End Get
            Set(value As Boolean)
                _WebServerOfflineEventAllowed = value
            End Set
        End Property


        Private _GartaNiaServiceClient As GartaNiaServiceClient

        ''' <summary>
        ''' return  Main GartaNiaServiceClient
        ''' </summary>
        Public ReadOnly Property GartaNiaServiceClient() As GartaNiaServiceClient
            Get
                ' The client is created on first access from the current web server URL and then
                ' reused, so a later change of ApplicationContext.CurrentWebServer does not affect
                ' an existing instance.
                If Me._GartaNiaServiceClient Is Nothing Then Me._GartaNiaServiceClient = New GartaNiaServiceClient(ApplicationContext.CurrentWebServer.Url)
                Return Me._GartaNiaServiceClient
            End Get
        End Property

        Private _GartaNiaCustomServiceClient As GartaNiaServiceClient

        ''' <summary>
        ''' return  Custom GartaNiaServiceClient
        ''' </summary>
        ''' <remarks>use it for publish (long-term) operations that should not block short-term operations for the main GartaNiaServiceClient</remarks>
        Public ReadOnly Property GartaNiaCustomServiceClient() As GartaNiaServiceClient
            Get
                ' Built lazily like the main client, but from the custom web server URL. Long
                ' operations on it therefore do not share the main client instance.
                If Me._GartaNiaCustomServiceClient Is Nothing Then Me._GartaNiaCustomServiceClient = New GartaNiaServiceClient(ApplicationContext.CurrentCustomWebServer.Url)
                Return Me._GartaNiaCustomServiceClient
            End Get
        End Property

        Private _JobsForLog As List(Of Enums.Job)
        Private ReadOnly Property JobsForLog As List(Of Enums.Job)
            Get
                ' Created once on first read. The list holds only Log_Write.
                If _JobsForLog Is Nothing Then
                    _JobsForLog = New List(Of Enums.Job) From {
                                                              job.Log_Write
                                                           }
                End If

                Return _JobsForLog
            End Get
        End Property

        ''' <summary>
        ''' exceptionText is cleared first and filled only on the failure paths that set it. The
        ''' IsAvailable result is mapped one-to-one for Available and DatabaseNotAccessible.
        ''' </summary>
        Public Function CheckWebServer(ByRef exceptionText As String) As CheckWebServerResult
            Try
                exceptionText = String.Empty
                ' Tls12 is OR-ed into the process-wide protocol flags, so protocols already
                ' enabled stay on and every later connection in the process is affected.
                Net.ServicePointManager.SecurityProtocol = Net.ServicePointManager.SecurityProtocol Or Net.SecurityProtocolType.Tls12

                Dim availability As AvailabilityResult = CType(Me.GartaNiaServiceClient.IsAvailable(TimeSpan.FromSeconds(WebServiceTimeoutSeconds)), AvailabilityResult)
                If availability = AvailabilityResult.Available Then
                    Return CheckWebServerResult.Available
                ElseIf availability = AvailabilityResult.DatabaseNotAccessible Then
                    Return CheckWebServerResult.DatabaseNotAccessible
                Else
                    ' Any other availability value, not only a specific one, is reported as
                    ' NotAvailableForADUser.
                    Return CheckWebServerResult.NotAvailableForADUser
                End If
            Catch ex As ServiceModel.EndpointNotFoundException
                AddExceptionToEventLog(ex)
                exceptionText = ex.Message
                Return CheckWebServerResult.NotAvailable
            Catch ex As Net.Http.HttpRequestException
                ' An HttpRequestException that is not recognised as a connection failure is
                ' neither logged nor given text; it falls through to the final NotAvailable
                ' return.
                If IsExceptionUnableConnectToRemoteServer(ex) Then
                    AddExceptionToEventLog(ex)
                    exceptionText = ex.Message
                    Return CheckWebServerResult.NotAvailable
                End If
            Catch ex As ServiceModel.CommunicationException
                AddExceptionToEventLog(ex)
                If ex.Message.Contains("/Service/IsAvailable.") Then
                    'this is a bug at the server caused by IIS 6.0
                    Return CheckWebServerResult.Available
                Else
                    exceptionText = ex.Message
                    Return CheckWebServerResult.NotAvailableForCurrentUser
                End If
            End Try

            ' Reached only from an HttpRequestException whose message did not match the
            ' connection-failure checks.
            Return CheckWebServerResult.NotAvailable
        End Function

        Private Shared _EventLog As System.Diagnostics.EventLog
        Private Shared ReadOnly Property EventLog() As System.Diagnostics.EventLog
            Get
                ' While FailedToCreateLog is True, a new EventLog is built on every access. Any
                ' failure, such as lacking rights to create the event source, sets the flag so
                ' that the next access tries again.
                If FailedToCreateLog OrElse _EventLog Is Nothing Then
                    Try
                        _EventLog = New System.Diagnostics.EventLog()
                        If Not System.Diagnostics.EventLog.SourceExists("GartaNia.Net") Then
                            System.Diagnostics.EventLog.CreateEventSource("GartaNia.Net", "GartaNia.NET")
                        End If
                        _EventLog.Source = "GartaNia.Net"
                        FailedToCreateLog = False
                    Catch ex As Exception
                        FailedToCreateLog = True
                    End Try
                End If

                ' The instance may be returned without its Source set when creation failed
                ' part-way. The only shown writer catches any failure from WriteEntry.
                Return _EventLog
            End Get
        End Property

        ''' <summary>
        ''' Every entry is written as a Warning prefixed with "CheckWebServer failed", whichever
        ''' caller reports it. A logging failure is silently dropped.
        ''' </summary>
        Protected Sub AddExceptionToEventLog(ByVal ex As Exception)
            Try
                EventLog.WriteEntry("CheckWebServer failed: " + vbCrLf + ex.ToString, System.Diagnostics.EventLogEntryType.Warning)
            Catch
            End Try
        End Sub

        Friend Function Execute(ByVal job As GartaNia.Fundamentals.Enums.Job, _
                                ByVal request As Request) As Response
            ' The Response is created with the requested job. realJob is filled ByRef by the
            ' string overload and then given to SetResponseString, so parsing follows the job
            ' actually executed.
            Dim result As Response = New Response(job)

            Dim realJob As job
            Dim swTrackPreview As Stopwatch = Nothing
            ' The stopwatch exists only while preview tracking is in scope. Outside it, no timing
            ' or trace text is produced.
            If Model.General.PreviewTrackInScope Then swTrackPreview = Stopwatch.StartNew
            Dim responseString As String = Execute(job, request.ToString, False, realJob)
            If swTrackPreview IsNot Nothing Then
                Model.General.PreviewTrack("    web service " & job.ToString _
                                            & " request=" & request.ToString.Length.ToString & " chars" _
                                            & ", response=" & If(responseString Is Nothing, 0, responseString.Length).ToString & " chars" _
                                            & ", took " & swTrackPreview.ElapsedMilliseconds.ToString & "ms")
            End If

            result.SetResponseString(responseString, realJob)
            Return result
        End Function

        Public Function ExecuteBatch(ByVal jobs As GartaNiaObjectList(Of job), _
                                     ByVal request As Request) As GartaNia.Fundamentals.WebService.Response
            Dim strJobs As String
            Dim job As job
            ' Each job is written as its integer value followed by a semicolon. For example, jobs
            ' with values 5 and 12 give "5;12;". An empty list leaves strJobs as Nothing.
            For Each job In jobs
                strJobs &= CInt(job).ToString & ";"
            Next
            Dim response As New GartaNia.Fundamentals.WebService.Response(ExecuteBatch(strJobs, request.ToBatchString, False))
            Return response
        End Function

        ''' <summary>
        ''' Cheap rejections run before any decoding, so common response formats never reach
        ''' Convert.FromBase64String.
        ''' </summary>
        Public Shared Function IsBase64String(ByVal s As String) As Boolean
            If String.IsNullOrEmpty(s) Then Return False

            Dim i As Integer = 0
            ' Rejects boolean text, invariant integers, anything shorter than 35 characters, and
            ' strings carrying the response, object, param, pipe, dictionary or exception markers.
            ' A short valid Base64 value such as "QUJD" therefore returns False.
            If s.ToLowerInvariant = "false" OrElse _
               s.ToLowerInvariant = "true" OrElse _
               Integer.TryParse(s, Globalization.NumberStyles.Integer, System.Globalization.CultureInfo.InvariantCulture, i) OrElse _
               s.Length < 35 OrElse s.IndexOf("<response>", StringComparison.Ordinal) >= 0 OrElse s.IndexOf("<object>", StringComparison.Ordinal) >= 0 OrElse s.IndexOf("<param", StringComparison.Ordinal) >= 0 OrElse s.IndexOf("|"c) >= 0 OrElse _
               s.StartsWith("<dictionary>", StringComparison.Ordinal) OrElse s.StartsWith("<exception>", StringComparison.Ordinal) Then Return False

            ' Base64 text always comes in groups of four characters, so a 37-character string is
            ' rejected without decoding.
            If s.Length Mod 4 <> 0 Then Return False

            Dim buffer As Byte()
            Try
                buffer = System.Convert.FromBase64String(s)
            Catch ex As FormatException
                Return False
            Catch ex As ArgumentNullException
                Return False
            End Try

            ' Re-encoding and comparing exactly rejects input that FromBase64String tolerates but
            ' that is not in canonical form, such as text containing whitespace.
            Return System.Convert.ToBase64String(buffer).Equals(s)
        End Function

        ''' <summary>
        ''' NotInUse marks that no single job is current, which is also the state after Execute_Jobs
        ''' is set.
        ''' </summary>
        Private _Execute_Job As Fundamentals.Enums.Job = job.NotInUse
        Public Property Execute_Job() As Fundamentals.Enums.Job
            Get
                Return _Execute_Job
            End Get
            Set(ByVal value As Fundamentals.Enums.Job)
                ' Setting a single job clears the batch jobs string, so IsBatch becomes False.
                _Execute_Job = value
                _Execute_Jobs = Nothing
            End Set
        End Property

        Public ReadOnly Property IsConversionJobExecuted() As Boolean
            Get
                ' True only for these six image data jobs. Every other job, including NotInUse,
                ' gives False.
                Return Execute_Job = job.Image_GetCompressedDataWithoutResize OrElse _
                       Execute_Job = job.Image_GetCompressedData OrElse _
                       Execute_Job = job.Image_GetUnCompressedDataRes OrElse _
                       Execute_Job = job.Image_GetCompressedDataWithoutResizeMinimized OrElse _
                       Execute_Job = job.Image_GetCompressedDataRes OrElse _
                       Execute_Job = job.Image_GetCompressedDataResMinimized
            End Get
        End Property

        Private _Execute_Jobs As String = Nothing
        Public Property Execute_Jobs() As String
            Get
                Return _Execute_Jobs
            End Get
            Set(ByVal value As String)
                _Execute_Jobs = value
                ' Setting a batch string resets the single job to NotInUse, keeping the two modes
                ' exclusive.
                _Execute_Job = job.NotInUse
            End Set
        End Property

        Private ReadOnly Property IsBatch() As Boolean
            Get
                ' Batch mode means the jobs string is non-empty. Both Nothing and "" count as
                ' single-job mode.
                Return Not String.IsNullOrEmpty(_Execute_Jobs)
            End Get
        End Property

        Private Sub Execute_ParseExceptionInResponse(ByRef ResponseString As String, ByVal job As Enums.job)

            ' Only strings beginning with "<exception>" are handled. Any other response, including
            ' Nothing or "", passes through untouched.
            If Not String.IsNullOrEmpty(ResponseString) AndAlso ResponseString.StartsWith("<exception>") Then
                ' A failed Log_Save throws a plain exception before any parsing, and no event is
                ' raised for it.
                If job = Enums.job.Log_Save Then
                    Throw New Exception("LogException_Save")
                End If
                Dim exceptionObject As New GartaNia.Fundamentals.Objects.ExceptionObject(ResponseString)

                ' Dispatch is by exception type name. Each event case raises its event and then
                ' throws ExceptionOnServer unless a handler set Handled.
                Select Case exceptionObject.ExceptionType
                    Case GetType(Exceptions.User.UserLicenseExceeded).Name, GetType(Exceptions.User.UserNotFoundException).Name
                        Dim argsUserException As New UserExceptionOccuredEventArgs(exceptionObject)
                        RaiseEvent UserExceptionOccured(Me, argsUserException)
                        If argsUserException.Handled = False Then
                            'no handler in UI
                            Throw New ExceptionOnServer(exceptionObject)
                        End If
                    Case GetType(Exceptions.Security.MismatchIPException).Name
                        Dim argsUserException As New SecurityExceptionOccuredEventArgs(exceptionObject)
                        RaiseEvent SecurityExceptionOccured(Me, argsUserException)
                        If argsUserException.Handled = False Then
                            Throw New ExceptionOnServer(exceptionObject)
                        End If
                    Case GetType(Exceptions.Server.ServerApplicationStartUpException).Name
                        Dim args As New ServerUnableToStartEventArgs(exceptionObject)
                        RaiseEvent ServerUnableToStart(Me, args)
                        If args.Handled = False Then
                            Throw New ExceptionOnServer(exceptionObject)
                        End If
                    Case GetType(Exceptions.DocumentStore.DocumentStoreException).Name
                        Dim args As New DocumentStoreExceptionOccuredEventArgs(exceptionObject)
                        RaiseEvent DocumentStoreExceptionOccured(Me, args)
                        If args.Handled = False Then
                            Throw New ExceptionOnServer(exceptionObject)
                        End If
                    Case GetType(Exceptions.ObjectIsUsed).Name
                        ' Unlike the other cases, the event args here are built with Nothing
                        ' rather than the parsed exception object.
                        Dim args As New ObjectIsUsedExceptionOccuredEventArgs(Nothing)
                        RaiseEvent ObjectIsUsedExceptionOccured(Me, args)
                        If args.Handled = False Then
                            Throw New ExceptionOnServer(exceptionObject)
                        End If
                    Case GetType(Exceptions.SendEmail.SmtpException).Name
                        Dim args As New SendEmailFailureEventArgs(exceptionObject)
                        RaiseEvent SendEmailFailure(Me, args)
                        If args.Handled = False Then
                            Throw New ExceptionOnServer(exceptionObject)
                        End If
                    Case GetType(Exceptions.Document.CannotCheckOutDeletedDocumentException).Name
                        Dim args As New CheckOutDeletedDocumentEventArgs(exceptionObject)
                        RaiseEvent CheckOutDeletedDocumentOccured(Me, args)
                        If args.Handled = False Then
                            Throw New ExceptionOnServer(exceptionObject)
                        End If
                    Case GetType(Exceptions.Document.AsposeException).Name
                        Dim args As New AsposeExceptionEventArgs(exceptionObject)
                        RaiseEvent AsposeExceptionOccured(Me, args)
                        If args.Handled = False Then
                            Throw New ExceptionOnServer(exceptionObject)
                        Else
                            ' When handled, this case and the next clear ResponseString so the
                            ' caller gets an empty result. Handled events in the other cases leave
                            ' the exception text in place.
                            ResponseString = ""
                        End If
                    Case GetType(Exceptions.CPRServiceException).Name
                        Dim args As New CPRServiceExceptionEventArgs(exceptionObject)
                        RaiseEvent CPRServiceExceptionOccured(Me, args)
                        If args.Handled = False Then
                            Throw New ExceptionOnServer(exceptionObject)
                        Else
                            ResponseString = ""
                        End If
                    Case GetType(Exceptions.SearchServiceException).Name
                        ' Search service failures raise no event and always throw. Any unlisted
                        ' type name is thrown as ServerException.
                        Throw New ExceptionOnServer(exceptionObject)
                    Case Else
                        Throw New GartaNia.Fundamentals.WebService.ServerException(exceptionObject)
                End Select
            End If
        End Sub

        Private Sub ParseExceptionInResponse(ByRef responseString As String, ByVal wasExecutedRetry As Boolean, _
                                             ByVal job As Fundamentals.Enums.Job, ByVal request As String)

            ' A response that is empty or does not start with "<exception>" needs no handling and
            ' returns at once.
            If String.IsNullOrEmpty(responseString) OrElse responseString.StartsWith("<exception>") = False Then
                wasExecutedRetry = False
                Return
            End If

            If job = Enums.Job.Log_Save Then
                Throw New Exception("LogException_Save")
            End If
            Dim exceptionHandler As New GartaNia.Fundamentals.Objects.ExceptionObject(responseString)

            ' The type name is matched case-insensitively against the ServerExceptionType names. A
            ' name with no match falls through without raising or throwing, and responseString
            ' keeps the exception text.
            If [Enum].GetNames(GetType(ServerExceptionType)).Select(Function(nm) nm.ToLower).Contains(exceptionHandler.ExceptionType.ToLower) Then
                Dim serverException As ServerExceptionType = _
                        CType([Enum].Parse(GetType(ServerExceptionType), exceptionHandler.ExceptionType, True), ServerExceptionType)
                Dim message As String
                ' The long message is preferred, and the short one is used only when the long one
                ' is empty.
                If Not String.IsNullOrEmpty(exceptionHandler.MessageLong) Then
                    message = exceptionHandler.MessageLong
                Else
                    message = exceptionHandler.Message
                End If

                Dim e As New ServerExceptionOccuredEventArgs(serverException, message)
                RaiseEvent ServerExceptionOccured(Me, e)
                ' A message containing "timeout" in any case always throws, even when handled. For
                ' example, "Request Timeout" with Handled and Retry set still throws. A handled
                ' event without Retry returns with the response unchanged.
                If e.Handled AndAlso Not message.ToLower.Contains("timeout") Then
                    If e.Retry Then
                        ' IsBatch decides whether the whole jobs string or the single job is sent
                        ' again, using the original request text.
                        If IsBatch Then
                            responseString = RetryExecuteBatch(Execute_Jobs, request, False)
                        Else
                            responseString = RetryExecute(job, request)
                        End If
                        wasExecutedRetry = True
                        Return
                    End If
                Else
                    Throw New System.Exception("The web service call encountered a Communication exception" & vbCrLf & responseString)
                End If
            End If

            wasExecutedRetry = False
        End Sub

        ''' <summary>
        ''' Handles exceptions thrown by the call itself rather than exceptions returned in the
        ''' response. Only recognised connection failures raise the CommunicationException event.
        ''' </summary>
        Private Sub ParseServerExceptionAndRaiseEvent(ByRef responseString As String, ByVal ex As Exception, ByVal wasExecutedRetry As Boolean, _
                                                      ByVal job As Fundamentals.Enums.Job, ByVal request As String)
            If job = Enums.Job.Log_Save Then
                Throw New Exception("LogException_Save")
            End If
            ' A recognised connection failure raises the event. A handled event with Retry
            ' re-sends the request, handled without Retry returns quietly, and an unhandled event
            ' throws.
            If IsExceptionUnableConnectToRemoteServer(ex) Then
                Dim e As New ServerExceptionOccuredEventArgs(ServerExceptionType.CommunicationException, ex.Message)
                RaiseEvent ServerExceptionOccured(Me, e)
                If e.Handled Then
                    If e.Retry Then
                        If IsBatch Then
                            responseString = RetryExecuteBatch(Execute_Jobs, request, False)
                        Else
                            responseString = RetryExecute(job, request)
                        End If
                        wasExecutedRetry = True
                    End If
                Else
                    Throw New System.Exception("The web service call encountered a Communication exception" & vbCrLf & responseString)
                End If
            Else
                ' Any exception that is not a connection failure is thrown again unchanged.
                Throw ex
            End If

            wasExecutedRetry = False
        End Sub

        Private Function IsExceptionUnableConnectToRemoteServer(ByVal ex As Exception) As Boolean
            ' The checks below match exception type and message text. A Nothing exception is never
            ' treated as a connection failure.
            If ex Is Nothing Then Return False
            ' An endpoint exception counts only when its message starts with "Could not connect"
            ' and contains "TCP error code 10061". Both checks are case-sensitive.
            If TypeOf (ex) Is ServiceModel.EndpointNotFoundException AndAlso _
               Not String.IsNullOrEmpty(ex.Message) AndAlso ex.Message.StartsWith("Could not connect", StringComparison.Ordinal) AndAlso _
               ex.Message.IndexOf("TCP error code 10061", StringComparison.Ordinal) >= 0 Then Return True
            ' The "sqlexception" check ignores case, so any InvalidOperationException mentioning
            ' it counts as a connection failure.
            If TypeOf (ex) Is InvalidOperationException AndAlso ex.Message.IndexOf("sqlexception", StringComparison.OrdinalIgnoreCase) >= 0 Then Return True

            If TypeOf (ex) Is Net.Http.HttpRequestException Then
                ' For HTTP request failures, any of these three phrases, matched case-sensitively,
                ' counts as unable to connect.
                If ex.Message.IndexOf("No web service found at", StringComparison.Ordinal) >= 0 OrElse _
                    ex.Message.IndexOf("Unauthorized", StringComparison.Ordinal) >= 0 OrElse _
                   ex.Message.IndexOf("Not Found", StringComparison.Ordinal) >= 0 Then Return True
            End If

            Return False
        End Function

        Private Function Execute_JobSpecificSection1(ByVal request As String, ByRef a1 As Long) As Model.GartaNiaDebug.ServiceTrace
            ' The trace records the current Execute_Job, the start time, the raw request text and
            ' the batch flag, so Execute_Job and Execute_Jobs must be set before this call.
            Dim serviceTrace As New Model.GartaNiaDebug.ServiceTrace(Me)
            serviceTrace.JobType = Execute_Job
            serviceTrace.PackageStart = Date.Now
            serviceTrace.Params = request
            serviceTrace.IsBatch = IsBatch

            ' a1 is ByRef, so the caller receives the counter reading as its start point for
            ' timing the call.
            Model.Provider.QueryPerformanceCounter(a1)
            Model.Provider.QueryPerformanceCounter(a1)
            Return serviceTrace
        End Function

        ''' <summary>
        ''' Adds result isOfficeAddin information to response string.
        ''' </summary>
        ''' <param name="response"></param>
        ''' <param name="isOfficeAddin"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Protected Function AddResultWithIsOfficeAddInfo(ByVal response As String, ByVal isOfficeAddin As Boolean) As String
            ' Add isOfficeAddin information to response.

            Dim doc As New System.Xml.XmlDocument
            ' With no resolver, loading the response cannot fetch external DTDs or entities.
            doc.XmlResolver = Nothing
            Try

                Dim elt As System.Xml.XmlElement
                ' The element and its single attribute share the name ISOFFICEADDIN_NAME, and the
                ' attribute value is Boolean.ToString, so "True" or "False".
                elt = doc.CreateElement(ISOFFICEADDIN_NAME)

                Dim attr As Xml.XmlAttribute = elt.OwnerDocument.CreateAttribute(ISOFFICEADDIN_NAME)
                attr = elt.Attributes.Append(attr)
                attr.Value = isOfficeAddin.ToString()

                If elt Is Nothing Then

                    doc = New System.Xml.XmlDocument

                    Dim eltRo As System.Xml.XmlElement = doc.CreateElement("object")
                    doc.AppendChild(eltRo)
                    Dim eltResponseBody As System.Xml.XmlElement = doc.CreateElement("responsebody")
                    eltResponseBody.InnerText = response
                    doc.ChildNodes(0).AppendChild(eltResponseBody)

                    Return doc.OuterXml
                End If

                ' A non-empty response is parsed and the element appended under its root node. An
                ' empty response gives a document whose only node is the new element.
                If response.Length > 0 Then
                    doc.LoadXml(response)
                    If doc.HasChildNodes Then
                        doc.ChildNodes(0).AppendChild(elt)
                    Else

                        doc.AppendChild(elt)


                    End If

                Else
                    doc.AppendChild(elt)
                End If
                Return doc.OuterXml

            Catch ex As Exception

            End Try

            ' Any failure, for example a response that is not well-formed XML, returns the
            ' response unchanged.
            Return response

        End Function

        Private Sub Execute_JobSpecificSection2(ByVal serviceTrace As Model.GartaNiaDebug.ServiceTrace, _
                                                ByRef ResponseString As String, ByVal job As Enums.Job)
            ' PackageLength is the raw length, taken before the server-info tail is trimmed below.
            serviceTrace.PackageLength = ResponseString.Length

            ' Only clients older than the named last version, compared up to the minor element,
            ' take the server length from ExtractResult.
            If AppVersion.Compare(ClientAppVersion, AppVersion.GetLastVersion(AppVersion.LastVersions.Ver1900), AppVersion.VersionElements.MinorVersion) < 0 Then
                Dim serverLengthResult As Long = ExtractResult(ResponseString, job)
                serviceTrace.ServerLength = serverLengthResult
            End If

            'extract serverInfo from response
            Dim serverInfo As ServerInfo = ExtractServerInfo(ResponseString)
            Dim serverVersion As AppVersion
            ' When server info is present, its length replaces any value set above, and its
            ' version is used for the comparison.
            If serverInfo IsNot Nothing Then
                'serverInfo object
                serviceTrace.ServerLength = serverInfo.ServerLengthResult
                serverVersion = AppVersion.Create(serverInfo.ServerVersion)
            End If

            ' The event fires at most once per ClientVersion assignment and only when versions
            ' differ up to the minor element. With no server info or no client version, it never
            ' fires.
            If NeedCompareClientAndServerVersions AndAlso serverVersion IsNot Nothing _
                    AndAlso ClientAppVersion IsNot Nothing _
                    AndAlso AppVersion.AreEquals(ClientAppVersion, serverVersion, AppVersion.VersionElements.MinorVersion) = False Then
                _NeedCompareClientAndServerVersions = False 'we trigger this event just once
                RaiseEvent ClientAndServerVersionsAreDifferent(Me, New Provider.ClientAndServerVersionsAreDifferentEventArgs(ClientAppVersion.StringVersion, serverVersion.StringVersion))
            End If

            'just in case check if both sections have been called
            'this is until we are chaging serverInfoResponse process
            Dim positionOf As Integer = ResponseString.IndexOf("|||serverLengthResult", StringComparison.Ordinal)

            ' The tail is cut from the marker onward. For example, "abc|||serverLengthResult…"
            ' becomes "abc". A marker at position 0 is not trimmed because the test is greater
            ' than zero.
            If positionOf > 0 Then
                ResponseString = ResponseString.Substring(0, positionOf)
            End If
        End Sub

    End Class
End Namespace

' Sends a job request to the remote service through a generated client and turns the raw reply
' into the string callers use. Execute_Execute settles which job to run against the stored
' Execute_Job and hands off to Execute_ExecuteWCF. That method picks the custom client (header
' with credentials and SID) when LoggedUserUsed is set, and the plain client otherwise. On
' single-job calls, the job-id and workflow-start blocks embedded in the reply are stripped before
' the reply is optionally base64-decoded and decompressed. Transport failures become
' WebServerOffline events that may re-run the call through RetryExecute or RetryExecuteBatch.
' Successful replies are checked for server exceptions, recorded in the ServiceTrace, timed, and
' cached or cleared for single jobs.
Imports GartaNia.Fundamentals.Exceptions
Imports System.ServiceModel
Imports GartaNia.Fundamentals.Common
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Objects
Imports GartaNia.Fundamentals.WebService
Imports GartaNia.Fundamentals.Model.Document
Imports GartaNia.Fundamentals.Model.Providers.Users
Imports System.Security.Principal
Imports GartaNia.Fundamentals.DataSource.BLOB
Imports GartaNia.Fundamentals.Objects.Settings
Imports GartaNia.Fundamentals.Model.GartaNiaDebug
Imports GartaNia.Fundamentals.WebServiceClient
Imports System.Xml
Imports GartaNia.Fundamentals.Model.CPR
Imports GartaNia.Workflow
Imports GartaNia.Fundamentals.Model.AppIntegration
Imports Newtonsoft.Json
Imports System.Security

Namespace Model.Providers.WebService
    Partial Public NotInheritable Class Provider
        Inherits Model.Provider

        ''' <summary>
        ''' Length limit for trace output. Execute_JobSpecificSection3 sends trace Xml to the debug
        ''' channel only when it is shorter than this, and the extended trace keeps at most the
        ''' first 2097150 characters of a reply of this length or more.
        ''' </summary>
        Public Const MAX_STRING_SIZE As Integer = 2097151
        ''' <summary>
        ''' Message used when a CommunicationException is not handled by a WebServerOffline
        ''' subscriber and its text matches neither account message; the original exception becomes
        ''' the inner exception.
        ''' </summary>
        Public Const COMMUNICATION_EXCEPTION_MESSAGE As String = "The web service call encountered a Communication exception"

        ''' <summary>
        ''' Finishes the timing begun for this call, using t1 as the start reading, and optionally
        ''' ships the trace Xml to the debug channel. t2 and freq are ByVal, so the counter readings
        ''' taken here stay local, and every failure is swallowed so tracing cannot fail the web
        ''' call.
        ''' </summary>
        Private Sub Execute_JobSpecificSection3(t1 As Long, t2 As Long, freq As Long, serviceTrace As ServiceTrace)
            QueryPerformanceCounter(t2)
            QueryPerformanceFrequency(freq)
            If Not (serviceTrace Is Nothing) Then
                Dim t As Long = t2 - t1
                ' A zero frequency makes the Double division infinite, and CLng of infinity
                ' throws; the empty Catch then leaves ServiceLength as it was.
                Try
                    ' Counter ticks are turned into milliseconds: with t1 = 1000, t2 = 6000 and
                    ' freq = 1000000, t is 5000 and ServiceLength becomes 5000 * 1000 / 1000000 =
                    ' 5.
                    serviceTrace.ServiceLength = CLng(CDbl(t * 1000) / CDbl(freq))
                Catch
                End Try
                serviceTrace.PackageFinish = DateTime.Now
            End If
            Dim z As String
            Dim msg As Object = Nothing
            Try
                If DebugMode AndAlso Not (serviceTrace Is Nothing) AndAlso Not String.IsNullOrEmpty(serviceTrace.Xml) Then
                    z = serviceTrace.Xml
                    ' Only Xml shorter than MAX_STRING_SIZE is sent; longer trace Xml goes
                    ' nowhere.
                    If z.Length < MAX_STRING_SIZE Then
                        DebugMessageProvider.Send(z, "GartaNiaDebug")
                    Else
                        msg = msg
                    End If
                End If
            Catch ex As Exception
            End Try

        End Sub


        ''' <summary>
        ''' Lifts a job number that the server appended between the JobId_begin and JobId_end
        ''' markers out of the reply. The marker block is removed from the ByRef responseString, and
        ''' responseJob is overwritten only when the text between the markers parses as an Integer.
        ''' </summary>
        Private Sub Execute_CheckRequestAndResponseJobs(ByVal requestJob As Job, ByRef responseString As String, ByRef responseJob As Job, ByVal request As String)
            Dim jobId_begin As String = "|||JobId_begin"
            Dim jobId_end As String = "|||JobId_end"
            ' Both markers are searched with ordinal comparison, so only an exact, case-matching
            ' marker is found.
            Dim startIndex As Integer = responseString.IndexOf(jobId_begin, StringComparison.Ordinal)
            Dim endIndex As Integer = responseString.IndexOf(jobId_end, StringComparison.Ordinal)
            If (startIndex >= 0) Then
                ' The substring starts at the begin marker and stops just before the end marker.
                ' Example: "abc|||JobId_begin42|||JobId_end" gives startIndex 3 and endIndex 19,
                ' so Substring(3, 16) is "|||JobId_begin42", which becomes "42" after the marker
                ' is removed.
                Dim r_Job As String = responseString.Substring(startIndex, endIndex - startIndex)
                r_Job = r_Job.Replace(jobId_begin, String.Empty)
                r_Job = r_Job.Replace(jobId_end, String.Empty)
                ' Removing the same span leaves "abc|||JobId_end" in the example, and the Replace
                ' that follows drops every remaining end marker, leaving "abc".
                responseString = responseString.Remove(startIndex, endIndex - startIndex)
                responseString = responseString.Replace(jobId_end, String.Empty)

                Dim j As Integer
                ' CType accepts any Integer, so a number with no matching Job member still becomes
                ' a Job value. A number that fails to parse leaves responseJob at the value the
                ' caller set.
                If Integer.TryParse(r_Job, j) Then
                    responseJob = CType(j, Job)
                End If
            End If
        End Sub

        ''' <summary>
        ''' Uses the same marker scheme as the job-id block, but for a WorkflowsToStart_begin/_end
        ''' block whose content is XML for a WorkflowStartItemList. A non-empty list raises
        ''' WorkflowNeedStarting. The serverLengthResult tail is trimmed only when this workflow
        ''' block was present.
        ''' </summary>
        Private Sub Execute_JobForWorkflowToStart(ByRef responseString As String)
            Dim start As String = "|||WorkflowsToStart_begin"
            Dim [stop] As String = "|||WorkflowsToStart_end"
            Dim index1 As Integer = responseString.IndexOf(start, StringComparison.Ordinal)
            Dim index2 As Integer = responseString.IndexOf([stop], StringComparison.Ordinal)
            If (index1 >= 0) Then
                Dim r_Job As String = responseString.Substring(index1, index2 - index1)
                r_Job = r_Job.Replace(start, String.Empty)
                r_Job = r_Job.Replace([stop], String.Empty)
                responseString = responseString.Remove(index1, index2 - index1)
                responseString = responseString.Replace([stop], String.Empty)

                ' FromXMLString receives only the text between the markers, with both markers
                ' already removed.
                Dim j As WorkflowStartItemList = WorkflowStartItemList.FromXMLString(r_Job)

                If j IsNot Nothing AndAlso j.Count > 0 Then
                    RaiseEvent WorkflowNeedStarting(j)
                End If

                ' LastIndexOf without a StringComparison argument uses culture-sensitive
                ' comparison, unlike the ordinal searches above. Everything from the last token
                ' onward is cut, so "data|||serverLengthResult123" becomes "data".
                Dim serverLengthToken As String = "|||serverLengthResult"
                Dim serverLengthIndex As Integer = responseString.LastIndexOf(serverLengthToken)
                If serverLengthIndex >= 0 Then
                    responseString = responseString.Substring(0, serverLengthIndex)
                End If
            End If
        End Sub
        ''' <param name="job">Работа настраиваемая</param>
        ''' <param name="request">Запрос для сервера</param>
        ''' <returns>Ответ от сервера</returns>
        Public Function Execute_Execute(ByVal job As Job,
                                        ByVal request As String, ByVal useProxy As Boolean, ByRef responseJob As Job) As String

            ' Undefined_Job means "use the job stored on the provider". Any other job is stored in
            ' Execute_Job first, so a later retry that passes Undefined_Job re-runs this same job.
            If Not job = GartaNia.Fundamentals.Enums.Job.Undefined_Job Then
                Execute_Job = job
            Else
                job = Execute_Job
            End If

            ' useProxy is passed on, but Execute_ExecuteWCF's retries call RetryExecute with it
            ' fixed to False.
            Return Execute_ExecuteWCF(job, request, useProxy, responseJob)
        End Function

        ''' <summary>
        ''' Re-runs a batch after the service clients are disposed. Execute_Jobs is set before the
        ''' call, and passing Undefined_Job makes Execute_Execute fall back to the stored
        ''' Execute_Job. The constant given for the ByRef responseJob is passed as a temporary copy,
        ''' so any job number the reply carries is discarded.
        ''' </summary>
        Private Function RetryExecuteBatch(jobs As String, request As String, Optional useProxy As Boolean = False) As String
            DisposeServiceClients()
            Track("RetryExecuteBatch Me.GartaNiaServiceClient = Nothing")
            Execute_Jobs = jobs
            Return Execute_Execute(Enums.Job.Undefined_Job, request, useProxy, Enums.Job.Undefined_Job)
        End Function

        ''' <summary>
        ''' Re-runs a single job after disposing the service clients. It goes straight to
        ''' Execute_ExecuteWCF without a proxy, and, as in the batch retry, the ByRef responseJob
        ''' result is discarded.
        ''' </summary>
        Private Function RetryExecute(job As Job, request As String) As String
            DisposeServiceClients()
            Track("RetryExecute Me.GartaNiaServiceClient = Nothing")
            Execute_Job = job
            Return Execute_ExecuteWCF(job, request, False, Enums.Job.Undefined_Job)
        End Function

        ''' <summary>
        ''' Performs one web call end to end. The call is dispatched by LoggedUserUsed, the reply is
        ''' decoded when needed, and exceptions are mapped to events or wrapped exceptions. Then the
        ''' response is checked for server errors, the trace is filled, and the job is cached or
        ''' cleared. Retries re-enter this method through RetryExecute or RetryExecuteBatch, so a
        ''' subscriber that keeps asking for Retry keeps recursing.
        ''' </summary>
        Public Function Execute_ExecuteWCF(ByVal job As Job,
                                           ByVal request As String, ByVal useProxy As Boolean, ByRef responseJob As Job) As String
            Dim t1 As Long
            Dim t2 As Long
            Dim freq As Long

            Track("Execute_ExecuteWCF, job = " & job.ToString & ", LoggedUserUsed =" & LoggedUserUsed.ToString)

            ' The trace is created before the admin check. t1 is handed on to
            ' Execute_JobSpecificSection3, which subtracts it from its own counter reading.
            Dim serviceTrace As ServiceTrace = Execute_JobSpecificSection1(request, t1)
            ' An administrator whose password is not set gets an empty reply without any service
            ' call, and responseJob simply echoes the requested job.
            If (_IsAdmin = True And _AdministratorLogonResult = AdministratorLogonResult.PasswordNotSet) Then
                responseJob = job
                Return String.Empty
            End If

            Dim responseString As String = ""
            Dim wasExecutedRetry As Boolean = False
            Try
                ' responseJob starts as the requested job, so it changes only when the reply
                ' carries a JobId block.
                responseJob = job
                If LoggedUserUsed Then
                    Execute_PerformCustomWCFCall(job, request, responseString, serviceTrace, responseJob)
                Else
                    Execute_PerformWCFCall(job, request, responseString, serviceTrace, responseJob)
                End If
                ' For logged-user jobs that may carry very large payloads, the local request copy
                ' is emptied and a collection is forced to free memory before decompression.
                ' Exceptions from the call come earlier, so retries still get the full request;
                ' the later ParseExceptionInResponse call receives the empty one.
                If MaxLengthExceedPossible(job) Then
                    request = ""
                    GC.Collect()
                End If

                ' Without a logged user the reply is always considered for decompression; with
                ' one, only when ResponseIsNotCompressed says it is compressed.
                Dim mustDeCompress = True
                If LoggedUserUsed Then
                    mustDeCompress = Not ResponseIsNotCompressed(job)
                End If

                If mustDeCompress Then
                    Dim isDocumentSentInThisJob = IsDocumentSentInJob(job)
                    Dim isBase64Response As Boolean
                    ' Jobs that send a document are taken as base64 without inspecting the reply;
                    ' all others depend on IsBase64String.
                    If isDocumentSentInThisJob Then
                        isBase64Response = True
                    Else
                        isBase64Response = IsBase64String(responseString)
                    End If
                    'Получаем GUID ИЛИ Номер задачи или
                    'Улавливаем, что строка нужно иметь в виду.
                    Dim isGuid = responseString.ToLowerInvariant()
                    ' The lower-cased copy is used only for the checks below; responseString keeps
                    ' its original case.
                    Dim isNumberStr = responseString
                    Dim isNumber As Double = 0
                    ' NumberStyles.Any with the invariant culture accepts forms such as "42",
                    ' "-3.5" or "1,000", so any numeric reply is left undecoded.
                    Dim isNumberTmp As Boolean = Double.TryParse(isNumberStr, System.Globalization.NumberStyles.Any, System.Globalization.CultureInfo.InvariantCulture, isNumber)
                    ' Replies that are "true" in any case, numeric, or that begin with "<object>"
                    ' or "<exception>" (case-insensitively, because of the lower-cased copy) are
                    ' returned as they are. Only the remaining base64 replies are decoded.
                    If isBase64Response AndAlso isGuid <> "true" AndAlso Not isNumberTmp AndAlso Not isGuid.StartsWith("<object>", StringComparison.Ordinal) AndAlso Not isGuid.StartsWith("<exception>", StringComparison.Ordinal) Then
                        Try
                            ' The base64 text is turned into bytes, decompressed and turned back
                            ' into a string. If any step throws, the empty Catch keeps the
                            ' undecoded reply.
                            responseString = CompressWrapper.ByteArrayToString(CompressWrapper.DeCompressBytes(System.Convert.FromBase64String(responseString), 1))
                        Catch ex As Exception
                        End Try
                    End If
                End If

            Catch ex As ProtocolException
                ' A protocol failure is handed to ParseServerExceptionAndRaiseEvent, and whatever
                ' responseString holds afterwards is returned at once, skipping decoding, tracing
                ' and caching.
                Track("ProtocolException = " + ex.ToString())
                ParseServerExceptionAndRaiseEvent(responseString, ex, wasExecutedRetry, job, request)
                Return responseString
            Catch ex As EndpointNotFoundException
                Track(ex.ToString())
                ' An "unable to connect" failure gets the same treatment as a protocol failure.
                ' Any other missing endpoint goes through the offline event.
                If IsExceptionUnableConnectToRemoteServer(ex) Then
                    ParseServerExceptionAndRaiseEvent(responseString, ex, wasExecutedRetry, job, request)
                    Return responseString
                Else
                    Dim offlineEventArgs As New WebServerOfflineEventArgs()
                    Dim e As New SystemException(ex.Message, ex)
                    If WebServerOfflineEventAllowed Then
                        RaiseEvent WebServerOffline(Me, offlineEventArgs, e)
                    End If
                    ' Handled with Retry re-runs the call. Handled without Retry leaves the Catch
                    ' and continues to the response checks with the reply still empty. Not handled
                    ' throws a wrapped exception.
                    If offlineEventArgs.Handled Then
                        If offlineEventArgs.Retry Then
                            If IsBatch Then
                                Track("Trying to ReExecute Batch")
                                Return RetryExecuteBatch(Execute_Jobs, request)
                            Else
                                Track("Trying to Execute job")
                                Return RetryExecute(job, request)
                            End If
                        End If
                    Else
                        Throw New Exception("The web service call encountered an exception", ex)
                    End If
                End If

            Catch ex As System.Net.Http.HttpRequestException
                ' Same handling as EndpointNotFoundException, for failures raised by the HTTP
                ' client stack.
                Track(ex.ToString())
                If IsExceptionUnableConnectToRemoteServer(ex) Then
                    ParseServerExceptionAndRaiseEvent(responseString, ex, wasExecutedRetry, job, request)
                    Return responseString
                Else
                    Dim offlineEventArgs As New WebServerOfflineEventArgs()
                    Dim e As New SystemException(ex.Message, ex)
                    If WebServerOfflineEventAllowed Then
                        RaiseEvent WebServerOffline(Me, offlineEventArgs, e)
                    End If
                    If offlineEventArgs.Handled Then
                        If offlineEventArgs.Retry Then
                            If IsBatch Then
                                Track("Trying to ReExecute Batch")
                                Return RetryExecuteBatch(Execute_Jobs, request)
                            Else
                                Track("Trying to Execute job")
                                Return RetryExecute(job, request)
                            End If
                        End If
                    Else
                        Throw New Exception("The web service call encountered an exception", ex)
                    End If
                End If
            Catch ex As CommunicationException
                ' In WCF, ProtocolException and EndpointNotFoundException derive from
                ' CommunicationException. Their Catch blocks above must therefore stay first, or
                ' this block would take them.
                Track(ex.ToString())
                Dim offlineEventArgs As New WebServerOfflineEventArgs()
                Dim e As New SystemException(ex.Message, ex)
                If WebServerOfflineEventAllowed Then
                    RaiseEvent WebServerOffline(Me, offlineEventArgs, e)
                End If
                If offlineEventArgs.Handled Then
                    If offlineEventArgs.Retry Then
                        If IsBatch Then
                            Track("Trying to ReExecute Batch")
                            Return RetryExecuteBatch(Execute_Jobs, request)
                        Else
                            Track("Trying to Execute job")
                            Return RetryExecute(job, request)
                        End If
                    End If
                Else
                    ' The attempts-exceeded and account-blocked messages are rethrown with the
                    ' server text as the message and no inner exception, so callers can read the
                    ' text directly.
                    If ex.Message.Contains(MAXIMUM_ATTEMPTS_EXCEED_EXCEPTION_MESSAGE) _
                        OrElse ex.Message.Contains(THIS_ACCOUNT_HAS_BEEN_BLOCKED_EXCEPTION_MESSAGE) Then
                        Throw New Exception(ex.Message)
                    Else
                        Throw New Exception(COMMUNICATION_EXCEPTION_MESSAGE, ex)
                    End If
                End If

            Catch ex As TimeoutException
                Track(ex.ToString())
                ' While a conversion job runs, a timeout skips the offline event and surfaces as a
                ' ServerException built from a WebException that wraps the timeout.
                If IsConversionJobExecuted Then
                    Dim timeoutEx = New System.Net.WebException("The operation has timed out.", ex)
                    Dim newEx As New ExceptionObject(timeoutEx)
                    Throw New GartaNia.Fundamentals.WebService.ServerException(newEx)
                Else
                    Dim offlineEventArgs As New WebServerOfflineEventArgs()
                    If WebServerOfflineEventAllowed Then
                        RaiseEvent WebServerOffline(Me, offlineEventArgs, ex)
                    End If
                    If offlineEventArgs.Handled Then
                        If offlineEventArgs.Retry Then
                            If IsBatch Then
                                Track("Trying to ReExecute Batch")
                                Return RetryExecuteBatch(Execute_Jobs, request)
                            Else
                                Track("Trying to Execute job")
                                Return RetryExecute(job, request)
                            End If
                        End If
                    Else
                        Throw New Exception("The web service call encountered a TimeOut exception", ex)
                    End If
                End If

            Catch ex As System.Net.WebException
                ' A WebException gets no "unable to connect" check; it always goes through the
                ' offline event, with the original exception as the event's argument.
                Track(ex.ToString())
                Dim offlineEventArgs As New WebServerOfflineEventArgs()
                If WebServerOfflineEventAllowed Then
                    RaiseEvent WebServerOffline(Me, offlineEventArgs, ex)
                End If
                If offlineEventArgs.Handled Then
                    If offlineEventArgs.Retry Then
                        If IsBatch Then
                            Track("Trying to ReExecute Batch")
                            Return RetryExecuteBatch(Execute_Jobs, request)
                        Else
                            Track("Trying to Execute job")
                            Return RetryExecute(job, request)
                        End If
                    End If
                Else
                    Throw New Exception("The web service call encountered an exception", ex)
                End If

            Catch ex As GartaNia.Fundamentals.Exceptions.User.UserLicenseExceeded
                ' When a subscriber handles the license event, no exception is thrown and
                ' execution continues to the response checks with whatever responseString holds.
                Track("UserLicenseExceededException = " + ex.ToString())
                Dim args As New UserLicenseExceededEventArgs(ex)
                RaiseEvent UserLicenseExceeded(Me, args)
                If args.Handled = False Then
                    Throw New Exception("The web service call encountered an license exception", ex)
                End If

            Catch ex As ObjectIsUsed
                ' As with the license case, a handled ObjectIsUsed event lets the call continue to
                ' the response checks instead of throwing.
                Track("ObjectIsUsedException = " + ex.ToString())
                Dim args As New Provider.ObjectIsUsedExceptionOccuredEventArgs(ex)
                RaiseEvent ObjectIsUsedExceptionOccured(Me, args)
                If args.Handled = False Then
                    Throw New Exception("The web service call encountered an ObjectIsUsed exception", ex)
                End If
            End Try

            ParseExceptionInResponse(responseString, wasExecutedRetry, job, request)
            ' If wasExecutedRetry is True at this point, the raw response is returned. Tracing, caching and
            ' cache clearing are all skipped.
            If wasExecutedRetry Then
                Return responseString
            End If

            ' Runs only when no retry took place, after the general check above, and applies
            ' job-specific parsing of errors carried inside the reply.
            Execute_ParseExceptionInResponse(responseString, job)

            Try
                ' The reply length is always recorded. The reply text itself is kept only in
                ' extended debug mode, cut to 2097150 characters when it reaches MAX_STRING_SIZE.
                ' If recording fails, the trace gets a fixed error string instead.
                serviceTrace.ResponceStringLength = responseString.Length
                If DebugExtendedMode Then
                    serviceTrace.ResponceString = If(responseString.Length >= MAX_STRING_SIZE, responseString.Substring(0, 2097150), responseString)
                Else
                    serviceTrace.ResponceString = "Please run 'gartania.exe /debug /debugExtended' to get response xml data"
                End If
            Catch ex As Exception
                Track(" ServiceTrace Exception = " & ex.ToString)
                serviceTrace.ResponceString = "Responce parse error"
            End Try

            ' Timing ends only after decoding and parsing, so ServiceLength covers the whole call,
            ' not just the network round trip.
            Execute_JobSpecificSection3(t1, t2, freq, serviceTrace)

            ' Caching and cache clearing apply to single jobs only, so a batch run never saves or
            ' clears a cached string here.
            If Not IsBatch AndAlso IsCachedJob(job) Then
                SaveString(job, responseString)
            End If

            ' A job that is both cached and cache-clearing has its reply saved first and the cache
            ' cleared afterwards.
            If Not IsBatch AndAlso IsClearCacheJob(job) Then
                ClearCache(job)
            End If

            Return responseString
        End Function

#Region "Response Vars"
        ''' <summary>
        ''' Builds the header and timeout for a call without logged-user credentials and sends it
        ''' through GartaNiaServiceClient. Results come back through the ByRef responseString,
        ''' responseJob and serviceTrace; Execute_ExecuteWCF does not use the return value.
        ''' </summary>
        Public Function Execute_PerformWCFCall(ByVal job As Enums.Job, ByVal request As String,
                                               ByRef responseString As String, ByRef serviceTrace As ServiceTrace, ByRef responseJob As Job) As String
            Track("Enter Execute_PerformWCFCall")
            Dim sendTimeOut As TimeSpan
            'Need Decouple?
            If IsNeedDecupleTimeOut(job) Then
                ' Jobs picked by IsNeedDecupleTimeOut get DecupleWebServiceTimeoutSeconds, and all
                ' others get WebServiceTimeoutSeconds.
                sendTimeOut = TimeSpan.FromSeconds(DecupleWebServiceTimeoutSeconds)
            Else
                Track("Set SendTimeout")
                sendTimeOut = TimeSpan.FromSeconds(WebServiceTimeoutSeconds)
            End If

            Dim webServiceHeader As New GartaNia.Fundamentals.Objects.Soap.GartaNiaSoapHeader
            webServiceHeader.InstanceGUID = Session.Guid.ToString()

            ' InstanceTouch is sent at most once per ten minutes per session, because LastUsed
            ' moves only when a touch is sent. With LastUsed at minute 0, a call at minute 11
            ' touches and sets LastUsed to 11, and a call at minute 15 does not touch.
            If Session.LastUsed.AddMinutes(10) < DateTime.Now Then
                webServiceHeader.InstanceTouch = True
                Session.LastUsed = DateTime.Now
            End If

            ' The request is rewritten before sending for both batch and single calls. Because
            ' request is ByVal, the caller's string is untouched.
            request = AddResultWithIsOfficeAddInfo(request, IsOfficeAddin)

            If IsBatch Then
                Track("Execute_PerformWCFCall. isBatch")
                ' Header fields left null or at their default are dropped from the JSON, so
                ' InstanceTouch is sent only when it was set above.
                Dim jsonSettings As New JsonSerializerSettings() With {
                    .NullValueHandling = NullValueHandling.Ignore,
                    .DefaultValueHandling = DefaultValueHandling.Ignore
                }
                ' A batch sends the stored Execute_Jobs and gets no marker stripping. The trace
                ' step sees Undefined_Job.
                responseString = GartaNiaServiceClient.ExecuteBatch(JsonConvert.SerializeObject(webServiceHeader, jsonSettings), Execute_Jobs, request, sendTimeOut)
                Execute_JobSpecificSection2(serviceTrace, responseString, Enums.Job.Undefined_Job)
            Else
                Track("Execute_PerformWCFCall. NOT isBatch")
                Dim jsonSettings As New JsonSerializerSettings() With {
                    .NullValueHandling = NullValueHandling.Ignore,
                    .DefaultValueHandling = DefaultValueHandling.Ignore
                }
                ' The request sends the job argument, not the provider's Execute_Job, which another
                ' thread's call on the same provider may have set meanwhile.
                responseString = GartaNiaServiceClient.Execute(JsonConvert.SerializeObject(webServiceHeader, jsonSettings), job, request, sendTimeOut)
                Track("GOT Execute_PerformWCFCall response")
                ' The order matters: the job-id block is removed first, then the workflow block
                ' and the serverLengthResult tail, so Execute_JobSpecificSection2 sees the cleaned
                ' reply.
                Execute_CheckRequestAndResponseJobs(job, responseString, responseJob, request)
                Track("Execute_CheckRequestAndResponseJobs")
                Execute_JobForWorkflowToStart(responseString)
                Track("Execute_JobForWorkflowToStart")
                Execute_JobSpecificSection2(serviceTrace, responseString, job)
                Track("Execute_JobSpecificSection2")
            End If
        End Function

        ''' <summary>
        ''' Same flow as Execute_PerformWCFCall, but through the custom client, with username,
        ''' password and Windows SID added to the header.
        ''' </summary>
        Public Function Execute_PerformCustomWCFCall(ByVal job As Enums.Job, ByVal request As String,
                                               ByRef responseString As String, ByRef serviceTrace As ServiceTrace, ByRef responseJob As Job) As String

            Dim sendTimeOut As TimeSpan
            'Need Decouple?
            If IsNeedDecupleTimeOut(job) Then
                sendTimeOut = TimeSpan.FromSeconds(DecupleWebServiceTimeoutSeconds)
            Else
                sendTimeOut = TimeSpan.FromSeconds(WebServiceTimeoutSeconds)
            End If

            Dim webServiceHeader As New GartaNia.Fundamentals.Objects.Soap.GartaNiaSoapHeader
            webServiceHeader.InstanceGUID = Session.Guid.ToString()
            ' Credentials from the shared online provider, when one exists, take priority over
            ' this provider's own.
            If (Provider.SharedOnlineProvider IsNot Nothing) Then
                webServiceHeader.Username = Provider.SharedOnlineProvider.UserName
                webServiceHeader.Password = Provider.SharedOnlineProvider.Password
            Else
                webServiceHeader.Username = Me.UserName
                webServiceHeader.Password = Me.Password
            End If
            ' The SID of the current Windows identity is sent with every custom call. Where the
            ' runtime cannot give it (Mono), the SID is left unset and the call goes on.
            Try
                webServiceHeader.SID = WindowsIdentity.GetCurrent().User.Value
            Catch ex As Exception When TypeOf ex Is NotImplementedException OrElse TypeOf ex Is PlatformNotSupportedException
            End Try

            If Session.LastUsed.AddMinutes(10) < DateTime.Now Then
                webServiceHeader.InstanceTouch = True
                Session.LastUsed = DateTime.Now
            End If

            request = AddResultWithIsOfficeAddInfo(request, IsOfficeAddin)
            If IsBatch Then
                Dim jsonSettings As New JsonSerializerSettings() With {
                    .NullValueHandling = NullValueHandling.Ignore,
                    .DefaultValueHandling = DefaultValueHandling.Ignore
                }
                responseString = GartaNiaCustomServiceClient.ExecuteBatchWithAuthentication(JsonConvert.SerializeObject(webServiceHeader, jsonSettings), Execute_Jobs, request, sendTimeOut)
                Execute_JobSpecificSection2(serviceTrace, responseString, Enums.Job.Undefined_Job)
            Else
                ' .NET 4.7 supports these protocols
                System.Net.ServicePointManager.SecurityProtocol = System.Net.ServicePointManager.SecurityProtocol Or System.Net.SecurityProtocolType.Tls12
                Dim jsonSettings As New JsonSerializerSettings() With {
                    .NullValueHandling = NullValueHandling.Ignore,
                    .DefaultValueHandling = DefaultValueHandling.Ignore
                }
                responseString = GartaNiaCustomServiceClient.ExecuteWithAuthentication(JsonConvert.SerializeObject(webServiceHeader, jsonSettings), job, request, sendTimeOut)
                Execute_CheckRequestAndResponseJobs(job, responseString, responseJob, request)
                Execute_JobForWorkflowToStart(responseString)
                Execute_JobSpecificSection2(serviceTrace, responseString, job)
            End If
        End Function
#End Region

#Region "Private Need's"

        ''' <summary>
        ''' Decides whether a job gets the longer decouple timeout. result is only ever set to True,
        ''' so the logged-user list below can add jobs but never remove one chosen by the first
        ''' Select.
        ''' </summary>
        Private Function IsNeedDecupleTimeOut(ByVal job As Enums.Job) As Boolean
            Dim result As Boolean = False
            Select Case job
                Case Enums.Job.Document_CreateSearchIndexBatch,
                     Enums.Job.Signature_GetSignatureData,
                     Enums.Job.Settings_SetConversionSettings,
                     Enums.Job.Category_OperationsWithDocumentCategory,
                     Enums.Job.Document_GetCurrentVersionPage,
                     Enums.Job.Document_FinishDocumentEditing,
                     Enums.Job.Document_LockDocument,
                     Enums.Job.Document_UnLockDocument,
                     Enums.Job.Document_Save_AfterSaveUXEvent
                    result = True
                Case Else
                    ' The Cpr check relies on enum order: every Job whose value lies between
                    ' Cpr_Get_CprScheduleList and Cpr_CloneCprSchedule, inclusive, qualifies.
                    If (job >= Enums.Job.Cpr_Get_CprScheduleList AndAlso job <= Enums.Job.Cpr_CloneCprSchedule) OrElse
                        job = Enums.Job.LicenseServer_GetFeature OrElse
                        job = Enums.Job.LicenseServer_MakeReservation OrElse
                        job = Enums.Job.LicenseServer_GetReservationToken OrElse
                        job = Enums.Job.LicenseServer_ReleaseReservation OrElse
                        job = Enums.Job.LicenseParser_Request OrElse
                        job = Enums.Job.Workflow_WorkflowProcessRequest OrElse
                        job = Enums.Job.Parser_ChangingDocType OrElse
                        job = Enums.Job.ConverterQueue_Add OrElse
                        job = Enums.Job.AzureBlobStorage_CopyBlobs OrElse
                        job = Enums.Job.Category_LockCapturedContract OrElse
                        job = Enums.Job.Category_CopyCategoryPermissions OrElse
                        job = Enums.Job.Category_GetCategoryAttributesForDocumentList OrElse
                        job = Enums.Job.Category_GetCategoryAttributeGroups_v4 OrElse
                        job = Enums.Job.Document_CopyExpressKeys OrElse
                        job = Enums.Job.Document_GetLockedDocumentsListState OrElse
                        job = Enums.Job.Document_GetAttributeConfigurations OrElse
                        job = Enums.Job.Category_GetLegacyPermissions OrElse
                        job = Enums.Job.UserPermission_GetAllPermissions OrElse
                        job = Enums.Job.Document_GetCurrentVersionPage OrElse
                        job = Enums.Job.AppIntegration_GetEncryptedLoginResults OrElse
                        job = Enums.Job.AppIntegration_GetSsoSettings OrElse
                        job = Enums.Job.DocumentReports_GetDocumentReportsFromWorkspace OrElse
                        job = Enums.Job.WorkspaceReports_GetWorkspaceReportsForUser OrElse
                        job = Enums.Job.WorkspaceReports_SaveReportTasksCount OrElse
                        job = Enums.Job.Document_Save OrElse
                        job = Enums.Job.Document_ClearThumbs OrElse
                        job = Enums.Job.Document_Preview_Cache OrElse
                        job = Enums.Job.Document_TriggerAccessEvent OrElse
                        job = Enums.Job.SecurityImprovement_SetResult OrElse
                        job = Enums.Job.Task_GetTaskRelatedObjects OrElse
                        job = Enums.Job.Task_AttachFromMultipleSources OrElse
                        job = Enums.Job.Task_AttachFromMultipleSourcesSave OrElse
                        job = Enums.Job.Task_GetCreatorSuggestionList OrElse
                        job = Enums.Job.Task_GetAssigneeSuggestionList OrElse
                        job = Enums.Job.Update_GetUpdateInfo OrElse
                        job = Enums.Job.Settings_UpdateGartaNia OrElse
                        job = Enums.Job.Framework_ReconvertFrameworkSignatureAsJSON OrElse
                        job = Enums.Job.Framework_ReconvertWorkflowFrameworkDocument OrElse
                        job = Enums.Job.AppWorkSpaces_GetWorkspacePageInfo OrElse
                        job = Enums.Job.Category_MoveCategoryRecord OrElse
                        job = Enums.Job.Category_MoveCategoryRecordsToRootAndDeleteTheirParent OrElse
                        job = Enums.Job.Framework_GetFrameworkSublistInfoForCapturedContract OrElse
                        job = Enums.Job.Document_LockCapturedContract OrElse
                        job = Enums.Job.Category_ReconvertCapturedContractIfNeeded OrElse
                        job = Enums.Job.Category_GetCaseList OrElse
                        job = Enums.Job.Settings_GetClassificationPredictLimits OrElse
                        job = Enums.Job.Events_GetEvent OrElse
                        job = Enums.Job.Download_Convert_Live_Documents_DisplaySetting OrElse
                        job = Enums.Job.Contract_GetLastWorkflowApprovalInfo Then
                        result = True
                    End If
            End Select

            'if not logged from client, then used default timetout send timeout :(
            If LoggedUserUsed Then
                Select Case job
                    Case Enums.Job.LicenseServer_GetFeature,
                         Enums.Job.LicenseServer_MakeReservation,
                         Enums.Job.LicenseServer_GetReservationToken,
                         Enums.Job.LicenseServer_ReleaseReservation,
                         Enums.Job.Document_ConversionFiles,
                         Enums.Job.Document_CheckConversionSettingsOnPageLimit,
                         Enums.Job.Document_CopyDocument,
                         Enums.Job.Document_SaveDocumentsWithWorkflowStarting,
                         Enums.Job.Document_UploadNewDocumentsWithAutoIndex,
                         Enums.Job.Document_ClearDocumentFromCache,
                         Enums.Job.Document_UploadNewDocumentsWithAutoIndexSaveAs,
                         Enums.Job.Document_UploadVersionNewDocumentsWithAutoIndex,
                         Enums.Job.Document_UploadVersionNewDocumentsWithAutoIndexSaveAs,
                         Enums.Job.OCR_UseOCRConversion,
                         Enums.Job.OCR_CreateOCRJobForDocumentList,
                         Enums.Job.OCR_OCR_CreateOCRJobForCategory,
                         Enums.Job.AppWorkspaces_CaptureContract,
                         Enums.Job.Document_LockCapturedContract
                        result = True
                    Case Else
                        ' nothing
                End Select
            End If

            Return result
        End Function

        ''' <summary>
        ''' Lists logged-user jobs whose replies are decoded as base64 without running
        ''' IsBase64String on them. Without a logged user it always returns False.
        ''' </summary>
        Private Function IsDocumentSentInJob(ByVal job As Job) As Boolean
            Dim result As Boolean = False
            If LoggedUserUsed Then
                Select Case job
                    Case Enums.Job.Document_FinishDocumentEditing,
                         Enums.Job.Document_LockDocument,
                         Enums.Job.Document_UnLockDocument,
                         Enums.Job.Document_Save_AfterSaveUXEvent,
                         Enums.Job.Document_Save_AfterSaveUXEventForMacros
                        result = True
                    Case Else
                        ' nothing
                End Select
            End If
            Return result
        End Function

        ''' <summary>
        ''' Lists logged-user jobs whose payloads may be very large, for which Execute_ExecuteWCF
        ''' empties the request copy and forces a collection. Without a logged user it always
        ''' returns False.
        ''' </summary>
        Private Function MaxLengthExceedPossible(ByVal job As Job) As Boolean
            Dim result As Boolean = False
            If LoggedUserUsed Then
                Select Case job
                    Case Enums.Job.Document_ConversionFiles,
                         Enums.Job.Document_CheckConversionSettingsOnPageLimit,
                         Enums.Job.Document_CopyDocument,
                         Enums.Job.Document_CheckLocalBlobCreateTimeForNewPageBlobs,
                         Enums.Job.Document_SaveDocumentsWithWorkflowStarting,
                         Enums.Job.Document_UploadNewDocumentsWithAutoIndex,
                         Enums.Job.Document_UploadNewDocumentsWithAutoIndexSaveAs,
                         Enums.Job.Document_UploadVersionNewDocumentsWithAutoIndex,
                         Enums.Job.Document_UploadVersionNewDocumentsWithAutoIndexSaveAs,
                         Enums.Job.OCR_UseOCRConversion,
                         Enums.Job.OCR_CreateOCRJobForDocumentList,
                         Enums.Job.OCR_OCR_CreateOCRJobForCategory,
                         Enums.Job.AppWorkspaces_CaptureContract
                        result = True
                    Case Else
                        ' nothing
                End Select
            End If
            Return result
        End Function

#End Region

    End Class

End Namespace

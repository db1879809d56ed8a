' Static gateway through which workflow code calls the server over SOAP. Set WebServiceUrl, or
' CustomWebServiceUrl, before the first call. Every public method uses the custom client when
' CustomWebServiceUrl is non-empty and the standard client otherwise. Each client is built on
' first access from the "ServiceSoap" binding configuration, with raised quotas and a 60-second
' send timeout, and then cached, so later URL changes are ignored. Most methods catch failures and
' return False or nothing, but LoadRunningNewInstance lets exceptions through and
' ExecuteAtomicActivity throws when the server reports failure.
Imports System.ServiceModel
Imports System.ServiceModel.Channels
Imports System.ServiceModel.Description
Imports GartaNia.Workflow.Common.GartaNiaCustomWebServer
Imports GartaNia.Workflow.Common.GartaNiaWebService
Imports System.Security.Principal
Imports GartaNia.Workflow.ActivitiesV1
Imports GartaNia.Functions.EventViewerLog
Imports System.IO
Imports System.Reflection

Public Class SharedGartaNiaWebService
    ''' <summary>
    ''' Read only when a client is first built. A non-empty custom URL routes every call to the
    ''' custom client.
    ''' </summary>
    Public Shared WebServiceUrl As String
    Public Shared CustomWebServiceUrl As String

    ''' <summary>
    ''' The WebService getter overwrites these when it builds the standard client, so values
    ''' assigned beforehand are not used by it.
    ''' </summary>
    Public Shared EndpointAddress As EndpointAddress = Nothing
    Public Shared Binding As Binding = Nothing

    ''' <summary>
    ''' Likewise replaced by the CustomWebService getter on its first build.
    ''' </summary>
    Public Shared CustomEndpointAddress As EndpointAddress = Nothing
    Public Shared CustomBinding As Binding = Nothing

    ''' <summary>
    ''' Both getters turn this into a SendTimeout of one minute.
    ''' </summary>
    Private Shared ReadOnly Property WebServiceTimeoutSeconds() As Integer
        Get
            Return 60
        End Get
    End Property

    ''' <summary>
    ''' Stays Nothing until a client is first built. Each client build replaces it, so building the
    ''' second client replaces the session created for the first.
    ''' </summary>
    Private Shared _Session As Global.GartaNia.Fundamentals.Model.Session.WebServiceSession
    Public Shared ReadOnly Property Session() As Global.GartaNia.Fundamentals.Model.Session.WebServiceSession
        Get
            Return _Session
        End Get
    End Property

    Private Shared ReadOnly Property CustomWebService() As WebServiceSoapClient
        Get
            ' The named binding constructor reads the "ServiceSoap" section from application
            ' configuration, so that section must exist, and EndpointAddress throws if the URL is
            ' Nothing.
            If _CustomWebService Is Nothing Then

                _Session = Global.GartaNia.Fundamentals.Model.Session.WebServiceSession.Create()

                CustomBinding = New BasicHttpBinding("ServiceSoap")
                CustomEndpointAddress = New EndpointAddress(CustomWebServiceUrl)

                _CustomWebService = New WebServiceSoapClient(CustomBinding, CustomEndpointAddress)

                _CustomWebService.Endpoint.Binding.SendTimeout = TimeSpan.FromSeconds(WebServiceTimeoutSeconds)

                ' With every reader quota and size at Integer.MaxValue, large serialized payloads
                ' pass. Buffered mode requires MaxBufferSize to equal MaxReceivedMessageSize,
                ' which this keeps.
                DirectCast(_CustomWebService.Endpoint.Binding, BasicHttpBinding).ReaderQuotas.MaxStringContentLength = Integer.MaxValue
                DirectCast(_CustomWebService.Endpoint.Binding, BasicHttpBinding).ReaderQuotas.MaxArrayLength = Integer.MaxValue
                DirectCast(_CustomWebService.Endpoint.Binding, BasicHttpBinding).ReaderQuotas.MaxDepth = Integer.MaxValue
                DirectCast(_CustomWebService.Endpoint.Binding, BasicHttpBinding).ReaderQuotas.MaxBytesPerRead = Integer.MaxValue
                DirectCast(_CustomWebService.Endpoint.Binding, BasicHttpBinding).MaxReceivedMessageSize = Integer.MaxValue
                DirectCast(_CustomWebService.Endpoint.Binding, BasicHttpBinding).MaxBufferSize = Integer.MaxValue

                ' A URL starting with https in any letter case switches to transport security.
                ' Other URLs keep the configured mode.
                If CustomWebServiceUrl.ToLower.StartsWith("https") Then
                    DirectCast(_CustomWebService.Endpoint.Binding, BasicHttpBinding).Security.Mode = BasicHttpSecurityMode.Transport
                End If

                ' The custom client allows anonymous impersonation, whereas the standard client
                ' sets None.
                _CustomWebService.ClientCredentials.Windows.AllowedImpersonationLevel = TokenImpersonationLevel.Anonymous
            End If
            Return _CustomWebService
        End Get
    End Property

    ''' <summary>
    ''' Built the same way as CustomWebService but for the standard endpoint. Assigning Nothing
    ''' through the setter makes the next access build a fresh client from the current
    ''' WebServiceUrl.
    ''' </summary>
    Private Shared Property WebService() As ServiceSoapClient
        Get
            If _WebService Is Nothing Then

                _Session = Global.GartaNia.Fundamentals.Model.Session.WebServiceSession.Create()

                Binding = New BasicHttpBinding("ServiceSoap")
                EndpointAddress = New EndpointAddress(WebServiceUrl)

                _WebService = New ServiceSoapClient(Binding, EndpointAddress)

                _WebService.Endpoint.Binding.SendTimeout = TimeSpan.FromSeconds(WebServiceTimeoutSeconds)

                DirectCast(_WebService.Endpoint.Binding, BasicHttpBinding).ReaderQuotas.MaxStringContentLength = Integer.MaxValue
                DirectCast(_WebService.Endpoint.Binding, BasicHttpBinding).ReaderQuotas.MaxArrayLength = Integer.MaxValue
                DirectCast(_WebService.Endpoint.Binding, BasicHttpBinding).ReaderQuotas.MaxDepth = Integer.MaxValue
                DirectCast(_WebService.Endpoint.Binding, BasicHttpBinding).ReaderQuotas.MaxBytesPerRead = Integer.MaxValue
                DirectCast(_WebService.Endpoint.Binding, BasicHttpBinding).MaxReceivedMessageSize = Integer.MaxValue
                DirectCast(_WebService.Endpoint.Binding, BasicHttpBinding).MaxBufferSize = Integer.MaxValue

                If WebServiceUrl.ToLower.StartsWith("https") Then
                    DirectCast(_WebService.Endpoint.Binding, BasicHttpBinding).Security.Mode = BasicHttpSecurityMode.Transport
                End If

                _WebService.ClientCredentials.Windows.AllowedImpersonationLevel = TokenImpersonationLevel.None
            End If
            Return _WebService
        End Get
        Set(ByVal value As ServiceSoapClient)
            _WebService = value
        End Set
    End Property


    Private Shared _CustomWebService As WebServiceSoapClient
    Private Shared _WebService As ServiceSoapClient


    'Custom activities
    Public Shared Function ExecuteAtomicActivity(ByVal workflowInstanceId As String, ByVal eventNumber As Integer, ByVal serializedActivityData As String, ByRef serverResult As String) As Boolean
        ' There are two failure channels. Transport or deserialization errors are logged and
        ' return False, while a reply the server marks unsuccessful throws outside the Try.
        ' serverResult first holds the raw reply and then its ResultString, so if deserialization
        ' fails the caller sees the raw text.
        Dim wrapper As ResultDataWrapper
        Try
            If String.IsNullOrEmpty(CustomWebServiceUrl) Then
                serverResult = WebService.ExecuteAtomicActivity(workflowInstanceId, eventNumber, serializedActivityData)
            Else
                serverResult = CustomWebService.ExecuteAtomicActivity(workflowInstanceId, eventNumber, serializedActivityData)
            End If
            wrapper = ResultDataWrapper.Deserialize(serverResult)
            serverResult = wrapper.ResultString
        Catch ex As Exception
            WriteLog(ex, EventLogEntryType.Error)
            Return False
        End Try
        ' Reached only when the Try completed, so wrapper is set here.
        If Not wrapper.ExecutedSuccessfully Then
            Throw New Exception(String.Format("GartaniaWebServer error. Message: {0}  StackTrace: {1}", wrapper.ErrorMessage, wrapper.ExceptionStackTrace))
        End If
        Return True
    End Function

    Public Shared Sub LoadWorkflow(ByVal name As String)
        Try
            Dim wrapper As WorkflowVersionWrapper
            If String.IsNullOrEmpty(CustomWebServiceUrl) Then
                wrapper = WorkflowVersionWrapper.Deserialize(WebService.GetWorkflowVersionWrapper(name))
            Else
                wrapper = WorkflowVersionWrapper.Deserialize(CustomWebService.GetWorkflowVersionWrapper(name))
            End If
            ' With no published file, nothing is written or logged.
            If wrapper.PublishedFile IsNot Nothing Then
                Trace.WriteLine(String.Format("Starting to load workflow '{0}'", wrapper.PublishedFileName))
                If Not String.IsNullOrEmpty(wrapper.PublishedFileName) Then
                    ' The published name comes from the server, so its resolved path must stay
                    ' inside the folder that holds this assembly.
                    Dim baseDir = Path.GetFullPath(Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location))
                    ' The trailing separator stops sibling folders from passing. With base C:\svc,
                    ' "..\svc2\w.dll" resolves to C:\svc2\w.dll, which begins with "C:\svc" but
                    ' not with "C:\svc\".
                    Dim basePrefix = If(baseDir.EndsWith(Path.DirectorySeparatorChar.ToString()), baseDir, baseDir & Path.DirectorySeparatorChar)
                    ' GetFullPath collapses "..", and a rooted name makes Path.Combine return it
                    ' unchanged, so both cases go through the prefix check.
                    Dim filePath = Path.GetFullPath(Path.Combine(baseDir, wrapper.PublishedFileName))
                    If Not filePath.StartsWith(basePrefix, StringComparison.OrdinalIgnoreCase) Then
                        Throw New InvalidOperationException(String.Format("Published file name '{0}' does not resolve to a location inside '{1}'.", wrapper.PublishedFileName, baseDir))
                    End If
                    ' A file already on disk with that name is kept, and the server's bytes are
                    ' not written.
                    If Not File.Exists(filePath) Then
                        My.Computer.FileSystem.WriteAllBytes(filePath, wrapper.PublishedFile, False)
                    End If
                End If
                ' Logged even when PublishedFileName is empty and nothing was written.
                WriteLog(String.Format("Workflow '{0}' loaded", wrapper.PublishedFileName), EventLogEntryType.Information, 0, 0S)
                Trace.WriteLine(String.Format("Workflow '{0}' loaded", wrapper.PublishedFileName))
            End If
        Catch ex As Exception
            ' Every error, including a rejected path, is logged and swallowed, so callers cannot
            ' detect a failed load.
            WriteLog(ex, EventLogEntryType.Error)
        End Try
    End Sub

    'tracking service
    Public Shared Function StoreActivityLog(ByVal workflowInstanceId As String, ByVal eventNumber As Integer?, ByVal serializedActivityData As String, ByRef resultString As String) As Boolean
        ' True only means the call returned. resultString holds the raw reply.
        Try
            If String.IsNullOrEmpty(CustomWebServiceUrl) Then
                resultString = WebService.StoreActivityLog(workflowInstanceId, eventNumber, serializedActivityData)
            Else
                resultString = CustomWebService.StoreActivityLog(workflowInstanceId, eventNumber, serializedActivityData)
            End If
            Return True
        Catch ex As Exception
            WriteLog(ex, EventLogEntryType.Error)
            Return False
        End Try
    End Function

    Public Shared Function MarkInstanceAsTerminated(ByVal instanceId As String) As Boolean
        ' Failures return False without being logged, and MarkInstanceAsCompleted does the same.
        Try
            If String.IsNullOrEmpty(CustomWebServiceUrl) Then
                WebService.MarkInstanceAsTerminated(instanceId)
            Else
                CustomWebService.MarkInstanceAsTerminated(instanceId)
            End If
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    Public Shared Function MarkInstanceAsCompleted(ByVal instanceId As String) As Boolean
        Try
            If String.IsNullOrEmpty(CustomWebServiceUrl) Then
                WebService.MarkInstanceAsCompleted(instanceId)
            Else
                CustomWebService.MarkInstanceAsCompleted(instanceId)
            End If
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    Public Shared Function ReloadGartaNiaData(ByVal workflowInstanceId As String, ByVal workflowVersionId As Integer, ByVal recordId As Integer, ByVal tableId As Integer, ByRef resultString As String) As Boolean
        ' On error, resultString keeps whatever value the caller passed in.
        Try
            If String.IsNullOrEmpty(CustomWebServiceUrl) Then
                resultString = WebService.ReloadGartaNiaData(workflowInstanceId, workflowVersionId, recordId, tableId)
            Else
                resultString = CustomWebService.ReloadGartaNiaData(workflowInstanceId, workflowVersionId, recordId, tableId)
            End If
            Return True
        Catch ex As Exception
            WriteLog(ex, EventLogEntryType.Error)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' There is no Try, so connection and deserialization errors reach the caller. A null or empty
    ''' reply yields an empty list.
    ''' </summary>
    Public Shared Function LoadRunningNewInstance() As List(Of WorkflowInstanceWrapper)
        Dim instancesList As New List(Of WorkflowInstanceWrapper)

        Dim result As String

        If String.IsNullOrEmpty(CustomWebServiceUrl) Then
            result = WebService.GetRunningInstances
        Else
            result = CustomWebService.GetRunningInstances
        End If

        If Not String.IsNullOrEmpty(result) Then
            instancesList = WorkflowInstanceWrapper.DeserializeList(result)
        End If

        Return instancesList
    End Function

    Public Shared Sub SaveTrackingInfo(ByVal trackingItem As WorkflowTrackingItemWrapper)
        ' Serialization runs inside the Try, so a wrapper that fails to serialize is logged like a
        ' transport error and that tracking item is dropped.
        Try
            If String.IsNullOrEmpty(CustomWebServiceUrl) Then
                WebService.SaveTrackingInfo(WorkflowTrackingItemWrapper.Serialize(trackingItem))
            Else
                CustomWebService.SaveTrackingInfo(WorkflowTrackingItemWrapper.Serialize(trackingItem))
            End If
        Catch ex As Exception
            WriteLog(ex, EventLogEntryType.Error)
        End Try
    End Sub

End Class

' Routes calls from workflow activities to a remote service, choosing between an optional custom
' WCF SOAP client and the default GartaNia ASMX proxy. Each public operation first asks
' CustomWebService for a client and, when it gets Nothing, falls back to GetWebService. The custom
' client is built once under a lock and cached in shared state. The default proxy is rebuilt on
' every call, carries a new session Guid in its SOAP header, and may only be used after
' GartaNiaWebServerUrl has been assigned.
Imports System.Net
Imports System.Xml.Serialization
Imports System.IO
Imports GartaNia.Workflow.Common
Imports GartaNia.Functions
Imports System.Diagnostics
Imports System.IO.Compression
Imports System.Threading
Imports System.ServiceModel
Imports System.ServiceModel.Channels
Imports GartaNia.Workflow.ActivitiesV1.GartaniaWebServiceReference

Namespace WebService
    ''' <summary>
    ''' The Friend constructor means only code in this assembly can derive from this type.
    ''' </summary>
    Public MustInherit Class Session
		Friend Sub New()
		End Sub
	End Class

	''' <summary>
	''' Instances can only be made through Create, which captures the current security context's
	''' default credentials and a fresh Guid.
	''' </summary>
	Public NotInheritable Class WebServiceSession
		Inherits WebService.Session

		Public Shared Function Create() As WebServiceSession
			Return New WebServiceSession()
		End Function

		Private Sub New()
			_NetworkCredentials = CredentialCache.DefaultNetworkCredentials()
			_Guid = Guid.NewGuid()
		End Sub

		Private _NetworkCredentials As NetworkCredential
		Friend ReadOnly Property NetworkCredentials As NetworkCredential
			Get
				Return _NetworkCredentials
			End Get
		End Property

		Private _Guid As Guid
		Public ReadOnly Property Guid As Guid
			Get
				Return _Guid
			End Get
		End Property

		Private _LastUsed As DateTime
		Friend Property LastUsed As DateTime
			Get
				Return _LastUsed
			End Get
			Set(ByVal value As DateTime)
				_LastUsed = value
			End Set
		End Property
	End Class

	Public Class [Shared]
		''' <summary>
		''' Replaced on each GetWebService call, so it only holds the session of the most recent
		''' default-service proxy across all callers.
		''' </summary>
		Private Shared _Session As WebServiceSession
		Private Shared _CustomWebService As GartaNiaCustomWebService.WebServiceSoapClient
		Private Shared ReadOnly _CustomWebServiceLock As New Object()
		''' <summary>
		''' When this is Nothing, the custom client comes from the configuration endpoint
		''' WebServiceSoap1; otherwise it is built from this together with CustomServiceBinding. It
		''' is read only when the client is first built.
		''' </summary>
		Public Shared CustomServiceEndpointAddress As EndpointAddress = Nothing
		Public Shared CustomServiceBinding As Binding = Nothing
		''' <summary>
		''' Becomes True once GartaNiaWebServerUrl is assigned, even if the assigned value equals
		''' the default; GetWebService throws until then.
		''' </summary>
		Private Shared _IsPropertySet As Boolean = False

		Public Shared ReadOnly Property Session() As WebServiceSession
			Get
				Return _Session
			End Get
		End Property

		Private Shared _GartaNiaWebServerUrl As String = "http://localhost/GartaNiaWebServer/Service.asmx"
		Public Shared Property GartaNiaWebServerUrl() As String
			Get
				Return _GartaNiaWebServerUrl
			End Get
			Set(ByVal value As String)
				_GartaNiaWebServerUrl = value
				_IsPropertySet = True
			End Set
		End Property

		Private Shared _CustomWebServerUrl As String = String.Empty
		Public Shared Property CustomWebServerUrl() As String
			Get
				' Nothing is turned into empty, so an unset value switches the custom route off.
				If _CustomWebServerUrl Is Nothing Then
					_CustomWebServerUrl = String.Empty
				End If
				Return _CustomWebServerUrl
			End Get
			Set(ByVal value As String)
				_CustomWebServerUrl = value
			End Set
		End Property

		Public Shared Property CustomWebService(ByVal postfix As String) As GartaNiaCustomWebService.WebServiceSoapClient
			Get
				' Each caller in this class treats Nothing as the signal to use GetWebService.
				If String.IsNullOrEmpty(CustomWebServerUrl) Then
					Return Nothing
				End If
				SyncLock _CustomWebServiceLock
					' The postfix only shapes the address when the client is first built, so a
					' later call with another postfix gets the same client still pointing at the
					' first address.
					If _CustomWebService Is Nothing Then
						If CustomServiceEndpointAddress Is Nothing Then
							_CustomWebService = New GartaNiaCustomWebService.WebServiceSoapClient("WebServiceSoap1")
							' The 5 second send timeout applies only to the client built from
							' configuration.
							_CustomWebService.Endpoint.Binding.SendTimeout = TimeSpan.FromSeconds(WebServiceTimeoutSeconds)
						Else
							_CustomWebService = New GartaNiaCustomWebService.WebServiceSoapClient(CustomServiceBinding, CustomServiceEndpointAddress)
						End If
						_CustomWebService.ClientCredentials.Windows.AllowedImpersonationLevel = System.Security.Principal.TokenImpersonationLevel.Anonymous
						' Replaces any earlier address, including CustomServiceEndpointAddress,
						' with the custom URL plus the postfix as query, e.g.
						' CustomWebServerUrl?StoreActivityLog.
						_CustomWebService.Endpoint.Address = New EndpointAddress(CustomWebServerUrl & "?" & postfix)
					End If
					Return _CustomWebService
				End SyncLock
			End Get
			Set(ByVal value As GartaNiaCustomWebService.WebServiceSoapClient)
				' Assigning Nothing makes the next get rebuild the client; this setter does not
				' take the lock.
				_CustomWebService = value
			End Set
		End Property

        Private Shared ReadOnly Property WebServiceTimeoutSeconds() As Integer
            Get
                'seconds
                Return 5
            End Get
        End Property

		''' <summary>
		''' Each call starts a new WebServiceSession and stamps its Guid into the SOAP header. The
		''' timeout of 60000 ms is 60 seconds.
		''' </summary>
		Private Shared Function GetWebService(ByVal postFix As String) As GartaNiaWebServiceReference.Service
			Dim ws = New GartaNiaWebServiceReference.Service()

            ' The proxy already exists at this point, but the InvalidOperationException stops it
            ' from being returned; the Boolean-returning callers catch and log it.
            If Not _IsPropertySet Then
                Throw New InvalidOperationException("Webserveer URL have not been set!")
            End If

			ws.Url = GartaNiaWebServerUrl & "?" & postFix

			Dim newSession = WebServiceSession.Create()
			_Session = newSession

			ws.Credentials = newSession.NetworkCredentials

			ws.GartaNiaSoapHeaderValue = New GartaNiaSoapHeader()
			ws.GartaNiaSoapHeaderValue.InstanceGUID = newSession.Guid.ToString()

			ws.Timeout = 60000
			Return ws
		End Function

		''' <summary>
		''' The raw reply is unwrapped with ResultDataWrapper, so on success ResultString holds the
		''' wrapper's inner string. If unwrapping throws, ResultString keeps the raw reply and False
		''' is returned.
		''' </summary>
		Public Shared Function ExecuteAtomicActivity(ByVal workflowInstanceId As String, ByVal eventNumber As Integer?, ByVal serializedActivityData As String, ByRef ResultString As String) As Boolean
			Try
				If CustomWebService("ExecuteAtomicActivity") IsNot Nothing Then
					ResultString = CustomWebService("ExecuteAtomicActivity").ExecuteAtomicActivity(workflowInstanceId, eventNumber, serializedActivityData)
				Else
					ResultString = GetWebService("ExecuteAtomicActivity").ExecuteAtomicActivity(workflowInstanceId, eventNumber, serializedActivityData)
				End If
				Dim resultWrapper = ResultDataWrapper.Deserialize(ResultString)
				ResultString = resultWrapper.ResultString
				Return True
			Catch ex As Exception
				EventViewerLog.WriteLog(ex, EventLogEntryType.Error)
				Return False
			End Try
		End Function

		''' <summary>
		''' Unlike ExecuteAtomicActivity, the reply is passed back as received.
		''' </summary>
		Public Shared Function StoreActivityLog(ByVal workflowInstanceId As String, ByVal eventNumber As Integer?, ByVal serializedActivityData As String, ByRef resultString As String) As Boolean
			Try
				If CustomWebService("StoreActivityLog") IsNot Nothing Then
					resultString = CustomWebService("StoreActivityLog").StoreActivityLog(workflowInstanceId, eventNumber, serializedActivityData)
				Else
					resultString = GetWebService("StoreActivityLog").StoreActivityLog(workflowInstanceId, eventNumber, serializedActivityData)
				End If
			Catch ex As Exception
				EventViewerLog.WriteLog(ex, EventLogEntryType.Error)
				Return False
			End Try
			Return True
		End Function

		Public Shared Function ReloadGartaNiaData(ByVal workflowInstanceId As String, ByVal workflowVersionId As Integer, ByVal recordId As Integer, ByVal tableId As Integer, ByRef resultString As String) As Boolean
			Try
				If CustomWebService("ReloadGartaNiaData") IsNot Nothing Then
					resultString = CustomWebService("ReloadGartaNiaData").ReloadGartaNiaData(workflowInstanceId, workflowVersionId, recordId, tableId)
				Else
					resultString = GetWebService("ReloadGartaNiaData").ReloadGartaNiaData(workflowInstanceId, workflowVersionId, recordId, tableId)
				End If
				Return True
			Catch ex As Exception
				EventViewerLog.WriteLog(ex, EventLogEntryType.Error)
				Return False
			End Try
		End Function

		Public Shared Sub LoadWorkflowAssemblyByPublishedFileName(ByVal name As String)
			LoadWorkflowAssembly(name)
		End Sub


		''' <summary>
		''' There is no Try block here, so service errors, including the unset-URL exception, reach
		''' the caller.
		''' </summary>
		Public Shared Sub MarkInstanceAsCompleted(ByVal workflowInstanceLogWrapper As WorkflowInstanceLogWrapper)
			If CustomWebService("MarkInstanceAsCompleted") IsNot Nothing Then
				CustomWebService("MarkInstanceAsCompleted").MarkInstanceAsCompleted(workflowInstanceLogWrapper.WorkflowInstance)
			Else
				GetWebService("MarkInstanceAsCompleted").MarkInstanceAsCompleted(workflowInstanceLogWrapper.WorkflowInstance)
			End If
		End Sub

		Public Shared Function GetPersistanceDBConnectionString() As String
			Dim success As Boolean = False
			Dim result As String = Nothing
			' Retries at once, with no delay and no attempt limit, until one call succeeds. Errors
			' are neither logged nor rethrown.
			While Not success
                Try
                    If CustomWebService("GetPersistanceDBConnectionString") IsNot Nothing Then
                        result = CustomWebService("GetPersistanceDBConnectionString").GetPersistanceDBConnectionString()
                    Else
                        result = GetWebService("GetPersistanceDBConnectionString").GetPersistanceDBConnectionString()
                    End If
                    success = True
                Catch ex As Exception
                    success = False
                End Try
            End While
			Return result
		End Function


		Private Shared Sub LoadWorkflowAssembly(ByVal name As String)
			Try
				Dim wrapper As WorkflowVersionWrapper
				If CustomWebService("LoadWorkflowAssembly") IsNot Nothing Then
					wrapper = WorkflowVersionWrapper.Deserialize(CustomWebService("LoadWorkflowAssembly").GetWorkflowVersionWrapper(name))
				Else
					wrapper = WorkflowVersionWrapper.Deserialize(GetWebService("LoadWorkflowAssembly").GetWorkflowVersionWrapper(name))
				End If


				' A Nothing PublishedFile skips everything; an empty PublishedFileName still
				' writes both trace lines but no file.
				If wrapper.PublishedFile IsNot Nothing Then
					Trace.WriteLine($"Starting to load workflow '{wrapper.PublishedFileName}'")

					If Not String.IsNullOrEmpty(wrapper.PublishedFileName) Then
						Dim baseFolder = Path.GetDirectoryName(Reflection.Assembly.GetExecutingAssembly().Location)
						Dim location = Path.GetFullPath(Path.Combine(baseFolder, wrapper.PublishedFileName))
						' Names that resolve outside the folder are rejected, e.g. ..\x.dll
						' resolves to the parent folder after GetFullPath.
						If Not IsInsideFolder(baseFolder, location) Then
							Throw New InvalidOperationException($"Published file name '{wrapper.PublishedFileName}' points outside the assembly folder.")
						End If
						' An existing file is kept even if its bytes differ from the downloaded
						' ones.
						If Not File.Exists(location) Then
							My.Computer.FileSystem.WriteAllBytes(location, wrapper.PublishedFile, False)
						End If
					End If

					Trace.WriteLine($"Workflow '{wrapper.PublishedFileName}' loaded")
				End If

			Catch ex As Exception
				' Every failure, the path check included, is logged and swallowed.
				EventViewerLog.WriteLog(ex, EventLogEntryType.Error)
			End Try
		End Sub


		Private Shared Function IsInsideFolder(ByVal folder As String, ByVal fullPath As String) As Boolean
			' Appending one separator stops prefix matches on sibling folders: with folder C:\App
			' the root is C:\App\, so C:\App\wf.dll passes but C:\AppData\wf.dll fails. Case is
			' ignored.
			Dim root = Path.GetFullPath(folder).TrimEnd(Path.DirectorySeparatorChar, Path.AltDirectorySeparatorChar) & Path.DirectorySeparatorChar
			Return fullPath.StartsWith(root, StringComparison.OrdinalIgnoreCase)
		End Function

        Public Shared LogWorkflowInstanceState_Locker As String = "SaveInstance"

    End Class
End Namespace

' Defines what a web-service-backed provider exposes and the objects that travel with its server
' calls. Its sub-providers are built on first read and cached, so one instance of each serves
' every caller of this provider until it is disposed. The nested EventArgs classes and delegates
' let subscribers react to server, licensing, network and version failures: they read the
' exception and set Handled (and sometimes Retry or WorkOffLine) to tell the raiser what to do
' next. A call is sent as a Request that holds one parameter set, or several keyed by Job. Its
' reply arrives as a Response, which checks that the reply belongs to the Job it was created for
' and reads the XML text. Disposal releases the service clients and detaches the
' network-availability handler.
Imports System.IO
Imports System.Management
Imports System.ServiceModel
Imports System.Xml
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Enums.Providers.ChildProvider
Imports GartaNia.Fundamentals.Model.Providers.Agenda
Imports GartaNia.Fundamentals.Model.Providers.Currency
Imports GartaNia.Fundamentals.Objects
Imports GartaNia.Workflow
Imports GartaNia.Fundamentals.WebServiceClient

Namespace Model.Providers.WebService

	Partial Public NotInheritable Class Provider
		Inherits Model.Provider

#Region "Private Declarations"
#End Region

#Region "Properties"
		''' <summary>
		''' Caches behind the sub-provider properties below; each stays Nothing until its property
		''' is first read, and is then reused.
		''' </summary>
		Private _ReplacementRule As ReplacementRule
		Private _AgendaGeneratedDocument As Webservice.Agenda.AgendaGeneratedDocument
		Private _General As General
		Private _Currency As Webservice.Currency
		Private _CurrencyRate As CurrencyRate
		Private _AgendaAnnotatedDocument As Webservice.Agenda.AgendaAnnotatedDocument
		Private _AgendaNote As Webservice.Agenda.AgendaNote
		Private _FeatureTrack As FeatureTrack
		Private _ComposePdfOutputTab As ComposePdfOutputTab
		Private _ZipNode As GeneralZIP.ZipNode

		Private _Envelope As Providers.Signing.Envelope
		Private _EnvelopeDocument As Providers.Signing.EnvelopeDocument
		Private _Signer As Providers.Signing.Signer
		Private _SignerRoleType As Providers.Signing.SignerRoleType
		Private _SignerRole As Providers.Signing.SignerRole
		Private _SigningMessage As Providers.Signing.SigningMessage

		Private _APIApplication As Providers.API.APIApplication
		Private _APIUser As Providers.API.APIUser

		Private _WebHook As Providers.WebHook.WebHook
		Private _WebHookEvent As Providers.WebHook.WebHookEvent
		Private _PublishedToOneDriveItem As Webservice.OneDrive.PublishedToOneDriveItem

#Region "Properties from base"

		Public Overrides ReadOnly Property UpdateInfo As Providers.UpdateInfo
			Get
				Throw New NotImplementedException("UpdateInfo")
			End Get
		End Property

		Public Overrides ReadOnly Property InstallationHistory As Providers.InstallationHistory
			Get
				Throw New NotImplementedException("InstallationHistory")
			End Get
		End Property

#End Region

		''' <summary>
		''' Shared pattern for every sub-provider property in this region: the first read constructs
		''' the object with Me as its owner, and later reads return that same cached instance.
		''' </summary>
		Public Overrides ReadOnly Property ReplacementRule As Providers.ReplacementRule
			Get
				If _ReplacementRule Is Nothing Then _ReplacementRule = New ReplacementRule(Me)
				Return _ReplacementRule
			End Get
		End Property

		Public Overrides ReadOnly Property AgendaGeneratedDocument As Providers.Agenda.AgendaGeneratedDocument
			Get
				If _AgendaGeneratedDocument Is Nothing Then _AgendaGeneratedDocument = New Webservice.Agenda.AgendaGeneratedDocument(Me)
				Return _AgendaGeneratedDocument
			End Get
		End Property

		Public Overrides ReadOnly Property General As Providers.General
			Get
				If _General Is Nothing Then _General = New Webservice.General(Me)
				Return _General
			End Get
		End Property

		Public Overrides ReadOnly Property Currency As Providers.Currency
			Get
				If _Currency Is Nothing Then _Currency = New Webservice.Currency(Me)
				Return _Currency
			End Get
		End Property

		Public Overrides ReadOnly Property CurrencyRate As Providers.CurrencyRate
			Get
				If _CurrencyRate Is Nothing Then _CurrencyRate = New CurrencyRate(Me)
				Return _CurrencyRate
			End Get
		End Property

		Public Overrides ReadOnly Property AgendaAnnotatedDocument As Providers.Agenda.AgendaAnnotatedDocument
			Get
				If _AgendaAnnotatedDocument Is Nothing Then _AgendaAnnotatedDocument = New Webservice.Agenda.AgendaAnnotatedDocument(Me)
				Return _AgendaAnnotatedDocument
			End Get
		End Property

		Public Overrides ReadOnly Property AgendaNote As Providers.Agenda.AgendaNote
			Get
				If _AgendaNote Is Nothing Then _AgendaNote = New Webservice.Agenda.AgendaNote(Me)
				Return _AgendaNote
			End Get
		End Property

		Public Overrides ReadOnly Property FeatureTrack As Providers.FeatureTrack
			Get
				If _FeatureTrack Is Nothing Then _FeatureTrack = New FeatureTrack(Me)
				Return _FeatureTrack
			End Get
		End Property

		Public Overrides ReadOnly Property ComposePdfOutputTab As Providers.ComposePdfOutputTab
			Get
				If _ComposePdfOutputTab Is Nothing Then _ComposePdfOutputTab = New ComposePdfOutputTab(Me)
				Return _ComposePdfOutputTab
			End Get
		End Property

		Public Overrides ReadOnly Property ZipNode As Providers.GeneralZIP.ZipNode
			Get
				If _ZipNode Is Nothing Then _ZipNode = New WebService.ZipNode(Me)
				Return _ZipNode
			End Get
		End Property

		Public Overrides ReadOnly Property Envelope As Providers.Signing.Envelope
			Get
				If _Envelope Is Nothing Then _Envelope = New Signing.Envelope(Me)
				Return _Envelope
			End Get
		End Property

		Public Overrides ReadOnly Property EnvelopeDocument As Providers.Signing.EnvelopeDocument
			Get
				If _EnvelopeDocument Is Nothing Then _EnvelopeDocument = New Signing.EnvelopeDocument(Me)
				Return _EnvelopeDocument
			End Get
		End Property

		Public Overrides ReadOnly Property Signer As Providers.Signing.Signer
			Get
				If _Signer Is Nothing Then _Signer = New Signing.Signer(Me)
				Return _Signer
			End Get
		End Property

		Public Overrides ReadOnly Property SignerRoleType As Providers.Signing.SignerRoleType
			Get
				If _SignerRoleType Is Nothing Then _SignerRoleType = New Signing.SignerRoleType(Me)
				Return _SignerRoleType
			End Get
		End Property

		Public Overrides ReadOnly Property SignerRole As Providers.Signing.SignerRole
			Get
				If _SignerRole Is Nothing Then _SignerRole = New Signing.SignerRole(Me)
				Return _SignerRole
			End Get
		End Property

		Public Overrides ReadOnly Property SigningMessage As Providers.Signing.SigningMessage
			Get
				If _SigningMessage Is Nothing Then _SigningMessage = New Signing.SigningMessage(Me)
				Return _SigningMessage
			End Get
		End Property

		Public Overrides ReadOnly Property APIApplication As Providers.API.APIApplication
			Get
				If _APIApplication Is Nothing Then _APIApplication = New API.APIApplication(Me)
				Return _APIApplication
			End Get
		End Property

		Public Overrides ReadOnly Property APIUser As Providers.API.APIUser
			Get
				If _APIUser Is Nothing Then _APIUser = New API.APIUser(Me)
				Return _APIUser
			End Get
		End Property

		Public Overrides ReadOnly Property WebHook As Providers.WebHook.WebHook
			Get
				If _WebHook Is Nothing Then _WebHook = New WebHook.WebHook(Me)
				Return _WebHook
			End Get
		End Property

		Public Overrides ReadOnly Property WebHookEvent As Providers.WebHook.WebHookEvent
			Get
				If _WebHookEvent Is Nothing Then _WebHookEvent = New WebHook.WebHookEvent(Me)
				Return _WebHookEvent
			End Get
		End Property

		Public Overrides ReadOnly Property PublishedToOneDriveItem As Providers.OneDrive.PublishedToOneDriveItem
			Get
				If _PublishedToOneDriveItem Is Nothing Then _PublishedToOneDriveItem = New OneDrive.PublishedToOneDriveItem(Me)
				Return _PublishedToOneDriveItem
			End Get
		End Property
#End Region

#Region "Construction and Destruction"
		''' <summary>
		''' Stays Nothing until DebugGuidAndTimeCreateSet runs, so DebugGuidAndTimeCreate returns
		''' Nothing before then.
		''' </summary>
		Private _DebugGuidAndTimeCreate As String

		''' <summary>
		''' Builds a value that tells provider instances apart: a new GUID, then " - ", then the
		''' local time in yyyyMMdd-HHmmss form (15 characters). Each call replaces the earlier
		''' value.
		''' </summary>
		Private Sub DebugGuidAndTimeCreateSet()
			Dim guidString As String = Guid.NewGuid().ToString()
			Dim timeWriten As String = DateTime.Now.ToString("yyyyMMdd-HHmmss")
			_DebugGuidAndTimeCreate = String.Format("{0} - {1}", guidString, timeWriten)
		End Sub

		''' <summary>
		''' Read-only view of the tag written by DebugGuidAndTimeCreateSet.
		''' </summary>
		Public ReadOnly Property DebugGuidAndTimeCreate As String
			Get
				Return _DebugGuidAndTimeCreate
			End Get
		End Property

		''' <summary>
		''' Each client is disposed in its own Try, so a failure while disposing the first still
		''' lets the second be disposed; exceptions from either are discarded.
		''' </summary>
		Private Sub DisposeServiceClients()
			Try
				If Not _GartaNiaServiceClient Is Nothing Then
					_GartaNiaServiceClient.Dispose()
				End If
			Catch ex As Exception
			End Try

			Try
				If Not _GartaNiaCustomServiceClient Is Nothing Then
					_GartaNiaCustomServiceClient.Dispose()
				End If
			Catch ex As Exception

			End Try
			' The fields are cleared even when Dispose threw, so a second call finds Nothing and
			' does not dispose the same client again.
			_GartaNiaServiceClient = Nothing
			_GartaNiaCustomServiceClient = Nothing
		End Sub

		''' <summary>
		''' The base class is disposed first. The service clients are released only on the disposing
		''' path, when managed objects may still be touched.
		''' </summary>
		Protected Overrides Sub Dispose(disposing As Boolean)
			MyBase.Dispose(disposing)

			If disposing Then
				DisposeServiceClients()
			End If
			' Runs on both the disposing and the finalizer path. NetworkAvailabilityChanged is a
			' Shared event, so while the handler stays attached it keeps this instance reachable.
			' Any exception from the removal is swallowed.
			Try
				RemoveHandler System.Net.NetworkInformation.NetworkChange.NetworkAvailabilityChanged, AddressOf NetworkChange_NetworkAvailabilityChanged
			Catch ex As Exception

			End Try
		End Sub

#End Region

#Region "Error handling"

#Region "Classes and Enums"


		''' <summary>
		''' Wraps an exception object that came back from the server so that it can be thrown as a
		''' .NET exception.
		''' </summary>
		Public Class ExceptionOnServer
			Inherits Exception

			Private _serverException As ExceptionObject

			Public Sub New(serverException As ExceptionObject)
				Me._serverException = serverException
			End Sub

			''' <summary>
			''' The message is read from the wrapped object on every access instead of being passed
			''' to the base constructor. The object given to the constructor must therefore not be
			''' Nothing, or reading Message fails.
			''' </summary>
			Public Overrides ReadOnly Property Message As String
				Get
					Return ServerException.MessageLong
				End Get
			End Property

			Public ReadOnly Property ServerException As ExceptionObject
				Get
					Return _serverException
				End Get
			End Property
		End Class

		''' <summary>
		''' No values are written out, so members are numbered from 0 in declaration order.
		''' Inserting one in the middle changes the numeric value of every member after it.
		''' </summary>
		Public Enum AvailabilityResult
			Available
			UserNotAuthenticated
			DatabaseNotAccessible
			UserNotFound
			NotAvailable
		End Enum

		''' <summary>
		''' Numbered implicitly from 0 like AvailabilityResult. New members are appended at the end,
		''' which keeps the numbers of the earlier ones.
		''' </summary>
		Public Enum CheckWebServerResult
			Available
			NotAvailable
			NotAvailableForCurrentUser
			NotAvailableForADUser
			DatabaseNotAccessible
			' Further members that the Office add-in (015) checks: the server refused the credentials,
			' or its answer could not be read.
			NotAuthorized
			NonDecodableServerResponse
		End Enum

#End Region

#End Region

#Region "WebServerOffline"
		''' <summary>
		''' Passed to offline subscribers, who set these flags; the raiser reads them back once the
		''' handlers return. All three start False.
		''' </summary>
		Public Class WebServerOfflineEventArgs
			Inherits EventArgs
			Public Sub New()
			End Sub
			Private _Handled As Boolean = False
			Public Property Handled As Boolean
				Get
					Return _Handled
				End Get
				Set(value As Boolean)
					_Handled = value
				End Set
			End Property

			Private _Retry As Boolean = False
			Public Property Retry As Boolean
				Get
					Return _Retry
				End Get
				Set(value As Boolean)
					_Retry = value
				End Set
			End Property

			''' <summary>
			''' Has no initializer, but a Boolean field defaults to False, the same start value as
			''' the two flags above it.
			''' </summary>
			Private _WorkOffLine As Boolean
			Public Property WorkOffLine As Boolean
				Get
					Return _WorkOffLine
				End Get
				Set(value As Boolean)
					_WorkOffLine = value
				End Set
			End Property
		End Class

		''' <summary>
		''' Unlike the other handlers in this file, it receives the triggering exception as a
		''' separate third argument and not inside the EventArgs.
		''' </summary>
		Public Delegate Sub WebServerOfflineEventHandler(ByVal sender As Object, ByVal e As WebServerOfflineEventArgs, ex As SystemException)
#End Region

#Region "SoapException"
		''' <summary>
		''' Carries a .NET Exception. The args from UserExceptionOccured onward carry the server's
		''' ExceptionObject instead, and that decides what a subscriber can inspect. Handled starts
		''' False.
		''' </summary>
		Public Class SoapExceptionOccuredEventArgs
			Inherits EventArgs
			Public Sub New(ByVal exception As Exception)
				_Handled = False
				_Exception = exception
			End Sub
			Private _Handled As Boolean
			Public Property Handled As Boolean
				Get
					Return _Handled
				End Get
				Set(value As Boolean)
					_Handled = value
				End Set
			End Property
			Private _Exception As Exception
			Public Property Exception As Exception
				Get
					Return _Exception
				End Get
				Set(value As Exception)
					_Exception = value
				End Set
			End Property

		End Class

		Public Delegate Sub SoapExceptionOccuredEventHandler(ByVal sender As Object, ByVal e As SoapExceptionOccuredEventArgs)

#End Region

#Region "UserLicenseExceeded"
		''' <summary>
		''' Same shape as SoapExceptionOccuredEventArgs: it holds a .NET Exception, Handled starts
		''' False, and a subscriber sets Handled to report that it dealt with the event.
		''' </summary>
		Public Class UserLicenseExceededEventArgs
			Inherits EventArgs
			Public Sub New(ByVal exception As Exception)
				_Handled = False
				_Exception = exception
			End Sub
			Private _Handled As Boolean
			Public Property Handled As Boolean
				Get
					Return _Handled
				End Get
				Set(value As Boolean)
					_Handled = value
				End Set
			End Property
			Private _Exception As Exception
			Public Property Exception As Exception
				Get
					Return _Exception
				End Get
				Set(value As Exception)
					_Exception = value
				End Set
			End Property

		End Class

		Public Delegate Sub UserLicenseExceededEventHandler(ByVal sender As Object, ByVal e As UserLicenseExceededEventArgs)
#End Region

#Region "User Exception"
		''' <summary>
		''' This and the args classes that follow, except ObjectIsUsedExceptionOccuredEventArgs,
		''' hold the server-side ExceptionObject. Both properties stay writable, so one handler can
		''' replace what later handlers see.
		''' </summary>
		Public Class UserExceptionOccuredEventArgs
			Inherits EventArgs
			Public Sub New(ByVal exception As ExceptionObject)
				_Handled = False
				_Exception = exception
			End Sub
			Private _Handled As Boolean
			Public Property Handled As Boolean
				Get
					Return _Handled
				End Get
				Set(value As Boolean)
					_Handled = value
				End Set
			End Property
			Private _Exception As ExceptionObject
			Public Property Exception As ExceptionObject
				Get
					Return _Exception
				End Get
				Set(value As ExceptionObject)
					_Exception = value
				End Set
			End Property

		End Class

		Public Delegate Sub UserExceptionOccuredEventHandler(ByVal sender As Object, ByVal e As UserExceptionOccuredEventArgs)

#End Region

#Region "SecurityExeption"

		Public Class SecurityExceptionOccuredEventArgs
			Inherits EventArgs
			Public Sub New(ByVal exception As ExceptionObject)
				_Handled = False
				_Exception = exception
			End Sub
			Private _Handled As Boolean
			Public Property Handled As Boolean
				Get
					Return _Handled
				End Get
				Set(value As Boolean)
					_Handled = value
				End Set
			End Property
			Private _Exception As ExceptionObject
			Public Property Exception As ExceptionObject
				Get
					Return _Exception
				End Get
				Set(value As ExceptionObject)
					_Exception = value
				End Set
			End Property

		End Class

		Public Delegate Sub SecurityExceptionOccuredEventHandler(ByVal sender As Object, ByVal e As SecurityExceptionOccuredEventArgs)

#End Region

#Region "AsposeException"

		Public Class AsposeExceptionEventArgs
			Inherits EventArgs
			Public Sub New(ByVal exception As ExceptionObject)
				_Handled = False
				_Exception = exception
			End Sub
			Private _Handled As Boolean
			Public Property Handled As Boolean
				Get
					Return _Handled
				End Get
				Set(value As Boolean)
					_Handled = value
				End Set
			End Property
			Private _Exception As ExceptionObject
			Public Property Exception As ExceptionObject
				Get
					Return _Exception
				End Get
				Set(value As ExceptionObject)
					_Exception = value
				End Set
			End Property

		End Class


		Public Delegate Sub AsposeExceptionOccuredEventHandler(senser As Object, e As AsposeExceptionEventArgs)

#End Region

#Region "CPRServiceException"

		Public Class CPRServiceExceptionEventArgs
			Inherits EventArgs
			Public Sub New(ByVal exception As ExceptionObject)
				_Handled = False
				_Exception = exception
			End Sub
			Private _Handled As Boolean
			Public Property Handled As Boolean
				Get
					Return _Handled
				End Get
				Set(value As Boolean)
					_Handled = value
				End Set
			End Property
			Private _Exception As ExceptionObject
			Public Property Exception As ExceptionObject
				Get
					Return _Exception
				End Get
				Set(value As ExceptionObject)
					_Exception = value
				End Set
			End Property

		End Class


		Public Delegate Sub CPRServiceExceptionOccuredEventHandler(senser As Object, e As CPRServiceExceptionEventArgs)

#End Region

#Region "ServerUnableToStart"

		Public Class ServerUnableToStartEventArgs
			Inherits EventArgs
			Public Sub New(ByVal exception As ExceptionObject)
				_Handled = False
				_Exception = exception
			End Sub
			Private _Handled As Boolean
			Public Property Handled As Boolean
				Get
					Return _Handled
				End Get
				Set(value As Boolean)
					_Handled = value
				End Set
			End Property
			Private _Exception As ExceptionObject
			Public Property Exception As ExceptionObject
				Get
					Return _Exception
				End Get
				Set(value As ExceptionObject)
					_Exception = value
				End Set
			End Property

		End Class

		Public Delegate Sub ServerUnableToStartEventHandler(ByVal sender As Object, ByVal e As ServerUnableToStartEventArgs)
#End Region

#Region "DocumentStoreException"
		Public Class DocumentStoreExceptionOccuredEventArgs
			Inherits EventArgs
			Public Sub New(ByVal exception As ExceptionObject)
				_Handled = False
				_Exception = exception
			End Sub
			Private _Handled As Boolean
			Public Property Handled As Boolean
				Get
					Return _Handled
				End Get
				Set(value As Boolean)
					_Handled = value
				End Set
			End Property
			Private _Exception As ExceptionObject
			Public Property Exception As ExceptionObject
				Get
					Return _Exception
				End Get
				Set(value As ExceptionObject)
					_Exception = value
				End Set
			End Property

		End Class

		Public Delegate Sub DocumentStoreExceptionOccuredEventHandler(ByVal sender As Object, ByVal e As DocumentStoreExceptionOccuredEventArgs)
#End Region

#Region "SpeedIndexException"
		Public Class SpeedIndexExceptionOccuredEventArgs
			Inherits EventArgs
			Public Sub New(ByVal exception As ExceptionObject)
				_Handled = False
				_Exception = exception
			End Sub
			Private _Handled As Boolean
			Public Property Handled As Boolean
				Get
					Return _Handled
				End Get
				Set(value As Boolean)
					_Handled = value
				End Set
			End Property
			Private _Exception As ExceptionObject
			Public Property Exception As ExceptionObject
				Get
					Return _Exception
				End Get
				Set(value As ExceptionObject)
					_Exception = value
				End Set
			End Property

		End Class

		Public Delegate Sub SpeedIndexExceptionOccuredEventHandler(ByVal sender As Object, ByVal e As SpeedIndexExceptionOccuredEventArgs)

#End Region

#Region "ObjectIsUsedException"
		Public Class ObjectIsUsedExceptionOccuredEventArgs
			Inherits EventArgs
			Public Sub New(ByVal exception As Exception)
				' This is the only args class here whose Handled starts True. Unless a subscriber
				' clears it, the event counts as handled even when no subscriber is attached.
				_Handled = True
				_Exception = exception
			End Sub
			Private _Handled As Boolean
			Public Property Handled As Boolean
				Get
					Return _Handled
				End Get
				Set(value As Boolean)
					_Handled = value
				End Set
			End Property
			Private _Exception As Exception
			Public Property Exception As Exception
				Get
					Return _Exception
				End Get
				Set(value As Exception)
					_Exception = value
				End Set
			End Property

		End Class

		Public Delegate Sub ObjectIsUsedExceptionOccuredEventHandler(ByVal sender As Object, ByVal e As ObjectIsUsedExceptionOccuredEventArgs)

#End Region

#Region "SendEmailFailure"

		Public Class SendEmailFailureEventArgs
			Inherits EventArgs
			Public Sub New(ByVal exception As ExceptionObject)
				_Handled = False
				_Exception = exception
			End Sub
			Private _Handled As Boolean
			Public Property Handled As Boolean
				Get
					Return _Handled
				End Get
				Set(value As Boolean)
					_Handled = value
				End Set
			End Property
			Private _Exception As ExceptionObject
			Public Property Exception As ExceptionObject
				Get
					Return _Exception
				End Get
				Set(value As ExceptionObject)
					_Exception = value
				End Set
			End Property

		End Class

		Public Delegate Sub SendEmailFailureEventHandler(ByVal sender As Object, ByVal e As SendEmailFailureEventArgs)

#End Region

#Region "CheckOutDeletedDocumentException"

		Public Class CheckOutDeletedDocumentEventArgs
			Inherits EventArgs
			Public Sub New(ByVal exception As ExceptionObject)
				_Handled = False
				_Exception = exception
			End Sub
			Private _Handled As Boolean
			Public Property Handled As Boolean
				Get
					Return _Handled
				End Get
				Set(value As Boolean)
					_Handled = value
				End Set
			End Property
			Private _Exception As ExceptionObject
			Public Property Exception As ExceptionObject
				Get
					Return _Exception
				End Get
				Set(value As ExceptionObject)
					_Exception = value
				End Set
			End Property

		End Class

		Public Delegate Sub CheckOutDeletedDocumentOccuredEventHandler(ByVal sender As Object, ByVal e As CheckOutDeletedDocumentEventArgs)

#End Region

#Region "ClientAndServerVersionsAreDifferent"
		''' <summary>
		''' Holds both version strings as received. This class makes no comparison; Handled starts
		''' False.
		''' </summary>
		Public Class ClientAndServerVersionsAreDifferentEventArgs
			Inherits EventArgs
			Public Sub New(ByVal clientVersionStr As String, ByVal serverVersionStr As String)
				_Handled = False
				_ClientVersionStr = clientVersionStr
				_ServerVersionStr = serverVersionStr
			End Sub
			Private _Handled As Boolean
			Public Property Handled As Boolean
				Get
					Return _Handled
				End Get
				Set(value As Boolean)
					_Handled = value
				End Set
			End Property
			Private _ClientVersionStr As String
			Public Property ClientVersionStr As String
				Get
					Return _ClientVersionStr
				End Get
				Set(value As String)
					_ClientVersionStr = value
				End Set
			End Property
			Private _ServerVersionStr As String
			Public Property ServerVersionStr As String
				Get
					Return _ServerVersionStr
				End Get
				Set(value As String)
					_ServerVersionStr = value
				End Set
			End Property
		End Class

		Public Delegate Sub ClientAndServerVersionsAreDifferentEventHandler(ByVal sender As Object, ByVal e As ClientAndServerVersionsAreDifferentEventArgs)
#End Region

#Region "ServerExceptionOccured"
		Public Class ServerExceptionOccuredEventArgs
			Inherits EventArgs
			''' <summary>
			''' FullExceptionText stays Nothing with this constructor. Handled and Retry both start
			''' False.
			''' </summary>
			Public Sub New(serverExceptionType As ServerExceptionType)
				_Handled = False
				_Retry = False
				_ServerExceptionType = serverExceptionType
			End Sub

			''' <summary>
			''' Chains to the one-argument constructor, which resets the flags, and then stores the
			''' full text.
			''' </summary>
			Public Sub New(serverExceptionType As ServerExceptionType, fullExceptionText As String)
				Me.New(serverExceptionType)
				_ServerExceptionType = serverExceptionType
				Me.FullExceptionText = fullExceptionText
			End Sub

			Private _Handled As Boolean
			Public Property Handled As Boolean
				Get
					Return _Handled
				End Get
				Set(value As Boolean)
					_Handled = value
				End Set
			End Property
			Private _Retry As Boolean
			Public Property Retry As Boolean
				Get
					Return _Retry
				End Get
				Set(value As Boolean)
					_Retry = value
				End Set
			End Property
			Private _FullExceptionText As String
			Public Property FullExceptionText As String
				Get
					Return _FullExceptionText
				End Get
				Set(value As String)
					_FullExceptionText = value
				End Set
			End Property
			''' <summary>
			''' Has no setter, so the exception type is fixed when the args are constructed.
			''' Handlers can still change Handled, Retry and FullExceptionText.
			''' </summary>
			Private _ServerExceptionType As ServerExceptionType
			Public ReadOnly Property ServerExceptionType As ServerExceptionType
				Get
					Return _ServerExceptionType
				End Get
			End Property

		End Class

		Public Delegate Sub ServerExceptionOccuredEventHandler(ByVal sender As Object, ByVal e As ServerExceptionOccuredEventArgs)

#End Region

#Region "WorkflowNeedStarting"
		''' <summary>
		''' Receives the list of workflows to start at the client. No sender and no EventArgs are
		''' passed.
		''' </summary>
		Public Delegate Sub WorkflowNeedStartingEventHandler(workflowsToStartAtClient As WorkflowStartItemList)
#End Region

#Region "Request and Response stuff"
		''' <summary>
		''' Holds what is sent for one call. Parameters is the single-call set and BatchParameters
		''' holds one set per Job. Both are created with the Request and never replaced, so callers
		''' fill them in place.
		''' </summary>
		Public Class Request
			Private _Parameters As New Global.GartaNia.Fundamentals.WebService.Parameters
			Private _BatchParameters As New GartaNiaDictionary(Of Job, Global.GartaNia.Fundamentals.WebService.Parameters)

			Public ReadOnly Property Parameters As Global.GartaNia.Fundamentals.WebService.Parameters
				Get
					Return _Parameters
				End Get
			End Property

			Public ReadOnly Property BatchParameters As GartaNiaDictionary(Of Job, Global.GartaNia.Fundamentals.WebService.Parameters)
				Get
					Return _BatchParameters
				End Get
			End Property

			''' <summary>
			''' Serializes only the single-call Parameters; batch entries are left out here.
			''' </summary>
			Public Overrides Function ToString() As String
				Return _Parameters.GetParmString()
			End Function

			''' <summary>
			''' Builds an XML document with one child element per batch entry. For two entries the
			''' result is a root element with two children, each named after its Job and holding
			''' that entry's parameter string as text.
			''' </summary>
			Public Function ToBatchString() As String
				' An empty batch gives String.Empty, not an empty root element.
				If Not _BatchParameters Is Nothing AndAlso _BatchParameters.Count > 0 Then
					Dim oXml As New XmlDocument()
					Dim root As XmlElement = oXml.CreateElement("root")
					oXml.AppendChild(root)

					For Each kvp In _BatchParameters
						' The element name is Job.ToString(), which is the member name for a named
						' enum value, so the receiver can tell entries apart by name.
						Dim element As XmlElement = oXml.CreateElement(kvp.Key.ToString())
						' Setting InnerText makes XmlDocument escape any markup in the parameter
						' string, so it travels as text rather than as nested elements.
						element.InnerText = kvp.Value.GetParmString()
						root.AppendChild(element)
					Next

					Return oXml.OuterXml
				End If

				Return String.Empty
			End Function

		End Class

		''' <summary>
		''' Wraps one server reply. It is created with the Job of the request and then filled with
		''' SetResponseString(text, job), or created straight from a reply string.
		''' </summary>
		Public Class Response
			Private _Job As Job
			Private _ResponseJob As Job
			Private _ResponseString As String
			Private _ServerReturnedNull As Boolean

			''' <summary>
			''' Only this constructor records the expected Job. CheckJobs later compares the Job of
			''' the reply against it.
			''' </summary>
			Public Sub New(job As Job)
				_Job = job
			End Sub

			''' <summary>
			''' This path sets no Job, and no check is made against the request.
			''' </summary>
			Public Sub New(responseString As String)
				SetResponseString(responseString)
			End Sub


			''' <summary>
			''' True when the reply text was Nothing or empty. Every reader below then returns
			''' Nothing or an empty result and does not parse.
			''' </summary>
			Public ReadOnly Property ServerReturnedNull As Boolean
				Get
					Return _ServerReturnedNull
				End Get
			End Property

			''' <summary>
			''' Setting XmlResolver to Nothing stops the reader from fetching external entities or
			''' DTDs named in the reply. The caller owns the returned reader.
			''' </summary>
			Public Function ToXml() As XmlTextReader
				If Not _ServerReturnedNull Then
					Return New XmlTextReader(New StringReader(_ResponseString)) With {.XmlResolver = Nothing}
				End If
				Return Nothing
			End Function

			''' <summary>
			''' The reply is parsed again on every call. Malformed text throws an XmlException here
			''' rather than returning False.
			''' </summary>
			Public Function ContainsParameters() As Boolean
				If Not _ServerReturnedNull Then
					Dim dom As New XmlDocument() With {.XmlResolver = Nothing}
					dom.LoadXml(_ResponseString)
					' The path is relative to the document node, so it matches only when the root
					' element itself is named params.
					Dim element = TryCast(dom.SelectSingleNode("params"), XmlElement)
					' HasChildNodes counts any node, text included, so a params root holding only
					' whitespace or text also returns True.
					If element IsNot Nothing AndAlso element.HasChildNodes AndAlso element.ChildNodes.Count > 0 Then
						Return True
					End If
				End If
				Return False
			End Function

			''' <summary>
			''' Looks up a param element anywhere in the reply and returns its value attribute.
			''' </summary>
			Public Function GetStringParameter(name As String) As String
				If Not _ServerReturnedNull Then
					Dim dom As New XmlDocument() With {.XmlResolver = Nothing}
					dom.LoadXml(_ResponseString)
					' The name is lowercased before the lookup, so a request for "DocId" matches
					' only a param whose name attribute is exactly "docid".
					Dim query As String = String.Format("//param[@name='{0}']", name.ToLower())
					' A reply whose name attributes hold upper-case letters never matches, because
					' the search name is always lowercase.
					Dim paramNode As XmlNode = dom.DocumentElement.SelectSingleNode(query)
					If Not paramNode Is Nothing Then
						Dim paramValue As XmlAttribute = paramNode.Attributes("value")
						If Not paramValue Is Nothing Then
							Return paramValue.Value
						End If
					End If
				End If
				' A missing node, a missing value attribute and an empty reply all return "", so
				' callers cannot tell them apart from a parameter that is present with an empty
				' value.
				Return ""
			End Function

			''' <summary>
			''' Returns the payload element: the first child of an object root, or else the root
			''' element itself.
			''' </summary>
			Public Function ToXmlElement() As XmlElement
				If Not _ServerReturnedNull Then
					Dim xmlDoc = New XmlDocument() With {.XmlResolver = Nothing}
					xmlDoc.LoadXml(_ResponseString)
					Dim elemParameters = TryCast(xmlDoc.SelectSingleNode("object"), XmlElement)
					If elemParameters IsNot Nothing AndAlso elemParameters.HasChildNodes AndAlso elemParameters.ChildNodes.Count > 0 Then
						' If the first child is text or a comment rather than an element, TryCast
						' gives Nothing even though the object root has content.
						Return TryCast(elemParameters.ChildNodes(0), XmlElement)
					Else
						' Used when the root is not object, or is an object element with no
						' children. In the second case the empty object element itself is
						' returned.
						Return TryCast(xmlDoc.SelectSingleNode("/*"), XmlElement)
					End If
				End If
				Return Nothing
			End Function

			''' <summary>
			''' Declared Overloads, not Overrides, so a call through an Object-typed reference runs
			''' Object.ToString and not this method, which returns the raw reply.
			''' </summary>
			Public Overloads Function ToString() As String
				Return _ResponseString
			End Function

			''' <summary>
			''' Drops the first length characters. For the reply "12345", CutString(2) leaves "345".
			''' If length is larger than the reply, Substring throws. ServerReturnedNull is not
			''' recalculated afterwards.
			''' </summary>
			Public Sub CutString(length As Integer)
				_ResponseString = _ResponseString.Substring(length)
			End Sub

			''' <summary>
			''' The Job is checked before the text is stored, so a mismatched reply throws and the
			''' text already held stays unchanged.
			''' </summary>
			Public Sub SetResponseString(responseString As String, responseJob As Job)
				_ResponseJob = responseJob
				CheckJobs()
				SetResponseString(responseString)
			End Sub

			''' <summary>
			''' The flag is only ever set to True here. A non-empty string stored after an empty one
			''' leaves ServerReturnedNull True.
			''' </summary>
			Private Sub SetResponseString(responseString As String)
				_ResponseString = responseString

				If String.IsNullOrEmpty(_ResponseString) Then
					_ServerReturnedNull = True
				End If
			End Sub

			''' <summary>
			''' Throws when the Job of the reply differs from the Job of the request. Both are shown
			''' by name and number, for example 'Name (3)', so a reader can spot an enum mismatch at
			''' once.
			''' </summary>
			Private Sub CheckJobs()
				If _ResponseJob <> _Job Then

					Dim jobStr As String =
						[Enum].GetName(GetType(Job), _Job) & " (" & ((CInt(_Job)).ToString()) & ")"
					Dim responseJobStr As String =
						[Enum].GetName(GetType(Job), _ResponseJob) & " (" & ((CInt(_ResponseJob)).ToString()) &
						")"
					Dim exceptionString As String =
						"Response for the wrong Job is returned! Request Job is '" & jobStr & "', response Job is '" &
						responseJobStr & "'."
					Throw New InvalidOperationException(exceptionString)
				End If
			End Sub
		End Class
#End Region

#Region "Debug"
		''' <summary>
		''' Receives debug output as a payload string with an optional label. Implementations are
		''' supplied from outside this class.
		''' </summary>
		Public Interface IDebugMessageProvider
			Sub Send(payload As String, Optional label As String = Nothing)
		End Interface

		''' <summary>
		''' Shared, so one sink serves every provider instance in the process. It stays Nothing
		''' until something assigns it.
		''' </summary>
		Private Shared _DebugMessageProvider As IDebugMessageProvider

		Public Shared Property DebugMessageProvider As IDebugMessageProvider
			Get
				Return _DebugMessageProvider
			End Get
			Set(value As IDebugMessageProvider)
				_DebugMessageProvider = value
			End Set
		End Property
#End Region

	End Class

End Namespace

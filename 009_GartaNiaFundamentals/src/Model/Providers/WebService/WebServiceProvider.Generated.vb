' Web-service implementations of the permission log and the mail-list providers. Each method
' builds a Provider.Request, adds named parameters (whole model objects go as XML strings) and
' runs Execute with that method's Job code. If the reply is not null, lists are parsed with
' GartaNiaObjectList.FromXmlString, single objects with FromXml on the reply element, and scalars
' with CInt or CBool. Save and Delete subs send their request without reading the reply.
' MailListType.LoadAll is the only method here that can return from the shared offline provider
' instead of building a request.
Option Explicit On
Option Strict On

Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model

Namespace Model.Providers.WebService

	Public Class PermissionLogEntry
		Inherits Providers.Log.PermissionLogEntry

		Public Sub New(provider As Provider)
			MyBase.New(provider)
		End Sub

		Public ReadOnly Property WebServiceProvider As Provider
			Get
				' This property is public here, while the mail-list classes below declare the same
				' cast as Private.
				WebServiceProvider = DirectCast(Provider, Provider)
			End Get
		End Property

		Public Overrides Function LoadPermissionLog(searchQuery As Model.Log.PermissionLogSearchQuery) As GartaNiaObjectList(Of Model.Log.PermissionLogEntry)

			Dim request As New Provider.Request()
			' The whole search query is serialized into one XML string, so all of its criteria
			' travel under the single searchQuery key.
			request.Parameters.Add("searchQuery", searchQuery.ToXmlString())
			Dim response = WebServiceProvider.Execute(GartaNia.Fundamentals.Enums.Job.PermissionLogLoadPermissionLog, request)
			If response.ServerReturnedNull Then
				Return Nothing
			End If
			' Provider.PermissionLogEntry goes to the parser with the reply text; a null reply
			' returns Nothing, not an empty list.
			Return GartaNiaObjectList(Of Model.Log.PermissionLogEntry).FromXmlString(Provider.PermissionLogEntry, response.ToString())
		End Function

	End Class

	Namespace MailList

		Public Class DocumentMailList
			Inherits Providers.MailList.DocumentMailList

			Public Sub New(provider As Provider)
				MyBase.New(provider)
			End Sub

			Private ReadOnly Property WebServiceProvider As Provider
				Get
					' DirectCast throws InvalidCastException if the base Provider is not the
					' web-service Provider type.
					WebServiceProvider = DirectCast(Provider, Provider)
				End Get
			End Property

			Public Overrides Sub Delete(documentId As Integer)

				Dim request As New Provider.Request()
				request.Parameters.Add("documentId", documentId)
				' The mail list is addressed by document id alone, and no reply is read.
				WebServiceProvider.Execute(GartaNia.Fundamentals.Enums.Job.DocumentMailListDelete, request)
			End Sub

			Public Overrides Sub Save(documentMailList As GartaNia.Fundamentals.Model.MailList.DocumentMailList)

				Dim request As New Provider.Request()
				request.Parameters.Add("documentMailList", documentMailList.ToXmlString())
				' Save is a Sub, so no id or status comes back and the reply is not read.
				WebServiceProvider.Execute(GartaNia.Fundamentals.Enums.Job.DocumentMailListSave, request)
			End Sub

			Public Overrides Function LoadByDocumentId(documentId As Integer) As GartaNia.Fundamentals.Model.MailList.DocumentMailList

				Dim request As New Provider.Request()
				request.Parameters.Add("documentId", documentId)
				Dim response = WebServiceProvider.Execute(GartaNia.Fundamentals.Enums.Job.DocumentMailListLoadByDocumentId, request)
				If response.ServerReturnedNull Then
					Return Nothing
				End If
				' A non-null reply is read as an XML element and turned into one DocumentMailList.
				Return GartaNia.Fundamentals.Model.MailList.DocumentMailList.FromXml(Provider, response.ToXmlElement())
			End Function
			''' <summary>
			''' The date range, the mail-list type id, the date and time formats, the summer and
			''' winter hour offsets and the culture name go as eight separate parameters, and the
			''' reply is parsed as hierarchy items, not as DocumentMailList objects.
			''' </summary>
			Public Overrides Function LoadBySearchArgs(dateFrom As DateTime, dateTo As DateTime, mailListTypeId As Integer, dateFormat As String, timeFormat As String, localOffsetHoursSummer As Integer, localOffsetHoursWinter As Integer, cultureName As String) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.HierachyItems.HierarchyItem)

				Dim request As New Provider.Request()
				request.Parameters.Add("dateFrom", dateFrom)
				request.Parameters.Add("dateTo", dateTo)
				request.Parameters.Add("mailListTypeId", mailListTypeId)
				request.Parameters.Add("dateFormat", dateFormat)
				request.Parameters.Add("timeFormat", timeFormat)
				request.Parameters.Add("localOffsetHoursSummer", localOffsetHoursSummer)
				request.Parameters.Add("localOffsetHoursWinter", localOffsetHoursWinter)
				request.Parameters.Add("cultureName", cultureName)
				Dim response = WebServiceProvider.Execute(GartaNia.Fundamentals.Enums.Job.DocumentMailListLoadBySearchArgs, request)
				If response.ServerReturnedNull Then
					Return Nothing
				End If
				Dim returnList = New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.HierachyItems.HierarchyItem)
				' The parser is given Provider.OrganizationHierachy, which matches the
				' hierarchy-item element type rather than a mail-list member.
				Return GartaNiaObjectList(Of GartaNia.Fundamentals.Model.HierachyItems.HierarchyItem).FromXmlString(Provider.OrganizationHierachy, response.ToString())
			End Function

		End Class
		Public Class DocumentMailListPart
			Inherits Providers.MailList.DocumentMailListPart

			Public Sub New(provider As Provider)
				MyBase.New(provider)
			End Sub

			Private ReadOnly Property WebServiceProvider As Provider
				Get
					WebServiceProvider = DirectCast(Provider, Provider)
				End Get
			End Property

			''' <summary>
			''' A part is identified by four values (document id, part mail-list type, table id and
			''' record id), and all four are sent.
			''' </summary>
			Public Overrides Sub Delete(documentId As Integer, partMailListType As PartMailListType, partTableId As TableId, partRecordId As Integer)

				Dim request As New Provider.Request()
				request.Parameters.Add("documentId", documentId)
				request.Parameters.Add("partMailListType", partMailListType)
				request.Parameters.Add("partTableId", partTableId)
				request.Parameters.Add("partRecordId", partRecordId)
				WebServiceProvider.Execute(GartaNia.Fundamentals.Enums.Job.DocumentMailListPartDelete, request)
			End Sub

			Public Overrides Sub Save(documentMailListPart As GartaNia.Fundamentals.Model.MailList.DocumentMailListPart)

				Dim request As New Provider.Request()
				' The whole part object is serialized to XML and sent as one parameter.
				request.Parameters.Add("documentMailListPart", documentMailListPart.ToXmlString())
				WebServiceProvider.Execute(GartaNia.Fundamentals.Enums.Job.DocumentMailListPartSave, request)
			End Sub

			Public Overrides Function LoadByDocumentId(documentId As Integer) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.MailList.DocumentMailListPart)

				Dim request As New Provider.Request()
				request.Parameters.Add("documentId", documentId)
				Dim response = WebServiceProvider.Execute(GartaNia.Fundamentals.Enums.Job.DocumentMailListPartLoadByDocumentId, request)
				If response.ServerReturnedNull Then
					Return Nothing
				End If
				Dim returnList = New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.MailList.DocumentMailListPart)
				Return GartaNiaObjectList(Of GartaNia.Fundamentals.Model.MailList.DocumentMailListPart).FromXmlString(Provider.DocumentMailListPart, response.ToString())
			End Function

			Public Overrides Function LoadDailyMailByDocumentId(documentId As Integer) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.MailList.DocumentMailListPart)

				Dim request As New Provider.Request()
				request.Parameters.Add("documentId", documentId)
				' The request has the same shape as LoadByDocumentId but uses the DailyMail job,
				' and the reply is parsed the same way.
				Dim response = WebServiceProvider.Execute(GartaNia.Fundamentals.Enums.Job.DocumentMailListPartLoadDailyMailByDocumentId, request)
				If response.ServerReturnedNull Then
					Return Nothing
				End If
				Return GartaNiaObjectList(Of GartaNia.Fundamentals.Model.MailList.DocumentMailListPart).FromXmlString(Provider.DocumentMailListPart, response.ToString())
			End Function

		End Class
		Public Class MailListType
			Inherits Providers.MailList.MailListType

			Public Sub New(provider As Provider)
				MyBase.New(provider)
			End Sub

			Private ReadOnly Property WebServiceProvider As Provider
				Get
					WebServiceProvider = DirectCast(Provider, Provider)
				End Get
			End Property

			Public Overrides Function LoadById(mailListTypeId As Integer) As GartaNia.Fundamentals.Model.MailList.MailListType

				Dim request As New Provider.Request()
				request.Parameters.Add("mailListTypeId", mailListTypeId)
				Dim response = WebServiceProvider.Execute(GartaNia.Fundamentals.Enums.Job.MailListTypeLoadById, request)
				If response.ServerReturnedNull Then
					Return Nothing
				End If
				' A single type comes back as an XML element for MailListType.FromXml.
				Return GartaNia.Fundamentals.Model.MailList.MailListType.FromXml(Provider, response.ToXmlElement())
			End Function
			Public Overrides Function LoadAll(Optional checkPermission As GartaNia.Fundamentals.Model.MailList.MailListType.CheckPermission = GartaNia.Fundamentals.Model.MailList.MailListType.CheckPermission.No, Optional skipOffline As Boolean = False) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.MailList.MailListType)

				' The offline copy is used only when it exists, no permission check is asked for
				' and skipOffline is False. For example, LoadAll() with an offline store present
				' returns the offline result without building a request here, while
				' LoadAll(CheckPermission.No, True) always goes to the server. The offline call
				' passes False for skipOffline.
				If Model.Provider.SharedOfflineProvider.MailListType.IsOfflineExists() AndAlso checkPermission = GartaNia.Fundamentals.Model.MailList.MailListType.CheckPermission.No AndAlso Not skipOffline Then
					Return Model.Provider.SharedOfflineProvider.MailListType.LoadAll(checkPermission, False)
				End If

				Dim request As New Provider.Request()
				' On the server path checkPermission is sent as given, including No when no
				' offline copy exists or skipOffline is True.
				request.Parameters.Add("checkPermission", checkPermission)
				Dim response = WebServiceProvider.Execute(GartaNia.Fundamentals.Enums.Job.MailListTypeLoadAll, request)
				If response.ServerReturnedNull Then
					Return Nothing
				End If
				Dim returnList = New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.MailList.MailListType)
				Return GartaNiaObjectList(Of GartaNia.Fundamentals.Model.MailList.MailListType).FromXmlString(Provider.MailListType, response.ToString())
			End Function

			Public Overrides Function Save(mailListType As GartaNia.Fundamentals.Model.MailList.MailListType) As Integer

				Dim request As New Provider.Request()
				request.Parameters.Add("mailListType", mailListType.ToXmlString())
				Dim response = WebServiceProvider.Execute(GartaNia.Fundamentals.Enums.Job.MailListTypeSave, request)
				If response.ServerReturnedNull Then
					' A null reply makes Save return 0, because Nothing converts to the Integer
					' default.
					Return Nothing
				End If
				' The reply text is parsed with CInt, and non-numeric text throws
				' InvalidCastException.
				Return CInt(response.ToString)
			End Function

			Public Overrides Sub Delete(mailListTypeId As Integer)

				Dim request As New Provider.Request()
				request.Parameters.Add("mailListTypeId", mailListTypeId)
				' The type is removed by id only, and no reply is read.
				WebServiceProvider.Execute(GartaNia.Fundamentals.Enums.Job.MailListTypeDelete, request)
			End Sub

			Public Overrides Function InUse(mailListTypeId As Integer) As Boolean

				Dim request As New Provider.Request()
				request.Parameters.Add("mailListTypeId", mailListTypeId)
				Dim response = WebServiceProvider.Execute(GartaNia.Fundamentals.Enums.Job.MailListTypeInUse, request)
				If response.ServerReturnedNull Then
					' Nothing converts to False here, the same value a negative answer gives;
					' AnyExists and CheckName below behave the same way.
					Return Nothing
				End If
				Return CBool(response.ToString)
			End Function

			Public Overrides Function AnyExists(checkPermission As GartaNia.Fundamentals.Model.MailList.MailListType.CheckPermission) As Boolean

				Dim request As New Provider.Request()
				' AnyExists always asks the server, because unlike LoadAll it has no offline
				' branch.
				request.Parameters.Add("checkPermission", checkPermission)
				Dim response = WebServiceProvider.Execute(GartaNia.Fundamentals.Enums.Job.MailListTypeAnyExists, request)
				If response.ServerReturnedNull Then
					Return Nothing
				End If
				Return CBool(response.ToString)
			End Function

			Public Overrides Function CheckName(mailListTypeId As Integer, name As String) As Boolean

				Dim request As New Provider.Request()
				' Both the id and the name are sent, in the same two-parameter form as
				' MapOverlay.CheckName.
				request.Parameters.Add("mailListTypeId", mailListTypeId)
				request.Parameters.Add("name", name)
				Dim response = WebServiceProvider.Execute(GartaNia.Fundamentals.Enums.Job.MailListTypeCheckName, request)
				If response.ServerReturnedNull Then
					Return Nothing
				End If
				Return CBool(response.ToString)
			End Function

		End Class

	End Namespace


End Namespace

' Holds the filter settings for a digital-post shipment search and converts them to and from XML.
' Each filter starts at a sentinel default: MIN_DATE or MAX_DATE for the date bounds, -6 for
' UserId, an empty list, -2 for ShipmentStatusId and 0 for AdditionalShipmentId. ToXml writes only
' the values that differ from those defaults, and FromXml sets only the attributes present, so an
' omitted attribute comes back as its default. Every date setter passes its value through
' CorrectDateToDBDate, including values loaded by FromXml.
Imports System.Text
Imports System.Xml
Namespace Model.DigitalPost
Public Class SearchQuery
	Inherits GartaNiaObject

	''' <summary>
	''' The date bounds default to the open extremes MIN_DATE and MAX_DATE and are assigned
	''' directly, so these defaults bypass the CorrectDateToDBDate call the setters apply.
	''' </summary>
	Private _StartedDateFrom As Date = GartaNia.Fundamentals.General.MIN_DATE
	Private _StartedDateTo As Date = GartaNia.Fundamentals.General.MAX_DATE

	Private _DeliveryDateFrom As Date = GartaNia.Fundamentals.General.MIN_DATE
	Private _DeliveryDateTo As Date = GartaNia.Fundamentals.General.MAX_DATE
	''' <summary>
	''' -6 marks UserId as unset for ToXml, but IsDefinedAnyFilter counts only values above 0, so
	''' for example 0 is written to XML yet is not treated as a filter.
	''' </summary>
	Private _UserId As Integer = -6
	Private _SearchUserIdList As String = ""
	''' <summary>
	''' -2 means no status filter; any larger value, such as -1, counts as a filter in
	''' IsDefinedAnyFilter and is written by ToXml.
	''' </summary>
	Private _ShipmentStatusId As Integer = -2

	Friend Sub New(provider As Provider)
		MyBase.New(provider)
	End Sub

	''' <summary>
	''' Unlike the Friend constructor, this factory rejects a null provider before building the
	''' query.
	''' </summary>
	Public Shared Function Create(provider As Provider) As SearchQuery
		If provider Is Nothing Then
			Throw New ArgumentNullException(NameOf(provider))
		End If

		Return New SearchQuery(provider)
	End Function
	''' <summary>
	''' The body is empty, so Reload leaves every filter value as it was set.
	''' </summary>
	Public Overrides Sub Reload()
	End Sub

	Public Property StartedDateFrom As Date
		Set(value As Date)
			_StartedDateFrom = GartaNia.Fundamentals.General.CorrectDateToDBDate(value)
		End Set
		Get
			Return _StartedDateFrom
		End Get
	End Property

	Public Property StartedDateTo As Date

		Set(value As Date)
			_StartedDateTo = GartaNia.Fundamentals.General.CorrectDateToDBDate(value)
		End Set
		Get
			Return _StartedDateTo
		End Get
	End Property

	Public Property DeliveryDateFrom As Date

		Set(value As Date)
			_DeliveryDateFrom = GartaNia.Fundamentals.General.CorrectDateToDBDate(value)
		End Set
		Get
			Return _DeliveryDateFrom

		End Get
	End Property

	Public Property DeliveryDateTo As Date

		Set(value As Date)
			_DeliveryDateTo = GartaNia.Fundamentals.General.CorrectDateToDBDate(value)
		End Set
		Get
			Return _DeliveryDateTo

		End Get
	End Property

	Public Property UserId As Integer
		Set(value As Integer)
			_UserId = value
		End Set
		Get
			Return _UserId

		End Get
	End Property

	Public Property SearchUserIdList As String
		Set(value As String)
			_SearchUserIdList = value
		End Set
		Get
			Return _SearchUserIdList

		End Get
	End Property

	Public Property ShipmentStatusId As Integer
		Set(value As Integer)
			_ShipmentStatusId = value
		End Set
		Get
			Return _ShipmentStatusId

		End Get
	End Property

	''' <summary>
	''' Returns True at the first property that differs from its unset state, checked in order. It
	''' returns False when the dates pass IsDateNearExtremDate, UserId &lt;= 0, the list is empty,
	''' the status is -2 and AdditionalShipmentId is 0. Any exception thrown during the checks is
	''' swallowed and also gives False.
	''' </summary>
	Public Function IsDefinedAnyFilter() As Boolean

		Try
			If GartaNia.Fundamentals.General.IsDateNearExtremDate(StartedDateFrom) = False Then
				Return True
			ElseIf GartaNia.Fundamentals.General.IsDateNearExtremDate(StartedDateTo) = False Then
				Return True
			ElseIf GartaNia.Fundamentals.General.IsDateNearExtremDate(DeliveryDateFrom) = False Then
				Return True
			ElseIf GartaNia.Fundamentals.General.IsDateNearExtremDate(DeliveryDateTo) = False Then
				Return True
			ElseIf UserId > 0 Then
				Return True
			ElseIf String.IsNullOrEmpty(SearchUserIdList) = False Then
				Return True
			ElseIf ShipmentStatusId > -2 Then
				Return True
			ElseIf AdditionalShipmentId <> 0 Then
				Return True
			Else
				Return False
			End If

		Catch ex As Exception

		End Try
		Return False

	End Function

	''' <summary>
	''' 0 means no additional shipment; both IsDefinedAnyFilter and ToXml treat it as unset.
	''' </summary>
	Public Property AdditionalShipmentId As Integer = 0

	''' <summary>
	''' Exact equality with each sentinel decides which attributes appear, unlike
	''' IsDefinedAnyFilter, which tests dates with IsDateNearExtremDate and UserId with &gt; 0.
	''' </summary>
	Public Overrides Function ToXml(parentElement As XmlElement) As XmlElement
		Dim objectElement As XmlElement = MyBase.ToXml(parentElement)

		If StartedDateFrom <> GartaNia.Fundamentals.General.MIN_DATE Then SetAttribute(objectElement, "startedDateFrom", StartedDateFrom)
		If StartedDateTo <> GartaNia.Fundamentals.General.MAX_DATE Then SetAttribute(objectElement, "startedDateTo", StartedDateTo)

		If DeliveryDateFrom <> GartaNia.Fundamentals.General.MIN_DATE Then SetAttribute(objectElement, "deliveryDateFrom", DeliveryDateFrom)
		If DeliveryDateTo <> GartaNia.Fundamentals.General.MAX_DATE Then SetAttribute(objectElement, "deliveryDateTo", DeliveryDateTo)

		If UserId <> -6 Then SetAttribute(objectElement, "userId", UserId)
		If SearchUserIdList <> "" Then SetAttribute(objectElement, "searchUserIdList", SearchUserIdList)
		If ShipmentStatusId <> -2 Then SetAttribute(objectElement, "shipmentStatusId", ShipmentStatusId)


		If AdditionalShipmentId <> 0 Then SetAttribute(objectElement, "additionalShipmentId", AdditionalShipmentId)

		Return objectElement
	End Function

	Public Shared Function FromXml(provider As Provider, currentElement As XmlElement) As SearchQuery
		Dim received As New SearchQuery(provider)

		' The element name must be exactly the class name "SearchQuery"; otherwise the
		' ArgumentException reports both the expected and the actual name.
		If currentElement.Name <> GetType(SearchQuery).Name Then Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(SearchQuery).Name, currentElement.Name))
		Dim searchQuery As New SearchQuery(provider)
		' Values are assigned through the property setters, so loaded dates pass through
		' CorrectDateToDBDate again, and absent attributes keep the constructor defaults.
		With searchQuery

			If currentElement.HasAttribute("startedDateFrom") Then .StartedDateFrom = SerializableObject.GetDate(currentElement, "startedDateFrom")
			If currentElement.HasAttribute("startedDateTo") Then .StartedDateTo = SerializableObject.GetDate(currentElement, "startedDateTo")

			If currentElement.HasAttribute("deliveryDateFrom") Then .DeliveryDateFrom = SerializableObject.GetDate(currentElement, "deliveryDateFrom")
			If currentElement.HasAttribute("deliveryDateTo") Then .DeliveryDateTo = SerializableObject.GetDate(currentElement, "deliveryDateTo")
			If currentElement.HasAttribute("userId") Then .UserId = SerializableObject.GetInteger(currentElement, "userId")
			If currentElement.HasAttribute("searchUserIdList") Then .SearchUserIdList = SerializableObject.GetString(currentElement, "searchUserIdList")
			If currentElement.HasAttribute("shipmentStatusId") Then .ShipmentStatusId = SerializableObject.GetInteger(currentElement, "shipmentStatusId")

			If currentElement.HasAttribute("additionalShipmentId") Then .AdditionalShipmentId = SerializableObject.GetInteger(currentElement, "additionalShipmentId")

		End With
		Return searchQuery


	End Function

	''' <summary>
	''' Builds one line per filter except AdditionalShipmentId; the date lines use the current
	''' culture's long date and time formats.
	''' </summary>
	Public Shared Function DebugGetString(argSearchQuery As SearchQuery, level As Integer) As String
		Dim builder As New StringBuilder
		Try
			' Skriver til debug uden databaseOID.
			Dim s As String = New String(" "c, (level * 4))
			If argSearchQuery IsNot Nothing Then

				builder.AppendLine(vbTab & $"StartedDateFrom: {argSearchQuery.StartedDateFrom.ToLongDateString} {argSearchQuery.StartedDateFrom.ToLongTimeString} ")
				builder.AppendLine(vbTab & $"StartedDateTo: {argSearchQuery.StartedDateTo.ToLongDateString} {argSearchQuery.StartedDateTo.ToLongTimeString} ")
				builder.AppendLine(vbTab & $"DeliveryDateFrom: {argSearchQuery.DeliveryDateFrom.ToLongDateString} {argSearchQuery.DeliveryDateFrom.ToLongTimeString} ")
				builder.AppendLine(vbTab & $"DeliveryDateTo: {argSearchQuery.DeliveryDateTo.ToLongDateString} {argSearchQuery.DeliveryDateTo.ToLongTimeString} ")
				builder.AppendLine(vbTab & $"UserId: {argSearchQuery.UserId.ToString} ")
				If argSearchQuery.SearchUserIdList IsNot Nothing AndAlso argSearchQuery.SearchUserIdList.Length > 0 Then builder.AppendLine(s & $"SearchUserIdList: {argSearchQuery.SearchUserIdList.ToString}") Else builder.AppendLine(s & "SearchUserIdList: Empty")
				builder.AppendLine(vbTab & $"ShipmentStatusId: {argSearchQuery.ShipmentStatusId.ToString} ")
			Else
				builder.AppendLine(s & "preferences is null")
			End If

		Catch ex As Exception

		End Try

		Return builder.ToString
	End Function

End Class
End Namespace

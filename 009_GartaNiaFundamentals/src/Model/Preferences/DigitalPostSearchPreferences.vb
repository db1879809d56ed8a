' Stores one user's search filter settings: a user id, a user id list string, a shipment status id
' and two date windows (started and delivery). Each window is kept as fixed from/to dates plus a
' CustomTimePeriod. PackXml writes the ids and both periods, each as its own XML string, as
' attributes of a single element inside an <object> wrapper. UnPackXml reads that layout, but also
' accepts an older one with separate from/to/constant attributes and turns it into a period. Both
' period properties are created on first read, which PackXml, Equals and Clone rely on when they
' touch them.
Option Explicit On
Option Strict On
Imports System.Text
Imports System.Xml

Namespace Model.Preferences
	Public Class DigitalPostSearchPreferences
		Inherits UserPreferences

		Friend Sub New(provider As Provider)
			MyBase.New(provider)
			Type = UserPreferencesEnum.DigitalPostSearchPreferences
		End Sub

		''' <summary>
		''' Resets the ids and the four date bounds to the MIN_DATE/MAX_DATE defaults. Id and both
		''' CustomTimePeriod objects are left as they are.
		''' </summary>
		Public Sub Clear()
			SearchUserId = 0
			SearchUserIdList = String.Empty
			ShipmentStatusId = 0
			StartedDateFrom = GartaNia.Fundamentals.General.MIN_DATE
			StartedDateTo = GartaNia.Fundamentals.General.MAX_DATE
			DeliveryDateFrom = GartaNia.Fundamentals.General.MIN_DATE
			DeliveryDateTo = GartaNia.Fundamentals.General.MAX_DATE
		End Sub

#Region " Properties "

		Private _SearchUserId As Integer = 0
		Public Property SearchUserId As Integer
			Get
				Return _SearchUserId
			End Get
			Set(value As Integer)
				_SearchUserId = value
			End Set
		End Property

		''' <summary>
		''' Starts as Nothing, whereas Clear sets it to String.Empty; Equals treats the two alike.
		''' </summary>
		Private _SearchUserIdList As String
		Public Property SearchUserIdList As String
			Get
				Return _SearchUserIdList
			End Get
			Set(value As String)
				_SearchUserIdList = value
			End Set
		End Property

		Private _ShipmentStatusId As Integer = 0
		Public Property ShipmentStatusId As Integer
			Get
				Return _ShipmentStatusId
			End Get
			Set(value As Integer)
				_ShipmentStatusId = value
			End Set
		End Property

#Region " StartedDateFrom or Constants "

		''' <summary>
		''' The fixed bounds default to the widest range. UnPackXml fills them from XML only when
		''' reading the older attribute layout.
		''' </summary>
		Private _StartedDateFrom As Date = GartaNia.Fundamentals.General.MIN_DATE
		Public Property StartedDateFrom As Date
			Get
				Return _StartedDateFrom
			End Get
			Set(value As Date)
				_StartedDateFrom = value
			End Set
		End Property

		Private _StartedDateTo As Date = GartaNia.Fundamentals.General.MAX_DATE
		Public Property StartedDateTo As Date
			Get
				Return _StartedDateTo
			End Get
			Set(value As Date)
				_StartedDateTo = value
			End Set
		End Property

		Private _StartedCustomTimePeriod As CustomTimePeriod
		''' <summary>
		''' The getter creates a period from Provider when none is set, even if the caller only
		''' reads it to compare or serialize.
		''' </summary>
		Public Property StartedCustomTimePeriod As CustomTimePeriod
			Get
				If (_StartedCustomTimePeriod Is Nothing) Then _StartedCustomTimePeriod = CustomTimePeriod.Create(Provider)
				Return _StartedCustomTimePeriod
			End Get
			Set(value As CustomTimePeriod)
				_StartedCustomTimePeriod = value
			End Set
		End Property

#End Region

#Region " DeliveryDateFrom or Constants "

		Private _DeliveryDateFrom As Date = GartaNia.Fundamentals.General.MIN_DATE
		Public Property DeliveryDateFrom As Date
			Get
				Return _DeliveryDateFrom
			End Get
			Set(value As Date)
				_DeliveryDateFrom = value
			End Set
		End Property

		Private _DeliveryDateTo As Date = GartaNia.Fundamentals.General.MAX_DATE
		Public Property DeliveryDateTo As Date
			Get
				Return _DeliveryDateTo
			End Get
			Set(value As Date)
				_DeliveryDateTo = value
			End Set
		End Property

		Private _DeliveryCustomTimePeriod As CustomTimePeriod
		''' <summary>
		''' Created on first read in the same way as StartedCustomTimePeriod.
		''' </summary>
		Public Property DeliveryCustomTimePeriod As CustomTimePeriod
			Get
				If (_DeliveryCustomTimePeriod Is Nothing) Then _DeliveryCustomTimePeriod = CustomTimePeriod.Create(Provider)
				Return _DeliveryCustomTimePeriod
			End Get
			Set(value As CustomTimePeriod)
				_DeliveryCustomTimePeriod = value
			End Set
		End Property

#End Region

		Public Overrides Sub PackXml()
			Dim xmlDoc = New XmlDocument
			Dim objectNode As XmlElement = xmlDoc.CreateElement("object")
			Dim preferencesNode As XmlElement = objectNode.OwnerDocument.CreateElement(Me.GetType.Name)
			objectNode.AppendChild(preferencesNode)
			xmlDoc.AppendChild(objectNode)

			' The four fixed date bound properties are not written, so unpacking this output
			' leaves them at whatever values the reading instance already holds.
			SetAttribute(preferencesNode, "id", Id)
			SetAttribute(preferencesNode, "searchUserId", SearchUserId)
			SetAttribute(preferencesNode, "searchUserIdList", SearchUserIdList)
			SetAttribute(preferencesNode, "shipmentStatusId", ShipmentStatusId)

			' Reading these properties creates default periods when none are set, so ToXmlString
			' is called on an object.
			SetAttribute(preferencesNode, "startedCustomTimePeriod", StartedCustomTimePeriod.ToXmlString())
			SetAttribute(preferencesNode, "deliveryCustomTimePeriod", DeliveryCustomTimePeriod.ToXmlString())

			Xml = xmlDoc.OuterXml
		End Sub

		Public Overrides Sub UnPackXml()
			Dim xmlDoc = New XmlDocument
			xmlDoc.LoadXml(Xml)
			Dim objectNode = TryCast(xmlDoc.SelectSingleNode("object"), XmlElement)
			Dim preferencesNode As XmlElement
			If (objectNode Is Nothing OrElse Not objectNode.HasChildNodes OrElse objectNode.ChildNodes.Count <= 0) Then
				preferencesNode = TryCast(xmlDoc.SelectSingleNode("/*"), XmlElement)
			Else
				preferencesNode = TryCast(objectNode.ChildNodes(0), XmlElement)
			End If
			If (preferencesNode IsNot Nothing) Then
				' searchUserId is read unconditionally, while the list and the status are read
				' only when their attributes exist.
				SearchUserId = SerializableObject.GetInteger(preferencesNode, "searchUserId")
				If (preferencesNode.Attributes("searchUserIdList") IsNot Nothing) Then
					SearchUserIdList = SerializableObject.GetString(preferencesNode, "searchUserIdList")
				End If
				If (preferencesNode.Attributes("shipmentStatusId") IsNot Nothing) Then
					ShipmentStatusId = SerializableObject.GetInteger(preferencesNode, "shipmentStatusId")
				Else
					' A record without shipmentStatusId gets -2, not the 0 used by Clear and the
					' field default.
					ShipmentStatusId = -2
				End If

				' The serialized period takes precedence. The older attributes are used only when
				' it is absent and all three of them are present. With neither, the period is left
				' as it was.
				If (preferencesNode.Attributes("startedCustomTimePeriod") IsNot Nothing) Then
					StartedCustomTimePeriod = CustomTimePeriod.FromXmlString(Provider, SerializableObject.GetString(preferencesNode, "startedCustomTimePeriod"))
				ElseIf (preferencesNode.Attributes("startedDateFrom") IsNot Nothing AndAlso
				   preferencesNode.Attributes("startedDateTo") IsNot Nothing AndAlso
					preferencesNode.Attributes("startedDateConstants") IsNot Nothing) Then
					StartedDateFrom = SerializableObject.GetDate(preferencesNode, "startedDateFrom")
					StartedDateTo = SerializableObject.GetDate(preferencesNode, "startedDateTo")

					Dim startedDateConstantsInt As Integer = -1
					If (preferencesNode.HasAttribute("startedDateConstants")) Then
						startedDateConstantsInt = SerializableObject.GetInteger(preferencesNode, "startedDateConstants")
					End If
					Dim startedDateConstants As SearchFilter.DateConstants
					' A stored number that the enum does not define is replaced by -1. For
					' example, a stored 99 with no matching member reaches SetTimePeriodConstant
					' as -1.
					If (System.Enum.IsDefined(GetType(SearchFilter.DateConstants), startedDateConstantsInt)) Then
						startedDateConstants = CType(startedDateConstantsInt, SearchFilter.DateConstants)
					Else
						startedDateConstants = CType(-1, SearchFilter.DateConstants)
					End If

					' Both fixed dates are copied into the period first, and only then is the
					' constant applied.
					StartedCustomTimePeriod.FixedDateFrom = StartedDateFrom
					StartedCustomTimePeriod.FixedDateTo = StartedDateTo
					Try
						StartedCustomTimePeriod.SetTimePeriodConstant(startedDateConstants)
					Catch ex As Exception
						StartedCustomTimePeriod.SetTimePeriodConstant(CType(-1, SearchFilter.DateConstants))
					End Try
				End If

				' Same precedence as for the started window: the serialized period first,
				' otherwise all three older delivery attributes.
				If (preferencesNode.Attributes("deliveryCustomTimePeriod") IsNot Nothing) Then
					DeliveryCustomTimePeriod = CustomTimePeriod.FromXmlString(Provider, SerializableObject.GetString(preferencesNode, "deliveryCustomTimePeriod"))
				ElseIf (preferencesNode.Attributes("deliveryDateFrom") IsNot Nothing AndAlso
				  preferencesNode.Attributes("deliveryDateTo") IsNot Nothing AndAlso
				   preferencesNode.Attributes("deliveryDateConstants") IsNot Nothing) Then

					DeliveryDateFrom = SerializableObject.GetDate(preferencesNode, "deliveryDateFrom")
					DeliveryDateTo = SerializableObject.GetDate(preferencesNode, "deliveryDateTo")

					Dim deliveryDateConstantsInt As Integer = -1
					If (preferencesNode.HasAttribute("deliveryDateConstants")) Then
						deliveryDateConstantsInt = SerializableObject.GetInteger(preferencesNode, "deliveryDateConstants")
					End If
					Dim deliveryDateConstants As SearchFilter.DateConstants
					If (System.Enum.IsDefined(GetType(SearchFilter.DateConstants), deliveryDateConstantsInt)) Then
						deliveryDateConstants = CType(deliveryDateConstantsInt, SearchFilter.DateConstants)
					Else
						deliveryDateConstants = CType(-1, SearchFilter.DateConstants)
					End If

					DeliveryCustomTimePeriod.FixedDateFrom = DeliveryDateFrom
					DeliveryCustomTimePeriod.FixedDateTo = DeliveryDateTo
					Try
						DeliveryCustomTimePeriod.SetTimePeriodConstant(deliveryDateConstants)
					Catch ex As Exception
						DeliveryCustomTimePeriod.SetTimePeriodConstant(CType(-1, SearchFilter.DateConstants))
					End Try
				End If
			End If
		End Sub

#End Region

#Region " Public Static Functions "

		Public Shared Function Create(provider As Provider) As DigitalPostSearchPreferences
			If (provider Is Nothing) Then Throw New ArgumentNullException("provider")

			Return New DigitalPostSearchPreferences(provider)
		End Function

		''' <summary>
		''' Returns only the first record the provider gives for this user and type, or Nothing when
		''' there is none. The CType throws InvalidCastException if that entry is of another type.
		''' </summary>
		Public Shared Function LoadByUserId(provider As Provider, userId As Integer) As DigitalPostSearchPreferences
			If (provider Is Nothing) Then Throw New ArgumentNullException("provider")

			Dim preferencesList = provider.UserPreferences.LoadByUserIdNew(userId, UserPreferencesEnum.DigitalPostSearchPreferences)
			If (preferencesList IsNot Nothing AndAlso preferencesList.Count > 0) Then
				Return CType(preferencesList(0), DigitalPostSearchPreferences)
			Else
				Return Nothing
			End If
		End Function

		Public Overrides Function Equals(o As Object) As Boolean
			' Compares the user id list, the status id, all four fixed date bounds and both
			' periods through EqualsByDateParameters. Id and SearchUserId are not compared.
			If (o Is Nothing OrElse Not TypeOf o Is DigitalPostSearchPreferences) Then Return False

			Dim preferences As DigitalPostSearchPreferences = CType(o, DigitalPostSearchPreferences)

			' VB's string <> treats Nothing and String.Empty as equal, so a list cleared to empty
			' matches one that was never set.
			If (Me.SearchUserIdList <> preferences.SearchUserIdList) Then Return False
			If (Me.ShipmentStatusId <> preferences.ShipmentStatusId) Then Return False

			If (Me.StartedDateFrom <> preferences.StartedDateFrom) Then Return False
			If (Me.StartedDateTo <> preferences.StartedDateTo) Then Return False

			' Reading the period properties creates a default period on either object that lacks
			' one, so a comparison can change both objects.
			If ((Me.StartedCustomTimePeriod IsNot Nothing AndAlso preferences.StartedCustomTimePeriod Is Nothing) _
			  OrElse (Me.StartedCustomTimePeriod Is Nothing AndAlso preferences.StartedCustomTimePeriod IsNot Nothing)) Then Return False
			If (Me.StartedCustomTimePeriod Is Nothing AndAlso preferences.StartedCustomTimePeriod Is Nothing) Then
				Return True
			Else
				If (Me.StartedCustomTimePeriod IsNot Nothing AndAlso preferences.StartedCustomTimePeriod IsNot Nothing _
				  AndAlso Not Me.StartedCustomTimePeriod.EqualsByDateParameters(preferences.StartedCustomTimePeriod)) Then
					Return False
				End If
			End If

			If (Me.DeliveryDateFrom <> preferences.DeliveryDateFrom) Then Return False
			If (Me.DeliveryDateTo <> preferences.DeliveryDateTo) Then Return False

			If ((Me.DeliveryCustomTimePeriod IsNot Nothing AndAlso preferences.DeliveryCustomTimePeriod Is Nothing) _
			  OrElse (Me.DeliveryCustomTimePeriod Is Nothing AndAlso preferences.DeliveryCustomTimePeriod IsNot Nothing)) Then Return False
			If (Me.DeliveryCustomTimePeriod Is Nothing AndAlso preferences.DeliveryCustomTimePeriod Is Nothing) Then
				Return True
			Else
				If (Me.DeliveryCustomTimePeriod IsNot Nothing AndAlso preferences.DeliveryCustomTimePeriod IsNot Nothing _
				  AndAlso Not Me.DeliveryCustomTimePeriod.EqualsByDateParameters(preferences.DeliveryCustomTimePeriod)) Then
					Return False
				End If
			End If

			Return True
		End Function

		Public Function Clone() As DigitalPostSearchPreferences
			' Each period is replaced with the result of its own Clone call, rather than keeping
			' whatever reference the base clone carried over.
			Dim preferences As DigitalPostSearchPreferences = CType(MyBase.Clone(), DigitalPostSearchPreferences)

			If (Me.StartedCustomTimePeriod IsNot Nothing) Then preferences.StartedCustomTimePeriod = Me.StartedCustomTimePeriod.Clone()
			If (Me.DeliveryCustomTimePeriod IsNot Nothing) Then preferences.DeliveryCustomTimePeriod = Me.DeliveryCustomTimePeriod.Clone()

			Return preferences
		End Function

		''' <summary>
		''' Builds an indented multi-line dump in which each line is prefixed by level*4 spaces;
		''' level 2 gives 8. Nested periods are written by CustomTimePeriod.DebugGetString at
		''' level+1. Any exception is swallowed, and the text collected so far is returned.
		''' </summary>
		Public Shared Function DebugGetString(preferences As DigitalPostSearchPreferences, level As Integer) As String
			Dim sb As StringBuilder = New StringBuilder

			Try
				Dim shift As String = New String(" "c, level * 4)
				If (preferences IsNot Nothing) Then
					sb.AppendLine(shift + String.Format("SearchUserId: {0}", preferences.SearchUserId.ToString))
					If (Not String.IsNullOrEmpty(preferences.SearchUserIdList)) Then
						sb.AppendLine(shift + String.Format("SearchUserIdList: {0}", preferences.SearchUserIdList))
					Else
						sb.AppendLine(shift + "SearchUserIdList: Empty")
					End If
					sb.AppendLine(shift + String.Format("ShipmentStatusId: {0}", preferences.ShipmentStatusId.ToString))
					sb.AppendLine(shift + String.Format("StartedDateFrom: {0}", preferences.StartedDateFrom.ToLongDateString))
					sb.AppendLine(shift + String.Format("StartedDateTo: {0}", preferences.StartedDateTo.ToLongDateString))
					If (preferences.StartedCustomTimePeriod IsNot Nothing) Then
						sb.AppendLine(CustomTimePeriod.DebugGetString(preferences.StartedCustomTimePeriod, level + 1))
					Else
						sb.AppendLine(shift + "StartedCustomTimePeriod is null")
					End If

					sb.AppendLine(shift + String.Format("DeliveryDateFrom: {0}", preferences.DeliveryDateFrom.ToLongDateString))
					sb.AppendLine(shift + String.Format("DeliveryDateTo: {0}", preferences.DeliveryDateTo.ToLongDateString))
					If (preferences.DeliveryCustomTimePeriod IsNot Nothing) Then
						sb.AppendLine(CustomTimePeriod.DebugGetString(preferences.DeliveryCustomTimePeriod, level + 1))
					Else
						sb.AppendLine(shift + "DeliveryCustomTimePeriod is null")
					End If
				Else
					sb.AppendLine(shift + "preferences is null")
				End If
			Catch ex As Exception

			End Try

			Return sb.ToString
		End Function
#End Region

	End Class
End Namespace

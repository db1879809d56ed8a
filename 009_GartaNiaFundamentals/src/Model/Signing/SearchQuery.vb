' Holds the filter settings for an envelope search in the signing portal, with defaults that mean
' no filter: the widest date ranges, a user id of -6 and a status id of -2. IsDefinedAnyFilter
' compares the current values against those defaults. ToXml writes every setting as an attribute,
' and FromXml rebuilds a query from such an element, filling absent deadline bounds with the
' widest range. DebugGetString renders the settings as text lines.
Imports GartaNia.Fundamentals.Model
Imports System.Text
Imports System.Xml
Imports System.Runtime.InteropServices

Namespace Model.Signing

	''' <summary>
	''' Defines query parameters
	''' for searching for envelopes in the signing portal.
	''' </summary>
	Public Class SearchQuery

		Inherits GartaNiaObject

#Region " Field Members "

		''' <summary>
		''' Date bounds start at MIN_DATE and MAX_DATE so an untouched range restricts nothing;
		''' IsDefinedAnyFilter treats dates near these extremes as unset.
		''' </summary>
		Private _StartedDateFrom As Date = GartaNia.Fundamentals.General.MIN_DATE
		Private _StartedDateTo As Date = GartaNia.Fundamentals.General.MAX_DATE

		Private _DeadlineDateFrom As Date = GartaNia.Fundamentals.General.MIN_DATE
		Private _DeadlineDateTo As Date = GartaNia.Fundamentals.General.MAX_DATE

		''' <summary>
		''' -6 is not positive, so IsDefinedAnyFilter counts no user filter by default; -2 is the
		''' status value that means the filter is off.
		''' </summary>
		Private _UserId As Integer = -6
		Private _SearchUserIdList As String
		Private _EnvelopeStatusId As Integer = -2

#End Region

#Region " Filter flags "

		''' <summary>
		''' The load flags are serialized but IsDefinedAnyFilter does not check them, so turning one
		''' on by itself does not make the query count as filtered.
		''' </summary>
		Private _LoadSigners As Boolean = False
		Private _LoadEnvelopeDocuments As Boolean = False
		Private _LoadDocuments As Boolean = False

#End Region

		''' <summary>
		''' The constructor is Friend, so code outside the assembly goes through Create, which
		''' rejects a null provider; FromXml calls the constructor directly without that check.
		''' </summary>
		Friend Sub New(ByVal provider As Provider)
			MyBase.New(provider)
		End Sub

#Region " Properties "

		Public Shared Function Create(ByVal provider As Provider) As SearchQuery
			If provider Is Nothing Then Throw New ArgumentNullException("provider")
			Return New SearchQuery(provider)
		End Function

		''' <summary>
		''' Overridden as an empty routine, so calling Reload on a query leaves every setting as it
		''' is.
		''' </summary>
		Public Overrides Sub Reload()
			'NOP
		End Sub

		Public Property StartedDateFrom() As Date
			Get
				Return _StartedDateFrom
			End Get
			Set(ByVal Value As Date)
				' Each date setter stores the result of CorrectDateToDBDate rather than the raw
				' argument, and this includes values assigned by FromXml.
				_StartedDateFrom = GartaNia.Fundamentals.General.CorrectDateToDBDate(Value)
			End Set
		End Property

		Public Property StartedDateTo() As Date
			Get
				Return _StartedDateTo
			End Get
			Set(ByVal Value As Date)
				_StartedDateTo = GartaNia.Fundamentals.General.CorrectDateToDBDate(Value)
			End Set
		End Property

		Public Property DeadlineDateFrom() As Date
			Get
				Return _DeadlineDateFrom
			End Get
			Set(ByVal Value As Date)
				_DeadlineDateFrom = GartaNia.Fundamentals.General.CorrectDateToDBDate(Value)
			End Set
		End Property

		Public Property DeadlineDateTo() As Date
			Get
				Return _DeadlineDateTo
			End Get
			Set(ByVal Value As Date)
				_DeadlineDateTo = GartaNia.Fundamentals.General.CorrectDateToDBDate(Value)
			End Set
		End Property

		Public Property UserId() As Integer
			Get
				Return _UserId
			End Get
			Set(ByVal Value As Integer)
				_UserId = Value
			End Set
		End Property

		''' <summary>
		''' Free text; any non-empty value, even whitespace, counts as a filter in
		''' IsDefinedAnyFilter.
		''' </summary>
		Public Property SearchUserIdList() As String
			Get
				Return _SearchUserIdList
			End Get
			Set(ByVal Value As String)
				_SearchUserIdList = Value
			End Set
		End Property

		''' <summary>
		''' If this value is Empty (= -2), then the user will not use this filter.
		''' </summary>
		Public Property EnvelopeStatusId() As Integer
			Get
				Return _EnvelopeStatusId
			End Get
			Set(ByVal Value As Integer)
				_EnvelopeStatusId = Value
			End Set
		End Property

		Public Property LoadSigners() As Boolean
			Get
				Return _LoadSigners
			End Get
			Set(ByVal Value As Boolean)
				_LoadSigners = Value
			End Set
		End Property

		Public Property LoadEnvelopeDocuments() As Boolean
			Get
				Return _LoadEnvelopeDocuments
			End Get
			Set(ByVal Value As Boolean)
				_LoadEnvelopeDocuments = Value
			End Set
		End Property

		Public Property LoadDocuments() As Boolean
			Get
				Return _LoadDocuments
			End Get
			Set(ByVal Value As Boolean)
				_LoadDocuments = Value
			End Set
		End Property

#End Region

		''' <summary>
		''' Returns True at the first setting that differs from its default. Example: a new query
		''' returns False; setting EnvelopeStatusId to 0 makes it True because 0 &gt; -2, while
		''' setting UserId to 0 still gives False because only positive ids count.
		''' </summary>
		Public Function IsDefinedAnyFilter() As Boolean
			Try
				If Not GartaNia.Fundamentals.General.IsDateNearExtremDate(StartedDateFrom) Then Return True
				If Not GartaNia.Fundamentals.General.IsDateNearExtremDate(StartedDateTo) Then Return True
				If Not GartaNia.Fundamentals.General.IsDateNearExtremDate(DeadlineDateFrom) Then Return True
				If Not GartaNia.Fundamentals.General.IsDateNearExtremDate(DeadlineDateTo) Then Return True
				If UserId > 0 Then Return True
				If Not String.IsNullOrEmpty(SearchUserIdList) Then Return True
				' Any status above -2 counts, so -1 is treated as a filter as well.
				If EnvelopeStatusId > -2 Then Return True
				Return False
			Catch ex As Exception
			End Try
			' An exception raised while checking is swallowed and reported as no filter.
			Return False
		End Function

		Public Overrides Function ToXml(ByVal parentElement As System.Xml.XmlElement) As System.Xml.XmlElement

			Dim currentElement As System.Xml.XmlElement = MyBase.ToXml(parentElement)

			' Each setting is written whatever its value, but FromXml still accepts elements that
			' lack the deadline or user-list attributes.
			SetAttribute(currentElement, "startedDateFrom", StartedDateFrom)
			SetAttribute(currentElement, "startedDateTo", StartedDateTo)
			SetAttribute(currentElement, "deadlineDateFrom", DeadlineDateFrom)
			SetAttribute(currentElement, "deadlineDateTo", DeadlineDateTo)
			SetAttribute(currentElement, "userId", UserId)
			SetAttribute(currentElement, "searchUserIdList", SearchUserIdList)
			SetAttribute(currentElement, "envelopeStatusId", EnvelopeStatusId)

			SetAttribute(currentElement, "loadSigners", LoadSigners)
			SetAttribute(currentElement, "loadEnvelopeDocuments", LoadEnvelopeDocuments)
			SetAttribute(currentElement, "loadDocuments", LoadDocuments)

			Return currentElement

		End Function

		Public Shared Function FromXml(ByVal provider As Provider, ByVal currentElement As System.Xml.XmlElement) As SearchQuery

			Dim instance As New SearchQuery(provider)

			' The element's tag must equal the class name, SearchQuery; any other tag raises
			' ArgumentException before any attribute is read.
			If currentElement.Name <> GetType(SearchQuery).Name Then
				Throw New ArgumentException(String.Format( _
				 "The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(SearchQuery).Name, currentElement.Name))
			End If

			instance = New SearchQuery(provider)

			With instance

				.StartedDateFrom = SerializableObject.GetDate(currentElement, "startedDateFrom")
				.StartedDateTo = SerializableObject.GetDate(currentElement, "startedDateTo")

				' Deadline bounds are optional in the XML; when they are absent they get the same
				' widest-range defaults as a new query.
				If Not currentElement.Attributes("deadlineDateFrom") Is Nothing Then
					.DeadlineDateFrom = SerializableObject.GetDate(currentElement, "deadlineDateFrom")
				Else
					.DeadlineDateFrom = GartaNia.Fundamentals.General.MIN_DATE
				End If

				If Not currentElement.Attributes("deadlineDateTo") Is Nothing Then
					.DeadlineDateTo = SerializableObject.GetDate(currentElement, "deadlineDateTo")
				Else
					.DeadlineDateTo = GartaNia.Fundamentals.General.MAX_DATE
				End If

				' userId, envelopeStatusId and the three load flags are read without a presence
				' check, so the element is expected to carry them.
				.UserId = SerializableObject.GetInteger(currentElement, "userId")

				' A missing searchUserIdList attribute leaves the property at Nothing.
				If Not currentElement.Attributes("searchUserIdList") Is Nothing Then
					.SearchUserIdList = SerializableObject.GetString(currentElement, "searchUserIdList")
				End If

				.EnvelopeStatusId = SerializableObject.GetInteger(currentElement, "envelopeStatusId")
				.LoadSigners = SerializableObject.GetBoolean(currentElement, "loadSigners")
				.LoadEnvelopeDocuments = SerializableObject.GetBoolean(currentElement, "loadEnvelopeDocuments")
				.LoadDocuments = SerializableObject.GetBoolean(currentElement, "loadDocuments")

			End With

			Return instance

		End Function

		Public Shared Function DebugGetString(ByVal argSearchQuery As SearchQuery, ByVal level As Integer) As String

			Dim result As New StringBuilder()

			Try

				' The indent is four spaces per level, so level 2 gives eight spaces; only the
				' SearchUserIdList line and the null-query line use it, while the other lines
				' start with a tab.
				Dim space As String = New String(" "c, level * 4)

				If argSearchQuery IsNot Nothing Then

					result.AppendLine(vbTab & String.Format("StartedDateFrom: {0} {1} ", argSearchQuery.StartedDateFrom.ToLongDateString(), argSearchQuery.StartedDateFrom.ToLongTimeString()))
					result.AppendLine(vbTab & String.Format("StartedDateTo: {0} {1} ", argSearchQuery.StartedDateTo.ToLongDateString(), argSearchQuery.StartedDateTo.ToLongTimeString()))
					result.AppendLine(vbTab & String.Format("DeadlineDateFrom: {0} {1} ", argSearchQuery.DeadlineDateFrom.ToLongDateString(), argSearchQuery.DeadlineDateFrom.ToLongTimeString()))
					result.AppendLine(vbTab & String.Format("DeadlineDateTo: {0} {1} ", argSearchQuery.DeadlineDateTo.ToLongDateString(), argSearchQuery.DeadlineDateTo.ToLongTimeString()))
					result.AppendLine(vbTab & String.Format("UserId: {0} ", argSearchQuery.UserId.ToString()))

					If Not String.IsNullOrEmpty(argSearchQuery.SearchUserIdList) Then
						result.AppendLine(space & String.Format("SearchUserIdList: {0}", argSearchQuery.SearchUserIdList))
					Else
						result.AppendLine(space & "SearchUserIdList: Empty")
					End If

					result.AppendLine(vbTab & String.Format("EnvelopeStatusId: {0} ", argSearchQuery.EnvelopeStatusId.ToString()))

					result.AppendLine(vbTab & String.Format("LoadSigners: {0} ", argSearchQuery.LoadSigners.ToString()))
					result.AppendLine(vbTab & String.Format("LoadEnvelopeDocuments: {0} ", argSearchQuery.LoadEnvelopeDocuments.ToString()))
					result.AppendLine(vbTab & String.Format("LoadDocuments: {0} ", argSearchQuery.LoadDocuments.ToString()))

				Else
					result.AppendLine(space & "preferences is null")
				End If

			Catch ex As Exception
			End Try

			' Exceptions inside the builder are swallowed, so after a failure the lines built so
			' far are returned.
			Return result.ToString()

		End Function

	End Class

End Namespace

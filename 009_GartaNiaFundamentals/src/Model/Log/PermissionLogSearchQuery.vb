' Carries the filters and paging for a permission-log search: entry types, role, user and table id
' lists, one record and table pair, a date range, a reference object, paging and a full-log flag.
' Each list property is created empty on first read, so its getter never returns Nothing.
' RoleIdString, UserIdString and TableIdString pass their lists to [String](Of T).Join with the
' ';' delimiter. ToXml and FromXml round-trip scalars as attributes and lists through the list
' type's own XML methods.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Functions

Namespace Model.Log
	Public Class PermissionLogSearchQuery
		Inherits GartaNiaObject

		''' <summary>
		''' Delimiter passed to [String](Of T).Join by the three *String properties.
		''' </summary>
		Private Const LIST_DELIMITER As String = ";"

		Friend Sub New(ByVal provider As Provider)
			MyBase.New(provider)
		End Sub
		Public Shared Function Create(ByVal provider As Provider) As PermissionLogSearchQuery
			If provider Is Nothing Then
				Throw New ArgumentNullException("provider")
			End If

			Return New PermissionLogSearchQuery(provider)
		End Function

		Private _TypeList As GartaNiaObjectList(Of PermissionLogEntryType)
		''' <summary>
		''' Lazy getter: setting Nothing is allowed, but the next read replaces it with a new empty
		''' list.
		''' </summary>
		Public Property TypeList() As GartaNiaObjectList(Of PermissionLogEntryType)
			Get
				If Me._TypeList Is Nothing Then
					Me._TypeList = New GartaNiaObjectList(Of PermissionLogEntryType)
				End If
				Return Me._TypeList
			End Get
			Set(ByVal value As GartaNiaObjectList(Of PermissionLogEntryType))
				Me._TypeList = value
			End Set
		End Property
		''' <summary>
		''' Used only in PermissionLogSearchQuery_AdvancedSearch.aspx for simulation of radiobutton list
		''' </summary>
		Public ReadOnly Property Type() As Integer
			Get
				' Maps TypeList to radio-button values: 2 when both Group and User are present or
				' when neither is, 1 for Group only, 0 for User only. Example: TypeList {User}
				' gives 0, and an empty list gives 2.
				Dim result As Integer = 2

				If TypeList.Contains(PermissionLogEntryType.Group) AndAlso TypeList.Contains(PermissionLogEntryType.User) Then
					result = 2
				ElseIf TypeList.Contains(PermissionLogEntryType.Group) Then
					result = 1
				ElseIf TypeList.Contains(PermissionLogEntryType.User) Then
					result = 0
				End If


				Return result
			End Get
		End Property

		Private _RoleIdList As GartaNiaObjectList(Of Integer)
		Public Property RoleIdList() As GartaNiaObjectList(Of Integer)
			Get
				If Me._RoleIdList Is Nothing Then
					Me._RoleIdList = New GartaNiaObjectList(Of Integer)
				End If
				Return Me._RoleIdList
			End Get
			Set(ByVal value As GartaNiaObjectList(Of Integer))
				Me._RoleIdList = value
			End Set
		End Property
		Public ReadOnly Property RoleIdString() As String
			Get
				Return [String](Of Integer).Join(Me.RoleIdList, LIST_DELIMITER)
			End Get
		End Property

		Private _UserIdList As GartaNiaObjectList(Of Integer)
		Public Property UserIdList() As GartaNiaObjectList(Of Integer)
			Get
				If Me._UserIdList Is Nothing Then
					Me._UserIdList = New GartaNiaObjectList(Of Integer)
				End If
				Return Me._UserIdList
			End Get
			Set(ByVal value As GartaNiaObjectList(Of Integer))
				Me._UserIdList = value
			End Set
		End Property
		Public ReadOnly Property UserIdString() As String
			Get
				Return [String](Of Integer).Join(Me.UserIdList, LIST_DELIMITER)
			End Get
		End Property

		Private _TableIdList As GartaNiaObjectList(Of TableId)
		Public Property TableIdList() As GartaNiaObjectList(Of TableId)
			Get
				If Me._TableIdList Is Nothing Then
					Me._TableIdList = New GartaNiaObjectList(Of TableId)
				End If
				Return Me._TableIdList
			End Get
			Set(ByVal value As GartaNiaObjectList(Of TableId))
				Me._TableIdList = value
			End Set
		End Property
		Public ReadOnly Property TableIdString() As String
			Get
				Return [String](Of TableId).Join(Me.TableIdList, LIST_DELIMITER)
			End Get
		End Property

		''' <summary>
		''' Together with TableId, identifies a single record whose log is requested;
		''' ShowLogForSubitems widens that request to the record's subitems.
		''' </summary>
		Private _RecordId As Integer
		Public Property RecordId() As Integer
			Get
				Return Me._RecordId
			End Get
			Set(ByVal value As Integer)
				Me._RecordId = value
			End Set
		End Property

		Private _TableId As TableId
		Public Property TableId() As TableId
			Get
				Return Me._TableId
			End Get
			Set(ByVal value As TableId)
				Me._TableId = value
			End Set
		End Property


		Private _ShowLogForSubitems As Boolean
		Public Property ShowLogForSubitems() As Boolean
			Get
				Return Me._ShowLogForSubitems
			End Get
			Set(ByVal value As Boolean)
				Me._ShowLogForSubitems = value
			End Set
		End Property

		Private _StartDate As System.DateTime
		''' <summary>
		''' Left unset, this is System.DateTime.MinValue, and that value is serialized as is.
		''' </summary>
		Public Property StartDate() As System.DateTime
			Get
				Return Me._StartDate
			End Get
			Set(ByVal value As System.DateTime)
				Me._StartDate = value
			End Set
		End Property

		Private _FinishDate As System.DateTime
		''' <summary>
		''' Like StartDate, left unset it is DateTime.MinValue and is serialized as is.
		''' </summary>
		Public Property FinishDate() As System.DateTime
			Get
				Return Me._FinishDate
			End Get
			Set(ByVal value As System.DateTime)
				Me._FinishDate = value
			End Set
		End Property

		''' <summary>
		''' In case when the log for specific object (role, user, group ... ) should be loaded 
		''' </summary>
		Private _ReferenceRecordId As Integer = 0
		Public Property ReferenceRecordId() As Integer
			Get
				Return Me._ReferenceRecordId
			End Get
			Set(ByVal value As Integer)
				Me._ReferenceRecordId = value
			End Set
		End Property

		''' <summary>
		''' In case when the log for specific object (role, user, group ... ) should be loaded 
		''' </summary>
		Private _ReferenceType As PermissionLogEntryType = PermissionLogEntryType.Unknown
		Public Property ReferenceType() As PermissionLogEntryType
			Get
				Return Me._ReferenceType
			End Get
			Set(ByVal value As PermissionLogEntryType)
				Me._ReferenceType = value
			End Set
		End Property

		''' <summary>
		''' Defaults to 100 rows per page, with PageIndex counting from 0; FromXml overwrites both
		''' with the attribute values.
		''' </summary>
		Private _ItemsPerPage As Integer = 100
		Public Property ItemsPerPage() As Integer
			Get
				Return Me._ItemsPerPage
			End Get
			Set(ByVal value As Integer)
				Me._ItemsPerPage = value
			End Set
		End Property

		''' <summary>
		''' Starts with 0
		''' </summary>
		Private _PageIndex As Integer = 0
		Public Property PageIndex() As Integer
			Get
				Return Me._PageIndex
			End Get
			Set(ByVal value As Integer)
				Me._PageIndex = value
			End Set
		End Property
		Private _PageShift As Integer
		Public Property PageShift() As Integer
			Get
				Return Me._PageShift
			End Get
			Set(ByVal value As Integer)
				Me._PageShift = value
			End Set
		End Property


		Private _LoadFullLog As Boolean = False
		''' <summary>
		''' Additional marker that signalizes, that we want to load the full log (if the user is Supervisor) and not the log
		''' with permissions for current user only
		''' </summary>
		Public Property LoadFullLog() As Boolean
			Get
				Return Me._LoadFullLog
			End Get
			Set(ByVal value As Boolean)
				Me._LoadFullLog = value
			End Set
		End Property

		Public Overrides Sub Reload()

		End Sub


		''' <summary>
		''' Attribute names here must match those read in FromXml.
		''' </summary>
		Public Overrides Function ToXml(ByVal parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
			Dim currentElement As System.Xml.XmlElement = MyBase.ToXml(parentElement)

			SetAttribute(currentElement, "startDate", Me.StartDate)
			SetAttribute(currentElement, "finishDate", Me.FinishDate)
			SetAttribute(currentElement, "referenceRecordId", Me.ReferenceRecordId)
			SetAttribute(currentElement, "referenceType", CInt(Me.ReferenceType))
			SetAttribute(currentElement, "itemsPerPage", Me.ItemsPerPage)
			SetAttribute(currentElement, "pageIndex", Me.PageIndex)
			SetAttribute(currentElement, "pageShift", Me.PageShift)
			SetAttribute(currentElement, "loadFullLog", Me.LoadFullLog)
			SetAttribute(currentElement, "tableId", CInt(Me.TableId))
			SetAttribute(currentElement, "recordId", Me.RecordId)
			SetAttribute(currentElement, "showLogForSubitems", Me.ShowLogForSubitems)

			' Lists are read through their lazy getters, so a list never set is written as an
			' empty list rather than skipped.
			Me.TypeList.ToXml(currentElement, "typeList")
			Me.RoleIdList.ToXml(currentElement, "roleIdList")
			Me.UserIdList.ToXml(currentElement, "userIdList")
			Me.TableIdList.ToXml(currentElement, "tableIdList")

			Return currentElement
		End Function
		Public Shared Function FromXml(ByVal provider As Provider, ByVal currentElement As System.Xml.XmlElement) As PermissionLogSearchQuery
			Dim container As New PermissionLogSearchQuery(provider)
			If Not (currentElement.Name = GetType(PermissionLogSearchQuery).Name) Then
				Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(PermissionLogSearchQuery).Name, currentElement.Name))
			End If

			' The initializer overwrites every field, including the ItemsPerPage default of 100,
			' with the values read from the XML.
			Dim result As New PermissionLogSearchQuery(provider) With _
				{
					.StartDate = SerializableObject.GetDate(currentElement, "startDate"),
					.FinishDate = SerializableObject.GetDate(currentElement, "finishDate"),
					.ReferenceRecordId = SerializableObject.GetInteger(currentElement, "referenceRecordId"),
					.ReferenceType = SerializableObject.GetInteger(currentElement, "referenceType"),
					.ItemsPerPage = SerializableObject.GetInteger(currentElement, "itemsPerPage"),
					.PageIndex = SerializableObject.GetInteger(currentElement, "pageIndex"),
					.PageShift = SerializableObject.GetInteger(currentElement, "pageShift"),
					.LoadFullLog = SerializableObject.GetBoolean(currentElement, "loadFullLog"),
					.TableId = SerializableObject.GetInteger(currentElement, "tableId"),
					.RecordId = SerializableObject.GetInteger(currentElement, "recordId"),
					.ShowLogForSubitems = SerializableObject.GetBoolean(currentElement, "showLogForSubitems"),
					.TypeList = GartaNiaObjectList(Of PermissionLogEntryType).FromXml(currentElement, "typeList"),
					.RoleIdList = GartaNiaObjectList(Of Integer).FromXml(currentElement, "roleIdList"),
					.UserIdList = GartaNiaObjectList(Of Integer).FromXml(currentElement, "userIdList"),
					.TableIdList = GartaNiaObjectList(Of TableId).FromXml(currentElement, "tableIdList")
				}

			Return result
		End Function
	End Class
End Namespace

' Models one permission-log row: which user or group got which role or action on which table
' record, when, and by whom. LoadPermissionLog fetches the rows matching a
' PermissionLogSearchQuery through the provider and returns an empty list rather than Nothing.
' Read-only properties derive display labels and images from the stored enums, and a local-time
' string from the UTC ActionDate. ToXml and FromXml round-trip the stored fields as attributes;
' roleId, roleType and groupOrUserId are optional when reading.
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Web
Imports System.Xml
Imports System.Text
Imports System.Data.Sql
Imports System.Data.SqlClient
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Providers.WebService
Imports GartaNia.Fundamentals.Security.SecurityTokenClasses
Imports System.Globalization
Imports GartaNia.Fundamentals.Security


Namespace Model.Log
	Public Class PermissionLogEntry
		Inherits GartaNiaObject


		''' <summary>
		''' Day-first pattern used with the invariant culture by ActionDate_LocalTime_String, so the
		''' output does not depend on the machine's culture.
		''' </summary>
		Public Const CONST_SYSTEM_DATETIME_PATTERN As String = "dd-MM-yyyy HH:mm:ss"

		''' <summary>
		''' Do not change, because sql statements relay on this string
		''' </summary>
		''' <remarks>Date format is an american one exprlicitly written in the sql statement in the database</remarks>
		Public Const CONST_SQL_DATETIME_PATTERN As String = "MM-dd-yyyy HH:mm:ss"

		''' <summary>
		''' Date-only counterpart of the system pattern, also day first.
		''' </summary>
		Public Const CONST_SYSTEM_DATE_PATTERN As String = "dd-MM-yyyy"


		''' <summary>
		''' Friend constructor; code outside the assembly uses Create, which rejects a null
		''' provider.
		''' </summary>
		Friend Sub New(ByVal provider As Provider)
			MyBase.New(provider)
		End Sub
		Public Shared Function Create(ByVal provider As Provider) As PermissionLogEntry
			If provider Is Nothing Then
				Throw New ArgumentNullException("provider")
			End If
			Return New PermissionLogEntry(provider)
		End Function

		Private _PermissionLogEntryId As Integer
		Public Property PermissionLogEntryId() As Integer
			Get
				Return Me._PermissionLogEntryId
			End Get
			Set(ByVal value As Integer)
				Me._PermissionLogEntryId = value
			End Set
		End Property

		Private _Type As PermissionLogEntryType
		Public Property Type() As PermissionLogEntryType
			Get
				Return Me._Type
			End Get
			Set(ByVal value As PermissionLogEntryType)
				Me._Type = value
			End Set
		End Property
		''' <summary>
		''' The label is resolved through EnumValueToLabel with this object's provider, whereas
		''' Action_DisplayName uses the overload without a provider.
		''' </summary>
		Public ReadOnly Property Type_DisplayName() As String
			Get
				Return EnumValueToLabel.EnumValueToString(Me.Provider, Me.Type)
			End Get
		End Property

		Private _Type_Image As Images
		''' <summary>
		''' Chosen from Type on every read: User gives userPlainSmall, Group gives groupPlainSmall,
		''' and any other type returns Nothing.
		''' </summary>
		Public ReadOnly Property Type_Image() As Images
			Get
				Select Case Type
					Case PermissionLogEntryType.User : Return Images.userPlainSmall
					Case PermissionLogEntryType.Group : Return Images.groupPlainSmall
					Case Else : Return Nothing
				End Select
			End Get
		End Property
		Private _Type_Image16x16 As Bitmap
		''' <summary>
		''' Plain storage set by callers; it is not derived from Type_Image and ToXml does not write
		''' it.
		''' </summary>
		Public Property Type_Image16x16() As Bitmap
			Get
				Return Me._Type_Image16x16
			End Get
			Set(ByVal value As Bitmap)
				Me._Type_Image16x16 = value
			End Set
		End Property

		Private _GroupOrUserId As Integer
		Public Property GroupOrUserId() As Integer
			Get
				Return Me._GroupOrUserId
			End Get
			Set(ByVal value As Integer)
				Me._GroupOrUserId = value
			End Set
		End Property

		Private _Name As String
		Public Property Name() As String
			Get
				Return Me._Name
			End Get
			Set(ByVal value As String)
				Me._Name = value
			End Set
		End Property

		Private _RoleId As Integer
		Public Property RoleId() As Integer
			Get
				Return Me._RoleId
			End Get
			Set(ByVal value As Integer)
				Me._RoleId = value
			End Set
		End Property

		Private _RoleType As RoleType
		Public Property RoleType() As RoleType
			Get
				Return Me._RoleType
			End Get
			Set(ByVal value As RoleType)
				Me._RoleType = value
			End Set
		End Property

		''' <summary>
		''' True for exactly the six listed role types and false for every other RoleType value.
		''' </summary>
		Public ReadOnly Property IsRealRoleType() As Boolean
			Get
				Select Case Me.RoleType
					Case RoleType.NoSecurity,
						RoleType.Deny,
						RoleType.Inherited,
						RoleType.Mixed,
						RoleType.Custom,
						RoleType.Owner
						Return True

					Case Else
						Return False
				End Select
			End Get
		End Property

		Private _Role As String
		Public Property Role() As String
			Get
				Return Me._Role
			End Get
			Set(ByVal value As String)
				Me._Role = value
			End Set
		End Property

		Private _Action As PermissionLogEntryActionType
		Public Property Action() As PermissionLogEntryActionType
			Get
				Return Me._Action
			End Get
			Set(ByVal value As PermissionLogEntryActionType)
				Me._Action = value
			End Set
		End Property

		Public ReadOnly Property Action_DisplayName() As String
			Get
				Return EnumValueToLabel.EnumValueToString(Me.Action)
			End Get
		End Property

		Private _ActionDate As Date
		Public Property ActionDate() As DateTime
			Get
				Return Me._ActionDate
			End Get
			Set(ByVal value As DateTime)
				Me._ActionDate = value
			End Set
		End Property

		''' <summary>
		''' Local-time view of ActionDate; the setter converts to universal time, so the stored
		''' value stays in UTC.
		''' </summary>
		Public Property ActionDate_LocalTime() As DateTime
			Get
				Return Me.ActionDate.ToLocalTime
			End Get
			Set(ByVal value As DateTime)
				Me.ActionDate = value.ToUniversalTime
			End Set
		End Property

		''' <summary>
		''' Converts to local time first and then formats, so the text shows the viewer's local
		''' clock in day-month-year order.
		''' </summary>
		Public ReadOnly Property ActionDate_LocalTime_String() As String
			Get
				Return Me.ActionDate_LocalTime.ToString(CONST_SYSTEM_DATETIME_PATTERN, CultureInfo.InvariantCulture)
			End Get
		End Property

		Private _PerformedBy As Integer
		Public Property PerformedBy() As Integer
			Get
				Return Me._PerformedBy
			End Get
			Set(ByVal value As Integer)
				Me._PerformedBy = value
			End Set
		End Property

		Private _PerformedBy_Name As String
		Public Property PerformedBy_Name() As String
			Get
				Return Me._PerformedBy_Name
			End Get
			Set(ByVal value As String)
				Me._PerformedBy_Name = value
			End Set
		End Property

		Private _PerformedBy_DisplayName As String
		Public Property PerformedBy_DisplayName() As String
			Get
				Return Me._PerformedBy_DisplayName
			End Get
			Set(ByVal value As String)
				Me._PerformedBy_DisplayName = value
			End Set
		End Property


		Private _RecordsCount As Integer
		Public Property RecordsCount() As Integer
			Get
				Return Me._RecordsCount
			End Get
			Set(ByVal value As Integer)
				Me._RecordsCount = value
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
		Public ReadOnly Property TableId_DisplayName() As String
			Get
				Return EnumValueToLabel.EnumValueToString(Me.Provider, Me.TableId)
			End Get
		End Property

		''' <summary>
		''' Computed from TableId on every read through GetDefaultImageByTableId; unlike
		''' TableId_Image16x16 it has no backing field.
		''' </summary>
		Public ReadOnly Property TableId_Image() As Images
			Get
				Return GetDefaultImageByTableId(Me.TableId)
			End Get
		End Property

		Private _TableId_Image16x16 As Bitmap
		Public Property TableId_Image16x16() As Bitmap
			Get
				Return Me._TableId_Image16x16
			End Get
			Set(ByVal value As Bitmap)
				Me._TableId_Image16x16 = value
			End Set
		End Property


		Private _OuItemId As Integer
		Public Property OuItemId() As Integer
			Get
				Return Me._OuItemId
			End Get
			Set(ByVal value As Integer)
				Me._OuItemId = value
			End Set
		End Property


		Private _OuItemName As String
		Public Property OuItemName() As String
			Get
				Return Me._OuItemName
			End Get
			Set(ByVal value As String)
				Me._OuItemName = value
			End Set
		End Property


		''' <summary>
		''' Never returns Nothing: a Nothing result from the store becomes an empty list, so callers
		''' can iterate without a null check.
		''' </summary>
		Public Shared Function LoadPermissionLog(ByVal provider As Provider, ByVal searchQuery As PermissionLogSearchQuery) As GartaNiaObjectList(Of PermissionLogEntry)
			If provider Is Nothing Then
				Throw New ArgumentNullException("provider")
			End If
			Dim result As GartaNiaObjectList(Of PermissionLogEntry) = provider.PermissionLogEntry.LoadPermissionLog(searchQuery)
			If result Is Nothing Then
				result = New GartaNiaObjectList(Of PermissionLogEntry)
			End If
			Return result
		End Function

		''' <summary>
		''' Enums are written as integers; bitmaps and derived display values are not written and
		''' are rebuilt from the stored fields.
		''' </summary>
		Public Overrides Function ToXml(ByVal parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
			Dim currentElement As XmlElement = MyBase.ToXml(parentElement)

			SetAttribute(currentElement, "permissionLogEntryId", Me.PermissionLogEntryId)
			SetAttribute(currentElement, "type", CInt(Me.Type))
			SetAttribute(currentElement, "name", Me.Name)
			SetAttribute(currentElement, "role", Me.Role)
			SetAttribute(currentElement, "action", CInt(Me.Action))
			SetAttribute(currentElement, "actionDate", Me.ActionDate)
			SetAttribute(currentElement, "performedBy", Me.PerformedBy)
			SetAttribute(currentElement, "performedBy_Name", Me.PerformedBy_Name)
			SetAttribute(currentElement, "performedBy_DisplayName", Me.PerformedBy_DisplayName)
			SetAttribute(currentElement, "recordsCount", Me.RecordsCount)
			SetAttribute(currentElement, "tableId", CInt(Me.TableId))
			SetAttribute(currentElement, "ouItemName", OuItemName)
			SetAttribute(currentElement, "ouItemId", OuItemId)
			SetAttribute(currentElement, "roleId", RoleId)
			SetAttribute(currentElement, "roleType", CInt(RoleType))
			SetAttribute(currentElement, "groupOrUserId", GroupOrUserId)

			Return currentElement
		End Function
		''' <summary>
		''' Tag name is checked first; integer attributes are assigned to the enum properties Type,
		''' Action and TableId through implicit conversion.
		''' </summary>
		Public Shared Function FromXml(ByVal provider As Provider, ByVal currentElement As System.Xml.XmlElement) As PermissionLogEntry
			If Not (currentElement.Name = GetType(PermissionLogEntry).Name) Then
				Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(PermissionLogEntry).Name, currentElement.Name))
			End If
			Dim permissionLogEntry As New PermissionLogEntry(provider)
			With permissionLogEntry
				.PermissionLogEntryId = SerializableObject.GetInteger(currentElement, "permissionLogEntryId")
				.Type = SerializableObject.GetInteger(currentElement, "type")
				.Name = SerializableObject.GetString(currentElement, "name")
				.Role = SerializableObject.GetString(currentElement, "role")
				.Action = SerializableObject.GetInteger(currentElement, "action")
				.ActionDate = SerializableObject.GetDate(currentElement, "actionDate")
				.PerformedBy = SerializableObject.GetInteger(currentElement, "performedBy")
				.PerformedBy_Name = SerializableObject.GetString(currentElement, "performedBy_Name")
				.PerformedBy_DisplayName = SerializableObject.GetString(currentElement, "performedBy_DisplayName")
				.RecordsCount = SerializableObject.GetInteger(currentElement, "recordsCount")
				.TableId = SerializableObject.GetInteger(currentElement, "tableId")
				.OuItemName = SerializableObject.GetString(currentElement, "ouItemName")
				.OuItemId = SerializableObject.GetInteger(currentElement, "ouItemId")
				' These three attributes are read only if present, so XML without them still loads
				' and the fields keep their zero defaults.
				If currentElement.HasAttribute("roleId") Then
					.RoleId = SerializableObject.GetInteger(currentElement, "roleId")
				End If
				If currentElement.HasAttribute("roleType") Then
					.RoleType = SerializableObject.GetInteger(currentElement, "roleType")
				End If
				If currentElement.HasAttribute("groupOrUserId") Then
					.GroupOrUserId = SerializableObject.GetInteger(currentElement, "groupOrUserId")
				End If
			End With
			Return permissionLogEntry
		End Function

		Public Overrides Sub Reload()

		End Sub


	End Class
End Namespace

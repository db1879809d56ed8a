' Holds the filters and paging settings for a search of which roles hold permissions on items, and
' converts them to and from XML. The three integer id lists are created the first time they are
' read, so callers can add to them without a null check, and each list also has a read-only
' semicolon-joined string form. ToXml and FromXml use the same attribute and element names, so a
' name changed in one must be changed in the other. Instances come only from Create or FromXml,
' because the constructor is Friend.
#Region "Option Statements"

Option Explicit On
Option Strict On

#End Region

#Region "Used Namespaces"

Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.SerializableObject

#End Region

Namespace Model.Permission

    Public Class RoleForItemSearchQuery
        Inherits GartaNiaObject

        ''' <summary>
        ''' Shared by all three ...String properties, so the strings for roles, item tables and
        ''' creators all use the same separator.
        ''' </summary>
        Private Const LIST_DELIMITER As String = ";"

        ''' <summary>
        ''' These may be Nothing until the matching property getter first runs, and this class reads
        ''' them only through those getters.
        ''' </summary>
        Private _RoleIdList As GartaNiaObjectList(Of Integer)
        Private _ItemTableIdList As GartaNiaObjectList(Of Integer)
        Private _CreatedByUserIdList As GartaNiaObjectList(Of Integer)

        Friend Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

        Public Shared Shadows Function Create(provider As Provider) As RoleForItemSearchQuery
            If provider Is Nothing Then Throw New ArgumentNullException("provider")

            Return New RoleForItemSearchQuery(provider)
        End Function

        Public Property [Type] As RoleForItemSearchQueryType

        Public Property RoleIdList As GartaNiaObjectList(Of Integer)
            Get
                ' Lazy creation means the getter never returns Nothing, even after the setter was
                ' given Nothing, because the next read makes a new empty list. ToXml relies on
                ' this to call ToXml on each list without a check.
                If _RoleIdList Is Nothing Then _RoleIdList = New GartaNiaObjectList(Of Integer)()
                Return _RoleIdList
            End Get
            Set(value As GartaNiaObjectList(Of Integer))
                _RoleIdList = value
            End Set
        End Property

        Public ReadOnly Property RoleIdString As String
            Get
                Return Functions.[String](Of Integer).Join(Me.RoleIdList, LIST_DELIMITER)
            End Get
        End Property

        Public Property ItemTableIdList As GartaNiaObjectList(Of Integer)
            Get
                ' Same lazy creation as RoleIdList.
                If _ItemTableIdList Is Nothing Then _ItemTableIdList = New GartaNiaObjectList(Of Integer)()
                Return _ItemTableIdList
            End Get
            Set(value As GartaNiaObjectList(Of Integer))
                _ItemTableIdList = value
            End Set
        End Property

        Public ReadOnly Property ItemTableIdString As String
            Get
                Return Functions.[String](Of Integer).Join(Me.ItemTableIdList, LIST_DELIMITER)
            End Get
        End Property

        Public Property CreatedByUserIdList As GartaNiaObjectList(Of Integer)
            Get
                ' Same lazy creation as RoleIdList.
                If _CreatedByUserIdList Is Nothing Then _CreatedByUserIdList = New GartaNiaObjectList(Of Integer)()
                Return _CreatedByUserIdList
            End Get
            Set(value As GartaNiaObjectList(Of Integer))
                _CreatedByUserIdList = value
            End Set
        End Property

        Public ReadOnly Property CreatedByUserIdString As String
            Get
                Return Functions.[String](Of Integer).Join(Me.CreatedByUserIdList, LIST_DELIMITER)
            End Get
        End Property

        Public Property RecordId As Integer

        Public Property TableId As TableId

        Public Property ShowRolesForSubitems As Boolean

        Public Overrides Sub Reload()

        End Sub

        ''' <summary>
        ''' ReferenceRecordId and ReferenceType start at 0 and Unknown, but FromXml overwrites both
        ''' with whatever the XML holds.
        ''' </summary>
        Public Property ReferenceRecordId As Integer = 0

        Public Property ReferenceType As PermissionLogEntryType = PermissionLogEntryType.Unknown


        ''' <summary>
        ''' Sets/gets the maximum number of items per page.
        ''' </summary>
        Public Property ItemsPerPage As Integer = 100

        ''' <summary>
        ''' Sets/gets the page, which items should be returned by the query. Used to achieve paging.
        ''' </summary>
        Public Property PageIndex As Integer = 0

        ''' <summary>
        ''' True, if the entire log should be loaded. False, only for the current page (PageIndex, ItemsPerPage, PageShift).
        ''' </summary>
        Public Property LoadFullLog As Boolean = False

        Public Property PageShift As Integer

        ''' <summary>
        ''' FromXml reads every enum attribute back with GetInteger and a DirectCast, so the form
        ''' SetAttribute writes for an enum must be one that GetInteger can parse.
        ''' </summary>
        Public Overrides Function ToXml(parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
            Dim self As System.Xml.XmlElement = MyBase.ToXml(parentElement)

            SetAttribute(self, "referenceRecordId", Me.ReferenceRecordId)
            SetAttribute(self, "referenceType", Me.ReferenceType)

            SetAttribute(self, "itemsPerPage", Me.ItemsPerPage)
            SetAttribute(self, "pageIndex", Me.PageIndex)
            SetAttribute(self, "pageShift", Me.PageShift)
            SetAttribute(self, "loadFullLog", Me.LoadFullLog)
            SetAttribute(self, "tableId", Me.TableId)
            SetAttribute(self, "recordId", Me.RecordId)
            SetAttribute(self, "showRolesForSubitems", Me.ShowRolesForSubitems)
            SetAttribute(self, "type", Me.Type)

            ' Each list is read through its getter, so a list that was never set is still passed
            ' to ToXml as a new empty list.
            RoleIdList.ToXml(self, "roleIdList")
            ItemTableIdList.ToXml(self, "itemTableIdList")
            CreatedByUserIdList.ToXml(self, "createdByUserIdList")
            Return self
        End Function

        ''' <summary>
        ''' The instance is created before the tag name is checked, so a wrong element throws
        ''' ArgumentException after an unused instance was made. A Nothing currentElement fails with
        ''' a NullReferenceException at the Name check, and provider is not checked here, unlike in
        ''' Create.
        ''' </summary>
        Public Shared Shadows Function FromXml(provider As Provider, currentElement As System.Xml.XmlElement) As RoleForItemSearchQuery
            Dim value As New RoleForItemSearchQuery(provider)

            If currentElement.Name <> GetType(RoleForItemSearchQuery).Name Then Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(RoleForItemSearchQuery).Name, currentElement.Name))

            value.ReferenceRecordId = GetInteger(currentElement, "referenceRecordId")
            value.ReferenceType = DirectCast(GetInteger(currentElement, "referenceType"), PermissionLogEntryType)

            value.ItemsPerPage = GetInteger(currentElement, "itemsPerPage")
            value.PageIndex = GetInteger(currentElement, "pageIndex")
            value.PageShift = GetInteger(currentElement, "pageShift")
            value.LoadFullLog = GetBoolean(currentElement, "loadFullLog")
            value.TableId = DirectCast(GetInteger(currentElement, "tableId"), TableId)
            value.RecordId = GetInteger(currentElement, "recordId")
            value.ShowRolesForSubitems = GetBoolean(currentElement, "showRolesForSubitems")
            ' DirectCast from an integer does not check that the value is a defined member, so an
            ' unknown number becomes an undefined enum value instead of an error; the same applies
            ' to ReferenceType and TableId.
            value.Type = DirectCast(GetInteger(currentElement, "type"), RoleForItemSearchQueryType)

            ' If GartaNiaObjectList.FromXml returns Nothing, the lazy getters replace it with an
            ' empty list on the next read.
            value.RoleIdList = GartaNiaObjectList(Of Integer).FromXml(currentElement, "roleIdList")
            value.ItemTableIdList = GartaNiaObjectList(Of Integer).FromXml(currentElement, "itemTableIdList")
            value.CreatedByUserIdList = GartaNiaObjectList(Of Integer).FromXml(currentElement, "createdByUserIdList")

            Return value
        End Function
    End Class

End Namespace

' Stores a permission that grants an organizational role on one object, named by ObjectId and
' ObjectTableId, and serves as the base for the user and group subclasses. Most properties are
' plain fields filled from storage or from XML. InheritedFrom and CreatedByUser instead load their
' objects through the Provider on first read and cache them. Allow, Disallow and the shared
' helpers do no storage work themselves but pass the request to Provider.Permission. ToXml and
' ExtractDataFromXml work as a pair, with each subclass calling the base version first and then
' adding its own attributes, while FromXml picks the subclass from the element name.
Imports System.Xml
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.Users

Namespace Model.Permission
Public MustInherit Class OrganizationalPermission
    Inherits Permission
    Implements IShowAllowablePermissionOnUI


    ''' <summary>
    ''' The Explicit and Allowed setters are Friend, so code outside this assembly can read these
    ''' flags but not assign them.
    ''' </summary>
    Private _Explicit As Boolean
    Private _Allowed As Boolean
    Private _Name As String
    Private _RoleName As String
    Private _InheritedFromId As Integer
    ''' <summary>
    ''' Cache for InheritedFrom. While it is Nothing, every read of InheritedFrom asks the provider
    ''' again using _InheritedFromId.
    ''' </summary>
    Private _InheritedFrom As OrganizationalPermission
    Private _InheritedType As TableId
    Private _InheritedName As String
    Private _IsInherited As Boolean
    Private _Created As DateTime
    Private _CreatedBy As Integer
    ''' <summary>
    ''' Cache for CreatedByUser, filled on the first read from CreatedBy and CreatedBy_DisplayName.
    ''' </summary>
    Private _CreatedByUser As UserInformation
    ''' <summary>
    ''' Fifty-character limit published for CreatedBy_Name. The CreatedBy_Name setter stores
    ''' whatever length it is given.
    ''' </summary>
    Public Const CreatedBy_NameMaxLength As Integer = 50
    Private _CreatedBy_Name As String
    Private _CreatedBy_DisplayName As String
    Private _ObjectId As Integer
    Private _ObjectTableId As Integer


    ''' <summary>
    ''' The constructors only forward to Permission, with the role passed as an object, as an id, or
    ''' left for later.
    ''' </summary>
    Friend Sub New(currentProvider As Provider, orgRole As OrganizationalRole)
        MyBase.New(currentProvider, orgRole)
    End Sub
    Friend Sub New(currentProvider As Provider, roleIdValue As Integer)
        MyBase.New(currentProvider, roleIdValue)
    End Sub
    Friend Sub New(currentProvider As Provider)
        MyBase.New(currentProvider)
    End Sub


    Public Property [Explicit] As Boolean
        Get
            Return _Explicit
        End Get
        Friend Set(value As Boolean)
            _Explicit = value
        End Set
    End Property
    Public Property Allowed As Boolean
        Get
            Return _Allowed
        End Get
        Friend Set(value As Boolean)
            _Allowed = value
        End Set
    End Property
    Public Property Name As String
        Get
            Return _Name
        End Get
        Set(value As String)
            _Name = value
        End Set
    End Property
    Public Property RoleName As String
        Get
            Return _RoleName
        End Get
        Set(value As String)
            _RoleName = value
        End Set
    End Property
    ''' <summary>
    ''' True only when the runtime type is OrganizationalGroupPermission; a user permission gives
    ''' False.
    ''' </summary>
    Public ReadOnly Property IsGroupPermission As Boolean
        Get
            Return TypeOf Me Is OrganizationalGroupPermission
        End Get
    End Property
    Public Property InheritedFromId As Integer
        Get
            Return _InheritedFromId
        End Get
        Set(value As Integer)
            _InheritedFromId = value
        End Set
    End Property
    ''' <summary>
    ''' Loaded lazily by id. The runtime type of Me decides the lookup, so a user permission loads
    ''' its source with LoadUserPermissionById and any other subclass uses LoadGroupPermissionById.
    ''' Once an object is assigned or loaded it stays cached, and later changes to InheritedFromId
    ''' do not refresh it.
    ''' </summary>
    Public Property InheritedFrom As OrganizationalPermission
        Get
            If _InheritedFrom Is Nothing Then
                If TypeOf Me Is OrganizationalUserPermission Then
                    _InheritedFrom = Provider.Permission.LoadUserPermissionById(_InheritedFromId)
                Else
                    _InheritedFrom = Provider.Permission.LoadGroupPermissionById(_InheritedFromId)
                End If
            End If
            Return _InheritedFrom
        End Get
        Set(value As OrganizationalPermission)
            _InheritedFrom = value
        End Set
    End Property
    Public Property InheritedType As TableId Implements IShowAllowablePermissionOnUI.InheritedType
        Get
            Return _InheritedType
        End Get
        Set(value As TableId)
            _InheritedType = value
        End Set
    End Property
    Public Property InheritedName As String
        Get
            Return _InheritedName
        End Get
        Set(value As String)
            _InheritedName = value
        End Set
    End Property
    Public Property IsInherited As Boolean
        Get
            Return _IsInherited
        End Get
        Set(value As Boolean)
            _IsInherited = value
        End Set
    End Property
    Public Property Created As Date
        Get
            Return _Created
        End Get
        Set(value As Date)
            _Created = value
        End Set
    End Property
    ''' <summary>
    ''' Local-time view of Created. The getter applies ToLocalTime and the setter stores
    ''' ToUniversalTime. For example, at UTC+2, setting 14:00 local stores 12:00 in Created.
    ''' </summary>
    Public Property Created_LocalTime As Date
        Get
            Return Created.ToLocalTime
        End Get
        Set(value As Date)
            Created = value.ToUniversalTime
        End Set
    End Property
    Public Property CreatedBy As Integer
        Get
            Return _CreatedBy
        End Get
        Set(value As Integer)
            _CreatedBy = value
        End Set
    End Property
    ''' <summary>
    ''' Loaded on the first read with the current CreatedBy and CreatedBy_DisplayName, so both
    ''' should be set beforehand. Once cached, a changed CreatedBy does not reload it.
    ''' </summary>
    Public Property CreatedByUser As UserInformation
        Get
            If _CreatedByUser Is Nothing Then
                _CreatedByUser = UserInformation.LoadById(Provider, CreatedBy, CreatedBy_DisplayName)
            End If
            Return _CreatedByUser
        End Get
        Set(value As UserInformation)
            _CreatedByUser = value
        End Set
    End Property
    Public Property CreatedBy_Name As String
        Get
            Return _CreatedBy_Name
        End Get
        Set(value As String)
            _CreatedBy_Name = value
        End Set
    End Property
    Public Property CreatedBy_DisplayName As String
        Get
            Return _CreatedBy_DisplayName
        End Get
        Set(value As String)
            _CreatedBy_DisplayName = value
        End Set
    End Property
    Public Property ObjectId As Integer
        Get
            Return _ObjectId
        End Get
        Set(value As Integer)
            _ObjectId = value
        End Set
    End Property
    Public Property ObjectTableId As Integer
        Get
            Return _ObjectTableId
        End Get
        Set(value As Integer)
            _ObjectTableId = value
        End Set
    End Property


    ''' <summary>
    ''' Returns without effect when PermissionId is 0 or the permission is already allowed. This
    ''' method never sets Allowed itself; any change to the flag is left to
    ''' Provider.Permission.Allow.
    ''' </summary>
    Public Sub Allow()
        If PermissionId = 0 Then Return
        If _Allowed Then Return
        If Provider Is Nothing Then _
            Throw New ArgumentNullException("provider")
        Provider.Permission.Allow(Me)
    End Sub
    ''' <summary>
    ''' Has no PermissionId check, unlike Allow. It returns only when Allowed is already False, and
    ''' leaves the flag change to Provider.Permission.Disallow.
    ''' </summary>
    Public Sub Disallow()
        If Not _Allowed Then Return
        If Provider Is Nothing Then _
            Throw New ArgumentNullException("provider")
        Provider.Permission.Disallow(Me)
    End Sub
    ''' <summary>
    ''' Writes ids and flat values only. InheritedFrom and CreatedByUser are not serialized, so
    ''' after reading back they are rebuilt lazily from inheritedFromId and the createdBy
    ''' attributes.
    ''' </summary>
    Public Overrides Function ToXml(parentElement As XmlElement) As XmlElement
        Dim element As XmlElement = MyBase.ToXml(parentElement)

        SetAttribute(element, "objectId", ObjectId)
        SetAttribute(element, "objectTableId", ObjectTableId)
        SetAttribute(element, "explicit", [Explicit])
        SetAttribute(element, "allowed", Allowed)
        SetAttribute(element, "name", Name)
        SetAttribute(element, "roleName", RoleName)
        SetAttribute(element, "inheritedFromId", InheritedFromId)
        SetAttribute(element, "inheritedName", InheritedName)
        SetAttribute(element, "inheritedType", InheritedType)
        SetAttribute(element, "isInherited", IsInherited)
        SetAttribute(element, "created", Created)
        SetAttribute(element, "createdBy", CreatedBy)
        SetAttribute(element, "createdByDisplayName", CreatedBy_DisplayName)
        SetAttribute(element, "createdByName", CreatedBy_Name)

        Return element
    End Function
    ''' <summary>
    ''' Chooses the subclass by element name. For example, an element named
    ''' OrganizationalUserPermission goes to OrganizationalUserPermission.FromXml, and any other
    ''' name yields Nothing.
    ''' </summary>
    Public Shared Shadows Function FromXml(currentProvider As Provider, currentElement As XmlElement) As OrganizationalPermission
        Dim result As OrganizationalPermission = Nothing

        Select Case currentElement.Name
            Case GetType(OrganizationalUserPermission).Name
                result = OrganizationalUserPermission.FromXml(currentProvider, currentElement)
            Case GetType(OrganizationalGroupPermission).Name
                result = OrganizationalGroupPermission.FromXml(currentProvider, currentElement)
        End Select

        Return result
    End Function
    ''' <summary>
    ''' Reads the Permission attributes first, then each attribute below only when present. A
    ''' missing attribute leaves the target's current value, such as a constructor default,
    ''' unchanged.
    ''' </summary>
    Public Shared Shadows Sub ExtractDataFromXml(currentElement As XmlElement, ByRef target As OrganizationalPermission)
        Permission.ExtractDataFromXml(currentElement, target)

        If currentElement.HasAttribute("objectId") Then
            target.ObjectId = GetInteger(currentElement, "objectId")
        End If
        If currentElement.HasAttribute("objectTableId") Then
            target.ObjectTableId = GetInteger(currentElement, "objectTableId")
        End If
        If currentElement.HasAttribute("explicit") Then
            target.Explicit = GetBoolean(currentElement, "explicit")
        End If
        If currentElement.HasAttribute("allowed") Then
            target.Allowed = GetBoolean(currentElement, "allowed")
        End If
        If currentElement.HasAttribute("name") Then
            target.Name = GetString(currentElement, "name")
        End If
        If currentElement.HasAttribute("roleName") Then
            target.RoleName = GetString(currentElement, "roleName")
        End If
        If currentElement.HasAttribute("inheritedFromId") Then
            target.InheritedFromId = GetInteger(currentElement, "inheritedFromId")
        End If
        If currentElement.HasAttribute("isInherited") Then
            target.IsInherited = GetBoolean(currentElement, "isInherited")
        End If
        If currentElement.HasAttribute("inheritedType") Then
            ' Read as an integer and cast to TableId. The VB enum conversion accepts any integer,
            ' including one with no named member.
            target.InheritedType = CType(GetInteger(currentElement, "inheritedType"), TableId)
        End If
        If currentElement.HasAttribute("inheritedName") Then
            target.InheritedName = GetString(currentElement, "inheritedName")
        End If
        If currentElement.HasAttribute("created") Then
            target.Created = GetDate(currentElement, "created")
        End If
        If currentElement.HasAttribute("createdBy") Then
            target.CreatedBy = GetInteger(currentElement, "createdBy")
        End If
        If currentElement.HasAttribute("createdByDisplayName") Then
            target.CreatedBy_DisplayName = GetString(currentElement, "createdByDisplayName")
        End If
        If currentElement.HasAttribute("createdByName") Then
            target.CreatedBy_Name = GetString(currentElement, "createdByName")
        End If
    End Sub
    Public Overrides ReadOnly Property PermissionType As PermissionType
        Get
        End Get
    End Property


    ''' <summary>
    ''' Each provider-taking helper below throws ArgumentNullException when the provider is Nothing
    ''' and otherwise passes its arguments unchanged to Provider.Permission.
    ''' </summary>
    Public Shared Function LoadByNodeIdAndType(currentProvider As Provider, nodeId As Integer, nodeTypeValue As NodeType) As GartaNiaObjectList(Of Permission)
        If currentProvider Is Nothing Then _
            Throw New ArgumentNullException("provider")
        Return currentProvider.Permission.LoadByNodeIdAndType(nodeId, nodeTypeValue)
    End Function
    Public Shared Function IsObjectDisconnected(currentProvider As Provider, objectIdValue As Integer, objectTableIdValue As TableId) As Boolean
        If currentProvider Is Nothing Then _
           Throw New ArgumentNullException("provider")
        Return currentProvider.Permission.IsObjectDisconnected(objectIdValue, objectTableIdValue)
    End Function
    Public Shared Sub Disconnect(currentProvider As Provider, objectIdValue As Integer, objectTableIdValue As TableId)
        If currentProvider Is Nothing Then _
           Throw New ArgumentNullException("provider")
        currentProvider.Permission.Disconnect(objectIdValue, objectTableIdValue)
    End Sub
    Public Shared Sub Connect(currentProvider As Provider, objectIdValue As Integer, objectTableIdValue As TableId)
        If currentProvider Is Nothing Then _
           Throw New ArgumentNullException("provider")
        currentProvider.Permission.Connect(objectIdValue, objectTableIdValue)
    End Sub
    Public Shared Sub Unroot(currentProvider As Provider, objectIdValue As Integer, objectTableIdValue As TableId)
        If currentProvider Is Nothing Then _
          Throw New ArgumentNullException("provider")
        currentProvider.Permission.Unroot(objectIdValue, objectTableIdValue)
    End Sub
    ''' <summary>
    ''' Exactly six table ids return True: groups, tasks, organizational units, standards, standard
    ''' groups and creation domains. Every other value returns False.
    ''' </summary>
    Public Shared Function IsTableIdSupportedByOrganizationalPermission(tableIdValue As TableId) As Boolean
        Select Case tableIdValue
            Case TableId.Tbl_Groups, TableId.Tbl_Tasks,
                 TableId.Tbl_OrganizationalUnits, TableId.Tbl_Standards,
                 TableId.Tbl_StandardGroups, TableId.Tbl_CreationDomains
                Return True
        End Select
        Return False
    End Function
    ''' <summary>
    ''' Eight node types return True, and anything else reaches Case Else. The set differs from the
    ''' table list above; for example, Departments appears only here and Tasks only there.
    ''' </summary>
    Public Shared Function IsNodeTypeSupportedByOrganizationalPermission(nodeTypeValue As NodeType) As Boolean
        Select Case nodeTypeValue
            Case NodeType.Groups,
                 NodeType.Departments,
                 NodeType.Managements,
                 NodeType.Enterprises,
                 NodeType.OrganizationalUnits,
                 NodeType.Divisions,
                 NodeType.Standards,
                 NodeType.StandardGroups
                Return True

            Case Else
                Return False
        End Select
    End Function
    Public Shared Function LoadPermissionRootForObject(currentProvider As Provider, objectIdValue As Integer, objectTableIdValue As TableId) As Model.Nodes.NodeBase
        If currentProvider Is Nothing Then _
           Throw New ArgumentNullException("provider")
        Return currentProvider.Permission.LoadPermissionRootForObject(objectIdValue, objectTableIdValue)
    End Function
End Class
End Namespace

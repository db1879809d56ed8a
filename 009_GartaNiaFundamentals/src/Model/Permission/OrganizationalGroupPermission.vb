' Represents an organizational permission granted to a user group, adding the group id, the group
' object, its group type and its synchronize source to the base permission. The role-and-group
' constructor copies the id and source from a Group object, while the other constructors set only
' the id or nothing at all. ToXml and FromXml round-trip the three scalar values as integer
' attributes on the element the base class writes. The Group object itself is never serialized, so
' a permission read from XML carries only GroupId.
Imports GartaNia.Fundamentals.Model.Users
Imports System.Xml
Imports GartaNia.Fundamentals.Enums

Namespace Model.Permission
''' <summary>
''' The organizational group permission class.
''' </summary>
Public NotInheritable Class OrganizationalGroupPermission
    Inherits OrganizationalPermission
    Implements IShowGroupPermissionOnUI
#Region "Fields"

#Region "Database Members"

    Private _GroupId As Integer

    Private _Group As Group

    ''' <summary>
    ''' Despite its name, this field holds a Group.GroupTypes value rather than a Boolean, and it is
    ''' serialized as that enum's integer value.
    ''' </summary>
    Private _IsLocal As Group.GroupTypes

    Private _SynchronizeSource As SynchronizeSource

#End Region

#End Region

#Region "Properties"

    ''' <summary>
    ''' Gets the permission type (group).
    ''' </summary>
    Public Overrides ReadOnly Property PermissionType As Enums.PermissionType
        Get
            ' Fixed value that marks this subclass as a group permission, as opposed to other
            ' kinds of OrganizationalPermission.
            Return Enums.PermissionType.Group
        End Get

    End Property

#Region "Database properties"

    ''' <summary>
    ''' Gets or sets the id of the group.
    ''' </summary>
    Public Property GroupId As Integer
        Get
            Return _GroupId
        End Get
        Friend Set(value As Integer)
            _GroupId = value
        End Set
    End Property

    ''' <summary>
    ''' Gets the user group.
    ''' </summary>
    Public Property [Group] As Group
        Get
            Return _Group
        End Get
        Friend Set(value As Group)
            _Group = value
        End Set
    End Property

    ''' <summary>
    ''' Has a public setter, unlike GroupId and Group, whose setters are Friend, so code outside the
    ''' assembly can change the group type shown on the UI.
    ''' </summary>
    Public Property IsLocal As Group.GroupTypes Implements IShowGroupPermissionOnUI.IsLocal
        Get
            Return _IsLocal
        End Get
        Set(value As Group.GroupTypes)
            _IsLocal = value
        End Set
    End Property

    Public Property SynchronizeSource As SynchronizeSource Implements IShowGroupPermissionOnUI.SynchronizeSource
        Get
            Return _SynchronizeSource
        End Get
        Set(value As SynchronizeSource)
            _SynchronizeSource = value
        End Set
    End Property

#End Region

#End Region

#Region "Constructors"

    ''' <summary>
    ''' Dereferences [group], so passing Nothing throws. GroupId and SynchronizeSource are copied
    ''' from the group, but IsLocal is not and keeps its default.
    ''' </summary>
    Friend Sub New(provider As Provider, organizationalRole As OrganizationalRole, [group] As [Group])
        MyBase.New(provider, organizationalRole)
        Me._Group = [group]
        Me._GroupId = [group].GroupId
        Me._SynchronizeSource = [group].SynchronizeSource
    End Sub

    ''' <summary>
    ''' Sets only the id; Group stays Nothing, so code that needs the Group object must load it
    ''' separately.
    ''' </summary>
    Friend Sub New(provider As Provider, groupId As Integer)
        MyBase.New(provider)
        Me._GroupId = groupId
    End Sub

    Friend Sub New(provider As Provider)
        MyBase.New(provider)
    End Sub

#End Region

#Region "Public functions"

    Public Shared Shadows Function Create(provider As Provider) As OrganizationalGroupPermission
        If provider Is Nothing Then
            Throw New ArgumentNullException("provider")
        End If
        Return New OrganizationalGroupPermission(provider)
    End Function

    ''' <summary>
    ''' The object initializer runs after the constructor, so ObjectId, ObjectTableId and RoleId
    ''' overwrite whatever the base constructor set. The TableId enum is stored as its integer
    ''' value.
    ''' </summary>
    Public Shared Shadows Function Create(provider As Provider, roleId As Integer, objectId As Integer, objectTableId As TableId, groupId As Integer) As OrganizationalGroupPermission
        If provider Is Nothing Then
            Throw New ArgumentNullException("provider")
        End If
        Return New OrganizationalGroupPermission(provider, groupId) With {.ObjectId = objectId, .ObjectTableId = CInt(objectTableId), .RoleId = roleId}
    End Function

    Public Shared Shadows Function Create(provider As Provider, organizationalRole As OrganizationalRole, [group] As [Group]) As OrganizationalGroupPermission
        If provider Is Nothing Then
            Throw New ArgumentNullException("provider")
        End If
        Return New OrganizationalGroupPermission(provider, organizationalRole, [group])
    End Function

#End Region

#Region "Serialization"

    ''' <summary>
    ''' The base class creates and fills the element first. The three group attributes are then
    ''' added to that same element, with enums written through CInt, so ExtractDataFromXml can read
    ''' them back using GetInteger.
    ''' </summary>
    Public Overrides Function ToXml(parentElement As XmlElement) As XmlElement
        Dim permissionElement = MyBase.ToXml(parentElement)
        SetAttribute(permissionElement, "groupId", GroupId)
        SetAttribute(permissionElement, "isLocal", CInt(IsLocal))
        SetAttribute(permissionElement, "synchronizeSource", CInt(SynchronizeSource))
        Return permissionElement
    End Function

    ''' <summary>
    ''' Starts from a bare instance, so any attribute that is missing from the element leaves the
    ''' matching property at its default, for example GroupId 0.
    ''' </summary>
    Public Overloads Shared Function FromXml(provider As Provider, currentElement As XmlElement) As OrganizationalGroupPermission
        Dim permission = New OrganizationalGroupPermission(provider)
        ExtractDataFromXml(currentElement, permission)
        Return permission
    End Function

    Public Overloads Shared Sub ExtractDataFromXml(currentElement As XmlElement, ByRef permission As OrganizationalGroupPermission)
        ' The DirectCast makes overload resolution pick the base-class overload, which reads the
        ' shared permission attributes; without the cast this call would select this same method
        ' and call itself.
        ExtractDataFromXml(currentElement, DirectCast(permission, OrganizationalPermission))
        ' Each attribute is optional and read only if present. For isLocal="2", the value 2 is
        ' cast back to Group.GroupTypes without checking that it is a defined member.
        If currentElement.HasAttribute("groupId") Then permission.GroupId = SerializableObject.GetInteger(currentElement, "groupId")
        If currentElement.HasAttribute("isLocal") Then permission.IsLocal = CType(SerializableObject.GetInteger(currentElement, "isLocal"), Group.GroupTypes)
        If currentElement.HasAttribute("synchronizeSource") Then permission.SynchronizeSource = CType(SerializableObject.GetInteger(currentElement, "synchronizeSource"), SynchronizeSource)
    End Sub

#End Region
End Class
End Namespace

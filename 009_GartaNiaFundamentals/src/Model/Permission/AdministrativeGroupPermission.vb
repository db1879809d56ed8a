' Represents a grant of an administrative role to a user group; it matches ABGroupPermission but
' derives from AdministrativePermission. It reports the Group permission type and supplies IsLocal
' and SynchronizeSource to IShowGroupPermissionOnUI. The Group-based Create keeps the group object
' and copies its id and synchronize source. The id-based Create stores only the group id, so the
' Group property works only on the first path.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.Users

Namespace Model.Permission

    Public NotInheritable Class AdministrativeGroupPermission
        Inherits AdministrativePermission
        Implements IShowGroupPermissionOnUI

#Region "Private Instance Members"
        Private _GroupId As Integer
        Private _Group As [Group]
        ''' <summary>
        ''' This field is typed as GroupTypes and is set only through its public setter, never by a
        ''' constructor.
        ''' </summary>
        Private _IsLocal As Group.GroupTypes
        Private _SynchronizeSource As SynchronizeSource
#End Region

#Region "Constructors"
        Friend Sub New(ByVal provider As Provider, ByVal administrativeRole As AdministrativeRole, ByVal group As [Group])
            MyBase.New(provider, administrativeRole)
            ' The group must be non-null, because its GroupId and SynchronizeSource are read
            ' immediately afterwards.
            _Group = group
            _GroupId = group.GroupId
            _SynchronizeSource = group.SynchronizeSource
        End Sub

        Friend Sub New(ByVal provider As Provider, ByVal roleId As Integer, ByVal groupId As Integer)
            MyBase.New(provider, roleId)
            ' This path leaves _Group as Nothing, so reading Group on such an instance throws
            ' NotImplementedException.
            _GroupId = groupId
        End Sub
#End Region

#Region "Implementation of inherited methods from abstract class Permission"
        Public Overrides ReadOnly Property PermissionType As PermissionType
            Get
                ' ABGroupPermission returns the same value, so this property alone does not
                ' separate administrative group grants from access-based ones; the runtime type or
                ' the role does.
                Return fundamentals.Enums.PermissionType.Group
            End Get
        End Property
#End Region

#Region "Public Properties"
        Public Property GroupId As Integer
            Get
                Return _GroupId
            End Get
            Friend Set(value As Integer)
                ' The Friend setter changes the id without touching _Group, so after such a change
                ' GroupId and Group.GroupId can differ.
                _GroupId = value
            End Set
        End Property

        Public Property [Group] As [Group]
            Get
                ' An instance built from ids alone fails here with an exception rather than
                ' handing back Nothing.
                If _Group Is Nothing Then Throw New NotImplementedException
                Return _Group
            End Get
            Friend Set(value As [Group])
                _Group = value
            End Set
        End Property

        Public Property IsLocal() As Group.GroupTypes Implements IShowGroupPermissionOnUI.IsLocal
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

#Region "Static Public Methods and Functions"
        Public Shared Function Create(ByVal provider As Provider, ByVal administrativeRole As AdministrativeRole, ByVal group As [Group]) As AdministrativeGroupPermission
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return New AdministrativeGroupPermission(provider, administrativeRole, group)
        End Function
        Public Shared Function Create(ByVal provider As Provider, ByVal roleId As Integer, ByVal groupId As Integer) As AdministrativeGroupPermission
            ' Only the provider is validated; roleId and groupId are passed through unchecked, so
            ' zero or negative ids are accepted.
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return New AdministrativeGroupPermission(provider, roleId, groupId)
        End Function

#End Region

    End Class
End Namespace

' Represents a role reporting RoleType.OrganizationalRole. Create rejects a Nothing provider and
' returns an empty instance, and LoadAll lists every such role from the provider.
Imports GartaNia.Fundamentals.Enums

Namespace Model.Permission
Public Class OrganizationalRoleRole
    Inherits Role

    Friend Sub New(currentProvider As Provider)
        MyBase.New(currentProvider)
    End Sub
    Public Overrides ReadOnly Property RoleType As RoleType
        Get
            Return RoleType.OrganizationalRole
        End Get
    End Property

    Public Shared Function Create(currentProvider As Provider) As OrganizationalRoleRole
        If currentProvider Is Nothing Then _
           Throw New ArgumentNullException("provider")
        Return New OrganizationalRoleRole(currentProvider)
    End Function
    ''' <summary>
    ''' No provider check is made here, unlike Create.
    ''' </summary>
    Public Shared Function LoadAll(currentProvider As Provider) As GartaNiaObjectList(Of OrganizationalRoleRole)
        Return currentProvider.Role.LoadAllOrganizationalRoleRoles()
    End Function
End Class
End Namespace

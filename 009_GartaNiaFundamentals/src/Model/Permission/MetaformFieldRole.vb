' Sealed Role subtype for metaform fields. Create and LoadAll follow the same pattern as the other
' roles, and LoadById narrows the general Role.LoadByRoleId lookup to this subclass.
Imports GartaNia.Fundamentals.Enums
Namespace Model.Permission

  Public NotInheritable Class MetaformFieldRole
    Inherits Role

#Region " Constructors "

    Friend Sub New(ByVal provider As Provider)
      MyBase.New(provider)
    End Sub

    Public Shared Shadows Function Create(ByVal provider As Provider) As MetaformFieldRole
      If provider Is Nothing Then Throw New ArgumentNullException("provider")
      Return New MetaformFieldRole(provider)
    End Function

#End Region

#Region " Properties & Methods (Overriding)"

    Public Overrides ReadOnly Property RoleType As RoleType
      Get
        Return Enums.RoleType.MetaformFieldRole
      End Get
    End Property

#End Region

#Region " Class Methods "

    Public Shared Function LoadAll(ByVal provider As Provider) As GartaNiaObjectList(Of MetaformFieldRole)
      Return provider.Role.LoadAllMetaformFieldRoles()
    End Function

    Public Shared Shadows Function LoadById(ByVal provider As Provider, ByVal id As Integer) As MetaformFieldRole
      ' The base Role lookup may yield any Role subclass. A missing role and a role of another
      ' type both give Nothing, so callers cannot tell the two apart.
      Dim loadedRole As Role = Role.LoadByRoleId(provider, id, False)
      If loadedRole IsNot Nothing AndAlso TypeOf loadedRole Is MetaformFieldRole Then
        Return CType(loadedRole, MetaformFieldRole)
      End If
      Return Nothing
    End Function

#End Region

  End Class

End Namespace

' Defines the role kind used for project type permissions: Create builds an empty one, RoleType
' reports ProjectType, and LoadAll returns every stored project type role from the provider.
Imports GartaNia.Fundamentals.Enums


Namespace Model.Permission
  Public NotInheritable Class ProjectTypeRole
    Inherits Role

#Region " Constructors "

    Friend Sub New(provider As Provider)
      MyBase.New(provider)
    End Sub

#End Region

    Public Shared Function Create(provider As Provider) As ProjectTypeRole
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If

      Return New ProjectTypeRole(provider)
    End Function

    Public Overrides ReadOnly Property RoleType As GartaNia.Fundamentals.Enums.RoleType
      Get
        Return GartaNia.Fundamentals.Enums.RoleType.ProjectType
      End Get
    End Property

    ''' <summary>
    ''' Unlike Create, this does not check provider before using it.
    ''' </summary>
    Public Shared Function LoadAll(provider As Provider) As GartaNiaObjectList(Of ProjectTypeRole)
      Return provider.Role.LoadAllProjectTypeRoles
    End Function
  End Class
End Namespace

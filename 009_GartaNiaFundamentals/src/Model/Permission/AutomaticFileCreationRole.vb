' Role subtype that reports AutomaticFileCreation as its RoleType. Create builds one after
' rejecting a Nothing provider, and LoadAll takes every such role from the provider's Role store.
Imports GartaNia.Fundamentals.Enums

Namespace Model.Permission
Public NotInheritable Class AutomaticFileCreationRole
  Inherits Role

#Region "Private declarations"
#End Region

#Region "Constructors"
  Friend Sub New(ByVal provider As Provider)
    MyBase.New(provider)
  End Sub
#End Region

#Region "Public factory routines"
  Public Shared Function Create(ByVal provider As Provider) As AutomaticFileCreationRole
    If provider Is Nothing Then Throw New ArgumentNullException("provider")
    Return New AutomaticFileCreationRole(provider)
  End Function

  ''' <summary>
  ''' Unlike Create, there is no guard here, so a Nothing provider throws a NullReferenceException.
  ''' </summary>
  Public Shared Function LoadAll(ByVal provider As Provider) As GartaNiaObjectList(Of AutomaticFileCreationRole)
    Return provider.Role.LoadAllAutomaticFileCreationRoles
  End Function

#End Region

  Public Overrides ReadOnly Property RoleType() As RoleType
    Get
      Return RoleType.AutomaticFileCreation
    End Get
  End Property

End Class
End Namespace

' Role subtype whose RoleType is ExplorerView. Create builds one after rejecting a Nothing
' provider, and LoadAll fetches all such roles from the provider's Role store.
Imports GartaNia.Fundamentals.Enums

Namespace Model.Permission
Public Class ExplorerViewRole
  Inherits Role

#Region "Private declarations"
#End Region

#Region "Constructors"
  Friend Sub New(ByVal provider As Provider)
    MyBase.New(provider)
  End Sub
#End Region

#Region "Public factory routines"
  Public Shared Function Create(ByVal provider As Provider) As ExplorerViewRole
    If provider Is Nothing Then Throw New ArgumentNullException("provider")
    Return New ExplorerViewRole(provider)
  End Function


  ''' <summary>
  ''' Unlike Create, this has no provider guard, so Nothing throws a NullReferenceException.
  ''' </summary>
  Public Shared Function LoadAll(ByVal provider As Provider) As GartaNiaObjectList(Of ExplorerViewRole)
    Return provider.Role.LoadAllExplorerViewRoles
  End Function
#End Region

  Public Overrides ReadOnly Property RoleType() As RoleType
    Get
      Return RoleType.ExplorerView
    End Get
  End Property
End Class
End Namespace

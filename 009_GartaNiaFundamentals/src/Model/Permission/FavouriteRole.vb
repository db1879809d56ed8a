' Role subtype whose RoleType is Favourite. Create builds one after rejecting a Nothing provider,
' and LoadAll fetches all such roles from the provider's Role store.
Imports GartaNia.Fundamentals.Enums

Namespace Model.Permission
Public Class FavouriteRole
  Inherits Role

#Region "Private declarations"
#End Region

#Region "Constructors"
  Friend Sub New(ByVal provider As Provider)
    MyBase.New (provider)
  End Sub
#End Region

  Public Overrides ReadOnly Property RoleType() As RoleType
    Get
      Return RoleType.Favourite
    End Get
  End Property

#Region "Public factory routines"
  Public Shared Function Create(ByVal provider As Provider) As FavouriteRole
    If provider Is Nothing Then Throw New ArgumentNullException("provider")
    Return New FavouriteRole(provider)
  End Function

  ''' <summary>
  ''' Unlike Create, this has no provider guard, so Nothing throws a NullReferenceException.
  ''' </summary>
  Public Shared Function LoadAll(ByVal provider As Provider) As GartaNiaObjectList(Of FavouriteRole)
    Return provider.Role.LoadAllFavouriteRoles
  End Function
#End Region

End Class
End Namespace

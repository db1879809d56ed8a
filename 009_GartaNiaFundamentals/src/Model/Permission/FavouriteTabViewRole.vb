' Role subtype for viewing favourite tabs; it carries no fields beyond the base Role and differs
' from its siblings only in the RoleType it reports. Create is the public entry point and rejects
' a Nothing provider before building the instance.
Imports GartaNia.Fundamentals.Enums

Namespace Model.Permission

  Public Class FavouriteTabViewRole
    Inherits Role

#Region " Constructors (Private)"

    Friend Sub New(ByVal provider As Provider)
      MyBase.New(provider)
    End Sub

#End Region

#Region " Constructors (Public)"

    Public Shared Function Create(ByVal provider As Provider) As FavouriteTabViewRole
      If provider Is Nothing Then Throw New ArgumentNullException("provider")
      Return New FavouriteTabViewRole(provider)
    End Function

#End Region

#Region " Properties "

#End Region

#Region " Methods "

#End Region

#Region " Properties & Methods (Overriding)"

    Public Overrides ReadOnly Property RoleType As RoleType
      Get
        Return Enums.RoleType.FavouriteTabViewRole
      End Get
    End Property

#End Region

#Region " Class Methods "

    ''' <summary>
    ''' Delegates the whole load to provider.Role; no filtering or caching happens here.
    ''' </summary>
    Public Shared Function LoadAll(ByVal provider As Provider) As GartaNiaObjectList(Of FavouriteTabViewRole)
      Return provider.Role.LoadAllFavouriteTabViewRoles()
    End Function

#End Region

  End Class

End Namespace

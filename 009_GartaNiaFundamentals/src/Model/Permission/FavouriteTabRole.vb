' Role subtype that identifies itself as the favourite-tab role and adds no state of its own.
' Instances come from Create, which checks the provider and then calls the Friend constructor.
' LoadAll fetches them in bulk by handing the whole query to provider.Role.
Imports GartaNia.Fundamentals.Enums

Namespace Model.Permission

  Public Class FavouriteTabRole
    Inherits Role

#Region " Constructors (Private)"

    ''' <summary>
    ''' Friend, so code outside the assembly must build instances through Create, which rejects a
    ''' Nothing provider.
    ''' </summary>
    Friend Sub New(ByVal provider As Provider)
      MyBase.New(provider)
    End Sub

#End Region

#Region " Constructors (Public)"

    Public Shared Function Create(ByVal provider As Provider) As FavouriteTabRole
      If provider Is Nothing Then Throw New ArgumentNullException("provider")
      Return New FavouriteTabRole(provider)
    End Function

#End Region

#Region " Properties "

#End Region

#Region " Methods "

#End Region

#Region " Properties & Methods (Overriding)"

    Public Overrides ReadOnly Property RoleType As RoleType
      Get
        Return Enums.RoleType.FavouriteTabRole
      End Get
    End Property

#End Region

#Region " Class Methods "

    Public Shared Function LoadAll(ByVal provider As Provider) As GartaNiaObjectList(Of FavouriteTabRole)
      Return provider.Role.LoadAllFavouriteTabRoles()
    End Function

#End Region

  End Class

End Namespace

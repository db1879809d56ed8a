' Represents a favourite folder in the organization hierarchy that carries a TableId. Outside code
' gets instances through Create, which checks the provider, or through LoadById, which loads a
' stored folder.
Imports GartaNia.Fundamentals.Enums

Namespace Model.HierachyItems.Organization

  Public Class FavouriteFolder
    Inherits OrganizationItem

#Region "Private Variables"

    Private _TableId As TableId

#End Region

#Region "Public Properties"

    Public Property TableId As TableId
      Get
        Return _TableId
      End Get
      Set(value As TableId)
        _TableId = value
      End Set
    End Property

#End Region

#Region "Constructors"

    Friend Sub New(provider As Provider)
      MyBase.New(provider)

    End Sub

    ''' <summary>
    ''' Loads a favourite folder by id, with no explorer view and the server's own time and
    ''' culture settings.
    ''' </summary>
    Public Overloads Shared Function LoadById(provider As Provider, id As Integer) As FavouriteFolder
      ' TryCast gives Nothing instead of throwing when the loaded item is not a FavouriteFolder,
      ' so callers must check the result.
      Return TryCast(OrganizationItem.LoadById(provider, id, NodeType.FavoriteFolder, 0, 0, 0, String.Empty, String.Empty, String.Empty, False), FavouriteFolder)
    End Function

    Public Shared Function Create(provider As Provider) As FavouriteFolder
      ' The Friend constructor does not check its provider, so this is where Nothing is rejected.
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If

      Return New FavouriteFolder(provider)

    End Function

#End Region

  End Class

End Namespace

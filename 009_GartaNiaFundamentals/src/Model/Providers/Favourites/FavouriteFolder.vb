' Abstract provider for a per-user tree of favourite folders. Subclasses load a folder by id, by
' parent for a user, or all of a user's folders. They also save, delete, move a folder under a new
' parent, and check names within a user's scope. The model type parses XML.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.Favourites
Imports System.Xml

Namespace Model.Providers.Favourites
	Public MustInherit Class FavouriteFolder
		Inherits ProviderBase(Of Model.Favourites.FavouriteFolder)

#Region "Public methods"

		Public MustOverride Function CheckName(favouriteFolderId As Integer, name As String, userId As Integer) As Boolean
		Public MustOverride Function LoadById(favouriteFolderId As Integer) As Model.Favourites.FavouriteFolder
		''' <summary>
		''' loadAll defaults to False, so a call without it gets the narrower result defined by the
		''' implementation.
		''' </summary>
		Public MustOverride Function LoadByParentId(parentId As Integer, userId As Integer, Optional loadAll As Boolean = False) As GartaNiaObjectList(Of Model.Favourites.FavouriteFolder)
		Public MustOverride Function Save(favouriteFolder As Model.Favourites.FavouriteFolder) As Integer
		Public MustOverride Sub Delete(favouriteFolderId As Integer)
		Public MustOverride Function LoadByUserId(userId As Integer, showChildrenIndicationForContent As Boolean) As GartaNiaObjectList(Of Model.Favourites.FavouriteFolder)
		''' <summary>
		''' Move takes only the two ids, so a caller needs no loaded folder object to reparent one.
		''' </summary>
		Public MustOverride Sub Move(favouriteFolderId As Integer, newParentId As Integer)

#End Region

#Region "Constructor and methods"

		Sub New(provider As Provider)
			MyBase.New(provider)
		End Sub

		Overrides Function FromXml(currentElement As XmlElement) As Model.Favourites.FavouriteFolder
			Return Model.Favourites.FavouriteFolder.FromXml(Me.Provider, currentElement)
		End Function

#End Region

	End Class
End Namespace

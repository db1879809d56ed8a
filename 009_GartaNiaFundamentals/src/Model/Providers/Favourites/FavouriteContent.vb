' Abstract provider for the items stored in favourite folders. Subclasses load a folder's contents
' and save items. They delete items by id, by folder and user, by record within a folder, or as a
' batch. XML parsing goes through the model type.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.Favourites
Imports System.Xml

Namespace Model.Providers.Favourites
	Public MustInherit Class FavouriteContent
		Inherits ProviderBase(Of Model.Favourites.FavouriteContent)

#Region "Public methods"

		Public MustOverride Function LoadByFavouriteFolderId(favouriteFolderId As Integer) As GartaNiaObjectList(Of Model.Favourites.FavouriteContent)

		Public MustOverride Sub Delete(favouriteContentId As Integer)
		Public MustOverride Sub DeleteByFavouriteFolderAndUserId(favouriteFolderId As Integer, userId As Integer)

		Public MustOverride Function Save(favouriteContent As Model.Favourites.FavouriteContent) As Integer
		Public MustOverride Sub DeleteByIdAndParent(recordId As Integer, favouriteFolderId As Integer, tableId As NodeType)
		''' <summary>
		''' Takes the records as a single string and the table as a plain Integer, unlike
		''' DeleteByIdAndParent, which takes a NodeType. The implementation defines the format of
		''' the string.
		''' </summary>
		Public MustOverride Sub DeleteItems(favouriteFolderId As Integer, recordString As String, tableId As Integer)

#End Region

#Region "Constructor and methods"

		Sub New(provider As Provider)
			MyBase.New(provider)
		End Sub

		Overrides Function FromXml(currentElement As XmlElement) As Model.Favourites.FavouriteContent
			Return Model.Favourites.FavouriteContent.FromXml(Me.Provider, currentElement)
		End Function

#End Region

	End Class
End Namespace

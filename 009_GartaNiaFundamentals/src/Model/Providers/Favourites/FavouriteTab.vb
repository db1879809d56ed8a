' Abstract provider for a user's favourite tabs. Subclasses save, delete and load tabs singly, for
' a user, or only those the user is allowed. They also store a new sort order for a whole list at
' once, and XML parsing is delegated to the model type.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.Favourites
Imports System.Xml

Namespace Model.Providers.Favourites
	Public MustInherit Class FavouriteTab
		Inherits ProviderBase(Of Model.Favourites.FavouriteTab)

#Region "Public methods"

		Public MustOverride Function Save(favouriteTab As Model.Favourites.FavouriteTab) As Integer
		Public MustOverride Sub Delete(favouriteTabId As Integer)
		Public MustOverride Function LoadByUserId(userId As Integer, Optional showAll As Boolean = False) As GartaNiaObjectList(Of Model.Favourites.FavouriteTab)
		Public MustOverride Function LoadAllowedByUserId(userId As Integer) As GartaNiaObjectList(Of Model.Favourites.FavouriteTab)
		Public MustOverride Function LoadById(favouriteTabId As Integer) As Model.Favourites.FavouriteTab
		''' <summary>
		''' Takes the full list, so the order of all tabs is written in one call instead of one Save
		''' per tab.
		''' </summary>
		Public MustOverride Sub SaveSort(favouriteTabs As GartaNiaObjectList(Of Model.Favourites.FavouriteTab))
#End Region

#Region "Constructor and methods"

		Sub New(provider As Provider)
			MyBase.New(provider)
		End Sub

		Overrides Function FromXml(currentElement As XmlElement) As Model.Favourites.FavouriteTab
			Return Model.Favourites.FavouriteTab.FromXml(Me.Provider, currentElement)
		End Function

#End Region

	End Class
End Namespace

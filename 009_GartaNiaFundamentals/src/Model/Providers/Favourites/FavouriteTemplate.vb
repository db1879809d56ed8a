' Abstract provider for favourite templates kept per user. Subclasses save templates, delete one
' by template id and user id, and load a user's templates, with XML parsing going through the
' model type.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.Favourites
Imports System.Xml

Namespace Model.Providers.Favourites
	Public MustInherit Class FavouriteTemplate
		Inherits ProviderBase(Of Model.Favourites.FavouriteTemplate)

#Region "Public methods"

		''' <summary>
		''' Save is a Sub, unlike most Save members in these providers, so no id comes back to the
		''' caller.
		''' </summary>
		Public MustOverride Sub Save(favouriteTemplate As Model.Favourites.FavouriteTemplate)
		Public MustOverride Sub Delete(templateId As Integer, userId As Integer)
		Public MustOverride Function LoadByUserId(userId As Integer) As GartaNiaObjectList(Of Model.Favourites.FavouriteTemplate)

#End Region

#Region "Constructor and methods"

		Sub New(provider As Provider)
			MyBase.New(provider)
		End Sub

		Overrides Function FromXml(currentElement As XmlElement) As Model.Favourites.FavouriteTemplate
			Return Model.Favourites.FavouriteTemplate.FromXml(Me.Provider, currentElement)
		End Function

#End Region

	End Class
End Namespace

' Abstract provider that loads one saved external publish search query per user id and saves it,
' with XML parsing delegated to the model type.
Imports GartaNia.Fundamentals.Model.ExternalPublish
Imports System.Xml

Namespace Model.Providers.ExternalPublish
	Public MustInherit Class SearchQuery
		Inherits ProviderBase(Of Model.ExternalPublish.SearchQuery)

#Region "Public methods"

		Public MustOverride Function LoadByUserId(userId As Integer) As Model.ExternalPublish.SearchQuery
		Public MustOverride Function Save(searchQuery As Model.ExternalPublish.SearchQuery) As Integer

#End Region

#Region "Constructor and methods"

		Sub New(provider As Provider)
			MyBase.New(provider)
		End Sub

		Overrides Function FromXml(currentElement As XmlElement) As Model.ExternalPublish.SearchQuery
			' The fully qualified name selects the model SearchQuery rather than this provider
			' class, which has the same simple name.
			Return GartaNia.Fundamentals.Model.ExternalPublish.SearchQuery.FromXml(Me.Provider, currentElement)
		End Function
#End Region

	End Class
End Namespace

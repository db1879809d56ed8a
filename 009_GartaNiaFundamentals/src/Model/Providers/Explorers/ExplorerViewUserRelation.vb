' Abstract provider for the relation between a user and an explorer view. Subclasses look up the
' relation for one user on a node, given as a record id plus a node type id, and save it, while
' XML parsing goes through the model type.
Imports GartaNia.Fundamentals.Model.Explorers
Imports System.Xml

Namespace Model.Providers.Explorers
	Public MustInherit Class ExplorerViewUserRelation
		Inherits ProviderBase(Of Model.Explorers.ExplorerViewUserRelation)

#Region "Public Methods"

		Public MustOverride Function GetRelationForUserAndNode(userId As Integer, recordId As Integer, nodeTypeId As Integer) As Model.Explorers.ExplorerViewUserRelation
		Public MustOverride Function Save(explorerViewUserRelation As Model.Explorers.ExplorerViewUserRelation) As Integer

#End Region

#Region "Constructor and methods"

		Sub New(provider As Provider)
			MyBase.New(provider)
		End Sub

		Overrides Function FromXml(currentElement As XmlElement) As Model.Explorers.ExplorerViewUserRelation
			Return Model.Explorers.ExplorerViewUserRelation.FromXml(Me.Provider, currentElement)
		End Function

#End Region

	End Class
End Namespace

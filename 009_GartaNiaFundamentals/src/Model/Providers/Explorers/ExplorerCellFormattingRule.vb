' Declares the abstract data-access contract for explorer cell formatting rules. A concrete
' subclass supplies saving, deleting and loading, either by column descriptor or by a parent given
' as an id plus a NodeType, while the XML conversion is already done here.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.Explorers
Imports System.Xml

Namespace Model.Providers.Explorers
	Public MustInherit Class ExplorerCellFormattingRule
		Inherits ProviderBase(Of Model.Explorers.ExplorerCellFormattingRule)

#Region "Public Methods"

		Public MustOverride Function Save(explorerCellFormattingRule As Model.Explorers.ExplorerCellFormattingRule) As Integer
		Public MustOverride Function LoadByExplorerColumnDescriptorId(explorerColumnDescriptorId As Integer) As GartaNiaObjectList(Of Model.Explorers.ExplorerCellFormattingRule)
		Public MustOverride Function LoadByParent(parentId As Integer, parentType As NodeType) As GartaNiaObjectList(Of Model.Explorers.ExplorerCellFormattingRule)
		Public MustOverride Sub Delete(explorerCellFormattingRuleId As Integer)

#End Region

#Region "Constructor and methods"

		Sub New(provider As Provider)
			MyBase.New(provider)
		End Sub

		''' <summary>
		''' Passes the element to the model's shared FromXml along with this provider's Provider, so
		''' the parsing rules live on the model type.
		''' </summary>
		Overrides Function FromXml(currentElement As XmlElement) As Model.Explorers.ExplorerCellFormattingRule
			Return Model.Explorers.ExplorerCellFormattingRule.FromXml(Me.Provider, currentElement)
		End Function

#End Region

	End Class
End Namespace

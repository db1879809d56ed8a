' Abstract provider for custom label items. Subclasses delete one by id or a list of label items,
' and load the items for a language.
Imports System.Xml

Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.Localization

Namespace Model.Providers.Localization
	Public MustInherit Class CustomLabelItem
		Inherits ProviderBase(Of Model.Localization.CustomLabelItem)

#Region "Properties"

#End Region

#Region "Methods"

		Public MustOverride Sub Delete(labelItemId As Integer)

		Public MustOverride Function LoadByLanguage(language As Enums.Languages) As GartaNiaObjectList(Of Model.Localization.CustomLabelItem)

		Public MustOverride Sub DeleteList(labelItemList As GartaNiaObjectList(Of Model.Localization.LabelItem))

#End Region

#Region "Constructor and methods"

		Sub New(provider As Provider)
			MyBase.New(provider)
		End Sub

		Overrides Function FromXml(currentElement As XmlElement) As Model.Localization.CustomLabelItem
			' Parses with LabelItem.FromXml and casts the result to CustomLabelItem through
			' Object. If the parsed object is not a CustomLabelItem, the cast throws
			' InvalidCastException.
			Return CType(CObj(Model.Localization.LabelItem.FromXml(Me.Provider, currentElement)), Model.Localization.CustomLabelItem)
		End Function

#End Region

	End Class
End Namespace

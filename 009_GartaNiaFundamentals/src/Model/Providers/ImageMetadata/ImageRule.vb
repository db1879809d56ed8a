' Abstract provider for image metadata rules that reports NodeType.ImageRule. It leaves saving one
' rule or a list, deleting, and loading all rules or one by id to subclasses, and delegates XML
' parsing to the model type.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.ImageMetadata
Imports System.Xml

Namespace Model.Providers.ImageMetadata
	Public MustInherit Class ImageRule
		Inherits ProviderBase(Of Model.ImageMetadata.ImageRule)

#Region "Properties"

		Public Overrides ReadOnly Property NodeType As NodeType
			Get
				Return NodeType.ImageRule
			End Get
		End Property

#End Region

#Region "Methodes"

		Public MustOverride Function Save(imageRule As Model.ImageMetadata.ImageRule) As Integer
		''' <summary>
		''' SaveList is a Sub, unlike Save, so no id comes back for the rules it writes.
		''' </summary>
		Public MustOverride Sub SaveList(imageRules As GartaNiaObjectList(Of Model.ImageMetadata.ImageRule))
		Public MustOverride Sub Delete(imageRuleId As Integer)
		Public MustOverride Function LoadAll() As GartaNiaObjectList(Of Model.ImageMetadata.ImageRule)
		Public MustOverride Function LoadById(imageRuleId As Integer) As Model.ImageMetadata.ImageRule

#End Region

#Region "Constructor and Methods"

		Sub New(provider As Provider)
			MyBase.New(provider)
		End Sub

		Overrides Function FromXml(currentElement As XmlElement) As Fundamentals.Model.ImageMetadata.ImageRule
			Return Model.ImageMetadata.ImageRule.FromXml(Me.Provider, currentElement)
		End Function

#End Region

	End Class
End Namespace

' Represents the phrase library root node of the template tree: it sets its node type when built,
' passes construction to TemplateBase through Create, and reuses the base XML output.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.Templates
Namespace Model.Nodes
Public Class TemplatePhraseLibraryRoot
	Inherits TemplateBase

#Region "Constructor"

	''' <summary>
	''' Friend limits direct construction to this assembly, so other callers go through Create.
	''' </summary>
	Friend Sub New(ByVal provider As Provider)
		MyBase.New(provider)
		' This is assigned after MyBase.New, so it replaces any node type the base constructor
		' set.
		NodeType = NodeType.TemplatePhraseLibraryRoot
	End Sub

	Public Overloads Shared Function Create(ByVal provider As Provider) As TemplatePhraseLibraryRoot
		' Construction is left to TemplateBase.CreatePhraseLibraryRoot; no provider check is made
		' here.
		Return TemplateBase.CreatePhraseLibraryRoot(provider)
	End Function

	Public Overrides Function ToXml(parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
		' Returns the base template XML unchanged.
		Return MyBase.ToXml(parentElement)
	End Function

#End Region

#Region "Overrides"

	Public Overrides ReadOnly Property Image() As Images
		Get
			Return Images.PhraseLibrary
		End Get
	End Property

#End Region

End Class

End Namespace

' Abstract provider for automatic file creation definitions. Subclasses load definitions by id, by
' name or all together, save and delete them, and check names and usage. They also find or create
' an archive structure hierarchy. XML parsing is delegated to the model type.
Imports System.Xml

Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.Integration
Imports GartaNia.Fundamentals.Model.Providers

Namespace Model.Providers.Integration
	Public MustInherit Class AutomaticFileCreation
		Inherits ProviderBase(Of Model.Integration.AutomaticFileCreation)

#Region "Properties"
#End Region

#Region "Methodes"

		Public MustOverride Function LoadById(automaticFileCreationId As Integer) As Model.Integration.AutomaticFileCreation

		Public MustOverride Function LoadByName(name As String) As Model.Integration.AutomaticFileCreation

		Public MustOverride Function LoadAll() As GartaNiaObjectList(Of Model.Integration.AutomaticFileCreation)

		Public MustOverride Function Save(automaticFileCreation As Model.Integration.AutomaticFileCreation) As Integer

		Public MustOverride Sub Delete(automaticFileCreationId As Integer)

		Public MustOverride Function CheckName(automaticFileCreationId As Integer, name As String) As Boolean

		Public MustOverride Function InUse(automaticFileCreationId As Integer) As Boolean

		''' <summary>
		''' Both overloads return an Integer from finding or creating the hierarchy. One works from
		''' a whole definition, the other from a node type, a record id and an ordered list of node
		''' names.
		''' </summary>
		Public MustOverride Function FindOrCreateArchiveStructureHierarchy(automaticFileCreation As Model.Integration.AutomaticFileCreation) As Integer
		Public MustOverride Function FindOrCreateArchiveStructureHierarchy(nodeType As NodeType, recordId As Integer, listNodeNames As List(Of String)) As Integer


#End Region

#Region "Constructor and methods"

		Sub New(provider As Provider)
			MyBase.New(provider)
		End Sub

		Overrides Function FromXml(currentElement As XmlElement) As Model.Integration.AutomaticFileCreation
			Return Model.Integration.AutomaticFileCreation.FromXml(Me.Provider, currentElement)
		End Function

#End Region

	End Class
End Namespace

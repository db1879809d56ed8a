' Abstract provider for custom field values attached to a record, where a record is addressed by
' the pair recordId and TableId. Subclasses load all values of a record, save one named field and
' mark a record as indexed, while XML parsing is delegated to the model type.
Imports GartaNia.Fundamentals.Enums
Imports System.Xml
Namespace Model.Providers.Explorers
	Public MustInherit Class ObjectCustomFieldValue
		Inherits ProviderBase(Of Model.Explorers.ObjectCustomFieldValue)

#Region "Public Methods"

		Public MustOverride Function LoadByObjectId(recordId As Integer, tableId As TableId) As GartaNiaObjectList(Of Model.Explorers.ObjectCustomFieldValue)
		Public MustOverride Function Save(recordId As Integer, tableId As TableId, fieldName As String, value As String, rawValue As String) As Integer
		Public MustOverride Sub MarkAsIndexed(recordId As Integer, tableId As TableId)
#End Region

#Region "Constructor and methods"
		Sub New(provider As Provider)
			MyBase.New(provider)
		End Sub

		Overrides Function FromXml(currentElement As XmlElement) As Model.Explorers.ObjectCustomFieldValue
			Return Model.Explorers.ObjectCustomFieldValue.FromXml(Provider, currentElement)
		End Function

#End Region

	End Class
End Namespace

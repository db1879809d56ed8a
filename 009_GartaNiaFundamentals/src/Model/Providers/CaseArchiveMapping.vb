' Abstract provider for case archive mappings. Subclasses implement listing, lookup, name
' checking, saving, deleting and folder-list queries by file type, while this base only forwards
' its Provider to the model's shared FromXml when parsing XML.
Imports GartaNia.Fundamentals.Model.DocumentBox

Namespace Model.Providers
    Public MustInherit Class CaseArchiveMapping
        Inherits ProviderBase(Of Model.DocumentBox.CaseArchiveMapping)

        Public MustOverride Function LoadAll() As GartaNiaObjectList(Of Model.DocumentBox.CaseArchiveMapping)
        Public MustOverride Function LoadById(id As Integer) As Model.DocumentBox.CaseArchiveMapping
        Public MustOverride Function CheckName(id As Integer, name As String) As Boolean
        Public MustOverride Function Save(caseArchiveMapping As Model.DocumentBox.CaseArchiveMapping) As Integer
        ''' <summary>
        ''' Unlike Save, Delete is a Sub, so callers get no value back from removal.
        ''' </summary>
        Public MustOverride Sub Delete(id As Integer)
        Public MustOverride Function GetDocumentFolderList(fileTypeId As Integer) As GartaNiaObjectList(Of String)
        Public Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

        Public Overrides Function FromXml(currentElement As System.Xml.XmlElement) As Model.DocumentBox.CaseArchiveMapping
            Return Model.DocumentBox.CaseArchiveMapping.FromXml(Provider, currentElement)
        End Function
    End Class
End Namespace

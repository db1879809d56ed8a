' Abstract provider for Model.FileTypeTemplateDocument. Implementations save with optional copy
' context, delete given a file type id, load by id or by parent, and test for an entry by parent
' and document id. XML parsing goes through the model type.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model

Namespace Model.Providers


    Public MustInherit Class FileTypeTemplateDocument
        Inherits ProviderBase(Of Model.FileTypeTemplateDocument)

        ''' <summary>
        ''' Unlike FileTypeFolder.Save, the copy context here has no source folder id, only the flag
        ''' and the source file type id.
        ''' </summary>
        Public MustOverride Function Save(fileTypeTemplateDocument As Model.FileTypeTemplateDocument, isCopyFromFileType As Boolean, fileTypeIdAsSourceOfCopy As Integer) As Integer
        Public MustOverride Sub Delete(fileTypeTemplateDocumentId As Integer, fileTypeId As Integer)

        Public MustOverride Function LoadByParent(parentId As Integer, parentType As NodeType) As GartaNiaObjectList(Of Model.FileTypeTemplateDocument)
        Public MustOverride Function FileTypeTemplateDocumentExists(parentId As Integer, parentType As NodeType, documentId As Integer) As Boolean
        Public MustOverride Function LoadById(fileTypeTemplateDocumentId As Integer) As Model.FileTypeTemplateDocument

        Public Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub


        Public Overrides Function FromXml(currentElement As System.Xml.XmlElement) As Model.FileTypeTemplateDocument
            Return Model.FileTypeTemplateDocument.FromXml(Provider, currentElement)
        End Function


    End Class
End Namespace

' Abstract provider for Model.FileTypeFolder. Implementations save, delete, load and name-check
' folders, and both Save and Delete also receive file type information. XML parsing goes through
' the model type.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model

Namespace Model.Providers


    Public MustInherit Class FileTypeFolder
        Inherits ProviderBase(Of Model.FileTypeFolder)

        ''' <summary>
        ''' Save carries copy context: a flag plus the source file type id and source folder id.
        ''' </summary>
        Public MustOverride Function Save(fileTypeFolder As Model.FileTypeFolder, isCopyFromFileType As Boolean, fileTypeIdAsSourceOfCopy As Integer, fileTypeFileFolderIdAsSourceOfCopy As Integer) As Integer
        Public MustOverride Sub Delete(fileTypeFolderId As Integer, fileTypeId As Integer)
        Public MustOverride Function InUse(fileTypeFolderId As Integer) As Boolean

        Public MustOverride Function LoadById(fileTypeFolderId As Integer) As Model.FileTypeFolder
        Public MustOverride Function LoadByParentId(parentId As Integer, parentType As NodeType) As GartaNiaObjectList(Of Model.FileTypeFolder)
        ''' <summary>
        ''' CheckName returns a String and can also write a value back through the ByRef
        ''' candidateName argument.
        ''' </summary>
        Public MustOverride Function CheckName(fileTypeFolder As Model.FileTypeFolder, name As String, copyPrompt As String, ByRef candidateName As String) As String

        Public Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub


        Public Overrides Function FromXml(currentElement As System.Xml.XmlElement) As Model.FileTypeFolder
            Return Model.FileTypeFolder.FromXml(Provider, currentElement)
        End Function


    End Class

End Namespace

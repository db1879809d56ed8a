' Defines the abstract data-access contract for file report rows. A concrete provider supplies six
' per-file queries, and each one returns a list of the same row type. Construction passes the
' owning Provider up to ProviderBase. FromXml hands that same Provider to the model's shared
' parser, so every row built here is tied to it.
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.DocumentsAndFiles

Namespace Model.Providers.DocumentsAndFiles
    ''' <summary>
    ''' Contract for file report rows. Each query takes one fileId and returns its own list, so a
    ''' full report needs several calls.
    ''' </summary>
    Public MustInherit Class FileReportObject
        Inherits ProviderBase(Of Model.DocumentsAndFiles.FileReportObject)

        ''' <summary>
        ''' All six queries share one signature, an Integer fileId in and a list of FileReportObject
        ''' rows out, so an implementation can differ only in what it selects.
        ''' </summary>
        Public MustOverride Function LoadStructure(fileId As Integer) As GartaNiaObjectList(Of Model.DocumentsAndFiles.FileReportObject)
        Public MustOverride Function LoadDocuments(fileId As Integer) As GartaNiaObjectList(Of Model.DocumentsAndFiles.FileReportObject)
        Public MustOverride Function LoadAllNotes(fileId As Integer) As GartaNiaObjectList(Of Model.DocumentsAndFiles.FileReportObject)
        Public MustOverride Function LoadDocumentNotes(fileId As Integer) As GartaNiaObjectList(Of Model.DocumentsAndFiles.FileReportObject)
        Public MustOverride Function LoadFileFolderNotes(fileId As Integer) As GartaNiaObjectList(Of Model.DocumentsAndFiles.FileReportObject)
        Public MustOverride Function LoadTasks(fileId As Integer) As GartaNiaObjectList(Of Model.DocumentsAndFiles.FileReportObject)

        Public Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub


        ''' <summary>
        ''' Overrides the base parsing hook by delegating to the model type's shared FromXml,
        ''' passing the Provider inherited from ProviderBase together with the element.
        ''' </summary>
        Public Overrides Function FromXml(currentElement As System.Xml.XmlElement) As Model.DocumentsAndFiles.FileReportObject
            Return Model.DocumentsAndFiles.FileReportObject.FromXml(Provider, currentElement)
        End Function

    End Class
End Namespace

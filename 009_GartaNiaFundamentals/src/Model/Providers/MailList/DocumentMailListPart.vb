' Abstract provider for the parts of a document's mail list. Parts are saved one at a time,
' deleted by a composite key, and loaded as lists per document. XML conversion is delegated to the
' model's FromXml.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.MailList
Imports System.Xml

Namespace Model.Providers.MailList

  Public MustInherit Class DocumentMailListPart
    Inherits ProviderBase(Of GartaNia.Fundamentals.Model.MailList.DocumentMailListPart)

#Region " Constructor(s) "

    Public Sub New(provider As Provider)
      MyBase.New(provider)
    End Sub

    Public Overrides Function FromXml(currentElement As System.Xml.XmlElement) As GartaNia.Fundamentals.Model.MailList.DocumentMailListPart
      Return GartaNia.Fundamentals.Model.MailList.DocumentMailListPart.FromXml(Provider, currentElement)
    End Function

#End Region ' Constructor(s)

    Public MustOverride Sub Save(documentMailListPart As GartaNia.Fundamentals.Model.MailList.DocumentMailListPart)
    ''' <summary>
    ''' A single part is identified by four values together: the document id, its PartMailListType,
    ''' and the TableId and record id it refers to.
    ''' </summary>
    Public MustOverride Sub Delete(documentId As Integer, partMailListType As PartMailListType, partTableId As TableId, partRecordId As Integer)
    Public MustOverride Function LoadByDocumentId(documentId As Integer) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.MailList.DocumentMailListPart)
    ''' <summary>
    ''' Takes the same document id input as LoadByDocumentId but is a separate operation that
    ''' returns its own list of parts.
    ''' </summary>
    Public MustOverride Function LoadDailyMailByDocumentId(documentId As Integer) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.MailList.DocumentMailListPart)

  End Class

End Namespace

' Abstract provider for a document's mail list record. Subclasses save it, load or delete it by
' document id, and search across documents. XML elements are converted by the model's own FromXml,
' with this provider passed along.
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.HierachyItems
Imports GartaNia.Fundamentals.Model.MailList
Imports System.Xml

Namespace Model.Providers.MailList

  Public MustInherit Class DocumentMailList
    Inherits ProviderBase(Of GartaNia.Fundamentals.Model.MailList.DocumentMailList)

#Region " Constructor(s) "

    Public Sub New(provider As Provider)
      MyBase.New(provider)
    End Sub

    Public Overrides Function FromXml(currentElement As System.Xml.XmlElement) As GartaNia.Fundamentals.Model.MailList.DocumentMailList
      Return GartaNia.Fundamentals.Model.MailList.DocumentMailList.FromXml(Provider, currentElement)
    End Function

#End Region ' Constructor(s)

    Public MustOverride Sub Save(documentMailList As GartaNia.Fundamentals.Model.MailList.DocumentMailList)
    ''' <summary>
    ''' Delete and LoadByDocumentId are keyed by the document id alone, not by an id of the mail
    ''' list itself.
    ''' </summary>
    Public MustOverride Sub Delete(documentId As Integer)
    Public MustOverride Function LoadByDocumentId(documentId As Integer) As GartaNia.Fundamentals.Model.MailList.DocumentMailList
    ''' <summary>
    ''' Besides the date range and mail list type id, the caller passes date and time format
    ''' strings, a culture name, and separate summer and winter offsets as Integer hours. The result
    ''' is a list of HierarchyItem objects rather than DocumentMailList models.
    ''' </summary>
    Public MustOverride Function LoadBySearchArgs(dateFrom As DateTime, dateTo As DateTime, mailListTypeId As Integer, dateFormat As String, timeFormat As String, localOffsetHoursSummer As Integer, localOffsetHoursWinter As Integer, cultureName As String) As GartaNiaObjectList(Of HierarchyItem)

  End Class

End Namespace

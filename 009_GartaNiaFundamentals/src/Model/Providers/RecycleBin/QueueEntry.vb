' Abstract recycle-bin queue provider. FromXml builds a model entry by passing the element and
' this provider's Provider to the model's shared FromXml. Saving, listing by type and status,
' lookup by id and the document-id checks are left to derived storage classes.
Imports GartaNia.Fundamentals.Enums

Namespace Model.Providers.RecycleBin

   Public MustInherit Class QueueEntry
      Inherits ProviderBase(Of Model.RecycleBin.QueueEntry)

      Public Sub New(ByVal provider As Provider)

         MyBase.New(provider)
      End Sub

      Public Overrides Function FromXml(ByVal currentElement As System.Xml.XmlElement) As Model.RecycleBin.QueueEntry
         Return Model.RecycleBin.QueueEntry.FromXml(Provider, currentElement)
      End Function

      ''' <summary>
      ''' deletedDocumentsIds is optional and defaults to an empty string; each implementation
      ''' decides what the returned Integer means.
      ''' </summary>
      Public MustOverride Function Save(ByVal queueEntry As Model.RecycleBin.QueueEntry, Optional ByVal deletedDocumentsIds As String = "") As Integer
      Public MustOverride Function LoadAll(ByVal type As Model.RecycleBin.QueueEntry.QueueEntryType, ByVal status As Model.RecycleBin.QueueEntry.QueueEntryStatus) As GartaNiaObjectList(Of Model.RecycleBin.QueueEntry)
      ''' <summary>
      ''' Both id-list loaders take an entry id and a lastDocumentId and return bare integers rather
      ''' than model objects.
      ''' </summary>
      Public MustOverride Function LoadDocumentIdList(ByVal id As Integer, ByVal lastDocumentId As Integer) As GartaNiaObjectList(Of Integer)
      Public MustOverride Function LoadDocumentIdListDeletedFromRecycleBin(ByVal id As Integer, ByVal lastDocumentId As Integer) As GartaNiaObjectList(Of Integer)
      Public MustOverride Function DeleteDocumentFromRecycleBinQueue(ByVal documentId As Integer) As Boolean
      Public MustOverride Function LoadById(ByVal id As Integer) As Model.RecycleBin.QueueEntry
      Public MustOverride Function AllDocumentsInDeletionQueue(ByVal documentIDsList As String) As Boolean
      Public MustOverride Function AllDocumentsAreDeletedFromRB(ByVal documentIDsList As String) As Boolean

   End Class

End Namespace

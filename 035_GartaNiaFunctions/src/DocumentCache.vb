' Keeps a process-wide cache of documents by id, filled on demand from Document.LoadById. After
' ClearCache drops it, the Cache property builds a new empty dictionary on its next use.
Imports GartaNia.Fundamentals.Model


Public Class DocumentCache


#Region "Private members"

  Private Shared _Cache As GartaNiaDictionary(Of Integer, Fundamentals.Model.Document)

#End Region


#Region "Properties"

  Public Shared Property Cache As GartaNiaDictionary(Of Integer, Fundamentals.Model.Document)
    Get
      If _Cache Is Nothing Then _Cache = New GartaNiaDictionary(Of Integer, Fundamentals.Model.Document)()
      Return _Cache
    End Get
    Set(ByVal value As GartaNiaDictionary(Of Integer, Fundamentals.Model.Document))
      _Cache = value
    End Set
  End Property

#End Region


#Region "Public Methods"

  Public Shared Sub ClearCache()
    _Cache = Nothing
  End Sub

  Public Shared Function LoadDocumentById(ByVal provider As Provider, ByVal documentId As Integer) As Fundamentals.Model.Document

    Dim loadedDocument As Fundamentals.Model.Document

    If Cache.ContainsKey(documentId) Then
      loadedDocument = Cache(documentId)
    Else
      ' All seven load flags are False, and every later caller for this id receives this same
      ' instance.
      loadedDocument = Fundamentals.Model.Document.LoadById(provider, documentId, False, False, False, False, False, False, False)
      ' A Nothing result is not cached, so an unknown id is looked up again on every call.
      If loadedDocument IsNot Nothing Then
        ' The entry is keyed by the loaded document's Id, and the repeated ContainsKey check keeps
        ' Add from running on a key already present.
        If Not Cache.ContainsKey(documentId) Then Cache.Add(loadedDocument.Id, loadedDocument)
      End If
    End If

    Return loadedDocument

  End Function

#End Region

End Class

' Keeps one process-wide dictionary of documents keyed by id, filled on demand by LoadById, which
' checks the dictionary first and otherwise loads the document and stores it.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model

Public Class DocumentCache

    Private Shared _DocumentCache As GartaNiaDictionary(Of Integer, Document)
    Public Shared Property Cache As GartaNiaDictionary(Of Integer, Document)
        Get
            If _DocumentCache Is Nothing Then
                _DocumentCache = New GartaNiaDictionary(Of Integer, Document)()
            End If
            Return _DocumentCache
        End Get
        Set(value As GartaNiaDictionary(Of Integer, Document))
            _DocumentCache = value
        End Set
    End Property

    Public Shared Sub ClearCache()
        _DocumentCache = Nothing
    End Sub

    ''' <summary>
    ''' Only non-Nothing results are stored, keyed by the loaded document's Id, so a document that
    ''' does not load is looked up again on every call.
    ''' </summary>
    Public Shared Function LoadById(provider As Provider, documentId As Integer) As Document
        If Cache.ContainsKey(documentId) Then
            Return Cache(documentId)
        Else
            Dim loadedDocument =
                Document.LoadById(provider, documentId, False, False, False, False, False, False, False)
            If loadedDocument IsNot Nothing Then
                Cache.Add(loadedDocument.Id, loadedDocument)
            End If
            Return loadedDocument
        End If
    End Function

End Class

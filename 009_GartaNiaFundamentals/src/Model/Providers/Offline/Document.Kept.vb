Namespace Model.Providers.Offline
    ''' <summary>
    ''' The documents taken offline, as the client keeps them in documents.xml of the offline folder
    ''' (OfflineStorage.CreateDocumentsFile), each with its content at its CheckOutPath: what the
    ''' offline provider answers from when there is no online provider.
    ''' </summary>
    Partial Public Class Document

        Private ReadOnly Property KeptDocumentsPath As String
            Get
                Return IO.Path.Combine(OfflineProvider.OfflineStorage.FullName, "documents.xml")
            End Get
        End Property

        ''' <summary>The documents taken offline; an empty list when none were.</summary>
        Private Function KeptDocuments() As GartaNiaObjectList(Of Fundamentals.Model.Document)
            If Not IO.File.Exists(KeptDocumentsPath) Then Return New GartaNiaObjectList(Of Fundamentals.Model.Document)
            Return GartaNiaObjectList(Of Fundamentals.Model.Document).FromXmlString(Me, IO.File.ReadAllText(KeptDocumentsPath, Text.Encoding.UTF8))
        End Function

        ''' <summary>The document taken offline with the id; Nothing when it was not taken offline.</summary>
        Private Function KeptDocument(documentId As Integer) As Fundamentals.Model.Document
            Return KeptDocuments().FirstOrDefault(Function(d) d.Id = documentId)
        End Function

        ''' <summary>
        ''' Puts document in place of the kept one with its id, as changed offline and not yet
        ''' synchronised (OfflineUnuploadedUnsynced), and notes in the offline modification log that
        ''' something changed offline: what the synchronisation sends back. -1 (nothing saved) for a
        ''' document not taken offline.
        ''' </summary>
        Private Function SaveKept(document As Fundamentals.Model.Document) As Integer
            Dim kept = KeptDocuments()
            Dim index As Integer = kept.FindIndex(Function(d) d.Id = document.Id)
            If index < 0 Then Return -1
            document.OfflineState = Enums.OfflineState.OfflineUnuploadedUnsynced
            kept(index) = document
            OfflineStorage.CreateDocumentsFile(OfflineProvider.OfflineStorage.FullName, kept.ToXmlString())
            OfflineStorage.UpdateOfflineModificationLogAfterOfflineChanges(OfflineProvider.OfflineStorage.FullName)
            Return document.Id
        End Function

    End Class
End Namespace

' The signal the add-in gives when a document it had opened read-only has been switched to edit
' mode (its read-only copy is no longer in use), which the first commit lacks. The signal is an
' event that other parts of the client can subscribe to.
Namespace Global.GartaNia.Client.DocumentProcess

    Public MustInherit Class DocumentProcessBase

        ''' <summary>The read-only copy of the document with that id is no longer in use.</summary>
        Public Shared Event ReadOnlyRemoved(ByVal documentId As Integer)

        ''' <summary>Signals that the document with that id is no longer open read-only.</summary>
        Public Shared Sub CreateReadOnlyRemovedSignal(ByVal documentId As Integer)
            RaiseEvent ReadOnlyRemoved(documentId)
        End Sub

    End Class

End Namespace

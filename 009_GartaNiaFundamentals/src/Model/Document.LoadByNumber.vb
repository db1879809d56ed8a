' Loading a document by its number, as the client's start (008 My/MyApplication.DnoAndCommandLineKeys.vb, a .dno file
' names the document by number) and its main window call it.

Namespace Model
    Partial Public Class Document
        ''' <summary>The document with the number (Nothing when none); loadAlways reloads it past the cache.</summary>
        Public Shared Function LoadDocumentsByNumber(provider As Provider, number As String, Optional loadAlways As Boolean = False) As Document
            If provider Is Nothing Then Throw New ArgumentNullException(NameOf(provider))
            Return provider.Document.LoadDocumentsByNumber(number, loadAlways)
        End Function
    End Class
End Namespace

' Holds the indexing payload for one document version (an XmlReader over extracted data, image
' text and a failed-attempt count) and passes every save or reset on to
' Provider.DocumentIndexData. Instances come only from Create, because the constructor is private.
' Both XML methods throw NotImplementedException, so these objects cannot be serialized. The
' instance resets key on DocumentVersionId, while the shared overloads take a document id.
Imports System.Xml
Imports Newtonsoft.Json

Namespace Model.Indexing
  Public Class DocumentIndexData
    Inherits GartaNiaObject

    Private Sub New(provider As Provider)
      MyBase.New(provider)
    End Sub

    Public Shared Function Create(provider As Provider) As DocumentIndexData
      Return New DocumentIndexData(provider)
    End Function

    Public Overrides Function ToXml(parentElement As XmlElement) As XmlElement
      Throw New NotImplementedException("Document indexing: Call through web-service is not allowed")
    End Function

    Public Shared Function FromXml(provider As Provider, currentElement As XmlElement) As DocumentIndexData
      Throw New NotImplementedException("Document indexing: Call through web-service is not allowed")
    End Function

    Public Property DocumentVersionId As Integer
    ''' <summary>
    ''' An XmlReader is forward-only, so any reading done elsewhere before SaveDocumentData moves
    ''' its position.
    ''' </summary>
    Public Property DocumentData As XmlReader
    Public Property DocumentImageData As String
    Public Property FailedAttemptCount As Integer

    Public Sub SaveDocumentData()
      Provider.DocumentIndexData.SaveDocumentData(Me)
    End Sub

    Public Sub SaveDocumentImageData()
      Provider.DocumentIndexData.SaveDocumentImageData(Me)
    End Sub

    Public Sub ResetIndexing()
      ' Uses this object's DocumentVersionId, so set it before calling; an unassigned value is 0.
      Provider.DocumentIndexData.ResetIndexing(DocumentVersionId)
    End Sub

    Public Shared Sub ResetIndexing(provider As Provider, documentId As Integer)
      provider.DocumentIndexData.ResetIndexingByDocumentId(documentId)
    End Sub

    Public Sub ResetImageIndexing()
      Provider.DocumentIndexData.ResetImageIndexing(DocumentVersionId)
    End Sub

    Public Shared Sub ResetImageIndexing(provider As Provider, documentId As Integer)
      provider.DocumentIndexData.ResetImageIndexingByDocumentId(documentId)
    End Sub

    ''' <summary>
    ''' Reload does nothing; the object holds only what the caller assigned.
    ''' </summary>
    Public Overrides Sub Reload()
    End Sub
  End Class
End Namespace

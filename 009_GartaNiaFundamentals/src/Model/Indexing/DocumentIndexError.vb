' Records an indexing failure for one document version (count, time of last failure, message) and
' persists it through Provider.DocumentIndexError. SaveDocumentError records it as a text-indexing
' error and SaveDocumentImageError as an image-indexing error.
Namespace Model.Indexing
  Public Class DocumentIndexError
    Inherits GartaNiaObject

    Private Sub New(provider As Provider)
      MyBase.New(provider)
    End Sub

    Public Shared Function Create(provider As Provider) As DocumentIndexError
      Return New DocumentIndexError(provider)
    End Function

    Public Property DocumentVersionId As Integer
    Public Property ErrorCount As Integer
    Public Property LastError As Date
    Public Property ErrorMessage As String

    Public Sub SaveDocumentError()
      Provider.DocumentIndexError.SaveDocumentError(Me)
    End Sub

    Public Sub SaveDocumentImageError()
      Provider.DocumentIndexError.SaveDocumentImageError(Me)
    End Sub

    ''' <summary>
    ''' Reload does nothing; only caller-set values are saved.
    ''' </summary>
    Public Overrides Sub Reload()

    End Sub
  End Class
End Namespace

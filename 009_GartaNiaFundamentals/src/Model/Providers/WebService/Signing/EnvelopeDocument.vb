' Sends envelope-document saves, deletes and envelope-scoped loads to the web service rather than
' working on data locally. Each method puts its arguments into a Provider.Request under named keys
' and runs the matching Job through WebServiceProvider. Loads turn the XML reply back into model
' objects.
Namespace Model.Providers.WebService.Signing
  Public Class EnvelopeDocument
    Inherits Providers.Signing.EnvelopeDocument

    Public Sub New(
                   provider As Providers.WebService.Provider
                   )
      MyBase.New(provider)
    End Sub

    ''' <summary>
    ''' Narrows the inherited Provider to the web-service type so that Execute can be reached. The
    ''' constructor accepts only a WebService.Provider, which is why this cast holds for the
    ''' instance passed in.
    ''' </summary>
    Public ReadOnly Property WebServiceProvider As Providers.WebService.Provider
      Get
        Return CType(Me.Provider, Providers.WebService.Provider)
      End Get
    End Property

    Public Overrides Sub Save(envelopeDocument As Model.Signing.EnvelopeDocument)
      Dim request As New Provider.Request()

      request.Parameters.Add("envelopeDocument", envelopeDocument.ToXmlString()) 'save the envelope document on the server database
      Dim response = WebServiceProvider.Execute(Enums.Job.JobEnvelopeDocumentSave, request)

    End Sub

    Public Overrides Sub Delete(internalEnvelopeId As Integer, internalDocumentId As Integer)
      Dim request As New Provider.Request()

      request.Parameters.Add("internalEnvelopeId", internalEnvelopeId)
      request.Parameters.Add("internalDocumentId", internalDocumentId)
      Dim response = WebServiceProvider.Execute(Enums.Job.JobEnvelopeDocumentDelete, request)

    End Sub

    Public Overrides Function LoadByEnvelopeId(internalEnvelopeId As Integer, loadDocuments As Boolean) As Model.GartaNiaObjectList(Of Model.Signing.EnvelopeDocument)
      Dim request As New Provider.Request()

      request.Parameters.Add("internalEnvelopeId", internalEnvelopeId)
      request.Parameters.Add("loadDocuments", loadDocuments)
      Dim response = WebServiceProvider.Execute(Enums.Job.JobEnvelopeDocumentLoadByEnvelopeId, request)

      ' A null reply gives Nothing rather than an empty list, so callers must check for Nothing
      ' before iterating.
      If response.ServerReturnedNull() Then
        Return Nothing
      Else
        Dim resultList As New Model.GartaNiaObjectList(Of Model.Signing.EnvelopeDocument)()
        Return resultList.FromXmlString(Me.Provider.EnvelopeDocument, response.ToString())
      End If

    End Function

  End Class
End Namespace

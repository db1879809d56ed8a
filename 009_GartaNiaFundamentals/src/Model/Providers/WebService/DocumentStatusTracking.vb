' Loads the status tracking history of one document through the remote service. It sends the
' document id and rebuilds the reply as a list, or returns Nothing when the response reports
' ServerReturnedNull.
Imports GartaNia.Fundamentals.Model

Namespace Model.Providers.WebService
  Public Class DocumentStatusTracking
    Inherits Model.Providers.DocumentStatusTracking

#Region "Constructors"

    Sub New(ByVal provider As WebService.Provider)
      MyBase.New(provider)
    End Sub

#End Region

#Region "Properties"

    ''' <summary>
    ''' Returns a strongly typed Provider object.
    ''' </summary>
    Public ReadOnly Property WebServiceProvider() As Provider
      Get
        Return CType(MyBase.Provider, Provider)
      End Get
    End Property

#End Region

#Region "Functional methods"

    Public Overrides Function LoadByDocumentId(ByVal DocumentId As Integer) As GartaNia.Fundamentals.Model.GartaNiaObjectList(Of Model.DocumentStatusTracking)
      Dim webServiceRequest As New Provider.Request
      Dim webServiceResponse As Provider.Response
      Dim resultList As GartaNiaObjectList(Of Model.DocumentStatusTracking)

      ' The key is the literal "documentId" rather than NameOf(DocumentId), so renaming the
      ' parameter does not change the key.
      webServiceRequest.Parameters.Add("documentId", DocumentId)
      webServiceResponse = Me.WebServiceProvider.Execute(Job.LoadDocumentStatusTrackingByDocumentId, webServiceRequest)

      ' A null reply gives Nothing rather than an empty list.
      If webServiceResponse.ServerReturnedNull Then Return Nothing
      resultList = New GartaNiaObjectList(Of Model.DocumentStatusTracking)
      resultList = GartaNiaObjectList(Of Model.DocumentStatusTracking).FromXmlString(Me.Provider.DocumentStatusTracking, webServiceResponse.ToString)

      Return resultList

    End Function

#End Region

  End Class
End Namespace

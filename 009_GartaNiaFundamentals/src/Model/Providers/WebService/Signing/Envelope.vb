Namespace Model.Providers.WebService.Signing

    ''' <summary>
    ''' Web-service side of the signing envelopes. The application server has no envelope jobs
    ''' (only the envelope documents have), so each member throws NotImplementedException, as the
    ''' provider's other unsupported members do; the envelopes are handled by the database provider.
    ''' </summary>
    Public Class Envelope
        Inherits Providers.Signing.Envelope

        Public Sub New(ByVal provider As Providers.WebService.Provider)
            MyBase.New(provider)
        End Sub

        Public Overrides Function Save(ByVal envelope As Model.Signing.Envelope) As Integer
            Throw New NotImplementedException("Envelope.Save is not implemented in WebServiceProvider")
        End Function

        Public Overrides Function SaveStatus(ByVal internalEnvelopeId As Integer, ByVal status As SigningEnums.EnvelopeStatus, ByVal statusDateTime As Date, ByVal statusText As String, ByVal subStatus As SigningEnums.EnvelopeSubStatus, ByVal signExpireDate As DateTime?) As Integer
            Throw New NotImplementedException("Envelope.SaveStatus is not implemented in WebServiceProvider")
        End Function

        Public Overrides Sub Delete(ByVal internalEnvelopeId As Integer)
            Throw New NotImplementedException("Envelope.Delete is not implemented in WebServiceProvider")
        End Sub

        Public Overrides Function DeleteObsolete() As Integer
            Throw New NotImplementedException("Envelope.DeleteObsolete is not implemented in WebServiceProvider")
        End Function

        Public Overrides Function LoadById(ByVal internalEnvelopeId As Integer) As Model.Signing.Envelope
            Throw New NotImplementedException("Envelope.LoadById is not implemented in WebServiceProvider")
        End Function

        Public Overrides Function LoadActive() As GartaNiaObjectList(Of Model.Signing.Envelope)
            Throw New NotImplementedException("Envelope.LoadActive is not implemented in WebServiceProvider")
        End Function

        Public Overrides Function LoadByDocumentId(ByVal documentId As Integer, ByVal loadSigners As Boolean) As GartaNiaObjectList(Of Model.Signing.Envelope)
            Throw New NotImplementedException("Envelope.LoadByDocumentId is not implemented in WebServiceProvider")
        End Function

        Public Overrides Function LoadBySearchQuery(ByVal searchQuery As Model.Signing.SearchQuery) As GartaNiaObjectList(Of Model.Signing.Envelope)
            Throw New NotImplementedException("Envelope.LoadBySearchQuery is not implemented in WebServiceProvider")
        End Function

        Public Overrides Function LoadBySimpleSearch(ByVal searchText As String, ByVal recordIdString As String) As GartaNiaObjectList(Of Model.Signing.Envelope)
            Throw New NotImplementedException("Envelope.LoadBySimpleSearch is not implemented in WebServiceProvider")
        End Function

    End Class

End Namespace

Namespace Model.Providers.Webservice
    ''' <summary>
    ''' Members of the abstract provider that this storage does not serve: each throws
    ''' NotImplementedException, as the provider's other unsupported members do.
    ''' </summary>
    Partial Public Class WorkflowSendEvent

        Public Overrides Sub UpdateLastErrorOnSendEvent(ByVal workflowSendEventId As Integer, ByVal lastError As String)
            Throw New NotImplementedException("UpdateLastErrorOnSendEvent is not implemented in WebServiceProvider")
        End Sub

    End Class
End Namespace

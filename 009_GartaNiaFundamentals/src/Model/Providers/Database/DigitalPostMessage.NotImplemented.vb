Namespace Model.Providers.Database
    ''' <summary>
    ''' Members of the abstract provider that this storage does not serve: each throws
    ''' NotImplementedException, as the provider's other unsupported members do.
    ''' </summary>
    Partial Public Class DigitalPostMessage

        Public Overrides Sub RetryErrored(shipmentId As Integer)
            Throw New NotImplementedException("RetryErrored is not implemented in DatabaseProvider")
        End Sub

    End Class
End Namespace

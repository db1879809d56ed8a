Namespace Model.Providers.WebService
    ''' <summary>
    ''' Members of the abstract provider that this storage does not serve: each throws
    ''' NotImplementedException, as the provider's other unsupported members do.
    ''' </summary>
    Partial Public Class FeatureTrack

        Public Overrides Function TransferFeatureTrack(featureTrack As GartaNia.Fundamentals.Model.FeatureTrack.FeatureTrack, customerName As String, dataBaseName As Byte()) As Boolean
            Throw New NotImplementedException("TransferFeatureTrack is not implemented in WebServiceProvider")
        End Function

        Public Overrides Function TransferFeatureTrack(featureTrack As GartaNia.Fundamentals.Model.FeatureTrack.FeatureTrack, installationId As Integer) As Boolean
            Throw New NotImplementedException("TransferFeatureTrack is not implemented in WebServiceProvider")
        End Function

    End Class
End Namespace

Namespace Model.Providers.Database
    ''' <summary>
    ''' Members of the abstract provider that this storage does not serve: each throws
    ''' NotImplementedException, as the provider's other unsupported members do.
    ''' </summary>
    Partial Public Class SubscriptionInfo

        Public Overrides Function CheckNGDPSubscription(systemId As Integer, cprListString As String, cvrListString As String) As GartaNia.Fundamentals.Model.GartaNiaObjectList(Of GartaNia.Fundamentals.Model.DigitalPost.SubscriptionInfo)
            Throw New NotImplementedException("CheckNGDPSubscription is not implemented in DatabaseProvider")
        End Function

        Public Overrides Function GetContactData(systemId As Integer, cpr As String, cvr As String) As String
            Throw New NotImplementedException("GetContactData is not implemented in DatabaseProvider")
        End Function

    End Class
End Namespace

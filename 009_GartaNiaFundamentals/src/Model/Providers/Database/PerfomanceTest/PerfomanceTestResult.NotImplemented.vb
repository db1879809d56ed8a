Namespace Model.Providers.Database.PerfomanceTest
    ''' <summary>
    ''' Members of the abstract provider that this storage does not serve: each throws
    ''' NotImplementedException, as the provider's other unsupported members do.
    ''' </summary>
    Partial Public Class PerfomanceTestResult

        Public Overrides Function WSGetEmptyDataFromWebService() As String
            Throw New NotImplementedException("WSGetEmptyDataFromWebService is not implemented in DatabaseProvider")
        End Function

        Public Overrides Function WSGetHeavyDataFromWebService(ByVal lengthOfText As Integer) As String
            Throw New NotImplementedException("WSGetHeavyDataFromWebService is not implemented in DatabaseProvider")
        End Function

    End Class
End Namespace

Namespace Model.Providers.Database
    ''' <summary>
    ''' Members of the abstract provider that this storage does not serve: each throws
    ''' NotImplementedException, as the provider's other unsupported members do.
    ''' </summary>
    Partial Public Class Configuration

        Public Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub

        Public Overrides Function LoadClientConfiguration() As String
            Throw New NotImplementedException("LoadClientConfiguration is not implemented in DatabaseProvider")
        End Function

        Public Overrides Function LoadOfflineRootPath() As String
            Throw New NotImplementedException("LoadOfflineRootPath is not implemented in DatabaseProvider")
        End Function

    End Class
End Namespace

Namespace Model.Providers.Database
    ''' <summary>
    ''' Members of the abstract provider that this storage does not serve: each throws
    ''' NotImplementedException, as the provider's other unsupported members do.
    ''' </summary>
    Partial Public Class ExternalPublishSite

        Public Overrides Function TestConnection(url As String, userName As String, password As String, type As GartaNia.Fundamentals.Model.ExternalPublish.ExternalPublishSiteType) As Boolean
            Throw New NotImplementedException("TestConnection is not implemented in DatabaseProvider")
        End Function

    End Class
End Namespace

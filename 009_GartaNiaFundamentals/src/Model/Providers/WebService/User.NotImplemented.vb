Namespace Model.Providers.WebService
    ''' <summary>
    ''' Members of the abstract provider that this storage does not serve: each throws
    ''' NotImplementedException, as the provider's other unsupported members do.
    ''' </summary>
    Partial Public Class User

        Public Overrides Function LoadNeedsIndexing() As GartaNia.Fundamentals.Model.GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Users.User)
            Throw New NotImplementedException("LoadNeedsIndexing is not implemented in WebServiceProvider")
        End Function

    End Class
End Namespace

Namespace Model.Providers.WebService
    ''' <summary>
    ''' Members of the abstract provider that this storage does not serve: each throws
    ''' NotImplementedException, as the provider's other unsupported members do.
    ''' </summary>
    Partial Public Class Provider

        Public ReadOnly Overrides Property DocumentIndexData As GartaNia.Fundamentals.Model.Providers.Indexing.DocumentIndexData
            Get
                Throw New NotImplementedException("DocumentIndexData is not implemented in WebServiceProvider")
            End Get
        End Property

        Public ReadOnly Overrides Property DocumentIndexError As GartaNia.Fundamentals.Model.Providers.Indexing.DocumentIndexError
            Get
                Throw New NotImplementedException("DocumentIndexError is not implemented in WebServiceProvider")
            End Get
        End Property

    End Class
End Namespace

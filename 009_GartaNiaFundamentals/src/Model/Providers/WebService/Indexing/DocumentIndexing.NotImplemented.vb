Namespace Model.Providers.WebService.Indexing
    ''' <summary>
    ''' Members of the abstract provider that this storage does not serve: each throws
    ''' NotImplementedException, as the provider's other unsupported members do.
    ''' </summary>
    Partial Public Class DocumentIndexing

        Public Overrides Function LoadAllPhase2() As GartaNia.Fundamentals.Model.GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Indexing.DocumentIndexing)
            Throw New NotImplementedException("LoadAllPhase2 is not implemented in WebServiceProvider")
        End Function

        Public Overrides Function LoadAllImagesPhase2() As GartaNia.Fundamentals.Model.GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Indexing.DocumentIndexing)
            Throw New NotImplementedException("LoadAllImagesPhase2 is not implemented in WebServiceProvider")
        End Function

    End Class
End Namespace

Namespace Model.Providers.WebService
    ''' <summary>
    ''' Members of the abstract provider that this storage does not serve: each throws
    ''' NotImplementedException, as the provider's other unsupported members do.
    ''' </summary>
    Partial Public Class Group

        Public Overrides Function LoadGroupsNeedsIndexing() As GartaNia.Fundamentals.Model.GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Users.Group)
            Throw New NotImplementedException("LoadGroupsNeedsIndexing is not implemented in WebServiceProvider")
        End Function

        Public Overrides Function SearchUsingSearchService(ByVal recordString As String, ByVal searchString As String, Optional ByVal parentGroupId As Integer = -1) As GartaNia.Fundamentals.Model.GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Users.Group)
            Throw New NotImplementedException("SearchUsingSearchService is not implemented in WebServiceProvider")
        End Function

    End Class
End Namespace

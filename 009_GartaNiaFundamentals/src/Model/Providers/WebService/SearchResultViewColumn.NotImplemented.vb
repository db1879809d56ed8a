Namespace Model.Providers.WebService
    ''' <summary>
    ''' Members of the abstract provider that this storage does not serve: each throws
    ''' NotImplementedException, as the provider's other unsupported members do.
    ''' </summary>
    Partial Public Class SearchResultViewColumn

        Public Overrides Function Save(ByVal searchResultViewColumn As GartaNia.Fundamentals.Model.SearchResultViewColumn) As Integer
            Throw New NotImplementedException("Save is not implemented in WebServiceProvider")
        End Function

        Public Overrides Sub Delete(ByVal searchResultViewColumnId As Integer)
            Throw New NotImplementedException("Delete is not implemented in WebServiceProvider")
        End Sub

        Public Overrides Sub DeleteBySearchResultViewId(ByVal searchResultViewId As Integer)
            Throw New NotImplementedException("DeleteBySearchResultViewId is not implemented in WebServiceProvider")
        End Sub

    End Class
End Namespace

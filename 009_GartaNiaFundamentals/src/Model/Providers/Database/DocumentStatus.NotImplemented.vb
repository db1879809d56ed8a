Namespace Model.Providers.Database
    ''' <summary>
    ''' Members of the abstract provider that this storage does not serve: each throws
    ''' NotImplementedException, as the provider's other unsupported members do.
    ''' </summary>
    Partial Public Class DocumentStatus

        Public Overrides Sub ResetUniqueStatus(documentStatusPropertyId As GartaNia.Fundamentals.Enums.DocumentStatusProperty)
            Throw New NotImplementedException("ResetUniqueStatus is not implemented in DatabaseProvider")
        End Sub

    End Class
End Namespace

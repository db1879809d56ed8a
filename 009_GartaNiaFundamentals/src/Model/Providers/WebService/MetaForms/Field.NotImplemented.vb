Namespace Model.Providers.WebService.MetaForms
    ''' <summary>
    ''' Members of the abstract provider that this storage does not serve: each throws
    ''' NotImplementedException, as the provider's other unsupported members do.
    ''' </summary>
    Partial Public Class Field

        Public Overrides Function LoadForArchiving(usage As GartaNia.Fundamentals.Model.MetaForms.ArchivingFieldUsage) As GartaNia.Fundamentals.Model.GartaNiaObjectList(Of GartaNia.Fundamentals.Model.MetaForms.Field)
            Throw New NotImplementedException("LoadForArchiving is not implemented in WebServiceProvider")
        End Function

    End Class
End Namespace

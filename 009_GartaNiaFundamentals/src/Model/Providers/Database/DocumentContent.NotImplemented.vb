Namespace Model.Providers.Database
    ''' <summary>
    ''' Members of the abstract provider that this storage does not serve: each throws
    ''' NotImplementedException, as the provider's other unsupported members do.
    ''' </summary>
    Partial Public Class DocumentContent

        Public Overrides Function GetPackageContent(ByVal documentContent As GartaNia.Fundamentals.Model.DocumentContent) As GartaNia.Fundamentals.Model.DocumentContent
            Throw New NotImplementedException("GetPackageContent is not implemented in DatabaseProvider")
        End Function

        Public Overrides Function UploadPackageContent(ByVal documentContent As GartaNia.Fundamentals.Model.DocumentContent) As GartaNia.Fundamentals.Model.DocumentContent
            Throw New NotImplementedException("UploadPackageContent is not implemented in DatabaseProvider")
        End Function

    End Class
End Namespace

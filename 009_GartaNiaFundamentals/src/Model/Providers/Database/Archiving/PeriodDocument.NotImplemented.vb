Namespace Model.Providers.Database.Archiving
    ''' <summary>
    ''' Members of the abstract provider that this storage does not serve: each throws
    ''' NotImplementedException, as the provider's other unsupported members do.
    ''' </summary>
    Partial Public Class PeriodDocument

        Public Overrides Function UploadConvertedDocument(ByVal fileName As String, periodDocument As GartaNia.Fundamentals.Model.Archiving.PeriodDocument) As String
            Throw New NotImplementedException("UploadConvertedDocument is not implemented in DatabaseProvider")
        End Function

        Public Overrides Function UploadConvertedDocumentContent(ByVal content As String, ByVal fileName As String, periodDocument As GartaNia.Fundamentals.Model.Archiving.PeriodDocument) As String
            Throw New NotImplementedException("UploadConvertedDocumentContent is not implemented in DatabaseProvider")
        End Function

        Public Overrides Function DownloadConvertedDocument(ByVal fileName As String, periodDocument As GartaNia.Fundamentals.Model.Archiving.PeriodDocument) As String
            Throw New NotImplementedException("DownloadConvertedDocument is not implemented in DatabaseProvider")
        End Function

        Public Overrides Function DownloadConvertedDocumentContent(ByVal fileName As String, periodDocument As GartaNia.Fundamentals.Model.Archiving.PeriodDocument) As String
            Throw New NotImplementedException("DownloadConvertedDocumentContent is not implemented in DatabaseProvider")
        End Function

        Public Overrides Function DeleteConvertedDocument(ByVal fileName As String, periodDocument As GartaNia.Fundamentals.Model.Archiving.PeriodDocument) As Boolean
            Throw New NotImplementedException("DeleteConvertedDocument is not implemented in DatabaseProvider")
        End Function

    End Class
End Namespace

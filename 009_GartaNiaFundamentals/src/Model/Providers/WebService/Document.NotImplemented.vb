Namespace Model.Providers.WebService
    ''' <summary>
    ''' Members of the abstract provider that this storage does not serve: each throws
    ''' NotImplementedException, as the provider's other unsupported members do.
    ''' </summary>
    Partial Public Class Document

        Public Overrides Function CheckNumberOfReportTemplateAvailableForUser(ByVal fileTypeId As Integer) As Integer
            Throw New NotImplementedException("CheckNumberOfReportTemplateAvailableForUser is not implemented in WebServiceProvider")
        End Function

        Public Overrides Function LoadDocumentsForConvertToPdf(ByVal loadWord As Boolean, ByVal loadExcel As Boolean, ByVal loadPowerPoint As Boolean, ByVal skipIds As String) As GartaNia.Fundamentals.Model.GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Document)
            Throw New NotImplementedException("LoadDocumentsForConvertToPdf is not implemented in WebServiceProvider")
        End Function

        Public Overrides Function GetDocumentCountOfParent(ByVal parentId As Integer, ByVal parentType As GartaNia.Fundamentals.Enums.NodeType) As Integer
            Throw New NotImplementedException("GetDocumentCountOfParent is not implemented in WebServiceProvider")
        End Function

        Public Overrides Sub ClearPublished(ByVal documentId As Integer)
            Throw New NotImplementedException("ClearPublished is not implemented in WebServiceProvider")
        End Sub

    End Class
End Namespace

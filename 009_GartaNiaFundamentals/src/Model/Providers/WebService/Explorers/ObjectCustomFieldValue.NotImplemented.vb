Namespace Model.Providers.WebService.Explorers
    ''' <summary>
    ''' Members of the abstract provider that this storage does not serve: each throws
    ''' NotImplementedException, as the provider's other unsupported members do.
    ''' </summary>
    Partial Public Class ObjectCustomFieldValue

        Public Overrides Sub MarkAsIndexed(recordId As Integer, tableId As GartaNia.Fundamentals.Enums.TableId)
            Throw New NotImplementedException("MarkAsIndexed is not implemented in WebServiceProvider")
        End Sub

    End Class
End Namespace

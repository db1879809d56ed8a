Namespace Model.Providers.Database
    ''' <summary>
    ''' Members of the abstract provider that this storage does not serve: each throws
    ''' NotImplementedException, as the provider's other unsupported members do.
    ''' </summary>
    Partial Public Class LogException

        Public Overrides Sub MarkAsSended(ByVal exceptionString As String)
            Throw New NotImplementedException("MarkAsSended is not implemented in DatabaseProvider")
        End Sub

    End Class
End Namespace

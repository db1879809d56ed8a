Namespace Model.Providers.Database
    ''' <summary>
    ''' Members of the abstract provider that this storage does not serve: each throws
    ''' NotImplementedException, as the provider's other unsupported members do.
    ''' </summary>
    Partial Public Class OUFolder

        Public Overrides Function CreateLinkToDNO(ByVal OUFolderId As Integer, ByVal action As GartaNia.Fundamentals.Enums.TypeDNOShortcutAction) As String
            Throw New NotImplementedException("CreateLinkToDNO is not implemented in DatabaseProvider")
        End Function

    End Class
End Namespace

Namespace Model.Providers.Database.MetaForms
    ''' <summary>
    ''' Members of the abstract provider that this storage does not serve: each throws
    ''' NotImplementedException, as the provider's other unsupported members do.
    ''' </summary>
    Partial Public Class Form

        Public Overrides Sub UpdateAttachedForms(formId As Integer, attachedFormIds As String)
            Throw New NotImplementedException("UpdateAttachedForms is not implemented in DatabaseProvider")
        End Sub

    End Class
End Namespace

Namespace Model.Providers.Database
    ''' <summary>
    ''' Members of the abstract provider that this storage does not serve: each throws
    ''' NotImplementedException, as the provider's other unsupported members do.
    ''' </summary>
    Partial Public Class User

        Public Overrides Function LoadUserId() As Int32
            Throw New NotImplementedException("LoadUserId is not implemented in DatabaseProvider")
        End Function

        Public Overrides Sub UpdateParentGroups(userId As Int32, groupIds As String)
            Throw New NotImplementedException("UpdateParentGroups is not implemented in DatabaseProvider")
        End Sub

    End Class
End Namespace

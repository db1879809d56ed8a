Namespace Model.Providers.Database.Menu
    ''' <summary>
    ''' Members of the abstract provider that this storage does not serve: each throws
    ''' NotImplementedException, as the provider's other unsupported members do.
    ''' </summary>
    Partial Public Class UserDefinedMenu

        Public Overrides Function ReplaceTagsWithCustomDataValues(stringWithTags As String, nodeType As GartaNia.Fundamentals.Enums.NodeType, id As Integer) As String
            Throw New NotImplementedException("ReplaceTagsWithCustomDataValues is not implemented in DatabaseProvider")
        End Function

    End Class
End Namespace

Namespace Model.Providers.WebService.Explorers
    ''' <summary>
    ''' Members of the abstract provider that this storage does not serve: each throws
    ''' NotImplementedException, as the provider's other unsupported members do.
    ''' </summary>
    Partial Public Class ExplorerColumnDescriptor

        Public Overrides Function Save(explorerColumnDescriptor As GartaNia.Fundamentals.Model.Explorers.ExplorerColumnDescriptor) As Integer
            Throw New NotImplementedException("Save is not implemented in WebServiceProvider")
        End Function

        Public Overrides Sub Delete(explorerColumnDescriptorId As Integer)
            Throw New NotImplementedException("Delete is not implemented in WebServiceProvider")
        End Sub

        Public Overrides Sub DeleteByExplorerViewId(explorerViewId As Integer)
            Throw New NotImplementedException("DeleteByExplorerViewId is not implemented in WebServiceProvider")
        End Sub

    End Class
End Namespace

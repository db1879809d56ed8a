Namespace Model.Providers.Database
    ''' <summary>
    ''' Members of the abstract provider that this storage does not serve: each throws
    ''' NotImplementedException, as the provider's other unsupported members do.
    ''' </summary>
    Partial Public Class ExternalPublishNode

        Public Overrides Function GetRootFolder(externalPublishSite As GartaNia.Fundamentals.Model.ExternalPublish.ExternalPublishSite) As GartaNia.Fundamentals.Model.ExternalPublish.ExternalPublishNode
            Throw New NotImplementedException("GetRootFolder is not implemented in DatabaseProvider")
        End Function

        Public Overrides Function GetChildFolderList(externalPublishSite As GartaNia.Fundamentals.Model.ExternalPublish.ExternalPublishSite, node As GartaNia.Fundamentals.Model.ExternalPublish.ExternalPublishNode) As GartaNia.Fundamentals.Model.GartaNiaObjectList(Of GartaNia.Fundamentals.Model.ExternalPublish.ExternalPublishNode)
            Throw New NotImplementedException("GetChildFolderList is not implemented in DatabaseProvider")
        End Function

        Public Overrides Function GetSharedRootFolderList(externalPublishSite As GartaNia.Fundamentals.Model.ExternalPublish.ExternalPublishSite) As GartaNia.Fundamentals.Model.GartaNiaObjectList(Of GartaNia.Fundamentals.Model.ExternalPublish.ExternalPublishNode)
            Throw New NotImplementedException("GetSharedRootFolderList is not implemented in DatabaseProvider")
        End Function

        Public Overrides Function GetFolderListByName(externalPublishSite As GartaNia.Fundamentals.Model.ExternalPublish.ExternalPublishSite, folderName As String) As GartaNia.Fundamentals.Model.GartaNiaObjectList(Of GartaNia.Fundamentals.Model.ExternalPublish.ExternalPublishNode)
            Throw New NotImplementedException("GetFolderListByName is not implemented in DatabaseProvider")
        End Function

        Public Overrides Sub CreateFolder(externalPublishSite As GartaNia.Fundamentals.Model.ExternalPublish.ExternalPublishSite, parentNode As GartaNia.Fundamentals.Model.ExternalPublish.ExternalPublishNode, nodeName As String)
            Throw New NotImplementedException("CreateFolder is not implemented in DatabaseProvider")
        End Sub

    End Class
End Namespace

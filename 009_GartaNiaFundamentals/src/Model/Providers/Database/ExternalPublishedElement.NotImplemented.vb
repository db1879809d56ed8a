Namespace Model.Providers.Database
    ''' <summary>
    ''' Members of the abstract provider that this storage does not serve: each throws
    ''' NotImplementedException, as the provider's other unsupported members do.
    ''' </summary>
    Partial Public Class ExternalPublishedElement

        Public Overrides Function Publish(itemId As Integer, itemTableId As GartaNia.Fundamentals.Enums.TableId, externalPublishSiteId As Integer, externalPublishNode As GartaNia.Fundamentals.Model.ExternalPublish.ExternalPublishNode, encryptionKey As String) As GartaNia.Fundamentals.Model.ExternalPublish.ExternalPublishedElement
            Throw New NotImplementedException("Publish is not implemented in DatabaseProvider")
        End Function

        Public Overrides Sub Unpublish(id As Integer, Optional graphAPIAccessToken As String = "")
            Throw New NotImplementedException("Unpublish is not implemented in DatabaseProvider")
        End Sub

        Public Overrides Function Republish(id As Integer, encryptionKey As String, Optional graphAPIAccessToken As String = "") As GartaNia.Fundamentals.Model.ExternalPublish.ExternalPublishedElement
            Throw New NotImplementedException("Republish is not implemented in DatabaseProvider")
        End Function

    End Class
End Namespace

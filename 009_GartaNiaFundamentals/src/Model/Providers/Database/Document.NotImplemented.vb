Namespace Model.Providers.Database
    ''' <summary>
    ''' Members of the abstract provider that this storage does not serve: each throws
    ''' NotImplementedException, as the provider's other unsupported members do.
    ''' </summary>
    Partial Public Class Document





        Public Overrides Function CopyThumbnailsAndPreviewsToHomeDirectory(ByVal documentId As Integer) As Boolean
            Throw New NotImplementedException("CopyThumbnailsAndPreviewsToHomeDirectory is not implemented in DatabaseProvider")
        End Function

        Public Overrides Function CopyThumbnailsToHomeDirectory(ByVal documentId As Integer) As Boolean
            Throw New NotImplementedException("CopyThumbnailsToHomeDirectory is not implemented in DatabaseProvider")
        End Function

        Public Overrides Function CopyPreviewsToHomeDirectory(ByVal documentId As Integer) As Boolean
            Throw New NotImplementedException("CopyPreviewsToHomeDirectory is not implemented in DatabaseProvider")
        End Function

        Public Overrides Sub DeleteThumbnailsFromHomeDirectory(ByVal documentId As Integer)
            Throw New NotImplementedException("DeleteThumbnailsFromHomeDirectory is not implemented in DatabaseProvider")
        End Sub



        Public Overrides Function CreateDistributionDocument(ByVal documentId As Integer, ByVal contactId As Integer, ByVal documentRegistrationId As Integer, useRecipientsFile As Boolean, distributionFileId As Integer, distributionFolderName As String, ByVal cultureName As String) As GartaNia.Fundamentals.Model.Document
            Throw New NotImplementedException("CreateDistributionDocument is not implemented in DatabaseProvider")
        End Function

        Public Overrides Function PreviewDistributionDocument(ByVal documentId As Integer, ByVal recordId As Integer, ByVal tableId As GartaNia.Fundamentals.Enums.TableId, ByVal cultureName As String, ByVal homeDirectory As String, options As GartaNia.Fundamentals.Model.DigitalPost.Shipment.OptionsEnum, pages As GartaNia.Fundamentals.Model.GartaNiaObjectList(Of Integer)) As String
            Throw New NotImplementedException("PreviewDistributionDocument is not implemented in DatabaseProvider")
        End Function

        Public Overrides Sub GenerateThumbnail(ByVal documentId As Integer)
            Throw New NotImplementedException("GenerateThumbnail is not implemented in DatabaseProvider")
        End Sub

        Public Overrides Function CreateSigningDistributionDocument(ByVal documentId As Integer, ByVal recordId As Integer, TableId As GartaNia.Fundamentals.Enums.TableId, ByVal distributionParentId As Integer, ByVal distributionParentType As GartaNia.Fundamentals.Enums.NodeType, ByVal distributionFolderName As String, ByVal cultureName As String) As GartaNia.Fundamentals.Model.Document
            Throw New NotImplementedException("CreateSigningDistributionDocument is not implemented in DatabaseProvider")
        End Function







        Public Overrides Function CheckIn(ByVal documentVersion As GartaNia.Fundamentals.Model.DocumentVersion, ByVal documentId As Integer, ByVal comment As String, ByVal actionType As GartaNia.Fundamentals.Enums.ActionType,
                                          ByVal keepDocumentCheckedOut As Boolean, ByVal checkOutPath As String, ByVal cultureName As String,
                                          ByVal logAction As GartaNia.Fundamentals.Enums.DocumentVersionLogAction, ByVal updateMRU As Boolean, ByVal skipMerge As Boolean, ByVal resizeImage As Boolean,
                                          Optional ByVal contentPath As String = "",
                                          Optional ByVal implementMSOPproperties As Boolean = False) As Integer
            Throw New NotImplementedException("CheckIn from a check-out path is not implemented in DatabaseProvider")
        End Function

    End Class
End Namespace

Namespace Model.Providers.Database
    ''' <summary>
    ''' Members of the abstract provider that this storage does not serve: each throws
    ''' NotImplementedException, as the provider's other unsupported members do.
    ''' </summary>
    Partial Public Class Contact

        Public Overrides Function CreateLinkToDNO(contactId As Integer, action As GartaNia.Fundamentals.Enums.TypeDNOShortcutAction) As String
            Throw New NotImplementedException("CreateLinkToDNO is not implemented in DatabaseProvider")
        End Function

        Public Overrides Function GetDistributionArchiveLocations(contactIdListString As String, caseArchiveMappingId As Integer) As GartaNia.Fundamentals.Model.GartaNiaDictionary(Of Integer, GartaNiaObjectList(Of GartaNia.Fundamentals.Model.File))
            Throw New NotImplementedException("GetDistributionArchiveLocations is not implemented in DatabaseProvider")
        End Function

    End Class
End Namespace

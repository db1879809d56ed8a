Namespace Model.Providers.Database.LetterMailing
    ''' <summary>
    ''' Members of the abstract provider that this storage does not serve: each throws
    ''' NotImplementedException, as the provider's other unsupported members do.
    ''' </summary>
    Partial Public Class LetterMailingListEntry

        Public Overrides Function CreateEntriesForContactList(ByVal letterMailingListId As Integer, ByVal contactListId As Integer, ByVal addPrimaryPersonOnly As Boolean, ByVal addAllPersons As Boolean, ByVal includeCompaniesWithoutPersons As Boolean, ByVal addressPriority As GartaNia.Fundamentals.Enums.AddressPriority, ByVal contactReplacement As String, ByVal sender As Integer) As GartaNia.Fundamentals.Model.GartaNiaDictionary(Of Integer, String)
            Throw New NotImplementedException("CreateEntriesForContactList is not implemented in DatabaseProvider")
        End Function

    End Class
End Namespace

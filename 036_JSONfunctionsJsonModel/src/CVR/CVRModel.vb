' Deserializes a company search response into CVRModel and turns each hit's Vrvirksomhed record
' into an AddressBook.Company. Deserialize fills hits.hits, and CreateContactListFromHits walks
' that list, calling CreateContactFromHit for each hit and keeping only the non-Nothing results.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model
Imports Newtonsoft.Json

Namespace CVR
    Public Class CVRModel
        Inherits CVRResponseBase

        ''' <summary>
        ''' Shadows the inherited member so hits binds to this class's HitsClass, whose Hit items
        ''' carry the typed _source.
        ''' </summary>
        Public Shadows Property hits As HitsClass


        Public Shared Function CreateContactFromHit(Provider As Provider, hit As Hit) As AddressBook.Company
            Dim company = AddressBook.Company.Create(Provider)
            company.DisplayName = hit._source.Vrvirksomhed.virksomhedMetadata.nyesteNavn.navn
            ' A company is dropped when livsforloeb exists but no entry has a periode that is open
            ' (gyldigTil is Nothing) or ends after today. For example, a single entry ending
            ' yesterday, or an empty list, returns Nothing, while a missing livsforloeb list keeps
            ' the company.
            If hit._source.Vrvirksomhed.livsforloeb IsNot Nothing AndAlso hit._source.Vrvirksomhed.livsforloeb.FirstOrDefault(Function(x) x.periode IsNot Nothing AndAlso (x.periode.gyldigTil Is Nothing OrElse x.periode.gyldigTil > Date.Today)) Is Nothing Then
                Return Nothing
            End If
            If hit._source.Vrvirksomhed.sidstOpdateret.HasValue Then company.ModificationDate = hit._source.Vrvirksomhed.sidstOpdateret.Value
            company.CVR = hit._source.Vrvirksomhed.cvrNummer.ToString
            company.SynchronizeSource = SynchronizeSource.CVRDataBase
            FillContactAddress(company, hit._source.Vrvirksomhed.virksomhedMetadata.nyesteBeliggenhedsadresse)
            FillPhone(company, hit._source.Vrvirksomhed.telefonNummer)
            FillEmail(company, hit._source.Vrvirksomhed.elektroniskPost)
            Return company
        End Function
        ''' <summary>
        ''' Nothing hits and rejected companies are skipped, so the result can be shorter than the
        ''' input; the input order is kept.
        ''' </summary>
        Public Shared Function CreateContactListFromHits(Provider As Provider, hits As List(Of Hit)) As GartaNiaObjectList(Of AddressBook.Contact)
            Dim result As New GartaNiaObjectList(Of AddressBook.Contact)
            For Each hit In hits
                If hit Is Nothing Then Continue For
                Dim company = CreateContactFromHit(Provider, hit)
                If company IsNot Nothing Then
                    result.Add(company)
                End If
            Next
            Return result
        End Function
        Public Class VirksomhedMetadata
            Property nyesteNavn As NyesteNavnClass
            Property nyesteBeliggenhedsadresse As NyesteBeliggenhedsadresseClass

        End Class

        Public Class Vrvirksomhed
            Property telefonNummer As List(Of TelefonNummer)
            ''' <summary>
            ''' Held as an Integer, so company.CVR gets its Integer ToString text.
            ''' </summary>
            Property cvrNummer As Integer
            Property penheder As List(Of Penheder)
            Property virksomhedMetadata As VirksomhedMetadata
            Property sidstOpdateret As Date?
            Property elektroniskPost As List(Of ElektroniskPostClass)
            Property livsforloeb As List(Of LivsforloebClass)
        End Class

        Public Class Source

            Property Vrvirksomhed As Vrvirksomhed
        End Class
        Public Class Hit
            Inherits HitBase
            Property _source As Source
        End Class
        Public Class HitsClass
            Property total As Integer
            Property max_score As Double?
            Property hits As List(Of Hit)
        End Class

        Public Shared Function Deserialize(objectString As String) As CVRModel
            Return JsonConvert.DeserializeObject(Of CVRModel)(objectString)
        End Function

    End Class

End Namespace

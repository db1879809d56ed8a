' Turns a CVR production-unit search response into address-book Company contacts. Deserialize maps
' the JSON onto the nested hit, source and production-unit classes. CreateContactListFromHits
' drops hits whose first lifecycle period has ended, then calls CreateContactFromHit for each
' remaining one. That method copies the name, CVR number, P-number, update time and sync identity,
' and hands the address, phones and e-mails to FillContactAddress, FillPhone and FillEmail.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.AddressBook
Imports Newtonsoft.Json

Namespace CVR
Public Class PUnitModel
    Inherits CVRResponseBase

    ''' <summary>
    ''' Shadows the base hits member, so code working through PUnitModel gets the production-unit
    ''' HitsClass with its typed Hit list.
    ''' </summary>
    Public Shadows Property hits As HitsClass

    Public Class ProduktionsEnhedMetadataClass
        Public Property nyesteNavn As NyesteNavnClass
        Public Property nyesteBeliggenhedsadresse As NyesteBeliggenhedsadresseClass
    End Class

    Public Class virksomhedsrelationClass
        Public Property cvrNummer As Integer
        Public Property periode As PeriodeClass
    End Class

    Public Class LivsforloebClass
        Public Property sidstOpdateret As DateTime
        Public Property periode As PeriodeClass
    End Class

    Public Class VrproduktionsEnhedClass
        Public Property pNummer As Integer
        Public Property telefonNummer As List(Of TelefonNummer)
        Public Property produktionsEnhedMetadata As ProduktionsEnhedMetadataClass
        Public Property sidstOpdateret As DateTime?
        Public Property virksomhedsrelation As List(Of virksomhedsrelationClass)
        Public Property elektroniskPost As List(Of ElektroniskPostClass)
        Public Property livsforloeb As List(Of LivsforloebClass)
    End Class

    Public Class SourceClass
        Public Property VrproduktionsEnhed As VrproduktionsEnhedClass
    End Class

    Public Class Hit
        Inherits HitBase
        Public Property _source As SourceClass
    End Class

    Public Class HitsClass
        Public Property total As Integer
        ''' <summary>
        ''' Ikke alltid med
        ''' </summary>
        Public Property max_score As Double?
        Public Property hits As List(Of Hit)
    End Class

    ''' <summary>
    ''' Expects hit._source, VrproduktionsEnhed, its metadata and nyesteNavn to be present, since
    ''' they are dereferenced without checks. The optional parts (relations, update time, address,
    ''' phones and e-mails) are checked here or handed to the Fill helpers.
    ''' </summary>
    Public Shared Function CreateContactFromHit(provider As GartaNia.Fundamentals.Model.Provider, hit As Hit) As GartaNia.Fundamentals.Model.AddressBook.Company
        Dim ContactPerson As GartaNia.Fundamentals.Model.AddressBook.Company = GartaNia.Fundamentals.Model.AddressBook.Company.Create(provider)
        ContactPerson.DisplayName = hit._source.VrproduktionsEnhed.produktionsEnhedMetadata.nyesteNavn.navn
        Dim v As List(Of virksomhedsrelationClass) = hit._source.VrproduktionsEnhed.virksomhedsrelation
        If v IsNot Nothing AndAlso v.Count > 0 Then
            ' Takes the first relation whose period is open or ends after today. If an ended
            ' relation is followed by an open one, the open one supplies the CVR, and if none
            ' qualifies the CVR stays unset. An end date equal to today counts as ended here.
            Dim activeRelation As virksomhedsrelationClass = v.Where(Function(x) (x.periode IsNot Nothing AndAlso (x.periode.gyldigTil Is Nothing OrElse x.periode.gyldigTil > DateTime.Today))).FirstOrDefault()
            If activeRelation IsNot Nothing Then
                ContactPerson.CVR = activeRelation.cvrNummer.ToString()
            End If
        End If
        ContactPerson.Punit = hit._source.VrproduktionsEnhed.pNummer
        If Not hit._source.VrproduktionsEnhed.sidstOpdateret Is Nothing Then
            ContactPerson.ModificationDate = hit._source.VrproduktionsEnhed.sidstOpdateret.Value
        End If

        ' The P-number as text, together with the CVRPUnit source, identifies this contact for
        ' synchronization.
        ContactPerson.SynchronizeIdentifier = hit._source.VrproduktionsEnhed.pNummer.ToString()
        ContactPerson.SynchronizeSource = SynchronizeSource.CVRPUnit

        FillContactAddress(ContactPerson, hit._source.VrproduktionsEnhed.produktionsEnhedMetadata.nyesteBeliggenhedsadresse)
        FillPhone(ContactPerson, hit._source.VrproduktionsEnhed.telefonNummer)
        FillEmail(ContactPerson, hit._source.VrproduktionsEnhed.elektroniskPost)
        Return ContactPerson
    End Function

    ''' <summary>
    ''' Skips Nothing entries in hits, but the list itself must not be Nothing.
    ''' </summary>
    Public Shared Function CreateContactListFromHits(provider As GartaNia.Fundamentals.Model.Provider, hits As List(Of Hit)) As GartaNia.Fundamentals.Model.GartaNiaObjectList(Of Contact)
        Dim newList As New GartaNia.Fundamentals.Model.GartaNiaObjectList(Of Contact)
        For Each hit In hits
            If hit IsNot Nothing Then
                Dim createHit As Boolean = True
                ' Only the first lifecycle entry decides. The hit is dropped when its end date
                ' parses and lies before today, so an end date of today, or a missing, empty or
                ' unparsable one, keeps the hit; this differs from the relation check, where today
                ' counts as ended.
                If hit._source.VrproduktionsEnhed.livsforloeb IsNot Nothing Then
                    Dim livsforloeb As LivsforloebClass = hit._source.VrproduktionsEnhed.livsforloeb?.FirstOrDefault()
                    If Not livsforloeb Is Nothing AndAlso livsforloeb.periode IsNot Nothing Then
                        Dim gyldigTil As Date
                        If Not String.IsNullOrEmpty(livsforloeb.periode.gyldigTil) AndAlso Date.TryParse(livsforloeb.periode.gyldigTil, gyldigTil) Then
                            If gyldigTil < Date.Today Then
                                createHit = False
                            End If
                        End If
                    End If
                End If
                If createHit Then
                    Dim contact As GartaNia.Fundamentals.Model.AddressBook.Company = CreateContactFromHit(provider, hit)
                    If contact IsNot Nothing Then
                        newList.Add(contact)
                    End If
                End If
            End If
        Next
        Return newList
    End Function

    Public Shared Function Deserialize(objectString As String) As PUnitModel
        Return JsonConvert.DeserializeObject(Of PUnitModel)(objectString)
    End Function
End Class
End Namespace

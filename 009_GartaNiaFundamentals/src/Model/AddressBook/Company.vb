Namespace Model.AddressBook
    ''' <summary>
    ''' A company in the address book. Contact writes and reads the company's fields in its XML; the
    ''' primary person and the related persons load from the provider on first use. Written from
    ''' Contact, the contact providers and their callers.
    ''' </summary>
    Public Class Company
        Inherits Contact

        ''' <summary>
        ''' Set directly by Contact while reading XML, bypassing the lazy load of PrimaryPerson.
        ''' </summary>
        Friend _PrimaryPerson As Person
        Private _RelatedPersons As GartaNiaDictionary(Of Contact, ContactPosition)

        Public Sub New(ByVal provider As Provider)
            MyBase.New(provider, Enums.TableId.Company)
        End Sub

        Public Shared Function Create(ByVal provider As Provider) As Company
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return New Company(provider)
        End Function

        Public Property CVR As String
        Public Property Punit As Long
        Public Property ContactPersonsCount As Integer
        Public Property ValidationType As Integer
        Public Property DigitalValidationType As Integer
        Public Property IsEdited As Boolean
        ''' <summary>
        ''' Marks the company a search result of persons was grouped under.
        ''' </summary>
        Public Property MainCompany As Boolean

        ''' <summary>
        ''' The company's primary person, loaded by the company's id on first read.
        ''' </summary>
        Public Property PrimaryPerson As Person
            Get
                If _PrimaryPerson Is Nothing AndAlso Provider IsNot Nothing AndAlso ContactId > 0 Then
                    _PrimaryPerson = Provider.Contact.LoadPrimaryPersonByCompanyId(ContactId)
                End If
                Return _PrimaryPerson
            End Get
            Set(ByVal value As Person)
                _PrimaryPerson = value
            End Set
        End Property

        Public ReadOnly Property HasPrimaryPerson As Boolean
            Get
                Return PrimaryPerson IsNot Nothing AndAlso PrimaryPerson.ContactId > 0
            End Get
        End Property

        ''' <summary>
        ''' The persons related to the company with their positions, loaded on first read.
        ''' </summary>
        Public Property RelatedPersons As GartaNiaDictionary(Of Contact, ContactPosition)
            Get
                If _RelatedPersons Is Nothing AndAlso Provider IsNot Nothing AndAlso ContactId > 0 Then
                    _RelatedPersons = Provider.Contact.LoadRelatedPersonsByCompanyId(ContactId)
                End If
                Return _RelatedPersons
            End Get
            Set(ByVal value As GartaNiaDictionary(Of Contact, ContactPosition))
                _RelatedPersons = value
            End Set
        End Property

        ''' <summary>
        ''' The related persons as persons, loaded on first use with the given flags (the form
        ''' CompanyPart reads); related contacts that are no persons are left out.
        ''' </summary>
        Public ReadOnly Property RelatedPersons(ByVal loadAllData As Boolean, ByVal loadCompanyName As Boolean) As GartaNiaDictionary(Of Person, ContactPosition)
            Get
                If _RelatedPersons Is Nothing AndAlso Provider IsNot Nothing AndAlso ContactId > 0 Then
                    _RelatedPersons = Contact.LoadRelatedPersonsByCompanyId(Provider, ContactId, loadAllData, loadCompanyName)
                End If
                Dim result As New GartaNiaDictionary(Of Person, ContactPosition)
                If _RelatedPersons IsNot Nothing Then
                    For Each rp As Contact In _RelatedPersons.Keys
                        If TypeOf rp Is Person Then result.Add(DirectCast(rp, Person), _RelatedPersons(rp))
                    Next
                End If
                Return result
            End Get
        End Property

    End Class
End Namespace

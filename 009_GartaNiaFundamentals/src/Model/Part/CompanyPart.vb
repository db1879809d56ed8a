' Represents a company as a part. Instances are created empty through Create, or obtained from the
' provider's company loader through LoadById and Model_LoadAll. The company contact and its
' related persons are fetched on first read, keyed by the inherited PartRecordId, and then kept in
' private fields. Item and Object forward to Company, so all three share one cached contact.
' RelatedPersons uses the cached company when one is already held and otherwise loads by
' PartRecordId, so setting Company before the first read changes where the persons come from.
Option Strict On
Option Explicit On
Option Infer Off

Imports GartaNia.Fundamentals.Model.AddressBook
Imports GartaNia.Fundamentals.Model.Users

Namespace Model.Part

  Public Class CompanyPart
    Inherits Part

#Region "Declarations"

    Private _AddressBookId As Integer
    Private _Company As Model.AddressBook.Contact
    Private _ContactPersonsCount As Integer
    Private _Disabled As Boolean
    Private _CVR As String
    Private _RelatedPersons As GartaNiaDictionary(Of Person, ContactPosition)

#End Region

    ''' <summary>
    ''' Friend, so code outside this assembly gets instances through Create or the load methods.
    ''' </summary>
    Friend Sub New(ByVal provider As Model.Provider)
      MyBase.New(provider)
    End Sub

#Region "Create methods"

    ''' <summary>
    ''' Fails fast on a missing provider; the new part carries only the provider, with every field
    ''' at its default until set.
    ''' </summary>
    Public Shared Function Create(ByVal provider As Model.Provider) As CompanyPart
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If

      Dim item As New CompanyPart(provider)
      Return item
    End Function

#End Region

#Region "Load methods"

    ''' <summary>
    ''' An id of 0 returns Nothing before the provider check, so LoadById(Nothing, 0) yields Nothing
    ''' rather than throwing; only negative ids reach the range exception, e.g. -5 throws while 7
    ''' goes to the company loader.
    ''' </summary>
    Public Shared Function LoadById(ByVal provider As Model.Provider, ByVal companyId As Integer) As CompanyPart
      If companyId = 0 Then
        Return Nothing
      End If

      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      ElseIf companyId <= 0 Then
        Throw New ArgumentOutOfRangeException("companyId", companyId, "The parameter has the value of 0 or below")
      End If

      Return provider.Company.LoadById(companyId)
    End Function

    Public Overrides Sub Reload()
      Throw New NotImplementedException()
    End Sub

    Public Shared Function Model_LoadAll(ByVal provider As Model.Provider) As GartaNiaObjectList(Of CompanyPart)
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If

      Return provider.Company.Model_LoadAll()
    End Function

#End Region

    Public Property AddressBookId As Integer
      Get
        Return _AddressBookId
      End Get
      Set(ByVal Value As Integer)
        _AddressBookId = Value
      End Set
    End Property

    ''' <summary>
    ''' The company of this part, as part(lazyLoad): the same value as Company(lazyLoad).
    ''' </summary>
    Default Public Property Item(ByVal lazyLoad As Boolean) As Model.AddressBook.Contact
      Get
        Return Company(lazyLoad)
      End Get
      Set(ByVal value As Model.AddressBook.Contact)
        Company(lazyLoad) = value
      End Set
    End Property

    ''' <summary>The company of the part (Company(lazyLoad)), under the name the contact code uses.</summary>
    Public Property [Object](Optional ByVal lazyLoad As Boolean = True) As Model.AddressBook.Contact
      Get
        Return Company(lazyLoad)
      End Get
      Set(ByVal value As Model.AddressBook.Contact)
        Company(lazyLoad) = value
      End Set
    End Property

    ''' <summary>
    ''' Loads only when lazyLoad is True and nothing is cached, and then keeps the contact so later
    ''' reads skip the provider; a Nothing result is retried on each lazy read, and assigning
    ''' Nothing makes the next lazy read reload from PartRecordId.
    ''' </summary>
    Public Property Company(Optional ByVal lazyLoad As Boolean = True) As Model.AddressBook.Contact
      Get
        If _Company Is Nothing AndAlso lazyLoad Then
          _Company = Provider.Contact.LoadById(PartRecordId, False, False, False)
        End If
        Return _Company
      End Get
      Set(ByVal value As Model.AddressBook.Contact)
        _Company = value
      End Set
    End Property

    Public Property ContactPersonsCount As Integer
      Get
        Return _ContactPersonsCount
      End Get
      Set(value As Integer)
        _ContactPersonsCount = value
      End Set
    End Property

    Public Property Disabled As Boolean
      Get
        Return _Disabled
      End Get
      Set(ByVal value As Boolean)
        _Disabled = value
      End Set
    End Property

    Public ReadOnly Property IsVirtualPart As Boolean
      Get
        Return ContactTypeId = -1
      End Get
    End Property

    Public Property CVR As String
      Get
        Return _CVR
      End Get
      Set(ByVal value As String)
        _CVR = value
      End Set
    End Property

    ''' <summary>
    ''' Built once and cached: loadAllData and loadCompanyName only affect the first read, or the
    ''' first read after the setter stores Nothing; later reads return the same dictionary whatever
    ''' flags are passed, and the getter never returns Nothing.
    ''' </summary>
    Public Property RelatedPersons(ByVal loadAllData As Boolean,
                                   ByVal loadCompanyName As Boolean) As GartaNiaDictionary(Of Person, ContactPosition)
      Get
        If _RelatedPersons Is Nothing Then
          ' Tests the field rather than the Company property, so no lazy load is triggered here; a
          ' cached contact must be an AddressBook.Company, because the other branch casts it to
          ' that type.
          If _Company Is Nothing Then
            'Hente _relatedPersons fra denne part
            If PartRecordId > 0 Then
              _RelatedPersons = New GartaNiaDictionary(Of Person, ContactPosition)

              Dim tmpRelatedPersons As GartaNiaDictionary(Of Contact, ContactPosition) = Model.AddressBook.Contact.LoadRelatedPersonsByCompanyId(Provider, PartRecordId, loadAllData, loadCompanyName)

              If tmpRelatedPersons IsNot Nothing Then
                For Each rp As Contact In tmpRelatedPersons.Keys
                  ' Each key is cast to Person, so a related contact of another type raises
                  ' InvalidCastException here.
                  _RelatedPersons.Add(DirectCast(rp, Person), tmpRelatedPersons(rp))
                Next
              End If
            End If
          Else
            'CompanyModel er sat, rpContacts hentes herfra
            _RelatedPersons = DirectCast(Company, Model.AddressBook.Company).RelatedPersons(loadAllData, loadCompanyName)
          End If

          'Hvid der ikke er data, returner en tom udgave af dictionariet
          If _RelatedPersons Is Nothing Then
            ' Reached when PartRecordId is 0 or below with no company cached, or when either
            ' source returned Nothing; the empty dictionary is cached too, so later reads do not
            ' retry the load.
            _RelatedPersons = New GartaNiaDictionary(Of Model.AddressBook.Person, Model.AddressBook.ContactPosition)
          End If
        End If

        Return _RelatedPersons
      End Get
      Set(value As GartaNiaDictionary(Of Model.AddressBook.Person, Model.AddressBook.ContactPosition))
        _RelatedPersons = value
      End Set
    End Property

  End Class

End Namespace

' Holds a contact person's data for a part and fetches the linked Person, its companies and its
' primary company from the provider only when they are first read. Person, ContactCompanies and
' PrimaryCompany all share the cached _Person field. Once a Person is cached, the company
' properties read from it instead of querying by PartRecordId. CompanyName and
' CompanyPrimaryAddress are built from PrimaryCompany and cache their text, and the matching
' IsLoaded properties report whether any cached field already holds that text or its source. The
' indexer, [Object], Company, AssignCompany and AssignPerson are other routes onto the same
' fields, so assigning the person before reading company data decides which path supplies it.
Option Explicit On
Option Strict On

Imports System.Data.SqlClient
Imports System.Runtime.Serialization.Formatters.Binary

Imports CommonClasses.Email

Namespace Model.Part

  ''' <summary>
  ''' Contact Person Part.
  ''' </summary>
  Public Class PersonPart
    Inherits Part

#Region "Constructor"

    ''' <summary>
    ''' Constructor used to instantiate a contact person Part object.
    ''' </summary>
    Friend Sub New(ByVal provider As Provider)
      MyBase.New(provider)
    End Sub

    ''' <summary>
    ''' The constructor is Friend, so code outside the assembly goes through this factory. A Nothing
    ''' provider is rejected here because every lazy load below dereferences Me.Provider.
    ''' </summary>
    Public Shared Function Create(provider As Provider) As PersonPart
      If provider Is Nothing Then Throw New ArgumentNullException("provider")
      Return New PersonPart(provider)
    End Function

    Public Overrides Sub Reload()
      Throw New NotImplementedException
    End Sub
#End Region

#Region "Properties"

    ''' <summary>
    ''' These lengths are published for callers only; the setters in this class store any string as
    ''' given.
    ''' </summary>
    Public Const SearchTextMaxLength As Integer = 500
    Public Const FirstNameMaxLength As Integer = 100
    Private _FirstName As String
    Public Const LastNameMaxLength As Integer = 100
    Private _LastName As String


    ''' <summary>
    ''' Nothing means not loaded yet. The field is Friend so assembly code can seed it, and the
    ''' company properties test this field rather than Person, so reading them never triggers a
    ''' person load.
    ''' </summary>
    Friend _Person As Model.AddressBook.Person 'lazy load accessor

    Private _Disabled As Boolean
    Private _CPR As String

    Private _ContactCompanies As GartaNiaDictionary(Of Model.AddressBook.Company, Model.AddressBook.ContactPosition)
    ''' <summary>
    ''' Kept apart from the ContactCompanies dictionary: it is never recomputed from it and changes
    ''' only through the Friend setter.
    ''' </summary>
    Private _ContactCompaniesCount As Integer = 0
    Friend _PrimaryCompany As Model.AddressBook.Company 'lazy load accessor

    Private _CompanyName As String
    Private _CompanyPrimaryAddress As String

#End Region


#Region "Properties 01"

    Public Property FirstName As String
      Get
        Return Me._FirstName
      End Get
      Set(value As String)
        Me._FirstName = value
      End Set
    End Property

    Public Property LastName As String
      Get
        Return Me._LastName
      End Get
      Set(value As String)
        Me._LastName = value
      End Set
    End Property


    ''' <summary>
    ''' Loads only when lazyLoad is True and nothing is cached; pass False to read the cached value
    ''' without a database call. If the record is not a Person, the field stays Nothing and the next
    ''' lazy read tries the load again.
    ''' </summary>
    ''' <summary>
    ''' The person of this part, as part(lazyLoad): the same value as Person(lazyLoad).
    ''' </summary>
    Default Public Property Item(ByVal lazyLoad As Boolean) As Model.AddressBook.Person
      Get
        Return Person(lazyLoad)
      End Get
      Set(ByVal value As Model.AddressBook.Person)
        Person(lazyLoad) = value
      End Set
    End Property

    Public Property Person(Optional lazyLoad As Boolean = True) As Model.AddressBook.Person
      Get
        If lazyLoad AndAlso Me._Person Is Nothing Then
          ' The part's PartRecordId is the contact id, and it is loaded through the generic
          ' contact loader, which may return another contact type.
          Dim contact As Model.AddressBook.Contact = Me.Provider.Contact.LoadById(Me.PartRecordId, False, False, False)
          If contact IsNot Nothing AndAlso TypeOf contact Is Model.AddressBook.Person Then
            Me._Person = DirectCast(contact, Model.AddressBook.Person)
          End If
        End If
        Return Me._Person
      End Get
      Set(value As Model.AddressBook.Person)
        Me._Person = value
      End Set
    End Property


    Public Property Disabled As Boolean
      Get
        Return _Disabled
      End Get
      Set(value As Boolean)
        _Disabled = value
      End Set
    End Property


    Public Property CPR As String
      Get
        Return Me._CPR
      End Get
      Set(value As String)
        Me._CPR = value
      End Set
    End Property

    Public Property ContactCompanies As GartaNiaDictionary(Of Model.AddressBook.Company, Model.AddressBook.ContactPosition)
      Get
        ' A Nothing field means not yet loaded, so assigning Nothing through the setter makes the
        ' next read load again.
        If Me._ContactCompanies Is Nothing Then
          ' With no cached Person, the companies are queried directly by PartRecordId; otherwise
          ' they are taken from the cached Person's ContactCompanies.
          If Me._Person Is Nothing Then
            Me._ContactCompanies = Model.AddressBook.Contact.LoadCompaniesByPersonId(Me.Provider, Me.PartRecordId)
          Else
            Me._ContactCompanies = Me._Person.ContactCompanies
          End If
        End If

        Return Me._ContactCompanies
      End Get
      Set(value As GartaNiaDictionary(Of Model.AddressBook.Company, Model.AddressBook.ContactPosition))
        Me._ContactCompanies = value
      End Set
    End Property
    Public Property ContactCompaniesCount() As Integer
      Get
        Return Me._ContactCompaniesCount
      End Get
      Friend Set(value As Integer)
        Me._ContactCompaniesCount = value
      End Set
    End Property

    ''' <summary>
    ''' On the database path a missing company becomes a new empty Company, so that path never
    ''' returns Nothing. The Person path returns whatever Person.PrimaryCompany holds.
    ''' </summary>
    ''' <summary>The person of the part (Person(lazyLoad)), under the name the contact code uses.</summary>
    Public Property [Object](Optional ByVal lazyLoad As Boolean = True) As Model.AddressBook.Person
      Get
        Return Person(lazyLoad)
      End Get
      Set(ByVal value As Model.AddressBook.Person)
        Person(lazyLoad) = value
      End Set
    End Property

    ''' <summary>The person's primary company (PrimaryCompany).</summary>
    Public ReadOnly Property Company As Model.AddressBook.Company
      Get
        Return PrimaryCompany
      End Get
    End Property

    ''' <summary>Sets the person's primary company.</summary>
    Public Sub AssignCompany(ByVal company As Model.AddressBook.Company)
      PrimaryCompany = company
    End Sub

    ''' <summary>Sets the person of the part without loading it.</summary>
    Public Sub AssignPerson(ByVal person As Model.AddressBook.Person)
      ' The setter ignores the flag and only replaces _Person; companies and company text cached
      ' from an earlier person are kept.
      Me.Person(False) = person
    End Sub

    Public Property PrimaryCompany As Model.AddressBook.Company
      Get
        If Me._PrimaryCompany Is Nothing Then
          If Me._Person Is Nothing Then
            ' Same split as ContactCompanies: a database lookup by PartRecordId when no Person is
            ' cached, otherwise the cached Person's value.
            Me._PrimaryCompany = Model.AddressBook.Contact.LoadPrimaryCompanyByPersonId(Me.Provider, Me.PartRecordId, True)
            If Me._PrimaryCompany Is Nothing Then
              Me._PrimaryCompany = New Model.AddressBook.Company(Me.Provider)
            End If
          Else
            Me._PrimaryCompany = Me._Person.PrimaryCompany
          End If
        End If

        Return Me._PrimaryCompany
      End Get
      Set(value As Model.AddressBook.Company)
        ' Changing the company does not clear _CompanyName or _CompanyPrimaryAddress, so text
        ' already cached from the previous company keeps being returned.
        Me._PrimaryCompany = value
      End Set
    End Property

    Public ReadOnly Property HasPrimaryCompany As Boolean
      Get
        ' A company object alone is not enough; its ContactId must be positive. A company with
        ' ContactId 0 gives False even though PrimaryCompany is not Nothing.
        If Me.PrimaryCompany IsNot Nothing AndAlso Me.PrimaryCompany.ContactId > 0 Then Return True
        Return False
      End Get
    End Property

    Public Property CompanyName As String
      Get
        ' Nothing marks text that has not been computed yet; once computed, even as an empty
        ' string, it is never rebuilt. For example, a company with no DisplayName caches "" and
        ' keeps it.
        If Me._CompanyName Is Nothing Then
          ' Reading PrimaryCompany here can itself trigger the database lookup.
          If Me.PrimaryCompany IsNot Nothing Then Me._CompanyName = Me.PrimaryCompany.DisplayName
          If Me._CompanyName Is Nothing Then Me._CompanyName = String.Empty
        End If
        Return Me._CompanyName
      End Get
      Set(value As String)
        Me._CompanyName = value
      End Set
    End Property

    Public ReadOnly Property CompanyNameIsLoaded As Boolean
      Get
        ' True when the name is cached, when a company is cached, or when the cached Person
        ' reports its primary company as loaded. In each case reading CompanyName uses data
        ' already held in memory.
        If Me._CompanyName IsNot Nothing OrElse _
           Me._PrimaryCompany IsNot Nothing OrElse _
           (Me._Person IsNot Nothing AndAlso Me._Person.PrimaryCompanyIsLoaded) Then
          Return True
        End If

        Return False
      End Get
    End Property

    Public Property CompanyPrimaryAddress As String
      Get
        If Me._CompanyPrimaryAddress Is Nothing Then
          ' Both a missing company and a company without a PrimaryAddress end up as an empty
          ' string on the next step.
          If Me.PrimaryCompany IsNot Nothing Then
            If Me.PrimaryCompany.PrimaryAddress IsNot Nothing Then
              Me._CompanyPrimaryAddress = Me.PrimaryCompany.PrimaryAddress.SingleLineAddressDisplay
            End If
          End If

          If Me._CompanyPrimaryAddress Is Nothing Then
            Me._CompanyPrimaryAddress = String.Empty
          End If
        End If

        Return Me._CompanyPrimaryAddress
      End Get
      Set(value As String)
        Me._CompanyPrimaryAddress = value
      End Set
    End Property

    Public ReadOnly Property CompanyPrimaryAddressIsLoaded As Boolean
      Get
        ' The same test as CompanyNameIsLoaded, because the address comes from the same primary
        ' company.
        If Me._CompanyPrimaryAddress IsNot Nothing OrElse _
           Me._PrimaryCompany IsNot Nothing OrElse _
           (Me._Person IsNot Nothing AndAlso Me._Person.PrimaryCompanyIsLoaded) Then
          Return True
        End If

        Return False
      End Get
    End Property


#End Region
  End Class

End Namespace

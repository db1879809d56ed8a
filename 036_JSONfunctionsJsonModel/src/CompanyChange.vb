' Builds a change record for one company that holds two parallel snapshots of the same fields: the
' current values and the values before an update. The shared factory CreateJsonModelObject copies
' scalar fields from two address-book Company objects and turns their e-mail, phone, address and
' party collections into JSON model lists. A caller can then ask ApproveModel whether any compared
' field differs, and SerializeToJson turns the whole record, both snapshots included, into text.
' The private IsChanged helpers hand list comparison to the element types' own equality functions,
' so ApproveModel only combines their answers.
Imports System.Collections.Generic
Imports GartaNia.Fundamentals
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.JsonModel
Imports GartaNia.Fundamentals.Model.AddressBook
Imports GartaNia.Fundamentals.Model.Part
Imports GartaNia.Fundamentals.Model.Users
Imports Newtonsoft.Json

''' <summary>
''' Keeps its state as a flat pair of field sets, plain names for the current company and _before
''' names for the earlier one, and overrides the base class's WebHookStarterUserId, SerializeToJson
''' and ApproveModel.
''' </summary>
Public Class CompanyChange
    Inherits GartaNiaJsonModelObject

    ''' <summary>
    ''' Leaves every list and CustomData as Nothing, both NodeType fields at 17 and the CreatedBy
    ''' and LastEditedBy fields at -1, so an instance made here instead of through
    ''' CreateJsonModelObject compares and serializes those defaults.
    ''' </summary>
    Public Sub New()
    End Sub


    'Attributes of the Contact class:
    Private _CompanyId As Integer
    Private _CVR As String
    Private _NodeId As Integer
    ''' <summary>
    ''' The default of 17 only survives on instances not built by the factory, which always
    ''' overwrites it with NodeType.Company.
    ''' </summary>
    Private _NodeType As NodeType = 17
    Private _ListId As Integer
    Private _SynchronizeSource As SynchronizeSource
    Private _SynchronizeIdentifier As String
    Private _Created As DateTime
    ''' <summary>
    ''' -1 stays only when nothing assigns the field; the factory copies the company's own CreatedBy
    ''' over it, and the same holds for LastEditedBy.
    ''' </summary>
    Private _CreatedBy As Integer = -1
    Private _CreatedBy_Name As String
    Private _LastEdited As DateTime
    Private _LastEditedBy As Integer = -1
    Private _LastEditedBy_Name As String
    Private _DisplayName As String
    Private _UrlAddress As String

    ''' <summary>
    ''' Filled from the company's custom data XML by the base class helper and compared with its
    ''' _before twin through IsChangedCustomData, not by reference.
    ''' </summary>
    Private _CustomData As Dictionary(Of String, Object)
    Private _Account As String
    Private _Disabled As Boolean
    Private _Emails As List(Of Email)
    Private _Phones As List(Of Phone)
    Private _Addresses As List(Of Address)
    ''' <summary>
    ''' The factory sets this to an empty list, not Nothing, when the company has no Parts.
    ''' </summary>
    Private _Parties As List(Of Part)
    ''' <summary>
    ''' Has no _before counterpart and takes no part in ApproveModel, so it never makes a record
    ''' count as changed.
    ''' </summary>
    Private _WebHookStarterUserId As Integer


    'Properties of the Contact class
    Public Property CompanyId() As Integer
        Get
            Return _CompanyId
        End Get
        Set(value As Integer)
            _CompanyId = value
        End Set
    End Property

    Public Property CVR() As String
        Get
            Return _CVR
        End Get
        Set(value As String)
            _CVR = value
        End Set
    End Property

    Public Property NodeId() As Integer
        Get
            Return _NodeId
        End Get
        Set(value As Integer)
            _NodeId = value
        End Set
    End Property

    Public Property NodeType() As NodeType
        Get
            Return _NodeType
        End Get
        Set(value As NodeType)
            _NodeType = value
        End Set
    End Property

    Public Property ListId() As Integer
        Get
            Return _ListId
        End Get
        Set(value As Integer)
            _ListId = value
        End Set
    End Property

    Public Property SynchronizeSource() As SynchronizeSource
        Get
            Return _SynchronizeSource
        End Get
        Set(value As SynchronizeSource)
            _SynchronizeSource = value
        End Set
    End Property

    Public Property SynchronizeIdentifier() As String
        Get
            Return _SynchronizeIdentifier
        End Get
        Set(value As String)
            _SynchronizeIdentifier = value
        End Set
    End Property

    Public Property Created() As DateTime
        Get
            Return _Created
        End Get
        Set(value As DateTime)
            _Created = value
        End Set
    End Property

    Public Property CreatedBy() As Integer
        Get
            Return _CreatedBy
        End Get
        Set(value As Integer)
            _CreatedBy = value
        End Set
    End Property

    Public Property CreatedBy_Name() As String
        Get
            Return _CreatedBy_Name
        End Get
        Set(value As String)
            _CreatedBy_Name = value
        End Set
    End Property

    Public Property LastEdited() As DateTime
        Get
            Return _LastEdited
        End Get
        Set(value As DateTime)
            _LastEdited = value
        End Set
    End Property

    Public Property LastEditedBy() As Integer
        Get
            Return _LastEditedBy
        End Get
        Set(value As Integer)
            _LastEditedBy = value
        End Set
    End Property

    Public Property LastEditedBy_Name() As String
        Get
            Return _LastEditedBy_Name
        End Get
        Set(value As String)
            _LastEditedBy_Name = value
        End Set
    End Property

    Public Property DisplayName() As String
        Get
            Return _DisplayName
        End Get
        Set(value As String)
            _DisplayName = value
        End Set
    End Property

    Public Property UrlAddress() As String
        Get
            Return _UrlAddress
        End Get
        Set(value As String)
            _UrlAddress = value
        End Set
    End Property


    Public Property CustomData() As Dictionary(Of String, Object)
        Get
            Return _CustomData
        End Get
        Set(value As Dictionary(Of String, Object))
            _CustomData = value
        End Set
    End Property

    Public Property Account() As String
        Get
            Return _Account
        End Get
        Set(value As String)
            _Account = value
        End Set
    End Property

    Public Property Disabled() As Boolean
        Get
            Return _Disabled
        End Get
        Set(value As Boolean)
            _Disabled = value
        End Set
    End Property

    Public Property Emails() As List(Of Email)
        Get
            Return _Emails
        End Get
        Set(value As List(Of Email))
            _Emails = value
        End Set
    End Property

    Public Property Phones() As List(Of Phone)
        Get
            Return _Phones
        End Get
        Set(value As List(Of Phone))
            _Phones = value
        End Set
    End Property

    Public Property Addresses() As List(Of Address)
        Get
            Return _Addresses
        End Get
        Set(value As List(Of Address))
            _Addresses = value
        End Set
    End Property

    Public Property Parties() As List(Of Part)
        Get
            Return _Parties
        End Get
        Set(value As List(Of Part))
            _Parties = value
        End Set
    End Property

    ''' <summary>
    ''' Overrides the base property; the factory fills it from starterId when that is positive and
    ''' otherwise from the provider's UserId.
    ''' </summary>
    Public Overrides Property WebHookStarterUserId As Integer
        Get
            Return _WebHookStarterUserId
        End Get
        Set(value As Integer)
            _WebHookStarterUserId = value
        End Set
    End Property


    'Attributes of the Contact class, before the udate:
    Private _CompanyId_before As Integer
    ''' <summary>
    ''' Mirror of the current fields with the same defaults, filled from companyBefore by the second
    ''' half of the factory; any field added above needs a twin here to be compared.
    ''' </summary>
    Private _CVR_before As String
    Private _NodeId_before As Integer
    Private _NodeType_before As NodeType = 17
    Private _ListId_before As Integer
    Private _SynchronizeSource_before As SynchronizeSource
    Private _SynchronizeIdentifier_before As String
    Private _Created_before As DateTime
    Private _CreatedBy_before As Integer = -1
    Private _CreatedBy_Name_before As String
    Private _LastEdited_before As DateTime
    Private _LastEditedBy_before As Integer = -1
    Private _LastEditedBy_Name_before As String
    Private _DisplayName_before As String
    Private _UrlAddress_before As String

    Private _CustomData_before As Dictionary(Of String, Object)
    Private _Account_before As String
    Private _Disabled_before As Boolean
    Private _Emails_before As List(Of Email)
    Private _Phones_before As List(Of Phone)
    Private _Addresses_before As List(Of Address)
    Private _Parties_before As List(Of Part)


    'Properties of the Contact class, before the update 
    Public Property CompanyId_before() As Integer
        Get
            Return _CompanyId_before
        End Get
        Set(value As Integer)
            _CompanyId_before = value
        End Set
    End Property

    Public Property CVR_before() As String
        Get
            Return _CVR_before
        End Get
        Set(value As String)
            _CVR_before = value
        End Set
    End Property

    Public Property NodeId_before() As Integer
        Get
            Return _NodeId_before
        End Get
        Set(value As Integer)
            _NodeId_before = value
        End Set
    End Property

    Public Property NodeType_before() As NodeType
        Get
            Return _NodeType_before
        End Get
        Set(value As NodeType)
            _NodeType_before = value
        End Set
    End Property

    Public Property ListId_before() As Integer
        Get
            Return _ListId_before
        End Get
        Set(value As Integer)
            _ListId_before = value
        End Set
    End Property

    Public Property SynchronizeSource_before() As SynchronizeSource
        Get
            Return _SynchronizeSource_before
        End Get
        Set(value As SynchronizeSource)
            _SynchronizeSource_before = value
        End Set
    End Property

    Public Property SynchronizeIdentifier_before() As String
        Get
            Return _SynchronizeIdentifier_before
        End Get
        Set(value As String)
            _SynchronizeIdentifier_before = value
        End Set
    End Property

    Public Property Created_before() As DateTime
        Get
            Return _Created_before
        End Get
        Set(value As DateTime)
            _Created_before = value
        End Set
    End Property

    Public Property CreatedBy_before() As Integer
        Get
            Return _CreatedBy_before
        End Get
        Set(value As Integer)
            _CreatedBy_before = value
        End Set
    End Property

    Public Property CreatedBy_Name_before() As String
        Get
            Return _CreatedBy_Name_before
        End Get
        Set(value As String)
            _CreatedBy_Name_before = value
        End Set
    End Property

    Public Property LastEdited_before() As DateTime
        Get
            Return _LastEdited_before
        End Get
        Set(value As DateTime)
            _LastEdited_before = value
        End Set
    End Property

    Public Property LastEditedBy_before() As Integer
        Get
            Return _LastEditedBy_before
        End Get
        Set(value As Integer)
            _LastEditedBy_before = value
        End Set
    End Property

    Public Property LastEditedBy_Name_before() As String
        Get
            Return _LastEditedBy_Name_before
        End Get
        Set(value As String)
            _LastEditedBy_Name_before = value
        End Set
    End Property

    Public Property DisplayName_before() As String
        Get
            Return _DisplayName_before
        End Get
        Set(value As String)
            _DisplayName_before = value
        End Set
    End Property

    Public Property UrlAddress_before() As String
        Get
            Return _UrlAddress_before
        End Get
        Set(value As String)
            _UrlAddress_before = value
        End Set
    End Property


    Public Property CustomData_before() As Dictionary(Of String, Object)
        Get
            Return _CustomData_before
        End Get
        Set(value As Dictionary(Of String, Object))
            _CustomData_before = value
        End Set
    End Property

    Public Property Account_before() As String
        Get
            Return _Account_before
        End Get
        Set(value As String)
            _Account_before = value
        End Set
    End Property

    Public Property Disabled_before() As Boolean
        Get
            Return _Disabled_before
        End Get
        Set(value As Boolean)
            _Disabled_before = value
        End Set
    End Property

    Public Property Emails_before() As List(Of Email)
        Get
            Return _Emails_before
        End Get
        Set(value As List(Of Email))
            _Emails_before = value
        End Set
    End Property

    Public Property Phones_before() As List(Of Phone)
        Get
            Return _Phones_before
        End Get
        Set(value As List(Of Phone))
            _Phones_before = value
        End Set
    End Property

    Public Property Addresses_before() As List(Of Address)
        Get
            Return _Addresses_before
        End Get
        Set(value As List(Of Address))
            _Addresses_before = value
        End Set
    End Property

    Public Property Parties_before() As List(Of Part)
        Get
            Return _Parties_before
        End Get
        Set(value As List(Of Part))
            _Parties_before = value
        End Set
    End Property


    ''' <summary>
    ''' Returns Nothing when either company is Nothing, otherwise a fully filled record. provider
    ''' must not be Nothing, because its UserId is read for the starter id and it is passed to the
    ''' custom data helper for both snapshots.
    ''' </summary>
    Public Shared Function CreateJsonModelObject(ByVal provider As GartaNia.Fundamentals.Model.Provider, ByVal company As GartaNia.Fundamentals.Model.AddressBook.Company, ByVal companyBefore As GartaNia.Fundamentals.Model.AddressBook.Company, Optional ByVal starterId As Integer = 0) As CompanyChange
        If company Is Nothing OrElse companyBefore Is Nothing Then
            Return Nothing
        End If

        Dim m As CompanyChange = New CompanyChange()

        'Fill the attributes with data from the Internal Company object:
        'Attributes of Contact:
        m.CompanyId = company.ContactId
        m.CVR = company.CVR
        ' CompanyId, NodeId and ListId all take the ContactId, so a company with ContactId 512
        ' yields 512 in all three.
        m.NodeId = company.ContactId
        ' Fixed to NodeType.Company for both snapshots regardless of input, so the NodeType term
        ' in ApproveModel never finds a difference on a factory-built record.
        m.NodeType = NodeType.Company
        m.ListId = company.ContactId
        m.SynchronizeSource = company.SynchronizeSource
        m.SynchronizeIdentifier = company.SynchronizeIdentifier
        m.Created = company.Created
        m.CreatedBy = company.CreatedBy
        m.CreatedBy_Name = company.CreatedBy_DisplayName
        m.LastEdited = company.LastEdited
        m.LastEditedBy = company.LastEditedBy
        m.LastEditedBy_Name = company.LastEditedBy_DisplayName
        m.DisplayName = company.DisplayName
        m.UrlAddress = company.UrlAddress
        m.Account = company.Account
        m.Disabled = company.Disabled
        ' IIf evaluates both branches before choosing, so provider.UserId is read even when
        ' starterId wins; starterId 42 gives 42, while 0 or any negative value falls back to
        ' provider.UserId.
        m.WebHookStarterUserId = CType(IIf(starterId > 0, starterId, provider.UserId), Integer)
        ' The lists are created before the loops so Add has a target; the loops below iterate
        ' EmailAddresses, Phones and Addresses directly, so those collections must not be Nothing
        ' or For Each throws.
        m.Emails = New List(Of Email)()
        m.Phones = New List(Of Phone)()
        m.Addresses = New List(Of Address)()

        Dim emailAddress As EmailAddress
        For Each emailAddress In company.EmailAddresses
            ' Each address-book entry is converted one by one, keeping the source order, which the
            ' equality helpers later see.
            m.Emails.Add(Email.CreateJsonModelObject(emailAddress))
        Next

        Dim ph As GartaNia.Fundamentals.Model.Users.Phone
        For Each ph In company.Phones
            m.Phones.Add(Phone.CreateJsonModelObject(ph))
        Next

        Dim ad As GartaNia.Fundamentals.Model.Users.Address
        For Each ad In company.Addresses
            m.Addresses.Add(Address.CreateJsonModelObject(ad))
        Next
        ' The third argument is False here and True for the before snapshot; how the two
        ' dictionaries differ depends on that flag inside the base helper.
        m.CustomData = GartaNiaJsonModelObject.GetDictionaryFromCustomDataXml(provider, company.CustomData, False)
        m.Parties = New List(Of Part)()

        ' Unlike the other collections, Parts is checked for Nothing, in which case Parties stays
        ' an empty list.
        Dim parties = company.Parts

        If parties IsNot Nothing Then

            For Each p As GartaNia.Fundamentals.Model.Part.Part In parties
                m.Parties.Add(Part.CreateJsonModelObject(p))

            Next
        End If

        'Before udate 
        m.CompanyId_before = companyBefore.ContactId
        ' Repeats the current-snapshot mapping field for field from companyBefore; the two blocks
        ' must stay in step, or ApproveModel compares a filled value against a default.
        m.CVR_before = companyBefore.CVR
        m.NodeId_before = companyBefore.ContactId
        m.NodeType_before = NodeType.Company
        m.ListId_before = companyBefore.ContactId
        m.SynchronizeSource_before = companyBefore.SynchronizeSource
        m.SynchronizeIdentifier_before = companyBefore.SynchronizeIdentifier
        m.Created_before = companyBefore.Created
        m.CreatedBy_before = companyBefore.CreatedBy
        m.CreatedBy_Name_before = companyBefore.CreatedBy_DisplayName
        m.LastEdited_before = companyBefore.LastEdited
        m.LastEditedBy_before = companyBefore.LastEditedBy
        m.LastEditedBy_Name_before = companyBefore.LastEditedBy_DisplayName
        m.DisplayName_before = companyBefore.DisplayName
        m.UrlAddress_before = companyBefore.UrlAddress
        m.Account_before = companyBefore.Account
        m.Disabled_before = companyBefore.Disabled
        ' Created before their loops for the same reason as above; companyBefore's EmailAddresses,
        ' Phones and Addresses must not be Nothing either.
        m.Emails_before = New List(Of Email)()
        m.Phones_before = New List(Of Phone)()
        m.Addresses_before = New List(Of Address)()

        Dim emailAddress_before As EmailAddress
        For Each emailAddress_before In companyBefore.EmailAddresses
            m.Emails_before.Add(Email.CreateJsonModelObject(emailAddress_before))
        Next

        Dim ph_before As GartaNia.Fundamentals.Model.Users.Phone
        For Each ph_before In companyBefore.Phones
            m.Phones_before.Add(Phone.CreateJsonModelObject(ph_before))
        Next

        Dim ad_before As GartaNia.Fundamentals.Model.Users.Address
        For Each ad_before In companyBefore.Addresses
            m.Addresses_before.Add(Address.CreateJsonModelObject(ad_before))
        Next
        ' The unqualified call reaches the same inherited shared helper used for the current
        ' snapshot, only with True as its flag.
        m.CustomData_before = GetDictionaryFromCustomDataXml(provider, companyBefore.CustomData, True)
        m.Parties_before = New List(Of Part)()

        ' Same Nothing guard as for the current parts, leaving Parties_before empty when
        ' companyBefore has none.
        Dim parties_before = companyBefore.Parts

        If parties_before IsNot Nothing Then

            For Each p_before As GartaNia.Fundamentals.Model.Part.Part In parties_before
                m.Parties_before.Add(Part.CreateJsonModelObject(p_before))

            Next
        End If


        ' Both snapshots are filled by now, so ApproveModel can be called on the result straight
        ' away.
        Return m
    End Function

    Public Overrides Function SerializeToJson() As String
        ' Uses Json.NET with default settings, so every public property of both snapshots is
        ' written, and any list or dictionary still Nothing appears as null.
        Return JsonConvert.SerializeObject(Me)
    End Function

    ''' <summary>
    ''' Returns True when at least one compared field differs between the snapshots and False
    ''' otherwise. Created, CreatedBy, LastEdited, LastEditedBy and the two name fields are not
    ''' compared, so an update that only touches those yields False.
    ''' </summary>
    Public Overrides Function ApproveModel() As Boolean
        Dim valueReturn As Boolean = False
        ' Held at True so that each term below reads as a plain test of its inequality.
        Dim flagchanged As Boolean = True

        ' Each term compares flagchanged, which is True, with an inequality, so it is True exactly
        ' when that field differs; OrElse stops at the first hit. If DisplayName goes from "A" to
        ' "B", evaluation ends there and the list helpers are never called. String fields use the
        ' Visual Basic <> operator, which treats Nothing and an empty string as equal, so a CVR
        ' changing from Nothing to empty does not count.
        If flagchanged = (Me.CompanyId <> Me.CompanyId_before) OrElse
            flagchanged = (Me.CVR <> Me.CVR_before) OrElse
            flagchanged = (Me.NodeId <> Me.NodeId_before) OrElse
            flagchanged = (Me.NodeType <> Me.NodeType_before) OrElse
            flagchanged = (Me.ListId <> Me.ListId_before) OrElse
            flagchanged = (Me.SynchronizeSource <> Me.SynchronizeSource_before) OrElse
            flagchanged = (Me.SynchronizeIdentifier <> Me.SynchronizeIdentifier_before) OrElse
            flagchanged = (Me.DisplayName <> Me.DisplayName_before) OrElse
            flagchanged = (Me.UrlAddress <> Me.UrlAddress_before) OrElse
            flagchanged = (Me.Account <> Me.Account_before) OrElse
            flagchanged = (Me.Disabled <> Me.Disabled_before) OrElse
            flagchanged = GartaNiaJsonModelObject.IsChangedCustomData(Me.CustomData, Me.CustomData_before) OrElse
            flagchanged = Me.IsChangedEmails() OrElse
            flagchanged = Me.IsChangedPhones() OrElse
            flagchanged = Me.IsChangedAddresses() OrElse
            flagchanged = Me.IsChangedParties() Then

            valueReturn = True

        End If

        Return valueReturn
    End Function
    Private Function IsChangedEmails() As Boolean

        ' Negates Email.AreEqualEmails on the two lists, so whatever that helper treats as equal,
        ' including its handling of order and duplicates, decides the answer.
        Return Not Email.AreEqualEmails(Me.Emails, Me.Emails_before)
    End Function
    Private Function IsChangedPhones() As Boolean

        ' Same pattern for phones, negating Phone.AreEqualPhones on the current and before lists.
        Return Not Phone.AreEqualPhones(Me.Phones, Me.Phones_before)
    End Function
    Private Function IsChangedAddresses() As Boolean

        ' Same pattern for addresses through Address.AreEqualAddresss.
        Return Not Address.AreEqualAddresss(Me.Addresses, Me.Addresses_before)
    End Function
    Private Function IsChangedParties() As Boolean

        ' Same pattern for parties; both lists are empty rather than Nothing when the companies
        ' had no Parts, so the helper always receives two lists on factory-built records.
        Return Not Part.AreEqualParties(Me.Parties, Me.Parties_before)
    End Function

End Class

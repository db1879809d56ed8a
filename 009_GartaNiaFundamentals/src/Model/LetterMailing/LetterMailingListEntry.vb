' Represents one recipient row of a letter mailing list: the contact it points at, the chosen
' address, primary email, sender and a ContactReplacement string. Storage calls go through
' provider.LetterMailingListEntry, mirroring LetterMailingList. Contact and ParentCompany are
' fetched lazily on first read and cached in private fields. The three ParentCompany* properties
' chain off ParentCompany and yield Nothing when it is missing. ToXml writes nested contact,
' address and email elements only when those objects are already held, and FromXml restores each
' one only when its element exists.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.AddressBook
Imports GartaNia.Fundamentals.Model.Users
Imports GartaNia.Fundamentals.NetHelper
Imports System.Xml

Namespace Model.LetterMailing
  Partial Public Class LetterMailingListEntry
    Inherits GartaNiaObject

    ''' <summary>
    ''' Public fixed values offered to callers; neither is read by the members of this class.
    ''' </summary>
    Public Const ID_FOR_ALREADY_ADDED_CONTACT As Integer = -2
    ''' <summary>
    ''' Three characters long: '@', a null character (vbNullChar), then '@'.
    ''' </summary>
    Public Const SEPARATOR As String = "@" & vbNullChar & "@"

#Region "Factory Methods"
    Public Shared Function Create(provider As Provider) As LetterMailingListEntry
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If

      Return New LetterMailingListEntry(provider)
    End Function
#End Region

#Region "Constructor"
    Friend Sub New(provider As Provider)
      MyBase.New(provider)
    End Sub
#End Region

#Region "Properties"
    Public Property LetterMailingListEntryId As Integer
    Public Property LetterMailingListId As Integer

    Public Property ContactId As Integer
    Private _Contact As Contact
    ''' <summary>
    ''' On first read with nothing cached, loads through Provider.Contact.LoadById; if that load
    ''' returns Nothing, every later read tries again. Setting Contact does not change ContactId, so
    ''' the two can disagree.
    ''' </summary>
    Public Property Contact As Contact
      Get
        If _Contact Is Nothing Then
          _Contact = Provider.Contact.LoadById(ContactId, False, False, False)
        End If
        Return _Contact
      End Get
      Set(value As Contact)
        _Contact = value
      End Set
    End Property

    Public Const ContactReplacementMaxLength As Integer = 200
    Public Property ContactReplacement As String = ""

    Public Property AddressPriority As AddressPriority = AddressPriority.Unknown

    Public Property Sender As Integer
    Public Property Sender_DisplayName As String

    Public Property AddressType As Enums.AddressType = Enums.AddressType.Unknown

    Public Property Address As Address
    Public Property PrimaryEmail As EmailAddress

    ''' <summary>
    ''' Reading this may trigger the lazy Contact load. A company answers from
    ''' Company.HasPrimaryPerson, any other contact type counts as having one, and a missing contact
    ''' gives False.
    ''' </summary>
    Public ReadOnly Property HasPrimaryPerson As Boolean
      Get
        If Contact IsNot Nothing Then
          If Contact.TableId = Enums.TableId.Company Then
            Return CType(Contact, Company).HasPrimaryPerson
          Else
            Return True
          End If
        Else
          Return False
        End If
      End Get
    End Property

    Private _ParentCompany As Contact
    ''' <summary>
    ''' Derived only for Person contacts, from PrimaryCompany, and then cached. An explicitly set
    ''' value is kept and never replaced by the derived one. While PrimaryCompany is Nothing, the
    ''' lookup repeats on each read.
    ''' </summary>
    Public Property ParentCompany As Contact
      Get
        If _ParentCompany Is Nothing AndAlso Contact IsNot Nothing AndAlso TypeOf Contact Is Person Then
          _ParentCompany = CType(Contact, Person).PrimaryCompany
        End If
        Return _ParentCompany
      End Get
      Set(value As Contact)
        _ParentCompany = value
      End Set
    End Property

    ''' <summary>
    ''' Goes through ParentCompany, so reading it may load the contact and its company; it returns
    ''' Nothing when no parent company exists. The phone and email properties below behave the same
    ''' way.
    ''' </summary>
    Public ReadOnly Property ParentCompanyAddress As Address
      Get
        If ParentCompany IsNot Nothing Then
          Return ParentCompany.PrimaryAddress
        Else
          Return Nothing
        End If
      End Get
    End Property

    Public ReadOnly Property ParentCompanyPhone As Phone
      Get
        If ParentCompany IsNot Nothing Then
          Return ParentCompany.PrimaryPhoneNumber
        Else
          Return Nothing
        End If
      End Get
    End Property

    Public ReadOnly Property ParentCompanyEmailAddress As EmailAddress
      Get
        If ParentCompany IsNot Nothing Then
          Return ParentCompany.PrimaryEmailAddress
        Else
          Return Nothing
        End If
      End Get
    End Property
#End Region

#Region "DAC Methods"
    Public Shared Function LoadByLetterMailingListId(provider As Provider, letterMailingListId As Integer) As GartaNiaObjectList(Of LetterMailingListEntry)
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If

      Return provider.LetterMailingListEntry.LoadByLetterMailingListId(letterMailingListId)
    End Function


    Public Shared Function LoadById(provider As Provider, id As Integer) As LetterMailingListEntry
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If

      Return provider.LetterMailingListEntry.LoadById(id)
    End Function


    Public Shared Function Save(provider As Provider, letterMailingListEntry As LetterMailingListEntry) As Integer
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If

      Return provider.LetterMailingListEntry.Save(letterMailingListEntry)
    End Function

    ''' <summary>
    ''' Writes the returned id back into LetterMailingListEntryId; the shared Save does not.
    ''' </summary>
    Public Function Save() As Integer
      LetterMailingListEntryId = Provider.LetterMailingListEntry.Save(Me)
      Return LetterMailingListEntryId
    End Function


    Public Shared Sub Delete(provider As Provider, letterMailingListEntryId As Integer)
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If

      provider.LetterMailingListEntry.Delete(letterMailingListEntryId)
    End Sub

    Public Sub Delete()
      Provider.LetterMailingListEntry.Delete(LetterMailingListEntryId)
    End Sub
#End Region

#Region "Indentity Methods"
    Public Shared Function CreateEntriesForContactList(provider As Provider, letterMailingListId As Integer, contactListId As Integer, addPrimaryPersonOnly As Boolean, addAllPersons As Boolean, includeCompaniesWithoutPersons As Boolean, addressPriority As AddressPriority, contactReplacement As String, sender As Integer) As GartaNiaDictionary(Of Integer, String)
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If

      Return provider.LetterMailingListEntry.CreateEntriesForContactList(letterMailingListId, contactListId, addPrimaryPersonOnly, addAllPersons, includeCompaniesWithoutPersons, addressPriority, contactReplacement, sender)
    End Function
#End Region

#Region "WSHelper"
    Public Overrides Function ToXml(parentElement As XmlElement) As XmlElement
      Dim currentElement As XmlElement = MyBase.ToXml(parentElement)

      SetAttribute(currentElement, "letterMailingListId", LetterMailingListId)
      SetAttribute(currentElement, "letterMailingListEntryId", LetterMailingListEntryId)
      SetAttribute(currentElement, "contactId", ContactId)
      ' Reads the backing field rather than the Contact property, so serializing never triggers a
      ' load; an unloaded contact is represented only by contactId.
      If _Contact IsNot Nothing Then
        _Contact.ToXml(currentElement, "contact")
      End If
      SetAttribute(currentElement, "contactReplacement", ContactReplacement)
      ' Written as enum values; FromXml reads them back as integers and casts them to the enum
      ' types.
      SetAttribute(currentElement, "addressPriority", AddressPriority)
      SetAttribute(currentElement, "sender", Sender)
      SetAttribute(currentElement, "sender_DisplayName", Sender_DisplayName)
      SetAttribute(currentElement, "addressType", AddressType)

      ' _Address and _PrimaryEmail are the backing fields VB creates for the Address and
      ' PrimaryEmail auto-properties.
      If _Address IsNot Nothing Then
        _Address.ToXml(currentElement, "address")
      End If
      If _PrimaryEmail IsNot Nothing Then
        _PrimaryEmail.ToXml(currentElement, "primaryEmail")
      End If

      Return currentElement
    End Function

    ''' <summary>
    ''' Deserialize an XML representation of a LetterMailingListEntry object
    ''' </summary>
    Public Shared Function FromXml(provider As Provider, currentElement As XmlElement) As LetterMailingListEntry
      If currentElement.Name <> GetType(LetterMailingListEntry).Name Then
        Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(LetterMailingListEntry).Name, currentElement.Name))
      End If

      Dim letterMailingListEntry As New LetterMailingListEntry(provider)
      With letterMailingListEntry
        .LetterMailingListId = GetInteger(currentElement, "letterMailingListId")
        .LetterMailingListEntryId = GetInteger(currentElement, "letterMailingListEntryId")
        .ContactId = GetInteger(currentElement, "contactId")
        ' The XmlElement indexer returns the first child element with this name, or Nothing.
        ' Without that element, Contact stays unset and is loaded by ContactId on first read.
        If currentElement("contact") IsNot Nothing Then
          .Contact = Contact.FromXml(provider, currentElement, "contact")
        End If
        ' Unlike LetterMailingList.FromXml, these scalar attributes are read without checking that
        ' they exist.
        .ContactReplacement = GetString(currentElement, "contactReplacement")
        .AddressPriority = CType(GetInteger(currentElement, "addressPriority"), AddressPriority)
        .Sender = GetInteger(currentElement, "sender")
        .Sender_DisplayName = GetString(currentElement, "sender_DisplayName")
        .AddressType = CType(GetInteger(currentElement, "addressType"), Enums.AddressType)
        If currentElement("address") IsNot Nothing Then
          .Address = Address.FromXml(provider, currentElement, "address")
        End If
        If currentElement("primaryEmail") IsNot Nothing Then
          .PrimaryEmail = EmailAddress.FromXml(provider, currentElement, "primaryEmail")
        End If
      End With

      Return letterMailingListEntry
    End Function
#End Region

#Region "IEditableObject"
    Public Overrides Sub Reload()
    End Sub
#End Region


  End Class
End Namespace

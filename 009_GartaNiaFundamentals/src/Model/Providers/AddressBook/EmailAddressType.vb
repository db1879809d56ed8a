' Declares the abstract provider for email address types. It mirrors the address and phone type
' providers with lookups by id, table and Outlook kind, single and list saves, deletion, and name,
' Outlook-type and in-use checks. The class fixes the node type and parses regular and
' user-friendly XML through the model type.
Imports System.Xml
Imports GartaNia.Fundamentals.Enums

Namespace Model.Providers.AddressBook
Public MustInherit Class EmailAddressType
    Inherits ProviderBase(Of Model.AddressBook.EmailAddressType)

    Public MustOverride Function LoadById(EmailAddressTypeId As Integer) As GartaNia.Fundamentals.Model.AddressBook.EmailAddressType
    ''' <summary>
    ''' translateLabels goes unchanged to the implementation.
    ''' </summary>
    Public MustOverride Function LoadAll(translateLabels As Boolean) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.AddressBook.EmailAddressType)
    Public MustOverride Function LoadByTableId(ByVal tableId As TableId) As GartaNiaObjectList(Of Model.AddressBook.EmailAddressType)
    Public MustOverride Sub Delete(emailAddressTypeId As Integer)
    Public MustOverride Function Save(emailAddressType As GartaNia.Fundamentals.Model.AddressBook.EmailAddressType) As Integer
    ''' <summary>
    ''' SaveList returns nothing, while Save returns an Integer for a single type.
    ''' </summary>
    Public MustOverride Sub SaveList(emailAddressTypeList As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.AddressBook.EmailAddressType))
    Public MustOverride Function CheckName(id As Integer, name As String) As Boolean
    ''' <summary>
    ''' The Outlook kind here is the email-specific enum nested in the model type, checked together
    ''' with an integer bit mask and the record id.
    ''' </summary>
    Public MustOverride Function CheckOutlookType(id As Integer, type As Model.AddressBook.EmailAddressType.OutlookEmailAddressType, onShowBitMask As Integer) As Boolean
    Public MustOverride Function InUse(emailAddressTypeId As Integer) As Boolean

    ''' <summary>
    ''' Finds a type from an Outlook email kind within one table.
    ''' </summary>
    Public MustOverride Function LoadEmailAddressTypeByOutlookAlias(outlookEmailAddressType As GartaNia.Fundamentals.Model.AddressBook.EmailAddressType.OutlookEmailAddressType, tableId As GartaNia.Fundamentals.Enums.TableId) As GartaNia.Fundamentals.Model.AddressBook.EmailAddressType

    Public Sub New(ByVal provider As Provider)
        MyBase.New(provider)
    End Sub

    ''' <summary>
    ''' Always EmailTypeData for this provider.
    ''' </summary>
    Public Overrides ReadOnly Property NodeType As NodeType
        Get
            Return NodeType.EmailTypeData
        End Get
    End Property
    Public Overrides Overloads Function FromXml(currentElement As XmlElement) As GartaNia.Fundamentals.Model.AddressBook.EmailAddressType
        Return Model.AddressBook.EmailAddressType.FromXml(Provider, currentElement)
    End Function
    ''' <summary>
    ''' Forwards the version string with the element to the model's user-friendly parser.
    ''' </summary>
    Public Overrides Overloads Function FromUserFriendlyXml(currentElement As XmlElement, version As String) As GartaNia.Fundamentals.Model.AddressBook.EmailAddressType
        Return Model.AddressBook.EmailAddressType.FromUserFriendlyXml(Provider, currentElement, version)
    End Function
End Class

End Namespace

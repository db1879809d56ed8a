' Declares the abstract provider for phone types, with the same shape as the address and email
' type providers. Subclasses implement lookups by id, table and Outlook kind, single and list
' saves, deletion, and name, Outlook-type and in-use checks. The class reports a fixed node type
' and parses both XML forms through the model type.
Imports System.Xml
Imports GartaNia.Fundamentals.Enums

Namespace Model.Providers.AddressBook
Public MustInherit Class PhoneType
    Inherits ProviderBase(Of Model.AddressBook.PhoneType)

    Public MustOverride Function LoadById(PhoneTypeId As Integer) As GartaNia.Fundamentals.Model.AddressBook.PhoneType
    Public MustOverride Function LoadAll(translateLabels As Boolean) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.AddressBook.PhoneType)
    Public MustOverride Function LoadByTableId(ByVal tableId As TableId) As GartaNiaObjectList(Of Model.AddressBook.PhoneType)
    Public MustOverride Sub Delete(phoneTypeId As Integer)
    Public MustOverride Function Save(phoneType As GartaNia.Fundamentals.Model.AddressBook.PhoneType) As Integer
    Public MustOverride Sub SaveList(phoneTypeList As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.AddressBook.PhoneType))
    Public MustOverride Function InUse(phoneTypeId As Integer) As Boolean
    ''' <summary>
    ''' Takes the phone type id first and the name second, the same order as the other CheckName
    ''' methods.
    ''' </summary>
    Public MustOverride Function CheckName(phoneTypeId As Integer, Name As String) As Boolean
    ''' <summary>
    ''' Uses the phone-specific Outlook enum with an integer bit mask.
    ''' </summary>
    Public MustOverride Function CheckOutlookType(id As Integer, type As Model.AddressBook.PhoneType.OutlookPhoneType, onShowBitMask As Integer) As Boolean
    Public MustOverride Function LoadPhoneTypeByOutlookAlias(outlookPhoneType As Model.AddressBook.PhoneType.OutlookPhoneType, tableId As GartaNia.Fundamentals.Enums.TableId) As GartaNia.Fundamentals.Model.AddressBook.PhoneType

    Public Sub New(ByVal provider As Provider)
        MyBase.New(provider)
    End Sub
    ''' <summary>
    ''' Always PhoneTypeData for this provider.
    ''' </summary>
    Public Overrides ReadOnly Property NodeType As NodeType
        Get
            Return NodeType.PhoneTypeData
        End Get
    End Property
    Public Overrides Overloads Function FromXml(currentElement As XmlElement) As GartaNia.Fundamentals.Model.AddressBook.PhoneType
        Return Model.AddressBook.PhoneType.FromXml(Provider, currentElement)
    End Function
    ''' <summary>
    ''' The version is passed with the element to the model's user-friendly parser.
    ''' </summary>
    Public Overrides Overloads Function FromUserFriendlyXml(currentElement As XmlElement, version As String) As GartaNia.Fundamentals.Model.AddressBook.PhoneType
        Return Model.AddressBook.PhoneType.FromUserFriendlyXml(Provider, currentElement, version)
    End Function

End Class

End Namespace

' Declares the abstract provider for address types. Subclasses supply lookups by id, by table and
' by Outlook address kind, single and list saves, deletion, and name, Outlook-type and in-use
' checks. The class itself fixes the node type reported for this data. It turns both regular and
' user-friendly XML into model objects by delegating to the model type.
Imports System.Xml
Imports GartaNia.Fundamentals.Enums

Namespace Model.Providers.AddressBook
Public MustInherit Class AddressType
    Inherits ProviderBase(Of Model.AddressBook.AddressType)

    Public MustOverride Function LoadById(addressTypeId As Integer) As GartaNia.Fundamentals.Model.AddressBook.AddressType
    ''' <summary>
    ''' The translateLabels flag is handed unchanged to the implementation, which alone decides how
    ''' labels are returned.
    ''' </summary>
    Public MustOverride Function LoadAll(translateLabels As Boolean) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.AddressBook.AddressType)
    Public MustOverride Function LoadByTableId(ByVal tableId As TableId) As GartaNiaObjectList(Of Model.AddressBook.AddressType)
    Public MustOverride Sub Delete(addressTypeId As Integer)
    Public MustOverride Function Save(addressType As GartaNia.Fundamentals.Model.AddressBook.AddressType) As Integer
    Public MustOverride Function CheckName(Id As Integer, name As String) As Boolean
    ''' <summary>
    ''' Besides the id and Outlook kind, an integer bit mask is passed, so the check can depend on
    ''' more than the type alone.
    ''' </summary>
    Public MustOverride Function CheckOutlookType(id As Integer, type As Model.AddressBook.AddressType.OutlookAddressType, onShowBitMask As Integer) As Boolean
    Public MustOverride Function InUse(addressTypeId As Integer) As Boolean

    ''' <summary>
    ''' Looks up an address type from an Outlook address kind scoped to one table, the reverse
    ''' direction of CheckOutlookType.
    ''' </summary>
    Public MustOverride Function LoadAddressTypeByOutlookAlias(outlookAddressType As GartaNia.Fundamentals.Model.AddressBook.AddressType.OutlookAddressType, tableId As GartaNia.Fundamentals.Enums.TableId) As GartaNia.Fundamentals.Model.AddressBook.AddressType
    Public MustOverride Sub SaveList(addressTypeList As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.AddressBook.AddressType))

    Public Sub New(ByVal provider As Provider)
        MyBase.New(provider)
    End Sub
    ''' <summary>
    ''' This is a fixed value for every instance, so code reading NodeType through the base type
    ''' always gets AddressTypeData for this provider.
    ''' </summary>
    Public Overrides ReadOnly Property NodeType As NodeType
        Get
            Return NodeType.AddressTypeData
        End Get
    End Property

    Public Overrides Overloads Function FromXml(currentElement As XmlElement) As GartaNia.Fundamentals.Model.AddressBook.AddressType
        Return Model.AddressBook.AddressType.FromXml(Provider, currentElement)
    End Function

    ''' <summary>
    ''' The version string travels with the element into the model's parser, which decides how to
    ''' read it.
    ''' </summary>
    Public Overrides Overloads Function FromUserFriendlyXml(currentElement As XmlElement, version As String) As GartaNia.Fundamentals.Model.AddressBook.AddressType
        Return Model.AddressBook.AddressType.FromUserFriendlyXml(Provider, currentElement, version)
    End Function
End Class


End Namespace

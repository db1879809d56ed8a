' Declares the abstract provider for contact types. Subclasses supply loading all types, allowed
' types, types in use, types by id or id string, and types referenced by a contact, plus save,
' delete, name and in-use checks. The class itself reports a fixed node type and parses both XML
' forms through the model type.
Imports System.Xml
Imports GartaNia.Fundamentals.Enums

Namespace Model.Providers.AddressBook
Public MustInherit Class ContactType
    Inherits ProviderBase(Of Model.AddressBook.ContactType)

    Public MustOverride Function LoadAll() As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.AddressBook.ContactType)
    ''' <summary>
    ''' LoadAll, LoadAllAllowed and LoadAllInUse return the same list type and differ only in which
    ''' types the implementation includes.
    ''' </summary>
    Public MustOverride Function LoadAllAllowed() As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.AddressBook.ContactType)
    Public MustOverride Function LoadAllInUse() As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.AddressBook.ContactType)
    Public MustOverride Function LoadById(contactTypeId As Integer) As GartaNia.Fundamentals.Model.AddressBook.ContactType
    ''' <summary>
    ''' Takes several ids as one string and returns a list, unlike LoadById, which returns one type.
    ''' </summary>
    Public MustOverride Function LoadByIdString(contactTypeString As String) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.AddressBook.ContactType)
    Public MustOverride Function Save(contactType As GartaNia.Fundamentals.Model.AddressBook.ContactType) As Integer
    Public MustOverride Function CheckName(contactTypeId As Integer, description As String) As Boolean
    Public MustOverride Function InUse(contactTypeId As Integer) As Boolean
    Public MustOverride Sub Delete(contactTypeId As Integer)
    ''' <summary>
    ''' checkPermissions is required here, so callers must state whether permissions apply.
    ''' </summary>
    Public MustOverride Function LoadAllReferenced(contactId As Integer, checkPermissions As Boolean) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.AddressBook.ContactType)

    Public Sub New(ByVal provider As Provider)
        MyBase.New(provider)
    End Sub
    ''' <summary>
    ''' Always ContactTypeData for this provider.
    ''' </summary>
    Public Overrides ReadOnly Property NodeType As NodeType
        Get
            Return NodeType.ContactTypeData
        End Get
    End Property
    Public Overrides Overloads Function FromXml(currentElement As XmlElement) As GartaNia.Fundamentals.Model.AddressBook.ContactType
        Return Model.AddressBook.ContactType.FromXml(Provider, currentElement)
    End Function

    ''' <summary>
    ''' The version is forwarded with the element to the model's user-friendly parser.
    ''' </summary>
    Public Overrides Overloads Function FromUserFriendlyXml(currentElement As XmlElement, version As String) As GartaNia.Fundamentals.Model.AddressBook.ContactType
        Return Model.AddressBook.ContactType.FromUserFriendlyXml(Provider, currentElement, version)
    End Function

End Class

End Namespace

' Declares the abstract provider for letter mailing lists: saving, deleting, loading by user or
' id, usage and sharing checks, bulk property updates on contacts, loading members by kind, and
' copying contacts between lists. It also fixes its NodeType and parses XML through the model's
' FromXml.
Imports GartaNia.Fundamentals.Enums

Namespace Model.Providers.LetterMailing
Public MustInherit Class LetterMailingList
    Inherits ProviderBase(Of GartaNia.Fundamentals.Model.LetterMailing.LetterMailingList)

    Public MustOverride Function Save(ByVal letterMailingList As GartaNia.Fundamentals.Model.LetterMailing.LetterMailingList) As Integer
    Public MustOverride Sub Delete(ByVal letterMailingList As Integer)
    Public MustOverride Function LoadByUserId(ByVal userId As Integer) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.LetterMailing.LetterMailingList)
    Public MustOverride Function LoadById(ByVal id As Integer) As GartaNia.Fundamentals.Model.LetterMailing.LetterMailingList
    ''' <summary>
    ''' Returns the UseStatus enum rather than a Boolean, so callers may see more than two outcomes.
    ''' </summary>
    Public MustOverride Function InUse(ByVal id As Integer) As UseStatus
    Public MustOverride Function CheckName(ByVal id As Integer, ByVal name As String) As Boolean
    ''' <summary>
    ''' Updates contact properties across a whole list in one call; changedParts maps Integer keys
    ''' to lists of Part, and setPropertiesType selects which kind of items is affected.
    ''' </summary>
    Public MustOverride Sub SetPropertiesForContacts(ByVal letterMailingListId As Integer, ByVal customdata As String, ByVal setPropertiesType As Model.LetterMailing.LetterMailingList.ItemsType, ByVal changedParts As GartaNiaDictionary(Of Integer, GartaNiaObjectList(Of Model.Part.Part)))
    Public MustOverride Function LoadAllPersons(ByVal letterMailingListId As Integer) As GartaNia.Fundamentals.Model.GartaNiaObjectList(Of Model.AddressBook.Person)
    Public MustOverride Function LoadAllCompanies(ByVal letterMailingListId As Integer) As GartaNia.Fundamentals.Model.GartaNiaObjectList(Of Model.AddressBook.Company)
    ''' <summary>
    ''' Optional defaults in VB are compiled into each call site, so callers that omit
    ''' loadCompanyName pass False, and changing that default needs those callers rebuilt.
    ''' </summary>
    Public MustOverride Function LoadAllContacts(ByVal letterMailingListId As Integer, Optional ByVal loadCompanyName As Boolean = False) As GartaNiaObjectList(Of Model.AddressBook.Contact)
    Public MustOverride Function IsSharedByAnyUser(ByVal id As Integer) As Boolean
    ''' <summary>
    ''' Direction matters: contacts go from sourceId to targetId.
    ''' </summary>
    Public MustOverride Sub CopyContacts(ByVal sourceId As Integer, ByVal targetId As Integer)

    Public Sub New(ByVal provider As Provider)
        MyBase.New(provider)
    End Sub

    ''' <summary>
    ''' Overrides the base NodeType with a constant, so every instance of a subclass reports
    ''' LetterMailingList.
    ''' </summary>
    Public Overrides ReadOnly Property NodeType() As NodeType
        Get
            Return NodeType.LetterMailingList
        End Get
    End Property

    ''' <summary>
    ''' Parsing is left to the model's shared FromXml, which receives this provider's Provider
    ''' reference together with the element.
    ''' </summary>
    Public Overrides Function FromXml(ByVal currentElement As System.Xml.XmlElement) As Model.LetterMailing.LetterMailingList
        Return Model.LetterMailing.LetterMailingList.FromXml(Provider, currentElement)
    End Function

End Class
End Namespace

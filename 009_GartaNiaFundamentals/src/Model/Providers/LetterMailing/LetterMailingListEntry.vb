' Declares the abstract provider for letter mailing list entries: saving, deleting, loading by
' list or by id, and bulk creation of entries from a contact list. It also reports a fixed
' NodeType and hands XML parsing to the model.
Imports GartaNia.Fundamentals.Enums

Namespace Model.Providers.LetterMailing
Public MustInherit Class LetterMailingListEntry
    Inherits ProviderBase(Of GartaNia.Fundamentals.Model.LetterMailing.LetterMailingListEntry)

    Public MustOverride Function Save(ByVal letterMailingListEntry As GartaNia.Fundamentals.Model.LetterMailing.LetterMailingListEntry) As Integer
    Public MustOverride Sub Delete(ByVal letterMailingListEntryId As Integer)
    Public MustOverride Function LoadByLetterMailingListId(ByVal letterMailingListId As Integer) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.LetterMailing.LetterMailingListEntry)
    Public MustOverride Function LoadById(ByVal id As Integer) As GartaNia.Fundamentals.Model.LetterMailing.LetterMailingListEntry

    ''' <summary>
    ''' Builds the entries for one mailing list from one contact list in a single call.
    ''' addPrimaryPersonOnly and addAllPersons are separate flags, so the implementation decides
    ''' what happens when both are True or both are False. addressPriority and contactReplacement
    ''' steer which address and text are used, and sender is an Integer. The result maps Integer
    ''' keys to Strings.
    ''' </summary>
    Public MustOverride Function CreateEntriesForContactList(ByVal letterMailingListId As Integer,
                                                             ByVal contactListId As Integer,
                                                             ByVal addPrimaryPersonOnly As Boolean,
                                                             ByVal addAllPersons As Boolean,
                                                             ByVal includeCompaniesWithoutPersons As Boolean,
                                                             ByVal addressPriority As Enums.AddressPriority,
                                                             ByVal contactReplacement As String,
                                                             ByVal sender As Integer) As GartaNiaDictionary(Of Integer, String)

    Public Sub New(ByVal provider As Provider)
        MyBase.New(provider)
    End Sub

    ''' <summary>
    ''' A constant override, so every subclass reports LetterMailingListEntry as its node type.
    ''' </summary>
    Public Overrides ReadOnly Property NodeType() As NodeType
        Get
            Return NodeType.LetterMailingListEntry
        End Get
    End Property

    ''' <summary>
    ''' Parsing lives in the model's shared FromXml; this override only adds the Provider reference.
    ''' </summary>
    Public Overrides Function FromXml(ByVal currentElement As System.Xml.XmlElement) As Model.LetterMailing.LetterMailingListEntry
        Return Model.LetterMailing.LetterMailingListEntry.FromXml(Provider, currentElement)
    End Function
End Class
End Namespace

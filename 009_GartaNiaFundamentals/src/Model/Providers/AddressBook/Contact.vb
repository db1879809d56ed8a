' Declares the abstract provider for address-book contacts, the widest provider in this area.
' Subclasses implement lookups by id, name, account, CPR, CVR, email and synchronize source, as
' well as searching and filtered listing for explorer views. They also handle saving, deleting,
' merging, moving, enabling and disabling, shortcuts, company–person links and distribution
' archive lookups. Several methods return extra results through ByRef arguments, so callers who
' need them must pass variables. The class itself implements only construction and three XML
' conversions that delegate to the model type.
Imports System.Xml
Imports GartaNia.Fundamentals.Enums

Namespace Model.Providers.AddressBook
Public MustInherit Class Contact
    Inherits ProviderBase(Of Model.AddressBook.Contact)

    ''' <summary>
    ''' All three optional flags default to False, so LoadById(id) alone requests neither all data,
    ''' nor logging, nor conversations.
    ''' </summary>
    Public MustOverride Overloads Function LoadById(contactId As Integer, Optional loadAllData As Boolean = False, Optional logAction As Boolean = False, Optional loadConversations As Boolean = False) As GartaNia.Fundamentals.Model.AddressBook.Contact
    ''' <summary>
    ''' Ids arrive as one string rather than a list. Its layout is whatever the implementation
    ''' parses, and the two flags default to False as in LoadById.
    ''' </summary>
    Public MustOverride Overloads Function LoadByIds(contactIdsString As String, Optional loadAllData As Boolean = False, Optional logAction As Boolean = False) As GartaNiaObjectList(Of Model.AddressBook.Contact)
    Public MustOverride Function LoadByName(name As String) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.AddressBook.Contact)
    Public MustOverride Function LoadByAccount(account As String) As GartaNia.Fundamentals.Model.AddressBook.Contact
    Public MustOverride Function LoadByContactTypeIdLastEdited(tableId As TableId, contactTypeId As Integer, editedAfter As DateTime) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.AddressBook.Contact)
    ''' <summary>
    ''' The result is a dictionary rather than a list, pairing each contact with a ContactPosition
    ''' value.
    ''' </summary>
    Public MustOverride Function LoadCompaniesByPersonId(personId As Integer) As GartaNiaDictionary(Of GartaNia.Fundamentals.Model.AddressBook.Contact, Model.AddressBook.ContactPosition)
    ''' <summary>
    ''' Uses the same contact-to-position dictionary shape as LoadCompaniesByPersonId, seen from the
    ''' company side. Both optional flags default to False.
    ''' </summary>
    Public MustOverride Function LoadRelatedPersonsByCompanyId(companyId As Integer, Optional loadAllData As Boolean = False, Optional loadCompanyName As Boolean = False) As GartaNiaDictionary(Of GartaNia.Fundamentals.Model.AddressBook.Contact, Model.AddressBook.ContactPosition)
    Public MustOverride Function LoadPersonsByCompanyId(companyId As Integer) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.AddressBook.Contact)
    ''' <summary>
    ''' The company ids arrive as a single string, in contrast to the integer id taken by
    ''' LoadPersonsByCompanyId.
    ''' </summary>
    Public MustOverride Function LoadPersonsByCompanyIdList(companyIdList As String) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.AddressBook.Contact)
    Public MustOverride Function LoadByContactTypeId(ByVal tableId As TableId, contactTypeId As String) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.AddressBook.Contact)
    ''' <summary>
    ''' None of these seven parameters is optional, so every caller must decide on shortcuts, the
    ''' child-person sign, permissions, company names and disabled contacts.
    ''' </summary>
    Public MustOverride Function LoadStandaloneContactsByContactTypeId(ByVal tableId As TableId, contactTypeId As String, loadShortcuts As Boolean, loadChildPersonsSign As Boolean, checkPermissions As Boolean, loadCompanyName As Boolean, ByVal loadDisabledContacts As Boolean) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.AddressBook.Contact)
    Public MustOverride Function LoadChildContactsByParentIds(parentContactIds As String) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.AddressBook.Contact)
    Public MustOverride Function LoadPartsByContactTypeId(ByVal tableId As TableId, contactTypeId As String) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Part.Part)
    ''' <summary>
    ''' Takes the same inputs as LoadPartsByContactTypeId but returns only a count.
    ''' </summary>
    Public MustOverride Function LoadPartsCountByContactTypeId(ByVal tableId As TableId, contactTypeId As String) As Integer

    ''' <summary>
    ''' firstLetter and feedBackMessages are ByRef outputs the implementation can fill, and the
    ''' optional ByRef logEntryId and logEntryDataId default to 0. Omitted arguments give
    ''' saveAllProperties True, userId Integer.MinValue and callerSource CallerSource.General.
    ''' </summary>
    Public MustOverride Overloads Function Save(contact As Model.AddressBook.Contact, discardAnotherUserChanges As Boolean, ByRef firstLetter As String, ByRef feedBackMessages As String, Optional saveAllProperties As Boolean = True, Optional ByRef logEntryId As Integer = 0, Optional ByRef logEntryDataId As Integer = 0, Optional userId As Integer = Integer.MinValue, Optional ByVal callerSource As CallerSource = CallerSource.General) As Integer
    ''' <summary>
    ''' A shortcut is identified by two table-and-record pairs, from and to. RemoveShortcut takes
    ''' the same four values.
    ''' </summary>
    Public MustOverride Sub CreateShortcut(fromTableId As Integer, fromRecordId As Integer, toTableId As Integer, toRecordId As Integer)
    Public MustOverride Sub RemoveShortcut(fromTableId As Integer, fromRecordId As Integer, toTableId As Integer, toRecordId As Integer)
    Public MustOverride Sub Delete(contactId As Integer)
    ''' <summary>
    ''' Unlike the other CheckName methods, this one also takes a table id, so the check is made per
    ''' contact kind.
    ''' </summary>
    Public MustOverride Function CheckName(id As Integer, name As String, type As Enums.TableId) As Boolean
    Public MustOverride Function CheckAccount(id As Integer, account As String) As Boolean
    Public MustOverride Function CheckCVR(id As Integer, cvr As String) As Boolean
    Public MustOverride Function InUse(contactId As Integer) As Boolean

    ''' <summary>
    ''' Returns one batch of contacts and reports four counts through ByRef arguments: total and
    ''' visible, each for the whole list and for the current letter. The date and time formats,
    ''' summer and winter hour offsets, and culture name go to the implementation along with the
    ''' explorer view id.
    ''' </summary>
    Public MustOverride Overloads Function Search(searchFor As String, recordIdString As String, searchPreferences As Model.Preferences.AddressBookSearchUserPreferences, searchFilter As Model.SearchFilter.SearchFilter, ByVal tableId As TableId, contactTypeId As String, letter As String, additionalContactId As Integer, ByRef totalContactsInList As Integer, ByRef totalContactsInLetter As Integer, ByRef visibleContactsInList As Integer, ByRef visibleContactsInLetter As Integer, searchSource As Model.AddressBook.Contact.SearchSource, getNextCount As Integer, loadEmailAddresses As Boolean, parentContactId As Integer, loadRelatedContacts As Boolean, bothWays As Boolean, checkPermissions As Boolean, canViewDisabledContacts As Boolean, explorerViewType As Enums.AB_ExplorerViewType, cvrString As String, cprString As String, searchUsingCPRService As Boolean, onlyWithGeometry As Boolean, explorerViewId As Integer, dateFormat As String, timeFormat As String, localOffsetHoursSummer As Integer, localOffsetHoursWinter As Integer, cultureName As String, loadParts As Boolean, searchStrongTableIdFilter As Model.AddressBook.Contact.SearchStrongTableIdFilter, maxCountInResult As Integer, loadPhones As Boolean, skipFuzzinessSearch As Boolean) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.AddressBook.Contact)
    Public MustOverride Function SearchCompanyWithPersons(searchFor As String, contactTypeId As Integer, letter As String, getNextCount As Integer) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.AddressBook.Contact)
    Public MustOverride Function LoadPartsByParent(fileId As Integer, tableId As TableId, loadEmailAddresses As Boolean) As GartaNiaObjectList(Of Model.Part.Part)

    ''' <summary>
    ''' Has the same four ByRef counters and the same view, formatting and size arguments as Search,
    ''' but takes no search text, preferences, filter or permission flag.
    ''' </summary>
    Public MustOverride Function LoadFiltered(ByVal tableId As TableId, contactTypeId As Integer, letter As String, additionalContactId As Integer, ByRef totalContactsInList As Integer, ByRef totalContactsInLetter As Integer, ByRef visibleContactsInList As Integer, ByRef visibleContactsInLetter As Integer, getNextCount As Integer, loadEmailAddresses As Boolean, bothWays As Boolean, canViewDisabledContacts As Boolean, explorerViewType As Enums.AB_ExplorerViewType, explorerViewId As Integer, dateFormat As String, timeFormat As String, localOffsetHoursSummer As Integer, localOffsetHoursWinter As Integer, cultureName As String, searchStrongTableIdFilter As Model.AddressBook.Contact.SearchStrongTableIdFilter, maxCountInResult As Integer) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.AddressBook.Contact)
    ''' <summary>
    ''' Takes the same view and formatting arguments as LoadFiltered, but for the children of one
    ''' contact.
    ''' </summary>
    Public MustOverride Function LoadChildrenForExplorer(contactId As Integer, explorerViewType As Enums.AB_ExplorerViewType, explorerViewId As Integer, loadEmailAddresses As Boolean, dateFormat As String, timeFormat As String, localOffsetHoursSummer As Integer, localOffsetHoursWinter As Integer, cultureName As String) As GartaNia.Fundamentals.Model.GartaNiaObjectList(Of GartaNia.Fundamentals.Model.AddressBook.Contact)
    ''' <summary>
    ''' The moveChildPersons flag lets the caller choose whether child persons follow the contact to
    ''' its new contact type.
    ''' </summary>
    Public MustOverride Sub Move(contactId As Integer, contactTypeId As Integer, moveChildPersons As Boolean)
    ''' <summary>
    ''' The ids are taken as one string, while Delete takes a single integer id.
    ''' </summary>
    Public MustOverride Sub MultipleDelete(idListString As String)
    Public MustOverride Sub EnablePrimaryPerson(companyId As Integer, personId As Integer)
    Public MustOverride Sub DisablePrimaryPerson(companyId As Integer, personId As Integer)
    ''' <summary>
    ''' Returns characters rather than strings, and takes a flag controlling whether disabled
    ''' contacts are taken into account.
    ''' </summary>
    Public MustOverride Function GetFirstLetters(contactListId As Integer, tableId As Enums.TableId, canViewDisabledContacts As Boolean) As Char()
    ''' <summary>
    ''' Enabling and disabling both take an id list string, so one call can change several contacts.
    ''' </summary>
    Public MustOverride Sub EnableContact(contactIdList As String)
    Public MustOverride Sub DisableContact(contactIdList As String)
    Public MustOverride Sub Merge(sourceRecordId As Integer, destinationRecordId As Integer, [override] As Boolean)
    ''' <summary>
    ''' Returns the specific Person type rather than Contact. LoadPrimaryPersonByCompanyId and
    ''' LoadPrimaryCompanyByPersonId form a pair, and the company side can also load addresses.
    ''' </summary>
    Public MustOverride Function LoadPrimaryPersonByCompanyId(companyId As Integer) As GartaNia.Fundamentals.Model.AddressBook.Person
    Public MustOverride Function LoadPrimaryCompanyByPersonId(personId As Integer, loadAddresses As Boolean) As GartaNia.Fundamentals.Model.AddressBook.Company

    Public MustOverride Function CreateLinkToDNO(contactId As Integer, action As TypeDNOShortcutAction) As String

    Public MustOverride Function LoadListIdsByContactId(contactId As Integer, tableId As Integer) As String
    Public MustOverride Function LoadAllReferenced(contactId As Integer) As GartaNia.Fundamentals.Model.GartaNiaObjectList(Of GartaNia.Fundamentals.Model.AddressBook.Contact)

    ''' <summary>
    ''' AttachPerson and AttachCompany share their first four arguments. Only AttachCompany adds
    ''' logging ids: logEntryId is passed by value, while logEntryDataId is ByRef and can come back
    ''' to the caller.
    ''' </summary>
    Public MustOverride Sub AttachPerson(personId As Integer, companyId As Integer, contactPositionId As Integer, isPrimary As Boolean)
    Public MustOverride Sub AttachCompany(personId As Integer, companyId As Integer, contactPositionId As Integer, isPrimary As Boolean, Optional logEntryId As Integer = 0, Optional ByRef logEntryDataId As Integer = 0)
    Public MustOverride Sub DeleteCompanyPersonRelation(personId As Integer, companyId As Integer)
    ''' <summary>
    ''' Takes a whole list of relations for one person, while UpdateRelatedPersons takes the list
    ''' for one company and has no logging ids.
    ''' </summary>
    Public MustOverride Sub UpdateParentCompanies(personId As Integer, companies As GartaNiaObjectList(Of Model.AddressBook.CompanyPersonRelation), Optional logEntryId As Integer = 0, Optional logEntryDataId As Integer = 0)
    Public MustOverride Sub UpdateRelatedPersons(companyId As Integer, persons As GartaNiaObjectList(Of Model.AddressBook.CompanyPersonRelation))

    Public MustOverride Function LoadByCVR(contactListId As Integer, CVR As String, additionalVendorContactId As Integer) As GartaNiaObjectList(Of Model.AddressBook.Contact)
    Public MustOverride Function LoadAllVendors() As GartaNiaObjectList(Of Model.AddressBook.Contact)
    Public MustOverride Function LoadShortcutsByContactTypeId(contactTypeId As Integer) As GartaNiaObjectList(Of Model.AddressBook.Contact)
    ''' <summary>
    ''' checkForPermissions defaults to False, so a call with only the id asks for no permission
    ''' check.
    ''' </summary>
    Public MustOverride Function LoadShortcutsByContactId(contactId As Integer, Optional checkForPermissions As Boolean = False) As GartaNiaObjectList(Of Model.AddressBook.Contact)

    Public MustOverride Sub SaveCpr(contactId As Integer, cpr As String)
    ''' <summary>
    ''' The logViewCpr flag is handed to the implementation with the contact id. CheckPNumber below
    ''' takes its number as Long, not String.
    ''' </summary>
    Public MustOverride Function LoadCpr(contactId As Integer, logViewCpr As Boolean) As String
    Public MustOverride Function CheckCpr(contactId As Integer, cpr As String) As Boolean
    Public MustOverride Function CheckPNumber(contactId As Integer, pNumber As Long) As Boolean
    Public MustOverride Function LoadByCpr(cpr As String) As GartaNia.Fundamentals.Model.AddressBook.Contact
    Public MustOverride Function LoadByCprCvr(cpr As String, cvr As String, contactListId As Integer) As GartaNia.Fundamentals.Model.AddressBook.Contact

    ''' <summary>
    ''' The single-contact form returns a file list. The plural form takes an id string and returns
    ''' a dictionary of file lists keyed by Integer.
    ''' </summary>
    Public MustOverride Function GetDistributionArchiveLocation(contactId As Integer, caseArchiveMappingId As Integer) As GartaNiaObjectList(Of Model.File)
    Public MustOverride Function GetDistributionArchiveLocations(contactIdListString As String, caseArchiveMappingId As Integer) As GartaNiaDictionary(Of Integer, GartaNiaObjectList(Of Model.File))

    Public MustOverride Function LoadRecentUsedContacts() As GartaNiaObjectList(Of Model.AddressBook.Contact)
    Public MustOverride Sub SaveRecentUsedContact(contactId As Integer)

    ''' <summary>
    ''' logViewProperties defaults to True, so logging is requested unless the caller turns it off.
    ''' </summary>
    Public MustOverride Function LoadBySynchronizeSourceAndId(synchronizeSource As Integer, synchronizeId As String, Optional logViewProperties As Boolean = True) As GartaNia.Fundamentals.Model.AddressBook.Contact
    ''' <summary>
    ''' synchronizeSource defaults to -1 when omitted. Results start from startId, which lets
    ''' callers walk through contacts in batches.
    ''' </summary>
    Public MustOverride Function LoadNextBySynchronizeSource(startId As Integer, Optional synchronizeSource As Integer = -1) As GartaNiaObjectList(Of Model.AddressBook.Contact)

    ''' <summary>
    ''' Loads one contact with the same view and formatting arguments used by
    ''' LoadChildrenForExplorer.
    ''' </summary>
    Public MustOverride Function LoadByIdWithColumnView(contactId As Integer, explorerViewId As Integer, dateFormat As String, timeFormat As String, localOffsetHoursSummer As Integer, localOffsetHoursWinter As Integer, cultureName As String) As GartaNia.Fundamentals.Model.AddressBook.Contact
    Public MustOverride Function LoadByEmail(email As String, tableId As Integer) As GartaNiaObjectList(Of Model.AddressBook.Contact)

    Public Sub New(ByVal provider As Provider)
        MyBase.New(provider)
    End Sub

    Public Overloads Overrides Function FromXml(currentElement As XmlElement) As GartaNia.Fundamentals.Model.AddressBook.Contact
        Return Model.AddressBook.Contact.FromXml(Provider, currentElement)
    End Function
    ''' <summary>
    ''' A third parse path next to FromXml and FromUserFriendlyXml. Each one hands the element and
    ''' this provider's Provider to the matching shared method on the model.
    ''' </summary>
    Public Overloads Overrides Function FromXml_Basic(currentElement As XmlElement) As GartaNia.Fundamentals.Model.AddressBook.Contact
        Return Model.AddressBook.Contact.FromXml_Basic(Provider, currentElement)
    End Function
    Public Overloads Overrides Function FromUserFriendlyXml(currentElement As XmlElement, version As String) As GartaNia.Fundamentals.Model.AddressBook.Contact
        Return Model.AddressBook.Contact.FromUserFriendlyXml(Provider, currentElement, version)
    End Function

End Class

End Namespace

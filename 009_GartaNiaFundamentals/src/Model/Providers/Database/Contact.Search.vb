' Loads and searches address book contacts stored in SQL Server. LoadPersonsByCompanyIdList and
' LoadPersonsByCompanyId run a stored procedure through ContactLoadPersonsByCompanyId_DR and map
' each row into a Person with FillProperties. Search cleans the free text, then combines
' GetSearchSystemQuery's field clauses with the search filter's text. It reads matching rows into
' Person or Company objects and can add e-mails, phones, parts and explorer column values. It may
' also fall back to a CPR service lookup. GetContactSearchQueryForSearchService builds the same
' query pair for a search service and returns it through ByRef arguments. Each reader owns its
' connection, so every caller closes the reader in a Finally block.
Imports Microsoft.Data.SqlClient
Imports System.Text
Imports GartaNia.Fundamentals.Model.Clients.Interfaces
Imports GartaNia.Fundamentals.Model.Integration.CPRIntegration
Imports GartaNia.Fundamentals.Model.Integration.ServiceDefinitions
Imports Gartania.StringHelperFunctions.PhoneNumber
Imports CommonEnums.SearchEnumerations
Imports CALLAREL.Communication.CommonClasses.Parameters

Namespace Model.Providers.Database

    Partial Public Class Contact
        Inherits GartaNia.Fundamentals.Model.Providers.AddressBook.Contact
#Region " Variables "

        ''' <summary>
        ''' These are String.Format templates for clauses of the system query. The first three take
        ''' two values written as {0}~~{1}; for example, contact list 7 gives
        ''' "(fielddata_contactlistid contains (7~~7))".
        ''' </summary>
        Private Const FIELDDATA_CONTACTLISTID As String = "(fielddata_contactlistid contains ({0}~~{1}))"
        Private Const FIELDDATA_TABLEID As String = "(fielddata_tableid contains({0}~~{1}))"
        Private Const FIELDDATA_PARENT_ID As String = "(fielddata_parentid contains ({0}~~{1}))"
        ''' <summary>
        ''' The name and address templates take one value, which is placed inside contains (...).
        ''' </summary>
        Private Const FIELDDATA_NAME As String = "(displayname contains ({0}))"
        Private Const FIELDDATA_FIRSTNAME As String = "(firstname contains ({0}))"
        Private Const FIELDDATA_LASTNAME As String = "(lastname contains ({0}))"
        Private Const FIELDDATA_STREET As String = "(street contains ({0}))"
        Private Const FIELDDATA_REGION As String = "(region contains ({0}))"
        Private Const FIELDDATA_ZIPCODE As String = "(zip contains ({0}))"
        Private Const FIELDDATA_CITY As String = "(city contains ({0}))"
        Private Const FIELDDATA_COUNTRY As String = "(country contains ({0}))"

#End Region

#Region " Properties "

#End Region

#Region " LoadPersonsByCompanyId "

        ''' <summary>
        ''' Splits the list on ';' and loads each company's persons in turn, adding them to one list
        ''' in input order. An id that appears twice is loaded twice. Each piece is converted to the
        ''' Integer parameter of LoadPersonsByCompanyId, so every piece must be numeric. For
        ''' example, "12;40" makes two stored-procedure calls, with 12 and 40.
        ''' </summary>
        Public Overrides Function LoadPersonsByCompanyIdList(ByVal companyIdList As String) As GartaNiaObjectList(Of Fundamentals.Model.AddressBook.Contact)
            Dim personObjects As GartaNiaObjectList(Of Fundamentals.Model.AddressBook.Contact) = New GartaNiaObjectList(Of Fundamentals.Model.AddressBook.Contact)
            Dim companyIdListArray() As String = companyIdList.Split(";")

            If companyIdListArray IsNot Nothing Then
                For Each companyId As String In companyIdListArray
                    personObjects.AddRange(LoadPersonsByCompanyId(companyId))
                Next
            End If


            Return personObjects
        End Function

        ''' <summary>
        ''' Turns every row the stored procedure returns for one company into a Person. Closing in
        ''' Finally releases the connection opened by ContactLoadPersonsByCompanyId_DR, even when
        ''' mapping a row throws.
        ''' </summary>
        Public Overrides Function LoadPersonsByCompanyId(ByVal companyId As Integer) As GartaNiaObjectList(Of Fundamentals.Model.AddressBook.Contact)
            Dim contactObjects As GartaNiaObjectList(Of Fundamentals.Model.AddressBook.Contact) = New GartaNiaObjectList(Of Fundamentals.Model.AddressBook.Contact)
            Dim dr As ContactLoadPersonsByCompanyId = Nothing

            Try
                ' The wrapper exposes the reader's columns as typed properties, which
                ' FillProperties copies.
                dr = New ContactLoadPersonsByCompanyId(ContactLoadPersonsByCompanyId_DR(companyId))

                Do While dr.Read()
                    Dim person As New Fundamentals.Model.AddressBook.Person(DatabaseProvider)
                    FillProperties(person, dr)
                    ' ParentId comes from the argument, not from the row, so each person is linked
                    ' to the company that was asked for.
                    person.ParentId = companyId

                    contactObjects.Add(person)
                Loop
            Finally
                If dr IsNot Nothing Then
                    dr.Close()
                End If
            End Try

            Return contactObjects
        End Function

        ''' <summary>
        ''' Copies one reader row into a contact. A primary address, e-mail or phone is built only
        ''' when its id column is positive; an id of zero leaves that property untouched. Each child
        ''' takes RecordId from the contact id and TableId from ObjectData.TableId, so the object's
        ''' type must already settle its TableId.
        ''' </summary>
        Private Sub FillProperties(ObjectData As Fundamentals.Model.AddressBook.Contact, ByVal dr As ContactLoadPersonsByCompanyId)
            ObjectData.ContactId = dr.ContactId
            ObjectData.DisplayName = dr.DisplayName
            ObjectData.UrlAddress = dr.UrlAddress
            ObjectData.ContactTypeId = dr.ContactTypeId
            ObjectData.Created = dr.Created
            ObjectData.CreatedBy = dr.CreatedBy
            ObjectData.CreatedBy_Name = dr.CreatedBy_Name
            ' The display name is looked up from the user id and the stored name. The lookup runs
            ' once per row here and once more for the last editor below.
            ObjectData.CreatedBy_DisplayName = Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.CreatedBy, dr.CreatedBy_Name).DisplayName
            ObjectData.LastEdited = dr.LastEdited
            ObjectData.LastEditedBy = dr.LastEditedBy
            ObjectData.LastEditedBy_Name = dr.LastEditedBy_Name
            ObjectData.LastEditedBy_DisplayName = Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.LastEditedBy, dr.LastEditedBy_Name).DisplayName
            ObjectData.CustomData = dr.CustomData
            ObjectData.Account = dr.Account
            ObjectData.SynchronizeSource = dr.SynchronizeSource
            ObjectData.SynchronizeIdentifier = dr.SynchronizeIdentifier
            ObjectData.FirstLetter = dr.FirstLetter
            ObjectData.Disabled = dr.Disabled
            ObjectData.HasNotes = dr.HasNotes
            ObjectData.Position = dr.Position

            CType(ObjectData, Fundamentals.Model.AddressBook.Person).CPR = dr.CPR

            ' First name, last name and the primary flag exist only on Person, so they are set
            ' only for that type.
            If TypeOf ObjectData Is Fundamentals.Model.AddressBook.Person Then
                CType(ObjectData, Fundamentals.Model.AddressBook.Person).FirstName = dr.FirstName
                CType(ObjectData, Fundamentals.Model.AddressBook.Person).LastName = dr.LastName
                CType(ObjectData, Fundamentals.Model.AddressBook.Person).IsPrimary = dr.IsPrimaryPerson
                CType(ObjectData, Fundamentals.Model.AddressBook.Person).Position = dr.Position
            End If

            ' An AddressId of zero or less means the row carries no address. The address built
            ' from the row is marked Primary unconditionally.
            If dr.AddressId > 0 Then
                Dim address As New Fundamentals.Model.Users.Address(DatabaseProvider)
                address.AddressId = dr.AddressId
                address.AddressTypeId = dr.AddressTypeId
                address.City = dr.City
                address.Region = dr.Region
                address.Country = dr.Country
                address.Primary = True
                ' RecordId and TableId point the address back at the contact that owns it.
                address.RecordId = dr.ContactId
                address.Street = dr.Street
                address.TableId = ObjectData.TableId
                address.ZipCode = dr.ZipCode
                ObjectData.PrimaryAddress = address
            End If

            If dr.EmailAddressId > 0 Then
                Dim primaryEmail As New Fundamentals.Model.Users.EmailAddress(DatabaseProvider)
                primaryEmail.Address = dr.Email
                primaryEmail.EmailAddressTypeId = dr.EmailTypeId
                primaryEmail.EmailAddressId = dr.EmailAddressId
                primaryEmail.Primary = True
                primaryEmail.RecordId = dr.ContactId
                primaryEmail.TableId = ObjectData.TableId
                ObjectData.PrimaryEmailAddress = primaryEmail
                ' Reload is called on the type of the e-mail just assigned, after
                ' EmailAddressTypeId is set. It therefore runs once for every row that has an
                ' e-mail.
                ObjectData.PrimaryEmailAddress.EmailAddressType.Reload()
            End If

            ' Unlike the address and the e-mail, the phone built here is not given a Primary flag.
            If dr.PhoneId > 0 Then
                Dim phone As New Fundamentals.Model.Users.Phone(DatabaseProvider)
                phone.PhoneId = dr.PhoneId
                phone.PhoneNumber = dr.PhoneNumber
                phone.PhoneTypeId = dr.PhoneTypeId
                phone.RecordId = dr.ContactId
                phone.TableId = ObjectData.TableId
                ObjectData.PrimaryPhoneNumber = phone
            End If
        End Sub

        ''' <summary>
        ''' Opens a connection and runs Contact_LoadPersonsByCompanyId as a stored procedure. It
        ''' returns the reader with CommandBehavior.CloseConnection, so closing the reader also
        ''' closes the connection.
        ''' </summary>
        Private Function ContactLoadPersonsByCompanyId_DR(ByVal companyId As Integer) As SqlDataReader
            Dim ContactLoadPersonsByCompanyId_Connection As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim ContactLoadPersonsByCompanyId_Command As New SqlCommand("Contact_LoadPersonsByCompanyId", ContactLoadPersonsByCompanyId_Connection)

            ' The current user's id is sent with the company id, so the procedure receives both
            ' for each call.
            ContactLoadPersonsByCompanyId_Command.Parameters.Add("@companyId", SqlDbType.Int).Value = companyId
            ContactLoadPersonsByCompanyId_Command.Parameters.Add("@userId", SqlDbType.Int).Value = DatabaseProvider.UserId

            ContactLoadPersonsByCompanyId_Command.CommandType = Data.CommandType.StoredProcedure

            ContactLoadPersonsByCompanyId_Connection.Open()
            ' The caller must close the returned reader; once the reader is returned, that is the
            ' only thing that closes this connection.
            Try
                Return ContactLoadPersonsByCompanyId_Command.ExecuteReader(Data.CommandBehavior.CloseConnection)
            Catch
                ' If ExecuteReader throws, there is no reader to close the connection, so it is
                ' disposed here and the original exception is rethrown.
                ContactLoadPersonsByCompanyId_Connection.Dispose()
                Throw
            End Try
        End Function

#End Region

#Region " Search "

#Region " Calling "

        ''' <summary>
        ''' Runs a contact search. The steps are optional debug tracing, text cleanup, building the
        ''' system query, default preferences, explorer view columns, reading rows with
        ''' de-duplication and a cap, custom column values, a CPR fallback and loading parent
        ''' companies. The cleaned searchQuery only becomes FreeText when preferences are missing.
        ''' The query sent to the reader is built from the raw searchFor.
        ''' </summary>
        Public Overrides Function Search(ByVal searchFor As String, ByVal recordIdString As String, ByVal searchPreferences As Fundamentals.Model.Preferences.AddressBookSearchUserPreferences, ByVal searchFilter As Fundamentals.Model.SearchFilter.SearchFilter, ByVal tableId As Fundamentals.Enums.TableId, ByVal contactTypeId As String, ByVal letter As String, ByVal additionalContactId As Integer, ByRef totalContactsInList As Integer, ByRef totalContactsInLetter As Integer, ByRef visibleContactsInList As Integer, ByRef visibleContactsInLetter As Integer, ByVal searchSource As Fundamentals.Model.AddressBook.Contact.SearchSource, ByVal getNextCount As Integer, ByVal loadEmailAddresses As Boolean, ByVal parentContactId As Integer, ByVal loadRelatedContacts As Boolean, ByVal bothWays As Boolean, ByVal checkPermissions As Boolean, ByVal canViewDisabledContacts As Boolean, ByVal explorerViewType As Fundamentals.Enums.AB_ExplorerViewType, ByVal cvrString As String, ByVal cprString As String, ByVal searchUsingCPRService As Boolean, ByVal onlyWithGeometry As Boolean, ByVal explorerViewId As Integer, ByVal dateFormat As String, ByVal timeFormat As String, ByVal localOffsetHoursSummer As Integer, ByVal localOffsetHoursWinter As Integer, ByVal cultureName As String, ByVal loadParts As Boolean, ByVal searchStrongTableIdFilter As Fundamentals.Model.AddressBook.Contact.SearchStrongTableIdFilter, ByVal maxCountInResult As Integer, ByVal loadPhones As Boolean, ByVal skipFuzzinessSearch As Boolean) As GartaNiaObjectList(Of Fundamentals.Model.AddressBook.Contact)
            '-- Track parameters for search bug report
            Try
                ' Tracing happens only when the named debug file exists. Any exception is
                ' swallowed, so tracing can never stop a search.
                If GartaNia.Fundamentals.Model.General.Debug_CheckExistsDebugFile("DEBUG_111219.txt") Then
                    Debug_TrackSearchParameters(searchFor, searchPreferences, searchFilter, tableId, contactTypeId, letter, additionalContactId, totalContactsInList, totalContactsInLetter, visibleContactsInList, visibleContactsInLetter, searchSource,
                                                getNextCount, loadEmailAddresses, parentContactId, loadRelatedContacts, bothWays, checkPermissions, canViewDisabledContacts, explorerViewType, cvrString, cprString, searchUsingCPRService, onlyWithGeometry, explorerViewId, dateFormat, timeFormat, localOffsetHoursSummer, cultureName, loadParts, searchStrongTableIdFilter, maxCountInResult)
                End If
            Catch ex As Exception
            End Try

            Dim contacts As GartaNiaObjectList(Of Fundamentals.Model.AddressBook.Contact) = New GartaNiaObjectList(Of Fundamentals.Model.AddressBook.Contact)

            Dim searchQuery As String
            Dim searchSystemQuery As String
            Dim searchSystemQuery2 As String

            searchQuery = searchFor
            ' Each cleanup step feeds the next in this order. The final Replace drops empty "()"
            ' pairs the steps may leave, so "a ()b" becomes "a b".
            searchQuery = Gartania.StringHelperFunctions.String.FixSearchString(searchQuery) '// this "fix" is MORE correct in this case as it disables and* ors*
            searchQuery = Gartania.StringHelperFunctions.String.FixSearchForString(searchQuery)
            searchQuery = Fundamentals.Model.Providers.Database.Search.ReplaceHyphen(searchQuery, ".")
            searchQuery = Fundamentals.Model.Providers.Database.Search.ReplaceHyphen(searchQuery, "/")
            searchQuery = Fundamentals.Model.Providers.Database.Search.ReplaceHyphen(searchQuery, ":")
            searchQuery = searchQuery.Replace("()", "")
            ' The filter text is appended only when both parts are non-empty. An empty system
            ' query therefore stays empty even when a filter is given.
            searchSystemQuery = GetSearchSystemQuery(tableId, contactTypeId, parentContactId, searchPreferences)
            searchSystemQuery2 = String.Empty

            If searchFilter IsNot Nothing Then
                ' SearchPhonetic is a shared member, so it is set before ToString for the filter
                ' text to reflect this search. It defaults to True when there are no preferences.
                Fundamentals.Model.SearchFilter.SearchFilter.SearchPhonetic = If(searchPreferences Is Nothing, True, searchPreferences.Phonetic)
                searchSystemQuery2 = searchFilter.ToString
            End If

            If Not String.IsNullOrEmpty(searchSystemQuery) AndAlso Not String.IsNullOrEmpty(searchSystemQuery2) Then
                searchSystemQuery &= " AND " & searchSystemQuery2
            End If

            ' Phonetic matching is on unless the preferences turn it off.
            Dim phonetic As Boolean = True
            If searchPreferences IsNot Nothing Then phonetic = searchPreferences.Phonetic
            ' The combined system query goes through the same cleanup. The Replace removes an
            ' empty "()" group, such as the one GetSearchSystemQuery returns when it adds no
            ' clause.
            searchSystemQuery = Gartania.StringHelperFunctions.String.FixSearchForString(searchSystemQuery)
            searchSystemQuery = searchSystemQuery.Replace("()", "")

            ' Default preferences are built after the system query, so they affect only the reader
            ' call. contactTypeId becomes ContactListId only when it parses as one positive
            ' integer: "7" gives 7, while "7 9" or "-1" set nothing.
            If searchPreferences Is Nothing Then
                Dim contactListId As Integer

                searchPreferences = New Fundamentals.Model.Preferences.AddressBookSearchUserPreferences(DatabaseProvider)
                searchPreferences.FreeText = searchQuery
                searchPreferences.SearchCompanies = (tableId = Fundamentals.Enums.TableId.Users_Company)
                searchPreferences.SearchPersons = (tableId = Fundamentals.Enums.TableId.Users_Person)
                searchPreferences.Phonetic = True

                If Integer.TryParse(contactTypeId, contactListId) AndAlso contactListId > 0 Then
                    searchPreferences.ContactListId = contactListId
                End If
            End If

            Dim onlyBuiltInFieldsPresent As Boolean
            Dim searchFields As New Dictionary(Of String, Fundamentals.Enums.Designer.BaseFieldType)
            Dim listColumns As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Explorers.ExplorerColumnDescriptor)
            Dim grid1Columns As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Explorers.ExplorerColumnDescriptor)
            Dim listColumns2 As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Explorers.ExplorerColumnDescriptor)
            Dim explorerViewRowCount As Integer = 0
            Dim metaFormFields As GartaNiaObjectList(Of Fundamentals.Model.MetaForms.Field) = Nothing
            Dim builtinFields As GartaNiaObjectList(Of Fundamentals.Enums.Designer.BuiltInField) = Nothing

            ' GetExplorerViewInformation fills the column lists, search fields, onlyBuiltInFieldsPresent and
            ' the row count through its ByRef arguments; with no view they stay empty and the
            ' custom-property step is skipped.
            If explorerViewId > 0 Then
                OrganizationHierachy.GetExplorerViewInformation(DatabaseProvider, explorerViewId, listColumns, grid1Columns, searchFields, onlyBuiltInFieldsPresent, explorerViewRowCount, metaFormFields, builtinFields, False)
            End If

            Dim metaFormFieldsCache As FieldExtractorCache

            Dim sendSearchForToSearchQuery As Boolean = False

            Dim dr As Contact.ContactSearch = Nothing

            Try
                ' The reader query is made from the raw searchFor with no noise words.
                ' GetContactSearchQueryForSearchService differs: it passes the cleaned text and
                ' the noise words.
                dr = New Contact.ContactSearch(ContactSearch_DR(recordIdString, Fundamentals.Model.Providers.Database.Search.GetSearchQueryFromGoogleStyle(searchFor, "", Nothing, sendSearchForToSearchQuery), searchSystemQuery, tableId, loadRelatedContacts, bothWays, checkPermissions, canViewDisabledContacts, phonetic, searchSource, searchPreferences, explorerViewType, cvrString, cprString, onlyWithGeometry))
                Dim useMaxCountInResult As Boolean = False
                ' A maxCountInResult of zero or less means the result is not capped.
                If maxCountInResult > 0 Then
                    useMaxCountInResult = True
                End If
                While dr.Read
                    ' For the two picker sources, a row whose TableId and ContactId match a
                    ' contact already collected is skipped, so each contact appears once. Skipped
                    ' rows do not count toward the cap. Other sources keep repeated rows. The
                    ' check scans the whole list for every row.
                    If (searchSource = Fundamentals.Model.AddressBook.Contact.SearchSource.EnchancedPartPicker Or searchSource = Fundamentals.Model.AddressBook.Contact.SearchSource.ContactPicker) AndAlso (contacts.Where(Function(u) u.TableId = dr.TableId AndAlso u.ContactId = dr.ContactId).Count > 0) Then Continue While

                    Dim contactObject As Fundamentals.Model.AddressBook.Contact = Nothing

                    ' Only person and company rows produce objects. Other rows leave contactObject
                    ' as Nothing, are skipped, and do not count toward the cap.
                    Select Case CType(dr.TableId, Fundamentals.Enums.TableId)
                        Case Fundamentals.Enums.TableId.Users_Person
                            contactObject = New Fundamentals.Model.AddressBook.Person(DatabaseProvider)

                        Case Fundamentals.Enums.TableId.Users_Company
                            contactObject = New Fundamentals.Model.AddressBook.Company(DatabaseProvider)
                    End Select

                    If contactObject IsNot Nothing Then
                        FillProperties(contactObject, dr)

                        If loadEmailAddresses Then
                            ' E-mails are loaded with a separate call per contact. A Nothing
                            ' result is replaced by an empty list, so callers can always iterate
                            ' it.
                            Dim loadedEmailAddresses As GartaNiaObjectList(Of Fundamentals.Model.Users.EmailAddress) = Provider.EmailAddress.LoadByParent(contactObject.TableId, contactObject.ContactId, True)

                            If loadedEmailAddresses IsNot Nothing Then
                                contactObject.EmailAddresses = loadedEmailAddresses
                            Else
                                contactObject.EmailAddresses = New GartaNiaObjectList(Of Fundamentals.Model.Users.EmailAddress)
                            End If
                        End If

                        If loadPhones Then
                            ' Phones follow the same pattern: one call per contact, with an empty
                            ' list replacing Nothing.
                            Dim loadedPhones As GartaNiaObjectList(Of Fundamentals.Model.Users.Phone) = Provider.Phone.LoadByParent(contactObject.TableId, contactObject.ContactId)

                            If loadedPhones IsNot Nothing Then
                                contactObject.Phones = loadedPhones
                            Else
                                contactObject.Phones = New GartaNiaObjectList(Of Fundamentals.Model.Users.Phone)
                            End If
                        End If

                        If loadParts Then
                            ' The only step is reading PartList. The value is discarded, so
                            ' whatever the property getter does is the whole purpose of this
                            ' branch.
                            Dim l = contactObject.PartList
                        End If

                        contacts.Add(contactObject)

                        ' The cap is checked after each add. With maxCountInResult = 25 the loop
                        ' stops after the 25th contact, and the reader is closed in Finally
                        ' without reading further rows.
                        If useMaxCountInResult AndAlso contacts.Count >= maxCountInResult Then
                            Exit While
                        End If
                    End If
                End While
                ' Custom column values are filled only when the explorer view supplied list
                ' columns. GetAwaiter().GetResult() blocks this thread until the task finishes and
                ' rethrows its original exception rather than an AggregateException. This runs
                ' before the reader is closed.
                If listColumns IsNot Nothing AndAlso listColumns.Count > 0 Then Call ContactCustomPropertiesRunAsync(contacts, listColumns, searchFields, onlyBuiltInFieldsPresent, dateFormat, timeFormat, explorerViewRowCount, localOffsetHoursSummer, localOffsetHoursWinter, cultureName, metaFormFieldsCache).GetAwaiter().GetResult()
            Finally
                If dr IsNot Nothing Then
                    dr.Close()
                End If
            End Try

            '
            '-- If nothing is found, try searching the CPR register
            '
            If searchUsingCPRService AndAlso CanSearchByCPRService(searchFor, tableId, searchSource, contacts) Then
                ' The lookup uses the raw searchFor and adds at most one person to the results.
                Dim person As Fundamentals.Model.AddressBook.Person = Fundamentals.Model.AddressBook.Person.SearchByCPRService(DatabaseProvider, searchFor, Nothing)

                If person IsNot Nothing Then
                    contacts.Add(person)
                End If
            End If

            ' This runs on the final list, including any person added by the CPR lookup.
            EnsureParentCompaniesAreLoaded(contacts)

            Try
                If GartaNia.Fundamentals.Model.General.Debug_CheckExistsDebugFile("DEBUG_111219.txt") Then
                    ' The counts feed only the debug log. Contacts of other table ids count toward
                    ' the total but toward neither the company nor the person count.
                    If contacts Is Nothing = False Then
                        Dim totalCount As Integer = 0
                        Dim companyCount As Integer = 0
                        Dim personCount As Integer = 0
                        totalCount = contacts.Count
                        For Each oContact In contacts
                            If oContact Is Nothing = False Then
                                Select Case oContact.TableId
                                    Case Fundamentals.Enums.TableId.Users_Company
                                        companyCount = companyCount + 1
                                    Case Fundamentals.Enums.TableId.Users_Person
                                        personCount = personCount + 1
                                End Select
                            End If
                        Next
                        GartaNia.Fundamentals.Model.General.Debug_CheckExistsDebugFileAndTrackToIt("Result of +++ search contacts +++: " & totalCount.ToString & " (companies: " & companyCount.ToString & ", persons: " & personCount.ToString & ")", "DEBUG_111219.txt")
                    End If
                End If
            Catch ex As Exception
            End Try

            Return contacts
        End Function

        ''' <summary>
        ''' Returns True only when all of these hold: the trimmed text is exactly ten digits, the
        ''' CPR license module is present, and no Person already found has that CPR. The table must
        ''' also be persons or combined contacts, and the source must be EnchancedPartPicker or the
        ''' enum's zero value. A Nothing searchFor becomes empty and returns False. Char.IsDigit
        ''' also accepts non-ASCII Unicode digits.
        ''' </summary>
        Private Function CanSearchByCPRService(ByVal searchFor As String, ByVal tableId As Fundamentals.Enums.TableId, ByVal searchSource As Fundamentals.Model.AddressBook.Contact.SearchSource, contactList As GartaNiaObjectList(Of Fundamentals.Model.AddressBook.Contact)) As Boolean
            Dim stringForSearch As String = If(searchFor, String.Empty).Trim

            If stringForSearch.Length = 10 AndAlso stringForSearch.All(Function(ch) Char.IsDigit(ch)) AndAlso License.HasModule(Fundamentals.Model.License.LicenseType.CPR) AndAlso Not contactList.Any(Function(c) TypeOf c Is Fundamentals.Model.AddressBook.Person AndAlso CType(c, Fundamentals.Model.AddressBook.Person).CPR = stringForSearch) Then
                If tableId = Fundamentals.Enums.TableId.Users_Person OrElse tableId = Fundamentals.Enums.TableId.Users_Combined_Contact Then
                    If searchSource = Fundamentals.Model.AddressBook.Contact.SearchSource.EnchancedPartPicker OrElse searchSource = 0 Then Return True
                End If
            End If

            Return False
        End Function

#End Region

#End Region

#Region " SearchCompanyWithPersons "

        ''' <summary>
        ''' A company list is loaded only when searchFor is empty, using fixed LoadFiltered
        ''' arguments; the counts it returns are discarded. Any non-empty searchFor returns an empty
        ''' list.
        ''' </summary>
        Public Overrides Function SearchCompanyWithPersons(ByVal searchFor As String, ByVal contactTypeid As Integer, ByVal letter As String, ByVal getNextCount As Integer) As GartaNiaObjectList(Of Fundamentals.Model.AddressBook.Contact)
            Dim contactObjects As GartaNiaObjectList(Of Fundamentals.Model.AddressBook.Contact)
            Dim totalContactsInList As Integer
            Dim visibleContactsInList As Integer
            Dim totalContactsInLetter As Integer
            Dim visibleContactsInLetter As Integer

            If String.IsNullOrEmpty(searchFor) Then
                contactObjects = Me.LoadFiltered(Fundamentals.Enums.TableId.Users_Company, contactTypeid, letter, 0, totalContactsInList, totalContactsInLetter, visibleContactsInList, visibleContactsInLetter, getNextCount, False, False, False, Fundamentals.Enums.AB_ExplorerViewType.Company_OnlyShowCompanies, 0, "", "", 0, 0, "", Fundamentals.Model.AddressBook.Contact.SearchStrongTableIdFilter.None, 0)
            Else
                contactObjects = New GartaNiaObjectList(Of Fundamentals.Model.AddressBook.Contact)
            End If

            Return contactObjects
        End Function

#End Region

#Region " ConvertToSearchFhoneticText, GetContactSearchQueryForSearchService, GetSearchSystemQuery "

        ''' <summary>
        ''' Splits on single spaces with empty entries kept, so double spaces survive the join.
        ''' Words starting with '?' or containing '*' are left alone; the rest go through
        ''' AddDelimiterMark with "?". For example, "?x ab*" comes back unchanged. Nothing or empty
        ''' input returns an empty string.
        ''' </summary>
        Public Shared Function ConvertToSearchFhoneticText(ByVal searchText As String) As String
            If String.IsNullOrEmpty(searchText) Then
                Return String.Empty
            Else
                Dim words() As String = searchText.Split(New Char() {" "c}, StringSplitOptions.None)

                For i As Integer = 0 To words.Length - 1
                    ' If word is part of a commando, skip to next word
                    If words(i).StartsWith("?", StringComparison.Ordinal) Then Continue For
                    ' If word contains special characters, skip to next word
                    If words(i).Contains("*") = True Then Continue For
                    ' Add SoundsLike-delimiter
                    words(i) = Fundamentals.Model.Providers.Database.Search.AddDelimiterMark(words(i), "?")
                Next

                Return String.Join(" ", words)
            End If
        End Function

        ''' <summary>
        ''' Produces the query pair for a search service through ByRef searchQuery and
        ''' searchSystemQuery. Unlike Search, it runs SearchingNumber first, appends
        ''' allowedContactListQuery and does not set the shared SearchPhonetic. The returned
        ''' searchQuery is the cleaned text converted with the noise words.
        ''' </summary>
        Public Shared Sub GetContactSearchQueryForSearchService(ByVal provider As Fundamentals.Model.Provider, ByVal searchFor As String, ByVal searchFilter As Fundamentals.Model.SearchFilter.SearchFilter, ByVal tableId As Fundamentals.Enums.TableId, ByVal contactTypeId As String, ByVal parentContactId As Integer, ByVal searchPreferences As Fundamentals.Model.Preferences.AddressBookSearchUserPreferences, allowedContactListQuery As String, ByRef searchQuery As String, ByRef searchSystemQuery As String)
            Dim searchSystemQuery2 As String
            Dim sendSearchForToSearchQuery As Boolean
            Dim noizeWordsLists As GartaNiaObjectList(Of dtSearch.DtSearchNoiseList)

            searchQuery = searchFor
            searchQuery = Gartania.StringHelperFunctions.PhoneNumber.SearchingNumber(searchQuery)
            searchQuery = Gartania.StringHelperFunctions.String.FixSearchString(searchQuery) '// this "fix" is MORE correct in this case as it disables and* ors*
            searchQuery = Gartania.StringHelperFunctions.String.FixSearchForString(searchQuery)
            searchQuery = Fundamentals.Model.Providers.Database.Search.ReplaceHyphen(searchQuery, ".")
            searchQuery = Fundamentals.Model.Providers.Database.Search.ReplaceHyphen(searchQuery, "/")
            searchQuery = Fundamentals.Model.Providers.Database.Search.ReplaceHyphen(searchQuery, ":")
            searchQuery = searchQuery.Replace("()", "")

            searchSystemQuery = GetSearchSystemQuery(tableId, contactTypeId, parentContactId, searchPreferences)
            searchSystemQuery2 = String.Empty

            If searchFilter IsNot Nothing Then
                searchSystemQuery2 = searchFilter.ToString
            End If

            If Not String.IsNullOrEmpty(searchSystemQuery) AndAlso Not String.IsNullOrEmpty(searchSystemQuery2) Then
                searchSystemQuery &= " AND " & searchSystemQuery2
            End If

            '-- If an allowedContactListQuery has been passed in (this should happen, when allowed contact list rights exists), append it to the search system filter
            If Not String.IsNullOrEmpty(allowedContactListQuery) Then
                ' The allowed-list restriction is appended after the filter text, so it applies on
                ' top of everything the system query and filter already require.
                searchSystemQuery = searchSystemQuery & " AND " & allowedContactListQuery
            End If

            searchSystemQuery = Gartania.StringHelperFunctions.String.FixSearchForString(searchSystemQuery)
            searchSystemQuery = searchSystemQuery.Replace("()", "")

            sendSearchForToSearchQuery = False

            ' One noise list is loaded and registered on the filter before the final conversion. A
            ' new filter is created when none was passed, because SetNoiseLists needs an instance.
            noizeWordsLists = New GartaNiaObjectList(Of dtSearch.DtSearchNoiseList)

            Dim noise As dtSearch.DtSearchNoiseList = dtSearch.DtSearchNoiseList.LoadByTableId(provider, 15)
            noizeWordsLists.Add(noise)

            If searchFilter Is Nothing Then searchFilter = New GartaNia.Fundamentals.Model.SearchFilter.SearchFilter(provider)
            searchFilter.SetNoiseLists(noizeWordsLists)

            ' The conversion reads the shared SearchFilter.NoiseWords member, not the local filter
            ' instance.
            searchQuery = Fundamentals.Model.Providers.Database.Search.GetSearchQueryFromGoogleStyle(searchQuery, "", Model.SearchFilter.SearchFilter.NoiseWords, sendSearchForToSearchQuery)
        End Sub

        ''' <summary>
        ''' Builds one parenthesized AND of clauses. It returns empty only for AB_System_Contact
        ''' with contactTypeId "-1" and no positive parent. contactTypeId must not be Nothing,
        ''' because its Length is read. For example, Users_Person with "3 5" gives
        ''' (((fielddata_contactlistid contains (3~~3)) OR (fielddata_contactlistid contains
        ''' (5~~5))) AND (fielddata_tableid contains(N~~N))), where N is the person table's numeric
        ''' value.
        ''' </summary>
        Private Shared Function GetSearchSystemQuery(ByVal tableId As Fundamentals.Enums.TableId, ByVal contactTypeId As String, ByVal parentContactId As Integer, ByVal searchPreferences As Fundamentals.Model.Preferences.AddressBookSearchUserPreferences) As String
            Dim needAnd As Boolean = False
            Dim sb As StringBuilder

            If tableId = Fundamentals.Enums.TableId.AB_System_Contact And contactTypeId = (-1).ToString AndAlso parentContactId <= 0 Then
                Return String.Empty
            End If

            sb = New StringBuilder

            sb.Append("(")

            If Not contactTypeId = (-1).ToString Then
                Dim contactTypeIdsToProcess As String = contactTypeId

                If contactTypeIdsToProcess.Length > 0 Then
                    sb.Append("(")

                    ' Each pass takes the text before the first space as one id and keeps the
                    ' rest. Ids are joined with OR, and the last id ends the loop by emptying the
                    ' string.
                    Do While contactTypeIdsToProcess.Length > 0
                        Dim thisContactTypeId As String

                        If contactTypeIdsToProcess.Contains(" ") Then
                            thisContactTypeId = contactTypeIdsToProcess.Substring(0, contactTypeIdsToProcess.IndexOf(" "))
                        Else
                            thisContactTypeId = contactTypeIdsToProcess
                        End If

                        If contactTypeIdsToProcess.Contains(" ") Then
                            sb.Append(String.Format(FIELDDATA_CONTACTLISTID, thisContactTypeId, thisContactTypeId))
                            sb.Append(" OR ")

                            ' The remainder starts just after the space, so "3 5" leaves "5" for
                            ' the next pass.
                            contactTypeIdsToProcess = contactTypeIdsToProcess.Substring(contactTypeIdsToProcess.IndexOf(" ") + 1, contactTypeIdsToProcess.Length - contactTypeIdsToProcess.IndexOf(" ") - 1)
                        Else
                            sb.Append(String.Format(FIELDDATA_CONTACTLISTID, thisContactTypeId, thisContactTypeId))

                            contactTypeIdsToProcess = String.Empty
                        End If

                        needAnd = True
                    Loop

                    sb.Append(")")
                End If
            End If

            If Not tableId = Fundamentals.Enums.TableId.AB_System_Contact Then
                If needAnd Then sb.Append(" AND ")

                ' A combined contact search passes the person and company table ids as the two
                ' values; any other table repeats its own id.
                If tableId <> Fundamentals.Enums.TableId.Users_Combined_Contact Then
                    sb.Append(String.Format(FIELDDATA_TABLEID, CType(tableId, Integer).ToString, CType(tableId, Integer).ToString))
                Else
                    sb.Append(String.Format(FIELDDATA_TABLEID, CType(Fundamentals.Enums.TableId.Users_Person, Integer).ToString, CType(Fundamentals.Enums.TableId.Users_Company, Integer).ToString))
                End If

                needAnd = True
            End If

            '-- Search in parent contact
            If parentContactId > 0 Then
                If needAnd Then sb.Append(" AND ")

                sb.Append(String.Format(FIELDDATA_PARENT_ID, parentContactId.ToString, parentContactId.ToString))

                needAnd = True
            End If

            If Not searchPreferences Is Nothing Then
                With searchPreferences
                    If Not String.IsNullOrEmpty(.Name) Then
                        ' This rewrites Name on the caller's preferences object itself, replacing
                        ' " - " with " ", so the change outlasts this call.
                        .Name = .Name.Replace(" - ", " ")

                        If needAnd Then sb.Append(" AND ")

                        sb.Append("(")

                        ' The name must match the display name, the first name or the last name;
                        ' each alternative comes from GetSubQueryWithPermutation.
                        sb.Append(Fundamentals.Model.Providers.Database.Search.GetSubQueryWithPermutation(.Name, FIELDDATA_NAME))
                        sb.Append(" OR ")
                        sb.Append(Fundamentals.Model.Providers.Database.Search.GetSubQueryWithPermutation(.Name, FIELDDATA_FIRSTNAME))
                        sb.Append(" OR ")
                        sb.Append(Fundamentals.Model.Providers.Database.Search.GetSubQueryWithPermutation(.Name, FIELDDATA_LASTNAME))

                        sb.Append(")")

                        needAnd = True
                    End If

                    ' Each address field that is set adds one AND-ed clause. The fixed check order
                    ' (street, region, zip, city, country) sets the clause order in the string.
                    If Not String.IsNullOrEmpty(.Street) Then
                        If needAnd Then sb.Append(" AND ")

                        sb.Append(String.Format(FIELDDATA_STREET, .Street))

                        needAnd = True
                    End If

                    If Not String.IsNullOrEmpty(.Region) Then
                        If needAnd Then sb.Append(" AND ")

                        sb.Append(String.Format(FIELDDATA_REGION, .Region))

                        needAnd = True
                    End If

                    If Not String.IsNullOrEmpty(.ZipCode) Then
                        If needAnd Then sb.Append(" AND ")

                        sb.Append(String.Format(FIELDDATA_ZIPCODE, .ZipCode))

                        needAnd = True
                    End If

                    If Not String.IsNullOrEmpty(.CityName) Then
                        If needAnd Then sb.Append(" AND ")

                        sb.Append(String.Format(FIELDDATA_CITY, .CityName))

                        needAnd = True
                    End If

                    If Not String.IsNullOrEmpty(.Country) Then
                        If needAnd Then sb.Append(" AND ")

                        sb.Append(String.Format(FIELDDATA_COUNTRY, .Country))

                        needAnd = True
                    End If
                End With
            End If
            ' This closes the outer group opened at the start. When no clause was added, the
            ' result is "()", which callers remove.
            sb.Append(")")

            Return sb.ToString
        End Function

#End Region

    End Class

End Namespace

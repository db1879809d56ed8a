' Carries out the address-book contact operations of the base AddressBook.Contact over the web
' service. Most overrides build a Provider.Request, add their arguments as named parameters and
' pass it to WebServiceProvider.Execute with one Job value. Replies come back in one of three
' forms: a single XML element read by FromXml, a list or dictionary read by FromXmlString or
' FromXmlStringNew with factory objects taken from the provider, or a '|'-separated string split
' by hand in Save and LoadFiltered. The class has no fields of its own, so the provider held by
' the base class is its only state. The one call that depends on another is CreateLinkToDNO, which
' runs LoadById before it builds its link.
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.AddressBook
Imports GartaNia.Fundamentals.Model.SearchFilter
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.Part
Imports GartaNia.Fundamentals.Model.Preferences

Namespace Model.Providers.WebService
    ''' <summary>
    ''' Carries out the address-book contact operations through the web service. Every method packs
    ''' its arguments into a Provider.Request under fixed parameter names and runs one Job. A reply
    ''' with ServerReturnedNull maps to a per-method default, mostly Nothing.
    ''' </summary>
    Public Class Contact
        Inherits AddressBook.Contact

#Region "Constructor"

        ''' <summary>
        ''' The provider is held by the base class. WebServiceProvider casts it back to the web
        ''' service Provider on every use.
        ''' </summary>
        Public Sub New(provider As Provider)
            ' The constructor stores nothing itself. Since the class declares no fields, the
            ' provider kept by the base class is the only state every method reads back.
            MyBase.New(provider)
        End Sub

#End Region

#Region "Properties"

        ''' <summary>
        ''' A typed view of the base Provider. Execute and LoggedUserUsed are reached through it,
        ''' and it is read again on each call rather than kept in a field.
        ''' </summary>
        Public ReadOnly Property WebServiceProvider As Provider
            Get
                ' Throws InvalidCastException if the base Provider is not the web service
                ' Provider. Every call in this class goes through this property.
                Return CType(Me.Provider, Provider)
            End Get
        End Property

#End Region

#Region "CRUD operations"

        ''' <summary>
        ''' Builds a dnolink.aspx link for one contact. The contact is loaded first, at the cost of
        ''' one extra round trip, to confirm it exists and to take its ContactId.
        ''' </summary>
        Public Overrides Function CreateLinkToDNO(contactId As Integer, action As TypeDNOShortcutAction) As String

            ' LoadById runs with its optional flags at their defaults, so the contact is loaded
            ' without all data, without logging and without conversations. Only ContactId is read
            ' from it here.
            Dim contact As GartaNia.Fundamentals.Model.AddressBook.Contact = Me.LoadById(contactId)
            ' An unknown contact id or an empty server address gives String.Empty rather than a
            ' partial link.
            If contact IsNot Nothing Then
                ' The empty start value is overwritten in both branches below, so url always ends
                ' up holding one of the two server addresses.
                Dim url As String = ""
                ' The custom web server address is used when the provider runs as the logged-in
                ' user. Otherwise the default web server address is used.
                If Me.WebServiceProvider.LoggedUserUsed Then
                    ' ApplicationContext is read each time the method runs, so a link built after
                    ' the current server changes uses the new address.
                    url = GartaNia.ApplicationContext.CurrentCustomWebServer.Url
                Else
                    url = GartaNia.ApplicationContext.CurrentWebServer.Url
                End If

                If Not String.IsNullOrEmpty(url) Then
                    ' Everything after the last '/' of the service address is replaced by
                    ' dnolink.aspx, so "a/b/service.asmx" becomes "a/b/dnolink.aspx". With no '/'
                    ' at all, LastIndexOf returns -1, the prefix is empty and the link is just
                    ' "dnolink.aspx".
                    Dim lastBackSlashIndex As Integer = url.LastIndexOf("/"c)
                    ' The +1 keeps the slash itself in the prefix, so the file name is joined on
                    ' without adding a separator. The query values are inserted without URL
                    ' encoding; the ids are digits and action is an enum member name.
                    Dim dnoLinkUrl = url.Substring(0, lastBackSlashIndex + 1) & "dnolink.aspx"
                    ' tableId in the link is always TableId.AB_Persons, whatever kind of contact
                    ' was loaded. action goes in as its enum name, not its number.
                    Return String.Format("{0}?tableId={1}&itemNumber={2}&action={3}", dnoLinkUrl, CInt(TableId.AB_Persons).ToString(), contact.ContactId.ToString(), action.ToString())
                End If
            End If

            ' The method does not return Nothing. A missing contact and an empty server address
            ' both show up only as an empty string.
            Return String.Empty
        End Function

        ''' <summary>
        ''' Returns the server's Boolean answer for the id, name and type sent. Which names pass is
        ''' decided entirely by the ContactCheckName job.
        ''' </summary>
        Public Overrides Function CheckName(id As Integer, name As String, type As TableId) As Boolean
            Dim req As New Provider.Request
            req.Parameters.Add("id", id)
            req.Parameters.Add("name", name)
            ' type is added as the TableId value itself, whereas the enum arguments of Search and
            ' LoadFiltered are converted with CInt before they are added.
            req.Parameters.Add("type", type)

            Dim resp As Provider.Response = Me.WebServiceProvider.Execute(Job.ContactCheckName, req)
            ' A null reply counts as a pass, just like the server answering True. CBool accepts
            ' "True"/"False" or a numeric string and throws InvalidCastException on any other
            ' text.
            If resp.ServerReturnedNull Then
                Return True
            Else
                ' Example: the reply "False" gives False, "1" gives True and "0" gives False.
                Return CBool(resp.ToString())
            End If
        End Function

        ''' <summary>
        ''' Loads one contact. The three flags go out as Boolean parameters under their own names,
        ''' and with the defaults all three are False.
        ''' </summary>
        Public Overrides Function LoadById(contactId As Integer, Optional loadAllData As Boolean = False, Optional logAction As Boolean = False, Optional loadConversations As Boolean = False) As Fundamentals.Model.AddressBook.Contact
            Dim req As New Provider.Request
            req.Parameters.Add("contactId", contactId)
            req.Parameters.Add("loadAllData", loadAllData)
            req.Parameters.Add("logAction", logAction)
            req.Parameters.Add("loadConversations", loadConversations)

            Dim resp As Provider.Response = Me.WebServiceProvider.Execute(Job.ContactLoadById, req)
            ' CreateLinkToDNO checks for this Nothing before it builds a link.
            If resp.ServerReturnedNull Then
                Return Nothing
            Else
                ' A single contact is built by FromXml on the provider. Lists are built with
                ' Me.Provider.Contact as the item factory instead.
                Return GartaNia.Fundamentals.Model.AddressBook.Contact.FromXml(Me.Provider, resp.ToXmlElement())
            End If
        End Function

        ''' <summary>
        ''' The name is sent exactly as given. How it is matched is left to the ContactLoadByName
        ''' job.
        ''' </summary>
        Public Overrides Function LoadByName(name As String) As GartaNiaObjectList(Of Fundamentals.Model.AddressBook.Contact)
            Dim req As New Provider.Request
            req.Parameters.Add("name", name)

            Dim resp As Provider.Response = Me.WebServiceProvider.Execute(Job.ContactLoadByName, req)
            If resp.ServerReturnedNull Then
                ' Callers must handle both Nothing, which comes from a null reply, and whatever
                ' FromXmlString returns for the reply text.
                Return Nothing
            Else
                Dim contacts As New GartaNiaObjectList(Of Fundamentals.Model.AddressBook.Contact)
                ' Only a null reply gives Nothing. Any other reply text, even an empty one, goes
                ' to FromXmlString.
                Return GartaNiaObjectList(Of Fundamentals.Model.AddressBook.Contact).FromXmlString(Me.Provider.Contact, resp.ToString())
            End If
        End Function

        ''' <summary>
        ''' Follows the same single-contact path as LoadById, so the reply must be one XML element
        ''' that FromXml can read.
        ''' </summary>
        Public Overrides Function LoadByAccount(account As String) As Fundamentals.Model.AddressBook.Contact
            Dim req As New Provider.Request
            req.Parameters.Add("account", account)

            Dim resp As Provider.Response = Me.WebServiceProvider.Execute(Job.ContactLoadByAccount, req)
            If resp.ServerReturnedNull Then
                Return Nothing
            Else
                Return GartaNia.Fundamentals.Model.AddressBook.Contact.FromXml(Me.Provider, resp.ToXmlElement())
            End If
        End Function

        ''' <summary>
        ''' Sends the table, the contact type and a cut-off date to
        ''' ContactLoadByContactTypeIdLastEdited, then reads the reply as a contact list with the
        ''' Contact factory.
        ''' </summary>
        Public Overrides Function LoadByContactTypeIdLastEdited(tableId As TableId, contactTypeId As Integer, editedAfter As Date) As GartaNiaObjectList(Of Fundamentals.Model.AddressBook.Contact)
            Dim req As New Provider.Request
            req.Parameters.Add("tableId", tableId)
            req.Parameters.Add("contactTypeId", contactTypeId)
            ' The date is sent as an OLE Automation number: whole days plus the time of day as a
            ' fraction, so noon adds .5. Double.ToString() formats with the current culture, so
            ' the decimal separator follows the thread culture.
            req.Parameters.Add("editedAfter", editedAfter.ToOADate().ToString())

            Dim resp As Provider.Response = Me.WebServiceProvider.Execute(Job.ContactLoadByContactTypeIdLastEdited, req)
            If resp.ServerReturnedNull Then
                Return Nothing
            Else
                Dim contacts As New GartaNiaObjectList(Of Fundamentals.Model.AddressBook.Contact)
                Return GartaNiaObjectList(Of Fundamentals.Model.AddressBook.Contact).FromXmlString(Me.Provider.Contact, resp.ToString())
            End If
        End Function

        ''' <summary>
        ''' The single-id counterpart of LoadPersonsByCompanyIdList. Both read the reply with the
        ''' Contact factory from the provider.
        ''' </summary>
        Public Overrides Function LoadPersonsByCompanyId(companyId As Integer) As GartaNiaObjectList(Of Fundamentals.Model.AddressBook.Contact)
            Dim req As New Provider.Request
            req.Parameters.Add("companyId", companyId)

            Dim resp As Provider.Response = Me.WebServiceProvider.Execute(Job.ContactLoadPersonsByCompanyId, req)
            If resp.ServerReturnedNull Then
                Return Nothing
            Else
                Dim contacts As New GartaNiaObjectList(Of Fundamentals.Model.AddressBook.Contact)
                Return GartaNiaObjectList(Of Fundamentals.Model.AddressBook.Contact).FromXmlString(Me.Provider.Contact, resp.ToString())
            End If
        End Function

        ''' <summary>
        ''' The id list is passed through as one string, so its format is whatever the server job
        ''' expects.
        ''' </summary>
        Public Overrides Function LoadPersonsByCompanyIdList(companyIdList As String) As GartaNiaObjectList(Of Fundamentals.Model.AddressBook.Contact)
            ' companyIdList is neither checked nor split here. An empty or Nothing string is sent
            ' on unchanged, and the server decides the outcome.
            Dim req As New Provider.Request
            req.Parameters.Add("companyIdList", companyIdList)

            Dim resp As Provider.Response = Me.WebServiceProvider.Execute(Job.ContactLoadPersonsByCompanyIdList, req)
            If resp.ServerReturnedNull Then
                Return Nothing
            Else
                Dim contacts As New GartaNiaObjectList(Of Fundamentals.Model.AddressBook.Contact)
                Return GartaNiaObjectList(Of Fundamentals.Model.AddressBook.Contact).FromXmlString(Me.Provider.Contact, resp.ToString())
            End If
        End Function

        ''' <summary>
        ''' Uses FromXmlStringNew rather than FromXmlString because the reply must fill both keys
        ''' and values, so it takes one factory for each.
        ''' </summary>
        Public Overrides Function LoadCompaniesByPersonId(personId As Integer) As GartaNiaDictionary(Of Fundamentals.Model.AddressBook.Contact, Fundamentals.Model.AddressBook.ContactPosition)
            Dim req As New Provider.Request
            req.Parameters.Add("personId", personId)

            Dim resp As Provider.Response = Me.WebServiceProvider.Execute(Job.ContactLoadCompaniesByPersonId, req)
            If resp.ServerReturnedNull Then
                Return Nothing
            Else
                Dim contacts As New GartaNiaDictionary(Of Fundamentals.Model.AddressBook.Contact, Fundamentals.Model.AddressBook.ContactPosition)
                ' The reply is read as a dictionary from each company to the person's position
                ' there, built with the Contact and ContactPosition factories.
                Return GartaNiaDictionary(Of Fundamentals.Model.AddressBook.Contact, Fundamentals.Model.AddressBook.ContactPosition).FromXmlStringNew(Me.Provider.Contact, Me.Provider.ContactPosition, resp.ToString())
            End If
        End Function

        ''' <summary>
        ''' loadAllData and loadCompanyName go to the server unchanged. Neither flag is used on the
        ''' client side.
        ''' </summary>
        Public Overrides Function LoadRelatedPersonsByCompanyId(companyId As Integer, Optional loadAllData As Boolean = False, Optional loadCompanyName As Boolean = False) As GartaNiaDictionary(Of Fundamentals.Model.AddressBook.Contact, Fundamentals.Model.AddressBook.ContactPosition)
            Dim req As New Provider.Request
            req.Parameters.Add("companyId", companyId)
            req.Parameters.Add("loadAllData", loadAllData)
            req.Parameters.Add("loadCompanyName", loadCompanyName)

            Dim resp As Provider.Response = Me.WebServiceProvider.Execute(Job.ContactLoadRelatedPersonsByCompanyId, req)
            If resp.ServerReturnedNull Then
                Return Nothing
            Else
                Dim contacts As New GartaNiaDictionary(Of Fundamentals.Model.AddressBook.Contact, Fundamentals.Model.AddressBook.ContactPosition)
                ' Keys are the related persons and values are their positions in the company. Both
                ' use the same factories as LoadCompaniesByPersonId.
                Return GartaNiaDictionary(Of Fundamentals.Model.AddressBook.Contact, Fundamentals.Model.AddressBook.ContactPosition).FromXmlStringNew(Me.Provider.Contact, Me.Provider.ContactPosition, resp.ToString())
            End If
        End Function

        ''' <summary>
        ''' contactTypeId is a String here, while LoadByContactTypeIdLastEdited takes an Integer. It
        ''' is sent without conversion, so its format is whatever the server job expects.
        ''' </summary>
        Public Overrides Function LoadByContactTypeId(tableId As TableId, contactTypeId As String) As GartaNiaObjectList(Of Fundamentals.Model.AddressBook.Contact)
            Dim req As New Provider.Request
            req.Parameters.Add("tableId", tableId)
            req.Parameters.Add("contactTypeId", contactTypeId)

            Dim resp As Provider.Response = Me.WebServiceProvider.Execute(Job.ContactLoadByContactTypeId, req)
            If resp.ServerReturnedNull Then
                Return Nothing
            Else
                Dim contacts As New GartaNiaObjectList(Of Fundamentals.Model.AddressBook.Contact)
                Return GartaNiaObjectList(Of Fundamentals.Model.AddressBook.Contact).FromXmlString(Me.Provider.Contact, resp.ToString())
            End If
        End Function

        ''' <summary>
        ''' All seven arguments reach the server as named parameters. No flag is acted on in this
        ''' method, so any permission check or filtering of disabled contacts takes place in the
        ''' server job.
        ''' </summary>
        Public Overrides Function LoadStandaloneContactsByContactTypeId(tableId As TableId, contactTypeId As String, loadShortcuts As Boolean, loadChildPersonsSign As Boolean, checkPermissions As Boolean, loadCompanyName As Boolean, loadDisabledContacts As Boolean) As GartaNiaObjectList(Of Fundamentals.Model.AddressBook.Contact)
            Dim req As New Provider.Request
            req.Parameters.Add("tableId", tableId)
            req.Parameters.Add("contactTypeId", contactTypeId)
            req.Parameters.Add("loadShortcuts", loadShortcuts)
            req.Parameters.Add("loadChildPersonsSign", loadChildPersonsSign)
            req.Parameters.Add("checkPermissions", checkPermissions)
            req.Parameters.Add("loadCompanyName", loadCompanyName)
            req.Parameters.Add("loadDisabledContacts", loadDisabledContacts)

            Dim resp As Provider.Response = Me.WebServiceProvider.Execute(Job.LoadStandaloneContactsByContactTypeId, req)
            If resp.ServerReturnedNull Then
                Return Nothing
            Else
                Dim contacts As New GartaNiaObjectList(Of Fundamentals.Model.AddressBook.Contact)
                Return GartaNiaObjectList(Of Fundamentals.Model.AddressBook.Contact).FromXmlString(Me.Provider.Contact, resp.ToString())
            End If
        End Function

        ''' <summary>
        ''' parentContactIds carries all the parent ids in one string and is passed through without
        ''' parsing.
        ''' </summary>
        Public Overrides Function LoadChildContactsByParentIds(parentContactIds As String) As GartaNiaObjectList(Of Fundamentals.Model.AddressBook.Contact)
            Dim req As New Provider.Request()
            req.Parameters.Add("parentContactIds", parentContactIds)

            Dim resp As Provider.Response = Me.WebServiceProvider.Execute(Job.ContactLoadChildContactsByParentIds, req)
            If resp.ServerReturnedNull Then
                Return Nothing
            Else
                Dim contacts As New GartaNiaObjectList(Of Fundamentals.Model.AddressBook.Contact)
                Return GartaNiaObjectList(Of Fundamentals.Model.AddressBook.Contact).FromXmlString(Me.Provider.Contact, resp.ToString())
            End If
        End Function

        ''' <summary>
        ''' Returns Part objects rather than contacts, so the list is built with the Part factory
        ''' from the provider.
        ''' </summary>
        Public Overrides Function LoadPartsByContactTypeId(tableId As TableId, contactTypeId As String) As GartaNiaObjectList(Of Fundamentals.Model.Part.Part)
            Dim req As New Provider.Request
            req.Parameters.Add("tableId", tableId)
            req.Parameters.Add("contactTypeId", contactTypeId)

            Dim resp As Provider.Response = Me.WebServiceProvider.Execute(Job.LoadPartsByContactTypeId, req)
            If resp.ServerReturnedNull Then
                Return Nothing
            Else
                Dim parts As New GartaNiaObjectList(Of Fundamentals.Model.Part.Part)
                Return GartaNiaObjectList(Of Fundamentals.Model.Part.Part).FromXmlString(Me.Provider.Part, resp.ToString())
            End If
        End Function

        ''' <summary>
        ''' Serialises the whole contact to XML and sends it in one request. userId defaults to
        ''' Integer.MinValue and is sent unchanged. callerSource is sent as its integer value.
        ''' </summary>
        Public Overrides Function Save(contact As Fundamentals.Model.AddressBook.Contact, discardAnotherUserChanges As Boolean, ByRef firstLetter As String, ByRef feedBackMessages As String, Optional saveAllProperties As Boolean = True, Optional ByRef logEntryId As Integer = 0, Optional ByRef logEntryDataId As Integer = 0, Optional userId As Integer = Integer.MinValue, Optional callerSource As CallerSource = CallerSource.General) As Integer
            Dim req As New Provider.Request
            ' The contact is serialised before the request is sent, so the server gets its state
            ' at call time. Changes made to the object afterwards are not included.
            req.Parameters.Add("contact", contact.ToXmlString())
            req.Parameters.Add("discardAnotherUserChanges", discardAnotherUserChanges)
            ' saveAllProperties defaults to True. With False, the server job receives the flag and
            ' decides which properties to store.
            req.Parameters.Add("saveAllProperties", saveAllProperties)
            req.Parameters.Add("userId", userId)
            req.Parameters.Add("callerSource", CInt(callerSource).ToString())

            Dim resp As Provider.Response = Me.WebServiceProvider.Execute(Job.ContactSave, req)
            ' Save returns an Integer, so Nothing becomes 0 here. feedBackMessages and both log
            ' ids keep whatever the caller passed in.
            If resp.ServerReturnedNull Then
                ' After a null reply firstLetter is always String.Empty, whatever value the caller
                ' passed in.
                firstLetter = String.Empty
                Return Nothing
            Else
                ' The reply is a pipe-separated record:
                ' id|firstLetter|feedBackMessages|logEntryId|logEntryDataId. For "42|A||7|9" the
                ' id is 42, firstLetter is "A", feedBackMessages is empty, logEntryId is 7 and
                ' logEntryDataId is 9. A '|' inside any field shifts every later field one place.
                Dim returnValues As String() = resp.ToString().Split("|"c)
                ' Split returns at least one element even for an empty reply, so an empty reply
                ' yields one empty first field and the id stays -1.
                Dim returnValue As String = If(returnValues.Length > 0, returnValues(0), String.Empty)

                ' -1 survives only when the first field is empty. Integer.TryParse sets id to 0
                ' when the field holds text that is not an integer.
                Dim id As Integer = -1
                ' Example: the reply "abc|B" gives id 0 from the failed TryParse and firstLetter
                ' "B", while the reply "|B" gives id -1.
                If Not String.IsNullOrEmpty(returnValue) Then
                    Integer.TryParse(returnValue, id)
                End If

                ' When trailing fields are missing, firstLetter and feedBackMessages become empty
                ' and logEntryId and logEntryDataId keep the caller's values. A field that is
                ' present but not numeric sets the log id to 0 through TryParse.
                firstLetter = If(returnValues.Length > 1, returnValues(1), String.Empty)
                feedBackMessages = If(returnValues.Length > 2, returnValues(2), String.Empty)
                ' Example: the reply "42|A|ok" has only three fields, so logEntryId and
                ' logEntryDataId keep the values the caller passed in.
                If returnValues.Length > 3 Then
                    Integer.TryParse(returnValues(3), logEntryId)
                End If

                If returnValues.Length > 4 Then
                    Integer.TryParse(returnValues(4), logEntryDataId)
                End If

                ' The id can be -1, 0 or the parsed server value. Split and TryParse do not throw,
                ' so a malformed reply never raises an error in this branch.
                Return id
            End If
        End Function

        ''' <summary>
        ''' contactId is converted to text before it is added, while most other methods add the
        ''' Integer itself. The response is not read, so the method reports nothing back.
        ''' </summary>
        Public Overrides Sub Delete(contactId As Integer)
            Dim req As New Provider.Request
            req.Parameters.Add("contactId", contactId.ToString())
            Me.WebServiceProvider.Execute(Job.ContactDelete, req)
        End Sub

        ''' <summary>
        ''' Takes all the ids as one string and runs the DisableContact job. EnableContact below
        ''' sends the same parameter to the other job.
        ''' </summary>
        Public Overrides Sub DisableContact(contactIdList As String)
            Dim req As New Provider.Request
            req.Parameters.Add("contactIdList", contactIdList)
            Me.WebServiceProvider.Execute(Job.DisableContact, req)
        End Sub

        Public Overrides Sub EnableContact(contactIdList As String)
            Dim req As New Provider.Request
            req.Parameters.Add("contactIdList", contactIdList)
            Me.WebServiceProvider.Execute(Job.EnableContact, req)
        End Sub

        ''' <summary>
        ''' The list goes out under the name idListString, not contactIdList as in DisableContact
        ''' and EnableContact. The server job reads it under this name.
        ''' </summary>
        Public Overrides Sub MultipleDelete(idListString As String)
            Dim req As New Provider.Request
            req.Parameters.Add("idListString", idListString)
            Me.WebServiceProvider.Execute(Job.ContactMultipleDelete, req)
        End Sub

        ''' <summary>
        ''' The four ids are added before the Select Case, so all three shortcut jobs receive the
        ''' same set of parameters.
        ''' </summary>
        Public Overrides Sub CreateShortcut(fromTableId As Integer, fromRecordId As Integer, toTableId As Integer, toRecordId As Integer)
            Dim req As New Provider.Request
            req.Parameters.Add("fromTableId", fromTableId)
            req.Parameters.Add("fromRecordId", fromRecordId)
            req.Parameters.Add("toTableId", toTableId)
            req.Parameters.Add("toRecordId", toRecordId)
            ' Only three table pairs reach the server: from AB_Addresses with any target, and from
            ' AssetLocations to AB_Addresses or to Assets. Any other combination returns without a
            ' call and without an error.
            Select Case fromTableId
                ' fromTableId is an Integer compared with TableId members, which Visual Basic
                ' allows by widening the enum to its underlying value.
                Case TableId.AB_Addresses
                    Me.WebServiceProvider.Execute(Job.ContactCreateFromAddressShortcut, req)
                Case TableId.AssetLocations
                    ' Example: from AssetLocations to Assets takes the inner branch, while from
                    ' AssetLocations to AB_Persons runs no job at all.
                    If toTableId = TableId.AB_Addresses Then
                        Me.WebServiceProvider.Execute(Job.ContactCreateFromAddress_LocationsShortcut, req)
                    Else
                        If toTableId = TableId.Assets Then
                            Me.WebServiceProvider.Execute(Job.ContactCreateFromAsset_LocationsShortcut, req)
                        End If
                    End If
            End Select
        End Sub

        ''' <summary>
        ''' Removal uses one job for every table pair, unlike CreateShortcut.
        ''' </summary>
        Public Overrides Sub RemoveShortcut(fromTableId As Integer, fromRecordId As Integer, toTableId As Integer, toRecordId As Integer)
            Dim req As New Provider.Request
            req.Parameters.Add("fromTableId", fromTableId)
            req.Parameters.Add("fromRecordId", fromRecordId)
            req.Parameters.Add("toTableId", toTableId)
            req.Parameters.Add("toRecordId", toRecordId)
            ' The client does not tell table pairs apart here, so any difference between pairs is
            ' handled by the ContactRemoveShortcut job.
            Me.WebServiceProvider.Execute(Job.ContactRemoveShortcut, req)
        End Sub

        ''' <summary>
        ''' contactId and contactTypeId are sent as text and moveChildPersons as a Boolean. The
        ''' response is not read, so the method gives nothing back.
        ''' </summary>
        Public Overrides Sub Move(contactId As Integer, contactTypeId As Integer, moveChildPersons As Boolean)
            Dim req As New Provider.Request
            req.Parameters.Add("contactId", contactId.ToString())
            req.Parameters.Add("contactTypeId", contactTypeId.ToString())
            req.Parameters.Add("moveChildPersons", moveChildPersons)
            Me.WebServiceProvider.Execute(Job.ContactMove, req)
        End Sub

        ''' <summary>
        ''' Every argument is forwarded to the ContactSearch job. Only the four ByRef counts and the
        ''' returned list carry results back to the caller.
        ''' </summary>
        Public Overrides Function Search(searchFor As String, recordIdString As String, searchPreferences As AddressBookSearchUserPreferences, searchFilter As Fundamentals.Model.SearchFilter.SearchFilter, tableId As TableId, contactTypeId As String, letter As String, additionalContactId As Integer, ByRef totalContactsInList As Integer, ByRef totalContactsInLetter As Integer, ByRef visibleContactsInList As Integer, ByRef visibleContactsInLetter As Integer, searchSource As Fundamentals.Model.AddressBook.Contact.SearchSource, getNextCount As Integer, loadEmailAddresses As Boolean, parentContactId As Integer, loadRelatedContacts As Boolean, bothWays As Boolean, checkPermissions As Boolean, canViewDisabledContacts As Boolean, explorerViewType As AB_ExplorerViewType, cvrString As String, cprString As String, searchUsingCPRService As Boolean, onlyWithGeometry As Boolean, explorerViewId As Integer, dateFormat As String, timeFormat As String, localOffsetHoursSummer As Integer, localOffsetHoursWinter As Integer, ByVal cultureName As String, loadParts As Boolean, searchStrongTableIdFilter As Fundamentals.Model.AddressBook.Contact.SearchStrongTableIdFilter, maxCountInResult As Integer, loadPhones As Boolean, skipFuzzinessSearch As Boolean) As GartaNiaObjectList(Of Fundamentals.Model.AddressBook.Contact)
            Dim req As New Provider.Request
            ' searchFor is added even when it is Nothing or empty. Only the preferences and the
            ' filter can be left out of the request.
            req.Parameters.Add("searchFor", searchFor)
            ' Preferences and filter are left out of the request when Nothing, rather than sent as
            ' empty values.
            If searchPreferences IsNot Nothing Then
                req.Parameters.Add("searchPreferences", searchPreferences.ToXmlString())
            End If

            If searchFilter IsNot Nothing Then
                req.Parameters.Add("searchFilter", searchFilter.ToXmlString())
            End If

            ' tableId is added as the TableId value itself, whereas searchSource, explorerViewType
            ' and searchStrongTableIdFilter are converted to Integer first.
            req.Parameters.Add("tableId", tableId)
            req.Parameters.Add("contactTypeId", contactTypeId)
            req.Parameters.Add("letter", letter)
            req.Parameters.Add("additionalContactId", additionalContactId)
            ' Enums go over the wire as integers, so the server depends on the numeric values of
            ' SearchSource, AB_ExplorerViewType and SearchStrongTableIdFilter staying fixed.
            req.Parameters.Add("searchSource", CType(searchSource, Integer))
            req.Parameters.Add("getNextCount", getNextCount)
            req.Parameters.Add("loadEmailAddresses", loadEmailAddresses)
            req.Parameters.Add("parentContactId", parentContactId)
            req.Parameters.Add("loadRelatedContacts", loadRelatedContacts)
            req.Parameters.Add("bothWays", bothWays)
            req.Parameters.Add("checkPermissions", checkPermissions)
            req.Parameters.Add("canViewDisabledContacts", canViewDisabledContacts)
            req.Parameters.Add("explorerViewType", CInt(explorerViewType))
            ' cvrString and cprString are sent unchanged next to searchUsingCPRService. This
            ' method reads none of the three.
            req.Parameters.Add("cvrString", cvrString)
            req.Parameters.Add("cprString", cprString)
            req.Parameters.Add("searchUsingCPRService", searchUsingCPRService)
            req.Parameters.Add("onlyWithGeometry", onlyWithGeometry)
            req.Parameters.Add("explorerViewId", explorerViewId)
            ' The formatting arguments go out exactly as given. This method formats no date or
            ' number on the client.
            req.Parameters.Add("dateFormat", dateFormat)
            req.Parameters.Add("timeFormat", timeFormat)
            req.Parameters.Add("localOffsetHoursSummer", localOffsetHoursSummer)
            req.Parameters.Add("localOffsetHoursWinter", localOffsetHoursWinter)
            req.Parameters.Add("cultureName", cultureName)
            req.Parameters.Add("loadParts", loadParts)
            req.Parameters.Add("searchStrongTableIdFilter", CInt(searchStrongTableIdFilter))
            ' maxCountInResult and getNextCount are only forwarded. No limit is applied to the
            ' returned list here.
            req.Parameters.Add("maxCountInResult", maxCountInResult)
            req.Parameters.Add("loadPhones", loadPhones)
            req.Parameters.Add("skipFuzzinessSearch", skipFuzzinessSearch)

            Dim resp As Provider.Response = Me.WebServiceProvider.Execute(Job.ContactSearch, req)
            If resp.ServerReturnedNull Then
                Return Nothing
            Else
                ' Search gets a structured result element rather than a pipe string, so the four
                ' counts come from ContactSearchResult properties.
                Dim searchResult As ContactSearchResult = ContactSearchResult.FromXml(Me.Provider, resp.ToXmlElement())
                Dim contacts As New GartaNiaObjectList(Of Fundamentals.Model.AddressBook.Contact)
                ' If the result element yields nothing, the four ByRef counts keep the caller's
                ' values and an empty list is returned, not Nothing.
                If searchResult IsNot Nothing Then
                    totalContactsInList = searchResult.TotalContactsInList
                    totalContactsInLetter = searchResult.TotalContactsInLetter
                    visibleContactsInList = searchResult.VisibleContactsInList
                    visibleContactsInLetter = searchResult.VisibleContactsInLetter
                    contacts = searchResult.Contacts
                End If

                Return contacts
            End If
        End Function

        ''' <summary>
        ''' A shorter form of search: only the text, one contact type, a letter and getNextCount are
        ''' sent. The reply is a plain contact list without the counts that Search returns.
        ''' </summary>
        Public Overrides Function SearchCompanyWithPersons(searchFor As String, contactTypeid As Integer, letter As String, getNextCount As Integer) As GartaNiaObjectList(Of Fundamentals.Model.AddressBook.Contact)
            Dim req As New Provider.Request
            req.Parameters.Add("searchFor", searchFor)
            ' The argument is spelled contactTypeid, but the parameter is sent as contactTypeId,
            ' the same name the other methods use.
            req.Parameters.Add("contactTypeId", contactTypeid)
            req.Parameters.Add("letter", letter)
            req.Parameters.Add("getNextCount", getNextCount)

            Dim resp As Provider.Response = Me.WebServiceProvider.Execute(Job.ContactSearchCompanyWithPersons, req)
            If resp.ServerReturnedNull Then
                Return Nothing
            Else
                Dim contacts As New GartaNiaObjectList(Of Fundamentals.Model.AddressBook.Contact)
                Return GartaNiaObjectList(Of Fundamentals.Model.AddressBook.Contact).FromXmlString(Me.Provider.Contact, resp.ToString())
            End If
        End Function

        ''' <summary>
        ''' The job carries the Contact prefix, but the reply is read as Part objects with the Part
        ''' factory, as in LoadPartsByContactTypeId.
        ''' </summary>
        Public Overrides Function LoadPartsByParent(fileId As Integer, tableId As TableId, loadEmailAddresses As Boolean) As GartaNiaObjectList(Of Fundamentals.Model.Part.Part)
            Dim req As New Provider.Request
            req.Parameters.Add("fileId", fileId)
            req.Parameters.Add("tableId", tableId)
            req.Parameters.Add("loadEmailAddresses", loadEmailAddresses)

            Dim resp As Provider.Response = Me.WebServiceProvider.Execute(Job.ContactLoadPartsByParent, req)
            If resp.ServerReturnedNull Then
                Return Nothing
            Else
                Dim parts As New GartaNiaObjectList(Of Fundamentals.Model.Part.Part)
                Return GartaNiaObjectList(Of Fundamentals.Model.Part.Part).FromXmlString(Me.Provider.Part, resp.ToString())
            End If
        End Function

        ''' <summary>
        ''' These date, time, offset and culture parameters are the same set that Search,
        ''' LoadFiltered and LoadByIdWithColumnView send for the explorer view.
        ''' </summary>
        Public Overrides Function LoadChildrenForExplorer(contactId As Integer, explorerViewType As AB_ExplorerViewType, explorerViewId As Integer, loadEmailAddresses As Boolean, dateFormat As String, timeFormat As String, localOffsetHoursSummer As Integer, localOffsetHoursWinter As Integer, cultureName As String) As GartaNiaObjectList(Of Fundamentals.Model.AddressBook.Contact)
            Dim req As New Provider.Request
            req.Parameters.Add("contactId", contactId)
            req.Parameters.Add("loadEmailAddresses", loadEmailAddresses)
            req.Parameters.Add("dateFormat", dateFormat)
            req.Parameters.Add("timeFormat", timeFormat)
            req.Parameters.Add("localOffsetHoursSummer", localOffsetHoursSummer)
            req.Parameters.Add("localOffsetHoursWinter", localOffsetHoursWinter)
            req.Parameters.Add("cultureName", cultureName)
            req.Parameters.Add("explorerViewId", explorerViewId)
            ' explorerViewType is converted with CInt before it is added, as in Search and
            ' LoadFiltered.
            req.Parameters.Add("explorerViewType", CInt(explorerViewType))

            Dim resp As Provider.Response = Me.WebServiceProvider.Execute(Job.ContactLoadChildrenForExplorer, req)
            If resp.ServerReturnedNull Then
                Return Nothing
            Else
                Dim contacts As New GartaNiaObjectList(Of Fundamentals.Model.AddressBook.Contact)
                ' The reply text is kept in a variable and parsed whole. Unlike the LoadFiltered
                ' reply, it has no counts at its end.
                Dim respString As String = resp.ToString()
                Return GartaNiaObjectList(Of Fundamentals.Model.AddressBook.Contact).FromXmlString(Me.Provider.Contact, respString)
            End If
        End Function

        ''' <summary>
        ''' Returns the same four ByRef counts as Search, but reads them from a '|'-separated reply
        ''' instead of a result element, and sends no search text.
        ''' </summary>
        Public Overrides Function LoadFiltered(tableId As TableId, contactTypeId As Integer, letter As String, additionalContactId As Integer, ByRef totalContactsInList As Integer, ByRef totalContactsInLetter As Integer, ByRef visibleContactsInList As Integer, ByRef visibleContactsInLetter As Integer, getNextCount As Integer, loadEmailAddresses As Boolean, bothWays As Boolean, canViewDisabledContacts As Boolean, explorerViewType As AB_ExplorerViewType, explorerViewId As Integer, dateFormat As String, timeFormat As String, localOffsetHoursSummer As Integer, localOffsetHoursWinter As Integer, ByVal cultureName As String, searchStrongTableIdFilter As Fundamentals.Model.AddressBook.Contact.SearchStrongTableIdFilter, maxCountInResult As Integer) As GartaNiaObjectList(Of Fundamentals.Model.AddressBook.Contact)
            Dim req As New Provider.Request
            req.Parameters.Add("tableId", tableId)
            req.Parameters.Add("contactTypeId", contactTypeId)
            req.Parameters.Add("loadEmailAddresses", loadEmailAddresses)
            req.Parameters.Add("bothWays", bothWays)
            req.Parameters.Add("letter", letter)
            req.Parameters.Add("canViewDisabledContacts", canViewDisabledContacts)
            req.Parameters.Add("getNextCount", getNextCount)
            req.Parameters.Add("additionalContactId", additionalContactId)
            req.Parameters.Add("explorerViewType", CInt(explorerViewType))
            req.Parameters.Add("explorerViewId", explorerViewId)
            req.Parameters.Add("dateFormat", dateFormat)
            req.Parameters.Add("timeFormat", timeFormat)
            req.Parameters.Add("localOffsetHoursSummer", localOffsetHoursSummer)
            req.Parameters.Add("localOffsetHoursWinter", localOffsetHoursWinter)
            req.Parameters.Add("cultureName", cultureName)
            req.Parameters.Add("searchStrongTableIdFilter", CInt(searchStrongTableIdFilter))
            req.Parameters.Add("maxCountInResult", maxCountInResult)

            Dim resp As Provider.Response = Me.WebServiceProvider.Execute(Job.ContactLoadFiltered, req)
            If resp.ServerReturnedNull Then
                Return Nothing
            Else
                Dim contacts As New GartaNiaObjectList(Of Fundamentals.Model.AddressBook.Contact)
                ' The reply is the contact XML followed by four counts, all separated by '|':
                ' xml|totalInList|totalInLetter|visibleInList|visibleInLetter. The counts are the
                ' last four fields, so any '|' inside the XML part is joined back into it.
                Dim returnValues As String() = resp.ToString().Split("|"c)
                ' Example: the reply "<a>x|y</a>|10|2|8|1" splits into six pieces, so n is 6. The
                ' first two pieces are joined back into "<a>x|y</a>", and the counts are 10, 2, 8
                ' and 1.
                If returnValues.Length > 5 Then
                    Dim n As Integer = returnValues.Length
                    ' String.Join with start 0 and count n - 4 takes every piece before the last
                    ' four.
                    returnValues = New String() {String.Join("|", returnValues, 0, n - 4), returnValues(n - 4), returnValues(n - 3), returnValues(n - 2), returnValues(n - 1)}
                End If
                ' With five or fewer pieces nothing is joined back, so a reply with no '|' at all
                ' is read entirely as contact XML.
                Dim contactsString As String = If(returnValues.Length > 0, returnValues(0), "")
                ' A missing count field falls back to 0. A field that is present but not numeric
                ' makes CType throw InvalidCastException instead.
                totalContactsInList = If(returnValues.Length > 1, CType(returnValues(1), Integer), 0)
                totalContactsInLetter = If(returnValues.Length > 2, CType(returnValues(2), Integer), 0)
                visibleContactsInList = If(returnValues.Length > 3, CType(returnValues(3), Integer), 0)
                visibleContactsInLetter = If(returnValues.Length > 4, CType(returnValues(4), Integer), 0)
                ' FromXmlString receives only the XML part. An empty first field is still passed
                ' on rather than turned into Nothing.
                Return GartaNiaObjectList(Of Fundamentals.Model.AddressBook.Contact).FromXmlString(Me.Provider.Contact, contactsString)
            End If
        End Function

        ''' <summary>
        ''' Returns the server's answer for one contact id. The method does no lookup of its own.
        ''' </summary>
        Public Overrides Function InUse(contactId As Integer) As Boolean
            Dim req As New Provider.Request
            req.Parameters.Add("contactId", contactId)

            Dim resp As Provider.Response = Me.WebServiceProvider.Execute(Job.ContactInUse, req)
            ' Here a null reply means "not in use", the opposite default from the Check methods.
            If resp.ServerReturnedNull Then
                Return False
            Else
                Return CBool(resp.ToString())
            End If
        End Function

        ''' <summary>
        ''' Works like CheckName, with account in place of name and no table type.
        ''' </summary>
        Public Overrides Function CheckAccount(id As Integer, account As String) As Boolean
            Dim req As New Provider.Request
            req.Parameters.Add("id", id)
            req.Parameters.Add("account", account)

            Dim resp As Provider.Response = Me.WebServiceProvider.Execute(Job.ContactCheckAccount, req)
            ' A null reply counts as a pass, as in CheckName.
            If resp.ServerReturnedNull Then
                Return True
            Else
                Return CBool(resp.ToString())
            End If
        End Function

        ''' <summary>
        ''' Follows the same pattern with cvr, and the text is sent without trimming or validation.
        ''' </summary>
        Public Overrides Function CheckCVR(id As Integer, cvr As String) As Boolean
            Dim req As New Provider.Request
            req.Parameters.Add("id", id)
            req.Parameters.Add("cvr", cvr)

            Dim resp As Provider.Response = Me.WebServiceProvider.Execute(Job.ContactCheckCVR, req)
            ' A null reply counts as a pass, as in CheckName.
            If resp.ServerReturnedNull Then
                Return True
            Else
                Return CBool(resp.ToString())
            End If
        End Function

        ''' <summary>
        ''' pNumber is a Long and is added as such. The id parameter here is named contactId, not id
        ''' as in CheckName, CheckAccount and CheckCVR.
        ''' </summary>
        Public Overrides Function CheckPNumber(contactId As Integer, pNumber As Long) As Boolean
            Dim req As New Provider.Request
            req.Parameters.Add("contactId", contactId)
            req.Parameters.Add("pNumber", pNumber)

            Dim resp As Provider.Response = Me.WebServiceProvider.Execute(Job.ContactCheckPNumber, req)
            ' A null reply counts as a pass, as in CheckName.
            If resp.ServerReturnedNull Then
                Return True
            Else
                Return CBool(resp.ToString())
            End If
        End Function

        ''' <summary>
        ''' sourceRecordId, destinationRecordId and override are forwarded unchanged. The merge
        ''' itself is done by the ContactMerge job, and nothing is returned to the caller.
        ''' </summary>
        Public Overrides Sub Merge(sourceRecordId As Integer, destinationRecordId As Integer, override As Boolean)
            Dim req As New Provider.Request
            req.Parameters.Add("sourceRecordId", sourceRecordId)
            req.Parameters.Add("destinationRecordId", destinationRecordId)
            req.Parameters.Add("override", override)

            Dim resp As Provider.Response = Me.WebServiceProvider.Execute(Job.ContactMerge, req)
            resp.ToString()
        End Sub

        ''' <summary>
        ''' Both ids are sent as text to EnablePrimaryContact. DisablePrimaryPerson below sends the
        ''' same two parameters to DisablePrimaryContact.
        ''' </summary>
        Public Overrides Sub EnablePrimaryPerson(companyId As Integer, personId As Integer)
            Dim req As New Provider.Request
            req.Parameters.Add("companyId", companyId.ToString())
            req.Parameters.Add("personId", personId.ToString())
            Me.WebServiceProvider.Execute(Job.EnablePrimaryContact, req)
        End Sub

        Public Overrides Sub DisablePrimaryPerson(companyId As Integer, personId As Integer)
            Dim req As New Provider.Request
            req.Parameters.Add("companyId", companyId.ToString())
            req.Parameters.Add("personId", personId.ToString())
            Me.WebServiceProvider.Execute(Job.DisablePrimaryContact, req)
        End Sub

        ''' <summary>
        ''' contactListId is sent as text, while tableId and the flag are added as values.
        ''' </summary>
        Public Overrides Function GetFirstLetters(contactListId As Integer, tableId As TableId, canViewDisabledContacts As Boolean) As Char()
            Dim req As New Provider.Request
            req.Parameters.Add("contactListId", contactListId.ToString())
            req.Parameters.Add("tableId", tableId)
            req.Parameters.Add("canViewDisabledContacts", canViewDisabledContacts)

            Dim resp As Provider.Response = Me.WebServiceProvider.Execute(Job.GetFirstLetters, req)
            ' A null reply gives Nothing, not an empty array. Otherwise each character of the
            ' reply is one first letter.
            If resp.ServerReturnedNull Then
                Return Nothing
            Else
                ' Example: the reply "ABD" gives {'A', 'B', 'D'}, and an empty reply gives an
                ' empty array, not Nothing.
                Return resp.ToString().ToCharArray()
            End If
        End Function

        ''' <summary>
        ''' The count counterpart of LoadPartsByContactTypeId, sent with the same two parameters.
        ''' </summary>
        Public Overrides Function LoadPartsCountByContactTypeId(tableId As TableId, contactTypeId As String) As Integer
            Dim req As New Provider.Request
            req.Parameters.Add("tableId", tableId)
            req.Parameters.Add("contactTypeId", contactTypeId)

            Dim resp As Provider.Response = Me.WebServiceProvider.Execute(Job.ContactLoadPartsCountByContactTypeId, req)
            ' The return type is Integer, so Nothing yields 0, which cannot be told apart from a
            ' real count of zero. CType throws InvalidCastException on non-numeric text.
            If resp.ServerReturnedNull Then
                Return Nothing
            Else
                Return CType(resp.ToString(), Integer)
            End If
        End Function

        Public Overrides Function LoadPrimaryPersonByCompanyId(companyId As Integer) As Fundamentals.Model.AddressBook.Person
            Dim req As New Provider.Request()
            req.Parameters.Add("companyId", companyId)

            Dim resp As Provider.Response = Me.WebServiceProvider.Execute(Job.ContactLoadPrimaryPersonByCompanyId, req)
            ' FromXml returns a Contact, which is narrowed to Person on return. A reply that
            ' describes anything other than a person raises InvalidCastException.
            If resp.ServerReturnedNull Then
                Return Nothing
            Else
                ' The return narrows the Contact to Person without an explicit cast, which Visual
                ' Basic permits only with Option Strict Off.
                Return GartaNia.Fundamentals.Model.AddressBook.Contact.FromXml(Me.Provider, resp.ToXmlElement())
            End If
        End Function

        Public Overrides Function LoadPrimaryCompanyByPersonId(personId As Integer, loadAddresses As Boolean) As Fundamentals.Model.AddressBook.Company
            Dim req As New Provider.Request
            req.Parameters.Add("personId", personId)
            ' loadAddresses is only forwarded. It shapes what the server sends and is not read
            ' here.
            req.Parameters.Add("loadAddresses", loadAddresses)

            Dim resp As Provider.Response = Me.WebServiceProvider.Execute(Job.ContactLoadPrimaryCompanyByPersonId, req)
            ' The Contact from FromXml is narrowed to Company on return. A reply that describes
            ' anything other than a company raises InvalidCastException.
            If resp.ServerReturnedNull Then
                Return Nothing
            Else
                Return GartaNia.Fundamentals.Model.AddressBook.Contact.FromXml(Me.Provider, resp.ToXmlElement())
            End If
        End Function

        ''' <summary>
        ''' tableId is a plain Integer here rather than a TableId, and it is added without
        ''' conversion.
        ''' </summary>
        Public Overrides Function LoadListIdsByContactId(contactId As Integer, tableId As Integer) As String
            Dim req As New Provider.Request
            req.Parameters.Add("contactId", contactId)
            req.Parameters.Add("tableId", tableId)
            Dim resp As Provider.Response = Me.WebServiceProvider.Execute(Job.LoadListIdsByContactId, req)
            ' A null reply gives an empty string rather than Nothing, unlike the list loaders.
            If resp.ServerReturnedNull Then
                Return String.Empty
            Else
                ' The reply text is returned as it stands, without splitting or parsing.
                Return resp.ToString()
            End If
        End Function

        ''' <summary>
        ''' The id list is passed as one string. loadAllData and logAction are forwarded unchanged,
        ''' as in LoadById.
        ''' </summary>
        Public Overrides Function LoadByIds(contactIdsString As String, Optional loadAllData As Boolean = False, Optional logAction As Boolean = False) As GartaNiaObjectList(Of Fundamentals.Model.AddressBook.Contact)
            Dim req As New Provider.Request
            req.Parameters.Add("contactIdsString", contactIdsString)
            req.Parameters.Add("loadAllData", loadAllData)
            req.Parameters.Add("logAction", logAction)

            ' Uses the LoadContactsByIds job, a different Job member from the single-contact
            ' ContactLoadById.
            Dim resp As Provider.Response = Me.WebServiceProvider.Execute(Job.LoadContactsByIds, req)
            If resp.ServerReturnedNull Then
                Return Nothing
            Else
                Dim contacts As New GartaNiaObjectList(Of Fundamentals.Model.AddressBook.Contact)
                Return GartaNiaObjectList(Of Fundamentals.Model.AddressBook.Contact).FromXmlString(Me.Provider.Contact, resp.ToString())
            End If
        End Function

        ''' <summary>
        ''' Sends only contactId to the LoadAllReferences job and reads the reply as a contact list.
        ''' </summary>
        Public Overrides Function LoadAllReferenced(contactId As Integer) As GartaNiaObjectList(Of Fundamentals.Model.AddressBook.Contact)
            Dim req As New Provider.Request
            req.Parameters.Add("contactId", contactId)

            Dim resp As Provider.Response = Me.WebServiceProvider.Execute(Job.LoadAllReferences, req)
            If resp.ServerReturnedNull Then
                Return Nothing
            Else
                Dim contacts As New GartaNiaObjectList(Of Fundamentals.Model.AddressBook.Contact)
                Return GartaNiaObjectList(Of Fundamentals.Model.AddressBook.Contact).FromXmlString(Me.Provider.Contact, resp.ToString())
            End If
        End Function

        ''' <summary>
        ''' Unlike AttachCompany, this sends no log ids, and its job is AttachPersonToCompany rather
        ''' than AttachCompanyToPerson.
        ''' </summary>
        Public Overrides Sub AttachPerson(personId As Integer, companyId As Integer, contactPositionId As Integer, isPrimary As Boolean)
            Dim req As New Provider.Request
            req.Parameters.Add("personId", personId)
            req.Parameters.Add("companyId", companyId)
            req.Parameters.Add("isPrimary", isPrimary)
            req.Parameters.Add("contactPositionId", contactPositionId)

            Me.WebServiceProvider.Execute(Job.AttachPersonToCompany, req)
        End Sub

        ''' <summary>
        ''' logEntryDataId is passed ByRef and sent as its current value, and this method does not
        ''' assign it. logEntryId is ByVal.
        ''' </summary>
        Public Overrides Sub AttachCompany(personId As Integer, companyId As Integer, contactPositionId As Integer, isPrimary As Boolean, Optional logEntryId As Integer = 0, Optional ByRef logEntryDataId As Integer = 0)
            Dim req As New Provider.Request
            req.Parameters.Add("personId", personId)
            req.Parameters.Add("companyId", companyId)
            req.Parameters.Add("contactPositionId", contactPositionId)
            req.Parameters.Add("isPrimary", isPrimary)
            req.Parameters.Add("logEntryId", logEntryId)
            req.Parameters.Add("logEntryDataId", logEntryDataId)

            Me.WebServiceProvider.Execute(Job.AttachCompanyToPerson, req)
        End Sub

        ''' <summary>
        ''' Sends the person and company ids to DeleteCompanyPersonRelation. Nothing is returned or
        ''' read back.
        ''' </summary>
        Public Overrides Sub DeleteCompanyPersonRelation(personId As Integer, companyId As Integer)
            Dim req As New Provider.Request
            req.Parameters.Add("personId", personId)
            req.Parameters.Add("companyId", companyId)

            Me.WebServiceProvider.Execute(Job.DeleteCompanyPersonRelation, req)
        End Sub

        ''' <summary>
        ''' Sends the full relation list for one person in one request, with both log ids as plain
        ''' ByVal values.
        ''' </summary>
        Public Overrides Sub UpdateParentCompanies(personId As Integer, companies As GartaNiaObjectList(Of Fundamentals.Model.AddressBook.CompanyPersonRelation), Optional logEntryId As Integer = 0, Optional logEntryDataId As Integer = 0)
            Dim req As New Provider.Request
            req.Parameters.Add("personId", personId)
            ' Nothing is replaced by an empty list, so the companies parameter is always present
            ' and serialised.
            If companies Is Nothing Then
                ' companies is ByVal, so replacing it here does not change the caller's variable.
                companies = New GartaNiaObjectList(Of Fundamentals.Model.AddressBook.CompanyPersonRelation)
            End If

            req.Parameters.Add("companies", companies.ToXmlString())
            req.Parameters.Add("logEntryId", logEntryId)
            req.Parameters.Add("logEntryDataId", logEntryDataId)

            Me.WebServiceProvider.Execute(Job.UpdateParentCompanies, req)
        End Sub

        Public Overrides Sub UpdateRelatedPersons(companyId As Integer, persons As GartaNiaObjectList(Of Fundamentals.Model.AddressBook.CompanyPersonRelation))
            Dim req As New Provider.Request
            req.Parameters.Add("companyId", companyId)
            ' Nothing is replaced by an empty list, so the persons parameter is always present and
            ' serialised.
            If persons Is Nothing Then
                ' As in UpdateParentCompanies, the replacement list stays local to this call.
                persons = New GartaNiaObjectList(Of Fundamentals.Model.AddressBook.CompanyPersonRelation)
            End If

            req.Parameters.Add("persons", persons.ToXmlString())

            Me.WebServiceProvider.Execute(Job.UpdateRelatedPersons, req)
        End Sub

        ''' <summary>
        ''' The CVR text and both ids are sent unchanged. A null reply gives Nothing.
        ''' </summary>
        Public Overrides Function LoadByCVR(contactListId As Integer, CVR As String, additionalVendorContactId As Integer) As GartaNiaObjectList(Of Fundamentals.Model.AddressBook.Contact)
            Dim req As New Provider.Request()
            req.Parameters.Add("contactListId", contactListId)
            ' The argument is named CVR, but the parameter is sent as lower-case cvr, as in
            ' CheckCVR and LoadByCprCvr.
            req.Parameters.Add("cvr", CVR)
            req.Parameters.Add("additionalVendorContactId", additionalVendorContactId)

            Dim resp As Provider.Response = Me.WebServiceProvider.Execute(Job.LoadByCVR, req)
            If resp.ServerReturnedNull Then
                Return Nothing
            Else
                Dim contacts As New GartaNiaObjectList(Of Fundamentals.Model.AddressBook.Contact)
                Return GartaNiaObjectList(Of Fundamentals.Model.AddressBook.Contact).FromXmlString(Me.Provider.Contact, resp.ToString())
            End If
        End Function

        ''' <summary>
        ''' The request has no parameters, but Execute still receives an empty Request object.
        ''' </summary>
        Public Overrides Function LoadAllVendors() As GartaNiaObjectList(Of Fundamentals.Model.AddressBook.Contact)
            Dim req As New Provider.Request()

            Dim resp As Provider.Response = Me.WebServiceProvider.Execute(Job.LoadAllVendors, req)
            If resp.ServerReturnedNull Then
                Return Nothing
            Else
                Dim contacts As New GartaNiaObjectList(Of Fundamentals.Model.AddressBook.Contact)
                Return GartaNiaObjectList(Of Fundamentals.Model.AddressBook.Contact).FromXmlString(Me.Provider.Contact, resp.ToString())
            End If
        End Function

        Public Overrides Function LoadShortcutsByContactTypeId(contactTypeId As Integer) As GartaNiaObjectList(Of Fundamentals.Model.AddressBook.Contact)
            Dim req As New Provider.Request
            req.Parameters.Add("contactTypeId", contactTypeId)

            Dim resp As Provider.Response = Me.WebServiceProvider.Execute(Job.LoadShortcutsByContactTypeId, req)
            If resp.ServerReturnedNull Then
                Return Nothing
            Else
                Dim contacts As New GartaNiaObjectList(Of Fundamentals.Model.AddressBook.Contact)
                Return GartaNiaObjectList(Of Fundamentals.Model.AddressBook.Contact).FromXmlString(Me.Provider.Contact, resp.ToString())
            End If
        End Function

        ''' <summary>
        ''' checkForPermissions defaults to False and is only forwarded. This method does no
        ''' permission check of its own.
        ''' </summary>
        Public Overrides Function LoadShortcutsByContactId(contactId As Integer, Optional checkForPermissions As Boolean = False) As GartaNiaObjectList(Of Fundamentals.Model.AddressBook.Contact)
            Dim req As New Provider.Request
            req.Parameters.Add("contactId", contactId)
            req.Parameters.Add("checkForPermissions", checkForPermissions)

            Dim resp As Provider.Response = Me.WebServiceProvider.Execute(Job.LoadShortcutsByContactId, req)
            If resp.ServerReturnedNull Then
                Return Nothing
            Else
                Dim contacts As New GartaNiaObjectList(Of Fundamentals.Model.AddressBook.Contact)
                Return GartaNiaObjectList(Of Fundamentals.Model.AddressBook.Contact).FromXmlString(Me.Provider.Contact, resp.ToString())
            End If
        End Function

        ''' <summary>
        ''' Sends the text unchanged to the SaveCpr job. The result is not read.
        ''' </summary>
        Public Overrides Sub SaveCpr(contactId As Integer, cpr As String)
            Dim req As New Provider.Request()
            req.Parameters.Add("contactId", contactId)
            req.Parameters.Add("cpr", cpr)
            Me.WebServiceProvider.Execute(Job.SaveCpr, req)
        End Sub

        Public Overrides Function LoadCpr(contactId As Integer, logViewCpr As Boolean) As String
            Dim req As New Provider.Request()
            req.Parameters.Add("contactId", contactId)
            ' logViewCpr is only forwarded. Nothing is logged on the client here.
            req.Parameters.Add("logViewCpr", logViewCpr)
            ' There is no ServerReturnedNull check here. The response text is returned as it
            ' stands.
            Return Me.WebServiceProvider.Execute(Job.LoadCpr, req).ToString()
        End Function

        ''' <summary>
        ''' Uses contactId as the parameter name, as CheckPNumber does.
        ''' </summary>
        Public Overrides Function CheckCpr(contactId As Integer, cpr As String) As Boolean
            Dim req As New Provider.Request()
            req.Parameters.Add("contactId", contactId)
            req.Parameters.Add("cpr", cpr)
            Dim resp As Provider.Response = Me.WebServiceProvider.Execute(Job.CheckCpr, req)
            ' A null reply counts as a pass, as in CheckName.
            If resp.ServerReturnedNull Then
                Return True
            Else
                Return CBool(resp.ToString())
            End If
        End Function

        ''' <summary>
        ''' Returns one contact through FromXml. Unlike LoadByCprCvr, it sends no contact list id.
        ''' </summary>
        Public Overrides Function LoadByCpr(cpr As String) As Fundamentals.Model.AddressBook.Contact
            Dim req As New Provider.Request()
            req.Parameters.Add("cpr", cpr)
            Dim resp As Provider.Response = Me.WebServiceProvider.Execute(Job.LoadContactByCpr, req)
            If resp.ServerReturnedNull Then
                Return Nothing
            Else
                Return GartaNia.Fundamentals.Model.AddressBook.Contact.FromXml(Me.Provider, resp.ToXmlElement())
            End If
        End Function

        ''' <summary>
        ''' cpr and cvr are both sent even when one of them is empty, and the server job decides
        ''' which to match on.
        ''' </summary>
        Public Overrides Function LoadByCprCvr(cpr As String, cvr As String, contactListId As Integer) As Fundamentals.Model.AddressBook.Contact
            Dim req As New Provider.Request()
            req.Parameters.Add("cpr", cpr)
            req.Parameters.Add("cvr", cvr)
            req.Parameters.Add("contactListId", contactListId)
            Dim resp As Provider.Response = Me.WebServiceProvider.Execute(Job.LoadContactByCprCvr, req)
            If resp.ServerReturnedNull Then
                Return Nothing
            Else
                Return GartaNia.Fundamentals.Model.AddressBook.Contact.FromXml(Me.Provider, resp.ToXmlElement())
            End If
        End Function

        ''' <summary>
        ''' Returns File objects built with the File factory for one contact and one mapping id.
        ''' GetDistributionArchiveLocations below does the same for many contacts at once.
        ''' </summary>
        Public Overrides Function GetDistributionArchiveLocation(contactId As Integer, caseArchiveMappingId As Integer) As GartaNiaObjectList(Of Fundamentals.Model.File)
            Dim req As New Provider.Request()
            req.Parameters.Add("contactId", contactId)
            req.Parameters.Add("caseArchiveMappingId", caseArchiveMappingId)
            Dim resp As Provider.Response = Me.WebServiceProvider.Execute(Job.GetDistributionArchiveLocation, req)
            If resp.ServerReturnedNull Then
                Return Nothing
            Else
                Dim distributionFolders As New GartaNiaObjectList(Of Fundamentals.Model.File)
                Return GartaNiaObjectList(Of Fundamentals.Model.File).FromXmlString(Me.Provider.File, resp.ToString())
            End If
        End Function

        Public Overrides Function GetDistributionArchiveLocations(contactIdListString As String, caseArchiveMappingId As Integer) As GartaNiaDictionary(Of Integer, GartaNiaObjectList(Of Fundamentals.Model.File))
            Dim req As New Provider.Request()
            req.Parameters.Add("contactIdListString", contactIdListString)
            req.Parameters.Add("caseArchiveMappingId", caseArchiveMappingId)
            Dim resp As Provider.Response = Me.WebServiceProvider.Execute(Job.GetDistributionArchiveLocations, req)
            ' Unlike the other loaders, this never returns Nothing. A null reply gives an empty
            ' dictionary.
            If resp.ServerReturnedNull Then
                Return New GartaNiaDictionary(Of Integer, GartaNiaObjectList(Of Fundamentals.Model.File))
            Else
                Dim distributionFoldersDictionary As New GartaNiaDictionary(Of Integer, GartaNiaObjectList(Of Fundamentals.Model.File))
                ' The reply maps each contact id to its own XML string of folders, and each string
                ' is parsed separately.
                Dim returnValuesDictionary As GartaNiaDictionary(Of Integer, String) = GartaNiaDictionary(Of Integer, String).FromXmlStringNew(resp.ToString())
                ' Example: a reply that maps 5 to folder XML with two files and 8 to XML with none
                ' gives a dictionary holding key 5 with its two files. Key 8 is absent.
                If returnValuesDictionary IsNot Nothing AndAlso returnValuesDictionary.Count > 0 Then
                    For Each contactId As Integer In returnValuesDictionary.Keys
                        ' This guards Add, which fails on a key that is already present.
                        If Not distributionFoldersDictionary.ContainsKey(contactId) Then
                            Dim distributionArchiveFolders As GartaNiaObjectList(Of Fundamentals.Model.File) = GartaNiaObjectList(Of Fundamentals.Model.File).FromXmlString(Me.Provider.File, returnValuesDictionary(contactId))
                            ' Contacts with no folders, or whose XML yields nothing, are left out.
                            ' Callers must check ContainsKey rather than expect one entry per
                            ' requested id.
                            If distributionArchiveFolders IsNot Nothing AndAlso distributionArchiveFolders.Count > 0 Then
                                distributionFoldersDictionary.Add(contactId, distributionArchiveFolders)
                            End If
                        End If
                    Next
                End If

                ' The dictionary can be empty even when the reply was not null, for example when
                ' no contact has a folder.
                Return distributionFoldersDictionary
            End If
        End Function

        ''' <summary>
        ''' The request carries no parameters, and the reply is read as a contact list with the
        ''' Contact factory.
        ''' </summary>
        Public Overrides Function LoadRecentUsedContacts() As GartaNiaObjectList(Of Fundamentals.Model.AddressBook.Contact)
            Dim req As New Provider.Request()
            Dim resp As Provider.Response = Me.WebServiceProvider.Execute(Job.LoadRecentUsedContacts, req)
            If resp.ServerReturnedNull Then
                Return Nothing
            Else
                Dim contacts As New GartaNiaObjectList(Of Fundamentals.Model.AddressBook.Contact)
                Return GartaNiaObjectList(Of Fundamentals.Model.AddressBook.Contact).FromXmlString(Me.Provider.Contact, resp.ToString())
            End If
        End Function

        ''' <summary>
        ''' Sends one contact id to the SaveRecentUsedContact job and reads nothing back.
        ''' </summary>
        Public Overrides Sub SaveRecentUsedContact(contactId As Integer)
            Dim req As New Provider.Request()
            req.Parameters.Add("contactId", contactId)
            Me.WebServiceProvider.Execute(Job.SaveRecentUsedContact, req)
        End Sub

        ''' <summary>
        ''' synchronizeSource is a plain Integer and synchronizeId a String. logViewProperties
        ''' defaults to True, whereas LoadById's logging flag defaults to False.
        ''' </summary>
        Public Overrides Function LoadBySynchronizeSourceAndId(synchronizeSource As Integer, synchronizeId As String, Optional logViewProperties As Boolean = True) As Fundamentals.Model.AddressBook.Contact
            Dim req As New Provider.Request()
            req.Parameters.Add("synchronizeSource", synchronizeSource)
            req.Parameters.Add("synchronizeId", synchronizeId)
            req.Parameters.Add("logViewProperties", logViewProperties)
            Dim resp As Provider.Response = Me.WebServiceProvider.Execute(Job.LoadContactBySynchronizeSourceAndId, req)
            If resp.ServerReturnedNull Then
                Return Nothing
            Else
                Return GartaNia.Fundamentals.Model.AddressBook.Contact.FromXml(Me.Provider, resp.ToXmlElement())
            End If
        End Function

        ''' <summary>
        ''' startId and synchronizeSource are forwarded unchanged. The default of -1 is sent as -1.
        ''' </summary>
        Public Overrides Function LoadNextBySynchronizeSource(startId As Integer, Optional synchronizeSource As Integer = -1) As GartaNiaObjectList(Of Fundamentals.Model.AddressBook.Contact)
            Dim req As New Provider.Request()
            req.Parameters.Add("synchronizeSource", synchronizeSource)
            req.Parameters.Add("startId", startId)
            Dim resp As Provider.Response = Me.WebServiceProvider.Execute(Job.LoadNextContactsBySynchronizeSource, req)
            If resp.ServerReturnedNull Then
                Return Nothing
            Else
                Dim contacts As New GartaNiaObjectList(Of Fundamentals.Model.AddressBook.Contact)
                Return GartaNiaObjectList(Of Fundamentals.Model.AddressBook.Contact).FromXmlString(Me.Provider.Contact, resp.ToString())
            End If
        End Function

        ''' <summary>
        ''' The single-contact form of the explorer-view loaders. It sends the view id and
        ''' formatting settings but no explorerViewType, unlike LoadChildrenForExplorer.
        ''' </summary>
        Public Overrides Function LoadByIdWithColumnView(contactId As Integer, explorerViewId As Integer, dateFormat As String, timeFormat As String, localOffsetHoursSummer As Integer, localOffsetHoursWinter As Integer, ByVal cultureName As String) As Fundamentals.Model.AddressBook.Contact
            Dim req As New Provider.Request()
            req.Parameters.Add("contactId", contactId)
            req.Parameters.Add("explorerViewId", explorerViewId)
            req.Parameters.Add("dateFormat", dateFormat)
            req.Parameters.Add("timeFormat", timeFormat)
            req.Parameters.Add("localOffsetHoursSummer", localOffsetHoursSummer)
            req.Parameters.Add("localOffsetHoursWinter", localOffsetHoursWinter)
            req.Parameters.Add("cultureName", cultureName)
            Dim resp As Provider.Response = Me.WebServiceProvider.Execute(Job.LoadContactByIdWithColumnView, req)
            If resp.ServerReturnedNull Then
                Return Nothing
            Else
                Return GartaNia.Fundamentals.Model.AddressBook.Contact.FromXml(Me.Provider, resp.ToXmlElement())
            End If
        End Function

        ''' <summary>
        ''' email is sent as given, with no trimming or change of case here. Several contacts can
        ''' match, so the result is a list.
        ''' </summary>
        Public Overrides Function LoadByEmail(email As String, tableId As Integer) As GartaNiaObjectList(Of Fundamentals.Model.AddressBook.Contact)
            Dim req As New Provider.Request()
            req.Parameters.Add("email", email)
            req.Parameters.Add("tableId", tableId)
            Dim resp As Provider.Response = Me.WebServiceProvider.Execute(Job.LoadContactsByEmail, req)
            If resp.ServerReturnedNull Then
                Return Nothing
            Else
                Dim contacts As New GartaNiaObjectList(Of Fundamentals.Model.AddressBook.Contact)
                Return GartaNiaObjectList(Of Fundamentals.Model.AddressBook.Contact).FromXmlString(Me.Provider.Contact, resp.ToString())
            End If
        End Function

#End Region

    End Class

End Namespace

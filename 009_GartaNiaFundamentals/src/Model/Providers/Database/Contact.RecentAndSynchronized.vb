' Loads address book contacts, as Person or Company objects, from SQL Server stored procedures.
' Each public load method calls a private method that opens a connection and returns a data
' reader, wraps that reader in a typed wrapper, and reads rows. For each row it builds a Person or
' Company from the row's table id, then a FillProperties overload chosen by the wrapper type
' copies the columns onto the object. Closing the wrapper in each Finally block also closes the
' connection, because every reader is opened with CommandBehavior.CloseConnection. The file also
' has a routine that writes search parameters to a debug file, and a column class for a name-based
' load.
Imports System.Text
Imports Microsoft.Data.SqlClient
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.Communication
Imports GartaNia.Fundamentals.Model.Preferences
Imports GartaNia.Fundamentals.Model.QueryOptimization
Imports GartaNia.Fundamentals.Model.SearchFilter
Imports GartaNia.Fundamentals.Model.UserRoles
Imports GartaNia.Fundamentals.Model.Users

Namespace Model.Providers.Database
	Partial Public Class Contact
		Inherits Providers.AddressBook.Contact

#Region "Functions"

		''' <summary>
		'''     Loads recent used contacts from database
		''' </summary>
		Public Overrides Function LoadRecentUsedContacts() As GartaNiaObjectList(Of Model.AddressBook.Contact)
			' Returned as is when the procedure yields no rows, so callers get an empty list
			' rather than Nothing.
			Dim results As New GartaNiaObjectList(Of Model.AddressBook.Contact)
			' Declared outside the Try so the Finally block can see it; if the reader call throws
			' before the wrapper exists, dr stays Nothing and there is nothing to close.
			Dim dr As Contact_LoadRecentUsedContacts = Nothing
			Dim contact As Model.AddressBook.Contact = Nothing
			Try
				dr = New Contact_LoadRecentUsedContacts(Me.Contact_LoadRecentUsedContacts_DR)
				While dr.Read
					' Reset on each row; without it, a row with an unrecognised table id would add
					' the previous row's contact to the list a second time.
					contact = Nothing
					' Only person and company rows become contacts; a row with any other table id
					' leaves contact as Nothing and is skipped.
					Select Case CType(dr.TableId, TableId)
						Case TableId.PersonTable
							contact = New Model.AddressBook.Person(Me.DatabaseProvider)
						Case TableId.CompanyTable
							contact = New Model.AddressBook.Company(Me.DatabaseProvider)
					End Select
					If contact IsNot Nothing Then
						' The object must already be the concrete Person or Company here, because
						' FillProperties reads its TableId for the primary address, email and
						' phone it attaches.
						Me.FillProperties(contact, dr)
						' The values are discarded, so these reads exist only for what each getter
						' does on access; that work happens here for every contact while the list
						' is built.
						Dim tmp As Object = contact.Addresses
						tmp = contact.EmailAddresses
						tmp = contact.Phones
						tmp = contact.Partlist
						results.Add(contact)
					End If
				End While
			Finally
				' Closing the wrapper closes the underlying reader and, through CloseConnection,
				' the connection, even when filling a contact throws midway.
				If dr IsNot Nothing Then
					dr.Close()
				End If
			End Try
			Return results
		End Function

		''' <summary>
		''' Used for recent-contact rows; the VB compiler picks this overload from the reader
		''' wrapper type, and the other overloads map the columns of the other procedures.
		''' </summary>
		Private Sub FillProperties(ObjectData As Model.AddressBook.Contact, dr As Contact_LoadRecentUsedContacts)
			ObjectData.contactId = dr.ContactId
			ObjectData.displayName = dr.DisplayName
			ObjectData.urlAddress = dr.UrlAddress
			ObjectData.contactTypeId = dr.ContactTypeId
			ObjectData.created = dr.Created
			ObjectData.createdBy = dr.CreatedBy
			ObjectData.createdBy_Name = dr.CreatedBy_Name
			' Runs once per row for the creator and once for the editor, so a list of 20 rows
			' makes 40 user lookups from this overload.
			ObjectData.createdBy_DisplayName = Model.Users.UserInformation.LoadById(Me.Provider, dr.CreatedBy, dr.CreatedBy_Name).DisplayName
			ObjectData.lastEdited = dr.LastEdited
			ObjectData.lastEditedBy = dr.LastEditedBy
			ObjectData.lastEditedBy_Name = dr.LastEditedBy_Name
			ObjectData.lastEditedBy_DisplayName = Model.Users.UserInformation.LoadById(Me.Provider, dr.LastEditedBy, dr.LastEditedBy_Name).DisplayName
			ObjectData.customData = dr.CustomData
			ObjectData.account = dr.Account
			' A VB enum cast does not validate, so a stored number with no matching
			' SynchronizeSource member is kept as that raw number.
			ObjectData.synchronizeSource = CType(dr.SynchronizeSource, SynchronizeSource)
			ObjectData.synchronizeIdentifier = dr.SynchronizeIdentifier
			ObjectData.validationType = dr.ValidationType
			ObjectData.digitalValidationType = dr.DigitalValidationType

			' Only a Person has first and last names; a Company keeps just the display name.
			If TypeOf (ObjectData) Is Model.AddressBook.Person Then
				CType(ObjectData, Model.AddressBook.Person).FirstName = dr.FirstName
				CType(ObjectData, Model.AddressBook.Person).LastName = dr.LastName
			End If

			' An address id above zero marks a row that joined a primary address; zero or less
			' leaves PrimaryAddress untouched.
			If dr.AddressId > 0 Then
				Dim Address As New Model.Users.Address(Me.DatabaseProvider)

				Address.AddressId = dr.AddressId
				Address.AddressTypeId = dr.AddressTypeId
				Address.City = dr.City
				Address.Region = dr.Region
				Address.Country = dr.Country
				' Marked primary unconditionally, because this row's address is the one the query
				' returned as primary.
				Address.Primary = True
				' RecordId and TableId together point the address back to its owning contact, e.g.
				' contact 42 in the person table.
				Address.RecordId = dr.ContactId
				Address.Street = dr.Street
				Address.TableId = ObjectData.TableId
				Address.ZipCode = dr.ZipCode

				ObjectData.PrimaryAddress = Address

			End If
			' Same presence rule as the address: an email id of zero or less means the row has no
			' primary email.
			If dr.EmailAddressId > 0 Then
				Dim EmailAddress As New Model.Users.EmailAddress(Me.DatabaseProvider)
				EmailAddress.Address = dr.Email
				EmailAddress.EmailAddressTypeId = dr.EmailTypeId
				EmailAddress.EmailAddressId = dr.EmailAddressId
				EmailAddress.Primary = True
				EmailAddress.RecordId = dr.ContactId
				EmailAddress.TableId = ObjectData.TableId

				ObjectData.PrimaryEmailAddress = EmailAddress
			End If
			' A phone id of zero or less leaves PrimaryPhoneNumber unset.
			If dr.PhoneId > 0 Then
				Dim PhoneNumber As New Model.Users.Phone(Me.DatabaseProvider)
				PhoneNumber.PhoneId = dr.PhoneId
				PhoneNumber.PhoneNumber = dr.PhoneNumber
				PhoneNumber.PhoneTypeId = dr.PhoneTypeId
				PhoneNumber.RecordId = dr.ContactId
				PhoneNumber.TableId = ObjectData.TableId

				ObjectData.PrimaryPhoneNumber = PhoneNumber
			End If


		End Sub

		''' <summary>
		''' Returns an open reader that the caller owns; the caller must close it, and closing it
		''' also closes the connection.
		''' </summary>
		Private Function Contact_LoadRecentUsedContacts_DR() As SqlDataReader
			Dim connection As SqlConnection = New SqlConnection(Me.DatabaseProvider.ConnectionString)
			Dim command As New SqlCommand("Contact_LoadRecentContacts", connection)


			' The procedure receives only the current user's id, so which contacts count as recent
			' is decided per user in the database.
			command.Parameters.Add("@CurrentUserId", SqlDbType.Int).Value = Me.DatabaseProvider.UserId
			command.CommandType = CommandType.StoredProcedure

			connection.Open()
			Try
				' On success the method returns without closing anything, handing the connection's
				' lifetime to the reader.
				Return command.ExecuteReader(CommandBehavior.CloseConnection)
			Catch
				' If executing the procedure fails, the connection opened above is closed here
				' before the error is rethrown, since no reader exists to close it.
				connection.Close()
				Throw
			End Try
		End Function

		''' <summary>
		''' Returns one contact matched by synchronize source and identifier, or Nothing when no row
		''' matches or the row's table id is neither person nor company.
		''' </summary>
		Public Overrides Function LoadBySynchronizeSourceAndId(synchronizeSource As Integer, synchronizeId As String, Optional logViewProperties As Boolean = True) As Model.AddressBook.Contact

			Dim result As Model.AddressBook.Contact = Nothing
			Dim dr As ContactLoadBySynchronizeSourceAndId = Nothing
			Try
				dr = New ContactLoadBySynchronizeSourceAndId(Me.ContactLoadBySynchronizeSourceAndId_DR(synchronizeSource, synchronizeId))
				' Only the first row is read; any further matching rows are ignored.
				If dr.Read Then

					' The table id decides the concrete type, which FillProperties then uses for
					' the subtype fields and the TableId on child records.
					Select Case CType(dr.TableId, TableId)
						Case TableId.PersonTable
							result = New Model.AddressBook.Person(Me.DatabaseProvider)
						Case TableId.CompanyTable
							result = New Model.AddressBook.Company(Me.DatabaseProvider)
					End Select
					If result IsNot Nothing Then
						Me.FillProperties(result, dr)
					End If
				End If
			Finally
				If dr IsNot Nothing Then
					dr.Close()
				End If
			End Try

			' Logging happens after the reader is closed, and only when a contact was actually
			' built.
			If result IsNot Nothing Then
				'#13693 Ændring af log adfærd (1 af 2)
				If logViewProperties Then
					' The view is logged against the contacts table with the contact id,
					' regardless of whether the contact is a person or a company.
					Model.Log.LogEntry.Log(Me.DatabaseProvider, result.contactId, TableId.ContactsTable, Me.DatabaseProvider.UserId, Model.Log.LogEntry.ActionType.ViewProperties, "", "", 0)
				End If


			End If


			Return result
		End Function

		''' <summary>
		''' Fills the fuller field set of the synchronize lookup, including subtype fields, flags,
		''' localization and language.
		''' </summary>
		Private Sub FillProperties(ObjectData As Model.AddressBook.Contact, dr As ContactLoadBySynchronizeSourceAndId)
			ObjectData.contactId = dr.ContactId
			ObjectData.displayName = dr.DisplayName
			ObjectData.urlAddress = dr.UrlAddress
			ObjectData.contactTypeId = dr.ContactTypeId
			ObjectData.created = dr.Created
			ObjectData.createdBy = dr.CreatedBy
			ObjectData.createdBy_Name = dr.CreatedBy_Name
			ObjectData.createdBy_DisplayName = Model.Users.UserInformation.LoadById(Me.Provider, dr.CreatedBy, dr.CreatedBy_Name).DisplayName
			ObjectData.lastEdited = dr.LastEdited
			ObjectData.lastEditedBy = dr.LastEditedBy
			ObjectData.lastEditedBy_Name = dr.LastEditedBy_Name
			ObjectData.lastEditedBy_DisplayName = Model.Users.UserInformation.LoadById(Me.Provider, dr.LastEditedBy, dr.LastEditedBy_Name).DisplayName
			ObjectData.customData = dr.CustomData
			ObjectData.account = dr.Account
			ObjectData.synchronizeSource = CType(dr.SynchronizeSource, SynchronizeSource)
			ObjectData.synchronizeIdentifier = dr.SynchronizeIdentifier
			ObjectData.FirstLetter = dr.FirstLetter
			ObjectData.Disabled = dr.Disabled
			ObjectData.ShortcutContactTypeList = dr.ShortcutContactTypeList '#3554 Husket denne linje, da feltet nu er cached på contact_Load
			ObjectData.HasShortcut = dr.HasShortcut
			ObjectData.HasNotes = dr.HasNotes

			If TypeOf (ObjectData) Is Model.AddressBook.Person Then
				CType(ObjectData, Model.AddressBook.Person).FirstName = dr.FirstName
				CType(ObjectData, Model.AddressBook.Person).LastName = dr.LastName
				CType(ObjectData, Model.AddressBook.Person).Position = dr.Position
			End If

			If dr.AddressId > 0 Then
				Dim Address As New Model.Users.Address(Me.DatabaseProvider)

				Address.AddressId = dr.AddressId
				Address.AddressTypeId = dr.AddressTypeId
				Address.City = dr.City
				Address.Region = dr.Region
				Address.Country = dr.Country
				Address.Primary = True
				Address.RecordId = dr.ContactId
				Address.Street = dr.Street
				Address.TableId = ObjectData.TableId
				Address.ZipCode = dr.ZipCode

				ObjectData.PrimaryAddress = Address

			End If
			If dr.EmailAddressId > 0 Then
				Dim EmailAddress As New Model.Users.EmailAddress(Me.DatabaseProvider)
				EmailAddress.Address = dr.Email
				EmailAddress.EmailAddressTypeId = dr.EmailTypeId
				EmailAddress.EmailAddressId = dr.EmailAddressId
				EmailAddress.Primary = True
				EmailAddress.RecordId = dr.ContactId
				EmailAddress.TableId = ObjectData.TableId

				ObjectData.PrimaryEmailAddress = EmailAddress
			End If
			If dr.PhoneId > 0 Then
				Dim PhoneNumber As New Model.Users.Phone(Me.DatabaseProvider)
				PhoneNumber.PhoneId = dr.PhoneId
				PhoneNumber.PhoneNumber = dr.PhoneNumber
				PhoneNumber.PhoneTypeId = dr.PhoneTypeId
				PhoneNumber.RecordId = dr.ContactId
				PhoneNumber.TableId = ObjectData.TableId

				ObjectData.PrimaryPhoneNumber = PhoneNumber
			End If

			' Company fields are set after the primary records; the company and person blocks are
			' exclusive, so each contact gets only one set of registration fields.
			If TypeOf (ObjectData) Is Model.AddressBook.Company Then
				CType(ObjectData, Model.AddressBook.Company).CVR = dr.CVR
				CType(ObjectData, Model.AddressBook.Company).ValidationType = dr.ValidationType
				CType(ObjectData, Model.AddressBook.Company).Punit = dr.Punit
			End If

			' Validation type is read from the same column for both subtypes but stored on each
			' subtype's own property.
			If TypeOf (ObjectData) Is Model.AddressBook.Person Then
				CType(ObjectData, Model.AddressBook.Person).CPR = dr.CPR
				CType(ObjectData, Model.AddressBook.Person).CPRAccepted = dr.CPRAccepted
				CType(ObjectData, Model.AddressBook.Person).ValidationType = dr.ValidationType

			End If

			ObjectData.modificationDate = dr.ModificationDate
			ObjectData.Localization = dr.Localization

			' The stored language is not copied raw; it passes through CheckAndCorrectLanguage
			' first, with both flags set to True.
			ObjectData.Language = GartaNia.Signing.Signing.CheckAndCorrectLanguage(dr.Language, True, True)

		End Sub

		''' <summary>
		''' Same ownership rule as the other reader methods: the caller closes the returned reader,
		''' which closes the connection.
		''' </summary>
		Private Function ContactLoadBySynchronizeSourceAndId_DR(
															   synchronizeSource As Integer,
															   synchronizeId As String) As SqlDataReader
			Dim connection As SqlConnection = New SqlConnection(Me.DatabaseProvider.ConnectionString)
			Dim command As New SqlCommand("Contact_LoadBySynchronizeSourceAndId", connection)

			command.Parameters.Add("@SynchronizeSource", SqlDbType.Int).Value = synchronizeSource
			command.Parameters.Add("@SynchronizeId", SqlDbType.NVarChar).Value = synchronizeId
			' The current user's id is sent along with the lookup key, so the procedure gets the
			' requesting user's id.
			command.Parameters.Add("@userId", SqlDbType.Int).Value = Me.DatabaseProvider.UserId

			command.CommandType = CommandType.StoredProcedure

			connection.Open()
			Try
				Return command.ExecuteReader(CommandBehavior.CloseConnection)
			Catch
				connection.Close()
				Throw
			End Try
		End Function


#Region "Synchronization support functions"

		''' <summary>
		''' Opens the reader for the synchronization batch load; startId and the source are passed
		''' straight to the procedure.
		''' </summary>
		Private Function ContactLoadNextBySynchSource_DR(startId As Integer, Optional synchronizeSource As Integer = -1) As SqlDataReader
			Dim connection As SqlConnection = New SqlConnection(Me.DatabaseProvider.ConnectionString)
			Dim command As New SqlCommand("Contact_LoadNextBySynchSource", connection)

			command.Parameters.Add("@StartId", SqlDbType.Int).Value = startId
			If synchronizeSource > -1 Then
				command.Parameters.Add("@SynchronizeSource", SqlDbType.Int).Value = Enums.SynchronizeSource.CVRDataBase
			Else
				command.Parameters.Add("@SynchronizeSource", SqlDbType.Int).Value = synchronizeSource
			End If

			command.CommandType = CommandType.StoredProcedure
			' Ten minutes (10 times 60 seconds), far above the SqlCommand default of 30 seconds,
			' so a long batch query is not cut off early.
			command.CommandTimeout = 10 * 60
			connection.Open()
			Try
				Return command.ExecuteReader(CommandBehavior.CloseConnection)
			Catch
				connection.Close()
				Throw
			End Try
		End Function

		''' <summary>
		''' A smaller mapping for batch synchronization: no first letter, shortcut, notes, language
		''' or person name fields are read.
		''' </summary>
		Private Sub FillProperties(ObjectData As Model.AddressBook.Contact, dr As Contact_LoadNextBySynchronizeSource)
			ObjectData.contactId = dr.ContactId
			ObjectData.displayName = dr.DisplayName
			ObjectData.urlAddress = dr.UrlAddress
			ObjectData.contactTypeId = dr.ContactTypeId
			ObjectData.created = dr.Created
			ObjectData.createdBy = dr.CreatedBy
			ObjectData.createdBy_Name = dr.CreatedBy_Name
			ObjectData.createdBy_DisplayName = Model.Users.UserInformation.LoadById(Me.Provider, dr.CreatedBy, dr.CreatedBy_Name).DisplayName
			ObjectData.lastEdited = dr.LastEdited
			ObjectData.lastEditedBy = dr.LastEditedBy
			ObjectData.lastEditedBy_Name = dr.LastEditedBy_Name
			ObjectData.lastEditedBy_DisplayName = Model.Users.UserInformation.LoadById(Me.Provider, dr.LastEditedBy, dr.LastEditedBy_Name).DisplayName
			ObjectData.customData = dr.CustomData
			ObjectData.account = dr.Account
			ObjectData.synchronizeSource = CType(dr.SynchronizeSource, SynchronizeSource)
			ObjectData.synchronizeIdentifier = dr.SynchronizeIdentifier
			ObjectData.Disabled = dr.Disabled
			ObjectData.modificationDate = dr.ModificationDate

			If dr.AddressId > 0 Then
				Dim Address As New Model.Users.Address(Me.DatabaseProvider)

				Address.AddressId = dr.AddressId
				Address.AddressTypeId = dr.AddressTypeId
				Address.City = dr.City
				Address.Region = dr.Region
				Address.Country = dr.Country
				Address.Primary = True
				Address.RecordId = dr.ContactId
				Address.Street = dr.Street
				Address.TableId = ObjectData.TableId
				Address.ZipCode = dr.ZipCode

				ObjectData.PrimaryAddress = Address

			End If
			If dr.EmailAddressId > 0 Then
				Dim EmailAddress As New Model.Users.EmailAddress(Me.DatabaseProvider)
				EmailAddress.Address = dr.Email
				EmailAddress.EmailAddressTypeId = dr.EmailTypeId
				EmailAddress.EmailAddressId = dr.EmailAddressId
				EmailAddress.Primary = True
				EmailAddress.RecordId = dr.ContactId
				EmailAddress.TableId = ObjectData.TableId

				ObjectData.PrimaryEmailAddress = EmailAddress
			End If
			If dr.PhoneId > 0 Then
				Dim PhoneNumber As New Model.Users.Phone(Me.DatabaseProvider)
				PhoneNumber.PhoneId = dr.PhoneId
				PhoneNumber.PhoneNumber = dr.PhoneNumber
				PhoneNumber.PhoneTypeId = dr.PhoneTypeId
				PhoneNumber.RecordId = dr.ContactId
				PhoneNumber.TableId = ObjectData.TableId

				ObjectData.PrimaryPhoneNumber = PhoneNumber
			End If

			' Only the company registration fields are copied here, matching the caller, which
			' builds company objects only.
			If TypeOf (ObjectData) Is Model.AddressBook.Company Then
				CType(ObjectData, Model.AddressBook.Company).CVR = dr.CVR
				CType(ObjectData, Model.AddressBook.Company).Punit = dr.Punit
			End If

		End Sub

		''' <summary>
		''' Returns the contacts from the procedure's result as companies; the list is empty when no
		''' company rows come back.
		''' </summary>
		Public Overrides Function LoadNextBySynchronizeSource(startId As Integer, Optional synchronizeSource As Integer = -1) As GartaNiaObjectList(Of Model.AddressBook.Contact)
			Dim result As New GartaNiaObjectList(Of Model.AddressBook.Contact)
			Dim contactObj As Model.AddressBook.Contact
			Dim dr As Contact_LoadNextBySynchronizeSource = Nothing
			Try
				dr = New Contact_LoadNextBySynchronizeSource(Me.ContactLoadNextBySynchSource_DR(startId, synchronizeSource))
				While dr.Read
					' Rows with any other table id are read and skipped, so the result can be
					' shorter than the number of rows returned.
					If dr.TableId = TableId.CompanyTable Then
						contactObj = New Model.AddressBook.Company(Me.DatabaseProvider)
						Me.FillProperties(contactObj, dr)
						result.Add(contactObj)
					End If
				End While
			Finally
				If dr IsNot Nothing Then
					dr.Close()
				End If
			End Try

			Return result
		End Function

		''' <summary>
		''' Returns every contact the procedure finds for the email and table id, possibly several,
		''' or an empty list when none match.
		''' </summary>
		Public Overrides Function LoadByEmail(email As String, tableId As Integer) As GartaNiaObjectList(Of Model.AddressBook.Contact)
			Dim result As New GartaNiaObjectList(Of Model.AddressBook.Contact)
			Dim contactObj As Model.AddressBook.Contact
			Dim dr As ContactLoadByEmail = Nothing
			Try
				dr = New ContactLoadByEmail(ContactLoadByEmail_DR(email, tableId))
				While dr.Read
					' Each row is built as a Person, whatever table id was passed in.
					contactObj = New Model.AddressBook.Person(Me.DatabaseProvider)
					Me.FillProperties(contactObj, dr)
					'Force solving of addresses
					Dim tmp As Object = contactObj.Addresses
					result.Add(contactObj)
				End While
			Finally
				If dr IsNot Nothing Then
					dr.Close()
				End If
			End Try
			Return result
		End Function


		Private Sub FillProperties(ObjectData As Model.AddressBook.Contact, dr As ContactLoadByEmail)
			ObjectData.contactId = dr.ContactId
			ObjectData.displayName = dr.DisplayName
			ObjectData.urlAddress = dr.UrlAddress
			ObjectData.contactTypeId = dr.ContactTypeId
			ObjectData.created = dr.Created
			ObjectData.createdBy = dr.CreatedBy
			ObjectData.createdBy_Name = dr.CreatedBy_Name
			ObjectData.lastEdited = dr.LastEdited
			ObjectData.lastEditedBy = dr.LastEditedBy
			ObjectData.lastEditedBy_Name = dr.LastEditedBy_Name
			ObjectData.customData = dr.CustomData
			ObjectData.account = dr.Account
			ObjectData.synchronizeSource = CType(dr.SynchronizeSource, SynchronizeSource)
			ObjectData.synchronizeIdentifier = dr.SynchronizeIdentifier
			ObjectData.FirstLetter = dr.FirstLetter
			ObjectData.Disabled = dr.Disabled
			ObjectData.ShortcutContactTypeList = dr.ShortcutContactTypeList
			ObjectData.HasShortcut = dr.HasShortcut
			' The column is numeric and becomes a Boolean here: 0 gives False, while 1 or 2 gives
			' True.
			ObjectData.HasNotes = dr.HasNotes <> 0
			ObjectData.modificationDate = dr.ModificationDate

			If TypeOf (ObjectData) Is Model.AddressBook.Person Then
				CType(ObjectData, Model.AddressBook.Person).FirstName = dr.FirstName
				CType(ObjectData, Model.AddressBook.Person).LastName = dr.LastName
				CType(ObjectData, Model.AddressBook.Person).Position = dr.Position
				CType(ObjectData, Model.AddressBook.Person).CPR = dr.CPR
			End If
			If TypeOf (ObjectData) Is Model.AddressBook.Company Then
				CType(ObjectData, Model.AddressBook.Company).CVR = dr.CVR
			End If
		End Sub

		''' <summary>
		''' The email parameter is declared with size 255, and the table id is passed through
		''' unchanged.
		''' </summary>
		Private Function ContactLoadByEmail_DR(email As String, tableId As Integer) As SqlDataReader
			Dim connection As SqlConnection = New SqlConnection(Me.DatabaseProvider.ConnectionString)
			Dim command As New SqlCommand("Contact_LoadByEmail", connection)

			command.Parameters.Add("@email", SqlDbType.NVarChar, 255).Value = email
			command.Parameters.Add("@tableId", SqlDbType.Int).Value = tableId
			' Unlike the other reader methods, the user id here comes from the provider's current
			' user rather than the database provider.
			command.Parameters.Add("@userId", SqlDbType.Int).Value = Me.Provider.CurrentUser.UserId

			command.CommandType = CommandType.StoredProcedure

			connection.Open()
			Try
				Return command.ExecuteReader(CommandBehavior.CloseConnection)
			Catch
				connection.Close()
				Throw
			End Try
		End Function
#End Region

		''' <summary>
		''' Writes every search argument to a debug text file as one block of lines. The counters
		''' are ByRef but are only read here, never written back.
		''' </summary>
		Private Sub Debug_TrackSearchParameters(searchFor As String,
												searchPreferences As AddressBookSearchUserPreferences,
												searchFilter As GartaNia.Fundamentals.Model.SearchFilter.SearchFilter,
												tableId As TableId,
												contactTypeId As String,
												letter As String,
												additionalContactId As Integer,
												ByRef totalContactsInList As Integer,
												ByRef totalContactsInLetter As Integer,
												ByRef visibleContactsInList As Integer,
												ByRef visibleContactsInLetter As Integer,
												searchSource As Model.AddressBook.Contact.SearchSource,
												getNextCount As Integer,
												loadEmailAddresses As Boolean,
												parentContactId As Integer,
												loadRelatedContacts As Boolean,
												bothWays As Boolean,
												checkPermissions As Boolean,
												canViewDisabledContacts As Boolean,
												explorerViewType As AB_ExplorerViewType,
												cvrString As String,
												cprString As String,
												searchUsingCPRService As Boolean,
												onlyWithGeometry As Boolean,
												explorerViewId As Integer,
												dateFormat As String,
												timeFormat As String,
												localOffsetHours As Integer,
												cultureName As String,
												loadParts As Boolean,
												searchStrongTableIdFilter As Model.AddressBook.Contact.SearchStrongTableIdFilter,
												maxCountInResult As Integer)

			' The whole body is wrapped so that any failure while building or writing the text is
			' swallowed and never reaches the caller.
			Try
				Dim debugInfo As New StringBuilder
				' The leading new line separates this block from whatever the debug file already
				' holds.
				debugInfo.AppendLine(vbNewLine & "~~~~~~~~ 111219 ~~~~~~~~")

				' Empty and null strings both get an explicit marker line, so a missing value can
				' be told apart from an empty-looking value.
				If Not String.IsNullOrEmpty(searchFor) Then
					debugInfo.AppendLine(String.Format("searchFor: {0}", searchFor))
				Else
					debugInfo.AppendLine("searchFor is empty")
				End If

				If searchPreferences Is Nothing Then
					debugInfo.AppendLine("searchPreferences is null")
				Else
					' PackXml runs on the preferences object before its Xml property is read.
					searchPreferences.PackXml()
					debugInfo.AppendLine("searchPreferences:" & searchPreferences.Xml)
				End If

				If searchFilter Is Nothing Then
					debugInfo.AppendLine("searchFilter is null")
				Else
					debugInfo.AppendLine("searchFilter:" & searchFilter.ToXmlString)
				End If

				' Enums are written with name and number, for example a person-table id appears as
				' "PersonTable" followed by its numeric value in brackets.
				debugInfo.AppendLine(String.Format("tableId: {0} ({1})", tableId.ToString(), CType(tableId, Integer).ToString()))
				debugInfo.AppendLine(String.Format("contactTypeId: {0}", contactTypeId.ToString()))

				If Not String.IsNullOrEmpty(letter) Then
					debugInfo.AppendLine(String.Format("letter: {0}", letter))
				Else
					debugInfo.AppendLine("letter is empty")
				End If

				debugInfo.AppendLine(String.Format("additionalContactId: {0}", additionalContactId.ToString()))
				debugInfo.AppendLine(String.Format("totalContactsInList: {0}", totalContactsInList.ToString()))
				debugInfo.AppendLine(String.Format("totalContactsInLetter: {0}", totalContactsInLetter.ToString()))
				debugInfo.AppendLine(String.Format("visibleContactsInList: {0}", visibleContactsInList.ToString()))
				debugInfo.AppendLine(String.Format("visibleContactsInLetter: {0}", visibleContactsInLetter.ToString()))
				debugInfo.AppendLine(String.Format("searchSource: {0} ({1})", searchSource.ToString(), CType(searchSource, Integer).ToString()))
				debugInfo.AppendLine(String.Format("getNextCount: {0}", getNextCount.ToString()))
				debugInfo.AppendLine(String.Format("loadEmailAddresses: {0}", loadEmailAddresses.ToString()))
				debugInfo.AppendLine(String.Format("parentContactId: {0}", parentContactId.ToString()))
				debugInfo.AppendLine(String.Format("loadRelatedContacts: {0}", loadRelatedContacts.ToString()))
				debugInfo.AppendLine(String.Format("bothWays: {0}", bothWays.ToString()))
				debugInfo.AppendLine(String.Format("checkPermissions: {0}", checkPermissions.ToString()))
				debugInfo.AppendLine(String.Format("canViewDisabledContacts: {0}", canViewDisabledContacts.ToString()))
				debugInfo.AppendLine(String.Format("explorerViewType: {0} ({1})", explorerViewType.ToString(), CType(explorerViewType, Integer).ToString()))

				If Not String.IsNullOrEmpty(cvrString) Then
					debugInfo.AppendLine(String.Format("cvrString: {0}", cvrString))
				Else
					debugInfo.AppendLine("cvrString is empty")
				End If

				If Not String.IsNullOrEmpty(cprString) Then
					debugInfo.AppendLine(String.Format("cprString: {0}", cprString))
				Else
					debugInfo.AppendLine("cprString is empty")
				End If

				debugInfo.AppendLine(String.Format("searchUsingCPRService: {0}", searchUsingCPRService.ToString()))
				debugInfo.AppendLine(String.Format("onlyWithGeometry: {0}", onlyWithGeometry.ToString()))
				debugInfo.AppendLine(String.Format("explorerViewId: {0}", explorerViewId.ToString()))

				If Not String.IsNullOrEmpty(dateFormat) Then
					debugInfo.AppendLine(String.Format("dateFormat: {0}", dateFormat))
				Else
					debugInfo.AppendLine("dateFormat is empty")
				End If

				If Not String.IsNullOrEmpty(timeFormat) Then
					debugInfo.AppendLine(String.Format("timeFormat: {0}", timeFormat))
				Else
					debugInfo.AppendLine("timeFormat is empty")
				End If

				debugInfo.AppendLine(String.Format("localOffsetHours: {0}", localOffsetHours.ToString()))

				If Not String.IsNullOrEmpty(cultureName) Then
					debugInfo.AppendLine(String.Format("cultureName: {0}", cultureName))
				Else
					debugInfo.AppendLine("cultureName is empty")
				End If

				debugInfo.AppendLine(String.Format("loadParts: {0}", loadParts.ToString()))
				debugInfo.AppendLine(String.Format("searchStrongTableIdFilter: {0} ({1})", searchStrongTableIdFilter.ToString(), CType(searchStrongTableIdFilter, Integer).ToString()))

				' A zero count gets a different label from a non-zero one; the number itself is
				' printed in both cases.
				If maxCountInResult = 0 Then
					debugInfo.AppendLine(String.Format("maxCountInResult (from setting 88): {0}", maxCountInResult.ToString()))
				Else
					debugInfo.AppendLine(String.Format("maxCountInResult: {0}", maxCountInResult.ToString()))
				End If

				' The finished text is passed with the debug file name to the shared debug helper
				' in Model.General.
				Global.GartaNia.Fundamentals.Model.General.Debug_CheckExistsDebugFileAndTrackToIt(debugInfo.ToString(), "DEBUG_111219.txt")

			Catch ex As Exception
			End Try
		End Sub

#End Region

#Region "Classes"
		Partial Private Class ContactLoadByName
			Inherits Database.Provider.StoredProcedureWrapperBase
			''' <summary>
			''' The reader is handed to the base wrapper class, so this class only adds its own
			''' fields.
			''' </summary>
			Public Sub New(ByVal dataReader As SqlDataReader)
				MyBase.New(dataReader)
			End Sub
			''' <summary>
			''' Each Integer field is named after a column of the name-based contact load, from ids
			''' to address parts, audit fields and the first letter.
			''' </summary>
			Private _ContactId As Integer
			Private _TableId As Integer
			Private _DisplayName As Integer
			Private _FirstName As Integer
			Private _LastName As Integer
			Private _PhoneId As Integer
			Private _PhoneNumber As Integer
			Private _PhoneTypeId As Integer
			Private _EmailAddressId As Integer
			Private _Email As Integer
			Private _EmailTypeId As Integer
			Private _AddressId As Integer
			Private _Street As Integer
			Private _ZipCode As Integer
			Private _City As Integer
			Private _Region As Integer
			Private _Country As Integer
			Private _AddressTypeId As Integer
			Private _UrlAddress As Integer
			Private _ContactTypeId As Integer
			Private _Created As Integer
			Private _CreatedBy As Integer
			Private _CreatedBy_Name As Integer
			Private _LastEdited As Integer
			Private _LastEditedBy As Integer
			Private _LastEditedBy_Name As Integer
			Private _CustomData As Integer
			Private _Account As Integer
			Private _SynchronizeSource As Integer
			Private _SynchronizeIdentifier As Integer
			Private _Position As Integer
			Private _FirstLetter As Integer

		End Class

#End Region

	End Class

End Namespace

' Maps SQL Server stored-procedure results onto address-book Person and Company objects for the
' database provider's Contact class. The two _DR functions here each open their own connection,
' run a stored procedure and return an open SqlDataReader. The reader owns that connection through
' CommandBehavior.CloseConnection, so the caller must close it. LoadChildrenForExplorer and
' LoadFiltered share one flow: fetch the explorer view's column information, wrap the reader in a
' typed row class, and build a Person or Company per row by TableId. Each object's columns are
' copied with the matching FillProperties overload, the optional custom-property pass runs, the
' reader is closed, and EnsureParentCompaniesAreLoaded is called on the list. The FillProperties
' overloads here also build the primary address, email and phone from the same row when their ids
' are above zero.
Imports GartaNia.Fundamentals.Enums.Designer
Imports GartaNia.Fundamentals.Model.AddressBook
Imports GartaNia.Fundamentals.Model.Explorers
Imports GartaNia.Fundamentals.Model.MetaForms
Imports Microsoft.Data.SqlClient

Namespace Model.Providers.Database

    Partial Public Class Contact
        Inherits GartaNia.Fundamentals.Model.Providers.AddressBook.Contact

#Region "Search"

#Region "Private methods"
        ''' <summary>
        ''' Copies one search row onto an already constructed Person or Company. The caller must
        ''' create the concrete type first. The CVR/Punit and name/CPR branches test the runtime
        ''' type, and the child address, email and phone objects take their TableId from ObjectData
        ''' rather than from the row.
        ''' </summary>
        Private Sub FillProperties(ObjectData As GartaNia.Fundamentals.Model.AddressBook.Contact, dr As Contact.ContactSearch)
            ObjectData.ContactId = dr.ContactId
            ObjectData.DisplayName = dr.DisplayName
            ObjectData.UrlAddress = dr.UrlAddress
            ObjectData.ContactTypeId = dr.ContactTypeId
            ObjectData.Created = dr.Created
            ObjectData.CreatedBy = dr.CreatedBy
            ObjectData.CreatedBy_Name = dr.CreatedBy_Name
            ' Display names for creator and last editor come from two UserInformation.LoadById
            ' calls per row, using Provider with the id and name columns, so mapping N rows makes
            ' 2N such lookups.
            ObjectData.CreatedBy_DisplayName = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Me.Provider, dr.CreatedBy, dr.CreatedBy_Name).DisplayName
            ObjectData.LastEdited = dr.LastEdited
            ObjectData.LastEditedBy = dr.LastEditedBy
            ObjectData.LastEditedBy_Name = dr.LastEditedBy_Name
            ObjectData.LastEditedBy_DisplayName = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Me.Provider, dr.LastEditedBy, dr.LastEditedBy_Name).DisplayName
            ObjectData.Account = dr.Account
            ObjectData.SynchronizeSource = dr.SynchronizeSource
            ObjectData.SynchronizeIdentifier = dr.SynchronizeIdentifier
            ObjectData.HasNotes = dr.HasNotes
            ObjectData.IsShortcut = dr.IsShortcut
            ObjectData.ShortcutParentTableId = dr.ShortcutParentTableId
            ObjectData.ShortcutParentContactId = dr.ShortcutParentContactId
            ObjectData.Disabled = dr.Disabled
            ObjectData.FirstLetter = dr.FirstLetter
            ObjectData.ParentId = dr.ParentContactId
            ObjectData.IsPrimary = dr.IsPrimary
            ObjectData.CustomData = dr.CustomData

            ObjectData.HasChildren = dr.HasChildren

            ' The two type checks are independent, so an object that is neither Company nor Person
            ' still gets the common fields above but none of these.
            If TypeOf (ObjectData) Is GartaNia.Fundamentals.Model.AddressBook.Company Then
                CType(ObjectData, GartaNia.Fundamentals.Model.AddressBook.Company).CVR = dr.CVR
                CType(ObjectData, GartaNia.Fundamentals.Model.AddressBook.Company).Punit = dr.Punit
            End If

            If TypeOf (ObjectData) Is GartaNia.Fundamentals.Model.AddressBook.Person Then
                CType(ObjectData, GartaNia.Fundamentals.Model.AddressBook.Person).FirstName = dr.FirstName
                CType(ObjectData, GartaNia.Fundamentals.Model.AddressBook.Person).LastName = dr.LastName
                CType(ObjectData, GartaNia.Fundamentals.Model.AddressBook.Person).Position = dr.Position
                CType(ObjectData, GartaNia.Fundamentals.Model.AddressBook.Person).CPR = dr.CPR
            End If

            'Primary address
            If dr.AddressId > 0 Then
                ' Only rows with AddressId above zero produce a primary address; for 0 the
                ' PrimaryAddress property is left as the new object had it. The address is marked
                ' Primary and linked back to the contact through RecordId = ContactId and the
                ' object's TableId.
                Dim address = New GartaNia.Fundamentals.Model.Users.Address(DatabaseProvider)
                address.AddressId = dr.AddressId
                address.AddressTypeId = dr.AddressTypeId
                address.City = dr.City
                address.Region = dr.Region
                address.Country = dr.Country
                address.Primary = True
                address.RecordId = dr.ContactId
                address.Street = dr.Street
                address.TableId = ObjectData.TableId
                address.ZipCode = dr.ZipCode

                ObjectData.PrimaryAddress = address

            End If

            'Primary email address
            If dr.EmailAddressId > 0 Then
                ' Same rule for email: an EmailAddressId above zero builds the primary email from
                ' the row's Email and EmailTypeId columns, linked by ContactId and TableId.
                Dim email = New GartaNia.Fundamentals.Model.Users.EmailAddress(DatabaseProvider)
                email.Address = dr.Email
                email.EmailAddressTypeId = dr.EmailTypeId
                email.EmailAddressId = dr.EmailAddressId
                email.Primary = True
                email.RecordId = dr.ContactId
                email.TableId = ObjectData.TableId

                ObjectData.PrimaryEmailAddress = email

            End If

            'Primary phone
            If dr.PhoneId > 0 Then
                ' A PhoneId above zero builds the primary phone from the row's number and type,
                ' linked to the contact the same way.
                Dim phone = New GartaNia.Fundamentals.Model.Users.Phone(DatabaseProvider)
                phone.PhoneId = dr.PhoneId
                phone.PhoneNumber = dr.PhoneNumber
                phone.PhoneTypeId = dr.PhoneTypeId
                phone.RecordId = dr.ContactId
                phone.TableId = ObjectData.TableId

                ObjectData.PrimaryPhoneNumber = phone

            End If
        End Sub

        ''' <summary>
        ''' Same mapping for rows of the ContactLoadByContactTypeId_LastEdited reader, but with a
        ''' smaller column set. There are no HasNotes, shortcut, Disabled, ParentId, IsPrimary or
        ''' HasChildren fields, no Company fields and no CPR, so those properties keep whatever the
        ''' new object already held.
        ''' </summary>
        Private Sub FillProperties(ObjectData As GartaNia.Fundamentals.Model.AddressBook.Contact, dr As Contact.ContactLoadByContactTypeId_LastEdited)
            ObjectData.ContactId = dr.ContactId
            ObjectData.DisplayName = dr.DisplayName
            ObjectData.UrlAddress = dr.UrlAddress
            ObjectData.ContactTypeId = dr.ContactTypeId
            ObjectData.Created = dr.Created
            ObjectData.CreatedBy = dr.CreatedBy
            ObjectData.CreatedBy_Name = dr.CreatedBy_Name
            ' As in the search overload, creator and editor display names each cost one LoadById
            ' call per row.
            ObjectData.CreatedBy_DisplayName = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Me.Provider, dr.CreatedBy, dr.CreatedBy_Name).DisplayName
            ObjectData.LastEdited = dr.LastEdited
            ObjectData.LastEditedBy = dr.LastEditedBy
            ObjectData.LastEditedBy_Name = dr.LastEditedBy_Name
            ObjectData.LastEditedBy_DisplayName = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Me.Provider, dr.LastEditedBy, dr.LastEditedBy_Name).DisplayName
            ObjectData.CustomData = dr.CustomData
            ObjectData.Account = dr.Account
            ObjectData.SynchronizeSource = dr.SynchronizeSource
            ObjectData.SynchronizeIdentifier = dr.SynchronizeIdentifier
            ObjectData.FirstLetter = dr.FirstLetter

            If TypeOf (ObjectData) Is GartaNia.Fundamentals.Model.AddressBook.Person Then
                CType(ObjectData, GartaNia.Fundamentals.Model.AddressBook.Person).FirstName = dr.FirstName
                CType(ObjectData, GartaNia.Fundamentals.Model.AddressBook.Person).LastName = dr.LastName
                CType(ObjectData, GartaNia.Fundamentals.Model.AddressBook.Person).Position = dr.Position
            End If

            'Primary address
            If dr.AddressId > 0 Then
                ' Primary address, email and phone are built exactly as in the search overload,
                ' each only when its id column is above zero.
                Dim address = New GartaNia.Fundamentals.Model.Users.Address(DatabaseProvider)
                address.AddressId = dr.AddressId
                address.AddressTypeId = dr.AddressTypeId
                address.City = dr.City
                address.Region = dr.Region
                address.Country = dr.Country
                address.Primary = True
                address.RecordId = dr.ContactId
                address.Street = dr.Street
                address.TableId = ObjectData.TableId
                address.ZipCode = dr.ZipCode

                ObjectData.PrimaryAddress = address

            End If

            'Primary email address
            If dr.EmailAddressId > 0 Then
                Dim email = New GartaNia.Fundamentals.Model.Users.EmailAddress(DatabaseProvider)
                email.Address = dr.Email
                email.EmailAddressTypeId = dr.EmailTypeId
                email.EmailAddressId = dr.EmailAddressId
                email.Primary = True
                email.RecordId = dr.ContactId
                email.TableId = ObjectData.TableId

                ObjectData.PrimaryEmailAddress = email

            End If

            'Primary phone
            If dr.PhoneId > 0 Then
                Dim phone = New GartaNia.Fundamentals.Model.Users.Phone(DatabaseProvider)
                phone.PhoneId = dr.PhoneId
                phone.PhoneNumber = dr.PhoneNumber
                phone.PhoneTypeId = dr.PhoneTypeId
                phone.RecordId = dr.ContactId
                phone.TableId = ObjectData.TableId

                ObjectData.PrimaryPhoneNumber = phone

            End If
        End Sub

        ''' <summary>
        ''' Opens a reader on the dtSearch_SearchContact stored procedure with the search options as
        ''' parameters and hands the open reader to the caller, who is responsible for closing it.
        ''' </summary>
        Private Function ContactSearch_DR(recordIdString As String, query As String, systemQuery As String, tableId As Enums.TableId, loadRelatedContacts As Boolean, bothWays As Boolean, checkPermissions As Boolean, canViewDisabledContacts As Boolean,
                                        usePhoneticSearch As Boolean, searchSource As GartaNia.Fundamentals.Model.AddressBook.Contact.SearchSource, searchPreferences As GartaNia.Fundamentals.Model.Preferences.AddressBookSearchUserPreferences, explorerViewType As Enums.AB_ExplorerViewType, cvrString As String, cprString As String, onlyWithGeometry As Boolean) As SqlDataReader

            Dim connection As SqlConnection = New SqlConnection(DatabaseProvider.ConnectionString)
            Dim command As SqlCommand = New SqlCommand("dtSearch_SearchContact", connection)

            command.Parameters.Add("@RecordIdString", SqlDbType.NVarChar).Value = recordIdString
            ' Query is declared with size 4000, while SystemQuery uses size -1, which ADO.NET maps
            ' to nvarchar(max).
            command.Parameters.Add("@Query", SqlDbType.NVarChar, 4000).Value = query
            command.Parameters.Add("@SystemQuery", SqlDbType.NVarChar, -1).Value = systemQuery
            ' @top is fixed at 100 here; callers have no argument to change it.
            command.Parameters.Add("@top", SqlDbType.Int).Value = 100
            ' The current user's id comes from DatabaseProvider, not from the arguments.
            command.Parameters.Add("@userId", SqlDbType.Int).Value = DatabaseProvider.UserId
            command.Parameters.Add("@TableId", SqlDbType.Int).Value = tableId
            command.Parameters.Add("@LoadRelatedContacts", SqlDbType.Bit).Value = loadRelatedContacts
            command.Parameters.Add("@bothWays", SqlDbType.Bit).Value = bothWays
            command.Parameters.Add("@CheckPermissions", SqlDbType.Bit).Value = checkPermissions
            command.Parameters.Add("@UsePhonetic", SqlDbType.Bit).Value = usePhoneticSearch
            command.Parameters.Add("@SearchSource", SqlDbType.Int).Value = searchSource
            ' Preferences travel as an XML string; a Nothing searchPreferences throws a
            ' NullReferenceException here, before any connection is opened.
            command.Parameters.Add("@SearchPreferences", SqlDbType.NVarChar).Value = searchPreferences.ToXmlString
            command.Parameters.Add("@ExplorerViewType", SqlDbType.Int).Value = CInt(explorerViewType)
            command.Parameters.Add("@cvrString", SqlDbType.NVarChar, 50).Value = cvrString
            command.Parameters.Add("@cprString", SqlDbType.NVarChar, 50).Value = cprString
            command.Parameters.Add("@OnlyWithGeometry", SqlDbType.Bit).Value = onlyWithGeometry

            command.CommandType = CommandType.StoredProcedure

            ' Debug:
            Try
                ' Parameter tracing is optional diagnostics gated by Debug_CheckExistsDebugFile.
                ' The empty Catch means any failure in the check or the tracing is ignored and the
                ' search still runs.
                If Global.GartaNia.Fundamentals.Model.General.Debug_CheckExistsDebugFile("DEBUG_111219.txt") Then
                    Global.GartaNia.Fundamentals.Model.General.SQLCommand_TrackParameters(command)
                End If
            Catch ex As Exception
            End Try

            connection.Open()

            Dim dr As SqlDataReader
            Try
                ' CommandBehavior.CloseConnection ties the connection's lifetime to the reader:
                ' closing the reader closes the connection, so nothing else needs to dispose it on
                ' success.
                dr = command.ExecuteReader(CommandBehavior.CloseConnection)
            Catch
                ' If ExecuteReader throws, no reader owns the connection yet, so it is disposed
                ' here and the bare Throw rethrows the original exception with its stack intact.
                connection.Dispose()
                Throw
            End Try

            ' Assigning to the function name sets the return value; the reader is returned open
            ' and positioned before its first row.
            ContactSearch_DR = dr

        End Function

#End Region

        ''' <summary>
        ''' Loads the children data reader of the specified contact
        ''' </summary>
        Public Overrides Function LoadChildrenForExplorer(contactId As Integer,
                                                  explorerViewType As Enums.AB_ExplorerViewType,
                                                  explorerViewId As Integer,
                                                  loadEmailAddresses As Boolean,
                                                  dateFormat As String, timeFormat As String,
                                                  localOffsetHoursSummer As Integer,
                                                  localOffsetHoursWinter As Integer,
                                                  cultureName As String) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.AddressBook.Contact)

            ' Rows whose TableId is neither Person nor Company produce no entry, so this list can
            ' end up shorter than the reader's row count.
            Dim objectList As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.AddressBook.Contact) = New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.AddressBook.Contact)()
            Dim fieldExtractorCache As FieldExtractorCache
            Dim customFields As Dictionary(Of String, GartaNia.Fundamentals.Enums.Designer.BaseFieldType)
            Dim onlyBuiltInFieldsPresent As Boolean
            Dim explorerViewColumns As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Explorers.ExplorerColumnDescriptor)
            Dim sortingColumns As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Explorers.ExplorerColumnDescriptor)
            Dim explorerViewCustomColumns As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Explorers.ExplorerColumnDescriptor)
            Dim explorerViewRowCount As Integer
            Dim viewFields As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.MetaForms.Field) = Nothing
            Dim viewBuiltInFields As GartaNiaObjectList(Of GartaNia.Fundamentals.Enums.Designer.BuiltInField) = Nothing

            ' These collections start empty and are filled through the arguments of
            ' GetExplorerViewInformation below; explorerViewColumns later decides whether the
            ' custom-property pass runs.
            customFields = New System.Collections.Generic.Dictionary(Of String, GartaNia.Fundamentals.Enums.Designer.BaseFieldType)
            explorerViewColumns = New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Explorers.ExplorerColumnDescriptor)
            sortingColumns = New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Explorers.ExplorerColumnDescriptor)
            explorerViewCustomColumns = New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Explorers.ExplorerColumnDescriptor)

            'We need all explorer view columns and to be able to check if we need custom properties for every record
            'Only Related Contacts explorer view may have custom columns and address columns. Search explorer view may have columns from extended tables.
            OrganizationHierachy.GetExplorerViewInformation(DatabaseProvider, explorerViewId, explorerViewColumns, sortingColumns, customFields, onlyBuiltInFieldsPresent, explorerViewRowCount,
                                                            viewFields, viewBuiltInFields,
                                                            False)

            ' Declared outside the Try so the Finally can close the reader even if reading,
            ' mapping or the custom-property step throws.
            Dim dr As ContactLoadChildrenForExplorer
            Try

                ' The raw reader comes from ContactLoadChildrenForExplorer_DR below, which opens
                ' its own connection for this one call.
                dr = New ContactLoadChildrenForExplorer(ContactLoadChildrenForExplorer_DR(contactId, explorerViewType))
                While dr.Read()

                    Dim concreteObject As GartaNia.Fundamentals.Model.AddressBook.Contact = Nothing

                    ' The row's TableId decides the concrete type. Person and Company rows get
                    ' their own class; any other value leaves concreteObject Nothing and the row
                    ' is skipped.
                    Select Case CType(dr.TableId, Enums.TableId)

                        Case Enums.TableId.Person
                            concreteObject = New GartaNia.Fundamentals.Model.AddressBook.Person(DatabaseProvider)

                        Case Enums.TableId.Company
                            concreteObject = New GartaNia.Fundamentals.Model.AddressBook.Company(DatabaseProvider)

                    End Select

                    If concreteObject IsNot Nothing Then

                        ' The ContactLoadChildrenForExplorer overload of FillProperties is chosen
                        ' by the type of dr.
                        FillProperties(concreteObject, dr)
                        ' Only when loadEmailAddresses is set, the EmailAddresses list is cleared
                        ' and then read back through the property, so its getter runs once for
                        ' every contact added.
                        If loadEmailAddresses Then
                            concreteObject.EmailAddresses = Nothing
                            Dim emailsTemp As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Users.EmailAddress) = concreteObject.EmailAddresses
                        End If
                        objectList.Add(concreteObject)

                    End If
                End While

                'Custom properties
                If explorerViewColumns IsNot Nothing AndAlso explorerViewColumns.Count > 0 Then
                    ' Runs only when the view defines columns. The asynchronous custom-property
                    ' pass is awaited synchronously with GetAwaiter().GetResult(), which blocks
                    ' this thread and rethrows the task's exception directly rather than as an
                    ' AggregateException. Because it runs inside the Try, the reader is still
                    ' closed if it fails.
                    ContactCustomPropertiesRunAsync(objectList, explorerViewColumns, customFields, onlyBuiltInFieldsPresent, dateFormat, timeFormat, explorerViewRowCount,
                                                    localOffsetHoursSummer, localOffsetHoursWinter, cultureName, fieldExtractorCache).GetAwaiter().GetResult()

                End If

            Finally
                ' dr is still Nothing if the reader could not be opened, hence the check.
                If dr IsNot Nothing Then dr.Close()
            End Try

            'Ensure that if child is part of a multi-membership chain, which includes a disabled company, then the
            'disabled company is loaded and added to the children object list
            EnsureParentCompaniesAreLoaded(objectList)

            Return objectList

        End Function

        ''' <summary>
        ''' Opens a reader on the Contact_LoadChildrenForExplorer stored procedure for one parent
        ''' contact and the current user. It follows the same ownership pattern as ContactSearch_DR:
        ''' the caller closes the returned reader, and that closes the connection.
        ''' </summary>
        Private Function ContactLoadChildrenForExplorer_DR(contactId As Integer,
                                                           explorerViewType As Enums.AB_ExplorerViewType) As SqlDataReader

            Dim connection As SqlConnection = New SqlConnection(DatabaseProvider.ConnectionString)
            Dim command As SqlCommand = New SqlCommand("Contact_LoadChildrenForExplorer", connection)

            command.Parameters.Add("@ContactId", SqlDbType.Int).Value = contactId
            command.Parameters.Add("@userId", SqlDbType.Int).Value = DatabaseProvider.UserId
            command.Parameters.Add("@AB_view_type", SqlDbType.Bit).Value = explorerViewType
            command.CommandType = CommandType.StoredProcedure

            connection.Open()

            Dim dr As SqlDataReader
            Try
                ' On success the reader owns the connection through CloseConnection; on failure
                ' the Catch disposes it and rethrows.
                dr = command.ExecuteReader(CommandBehavior.CloseConnection)
            Catch
                connection.Dispose()
                Throw
            End Try

            ContactLoadChildrenForExplorer_DR = dr

        End Function

        ''' <summary>
        ''' Mapping for explorer child rows; it is the only overload here that sets HasShortcut.
        ''' CPR, CVR and Punit are copied only when the row holds a value, so an empty CPR or CVR,
        ''' or a Punit of 0 or less, keeps the value the new object already had.
        ''' </summary>
        Private Sub FillProperties(ObjectData As GartaNia.Fundamentals.Model.AddressBook.Contact, dr As Contact.ContactLoadChildrenForExplorer)
            ObjectData.ContactId = dr.ContactId
            ObjectData.DisplayName = dr.DisplayName
            ObjectData.UrlAddress = dr.UrlAddress
            ObjectData.ContactTypeId = dr.ContactTypeId
            ObjectData.Created = dr.Created
            ObjectData.CreatedBy = dr.CreatedBy
            ObjectData.CreatedBy_Name = dr.CreatedBy_Name
            ObjectData.CreatedBy_DisplayName = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Me.Provider, dr.CreatedBy, dr.CreatedBy_Name).DisplayName
            ObjectData.LastEdited = dr.LastEdited
            ObjectData.LastEditedBy = dr.LastEditedBy
            ObjectData.LastEditedBy_Name = dr.LastEditedBy_Name
            ObjectData.LastEditedBy_DisplayName = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Me.Provider, dr.LastEditedBy, dr.LastEditedBy_Name).DisplayName
            ObjectData.CustomData = ""
            ObjectData.Account = dr.Account
            ObjectData.SynchronizeSource = dr.SynchronizeSource
            ObjectData.SynchronizeIdentifier = dr.SynchronizeIdentifier
            ObjectData.HasNotes = dr.HasNotes
            ObjectData.IsShortcut = dr.IsShortcut
            ObjectData.ShortcutParentTableId = dr.ShortcutParentTableId
            ObjectData.ShortcutParentContactId = dr.ShortcutParentContactId
            ObjectData.Disabled = dr.Disabled
            ObjectData.FirstLetter = dr.FirstLetter
            ObjectData.HasShortcut = dr.HasShortcut
            ObjectData.ParentId = dr.ParentContactId
            ObjectData.IsPrimary = dr.IsPrimary
            ObjectData.CustomData = dr.CustomData

            ObjectData.HasChildren = dr.HasChildren

            If TypeOf (ObjectData) Is GartaNia.Fundamentals.Model.AddressBook.Person Then
                CType(ObjectData, GartaNia.Fundamentals.Model.AddressBook.Person).FirstName = dr.FirstName
                CType(ObjectData, GartaNia.Fundamentals.Model.AddressBook.Person).LastName = dr.LastName
                CType(ObjectData, GartaNia.Fundamentals.Model.AddressBook.Person).Position = dr.Position
                If Not String.IsNullOrEmpty(dr.CPR) Then
                    CType(ObjectData, GartaNia.Fundamentals.Model.AddressBook.Person).CPR = dr.CPR
                End If
            End If

            If TypeOf (ObjectData) Is GartaNia.Fundamentals.Model.AddressBook.Company Then
                If Not String.IsNullOrEmpty(dr.CVR) Then
                    CType(ObjectData, GartaNia.Fundamentals.Model.AddressBook.Company).CVR = dr.CVR
                End If
                If dr.Punit > 0 Then
                    CType(ObjectData, GartaNia.Fundamentals.Model.AddressBook.Company).Punit = dr.Punit
                End If
            End If

            'Primary address
            If dr.AddressId > 0 Then
                ' Primary address, email and phone follow the same id-above-zero rule as the other
                ' overloads.
                Dim address = New GartaNia.Fundamentals.Model.Users.Address(DatabaseProvider)
                address.AddressId = dr.AddressId
                address.AddressTypeId = dr.AddressTypeId
                address.City = dr.City
                address.Region = dr.Region
                address.Country = dr.Country
                address.Primary = True
                address.RecordId = dr.ContactId
                address.Street = dr.Street
                address.TableId = ObjectData.TableId
                address.ZipCode = dr.ZipCode

                ObjectData.PrimaryAddress = address

            End If

            'Primary email address
            If dr.EmailAddressId > 0 Then
                Dim email = New GartaNia.Fundamentals.Model.Users.EmailAddress(DatabaseProvider)
                email.Address = dr.Email
                email.EmailAddressTypeId = dr.EmailTypeId
                email.EmailAddressId = dr.EmailAddressId
                email.Primary = True
                email.RecordId = dr.ContactId
                email.TableId = ObjectData.TableId

                ObjectData.PrimaryEmailAddress = email

            End If

            'Primary phone
            If dr.PhoneId > 0 Then
                Dim phone = New GartaNia.Fundamentals.Model.Users.Phone(DatabaseProvider)
                phone.PhoneId = dr.PhoneId
                phone.PhoneNumber = dr.PhoneNumber
                phone.PhoneTypeId = dr.PhoneTypeId
                phone.RecordId = dr.ContactId
                phone.TableId = ObjectData.TableId

                ObjectData.PrimaryPhoneNumber = phone

            End If
        End Sub

        ''' <summary>
        ''' Loads contacts through ContactLoadFiltered_DR and then filters rows in code, dropping
        ''' disabled rows the caller may not see and rows outside searchStrongTableIdFilter.
        ''' Surviving Person and Company rows are mapped and may get email addresses and custom
        ''' properties. The list is then passed to EnsureParentCompaniesAreLoaded.
        ''' </summary>
        Public Overrides Function LoadFiltered(tableId As Enums.TableId, contactTypeId As Integer, letter As String, additionalContactId As Integer,
                                               ByRef totalContactsInList As Integer, ByRef totalContactsInLetter As Integer, ByRef visibleContactsInList As Integer, ByRef visibleContactsInLetter As Integer,
                                               getNextCount As Integer, loadEmailAddresses As Boolean, bothWays As Boolean, canViewDisabledContacts As Boolean, explorerViewType As Enums.AB_ExplorerViewType,
                                               explorerViewId As Integer, dateFormat As String, timeFormat As String,
                                               localOffsetHoursSummer As Integer,
                                               localOffsetHoursWinter As Integer,
                                               cultureName As String,
                                               searchStrongTableIdFilter As GartaNia.Fundamentals.Model.AddressBook.Contact.SearchStrongTableIdFilter, maxCountInResult As Integer) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.AddressBook.Contact)

            Dim objectList As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.AddressBook.Contact) = New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.AddressBook.Contact)()
            ' debugString is handed to ContactLoadFiltered_DR and later written into the debug
            ' trace text.
            Dim debugString As String = String.Empty
            Dim fieldExtractorCache As FieldExtractorCache
            Dim customFields As Dictionary(Of String, GartaNia.Fundamentals.Enums.Designer.BaseFieldType)
            Dim onlyBuiltInFieldsPresent As Boolean
            Dim explorerViewColumns As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Explorers.ExplorerColumnDescriptor)
            Dim sortingColumns As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Explorers.ExplorerColumnDescriptor)
            Dim explorerViewCustomColumns As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Explorers.ExplorerColumnDescriptor)
            Dim explorerViewRowCount As Integer
            Dim viewFields As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.MetaForms.Field) = Nothing
            Dim viewBuiltInFields As GartaNiaObjectList(Of GartaNia.Fundamentals.Enums.Designer.BuiltInField) = Nothing

            customFields = New System.Collections.Generic.Dictionary(Of String, GartaNia.Fundamentals.Enums.Designer.BaseFieldType)
            explorerViewColumns = New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Explorers.ExplorerColumnDescriptor)
            sortingColumns = New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Explorers.ExplorerColumnDescriptor)
            explorerViewCustomColumns = New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Explorers.ExplorerColumnDescriptor)

            'We need all explorer view columns and to be able to check if we need custom properties for every record
            'Only Related Contacts explorer view may have custom columns and address columns. Search explorer view may have columns from extended tables.
            OrganizationHierachy.GetExplorerViewInformation(DatabaseProvider, explorerViewId, explorerViewColumns, sortingColumns, customFields, onlyBuiltInFieldsPresent, explorerViewRowCount,
                                                            viewFields, viewBuiltInFields,
                                                            False)
            ' Declared outside the Try so the Finally can close it whatever happens while reading.
            Dim dr As ContactLoadFiltered
            Try
                ' The four count arguments are this method's ByRef parameters and go straight
                ' through to ContactLoadFiltered_DR together with debugString and
                ' maxCountInResult.
                dr = New ContactLoadFiltered(ContactLoadFiltered_DR(tableId, contactTypeId, letter, additionalContactId, totalContactsInList, totalContactsInLetter, visibleContactsInList,
                                                                    visibleContactsInLetter, getNextCount, bothWays, canViewDisabledContacts, explorerViewType, debugString, maxCountInResult))
                While dr.Read()

                    ' And does not short-circuit, so dr.Disabled is read for every row. A row is
                    ' dropped only when the caller may not view disabled contacts and the row is
                    ' disabled. Example: canViewDisabledContacts = False with Disabled = True
                    ' skips the row, while with canViewDisabledContacts = True every row passes
                    ' this check.
                    If Not canViewDisabledContacts And dr.Disabled Then
                        Continue While
                    End If

                    ' Company keeps only Company rows, Person keeps only Person rows, and any
                    ' other filter value lets every row through to the type switch below. Example:
                    ' with the Person filter, a Company row falls into Case Else and Continue
                    ' While skips it before any object is built.
                    Select Case searchStrongTableIdFilter
                        Case GartaNia.Fundamentals.Model.AddressBook.Contact.SearchStrongTableIdFilter.Company
                            Select Case CType(dr.TableId, Enums.TableId)
                                Case Enums.TableId.Company
                                    ' Do nothing

                                Case Else
                                    Continue While

                            End Select

                        Case GartaNia.Fundamentals.Model.AddressBook.Contact.SearchStrongTableIdFilter.Person
                            Select Case CType(dr.TableId, Enums.TableId)
                                Case Enums.TableId.Person
                                    ' Do nothing

                                Case Else
                                    Continue While

                            End Select
                    End Select

                    Dim concreteObject As GartaNia.Fundamentals.Model.AddressBook.Contact = Nothing

                    ' Same type switch as in LoadChildrenForExplorer; rows of other tables yield
                    ' no object.
                    Select Case CType(dr.TableId, Enums.TableId)

                        Case Enums.TableId.Person
                            concreteObject = New GartaNia.Fundamentals.Model.AddressBook.Person(DatabaseProvider)

                        Case Enums.TableId.Company
                            concreteObject = New GartaNia.Fundamentals.Model.AddressBook.Company(DatabaseProvider)

                    End Select

                    If concreteObject IsNot Nothing Then

                        ' The ContactLoadFiltered overload of FillProperties is chosen by the type
                        ' of dr.
                        FillProperties(concreteObject, dr)
                        ' As in LoadChildrenForExplorer, the EmailAddresses list is cleared and
                        ' read back through the property only when requested.
                        If loadEmailAddresses Then
                            concreteObject.EmailAddresses = Nothing
                            Dim emailsTemp As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Users.EmailAddress) = concreteObject.EmailAddresses
                        End If

                        objectList.Add(concreteObject)

                    End If
                End While

                'Custom properties
                If explorerViewColumns IsNot Nothing AndAlso explorerViewColumns.Count > 0 Then
                    ' Same blocking custom-property pass as in LoadChildrenForExplorer. The extra
                    ' parentheses make objectList an expression, so if that parameter were ByRef
                    ' the method would get its own copy of the reference and could not replace the
                    ' caller's variable.
                    ContactCustomPropertiesRunAsync((objectList), explorerViewColumns, customFields, onlyBuiltInFieldsPresent, dateFormat, timeFormat, explorerViewRowCount,
                                                     localOffsetHoursSummer, localOffsetHoursWinter, cultureName, fieldExtractorCache).GetAwaiter().GetResult()
                End If

            Finally
                ' Closes the reader whether or not mapping succeeded; dr is Nothing only if
                ' opening it failed.
                If dr IsNot Nothing Then dr.Close()
            End Try

            'Ensure that if child is part of a multi-membership chain, which includes a disabled company, then the
            'disabled company is loaded and added to the children object list
            EnsureParentCompaniesAreLoaded(objectList)

            ' Debug:
            Try
                ' Diagnostics only: when the debug check passes, the final list after
                ' EnsureParentCompaniesAreLoaded is counted by table type. Example: 3 Person and 2
                ' Company objects give "contacts: 5 (companies: 2, persons: 3)".
                If Global.GartaNia.Fundamentals.Model.General.Debug_CheckExistsDebugFile("DEBUG_111219.txt") Then
                    Dim countContacts As Integer = 0
                    Dim countCompanies As Integer = 0
                    Dim countPersons As Integer = 0

                    If objectList IsNot Nothing Then
                        countContacts = objectList.Count
                        For Each contactItem As GartaNia.Fundamentals.Model.AddressBook.Contact In objectList
                            If contactItem IsNot Nothing Then
                                ' Entries that are Nothing or belong to another table still count
                                ' towards the total from objectList.Count but not towards
                                ' companies or persons.
                                Select Case contactItem.TableId
                                    Case Enums.TableId.Company
                                        countCompanies += 1
                                    Case Enums.TableId.Person
                                        countPersons += 1
                                End Select
                            End If
                        Next
                    End If

                    ' The trace combines the counts, the debugString passed to
                    ' ContactLoadFiltered_DR and the four ByRef totals as they stand after the
                    ' call. The empty Catch keeps a tracing failure from affecting the returned
                    ' list.
                    Global.GartaNia.Fundamentals.Model.General.Debug_CheckExistsDebugFileAndTrackToIt(String.Format("Result of +++ LoadFiltered +++: {0}", countContacts.ToString) + vbNewLine +
                                                        debugString + vbNewLine +
                                                        String.Format("contacts: {0} (companies: {1}, persons: {2})", countContacts.ToString, countCompanies.ToString, countPersons.ToString) + vbNewLine +
                                                        String.Format("TotalContactsInList: {0}", totalContactsInList.ToString) + vbNewLine +
                                                        String.Format("TotalContactsInLetter: {0}", totalContactsInLetter.ToString) + vbNewLine +
                                                        String.Format("VisibleContactsInList: {0}", visibleContactsInList.ToString) + vbNewLine +
                                                        String.Format("VisibleContactsInLetter: {0}", visibleContactsInLetter.ToString), "DEBUG_111219.txt")
                End If
            Catch ex As Exception
            End Try

            Return objectList

        End Function

#End Region

    End Class

End Namespace

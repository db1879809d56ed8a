' Loads address-book contacts from SQL Server through stored procedures and maps each row onto a
' Person or Company object. Most public loaders call a private _DR helper that opens a connection,
' runs a procedure and returns a SqlDataReader opened with CommandBehavior.CloseConnection. The
' loader wraps that reader in a typed reader class, picks the object type from the row's TableId
' and copies the columns with the FillProperties overload matching the reader type. The reader is
' closed in a Finally block, which also releases the connection. Some loaders then touch lazy
' collections, load conversations, write a view log entry or fill explorer view columns, while a
' license and a numeric limit derived from it are cached lazily on the instance.
Imports Microsoft.Data.SqlClient
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Setting
Imports GartaNia.Fundamentals.Model.Log
Imports GartaNia.Fundamentals.Model.Explorers
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Enums.Designer

Namespace Model.Providers.Database
    Partial Public Class Contact
        Inherits GartaNia.Fundamentals.Model.Providers.AddressBook.Contact
        Private Const ContactTypeListMaxLength As Integer = 1000
        ''' <summary>
        ''' Cached license, Nothing until the License property is first read; after a successful
        ''' load it is reused for the life of this provider instance.
        ''' </summary>
        Private _License As GartaNia.Fundamentals.Model.License.License
        ''' <summary>
        ''' -1 marks that no limit has been set; LimitOfCountContacts replaces it with 500000 once
        ''' the license calls for the SQL Express limitation.
        ''' </summary>
        Private _LimitOfCountContacts As Integer = -1
        Private Const ContactsCustomPropertiesThreadCount As Integer = 5

        ''' <summary>
        ''' Accepts the database provider type specifically, which is the type DatabaseProvider
        ''' later casts Provider back to.
        ''' </summary>
        Sub New(provider As GartaNia.Fundamentals.Model.Providers.Database.Provider)
            MyBase.New(provider)
        End Sub

        Private ReadOnly Property DatabaseProvider() As GartaNia.Fundamentals.Model.Providers.Database.Provider
            Get
                ' CType throws InvalidCastException if Provider is not a database provider;
                ' ContactLoadByName_DR, ContactLoadByAccount_DR and ContactLoadById_DR all read
                ' their connection string through this property.
                Return CType(Me.Provider, GartaNia.Fundamentals.Model.Providers.Database.Provider)
            End Get
        End Property

        Private ReadOnly Property License() As GartaNia.Fundamentals.Model.License.License
            Get
                ' Lazy load: GetLicense runs only while the cached field is Nothing, so a Nothing
                ' result makes the next read try again.
                If _License Is Nothing Then
                    _License = GartaNia.Fundamentals.Model.License.License.GetLicense(DatabaseProvider, GartaNia.Fundamentals.Model.License.License.TypeCorrectLicenseKey.Unknown, String.Empty)
                    ' The server info is queried only when the license lacks it, so for a cached
                    ' license this query runs at most once; a Nothing license skips it entirely.
                    If _License IsNot Nothing AndAlso _License.SQLServerSystemInfo Is Nothing Then
                        _License.SQLServerSystemInfo = GartaNia.Fundamentals.Model.PerfomanceTest.SQLServerSystemInfo.GetCurrentServerInfo(DatabaseProvider)
                    End If
                End If
                Return _License
            End Get
        End Property

        Private ReadOnly Property LimitOfCountContacts() As Integer
            Get
                ' The check reruns on every read while the value is still -1. If
                ' NeedLimitationForSQLExpress returns False, the getter returns -1 and asks again
                ' next time; once it returns True the field becomes 500000 and is never checked
                ' again.
                If _LimitOfCountContacts = -1 AndAlso GartaNia.Fundamentals.Model.PerfomanceTest.SQLServerSystemInfo.NeedLimitationForSQLExpress(Me.License) Then
                    _LimitOfCountContacts = 500000
                End If
                Return _LimitOfCountContacts
            End Get
        End Property

        Public Overrides Function LoadPartsByContactTypeId(tableId As GartaNia.Fundamentals.Enums.TableId, contactTypeId As String) As GartaNia.Fundamentals.Model.GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Part.Part)
            ' Loads the contacts through Me.Provider.Contact rather than calling this instance
            ' directly, then converts them to parts with Nothing as the third argument.
            Dim contacts = Me.Provider.Contact.LoadByContactTypeId(tableId, contactTypeId)
            Return GartaNia.Fundamentals.Model.AddressBook.Contact.ConvertContactsToParts(Me.Provider, contacts, Nothing)
        End Function

#Region "LoadByName"

        ''' <summary>
        ''' Yields True only when the user-level item of the setting's drop-down value is Yes; any
        ''' other item gives False. The CType casts throw if the stored value or the item is not of
        ''' the expected type.
        ''' </summary>
        Private Function GetRemoveGarbageSorting() As Boolean
            Dim RemoveGarbageSortingName = GartaNia.Fundamentals.Model.Setting.SettingEnum.RemoveGarbageSortingName
            Dim setting = GartaNia.Fundamentals.Model.Settings.AllSettings(RemoveGarbageSortingName)
            Dim DropDownSetting = CType(setting.Value, GartaNia.Fundamentals.Model.Setting.DropDownValueNew)
            ' Indexing with TypeSetting.UserSetting selects the user-level entry of the drop-down
            ' value, not any other level it may hold.
            Dim OrderByValue = CType(DropDownSetting(GartaNia.Fundamentals.Model.Setting.TypeSetting.UserSetting), GartaNia.Fundamentals.Model.Setting.SettingDropDownItemNew)
            Return OrderByValue = SettingDropDownItemNew.Yes
        End Function

        ''' <summary>
        ''' Returns one list entry per row of Contact_LoadByName, in the order the procedure returns
        ''' them; no rows give an empty list, never Nothing.
        ''' </summary>
        Public Overrides Function LoadByName(name As String) As GartaNia.Fundamentals.Model.GartaNiaObjectList(Of GartaNia.Fundamentals.Model.AddressBook.Contact)
            Dim List As New GartaNia.Fundamentals.Model.GartaNiaObjectList(Of GartaNia.Fundamentals.Model.AddressBook.Contact)
            Dim ObjectData As GartaNia.Fundamentals.Model.AddressBook.Contact = Nothing
            Dim dr As ContactLoadByName = Nothing
            Try
                dr = New ContactLoadByName(ContactLoadByName_DR(name))
                While dr.Read
                    ' Reset per row so a row whose TableId is neither Persons nor Companies cannot
                    ' reuse the previous contact; such a row adds Nothing to the list, because the
                    ' Add below sits outside the If.
                    ObjectData = Nothing
                    Select Case dr.TableId
                        Case GartaNia.Fundamentals.Enums.TableId.Persons
                            ObjectData = New GartaNia.Fundamentals.Model.AddressBook.Person(DatabaseProvider)
                        Case GartaNia.Fundamentals.Enums.TableId.Companies
                            ObjectData = New GartaNia.Fundamentals.Model.AddressBook.Company(DatabaseProvider)
                    End Select
                    If ObjectData IsNot Nothing Then
                        FillProperties(ObjectData, dr)
                    End If
                    List.Add(ObjectData)
                End While
            Finally
                ' Closing the reader is what releases the connection opened in
                ' ContactLoadByName_DR, since that reader owns it through
                ' CommandBehavior.CloseConnection; the Finally makes this happen even when mapping
                ' a row throws.
                If dr IsNot Nothing Then
                    dr.Close()
                End If
            End Try
            Return List
        End Function
        ''' <summary>
        ''' Copies one Contact_LoadByName row onto a fresh Person or Company. Unlike the LoadById
        ''' overload it sets no Disabled, shortcut, notes, registration or validation fields, so
        ''' those keep whatever the new object starts with.
        ''' </summary>
        Private Sub FillProperties(ObjectData As GartaNia.Fundamentals.Model.AddressBook.Contact, dr As ContactLoadByName)
            ObjectData.ContactId = dr.ContactId
            ObjectData.DisplayName = dr.DisplayName
            ObjectData.UrlAddress = dr.UrlAddress
            ObjectData.ContactTypeId = dr.ContactTypeId
            ObjectData.Created = dr.Created
            ObjectData.CreatedBy = dr.CreatedBy
            ObjectData.CreatedBy_Name = dr.CreatedBy_Name
            ' Each row triggers two UserInformation lookups, one for the creator and one for the
            ' last editor, so a 50-row result means 100 lookups; the stored name is passed
            ' alongside the id.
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

            ' FirstName, LastName and Position exist only on Person, so companies skip this block.
            If TypeOf ObjectData Is GartaNia.Fundamentals.Model.AddressBook.Person Then
                CType(ObjectData, GartaNia.Fundamentals.Model.AddressBook.Person).FirstName = dr.FirstName
                CType(ObjectData, GartaNia.Fundamentals.Model.AddressBook.Person).LastName = dr.LastName
                CType(ObjectData, GartaNia.Fundamentals.Model.AddressBook.Person).Position = dr.Position
            End If

            ' An id of zero or less means the row has no primary address and PrimaryAddress is
            ' left as is; otherwise an address is built from the row's own address columns and
            ' flagged Primary.
            If dr.AddressId > 0 Then
                Dim Address = New GartaNia.Fundamentals.Model.Users.Address(DatabaseProvider)
                Address.AddressId = dr.AddressId
                Address.AddressTypeId = dr.AddressTypeId
                Address.City = dr.City
                Address.Region = dr.Region
                Address.Country = dr.Country
                Address.Primary = True
                Address.RecordId = dr.ContactId
                Address.Street = dr.Street
                ' TableId comes from the contact object, not from the row, so the child record is
                ' labelled with whatever table the new Person or Company reports; RecordId ties it
                ' to the contact id.
                Address.TableId = ObjectData.TableId
                Address.ZipCode = dr.ZipCode
                ObjectData.PrimaryAddress = Address
            End If

            ' Same rule as the address: a positive EmailAddressId is the only signal that the row
            ' carries a primary email.
            If dr.EmailAddressId > 0 Then
                Dim EMailAddress = New GartaNia.Fundamentals.Model.Users.EmailAddress(DatabaseProvider)
                EMailAddress.Address = dr.Email
                EMailAddress.EmailAddressTypeId = dr.EmailTypeId
                EMailAddress.EmailAddressId = dr.EmailAddressId
                EMailAddress.Primary = True
                EMailAddress.RecordId = dr.ContactId
                EMailAddress.TableId = ObjectData.TableId
                ObjectData.PrimaryEmailAddress = EMailAddress
            End If

            ' Same rule again: the phone is built only for a positive PhoneId, with RecordId and
            ' TableId linking it back to the contact.
            If dr.PhoneId > 0 Then
                Dim Phone = New GartaNia.Fundamentals.Model.Users.Phone(DatabaseProvider)
                Phone.PhoneId = dr.PhoneId
                Phone.PhoneNumber = dr.PhoneNumber
                Phone.PhoneTypeId = dr.PhoneTypeId
                Phone.RecordId = dr.ContactId
                Phone.TableId = ObjectData.TableId
                ObjectData.PrimaryPhoneNumber = Phone
            End If
        End Sub
        ''' <summary>
        ''' The caller owns the returned reader and must close it; closing it also closes the
        ''' connection. If ExecuteReader throws, the connection is disposed here before rethrowing
        ''' so it is not left open.
        ''' </summary>
        Private Function ContactLoadByName_DR(displayName As String) As SqlDataReader
            Dim connection As New SqlConnection(Me.DatabaseProvider.ConnectionString)
            Dim command As New SqlCommand("Contact_LoadByName", connection)
            ' The parameter is declared with size 255, so a longer search string is cut to 255
            ' characters when sent.
            command.Parameters.Add("@displayName", SqlDbType.NVarChar, 255).Value = displayName
            ' The setting is read on every search, so a change to it applies from the next call
            ' on.
            command.Parameters.Add("@RemoveGarbageSorting", SqlDbType.Bit).Value = GetRemoveGarbageSorting()
            command.CommandType = CommandType.StoredProcedure
            connection.Open()
            Dim dr As SqlDataReader
            Try
                dr = command.ExecuteReader(CommandBehavior.CloseConnection)
            Catch
                connection.Dispose()
                Throw
            End Try
            Return dr
        End Function
#End Region

#Region "LoadByAccount"
        ''' <summary>
        ''' Reads only the first row; returns Nothing when the procedure yields no row or the row's
        ''' TableId is neither Persons nor Companies.
        ''' </summary>
        Public Overrides Function LoadByAccount(account As String) As GartaNia.Fundamentals.Model.AddressBook.Contact
            Dim ObjectData As GartaNia.Fundamentals.Model.AddressBook.Contact = Nothing
            Dim dr As ContactLoadByAccount = Nothing
            Try
                dr = New ContactLoadByAccount(ContactLoadByAccount_DR(account))
                If dr.Read Then
                    Select Case dr.TableId
                        Case GartaNia.Fundamentals.Enums.TableId.Persons
                            ObjectData = New GartaNia.Fundamentals.Model.AddressBook.Person(DatabaseProvider)
                        Case GartaNia.Fundamentals.Enums.TableId.Companies
                            ObjectData = New GartaNia.Fundamentals.Model.AddressBook.Company(DatabaseProvider)
                    End Select
                    If ObjectData IsNot Nothing Then
                        FillProperties(ObjectData, dr)
                    End If
                End If
            Finally
                If dr IsNot Nothing Then
                    dr.Close()
                End If
            End Try
            Return ObjectData
        End Function
        ''' <summary>
        ''' Same mapping as the LoadByName overload, plus Disabled, which the account reader
        ''' exposes.
        ''' </summary>
        Private Sub FillProperties(ObjectData As GartaNia.Fundamentals.Model.AddressBook.Contact, dr As ContactLoadByAccount)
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
            ObjectData.CustomData = dr.CustomData
            ObjectData.Account = dr.Account
            ObjectData.SynchronizeSource = dr.SynchronizeSource
            ObjectData.SynchronizeIdentifier = dr.SynchronizeIdentifier
            ObjectData.FirstLetter = dr.FirstLetter
            ObjectData.Disabled = dr.Disabled

            If TypeOf ObjectData Is GartaNia.Fundamentals.Model.AddressBook.Person Then
                CType(ObjectData, GartaNia.Fundamentals.Model.AddressBook.Person).FirstName = dr.FirstName
                CType(ObjectData, GartaNia.Fundamentals.Model.AddressBook.Person).LastName = dr.LastName
                CType(ObjectData, GartaNia.Fundamentals.Model.AddressBook.Person).Position = dr.Position
            End If

            If dr.AddressId > 0 Then
                Dim Address = New GartaNia.Fundamentals.Model.Users.Address(DatabaseProvider)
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
                Dim EMailAddress = New GartaNia.Fundamentals.Model.Users.EmailAddress(DatabaseProvider)
                EMailAddress.Address = dr.Email
                EMailAddress.EmailAddressTypeId = dr.EmailTypeId
                EMailAddress.EmailAddressId = dr.EmailAddressId
                EMailAddress.Primary = True
                EMailAddress.RecordId = dr.ContactId
                EMailAddress.TableId = ObjectData.TableId
                ObjectData.PrimaryEmailAddress = EMailAddress
            End If

            If dr.PhoneId > 0 Then
                Dim Phone = New GartaNia.Fundamentals.Model.Users.Phone(DatabaseProvider)
                Phone.PhoneId = dr.PhoneId
                Phone.PhoneNumber = dr.PhoneNumber
                Phone.PhoneTypeId = dr.PhoneTypeId
                Phone.RecordId = dr.ContactId
                Phone.TableId = ObjectData.TableId
                ObjectData.PrimaryPhoneNumber = Phone
            End If
        End Sub
        ''' <summary>
        ''' Same ownership rule as ContactLoadByName_DR: on success the reader owns the connection,
        ''' on failure the connection is disposed and the error rethrown.
        ''' </summary>
        Private Function ContactLoadByAccount_DR(account As String) As SqlDataReader
            Dim connection As New SqlConnection(Me.DatabaseProvider.ConnectionString)
            Dim command As New SqlCommand("Contact_LoadByAccount", connection)
            command.Parameters.Add("@account", SqlDbType.NVarChar, 255).Value = account
            command.CommandType = CommandType.StoredProcedure
            connection.Open()
            Dim dr As SqlDataReader
            Try
                dr = command.ExecuteReader(CommandBehavior.CloseConnection)
            Catch
                connection.Dispose()
                Throw
            End Try
            Return dr
        End Function
#End Region

#Region "LoadById"
        ''' <summary>
        ''' Returns Nothing when Contact_LoadById yields no row or an unknown TableId. The flags add
        ''' work in this order: touching the lazy collections, loading conversations, then writing a
        ''' view log entry once the reader is closed.
        ''' </summary>
        Public Overloads Overrides Function LoadById(contactId As Integer, Optional loadAllData As Boolean = False, Optional logAction As Boolean = False, Optional loadConversations As Boolean = False) As GartaNia.Fundamentals.Model.AddressBook.Contact
            Dim ObjectData As GartaNia.Fundamentals.Model.AddressBook.Contact = Nothing
            Dim dr As ContactLoadById = Nothing
            Try
                dr = New ContactLoadById(ContactLoadById_DR(contactId))
                If dr.Read Then
                    Select Case dr.TableId
                        Case GartaNia.Fundamentals.Enums.TableId.Persons
                            ObjectData = New GartaNia.Fundamentals.Model.AddressBook.Person(DatabaseProvider)
                        Case GartaNia.Fundamentals.Enums.TableId.Companies
                            ObjectData = New GartaNia.Fundamentals.Model.AddressBook.Company(DatabaseProvider)
                    End Select
                    If ObjectData IsNot Nothing Then
                        FillProperties(ObjectData, dr)
                    End If
                    ' Reading each property into a throwaway variable runs its getter now, so
                    ' addresses, emails, phones and parts are loaded during this call rather than
                    ' on first use by the caller.
                    If loadAllData Then
                        Dim temp As Object = ObjectData.Addresses
                        temp = ObjectData.EmailAddresses
                        temp = ObjectData.Phones
                        temp = ObjectData.PartList
                    End If
                    If loadConversations Then
                        ' Conversations are looked up with TableId.Contacts as the parent kind,
                        ' whether the object is a Person or a Company.
                        ObjectData.ConversationItems = Provider.ConversationV2.LoadByParent(ObjectData.ContactId, TableId.Contacts)
                    End If
                End If
            Finally
                If dr IsNot Nothing Then
                    dr.Close()
                End If
            End Try
            ' The log entry is written only after the reader and its connection are closed, only
            ' when a contact was found and logAction is set, and it is attributed to the
            ' provider's current user.
            If ObjectData IsNot Nothing Then
                If logAction Then GartaNia.Fundamentals.Model.Log.LogEntry.Log(DatabaseProvider, ObjectData.ContactId, TableId.Contacts, DatabaseProvider.UserId, GartaNia.Fundamentals.Model.Log.LogEntry.ActionType.ViewProperties, "", "", 0)
            End If
            Return ObjectData
        End Function
        ''' <summary>
        ''' Always touches Addresses, EmailAddresses and Phones and always loads conversations, but
        ''' leaves PartList unread and writes no log; it matches LoadById(contactId, True, False,
        ''' True) except for the skipped PartList.
        ''' </summary>
        Public Function LoadByIdWithoutParts(contactId As Integer) As GartaNia.Fundamentals.Model.AddressBook.Contact
            Dim ObjectData As GartaNia.Fundamentals.Model.AddressBook.Contact = Nothing
            Dim dr As ContactLoadById = Nothing
            Try
                dr = New ContactLoadById(ContactLoadById_DR(contactId))
                If dr.Read Then
                    Select Case dr.TableId
                        Case GartaNia.Fundamentals.Enums.TableId.Persons
                            ObjectData = New GartaNia.Fundamentals.Model.AddressBook.Person(DatabaseProvider)
                        Case GartaNia.Fundamentals.Enums.TableId.Companies
                            ObjectData = New GartaNia.Fundamentals.Model.AddressBook.Company(DatabaseProvider)
                    End Select
                    If ObjectData IsNot Nothing Then
                        FillProperties(ObjectData, dr)
                    End If
                    Dim temp As Object = ObjectData.Addresses
                    temp = ObjectData.EmailAddresses
                    temp = ObjectData.Phones
                    ObjectData.ConversationItems = Provider.ConversationV2.LoadByParent(ObjectData.ContactId, TableId.Contacts)
                End If
            Finally
                If dr IsNot Nothing Then
                    dr.Close()
                End If
            End Try
            Return ObjectData
        End Function
        ''' <summary>
        ''' The richest of the three overloads: besides the shared fields it copies shortcut and
        ''' notes flags, registration numbers, validation types, modification date, localization,
        ''' language and options.
        ''' </summary>
        Private Sub FillProperties(ObjectData As GartaNia.Fundamentals.Model.AddressBook.Contact, dr As ContactLoadById)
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
            ObjectData.CustomData = dr.CustomData
            ObjectData.Account = dr.Account
            ObjectData.SynchronizeSource = dr.SynchronizeSource
            ObjectData.SynchronizeIdentifier = dr.SynchronizeIdentifier
            ObjectData.FirstLetter = dr.FirstLetter
            ObjectData.Disabled = dr.Disabled
            ' These values come from Contact_LoadById, which also receives the current user id as
            ' @userId.
            ObjectData.ShortcutContactTypeList = dr.ShortcutContactTypeList
            ObjectData.HasShortcut = dr.HasShortcut
            ObjectData.HasNotes = dr.HasNotes

            If TypeOf ObjectData Is GartaNia.Fundamentals.Model.AddressBook.Person Then
                CType(ObjectData, GartaNia.Fundamentals.Model.AddressBook.Person).FirstName = dr.FirstName
                CType(ObjectData, GartaNia.Fundamentals.Model.AddressBook.Person).LastName = dr.LastName
                CType(ObjectData, GartaNia.Fundamentals.Model.AddressBook.Person).Position = dr.Position
            End If

            If dr.AddressId > 0 Then
                Dim Address = New GartaNia.Fundamentals.Model.Users.Address(DatabaseProvider)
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
                Dim EMailAddress = New GartaNia.Fundamentals.Model.Users.EmailAddress(DatabaseProvider)
                EMailAddress.Address = dr.Email
                EMailAddress.EmailAddressTypeId = dr.EmailTypeId
                EMailAddress.EmailAddressId = dr.EmailAddressId
                EMailAddress.Primary = True
                EMailAddress.RecordId = dr.ContactId
                EMailAddress.TableId = ObjectData.TableId
                ObjectData.PrimaryEmailAddress = EMailAddress
            End If

            If dr.PhoneId > 0 Then
                Dim Phone = New GartaNia.Fundamentals.Model.Users.Phone(DatabaseProvider)
                Phone.PhoneId = dr.PhoneId
                Phone.PhoneNumber = dr.PhoneNumber
                Phone.PhoneTypeId = dr.PhoneTypeId
                Phone.RecordId = dr.ContactId
                Phone.TableId = ObjectData.TableId
                ObjectData.PrimaryPhoneNumber = Phone
            End If

            ' ObjectData is either a Person or a Company in every caller shown here, so exactly
            ' one of these two blocks runs.
            If TypeOf ObjectData Is GartaNia.Fundamentals.Model.AddressBook.Company Then
                CType(ObjectData, GartaNia.Fundamentals.Model.AddressBook.Company).CVR = dr.CVR
                CType(ObjectData, GartaNia.Fundamentals.Model.AddressBook.Company).Punit = dr.Punit
            End If
            If TypeOf ObjectData Is GartaNia.Fundamentals.Model.AddressBook.Person Then
                CType(ObjectData, GartaNia.Fundamentals.Model.AddressBook.Person).CPR = dr.CPR
                CType(ObjectData, GartaNia.Fundamentals.Model.AddressBook.Person).CPRAccepted = dr.CPRAccepted
            End If
            ObjectData.ValidationType = dr.ValidationType
            ObjectData.DigitalValidationType = dr.DigitalValidationType
            ObjectData.ModificationDate = dr.ModificationDate
            ObjectData.Localization = dr.Localization
            ' The stored language is not copied raw; it goes through CheckAndCorrectLanguage
            ' first, so the contact may hold a corrected value rather than the database value.
            ObjectData.Language = GartaNia.Signing.Signing.CheckAndCorrectLanguage(dr.Language, True, True)
            ObjectData.Options = dr.Options
        End Sub
        Private Function ContactLoadById_DR(contactId As Integer) As SqlDataReader
            Dim connection As New SqlConnection(Me.DatabaseProvider.ConnectionString)
            Dim command As New SqlCommand("Contact_LoadById", connection)
            command.Parameters.Add("@contactId", SqlDbType.Int).Value = contactId
            command.Parameters.Add("@userId", SqlDbType.Int).Value = DatabaseProvider.UserId
            command.CommandType = CommandType.StoredProcedure
            connection.Open()
            Dim dr As SqlDataReader
            Try
                dr = command.ExecuteReader(CommandBehavior.CloseConnection)
            Catch
                connection.Dispose()
                Throw
            End Try
            Return dr
        End Function
#End Region

#Region "LoadByIdWithColumnView"

        ''' <summary>
        ''' Loads the contact as LoadById does with all data and conversations, then reads the
        ''' column layout of the given explorer view and fills the contact's column values using the
        ''' given date and time formats, summer and winter offsets and culture.
        ''' </summary>
        Public Overrides Function LoadByIdWithColumnView(contactId As Integer,
                                                         explorerViewId As Integer,
                                                         dateFormat As String,
                                                         timeFormat As String,
                                                         localOffsetHoursSummer As Integer,
                                                         localOffsetHoursWinter As Integer,
                                                         cultureName As String) As GartaNia.Fundamentals.Model.AddressBook.Contact
            Dim ObjectData As GartaNia.Fundamentals.Model.AddressBook.Contact = Nothing
            Dim dr As ContactLoadById = Nothing
            Try
                dr = New ContactLoadById(ContactLoadById_DR(contactId))
                If dr.Read Then
                    Select Case dr.TableId
                        Case GartaNia.Fundamentals.Enums.TableId.Persons
                            ObjectData = New GartaNia.Fundamentals.Model.AddressBook.Person(DatabaseProvider)
                        Case GartaNia.Fundamentals.Enums.TableId.Companies
                            ObjectData = New GartaNia.Fundamentals.Model.AddressBook.Company(DatabaseProvider)
                    End Select
                    If ObjectData IsNot Nothing Then
                        FillProperties(ObjectData, dr)
                    End If
                    ' Unlike LoadById these collections, parts and conversations are loaded
                    ' unconditionally, with no flags controlling them.
                    Dim temp As Object = ObjectData.Addresses
                    temp = ObjectData.EmailAddresses
                    temp = ObjectData.Phones
                    temp = ObjectData.PartList
                    ObjectData.ConversationItems = Provider.ConversationV2.LoadByParent(ObjectData.ContactId, TableId.Contacts)
                End If
            Finally
                If dr IsNot Nothing Then
                    dr.Close()
                End If
            End Try

            ' These locals start empty or at defaults and are handed to GetExplorerViewInformation
            ' to fill in. Afterwards only the main-info column list, the custom column map, the
            ' built-in flag and the row count are passed on; the additional-info list is not used
            ' again.
            Dim onlyBuiltInFieldsPresent As Boolean = False
            Dim CustomColumn As New Dictionary(Of String, BaseFieldType)

            Dim ColumnViewColumnsListForMainInfo As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Explorers.ExplorerColumnDescriptor)()
            Dim ColumnViewColumnsListForAdditionalInfo As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Explorers.ExplorerColumnDescriptor)()
            Dim explorerViewRowCount As Integer = 0
            ' The view lookup runs after the reader is closed, so no connection from the contact
            ' query is held open during it.
            OrganizationHierachy.GetExplorerViewInformation(Me.DatabaseProvider,
                                                            explorerViewId,
                                                            ColumnViewColumnsListForMainInfo,
                                                            ColumnViewColumnsListForAdditionalInfo,
                                                            CustomColumn,
                                                            onlyBuiltInFieldsPresent,
                                                            explorerViewRowCount,
                                                            Nothing,
                                                            Nothing,
                                                            False)

            ' Starts as Nothing on each call, so no extractor cache carries over between calls of
            ' this method.
            Dim fieldExtractorCache As FieldExtractorCache = Nothing
            Me.FillCustomColumnsProperties(ObjectData,
                                           ColumnViewColumnsListForMainInfo,
                                           CustomColumn,
                                           onlyBuiltInFieldsPresent,
                                           dateFormat,
                                           timeFormat,
                                           explorerViewRowCount,
                                           localOffsetHoursSummer,
                                           localOffsetHoursWinter,
                                           cultureName,
                                           fieldExtractorCache)
            Return ObjectData
        End Function
#End Region

#Region "LoadByContactTypeIdLastEdited"

        ''' <summary>
        ''' Unlike LoadByName, a row with an unknown TableId is skipped rather than added as
        ''' Nothing, so the list holds only Persons and Companies from the last-edited query.
        ''' </summary>
        Public Overrides Function LoadByContactTypeIdLastEdited(tableId As GartaNia.Fundamentals.Enums.TableId, contactTypeId As Integer, editedAfter As DateTime) As GartaNia.Fundamentals.Model.GartaNiaObjectList(Of GartaNia.Fundamentals.Model.AddressBook.Contact)
            Dim List As New GartaNia.Fundamentals.Model.GartaNiaObjectList(Of GartaNia.Fundamentals.Model.AddressBook.Contact)
            Dim dr As ContactLoadByContactTypeId_LastEdited = Nothing
            Dim ObjectData As GartaNia.Fundamentals.Model.AddressBook.Contact = Nothing
            Try
                ' tableId, contactTypeId and editedAfter are all handed to the query helper; no
                ' filtering on them happens in this loop.
                dr = New ContactLoadByContactTypeId_LastEdited(ContactLoadByContactTypeId_LastEdited_DR(tableId, contactTypeId, editedAfter))
                While dr.Read
                    ObjectData = Nothing
                    Select Case dr.TableId
                        Case GartaNia.Fundamentals.Enums.TableId.Persons
                            ObjectData = New GartaNia.Fundamentals.Model.AddressBook.Person(DatabaseProvider)
                        Case GartaNia.Fundamentals.Enums.TableId.Companies
                            ObjectData = New GartaNia.Fundamentals.Model.AddressBook.Company(DatabaseProvider)
                    End Select
                    If ObjectData IsNot Nothing Then
                        FillProperties(ObjectData, dr)
                        List.Add(ObjectData)
                    End If
                End While
            Finally
                If dr IsNot Nothing Then
                    dr.Close()
                End If
            End Try
            Return List
        End Function

#End Region

#Region "LoadStandaloneContactsByContactTypeId"
        ''' <summary>
        ''' loadCompanyName is the one flag not sent to the database; it is applied to each mapped
        ''' contact in memory, while the other flags go to the query helper.
        ''' </summary>
        Public Overrides Function LoadStandaloneContactsByContactTypeId(tableId As GartaNia.Fundamentals.Enums.TableId,
                                                                        contactTypeId As String,
                                                                        loadShortcuts As Boolean,
                                                                        loadChildPersonsSign As Boolean,
                                                                        checkPermissions As Boolean,
                                                                        loadCompanyName As Boolean,
                                                                        loadDisabledContacts As Boolean
                                                                       ) As GartaNia.Fundamentals.Model.GartaNiaObjectList(Of GartaNia.Fundamentals.Model.AddressBook.Contact)
            Dim List As New GartaNia.Fundamentals.Model.GartaNiaObjectList(Of GartaNia.Fundamentals.Model.AddressBook.Contact)
            Dim dr As Contact_LoadStandaloneContactsByContactTypeId = Nothing
            Dim ObjectData As GartaNia.Fundamentals.Model.AddressBook.Contact = Nothing
            Try
                dr = New Contact_LoadStandaloneContactsByContactTypeId(Contact_LoadStandaloneContactsByContactTypeId_DR(tableId, contactTypeId, loadShortcuts, loadChildPersonsSign, checkPermissions, loadDisabledContacts))
                While dr.Read
                    ObjectData = Nothing
                    Select Case dr.TableId
                        Case GartaNia.Fundamentals.Enums.TableId.Persons
                            ObjectData = New GartaNia.Fundamentals.Model.AddressBook.Person(DatabaseProvider)
                        Case GartaNia.Fundamentals.Enums.TableId.Companies
                            ObjectData = New GartaNia.Fundamentals.Model.AddressBook.Company(DatabaseProvider)
                    End Select
                    If ObjectData IsNot Nothing Then
                        FillProperties(ObjectData, dr)

                        'Fill CompanyName for loading personhtml
                        If loadCompanyName Then
                            ' Only persons get CompanyNameStandalone, copied from their
                            ' CompanyName; companies skip the copy but still reach the PartList
                            ' read below.
                            If TypeOf ObjectData Is GartaNia.Fundamentals.Model.AddressBook.Person Then
                                CType(ObjectData, GartaNia.Fundamentals.Model.AddressBook.Person).CompanyNameStandalone = CType(ObjectData, GartaNia.Fundamentals.Model.AddressBook.Person).CompanyName
                            End If
                            ' The unused local exists only to run the PartList getter, so parts
                            ' are loaded for each returned contact whenever loadCompanyName is
                            ' set.
                            Dim _Parts = ObjectData.PartList
                        End If
                        List.Add(ObjectData)
                    End If
                End While
            Finally
                ' As in the other loaders, closing the reader in Finally releases its connection
                ' even if mapping a row or reading parts throws.
                If dr IsNot Nothing Then
                    dr.Close()
                End If
            End Try
            Return List
        End Function
#End Region

    End Class
End Namespace

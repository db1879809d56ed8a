' Loads address book contacts from SQL Server stored procedures and turns each result row into
' Person or Company objects, into Parts, or into contact and position pairs. Each load uses one
' private _DR function that opens a connection, runs the procedure and returns a reader that
' closes that connection when the reader is closed. The public method wraps that reader in a typed
' row class, loops over it and closes it in a Finally. A FillProperties overload for each row
' class copies the columns onto the new object and attaches primary address, email and phone
' objects only when the row's ids are positive. Some loads filter rows by an access setting or by
' table id and drop repeated contacts. Several also read collection properties or look up user
' display names for every row, so their cost grows with the row count.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.AddressBook
Imports GartaNia.Fundamentals.Model.Part
Imports GartaNia.Fundamentals.Model.Providers.Database.Contact
Imports Microsoft.Data

Namespace Model.Providers.Database
Partial Public Class Contact
    Inherits Providers.AddressBook.Contact

#Region " LoadStandaloneContactsByContactTypeId "

    ''' <summary>
    ''' Copies one row of the standalone-by-type result onto a Person or Company the caller has
    ''' already created. The TypeOf checks only add the fields that subtype has. Email and mobile
    ''' are stored as plain strings through PrimaryEmailString and MobilePhoneString, not as
    ''' EmailAddress and Phone objects as in the ContactLoadByContactTypeId overload.
    ''' </summary>
    Private Sub FillProperties(ObjectData As Model.AddressBook.Contact, dr As Contact_LoadStandaloneContactsByContactTypeId)
        ObjectData.ContactId = dr.ContactId
        ObjectData.DisplayName = dr.DisplayName.Trim
        ObjectData.UrlAddress = dr.UrlAddress
        ObjectData.ContactTypeId = dr.ContactTypeId
        ObjectData.Created = dr.Created
        ObjectData.CreatedBy = dr.CreatedBy
        ObjectData.CreatedBy_Name = dr.CreatedBy_Name
        ObjectData.LastEdited = dr.LastEdited
        ObjectData.LastEditedBy = dr.LastEditedBy
        ObjectData.LastEditedBy_Name = dr.LastEditedBy_Name
        ObjectData.Account = dr.Account
        ObjectData.SynchronizeSource = dr.SynchronizeSource
        ObjectData.SynchronizeIdentifier = dr.SynchronizeIdentifier
        ObjectData.FirstLetter = dr.FirstLetter
        ObjectData.Disabled = dr.Disabled

        'ShortCut properties
        ObjectData.IsShortcut = dr.IsShortcut
        ObjectData.ShortcutParentTableId = dr.ShortcutParentTableId
        ObjectData.ShortcutParentContactId = dr.ShortcutParentContactId

        If TypeOf ObjectData Is Model.AddressBook.Person Then
            CType(ObjectData, Model.AddressBook.Person).FirstName = dr.FirstName.Trim
            CType(ObjectData, Model.AddressBook.Person).LastName = dr.LastName.Trim
            CType(ObjectData, Model.AddressBook.Person).Position = dr.Position
            CType(ObjectData, Model.AddressBook.Person).CPR = dr.CPR
        End If

        If TypeOf ObjectData Is Model.AddressBook.Company Then
            CType(ObjectData, Model.AddressBook.Company).ContactPersonsCount = dr.ContactPersonsCount
            CType(ObjectData, Model.AddressBook.Company).CVR = dr.CVR
        End If

        ' An AddressId of zero or less means the row carries no address, and PrimaryAddress keeps
        ' whatever value the object already had. A positive id builds an address marked primary
        ' and keyed back to the contact through RecordId and the object's own TableId, not a table
        ' id taken from the row.
        If dr.AddressId > 0 Then
            Dim a As New Model.Users.Address(DatabaseProvider)
            With a
                .AddressId = dr.AddressId
                .AddressTypeId = dr.AddressTypeId
                .City = dr.City
                .Country = dr.Country
                .Region = dr.Region
                .Primary = True
                .RecordId = dr.ContactId
                .Street = dr.Street
                .TableId = ObjectData.TableId
                .ZipCode = dr.ZipCode
            End With
            ObjectData.PrimaryAddress = a
        End If

        ObjectData.PrimaryEmailString = dr.Email
        ObjectData.MobilePhoneString = dr.Mobile

    End Sub

    ''' <summary>
    ''' Builds and runs the standalone stored procedure and hands back an open reader. The
    ''' connection is opened here but owned by the reader: CommandBehavior.CloseConnection closes it
    ''' when the reader is closed, so callers must close the reader in a Finally. If ExecuteReader
    ''' throws, nothing owns the connection yet, so the Catch closes it before rethrowing.
    ''' checkPermissions and loadDisabledContacts default to False.
    ''' </summary>
    Private Function Contact_LoadStandaloneContactsByContactTypeId_DR(tableId As TableId, contactTypeId As String, loadShortcuts As Boolean, loadChildPersonsSign As Boolean, Optional checkPermissions As Boolean = False, Optional loadDisabledContacts As Boolean = False) As SqlClient.SqlDataReader

        Dim c As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)

        Dim cm As New SqlClient.SqlCommand("Contact_LoadStandaloneContactsByContactTypeId", c)
        cm.Parameters.Add("@TableId", SqlDbType.Int).Value = tableId
        cm.Parameters.Add("@ContactTypeId", SqlDbType.NVarChar).Value = contactTypeId
        cm.Parameters.Add("@LoadShortcuts", SqlDbType.Bit).Value = loadShortcuts
        cm.Parameters.Add("@LoadChildPersonsSign", SqlDbType.Bit).Value = loadChildPersonsSign
        cm.Parameters.Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.UserId
        cm.Parameters.Add("@CheckPermissions", SqlDbType.Bit).Value = checkPermissions
        cm.Parameters.Add("@LoadDisabledContacts", SqlDbType.Bit).Value = loadDisabledContacts

        cm.CommandType = CommandType.StoredProcedure

        c.Open()

        Try
            Return cm.ExecuteReader(CommandBehavior.CloseConnection)
        Catch
            c.Close()
            Throw
        End Try

    End Function

    ''' <summary>
    ''' Loads the persons and companies of one contact type through Contact_LoadByContactTypeId,
    ''' using ContactLoadByContactTypeId_DR and the matching FillProperties overload below. Rows
    ''' whose TableId is neither Personer nor Firmaer are dropped, because newObject is reset to
    ''' Nothing at the top of each pass and only those two cases assign it.
    ''' </summary>
    Public Overrides Function LoadByContactTypeId(tableId As TableId, contactTypeId As String) As GartaNiaObjectList(Of Model.AddressBook.Contact)
        Dim data As New GartaNiaObjectList(Of Model.AddressBook.Contact)

        Dim dr As ContactLoadByContactTypeId = Nothing

        Dim newObject As Model.AddressBook.Contact = Nothing

        Try

            dr = New ContactLoadByContactTypeId(ContactLoadByContactTypeId_DR(tableId, contactTypeId))
            While dr.Read

                'Create object
                newObject = Nothing
                Select Case dr.TableId
                    Case TableId.Personer
                        newObject = New Model.AddressBook.Person(DatabaseProvider)
                    Case TableId.Firmaer
                        newObject = New Model.AddressBook.Company(DatabaseProvider)
                End Select

                If newObject IsNot Nothing Then

                    'Fill object
                    FillProperties(newObject, dr)
                    ' Access check per row: when the address book access setting's user-level
                    ' value is UseModuleRole, every filled row is kept, and any other value keeps
                    ' only rows whose HasPermission column is true. For example, three rows with
                    ' HasPermission True, False, True give three contacts under UseModuleRole and
                    ' two otherwise. The setting is looked up again for each row.
                    If CType(Settings.AllSettings(Model.Setting.SettingEnum.AccessControlSettingAddressBook).Value, Model.Setting.DropDownValueNew)(Model.Setting.TypeSetting.UserSetting) = Model.Setting.SettingDropDownItemNew.UseModuleRole Then
                        data.Add(newObject)
                    Else
                        If dr.HasPermission Then
                            data.Add(newObject)
                        End If
                    End If
                End If

            End While

        Finally
            ' dr stays Nothing if building the reader failed, hence the check; otherwise closing
            ' it here releases the connection whether the loop ended normally or by an exception.
            If dr IsNot Nothing Then
                dr.Close()
            End If
        End Try

        ' Runs on the already filtered list and only after the Finally has closed the reader, so
        ' it receives exactly the contacts that passed the access check.
        EnsureParentCompaniesAreLoaded(data)

        Return data

    End Function

#End Region

#Region " ContactLoadByContactTypeId "

    ''' <summary>
    ''' Fills a contact from one Contact_LoadByContactTypeId row. Unlike the standalone overload, it
    ''' also resolves the display names of the creator and the last editor, copies CustomData,
    ''' IsPrimary and ParentId, and builds full EmailAddress and Phone objects instead of plain
    ''' strings.
    ''' </summary>
    Private Sub FillProperties(ObjectData As Model.AddressBook.Contact, dr As ContactLoadByContactTypeId)
        ObjectData.ContactId = dr.ContactId
        ObjectData.DisplayName = dr.DisplayName.Trim
        ObjectData.UrlAddress = dr.UrlAddress
        ObjectData.ContactTypeId = dr.ContactTypeId
        ObjectData.Created = dr.Created
        ObjectData.CreatedBy = dr.CreatedBy
        ObjectData.CreatedBy_Name = dr.CreatedBy_Name
        ' Each of the two UserInformation.LoadById calls runs once per row, with the stored name
        ' passed alongside the id, so a list of N contacts makes 2N of these lookups.
        ObjectData.CreatedBy_DisplayName = Model.Users.UserInformation.LoadById(Me.Provider, dr.CreatedBy, dr.CreatedBy_Name).DisplayName
        ObjectData.LastEdited = dr.LastEdited
        ObjectData.LastEditedBy = dr.LastEditedBy
        ObjectData.LastEditedBy_Name = dr.LastEditedBy_Name
        ObjectData.LastEditedBy_DisplayName = Model.Users.UserInformation.LoadById(Me.Provider, dr.LastEditedBy, dr.LastEditedBy_Name).DisplayName
        ObjectData.CustomData = dr.CustomData
        ObjectData.Account = dr.Account
        ObjectData.SynchronizeSource = dr.SynchronizeSource
        ObjectData.SynchronizeIdentifier = dr.SynchronizeIdentifier
        ObjectData.FirstLetter = dr.FirstLetter
        ObjectData.Disabled = dr.Disabled
        ObjectData.IsPrimary = dr.IsPrimary
        ObjectData.ParentId = dr.ParentId

        If TypeOf ObjectData Is Model.AddressBook.Person Then
            CType(ObjectData, Model.AddressBook.Person).FirstName = dr.FirstName.Trim
            CType(ObjectData, Model.AddressBook.Person).LastName = dr.LastName.Trim
            CType(ObjectData, Model.AddressBook.Person).Position = dr.Position
        End If

        If TypeOf ObjectData Is Model.AddressBook.Company Then
            CType(ObjectData, Model.AddressBook.Company).ContactPersonsCount = dr.ContactPersonsCount
            CType(ObjectData, Model.AddressBook.Company).CVR = dr.CVR
        End If

        If dr.AddressId > 0 Then
            Dim a As New Model.Users.Address(DatabaseProvider)
            With a
                .AddressId = dr.AddressId
                .AddressTypeId = dr.AddressTypeId
                .City = dr.City
                .Country = dr.Country
                .Region = dr.Region
                .Primary = True
                .RecordId = dr.ContactId
                .Street = dr.Street
                .TableId = ObjectData.TableId
                .ZipCode = dr.ZipCode
            End With
            ObjectData.PrimaryAddress = a
        End If

        ' Same rule as the address: an EmailAddressId of zero or less leaves PrimaryEmailAddress
        ' untouched, and a positive id builds a primary email tied to this contact.
        If dr.EmailAddressId > 0 Then
            Dim a As New Model.Users.EmailAddress(DatabaseProvider)
            With a
                .Address = dr.Email
                .EmailAddressTypeId = dr.EmailTypeId
                .EmailAddressId = dr.EmailAddressId
                .Primary = True
                .RecordId = dr.ContactId
                .TableId = ObjectData.TableId
            End With
            ObjectData.PrimaryEmailAddress = a
        End If

        ' A phone is attached only for a positive PhoneId, and it is keyed to the contact the same
        ' way as the address and the email.
        If dr.PhoneId > 0 Then
            Dim a As New Model.Users.Phone(DatabaseProvider)
            With a
                .PhoneId = dr.PhoneId
                .PhoneNumber = dr.PhoneNumber
                .PhoneTypeId = dr.PhoneTypeId
                .RecordId = dr.ContactId
                .TableId = ObjectData.TableId
            End With
            ObjectData.PrimaryPhoneNumber = a
        End If

    End Sub

    ''' <summary>
    ''' Same open-then-hand-over pattern as the other _DR functions: the returned reader owns the
    ''' connection through CloseConnection, and the Catch closes the connection only when
    ''' ExecuteReader fails. Only the table id, the contact type id and the current user's id are
    ''' sent.
    ''' </summary>
    Private Function ContactLoadByContactTypeId_DR(tableId As TableId, contactTypeId As String) As SqlClient.SqlDataReader

        Dim c As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)

        Dim cm As New SqlClient.SqlCommand("Contact_LoadByContactTypeId", c)
        cm.Parameters.Add("@TableId", SqlDbType.Int).Value = tableId
        cm.Parameters.Add("@ContactTypeId", SqlDbType.NVarChar).Value = contactTypeId
        cm.Parameters.Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.UserId


        cm.CommandType = CommandType.StoredProcedure

        c.Open()

        Try
            Return cm.ExecuteReader(CommandBehavior.CloseConnection)
        Catch
            c.Close()
            Throw
        End Try

    End Function

#End Region

#Region " LoadPartsByParent "

    Public Overrides Function LoadPartsByParent(fileId As Integer, tableId As TableId, loadEmailAddresses As Boolean) As GartaNiaObjectList(Of Model.Part.Part)

        Dim result As New GartaNiaObjectList(Of Model.Part.Part)

        Dim oContact As Model.AddressBook.Contact = Nothing
        Dim dr As ContactLoadPartsByParent = Nothing

        Try

            dr = New ContactLoadPartsByParent(ContactLoadPartsByParent_DR(fileId))

            ' Holds the contact ids already turned into parts. It is checked before conversion, so
            ' repeated rows for one contact add nothing.
            Dim contactIds As New List(Of Integer)

            While dr.Read

                Select Case dr.TableId
                    Case TableId.Personer
                        ' A person row under a Firmaer filter sets oContact to Nothing, so that
                        ' row is skipped below.
                        If tableId = TableId.Personer OrElse
                           tableId = TableId.Alle Then
                            oContact = New Model.AddressBook.Person(DatabaseProvider)
                        Else
                            oContact = Nothing
                        End If

                    Case TableId.Firmaer
                        If tableId = TableId.Firmaer OrElse
                           tableId = TableId.Alle Then
                            oContact = New Model.AddressBook.Company(DatabaseProvider)
                        Else
                            oContact = Nothing
                        End If
                End Select

                If oContact IsNot Nothing Then

                    'Fill object
                    FillProperties(oContact, dr)

                    'Load EmailAddresses
                    If loadEmailAddresses Then
                        ' Only the property read matters here: the local is not used afterwards,
                        ' so whatever the EmailAddresses getter does is what this flag adds before
                        ' the contact is converted.
                        Dim emailAddresses As List(Of Model.Users.EmailAddress) = oContact.EmailAddresses
                    End If

                    ' For duplicate rows, the first row for a contact decides the part's form
                    ' field data. If contact 7 arrives on a row for field A and then on a row for
                    ' field B, one part is made with field A's FieldName and FieldLabel. The
                    ' second row is still filled, but it is then dropped.
                    If Not contactIds.Contains(oContact.ContactId) Then

                        'Convert Contact to part
                        Dim p As Model.Part.Part = Model.AddressBook.Contact.ConvertContactToPart(DatabaseProvider, oContact, Nothing)
                        ' The address format, address type and form field columns come from the
                        ' row, not from the contact, so they are set on the part after the
                        ' conversion.
                        p.AddressFormatType = dr.AddressFormatType
                        p.AddressTypeId = dr.AddressTypeId
                        p.FormFieldId = dr.FormFieldId
                        p.FieldName = dr.FieldName
                        p.FieldLabel = dr.FieldLabel

                        result.Add(p)
                        contactIds.Add(oContact.ContactId)

                    End If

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
    ''' Fills a contact from a Contact_LoadPartsByParent row. The row's ContactListId is stored as
    ''' ContactTypeId, and names are copied without trimming. Persons also get a primary company,
    ''' which costs one extra query for each person row, duplicates included.
    ''' </summary>
    Private Sub FillProperties(ObjectData As Model.AddressBook.Contact, dr As ContactLoadPartsByParent)
        ObjectData.ContactId = dr.ContactId
        ObjectData.DisplayName = dr.DisplayName
        ObjectData.UrlAddress = dr.UrlAddress
        ObjectData.ContactTypeId = dr.ContactListId
        ObjectData.Created = dr.Created
        ObjectData.CreatedBy = dr.CreatedBy
        ObjectData.CreatedBy_Name = dr.CreatedBy_Name
        ObjectData.CreatedBy_DisplayName = Model.Users.UserInformation.LoadById(Me.Provider, dr.CreatedBy, dr.CreatedBy_Name).DisplayName
        ObjectData.LastEdited = dr.LastEdited
        ObjectData.LastEditedBy = dr.LastEditedBy
        ObjectData.LastEditedBy_Name = dr.LastEditedBy_Name
        ObjectData.LastEditedBy_DisplayName = Model.Users.UserInformation.LoadById(Me.Provider, dr.LastEditedBy, dr.LastEditedBy_Name).DisplayName
        ObjectData.Account = dr.Account
        ObjectData.SynchronizeSource = dr.SynchronizeSource
        ObjectData.SynchronizeIdentifier = dr.SynchronizeIdentifier
        ObjectData.FirstLetter = dr.FirstLetter
        ObjectData.ShortcutContactTypeList = dr.ShortcutContactTypeList
        ObjectData.Disabled = dr.Disabled
        ObjectData.CustomData = dr.CustomData

        If TypeOf ObjectData Is Model.AddressBook.Person Then
            CType(ObjectData, Model.AddressBook.Person).FirstName = dr.FirstName
            CType(ObjectData, Model.AddressBook.Person).LastName = dr.LastName
            CType(ObjectData, Model.AddressBook.Person).Position = dr.Position

            ' Set primary company on Person object
            Dim oPrimaryCompany As Model.AddressBook.Company = Model.AddressBook.Contact.LoadPrimaryCompanyByPersonId(DatabaseProvider, ObjectData.ContactId, False)
            ' When the person has no primary company, an empty Company from Company.Create is
            ' assigned instead. PrimaryCompany is therefore never Nothing, and the CompanyName
            ' line below can read DisplayName without a null check.
            If oPrimaryCompany IsNot Nothing Then
                CType(ObjectData, Model.AddressBook.Person).PrimaryCompany = oPrimaryCompany
            Else
                CType(ObjectData, Model.AddressBook.Person).PrimaryCompany = Model.AddressBook.Company.Create(DatabaseProvider)
            End If
            CType(ObjectData, Model.AddressBook.Person).CompanyName = CType(ObjectData, Model.AddressBook.Person).PrimaryCompany.DisplayName

        End If

        ObjectData.Localization = dr.Localization

    End Sub

    ''' <summary>
    ''' Runs Contact_LoadPartsByParent with only the record id. Filtering by table id happens in
    ''' LoadPartsByParent, not in the procedure. The connection is handed to the reader through
    ''' CloseConnection, as in the other _DR functions.
    ''' </summary>
    Private Function ContactLoadPartsByParent_DR(fileId As Integer) As SqlClient.SqlDataReader

        Dim c As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)

        Dim cm As New SqlClient.SqlCommand("Contact_LoadPartsByParent", c)

        cm.Parameters.Add("@recordId", SqlDbType.Int).Value = fileId

        cm.CommandType = CommandType.StoredProcedure

        c.Open()

        Try
            Return cm.ExecuteReader(CommandBehavior.CloseConnection)
        Catch
            c.Close()
            Throw
        End Try

    End Function

#End Region

#Region " ContactLoadByContactTypeId_LastEdited "

    ''' <summary>
    ''' Builds the reader for Contact_LoadByContactTypeId_LastEdited. Unlike
    ''' ContactLoadByContactTypeId_DR, the contact type id is an Integer sent as SqlDbType.Int, no
    ''' user id is sent, and the lastEdited timestamp goes as SqlDbType.DateTime. The reader owns
    ''' the connection as in the other _DR functions.
    ''' </summary>
    Private Function ContactLoadByContactTypeId_LastEdited_DR(tableId As TableId, contactTypeId As Integer, lastEdited As DateTime) As SqlClient.SqlDataReader

        Dim c As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)

        Dim cm As New SqlClient.SqlCommand("Contact_LoadByContactTypeId_LastEdited", c)
        cm.Parameters.Add("@TableId", SqlDbType.Int).Value = tableId
        cm.Parameters.Add("@ContactTypeId", SqlDbType.Int).Value = contactTypeId
        cm.Parameters.Add("@lastEdited", SqlDbType.DateTime).Value = lastEdited

        cm.CommandType = CommandType.StoredProcedure

        c.Open()

        Try
            Return cm.ExecuteReader(CommandBehavior.CloseConnection)
        Catch
            c.Close()
            Throw
        End Try

    End Function

#End Region

#Region " LoadPrimaryCompanyByPersonId "

    ''' <summary>
    ''' Returns the person's primary company, or Nothing when the procedure yields no row. Only the
    ''' first row is read, even if more come back. The Company is built with Me.Provider, and
    ''' FillProperties sets its IsPrimary flag.
    ''' </summary>
    Public Overrides Function LoadPrimaryCompanyByPersonId(personId As Integer, loadAddresses As Boolean) As Model.AddressBook.Company

        Dim data As Model.AddressBook.Company = Nothing

        Dim dr As Contact_LoadPrimaryCompanyByPersonId = Nothing

        Try

            dr = New Contact_LoadPrimaryCompanyByPersonId(Contact_LoadPrimaryCompanyByPersonId_DR(personId))
            If dr.Read Then

                'Create object
                data = New Model.AddressBook.Company(Me.Provider)

                'Fill object
                FillProperties(data, dr)

                ' As with the other load flags, the Addresses property is read only for what its
                ' getter does; the local is not used again.
                If loadAddresses Then
                    Dim addresses As List(Of Model.Users.Address) = data.Addresses
                End If

            End If

        Finally
            If dr IsNot Nothing Then
                dr.Close()
            End If
        End Try

        Return data

    End Function

    ''' <summary>
    ''' Fills a company from the primary-company row. IsPrimary is set to True rather than read from
    ''' the row. No email or phone is built; only the address is added, and only when AddressId is
    ''' positive.
    ''' </summary>
    Private Sub FillProperties(ObjectData As Model.AddressBook.Contact, dr As Contact_LoadPrimaryCompanyByPersonId)
        ObjectData.ContactId = dr.ContactId
        ObjectData.DisplayName = dr.DisplayName
        ObjectData.UrlAddress = dr.UrlAddress
        ObjectData.ContactTypeId = dr.ContactTypeId
        ObjectData.Created = dr.Created
        ObjectData.CreatedBy = dr.CreatedBy
        ObjectData.CreatedBy_Name = dr.CreatedBy_Name
        ObjectData.LastEdited = dr.LastEdited
        ObjectData.LastEditedBy = dr.LastEditedBy
        ObjectData.LastEditedBy_Name = dr.LastEditedBy_Name
        ObjectData.Account = dr.Account
        ObjectData.SynchronizeSource = dr.SynchronizeSource
        ObjectData.SynchronizeIdentifier = dr.SynchronizeIdentifier
        ObjectData.FirstLetter = dr.FirstLetter
        ObjectData.Disabled = dr.Disabled
        ObjectData.CustomData = dr.CustomData
        ObjectData.IsPrimary = True

        If dr.AddressId > 0 Then
            Dim a As New Model.Users.Address(DatabaseProvider)
            With a
                .AddressId = dr.AddressId
                .AddressTypeId = dr.AddressTypeId
                .City = dr.City
                .Region = dr.Region
                .Country = dr.Country
                .Primary = True
                .RecordId = dr.ContactId
                .Street = dr.Street
                .TableId = ObjectData.TableId
                .ZipCode = dr.ZipCode
            End With
            ObjectData.PrimaryAddress = a
        End If
    End Sub

    ''' <summary>
    ''' Runs Contact_LoadPrimaryCompanyByPersonId for one person and the current user. The returned
    ''' reader closes the connection when it is closed, and a failed ExecuteReader closes it in the
    ''' Catch.
    ''' </summary>
    Private Function Contact_LoadPrimaryCompanyByPersonId_DR(personId As Integer) As SqlClient.SqlDataReader

        Dim c As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)

        Dim cm As New SqlClient.SqlCommand("Contact_LoadPrimaryCompanyByPersonId", c)
        cm.Parameters.Add("@personId", SqlDbType.Int).Value = personId
        cm.Parameters.Add("@userId", SqlDbType.Int).Value = DatabaseProvider.UserId

        cm.CommandType = CommandType.StoredProcedure

        c.Open()

        Try
            Return cm.ExecuteReader(CommandBehavior.CloseConnection)
        Catch
            c.Close()
            Throw
        End Try

    End Function

#End Region

#Region " LoadCompaniesByPersonId "

    ''' <summary>
    ''' Loads each company the person is linked to, paired with a ContactPosition holding that
    ''' link's id and position text. Every row is treated as a company; the row's table id is not
    ''' checked.
    ''' </summary>
    Public Overrides Function LoadCompaniesByPersonId(personId As Integer) As GartaNiaDictionary(Of Model.AddressBook.Contact, Model.AddressBook.ContactPosition)

        Dim dr As ContactLoadCompaniesByPersonId = Nothing

        Dim data As New GartaNiaDictionary(Of Model.AddressBook.Contact, Model.AddressBook.ContactPosition)

        Try

            dr = New ContactLoadCompaniesByPersonId(ContactLoadCompaniesByPersonId_DR(personId))

            While dr.Read

                'Create object
                Dim newObject As New Model.AddressBook.Company(DatabaseProvider)

                If newObject IsNot Nothing Then

                    'Fill object
                    FillProperties(newObject, dr)

                    ' Keys.Contains compares with the Contact type's Equals, so whether two rows
                    ' for the same company collapse into one entry depends on that equality. When
                    ' they do collapse, the first row's position is kept.
                    If Not data.Keys.Contains(newObject) Then
                        Dim cp As Model.AddressBook.ContactPosition = Model.AddressBook.ContactPosition.Create(DatabaseProvider)
                        cp.ContactPositionId = dr.ContactPositionId
                        cp.Position = dr.Position
                        data.Add(newObject, cp)
                    End If

                End If

            End While

        Catch ex As Exception
            ' Any exception discards the rows read so far and is passed on to the caller, so a
            ' failed load is not taken for a person with no companies.
            data = New GartaNiaDictionary(Of Model.AddressBook.Contact, Model.AddressBook.ContactPosition)
            Throw
        Finally
            If dr IsNot Nothing Then
                dr.Close()
            End If
        End Try

        Return data

    End Function

    ''' <summary>
    ''' Fills a company from a Contact_LoadCompaniesByPersonId row. This includes the display names
    ''' of the creator and the editor (two lookups per row), HasNotes, and IsPrimary taken from the
    ''' IsPrimaryCompany column.
    ''' </summary>
    Private Sub FillProperties(ObjectData As Model.AddressBook.Contact, dr As ContactLoadCompaniesByPersonId)
        ObjectData.ContactId = dr.ContactId
        ObjectData.DisplayName = dr.DisplayName
        ObjectData.UrlAddress = dr.UrlAddress
        ObjectData.ContactTypeId = dr.ContactTypeId
        ObjectData.Created = dr.Created
        ObjectData.CreatedBy = dr.CreatedBy
        ObjectData.CreatedBy_Name = dr.CreatedBy_Name
        ObjectData.CreatedBy_DisplayName = Model.Users.UserInformation.LoadById(Me.Provider, dr.CreatedBy, dr.CreatedBy_Name).DisplayName
        ObjectData.LastEdited = dr.LastEdited
        ObjectData.LastEditedBy = dr.LastEditedBy
        ObjectData.LastEditedBy_Name = dr.LastEditedBy_Name
        ObjectData.LastEditedBy_DisplayName = Model.Users.UserInformation.LoadById(Me.Provider, dr.LastEditedBy, dr.LastEditedBy_Name).DisplayName
        ObjectData.CustomData = dr.CustomData
        ObjectData.Account = dr.Account
        ObjectData.SynchronizeSource = dr.SynchronizeSource
        ObjectData.SynchronizeIdentifier = dr.SynchronizeIdentifier
        ObjectData.FirstLetter = dr.FirstLetter
        ObjectData.Disabled = dr.Disabled
        ObjectData.HasNotes = dr.HasNotes
        ObjectData.IsPrimary = dr.IsPrimaryCompany

        If dr.AddressId > 0 Then
            Dim a As New Model.Users.Address(DatabaseProvider)
            With a
                .AddressId = dr.AddressId
                .AddressTypeId = dr.AddressTypeId
                .City = dr.City
                .Region = dr.Region
                .Country = dr.Country
                .Primary = True
                .RecordId = dr.ContactId
                .Street = dr.Street
                .TableId = ObjectData.TableId
                .ZipCode = dr.ZipCode
            End With
            ObjectData.PrimaryAddress = a
        End If

        If dr.EmailAddressId > 0 Then
            Dim a As New Model.Users.EmailAddress(DatabaseProvider)
            With a
                .Address = dr.Email
                .EmailAddressTypeId = dr.EmailTypeId
                .EmailAddressId = dr.EmailAddressId
                .Primary = True
                .RecordId = dr.ContactId
                .TableId = ObjectData.TableId
            End With
            ObjectData.PrimaryEmailAddress = a
            ' Right after it is assigned, the email's type object is reloaded. Each row with an
            ' email therefore triggers this reload on top of the two user lookups.
            ObjectData.PrimaryEmailAddress.EmailAddressType.Reload()

        End If

        If dr.PhoneId > 0 Then
            Dim a As New Model.Users.Phone(DatabaseProvider)
            With a
                .PhoneId = dr.PhoneId
                .PhoneNumber = dr.PhoneNumber
                .PhoneTypeId = dr.PhoneTypeId
                .RecordId = dr.ContactId
                .TableId = ObjectData.TableId
            End With
            ObjectData.PrimaryPhoneNumber = a
        End If
    End Sub

    ''' <summary>
    ''' Reader factory for Contact_LoadCompaniesByPersonId, sending the person id and the user id.
    ''' Ownership of the connection passes to the reader, as in the other _DR functions.
    ''' </summary>
    Private Function ContactLoadCompaniesByPersonId_DR(personId As Integer) As SqlClient.SqlDataReader

        Dim c As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)

        Dim cm As New SqlClient.SqlCommand("Contact_LoadCompaniesByPersonId", c)
        cm.Parameters.Add("@personId", SqlDbType.Int).Value = personId
        cm.Parameters.Add("@userId", SqlDbType.Int).Value = DatabaseProvider.UserId

        cm.CommandType = CommandType.StoredProcedure

        c.Open()

        Try
            Return cm.ExecuteReader(CommandBehavior.CloseConnection)
        Catch
            c.Close()
            Throw
        End Try

    End Function

#End Region

#Region " LoadRelatedPersonsByCompanyId "

    ''' <summary>
    ''' Loads the persons linked to a company, each paired with its ContactPosition, mirroring
    ''' LoadCompaniesByPersonId from the company side. Both optional flags add work for each person
    ''' after filling: loadAllData reads four collections, and loadCompanyName copies a value into
    ''' CompanyNameStandalone.
    ''' </summary>
    Public Overrides Function LoadRelatedPersonsByCompanyId(companyId As Integer, Optional loadAllData As Boolean = False, Optional loadCompanyName As Boolean = False) As GartaNiaDictionary(Of Model.AddressBook.Contact, Model.AddressBook.ContactPosition)

        Dim dr As ContactLoadPersonsByCompanyId = Nothing

        Dim data As New GartaNiaDictionary(Of Model.AddressBook.Contact, Model.AddressBook.ContactPosition)

        Try

            dr = New ContactLoadPersonsByCompanyId(ContactLoadPersonsByCompanyId_DR(companyId))

            While dr.Read

                'Create object
                Dim newObject As New Model.AddressBook.Person(DatabaseProvider)

                If newObject IsNot Nothing Then

                    'Fill object
                    FillProperties(newObject, dr)

                    ' Addresses, EmailAddresses, Phones and PartList are read only for the
                    ' getters' effect; the locals are never used. For N persons this means up to
                    ' 4N collection reads before the dictionary is complete.
                    If loadAllData Then

                        Dim addresses As List(Of Model.Users.Address) = newObject.Addresses
                        Dim emailAddresses As List(Of Model.Users.EmailAddress) = newObject.EmailAddresses
                        Dim phones As List(Of Model.Users.Phone) = newObject.Phones
                        Dim parts As List(Of Model.Part.Part) = newObject.PartList

                    End If

                    If loadCompanyName Then

                        ' CompanyName is read through the Person and copied into
                        ' CompanyNameStandalone, so the stored value is the one current at load
                        ' time.
                        CType(newObject, Model.AddressBook.Person).CompanyNameStandalone = CType(newObject, Model.AddressBook.Person).CompanyName

                    End If

                    ' Same Keys.Contains rule as in LoadCompaniesByPersonId: a repeated row is
                    ' dropped only if Contact's equality treats the new Person as equal to an
                    ' existing key, and then the first position wins.
                    If Not data.Keys.Contains(newObject) Then
                        Dim cp As Model.AddressBook.ContactPosition = Model.AddressBook.ContactPosition.Create(DatabaseProvider)
                        cp.ContactPositionId = dr.ContactPositionId
                        cp.Position = dr.Position
                        data.Add(newObject, cp)
                    End If

                End If

            End While

        Catch ex As Exception
            ' Any exception discards partial results and is passed on to the caller, so a failure
            ' is not taken for a company with no related persons.
            data = New GartaNiaDictionary(Of Model.AddressBook.Contact, Model.AddressBook.ContactPosition)
            Throw
        Finally
            ' Runs both after success and after the rethrow in the Catch, so the connection closes
            ' even when the caller receives the exception.
            If dr IsNot Nothing Then
                dr.Close()
            End If
        End Try

        Return data

    End Function

#End Region

End Class
End Namespace

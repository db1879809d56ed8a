' Loads address-book contacts from SQL Server stored procedures and maintains the links between
' persons and companies. Each loader gets a SqlDataReader from a private helper that ends in _DR,
' wraps it in a typed reader class, creates a Person or Company for each row and copies the
' columns through the FillProperties overload that matches the reader type. Readers are opened
' with CommandBehavior.CloseConnection, so closing the reader also ends its connection, and every
' loader closes its wrapper in a Finally block. The two Update methods compare a wanted list of
' relations with the stored ones. They delete the relations that are gone, reattach the ones that
' match and attach the new ones.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.Log
Imports Microsoft.Data.SqlClient

Namespace Model.Providers.Database
    Partial Public Class Contact
        Inherits AddressBook.Contact

        ''' <summary>
        ''' The id string is passed to the procedure unchanged. A row whose TableId is neither
        ''' Person nor Company is skipped without an error. When logAction is set, one
        ''' ViewProperties entry is logged for each contact returned, and only after the reader is
        ''' closed.
        ''' </summary>
        Public Overrides Function LoadByIds(contactIdsString As String, Optional loadAllData As Boolean = False, Optional logAction As Boolean = False) As GartaNiaObjectList(Of Model.AddressBook.Contact)
            Dim result As New GartaNiaObjectList(Of Model.AddressBook.Contact)
            ' Declared outside the Try so the Finally block can close it. If the helper throws, dr
            ' stays Nothing and the helper has already closed its own connection.
            Dim dr As Contact_LoadListByIds = Nothing
            Try
                dr = New Contact_LoadListByIds(Contact_LoadListByIds_DR(contactIdsString, loadAllData))
                While dr.Read
                    ' The row's TableId decides which concrete subclass is built. Any other value
                    ' leaves item as Nothing.
                    Dim contactType = CType(dr.TableId, TableId)

                    Dim item As Model.AddressBook.Contact = Nothing
                    Select Case contactType
                        Case Is = TableId.Person
                            item = New Model.AddressBook.Person(DatabaseProvider)
                        Case Is = TableId.Company
                            item = New Model.AddressBook.Company(DatabaseProvider)
                    End Select

                    If item IsNot Nothing Then
                        FillProperties(item, dr)
                        If loadAllData Then
                            Dim loadedAddresses = item.Addresses ' read to load
                            Dim loadedEmailAddresses = item.EmailAddresses ' read to load
                            Dim loadedPhones = item.Phones ' read to load
                            Dim loadedPartList = item.PartList ' read to load
                        End If
                        ' Conversation items are loaded for every row whatever loadAllData is, so
                        ' each contact costs one more provider call while the reader is still
                        ' open.
                        item.ConversationItems = Provider.ConversationV2.LoadByParent(item.ContactId, TableId.Contact)
                        result.Add(item)
                    End If
                End While
            Finally
                If dr IsNot Nothing Then dr.Close()
            End Try

            ' This loop runs after the reader and its connection are closed, so the log writes
            ' never overlap the read. With logAction False the loop does nothing.
            For Each item As Model.AddressBook.Contact In result
                If logAction Then GartaNia.Fundamentals.Model.Log.LogEntry.Log(DatabaseProvider, item.ContactId, TableId.Contact, DatabaseProvider.UserId, GartaNia.Fundamentals.Model.Log.LogEntry.ActionType.ViewProperties, "", "", 0)
            Next

            Return result
        End Function

        ''' <summary>
        ''' Fills a contact from a LoadByIds row. The creator and editor display names come from two
        ''' UserInformation.LoadById calls per row. The primary address, email and phone are built
        ''' straight from columns on the same row instead of from separate queries.
        ''' </summary>
        Private Sub FillProperties(ObjectData As Model.AddressBook.Contact, dr As Contact_LoadListByIds)
            ObjectData.ContactId = dr.ContactId
            ObjectData.DisplayName = dr.DisplayName
            ObjectData.UrlAddress = dr.UrlAddress
            ObjectData.ContactTypeId = dr.ContactTypeId
            ObjectData.Created = dr.Created
            ObjectData.CreatedBy = dr.CreatedBy
            ObjectData.CreatedBy_Name = dr.CreatedBy_Name
            ObjectData.CreatedBy_DisplayName = Model.Users.UserInformation.LoadById(Provider, dr.CreatedBy, dr.CreatedBy_Name).DisplayName
            ObjectData.LastEdited = dr.LastEdited
            ObjectData.LastEditedBy = dr.LastEditedBy
            ObjectData.LastEditedBy_Name = dr.LastEditedBy_Name
            ObjectData.LastEditedBy_DisplayName = Model.Users.UserInformation.LoadById(Provider, dr.LastEditedBy, dr.LastEditedBy_Name).DisplayName
            ObjectData.CustomData = dr.CustomData
            ObjectData.Account = dr.Account
            ObjectData.SynchronizeSource = CType(dr.SynchronizeSource, Enums.SynchronizeSource)
            ObjectData.SynchronizeIdentifier = dr.SynchronizeIdentifier
            ObjectData.FirstLetter = dr.FirstLetter
            ObjectData.Disabled = dr.Disabled

            ObjectData.ShortcutContactTypeList = dr.ShortcutContactTypeList
            ObjectData.HasShortcut = dr.HasShortcut
            ObjectData.HasNotes = dr.HasNotes

            ' The person name fields are set only for Person objects. A Company keeps its defaults
            ' for them.
            If TypeOf ObjectData Is Model.AddressBook.Person Then
                DirectCast(ObjectData, Model.AddressBook.Person).FirstName = dr.FirstName
                DirectCast(ObjectData, Model.AddressBook.Person).LastName = dr.LastName
                DirectCast(ObjectData, Model.AddressBook.Person).Position = dr.Position
            End If

            ' An AddressId of zero or less means the row has no primary address, and
            ' PrimaryAddress is left untouched. The address built here is marked Primary and is
            ' tied back to the contact through RecordId and the contact's TableId.
            If dr.AddressId > 0 Then
                Dim obj As New Model.Users.Address(DatabaseProvider) With {
                        .AddressId = dr.AddressId,
                        .AddressTypeId = dr.AddressTypeId,
                        .City = dr.City,
                        .Region = dr.Region,
                        .Country = dr.Country,
                        .Primary = True,
                        .RecordId = dr.ContactId,
                        .Street = dr.Street,
                        .TableId = ObjectData.TableId,
                        .ZipCode = dr.ZipCode
                    }
                ObjectData.PrimaryAddress = obj
            End If

            ' Same presence test as the address. The email is flagged Primary and keyed to the
            ' contact by RecordId and TableId.
            If dr.EmailAddressId > 0 Then
                Dim obj As New Model.Users.EmailAddress(DatabaseProvider) With {
                        .Address = dr.Email,
                        .EmailAddressTypeId = dr.EmailTypeId,
                        .EmailAddressId = dr.EmailAddressId,
                        .Primary = True,
                        .RecordId = dr.ContactId,
                        .TableId = ObjectData.TableId
                    }
                ObjectData.PrimaryEmailAddress = obj
            End If

            ' A PhoneId greater than zero means a primary phone exists. Unlike the address and
            ' email objects, this Phone is not given a Primary flag here.
            If dr.PhoneId > 0 Then
                Dim phone As New Model.Users.Phone(DatabaseProvider) With {
                        .PhoneId = dr.PhoneId,
                        .PhoneNumber = dr.PhoneNumber,
                        .PhoneTypeId = dr.PhoneTypeId,
                        .RecordId = dr.ContactId,
                        .TableId = ObjectData.TableId
                    }
                ObjectData.PrimaryPhoneNumber = phone
            End If

            ' CVR and Punit are copied only for companies, and CPR only for persons below. The
            ' reader columns for the other type are not read.
            If TypeOf ObjectData Is Model.AddressBook.Company Then
                DirectCast(ObjectData, Model.AddressBook.Company).CVR = dr.CVR
                DirectCast(ObjectData, Model.AddressBook.Company).Punit = dr.Punit
            End If

            If TypeOf ObjectData Is Model.AddressBook.Person Then
                DirectCast(ObjectData, Model.AddressBook.Person).CPR = dr.CPR
            End If
        End Sub

        ''' <summary>
        ''' Sends the id string and DatabaseProvider.UserId to Contact_LoadByIds. The connection is
        ''' opened before the Try, so only a failure of ExecuteReader is handled here: the
        ''' connection is closed and the exception is rethrown. On success the caller owns the
        ''' connection through the returned reader.
        ''' </summary>
        Private Function Contact_LoadListByIds_DR(contactIdsString As String, Optional loadAllData As Boolean = False) As SqlDataReader
            Dim connection As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim command As New SqlCommand("Contact_LoadByIds", connection) With {
                .CommandType = CommandType.StoredProcedure
            }
            command.Parameters.Add("@contactIdsString", SqlDbType.NVarChar).Value = contactIdsString
            command.Parameters.Add("@userId", SqlDbType.Int).Value = DatabaseProvider.UserId
            connection.Open()
            Try
                Return command.ExecuteReader(CommandBehavior.CloseConnection)
            Catch
                connection.Close()
                Throw
            End Try
        End Function

        ''' <summary>
        ''' Uses the same per-row Person or Company dispatch as LoadByIds, with lighter rows. It
        ''' does not load collections or conversation items and writes no log entries. Rows of any
        ''' other TableId are dropped.
        ''' </summary>
        Public Overrides Function LoadAllReferenced(contactId As Integer) As GartaNiaObjectList(Of Model.AddressBook.Contact)
            Dim result As New GartaNiaObjectList(Of Model.AddressBook.Contact)
            Dim dr As Contact_LoadReferenced = Nothing
            Try
                dr = New Contact_LoadReferenced(Contact_LoadReferenced_DR(contactId))
                While dr.Read
                    Dim contactType = CType(dr.TableId, TableId)
                    Dim item As Model.AddressBook.Contact = Nothing
                    Select Case contactType
                        Case Is = TableId.Person
                            item = New Model.AddressBook.Person(DatabaseProvider)
                        Case Is = TableId.Company
                            item = New Model.AddressBook.Company(DatabaseProvider)
                    End Select

                    If item IsNot Nothing Then
                        FillProperties(item, dr)
                        result.Add(item)
                    End If
                End While
            Finally
                If dr IsNot Nothing Then dr.Close()
            End Try

            Return result
        End Function

        ''' <summary>
        ''' Fills a contact from a Contact_LoadAllReferenced row. Besides the common audit and sync
        ''' fields, it sets only the person name fields. No shortcut or notes flags, primary
        ''' address, email, phone, CVR or CPR are set here.
        ''' </summary>
        Private Sub FillProperties(ObjectData As Model.AddressBook.Contact, dr As Contact_LoadReferenced)
            ObjectData.ContactId = dr.ContactId
            ObjectData.DisplayName = dr.DisplayName
            ObjectData.UrlAddress = dr.UrlAddress
            ObjectData.ContactTypeId = dr.ContactTypeId
            ObjectData.Created = dr.Created
            ObjectData.CreatedBy = dr.CreatedBy
            ObjectData.CreatedBy_Name = dr.CreatedBy_Name
            ObjectData.CreatedBy_DisplayName = Model.Users.UserInformation.LoadById(Provider, dr.CreatedBy, dr.CreatedBy_Name).DisplayName
            ObjectData.LastEdited = dr.LastEdited
            ObjectData.LastEditedBy = dr.LastEditedBy
            ObjectData.LastEditedBy_Name = dr.LastEditedBy_Name
            ObjectData.LastEditedBy_DisplayName = Model.Users.UserInformation.LoadById(Provider, dr.LastEditedBy, dr.LastEditedBy_Name).DisplayName
            ObjectData.CustomData = dr.CustomData
            ObjectData.Account = dr.Account
            ObjectData.SynchronizeSource = CType(dr.SynchronizeSource, Enums.SynchronizeSource)
            ObjectData.SynchronizeIdentifier = dr.SynchronizeIdentifier
            ObjectData.FirstLetter = dr.FirstLetter
            ObjectData.Disabled = dr.Disabled

            If TypeOf ObjectData Is Model.AddressBook.Person Then
                DirectCast(ObjectData, Model.AddressBook.Person).FirstName = dr.FirstName
                DirectCast(ObjectData, Model.AddressBook.Person).LastName = dr.LastName
                DirectCast(ObjectData, Model.AddressBook.Person).Position = dr.Position
            End If
        End Sub

        ''' <summary>
        ''' Only the contact id is sent; no user id goes to this procedure. Connection ownership on
        ''' success and cleanup on failure work as in Contact_LoadListByIds_DR.
        ''' </summary>
        Private Function Contact_LoadReferenced_DR(contactId As Integer) As SqlDataReader
            Dim connection As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim command As New SqlCommand("Contact_LoadAllReferenced", connection) With {
                .CommandType = CommandType.StoredProcedure
            }
            command.Parameters.Add("@contactId", SqlDbType.Int).Value = contactId
            connection.Open()
            Try
                Return command.ExecuteReader(CommandBehavior.CloseConnection)
            Catch
                connection.Close()
                Throw
            End Try
        End Function

        ''' <summary>
        ''' Runs Contact_AttachPerson once with the pair, position and primary flag. The acting user
        ''' comes from CurrentUser.UserId, while the loaders use DatabaseProvider.UserId. The
        ''' Finally block closes and disposes the connection even when Open or the execution fails.
        ''' </summary>
        Public Overrides Sub AttachPerson(personId As Integer, companyId As Integer, contactPositionId As Integer, isPrimary As Boolean)
            Dim connection As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim command As New SqlCommand("Contact_AttachPerson", connection) With {
                .CommandType = CommandType.StoredProcedure
            }
            command.Parameters.Add("@PersonId", SqlDbType.Int).Value = personId
            command.Parameters.Add("@CompanyId", SqlDbType.Int).Value = companyId
            command.Parameters.Add("@IsPrimary", SqlDbType.Bit).Value = isPrimary
            command.Parameters.Add("@ContactPositionId", SqlDbType.Int).Value = contactPositionId
            command.Parameters.Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.CurrentUser.UserId
            Try
                connection.Open()
                Call command.ExecuteNonQuery()
            Finally
                connection.Close()
                connection.Dispose()
            End Try
        End Sub

        Public Overrides Sub AttachCompany(personId As Integer, companyId As Integer, contactPositionId As Integer, isPrimary As Boolean, Optional logEntryId As Integer = 0, Optional ByRef logEntryDataId As Integer = 0)
            Dim connection As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim command As New SqlCommand("Contact_AttachCompany", connection) With {
                .CommandType = CommandType.StoredProcedure
            }
            command.Parameters.Add("@PersonId", SqlDbType.Int).Value = personId
            command.Parameters.Add("@CompanyId", SqlDbType.Int).Value = companyId
            command.Parameters.Add("@ContactPositionId", SqlDbType.Int).Value = contactPositionId
            command.Parameters.Add("@IsPrimary", SqlDbType.Bit).Value = isPrimary
            command.Parameters.Add("@LogEntryId", SqlDbType.Int).Value = logEntryId
            ' AddWithValue infers the SQL type from the Integer argument, so this parameter is
            ' sent as an int like the others.
            command.Parameters.AddWithValue("@LogEntryDataId", logEntryDataId).Direction = ParameterDirection.InputOutput
            command.Parameters.Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.CurrentUser.UserId
            Try
                connection.Open()
                Call command.ExecuteNonQuery()
            Finally
                ' Runs in Finally, so logEntryDataId is rewritten even after a failure. If Open
                ' failed, the input value is read back unchanged. If the parameter holds DBNull,
                ' ToString yields an empty string, TryParse fails and logEntryDataId becomes 0. A
                ' returned 57 becomes "57" and then 57.
                Integer.TryParse(command.Parameters("@LogEntryDataId").Value.ToString, logEntryDataId)
                connection.Close()
            End Try
        End Sub

        ''' <summary>
        ''' Removes the single link between the given person and company, recording
        ''' CurrentUser.UserId. The connection is closed and disposed whether or not the call
        ''' succeeds.
        ''' </summary>
        Public Overrides Sub DeleteCompanyPersonRelation(personId As Integer, companyId As Integer)
            Dim connection As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim command As New SqlCommand("Contact_DeleteCompanyPersonRelation", connection) With {
                .CommandType = CommandType.StoredProcedure
            }
            command.Parameters.Add("@PersonId", SqlDbType.Int).Value = personId
            command.Parameters.Add("@CompanyId", SqlDbType.Int).Value = companyId
            command.Parameters.Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.CurrentUser.UserId
            Try
                connection.Open()
                Call command.ExecuteNonQuery()
            Finally
                connection.Close()
                connection.Dispose()
            End Try
        End Sub

        ''' <summary>
        ''' Makes the stored companies of a person match the companies list, matching by CompanyId
        ''' only. A Nothing list is treated as empty, which deletes every existing relation. For
        ''' example, stored {A, B} and wanted {B, C} delete A, reattach B with its wanted position
        ''' and primary flag, and attach C.
        ''' </summary>
        Public Overrides Sub UpdateParentCompanies(personId As Integer, companies As GartaNiaObjectList(Of Model.AddressBook.CompanyPersonRelation), Optional logEntryId As Integer = 0, Optional logEntryDataId As Integer = 0)
            If companies Is Nothing Then companies = New GartaNiaObjectList(Of Model.AddressBook.CompanyPersonRelation)
            Dim existingCompanies = DatabaseProvider.CompanyPersonRelation.LoadCompanyPersonRelationsByPersonId(personId)
            If existingCompanies Is Nothing Then existingCompanies = New GartaNiaObjectList(Of Model.AddressBook.CompanyPersonRelation)
            For Each existingCompany In existingCompanies
                ' A stored company that is absent from the wanted list is deleted. A company that
                ' is still present is attached again, which is how a changed position or primary
                ' flag is written.
                If companies.Where(Function(c) c.CompanyId = existingCompany.CompanyId).Count = 0 Then
                    Model.AddressBook.Contact.DeleteCompanyPersonRelation(DatabaseProvider, personId, existingCompany.CompanyId)
                Else
                    ' This cannot be Nothing because the Count test above found a match. If the
                    ' wanted list holds the same CompanyId twice, only the first entry is used
                    ' here.
                    Dim company = companies.Where(Function(c) c.CompanyId = existingCompany.CompanyId).FirstOrDefault
                    Model.AddressBook.Contact.AttachCompany(DatabaseProvider, personId, company.CompanyId, company.ContactPositionId, company.IsPrimaryCompany, logEntryId, logEntryDataId)
                End If
            Next
            ' This second pass attaches only the wanted companies that were not stored. Companies
            ' already handled in the first loop are skipped, so no relation is attached twice.
            For Each nc In companies
                If existingCompanies.Where(Function(c) c.CompanyId = nc.CompanyId).Count = 0 Then
                    Model.AddressBook.Contact.AttachCompany(DatabaseProvider, personId, nc.CompanyId, nc.ContactPositionId, nc.IsPrimaryCompany, logEntryId, logEntryDataId)
                End If
            Next
            Return
        End Sub

        ''' <summary>
        ''' The person-side mirror of UpdateParentCompanies for a company, matched by PersonId and
        ''' passing no log ids. Nothing is treated as empty and removes every stored person. The
        ''' local named company holds a person relation.
        ''' </summary>
        Public Overrides Sub UpdateRelatedPersons(companyId As Integer, persons As GartaNiaObjectList(Of Model.AddressBook.CompanyPersonRelation))
            If persons Is Nothing Then persons = New GartaNiaObjectList(Of Model.AddressBook.CompanyPersonRelation)
            Dim existingPersons = DatabaseProvider.CompanyPersonRelation.LoadCompanyPersonRelationsByCompanyId(companyId)
            If existingPersons Is Nothing Then existingPersons = New GartaNiaObjectList(Of Model.AddressBook.CompanyPersonRelation)
            For Each existingPerson In existingPersons
                If persons.Where(Function(c) c.PersonId = existingPerson.PersonId).Count = 0 Then
                    Model.AddressBook.Contact.DeleteCompanyPersonRelation(DatabaseProvider, existingPerson.PersonId, companyId)
                Else
                    Dim company = persons.Where(Function(c) c.PersonId = existingPerson.PersonId).FirstOrDefault
                    Model.AddressBook.Contact.AttachPerson(DatabaseProvider, company.PersonId, companyId, company.ContactPositionId, company.IsPrimaryPerson)
                End If
            Next
            For Each nc In persons
                If existingPersons.Where(Function(c) c.PersonId = nc.PersonId).Count = 0 Then
                    Model.AddressBook.Contact.AttachPerson(DatabaseProvider, nc.PersonId, companyId, nc.ContactPositionId, nc.IsPrimaryPerson)
                End If

                ' A SetAsPrimaryPerson entry is logged only when the person is new or was stored
                ' as not primary. For example, stored P1 primary and P2 not primary, with wanted
                ' P1 and P2 both primary, logs only P2. Re-saving an unchanged primary person logs
                ' nothing.
                If nc.IsPrimaryPerson Then
                    If existingPersons.Where(Function(c) c.PersonId = nc.PersonId).Count = 0 OrElse Not existingPersons.Where(Function(c) c.PersonId = nc.PersonId).FirstOrDefault.IsPrimaryPerson Then
                        GartaNia.Fundamentals.Model.Log.LogEntry.Log(DatabaseProvider, nc.PersonId, TableId.Contact, DatabaseProvider.UserId, GartaNia.Fundamentals.Model.Log.LogEntry.ActionType.SetAsPrimaryPerson, "", "", 0)
                    End If
                End If
            Next
            Return
        End Sub

        ''' <summary>
        ''' Gives every Person in the list a PrimaryCompany and sets CompanyName from that company's
        ''' DisplayName. Other contact types are left alone, and an empty or Nothing list returns at
        ''' once. The list is passed ByRef, but only its items are changed.
        ''' </summary>
        Private Sub EnsureParentCompaniesAreLoaded(ByRef contactList As GartaNiaObjectList(Of Model.AddressBook.Contact))
            If contactList Is Nothing OrElse contactList.Count = 0 Then Exit Sub

            For Each item As Model.AddressBook.Contact In contactList
                If item.TableId = TableId.Person Then
                    ' Looks first for the primary company among contacts already in the same list,
                    ' which saves a database call when a batch holds both a person and that
                    ' person's company.
                    Dim company = contactList.Where(Function(c) c.ContactId = (DirectCast(item, Model.AddressBook.Person).PrimaryCompanyId)).FirstOrDefault
                    If company Is Nothing Then
                        company = Model.AddressBook.Contact.LoadPrimaryCompanyByPersonId(DatabaseProvider, item.ContactId, False)
                    End If
                    ' When no primary company is found in the list or in the database, a new
                    ' Company from Create is used instead. PrimaryCompany is then never Nothing,
                    ' and the DisplayName read below cannot fail on a null.
                    If company Is Nothing Then
                        company = Model.AddressBook.Company.Create(DatabaseProvider)
                    End If
                    DirectCast(item, Model.AddressBook.Person).PrimaryCompany = DirectCast(company, Model.AddressBook.Company)
                    DirectCast(item, Model.AddressBook.Person).CompanyName = DirectCast(item, Model.AddressBook.Person).PrimaryCompany.DisplayName
                End If
            Next
        End Sub

        ''' <summary>
        ''' Every row becomes a Company, whatever the contact's type. Each company's Addresses are
        ''' read while the reader is open, to load them. No conversation items or log entries are
        ''' produced.
        ''' </summary>
        Public Overrides Function LoadByCVR(contactListId As Integer, CVR As String, additionalVendorContactId As Integer) As GartaNiaObjectList(Of Model.AddressBook.Contact)
            Dim result As New GartaNiaObjectList(Of Model.AddressBook.Contact)
            Dim dr As ContactLoadByCVR = Nothing
            Try
                dr = New ContactLoadByCVR(ContactLoadByCVR_DR(contactListId, CVR, additionalVendorContactId))
                While dr.Read
                    ' Because the item is always a Company, the Person branch of the matching
                    ' FillProperties overload does not run for these rows.
                    Dim item As Model.AddressBook.Contact = New Model.AddressBook.Company(DatabaseProvider)
                    FillProperties(item, dr)
                    Dim loadedAddresses = item.Addresses ' read to load
                    result.Add(item)
                End While
            Finally
                If dr IsNot Nothing Then dr.Close()
            End Try
            Return result
        End Function

        ''' <summary>
        ''' Fills a contact from a Contact_LoadByCVR row. Unlike the other overloads it does not
        ''' look up creator and editor display names, so it makes no user lookups per row. HasNotes
        ''' is converted with CBool rather than assigned directly.
        ''' </summary>
        Private Sub FillProperties(ObjectData As Model.AddressBook.Contact, dr As ContactLoadByCVR)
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
            ObjectData.CustomData = dr.CustomData
            ObjectData.Account = dr.Account
            ObjectData.SynchronizeSource = CType(dr.SynchronizeSource, Enums.SynchronizeSource)
            ObjectData.SynchronizeIdentifier = dr.SynchronizeIdentifier
            ObjectData.FirstLetter = dr.FirstLetter
            ObjectData.Disabled = dr.Disabled

            ObjectData.ShortcutContactTypeList = dr.ShortcutContactTypeList
            ObjectData.HasShortcut = dr.HasShortcut
            ObjectData.HasNotes = CBool(dr.HasNotes)

            If TypeOf ObjectData Is Model.AddressBook.Person Then
                DirectCast(ObjectData, Model.AddressBook.Person).FirstName = dr.FirstName
                DirectCast(ObjectData, Model.AddressBook.Person).LastName = dr.LastName
                DirectCast(ObjectData, Model.AddressBook.Person).Position = dr.Position
            End If

            If TypeOf ObjectData Is Model.AddressBook.Company Then
                DirectCast(ObjectData, Model.AddressBook.Company).CVR = dr.CVR
                DirectCast(ObjectData, Model.AddressBook.Company).Punit = dr.Punit
            End If
        End Sub

        ''' <summary>
        ''' Sends the contact list id, the CVR as NVarChar of size 20 and the extra vendor contact
        ''' id; no user id is passed. On success the caller owns the connection through the returned
        ''' reader, and a failing ExecuteReader closes it here before the exception is rethrown.
        ''' </summary>
        Private Function ContactLoadByCVR_DR(contactListId As Integer, CVR As String, additionalVendorContactId As Integer) As SqlDataReader
            Dim connection As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim command As New SqlCommand("Contact_LoadByCVR", connection) With {
                .CommandType = CommandType.StoredProcedure
            }
            command.Parameters.Add("@contactListId", SqlDbType.Int).Value = contactListId
            command.Parameters.Add("@cvr", SqlDbType.NVarChar, 20).Value = CVR
            command.Parameters.Add("@additionalVendorContactId", SqlDbType.Int).Value = additionalVendorContactId
            connection.Open()
            Try
                Return command.ExecuteReader(CommandBehavior.CloseConnection)
            Catch
                connection.Close()
                Throw
            End Try
        End Function

    End Class
End Namespace

' Persists and queries address-book contacts through SQL Server stored procedures, with one
' procedure per operation. Most methods open a new SqlConnection, bind parameters, execute the
' procedure and close the connection in a Finally block. Results come back through output
' parameters, the procedure's RETURN status or a data reader. Save is the central path: it writes
' the contact row and reads back the id, first letter, feedback text and log ids. It then hands
' those ids to the address, e-mail, phone, part and conversation savers, so child records are
' written against the id just returned. Delete, MultipleDelete and Merge write a log entry before
' their procedure runs, and EnablePrimaryPerson writes one after. LoadPrimaryPersonByCompanyId
' reads one row through a reader that owns its connection and maps it, with its primary address,
' e-mail and phone, into a Person.
Imports Microsoft.Data.SqlClient
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Interfaces
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.ConversationV2
Imports GartaNia.Fundamentals.Model.Grids
Imports GartaNia.Fundamentals.Model.Interfaces
Imports GartaNia.Fundamentals.Model.Log
Imports GartaNia.Fundamentals.Model.MergeAddresses
Imports GartaNia.Fundamentals.Model.Users
Imports Gartania.StringHelperFunctions.String
Imports GartaNia.Fundamentals.Classes

Namespace Model.Providers.Database
    Partial Public Class Contact
        Inherits AddressBook.Contact


#Region " Methods and functions "

#Region " Public Methods "

        ''' <summary>
        ''' Saves the object in the database.
        ''' </summary>
        ''' <returns>The id value created by the the database.</returns>
        ''' <remarks></remarks>
        Public Overrides Function Save(ByVal contact As GartaNia.Fundamentals.Model.AddressBook.Contact, discardAnotherUserChanges As Boolean, ByRef firstLetter As String, ByRef feedBackMessages As String, Optional ByVal saveAllProperties As Boolean = True, Optional ByRef logEntryId As Integer = Nothing, Optional ByRef logEntryDataId As Integer = Nothing, Optional ByVal userId As Integer = Integer.MinValue, Optional callerSource As CallerSource = CallerSource.General) As Integer

            ' The connection is opened just before execution and closed only in the Finally at the
            ' end, so it stays open while the child lists, parts and conversation items below are
            ' saved.
            Dim con As SqlConnection = New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As SqlCommand = New SqlCommand("Contact_Save", con)

            ' Integer.MinValue marks that no user was given, and the provider's user is used
            ' instead. Only @createdBy and the later part save use this value. With userId = 42
            ' the row gets createdBy 42, while @lastEditedBy is always DatabaseProvider.UserId.
            If userId = Integer.MinValue Then userId = DatabaseProvider.UserId

            Try
                cmd.Parameters.Add("@ContactId", SqlDbType.Int).Value = contact.ContactId
                cmd.Parameters.Add("@TableId", SqlDbType.Int).Value = contact.TableId
                cmd.Parameters.Add("@DisplayName", SqlDbType.NVarChar, 255).Value = contact.DisplayName
                cmd.Parameters.Add("@UrlAddress", SqlDbType.NVarChar, 255).Value = contact.UrlAddress
                cmd.Parameters.Add("@ContactTypeId", SqlDbType.Int).Value = contact.ContactTypeId
                cmd.Parameters.Add("@createdBy", SqlDbType.Int).Value = userId
                cmd.Parameters.Add("@lastEditedBy", SqlDbType.Int).Value = DatabaseProvider.UserId
                ' The parameter is typed Xml, so CustomData passes through RemoveIllegalXMLChars
                ' before it is bound.
                cmd.Parameters.Add("@customdata", SqlDbType.Xml).Value = GartaNia.Fundamentals.Functions.String.RemoveIllegalXMLChars(contact.CustomData)
                ' The flag is only forwarded. This method does no concurrency check of its own.
                cmd.Parameters.Add("@discardAnotherUserChanges", SqlDbType.Bit).Value = discardAnotherUserChanges

                ' Every contact sends @FirstName and @LastName. Only a Person supplies real
                ' values; any other contact type sends empty strings, so the parameter set is the
                ' same for all types.
                If TypeOf contact Is Model.AddressBook.Person Then
                    cmd.Parameters.Add("@FirstName", SqlDbType.NVarChar, 100).Value = CType(contact, Model.AddressBook.Person).FirstName
                    cmd.Parameters.Add("@LastName", SqlDbType.NVarChar, 100).Value = CType(contact, Model.AddressBook.Person).LastName
                Else
                    cmd.Parameters.Add("@FirstName", SqlDbType.NVarChar, 100).Value = ""
                    cmd.Parameters.Add("@LastName", SqlDbType.NVarChar, 100).Value = ""
                End If

                cmd.Parameters.Add("@Account", SqlDbType.NVarChar, 255).Value = contact.Account
                cmd.Parameters.Add("@SynchronizeSource", SqlDbType.Int).Value = contact.SynchronizeSource
                cmd.Parameters.Add("@SynchronizeIdentifier", SqlDbType.NVarChar, 255).Value = contact.SynchronizeIdentifier

                ' A Nothing Position is sent as an empty string rather than left unset.
                If Not (contact.Position Is Nothing) Then
                    cmd.Parameters.Add("@Position", SqlDbType.NVarChar, 100).Value = contact.Position
                Else
                    cmd.Parameters.Add("@Position", SqlDbType.NVarChar, 100).Value = ""
                End If

                ' The procedure fills @ReturnId and @FirstLetter, which are read back after
                ' ExecuteNonQuery. @FirstLetter holds at most one character.
                cmd.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.Output
                cmd.Parameters.Add("@FirstLetter", SqlDbType.NVarChar, 1).Direction = ParameterDirection.Output

                ' @Punit is added only for a Company, so for persons and other types the parameter
                ' is absent from the call. @CVR is always present and stays empty unless a Company
                ' has a non-empty CVR.
                If TypeOf contact Is Model.AddressBook.Company Then
                    cmd.Parameters.Add("@Punit", SqlDbType.BigInt).Value = CType(contact, Model.AddressBook.Company).Punit
                    If (Not String.IsNullOrEmpty(CType(contact, Model.AddressBook.Company).CVR)) Then cmd.Parameters.Add("@CVR", SqlDbType.NVarChar, 20).Value = CType(contact, Model.AddressBook.Company).CVR Else cmd.Parameters.Add("@CVR", SqlDbType.NVarChar, 20).Value = ""
                Else
                    cmd.Parameters.Add("@CVR", SqlDbType.NVarChar, 20).Value = ""
                End If

                ' Same pattern for the person identifiers. A Person sends its CPR (empty when
                ' Nothing or "") and CPRAccepted; every other type sends an empty CPR and False.
                If TypeOf contact Is Model.AddressBook.Person Then
                    If (Not String.IsNullOrEmpty(CType(contact, Model.AddressBook.Person).CPR)) Then cmd.Parameters.Add("@CPR", SqlDbType.NVarChar, 50).Value = CType(contact, Model.AddressBook.Person).CPR Else cmd.Parameters.Add("@CPR", SqlDbType.NVarChar, 50).Value = ""
                    cmd.Parameters.Add("@CPRAccepted", SqlDbType.Bit).Value = CType(contact, Model.AddressBook.Person).CPRAccepted
                Else
                    cmd.Parameters.Add("@CPR", SqlDbType.NVarChar, 50).Value = ""
                    cmd.Parameters.Add("@CPRAccepted", SqlDbType.Bit).Value = False
                End If

                ' A year of 1900 or earlier, such as an unset Date whose year is 1, leaves
                ' @ModificationDate out of the call entirely. A year of 1901 or later is sent.
                If contact.ModificationDate.Year > 1900 Then cmd.Parameters.Add("@ModificationDate", SqlDbType.DateTime).Value = contact.ModificationDate

                ' @Localization is sent only when the contact has a value and the license includes
                ' the CultureSettings module. Otherwise the parameter is omitted even if a value
                ' is set.
                If Not String.IsNullOrEmpty(contact.Localization) AndAlso License.HasModule(Model.License.LicenseType.CultureSettings) Then cmd.Parameters.Add("@Localization", SqlDbType.NVarChar).Value = contact.Localization
                cmd.Parameters.Add("@Language", SqlDbType.Int).Value = contact.Language
                cmd.Parameters.Add("@ValidationType", SqlDbType.Int).Value = contact.ValidationType
                cmd.Parameters.Add("@DigitalValidationType", SqlDbType.Int).Value = contact.DigitalValidationType
                ' Optional inputs: @ApplicationName is omitted when empty, and @SourceId is
                ' omitted when zero or negative. A SourceId of 0, for example, never reaches the
                ' procedure.
                If Not String.IsNullOrEmpty(contact.ApplicationName) Then cmd.Parameters.Add("@ApplicationName", SqlDbType.NVarChar, 50).Value = contact.ApplicationName
                If contact.SourceId > 0 Then cmd.Parameters.Add("@SourceId", SqlDbType.Int).Value = contact.SourceId
                cmd.Parameters.Add("@Options", SqlDbType.Int).Value = CInt(contact.Options)
                ' @LimitOfCountContacts goes in with this object's LimitOfCountContacts value. It
                ' is declared InputOutput on the next line, so the procedure can return a changed
                ' value, which is parsed after execution.
                cmd.Parameters.Add("@LimitOfCountContacts", SqlDbType.Int).Value = LimitOfCountContacts
                cmd.Parameters("@LimitOfCountContacts").Direction = ParameterDirection.InputOutput
                ' Output-only parameters: the feedback text (up to 2000 characters) and the two
                ' log ids produced by the call, which are then handed to every child save below.
                cmd.Parameters.Add("@FeedBackMessages", SqlDbType.NVarChar, 2000).Direction = ParameterDirection.Output
                cmd.Parameters.Add("@LogEntryId", SqlDbType.Int).Direction = ParameterDirection.Output
                cmd.Parameters.Add("@LogEntryDataId", SqlDbType.Int).Direction = ParameterDirection.Output
                cmd.CommandType = CommandType.StoredProcedure
                con.Open()
                cmd.ExecuteNonQuery()

                ' The id from the procedure is written back into the contact before any child is
                ' saved. A contact saved for the first time therefore has its real id when its
                ' lists, parts and conversation items are stored, and this same id is the
                ' function's result.
                contact.ContactId = CInt(cmd.Parameters("@ReturnId").Value)
                ' A NULL @FirstLetter becomes an empty string, because DBNull converts to ""
                ' through ToString.
                firstLetter = cmd.Parameters("@FirstLetter").Value.ToString()
                ' The ByRef feedBackMessages is overwritten only when the procedure returns text.
                ' On NULL the caller's previous value is kept, and if that value is Nothing the
                ' next line turns it into String.Empty, so the caller never gets Nothing back.
                If cmd.Parameters("@FeedBackMessages").Value IsNot DBNull.Value Then
                    feedBackMessages = cmd.Parameters("@FeedBackMessages").Value.ToString()
                End If
                If feedBackMessages Is Nothing Then feedBackMessages = String.Empty
                Dim limitOfCountContactsResult As Integer = 0
                Integer.TryParse(cmd.Parameters("@LimitOfCountContacts").Value.ToString(), limitOfCountContactsResult)

                ' TryParse always assigns its result. A NULL output gives "", which sets the id to
                ' 0, so 0 is what the child saves receive; an output of 517 gives 517. The
                ' caller's passed-in values are replaced either way.
                Integer.TryParse(cmd.Parameters("@LogEntryId").Value.ToString(), logEntryId)
                Integer.TryParse(cmd.Parameters("@LogEntryDataId").Value.ToString(), logEntryDataId)

                ' When saveAllProperties is False, only the address, e-mail and phone lists are
                ' skipped. Parts and conversation items below are still saved.
                If (saveAllProperties) Then

                    ' Each list is saved against the contact's TableId and the id just returned,
                    ' together with the log ids read above. The CType casts require
                    ' DatabaseProvider to expose these concrete database types; otherwise they
                    ' throw InvalidCastException.
                    CType(DatabaseProvider.Address, Address).SaveList(contact.TableId, contact.ContactId, contact.Addresses, logEntryId, logEntryDataId)
                    CType(DatabaseProvider.EmailAddress, EmailAddress).SaveList(contact.TableId, contact.ContactId, contact.EmailAddresses, logEntryId, logEntryDataId)
                    CType(DatabaseProvider.Phone, Phone).SaveList(contact.TableId, contact.ContactId, contact.Phones, logEntryId, logEntryDataId)
                End If

                ' Parts are saved only when the procedure returned a positive id. The part save
                ' receives the contact object itself, NoCopy, two True flags and the resolved
                ' userId.
                If contact.ContactId > 0 Then
                    CType(DatabaseProvider.Part, Part).SaveList(contact, logEntryDataId, logEntryId, Model.Part.Part.CopyPartsFromDocumentToParentFile.NoCopy, True, True, userId)
                End If

                ' Conversation items are stored for the contact id under TableId.Companies with
                ' the same log ids. This call is guarded neither by saveAllProperties nor by the
                ' id check above.
                Global.GartaNia.Fundamentals.Model.ConversationV2.Conversation.SaveListForObject(DatabaseProvider, contact.ContactId, TableId.Companies, contact.ConversationItems, logEntryId, logEntryDataId)

            Finally
                ' There is no Catch, so any exception from the procedure or a child save
                ' propagates to the caller after the connection is closed, and no id is returned.
                con.Close()
            End Try

            ' Returns the id written back after execution, the same value now held in
            ' contact.ContactId.
            Return contact.ContactId
        End Function

        ''' <summary>
        ''' Disables the contact and its subcontacts.
        ''' </summary>
        ''' <param name="contactIdList">Contact id to disable.</param>
        ''' <remarks></remarks>
        Public Overrides Sub DisableContact(ByVal contactIdList As String)

            Dim con As SqlConnection = New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As SqlCommand = New SqlCommand("Contact_Disable", con)

            Try
                ' The id list is neither parsed nor validated here; it goes to the procedure as
                ' one NVarChar value. The user id comes from CurrentUser, whereas Save uses
                ' DatabaseProvider.UserId.
                cmd.Parameters.Add("@contactIdList", SqlDbType.NVarChar).Value = contactIdList
                cmd.Parameters.Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.CurrentUser.UserId
                cmd.CommandType = CommandType.StoredProcedure
                con.Open()
                cmd.ExecuteNonQuery()
            Finally
                con.Close()
            End Try

        End Sub

        ''' <summary>
        ''' Enables the contact and its subcontacts.
        ''' </summary>
        ''' <param name="contactIdList">Contact id list to enable in string format.</param>
        ''' <remarks></remarks>
        Public Overrides Sub EnableContact(ByVal contactIdList As String)

            Dim con As SqlConnection = New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As SqlCommand = New SqlCommand("Contact_Enable", con)

            Try
                ' Mirrors DisableContact with the same parameters; only the procedure name
                ' differs. Neither method writes a log entry.
                cmd.Parameters.Add("@contactIdList", SqlDbType.NVarChar).Value = contactIdList
                cmd.Parameters.Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.CurrentUser.UserId
                cmd.CommandType = CommandType.StoredProcedure
                con.Open()
                cmd.ExecuteNonQuery()
            Finally
                con.Close()
            End Try

        End Sub

        ''' <summary>
        ''' Deletes the object from the database.
        ''' </summary>
        ''' <remarks></remarks>
        Public Overrides Sub Delete(ByVal contactId As Integer)

            ' The delete log entry is written before the procedure runs, so it exists even if
            ' Contact_Delete then throws. It is recorded under TableId.Companies with empty texts
            ' and 0 as the last argument.
            GartaNia.Fundamentals.Model.Log.LogEntry.Log(DatabaseProvider, contactId, TableId.Companies, DatabaseProvider.UserId, GartaNia.Fundamentals.Model.Log.LogEntry.ActionType.Delete, "", "", 0)

            Dim con As SqlConnection = New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As SqlCommand = New SqlCommand("Contact_Delete", con)

            Try
                ' Only the id is sent. Unlike Disable and Enable, no user id is passed.
                cmd.Parameters.Add("@contactId", SqlDbType.Int).Value = contactId
                cmd.CommandType = CommandType.StoredProcedure
                con.Open()
                cmd.ExecuteNonQuery()
            Finally
                con.Close()
            End Try

        End Sub

        ''' <summary>
        ''' Delete contacts from idListString.
        ''' </summary>
        ''' <param name="idListString"></param>
        ''' <remarks></remarks>
        Public Overrides Sub MultipleDelete(ByVal idListString As String)
            ' A Nothing list throws at Split. Empty entries are skipped when logging, so "3,,5,"
            ' logs only 3 and 5. A non-numeric entry makes CType throw, which stops the method
            ' before the procedure is called, but entries before it have already been logged.
            Dim contacts As String() = idListString.Split(","c)

            For Each s As String In contacts
                If String.IsNullOrEmpty(s) = False Then GartaNia.Fundamentals.Model.Log.LogEntry.Log(DatabaseProvider, CType(s, Integer), TableId.Companies, DatabaseProvider.UserId, GartaNia.Fundamentals.Model.Log.LogEntry.ActionType.Delete, "", "", 0)
            Next

            Dim con As SqlConnection = New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As SqlCommand = New SqlCommand("Contact_MultipleDelete", con)

            Try
                ' The procedure receives the original string, including any empty entries, not the
                ' ids parsed above.
                cmd.Parameters.Add("@param", SqlDbType.NVarChar).Value = idListString
                cmd.CommandType = CommandType.StoredProcedure
                con.Open()
                cmd.ExecuteNonQuery()
            Finally
                con.Close()
            End Try
        End Sub

        ''' <summary>
        ''' Move the contact and its subcontacts.
        ''' </summary>
        ''' <remarks></remarks>
        Public Overrides Sub Move(ByVal contactId As Integer, ByVal contactTypeId As Integer, ByVal moveChildPersons As Boolean)

            Dim con As SqlConnection = New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As SqlCommand = New SqlCommand("Contact_Move", con)

            Try
                ' Sends the contact, its target contact type, whether child persons move with it,
                ' and the current user's id. Nothing is logged here.
                cmd.Parameters.Add("@ContactId", SqlDbType.Int).Value = contactId
                cmd.Parameters.Add("@ContactTypeId", SqlDbType.Int).Value = contactTypeId
                cmd.Parameters.Add("@MoveChildPersons", SqlDbType.Bit).Value = moveChildPersons
                cmd.Parameters.Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.CurrentUser.UserId
                cmd.CommandType = CommandType.StoredProcedure
                con.Open()
                cmd.ExecuteNonQuery()
            Finally
                con.Close()
            End Try

        End Sub

        ''' <summary>
        ''' Checks if the name already exists.
        ''' </summary>
        ''' <returns>Returns true if the name already exists on the database or false if it does not.</returns>
        ''' <remarks></remarks>
        Public Overrides Function CheckName(ByVal id As Integer, ByVal name As String, ByVal type As TableId) As Boolean
            Dim con As SqlConnection = New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As SqlCommand = New SqlCommand("Contact_CheckName", con)

            ' Parameters are built before the Try, so only opening and executing are guarded by
            ' the Finally.
            cmd.Parameters.Add("@id", SqlDbType.Int).Value = id
            cmd.Parameters.Add("@Name", SqlDbType.NVarChar, 255).Value = name
            cmd.Parameters.Add("@type", SqlDbType.Int).Value = type
            ' ReturnValue binds the procedure's RETURN status, not a result set. It is read after
            ' the connection has been closed, which works because ADO.NET copies return and output
            ' values onto the parameter objects when execution completes.
            cmd.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
            cmd.CommandType = CommandType.StoredProcedure

            Try
                con.Open()
                cmd.ExecuteNonQuery()
            Finally
                con.Close()
            End Try

            ' CBool maps any non-zero status to True. RETURN 1 or 2 gives True (the name already
            ' exists), and RETURN 0 gives False.
            Dim checkNameResult As Boolean = CBool(cmd.Parameters("@ReturnId").Value)
            con.Dispose()

            Return checkNameResult

        End Function

        ''' <summary>
        ''' Checks if the Contact is in Use.
        ''' </summary>
        ''' <returns>Returns true if the Contact is in use or false if it not.</returns>
        ''' <remarks></remarks>
        Public Overrides Function InUse(ByVal contactId As Integer) As Boolean
            Dim con As SqlConnection = New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As SqlCommand = New SqlCommand("Contact_InUse", con)

            Try
                cmd.Parameters.Add("@ContactId", SqlDbType.Int).Value = contactId
                ' Same return-status pattern as CheckName, except the parameters are added inside
                ' the Try. A non-zero RETURN yields True, meaning the contact is in use.
                cmd.Parameters.Add("@ReturnResult", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
                cmd.CommandType = CommandType.StoredProcedure
                con.Open()
                cmd.ExecuteNonQuery()
            Finally
                con.Close()
            End Try

            Return CBool(cmd.Parameters("@ReturnResult").Value)
        End Function

        ''' <summary>
        ''' Check if the Account already exists.
        ''' </summary>
        ''' <param name="id">Identifier.</param>
        ''' <param name="account">Account.</param>
        ''' <returns>Boolean.</returns>
        ''' <remarks></remarks>
        Public Overrides Function CheckAccount(ByVal id As Integer, ByVal account As String) As Boolean
            Dim con As SqlConnection = New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As SqlCommand = New SqlCommand("Contact_CheckAccount", con)

            cmd.Parameters.Add("@id", SqlDbType.Int).Value = id
            cmd.Parameters.Add("@Account", SqlDbType.NVarChar, 255).Value = account
            ' Return-status pattern as in CheckName, with the id sent alongside the account. A
            ' non-zero RETURN yields True, meaning the account already exists.
            cmd.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
            cmd.CommandType = CommandType.StoredProcedure

            Try
                con.Open()
                cmd.ExecuteNonQuery()
            Finally
                con.Close()
            End Try

            Dim checkAccountResult As Boolean = CBool(cmd.Parameters("@ReturnId").Value)
            con.Dispose()

            Return checkAccountResult
        End Function

        ''' <summary>
        ''' Check if the CVR number already exists.
        ''' </summary>
        ''' <param name="id">Identifier.</param>
        ''' <param name="cvr">Cvr.</param>
        ''' <returns>Boolean.</returns>
        ''' <remarks></remarks>
        Public Overrides Function CheckCVR(ByVal id As Integer, ByVal cvr As String) As Boolean
            Dim con As SqlConnection = New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As SqlCommand = New SqlCommand("Contact_CheckCVR", con)

            cmd.Parameters.Add("@id", SqlDbType.Int).Value = id
            ' Same return-status check for the CVR value. A non-zero RETURN yields True.
            cmd.Parameters.Add("@CVR", SqlDbType.NVarChar, 50).Value = cvr
            cmd.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
            cmd.CommandType = CommandType.StoredProcedure

            Try
                con.Open()
                cmd.ExecuteNonQuery()
            Finally
                con.Close()
            End Try

            Dim checkCVRResult As Boolean = CBool(cmd.Parameters("@ReturnId").Value)
            con.Dispose()

            Return checkCVRResult
        End Function

        ''' <summary>
        ''' Check if the PNumber already exists.
        ''' </summary>
        ''' <param name="contactId">Contact identifier.</param>
        ''' <param name="pNumber">PNumber.</param>
        ''' <returns>Boolean.</returns>
        ''' <remarks></remarks>
        Public Overrides Function CheckPNumber(ByVal contactId As Integer, ByVal pNumber As Long) As Boolean
            Dim con As SqlConnection = New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As SqlCommand = New SqlCommand("Contact_CheckPNumber", con)

            cmd.Parameters.Add("@contactId", SqlDbType.Int).Value = contactId
            ' The Long pNumber is bound as BigInt, the same SQL type Save uses for @Punit. A
            ' non-zero RETURN yields True.
            cmd.Parameters.Add("@pNumber", SqlDbType.BigInt).Value = pNumber
            cmd.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
            cmd.CommandType = CommandType.StoredProcedure

            Try
                con.Open()
                cmd.ExecuteNonQuery()
            Finally
                con.Close()
            End Try

            Dim checkPNumberResult As Boolean = CBool(cmd.Parameters("@ReturnId").Value)
            con.Dispose()

            Return checkPNumberResult
        End Function

        ''' <summary>
        ''' Merge companies.
        ''' </summary>
        ''' <param name="sourceRecordId">Source record identifier.</param>
        ''' <param name="destinationRecordId">Destination record identifier.</param>
        ''' <param name="override">Override.</param>
        ''' <remarks></remarks>
        Public Overrides Sub Merge(sourceRecordId As Integer, destinationRecordId As Integer, override As Boolean)

            ' The JoinCompanies log entry is written for the source record before the merge runs,
            ' so it is present even if the procedure fails.
            GartaNia.Fundamentals.Model.Log.LogEntry.Log(DatabaseProvider, sourceRecordId, TableId.Companies, DatabaseProvider.UserId, GartaNia.Fundamentals.Model.Log.LogEntry.ActionType.JoinCompanies, "", "", 0)

            Dim con As SqlConnection = New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As SqlCommand = New SqlCommand("Contact_CompanyMerge", con)

            cmd.Parameters.Add("@Source", SqlDbType.Int).Value = sourceRecordId
            cmd.Parameters.Add("@Destination", SqlDbType.Int).Value = destinationRecordId
            ' override is only forwarded; nothing in this method branches on it.
            cmd.Parameters.Add("@Override", SqlDbType.Bit).Value = override
            cmd.CommandType = CommandType.StoredProcedure

            Try
                con.Open()
                cmd.ExecuteNonQuery()
            Finally
                con.Close()
                ' Dispose is in the Finally here, so the connection is released on both success
                ' and failure.
                con.Dispose()
            End Try
        End Sub

        ''' <summary>
        ''' Set a person as company primary one.
        ''' </summary>
        ''' <param name="companyId">Company identifier.</param>
        ''' <param name="personId">Person identifier.</param>
        ''' <remarks></remarks>
        Public Overrides Sub EnablePrimaryPerson(companyId As Integer, personId As Integer)

            Dim con As SqlConnection = New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As SqlCommand = New SqlCommand("Contact_EnablePrimaryPerson", con)

            cmd.Parameters.Add("@CompanyId", SqlDbType.Int).Value = companyId
            cmd.Parameters.Add("@PersonId", SqlDbType.Int).Value = personId
            cmd.CommandType = CommandType.StoredProcedure

            Try
                con.Open()
                cmd.ExecuteNonQuery()
            Finally
                con.Close()
                con.Dispose()
            End Try

            ' The log entry is written only after the procedure returns without error, so an
            ' exception skips it. It is recorded against personId rather than companyId.
            GartaNia.Fundamentals.Model.Log.LogEntry.Log(DatabaseProvider, personId, TableId.Companies, DatabaseProvider.UserId, GartaNia.Fundamentals.Model.Log.LogEntry.ActionType.SetAsPrimaryPerson, "", "", 0)
        End Sub

        ''' <summary>
        ''' Disable the company primary person.
        ''' </summary>
        ''' <param name="companyId">Company identifier.</param>
        ''' <param name="personId">Person identifier.</param>
        ''' <remarks></remarks>
        Public Overrides Sub DisablePrimaryPerson(companyId As Integer, personId As Integer)

            Dim con As SqlConnection = New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As SqlCommand = New SqlCommand("Contact_DisablePrimaryPerson", con)

            ' Same parameters as EnablePrimaryPerson, but no log entry is written.
            cmd.Parameters.Add("@CompanyId", SqlDbType.Int).Value = companyId
            cmd.Parameters.Add("@PersonId", SqlDbType.Int).Value = personId
            cmd.CommandType = CommandType.StoredProcedure

            Try
                con.Open()
                cmd.ExecuteNonQuery()
            Finally
                con.Close()
                con.Dispose()
            End Try
        End Sub

        ''' <summary>
        ''' Returns an string array with the Firstletters.
        ''' </summary>
        ''' <returns>String array.</returns>
        ''' <remarks></remarks>
        Public Overrides Function GetFirstLetters(ByVal contactListId As Integer, ByVal tableId As TableId, ByVal canViewDisabledContacts As Boolean) As Char()

            Dim con As SqlConnection = New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As SqlCommand = New SqlCommand("Contact_GetFirstLetters", con)

            cmd.Parameters.Add("@contactListId", SqlDbType.Int).Value = contactListId
            cmd.Parameters.Add("@tableId", SqlDbType.Int).Value = tableId
            cmd.Parameters.Add("@CanViewDisabledContacts", SqlDbType.Bit).Value = canViewDisabledContacts
            cmd.CommandType = CommandType.StoredProcedure

            Dim dr As SqlDataReader = Nothing
            Try
                con.Open()
                ' CloseConnection ties the connection to the reader, so closing the reader also
                ' closes the connection.
                dr = cmd.ExecuteReader(CommandBehavior.CloseConnection)
                ' Stays Nothing when no row has text, in which case the function returns Nothing
                ' rather than an empty array.
                Dim chars As Char() = Nothing

                While dr.Read()
                    ' Rows whose first column is NULL or empty are skipped, since DBNull.ToString
                    ' gives "".
                    If dr(0).ToString.Length > 0 Then
                        If chars IsNot Nothing Then
                            ' The array grows by one element for each kept row, copying the
                            ' existing elements each time.
                            Array.Resize(chars, chars.Length + 1)
                        Else
                            Array.Resize(chars, 1)
                        End If
                        ' Only the first character of each value is kept. Rows "A", "" and "Bc"
                        ' give the array A, B.
                        chars(chars.Length - 1) = (dr(0).ToString(0))
                    End If
                End While
                ' Closing here and again in the Finally does no harm, because Close on a closed
                ' reader does nothing. The Finally also covers the Return path and any exception.
                dr.Close()

                Return chars
            Finally
                If dr IsNot Nothing Then dr.Close()
                con.Close()
            End Try
        End Function

        ''' <summary>
        ''' Loads the parts count by contact type id (subcontact type count).
        ''' </summary>
        ''' <param name="tableId">The table id.</param>
        ''' <param name="contactTypeId">The contact type id.</param>
        ''' <returns>The parts count by contact type id (subcontact type count).</returns>
        Public Overrides Function LoadPartsCountByContactTypeId(ByVal tableId As TableId, ByVal contactTypeId As String) As Integer

            Dim con As SqlConnection = New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As SqlCommand = New SqlCommand("Contact_LoadPartsCountByContactTypeId", con)

            cmd.Parameters.Add("@TableId", SqlDbType.Int).Value = tableId
            ' The contact type id is passed as a string whose declared size comes from
            ' ContactTypeListMaxLength.
            cmd.Parameters.Add("@ContactTypeId", SqlDbType.NVarChar, ContactTypeListMaxLength).Value = contactTypeId
            cmd.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
            cmd.CommandType = CommandType.StoredProcedure

            Try
                con.Open()
                ' ExecuteScalar's result is discarded. The count comes only from the RETURN status
                ' read below.
                cmd.ExecuteScalar()
            Finally
                con.Close()
            End Try

            ' Read after the connection is closed, like the return values in the Check methods.
            ' CInt converts the status to the count returned.
            Dim partsCountByContactTypeId As Integer = CInt(cmd.Parameters("@ReturnId").Value)

            Return partsCountByContactTypeId

        End Function

#End Region

#Region " Private Methods "

        ''' <summary>
        ''' Loads the primary person by company id.
        ''' </summary>
        ''' <param name="companyId">The company id.</param>
        ''' <returns>The primary person by company id.</returns>
        Public Overrides Function LoadPrimaryPersonByCompanyId(ByVal companyId As Integer) As Model.AddressBook.Person

            Dim objectData As Model.AddressBook.Person = Nothing

            Dim dataReader As Contact_LoadPrimaryPersonByCompanyId = Nothing
            Try
                ' The raw SqlDataReader from the helper is wrapped in the
                ' Contact_LoadPrimaryPersonByCompanyId type, whose properties FillProperties
                ' reads.
                dataReader = New Contact_LoadPrimaryPersonByCompanyId(Contact_LoadPrimaryPersonByCompanyId_DR(companyId))
                ' Only the first row is used; any further rows are ignored.
                If dataReader.Read Then
                    objectData = New Model.AddressBook.Person(Provider)
                    FillProperties(objectData, dataReader)
                    ' we have read all the objecte datas from the database, look now for the children
                    Dim _ads = objectData.Addresses
                    Dim _ets = objectData.EmailAddresses
                    Dim _pns = objectData.Phones
                    Dim _pls = objectData.PartList
                End If
            Finally
                ' The reader's connection was opened with CloseConnection and stays open until the
                ' reader is closed. This Finally closes the wrapper even when FillProperties
                ' throws.
                If dataReader IsNot Nothing Then
                    dataReader.Close()
                End If
            End Try

            ' Nothing when the company has no matching row.
            Return objectData

        End Function

        ''' <summary>
        ''' Fills the properties.
        ''' </summary>
        ''' <param name="objectData">The contactperson objex.</param>
        ''' <param name="dr">The data reader.</param>
        ''' <remarks>In this method the contactpersonobject is initialized with the dr
        ''' before the reader is actually getting any data.</remarks>
        Private Sub FillProperties(ByVal objectData As Model.AddressBook.Person, ByVal dr As GartaNia.Fundamentals.Model.Providers.Database.Contact.Contact_LoadPrimaryPersonByCompanyId)
            ' only loading the properties back from the database. Use different load method in order to load the rest

            objectData.ContactId = dr.ContactId
            objectData.DisplayName = dr.DisplayName
            objectData.UrlAddress = dr.UrlAddress
            objectData.ContactTypeId = dr.ContactTypeId

            ' change management
            objectData.Created = dr.Created
            objectData.CreatedBy = dr.CreatedBy
            objectData.CreatedBy_Name = dr.CreatedBy_Name

            ' Each fill makes one UserInformation.LoadById call per user, passing both the stored
            ' id and name, so two extra lookups run for every person loaded.
            objectData.CreatedBy_DisplayName = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.CreatedBy, dr.CreatedBy_Name).DisplayName

            objectData.LastEdited = dr.LastEdited
            objectData.LastEditedBy = dr.LastEditedBy
            objectData.LastEditedBy_Name = dr.LastEditedBy_Name

            objectData.LastEditedBy_DisplayName = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.LastEditedBy, dr.LastEditedBy_Name).DisplayName


            objectData.CustomData = dr.CustomData
            objectData.Account = dr.Account
            ' The stored number is cast to the SynchronizeSource enum.
            objectData.SynchronizeSource = CType(dr.SynchronizeSource, SynchronizeSource)
            objectData.SynchronizeIdentifier = dr.SynchronizeIdentifier

            objectData.FirstLetter = dr.FirstLetter
            objectData.Disabled = dr.Disabled
            objectData.FirstName = dr.FirstName
            objectData.LastName = dr.LastName
            objectData.IsPrimary = dr.IsPrimary
            objectData.Position = dr.Position
            objectData.CustomData = dr.CustomData

            ' A primary address is built only when the row carries an AddressId greater than 0;
            ' otherwise PrimaryAddress is left unassigned. The address is marked Primary and
            ' linked through RecordId to the contact and through TableId to the person's table.
            If dr.AddressId > 0 Then
                Dim newAddress As GartaNia.Fundamentals.Model.Users.Address = New GartaNia.Fundamentals.Model.Users.Address(DatabaseProvider)
                newAddress.AddressId = dr.AddressId
                newAddress.AddressTypeId = dr.AddressTypeId
                newAddress.City = dr.City
                newAddress.Region = dr.Region
                newAddress.Country = dr.Country
                newAddress.Primary = True
                newAddress.RecordId = dr.ContactId
                newAddress.Street = dr.Street
                newAddress.TableId = objectData.TableId
                newAddress.ZipCode = dr.ZipCode
                objectData.PrimaryAddress = newAddress
            End If

            ' Same rule for e-mail: a positive EmailAddressId is required, and the e-mail is
            ' marked Primary and linked to the contact and table.
            If dr.EmailAddressId > 0 Then
                Dim newEmail As GartaNia.Fundamentals.Model.Users.EmailAddress = New GartaNia.Fundamentals.Model.Users.EmailAddress(DatabaseProvider)
                newEmail.Address = dr.Email
                newEmail.EmailAddressTypeId = dr.EmailTypeId
                newEmail.EmailAddressId = dr.EmailAddressId
                newEmail.Primary = True
                newEmail.RecordId = dr.ContactId
                newEmail.TableId = objectData.TableId
                objectData.PrimaryEmailAddress = newEmail
            End If

            ' Same rule for the phone: a positive PhoneId is required, and the phone is linked
            ' through RecordId and TableId.
            If dr.PhoneId > 0 Then
                Dim newPhone As GartaNia.Fundamentals.Model.Users.Phone = New GartaNia.Fundamentals.Model.Users.Phone(DatabaseProvider)
                newPhone.PhoneId = dr.PhoneId
                newPhone.PhoneNumber = dr.PhoneNumber
                newPhone.PhoneTypeId = dr.PhoneTypeId
                newPhone.RecordId = dr.ContactId
                newPhone.TableId = objectData.TableId
                objectData.PrimaryPhoneNumber = newPhone
            End If

        End Sub


        ''' <summary>
        ''' Returns the sqldatareader created when executing the sql command Contact_LoadPrimaryPersonByCompanyId.
        ''' </summary>
        ''' <param name="companyId">The company id.</param>
        ''' <returns>The sqldatareader created when executing the sql command Contact_LoadPrimaryPersonByCompanyId.</returns>
        Private Function Contact_LoadPrimaryPersonByCompanyId_DR(ByVal companyId As Integer) As SqlDataReader

            Dim con As SqlConnection = New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As SqlCommand = New SqlCommand("Contact_LoadPrimaryPersonByCompanyId", con)

            cmd.Parameters.Add("@CompanyId", SqlDbType.Int).Value = companyId
            cmd.CommandType = CommandType.StoredProcedure

            ' The connection is opened before the Try, so a failure in Open propagates before any
            ' reader exists.
            con.Open()

            ' Once the reader is returned, the connection is closed only when the caller closes it.
            Try
                Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
            Catch
                con.Close()
                Throw
            End Try

        End Function


        ''' <summary>
        ''' Loads the lists ids by contact id for contact.
        ''' </summary>
        ''' <returns>The lists ids by contact id by table id.</returns>
        ''' <remarks></remarks>
        Public Overrides Function LoadListIdsByContactId(contactId As Integer, tableId As Integer) As String

            Dim con As SqlConnection = New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As SqlCommand = New SqlCommand("Contact_GetListsByContactId", con)

            cmd.Parameters.Add("@TableId", SqlDbType.Int).Value = tableId
            cmd.Parameters.Add("@ContactId", SqlDbType.Int).Value = contactId
            ' The lists come back as a single output string of up to 4000 characters rather than
            ' as rows.
            cmd.Parameters.Add("@ResultList", SqlDbType.NVarChar, 4000).Direction = ParameterDirection.Output
            cmd.CommandType = CommandType.StoredProcedure

            Try
                con.Open()
                cmd.ExecuteNonQuery()
                ' The Return is inside the Try, so the Finally closes the connection only after
                ' the output value has been read.
                Return CStr(cmd.Parameters("@ResultList").Value)
            Finally
                con.Close()
            End Try
        End Function

#End Region

#End Region

    End Class
End Namespace

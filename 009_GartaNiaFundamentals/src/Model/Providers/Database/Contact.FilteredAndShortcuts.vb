' Loads filtered contact lists from SQL Server stored procedures, turns their results into display
' data for an explorer view, and creates or removes contact shortcuts. ContactLoadFiltered_DR
' first fetches four list and letter counts through ContactLoadFilteredCount_DR, then returns an
' open data reader from one of two list procedures. FillProperties copies one ContactLoadFiltered
' row onto a Contact, Person or Company object. FillCustomColumnsProperties computes each explorer
' column's value for a contact, using GetSystemFieldValue for built-in fields and stored custom
' field values for the rest. All database work opens connections from
' DatabaseProvider.ConnectionString and calls stored procedures.
Imports Microsoft.Data.SqlClient
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model

Namespace Model.Providers.Database
    Public Partial Class Contact
        Inherits AddressBook.Contact

#Region " Private Methods "

        ''' <summary>
        ''' Builds the display value of every explorer column for one contact and stores the results
        ''' on the contact, keyed by column descriptor id. Built-in fields are read from the contact
        ''' through GetSystemFieldValue. Custom fields go through two dictionaries keyed by
        ''' lowercased field name, one of text values and one of raw values, which
        ''' OrganizationHierachy.GetCustomFieldValue formats. With Nothing or an empty columns list
        ''' the method returns without touching the contact.
        ''' </summary>
        Private Sub FillCustomColumnsProperties(contact As Model.AddressBook.Contact, columns As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Explorers.ExplorerColumnDescriptor), fieldNameType As Dictionary(Of String, Enums.Designer.BaseFieldType), onlyBuiltInFieldsPresent As Boolean, dateFormat As String, timeFormat As String, explorerViewRowCount As Integer, localOffsetHoursSummer As Integer, localOffsetHoursWinter As Integer, cultureName As String, fieldExtractorCache As FieldExtractorCache)

            ' The admin setting decides whether custom field values are loaded up front, and it is
            ' also handed to ExtractByObjectId on the lazy path below.
            Dim includeCustomFields As Boolean = CType(Settings.AllSettings(GartaNia.Fundamentals.Model.Setting.SettingEnum.explorer_list_include_custom_fields).Value, GartaNia.Fundamentals.Model.Setting.BooleanValue)(GartaNia.Fundamentals.Model.Setting.TypeSetting.AdminSetting)
            Dim dictionaryColumnTextValues As Dictionary(Of String, String)
            Dim dictionaryRawValues As Dictionary(Of String, String)
            Dim tmpColumns As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Explorers.ExplorerColumnDescriptor)
            Dim tmpExplorerColumnDescriptorResponse As GartaNiaDictionary(Of Integer, String)
            Dim tmpExplorerCellFormattingRuleResponse As GartaNiaObjectList(Of Integer)
            Dim customFieldsLoaded As Boolean

            Dim customFieldValues As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Explorers.ObjectCustomFieldValue) = Nothing
            If columns IsNot Nothing AndAlso columns.Count > 0 Then

                dictionaryColumnTextValues = New Dictionary(Of String, String)
                dictionaryRawValues = New Dictionary(Of String, String)
                tmpColumns = New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Explorers.ExplorerColumnDescriptor)
                tmpExplorerColumnDescriptorResponse = New GartaNiaDictionary(Of Integer, String)
                tmpExplorerCellFormattingRuleResponse = New GartaNiaObjectList(Of Integer)
                customFieldsLoaded = False

                If contact IsNot Nothing Then
                    Dim customData = contact.CustomData
                    If includeCustomFields Then
                        ' Eager load: one query for all custom field values of this contact, run
                        ' only when the setting is on.
                        customFieldValues = Global.GartaNia.Fundamentals.Model.Explorers.ObjectCustomFieldValue.LoadByObjectId(DatabaseProvider, contact.ContactId, TableId.contact)
                    End If
                    If customFieldValues IsNot Nothing AndAlso customFieldValues.Count > 0 Then
                        ' Keys are lowercased so later lookups match field names regardless of
                        ' case. If two values have names differing only by case, the first one
                        ' read is kept in both dictionaries.
                        For Each item As GartaNia.Fundamentals.Model.Explorers.ObjectCustomFieldValue In customFieldValues
                            If Not dictionaryColumnTextValues.ContainsKey(item.FieldName.ToLower()) Then
                                dictionaryColumnTextValues.Add(item.FieldName.ToLower(), item.Value)
                            End If
                            If Not dictionaryRawValues.ContainsKey(item.FieldName.ToLower()) Then
                                dictionaryRawValues.Add(item.FieldName.ToLower(), item.RawValue)
                            End If
                        Next
                        ' Set only when the eager load returned at least one value, so an empty or
                        ' skipped load still allows one lazy extraction further down.
                        customFieldsLoaded = True
                    End If
                End If

                For Each column As GartaNia.Fundamentals.Model.Explorers.ExplorerColumnDescriptor In columns
                    ' Values are written to the copy returned by Clone(False), so each call works
                    ' on its own descriptor objects rather than on the items of columns.
                    Dim newColumn As GartaNia.Fundamentals.Model.Explorers.ExplorerColumnDescriptor = column.Clone(False)
                    Dim tmpFieldNameValue As New Dictionary(Of String, String)
                    ' A field name that is not in fieldNameType (looked up lowercased) is skipped
                    ' entirely and gets no entry in tmpFieldNameValue, so SetValue never sees it.
                    For Each fieldName As String In newColumn.Fields
                        If fieldNameType.ContainsKey(fieldName.ToLower()) Then
                            Dim fieldType As Enums.Designer.BaseFieldType = fieldNameType(fieldName.ToLower())
                            Dim value As String = String.Empty
                            ' Only BuiltInDateOrText is read from the contact object; every other
                            ' field type is treated as a custom field.
                            If fieldType = Enums.Designer.BaseFieldType.BuiltInDateOrText Then
                                ' The field name is mapped to its BuiltInField value, and
                                ' GetSystemFieldValue then picks the matching contact property.
                                Dim builtInFieldValue As Enums.Designer.BuiltInField = Global.GartaNia.Fundamentals.Model.MetaForms.Field.GetBuiltInFieldEnumValueFromString(fieldName)
                                value = GetSystemFieldValue(builtInFieldValue, contact, localOffsetHoursSummer, localOffsetHoursWinter, dateFormat, timeFormat, explorerViewRowCount)
                            Else
                                Try
                                    ' Lazy path for a custom field not yet in the dictionaries.
                                    ' The customFieldsLoaded flag limits ExtractByObjectId to one
                                    ' call per method call. Once extraction has run, or the eager
                                    ' load found values, a field that is still missing gets empty
                                    ' text and raw entries the next time a column asks for it, so
                                    ' it does not query again.
                                    If Not dictionaryColumnTextValues.ContainsKey(fieldName.ToLower()) Then
                                        If customFieldsLoaded = False Then
                                            customFieldValues = Global.GartaNia.Fundamentals.Model.Explorers.ObjectCustomFieldValue.ExtractByObjectId(DatabaseProvider, contact.ContactId, TableId.contact, includeCustomFields, "")
                                            customFieldsLoaded = True
                                            If customFieldValues IsNot Nothing Then
                                                For Each item As GartaNia.Fundamentals.Model.Explorers.ObjectCustomFieldValue In customFieldValues
                                                    ' Unlike the eager load, extracted entries overwrite
                                                    ' keys that already exist, so when names repeat the
                                                    ' last value read wins.
                                                    If dictionaryColumnTextValues.ContainsKey(item.FieldName.ToLower()) Then
                                                        dictionaryColumnTextValues(item.FieldName.ToLower()) = item.Value
                                                    Else
                                                        dictionaryColumnTextValues.Add(item.FieldName.ToLower(), item.Value)
                                                    End If
                                                    If dictionaryRawValues.ContainsKey(item.FieldName.ToLower()) Then
                                                        dictionaryRawValues(item.FieldName.ToLower()) = item.RawValue
                                                    Else
                                                        dictionaryRawValues.Add(item.FieldName.ToLower(), item.RawValue)
                                                    End If
                                                Next
                                            End If
                                        Else
                                            If Not dictionaryColumnTextValues.ContainsKey(fieldName.ToLower()) Then
                                                dictionaryColumnTextValues.Add(fieldName.ToLower(), String.Empty)
                                            End If
                                            If Not dictionaryRawValues.ContainsKey(fieldName.ToLower()) Then
                                                dictionaryRawValues.Add(fieldName.ToLower(), String.Empty)
                                            End If
                                        End If
                                    End If
                                    ' Any exception thrown while extracting or formatting is
                                    ' swallowed. The value then stays String.Empty for this field
                                    ' and the column is still built.
                                    value = OrganizationHierachy.GetCustomFieldValue(dictionaryColumnTextValues, dictionaryRawValues, fieldName, fieldType, localOffsetHoursSummer, localOffsetHoursWinter, dateFormat, timeFormat, newColumn.NumericPattern, cultureName)
                                Catch ex As Exception
                                    'Do nothing
                                End Try
                            End If
                            ' These keys keep the field name's original casing. A field listed
                            ' twice in one column keeps its first value.
                            If Not tmpFieldNameValue.ContainsKey(fieldName) Then
                                tmpFieldNameValue.Add(fieldName, value)
                            End If
                        End If
                    Next

                    ' SetValue combines the per-field values into the column's Value, using the
                    ' row count and provider. That Value is then recorded against the descriptor
                    ' id.
                    newColumn.SetValue(tmpFieldNameValue, explorerViewRowCount, DatabaseProvider)
                    tmpColumns.Add(newColumn)
                    tmpExplorerColumnDescriptorResponse.Add(newColumn.ExplorerColumnDescriptorId, newColumn.Value)

                Next
                If contact IsNot Nothing Then
                    ' The results are attached only when a contact was given. This method adds
                    ' nothing to tmpExplorerCellFormattingRuleResponse, so the contact receives it
                    ' empty.
                    contact.ExplorerColumnDescriptorResponse = tmpExplorerColumnDescriptorResponse
                    contact.ExplorerCellFormattingRuleResponse = tmpExplorerCellFormattingRuleResponse
                End If
            End If
        End Sub

        ''' <summary>
        ''' Maps one built-in field to its display text using the contact's own properties.
        ''' Person-only fields, namely company name, CPR, first name and last name, yield "" for any
        ''' other contact type. Enum values that are not listed fall to Case Else and also yield "".
        ''' </summary>
        Private Function GetSystemFieldValue(enumValue As Enums.Designer.BuiltInField, contact As Model.AddressBook.Contact, localOffsetHoursSummer As Integer, localOffsetHoursWinter As Integer, dateFormat As String, timeFormat As String, rowCount As Integer) As String

            Dim value As String = Nothing
            Dim tmpCompany As Model.AddressBook.Company
            Select Case enumValue

                Case Enums.Designer.BuiltInField.Account_XID
                    ' Plain properties such as Account, Email, Phone, Position and UrlAddress are
                    ' returned as they stand, so a Nothing property value comes back as Nothing.
                    value = contact.Account
                Case Enums.Designer.BuiltInField.Address_AddressXID
                    ' The primary address is shown over several lines only when the row count is exactly 3. Trim
                    ' removes only leading and trailing CR and LF characters, not line breaks
                    ' inside the address.
                    value = If(contact.PrimaryAddress Is Nothing, String.Empty, If(rowCount = 3, contact.PrimaryAddress.AddressDisplay, contact.PrimaryAddress.SingleLineAddressDisplay)).Trim(vbCrLf.ToCharArray)                 'Used so multi row address is correctly displayed in grid
                Case Enums.Designer.BuiltInField.Contact_CompanyName_XID
                    If TypeOf contact Is Model.AddressBook.Person Then
                        value = CType(contact, Model.AddressBook.Person).CompanyName
                    Else
                        value = ""
                    End If
                ' For a contact that is not a Company, no branch assigns value, so this case
                ' returns Nothing rather than "".
                Case Enums.Designer.BuiltInField.Company_PrimaryPerson_XID
                    If TypeOf contact Is Model.AddressBook.Company Then
                        tmpCompany = CType(contact, Model.AddressBook.Company)
                        Dim person As Model.AddressBook.Person = tmpCompany.PrimaryPerson
                        If person IsNot Nothing Then
                            value = person.DisplayName
                        Else
                            value = ""
                        End If
                    End If
                Case Enums.Designer.BuiltInField.Contact_CPR_XID
                    If TypeOf contact Is Model.AddressBook.Person Then
                        value = CType(contact, Model.AddressBook.Person).FormattedCPR
                    Else
                        value = ""
                    End If
                Case Enums.Designer.BuiltInField.Company_CVR_XID
                    If TypeOf contact Is Model.AddressBook.Company Then
                        tmpCompany = CType(contact, Model.AddressBook.Company)
                        ' A Punit of 0 shows the CVR alone. Otherwise the two are joined; for
                        ' example, CVR "12345678" with Punit 7 gives "12345678 / 7".
                        If tmpCompany.Punit = 0 Then
                            value = tmpCompany.CVR
                        Else
                            value = tmpCompany.CVR & " / " & tmpCompany.Punit.ToString
                        End If
                    Else
                        value = ""
                    End If
                Case Enums.Designer.BuiltInField.EmailAddress_EmailAddressXID
                    value = contact.Email
                Case Enums.Designer.BuiltInField.Contact_FirstName_XID
                    If TypeOf contact Is Model.AddressBook.Person Then
                        value = CType(contact, Model.AddressBook.Person).FirstName
                    Else
                        value = ""
                    End If
                Case Enums.Designer.BuiltInField.Contact_LastName_XID
                    If TypeOf contact Is Model.AddressBook.Person Then
                        value = CType(contact, Model.AddressBook.Person).LastName
                    Else
                        value = ""
                    End If
                Case Enums.Designer.BuiltInField.PhoneNumber_PhoneNumberXID
                    value = contact.Phone
                Case Enums.Designer.BuiltInField.Person_Position_XID
                    value = contact.Position
                Case Enums.Designer.BuiltInField.Object_Disabled_XID
                    If contact.Disabled = True Then
                        ' The Boolean Disabled flag is shown as a localized label text, looked up
                        ' through DatabaseProvider.
                        value = Label.GetLabel("@general_disabledlowcase", DatabaseProvider)
                    Else
                        value = Label.GetLabel("@general_enabled", DatabaseProvider)
                    End If
                Case Enums.Designer.BuiltInField.Contact_Url_XID
                    value = contact.UrlAddress

                Case Else
                    value = ""
            End Select
            Return value

        End Function

        ''' <summary>
        ''' Copies one ContactLoadFiltered row onto an existing contact object and fills Person or
        ''' Company fields according to its runtime type. It then attaches primary address, email
        ''' and phone objects built from the same row. The caller supplies an object of the right
        ''' subtype; the row does not choose it.
        ''' </summary>
        Private Sub FillProperties(ObjectData As Model.AddressBook.Contact, dr As ContactLoadFiltered)
            ObjectData.ContactId = dr.ContactId
            ObjectData.DisplayName = dr.DisplayName
            ObjectData.UrlAddress = dr.UrlAddress
            ObjectData.ContactTypeId = dr.ContactTypeId
            ObjectData.Created = dr.Created
            ObjectData.CreatedBy = dr.CreatedBy
            ObjectData.CreatedBy_Name = dr.CreatedBy_Name
            ' Each call makes two UserInformation.LoadById lookups, one for the creator and one
            ' for the last editor. Each lookup receives the stored name along with the id.
            ObjectData.CreatedBy_DisplayName = Model.Users.UserInformation.LoadById(Me.Provider, dr.CreatedBy, dr.CreatedBy_Name).DisplayName
            ObjectData.LastEdited = dr.LastEdited
            ObjectData.LastEditedBy = dr.LastEditedBy
            ObjectData.LastEditedBy_Name = dr.LastEditedBy_Name
            ObjectData.LastEditedBy_DisplayName = Model.Users.UserInformation.LoadById(Me.Provider, dr.LastEditedBy, dr.LastEditedBy_Name).DisplayName
            ' CustomData is cleared here and overwritten with the row's value further down, so the
            ' row's CustomData is what remains.
            ObjectData.CustomData = ""
            ObjectData.Account = dr.Account
            ' The row's numeric source value is cast straight to the SynchronizeSource enum.
            ObjectData.SynchronizeSource = CType(dr.SynchronizeSource, Enums.SynchronizeSource)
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

            'Person
            If TypeOf ObjectData Is Model.AddressBook.Person Then
                Dim tmpPerson As Model.AddressBook.Person = CType(ObjectData, Model.AddressBook.Person)
                tmpPerson.FirstName = dr.FirstName
                tmpPerson.LastName = dr.LastName
                tmpPerson.Position = dr.Position
                ' An empty CPR or CVR, or a Punit of 0 or less, leaves the object's existing value
                ' in place instead of overwriting it.
                If Not String.IsNullOrEmpty(dr.CPR) Then
                    tmpPerson.CPR = dr.CPR
                End If
            End If
            'Company
            If TypeOf ObjectData Is Model.AddressBook.Company Then
                Dim tmpCompany As Model.AddressBook.Company = CType(ObjectData, Model.AddressBook.Company)
                If Not String.IsNullOrEmpty(dr.CVR) Then
                    tmpCompany.CVR = dr.CVR
                End If
                If dr.Punit > 0 Then
                    tmpCompany.Punit = dr.Punit
                End If
            End If

            'Address
            If dr.AddressId > 0 Then
                Dim address As New Model.Users.Address(DatabaseProvider)
                address.AddressId = dr.AddressId
                address.AddressTypeId = dr.AddressTypeId
                address.City = dr.City
                address.Region = dr.Region
                address.Country = dr.Country
                ' The row carries only the contact's primary address, so the address built from it
                ' is marked Primary.
                address.Primary = True
                ' RecordId and TableId link each child record to this contact; TableId is read
                ' from ObjectData, so it follows the object's type.
                address.RecordId = dr.ContactId
                address.Street = dr.Street
                address.TableId = ObjectData.TableId
                address.ZipCode = dr.ZipCode
                ObjectData.PrimaryAddress = address
            End If

            'Email
            If dr.EmailAddressId > 0 Then
                Dim mail As New Model.Users.EmailAddress(DatabaseProvider)
                mail.Address = dr.Email
                mail.EmailAddressTypeId = dr.EmailTypeId
                mail.EmailAddressId = dr.EmailAddressId
                mail.Primary = True
                mail.RecordId = dr.ContactId
                mail.TableId = ObjectData.TableId
                ObjectData.PrimaryEmailAddress = mail
            End If

            'Phone
            If dr.PhoneId > 0 Then
                Dim phone As New Model.Users.Phone(DatabaseProvider)
                phone.PhoneId = dr.PhoneId
                phone.PhoneNumber = dr.PhoneNumber
                phone.PhoneTypeId = dr.PhoneTypeId
                phone.RecordId = dr.ContactId
                phone.TableId = ObjectData.TableId
                ObjectData.PrimaryPhoneNumber = phone
            End If
        End Sub

#End Region

#Region " Private SQL Methods "

        ''' <summary>
        ''' Runs Contact_GetFilteredContactsCount for one table, contact type and letter. It returns
        ''' four totals through ByRef parameters: all contacts and visible contacts, both for the
        ''' whole list and for the letter. The connection is opened and closed within the call.
        ''' </summary>
        Private Sub ContactLoadFilteredCount_DR(tableId As TableId, contactTypeId As Integer, letter As String, ByRef totalContactsInList As Integer, ByRef totalContactsInLetter As Integer, ByRef visibleContactsInList As Integer, ByRef visibleContactsInLetter As Integer, canViewDisabledContacts As Boolean, explorerViewType As AB_ExplorerViewType)
            Dim myConnection As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim myCommand As New SqlCommand("Contact_GetFilteredContactsCount", myConnection)

            myCommand.Parameters.Add("@tableId", SqlDbType.Int).Value = tableId
            myCommand.Parameters.Add("@letter", SqlDbType.NVarChar, 255).Value = letter
            myCommand.Parameters.Add("@ContactTypeId", SqlDbType.Int).Value = contactTypeId
            myCommand.Parameters.Add("@CanViewDisabledContacts", SqlDbType.Bit).Value = canViewDisabledContacts
            myCommand.Parameters.Add("@totalContactsInList", SqlDbType.Int).Direction = ParameterDirection.Output
            myCommand.Parameters.Add("@totalContactsInLetter", SqlDbType.Int).Direction = ParameterDirection.Output
            myCommand.Parameters.Add("@visibleContactsInList", SqlDbType.Int).Direction = ParameterDirection.Output
            myCommand.Parameters.Add("@visibleContactsInLetter", SqlDbType.Int).Direction = ParameterDirection.Output
            ' The view type enum is sent as its integer value.
            myCommand.Parameters.Add("@AB_view_type", SqlDbType.Int).Value = CInt(explorerViewType)
            myCommand.CommandType = CommandType.StoredProcedure

            Try
                myConnection.Open()
                ' ExecuteNonQuery is enough because the results come back only as output
                ' parameters, not as rows.
                myCommand.ExecuteNonQuery()
            Finally
                myConnection.Close()
            End Try
            ' Output parameter values stay readable after the connection is closed. If the
            ' procedure leaves one of them NULL, System.Convert.ToInt32 throws on DBNull instead of
            ' returning 0.
            totalContactsInList = System.Convert.ToInt32(myCommand.Parameters("@totalContactsInList").Value)
            totalContactsInLetter = System.Convert.ToInt32(myCommand.Parameters("@totalContactsInLetter").Value)
            visibleContactsInList = System.Convert.ToInt32(myCommand.Parameters("@visibleContactsInList").Value)
            visibleContactsInLetter = System.Convert.ToInt32(myCommand.Parameters("@visibleContactsInLetter").Value)
        End Sub

        ''' <summary>
        ''' Fills the four counts first, then opens a reader on one of two list procedures and
        ''' reports the chosen procedure name through spName. A blank or whitespace-only letter
        ''' selects Contact_LoadFiltered, which receives neither the letter nor additionalContactId.
        ''' Any other letter selects Contact_LoadFilteredLetter. letter must not be Nothing, because
        ''' Trim is called on it.
        ''' </summary>
        Private Function ContactLoadFiltered_DR(tableId As TableId, contactTypeId As Integer, letter As String, additionalContactId As Integer, ByRef totalContactsInList As Integer, ByRef totalContactsInLetter As Integer, ByRef visibleContactsInList As Integer, ByRef visibleContactsInLetter As Integer, getNextCount As Integer, bothWays As Boolean, canViewDisabledContacts As Boolean, explorerViewType As AB_ExplorerViewType, ByRef spName As String, maxCountInResult As Integer) As SqlDataReader

            ' The count query runs on its own connection, which is already closed when the list
            ' reader opens, so the ByRef counts are set before any row is read.
            ContactLoadFilteredCount_DR(tableId, contactTypeId, letter, totalContactsInList, totalContactsInLetter, visibleContactsInList, visibleContactsInLetter, canViewDisabledContacts, explorerViewType)
            ' Trim only affects this test; the letter branch still sends the untrimmed letter to
            ' the procedure.
            If String.IsNullOrEmpty(letter.Trim()) Then
                spName = "Contact_LoadFiltered"
                Dim LoadFilteredConnection As New SqlConnection(DatabaseProvider.ConnectionString)
                Dim LoadFilteredCommand As New SqlCommand("Contact_LoadFiltered", LoadFilteredConnection)

                LoadFilteredCommand.Parameters.Add("@tableId", SqlDbType.Int).Value = tableId
                LoadFilteredCommand.Parameters.Add("@ContactTypeId", SqlDbType.Int).Value = contactTypeId
                LoadFilteredCommand.Parameters.Add("@userId", SqlDbType.Int).Value = DatabaseProvider.UserId
                LoadFilteredCommand.Parameters.Add("@bothWays", SqlDbType.Bit).Value = bothWays
                LoadFilteredCommand.Parameters.Add("@CanViewDisabledContacts", SqlDbType.Bit).Value = canViewDisabledContacts
                LoadFilteredCommand.Parameters.Add("@getNextCount", SqlDbType.Int).Value = getNextCount
                LoadFilteredCommand.Parameters.Add("@AB_view_type", SqlDbType.Int).Value = CInt(explorerViewType)
                LoadFilteredCommand.Parameters.Add("@MaxCountInResult", SqlDbType.Int).Value = maxCountInResult
                LoadFilteredCommand.CommandType = CommandType.StoredProcedure
                Try
                    ' Parameter tracing runs only when the named debug file exists. Any failure
                    ' while checking or tracing is ignored, so it cannot stop the load.
                    If Model.General.Debug_CheckExistsDebugFile("DEBUG_111219.txt") Then
                        Global.GartaNia.Fundamentals.Model.General.SQLCommand_TrackParameters(LoadFilteredCommand)
                    End If
                Catch ex As Exception
                End Try
                Try
                    LoadFilteredConnection.Open()
                    ' With CommandBehavior.CloseConnection, closing the returned reader also
                    ' closes this connection, so the caller must close or dispose the reader to
                    ' release it.
                    ContactLoadFiltered_DR = LoadFilteredCommand.ExecuteReader(Global.System.Data.CommandBehavior.CloseConnection)
                Catch
                    ' If opening or executing fails, no reader exists to close the connection, so
                    ' it is closed here before the exception is rethrown.
                    LoadFilteredConnection.Close()
                    Throw
                End Try
            Else
                ' Same steps as the branch above, plus the @Letter and @AdditionalContactId
                ' parameters, so the two procedures return the same kind of reader.
                spName = "Contact_LoadFilteredLetter"
                Dim LoadFilteredLetterConnection As New SqlConnection(DatabaseProvider.ConnectionString)
                Dim LoadFilteredLetterCommand As New SqlCommand("Contact_LoadFilteredLetter", LoadFilteredLetterConnection)

                LoadFilteredLetterCommand.Parameters.Add("@tableId", SqlDbType.Int).Value = tableId
                LoadFilteredLetterCommand.Parameters.Add("@ContactTypeId", SqlDbType.NVarChar).Value = contactTypeId
                LoadFilteredLetterCommand.Parameters.Add("@userId", SqlDbType.Int).Value = DatabaseProvider.UserId
                LoadFilteredLetterCommand.Parameters.Add("@bothWays", SqlDbType.Bit).Value = bothWays
                LoadFilteredLetterCommand.Parameters.Add("@Letter", SqlDbType.NVarChar, 255).Value = letter
                LoadFilteredLetterCommand.Parameters.Add("@CanViewDisabledContacts", SqlDbType.Bit).Value = canViewDisabledContacts
                LoadFilteredLetterCommand.Parameters.Add("@getNextCount", SqlDbType.Int).Value = getNextCount
                LoadFilteredLetterCommand.Parameters.Add("@AdditionalContactId", SqlDbType.NVarChar).Value = additionalContactId
                LoadFilteredLetterCommand.Parameters.Add("@AB_view_type", SqlDbType.Int).Value = CInt(explorerViewType)
                LoadFilteredLetterCommand.Parameters.Add("@MaxCountInResult", SqlDbType.Int).Value = maxCountInResult
                LoadFilteredLetterCommand.CommandType = CommandType.StoredProcedure
                Try
                    If Model.General.Debug_CheckExistsDebugFile("DEBUG_111219.txt") Then
                        Global.GartaNia.Fundamentals.Model.General.SQLCommand_TrackParameters(LoadFilteredLetterCommand)
                    End If
                Catch ex As Exception
                End Try
                Try
                    LoadFilteredLetterConnection.Open()
                    ' The same ownership rule applies here: the connection lives until the caller
                    ' closes the returned reader.
                    ContactLoadFiltered_DR = LoadFilteredLetterCommand.ExecuteReader(Global.System.Data.CommandBehavior.CloseConnection)
                Catch
                    LoadFilteredLetterConnection.Close()
                    Throw
                End Try

            End If

        End Function

        ''' <summary>
        ''' Passes the source and target table and record ids to Contact_CreateShortcut; the
        ''' procedure does all the work and nothing is returned.
        ''' </summary>
        Public Overrides Sub CreateShortcut(fromTableId As Integer, fromRecordId As Integer, toTableId As Integer, toRecordId As Integer)
            Dim myConnection As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim myCommand As New SqlCommand("Contact_CreateShortcut", myConnection)

            Try
                myCommand.Parameters.Add("@FromTableId", SqlDbType.Int).Value = fromTableId
                myCommand.Parameters.Add("@FromRecordId", SqlDbType.Int).Value = fromRecordId
                myCommand.Parameters.Add("@ToTableId", SqlDbType.Int).Value = toTableId
                myCommand.Parameters.Add("@ToRecordId", SqlDbType.Int).Value = toRecordId
                myCommand.CommandType = CommandType.StoredProcedure

                myConnection.Open()
                ' The shortcut procedure returns nothing, so its result is not read.
                myCommand.ExecuteNonQuery()

            Finally

                ' The connection is closed whether Open or ExecuteNonQuery succeeded or threw;
                ' exceptions still propagate to the caller.
                myConnection.Close()

            End Try
        End Sub

        ''' <summary>
        ''' Mirror of CreateShortcut that sends the same four ids to Contact_RemoveShortcut.
        ''' </summary>
        Public Overrides Sub RemoveShortcut(fromTableId As Integer, fromRecordId As Integer, toTableId As Integer, toRecordId As Integer)
            Dim myConnection As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim myCommand As New SqlCommand("Contact_RemoveShortcut", myConnection)

            Try
                myCommand.Parameters.Add("@FromTableId", SqlDbType.Int).Value = fromTableId
                myCommand.Parameters.Add("@FromRecordId", SqlDbType.Int).Value = fromRecordId
                myCommand.Parameters.Add("@ToTableId", SqlDbType.Int).Value = toTableId
                myCommand.Parameters.Add("@ToRecordId", SqlDbType.Int).Value = toRecordId
                myCommand.CommandType = CommandType.StoredProcedure

                myConnection.Open()
                myCommand.ExecuteNonQuery()

            Finally

                ' Closing in Finally releases the connection even when the procedure fails.
                myConnection.Close()

            End Try
        End Sub

#End Region

    End Class

End Namespace

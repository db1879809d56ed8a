' Reads address-book contacts and archive nodes from SQL Server stored procedures, maps the rows
' onto Person, Company, Address and File objects, and also stores and checks CPR values and
' records recently used contacts. Each public load method gets an open SqlDataReader from a
' private helper, wraps it in a typed row class, creates a Person or Company for each row from its
' TableId, and passes it to the FillProperties overload whose parameter type matches that row
' class. That overload choice decides which columns are copied. Every reader is opened with
' CommandBehavior.CloseConnection, and each caller closes its wrapper in a Finally block. Several
' calls also send the current user's id from DatabaseProvider.UserId.
Imports GartaNia.Fundamentals.Enums
Imports Microsoft.Data.SqlClient
Imports GartaNia.Fundamentals.Model.AddressBook
Imports GartaNia.Fundamentals.Model.Users
Imports GartaNia.Fundamentals.Model

Namespace Model.Providers.Database
    Partial Public Class Contact : Inherits AddressBook.Contact

#Region "Load Methods"

        ''' <summary>
        ''' Builds child contacts for the ids in parentContactIds, a string passed unchanged to the
        ''' stored procedure, which decides how it is split. Each row becomes a Person or Company
        ''' according to its TableId, and rows of any other table are skipped, so the list can hold
        ''' fewer items than there were rows. When no rows come back, the method returns an empty
        ''' list, never Nothing.
        ''' </summary>
        Public Overrides Function LoadChildContactsByParentIds(parentContactIds As String) As GartaNiaObjectList(Of Model.AddressBook.Contact)
            Dim results As New GartaNiaObjectList(Of Model.AddressBook.Contact)
            Dim dr As Contact_LoadChildContactsByParentIds = Nothing
            Dim loadedContact As Model.AddressBook.Contact = Nothing
            Try
                ' The helper returns a reader that already owns an open connection, and this
                ' wrapper is what gets closed in Finally.
                dr = New Contact_LoadChildContactsByParentIds(Me.Contact_LoadChildContactsByParentIds_DR(parentContactIds))
                While dr.Read()
                    ' This reset is needed because the Select has no Else. Without it, a row with
                    ' another TableId would reuse the previous row's object, fill it again and add
                    ' the same instance to the list twice.
                    loadedContact = Nothing
                    Dim contactTableId As Fundamentals.Enums.TableId = CType(dr.TableId, TableId)
                    Select Case contactTableId
                        Case TableId.Person
                            loadedContact = New Model.AddressBook.Person(Me.DatabaseProvider)
                        Case TableId.Company
                            loadedContact = New Model.AddressBook.Company(Me.DatabaseProvider)
                    End Select

                    ' Only Person and Company rows get this far. The call binds to the
                    ' FillProperties overload for Contact_LoadChildContactsByParentIds because
                    ' that is dr's declared type.
                    If loadedContact IsNot Nothing Then
                        Me.FillProperties(loadedContact, dr)
                        results.Add(loadedContact)
                    End If
                End While
            Finally
                ' Because this runs in Finally, the reader and its connection are released even
                ' when mapping a row throws partway through the loop.
                If (dr IsNot Nothing) Then dr.Close()
            End Try

            Return results
        End Function

        ''' <summary>
        ''' Copies one child-contact row onto a Person or Company. Unlike the other contact
        ''' overloads, it trims the display name and, for persons, the first and last name. It also
        ''' sets IsPrimary, ParentId, the primary company, the primary address, localization and
        ''' language.
        ''' </summary>
        Private Sub FillProperties(ByVal ObjectData As Model.AddressBook.Contact, ByVal dr As Contact_LoadChildContactsByParentIds)
            ObjectData.ContactId = dr.ContactId
            ' Surrounding spaces are removed, e.g. "  Alpha " becomes "Alpha". The vendor and
            ' shortcut overloads copy DisplayName untrimmed.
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
            ' The number from the row is cast to the enum without a range check, so a value with
            ' no named member is kept as it is.
            ObjectData.SynchronizeSource = CType(dr.SynchronizeSource, Fundamentals.Enums.SynchronizeSource)
            ObjectData.SynchronizeIdentifier = dr.SynchronizeIdentifier
            ObjectData.FirstLetter = dr.FirstLetter
            ObjectData.Disabled = dr.Disabled
            ObjectData.IsPrimary = dr.IsPrimary
            ObjectData.ParentId = dr.ParentContactId
            ObjectData.ShortcutContactTypeList = dr.ShortcutContactTypeList

            If TypeOf ObjectData Is Model.AddressBook.Person Then
                CType(ObjectData, Model.AddressBook.Person).FirstName = dr.FirstName.Trim
                CType(ObjectData, Model.AddressBook.Person).LastName = dr.LastName.Trim
                CType(ObjectData, Model.AddressBook.Person).Position = dr.Position

                ' This runs for each person row while this reader is still open, so a result with
                ' N persons makes N calls to LoadPrimaryCompanyByPersonId.
                Dim primaryCompany As Model.AddressBook.Company = Model.AddressBook.Contact.LoadPrimaryCompanyByPersonId(Me.DatabaseProvider, ObjectData.ContactId, False)
                If primaryCompany IsNot Nothing Then
                    CType(ObjectData, Model.AddressBook.Person).PrimaryCompany = primaryCompany
                Else
                    ' When there is no primary company, an object from Company.Create takes its
                    ' place, and CompanyName below is then read from that object.
                    CType(ObjectData, Model.AddressBook.Person).PrimaryCompany = Model.AddressBook.Company.Create(Me.DatabaseProvider)
                End If
                CType(ObjectData, Model.AddressBook.Person).CompanyName = CType(ObjectData, Model.AddressBook.Person).PrimaryCompany.DisplayName
            End If

            ' An AddressId of 0 or less means the row carries no address, and PrimaryAddress is
            ' then not assigned here at all.
            If dr.AddressId > 0 Then
                Dim primaryAddress As New Model.Users.Address(Me.DatabaseProvider)
                primaryAddress.AddressId = dr.AddressId
                primaryAddress.AddressTypeId = dr.AddressTypeId
                primaryAddress.City = dr.City
                primaryAddress.Country = dr.Country
                primaryAddress.Region = dr.Region
                ' The address is flagged as primary and tied back to the contact through RecordId
                ' and the contact object's TableId. For example, a person with ContactId 42 gets
                ' an address with RecordId 42.
                primaryAddress.Primary = True
                primaryAddress.RecordId = dr.ContactId
                primaryAddress.Street = dr.Street
                primaryAddress.TableId = ObjectData.TableId
                primaryAddress.ZipCode = dr.ZipCode
                ObjectData.PrimaryAddress = primaryAddress
            End If

            ObjectData.Localization = dr.Localization
            ' Language is not copied raw: it passes through Signing.CheckAndCorrectLanguage with
            ' both flags set to True.
            ObjectData.Language = Global.GartaNia.Signing.Signing.CheckAndCorrectLanguage(dr.Language, True, True)
        End Sub

        ''' <summary>
        ''' Opens a connection, runs the stored procedure and returns the live reader.
        ''' CommandBehavior.CloseConnection ties the connection to the reader, so closing the reader
        ''' also closes the connection. If ExecuteReader throws, the Catch closes the connection and
        ''' rethrows, so a failed call leaves no connection open.
        ''' </summary>
        Private Function Contact_LoadChildContactsByParentIds_DR(parentContactIds As String) As SqlDataReader
            Dim connection As New SqlConnection(Me.DatabaseProvider.ConnectionString)
            Dim command As New SqlCommand("Contact_LoadChildContactsByParentIds", connection)
            ' No length is given, so the parameter size follows the length of the string passed
            ' in.
            command.Parameters.Add("@ParentContactIdsString", SqlDbType.NVarChar).Value = parentContactIds
            command.CommandType = CommandType.StoredProcedure


            connection.Open()
            Try
                Return command.ExecuteReader(CommandBehavior.CloseConnection)
            Catch
                connection.Close()
                Throw
            End Try
        End Function

        ''' <summary>
        ''' Loads every vendor row, and each row is built as a Company whatever its content. This is
        ''' why the Company cast in the vendor FillProperties always holds. When no rows come back,
        ''' the method returns an empty list.
        ''' </summary>
        Public Overrides Function LoadAllVendors() As GartaNiaObjectList(Of Model.AddressBook.Contact)
            Dim results As New GartaNiaObjectList(Of Model.AddressBook.Contact)
            Dim dr As Contact_LoadAllVendors = Nothing
            Try
                dr = New Contact_LoadAllVendors(Me.LoadAllVendors_DR)
                While dr.Read()
                    Dim vendor As Model.AddressBook.Contact = New Model.AddressBook.Company(Me.DatabaseProvider)

                    If vendor IsNot Nothing Then
                        Me.FillProperties(vendor, dr)
                        results.Add(vendor)
                    End If
                End While
            Finally
                If (dr IsNot Nothing) Then dr.Close()
            End Try

            Return results
        End Function

        ''' <summary>
        ''' Copies a vendor row: the common contact columns plus CustomData and the CVR. The CType
        ''' to Company would throw InvalidCastException for a Person, but this overload is only
        ''' called from LoadAllVendors, which only creates companies.
        ''' </summary>
        Private Sub FillProperties(ByVal ObjectData As Model.AddressBook.Contact, ByVal dr As Contact_LoadAllVendors)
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
            ObjectData.SynchronizeSource = CType(dr.SynchronizeSource, Fundamentals.Enums.SynchronizeSource)
            ObjectData.SynchronizeIdentifier = dr.SynchronizeIdentifier
            ObjectData.FirstLetter = dr.FirstLetter
            ObjectData.Disabled = dr.Disabled
            CType(ObjectData, Model.AddressBook.Company).CVR = dr.CVR
        End Sub

        ''' <summary>
        ''' Follows the same open, execute and close-on-failure pattern as the other helpers. This
        ''' procedure takes no parameters.
        ''' </summary>
        Private Function LoadAllVendors_DR() As SqlDataReader
            Dim connection As New SqlConnection(Me.DatabaseProvider.ConnectionString)
            Dim command As New SqlCommand("Contact_LoadAllVendors", connection)
            command.CommandType = CommandType.StoredProcedure

            connection.Open()
            Try
                Return command.ExecuteReader(CommandBehavior.CloseConnection)
            Catch
                connection.Close()
                Throw
            End Try
        End Function

        ''' <summary>
        ''' Loads the contacts flagged as shortcuts for one contact type. Company and Person rows
        ''' become objects of that class, and rows of any other TableId are skipped. Each call
        ''' returns a new list, which is empty when nothing matches.
        ''' </summary>
        Public Overrides Function LoadShortcutsByContactTypeId(ByVal contactTypeId As Integer) As GartaNiaObjectList(Of Model.AddressBook.Contact)
            Dim results As New GartaNiaObjectList(Of Model.AddressBook.Contact)
            Dim dr As Contact_LoadShortcutsByContactTypeId = Nothing
            Dim shortcut As Model.AddressBook.Contact = Nothing
            Try
                dr = New Contact_LoadShortcutsByContactTypeId(Me.Contact_LoadShortcutsByContactTypeId_DR(contactTypeId))
                While dr.Read()
                    ' Reset for each row, so that a row of another table cannot add the previous
                    ' shortcut a second time.
                    shortcut = Nothing
                    If dr.TableId = TableId.Company Then
                        shortcut = New Model.AddressBook.Company(Me.DatabaseProvider)
                    ElseIf dr.TableId = TableId.Person Then
                        shortcut = New Model.AddressBook.Person(Me.DatabaseProvider)
                    End If

                    If shortcut IsNot Nothing Then
                        Me.FillProperties(shortcut, dr)
                        results.Add(shortcut)
                    End If
                End While
            Finally
                If (dr IsNot Nothing) Then dr.Close()
            End Try

            Return results
        End Function

        ''' <summary>
        ''' Fills a shortcut row. Persons and companies share the common columns. Only companies get
        ''' the CVR, and the type test guards that cast because this loader returns both kinds.
        ''' IsShortcut is set to True on every object filled here.
        ''' </summary>
        Private Sub FillProperties(ByVal ObjectData As Model.AddressBook.Contact, ByVal dr As Contact_LoadShortcutsByContactTypeId)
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
            ObjectData.SynchronizeSource = CType(dr.SynchronizeSource, Fundamentals.Enums.SynchronizeSource)
            ObjectData.SynchronizeIdentifier = dr.SynchronizeIdentifier
            ObjectData.FirstLetter = dr.FirstLetter
            ObjectData.Disabled = dr.Disabled
            If TypeOf ObjectData Is Model.AddressBook.Company Then
                CType(ObjectData, Model.AddressBook.Company).CVR = dr.CVR
            End If
            ObjectData.IsShortcut = True
        End Sub

        ''' <summary>
        ''' Sends the type id as an Int parameter. Connection handling matches the other helpers.
        ''' </summary>
        Private Function Contact_LoadShortcutsByContactTypeId_DR(ByVal contactTypeId As Integer) As SqlDataReader
            Dim connection As New SqlConnection(Me.DatabaseProvider.ConnectionString)
            Dim command As New SqlCommand("Contact_LoadShortcutsByContactTypeId", connection)
            command.Parameters.Add("@ContactTypeId", SqlDbType.Int).Value = contactTypeId
            command.CommandType = CommandType.StoredProcedure

            connection.Open()
            Try
                Return command.ExecuteReader(CommandBehavior.CloseConnection)
            Catch
                connection.Close()
                Throw
            End Try
        End Function

        ''' <summary>
        ''' Loads the shortcut contacts for one contact. checkForPermissions goes to the procedure
        ''' together with the current user's id, and the procedure decides how rows are filtered.
        ''' Rows are mapped to objects as in LoadShortcutsByContactTypeId.
        ''' </summary>
        Public Overrides Function LoadShortcutsByContactId(ByVal contactId As Integer, Optional ByVal checkForPermissions As Boolean = False) As GartaNiaObjectList(Of Model.AddressBook.Contact)
            Dim results As New GartaNiaObjectList(Of Model.AddressBook.Contact)
            Dim dr As Contact_LoadShortcutsByContactId = Nothing
            Dim shortcut As Model.AddressBook.Contact = Nothing
            Try
                dr = New Contact_LoadShortcutsByContactId(Me.Contact_LoadShortcutsByContactId_DR(contactId, checkForPermissions))
                While dr.Read()
                    shortcut = Nothing
                    If dr.TableId = TableId.Company Then
                        shortcut = New Model.AddressBook.Company(Me.DatabaseProvider)
                    ElseIf dr.TableId = TableId.Person Then
                        shortcut = New Model.AddressBook.Person(Me.DatabaseProvider)
                    End If

                    If shortcut IsNot Nothing Then
                        Me.FillProperties(shortcut, dr)
                        results.Add(shortcut)
                    End If
                End While
            Finally
                If (dr IsNot Nothing) Then dr.Close()
            End Try

            Return results
        End Function

        ''' <summary>
        ''' Copies the same columns as the contact-type shortcut overload: the common fields, the
        ''' CVR for companies only, and IsShortcut set to True.
        ''' </summary>
        Private Sub FillProperties(ByVal ObjectData As Model.AddressBook.Contact, ByVal dr As Contact_LoadShortcutsByContactId)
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
            ObjectData.SynchronizeSource = CType(dr.SynchronizeSource, Fundamentals.Enums.SynchronizeSource)
            ObjectData.SynchronizeIdentifier = dr.SynchronizeIdentifier
            ObjectData.FirstLetter = dr.FirstLetter
            ObjectData.Disabled = dr.Disabled
            If TypeOf ObjectData Is Model.AddressBook.Company Then
                CType(ObjectData, Model.AddressBook.Company).CVR = dr.CVR
            End If
            ObjectData.IsShortcut = True

            Dim addresses As GartaNiaObjectList(Of Model.Users.Address) = ObjectData.Addresses
        End Sub

        Private Function Contact_LoadShortcutsByContactId_DR(ByVal contactTypeId As Integer, Optional ByVal checkForPermissions As Boolean = False) As SqlDataReader
            Dim connection As New SqlConnection(Me.DatabaseProvider.ConnectionString)
            Dim command As New SqlCommand("Contact_LoadShortcutsByContactId", connection)
            command.Parameters.Add("@ContactId", SqlDbType.Int).Value = contactTypeId
            ' The Boolean is sent as an Int: True sends 1, and False (the default) sends 0.
            command.Parameters.Add("@CheckPermissions", SqlDbType.Int).Value = If(checkForPermissions, 1, 0)
            ' The current user's id is sent with every call, whether or not permissions are
            ' checked.
            command.Parameters.Add("@UserId", SqlDbType.Int).Value = Me.DatabaseProvider.UserId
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

#Region "Cpr"
        Public Overrides Sub SaveCpr(ByVal contactId As Integer, ByVal cpr As String)

            Dim conn As New SqlConnection(Me.DatabaseProvider.ConnectionString)
            Dim cmd As New SqlCommand("Contact_SaveCpr", conn)
            With cmd.Parameters
                .Add("@Contactid", SqlDbType.Int).Value = contactId
                .Add("@Cpr", SqlDbType.NVarChar, 50).Value = cpr
                .Add("@PerformedBy", SqlDbType.Int).Value = Me.DatabaseProvider.UserId
            End With
            cmd.CommandType = CommandType.StoredProcedure

            Try
                conn.Open()
                cmd.ExecuteNonQuery()
            Finally
                conn.Close()
            End Try

        End Sub
        ''' <summary>
        ''' Builds the CPR text for a contact by joining the Cpr column of every row in order. No
        ''' rows gives an empty string, one row gives its value, and rows "A" then "B" give "AB".
        ''' </summary>
        Public Overrides Function LoadCpr(ByVal contactId As Integer, ByVal logViewCpr As Boolean) As String
            Dim result As String = String.Empty
            Dim dr As GetCpr = Nothing
            Dim cpr As String = String.Empty

            Try
                dr = New GetCpr(Me.GetCpr_DR(contactId))
                While dr.Read()
                    cpr = dr.Cpr
                    result += cpr
                End While
            Finally
                If dr IsNot Nothing Then
                    dr.Close()
                End If
            End Try

            Return result

        End Function
        ''' <summary>
        ''' Runs Contact_LoadCprBycontactId and returns the open reader. The connection is closed
        ''' here only when ExecuteReader throws.
        ''' </summary>
        Private Function GetCpr_DR(contactId As Integer) As SqlDataReader
            Dim connection As New SqlConnection(Me.DatabaseProvider.ConnectionString)
            Dim cmd As New SqlCommand("Contact_LoadCprBycontactId", connection)
            cmd.Parameters.Add("@ContactId", SqlDbType.Int).Value = contactId
            cmd.CommandType = CommandType.StoredProcedure

            connection.Open()
            Try
                Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
            Catch
                connection.Close()
                Throw
            End Try

        End Function
        Public Overrides Function CheckCpr(ByVal contactId As Integer, ByVal cpr As String) As Boolean

            Dim conn As New SqlConnection(Me.DatabaseProvider.ConnectionString)
            Dim cmd As New SqlCommand("Contact_CheckCpr", conn)
            With cmd.Parameters
                .Add("@ContactId", SqlDbType.Int).Value = contactId
                .Add("@Cpr", SqlDbType.NVarChar, 50).Value = cpr
                .Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
            End With
            cmd.CommandType = CommandType.StoredProcedure

            Try
                conn.Open()
                cmd.ExecuteNonQuery()
            Finally
                conn.Close()
            End Try

            ' CType to Boolean turns 0 into False and any other integer into True, e.g. a return
            ' value of 1 gives True.
            Dim result As Boolean = CType(cmd.Parameters("@ReturnId").Value, Boolean)

            conn.Dispose()

            Return result

        End Function

        ''' <summary>
        ''' Looks up a contact by CPR and CVR within one contact list. It returns the first Person
        ''' or Company row, or Nothing when no row qualifies. All rows are still read and filled, so
        ''' any later matches are built and then dropped.
        ''' </summary>
        Public Overrides Function LoadByCprCvr(ByVal cpr As String, ByVal cvr As String, ByVal contactListId As Integer) As Model.AddressBook.Contact

            Dim results As New GartaNiaObjectList(Of Model.AddressBook.Contact)
            Dim dr As ContactLoadByCPR = Nothing
            Dim loadedContact As Model.AddressBook.Contact = Nothing

            Try
                dr = New ContactLoadByCPR(Me.ContactLoadByCprCvr_DR(cpr, cvr, contactListId))
                While dr.Read()
                    Dim contactTableId As Fundamentals.Enums.TableId = CType(dr.TableId, TableId)
                    Select Case contactTableId
                        Case TableId.Person
                            loadedContact = New Model.AddressBook.Person(Me.DatabaseProvider)
                        Case TableId.Company
                            loadedContact = New Model.AddressBook.Company(Me.DatabaseProvider)
                        Case Else
                            ' Rows of other tables are skipped before FillProperties, so at that
                            ' call loadedContact always holds the object created for the current
                            ' row.
                            Continue While
                    End Select

                    Me.FillProperties(loadedContact, dr)

                    Dim addresses As GartaNiaObjectList(Of Model.Users.Address) = loadedContact.Addresses

                    results.Add(loadedContact)
                End While
            Finally
                If (dr IsNot Nothing) Then dr.Close()
            End Try

            ' Example: rows of type Person, another table and Company produce a list of two, and
            ' the Person is returned.
            If results.Count = 0 Then
                Return Nothing
            Else
                Return results.Item(0)
            End If

        End Function

        ''' <summary>
        ''' Looks up a contact by CPR alone. Every row is built as a Person without checking
        ''' TableId, so the CVR branch of FillProperties is never taken here. Returns the contact
        ''' from the first row, or Nothing when there are no rows.
        ''' </summary>
        Public Overrides Function LoadByCpr(ByVal cpr As String) As Model.AddressBook.Contact

            Dim results As New GartaNiaObjectList(Of Model.AddressBook.Contact)
            Dim dr As ContactLoadByCPR = Nothing
            Dim loadedContact As Model.AddressBook.Contact = Nothing
            Try
                dr = New ContactLoadByCPR(Me.ContactLoadByCPR_DR(cpr))
                While dr.Read()
                    loadedContact = New Model.AddressBook.Person(Me.DatabaseProvider)

                    Me.FillProperties(loadedContact, dr)

                    Dim addresses As GartaNiaObjectList(Of Model.Users.Address) = loadedContact.Addresses

                    results.Add(loadedContact)
                End While
            Finally
                If (dr IsNot Nothing) Then dr.Close()
            End Try
            If results.Count = 0 Then
                Return Nothing
            Else
                Return results.Item(0)
            End If
        End Function

        ''' <summary>
        ''' Used by both CPR lookups. Copies the common columns plus the shortcut, notes and
        ''' modification data, then the CPR for persons or the CVR for companies. DirectCast is
        ''' enough because a TypeOf test guards each branch.
        ''' </summary>
        Private Sub FillProperties(ByVal ObjectData As Model.AddressBook.Contact, ByVal dr As ContactLoadByCPR)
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
            ObjectData.SynchronizeSource = CType(dr.SynchronizeSource, Fundamentals.Enums.SynchronizeSource)
            ObjectData.SynchronizeIdentifier = dr.SynchronizeIdentifier
            ObjectData.FirstLetter = dr.FirstLetter
            ObjectData.Disabled = dr.Disabled
            ObjectData.ShortcutContactTypeList = dr.ShortcutContactTypeList
            ObjectData.HasShortcut = dr.HasShortcut
            ' HasNotes arrives as a number, and any non-zero value counts as True, e.g. 2 gives
            ' True and 0 gives False.
            ObjectData.HasNotes = dr.HasNotes <> 0
            ObjectData.ModificationDate = dr.ModificationDate
            If TypeOf ObjectData Is Model.AddressBook.Person Then
                DirectCast(ObjectData, Model.AddressBook.Person).FirstName = dr.FirstName
                DirectCast(ObjectData, Model.AddressBook.Person).LastName = dr.LastName
                DirectCast(ObjectData, Model.AddressBook.Person).Position = dr.Position
                DirectCast(ObjectData, Model.AddressBook.Person).CPR = dr.CPR
            End If
            If TypeOf ObjectData Is Model.AddressBook.Company Then
                DirectCast(ObjectData, Model.AddressBook.Company).CVR = dr.CVR
            End If
        End Sub

        ''' <summary>
        ''' Sends the CPR as a 50-length NVarChar. Connection handling matches the other helpers.
        ''' </summary>
        Private Function ContactLoadByCPR_DR(ByVal cpr As String) As SqlDataReader
            Dim connection As New SqlConnection(Me.DatabaseProvider.ConnectionString)
            Dim command As New SqlCommand("Contact_LoadByCPR", connection)
            command.Parameters.Add("@cpr", SqlDbType.NVarChar, 50).Value = cpr
            command.CommandType = CommandType.StoredProcedure

            connection.Open()
            Try
                Return command.ExecuteReader(CommandBehavior.CloseConnection)
            Catch
                connection.Close()
                Throw
            End Try
        End Function

        ''' <summary>
        ''' Sends the CPR, the CVR and the contact list id in one call, and the procedure decides
        ''' which of them it matches on.
        ''' </summary>
        Private Function ContactLoadByCprCvr_DR(ByVal cpr As String, ByVal cvr As String, ByVal contactListId As Integer) As SqlDataReader
            Dim connection As New SqlConnection(Me.DatabaseProvider.ConnectionString)
            Dim command As New SqlCommand("Contact_LoadByCprCvr", connection)
            command.Parameters.Add("@Cpr", SqlDbType.NVarChar, 50).Value = cpr
            command.Parameters.Add("@Cvr", SqlDbType.NVarChar, 50).Value = cvr
            command.Parameters.Add("@ContactListId", SqlDbType.Int).Value = contactListId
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
        ''' Loads archive tree nodes for a contact and a case archive mapping, one Model.File per
        ''' row, and sends the current user's id with the request. Returns an empty list when no
        ''' rows come back.
        ''' </summary>
        Public Overrides Function GetDistributionArchiveLocation(contactId As Integer, caseArchiveMappingId As Integer) As GartaNia.Fundamentals.Model.GartaNiaObjectList(Of Global.GartaNia.Fundamentals.Model.File)
            Dim results As New GartaNiaObjectList(Of Model.File)
            Dim dr As Contact_GetDistributionArchiveLocation = Nothing
            Dim treeNode As Model.File = Nothing
            Try
                dr = New Contact_GetDistributionArchiveLocation(Me.Contact_GetDistributionArchiveLocation_DR(contactId, caseArchiveMappingId))
                While dr.Read()
                    treeNode = New Model.File(Me.DatabaseProvider)
                    If treeNode IsNot Nothing Then
                        Me.FillProperties(treeNode, dr)
                        results.Add(treeNode)
                    End If
                End While
            Finally
                If (dr IsNot Nothing) Then dr.Close()
            End Try
            Return results
        End Function

        ''' <summary>
        ''' Copies an archive-location row onto a File. The creator, the last editor and the status
        ''' changer are each loaded twice through UserInformation.LoadById: once for the display
        ''' name and once for the object. Each row therefore makes six such calls, all through
        ''' Me.Provider.
        ''' </summary>
        Private Sub FillProperties(ByVal ObjectData As Model.File, ByVal dr As Contact_GetDistributionArchiveLocation)
            Dim archiveFile As Model.File = ObjectData
            archiveFile.Id = dr.FileID
            archiveFile.OUId = dr.OUId
            archiveFile.ParentFileId = dr.RefFileId
            archiveFile.Title = dr.Title
            archiveFile.Sort = dr.Sort
            archiveFile.Guid = dr.GUID
            archiveFile.TypeId = dr.Type
            archiveFile.NodeType = CType(dr.NodeType, NodeType)
            archiveFile.Created = dr.Created
            archiveFile.CreatedById = dr.CreatedBy
            archiveFile.CreatedBy_Name = dr.CreatedBy_Name
            archiveFile.CreatedBy_DisplayName = Model.Users.UserInformation.LoadById(Me.Provider, dr.CreatedBy, dr.CreatedBy_Name).DisplayName
            archiveFile.CreatedBy = Model.Users.UserInformation.LoadById(Me.Provider, dr.CreatedBy, dr.CreatedBy_Name)
            archiveFile.RefNodeId = dr.RefNodeId
            archiveFile.LastEdited = dr.LastEdited
            archiveFile.LastEditedById = dr.LastEditedBy
            archiveFile.LastEditedBy_Name = dr.LastEditedBy_Name
            archiveFile.LastEditedBy_DisplayName = Model.Users.UserInformation.LoadById(Me.Provider, dr.LastEditedBy, dr.LastEditedBy_Name).DisplayName
            archiveFile.LastEditedBy = Model.Users.UserInformation.LoadById(Me.Provider, dr.LastEditedBy, dr.LastEditedBy_Name)
            archiveFile.CustomData = dr.CustomData
            ' Summary is filled from the Description column, the same column that also fills
            ' Description further down.
            archiveFile.Summary = dr.Description
            archiveFile.Number = dr.Number
            archiveFile.DocumentCount = dr.DocumentCount
            archiveFile.IsOffline = dr.IsOffline <> 0
            ' OfflineState is only read from FullOffline for offline files. For example, IsOffline
            ' 0 gives NotSet whatever FullOffline holds.
            If archiveFile.IsOffline Then
                archiveFile.OfflineState = CType(dr.FullOffline, OfflineState)
            Else
                archiveFile.OfflineState = OfflineState.NotSet
            End If
            archiveFile.Status = dr.Status
            archiveFile.StatusChanged = dr.StatusChanged
            archiveFile.StatusChangedById = dr.StatusChangedBy
            archiveFile.StatusChangedBy_Name = dr.StatusChangedBy_Name
            archiveFile.StatusChangedBy_DisplayName = Model.Users.UserInformation.LoadById(Me.Provider, dr.StatusChangedBy, dr.StatusChangedBy_Name).DisplayName
            archiveFile.StatusChangedBy = Model.Users.UserInformation.LoadById(Me.Provider, dr.StatusChangedBy, dr.StatusChangedBy_Name)
            archiveFile.SynchronizeIdentifier = dr.SynchronizeIdentifier
            archiveFile.SynchronizeSource = CType(dr.SynchronizeSource, SynchronizeSource)
            archiveFile.Description = dr.Description
            archiveFile.ColumnView = dr.ColumnView
            archiveFile.HasShortcut = dr.HasShortcut
            archiveFile.ArchivingAction = dr.ArchivingAction
            archiveFile.HasWebPage = dr.HasWebPage
            archiveFile.AutomaticDiscardingCodeId = dr.AutomaticDiscardingCodeId
            archiveFile.AutomaticDiscardingState = dr.AutomaticDiscardingState
            archiveFile.TreeNodeFontString = dr.TreeNodeFont
            archiveFile.PermissionRootRecordId = dr.PermissionRootRecordId
            archiveFile.PermissionRootTableId = dr.PermissionRootTableId
            archiveFile.PermissionsDisconnected = dr.PermissionsDisconnected
            archiveFile.JournalDate = dr.JournalDate
            archiveFile.FinishDate = dr.FinishDate
            archiveFile.IdentityType = dr.IdentityType
            archiveFile.IdentityValue = dr.IdentityValue
            archiveFile.IdentityContactId = dr.IdentityContactId
            archiveFile.Localization = dr.Localization
            ' PublicAccess arrives as a number and is cast to the enum without a range check.
            archiveFile.PublicAccess = CType(dr.PublicAccess, PublicAccess)

            archiveFile.PACReferenceId = dr.PACReferenceId
            archiveFile.HasAgendaFolder = dr.HasAgendaFolder

            archiveFile.CurrencyId = dr.CurrencyId
            archiveFile.Locked = dr.Locked

            ' This clears only the local variable. The File passed in is the same object, and it
            ' keeps every value set above.
            archiveFile = Nothing
        End Sub

        Private Function Contact_GetDistributionArchiveLocation_DR(contactId As Integer, caseArchiveMappingId As Integer) As SqlDataReader
            Dim connection As New SqlConnection(Me.DatabaseProvider.ConnectionString)
            Dim command As New SqlCommand("Contact_GetDistributionArchiveLocation", connection)
            command.Parameters.Add("@ContactId", SqlDbType.Int).Value = contactId
            command.Parameters.Add("@CaseArchiveMappingId", SqlDbType.Int).Value = caseArchiveMappingId
            command.Parameters.Add("@UserId", SqlDbType.Int).Value = Me.DatabaseProvider.UserId
            command.CommandType = CommandType.StoredProcedure

            connection.Open()
            Try
                Return command.ExecuteReader(CommandBehavior.CloseConnection)
            Catch
                connection.Close()
                Throw
            End Try
        End Function


        Public Overrides Sub SaveRecentUsedContact(ByVal contactId As Integer)
            Dim connection As New SqlConnection(Me.DatabaseProvider.ConnectionString)
            Dim command As New SqlCommand("Contact_SaveRecentUsedContact", connection)
            command.Parameters.Add("@CurrentUserId", SqlDbType.Int).Value = Me.DatabaseProvider.UserId
            command.Parameters.Add("@ContactId", SqlDbType.Int).Value = contactId
            command.CommandType = CommandType.StoredProcedure

            connection.Open()
            ' The reader is closed straight away. Because of CloseConnection, that Close releases
            ' the connection opened above, and Finally closes it when ExecuteReader throws.
            Try
                command.ExecuteReader(CommandBehavior.CloseConnection).Close()
            Finally
                connection.Close()
            End Try
        End Sub

    End Class
End Namespace

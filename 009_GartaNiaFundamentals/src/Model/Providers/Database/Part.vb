' Stores and loads parts, which link a parent record (document, file, form data, contact, user or
' task) to a company, person, user or group, by calling stored procedures through
' Microsoft.Data.SqlClient. Each loader runs a `_DR` function that opens a connection and returns
' a reader with CommandBehavior.CloseConnection. It wraps that reader in a nested
' StoredProcedureWrapperBase subclass that resolves column ordinals once, then maps each row to a
' CompanyPart, PersonPart, UserPart or GroupPart. Saving enters through SaveList(object), which
' picks the parent by type, reloads the stored parts, diffs them by picker and logs the
' difference. It then calls the private SaveList, which saves the new parts and deletes the
' deselected ones. For documents it can also copy the saved parts to the parent file.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Interfaces
Imports GartaNia.Fundamentals.Model.AddressBook
Imports GartaNia.Fundamentals.Model.Log
Imports GartaNia.Fundamentals.Model.Notification
Imports GartaNia.Fundamentals.Model.Part
Imports GartaNia.Fundamentals.Model.Users
Imports GartaNia.Fundamentals.Model.WFForm
Imports SqlClient = Microsoft.Data.SqlClient

Namespace Model.Providers.Database

    ''' <summary>
    ''' Every command here builds its own connection from DatabaseProvider.ConnectionString and runs
    ''' a stored procedure, so no connection state is kept between calls.
    ''' </summary>
    Public Class Part

        Inherits Model.Providers.Part

#Region "Constructor"

        ''' <summary>
        ''' The provider reaches the base class, and the DatabaseProvider property below hands it
        ''' back typed as the database provider.
        ''' </summary>
        Sub New(ByVal provider As Model.Providers.Database.Provider)
            MyBase.New(provider)
        End Sub

        ''' <summary>
        ''' Exposes the base Provider as the database provider, so members such as ConnectionString,
        ''' HeavySqlCommandTimeoutSeconds, EmailAddress, Phone, Part and Contact can be reached.
        ''' </summary>
        Private ReadOnly Property DatabaseProvider As Model.Providers.Database.Provider
            Get
                Return Me.Provider
            End Get
        End Property

#End Region

        Public Overrides Function SearchAll(searchString As String, searchUsingCPRService As Boolean) As GartaNiaObjectList(Of Model.Part.Part)
            Throw New NotImplementedException
        End Function

        ''' <summary>
        ''' Writes every persisted field of the part through Part_Save, including PartId, so the
        ''' stored procedure receives the current id together with the other values.
        ''' </summary>
        Public Overrides Function Save(ByVal Part As Model.Part.Part) As Integer
            Dim conn As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As New SqlClient.SqlCommand("Part_Save", conn)

            cmd.Parameters.Add("@PartId", SqlDbType.Int).Value = Part.PartId
            cmd.Parameters.Add("@TableId", SqlDbType.Int).Value = Part.TableId
            cmd.Parameters.Add("@RecordId", SqlDbType.Int).Value = Part.RecordId
            cmd.Parameters.Add("@PartRecordId", SqlDbType.Int).Value = Part.PartRecordId
            cmd.Parameters.Add("@PartTableId", SqlDbType.Int).Value = Part.PartTableId
            cmd.Parameters.Add("@FieldName", SqlDbType.NVarChar, 255).Value = Part.FieldName
            cmd.Parameters.Add("@Order", SqlDbType.Int).Value = Part.Order
            cmd.Parameters.Add("@SortingType", SqlDbType.Int).Value = Part.SortingType
            ' AddressFormatType is converted with CInt before being bound, so the parameter
            ' receives a plain integer for the Int column.
            cmd.Parameters.Add("@AddressFormatType", SqlDbType.Int).Value = CInt(Part.AddressFormatType)
            cmd.Parameters.Add("@AddressTypeId", SqlDbType.Int).Value = Part.AddressTypeId
            cmd.Parameters.Add("@AddressSourceContactId", SqlDbType.Int).Value = Part.AddressSourceContactId
            ' The stored procedure's RETURN value lands in this parameter and is copied into
            ' Part.PartId after execution.
            cmd.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue

            cmd.CommandType = CommandType.StoredProcedure
            Try
                conn.Open()
                cmd.ExecuteNonQuery()
                conn.Close()
                ' ReturnValue parameters are only filled once ExecuteNonQuery has finished, so
                ' this read must come after execution. Because the value is written back into the
                ' passed object, the caller's Part then carries the id that the procedure
                ' returned.
                Part.PartId = cmd.Parameters("@ReturnId").Value
            Finally
                ' Dispose runs in Finally, so the connection is released even when Open or
                ' ExecuteNonQuery throws.
                conn.Dispose()
            End Try
        Return nothing
        End Function

        ''' <summary>
        ''' Removes a single part row by id through Part_DeleteById. The parent record and any
        ''' linked contact are not touched here.
        ''' </summary>
        Public Overrides Sub Delete(partId As Integer)
            Dim conn As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As New SqlClient.SqlCommand("Part_DeleteById", conn)

            cmd.Parameters.Add("@PartId", SqlDbType.Int).Value = partId

            cmd.CommandType = CommandType.StoredProcedure
            Try
                conn.Open()
                cmd.ExecuteNonQuery()
            Finally
                ' Close sits in Finally, so the connection is returned even when the delete fails.
                conn.Close()
            End Try
        End Sub

        Public Overrides Function ReplaceResponsible(CasePickerId As Integer, DocumentPickerId As Integer, FoldersUpdate As Boolean, UserIdToChange As Integer, UserIdToChangeWith As Integer) As String
            Dim conn = New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd = New SqlClient.SqlCommand("Part_ReplaceResponsible", conn)
            ' This procedure can touch many rows, so it uses the provider's longer heavy-command
            ' timeout instead of the default.
            cmd.CommandTimeout = DatabaseProvider.HeavySqlCommandTimeoutSeconds

            ' The acting user is always Provider.CurrentUser, so the current user must be set
            ' before this call.
            cmd.Parameters.Add("@UserId", SqlDbType.Int).Value = Provider.CurrentUser.UserId
            cmd.Parameters.Add("@CasePickerId", SqlDbType.Int).Value = CasePickerId
            cmd.Parameters.Add("@DocumentPickerId", SqlDbType.Int).Value = DocumentPickerId
            cmd.Parameters.Add("@FoldersUpdate", SqlDbType.Bit).Value = FoldersUpdate
            cmd.Parameters.Add("@UserIdToChange", SqlDbType.Int).Value = UserIdToChange
            cmd.Parameters.Add("@UserIdToChangeWith", SqlDbType.Int).Value = UserIdToChangeWith
            ' The output text is limited to 100 characters by the declared parameter size.
            cmd.Parameters.Add("@Stats", SqlDbType.NVarChar, 100).Direction = ParameterDirection.Output
            cmd.Parameters.Add("@Count", SqlDbType.Int).Direction = ParameterDirection.ReturnValue

            cmd.CommandType = CommandType.StoredProcedure
            conn.Open()
            cmd.ExecuteNonQuery()
            conn.Close()

            ' Output parameters are only populated after ExecuteNonQuery returns, so @Stats is
            ' read here and not earlier.
            Dim stats = cmd.Parameters("@Stats").Value.ToString()

            conn.Dispose()
            Return stats
        End Function
#Region "LoadByParent"
        ''' <summary>
        ''' Reads every part stored for (recordId, tableId) and maps each row by its PartTableId.
        ''' Company and Person rows get a fully populated contact object, User and Group rows get
        ''' their own fields, and rows with any other PartTableId are skipped. loadAllData reads the
        ''' contact's address, email, phone and part-list properties. loadContactData fills the
        ''' part's own email and phone lists. Returns an empty list when no rows come back.
        ''' </summary>
        Public Overrides Function LoadByParent(recordId As Integer, tableId As TableId, ByVal Optional loadAllData As Boolean = False, Optional loadContactData As Boolean = False) As Model.GartaNiaObjectList(Of Model.Part.Part)
            Dim partList As New Model.GartaNiaObjectList(Of Model.Part.Part)

            ' dl and c live outside the loop. c keeps the last contact built, which is why later
            ' steps only use it on Company and Person rows.
            Dim dr As PartLoadByParent = Nothing, dl As Model.Part.Part = Nothing, c As Model.AddressBook.Contact = Nothing

            Try
                ' The reader is created inside Try, so the Finally block closes it, and through
                ' CloseConnection its connection, even when mapping a row throws.
                dr = New PartLoadByParent(PartLoadByParent_DR(recordId, tableId))
                Do While dr.Read

                    ' Only Company, Person, Users and Group are mapped. Any other PartTableId
                    ' leaves dl as Nothing, and the row is then skipped.
                    If dr.PartTableId = TableId.Company Then 'Company
                        dl = New Model.Part.CompanyPart(Provider)
                        ' Disabled comes from the reader as an integer, and CBool turns 0 into
                        ' False and any non-zero value into True.
                        CType(dl, Model.Part.CompanyPart).Disabled = CBool(dr.Disabled)
                        CType(dl, Model.Part.CompanyPart).SynchronizeSource = dr.SynchronizeSource
                        ' A company contact is built from the same row as the part, so the part
                        ' and its contact share DisplayName, id (PartRecordId) and flags without a
                        ' second query.
                        c = GartaNia.Fundamentals.Model.AddressBook.Company.Create(Provider)
                        c.Disabled = CBool(dr.Disabled)
                        c.DisplayName = dr.DisplayName
                        c.ContactId = dr.PartRecordId
                        c.Account = dr.Account
                        c.ContactTypeId = dr.ContactTypeId
                        c.Position = dr.Position
                        c.CustomData = dr.CustomData
                        c.UrlAddress = dr.UrlAddress
                        c.ShortcutContactTypeList = dr.ShortcutContactTypeList
                        ' CVR and ValidationType exist only on Company, so the contact is cast
                        ' before they are set. The same CVR is also put on the part itself.
                        CType(c, Fundamentals.Model.AddressBook.Company).CVR = dr.CVR
                        CType(dl, Model.Part.CompanyPart).CVR = dr.CVR
                        c.Language = dr.Language
                        CType(c, Fundamentals.Model.AddressBook.Company).ValidationType = dr.ValidationType
                        c.Localization = dr.Localization

                        ' Reading Addresses, EmailAddresses, Phones and PartList runs their
                        ' getters while the part is being loaded. The values are discarded into
                        ' tmp.
                        If loadAllData Then
                            Dim tmp As Object = c.Addresses
                            tmp = c.EmailAddresses
                            tmp = c.Phones
                            tmp = c.PartList
                        End If

                        ' A primary address is attached only when the row carries a positive
                        ' PrimaryAddressId. With zero or a negative id, both contact and part keep
                        ' whatever primary address they already had.
                        If dr.PrimaryAddressId > 0 Then
                            Dim primaryAddress As New GartaNia.Fundamentals.Model.Users.Address(DatabaseProvider)
                            primaryAddress.AddressId = dr.PrimaryAddressId
                            primaryAddress.AddressTypeId = dr.PrimaryAddressTypeId
                            primaryAddress.City = dr.PrimaryAddressCity
                            primaryAddress.Region = dr.PrimaryAddressRegion
                            primaryAddress.Country = dr.PrimaryAddressCountry
                            primaryAddress.Primary = True
                            ' The address belongs to the contact, so RecordId is the contact id
                            ' (PartRecordId) and TableId is the part's table.
                            primaryAddress.RecordId = c.ContactId
                            primaryAddress.Street = dr.PrimaryAddressStreet
                            primaryAddress.TableId = dr.PartTableId
                            primaryAddress.ZipCode = dr.PrimaryAddressZipCode

                            c.PrimaryAddress = primaryAddress
                            ' The same Address instance is assigned to both the contact and the
                            ' part, so a change through one is visible through the other.
                            CType(dl, Model.Part.CompanyPart).PrimaryAddress = primaryAddress
                        End If

                        ' The True-indexed setter stores c on the part. Later code reads the
                        ' contact back through the same indexer, such as the virtual-company check
                        ' that uses the False index.
                        CType(dl, Model.Part.CompanyPart)(True) = c
                    ElseIf dr.PartTableId = TableId.Person Then 'Person
                        dl = New Model.Part.PersonPart(Provider)
                        ' Each person row makes its own call to load the person's primary company,
                        ' so large part lists cost one extra lookup per person.
                        Dim primaryCompany = GartaNia.Fundamentals.Model.AddressBook.Contact.LoadPrimaryCompanyByPersonId(CType(Provider, Providers.Database.Provider), dr.PartRecordId, False)
                        If primaryCompany IsNot Nothing Then
                            CType(dl, Model.Part.PersonPart).PrimaryCompany = primaryCompany
                            CType(dl, Model.Part.PersonPart).ShortcutContactTypeList = CType(dl, Model.Part.PersonPart).PrimaryCompany.ShortcutContactTypeList
                        Else
                            ' When no primary company exists, an empty Company is created so that
                            ' PrimaryCompany.DisplayName below never dereferences Nothing.
                            CType(dl, Model.Part.PersonPart).PrimaryCompany = GartaNia.Fundamentals.Model.AddressBook.Company.Create(Provider)
                        End If
                        ' CompanyName is copied from the primary company chosen above. With the
                        ' empty fallback company it takes that object's DisplayName.
                        CType(dl, Model.Part.PersonPart).CompanyName = CType(dl, Model.Part.PersonPart).PrimaryCompany.DisplayName
                        CType(dl, Model.Part.PersonPart).Disabled = CBool(dr.Disabled)
                        c = GartaNia.Fundamentals.Model.AddressBook.Person.Create(Provider)
                        c.Disabled = CBool(dr.Disabled)
                        c.DisplayName = dr.DisplayName
                        c.ContactId = dr.PartRecordId
                        c.Account = dr.Account
                        c.ContactTypeId = dr.ContactTypeId
                        c.Position = dr.Position
                        c.CustomData = dr.CustomData
                        c.UrlAddress = dr.UrlAddress
                        c.ShortcutContactTypeList = dr.ShortcutContactTypeList
                        c.Localization = dr.Localization
                        ' The CPR column is stored encrypted and is decrypted here before being
                        ' placed on the part. The person contact then gets the same decrypted
                        ' value.
                        CType(dl, Model.Part.PersonPart).CPR = Functions.Password.DecryptData(dr.CPR)
                        CType(dl, Model.Part.PersonPart).SynchronizeSource = dr.SynchronizeSource

                        ' Person-only fields are set through a cast. The person and the part share
                        ' the same PrimaryCompany object and the same CompanyName text.
                        With CType(c, Fundamentals.Model.AddressBook.Person)
                            .FirstName = dr.FirstName
                            .LastName = dr.LastName
                            .PrimaryCompany = CType(dl, Model.Part.PersonPart).PrimaryCompany
                            .CompanyName = CType(dl, Model.Part.PersonPart).CompanyName
                            .CPR = CType(dl, Model.Part.PersonPart).CPR
                        End With

                        If loadAllData Then
                            Dim tmp As Object = c.Addresses
                            tmp = c.EmailAddresses
                            tmp = c.Phones
                            tmp = c.PartList
                        End If

                        ' Same primary-address rule as for companies: only a positive
                        ' PrimaryAddressId attaches an address, owned by the contact id.
                        If dr.PrimaryAddressId > 0 Then
                            Dim primaryAddress As New GartaNia.Fundamentals.Model.Users.Address(DatabaseProvider)
                            primaryAddress.AddressId = dr.PrimaryAddressId
                            primaryAddress.AddressTypeId = dr.PrimaryAddressTypeId
                            primaryAddress.City = dr.PrimaryAddressCity
                            primaryAddress.Region = dr.PrimaryAddressRegion
                            primaryAddress.Country = dr.PrimaryAddressCountry
                            primaryAddress.Primary = True
                            primaryAddress.RecordId = c.ContactId
                            primaryAddress.Street = dr.PrimaryAddressStreet
                            primaryAddress.TableId = dr.PartTableId
                            primaryAddress.ZipCode = dr.PrimaryAddressZipCode

                            c.PrimaryAddress = primaryAddress
                            CType(dl, Model.Part.PersonPart).PrimaryAddress = primaryAddress
                        End If

                        CType(dl, Model.Part.PersonPart)(True) = CType(c, Fundamentals.Model.AddressBook.Person)
                    ElseIf dr.PartTableId = TableId.Users Then ' part is user
                        ' User parts get no contact object. Names, flags and primary address are
                        ' set directly on the UserPart.
                        dl = New UserPart(Provider)
                        CType(dl, UserPart).Disabled = dr.Disabled
                        CType(dl, UserPart).FirstName = dr.FirstName
                        CType(dl, UserPart).LastName = dr.LastName
                        CType(dl, UserPart).SynchronizeSource = dr.SynchronizeSource
                        If dr.PrimaryAddressId > 0 Then
                            Dim primaryAddress As New GartaNia.Fundamentals.Model.Users.Address(DatabaseProvider)
                            primaryAddress.AddressId = dr.PrimaryAddressId
                            primaryAddress.AddressTypeId = dr.PrimaryAddressTypeId
                            primaryAddress.City = dr.PrimaryAddressCity
                            primaryAddress.Region = dr.PrimaryAddressRegion
                            primaryAddress.Country = dr.PrimaryAddressCountry
                            primaryAddress.Primary = True
                            ' For users the address RecordId is the row's RecordId (the parent
                            ' record), unlike the contact branches, which use the contact id.
                            primaryAddress.RecordId = dr.RecordId
                            primaryAddress.Street = dr.PrimaryAddressStreet
                            primaryAddress.TableId = dr.PartTableId
                            primaryAddress.ZipCode = dr.PrimaryAddressZipCode

                            CType(dl, UserPart).PrimaryAddress = primaryAddress
                        End If
                    ElseIf dr.PartTableId = TableId.Group Then ' part is group
                        ' Group parts carry only Disabled, SynchronizeSource and Local, the last
                        ' taken from the GroupInfo column.
                        dl = New GroupPart(Provider)
                        With CType(dl, GroupPart)
                            .Disabled = dr.Disabled
                            .Local = dr.GroupInfo
                            .SynchronizeSource = dr.SynchronizeSource
                        End With
                    End If

                    ' Fields shared by every part type are set here, after the type-specific
                    ' branch has created dl.
                    If Not dl Is Nothing Then
                        dl.PartId = dr.PartId
                        dl.TableId = dr.TableId
                        dl.RecordId = dr.RecordId
                        dl.PartTableId = dr.PartTableId
                        dl.PartRecordId = dr.PartRecordId
                        ' FormattedDisplayName is computed only for Company and Person rows,
                        ' because only they build a fresh c for this row. On other rows c could
                        ' still hold a previous row's contact.
                        If dr.PartTableId = TableId.Company OrElse dr.PartTableId = TableId.Person Then
                            dl.FormattedDisplayName = Global.GartaNia.Fundamentals.Model.AddressBook.Contact.GetDisplayNameAccordingToPattern(c, "")
                        End If
                        dl.DisplayName = dr.DisplayName
                        dl.FormFieldId = dr.FormFieldId
                        dl.FieldName = dr.FieldName

                        ' Parts bound to the system Identity or OrganizationalUnit form fields get
                        ' a fixed FieldName whatever the stored one is. GetIdentityPartFromList
                        ' finds identity parts by this exact "Identity" name.
                        If dl.FormFieldId = CInt(WFForm.FormField.SystemFieldNameId.Identity) Then
                            dl.FieldName = "Identity"
                        ElseIf dl.FormFieldId = CInt(WFForm.FormField.SystemFieldNameId.OrganizationalUnit) Then
                            dl.FieldName = "OrganizationalUnit"
                        End If

                        dl.Order = dr.Order
                        dl.FieldLabel = dr.FieldLabel
                        dl.ContactTypeId = dr.ContactTypeId
                        dl.SortingType = dr.SortingType
                        dl.ShortcutContactTypeList = dr.ShortcutContactTypeList
                        dl.Language = dr.Language
                        dl.ValidationType = dr.ValidationType
                        dl.AddressFormatType = dr.AddressFormatType
                        dl.AddressTypeId = dr.AddressTypeId
                        dl.AddressSourceContactId = dr.AddressSourceContactId

                        ' For a virtual company part the attached contact gets its email and phone
                        ' lists loaded from the database, but only when they are still Nothing, so
                        ' lists already present are kept.
                        If TypeOf dl Is Model.Part.CompanyPart Then
                            Dim virtualCompanyPart = CType(dl, Model.Part.CompanyPart)
                            If virtualCompanyPart.IsVirtualPart Then
                                ' populate the contact object from the virtual part in order for the primary company to have email addresses and phone lists,
                                'so that functions such as 'CopyPartEmailsToPerson' can access this info
                                Dim virtualCompanyContact As GartaNia.Fundamentals.Model.AddressBook.Contact = virtualCompanyPart(False)
                                ' The contact read through the False index can be Nothing, and
                                ' then nothing is loaded.
                                If virtualCompanyContact IsNot Nothing Then
                                    If virtualCompanyContact.EmailAddresses Is Nothing Then
                                        virtualCompanyContact.EmailAddresses = DatabaseProvider.EmailAddress.LoadByParent(virtualCompanyContact.TableId, virtualCompanyContact.ContactId, False)
                                    End If
                                    If virtualCompanyContact.Phones Is Nothing Then
                                        virtualCompanyContact.Phones = DatabaseProvider.Phone.LoadByParent(virtualCompanyContact.TableId, virtualCompanyContact.ContactId)
                                    End If
                                End If
                            End If
                        End If

                        ' With loadContactData set, the part's lists start empty, so a part whose
                        ' PartRecordId is zero or negative ends up with empty lists rather than
                        ' Nothing.
                        If loadContactData Then
                            dl.EmailAddresses = New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Users.EmailAddress)
                            dl.Phones = New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Users.Phone)

                            If dr.PartRecordId > 0 Then
                                ' Emails and phones are looked up by the part's target
                                ' (PartTableId, PartRecordId), not by the parent record.
                                dl.EmailAddresses = DatabaseProvider.EmailAddress.LoadByParent(dr.PartTableId, dr.PartRecordId, False)
                                dl.Phones = DatabaseProvider.Phone.LoadByParent(dr.PartTableId, dr.PartRecordId)
                            End If
                        End If

                        partList.Add(dl)
                    End If
                    ' Resetting dl makes a row with an unmapped PartTableId fall through the If
                    ' above. Without the reset, the previous row's part would be added to the list
                    ' a second time.
                    dl = Nothing
                Loop
            Finally
                ' dr stays Nothing if PartLoadByParent_DR throws, so the check avoids calling
                ' Close on Nothing.
                If dr IsNot Nothing Then
                    dr.Close()
                End If
            End Try

            Return partList
        End Function

        ''' <summary>
        ''' Opens a connection and returns an open reader over PartModel_SelectByParentId. The
        ''' caller owns the reader and must close it, and because of CloseConnection, closing the
        ''' reader also closes the connection.
        ''' </summary>
        Public Function PartLoadByParent_DR(recordId As Integer, tableId As TableId) As SqlClient.SqlDataReader
            Dim conn As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As New SqlClient.SqlCommand("PartModel_SelectByParentId", conn)

            cmd.Parameters.Add("@RecordId", SqlDbType.Int).Value = recordId
            cmd.Parameters.Add("@TableId", SqlDbType.Int).Value = tableId

            cmd.CommandType = CommandType.StoredProcedure
            conn.Open()
            Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
        End Function

        ''' <summary>
        ''' Typed view over a PartModel_SelectByParentId reader. GetOrdinal stores each column's
        ''' position once, and each property reads the current row at that position through
        ''' GartaNiaDB. Every column named in GetOrdinal must be in the result set, since
        ''' SqlDataReader.GetOrdinal throws IndexOutOfRangeException for an unknown name.
        ''' </summary>
        Private Class PartLoadByParent
            Inherits Provider.StoredProcedureWrapperBase

            Public Sub New(ByVal dataReader As SqlClient.SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            Private _PartId, _TableId, _RecordId, _PartTableId, _PartRecordId, _FormFieldId, _Order, _SortingType As Integer
            Private _AddressFormatType, _AddressTypeId, _AddressSourceContactId As Integer
            ''' <summary>
            ''' All of these fields hold column ordinals, so they are Integer even where the column
            ''' itself is text.
            ''' </summary>
            Private _DisplayName, _FirstName, _LastName, _Account, _Disabled, _ContactTypeId, _Position, _CustomData, _UrlAddress, _CVR, _FieldName, _FieldLabel, _PhoneId, _EmailAddressId, _GroupInfo, _SynchronizeSource As Integer, _ShortcutContactTypeList As Integer
            Private _PrimaryAddressId, _PrimaryAddressStreet, _PrimaryAddressZipCode, _PrimaryAddressCity, _PrimaryAddressRegion, _PrimaryAddressCountry, _PrimaryAddressTypeId, _CPR, _Localization, _Language, _ValidationType As Integer
            ''' <summary>
            ''' Resolves column names to positions by name, so the procedure may return the columns
            ''' in any order as long as every name is present.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _PartId = GartaNiaDB.SQLDataReader.GetOrdinal("PartId")
                _TableId = GartaNiaDB.SQLDataReader.GetOrdinal("TableId")
                _RecordId = GartaNiaDB.SQLDataReader.GetOrdinal("RecordId")
                _PartTableId = GartaNiaDB.SQLDataReader.GetOrdinal("PartTableId")
                _PartRecordId = GartaNiaDB.SQLDataReader.GetOrdinal("PartRecordId")
                _FormFieldId = GartaNiaDB.SQLDataReader.GetOrdinal("FormFieldId")
                _Order = GartaNiaDB.SQLDataReader.GetOrdinal("Order")
                _SortingType = GartaNiaDB.SQLDataReader.GetOrdinal("SortingType")
                _AddressFormatType = GartaNiaDB.SQLDataReader.GetOrdinal("AddressFormatType")
                _AddressTypeId = GartaNiaDB.SQLDataReader.GetOrdinal("AddressTypeId")
                _AddressSourceContactId = GartaNiaDB.SQLDataReader.GetOrdinal("AddressSourceContactId")
                _DisplayName = GartaNiaDB.SQLDataReader.GetOrdinal("DisplayName")
                _FirstName = GartaNiaDB.SQLDataReader.GetOrdinal("FirstName")
                _LastName = GartaNiaDB.SQLDataReader.GetOrdinal("LastName")
                _Account = GartaNiaDB.SQLDataReader.GetOrdinal("Account")
                _Disabled = GartaNiaDB.SQLDataReader.GetOrdinal("Disabled")
                _ContactTypeId = GartaNiaDB.SQLDataReader.GetOrdinal("ContactTypeId")
                _Position = GartaNiaDB.SQLDataReader.GetOrdinal("Position")
                _CustomData = GartaNiaDB.SQLDataReader.GetOrdinal("CustomData")
                _UrlAddress = GartaNiaDB.SQLDataReader.GetOrdinal("UrlAddress")
                _CVR = GartaNiaDB.SQLDataReader.GetOrdinal("CVR")
                _FieldName = GartaNiaDB.SQLDataReader.GetOrdinal("FieldName")
                _FieldLabel = GartaNiaDB.SQLDataReader.GetOrdinal("FieldLabel")
                _PhoneId = GartaNiaDB.SQLDataReader.GetOrdinal("PhoneId")
                _EmailAddressId = GartaNiaDB.SQLDataReader.GetOrdinal("EmailAddressId")
                _GroupInfo = GartaNiaDB.SQLDataReader.GetOrdinal("GroupInfo")
                _SynchronizeSource = GartaNiaDB.SQLDataReader.GetOrdinal("SynchronizeSource")
                _ShortcutContactTypeList = GartaNiaDB.SQLDataReader.GetOrdinal("ShortcutContactTypeList")
                _PrimaryAddressId = GartaNiaDB.SQLDataReader.GetOrdinal("PrimaryAddressId")
                _PrimaryAddressStreet = GartaNiaDB.SQLDataReader.GetOrdinal("PrimaryAddressStreet")
                _PrimaryAddressZipCode = GartaNiaDB.SQLDataReader.GetOrdinal("PrimaryAddressZipCode")
                _PrimaryAddressCity = GartaNiaDB.SQLDataReader.GetOrdinal("PrimaryAddressCity")
                _PrimaryAddressRegion = GartaNiaDB.SQLDataReader.GetOrdinal("PrimaryAddressRegion")
                _PrimaryAddressCountry = GartaNiaDB.SQLDataReader.GetOrdinal("PrimaryAddressCountry")
                _PrimaryAddressTypeId = GartaNiaDB.SQLDataReader.GetOrdinal("PrimaryAddressTypeId")
                _CPR = GartaNiaDB.SQLDataReader.GetOrdinal("CPR")
                _Localization = GartaNiaDB.SQLDataReader.GetOrdinal("Localization")
                _Language = GartaNiaDB.SQLDataReader.GetOrdinal("Language")
                _ValidationType = GartaNiaDB.SQLDataReader.GetOrdinal("ValidationType")
            End Sub

            Public ReadOnly Property PartId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_PartId)
                End Get
            End Property

            Public ReadOnly Property TableId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_TableId)
                End Get
            End Property

            Public ReadOnly Property RecordId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_RecordId)
                End Get
            End Property

            Public ReadOnly Property PartTableId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_PartTableId)
                End Get
            End Property

            Public ReadOnly Property PartRecordId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_PartRecordId)
                End Get
            End Property

            Public ReadOnly Property FormFieldId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_FormFieldId)
                End Get
            End Property

            Public ReadOnly Property Order As Integer
                Get
                    Return GartaNiaDB.GetInteger(_Order)
                End Get
            End Property

            Public ReadOnly Property SortingType As Integer
                Get
                    Return GartaNiaDB.GetInteger(_SortingType)
                End Get
            End Property

            Public ReadOnly Property AddressFormatType() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_AddressFormatType)
                End Get
            End Property

            Public ReadOnly Property AddressTypeId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_AddressTypeId)
                End Get
            End Property

            Public ReadOnly Property AddressSourceContactId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_AddressSourceContactId)
                End Get
            End Property

            Public ReadOnly Property DisplayName As String
                Get
                    Return GartaNiaDB.GetString(_DisplayName)
                End Get
            End Property

            Public ReadOnly Property FirstName As String
                Get
                    Return GartaNiaDB.GetString(_FirstName)
                End Get
            End Property

            Public ReadOnly Property LastName As String
                Get
                    Return GartaNiaDB.GetString(_LastName)
                End Get
            End Property

            Public ReadOnly Property Account As String
                Get
                    Return GartaNiaDB.GetString(_Account)
                End Get
            End Property

            ''' <summary>
            ''' Returned as an integer. LoadByParent converts it with CBool for companies and
            ''' persons and assigns it directly for users and groups.
            ''' </summary>
            Public ReadOnly Property Disabled As Integer
                Get
                    Return GartaNiaDB.GetInteger(_Disabled)
                End Get
            End Property

            Public ReadOnly Property ContactTypeId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ContactTypeId)
                End Get
            End Property

            Public ReadOnly Property Position As String
                Get
                    Return GartaNiaDB.GetString(_Position)
                End Get
            End Property

            Public ReadOnly Property CustomData As String
                Get
                    Return GartaNiaDB.GetString(_CustomData)
                End Get
            End Property

            Public ReadOnly Property UrlAddress As String
                Get
                    Return GartaNiaDB.GetString(_UrlAddress)
                End Get
            End Property

            Public ReadOnly Property CVR As String
                Get
                    Return GartaNiaDB.GetString(_CVR)
                End Get
            End Property

            Public ReadOnly Property FieldName As String
                Get
                    Return GartaNiaDB.GetString(_FieldName)
                End Get
            End Property

            Public ReadOnly Property FieldLabel As String
                Get
                    Return GartaNiaDB.GetString(_FieldLabel)
                End Get
            End Property

            Public ReadOnly Property PhoneId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_PhoneId)
                End Get
            End Property

            Public ReadOnly Property EmailAddressId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_EmailAddressId)
                End Get
            End Property

            ''' <summary>
            ''' An integer column that LoadByParent assigns to GroupPart.Local.
            ''' </summary>
            Public ReadOnly Property GroupInfo() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_GroupInfo)
                End Get
            End Property

            Public ReadOnly Property SynchronizeSource() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_SynchronizeSource)
                End Get
            End Property

            ''' <summary>
            ''' The list arrives as a single string and is copied unchanged onto the contact and the
            ''' part.
            ''' </summary>
            Public ReadOnly Property ShortcutContactTypeList() As String
                Get
                    Return GartaNiaDB.GetString(_ShortcutContactTypeList)
                End Get
            End Property

            Public ReadOnly Property PrimaryAddressId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_PrimaryAddressId)
                End Get
            End Property

            Public ReadOnly Property PrimaryAddressStreet As String
                Get
                    Return GartaNiaDB.GetString(_PrimaryAddressStreet)
                End Get
            End Property

            Public ReadOnly Property PrimaryAddressZipCode As String
                Get
                    Return GartaNiaDB.GetString(_PrimaryAddressZipCode)
                End Get
            End Property

            Public ReadOnly Property PrimaryAddressCity As String
                Get
                    Return GartaNiaDB.GetString(_PrimaryAddressCity)
                End Get
            End Property

            Public ReadOnly Property PrimaryAddressRegion As String
                Get
                    Return GartaNiaDB.GetString(_PrimaryAddressRegion)
                End Get
            End Property

            Public ReadOnly Property PrimaryAddressCountry As String
                Get
                    Return GartaNiaDB.GetString(_PrimaryAddressCountry)
                End Get
            End Property

            Public ReadOnly Property PrimaryAddressTypeId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_PrimaryAddressTypeId)
                End Get
            End Property

            ''' <summary>
            ''' Returns the column as stored. LoadByParent passes it through DecryptData before use.
            ''' </summary>
            Public ReadOnly Property CPR As String
                Get
                    Return GartaNiaDB.GetString(_CPR)
                End Get
            End Property

            Public ReadOnly Property Localization As String
                Get
                    Return GartaNiaDB.GetString(_Localization)
                End Get
            End Property

            Public ReadOnly Property Language As Integer
                Get
                    Return GartaNiaDB.GetInteger(_Language)
                End Get
            End Property

            Public ReadOnly Property ValidationType As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ValidationType)
                End Get
            End Property
        End Class
#End Region

#Region "LoadByIdListFieldNameList"
        ''' <summary>
        ''' Lightweight loader for parts of the given table, narrowed by idList and fieldList, which
        ''' are passed to Part_LoadByIdListFieldNameList as strings. The procedure decides their
        ''' format. Only ids, names and field names are mapped. No flags, addresses, emails or
        ''' phones are loaded, and rows with an unmapped PartTableId are skipped.
        ''' </summary>
        Public Overrides Function LoadByIdListFieldNameList(tableId As TableId, idList As String, fieldList As String) As Model.GartaNiaObjectList(Of Model.Part.Part)
            Dim partList As New Model.GartaNiaObjectList(Of Model.Part.Part)
            Dim dr As LoadByIdListFieldNameListDR = Nothing, dl As Model.Part.Part = Nothing, c As Model.AddressBook.Contact = Nothing

            Try
                dr = New LoadByIdListFieldNameListDR(LoadByIdListFieldNameList_DR(tableId, idList, fieldList))
                Do While dr.Read
                    ' Company and Person parts get a minimal contact holding only DisplayName and
                    ' ContactId, plus first and last name for persons. That is enough for
                    ' display-name formatting below.
                    If dr.PartTableId = TableId.Company Then 'Company
                        dl = New Model.Part.CompanyPart(Provider)
                        c = GartaNia.Fundamentals.Model.AddressBook.Company.Create(Provider)
                        c.DisplayName = dr.DisplayName
                        c.ContactId = dr.PartRecordId
                        CType(dl, Model.Part.CompanyPart)(True) = c
                    ElseIf dr.PartTableId = TableId.Person Then 'Person
                        dl = New Model.Part.PersonPart(Provider)
                        c = GartaNia.Fundamentals.Model.AddressBook.Person.Create(Provider)
                        c.DisplayName = dr.DisplayName
                        c.ContactId = dr.PartRecordId
                        With CType(c, Fundamentals.Model.AddressBook.Person)
                            .FirstName = dr.FirstName
                            .LastName = dr.LastName
                        End With
                        CType(dl, Model.Part.PersonPart)(True) = CType(c, Fundamentals.Model.AddressBook.Person)
                    ElseIf dr.PartTableId = TableId.Users Then ' part is user
                        ' Users get only first and last name here. Groups get no type-specific
                        ' fields at all.
                        dl = New UserPart(Provider)
                        CType(dl, UserPart).FirstName = dr.FirstName
                        CType(dl, UserPart).LastName = dr.LastName
                    ElseIf dr.PartTableId = TableId.Group Then 'Group
                        dl = New GroupPart(Provider)
                    End If
                    If Not dl Is Nothing Then
                        dl.PartId = dr.PartId
                        dl.TableId = dr.TableId
                        dl.RecordId = dr.RecordId
                        dl.PartTableId = dr.PartTableId
                        dl.PartRecordId = dr.PartRecordId
                        ' As in LoadByParent, formatting uses c only on Company and Person rows,
                        ' where c was just built for the current row.
                        If dr.PartTableId = TableId.Company OrElse dr.PartTableId = TableId.Person Then
                            dl.FormattedDisplayName = Global.GartaNia.Fundamentals.Model.AddressBook.Contact.GetDisplayNameAccordingToPattern(c, "")
                        End If
                        dl.DisplayName = dr.DisplayName
                        dl.FormFieldId = dr.FormFieldId
                        dl.FieldName = dr.FieldName

                        ' The same system-field rule as in LoadByParent applies, so identity parts
                        ' are found by FieldName "Identity" whichever loader produced them.
                        If dl.FormFieldId = CInt(WFForm.FormField.SystemFieldNameId.Identity) Then
                            dl.FieldName = "Identity"
                        ElseIf dl.FormFieldId = CInt(WFForm.FormField.SystemFieldNameId.OrganizationalUnit) Then
                            dl.FieldName = "OrganizationalUnit"
                        End If

                        partList.Add(dl)
                    End If
                    ' Cleared so that an unmapped PartTableId on the next row cannot re-add this
                    ' part.
                    dl = Nothing
                Loop
            Finally
                If dr IsNot Nothing Then
                    dr.Close()
                End If
            End Try

            Return partList
        End Function

        ''' <summary>
        ''' Returns an open reader whose connection closes with it. IdList and FieldList are bound
        ''' without a size, so SqlClient takes the size from the string length.
        ''' </summary>
        Public Function LoadByIdListFieldNameList_DR(tableId As TableId, idList As String, fieldList As String) As SqlClient.SqlDataReader
            Dim conn As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As New SqlClient.SqlCommand("Part_LoadByIdListFieldNameList", conn)

            cmd.Parameters.Add("@TableId", SqlDbType.Int).Value = tableId
            cmd.Parameters.Add("@IdList", SqlDbType.NVarChar).Value = idList
            cmd.Parameters.Add("@FieldList", SqlDbType.NVarChar).Value = fieldList

            cmd.CommandType = CommandType.StoredProcedure
            conn.Open()
            Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
        End Function

        ''' <summary>
        ''' Reader wrapper for Part_LoadByIdListFieldNameList. Only the ten columns resolved below
        ''' are required in its result set.
        ''' </summary>
        Private Class LoadByIdListFieldNameListDR
            Inherits Provider.StoredProcedureWrapperBase

            Public Sub New(ByVal dataReader As SqlClient.SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            Private _PartId, _TableId, _RecordId, _PartTableId, _PartRecordId, _FormFieldId As Integer
            Private _DisplayName, _FirstName, _LastName, _FieldName As Integer
            Protected Overrides Sub GetOrdinal()
                _PartId = GartaNiaDB.SQLDataReader.GetOrdinal("PartId")
                _TableId = GartaNiaDB.SQLDataReader.GetOrdinal("TableId")
                _RecordId = GartaNiaDB.SQLDataReader.GetOrdinal("RecordId")
                _PartTableId = GartaNiaDB.SQLDataReader.GetOrdinal("PartTableId")
                _PartRecordId = GartaNiaDB.SQLDataReader.GetOrdinal("PartRecordId")
                _FormFieldId = GartaNiaDB.SQLDataReader.GetOrdinal("FormFieldId")
                _DisplayName = GartaNiaDB.SQLDataReader.GetOrdinal("DisplayName")
                _FirstName = GartaNiaDB.SQLDataReader.GetOrdinal("FirstName")
                _LastName = GartaNiaDB.SQLDataReader.GetOrdinal("LastName")
                _FieldName = GartaNiaDB.SQLDataReader.GetOrdinal("FieldName")
            End Sub

            Public ReadOnly Property PartId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_PartId)
                End Get
            End Property

            Public ReadOnly Property TableId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_TableId)
                End Get
            End Property

            Public ReadOnly Property RecordId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_RecordId)
                End Get
            End Property

            Public ReadOnly Property PartTableId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_PartTableId)
                End Get
            End Property

            Public ReadOnly Property PartRecordId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_PartRecordId)
                End Get
            End Property

            Public ReadOnly Property FormFieldId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_FormFieldId)
                End Get
            End Property

            Public ReadOnly Property DisplayName As String
                Get
                    Return GartaNiaDB.GetString(_DisplayName)
                End Get
            End Property

            Public ReadOnly Property FirstName As String
                Get
                    Return GartaNiaDB.GetString(_FirstName)
                End Get
            End Property

            Public ReadOnly Property LastName As String
                Get
                    Return GartaNiaDB.GetString(_LastName)
                End Get
            End Property

            Public ReadOnly Property FieldName As String
                Get
                    Return GartaNiaDB.GetString(_FieldName)
                End Get
            End Property
        End Class
#End Region

#Region "GetDifference between two lists"
        ''' <summary>
        ''' Builds log text describing how the parts under each picker changed between the stored
        ''' list and the new list. A picker gets an entry when its part count changed, or when the
        ''' counts match but a previous part (same PartTableId and PartRecordId) is missing under
        ''' that picker in the new list. Each entry is the picker name with both comma-joined
        ''' display-name lists, and entries are joined with Chr(1). Returns "" when nothing changed.
        ''' </summary>
        Private Function GetDifferencesFromPartsPickers(ByVal prevPartItemList As Model.GartaNiaObjectList(Of Model.Part.Part), ByVal currPartItemList As Model.GartaNiaObjectList(Of Model.Part.Part), ByVal applicationName As String, ByVal sourceId As Integer) As String
            Dim data As String = ""

            'Create previous and current pickers dictionaries
            Dim prevDictionary As New Dictionary(Of String, Integer)
            For Each partItem In prevPartItemList
                ' Parts with no picker name are grouped under the "@parts_parts" label. The
                ' label is used only as the grouping key; the part objects are not changed.
                Dim pickerName = GetPickerName(partItem)
                ' Counts parts per picker name. For example, previous parts "To": A, B and "Cc": C
                ' give {To: 2, Cc: 1}.
                If prevDictionary.ContainsKey(pickerName) Then
                    prevDictionary(pickerName) += 1
                Else
                    prevDictionary.Add(pickerName, 1)
                End If
            Next

            ' The same counting for the new list. Picker names are compared case-sensitively as
            ' dictionary keys.
            Dim currDictionary As New Dictionary(Of String, Integer)
            For Each partItem In currPartItemList
                Dim pickerName = GetPickerName(partItem)
                If currDictionary.ContainsKey(pickerName) Then
                    currDictionary(pickerName) += 1
                Else
                    currDictionary.Add(pickerName, 1)
                End If
            Next

            'Ensure prev and curr dictionaries contains the same keys
            For Each keyValueItem In prevDictionary
                ' Adds any picker that exists only in the previous list with a count of 0.
                ' Otherwise the lookup of currDictionary below would throw KeyNotFoundException.
                If Not currDictionary.ContainsKey(keyValueItem.Key) Then
                    currDictionary.Add(keyValueItem.Key, 0)
                End If
            Next
            ' The symmetric step, so a picker that first appears in the new list is also visited
            ' by the loop over prevDictionary.
            For Each keyValueItem In currDictionary
                If Not prevDictionary.ContainsKey(keyValueItem.Key) Then
                    prevDictionary.Add(keyValueItem.Key, 0)
                End If
            Next

            'Get difference between dictionaries
            For Each keyValueItem In prevDictionary
                Dim prevItemsCount = keyValueItem.Value
                Dim currItemsCount = currDictionary(keyValueItem.Key)
                If prevItemsCount <> currItemsCount Then

                    Dim previousParts = GetPartPickerItemsDisplayNamesAsString(prevPartItemList, keyValueItem.Key)
                    Dim currentParts = GetPartPickerItemsDisplayNamesAsString(currPartItemList, keyValueItem.Key)
                    If data.Length > 0 Then
                        ' Chr(1) separates entries, so it is added only between entries and never
                        ' before the first.
                        data &= Chr(1)
                    End If
                    data &= Model.Log.LogEntry.GetLogEntryDataString(keyValueItem.Key, previousParts, currentParts)
                Else
                    'Check if a part in one dictionary is present in the other one with the same picker or label value
                    For Each partItemInPrevList In prevPartItemList

                        If keyValueItem.Key = GetPickerName(partItemInPrevList) Then
                            Dim partFound As Boolean = False
                            For Each partItem In currPartItemList
                                ' A part counts as still present only when the picker, PartTableId
                                ' and PartRecordId all match. Display names and PartId are
                                ' ignored.
                                If GetPickerName(partItem) = keyValueItem.Key AndAlso partItemInPrevList.PartTableId = partItem.PartTableId AndAlso partItemInPrevList.PartRecordId = partItem.PartRecordId Then
                                    partFound = True
                                    Exit For
                                End If
                            Next
                            If Not partFound Then
                                Dim previousParts = GetPartPickerItemsDisplayNamesAsString(prevPartItemList, keyValueItem.Key)
                                Dim currentParts = GetPartPickerItemsDisplayNamesAsString(currPartItemList, keyValueItem.Key)
                                If data.Length > 0 Then
                                    data &= Chr(1)
                                End If
                                data &= Model.Log.LogEntry.GetLogEntryDataString(keyValueItem.Key, previousParts, currentParts)
                                ' Stops after the first missing part, so each picker is logged at
                                ' most once even when several of its parts were replaced.
                                Exit For
                            End If
                        End If

                    Next
                End If
            Next

            ' Application details are appended only when there is at least one change entry, a
            ' non-empty application name and a positive sourceId. The contact and user callers
            ' pass "" and 0, so they never get them.
            If Not String.IsNullOrEmpty(data) And Not String.IsNullOrEmpty(applicationName) And sourceId > 0 Then
                If data.Length > 0 Then
                    data &= Chr(1)
                End If
                ' Adds two more Chr(1)-separated fields, each a label followed by two Chr(2)
                ' characters and the value.
                data &= "Application name" & Chr(2) & Chr(2) & applicationName & Chr(1) & "Application Source Id" & Chr(2) & Chr(2) & sourceId.ToString
            End If

            Return data
        End Function
        ''' <summary>
        ''' Joins with ", " the DisplayName of every part whose picker name (FieldName, or the
        ''' "@parts_parts" label when empty) equals stringForCompare exactly (case-sensitive), in
        ''' list order. Returns "" when none match.
        ''' </summary>
        Private Function GetPartPickerItemsDisplayNamesAsString(ByVal partPickerItemList As Model.GartaNiaObjectList(Of Model.Part.Part), ByVal stringForCompare As String) As String
            Dim partNames As String = ""
            For Each partPickerItem In partPickerItemList
                If GetPickerName(partPickerItem) = stringForCompare Then
                    If partNames.Length > 0 Then
                        partNames &= ", "
                    End If
                    partNames &= partPickerItem.DisplayName
                End If
            Next
            Return partNames
        End Function

        Private Function GetPickerName(ByVal partItem As Model.Part.Part) As String
            If partItem.FieldName = "" Then
                Return Fundamentals.Label.GetLabel("@parts_parts", Provider)
            End If
            Return partItem.FieldName
        End Function
#End Region

#Region "SaveList"
        ''' <summary>
        ''' Saves the part list of a document, file, form data, contact, user or task notification.
        ''' For every type except form data, it first reloads the stored parts, diffs them with the
        ''' new list and logs the difference. For documents this logging depends on logAction. Any
        ''' other object type is ignored. Application name and source id are read only when no
        ''' existing log entry is given and the object implements IAddigionalLogArgumentsSupport.
        ''' </summary>
        Public Sub SaveList(ByVal [object] As GartaNiaObject,
                            ByVal Optional entryDataId As Integer = 0,
                            ByVal Optional logEntryId As Integer = 0,
                            ByVal Optional copyPartsToParentFile As Model.Part.Part.CopyPartsFromDocumentToParentFile = Model.Part.Part.CopyPartsFromDocumentToParentFile.NoCopy,
                            ByVal Optional logAction As Boolean = True,
                            ByVal Optional saveVirtualCompany As Boolean = True,
                            ByVal Optional userId As Integer = Integer.MinValue)
            Dim applicationName As String = String.Empty
            Dim sourceId As Integer = 0

            ' With a positive logEntryId the changes are appended to that existing log entry, so
            ' the application details are not gathered again.
            If logEntryId = 0 AndAlso Not [object] Is Nothing AndAlso TypeOf [object] Is IAddigionalLogArgumentsSupport Then
                applicationName = CType([object], IAddigionalLogArgumentsSupport).ApplicationName
                sourceId = CType([object], IAddigionalLogArgumentsSupport).SourceId
            End If

            If TypeOf [object] Is Model.Document Then
                Dim doc = CType([object], Model.Document)
                ' Stored parts are loaded before anything is written, because the diff and the
                ' later delete pass must compare against the state before this save.
                Dim parentParts = DatabaseProvider.Part.LoadByParent(recordId:=doc.Id, tableId:=Enums.TableId.Documents, loadAllData:=False, loadContactData:=False)
                Dim entryData = GetDifferencesFromPartsPickers(parentParts, doc.Parts(False, False, False), applicationName, sourceId)
                If logAction Then
                    ' Document changes are logged only when logAction is True. File, contact, user
                    ' and task changes are logged without that check.
                    LogPartChanges(entryData, entryDataId, doc.Id, doc.TableIdForLogging, GartaNia.Fundamentals.Model.Log.LogEntry.ActionType.EditProperties, logEntryId, userId)
                End If
                ' The parent file's current parts go to the private SaveList as parentParts. A
                ' removed virtual company part keeps its address-book contact while the parent
                ' file still uses that company under the same picker.
                Dim previousFileParts = GartaNia.Fundamentals.Model.AddressBook.Contact.LoadPartsByParent(Provider, doc.FileId, Enums.TableId.Files, False)
                SaveList(doc.Id, Enums.TableId.Documents, doc.Parts(False, False, False), parentParts, previousFileParts, saveVirtualCompany)

                ' Only CopyAndReplace and CopyAndAddMissing copy anything to the parent file, and
                ' the copy runs after the document's own parts have been saved.
                Select Case copyPartsToParentFile
                    Case Model.Part.Part.CopyPartsFromDocumentToParentFile.CopyAndReplace, Model.Part.Part.CopyPartsFromDocumentToParentFile.CopyAndAddMissing
                        CopyDocumentPartsToParent(Me.DatabaseProvider, doc, copyPartsToParentFile)

                End Select

            ElseIf TypeOf [object] Is Model.File Then
                Dim file As Model.File = CType([object], Model.File)
                Dim parentParts = DatabaseProvider.Part.LoadByParent(recordId:=file.Id, tableId:=Enums.TableId.Files, loadAllData:=False, loadContactData:=False)
                Dim currParts = file.Parts(False)
                Dim entryData = GetDifferencesFromPartsPickers(parentParts, currParts, applicationName, sourceId)
                LogPartChanges(entryData, entryDataId, file.Id, Enums.TableId.Files, GartaNia.Fundamentals.Model.Log.LogEntry.ActionType.EditProperties, logEntryId, userId)
                ' Files pass Nothing as parentParts, so deselecting a virtual company part on a
                ' file also deletes its contact record.
                SaveList(file.Id, Enums.TableId.Files, currParts, parentParts, Nothing, saveVirtualCompany)

            ElseIf TypeOf [object] Is WFForm.FormData Then
                Dim formData As WFForm.FormData = CType([object], WFForm.FormData)
                ' Form data goes through the public overload, which loads the previous parts
                ' itself. No log entry is written for form data.
                SaveList(formData.FormDataId, Enums.TableId.FormData, formData.Parts(False), skipPickesNotPresentInNewParts:=False)
            ElseIf TypeOf [object] Is GartaNia.Fundamentals.Model.AddressBook.Contact Then
                Dim contact As GartaNia.Fundamentals.Model.AddressBook.Contact = CType([object], GartaNia.Fundamentals.Model.AddressBook.Contact)
                Dim parentParts = DatabaseProvider.Part.LoadByParent(recordId:=contact.ContactId, tableId:=Enums.TableId.Contact, loadAllData:=False, loadContactData:=False)
                ' Contacts, users and tasks use the public overload, so saveVirtualCompany is
                ' always True for them, whatever the caller passed.
                Dim entryData = GetDifferencesFromPartsPickers(parentParts, contact.Parts(False), String.Empty, 0)
                LogPartChanges(entryData, entryDataId, contact.ContactId, Enums.TableId.Contact, GartaNia.Fundamentals.Model.Log.LogEntry.ActionType.EditProperties, logEntryId, userId)
                SaveList(contact.ContactId, Enums.TableId.Contact, contact.Parts(False))
            ElseIf TypeOf [object] Is GartaNia.Fundamentals.Model.Users.User Then
                Dim usr As GartaNia.Fundamentals.Model.Users.User = CType([object], GartaNia.Fundamentals.Model.Users.User)
                Dim parentParts = DatabaseProvider.Part.LoadByParent(recordId:=usr.UserId, tableId:=Enums.TableId.Users, loadAllData:=False, loadContactData:=False)
                Dim entryData = GetDifferencesFromPartsPickers(parentParts, usr.Parts(False), String.Empty, 0)
                LogPartChanges(entryData, entryDataId, usr.UserId, Enums.TableId.Users, GartaNia.Fundamentals.Model.Log.LogEntry.ActionType.EditProperties, logEntryId, userId)
                SaveList(usr.UserId, Enums.TableId.Users, usr.Parts(False))
            ElseIf TypeOf [object] Is GartaNia.Fundamentals.Model.Notification.TaskNotification Then
                Dim task As GartaNia.Fundamentals.Model.Notification.TaskNotification = CType([object], GartaNia.Fundamentals.Model.Notification.TaskNotification)
                Dim parentParts = DatabaseProvider.Part.LoadByParent(recordId:=task.NotificationId, tableId:=Enums.TableId.TaskNotifications, loadAllData:=False, loadContactData:=False)
                Dim entryData = GetDifferencesFromPartsPickers(parentParts, task.Parts(False), applicationName, sourceId)
                LogPartChanges(entryData, entryDataId, task.NotificationId, Enums.TableId.TaskNotifications, GartaNia.Fundamentals.Model.Log.LogEntry.ActionType.EditProperties, logEntryId, userId)
                SaveList(task.NotificationId, Enums.TableId.TaskNotifications, task.Parts(False))
            End If
        End Sub
        ''' <summary>
        ''' Loads the stored parts of (objectId, objectTableId) and hands them to the private
        ''' SaveList with no parentParts and saveVirtualCompany True. skipPickesNotPresentInNewParts
        ''' and pickersToClear limit which previous parts may be deleted.
        ''' </summary>
        Public Sub SaveList(ByVal objectId As Integer, ByVal objectTableId As TableId, ByVal newParts As Model.GartaNiaObjectList(Of Model.Part.Part), Optional ByVal skipPickesNotPresentInNewParts As Boolean = False, Optional ByVal pickersToClear As GartaNiaObjectList(Of String) = Nothing)
            Dim previousPartSelection = DatabaseProvider.Part.LoadByParent(recordId:=objectId, tableId:=objectTableId, loadAllData:=False, loadContactData:=False)

            SaveList(objectId, objectTableId, newParts, previousPartSelection, Nothing, True, skipPickesNotPresentInNewParts, pickersToClear)
        End Sub
        ''' <summary>
        ''' Writes entryData to the log, and does nothing when it is empty. A positive entryDataId
        ''' updates that entry's data. Otherwise a positive logEntryId attaches the data to that log
        ''' entry and returns the new entry-data id through entryDataId. Otherwise a new
        ''' EditProperties-style log entry is created for recordId and tableId.
        ''' </summary>
        Private Sub LogPartChanges(entryData As String, ByRef entryDataId As Integer, recordId As Integer, tableId As Enums.TableId, actionId As GartaNia.Fundamentals.Model.Log.LogEntry.ActionType, logEntryId As Integer, userId As Integer)
            If entryData <> "" Then

                If entryDataId > 0 Then
                    Model.Log.LogEntry.Update(DatabaseProvider, entryDataId, entryData)
                ElseIf logEntryId > 0 Then
                    ' entryDataId is ByRef, so the id returned here replaces the caller's
                    ' variable. SaveList(object) passes its own ByVal parameter, so there the new
                    ' id stays inside that call.
                    entryDataId = Model.Log.LogEntry.AddEntryDataToExistingLog(DatabaseProvider, logEntryId, entryData)
                Else
                    ' Integer.MinValue is the marker for "no user given", and the provider's own
                    ' UserId is used instead.
                    If userId = Integer.MinValue Then
                        userId = DatabaseProvider.UserId
                    End If

                    GartaNia.Fundamentals.Model.Log.LogEntry.Log(Provider, recordId, tableId, userId,
                                  actionId, "", entryData, 0)
                End If
            End If
        End Sub
        ''' <summary>
        ''' First saves every part in newParts under (objectId, objectTableId). It then deletes each
        ''' previous part that no longer has a match in newParts with the same PartRecordId,
        ''' PartTableId and FieldName (case-insensitive). FieldName must not be Nothing on either
        ''' list, because ToLower is called on it.
        ''' </summary>
        Private Sub SaveList(ByVal objectId As Integer, ByVal objectTableId As TableId, ByVal newParts As Model.GartaNiaObjectList(Of Model.Part.Part), ByVal previousPartSelection As Model.GartaNiaObjectList(Of Model.Part.Part), Optional ByVal parentParts As Model.GartaNiaObjectList(Of Model.Part.Part) = Nothing, Optional saveVirtualCompany As Boolean = True, Optional ByVal skipPickesNotPresentInNewParts As Boolean = False, Optional ByVal pickersToClear As GartaNiaObjectList(Of String) = Nothing)

            For Each newPart In newParts
                ' With saveVirtualCompany set, a virtual company that is new or edited is saved to
                ' the address book first, and the id returned by Save becomes the part's
                ' PartRecordId. The part then points at the stored company.
                If saveVirtualCompany Then
                    If TypeOf newPart Is Model.Part.CompanyPart Then
                        If CType(newPart, Model.Part.CompanyPart).IsVirtualPart Then
                            Try
                                Dim tmpCompany = CType(newPart, Model.Part.CompanyPart)(True)
                                If TypeOf tmpCompany Is GartaNia.Fundamentals.Model.AddressBook.Company Then
                                    With CType(tmpCompany, GartaNia.Fundamentals.Model.AddressBook.Company)
                                        If .IsEdited OrElse .IsNewObject Then
                                            newPart.PartRecordId = tmpCompany.Save(True, True, "", Integer.MinValue, CallerSource.General)
                                        End If
                                    End With
                                End If
                            Catch ex As Exception
                                ' If saving the virtual company throws, the exception is swallowed
                                ' and this part is skipped entirely. Its part row is not saved in
                                ' this pass.
                                Continue For
                            End Try
                        End If
                    End If
                End If

                ' The parent is stamped on every part before Save, so parts taken from another
                ' object are stored against this one.
                newPart.RecordId = objectId
                newPart.TableId = objectTableId
                newPart.Save()
            Next

            If previousPartSelection IsNot Nothing Then
                For Each currItem In previousPartSelection
                    ' With skipPickesNotPresentInNewParts False, every previous part is checked.
                    ' With it True, only parts whose picker occurs in newParts or in
                    ' pickersToClear are checked. For example, new parts under "To" only, previous
                    ' "To": A and "Cc": B, and no pickersToClear leave B untouched.
                    If Not skipPickesNotPresentInNewParts OrElse
                        newParts.Where(Function(o) o.FieldName.ToLower = currItem.FieldName.ToLower).Count <> 0 OrElse
                        (pickersToClear IsNot Nothing AndAlso
                        pickersToClear.Where(Function(pickerName) pickerName.ToLower = currItem.FieldName.ToLower).Count <> 0) Then

                        ' remove becomes True when the part is still selected, so "Not remove"
                        ' below means the part was deselected.
                        Dim remove As Boolean = False
                        For Each newItem In newParts
                            If newItem.PartRecordId = currItem.PartRecordId AndAlso newItem.PartTableId = currItem.PartTableId AndAlso newItem.FieldName.ToLower = currItem.FieldName.ToLower Then
                                'Part still selected
                                remove = True
                                Exit For
                            End If
                        Next

                        ' A deselected part loses its part row. If it is a virtual company, its
                        ' contact is deleted too, unless parentParts holds the same company under
                        ' the same picker.
                        If Not remove Then
                            'Part deselected
                            DatabaseProvider.Part.Delete(currItem.PartId)

                            'If virtual company part is being deleted, remove its corresponding record from the address book (if its present in the parent object's parts list)
                            If TypeOf currItem Is Model.Part.CompanyPart Then
                                If CType(currItem, Model.Part.CompanyPart).IsVirtualPart Then
                                    ' With parentParts Nothing, as for files and the public
                                    ' overload, the contact of a deselected virtual company is
                                    ' always deleted.
                                    If parentParts Is Nothing OrElse parentParts.Where(Function(o) o.PartTableId = currItem.PartTableId AndAlso o.PartRecordId = currItem.PartRecordId AndAlso o.FieldName.ToLower = currItem.FieldName.ToLower).Count = 0 Then
                                        DatabaseProvider.Contact.Delete(currItem.PartRecordId)
                                    End If
                                End If
                            End If
                        End If
                    End If
                Next
            End If
        End Sub
#End Region

        ''' <summary>
        ''' Runs Part_Merge with the source and destination (record, table) pairs. The merge itself
        ''' is done by the stored procedure, and the connection is closed in Finally.
        ''' </summary>
        Public Overrides Sub Merge(sourceRecordId As Integer, sourceTableId As TableId, destinationRecordId As Integer, destinationTableId As TableId)
            Dim conn As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As New SqlClient.SqlCommand("Part_Merge", conn)

            cmd.Parameters.Add("@SourceRecordId", SqlDbType.Int).Value = sourceRecordId
            cmd.Parameters.Add("@SourceTableId", SqlDbType.Int).Value = sourceTableId
            cmd.Parameters.Add("@DestinationRecordId", SqlDbType.Int).Value = destinationRecordId
            cmd.Parameters.Add("@DestinationTableId", SqlDbType.Int).Value = destinationTableId

            cmd.CommandType = CommandType.StoredProcedure
            Try
                conn.Open()
                cmd.ExecuteNonQuery()
            Finally
                conn.Close()
            End Try
        End Sub

        ''' <summary>
        ''' Runs Part_ResetAddressMergeProperties for one part id and always closes the connection
        ''' afterwards.
        ''' </summary>
        Public Overrides Sub ResetAddressMergeProperties(partId As Integer)
            Dim conn As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As New SqlClient.SqlCommand("Part_ResetAddressMergeProperties", conn)

            cmd.Parameters.Add("@PartId", SqlDbType.Int).Value = partId

            cmd.CommandType = CommandType.StoredProcedure
            Try
                conn.Open()
                cmd.ExecuteNonQuery()
            Finally
                conn.Close()
            End Try
        End Sub

        ''' <summary>
        ''' Returns the first part whose FieldName is exactly "Identity" (case-sensitive), or
        ''' Nothing for a Nothing or empty list or when no part matches. The loaders set this name
        ''' from the Identity form field id.
        ''' </summary>
        Public Shared Function GetIdentityPartFromList(parts As GartaNiaObjectList(Of Model.Part.Part)) As Model.Part.Part
            If parts Is Nothing OrElse parts.Count = 0 Then Return Nothing
            For Each part In parts
                If part.FieldName = "Identity" Then
                    Return part
                End If
            Next
            Return Nothing
        End Function

        ''' <summary>
        ''' Same search as the overload above, for a plain List.
        ''' </summary>
        Public Shared Function GetIdentityPartFromList(parts As List(Of Model.Part.Part)) As Model.Part.Part
            If parts Is Nothing OrElse parts.Count = 0 Then Return Nothing
            For Each part In parts
                If part.FieldName = "Identity" Then
                    Return part
                End If
            Next
            Return Nothing
        End Function

        ''' <summary>
        ''' Copies a document's parts to its parent file. Nothing happens unless the document has at
        ''' least one part and a positive FileId. The parts to copy and the parent file come from
        ''' GetCopyDocumentPartsToParentFile. They are merged with the file's current parts, the
        ''' file is saved with the result, and when an identity part was copied the file's identity
        ''' is updated from it.
        ''' </summary>
        Private Shared Sub CopyDocumentPartsToParent(ByVal provider As Database.Provider, document As Model.Document, copyPartsToParentFile As Model.Part.Part.CopyPartsFromDocumentToParentFile)

            If document IsNot Nothing AndAlso document.Parts(False, False, False) IsNot Nothing AndAlso document.Parts(False, False, False).Count <> 0 AndAlso
            document IsNot Nothing AndAlso document.FileId > 0 Then
                'Load Parts For Copy from document to parent file
                Dim parentFile As Model.File = Nothing
                ' parentFile starts as Nothing. The copy continues only when it is set after this
                ' call and the returned list is non-empty.
                Dim partsForCopyToParentFile = Model.Part.Part.GetCopyDocumentPartsToParentFile(provider, document, parentFile, copyPartsToParentFile)
                If partsForCopyToParentFile IsNot Nothing AndAlso partsForCopyToParentFile.Count <> 0 AndAlso parentFile IsNot Nothing Then

                    'Check if document parts for copy contains Identity part
                    Dim identityPartExists As Boolean = GetIdentityPartFromList(partsForCopyToParentFile) IsNot Nothing

                    'Get parent file parts and join parts according with CopyPartsToParentFile type
                    Dim parentFileParts = parentFile.PartList
                    ' The joined list replaces the file's parts in SaveFileAndParts, so any
                    ' existing file part left out of it is not part of the saved list.
                    Dim newParentFileParts = CopyPartsToParent_JoinPartsDocumentAndParentFile(partsForCopyToParentFile, parentFileParts, document.FileId, identityPartExists)

                    'Save file
                    CType(provider.File, File).SaveFileAndParts(parentFile, newParentFileParts)

                    'Save identity attr
                    If identityPartExists Then
                        ' The file's parts are read again after the save, and the identity part is
                        ' searched for among them.
                        Dim parentFileNewParts = parentFile.Parts(True)
                        If parentFileNewParts IsNot Nothing AndAlso parentFileNewParts.Count > 0 Then
                            Dim identityFilePart = GetIdentityPartFromList(parentFile.Parts(True))
                            If identityFilePart IsNot Nothing Then
                                ' The part's FormFieldId is forced to the Identity system field
                                ' before UpdateIdentityFromPart receives it.
                                identityFilePart.FormFieldId = WFForm.FormField.SystemFieldNameId.Identity
                                Model.File.UpdateIdentityFromPart(provider, parentFile.Id, identityFilePart)
                            End If
                        End If
                    End If

                End If
            End If
        End Sub

        ''' <summary>
        ''' Returns the parent file's parts followed by clones of the parts to copy, or Nothing when
        ''' parentFileId is zero or negative or there is nothing to copy. When an identity part is
        ''' being copied, the file's existing Identity parts are left out. For example, file
        ''' [Identity X, Y] with copy [Identity Z, W] gives [Y, Z', W']. The join neither removes
        ''' duplicates nor looks at the copy mode.
        ''' </summary>
        Private Shared Function CopyPartsToParent_JoinPartsDocumentAndParentFile(partsForCopyToParentFile As List(Of Model.Part.Part), parentParts As GartaNiaObjectList(Of Model.Part.Part), parentFileId As Integer, isInDocumentPartsForCopyExistsIdentityPart As Boolean) As GartaNiaObjectList(Of Model.Part.Part)
            If parentFileId <= 0 Then Return Nothing
            If partsForCopyToParentFile Is Nothing OrElse partsForCopyToParentFile.Count = 0 Then Return Nothing
            Dim result As New GartaNiaObjectList(Of Model.Part.Part)
            Dim copyParentPartList As Boolean = parentParts IsNot Nothing AndAlso parentParts.Count > 0


            If copyParentPartList Then
                For Each parentFilePart In parentParts
                    If (Not isInDocumentPartsForCopyExistsIdentityPart) OrElse parentFilePart.FormFieldId <> WFForm.FormField.SystemFieldNameId.Identity Then
                        result.Add(parentFilePart)
                    End If
                Next
            End If

            For Each docPartForCopy In partsForCopyToParentFile
                Dim cloned As Model.Part.Part = docPartForCopy.Clone()
                ' PartId 0 and the file as parent make each clone a new part of the file. The
                ' document's original parts stay unchanged because only clones are edited.
                cloned.PartId = 0
                cloned.RecordId = parentFileId
                cloned.TableId = Enums.TableId.Files
                ' The clones lose their picker name and order. GetPickerName therefore places them
                ' under the "@parts_parts" label group.
                cloned.FieldName = String.Empty
                cloned.Order = 0
                result.Add(cloned)
            Next
            Return result
        End Function

#Region "Load By email list"
        ''' <summary>
        ''' Builds one unsaved part per row of Part_LoadByEmailList, which receives emailList as a
        ''' single string. In this result TableId is the type of the matched record, so it becomes
        ''' PartTableId, and Id becomes PartRecordId. Every part has PartId 0, RecordId 0, table
        ''' File and the Email system field. Rows of unmapped types are skipped.
        ''' </summary>
        Public Overrides Function LoadByEmailList(ByVal emailList As String) As Model.GartaNiaObjectList(Of Model.Part.Part)
            Dim partList As New Model.GartaNiaObjectList(Of Model.Part.Part)

            Dim dr As LoadByEmailListDR = Nothing, pr As Model.Part.Part = Nothing, c As Model.AddressBook.Contact = Nothing

            Try
                dr = New LoadByEmailListDR(LoadByEmailListDR_DR(emailList))
                Do While dr.Read
                    If dr.TableId = TableId.Company Then 'Company
                        pr = New Model.Part.CompanyPart(Provider)
                        c = GartaNia.Fundamentals.Model.AddressBook.Company.Create(Provider)
                        c.DisplayName = dr.DisplayName
                        c.ContactId = dr.Id
                        CType(pr, Model.Part.CompanyPart)(True) = c
                        ' DisplayName is set per branch here because, unlike the other loaders,
                        ' there is no shared DisplayName assignment afterwards. Group parts
                        ' therefore get no display name.
                        CType(pr, Model.Part.CompanyPart).DisplayName = dr.DisplayName
                    ElseIf dr.TableId = TableId.Person Then 'Person
                        pr = New Model.Part.PersonPart(Provider)
                        c = GartaNia.Fundamentals.Model.AddressBook.Person.Create(Provider)
                        c.DisplayName = dr.DisplayName
                        c.ContactId = dr.Id
                        With CType(c, GartaNia.Fundamentals.Model.AddressBook.Person)
                            .FirstName = dr.FirstName
                            .LastName = dr.LastName
                        End With
                        CType(pr, Model.Part.PersonPart)(True) = CType(c, GartaNia.Fundamentals.Model.AddressBook.Person)
                        CType(pr, Model.Part.PersonPart).DisplayName = dr.DisplayName
                    ElseIf dr.TableId = TableId.Users Then ' part is user
                        pr = New UserPart(Provider)
                        CType(pr, UserPart).FirstName = dr.FirstName
                        CType(pr, UserPart).LastName = dr.LastName
                        CType(pr, UserPart).DisplayName = dr.DisplayName
                    ElseIf dr.TableId = TableId.Group Then 'Group
                        pr = New GroupPart(Provider)
                    End If
                    If Not pr Is Nothing Then
                        pr.PartId = 0
                        pr.TableId = TableId.File
                        pr.RecordId = 0
                        pr.PartTableId = dr.TableId
                        pr.PartRecordId = dr.Id
                        ' Every part from this loader is bound to the Email system form field,
                        ' whichever table it points at.
                        pr.FormFieldId = WFForm.FormField.SystemFieldNameId.Email
                        partList.Add(pr)
                    End If
                    ' Cleared so that an unmapped TableId on the next row cannot add this part
                    ' again.
                    pr = Nothing
                Loop
            Finally
                If dr IsNot Nothing Then
                    dr.Close()
                End If
            End Try

            Return partList
        End Function
        ''' <summary>
        ''' Returns an open reader over Part_LoadByEmailList whose connection closes with it. The
        ''' parameter size is inferred from the string length.
        ''' </summary>
        Private Function LoadByEmailListDR_DR(ByVal emailList As String) As SqlClient.SqlDataReader
            Dim conn As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As New SqlClient.SqlCommand("Part_LoadByEmailList", conn)

            cmd.Parameters.Add("@emailList", SqlDbType.NVarChar).Value = emailList

            cmd.CommandType = CommandType.StoredProcedure
            conn.Open()
            Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
        End Function
        ''' <summary>
        ''' Reader wrapper for Part_LoadByEmailList, which must return the Id, TableId, DisplayName,
        ''' FirstName and LastName columns.
        ''' </summary>
        Private Class LoadByEmailListDR
            Inherits Provider.StoredProcedureWrapperBase

            Public Sub New(ByVal dataReader As SqlClient.SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            ''' <summary>
            ''' Column ordinals only. Id and TableId describe the matched record, not a stored part.
            ''' </summary>
            Private _TableId, _Id, _DisplayName, _FirstName, _LastName As Integer
            Protected Overrides Sub GetOrdinal()
                _Id = GartaNiaDB.SQLDataReader.GetOrdinal("Id")
                _TableId = GartaNiaDB.SQLDataReader.GetOrdinal("TableId")
                _DisplayName = GartaNiaDB.SQLDataReader.GetOrdinal("DisplayName")
                _FirstName = GartaNiaDB.SQLDataReader.GetOrdinal("FirstName")
                _LastName = GartaNiaDB.SQLDataReader.GetOrdinal("LastName")
            End Sub

            Public ReadOnly Property Id As Integer
                Get
                    Return GartaNiaDB.GetInteger(_Id)
                End Get
            End Property

            Public ReadOnly Property TableId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_TableId)
                End Get
            End Property

            Public ReadOnly Property DisplayName As String
                Get
                    Return GartaNiaDB.GetString(_DisplayName)
                End Get
            End Property

            Public ReadOnly Property FirstName As String
                Get
                    Return GartaNiaDB.GetString(_FirstName)
                End Get
            End Property

            Public ReadOnly Property LastName As String
                Get
                    Return GartaNiaDB.GetString(_LastName)
                End Get
            End Property
        End Class
#End Region

    End Class

End Namespace

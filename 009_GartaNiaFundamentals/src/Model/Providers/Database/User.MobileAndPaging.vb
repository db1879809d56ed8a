' Loads user data and user-related files from SQL Server stored procedures and maps each result
' row onto model objects. Most queries share one pattern: a private _DR helper opens a new
' connection, runs a named stored procedure and returns a SqlDataReader created with
' CommandBehavior.CloseConnection. A public method wraps that reader in a typed row class, reads
' every row, and hands each row to the FillProperties overload matching the row class, which
' copies the columns onto a fresh model object. Closing the row wrapper in a Finally block is what
' closes the connection. The two paging loaders build their command inline so they can still read
' the @TotalCount output parameter after the reader is closed, because SqlClient only fills output
' parameters once the reader has been closed.
Imports Microsoft.Data
Imports STD = GartaNia.Fundamentals.Model.Users

Namespace Model.Providers.Database
    Partial Public Class User
        Inherits Providers.Users.User

#Region " UserLoadWithAccessMobile "

        ''' <summary>
        ''' Copies one joined row onto a user; the row carries at most one address, one email
        ''' address and one phone, and each one found becomes the only entry in its list and is
        ''' marked Primary. The overload is picked by the row type, so each query's row class has
        ''' its own mapping.
        ''' </summary>
        Private Sub FillProperties(ByVal ObjectData As STD.User, dr As UserLoadWithAccessMobile)
            ObjectData.UserId = dr.UserId
            ObjectData.Account = dr.Account
            ObjectData.Domain = dr.Domain
            ObjectData.HomeDirectory = dr.HomeDirectory
            ObjectData.FirstName = dr.FirstName
            ObjectData.LastName = dr.LastName
            ObjectData.UserName = dr.UserName
            ObjectData.Initials = dr.Initials
            ObjectData.Description = dr.Description
            ObjectData.WebPage = dr.WebPage
            ObjectData.Title = dr.Title
            ObjectData.Department = dr.Department
            ObjectData.Company = dr.Company
            ObjectData.ManagerId = dr.Manager
            ObjectData.Language = dr.Language
            ObjectData.IsDefinedBySetting = dr.IsDefinedBySetting
            ObjectData.SynchronizeSource = dr.SynchronizeSource
            ObjectData.SynchronizeFlag = dr.SynchronizeFlag
            ObjectData.Sid = dr.Sid
            ObjectData.DistinguishedName = dr.DistinguishedName
            ObjectData.Disabled = dr.Disabled
            ObjectData.Office = dr.Office
            ObjectData.CustomData = dr.CustomData
            ObjectData.Hidden = dr.Hidden
            ObjectData.HomeDirFixed = dr.HomeDirFixed
            ObjectData.UserType = dr.UserType
            ObjectData.HasPassword = dr.HasPassword
            ObjectData.NemIdPid = dr.NemIdPid
            ObjectData.DefaultPageId = dr.DefaultPageId
            ObjectData.AccessClient = dr.AccessClient
            ObjectData.AccessPortal = dr.AccessPortal
            ObjectData.AccessMobile = dr.AccessMobile
            ObjectData.AccessRelation = dr.AccessRelation
            ObjectData.PrimaryDepartmentId = dr.PrimaryDepartment
            ObjectData.Blocked = dr.Blocked
            ObjectData.TimeLimitedLogin = dr.TimeLimitedLogin
            ObjectData.LoginFromDate = dr.LoginFromDate
            ObjectData.LoginToDate = dr.LoginToDate

            ' The list is assigned before the check so a user without an address gets an empty
            ' list rather than Nothing.
            Dim listOfAddress = New GartaNiaObjectList(Of STD.Address)
            ObjectData.Addresses = listOfAddress

            ' A non-positive AddressId means the row holds no address. For example, AddressId 17
            ' yields a one-element list with City, Country and the other columns copied and
            ' Primary True; AddressId 0 leaves the list empty.
            If dr.AddressId > 0 Then
                Dim Address As STD.Address = STD.Address.Create(DatabaseProvider)
                Address.AddressId = dr.AddressId
                Address.City = dr.City
                Address.Country = dr.Country
                Address.Region = dr.Region
                Address.Street = dr.Street
                Address.ZipCode = dr.ZipCode
                ' The row can hold only one address, so the one that is attached is always marked
                ' primary.
                Address.Primary = True

                'Add the found address to the list of addresses
                listOfAddress.Add(Address)
            End If

            ' Same rule as the address list: empty list when EmailAddressId is not positive,
            ' otherwise one primary entry whose Address comes from the Email column.
            Dim ListOfEmailAddress = New GartaNiaObjectList(Of STD.EmailAddress)
            ObjectData.EmailAddresses = ListOfEmailAddress

            If dr.EmailAddressId > 0 Then
                Dim EmailAddress As STD.EmailAddress = STD.EmailAddress.Create(DatabaseProvider)
                EmailAddress.EmailAddressId = dr.EmailAddressId
                EmailAddress.Address = dr.Email
                EmailAddress.Primary = True

                'Add the found EmailAddress to the list of EmailAddresses
                ListOfEmailAddress.Add(EmailAddress)
            End If

            ' Phones follow the same pattern: an empty list when PhoneId is not positive,
            ' otherwise a single primary phone.
            Dim listOfPhones = New GartaNiaObjectList(Of STD.Phone)
            ObjectData.Phones = listOfPhones

            If dr.PhoneId > 0 Then
                Dim Phone As STD.Phone = STD.Phone.Create(DatabaseProvider)
                Phone.PhoneId = dr.PhoneId
                Phone.PhoneNumber = dr.PhoneNumber
                Phone.Primary = True

                'Add the found phone to the list of phones
                listOfPhones.Add(Phone)
            End If
        End Sub

        ''' <summary>
        ''' Returns an open reader that the caller owns and must close; CloseConnection ties the
        ''' connection's lifetime to the reader, so closing the reader also closes the connection.
        ''' No parameters are sent to the procedure.
        ''' </summary>
        Private Function UserLoadWithAccessMobile_DR() As SqlClient.SqlDataReader
            Dim connection As SqlClient.SqlConnection = New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim queryCommand As SqlClient.SqlCommand = New SqlClient.SqlCommand("User_LoadWithAccessMobile", connection)
            queryCommand.CommandType = CommandType.StoredProcedure


            ' The connection must be open before ExecuteReader. If Open throws, no reader exists
            ' and the new connection is never opened.
            connection.Open()
            Return queryCommand.ExecuteReader(CommandBehavior.CloseConnection)

        End Function

#End Region

#Region "UserGetMobileAlertsSubscribers"

        ''' <summary>
        ''' Collects the UserId of each row in the order the procedure returns them; duplicates are
        ''' not filtered here, unlike LoadPlayerIds. No rows gives an empty list, not Nothing.
        ''' </summary>
        Public Overrides Function LoadSubscribedToMobileAlerts() As GartaNiaObjectList(Of Integer)
            ' Starts as Nothing so the Finally block can tell whether a reader was ever created;
            ' if the _DR call throws, there is nothing to close.
            Dim itDr As UserLoadSubscribedToMobileAlerts = Nothing
            Dim mobileAlertsSubscribers = New GartaNiaObjectList(Of Integer)
            Try

                itDr = New UserLoadSubscribedToMobileAlerts(UserLoadSubscribedToMobileAlerts_DR())
                While (itDr.Read())
                    mobileAlertsSubscribers.Add(itDr.UserId)
                End While
            Finally
                If Not itDr Is Nothing Then
                    ' Closing the wrapper closes the underlying reader and, through
                    ' CloseConnection, the connection as well.
                    itDr.Close()
                End If
            End Try

            Return mobileAlertsSubscribers
        End Function

        ''' <summary>
        ''' Same shape as the other _DR helpers: no parameters, an open connection, and a reader
        ''' that closes its connection when it is closed.
        ''' </summary>
        Private Function UserLoadSubscribedToMobileAlerts_DR() As SqlClient.SqlDataReader
            Dim connection As SqlClient.SqlConnection = New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim queryCommand As SqlClient.SqlCommand = New SqlClient.SqlCommand("User_LoadSubscribedToMobileAlerts", connection)
            queryCommand.CommandType = CommandType.StoredProcedure

            connection.Open()
            Return queryCommand.ExecuteReader(CommandBehavior.CloseConnection)

        End Function

#End Region

#Region "PlayerIds"

        ''' <summary>
        ''' Builds a map from UserMobileId to PlayerId where the first row for a key wins. For
        ''' example, rows (5,"a"), (5,"b"), (7,"c") give {5:"a", 7:"c"}.
        ''' </summary>
        Public Overrides Function LoadPlayerIds() As GartaNiaDictionary(Of Integer, String)
            Dim itDr As UserLoadPlayerIds = Nothing
            Dim playerList = New GartaNiaDictionary(Of Integer, String)
            Try
                itDr = New UserLoadPlayerIds(UserLoadPlayerIds_DR())
                While (itDr.Read())

                    ' Later rows with an already-seen UserMobileId are skipped, so the order the
                    ' procedure returns rows decides which PlayerId is kept.
                    If Not playerList.ContainsKey(itDr.UserMobileId) Then
                        playerList.Add(itDr.UserMobileId, itDr.PlayerId)
                    End If

                End While
            Finally
                If Not itDr Is Nothing Then
                    itDr.Close()
                End If
            End Try
            Return playerList
        End Function

        ''' <summary>
        ''' Opens its own connection and returns a reader that closes it on Close; LoadPlayerIds
        ''' owns that reader.
        ''' </summary>
        Private Function UserLoadPlayerIds_DR() As SqlClient.SqlDataReader
            Dim connection As SqlClient.SqlConnection = New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim queryCommand As SqlClient.SqlCommand = New SqlClient.SqlCommand("User_LoadPlayerIds", connection)
            queryCommand.CommandType = CommandType.StoredProcedure

            connection.Open()
            Return queryCommand.ExecuteReader(CommandBehavior.CloseConnection)
        End Function

#End Region

#Region "GetDistributionArchiveLocations"

        Public Overrides Function GetDistributionArchiveLocations(userIdListString As String) As GartaNiaDictionary(Of Integer, GartaNiaObjectList(Of GartaNia.Fundamentals.Model.File))
            Return Nothing
        End Function

        ''' <summary>
        ''' Returns the file rows the procedure gives for one user; each row becomes a File mapped
        ''' by the File overload of FillProperties. No rows gives an empty list.
        ''' </summary>
        Public Function GetDistributionArchiveLocation(userId As Integer) As GartaNiaObjectList(Of Model.File)
            'Get the distribution archive location from the database, and then instantiate the new file object from this location
            Dim itDr As User_GetDistributionArchiveLocation = Nothing
            Dim fileList As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.File) = New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.File)
            Try
                ' The reader is wrapped inside Try so that a failure while reading still reaches
                ' the Finally that closes it.
                itDr = New User_GetDistributionArchiveLocation(User_GetDistributionArchiveLocation_DR(userId))
                While itDr.Read()
                    Dim objectData As Model.File = New Model.File(DatabaseProvider)
                    If Not objectData Is Nothing Then
                        Me.FillProperties(objectData, itDr)
                        fileList.Add(objectData)
                    End If
                End While
            Finally
                If Not itDr Is Nothing Then
                    itDr.Close()
                End If
            End Try

            Return fileList
        End Function

        ''' <summary>
        ''' Maps one archive-location row onto a File. Most columns are copied directly; the user
        ''' references and the offline state are derived values.
        ''' </summary>
        Private Sub FillProperties(ByVal ObjectData As Model.File, ByVal dr As User_GetDistributionArchiveLocation)
            With ObjectData
                ' Several columns are renamed on the way: FileID becomes Id, RefFileId becomes
                ' ParentFileId and Type becomes TypeId.
                .Id = dr.FileID
                .OUId = dr.OUId
                .ParentFileId = dr.RefFileId
                .Title = dr.Title
                .Sort = dr.Sort
                .Guid = dr.GUID
                .TypeId = dr.Type
                .NodeType = dr.NodeType
                .Created = dr.Created
                .CreatedById = dr.CreatedBy
                .CreatedBy_Name = dr.CreatedBy_Name
                ' The creator, last editor and status changer are each resolved through
                ' STD.UserInformation.LoadById from the stored id and name. Both the DisplayName
                ' string and the UserInformation object are set on the File.
                .CreatedBy_DisplayName = STD.UserInformation.LoadById(Provider, dr.CreatedBy, dr.CreatedBy_Name).DisplayName
                .CreatedBy = STD.UserInformation.LoadById(Provider, dr.CreatedBy, dr.CreatedBy_Name)
                .RefNodeId = dr.RefNodeId
                .LastEdited = dr.LastEdited
                .LastEditedById = dr.LastEditedBy
                .LastEditedBy_Name = dr.LastEditedBy_Name
                .LastEditedBy_DisplayName = STD.UserInformation.LoadById(Provider, dr.LastEditedBy, dr.LastEditedBy_Name).DisplayName
                .LastEditedBy = STD.UserInformation.LoadById(Provider, dr.LastEditedBy, dr.LastEditedBy_Name)
                .CustomData = dr.CustomData
                ' Summary and Description both take the row's Description column; see the
                ' Description assignment further down.
                .Summary = dr.Description
                .Number = dr.Number
                .DocumentCount = dr.DocumentCount
                ' IsOffline is stored as a number and any non-zero value counts as offline, so 2
                ' gives True and 0 gives False.
                .IsOffline = dr.IsOffline <> 0
                ' FullOffline is only used when the file is offline. For example, IsOffline 0 with
                ' FullOffline 1 still yields NotSet, while IsOffline 1 casts FullOffline to the
                ' OfflineState enum.
                If .IsOffline Then
                    .OfflineState = CType(dr.FullOffline, Enums.OfflineState)
                Else
                    .OfflineState = Enums.OfflineState.NotSet
                End If
                .Status = dr.Status
                .StatusChanged = dr.StatusChanged
                .StatusChangedById = dr.StatusChangedBy
                .StatusChangedBy_Name = dr.StatusChangedBy_Name
                .StatusChangedBy_DisplayName = STD.UserInformation.LoadById(Provider, dr.StatusChangedBy, dr.StatusChangedBy_Name).DisplayName
                .StatusChangedBy = STD.UserInformation.LoadById(Provider, dr.StatusChangedBy, dr.StatusChangedBy_Name)
                .SynchronizeIdentifier = dr.SynchronizeIdentifier
                .SynchronizeSource = dr.SynchronizeSource
                .Description = dr.Description
                .ColumnView = dr.ColumnView
                .HasShortcut = dr.HasShortcut
                .ArchivingAction = dr.ArchivingAction
                .HasWebPage = dr.HasWebPage
                .AutomaticDiscardingCodeId = dr.AutomaticDiscardingCodeId
                .AutomaticDiscardingState = dr.AutomaticDiscardingState
                .TreeNodeFontString = dr.TreeNodeFont
                .PermissionRootRecordId = dr.PermissionRootRecordId
                .PermissionRootTableId = dr.PermissionRootTableId
                .PermissionsDisconnected = dr.PermissionsDisconnected
                .JournalDate = dr.JournalDate
                .FinishDate = dr.FinishDate
                .IdentityType = dr.IdentityType
                .IdentityValue = dr.IdentityValue
                .IdentityContactId = dr.IdentityContactId
                .Localization = dr.Localization
                .PublicAccess = dr.PublicAccess
                .PACReferenceId = dr.PACReferenceId
                .HasAgendaFolder = dr.HasAgendaFolder
                .CurrencyId = dr.CurrencyId
                .Locked = dr.Locked
            End With
        End Sub

        ''' <summary>
        ''' Passes the requested user and the provider's current user, so the procedure can answer
        ''' in the current user's context.
        ''' </summary>
        Private Function User_GetDistributionArchiveLocation_DR(userId As Integer) As SqlClient.SqlDataReader
            Dim connection As SqlClient.SqlConnection = New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim queryCommand As SqlClient.SqlCommand = New SqlClient.SqlCommand("User_GetDistributionArchiveLocation", connection)
            ' Parameters are added before the command type is set; both must be in place before
            ' ExecuteReader, and their order between themselves does not matter.
            queryCommand.Parameters.Add("@UserId", SqlDbType.Int).Value = userId
            queryCommand.Parameters.Add("@CurrentUserId", SqlDbType.Int).Value = DatabaseProvider.UserId
            queryCommand.CommandType = CommandType.StoredProcedure

            connection.Open()
            Return queryCommand.ExecuteReader(CommandBehavior.CloseConnection)
        End Function

#End Region

#Region "GetUsersInGroup"

        ''' <summary>
        ''' Loads one page of users in a group, filtered by user type and status, whose enum values
        ''' are sent as integers. The total number of matching users is returned through the ByRef
        ''' totalUsers, which lets callers work out the page count.
        ''' </summary>
        Public Overrides Function LoadFromGroupByPageNumber(ByVal groupId As Integer, ByVal pageNumber As Integer, ByVal userTypeFilter As Enums.UserTypeFilter, ByVal userStatusFilter As Enums.UserStatusFilter, ByRef totalUsers As Integer) As GartaNiaObjectList(Of STD.User)
            Dim usersList As GartaNiaObjectList(Of STD.User) = New GartaNiaObjectList(Of STD.User)
            Dim itDr As LoadFromGroupByPageNumberClass = Nothing
            ' The command is built inline instead of in a _DR helper because it must still be
            ' reachable after the reader is closed, when the @TotalCount output is read.
            Dim sqlConnection As SqlClient.SqlConnection = New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim sqlCommand As SqlClient.SqlCommand = New SqlClient.SqlCommand("User_LoadUsersInGroupByPage", sqlConnection)
            sqlCommand.Parameters.Add("@GroupId", SqlDbType.Int).Value = groupId
            sqlCommand.Parameters.Add("@PageNumber", SqlDbType.Int).Value = pageNumber
            sqlCommand.Parameters.Add("@UserTypeFilter", SqlDbType.Int).Value = userTypeFilter
            sqlCommand.Parameters.Add("@UserStatusFilter", SqlDbType.Int).Value = userStatusFilter
            ' The output parameter is given no value; the procedure fills it in.
            sqlCommand.Parameters.Add("@TotalCount", SqlDbType.Int).Direction = ParameterDirection.Output
            sqlCommand.Parameters.Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.UserId
            sqlCommand.CommandType = CommandType.StoredProcedure
            ' The connection is opened before Try, so if Open throws, the Finally block does not
            ' run and there is nothing to close.
            sqlConnection.Open()

            Try
                ' If ExecuteReader throws, itDr stays Nothing and the Else branch below closes the
                ' connection directly.
                itDr = New LoadFromGroupByPageNumberClass(sqlCommand.ExecuteReader(CommandBehavior.CloseConnection))
                While itDr.Read()
                    Dim objectData As STD.User = New STD.User(DatabaseProvider)
                    Me.FillProperties(objectData, itDr)
                    usersList.Add(objectData)
                End While
            Finally
                If Not itDr Is Nothing Then
                    itDr.Close()
                Else
                    sqlConnection.Close()
                End If
            End Try
            ' Read only after the Finally block has closed the reader, because SqlClient fills
            ' output parameters only after the result set is closed.
            totalUsers = CInt(sqlCommand.Parameters("@TotalCount").Value)
            Return usersList
        End Function

        ''' <summary>
        ''' Mapping for group-page rows. It follows the mobile-access overload but sets fewer
        ''' fields: no Sid, DistinguishedName, CustomData, SynchronizeFlag or Company-only extras
        ''' beyond those listed, and the same single primary address, email and phone rule.
        ''' </summary>
        Private Sub FillProperties(ByVal ObjectData As STD.User, ByVal dr As LoadFromGroupByPageNumberClass)
            ObjectData.UserName = dr.UserName
            ObjectData.UserId = dr.UserId
            ObjectData.Account = dr.Account
            ObjectData.Initials = dr.Initials
            ObjectData.FirstName = dr.FirstName
            ObjectData.LastName = dr.LastName
            ObjectData.Description = dr.Description
            ObjectData.Title = dr.Title
            ObjectData.Department = dr.Department
            ObjectData.Company = dr.Company
            ObjectData.ManagerId = dr.Manager

            ObjectData.Domain = dr.Domain
            ObjectData.HomeDirectory = dr.HomeDirectory
            ObjectData.Domain = dr.Domain
            ObjectData.Language = dr.Language
            ObjectData.IsDefinedBySetting = dr.IsDefinedBySetting
            ObjectData.Office = dr.Office
            ObjectData.WebPage = dr.WebPage
            ObjectData.Disabled = dr.Disabled
            ObjectData.Hidden = dr.Hidden
            ObjectData.HomeDirFixed = dr.HomeDirFixed
            ObjectData.UserType = dr.UserType
            ObjectData.HasPassword = dr.HasPassword
            ObjectData.NemIdPid = dr.NemIdPid
            ObjectData.SynchronizeSource = dr.SynchronizeSource
            ObjectData.DefaultPageId = dr.DefaultPageId
            ObjectData.AccessClient = dr.AccessClient
            ObjectData.AccessPortal = dr.AccessPortal
            ObjectData.AccessMobile = dr.AccessMobile
            ObjectData.AccessRelation = dr.AccessRelation
            ObjectData.PrimaryDepartmentId = dr.PrimaryDepartment
            ObjectData.Blocked = dr.Blocked
            ObjectData.TimeLimitedLogin = dr.TimeLimitedLogin
            ObjectData.LoginFromDate = dr.LoginFromDate
            ObjectData.LoginToDate = dr.LoginToDate

            ' As in the other user mappings, each list is assigned even when empty, and a positive
            ' id adds one primary entry.
            Dim listOfAddress = New GartaNiaObjectList(Of STD.Address)
            ObjectData.Addresses = listOfAddress

            If dr.AddressId > 0 Then
                Dim Address As STD.Address = STD.Address.Create(DatabaseProvider)
                Address.AddressId = dr.AddressId
                Address.City = dr.City
                Address.Country = dr.Country
                Address.Region = dr.Region
                Address.Street = dr.Street
                Address.ZipCode = dr.ZipCode
                Address.Primary = True

                'Add the found address to the list of addresses
                listOfAddress.Add(Address)
            End If

            Dim ListOfEmailAddress = New GartaNiaObjectList(Of STD.EmailAddress)
            ObjectData.EmailAddresses = ListOfEmailAddress

            If dr.EmailAddressId > 0 Then
                Dim EmailAddress As STD.EmailAddress = STD.EmailAddress.Create(DatabaseProvider)
                EmailAddress.EmailAddressId = dr.EmailAddressId
                EmailAddress.Address = dr.Email
                EmailAddress.Primary = True

                'Add the found EmailAddress to the list of EmailAddresses
                ListOfEmailAddress.Add(EmailAddress)
            End If

            Dim listOfPhones = New GartaNiaObjectList(Of STD.Phone)
            ObjectData.Phones = listOfPhones

            If dr.PhoneId > 0 Then
                Dim Phone As STD.Phone = STD.Phone.Create(DatabaseProvider)
                Phone.PhoneId = dr.PhoneId
                Phone.PhoneNumber = dr.PhoneNumber
                Phone.Primary = True

                'Add the found phone to the list of phones
                listOfPhones.Add(Phone)
            End If

        End Sub

#End Region

#Region "LoadByParentAndPageNumber"

        ''' <summary>
        ''' Loads one page of users under a parent and returns the total through the ByRef
        ''' totalUsers. Unlike the group loader, parameter setup and Open sit inside Try, so a
        ''' failing Open still reaches the Finally block.
        ''' </summary>
        Public Overrides Function LoadByParentAndPageNumber(ByVal parentTypeId As Integer, ByVal pageNumber As Integer, ByRef totalUsers As Integer) As GartaNiaObjectList(Of STD.User)
            Dim usersList As GartaNiaObjectList(Of STD.User) = New GartaNiaObjectList(Of STD.User)
            Dim connection As SqlClient.SqlConnection = New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim queryCommand As SqlClient.SqlCommand = New SqlClient.SqlCommand("User_LoadByParentAndPageNumber", connection)
            Dim itDr As LoadByParentAndPageNumberClass = Nothing
            Try
                ' The parentTypeId argument is sent as @ParentId.
                queryCommand.Parameters.Add("@ParentId", SqlDbType.Int).Value = parentTypeId
                queryCommand.Parameters.Add("@PageNumber", SqlDbType.Int).Value = pageNumber
                queryCommand.Parameters.Add("@TotalCount", SqlDbType.Int).Direction = ParameterDirection.Output
                queryCommand.CommandType = CommandType.StoredProcedure
                connection.Open()

                ' From here on, closing itDr also closes the connection because of
                ' CloseConnection.
                itDr = New LoadByParentAndPageNumberClass(queryCommand.ExecuteReader(CommandBehavior.CloseConnection))
                While itDr.Read()
                    Dim objectData As STD.User = New STD.User(DatabaseProvider)
                    Me.FillProperties(objectData, itDr)
                    usersList.Add(objectData)
                End While
            Finally
                If Not itDr Is Nothing Then
                    itDr.Close()
                Else
                    ' Reached when Open or ExecuteReader failed before a reader existed; the
                    ' connection is closed directly.
                    connection.Close()
                End If
            End Try
            ' As in the group loader, the output value is read only after the reader has been
            ' closed in Finally.
            totalUsers = CInt(queryCommand.Parameters("@TotalCount").Value)
            Return usersList
        End Function


        ''' <summary>
        ''' Mapping for parent-page rows; the same fields and the same single primary address, email
        ''' and phone rule as the group-page overload.
        ''' </summary>
        Private Sub FillProperties(ByVal ObjectData As STD.User, ByVal dr As LoadByParentAndPageNumberClass)
            ObjectData.UserName = dr.UserName
            ObjectData.UserId = dr.UserId
            ObjectData.Account = dr.Account
            ObjectData.Initials = dr.Initials
            ObjectData.FirstName = dr.FirstName
            ObjectData.LastName = dr.LastName
            ObjectData.Description = dr.Description
            ObjectData.Title = dr.Title
            ObjectData.Department = dr.Department
            ObjectData.Company = dr.Company
            ObjectData.ManagerId = dr.Manager

            ObjectData.Domain = dr.Domain
            ObjectData.HomeDirectory = dr.HomeDirectory
            ObjectData.Domain = dr.Domain
            ObjectData.Language = dr.Language
            ObjectData.IsDefinedBySetting = dr.IsDefinedBySetting
            ObjectData.Office = dr.Office
            ObjectData.WebPage = dr.WebPage
            ObjectData.Disabled = dr.Disabled
            ObjectData.Hidden = dr.Hidden
            ObjectData.HomeDirFixed = dr.HomeDirFixed
            ObjectData.UserType = dr.UserType
            ObjectData.HasPassword = dr.HasPassword
            ObjectData.NemIdPid = dr.NemIdPid
            ObjectData.SynchronizeSource = dr.SynchronizeSource
            ObjectData.DefaultPageId = dr.DefaultPageId
            ObjectData.AccessClient = dr.AccessClient
            ObjectData.AccessPortal = dr.AccessPortal
            ObjectData.AccessMobile = dr.AccessMobile
            ObjectData.AccessRelation = dr.AccessRelation
            ObjectData.PrimaryDepartmentId = dr.PrimaryDepartment
            ObjectData.Blocked = dr.Blocked
            ObjectData.TimeLimitedLogin = dr.TimeLimitedLogin
            ObjectData.LoginFromDate = dr.LoginFromDate
            ObjectData.LoginToDate = dr.LoginToDate

            Dim listOfAddress = New GartaNiaObjectList(Of STD.Address)
            ObjectData.Addresses = listOfAddress

            If dr.AddressId > 0 Then
                Dim Address As STD.Address = STD.Address.Create(DatabaseProvider)
                Address.AddressId = dr.AddressId
                Address.City = dr.City
                Address.Country = dr.Country
                Address.Region = dr.Region
                Address.Street = dr.Street
                Address.ZipCode = dr.ZipCode
                Address.Primary = True

                'Add the found address to the list of addresses
                listOfAddress.Add(Address)
            End If

            Dim ListOfEmailAddress = New GartaNiaObjectList(Of STD.EmailAddress)
            ObjectData.EmailAddresses = ListOfEmailAddress

            If dr.EmailAddressId > 0 Then
                Dim EmailAddress As STD.EmailAddress = STD.EmailAddress.Create(DatabaseProvider)
                EmailAddress.EmailAddressId = dr.EmailAddressId
                EmailAddress.Address = dr.Email
                EmailAddress.Primary = True

                'Add the found EmailAddress to the list of EmailAddresses
                ListOfEmailAddress.Add(EmailAddress)
            End If

            Dim listOfPhones = New GartaNiaObjectList(Of STD.Phone)
            ObjectData.Phones = listOfPhones

            If dr.PhoneId > 0 Then
                Dim Phone As STD.Phone = STD.Phone.Create(DatabaseProvider)
                Phone.PhoneId = dr.PhoneId
                Phone.PhoneNumber = dr.PhoneNumber
                Phone.Primary = True

                'Add the found phone to the list of phones
                listOfPhones.Add(Phone)
            End If

        End Sub

#End Region

#Region " User_LoadSoonToExpire "

        ''' <summary>
        ''' Loads users whose passwords are close to expiry. The day list is passed to the procedure
        ''' as one string and maximumPasswordAge as an integer; the list is not parsed here. No rows
        ''' gives an empty list.
        ''' </summary>
        Public Overrides Function LoadSoonToExpire(numbersOfDayBeforeExpireList As String, maximumPasswordAge As Integer) As GartaNiaObjectList(Of STD.User)

            Dim usersList As GartaNiaObjectList(Of STD.User) = New GartaNiaObjectList(Of STD.User)

            ' Starts as Nothing so that Finally only closes a reader that was actually created.
            Dim itDr As UserLoadSoonToExpire = Nothing
            Try
                itDr = New UserLoadSoonToExpire(LoadSoonToExpire_DR(numbersOfDayBeforeExpireList, maximumPasswordAge))
                While itDr.Read

                    Dim objectData As STD.User = New STD.User(DatabaseProvider)
                    Me.FillProperties(objectData, itDr)


                    usersList.Add(objectData)
                End While
            Finally
                If Not itDr Is Nothing Then
                    itDr.Close()
                End If
            End Try

            Return usersList

        End Function
        ''' <summary>
        ''' Fills only identity, password-expiry and access fields; Addresses, EmailAddresses and
        ''' Phones are not set here. FillUsersEmails can add the emails afterwards. objectData is
        ''' ByRef but is never reassigned, so only its properties change.
        ''' </summary>
        Private Sub FillProperties(ByRef objectData As STD.User, ByVal dr As UserLoadSoonToExpire)

            With objectData
                .UserId = dr.UserId
                .Account = dr.Account
                .FirstName = dr.FirstName
                .LastName = dr.LastName
                .UserName = dr.UserName
                ' The password-expiry fields come straight from the procedure's columns; no dates
                ' or day counts are computed in this method.
                .PasswordLastChanged = dr.PasswordLastChanged
                .PasswordExpireDateBytblUser = dr.PasswordExpireDateBytblUser
                .PasswordExpireIntBytblUser = dr.PasswordExpireIntBytblUser
                .CountOfDaysBeforeExpire = dr.CountOfDaysBeforeExpire
                .PasswordExpireDateAndDelayToExpireBytblAlert = dr.PasswordExpireDateAndDelayToExpireBytblAlert
                .Title = dr.Title
                .Language = dr.Language
                .Disabled = dr.Disabled
                .UserType = dr.UserType
                .HasPassword = dr.HasPassword
                .AccessClient = dr.AccessClient
                .AccessPortal = dr.AccessPortal
                .AccessMobile = dr.AccessMobile
                .AccessRelation = dr.AccessRelation
                .Blocked = dr.Blocked
                .IsDefinedBySetting = dr.IsDefinedBySetting
            End With

        End Sub

        ''' <summary>
        ''' Sends the day list as NVarChar and the maximum age as Int; the connection closes when
        ''' the returned reader is closed.
        ''' </summary>
        Private Function LoadSoonToExpire_DR(numbersOfDayBeforeExpireList As String, maximumPasswordAge As Integer) As SqlClient.SqlDataReader
            Dim connection As SqlClient.SqlConnection = New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim queryCommand As SqlClient.SqlCommand = New SqlClient.SqlCommand("User_LoadSoonToExpire", connection)
            queryCommand.Parameters.Add("@MaximumPasswordAge", SqlDbType.Int).Value = maximumPasswordAge
            queryCommand.Parameters.Add("@NumbersOfDayBeforeExpireList", SqlDbType.NVarChar).Value = numbersOfDayBeforeExpireList
            queryCommand.CommandType = CommandType.StoredProcedure

            connection.Open()
            Return queryCommand.ExecuteReader(CommandBehavior.CloseConnection)
        End Function

#End Region

#Region "EmailSubscription"

        ''' <summary>
        ''' Gives each user at most one email address using one bulk query instead of one query per
        ''' user. ByRef is not needed for the result, because the list is never reassigned and only
        ''' the user objects in it change.
        ''' </summary>
        Public Sub FillUsersEmails(ByRef usersList As GartaNiaObjectList(Of STD.User))

            ' Joins the user ids with semicolons; for example, users 3, 8 and 12 give "3;8;12",
            ' which LoadByIdList receives together with the User table id.
            Dim userIdStr = String.Join(";", usersList.Select(Function(u) u.UserId.ToString).ToArray).ToString()

            Dim emailsAddresses = Provider.EmailAddress.LoadByIdList(userIdStr, Enums.TableId.User)

            For Each u In usersList
                ' If several addresses share a user's RecordId, only the first one in the order
                ' LoadByIdList returns is kept.
                Dim m = emailsAddresses.FirstOrDefault(Function(e) e.RecordId = u.UserId)

                ' Every user gets a new list, so any addresses the user already had are replaced
                ' even when no match is found, which leaves an empty list.
                u.EmailAddresses = New GartaNiaObjectList(Of STD.EmailAddress)

                If (m IsNot Nothing) Then u.EmailAddresses.Add(m)
            Next

        End Sub

#End Region

    End Class
End Namespace

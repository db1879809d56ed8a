' Loads users from SQL Server stored procedures by group, by search text and by recent use, and
' writes the recent-use record, the signing type and the user language. Each read path pairs a
' private *_DR function with a public method. The function opens a connection and returns a
' SqlDataReader created with CommandBehavior.CloseConnection. The public method wraps that reader
' in a typed row class, maps every row onto a new Model.Users.User through the matching
' FillProperties overload, and closes the reader in a Finally block, which also closes the
' connection. The search methods first collect the user ids of a group and then keep or drop
' search rows by membership. Afterwards, some methods enrich the whole result list with addresses,
' pictures and mobile numbers.
Imports GartaNia.Fundamentals.Functions
Imports GartaNia.Fundamentals.Model.Providers.Users
Imports System.Text.RegularExpressions
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.Localization
Imports System.IO
Imports GartaNia.Fundamentals.Extensions
Imports GartaNia.Fundamentals.Model.ActiveDirectory
Imports Microsoft.Data.SqlClient
Imports GartaNia.Fundamentals.Model.Users

Namespace Model.Providers.Database
Partial Public Class User
    Inherits Providers.Users.User

#Region "SELECT BY Group ID "

    ''' <summary>
    ''' Maps one SelectByGroupId row onto a user: scalar columns are copied directly, then one list
    ''' each is built for addresses, email addresses and phones. Each list gets at most one item,
    ''' because a row carries a single joined address, email and phone.
    ''' </summary>
    Private Sub FillProperties(ObjectData As GartaNia.Fundamentals.Model.Users.User, dr As User.SelectByGroupId)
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
        ' CType from the integer column to the enum does no range check in VB, so an integer with
        ' no matching member still becomes an enum value without error.
        ObjectData.UserType = CType(dr.UserType, Enums.UserType)
        ObjectData.HasPassword = dr.HasPassword
        ObjectData.NemIdPid = dr.NemIdPid
        ObjectData.SynchronizeSource = CType(dr.SynchronizeSource, Enums.SynchronizeSource)
        ObjectData.DefaultPageId = dr.DefaultPageId
        ObjectData.CustomData = dr.CustomData
        ObjectData.AccessClient = dr.AccessClient
        ObjectData.AccessPortal = dr.AccessPortal
        ObjectData.AccessMobile = dr.AccessMobile
        ObjectData.AccessRelation = CType(dr.AccessRelation, Enums.UserAccessRelation)
        ObjectData.PrimaryDepartmentId = dr.PrimaryDepartment
        ObjectData.Blocked = dr.Blocked
        ObjectData.TimeLimitedLogin = dr.TimeLimitedLogin
        ObjectData.LoginFromDate = dr.LoginFromDate
        ObjectData.LoginToDate = dr.LoginToDate
        ObjectData.Sid = dr.Sid

        ' Each list is attached to the user before anything is added to it, so a user whose row
        ' has no address ends up with an empty Addresses list, not Nothing; AddressId 0 gives a
        ' list with Count 0.
        Dim addressList As New GartaNiaObjectList(Of Model.Users.Address)()
        ObjectData.Addresses = addressList
        Dim emailAddressList As GartaNiaObjectList(Of Model.Users.EmailAddress)
        Dim phoneList As GartaNiaObjectList(Of Model.Users.Phone)
        ' An id of 0 or below means the row had no joined address. The single item built from the
        ' row is marked Primary, since it is the only one the row supplies.
        If dr.AddressId > 0 Then
            Dim ItemObjectData As Model.Users.Address
            ItemObjectData = Model.Users.Address.Create(DatabaseProvider)
            ItemObjectData.AddressId = dr.AddressId
            ItemObjectData.City = dr.City
            ItemObjectData.Country = dr.Country
            ItemObjectData.Region = dr.Region
            ItemObjectData.Street = dr.Street
            ItemObjectData.ZipCode = dr.ZipCode
            ItemObjectData.Primary = True
            addressList.Add(ItemObjectData)
        End If

        emailAddressList = New GartaNiaObjectList(Of Model.Users.EmailAddress)()
        ObjectData.EmailAddresses = emailAddressList
        If dr.EmailAddressId > 0 Then
            Dim ItemObjectData As Model.Users.EmailAddress
            ItemObjectData = Model.Users.EmailAddress.Create(DatabaseProvider)
            ItemObjectData.EmailAddressId = dr.EmailAddressId
            ItemObjectData.Address = dr.Email
            ItemObjectData.Primary = True
            emailAddressList.Add(ItemObjectData)
        End If

        phoneList = New GartaNiaObjectList(Of Model.Users.Phone)()
        ObjectData.Phones = phoneList
        If dr.PhoneId > 0 Then
            Dim ItemObjectData As Model.Users.Phone
            ItemObjectData = Model.Users.Phone.Create(DatabaseProvider)
            ItemObjectData.PhoneId = dr.PhoneId
            ItemObjectData.PhoneNumber = dr.PhoneNumber
            ItemObjectData.Primary = True
            phoneList.Add(ItemObjectData)
        End If
    End Sub

    Private Function SelectByGroupId_DR(ByVal groupId As Integer) As SqlDataReader
        Dim cn As New SqlConnection(Me.DatabaseProvider.ConnectionString)
        Dim cm As New SqlCommand("User_SelectByGroupId", cn)

        cm.Parameters.Add("@GroupId", SqlDbType.Int).Value = groupId
        cm.CommandType = CommandType.StoredProcedure

        cn.Open()
        Return cm.ExecuteReader(CommandBehavior.CloseConnection)
    End Function

    ''' <summary>
    ''' Sends the whole group id list as one NVarChar value; how that string is split is up to
    ''' User_LoadByGroupIdList. CInt passes the integer value of the UserTypeFilter member. The
    ''' caller owns the returned open reader and must close it to release the connection.
    ''' </summary>
    Private Function SelectByGroupIdList_DR(ByVal groupIdList As String, userTypeFilter As UserTypeFilter) As SqlDataReader
        Dim cn As New SqlConnection(Me.DatabaseProvider.ConnectionString)
        Dim cm As New SqlCommand("User_LoadByGroupIdList", cn)

        cm.Parameters.Add("@GroupIdList", SqlDbType.NVarChar).Value = groupIdList
        cm.Parameters.Add("@UserTypeFilter", SqlDbType.Int).Value = CInt(userTypeFilter)
        cm.CommandType = CommandType.StoredProcedure

        cn.Open()
        Return cm.ExecuteReader(CommandBehavior.CloseConnection)
    End Function
#End Region

#Region "Select By Group ID"

    ''' <summary>
    ''' Returns one user per row of User_LoadByGroupIdList, in the order the rows arrive, or an
    ''' empty list when no row matches. SearchLikeWithUserGroupIdList uses this result only to
    ''' collect user ids for its membership filter.
    ''' </summary>
    Public Overrides Function LoadUsersByGroupIdList(groupIdList As String, userTypeFilter As UserTypeFilter) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Users.User)

        Dim ReturnObject As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Users.User) = New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Users.User)
        Dim dr As User.SelectByGroupId
        Try
            dr = New SelectByGroupId(SelectByGroupIdList_DR(groupIdList, userTypeFilter))

            ' Each iteration creates a fresh User bound to DatabaseProvider, so no field carries
            ' over from the previous row.
            While dr.Read
                Dim ItemObjectData As New GartaNia.Fundamentals.Model.Users.User(DatabaseProvider)
                FillProperties(ItemObjectData, dr)
                ReturnObject.Add(ItemObjectData)
            End While
        Finally
            ' Closing the typed reader is what closes the connection, through
            ' CommandBehavior.CloseConnection set in the *_DR function; without this the
            ' connection would stay open after an exception in the loop.
            If dr IsNot Nothing Then
                dr.Close()
            End If
        End Try
        Return ReturnObject
    End Function

    ''' <summary>
    ''' Same read, map and close pattern as LoadUsersByGroupIdList, but for a single group through
    ''' User_GetUsersByGroupId and the SelectUsersByGroupId row type.
    ''' </summary>
    Public Overrides Function LoadByGroupId(ByVal groupId As Integer) As GartaNiaObjectList(Of Fundamentals.Model.Users.User)
        Dim ReturnObject As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Users.User) = New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Users.User)
        Dim dr As User.SelectUsersByGroupId
        Try
            dr = New SelectUsersByGroupId(SelectUsersByGroupId_DR(groupId))

            While dr.Read
                Dim ItemObjectData As New GartaNia.Fundamentals.Model.Users.User(DatabaseProvider)
                FillProperties(ItemObjectData, dr)
                ReturnObject.Add(ItemObjectData)
            End While
        Finally
            If dr IsNot Nothing Then
                dr.Close()
            End If
        End Try
        Return ReturnObject
    End Function

#End Region

#Region "SELECT BY Group ID "
    ''' <summary>
    ''' Same mapping as the SelectByGroupId overload, except that CustomData and Sid are not copied,
    ''' so users loaded through this path keep whatever values a new User holds for them.
    ''' </summary>
    Private Sub FillProperties(ObjectData As GartaNia.Fundamentals.Model.Users.User, dr As User.SelectUsersByGroupId)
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
        ObjectData.UserType = CType(dr.UserType, Enums.UserType)
        ObjectData.HasPassword = dr.HasPassword
        ObjectData.NemIdPid = dr.NemIdPid
        ObjectData.SynchronizeSource = CType(dr.SynchronizeSource, Enums.SynchronizeSource)
        ObjectData.DefaultPageId = dr.DefaultPageId
        ObjectData.AccessClient = dr.AccessClient
        ObjectData.AccessPortal = dr.AccessPortal
        ObjectData.AccessMobile = dr.AccessMobile
        ObjectData.AccessRelation = CType(dr.AccessRelation, Enums.UserAccessRelation)
        ObjectData.PrimaryDepartmentId = dr.PrimaryDepartment
        ObjectData.Blocked = dr.Blocked
        ObjectData.TimeLimitedLogin = dr.TimeLimitedLogin
        ObjectData.LoginFromDate = dr.LoginFromDate
        ObjectData.LoginToDate = dr.LoginToDate

        Dim addressList As New GartaNiaObjectList(Of Model.Users.Address)()
        ObjectData.Addresses = addressList
        Dim emailAddressList As GartaNiaObjectList(Of Model.Users.EmailAddress)
        Dim phoneList As GartaNiaObjectList(Of Model.Users.Phone)
        If dr.AddressId > 0 Then
            Dim ItemObjectData As Model.Users.Address
            ItemObjectData = Model.Users.Address.Create(DatabaseProvider)
            ItemObjectData.AddressId = dr.AddressId
            ItemObjectData.City = dr.City
            ItemObjectData.Country = dr.Country
            ItemObjectData.Region = dr.Region
            ItemObjectData.Street = dr.Street
            ItemObjectData.ZipCode = dr.ZipCode
            ItemObjectData.Primary = True
            addressList.Add(ItemObjectData)
        End If

        emailAddressList = New GartaNiaObjectList(Of Model.Users.EmailAddress)()
        ObjectData.EmailAddresses = emailAddressList
        If dr.EmailAddressId > 0 Then
            Dim ItemObjectData As Model.Users.EmailAddress
            ItemObjectData = Model.Users.EmailAddress.Create(DatabaseProvider)
            ItemObjectData.EmailAddressId = dr.EmailAddressId
            ItemObjectData.Address = dr.Email
            ItemObjectData.Primary = True
            emailAddressList.Add(ItemObjectData)
        End If

        phoneList = New GartaNiaObjectList(Of Model.Users.Phone)()
        ObjectData.Phones = phoneList
        If dr.PhoneId > 0 Then
            Dim ItemObjectData As Model.Users.Phone
            ItemObjectData = Model.Users.Phone.Create(DatabaseProvider)
            ItemObjectData.PhoneId = dr.PhoneId
            ItemObjectData.PhoneNumber = dr.PhoneNumber
            ItemObjectData.Primary = True
            phoneList.Add(ItemObjectData)
        End If
    End Sub

    ''' <summary>
    ''' When ExecuteReader throws, the Catch closes the connection and the bare Throw rethrows the
    ''' original exception unchanged. On success the connection stays open until the caller closes
    ''' the returned reader.
    ''' </summary>
    Private Function SelectUsersByGroupId_DR(ByVal groupId As Integer) As SqlDataReader
        Dim cn As New SqlConnection(Me.DatabaseProvider.ConnectionString)
        Dim cm As New SqlCommand("User_GetUsersByGroupId", cn)
        cm.Parameters.Add("@GroupId", SqlDbType.Int).Value = groupId
        cm.CommandType = CommandType.StoredProcedure
        cn.Open()
        Try
            Return cm.ExecuteReader(CommandBehavior.CloseConnection)
        Catch
            cn.Close()
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Normalises the search text, optionally loads a group's members into an id list, and runs the
    ''' search procedure. Each result row is kept or dropped by group membership and
    ''' groupSearchType, then the surviving users get addresses, pictures and mobile numbers.
    ''' Disabled and external users are always requested from the procedure here.
    ''' </summary>
    Public Overrides Function SearchLike(stringToSearch As String, recordIdString As String, Optional userGroupId As Integer = 0, Optional groupSearchType As GroupSearchType = GroupSearchType.SearchInGroup, Optional loadEmailAddresses As Boolean = False, Optional loadPhones As Boolean = False, Optional loadAddresses As Boolean = False, Optional userTypeFilter As UserTypeFilter = UserTypeFilter.All, Optional userStatusFilter As UserStatusFilter = UserStatusFilter.All, Optional searchHidden As Boolean = False, Optional skipFuzzinessSearch As Boolean = False) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Users.User)

        Dim ReturnObject As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Users.User) = New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Users.User)
        Dim dr As User.UserSearchLike
        Dim SerchUserIdList As GartaNiaObjectList(Of Integer)

#Region "Prepare stringToSearch"
        ' The text passes through two helpers in turn, FixSearchForString here and FixSearchString
        ' below, before UserSearchLike_DR applies its own hyphen rewriting.
        stringToSearch = StringHelperFunctions.String.FixSearchForString(stringToSearch, False)
        SerchUserIdList = New GartaNiaObjectList(Of Integer)
        Try
            ' A userGroupId of 0 means no group filter: the id list stays empty and every search
            ' row is kept further down.
            If userGroupId <> 0 Then

                ' Only the UserId of each loaded group member is kept; the id list is what the row
                ' loop tests against.
                Dim Users As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Users.User) = LoadUsersByGroupId(userGroupId, False)
                If Not Users Is Nothing Then
                    For Each itemUser As GartaNia.Fundamentals.Model.Users.User In Users
                        SerchUserIdList.Add(itemUser.UserId)
                    Next
                End If
            End If

            stringToSearch = [String].FixSearchString(stringToSearch)

            'Laver  search til stringToSearch
            dr = New User.UserSearchLike(UserSearchLike_DR(stringToSearch, True, recordIdString, userTypeFilter, userStatusFilter, searchHidden, True))
            ' Group filtering happens here in memory, row by row, after SQL has applied
            ' userTypeFilter, userStatusFilter and searchHidden.
            While dr.Read
                Dim ItemObjectData As New GartaNia.Fundamentals.Model.Users.User(DatabaseProvider)
                FillProperties(ItemObjectData, dr)

                If userGroupId <> 0 Then
                    ' SearchInGroup keeps rows whose UserId is in the member list, and
                    ' SearchNotInGroup keeps the rest. Any other value drops every row. Example:
                    ' members {5, 9} and search rows 5, 7, 9 give 5 and 9 for SearchInGroup and 7
                    ' for SearchNotInGroup. Contains scans the list, so the cost grows with rows
                    ' times members.
                    Select Case groupSearchType
                        Case GroupSearchType.SearchInGroup
                            If SerchUserIdList.Contains(ItemObjectData.UserId) Then
                                ReturnObject.Add(ItemObjectData)
                            End If
                        Case GroupSearchType.SearchNotInGroup
                            If Not SerchUserIdList.Contains(ItemObjectData.UserId) Then
                                ReturnObject.Add(ItemObjectData)
                            End If
                        Case Else
                    End Select
                Else
                    ReturnObject.Add(ItemObjectData)
                End If
            End While
        Catch ex As Exception
            Throw New Exception(ex.Message)
        Finally
            If dr IsNot Nothing Then
                dr.Close()
            End If
        End Try


#End Region

        ' These run after the Finally has closed the reader and its connection. Each works on the
        ' whole filtered list and is called even when the list is empty.
        FillUsersAddresesEmailsPhones(ReturnObject) 'Kalder for alle users der er fundet.
        FillUsersHasLinkedPicture(ReturnObject)
        FillMobilePhoneNumbers(ReturnObject)


        Return ReturnObject
    End Function

    ''' <summary>
    ''' Works like SearchLike, but builds the membership set from a group id list through
    ''' LoadUsersByGroupIdList, filtered by the same userTypeFilter. It passes loadDisabledUsers and
    ''' loadExternalUsers through to the search, with status filter All and hidden users excluded.
    ''' </summary>
    Public Overrides Function SearchLikeWithUserGroupIdList(stringToSearch As String, recordIdString As String, Optional userGroupIdList As String = "", Optional groupSearchType As GroupSearchType = GroupSearchType.SearchInGroup, Optional loadEmailAddresses As Boolean = False, Optional loadDisabledUsers As Boolean = True, Optional userTypeFilter As UserTypeFilter = UserTypeFilter.All, Optional loadExternalUsers As Boolean = True) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Users.User)

        Dim ReturnObject As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Users.User) = New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Users.User)
        Dim dr As User.UserSearchLike
        Dim SerchUserIdList As GartaNiaObjectList(Of Integer)

#Region "Prepare stringToSearch"
        stringToSearch = StringHelperFunctions.String.FixSearchForString(stringToSearch, False)
        SerchUserIdList = New GartaNiaObjectList(Of Integer)
        Try
            ' Nothing or an empty string turns the group filter off, so every search row is
            ' returned.
            If Not String.IsNullOrEmpty(userGroupIdList) Then

                Dim Users As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Users.User) = LoadUsersByGroupIdList(userGroupIdList, userTypeFilter)
                If Not Users Is Nothing Then
                    For Each itemUser As GartaNia.Fundamentals.Model.Users.User In Users
                        SerchUserIdList.Add(itemUser.UserId)
                    Next
                End If
            End If

            stringToSearch = [String].FixSearchString(stringToSearch)


            'Laver  search til stringToSearch
            dr = New User.UserSearchLike(UserSearchLike_DR(stringToSearch, loadDisabledUsers, recordIdString, userTypeFilter, UserStatusFilter.All, False, loadExternalUsers))
            While dr.Read
                Dim ItemObjectData As New GartaNia.Fundamentals.Model.Users.User(DatabaseProvider)
                FillProperties(ItemObjectData, dr)

                ' Replaces the single-item email list built by FillProperties with Nothing, then
                ' reads the property into an unused local. Whatever that read does comes from the
                ' Model.Users.User getter. When loadEmailAddresses is False, the user keeps the
                ' one email taken from the search row.
                If loadEmailAddresses Then
                    ItemObjectData.EmailAddresses = Nothing
                    Dim c = ItemObjectData.EmailAddresses
                End If

                ' Addresses are reset and read back for every row, regardless of any parameter.
                ItemObjectData.Addresses = Nothing
                Dim b = ItemObjectData.Addresses

                If Not String.IsNullOrEmpty(userGroupIdList) Then
                    Select Case groupSearchType
                        Case GroupSearchType.SearchInGroup
                            If SerchUserIdList.Contains(ItemObjectData.UserId) Then
                                ReturnObject.Add(ItemObjectData)
                            End If
                        Case GroupSearchType.SearchNotInGroup
                            If Not SerchUserIdList.Contains(ItemObjectData.UserId) Then
                                ReturnObject.Add(ItemObjectData)
                            End If
                        Case Else
                    End Select
                Else
                    ReturnObject.Add(ItemObjectData)
                End If
            End While
        Catch ex As Exception
            Throw New Exception(ex.Message)
        Finally
            If dr IsNot Nothing Then
                dr.Close()
            End If
        End Try
#End Region

        Try
            ' Enrichment runs only when at least one user was found. Unlike SearchLike and
            ' LoadRecentUsedUsers, this path does not call FillUsersAddresesEmailsPhones.
            If Not ReturnObject Is Nothing AndAlso ReturnObject.Count > 0 Then
                FillUsersHasLinkedPicture(ReturnObject)
                FillMobilePhoneNumbers(ReturnObject)
            End If
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try

        Return ReturnObject
    End Function

    ''' <summary>
    ''' Maps a UserSearchLike row, which adds ValidationType, DigitalValidationType and Cpr but has
    ''' no Office, address or phone columns. Callers that need addresses or phones fill them
    ''' afterwards.
    ''' </summary>
    Private Sub FillProperties(ObjectData As GartaNia.Fundamentals.Model.Users.User, dr As User.UserSearchLike)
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
        ObjectData.WebPage = dr.WebPage
        ObjectData.Disabled = dr.Disabled
        ObjectData.Hidden = dr.Hidden
        ObjectData.HomeDirFixed = dr.HomeDirFixed
        ObjectData.UserType = CType(dr.UserType, Enums.UserType)
        ObjectData.HasPassword = CType(dr.HasPassword, Boolean)
        ObjectData.CustomData = dr.CustomData
        ObjectData.NemIdPid = dr.NemIdPid
        ObjectData.SynchronizeSource = CType(dr.SynchronizeSource, Enums.SynchronizeSource)
        ObjectData.DefaultPageId = dr.DefaultPageId
        ObjectData.AccessClient = dr.AccessClient
        ObjectData.AccessPortal = dr.AccessPortal
        ObjectData.AccessMobile = dr.AccessMobile
        ObjectData.AccessRelation = CType(dr.AccessRelation, Enums.UserAccessRelation)
        ObjectData.PrimaryDepartmentId = dr.PrimaryDepartment
        ObjectData.ValidationType = dr.ValidationType
        ObjectData.DigitalValidationType = dr.DigitalValidationType
        ' The Cpr column goes through Functions.Password.DecryptData before assignment, so the
        ' user object holds the decrypted form.
        ObjectData.Cpr = Functions.Password.DecryptData(dr.Cpr)
        ObjectData.Blocked = dr.Blocked
        ObjectData.TimeLimitedLogin = dr.TimeLimitedLogin
        ObjectData.LoginFromDate = dr.LoginFromDate
        ObjectData.LoginToDate = dr.LoginToDate

        ' Exactly one email item is built for every row, with no presence check, so EmailAddresses
        ' always holds one entry whatever the column contains. RecordId and TableId.User tie that
        ' item to this user's record.
        Dim emailAddressList As New GartaNiaObjectList(Of Model.Users.EmailAddress)()
        Dim itemEmailAddress As Model.Users.EmailAddress
        itemEmailAddress = Model.Users.EmailAddress.Create(DatabaseProvider)
        itemEmailAddress.Address = dr.EmailAddress
        itemEmailAddress.Primary = True
        itemEmailAddress.RecordId = dr.UserId
        itemEmailAddress.TableId = TableId.User
        emailAddressList.Add(itemEmailAddress)
        ObjectData.EmailAddresses = emailAddressList
    End Sub

    Private Function UserSearchLike_DR(stringToSearch As String, loadDisabledUsers As Boolean, recordIdString As String, userTypeFilter As UserTypeFilter, userStatusFilter As UserStatusFilter, searchHidden As Boolean, loadExternalUsers As Boolean) As SqlDataReader
        Dim addAllWords As Boolean = False
        Dim cn As New SqlConnection(Me.DatabaseProvider.ConnectionString)
        Dim cm As New SqlCommand("dtSearchService_SearchUser", cn)

        ' The three ReplaceHyphen calls run in sequence, each on the previous result, before the
        ' text is converted to a query.
        stringToSearch = Search.ReplaceHyphen(stringToSearch, ".")
        stringToSearch = Search.ReplaceHyphen(stringToSearch, "/")
        stringToSearch = Search.ReplaceHyphen(stringToSearch, ":")

        cm.Parameters.Add("@RecordIdString", SqlDbType.NVarChar).Value = recordIdString
        ' GetSearchQueryFromGoogleStyle converts the user-style search text into the procedure's
        ' query syntax. The parameter is declared with a size of 500 characters.
        cm.Parameters.Add("@Query", SqlDbType.NVarChar, 500).Value = Search.GetSearchQueryFromGoogleStyle(stringToSearch, "", Nothing, addAllWords)
        cm.Parameters.Add("@top", SqlDbType.Int).Value = 1000
        cm.Parameters.Add("@NameOnly", SqlDbType.Bit).Value = 1
        cm.Parameters.Add("@LoadDisabledUsers", SqlDbType.Bit).Value = loadDisabledUsers
        cm.Parameters.Add("@LoadExternalUsers", SqlDbType.Bit).Value = loadExternalUsers
        cm.Parameters.Add("@UserTypeFilter", SqlDbType.Int).Value = userTypeFilter
        cm.Parameters.Add("@UserStatusFilter", SqlDbType.Int).Value = userStatusFilter
        cm.Parameters.Add("@SearchHidden", SqlDbType.Bit).Value = searchHidden
        cm.CommandType = CommandType.StoredProcedure

        cn.Open()
        ' Same close-on-failure pattern as SelectUsersByGroupId_DR: the connection is closed only
        ' when ExecuteReader throws, otherwise the caller's reader owns it.
        Try
            Return cm.ExecuteReader(CommandBehavior.CloseConnection)
        Catch
            cn.Close()
            Throw
        End Try
    End Function

#End Region

#Region "Begin RecentUsedUser"


    ''' <summary>
    ''' Records that the current user, taken from Provider.CurrentUser, has used the given user, so
    ''' a current user must be set. Any result set is closed at once and ignored. The Finally closes
    ''' the connection even when the procedure fails.
    ''' </summary>
    Public Overrides Sub SaveRecentUsedUser(userId As Integer)
        Dim cn As New SqlConnection(Me.DatabaseProvider.ConnectionString)
        Dim cm As New SqlCommand("User_SaveRecentUsedUser", cn)
        cm.Parameters.Add("@CurrentUserId", SqlDbType.Int).Value = Provider.CurrentUser.UserId
        cm.Parameters.Add("@UserId", SqlDbType.Int).Value = userId
        cm.CommandType = CommandType.StoredProcedure
        Try
            cn.Open()
            cm.ExecuteReader(CommandBehavior.CloseConnection).Close()
        Finally
            cn.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Reuses the UserSearchLike row type and mapping, so User_LoadRecentUsers must return the
    ''' columns that type reads. The list is then enriched with the same three calls as SearchLike,
    ''' after the reader is closed.
    ''' </summary>
    Public Overrides Function LoadRecentUsedUsers(Optional loadExternalUsers As Boolean = True) As GartaNiaObjectList(Of Fundamentals.Model.Users.User)
        Dim ReturnObject As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Users.User) = New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Users.User)
        Dim dr As User.UserSearchLike
        Try
            dr = New User.UserSearchLike(RecentUsedUsers_DR(loadExternalUsers))
            While dr.Read
                Dim ItemObjectData As New GartaNia.Fundamentals.Model.Users.User(DatabaseProvider)
                FillProperties(ItemObjectData, dr)
                ReturnObject.Add(ItemObjectData)
            End While
        Catch ex As Exception
            Throw New Exception(ex.Message)
        Finally
            If dr IsNot Nothing Then
                dr.Close()
            End If
        End Try
        FillUsersAddresesEmailsPhones(ReturnObject)
        FillUsersHasLinkedPicture(ReturnObject)
        FillMobilePhoneNumbers(ReturnObject)
        Return ReturnObject
    End Function
    ''' <summary>
    ''' Scoped to Provider.CurrentUser.UserId, so each user sees only their own recent list.
    ''' </summary>
    Private Function RecentUsedUsers_DR(loadExternalUsers As Boolean) As SqlDataReader
        Dim cn As New SqlConnection(Me.DatabaseProvider.ConnectionString)
        Dim cm As New SqlCommand("User_LoadRecentUsers", cn)
        cm.Parameters.Add("@CurrentUserId", SqlDbType.Int).Value = Provider.CurrentUser.UserId
        cm.Parameters.Add("@LoadExternalUsers", SqlDbType.Bit).Value = loadExternalUsers
        cm.CommandType = CommandType.StoredProcedure
        cn.Open()
        Return cm.ExecuteReader(CommandBehavior.CloseConnection)
    End Function
#End Region

#Region "SaveSigningType"


    ''' <summary>
    ''' Stores the signing type for the current user only; no user id is taken as a parameter.
    ''' </summary>
    Public Overrides Sub SaveSigningType(signingType As Integer)
        Dim cn As New SqlConnection(Me.DatabaseProvider.ConnectionString)
        Dim cm As New SqlCommand("User_SaveSigningType", cn)
        cm.Parameters.Add("@UserId", SqlDbType.Int).Value = Provider.CurrentUser.UserId
        cm.Parameters.Add("@SigningType", SqlDbType.Int).Value = signingType
        cm.CommandType = CommandType.StoredProcedure
        Try
            cn.Open()
            cm.ExecuteReader(CommandBehavior.CloseConnection).Close()
        Finally
            cn.Close()
        End Try
    End Sub

#End Region

#Region "Indexing"
    Private Function UserLoadNeedIndexing_DR() As SqlDataReader
        Dim cn As New SqlConnection(Me.DatabaseProvider.ConnectionString)
        Dim cm As New SqlCommand("dtSearch_NeedsIndexingUsers", cn)

        cm.CommandType = CommandType.StoredProcedure
        cn.Open()
        Return cm.ExecuteReader(CommandBehavior.CloseConnection)
    End Function
#End Region

#Region "UserLanguage"


    ''' <summary>
    ''' Validates the caller and the requested language, and collects diagnostic text in
    ''' eventLogMessage. A failed validation does not stop the save; it only marks the update as
    ''' invalid for the log written afterwards. A language that is not among the supported active
    ''' languages is replaced by the language from settings before writing.
    ''' </summary>
    Public Overrides Sub UpdateUserLanguage(userId As Integer, language As Integer, isDefinedBySetting As Boolean, userSaveSourceCaller As UserSaveSourceCaller)
        ' The originals are captured before language can be overwritten below, so the log call can
        ' compare requested and saved values.
        Dim originalUserId As Integer? = userId
        Dim originalLanguage As Integer? = language
        Dim originalIsDefinedBySetting As Boolean? = isDefinedBySetting
        Dim isUserLanguageInvalid As Boolean = False
        Dim eventLogMessage As String = String.Empty
        Dim newLanguage As Languages

        ' Any exception from the validation calls is caught and appended to the message and marks
        ' the update invalid, so the save still goes ahead.
        Try
            If Not Model.Users.User.IsUserSaveSourceCallerValid(userSaveSourceCaller, eventLogMessage) Then
                isUserLanguageInvalid = True
            End If

            If Not Model.Users.User.DebugAndLog_ValidateUserLanguageBeforeSave(DatabaseProvider, originalUserId, originalLanguage, originalIsDefinedBySetting, eventLogMessage) Then
                isUserLanguageInvalid = True
            End If

        Catch ex As Exception
            isUserLanguageInvalid = True
            eventLogMessage += vbCrLf & ex.ToString()
        End Try

        ' The settings language is read on every call. It serves both as the fallback value and as
        ' an input to the reset check after the save.
        newLanguage = Settings.GetLanguageFromSettings(DatabaseProvider)

        ' When this check fails, the settings language replaces the requested one, and that
        ' replacement is what User_UpdateUserLanguage writes.
        If Not Model.Users.User.CheckIsLanguageInSupportedActiveLanguages(DatabaseProvider, language, isDefinedBySetting, newLanguage, eventLogMessage) Then
            isUserLanguageInvalid = True
            language = newLanguage
        End If

        Dim cn As New SqlConnection(Me.DatabaseProvider.ConnectionString)

        Dim cm As New SqlCommand("User_UpdateUserLanguage", cn)

        ' The Finally closes the connection even if ExecuteNonQuery throws. That exception then
        ' propagates, and the logging block below is not reached.
        Try

            cm.Parameters.Add("@UserId", SqlDbType.Int).Value = userId
            cm.Parameters.Add("@Language", SqlDbType.Int).Value = language
            cm.Parameters.Add("@isDefinedBySetting", SqlDbType.Bit).Value = isDefinedBySetting

            cm.CommandType = CommandType.StoredProcedure
            cn.Open()
            cm.ExecuteNonQuery()
        Finally
            cn.Close()
        End Try

        Try

            ' originalLanguage always has a value here because it was copied from a non-nullable
            ' parameter. Example: requested 1 with settings language 4 gives True and is logged
            ' even when every check passed, while requested 1 with settings language 2 gives
            ' False.
            Dim isLanguageReset As Boolean = originalLanguage.HasValue AndAlso originalLanguage.Value = 1 AndAlso newLanguage = 4

            ' A log entry is written only when some check failed or the reset case holds; the
            ' header line marks which procedure produced the message.
            If isUserLanguageInvalid OrElse isLanguageReset Then
                eventLogMessage = "~~~~ User_UpdateUserLanguage ~~~~" + vbCrLf + eventLogMessage
                ' The empty Catch below swallows any failure while logging, so an update that has
                ' already been written is never reported to the caller as failed.
                Model.Users.User.DebugAndLog_CheckLanguageOnSaving(DatabaseProvider, originalUserId, originalLanguage, language, originalIsDefinedBySetting, isDefinedBySetting, eventLogMessage, CallerSource.General, isUserLanguageInvalid, userSaveSourceCaller)
            End If

        Catch ex As Exception

        End Try
    End Sub

#End Region

End Class
End Namespace

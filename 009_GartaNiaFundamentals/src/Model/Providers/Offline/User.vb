Imports GartaNia.Fundamentals.Model.Providers.Offline
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.Users

Namespace Model.Providers.Offline
    ''' <summary>
    ''' Reads users from users.xml in the offline storage folder. Each lookup reads and parses the
    ''' whole file again; nothing is kept in memory between calls.
    ''' </summary>
    Public Class User
        Inherits Providers.Users.User

        ''' <summary>
        ''' Provider specific property, used to avoid casting or using overrides variables everywhere
        ''' </summary>
        Private ReadOnly Property OfflineProvider As Provider
            Get
                Return CType(Provider, Provider)
            End Get
        End Property

        Public Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub
        ''' <summary>
        ''' File name to cache file used for user extended overwrite permissions
        ''' </summary>
        Public Overrides ReadOnly Property OfflineStoragePath As String
            Get
                ' This file lives in the offline storage folder next to users.xml, not in the
                ' cache folder used by subjects and signing messages.
                Return System.IO.Path.Combine(OfflineProvider.OfflineStorage.FullName, "UserExtendedOverwritePermissions.xml")
            End Get
        End Property

        Friend Overrides Function CreateAdministrativeUser(user As Model.Users.User) As Integer
            Throw New NotImplementedException
        End Function

        ''' <summary>Loads all users without the fields with no need for the file indexing</summary>
        ''' <returns>List of user objects... or nothing when there are no users</returns>
        Public Overrides Function LoadNeedsIndexing() As GartaNiaObjectList(Of Model.Users.User)
            Throw New NotImplementedException
        End Function

        Public Overrides Function LoadUsersByUserIdList(userIdList As String) As GartaNiaObjectList(Of Model.Users.User)
            Throw New NotImplementedException
        End Function

        Public Overrides Function LoadActive() As GartaNiaObjectList(Of Model.Users.User)
            Throw New NotImplementedException
        End Function

        ''' <summary>Loads all users</summary>
        ''' <returns>Object list of users</returns>
        Public Overrides Function LoadAll() As GartaNiaObjectList(Of Model.Users.User)
            ' The path to users.xml is built the same way in LoadAll, LoadById, LoadUserId,
            ' LoadByAccount, LoadByNemIdPid and LoadByCpr. Renaming the file means changing all
            ' six.
            Dim UserFileName As String = System.IO.Path.Combine(OfflineProvider.OfflineStorage.FullName, "users.xml")

            If Functions.File.FileExists(UserFileName) Then
                Dim strContents As String = System.IO.File.ReadAllText(UserFileName, System.Text.Encoding.UTF8)
                Return GartaNiaObjectList(Of Model.Users.User).FromXmlString(OfflineProvider.User, strContents)
            Else
                ' A missing file gives Nothing, not an empty list.
                Return Nothing
            End If
        End Function

        Public Overrides Function LoadAllForSubstitution() As GartaNiaObjectList(Of Model.Users.User)
            Throw New NotImplementedException
        End Function

        ''' <summary>Loads a User</summary>
        ''' <returns>Object</returns>
        Public Overrides Function LoadById(userId As Integer, Optional logAction As Boolean = False, Optional loadConversations As Boolean = False) As Model.Users.User
            ' logAction and loadConversations have no effect offline.
            Dim UserFileName As String = System.IO.Path.Combine(OfflineProvider.OfflineStorage.FullName, "users.xml")

            If Functions.File.FileExists(UserFileName) Then
                Dim strContents As String = System.IO.File.ReadAllText(UserFileName, System.Text.Encoding.UTF8)
                Dim users As GartaNiaObjectList(Of Model.Users.User) = GartaNiaObjectList(Of Model.Users.User).FromXmlString(OfflineProvider.User, strContents)

                ' The first user in file order with a matching id is returned. If none matches,
                ' execution runs off the end of the function, which VB turns into Nothing.
                For Each user In users
                    If user.UserId = userId Then
                        Return user
                    End If
                Next
            Else
                Return Nothing
            End If

        End Function

        ''' <summary>
        ''' Loads users from groups with the passed groupId.
        ''' </summary>
        ''' <param name="groupId">ID of group to load users from.</param>
        ''' <returns>List of Users-objects.</returns>
        Public Overrides Function LoadUsersByGroupId(groupId As Integer, loadEmailAddress As Boolean) As GartaNiaObjectList(Of Model.Users.User)
            Throw New NotImplementedException
        End Function

        Public Overrides Function LoadUsersByGroupIdList(groupIdList As String, userTypeFilter As UserTypeFilter) As GartaNiaObjectList(Of Model.Users.User)
            Throw New NotImplementedException
        End Function

        Public Overrides Function LoadByGroupId(groupId As Integer) As GartaNiaObjectList(Of Model.Users.User)
            Throw New NotImplementedException
        End Function

        ''' <summary>Loads all disabled users</summary>
        ''' <returns>List of users or nothing when there are no users</returns>
        Public Overrides Function LoadDisabled() As GartaNiaObjectList(Of Model.Users.User)
            Throw New NotImplementedException
        End Function

        ''' <summary>Loads all blocked users</summary>
        ''' <returns>List of users or nothing when there are no users</returns>
        Public Overrides Function LoadBlocked() As GartaNiaObjectList(Of Model.Users.User)
            Throw New NotImplementedException
        End Function

        ''' <summary>Loads all hidden users</summary>
        ''' <returns>List of users or nothing when there are no users</returns>
        Public Overrides Function LoadHidden() As GartaNiaObjectList(Of Model.Users.User)
            Throw New NotImplementedException
        End Function

        ''' <summary>
        ''' Searches users by FullName, Account and Domain.
        ''' </summary>
        ''' <param name="stringToSearch">The string that should be searched for.</param>
        ''' <param name="userGroupId">The group in which to search. Default is 0, meaning all.</param>
        ''' <param name="skipFuzzinessSearch">Skip if the fuzziness search is not applicable. As sysadmin send massage to users, disabled and hidden users should not be loaded.
        ''' There is a threshold in the search which disable to load disabled and hidden users.</param>
        Public Overrides Function SearchLike(stringToSearch As String, recordIdString As String, Optional userGroupId As Integer = 0, Optional groupSearchType As GroupSearchType = GroupSearchType.SearchInGroup, Optional loadEmailAddresses As Boolean = False, Optional loadPhones As Boolean = False, Optional loadAddresses As Boolean = False, Optional userTypeFilter As UserTypeFilter = UserTypeFilter.All, Optional userStatusFilter As UserStatusFilter = UserStatusFilter.All, Optional searchHidden As Boolean = False, Optional ByVal skipFuzzinessSearch As Boolean = False) As GartaNiaObjectList(Of Model.Users.User)
            Throw New NotImplementedException
        End Function

        Public Overrides Function SearchLikeWithUserGroupIdList(stringToSearch As String, recordIdString As String, Optional userGroupIdList As String = "", Optional groupSearchType As GroupSearchType = GroupSearchType.SearchInGroup, Optional loadEmailAddresses As Boolean = False, Optional loadDisabledUsers As Boolean = True, Optional userTypeFilter As UserTypeFilter = UserTypeFilter.All, Optional loadExternalUsers As Boolean = True) As GartaNiaObjectList(Of Model.Users.User)
            Throw New NotImplementedException
        End Function

        Public Overrides Function LoadUserId() As Integer
            Dim UserFileName As String = System.IO.Path.Combine(OfflineProvider.OfflineStorage.FullName, "users.xml")

            If Functions.File.FileExists(UserFileName) Then
                Dim strContents As String = System.IO.File.ReadAllText(UserFileName, System.Text.Encoding.UTF8)
                Dim users As GartaNiaObjectList(Of Model.Users.User) = GartaNiaObjectList(Of Model.Users.User).FromXmlString(OfflineProvider.User, strContents)

                For Each user In users
                    ' Matches the Windows login of the current process. Account and domain are
                    ' both compared after ToLower, so case is ignored: account "Admin" in domain
                    ' "Office" matches stored values "admin" and "OFFICE".
                    If user.Account.ToLower = System.Environment.UserName.ToLower AndAlso user.Domain.ToLower = System.Environment.UserDomainName.ToLower Then
                        Return user.UserId
                    End If
                Next
            Else
                ' This -3 is returned only when users.xml is missing. A file with no matching user
                ' falls off the end and returns 0, the Integer default, so callers can tell the
                ' two cases apart.
                Return -3
            End If
        End Function

        Public Overrides Sub UpdateUserLanguage(userId As Integer, language As Integer, isDefinedBySetting As Boolean, userSaveSourceCaller As Enums.UserSaveSourceCaller)
            Throw New NotImplementedException
        End Sub


        ''' <summary>
        ''' Creates/Updates a new user.
        ''' </summary>
        ''' <param name="user">User object to be created/updated.</param>
        ''' <param name="saveAllProperties">If true then values of properties Password, Cpr, LastUpdated, LastUpdatedBy, StartDate, ExpirationDate, DisabledBecauseOfExpirationDate will not be changed</param>
        ''' <returns>User ID or -1 if fails.</returns>
        Public Overrides Function Save(user As Model.Users.User, saveAllProperties As Boolean, callerSource As Enums.CallerSource, userSaveSourceCaller As Enums.UserSaveSourceCaller) As Integer
            Throw New NotImplementedException
        End Function

        ''' <summary>
        ''' Hide/unhide a group of users
        ''' </summary>
        ''' <param name="userIds">Id list of users</param>
        Public Overrides Sub HideUnhide(userIds As IEnumerable(Of Integer))
            Throw New NotImplementedException
        End Sub

        ''' <summary>Loads all groups which a user is member of (by name).</summary>
        ''' <param name="userId">ID of user to load groups for.</param>
        ''' <returns><c>List(Of String)</c> List of group names.</returns>
        Public Overrides Function GetUserSubGroups(userId As Integer) As List(Of String)
            Throw New NotImplementedException
        End Function

        ''' <summary>Loads first user from database that match both account and domain.</summary>
        ''' <param name="account">Account to find</param>
        ''' <param name="domain">Domain to find</param>
        ''' <returns>User object or <c>Nothing</c> if no user associated with the Windows-account AND domain exists.</returns>
        ''' <remarks>Loads first user ordered by Disabled and ExpirationDate ascending. Meaning, a user object that is not disabled or (disabled), without an expiration date will be returned.</remarks>
        Public Overrides Function LoadByAccountAndDomain(account As String, domain As String) As Model.Users.User
            Throw New NotImplementedException
        End Function

        ''' <summary>
        ''' Loads all users with specified account. Ignores domain
        ''' </summary>
        ''' <param name="account">Account identifier</param>
        Public Overrides Function LoadAllByAccount(account As String) As GartaNiaObjectList(Of Model.Users.User)
            Throw New NotImplementedException
        End Function

        ''' <summary>Loads a user by his/hers windows-account.</summary>
        ''' <param name="userAccount">User account to find user with.</param>
        ''' <returns>User object or <c>Nothing</c> if no user associated with the Windows-account exists.</returns>
        Public Overrides Function LoadByAccount(userAccount As String) As Model.Users.User
            Dim UserFileName As String = System.IO.Path.Combine(OfflineProvider.OfflineStorage.FullName, "users.xml")

            If Functions.File.FileExists(UserFileName) Then
                Dim strContents As String = System.IO.File.ReadAllText(UserFileName, System.Text.Encoding.UTF8)
                Dim users As GartaNiaObjectList(Of Model.Users.User) = GartaNiaObjectList(Of Model.Users.User).FromXmlString(OfflineProvider.User, strContents)

                For Each user In users
                    ' The domain is not compared here. If the same account exists in several
                    ' domains, the first one in the file is returned; case is ignored, and no
                    ' match returns Nothing.
                    If user.Account.ToLower = userAccount.ToLower Then
                        Return user
                    End If
                Next
            Else
                Return Nothing
            End If

        End Function

        Public Overrides Function LoadByNemIdPid(nemIdPid As String) As Model.Users.User
            Dim UserFileName As String = System.IO.Path.Combine(OfflineProvider.OfflineStorage.FullName, "users.xml")

            If Functions.File.FileExists(UserFileName) Then
                Dim strContents As String = System.IO.File.ReadAllText(UserFileName, System.Text.Encoding.UTF8)
                Dim users As GartaNiaObjectList(Of Model.Users.User) = GartaNiaObjectList(Of Model.Users.User).FromXmlString(OfflineProvider.User, strContents)

                For Each user In users
                    ' Compared case-insensitively. The first match in file order wins, and no
                    ' match falls through to Nothing.
                    If user.NemIdPid.ToLower = nemIdPid.ToLower Then
                        Return user
                    End If
                Next
            Else
                Return Nothing
            End If
        End Function

        Public Overrides Function LoadByCpr(cpr As String) As Model.Users.User
            Dim UserFileName As String = System.IO.Path.Combine(OfflineProvider.OfflineStorage.FullName, "users.xml")

            If Functions.File.FileExists(UserFileName) Then
                Dim strContents As String = System.IO.File.ReadAllText(UserFileName, System.Text.Encoding.UTF8)
                Dim users As GartaNiaObjectList(Of Model.Users.User) = GartaNiaObjectList(Of Model.Users.User).FromXmlString(OfflineProvider.User, strContents)

                For Each user In users
                    ' Compared case-insensitively. The first match in file order wins, and no
                    ' match falls through to Nothing.
                    If user.Cpr.ToLower = cpr.ToLower Then
                        Return user
                    End If
                Next
            Else
                Return Nothing
            End If

        End Function

        ''' <summary>
        ''' Loads a user by his/hers windows-account and password.
        ''' </summary>
        ''' <param name="userAccount">The user account to find the user with.</param>
        ''' <param name="password">The password to test against.</param>
        ''' <param name="domain">The user domain.</param>
        ''' <param name="checkEmailIfFailed">True if the email address should be checked - because the user account/password combination failed.</param>
        ''' <param name="allowTemporaryPassword">Whether temporary password is allowed. Temporary password are used for a logon from Mobile</param>
        ''' <returns>User object or Nothing if no user associated with the Windows-account and password exists.</returns>
        Public Overrides Function LoadByPassword(userAccount As String, password As String, domain As String, Optional checkEmailIfFailed As Boolean = False, Optional allowTemporaryPassword As Boolean = False, Optional userIP As String = "", Optional osInfo As String = "", Optional makeFailedLoginLog As Boolean = False, Optional makeAttemptCheck As Boolean = False) As Model.Users.User
            Throw New NotImplementedException
        End Function

        Public Overrides Function ValidateEntraIdUser(accessTocken As String) As String
            Throw New NotImplementedException
        End Function

        ''' <summary>
        ''' Sets/changes a user's password.
        ''' </summary>
        ''' <param name="userId">ID of user to set password for.</param>
        ''' <param name="password">The password to set.</param>
        ''' <param name="loginAction">If true, then making a login log. Otherwise it is just setting the password.</param>
        ''' <returns>Creation code, or nothing if fail</returns>
        Public Overrides Function SetPassword(userId As Integer, password As String, loginAction As Boolean) As Integer
            Throw New NotImplementedException
        End Function


        ''' <summary>
        ''' Checks if a password already has been used
        ''' </summary>
        ''' <param name="shiftValue">Offset to add/remove for new password</param>
        Public Overrides Function PasswordHistory_AlreadyUsed(userId As Integer, password As String, shiftValue As Integer) As Boolean
            Throw New NotImplementedException
        End Function

        ''' <summary>
        ''' Sets/changes a user's password temporary.
        ''' </summary>
        ''' <param name="userId">ID of user to set password for.</param>
        ''' <param name="passwordIsTemporary">Is temporary</param>
        Public Overrides Sub SetPasswordIsTemporary(userId As Integer, passwordIsTemporary As Boolean)
            Throw New NotImplementedException
        End Sub

        Public Overrides Sub SetHomeDirectory(userId As Integer, homeDirectory As String)
            Throw New NotImplementedException
        End Sub

        ''' <summary>
        ''' Loads users with file and type allowed.
        ''' </summary>
        Public Overrides Function LoadAllowedViewObjectUsers(recordId As Integer, tableId As Enums.TableId) As GartaNiaObjectList(Of Model.Users.User)
            Throw New NotImplementedException
        End Function

        ''' <summary>
        ''' Set synclog and userhistory table to empty
        ''' </summary>
        Public Overrides Sub ClearSycronizedData()
            Throw New NotImplementedException
        End Sub

        Public Overrides Function ValidateAccount(userId As Integer, account As String, domain As String) As Boolean
            Throw New NotImplementedException
        End Function

        Public Overrides Sub Delete(userId As Integer)
            Throw New NotImplementedException
        End Sub

        Public Overrides Function LoadBySID(sid As String) As Model.Users.User
            Throw New NotImplementedException
        End Function

        Public Overrides Sub SaveSID(userId As Integer, sid As String)
            Throw New NotImplementedException
        End Sub

        ''' <summary>
        ''' Loads all users marked as webusers by ftp
        ''' </summary>
        ''' <remarks>As it is a physical path. We don't support this method in offline</remarks>
        Public Overrides Function LoadWebUsers() As GartaNiaObjectList(Of Model.Users.User)
            Throw New NotImplementedException
        End Function

        ''' <summary>
        ''' Just like loadWebUsers but without makeAttemptCheck
        ''' </summary>
        Public Overrides Function LoadMarkedAsWebUsers() As GartaNiaObjectList(Of Model.Users.User)
            Throw New NotImplementedException
        End Function

        ''' <summary>
        ''' Return true if web users exist
        ''' </summary>
        Public Overrides Function WebUsersExist() As Boolean
            Throw New NotImplementedException
        End Function

        Public Overrides Sub UpdateParentGroups(userId As Integer, groupIds As String)
            Throw New NotImplementedException
        End Sub

        Public Overrides Function GetUsersCount() As Integer
            Throw New NotImplementedException
        End Function

        Public Overrides Sub SaveType(userid As Integer, userType As UserType)
            Throw New NotImplementedException
        End Sub

        Public Overrides Sub SaveCpr(userId As Integer, cpr As String)
            Throw New NotImplementedException
        End Sub

        Public Overrides Function LoadCpr(userId As Integer, logViewCpr As Boolean) As String
            Throw New NotImplementedException
        End Function

        Public Overrides Function CheckCpr(userId As Integer, cpr As String) As Boolean
            Throw New NotImplementedException
        End Function

        Public Overrides Function GetCurrentWebConnectionCount() As Integer
            Throw New NotImplementedException
        End Function

        Public Overrides Function LoadUsersByAccessRelation(accessRelation As UserAccessRelation) As GartaNiaObjectList(Of Model.Users.User)
            Throw New NotImplementedException
        End Function

        Public Overrides Function LoadWithAccessClient() As GartaNiaObjectList(Of Model.Users.User)
            Throw New NotImplementedException
        End Function

        Public Overrides Function LoadWithAccessPortal() As GartaNiaObjectList(Of Model.Users.User)
            Throw New NotImplementedException
        End Function

        Public Overrides Function LoadWithAccessMobile() As GartaNiaObjectList(Of Model.Users.User)
            Throw New NotImplementedException
        End Function

        Public Overrides Function GetMaconomyUserIdByGartaniaUserId(gartaniaUserId As Integer) As Integer
            Throw New NotImplementedException
        End Function

        Public Overrides Function LoadSubscribedToMobileAlerts() As GartaNiaObjectList(Of Integer)
            Throw New NotImplementedException
        End Function

        Public Overrides Function LoadPlayerIds() As GartaNiaDictionary(Of Integer, String)
            Throw New NotImplementedException
        End Function

        Public Overrides Function LoadRecentUsedUsers(Optional ByVal loadExternalUsers As Boolean = True) As GartaNiaObjectList(Of Model.Users.User)
            Throw New NotImplementedException()
        End Function

        Public Overrides Sub SaveRecentUsedUser(userid As Integer)
            Throw New NotImplementedException()
        End Sub

        Public Overrides Sub SaveSigningType(signingType As Integer)
            Throw New NotImplementedException()
        End Sub

        Public Overrides Sub SetLoginState(userid As Integer, blocked As Boolean)
            Throw New NotImplementedException()
        End Sub


        Public Overrides Function GetDistributionArchiveLocations(userIdListString As String) As GartaNiaDictionary(Of Integer, GartaNiaObjectList(Of Model.File))
            Throw New NotImplementedException()
        End Function

        Public Overrides Function LoadFromGroupByPageNumber(groupId As Integer, pageNumber As Integer, userTypeFilter As UserTypeFilter, userStatusFilter As UserStatusFilter, ByRef totalUsers As Integer) As GartaNiaObjectList(Of Model.Users.User)
            Throw New NotImplementedException()
        End Function

        Public Overrides Function LoadByParentAndPageNumber(parentTypeId As Integer, pageNumber As Integer, ByRef totalUsers As Integer) As GartaNiaObjectList(Of Model.Users.User)
            Throw New NotImplementedException()
        End Function

        Public Overrides Function LoadSoonToExpire(numbersOfDayBeforeExpireList As String, maximumPasswordAge As Integer) As GartaNiaObjectList(Of Model.Users.User)
            Throw New NotImplementedException()
        End Function

        Public Overrides Function DeleteDisabled() As Integer
            Throw New NotImplementedException
        End Function
        Public Overrides Function GetUserGuid(userId As Integer) As String
            Throw New NotImplementedException
        End Function

        Public Overrides Function LoadAllEntraId() As GartaNiaObjectList(Of Model.Users.User)
            Throw New NotImplementedException()
        End Function
        ''' <summary>
        ''' As we work with local DB model.User.primaryEmail is unique. 
        ''' </summary>
        Public Overrides Function LoadByPrimaryEmail(email As String) As Model.Users.User
            Throw New NotImplementedException()
        End Function

        Public Overrides Sub SetAuthenticatorState(userid As Integer, authCreated As Date?, authSecretKey As String)
            Throw New NotImplementedException
        End Sub
    End Class
End Namespace

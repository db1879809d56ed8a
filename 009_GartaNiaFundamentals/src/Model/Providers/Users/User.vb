' Declares the abstract store for Model.Users.User objects, with every data operation left to a
' concrete subclass; this class itself fixes only the node type and how a user is read from XML.
' FromXml does no parsing of its own: it hands the element and this provider to the model type's
' shared FromXml, so the attribute mapping for users lives in the model type. Lookups return a
' single User or a GartaNiaObjectList of them, keyed by id, account, account with domain, SID,
' primary email and other identifiers. List loads are split by status, group, access channel and
' page. Writes cover saving, passwords, login state, identity fields and deletion.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.File
Imports GartaNia.Fundamentals.Infrastructure
Imports GartaNia.Fundamentals.Model.Providers
Imports GartaNia.Fundamentals.Model.Providers.Files
Imports GartaNia.Fundamentals.Model.Providers.System
Imports GartaNia.Fundamentals.Model.Providers.Users
Imports GartaNia.Fundamentals.Model.Users


Namespace Model.Providers.Users
	''' <summary>
	''' The generic argument is fully qualified because this provider class shares the simple name
	''' User with Model.Users.User, which is also imported.
	''' </summary>
	Public MustInherit Class User
		Inherits ProviderBase(Of GartaNia.Fundamentals.Model.Users.User)

#Region " Constructors "

		''' <summary>
		''' Passes the owning Provider to the ProviderBase constructor; FromXml later hands
		''' Me.provider on to the model.
		''' </summary>
		Public Sub New(provider As Provider)
			MyBase.New(provider)
		End Sub

#End Region

#Region " Properties "
		''' <summary>
		''' Returns the constant NodeType.User whatever the instance state.
		''' </summary>
		Public Overrides ReadOnly Property NodeType() As NodeType
			Get
				Return NodeType.User
			End Get
		End Property
#End Region

#Region " Methods "

		Public Overrides Function FromXml(currentElement As System.Xml.XmlElement) As GartaNia.Fundamentals.Model.Users.User
			Return GartaNia.Fundamentals.Model.Users.User.FromXml(Me.provider, currentElement)
		End Function

#Region " Old School "
		''' <summary>
		''' Both flags default to False, so a plain LoadById(5) neither logs the action nor loads
		''' conversations; each behaviour must be asked for by passing True.
		''' </summary>
		Public MustOverride Function LoadById(userId As Int32, Optional logAction As Boolean = False, Optional loadConversations As Boolean = False) As GartaNia.Fundamentals.Model.Users.User
		''' <summary>
		''' Returns a list, unlike LoadByAccount, so callers that may meet more than one match for
		''' an account should use this form.
		''' </summary>
		Public MustOverride Function LoadAllByAccount(userAccount As String) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Users.User)
		Public MustOverride Function LoadByAccount(userAccount As String) As GartaNia.Fundamentals.Model.Users.User
		Public MustOverride Function LoadByAccountAndDomain(account As String, domain As String) As GartaNia.Fundamentals.Model.Users.User
		Public MustOverride Function LoadByNemIdPid(nemIdPid As String) As GartaNia.Fundamentals.Model.Users.User
		Public MustOverride Function LoadByCpr(cpr As String) As GartaNia.Fundamentals.Model.Users.User
		Public MustOverride Function LoadAll() As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Users.User)
		Public MustOverride Function LoadAllForSubstitution() As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Users.User)
		Public MustOverride Function LoadActive() As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Users.User)
		Public MustOverride Function LoadByGroupId(groupId As Int32) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Users.User)
		Public MustOverride Function LoadWebUsers() As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Users.User)
		Public MustOverride Function LoadMarkedAsWebUsers() As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Users.User)
		Public MustOverride Function LoadDisabled() As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Users.User)
		Public MustOverride Function LoadBlocked() As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Users.User)
		Public MustOverride Function LoadHidden() As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Users.User)
		Public MustOverride Function LoadWithAccessClient() As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Users.User)
		Public MustOverride Function LoadWithAccessPortal() As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Users.User)
		Public MustOverride Function LoadWithAccessMobile() As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Users.User)
		Public MustOverride Function LoadUsersByAccessRelation(accessRelation As UserAccessRelation) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Users.User)
		''' <summary>
		''' This function fills user properties with email addresses. Use it carefully or you risk getting OutOfMemoryException.
		''' </summary>
		''' <param name="groupId">If 0 returns all user from all groups. Otherwise all users that are member of precified group or other sub groups.</param>
		''' <param name="loadEmailAddress">If True then fills email properties of the user class.</param>
		Public MustOverride Function LoadUsersByGroupId(groupId As Int32, loadEmailAddress As Boolean) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Users.User)
		''' <summary>
		''' Group ids arrive as one string, not a collection, so the caller builds that string in
		''' whatever format the implementation expects.
		''' </summary>
		Public MustOverride Function LoadUsersByGroupIdList(groupIdList As String, userTypeFilter As UserTypeFilter) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Users.User)
		Public MustOverride Sub HideUnhide(userIds As IEnumerable(Of Int32))

		''' <summary>
		''' Declared Friend, unlike the Public members around it, so only code in this assembly can
		''' call it.
		''' </summary>
		Friend MustOverride Function CreateAdministrativeUser(user As GartaNia.Fundamentals.Model.Users.User) As Int32
		''' <summary>
		''' Called with only the two required strings, this searches with userGroupId 0,
		''' GroupSearchType.SearchInGroup, UserTypeFilter.All and UserStatusFilter.All. It loads no
		''' emails, phones or addresses, and passes searchHidden and skipFuzzinessSearch as False.
		''' </summary>
		Public MustOverride Function SearchLike(stringToSearch As String, recordIdString As String, Optional userGroupId As Integer = 0, Optional groupSearchType As GroupSearchType = GroupSearchType.SearchInGroup, Optional loadEmailAddresses As Boolean = False, Optional loadPhones As Boolean = False, Optional loadAddresses As Boolean = False, Optional userTypeFilter As UserTypeFilter = UserTypeFilter.All, Optional userStatusFilter As UserStatusFilter = UserStatusFilter.All, Optional searchHidden As Boolean = False, Optional skipFuzzinessSearch As Boolean = False) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Users.User)
		''' <summary>
		''' Unlike SearchLike, group ids come as one string. The include flags loadDisabledUsers and
		''' loadExternalUsers default to True, so leaving them out widens the result rather than
		''' narrowing it.
		''' </summary>
		Public MustOverride Function SearchLikeWithUserGroupIdList(stringToSearch As String, recordIdString As String, Optional userGroupIdList As String = "", Optional groupSearchType As GroupSearchType = GroupSearchType.SearchInGroup, Optional loadEmailAddresses As Boolean = False, Optional loadDisabledUsers As Boolean = True, Optional userTypeFilter As UserTypeFilter = UserTypeFilter.All, Optional loadExternalUsers As Boolean = True) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Users.User)
		Public MustOverride Function LoadUserId() As Int32
		''' <summary>
		''' User ids come as one string, following the same convention as LoadUsersByGroupIdList.
		''' </summary>
		Public MustOverride Function LoadUsersByUserIdList(userIdList As String) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Users.User)
		Public MustOverride Sub UpdateUserLanguage(userId As Int32, language As Int32, isDefinedBySetting As Boolean, userSaveSourceCaller As UserSaveSourceCaller)

        Public MustOverride Function LoadNeedsIndexing() As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Users.User)

        ''' <summary>
        ''' CallerSource and UserSaveSourceCaller have no defaults, so every save must state its
        ''' source; UpdateUserLanguage takes the same UserSaveSourceCaller.
        ''' </summary>
        Public MustOverride Function Save(user As GartaNia.Fundamentals.Model.Users.User, saveAllProperties As Boolean, callerSource As CallerSource, userSaveSourceCaller As UserSaveSourceCaller) As Int32
		Public MustOverride Function GetUserSubGroups(userId As Int32) As List(Of String)
        ''' <summary>
        ''' Only account, password and domain are required. checkEmailIfFailed,
        ''' allowTemporaryPassword, makeFailedLoginLog and makeAttemptCheck all default to False, so
        ''' each of those behaviours must be switched on explicitly.
        ''' </summary>
        Public MustOverride Function LoadByPassword(userAccount As String, Password As String, domain As String, Optional checkEmailIfFailed As Boolean = False, Optional allowTemporaryPassword As Boolean = False, Optional userIP As String = "", Optional osInfo As String = "", Optional makeFailedLoginLog As Boolean = False, Optional makeAttemptCheck As Boolean = False) As GartaNia.Fundamentals.Model.Users.User
        Public MustOverride Function ValidateEntraIdUser(accessToken As String) As String
        Public MustOverride Function SetPassword(userId As Int32, password As String, loginAction As Boolean) As Int32
		Public MustOverride Function PasswordHistory_AlreadyUsed(userId As Int32, password As String, shiftValue As Int32) As Boolean
		Public MustOverride Sub SetPasswordIsTemporary(userId As Int32, passwordIsTemporary As Boolean)
		Public MustOverride Sub SetHomeDirectory(userId As Int32, homeDirectory As String)
		Public MustOverride Sub SaveSID(userId As Int32, sid As String)
		Public MustOverride Sub SaveType(userid As Int32, userType As UserType)

        ''' <summary>
        ''' authCreated is a nullable Date, so callers can pass Nothing for it alongside the secret
        ''' key string.
        ''' </summary>
        Public MustOverride Sub SetAuthenticatorState(userid As Int32, authCreated As Date?, authSecretKey As String)

        Public MustOverride Function LoadBySID(sid As String) As GartaNia.Fundamentals.Model.Users.User

		Public MustOverride Function LoadAllowedViewObjectUsers(recordId As Int32, tableId As TableId) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Users.User)

		Public MustOverride Sub ClearSycronizedData()

		Public MustOverride Function ValidateAccount(userId As Int32, account As String, domain As String) As Boolean

		Public MustOverride Sub Delete(userId As Int32)

		Public MustOverride Function WebUsersExist() As Boolean
		''' <summary>
		''' Group ids are passed as one string, as in LoadUsersByGroupIdList.
		''' </summary>
		Public MustOverride Sub UpdateParentGroups(userId As Int32, groupIds As String)
		Public MustOverride Function GetUsersCount() As Int32

		Public MustOverride Sub SaveCpr(userId As Int32, cpr As String)
		''' <summary>
		''' logViewCpr has no default, so every caller must decide this flag explicitly.
		''' </summary>
		Public MustOverride Function LoadCpr(userId As Int32, logViewCpr As Boolean) As String

		Public MustOverride Function CheckCpr(userId As Int32, cpr As String) As Boolean
		Public MustOverride Function GetCurrentWebConnectionCount() As Int32
		Public MustOverride Function GetMaconomyUserIdByGartaniaUserId(gartaniaUserId As Int32) As Int32
        ''' <summary>
        ''' Returns bare Int32 values rather than User objects.
        ''' </summary>
        Public MustOverride Function LoadSubscribedToMobileAlerts() As GartaNiaObjectList(Of Int32)
		''' <summary>
		''' Keyed by Int32 with String values, the same shape as the (userId, playerId) pair that
		''' UserMobile.SavePlayerId accepts.
		''' </summary>
		Public MustOverride Function LoadPlayerIds() As GartaNiaDictionary(Of Int32, String)
		''' <summary>
		''' loadExternalUsers defaults to True, so a call with no arguments includes external users.
		''' </summary>
		Public MustOverride Function LoadRecentUsedUsers(Optional loadExternalUsers As Boolean = True) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Users.User)
		Public MustOverride Sub SaveRecentUsedUser(userId As Int32)
		Public MustOverride Sub SaveSigningType(signingType As Int32)
		Public MustOverride Sub SetLoginState(userId As Int32, blocked As Boolean)

		''' <summary>
		''' User ids go in as one string, and the result maps each Int32 key to its own list of
		''' Model.File objects.
		''' </summary>
		Public MustOverride Function GetDistributionArchiveLocations(userIdListString As String) As GartaNiaDictionary(Of Int32, GartaNiaObjectList(Of GartaNia.Fundamentals.Model.File))
        ''' <summary>
        ''' totalUsers is ByRef: the caller's variable receives the overall count, while the return
        ''' value holds a single page.
        ''' </summary>
        Public MustOverride Function LoadFromGroupByPageNumber(groupId As Integer, pageNumber As Integer, userTypeFilter As UserTypeFilter, userStatusFilter As UserStatusFilter, ByRef totalUsers As Integer) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Users.User)
        ''' <summary>
        ''' Uses the same ByRef totalUsers convention as LoadFromGroupByPageNumber.
        ''' </summary>
        Public MustOverride Function LoadByParentAndPageNumber(parentTypeId As Integer, pageNumber As Integer, ByRef totalUsers As Integer) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Users.User)
        Public MustOverride Function LoadSoonToExpire(numbersOfDayBeforeExpireList As String, maximumPasswordAge As Integer) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Users.User)
        Public MustOverride Function DeleteDisabled() As Integer
        Public MustOverride Function GetUserGuid(userId As Integer) As String
		Public MustOverride Function LoadAllEntraId() As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Users.User)
		Public MustOverride Function LoadByPrimaryEmail(email As String) As GartaNia.Fundamentals.Model.Users.User
#End Region
#End Region

	End Class
End Namespace

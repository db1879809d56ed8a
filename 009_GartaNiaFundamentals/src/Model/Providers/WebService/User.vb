' Carries out the user data operations of the base users provider by forwarding them to a remote
' service. Each operation that reaches the service builds a Provider.Request, adds named
' parameters and calls Execute on WebServiceProvider. A Job value picks the remote operation, and
' the method then turns the Provider.Response into its return type. Single users are rebuilt with
' Model.Users.User.FromXml, user lists with GartaNiaObjectList.FromXmlString, and scalar results
' come from the response's string form through Visual Basic's implicit conversions. A response
' flagged ServerReturnedNull is mapped per method to Nothing, False, True, 0, an empty string or
' an empty dictionary. The Sub members discard the response, and the class holds no state of its
' own beyond the provider given to the base constructor.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Service
Imports GartaNia.Fundamentals.WebService

Namespace Model.Providers.WebService
    Public Class User
        Inherits Providers.Users.User

        ''' <summary>
        ''' The provider is handed to the base class, which exposes it as Me.Provider; every remote
        ''' call in this class goes through that same instance via WebServiceProvider.
        ''' </summary>
        Public Sub New(ByVal provider As Model.Provider)
            MyBase.New(provider)
        End Sub

        ''' <summary>
        ''' Returns the base provider as this namespace's Provider type, the one that offers Execute
        ''' and the nested Request and Response types. The object given to the constructor must
        ''' therefore be of that type for the remote calls to work.
        ''' </summary>
        Public ReadOnly Property WebServiceProvider As Provider
            Get
                Return Me.Provider
            End Get
        End Property

        Friend Overrides Function CreateAdministrativeUser(ByVal user As Model.Users.User) As Integer
            Throw New Exception("WebService provider for the method is not implemented")
        End Function

        ''' <summary>
        ''' Looks up one user by id; the two flags are sent to the service as named parameters, so
        ''' any logging or conversation loading happens on the remote side.
        ''' </summary>
        Public Overrides Function LoadById(ByVal userId As Integer, Optional ByVal logAction As Boolean = False, Optional ByVal loadConversations As Boolean = False) As Model.Users.User
            Dim request As New Provider.Request
            request.Parameters.Add("userId", userId)
            request.Parameters.Add("logAction", logAction)
            request.Parameters.Add("loadConversations", loadConversations)

            ' Execute sends the request under the User_LoadById job and blocks until the reply
            ' arrives; the reply is examined only after this returns.
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.User_LoadById, request)
            ' A null reply from the server means no user matched, and it is surfaced to the caller
            ' as Nothing rather than as an exception.
            If response.ServerReturnedNull Then
                Return Nothing
            Else
                ' Single-user results are rebuilt from the reply's XML element and get the whole
                ' provider (Me.Provider), whereas the list loaders below get Me.Provider.User.
                Return Model.Users.User.FromXml(Me.Provider, response.ToXmlElement())
            End If
        End Function

        ''' <summary>
        ''' The id list arrives as one string and is sent unchanged, so its format is whatever the
        ''' remote operation parses.
        ''' </summary>
        Public Overrides Function LoadUsersByUserIdList(ByVal userIdList As String) As GartaNiaObjectList(Of Model.Users.User)
            Dim request As New Provider.Request
            request.Parameters.Add("userIdList", userIdList)

            Dim response As Provider.Response = WebServiceProvider.Execute(Job.User_LoadUsersByUserIdList, request)
            If response.ServerReturnedNull Then
                Return Nothing
            Else
                ' The reply's string form is treated as the XML of a user list, and the users
                ' provider is passed so each entry can be built as a Model.Users.User.
                Return GartaNiaObjectList(Of Model.Users.User).FromXmlString(Me.Provider.User, response.ToString)
            End If
        End Function

        ''' <summary>
        ''' Sends an empty request; the Job value alone decides which users come back, and this
        ''' pattern repeats for the other parameterless loaders below.
        ''' </summary>
        Public Overrides Function LoadAll() As GartaNiaObjectList(Of Model.Users.User)
            Dim request As New Provider.Request
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.User_LoadAll, request)
            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Return GartaNiaObjectList(Of Model.Users.User).FromXmlString(Me.Provider.User, response.ToString)
            End If
        End Function

        ''' <summary>
        ''' Same parameterless pattern as LoadAll, differing only in the job sent, so the remote
        ''' side alone decides which users qualify for substitution.
        ''' </summary>
        Public Overrides Function LoadAllForSubstitution() As GartaNiaObjectList(Of Model.Users.User)
            Dim request As New Provider.Request
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.User_LoadAllForSubstitution, request)
            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Return GartaNiaObjectList(Of Model.Users.User).FromXmlString(Me.Provider.User, response.ToString)
            End If
        End Function

        ''' <summary>
        ''' Parameterless load whose filtering is done entirely by the remote job.
        ''' </summary>
        Public Overrides Function LoadWebUsers() As GartaNiaObjectList(Of Model.Users.User)
            Dim request As New Provider.Request

            Dim response As Provider.Response = WebServiceProvider.Execute(Job.User_LoadWebUsers, request)
            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Return GartaNiaObjectList(Of Model.Users.User).FromXmlString(Me.Provider.User, response.ToString)
            End If
        End Function


        ''' <summary>
        ''' Parameterless load; the job selects users marked as web users, which the remote side may
        ''' distinguish from the set returned by LoadWebUsers.
        ''' </summary>
        Public Overrides Function LoadMarkedAsWebUsers() As GartaNiaObjectList(Of Model.Users.User)
            Dim request As New Provider.Request

            Dim response As Provider.Response = WebServiceProvider.Execute(Job.User_LoadMarkedAsWebUsers, request)
            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Return GartaNiaObjectList(Of Model.Users.User).FromXmlString(Me.Provider.User, response.ToString)
            End If
        End Function

        ''' <summary>
        ''' Parameterless load of the users the remote job treats as disabled; a null reply becomes
        ''' Nothing, not an empty list.
        ''' </summary>
        Public Overrides Function LoadDisabled() As GartaNiaObjectList(Of Model.Users.User)
            Dim request As New Provider.Request

            Dim response As Provider.Response = WebServiceProvider.Execute(Job.User_LoadDisabled, request)
            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Return GartaNiaObjectList(Of Model.Users.User).FromXmlString(Me.Provider.User, response.ToString)
            End If
        End Function

        ''' <summary>
        ''' Parameterless load of users the remote job treats as blocked.
        ''' </summary>
        Public Overrides Function LoadBlocked() As GartaNiaObjectList(Of Model.Users.User)
            Dim request As New Provider.Request

            Dim response As Provider.Response = WebServiceProvider.Execute(Job.User_LoadBlocked, request)
            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Return GartaNiaObjectList(Of Model.Users.User).FromXmlString(Me.Provider.User, response.ToString)
            End If
        End Function
        ''' <summary>
        ''' Parameterless load of users the remote job treats as hidden.
        ''' </summary>
        Public Overrides Function LoadHidden() As GartaNiaObjectList(Of Model.Users.User)
            Dim request As New Provider.Request

            Dim response As Provider.Response = WebServiceProvider.Execute(Job.User_LoadHidden, request)
            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Return GartaNiaObjectList(Of Model.Users.User).FromXmlString(Me.Provider.User, response.ToString)
            End If
        End Function

        ''' <summary>
        ''' Both the group id and the e-mail flag are sent; the Boolean travels as a named parameter
        ''' value and is not converted to text here.
        ''' </summary>
        Public Overrides Function LoadUsersByGroupId(ByVal groupId As Integer, ByVal loadEmailAddress As Boolean) As GartaNiaObjectList(Of Model.Users.User)
            Dim request As New Provider.Request
            request.Parameters.Add("groupId", groupId)
            request.Parameters.Add("loadEmailAddress", loadEmailAddress)

            Dim response As Provider.Response = WebServiceProvider.Execute(Job.User_LoadUsersByGroupId, request)
            If response.ServerReturnedNull Then
                Return Nothing
            Else
                ' The freshly created list is replaced on the next line by the parsed result, so
                ' what the caller receives is exactly the object FromXmlString returns.
                Dim users As New GartaNiaObjectList(Of Model.Users.User)
                users = GartaNiaObjectList(Of Model.Users.User).FromXmlString(Me.Provider.User, response.ToString)
                Return users
            End If
        End Function

        ''' <summary>
        ''' The group ids travel as one string, and the filter enum is added directly as a value;
        ''' UpdateUserLanguage and Save instead send their enums as integer text.
        ''' </summary>
        Public Overrides Function LoadUsersByGroupIdList(ByVal groupIdList As String, ByVal userTypeFilter As UserTypeFilter) As GartaNiaObjectList(Of Model.Users.User)
            Dim request As New Provider.Request
            request.Parameters.Add("groupIdList", groupIdList)
            request.Parameters.Add("userTypeFilter", userTypeFilter)

            Dim response As Provider.Response = WebServiceProvider.Execute(Job.User_LoadUsersByGroupIdList, request)
            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Dim users As New GartaNiaObjectList(Of Model.Users.User)
                users = GartaNiaObjectList(Of Model.Users.User).FromXmlString(Me.Provider.User, response.ToString)
                Return users
            End If
        End Function

        ''' <summary>
        ''' Sends just the group id; compared with LoadUsersByGroupId, no e-mail flag is included,
        ''' so any such detail is left to the remote default.
        ''' </summary>
        Public Overrides Function LoadByGroupId(ByVal groupId As Integer) As GartaNiaObjectList(Of Model.Users.User)
            Dim request As New Provider.Request
            request.Parameters.Add("groupId", groupId)

            Dim response As Provider.Response = WebServiceProvider.Execute(Job.User_LoadByGroupId, request)
            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Dim users As New GartaNiaObjectList(Of Model.Users.User)
                users = GartaNiaObjectList(Of Model.Users.User).FromXmlString(Me.Provider.User, response.ToString)
                Return users
            End If
        End Function

        ''' <summary>
        ''' Parameterless load of users the remote job treats as active.
        ''' </summary>
        Public Overrides Function LoadActive() As GartaNiaObjectList(Of Model.Users.User)
            Dim request As New Provider.Request

            Dim response As Provider.Response = WebServiceProvider.Execute(Job.User_LoadActive, request)
            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Return GartaNiaObjectList(Of Model.Users.User).FromXmlString(Me.Provider.User, response.ToString)
            End If
        End Function

        ''' <summary>
        ''' Each search option is forwarded as a named parameter with no local filtering. Because
        ''' userGroupId is an Integer whose optional default is Nothing, omitting it sends 0.
        ''' </summary>
        Public Overrides Function SearchLike(ByVal stringToSearch As String, ByVal recordIdString As String,
                                             Optional ByVal userGroupId As Integer = Nothing,
                                             Optional ByVal groupSearchType As GroupSearchType = GroupSearchType.SearchInGroup,
                                             Optional loadEmailAddresses As Boolean = False,
                                             Optional loadPhones As Boolean = False,
                                             Optional loadAddresses As Boolean = False,
                                             Optional userTypeFilter As UserTypeFilter = UserTypeFilter.All,
                                             Optional ByVal userStatusFilter As UserStatusFilter = UserStatusFilter.All,
                                             Optional ByVal searchHidden As Boolean = False,
                                             Optional ByVal skipFuzzinessSearch As Boolean = False) As GartaNiaObjectList(Of Model.Users.User)

            ' The defaults on the signature decide what is sent when the caller omits them, e.g. a
            ' call with only the search text sends SearchInGroup, All, All and False for every
            ' Boolean flag.
            Dim request As New Provider.Request
            request.Parameters.Add("stringToSearch", stringToSearch)
            request.Parameters.Add("userGroupId", userGroupId)
            request.Parameters.Add("groupSearchType", groupSearchType)
            request.Parameters.Add("loadEmailAddresses", loadEmailAddresses)
            request.Parameters.Add("loadPhones", loadPhones)
            request.Parameters.Add("loadAddresses", loadAddresses)
            request.Parameters.Add("userTypeFilter", userTypeFilter)
            request.Parameters.Add("userStatusFilter", userStatusFilter)
            request.Parameters.Add("searchHidden", searchHidden)
            request.Parameters.Add("skipFuzzinessSearch", skipFuzzinessSearch)

            ' This search uses the User_SearchLikeBtnStringAndIsFileAccess job; the list variant
            ' below uses a separate job keyed on a group id list.
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.User_SearchLikeBtnStringAndIsFileAccess, request)
            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Dim users As New GartaNiaObjectList(Of Model.Users.User)
                users = GartaNiaObjectList(Of Model.Users.User).FromXmlString(Me.Provider.User, response.ToString)
                Return users
            End If
        End Function

        ''' <summary>
        ''' Group-list variant of SearchLike. Its Boolean defaults differ: loadDisabledUsers and
        ''' loadExternalUsers default to True, so an omitted argument widens the search rather than
        ''' narrowing it.
        ''' </summary>
        Public Overrides Function SearchLikeWithUserGroupIdList(
            ByVal stringToSearch As String,
            ByVal recordIdString As String,
            Optional ByVal userGroupIdList As String = "",
            Optional ByVal groupSearchType As GroupSearchType = GartaNia.Fundamentals.Enums.GroupSearchType.SearchInGroup,
            Optional ByVal loadEmailAddresses As Boolean = False,
            Optional ByVal loadDisabledUsers As Boolean = True,
            Optional ByVal userTypeFilter As UserTypeFilter = UserTypeFilter.All,
            Optional ByVal loadExternalUsers As Boolean = True) As GartaNiaObjectList(Of Model.Users.User)

            Dim request As New Provider.Request
            request.Parameters.Add("stringToSearch", stringToSearch)
            ' An omitted group list is sent as an empty string, not skipped, so the remote
            ' operation always receives this parameter.
            request.Parameters.Add("userGroupIdList", userGroupIdList)
            request.Parameters.Add("groupSearchType", groupSearchType)
            request.Parameters.Add("loadEmailAddresses", loadEmailAddresses)
            request.Parameters.Add("loadDisabledUsers", loadDisabledUsers)
            request.Parameters.Add("userTypeFilter", userTypeFilter)
            request.Parameters.Add("loadExternalUsers", loadExternalUsers)

            Dim response As Provider.Response = WebServiceProvider.Execute(Job.User_SearchLikeBtnStringAndIsFileAccessByUserGroupIdList, request)
            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Dim users As New GartaNiaObjectList(Of Model.Users.User)
                users = GartaNiaObjectList(Of Model.Users.User).FromXmlString(Me.Provider.User, response.ToString)
                Return users
            End If
        End Function

        ''' <summary>
        ''' Fire-and-forget update; the response is assigned but never read, so a remote failure
        ''' shows here only if Execute itself throws.
        ''' </summary>
        Public Overrides Sub UpdateUserLanguage(userId As Integer, language As Integer, isDefinedBySetting As Boolean, userSaveSourceCaller As UserSaveSourceCaller)
            Dim request As New Provider.Request
            request.Parameters.Add("userId", userId)
            request.Parameters.Add("language", language)
            request.Parameters.Add("isDefinedBySetting", isDefinedBySetting)
            ' The enum is sent as the text of its underlying integer, e.g. a member whose value is
            ' 2 travels as "2".
            request.Parameters.Add("userSaveSourceCaller", CInt(userSaveSourceCaller).ToString)

            Dim response As Provider.Response = WebServiceProvider.Execute(Job.User_UpdateUserLanguage, request)
        End Sub

        ''' <summary>
        ''' Saves a user by sending its full XML serialization together with the saveAll flag and
        ''' the two caller enums as integer text.
        ''' </summary>
        Public Overrides Function Save(ByVal user As Model.Users.User, ByVal saveAllProperties As Boolean, callerSource As CallerSource, userSaveSourceCaller As UserSaveSourceCaller) As Integer
            Dim request As New Provider.Request
            ' The whole user object is serialized with ToXmlString, so the remote side receives
            ' every property even when saveAllProperties is False and decides itself what to
            ' persist.
            request.Parameters.Add("user", user.ToXmlString())
            request.Parameters.Add("saveAll", saveAllProperties)
            request.Parameters.Add("callerSource", CInt(callerSource).ToString)
            request.Parameters.Add("userSaveSourceCaller", CInt(userSaveSourceCaller).ToString)

            Dim response As Provider.Response = WebServiceProvider.Execute(Job.User_Save, request)
            ' There is no ServerReturnedNull check; the reply's text is converted implicitly to
            ' Integer, so the service must answer with numeric text such as "57" for this to
            ' return 57.
            Return response.ToString
        End Function

        ''' <summary>
        ''' Sends the ids as one comma-separated string; the service decides per user whether it is
        ''' hidden or unhidden.
        ''' </summary>
        Public Overrides Sub HideUnhide(ByVal userIds As IEnumerable(Of Integer))
            Dim request As New Provider.Request
            ' Each id is turned into text and joined with commas, e.g. {3, 7, 12} becomes "3,7,12"
            ' and an empty sequence becomes an empty string.
            request.Parameters.Add("userIds", String.Join(",", userIds.Select(Function(id) id.ToString).ToArray()))
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.User_HideUnhide, request)
        End Sub

        Public Overrides Function GetUserSubGroups(ByVal userId As Integer) As List(Of String)
            Dim request As New Provider.Request
            request.Parameters.Add("userId", userId)
            ' The job name speaks of group ids for a user; the reply is plain comma-separated text
            ' rather than XML.
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.User_GetGroupIdsForUser, request)

            ' The response is a string with UserGroupIds seperated with comma (,)
            ' We must parse it to get the UserGroupIds as List(Of String)
            Dim subGroups As New List(Of String)
            ' A Nothing response or empty text yields an empty list rather than Nothing.
            ' ServerReturnedNull is not consulted here, only the string form.
            If response IsNot Nothing AndAlso Not String.IsNullOrEmpty(response.ToString) Then
                ' Splitting keeps the pieces as they are, without trimming or dropping empties,
                ' e.g. "4,9" gives {"4","9"} and "4,,9" gives {"4","","9"}.
                Dim groups = response.ToString.Split(",")
                For Each group In groups
                    subGroups.Add(group)
                Next
            End If

            Return subGroups
        End Function

        ''' <summary>
        ''' Looks up one user by account name alone; for the same name with a domain, see
        ''' LoadByAccountAndDomain.
        ''' </summary>
        Public Overrides Function LoadByAccount(ByVal userAccount As String) As Model.Users.User
            Dim request As New Provider.Request
            request.Parameters.Add("userAccount", userAccount)
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.User_LoadByAccount, request)
            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Return Model.Users.User.FromXml(Me.Provider, response.ToXmlElement())
            End If
        End Function

        ''' <summary>
        ''' Returns every user the service matches to the account name as a list, where
        ''' LoadByAccount returns at most one user.
        ''' </summary>
        Public Overrides Function LoadAllByAccount(ByVal userAccount As String) As GartaNiaObjectList(Of Model.Users.User)
            Dim request As New Provider.Request
            request.Parameters.Add("userAccount", userAccount)
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.User_LoadAllByAccount, request)
            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Return GartaNiaObjectList(Of Model.Users.User).FromXmlString(Me.Provider.User, response.ToString)
            End If
        End Function

        ''' <summary>
        ''' Account and domain travel as separate parameters and together pick a single user; a null
        ''' reply becomes Nothing.
        ''' </summary>
        Public Overrides Function LoadByAccountAndDomain(ByVal account As String, ByVal domain As String) As Model.Users.User
            Dim request As New Provider.Request
            request.Parameters.Add("account", account)
            request.Parameters.Add("domain", domain)
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.User_Model_LoadByAccountAndDomain, request)
            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Return Model.Users.User.FromXml(Me.Provider, response.ToXmlElement())
            End If
        End Function

        ''' <summary>
        ''' Single-user lookup keyed on the nemIdPid string, forwarded unchanged.
        ''' </summary>
        Public Overrides Function LoadByNemIdPid(ByVal nemIdPid As String) As Model.Users.User
            Dim request As New Provider.Request
            request.Parameters.Add("nemIdPid", nemIdPid)
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.User_LoadByNemIdPid, request)
            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Return Model.Users.User.FromXml(Me.Provider, response.ToXmlElement())
            End If
        End Function

        ''' <summary>
        ''' Single-user lookup keyed on the cpr string, forwarded unchanged.
        ''' </summary>
        Public Overrides Function LoadByCpr(ByVal cpr As String) As Model.Users.User
            Dim request As New Provider.Request
            request.Parameters.Add("cpr", cpr)
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.User_LoadByCpr, request)
            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Return Model.Users.User.FromXml(Me.Provider, response.ToXmlElement())
            End If
        End Function

        ''' <summary>
        ''' Sends the credentials and all login options to the service. Verifying the password,
        ''' logging failed attempts and checking attempts happen remotely; a null reply, returned as
        ''' Nothing, is the non-match signal.
        ''' </summary>
        Public Overrides Function LoadByPassword(ByVal userAccount As String, ByVal password As String, ByVal domain As String,
                                        Optional ByVal checkEmailIfFailed As Boolean = False,
                                        Optional ByVal allowTemporaryPassword As Boolean = False,
                                        Optional ByVal userIP As String = "",
                                        Optional ByVal osInfo As String = "",
                                        Optional ByVal makeFailedLoginLog As Boolean = False,
                                        Optional ByVal makeAttemptCheck As Boolean = False) As Model.Users.User
            Dim request As New Provider.Request
            request.Parameters.Add("userAccount", userAccount)
            request.Parameters.Add("password", password)
            request.Parameters.Add("domain", domain)
            ' The userIP argument is sent under the parameter name "ipAddress", so that key, not
            ' the argument name, is what the remote side reads.
            request.Parameters.Add("ipAddress", userIP)
            request.Parameters.Add("osInfo", osInfo)
            request.Parameters.Add("makeFailedLoginLog", makeFailedLoginLog)
            request.Parameters.Add("makeAttemptCheck", makeAttemptCheck)
            request.Parameters.Add("checkEmailIfFailed", checkEmailIfFailed)
            request.Parameters.Add("allowTemporaryPassword", allowTemporaryPassword)
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.User_LoadByAccountAndDomainAndPassword, request)

            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Return Model.Users.User.FromXml(Me.Provider, response.ToXmlElement())
            End If
        End Function

        ''' <summary>
        ''' Sends the access token for remote validation and returns the reply text unchanged, or
        ''' Nothing when the server returned null.
        ''' </summary>
        Public Overrides Function ValidateEntraIdUser(ByVal accessToken As String) As String
            Dim request As New Provider.Request
            request.Parameters.Add("accessToken", accessToken)
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.User_ValidateEntraIdUser, request)

            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Return response.ToString
            End If
        End Function

        ''' <summary>
        ''' The password is sent as given; the reply text is converted implicitly to the Integer
        ''' result, so it must be numeric.
        ''' </summary>
        Public Overrides Function SetPassword(ByVal userId As Integer, ByVal password As String, ByVal loginAction As Boolean) As Integer
            Dim request As New Provider.Request
            request.Parameters.Add("userId", userId)
            request.Parameters.Add("password", password)
            request.Parameters.Add("loginAction", loginAction)
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.User_SetPassword, request)
            Return response.ToString
        End Function

        ''' <summary>
        ''' The reply text becomes the Boolean result through implicit conversion, which accepts
        ''' "True"/"False" and also numeric text, where "0" gives False and any other number gives
        ''' True.
        ''' </summary>
        Public Overrides Function PasswordHistory_AlreadyUsed(ByVal userId As Integer, ByVal password As String, ByVal shiftValue As Integer) As Boolean
            Dim request As New Provider.Request
            request.Parameters.Add("userId", userId)
            request.Parameters.Add("password", password)
            request.Parameters.Add("shiftValue", shiftValue)
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.User_PasswordHistory_AlreadyUsed, request)
            Return response.ToString
        End Function

        ''' <summary>
        ''' Fire-and-forget; the response is not examined.
        ''' </summary>
        Public Overrides Sub SetPasswordIsTemporary(ByVal userId As Integer, ByVal passwordIsTemporary As Boolean)
            Dim request As New Provider.Request
            request.Parameters.Add("userId", userId)
            request.Parameters.Add("passwordIsTemporary", passwordIsTemporary)
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.User_SetPasswordIsTemporary, request)
        End Sub

        ''' <summary>
        ''' Sends the new home directory path unchanged; the response is not examined.
        ''' </summary>
        Public Overrides Sub SetHomeDirectory(ByVal userId As Integer, ByVal homeDirectory As String)
            Dim request As New Provider.Request
            request.Parameters.Add("userId", userId)
            request.Parameters.Add("homeDirectory", homeDirectory)
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.User_SetHomeDirectory, request)
        End Sub

        ''' <summary>
        ''' Loads the users allowed to view one record; record id and table id together identify the
        ''' object, and the TableId enum is added directly.
        ''' </summary>
        Public Overrides Function LoadAllowedViewObjectUsers(ByVal recordId As Integer, ByVal tableId As TableId) As GartaNiaObjectList(Of Model.Users.User)
            Dim request As New Provider.Request
            request.Parameters.Add("recordId", recordId)
            request.Parameters.Add("tableId", tableId)
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.User_LoadAllowedViewObjectUsers, request)
            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Return GartaNiaObjectList(Of Model.Users.User).FromXmlString(Me.Provider.User, response.ToString)
            End If
        End Function

        ''' <summary>
        ''' Sends an empty request under the User_ClearSynchronizedData job; nothing is returned or
        ''' checked.
        ''' </summary>
        Public Overrides Sub ClearSycronizedData()
            Dim request As New Provider.Request
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.User_ClearSynchronizedData, request)
        End Sub

        ''' <summary>
        ''' A null reply is read as False. Otherwise the reply text becomes the Boolean result
        ''' through implicit conversion, as in PasswordHistory_AlreadyUsed.
        ''' </summary>
        Public Overrides Function ValidateAccount(ByVal userId As Integer, ByVal account As String, ByVal domain As String) As Boolean
            Dim request As New Provider.Request
            request.Parameters.Add("userId", userId)
            request.Parameters.Add("account", account)
            request.Parameters.Add("domain", domain)
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.User_ValidateAccount, request)
            If response.ServerReturnedNull Then
                Return False
            Else
                Return response.ToString
            End If
        End Function

        ''' <summary>
        ''' Deletes on the remote side only; no local cache or list is touched here.
        ''' </summary>
        Public Overrides Sub Delete(ByVal userId As Integer)
            Dim request As New Provider.Request
            request.Parameters.Add("userId", userId)
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.User_Delete, request)
        End Sub

        ''' <summary>
        ''' Single-user lookup keyed on the sid string; a null reply becomes Nothing.
        ''' </summary>
        Public Overrides Function LoadBySID(ByVal sid As String) As Model.Users.User
            Dim request As New Provider.Request
            request.Parameters.Add("sid", sid)
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.User_LoadBySID, request)
            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Return Model.Users.User.FromXml(Me.Provider, response.ToXmlElement())
            End If
        End Function

        ''' <summary>
        ''' Stores the sid for the given user remotely; the response is not examined.
        ''' </summary>
        Public Overrides Sub SaveSID(ByVal userId As Integer, ByVal sid As String)
            Dim request As New Provider.Request
            request.Parameters.Add("userId", userId)
            request.Parameters.Add("sid", sid)
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.User_SaveSID, request)
        End Sub

        ''' <summary>
        ''' The lower-case userid argument is sent under the key "userId", and the UserType enum is
        ''' added directly.
        ''' </summary>
        Public Overrides Sub SaveType(ByVal userid As Integer, ByVal userType As UserType)
            Dim request As New Provider.Request
            request.Parameters.Add("userId", userid)
            request.Parameters.Add("userType", userType)
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.User_SaveType, request)
        End Sub

        ''' <summary>
        ''' A null reply is read as False, meaning no web users; otherwise the reply text is
        ''' converted to Boolean.
        ''' </summary>
        Public Overrides Function WebUsersExist() As Boolean
            Dim request As New Provider.Request
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.User_WebUsersExist, request)
            If response.ServerReturnedNull Then
                Return False
            Else
                Return response.ToString
            End If
        End Function

        ''' <summary>
        ''' The group ids travel as one string in whatever format the remote job expects; nothing is
        ''' split or checked here.
        ''' </summary>
        Public Overrides Sub UpdateParentGroups(ByVal userId As Integer, ByVal groupIds As String)
            Dim request As New Provider.Request
            request.Parameters.Add("userId", userId)
            request.Parameters.Add("groupIds", groupIds)
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.User_UpdateParentGroups, request)
        End Sub

        ''' <summary>
        ''' No null check; the reply text is converted implicitly to Integer, so a reply of "120"
        ''' returns 120.
        ''' </summary>
        Public Overrides Function GetUsersCount() As Integer
            Dim request As New Provider.Request
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.User_GetUsersCount, request)
            Return response.ToString
        End Function

        ''' <summary>
        ''' Stores the cpr string for the user remotely; the response is not examined.
        ''' </summary>
        Public Overrides Sub SaveCpr(ByVal userId As Integer, ByVal cpr As String)
            Dim request As New Provider.Request
            request.Parameters.Add("userId", userId)
            request.Parameters.Add("cpr", cpr)

            Dim response As Provider.Response = WebServiceProvider.Execute(Job.User_SaveCpr, request)
        End Sub

        ''' <summary>
        ''' This function will load the CPR of the user.
        ''' </summary>
        ''' <param name="userId">The id of the user to load the CPR of.</param>
        ''' <param name="logViewCpr">Indicates whether or not the viewing of the CPR should be logged.</param>
        ''' <returns>The CPR of the user.</returns>
        Public Overrides Function LoadCpr(ByVal userId As Integer, ByVal logViewCpr As Boolean) As String
            ' The reply's text is returned as is, with no ServerReturnedNull check.
            Dim request As New Provider.Request
            request.Parameters.Add("userId", userId)
            request.Parameters.Add("logViewCpr", logViewCpr)

            Dim response As Provider.Response = WebServiceProvider.Execute(Job.User_LoadCpr, request)
            Return response.ToString
        End Function

        ''' <summary>
        ''' A null reply is read as True, the opposite default to ValidateAccount. A caller
        ''' therefore cannot tell a positive match from a null reply.
        ''' </summary>
        Public Overrides Function CheckCpr(ByVal userId As Integer, ByVal cpr As String) As Boolean
            Dim request As New Provider.Request
            request.Parameters.Add("userId", userId)
            request.Parameters.Add("cpr", cpr)

            Dim response As Provider.Response = WebServiceProvider.Execute(Job.User_CheckCpr, request)
            If response.ServerReturnedNull Then
                Return True
            Else
                Return response.ToString
            End If
        End Function

        ''' <summary>
        ''' Uses a Connection job rather than a User job; a null reply counts as 0 connections,
        ''' otherwise the text is converted to Integer.
        ''' </summary>
        Public Overrides Function GetCurrentWebConnectionCount() As Integer
            Dim request As New Provider.Request
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.Connection_GetCurrentWebConnectionCount, request)
            If response.ServerReturnedNull Then
                Return 0
            Else
                Return response.ToString
            End If
        End Function

        ''' <summary>
        ''' The access relation enum is added directly as a parameter, and the service decides which
        ''' users match it.
        ''' </summary>
        Public Overrides Function LoadUsersByAccessRelation(ByVal accessRelation As UserAccessRelation) As GartaNiaObjectList(Of Model.Users.User)
            Dim request As New Provider.Request
            request.Parameters.Add("accessRelation", accessRelation)
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.User_LoadUsersByAccessRelation, request)
            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Return GartaNiaObjectList(Of Model.Users.User).FromXmlString(Me.Provider.User, response.ToString)
            End If
        End Function

        ''' <summary>
        ''' Parameterless load of users with client access, as decided by the remote job.
        ''' </summary>
        Public Overrides Function LoadWithAccessClient() As GartaNiaObjectList(Of Model.Users.User)
            Dim request As New Provider.Request
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.User_LoadWithAccessClient, request)
            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Return GartaNiaObjectList(Of Model.Users.User).FromXmlString(Me.Provider.User, response.ToString)
            End If
        End Function

        ''' <summary>
        ''' Parameterless load of users with portal access, as decided by the remote job.
        ''' </summary>
        Public Overrides Function LoadWithAccessPortal() As GartaNiaObjectList(Of Model.Users.User)
            Dim request As New Provider.Request
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.User_LoadWithAccessPortal, request)
            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Return GartaNiaObjectList(Of Model.Users.User).FromXmlString(Me.Provider.User, response.ToString)
            End If
        End Function

        ''' <summary>
        ''' Parameterless load of users with mobile access, as decided by the remote job.
        ''' </summary>
        Public Overrides Function LoadWithAccessMobile() As GartaNiaObjectList(Of Model.Users.User)
            Dim request As New Provider.Request
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.User_LoadWithAccessMobile, request)
            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Return GartaNiaObjectList(Of Model.Users.User).FromXmlString(Me.Provider.User, response.ToString)
            End If
        End Function

        ''' <summary>
        ''' Maps this system's user id to another id held remotely; a null reply gives 0, otherwise
        ''' the text is converted to Integer.
        ''' </summary>
        Public Overrides Function GetMaconomyUserIdByGartaniaUserId(gartaniaUserId As Integer) As Integer
            Dim request As New Provider.Request
            request.Parameters.Add("gartaniaUserId", gartaniaUserId)

            Dim response As Provider.Response = WebServiceProvider.Execute(Job.User_GetMaconomyUserIdByGartaniaUserId, request)
            If response.ServerReturnedNull Then
                Return 0
            Else
                Return response.ToString
            End If
        End Function

        ''' <summary>
        ''' The reply holds plain integers, not users, so FromXmlString is called without a provider
        ''' argument.
        ''' </summary>
        Public Overrides Function LoadSubscribedToMobileAlerts() As GartaNiaObjectList(Of Integer)
            Dim request As New Provider.Request
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.User_LoadSubscribedToMobileAlerts, request)
            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Return GartaNiaObjectList(Of Integer).FromXmlString(response.ToString)
            End If
        End Function

        ''' <summary>
        ''' The reply is parsed with FromXmlStringNew into an Integer-to-String dictionary; a null
        ''' reply gives Nothing.
        ''' </summary>
        Public Overrides Function LoadPlayerIds() As GartaNiaDictionary(Of Integer, String)
            Dim request As New Provider.Request
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.User_LoadPlayerIds, request)

            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Return GartaNiaDictionary(Of Integer, String).FromXmlStringNew(response.ToString)
            End If
        End Function
        ''' <summary>
        ''' loadExternalUsers defaults to True, so omitting it includes external users in the recent
        ''' list.
        ''' </summary>
        Public Overrides Function LoadRecentUsedUsers(Optional loadExternalUsers As Boolean = True) As GartaNiaObjectList(Of Model.Users.User)
            Dim request As New Provider.Request
            request.Parameters.Add("loadExternalUsers", loadExternalUsers)
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.User_LoadRecentUsedUsers, request)
            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Return GartaNiaObjectList(Of Model.Users.User).FromXmlString(Me.Provider.User, response.ToString)
            End If
        End Function

        ''' <summary>
        ''' Records a recent use of the given user remotely. No current-user id is sent, so the
        ''' remote side must know which user is calling.
        ''' </summary>
        Public Overrides Sub SaveRecentUsedUser(userId As Integer)
            Dim request As New Provider.Request
            request.Parameters.Add("userId", userId)

            Dim response As Provider.Response = WebServiceProvider.Execute(Job.User_SaveRecentUsedUser, request)
        End Sub

        ''' <summary>
        ''' Only the signing type is sent, with no user id; the remote side decides whose setting is
        ''' stored.
        ''' </summary>
        Public Overrides Sub SaveSigningType(signingType As Integer)
            Dim request As New Provider.Request
            request.Parameters.Add("signingType", signingType)

            Dim response As Provider.Response = WebServiceProvider.Execute(Job.User_SaveSigningType, request)
        End Sub

        ''' <summary>
        ''' The blocked flag carries the new login state; False is sent as well, so this one call
        ''' both blocks and unblocks.
        ''' </summary>
        Public Overrides Sub SetLoginState(userId As Integer, blocked As Boolean)
            Dim request As New Provider.Request
            request.Parameters.Add("userId", userId)
            request.Parameters.Add("blocked", blocked)

            Dim response As Provider.Response = WebServiceProvider.Execute(Job.User_SetLoginState, request)
        End Sub

        ''' <summary>
        ''' Returns each user id with its archive location files. A null reply gives an empty
        ''' dictionary, never Nothing, so callers can iterate the result without a null check.
        ''' </summary>
        Public Overrides Function GetDistributionArchiveLocations(userIdListString As String) As GartaNiaDictionary(Of Integer, GartaNiaObjectList(Of Model.File))
            Dim request As New Provider.Request
            ' The argument is sent under the key "userListString", not under its own name.
            request.Parameters.Add("userListString", userIdListString)

            Dim response As Provider.Response = WebServiceProvider.Execute(Job.User_GetDistributionArchiveLocations, request)

            If response.ServerReturnedNull Then
                Return New GartaNiaDictionary(Of Integer, GartaNiaObjectList(Of Model.File))
            Else
                Dim distributionArchiveLocationDictionary As GartaNiaDictionary(Of Integer, String)
                Dim originalArchiveLocationDictionary As New GartaNiaDictionary(Of Integer, GartaNiaObjectList(Of Model.File))

                ' The reply is first read as user id to XML text; each text value is parsed
                ' separately in the loop below.
                distributionArchiveLocationDictionary = GartaNiaDictionary(Of Integer, String).FromXmlStringNew(response.ToString)

                If distributionArchiveLocationDictionary IsNot Nothing AndAlso distributionArchiveLocationDictionary.Count > 0 Then
                    For Each key As Integer In distributionArchiveLocationDictionary.Keys
                        If Not originalArchiveLocationDictionary.ContainsKey(key) Then
                            Dim archiveLocationList As GartaNiaObjectList(Of Model.File)
                            ' Each value is parsed as a file list through the file provider
                            ' (Me.Provider.File), not the user provider.
                            archiveLocationList = GartaNiaObjectList(Of Model.File).FromXmlString(Me.Provider.File, distributionArchiveLocationDictionary.Item(key))

                            ' Users whose list parses to Nothing or to no files are left out. For
                            ' example, replies for ids 5 (two files) and 8 (no files) yield a
                            ' dictionary holding only key 5.
                            If archiveLocationList IsNot Nothing AndAlso archiveLocationList.Count > 0 Then
                                originalArchiveLocationDictionary.Add(key, archiveLocationList)
                            End If
                        End If
                    Next
                End If

                Return originalArchiveLocationDictionary
            End If
        End Function

        ''' <summary>
        ''' Loads one page of a group's users. The reply carries the total count and the page's XML
        ''' in one string, and the total is handed back through the ByRef totalUsers.
        ''' </summary>
        Public Overrides Function LoadFromGroupByPageNumber(groupId As Integer, pageNumber As Integer, userTypeFilter As UserTypeFilter, userStatusFilter As UserStatusFilter, ByRef totalUsers As Integer) As GartaNiaObjectList(Of Model.Users.User)
            Dim request As New Provider.Request
            request.Parameters.Add("groupId", groupId)
            request.Parameters.Add("pageNumber", pageNumber)
            request.Parameters.Add("userTypeFilter", userTypeFilter)
            request.Parameters.Add("userStatusFilter", userStatusFilter)

            Dim response As Provider.Response = WebServiceProvider.Execute(Job.User_LoadFromGroupByPageNumber, request)

            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Dim userList As New GartaNiaObjectList(Of Model.Users.User)

                Dim userString As String = response.ToString()

                ' The first semicolon separates the count from the XML, e.g. "42;<list>" gives a
                ' total of 42 and parses "<list>". Later semicolons stay inside the XML part.
                Dim semiColonIndex As Integer = userString.IndexOf(";")

                ' Without a semicolon the method returns an empty list and leaves totalUsers
                ' exactly as the caller passed it in.
                If semiColonIndex < 0 Then
                    Return userList
                End If

                Dim totalUsersString As String = userString.Substring(0, semiColonIndex)
                ' Integer.Parse throws FormatException if the text before the semicolon is not a
                ' whole number, so the count prefix must always be numeric.
                totalUsers = Integer.Parse(totalUsersString)
                userString = userString.Substring(semiColonIndex + 1)

                userList = GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Users.User).FromXmlString(Me.Provider.User, userString)

                Return userList
            End If
        End Function

        ''' <summary>
        ''' Same reply format and parsing as LoadFromGroupByPageNumber ("count;xml"), but the page
        ''' is selected by parentTypeId instead of group and filters.
        ''' </summary>
        Public Overrides Function LoadByParentAndPageNumber(parentTypeId As Integer, pageNumber As Integer, ByRef totalUsers As Integer) As GartaNiaObjectList(Of Model.Users.User)
            Dim request As New Provider.Request
            request.Parameters.Add("parentTypeId", parentTypeId)
            request.Parameters.Add("pageNumber", pageNumber)

            Dim response As Provider.Response = WebServiceProvider.Execute(Job.User_LoadByParentAndPageNumber, request)

            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Dim userList As New GartaNiaObjectList(Of Model.Users.User)

                Dim userString As String = response.ToString()

                Dim semiColonIndex As Integer = userString.IndexOf(";")

                ' A reply with no semicolon yields an empty list, and totalUsers keeps the
                ' caller's value.
                If semiColonIndex < 0 Then
                    Return userList
                End If

                Dim totalUsersString As String = userString.Substring(0, semiColonIndex)
                ' The prefix must be numeric text, or Integer.Parse throws FormatException before
                ' any users are parsed.
                totalUsers = Integer.Parse(totalUsersString)
                userString = userString.Substring(semiColonIndex + 1)

                userList = GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Users.User).FromXmlString(Me.Provider.User, userString)

                Return userList
            End If
        End Function

        ''' <summary>
        ''' Both the list of day thresholds, sent as a single string, and the maximum password age
        ''' go to the service, which selects the users.
        ''' </summary>
        Public Overrides Function LoadSoonToExpire(numbersOfDayBeforeExpireList As String, maximumPasswordAge As Integer) As GartaNiaObjectList(Of Model.Users.User)
            Dim request As New Provider.Request
            request.Parameters.Add("numbersOfDayBeforeExpireList", numbersOfDayBeforeExpireList)
            request.Parameters.Add("maximumPasswordAge", maximumPasswordAge)
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.User_LoadSoonToExpire, request)

            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Return GartaNiaObjectList(Of Model.Users.User).FromXmlString(Me.Provider.User, response.ToString())
            End If
        End Function

        ''' <summary>
        ''' Returns the number the service reports for deleted disabled users. A null reply or
        ''' non-numeric text both give 0.
        ''' </summary>
        Public Overrides Function DeleteDisabled() As Integer
            Dim request As New Provider.Request
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.User_DeleteDisabled, request)

            If response.ServerReturnedNull Then
                Return 0
            Else
                Dim disabledUserCount As Integer = 0
                ' TryParse is used here instead of implicit conversion, so "abc" returns 0 rather
                ' than throwing, while "7" returns 7.
                If Integer.TryParse(response.ToString, disabledUserCount) Then
                    Return disabledUserCount
                Else
                    Return 0
                End If
            End If
        End Function

        ''' <summary>
        ''' A null reply becomes an empty string rather than Nothing, so callers receive a String
        ''' object either way.
        ''' </summary>
        Public Overrides Function GetUserGuid(userId As Integer) As String
            Dim request As New Provider.Request
            request.Parameters.Add("userId", userId)

            Dim response As Provider.Response = WebServiceProvider.Execute(Job.User_GetUserGuid, request)
            If response.ServerReturnedNull Then
                Return ""
            Else
                Return response.ToString
            End If
        End Function

        ''' <summary>
        ''' Parameterless load under the User_LoadEntraId job; a null reply gives Nothing.
        ''' </summary>
        Public Overrides Function LoadAllEntraId() As GartaNiaObjectList(Of Model.Users.User)
            Dim request As New Provider.Request
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.User_LoadEntraId, request)

            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Return GartaNiaObjectList(Of Model.Users.User).FromXmlString(Me.Provider.User, response.ToString())
            End If
        End Function

        ''' <summary>
        ''' Single-user lookup by primary e-mail address, sent unchanged; a null reply gives
        ''' Nothing.
        ''' </summary>
        Public Overrides Function LoadByPrimaryEmail(email As String) As Model.Users.User
            Dim request As New Provider.Request
            request.Parameters.Add("email", email)
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.User_LoadByPrimaryEmail, request)

            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Return Model.Users.User.FromXml(Me.Provider, response.ToXmlElement())
            End If
        End Function

        ''' <summary>
        ''' Sends the authenticator state for a user; the response is not examined.
        ''' </summary>
        Public Overrides Sub SetAuthenticatorState(userId As Integer, authCreated As Date?, authSecretKey As String)
            Dim request As New Provider.Request
            request.Parameters.Add("userId", userId)
            ' authCreated is added only when it has a value, so a Nothing date reaches the service
            ' as a missing parameter rather than as an empty or default date.
            If authCreated.HasValue Then
                request.Parameters.Add("authCreated", authCreated.Value)
            End If
            ' The secret key is always added, even when the creation date was omitted.
            request.Parameters.Add("authSecretKey", authSecretKey)
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.User_SetAuthenticatorState, request)
        End Sub
    End Class
End Namespace


Namespace Model.Users
    ''' <summary>
    ''' A user of the system: account, names, organisation fields, directory synchronisation data,
    ''' access flags and the user's addresses, e-mail addresses and phones. Loading and saving go
    ''' through the provider's User part. Written from the user providers and the callers.
    ''' </summary>
    Partial Public Class User
        Inherits GartaNiaObject

        Private _Addresses As GartaNiaObjectList(Of Address)
        Private _EmailAddresses As GartaNiaObjectList(Of EmailAddress)
        Private _Phones As GartaNiaObjectList(Of Phone)

        Protected Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub

        Public Shared Function Create(ByVal provider As Provider) As User
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return New User(provider)
        End Function

#Region " Properties "

        Public Property UserId As Integer
        Public Property UserName As String
        Public Property Account As String
        Public Property Domain As String
        Public Property HomeDirectory As String
        Public Property HomeDirFixed As String
        Public Property Language As Integer
        Public Property IsDefinedBySetting As Boolean
        Public Property FirstName As String
        Public Property LastName As String
        Public Property Initials As String
        Public Property Description As String
        Public Property WebPage As String
        Public Property Title As String
        Public Property Department As String
        Public Property Company As String
        Public Property ManagerId As Integer
        Public Property Office As String
        Public Property Sid As String
        Public Property DistinguishedName As String
        Public Property SynchronizeSource As SynchronizeSource
        Public Property SynchronizeFlag As Integer
        Public Property SynchronizeIdentifier As String
        Public Property Disabled As Boolean
        Public Property Hidden As Boolean
        Public Property Blocked As Boolean
        Public Property CustomData As String
        Public Property UserType As UserType
        Public Property NemIdPid As String
        Public Property Cpr As String
        Public Property CPRAccepted As Boolean
        Public Property ValidationType As Integer
        Public Property DigitalValidationType As Integer
        Public Property DefaultPageId As Integer
        Public Property HasPassword As Boolean
        ''' <summary>
        ''' Nothing leaves the stored flag unchanged on save.
        ''' </summary>
        Public Property PasswordIsTemporary As Boolean?
        Public Property PasswordLastChanged As Date
        Public Property AccessClient As Boolean
        Public Property AccessPortal As Boolean
        Public Property AccessMobile As Boolean
        Public Property AccessRelation As UserAccessRelation
        Public Property PrimaryDepartmentId As Integer
        Public Property TimeLimitedLogin As Boolean
        Public Property LoginFromDate As Date?
        Public Property LoginToDate As Date?
        Public Property Guid As Guid
        Public Property AuthCreated As Date?
        Public Property AuthSecretKey As String
        Public Property SigningType As Integer
        ''' <summary>
        ''' Position of the user in a sorted list; lower comes first.
        ''' </summary>
        Public Property Order As Integer

        Public Property Addresses As GartaNiaObjectList(Of Address)
            Get
                Return _Addresses
            End Get
            Set(ByVal value As GartaNiaObjectList(Of Address))
                _Addresses = value
            End Set
        End Property

        Public Property EmailAddresses As GartaNiaObjectList(Of EmailAddress)
            Get
                Return _EmailAddresses
            End Get
            Set(ByVal value As GartaNiaObjectList(Of EmailAddress))
                _EmailAddresses = value
            End Set
        End Property

        Public Property Phones As GartaNiaObjectList(Of Phone)
            Get
                Return _Phones
            End Get
            Set(ByVal value As GartaNiaObjectList(Of Phone))
                _Phones = value
            End Set
        End Property

        ''' <summary>
        ''' The address marked primary, else the first one, else Nothing.
        ''' </summary>
        Public ReadOnly Property PrimaryAddress As Address
            Get
                If _Addresses Is Nothing OrElse _Addresses.Count = 0 Then Return Nothing
                Return If(_Addresses.FirstOrDefault(Function(a) a.Primary), _Addresses(0))
            End Get
        End Property

        Public ReadOnly Property PrimaryEmailAddress As EmailAddress
            Get
                If _EmailAddresses Is Nothing OrElse _EmailAddresses.Count = 0 Then Return Nothing
                Return If(_EmailAddresses.FirstOrDefault(Function(a) a.Primary), _EmailAddresses(0))
            End Get
        End Property

        Public ReadOnly Property PrimaryPhoneNumber As Phone
            Get
                If _Phones Is Nothing OrElse _Phones.Count = 0 Then Return Nothing
                Return If(_Phones.FirstOrDefault(Function(p) p.Primary), _Phones(0))
            End Get
        End Property

        ''' <summary>
        ''' First and last name, else the user name, else the account.
        ''' </summary>
        Public ReadOnly Property DisplayName As String
            Get
                Dim name As String = (If(FirstName, String.Empty) & " " & If(LastName, String.Empty)).Trim()
                If name.Length > 0 Then Return name
                If Not String.IsNullOrEmpty(UserName) Then Return UserName
                Return Account
            End Get
        End Property

        ''' <summary>
        ''' The home directory with its environment variables expanded.
        ''' </summary>
        Public ReadOnly Property RealHomeDirectory As String
            Get
                Return ParsePathWithEnvironmentVariables(HomeDirectory, UserType = UserType.Anonymous)
            End Get
        End Property

        ''' <summary>
        ''' The user's image folder (the Images folder of the program's folder in the home
        ''' directory) with a separator at its end, so that a relative image path can be appended
        ''' to it. Empty when the user has no home directory.
        ''' </summary>
        Public ReadOnly Property HomeImageDirectory As String
            Get
                Dim folder As String = Functions.IO.Path.GartaNiaImages(RealHomeDirectory)
                If String.IsNullOrEmpty(folder) Then Return String.Empty
                If Not folder.EndsWith(System.IO.Path.DirectorySeparatorChar) Then folder &= System.IO.Path.DirectorySeparatorChar
                Return folder
            End Get
        End Property

        Public Overrides ReadOnly Property IsNewObject As Boolean
            Get
                Return UserId <= 0
            End Get
        End Property

#End Region

#Region " Loading and saving "

        Public Shared Function LoadById(ByVal provider As Provider, ByVal userId As Integer, Optional ByVal logAction As Boolean = False, Optional ByVal loadConversations As Boolean = False) As User
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return provider.User.LoadById(userId, logAction, loadConversations)
        End Function

        ''' <summary>
        ''' Loads the provider's current user and, where the stored language is not one of the
        ''' supported active languages, sets and saves the language from the settings.
        ''' </summary>
        Public Shared Function LoadByIdAndFixLanguage(ByVal provider As Provider, ByVal logAction As Boolean) As User
            Dim user As User = LoadById(provider, provider.UserId, logAction, False)
            If user IsNot Nothing AndAlso Not LanguagesExtension.IsLanguageInSupportedActiveLanguages(user.Language) Then
                UpdateUserLanguage(provider, user.UserId, CInt(GetLanguageFromSettings(provider)), True, UserSaveSourceCaller.Unknown)
                user.Language = CInt(GetLanguageFromSettings(provider))
                user.IsDefinedBySetting = True
            End If
            Return user
        End Function

        Public Shared Function LoadAll(ByVal provider As Provider) As GartaNiaObjectList(Of User)
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return provider.User.LoadAll()
        End Function

        Public Shared Function LoadHidden(ByVal provider As Provider) As GartaNiaObjectList(Of User)
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return provider.User.LoadHidden()
        End Function

        Public Shared Function LoadByAccountAndDomain(ByVal provider As Provider, ByVal account As String, ByVal domain As String) As User
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return provider.User.LoadByAccountAndDomain(account, domain)
        End Function

        Public Shared Function LoadByPassword(ByVal provider As Provider, ByVal userAccount As String, ByVal password As String, ByVal domain As String, Optional ByVal checkEmailIfFailed As Boolean = False, Optional ByVal allowTemporaryPassword As Boolean = False, Optional ByVal userIP As String = "", Optional ByVal osInfo As String = "", Optional ByVal makeFailedLoginLog As Boolean = False, Optional ByVal makeAttemptCheck As Boolean = False) As User
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return provider.User.LoadByPassword(userAccount, password, domain, checkEmailIfFailed, allowTemporaryPassword, userIP, osInfo, makeFailedLoginLog, makeAttemptCheck)
        End Function

        Public Shared Function WebUsersExist(ByVal provider As Provider) As Boolean
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return provider.User.WebUsersExist()
        End Function

        Public Shared Function GetCurrentWebConnectionCount(ByVal provider As Provider) As Integer
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return provider.User.GetCurrentWebConnectionCount()
        End Function

        Public Shared Function SetPassword(ByVal provider As Provider, ByVal userId As Integer, ByVal password As String, ByVal loginAction As Boolean) As Integer
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return provider.User.SetPassword(userId, password, loginAction)
        End Function

        Public Shared Sub SaveSID(ByVal provider As Provider, ByVal userId As Integer, ByVal sid As String)
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            provider.User.SaveSID(userId, sid)
        End Sub

        Public Shared Sub UpdateUserLanguage(ByVal provider As Provider, ByVal userId As Integer, ByVal language As Integer, Optional ByVal isDefinedBySetting As Boolean = False, Optional ByVal userSaveSourceCaller As UserSaveSourceCaller = UserSaveSourceCaller.Unknown)
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            provider.User.UpdateUserLanguage(userId, language, isDefinedBySetting, userSaveSourceCaller)
        End Sub

        Public Function Save(Optional ByVal saveAllProperties As Boolean = True, Optional ByVal callerSource As CallerSource = CallerSource.General, Optional ByVal userSaveSourceCaller As UserSaveSourceCaller = UserSaveSourceCaller.Unknown) As Integer
            Me.UserId = Provider.User.Save(Me, saveAllProperties, callerSource, userSaveSourceCaller)
            Return Me.UserId
        End Function

        Public Overrides Sub Reload()
            If Provider Is Nothing OrElse UserId <= 0 Then Return
            Dim loaded As User = Provider.User.LoadById(UserId)
            If loaded Is Nothing Then Return
            Dim doc As New System.Xml.XmlDocument()
            Dim root As System.Xml.XmlElement = doc.CreateElement("object")
            doc.AppendChild(root)
            ReadFrom(Me, loaded.ToXml(root))
            _Addresses = loaded._Addresses
            _EmailAddresses = loaded._EmailAddresses
            _Phones = loaded._Phones
        End Sub

#End Region

#Region " Language checks "

        Public Shared Function GetLanguageFromSettings(ByVal provider As Provider) As Languages
            Return Settings.GetLanguageFromSettings(provider)
        End Function

        ''' <summary>
        ''' True when the caller of a user save is known. An unknown caller is noted in info.
        ''' </summary>
        Public Shared Function IsUserSaveSourceCallerValid(ByVal userSaveSourceCaller As UserSaveSourceCaller, ByRef info As String) As Boolean
            If userSaveSourceCaller = UserSaveSourceCaller.Unknown OrElse Not [Enum].IsDefined(GetType(UserSaveSourceCaller), userSaveSourceCaller) Then
                info &= String.Format("User save called from an unknown source ({0}).", CInt(userSaveSourceCaller)) & vbCrLf
                Return False
            End If
            Return True
        End Function

        ''' <summary>
        ''' True when the user and language about to be saved are known and the language is a
        ''' defined language. Anything else is noted in info.
        ''' </summary>
        Public Shared Function DebugAndLog_ValidateUserLanguageBeforeSave(ByVal provider As Provider, ByVal userId As Integer?, ByVal language As Integer?, ByVal isDefinedBySetting As Boolean?, ByRef info As String) As Boolean
            Dim valid As Boolean = True
            If Not userId.HasValue Then
                info &= "User id is not given." & vbCrLf
                valid = False
            End If
            If Not language.HasValue Then
                info &= "Language is not given." & vbCrLf
                valid = False
            ElseIf Not [Enum].IsDefined(GetType(Languages), language.Value) Then
                info &= String.Format("Language {0} of user {1} is not a defined language.", language.Value, If(userId, 0)) & vbCrLf
                valid = False
            End If
            If Not isDefinedBySetting.HasValue Then
                info &= "IsDefinedBySetting is not given." & vbCrLf
                valid = False
            End If
            Return valid
        End Function

        ''' <summary>
        ''' True when language is one of the supported active languages. Otherwise the reason and
        ''' the default language that takes its place are noted in info.
        ''' </summary>
        Public Shared Function CheckIsLanguageInSupportedActiveLanguages(ByVal provider As Provider, ByVal language As Integer, ByVal isDefinedBySetting As Boolean, ByVal defaultLanguage As Languages, ByRef info As String) As Boolean
            If LanguagesExtension.IsLanguageInSupportedActiveLanguages(language) Then Return True
            info &= String.Format("Language {0} (defined by setting: {1}) is not a supported active language; {2} is used instead.", language, isDefinedBySetting, defaultLanguage) & vbCrLf
            Return False
        End Function

        ''' <summary>
        ''' Writes what changed in a user's language during a save, and why, to the trace log.
        ''' </summary>
        Public Shared Sub DebugAndLog_CheckLanguageOnSaving(ByVal provider As Provider, ByVal userId As Integer?, ByVal previousLanguage As Integer?, ByVal newLanguage As Integer, ByVal previousIsDefinedBySetting As Boolean?, ByVal newIsDefinedBySetting As Boolean, ByVal info As String, ByVal callerSource As CallerSource, ByVal isError As Boolean, ByVal userSaveSourceCaller As UserSaveSourceCaller)
            Dim message As String = String.Format("User {0}: language {1} -> {2}, defined by setting {3} -> {4}, caller {5}/{6}.{7}{8}",
                                                  If(userId, 0), If(previousLanguage.HasValue, previousLanguage.Value.ToString(), "?"), newLanguage,
                                                  If(previousIsDefinedBySetting.HasValue, previousIsDefinedBySetting.Value.ToString(), "?"), newIsDefinedBySetting,
                                                  callerSource, userSaveSourceCaller, vbCrLf, info)
            If isError Then
                Trace.TraceWarning(message)
            Else
                Trace.TraceInformation(message)
            End If
        End Sub

        ''' <summary>
        ''' Expands %NAME% environment variables in path. For an anonymous user the user-specific
        ''' variables are not expanded, so the path stays as given.
        ''' </summary>
        Public Shared Function ParsePathWithEnvironmentVariables(ByVal path As String, ByVal isAnonymous As Boolean) As String
            If String.IsNullOrEmpty(path) OrElse isAnonymous Then Return path
            Return Environment.ExpandEnvironmentVariables(path)
        End Function

#End Region

#Region " Serialization "

        Public Overrides Function ToXml(ByVal parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
            Dim element As System.Xml.XmlElement = parentElement.OwnerDocument.CreateElement(GetType(User).Name)
            parentElement.AppendChild(element)
            SetAttribute(element, "userId", UserId)
            SetAttribute(element, "userName", UserName)
            SetAttribute(element, "account", Account)
            SetAttribute(element, "domain", Domain)
            SetAttribute(element, "homeDirectory", HomeDirectory)
            SetAttribute(element, "homeDirFixed", HomeDirFixed)
            SetAttribute(element, "language", Language)
            SetAttribute(element, "isDefinedBySetting", IsDefinedBySetting)
            SetAttribute(element, "firstName", FirstName)
            SetAttribute(element, "lastName", LastName)
            SetAttribute(element, "initials", Initials)
            SetAttribute(element, "description", Description)
            SetAttribute(element, "webPage", WebPage)
            SetAttribute(element, "title", Title)
            SetAttribute(element, "department", Department)
            SetAttribute(element, "company", Company)
            SetAttribute(element, "managerId", ManagerId)
            SetAttribute(element, "office", Office)
            SetAttribute(element, "sid", Sid)
            SetAttribute(element, "distinguishedName", DistinguishedName)
            SetAttribute(element, "synchronizeSource", CInt(SynchronizeSource))
            SetAttribute(element, "synchronizeFlag", SynchronizeFlag)
            SetAttribute(element, "synchronizeIdentifier", SynchronizeIdentifier)
            SetAttribute(element, "disabled", Disabled)
            SetAttribute(element, "hidden", Hidden)
            SetAttribute(element, "blocked", Blocked)
            SetAttribute(element, "customData", CustomData)
            SetAttribute(element, "userType", CInt(UserType))
            SetAttribute(element, "nemIdPid", NemIdPid)
            SetAttribute(element, "cprAccepted", CPRAccepted)
            SetAttribute(element, "validationType", ValidationType)
            SetAttribute(element, "digitalValidationType", DigitalValidationType)
            SetAttribute(element, "defaultPageId", DefaultPageId)
            SetAttribute(element, "hasPassword", HasPassword)
            SetAttribute(element, "passwordIsTemporary", PasswordIsTemporary)
            SetAttribute(element, "passwordLastChanged", PasswordLastChanged)
            SetAttribute(element, "accessClient", AccessClient)
            SetAttribute(element, "accessPortal", AccessPortal)
            SetAttribute(element, "accessMobile", AccessMobile)
            SetAttribute(element, "accessRelation", CInt(AccessRelation))
            SetAttribute(element, "primaryDepartmentId", PrimaryDepartmentId)
            SetAttribute(element, "timeLimitedLogin", TimeLimitedLogin)
            SetAttribute(element, "loginFromDate", LoginFromDate)
            SetAttribute(element, "loginToDate", LoginToDate)
            SetAttribute(element, "guid", Guid)
            SetAttribute(element, "signingType", SigningType)
            SetAttribute(element, "order", Order)
            If _Addresses IsNot Nothing Then _Addresses.ToXml(element, "addresses")
            If _EmailAddresses IsNot Nothing Then _EmailAddresses.ToXml(element, "emailAddresses")
            If _Phones IsNot Nothing Then _Phones.ToXml(element, "phones")
            Return element
        End Function

        Private Shared Sub ReadFrom(ByVal result As User, ByVal currentElement As System.Xml.XmlElement)
            result.UserId = GetInteger(currentElement, "userId")
            result.UserName = GetString(currentElement, "userName")
            result.Account = GetString(currentElement, "account")
            result.Domain = GetString(currentElement, "domain")
            result.HomeDirectory = GetString(currentElement, "homeDirectory")
            result.HomeDirFixed = GetString(currentElement, "homeDirFixed")
            result.Language = GetInteger(currentElement, "language")
            result.IsDefinedBySetting = GetBoolean(currentElement, "isDefinedBySetting")
            result.FirstName = GetString(currentElement, "firstName")
            result.LastName = GetString(currentElement, "lastName")
            result.Initials = GetString(currentElement, "initials")
            result.Description = GetString(currentElement, "description")
            result.WebPage = GetString(currentElement, "webPage")
            result.Title = GetString(currentElement, "title")
            result.Department = GetString(currentElement, "department")
            result.Company = GetString(currentElement, "company")
            result.ManagerId = GetInteger(currentElement, "managerId")
            result.Office = GetString(currentElement, "office")
            result.Sid = GetString(currentElement, "sid")
            result.DistinguishedName = GetString(currentElement, "distinguishedName")
            result.SynchronizeSource = CType(GetInteger(currentElement, "synchronizeSource"), SynchronizeSource)
            result.SynchronizeFlag = GetInteger(currentElement, "synchronizeFlag")
            result.SynchronizeIdentifier = GetString(currentElement, "synchronizeIdentifier")
            result.Disabled = GetBoolean(currentElement, "disabled")
            result.Hidden = GetBoolean(currentElement, "hidden")
            result.Blocked = GetBoolean(currentElement, "blocked")
            result.CustomData = GetString(currentElement, "customData")
            result.UserType = CType(GetInteger(currentElement, "userType"), UserType)
            result.NemIdPid = GetString(currentElement, "nemIdPid")
            result.CPRAccepted = GetBoolean(currentElement, "cprAccepted")
            result.ValidationType = GetInteger(currentElement, "validationType")
            result.DigitalValidationType = GetInteger(currentElement, "digitalValidationType")
            result.DefaultPageId = GetInteger(currentElement, "defaultPageId")
            result.HasPassword = GetBoolean(currentElement, "hasPassword")
            If currentElement.HasAttribute("passwordIsTemporary") AndAlso GetString(currentElement, "passwordIsTemporary") <> "" Then result.PasswordIsTemporary = GetBoolean(currentElement, "passwordIsTemporary")
            result.PasswordLastChanged = GetDate(currentElement, "passwordLastChanged")
            result.AccessClient = GetBoolean(currentElement, "accessClient")
            result.AccessPortal = GetBoolean(currentElement, "accessPortal")
            result.AccessMobile = GetBoolean(currentElement, "accessMobile")
            result.AccessRelation = CType(GetInteger(currentElement, "accessRelation"), UserAccessRelation)
            result.PrimaryDepartmentId = GetInteger(currentElement, "primaryDepartmentId")
            result.TimeLimitedLogin = GetBoolean(currentElement, "timeLimitedLogin")
            result.LoginFromDate = GetDateNullable(currentElement, "loginFromDate")
            result.LoginToDate = GetDateNullable(currentElement, "loginToDate")
            If GetString(currentElement, "guid") <> "" Then result.Guid = GetGuid(currentElement, "guid")
            result.SigningType = GetInteger(currentElement, "signingType")
            result.Order = GetInteger(currentElement, "order")
        End Sub

        Public Shared Function FromXml(ByVal provider As Provider, ByVal currentElement As System.Xml.XmlElement) As User
            If currentElement Is Nothing Then Throw New ArgumentNullException("currentElement")
            If currentElement.Name <> GetType(User).Name Then Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(User).Name, currentElement.Name))
            Dim result As New User(provider)
            ReadFrom(result, currentElement)
            result._Addresses = GartaNiaObjectList(Of Address).FromXml(provider.Address, currentElement, "addresses")
            result._EmailAddresses = GartaNiaObjectList(Of EmailAddress).FromXml(provider.EmailAddress, currentElement, "emailAddresses")
            result._Phones = GartaNiaObjectList(Of Phone).FromXml(provider.Phone, currentElement, "phones")
            Return result
        End Function

        Public Shared Function FromXml(ByVal provider As Provider, ByVal parentElement As System.Xml.XmlElement, ByVal name As String) As User
            Dim element As System.Xml.XmlElement = TryCast(parentElement.SelectSingleNode(name), System.Xml.XmlElement)
            If element Is Nothing Then Return Nothing
            Return FromXml(provider, TryCast(element.FirstChild, System.Xml.XmlElement))
        End Function

        Public Shared Function FromUserFriendlyXml(ByVal provider As Provider, ByVal currentElement As System.Xml.XmlElement, ByVal version As String) As User
            Return FromXml(provider, currentElement)
        End Function

        Public Overrides Function ToString() As String
            Return DisplayName
        End Function

#End Region

    End Class
End Namespace

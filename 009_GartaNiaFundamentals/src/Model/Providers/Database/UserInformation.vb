' Resolves the current identity to a numeric user id and loads user records from SQL Server stored
' procedures, extending the base user-information provider. LoadUserId turns the provider's
' identity name into an id through a forms lookup, a scan of cached users or the reserved values
' -1, -2 and 0. LoadById and its display-name overload turn such ids back into user objects, and
' they answer -1 and -2 without touching the database. Each query goes through a *_DR method that
' returns an open reader with CommandBehavior.CloseConnection; a private wrapper class then maps
' its columns by name, and the caller copies the values into Users.UserInformation objects. The
' provider's CachedUserInformation collection is shared state: LoadUserId and LoadById read it,
' and LoadById adds Nothing entries for ids the database does not know.
Imports Microsoft.Data.SqlClient
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Helpers


Namespace Model.Providers.Database
   ''' <summary>
   ''' Database-backed user provider. Every member reaches the connection string, schema name,
   ''' identity, admin flag and user cache through the provider handed to the constructor, so all
   ''' state it works with lives on that provider rather than in this class.
   ''' </summary>
   Public Class UserInformation
      Inherits GartaNia.Fundamentals.Model.Providers.Users.UserInformation

      ''' <summary>
      ''' Lowercased task-runner account name, filled lazily by GartaniaTaskRunnerUserName.
      ''' String.Empty marks it as not loaded yet, so no setting query runs until the property is
      ''' first read.
      ''' </summary>
      Private _GartaniaTaskrunnerUserName As String = String.Empty

      Public Sub New(ByVal provider As Provider)
         MyBase.New(provider)
      End Sub

      ''' <summary>
      ''' DirectCast throws InvalidCastException rather than returning Nothing when the base
      ''' provider is not the database Provider. Every database call in this class goes through this
      ''' property.
      ''' </summary>
      Private ReadOnly Property DatabaseProvider() As Provider
         Get
            Return DirectCast(MyBase.Provider, Provider)
         End Get
      End Property

      ''' <summary>
      ''' The value returned here is always lowercase, so it must only be compared with lowercased
      ''' input, as each use in LoadUserId does.
      ''' </summary>
      Public ReadOnly Property GartaniaTaskRunnerUserName As String
         Get
            ' An empty field means the name has not been loaded yet. The loaded value is never
            ' empty because GetGartaniaTaskrunnerUserNameFromSetting falls back to a default, so
            ' the setting is read at most once per instance.
            If String.IsNullOrEmpty(_GartaniaTaskrunnerUserName) Then
               ' The name is lowercased once here because LoadUserId compares it with lowercased
               ' account names. Calling GetGartaniaTaskrunnerUserNameFromSetting directly returns
               ' the stored casing, which would not match a mixed-case setting.
               _GartaniaTaskrunnerUserName = GetGartaniaTaskrunnerUserNameFromSetting.ToLower
            End If

            Return _GartaniaTaskrunnerUserName
         End Get
      End Property

      ''' <summary>
      ''' Reads the task-runner account name from the settings table on every call, with no caching.
      ''' It substitutes "gartaniataskrunner" when Setting_LoadById finds no row (Nothing) or the
      ''' stored value is empty, so the result is never empty.
      ''' </summary>
      Public Function GetGartaniaTaskrunnerUserNameFromSetting() As String

         Dim userName = Setting_LoadById(Fundamentals.Model.Setting.SettingEnum.GartaNiaTaskRunnerUserName)
         ' IsNullOrEmpty treats a blank setting the same as an absent one, and both fall back to
         ' the built-in name.
         If String.IsNullOrEmpty(userName) Then
            userName = "gartaniataskrunner"
         End If

         Return userName

      End Function


      ''' <summary>
      ''' Returns the Value column of the first row the setting procedure yields, or Nothing when it
      ''' yields no rows; later rows are never read. The Finally runs even when Read or the Value
      ''' getter throws, and any exception still reaches the caller.
      ''' </summary>
      Private Function Setting_LoadById(ByVal settingId As Fundamentals.Model.Setting.SettingEnum) As String
         Dim result As String = Nothing

         Dim wrapper As SettingLoadById = Nothing

         Try
            ' If SettingLoadById_DR throws during execution, wrapper stays Nothing and the Finally
            ' skips Close. That method has already disposed its connection in its own Catch.
            wrapper = New SettingLoadById(SettingLoadById_DR(CInt(settingId)))
            If wrapper.Read() Then
               Dim Name As String = String.Empty
               Dim _settingId = wrapper.SettingId

               ' Value is the only column whose result leaves this method.
               result = wrapper.Value
            End If
         Finally
            If wrapper IsNot Nothing Then
               ' The reader is never closed directly in this method. wrapper.Close is the only
               ' release step for the reader and, through CloseConnection, for its connection.
               wrapper.Close()
            End If
         End Try

         Return result

      End Function
      ''' <summary>
      ''' Builds and runs the setting stored procedure on a new connection and hands the open reader
      ''' to the caller, who owns it from then on. SchemaName is prefixed verbatim with no separator
      ''' added, so it must include any trailing dot itself.
      ''' </summary>
      Private Function SettingLoadById_DR(ByVal settingId As Integer) As SqlDataReader
         Dim connection As SqlConnection = New SqlConnection(DatabaseProvider.ConnectionString)
         Dim cmd As SqlCommand = New SqlCommand(DatabaseProvider.SchemaName & "Setting_LoadById", connection)
         ' The id is sent as a typed Int parameter and is never concatenated into the command
         ' text.
         cmd.Parameters.Add("@SettingId", SqlDbType.Int).Value = settingId
         cmd.CommandType = CommandType.StoredProcedure

         ' Once a reader is returned the connection is not disposed here. CommandBehavior.CloseConnection ties it to the
         ' returned reader, and it is released only when the caller closes that reader.
         connection.Open()
         Try
            ' Once ExecuteReader succeeds, the connection's lifetime belongs to the reader; the
            ' Catch below covers only the case where no reader was produced.
            Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
         Catch
            ' If execution fails, no reader exists to close the connection, so it is disposed
            ' here. A bare Throw then rethrows with the original stack trace.
            connection.Dispose()
            Throw
         End Try

      End Function

      ''' <summary>
      ''' Read-only view over a Setting_LoadById result. Each property reads the row the reader is
      ''' on, using a column position that was resolved by name.
      ''' </summary>
      Private Class SettingLoadById
         Inherits Fundamentals.Model.Providers.Database.Provider.StoredProcedureWrapperBase


         Public Sub New(ByVal dataReader As SqlDataReader)
            MyBase.New(dataReader)
         End Sub

         ''' <summary>
         ''' Resolves all five column positions by name. SqlDataReader.GetOrdinal throws
         ''' IndexOutOfRangeException when a column is absent, so the procedure must return every
         ''' one of these columns, even though only Value is used by Setting_LoadById.
         ''' </summary>
         Protected Overrides Sub GetOrdinal()
            _SettingId = GartaNiaDB.SQLDataReader.GetOrdinal("SettingId")
            _Value = GartaNiaDB.SQLDataReader.GetOrdinal("Value")
            _ChangedBy = GartaNiaDB.SQLDataReader.GetOrdinal("ChangedBy")
            _IsUserSetting = GartaNiaDB.SQLDataReader.GetOrdinal("IsUserSetting")
            _AllowUserSetting = GartaNiaDB.SQLDataReader.GetOrdinal("AllowUserSetting")
         End Sub

         ''' <summary>
         ''' These fields hold column ordinals, not data; the typed properties below pass them to
         ''' GartaNiaDB to fetch values.
         ''' </summary>
         Private _SettingId As Integer
         Private _Value As Integer
         Private _ChangedBy As Integer
         Private _IsUserSetting As Integer
         Private _AllowUserSetting As Integer

         ''' <summary>
         ''' Each getter depends on GetOrdinal having filled its ordinal; before that, every field
         ''' is 0 and would point at the first column.
         ''' </summary>
         Public ReadOnly Property SettingId() As Integer
            Get
               Return GartaNiaDB.GetInteger(_SettingId)
            End Get
         End Property
         Public ReadOnly Property Value() As String
            Get
               Return GartaNiaDB.GetString(_Value)
            End Get
         End Property
         Public ReadOnly Property ChangedBy() As Integer
            Get
               Return GartaNiaDB.GetInteger(_ChangedBy)
            End Get
         End Property
         Public ReadOnly Property IsUserSetting() As Boolean
            Get
               Return GartaNiaDB.GetBoolean(_IsUserSetting)
            End Get
         End Property
         Public ReadOnly Property AllowUserSetting() As Boolean
            Get
               Return GartaNiaDB.GetBoolean(_AllowUserSetting)
            End Get
         End Property
      End Class

      ''' <summary>
      ''' Maps the provider's current identity to a user id. Reserved results are -1 when there is
      ''' no identity, -2 for the system or task-runner account, and 0 for an unexpected name shape
      ''' or a forms user with no record. Other domain accounts resolve through the cache or
      ''' UserToken.
      ''' </summary>
      Public Overrides Function LoadUserId() As Integer
         ' This is checked first because every later branch dereferences Identity.
         If DatabaseProvider.Identity Is Nothing Then
            Return -1
         End If

         Dim splittetAccount() As String = DatabaseProvider.IdentityName.Split("\")
         Dim Domain As String
         Dim Account As String

         ' The authentication type is compared case-insensitively, so "Forms" and "FORMS" also
         ' take this branch. Forms users are looked up by account and domain and never reach the
         ' system, cache or task-runner checks below.
         If DatabaseProvider.Identity.AuthenticationType.ToLower = "forms" Then
            If splittetAccount.Length = 2 Then
               Domain = splittetAccount(0)
               Account = splittetAccount(1)
            ElseIf splittetAccount.Length = 1 Then
               ' With a single part, Domain keeps its default Nothing, and that is what
               ' LoadByAccountAndDomain receives for a name without a domain.
               Account = splittetAccount(0)
            Else
               ' Three or more parts under forms authentication give 0 without any lookup.
               Return 0
            End If

            Dim user = Fundamentals.Model.Users.User.LoadByAccountAndDomain(Provider, Account, Domain)
            ' A missing user gives 0, the same value as a malformed name, so callers see no
            ' difference between the two.
            Return If(user Is Nothing, 0, user.UserId)
         End If

         ' This is tested before the cache and task-runner checks, so an account part of "system"
         ' in any casing gives -2 under any domain, for example "NT AUTHORITY\SYSTEM".
         If splittetAccount.Length = 2 AndAlso splittetAccount(1).ToLower = "system" Then
            Return -2
         End If

         If splittetAccount.Length = 2 AndAlso splittetAccount(1).ToLower <> GartaniaTaskRunnerUserName Then
            Domain = splittetAccount(0)
            Account = splittetAccount(1)

            ' The cache is keyed by user id, so it is scanned by value. Account and domain must
            ' both match, ignoring case. The null test skips the Nothing entries that LoadById
            ' stores for unknown ids.
            If DatabaseProvider.CachedUserInformation IsNot Nothing Then
               For Each userInfo As Model.Users.UserInformation In DatabaseProvider.CachedUserInformation.Values
                  If userInfo IsNot Nothing AndAlso
                        (userInfo.Account.ToLower = Account.ToLower And
                        userInfo.Domain.ToLower = Domain.ToLower) Then
                     Return userInfo.UserId
                  End If
               Next
            End If

            ' When no cached entry matches, the id comes from the provider's UserToken. This
            ' method never adds that result to the cache.
            Return DatabaseProvider.UserToken.GetUserId
         End If

         ' For non-forms identities this is reached with one part (no domain), or with the
         ' task-runner account under any domain. With the default name, both "gartaniataskrunner"
         ' and "corp\GartaniaTaskRunner" return -2, while a bare "jdoe" returns 0.
         If splittetAccount.Length = 1 OrElse
            (splittetAccount.Length = 2 AndAlso splittetAccount(1).ToLower = GartaniaTaskRunnerUserName) Then

            ' Only the single-part case needs this inner test: a bare name equal to the
            ' task-runner name gives -2 and any other bare name gives 0. A two-part name only
            ' reaches this point when its account already matched the task-runner name, so it
            ' always gives -2.
            If splittetAccount(0).ToLower = GartaniaTaskRunnerUserName OrElse _
               (splittetAccount.Length = 2 AndAlso splittetAccount(1).ToLower = GartaniaTaskRunnerUserName) Then

               Return -2
            End If

            Return 0

         End If

         ' Reached only with three or more parts, because every one- and two-part name returns
         ' above; String.Split never yields zero parts.
         Return 0
      End Function
      ''' <summary>
      ''' Turns a user id into a user object. Order matters: reserved ids -1 and -2 are answered in
      ''' memory, then the provider cache is checked, then a blanket administrator object is
      ''' returned when the provider reports IsAdmin, and only then is User_GetById queried. Returns
      ''' Nothing when the database has no row.
      ''' </summary>
      Public Overrides Function LoadById(ByVal UserId As Integer) As GartaNia.Fundamentals.Model.Users.UserInformation
         Dim ReturnValue As GartaNia.Fundamentals.Model.Users.UserInformation = Nothing


         ' The connection is created here but opened only inside UserInformation_LoadById_DR. The
         ' early returns dispose it unopened. On the normal path the Using disposes it after the
         ' reader's CloseConnection has already closed it, which is allowed.
         Using connection As New SqlConnection(DatabaseProvider.ConnectionString)
            ' -1 is the id LoadUserId returns when there is no identity. The administrator object
            ' is built fresh on each call and never cached.
            If UserId = -1 Then
               Dim administrator = Model.Users.UserInformation.Create(DatabaseProvider)
               administrator.UserId = -1
               administrator.DisplayName = "Gartania Administrator"
               administrator.Account = "gartaniaadministrator"
               administrator.Domain = ""
               Return administrator
            End If

            ' -2 is the value LoadUserId gives the system and task-runner accounts; the object
            ' comes from CreateGartaniatUserInfo and is not cached.
            If UserId = -2 Then
               Return Model.Users.UserInformation.CreateGartaniatUserInfo(Me.Provider)
            End If


            ' A cached Nothing counts as a hit, because ContainsKey is true, so a known-missing id
            ' returns Nothing without another query. Successful loads further down are not added
            ' to the cache by this method.
            If DatabaseProvider.CachedUserInformation IsNot Nothing AndAlso
               DatabaseProvider.CachedUserInformation.ContainsKey(UserId) Then
               ReturnValue = DatabaseProvider.CachedUserInformation.Item(UserId)
               Return ReturnValue
            End If

            ' For an admin provider, every id not answered above, including ids of real users,
            ' comes back as the administrator with UserId -1. In that mode the database is never
            ' queried.
            If DatabaseProvider.IsAdmin Then
               ReturnValue = New Fundamentals.Model.Users.UserInformation(DatabaseProvider, -1, "Gartania Administrator")
               ReturnValue.Account = "gartaniaadministrator"
               ReturnValue.Domain = ""
               Return ReturnValue
            End If

            Dim wrapper As UserInformation_LoadById = Nothing
            Try
               ' From here the open connection belongs to the returned reader; closing the wrapper
               ' or reader is what closes it.
               wrapper = New UserInformation_LoadById(UserInformation_LoadById_DR(UserId, connection))

               ' Only the first row is mapped. DisplayName comes from the UserName column because
               ' this result has no DisplayName column. HomeDirectory, WebPage, Sid, CustomData
               ' and several other wrapper columns are not copied.
               If wrapper.Read Then

                  ReturnValue = New Fundamentals.Model.Users.UserInformation(DatabaseProvider)
                  ReturnValue.DisplayName = wrapper.UserName
                  ReturnValue.UserId = wrapper.UserId
                  ReturnValue.Account = wrapper.Account
                  ReturnValue.Initials = wrapper.Initials
                  ReturnValue.FirstName = wrapper.FirstName
                  ReturnValue.LastName = wrapper.LastName
                  ReturnValue.Description = wrapper.Description
                  ReturnValue.Title = wrapper.Title
                  ReturnValue.Department = wrapper.Department
                  ReturnValue.Company = wrapper.Company
                  ReturnValue.ManagerId = wrapper.Manager
                  ReturnValue.Domain = wrapper.Domain
                  ReturnValue.Office = wrapper.Office
                  ' CType to an enum performs no range check, so a number not defined in
                  ' Enums.UserType passes through unchanged.
                  ReturnValue.UserType = CType(wrapper.UserType, Enums.UserType)
                  ReturnValue.HasPassword = wrapper.HasPassword
                  ReturnValue.NemIdPid = wrapper.NemIdPid
                  ReturnValue.DefaultPageId = wrapper.DefaultPageId
                  ReturnValue.Language = wrapper.Language
                  ReturnValue.IsDefinedBySetting = wrapper.IsDefinedBySetting
               Else
                  ' Negative caching: an id with no row is stored as Nothing, so the cache check
                  ' above answers future lookups for it. The ContainsKey guard keeps Add from
                  ' receiving a key that is already present.
                  If DatabaseProvider.CachedUserInformation IsNot Nothing AndAlso
                     Not DatabaseProvider.CachedUserInformation.ContainsKey(UserId) Then
                     DatabaseProvider.CachedUserInformation.Add(UserId, Nothing)
                  End If
               End If
            Finally
               ' The wrapper is closed even when mapping throws; the Using block then disposes the
               ' connection.
               If wrapper IsNot Nothing Then
                  wrapper.Close()
               End If
            End Try
         End Using

         Return ReturnValue

      End Function
      ''' <summary>
      ''' Same lookup as LoadById, but never returns Nothing. When the lookup yields nothing, a
      ''' placeholder built from the given id and displayName is returned instead. Because the
      ''' reserved ids are repeated here, they are answered without LoadById creating a connection.
      ''' </summary>
      Public Overrides Function LoadById(ByVal userId As Integer, ByVal displayName As String) As Model.Users.UserInformation

         If userId = -1 Then
            Dim administrator = Model.Users.UserInformation.Create(DatabaseProvider)
            administrator.UserId = -1
            administrator.DisplayName = "Gartania Administrator"
            administrator.Account = "gartaniaadministrator"
            administrator.Domain = ""
            Return administrator
         End If

         If userId = -2 Then
            Return Model.Users.UserInformation.CreateGartaniatUserInfo(Me.Provider)
         End If

         ' A cached Nothing also comes back as Nothing and so receives the placeholder below; the
         ' placeholder itself is never cached.
         Dim userInfo = LoadById(userId)

         If userInfo Is Nothing Then
            ' Example: for id 42 missing from the database, with the display name "Former user",
            ' the first call queries User_GetById, caches Nothing and returns a placeholder. A
            ' repeat call is answered from that cache entry and builds a new placeholder without a
            ' query.
            userInfo = New Fundamentals.Model.Users.UserInformation(Provider, userId, displayName)
         End If

         Return userInfo

      End Function

      ''' <summary>
      ''' Opens its own connection and returns a reader over every user row. The connection closes
      ''' when the caller closes the reader, which LoadAll does in its Finally.
      ''' </summary>
      Private Function UserInformation_LoadAll_DR() As SqlDataReader
         Dim connection As SqlConnection = New SqlConnection(DatabaseProvider.ConnectionString)
         Dim cmd As SqlCommand = New SqlCommand("UserInformation_SelectAll", connection)
         cmd.CommandType = CommandType.StoredProcedure
         connection.Open()
         Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
      End Function
      Private Function UserInformation_LoadChanged_DR(ByVal lastRun As DateTime, gartaNiaConnection As SqlConnection) As SqlDataReader
         Dim cmd As SqlCommand = New SqlCommand("UserInformation_SelectChanged", gartaNiaConnection)
         cmd.Parameters.Add("@LastTouched", SqlDbType.DateTime).Value = lastRun
         cmd.CommandType = CommandType.StoredProcedure
         gartaNiaConnection.Open()
         Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
      End Function
      ''' <summary>
      ''' Same connection contract as UserInformation_LoadChanged_DR: the caller supplies an
      ''' unopened connection, this method opens it, and closing the returned reader closes it
      ''' again.
      ''' </summary>
      Private Function UserInformation_LoadById_DR(ByVal UserId As Integer, gartaNiaConnection As SqlConnection) As SqlDataReader
         Dim cmd As SqlCommand = New SqlCommand("User_GetById", gartaNiaConnection)
         cmd.Parameters.Add("@UserId", SqlDbType.Int).Value = UserId
         cmd.CommandType = CommandType.StoredProcedure
         gartaNiaConnection.Open()
         Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
      End Function
      ''' <summary>
      ''' Column map for UserInformation_SelectAll. GetOrdinal needs every one of these columns in
      ''' the result, even though FillProperties copies only some of them.
      ''' </summary>
      Private Class UserInformation_LoadAll
         Inherits Fundamentals.Model.Providers.Database.Provider.StoredProcedureWrapperBase


         Public Sub New(ByVal dataReader As SqlDataReader)
            MyBase.New(dataReader)
         End Sub

         ''' <summary>
         ''' SqlDataReader.GetOrdinal tries an exact name match before a case-insensitive one, so
         ''' the lowercase "office" here still finds an "Office" column.
         ''' </summary>
         Protected Overrides Sub GetOrdinal()
            _UserId = GartaNiaDB.SQLDataReader.GetOrdinal("UserId")
            _DisplayName = GartaNiaDB.SQLDataReader.GetOrdinal("DisplayName")
            _Account = GartaNiaDB.SQLDataReader.GetOrdinal("Account")
            _Domain = GartaNiaDB.SQLDataReader.GetOrdinal("Domain")
            _HomeDirectory = GartaNiaDB.SQLDataReader.GetOrdinal("HomeDirectory")
            _FirstName = GartaNiaDB.SQLDataReader.GetOrdinal("FirstName")
            _LastName = GartaNiaDB.SQLDataReader.GetOrdinal("LastName")
            _Initials = GartaNiaDB.SQLDataReader.GetOrdinal("Initials")
            _Description = GartaNiaDB.SQLDataReader.GetOrdinal("Description")
            _WebPage = GartaNiaDB.SQLDataReader.GetOrdinal("WebPage")
            _Title = GartaNiaDB.SQLDataReader.GetOrdinal("Title")
            _Department = GartaNiaDB.SQLDataReader.GetOrdinal("Department")
            _Company = GartaNiaDB.SQLDataReader.GetOrdinal("Company")
            _Manager = GartaNiaDB.SQLDataReader.GetOrdinal("Manager")
            _Touched = GartaNiaDB.SQLDataReader.GetOrdinal("Touched")
            _Language = GartaNiaDB.SQLDataReader.GetOrdinal("Language")
            _DefaultDocumentStoreId = GartaNiaDB.SQLDataReader.GetOrdinal("DefaultDocumentStoreId")
            _SynchronizeSource = GartaNiaDB.SQLDataReader.GetOrdinal("SynchronizeSource")
            _SynchronizeFlag = GartaNiaDB.SQLDataReader.GetOrdinal("SynchronizeFlag")
            _Sid = GartaNiaDB.SQLDataReader.GetOrdinal("Sid")
            _DistinguishedName = GartaNiaDB.SQLDataReader.GetOrdinal("DistinguishedName")
            _Disabled = GartaNiaDB.SQLDataReader.GetOrdinal("Disabled")
            _office = GartaNiaDB.SQLDataReader.GetOrdinal("office")
            _UserType = GartaNiaDB.SQLDataReader.GetOrdinal("UserType")
            _HasPassword = GartaNiaDB.SQLDataReader.GetOrdinal("HasPassword")
            _NemIdPid = GartaNiaDB.SQLDataReader.GetOrdinal("NemIdPid")
            _IsDefinedBySetting = GartaNiaDB.SQLDataReader.GetOrdinal("IsDefinedBySetting")
         End Sub

         ''' <summary>
         ''' Ordinal slots, one per column. Their order does not need to match the result set,
         ''' because positions come from name lookup.
         ''' </summary>
         Private _UserId As Integer
         Private _DisplayName As Integer
         Private _Account As Integer
         Private _Domain As Integer
         Private _HomeDirectory As Integer
         Private _FirstName As Integer
         Private _LastName As Integer
         Private _Initials As Integer
         Private _Description As Integer
         Private _WebPage As Integer
         Private _Title As Integer
         Private _Department As Integer
         Private _Company As Integer
         Private _Manager As Integer
         Private _Touched As Integer
         Private _Language As Integer
         Private _DefaultDocumentStoreId As Integer
         Private _SynchronizeSource As Integer
         Private _SynchronizeFlag As Integer
         Private _Sid As Integer
         Private _DistinguishedName As Integer
         Private _Disabled As Integer
         Private _office As Integer
         Private _UserType As Integer
         Private _HasPassword As Integer
         Private _NemIdPid As Integer
         Private _IsDefinedBySetting As Integer

         Public ReadOnly Property UserId() As Integer
            Get
               Return GartaNiaDB.GetInteger(_UserId)
            End Get
         End Property

         ''' <summary>
         ''' DisplayName is read from a DisplayName column here, unlike the by-id wrapper, which has
         ''' UserName instead.
         ''' </summary>
         Public ReadOnly Property DisplayName() As String
            Get
               Return GartaNiaDB.GetString(_DisplayName)
            End Get
         End Property

         Public ReadOnly Property Account() As String
            Get
               Return GartaNiaDB.GetString(_Account)
            End Get
         End Property

         Public ReadOnly Property Domain() As String
            Get
               Return GartaNiaDB.GetString(_Domain)
            End Get
         End Property
         Public ReadOnly Property HomeDirectory() As String
            Get
               Return GartaNiaDB.GetString(_HomeDirectory)
            End Get
         End Property
         Public ReadOnly Property FirstName() As String
            Get
               Return GartaNiaDB.GetString(_FirstName)
            End Get
         End Property
         Public ReadOnly Property LastName() As String
            Get
               Return GartaNiaDB.GetString(_LastName)
            End Get
         End Property
         Public ReadOnly Property Initials() As String
            Get
               Return GartaNiaDB.GetString(_Initials)
            End Get
         End Property
         Public ReadOnly Property Description() As String
            Get
               Return GartaNiaDB.GetString(_Description)
            End Get
         End Property
         Public ReadOnly Property WebPage() As String
            Get
               Return GartaNiaDB.GetString(_WebPage)
            End Get
         End Property
         Public ReadOnly Property Title() As String
            Get
               Return GartaNiaDB.GetString(_Title)
            End Get
         End Property
         Public ReadOnly Property Department() As String
            Get
               Return GartaNiaDB.GetString(_Department)
            End Get
         End Property
         Public ReadOnly Property Company() As String
            Get
               Return GartaNiaDB.GetString(_Company)
            End Get
         End Property
         ''' <summary>
         ''' Manager holds an integer id and is copied to ManagerId, not resolved into a user
         ''' object.
         ''' </summary>
         Public ReadOnly Property Manager() As Integer
            Get
               Return GartaNiaDB.GetInteger(_Manager)
            End Get
         End Property
         ''' <summary>
         ''' Touched is read here but not copied by FillProperties, so LoadAll results carry no
         ''' change time.
         ''' </summary>
         Public ReadOnly Property Touched() As DateTime
            Get
               Return GartaNiaDB.GetDateTime(_Touched)
            End Get
         End Property
         Public ReadOnly Property Language() As Integer
            Get
               Return GartaNiaDB.GetInteger(_Language)
            End Get
         End Property
         Public ReadOnly Property DefaultDocumentStoreId() As Integer
            Get
               Return GartaNiaDB.GetInteger(_DefaultDocumentStoreId)
            End Get
         End Property
         Public ReadOnly Property SynchronizeSource() As Integer
            Get
               Return GartaNiaDB.GetInteger(_SynchronizeSource)
            End Get
         End Property
         Public ReadOnly Property SynchronizeFlag() As Integer
            Get
               Return GartaNiaDB.GetInteger(_SynchronizeFlag)
            End Get
         End Property
         Public ReadOnly Property Sid() As String
            Get
               Return GartaNiaDB.GetString(_Sid)
            End Get
         End Property
         Public ReadOnly Property DistinguishedName() As String
            Get
               Return GartaNiaDB.GetString(_DistinguishedName)
            End Get
         End Property
         ''' <summary>
         ''' Disabled is exposed but not copied, so disabled users still appear in LoadAll results
         ''' without a flag on the object.
         ''' </summary>
         Public ReadOnly Property Disabled() As Boolean
            Get
               Return GartaNiaDB.GetBoolean(_Disabled)
            End Get
         End Property

         Public ReadOnly Property office() As String
            Get
               Return GartaNiaDB.GetString(_office)
            End Get
         End Property
         ''' <summary>
         ''' UserType stays a raw Integer here; FillProperties does the enum conversion.
         ''' </summary>
         Public ReadOnly Property UserType() As Integer
            Get
               Return GartaNiaDB.GetInteger(_UserType)
            End Get
         End Property
         Public ReadOnly Property HasPassword() As Boolean
            Get
               Return GartaNiaDB.GetBoolean(_HasPassword)
            End Get
         End Property
         Public ReadOnly Property NemIdPid() As String
            Get
               Return GartaNiaDB.GetString(_NemIdPid)
            End Get
         End Property
         Public ReadOnly Property IsDefinedBySetting() As Boolean
            Get
               Return GartaNiaDB.GetBoolean(_IsDefinedBySetting)
            End Get
         End Property
      End Class
      ''' <summary>
      ''' Same columns as UserInformation_LoadAll, spelled "Office" instead of "office". Being a
      ''' distinct type, it selects the second FillProperties overload and backs LoadChanged.
      ''' </summary>
      Private Class UserInformation_LoadChanged
         Inherits Fundamentals.Model.Providers.Database.Provider.StoredProcedureWrapperBase


         Public Sub New(ByVal dataReader As SqlDataReader)
            MyBase.New(dataReader)
         End Sub

         ''' <summary>
         ''' Any column the changed-users procedure stops returning makes GetOrdinal throw here, so
         ''' this wrapper must stay in step with that result shape.
         ''' </summary>
         Protected Overrides Sub GetOrdinal()
            _UserId = GartaNiaDB.SQLDataReader.GetOrdinal("UserId")
            _DisplayName = GartaNiaDB.SQLDataReader.GetOrdinal("DisplayName")
            _Account = GartaNiaDB.SQLDataReader.GetOrdinal("Account")
            _Domain = GartaNiaDB.SQLDataReader.GetOrdinal("Domain")
            _HomeDirectory = GartaNiaDB.SQLDataReader.GetOrdinal("HomeDirectory")
            _FirstName = GartaNiaDB.SQLDataReader.GetOrdinal("FirstName")
            _LastName = GartaNiaDB.SQLDataReader.GetOrdinal("LastName")
            _Initials = GartaNiaDB.SQLDataReader.GetOrdinal("Initials")
            _Description = GartaNiaDB.SQLDataReader.GetOrdinal("Description")
            _WebPage = GartaNiaDB.SQLDataReader.GetOrdinal("WebPage")
            _Title = GartaNiaDB.SQLDataReader.GetOrdinal("Title")
            _Department = GartaNiaDB.SQLDataReader.GetOrdinal("Department")
            _Company = GartaNiaDB.SQLDataReader.GetOrdinal("Company")
            _Manager = GartaNiaDB.SQLDataReader.GetOrdinal("Manager")
            _Touched = GartaNiaDB.SQLDataReader.GetOrdinal("Touched")
            _Language = GartaNiaDB.SQLDataReader.GetOrdinal("Language")
            _DefaultDocumentStoreId = GartaNiaDB.SQLDataReader.GetOrdinal("DefaultDocumentStoreId")
            _SynchronizeSource = GartaNiaDB.SQLDataReader.GetOrdinal("SynchronizeSource")
            _SynchronizeFlag = GartaNiaDB.SQLDataReader.GetOrdinal("SynchronizeFlag")
            _Sid = GartaNiaDB.SQLDataReader.GetOrdinal("Sid")
            _DistinguishedName = GartaNiaDB.SQLDataReader.GetOrdinal("DistinguishedName")
            _Disabled = GartaNiaDB.SQLDataReader.GetOrdinal("Disabled")
            _Office = GartaNiaDB.SQLDataReader.GetOrdinal("Office")
            _UserType = GartaNiaDB.SQLDataReader.GetOrdinal("UserType")
            _HasPassword = GartaNiaDB.SQLDataReader.GetOrdinal("HasPassword")
            _NemIdPid = GartaNiaDB.SQLDataReader.GetOrdinal("NemIdPid")
            _IsDefinedBySetting = GartaNiaDB.SQLDataReader.GetOrdinal("IsDefinedBySetting")
         End Sub

         Private _UserId As Integer
         Private _DisplayName As Integer
         Private _Account As Integer
         Private _Domain As Integer
         Private _HomeDirectory As Integer
         Private _FirstName As Integer
         Private _LastName As Integer
         Private _Initials As Integer
         Private _Description As Integer
         Private _WebPage As Integer
         Private _Title As Integer
         Private _Department As Integer
         Private _Company As Integer
         Private _Manager As Integer
         Private _Touched As Integer
         Private _Language As Integer
         Private _DefaultDocumentStoreId As Integer
         Private _SynchronizeSource As Integer
         Private _SynchronizeFlag As Integer
         Private _Sid As Integer
         Private _DistinguishedName As Integer
         Private _Disabled As Integer
         Private _Office As Integer
         Private _UserType As Integer
         Private _HasPassword As Integer
         Private _NemIdPid As Integer
         Private _IsDefinedBySetting As Integer

         Public ReadOnly Property UserId() As Integer
            Get
               Return GartaNiaDB.GetInteger(_UserId)
            End Get
         End Property

         ''' <summary>
         ''' DisplayName maps straight to the object's DisplayName, as in the LoadAll wrapper.
         ''' </summary>
         Public ReadOnly Property DisplayName() As String
            Get
               Return GartaNiaDB.GetString(_DisplayName)
            End Get
         End Property

         Public ReadOnly Property Account() As String
            Get
               Return GartaNiaDB.GetString(_Account)
            End Get
         End Property

         Public ReadOnly Property Domain() As String
            Get
               Return GartaNiaDB.GetString(_Domain)
            End Get
         End Property
         Public ReadOnly Property HomeDirectory() As String
            Get
               Return GartaNiaDB.GetString(_HomeDirectory)
            End Get
         End Property
         Public ReadOnly Property FirstName() As String
            Get
               Return GartaNiaDB.GetString(_FirstName)
            End Get
         End Property
         Public ReadOnly Property LastName() As String
            Get
               Return GartaNiaDB.GetString(_LastName)
            End Get
         End Property
         Public ReadOnly Property Initials() As String
            Get
               Return GartaNiaDB.GetString(_Initials)
            End Get
         End Property
         Public ReadOnly Property Description() As String
            Get
               Return GartaNiaDB.GetString(_Description)
            End Get
         End Property
         Public ReadOnly Property WebPage() As String
            Get
               Return GartaNiaDB.GetString(_WebPage)
            End Get
         End Property
         Public ReadOnly Property Title() As String
            Get
               Return GartaNiaDB.GetString(_Title)
            End Get
         End Property
         Public ReadOnly Property Department() As String
            Get
               Return GartaNiaDB.GetString(_Department)
            End Get
         End Property
         Public ReadOnly Property Company() As String
            Get
               Return GartaNiaDB.GetString(_Company)
            End Get
         End Property
         Public ReadOnly Property Manager() As Integer
            Get
               Return GartaNiaDB.GetInteger(_Manager)
            End Get
         End Property
         ''' <summary>
         ''' Touched is mapped here too but, as with the LoadAll wrapper, FillProperties does not
         ''' copy it.
         ''' </summary>
         Public ReadOnly Property Touched() As DateTime
            Get
               Return GartaNiaDB.GetDateTime(_Touched)
            End Get
         End Property
         Public ReadOnly Property Language() As Integer
            Get
               Return GartaNiaDB.GetInteger(_Language)
            End Get
         End Property
         Public ReadOnly Property DefaultDocumentStoreId() As Integer
            Get
               Return GartaNiaDB.GetInteger(_DefaultDocumentStoreId)
            End Get
         End Property
         Public ReadOnly Property SynchronizeSource() As Integer
            Get
               Return GartaNiaDB.GetInteger(_SynchronizeSource)
            End Get
         End Property
         Public ReadOnly Property SynchronizeFlag() As Integer
            Get
               Return GartaNiaDB.GetInteger(_SynchronizeFlag)
            End Get
         End Property
         Public ReadOnly Property Sid() As String
            Get
               Return GartaNiaDB.GetString(_Sid)
            End Get
         End Property
         Public ReadOnly Property DistinguishedName() As String
            Get
               Return GartaNiaDB.GetString(_DistinguishedName)
            End Get
         End Property
         Public ReadOnly Property Disabled() As Boolean
            Get
               Return GartaNiaDB.GetBoolean(_Disabled)
            End Get
         End Property

         Public ReadOnly Property Office() As String
            Get
               Return GartaNiaDB.GetString(_Office)
            End Get
         End Property
         Public ReadOnly Property UserType() As Integer
            Get
               Return GartaNiaDB.GetInteger(_UserType)
            End Get
         End Property
         Public ReadOnly Property HasPassword() As Boolean
            Get
               Return GartaNiaDB.GetBoolean(_HasPassword)
            End Get
         End Property
         Public ReadOnly Property NemIdPid() As String
            Get
               Return GartaNiaDB.GetString(_NemIdPid)
            End Get
         End Property
         Public ReadOnly Property IsDefinedBySetting() As Boolean
            Get
               Return GartaNiaDB.GetBoolean(_IsDefinedBySetting)

            End Get
         End Property

      End Class
      ''' <summary>
      ''' Column map for User_GetById. It differs from the other two wrappers: it reads UserName
      ''' instead of DisplayName and adds CustomData and DefaultPageId, the second of which LoadById
      ''' copies.
      ''' </summary>
      Private Class UserInformation_LoadById
         Inherits Fundamentals.Model.Providers.Database.Provider.StoredProcedureWrapperBase


         Public Sub New(ByVal dataReader As SqlDataReader)
            MyBase.New(dataReader)
         End Sub

         ''' <summary>
         ''' All 29 names must exist in the User_GetById result. CustomData is mapped here even
         ''' though LoadById never reads it.
         ''' </summary>
         Protected Overrides Sub GetOrdinal()
            _UserId = GartaNiaDB.SQLDataReader.GetOrdinal("UserId")
            _Account = GartaNiaDB.SQLDataReader.GetOrdinal("Account")
            _Domain = GartaNiaDB.SQLDataReader.GetOrdinal("Domain")
            _HomeDirectory = GartaNiaDB.SQLDataReader.GetOrdinal("HomeDirectory")
            _FirstName = GartaNiaDB.SQLDataReader.GetOrdinal("FirstName")
            _LastName = GartaNiaDB.SQLDataReader.GetOrdinal("LastName")
            _UserName = GartaNiaDB.SQLDataReader.GetOrdinal("UserName")
            _Initials = GartaNiaDB.SQLDataReader.GetOrdinal("Initials")
            _Description = GartaNiaDB.SQLDataReader.GetOrdinal("Description")
            _WebPage = GartaNiaDB.SQLDataReader.GetOrdinal("WebPage")
            _Title = GartaNiaDB.SQLDataReader.GetOrdinal("Title")
            _Department = GartaNiaDB.SQLDataReader.GetOrdinal("Department")
            _Company = GartaNiaDB.SQLDataReader.GetOrdinal("Company")
            _Manager = GartaNiaDB.SQLDataReader.GetOrdinal("Manager")
            _Touched = GartaNiaDB.SQLDataReader.GetOrdinal("Touched")
            _Language = GartaNiaDB.SQLDataReader.GetOrdinal("Language")
            _DefaultDocumentStoreId = GartaNiaDB.SQLDataReader.GetOrdinal("DefaultDocumentStoreId")
            _SynchronizeSource = GartaNiaDB.SQLDataReader.GetOrdinal("SynchronizeSource")
            _SynchronizeFlag = GartaNiaDB.SQLDataReader.GetOrdinal("SynchronizeFlag")
            _Sid = GartaNiaDB.SQLDataReader.GetOrdinal("Sid")
            _DistinguishedName = GartaNiaDB.SQLDataReader.GetOrdinal("DistinguishedName")
            _Disabled = GartaNiaDB.SQLDataReader.GetOrdinal("Disabled")
            _Office = GartaNiaDB.SQLDataReader.GetOrdinal("Office")
            _CustomData = GartaNiaDB.SQLDataReader.GetOrdinal("CustomData")
            _UserType = GartaNiaDB.SQLDataReader.GetOrdinal("UserType")
            _HasPassword = GartaNiaDB.SQLDataReader.GetOrdinal("HasPassword")
            _NemIdPid = GartaNiaDB.SQLDataReader.GetOrdinal("NemIdPid")
            _DefaultPageId = GartaNiaDB.SQLDataReader.GetOrdinal("DefaultPageId")
            _IsDefinedBySetting = GartaNiaDB.SQLDataReader.GetOrdinal("IsDefinedBySetting")


         End Sub

         Private _UserId As Integer
         Private _Account As Integer
         Private _Domain As Integer
         Private _HomeDirectory As Integer
         Private _FirstName As Integer
         Private _LastName As Integer
         Private _UserName As Integer
         Private _Initials As Integer
         Private _Description As Integer
         Private _WebPage As Integer
         Private _Title As Integer
         Private _Department As Integer
         Private _Company As Integer
         Private _Manager As Integer
         Private _Touched As Integer
         Private _Language As Integer
         Private _DefaultDocumentStoreId As Integer
         Private _SynchronizeSource As Integer
         Private _SynchronizeFlag As Integer
         Private _Sid As Integer
         Private _DistinguishedName As Integer
         Private _Disabled As Integer
         Private _Office As Integer
         Private _CustomData As Integer
         Private _UserType As Integer
         Private _HasPassword As Integer
         Private _NemIdPid As Integer
         Private _DefaultPageId As Integer
         Private _IsDefinedBySetting As Integer
         Public ReadOnly Property UserId() As Integer
            Get
               Return GartaNiaDB.GetInteger(_UserId)
            End Get
         End Property
         Public ReadOnly Property Account() As String
            Get
               Return GartaNiaDB.GetString(_Account)
            End Get
         End Property
         Public ReadOnly Property Domain() As String
            Get
               Return GartaNiaDB.GetString(_Domain)
            End Get
         End Property
         Public ReadOnly Property HomeDirectory() As String
            Get
               Return GartaNiaDB.GetString(_HomeDirectory)
            End Get
         End Property
         Public ReadOnly Property FirstName() As String
            Get
               Return GartaNiaDB.GetString(_FirstName)
            End Get
         End Property
         Public ReadOnly Property LastName() As String
            Get
               Return GartaNiaDB.GetString(_LastName)
            End Get
         End Property
         ''' <summary>
         ''' UserName is the value LoadById stores as the user's DisplayName.
         ''' </summary>
         Public ReadOnly Property UserName() As String
            Get
               Return GartaNiaDB.GetString(_UserName)
            End Get
         End Property
         Public ReadOnly Property Initials() As String
            Get
               Return GartaNiaDB.GetString(_Initials)
            End Get
         End Property
         Public ReadOnly Property Description() As String
            Get
               Return GartaNiaDB.GetString(_Description)
            End Get
         End Property
         Public ReadOnly Property WebPage() As String
            Get
               Return GartaNiaDB.GetString(_WebPage)
            End Get
         End Property
         Public ReadOnly Property Title() As String
            Get
               Return GartaNiaDB.GetString(_Title)
            End Get
         End Property
         Public ReadOnly Property Department() As String
            Get
               Return GartaNiaDB.GetString(_Department)
            End Get
         End Property
         Public ReadOnly Property Company() As String
            Get
               Return GartaNiaDB.GetString(_Company)
            End Get
         End Property
         Public ReadOnly Property Manager() As Integer
            Get
               Return GartaNiaDB.GetInteger(_Manager)
            End Get
         End Property
         Public ReadOnly Property Touched() As DateTime
            Get
               Return GartaNiaDB.GetDateTime(_Touched)
            End Get
         End Property
         Public ReadOnly Property Language() As Integer
            Get
               Return GartaNiaDB.GetInteger(_Language)
            End Get
         End Property
         Public ReadOnly Property DefaultDocumentStoreId() As Integer
            Get
               Return GartaNiaDB.GetInteger(_DefaultDocumentStoreId)
            End Get
         End Property
         Public ReadOnly Property SynchronizeSource() As Integer
            Get
               Return GartaNiaDB.GetInteger(_SynchronizeSource)
            End Get
         End Property
         Public ReadOnly Property SynchronizeFlag() As Integer
            Get
               Return GartaNiaDB.GetInteger(_SynchronizeFlag)
            End Get
         End Property
         Public ReadOnly Property Sid() As String
            Get
               Return GartaNiaDB.GetString(_Sid)
            End Get
         End Property
         Public ReadOnly Property DistinguishedName() As String
            Get
               Return GartaNiaDB.GetString(_DistinguishedName)
            End Get
         End Property
         Public ReadOnly Property Disabled() As Boolean
            Get
               Return GartaNiaDB.GetBoolean(_Disabled)
            End Get
         End Property
         Public ReadOnly Property Office() As String
            Get
               Return GartaNiaDB.GetString(_Office)
            End Get
         End Property
         ''' <summary>
         ''' CustomData is available to this wrapper's users but is not carried into the
         ''' UserInformation object.
         ''' </summary>
         Public ReadOnly Property CustomData() As String
            Get
               Return GartaNiaDB.GetString(_CustomData)
            End Get
         End Property
         Public ReadOnly Property UserType() As Integer
            Get
               Return GartaNiaDB.GetInteger(_UserType)
            End Get
         End Property
         Public ReadOnly Property HasPassword() As Boolean
            Get
               Return GartaNiaDB.GetBoolean(_HasPassword)
            End Get
         End Property
         Public ReadOnly Property NemIdPid() As String
            Get
               Return GartaNiaDB.GetString(_NemIdPid)
            End Get
         End Property
         ''' <summary>
         ''' DefaultPageId exists only in this wrapper, so users from LoadAll and LoadChanged are
         ''' not given one.
         ''' </summary>
         Public ReadOnly Property DefaultPageId() As Integer
            Get
               Return GartaNiaDB.GetInteger(_DefaultPageId)
            End Get
         End Property

         Public ReadOnly Property IsDefinedBySetting() As Boolean
            Get
               Return GartaNiaDB.GetBoolean(_IsDefinedBySetting)
            End Get
         End Property

      End Class

      ''' <summary>
      ''' Loads every user row into a new list, never Nothing; an empty result gives an empty list.
      ''' Each row gets a fresh object filled by the LoadAll overload of FillProperties. The results
      ''' are not added to the provider cache.
      ''' </summary>
      Public Overrides Function LoadAll() As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Users.UserInformation)
         Dim dataReader As SqlDataReader = Nothing
         Dim wrapper As UserInformation_LoadAll = Nothing
         Dim returnValue As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Users.UserInformation)

         Try
            ' The reader owns its connection through CloseConnection, so the Finally's
            ' dataReader.Close also closes the connection.
            dataReader = UserInformation_LoadAll_DR()

            wrapper = New UserInformation_LoadAll(dataReader)

            ' Each pass reads the next row, and the wrapper properties reflect that row until the
            ' next Read.
            While wrapper.Read
               Dim userInformation As New GartaNia.Fundamentals.Model.Users.UserInformation(Me.Provider)
               FillProperties(userInformation, wrapper)
               returnValue.Add(userInformation)
            End While
         Catch ex As Exception

         Finally
            ' The wrapper is closed first and the raw reader second. Calling Close on an already
            ' closed SqlDataReader does nothing, so the double close holds whatever wrapper.Close
            ' does.
            If wrapper IsNot Nothing Then
               wrapper.Close()
            End If
            If dataReader IsNot Nothing Then
               dataReader.Close()
            End If
         End Try
         Return returnValue
      End Function

      ''' <summary>
      ''' Copies a LoadAll row into a user object. Domain and Office are included. DefaultPageId is
      ''' not in this wrapper and stays unset.
      ''' </summary>
      Private Sub FillProperties(ByVal userInformation As GartaNia.Fundamentals.Model.Users.UserInformation, ByVal wrapper As UserInformation_LoadAll)
         userInformation.UserId = wrapper.UserId
         userInformation.DisplayName = wrapper.DisplayName
         userInformation.Account = wrapper.Account
         userInformation.Domain = wrapper.Domain
         userInformation.Account = wrapper.Account
         userInformation.Initials = wrapper.Initials
         userInformation.FirstName = wrapper.FirstName
         userInformation.LastName = wrapper.LastName
         userInformation.Description = wrapper.Description
         userInformation.Title = wrapper.Title
         userInformation.Department = wrapper.Department
         userInformation.Company = wrapper.Company
         userInformation.ManagerId = wrapper.Manager
         userInformation.Office = wrapper.office
         ' A direct enum cast: an integer not defined in Enums.UserType is kept as it is, not
         ' rejected.
         userInformation.UserType = CType(wrapper.UserType, Enums.UserType)
         userInformation.HasPassword = wrapper.HasPassword
         userInformation.NemIdPid = wrapper.NemIdPid
         userInformation.Language = wrapper.Language
         userInformation.IsDefinedBySetting = wrapper.IsDefinedBySetting
      End Sub
      ''' <summary>
      ''' Overload for LoadChanged rows. It copies the same fields as the LoadAll overload, so
      ''' objects built by LoadAll and LoadChanged have the same shape.
      ''' </summary>
      Private Sub FillProperties(ByVal userInformation As GartaNia.Fundamentals.Model.Users.UserInformation, ByVal wrapper As UserInformation_LoadChanged)
         userInformation.UserId = wrapper.UserId
         userInformation.DisplayName = wrapper.DisplayName
         userInformation.Account = wrapper.Account
         userInformation.Domain = wrapper.Domain
         userInformation.Account = wrapper.Account
         userInformation.Initials = wrapper.Initials
         userInformation.FirstName = wrapper.FirstName
         userInformation.LastName = wrapper.LastName
         userInformation.Description = wrapper.Description
         userInformation.Title = wrapper.Title
         userInformation.Department = wrapper.Department
         userInformation.Company = wrapper.Company
         userInformation.ManagerId = wrapper.Manager
         userInformation.Office = wrapper.Office
         userInformation.UserType = CType(wrapper.UserType, Enums.UserType)
         userInformation.HasPassword = wrapper.HasPassword
         userInformation.NemIdPid = wrapper.NemIdPid
         userInformation.Language = wrapper.Language
         userInformation.IsDefinedBySetting = wrapper.IsDefinedBySetting

      End Sub
      ''' <summary>
      ''' Returns the users that UserInformation_SelectChanged yields for lastRun, in a new list
      ''' that is empty rather than Nothing when no rows come back. Exceptions propagate, and the
      ''' Using blocks still close the reader and dispose the connection on the way out.
      ''' </summary>
      Friend Overloads Function LoadChanged(lastRun As DateTime) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Users.UserInformation)
         Dim returnValue As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Users.UserInformation)

         Using gartaNiaConnection As New SqlConnection(DatabaseProvider.ConnectionString)

            ' The connection is opened inside UserInformation_LoadChanged_DR. The inner Using
            ' disposes the reader before the outer one disposes the connection.
            Using dataReader = UserInformation_LoadChanged_DR(lastRun, gartaNiaConnection)

               Dim wrapper As New UserInformation_LoadChanged(dataReader)
               Try
                  ' One new object per row. Results are not cached, so a later LoadById for these
                  ' ids still goes to the database unless another path filled the cache.
                  While wrapper.Read
                     Dim userInformation As New GartaNia.Fundamentals.Model.Users.UserInformation(Me.Provider)
                     FillProperties(userInformation, wrapper)

                     returnValue.Add(userInformation)
                  End While
               Finally
                  If wrapper IsNot Nothing Then
                     wrapper.Close()
                  End If
                  If dataReader IsNot Nothing Then
                     dataReader.Close()
                  End If
               End Try
            End Using
         End Using
         ' The list is returned only after both Using blocks have released the reader and
         ' connection.
         Return returnValue
      End Function
   End Class


End Namespace

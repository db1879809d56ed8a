' Reads and writes user records through SQL Server stored procedures. It loads users by SID, loads
' web users, loads users allowed to view a record, saves users coming from directory
' synchronization, looks up ids, and handles sync flags, deletes and login attempts. Each method
' ending in _DR opens its own connection and returns a reader created with
' CommandBehavior.CloseConnection. The public Load methods wrap that reader in a typed reader, map
' each row with the FillProperties overload matching that reader type, and close it in Finally,
' which also releases the connection. Every method builds its connection from
' DatabaseProvider.ConnectionString, and the FillProperties overloads also read
' AvoidPreloadingLazyProperties.
Imports Microsoft.Data.SqlClient
Imports GartaNia.Fundamentals.Context
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Functions
Imports GartaNia.Fundamentals.CentralFunctions
Imports GartaNia.Fundamentals.CustomService
Imports GartaNia.Fundamentals.Functions.DB

Namespace Model.Providers.Database

Partial Public Class User
    Inherits Providers.Users.User

    ''' <summary>
    ''' Returns an open reader whose connection closes only when the caller closes the reader, so
    ''' every caller must close it, even on error. The two Boolean options are sent as bit
    ''' parameters and interpreted entirely by User_LoadPassword.
    ''' </summary>
    Private Function LoadPassword_DR(ByVal userAccount As String,
                                     ByVal domain As String,
                                     Optional ByVal checkEmailIfFailed As Boolean = False,
                                     Optional ByVal allowTemporaryPassword As Boolean = False) As SqlDataReader

        Dim sqlConnection = New SqlConnection(DatabaseProvider.ConnectionString)
        Dim sqlCommand = New SqlCommand("User_LoadPassword", sqlConnection)

        sqlCommand.Parameters.Add("@account", SqlDbType.NVarChar, 255).Value = userAccount
        sqlCommand.Parameters.Add("@domain", SqlDbType.NVarChar, 255).Value = domain
        sqlCommand.Parameters.Add("@checkEmailIfFailed", SqlDbType.Bit).Value = checkEmailIfFailed
        sqlCommand.Parameters.Add("@allowTemporaryPassword", SqlDbType.Bit).Value = allowTemporaryPassword

        sqlCommand.CommandType = CommandType.StoredProcedure
        sqlConnection.Open()
        ' CloseConnection ties the connection's lifetime to the reader, which is why the
        ' connection is not closed or disposed in this method.
        Return sqlCommand.ExecuteReader(CommandBehavior.CloseConnection)
    End Function


    ' LoadAllowedViewObjectUser 
    Public Overrides Function LoadAllowedViewObjectUsers(recordId As Integer, tableId As TableId) As GartaNiaObjectList(Of Model.Users.User)
        ' Starts as Nothing so the Finally block can tell whether the reader was ever created; if
        ' the _DR call or the wrapper constructor throws, there is nothing to close.
        Dim dr As User_LoadAllowedViewObject = Nothing
        Dim ObjectDataCol As New GartaNiaObjectList(Of Model.Users.User)

        Try

            dr = New User_LoadAllowedViewObject(User_LoadAllowedViewObject_DR(recordId, tableId))
            ' Each row becomes a new User bound to this provider; an empty result yields an empty
            ' list, never Nothing.
            While dr.Read()
                Dim newUser As New Model.Users.User(DatabaseProvider)
                FillProperties(newUser, dr)
                ObjectDataCol.Add(newUser)
            End While
        Finally
            If dr IsNot Nothing Then
                dr.Close()
            End If
        End Try

        Return ObjectDataCol
    End Function
    ''' <summary>
    ''' Overload chosen by the reader type User_LoadAllowedViewObject; it copies the identity,
    ''' naming, organisation and status columns that reader exposes, then optionally preloads
    ''' contact data.
    ''' </summary>
    Private Sub FillProperties(ByVal ObjectData As Model.Users.User, ByVal dr As User_LoadAllowedViewObject)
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
        ObjectData.Domain = dr.Domain
        ObjectData.Language = dr.Language
        ObjectData.IsDefinedBySetting = dr.IsDefinedBySetting
        ObjectData.Office = dr.Office
        ObjectData.WebPage = dr.WebPage
        ObjectData.Disabled = dr.Disabled
        ObjectData.Hidden = dr.Hidden
        ' The integer column is cast straight to the UserType enum with no range check, so a value
        ' with no matching member is kept as its raw number.
        ObjectData.UserType = CType(dr.UserType, UserType)
        ObjectData.NemIdPid = dr.NemIdPid
        ObjectData.DefaultPageId = dr.DefaultPageId


        ' When preloading is not suppressed, each user costs two more queries (email addresses and
        ' phones), issued while the outer reader is still being iterated; for 50 rows that is 100
        ' extra calls.
        If Not AvoidPreloadingLazyProperties Then
            ' Preload emailaddresses
            Dim objects As GartaNiaObjectList(Of Model.Users.EmailAddress) = Provider.EmailAddress.LoadByParent(TableId.User, ObjectData.UserId, False)
            ' A Nothing result is swapped for an empty list so callers can iterate EmailAddresses
            ' without a null check.
            If objects IsNot Nothing Then
                ObjectData.EmailAddresses = objects
            Else
                ObjectData.EmailAddresses = New GartaNiaObjectList(Of Model.Users.EmailAddress)
            End If

            ' Preload phones
            Dim phoneObjects As GartaNiaObjectList(Of Model.Users.Phone) = Provider.Phone.LoadByParent(TableId.User, ObjectData.UserId)
            ' Same rule as for email addresses: Phones is never left as Nothing after preloading.
            If phoneObjects IsNot Nothing Then
                ObjectData.Phones = phoneObjects
            Else
                ObjectData.Phones = New GartaNiaObjectList(Of Model.Users.Phone)
            End If
        End If

    End Sub
    ''' <summary>
    ''' The TableId enum is sent as its underlying integer; the returned reader owns the connection
    ''' as described for the other _DR methods.
    ''' </summary>
    Private Function User_LoadAllowedViewObject_DR(ByVal recordId As Integer,
                                                   ByVal tableId As TableId) As SqlDataReader
        Dim sqlConnection As New SqlConnection(DatabaseProvider.ConnectionString)
        Dim sqlCommand As New SqlCommand("User_LoadAllowedViewObject", sqlConnection)

        sqlCommand.Parameters.Add("@RecordId", SqlDbType.Int).Value = recordId
        sqlCommand.Parameters.Add("@TableId", SqlDbType.Int).Value = tableId

        sqlCommand.CommandType = CommandType.StoredProcedure
        sqlConnection.Open()
        Return sqlCommand.ExecuteReader(CommandBehavior.CloseConnection)
    End Function

    ''' <summary>
    ''' Runs User_ResetSynchronizeFlag for one synchronization source, with the enum sent as an
    ''' integer; nothing is returned to the caller.
    ''' </summary>
    Public Sub ResetSynchronizeFlag(ByVal SynchronizeSource As SynchronizeSource)
        Dim sqlConnection As New SqlConnection(DatabaseProvider.ConnectionString)
        Dim sqlCommand As New SqlCommand("User_ResetSynchronizeFlag", sqlConnection)
        Try
            ' Parameters
            sqlCommand.Parameters.Add("@SynchronizeSource", SqlDbType.Int).Value = SynchronizeSource


            ' Command.
            sqlCommand.CommandType = CommandType.StoredProcedure
            ' Excecute

            sqlConnection.Open()
            sqlCommand.ExecuteNonQuery()
        Finally
            ' Closing in Finally releases the connection even when Open or ExecuteNonQuery throws;
            ' Close on a connection that never opened does nothing.
            sqlConnection.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Runs User_DisableNotSynchronized for one synchronization source; like ResetSynchronizeFlag,
    ''' it opens and closes its own connection and returns nothing.
    ''' </summary>
    Public Sub DisableNotSynchronized(ByVal SynchronizeSource As SynchronizeSource)
        Dim sqlConnection As New SqlConnection(DatabaseProvider.ConnectionString)
        Dim sqlCommand As New SqlCommand("User_DisableNotSynchronized", sqlConnection)
        Try
            ' Parameters
            sqlCommand.Parameters.Add("@SynchronizeSource", SqlDbType.Int).Value = SynchronizeSource


            ' Command.
            sqlCommand.CommandType = CommandType.StoredProcedure
            ' Excecute

            sqlConnection.Open()
            sqlCommand.ExecuteNonQuery()
        Finally
            sqlConnection.Close()
        End Try

    End Sub
    ''' <summary>
    ''' Looks up a user id by SID within one synchronization source; sid is declared ByRef but is
    ''' only read here.
    ''' </summary>
    Public Function GetUserIdBySid(ByRef sid As String, ByVal synchronizeSource As SynchronizeSource) As Integer
        Dim sqlConnection As New SqlConnection(DatabaseProvider.ConnectionString)
        Dim sqlCommand As New SqlCommand("User_GetIdBySid", sqlConnection)
        Try
            ' Parameters
            sqlCommand.Parameters.Add("@Sid", SqlDbType.NVarChar, 100).Value = sid
            sqlCommand.Parameters.Add("@SynchronizeSource", SqlDbType.Int).Value = synchronizeSource


            ' A ReturnValue parameter captures the integer RETURN of the procedure, which SQL
            ' Server sets to 0 when the procedure has no explicit RETURN.
            sqlCommand.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
            ' Command.
            sqlCommand.CommandType = CommandType.StoredProcedure
            ' Excecute

            sqlConnection.Open()
            sqlCommand.ExecuteNonQuery()
        Finally
            sqlConnection.Close()
        End Try
        ' The parameter value is filled once ExecuteNonQuery completes, so it can still be read
        ' after the connection is closed.
        Return CType(sqlCommand.Parameters("@ReturnId").Value, Integer)
    End Function
    ''' <summary>
    ''' Saves a user from directory synchronization. It keeps the language settings already stored,
    ''' validates the caller and the language, falls back to the settings language when the current
    ''' one is not supported, and runs User_Save as the sync service user. It returns the id from
    ''' the procedure and hands the change text back through propertyChanges. Language problems
    ''' never stop the save; they only set a flag that triggers diagnostic logging afterwards.
    ''' </summary>
    Public Function SaveFromAD(ByVal user As Model.Users.User, ByRef propertyChanges As String, ByVal userSaveSourceCaller As UserSaveSourceCaller, ByVal writeEmptyLog As Boolean) As Integer
        ' Nullable snapshots, so a snapshot that was never taken stays distinguishable from a real
        ' value.
        Dim originalLanguageInDatabaseWhenStarted As Integer?
        Dim originalLanguageFromEntityWhenStarted As Integer?
        Dim originalIsDefinedBySettingFromEntityWhenStarted As Boolean?
        Dim isLanguageErrorOnSaving As Boolean = False
        Dim languageValidationDebugInfo As String = String.Empty

        Dim languageFromSettings As Languages
        ' For an existing user, Language and IsDefinedBySetting are overwritten from the stored
        ' row, so a sync run keeps the language choice already in the database instead of the
        ' incoming one.
        If user.UserId > 0 Then
            Dim userCurrentInDatabase = Model.Users.User.LoadById(Provider, user.UserId, False, False)
            If userCurrentInDatabase IsNot Nothing Then
                user.Language = userCurrentInDatabase.Language
                user.IsDefinedBySetting = userCurrentInDatabase.IsDefinedBySetting

            End If
        End If

        ' Snapshots the entity state after the database values were applied; the validation and
        ' the post-save logging compare against these values.
        If user IsNot Nothing Then
            originalLanguageInDatabaseWhenStarted = user.UserId
            originalLanguageFromEntityWhenStarted = user.Language
            originalIsDefinedBySettingFromEntityWhenStarted = user.IsDefinedBySetting

        End If

        ' The settings language is read once so the fallback below and the Danish/English check
        ' after the save use the same value.
        languageFromSettings = Settings.GetLanguageFromSettings(DatabaseProvider)
        ' Validation is advisory: any failure or exception only sets isLanguageErrorOnSaving, and
        ' the exception text is appended to the debug info so it reaches the later log.
        Try
            If Not Model.Users.User.IsUserSaveSourceCallerValid(userSaveSourceCaller, languageValidationDebugInfo) Then
                isLanguageErrorOnSaving = True
            End If


            If Not Model.Users.User.DebugAndLog_ValidateUserLanguageBeforeSave(DatabaseProvider, originalLanguageInDatabaseWhenStarted, originalLanguageFromEntityWhenStarted, originalIsDefinedBySettingFromEntityWhenStarted, languageValidationDebugInfo) Then
                isLanguageErrorOnSaving = True
            End If

        Catch ex As Exception
            isLanguageErrorOnSaving = True
            languageValidationDebugInfo &= vbCrLf & ex.ToString()

        End Try

        ' The parentheses around user.Language make VB pass a copy, so the check cannot change the
        ' property even through a ByRef parameter. On failure the language is replaced by the
        ' settings value before it is written.
        If Not Model.Users.User.CheckIsLanguageInSupportedActiveLanguages(DatabaseProvider, (user.Language), user.IsDefinedBySetting, languageFromSettings, languageValidationDebugInfo) Then
            isLanguageErrorOnSaving = True
            ' Set language from Settings
            user.Language = languageFromSettings
        End If

        ' The save opens a new connection; the LoadById call above does its own data access
        ' separately.
        Dim sqlConnection As New SqlConnection(DatabaseProvider.ConnectionString)
        Dim sqlCommand As New SqlCommand("User_Save", sqlConnection)

        sqlCommand.Parameters.Add("@UserId", SqlDbType.Int).Value = user.UserId
        sqlCommand.Parameters.Add("@UserName", SqlDbType.NVarChar, 255).Value = user.UserName

        sqlCommand.Parameters.Add("@Account", SqlDbType.NVarChar, 255).Value = user.Account
        sqlCommand.Parameters.Add("@Domain", SqlDbType.NVarChar, 50).Value = user.Domain
        sqlCommand.Parameters.Add("@HomeDirectory", SqlDbType.NVarChar, 255).Value = user.HomeDirectory

        sqlCommand.Parameters.Add("@Language", SqlDbType.Int).Value = user.Language
        sqlCommand.Parameters.Add("@firstname", SqlDbType.NVarChar, 100).Value = user.FirstName
        sqlCommand.Parameters.Add("@lastname", SqlDbType.NVarChar, 100).Value = user.LastName
        sqlCommand.Parameters.Add("@initials", SqlDbType.NVarChar, 20).Value = user.Initials
        sqlCommand.Parameters.Add("@description", SqlDbType.NVarChar, 500).Value = user.Description
        sqlCommand.Parameters.Add("@webpage", SqlDbType.NVarChar, 100).Value = user.WebPage
        sqlCommand.Parameters.Add("@title", SqlDbType.NVarChar, 64).Value = user.Title
        sqlCommand.Parameters.Add("@department", SqlDbType.NVarChar, 50).Value = user.Department

        sqlCommand.Parameters.Add("@company", SqlDbType.NVarChar, 30).Value = user.Company
        sqlCommand.Parameters.Add("@manager", SqlDbType.Int).Value = user.ManagerId
        sqlCommand.Parameters.Add("@sid", SqlDbType.NVarChar, 255).Value = user.Sid

        sqlCommand.Parameters.Add("@distinguishedname", SqlDbType.NVarChar, 500).Value = user.DistinguishedName

        sqlCommand.Parameters.Add("@synchronizesource", SqlDbType.Int).Value = user.SynchronizeSource
        sqlCommand.Parameters.Add("@synchronizeflag", SqlDbType.Int).Value = user.SynchronizeFlag

        sqlCommand.Parameters.Add("@disabled", SqlDbType.Bit).Value = user.Disabled

        ' Office gets an explicit DBNull because SqlClient treats a parameter whose Value is
        ' Nothing as not supplied, which makes the procedure fail or use its default instead of
        ' storing NULL.
        If user.Office IsNot Nothing Then
            sqlCommand.Parameters.Add("@office", SqlDbType.NVarChar).Value = user.Office
        Else
            sqlCommand.Parameters.Add("@office", SqlDbType.NVarChar).Value = DBNull.Value
        End If

        sqlCommand.Parameters.Add("@hidden", SqlDbType.Bit).Value = user.Hidden

        sqlCommand.Parameters.Add("@usertype", SqlDbType.Bit).Value = user.UserType

        sqlCommand.Parameters.Add("@NemIdPid", SqlDbType.NVarChar, 50).Value = user.NemIdPid

        sqlCommand.Parameters.Add("@Cpr", SqlDbType.NVarChar, 50).Value = user.Cpr

        sqlCommand.Parameters.Add("@DefaultPageId", SqlDbType.Int).Value = user.DefaultPageId

        ' Size -1 maps to nvarchar(max), so the procedure can return change text of any length
        ' through this output parameter.
        sqlCommand.Parameters.Add("@PropertyChanges", SqlDbType.NVarChar, -1).Direction = ParameterDirection.Output

        ' The acting user is fixed to the sync service id rather than
        ' DatabaseProvider.CurrentUser, and property-change text is always requested.
        sqlCommand.Parameters.Add("@CurrentUserId", SqlDbType.Int).Value = SpecialUserId.ADSyncService
        sqlCommand.Parameters.Add("@CreatePropertyChanges", SqlDbType.Bit).Value = True

        sqlCommand.Parameters.Add("@AccessClient", SqlDbType.Bit).Value = user.AccessClient
        sqlCommand.Parameters.Add("@AccessPortal", SqlDbType.Bit).Value = user.AccessPortal
        sqlCommand.Parameters.Add("@AccessMobile", SqlDbType.Bit).Value = user.AccessMobile
        sqlCommand.Parameters.Add("@AccessRelation", SqlDbType.Int).Value = user.AccessRelation

        sqlCommand.Parameters.Add("@PrimaryDepartment", SqlDbType.Int).Value = user.PrimaryDepartmentId
        sqlCommand.Parameters.Add("@HomeDirFixed", SqlDbType.NVarChar, 255).Value = user.HomeDirFixed

        sqlCommand.Parameters.Add("@TimeLimitedLogin", SqlDbType.Bit).Value = user.TimeLimitedLogin
        sqlCommand.Parameters.Add("@LoginFromDate", SqlDbType.DateTime).Value = Functions.DateTime.GetSqlDateOrDBNull(user.LoginFromDate)
        sqlCommand.Parameters.Add("@LoginToDate", SqlDbType.DateTime).Value = Functions.DateTime.GetSqlDateOrDBNull(user.LoginToDate)

        sqlCommand.Parameters.Add("@IsDefinedBySetting", SqlDbType.Bit).Value = user.IsDefinedBySetting
        sqlCommand.Parameters.Add("@ValidationType", SqlDbType.Int).Value = user.ValidationType
        sqlCommand.Parameters.Add("@DigitalValidationType", SqlDbType.Int).Value = user.DigitalValidationType

        ' Additional properties
        sqlCommand.Parameters.Add("@WriteEmptyLog", SqlDbType.Bit).Value = writeEmptyLog

        ' The procedure's RETURN value becomes the method's result and is read after the
        ' connection closes.
        sqlCommand.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
        ' Command.
        sqlCommand.CommandType = CommandType.StoredProcedure
        ' Excecute
        Try
            sqlConnection.Open()
            sqlCommand.ExecuteNonQuery()
        Finally
            sqlConnection.Close()
        End Try

        ' The output parameter is copied back to the caller's ByRef argument only after the
        ' command has finished.
        propertyChanges = CType(sqlCommand.Parameters("@PropertyChanges").Value, String)

        Dim userId = CType(sqlCommand.Parameters("@ReturnId").Value, Integer)

        ' Logging runs after the save has committed, and its exceptions are swallowed, so a
        ' logging problem cannot hide the saved user id.
        Try
            ' Logs when validation flagged an error, or in one extra case. For example, a user
            ' whose language was Danish when the save began, on a system whose settings language
            ' is English, is logged even if every check passed.
            If isLanguageErrorOnSaving OrElse (
                                                  originalLanguageFromEntityWhenStarted.HasValue AndAlso
                                                  originalLanguageFromEntityWhenStarted.Value = Languages.Danish AndAlso
                                                  languageFromSettings = Languages.English
                                              ) Then
                ' Prefixes the collected debug text with a header naming this save path before it
                ' is handed to the logger.
                languageValidationDebugInfo = "~~~~ User_Save (SaveFromAD) ~~~~" & vbCrLf & languageValidationDebugInfo
                Model.Users.User.DebugAndLog_CheckLanguageOnSaving(DatabaseProvider, originalLanguageInDatabaseWhenStarted, originalLanguageFromEntityWhenStarted, user.Language, originalIsDefinedBySettingFromEntityWhenStarted, user.IsDefinedBySetting, languageValidationDebugInfo, CallerSource.General, isLanguageErrorOnSaving, userSaveSourceCaller)
            End If

        Catch ex As Exception
        End Try

        Return userId

    End Function

    ''' <summary>
    ''' Same pattern as GetUserIdBySid: the id is the integer RETURN of User_GetIdByAccount, and
    ''' account is ByRef but only read.
    ''' </summary>
    Public Function GetUserIdByAccount(ByRef account As String, ByVal domain As String) As Integer
        Dim sqlConnection As New SqlConnection(DatabaseProvider.ConnectionString)
        Dim sqlCommand As New SqlCommand("User_GetIdByAccount", sqlConnection)
        Try
            ' Parameters
            sqlCommand.Parameters.Add("@Account", SqlDbType.NVarChar, 50).Value = account
            sqlCommand.Parameters.Add("@Domain", SqlDbType.NVarChar, 50).Value = domain


            sqlCommand.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
            ' Command.
            sqlCommand.CommandType = CommandType.StoredProcedure
            ' Excecute

            sqlConnection.Open()
            sqlCommand.ExecuteNonQuery()
        Finally
            sqlConnection.Close()
        End Try
        Return CType(sqlCommand.Parameters("@ReturnId").Value, Integer)
    End Function

    ''' <summary>
    ''' Returns the UserGuid column from User_GetGuid, or Nothing when no row comes back; if several
    ''' rows come back, the last one read wins.
    ''' </summary>
    Public Overrides Function GetUserGuid(userId As Integer) As String
        Dim sqlConnection As New SqlConnection(DatabaseProvider.ConnectionString)
        Dim sqlCommand As New SqlCommand("User_GetGuid", sqlConnection)
        Dim dr As SqlDataReader

        Dim userGuid As String = Nothing
        Try
            ' Parameters.
            sqlCommand.Parameters.Add("@UserId", SqlDbType.Int).Value = userId
            sqlCommand.Parameters.Add("@ReturnId", SqlDbType.NVarChar).Direction = ParameterDirection.ReturnValue

            ' Command.
            sqlCommand.CommandType = CommandType.StoredProcedure

            ' Excecute
            sqlConnection.Open()
            dr = sqlCommand.ExecuteReader(CommandBehavior.CloseConnection)
            While dr.Read()
                ' ToString on the column value means a database NULL comes back as an empty string
                ' rather than Nothing.
                userGuid = dr("UserGuid").ToString()
            End While

        Finally
            sqlConnection.Close()
        End Try

        Return userGuid

    End Function

    ''' <summary>
    ''' Creates an unsaved user bound to this provider; no database call is made.
    ''' </summary>
    Public Function CreateEmptyUser() As Model.Users.User
        Return New Model.Users.User(DatabaseProvider)
    End Function


    ''' <summary>
    ''' Changes only the in-memory user; nothing is written to the database here.
    ''' </summary>
    Public Sub ChangeUserName(ByVal user As Model.Users.User, ByVal userName As String, ByVal domain As String)
        user.UserName = userName
        user.Domain = domain
    End Sub

    ''' <summary>
    ''' Runs User_ClearSyncronizedData with no parameters, opening and closing its own connection.
    ''' </summary>
    Public Overrides Sub ClearSycronizedData()
        Dim sqlConnection As New SqlConnection(DatabaseProvider.ConnectionString)
        Dim sqlCommand As New SqlCommand("User_ClearSyncronizedData", sqlConnection)
        Try
            ' Command.
            sqlCommand.CommandType = CommandType.StoredProcedure
            sqlConnection.Open()
            sqlCommand.ExecuteNonQuery()
        Finally
            sqlConnection.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Converts the procedure's integer RETURN to Boolean: 0 gives False and any other value gives
    ''' True, so RETURN 1 means the account is valid for that user id.
    ''' </summary>
    Public Overrides Function ValidateAccount(userId As Integer, account As String, domain As String) As Boolean
        Dim sqlConnection = New SqlConnection(DatabaseProvider.ConnectionString)
        Dim sqlCommand = New SqlCommand("User_ValidateAccount", sqlConnection)

        With sqlCommand.Parameters
            .Add("@UserId", SqlDbType.Int).Value = userId
            .Add("@Account", SqlDbType.NVarChar, 50).Value = account
            .Add("@Domain", SqlDbType.NVarChar, 50).Value = domain

            .Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
        End With

        sqlCommand.CommandType = CommandType.StoredProcedure

        Try
            sqlConnection.Open()
            sqlCommand.ExecuteNonQuery()
        Finally
            sqlConnection.Close()
        End Try

        Return CType(sqlCommand.Parameters("@ReturnId").Value, Boolean)
    End Function

    ''' <summary>
    ''' Records a web login attempt and returns the procedure's result rows as an open reader that
    ''' the caller must close. IpAddress has no declared size, so SqlClient infers it from the
    ''' value's length.
    ''' </summary>
    Private Function ClientMakeLoginAttempt_DR(ByVal loginName As String,
                                               ByVal ipAddress As String,
                                               ByVal domainName As String,
                                               ByVal loginType As Model.Web.WebLoginType) As SqlDataReader
        Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
        Dim cmd As New SqlCommand("WebLogin_MakeAttempt", cn)
        cmd.CommandType = CommandType.StoredProcedure
        With cmd.Parameters
            .Add("@Name", SqlDbType.NVarChar, 255).Value = loginName
            .Add("@IpAddress", SqlDbType.NVarChar).Value = ipAddress
            .Add("@Domain", SqlDbType.NVarChar, 255).Value = domainName
            .Add("@LoginType", SqlDbType.Int).Value = loginType
        End With
        cn.Open()
        Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
    End Function

    ''' <summary>
    ''' Deletes through User_Delete, sending the provider's current user as the acting user;
    ''' DatabaseProvider.CurrentUser must be set or the call fails before reaching the database.
    ''' </summary>
    Public Overrides Sub Delete(userId As Integer)
        Dim sqlConnection = New SqlConnection(DatabaseProvider.ConnectionString)
        Dim sqlCommand = New SqlCommand("User_Delete", sqlConnection)
        Dim sqlParameterCollection = sqlCommand.Parameters

        sqlParameterCollection.Add("@UserId", SqlDbType.Int).Value = userId
        sqlParameterCollection.Add("@CurrentUserId", SqlDbType.Int).Value = DatabaseProvider.CurrentUser.UserId

        sqlCommand.CommandType = CommandType.StoredProcedure
        Try
            sqlConnection.Open()
            sqlCommand.ExecuteNonQuery()
        Finally
            sqlConnection.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Returns Nothing when no row matches; only the first row is mapped, even if more rows come
    ''' back.
    ''' </summary>
    Public Overrides Function LoadBySID(sid As String) As Model.Users.User
        Dim dr As LoadUserBySID = Nothing
        Dim ObjectData As Model.Users.User = Nothing

        Try

            dr = New LoadUserBySID(LoadBySID_DR(sid))
            If dr.Read Then
                ObjectData = New Model.Users.User(DatabaseProvider)
                FillProperties(ObjectData, dr)
            End If

        Finally
            If dr IsNot Nothing Then
                dr.Close()
            End If
        End Try

        Return ObjectData

    End Function

    ''' <summary>
    ''' Overload for the LoadUserBySID reader. Besides the common fields, it copies the SID,
    ''' synchronization fields, distinguished name, home directory data, password presence, custom
    ''' data and access flags.
    ''' </summary>
    Private Sub FillProperties(ByVal objectData As Model.Users.User, ByVal dr As LoadUserBySID)
        objectData.UserName = dr.UserName
        objectData.UserId = dr.UserId
        objectData.Account = dr.Account
        objectData.Initials = dr.Initials
        objectData.FirstName = dr.FirstName
        objectData.LastName = dr.LastName
        objectData.Description = dr.Description
        objectData.Title = dr.Title
        objectData.Department = dr.Department
        objectData.Company = dr.Company
        objectData.ManagerId = dr.Manager
        objectData.Domain = dr.Domain
        objectData.HomeDirectory = dr.HomeDirectory
        objectData.Domain = dr.Domain
        objectData.Language = dr.Language
        objectData.IsDefinedBySetting = dr.IsDefinedBySetting
        objectData.Office = dr.Office
        objectData.WebPage = dr.WebPage

        objectData.CustomData = dr.CustomData

        objectData.Disabled = dr.Disabled
        objectData.Sid = dr.Sid
        objectData.SynchronizeFlag = dr.SynchronizeFlag
        ' Integer columns are cast to their enums here and for AccessRelation below, without any
        ' range check.
        objectData.SynchronizeSource = CType(dr.SynchronizeSource, SynchronizeSource)
        objectData.DistinguishedName = dr.DistinguishedName

        objectData.Hidden = dr.Hidden
        objectData.HomeDirFixed = dr.HomeDirFixed
        objectData.UserType = CType(dr.UserType, UserType)

        objectData.HasPassword = dr.HasPassword

        objectData.NemIdPid = dr.NemIdPid

        objectData.DefaultPageId = dr.DefaultPageId


        ' Unlike the allowed-view overload, this branch loads no contact data; it leaves
        ' Addresses, EmailAddresses and Phones as Nothing.
        If Not AvoidPreloadingLazyProperties Then
            ' Addresses
            objectData.Addresses = Nothing
            If objectData.Addresses Is Nothing Then
            End If

            ' EmailAddresses
            objectData.EmailAddresses = Nothing
            If objectData.EmailAddresses Is Nothing Then
            End If

            ' Phones
            objectData.Phones = Nothing
            If objectData.Phones Is Nothing Then
            End If
        End If

        ' The access flags and primary department are copied whether or not preloading is avoided.
        objectData.AccessClient = dr.AccessClient
        objectData.AccessPortal = dr.AccessPortal
        objectData.AccessMobile = dr.AccessMobile
        objectData.AccessRelation = CType(dr.AccessRelation, UserAccessRelation)
        objectData.PrimaryDepartmentId = dr.PrimaryDepartment

    End Sub

    ''' <summary>
    ''' Single-parameter reader for User_LoadBySID; the SID is sent as nvarchar(255).
    ''' </summary>
    Private Function LoadBySID_DR(ByVal sid As String) As SqlDataReader
        Dim sqlConnection As New SqlConnection(DatabaseProvider.ConnectionString)
        Dim sqlCommand As New SqlCommand("User_LoadBySID", sqlConnection)

        sqlCommand.Parameters.Add("@sid", SqlDbType.NVarChar, 255).Value = sid

        sqlCommand.CommandType = CommandType.StoredProcedure
        sqlConnection.Open()
        Return sqlCommand.ExecuteReader(CommandBehavior.CloseConnection)
    End Function

    ''' <summary>
    ''' Same read-wrap-map-close pattern as LoadAllowedViewObjectUsers, using the UserLoadWeb
    ''' reader; no rows gives an empty list.
    ''' </summary>
    Public Overrides Function LoadWebUsers() As GartaNiaObjectList(Of Model.Users.User)
        Dim dr As UserLoadWeb = Nothing
        Dim ObjectDataCol As New GartaNiaObjectList(Of Model.Users.User)

        Try

            dr = New UserLoadWeb(UserLoadWeb_DR())
            While dr.Read()
                Dim newUser As New Model.Users.User(DatabaseProvider)
                FillProperties(newUser, dr)
                ObjectDataCol.Add(newUser)
            End While

        Finally
            If dr IsNot Nothing Then
                dr.Close()
            End If
        End Try

        Return ObjectDataCol
    End Function
    ''' <summary>
    ''' Overload for the UserLoadWeb reader. It copies the same fields as the SID overload, and its
    ''' preload branch likewise only sets the three contact collections to Nothing.
    ''' </summary>
    Private Sub FillProperties(ByVal ObjectData As Model.Users.User, ByVal dr As UserLoadWeb)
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
        ObjectData.SynchronizeSource = CType(dr.SynchronizeSource, SynchronizeSource)
        ObjectData.SynchronizeFlag = dr.SynchronizeFlag
        ObjectData.Sid = dr.Sid
        ObjectData.DistinguishedName = dr.DistinguishedName
        ObjectData.Disabled = dr.Disabled
        ObjectData.Office = dr.Office
        ObjectData.CustomData = dr.CustomData
        ObjectData.Hidden = dr.Hidden
        ObjectData.HomeDirFixed = dr.HomeDirFixed
        ObjectData.UserType = CType(dr.UserType, UserType)
        ObjectData.HasPassword = dr.HasPassword
        ObjectData.NemIdPid = dr.NemIdPid
        ObjectData.DefaultPageId = dr.DefaultPageId


        If Not AvoidPreloadingLazyProperties Then
            ' Addresses
            ObjectData.Addresses = Nothing
            If ObjectData.Addresses Is Nothing Then
            End If

            ' EmailAddresses
            ObjectData.EmailAddresses = Nothing
            If ObjectData.EmailAddresses Is Nothing Then
            End If

            ' Phones
            ObjectData.Phones = Nothing
            If ObjectData.Phones Is Nothing Then
            End If
        End If

        ObjectData.AccessClient = dr.AccessClient
        ObjectData.AccessPortal = dr.AccessPortal
        ObjectData.AccessMobile = dr.AccessMobile
        ObjectData.AccessRelation = CType(dr.AccessRelation, UserAccessRelation)
        ObjectData.PrimaryDepartmentId = dr.PrimaryDepartment
    End Sub
    ''' <summary>
    ''' Parameterless reader for User_LoadWebUsers; the connection closes when the UserLoadWeb
    ''' wrapper is closed.
    ''' </summary>
    Private Function UserLoadWeb_DR() As SqlDataReader
        Dim sqlConnection As New SqlConnection(DatabaseProvider.ConnectionString)
        Dim sqlCommand As New SqlCommand("User_LoadWebUsers", sqlConnection)
        sqlCommand.CommandType = CommandType.StoredProcedure
        sqlConnection.Open()
        Return sqlCommand.ExecuteReader(CommandBehavior.CloseConnection)
    End Function

    ''' <summary>
    ''' Same pattern again with the UserLoadMarkedAsWeb reader, whose rows are mapped by the
    ''' FillProperties overload that takes that reader type.
    ''' </summary>
    Public Overrides Function LoadMarkedAsWebUsers() As GartaNiaObjectList(Of Model.Users.User)
        Dim dr As UserLoadMarkedAsWeb = Nothing
        Dim ObjectDataCol As New GartaNiaObjectList(Of Model.Users.User)

        Try

            dr = New UserLoadMarkedAsWeb(UserLoadMarkedAsWeb_DR())
            While dr.Read()
                Dim newUser As New Model.Users.User(DatabaseProvider)
                FillProperties(newUser, dr)
                ObjectDataCol.Add(newUser)
            End While

        Finally
            If dr IsNot Nothing Then
                dr.Close()
            End If
        End Try

        Return ObjectDataCol
    End Function

End Class
End Namespace

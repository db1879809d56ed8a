' Persists and loads user records for a SQL Server-backed provider by calling stored procedures,
' each method building its own connection from the provider's connection string and closing it
' when the call ends. Save checks and, if needed, replaces the user's language, writes the user
' row through User_Save, and reads back the user id and two log entry ids. It then hands those ids
' to the part, phone, e-mail address, address and conversation savers, so each child save receives
' the same entry ids. Passwords are salted with a random string, hashed with Scrypt and stored
' with the salt, and the history check appends each stored salt to a candidate to compare it with
' old hashes. Loading goes through SelectById_DR and FillProperties, except that user ids -1 and
' -2 are answered by users built in memory without a database read.
Imports Microsoft.Data.SqlClient
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.Log
Imports SigningEnums
Imports GartaNia.Fundamentals.Model.Users

Namespace Model.Providers.Database
    Partial Public Class User
        Inherits Providers.Users.User

        ''' <summary>
        ''' Number of random bytes GetSalt() asks for; since GetSalt(Integer) is only called with
        ''' this value, every salt made here is 32 characters long.
        ''' </summary>
        Private Const SaltLengthLimit As Integer = 32

        ''' <summary>
        ''' The provider is handed to the base class; the DatabaseProvider property below casts the
        ''' inherited Provider back to Database.Provider, so the methods here need that concrete
        ''' type or the cast throws.
        ''' </summary>
        Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

        ''' <summary>
        ''' Read on every call rather than cached, so each method sees the provider's current
        ''' connection string, schema name and current user.
        ''' </summary>
        Private ReadOnly Property DatabaseProvider() As Database.Provider
            Get
                Return CType(Provider, Database.Provider)
            End Get
        End Property

        ''' <summary>
        ''' Creates an administrative user. DO NOT USE THIS ANYWHERE ELSE THAN FROM UPDATENOTE.
        ''' </summary>
        ''' <param name="user">Object user</param>
        ''' <returns>UserId saved</returns>
        Friend Overrides Function CreateAdministrativeUser(user As Model.Users.User) As Integer
            ' Writes through the same User_Save procedure as Save, but with fixed values: empty
            ' home directory, web page, sid and distinguished name, language 2, synchronize source
            ' and flag 1, not disabled and not hidden. Unlike Save it sends no
            ' @CreatePropertyChanges, custom data, CPR or login-window parameters, and saves no
            ' parts, contact lists or conversations.
            Dim databaseConnection = New SqlConnection(DatabaseProvider.ConnectionString)
            Dim dbCmd = New SqlCommand("User_Save", databaseConnection)

            dbCmd.Parameters.Add("@UserId", SqlDbType.Int).Value = user.UserId
            dbCmd.Parameters.Add("@UserName", SqlDbType.NVarChar, 255).Value = user.UserName
            dbCmd.Parameters.Add("@Account", SqlDbType.NVarChar, 255).Value = user.Account
            dbCmd.Parameters.Add("@Domain", SqlDbType.NVarChar, 50).Value = user.Domain
            dbCmd.Parameters.Add("@HomeDirectory", SqlDbType.NVarChar, 255).Value = ""
            dbCmd.Parameters.Add("@Language", SqlDbType.Int).Value = 2
            'We want to set the firstname and Initials as these fields does not exist on creation of GartaNia
            dbCmd.Parameters.Add("@firstname", SqlDbType.NVarChar, 100).Value = user.FirstName
            dbCmd.Parameters.Add("@lastname", SqlDbType.NVarChar, 100).Value = user.LastName
            dbCmd.Parameters.Add("@initials", SqlDbType.NVarChar, 20).Value = user.Initials
            dbCmd.Parameters.Add("@description", SqlDbType.NVarChar, 500).Value = user.Description
            dbCmd.Parameters.Add("@webpage", SqlDbType.NVarChar, 100).Value = ""
            dbCmd.Parameters.Add("@title", SqlDbType.NVarChar, 64).Value = user.Title
            dbCmd.Parameters.Add("@department", SqlDbType.NVarChar, 50).Value = user.Department
            dbCmd.Parameters.Add("@company", SqlDbType.NVarChar, 30).Value = user.Company
            dbCmd.Parameters.Add("@manager", SqlDbType.Int).Value = user.ManagerId
            dbCmd.Parameters.Add("@sid", SqlDbType.NVarChar, 255).Value = ""
            dbCmd.Parameters.Add("@distinguishedname", SqlDbType.NVarChar, 500).Value = ""
            dbCmd.Parameters.Add("@synchronizesource", SqlDbType.Int).Value = 1
            dbCmd.Parameters.Add("@synchronizeflag", SqlDbType.Int).Value = 1
            dbCmd.Parameters.Add("@disabled", SqlDbType.Bit).Value = False
            ' Office is the only text value here sent as DBNull when it is Nothing; the other
            ' strings are passed as they are.
            If user.Office IsNot Nothing Then
                dbCmd.Parameters.Add("@office", SqlDbType.NVarChar).Value = user.Office
            Else
                dbCmd.Parameters.Add("@office", SqlDbType.NVarChar).Value = DBNull.Value
            End If
            dbCmd.Parameters.Add("@Hidden", SqlDbType.Bit).Value = False

            dbCmd.Parameters.Add("@NemIdPid", SqlDbType.NVarChar, 50).Value = user.NemIdPid

            dbCmd.Parameters.Add("@DefaultPageId", SqlDbType.Int).Value = user.DefaultPageId
            ' The acting user comes from DatabaseProvider.CurrentUser here, while Save takes it
            ' from DatabaseProvider.UserId.
            dbCmd.Parameters.Add("@CurrentUserId", SqlDbType.Int).Value = DatabaseProvider.CurrentUser.UserId
            ' A size of -1 declares the output as NVarChar(max).
            dbCmd.Parameters.Add("@PropertyChanges", SqlDbType.NVarChar, -1).Direction = ParameterDirection.Output

            dbCmd.Parameters.Add("@AccessClient", SqlDbType.Bit).Value = user.AccessClient
            dbCmd.Parameters.Add("@AccessPortal", SqlDbType.Bit).Value = user.AccessPortal
            dbCmd.Parameters.Add("@AccessMobile", SqlDbType.Bit).Value = user.AccessMobile
            dbCmd.Parameters.Add("@AccessRelation", SqlDbType.Int).Value = CInt(user.AccessRelation)
            dbCmd.Parameters.Add("@PrimaryDepartment", SqlDbType.Int).Value = user.PrimaryDepartmentId
            ' The procedure's return value is taken as the user's id and written back into the
            ' passed object, so the caller's object carries the new id after the call.
            dbCmd.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
            dbCmd.CommandType = System.Data.CommandType.StoredProcedure
            ' Finally closes the connection even when ExecuteNonQuery throws; the exception still
            ' propagates and the id is then not read back.
            Try
                databaseConnection.Open()
                dbCmd.ExecuteNonQuery()
            Finally
                databaseConnection.Close()
            End Try
            user.UserId = CInt(dbCmd.Parameters("@ReturnId").Value)
            Return user.UserId
        End Function

        ''' <summary>
        ''' Save or update a user for a given provider
        ''' </summary>
        ''' <param name="user">The Object to be saved containing data for update/insert.</param>
        ''' <param name="saveAllProperties">If True, all properties are saved. If False, only the properties intended for SharePoint synchronization are saved.</param>
        ''' <param name="callerSource">The source from where the call is made</param>
        ''' <param name="userSaveSourceCaller">The form from where the user is saved. Otherwise, it is from SharePointSynchronization class.</param>
        ''' <returns>UserId</returns>
        ''' <remarks></remarks>
        Public Overrides Function Save(ByVal user As Model.Users.User, ByVal saveAllProperties As Boolean, ByVal callerSource As CallerSource, ByVal userSaveSourceCaller As UserSaveSourceCaller) As Integer
            'Löbende Overvågning DN-23617
            Dim previousUserId As Integer? = Nothing
            ' previousUserId, previousLanguage and previousIsDefinedBySetting are snapshots taken
            ' before any check can change user.Language, so the logging call at the end can
            ' compare the values before and after the save.
            Dim previousLanguage As Integer? = Nothing
            Dim previousIsDefinedBySetting As Boolean? = Nothing
            Dim sendError As Boolean = False
            Dim infoNotTwoDigitLanguageCode As String = String.Empty
            If user IsNot Nothing Then
                previousUserId = user.UserId
                previousLanguage = user.Language
                previousIsDefinedBySetting = user.IsDefinedBySetting
            End If
            ' Captured before the checks run; this value, not the user's property at send time, is
            ' what goes to @IsDefinedBySetting.
            Dim nativeIsDefinedBySetting As Boolean = user.IsDefinedBySetting
            ' Fallback language from settings; it replaces the user's language when the
            ' supported-language check fails, and it is part of the final logging condition.
            Dim defaultLanguage As GartaNia.Fundamentals.Enums.Languages = Settings.GetLanguageFromSettings(DatabaseProvider)

            Dim previousLanguageValue As Integer
            Dim dbCon As SqlConnection
            Dim dbCmd As SqlCommand
            Dim propertyChangeEntryId As Integer
            Dim propertyChangeEntryDataId As Integer
            ' Both checks only gather diagnostics: a failed check or an exception sets sendError
            ' and appends text to infoNotTwoDigitLanguageCode, but neither stops the save.
            Try
                If Not Model.Users.User.IsUserSaveSourceCallerValid(userSaveSourceCaller, infoNotTwoDigitLanguageCode) Then
                    sendError = True
                End If
                If Not Model.Users.User.DebugAndLog_ValidateUserLanguageBeforeSave(
                    DatabaseProvider,
                    previousUserId,
                    previousLanguage,
                    previousIsDefinedBySetting,
                    infoNotTwoDigitLanguageCode) Then sendError = True
            Catch ex As Exception
                sendError = True
                ' The full exception text goes into the diagnostic message, which is handed to the
                ' logging call later.
                infoNotTwoDigitLanguageCode += vbCrLf + ex.ToString()
            End Try
            ' Unlike the checks above, this check can change data: if it returns False,
            ' user.Language is overwritten with the settings default, and that value is sent as
            ' @Language and passed as the new language to the logging call.
            previousLanguageValue = user.Language
            If Not Model.Users.User.CheckIsLanguageInSupportedActiveLanguages(DatabaseProvider, previousLanguageValue, nativeIsDefinedBySetting, defaultLanguage, infoNotTwoDigitLanguageCode) Then
                sendError = True
                user.Language = CInt(defaultLanguage)
            End If
            ' Unlike CreateAdministrativeUser, the parameters below take their values from the
            ' user object, so the stored row mirrors the object.
            dbCon = New SqlConnection(DatabaseProvider.ConnectionString)
            dbCmd = New SqlCommand("User_Save", dbCon)

            dbCmd.Parameters.Add("@UserId", SqlDbType.Int).Value = user.UserId
            dbCmd.Parameters.Add("@UserName", SqlDbType.NVarChar, 255).Value = user.UserName
            dbCmd.Parameters.Add("@Account", SqlDbType.NVarChar, 255).Value = user.Account
            dbCmd.Parameters.Add("@Domain", SqlDbType.NVarChar, 50).Value = user.Domain
            dbCmd.Parameters.Add("@HomeDirectory", SqlDbType.NVarChar, 255).Value = user.HomeDirectory
            dbCmd.Parameters.Add("@Language", SqlDbType.Int).Value = user.Language
            'We want to set the firstname and Initials as these fields does not exist on creation of GartaNia
            dbCmd.Parameters.Add("@firstname", SqlDbType.NVarChar, 100).Value = user.FirstName
            dbCmd.Parameters.Add("@lastname", SqlDbType.NVarChar, 100).Value = user.LastName
            dbCmd.Parameters.Add("@initials", SqlDbType.NVarChar, 20).Value = user.Initials
            dbCmd.Parameters.Add("@description", SqlDbType.NVarChar, 500).Value = user.Description
            dbCmd.Parameters.Add("@webpage", SqlDbType.NVarChar, 100).Value = user.WebPage
            dbCmd.Parameters.Add("@title", SqlDbType.NVarChar, 64).Value = user.Title
            dbCmd.Parameters.Add("@department", SqlDbType.NVarChar, 50).Value = user.Department
            dbCmd.Parameters.Add("@company", SqlDbType.NVarChar, 30).Value = user.Company
            dbCmd.Parameters.Add("@manager", SqlDbType.Int).Value = user.ManagerId
            dbCmd.Parameters.Add("@sid", SqlDbType.NVarChar, 255).Value = user.Sid
            dbCmd.Parameters.Add("@distinguishedname", SqlDbType.NVarChar, 500).Value = user.DistinguishedName
            dbCmd.Parameters.Add("@synchronizesource", SqlDbType.Int).Value = user.SynchronizeSource
            dbCmd.Parameters.Add("@synchronizeflag", SqlDbType.Int).Value = user.SynchronizeFlag
            dbCmd.Parameters.Add("@disabled", SqlDbType.Bit).Value = user.Disabled

            ' Save always sends True here; CreateAdministrativeUser does not send the parameter.
            dbCmd.Parameters.Add("@CreatePropertyChanges", SqlDbType.Bit).Value = True

            If user.Office IsNot Nothing Then
                dbCmd.Parameters.Add("@office", SqlDbType.NVarChar).Value = user.Office
            Else
                dbCmd.Parameters.Add("@office", SqlDbType.NVarChar).Value = DBNull.Value
            End If
            dbCmd.Parameters.Add("@Hidden", SqlDbType.Bit).Value = user.Hidden
            ' CustomData is passed through RemoveIllegalXMLChars before sending, and
            ' @UpdateCustomData is always 1, so the stored custom data is replaced on each save.
            dbCmd.Parameters.Add("@CustomData", SqlDbType.NVarChar).Value = Gartania.StringHelperFunctions.String.RemoveIllegalXMLChars(user.CustomData)
            dbCmd.Parameters.Add("@UpdateCustomData", SqlDbType.Bit).Value = 1

            dbCmd.Parameters.Add("@HomeDirFixed", SqlDbType.NVarChar, 255).Value = user.HomeDirFixed
            dbCmd.Parameters.Add("@UserType", SqlDbType.Int).Value = user.UserType
            dbCmd.Parameters.Add("@NemIdPid", SqlDbType.NVarChar, 50).Value = user.NemIdPid

            dbCmd.Parameters.Add("@DefaultPageId", SqlDbType.Int).Value = user.DefaultPageId

            ' Here the output is declared with size 255, not as NVarChar(max) as in
            ' CreateAdministrativeUser.
            dbCmd.Parameters.Add("@PropertyChanges", SqlDbType.NVarChar, 255).Direction = ParameterDirection.Output
            dbCmd.Parameters.Add("@CurrentUserId", SqlDbType.Int).Value = DatabaseProvider.UserId

            ' The nullable flag is only added when it has a value; when it is Nothing the
            ' parameter is left out of the call.
            If user.PasswordIsTemporary IsNot Nothing Then
                dbCmd.Parameters.Add("@PasswordIsTemporary", SqlDbType.Bit).Value = user.PasswordIsTemporary
            End If
            dbCmd.Parameters.Add("@AccessClient", SqlDbType.Bit).Value = user.AccessClient
            dbCmd.Parameters.Add("@AccessPortal", SqlDbType.Bit).Value = user.AccessPortal
            dbCmd.Parameters.Add("@AccessMobile", SqlDbType.Bit).Value = user.AccessMobile
            dbCmd.Parameters.Add("@AccessRelation", SqlDbType.Int).Value = CInt(user.AccessRelation)
            dbCmd.Parameters.Add("@PrimaryDepartment", SqlDbType.Int).Value = user.PrimaryDepartmentId
            dbCmd.Parameters.Add("@CPR", SqlDbType.NVarChar, 50).Value = user.Cpr
            dbCmd.Parameters.Add("@CprAccepted", SqlDbType.Bit).Value = user.CPRAccepted
            dbCmd.Parameters.Add("@SynchronizeIdentifier", SqlDbType.NVarChar, 255).Value = user.SynchronizeIdentifier
            dbCmd.Parameters.Add("@TimeLimitedLogin", SqlDbType.Bit).Value = user.TimeLimitedLogin
            ' Login window dates go through GetSqlDateOrDBNull instead of being assigned directly
            ' like the other values.
            dbCmd.Parameters.Add("@LoginFromDate", SqlDbType.DateTime).Value = Functions.DateTime.GetSqlDateOrDBNull(user.LoginFromDate)
            dbCmd.Parameters.Add("@LoginToDate", SqlDbType.DateTime).Value = Functions.DateTime.GetSqlDateOrDBNull(user.LoginToDate)

            dbCmd.Parameters.Add("@IsDefinedBySetting", SqlDbType.Bit).Value = nativeIsDefinedBySetting

            dbCmd.Parameters.Add("@ValidationType", SqlDbType.Int).Value = user.ValidationType
            dbCmd.Parameters.Add("@DigitalValidationType", SqlDbType.Int).Value = user.DigitalValidationType

            ' The two log entry ids are read after the call and passed to every child saver below.
            dbCmd.Parameters.Add("@LogEntryId", SqlDbType.Int).Direction = ParameterDirection.Output
            dbCmd.Parameters.Add("@LogEntryDataId", SqlDbType.Int).Direction = ParameterDirection.Output
            dbCmd.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
            dbCmd.CommandType = System.Data.CommandType.StoredProcedure
            Try
                If 0 <> 0 Then
                    Model.General.SQLCommand_TrackParameters(dbCmd)
                End If
            Catch ex As Exception
            End Try
            ' The connection is closed in Finally; on an exception nothing below runs, so no child
            ' lists or conversations are saved.
            Try
                dbCon.Open()
                dbCmd.ExecuteNonQuery()
            Finally
                dbCon.Close()
            End Try
            'Catching the new user id generated
            user.UserId = CInt(dbCmd.Parameters("@ReturnId").Value)
            'Saving the property changes and logging
            Integer.TryParse(dbCmd.Parameters("@LogEntryId").Value.ToString(), propertyChangeEntryId)
            ' An output left as DBNull turns into an empty string, TryParse fails, and the id
            ' becomes 0, so the child savers below then receive 0 as the entry id.
            Integer.TryParse(dbCmd.Parameters("@LogEntryDataId").Value.ToString(), propertyChangeEntryDataId)
            ' Parts and contact lists are only saved when the procedure returned a positive id;
            ' the conversation items after this block are saved whatever the id is.
            If user.UserId > 0 Then

                ' Parts are saved with the NoCopy option and Integer.MinValue as the last
                ' argument, using the same entry ids as the user row.
                CType(DatabaseProvider.Part, Part).SaveList(user, propertyChangeEntryDataId, propertyChangeEntryId, Model.Part.Part.CopyPartsFromDocumentToParentFile.NoCopy, True, True, Integer.MinValue)
                '20180509: added Option to save Phone, EmailAddress and Address
                If saveAllProperties Then
                    ' With saveAllProperties False, phones, e-mail addresses and addresses are
                    ' skipped, and whatever is stored for them stays unchanged.
                    CType(DatabaseProvider.Phone, Phone).SaveList(TableId.Users, user.UserId, user.Phones, propertyChangeEntryId, propertyChangeEntryDataId)
                    CType(DatabaseProvider.EmailAddress, EmailAddress).SaveList(TableId.Users, user.UserId, user.EmailAddresses, propertyChangeEntryId, propertyChangeEntryDataId)
                    CType(DatabaseProvider.Address, Address).SaveList(TableId.Users, user.UserId, user.Addresses, propertyChangeEntryId, propertyChangeEntryDataId)
                End If
            End If
            'Conversation
            GartaNia.Fundamentals.Model.ConversationV2.Conversation.SaveListForObject(DatabaseProvider, user.UserId, TableId.Users, user.ConversationItems, propertyChangeEntryId, propertyChangeEntryDataId)

            ' The log call runs when any check set sendError, and also when the language before
            ' the save was 1 and the settings default is Danish, even if every check passed. For
            ' example, a user loaded with Language 1 on a system whose default is Danish is always
            ' logged on save.
            Try
                If sendError OrElse (previousLanguage.HasValue AndAlso previousLanguage.Value = 1 AndAlso defaultLanguage = Enums.Languages.Danish) Then
                    ' A header is put in front of the collected diagnostics so the logged text
                    ' names the procedure it came from.
                    infoNotTwoDigitLanguageCode = "~~~~ User_Save ~~~~" + vbCrLf + infoNotTwoDigitLanguageCode
                    Model.Users.User.DebugAndLog_CheckLanguageOnSaving(DatabaseProvider,
                                                                       previousUserId,
                                                                       previousLanguage,
                                                                       user.Language,
                                                                       previousIsDefinedBySetting,
                                                                       user.IsDefinedBySetting,
                                                                       infoNotTwoDigitLanguageCode,
                                                                       callerSource,
                                                                       sendError,
                                                                       userSaveSourceCaller)
                End If
            Catch ex2 As Exception
            End Try

            ' Exceptions from the logging call are swallowed, so the id is returned even when
            ' logging fails after the row has been written.
            Return user.UserId
        End Function

        ''' <summary>
        ''' Generate a string of arbitrary characters
        ''' </summary>
        ''' <returns>A string of random characters</returns>
        Private Shared Function GetSalt() As String
            ' ASCII.GetString turns each of the 32 bytes into one character, giving a 32-character
            ' string that is both appended to the password and stored as the salt.
            Return Text.Encoding.ASCII.GetString(GetSalt(SaltLengthLimit))
        End Function

        ''' <summary>
        ''' Generate an array of arbitrary bytes
        ''' </summary>
        ''' <param name="maximumSaltLength">The size of the array to generate</param>
        ''' <returns>A cryptographically strong array of bytes</returns>
        Private Shared Function GetSalt(maximumSaltLength As Integer) As Byte()
            ' VB array bounds are inclusive, so New Byte(n - 1) holds n bytes; for 32 the indices
            ' run from 0 to 31.
            Dim salt = New Byte(maximumSaltLength - 1) {}
            Using random = New Security.Cryptography.RNGCryptoServiceProvider()
                ' GetNonZeroBytes fills every position with a non-zero value, so the salt string
                ' holds no NUL characters.
                random.GetNonZeroBytes(salt)
            End Using
            Return salt
        End Function

        ''' <summary>
        ''' Set user password and salt for password.
        ''' </summary>
        ''' <param name="userId">Unique identifier</param>
        ''' <param name="password">New Password</param>
        ''' <param name="loginAction">Log password change</param>
        ''' <returns>Affected Rows</returns>
        Public Overrides Function SetPassword(ByVal userId As Integer, ByVal password As String, ByVal loginAction As Boolean) As Integer
            ' For Nothing or an empty string no database call is made, 0 is returned as the
            ' affected row count, and the stored password is left as it is.
            If password Is Nothing OrElse password = "" Then
                ' Be able to set ADOnly users back to none passworded user
                Return 0
            End If

            ' The salt is appended after the plain password before hashing and stored separately,
            ' so any later check has to append the stored salt to the candidate in the same order,
            ' as PasswordHistory_AlreadyUsed does.
            Dim salt = GetSalt()
            password += salt
            ' The salted password is hashed by the Scrypt library's encoder; its output string is
            ' what goes to @password.
            Dim encodedPassword = (New Scrypt.ScryptEncoder()).Encode(password)

            Dim databaseConnection As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim dbCmd As New SqlCommand("User_SetPasswordWithSalt", databaseConnection)
            With dbCmd.Parameters
                .Add("@userid", SqlDbType.Int).Value = userId
                .Add("@password", SqlDbType.NVarChar).Value = encodedPassword
                .Add("@salt", SqlDbType.NVarChar).Value = salt
                .Add("@loginAction", SqlDbType.Bit).Value = loginAction
            End With
            ' The procedure's return value is returned to the caller as the number of affected
            ' rows.
            dbCmd.Parameters.Add("@AffectedRows", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
            dbCmd.CommandType = CommandType.StoredProcedure
            Try
                databaseConnection.Open()
                dbCmd.ExecuteNonQuery()
            Finally
                databaseConnection.Close()
            End Try

            Return CInt(dbCmd.Parameters("@AffectedRows").Value)
        End Function

        ''' <summary>
        ''' Password History check
        ''' </summary>
        ''' <param name="userId">Unique identifier</param>
        ''' <param name="password">Password</param>
        ''' <param name="shiftValue">Since user was Inactive, the value will shift from the current value</param>
        ''' <returns></returns>
        Public Overrides Function PasswordHistory_AlreadyUsed(userId As Integer, password As String, shiftValue As Integer) As Boolean
            ' Stays False unless a history row with a non-empty salt matches the candidate; no
            ' rows returned also gives False.
            Dim alreadyUsed As Boolean = False

            Dim databaseConnection As New SqlConnection(DatabaseProvider.ConnectionString)
            ' The procedure receives the shift value along with the user id, so which history rows
            ' are returned depends on both.
            Dim dbCmd As New SqlCommand("UserPasswordHistory_LoadByUserId", databaseConnection)
            With dbCmd.Parameters
                .Add("@UserId", SqlDbType.Int).Value = userId
                .Add("@ShiftValue", SqlDbType.Int).Value = shiftValue
            End With
            dbCmd.CommandType = CommandType.StoredProcedure
            Dim dr As SqlDataReader = Nothing
            Try
                databaseConnection.Open()
                ' CloseConnection ties the connection to the reader, so closing the reader in
                ' Finally also closes the connection; the explicit check after it covers an Open
                ' that succeeded before ExecuteReader threw.
                dr = dbCmd.ExecuteReader(CommandBehavior.CloseConnection)

                While dr.Read
                    ' The hash is trimmed before use; the salt is used exactly as stored, since it
                    ' was appended untrimmed when the password was hashed.
                    Dim hashedValue As String = dr.Item("Hash").ToString().Trim
                    Dim salt As String = dr.Item("Salt").ToString()
                    Dim encoder As Scrypt.ScryptEncoder = New Scrypt.ScryptEncoder()

                    Dim passwordToCompare = password & salt
                    ' A row with an empty salt is skipped and never counts as a match, even if its
                    ' hash would match the bare password.
                    If Not String.IsNullOrEmpty(salt) AndAlso encoder.Compare(passwordToCompare, hashedValue) Then
                        'This password was used already; a new one must be found.
                        alreadyUsed = True
                        ' The first match decides the result, so the remaining rows are not
                        ' hashed.
                        Exit While
                    End If
                End While
            Finally
                If dr IsNot Nothing Then
                    dr.Close()
                End If
                If databaseConnection IsNot Nothing AndAlso databaseConnection.State = ConnectionState.Open Then
                    databaseConnection.Close()
                End If
            End Try

            Return alreadyUsed
        End Function

        ''' <summary>
        ''' Sets only the temporary-password flag through its own procedure, without touching the
        ''' rest of the user row.
        ''' </summary>
        Public Overrides Sub SetPasswordIsTemporary(userId As Integer, passwordIsTemporary As Boolean)
            Dim databaseConnection As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim dbCmd As New SqlCommand("User_SetPasswordIsTemporary", databaseConnection)
            With dbCmd.Parameters
                .Add("@userid", SqlDbType.Int).Value = userId
                .Add("@passwordIsTemporary", SqlDbType.Bit).Value = passwordIsTemporary
            End With
            dbCmd.CommandType = System.Data.CommandType.StoredProcedure
            ' Any exception propagates to the caller after the connection is closed.
            Try
                databaseConnection.Open()
                dbCmd.ExecuteNonQuery()
            Finally
                databaseConnection.Close()
            End Try
        End Sub

        ''' <summary>
        ''' Writes only the home directory for the given user through its own procedure.
        ''' </summary>
        Public Overrides Sub SetHomeDirectory(userId As Integer, homeDirectory As String)
            Dim databaseConnection As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim dbCmd As New SqlCommand("User_SetHomeDirectory", databaseConnection)
            With dbCmd.Parameters
                .Add("@userid", SqlDbType.Int).Value = userId
                .Add("@homeDirectory", SqlDbType.NVarChar).Value = homeDirectory
            End With
            dbCmd.Parameters.Add("@AffectedRows", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
            dbCmd.CommandType = System.Data.CommandType.StoredProcedure
            Try
                databaseConnection.Open()
                dbCmd.ExecuteNonQuery()
            Finally
                databaseConnection.Close()
            End Try
        End Sub

        ''' <summary>
        ''' Save newly found SID to a given user and logs it in log_entrydata.
        ''' </summary>
        ''' <param name="userId">User to have SID saved</param>
        ''' <param name="sid">The SID to save</param>
        ''' <remarks></remarks>
        Public Overrides Sub SaveSID(ByVal userId As Integer, ByVal sid As String)
            ' Writes only the sid for the given user; the logging described in the summary happens
            ' inside User_SaveSID.
            Dim databaseConnection = New SqlConnection(DatabaseProvider.ConnectionString)
            Dim dbCmd = New SqlCommand("User_SaveSID", databaseConnection)
            With dbCmd.Parameters
                .Add("@userid", SqlDbType.Int).Value = userId
                .Add("@Sid", SqlDbType.NVarChar, 255).Value = sid
            End With
            dbCmd.Parameters.Add("@AffectedRows", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
            dbCmd.CommandType = CommandType.StoredProcedure
            Try
                databaseConnection.Open()
                dbCmd.ExecuteNonQuery()
            Finally
                databaseConnection.Close()
            End Try
        End Sub

        ''' <summary>
        ''' All ids go to the procedure in a single call with the current user's id.
        ''' </summary>
        Public Overrides Sub HideUnhide(userIds As IEnumerable(Of Integer))
            Dim databaseConnection As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim dbCmd = New SqlCommand("User_HideUnhide", databaseConnection)


            ' The ids are joined into one comma-separated string; for example the ids 5, 12 and 40
            ' become "5,12,40", and an empty sequence becomes an empty string.
            dbCmd.Parameters.Add("@UserIdsCsv", SqlDbType.NVarChar).Value = String.Join(",", userIds.Select(Function(id) id.ToString()).ToArray())
            dbCmd.Parameters.Add("@CurrentUserId", SqlDbType.NVarChar).Value = DatabaseProvider.CurrentUser.UserId

            dbCmd.CommandType = System.Data.CommandType.StoredProcedure

            Try
                databaseConnection.Open()
                dbCmd.ExecuteNonQuery()
            Finally
                databaseConnection.Close()
            End Try

            databaseConnection.Dispose()
        End Sub

        ''' <summary>
        ''' Loads like LoadById but calls FillProperties with loadLazyProperties False, and loads no
        ''' conversation, linked picture or log entry; it returns Nothing when no row is found.
        ''' </summary>
        Public Function LoadByIdWithoutLazyProperties(ByVal userId As Integer) As Model.Users.User
            Dim data As Model.Users.User = Nothing
            Dim dr As User.SelectById = Nothing
            Using databaseConnection As SqlConnection = New SqlConnection(DatabaseProvider.ConnectionString)
                ' Ids -1 and -2 return built-in users before any connection is opened; leaving the
                ' Using block disposes the unopened connection.
                If userId = -1 Then
                    Return CreateAdminUser()
                ElseIf userId = -2 Then
                    Return CreateGartaNiaUser()
                Else
                    Try
                        ' SelectById_DR opens the connection itself, so the connection passed in
                        ' must still be closed.
                        dr = New User.SelectById(SelectById_DR(userId, databaseConnection))
                        If dr.Read Then
                            data = New Model.Users.User(DatabaseProvider)
                            FillProperties(data, dr, False)
                        End If
                    Finally
                        If dr IsNot Nothing Then
                            dr.Close()
                        End If
                    End Try
                End If
            End Using
            Return data
        End Function

        ''' <summary>
        ''' Ids -1 and -2 give built-in users; any other id is read from the database, and Nothing
        ''' is returned when no row exists.
        ''' </summary>
        Public Overrides Function LoadById(ByVal userId As Integer, Optional ByVal logAction As Boolean = False, Optional ByVal loadConversation As Boolean = False) As Model.Users.User
            Dim data As Model.Users.User = Nothing
            Dim dr As User.SelectById = Nothing
            Using databaseConnection As SqlConnection = New SqlConnection(DatabaseProvider.ConnectionString)
                If userId = -1 Then
                    data = CreateAdminUser()
                ElseIf userId = -2 Then
                    data = CreateGartaNiaUser()
                Else
                    Try
                        ' SelectById_DR opens the connection with CloseConnection, so closing the
                        ' reader in Finally also closes the connection.
                        dr = New User.SelectById(SelectById_DR(userId, databaseConnection))
                        If dr.Read Then
                            data = New Model.Users.User(DatabaseProvider)
                            FillProperties(data, dr, True)
                        End If
                    Finally
                        If dr IsNot Nothing Then
                            dr.Close()
                        End If
                    End Try
                End If
                ' Conversations are loaded only on request and only when a user was found, which
                ' includes the built-in users -1 and -2.
                If loadConversation AndAlso data IsNot Nothing Then data.ConversationItems = Provider.ConversationV2.LoadByParent(data.UserId, TableId.Users)
                If data IsNot Nothing Then
                    'Set if user has a linked picture
                    SetUserHasLinkedPicture(data)
                    ' Viewing is logged only on request, against the loaded user's id and with the
                    ' provider's user as the actor.
                    If logAction Then GartaNia.Fundamentals.Model.Log.LogEntry.Log(DatabaseProvider, data.UserId, TableId.Users, DatabaseProvider.UserId, GartaNia.Fundamentals.Model.Log.LogEntry.ActionType.ViewProperties, "", "", 0)
                End If
            End Using
            Return data
        End Function

        ''' <summary>
        ''' Builds the administrative user with id -1 in memory: language 2, the name
        ''' "Administrative user", empty text fields and all three access flags set.
        ''' </summary>
        Private Function CreateAdminUser() As Model.Users.User
            Dim data = New Model.Users.User(DatabaseProvider)
            data.UserId = -1
            data.Language = 2
            data.UserName = "Administrative user"

            data.Initials = ""
            data.FirstName = ""
            data.LastName = ""
            data.Company = ""
            data.Department = ""
            data.Description = ""
            data.Title = ""
            data.AccessClient = True
            data.AccessPortal = True
            data.AccessMobile = True
            Return data
        End Function

        ''' <summary>
        ''' Builds the id -2 user in memory, taking its language from GetDefaultLanguage; unlike
        ''' CreateAdminUser it sets no user name and no access flags.
        ''' </summary>
        Private Function CreateGartaNiaUser() As Model.Users.User
            Dim data = New Model.Users.User(DatabaseProvider)
            data.UserId = -2

            Dim language As Enums.Languages = GetDefaultLanguage(DatabaseProvider)
            data.Language = CInt(language)
            data.Initials = "gartaniataskrunne"
            data.FirstName = ""
            data.LastName = ""
            data.Company = ""
            data.Department = ""
            data.Description = ""
            data.Title = ""
            Return data
        End Function

        ''' <summary>
        ''' Copies every column of the current reader row into the user object, casting stored
        ''' integers to their enums. The CPR value is decrypted on read, and the lists are read only
        ''' when asked for and AvoidPreloadingLazyProperties is False.
        ''' </summary>
        Private Sub FillProperties(ByVal ObjectData As Model.Users.User, ByVal dr As User.SelectById, ByVal loadLazyProperties As Boolean)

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
            ObjectData.CustomData = dr.CustomData
            ObjectData.Disabled = dr.Disabled
            ObjectData.Sid = dr.Sid
            ObjectData.SynchronizeFlag = dr.SynchronizeFlag
            ObjectData.SynchronizeSource = CType(dr.SynchronizeSource, SynchronizeSource)
            ObjectData.DistinguishedName = dr.DistinguishedName
            ObjectData.Hidden = dr.Hidden
            ObjectData.HomeDirFixed = dr.HomeDirFixed
            ObjectData.UserType = CType(dr.UserType, UserType)
            ObjectData.HasPassword = dr.HasPassword
            ObjectData.NemIdPid = dr.NemIdPid
            ObjectData.DefaultPageId = dr.DefaultPageId
            ObjectData.PasswordIsTemporary = dr.PasswordIsTemporary

            ObjectData.AccessClient = dr.AccessClient
            ObjectData.AccessPortal = dr.AccessPortal
            ObjectData.AccessMobile = dr.AccessMobile
            ObjectData.AccessRelation = CType(dr.AccessRelation, UserAccessRelation)
            ObjectData.PrimaryDepartmentId = dr.PrimaryDepartment
            ObjectData.Cpr = Functions.Password.DecryptData(dr.CPR)
            ObjectData.CPRAccepted = dr.CPRAccepted
            ObjectData.SynchronizeIdentifier = dr.SynchronizeIdentifier
            ObjectData.TimeLimitedLogin = dr.TimeLimitedLogin
            ObjectData.LoginFromDate = dr.LoginFromDate
            ObjectData.LoginToDate = dr.LoginToDate
            ObjectData.PasswordLastChanged = dr.PasswordLastChanged
            ObjectData.SigningType = CType(dr.SigningType, SigningType)
            ObjectData.ValidationType = dr.ValidationType
            ObjectData.DigitalValidationType = dr.DigitalValidationType
            ObjectData.Blocked = dr.Blocked
            'New 2FA setup DN-26927
            ObjectData.Guid = If(String.IsNullOrEmpty(dr.GUID), System.Guid.Empty, New System.Guid(dr.GUID))
            ObjectData.AuthCreated = dr.AuthCreated
            ObjectData.AuthSecretKey = dr.AuthSecretKey

            ' Each list property is first set to Nothing and then read once, in that order; only
            ' the effect of the read on the object matters, since the locals are not used
            ' afterwards.
            If loadLazyProperties AndAlso Not AvoidPreloadingLazyProperties Then
                ' Load (but not save) Address for use on other forms, but only if AvoidPreloadingLazyProperties is False
                ObjectData.Addresses = Nothing
                Dim loadedAddresses = ObjectData.Addresses
                ObjectData.EmailAddresses = Nothing
                Dim loadedEmailAddresses = ObjectData.EmailAddresses
                ObjectData.Phones = Nothing
                Dim loadedPhones = ObjectData.Phones
            End If

        End Sub

        ''' <summary>
        ''' Unlike the other procedures here, the name is prefixed with DatabaseProvider.SchemaName.
        ''' The method opens the passed connection itself and returns a reader with CloseConnection,
        ''' so the caller must pass a closed connection and close the reader to release it.
        ''' </summary>
        Public Function SelectById_DR(ByVal UserId As Integer, ByVal gartaNiaConnection As SqlConnection) As SqlDataReader
            Dim dbCmd = New SqlCommand(DatabaseProvider.SchemaName & "User_GetById", gartaNiaConnection)
            dbCmd.Parameters.Add("@UserId", SqlDbType.Int).Value = UserId
            dbCmd.CommandType = CommandType.StoredProcedure
            gartaNiaConnection.Open()
            Return dbCmd.ExecuteReader(CommandBehavior.CloseConnection)
        End Function

    End Class
End Namespace

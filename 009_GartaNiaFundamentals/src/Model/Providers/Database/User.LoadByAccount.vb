' Reads users from SQL Server through stored procedures and turns result rows into
' Model.Users.User objects. Most loaders follow one pattern: a private _DR helper opens a
' connection, runs a named procedure and returns a reader opened with CloseConnection; the loader
' wraps that reader, reads one row or all rows, fills a new user through the FillProperties
' overload that matches the wrapper type, and closes the wrapper in Finally. The overloads differ
' in which columns they copy and in how they treat the address, email and phone collections under
' AvoidPreloadingLazyProperties. LoadByPassword chains two loaders: it first fetches the stored
' Password and Salt by account and domain and checks them with scrypt, and it falls back to a
' procedure that matches the password itself only when no salt is stored.
Imports GartaNia.Fundamentals.Extensions
Imports GartaNia

Namespace Model.Providers.Database
Partial Public Class User
    Inherits Providers.Users.User

  ''' <summary>
  ''' Returns one user per row of User_LoadActive, in the order the procedure yields them. No rows
  ''' gives an empty list, never Nothing. Each user is filled by the UserLoadActive overload of
  ''' FillProperties, which can run further email and phone queries for each row while this reader
  ''' is still open.
  ''' </summary>
  Public Overrides Function LoadActive() As GartaNiaObjectList(Of Model.Users.User)
    Dim ObjectList As New GartaNiaObjectList(Of Model.Users.User)
    Dim dr As UserLoadActive
    Try
      ' The reader was opened with CloseConnection, so closing it through this wrapper in Finally
      ' is what releases the connection, including when filling a row throws.
      dr = New UserLoadActive(UserLoadActive_DR())
      While dr.Read
        Dim ObjectData As New Model.Users.User(DatabaseProvider)
        FillProperties(ObjectData, dr)
        ObjectList.Add(ObjectData)
      End While
    Finally
      ' dr is still Nothing if UserLoadActive_DR or the wrapper constructor throws, so this check
      ' skips Close and lets the original exception propagate.
      If dr IsNot Nothing Then
        dr.Close()
      End If
    End Try
    Return ObjectList
  End Function

  ''' <summary>
  ''' Copies the active-user columns, which differ from the other overloads: FirstPing and LastPing
  ''' become LoginTime and LastPingTime, IP is copied, and CustomData, Sid, synchronization data and
  ''' the login date window are not set here.
  ''' </summary>
  Private Sub FillProperties(ObjectData As Model.Users.User, dr As UserLoadActive)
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
    ObjectData.LoginTime = dr.FirstPing
    ObjectData.LastPingTime = dr.LastPing
    ObjectData.IP = dr.IP
    ' CType does not check that the stored value matches a named member of the enum, so an
    ' unlisted number is kept as an unnamed enum value.
    ObjectData.UserType = CType(dr.UserType, Enums.UserType)
    ObjectData.HasPassword = dr.HasPassword
    ObjectData.NemIdPid = dr.NemIdPid
    ObjectData.DefaultPageId = dr.DefaultPageId
    ObjectData.AccessClient = dr.AccessClient
    ObjectData.AccessPortal = dr.AccessPortal
    ObjectData.AccessMobile = dr.AccessMobile
    ObjectData.AccessRelation = CType(dr.AccessRelation, Enums.UserAccessRelation)
    ObjectData.PrimaryDepartmentId = dr.PrimaryDepartment

    ' When this flag is set the method stops here and leaves EmailAddresses and Phones as the
    ' constructor set them. Otherwise both are queried now, once per user, keyed by Users_User and
    ' this user's UserId, so UserId must already be assigned above.
    If AvoidPreloadingLazyProperties Then Exit Sub

    ' A Nothing result is replaced by an empty list, so a user loaded this way can have
    ' EmailAddresses iterated without a null check. Phones below is handled the same way.
    Dim EmailAddresses_temp = Provider.EmailAddress.LoadByParent(Enums.TableId.Users_User, ObjectData.UserId, False)
    If EmailAddresses_temp IsNot Nothing Then
      ObjectData.EmailAddresses = EmailAddresses_temp
    Else
      ObjectData.EmailAddresses = New GartaNiaObjectList(Of Model.Users.EmailAddress)
    End If

    Dim Phones_temp = Provider.Phone.LoadByParent(Enums.TableId.Users_User, ObjectData.UserId)
    If Phones_temp IsNot Nothing Then
      ObjectData.Phones = Phones_temp
    Else
      ObjectData.Phones = New GartaNiaObjectList(Of Model.Users.Phone)
    End If
  End Sub

  ''' <summary>
  ''' Runs the parameterless User_LoadActive procedure. The connection is not disposed here because
  ''' the returned reader owns it through CloseConnection, so every caller must close that reader.
  ''' </summary>
  Private Function UserLoadActive_DR() As Microsoft.Data.SqlClient.SqlDataReader
    Dim Conn As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
    Dim cmd As New Microsoft.Data.SqlClient.SqlCommand("User_LoadActive", Conn)
    cmd.CommandType = CommandType.StoredProcedure
    Conn.Open()
    Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
  End Function

  ''' <summary>
  ''' Returns each GroupId from User_GetUserSubGroups as a string. For example, rows with 4 and 17
  ''' give the list "4", "17", and no rows gives an empty list. No user objects are built.
  ''' </summary>
  Public Overrides Function GetUserSubGroups(userId As Integer) As System.Collections.Generic.List(Of String)
    Dim Result As New System.Collections.Generic.List(Of String)
    Dim dr As GetUserSubGroupsDR
    Try
      dr = New GetUserSubGroupsDR(GetUserSubGroups_DR(userId))
      While dr.Read
        Result.Add(dr.GroupId.ToString())
      End While
    Finally
      If dr IsNot Nothing Then
        dr.Close()
      End If
    End Try
    Return Result
  End Function

  ''' <summary>
  ''' Follows the same connection ownership as the other _DR helpers. The user id is sent as an Int
  ''' parameter.
  ''' </summary>
  Private Function GetUserSubGroups_DR(userId As Integer) As Microsoft.Data.SqlClient.SqlDataReader
    Dim Conn As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
    Dim cmd As New Microsoft.Data.SqlClient.SqlCommand("User_GetUserSubGroups", Conn)
    cmd.Parameters.Add("@UserId", SqlDbType.Int).Value = userId
    cmd.CommandType = CommandType.StoredProcedure
    Conn.Open()
    Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
  End Function

  ''' <summary>
  ''' Uses the same procedure and FillProperties overload as LoadByAccount but keeps every row, so
  ''' an account that matches several users yields several entries. An unknown account yields an
  ''' empty list.
  ''' </summary>
  Public Overrides Function LoadAllByAccount(userAccount As String) As GartaNiaObjectList(Of Model.Users.User)
    Dim ObjectList As New GartaNiaObjectList(Of Model.Users.User)
    Dim dr As LoadUserByAccount
    Try
      dr = New LoadUserByAccount(LoadUserByAccount_DR(userAccount))
      While dr.Read
        Dim ObjectData As New Model.Users.User(DatabaseProvider)
        FillProperties(ObjectData, dr)
        ObjectList.Add(ObjectData)
      End While
    Finally
      If dr IsNot Nothing Then
        dr.Close()
      End If
    End Try
    Return ObjectList
  End Function

  ''' <summary>
  ''' Reads only the first row and returns Nothing when there is none. Any later rows are left
  ''' unread and are dropped when the reader closes.
  ''' </summary>
  Public Overrides Function LoadByAccount(userAccount As String) As Model.Users.User
    Dim ObjectData As Model.Users.User = Nothing
    Dim dr As LoadUserByAccount
    Try
      dr = New LoadUserByAccount(LoadUserByAccount_DR(userAccount))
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
  ''' Shared by LoadByAccount and LoadAllByAccount. Copies identity, directory and access columns
  ''' plus CustomData, Sid, synchronization data and the login date window, but not Blocked or any
  ''' password column, so callers that need those must use another loader.
  ''' </summary>
  Private Sub FillProperties(ObjectData As Model.Users.User, dr As LoadUserByAccount)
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
    ObjectData.SynchronizeSource = CType(dr.SynchronizeSource, Enums.SynchronizeSource)
    ObjectData.DistinguishedName = dr.DistinguishedName
    ObjectData.Hidden = dr.Hidden
    ObjectData.HomeDirFixed = dr.HomeDirFixed
    ObjectData.UserType = CType(dr.UserType, Enums.UserType)
    ObjectData.HasPassword = dr.HasPassword
    ObjectData.NemIdPid = dr.NemIdPid
    ObjectData.DefaultPageId = dr.DefaultPageId
    ' Each collection is set to Nothing and then read straight back through its property. The
    ' values read are discarded, so the effect is whatever the getter does when it finds Nothing,
    ' run now while the user is being filled. With the flag set, the collections keep their
    ' constructor state.
    If AvoidPreloadingLazyProperties = False Then
      ObjectData.Addresses = Nothing
      Dim loadedAddresses = ObjectData.Addresses
      ObjectData.EmailAddresses = Nothing
      Dim loadedEmailAddresses = ObjectData.EmailAddresses
      ObjectData.Phones = Nothing
      Dim loadedPhones = ObjectData.Phones
    End If
    ObjectData.AccessClient = dr.AccessClient
    ObjectData.AccessPortal = dr.AccessPortal
    ObjectData.AccessMobile = dr.AccessMobile
    ObjectData.AccessRelation = CType(dr.AccessRelation, Enums.UserAccessRelation)
    ObjectData.PrimaryDepartmentId = dr.PrimaryDepartment
    ' TimeLimitedLogin and the two dates are copied as stored. Nothing here compares them with the
    ' current time.
    ObjectData.TimeLimitedLogin = dr.TimeLimitedLogin
    ObjectData.LoginFromDate = dr.LoginFromDate
    ObjectData.LoginToDate = dr.LoginToDate
  End Sub

  ''' <summary>
  ''' The account is sent as NVarChar with size 255, and a longer string is cut to that size when
  ''' the parameter is sent.
  ''' </summary>
  Private Function LoadUserByAccount_DR(userAccount As String) As Microsoft.Data.SqlClient.SqlDataReader
    Dim Conn As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
    Dim cmd As New Microsoft.Data.SqlClient.SqlCommand("User_LoadByAccount", Conn)
    cmd.Parameters.Add("@account", SqlDbType.NVarChar, 255).Value = userAccount
    cmd.CommandType = CommandType.StoredProcedure
    Conn.Open()
    Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
  End Function

  ''' <summary>
  ''' Looks up one user by account and domain together and returns the first row, or Nothing when no
  ''' row matches.
  ''' </summary>
  Public Overrides Function LoadByAccountAndDomain(account As String, domain As String) As Model.Users.User
    Dim ObjectData As Model.Users.User = Nothing
    Dim dr As LoadByAccountAndDomain1
    Try
      dr = New LoadByAccountAndDomain1(LoadByAccountAndDomain_DR(account, domain))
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
  ''' Copies the LoadByAccount column set plus Blocked, AuthCreated and AuthSecretKey. No other
  ''' overload here sets the two Auth columns.
  ''' </summary>
  Private Sub FillProperties(ObjectData As Model.Users.User, dr As LoadByAccountAndDomain1)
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
    ObjectData.SynchronizeSource = CType(dr.SynchronizeSource, Enums.SynchronizeSource)
    ObjectData.DistinguishedName = dr.DistinguishedName
    ObjectData.Hidden = dr.Hidden
    ObjectData.HomeDirFixed = dr.HomeDirFixed
    ObjectData.UserType = CType(dr.UserType, Enums.UserType)
    ObjectData.HasPassword = dr.HasPassword
    ObjectData.NemIdPid = dr.NemIdPid
    ObjectData.DefaultPageId = dr.DefaultPageId
    If AvoidPreloadingLazyProperties = False Then
      ObjectData.Addresses = Nothing
      Dim loadedAddresses = ObjectData.Addresses
      ObjectData.EmailAddresses = Nothing
      Dim loadedEmailAddresses = ObjectData.EmailAddresses
      ObjectData.Phones = Nothing
      Dim loadedPhones = ObjectData.Phones
    End If
    ObjectData.AccessClient = dr.AccessClient
    ObjectData.AccessPortal = dr.AccessPortal
    ObjectData.AccessMobile = dr.AccessMobile
    ObjectData.AccessRelation = CType(dr.AccessRelation, Enums.UserAccessRelation)
    ObjectData.PrimaryDepartmentId = dr.PrimaryDepartment
    ObjectData.TimeLimitedLogin = dr.TimeLimitedLogin
    ObjectData.LoginFromDate = dr.LoginFromDate
    ObjectData.LoginToDate = dr.LoginToDate
    ObjectData.Blocked = dr.Blocked
    ObjectData.AuthCreated = dr.AuthCreated
    ObjectData.AuthSecretKey = dr.AuthSecretKey
  End Sub

  ''' <summary>
  ''' Both key values go to User_LoadByAccountAndDomain as NVarChar(255) parameters, with the same
  ''' truncation of longer input as the account lookup.
  ''' </summary>
  Private Function LoadByAccountAndDomain_DR(account As String, domain As String) As Microsoft.Data.SqlClient.SqlDataReader
    Dim Conn As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
    Dim cmd As New Microsoft.Data.SqlClient.SqlCommand("User_LoadByAccountAndDomain", Conn)
    cmd.Parameters.Add("@account", SqlDbType.NVarChar, 255).Value = account
    cmd.Parameters.Add("@domain", SqlDbType.NVarChar, 255).Value = domain
    cmd.CommandType = CommandType.StoredProcedure
    Conn.Open()
    Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
  End Function

  ''' <summary>
  ''' Finds the user whose NemIdPid matches, using the same single-row pattern: the first row is
  ''' returned, or Nothing when there is none.
  ''' </summary>
  Public Overrides Function LoadByNemIdPid(nemIdPid As String) As Model.Users.User
    Dim ObjectData As Model.Users.User = Nothing
    Dim dr As LoadUserByNemIdPid
    Try
      dr = New LoadUserByNemIdPid(LoadUserByNemIdPid_DR(nemIdPid))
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
  ''' Copies the LoadByAccount column set plus Blocked. It sets no Auth or password columns.
  ''' </summary>
  Private Sub FillProperties(ObjectData As Model.Users.User, dr As LoadUserByNemIdPid)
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
    ObjectData.SynchronizeSource = CType(dr.SynchronizeSource, Enums.SynchronizeSource)
    ObjectData.DistinguishedName = dr.DistinguishedName
    ObjectData.Hidden = dr.Hidden
    ObjectData.HomeDirFixed = dr.HomeDirFixed
    ObjectData.UserType = CType(dr.UserType, Enums.UserType)
    ObjectData.HasPassword = dr.HasPassword
    ObjectData.NemIdPid = dr.NemIdPid
    ObjectData.DefaultPageId = dr.DefaultPageId
    If AvoidPreloadingLazyProperties = False Then
      ObjectData.Addresses = Nothing
      Dim loadedAddresses = ObjectData.Addresses
      ObjectData.EmailAddresses = Nothing
      Dim loadedEmailAddresses = ObjectData.EmailAddresses
      ObjectData.Phones = Nothing
      Dim loadedPhones = ObjectData.Phones
    End If
    ObjectData.AccessClient = dr.AccessClient
    ObjectData.AccessPortal = dr.AccessPortal
    ObjectData.AccessMobile = dr.AccessMobile
    ObjectData.AccessRelation = CType(dr.AccessRelation, Enums.UserAccessRelation)
    ObjectData.PrimaryDepartmentId = dr.PrimaryDepartment
    ObjectData.TimeLimitedLogin = dr.TimeLimitedLogin
    ObjectData.LoginFromDate = dr.LoginFromDate
    ObjectData.LoginToDate = dr.LoginToDate
    ObjectData.Blocked = dr.Blocked
  End Sub

  ''' <summary>
  ''' The value is sent as NVarChar(255) to User_LoadByNemIdPid, and the connection is handed to the
  ''' returned reader.
  ''' </summary>
  Private Function LoadUserByNemIdPid_DR(nemIdPid As String) As Microsoft.Data.SqlClient.SqlDataReader
    Dim Conn As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
    Dim cmd As New Microsoft.Data.SqlClient.SqlCommand("User_LoadByNemIdPid", Conn)
    cmd.Parameters.Add("@NemIdPid", SqlDbType.NVarChar, 255).Value = nemIdPid
    cmd.CommandType = CommandType.StoredProcedure
    Conn.Open()
    Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
  End Function

  ''' <summary>
  ''' Uses the same single-row pattern, keyed by the cpr string, and returns Nothing when the
  ''' procedure yields no row.
  ''' </summary>
  Public Overrides Function LoadByCpr(cpr As String) As Model.Users.User
    Dim ObjectData As Model.Users.User = Nothing
    Dim dr As LoadUserByCpr
    Try
      dr = New LoadUserByCpr(LoadUserByCpr_DR(cpr))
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
  ''' Copies the same columns as the LoadUserByNemIdPid overload. A separate overload is needed
  ''' because the call picks FillProperties from the declared type of dr at compile time, and each
  ''' wrapper is its own type.
  ''' </summary>
  Private Sub FillProperties(ObjectData As Model.Users.User, dr As LoadUserByCpr)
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
    ObjectData.SynchronizeSource = CType(dr.SynchronizeSource, Enums.SynchronizeSource)
    ObjectData.DistinguishedName = dr.DistinguishedName
    ObjectData.Hidden = dr.Hidden
    ObjectData.HomeDirFixed = dr.HomeDirFixed
    ObjectData.UserType = CType(dr.UserType, Enums.UserType)
    ObjectData.HasPassword = dr.HasPassword
    ObjectData.NemIdPid = dr.NemIdPid
    ObjectData.DefaultPageId = dr.DefaultPageId
    If AvoidPreloadingLazyProperties = False Then
      ObjectData.Addresses = Nothing
      Dim loadedAddresses = ObjectData.Addresses
      ObjectData.EmailAddresses = Nothing
      Dim loadedEmailAddresses = ObjectData.EmailAddresses
      ObjectData.Phones = Nothing
      Dim loadedPhones = ObjectData.Phones
    End If
    ObjectData.AccessClient = dr.AccessClient
    ObjectData.AccessPortal = dr.AccessPortal
    ObjectData.AccessMobile = dr.AccessMobile
    ObjectData.AccessRelation = CType(dr.AccessRelation, Enums.UserAccessRelation)
    ObjectData.PrimaryDepartmentId = dr.PrimaryDepartment
    ObjectData.TimeLimitedLogin = dr.TimeLimitedLogin
    ObjectData.LoginFromDate = dr.LoginFromDate
    ObjectData.LoginToDate = dr.LoginToDate
    ObjectData.Blocked = dr.Blocked
  End Sub

  Private Function LoadUserByCpr_DR(cpr As String) As Microsoft.Data.SqlClient.SqlDataReader
    Dim Conn As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
    Dim cmd As New Microsoft.Data.SqlClient.SqlCommand("User_LoadByCpr", Conn)
    ' This key is declared with size 50, not 255 like the other string keys, so input longer than
    ' 50 characters is cut before it reaches the procedure.
    cmd.Parameters.Add("@Cpr", SqlDbType.NVarChar, 50).Value = cpr
    cmd.CommandType = CommandType.StoredProcedure
    Conn.Open()
    Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
  End Function

  ''' <summary>
  ''' Authenticates in two stages. LoadPassword fetches the stored Password, Salt and flags without
  ''' checking the password, and no user or HasPassword False ends the call with Nothing. A
  ''' non-empty Salt selects the scrypt check; a Salt that is Nothing or empty falls through to
  ''' User_LoadByPassword, which receives the plain password and decides the match itself.
  ''' </summary>
  Public Overrides Function LoadByPassword(userAccount As String, password As String, domain As String,
                          Optional checkEmailIfFailed As Boolean = False, Optional allowTemporaryPassword As Boolean = False, Optional userIP As String = "", Optional osInfo As String = "", Optional makeFailedLoginLog As Boolean = False, Optional makeAttemptCheck As Boolean = False) As Model.Users.User

    Dim ObjectData As Fundamentals.Model.Users.User = LoadPassword(userAccount, domain, checkEmailIfFailed, allowTemporaryPassword, "", "", False, False)

    If ObjectData Is Nothing OrElse Not ObjectData.HasPassword Then
      Return Nothing
    End If

    If Not String.IsNullOrEmpty(ObjectData.Salt) Then
      Dim Encoder As New GartaNia.Scrypt.ScryptEncoder()

      ' The salt is appended to the password, not prepended. For example, password "pw1" with Salt
      ' "s9" is compared as "pw1s9" against the stored Password, so any code that writes these
      ' hashes must join the two in the same order.
      Dim passHashWithSalt As String = password & ObjectData.Salt
      ' A scrypt result here is final: a match returns the user and a mismatch returns Nothing,
      ' and neither reaches the stored procedure check. A temporary password matches only where
      ' allowTemporaryPassword allows it.
      Dim valid = Encoder.Compare(passHashWithSalt, ObjectData.Password) AndAlso (allowTemporaryPassword OrElse Not ObjectData.PasswordIsTemporary.GetValueOrDefault())

      If valid Then
        Return ObjectData
      Else
        Return Nothing
      End If
    End If

    Dim dr As LoadUserByPassword
    ' ObjectData is cleared here so that, when the procedure returns no row, the check below
    ' rejects the login instead of returning the user that LoadPassword loaded.
    ObjectData = Nothing
    Try
      ' The second stage reloads the user through the LoadUserByPassword overload. The returned
      ' object therefore carries PasswordIsTemporary and PasswordLastChanged, but not the Password
      ' and Salt that LoadPassword copied.
      dr = New LoadUserByPassword(LoadByPassword_DR(userAccount, password, domain, checkEmailIfFailed, allowTemporaryPassword))
      If dr.Read Then
        ObjectData = New Model.Users.User(DatabaseProvider)
        FillProperties(ObjectData, dr)
      End If
    Finally
      If dr IsNot Nothing Then
        dr.Close()
      End If
    End Try

    If ObjectData Is Nothing Then
      Return Nothing
    End If

    ' The flag is captured before SetPassword runs and restored afterwards, so whatever
    ' SetPassword does to it, a password that was temporary is marked temporary again. True leads
    ' to SetPassword and then SetPasswordIsTemporary(UserId, True); False or Nothing leads to
    ' SetPassword only.
    Dim isTemporary As Boolean = ObjectData.PasswordIsTemporary.HasValue AndAlso ObjectData.PasswordIsTemporary.Value
    ' After the procedure accepts the password, the supplied password is passed to SetPassword for
    ' this user. ObjectData is not reloaded, so its fields still show the state from before this
    ' call.
    SetPassword(ObjectData.UserId, password, False)

    If isTemporary Then
      SetPasswordIsTemporary(ObjectData.UserId, True)
    End If

    Return ObjectData
  End Function

  Public Overrides Function ValidateEntraIdUser(accessToken As String) As String
    Return ""
  End Function


  ''' <summary>
  ''' Used only by the procedure-based second stage of LoadByPassword. Adds PasswordIsTemporary and
  ''' PasswordLastChanged to the NemIdPid column set and copies neither Password nor Salt.
  ''' </summary>
  Private Sub FillProperties(ObjectData As Model.Users.User, dr As LoadUserByPassword)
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
    ObjectData.SynchronizeSource = CType(dr.SynchronizeSource, Enums.SynchronizeSource)
    ObjectData.DistinguishedName = dr.DistinguishedName
    ObjectData.Hidden = dr.Hidden
    ObjectData.HomeDirFixed = dr.HomeDirFixed
    ObjectData.UserType = CType(dr.UserType, Enums.UserType)
    ObjectData.HasPassword = dr.HasPassword
    ObjectData.NemIdPid = dr.NemIdPid
    ObjectData.PasswordIsTemporary = dr.PasswordIsTemporary
    ObjectData.DefaultPageId = dr.DefaultPageId
    ObjectData.PasswordLastChanged = dr.PasswordLastChanged
    If AvoidPreloadingLazyProperties = False Then
      ObjectData.Addresses = Nothing
      Dim loadedAddresses = ObjectData.Addresses
      ObjectData.EmailAddresses = Nothing
      Dim loadedEmailAddresses = ObjectData.EmailAddresses
      ObjectData.Phones = Nothing
      Dim loadedPhones = ObjectData.Phones
    End If
    ObjectData.AccessClient = dr.AccessClient
    ObjectData.AccessPortal = dr.AccessPortal
    ObjectData.AccessMobile = dr.AccessMobile
    ObjectData.AccessRelation = CType(dr.AccessRelation, Enums.UserAccessRelation)
    ObjectData.PrimaryDepartmentId = dr.PrimaryDepartment
    ObjectData.TimeLimitedLogin = dr.TimeLimitedLogin
    ObjectData.LoginFromDate = dr.LoginFromDate
    ObjectData.LoginToDate = dr.LoginToDate
    ObjectData.Blocked = dr.Blocked
  End Sub

  ''' <summary>
  ''' Sends the password itself as an NVarChar(255) parameter, so the match is decided inside
  ''' User_LoadByPassword. The Bit parameters carry checkEmailIfFailed and allowTemporaryPassword
  ''' unchanged.
  ''' </summary>
  Private Function LoadByPassword_DR(userAccount As String, password As String, domain As String, Optional checkEmailIfFailed As Boolean = False, Optional allowTemporaryPassword As Boolean = False) As Microsoft.Data.SqlClient.SqlDataReader
    Dim Conn As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
    Dim cmd As New Microsoft.Data.SqlClient.SqlCommand("User_LoadByPassword", Conn)
    cmd.Parameters.Add("@account", SqlDbType.NVarChar, 255).Value = userAccount
    cmd.Parameters.Add("@password", SqlDbType.NVarChar, 255).Value = password
    cmd.Parameters.Add("@domain", SqlDbType.NVarChar, 255).Value = domain
    cmd.Parameters.Add("@checkEmailIfFailed", SqlDbType.Bit).Value = checkEmailIfFailed
    cmd.Parameters.Add("@allowTemporaryPassword", SqlDbType.Bit).Value = allowTemporaryPassword

    cmd.CommandType = CommandType.StoredProcedure
    Conn.Open()
    Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
  End Function

  ''' <summary>
  ''' Fetches the user for an account and domain, including the stored Password and Salt, without
  ''' checking any password. Returns the first row, or Nothing when there is none. The two Boolean
  ''' flags are forwarded to the query.
  ''' </summary>
  Private Function LoadPassword(userAccount As String, domain As String, Optional checkEmailIfFailed As Boolean = False, Optional allowTemporaryPassword As Boolean = False, Optional userIP As String = "", Optional osInfo As String = "", Optional makeFailedLoginLog As Boolean = False, Optional makeAttemptCheck As Boolean = False) As Model.Users.User
    Dim ObjectData As Model.Users.User = Nothing
    Dim dr As LoadUserPassword
    Try
      dr = New LoadUserPassword(LoadPassword_DR(userAccount, domain, checkEmailIfFailed, allowTemporaryPassword))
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
  ''' The only overload that copies Password and Salt, which the scrypt check in LoadByPassword
  ''' reads. Without these two assignments Salt stays unset, and every login would take the
  ''' procedure path.
  ''' </summary>
  Private Sub FillProperties(ObjectData As Model.Users.User, dr As LoadUserPassword)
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
    ObjectData.SynchronizeSource = CType(dr.SynchronizeSource, Enums.SynchronizeSource)
    ObjectData.DistinguishedName = dr.DistinguishedName
    ObjectData.Hidden = dr.Hidden
    ObjectData.HomeDirFixed = dr.HomeDirFixed
    ObjectData.UserType = CType(dr.UserType, Enums.UserType)
    ObjectData.HasPassword = dr.HasPassword
    ObjectData.NemIdPid = dr.NemIdPid
    ObjectData.PasswordIsTemporary = dr.PasswordIsTemporary
    ObjectData.DefaultPageId = dr.DefaultPageId
    ObjectData.PasswordLastChanged = dr.PasswordLastChanged
    If AvoidPreloadingLazyProperties = False Then
      ObjectData.Addresses = Nothing
      Dim loadedAddresses = ObjectData.Addresses
      ObjectData.EmailAddresses = Nothing
      Dim loadedEmailAddresses = ObjectData.EmailAddresses
      ObjectData.Phones = Nothing
      Dim loadedPhones = ObjectData.Phones
    End If
    ObjectData.AccessClient = dr.AccessClient
    ObjectData.AccessPortal = dr.AccessPortal
    ObjectData.AccessMobile = dr.AccessMobile
    ObjectData.AccessRelation = CType(dr.AccessRelation, Enums.UserAccessRelation)
    ObjectData.PrimaryDepartmentId = dr.PrimaryDepartment
    ObjectData.TimeLimitedLogin = dr.TimeLimitedLogin
    ObjectData.LoginFromDate = dr.LoginFromDate
    ObjectData.LoginToDate = dr.LoginToDate
    ObjectData.Blocked = dr.Blocked
    ObjectData.Password = dr.Password
    ObjectData.Salt = dr.Salt
  End Sub

End Class
End Namespace

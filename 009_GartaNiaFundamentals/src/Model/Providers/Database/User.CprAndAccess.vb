' Maps SQL Server stored procedures to user data: loading user lists by access kind, reading and
' checking CPR values, counting users and web connections, and saving type, login-block and
' authenticator state. Each connection is built from DatabaseProvider.ConnectionString and the
' commands run as stored procedures. List loaders follow one path: a private _DR function opens a
' connection and returns a SqlDataReader with CommandBehavior.CloseConnection, a public method
' wraps it in a typed reader class and reads it row by row, a FillProperties overload maps each
' row onto a new Model.Users.User, and the wrapper is closed in Finally. Scalar methods open a
' connection, call ExecuteNonQuery, close it in Finally, and then read a return value or output
' parameter.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.Providers.Users
Imports Microsoft.Data.SqlClient
Imports System.Data
Imports System.Net.Mail
Namespace Model.Providers.Database
Partial Public Class User
    Inherits Providers.Users.User


#Region "UserLoadMarkedAsWeb"

    ''' <summary>
    ''' Copies one UserLoadMarkedAsWeb row onto an existing user object. The overload is picked by
    ''' the static type of dr, so each typed reader needs its own FillProperties. Unlike the
    ''' access-based overloads further down, this one sets no Blocked or login-window fields and
    ''' builds no contact lists from row columns.
    ''' </summary>
    Private Sub FillProperties(ObjectData As Model.Users.User, dr As UserLoadMarkedAsWeb)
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
        ' The integer column is cast straight to the enum, so a value with no matching member
        ' still gets stored as that raw number and is not rejected.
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
        ' When AvoidPreloadingLazyProperties is False, each contact collection is set to Nothing
        ' and then read straight back, so its getter runs against a cleared value. The read values
        ' go into locals that are never used; the point is the getter call itself. When the flag
        ' is True, the three collections are left as they were.
        If Not AvoidPreloadingLazyProperties Then
            ObjectData.Addresses = Nothing
            Dim loadedAddresses = ObjectData.Addresses
            ObjectData.EmailAddresses = Nothing
            Dim loadedEmailAddresses = ObjectData.EmailAddresses
            ObjectData.Phones = Nothing
            Dim loadedPhones = ObjectData.Phones
        End If
        ' The access flags and relation come after the collection step. Moving them earlier does
        ' not change what they hold, because they come from the row and not from the collections.
        ObjectData.AccessClient = dr.AccessClient
        ObjectData.AccessPortal = dr.AccessPortal
        ObjectData.AccessMobile = dr.AccessMobile
        ObjectData.AccessRelation = CType(dr.AccessRelation, UserAccessRelation)
        ObjectData.PrimaryDepartmentId = dr.PrimaryDepartment
    End Sub

    ''' <summary>
    ''' Hands the caller an open reader. The connection is kept only inside the reader, so it closes
    ''' when the reader is closed because of CommandBehavior.CloseConnection. A caller that never
    ''' closes the reader leaves the connection open.
    ''' </summary>
    Private Function UserLoadMarkedAsWeb_DR() As SqlDataReader
        Dim connection As New SqlConnection(DatabaseProvider.ConnectionString)
        Dim command As New SqlCommand("User_LoadMarkedAsWebUsers", connection)
        command.CommandType = CommandType.StoredProcedure
        connection.Open()
        Return command.ExecuteReader(CommandBehavior.CloseConnection)
    End Function

#End Region


    ''' <summary>
    ''' Asks the procedure whether any web users exist and reads the answer from the return value: a
    ''' nonzero return gives True and 0 gives False.
    ''' </summary>
    Public Overrides Function WebUsersExist() As Boolean
        Dim connection As New SqlConnection(DatabaseProvider.ConnectionString)
        Dim command As New SqlCommand("User_WebUsersExist", connection)
        ' A ReturnValue parameter picks up the integer from the procedure's RETURN statement. The
        ' name @ReturnId is only a local label and is not sent as an argument.
        command.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
        Dim ret As Boolean = False
        Try
            command.CommandType = CommandType.StoredProcedure
            connection.Open()
            command.ExecuteNonQuery()
            ret = CBool(command.Parameters("@ReturnId").Value)
        Catch ex As Exception
            ret = False
        Finally
            connection.Close()
        End Try
        Return ret
    End Function

    ''' <summary>
    ''' Returns the user count that the procedure hands back as its RETURN value. There is no Catch,
    ''' so a failure leaves the connection closed by Finally and the exception goes to the caller.
    ''' </summary>
    Public Overrides Function GetUsersCount() As Integer
        Dim connection As New SqlConnection(DatabaseProvider.ConnectionString)
        Dim command As New SqlCommand("User_GetCount", connection)
        command.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
        command.CommandType = CommandType.StoredProcedure
        Try
            connection.Open()
            command.ExecuteNonQuery()
        Finally
            connection.Close()
        End Try
        ' The return value is read after the connection is closed. This works because
        ' ExecuteNonQuery has already filled in the parameter values by then.
        Return CInt(command.Parameters("@ReturnId").Value)
    End Function

    ''' <summary>
    ''' Saves the user's type for userid. The enum is passed as its underlying integer into an Int
    ''' parameter.
    ''' </summary>
    Public Overrides Sub SaveType(userid As Integer, userType As UserType)
        Dim connection As New SqlConnection(DatabaseProvider.ConnectionString)
        Dim command As New SqlCommand("User_SaveType", connection)
        With command.Parameters
            .Add("@userid", SqlDbType.Int).Value = userid
            .Add("@UserType", SqlDbType.Int).Value = userType
        End With
        command.Parameters.Add("@AffectedRows", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
        command.CommandType = CommandType.StoredProcedure
        Try
            connection.Open()
            command.ExecuteNonQuery()
        Finally
            connection.Close()
        End Try
    End Sub


#Region "Cpr"

    Public Overrides Sub SaveCpr(userId As Integer, cpr As String)
        Dim connection As New SqlConnection(DatabaseProvider.ConnectionString)
        Dim command As New SqlCommand("User_SaveCpr", connection)
        With command.Parameters
            .Add("@userid", SqlDbType.Int).Value = userId
            .Add("@Cpr", SqlDbType.NVarChar, 50).Value = cpr
            ' If DatabaseProvider.UserId is not set the way the procedure expects, this parameter
            ' still goes out with whatever value the provider holds.
            .Add("@PerformedBy", SqlDbType.Int).Value = DatabaseProvider.UserId
        End With
        command.CommandType = CommandType.StoredProcedure
        Try
            connection.Open()
            command.ExecuteNonQuery()
        Finally
            connection.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Builds a single string from every CPR row for userId, each value followed by one space. For
    ''' example, rows X and Y give "X Y " with a trailing space, and no rows give String.Empty.
    ''' logViewCpr is accepted but does not change the query or the result.
    ''' </summary>
    Public Overrides Function LoadCpr(userId As Integer, logViewCpr As Boolean) As String
        Dim ret As String = String.Empty
        Dim dr As GetCpr = Nothing
        dim cpr As String = String.Empty
        Try
            ' If GetCpr_DR throws, for example while opening the connection, dr stays Nothing and
            ' the Finally block skips Close.
            dr = New GetCpr(GetCpr_DR(userId))
            While dr.Read()
                cpr = dr.Cpr
                ' cpr holds only the last row read, but ret keeps all of them, so use ret for the
                ' full result.
                ret &= cpr & " "

            End While
        Finally
            ' Closing the wrapper is the only path back to the reader from GetCpr_DR, and that
            ' reader's connection closes only when the reader closes.
            If dr IsNot Nothing Then
                dr.Close()
            End If
        End Try
        Return ret
    End Function

    ''' <summary>
    ''' Opens a reader over all CPR rows for one user. The connection closes together with the
    ''' reader through CommandBehavior.CloseConnection, so the caller must close what it gets back.
    ''' </summary>
    Private Function GetCpr_DR(userId As Integer) As SqlDataReader
        Dim connection As New SqlConnection(DatabaseProvider.ConnectionString)
        Dim command As New SqlCommand("User_LoadCprByUserId", connection)
        command.Parameters.Add("@UserId", SqlDbType.Int).Value = userId
        command.CommandType = CommandType.StoredProcedure
        connection.Open()
        Return command.ExecuteReader(CommandBehavior.CloseConnection)
    End Function

    ''' <summary>
    ''' Asks User_CheckCpr whether cpr matches userId. The procedure's integer return value becomes
    ''' the result: nonzero gives True and 0 gives False. Exceptions propagate after Finally has
    ''' closed the connection.
    ''' </summary>
    Public Overrides Function CheckCpr(userId As Integer, cpr As String) As Boolean
        Dim connection As New SqlConnection(DatabaseProvider.ConnectionString)
        Dim command As SqlCommand = New SqlCommand("User_CheckCpr", connection)
        command.Parameters.Add("@UserId", SqlDbType.Int).Value = userId
        command.Parameters.Add("@Cpr", SqlDbType.NVarChar, 50).Value = cpr
        command.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
        command.CommandType = CommandType.StoredProcedure
        Try
            connection.Open()
            command.ExecuteNonQuery()
        Finally
            connection.Close()
        End Try
        ' The return value is read after Close because parameter values are already filled in once
        ' ExecuteNonQuery returns. Dispose after Close only releases the object, since the
        ' connection is already shut.
        Dim returnId As Boolean = CBool(command.Parameters("@ReturnId").Value)
        connection.Dispose()
        Return returnId
    End Function
#End Region


    ''' <summary>
    ''' Reads the current web connection count from an output parameter rather than from a return
    ''' value.
    ''' </summary>
    Public Overrides Function GetCurrentWebConnectionCount() As Integer
        Dim connection As New SqlConnection(DatabaseProvider.ConnectionString)
        Dim command As New SqlCommand("User_Web_GetCurrentConnectionCount", connection)
        ' Unlike the ReturnValue parameters elsewhere, this Output parameter is bound by name, so
        ' the procedure must declare @CurrentConnectionCount as OUTPUT.
        command.Parameters.Add("@CurrentConnectionCount", SqlDbType.Int).Direction = ParameterDirection.Output
        command.CommandType = CommandType.StoredProcedure
        Dim ret As Integer
        Try
            connection.Open()
            command.ExecuteNonQuery()
        Finally
            connection.Close()
        End Try
        Dim result As Object = command.Parameters("@CurrentConnectionCount").Value
        ' When the procedure leaves the output unset it comes back as DBNull.Value, and that case,
        ' or Nothing, gives 0 instead of an invalid-cast exception.
        If Not result Is Nothing AndAlso Not result Is DBNull.Value Then
            ret = CType(result, Integer)
        Else
            ret = 0
        End If
        Return ret
    End Function

    ''' <summary>
    ''' Turns a user id into the matching Maconomy user id using the procedure's RETURN value. The
    ''' result is whatever integer the procedure returns; there is no check here for the case where
    ''' nothing matches.
    ''' </summary>
    Public Overrides Function GetMaconomyUserIdByGartaniaUserId(gartaniaUserId As Integer) As Integer
        Dim connection As New SqlConnection(DatabaseProvider.ConnectionString)
        Dim command As New SqlCommand("User_GetMaconomyUserIdByGartaniaUserId", connection)
        command.Parameters.Add("@GartaniaUserId", SqlDbType.Int).Value = gartaniaUserId
        ' The name @MaconomyUserId is only the local key for reading the value back. Because the
        ' direction is ReturnValue, the procedure's RETURN integer ends up here.
        command.Parameters.Add("@MaconomyUserId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
        command.CommandType = CommandType.StoredProcedure
        Try
            connection.Open()
            command.ExecuteNonQuery()
        Finally
            connection.Close()
        End Try
        Return CInt(command.Parameters("@MaconomyUserId").Value)
    End Function


    ''' <summary>
    ''' Blocks or unblocks login for userId. The Boolean goes out as a Bit, so True is 1 and False
    ''' is 0.
    ''' </summary>
    Public Overrides Sub SetLoginState(userId As Integer, blocked As Boolean)
        Dim connection As New SqlConnection(DatabaseProvider.ConnectionString)
        Dim command As New SqlCommand("User_SetLoginState", connection)
        With command.Parameters
            .Add("@userid", SqlDbType.Int).Value = userId
            .Add("@blocked", SqlDbType.Bit).Value = blocked
        End With
        command.CommandType = System.Data.CommandType.StoredProcedure
        Try
            connection.Open()
            command.ExecuteNonQuery()
        Finally
            connection.Close()
        End Try

    End Sub

    ''' <summary>
    ''' Saves or clears the authenticator creation time and secret key for userId. A missing value
    ''' is sent as SQL NULL instead of a default.
    ''' </summary>
    Public Overrides Sub SetAuthenticatorState(userId As Integer, authCreated As DateTime?, authSecretKey As String)
        Dim connection As New SqlConnection(DatabaseProvider.ConnectionString)
        Dim command As New SqlCommand("User_SetAuthenticatorState", connection)
        With command.Parameters
            .Add("@Userid", SqlDbType.Int).Value = userId
            ' A DateTime? with no value becomes DBNull.Value. CObj boxes the DateTime so that both
            ' branches of If share the type Object.
            .Add("@AuthCreated", SqlDbType.DateTime).Value = If(authCreated.HasValue, CObj(authCreated.GetValueOrDefault), DBNull.Value)
            ' Both Nothing and an empty string become DBNull.Value, so an authSecretKey of ""
            ' clears the stored key just as Nothing does. No size is given, so SqlClient sizes the
            ' parameter from the value.
            .Add("@AuthSecretKey", SqlDbType.NVarChar).Value = If(Not String.IsNullOrEmpty(authSecretKey), CObj(authSecretKey), DBNull.Value)
        End With
        command.CommandType = CommandType.StoredProcedure
        Try
            connection.Open()
            command.ExecuteNonQuery()
        Finally
            connection.Close()
        End Try
    End Sub


#Region "UserLoadUsersByAccessRelation"

    ''' <summary>
    ''' Loads every user whose access relation matches the given value and maps each row into a new
    ''' User bound to this DatabaseProvider. If there are no rows, the result is an empty list, not
    ''' Nothing.
    ''' </summary>
    Public Overrides Function LoadUsersByAccessRelation(accessRelation As UserAccessRelation) As GartaNiaObjectList(Of Model.Users.User)
        Dim dr As UserLoadUsersByAccessRelation = Nothing
        Dim ret As New GartaNiaObjectList(Of Model.Users.User)
        Try
            ' The wrapper type selects the matching FillProperties overload below. If the reader
            ' cannot be opened, dr stays Nothing and the exception propagates after Finally.
            dr = New UserLoadUsersByAccessRelation(UserLoadUsersByAccessRelation_DR(accessRelation))
            While dr.Read()
                Dim item As New Model.Users.User(DatabaseProvider)
                FillProperties(item, dr)
                ret.Add(item)
            End While
        Finally
            If dr IsNot Nothing Then
                dr.Close()
            End If
        End Try
        Return ret
    End Function

    ''' <summary>
    ''' Maps a row that includes login-state fields and flat columns for one address, one email and
    ''' one phone. Each contact list is always assigned a new list, so after this call none of them
    ''' is Nothing even when the row has no contact data.
    ''' </summary>
    Private Sub FillProperties(ObjectData As Model.Users.User, dr As UserLoadUsersByAccessRelation)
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
        ObjectData.AccessClient = dr.AccessClient
        ObjectData.AccessPortal = dr.AccessPortal
        ObjectData.AccessMobile = dr.AccessMobile
        ObjectData.AccessRelation = CType(dr.AccessRelation, UserAccessRelation)
        ObjectData.PrimaryDepartmentId = dr.PrimaryDepartment
        ObjectData.Blocked = dr.Blocked
        ObjectData.TimeLimitedLogin = dr.TimeLimitedLogin
        ObjectData.LoginFromDate = dr.LoginFromDate
        ObjectData.LoginToDate = dr.LoginToDate
        ' The list is attached to the user before it is filled, so adding to the local list also
        ' fills ObjectData.Addresses through the same reference.
        Dim addresses As New GartaNiaObjectList(Of Model.Users.Address)
        ObjectData.Addresses = addresses
        ' An AddressId of 0 or below counts as "no address" and leaves the list empty. Otherwise
        ' the list gets exactly one entry, marked Primary, because the row carries only one
        ' address.
        If dr.AddressId > 0 Then
            Dim address As Model.Users.Address = Model.Users.Address.Create(DatabaseProvider)
            address.AddressId = dr.AddressId
            address.City = dr.City
            address.Country = dr.Country
            address.Region = dr.Region
            address.Street = dr.Street
            address.ZipCode = dr.ZipCode
            address.Primary = True
            addresses.Add(address)
        End If
        ' Same pattern as addresses: EmailAddressId > 0 adds one entry marked Primary, and
        ' anything else leaves the list empty.
        Dim emailAddresses As New GartaNiaObjectList(Of Model.Users.EmailAddress)
        ObjectData.EmailAddresses = emailAddresses
        If dr.EmailAddressId > 0 Then
            Dim emailAddress As Model.Users.EmailAddress = Model.Users.EmailAddress.Create(DatabaseProvider)
            emailAddress.EmailAddressId = dr.EmailAddressId
            emailAddress.Address = dr.Email
            emailAddress.Primary = True
            emailAddresses.Add(emailAddress)
        End If
        ' Same pattern for phones: PhoneId must be above 0 for the single entry marked Primary to
        ' be added.
        Dim phones As New GartaNiaObjectList(Of Model.Users.Phone)
        ObjectData.Phones = phones
        If dr.PhoneId > 0 Then
            Dim phone As Model.Users.Phone = Model.Users.Phone.Create(DatabaseProvider)
            phone.PhoneId = dr.PhoneId
            phone.PhoneNumber = dr.PhoneNumber
            phone.Primary = True
            phones.Add(phone)
        End If
    End Sub

    ''' <summary>
    ''' Opens a reader filtered by access relation. The connection is closed when the reader is
    ''' closed, through CommandBehavior.CloseConnection.
    ''' </summary>
    Private Function UserLoadUsersByAccessRelation_DR(accessRelation As UserAccessRelation) As SqlDataReader
        Dim connection As New SqlConnection(DatabaseProvider.ConnectionString)
        Dim command As New SqlCommand("User_LoadUsersByAccessRelation", connection)
        ' CInt sends the enum's underlying integer, so the filter depends on the enum's numeric
        ' values matching what the procedure compares against.
        command.Parameters.Add("@AccessRelation", SqlDbType.Int).Value = CInt(accessRelation)
        command.CommandType = CommandType.StoredProcedure
        connection.Open()
        Return command.ExecuteReader(CommandBehavior.CloseConnection)
    End Function

#End Region


#Region "UserLoadWithAccessClient"

    ''' <summary>
    ''' Loads the users returned by User_LoadWithAccessClient, using the same read-map-close path as
    ''' LoadUsersByAccessRelation. No rows gives an empty list.
    ''' </summary>
    Public Overrides Function LoadWithAccessClient() As GartaNiaObjectList(Of Model.Users.User)
        Dim dr As UserLoadWithAccessClient = Nothing
        Dim ret As New GartaNiaObjectList(Of Model.Users.User)
        Try
            dr = New UserLoadWithAccessClient(UserLoadWithAccessClient_DR())
            While dr.Read()
                Dim item As New Model.Users.User(DatabaseProvider)
                FillProperties(item, dr)
                ret.Add(item)
            End While
        Finally
            If dr IsNot Nothing Then
                dr.Close()
            End If
        End Try
        Return ret
    End Function

    ''' <summary>
    ''' Same mapping as the access-relation overload, but for the access-client reader type,
    ''' including the rule that a contact id above 0 makes a single primary entry. A field change
    ''' here usually has to be repeated in the other overloads, because each one is written out
    ''' separately.
    ''' </summary>
    Private Sub FillProperties(ObjectData As Model.Users.User, dr As UserLoadWithAccessClient)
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
        ObjectData.AccessClient = dr.AccessClient
        ObjectData.AccessPortal = dr.AccessPortal
        ObjectData.AccessMobile = dr.AccessMobile
        ObjectData.AccessRelation = CType(dr.AccessRelation, UserAccessRelation)
        ObjectData.PrimaryDepartmentId = dr.PrimaryDepartment
        ObjectData.Blocked = dr.Blocked
        ObjectData.TimeLimitedLogin = dr.TimeLimitedLogin
        ObjectData.LoginFromDate = dr.LoginFromDate
        ObjectData.LoginToDate = dr.LoginToDate
        Dim addresses As New GartaNiaObjectList(Of Model.Users.Address)
        ObjectData.Addresses = addresses
        If dr.AddressId > 0 Then
            Dim address As Model.Users.Address = Model.Users.Address.Create(DatabaseProvider)
            address.AddressId = dr.AddressId
            address.City = dr.City
            address.Country = dr.Country
            address.Region = dr.Region
            address.Street = dr.Street
            address.ZipCode = dr.ZipCode
            address.Primary = True
            addresses.Add(address)
        End If
        Dim emailAddresses As New GartaNiaObjectList(Of Model.Users.EmailAddress)
        ObjectData.EmailAddresses = emailAddresses
        If dr.EmailAddressId > 0 Then
            Dim emailAddress As Model.Users.EmailAddress = Model.Users.EmailAddress.Create(DatabaseProvider)
            emailAddress.EmailAddressId = dr.EmailAddressId
            emailAddress.Address = dr.Email
            emailAddress.Primary = True
            emailAddresses.Add(emailAddress)
        End If
        Dim phones As New GartaNiaObjectList(Of Model.Users.Phone)
        ObjectData.Phones = phones
        If dr.PhoneId > 0 Then
            Dim phone As Model.Users.Phone = Model.Users.Phone.Create(DatabaseProvider)
            phone.PhoneId = dr.PhoneId
            phone.PhoneNumber = dr.PhoneNumber
            phone.Primary = True
            phones.Add(phone)
        End If
    End Sub

    ''' <summary>
    ''' Takes no parameters. The procedure alone decides which users count as having client access.
    ''' </summary>
    Private Function UserLoadWithAccessClient_DR() As SqlDataReader
        Dim connection As New SqlConnection(DatabaseProvider.ConnectionString)
        Dim command As New SqlCommand("User_LoadWithAccessClient", connection)
        command.CommandType = CommandType.StoredProcedure
        connection.Open()
        Return command.ExecuteReader(CommandBehavior.CloseConnection)
    End Function

#End Region


#Region "UserLoadWithAccessPortal"

    ''' <summary>
    ''' Loads the users returned by User_LoadWithAccessPortal and maps each row. The reader is
    ''' closed in Finally even if mapping throws partway through.
    ''' </summary>
    Public Overrides Function LoadWithAccessPortal() As GartaNiaObjectList(Of Model.Users.User)
        Dim dr As UserLoadWithAccessPortal = Nothing
        Dim ret As New GartaNiaObjectList(Of Model.Users.User)
        Try
            dr = New UserLoadWithAccessPortal(UserLoadWithAccessPortal_DR())
            While dr.Read()
                Dim item As New Model.Users.User(DatabaseProvider)
                FillProperties(item, dr)
                ret.Add(item)
            End While
        Finally
            If dr IsNot Nothing Then
                dr.Close()
            End If
        End Try
        Return ret
    End Function

    ''' <summary>
    ''' Portal counterpart of the mapping above. Contact lists are always replaced with new lists
    ''' holding at most one primary entry each.
    ''' </summary>
    Private Sub FillProperties(ObjectData As Model.Users.User, dr As UserLoadWithAccessPortal)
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
        ObjectData.AccessClient = dr.AccessClient
        ObjectData.AccessPortal = dr.AccessPortal
        ObjectData.AccessMobile = dr.AccessMobile
        ObjectData.AccessRelation = CType(dr.AccessRelation, UserAccessRelation)
        ObjectData.PrimaryDepartmentId = dr.PrimaryDepartment
        ObjectData.Blocked = dr.Blocked
        ObjectData.TimeLimitedLogin = dr.TimeLimitedLogin
        ObjectData.LoginFromDate = dr.LoginFromDate
        ObjectData.LoginToDate = dr.LoginToDate
        Dim addresses As New GartaNiaObjectList(Of Model.Users.Address)
        ObjectData.Addresses = addresses
        If dr.AddressId > 0 Then
            Dim address As Model.Users.Address = Model.Users.Address.Create(DatabaseProvider)
            address.AddressId = dr.AddressId
            address.City = dr.City
            address.Country = dr.Country
            address.Region = dr.Region
            address.Street = dr.Street
            address.ZipCode = dr.ZipCode
            address.Primary = True
            addresses.Add(address)
        End If
        Dim emailAddresses As New GartaNiaObjectList(Of Model.Users.EmailAddress)
        ObjectData.EmailAddresses = emailAddresses
        If dr.EmailAddressId > 0 Then
            Dim emailAddress As Model.Users.EmailAddress = Model.Users.EmailAddress.Create(DatabaseProvider)
            emailAddress.EmailAddressId = dr.EmailAddressId
            emailAddress.Address = dr.Email
            emailAddress.Primary = True
            emailAddresses.Add(emailAddress)
        End If
        Dim phones As New GartaNiaObjectList(Of Model.Users.Phone)
        ObjectData.Phones = phones
        If dr.PhoneId > 0 Then
            Dim phone As Model.Users.Phone = Model.Users.Phone.Create(DatabaseProvider)
            phone.PhoneId = dr.PhoneId
            phone.PhoneNumber = dr.PhoneNumber
            phone.Primary = True
            phones.Add(phone)
        End If
    End Sub

    ''' <summary>
    ''' Opens a portal-access reader whose connection closes together with it through
    ''' CommandBehavior.CloseConnection.
    ''' </summary>
    Private Function UserLoadWithAccessPortal_DR() As SqlDataReader
        Dim connection As New SqlConnection(DatabaseProvider.ConnectionString)
        Dim command As New SqlCommand("User_LoadWithAccessPortal", connection)
        command.CommandType = CommandType.StoredProcedure
        connection.Open()
        Return command.ExecuteReader(CommandBehavior.CloseConnection)
    End Function

#End Region


#Region "UserLoadWithAccessMobile"

    ''' <summary>
    ''' Loads the users returned for mobile access using the same read-map-close path as the other
    ''' access loaders. No rows gives an empty list.
    ''' </summary>
    Public Overrides Function LoadWithAccessMobile() As GartaNiaObjectList(Of Model.Users.User)
        Dim dr As UserLoadWithAccessMobile = Nothing
        Dim ret As New GartaNiaObjectList(Of Model.Users.User)
        Try
            dr = New UserLoadWithAccessMobile(UserLoadWithAccessMobile_DR())
            While dr.Read()
                Dim item As New Model.Users.User(DatabaseProvider)
                ' The call resolves to the FillProperties overload whose parameter type is
                ' UserLoadWithAccessMobile, so how a row is mapped depends on that overload and
                ' not on the overloads in this region's neighbours.
                FillProperties(item, dr)
                ret.Add(item)
            End While
        Finally
            If dr IsNot Nothing Then
                dr.Close()
            End If
        End Try
        Return ret
    End Function

#End Region

End Class
End Namespace

' Loads lists of users from SQL Server stored procedures. Each public Load method gets a
' SqlDataReader from a companion _DR function and wraps it in a typed row class. It reads every
' row, creates a new Model.Users.User per row and passes it to the FillProperties overload that
' matches the wrapper type, then closes the wrapper in a Finally block. The overloads differ in
' which columns they copy. The disabled, blocked and hidden variants also attach address, email
' and phone lists holding at most one primary entry each. DatabaseProvider is the shared state: it
' supplies the connection string and is passed to every User and contact object created.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.Transactions
Imports Microsoft.Data.SqlClient
Imports GartaNia.Fundamentals.Model.Users

Namespace Model.Providers.Database

    Partial Public Class User
        Inherits Providers.Users.User

        ''' <summary>
        ''' Returns the language read through Model.Users.User.GetLanguageFromSettings. If that call
        ''' throws any exception, the exception is swallowed and ENGLISH is returned instead, so a
        ''' settings failure never reaches the caller, only the fallback does.
        ''' </summary>
        Private Function GetDefaultLanguage(ByVal provider As Database.Provider) As Enums.Languages
            Dim defaultLanguage As Enums.Languages = Enums.Languages.ENGLISH
            Try
                defaultLanguage = Model.Users.User.GetLanguageFromSettings(provider)
            Catch ex As Exception
                defaultLanguage = Enums.Languages.ENGLISH
            End Try

            Return defaultLanguage
        End Function

        ''' <summary>
        ''' Loads the users whose ids are in userIdList, one User per row returned by
        ''' User_LoadByIdList, in the order the procedure returns them. If opening the connection or
        ''' running the procedure throws, dr is still Nothing, the Finally skips Close and the
        ''' exception reaches the caller.
        ''' </summary>
        Public Overrides Function LoadUsersByUserIdList(ByVal userIdList As String) As GartaNiaObjectList(Of Model.Users.User)

            Dim result As New GartaNiaObjectList(Of Model.Users.User)
            Dim dr As UserLoadByUserIdList

            Try
                ' The raw reader is wrapped in the typed row class whose properties FillProperties
                ' reads, and the wrapper's declared type is what selects the FillProperties
                ' overload below.
                dr = New UserLoadByUserIdList(UserLoadByUserIdList_DR(userIdList))

                ' Read returns False once rows run out, so zero rows give an empty list rather
                ' than Nothing; each row produces one new User, with no check for repeated ids.
                Do While dr.Read
                    Dim User As New Model.Users.User(DatabaseProvider)
                    ' Resolves at compile time to the overload taking UserLoadByUserIdList, so
                    ' only that overload's columns are copied; any property it does not set is
                    ' left as the new User had it.
                    FillProperties(User, dr)
                    result.Add(User)
                Loop
            Finally
                ' Runs after success and after any exception thrown while reading or filling, so
                ' the reader is closed once it exists; the Nothing check covers a failure before
                ' the wrapper was assigned.
                If (Not dr Is Nothing) Then dr.Close()
            End Try

            Return result
        End Function
        ''' <summary>
        ''' Copies one row's columns onto the user. This column set includes Blocked and the
        ''' time-limited login fields but not HDType, Cpr or CPRAccepted, which the LoadAll overload
        ''' copies instead.
        ''' </summary>
        Private Sub FillProperties(ByRef objectData As Model.Users.User, ByVal dr As UserLoadByUserIdList)

            With objectData
                .UserId = dr.UserId
                .UserName = dr.UserName
                .Account = dr.Account
                .Initials = dr.Initials
                .FirstName = dr.FirstName
                .LastName = dr.LastName
                .Description = dr.Description
                .Title = dr.Title
                .Department = dr.Department
                .Company = dr.Company
                ' The row's Manager column feeds ManagerId here and in every other overload in
                ' this file, and PrimaryDepartment likewise feeds PrimaryDepartmentId in all
                ' overloads except the indexing one.
                .ManagerId = dr.Manager
                .HomeDirectory = dr.HomeDirectory
                .Domain = dr.Domain
                .Language = dr.Language
                .IsDefinedBySetting = dr.IsDefinedBySetting
                .Office = dr.Office
                .WebPage = dr.WebPage
                .Disabled = dr.Disabled
                .Hidden = dr.Hidden
                .HomeDirFixed = dr.HomeDirFixed
                .UserType = dr.UserType
                .HasPassword = dr.HasPassword
                .NemIdPid = dr.NemIdPid
                .SynchronizeSource = dr.SynchronizeSource
                .DefaultPageId = dr.DefaultPageId
                .AccessClient = dr.AccessClient
                .AccessPortal = dr.AccessPortal
                .AccessMobile = dr.AccessMobile
                .AccessRelation = dr.AccessRelation
                .PrimaryDepartmentId = dr.PrimaryDepartment
                .Blocked = dr.Blocked
                .TimeLimitedLogin = dr.TimeLimitedLogin
                .LoginFromDate = dr.LoginFromDate
                .LoginToDate = dr.LoginToDate
            End With

        End Sub
        ''' <summary>
        ''' Opens a connection and starts User_LoadByIdList as a stored procedure. The connection is
        ''' not closed here: CommandBehavior.CloseConnection ties it to the returned reader so that
        ''' it closes when that reader is closed, and closing the reader is left to the caller.
        ''' </summary>
        Private Function UserLoadByUserIdList_DR(ByVal userIdList As String) As SqlDataReader
            Dim cn = New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cm = New SqlCommand("User_LoadByIdList", cn)
            ' A size of -1 declares the parameter as nvarchar(max), so the whole id list is sent
            ' without length truncation; the string is passed unchanged, and its format is
            ' whatever the procedure parses.
            cm.Parameters.Add("@userIdList", SqlDbType.NVarChar, -1).Value = userIdList
            cm.CommandType = CommandType.StoredProcedure

            ' The connection has to be open before ExecuteReader, which throws on a closed
            ' connection.
            cn.Open()
            Return cm.ExecuteReader(CommandBehavior.CloseConnection)
        End Function

        ''' <summary>
        ''' Same read-fill-close shape as LoadAll. The matching FillProperties overload takes the id
        ''' from RecordId and also copies Deleted, so each row's Deleted flag reaches the caller on
        ''' the returned users.
        ''' </summary>
        Public Overrides Function LoadNeedsIndexing() As GartaNiaObjectList(Of Model.Users.User)

            Dim result As New GartaNiaObjectList(Of Model.Users.User)
            Dim dr As UserLoadNeedIndexing

            Try
                dr = New UserLoadNeedIndexing(UserLoadNeedIndexing_DR())

                Do While dr.Read
                    Dim User As New Model.Users.User(DatabaseProvider)
                    FillProperties(User, dr)
                    result.Add(User)
                Loop
            Finally
                If (Not dr Is Nothing) Then dr.Close()
            End Try

            Return result
        End Function

#Region "LoadAll"
        ''' <summary>
        ''' Loads every row User_SelectAll returns as a User; zero rows give an empty list.
        ''' </summary>
        Public Overrides Function LoadAll() As GartaNiaObjectList(Of Model.Users.User)

            Dim result As New GartaNiaObjectList(Of Model.Users.User)
            Dim dr As UserLoadAll

            Try
                dr = New UserLoadAll(UserLoadAll_DR())

                Do While dr.Read
                    Dim User As New Model.Users.User(DatabaseProvider)
                    FillProperties(User, dr)
                    result.Add(User)
                Loop
            Finally
                If (Not dr Is Nothing) Then dr.Close()
            End Try

            Return result
        End Function
        ''' <summary>
        ''' The LoadAll column set: it copies HDType and also Cpr and CPRAccepted, which no other
        ''' overload here copies, but it leaves Blocked and the time-limited login fields unset.
        ''' </summary>
        Private Sub FillProperties(ByRef objectData As Model.Users.User, ByVal dr As UserLoadAll)

            With objectData
                .UserId = dr.UserId
                .UserName = dr.UserName
                .Account = dr.Account
                .Initials = dr.Initials
                .FirstName = dr.FirstName
                .LastName = dr.LastName
                .Description = dr.Description
                .Title = dr.Title
                .Department = dr.Department
                .Company = dr.Company
                .ManagerId = dr.Manager
                .HomeDirectory = dr.HomeDirectory
                .Domain = dr.Domain
                .Language = dr.Language
                .IsDefinedBySetting = dr.IsDefinedBySetting
                .Office = dr.Office
                .WebPage = dr.WebPage
                .Disabled = dr.Disabled
                .Hidden = dr.Hidden
                .HomeDirFixed = dr.HomeDirFixed
                .HDType = dr.HDType
                .UserType = dr.UserType
                .HasPassword = dr.HasPassword
                .NemIdPid = dr.NemIdPid
                .SynchronizeSource = dr.SynchronizeSource
                .DefaultPageId = dr.DefaultPageId
                .AccessClient = dr.AccessClient
                .AccessPortal = dr.AccessPortal
                .AccessMobile = dr.AccessMobile
                .AccessRelation = dr.AccessRelation
                .PrimaryDepartmentId = dr.PrimaryDepartment
                .Cpr = dr.CPR
                .CPRAccepted = dr.CPRAccepted
            End With

        End Sub
        ''' <summary>
        ''' Same pattern as UserLoadByUserIdList_DR without parameters; the connection closes when
        ''' the returned reader is closed.
        ''' </summary>
        Private Function UserLoadAll_DR() As SqlDataReader
            Dim cn = New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cm = New SqlCommand("User_SelectAll", cn)
            cm.CommandType = CommandType.StoredProcedure

            cn.Open()
            Return cm.ExecuteReader(CommandBehavior.CloseConnection)
        End Function
#End Region

#Region "LoadAllForSubstitution"
        ''' <summary>
        ''' Loads the users returned by User_LoadAllForSubstitution. Its overload is the only one
        ''' that sets SubstitutionDefined.
        ''' </summary>
        Public Overrides Function LoadAllForSubstitution() As GartaNiaObjectList(Of Model.Users.User)

            Dim result As New GartaNiaObjectList(Of Model.Users.User)
            Dim dr As UserLoadAllForSubstitution
            Try
                dr = New UserLoadAllForSubstitution(UserLoadAllForSubstitution_DR())

                Do While dr.Read
                    Dim User As New Model.Users.User(DatabaseProvider)
                    FillProperties(User, dr)
                    result.Add(User)
                Loop
            Finally
                If (Not dr Is Nothing) Then dr.Close()
            End Try

            Return result
        End Function
        ''' <summary>
        ''' Same columns as the LoadAll overload minus Cpr and CPRAccepted, plus
        ''' SubstitutionDefined.
        ''' </summary>
        Private Sub FillProperties(ByRef objectData As Model.Users.User, ByVal dr As UserLoadAllForSubstitution)

            With objectData
                .UserId = dr.UserId
                .UserName = dr.UserName
                .Account = dr.Account
                .Initials = dr.Initials
                .FirstName = dr.FirstName
                .LastName = dr.LastName
                .Description = dr.Description
                .Title = dr.Title
                .Department = dr.Department
                .Company = dr.Company
                .ManagerId = dr.Manager
                .HomeDirectory = dr.HomeDirectory
                .Domain = dr.Domain
                .Language = dr.Language
                .IsDefinedBySetting = dr.IsDefinedBySetting
                .Office = dr.Office
                .WebPage = dr.WebPage
                .Disabled = dr.Disabled
                .Hidden = dr.Hidden
                .HomeDirFixed = dr.HomeDirFixed
                .HDType = dr.HDType
                .UserType = dr.UserType
                .HasPassword = dr.HasPassword
                .SubstitutionDefined = dr.SubstitutionDefined
                .NemIdPid = dr.NemIdPid
                .SynchronizeSource = dr.SynchronizeSource
                .DefaultPageId = dr.DefaultPageId
                .AccessClient = dr.AccessClient
                .AccessPortal = dr.AccessPortal
                .AccessMobile = dr.AccessMobile
                .AccessRelation = dr.AccessRelation
                .PrimaryDepartmentId = dr.PrimaryDepartment
            End With

        End Sub
        ''' <summary>
        ''' Opens the connection before ExecuteReader and hands it to the reader through
        ''' CloseConnection, like the other _DR functions.
        ''' </summary>
        Private Function UserLoadAllForSubstitution_DR() As SqlDataReader
            Dim cn = New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cm = New SqlCommand("User_LoadAllForSubstitution", cn)
            cm.CommandType = CommandType.StoredProcedure

            cn.Open()

            Return cm.ExecuteReader(CommandBehavior.CloseConnection)
        End Function
#End Region

        ''' <summary>
        ''' Loads the users returned by User_LoadDisabled. Unlike the loaders above, its overload
        ''' also builds each user's Addresses, EmailAddresses and Phones from address, email and
        ''' phone columns carried on the same row.
        ''' </summary>
        Public Overrides Function LoadDisabled() As GartaNiaObjectList(Of Model.Users.User)

            Dim result As New GartaNiaObjectList(Of Model.Users.User)
            Dim dr As UserLoadDisabled
            Try
                dr = New UserLoadDisabled(UserLoadDisabled_DR())

                Do While dr.Read
                    Dim User As New Model.Users.User(DatabaseProvider)
                    FillProperties(User, dr)
                    result.Add(User)
                Loop
            Finally
                If (Not dr Is Nothing) Then dr.Close()
            End Try

            Return result
        End Function
        ''' <summary>
        ''' Copies SynchronizeFlag, Sid, DistinguishedName and CustomData, which the LoadAll family
        ''' does not copy, then builds the contact lists. Each list property is always assigned a
        ''' list, even an empty one, so these users never come back from here with those properties
        ''' left unset.
        ''' </summary>
        Private Sub FillProperties(ByVal ObjectData As Model.Users.User, ByVal dr As UserLoadDisabled)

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
            ObjectData.SynchronizeSource = dr.SynchronizeSource
            ObjectData.SynchronizeFlag = dr.SynchronizeFlag
            ObjectData.Sid = dr.Sid
            ObjectData.DistinguishedName = dr.DistinguishedName
            ObjectData.Disabled = dr.Disabled
            ObjectData.Office = dr.Office
            ObjectData.CustomData = dr.CustomData
            ObjectData.Hidden = dr.Hidden
            ObjectData.HomeDirFixed = dr.HomeDirFixed
            ObjectData.UserType = dr.UserType
            ObjectData.HasPassword = dr.HasPassword
            ObjectData.NemIdPid = dr.NemIdPid
            ObjectData.Blocked = dr.Blocked
            ObjectData.DefaultPageId = dr.DefaultPageId
            ObjectData.AccessClient = dr.AccessClient
            ObjectData.AccessPortal = dr.AccessPortal
            ObjectData.AccessMobile = dr.AccessMobile
            ObjectData.AccessRelation = dr.AccessRelation
            ObjectData.PrimaryDepartmentId = dr.PrimaryDepartment


            ' A new list is created on every call, before deciding whether the row holds an
            ' address.
            Dim Addresses = New GartaNiaObjectList(Of Model.Users.Address)
            ObjectData.Addresses = Addresses

            ' An AddressId of zero or below means the row carries no address. For example,
            ' AddressId 0 leaves Addresses empty, while AddressId 17 adds one Address built from
            ' the row's City, Country, Region, Street and ZipCode. A row can supply at most one
            ' address, so that address is marked Primary.
            If dr.AddressId > 0 Then
                Dim Address = Model.Users.Address.Create(DatabaseProvider)
                Address.AddressId = dr.AddressId
                Address.City = dr.City
                Address.Country = dr.Country
                Address.Region = dr.Region
                Address.Street = dr.Street
                Address.ZipCode = dr.ZipCode
                Address.Primary = True
                Addresses.Add(Address)
            End If

            Dim EmailAddresses = New GartaNiaObjectList(Of Model.Users.EmailAddress)
            ObjectData.EmailAddresses = EmailAddresses

            ' Same rule for email: an EmailAddressId above zero adds one primary EmailAddress
            ' whose Address comes from the row's Email column; otherwise the list stays empty.
            If dr.EmailAddressId > 0 Then
                Dim EmailAddress = Model.Users.EmailAddress.Create(DatabaseProvider)
                EmailAddress.EmailAddressId = dr.EmailAddressId
                EmailAddress.Address = dr.Email
                EmailAddress.Primary = True
                EmailAddresses.Add(EmailAddress)
            End If

            Dim Phones = New GartaNiaObjectList(Of Model.Users.Phone)
            ObjectData.Phones = Phones

            ' Same rule for phones, decided independently of the other two, so a user can end up
            ' with a phone but no address or email.
            If dr.PhoneId > 0 Then
                Dim Phone = Model.Users.Phone.Create(DatabaseProvider)
                Phone.PhoneId = dr.PhoneId
                Phone.PhoneNumber = dr.PhoneNumber
                Phone.Primary = True
                Phones.Add(Phone)
            End If
        End Sub

        ''' <summary>
        ''' Loads the users returned by User_LoadBlocked, building contact lists the same way as
        ''' LoadDisabled.
        ''' </summary>
        Public Overrides Function LoadBlocked() As GartaNiaObjectList(Of Model.Users.User)

            Dim result As New GartaNiaObjectList(Of Model.Users.User)
            Dim dr As UserLoadBlocked

            Try
                dr = New UserLoadBlocked(UserLoadBlocked_DR())

                Do While dr.Read
                    Dim User As New Model.Users.User(DatabaseProvider)
                    FillProperties(User, dr)
                    result.Add(User)
                Loop
            Finally
                If (Not dr Is Nothing) Then dr.Close()
            End Try

            Return result
        End Function
        ''' <summary>
        ''' Same open-then-hand-off pattern, running User_LoadBlocked.
        ''' </summary>
        Private Function UserLoadBlocked_DR() As SqlDataReader

            Dim cn = New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cm = New SqlCommand("User_LoadBlocked", cn)
            cm.CommandType = CommandType.StoredProcedure

            cn.Open()

            Return cm.ExecuteReader(CommandBehavior.CloseConnection)

        End Function
        ''' <summary>
        ''' Identical to the UserLoadDisabled overload except that it also copies
        ''' FailedAttemptsCount; a column added to one of these contact-building overloads has to be
        ''' added to the others by hand.
        ''' </summary>
        Private Sub FillProperties(ByVal ObjectData As Model.Users.User, ByVal dr As UserLoadBlocked)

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
            ObjectData.SynchronizeSource = dr.SynchronizeSource
            ObjectData.SynchronizeFlag = dr.SynchronizeFlag
            ObjectData.Sid = dr.Sid
            ObjectData.DistinguishedName = dr.DistinguishedName
            ObjectData.Disabled = dr.Disabled
            ObjectData.Office = dr.Office
            ObjectData.CustomData = dr.CustomData
            ObjectData.Hidden = dr.Hidden
            ObjectData.HomeDirFixed = dr.HomeDirFixed
            ObjectData.UserType = dr.UserType
            ObjectData.HasPassword = dr.HasPassword
            ObjectData.NemIdPid = dr.NemIdPid
            ObjectData.Blocked = dr.Blocked
            ' Only this overload copies FailedAttemptsCount.
            ObjectData.FailedAttemptsCount = dr.FailedAttemptsCount
            ObjectData.DefaultPageId = dr.DefaultPageId
            ObjectData.AccessClient = dr.AccessClient
            ObjectData.AccessPortal = dr.AccessPortal
            ObjectData.AccessMobile = dr.AccessMobile
            ObjectData.AccessRelation = dr.AccessRelation
            ObjectData.PrimaryDepartmentId = dr.PrimaryDepartment

            Dim Addresses = New GartaNiaObjectList(Of Model.Users.Address)
            ObjectData.Addresses = Addresses

            If dr.AddressId > 0 Then
                Dim Address = Model.Users.Address.Create(DatabaseProvider)
                Address.AddressId = dr.AddressId
                Address.City = dr.City
                Address.Country = dr.Country
                Address.Region = dr.Region
                Address.Street = dr.Street
                Address.ZipCode = dr.ZipCode
                Address.Primary = True
                Addresses.Add(Address)
            End If

            Dim EmailAddresses = New GartaNiaObjectList(Of Model.Users.EmailAddress)
            ObjectData.EmailAddresses = EmailAddresses

            If dr.EmailAddressId > 0 Then
                Dim EmailAddress = Model.Users.EmailAddress.Create(DatabaseProvider)
                EmailAddress.EmailAddressId = dr.EmailAddressId
                EmailAddress.Address = dr.Email
                EmailAddress.Primary = True
                EmailAddresses.Add(EmailAddress)
            End If

            Dim Phones = New GartaNiaObjectList(Of Model.Users.Phone)
            ObjectData.Phones = Phones

            If dr.PhoneId > 0 Then
                Dim Phone = Model.Users.Phone.Create(DatabaseProvider)
                Phone.PhoneId = dr.PhoneId
                Phone.PhoneNumber = dr.PhoneNumber
                Phone.Primary = True
                Phones.Add(Phone)
            End If
        End Sub

        ''' <summary>
        ''' Same open-then-hand-off pattern, running User_LoadDisabled.
        ''' </summary>
        Private Function UserLoadDisabled_DR() As SqlDataReader

            Dim cn = New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cm = New SqlCommand("User_LoadDisabled", cn)
            cm.CommandType = CommandType.StoredProcedure

            cn.Open()

            Return cm.ExecuteReader(CommandBehavior.CloseConnection)

        End Function
        ''' <summary>
        ''' Loads the users returned by User_LoadHidden, building contact lists as LoadDisabled
        ''' does.
        ''' </summary>
        Public Overrides Function LoadHidden() As GartaNiaObjectList(Of Model.Users.User)

            Dim result As New GartaNiaObjectList(Of Model.Users.User)
            Dim dr As UserLoadHidden

            Try
                dr = New UserLoadHidden(UserLoadHidden_DR())

                Do While dr.Read
                    Dim User As New Model.Users.User(DatabaseProvider)
                    FillProperties(User, dr)
                    result.Add(User)
                Loop
            Finally
                If (Not dr Is Nothing) Then dr.Close()
            End Try

            Return result
        End Function
        ''' <summary>
        ''' Like the UserLoadDisabled overload, plus TimeLimitedLogin, LoginFromDate and
        ''' LoginToDate, which otherwise only the UserLoadByUserIdList overload copies.
        ''' </summary>
        Private Sub FillProperties(ByVal ObjectData As Model.Users.User, ByVal dr As UserLoadHidden)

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
            ObjectData.SynchronizeSource = dr.SynchronizeSource
            ObjectData.SynchronizeFlag = dr.SynchronizeFlag
            ObjectData.Sid = dr.Sid
            ObjectData.DistinguishedName = dr.DistinguishedName
            ObjectData.Disabled = dr.Disabled
            ObjectData.Office = dr.Office
            ObjectData.CustomData = dr.CustomData
            ObjectData.Hidden = dr.Hidden
            ObjectData.HomeDirFixed = dr.HomeDirFixed
            ObjectData.UserType = dr.UserType
            ObjectData.HasPassword = dr.HasPassword
            ObjectData.NemIdPid = dr.NemIdPid
            ObjectData.DefaultPageId = dr.DefaultPageId
            ObjectData.AccessClient = dr.AccessClient
            ObjectData.AccessPortal = dr.AccessPortal
            ObjectData.AccessMobile = dr.AccessMobile
            ObjectData.AccessRelation = dr.AccessRelation
            ObjectData.PrimaryDepartmentId = dr.PrimaryDepartment
            ObjectData.Blocked = dr.Blocked

            ObjectData.TimeLimitedLogin = dr.TimeLimitedLogin
            ObjectData.LoginFromDate = dr.LoginFromDate
            ObjectData.LoginToDate = dr.LoginToDate

            ' Contact lists follow the same rule as above: an id above zero adds one primary
            ' entry, and anything else leaves the list empty.
            Dim Addresses = New GartaNiaObjectList(Of Model.Users.Address)
            ObjectData.Addresses = Addresses

            If dr.AddressId > 0 Then
                Dim Address = Model.Users.Address.Create(DatabaseProvider)
                Address.AddressId = dr.AddressId
                Address.City = dr.City
                Address.Country = dr.Country
                Address.Region = dr.Region
                Address.Street = dr.Street
                Address.ZipCode = dr.ZipCode
                Address.Primary = True
                Addresses.Add(Address)
            End If

            Dim EmailAddresses = New GartaNiaObjectList(Of Model.Users.EmailAddress)
            ObjectData.EmailAddresses = EmailAddresses

            If dr.EmailAddressId > 0 Then
                Dim EmailAddress = Model.Users.EmailAddress.Create(DatabaseProvider)
                EmailAddress.EmailAddressId = dr.EmailAddressId
                EmailAddress.Address = dr.Email
                EmailAddress.Primary = True
                EmailAddresses.Add(EmailAddress)
            End If

            Dim Phones = New GartaNiaObjectList(Of Model.Users.Phone)
            ObjectData.Phones = Phones

            If dr.PhoneId > 0 Then
                Dim Phone = Model.Users.Phone.Create(DatabaseProvider)
                Phone.PhoneId = dr.PhoneId
                Phone.PhoneNumber = dr.PhoneNumber
                Phone.Primary = True
                Phones.Add(Phone)
            End If
        End Sub
        ''' <summary>
        ''' Same open-then-hand-off pattern, running User_LoadHidden.
        ''' </summary>
        Private Function UserLoadHidden_DR() As SqlDataReader

            Dim cn = New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cm = New SqlCommand("User_LoadHidden", cn)
            cm.CommandType = CommandType.StoredProcedure

            cn.Open()
            Return cm.ExecuteReader(CommandBehavior.CloseConnection)
        End Function
        ''' <summary>
        ''' Row mapping for LoadNeedsIndexing. The id comes from RecordId rather than UserId, and
        ''' Deleted is copied. Disabled, Blocked, SynchronizeSource, the Access flags and
        ''' PrimaryDepartmentId are not set, so they stay as the new User had them.
        ''' </summary>
        Private Sub FillProperties(ByRef objectData As Model.Users.User, ByVal dr As UserLoadNeedIndexing)

            With objectData
                .UserId = dr.RecordId
                .Deleted = dr.Deleted
                .UserName = dr.UserName
                .Account = dr.Account
                .Initials = dr.Initials
                .FirstName = dr.FirstName
                .LastName = dr.LastName
                .Description = dr.Description
                .Title = dr.Title
                .Department = dr.Department
                .Company = dr.Company
                .ManagerId = dr.Manager
                .HomeDirectory = dr.HomeDirectory
                .Domain = dr.Domain
                .Language = dr.Language
                .IsDefinedBySetting = dr.IsDefinedBySetting
                .Office = dr.Office
                .WebPage = dr.WebPage
                .Hidden = dr.Hidden
                .HomeDirFixed = dr.HomeDirFixed
                .UserType = dr.UserType
                .HasPassword = dr.HasPassword
                .NemIdPid = dr.NemIdPid
                .DefaultPageId = dr.DefaultPageId
            End With

        End Sub

        ''' <summary>
        ''' Loads the users returned for groupId through SelectByGroupId_DR, one User per row, using
        ''' the FillProperties overload for the SelectByGroupId wrapper.
        ''' </summary>
        Public Overrides Function LoadUsersByGroupId(ByVal groupId As Integer, ByVal loadEmailAddress As Boolean) As GartaNiaObjectList(Of Model.Users.User)

            Dim result As New GartaNiaObjectList(Of Model.Users.User)
            Dim dr As SelectByGroupId

            Try
                dr = New SelectByGroupId(SelectByGroupId_DR(groupId))

                Do While dr.Read
                    Dim User As New Model.Users.User(DatabaseProvider)
                    FillProperties(User, dr)
                    result.Add(User)
                Loop
            Finally
                ' As in the other loaders, the reader is closed whether or not reading succeeds,
                ' and a failure before the wrapper exists leaves nothing to close.
                If (Not dr Is Nothing) Then dr.Close()
            End Try

            Return result
        End Function
    End Class

End Namespace

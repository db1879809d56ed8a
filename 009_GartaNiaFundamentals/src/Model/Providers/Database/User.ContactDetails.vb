' Loads users' business address, phone and email, linked-picture flags and mobile numbers for a
' whole list at once, deletes disabled users, and loads users for two lookups through stored
' procedures. The list methods join every UserId into one semicolon-delimited string, run one
' query per kind of data, and match the returned rows back to each user by id in memory. Each
' private _DR helper opens a connection and returns a reader opened with CloseConnection. Its
' caller wraps that reader in a typed row class, reads it, and closes it in Finally. The picture
' and mobile fillers catch every exception, so a failed lookup leaves the users unchanged.
Imports Microsoft.Data.SqlClient
Imports System.Linq

Imports GartaNia.Fundamentals.Model.ApplicationContext
Imports FundamentalsEnums = GartaNia.Fundamentals.Enums

Namespace Model.Providers.Database
    Partial Public Class User
        Inherits GartaNia.Fundamentals.Model.Providers.Users.User


        ''' <summary>
        ''' Gives each user at most one address: the first loaded address whose RecordId equals the
        ''' user's id and whose type maps to the Business Outlook type. Only the list's elements are
        ''' changed, never the list reference. Example: users 5 and 9 with addresses (5, Home), (5,
        ''' Business) and (9, no type): user 5 gets the Business address and user 9 gets an empty
        ''' list.
        ''' </summary>
        Public Sub FillUsersAddresses(ByRef usersList As GartaNiaObjectList(Of Model.Users.User))
            ' Builds the id string passed to the loader, e.g. UserIds 3, 17 and 42 give "3;17;42".
            Dim delimitedListOfUserIds As String = String.Join(";", usersList.Select(Function(u) u.UserId.ToString).ToArray).ToString
            ' A single load covers every user, scoped to the Users table, instead of one query per
            ' user.
            Dim addresses As GartaNiaObjectList(Of Model.Users.Address) = Me.Provider.Address.LoadByIdList(delimitedListOfUserIds, FundamentalsEnums.TableId.Users)
            For Each user In usersList
                ' If several Business addresses match, FirstOrDefault keeps the first in loaded
                ' order. The type's null check sits inside AndAlso, so the non-short-circuit And
                ' never dereferences a missing AddressType.
                Dim adr = addresses.FirstOrDefault(Function(a) a.RecordId = user.UserId And (a.AddressType IsNot Nothing AndAlso a.AddressType.OutlookType = Model.AddressBook.AddressType.OutlookAddressType.Business))
                ' The user's Addresses is replaced even when nothing matches, so any addresses it
                ' held before are dropped.
                user.Addresses = New GartaNiaObjectList(Of Model.Users.Address)
                If adr IsNot Nothing Then
                    user.Addresses.Add(adr)
                End If
            Next

        End Sub
        ''' <summary>
        ''' Same matching as FillUsersAddresses, applied to phones: each user ends up with a new
        ''' Phones list holding only its first Business-type phone, or no phone at all.
        ''' </summary>
        Public Sub FillUsersPhones(ByRef usersList As GartaNiaObjectList(Of Model.Users.User))
            Dim delimitedListOfUserIds As String = String.Join(";", usersList.Select(Function(u) u.UserId.ToString).ToArray).ToString
            Dim phones As GartaNiaObjectList(Of Model.Users.Phone) = Me.Provider.Phone.LoadByIdList(delimitedListOfUserIds, FundamentalsEnums.TableId.Users)
            For Each user In usersList
                ' Phones whose PhoneType is Nothing are skipped by the AndAlso guard, so they
                ' never count as Business.
                Dim phone = phones.FirstOrDefault(Function(a) a.RecordId = user.UserId And (a.PhoneType IsNot Nothing AndAlso a.PhoneType.OutlookType = Model.AddressBook.PhoneType.OutlookPhoneType.Business))
                ' Replacing the list unconditionally means a user with no Business phone ends with
                ' an empty list, not Nothing.
                user.Phones = New GartaNiaObjectList(Of Model.Users.Phone)
                If phone IsNot Nothing Then
                    user.Phones.Add(phone)
                End If
            Next

        End Sub
        ''' <summary>
        ''' Combines the email, address and phone filling. It issues exactly three loads with the
        ''' same id string and then does one pass over the users. For each kind, a user keeps only
        ''' the first Business-typed match, and all three collections are replaced on every user.
        ''' </summary>
        Public Sub FillUsersAddresesEmailsPhones(ByRef usersList As GartaNiaObjectList(Of Model.Users.User))
            Dim delimitedListOfUserIds As String = String.Join(";", usersList.Select(Function(u) u.UserId.ToString).ToArray).ToString
            Dim emails As GartaNiaObjectList(Of Model.Users.EmailAddress) = Me.Provider.EmailAddress.LoadByIdList(delimitedListOfUserIds, FundamentalsEnums.TableId.Users)
            Dim addresses As GartaNiaObjectList(Of Model.Users.Address) = Me.Provider.Address.LoadByIdList(delimitedListOfUserIds, FundamentalsEnums.TableId.Users)
            Dim phones As GartaNiaObjectList(Of Model.Users.Phone) = Me.Provider.Phone.LoadByIdList(delimitedListOfUserIds, FundamentalsEnums.TableId.Users)
            For Each user In usersList
                ' Emails without an EmailAddressType are excluded; the first Business email per
                ' user wins.
                Dim email = emails.FirstOrDefault(Function(a) a.RecordId = user.UserId And (a.EmailAddressType IsNot Nothing AndAlso a.EmailAddressType.OutlookType = Model.AddressBook.EmailAddressType.OutlookEmailAddressType.Business))
                user.EmailAddresses = New GartaNiaObjectList(Of Model.Users.EmailAddress)
                If email IsNot Nothing Then
                    user.EmailAddresses.Add(email)
                End If

                Dim adr = addresses.FirstOrDefault(Function(a) a.RecordId = user.UserId And (a.AddressType IsNot Nothing AndAlso a.AddressType.OutlookType = Model.AddressBook.AddressType.OutlookAddressType.Business))
                user.Addresses = New GartaNiaObjectList(Of Model.Users.Address)
                If adr IsNot Nothing Then
                    user.Addresses.Add(adr)
                End If

                Dim phone = phones.FirstOrDefault(Function(a) a.RecordId = user.UserId And (a.PhoneType IsNot Nothing AndAlso a.PhoneType.OutlookType = Model.AddressBook.PhoneType.OutlookPhoneType.Business))
                user.Phones = New GartaNiaObjectList(Of Model.Users.Phone)
                If phone IsNot Nothing Then
                    user.Phones.Add(phone)
                End If
            Next
        End Sub

        ''' <summary>
        ''' Sets HasLinkedPicture to True for each user the picture lookup reports as having one. It
        ''' never sets it to False, so a flag already True stays True and users missing from the
        ''' result keep their current value.
        ''' </summary>
        Public Sub FillUsersHasLinkedPicture(ByRef usersList As GartaNiaObjectList(Of Model.Users.User))
            Try
                ' An empty or null list returns before any query runs.
                If usersList Is Nothing OrElse usersList.Count = 0 Then Return

                Dim delimitedListOfUserIds As String = String.Join(";", usersList.Select(Function(u) u.UserId.ToString).ToArray).ToString
                ' The map is keyed by item id; with TableId.Users those ids are the users'
                ' UserIds.
                Dim hasPictureMap As Dictionary(Of Integer, Boolean) = GetHasPicturesByListId(delimitedListOfUserIds, FundamentalsEnums.TableId.Users)
                ' An empty map means no user has a picture row, so nothing needs to change.
                If hasPictureMap Is Nothing OrElse hasPictureMap.Count = 0 Then Return

                For Each user In usersList
                    ' Null entries and ids of zero or less are skipped, since they cannot match a
                    ' picture row.
                    If user IsNot Nothing AndAlso user.UserId > 0 Then
                        ' Both the key and a True value are required; a False row leaves the flag
                        ' untouched.
                        If hasPictureMap.ContainsKey(user.UserId) AndAlso hasPictureMap(user.UserId) Then
                            user.HasLinkedPicture = True
                        End If
                    End If
                Next
            Catch ex As Exception
                ' Avoid throwing if something fails to resolve; leave HasLinkedPicture as default
            End Try
        End Sub

        ''' <summary>
        ''' Single-user form of FillUsersHasLinkedPicture: the same lookup with a one-element id
        ''' list. It can only raise the flag to True, and it swallows every exception.
        ''' </summary>
        Public Sub SetUserHasLinkedPicture(ByRef user As Model.Users.User)
            Try
                ' Returns early for a missing user or a non-positive id, so no query is sent for
                ' unsaved users.
                If user Is Nothing OrElse user.UserId <= 0 Then Return

                ' With one id there is no separator: UserId 42 gives "42".
                Dim delimitedListOfUserIds As String = user.UserId.ToString()
                Dim hasPictureMap As Dictionary(Of Integer, Boolean) = GetHasPicturesByListId(delimitedListOfUserIds, FundamentalsEnums.TableId.Users)
                If hasPictureMap Is Nothing OrElse hasPictureMap.Count = 0 Then Return

                If hasPictureMap.ContainsKey(user.UserId) AndAlso hasPictureMap(user.UserId) Then
                    user.HasLinkedPicture = True
                End If
            Catch ex As Exception
                ' Avoid throwing if something fails to resolve; leave HasLinkedPicture as default
            End Try
        End Sub

        ''' <summary>
        ''' Copies each user's mobile number from one lookup filtered to the Mobile Outlook phone
        ''' type. A user with no entry, or with an empty number, keeps whatever MobileNumber it
        ''' already had.
        ''' </summary>
        Public Sub FillMobilePhoneNumbers(ByRef usersList As GartaNiaObjectList(Of Model.Users.User))
            Try
                If usersList Is Nothing OrElse usersList.Count = 0 Then Return

                Dim delimitedListOfUserIds As String = String.Join(";", usersList.Select(Function(u) u.UserId.ToString).ToArray).ToString
                Dim mobileNumbers As Dictionary(Of Integer, String) =
                    GetPhoneNumberByListIdAndOutlookPhoneType(delimitedListOfUserIds,
                                                       FundamentalsEnums.TableId.Users,
                                                       Model.AddressBook.PhoneType.OutlookPhoneType.Mobile)

                ' An empty map means no user has a mobile number on file, so the loop is skipped.
                If mobileNumbers Is Nothing OrElse mobileNumbers.Count = 0 Then Return

                For Each user In usersList
                    If user IsNot Nothing AndAlso user.UserId > 0 Then
                        ' The IsNullOrEmpty check repeats a rule the helper already applies; it
                        ' only matters if the map holds an empty value.
                        If mobileNumbers.ContainsKey(user.UserId) AndAlso Not String.IsNullOrEmpty(mobileNumbers(user.UserId)) Then
                            user.MobileNumber = mobileNumbers(user.UserId)
                        End If
                    End If
                Next
            Catch ex As Exception
                ' Avoid throwing if something fails to resolve; leave MobileNumber as default
            End Try
        End Sub

        ''' <summary>
        ''' Runs the User_DeleteDisabled procedure and returns the count it reports. It returns 0
        ''' when the procedure returns a NULL count and also when anything throws, after logging, so
        ''' a 0 result does not by itself show that nothing was deleted.
        ''' </summary>
        Public Overrides Function DeleteDisabled() As Integer
            Dim CountDeleted As Integer = 0
            Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cm As New SqlCommand("User_DeleteDisabled", cn)
            ' CommandTimeout is in seconds, so the procedure may run for up to ten minutes.
            cm.CommandTimeout = 600

            Try
                ' Declared as Output so the procedure's count can be read back after
                ' ExecuteNonQuery.
                cm.Parameters.Add("@CountDeleted", SqlDbType.Int).Direction = ParameterDirection.Output

                cm.CommandType = CommandType.StoredProcedure

                cn.Open()
                cm.ExecuteNonQuery()
                ' A NULL output is left as the initial 0 instead of going to Convert.ToInt32.
                If Not cm.Parameters("@CountDeleted").Value Is DBNull.Value Then
                    CountDeleted = System.Convert.ToInt32(cm.Parameters("@CountDeleted").Value)
                End If

                Return CountDeleted

            Catch ex As Exception
                Dim errorMessage As String
                errorMessage = "Error in DeleteDisabled users"
                ' The full exception text goes to the service log before the method returns 0.
                Model.Log.LogException.LogFromService(Me.DatabaseProvider, errorMessage & vbCrLf & ex.ToString, Model.Log.ExceptionType.BaseService)
                Return 0
            Finally
                ' cn is created before the Try, so the connection is closed on every path,
                ' including after a failed Open.
                If Not cn Is Nothing Then
                    cn.Close()
                End If
            End Try
        End Function

        ''' <summary>
        ''' Builds a map from item id to picture flag from the LinkedPicture_GetHasPicturesByListId
        ''' rows. When an id appears more than once, the last row read wins. If opening the reader
        ''' fails, dr stays Nothing and the exception goes to the caller.
        ''' </summary>
        Private Function GetHasPicturesByListId(ByVal itemsIdList As String,
                                                ByVal tableId As FundamentalsEnums.TableId) As Dictionary(Of Integer, Boolean)
            Dim hasPictureMap As New Dictionary(Of Integer, Boolean)
            Dim dr As LinkedPicture_GetHasPicturesByListId = Nothing
            Try
                dr = New LinkedPicture_GetHasPicturesByListId(GetHasPicturesByListId_DR(itemsIdList, tableId))
                While dr.Read
                    ' Uses the indexer for ids already present so a duplicate row cannot make Add
                    ' throw.
                    If hasPictureMap.ContainsKey(dr.ItemId) Then
                        hasPictureMap(dr.ItemId) = dr.HasLinkedPicture
                    Else
                        hasPictureMap.Add(dr.ItemId, dr.HasLinkedPicture)
                    End If
                End While
            Finally
                ' The typed reader is closed even when Read throws; the underlying reader was
                ' opened with CloseConnection.
                If dr IsNot Nothing Then
                    dr.Close()
                End If
            End Try
            Return hasPictureMap
        End Function

        ''' <summary>
        ''' Opens a connection and returns a reader on the picture procedure. Because of
        ''' CloseConnection, the connection's lifetime belongs to the caller's reader.
        ''' </summary>
        Private Function GetHasPicturesByListId_DR(ByVal itemsIdList As String,
                                                   ByVal tableId As FundamentalsEnums.TableId) As SqlDataReader
            Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cm As New SqlCommand("LinkedPicture_GetHasPicturesByListId", cn)

            cm.Parameters.Add("@ItemsIdList", SqlDbType.NVarChar).Value = itemsIdList
            ' The TableId enum value is bound straight to the Int parameter.
            cm.Parameters.Add("@TableId", SqlDbType.Int).Value = tableId
            cm.CommandType = CommandType.StoredProcedure

            cn.Open()
            ' If ExecuteReader throws, no reader owns the connection, so it is closed here before
            ' rethrowing.
            Try
                Return cm.ExecuteReader(CommandBehavior.CloseConnection)
            Catch
                cn.Close()
                Throw
            End Try
        End Function

        ''' <summary>
        ''' Builds a map from record id to phone number for one Outlook phone type. Rows with an
        ''' empty number are skipped, and for repeated ids the last non-empty number wins. Example:
        ''' rows (7, ""), (7, "555"), (7, "777") give 7 → "777".
        ''' </summary>
        Private Function GetPhoneNumberByListIdAndOutlookPhoneType(ByVal itemsIdList As String,
                                                                   ByVal tableId As FundamentalsEnums.TableId,
                                                                   ByVal outlookPhoneType As Model.AddressBook.PhoneType.OutlookPhoneType
                                                                   ) As Dictionary(Of Integer, String)
            Dim phoneMap As New Dictionary(Of Integer, String)
            Dim dr As Phone_LoadByIdListAndOutlookPhoneType = Nothing
            Try
                dr = New Phone_LoadByIdListAndOutlookPhoneType(GetPhoneNumberByListIdAndOutlookPhoneType_DR(itemsIdList, tableId, outlookPhoneType))
                While dr.Read
                    If Not String.IsNullOrEmpty(dr.PhoneNumber) Then
                        ' The indexer path keeps a repeated RecordId from throwing on Add.
                        If phoneMap.ContainsKey(dr.RecordId) Then
                            phoneMap(dr.RecordId) = dr.PhoneNumber
                        Else
                            phoneMap.Add(dr.RecordId, dr.PhoneNumber)
                        End If
                    End If
                End While
            Finally
                If dr IsNot Nothing Then
                    dr.Close()
                End If
            End Try
            Return phoneMap
        End Function

        ''' <summary>
        ''' Runs Phone_LoadByIdListAndOutlookPhoneType with the id list, the table and the phone
        ''' type, both enums bound as Int. It returns a reader that closes the connection when it is
        ''' closed.
        ''' </summary>
        Private Function GetPhoneNumberByListIdAndOutlookPhoneType_DR(ByVal itemsIdList As String,
                                                                   ByVal tableId As FundamentalsEnums.TableId,
                                                                   ByVal outlookPhoneType As Model.AddressBook.PhoneType.OutlookPhoneType) As SqlDataReader
            Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cm As New SqlCommand("Phone_LoadByIdListAndOutlookPhoneType", cn)

            cm.Parameters.Add("@ItemsIdList", SqlDbType.NVarChar).Value = itemsIdList
            cm.Parameters.Add("@TableId", SqlDbType.Int).Value = CInt(tableId)
            cm.Parameters.Add("@OutlookPhoneType", SqlDbType.Int).Value = CInt(outlookPhoneType)
            cm.CommandType = CommandType.StoredProcedure

            cn.Open()
            Return cm.ExecuteReader(CommandBehavior.CloseConnection)
        End Function

        ''' <summary>
        ''' Returns every row of User_LoadAllEntraId as a new User bound to this provider's
        ''' DatabaseProvider. When no rows come back, the result is an empty list rather than
        ''' Nothing.
        ''' </summary>
        Public Overrides Function LoadAllEntraId() As GartaNiaObjectList(Of Model.Users.User)
            Dim dr As UserLoadAllEntraId = Nothing
            Dim users As New GartaNiaObjectList(Of Model.Users.User)
            Try
                dr = New UserLoadAllEntraId(UserLoadAllEntraId_DR)
                While dr.Read
                    Dim user As New Model.Users.User(Me.DatabaseProvider)
                    ' Each row is copied into its own User before the next Read moves the reader
                    ' on.
                    FillProperties(user, dr)
                    users.Add(user)
                End While
            Finally
                If dr IsNot Nothing Then
                    dr.Close()
                End If
            End Try
            Return users
        End Function
        ''' <summary>
        ''' Copies one User_LoadAllEntraId row onto the user, including the decrypted Cpr and the
        ''' parsed Guid. The reader's Manager and PrimaryDepartment columns feed ManagerId and
        ''' PrimaryDepartmentId.
        ''' </summary>
        Private Sub FillProperties(ByRef objectData As Model.Users.User, ByVal dr As UserLoadAllEntraId)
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
            objectData.SynchronizeSource = dr.SynchronizeSource
            objectData.DistinguishedName = dr.DistinguishedName
            objectData.Hidden = dr.Hidden

            objectData.HomeDirFixed = dr.HomeDirFixed
            objectData.UserType = dr.UserType

            objectData.NemIdPid = dr.NemIdPid
            objectData.DefaultPageId = dr.DefaultPageId
            objectData.PasswordIsTemporary = dr.PasswordIsTemporary
            objectData.AccessClient = dr.AccessClient
            objectData.AccessPortal = dr.AccessPortal
            objectData.AccessMobile = dr.AccessMobile
            objectData.AccessRelation = dr.AccessRelation
            objectData.PrimaryDepartmentId = dr.PrimaryDepartment
            ' The stored CPR value is passed through Functions.Password.DecryptData, and the user
            ' holds the result.
            objectData.Cpr = Functions.Password.DecryptData(dr.CPR)
            objectData.CPRAccepted = dr.CPRAccepted
            objectData.SynchronizeIdentifier = dr.SynchronizeIdentifier
            objectData.TimeLimitedLogin = dr.TimeLimitedLogin
            objectData.LoginFromDate = dr.LoginFromDate
            objectData.LoginToDate = dr.LoginToDate
            objectData.PasswordLastChanged = dr.PasswordLastChanged
            objectData.SigningType = dr.SigningType
            objectData.ValidationType = dr.ValidationType
            objectData.DigitalValidationType = dr.DigitalValidationType
            objectData.Blocked = dr.Blocked
            ' A null or empty GUID becomes Guid.Empty; any other text is parsed by the Guid
            ' constructor, which throws FormatException on malformed input, and that exception
            ' leaves LoadAllEntraId after its Finally closes the reader.
            objectData.Guid = If(String.IsNullOrEmpty(dr.GUID), System.Guid.Empty, New System.Guid(dr.GUID))
        End Sub
        Private Function UserLoadAllEntraId_DR() As SqlDataReader
            Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cm As New SqlCommand("User_LoadAllEntraId", cn)
            cm.CommandType = CommandType.StoredProcedure
            cn.Open()
            Return cm.ExecuteReader(CommandBehavior.CloseConnection)
        End Function


        ''' <summary>
        ''' Looks up a user by primary email and builds a User from the first row only. It returns
        ''' Nothing when no row matches; any further rows are ignored.
        ''' </summary>
        Public Overrides Function LoadByPrimaryEmail(ByVal email As String) As Model.Users.User
            Dim objectData As Model.Users.User = Nothing
            Dim dr As LoadByPrimaryEmailDto = Nothing
            Try
                dr = New LoadByPrimaryEmailDto(LoadByPrimaryEmail_DR(email))
                If dr.Read Then
                    objectData = New Model.Users.User(Me.DatabaseProvider)
                    FillProperties(objectData, dr)
                End If
            Finally
                If dr IsNot Nothing Then
                    dr.Close()
                End If
            End Try
            Return objectData
        End Function

        ''' <summary>
        ''' Maps a User_GetByPrimaryEmail row onto the user. It copies fewer fields than the
        ''' LoadAllEntraId mapping, adds HasPassword, and leaves CPR, GUID and the other fields
        ''' absent from this row type at their defaults.
        ''' </summary>
        Private Sub FillProperties(ByVal ObjectData As Model.Users.User, ByVal dr As LoadByPrimaryEmailDto)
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
            ObjectData.SynchronizeSource = dr.SynchronizeSource
            ObjectData.DistinguishedName = dr.DistinguishedName
            ObjectData.Hidden = dr.Hidden

            ObjectData.HomeDirFixed = dr.HomeDirFixed
            ObjectData.UserType = dr.UserType

            ObjectData.HasPassword = dr.HasPassword
            ObjectData.NemIdPid = dr.NemIdPid
            ObjectData.DefaultPageId = dr.DefaultPageId
            ' Unless AvoidPreloadingLazyProperties is set, each collection is set to Nothing and
            ' then read back, so its property getter runs at this point. The locals a, e and p are
            ' not used afterwards.
            If Not Me.AvoidPreloadingLazyProperties Then
                ObjectData.Addresses = Nothing
                Dim a = ObjectData.Addresses
                ObjectData.EmailAddresses = Nothing
                Dim e = ObjectData.EmailAddresses
                ObjectData.Phones = Nothing
                Dim p = ObjectData.Phones
            End If
            ObjectData.AccessClient = dr.AccessClient
            ObjectData.AccessPortal = dr.AccessPortal
            ObjectData.AccessMobile = dr.AccessMobile
            ObjectData.AccessRelation = dr.AccessRelation
            ObjectData.PrimaryDepartmentId = dr.PrimaryDepartment
            ObjectData.TimeLimitedLogin = dr.TimeLimitedLogin
            ObjectData.LoginFromDate = dr.LoginFromDate
            ObjectData.LoginToDate = dr.LoginToDate
            ObjectData.Blocked = dr.Blocked
        End Sub
        ''' <summary>
        ''' Binds the email as an NVarChar parameter with no explicit size and returns a reader that
        ''' closes its connection when it is closed.
        ''' </summary>
        Private Function LoadByPrimaryEmail_DR(ByVal email As String) As SqlDataReader
            Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cm As New SqlCommand("User_GetByPrimaryEmail", cn)
            cm.Parameters.Add("@EmailAddress", SqlDbType.NVarChar).Value = email
            cm.CommandType = CommandType.StoredProcedure
            cn.Open()
            Return cm.ExecuteReader(CommandBehavior.CloseConnection)
        End Function

        Partial Private Class SelectById
            Inherits Provider.StoredProcedureWrapperBase
            ''' <summary>
            ''' SelectById keeps one Integer field per user column and passes its SqlDataReader to
            ''' StoredProcedureWrapperBase.
            ''' </summary>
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
            Private _Hidden As Integer
            Private _HomeDirFixed As Integer
            Private _UserType As Integer
            Private _HasPassword As Integer
            Private _NemIdPid As Integer
            Private _DefaultPageId As Integer
            Private _PasswordIsTemporary As Integer
            Private _AccessClient As Integer
            Private _AccessPortal As Integer
            Private _AccessMobile As Integer
            Private _AccessRelation As Integer
            Private _PrimaryDepartment As Integer
            Private _CPR As Integer
            Private _CPRAccepted As Integer
            Private _SynchronizeIdentifier As Integer
            Private _TimeLimitedLogin As Integer
            Private _LoginFromDate As Integer
            Private _LoginToDate As Integer
            Private _PasswordLastChanged As Integer
            Private _SigningType As Integer
            Private _ValidationType As Integer
            Private _DigitalValidationType As Integer
            Private _Blocked As Integer
            Private _IsDefinedBySetting As Integer
            Private _GUID As Integer
            Private _AuthCreated As Integer
            Private _AuthSecretKey As Integer

            ''' <summary>
            ''' The reader goes unchanged to the base wrapper; nothing else is set up here.
            ''' </summary>
            Public Sub New(ByVal dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub
        End Class
    End Class
End Namespace

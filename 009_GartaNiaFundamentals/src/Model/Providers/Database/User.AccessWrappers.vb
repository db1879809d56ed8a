' Maps the columns of stored-procedure result sets about users to typed, read-only properties,
' through private wrapper classes nested in the database provider's User. Each wrapper gets a
' SqlDataReader in its constructor and passes it to StoredProcedureWrapperBase. Its GetOrdinal
' override then looks up each column by name once and keeps that position in an Integer field.
' Every property hands the stored position to a GartaNiaDB getter of the matching type, so values
' come from the reader's current row, and no property moves the reader. Positions must be resolved
' before any property is read, because an unset field is 0 and points at the first column.
Imports Microsoft.Data.SqlClient
Imports GartaNia.Security.Permission
Imports GartaNia.Commons.Enums.DocumentType
Imports GartaNia.Fundamentals.Model.Providers.Database.Provider
Imports GartaNia.Fundamentals.Model.Providers.Database.Common
Imports GartaNia.Fundamentals.Model.Commons.Communication.Email
Imports GartaNia.Fundamentals.Model.Providers.Users
Imports GartaNia.Commons.Enums.UserAdmin.User
Imports GartaNia.Security.Signing
Imports GartaNia.Commons.File

Namespace Model.Providers.Database
Partial Public Class User
    Inherits Providers.Users.User



#Region "Constants"

#End Region

#Region "Classes"
#Region "Loading"
    Partial Private Class UserLoadMarkedAsWeb
        Inherits Provider.StoredProcedureWrapperBase

        ''' <summary>
        ''' Nothing is cached in this class. Each property read passes the stored position to
        ''' GartaNiaDB again, so the value is taken from whatever row the reader is on at that
        ''' moment.
        ''' </summary>
        Public ReadOnly Property Disabled As Boolean
            Get
                ' The conversion to Boolean is left entirely to GartaNiaDB.GetBoolean. This getter
                ' adds no default and no check of its own, so whatever that helper returns for the
                ' column is passed through unchanged.
                Return GartaNiaDB.GetBoolean(_Disabled)
            End Get
        End Property
        ''' <summary>
        ''' Office is handed back as text exactly as GartaNiaDB.GetString yields it. Nothing here
        ''' trims it or replaces an empty value.
        ''' </summary>
        Public ReadOnly Property Office As String
            Get
                Return GartaNiaDB.GetString(_Office)
            End Get
        End Property
        ''' <summary>
        ''' CustomData comes back as one raw string. Any structure inside it is not parsed or
        ''' checked by this wrapper, so callers that need its parts must split it themselves.
        ''' </summary>
        Public ReadOnly Property CustomData As String
            Get
                Return GartaNiaDB.GetString(_CustomData)
            End Get
        End Property
        ''' <summary>
        ''' Hidden is read from its own column and has no link to Disabled in this class. A row can
        ''' carry either flag, both, or neither.
        ''' </summary>
        Public ReadOnly Property Hidden As Boolean
            Get
                Return GartaNiaDB.GetBoolean(_Hidden)
            End Get
        End Property
        ''' <summary>
        ''' HomeDirFixed is read with GetString, so it arrives as text rather than as a flag, even
        ''' though the two properties around it return Boolean and Integer.
        ''' </summary>
        Public ReadOnly Property HomeDirFixed As String
            Get
                Return GartaNiaDB.GetString(_HomeDirFixed)
            End Get
        End Property
        ''' <summary>
        ''' UserType comes back as a plain Integer. Any mapping to named values is left to whoever
        ''' reads the property, since this getter does no cast.
        ''' </summary>
        Public ReadOnly Property UserType As Integer
            Get
                Return GartaNiaDB.GetInteger(_UserType)
            End Get
        End Property
        ''' <summary>
        ''' Only a Boolean passes through this wrapper for HasPassword. No password value is read
        ''' from the row here.
        ''' </summary>
        Public ReadOnly Property HasPassword As Boolean
            Get
                Return GartaNiaDB.GetBoolean(_HasPassword)
            End Get
        End Property
        ''' <summary>
        ''' The NemIdPid value is handed back as stored, with no formatting, lookup or masking in
        ''' this getter.
        ''' </summary>
        Public ReadOnly Property NemIdPid As String
            Get
                Return GartaNiaDB.GetString(_NemIdPid)
            End Get
        End Property
        ''' <summary>
        ''' DefaultPageId is a numeric identifier read with GetInteger. This getter does not check
        ''' that such a page exists.
        ''' </summary>
        Public ReadOnly Property DefaultPageId As Integer
            Get
                Return GartaNiaDB.GetInteger(_DefaultPageId)
            End Get
        End Property
        ''' <summary>
        ''' AccessClient, AccessPortal and AccessMobile are read from three separate columns. This
        ''' class never combines them, so any mix of the three can come back for one row.
        ''' </summary>
        Public ReadOnly Property AccessClient As Boolean
            Get
                Return GartaNiaDB.GetBoolean(_AccessClient)
            End Get
        End Property
        ''' <summary>
        ''' Read independently of AccessClient and AccessMobile. A change to how one access flag is
        ''' stored does not touch the other two getters.
        ''' </summary>
        Public ReadOnly Property AccessPortal As Boolean
            Get
                Return GartaNiaDB.GetBoolean(_AccessPortal)
            End Get
        End Property
        ''' <summary>
        ''' Like the other two access flags, this one is read straight from its own column on the
        ''' current row.
        ''' </summary>
        Public ReadOnly Property AccessMobile As Boolean
            Get
                Return GartaNiaDB.GetBoolean(_AccessMobile)
            End Get
        End Property
        ''' <summary>
        ''' AccessRelation is read as an Integer, unlike the three Boolean access flags above it.
        ''' Callers get the raw number and must interpret it themselves.
        ''' </summary>
        Public ReadOnly Property AccessRelation As Integer
            Get
                Return GartaNiaDB.GetInteger(_AccessRelation)
            End Get
        End Property
        ''' <summary>
        ''' PrimaryDepartment is numeric here. The fuller wrappers below expose Department as a
        ''' String, so the two properties carry different kinds of value.
        ''' </summary>
        Public ReadOnly Property PrimaryDepartment As Integer
            Get
                Return GartaNiaDB.GetInteger(_PrimaryDepartment)
            End Get
        End Property
        ''' <summary>
        ''' IsDefinedBySetting is the last column this wrapper exposes. Like the rest, it is read
        ''' fresh on every call, so reading it after the reader has moved gives the new row's value.
        ''' </summary>
        Public ReadOnly Property IsDefinedBySetting As Boolean
            Get
                Return GartaNiaDB.GetBoolean(_IsDefinedBySetting)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Wrapper for a result set that needs only one named column, Cpr. It follows the same pattern
    ''' as the larger wrappers: resolve the position once, then read per row.
    ''' </summary>
    Private Class GetCpr
        Inherits Provider.StoredProcedureWrapperBase

        ''' <summary>
        ''' Holds the column position of Cpr, not its value, which is why it is an Integer while the
        ''' property returns a String.
        ''' </summary>
        Private _Cpr As Integer

        ''' <summary>
        ''' Only forwards the reader to the base class. _Cpr stays 0 until GetOrdinal runs, so
        ''' reading Cpr before then would address the first column of the row.
        ''' </summary>
        Public Sub New(ByVal dataReader As SqlDataReader)
            MyBase.New(dataReader)
        End Sub

        ''' <summary>
        ''' Resolves the name to a position once per wrapper. Each later property read is then a
        ''' lookup by index rather than by name.
        ''' </summary>
        Protected Overrides Sub GetOrdinal()
            ' The literal must match the column name the stored procedure returns. Renaming that
            ' column means changing this string, or the lookup no longer finds it.
            _Cpr = GartaNiaDB.SQLDataReader.GetOrdinal("Cpr")
        End Sub

        ''' <summary>
        ''' The value is returned as read through GartaNiaDB.GetString. Nothing in this class
        ''' formats, validates or masks it.
        ''' </summary>
        Public ReadOnly Property Cpr As String
            Get
                ' Each call reads the row the reader is on right now. The same wrapper therefore
                ' gives a different Cpr after the reader advances.
                Return GartaNiaDB.GetString(_Cpr)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Wrapper for a full user row that also carries address, e-mail and phone columns. It resolves
    ''' the same column names, to the same property types, as UserLoadWithAccessClient.
    ''' </summary>
    Private Class UserLoadUsersByAccessRelation
        Inherits Provider.StoredProcedureWrapperBase

        ''' <summary>
        ''' Each of the 50 Integer fields from here on is a column position filled in by GetOrdinal.
        ''' Until that runs, every one of them is 0, so every property would read the first column
        ''' of the row.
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
        ''' <summary>
        ''' _Touched, _LoginFromDate and _LoginToDate are the positions of the three columns that
        ''' this class reads as dates.
        ''' </summary>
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
        Private _AccessClient As Integer
        Private _AccessPortal As Integer
        Private _AccessMobile As Integer
        Private _AccessRelation As Integer
        Private _PrimaryDepartment As Integer
        ''' <summary>
        ''' _Blocked, _TimeLimitedLogin, _LoginFromDate and _LoginToDate locate the columns behind
        ''' the login-restriction properties. The wrapper only reads them and applies no rule that
        ''' ties them together.
        ''' </summary>
        Private _Blocked As Integer
        Private _TimeLimitedLogin As Integer
        Private _LoginFromDate As Integer
        Private _LoginToDate As Integer
        ''' <summary>
        ''' A row exposes a single AddressId, EmailAddressId and PhoneId, each with its own values.
        ''' One reader position therefore describes at most one address, one e-mail and one phone.
        ''' </summary>
        Private _AddressId As Integer
        Private _Street As Integer
        Private _ZipCode As Integer
        Private _City As Integer
        Private _Region As Integer
        Private _Country As Integer
        Private _EmailAddressId As Integer
        Private _Email As Integer
        Private _PhoneId As Integer
        Private _PhoneNumber As Integer
        Private _IsDefinedBySetting As Integer

        ''' <summary>
        ''' Only passes the reader to the base class. Column positions are not set until GetOrdinal
        ''' runs.
        ''' </summary>
        Public Sub New(ByVal dataReader As SqlDataReader)
            MyBase.New(dataReader)
        End Sub

        ''' <summary>
        ''' Makes 50 name lookups, one for each field. Because each lookup is by name, the order of
        ''' these lines has no effect. To add a column, you need a field, a line here and a
        ''' property, all three in step.
        ''' </summary>
        Protected Overrides Sub GetOrdinal()
            ' With the usual zero-based reader ordinals, a result set whose first column is UserId
            ' gives _UserId = 0. If FirstName were fifth, _FirstName would become 4.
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
            ' Touched is looked up here like any other column. Its Date type only comes into play
            ' when the property calls GetDateTime.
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
            _Hidden = GartaNiaDB.SQLDataReader.GetOrdinal("Hidden")
            _HomeDirFixed = GartaNiaDB.SQLDataReader.GetOrdinal("HomeDirFixed")
            _UserType = GartaNiaDB.SQLDataReader.GetOrdinal("UserType")
            _HasPassword = GartaNiaDB.SQLDataReader.GetOrdinal("HasPassword")
            _NemIdPid = GartaNiaDB.SQLDataReader.GetOrdinal("NemIdPid")
            _DefaultPageId = GartaNiaDB.SQLDataReader.GetOrdinal("DefaultPageId")
            _AccessClient = GartaNiaDB.SQLDataReader.GetOrdinal("AccessClient")
            _AccessPortal = GartaNiaDB.SQLDataReader.GetOrdinal("AccessPortal")
            _AccessMobile = GartaNiaDB.SQLDataReader.GetOrdinal("AccessMobile")
            _AccessRelation = GartaNiaDB.SQLDataReader.GetOrdinal("AccessRelation")
            _PrimaryDepartment = GartaNiaDB.SQLDataReader.GetOrdinal("PrimaryDepartment")
            ' These four positions back Blocked, TimeLimitedLogin and the two login dates. Each
            ' position is resolved on its own, by name.
            _Blocked = GartaNiaDB.SQLDataReader.GetOrdinal("Blocked")
            _TimeLimitedLogin = GartaNiaDB.SQLDataReader.GetOrdinal("TimeLimitedLogin")
            _LoginFromDate = GartaNiaDB.SQLDataReader.GetOrdinal("LoginFromDate")
            _LoginToDate = GartaNiaDB.SQLDataReader.GetOrdinal("LoginToDate")
            ' The address, e-mail and phone columns are resolved from the same row as the user
            ' columns, so all of them must be present in the one result set.
            _AddressId = GartaNiaDB.SQLDataReader.GetOrdinal("AddressId")
            _Street = GartaNiaDB.SQLDataReader.GetOrdinal("Street")
            _ZipCode = GartaNiaDB.SQLDataReader.GetOrdinal("ZipCode")
            _City = GartaNiaDB.SQLDataReader.GetOrdinal("City")
            _Region = GartaNiaDB.SQLDataReader.GetOrdinal("Region")
            _Country = GartaNiaDB.SQLDataReader.GetOrdinal("Country")
            _EmailAddressId = GartaNiaDB.SQLDataReader.GetOrdinal("EmailAddressId")
            _Email = GartaNiaDB.SQLDataReader.GetOrdinal("Email")
            _PhoneId = GartaNiaDB.SQLDataReader.GetOrdinal("PhoneId")
            _PhoneNumber = GartaNiaDB.SQLDataReader.GetOrdinal("PhoneNumber")
            ' The last lookup. If the stored procedure's result gains or loses a column, this list
            ' has to change with it.
            _IsDefinedBySetting = GartaNiaDB.SQLDataReader.GetOrdinal("IsDefinedBySetting")
        End Sub

        ''' <summary>
        ''' UserId is read with GetInteger from the current row, like every other numeric column in
        ''' this wrapper.
        ''' </summary>
        Public ReadOnly Property UserId As Integer
            Get
                Return GartaNiaDB.GetInteger(_UserId)
            End Get
        End Property
        Public ReadOnly Property Account As String
            Get
                Return GartaNiaDB.GetString(_Account)
            End Get
        End Property
        Public ReadOnly Property Domain As String
            Get
                Return GartaNiaDB.GetString(_Domain)
            End Get
        End Property
        Public ReadOnly Property HomeDirectory As String
            Get
                Return GartaNiaDB.GetString(_HomeDirectory)
            End Get
        End Property
        Public ReadOnly Property FirstName As String
            Get
                Return GartaNiaDB.GetString(_FirstName)
            End Get
        End Property
        Public ReadOnly Property LastName As String
            Get
                Return GartaNiaDB.GetString(_LastName)
            End Get
        End Property
        Public ReadOnly Property UserName As String
            Get
                Return GartaNiaDB.GetString(_UserName)
            End Get
        End Property
        Public ReadOnly Property Initials As String
            Get
                Return GartaNiaDB.GetString(_Initials)
            End Get
        End Property
        Public ReadOnly Property Description As String
            Get
                Return GartaNiaDB.GetString(_Description)
            End Get
        End Property
        Public ReadOnly Property WebPage As String
            Get
                Return GartaNiaDB.GetString(_WebPage)
            End Get
        End Property
        Public ReadOnly Property Title As String
            Get
                Return GartaNiaDB.GetString(_Title)
            End Get
        End Property
        Public ReadOnly Property Department As String
            Get
                Return GartaNiaDB.GetString(_Department)
            End Get
        End Property
        Public ReadOnly Property Company As String
            Get
                Return GartaNiaDB.GetString(_Company)
            End Get
        End Property
        ''' <summary>
        ''' Manager is read with GetInteger, so it comes back as a number. The wrapper does not
        ''' resolve it to a user or a name.
        ''' </summary>
        Public ReadOnly Property Manager As Integer
            Get
                Return GartaNiaDB.GetInteger(_Manager)
            End Get
        End Property
        ''' <summary>
        ''' Touched is read as a Date through GartaNiaDB.GetDateTime. No time-zone conversion happens
        ''' in this class.
        ''' </summary>
        Public ReadOnly Property Touched As Date
            Get
                Return GartaNiaDB.GetDateTime(_Touched)
            End Get
        End Property
        Public ReadOnly Property Language As Integer
            Get
                Return GartaNiaDB.GetInteger(_Language)
            End Get
        End Property
        Public ReadOnly Property DefaultDocumentStoreId As Integer
            Get
                Return GartaNiaDB.GetInteger(_DefaultDocumentStoreId)
            End Get
        End Property
        Public ReadOnly Property SynchronizeSource As Integer
            Get
                Return GartaNiaDB.GetInteger(_SynchronizeSource)
            End Get
        End Property
        Public ReadOnly Property SynchronizeFlag As Integer
            Get
                Return GartaNiaDB.GetInteger(_SynchronizeFlag)
            End Get
        End Property
        ''' <summary>
        ''' Sid and DistinguishedName are plain strings. They are not parsed or checked here.
        ''' </summary>
        Public ReadOnly Property Sid As String
            Get
                Return GartaNiaDB.GetString(_Sid)
            End Get
        End Property
        Public ReadOnly Property DistinguishedName As String
            Get
                Return GartaNiaDB.GetString(_DistinguishedName)
            End Get
        End Property
        ''' <summary>
        ''' Disabled and Blocked come from separate columns and are never combined by this class.
        ''' Deciding what either flag means for login is left to the caller.
        ''' </summary>
        Public ReadOnly Property Disabled As Boolean
            Get
                Return GartaNiaDB.GetBoolean(_Disabled)
            End Get
        End Property
        Public ReadOnly Property Office As String
            Get
                Return GartaNiaDB.GetString(_Office)
            End Get
        End Property
        Public ReadOnly Property CustomData As String
            Get
                Return GartaNiaDB.GetString(_CustomData)
            End Get
        End Property
        Public ReadOnly Property Hidden As Boolean
            Get
                Return GartaNiaDB.GetBoolean(_Hidden)
            End Get
        End Property
        Public ReadOnly Property HomeDirFixed As String
            Get
                Return GartaNiaDB.GetString(_HomeDirFixed)
            End Get
        End Property
        ''' <summary>
        ''' UserType is the raw Integer from the row. No conversion to an enumeration happens in
        ''' this getter.
        ''' </summary>
        Public ReadOnly Property UserType As Integer
            Get
                Return GartaNiaDB.GetInteger(_UserType)
            End Get
        End Property
        Public ReadOnly Property HasPassword As Boolean
            Get
                Return GartaNiaDB.GetBoolean(_HasPassword)
            End Get
        End Property
        Public ReadOnly Property NemIdPid As String
            Get
                Return GartaNiaDB.GetString(_NemIdPid)
            End Get
        End Property
        Public ReadOnly Property DefaultPageId As Integer
            Get
                Return GartaNiaDB.GetInteger(_DefaultPageId)
            End Get
        End Property
        Public ReadOnly Property AccessClient As Boolean
            Get
                Return GartaNiaDB.GetBoolean(_AccessClient)
            End Get
        End Property
        Public ReadOnly Property AccessPortal As Boolean
            Get
                Return GartaNiaDB.GetBoolean(_AccessPortal)
            End Get
        End Property
        Public ReadOnly Property AccessMobile As Boolean
            Get
                Return GartaNiaDB.GetBoolean(_AccessMobile)
            End Get
        End Property
        ''' <summary>
        ''' The AccessRelation value in each row is returned as it is. This wrapper does not filter
        ''' rows on it.
        ''' </summary>
        Public ReadOnly Property AccessRelation As Integer
            Get
                Return GartaNiaDB.GetInteger(_AccessRelation)
            End Get
        End Property
        Public ReadOnly Property PrimaryDepartment As Integer
            Get
                Return GartaNiaDB.GetInteger(_PrimaryDepartment)
            End Get
        End Property
        ''' <summary>
        ''' Blocked is independent of Disabled and Hidden. Each of the three is a separate Boolean
        ''' column.
        ''' </summary>
        Public ReadOnly Property Blocked As Boolean
            Get
                Return GartaNiaDB.GetBoolean(_Blocked)
            End Get
        End Property
        ''' <summary>
        ''' TimeLimitedLogin is returned without being compared against LoginFromDate or
        ''' LoginToDate. The date properties also return their values whether this flag is True or
        ''' False.
        ''' </summary>
        Public ReadOnly Property TimeLimitedLogin As Boolean
            Get
                Return GartaNiaDB.GetBoolean(_TimeLimitedLogin)
            End Get
        End Property
        ''' <summary>
        ''' LoginFromDate goes through GetDateTime like Touched. No time-zone shift or range check
        ''' is applied here.
        ''' </summary>
        Public ReadOnly Property LoginFromDate As Date
            Get
                Return GartaNiaDB.GetDateTime(_LoginFromDate)
            End Get
        End Property
        ''' <summary>
        ''' LoginToDate is read on its own. This class does not compare it with LoginFromDate or
        ''' with the current time.
        ''' </summary>
        Public ReadOnly Property LoginToDate As Date
            Get
                Return GartaNiaDB.GetDateTime(_LoginToDate)
            End Get
        End Property
        ''' <summary>
        ''' AddressId sits next to Street, ZipCode, City, Region and Country. All of them describe
        ''' the single address carried on this row.
        ''' </summary>
        Public ReadOnly Property AddressId As Integer
            Get
                Return GartaNiaDB.GetInteger(_AddressId)
            End Get
        End Property
        Public ReadOnly Property Street As String
            Get
                Return GartaNiaDB.GetString(_Street)
            End Get
        End Property
        Public ReadOnly Property ZipCode As String
            Get
                Return GartaNiaDB.GetString(_ZipCode)
            End Get
        End Property
        Public ReadOnly Property City As String
            Get
                Return GartaNiaDB.GetString(_City)
            End Get
        End Property
        Public ReadOnly Property Region As String
            Get
                Return GartaNiaDB.GetString(_Region)
            End Get
        End Property
        Public ReadOnly Property Country As String
            Get
                Return GartaNiaDB.GetString(_Country)
            End Get
        End Property
        ''' <summary>
        ''' EmailAddressId is the identifier that goes with the Email string on the same row.
        ''' </summary>
        Public ReadOnly Property EmailAddressId As Integer
            Get
                Return GartaNiaDB.GetInteger(_EmailAddressId)
            End Get
        End Property
        Public ReadOnly Property Email As String
            Get
                Return GartaNiaDB.GetString(_Email)
            End Get
        End Property
        ''' <summary>
        ''' PhoneId is the identifier that goes with PhoneNumber on the same row.
        ''' </summary>
        Public ReadOnly Property PhoneId As Integer
            Get
                Return GartaNiaDB.GetInteger(_PhoneId)
            End Get
        End Property
        Public ReadOnly Property PhoneNumber As String
            Get
                Return GartaNiaDB.GetString(_PhoneNumber)
            End Get
        End Property
        ''' <summary>
        ''' The last property. Like all the others, it is read fresh from the current row each time
        ''' it is called.
        ''' </summary>
        Public ReadOnly Property IsDefinedBySetting As Boolean
            Get
                Return GartaNiaDB.GetBoolean(_IsDefinedBySetting)
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Same 50 columns, same names and same property types as UserLoadUsersByAccessRelation, but
    ''' the two classes share no code. A column change made in one is therefore not seen by the
    ''' other.
    ''' </summary>
    Private Class UserLoadWithAccessClient
        Inherits Provider.StoredProcedureWrapperBase

        ''' <summary>
        ''' As in the other wrapper, every field here is a column position. Each one stays 0 until
        ''' GetOrdinal fills it.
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
        Private _AccessClient As Integer
        Private _AccessPortal As Integer
        Private _AccessMobile As Integer
        Private _AccessRelation As Integer
        Private _PrimaryDepartment As Integer
        Private _Blocked As Integer
        Private _TimeLimitedLogin As Integer
        Private _LoginFromDate As Integer
        Private _LoginToDate As Integer
        Private _AddressId As Integer
        Private _Street As Integer
        Private _ZipCode As Integer
        Private _City As Integer
        Private _Region As Integer
        Private _Country As Integer
        Private _EmailAddressId As Integer
        Private _Email As Integer
        Private _PhoneId As Integer
        Private _PhoneNumber As Integer
        Private _IsDefinedBySetting As Integer

        ''' <summary>
        ''' Hands the reader to the base class. Properties read column 0 until GetOrdinal has set
        ''' the positions.
        ''' </summary>
        Public Sub New(ByVal dataReader As SqlDataReader)
            MyBase.New(dataReader)
        End Sub

        ''' <summary>
        ''' Resolves every column by name, once per wrapper. If any name is not in the result set,
        ''' the lookup cannot give a valid position for that property.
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
            _Hidden = GartaNiaDB.SQLDataReader.GetOrdinal("Hidden")
            _HomeDirFixed = GartaNiaDB.SQLDataReader.GetOrdinal("HomeDirFixed")
            _UserType = GartaNiaDB.SQLDataReader.GetOrdinal("UserType")
            _HasPassword = GartaNiaDB.SQLDataReader.GetOrdinal("HasPassword")
            _NemIdPid = GartaNiaDB.SQLDataReader.GetOrdinal("NemIdPid")
            _DefaultPageId = GartaNiaDB.SQLDataReader.GetOrdinal("DefaultPageId")
            ' AccessClient is looked up like any other column. The wrapper reads it but does not
            ' filter on it.
            _AccessClient = GartaNiaDB.SQLDataReader.GetOrdinal("AccessClient")
            _AccessPortal = GartaNiaDB.SQLDataReader.GetOrdinal("AccessPortal")
            _AccessMobile = GartaNiaDB.SQLDataReader.GetOrdinal("AccessMobile")
            _AccessRelation = GartaNiaDB.SQLDataReader.GetOrdinal("AccessRelation")
            _PrimaryDepartment = GartaNiaDB.SQLDataReader.GetOrdinal("PrimaryDepartment")
            _Blocked = GartaNiaDB.SQLDataReader.GetOrdinal("Blocked")
            _TimeLimitedLogin = GartaNiaDB.SQLDataReader.GetOrdinal("TimeLimitedLogin")
            _LoginFromDate = GartaNiaDB.SQLDataReader.GetOrdinal("LoginFromDate")
            _LoginToDate = GartaNiaDB.SQLDataReader.GetOrdinal("LoginToDate")
            _AddressId = GartaNiaDB.SQLDataReader.GetOrdinal("AddressId")
            _Street = GartaNiaDB.SQLDataReader.GetOrdinal("Street")
            _ZipCode = GartaNiaDB.SQLDataReader.GetOrdinal("ZipCode")
            _City = GartaNiaDB.SQLDataReader.GetOrdinal("City")
            _Region = GartaNiaDB.SQLDataReader.GetOrdinal("Region")
            _Country = GartaNiaDB.SQLDataReader.GetOrdinal("Country")
            _EmailAddressId = GartaNiaDB.SQLDataReader.GetOrdinal("EmailAddressId")
            _Email = GartaNiaDB.SQLDataReader.GetOrdinal("Email")
            _PhoneId = GartaNiaDB.SQLDataReader.GetOrdinal("PhoneId")
            _PhoneNumber = GartaNiaDB.SQLDataReader.GetOrdinal("PhoneNumber")
            _IsDefinedBySetting = GartaNiaDB.SQLDataReader.GetOrdinal("IsDefinedBySetting")
        End Sub

        ''' <summary>
        ''' UserId is taken with GetInteger from whichever row the reader currently stands on.
        ''' </summary>
        Public ReadOnly Property UserId As Integer
            Get
                Return GartaNiaDB.GetInteger(_UserId)
            End Get
        End Property
        Public ReadOnly Property Account As String
            Get
                Return GartaNiaDB.GetString(_Account)
            End Get
        End Property
        Public ReadOnly Property Domain As String
            Get
                Return GartaNiaDB.GetString(_Domain)
            End Get
        End Property
        Public ReadOnly Property HomeDirectory As String
            Get
                Return GartaNiaDB.GetString(_HomeDirectory)
            End Get
        End Property
        Public ReadOnly Property FirstName As String
            Get
                Return GartaNiaDB.GetString(_FirstName)
            End Get
        End Property
        Public ReadOnly Property LastName As String
            Get
                Return GartaNiaDB.GetString(_LastName)
            End Get
        End Property
        Public ReadOnly Property UserName As String
            Get
                Return GartaNiaDB.GetString(_UserName)
            End Get
        End Property
        Public ReadOnly Property Initials As String
            Get
                Return GartaNiaDB.GetString(_Initials)
            End Get
        End Property
        Public ReadOnly Property Description As String
            Get
                Return GartaNiaDB.GetString(_Description)
            End Get
        End Property
        Public ReadOnly Property WebPage As String
            Get
                Return GartaNiaDB.GetString(_WebPage)
            End Get
        End Property
        Public ReadOnly Property Title As String
            Get
                Return GartaNiaDB.GetString(_Title)
            End Get
        End Property
        Public ReadOnly Property Department As String
            Get
                Return GartaNiaDB.GetString(_Department)
            End Get
        End Property
        Public ReadOnly Property Company As String
            Get
                Return GartaNiaDB.GetString(_Company)
            End Get
        End Property
        Public ReadOnly Property Manager As Integer
            Get
                Return GartaNiaDB.GetInteger(_Manager)
            End Get
        End Property
        ''' <summary>
        ''' Touched is read as a Date through GetDateTime, with no conversion in this class.
        ''' </summary>
        Public ReadOnly Property Touched As Date
            Get
                Return GartaNiaDB.GetDateTime(_Touched)
            End Get
        End Property
        Public ReadOnly Property Language As Integer
            Get
                Return GartaNiaDB.GetInteger(_Language)
            End Get
        End Property
        Public ReadOnly Property DefaultDocumentStoreId As Integer
            Get
                Return GartaNiaDB.GetInteger(_DefaultDocumentStoreId)
            End Get
        End Property
        Public ReadOnly Property SynchronizeSource As Integer
            Get
                Return GartaNiaDB.GetInteger(_SynchronizeSource)
            End Get
        End Property
        Public ReadOnly Property SynchronizeFlag As Integer
            Get
                Return GartaNiaDB.GetInteger(_SynchronizeFlag)
            End Get
        End Property
        Public ReadOnly Property Sid As String
            Get
                Return GartaNiaDB.GetString(_Sid)
            End Get
        End Property
        Public ReadOnly Property DistinguishedName As String
            Get
                Return GartaNiaDB.GetString(_DistinguishedName)
            End Get
        End Property
        Public ReadOnly Property Disabled As Boolean
            Get
                Return GartaNiaDB.GetBoolean(_Disabled)
            End Get
        End Property
        Public ReadOnly Property Office As String
            Get
                Return GartaNiaDB.GetString(_Office)
            End Get
        End Property
        Public ReadOnly Property CustomData As String
            Get
                Return GartaNiaDB.GetString(_CustomData)
            End Get
        End Property
        Public ReadOnly Property Hidden As Boolean
            Get
                Return GartaNiaDB.GetBoolean(_Hidden)
            End Get
        End Property
        Public ReadOnly Property HomeDirFixed As String
            Get
                Return GartaNiaDB.GetString(_HomeDirFixed)
            End Get
        End Property
        Public ReadOnly Property UserType As Integer
            Get
                Return GartaNiaDB.GetInteger(_UserType)
            End Get
        End Property
        Public ReadOnly Property HasPassword As Boolean
            Get
                Return GartaNiaDB.GetBoolean(_HasPassword)
            End Get
        End Property
        Public ReadOnly Property NemIdPid As String
            Get
                Return GartaNiaDB.GetString(_NemIdPid)
            End Get
        End Property
        Public ReadOnly Property DefaultPageId As Integer
            Get
                Return GartaNiaDB.GetInteger(_DefaultPageId)
            End Get
        End Property
        ''' <summary>
        ''' The row's AccessClient value is returned as stored. Whether only matching rows appear
        ''' depends on the stored procedure, not on this getter.
        ''' </summary>
        Public ReadOnly Property AccessClient As Boolean
            Get
                Return GartaNiaDB.GetBoolean(_AccessClient)
            End Get
        End Property
        Public ReadOnly Property AccessPortal As Boolean
            Get
                Return GartaNiaDB.GetBoolean(_AccessPortal)
            End Get
        End Property
        Public ReadOnly Property AccessMobile As Boolean
            Get
                Return GartaNiaDB.GetBoolean(_AccessMobile)
            End Get
        End Property
        Public ReadOnly Property AccessRelation As Integer
            Get
                Return GartaNiaDB.GetInteger(_AccessRelation)
            End Get
        End Property
        Public ReadOnly Property PrimaryDepartment As Integer
            Get
                Return GartaNiaDB.GetInteger(_PrimaryDepartment)
            End Get
        End Property
        ''' <summary>
        ''' Blocked is read from its own column and is not merged with Disabled.
        ''' </summary>
        Public ReadOnly Property Blocked As Boolean
            Get
                Return GartaNiaDB.GetBoolean(_Blocked)
            End Get
        End Property
        ''' <summary>
        ''' The TimeLimitedLogin flag is returned alone. LoginFromDate and LoginToDate are returned
        ''' whatever its value.
        ''' </summary>
        Public ReadOnly Property TimeLimitedLogin As Boolean
            Get
                Return GartaNiaDB.GetBoolean(_TimeLimitedLogin)
            End Get
        End Property
        Public ReadOnly Property LoginFromDate As Date
            Get
                Return GartaNiaDB.GetDateTime(_LoginFromDate)
            End Get
        End Property
        Public ReadOnly Property LoginToDate As Date
            Get
                Return GartaNiaDB.GetDateTime(_LoginToDate)
            End Get
        End Property
        Public ReadOnly Property AddressId As Integer
            Get
                Return GartaNiaDB.GetInteger(_AddressId)
            End Get
        End Property
        Public ReadOnly Property Street As String
            Get
                Return GartaNiaDB.GetString(_Street)
            End Get
        End Property
        Public ReadOnly Property ZipCode As String
            Get
                Return GartaNiaDB.GetString(_ZipCode)
            End Get
        End Property
        Public ReadOnly Property City As String
            Get
                Return GartaNiaDB.GetString(_City)
            End Get
        End Property
        Public ReadOnly Property Region As String
            Get
                Return GartaNiaDB.GetString(_Region)
            End Get
        End Property
        Public ReadOnly Property Country As String
            Get
                Return GartaNiaDB.GetString(_Country)
            End Get
        End Property
        ''' <summary>
        ''' The e-mail identifier and the address text come from the same row, so they always belong
        ''' to one user position.
        ''' </summary>
        Public ReadOnly Property EmailAddressId As Integer
            Get
                Return GartaNiaDB.GetInteger(_EmailAddressId)
            End Get
        End Property
        Public ReadOnly Property Email As String
            Get
                Return GartaNiaDB.GetString(_Email)
            End Get
        End Property
        Public ReadOnly Property PhoneId As Integer
            Get
                Return GartaNiaDB.GetInteger(_PhoneId)
            End Get
        End Property
        Public ReadOnly Property PhoneNumber As String
            Get
                Return GartaNiaDB.GetString(_PhoneNumber)
            End Get
        End Property
        ''' <summary>
        ''' The last property of this wrapper. It reads the same way as in the other full-row
        ''' wrapper.
        ''' </summary>
        Public ReadOnly Property IsDefinedBySetting As Boolean
            Get
                Return GartaNiaDB.GetBoolean(_IsDefinedBySetting)
            End Get
        End Property

    End Class

    Partial Private Class UserLoadWithAccessPortal
        Inherits Provider.StoredProcedureWrapperBase

        ''' <summary>
        ''' The same 50 column-position fields as the two wrappers above. Each is 0 until something
        ''' assigns it, so properties built on them depend on the positions being resolved first.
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
        Private _AccessClient As Integer
        Private _AccessPortal As Integer
        Private _AccessMobile As Integer
        Private _AccessRelation As Integer
        Private _PrimaryDepartment As Integer
        Private _Blocked As Integer
        Private _TimeLimitedLogin As Integer
        Private _LoginFromDate As Integer
        Private _LoginToDate As Integer
        Private _AddressId As Integer
        Private _Street As Integer
        Private _ZipCode As Integer
        Private _City As Integer
        Private _Region As Integer
        Private _Country As Integer
        Private _EmailAddressId As Integer
        Private _Email As Integer
        Private _PhoneId As Integer
        Private _PhoneNumber As Integer
        Private _IsDefinedBySetting As Integer

        ''' <summary>
        ''' Passes the reader to StoredProcedureWrapperBase. No column positions are assigned in
        ''' this constructor.
        ''' </summary>
        Public Sub New(ByVal dataReader As SqlDataReader)
            MyBase.New(dataReader)
        End Sub

    End Class

#End Region
#End Region

#Region "Properties"


#End Region

End Class
End Namespace

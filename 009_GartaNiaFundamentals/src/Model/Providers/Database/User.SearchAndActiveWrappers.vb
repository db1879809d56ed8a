' Turns the rows of several user-related stored procedure result sets into typed, read-only
' values, with one nested wrapper class for each result shape. Each wrapper hands its
' SqlDataReader to StoredProcedureWrapperBase. Its GetOrdinal override stores the zero-based
' position of every column it needs in a private Integer field, looked up by column name. Its
' properties then pass those positions to GartaNiaDB's GetInteger, GetString, GetBoolean,
' GetDateTime or GetLong. The positions are fixed for a result set, but the values follow the
' reader from row to row, so a property gives data only while the reader is on a row. Nothing is
' cached between reads.
Imports GartaNia.Fundamentals.Model.Providers.Database.Common
Imports GartaNia.Fundamentals.Model.Providers.Indexing
Imports GartaNia.Fundamentals.Model.Providers.Logging
Imports GartaNia.Fundamentals.Model.Providers.Registrations
Imports GartaNia.Fundamentals.Model.Providers.Templates

Namespace Model.Providers.Database
  Partial Public Class User
    Inherits GartaNia.Fundamentals.Model.Providers.Users.User

#Region " Support internal classes "

    Partial Private Class SelectUsersByGroupId
      Inherits GartaNia.Fundamentals.Model.Providers.Database.Provider.StoredProcedureWrapperBase

#Region " Database access functions "

      ''' <summary>
      ''' Each property reads the column at the stored position from the row GartaNiaDB's reader is
      ''' on now. The value changes each time the reader moves to another row.
      ''' </summary>
      Public ReadOnly Property AccessPortal() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_AccessPortal)
        End Get
      End Property

      Public ReadOnly Property AccessMobile() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_AccessMobile)
        End Get
      End Property

      ''' <summary>
      ''' AccessRelation is read as an Integer through GetInteger, unlike the Boolean access flags
      ''' around it, so it can carry more than two values.
      ''' </summary>
      Public ReadOnly Property AccessRelation() As Integer
        Get
          Return GartaNiaDB.GetInteger(_AccessRelation)
        End Get
      End Property

      Public ReadOnly Property PrimaryDepartment() As Integer
        Get
          Return GartaNiaDB.GetInteger(_PrimaryDepartment)
        End Get
      End Property

      Public ReadOnly Property IsDefinedBySetting() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_IsDefinedBySetting)
        End Get
      End Property

      Public ReadOnly Property Blocked() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_Blocked)
        End Get
      End Property

      Public ReadOnly Property TimeLimitedLogin() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_TimeLimitedLogin)
        End Get
      End Property

      ''' <summary>
      ''' LoginFromDate and LoginToDate are read as DateTime values through GetDateTime. The shown
      ''' code does not tie them to TimeLimitedLogin, so a caller that needs that link must check
      ''' the flag itself.
      ''' </summary>
      Public ReadOnly Property LoginFromDate() As DateTime
        Get
          Return GartaNiaDB.GetDateTime(_LoginFromDate)
        End Get
      End Property

      Public ReadOnly Property LoginToDate() As DateTime
        Get
          Return GartaNiaDB.GetDateTime(_LoginToDate)
        End Get
      End Property

      ''' <summary>
      ''' Each contact part comes with its own id in the same row: AddressId with Street, ZipCode,
      ''' City, Region and Country, EmailAddressId with Email, and PhoneId with PhoneNumber.
      ''' </summary>
      Public ReadOnly Property AddressId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_AddressId)
        End Get
      End Property

      Public ReadOnly Property Street() As String
        Get
          Return GartaNiaDB.GetString(_Street)
        End Get
      End Property

      Public ReadOnly Property ZipCode() As String
        Get
          Return GartaNiaDB.GetString(_ZipCode)
        End Get
      End Property

      Public ReadOnly Property City() As String
        Get
          Return GartaNiaDB.GetString(_City)
        End Get
      End Property

      Public ReadOnly Property Region() As String
        Get
          Return GartaNiaDB.GetString(_Region)
        End Get
      End Property

      Public ReadOnly Property Country() As String
        Get
          Return GartaNiaDB.GetString(_Country)
        End Get
      End Property

      ''' <summary>
      ''' This wrapper reads the column as Email, while UserSearchLike reads a column named
      ''' EmailAddress, so the two procedures cannot share one reader wrapper.
      ''' </summary>
      Public ReadOnly Property EmailAddressId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_EmailAddressId)
        End Get
      End Property

      Public ReadOnly Property Email() As String
        Get
          Return GartaNiaDB.GetString(_Email)
        End Get
      End Property

      ''' <summary>
      ''' PhoneNumber is read as a String, so any formatting stored in the column, such as spaces or
      ''' a leading plus sign, reaches the caller unchanged.
      ''' </summary>
      Public ReadOnly Property PhoneId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_PhoneId)
        End Get
      End Property

      Public ReadOnly Property PhoneNumber() As String
        Get
          Return GartaNiaDB.GetString(_PhoneNumber)
        End Get
      End Property

#End Region

    End Class

    ''' <summary>
    ''' Wraps the search result set. Every row carries the full user record plus access flags,
    ''' validation types, a national id column and time-limited login dates.
    ''' </summary>
    Private Class UserSearchLike
      Inherits GartaNia.Fundamentals.Model.Providers.Database.Provider.StoredProcedureWrapperBase

      ''' <summary>
      ''' Each field holds a column position, not a value. Until GetOrdinal assigns it, a field
      ''' keeps the Integer default of 0, and a property read at that point would read the first
      ''' column of the row.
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
      Private _Hidden As Integer
      Private _HomeDirFixed As Integer
      Private _UserType As Integer
      Private _CustomData As Integer
      Private _HasPassword As Integer
      Private _NemIdPid As Integer
      Private _DefaultPageId As Integer
      Private _AccessClient As Integer
      Private _AccessPortal As Integer
      Private _AccessMobile As Integer
      Private _AccessRelation As Integer
      Private _PrimaryDepartment As Integer
      Private _ValidationType As Integer
      Private _DigitalValidationType As Integer
      Private _Cpr As Integer
      Private _IsDefinedBySetting As Integer
      Private _Blocked As Integer
      Private _EmailAddress As Integer
      Private _TimeLimitedLogin As Integer
      ''' <summary>
      ''' _LoginFrom and _LoginTo are shorter than the column names they hold. GetOrdinal maps them
      ''' to LoginFromDate and LoginToDate.
      ''' </summary>
      Private _LoginFrom As Integer
      Private _LoginTo As Integer

      ''' <summary>
      ''' The reader is handed to the base class, and column positions are taken from
      ''' GartaNiaDB.SQLDataReader in GetOrdinal.
      ''' </summary>
      Public Sub New(ByVal dataReader As Microsoft.Data.SqlClient.SqlDataReader)
        ' All reader handling beyond this point belongs to the base class. This constructor adds
        ' no checks of its own on the reader.
        MyBase.New(dataReader)
      End Sub

      ''' <summary>
      ''' Looks up every position once by name, so the property reads that follow index by number
      ''' for each row. If the result set lacks any one of these column names,
      ''' SqlDataReader.GetOrdinal throws IndexOutOfRangeException, and none of the positions after
      ''' it are assigned.
      ''' </summary>
      Protected Overrides Sub GetOrdinal()
        ' Example: if the procedure returns UserId as its first column and Account as its second,
        ' _UserId becomes 0 and _Account becomes 1. Reordering the procedure's SELECT list changes
        ' these numbers but needs no change here, because the lookup goes by name.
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
        _Hidden = GartaNiaDB.SQLDataReader.GetOrdinal("Hidden")
        _HomeDirFixed = GartaNiaDB.SQLDataReader.GetOrdinal("HomeDirFixed")
        _UserType = GartaNiaDB.SQLDataReader.GetOrdinal("UserType")
        _CustomData = GartaNiaDB.SQLDataReader.GetOrdinal("CustomData")
        _HasPassword = GartaNiaDB.SQLDataReader.GetOrdinal("HasPassword")
        _NemIdPid = GartaNiaDB.SQLDataReader.GetOrdinal("NemIdPid")
        _DefaultPageId = GartaNiaDB.SQLDataReader.GetOrdinal("DefaultPageId")
        _AccessClient = GartaNiaDB.SQLDataReader.GetOrdinal("AccessClient")
        _AccessPortal = GartaNiaDB.SQLDataReader.GetOrdinal("AccessPortal")
        _AccessMobile = GartaNiaDB.SQLDataReader.GetOrdinal("AccessMobile")
        _AccessRelation = GartaNiaDB.SQLDataReader.GetOrdinal("AccessRelation")
        _PrimaryDepartment = GartaNiaDB.SQLDataReader.GetOrdinal("PrimaryDepartment")
        ' DigitalValidationType is looked up before ValidationType, against the order in which the
        ' fields are declared. Because each lookup goes by name, the order of these lines has no
        ' effect on the result.
        _DigitalValidationType = GartaNiaDB.SQLDataReader.GetOrdinal("DigitalValidationType")
        _ValidationType = GartaNiaDB.SQLDataReader.GetOrdinal("ValidationType")
        _Cpr = GartaNiaDB.SQLDataReader.GetOrdinal("Cpr")
        _IsDefinedBySetting = GartaNiaDB.SQLDataReader.GetOrdinal("IsDefinedBySetting")
        _Blocked = GartaNiaDB.SQLDataReader.GetOrdinal("Blocked")
        _EmailAddress = GartaNiaDB.SQLDataReader.GetOrdinal("EmailAddress")
        _TimeLimitedLogin = GartaNiaDB.SQLDataReader.GetOrdinal("TimeLimitedLogin")
        ' The column names here are LoginFromDate and LoginToDate, so renaming the fields never
        ' requires a change to the procedure.
        _LoginFrom = GartaNiaDB.SQLDataReader.GetOrdinal("LoginFromDate")
        _LoginTo = GartaNiaDB.SQLDataReader.GetOrdinal("LoginToDate")
      End Sub

#Region " Database access functions "

      ''' <summary>
      ''' Every property below reads its column again on each access, so reading the same property
      ''' twice on one row costs two reader calls.
      ''' </summary>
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

      ''' <summary>
      ''' Manager is read as an Integer, while Department, Company and Office are read as Strings.
      ''' </summary>
      Public ReadOnly Property Manager() As Integer
        Get
          Return GartaNiaDB.GetInteger(_Manager)
        End Get
      End Property

      ''' <summary>
      ''' Touched is read as a DateTime through GetDateTime.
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

      Public ReadOnly Property Hidden() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_Hidden)
        End Get
      End Property

      ''' <summary>
      ''' HomeDirFixed is read as a String through GetString, not as a flag, despite the
      ''' Boolean-like columns near it.
      ''' </summary>
      Public ReadOnly Property HomeDirFixed() As String
        Get
          Return GartaNiaDB.GetString(_HomeDirFixed)
        End Get
      End Property

      Public ReadOnly Property UserType() As Integer
        Get
          Return GartaNiaDB.GetInteger(_UserType)
        End Get
      End Property

      Public ReadOnly Property CustomData() As String
        Get
          Return GartaNiaDB.GetString(_CustomData)
        End Get
      End Property

      ''' <summary>
      ''' In this wrapper HasPassword is read as an Integer through GetInteger. UserLoadNeedIndexing
      ''' and UserLoadActive read a column of the same name through GetBoolean, so a change to the
      ''' column's SQL type affects the wrappers differently.
      ''' </summary>
      Public ReadOnly Property HasPassword() As Integer
        Get
          Return GartaNiaDB.GetInteger(_HasPassword)
        End Get
      End Property

      Public ReadOnly Property NemIdPid() As String
        Get
          Return GartaNiaDB.GetString(_NemIdPid)
        End Get
      End Property

      Public ReadOnly Property DefaultPageId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_DefaultPageId)
        End Get
      End Property

      Public ReadOnly Property AccessClient() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_AccessClient)
        End Get
      End Property

      Public ReadOnly Property AccessPortal() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_AccessPortal)
        End Get
      End Property

      Public ReadOnly Property AccessMobile() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_AccessMobile)
        End Get
      End Property

      Public ReadOnly Property AccessRelation() As Integer
        Get
          Return GartaNiaDB.GetInteger(_AccessRelation)
        End Get
      End Property

      Public ReadOnly Property PrimaryDepartment() As Integer
        Get
          Return GartaNiaDB.GetInteger(_PrimaryDepartment)
        End Get
      End Property

      Public ReadOnly Property ValidationType() As Integer
        Get
          Return GartaNiaDB.GetInteger(_ValidationType)
        End Get
      End Property

      Public ReadOnly Property DigitalValidationType() As Integer
        Get
          Return GartaNiaDB.GetInteger(_DigitalValidationType)
        End Get
      End Property

      ''' <summary>
      ''' Cpr is read as a String, so any leading zeros or separators in the stored value are kept
      ''' as stored.
      ''' </summary>
      Public ReadOnly Property Cpr() As String
        Get
          Return GartaNiaDB.GetString(_Cpr)
        End Get
      End Property

      Public ReadOnly Property IsDefinedBySetting() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_IsDefinedBySetting)
        End Get
      End Property

      Public ReadOnly Property Blocked() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_Blocked)
        End Get
      End Property

      ''' <summary>
      ''' The column here is EmailAddress, a single String on the user row. SelectUsersByGroupId
      ''' instead reads Email together with its own EmailAddressId.
      ''' </summary>
      Public ReadOnly Property EmailAddress() As String
        Get
          Return GartaNiaDB.GetString(_EmailAddress)
        End Get
      End Property

      Public ReadOnly Property TimeLimitedLogin() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_TimeLimitedLogin)
        End Get
      End Property

      ''' <summary>
      ''' LoginFromDate and LoginToDate read through _LoginFrom and _LoginTo, the shortened field
      ''' names that GetOrdinal filled from the full column names.
      ''' </summary>
      Public ReadOnly Property LoginFromDate() As DateTime
        Get
          Return GartaNiaDB.GetDateTime(_LoginFrom)
        End Get
      End Property

      Public ReadOnly Property LoginToDate() As DateTime
        Get
          Return GartaNiaDB.GetDateTime(_LoginTo)
        End Get
      End Property

#End Region

    End Class

    ''' <summary>
    ''' Wraps a result set keyed by RecordId with a Deleted flag. A caller can tell removed users
    ''' from changed ones row by row, and each row carries the descriptive user columns but no
    ''' access flags or ping data.
    ''' </summary>
    Private Class UserLoadNeedIndexing
      Inherits GartaNia.Fundamentals.Model.Providers.Database.Provider.StoredProcedureWrapperBase

      ''' <summary>
      ''' These fields are zero-based column positions, filled by GetOrdinal from the reader's
      ''' column names.
      ''' </summary>
      Private _RecordId As Integer
      ''' <summary>
      ''' _Deleted sits next to _RecordId so that each row can report a user's removal as well as
      ''' its field values.
      ''' </summary>
      Private _Deleted As Integer
      Private _UserName As Integer
      Private _Account As Integer
      Private _Domain As Integer
      Private _HomeDirectory As Integer
      Private _Language As Integer
      Private _DefaultDocumentStoreId As Integer
      Private _Initials As Integer
      Private _FirstName As Integer
      Private _LastName As Integer
      Private _Description As Integer
      Private _Title As Integer
      Private _Department As Integer
      Private _Company As Integer
      Private _Manager As Integer
      Private _Office As Integer
      Private _WebPage As Integer
      Private _Hidden As Integer
      Private _HomeDirFixed As Integer
      Private _UserType As Integer
      Private _HasPassword As Integer
      Private _NemIdPid As Integer
      Private _DefaultPageId As Integer
      Private _IsDefinedBySetting As Integer

      ''' <summary>
      ''' Hands the reader to StoredProcedureWrapperBase, which keeps it for the GartaNiaDB reads
      ''' that the properties below make.
      ''' </summary>
      Public Sub New(ByVal dataReader As Microsoft.Data.SqlClient.SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      ''' <summary>
      ''' Resolves all 25 column positions by name. If any of these columns is missing from the
      ''' result set, SqlDataReader.GetOrdinal throws IndexOutOfRangeException, and the fields after
      ''' it keep their default of 0.
      ''' </summary>
      Protected Overrides Sub GetOrdinal()
        ' The key column is RecordId, not UserId as in the other user wrappers, so this class
        ' cannot be read against their result sets.
        _RecordId = GartaNiaDB.SQLDataReader.GetOrdinal("RecordId")
        _Deleted = GartaNiaDB.SQLDataReader.GetOrdinal("Deleted")
        _UserName = GartaNiaDB.SQLDataReader.GetOrdinal("UserName")
        _Account = GartaNiaDB.SQLDataReader.GetOrdinal("Account")
        _Domain = GartaNiaDB.SQLDataReader.GetOrdinal("Domain")
        _HomeDirectory = GartaNiaDB.SQLDataReader.GetOrdinal("HomeDirectory")
        _Language = GartaNiaDB.SQLDataReader.GetOrdinal("Language")
        _DefaultDocumentStoreId = GartaNiaDB.SQLDataReader.GetOrdinal("DefaultDocumentStoreId")
        _Initials = GartaNiaDB.SQLDataReader.GetOrdinal("Initials")
        _FirstName = GartaNiaDB.SQLDataReader.GetOrdinal("FirstName")
        _LastName = GartaNiaDB.SQLDataReader.GetOrdinal("LastName")
        _Description = GartaNiaDB.SQLDataReader.GetOrdinal("Description")
        _Title = GartaNiaDB.SQLDataReader.GetOrdinal("Title")
        _Department = GartaNiaDB.SQLDataReader.GetOrdinal("Department")
        _Company = GartaNiaDB.SQLDataReader.GetOrdinal("Company")
        _Manager = GartaNiaDB.SQLDataReader.GetOrdinal("Manager")
        _Office = GartaNiaDB.SQLDataReader.GetOrdinal("Office")
        _WebPage = GartaNiaDB.SQLDataReader.GetOrdinal("WebPage")
        _Hidden = GartaNiaDB.SQLDataReader.GetOrdinal("Hidden")
        _HomeDirFixed = GartaNiaDB.SQLDataReader.GetOrdinal("HomeDirFixed")
        _UserType = GartaNiaDB.SQLDataReader.GetOrdinal("UserType")
        _HasPassword = GartaNiaDB.SQLDataReader.GetOrdinal("HasPassword")
        _NemIdPid = GartaNiaDB.SQLDataReader.GetOrdinal("NemIdPid")
        _DefaultPageId = GartaNiaDB.SQLDataReader.GetOrdinal("DefaultPageId")
        _IsDefinedBySetting = GartaNiaDB.SQLDataReader.GetOrdinal("IsDefinedBySetting")
      End Sub

#Region " Database access functions "

      ''' <summary>
      ''' RecordId is read as an Integer, the identifier this result set gives for each row.
      ''' </summary>
      Public ReadOnly Property RecordId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_RecordId)
        End Get
      End Property

      ''' <summary>
      ''' Deleted is read as a Boolean through GetBoolean. A true value marks a row whose other
      ''' columns describe a record flagged as deleted, not a live one.
      ''' </summary>
      Public ReadOnly Property Deleted() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_Deleted)
        End Get
      End Property

      Public ReadOnly Property UserName() As String
        Get
          Return GartaNiaDB.GetString(_UserName)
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

      Public ReadOnly Property Initials() As String
        Get
          Return GartaNiaDB.GetString(_Initials)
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

      Public ReadOnly Property Description() As String
        Get
          Return GartaNiaDB.GetString(_Description)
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

      Public ReadOnly Property Office() As String
        Get
          Return GartaNiaDB.GetString(_Office)
        End Get
      End Property

      Public ReadOnly Property WebPage() As String
        Get
          Return GartaNiaDB.GetString(_WebPage)
        End Get
      End Property

      Public ReadOnly Property Hidden() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_Hidden)
        End Get
      End Property

      Public ReadOnly Property HomeDirFixed() As String
        Get
          Return GartaNiaDB.GetString(_HomeDirFixed)
        End Get
      End Property

      Public ReadOnly Property UserType() As Integer
        Get
          Return GartaNiaDB.GetInteger(_UserType)
        End Get
      End Property

      ''' <summary>
      ''' HasPassword is read here as a Boolean, while UserSearchLike reads the same column name as
      ''' an Integer.
      ''' </summary>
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

      Public ReadOnly Property DefaultPageId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_DefaultPageId)
        End Get
      End Property

      ''' <summary>
      ''' IsDefinedBySetting is the last position resolved in GetOrdinal and the last column this
      ''' wrapper exposes.
      ''' </summary>
      Public ReadOnly Property IsDefinedBySetting() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_IsDefinedBySetting)
        End Get
      End Property

#End Region

    End Class

    ''' <summary>
    ''' Wraps the result set of users with activity data. Beside the user record and access flags,
    ''' each row gives FirstPing, LastPing and IP values. There is no time-limited login, validation
    ''' or national id column.
    ''' </summary>
    Private Class UserLoadActive
      Inherits GartaNia.Fundamentals.Model.Providers.Database.Provider.StoredProcedureWrapperBase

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
      Private _Hidden As Integer
      ''' <summary>
      ''' _FirstPing, _LastPing and _IP are the positions that set this wrapper apart from
      ''' UserSearchLike. GetOrdinal fills them like every other field.
      ''' </summary>
      Private _FirstPing As Integer
      Private _LastPing As Integer
      Private _IP As Integer
      Private _UserType As Integer
      Private _HasPassword As Integer
      Private _NemIdPid As Integer
      Private _DefaultPageId As Integer
      Private _AccessClient As Integer
      Private _AccessPortal As Integer
      Private _AccessMobile As Integer
      Private _AccessRelation As Integer
      Private _PrimaryDepartment As Integer
      Private _IsDefinedBySetting As Integer

      ''' <summary>
      ''' Hands the reader to the base class. The column positions come only from the GetOrdinal
      ''' override below.
      ''' </summary>
      Public Sub New(ByVal dataReader As Microsoft.Data.SqlClient.SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      ''' <summary>
      ''' Resolves 37 column positions by name, once for the result set. A missing column name makes
      ''' SqlDataReader.GetOrdinal throw IndexOutOfRangeException, which stops the remaining
      ''' assignments.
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
        _Hidden = GartaNiaDB.SQLDataReader.GetOrdinal("Hidden")
        ' FirstPing and LastPing are looked up as two separate columns. The procedure must return
        ' both under exactly these names.
        _FirstPing = GartaNiaDB.SQLDataReader.GetOrdinal("FirstPing")
        _LastPing = GartaNiaDB.SQLDataReader.GetOrdinal("LastPing")
        ' IP is resolved like any other column. Its value is read later through GetLong, not as a
        ' String.
        _IP = GartaNiaDB.SQLDataReader.GetOrdinal("IP")
        _UserType = GartaNiaDB.SQLDataReader.GetOrdinal("UserType")
        _HasPassword = GartaNiaDB.SQLDataReader.GetOrdinal("HasPassword")
        _NemIdPid = GartaNiaDB.SQLDataReader.GetOrdinal("NemIdPid")
        _DefaultPageId = GartaNiaDB.SQLDataReader.GetOrdinal("DefaultPageId")
        _AccessClient = GartaNiaDB.SQLDataReader.GetOrdinal("AccessClient")
        _AccessPortal = GartaNiaDB.SQLDataReader.GetOrdinal("AccessPortal")
        _AccessMobile = GartaNiaDB.SQLDataReader.GetOrdinal("AccessMobile")
        _AccessRelation = GartaNiaDB.SQLDataReader.GetOrdinal("AccessRelation")
        _PrimaryDepartment = GartaNiaDB.SQLDataReader.GetOrdinal("PrimaryDepartment")
        _IsDefinedBySetting = GartaNiaDB.SQLDataReader.GetOrdinal("IsDefinedBySetting")
      End Sub

#Region " Database access functions "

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

      Public ReadOnly Property Hidden() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_Hidden)
        End Get
      End Property

      ''' <summary>
      ''' FirstPing and LastPing are each read as a DateTime through GetDateTime, straight from the
      ''' current row, with no comparison between them.
      ''' </summary>
      Public ReadOnly Property FirstPing() As DateTime
        Get
          Return GartaNiaDB.GetDateTime(_FirstPing)
        End Get
      End Property

      Public ReadOnly Property LastPing() As DateTime
        Get
          Return GartaNiaDB.GetDateTime(_LastPing)
        End Get
      End Property

      ''' <summary>
      ''' IP is read as a 64-bit Long through GetLong. It is the only Long read in this file, so the
      ''' column must hold a value that GetLong accepts.
      ''' </summary>
      Public ReadOnly Property IP() As Long
        Get
          Return GartaNiaDB.GetLong(_IP)
        End Get
      End Property

      Public ReadOnly Property UserType() As Integer
        Get
          Return GartaNiaDB.GetInteger(_UserType)
        End Get
      End Property

      ''' <summary>
      ''' HasPassword is read as a Boolean here, as in UserLoadNeedIndexing and unlike
      ''' UserSearchLike.
      ''' </summary>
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

      Public ReadOnly Property DefaultPageId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_DefaultPageId)
        End Get
      End Property

      Public ReadOnly Property AccessClient() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_AccessClient)
        End Get
      End Property

      Public ReadOnly Property AccessPortal() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_AccessPortal)
        End Get
      End Property

      Public ReadOnly Property AccessMobile() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_AccessMobile)
        End Get
      End Property

      Public ReadOnly Property AccessRelation() As Integer
        Get
          Return GartaNiaDB.GetInteger(_AccessRelation)
        End Get
      End Property

      Public ReadOnly Property PrimaryDepartment() As Integer
        Get
          Return GartaNiaDB.GetInteger(_PrimaryDepartment)
        End Get
      End Property

      ''' <summary>
      ''' IsDefinedBySetting closes this wrapper's columns. It is read as a Boolean, as in the other
      ''' wrappers that expose it.
      ''' </summary>
      Public ReadOnly Property IsDefinedBySetting() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_IsDefinedBySetting)
        End Get
      End Property

#End Region

    End Class

    ''' <summary>
    ''' Wraps a one-column result set in which each row gives one group id. A caller collects the
    ''' ids by moving the reader row by row and reading GroupId each time.
    ''' </summary>
    Private Class GetUserSubGroupsDR
      Inherits GartaNia.Fundamentals.Model.Providers.Database.Provider.StoredProcedureWrapperBase
      ''' <summary>
      ''' _GroupId holds the position of the single column. With only one column in the result set,
      ''' that position would be 0, but it is still looked up by name.
      ''' </summary>
      Private _GroupId As Integer

      ''' <summary>
      ''' Hands the reader to StoredProcedureWrapperBase. This wrapper adds no state beyond the
      ''' single column position.
      ''' </summary>
      Public Sub New(ByVal dataReader As Microsoft.Data.SqlClient.SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      ''' <summary>
      ''' If the result set has no column named GroupId, SqlDataReader.GetOrdinal throws
      ''' IndexOutOfRangeException here.
      ''' </summary>
      Protected Overrides Sub GetOrdinal()
        _GroupId = GartaNiaDB.SQLDataReader.GetOrdinal("GroupId")
      End Sub

      ''' <summary>
      ''' Returns the current row's GroupId as an Integer. The value changes each time the reader
      ''' advances.
      ''' </summary>
      Public ReadOnly Property GroupId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_GroupId)
        End Get
      End Property
    End Class

    Partial Private Class LoadUserByAccount
      Inherits GartaNia.Fundamentals.Model.Providers.Database.Provider.StoredProcedureWrapperBase

      ''' <summary>
      ''' Each field is meant to hold a zero-based column position. Until one is assigned, it keeps
      ''' the Integer default of 0, which points at the first column of the row.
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
      ''' <summary>
      ''' _CustomData comes before _Hidden here, while UserSearchLike declares it after _UserType.
      ''' The order of declaration does not matter, because positions are looked up by column name.
      ''' </summary>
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
      ''' _TimeLimitedLogin, _LoginFromDate and _LoginToDate use the full column names, unlike the
      ''' shortened _LoginFrom and _LoginTo in UserSearchLike.
      ''' </summary>
      Private _TimeLimitedLogin As Integer
      Private _LoginFromDate As Integer
      Private _LoginToDate As Integer
      Private _IsDefinedBySetting As Integer

      ''' <summary>
      ''' Hands the reader to StoredProcedureWrapperBase, which keeps it for later reads through
      ''' GartaNiaDB.
      ''' </summary>
      Public Sub New(ByVal dataReader As Microsoft.Data.SqlClient.SqlDataReader)
        MyBase.New(dataReader)
      End Sub

    End Class

#End Region

  End Class

End Namespace

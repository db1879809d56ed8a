' Wraps the result sets of user-loading stored procedures as typed, read-only views over a
' SqlDataReader, nested inside the database User class. Each wrapper inherits
' StoredProcedureWrapperBase and resolves column names to ordinals once in its GetOrdinal
' override. It then exposes one property per column that reads the reader's current row through
' GartaNiaDB's typed getters. The wrappers differ in which columns they expect: LoadUserByPassword
' adds password-age columns to the common user set, and LoadUserPassword further adds the stored
' password and salt. Ordinals must be resolved before any property is read, and every named column
' must exist in the result set, or the lookup fails.
Imports GartaNia.Fundamentals.Model.Providers.Database.Provider
Imports GartaNia.Fundamentals.Model.Providers.Users
Imports GartaNia.Fundamentals.Model.Providers.Settings
Imports GartaNia.Fundamentals.Model.Providers.CustomDatas
Imports GartaNia.Fundamentals.Model.Providers.AuthenticationProviders

Imports GartaNia.Fundamentals.StringFunctions
Imports GartaNia.Fundamentals.DataClasses
Imports GartaNia.Fundamentals.Enum

Imports Microsoft.Data.SqlClient

Namespace Model.Providers.Database

#Region "Codehint"
#End Region

	Partial Public Class User
		Inherits Providers.Users.User

    Partial Private Class LoadUserByCpr
        Inherits Provider.StoredProcedureWrapperBase


      ''' <summary>
      ''' Resolves each column name once, so that the getters below can index the reader by position
      ''' instead of repeating a name lookup for every value. SqlDataReader.GetOrdinal throws
      ''' IndexOutOfRangeException when a name is absent. A stored procedure that drops or renames
      ''' any of these 40 columns therefore makes this wrapper fail before a single value is read.
      ''' This set has no PasswordIsTemporary or PasswordLastChanged column, unlike
      ''' LoadUserByPassword.
      ''' </summary>
      Protected Overrides Sub GetOrdinal()
        ' SqlDataReader ordinal lookup tries an exact, case-sensitive match first and then falls
        ' back to a case-insensitive one. These names therefore still resolve if the procedure's
        ' column aliases differ only in casing.
        _UserId                 = GartaNiaDB.SQLDataReader.GetOrdinal("UserId")
        _Account                = GartaNiaDB.SQLDataReader.GetOrdinal("Account")
        _Domain                 = GartaNiaDB.SQLDataReader.GetOrdinal("Domain")
        _HomeDirectory          = GartaNiaDB.SQLDataReader.GetOrdinal("HomeDirectory")
        _FirstName              = GartaNiaDB.SQLDataReader.GetOrdinal("FirstName")
        _LastName               = GartaNiaDB.SQLDataReader.GetOrdinal("LastName")
        _UserName               = GartaNiaDB.SQLDataReader.GetOrdinal("UserName")
        _Initials               = GartaNiaDB.SQLDataReader.GetOrdinal("Initials")
        _Description            = GartaNiaDB.SQLDataReader.GetOrdinal("Description")
        _WebPage                = GartaNiaDB.SQLDataReader.GetOrdinal("WebPage")
        _Title                  = GartaNiaDB.SQLDataReader.GetOrdinal("Title")
        _Department             = GartaNiaDB.SQLDataReader.GetOrdinal("Department")
        _Company                = GartaNiaDB.SQLDataReader.GetOrdinal("Company")
        _Manager                = GartaNiaDB.SQLDataReader.GetOrdinal("Manager")
        _Touched                = GartaNiaDB.SQLDataReader.GetOrdinal("Touched")
        _Language               = GartaNiaDB.SQLDataReader.GetOrdinal("Language")
        _DefaultDocumentStoreId = GartaNiaDB.SQLDataReader.GetOrdinal("DefaultDocumentStoreId")
        _SynchronizeSource      = GartaNiaDB.SQLDataReader.GetOrdinal("SynchronizeSource")
        _SynchronizeFlag        = GartaNiaDB.SQLDataReader.GetOrdinal("SynchronizeFlag")
        _Sid                    = GartaNiaDB.SQLDataReader.GetOrdinal("Sid")
        _DistinguishedName      = GartaNiaDB.SQLDataReader.GetOrdinal("DistinguishedName")
        _Disabled               = GartaNiaDB.SQLDataReader.GetOrdinal("Disabled")
        _Office                 = GartaNiaDB.SQLDataReader.GetOrdinal("Office")
        _CustomData             = GartaNiaDB.SQLDataReader.GetOrdinal("CustomData")
        ' The assignments are not kept in step with their result-set order, and the order of the
        ' calls in this method does not matter. Each ordinal depends only on where the named
        ' column sits in the result set.
        _Hidden = GartaNiaDB.SQLDataReader.GetOrdinal("Hidden")
        _HomeDirFixed = GartaNiaDB.SQLDataReader.GetOrdinal("HomeDirFixed")
        _UserType               = GartaNiaDB.SQLDataReader.GetOrdinal("UserType")
        _HasPassword            = GartaNiaDB.SQLDataReader.GetOrdinal("HasPassword")
        _NemIdPid               = GartaNiaDB.SQLDataReader.GetOrdinal("NemIdPid")
        _DefaultPageId          = GartaNiaDB.SQLDataReader.GetOrdinal("DefaultPageId")
        _AccessClient           = GartaNiaDB.SQLDataReader.GetOrdinal("AccessClient")
        _AccessPortal           = GartaNiaDB.SQLDataReader.GetOrdinal("AccessPortal")
        _AccessMobile           = GartaNiaDB.SQLDataReader.GetOrdinal("AccessMobile")
        _AccessRelation         = GartaNiaDB.SQLDataReader.GetOrdinal("AccessRelation")
        _PrimaryDepartment      = GartaNiaDB.SQLDataReader.GetOrdinal("PrimaryDepartment")
        _TimeLimitedLogin       = GartaNiaDB.SQLDataReader.GetOrdinal("TimeLimitedLogin")
        _LoginFromDate          = GartaNiaDB.SQLDataReader.GetOrdinal("LoginFromDate")
        _LoginToDate            = GartaNiaDB.SQLDataReader.GetOrdinal("LoginToDate")
        _Blocked                = GartaNiaDB.SQLDataReader.GetOrdinal("Blocked")
        _IsDefinedBySetting     = GartaNiaDB.SQLDataReader.GetOrdinal("IsDefinedBySetting")
      End Sub

      ''' <summary>
      ''' Each getter passes its stored ordinal to GartaNiaDB and keeps no value of its own. The
      ''' result therefore follows whatever row the reader is on when the property is read.
      ''' </summary>
      Public ReadOnly Property UserId As Int32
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
      ''' Manager comes back as the raw integer stored in the column, not as a name or a loaded
      ''' user. Turning it into a user record needs a separate lookup.
      ''' </summary>
      Public ReadOnly Property Manager As Int32
        Get
          Return GartaNiaDB.GetInteger(_Manager)
        End Get
      End Property

      ''' <summary>
      ''' Touched is read with GetDateTime, so the column must hold a date/time value for this
      ''' getter to succeed.
      ''' </summary>
      Public ReadOnly Property Touched As Date
        Get
          Return GartaNiaDB.GetDateTime(_Touched)
        End Get
      End Property

      ''' <summary>
      ''' Language is returned as a plain integer code. No mapping to a culture or language name
      ''' takes place here.
      ''' </summary>
      Public ReadOnly Property Language As Int32
        Get
          Return GartaNiaDB.GetInteger(_Language)
        End Get
      End Property

      Public ReadOnly Property DefaultDocumentStoreId As Int32
        Get
          Return GartaNiaDB.GetInteger(_DefaultDocumentStoreId)
        End Get
      End Property

      ''' <summary>
      ''' SynchronizeSource and SynchronizeFlag are both passed through as integers. This wrapper
      ''' gives no meaning to particular values and does not check them against each other.
      ''' </summary>
      Public ReadOnly Property SynchronizeSource As Int32
        Get
          Return GartaNiaDB.GetInteger(_SynchronizeSource)
        End Get
      End Property

      Public ReadOnly Property SynchronizeFlag As Int32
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

      ''' <summary>
      ''' Disabled, Hidden and Blocked are separate columns, each read on its own. This class
      ''' applies no precedence or combination among them, so callers that need an overall "may log
      ''' in" answer must check each one.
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

      ''' <summary>
      ''' CustomData is exposed as raw text. Nothing here parses or validates it, so any structure
      ''' inside the string is left to whoever reads the property.
      ''' </summary>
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

      ''' <summary>
      ''' HomeDirFixed is read with GetString rather than GetBoolean, so callers get the column's
      ''' text and not a flag.
      ''' </summary>
      Public ReadOnly Property HomeDirFixed As String
        Get
          Return GartaNiaDB.GetString(_HomeDirFixed)
        End Get
      End Property

      Public ReadOnly Property UserType As Int32
        Get
          Return GartaNiaDB.GetInteger(_UserType)
        End Get
      End Property

      ''' <summary>
      ''' Only the yes/no indicator is available here. Among these wrappers, only LoadUserPassword
      ''' reads the stored password and salt themselves.
      ''' </summary>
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

      Public ReadOnly Property DefaultPageId As Int32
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
      ''' AccessRelation is an Int32, while the neighbouring AccessClient, AccessPortal and
      ''' AccessMobile are Boolean. Treat it as a value with more than two states, not as an on/off
      ''' switch.
      ''' </summary>
      Public ReadOnly Property AccessRelation As Int32
        Get
          Return GartaNiaDB.GetInteger(_AccessRelation)
        End Get
      End Property

      Public ReadOnly Property PrimaryDepartment As Int32
        Get
          Return GartaNiaDB.GetInteger(_PrimaryDepartment)
        End Get
      End Property

      ''' <summary>
      ''' TimeLimitedLogin, LoginFromDate and LoginToDate are returned independently. Nothing in
      ''' this wrapper checks that the dates matter only when the flag is set, or that LoginFromDate
      ''' comes before LoginToDate.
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

      Public ReadOnly Property Blocked As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_Blocked)
        End Get
      End Property

      ''' <summary>
      ''' IsDefinedBySetting is passed through as a Boolean with no further logic. Every wrapper
      ''' that declares a field for this column exposes it the same way.
      ''' </summary>
      Public ReadOnly Property IsDefinedBySetting As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_IsDefinedBySetting)
        End Get
      End Property


    End Class

    ''' <summary>
    ''' Carries the same row shape as LoadUserByCpr plus PasswordIsTemporary and
    ''' PasswordLastChanged, for 42 columns in all. The properties mirror LoadUserByCpr's one for
    ''' one, with the same return type per column. Code that maps either wrapper onto a user can
    ''' therefore share its handling of the common columns.
    ''' </summary>
    Private Class LoadUserByPassword
        Inherits Provider.StoredProcedureWrapperBase

      ''' <summary>
      ''' Each field holds a column ordinal, not a column value. All of them stay at the Int32
      ''' default of 0 until GetOrdinal assigns them. A property read before that would index column
      ''' 0 instead of its own column.
      ''' </summary>
      Private _UserId As Int32
      Private _Account As Int32
      Private _Domain As Int32
      Private _HomeDirectory As Int32
      Private _FirstName As Int32
      Private _LastName As Int32
      Private _UserName As Int32
      Private _Initials As Int32
      Private _Description As Int32
      Private _WebPage As Int32
      Private _Title As Int32
      Private _Department As Int32
      Private _Company As Int32
      Private _Manager As Int32
      Private _Touched As Int32
      Private _Language As Int32
      Private _DefaultDocumentStoreId As Int32
      Private _SynchronizeSource As Int32
      Private _SynchronizeFlag As Int32
      Private _Sid As Int32
      Private _DistinguishedName As Int32
      Private _Disabled As Int32
      Private _Office As Int32
      Private _CustomData As Int32
      Private _Hidden As Int32
      Private _HomeDirFixed As Int32
      Private _UserType As Int32
      Private _HasPassword As Int32
      Private _NemIdPid As Int32
      Private _DefaultPageId As Int32
      Private _PasswordIsTemporary As Int32
      Private _AccessClient As Int32
      Private _AccessPortal As Int32
      Private _AccessMobile As Int32
      Private _AccessRelation As Int32
      Private _PrimaryDepartment As Int32
      Private _TimeLimitedLogin As Int32
      Private _LoginFromDate As Int32
      Private _LoginToDate As Int32
      Private _PasswordLastChanged As Int32
      Private _Blocked As Int32
      Private _IsDefinedBySetting As Int32


      ''' <summary>
      ''' The reader is handed straight to StoredProcedureWrapperBase. This class declares no field
      ''' for it, and every later access, including the ordinal lookup, goes through GartaNiaDB.
      ''' </summary>
      Public Sub New(ByVal dataReader As SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      ''' <summary>
      ''' Performs the same lookup as LoadUserByCpr with two more names. If the procedure behind
      ''' this wrapper omits PasswordIsTemporary or PasswordLastChanged, this method throws even
      ''' when every other column is present.
      ''' </summary>
      Protected Overrides Sub GetOrdinal()
        _UserId                 = GartaNiaDB.SQLDataReader.GetOrdinal("UserId")
        _Account                = GartaNiaDB.SQLDataReader.GetOrdinal("Account")
        _Domain                 = GartaNiaDB.SQLDataReader.GetOrdinal("Domain")
        _HomeDirectory          = GartaNiaDB.SQLDataReader.GetOrdinal("HomeDirectory")
        _FirstName              = GartaNiaDB.SQLDataReader.GetOrdinal("FirstName")
        _LastName               = GartaNiaDB.SQLDataReader.GetOrdinal("LastName")
        _UserName               = GartaNiaDB.SQLDataReader.GetOrdinal("UserName")
        _Initials               = GartaNiaDB.SQLDataReader.GetOrdinal("Initials")
        _Description            = GartaNiaDB.SQLDataReader.GetOrdinal("Description")
        _WebPage                = GartaNiaDB.SQLDataReader.GetOrdinal("WebPage")
        _Title                  = GartaNiaDB.SQLDataReader.GetOrdinal("Title")
        _Department             = GartaNiaDB.SQLDataReader.GetOrdinal("Department")
        _Company                = GartaNiaDB.SQLDataReader.GetOrdinal("Company")
        _Manager                = GartaNiaDB.SQLDataReader.GetOrdinal("Manager")
        _Touched                = GartaNiaDB.SQLDataReader.GetOrdinal("Touched")
        _Language               = GartaNiaDB.SQLDataReader.GetOrdinal("Language")
        _DefaultDocumentStoreId = GartaNiaDB.SQLDataReader.GetOrdinal("DefaultDocumentStoreId")
        _SynchronizeSource      = GartaNiaDB.SQLDataReader.GetOrdinal("SynchronizeSource")
        _SynchronizeFlag        = GartaNiaDB.SQLDataReader.GetOrdinal("SynchronizeFlag")
        _Sid                    = GartaNiaDB.SQLDataReader.GetOrdinal("Sid")
        _DistinguishedName      = GartaNiaDB.SQLDataReader.GetOrdinal("DistinguishedName")
        _Disabled               = GartaNiaDB.SQLDataReader.GetOrdinal("Disabled")
        _Office                 = GartaNiaDB.SQLDataReader.GetOrdinal("Office")
        _CustomData             = GartaNiaDB.SQLDataReader.GetOrdinal("CustomData")
        _Hidden = GartaNiaDB.SQLDataReader.GetOrdinal("Hidden")
        _HomeDirFixed = GartaNiaDB.SQLDataReader.GetOrdinal("HomeDirFixed")
        _UserType               = GartaNiaDB.SQLDataReader.GetOrdinal("UserType")
        _HasPassword            = GartaNiaDB.SQLDataReader.GetOrdinal("HasPassword")
        _NemIdPid               = GartaNiaDB.SQLDataReader.GetOrdinal("NemIdPid")
        _DefaultPageId          = GartaNiaDB.SQLDataReader.GetOrdinal("DefaultPageId")
        ' This name is resolved partway through the list, but its position in this method has no
        ' effect. Only the column's position in the returned result set decides the ordinal.
        _PasswordIsTemporary    = GartaNiaDB.SQLDataReader.GetOrdinal("PasswordIsTemporary")
        _AccessClient           = GartaNiaDB.SQLDataReader.GetOrdinal("AccessClient")
        _AccessPortal           = GartaNiaDB.SQLDataReader.GetOrdinal("AccessPortal")
        _AccessMobile           = GartaNiaDB.SQLDataReader.GetOrdinal("AccessMobile")
        _AccessRelation         = GartaNiaDB.SQLDataReader.GetOrdinal("AccessRelation")
        _PrimaryDepartment      = GartaNiaDB.SQLDataReader.GetOrdinal("PrimaryDepartment")
        _TimeLimitedLogin       = GartaNiaDB.SQLDataReader.GetOrdinal("TimeLimitedLogin")
        _LoginFromDate          = GartaNiaDB.SQLDataReader.GetOrdinal("LoginFromDate")
        _LoginToDate            = GartaNiaDB.SQLDataReader.GetOrdinal("LoginToDate")
        _PasswordLastChanged    = GartaNiaDB.SQLDataReader.GetOrdinal("PasswordLastChanged")
        _Blocked                = GartaNiaDB.SQLDataReader.GetOrdinal("Blocked")
        _IsDefinedBySetting     = GartaNiaDB.SQLDataReader.GetOrdinal("IsDefinedBySetting")
      End Sub

      ''' <summary>
      ''' Like every getter in this class, UserId reads whatever row the reader is on at call time.
      ''' The same wrapper instance therefore yields a different UserId after the reader advances.
      ''' </summary>
      Public ReadOnly Property UserId As Int32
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

      Public ReadOnly Property Manager As Int32
        Get
          Return GartaNiaDB.GetInteger(_Manager)
        End Get
      End Property

      Public ReadOnly Property Touched As Date
        Get
          Return GartaNiaDB.GetDateTime(_Touched)
        End Get
      End Property

      Public ReadOnly Property Language As Int32
        Get
          Return GartaNiaDB.GetInteger(_Language)
        End Get
      End Property

      Public ReadOnly Property DefaultDocumentStoreId As Int32
        Get
          Return GartaNiaDB.GetInteger(_DefaultDocumentStoreId)
        End Get
      End Property

      Public ReadOnly Property SynchronizeSource As Int32
        Get
          Return GartaNiaDB.GetInteger(_SynchronizeSource)
        End Get
      End Property

      Public ReadOnly Property SynchronizeFlag As Int32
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

      Public ReadOnly Property UserType As Int32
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

      Public ReadOnly Property DefaultPageId As Int32
        Get
          Return GartaNiaDB.GetInteger(_DefaultPageId)
        End Get
      End Property

      ''' <summary>
      ''' This getter only exposes the flag. The wrapper takes no action when the password is marked
      ''' temporary.
      ''' </summary>
      Public ReadOnly Property PasswordIsTemporary As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_PasswordIsTemporary)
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

      Public ReadOnly Property AccessRelation As Int32
        Get
          Return GartaNiaDB.GetInteger(_AccessRelation)
        End Get
      End Property

      Public ReadOnly Property PrimaryDepartment As Int32
        Get
          Return GartaNiaDB.GetInteger(_PrimaryDepartment)
        End Get
      End Property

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

      ''' <summary>
      ''' The date is returned as read from the row. No password age or expiry is computed from it
      ''' in this class.
      ''' </summary>
      Public ReadOnly Property PasswordLastChanged As Date
        Get
          Return GartaNiaDB.GetDateTime(_PasswordLastChanged)
        End Get
      End Property

      Public ReadOnly Property Blocked As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_Blocked)
        End Get
      End Property

      Public ReadOnly Property IsDefinedBySetting As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_IsDefinedBySetting)
        End Get
      End Property


    End Class

    ''' <summary>
    ''' Extends the LoadUserByPassword column set with Password and Salt, giving 44 ordinal fields.
    ''' It is the only wrapper in this class whose properties expose stored credential data.
    ''' </summary>
    Private Class LoadUserPassword
      Inherits Provider.StoredProcedureWrapperBase

      Private _UserId As Int32
      Private _Account As Int32
      Private _Domain As Int32
      Private _HomeDirectory As Int32
      Private _FirstName As Int32
      Private _LastName As Int32
      Private _UserName As Int32
      Private _Initials As Int32
      Private _Description As Int32
      Private _WebPage As Int32
      Private _Title As Int32
      Private _Department As Int32
      Private _Company As Int32
      Private _Manager As Int32
      Private _Touched As Int32
      Private _Language As Int32
      Private _DefaultDocumentStoreId As Int32
      Private _SynchronizeSource As Int32
      Private _SynchronizeFlag As Int32
      Private _Sid As Int32
      Private _DistinguishedName As Int32
      Private _Disabled As Int32
      Private _Office As Int32
      Private _CustomData As Int32
      Private _Hidden As Int32
      Private _HomeDirFixed As Int32
      Private _UserType As Int32
      Private _HasPassword As Int32
      Private _NemIdPid As Int32
      Private _DefaultPageId As Int32
      Private _PasswordIsTemporary As Int32
      Private _AccessClient As Int32
      Private _AccessPortal As Int32
      Private _AccessMobile As Int32
      Private _AccessRelation As Int32
      Private _PrimaryDepartment As Int32
      Private _TimeLimitedLogin As Int32
      Private _LoginFromDate As Int32
      Private _LoginToDate As Int32
      Private _PasswordLastChanged As Int32
      Private _Blocked As Int32
      Private _IsDefinedBySetting As Int32
      ''' <summary>
      ''' Password and Salt are the only fields beyond the LoadUserByPassword set. Like the rest,
      ''' they are filled only by GetOrdinal and read 0 until then.
      ''' </summary>
      Private _Password As Int32
      Private _Salt As Int32


      ''' <summary>
      ''' The reader is forwarded to the base class unchanged. This wrapper adds no per-instance
      ''' setup beyond its ordinal fields.
      ''' </summary>
      Public Sub New(ByVal dataReader As SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      ''' <summary>
      ''' Requires the Password and Salt columns in addition to the 42 that LoadUserByPassword
      ''' expects. A result set that lacks either one makes the lookup throw before any value can be
      ''' read.
      ''' </summary>
      Protected Overrides Sub GetOrdinal()
        _UserId                 = GartaNiaDB.SQLDataReader.GetOrdinal("UserId")
        _Account                = GartaNiaDB.SQLDataReader.GetOrdinal("Account")
        _Domain                 = GartaNiaDB.SQLDataReader.GetOrdinal("Domain")
        _HomeDirectory          = GartaNiaDB.SQLDataReader.GetOrdinal("HomeDirectory")
        _FirstName              = GartaNiaDB.SQLDataReader.GetOrdinal("FirstName")
        _LastName               = GartaNiaDB.SQLDataReader.GetOrdinal("LastName")
        _UserName               = GartaNiaDB.SQLDataReader.GetOrdinal("UserName")
        _Initials               = GartaNiaDB.SQLDataReader.GetOrdinal("Initials")
        _Description            = GartaNiaDB.SQLDataReader.GetOrdinal("Description")
        _WebPage                = GartaNiaDB.SQLDataReader.GetOrdinal("WebPage")
        _Title                  = GartaNiaDB.SQLDataReader.GetOrdinal("Title")
        _Department             = GartaNiaDB.SQLDataReader.GetOrdinal("Department")
        _Company                = GartaNiaDB.SQLDataReader.GetOrdinal("Company")
        _Manager                = GartaNiaDB.SQLDataReader.GetOrdinal("Manager")
        _Touched                = GartaNiaDB.SQLDataReader.GetOrdinal("Touched")
        _Language               = GartaNiaDB.SQLDataReader.GetOrdinal("Language")
        _DefaultDocumentStoreId = GartaNiaDB.SQLDataReader.GetOrdinal("DefaultDocumentStoreId")
        _SynchronizeSource      = GartaNiaDB.SQLDataReader.GetOrdinal("SynchronizeSource")
        _SynchronizeFlag        = GartaNiaDB.SQLDataReader.GetOrdinal("SynchronizeFlag")
        _Sid                    = GartaNiaDB.SQLDataReader.GetOrdinal("Sid")
        _DistinguishedName      = GartaNiaDB.SQLDataReader.GetOrdinal("DistinguishedName")
        _Disabled               = GartaNiaDB.SQLDataReader.GetOrdinal("Disabled")
        _Office                 = GartaNiaDB.SQLDataReader.GetOrdinal("Office")
        _CustomData             = GartaNiaDB.SQLDataReader.GetOrdinal("CustomData")
        _Hidden = GartaNiaDB.SQLDataReader.GetOrdinal("Hidden")
        _HomeDirFixed = GartaNiaDB.SQLDataReader.GetOrdinal("HomeDirFixed")
        _UserType               = GartaNiaDB.SQLDataReader.GetOrdinal("UserType")
        _HasPassword            = GartaNiaDB.SQLDataReader.GetOrdinal("HasPassword")
        _NemIdPid               = GartaNiaDB.SQLDataReader.GetOrdinal("NemIdPid")
        _DefaultPageId          = GartaNiaDB.SQLDataReader.GetOrdinal("DefaultPageId")
        _PasswordIsTemporary    = GartaNiaDB.SQLDataReader.GetOrdinal("PasswordIsTemporary")
        _AccessClient           = GartaNiaDB.SQLDataReader.GetOrdinal("AccessClient")
        _AccessPortal           = GartaNiaDB.SQLDataReader.GetOrdinal("AccessPortal")
        _AccessMobile           = GartaNiaDB.SQLDataReader.GetOrdinal("AccessMobile")
        _AccessRelation         = GartaNiaDB.SQLDataReader.GetOrdinal("AccessRelation")
        _PrimaryDepartment      = GartaNiaDB.SQLDataReader.GetOrdinal("PrimaryDepartment")
        _TimeLimitedLogin       = GartaNiaDB.SQLDataReader.GetOrdinal("TimeLimitedLogin")
        _LoginFromDate          = GartaNiaDB.SQLDataReader.GetOrdinal("LoginFromDate")
        _LoginToDate            = GartaNiaDB.SQLDataReader.GetOrdinal("LoginToDate")
        _PasswordLastChanged    = GartaNiaDB.SQLDataReader.GetOrdinal("PasswordLastChanged")
        _Blocked                = GartaNiaDB.SQLDataReader.GetOrdinal("Blocked")
        _IsDefinedBySetting     = GartaNiaDB.SQLDataReader.GetOrdinal("IsDefinedBySetting")
        ' Both credential columns are resolved last, after all the profile columns. A missing
        ' Password or Salt name is therefore reported only once every earlier name has already
        ' been found.
        _Password               = GartaNiaDB.SQLDataReader.GetOrdinal("Password")
        _Salt                   = GartaNiaDB.SQLDataReader.GetOrdinal("Salt")
     End Sub

      ''' <summary>
      ''' These getters match LoadUserByPassword's in name and type. A caller can read the profile
      ''' part of a row the same way from either wrapper and then take Password and Salt from this
      ''' one.
      ''' </summary>
      Public ReadOnly Property UserId As Int32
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

      Public ReadOnly Property Manager As Int32
        Get
          Return GartaNiaDB.GetInteger(_Manager)
        End Get
      End Property

      Public ReadOnly Property Touched As Date
        Get
          Return GartaNiaDB.GetDateTime(_Touched)
        End Get
      End Property

      Public ReadOnly Property Language As Int32
        Get
          Return GartaNiaDB.GetInteger(_Language)
        End Get
      End Property

      Public ReadOnly Property DefaultDocumentStoreId As Int32
        Get
          Return GartaNiaDB.GetInteger(_DefaultDocumentStoreId)
        End Get
      End Property

      Public ReadOnly Property SynchronizeSource As Int32
        Get
          Return GartaNiaDB.GetInteger(_SynchronizeSource)
        End Get
      End Property

      Public ReadOnly Property SynchronizeFlag As Int32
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

      Public ReadOnly Property UserType As Int32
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

      Public ReadOnly Property DefaultPageId As Int32
        Get
          Return GartaNiaDB.GetInteger(_DefaultPageId)
        End Get
      End Property

      Public ReadOnly Property PasswordIsTemporary As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_PasswordIsTemporary)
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

      Public ReadOnly Property AccessRelation As Int32
        Get
          Return GartaNiaDB.GetInteger(_AccessRelation)
        End Get
      End Property

      Public ReadOnly Property PrimaryDepartment As Int32
        Get
          Return GartaNiaDB.GetInteger(_PrimaryDepartment)
        End Get
      End Property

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

      ''' <summary>
      ''' PasswordLastChanged is read with GetDateTime, the same as Touched and the login window
      ''' dates. The column must hold a date/time value.
      ''' </summary>
      Public ReadOnly Property PasswordLastChanged As Date
        Get
          Return GartaNiaDB.GetDateTime(_PasswordLastChanged)
        End Get
      End Property

      Public ReadOnly Property Blocked As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_Blocked)
        End Get
      End Property

      Public ReadOnly Property IsDefinedBySetting As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_IsDefinedBySetting)
        End Get
      End Property

      ''' <summary>
      ''' The value is returned as text exactly as GartaNiaDB reads it. No hashing or comparison
      ''' happens in this class.
      ''' </summary>
      Public ReadOnly Property Password As String
        Get
          Return GartaNiaDB.GetString(_Password)
        End Get
      End Property

      ''' <summary>
      ''' Salt and Password both come from the reader's current row. Read them together before the
      ''' reader moves on, or the pair may come from two different users.
      ''' </summary>
      Public ReadOnly Property Salt As String
        Get
          Return GartaNiaDB.GetString(_Salt)
        End Get
      End Property


    End Class

    Partial Private Class User_LoadAllowedViewObject
        Inherits Provider.StoredProcedureWrapperBase

      ''' <summary>
      ''' A narrower column set than the other wrappers, with 27 ordinal fields. It has no
      ''' HomeDirectory, CustomData, HomeDirFixed, HasPassword, access flag, PrimaryDepartment,
      ''' login window, password or Blocked columns.
      ''' </summary>
      Private _UserId As Int32
      Private _Account As Int32
      Private _Domain As Int32
      Private _FirstName As Int32
      Private _LastName As Int32
      Private _UserName As Int32
      Private _Initials As Int32
      Private _Description As Int32
      Private _WebPage As Int32
      Private _Title As Int32
      Private _Department As Int32
      Private _Company As Int32
      Private _Manager As Int32
      Private _Touched As Int32
      Private _Language As Int32
      Private _DefaultDocumentStoreId As Int32
      Private _SynchronizeSource As Int32
      Private _SynchronizeFlag As Int32
      Private _Sid As Int32
      Private _DistinguishedName As Int32
      Private _Disabled As Int32
      Private _Office As Int32
      Private _Hidden As Int32
      Private _UserType As Int32
      Private _NemIdPid As Int32
      Private _DefaultPageId As Int32
      Private _IsDefinedBySetting As Int32


      ''' <summary>
      ''' The reader is passed to StoredProcedureWrapperBase just as in the other wrappers. This
      ''' class declares no reader field of its own.
      ''' </summary>
      Public Sub New(ByVal dataReader As SqlDataReader)
        MyBase.New(dataReader)
      End Sub

    End Class

  End Class
End Namespace

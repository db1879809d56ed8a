' Maps the rows of several user-related stored-procedure result sets to typed read-only
' properties, as private nested classes of the database User provider. Each wrapper passes its
' SqlDataReader to Provider.StoredProcedureWrapperBase and overrides GetOrdinal to turn every
' expected column name into a position once. It keeps those positions in Int32 fields. Each
' property then reads a value by position through the GartaNiaDB helper that matches the
' property's type, so no row values are held in the wrapper itself. GetOrdinal has to run before
' any property is read, because until then every position field is still zero. Two of the wrappers
' map the same fifty user columns.
Option Strict On
Option Explicit On

Imports GartaNia.Fundamentals.Model.Providers.Generic
Imports GartaNia.Fundamentals.Model.Common
Imports CommonClasses.General
Imports GartaNia.Fundamentals.Model.Providers.Utils
Imports CommonClasses.Logging
Imports CommonClasses.CustomData
Imports CommonEnums
Imports GartaNia.Fundamentals.Model.Providers.Database.StoredProcedures
Imports GartaNia.Fundamentals.Model.Providers.Database.Utils
Imports CommonClasses.Logging.System_Events

Namespace Model.Providers.Database

  Partial Public Class User
    Inherits Providers.Users.User

#Region "Private Classes"


#Region "User_LoadWithAccessPortal"
    Partial Private Class UserLoadWithAccessPortal
      Inherits Provider.StoredProcedureWrapperBase

      ''' <summary>
      ''' Turns the fifty user column names of this result set into positions, so the getters below
      ''' never search by name. SqlDataReader.GetOrdinal throws IndexOutOfRangeException for a name
      ''' the result set lacks. That means every name listed here must come back from the stored
      ''' procedure, whether or not any caller later reads that property. Adding a column takes a
      ''' lookup here and a matching getter below.
      ''' </summary>
      Protected Overrides Sub GetOrdinal()
        ' SqlDataReader.GetOrdinal tries a case-sensitive match first and then a case-insensitive
        ' one. So a result-set column spelled "userid" would still land in this field.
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
        ' Touched is looked up among the identity columns but is read later as a Date, not as
        ' text.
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
        ' DefaultPageId closes the first block of thirty columns; the twenty names after it follow
        ' in the same way.
        _DefaultPageId = GartaNiaDB.SQLDataReader.GetOrdinal("DefaultPageId")
        ' access portal
        _AccessClient = GartaNiaDB.SQLDataReader.GetOrdinal("AccessClient")
        ' The portal and mobile access flags are each looked up separately. Nothing here ties them
        ' to one another or to AccessRelation.
        _AccessPortal = GartaNiaDB.SQLDataReader.GetOrdinal("AccessPortal")
        _AccessMobile = GartaNiaDB.SQLDataReader.GetOrdinal("AccessMobile")
        _AccessRelation = GartaNiaDB.SQLDataReader.GetOrdinal("AccessRelation")
        _PrimaryDepartment = GartaNiaDB.SQLDataReader.GetOrdinal("PrimaryDepartment")
        _Blocked = GartaNiaDB.SQLDataReader.GetOrdinal("Blocked")
        _TimeLimitedLogin = GartaNiaDB.SQLDataReader.GetOrdinal("TimeLimitedLogin")
        ' The two login dates are separate columns with separate positions. The wrapper does not
        ' check that one comes before the other.
        _LoginFromDate = GartaNiaDB.SQLDataReader.GetOrdinal("LoginFromDate")
        _LoginToDate = GartaNiaDB.SQLDataReader.GetOrdinal("LoginToDate")
        ' Address, email and phone each arrive as an id column plus value columns. The wrapper
        ' keeps id and values as separate positions and does not pair them.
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
        ' IsDefinedBySetting is the last of the fifty names; the field count and the getter count
        ' both match this list.
        _IsDefinedBySetting = GartaNiaDB.SQLDataReader.GetOrdinal("IsDefinedBySetting")
      End Sub

      ''' <summary>
      ''' GetInteger receives the position stored by GetOrdinal, not the column name. If GetOrdinal
      ''' had not yet run, _UserId would still be 0 and this would read whatever column sits at
      ''' position 0.
      ''' </summary>
      Public ReadOnly Property UserId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_UserId)
        End Get
      End Property

      ''' <summary>
      ''' Account and the text properties after it go through GetString. The value returned is
      ''' whatever that helper makes of the column, including for NULL.
      ''' </summary>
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
      ''' Manager is read as an Integer through GetInteger, unlike Department and Company above it,
      ''' which are text. Callers therefore get a number, not a name.
      ''' </summary>
      Public ReadOnly Property Manager() As Integer
        Get
          Return GartaNiaDB.GetInteger(_Manager)
        End Get
      End Property

      ''' <summary>
      ''' Touched comes back as a Date through GetDateTime. It is the first Date in this wrapper;
      ''' LoginFromDate and LoginToDate are the others.
      ''' </summary>
      Public ReadOnly Property Touched() As Date
        Get
          Return GartaNiaDB.GetDateTime(_Touched)
        End Get
      End Property

      ''' <summary>
      ''' Language is returned as a plain Integer; no enum conversion is done in this wrapper.
      ''' </summary>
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

      ''' <summary>
      ''' SynchronizeSource and SynchronizeFlag are both returned as raw Integers. Any meaning of
      ''' their values is left to the code that reads them.
      ''' </summary>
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
      ''' Disabled is one of the Boolean columns read through GetBoolean; Hidden, HasPassword and
      ''' the access flags use the same helper.
      ''' </summary>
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
      ''' CustomData is handed back as raw text. This wrapper does no parsing of its contents.
      ''' </summary>
      Public ReadOnly Property CustomData() As String
        Get
          Return GartaNiaDB.GetString(_CustomData)
        End Get
      End Property

      Public ReadOnly Property Hidden() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_Hidden)
        End Get
      End Property

      ''' <summary>
      ''' HomeDirFixed is read as text through GetString, not through GetBoolean, so callers receive
      ''' the column's text as is.
      ''' </summary>
      Public ReadOnly Property HomeDirFixed() As String
        Get
          Return GartaNiaDB.GetString(_HomeDirFixed)
        End Get
      End Property

      ''' <summary>
      ''' UserType is returned as a plain Integer; no enum conversion is done here.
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

      Public ReadOnly Property DefaultPageId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_DefaultPageId)
        End Get
      End Property

      ''' <summary>
      ''' AccessClient, AccessPortal and AccessMobile are three independent Boolean reads. A row can
      ''' have any combination of them, and this wrapper combines none of them with Blocked.
      ''' </summary>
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

      ''' <summary>
      ''' AccessRelation and PrimaryDepartment sit among the Boolean access flags, but both are read
      ''' as Integers.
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

      Public ReadOnly Property Blocked() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_Blocked)
        End Get
      End Property

      ''' <summary>
      ''' TimeLimitedLogin is returned as stored. The wrapper never compares it, or the two login
      ''' dates below, with the current time.
      ''' </summary>
      Public ReadOnly Property TimeLimitedLogin() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_TimeLimitedLogin)
        End Get
      End Property

      ''' <summary>
      ''' LoginFromDate and LoginToDate each go through GetDateTime on their own positions; the
      ''' order of the two dates is not checked here.
      ''' </summary>
      Public ReadOnly Property LoginFromDate() As Date
        Get
          Return GartaNiaDB.GetDateTime(_LoginFromDate)
        End Get
      End Property

      Public ReadOnly Property LoginToDate() As Date
        Get
          Return GartaNiaDB.GetDateTime(_LoginToDate)
        End Get
      End Property

      ''' <summary>
      ''' AddressId is an Integer read separately from Street, ZipCode, City, Region and Country.
      ''' The wrapper does not check that an id comes with address text.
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
      ''' EmailAddressId and Email, like PhoneId and PhoneNumber below, are read as separate id and
      ''' value properties from the same row.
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

      ''' <summary>
      ''' IsDefinedBySetting is the last of the fifty getters and matches the last name looked up in
      ''' GetOrdinal.
      ''' </summary>
      Public ReadOnly Property IsDefinedBySetting() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_IsDefinedBySetting)
        End Get
      End Property

    End Class


#End Region

#Region "User_LoadWithAccessMobile"
    ''' <summary>
    ''' Maps the same fifty user columns as UserLoadWithAccessPortal, with its own position fields
    ''' and its own getters. A column added to one of the two wrappers has to be added to the other
    ''' separately if both result sets carry it.
    ''' </summary>
    Private Class UserLoadWithAccessMobile
      Inherits Provider.StoredProcedureWrapperBase

      ''' <summary>
      ''' The reader goes to the base wrapper. This class keeps no reference to it and reads only
      ''' through GartaNiaDB.SQLDataReader.
      ''' </summary>
      Public Sub New(ByVal dataReader As Microsoft.Data.SqlClient.SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      ''' <summary>
      ''' Uses the same fifty names in the same order as the portal wrapper. Any name missing from
      ''' this result set makes SqlDataReader.GetOrdinal throw IndexOutOfRangeException before any
      ''' getter can be read.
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
        ' access portal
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
      ''' These fields hold column positions, not values. They are Int32, start at 0, and only
      ''' GetOrdinal assigns them. Because values are not cached, reading a property before and
      ''' after the reader moves to another row gives that other row's value.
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
      Private _AccessClient As Int32
      Private _AccessPortal As Int32
      Private _AccessMobile As Int32
      Private _AccessRelation As Int32
      Private _PrimaryDepartment As Int32
      Private _Blocked As Int32
      Private _TimeLimitedLogin As Int32
      Private _LoginFromDate As Int32
      Private _LoginToDate As Int32
      Private _AddressId As Int32
      Private _Street As Int32
      Private _ZipCode As Int32
      Private _City As Int32
      Private _Region As Int32
      Private _Country As Int32
      Private _EmailAddressId As Int32
      Private _Email As Int32
      Private _PhoneId As Int32
      Private _PhoneNumber As Int32
      Private _IsDefinedBySetting As Int32

      ''' <summary>
      ''' Values come from the current row through the GartaNiaDB helpers. The integer, text,
      ''' Boolean and Date getters each go through their own helper by type.
      ''' </summary>
      Public ReadOnly Property UserId() As Integer
        Get
          ' Reads UserId by the position stored in _UserId. With the field still at 0, it would
          ' read position 0 instead.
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
      ''' Manager is read as an Integer here too, the same as in the portal wrapper.
      ''' </summary>
      Public ReadOnly Property Manager() As Integer
        Get
          Return GartaNiaDB.GetInteger(_Manager)
        End Get
      End Property

      ''' <summary>
      ''' Touched is returned as a Date through GetDateTime.
      ''' </summary>
      Public ReadOnly Property Touched() As Date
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
      ''' CustomData comes back as raw text and is not parsed here.
      ''' </summary>
      Public ReadOnly Property CustomData() As String
        Get
          Return GartaNiaDB.GetString(_CustomData)
        End Get
      End Property

      Public ReadOnly Property Hidden() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_Hidden)
        End Get
      End Property

      ''' <summary>
      ''' HomeDirFixed is read as text here as well, so both wrappers give callers the same String
      ''' type for it.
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
      ''' The square brackets make these escaped identifiers. They do not change the name, so
      ''' callers still write AccessClient exactly as with the portal wrapper.
      ''' </summary>
      Public ReadOnly Property [AccessClient]() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_AccessClient)
        End Get
      End Property

      Public ReadOnly Property [AccessPortal]() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_AccessPortal)
        End Get
      End Property

      Public ReadOnly Property [AccessMobile]() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_AccessMobile)
        End Get
      End Property

      ''' <summary>
      ''' AccessRelation is an Integer, not a flag, even though it sits among the bracketed access
      ''' flags.
      ''' </summary>
      Public ReadOnly Property [AccessRelation]() As Integer
        Get
          Return GartaNiaDB.GetInteger(_AccessRelation)
        End Get
      End Property

      Public ReadOnly Property [PrimaryDepartment]() As Integer
        Get
          Return GartaNiaDB.GetInteger(_PrimaryDepartment)
        End Get
      End Property

      Public ReadOnly Property [Blocked]() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_Blocked)
        End Get
      End Property

      ''' <summary>
      ''' TimeLimitedLogin and the two login dates are returned unchecked. Nothing in this class
      ''' compares them with the clock.
      ''' </summary>
      Public ReadOnly Property [TimeLimitedLogin]() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_TimeLimitedLogin)
        End Get
      End Property

      Public ReadOnly Property [LoginFromDate]() As Date
        Get
          Return GartaNiaDB.GetDateTime(_LoginFromDate)
        End Get
      End Property

      Public ReadOnly Property [LoginToDate]() As Date
        Get
          Return GartaNiaDB.GetDateTime(_LoginToDate)
        End Get
      End Property

      ''' <summary>
      ''' AddressId, EmailAddressId and PhoneId are Integers read apart from their text columns.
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

      ''' <summary>
      ''' IsDefinedBySetting is the last of the fifty getters, matching the last lookup in
      ''' GetOrdinal.
      ''' </summary>
      Public ReadOnly Property IsDefinedBySetting() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_IsDefinedBySetting)
        End Get
      End Property

    End Class


#End Region

#Region "User_LoadSubscribedToMobileAlerts"
    ''' <summary>
    ''' Wraps a result set whose only required column is UserId. Extra columns that the procedure
    ''' might return are never looked up, so they cause no error.
    ''' </summary>
    Private Class UserLoadSubscribedToMobileAlerts
      Inherits Provider.StoredProcedureWrapperBase

      Public Sub New(ByVal dataReader As Microsoft.Data.SqlClient.SqlDataReader)
        ' Hands the reader to the base wrapper; this class reads only through GartaNiaDB
        ' afterwards.
        MyBase.New(dataReader)
      End Sub

      Protected Overrides Sub GetOrdinal()
        ' This is the single lookup, so a result set without a UserId column fails here with
        ' IndexOutOfRangeException.
        _UserId = GartaNiaDB.SQLDataReader.GetOrdinal("UserId")
      End Sub

      ''' <summary>
      ''' Holds the position of UserId. It stays 0 until GetOrdinal runs.
      ''' </summary>
      Private _UserId As Int32


      ''' <summary>
      ''' Each row yields one user id. Callers that need all the ids collect them while the reader
      ''' advances row by row.
      ''' </summary>
      Public ReadOnly Property UserId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_UserId)
        End Get
      End Property


    End Class


#End Region

#Region "User_LoadPlayerIds"

    ''' <summary>
    ''' Maps a two-column result set that pairs an Integer UserMobileId with a text PlayerId.
    ''' </summary>
    Private Class UserLoadPlayerIds
      Inherits Provider.StoredProcedureWrapperBase

      Public Sub New(ByVal dataReader As Microsoft.Data.SqlClient.SqlDataReader)
        ' Hands the reader to the base wrapper, which owns it from here on.
        MyBase.New(dataReader)
      End Sub

      Protected Overrides Sub GetOrdinal()
        ' Both names must be in the result set. A missing one makes SqlDataReader.GetOrdinal throw
        ' IndexOutOfRangeException.
        _UserMobileId = GartaNiaDB.SQLDataReader.GetOrdinal("UserMobileId")
        _PlayerId = GartaNiaDB.SQLDataReader.GetOrdinal("PlayerId")
      End Sub

      ''' <summary>
      ''' The two fields hold positions for the current result set only. They are set once and
      ''' reused for every row.
      ''' </summary>
      Private _UserMobileId As Int32
      Private _PlayerId As Int32

      ''' <summary>
      ''' UserMobileId is read as an Integer through GetInteger.
      ''' </summary>
      Public ReadOnly Property UserMobileId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_UserMobileId)
        End Get
      End Property
      ''' <summary>
      ''' PlayerId is read as text through GetString, so callers can store or compare it without
      ''' converting it first.
      ''' </summary>
      Public ReadOnly Property PlayerId() As String
        Get
          Return GartaNiaDB.GetString(_PlayerId)
        End Get
      End Property


    End Class


#End Region

#Region "User_GetDistributionArchiveLocation Class"
    Partial Private Class User_GetDistributionArchiveLocation
      Inherits Provider.StoredProcedureWrapperBase
      ''' <summary>
      ''' Hands the reader to the base wrapper, the same as the other wrappers do.
      ''' </summary>
      Public Sub New(ByVal dataReader As Microsoft.Data.SqlClient.SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      ''' <summary>
      ''' Turns fifty-four column names into positions. A result set missing any one of them fails
      ''' here with IndexOutOfRangeException, including names whose positions are only stored in
      ''' fields.
      ''' </summary>
      Protected Overrides Sub GetOrdinal()

        ' FileID is the first lookup. The order of lookups does not have to match the order of
        ' columns in the result set, because each position is found by name.
        _FileID = GartaNiaDB.SQLDataReader.GetOrdinal("FileID")
        _RefNodeId = GartaNiaDB.SQLDataReader.GetOrdinal("RefNodeId")
        _NodeType = GartaNiaDB.SQLDataReader.GetOrdinal("NodeType")
        _OUId = GartaNiaDB.SQLDataReader.GetOrdinal("OUId")
        _RefFileId = GartaNiaDB.SQLDataReader.GetOrdinal("RefFileId")
        _Year = GartaNiaDB.SQLDataReader.GetOrdinal("Year")
        _Sequence = GartaNiaDB.SQLDataReader.GetOrdinal("Sequence")
        _Title = GartaNiaDB.SQLDataReader.GetOrdinal("Title")
        _Type = GartaNiaDB.SQLDataReader.GetOrdinal("Type")
        _Sort = GartaNiaDB.SQLDataReader.GetOrdinal("Sort")
        ' The GUID position is used directly with SQLDataReader.Item rather than through a
        ' GartaNiaDB helper.
        _GUID = GartaNiaDB.SQLDataReader.GetOrdinal("GUID")
        _Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
        _CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
        _CreatedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy_Name")
        _LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("LastEdited")
        _LastEditedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy")
        _LastEditedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy_Name")
        _IsLockedBy = GartaNiaDB.SQLDataReader.GetOrdinal("IsLockedBy")
        _CustomData = GartaNiaDB.SQLDataReader.GetOrdinal("CustomData")
        _SearchData = GartaNiaDB.SQLDataReader.GetOrdinal("SearchData")
        _Description = GartaNiaDB.SQLDataReader.GetOrdinal("Description")
        _Number = GartaNiaDB.SQLDataReader.GetOrdinal("Number")
        _EncryptContractId = GartaNiaDB.SQLDataReader.GetOrdinal("EncryptContractId")
        _Responsible = GartaNiaDB.SQLDataReader.GetOrdinal("Responsible")
        _Status = GartaNiaDB.SQLDataReader.GetOrdinal("Status")
        _StatusChanged = GartaNiaDB.SQLDataReader.GetOrdinal("StatusChanged")
        _StatusChangedBy = GartaNiaDB.SQLDataReader.GetOrdinal("StatusChangedBy")
        _StatusChangedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("StatusChangedBy_Name")
        _ColumnView = GartaNiaDB.SQLDataReader.GetOrdinal("ColumnView")
        _DocumentCount = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentCount")
        _IsOffline = GartaNiaDB.SQLDataReader.GetOrdinal("IsOffline")
        _SynchronizeSource = GartaNiaDB.SQLDataReader.GetOrdinal("SynchronizeSource")
        _SynchronizeIdentifier = GartaNiaDB.SQLDataReader.GetOrdinal("SynchronizeIdentifier")
        _FullOffline = GartaNiaDB.SQLDataReader.GetOrdinal("FullOffline")
        _HasShortcut = GartaNiaDB.SQLDataReader.GetOrdinal("HasShortcut")
        _ArchivingAction = GartaNiaDB.SQLDataReader.GetOrdinal("ArchivingAction")
        _HasWebPage = GartaNiaDB.SQLDataReader.GetOrdinal("HasWebPage")
        _AutomaticDiscardingCodeId = GartaNiaDB.SQLDataReader.GetOrdinal("AutomaticDiscardingCodeId")
        _AutomaticDiscardingState = GartaNiaDB.SQLDataReader.GetOrdinal("AutomaticDiscardingState")
        _TreeNodeFont = GartaNiaDB.SQLDataReader.GetOrdinal("TreeNodeFont")
        _PermissionRootRecordId = GartaNiaDB.SQLDataReader.GetOrdinal("PermissionRootRecordId")
        _PermissionRootTableId = GartaNiaDB.SQLDataReader.GetOrdinal("PermissionRootTableId")
        _PermissionsDisconnected = GartaNiaDB.SQLDataReader.GetOrdinal("PermissionsDisconnected")
        _JournalDate = GartaNiaDB.SQLDataReader.GetOrdinal("JournalDate")
        _FinishDate = GartaNiaDB.SQLDataReader.GetOrdinal("FinishDate")
        _IdentityType = GartaNiaDB.SQLDataReader.GetOrdinal("IdentityType")
        _IdentityValue = GartaNiaDB.SQLDataReader.GetOrdinal("IdentityValue")
        _IdentityContactId = GartaNiaDB.SQLDataReader.GetOrdinal("IdentityContactId")
        _Localization = GartaNiaDB.SQLDataReader.GetOrdinal("Localization")
        _PublicAccess = GartaNiaDB.SQLDataReader.GetOrdinal("PublicAccess")
        _PACReferenceId = GartaNiaDB.SQLDataReader.GetOrdinal("PACReferenceId")
        _HasAgendaFolder = GartaNiaDB.SQLDataReader.GetOrdinal("HasAgendaFolder")
        _CurrencyId = GartaNiaDB.SQLDataReader.GetOrdinal("CurrencyId")
        ' Locked is the last of the fifty-four lookups; each of them has a field below with the
        ' same name.
        _Locked = GartaNiaDB.SQLDataReader.GetOrdinal("Locked")

      End Sub

      ''' <summary>
      ''' Fifty-four position fields, one per lookup in GetOrdinal. Each starts at 0 until that
      ''' method assigns it.
      ''' </summary>
      Private _FileID As Int32
      Private _RefNodeId As Int32
      Private _NodeType As Int32
      Private _OUId As Int32
      Private _RefFileId As Int32
      Private _Year As Int32
      Private _Sequence As Int32
      Private _Title As Int32
      Private _Type As Int32
      Private _Sort As Int32
      Private _GUID As Int32
      Private _Created As Int32
      Private _CreatedBy As Int32
      Private _CreatedBy_Name As Int32
      Private _LastEdited As Int32
      Private _LastEditedBy As Int32
      Private _LastEditedBy_Name As Int32
      Private _IsLockedBy As Int32
      Private _CustomData As Int32
      Private _SearchData As Int32
      Private _Description As Int32
      Private _Number As Int32
      Private _EncryptContractId As Int32
      Private _Responsible As Int32
      Private _Status As Int32
      Private _StatusChanged As Int32
      Private _StatusChangedBy As Int32
      Private _StatusChangedBy_Name As Int32
      Private _ColumnView As Int32
      Private _DocumentCount As Int32
      Private _IsOffline As Int32
      Private _SynchronizeSource As Int32
      Private _SynchronizeIdentifier As Int32
      Private _FullOffline As Int32
      Private _HasShortcut As Int32
      Private _ArchivingAction As Int32
      Private _HasWebPage As Int32
      Private _AutomaticDiscardingCodeId As Int32
      Private _AutomaticDiscardingState As Int32
      Private _TreeNodeFont As Int32
      Private _PermissionRootRecordId As Int32
      Private _PermissionRootTableId As Int32
      Private _PermissionsDisconnected As Int32
      Private _JournalDate As Int32
      Private _FinishDate As Int32
      Private _IdentityType As Int32
      Private _IdentityValue As Int32
      Private _IdentityContactId As Int32
      Private _Localization As Int32
      Private _PublicAccess As Int32
      Private _PACReferenceId As Int32
      Private _HasAgendaFolder As Int32
      Private _CurrencyId As Int32
      Private _Locked As Int32

      ''' <summary>
      ''' FileID is read as an Integer through GetInteger from its stored position.
      ''' </summary>
      Public ReadOnly Property FileID() As Integer
        Get
          Return GartaNiaDB.GetInteger(_FileID)
        End Get
      End Property
      ''' <summary>
      ''' RefNodeId and RefFileId are both Integers read from their own positions. The wrapper does
      ''' not resolve what they point to.
      ''' </summary>
      Public ReadOnly Property RefNodeId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_RefNodeId)
        End Get
      End Property
      Public ReadOnly Property NodeType() As Integer
        Get
          Return GartaNiaDB.GetInteger(_NodeType)
        End Get
      End Property
      Public ReadOnly Property OUId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_OUId)
        End Get
      End Property
      Public ReadOnly Property RefFileId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_RefFileId)
        End Get
      End Property
      ''' <summary>
      ''' Year and Sequence are separate Integers. This class does not combine them into a single
      ''' number.
      ''' </summary>
      Public ReadOnly Property Year() As Integer
        Get
          Return GartaNiaDB.GetInteger(_Year)
        End Get
      End Property
      Public ReadOnly Property Sequence() As Integer
        Get
          Return GartaNiaDB.GetInteger(_Sequence)
        End Get
      End Property
      ''' <summary>
      ''' Title is the only text getter in this class that goes through GetString.
      ''' </summary>
      Public ReadOnly Property Title() As String
        Get
          Return GartaNiaDB.GetString(_Title)
        End Get
      End Property
      ''' <summary>
      ''' Type is read as a raw Integer; no enum conversion happens here.
      ''' </summary>
      Public ReadOnly Property Type() As Integer
        Get
          Return GartaNiaDB.GetInteger(_Type)
        End Get
      End Property
      ''' <summary>
      ''' Sort is the only Double in this file, read through GetDouble. That lets a value such as
      ''' 1.5 fall between sort keys 1 and 2 without renumbering either neighbour.
      ''' </summary>
      Public ReadOnly Property Sort() As Double
        Get
          Return GartaNiaDB.GetDouble(_Sort)
        End Get
      End Property
      ''' <summary>
      ''' This getter skips the GartaNiaDB helpers and boxes the raw column value through Item, then
      ''' calls ToString. A database NULL arrives as DBNull, whose ToString gives String.Empty, so
      ''' callers get an empty string rather than Nothing. If the column holds a uniqueidentifier,
      ''' the text is the Guid's default format: 36 characters, lowercase hex in 8-4-4-4-12 groups
      ''' with hyphens. Code that compares this value with another GUID string must use the same
      ''' format and casing.
      ''' </summary>
      Public ReadOnly Property GUID() As String
        Get
          ' Item with an Integer index returns Object. Calling ToString on it needs no cast, even
          ' with Option Strict On.
          Return GartaNiaDB.SQLDataReader.Item(_GUID).ToString()
        End Get
      End Property
      ''' <summary>
      ''' Created is read as a Date through GetDateTime. It is the last getter, so of the fifty-four
      ''' stored positions only these twelve are read by properties.
      ''' </summary>
      Public ReadOnly Property Created() As Date
        Get
          Return GartaNiaDB.GetDateTime(_Created)
        End Get
      End Property

    End Class
#End Region

#End Region

  End Class

End Namespace

' Reads rows of user data from SQL result sets and exposes each column as a typed, read-only
' property. Each of the three nested reader classes derives from
' Provider.StoredProcedureWrapperBase and receives a SqlDataReader. Each overrides GetOrdinal to
' turn column names into positions held in Integer fields. Every property passes its field to one
' of the base methods GetInteger, GetString, GetDateTime or GetBoolean, so the positions must be
' filled before any property is read. The three readers share the user, login, address, e-mail and
' phone columns and differ in whether and how they look up the group column.
Imports System.ComponentModel
Imports System.Diagnostics.CodeAnalysis
Imports GartaNia.Fundamentals.Model.EditorData
Imports GartaNia.Fundamentals.Model.Interfaces
Imports GartaNia.Fundamentals.Model.StaticProviders
Imports GartaNiaDB

Namespace Model.Providers.Database
  Partial Public Class User
    Inherits Model.Providers.Users.User
#Region "UserLoadHidden"

    Partial Private Class UserLoadHidden
      Inherits Provider.StoredProcedureWrapperBase

      ''' <summary>
      ''' Maps each column name to its position so the properties below can read by index instead of
      ''' searching by name on each access. Every name must exist in the result set.
      ''' SqlDataReader.GetOrdinal throws IndexOutOfRangeException for a missing column, so a column
      ''' renamed or dropped in the query makes this method throw.
      ''' </summary>
      Protected Overrides Sub GetOrdinal()
        ' Lookup is by name, so the query may return the columns in any order. Only the names have
        ' to stay the same.
        _UserId = SQLDataReader.GetOrdinal("UserId")
        ' If the query lists UserId first and Account second, GetOrdinal stores 0 in _UserId and 1
        ' in _Account. The Account property later hands 1 to GetString and never uses the name
        ' again.
        _Account = SQLDataReader.GetOrdinal("Account")
        _Domain = SQLDataReader.GetOrdinal("Domain")
        _HomeDirectory = SQLDataReader.GetOrdinal("HomeDirectory")
        _FirstName = SQLDataReader.GetOrdinal("FirstName")
        _LastName = SQLDataReader.GetOrdinal("LastName")
        _UserName = SQLDataReader.GetOrdinal("UserName")
        _Initials = SQLDataReader.GetOrdinal("Initials")
        ' Description, WebPage, Title, Department and Company are looked up only by name. The
        ' lookup never checks a column's type, so a mismatch with the read used by the property is
        ' not caught on these lines.
        _Description = SQLDataReader.GetOrdinal("Description")
        _WebPage = SQLDataReader.GetOrdinal("WebPage")
        _Title = SQLDataReader.GetOrdinal("Title")
        _Department = SQLDataReader.GetOrdinal("Department")
        _Company = SQLDataReader.GetOrdinal("Company")
        _Manager = SQLDataReader.GetOrdinal("Manager")
        _Touched = SQLDataReader.GetOrdinal("Touched")
        _Language = SQLDataReader.GetOrdinal("Language")
        _DefaultDocumentStoreId = SQLDataReader.GetOrdinal("DefaultDocumentStoreId")
        ' SynchronizeSource and SynchronizeFlag get separate fields and are read as separate
        ' Integer values. Nothing in this class combines or compares them.
        _SynchronizeSource = SQLDataReader.GetOrdinal("SynchronizeSource")
        _SynchronizeFlag = SQLDataReader.GetOrdinal("SynchronizeFlag")
        _Sid = SQLDataReader.GetOrdinal("Sid")
        _DistinguishedName = SQLDataReader.GetOrdinal("DistinguishedName")
        _Disabled = SQLDataReader.GetOrdinal("Disabled")
        _Office = SQLDataReader.GetOrdinal("Office")
        ' CustomData comes last in this block here but after DefaultPageId in SelectByGroupId. The
        ' position comes from the name, so that difference changes no stored value.
        _CustomData = SQLDataReader.GetOrdinal("CustomData")

        ' The blank line only groups the lookups. Hidden and the columns after it are as required
        ' as those above, and each one throws the same way when its name is absent.
        _Hidden = SQLDataReader.GetOrdinal("Hidden")
        _HomeDirFixed = SQLDataReader.GetOrdinal("HomeDirFixed")
        _UserType = SQLDataReader.GetOrdinal("UserType")
        ' HasPassword is only a Boolean column. This class looks up no password value, so callers
        ' get only what the query returns in that one column.
        _HasPassword = SQLDataReader.GetOrdinal("HasPassword")
        _NemIdPid = SQLDataReader.GetOrdinal("NemIdPid")
        _DefaultPageId = SQLDataReader.GetOrdinal("DefaultPageId")
        _AccessClient = SQLDataReader.GetOrdinal("AccessClient")
        _AccessPortal = SQLDataReader.GetOrdinal("AccessPortal")
        _AccessMobile = SQLDataReader.GetOrdinal("AccessMobile")
        _AccessRelation = SQLDataReader.GetOrdinal("AccessRelation")
        _PrimaryDepartment = SQLDataReader.GetOrdinal("PrimaryDepartment")
        ' Blocked and Disabled are distinct columns with distinct fields. This class reads each
        ' one as it is and derives neither from the other.
        _Blocked = SQLDataReader.GetOrdinal("Blocked")

        ' Nothing here links TimeLimitedLogin to the two dates. Each of the three columns is
        ' exposed as read.
        _TimeLimitedLogin = SQLDataReader.GetOrdinal("TimeLimitedLogin")
        _LoginFromDate = SQLDataReader.GetOrdinal("LoginFromDate")
        _LoginToDate = SQLDataReader.GetOrdinal("LoginToDate")

        ' Each row carries a single address with its own AddressId. These columns must be present
        ' even for a user with no address, because GetOrdinal checks that a column exists, not
        ' whether its value is NULL.
        _AddressId = SQLDataReader.GetOrdinal("AddressId")
        ' Each address part has its own lookup. A query that returns AddressId but leaves out, for
        ' example, Region still throws at the Region line.
        _Street = SQLDataReader.GetOrdinal("Street")
        _ZipCode = SQLDataReader.GetOrdinal("ZipCode")
        _City = SQLDataReader.GetOrdinal("City")
        _Region = SQLDataReader.GetOrdinal("Region")
        _Country = SQLDataReader.GetOrdinal("Country")

        ' Each row holds one e-mail entry, identified by EmailAddressId.
        _EmailAddressId = SQLDataReader.GetOrdinal("EmailAddressId")
        _Email = SQLDataReader.GetOrdinal("Email")

        ' Each row holds one phone entry, identified by PhoneId.
        _PhoneId = SQLDataReader.GetOrdinal("PhoneId")
        ' Nothing in this class groups rows by UserId. Collecting several addresses, e-mails or
        ' phones of one user is up to the code that walks the rows.
        _PhoneNumber = SQLDataReader.GetOrdinal("PhoneNumber")

        ' The lookups run top to bottom, so a missing name throws at its own line. Every field
        ' after that line, down to _IsDefinedBySetting, stays unassigned for this instance.
        _IsDefinedBySetting = SQLDataReader.GetOrdinal("IsDefinedBySetting")
      End Sub

#Region "Properties"
      ''' <summary>
      ''' Each property reads through the field that GetOrdinal set for its column. A new property
      ''' needs both a field and a lookup there. An Integer field that is never assigned stays 0, so
      ''' the property would read the first column instead.
      ''' </summary>
      Public ReadOnly Property UserId As Integer
        Get
          ' GetInteger receives the cached position, not the column name. Renaming a column
          ' therefore needs a change only in the string passed to GetOrdinal, not in any property.
          Return GetInteger(_UserId)
        End Get
      End Property

      ''' <summary>
      ''' Account and Domain come back as two separate strings, and nothing here joins them into one
      ''' qualified name.
      ''' </summary>
      Public ReadOnly Property Account As String
        Get
          Return GetString(_Account)
        End Get
      End Property

      Public ReadOnly Property Domain As String
        Get
          Return GetString(_Domain)
        End Get
      End Property

      Public ReadOnly Property HomeDirectory As String
        Get
          Return GetString(_HomeDirectory)
        End Get
      End Property

      Public ReadOnly Property FirstName As String
        Get
          Return GetString(_FirstName)
        End Get
      End Property

      Public ReadOnly Property LastName As String
        Get
          Return GetString(_LastName)
        End Get
      End Property

      ''' <summary>
      ''' UserName is read from its own column and is not built from FirstName and LastName. The
      ''' three can differ if the query returns them that way.
      ''' </summary>
      Public ReadOnly Property UserName As String
        Get
          Return GetString(_UserName)
        End Get
      End Property

      Public ReadOnly Property Initials As String
        Get
          Return GetString(_Initials)
        End Get
      End Property

      Public ReadOnly Property Description As String
        Get
          Return GetString(_Description)
        End Get
      End Property

      Public ReadOnly Property WebPage As String
        Get
          Return GetString(_WebPage)
        End Get
      End Property

      Public ReadOnly Property Title As String
        Get
          Return GetString(_Title)
        End Get
      End Property

      Public ReadOnly Property Department As String
        Get
          Return GetString(_Department)
        End Get
      End Property

      Public ReadOnly Property Company As String
        Get
          Return GetString(_Company)
        End Get
      End Property

      ''' <summary>
      ''' Manager is read as an Integer, unlike the text columns for title, department and company
      ''' above it.
      ''' </summary>
      Public ReadOnly Property Manager As Integer
        Get
          Return GetInteger(_Manager)
        End Get
      End Property

      ''' <summary>
      ''' Among the columns up to Blocked, Touched is the only one read as a DateTime. LoginFromDate
      ''' and LoginToDate are the other two DateTime reads in this class.
      ''' </summary>
      Public ReadOnly Property Touched As DateTime
        Get
          Return GetDateTime(_Touched)
        End Get
      End Property

      Public ReadOnly Property Language As Integer
        Get
          Return GetInteger(_Language)
        End Get
      End Property

      Public ReadOnly Property DefaultDocumentStoreId As Integer
        Get
          Return GetInteger(_DefaultDocumentStoreId)
        End Get
      End Property

      Public ReadOnly Property SynchronizeSource As Integer
        Get
          ' SynchronizeSource is returned as a raw Integer. This class maps it to no enumeration
          ' and checks no range.
          Return GetInteger(_SynchronizeSource)
        End Get
      End Property

      Public ReadOnly Property SynchronizeFlag As Integer
        Get
          Return GetInteger(_SynchronizeFlag)
        End Get
      End Property

      Public ReadOnly Property Sid As String
        Get
          Return GetString(_Sid)
        End Get
      End Property

      Public ReadOnly Property DistinguishedName As String
        Get
          Return GetString(_DistinguishedName)
        End Get
      End Property

      Public ReadOnly Property Disabled As Boolean
        Get
          ' Disabled goes through GetBoolean with its own cached position, as does each of the
          ' other Boolean columns in this class.
          Return GetBoolean(_Disabled)
        End Get
      End Property

      Public ReadOnly Property Office As String
        Get
          Return GetString(_Office)
        End Get
      End Property

      Public ReadOnly Property CustomData As String
        Get
          Return GetString(_CustomData)
        End Get
      End Property

      Public ReadOnly Property Hidden As Boolean
        Get
          ' No code here skips a row because Hidden is True. The value is returned for callers to
          ' act on.
          Return GetBoolean(_Hidden)
        End Get
      End Property

      ''' <summary>
      ''' HomeDirFixed is read as a String, not as a Boolean.
      ''' </summary>
      Public ReadOnly Property HomeDirFixed As String
        Get
          Return GetString(_HomeDirFixed)
        End Get
      End Property

      Public ReadOnly Property UserType As Integer
        Get
          ' UserType is an Integer code returned as read, and nothing here limits it to a set of
          ' known values.
          Return GetInteger(_UserType)
        End Get
      End Property

      Public ReadOnly Property HasPassword As Boolean
        Get
          Return GetBoolean(_HasPassword)
        End Get
      End Property

      Public ReadOnly Property NemIdPid As String
        Get
          ' NemIdPid is returned as text from its column, and this class does not check its
          ' format.
          Return GetString(_NemIdPid)
        End Get
      End Property

      Public ReadOnly Property DefaultPageId As Integer
        Get
          Return GetInteger(_DefaultPageId)
        End Get
      End Property

      Public ReadOnly Property AccessClient As Boolean
        Get
          Return GetBoolean(_AccessClient)
        End Get
      End Property

      Public ReadOnly Property AccessPortal As Boolean
        Get
          Return GetBoolean(_AccessPortal)
        End Get
      End Property

      Public ReadOnly Property AccessMobile As Boolean
        Get
          Return GetBoolean(_AccessMobile)
        End Get
      End Property

      ''' <summary>
      ''' Unlike AccessClient, AccessPortal and AccessMobile, AccessRelation is read as an Integer,
      ''' so it cannot be tested like the other three Access values.
      ''' </summary>
      Public ReadOnly Property AccessRelation As Integer
        Get
          Return GetInteger(_AccessRelation)
        End Get
      End Property

      Public ReadOnly Property PrimaryDepartment As Integer
        Get
          ' PrimaryDepartment is read as an Integer while Department above is a String. They are
          ' separate columns and are not cross-checked here.
          Return GetInteger(_PrimaryDepartment)
        End Get
      End Property

      Public ReadOnly Property Blocked As Boolean
        Get
          Return GetBoolean(_Blocked)
        End Get
      End Property

      Public ReadOnly Property TimeLimitedLogin As Boolean
        Get
          Return GetBoolean(_TimeLimitedLogin)
        End Get
      End Property

      ''' <summary>
      ''' LoginFromDate and LoginToDate are plain DateTime values. This class does not compare them
      ''' with each other or with the current time.
      ''' </summary>
      Public ReadOnly Property LoginFromDate As DateTime
        Get
          Return GetDateTime(_LoginFromDate)
        End Get
      End Property

      Public ReadOnly Property LoginToDate As DateTime
        Get
          Return GetDateTime(_LoginToDate)
        End Get
      End Property

      Public ReadOnly Property AddressId As Integer
        Get
          ' AddressId, EmailAddressId and PhoneId are Integer reads next to UserId. One UserId can
          ' appear with different entry ids on different rows.
          Return GetInteger(_AddressId)
        End Get
      End Property

      Public ReadOnly Property Street As String
        Get
          ' Street through Country are each read as separate text values. This class does not
          ' combine them into a formatted address.
          Return GetString(_Street)
        End Get
      End Property

      Public ReadOnly Property ZipCode As String
        Get
          Return GetString(_ZipCode)
        End Get
      End Property

      Public ReadOnly Property City As String
        Get
          Return GetString(_City)
        End Get
      End Property

      Public ReadOnly Property Region As String
        Get
          Return GetString(_Region)
        End Get
      End Property

      Public ReadOnly Property Country As String
        Get
          Return GetString(_Country)
        End Get
      End Property

      Public ReadOnly Property EmailAddressId As Integer
        Get
          Return GetInteger(_EmailAddressId)
        End Get
      End Property

      Public ReadOnly Property Email As String
        Get
          Return GetString(_Email)
        End Get
      End Property

      Public ReadOnly Property PhoneId As Integer
        Get
          Return GetInteger(_PhoneId)
        End Get
      End Property

      Public ReadOnly Property PhoneNumber As String
        Get
          ' PhoneNumber is returned as a String, so whatever formatting the stored value has
          ' reaches the caller unchanged by this class.
          Return GetString(_PhoneNumber)
        End Get
      End Property

      Public ReadOnly Property IsDefinedBySetting As Boolean
        Get
          ' IsDefinedBySetting is the last column looked up here and in both group readers. It is
          ' read as a Boolean like the access flags.
          Return GetBoolean(_IsDefinedBySetting)
        End Get
      End Property

#End Region

    End Class
#End Region

#Region "SelectByGroupId"
    ''' <summary>
    ''' selectData procedure
    ''' </summary>
    Private Class SelectByGroupId
      Inherits Provider.StoredProcedureWrapperBase

#Region "Member variables"

      ' private variables
      Private _UserId As Integer
      ''' <summary>
      ''' Each field holds a column position, not a value. All of them start at 0 until GetOrdinal
      ''' fills them.
      ''' </summary>
      Private _GroupId As Integer
      ''' <summary>
      ''' These positions belong to SelectByGroupId alone. SelectUsersByGroupId declares its own
      ''' set, so filling one class's fields leaves the other's untouched.
      ''' </summary>
      Private _SynchronizeFlag As Integer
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
      Private _Sid As Integer
      Private _DistinguishedName As Integer
      Private _Disabled As Integer
      Private _Office As Integer
      Private _Hidden As Integer
      Private _HomeDirFixed As Integer
      Private _UserType As Integer
      Private _HasPassword As Integer
      Private _NemIdPid As Integer
      Private _DefaultPageId As Integer
      ''' <summary>
      ''' _CustomData is declared after _DefaultPageId, matching its lookup order here. Neither
      ''' declaration order nor lookup order affects the positions stored.
      ''' </summary>
      Private _CustomData As Integer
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
#End Region

      ''' <summary>
      ''' The reader's result set must contain GroupId as well as the user columns, because
      ''' GetOrdinal looks it up. A user query without that column makes GetOrdinal throw.
      ''' </summary>
      Public Sub New(dataReader As Microsoft.Data.SqlClient.SqlDataReader)
        ' The constructor only forwards the reader to StoredProcedureWrapperBase and adds no state
        ' of its own. Every position field here holds 0 until GetOrdinal assigns it.
        MyBase.New(dataReader)
      End Sub

      ''' <summary>
      ''' This reads the same user columns as UserLoadHidden, plus GroupId. A column added to the
      ''' query is exposed only once it is looked up here and given a field and a property.
      ''' </summary>
      Protected Overrides Sub GetOrdinal()
        ' If UserId is the third column of this result set, _UserId becomes 2 and the UserId
        ' property then passes 2 to GetInteger.
        _UserId = SQLDataReader.GetOrdinal("UserId")
        ' Of the three readers, only this one requires the exact name GroupId. UserLoadHidden does
        ' not look it up, and SelectUsersByGroupId spells it groupId.
        _GroupId = SQLDataReader.GetOrdinal("GroupId")
        ' SynchronizeFlag is looked up right after GroupId here rather than after
        ' SynchronizeSource. Each lookup is by name, so this order yields the same positions.
        _SynchronizeFlag = SQLDataReader.GetOrdinal("SynchronizeFlag")
        _Account = SQLDataReader.GetOrdinal("Account")
        _Domain = SQLDataReader.GetOrdinal("Domain")
        _HomeDirectory = SQLDataReader.GetOrdinal("HomeDirectory")
        _FirstName = SQLDataReader.GetOrdinal("FirstName")
        _LastName = SQLDataReader.GetOrdinal("LastName")
        _UserName = SQLDataReader.GetOrdinal("UserName")
        _Initials = SQLDataReader.GetOrdinal("Initials")
        _Description = SQLDataReader.GetOrdinal("Description")
        _WebPage = SQLDataReader.GetOrdinal("WebPage")
        _Title = SQLDataReader.GetOrdinal("Title")
        _Department = SQLDataReader.GetOrdinal("Department")
        _Company = SQLDataReader.GetOrdinal("Company")
        _Manager = SQLDataReader.GetOrdinal("Manager")
        _Touched = SQLDataReader.GetOrdinal("Touched")
        _Language = SQLDataReader.GetOrdinal("Language")
        _DefaultDocumentStoreId = SQLDataReader.GetOrdinal("DefaultDocumentStoreId")
        _SynchronizeSource = SQLDataReader.GetOrdinal("SynchronizeSource")
        _Sid = SQLDataReader.GetOrdinal("Sid")
        _DistinguishedName = SQLDataReader.GetOrdinal("DistinguishedName")
        _Disabled = SQLDataReader.GetOrdinal("Disabled")
        _Office = SQLDataReader.GetOrdinal("Office")

        ' These groups mirror UserLoadHidden. For both readers to expose a new column, each class
        ' needs its own lookup, field and property.
        _Hidden = SQLDataReader.GetOrdinal("Hidden")
        _HomeDirFixed = SQLDataReader.GetOrdinal("HomeDirFixed")
        _UserType = SQLDataReader.GetOrdinal("UserType")
        _HasPassword = SQLDataReader.GetOrdinal("HasPassword")
        _NemIdPid = SQLDataReader.GetOrdinal("NemIdPid")
        _DefaultPageId = SQLDataReader.GetOrdinal("DefaultPageId")
        ' CustomData is looked up after DefaultPageId here. A result set without it throws at this
        ' line, like any other missing name.
        _CustomData = SQLDataReader.GetOrdinal("CustomData")
        _AccessClient = SQLDataReader.GetOrdinal("AccessClient")
        _AccessPortal = SQLDataReader.GetOrdinal("AccessPortal")
        _AccessMobile = SQLDataReader.GetOrdinal("AccessMobile")
        _AccessRelation = SQLDataReader.GetOrdinal("AccessRelation")
        _PrimaryDepartment = SQLDataReader.GetOrdinal("PrimaryDepartment")
        _Blocked = SQLDataReader.GetOrdinal("Blocked")

        ' The login columns are looked up as in UserLoadHidden, and this reader likewise leaves
        ' their meaning to its callers.
        _TimeLimitedLogin = SQLDataReader.GetOrdinal("TimeLimitedLogin")
        _LoginFromDate = SQLDataReader.GetOrdinal("LoginFromDate")
        _LoginToDate = SQLDataReader.GetOrdinal("LoginToDate")

        ' All six address columns must exist here too. A group query that omits address data fails
        ' in GetOrdinal instead of yielding empty values.
        _AddressId = SQLDataReader.GetOrdinal("AddressId")
        _Street = SQLDataReader.GetOrdinal("Street")
        _ZipCode = SQLDataReader.GetOrdinal("ZipCode")
        _City = SQLDataReader.GetOrdinal("City")
        _Region = SQLDataReader.GetOrdinal("Region")
        _Country = SQLDataReader.GetOrdinal("Country")

        ' Even a row with no e-mail needs the EmailAddressId and Email columns present, because
        ' the lookup checks names, not values.
        _EmailAddressId = SQLDataReader.GetOrdinal("EmailAddressId")
        _Email = SQLDataReader.GetOrdinal("Email")

        _PhoneId = SQLDataReader.GetOrdinal("PhoneId")
        _PhoneNumber = SQLDataReader.GetOrdinal("PhoneNumber")

        _IsDefinedBySetting = SQLDataReader.GetOrdinal("IsDefinedBySetting")

      End Sub

#Region "Properties"
      ''' <summary>
      ''' As in UserLoadHidden, each property reads by the cached position. A property whose column
      ''' is not looked up in GetOrdinal reads column 0.
      ''' </summary>
      Public ReadOnly Property UserId As Integer
        Get
          Return GetInteger(_UserId)
        End Get
      End Property

      ''' <summary>
      ''' GroupId is the only column this reader adds to the user columns read by UserLoadHidden.
      ''' </summary>
      Public ReadOnly Property GroupId As Integer
        Get
          Return GetInteger(_GroupId)
        End Get
      End Property

      Public ReadOnly Property SynchronizeFlag As Integer
        Get
          Return GetInteger(_SynchronizeFlag)
        End Get
      End Property

      Public ReadOnly Property Account As String
        Get
          Return GetString(_Account)
        End Get
      End Property

      Public ReadOnly Property Domain As String
        Get
          Return GetString(_Domain)
        End Get
      End Property

      Public ReadOnly Property HomeDirectory As String
        Get
          Return GetString(_HomeDirectory)
        End Get
      End Property

      Public ReadOnly Property FirstName As String
        Get
          Return GetString(_FirstName)
        End Get
      End Property

      Public ReadOnly Property LastName As String
        Get
          Return GetString(_LastName)
        End Get
      End Property

      Public ReadOnly Property UserName As String
        Get
          Return GetString(_UserName)
        End Get
      End Property

      Public ReadOnly Property Initials As String
        Get
          Return GetString(_Initials)
        End Get
      End Property

      Public ReadOnly Property Description As String
        Get
          Return GetString(_Description)
        End Get
      End Property

      Public ReadOnly Property WebPage As String
        Get
          Return GetString(_WebPage)
        End Get
      End Property

      Public ReadOnly Property Title As String
        Get
          Return GetString(_Title)
        End Get
      End Property

      Public ReadOnly Property Department As String
        Get
          Return GetString(_Department)
        End Get
      End Property

      Public ReadOnly Property Company As String
        Get
          Return GetString(_Company)
        End Get
      End Property

      Public ReadOnly Property Manager As Integer
        Get
          ' Manager is read as an Integer here as well, so both readers give callers the same type
          ' for it.
          Return GetInteger(_Manager)
        End Get
      End Property

      Public ReadOnly Property Touched As DateTime
        Get
          ' Touched is read through GetDateTime with this reader's own cached position, which may
          ' differ from the position in UserLoadHidden's result set.
          Return GetDateTime(_Touched)
        End Get
      End Property

      Public ReadOnly Property Language As Integer
        Get
          Return GetInteger(_Language)
        End Get
      End Property

      Public ReadOnly Property DefaultDocumentStoreId As Integer
        Get
          Return GetInteger(_DefaultDocumentStoreId)
        End Get
      End Property

      Public ReadOnly Property SynchronizeSource As Integer
        Get
          Return GetInteger(_SynchronizeSource)
        End Get
      End Property

      Public ReadOnly Property Sid As String
        Get
          Return GetString(_Sid)
        End Get
      End Property

      Public ReadOnly Property DistinguishedName As String
        Get
          Return GetString(_DistinguishedName)
        End Get
      End Property

      Public ReadOnly Property Disabled As Boolean
        Get
          Return GetBoolean(_Disabled)
        End Get
      End Property

      Public ReadOnly Property Office As String
        Get
          Return GetString(_Office)
        End Get
      End Property

      Public ReadOnly Property Hidden As Boolean
        Get
          ' Hidden is returned per row as read. This reader does not drop rows whose Hidden value
          ' is True.
          Return GetBoolean(_Hidden)
        End Get
      End Property

      Public ReadOnly Property HomeDirFixed As String
        Get
          ' HomeDirFixed is a String here too, matching UserLoadHidden, so code that handles both
          ' readers can treat it the same way.
          Return GetString(_HomeDirFixed)
        End Get
      End Property

      Public ReadOnly Property UserType As Integer
        Get
          Return GetInteger(_UserType)
        End Get
      End Property

      Public ReadOnly Property HasPassword As Boolean
        Get
          Return GetBoolean(_HasPassword)
        End Get
      End Property

      Public ReadOnly Property NemIdPid As String
        Get
          Return GetString(_NemIdPid)
        End Get
      End Property

      Public ReadOnly Property DefaultPageId As Integer
        Get
          Return GetInteger(_DefaultPageId)
        End Get
      End Property

      Public ReadOnly Property CustomData As String
        Get
          Return GetString(_CustomData)
        End Get
      End Property

      Public ReadOnly Property AccessClient As Boolean
        Get
          Return GetBoolean(_AccessClient)
        End Get
      End Property

      Public ReadOnly Property AccessPortal As Boolean
        Get
          Return GetBoolean(_AccessPortal)
        End Get
      End Property

      Public ReadOnly Property AccessMobile As Boolean
        Get
          Return GetBoolean(_AccessMobile)
        End Get
      End Property

      Public ReadOnly Property AccessRelation As Integer
        Get
          ' AccessRelation is read as an Integer in this reader as well, next to three Boolean
          ' access flags.
          Return GetInteger(_AccessRelation)
        End Get
      End Property

      Public ReadOnly Property PrimaryDepartment As Integer
        Get
          Return GetInteger(_PrimaryDepartment)
        End Get
      End Property

      Public ReadOnly Property Blocked As Boolean
        Get
          Return GetBoolean(_Blocked)
        End Get
      End Property

      Public ReadOnly Property TimeLimitedLogin As Boolean
        Get
          ' TimeLimitedLogin is a plain Boolean. This reader does not decide whether LoginFromDate
          ' and LoginToDate apply.
          Return GetBoolean(_TimeLimitedLogin)
        End Get
      End Property

      Public ReadOnly Property LoginFromDate As DateTime
        Get
          Return GetDateTime(_LoginFromDate)
        End Get
      End Property

      Public ReadOnly Property LoginToDate As DateTime
        Get
          Return GetDateTime(_LoginToDate)
        End Get
      End Property

      Public ReadOnly Property AddressId As Integer
        Get
          ' AddressId identifies the address entry on the current row. It is distinct from UserId
          ' and GroupId and is read as its own Integer.
          Return GetInteger(_AddressId)
        End Get
      End Property

      Public ReadOnly Property Street As String
        Get
          Return GetString(_Street)
        End Get
      End Property

      Public ReadOnly Property ZipCode As String
        Get
          Return GetString(_ZipCode)
        End Get
      End Property

      Public ReadOnly Property City As String
        Get
          Return GetString(_City)
        End Get
      End Property

      Public ReadOnly Property Region As String
        Get
          Return GetString(_Region)
        End Get
      End Property

      Public ReadOnly Property Country As String
        Get
          Return GetString(_Country)
        End Get
      End Property

      Public ReadOnly Property EmailAddressId As Integer
        Get
          Return GetInteger(_EmailAddressId)
        End Get
      End Property

      Public ReadOnly Property Email As String
        Get
          ' Email is returned as the text stored for the row's e-mail entry, without any format
          ' check in this class.
          Return GetString(_Email)
        End Get
      End Property

      Public ReadOnly Property PhoneId As Integer
        Get
          Return GetInteger(_PhoneId)
        End Get
      End Property

      Public ReadOnly Property PhoneNumber As String
        Get
          Return GetString(_PhoneNumber)
        End Get
      End Property

      Public ReadOnly Property IsDefinedBySetting As Boolean
        Get
          ' IsDefinedBySetting is the last property of SelectByGroupId and reads the last position
          ' filled in its GetOrdinal.
          Return GetBoolean(_IsDefinedBySetting)
        End Get
      End Property

#End Region

    End Class
#End Region

    Partial Private Class SelectUsersByGroupId
      Inherits Provider.StoredProcedureWrapperBase

#Region "Member variables"

      ' private variables
      Private _UserId As Integer
      ''' <summary>
      ''' Fields hold column positions filled by GetOrdinal. _groupId differs from _GroupId in the
      ''' other class only by letter case, which Visual Basic ignores in identifiers.
      ''' </summary>
      Private _Account As Integer
      ''' <summary>
      ''' _Account through _Office are declared in the same order as their lookups in GetOrdinal
      ''' below. Each field is private to this class.
      ''' </summary>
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
      ''' _groupId sits between _Office and _Hidden, as its lookup does. Under Visual Basic's case
      ''' rules, a second field named _GroupId could not be declared beside it in this class.
      ''' </summary>
      Private _groupId As Integer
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

#End Region

      ''' <summary>
      ''' The result set must contain every column looked up in GetOrdinal. This includes groupId
      ''' and the access, login, address, e-mail and phone columns.
      ''' </summary>
      Public Sub New(dataReader As Microsoft.Data.SqlClient.SqlDataReader)
        ' The reader is handed to the base class unchanged. As in SelectByGroupId, the fields stay
        ' 0 until GetOrdinal fills them.
        MyBase.New(dataReader)
      End Sub

      ''' <summary>
      ''' The order of the lookups has no effect. A missing name throws here before any row value is
      ''' read.
      ''' </summary>
      Protected Overrides Sub GetOrdinal()
        ' Positions come from this reader's own result set, so one name can map to different
        ' numbers in different readers. For example, UserId may be 0 here but 1 in SelectByGroupId
        ' if that query lists GroupId first.
        _UserId = SQLDataReader.GetOrdinal("UserId")
        _Account = SQLDataReader.GetOrdinal("Account")
        _Domain = SQLDataReader.GetOrdinal("Domain")
        _HomeDirectory = SQLDataReader.GetOrdinal("HomeDirectory")
        _FirstName = SQLDataReader.GetOrdinal("FirstName")
        _LastName = SQLDataReader.GetOrdinal("LastName")
        _UserName = SQLDataReader.GetOrdinal("UserName")
        _Initials = SQLDataReader.GetOrdinal("Initials")
        _Description = SQLDataReader.GetOrdinal("Description")
        _WebPage = SQLDataReader.GetOrdinal("WebPage")
        _Title = SQLDataReader.GetOrdinal("Title")
        _Department = SQLDataReader.GetOrdinal("Department")
        _Company = SQLDataReader.GetOrdinal("Company")
        _Manager = SQLDataReader.GetOrdinal("Manager")
        _Touched = SQLDataReader.GetOrdinal("Touched")
        _Language = SQLDataReader.GetOrdinal("Language")
        _DefaultDocumentStoreId = SQLDataReader.GetOrdinal("DefaultDocumentStoreId")

        _SynchronizeSource = SQLDataReader.GetOrdinal("SynchronizeSource")
        _SynchronizeFlag = SQLDataReader.GetOrdinal("SynchronizeFlag")
        _Sid = SQLDataReader.GetOrdinal("Sid")
        _DistinguishedName = SQLDataReader.GetOrdinal("DistinguishedName")
        _Disabled = SQLDataReader.GetOrdinal("Disabled")
        _Office = SQLDataReader.GetOrdinal("Office")
        ' SqlDataReader.GetOrdinal tries an exact match first and then a case-insensitive one, so
        ' "groupId" also finds a column named GroupId.
        _groupId = SQLDataReader.GetOrdinal("groupId")
        ' Hidden and the columns after it are looked up after groupId. A missing name among them
        ' throws just as one above would.
        _Hidden = SQLDataReader.GetOrdinal("Hidden")
        _HomeDirFixed = SQLDataReader.GetOrdinal("HomeDirFixed")
        _UserType = SQLDataReader.GetOrdinal("UserType")
        _HasPassword = SQLDataReader.GetOrdinal("HasPassword")
        _NemIdPid = SQLDataReader.GetOrdinal("NemIdPid")
        _DefaultPageId = SQLDataReader.GetOrdinal("DefaultPageId")
        _AccessClient = SQLDataReader.GetOrdinal("AccessClient")
        _AccessPortal = SQLDataReader.GetOrdinal("AccessPortal")
        _AccessMobile = SQLDataReader.GetOrdinal("AccessMobile")
        _AccessRelation = SQLDataReader.GetOrdinal("AccessRelation")
        _PrimaryDepartment = SQLDataReader.GetOrdinal("PrimaryDepartment")
        _Blocked = SQLDataReader.GetOrdinal("Blocked")

        ' The three login columns are required here as well, with the same names as in the other
        ' two readers.
        _TimeLimitedLogin = SQLDataReader.GetOrdinal("TimeLimitedLogin")
        _LoginFromDate = SQLDataReader.GetOrdinal("LoginFromDate")
        _LoginToDate = SQLDataReader.GetOrdinal("LoginToDate")

        ' The address columns must all be present in this result set too, even for rows whose
        ' address values are NULL.
        _AddressId = SQLDataReader.GetOrdinal("AddressId")
        _Street = SQLDataReader.GetOrdinal("Street")
        _ZipCode = SQLDataReader.GetOrdinal("ZipCode")
        _City = SQLDataReader.GetOrdinal("City")
        _Region = SQLDataReader.GetOrdinal("Region")
        _Country = SQLDataReader.GetOrdinal("Country")

        ' E-mail and phone columns follow the same rule: each name must exist in the result set
        ' for GetOrdinal to finish.
        _EmailAddressId = SQLDataReader.GetOrdinal("EmailAddressId")
        _Email = SQLDataReader.GetOrdinal("Email")

        _PhoneId = SQLDataReader.GetOrdinal("PhoneId")
        _PhoneNumber = SQLDataReader.GetOrdinal("PhoneNumber")

        _IsDefinedBySetting = SQLDataReader.GetOrdinal("IsDefinedBySetting")

      End Sub

#Region "Properties"
      ''' <summary>
      ''' Reads go through the positions cached in GetOrdinal. A property added here needs its
      ''' column looked up there, or it reads column 0.
      ''' </summary>
      Public ReadOnly Property UserId As Integer
        Get
          Return GetInteger(_UserId)
        End Get
      End Property

      Public ReadOnly Property Account As String
        Get
          ' Account is read through GetString with the position stored for "Account" in this
          ' class's GetOrdinal.
          Return GetString(_Account)
        End Get
      End Property

      Public ReadOnly Property Domain As String
        Get
          Return GetString(_Domain)
        End Get
      End Property

      Public ReadOnly Property HomeDirectory As String
        Get
          Return GetString(_HomeDirectory)
        End Get
      End Property

      Public ReadOnly Property FirstName As String
        Get
          Return GetString(_FirstName)
        End Get
      End Property

      Public ReadOnly Property LastName As String
        Get
          Return GetString(_LastName)
        End Get
      End Property

      Public ReadOnly Property UserName As String
        Get
          Return GetString(_UserName)
        End Get
      End Property

      Public ReadOnly Property Initials As String
        Get
          Return GetString(_Initials)
        End Get
      End Property

      Public ReadOnly Property Description As String
        Get
          Return GetString(_Description)
        End Get
      End Property

      Public ReadOnly Property WebPage As String
        Get
          Return GetString(_WebPage)
        End Get
      End Property

      Public ReadOnly Property Title As String
        Get
          Return GetString(_Title)
        End Get
      End Property

      Public ReadOnly Property Department As String
        Get
          Return GetString(_Department)
        End Get
      End Property

      Public ReadOnly Property Company As String
        Get
          Return GetString(_Company)
        End Get
      End Property

      Public ReadOnly Property Manager As Integer
        Get
          ' Manager is an Integer in this reader too, so all three readers agree on its type.
          Return GetInteger(_Manager)
        End Get
      End Property

      Public ReadOnly Property Touched As DateTime
        Get
          Return GetDateTime(_Touched)
        End Get
      End Property

      Public ReadOnly Property Language As Integer
        Get
          Return GetInteger(_Language)
        End Get
      End Property

      Public ReadOnly Property DefaultDocumentStoreId As Integer
        Get
          Return GetInteger(_DefaultDocumentStoreId)
        End Get
      End Property

      Public ReadOnly Property SynchronizeSource As Integer
        Get
          Return GetInteger(_SynchronizeSource)
        End Get
      End Property

      Public ReadOnly Property SynchronizeFlag As Integer
        Get
          Return GetInteger(_SynchronizeFlag)
        End Get
      End Property

      Public ReadOnly Property Sid As String
        Get
          Return GetString(_Sid)
        End Get
      End Property

      Public ReadOnly Property DistinguishedName As String
        Get
          Return GetString(_DistinguishedName)
        End Get
      End Property

      Public ReadOnly Property Disabled As Boolean
        Get
          ' Disabled is returned as a Boolean from its cached position, with no link to Blocked or
          ' Hidden in this class.
          Return GetBoolean(_Disabled)
        End Get
      End Property

      Public ReadOnly Property Office As String
        Get
          Return GetString(_Office)
        End Get
      End Property

      ''' <summary>
      ''' Reads the column that GetOrdinal found under the lower-case spelling "groupId".
      ''' </summary>
      Public ReadOnly Property groupId As Integer
        Get
          ' Visual Basic callers may write GroupId or groupId, and both bind to this property.
          Return GetInteger(_groupId)
        End Get
      End Property

      Public ReadOnly Property Hidden As Boolean
        Get
          Return GetBoolean(_Hidden)
        End Get
      End Property

      Public ReadOnly Property HomeDirFixed As String
        Get
          ' HomeDirFixed is read as a String here as in the other two readers.
          Return GetString(_HomeDirFixed)
        End Get
      End Property

      Public ReadOnly Property UserType As Integer
        Get
          Return GetInteger(_UserType)
        End Get
      End Property

      Public ReadOnly Property HasPassword As Boolean
        Get
          Return GetBoolean(_HasPassword)
        End Get
      End Property

      Public ReadOnly Property NemIdPid As String
        Get
          Return GetString(_NemIdPid)
        End Get
      End Property

      Public ReadOnly Property DefaultPageId As Integer
        Get
          Return GetInteger(_DefaultPageId)
        End Get
      End Property

      Public ReadOnly Property AccessClient As Boolean
        Get
          ' AccessClient is read through GetBoolean with the position stored by GetOrdinal, like
          ' the other Boolean columns of this class.
          Return GetBoolean(_AccessClient)
        End Get
      End Property

#End Region

    End Class

  End Class
End Namespace

' Maps rows of user-related stored procedure results onto typed read-only properties, using one
' nested wrapper class per result shape. Each wrapper hands its SqlDataReader to
' Provider.StoredProcedureWrapperBase and resolves column positions by name in a GetOrdinal
' override, storing them in integer fields. Each property then reads the current row at its stored
' position through a typed GartaNiaDB getter: GetInteger, GetString, GetDateTime or GetBoolean.
' Ordinals must be resolved before any property is read, because an unset Integer field stays 0
' and would point every property at the first column. Two properties cast the integer they read to
' an enum with CType.
Imports System.Security.Cryptography

Imports GartaNia.Fundamentals.Model.Interfaces
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Exceptions
Imports GartaNia.Fundamentals.Extensions

Namespace Model.Providers.Database
  Partial Public Class [User]
    Inherits GartaNia.Fundamentals.Model.Providers.Users.User

#Region " Public Method Overrides "
#Region " Load, Save, Delete Methods, etc. "
    Partial Private Class User_GetDistributionArchiveLocation
      Inherits Provider.StoredProcedureWrapperBase



      ''' <summary>
      ''' Each property in this wrapper reads one column of the row the reader is currently on, at
      ''' the position held in its underscore-prefixed backing field. The property's type comes only
      ''' from the GartaNiaDB getter it calls, so changing a getter changes what callers receive.
      ''' </summary>
      Public ReadOnly Property CreatedBy() As Integer
        Get
          ' CreatedBy and CreatedBy_Name are read from two separate columns of the same row. They
          ' describe the same record only if the reader is not advanced between the two reads.
          Return GartaNiaDB.GetInteger(_CreatedBy)
        End Get
      End Property


      ''' <summary>
      ''' Returned as the string the getter produces, with no trimming or formatting here. Any
      ''' display rules for the creator's name belong to the caller.
      ''' </summary>
      Public ReadOnly Property CreatedBy_Name() As String
        Get
          Return GartaNiaDB.GetString(_CreatedBy_Name)
        End Get
      End Property


      ''' <summary>
      ''' Read with GetDateTime, so the property is a Date value type. How a database null in this
      ''' column is represented depends entirely on GartaNiaDB.GetDateTime.
      ''' </summary>
      Public ReadOnly Property LastEdited() As Date
        Get
          Return GartaNiaDB.GetDateTime(_LastEdited)
        End Get
      End Property


      ''' <summary>
      ''' Paired with LastEditedBy_Name. As with the CreatedBy pair, both values come from the
      ''' current row and should be read without advancing the reader in between.
      ''' </summary>
      Public ReadOnly Property LastEditedBy() As Integer
        Get
          Return GartaNiaDB.GetInteger(_LastEditedBy)
        End Get
      End Property


      Public ReadOnly Property LastEditedBy_Name() As String
        Get
          Return GartaNiaDB.GetString(_LastEditedBy_Name)
        End Get
      End Property


      ''' <summary>
      ''' IsLockedBy is read as an Integer, while Locked further down is read as a Boolean. The two
      ''' are separate columns, and neither property derives from the other.
      ''' </summary>
      Public ReadOnly Property IsLockedBy() As Integer
        Get
          Return GartaNiaDB.GetInteger(_IsLockedBy)
        End Get
      End Property


      ''' <summary>
      ''' CustomData and SearchData are passed through as raw strings. Any structure inside them is
      ''' parsed by callers, not by this wrapper.
      ''' </summary>
      Public ReadOnly Property CustomData() As String
        Get
          Return GartaNiaDB.GetString(_CustomData)
        End Get
      End Property


      Public ReadOnly Property SearchData() As String
        Get
          Return GartaNiaDB.GetString(_SearchData)
        End Get
      End Property


      Public ReadOnly Property Description() As String
        Get
          Return GartaNiaDB.GetString(_Description)
        End Get
      End Property
      Public ReadOnly Property Number() As String
        Get
          Return GartaNiaDB.GetString(_Number)
        End Get
      End Property
      ''' <summary>
      ''' EncryptContractId is exposed as a plain Integer with no lookup. Resolving it to an object
      ''' is left to the caller.
      ''' </summary>
      Public ReadOnly Property EncryptContractId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_EncryptContractId)
        End Get
      End Property
      Public ReadOnly Property Responsible() As Integer
        Get
          Return GartaNiaDB.GetInteger(_Responsible)
        End Get
      End Property
      ''' <summary>
      ''' Status is returned as a raw Integer rather than an enum. Comparisons against named states
      ''' happen outside this class, unlike AutomaticDiscardingState and PermissionRootTableId
      ''' below, which are cast here.
      ''' </summary>
      Public ReadOnly Property Status() As Integer
        Get
          Return GartaNiaDB.GetInteger(_Status)
        End Get
      End Property
      ''' <summary>
      ''' StatusChanged, StatusChangedBy and StatusChangedBy_Name are three columns from the same
      ''' row. They stay consistent with Status only while the reader stays on that row.
      ''' </summary>
      Public ReadOnly Property StatusChanged() As Date
        Get
          Return GartaNiaDB.GetDateTime(_StatusChanged)
        End Get
      End Property
      Public ReadOnly Property StatusChangedBy() As Integer
        Get
          Return GartaNiaDB.GetInteger(_StatusChangedBy)
        End Get
      End Property
      Public ReadOnly Property StatusChangedBy_Name() As String
        Get
          Return GartaNiaDB.GetString(_StatusChangedBy_Name)
        End Get
      End Property
      Public ReadOnly Property ColumnView() As Integer
        Get
          Return GartaNiaDB.GetInteger(_ColumnView)
        End Get
      End Property
      Public ReadOnly Property DocumentCount() As Integer
        Get
          Return GartaNiaDB.GetInteger(_DocumentCount)
        End Get
      End Property
      ''' <summary>
      ''' IsOffline and FullOffline are read as Integer, while HasShortcut, HasWebPage and similar
      ''' flags use GetBoolean. Switching a getter would change the public type seen by every
      ''' caller.
      ''' </summary>
      Public ReadOnly Property IsOffline() As Integer
        Get
          Return GartaNiaDB.GetInteger(_IsOffline)
        End Get
      End Property
      Public ReadOnly Property SynchronizeSource() As Integer
        Get
          Return GartaNiaDB.GetInteger(_SynchronizeSource)
        End Get
      End Property
      Public ReadOnly Property SynchronizeIdentifier() As String
        Get
          Return GartaNiaDB.GetString(_SynchronizeIdentifier)
        End Get
      End Property
      Public ReadOnly Property FullOffline() As Integer
        Get
          Return GartaNiaDB.GetInteger(_FullOffline)
        End Get
      End Property
      ''' <summary>
      ''' GetBoolean turns the column into a Boolean. Callers receive True or False, never the
      ''' underlying stored value.
      ''' </summary>
      Public ReadOnly Property HasShortcut() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_HasShortcut)
        End Get
      End Property
      Public ReadOnly Property ArchivingAction() As Integer
        Get
          Return GartaNiaDB.GetInteger(_ArchivingAction)
        End Get
      End Property
      Public ReadOnly Property HasWebPage() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_HasWebPage)
        End Get
      End Property
      Public ReadOnly Property AutomaticDiscardingCodeId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_AutomaticDiscardingCodeId)
        End Get
      End Property
      ''' <summary>
      ''' CType from Integer to an enum performs no range check. For example, if the column holds 7
      ''' and DiscardingState has no member with value 7, the property still returns
      ''' (DiscardingState)7 without error.
      ''' </summary>
      Public ReadOnly Property AutomaticDiscardingState() As DiscardingState
        Get
          Return CType(GartaNiaDB.GetInteger(_AutomaticDiscardingState), DiscardingState)
        End Get
      End Property
      Public ReadOnly Property TreeNodeFont() As String
        Get
          Return GartaNiaDB.GetString(_TreeNodeFont)
        End Get
      End Property
      ''' <summary>
      ''' PermissionRootRecordId and PermissionRootTableId are read separately. Together they
      ''' identify a record only when both come from the same row.
      ''' </summary>
      Public ReadOnly Property PermissionRootRecordId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_PermissionRootRecordId)
        End Get
      End Property
      ''' <summary>
      ''' Same unchecked enum cast as AutomaticDiscardingState. Any integer stored in the column
      ''' becomes a TableId value, whether or not a named member matches it.
      ''' </summary>
      Public ReadOnly Property PermissionRootTableId() As TableId
        Get
          Return CType(GartaNiaDB.GetInteger(_PermissionRootTableId), TableId)
        End Get
      End Property
      Public ReadOnly Property PermissionsDisconnected() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_PermissionsDisconnected)
        End Get
      End Property
      ''' <summary>
      ''' JournalDate and FinishDate are both Date value types from GetDateTime. How an absent date
      ''' is represented is decided by that getter, not here.
      ''' </summary>
      Public ReadOnly Property JournalDate() As Date
        Get
          Return GartaNiaDB.GetDateTime(_JournalDate)
        End Get
      End Property
      Public ReadOnly Property FinishDate() As Date
        Get
          Return GartaNiaDB.GetDateTime(_FinishDate)
        End Get
      End Property
      ''' <summary>
      ''' IdentityType, IdentityValue and IdentityContactId are three independent columns. This
      ''' wrapper applies no rule linking the type to the format of the value.
      ''' </summary>
      Public ReadOnly Property IdentityType() As Integer
        Get
          Return GartaNiaDB.GetInteger(_IdentityType)
        End Get
      End Property
      Public ReadOnly Property IdentityValue() As String
        Get
          Return GartaNiaDB.GetString(_IdentityValue)
        End Get
      End Property
      Public ReadOnly Property IdentityContactId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_IdentityContactId)
        End Get
      End Property
      ''' <summary>
      ''' Localization is returned as an unparsed string. No culture object is built from it here.
      ''' </summary>
      Public ReadOnly Property Localization() As String
        Get
          Return GartaNiaDB.GetString(_Localization)
        End Get
      End Property

      ''' <summary>
      ''' PublicAccess is a raw Integer, not a Boolean. Callers must interpret its values
      ''' themselves.
      ''' </summary>
      Public ReadOnly Property PublicAccess() As Integer
        Get
          Return GartaNiaDB.GetInteger(_PublicAccess)
        End Get
      End Property

      Public ReadOnly Property PACReferenceId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_PACReferenceId)
        End Get
      End Property
      ''' <summary>
      ''' Read with GetBoolean, so the property is strictly True or False.
      ''' </summary>
      Public ReadOnly Property HasAgendaFolder() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_HasAgendaFolder)
        End Get
      End Property

      ''' <summary>
      ''' CurrencyId is exposed as an Integer key only, with no lookup.
      ''' </summary>
      Public ReadOnly Property CurrencyId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_CurrencyId)
        End Get
      End Property

      ''' <summary>
      ''' Locked is the Boolean counterpart listed after IsLockedBy. The two are read from different
      ''' columns and may disagree if the data does.
      ''' </summary>
      Public ReadOnly Property Locked() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_Locked)
        End Get
      End Property
    End Class
    ''' <summary>
    ''' Wraps the reader of a user result set that is fetched by group and page number. It exposes
    ''' one typed property per column for the row the reader currently stands on.
    ''' </summary>
    Private Class LoadFromGroupByPageNumberClass
      Inherits Provider.StoredProcedureWrapperBase

      ''' <summary>
      ''' The reader goes to the base class. The members here read through GartaNiaDB.SQLDataReader
      ''' and never keep their own reference to the parameter.
      ''' </summary>
      Public Sub New(ByVal dataReader As Microsoft.Data.SqlClient.SqlDataReader)
        ' The reader is stored only by the base class. Every read below reaches it through
        ' GartaNiaDB.SQLDataReader, so this class keeps no state except the column positions.
        MyBase.New(dataReader)
      End Sub


      ''' <summary>
      ''' These fields hold column ordinals, not column values. They stay 0 until GetOrdinal runs,
      ''' and a property read before that would fetch column 0 whatever its name.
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
      ''' The field and column name are kept in lower camel case (groupId), unlike the other fields.
      ''' Renaming the field does not affect the lookup string in GetOrdinal.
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

      ''' <summary>
      ''' Resolves each column name once, so that property reads use integer positions instead of
      ''' repeated name lookups. The call must happen after the reader is positioned on a result set
      ''' and before any property is read.
      ''' </summary>
      Protected Overrides Sub GetOrdinal()
        ' SqlDataReader.GetOrdinal throws IndexOutOfRangeException when no column has the given
        ' name. A renamed or dropped column in the result therefore fails here, before any row is
        ' read.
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
        ' SqlDataReader.GetOrdinal first tries an exact case-sensitive match and then falls back
        ' to a case-insensitive one. Because of that fallback, "groupId" would still find a column
        ' spelled with different casing.
        _groupId = GartaNiaDB.SQLDataReader.GetOrdinal("groupId")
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
        ' The last ordinal is resolved here. Adding a column to this wrapper requires a field, a
        ' line in this method and a property, or the new property would read column 0.
        _IsDefinedBySetting = GartaNiaDB.SQLDataReader.GetOrdinal("IsDefinedBySetting")
      End Sub
      ''' <summary>
      ''' This is the first of the row accessors. Each one converts the value at its stored ordinal
      ''' with the getter that matches its declared type.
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
      ''' <summary>
      ''' Domain and Account are separate string columns. No combined account name is built here.
      ''' </summary>
      Public ReadOnly Property Domain() As String
        Get
          Return GartaNiaDB.GetString(_Domain)
        End Get
      End Property
      ''' <summary>
      ''' HomeDirectory is a string. HomeDirFixed below is also read as a string, not as a flag.
      ''' </summary>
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
      ''' <summary>
      ''' FirstName, LastName and UserName are independent columns. UserName is not composed from
      ''' the other two in this class.
      ''' </summary>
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
      ''' Manager is read as an Integer, unlike the string columns Department and Company. The value
      ''' is passed on without resolving it to a user.
      ''' </summary>
      Public ReadOnly Property Manager() As Integer
        Get
          Return GartaNiaDB.GetInteger(_Manager)
        End Get
      End Property
      ''' <summary>
      ''' Touched is read through GetDateTime and returned as a Date value type.
      ''' </summary>
      Public ReadOnly Property Touched() As Date
        Get
          Return GartaNiaDB.GetDateTime(_Touched)
        End Get
      End Property
      ''' <summary>
      ''' Language is a raw Integer; no culture conversion happens here.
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
      ''' <summary>
      ''' Sid and DistinguishedName are returned as plain strings, with no parsing into structured
      ''' identifiers.
      ''' </summary>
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
      ''' Disabled, Hidden, HasPassword and Blocked each come from their own column through
      ''' GetBoolean. None of them is derived from another.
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
      ''' groupId reflects the row's own column value. It may differ from row to row within one
      ''' page.
      ''' </summary>
      Public ReadOnly Property groupId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_groupId)
        End Get
      End Property
      Public ReadOnly Property Hidden() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_Hidden)
        End Get
      End Property
      ''' <summary>
      ''' HomeDirFixed is exposed as a String even though its name reads like a flag. Callers
      ''' receive whatever text the column holds.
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
      ''' <summary>
      ''' NemIdPid is passed through as a string, unchanged.
      ''' </summary>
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
      ''' AccessClient, AccessPortal and AccessMobile are Booleans, while AccessRelation below is
      ''' read with GetInteger. This gives the four Access properties different public types.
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
      ''' Because AccessRelation is an Integer, callers cannot test it like the Boolean access
      ''' properties. They must compare its numeric value.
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
      ''' TimeLimitedLogin is one flag, and LoginFromDate and LoginToDate are two separate date
      ''' columns. This wrapper does not check the dates against the flag or against each other.
      ''' </summary>
      Public ReadOnly Property TimeLimitedLogin() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_TimeLimitedLogin)
        End Get
      End Property
      Public ReadOnly Property LoginFromDate() As Date
        Get
          Return GartaNiaDB.GetDateTime(_LoginFromDate)
        End Get
      End Property
      ''' <summary>
      ''' The end of the login window is read as-is. No comparison with the current time is made
      ''' here.
      ''' </summary>
      Public ReadOnly Property LoginToDate() As Date
        Get
          Return GartaNiaDB.GetDateTime(_LoginToDate)
        End Get
      End Property
      ''' <summary>
      ''' AddressId, Street, ZipCode, City, Region and Country form one address per row. Each is
      ''' read independently from the current row.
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
      ''' The EmailAddressId and Email pair, and the PhoneId and PhoneNumber pair, are each an id
      ''' followed by its value. Both halves come from the same row.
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
      ''' This is the last accessor. Like the others, it is only meaningful while the reader is
      ''' positioned on a row.
      ''' </summary>
      Public ReadOnly Property IsDefinedBySetting() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_IsDefinedBySetting)
        End Get
      End Property
    End Class
    ''' <summary>
    ''' Wraps the reader of a user result set that is fetched by parent and page number. It maps
    ''' exactly the same column names, in the same order, as the group-by-page wrapper, so rows from
    ''' either result are exposed through identical property names and types.
    ''' </summary>
    Private Class LoadByParentAndPageNumberClass
      Inherits Provider.StoredProcedureWrapperBase

      ''' <summary>
      ''' Same as the group variant: the reader is handed to the base class, and all reads go
      ''' through GartaNiaDB.SQLDataReader.
      ''' </summary>
      Public Sub New(ByVal dataReader As Microsoft.Data.SqlClient.SqlDataReader)
        ' Same as the group variant: the reader is handed to the base class, which owns it.
        MyBase.New(dataReader)
      End Sub

      ''' <summary>
      ''' Ordinal fields as in the group wrapper. They are a separate copy, so changes to one class
      ''' do not carry over to the other.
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

      ''' <summary>
      ''' Must run before any property is read. Any column name missing from this result set throws
      ''' at this point rather than returning a default.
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
        ' The lookup is for "groupId" here too. If the result carries no such column, this line
        ' throws.
        _groupId = GartaNiaDB.SQLDataReader.GetOrdinal("groupId")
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
        ' This is the final lookup, matching the last field declared above.
        _IsDefinedBySetting = GartaNiaDB.SQLDataReader.GetOrdinal("IsDefinedBySetting")
      End Sub
      ''' <summary>
      ''' Accessors mirror the group wrapper one for one. Each reads the current row at the ordinal
      ''' resolved in GetOrdinal.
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
      Public ReadOnly Property Manager() As Integer
        Get
          Return GartaNiaDB.GetInteger(_Manager)
        End Get
      End Property
      ''' <summary>
      ''' Touched is returned as a Date via GetDateTime, exactly as in the group variant.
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
      ''' <summary>
      ''' The Boolean columns in this class (Disabled, Hidden, HasPassword, Blocked and the access
      ''' flags) use GetBoolean, matching the group variant.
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
      Public ReadOnly Property groupId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_groupId)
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
      ''' <summary>
      ''' AccessRelation is again read as an Integer. It keeps the same public type as in the group
      ''' wrapper, so callers can treat rows from both wrappers alike.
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
      Public ReadOnly Property TimeLimitedLogin() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_TimeLimitedLogin)
        End Get
      End Property
      ''' <summary>
      ''' LoginFromDate and LoginToDate are read independently, with no ordering check between them.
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
      ''' Id and value pairs for email and phone come from the same row, as in the group variant.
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
      ''' This is the last property in the class; the value is converted with GetBoolean.
      ''' </summary>
      Public ReadOnly Property IsDefinedBySetting() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_IsDefinedBySetting)
        End Get
      End Property

    End Class
    Partial Private Class UserLoadSoonToExpire
      Inherits Provider.StoredProcedureWrapperBase

      ''' <summary>
      ''' These fields hold column ordinals for a result focused on password expiry, twenty-one in
      ''' all. Each stays 0 until it is assigned.
      ''' </summary>
      Private _UserId As Integer
      Private _Account As Integer
      Private _FirstName As Integer
      Private _LastName As Integer
      Private _UserName As Integer
      Private _PasswordLastChanged As Integer
      ''' <summary>
      ''' Two expiry-related columns are kept separately, one named as a date and one as an integer.
      ''' Each needs its own ordinal.
      ''' </summary>
      Private _PasswordExpireDateBytblUser As Integer
      Private _PasswordExpireIntBytblUser As Integer
      Private _CountOfDaysBeforeExpire As Integer
      ''' <summary>
      ''' This ordinal and _CountOfDaysBeforeExpire are separate positions from the two tblUser
      ''' expiry fields above.
      ''' </summary>
      Private _PasswordExpireDateAndDelayToExpireBytblAlert As Integer
      Private _Title As Integer
      Private _Language As Integer
      Private _Disabled As Integer
      Private _UserType As Integer
      Private _HasPassword As Integer
      Private _AccessClient As Integer
      Private _AccessPortal As Integer
      Private _AccessMobile As Integer
      Private _AccessRelation As Integer
      Private _Blocked As Integer
      ''' <summary>
      ''' This is the last ordinal field of this wrapper.
      ''' </summary>
      Private _IsDefinedBySetting As Integer
      ''' <summary>
      ''' The reader is passed straight to the base class. This wrapper keeps no reference of its
      ''' own.
      ''' </summary>
      Public Sub New(dataReader As Microsoft.Data.SqlClient.SqlDataReader)
        MyBase.New(dataReader)
      End Sub
    End Class
#End Region
#End Region

  End Class
End Namespace

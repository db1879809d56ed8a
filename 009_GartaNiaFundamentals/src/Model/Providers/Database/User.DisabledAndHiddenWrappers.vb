' Reads user rows from a SqlDataReader through four private wrapper classes nested inside the
' database User provider. Each wrapper passes the reader to Provider.StoredProcedureWrapperBase,
' and its GetOrdinal override looks up each expected column name once. It stores the resulting
' zero-based indexes in private Int32 fields. Read-only properties then fetch the current row's
' value by those cached indexes through the base helpers GetInteger, GetString, GetBoolean and
' GetDateTime, so the wrappers hold column positions but never column values. The column lists
' differ from wrapper to wrapper, and a result set must contain every name its wrapper looks up;
' extra columns are never read.
Imports GartaNia.Fundamentals.Model.Providers.Users
Imports System.Security
Imports System.Data.SqlTypes
Imports Microsoft.Data.SqlClient
Imports CommonClasses.ProviderSupport
Imports CommonClasses.SqlDataHelpers
Imports CommonClasses
Imports CommonClasses.Security
Imports GartaNia.Fundamentals.Model.DTO

Namespace Model.Providers.Database
    Partial Public Class User
        Inherits Providers.Users.User

#Region "Private Classes"

        Partial Private Class UserLoadAllForSubstitution
            Inherits Provider.StoredProcedureWrapperBase

            ''' <summary>
            ''' Turns each column name this wrapper reads into its ordinal and stores it in the
            ''' matching field, so the properties below read by index instead of repeating a name
            ''' search for every row. SqlDataReader.GetOrdinal throws IndexOutOfRangeException when
            ''' a name is not in the result set, so a missing column fails here, not later in a
            ''' property. This list is the only one that looks up SubstitutionDefined and HDType,
            ''' and it has no Touched, Sid, address, e-mail or phone columns.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                ' Ordinals are zero-based positions in the result set. For example, if the columns
                ' begin UserId, UserName, Account, this line stores 0, the next two store 1 and 2,
                ' and the Account property later calls GetString(2).
                _UserId = SQLDataReader.GetOrdinal("UserId")
                _UserName = SQLDataReader.GetOrdinal("UserName")
                _Account = SQLDataReader.GetOrdinal("Account")
                _Domain = SQLDataReader.GetOrdinal("Domain")
                _HomeDirectory = SQLDataReader.GetOrdinal("HomeDirectory")
                _Language = SQLDataReader.GetOrdinal("Language")
                _DefaultDocumentStoreId = SQLDataReader.GetOrdinal("DefaultDocumentStoreId")
                _Initials = SQLDataReader.GetOrdinal("Initials")
                _FirstName = SQLDataReader.GetOrdinal("FirstName")
                _LastName = SQLDataReader.GetOrdinal("LastName")
                _Description = SQLDataReader.GetOrdinal("Description")
                _Title = SQLDataReader.GetOrdinal("Title")
                _Department = SQLDataReader.GetOrdinal("Department")
                _Company = SQLDataReader.GetOrdinal("Company")
                _Manager = SQLDataReader.GetOrdinal("Manager")
                _Office = SQLDataReader.GetOrdinal("Office")
                _WebPage = SQLDataReader.GetOrdinal("WebPage")
                ' Disabled and Hidden are found by name like every other column, so their place in
                ' the result set does not matter. The order of these lookups also has no effect on
                ' the values they return.
                _Disabled = SQLDataReader.GetOrdinal("Disabled")
                _Hidden = SQLDataReader.GetOrdinal("Hidden")
                ' HomeDirFixed gets an ordinal like the rest, but its property reads it with
                ' GetString rather than GetBoolean, so the value reaches callers as text.
                _HomeDirFixed = SQLDataReader.GetOrdinal("HomeDirFixed")
                ' HDType is looked up only by this wrapper. None of the other three wrappers
                ' declares an HDType field.
                _HDType = SQLDataReader.GetOrdinal("HDType")
                _UserType = SQLDataReader.GetOrdinal("UserType")
                _HasPassword = SQLDataReader.GetOrdinal("HasPassword")
                ' SubstitutionDefined appears in this column list only. The blocked, disabled and
                ' hidden wrappers neither look it up nor declare a field for it.
                _SubstitutionDefined = SQLDataReader.GetOrdinal("SubstitutionDefined")
                _NemIdPid = SQLDataReader.GetOrdinal("NemIdPid")
                _SynchronizeSource = SQLDataReader.GetOrdinal("SynchronizeSource")
                _DefaultPageId = SQLDataReader.GetOrdinal("DefaultPageId")
                _AccessClient = SQLDataReader.GetOrdinal("AccessClient")
                _AccessPortal = SQLDataReader.GetOrdinal("AccessPortal")
                _AccessMobile = SQLDataReader.GetOrdinal("AccessMobile")
                _AccessRelation = SQLDataReader.GetOrdinal("AccessRelation")
                _PrimaryDepartment = SQLDataReader.GetOrdinal("PrimaryDepartment")
                ' This is the last lookup. If any earlier name is absent, the exception leaves the
                ' method before this line runs, and the later fields keep whatever values they
                ' held before.
                _IsDefinedBySetting = SQLDataReader.GetOrdinal("IsDefinedBySetting")
            End Sub

            ''' <summary>
            ''' Each property in this wrapper holds no value of its own. It passes the ordinal
            ''' cached by GetOrdinal to a base helper on every access, so the result depends on the
            ''' reader's current row at the moment of the call.
            ''' </summary>
            Public ReadOnly Property UserId() As Int32
                Get
                    ' If GetOrdinal has not yet assigned _UserId, the field still holds Int32's
                    ' default of 0. That is also a valid ordinal, so this call would read the
                    ' first column instead of failing.
                    Return GetInteger(_UserId)
                End Get
            End Property

            Public ReadOnly Property UserName() As String
                Get
                    Return GetString(_UserName)
                End Get
            End Property

            Public ReadOnly Property Account() As String
                Get
                    Return GetString(_Account)
                End Get
            End Property

            Public ReadOnly Property Domain() As String
                Get
                    Return GetString(_Domain)
                End Get
            End Property

            Public ReadOnly Property HomeDirectory() As String
                Get
                    Return GetString(_HomeDirectory)
                End Get
            End Property

            Public ReadOnly Property Language() As Int32
                Get
                    Return GetInteger(_Language)
                End Get
            End Property

            Public ReadOnly Property DefaultDocumentStoreId() As Int32
                Get
                    Return GetInteger(_DefaultDocumentStoreId)
                End Get
            End Property

            Public ReadOnly Property Initials() As String
                Get
                    Return GetString(_Initials)
                End Get
            End Property

            Public ReadOnly Property FirstName() As String
                Get
                    Return GetString(_FirstName)
                End Get
            End Property

            Public ReadOnly Property LastName() As String
                Get
                    Return GetString(_LastName)
                End Get
            End Property

            Public ReadOnly Property Description() As String
                Get
                    Return GetString(_Description)
                End Get
            End Property

            Public ReadOnly Property Title() As String
                Get
                    Return GetString(_Title)
                End Get
            End Property

            Public ReadOnly Property Department() As String
                Get
                    Return GetString(_Department)
                End Get
            End Property

            Public ReadOnly Property Company() As String
                Get
                    Return GetString(_Company)
                End Get
            End Property

            ''' <summary>
            ''' Manager is read as an Int32 through GetInteger, so it carries a number, while
            ''' Department, Company and Office next to it are read as strings.
            ''' </summary>
            Public ReadOnly Property Manager() As Int32
                Get
                    Return GetInteger(_Manager)
                End Get
            End Property

            Public ReadOnly Property Office() As String
                Get
                    Return GetString(_Office)
                End Get
            End Property

            Public ReadOnly Property WebPage() As String
                Get
                    Return GetString(_WebPage)
                End Get
            End Property

            ''' <summary>
            ''' Flags such as Disabled go through GetBoolean. How a database NULL becomes a Boolean
            ''' is decided by that base helper and not here.
            ''' </summary>
            Public ReadOnly Property Disabled() As Boolean
                Get
                    Return GetBoolean(_Disabled)
                End Get
            End Property

            Public ReadOnly Property Hidden() As Boolean
                Get
                    Return GetBoolean(_Hidden)
                End Get
            End Property

            ''' <summary>
            ''' Returned as a String through GetString, as in the blocked and disabled wrappers, so
            ''' callers get text rather than a Boolean for this column.
            ''' </summary>
            Public ReadOnly Property HomeDirFixed() As String
                Get
                    Return GetString(_HomeDirFixed)
                End Get
            End Property

            ''' <summary>
            ''' Read as an Int32. Only this wrapper exposes an HDType property.
            ''' </summary>
            Public ReadOnly Property HDType() As Int32
                Get
                    Return GetInteger(_HDType)
                End Get
            End Property

            Public ReadOnly Property UserType() As Int32
                Get
                    Return GetInteger(_UserType)
                End Get
            End Property

            Public ReadOnly Property HasPassword() As Boolean
                Get
                    Return GetBoolean(_HasPassword)
                End Get
            End Property

            ''' <summary>
            ''' SubstitutionDefined is a Boolean read through GetBoolean. No other wrapper in this
            ''' class offers it.
            ''' </summary>
            Public ReadOnly Property SubstitutionDefined() As Boolean
                Get
                    Return GetBoolean(_SubstitutionDefined)
                End Get
            End Property

            Public ReadOnly Property NemIdPid() As String
                Get
                    Return GetString(_NemIdPid)
                End Get
            End Property

            Public ReadOnly Property DefaultPageId() As Int32
                Get
                    Return GetInteger(_DefaultPageId)
                End Get
            End Property

            Public ReadOnly Property SynchronizeSource() As Int32
                Get
                    Return GetInteger(_SynchronizeSource)
                End Get
            End Property

            Public ReadOnly Property AccessClient() As Boolean
                Get
                    Return GetBoolean(_AccessClient)
                End Get
            End Property

            Public ReadOnly Property AccessPortal() As Boolean
                Get
                    Return GetBoolean(_AccessPortal)
                End Get
            End Property

            Public ReadOnly Property AccessMobile() As Boolean
                Get
                    Return GetBoolean(_AccessMobile)
                End Get
            End Property

            ''' <summary>
            ''' AccessRelation is read as an Int32, while AccessClient, AccessPortal and
            ''' AccessMobile are read as Booleans, so this column is not limited to two values.
            ''' </summary>
            Public ReadOnly Property AccessRelation() As Int32
                Get
                    Return GetInteger(_AccessRelation)
                End Get
            End Property

            Public ReadOnly Property PrimaryDepartment() As Int32
                Get
                    Return GetInteger(_PrimaryDepartment)
                End Get
            End Property

            ''' <summary>
            ''' This is the last of this wrapper's 33 properties. Each one has a matching lookup
            ''' among the 33 names in GetOrdinal, so adding a property needs a new lookup there, and
            ''' the new column must be present in the result set.
            ''' </summary>
            Public ReadOnly Property IsDefinedBySetting() As Boolean
                Get
                    Return GetBoolean(_IsDefinedBySetting)
                End Get
            End Property
        End Class

        ''' <summary>
        ''' Reader wrapper whose 48 columns cover the user fields plus Touched, Sid,
        ''' DistinguishedName, Blocked, FailedAttemptsCount, CustomData, and address, e-mail and
        ''' phone columns. It is the only wrapper here that reads FailedAttemptsCount.
        ''' </summary>
        Private Class UserLoadBlocked
            Inherits Provider.StoredProcedureWrapperBase

            ''' <summary>
            ''' Each of these fields holds a column ordinal, not a column value. All of them start
            ''' at Int32's default of 0 until GetOrdinal assigns them.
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
            ''' <summary>
            ''' Ordinal of Touched, the only column in this wrapper that is read as a DateTime.
            ''' </summary>
            Private _Touched As Int32
            Private _Language As Int32
            Private _DefaultDocumentStoreId As Int32
            Private _SynchronizeSource As Int32
            Private _SynchronizeFlag As Int32
            Private _Sid As Int32
            Private _DistinguishedName As Int32
            Private _Disabled As Int32
            ''' <summary>
            ''' Blocked and Disabled each have their own ordinal here, so the result set must
            ''' provide both columns.
            ''' </summary>
            Private _Blocked As Int32
            ''' <summary>
            ''' Ordinal of FailedAttemptsCount. The disabled and hidden wrappers declare no such
            ''' field.
            ''' </summary>
            Private _FailedAttemptsCount As Int32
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
            ''' <summary>
            ''' AddressId, EmailAddressId and PhoneId sit beside their text columns. Each row
            ''' therefore exposes one address, one e-mail and one phone, and this wrapper has no way
            ''' to return more than one of each per row.
            ''' </summary>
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
            ''' <summary>
            ''' IsDefinedBySetting is the last ordinal field. It pairs with the final lookup in
            ''' GetOrdinal and the final property below.
            ''' </summary>
            Private _IsDefinedBySetting As Int32

            ''' <summary>
            ''' Hands the reader to the base class unchanged. This constructor does not read or move
            ''' the reader, and it fills no ordinals; those stay 0 until GetOrdinal runs.
            ''' </summary>
            Public Sub New(ByVal dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            ''' <summary>
            ''' Resolves all 48 names, each into its own field, before any property can give a
            ''' meaningful value. A name missing from the result set makes SqlDataReader.GetOrdinal
            ''' throw IndexOutOfRangeException, and the fields after it are not assigned.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                ' Lookup is by name, so the order of these lines is independent of the column
                ' order in the result set. Only the spelling of each name has to match a column.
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
                ' SynchronizeFlag is looked up by this wrapper and the disabled one, next to
                ' SynchronizeSource. The substitution wrapper reads SynchronizeSource alone.
                _SynchronizeFlag = SQLDataReader.GetOrdinal("SynchronizeFlag")
                _Sid = SQLDataReader.GetOrdinal("Sid")
                _DistinguishedName = SQLDataReader.GetOrdinal("DistinguishedName")
                _Disabled = SQLDataReader.GetOrdinal("Disabled")
                _Blocked = SQLDataReader.GetOrdinal("Blocked")
                _FailedAttemptsCount = SQLDataReader.GetOrdinal("FailedAttemptsCount")
                _Office = SQLDataReader.GetOrdinal("Office")
                ' CustomData is later returned as an unparsed String. No property here interprets
                ' its contents.
                _CustomData = SQLDataReader.GetOrdinal("CustomData")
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
                ' From this point the lookups cover the address columns, then e-mail and phone,
                ' each with its own id ordinal.
                _AddressId = SQLDataReader.GetOrdinal("AddressId")
                _Street = SQLDataReader.GetOrdinal("Street")
                _ZipCode = SQLDataReader.GetOrdinal("ZipCode")
                _City = SQLDataReader.GetOrdinal("City")
                _Region = SQLDataReader.GetOrdinal("Region")
                _Country = SQLDataReader.GetOrdinal("Country")
                _EmailAddressId = SQLDataReader.GetOrdinal("EmailAddressId")
                _Email = SQLDataReader.GetOrdinal("Email")
                _PhoneId = SQLDataReader.GetOrdinal("PhoneId")
                _PhoneNumber = SQLDataReader.GetOrdinal("PhoneNumber")
                ' Final lookup; its 48 names match the 48 fields declared above and the 48
                ' properties below.
                _IsDefinedBySetting = SQLDataReader.GetOrdinal("IsDefinedBySetting")
            End Sub

            ''' <summary>
            ''' Returns UserId for the current row through the ordinal cached in _UserId. Like every
            ''' property here, it stores nothing between calls.
            ''' </summary>
            Public ReadOnly Property UserId() As Int32
                Get
                    Return GetInteger(_UserId)
                End Get
            End Property

            Public ReadOnly Property Account() As String
                Get
                    Return GetString(_Account)
                End Get
            End Property

            Public ReadOnly Property Domain() As String
                Get
                    Return GetString(_Domain)
                End Get
            End Property

            Public ReadOnly Property HomeDirectory() As String
                Get
                    Return GetString(_HomeDirectory)
                End Get
            End Property

            Public ReadOnly Property FirstName() As String
                Get
                    Return GetString(_FirstName)
                End Get
            End Property

            Public ReadOnly Property LastName() As String
                Get
                    Return GetString(_LastName)
                End Get
            End Property

            Public ReadOnly Property UserName() As String
                Get
                    Return GetString(_UserName)
                End Get
            End Property

            Public ReadOnly Property Initials() As String
                Get
                    Return GetString(_Initials)
                End Get
            End Property

            Public ReadOnly Property Description() As String
                Get
                    Return GetString(_Description)
                End Get
            End Property

            Public ReadOnly Property WebPage() As String
                Get
                    Return GetString(_WebPage)
                End Get
            End Property

            Public ReadOnly Property Title() As String
                Get
                    Return GetString(_Title)
                End Get
            End Property

            Public ReadOnly Property Department() As String
                Get
                    Return GetString(_Department)
                End Get
            End Property

            Public ReadOnly Property Company() As String
                Get
                    Return GetString(_Company)
                End Get
            End Property

            Public ReadOnly Property Manager() As Int32
                Get
                    Return GetInteger(_Manager)
                End Get
            End Property

            ''' <summary>
            ''' Touched is the only property here that uses GetDateTime. Conversion, including any
            ''' handling of NULL, is left to that base helper, and this property adds no default of
            ''' its own.
            ''' </summary>
            Public ReadOnly Property Touched() As DateTime
                Get
                    Return GetDateTime(_Touched)
                End Get
            End Property

            Public ReadOnly Property Language() As Int32
                Get
                    Return GetInteger(_Language)
                End Get
            End Property

            Public ReadOnly Property DefaultDocumentStoreId() As Int32
                Get
                    Return GetInteger(_DefaultDocumentStoreId)
                End Get
            End Property

            Public ReadOnly Property SynchronizeSource() As Int32
                Get
                    Return GetInteger(_SynchronizeSource)
                End Get
            End Property

            ''' <summary>
            ''' SynchronizeFlag is read as a plain Int32. Nothing in this wrapper combines it with
            ''' SynchronizeSource.
            ''' </summary>
            Public ReadOnly Property SynchronizeFlag() As Int32
                Get
                    Return GetInteger(_SynchronizeFlag)
                End Get
            End Property

            ''' <summary>
            ''' Sid is returned as text through GetString, exactly as the column is read.
            ''' </summary>
            Public ReadOnly Property Sid() As String
                Get
                    Return GetString(_Sid)
                End Get
            End Property

            Public ReadOnly Property DistinguishedName() As String
                Get
                    Return GetString(_DistinguishedName)
                End Get
            End Property

            Public ReadOnly Property Disabled() As Boolean
                Get
                    Return GetBoolean(_Disabled)
                End Get
            End Property

            ''' <summary>
            ''' Blocked is exposed alongside Disabled and Hidden as three separate Booleans. This
            ''' wrapper does not combine them into a single state.
            ''' </summary>
            Public ReadOnly Property Blocked() As Boolean
                Get
                    Return GetBoolean(_Blocked)
                End Get
            End Property

            ''' <summary>
            ''' FailedAttemptsCount is a plain Int32 read. Nothing here compares it with a limit or
            ''' ties it to the Blocked flag.
            ''' </summary>
            Public ReadOnly Property FailedAttemptsCount() As Int32
                Get
                    Return GetInteger(_FailedAttemptsCount)
                End Get
            End Property

            Public ReadOnly Property Office() As String
                Get
                    Return GetString(_Office)
                End Get
            End Property

            ''' <summary>
            ''' CustomData is passed through as a String, with no parsing or validation in this
            ''' wrapper.
            ''' </summary>
            Public ReadOnly Property CustomData() As String
                Get
                    Return GetString(_CustomData)
                End Get
            End Property

            Public ReadOnly Property Hidden() As Boolean
                Get
                    Return GetBoolean(_Hidden)
                End Get
            End Property

            ''' <summary>
            ''' HomeDirFixed is again returned through GetString, so it arrives as text here too.
            ''' </summary>
            Public ReadOnly Property HomeDirFixed() As String
                Get
                    Return GetString(_HomeDirFixed)
                End Get
            End Property

            Public ReadOnly Property UserType() As Int32
                Get
                    Return GetInteger(_UserType)
                End Get
            End Property

            Public ReadOnly Property HasPassword() As Boolean
                Get
                    Return GetBoolean(_HasPassword)
                End Get
            End Property

            Public ReadOnly Property NemIdPid() As String
                Get
                    Return GetString(_NemIdPid)
                End Get
            End Property

            Public ReadOnly Property DefaultPageId() As Int32
                Get
                    Return GetInteger(_DefaultPageId)
                End Get
            End Property

            Public ReadOnly Property AccessClient() As Boolean
                Get
                    Return GetBoolean(_AccessClient)
                End Get
            End Property

            Public ReadOnly Property AccessPortal() As Boolean
                Get
                    Return GetBoolean(_AccessPortal)
                End Get
            End Property

            Public ReadOnly Property AccessMobile() As Boolean
                Get
                    Return GetBoolean(_AccessMobile)
                End Get
            End Property

            ''' <summary>
            ''' AccessRelation is an Int32 here as well, unlike the three Boolean access flags
            ''' around it.
            ''' </summary>
            Public ReadOnly Property AccessRelation() As Int32
                Get
                    Return GetInteger(_AccessRelation)
                End Get
            End Property

            Public ReadOnly Property PrimaryDepartment() As Int32
                Get
                    Return GetInteger(_PrimaryDepartment)
                End Get
            End Property

            ''' <summary>
            ''' AddressId is an Int32 id read from the same row as Street, ZipCode, City, Region and
            ''' Country, which follow as strings.
            ''' </summary>
            Public ReadOnly Property AddressId() As Int32
                Get
                    Return GetInteger(_AddressId)
                End Get
            End Property

            Public ReadOnly Property Street() As String
                Get
                    Return GetString(_Street)
                End Get
            End Property

            Public ReadOnly Property ZipCode() As String
                Get
                    Return GetString(_ZipCode)
                End Get
            End Property

            Public ReadOnly Property City() As String
                Get
                    Return GetString(_City)
                End Get
            End Property

            Public ReadOnly Property Region() As String
                Get
                    Return GetString(_Region)
                End Get
            End Property

            Public ReadOnly Property Country() As String
                Get
                    Return GetString(_Country)
                End Get
            End Property

            ''' <summary>
            ''' EmailAddressId comes before Email, and PhoneId comes before PhoneNumber. Each id is
            ''' an Int32 and each value is a String.
            ''' </summary>
            Public ReadOnly Property EmailAddressId() As Int32
                Get
                    Return GetInteger(_EmailAddressId)
                End Get
            End Property

            Public ReadOnly Property Email() As String
                Get
                    Return GetString(_Email)
                End Get
            End Property

            Public ReadOnly Property PhoneId() As Int32
                Get
                    Return GetInteger(_PhoneId)
                End Get
            End Property

            Public ReadOnly Property PhoneNumber() As String
                Get
                    Return GetString(_PhoneNumber)
                End Get
            End Property

            ''' <summary>
            ''' This is the last of this wrapper's 48 properties, one for each ordinal resolved in
            ''' GetOrdinal.
            ''' </summary>
            Public ReadOnly Property IsDefinedBySetting() As Boolean
                Get
                    Return GetBoolean(_IsDefinedBySetting)
                End Get
            End Property
        End Class

        ''' <summary>
        ''' Reader wrapper with the same 47 columns as the blocked wrapper minus
        ''' FailedAttemptsCount. A result set shaped for the blocked wrapper therefore also
        ''' satisfies this one, because its extra column is never read. The reverse fails, because
        ''' FailedAttemptsCount would be missing.
        ''' </summary>
        Private Class UserLoadDisabled
            Inherits Provider.StoredProcedureWrapperBase

            ''' <summary>
            ''' Column ordinals only, not values. Every field defaults to 0 until GetOrdinal assigns
            ''' it.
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
            ''' <summary>
            ''' Blocked is declared here too, so a result set for this wrapper must include a
            ''' Blocked column as well as Disabled.
            ''' </summary>
            Private _Blocked As Int32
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
            ''' Passes the reader straight to the base class. No ordinal is resolved in this
            ''' constructor.
            ''' </summary>
            Public Sub New(ByVal dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            ''' <summary>
            ''' Looks up the same names in the same order as the blocked wrapper, except
            ''' FailedAttemptsCount, for 47 in all. A missing name raises IndexOutOfRangeException
            ''' from SqlDataReader.GetOrdinal and stops the remaining assignments.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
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
                ' Touched again becomes the only DateTime column this wrapper reads.
                _Touched = SQLDataReader.GetOrdinal("Touched")
                _Language = SQLDataReader.GetOrdinal("Language")
                _DefaultDocumentStoreId = SQLDataReader.GetOrdinal("DefaultDocumentStoreId")
                _SynchronizeSource = SQLDataReader.GetOrdinal("SynchronizeSource")
                _SynchronizeFlag = SQLDataReader.GetOrdinal("SynchronizeFlag")
                _Sid = SQLDataReader.GetOrdinal("Sid")
                _DistinguishedName = SQLDataReader.GetOrdinal("DistinguishedName")
                _Disabled = SQLDataReader.GetOrdinal("Disabled")
                ' Blocked is resolved right after Disabled. Leaving it out of the result set makes
                ' this method throw before Office and the later columns are assigned.
                _Blocked = SQLDataReader.GetOrdinal("Blocked")
                _Office = SQLDataReader.GetOrdinal("Office")
                _CustomData = SQLDataReader.GetOrdinal("CustomData")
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
                ' The address, e-mail and phone lookups follow, in the same order as in the
                ' blocked wrapper.
                _AddressId = SQLDataReader.GetOrdinal("AddressId")
                _Street = SQLDataReader.GetOrdinal("Street")
                _ZipCode = SQLDataReader.GetOrdinal("ZipCode")
                _City = SQLDataReader.GetOrdinal("City")
                _Region = SQLDataReader.GetOrdinal("Region")
                _Country = SQLDataReader.GetOrdinal("Country")
                _EmailAddressId = SQLDataReader.GetOrdinal("EmailAddressId")
                _Email = SQLDataReader.GetOrdinal("Email")
                _PhoneId = SQLDataReader.GetOrdinal("PhoneId")
                _PhoneNumber = SQLDataReader.GetOrdinal("PhoneNumber")
                ' Final lookup; this wrapper has 47 names, 47 fields and 47 properties.
                _IsDefinedBySetting = SQLDataReader.GetOrdinal("IsDefinedBySetting")
            End Sub

            ''' <summary>
            ''' Reads UserId by its cached ordinal on each call. It reads the wrong column if
            ''' GetOrdinal has not run, since the field would still be 0.
            ''' </summary>
            Public ReadOnly Property UserId() As Int32
                Get
                    Return GetInteger(_UserId)
                End Get
            End Property

            Public ReadOnly Property Account() As String
                Get
                    Return GetString(_Account)
                End Get
            End Property

            Public ReadOnly Property Domain() As String
                Get
                    Return GetString(_Domain)
                End Get
            End Property

            Public ReadOnly Property HomeDirectory() As String
                Get
                    Return GetString(_HomeDirectory)
                End Get
            End Property

            Public ReadOnly Property FirstName() As String
                Get
                    Return GetString(_FirstName)
                End Get
            End Property

            Public ReadOnly Property LastName() As String
                Get
                    Return GetString(_LastName)
                End Get
            End Property

            Public ReadOnly Property UserName() As String
                Get
                    Return GetString(_UserName)
                End Get
            End Property

            Public ReadOnly Property Initials() As String
                Get
                    Return GetString(_Initials)
                End Get
            End Property

            Public ReadOnly Property Description() As String
                Get
                    Return GetString(_Description)
                End Get
            End Property

            Public ReadOnly Property WebPage() As String
                Get
                    Return GetString(_WebPage)
                End Get
            End Property

            Public ReadOnly Property Title() As String
                Get
                    Return GetString(_Title)
                End Get
            End Property

            Public ReadOnly Property Department() As String
                Get
                    Return GetString(_Department)
                End Get
            End Property

            Public ReadOnly Property Company() As String
                Get
                    Return GetString(_Company)
                End Get
            End Property

            Public ReadOnly Property Manager() As Int32
                Get
                    Return GetInteger(_Manager)
                End Get
            End Property

            ''' <summary>
            ''' Touched is read with GetDateTime, and any NULL handling belongs to that base helper.
            ''' </summary>
            Public ReadOnly Property Touched() As DateTime
                Get
                    Return GetDateTime(_Touched)
                End Get
            End Property

            Public ReadOnly Property Language() As Int32
                Get
                    Return GetInteger(_Language)
                End Get
            End Property

            Public ReadOnly Property DefaultDocumentStoreId() As Int32
                Get
                    Return GetInteger(_DefaultDocumentStoreId)
                End Get
            End Property

            Public ReadOnly Property SynchronizeSource() As Int32
                Get
                    Return GetInteger(_SynchronizeSource)
                End Get
            End Property

            Public ReadOnly Property SynchronizeFlag() As Int32
                Get
                    Return GetInteger(_SynchronizeFlag)
                End Get
            End Property

            Public ReadOnly Property Sid() As String
                Get
                    Return GetString(_Sid)
                End Get
            End Property

            Public ReadOnly Property DistinguishedName() As String
                Get
                    Return GetString(_DistinguishedName)
                End Get
            End Property

            ''' <summary>
            ''' Disabled, Blocked and Hidden are returned separately as Booleans. Nothing in this
            ''' wrapper checks that Disabled is set.
            ''' </summary>
            Public ReadOnly Property Disabled() As Boolean
                Get
                    Return GetBoolean(_Disabled)
                End Get
            End Property

            ''' <summary>
            ''' Blocked is exposed here even though this wrapper has no FailedAttemptsCount
            ''' property.
            ''' </summary>
            Public ReadOnly Property Blocked() As Boolean
                Get
                    Return GetBoolean(_Blocked)
                End Get
            End Property

            Public ReadOnly Property Office() As String
                Get
                    Return GetString(_Office)
                End Get
            End Property

            Public ReadOnly Property CustomData() As String
                Get
                    Return GetString(_CustomData)
                End Get
            End Property

            Public ReadOnly Property Hidden() As Boolean
                Get
                    Return GetBoolean(_Hidden)
                End Get
            End Property

            Public ReadOnly Property HomeDirFixed() As String
                Get
                    Return GetString(_HomeDirFixed)
                End Get
            End Property

            Public ReadOnly Property UserType() As Int32
                Get
                    Return GetInteger(_UserType)
                End Get
            End Property

            Public ReadOnly Property HasPassword() As Boolean
                Get
                    Return GetBoolean(_HasPassword)
                End Get
            End Property

            Public ReadOnly Property NemIdPid() As String
                Get
                    Return GetString(_NemIdPid)
                End Get
            End Property

            Public ReadOnly Property DefaultPageId() As Int32
                Get
                    Return GetInteger(_DefaultPageId)
                End Get
            End Property

            Public ReadOnly Property AccessClient() As Boolean
                Get
                    Return GetBoolean(_AccessClient)
                End Get
            End Property

            Public ReadOnly Property AccessPortal() As Boolean
                Get
                    Return GetBoolean(_AccessPortal)
                End Get
            End Property

            Public ReadOnly Property AccessMobile() As Boolean
                Get
                    Return GetBoolean(_AccessMobile)
                End Get
            End Property

            ''' <summary>
            ''' AccessRelation is an Int32 here as well, while the other access columns are
            ''' Booleans.
            ''' </summary>
            Public ReadOnly Property AccessRelation() As Int32
                Get
                    Return GetInteger(_AccessRelation)
                End Get
            End Property

            Public ReadOnly Property PrimaryDepartment() As Int32
                Get
                    Return GetInteger(_PrimaryDepartment)
                End Get
            End Property

            ''' <summary>
            ''' AddressId starts the address group. Street, ZipCode, City, Region and Country follow
            ''' as strings read from the same row.
            ''' </summary>
            Public ReadOnly Property AddressId() As Int32
                Get
                    Return GetInteger(_AddressId)
                End Get
            End Property

            Public ReadOnly Property Street() As String
                Get
                    Return GetString(_Street)
                End Get
            End Property

            Public ReadOnly Property ZipCode() As String
                Get
                    Return GetString(_ZipCode)
                End Get
            End Property

            Public ReadOnly Property City() As String
                Get
                    Return GetString(_City)
                End Get
            End Property

            Public ReadOnly Property Region() As String
                Get
                    Return GetString(_Region)
                End Get
            End Property

            Public ReadOnly Property Country() As String
                Get
                    Return GetString(_Country)
                End Get
            End Property

            Public ReadOnly Property EmailAddressId() As Int32
                Get
                    Return GetInteger(_EmailAddressId)
                End Get
            End Property

            Public ReadOnly Property Email() As String
                Get
                    Return GetString(_Email)
                End Get
            End Property

            Public ReadOnly Property PhoneId() As Int32
                Get
                    Return GetInteger(_PhoneId)
                End Get
            End Property

            Public ReadOnly Property PhoneNumber() As String
                Get
                    Return GetString(_PhoneNumber)
                End Get
            End Property

            ''' <summary>
            ''' This is the last of this wrapper's 47 properties, one for each ordinal looked up in
            ''' GetOrdinal.
            ''' </summary>
            Public ReadOnly Property IsDefinedBySetting() As Boolean
                Get
                    Return GetBoolean(_IsDefinedBySetting)
                End Get
            End Property

        End Class

        Partial Private Class UserLoadHidden
            Inherits Provider.StoredProcedureWrapperBase

            ''' <summary>
            ''' These are the column ordinals for this wrapper: 50 fields, made up of the disabled
            ''' wrapper's 47 plus TimeLimitedLogin, LoginFromDate and LoginToDate. Each starts at 0,
            ''' which is also a valid ordinal, so a field that is never assigned points at the first
            ''' column rather than failing.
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
            ''' <summary>
            ''' Disabled is kept here next to Hidden, as in the other wrappers.
            ''' </summary>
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
            ''' <summary>
            ''' Blocked is declared after PrimaryDepartment here rather than after Disabled. Field
            ''' order has no effect, because ordinals come from column names.
            ''' </summary>
            Private _Blocked As Int32
            ''' <summary>
            ''' TimeLimitedLogin is declared only in this wrapper. Like the fields around it, it
            ''' holds a column position, not the login setting itself.
            ''' </summary>
            Private _TimeLimitedLogin As Int32
            ''' <summary>
            ''' LoginFromDate and LoginToDate are likewise ordinals. Whatever type their columns
            ''' have, these fields store only an Int32 index.
            ''' </summary>
            Private _LoginFromDate As Int32
            Private _LoginToDate As Int32
            ''' <summary>
            ''' The address, e-mail and phone ordinals follow in the same order as in the blocked
            ''' and disabled wrappers.
            ''' </summary>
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
            ''' <summary>
            ''' IsDefinedBySetting is again the last ordinal field, as in every wrapper here.
            ''' </summary>
            Private _IsDefinedBySetting As Int32

            ''' <summary>
            ''' Gives the reader to the base class without reading from it. All 50 ordinal fields
            ''' are still 0 when this constructor returns.
            ''' </summary>
            Public Sub New(ByVal dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub
        End Class

#End Region

    End Class
End Namespace

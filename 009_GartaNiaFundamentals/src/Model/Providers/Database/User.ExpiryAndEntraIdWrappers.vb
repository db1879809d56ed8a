' Maps user, linked-picture and phone result sets from stored procedures onto read-only typed
' views, with one nested class per result shape, each derived from
' Provider.StoredProcedureWrapperBase. Each class resolves its column names to ordinal positions
' in its GetOrdinal override and keeps those positions in private fields. Every property except
' GUID passes its stored position to the GartaNiaDB typed reader that matches its return type, so
' values are fetched when a property is read and none are cached in the object. The ordinals must
' be resolved before any property is read, and the property values follow the reader's current
' state, so a row has to be read between resolving ordinals and reading properties.
Namespace Model.Providers.Database
Partial Public Class User
    Inherits GartaNia.Fundamentals.Model.Providers.Users.User

#Region "Model Classes"

    Partial Private Class UserLoadSoonToExpire
        Inherits Provider.StoredProcedureWrapperBase


        ''' <summary>
        ''' All getters follow one pattern: pass the stored column position to the GartaNiaDB reader
        ''' that matches the property type. The column's value must fit that reader, or the read
        ''' goes wrong at access time, not when the position is looked up.
        ''' </summary>
        Public ReadOnly Property UserId As Integer
            Get
                ' Nothing is cached: each read of UserId calls GartaNiaDB again, so the result
                ' reflects the reader's state at the moment of the call rather than the moment the
                ' object was built.
                Return GartaNiaDB.GetInteger(_UserId)
            End Get
        End Property

        Public ReadOnly Property Account As String
            Get
                Return GartaNiaDB.GetString(_Account)
            End Get
        End Property

        ''' <summary>
        ''' FirstName, LastName and UserName are three separate columns; none of these getters joins
        ''' or formats them, so any display name has to be assembled by the caller.
        ''' </summary>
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

        ''' <summary>
        ''' The DateTime comes straight from GartaNiaDB.GetDateTime; this class does no time-zone or
        ''' date arithmetic on it.
        ''' </summary>
        Public ReadOnly Property PasswordLastChanged As DateTime
            Get
                Return GartaNiaDB.GetDateTime(_PasswordLastChanged)
            End Get
        End Property

        ''' <summary>
        ''' This DateTime and the Integer in PasswordExpireIntBytblUser below are separate columns
        ''' read independently; nothing here checks that they agree or derives one from the other.
        ''' </summary>
        Public ReadOnly Property PasswordExpireDateBytblUser As DateTime
            Get
                Return GartaNiaDB.GetDateTime(_PasswordExpireDateBytblUser)
            End Get
        End Property

        ''' <summary>
        ''' Read as Integer, unlike the DateTime property of nearly the same name above, so the two
        ''' cannot be swapped without changing the reader method as well.
        ''' </summary>
        Public ReadOnly Property PasswordExpireIntBytblUser As Integer
            Get
                Return GartaNiaDB.GetInteger(_PasswordExpireIntBytblUser)
            End Get
        End Property

        ''' <summary>
        ''' The count is taken as is from its own column; the class computes nothing from
        ''' PasswordLastChanged or the expiry columns to produce it.
        ''' </summary>
        Public ReadOnly Property CountOfDaysBeforeExpire As Integer
            Get
                Return GartaNiaDB.GetInteger(_CountOfDaysBeforeExpire)
            End Get
        End Property

        ''' <summary>
        ''' Despite the word Date in its name, this value is read through GetInteger, so the column
        ''' must hold an integer-compatible value or the read fails when the property is accessed.
        ''' </summary>
        Public ReadOnly Property PasswordExpireDateAndDelayToExpireBytblAlert As Integer
            Get
                Return GartaNiaDB.GetInteger(_PasswordExpireDateAndDelayToExpireBytblAlert)
            End Get
        End Property

        Public ReadOnly Property Title As String
            Get
                Return GartaNiaDB.GetString(_Title)
            End Get
        End Property

        ''' <summary>
        ''' Language comes back as a raw integer code; no mapping to a culture or name happens in
        ''' this class.
        ''' </summary>
        Public ReadOnly Property Language As Integer
            Get
                Return GartaNiaDB.GetInteger(_Language)
            End Get
        End Property

        ''' <summary>
        ''' Disabled and Blocked are separate columns read independently; a caller that needs to
        ''' know whether the user may sign in has to check both, because nothing here combines them.
        ''' </summary>
        Public ReadOnly Property Disabled As Boolean
            Get
                Return GartaNiaDB.GetBoolean(_Disabled)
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

        ''' <summary>
        ''' AccessClient, AccessPortal and AccessMobile are three independent flags, so any one can
        ''' be True while the others are False.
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

        ''' <summary>
        ''' Unlike the three Access flags above, AccessRelation is read as an integer, so it can
        ''' carry more than two values.
        ''' </summary>
        Public ReadOnly Property AccessRelation As Integer
            Get
                Return GartaNiaDB.GetInteger(_AccessRelation)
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
        ''' Resolves each column name to its position once, so the getters can read by position
        ''' instead of looking up names for every value. On a SqlDataReader, GetOrdinal throws
        ''' IndexOutOfRangeException when a name is not in the result set, and the assignments after
        ''' the failing line are then skipped. A new property therefore needs both a getter and an
        ''' assignment here with a column name that the procedure really returns.
        ''' </summary>
        Protected Overrides Sub GetOrdinal()
            ' SqlDataReader.GetOrdinal first tries an exact match and then a case-insensitive one,
            ' so the column name must match the result set's column apart from letter case.
            _UserId = GartaNiaDB.SQLDataReader.GetOrdinal("UserId")
            _Account = GartaNiaDB.SQLDataReader.GetOrdinal("Account")
            _FirstName = GartaNiaDB.SQLDataReader.GetOrdinal("FirstName")
            _LastName = GartaNiaDB.SQLDataReader.GetOrdinal("LastName")
            _UserName = GartaNiaDB.SQLDataReader.GetOrdinal("UserName")
            _PasswordLastChanged = GartaNiaDB.SQLDataReader.GetOrdinal("PasswordLastChanged")
            _PasswordExpireDateBytblUser = GartaNiaDB.SQLDataReader.GetOrdinal("PasswordExpireDateBytblUser")
            _PasswordExpireIntBytblUser = GartaNiaDB.SQLDataReader.GetOrdinal("PasswordExpireIntBytblUser")
            _CountOfDaysBeforeExpire = GartaNiaDB.SQLDataReader.GetOrdinal("CountOfDaysBeforeExpire")
            ' The name string matches the property name exactly, so renaming the property without
            ' changing this string keeps the same column binding.
            _PasswordExpireDateAndDelayToExpireBytblAlert = GartaNiaDB.SQLDataReader.GetOrdinal("PasswordExpireDateAndDelayToExpireBytblAlert")
            _Title = GartaNiaDB.SQLDataReader.GetOrdinal("Title")
            _Language = GartaNiaDB.SQLDataReader.GetOrdinal("Language")
            _Disabled = GartaNiaDB.SQLDataReader.GetOrdinal("Disabled")
            _UserType = GartaNiaDB.SQLDataReader.GetOrdinal("UserType")
            _HasPassword = GartaNiaDB.SQLDataReader.GetOrdinal("HasPassword")
            _AccessClient = GartaNiaDB.SQLDataReader.GetOrdinal("AccessClient")
            _AccessPortal = GartaNiaDB.SQLDataReader.GetOrdinal("AccessPortal")
            _AccessMobile = GartaNiaDB.SQLDataReader.GetOrdinal("AccessMobile")
            _AccessRelation = GartaNiaDB.SQLDataReader.GetOrdinal("AccessRelation")
            _Blocked = GartaNiaDB.SQLDataReader.GetOrdinal("Blocked")
            ' The assignments do not depend on each other, so their order is free, but an
            ' exception on any earlier line leaves this field unassigned.
            _IsDefinedBySetting = GartaNiaDB.SQLDataReader.GetOrdinal("IsDefinedBySetting")
        End Sub
    End Class

    ''' <summary>
    ''' Reads two columns from each row: an item id and a flag saying whether that item has a linked
    ''' picture. The reader is passed in through the constructor.
    ''' </summary>
    Private Class LinkedPicture_GetHasPicturesByListId
        Inherits Provider.StoredProcedureWrapperBase

        ''' <summary>
        ''' Holds the position of the ItemId column, not an item id; like every ordinal field it
        ''' stays 0 until GetOrdinal assigns it, and 0 is the first column of the result set.
        ''' </summary>
        Private _ItemId As Integer
        ''' <summary>
        ''' The field is an Integer because it stores a column position, even though the property
        ''' built on it returns a Boolean.
        ''' </summary>
        Private _HasLinkedPicture As Integer

        Public ReadOnly Property ItemId As Integer
            Get
                ' If this getter ran before GetOrdinal, _ItemId would still be 0 and the value
                ' would come from the first column, whatever that column holds.
                Return GartaNiaDB.GetInteger(_ItemId)
            End Get
        End Property

        Public ReadOnly Property HasLinkedPicture As Boolean
            Get
                ' The flag is converted by GartaNiaDB.GetBoolean, so the column must hold a value
                ' that reader accepts as a Boolean.
                Return GartaNiaDB.GetBoolean(_HasLinkedPicture)
            End Get
        End Property

        ''' <summary>
        ''' The reader is passed to the base class. This class keeps no reference of its own, and
        ''' every read goes through GartaNiaDB.SQLDataReader.
        ''' </summary>
        Public Sub New(ByVal dataReader As Microsoft.Data.SqlClient.SqlDataReader)
            MyBase.New(dataReader)
        End Sub

        Protected Overrides Sub GetOrdinal()
            ' Both names are looked up on the same reader, so both must be present in one result
            ' set; a missing name throws before _HasLinkedPicture is assigned.
            _ItemId = GartaNiaDB.SQLDataReader.GetOrdinal("ItemId")
            _HasLinkedPicture = GartaNiaDB.SQLDataReader.GetOrdinal("HasLinkedPicture")
        End Sub
    End Class

    ''' <summary>
    ''' Reads a record id and a phone number from each row; lookup is by column name, so the column
    ''' order of the result set does not matter to this class.
    ''' </summary>
    Private Class Phone_LoadByIdListAndOutlookPhoneType
        Inherits Provider.StoredProcedureWrapperBase

        ''' <summary>
        ''' Position of the RecordId column, filled in by GetOrdinal.
        ''' </summary>
        Private _RecordId As Integer
        ''' <summary>
        ''' An Integer because it is a column position; the phone number itself is read as a String
        ''' by the property.
        ''' </summary>
        Private _PhoneNumber As Integer


        Public ReadOnly Property RecordId As Integer
            Get
                Return GartaNiaDB.GetInteger(_RecordId)
            End Get
        End Property

        ''' <summary>
        ''' Example: if the result set returns PhoneNumber before RecordId, GetOrdinal sets
        ''' _PhoneNumber to 0 and _RecordId to 1, and this getter still reads the phone column
        ''' because the position came from the name.
        ''' </summary>
        Public ReadOnly Property PhoneNumber As String
            Get
                Return GartaNiaDB.GetString(_PhoneNumber)
            End Get
        End Property


        ''' <summary>
        ''' The reader goes to the base constructor; this class stores no reference of its own and
        ''' reads through GartaNiaDB.SQLDataReader.
        ''' </summary>
        Public Sub New(ByVal dataReader As Microsoft.Data.SqlClient.SqlDataReader)
            MyBase.New(dataReader)
        End Sub

        ''' <summary>
        ''' Both ordinals are resolved together; reading a property before this runs would use
        ''' position 0 for both fields.
        ''' </summary>
        Protected Overrides Sub GetOrdinal()
            _RecordId = GartaNiaDB.SQLDataReader.GetOrdinal("RecordId")
            ' PhoneNumber is read with GetString, so its column must come back in a form that
            ' GartaNiaDB.GetString accepts.
            _PhoneNumber = GartaNiaDB.SQLDataReader.GetOrdinal("PhoneNumber")
        End Sub
    End Class

    ''' <summary>
    ''' Reads a wide user row, one property per column. Compared with LoadByPrimaryEmailDto it also
    ''' reads PasswordIsTemporary, CPR, CPRAccepted, SynchronizeIdentifier, PasswordLastChanged,
    ''' SigningType, ValidationType, DigitalValidationType and GUID, and it does not read
    ''' HasPassword. A procedure feeding this class must return every one of these column names.
    ''' </summary>
    Private Class UserLoadAllEntraId
        Inherits Provider.StoredProcedureWrapperBase

        ''' <summary>
        ''' Every field below stores a column position resolved by GetOrdinal, not a user value;
        ''' each stays 0 until that method runs.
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
        ''' <summary>
        ''' Position of the Sid column, which the Sid property reads as a String.
        ''' </summary>
        Private _Sid As Integer
        Private _DistinguishedName As Integer
        Private _Disabled As Integer
        Private _Office As Integer
        Private _CustomData As Integer
        Private _Hidden As Integer
        Private _HomeDirFixed As Integer
        Private _UserType As Integer
        Private _NemIdPid As Integer
        Private _DefaultPageId As Integer
        Private _PasswordIsTemporary As Integer
        Private _AccessClient As Integer
        Private _AccessPortal As Integer
        Private _AccessMobile As Integer
        Private _AccessRelation As Integer
        Private _PrimaryDepartment As Integer
        ''' <summary>
        ''' Position of the CPR column, read as a String and not parsed or checked in this class.
        ''' </summary>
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
        ''' <summary>
        ''' Position of the GUID column; it is the one ordinal read through the reader indexer
        ''' rather than a GartaNiaDB typed reader.
        ''' </summary>
        Private _GUID As Integer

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
        ''' Manager is read as an integer; this class does not load the manager's own row or check
        ''' that the number refers to an existing user.
        ''' </summary>
        Public ReadOnly Property Manager As Integer
            Get
                Return GartaNiaDB.GetInteger(_Manager)
            End Get
        End Property

        ''' <summary>
        ''' Touched is read as a DateTime and is not compared with anything here.
        ''' </summary>
        Public ReadOnly Property Touched As DateTime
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
        ''' The Sid is taken as a string from its column; no parsing or format check happens here.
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

        ''' <summary>
        ''' Hidden is a Boolean column read independently of Disabled and Blocked.
        ''' </summary>
        Public ReadOnly Property Hidden As Boolean
            Get
                Return GartaNiaDB.GetBoolean(_Hidden)
            End Get
        End Property

        ''' <summary>
        ''' Despite a name that might suggest a flag, HomeDirFixed is read with GetString, so a
        ''' change to Boolean needs GetBoolean here as well.
        ''' </summary>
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
        ''' PasswordIsTemporary is only in this class; LoadByPrimaryEmailDto does not read it.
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

        Public ReadOnly Property CPR As String
            Get
                Return GartaNiaDB.GetString(_CPR)
            End Get
        End Property

        ''' <summary>
        ''' This property's column is looked up as "CprAccepted" in GetOrdinal; the case-insensitive
        ''' fallback of GetOrdinal is what lets that name match a column spelled in either case.
        ''' </summary>
        Public ReadOnly Property CPRAccepted As Boolean
            Get
                Return GartaNiaDB.GetBoolean(_CPRAccepted)
            End Get
        End Property

        Public ReadOnly Property SynchronizeIdentifier As String
            Get
                Return GartaNiaDB.GetString(_SynchronizeIdentifier)
            End Get
        End Property

        ''' <summary>
        ''' TimeLimitedLogin, LoginFromDate and LoginToDate are read separately; nothing here tests
        ''' whether the current time falls between the two dates or whether the flag is set, so
        ''' callers must combine them.
        ''' </summary>
        Public ReadOnly Property TimeLimitedLogin As Boolean
            Get
                Return GartaNiaDB.GetBoolean(_TimeLimitedLogin)
            End Get
        End Property

        Public ReadOnly Property LoginFromDate As DateTime
            Get
                Return GartaNiaDB.GetDateTime(_LoginFromDate)
            End Get
        End Property

        Public ReadOnly Property LoginToDate As DateTime
            Get
                Return GartaNiaDB.GetDateTime(_LoginToDate)
            End Get
        End Property

        ''' <summary>
        ''' PasswordLastChanged is read here but not in LoadByPrimaryEmailDto, so code that needs it
        ''' must use this class.
        ''' </summary>
        Public ReadOnly Property PasswordLastChanged As DateTime
            Get
                Return GartaNiaDB.GetDateTime(_PasswordLastChanged)
            End Get
        End Property

        ''' <summary>
        ''' SigningType, ValidationType and DigitalValidationType come back as raw integers with no
        ''' mapping to named values in this class.
        ''' </summary>
        Public ReadOnly Property SigningType As Integer
            Get
                Return GartaNiaDB.GetInteger(_SigningType)
            End Get
        End Property

        Public ReadOnly Property ValidationType As Integer
            Get
                Return GartaNiaDB.GetInteger(_ValidationType)
            End Get
        End Property

        Public ReadOnly Property DigitalValidationType As Integer
            Get
                Return GartaNiaDB.GetInteger(_DigitalValidationType)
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
        ''' This is the only getter that skips the GartaNiaDB typed readers. It takes the raw value
        ''' from the reader indexer and returns its ToString text, so the column type is not checked
        ''' here.
        ''' </summary>
        Public ReadOnly Property GUID As String
            Get
                ' The indexer returns the raw column object, and ToString turns it into text. If
                ' the column holds a Guid, the text is the default 36-character hyphenated form,
                ' for example 8-4-4-4-12 hex digits. A database NULL comes back from a
                ' SqlDataReader as DBNull.Value, whose ToString does not throw, so a NULL here
                ' does not fail the read.
                Return GartaNiaDB.SQLDataReader(_GUID).ToString()
            End Get
        End Property

        ''' <summary>
        ''' The reader goes to the base constructor; this class reads only through
        ''' GartaNiaDB.SQLDataReader and holds no reader field of its own.
        ''' </summary>
        Public Sub New(ByVal dataReader As Microsoft.Data.SqlClient.SqlDataReader)
            MyBase.New(dataReader)
        End Sub

        ''' <summary>
        ''' Resolves every column name this class reads; a missing name throws at the point of
        ''' lookup, so every property of this class depends on the result set carrying all of these
        ''' names.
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
            _NemIdPid = GartaNiaDB.SQLDataReader.GetOrdinal("NemIdPid")
            _DefaultPageId = GartaNiaDB.SQLDataReader.GetOrdinal("DefaultPageId")
            _PasswordIsTemporary = GartaNiaDB.SQLDataReader.GetOrdinal("PasswordIsTemporary")
            _AccessClient = GartaNiaDB.SQLDataReader.GetOrdinal("AccessClient")
            _AccessPortal = GartaNiaDB.SQLDataReader.GetOrdinal("AccessPortal")
            _AccessMobile = GartaNiaDB.SQLDataReader.GetOrdinal("AccessMobile")
            _AccessRelation = GartaNiaDB.SQLDataReader.GetOrdinal("AccessRelation")
            _PrimaryDepartment = GartaNiaDB.SQLDataReader.GetOrdinal("PrimaryDepartment")
            _CPR = GartaNiaDB.SQLDataReader.GetOrdinal("CPR")
            ' The string here is "CprAccepted" while the field and property use CPRAccepted; the
            ' binding works because SqlDataReader.GetOrdinal falls back to a case-insensitive
            ' match when there is no exact one.
            _CPRAccepted = GartaNiaDB.SQLDataReader.GetOrdinal("CprAccepted")
            _SynchronizeIdentifier = GartaNiaDB.SQLDataReader.GetOrdinal("SynchronizeIdentifier")
            _TimeLimitedLogin = GartaNiaDB.SQLDataReader.GetOrdinal("TimeLimitedLogin")
            _LoginFromDate = GartaNiaDB.SQLDataReader.GetOrdinal("LoginFromDate")
            _LoginToDate = GartaNiaDB.SQLDataReader.GetOrdinal("LoginToDate")
            _PasswordLastChanged = GartaNiaDB.SQLDataReader.GetOrdinal("PasswordLastChanged")
            _SigningType = GartaNiaDB.SQLDataReader.GetOrdinal("SigningType")
            _ValidationType = GartaNiaDB.SQLDataReader.GetOrdinal("ValidationType")
            _DigitalValidationType = GartaNiaDB.SQLDataReader.GetOrdinal("DigitalValidationType")
            _Blocked = GartaNiaDB.SQLDataReader.GetOrdinal("Blocked")
            _IsDefinedBySetting = GartaNiaDB.SQLDataReader.GetOrdinal("IsDefinedBySetting")
            ' The GUID ordinal is resolved last; a failure on any earlier lookup leaves it at 0,
            ' so GUID would then read the first column.
            _GUID = GartaNiaDB.SQLDataReader.GetOrdinal("GUID")
        End Sub
    End Class

    ''' <summary>
    ''' Reads a user row one property per column, with the same column handling as
    ''' UserLoadAllEntraId. It reads HasPassword, which that class does not, and leaves out
    ''' PasswordIsTemporary, CPR, CPRAccepted, SynchronizeIdentifier, PasswordLastChanged,
    ''' SigningType, ValidationType, DigitalValidationType and GUID. No email value is read or
    ''' matched here; the class only maps the columns that come back.
    ''' </summary>
    Private Class LoadByPrimaryEmailDto
        Inherits Provider.StoredProcedureWrapperBase

        ''' <summary>
        ''' As in the other wrappers, each field is a column position that GetOrdinal fills in, not
        ''' a stored user value.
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
        ''' <summary>
        ''' Position of the HasPassword column, a column this class reads and UserLoadAllEntraId
        ''' does not.
        ''' </summary>
        Private _HasPassword As Integer
        Private _NemIdPid As Integer
        Private _DefaultPageId As Integer
        Private _AccessClient As Integer
        Private _AccessPortal As Integer
        Private _AccessMobile As Integer
        Private _AccessRelation As Integer
        Private _PrimaryDepartment As Integer
        Private _TimeLimitedLogin As Integer
        Private _LoginFromDate As Integer
        Private _LoginToDate As Integer
        Private _Blocked As Integer
        Private _IsDefinedBySetting As Integer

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
        ''' Manager is an integer read from its column; it is not resolved to a user in this class.
        ''' </summary>
        Public ReadOnly Property Manager As Integer
            Get
                Return GartaNiaDB.GetInteger(_Manager)
            End Get
        End Property

        Public ReadOnly Property Touched As DateTime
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

        ''' <summary>
        ''' Disabled, Hidden and Blocked are three independent Boolean columns; nothing here derives
        ''' one from another.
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

        ''' <summary>
        ''' Read as a String, as in UserLoadAllEntraId, so both classes need the same change if the
        ''' column type changes.
        ''' </summary>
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

        ''' <summary>
        ''' The flag comes directly from the HasPassword column; this class reads no password data
        ''' from which it could be worked out.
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
        ''' As in UserLoadAllEntraId, the login window is not evaluated here: the flag and both
        ''' dates are returned separately for the caller to check.
        ''' </summary>
        Public ReadOnly Property TimeLimitedLogin As Boolean
            Get
                Return GartaNiaDB.GetBoolean(_TimeLimitedLogin)
            End Get
        End Property

        Public ReadOnly Property LoginFromDate As DateTime
            Get
                Return GartaNiaDB.GetDateTime(_LoginFromDate)
            End Get
        End Property

        Public ReadOnly Property LoginToDate As DateTime
            Get
                Return GartaNiaDB.GetDateTime(_LoginToDate)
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
        ''' The reader is passed to the base class. This class keeps no reference of its own, and
        ''' every read goes through GartaNiaDB.SQLDataReader.
        ''' </summary>
        Public Sub New(ByVal dataReader As Microsoft.Data.SqlClient.SqlDataReader)
            MyBase.New(dataReader)
        End Sub

        ''' <summary>
        ''' Resolves every column this class reads from the current result set; the list must stay
        ''' in step with the fields above, because a field left out here stays at 0 and its property
        ''' would read the first column.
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
            ' The HasPassword lookup is the one name here that UserLoadAllEntraId does not look
            ' up, so a procedure shared by both classes must return this column for this one.
            _HasPassword = GartaNiaDB.SQLDataReader.GetOrdinal("HasPassword")
            _NemIdPid = GartaNiaDB.SQLDataReader.GetOrdinal("NemIdPid")
            _DefaultPageId = GartaNiaDB.SQLDataReader.GetOrdinal("DefaultPageId")
            _AccessClient = GartaNiaDB.SQLDataReader.GetOrdinal("AccessClient")
            _AccessPortal = GartaNiaDB.SQLDataReader.GetOrdinal("AccessPortal")
            _AccessMobile = GartaNiaDB.SQLDataReader.GetOrdinal("AccessMobile")
            _AccessRelation = GartaNiaDB.SQLDataReader.GetOrdinal("AccessRelation")
            _PrimaryDepartment = GartaNiaDB.SQLDataReader.GetOrdinal("PrimaryDepartment")
            _TimeLimitedLogin = GartaNiaDB.SQLDataReader.GetOrdinal("TimeLimitedLogin")
            _LoginFromDate = GartaNiaDB.SQLDataReader.GetOrdinal("LoginFromDate")
            _LoginToDate = GartaNiaDB.SQLDataReader.GetOrdinal("LoginToDate")
            _Blocked = GartaNiaDB.SQLDataReader.GetOrdinal("Blocked")
            ' Last lookup; an IndexOutOfRangeException on any earlier name leaves this ordinal
            ' unassigned.
            _IsDefinedBySetting = GartaNiaDB.SQLDataReader.GetOrdinal("IsDefinedBySetting")
        End Sub
    End Class
#End Region

End Class
End Namespace

' Wraps rows that a SqlDataReader returns for user records in typed, read-only accessors nested
' inside the database User class. Each wrapper inherits StoredProcedureWrapperBase and overrides
' GetOrdinal to turn column names into reader ordinals, which it keeps in Integer fields. Its
' properties pass a stored ordinal to GartaNiaDB's GetInteger, GetString, GetBoolean or
' GetDateTime, so every access reads the reader's current row rather than a copied value.
' GetOrdinal has to have run before any property is read, and the reader has to be on a row. The
' wrappers differ mainly in which columns they map, from the wide single-user shape of SelectById
' to the narrower list shapes.
Imports Microsoft.Data.SqlClient
Imports GartaNia.Fundamentals.Model.Providers.Database.Provider
Imports GartaNia.Fundamentals.Model.Providers.Users
Imports GartaNia.Fundamentals.StringFunctions
Imports GartaNia.Fundamentals.Model.Enums.GuidEnums

Namespace Model.Providers.Database
    Partial Public Class User
        Inherits Providers.Users.User


#Region "User Select by Id"
        Partial Private Class SelectById
            Inherits Provider.StoredProcedureWrapperBase


            ''' <summary>
            ''' Resolves every column SelectById reads into a reader ordinal and stores it in the
            ''' matching field, so the properties below index by position instead of searching by
            ''' name on each access. The lookups run in sequence against GartaNiaDB's reader.
            ''' SqlDataReader.GetOrdinal throws IndexOutOfRangeException for a name that is not in
            ''' the result set, which stops the method at that line and leaves every later field
            ''' unchanged. A column renamed or dropped from the result set therefore fails here, not
            ''' in the property that reads it.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                ' Ordinals follow the result set's column order, not the order of these lines. If
                ' UserId came back as the third column, _UserId would be 2, and the UserId
                ' property would call GetInteger(2) on every row.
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
                _PasswordIsTemporary = GartaNiaDB.SQLDataReader.GetOrdinal("PasswordIsTemporary")
                _AccessClient = GartaNiaDB.SQLDataReader.GetOrdinal("AccessClient")
                _AccessPortal = GartaNiaDB.SQLDataReader.GetOrdinal("AccessPortal")
                _AccessMobile = GartaNiaDB.SQLDataReader.GetOrdinal("AccessMobile")
                _AccessRelation = GartaNiaDB.SQLDataReader.GetOrdinal("AccessRelation")
                _PrimaryDepartment = GartaNiaDB.SQLDataReader.GetOrdinal("PrimaryDepartment")
                _CPR = GartaNiaDB.SQLDataReader.GetOrdinal("CPR")
                ' The column is looked up as CprAccepted, while the field and property use
                ' CPRAccepted. SqlDataReader.GetOrdinal tries an exact match first and then a
                ' case-insensitive one, so a column spelled either way resolves.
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
                ' GUID and AuthSecretKey are resolved like every other column, but their
                ' properties read the reader directly instead of going through GartaNiaDB's typed
                ' getters.
                _GUID = GartaNiaDB.SQLDataReader.GetOrdinal("GUID")
                _AuthCreated = GartaNiaDB.SQLDataReader.GetOrdinal("AuthCreated")
                _AuthSecretKey = GartaNiaDB.SQLDataReader.GetOrdinal("AuthSecretKey")
            End Sub

            ''' <summary>
            ''' Each Get reads the reader's current row at the stored ordinal, so the value follows
            ''' the reader as it advances instead of being captured once. Reading UserId on two
            ''' different rows gives two different results.
            ''' </summary>
            Public ReadOnly Property UserId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(Me._UserId)
                End Get
            End Property

            Public ReadOnly Property Account() As String
                Get
                    Return GartaNiaDB.GetString(Me._Account)
                End Get
            End Property

            Public ReadOnly Property Domain() As String
                Get
                    Return GartaNiaDB.GetString(Me._Domain)
                End Get
            End Property

            Public ReadOnly Property HomeDirectory() As String
                Get
                    Return GartaNiaDB.GetString(Me._HomeDirectory)
                End Get
            End Property

            Public ReadOnly Property FirstName() As String
                Get
                    Return GartaNiaDB.GetString(Me._FirstName)
                End Get
            End Property

            Public ReadOnly Property LastName() As String
                Get
                    Return GartaNiaDB.GetString(Me._LastName)
                End Get
            End Property

            Public ReadOnly Property UserName() As String
                Get
                    Return GartaNiaDB.GetString(Me._UserName)
                End Get
            End Property

            Public ReadOnly Property Initials() As String
                Get
                    Return GartaNiaDB.GetString(Me._Initials)
                End Get
            End Property

            Public ReadOnly Property Description() As String
                Get
                    Return GartaNiaDB.GetString(Me._Description)
                End Get
            End Property

            Public ReadOnly Property WebPage() As String
                Get
                    Return GartaNiaDB.GetString(Me._WebPage)
                End Get
            End Property

            Public ReadOnly Property Title() As String
                Get
                    Return GartaNiaDB.GetString(Me._Title)
                End Get
            End Property

            Public ReadOnly Property Department() As String
                Get
                    Return GartaNiaDB.GetString(Me._Department)
                End Get
            End Property

            Public ReadOnly Property Company() As String
                Get
                    Return GartaNiaDB.GetString(Me._Company)
                End Get
            End Property

            ''' <summary>
            ''' Read through GetInteger, so a caller gets a number here, whereas the neighbouring
            ''' Department and Company come back as text.
            ''' </summary>
            Public ReadOnly Property Manager() As Integer
                Get
                    Return GartaNiaDB.GetInteger(Me._Manager)
                End Get
            End Property

            ''' <summary>
            ''' Dates pass through GetDateTime with the cached ordinal. How a NULL date is turned
            ''' into a Date value is decided inside that getter, not in this property.
            ''' </summary>
            Public ReadOnly Property Touched() As Date
                Get
                    Return GartaNiaDB.GetDateTime(Me._Touched)
                End Get
            End Property

            Public ReadOnly Property Language() As Integer
                Get
                    Return GartaNiaDB.GetInteger(Me._Language)
                End Get
            End Property

            Public ReadOnly Property DefaultDocumentStoreId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(Me._DefaultDocumentStoreId)
                End Get
            End Property

            Public ReadOnly Property SynchronizeSource() As Integer
                Get
                    Return GartaNiaDB.GetInteger(Me._SynchronizeSource)
                End Get
            End Property

            Public ReadOnly Property SynchronizeFlag() As Integer
                Get
                    Return GartaNiaDB.GetInteger(Me._SynchronizeFlag)
                End Get
            End Property

            Public ReadOnly Property Sid() As String
                Get
                    Return GartaNiaDB.GetString(Me._Sid)
                End Get
            End Property

            Public ReadOnly Property DistinguishedName() As String
                Get
                    Return GartaNiaDB.GetString(Me._DistinguishedName)
                End Get
            End Property

            ''' <summary>
            ''' Disabled, Hidden and the access flags each read one column through GetBoolean. No
            ''' property here combines them with Blocked or with the login dates; each returns its
            ''' own column as it stands.
            ''' </summary>
            Public ReadOnly Property Disabled() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(Me._Disabled)
                End Get
            End Property

            Public ReadOnly Property Office() As String
                Get
                    Return GartaNiaDB.GetString(Me._Office)
                End Get
            End Property

            Public ReadOnly Property CustomData() As String
                Get
                    Return GartaNiaDB.GetString(Me._CustomData)
                End Get
            End Property

            Public ReadOnly Property Hidden() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(Me._Hidden)
                End Get
            End Property

            ''' <summary>
            ''' Returned as String through GetString, not as a Boolean, so callers receive the
            ''' column's text.
            ''' </summary>
            Public ReadOnly Property HomeDirFixed() As String
                Get
                    Return GartaNiaDB.GetString(Me._HomeDirFixed)
                End Get
            End Property

            Public ReadOnly Property UserType() As Integer
                Get
                    Return GartaNiaDB.GetInteger(Me._UserType)
                End Get
            End Property

            Public ReadOnly Property HasPassword() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(Me._HasPassword)
                End Get
            End Property

            Public ReadOnly Property NemIdPid() As String
                Get
                    Return GartaNiaDB.GetString(Me._NemIdPid)
                End Get
            End Property

            Public ReadOnly Property DefaultPageId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(Me._DefaultPageId)
                End Get
            End Property

            Public ReadOnly Property PasswordIsTemporary() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(Me._PasswordIsTemporary)
                End Get
            End Property

            Public ReadOnly Property AccessClient() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(Me._AccessClient)
                End Get
            End Property

            Public ReadOnly Property AccessPortal() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(Me._AccessPortal)
                End Get
            End Property

            Public ReadOnly Property AccessMobile() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(Me._AccessMobile)
                End Get
            End Property

            ''' <summary>
            ''' Unlike AccessClient, AccessPortal and AccessMobile, this one is read as Integer, so
            ''' it can carry more than two values.
            ''' </summary>
            Public ReadOnly Property AccessRelation() As Integer
                Get
                    Return GartaNiaDB.GetInteger(Me._AccessRelation)
                End Get
            End Property

            ''' <summary>
            ''' PrimaryDepartment is a separate Integer column, while Department above is text. The
            ''' two are read independently, and nothing here relates one to the other.
            ''' </summary>
            Public ReadOnly Property PrimaryDepartment() As Integer
                Get
                    Return GartaNiaDB.GetInteger(Me._PrimaryDepartment)
                End Get
            End Property

            ''' <summary>
            ''' CPR and CPRAccepted pass from the column to the caller as text and Boolean. No
            ''' formatting or validation is applied in between.
            ''' </summary>
            Public ReadOnly Property CPR() As String
                Get
                    Return GartaNiaDB.GetString(Me._CPR)
                End Get
            End Property


            ''' <summary>
            ''' Its ordinal came from the CprAccepted lookup in GetOrdinal. The difference in case
            ''' between the property name and the column name matters only for that lookup, not for
            ''' this read.
            ''' </summary>
            Public ReadOnly Property CPRAccepted() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(Me._CPRAccepted)
                End Get
            End Property

            Public ReadOnly Property SynchronizeIdentifier() As String
                Get
                    Return GartaNiaDB.GetString(Me._SynchronizeIdentifier)
                End Get
            End Property

            ''' <summary>
            ''' TimeLimitedLogin, LoginFromDate and LoginToDate are read independently. Nothing in
            ''' this wrapper checks that the dates are in order, or uses them only when this flag is
            ''' set.
            ''' </summary>
            Public ReadOnly Property TimeLimitedLogin() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(Me._TimeLimitedLogin)
                End Get
            End Property

            Public ReadOnly Property LoginFromDate() As Date
                Get
                    Return GartaNiaDB.GetDateTime(Me._LoginFromDate)
                End Get
            End Property

            Public ReadOnly Property LoginToDate() As Date
                Get
                    Return GartaNiaDB.GetDateTime(Me._LoginToDate)
                End Get
            End Property

            ''' <summary>
            ''' PasswordLastChanged goes through GetDateTime like Touched. Any date arithmetic on
            ''' it, such as an expiry check, happens wherever the caller uses the returned Date.
            ''' </summary>
            Public ReadOnly Property PasswordLastChanged() As Date
                Get
                    Return GartaNiaDB.GetDateTime(Me._PasswordLastChanged)
                End Get
            End Property

            Public ReadOnly Property SigningType() As Integer
                Get
                    Return GartaNiaDB.GetInteger(Me._SigningType)
                End Get
            End Property

            Public ReadOnly Property ValidationType() As Integer
                Get
                    Return GartaNiaDB.GetInteger(Me._ValidationType)
                End Get
            End Property

            Public ReadOnly Property DigitalValidationType() As Integer
                Get
                    Return GartaNiaDB.GetInteger(Me._DigitalValidationType)
                End Get
            End Property

            Public ReadOnly Property Blocked() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(Me._Blocked)
                End Get
            End Property

            Public ReadOnly Property IsDefinedBySetting() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(Me._IsDefinedBySetting)
                End Get
            End Property

            Public ReadOnly Property GUID() As String
                Get
                    ' Unlike the other properties, this reads the reader's indexer directly and
                    ' calls ToString on the returned object, bypassing GartaNiaDB's typed getters.
                    ' The text is whatever the column's .NET type prints. A NULL column yields
                    ' DBNull.Value, whose ToString does not raise, so this property never fails on
                    ' NULL the way a typed read might.
                    Return GartaNiaDB.SQLDataReader(Me._GUID).ToString()
                End Get
            End Property

            ''' <summary>
            ''' AuthCreated uses the typed GetDateTime path, even though the two columns around it
            ''' are read raw through the indexer.
            ''' </summary>
            Public ReadOnly Property AuthCreated() As Date
                Get
                    Return GartaNiaDB.GetDateTime(Me._AuthCreated)
                End Get
            End Property

            Public ReadOnly Property AuthSecretKey() As String
                Get
                    ' Same direct read as GUID: the indexer returns the raw column object and
                    ' ToString converts it. The form of the result depends on the column's .NET
                    ' type rather than on GetString's handling.
                    Return GartaNiaDB.SQLDataReader(Me._AuthSecretKey).ToString()
                End Get
            End Property
        End Class
#End Region


#Region "User Select All by UserId"
        ''' <summary>
        ''' Reader wrapper for a user list that, besides the common user columns, maps Level, Value
        ''' and Count. It follows the SelectById pattern but declares its own ordinal fields. It
        ''' maps no CPR, CustomData, PasswordIsTemporary, PasswordLastChanged,
        ''' SynchronizeIdentifier, signing, validation, GUID or Auth columns, so those values cannot
        ''' be reached through it even if the result set carries them.
        ''' </summary>
        Private Class UserLoadByUserIdList
            Inherits Provider.StoredProcedureWrapperBase

            ''' <summary>
            ''' Each field holds the position of one result column in GartaNiaDB's reader and is set
            ''' by GetOrdinal below. An Integer field starts at 0, so until GetOrdinal runs, every
            ''' property of this wrapper would read the first column.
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
            ''' <summary>
            ''' Level, Value and Count are positions of columns that only this wrapper maps.
            ''' GetOrdinal requires them to exist in the result set, just like the user columns.
            ''' </summary>
            Private _Level As Integer
            Private _Value As Integer
            Private _Count As Integer
            Private _Office As Integer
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
            Private _IsDefinedBySetting As Integer
            Private _Blocked As Integer
            Private _TimeLimitedLogin As Integer
            Private _LoginFromDate As Integer
            Private _LoginToDate As Integer

            ''' <summary>
            ''' Passes the reader straight to StoredProcedureWrapperBase. The wrapper keeps no
            ''' reference of its own, and every later read goes through GartaNiaDB.
            ''' </summary>
            Public Sub New(ByVal dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            ''' <summary>
            ''' Fills every field declared above with the ordinal of the identically named column,
            ''' once per reader rather than once per row. A missing name makes
            ''' SqlDataReader.GetOrdinal throw IndexOutOfRangeException at that line, and the fields
            ''' after it stay at 0. The result set must therefore carry all of these names,
            ''' including Level, Value and Count.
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
                ' The three extra columns are looked up between Disabled and Office. Their
                ' position in this list has no effect on their ordinals, which come from the
                ' result set.
                _Level = GartaNiaDB.SQLDataReader.GetOrdinal("Level")
                _Value = GartaNiaDB.SQLDataReader.GetOrdinal("Value")
                _Count = GartaNiaDB.SQLDataReader.GetOrdinal("Count")
                _Office = GartaNiaDB.SQLDataReader.GetOrdinal("Office")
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
                _IsDefinedBySetting = GartaNiaDB.SQLDataReader.GetOrdinal("IsDefinedBySetting")
                _Blocked = GartaNiaDB.SQLDataReader.GetOrdinal("Blocked")
                _TimeLimitedLogin = GartaNiaDB.SQLDataReader.GetOrdinal("TimeLimitedLogin")
                _LoginFromDate = GartaNiaDB.SQLDataReader.GetOrdinal("LoginFromDate")
                _LoginToDate = GartaNiaDB.SQLDataReader.GetOrdinal("LoginToDate")
            End Sub

            ''' <summary>
            ''' As in SelectById, each Get reads the current row at its cached position, so the
            ''' returned values always belong to the row the reader is on at the time of the call.
            ''' </summary>
            Public ReadOnly Property UserId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(Me._UserId)
                End Get
            End Property

            Public ReadOnly Property Account() As String
                Get
                    Return GartaNiaDB.GetString(Me._Account)
                End Get
            End Property

            Public ReadOnly Property Domain() As String
                Get
                    Return GartaNiaDB.GetString(Me._Domain)
                End Get
            End Property

            Public ReadOnly Property HomeDirectory() As String
                Get
                    Return GartaNiaDB.GetString(Me._HomeDirectory)
                End Get
            End Property

            Public ReadOnly Property FirstName() As String
                Get
                    Return GartaNiaDB.GetString(Me._FirstName)
                End Get
            End Property

            Public ReadOnly Property LastName() As String
                Get
                    Return GartaNiaDB.GetString(Me._LastName)
                End Get
            End Property

            Public ReadOnly Property UserName() As String
                Get
                    Return GartaNiaDB.GetString(Me._UserName)
                End Get
            End Property

            Public ReadOnly Property Initials() As String
                Get
                    Return GartaNiaDB.GetString(Me._Initials)
                End Get
            End Property

            Public ReadOnly Property Description() As String
                Get
                    Return GartaNiaDB.GetString(Me._Description)
                End Get
            End Property

            Public ReadOnly Property WebPage() As String
                Get
                    Return GartaNiaDB.GetString(Me._WebPage)
                End Get
            End Property

            Public ReadOnly Property Title() As String
                Get
                    Return GartaNiaDB.GetString(Me._Title)
                End Get
            End Property

            Public ReadOnly Property Department() As String
                Get
                    Return GartaNiaDB.GetString(Me._Department)
                End Get
            End Property

            Public ReadOnly Property Company() As String
                Get
                    Return GartaNiaDB.GetString(Me._Company)
                End Get
            End Property

            Public ReadOnly Property Manager() As Integer
                Get
                    Return GartaNiaDB.GetInteger(Me._Manager)
                End Get
            End Property

            Public ReadOnly Property Touched() As Date
                Get
                    Return GartaNiaDB.GetDateTime(Me._Touched)
                End Get
            End Property

            Public ReadOnly Property Language() As Integer
                Get
                    Return GartaNiaDB.GetInteger(Me._Language)
                End Get
            End Property

            Public ReadOnly Property DefaultDocumentStoreId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(Me._DefaultDocumentStoreId)
                End Get
            End Property

            Public ReadOnly Property SynchronizeSource() As Integer
                Get
                    Return GartaNiaDB.GetInteger(Me._SynchronizeSource)
                End Get
            End Property

            Public ReadOnly Property SynchronizeFlag() As Integer
                Get
                    Return GartaNiaDB.GetInteger(Me._SynchronizeFlag)
                End Get
            End Property

            Public ReadOnly Property Sid() As String
                Get
                    Return GartaNiaDB.GetString(Me._Sid)
                End Get
            End Property

            Public ReadOnly Property DistinguishedName() As String
                Get
                    Return GartaNiaDB.GetString(Me._DistinguishedName)
                End Get
            End Property

            Public ReadOnly Property Disabled() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(Me._Disabled)
                End Get
            End Property

            ''' <summary>
            ''' Read as Integer, while Value below is read as String. The getter fixes the expected
            ''' type, so a change to a column's type in the result set has to be matched by a change
            ''' of getter here.
            ''' </summary>
            Public ReadOnly Property Level() As Integer
                Get
                    Return GartaNiaDB.GetInteger(Me._Level)
                End Get
            End Property

            Public ReadOnly Property Value() As String
                Get
                    Return GartaNiaDB.GetString(Me._Value)
                End Get
            End Property

            ''' <summary>
            ''' Count is an ordinary column read through GetInteger. It is not the number of rows
            ''' the reader holds, which this wrapper never computes.
            ''' </summary>
            Public ReadOnly Property Count() As Integer
                Get
                    Return GartaNiaDB.GetInteger(Me._Count)
                End Get
            End Property

            Public ReadOnly Property Office() As String
                Get
                    Return GartaNiaDB.GetString(Me._Office)
                End Get
            End Property

            Public ReadOnly Property Hidden() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(Me._Hidden)
                End Get
            End Property

            Public ReadOnly Property HomeDirFixed() As String
                Get
                    Return GartaNiaDB.GetString(Me._HomeDirFixed)
                End Get
            End Property

            Public ReadOnly Property UserType() As Integer
                Get
                    Return GartaNiaDB.GetInteger(Me._UserType)
                End Get
            End Property

            Public ReadOnly Property HasPassword() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(Me._HasPassword)
                End Get
            End Property

            Public ReadOnly Property NemIdPid() As String
                Get
                    Return GartaNiaDB.GetString(Me._NemIdPid)
                End Get
            End Property

            Public ReadOnly Property DefaultPageId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(Me._DefaultPageId)
                End Get
            End Property

            Public ReadOnly Property AccessClient() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(Me._AccessClient)
                End Get
            End Property

            Public ReadOnly Property AccessPortal() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(Me._AccessPortal)
                End Get
            End Property

            Public ReadOnly Property AccessMobile() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(Me._AccessMobile)
                End Get
            End Property

            Public ReadOnly Property AccessRelation() As Integer
                Get
                    Return GartaNiaDB.GetInteger(Me._AccessRelation)
                End Get
            End Property

            Public ReadOnly Property PrimaryDepartment() As Integer
                Get
                    Return GartaNiaDB.GetInteger(Me._PrimaryDepartment)
                End Get
            End Property

            Public ReadOnly Property IsDefinedBySetting() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(Me._IsDefinedBySetting)
                End Get
            End Property

            Public ReadOnly Property Blocked() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(Me._Blocked)
                End Get
            End Property

            Public ReadOnly Property TimeLimitedLogin() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(Me._TimeLimitedLogin)
                End Get
            End Property

            ''' <summary>
            ''' LoginFromDate and LoginToDate are read without reference to TimeLimitedLogin above.
            ''' No check ties the three together in this wrapper.
            ''' </summary>
            Public ReadOnly Property LoginFromDate() As Date
                Get
                    Return GartaNiaDB.GetDateTime(Me._LoginFromDate)
                End Get
            End Property

            Public ReadOnly Property LoginToDate() As Date
                Get
                    Return GartaNiaDB.GetDateTime(Me._LoginToDate)
                End Get
            End Property
        End Class
#End Region


#Region "User Select All"
        ''' <summary>
        ''' Reader wrapper for the full user listing. It adds HDType, keeps CPR and CPRAccepted, and
        ''' leaves out Touched, Sid, DistinguishedName, SynchronizeFlag, CustomData, Blocked, the
        ''' login and password-date columns, and the signing, GUID and Auth columns that SelectById
        ''' maps.
        ''' </summary>
        Private Class UserLoadAll
            Inherits Provider.StoredProcedureWrapperBase

            ''' <summary>
            ''' Fields are declared in the order GetOrdinal fills them, which is also the order of
            ''' the properties below. That order exists only for reading the code. It does not have
            ''' to match the result set's column order, because each lookup goes by name.
            ''' </summary>
            Private _UserId As Integer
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
            Private _Disabled As Integer
            Private _Hidden As Integer
            Private _HomeDirFixed As Integer
            ''' <summary>
            ''' HDType is mapped here, but neither SelectById nor UserLoadByUserIdList reads it.
            ''' </summary>
            Private _HDType As Integer
            Private _UserType As Integer
            Private _HasPassword As Integer
            Private _NemIdPid As Integer
            Private _SynchronizeSource As Integer
            Private _DefaultPageId As Integer
            Private _AccessClient As Integer
            Private _AccessPortal As Integer
            Private _AccessMobile As Integer
            Private _AccessRelation As Integer
            Private _PrimaryDepartment As Integer
            Private _CPR As Integer
            Private _CPRAccepted As Integer
            Private _IsDefinedBySetting As Integer

            ''' <summary>
            ''' Same hand-off as the other wrappers: the reader goes to the base class and is
            ''' reached afterwards only through GartaNiaDB.
            ''' </summary>
            Public Sub New(ByVal dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            ''' <summary>
            ''' Resolves the 34 columns of this listing by name. A single missing name, for example
            ''' HDType when the result set lacks it, throws at that line and leaves the remaining
            ''' ordinals at 0, so their properties would read column 0.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _UserId = GartaNiaDB.SQLDataReader.GetOrdinal("UserId")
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
                _Disabled = GartaNiaDB.SQLDataReader.GetOrdinal("Disabled")
                _Hidden = GartaNiaDB.SQLDataReader.GetOrdinal("Hidden")
                _HomeDirFixed = GartaNiaDB.SQLDataReader.GetOrdinal("HomeDirFixed")
                _HDType = GartaNiaDB.SQLDataReader.GetOrdinal("HDType")
                _UserType = GartaNiaDB.SQLDataReader.GetOrdinal("UserType")
                _HasPassword = GartaNiaDB.SQLDataReader.GetOrdinal("HasPassword")
                _NemIdPid = GartaNiaDB.SQLDataReader.GetOrdinal("NemIdPid")
                _SynchronizeSource = GartaNiaDB.SQLDataReader.GetOrdinal("SynchronizeSource")
                _DefaultPageId = GartaNiaDB.SQLDataReader.GetOrdinal("DefaultPageId")
                _AccessClient = GartaNiaDB.SQLDataReader.GetOrdinal("AccessClient")
                _AccessPortal = GartaNiaDB.SQLDataReader.GetOrdinal("AccessPortal")
                _AccessMobile = GartaNiaDB.SQLDataReader.GetOrdinal("AccessMobile")
                _AccessRelation = GartaNiaDB.SQLDataReader.GetOrdinal("AccessRelation")
                _PrimaryDepartment = GartaNiaDB.SQLDataReader.GetOrdinal("PrimaryDepartment")
                _CPR = GartaNiaDB.SQLDataReader.GetOrdinal("CPR")
                ' Looked up as CprAccepted, as in SelectById. SqlDataReader's case-insensitive
                ' fallback lets this also match a column named CPRAccepted.
                _CPRAccepted = GartaNiaDB.SQLDataReader.GetOrdinal("CprAccepted")
                _IsDefinedBySetting = GartaNiaDB.SQLDataReader.GetOrdinal("IsDefinedBySetting")
            End Sub

            ''' <summary>
            ''' Every getter reads the row the reader is positioned on when it is called. Values
            ''' needed after the reader advances have to be copied out before it moves.
            ''' </summary>
            Public ReadOnly Property UserId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(Me._UserId)
                End Get
            End Property

            Public ReadOnly Property UserName() As String
                Get
                    Return GartaNiaDB.GetString(Me._UserName)
                End Get
            End Property

            Public ReadOnly Property Account() As String
                Get
                    Return GartaNiaDB.GetString(Me._Account)
                End Get
            End Property

            Public ReadOnly Property Domain() As String
                Get
                    Return GartaNiaDB.GetString(Me._Domain)
                End Get
            End Property

            Public ReadOnly Property HomeDirectory() As String
                Get
                    Return GartaNiaDB.GetString(Me._HomeDirectory)
                End Get
            End Property

            Public ReadOnly Property Language() As Integer
                Get
                    Return GartaNiaDB.GetInteger(Me._Language)
                End Get
            End Property

            Public ReadOnly Property DefaultDocumentStoreId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(Me._DefaultDocumentStoreId)
                End Get
            End Property

            Public ReadOnly Property Initials() As String
                Get
                    Return GartaNiaDB.GetString(Me._Initials)
                End Get
            End Property

            Public ReadOnly Property FirstName() As String
                Get
                    Return GartaNiaDB.GetString(Me._FirstName)
                End Get
            End Property

            Public ReadOnly Property LastName() As String
                Get
                    Return GartaNiaDB.GetString(Me._LastName)
                End Get
            End Property

            Public ReadOnly Property Description() As String
                Get
                    Return GartaNiaDB.GetString(Me._Description)
                End Get
            End Property

            Public ReadOnly Property Title() As String
                Get
                    Return GartaNiaDB.GetString(Me._Title)
                End Get
            End Property

            Public ReadOnly Property Department() As String
                Get
                    Return GartaNiaDB.GetString(Me._Department)
                End Get
            End Property

            Public ReadOnly Property Company() As String
                Get
                    Return GartaNiaDB.GetString(Me._Company)
                End Get
            End Property

            Public ReadOnly Property Manager() As Integer
                Get
                    Return GartaNiaDB.GetInteger(Me._Manager)
                End Get
            End Property

            Public ReadOnly Property Office() As String
                Get
                    Return GartaNiaDB.GetString(Me._Office)
                End Get
            End Property

            Public ReadOnly Property WebPage() As String
                Get
                    Return GartaNiaDB.GetString(Me._WebPage)
                End Get
            End Property

            Public ReadOnly Property Disabled() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(Me._Disabled)
                End Get
            End Property

            Public ReadOnly Property Hidden() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(Me._Hidden)
                End Get
            End Property

            Public ReadOnly Property HomeDirFixed() As String
                Get
                    Return GartaNiaDB.GetString(Me._HomeDirFixed)
                End Get
            End Property

            ''' <summary>
            ''' Read as Integer. SelectById and UserLoadByUserIdList expose no HDType property.
            ''' </summary>
            Public ReadOnly Property HDType() As Integer
                Get
                    Return GartaNiaDB.GetInteger(Me._HDType)
                End Get
            End Property

            Public ReadOnly Property UserType() As Integer
                Get
                    Return GartaNiaDB.GetInteger(Me._UserType)
                End Get
            End Property

            Public ReadOnly Property HasPassword() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(Me._HasPassword)
                End Get
            End Property

            Public ReadOnly Property NemIdPid() As String
                Get
                    Return GartaNiaDB.GetString(Me._NemIdPid)
                End Get
            End Property

            Public ReadOnly Property DefaultPageId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(Me._DefaultPageId)
                End Get
            End Property

            Public ReadOnly Property SynchronizeSource() As Integer
                Get
                    Return GartaNiaDB.GetInteger(Me._SynchronizeSource)
                End Get
            End Property

            Public ReadOnly Property AccessClient() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(Me._AccessClient)
                End Get
            End Property

            Public ReadOnly Property AccessPortal() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(Me._AccessPortal)
                End Get
            End Property

            Public ReadOnly Property AccessMobile() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(Me._AccessMobile)
                End Get
            End Property

            Public ReadOnly Property AccessRelation() As Integer
                Get
                    Return GartaNiaDB.GetInteger(Me._AccessRelation)
                End Get
            End Property

            Public ReadOnly Property PrimaryDepartment() As Integer
                Get
                    Return GartaNiaDB.GetInteger(Me._PrimaryDepartment)
                End Get
            End Property

            Public ReadOnly Property CPR() As String
                Get
                    ' Plain text through GetString, as in SelectById. This listing and SelectById
                    ' are the two wrappers here that expose CPR.
                    Return GartaNiaDB.GetString(Me._CPR)
                End Get
            End Property

            Public ReadOnly Property CPRAccepted() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(Me._CPRAccepted)
                End Get
            End Property


            ''' <summary>
            ''' Adding a column to this wrapper takes three matching parts: a field, a GetOrdinal
            ''' line that sets it, and a getter that reads it, with the column name spelled
            ''' consistently across them.
            ''' </summary>
            Public ReadOnly Property IsDefinedBySetting() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(Me._IsDefinedBySetting)
                End Get
            End Property
        End Class
#End Region 'UserLoadAll


        Partial Private Class UserLoadAllForSubstitution
            Inherits Provider.StoredProcedureWrapperBase

            ''' <summary>
            ''' Holds column positions for a substitution listing. The fields repeat those of
            ''' UserLoadAll, except CPR and CPRAccepted, and add SubstitutionDefined. Each is an
            ''' Integer index into GartaNiaDB's reader, and at its default of 0 it points at the
            ''' first column.
            ''' </summary>
            Private _UserId As Integer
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
            Private _Disabled As Integer
            Private _Hidden As Integer
            Private _HomeDirFixed As Integer
            Private _HDType As Integer
            Private _UserType As Integer
            Private _HasPassword As Integer
            ''' <summary>
            ''' This is the one column position that no other wrapper here declares. It is listed
            ''' between HasPassword and NemIdPid, an order that matters only for reading, since
            ''' ordinals come from names.
            ''' </summary>
            Private _SubstitutionDefined As Integer
            Private _NemIdPid As Integer
            Private _SynchronizeSource As Integer
            Private _DefaultPageId As Integer
            Private _AccessClient As Integer
            Private _AccessPortal As Integer
            Private _AccessMobile As Integer
            Private _AccessRelation As Integer
            Private _PrimaryDepartment As Integer
            Private _IsDefinedBySetting As Integer

            ''' <summary>
            ''' Hands the reader to StoredProcedureWrapperBase exactly as the other wrappers do,
            ''' without keeping a reference of its own.
            ''' </summary>
            Public Sub New(ByVal dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub

        End Class

    End Class
End Namespace

' Maps the columns of user and login-attempt result sets onto typed, read-only properties, so
' callers read rows by name rather than by position. Each nested class inherits
' StoredProcedureWrapperBase and overrides GetOrdinal to turn column names into positions held in
' Integer fields. Where a constructor is shown, it only hands the SqlDataReader to the base. Each
' property passes its stored position to a typed GartaNiaDB getter for the row under the reader.
' The required order is: put the reader on the intended result set, run GetOrdinal, then read
' properties for each row. Three classes describe user rows of 27 or 36 columns, and one describes
' a login attempt with its counters.
Imports GartaNia.Fundamentals.Company
Imports GartaNia.Fundamentals.Department
Imports GartaNia.Fundamentals.GartaNiaFileInfo
Imports GartaNia.Fundamentals.Signing
Imports GartaNia.Fundamentals.User
Imports GartaNia.Fundamentals.UserType
Imports System.Data.SqlTypes
Imports GartaNia.Fundamentals.Job
Imports StringHelperFunctions
Imports GartaNiaFundamentals
Imports GartaNia.Fundamentals.Exceptions
Imports GartaNia.Fundamentals.CustomerSetting
Imports GartaNia.Fundamentals.Placement

Namespace Model.Providers.Database

    Partial Public Class User
        Inherits Providers.Users.User


#Region "Inherited methods"

        Partial Private Class User_LoadAllowedViewObject
            Inherits Provider.StoredProcedureWrapperBase

            ''' <summary>
            ''' Resolves 27 column names into positions for this user shape.
            ''' SqlDataReader.GetOrdinal throws IndexOutOfRangeException when a name is absent, so
            ''' the result set must carry every one of these columns. Their order in the result set
            ''' does not matter, because each property uses the looked-up position rather than a
            ''' fixed index.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                ' SqlDataReader.GetOrdinal tries an exact-case match first and then falls back to
                ' a case-insensitive one. A procedure returning "userid" would therefore still
                ' resolve here. GetOrdinal reads only the result-set schema, so this lookup works
                ' before the first Read call.
                _UserId = GartaNiaDB.SQLDataReader.GetOrdinal("UserId")
                _Account = GartaNiaDB.SQLDataReader.GetOrdinal("Account")
                _Domain = GartaNiaDB.SQLDataReader.GetOrdinal("Domain")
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
                ' DefaultDocumentStoreId, SynchronizeSource and SynchronizeFlag are resolved here
                ' just as in the 36-column classes. This shape has no HomeDirectory, CustomData,
                ' HomeDirFixed, HasPassword, Access columns or PrimaryDepartment. That makes it
                ' the narrowest user row in this file: 36 minus those 9 columns gives 27.
                _DefaultDocumentStoreId = GartaNiaDB.SQLDataReader.GetOrdinal("DefaultDocumentStoreId")
                _SynchronizeSource = GartaNiaDB.SQLDataReader.GetOrdinal("SynchronizeSource")
                _SynchronizeFlag = GartaNiaDB.SQLDataReader.GetOrdinal("SynchronizeFlag")
                _Sid = GartaNiaDB.SQLDataReader.GetOrdinal("Sid")
                _DistinguishedName = GartaNiaDB.SQLDataReader.GetOrdinal("DistinguishedName")
                _Disabled = GartaNiaDB.SQLDataReader.GetOrdinal("Disabled")
                _Office = GartaNiaDB.SQLDataReader.GetOrdinal("Office")
                _Hidden = GartaNiaDB.SQLDataReader.GetOrdinal("Hidden")
                _UserType = GartaNiaDB.SQLDataReader.GetOrdinal("UserType")
                _NemIdPid = GartaNiaDB.SQLDataReader.GetOrdinal("NemIdPid")
                _DefaultPageId = GartaNiaDB.SQLDataReader.GetOrdinal("DefaultPageId")
                ' IsDefinedBySetting is the last of the 27 lookups. If the reader later moves with
                ' NextResult to a set of a different shape, these stored positions would point at
                ' whatever columns sit at the same indexes there.
                _IsDefinedBySetting = GartaNiaDB.SQLDataReader.GetOrdinal("IsDefinedBySetting")
            End Sub

            ''' <summary>
            ''' Nothing is cached in this class. Each read passes the stored position to GartaNiaDB
            ''' again, so the result depends on what GartaNiaDB holds when the property is read, not
            ''' on what it held when GetOrdinal ran.
            ''' </summary>
            Public ReadOnly Property UserId As Integer
                Get
                    ' The value is typed as Integer by GetInteger. The position passed in is
                    ' whatever GetOrdinal stored for "UserId", so if "UserId" were renamed in the
                    ' procedure, GetOrdinal would throw before this getter is ever reached.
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
            ''' Manager comes back as an Integer, unlike Department and Company, which are strings.
            ''' Turning that number into a user record is not done in this class.
            ''' </summary>
            Public ReadOnly Property Manager As Integer
                Get
                    Return GartaNiaDB.GetInteger(_Manager)
                End Get
            End Property

            ''' <summary>
            ''' Touched is read through GetDateTime, giving a Date. How a database NULL turns into a
            ''' Date value is decided by GartaNiaDB, not here.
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

            ''' <summary>
            ''' SynchronizeSource and SynchronizeFlag are handed back as raw Integers. No mapping to
            ''' named values happens in this class, so any meaning assigned to, say, 1 versus 2
            ''' lives with the caller.
            ''' </summary>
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
            ''' Disabled and Hidden are both read with GetBoolean. They are independent columns, so
            ''' a row can be disabled without being hidden, and the reverse.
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

            Public ReadOnly Property Hidden As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_Hidden)
                End Get
            End Property

            ''' <summary>
            ''' UserType is exposed as the raw Integer from the column. Nothing in this wrapper
            ''' converts it to another type.
            ''' </summary>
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
            ''' IsDefinedBySetting is the one Boolean that all three user shapes here resolve. Code
            ''' that handles rows from more than one of these classes can rely on this property
            ''' existing in each of them.
            ''' </summary>
            Public ReadOnly Property IsDefinedBySetting As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_IsDefinedBySetting)
                End Get
            End Property

        End Class


        ''' <summary>
        ''' Wraps a result set describing one login attempt together with counters about earlier
        ''' attempts. Each private field sits just above the property that reads it, and every field
        ''' holds a column position, not the value itself.
        ''' </summary>
        Private Class ClientMakeLoginAttemptInfo
            Inherits Provider.StoredProcedureWrapperBase

            ''' <summary>
            ''' Stores nothing of its own and only forwards the reader to the base constructor.
            ''' Until GetOrdinal runs, every position field below keeps the Integer default of 0, so
            ''' a premature property read would fetch column 0.
            ''' </summary>
            Public Sub New(ByVal dataReader As Microsoft.Data.SqlClient.SqlDataReader)
                MyBase.New(dataReader)

            End Sub

            ''' <summary>
            ''' Resolves 9 columns. Two properties carry names that differ from their columns:
            ''' ClientLoginId reads "WebLoginId" and PeriodFromLastAttempt reads
            ''' "MillisecondsPassed". When a column is renamed in the procedure, the string here
            ''' must change, while the property name can stay.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _ClientLoginId = GartaNiaDB.SQLDataReader.GetOrdinal("WebLoginId")
                _Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
                _IpAddress = GartaNiaDB.SQLDataReader.GetOrdinal("IpAddress")
                _Domain = GartaNiaDB.SQLDataReader.GetOrdinal("Domain")
                _LoginDate = GartaNiaDB.SQLDataReader.GetOrdinal("LoginDate")
                ' PeriodFromLastAttempt exposes whatever Integer the "MillisecondsPassed" column
                ' holds. If the column holds milliseconds, the Integer ceiling of 2,147,483,647
                ' corresponds to roughly 24.8 days, and 90000 would read as 90 seconds.
                _PeriodFromLastAttempt = GartaNiaDB.SQLDataReader.GetOrdinal("MillisecondsPassed")
                ' AttemptsByIp and AttemptsByName come from two separate columns. This class does
                ' no arithmetic or comparison on them; each is returned exactly as GetInteger
                ' yields it.
                _AttemptsByIp = GartaNiaDB.SQLDataReader.GetOrdinal("AttemptsByIp")
                _AttemptsByName = GartaNiaDB.SQLDataReader.GetOrdinal("AttemptsByName")
                _LoginType = GartaNiaDB.SQLDataReader.GetOrdinal("LoginType")
            End Sub

            ''' <summary>
            ''' This holds the position of "WebLoginId" in the result set, for example 0 if it is
            ''' the first column. It does not hold the login id, which is fetched again on every
            ''' read of ClientLoginId.
            ''' </summary>
            Private _ClientLoginId As Integer

            Public ReadOnly Property ClientLoginId As Integer
                Get
                    ' The number returned comes from the "WebLoginId" column. A caller searching
                    ' the procedure for "ClientLoginId" will not find that name there.
                    Return GartaNiaDB.GetInteger(_ClientLoginId)
                End Get
            End Property

            Private _LoginType As Integer

            ''' <summary>
            ''' LoginType is returned as a plain Integer. Whatever distinguishes one login type from
            ''' another is not mapped in this class.
            ''' </summary>
            Public ReadOnly Property LoginType As Integer
                Get
                    Return GartaNiaDB.GetInteger(_LoginType)
                End Get
            End Property

            Private _Name As Integer

            ''' <summary>
            ''' Name is a String property, while its backing field _Name is an Integer, because the
            ''' field stores the column position resolved in GetOrdinal.
            ''' </summary>
            Public ReadOnly Property Name As String
                Get
                    Return GartaNiaDB.GetString(_Name)
                End Get
            End Property

            Private _IpAddress As Integer

            ''' <summary>
            ''' IpAddress is handed back as text exactly as the column holds it. No parsing into an
            ''' address type is done here, so malformed values pass through unchanged.
            ''' </summary>
            Public ReadOnly Property IpAddress As String
                Get
                    Return GartaNiaDB.GetString(_IpAddress)
                End Get
            End Property

            Private _Domain As Integer

            Public ReadOnly Property Domain As String
                Get
                    Return GartaNiaDB.GetString(_Domain)
                End Get
            End Property

            Private _LoginDate As Integer

            ''' <summary>
            ''' LoginDate is typed as Date via GetDateTime. Each read fetches the value from the
            ''' current row again.
            ''' </summary>
            Public ReadOnly Property LoginDate As Date
                Get
                    Return GartaNiaDB.GetDateTime(_LoginDate)
                End Get
            End Property

            Private _PeriodFromLastAttempt As Integer

            ''' <summary>
            ''' The property name and the column name differ. Any change to how the procedure
            ''' computes "MillisecondsPassed" shows up here without a code change, as long as the
            ''' column stays an integer.
            ''' </summary>
            Public ReadOnly Property PeriodFromLastAttempt As Integer
                Get
                    Return GartaNiaDB.GetInteger(_PeriodFromLastAttempt)
                End Get
            End Property

            Private _AttemptsByIp As Integer

            ''' <summary>
            ''' AttemptsByIp reads its own column; it is not derived from AttemptsByName or from any
            ''' other property of this class.
            ''' </summary>
            Public ReadOnly Property AttemptsByIp As Integer
                Get
                    Return GartaNiaDB.GetInteger(_AttemptsByIp)
                End Get
            End Property

            Private _AttemptsByName As Integer

            ''' <summary>
            ''' AttemptsByName is the last of the nine columns. Like the others, it needs GetOrdinal
            ''' to have run first and the reader to be on a row.
            ''' </summary>
            Public ReadOnly Property AttemptsByName As Integer
                Get
                    Return GartaNiaDB.GetInteger(_AttemptsByName)
                End Get
            End Property
        End Class


        ''' <summary>
        ''' Wraps a 36-column user row. Compared with User_LoadAllowedViewObject, it adds home
        ''' directory, custom data, password presence, access and primary department columns. Its
        ''' position fields are declared at the bottom of the class, which has no effect in Visual
        ''' Basic.
        ''' </summary>
        Private Class LoadUserBySID
            Inherits Provider.StoredProcedureWrapperBase

            ''' <summary>
            ''' Only forwards the reader to the base. The 36 position fields keep their Integer
            ''' default of 0 until GetOrdinal runs.
            ''' </summary>
            Public Sub New(ByVal dataReader As Microsoft.Data.SqlClient.SqlDataReader)
                MyBase.New(dataReader)

            End Sub

            ''' <summary>
            ''' Resolves all 36 names, in the same order as UserLoadWeb and UserLoadMarkedAsWeb. The
            ''' three classes share no code, so adding or renaming a user column means editing each
            ''' of them separately.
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
                ' CustomData is resolved like any other column. Whatever structure its text has is
                ' not interpreted in this class.
                _CustomData = GartaNiaDB.SQLDataReader.GetOrdinal("CustomData")
                _Hidden = GartaNiaDB.SQLDataReader.GetOrdinal("Hidden")
                ' HomeDirFixed is resolved here and read later with GetString, so callers receive
                ' text, not a Boolean.
                _HomeDirFixed = GartaNiaDB.SQLDataReader.GetOrdinal("HomeDirFixed")
                _UserType = GartaNiaDB.SQLDataReader.GetOrdinal("UserType")
                ' HasPassword is a Boolean column. None of the 36 columns carries a password value
                ' itself; only its presence is exposed.
                _HasPassword = GartaNiaDB.SQLDataReader.GetOrdinal("HasPassword")
                _NemIdPid = GartaNiaDB.SQLDataReader.GetOrdinal("NemIdPid")
                _DefaultPageId = GartaNiaDB.SQLDataReader.GetOrdinal("DefaultPageId")
                ' AccessClient, AccessPortal and AccessMobile are later read as Booleans.
                ' AccessRelation, resolved next, is read as an Integer.
                _AccessClient = GartaNiaDB.SQLDataReader.GetOrdinal("AccessClient")
                _AccessPortal = GartaNiaDB.SQLDataReader.GetOrdinal("AccessPortal")
                _AccessMobile = GartaNiaDB.SQLDataReader.GetOrdinal("AccessMobile")
                _AccessRelation = GartaNiaDB.SQLDataReader.GetOrdinal("AccessRelation")
                ' PrimaryDepartment is an Integer column, separate from Department, which is read
                ' as a String.
                _PrimaryDepartment = GartaNiaDB.SQLDataReader.GetOrdinal("PrimaryDepartment")
                _IsDefinedBySetting = GartaNiaDB.SQLDataReader.GetOrdinal("IsDefinedBySetting")
            End Sub

            ''' <summary>
            ''' UserId is fetched from the current row through the position resolved above. Reading
            ''' it after the reader has moved past the last row depends on how GartaNiaDB handles
            ''' that state, not on this class.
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

            ''' <summary>
            ''' HomeDirectory is absent from User_LoadAllowedViewObject. A change from that wrapper
            ''' to this one gains this property but also requires the column in the result set.
            ''' </summary>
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

            ''' <summary>
            ''' CustomData is returned as the raw string from the column. Any parsing is left to the
            ''' caller.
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
            ''' Although named like a flag, HomeDirFixed is read with GetString. Comparing it to
            ''' True would rely on Visual Basic string conversion rather than on a Boolean column.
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
            ''' HasPassword comes back as a Boolean from its own column; it is not derived from any
            ''' other property.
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

            ''' <summary>
            ''' Each of the three access flags is read from its own column. A user row can carry any
            ''' combination of True and False across client, portal and mobile.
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
            ''' AccessRelation is an Integer, so it can carry more than two states. It is not
            ''' grouped with the three Boolean access flags.
            ''' </summary>
            Public ReadOnly Property AccessRelation As Integer
                Get
                    Return GartaNiaDB.GetInteger(_AccessRelation)
                End Get
            End Property

            ''' <summary>
            ''' PrimaryDepartment gives an Integer, while Department gives a String. The two come
            ''' from separate columns and are never reconciled here.
            ''' </summary>
            Public ReadOnly Property PrimaryDepartment As Integer
                Get
                    Return GartaNiaDB.GetInteger(_PrimaryDepartment)
                End Get
            End Property

            ''' <summary>
            ''' IsDefinedBySetting closes the 36-column shape. The procedure must still return the
            ''' column even if a caller never reads this property, because GetOrdinal resolves it
            ''' unconditionally.
            ''' </summary>
            Public ReadOnly Property IsDefinedBySetting As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_IsDefinedBySetting)
                End Get
            End Property

            ''' <summary>
            ''' Each field holds a zero-based column position set in GetOrdinal. Declaring them
            ''' after the properties changes nothing, since member order in a Visual Basic class
            ''' does not affect initialisation.
            ''' </summary>
            Private _HomeDirectory As Integer
            Private _UserId As Integer
            Private _Account As Integer
            Private _Domain As Integer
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
            Private _IsDefinedBySetting As Integer
        End Class


        ''' <summary>
        ''' Same 36-column user shape as LoadUserBySID, with identical column names, property types
        ''' and lookup order. The two are separate classes, so code taking one cannot take the other
        ''' without conversion.
        ''' </summary>
        Private Class UserLoadWeb
            Inherits Provider.StoredProcedureWrapperBase

            ''' <summary>
            ''' Position fields for the 36 columns, all defaulting to 0 until GetOrdinal assigns
            ''' them.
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
            Private _IsDefinedBySetting As Integer

            ''' <summary>
            ''' Forwards the reader to the base and sets nothing else.
            ''' </summary>
            Public Sub New(ByVal dataReader As Microsoft.Data.SqlClient.SqlDataReader)
                MyBase.New(dataReader)

            End Sub

            ''' <summary>
            ''' Resolves the same 36 names as LoadUserBySID. If a result set lacks any one of them,
            ''' for example "PrimaryDepartment", SqlDataReader.GetOrdinal throws
            ''' IndexOutOfRangeException and no property becomes usable.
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
                _AccessClient = GartaNiaDB.SQLDataReader.GetOrdinal("AccessClient")
                _AccessPortal = GartaNiaDB.SQLDataReader.GetOrdinal("AccessPortal")
                _AccessMobile = GartaNiaDB.SQLDataReader.GetOrdinal("AccessMobile")
                _AccessRelation = GartaNiaDB.SQLDataReader.GetOrdinal("AccessRelation")
                _PrimaryDepartment = GartaNiaDB.SQLDataReader.GetOrdinal("PrimaryDepartment")
                _IsDefinedBySetting = GartaNiaDB.SQLDataReader.GetOrdinal("IsDefinedBySetting")
            End Sub

            ''' <summary>
            ''' UserId is read from the row under the reader each time it is accessed. Two reads
            ''' separated by a call to Read can therefore return different users.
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

            ''' <summary>
            ''' HomeDirectory is returned as the raw column text; no path handling happens here.
            ''' </summary>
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
            ''' Touched goes through GetDateTime and so arrives as a Date.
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

            ''' <summary>
            ''' CustomData is passed through unparsed, as in LoadUserBySID.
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
            ''' HomeDirFixed is text here as well, read with GetString.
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
            ''' HasPassword reports only a Boolean; no password column exists in this shape.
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

            ''' <summary>
            ''' AccessClient is one of three independent Boolean access columns in this shape.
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
            ''' AccessRelation is the one access column read as an Integer rather than a Boolean.
            ''' </summary>
            Public ReadOnly Property AccessRelation As Integer
                Get
                    Return GartaNiaDB.GetInteger(_AccessRelation)
                End Get
            End Property

            ''' <summary>
            ''' PrimaryDepartment is a numeric column distinct from the Department string.
            ''' </summary>
            Public ReadOnly Property PrimaryDepartment As Integer
                Get
                    Return GartaNiaDB.GetInteger(_PrimaryDepartment)
                End Get
            End Property

            ''' <summary>
            ''' IsDefinedBySetting is resolved and read the same way as in the other two user
            ''' shapes.
            ''' </summary>
            Public ReadOnly Property IsDefinedBySetting As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_IsDefinedBySetting)
                End Get
            End Property

        End Class

        Partial Private Class UserLoadMarkedAsWeb
            Inherits Provider.StoredProcedureWrapperBase

            ''' <summary>
            ''' Position fields for all 36 user columns, even though this part of the partial class
            ''' defines properties for the first 21 of them.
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
            Private _IsDefinedBySetting As Integer

            ''' <summary>
            ''' Forwards the reader to the base and leaves every field at 0 until GetOrdinal runs.
            ''' </summary>
            Public Sub New(ByVal dataReader As Microsoft.Data.SqlClient.SqlDataReader)
                MyBase.New(dataReader)

            End Sub

            ''' <summary>
            ''' Resolves all 36 names, from "UserId" through "IsDefinedBySetting". The result set
            ''' must carry every one of them, including those that this part of the class does not
            ''' expose as properties, or GetOrdinal throws.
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
                ' CustomData, Hidden, HomeDirFixed and the columns after them are resolved here as
                ' well. Their positions are stored in this class even where no property in this
                ' part reads them.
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
                ' After this line all 36 positions are set. A new property added to this class can
                ' pass the matching field straight to a GartaNiaDB getter without a further
                ' lookup.
                _IsDefinedBySetting = GartaNiaDB.SQLDataReader.GetOrdinal("IsDefinedBySetting")
            End Sub

            ''' <summary>
            ''' UserId is read from the current row, with the same behaviour as in UserLoadWeb.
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
            ''' Manager is the Integer column, not a name string.
            ''' </summary>
            Public ReadOnly Property Manager As Integer
                Get
                    Return GartaNiaDB.GetInteger(_Manager)
                End Get
            End Property

            ''' <summary>
            ''' Touched is returned as a Date via GetDateTime.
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

            ''' <summary>
            ''' SynchronizeSource and SynchronizeFlag are raw Integers, with no mapping in this
            ''' class.
            ''' </summary>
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
            ''' Sid is returned as the column's text. No parsing into a security identifier type
            ''' happens here.
            ''' </summary>
            Public ReadOnly Property Sid As String
                Get
                    Return GartaNiaDB.GetString(_Sid)
                End Get
            End Property

            ''' <summary>
            ''' DistinguishedName is the 21st exposed column in this part of the class. Its position
            ''' was resolved in GetOrdinal together with the remaining 15.
            ''' </summary>
            Public ReadOnly Property DistinguishedName As String
                Get
                    Return GartaNiaDB.GetString(_DistinguishedName)
                End Get
            End Property


        End Class

#End Region

    End Class

End Namespace

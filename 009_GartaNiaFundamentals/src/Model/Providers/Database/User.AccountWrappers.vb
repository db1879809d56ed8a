' Defines the typed readers that the database-backed User provider uses to turn rows from its user
' lookup procedures into properties. Each nested wrapper derives from
' Provider.StoredProcedureWrapperBase and reads from the base class's SQLDataReader. GetOrdinal
' resolves each needed column name to a position, and one read-only property per column passes
' that position to a base helper such as GetString or GetBoolean. The wrappers differ in which
' columns they demand. The account lookup takes the common set, the NemIdPid lookup adds Blocked,
' and the account-and-domain lookup adds Blocked plus two Auth columns. Positions must be resolved
' before any property is read, and each property reads whichever row the reader is currently on.
Imports GartaNia.Fundamentals.GartaNiaDB

Namespace Model.Providers.Database

  Partial Public Class User
    Inherits GartaNia.Fundamentals.Model.Providers.Users.User

#Region "Stored Procedure Wrapper classes"

    Partial Private Class LoadUserByAccount
      Inherits Provider.StoredProcedureWrapperBase

      ''' <summary>
      ''' Resolves every column name to its position so the getters read by index instead of by
      ''' name. SqlDataReader.GetOrdinal throws IndexOutOfRangeException when the result set has no
      ''' column of that name, so each name listed must be returned by the procedure even if no
      ''' caller reads the property. Lookup is by name, so the order of these lines and of the
      ''' procedure's columns does not matter.
      ''' </summary>
      Protected Overrides Sub GetOrdinal()
        ' The value stored is the zero-based position of the column in the current result set. For
        ' a procedure whose select list starts UserId, Account, Domain, this line stores 0 and the
        ' next stores 1. The Domain lookup stores 2, so the Domain getter later passes 2 to
        ' GetString.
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
        ' Touched is resolved here with the other columns but is read through GetDateTime, so its
        ' column must hold a value that helper accepts. The same holds for LoginFromDate and
        ' LoginToDate further down.
        _Touched = SQLDataReader.GetOrdinal("Touched")
        _Language = SQLDataReader.GetOrdinal("Language")
        _DefaultDocumentStoreId = SQLDataReader.GetOrdinal("DefaultDocumentStoreId")
        _SynchronizeSource = SQLDataReader.GetOrdinal("SynchronizeSource")
        _SynchronizeFlag = SQLDataReader.GetOrdinal("SynchronizeFlag")
        _Sid = SQLDataReader.GetOrdinal("Sid")
        _DistinguishedName = SQLDataReader.GetOrdinal("DistinguishedName")
        _Disabled = SQLDataReader.GetOrdinal("Disabled")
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
        ' The login window is held in three independent columns. This method only records where
        ' each column sits; it neither checks that LoginFromDate precedes LoginToDate nor ties
        ' them to TimeLimitedLogin.
        _TimeLimitedLogin = SQLDataReader.GetOrdinal("TimeLimitedLogin")
        _LoginFromDate = SQLDataReader.GetOrdinal("LoginFromDate")
        _LoginToDate = SQLDataReader.GetOrdinal("LoginToDate")
        ' Because this is the last assignment, IsDefinedBySetting gets a position only when every
        ' earlier lookup succeeded. If a lookup above throws, this field and every field after the
        ' failing one keep their default of 0.
        _IsDefinedBySetting = SQLDataReader.GetOrdinal("IsDefinedBySetting")
      End Sub

      ''' <summary>
      ''' Nothing is cached in this class. Each getter passes the stored position to the base helper
      ''' on every access, so the value follows the row the reader is on at that moment.
      ''' </summary>
      Public ReadOnly Property UserId() As Integer
        Get
          Return GetInteger(_UserId)
        End Get
      End Property
      ''' <summary>
      ''' No trimming or case folding is done here, so Account and Domain come back exactly as
      ''' GetString yields them from the column.
      ''' </summary>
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
      ''' <summary>
      ''' Manager is read as an Integer through GetInteger, unlike the text columns around it.
      ''' Changing its column type in the procedure means changing both the property type and the
      ''' helper.
      ''' </summary>
      Public ReadOnly Property Manager() As Integer
        Get
          Return GetInteger(_Manager)
        End Get
      End Property
      Public ReadOnly Property Touched() As DateTime
        Get
          Return GetDateTime(_Touched)
        End Get
      End Property
      Public ReadOnly Property Language() As Integer
        Get
          Return GetInteger(_Language)
        End Get
      End Property
      Public ReadOnly Property DefaultDocumentStoreId() As Integer
        Get
          Return GetInteger(_DefaultDocumentStoreId)
        End Get
      End Property
      Public ReadOnly Property SynchronizeSource() As Integer
        Get
          Return GetInteger(_SynchronizeSource)
        End Get
      End Property
      Public ReadOnly Property SynchronizeFlag() As Integer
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
      ''' Disabled, Hidden and HasPassword all go through GetBoolean. This wrapper only reports the
      ''' stored flags and makes no access decision from them.
      ''' </summary>
      Public ReadOnly Property Disabled() As Boolean
        Get
          Return GetBoolean(_Disabled)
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
      ''' <summary>
      ''' HomeDirFixed is typed String and read through GetString, so callers receive it as text
      ''' rather than as a Boolean flag.
      ''' </summary>
      Public ReadOnly Property HomeDirFixed() As String
        Get
          Return GetString(_HomeDirFixed)
        End Get
      End Property
      Public ReadOnly Property UserType() As Integer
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
      ''' <summary>
      ''' DefaultPageId, like DefaultDocumentStoreId above, is returned as a plain Integer from
      ''' GetInteger, with no lookup of the row it refers to.
      ''' </summary>
      Public ReadOnly Property DefaultPageId() As Integer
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
      ''' AccessRelation goes through GetInteger while the other three access columns go through
      ''' GetBoolean. Changing the column's type in the procedure means changing the helper used
      ''' here.
      ''' </summary>
      Public ReadOnly Property AccessRelation() As Integer
        Get
          Return GetInteger(_AccessRelation)
        End Get
      End Property
      Public ReadOnly Property PrimaryDepartment() As Integer
        Get
          Return GetInteger(_PrimaryDepartment)
        End Get
      End Property
      ''' <summary>
      ''' TimeLimitedLogin is returned as stored. Nothing here combines it with LoginFromDate and
      ''' LoginToDate or compares those dates with the current time.
      ''' </summary>
      Public ReadOnly Property TimeLimitedLogin() As Boolean
        Get
          Return GetBoolean(_TimeLimitedLogin)
        End Get
      End Property
      ''' <summary>
      ''' Date is the Visual Basic alias for System.DateTime, so these two return the same type as
      ''' Touched.
      ''' </summary>
      Public ReadOnly Property LoginFromDate() As Date
        Get
          Return GetDateTime(_LoginFromDate)
        End Get
      End Property
      Public ReadOnly Property LoginToDate() As Date
        Get
          Return GetDateTime(_LoginToDate)
        End Get
      End Property
      ''' <summary>
      ''' IsDefinedBySetting reads the position assigned last in GetOrdinal. On a new instance where
      ''' an earlier lookup threw, that position is still 0, so this getter would read the first
      ''' column instead.
      ''' </summary>
      Public ReadOnly Property IsDefinedBySetting() As Boolean
        Get
          Return GetBoolean(_IsDefinedBySetting)
        End Get
      End Property
    End Class

    ''' <summary>
    ''' Wraps the reader returned by the account and domain lookup. Its result set must carry every
    ''' column the account lookup returns plus Blocked, AuthCreated and AuthSecretKey.
    ''' </summary>
    Private Class LoadByAccountAndDomain1
      Inherits Provider.StoredProcedureWrapperBase

      ''' <summary>
      ''' The reader is handed to the base class, which exposes it as SQLDataReader for the lookups
      ''' and getters below.
      ''' </summary>
      Public Sub New(ByVal dataReader As Microsoft.Data.SqlClient.SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      ''' <summary>
      ''' Each field holds a column position, not a column value, which is why all of them are
      ''' Integer whatever the column's data type. The names mirror the column names passed to
      ''' GetOrdinal below.
      ''' </summary>
      Private _UserId, _Account, _Domain, _HomeDirectory, _FirstName, _LastName, _UserName, _Initials, _Description, _WebPage, _Title, _Department, _Company, _Manager, _Touched, _Language, _DefaultDocumentStoreId As Integer
      ''' <summary>
      ''' Splitting the declarations over several lines changes nothing. All of these are instance
      ''' fields that start at 0 and are set only by GetOrdinal.
      ''' </summary>
      Private _SynchronizeSource, _SynchronizeFlag, _Sid, _DistinguishedName, _Disabled, _Office, _CustomData, _Hidden, _HomeDirFixed, _UserType, _HasPassword, _NemIdPid, _DefaultPageId, _AccessClient As Integer
      Private _AccessPortal, _AccessMobile, _AccessRelation, _PrimaryDepartment, _TimeLimitedLogin, _LoginFromDate, _LoginToDate As Integer
      ''' <summary>
      ''' Blocked is also looked up by LoadUserByNemIdPid. AuthCreated and AuthSecretKey are looked
      ''' up only by this wrapper.
      ''' </summary>
      Private _Blocked As Integer
      ''' <summary>
      ''' IsDefinedBySetting is declared apart from the groups above, but it is resolved and read
      ''' the same way.
      ''' </summary>
      Private _IsDefinedBySetting As Integer
      ''' <summary>
      ''' AuthCreated's position is used with GetDateTime, while AuthSecretKey's position goes
      ''' straight to the reader's indexer.
      ''' </summary>
      Private _AuthCreated, _AuthSecretKey As Integer

      ''' <summary>
      ''' This lookup takes three more names than the account wrapper: Blocked, AuthCreated and
      ''' AuthSecretKey. A procedure that omits any of them throws here.
      ''' </summary>
      Protected Overrides Sub GetOrdinal()
        ' Up to LoginToDate these lookups duplicate the account wrapper's name for name. No
        ' wrapper reuses another's GetOrdinal, so a change to the shared column list has to be
        ' made in each wrapper separately.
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
        _TimeLimitedLogin = SQLDataReader.GetOrdinal("TimeLimitedLogin")
        _LoginFromDate = SQLDataReader.GetOrdinal("LoginFromDate")
        _LoginToDate = SQLDataReader.GetOrdinal("LoginToDate")
        ' A missing Blocked column throws at this line. IsDefinedBySetting, AuthCreated and
        ' AuthSecretKey are then left unassigned, and their getters would read column 0.
        _Blocked = SQLDataReader.GetOrdinal("Blocked")
        _IsDefinedBySetting = SQLDataReader.GetOrdinal("IsDefinedBySetting")
        ' No other wrapper asks for these two columns, so only this procedure has to return them.
        _AuthCreated = SQLDataReader.GetOrdinal("AuthCreated")
        ' This is the final lookup, so reaching the end of the method means every position in this
        ' wrapper was resolved against the current result set.
        _AuthSecretKey = SQLDataReader.GetOrdinal("AuthSecretKey")
      End Sub

      ''' <summary>
      ''' The getters from here through LoginToDate repeat the account wrapper's, with the same
      ''' helper for each column. Values read for the same user through either wrapper therefore
      ''' come back with the same types.
      ''' </summary>
      Public ReadOnly Property UserId() As Integer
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
      Public ReadOnly Property Manager() As Integer
        Get
          Return GetInteger(_Manager)
        End Get
      End Property
      Public ReadOnly Property Touched() As DateTime
        Get
          Return GetDateTime(_Touched)
        End Get
      End Property
      Public ReadOnly Property Language() As Integer
        Get
          Return GetInteger(_Language)
        End Get
      End Property
      Public ReadOnly Property DefaultDocumentStoreId() As Integer
        Get
          Return GetInteger(_DefaultDocumentStoreId)
        End Get
      End Property
      Public ReadOnly Property SynchronizeSource() As Integer
        Get
          Return GetInteger(_SynchronizeSource)
        End Get
      End Property
      Public ReadOnly Property SynchronizeFlag() As Integer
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
      ''' Disabled is reported alongside Blocked further down. They are separate columns, and this
      ''' wrapper does not merge them into one state.
      ''' </summary>
      Public ReadOnly Property Disabled() As Boolean
        Get
          Return GetBoolean(_Disabled)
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
      Public ReadOnly Property UserType() As Integer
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
      Public ReadOnly Property DefaultPageId() As Integer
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
      ''' AccessRelation is read with GetInteger here as well, matching the account wrapper, so both
      ''' procedures must return it in a form that helper reads.
      ''' </summary>
      Public ReadOnly Property AccessRelation() As Integer
        Get
          Return GetInteger(_AccessRelation)
        End Get
      End Property
      Public ReadOnly Property PrimaryDepartment() As Integer
        Get
          Return GetInteger(_PrimaryDepartment)
        End Get
      End Property
      Public ReadOnly Property TimeLimitedLogin() As Boolean
        Get
          Return GetBoolean(_TimeLimitedLogin)
        End Get
      End Property
      Public ReadOnly Property LoginFromDate() As Date
        Get
          Return GetDateTime(_LoginFromDate)
        End Get
      End Property
      Public ReadOnly Property LoginToDate() As Date
        Get
          Return GetDateTime(_LoginToDate)
        End Get
      End Property
      ''' <summary>
      ''' Blocked is an addition to the shared column set. Reading it relies on the position set in
      ''' GetOrdinal, which succeeds only when the account-and-domain procedure returns that column.
      ''' </summary>
      Public ReadOnly Property Blocked() As Boolean
        Get
          Return GetBoolean(_Blocked)
        End Get
      End Property
      Public ReadOnly Property IsDefinedBySetting() As Boolean
        Get
          Return GetBoolean(_IsDefinedBySetting)
        End Get
      End Property
      ''' <summary>
      ''' AuthCreated goes through GetDateTime like Touched and the login dates. Whatever that
      ''' helper does with a NULL value therefore applies here too, unlike the key below.
      ''' </summary>
      Public ReadOnly Property AuthCreated() As DateTime
        Get
          Return GetDateTime(_AuthCreated)
        End Get
      End Property
      ''' <summary>
      ''' Unlike every other getter, this one bypasses the base helpers. It takes the raw object
      ''' from the reader's indexer and converts it with ToString, so it returns text for any column
      ''' type and does not get whatever NULL handling GetString applies.
      ''' </summary>
      Public ReadOnly Property AuthSecretKey() As String
        Get
          ' Item takes the position resolved in GetOrdinal and returns the column value as an
          ' Object. For a NULL column that object is DBNull.Value, so ToString yields DBNull's
          ' text rather than Nothing. Callers therefore cannot tell a NULL key from a stored empty
          ' one. Like the other getters, this reads the current row, so the reader must be
          ' positioned on a row when it runs.
          Return SQLDataReader.Item(_AuthSecretKey).ToString()
        End Get
      End Property
    End Class

    ''' <summary>
    ''' Wraps the reader returned by the NemIdPid lookup. It takes the same columns as
    ''' LoadByAccountAndDomain1 except AuthCreated and AuthSecretKey. Because those two are not
    ''' looked up here, this procedure does not need to return them.
    ''' </summary>
    Private Class LoadUserByNemIdPid
      Inherits Provider.StoredProcedureWrapperBase

      ''' <summary>
      ''' The constructor only forwards the reader to the base class. No column positions are known
      ''' until GetOrdinal has run, so a getter used before that would read column 0.
      ''' </summary>
      Public Sub New(ByVal dataReader As Microsoft.Data.SqlClient.SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      ''' <summary>
      ''' These fields match LoadByAccountAndDomain1's except for the two Auth positions. Each
      ''' wrapper keeps its own set because the same column name can sit at a different position in
      ''' each procedure's result.
      ''' </summary>
      Private _UserId, _Account, _Domain, _HomeDirectory, _FirstName, _LastName, _UserName, _Initials, _Description, _WebPage, _Title, _Department, _Company, _Manager, _Touched, _Language, _DefaultDocumentStoreId As Integer
      Private _SynchronizeSource, _SynchronizeFlag, _Sid, _DistinguishedName, _Disabled, _Office, _CustomData, _Hidden, _HomeDirFixed, _UserType, _HasPassword, _NemIdPid, _DefaultPageId, _AccessClient As Integer
      Private _AccessPortal, _AccessMobile, _AccessRelation, _PrimaryDepartment, _TimeLimitedLogin, _LoginFromDate, _LoginToDate As Integer
      ''' <summary>
      ''' Blocked is declared on its own line but is resolved and read like the other columns.
      ''' </summary>
      Private _Blocked As Integer
      Private _IsDefinedBySetting As Integer

      ''' <summary>
      ''' These are the same lookups as the account wrapper plus Blocked. A procedure that omits
      ''' Blocked fails here rather than when Blocked is first read.
      ''' </summary>
      Protected Overrides Sub GetOrdinal()
        ' Each wrapper instance resolves positions from its own reader. The values stored here are
        ' instance fields, so they are never shared with the account-and-domain wrapper, even
        ' where the names match.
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
        _TimeLimitedLogin = SQLDataReader.GetOrdinal("TimeLimitedLogin")
        _LoginFromDate = SQLDataReader.GetOrdinal("LoginFromDate")
        _LoginToDate = SQLDataReader.GetOrdinal("LoginToDate")
        _Blocked = SQLDataReader.GetOrdinal("Blocked")
        ' A normal return after this last lookup means every position, Blocked included, is set
        ' for this reader.
        _IsDefinedBySetting = SQLDataReader.GetOrdinal("IsDefinedBySetting")
      End Sub

      ''' <summary>
      ''' The property names and types match LoadByAccountAndDomain1's, minus AuthCreated and
      ''' AuthSecretKey. Code that needs only the shared columns and Blocked can read either wrapper
      ''' by the same names.
      ''' </summary>
      Public ReadOnly Property UserId() As Integer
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
      Public ReadOnly Property Manager() As Integer
        Get
          Return GetInteger(_Manager)
        End Get
      End Property
      Public ReadOnly Property Touched() As DateTime
        Get
          Return GetDateTime(_Touched)
        End Get
      End Property
      Public ReadOnly Property Language() As Integer
        Get
          Return GetInteger(_Language)
        End Get
      End Property
      Public ReadOnly Property DefaultDocumentStoreId() As Integer
        Get
          Return GetInteger(_DefaultDocumentStoreId)
        End Get
      End Property
      Public ReadOnly Property SynchronizeSource() As Integer
        Get
          Return GetInteger(_SynchronizeSource)
        End Get
      End Property
      Public ReadOnly Property SynchronizeFlag() As Integer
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
      Public ReadOnly Property Disabled() As Boolean
        Get
          Return GetBoolean(_Disabled)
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
      Public ReadOnly Property UserType() As Integer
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
      ''' NemIdPid is returned as the stored text. This wrapper does not compare it with the value
      ''' the lookup was run for.
      ''' </summary>
      Public ReadOnly Property NemIdPid() As String
        Get
          Return GetString(_NemIdPid)
        End Get
      End Property
      Public ReadOnly Property DefaultPageId() As Integer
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
      Public ReadOnly Property AccessRelation() As Integer
        Get
          Return GetInteger(_AccessRelation)
        End Get
      End Property
      Public ReadOnly Property PrimaryDepartment() As Integer
        Get
          Return GetInteger(_PrimaryDepartment)
        End Get
      End Property
      Public ReadOnly Property TimeLimitedLogin() As Boolean
        Get
          Return GetBoolean(_TimeLimitedLogin)
        End Get
      End Property
      Public ReadOnly Property LoginFromDate() As Date
        Get
          Return GetDateTime(_LoginFromDate)
        End Get
      End Property
      Public ReadOnly Property LoginToDate() As Date
        Get
          Return GetDateTime(_LoginToDate)
        End Get
      End Property
      ''' <summary>
      ''' Blocked is exposed by this wrapper and LoadByAccountAndDomain1 but not by
      ''' LoadUserByAccount.
      ''' </summary>
      Public ReadOnly Property Blocked() As Boolean
        Get
          Return GetBoolean(_Blocked)
        End Get
      End Property
      ''' <summary>
      ''' IsDefinedBySetting uses the position assigned last in GetOrdinal. If any lookup there
      ''' threw on a new instance, that position is still 0, and this getter would read the first
      ''' column.
      ''' </summary>
      Public ReadOnly Property IsDefinedBySetting() As Boolean
        Get
          Return GetBoolean(_IsDefinedBySetting)
        End Get
      End Property
    End Class

    Partial Private Class LoadUserByCpr
      Inherits Provider.StoredProcedureWrapperBase

      ''' <summary>
      ''' The Cpr wrapper is built over its own reader, just like the NemIdPid wrapper. Positions
      ''' resolved for one procedure's result therefore never carry over to the other.
      ''' </summary>
      Public Sub New(ByVal dataReader As Microsoft.Data.SqlClient.SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      ''' <summary>
      ''' Wraps the reader for the Cpr lookup and declares the same positions as LoadUserByNemIdPid,
      ''' including Blocked. As everywhere in this file, each field stays 0 until it is assigned
      ''' from GetOrdinal.
      ''' </summary>
      Private _UserId, _Account, _Domain, _HomeDirectory, _FirstName, _LastName, _UserName, _Initials, _Description, _WebPage, _Title, _Department, _Company, _Manager, _Touched, _Language, _DefaultDocumentStoreId As Integer
      Private _SynchronizeSource, _SynchronizeFlag, _Sid, _DistinguishedName, _Disabled, _Office, _CustomData, _Hidden, _HomeDirFixed, _UserType, _HasPassword, _NemIdPid, _DefaultPageId, _AccessClient As Integer
      Private _AccessPortal, _AccessMobile, _AccessRelation, _PrimaryDepartment, _TimeLimitedLogin, _LoginFromDate, _LoginToDate As Integer
      Private _Blocked As Integer
      Private _IsDefinedBySetting As Integer

    End Class

#End Region


  End Class

End Namespace

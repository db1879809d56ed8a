' Maps a user into an archive table row: every Archivable property carries the column's name, a
' short code (c1 to c19), two SQL type spellings and a description, and the metadata properties
' give the table name, folder, primary key and a self-referencing foreign key. The copy
' constructor flattens a Model.Users.User, including its primary email and primary address, into
' these columns. LoadAll builds the full row set keyed by UserId. It starts with a synthetic
' workflow user and then adds every visible and hidden user from the users model.
Imports GartaNia.Fundamentals.Model.Users

Namespace Model.Archiving

Public Class User
    Inherits Table

#Region "Attributes"
    ''' <summary>
    ''' The boolean argument is False only for UserId, Domain, FirstName and LastName, the four
    ''' columns that GetworkflowUser also fills for the synthetic row.
    ''' </summary>
    <Archivable()>
    <ArchivableColumnProperties("UserId", "c1", "INTEGER", "bigint", "", False, "User identifier", "")>
    Public Property UserId As Integer

    Public Const DomainMaxLength As Integer = 50
    <Archivable()>
    <ArchivableColumnProperties("DomainColumn", "c2", "NATIONAL CHARACTER VARYING(50)", "nvarchar(50)", "", False, "User domain", "")>
    Public Property Domain As String

    Public Const FirstNameMaxLength As Integer = 100
    <Archivable()>
    <ArchivableColumnProperties("FirstName", "c3", "NATIONAL CHARACTER VARYING(100)", "nvarchar(100)", "", False, "User first name", "")>
    Public Property FirstName As String

    Public Const LastNameMaxLength As Integer = 100
    <Archivable()>
    <ArchivableColumnProperties("LastName", "c4", "NATIONAL CHARACTER VARYING(100)", "nvarchar(100)", "", False, "User last name", "")>
    Public Property LastName As String

    Public Const InitialsMaxLength As Integer = 20
    <Archivable()>
    <ArchivableColumnProperties("Initials", "c5", "NATIONAL CHARACTER VARYING(20)", "nvarchar(20)", "", True, "User Initials", "")>
    Public Property Initials As String

    Public Const DescriptionMaxLength As Integer = 500
    <Archivable()>
    <ArchivableColumnProperties("Description", "c6", "NATIONAL CHARACTER VARYING(500)", "nvarchar(500)", "", True, "User description", "")>
    Public Property Description As String

    Public Const WebPageMaxLength As Integer = 100
    <Archivable()>
    <ArchivableColumnProperties("WebPage", "c7", "NATIONAL CHARACTER VARYING(100)", "nvarchar(100)", "", True, "User web page", "")>
    Public Property WebPage As String

    ''' <summary>
    ''' Unlike the other limits, this is a settable instance property rather than a constant; both
    ''' constructors set it to 64, matching the nvarchar(64) declared for Title.
    ''' </summary>
    Public Property TitleMaxLength As Integer
    <Archivable()>
    <ArchivableColumnProperties("Title", "c8", "NATIONAL CHARACTER VARYING(64)", "nvarchar(64)", "", True, "User title", "")>
    Public Property Title As String

    Public Const DepartmentMaxLength As Integer = 30
    <Archivable()>
    <ArchivableColumnProperties("Department", "c9", "NATIONAL CHARACTER VARYING(30)", "nvarchar(30)", "", True, "User department", "")>
    Public Property Department As String

    Public Const CompanyMaxLength As Integer = 30
    <Archivable()>
    <ArchivableColumnProperties("Company", "c10", "NATIONAL CHARACTER VARYING(30)", "nvarchar(30)", "", True, "User company", "")>
    Public Property Company As String

    ''' <summary>
    ''' Holds the manager's UserId, which the foreign key in ForeignKeys ties back to UserId in this
    ''' same table; when nothing is assigned it stays 0.
    ''' </summary>
    <Archivable()>
    <ArchivableColumnProperties("Manager", "c11", "INTEGER", "bigint", "", True, "User manager", "")>
    Public Property Manager As Integer

    ''' <summary>
    ''' Office and Street are declared as nvarchar(MAX) and have no MaxLength constant, unlike the
    ''' other text columns.
    ''' </summary>
    <Archivable()>
    <ArchivableColumnProperties("Office", "c12", "NATIONAL CHARACTER VARYING(2000)", "nvarchar(MAX)", "", True, "User office", "")>
    Public Property Office As String

    Public Const AccountMaxLength As Integer = 50
    <Archivable()>
    <ArchivableColumnProperties("Account", "c13", "NATIONAL CHARACTER VARYING(50)", "nvarchar(50)", "", True, "User account", "")>
    Public Property Account As String

    Public Const EmailMaxLength As Integer = 255
    <Archivable()>
    <ArchivableColumnProperties("Email", "c14", "NATIONAL CHARACTER VARYING(255)", "nvarchar(255)", "", True, "User email", "")>
    Public Property Email As String

    <Archivable()>
    <ArchivableColumnProperties("Street", "c15", "NATIONAL CHARACTER VARYING(2000)", "nvarchar(MAX)", "", True, "User street", "")>
    Public Property Street As String

    Public Const ZipCodeMaxLength As Integer = 20
    <Archivable()>
    <ArchivableColumnProperties("ZipCode", "c16", "NATIONAL CHARACTER VARYING(20)", "nvarchar(20)", "", True, "User zip code", "")>
    Public Property ZipCode As String

    Public Const CityMaxLength As Integer = 50
    <Archivable()>
    <ArchivableColumnProperties("City", "c17", "NATIONAL CHARACTER VARYING(50)", "nvarchar(50)", "", True, "User city", "")>
    Public Property City As String

    Public Const RegionMaxLength As Integer = 50
    <Archivable()>
    <ArchivableColumnProperties("Region", "c18", "NATIONAL CHARACTER VARYING(50)", "nvarchar(50)", "", True, "User region", "")>
    Public Property Region As String

    Public Const CountryMaxLength As Integer = 50
    <Archivable()>
    <ArchivableColumnProperties("Country", "c19", "NATIONAL CHARACTER VARYING(50)", "nvarchar(50)", "", True, "User country", "")>
    Public Property Country As String

#End Region

#Region "Constructor"
    ''' <summary>
    ''' Creates an empty row; Instance calls it with Nothing to reach the metadata without a real
    ''' provider.
    ''' </summary>
    Friend Sub New(ByVal provider As Provider)
        MyBase.New(provider)
        Me.TitleMaxLength = 64
    End Sub

    ''' <summary>
    ''' Copies one user into the archive shape; fields with no source value keep their defaults
    ''' (Nothing for strings).
    ''' </summary>
    Friend Sub New(ByVal provider As Provider, originalItem As Model.Users.User)
        MyBase.New(provider)

        Me.TitleMaxLength = 64

        Me.UserId = originalItem.UserId

        Me.Account = originalItem.Account
        Me.Domain = originalItem.Domain

        Me.FirstName = originalItem.FirstName
        Me.LastName = originalItem.LastName
        Me.Initials = originalItem.Initials
        Me.Description = originalItem.Description
        Me.WebPage = originalItem.WebPage

        Me.Title = originalItem.Title
        Me.Department = originalItem.Department
        Me.Company = originalItem.Company
        ' The source exposes the manager as ManagerId; only that identifier is archived, not the
        ' manager object.
        Me.Manager = originalItem.ManagerId
        Me.Office = originalItem.Office

        ' Email stays Nothing when the user has no primary email address.
        If Not originalItem.PrimaryEmailAddress Is Nothing Then
            Me.Email = originalItem.PrimaryEmailAddress.Address
        End If

        ' All five address columns are filled together from the primary address, or all stay
        ' Nothing when there is none.
        If Not originalItem.PrimaryAddress Is Nothing Then
            Me.Street = originalItem.PrimaryAddress.Street
            Me.ZipCode = originalItem.PrimaryAddress.ZipCode
            Me.City = originalItem.PrimaryAddress.City
            Me.Region = originalItem.PrimaryAddress.Region
            Me.Country = originalItem.PrimaryAddress.Country
        End If

    End Sub
#End Region

#Region "Properties"
    ''' <summary>
    ''' Builds a new provider-less instance on every call, so callers can read table metadata
    ''' without loading data.
    ''' </summary>
    Public Shared Shadows ReadOnly Property Instance() As User
        Get
            Return New User(Nothing)
        End Get
    End Property

    Public Overrides ReadOnly Property NextColumnIndex() As Integer
        Get
            Return 0
        End Get
    End Property
#End Region

#Region "Metadata"
    ''' <summary>
    ''' TableName, Folder, TableDescription, PrimaryKey and ForeignKeys are fixed per class;
    ''' PrimaryKey and ForeignKeys return new objects on each read.
    ''' </summary>
    <Archivable()>
    Public Overrides ReadOnly Property TableName() As String
        Get
            Return "UserTable"
        End Get
    End Property

    <Archivable()>
    Public Overrides ReadOnly Property Folder() As String
        Get
            Return "table10"
        End Get
    End Property

    <Archivable()>
    Public Overrides ReadOnly Property TableDescription() As String
        Get
            Return "Table which contains users"
        End Get
    End Property

    <Archivable()>
    Public Overrides ReadOnly Property PrimaryKey As PrimaryKey
        Get
            Return New PrimaryKey("PK_UserId", "UserId")
        End Get
    End Property

    ''' <summary>
    ''' A single self-reference: Manager in UserTable points at UserId, so manager rows live in the
    ''' same archived table.
    ''' </summary>
    <Archivable()>
    Public Overrides ReadOnly Property ForeignKeys As List(Of ForeignKey)
        Get
            Dim _foreignKeys As List(Of ForeignKey) = New List(Of ForeignKey)
            _foreignKeys.Add(New ForeignKey("FK_UserTable_Manager_User_UserId", "UserTable", "Manager", "UserId"))
            Return _foreignKeys
        End Get
    End Property
#End Region

#Region "Collection"
    ''' <summary>
    ''' Throws ArgumentNullException before any loading when provider is Nothing. The resulting
    ''' order is the workflow user (key -2), then the users from LoadAll, then the hidden users.
    ''' </summary>
    Public Overloads Shared Function LoadAll(ByVal provider As Provider) As GartaNiaDictionary(Of Integer, User)
        Dim _list As New GartaNiaDictionary(Of Integer, User)
        If provider Is Nothing Then Throw New ArgumentNullException("provider")

        ' Added first, so its fixed key -2 is already taken before any real user is inserted.
        Dim workflowUser As User = GetworkflowUser(provider)
        _list.Add(workflowUser.UserId, workflowUser)

        ' Load all users and add them to the list
        Dim _originalUserList As GartaNiaObjectList(Of Model.Users.User) = Model.Users.User.LoadAll(provider)
        ' AddRange appends to the list returned by LoadAll itself, so hidden users are converted
        ' in the same loop as visible ones.
        _originalUserList.AddRange(Model.Users.User.LoadHidden(provider))
        For Each _originalUser As Model.Users.User In _originalUserList
            Dim _user As User = New User(provider, _originalUser)
            ' Keyed by the source UserId, which the copy constructor also stores in the row's
            ' UserId.
            _list.Add(_originalUser.UserId, _user)
        Next

        Return _list
    End Function

    ''' <summary>
    ''' Builds the synthetic row in memory only. Account, Domain, FirstName and LastName all hold
    ''' the same fixed text, and every other column keeps its default.
    ''' </summary>
    Private Overloads Shared Function GetworkflowUser(provider As Provider) As User
        Dim _return As User = New User(provider)

        ' The userid given as minus two is destinated for workflows.
        _return.Account = "gartaniataskrunner"
        _return.UserId = -2
        _return.Domain = "gartaniataskrunner"
        _return.FirstName = "gartaniataskrunner"
        _return.LastName = "gartaniataskrunner"

        Return _return
    End Function
#End Region

End Class
End Namespace

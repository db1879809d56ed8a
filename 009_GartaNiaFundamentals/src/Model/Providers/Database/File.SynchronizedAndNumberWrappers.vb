Imports GartaNia.Fundamentals.GartaNiaDB
Imports GartaNia.Fundamentals.Model.Providers.Database.Provider
Imports GartaNia.Fundamentals.Enums

Namespace Model.Providers.Database
Partial Public Class File
  Inherits Model.Providers.File

  ''' <summary>
  ''' Reader for the row set returned when a file is loaded by synchronize source and identifier. It
  ''' maps the widest column set of the three readers, including Responsible, DocumentCount, the
  ''' offline flags, NearestOUName, PrimaryDepartment, CurrencyId and HasSubFiles. It is nested and
  ''' private, so only File can create it.
  ''' </summary>
  Private Class FileLoadBySynchronizeSourceAndId
    Inherits Provider.StoredProcedureWrapperBase

#Region "  Attributes  "

    '''<summary>The ID of a file</summary>
    Private _FileID As Integer
    '''<summary>The RefNodeId of a file</summary>
    Private _RefNodeId As Integer
    '''<summary>The NodeType of a file</summary>
    Private _NodeType As Integer
    '''<summary>The OUId of a file</summary>
    Private _OUId As Integer
    '''<summary>The RefFileId of a file</summary>
    Private _RefFileId As Integer
    '''<summary>The Year of a file</summary>
    Private _Year As Integer
    '''<summary>The Sequence of a file</summary>
    Private _Sequence As Integer
    '''<summary>The Title of a file</summary>
    Private _Title As Integer
    '''<summary>The Type of a file</summary>
    Private _Type As Integer
    '''<summary>The Sort of a file</summary>
    Private _Sort As Integer
    '''<summary>The GUID of a file</summary>
    Private _GUID As Integer
    '''<summary>The Created of a file</summary>
    Private _Created As Integer
    '''<summary>The CreatedBy of a file</summary>
    Private _CreatedBy As Integer
    '''<summary>The CreatedBy_Name of a file</summary>
    Private _CreatedBy_Name As Integer
    '''<summary>The LastEdited of a file</summary>
    Private _LastEdited As Integer
    '''<summary>The LastEditedBy of a file</summary>
    Private _LastEditedBy As Integer
    '''<summary>The LastEditedBy_Name of a file</summary>
    Private _LastEditedBy_Name As Integer
    '''<summary>The IsLockedBy of a file</summary>
    Private _IsLockedBy As Integer
    '''<summary>The CustomData of a file</summary>
    Private _CustomData As Integer
    '''<summary>The SearchData of a file</summary>
    Private _SearchData As Integer
    '''<summary>The Description of a file</summary>
    Private _Description As Integer
    '''<summary>The Number of a file</summary>
    Private _Number As Integer
    '''<summary>The Responsible of a file</summary>
    Private _Responsible As Integer
    '''<summary>The Status of a file</summary>
    Private _Status As Integer
    '''<summary>The StatusChanged of a file</summary>
    Private _StatusChanged As Integer
    '''<summary>The StatusChangedBy of a file</summary>
    Private _StatusChangedBy As Integer
    '''<summary>The StatusChangedBy_Name of a file</summary>
    Private _StatusChangedBy_Name As Integer
    '''<summary>The ColumnView of a file</summary>
    Private _ColumnView As Integer
    '''<summary>The DocumentCount of a file</summary>
    Private _DocumentCount As Integer
    '''<summary>The IsOffline of a file</summary>
    Private _IsOffline As Integer
    '''<summary>The SynchronizeSource of a file</summary>
    Private _SynchronizeSource As Integer
    '''<summary>The SynchronizeIdentifier of a file</summary>
    Private _SynchronizeIdentifier As Integer
    '''<summary>The FullOffline of a file</summary>
    Private _FullOffline As Integer
    '''<summary>The HasShortcut of a file</summary>
    Private _HasShortcut As Integer
    '''<summary>The ArchivingAction of a file</summary>
    Private _ArchivingAction As Integer
    '''<summary>The HasWebPage of a file</summary>
    Private _HasWebPage As Integer
    '''<summary>The AutomaticDiscardingCodeId of a file</summary>
    Private _AutomaticDiscardingCodeId As Integer
    '''<summary>The AutomaticDiscardingState of a file</summary>
    Private _AutomaticDiscardingState As Integer
    '''<summary>The TreeNodeFont of a file</summary>
    Private _TreeNodeFont As Integer
    '''<summary>The PermissionRootRecordId of a file</summary>
    Private _PermissionRootRecordId As Integer
    '''<summary>The PermissionRootTableId of a file</summary>
    Private _PermissionRootTableId As Integer
    '''<summary>The PermissionsDisconnected of a file</summary>
    Private _PermissionsDisconnected As Integer
    '''<summary>The JournalDate of a file</summary>
    Private _JournalDate As Integer
    '''<summary>The FinishDate of a file</summary>
    Private _FinishDate As Integer
    '''<summary>The IdentityType of a file</summary>
    Private _IdentityType As Integer
    '''<summary>The identityValue of a file</summary>
    Private _identityValue As Integer
    '''<summary>The IdentityContactId of a file</summary>
    Private _IdentityContactId As Integer
    '''<summary>The Localization of a file</summary>
    Private _Localization As Integer
    '''<summary>The PublicAccess of a file</summary>
    Private _PublicAccess As Integer
    '''<summary>The PACReferenceId of a file</summary>
    Private _PACReferenceId As Integer
    '''<summary>The HasAgendaFolder of a file</summary>
    Private _HasAgendaFolder As Integer
    '''<summary>The CurrencyId of a file</summary>
    Private _CurrencyId As Integer
    '''<summary>The Locked of a file</summary>
    Private _Locked As Integer
    '''<summary>The NearestOUName of a file</summary>
    Private _NearestOUName As Integer
    '''<summary>The PrimaryDepartment of a file</summary>
    Private _PrimaryDepartment As Integer
    '''<summary>The LockDate of a file</summary>
    Private _LockDate As Integer
    '''<summary>The AutomaticDiscardingConflict of a file</summary>
    Private _AutomaticDiscardingConflict As Integer
    '''<summary>The HasSubFiles of a file</summary>
    Private _HasSubFiles As Integer

#End Region

    ''' <summary>
    ''' The reader is passed straight to the base class; this class keeps no copy of its own and
    ''' only stores column positions, which it reads through SQLDataReader.
    ''' </summary>
    Public Sub New(dataReader As Microsoft.Data.SqlClient.SqlDataReader)
      MyBase.New(dataReader)
    End Sub

    'NOTE: If the table or the stored procedure changed, this function does not fit any longer
    '   for example the columns to be read, when the table columns change.
    '   The variables are named as returned by the stored procedure.
    Protected Overrides Sub GetOrdinal()

      ' Every column listed here must be in the result set. SqlDataReader.GetOrdinal throws
      ' IndexOutOfRangeException for a missing name, so dropping or renaming one column in the
      ' procedure makes the whole reader fail before any property is read. Extra columns returned
      ' by the procedure are harmless and are simply not mapped.
      _FileID = SQLDataReader.GetOrdinal("FileID")
      _RefNodeId = SQLDataReader.GetOrdinal("RefNodeId")
      _NodeType = SQLDataReader.GetOrdinal("NodeType")
      _OUId = SQLDataReader.GetOrdinal("OUId")
      _RefFileId = SQLDataReader.GetOrdinal("RefFileId")
      _Year = SQLDataReader.GetOrdinal("Year")
      _Sequence = SQLDataReader.GetOrdinal("Sequence")
      _Title = SQLDataReader.GetOrdinal("Title")
      _Type = SQLDataReader.GetOrdinal("Type")
      _Sort = SQLDataReader.GetOrdinal("Sort")
      _GUID = SQLDataReader.GetOrdinal("GUID")
      _Created = SQLDataReader.GetOrdinal("Created")
      _CreatedBy = SQLDataReader.GetOrdinal("CreatedBy")
      ' The _Name columns carry the text that goes with the Integer in the preceding column, for
      ' example CreatedBy and CreatedBy_Name; both must be present in the result set.
      _CreatedBy_Name = SQLDataReader.GetOrdinal("CreatedBy_Name")
      _LastEdited = SQLDataReader.GetOrdinal("LastEdited")
      _LastEditedBy = SQLDataReader.GetOrdinal("LastEditedBy")
      _LastEditedBy_Name = SQLDataReader.GetOrdinal("LastEditedBy_Name")
      _IsLockedBy = SQLDataReader.GetOrdinal("IsLockedBy")
      _CustomData = SQLDataReader.GetOrdinal("CustomData")
      _SearchData = SQLDataReader.GetOrdinal("SearchData")
      _Description = SQLDataReader.GetOrdinal("Description")
      _Number = SQLDataReader.GetOrdinal("Number")
      _Responsible = SQLDataReader.GetOrdinal("Responsible")
      _Status = SQLDataReader.GetOrdinal("Status")
      _StatusChanged = SQLDataReader.GetOrdinal("StatusChanged")
      _StatusChangedBy = SQLDataReader.GetOrdinal("StatusChangedBy")
      _StatusChangedBy_Name = SQLDataReader.GetOrdinal("StatusChangedBy_Name")
      _ColumnView = SQLDataReader.GetOrdinal("ColumnView")
      _DocumentCount = SQLDataReader.GetOrdinal("DocumentCount")
      _IsOffline = SQLDataReader.GetOrdinal("IsOffline")
      _SynchronizeSource = SQLDataReader.GetOrdinal("SynchronizeSource")
      ' SynchronizeIdentifier is text while SynchronizeSource is an Integer; together they form
      ' the pair this reader's name refers to.
      _SynchronizeIdentifier = SQLDataReader.GetOrdinal("SynchronizeIdentifier")
      _FullOffline = SQLDataReader.GetOrdinal("FullOffline")
      _HasShortcut = SQLDataReader.GetOrdinal("HasShortcut")
      _ArchivingAction = SQLDataReader.GetOrdinal("ArchivingAction")
      _HasWebPage = SQLDataReader.GetOrdinal("HasWebPage")
      _AutomaticDiscardingCodeId = SQLDataReader.GetOrdinal("AutomaticDiscardingCodeId")
      _AutomaticDiscardingState = SQLDataReader.GetOrdinal("AutomaticDiscardingState")
      _TreeNodeFont = SQLDataReader.GetOrdinal("TreeNodeFont")
      _PermissionRootRecordId = SQLDataReader.GetOrdinal("PermissionRootRecordId")
      _PermissionRootTableId = SQLDataReader.GetOrdinal("PermissionRootTableId")
      _PermissionsDisconnected = SQLDataReader.GetOrdinal("PermissionsDisconnected")
      _JournalDate = SQLDataReader.GetOrdinal("JournalDate")
      _FinishDate = SQLDataReader.GetOrdinal("FinishDate")
      _IdentityType = SQLDataReader.GetOrdinal("IdentityType")
      ' GetOrdinal tries an exact match first and then a case-insensitive one, so the lower-case
      ' spelling still finds the column if the procedure capitalises it. The property keeps the
      ' lower-case name, which callers have to use as written.
      _identityValue = SQLDataReader.GetOrdinal("identityValue")
      _IdentityContactId = SQLDataReader.GetOrdinal("IdentityContactId")
      _Localization = SQLDataReader.GetOrdinal("Localization")
      _PublicAccess = SQLDataReader.GetOrdinal("PublicAccess")
      _PACReferenceId = SQLDataReader.GetOrdinal("PACReferenceId")
      _HasAgendaFolder = SQLDataReader.GetOrdinal("HasAgendaFolder")
      _CurrencyId = SQLDataReader.GetOrdinal("CurrencyId")
      _Locked = SQLDataReader.GetOrdinal("Locked")
      _NearestOUName = SQLDataReader.GetOrdinal("NearestOUName")
      _PrimaryDepartment = SQLDataReader.GetOrdinal("PrimaryDepartment")
      _LockDate = SQLDataReader.GetOrdinal("LockDate")
      _AutomaticDiscardingConflict = SQLDataReader.GetOrdinal("AutomaticDiscardingConflict")
      ' Last column mapped for this reader. A new column needs a field, a line here and a
      ' property; a line here without a matching column in the procedure makes the reader throw.
      _HasSubFiles = SQLDataReader.GetOrdinal("HasSubFiles")

    End Sub

    Public ReadOnly Property FileID As Integer
      Get
        ' Every property reads the current row at its cached position, so the value changes as the
        ' reader moves to the next row. Values a caller needs after that must be copied out first.
        Return GetInteger(_FileID)
      End Get
    End Property

    Public ReadOnly Property RefNodeId As Integer
      Get
        Return GetInteger(_RefNodeId)
      End Get
    End Property

    Public ReadOnly Property NodeType As Integer
      Get
        Return GetInteger(_NodeType)
      End Get
    End Property

    Public ReadOnly Property OUId As Integer
      Get
        Return GetInteger(_OUId)
      End Get
    End Property

    Public ReadOnly Property RefFileId As Integer
      Get
        Return GetInteger(_RefFileId)
      End Get
    End Property

    Public ReadOnly Property Year As Integer
      Get
        Return GetInteger(_Year)
      End Get
    End Property

    Public ReadOnly Property Sequence As Integer
      Get
        Return GetInteger(_Sequence)
      End Get
    End Property

    ''' <summary>
    ''' Title column position is held in an Integer field like every other column, even though the
    ''' property itself returns a String.
    ''' </summary>
    Public ReadOnly Property Title As String
      Get
        Return GetString(_Title)
      End Get
    End Property

    Public ReadOnly Property Type As Integer
      Get
        Return GetInteger(_Type)
      End Get
    End Property

    Public ReadOnly Property Sort As Double
      Get
        ' Sort is kept as Double so fractional sort keys survive. Assigning it to an Integer
        ' rounds to even, so 2.5 becomes 2 and 3.5 becomes 4, and two keys can collapse into one.
        Return GetDouble(_Sort)
      End Get
    End Property

    Public ReadOnly Property GUID As String
      Get
        ' GUID is read through the raw indexer and ToString instead of GetString because a
        ' uniqueidentifier column comes back as System.Guid, which GetString does not convert. A
        ' Guid turns into 36 characters, 32 hex digits with four hyphens, and a NULL becomes
        ' DBNull, whose ToString gives an empty string.
        Return SQLDataReader(_GUID).ToString
      End Get
    End Property

    Public ReadOnly Property Created As DateTime
      Get
        Return GetDateTime(_Created)
      End Get
    End Property

    Public ReadOnly Property CreatedBy As Integer
      Get
        Return GetInteger(_CreatedBy)
      End Get
    End Property

    Public ReadOnly Property CreatedBy_Name As String
      Get
        Return GetString(_CreatedBy_Name)
      End Get
    End Property

    Public ReadOnly Property LastEdited As DateTime
      Get
        Return GetDateTime(_LastEdited)
      End Get
    End Property

    Public ReadOnly Property LastEditedBy As Integer
      Get
        Return GetInteger(_LastEditedBy)
      End Get
    End Property

    Public ReadOnly Property LastEditedBy_Name As String
      Get
        Return GetString(_LastEditedBy_Name)
      End Get
    End Property

    Public ReadOnly Property IsLockedBy As Integer
      Get
        Return GetInteger(_IsLockedBy)
      End Get
    End Property

    Public ReadOnly Property CustomData As String
      Get
        Return GetString(_CustomData)
      End Get
    End Property

    Public ReadOnly Property SearchData As String
      Get
        Return GetString(_SearchData)
      End Get
    End Property

    Public ReadOnly Property Description As String
      Get
        Return GetString(_Description)
      End Get
    End Property

    Public ReadOnly Property Number As String
      Get
        Return GetString(_Number)
      End Get
    End Property

    Public ReadOnly Property Responsible As Integer
      Get
        Return GetInteger(_Responsible)
      End Get
    End Property

    Public ReadOnly Property Status As Integer
      Get
        Return GetInteger(_Status)
      End Get
    End Property

    Public ReadOnly Property StatusChanged As DateTime
      Get
        Return GetDateTime(_StatusChanged)
      End Get
    End Property

    Public ReadOnly Property StatusChangedBy As Integer
      Get
        Return GetInteger(_StatusChangedBy)
      End Get
    End Property

    Public ReadOnly Property StatusChangedBy_Name As String
      Get
        Return GetString(_StatusChangedBy_Name)
      End Get
    End Property

    Public ReadOnly Property ColumnView As Integer
      Get
        Return GetInteger(_ColumnView)
      End Get
    End Property

    Public ReadOnly Property DocumentCount As Integer
      Get
        Return GetInteger(_DocumentCount)
      End Get
    End Property

    ''' <summary>
    ''' Exposed as Integer, not Boolean, unlike the other flag-like columns of this reader; callers
    ''' compare it with a number.
    ''' </summary>
    Public ReadOnly Property IsOffline As Integer
      Get
        Return GetInteger(_IsOffline)
      End Get
    End Property

    Public ReadOnly Property SynchronizeSource As Integer
      Get
        Return GetInteger(_SynchronizeSource)
      End Get
    End Property

    Public ReadOnly Property SynchronizeIdentifier As String
      Get
        Return GetString(_SynchronizeIdentifier)
      End Get
    End Property

    ''' <summary>
    ''' Exposed as Integer like IsOffline; it is not treated as a Boolean flag.
    ''' </summary>
    Public ReadOnly Property FullOffline As Integer
      Get
        Return GetInteger(_FullOffline)
      End Get
    End Property

    Public ReadOnly Property HasShortcut As Boolean
      Get
        ' HasShortcut, HasWebPage and the other flags are read with GetBoolean, while IsOffline
        ' and FullOffline in the same reader are read with GetInteger. Changing a column between
        ' bit and int in the procedure therefore means changing the matching getter here as well.
        Return GetBoolean(_HasShortcut)
      End Get
    End Property

    Public ReadOnly Property ArchivingAction As Integer
      Get
        Return GetInteger(_ArchivingAction)
      End Get
    End Property

    Public ReadOnly Property HasWebPage As Boolean
      Get
        Return GetBoolean(_HasWebPage)
      End Get
    End Property

    Public ReadOnly Property AutomaticDiscardingCodeId As Integer
      Get
        Return GetInteger(_AutomaticDiscardingCodeId)
      End Get
    End Property

    Public ReadOnly Property AutomaticDiscardingState As Integer
      Get
        Return GetInteger(_AutomaticDiscardingState)
      End Get
    End Property

    Public ReadOnly Property TreeNodeFont As String
      Get
        Return GetString(_TreeNodeFont)
      End Get
    End Property

    Public ReadOnly Property PermissionRootRecordId As Integer
      Get
        Return GetInteger(_PermissionRootRecordId)
      End Get
    End Property

    Public ReadOnly Property PermissionRootTableId As Integer
      Get
        Return GetInteger(_PermissionRootTableId)
      End Get
    End Property

    Public ReadOnly Property PermissionsDisconnected As Boolean
      Get
        Return GetBoolean(_PermissionsDisconnected)
      End Get
    End Property

    Public ReadOnly Property JournalDate As DateTime
      Get
        Return GetDateTime(_JournalDate)
      End Get
    End Property

    Public ReadOnly Property FinishDate As DateTime
      Get
        Return GetDateTime(_FinishDate)
      End Get
    End Property

    Public ReadOnly Property IdentityType As Integer
      Get
        Return GetInteger(_IdentityType)
      End Get
    End Property

    ''' <summary>
    ''' Property name is lower-case to mirror the column name; callers must spell it this way.
    ''' </summary>
    Public ReadOnly Property identityValue As String
      Get
        Return GetString(_identityValue)
      End Get
    End Property

    Public ReadOnly Property IdentityContactId As Integer
      Get
        Return GetInteger(_IdentityContactId)
      End Get
    End Property

    Public ReadOnly Property Localization As String
      Get
        Return GetString(_Localization)
      End Get
    End Property

    ''' <summary>
    ''' PublicAccess is exposed as Integer, not Boolean, so it may hold more than two states.
    ''' </summary>
    Public ReadOnly Property PublicAccess As Integer
      Get
        Return GetInteger(_PublicAccess)
      End Get
    End Property

    Public ReadOnly Property PACReferenceId As Integer
      Get
        Return GetInteger(_PACReferenceId)
      End Get
    End Property

    Public ReadOnly Property HasAgendaFolder As Boolean
      Get
        Return GetBoolean(_HasAgendaFolder)
      End Get
    End Property

    Public ReadOnly Property CurrencyId As Integer
      Get
        Return GetInteger(_CurrencyId)
      End Get
    End Property

    Public ReadOnly Property Locked As Boolean
      Get
        Return GetBoolean(_Locked)
      End Get
    End Property

    Public ReadOnly Property NearestOUName As String
      Get
        Return GetString(_NearestOUName)
      End Get
    End Property

    Public ReadOnly Property PrimaryDepartment As Integer
      Get
        Return GetInteger(_PrimaryDepartment)
      End Get
    End Property

    ''' <summary>
    ''' LockDate is read next to Locked and IsLockedBy; all three come from the same row, so they
    ''' describe the same moment of the lock.
    ''' </summary>
    Public ReadOnly Property LockDate As DateTime
      Get
        Return GetDateTime(_LockDate)
      End Get
    End Property

    ''' <summary>
    ''' AutomaticDiscardingConflict is read as Boolean, while AutomaticDiscardingState in this
    ''' reader stays a plain Integer.
    ''' </summary>
    Public ReadOnly Property AutomaticDiscardingConflict As Boolean
      Get
        Return GetBoolean(_AutomaticDiscardingConflict)
      End Get
    End Property

    Public ReadOnly Property HasSubFiles As Boolean
      Get
        Return GetBoolean(_HasSubFiles)
      End Get
    End Property

  End Class

  ''' <summary>
  ''' Reader for the row set of the lookup by number without permission filtering. Its column set is
  ''' narrower than the synchronize reader and includes AutomaticDiscardedDate, which no other
  ''' reader here maps. Properties follow the column names exactly, so a renamed column needs a
  ''' matching change both here and in GetOrdinal.
  ''' </summary>
  Private Class File_GetFileByNumberNoPermission
    Inherits Provider.StoredProcedureWrapperBase

#Region "  Attributes  "

    '''<summary>The ID of a file</summary>
    Private _FileID As Integer
    '''<summary>The RefNodeId of a file</summary>
    Private _RefNodeId As Integer
    '''<summary>The NodeType of a file</summary>
    Private _NodeType As Integer
    '''<summary>The OUId of a file</summary>
    Private _OUId As Integer
    '''<summary>The RefFileId of a file</summary>
    Private _RefFileId As Integer
    '''<summary>The Year of a file</summary>
    Private _Year As Integer
    '''<summary>The Sequence of a file</summary>
    Private _Sequence As Integer
    '''<summary>The Title of a file</summary>
    Private _Title As Integer
    '''<summary>The Type of a file</summary>
    Private _Type As Integer
    '''<summary>The Sort of a file</summary>
    Private _Sort As Integer
    '''<summary>The GUID of a file</summary>
    Private _GUID As Integer
    '''<summary>The Created of a file</summary>
    Private _Created As Integer
    '''<summary>The CreatedBy of a file</summary>
    Private _CreatedBy As Integer
    '''<summary>The CreatedBy_Name of a file</summary>
    Private _CreatedBy_Name As Integer
    '''<summary>The LastEdited of a file</summary>
    Private _LastEdited As Integer
    '''<summary>The LastEditedBy of a file</summary>
    Private _LastEditedBy As Integer
    '''<summary>The LastEditedBy_Name of a file</summary>
    Private _LastEditedBy_Name As Integer
    '''<summary>The IsLockedBy of a file</summary>
    Private _IsLockedBy As Integer
    '''<summary>The CustomData of a file</summary>
    Private _CustomData As Integer
    '''<summary>The SearchData of a file</summary>
    Private _SearchData As Integer
    '''<summary>The Description of a file</summary>
    Private _Description As Integer
    '''<summary>The Number of a file</summary>
    Private _Number As Integer
    '''<summary>The Status of a file</summary>
    Private _Status As Integer
    '''<summary>The StatusChanged of a file</summary>
    Private _StatusChanged As Integer
    '''<summary>The StatusChangedBy of a file</summary>
    Private _StatusChangedBy As Integer
    '''<summary>The StatusChangedBy_Name of a file</summary>
    Private _StatusChangedBy_Name As Integer
    '''<summary>The ColumnView of a file</summary>
    Private _ColumnView As Integer
    '''<summary>The AutomaticDiscardingState of a file</summary>
    Private _AutomaticDiscardingState As Integer
    '''<summary>The AutomaticDiscardedDate of a file</summary>
    Private _AutomaticDiscardedDate As Integer
    '''<summary>The IdentityType of a file</summary>
    Private _IdentityType As Integer
    '''<summary>The identityValue of a file</summary>
    Private _identityValue As Integer
    '''<summary>The IdentityContactId of a file</summary>
    Private _IdentityContactId As Integer
    '''<summary>The Locked of a file</summary>
    Private _Locked As Integer
    '''<summary>The SynchronizeSource of a file</summary>
    Private _SynchronizeSource As Integer
    '''<summary>The SynchronizeIdentifier of a file</summary>
    Private _SynchronizeIdentifier As Integer
    '''<summary>The AutomaticDiscardingCodeId of a file</summary>
    Private _AutomaticDiscardingCodeId As Integer

#End Region

    ''' <summary>
    ''' The reader is handed to the base; column positions are resolved by the GetOrdinal override,
    ''' not in this constructor.
    ''' </summary>
    Public Sub New(dataReader As Microsoft.Data.SqlClient.SqlDataReader)
      MyBase.New(dataReader)
    End Sub

    'NOTE: If the table or the stored procedure changed, this function does not fit any longer
    '   for example the columns to be read, when the table columns change.
    '   The variables are named as returned by the stored procedure.
    Protected Overrides Sub GetOrdinal()

      ' This procedure returns a different column set from the other readers: it has
      ' AutomaticDiscardedDate and lacks Responsible, DocumentCount, the offline flags and the
      ' permission columns. Adding a name here that the procedure does not return makes GetOrdinal
      ' throw.
      _FileID = SQLDataReader.GetOrdinal("FileID")
      _RefNodeId = SQLDataReader.GetOrdinal("RefNodeId")
      _NodeType = SQLDataReader.GetOrdinal("NodeType")
      _OUId = SQLDataReader.GetOrdinal("OUId")
      _RefFileId = SQLDataReader.GetOrdinal("RefFileId")
      _Year = SQLDataReader.GetOrdinal("Year")
      _Sequence = SQLDataReader.GetOrdinal("Sequence")
      _Title = SQLDataReader.GetOrdinal("Title")
      _Type = SQLDataReader.GetOrdinal("Type")
      _Sort = SQLDataReader.GetOrdinal("Sort")
      _GUID = SQLDataReader.GetOrdinal("GUID")
      _Created = SQLDataReader.GetOrdinal("Created")
      _CreatedBy = SQLDataReader.GetOrdinal("CreatedBy")
      _CreatedBy_Name = SQLDataReader.GetOrdinal("CreatedBy_Name")
      _LastEdited = SQLDataReader.GetOrdinal("LastEdited")
      _LastEditedBy = SQLDataReader.GetOrdinal("LastEditedBy")
      _LastEditedBy_Name = SQLDataReader.GetOrdinal("LastEditedBy_Name")
      _IsLockedBy = SQLDataReader.GetOrdinal("IsLockedBy")
      _CustomData = SQLDataReader.GetOrdinal("CustomData")
      _SearchData = SQLDataReader.GetOrdinal("SearchData")
      _Description = SQLDataReader.GetOrdinal("Description")
      _Number = SQLDataReader.GetOrdinal("Number")
      _Status = SQLDataReader.GetOrdinal("Status")
      _StatusChanged = SQLDataReader.GetOrdinal("StatusChanged")
      _StatusChangedBy = SQLDataReader.GetOrdinal("StatusChangedBy")
      _StatusChangedBy_Name = SQLDataReader.GetOrdinal("StatusChangedBy_Name")
      _ColumnView = SQLDataReader.GetOrdinal("ColumnView")
      _AutomaticDiscardingState = SQLDataReader.GetOrdinal("AutomaticDiscardingState")
      _AutomaticDiscardedDate = SQLDataReader.GetOrdinal("AutomaticDiscardedDate")
      _IdentityType = SQLDataReader.GetOrdinal("IdentityType")
      ' Same lower-case column name as in the other readers; the lookup falls back to a
      ' case-insensitive match.
      _identityValue = SQLDataReader.GetOrdinal("identityValue")
      _IdentityContactId = SQLDataReader.GetOrdinal("IdentityContactId")
      _Locked = SQLDataReader.GetOrdinal("Locked")
      _SynchronizeSource = SQLDataReader.GetOrdinal("SynchronizeSource")
      _SynchronizeIdentifier = SQLDataReader.GetOrdinal("SynchronizeIdentifier")
      ' Last column mapped for this reader; keep this list equal to the columns the procedure
      ' returns.
      _AutomaticDiscardingCodeId = SQLDataReader.GetOrdinal("AutomaticDiscardingCodeId")

    End Sub

    Public ReadOnly Property FileID As Integer
      Get
        ' Read from the current row; the value changes when the reader moves on.
        Return GetInteger(_FileID)
      End Get
    End Property

    Public ReadOnly Property RefNodeId As Integer
      Get
        Return GetInteger(_RefNodeId)
      End Get
    End Property

    Public ReadOnly Property NodeType As Integer
      Get
        Return GetInteger(_NodeType)
      End Get
    End Property

    Public ReadOnly Property OUId As Integer
      Get
        Return GetInteger(_OUId)
      End Get
    End Property

    Public ReadOnly Property RefFileId As Integer
      Get
        Return GetInteger(_RefFileId)
      End Get
    End Property

    Public ReadOnly Property Year As Integer
      Get
        Return GetInteger(_Year)
      End Get
    End Property

    Public ReadOnly Property Sequence As Integer
      Get
        Return GetInteger(_Sequence)
      End Get
    End Property

    Public ReadOnly Property Title As String
      Get
        Return GetString(_Title)
      End Get
    End Property

    Public ReadOnly Property Type As Integer
      Get
        Return GetInteger(_Type)
      End Get
    End Property

    Public ReadOnly Property Sort As Double
      Get
        ' Kept as Double for the same reason as in the other readers; converting to Integer would
        ' round 2.5 to 2.
        Return GetDouble(_Sort)
      End Get
    End Property

    Public ReadOnly Property GUID As String
      Get
        ' Same raw read as the other readers: a Guid value becomes its 36 character hyphenated
        ' text, and a NULL becomes an empty string rather than Nothing.
        Return SQLDataReader(_GUID).ToString
      End Get
    End Property

    Public ReadOnly Property Created As DateTime
      Get
        Return GetDateTime(_Created)
      End Get
    End Property

    Public ReadOnly Property CreatedBy As Integer
      Get
        Return GetInteger(_CreatedBy)
      End Get
    End Property

    Public ReadOnly Property CreatedBy_Name As String
      Get
        Return GetString(_CreatedBy_Name)
      End Get
    End Property

    Public ReadOnly Property LastEdited As DateTime
      Get
        Return GetDateTime(_LastEdited)
      End Get
    End Property

    Public ReadOnly Property LastEditedBy As Integer
      Get
        Return GetInteger(_LastEditedBy)
      End Get
    End Property

    Public ReadOnly Property LastEditedBy_Name As String
      Get
        Return GetString(_LastEditedBy_Name)
      End Get
    End Property

    Public ReadOnly Property IsLockedBy As Integer
      Get
        Return GetInteger(_IsLockedBy)
      End Get
    End Property

    Public ReadOnly Property CustomData As String
      Get
        Return GetString(_CustomData)
      End Get
    End Property

    Public ReadOnly Property SearchData As String
      Get
        Return GetString(_SearchData)
      End Get
    End Property

    Public ReadOnly Property Description As String
      Get
        Return GetString(_Description)
      End Get
    End Property

    Public ReadOnly Property Number As String
      Get
        Return GetString(_Number)
      End Get
    End Property

    Public ReadOnly Property Status As Integer
      Get
        Return GetInteger(_Status)
      End Get
    End Property

    Public ReadOnly Property StatusChanged As DateTime
      Get
        Return GetDateTime(_StatusChanged)
      End Get
    End Property

    Public ReadOnly Property StatusChangedBy As Integer
      Get
        Return GetInteger(_StatusChangedBy)
      End Get
    End Property

    Public ReadOnly Property StatusChangedBy_Name As String
      Get
        Return GetString(_StatusChangedBy_Name)
      End Get
    End Property

    Public ReadOnly Property ColumnView As Integer
      Get
        Return GetInteger(_ColumnView)
      End Get
    End Property

    Public ReadOnly Property AutomaticDiscardingState As DiscardingState
      Get
        ' The Integer from GetInteger converts implicitly to DiscardingState here, while the other
        ' two readers expose the same column as a plain Integer. Enum conversion does not check
        ' that the number is a defined member, so a value the procedure adds later arrives
        ' unchanged as that number and not as an error.
        Return GetInteger(_AutomaticDiscardingState)
      End Get
    End Property

    ''' <summary>
    ''' This reader maps AutomaticDiscardingCodeId last in GetOrdinal, but the order of lookups has
    ''' no effect on the positions returned.
    ''' </summary>
    Public ReadOnly Property AutomaticDiscardingCodeId As Integer
      Get
        Return GetInteger(_AutomaticDiscardingCodeId)
      End Get
    End Property

    Public ReadOnly Property AutomaticDiscardedDate As Date
      Get
        ' Date is the Visual Basic alias for DateTime, so this property has the same type as
        ' Created and LastEdited even though it is spelled differently.
        Return GetDateTime(_AutomaticDiscardedDate)
      End Get
    End Property

    Public ReadOnly Property IdentityType As Integer
      Get
        Return GetInteger(_IdentityType)
      End Get
    End Property

    Public ReadOnly Property identityValue As String
      Get
        Return GetString(_identityValue)
      End Get
    End Property

    Public ReadOnly Property IdentityContactId As Integer
      Get
        Return GetInteger(_IdentityContactId)
      End Get
    End Property

    Public ReadOnly Property Locked As Boolean
      Get
        Return GetBoolean(_Locked)
      End Get
    End Property

    Public ReadOnly Property SynchronizeIdentifier As String
      Get
        Return GetString(_SynchronizeIdentifier)
      End Get
    End Property

    ''' <summary>
    ''' SynchronizeSource is declared after SynchronizeIdentifier here, the reverse of the field
    ''' order; property order has no effect on the columns read.
    ''' </summary>
    Public ReadOnly Property SynchronizeSource As Integer
      Get
        Return GetInteger(_SynchronizeSource)
      End Get
    End Property

  End Class

  Partial Private Class FileLoadByPartId
    Inherits Provider.StoredProcedureWrapperBase

#Region "  Attributes  "

    '''<summary>The ID of a file</summary>
    Private _FileID As Integer
    '''<summary>The RefNodeId of a file</summary>
    Private _RefNodeId As Integer
    '''<summary>The NodeType of a file</summary>
    Private _NodeType As Integer
    '''<summary>The OUId of a file</summary>
    Private _OUId As Integer
    '''<summary>The RefFileId of a file</summary>
    Private _RefFileId As Integer
    '''<summary>The Year of a file</summary>
    Private _Year As Integer
    '''<summary>The Sequence of a file</summary>
    Private _Sequence As Integer
    '''<summary>The Title of a file</summary>
    Private _Title As Integer
    '''<summary>The Type of a file</summary>
    Private _Type As Integer
    '''<summary>The Sort of a file</summary>
    Private _Sort As Integer
    '''<summary>The GUID of a file</summary>
    Private _GUID As Integer
    '''<summary>The Created of a file</summary>
    Private _Created As Integer
    '''<summary>The CreatedBy of a file</summary>
    Private _CreatedBy As Integer
    '''<summary>The CreatedBy_Name of a file</summary>
    Private _CreatedBy_Name As Integer
    '''<summary>The LastEdited of a file</summary>
    Private _LastEdited As Integer
    '''<summary>The LastEditedBy of a file</summary>
    Private _LastEditedBy As Integer
    '''<summary>The LastEditedBy_Name of a file</summary>
    Private _LastEditedBy_Name As Integer
    '''<summary>The IsLockedBy of a file</summary>
    Private _IsLockedBy As Integer
    '''<summary>The CustomData of a file</summary>
    Private _CustomData As Integer
    '''<summary>The SearchData of a file</summary>
    Private _SearchData As Integer
    '''<summary>The Description of a file</summary>
    Private _Description As Integer
    '''<summary>The Number of a file</summary>
    Private _Number As Integer
    '''<summary>The Status of a file</summary>
    Private _Status As Integer
    '''<summary>The StatusChanged of a file</summary>
    Private _StatusChanged As Integer
    '''<summary>The StatusChangedBy of a file</summary>
    Private _StatusChangedBy As Integer
    '''<summary>The StatusChangedBy_Name of a file</summary>
    Private _StatusChangedBy_Name As Integer
    '''<summary>The ColumnView of a file</summary>
    Private _ColumnView As Integer
    '''<summary>The SynchronizeSource of a file</summary>
    Private _SynchronizeSource As Integer
    '''<summary>The SynchronizeIdentifier of a file</summary>
    Private _SynchronizeIdentifier As Integer
    '''<summary>The HasShortcut of a file</summary>
    Private _HasShortcut As Integer
    '''<summary>The ArchivingAction of a file</summary>
    Private _ArchivingAction As Integer
    '''<summary>The HasWebPage of a file</summary>
    Private _HasWebPage As Integer
    '''<summary>The AutomaticDiscardingCodeId of a file</summary>
    Private _AutomaticDiscardingCodeId As Integer
    '''<summary>The AutomaticDiscardingState of a file</summary>
    Private _AutomaticDiscardingState As Integer
    '''<summary>The TreeNodeFont of a file</summary>
    Private _TreeNodeFont As Integer
    '''<summary>The PermissionRootRecordId of a file</summary>
    Private _PermissionRootRecordId As Integer
    '''<summary>The PermissionRootTableId of a file</summary>
    Private _PermissionRootTableId As Integer
    '''<summary>The PermissionsDisconnected of a file</summary>
    Private _PermissionsDisconnected As Integer
    '''<summary>The JournalDate of a file</summary>
    Private _JournalDate As Integer
    '''<summary>The FinishDate of a file</summary>
    Private _FinishDate As Integer
    '''<summary>The IdentityType of a file</summary>
    Private _IdentityType As Integer
    '''<summary>The identityValue of a file</summary>
    Private _identityValue As Integer
    '''<summary>The IdentityContactId of a file</summary>
    Private _IdentityContactId As Integer
    '''<summary>The PublicAccess of a file</summary>
    Private _PublicAccess As Integer
    '''<summary>The PACReferenceId of a file</summary>
    Private _PACReferenceId As Integer
    '''<summary>The Locked of a file</summary>
    Private _Locked As Integer
    '''<summary>The LockDate of a file</summary>
    Private _LockDate As Integer

#End Region

    ''' <summary>
    ''' FileLoadByPartId is partial: this part maps all columns in GetOrdinal but defines properties
    ''' only up to LastEditedBy_Name. Every column resolved in GetOrdinal must still exist in the
    ''' result set, even where its property is defined in the other part.
    ''' </summary>
    Public Sub New(dataReader As Microsoft.Data.SqlClient.SqlDataReader)
      MyBase.New(dataReader)
    End Sub

    'NOTE: If the table or the stored procedure changed, this function does not fit any longer
    '   for example the columns to be read, when the table columns change.
    '   The variables are named as returned by the stored procedure.
    Protected Overrides Sub GetOrdinal()

      ' Positions are looked up once per reader and cached in the fields, so the properties work
      ' by index and not by name. The order of these lines does not matter, but each field must be
      ' assigned here before its property is used, since an unassigned field stays 0 and would
      ' read the first column.
      _FileID = SQLDataReader.GetOrdinal("FileID")
      _RefNodeId = SQLDataReader.GetOrdinal("RefNodeId")
      _NodeType = SQLDataReader.GetOrdinal("NodeType")
      _OUId = SQLDataReader.GetOrdinal("OUId")
      _RefFileId = SQLDataReader.GetOrdinal("RefFileId")
      _Year = SQLDataReader.GetOrdinal("Year")
      _Sequence = SQLDataReader.GetOrdinal("Sequence")
      _Title = SQLDataReader.GetOrdinal("Title")
      _Type = SQLDataReader.GetOrdinal("Type")
      _Sort = SQLDataReader.GetOrdinal("Sort")
      _GUID = SQLDataReader.GetOrdinal("GUID")
      _Created = SQLDataReader.GetOrdinal("Created")
      _CreatedBy = SQLDataReader.GetOrdinal("CreatedBy")
      _CreatedBy_Name = SQLDataReader.GetOrdinal("CreatedBy_Name")
      _LastEdited = SQLDataReader.GetOrdinal("LastEdited")
      _LastEditedBy = SQLDataReader.GetOrdinal("LastEditedBy")
      _LastEditedBy_Name = SQLDataReader.GetOrdinal("LastEditedBy_Name")
      _IsLockedBy = SQLDataReader.GetOrdinal("IsLockedBy")
      _CustomData = SQLDataReader.GetOrdinal("CustomData")
      _SearchData = SQLDataReader.GetOrdinal("SearchData")
      _Description = SQLDataReader.GetOrdinal("Description")
      _Number = SQLDataReader.GetOrdinal("Number")
      _Status = SQLDataReader.GetOrdinal("Status")
      _StatusChanged = SQLDataReader.GetOrdinal("StatusChanged")
      _StatusChangedBy = SQLDataReader.GetOrdinal("StatusChangedBy")
      _StatusChangedBy_Name = SQLDataReader.GetOrdinal("StatusChangedBy_Name")
      _ColumnView = SQLDataReader.GetOrdinal("ColumnView")
      _SynchronizeSource = SQLDataReader.GetOrdinal("SynchronizeSource")
      _SynchronizeIdentifier = SQLDataReader.GetOrdinal("SynchronizeIdentifier")
      _HasShortcut = SQLDataReader.GetOrdinal("HasShortcut")
      _ArchivingAction = SQLDataReader.GetOrdinal("ArchivingAction")
      _HasWebPage = SQLDataReader.GetOrdinal("HasWebPage")
      _AutomaticDiscardingCodeId = SQLDataReader.GetOrdinal("AutomaticDiscardingCodeId")
      _AutomaticDiscardingState = SQLDataReader.GetOrdinal("AutomaticDiscardingState")
      _TreeNodeFont = SQLDataReader.GetOrdinal("TreeNodeFont")
      _PermissionRootRecordId = SQLDataReader.GetOrdinal("PermissionRootRecordId")
      _PermissionRootTableId = SQLDataReader.GetOrdinal("PermissionRootTableId")
      _PermissionsDisconnected = SQLDataReader.GetOrdinal("PermissionsDisconnected")
      _JournalDate = SQLDataReader.GetOrdinal("JournalDate")
      _FinishDate = SQLDataReader.GetOrdinal("FinishDate")
      _IdentityType = SQLDataReader.GetOrdinal("IdentityType")
      ' Same lower-case column name as in the other readers; the lookup falls back to a
      ' case-insensitive match.
      _identityValue = SQLDataReader.GetOrdinal("identityValue")
      _IdentityContactId = SQLDataReader.GetOrdinal("IdentityContactId")
      _PublicAccess = SQLDataReader.GetOrdinal("PublicAccess")
      _PACReferenceId = SQLDataReader.GetOrdinal("PACReferenceId")
      _Locked = SQLDataReader.GetOrdinal("Locked")
      ' Last column mapped for this reader; the properties for these later columns sit in the
      ' other part of this partial class.
      _LockDate = SQLDataReader.GetOrdinal("LockDate")

    End Sub

    Public ReadOnly Property FileID As Integer
      Get
        ' Read from the current row at the position cached in GetOrdinal; moving the reader
        ' changes the result.
        Return GetInteger(_FileID)
      End Get
    End Property

    Public ReadOnly Property RefNodeId As Integer
      Get
        Return GetInteger(_RefNodeId)
      End Get
    End Property

    Public ReadOnly Property NodeType As Integer
      Get
        Return GetInteger(_NodeType)
      End Get
    End Property

    Public ReadOnly Property OUId As Integer
      Get
        Return GetInteger(_OUId)
      End Get
    End Property

    Public ReadOnly Property RefFileId As Integer
      Get
        Return GetInteger(_RefFileId)
      End Get
    End Property

    Public ReadOnly Property Year As Integer
      Get
        Return GetInteger(_Year)
      End Get
    End Property

    Public ReadOnly Property Sequence As Integer
      Get
        Return GetInteger(_Sequence)
      End Get
    End Property

    Public ReadOnly Property Title As String
      Get
        Return GetString(_Title)
      End Get
    End Property

    Public ReadOnly Property Type As Integer
      Get
        Return GetInteger(_Type)
      End Get
    End Property

    Public ReadOnly Property Sort As Double
      Get
        ' Kept as Double; an Integer conversion would merge keys such as 2.5 and 2.4 into 2.
        Return GetDouble(_Sort)
      End Get
    End Property

    Public ReadOnly Property GUID As String
      Get
        ' Read like GUID in the other two readers so that all three give the same text form for
        ' the same row, including an empty string for NULL.
        Return SQLDataReader(_GUID).ToString
      End Get
    End Property

    Public ReadOnly Property Created As DateTime
      Get
        Return GetDateTime(_Created)
      End Get
    End Property

    Public ReadOnly Property CreatedBy As Integer
      Get
        Return GetInteger(_CreatedBy)
      End Get
    End Property

    Public ReadOnly Property CreatedBy_Name As String
      Get
        Return GetString(_CreatedBy_Name)
      End Get
    End Property

    Public ReadOnly Property LastEdited As DateTime
      Get
        Return GetDateTime(_LastEdited)
      End Get
    End Property

    Public ReadOnly Property LastEditedBy As Integer
      Get
        Return GetInteger(_LastEditedBy)
      End Get
    End Property

    Public ReadOnly Property LastEditedBy_Name As String
      Get
        Return GetString(_LastEditedBy_Name)
      End Get
    End Property

  End Class

End Class
End Namespace

' Maps rows of two organization-hierarchy stored procedure results onto typed wrapper classes
' nested in the database provider's OrganizationHierachy. For the search wrapper, GetOrdinal
' resolves each column it uses by name once and stores the position in a matching underscore
' field. Each read-only property then passes that stored position to a typed GartaNiaDB getter
' (integer, string, boolean, long or date) and returns the value. GetOrdinal therefore has to run
' against the open reader before any property is read. The LoadById wrapper declares its own
' Integer ordinal fields and receives its reader through its constructor.
Option Strict On

Imports GartaNia.Fundamentals.Enums

Namespace Model.Providers.Database

  Partial Public Class OrganizationHierachy
    Inherits Global.GartaNia.Fundamentals.Model.Providers.OrganizationHierachy

#Region "Private class for PerformSearch"
    Partial Private Class PerformSearch_Wrapper
      Inherits Provider.StoredProcedureWrapperBase

      ''' <summary>
      ''' Caches the position of every search column up front, so each getter below can index by
      ''' number instead of repeating a name lookup for every property on every row. Each string
      ''' must name a column the search procedure returns, because a name the reader cannot resolve
      ''' makes its lookup fail here. The assignments do not depend on one another, so their order
      ''' is free. Adding a property means adding both its lookup here and its getter below, or the
      ''' getter will index with a field that was never set from the reader.
      ''' </summary>
      Protected Overrides Sub GetOrdinal()
        _recordid = GartaNiaDB.SQLDataReader.GetOrdinal("recordid")
        _tableid = GartaNiaDB.SQLDataReader.GetOrdinal("tableid")
        _parentid = GartaNiaDB.SQLDataReader.GetOrdinal("parentid")
        _DisplayName = GartaNiaDB.SQLDataReader.GetOrdinal("DisplayName")
        _Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
        _CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
        _CreatedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy_Name")
        _LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("LastEdited")
        _LastEditedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy")
        _LastEditedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy_Name")
        _DeletedDate = GartaNiaDB.SQLDataReader.GetOrdinal("DeletedDate")
        _DeletedBy = GartaNiaDB.SQLDataReader.GetOrdinal("DeletedBy")
        _DeletedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("DeletedBy_Name")
        _CheckOutTo = GartaNiaDB.SQLDataReader.GetOrdinal("CheckOutTo")
        _Number = GartaNiaDB.SQLDataReader.GetOrdinal("Number")
        _DisplayNamePattern = GartaNiaDB.SQLDataReader.GetOrdinal("DisplayNamePattern")
        _MajorVersion = GartaNiaDB.SQLDataReader.GetOrdinal("MajorVersion")
        _MinorVersion = GartaNiaDB.SQLDataReader.GetOrdinal("MinorVersion")
        _Extension = GartaNiaDB.SQLDataReader.GetOrdinal("Extension")
        _IsOffline = GartaNiaDB.SQLDataReader.GetOrdinal("IsOffline")
        _OfflineState = GartaNiaDB.SQLDataReader.GetOrdinal("OfflineState")
        _FileId = GartaNiaDB.SQLDataReader.GetOrdinal("FileId")
        _Link = GartaNiaDB.SQLDataReader.GetOrdinal("Link")
        _LinkType = GartaNiaDB.SQLDataReader.GetOrdinal("LinkType")
        _NodeType = GartaNiaDB.SQLDataReader.GetOrdinal("NodeType")
        _hasNotes = GartaNiaDB.SQLDataReader.GetOrdinal("hasNotes")
        _tasksCount = GartaNiaDB.SQLDataReader.GetOrdinal("tasksCount")
        _summary = GartaNiaDB.SQLDataReader.GetOrdinal("summary")
        _Description = GartaNiaDB.SQLDataReader.GetOrdinal("Description")
        _IsImageFolder = GartaNiaDB.SQLDataReader.GetOrdinal("IsImageFolder")
        ' The search result's own columns, such as score, are looked up exactly like the stored
        ' record columns; nothing here tells them apart.
        _score = GartaNiaDB.SQLDataReader.GetOrdinal("score")
        _fileSize = GartaNiaDB.SQLDataReader.GetOrdinal("fileSize")
        _customData = GartaNiaDB.SQLDataReader.GetOrdinal("customData")
        _status = GartaNiaDB.SQLDataReader.GetOrdinal("status")
        _documentTypeName = GartaNiaDB.SQLDataReader.GetOrdinal("documentTypeName")
        _published = GartaNiaDB.SQLDataReader.GetOrdinal("published")
        _publishedBy = GartaNiaDB.SQLDataReader.GetOrdinal("publishedBy")
        _publishedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("publishedBy_Name")
        _checkOutDate = GartaNiaDB.SQLDataReader.GetOrdinal("checkOutDate")
        _FileTypeName = GartaNiaDB.SQLDataReader.GetOrdinal("FileTypeName")
        _TypeId = GartaNiaDB.SQLDataReader.GetOrdinal("TypeId")
        _FileStatus = GartaNiaDB.SQLDataReader.GetOrdinal("FileStatus")
        _FileFileId = GartaNiaDB.SQLDataReader.GetOrdinal("FileFileId")
        _FileTitle = GartaNiaDB.SQLDataReader.GetOrdinal("FileTitle")
        _FileNumber = GartaNiaDB.SQLDataReader.GetOrdinal("FileNumber")
        _HasChildDocumentShortCuts = GartaNiaDB.SQLDataReader.GetOrdinal("HasChildDocumentShortCuts")
        _HasChildDocuments = GartaNiaDB.SQLDataReader.GetOrdinal("HasChildDocuments")
        _HasChildFolders = GartaNiaDB.SQLDataReader.GetOrdinal("HasChildFolders")
        _DocumentType = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentType")
        _DocumentStatus = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentStatus")
        _LetterMergeShortCuts = GartaNiaDB.SQLDataReader.GetOrdinal("LetterMergeShortCuts")
        _OutlookItemKind = GartaNiaDB.SQLDataReader.GetOrdinal("OutlookItemKind")
        _HasShortcut = GartaNiaDB.SQLDataReader.GetOrdinal("HasShortcut")
        _IsInFavourites = GartaNiaDB.SQLDataReader.GetOrdinal("IsInFavourites")
        _HasWebPage = GartaNiaDB.SQLDataReader.GetOrdinal("HasWebPage")
        _ArchivingAction = GartaNiaDB.SQLDataReader.GetOrdinal("ArchivingAction")
        _DocumentProjectNumber = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentProjectNumber")
        _DocumentProjectTitle = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentProjectTitle")
        _IsPublishedOnExternalSite = GartaNiaDB.SQLDataReader.GetOrdinal("IsPublishedOnExternalSite")
        _TemplateVersion = GartaNiaDB.SQLDataReader.GetOrdinal("TemplateVersion")
        ' StatusFile is looked up here but declared near status further down. Getters index by
        ' cached ordinal, not by position, so the order of properties need not match either this
        ' list or the result's column order.
        _StatusFile = GartaNiaDB.SQLDataReader.GetOrdinal("StatusFile")
        _ReadOnlyExtension = GartaNiaDB.SQLDataReader.GetOrdinal("ReadOnlyExtension")
        _Attachments = GartaNiaDB.SQLDataReader.GetOrdinal("Attachments")
        _Identity = GartaNiaDB.SQLDataReader.GetOrdinal("Identity")
        _PermissionRootRecordId = GartaNiaDB.SQLDataReader.GetOrdinal("PermissionRootRecordId")
        _PermissionRootTableId = GartaNiaDB.SQLDataReader.GetOrdinal("PermissionRootTableId")
        _PermissionsDisconnected = GartaNiaDB.SQLDataReader.GetOrdinal("PermissionsDisconnected")
        _DocumentIsBeingEditedNow = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentIsBeingEditedNow")
        _Discussed = GartaNiaDB.SQLDataReader.GetOrdinal("Discussed")
        _PublicAccess = GartaNiaDB.SQLDataReader.GetOrdinal("PublicAccess")
        _LatestActiveVersion_Description = GartaNiaDB.SQLDataReader.GetOrdinal("LatestActiveVersion_Description")
        _DocumentDirection = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentDirection")
        _PACReferenceId = GartaNiaDB.SQLDataReader.GetOrdinal("PACReferenceId")
        _Locked = GartaNiaDB.SQLDataReader.GetOrdinal("Locked")
        _LatestActiveVersion_Approved = GartaNiaDB.SQLDataReader.GetOrdinal("LatestActiveVersion_Approved")
        _HasAttachment = GartaNiaDB.SQLDataReader.GetOrdinal("HasAttachment")
        _ParentFileNumber = GartaNiaDB.SQLDataReader.GetOrdinal("ParentFileNumber")
        _ParentFileTitle = GartaNiaDB.SQLDataReader.GetOrdinal("ParentFileTitle")
        _IsInProcessSigning = GartaNiaDB.SQLDataReader.GetOrdinal("IsInProcessSigning")
        ' The column is read back as a plain Integer, so no individual bits are split out in this
        ' class.
        _EnvelopesSubStatusesBitSum = GartaNiaDB.SQLDataReader.GetOrdinal("EnvelopesSubStatusesBitSum")
        _CertifiedBySigning = GartaNiaDB.SQLDataReader.GetOrdinal("CertifiedBySigning")
        _ParentFileIsLocked = GartaNiaDB.SQLDataReader.GetOrdinal("ParentFileIsLocked")
        _AgendaItemId = GartaNiaDB.SQLDataReader.GetOrdinal("AgendaItemId")
        _DateTaken = GartaNiaDB.SQLDataReader.GetOrdinal("DateTaken")
        _Deleted = GartaNiaDB.SQLDataReader.GetOrdinal("Deleted")
        _AutomaticDiscardingState = GartaNiaDB.SQLDataReader.GetOrdinal("AutomaticDiscardingState")
        _AutomaticDiscardingCodeId = GartaNiaDB.SQLDataReader.GetOrdinal("AutomaticDiscardingCodeId")
        _AutomaticDiscardingCodeName = GartaNiaDB.SQLDataReader.GetOrdinal("AutomaticDiscardingCodeName")
        _AutomaticDiscardedDate = GartaNiaDB.SQLDataReader.GetOrdinal("AutomaticDiscardedDate")
        _UseAsSource = GartaNiaDB.SQLDataReader.GetOrdinal("UseAsSource")
      End Sub

      ''' <summary>
      ''' Every getter follows this shape: it hands the ordinal cached by GetOrdinal to the
      ''' GartaNiaDB method for the column's type and returns what that method gives back. The
      ''' property stores no value of its own, so each read goes back through GartaNiaDB.
      ''' </summary>
      Public ReadOnly Property recordid As Integer
        Get
          Return GartaNiaDB.GetInteger(Me._recordid)
        End Get
      End Property
      Public ReadOnly Property tableid As Integer
        Get
          Return GartaNiaDB.GetInteger(Me._tableid)
        End Get
      End Property
      Public ReadOnly Property parentid As Integer
        Get
          Return GartaNiaDB.GetInteger(Me._parentid)
        End Get
      End Property
      Public ReadOnly Property DisplayName As String
        Get
          Return GartaNiaDB.GetString(Me._DisplayName)
        End Get
      End Property
      ''' <summary>
      ''' Exposed as a non-nullable DateTime, so whatever GetDateTime yields for an empty column
      ''' reaches callers as an ordinary date; only DateTaken is typed so that absence is visible.
      ''' </summary>
      Public ReadOnly Property Created As DateTime
        Get
          Return GartaNiaDB.GetDateTime(Me._Created)
        End Get
      End Property
      Public ReadOnly Property CreatedBy As Integer
        Get
          Return GartaNiaDB.GetInteger(Me._CreatedBy)
        End Get
      End Property
      Public ReadOnly Property CreatedBy_Name As String
        Get
          Return GartaNiaDB.GetString(Me._CreatedBy_Name)
        End Get
      End Property
      Public ReadOnly Property LastEdited As DateTime
        Get
          Return GartaNiaDB.GetDateTime(Me._LastEdited)
        End Get
      End Property
      Public ReadOnly Property LastEditedBy As Integer
        Get
          Return GartaNiaDB.GetInteger(Me._LastEditedBy)
        End Get
      End Property
      Public ReadOnly Property LastEditedBy_Name As String
        Get
          Return GartaNiaDB.GetString(Me._LastEditedBy_Name)
        End Get
      End Property
      ''' <summary>
      ''' Same non-nullable DateTime shape as Created, so callers cannot tell from the type alone
      ''' whether a row has a deleted date; any check has to go through the value or the related
      ''' Deleted flag.
      ''' </summary>
      Public ReadOnly Property DeletedDate As DateTime
        Get
          Return GartaNiaDB.GetDateTime(Me._DeletedDate)
        End Get
      End Property
      Public ReadOnly Property DeletedBy As Integer
        Get
          Return GartaNiaDB.GetInteger(Me._DeletedBy)
        End Get
      End Property
      Public ReadOnly Property DeletedBy_Name As String
        Get
          Return GartaNiaDB.GetString(Me._DeletedBy_Name)
        End Get
      End Property
      Public ReadOnly Property CheckOutTo As Integer
        Get
          Return GartaNiaDB.GetInteger(Me._CheckOutTo)
        End Get
      End Property
      Public ReadOnly Property Number As String
        Get
          Return GartaNiaDB.GetString(Me._Number)
        End Get
      End Property
      Public ReadOnly Property DisplayNamePattern As String
        Get
          Return GartaNiaDB.GetString(Me._DisplayNamePattern)
        End Get
      End Property
      Public ReadOnly Property MajorVersion As Integer
        Get
          Return GartaNiaDB.GetInteger(Me._MajorVersion)
        End Get
      End Property
      Public ReadOnly Property MinorVersion As Integer
        Get
          Return GartaNiaDB.GetInteger(Me._MinorVersion)
        End Get
      End Property
      Public ReadOnly Property Extension As String
        Get
          Return GartaNiaDB.GetString(Me._Extension)
        End Get
      End Property
      ''' <summary>
      ''' IsOffline and OfflineState come from two separate columns; the Boolean is not derived from
      ''' the Integer here.
      ''' </summary>
      Public ReadOnly Property IsOffline As Boolean
        Get
          Return GartaNiaDB.GetBoolean(Me._IsOffline)
        End Get
      End Property
      Public ReadOnly Property OfflineState As Integer
        Get
          Return GartaNiaDB.GetInteger(Me._OfflineState)
        End Get
      End Property
      Public ReadOnly Property FileId As Integer
        Get
          Return GartaNiaDB.GetInteger(Me._FileId)
        End Get
      End Property
      Public ReadOnly Property Link As String
        Get
          Return GartaNiaDB.GetString(Me._Link)
        End Get
      End Property
      Public ReadOnly Property LinkType As Integer
        Get
          Return GartaNiaDB.GetInteger(Me._LinkType)
        End Get
      End Property
      ''' <summary>
      ''' LinkType and NodeType are returned as raw Integer codes with no enum conversion, unlike
      ''' PermissionRootTableId and AutomaticDiscardingState.
      ''' </summary>
      Public ReadOnly Property NodeType As Integer
        Get
          Return GartaNiaDB.GetInteger(Me._NodeType)
        End Get
      End Property
      Public ReadOnly Property hasNotes As Boolean
        Get
          Return GartaNiaDB.GetBoolean(Me._hasNotes)
        End Get
      End Property
      ''' <summary>
      ''' Read straight from its column; no counting of tasks happens in this class.
      ''' </summary>
      Public ReadOnly Property tasksCount As Integer
        Get
          Return GartaNiaDB.GetInteger(Me._tasksCount)
        End Get
      End Property
      Public ReadOnly Property summary As String
        Get
          Return GartaNiaDB.GetString(Me._summary)
        End Get
      End Property
      Public ReadOnly Property Description As String
        Get
          Return GartaNiaDB.GetString(Me._Description)
        End Get
      End Property
      ''' <summary>
      ''' Read as an Integer rather than a Boolean like the other Is-named flags, so callers compare
      ''' it numerically. Changing it to Boolean would mean switching the getter to GetBoolean and
      ''' updating every caller.
      ''' </summary>
      Public ReadOnly Property IsImageFolder As Integer
        Get
          Return GartaNiaDB.GetInteger(Me._IsImageFolder)
        End Get
      End Property
      Public ReadOnly Property score As Integer
        Get
          Return GartaNiaDB.GetInteger(Me._score)
        End Get
      End Property
      ''' <summary>
      ''' The only column read through GetLong into a 64-bit Long. A 3 GB file is 3,221,225,472
      ''' bytes, which exceeds Integer.MaxValue (2,147,483,647) and could not be held by the Integer
      ''' getters used elsewhere.
      ''' </summary>
      Public ReadOnly Property fileSize As Long
        Get
          Return GartaNiaDB.GetLong(Me._fileSize)
        End Get
      End Property
      Public ReadOnly Property customData As String
        Get
          Return GartaNiaDB.GetString(Me._customData)
        End Get
      End Property
      ''' <summary>
      ''' The text status here and the Integer StatusFile are two independent columns with different
      ''' types; neither is computed from the other.
      ''' </summary>
      Public ReadOnly Property status As String
        Get
          Return GartaNiaDB.GetString(Me._status)
        End Get
      End Property
      ''' <summary>
      ''' Declared out of the lookup order; that is harmless because it reads through its own cached
      ''' _StatusFile ordinal.
      ''' </summary>
      Public ReadOnly Property StatusFile As Integer
        Get
          Return GartaNiaDB.GetInteger(Me._StatusFile)
        End Get
      End Property
      Public ReadOnly Property documentTypeName As String
        Get
          Return GartaNiaDB.GetString(Me._documentTypeName)
        End Get
      End Property
      Public ReadOnly Property published As DateTime
        Get
          Return GartaNiaDB.GetDateTime(Me._published)
        End Get
      End Property
      Public ReadOnly Property publishedBy As Integer
        Get
          Return GartaNiaDB.GetInteger(Me._publishedBy)
        End Get
      End Property
      Public ReadOnly Property publishedBy_Name As String
        Get
          Return GartaNiaDB.GetString(Me._publishedBy_Name)
        End Get
      End Property
      ''' <summary>
      ''' The property is cased CheckOutDate while the field and column string use checkOutDate.
      ''' Visual Basic identifiers are case-insensitive, so _checkOutDate here is the same field
      ''' GetOrdinal assigned.
      ''' </summary>
      Public ReadOnly Property CheckOutDate As DateTime
        Get
          Return GartaNiaDB.GetDateTime(Me._checkOutDate)
        End Get
      End Property
      Public ReadOnly Property FileTypeName As String
        Get
          Return GartaNiaDB.GetString(Me._FileTypeName)
        End Get
      End Property
      Public ReadOnly Property TypeId As Integer
        Get
          Return GartaNiaDB.GetInteger(Me._TypeId)
        End Get
      End Property
      Public ReadOnly Property FileStatus As Integer
        Get
          Return GartaNiaDB.GetInteger(Me._FileStatus)
        End Get
      End Property
      Public ReadOnly Property FileFileId As Integer
        Get
          Return GartaNiaDB.GetInteger(Me._FileFileId)
        End Get
      End Property
      Public ReadOnly Property FileTitle As String
        Get
          Return GartaNiaDB.GetString(Me._FileTitle)
        End Get
      End Property
      Public ReadOnly Property FileNumber As String
        Get
          Return GartaNiaDB.GetString(Me._FileNumber)
        End Get
      End Property
      Public ReadOnly Property HasChildDocumentShortCuts As Boolean
        Get
          Return GartaNiaDB.GetBoolean(Me._HasChildDocumentShortCuts)
        End Get
      End Property
      ''' <summary>
      ''' These child flags are read as stored columns; the wrapper does not inspect child rows to
      ''' compute them.
      ''' </summary>
      Public ReadOnly Property HasChildDocuments As Boolean
        Get
          Return GartaNiaDB.GetBoolean(Me._HasChildDocuments)
        End Get
      End Property
      Public ReadOnly Property HasChildFolders As Boolean
        Get
          Return GartaNiaDB.GetBoolean(Me._HasChildFolders)
        End Get
      End Property
      Public ReadOnly Property DocumentType As Integer
        Get
          Return GartaNiaDB.GetInteger(Me._DocumentType)
        End Get
      End Property
      Public ReadOnly Property DocumentStatus As Integer
        Get
          Return GartaNiaDB.GetInteger(Me._DocumentStatus)
        End Get
      End Property
      Public ReadOnly Property LetterMergeShortCuts As Integer
        Get
          Return GartaNiaDB.GetInteger(Me._LetterMergeShortCuts)
        End Get
      End Property
      Public ReadOnly Property OutlookItemKind As Integer
        Get
          Return GartaNiaDB.GetInteger(Me._OutlookItemKind)
        End Get
      End Property
      Public ReadOnly Property HasShortcut As Boolean
        Get
          Return GartaNiaDB.GetBoolean(Me._HasShortcut)
        End Get
      End Property
      Public ReadOnly Property IsInFavourites As Boolean
        Get
          Return GartaNiaDB.GetBoolean(Me._IsInFavourites)
        End Get
      End Property
      Public ReadOnly Property HasWebPage As Boolean
        Get
          Return GartaNiaDB.GetBoolean(Me._HasWebPage)
        End Get
      End Property
      Public ReadOnly Property ArchivingAction As Integer
        Get
          Return GartaNiaDB.GetInteger(Me._ArchivingAction)
        End Get
      End Property
      Public ReadOnly Property DocumentProjectNumber As String
        Get
          Return GartaNiaDB.GetString(Me._DocumentProjectNumber)
        End Get
      End Property
      Public ReadOnly Property IsPublishedOnExternalSite As Boolean
        Get
          Return GartaNiaDB.GetBoolean(Me._IsPublishedOnExternalSite)
        End Get
      End Property
      Public ReadOnly Property DocumentProjectTitle As String
        Get
          Return GartaNiaDB.GetString(Me._DocumentProjectTitle)
        End Get
      End Property
      Public ReadOnly Property TemplateVersion As String
        Get
          Return GartaNiaDB.GetString(Me._TemplateVersion)
        End Get
      End Property
      Public ReadOnly Property ReadOnlyExtension As Boolean
        Get
          Return GartaNiaDB.GetBoolean(Me._ReadOnlyExtension)
        End Get
      End Property
      ''' <summary>
      ''' Attachments is an Integer and HasAttachment a Boolean, each from its own column. This
      ''' class does not derive one from the other, so they can disagree if the procedure returns
      ''' them that way.
      ''' </summary>
      Public ReadOnly Property Attachments As Integer
        Get
          Return GartaNiaDB.GetInteger(Me._Attachments)
        End Get
      End Property
      Public ReadOnly Property Identity As String
        Get
          Return GartaNiaDB.GetString(Me._Identity)
        End Get
      End Property
      Public ReadOnly Property PermissionRootRecordId As Integer
        Get
          Return GartaNiaDB.GetInteger(Me._PermissionRootRecordId)
        End Get
      End Property
      ''' <summary>
      ''' The Integer is cast straight to the TableId enum. A Visual Basic CType to an enum does not
      ''' validate, so a stored number with no matching member passes through as an unnamed enum
      ''' value rather than raising an error.
      ''' </summary>
      Public ReadOnly Property PermissionRootTableId As Global.GartaNia.Fundamentals.Enums.TableId
        Get
          Return CType(GartaNiaDB.GetInteger(Me._PermissionRootTableId), Global.GartaNia.Fundamentals.Enums.TableId)
        End Get
      End Property
      Public ReadOnly Property PermissionsDisconnected As Boolean
        Get
          Return GartaNiaDB.GetBoolean(Me._PermissionsDisconnected)
        End Get
      End Property
      Public ReadOnly Property DocumentIsBeingEditedNow As Boolean
        Get
          Return GartaNiaDB.GetBoolean(Me._DocumentIsBeingEditedNow)
        End Get
      End Property
      Public ReadOnly Property Discussed As Boolean
        Get
          Return GartaNiaDB.GetBoolean(Me._Discussed)
        End Get
      End Property
      Public ReadOnly Property PublicAccess As Integer
        Get
          Return GartaNiaDB.GetInteger(Me._PublicAccess)
        End Get
      End Property
      Public ReadOnly Property LatestActiveVersion_Description As String
        Get
          Return GartaNiaDB.GetString(Me._LatestActiveVersion_Description)
        End Get
      End Property
      Public ReadOnly Property DocumentDirection As Integer
        Get
          Return GartaNiaDB.GetInteger(Me._DocumentDirection)
        End Get
      End Property
      Public ReadOnly Property PACReferenceId As Integer
        Get
          Return GartaNiaDB.GetInteger(Me._PACReferenceId)
        End Get
      End Property
      Public ReadOnly Property Locked As Boolean
        Get
          Return GartaNiaDB.GetBoolean(Me._Locked)
        End Get
      End Property
      Public ReadOnly Property LatestActiveVersion_Approved As Boolean
        Get
          Return GartaNiaDB.GetBoolean(Me._LatestActiveVersion_Approved)
        End Get
      End Property
      Public ReadOnly Property HasAttachment As Boolean
        Get
          Return GartaNiaDB.GetBoolean(Me._HasAttachment)
        End Get
      End Property
      Public ReadOnly Property ParentFileNumber As String
        Get
          Return GartaNiaDB.GetString(Me._ParentFileNumber)
        End Get
      End Property
      Public ReadOnly Property ParentFileTitle As String
        Get
          Return GartaNiaDB.GetString(Me._ParentFileTitle)
        End Get
      End Property
      Public ReadOnly Property IsInProcessSigning As Boolean
        Get
          Return GartaNiaDB.GetBoolean(Me._IsInProcessSigning)
        End Get
      End Property
      Public ReadOnly Property EnvelopesSubStatusesBitSum As Integer
        Get
          Return GartaNiaDB.GetInteger(Me._EnvelopesSubStatusesBitSum)
        End Get
      End Property
      ''' <summary>
      ''' The only integer read through GetIntegerButZeroNotConsiderAsNull, with -1 as its extra
      ''' argument, while every other integer column uses GetInteger. A change here must keep that
      ''' distinction, because callers of this property see a different conversion from the rest.
      ''' </summary>
      Public ReadOnly Property CertifiedBySigning As Integer
        Get
          Return GartaNiaDB.GetIntegerButZeroNotConsiderAsNull(Me._CertifiedBySigning, -1)
        End Get
      End Property
      Public ReadOnly Property ParentFileIsLocked As Boolean
        Get
          Return GartaNiaDB.GetBoolean(Me._ParentFileIsLocked)
        End Get
      End Property
      Public ReadOnly Property AgendaItemId As Integer
        Get
          Return GartaNiaDB.GetInteger(Me._AgendaItemId)
        End Get
      End Property
      ''' <summary>
      ''' The only date typed Nullable(Of DateTime) and read through GetDateTimeNullable, so callers
      ''' must check HasValue before using Value; the other dates are plain DateTime.
      ''' </summary>
      Public ReadOnly Property DateTaken As DateTime?
        Get
          Return GartaNiaDB.GetDateTimeNullable(Me._DateTaken)
        End Get
      End Property
      Public ReadOnly Property Deleted As Boolean
        Get
          Return GartaNiaDB.GetBoolean(Me._Deleted)
        End Get
      End Property
      ''' <summary>
      ''' Cast to DiscardingState the same way PermissionRootTableId is cast to TableId: an
      ''' out-of-range stored Integer is not rejected and becomes an unnamed enum value.
      ''' </summary>
      Public ReadOnly Property AutomaticDiscardingState As DiscardingState
        Get
          Return CType(GartaNiaDB.GetInteger(Me._AutomaticDiscardingState), DiscardingState)
        End Get
      End Property
      Public ReadOnly Property AutomaticDiscardingCodeId As Integer
        Get
          Return GartaNiaDB.GetInteger(Me._AutomaticDiscardingCodeId)
        End Get
      End Property
      Public ReadOnly Property AutomaticDiscardingCodeName As String
        Get
          Return GartaNiaDB.GetString(Me._AutomaticDiscardingCodeName)
        End Get
      End Property
      ''' <summary>
      ''' Returned as a plain DateTime, unlike DateTaken, so an unset discarded date is not marked
      ''' by the type and callers rely on AutomaticDiscardingState or the value itself.
      ''' </summary>
      Public ReadOnly Property AutomaticDiscardedDate As DateTime
        Get
          Return GartaNiaDB.GetDateTime(Me._AutomaticDiscardedDate)
        End Get
      End Property
      ''' <summary>
      ''' The last getter, matching the last lookup in GetOrdinal; a new column added to the result
      ''' needs a lookup there and a getter here.
      ''' </summary>
      Public ReadOnly Property UseAsSource As Boolean
        Get
          Return GartaNiaDB.GetBoolean(Me._UseAsSource)
        End Get
      End Property
    End Class
#End Region

#Region "Private Class of stored procedure OrganizationHierachy_LoadById"
    Partial Private Class OrganizationHierachy_LoadById
      Inherits Provider.StoredProcedureWrapperBase

      ''' <summary>
      ''' Ordinal fields for the LoadById result, one Integer column position each. Until assigned,
      ''' every field holds the Visual Basic default of 0, which is itself a valid position, so an
      ''' unset field points at the first column instead of signalling an error. This result keys
      ''' the record as id where the search result uses recordid.
      ''' </summary>
      Private _id As Integer
      Private _parentid As Integer
      ''' <summary>
      ''' Among the columns that the search wrapper's GetOrdinal never looks up: parenttype, OUId,
      ''' the preview, thumbnail and image-size fields, and FullOffline appear only in this result.
      ''' </summary>
      Private _parenttype As Integer
      Private _DisplayName As Integer
      Private _Created As Integer
      Private _CreatedBy As Integer
      Private _CreatedBy_Name As Integer
      Private _LastEdited As Integer
      Private _LastEditedBy As Integer
      Private _LastEditedBy_Name As Integer
      Private _CheckOutTo As Integer
      Private _fileId As Integer
      Private _OUId As Integer
      Private _IsImageFolder As Integer
      Private _PathToPreview As Integer
      Private _PathToThumbnail As Integer
      Private _ImageSize As Integer
      Private _Link As Integer
      Private _LinkType As Integer
      Private _Number As Integer
      Private _DisplayNamePattern As Integer
      Private _MajorVersion As Integer
      Private _MinorVersion As Integer
      Private _Extension As Integer
      Private _IsOffline As Integer
      Private _FullOffline As Integer
      ''' <summary>
      ''' This result carries both Status and StatusName, while the search result has status and
      ''' StatusFile. Each column needs its own ordinal field even where the names look alike.
      ''' </summary>
      Private _Status As Integer
      Private _hasNotes As Integer
      Private _tasksCount As Integer
      Private _Summary As Integer
      Private _Description As Integer
      Private _FileSize As Integer
      Private _DocumentTypeName As Integer
      Private _StatusName As Integer
      Private _CustomData As Integer
      Private _Published As Integer
      Private _PublishedBy As Integer
      Private _PublishedBy_Name As Integer
      Private _CheckOutDate As Integer
      Private _HasChildDocumentShortCuts As Integer
      Private _HasChildDocuments As Integer
      Private _DocumentType As Integer
      Private _HasShortcut As Integer
      Private _IsInFavourites As Integer
      Private _IsPublishedOnExternalSite As Integer
      Private _HasWebPage As Integer
      Private _PermissionRootRecordId As Integer
      Private _PermissionRootTableId As Integer
      Private _PermissionsDisconnected As Integer
      Private _TemplateVersion As Integer
      ''' <summary>
      ''' Named IdentityValue here, whereas the search wrapper reads a column called Identity; the
      ''' field names are not interchangeable between the two classes.
      ''' </summary>
      Private _IdentityValue As Integer
      Private _ArchivingAction As Integer
      Private _DocumentDirection As Integer
      ''' <summary>
      ''' DocumentTypeId and FileTypeId hold positions for id columns, while the search wrapper
      ''' reads DocumentType and TypeId instead.
      ''' </summary>
      Private _DocumentTypeId As Integer
      Private _LatestActiveVersion_Description As Integer
      Private _AgendaItemId As Integer
      Private _FileTypeId As Integer
      Private _Locked As Integer
      Private _UseAsSource As Integer
      Private _OutlookItemKind As Integer
      Private _LatestActiveVersion_Approved As Integer
      Private _HasAttachment As Integer
      Private _PACReferenceId As Integer
      Private _ParentFileNumber As Integer
      Private _ParentFileTitle As Integer
      Private _IsInProcessSigning As Integer
      Private _EnvelopesSubStatusesBitSum As Integer
      Private _CertifiedBySigning As Integer
      Private _AutomaticDiscardingState As Integer
      Private _ParentFileIsLocked As Integer
      Private _ReadOnlyExtension As Integer
      Private _DateTaken As Integer
      ''' <summary>
      ''' OneDriveId, OneDrivePublishDate, GartaNiaLocation and MailListId are looked up nowhere in
      ''' the search wrapper, so values from these columns are only available through this LoadById
      ''' result.
      ''' </summary>
      Private _OneDriveId As Integer
      Private _OneDrivePublishDate As Integer
      Private _GartaNiaLocation As Integer
      Private _MailListId As Integer
      Private _DocumentProjectNumber As Integer
      Private _DocumentProjectTitle As Integer
      Private _AutomaticDiscardingCodeId As Integer
      Private _AutomaticDiscardedDate As Integer
      Private _AutomaticDiscardingCodeName As Integer
      ''' <summary>
      ''' Receives the SqlClient reader explicitly and hands it straight to the base constructor
      ''' without checking it, so a Nothing reader reaches MyBase.New unchanged. This class keeps no
      ''' copy of the reader, and the ordinal fields above stay 0 until something assigns them
      ''' against the reader.
      ''' </summary>
      Public Sub New(dataReader As Microsoft.Data.SqlClient.SqlDataReader)
        MyBase.New(dataReader)
      End Sub
    End Class
#End Region

  End Class

End Namespace

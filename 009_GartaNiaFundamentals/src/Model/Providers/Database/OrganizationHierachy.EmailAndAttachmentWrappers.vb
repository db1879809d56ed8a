' Wraps stored-procedure result rows in typed, read-only accessors for the enclosing
' OrganizationHierachy provider. Each nested wrapper passes its SqlDataReader to
' Provider.StoredProcedureWrapperBase. In its GetOrdinal override it looks up every column it
' needs by name once and keeps the position in a private Int32 field. Properties then fetch the
' column at that position through GartaNiaDB's typed getters on each access. GetOrdinal must run
' before any property is read, and every name it looks up must exist in the result set; the
' wrappers share no state with one another.
Imports GartaNia.Fundamentals.Enums

Namespace Model.Providers.Database

  Partial Public Class OrganizationHierachy
    Inherits Model.Providers.OrganizationHierachy

#Region "OrganizationHierachy_LoadAgendaItemsByParent"
    Partial Private Class OrganizationHierachy_LoadAgendaItemsByParent
      Inherits Provider.StoredProcedureWrapperBase

      ''' <summary>
      ''' Converted with GetBoolean, so callers get a Boolean rather than the raw column value. The
      ''' ordinal in _Locked must already be resolved: an Int32 field left at its default of 0 would
      ''' make this getter read the first column of the row instead.
      ''' </summary>
      Public ReadOnly Property Locked As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_Locked)
        End Get
      End Property

      ''' <summary>
      ''' Returned as a String through GetString even though the name suggests a number, so any
      ''' arithmetic on it needs an explicit parse by the caller. The brackets only escape the
      ''' identifier and change nothing at run time.
      ''' </summary>
      Public ReadOnly Property [Length] As String
        Get
          Return GartaNiaDB.GetString(_Length)
        End Get
      End Property

      ''' <summary>
      ''' Also read as a String, so code comparing it with numeric ids has to convert it first.
      ''' </summary>
      Public ReadOnly Property IdentityValue As String
        Get
          Return GartaNiaDB.GetString(_IdentityValue)
        End Get
      End Property

      Public ReadOnly Property DocumentProjectNumber As String
        Get
          Return GartaNiaDB.GetString(_DocumentProjectNumber)
        End Get
      End Property

      Public ReadOnly Property DocumentProjectTitle As String
        Get
          Return GartaNiaDB.GetString(_DocumentProjectTitle)
        End Get
      End Property

      ''' <summary>
      ''' Handed back as the raw Int32 code with no enumeration mapping, so any interpretation of
      ''' the value happens in the caller.
      ''' </summary>
      Public ReadOnly Property ArchivingAction As Int32
        Get
          Return GartaNiaDB.GetInteger(_ArchivingAction)
        End Get
      End Property

      ''' <summary>
      ''' Returned as an Int32 id straight from GetInteger; this class performs no further lookup
      ''' with it.
      ''' </summary>
      Public ReadOnly Property LetterMailingListId As Int32
        Get
          Return GartaNiaDB.GetInteger(_LetterMailingListId)
        End Get
      End Property

      ''' <summary>
      ''' Typed Int32 rather than Boolean, unlike the flag getters around it, so callers test it as
      ''' a number instead of with a Boolean check.
      ''' </summary>
      Public ReadOnly Property PublicAccess As Int32
        Get
          Return GartaNiaDB.GetInteger(_PublicAccess)
        End Get
      End Property

      ''' <summary>
      ''' ShowIconInGreyTone and ShowConfidentialIcon read independent columns through GetBoolean,
      ''' so nothing here stops both from being True for the same row.
      ''' </summary>
      Public ReadOnly Property ShowIconInGreyTone As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_ShowIconInGreyTone)
        End Get
      End Property

      Public ReadOnly Property ShowConfidentialIcon As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_ShowConfidentialIcon)
        End Get
      End Property

      ''' <summary>
      ''' PACReferenceId and AgendaItemId are returned as-is from GetInteger; the wrapper does
      ''' nothing more with them.
      ''' </summary>
      Public ReadOnly Property PACReferenceId As Int32
        Get
          Return GartaNiaDB.GetInteger(_PACReferenceId)
        End Get
      End Property

      Public ReadOnly Property AgendaItemId As Int32
        Get
          Return GartaNiaDB.GetInteger(_AgendaItemId)
        End Get
      End Property

      Public ReadOnly Property Viewed As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_Viewed)
        End Get
      End Property

      ''' <summary>
      ''' Despite the plural name, this is a single Int32 read with GetInteger, not a collection of
      ''' attachment objects.
      ''' </summary>
      Public ReadOnly Property Attachments As Int32
        Get
          Return GartaNiaDB.GetInteger(_Attachments)
        End Get
      End Property

      ''' <summary>
      ''' ParentFileIsLocked has its own column and ordinal, read separately from Locked, so a row
      ''' can report one flag without the other.
      ''' </summary>
      Public ReadOnly Property ParentFileIsLocked As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_ParentFileIsLocked)
        End Get
      End Property

    End Class

#End Region

#Region "OrganizationHierachy_LoadEmailGroupsByParent"

    ''' <summary>
    ''' Exposes three columns of each row from its result set: a Title string, an Expanded flag and
    ''' an integer SubitemsNumber. GetOrdinal has to have filled the three ordinal fields before any
    ''' property is read.
    ''' </summary>
    Private Class OrganizationHierachy_LoadEmailGroupsByParent
      Inherits Provider.StoredProcedureWrapperBase

      ''' <summary>
      ''' These fields hold column positions, not values, which is why _Title is Int32 while Title
      ''' returns a String. For a result set ordered Title, Expanded, SubitemsNumber, the three
      ''' fields end up as 0, 1 and 2.
      ''' </summary>
      Private _Title As Int32
      Private _Expanded As Int32
      Private _SubitemsNumber As Int32

      ''' <summary>
      ''' Only forwards the reader to StoredProcedureWrapperBase; it reads no columns and resolves
      ''' no ordinals itself.
      ''' </summary>
      Public Sub New(dataReader As Microsoft.Data.SqlClient.SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      ''' <summary>
      ''' Resolves each column name to its position once, so the getters index by number on every
      ''' access instead of searching by name. SqlDataReader.GetOrdinal throws
      ''' IndexOutOfRangeException when a name is absent from the result set, so renaming a column
      ''' in the procedure output fails here rather than in a getter.
      ''' </summary>
      Protected Overrides Sub GetOrdinal()
        _Title = GartaNiaDB.SQLDataReader.GetOrdinal("Title")
        _Expanded = GartaNiaDB.SQLDataReader.GetOrdinal("Expanded")
        _SubitemsNumber = GartaNiaDB.SQLDataReader.GetOrdinal("SubitemsNumber")
      End Sub

      ''' <summary>
      ''' Reads the column whose position GetOrdinal stored in _Title and returns it through
      ''' GetString.
      ''' </summary>
      Public ReadOnly Property Title As String
        Get
          Return GartaNiaDB.GetString(_Title)
        End Get
      End Property

      ''' <summary>
      ''' Comes back as a Boolean via GetBoolean, so the caller sees a flag even though the backing
      ''' field is an Int32 position.
      ''' </summary>
      Public ReadOnly Property Expanded As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_Expanded)
        End Get
      End Property

      ''' <summary>
      ''' Returned exactly as read; the wrapper does not compare it with any actual count of
      ''' subitems.
      ''' </summary>
      Public ReadOnly Property SubitemsNumber As Int32
        Get
          Return GartaNiaDB.GetInteger(_SubitemsNumber)
        End Get
      End Property

    End Class

#End Region

#Region "OrganizationHierachy_LoadAttachmentsByParents"
    ''' <summary>
    ''' Wraps the widest row shape in this file: 82 columns covering ids, dates, version numbers,
    ''' paths, flags and shortcut data. The constructor hands the reader to the base, GetOrdinal
    ''' fills every ordinal field from its column name, and each property converts one column on
    ''' demand. Adding a column means a new field, a new GetOrdinal line and a new property, all
    ''' tied together by the same name string.
    ''' </summary>
    Private Class OrganizationHierachy_LoadAttachmentsByParents
      Inherits Provider.StoredProcedureWrapperBase

      ''' <summary>
      ''' Every field here is an ordinal position filled by GetOrdinal. Until that runs, they all
      ''' hold 0, and any getter would read the row's first column, whatever its type.
      ''' </summary>
      Private _DocumentId As Int32
      Private _RefNodeId As Int32
      Private _NodeType As Int32
      Private _Title As Int32
      Private _CheckOutTo As Int32
      Private _Extension As Int32
      Private _Created As Int32
      Private _CreatedBy As Int32
      Private _CreatedBy_Name As Int32
      Private _LastEdited As Int32
      Private _LastEditedBy As Int32
      Private _LastEditedBy_Name As Int32
      Private _NearestOUName As Int32
      Private _Summary As Int32
      Private _Attachments As Int32
      Private _FileId As Int32
      Private _Number As Int32
      Private _MajorVersion As Int32
      Private _MinorVersion As Int32
      Private _Published As Int32
      Private _PublishedBy As Int32
      Private _PublishedBy_Name As Int32
      Private _IsOffline As Int32
      Private _PathToPreview As Int32
      Private _PathToThumbnail As Int32
      Private _ImageSize As Int32
      Private _Deleted As Int32
      Private _DeletedRefNodeId As Int32
      Private _DeletedNodeType As Int32
      Private _DeletedDate As Int32
      Private _DeletedBy As Int32
      Private _ReadOnlyExtension As Int32
      Private _TypeName As Int32
      Private _HasNotes As Int32
      Private _Link As Int32
      Private _LinkType As Int32
      Private _DocumentTypeId As Int32
      Private _IsEncripted As Int32
      Private _EncriptContractName As Int32
      Private _TasksCount As Int32
      Private _FullOffline As Int32
      Private _FileStatus As Int32
      Private _Description As Int32
      Private _MailListId As Int32
      Private _CheckOutDate As Int32
      Private _FileSize As Int32
      Private _Type As Int32
      Private _Status As Int32
      Private _StatusName As Int32
      Private _ShortCutAttachments As Int32
      Private _DocumentIsUsedAsLetterMergeSource As Int32
      Private _OutlookItemKind As Int32
      Private _CustomData As Int32
      Private _HasShortcut As Int32
      Private _TemplateId As Int32
      Private _PathToSlideShow As Int32
      Private _IsPublishedOnExternalSite As Int32
      Private _PermissionRootRecordId As Int32
      Private _PermissionRootTableId As Int32
      Private _PermissionsDisconnected As Int32
      Private _TemplateVersion As Int32
      Private _DocumentIsBeingEditedNow As Int32
      Private _Length As Int32
      Private _IdentityValue As Int32
      Private _IsShortCut As Int32
      Private _ShortCutType As Int32
      Private _ShortCutRefNodeId As Int32
      Private _ShortCutNodeType As Int32
      Private _ShortCutId As Int32
      Private _Discussed As Int32
      Private _LetterMailingListId As Int32
      Private _ShowIconInGreyTone As Int32
      Private _ShowConfidentialIcon As Int32
      Private _AgendaItemId As Int32
      Private _Viewed As Int32
      Private _LatestActiveVersion_Description As Int32
      Private _DocumentDirection As Int32
      Private _PACReferenceId As Int32
      Private _Locked As Int32
      Private _ParentFileIsLocked As Int32
      Private _DateTaken As Int32
      Private _OneDriveId As Int32

      ''' <summary>
      ''' Forwards the reader to StoredProcedureWrapperBase without touching any columns.
      ''' </summary>
      Public Sub New(dataReader As Microsoft.Data.SqlClient.SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      ''' <summary>
      ''' The order of these assignments does not matter, because each one is an independent name
      ''' lookup. What matters is that all 82 names exist in the result set: one absent name makes
      ''' SqlDataReader.GetOrdinal throw, and every field after it stays at 0. For example, if
      ''' Extension is the sixth column, _Extension becomes 5.
      ''' </summary>
      Protected Overrides Sub GetOrdinal()
        _DocumentId = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentId")
        _RefNodeId = GartaNiaDB.SQLDataReader.GetOrdinal("RefNodeId")
        _NodeType = GartaNiaDB.SQLDataReader.GetOrdinal("NodeType")
        _Title = GartaNiaDB.SQLDataReader.GetOrdinal("Title")
        _CheckOutTo = GartaNiaDB.SQLDataReader.GetOrdinal("CheckOutTo")
        _Extension = GartaNiaDB.SQLDataReader.GetOrdinal("Extension")
        _Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
        _CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
        _CreatedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy_Name")
        _LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("LastEdited")
        _LastEditedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy")
        _LastEditedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy_Name")
        _NearestOUName = GartaNiaDB.SQLDataReader.GetOrdinal("NearestOUName")
        _Summary = GartaNiaDB.SQLDataReader.GetOrdinal("Summary")
        _Attachments = GartaNiaDB.SQLDataReader.GetOrdinal("Attachments")
        _FileId = GartaNiaDB.SQLDataReader.GetOrdinal("FileId")
        _Number = GartaNiaDB.SQLDataReader.GetOrdinal("Number")
        _MajorVersion = GartaNiaDB.SQLDataReader.GetOrdinal("MajorVersion")
        _MinorVersion = GartaNiaDB.SQLDataReader.GetOrdinal("MinorVersion")
        _Published = GartaNiaDB.SQLDataReader.GetOrdinal("Published")
        _PublishedBy = GartaNiaDB.SQLDataReader.GetOrdinal("PublishedBy")
        _PublishedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("PublishedBy_Name")
        _IsOffline = GartaNiaDB.SQLDataReader.GetOrdinal("IsOffline")
        _PathToPreview = GartaNiaDB.SQLDataReader.GetOrdinal("PathToPreview")
        _PathToThumbnail = GartaNiaDB.SQLDataReader.GetOrdinal("PathToThumbnail")
        _ImageSize = GartaNiaDB.SQLDataReader.GetOrdinal("ImageSize")
        _Deleted = GartaNiaDB.SQLDataReader.GetOrdinal("Deleted")
        _DeletedRefNodeId = GartaNiaDB.SQLDataReader.GetOrdinal("DeletedRefNodeId")
        _DeletedNodeType = GartaNiaDB.SQLDataReader.GetOrdinal("DeletedNodeType")
        _DeletedDate = GartaNiaDB.SQLDataReader.GetOrdinal("DeletedDate")
        _DeletedBy = GartaNiaDB.SQLDataReader.GetOrdinal("DeletedBy")
        _ReadOnlyExtension = GartaNiaDB.SQLDataReader.GetOrdinal("ReadOnlyExtension")
        _TypeName = GartaNiaDB.SQLDataReader.GetOrdinal("TypeName")
        _HasNotes = GartaNiaDB.SQLDataReader.GetOrdinal("HasNotes")
        _Link = GartaNiaDB.SQLDataReader.GetOrdinal("Link")
        _LinkType = GartaNiaDB.SQLDataReader.GetOrdinal("LinkType")
        _DocumentTypeId = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentTypeId")
        _IsEncripted = GartaNiaDB.SQLDataReader.GetOrdinal("IsEncripted")
        _EncriptContractName = GartaNiaDB.SQLDataReader.GetOrdinal("EncriptContractName")
        _TasksCount = GartaNiaDB.SQLDataReader.GetOrdinal("TasksCount")
        _FullOffline = GartaNiaDB.SQLDataReader.GetOrdinal("FullOffline")
        _FileStatus = GartaNiaDB.SQLDataReader.GetOrdinal("FileStatus")
        _Description = GartaNiaDB.SQLDataReader.GetOrdinal("Description")
        _MailListId = GartaNiaDB.SQLDataReader.GetOrdinal("MailListId")
        _CheckOutDate = GartaNiaDB.SQLDataReader.GetOrdinal("CheckOutDate")
        _FileSize = GartaNiaDB.SQLDataReader.GetOrdinal("FileSize")
        _Type = GartaNiaDB.SQLDataReader.GetOrdinal("Type")
        _Status = GartaNiaDB.SQLDataReader.GetOrdinal("Status")
        _StatusName = GartaNiaDB.SQLDataReader.GetOrdinal("StatusName")
        _ShortCutAttachments = GartaNiaDB.SQLDataReader.GetOrdinal("ShortCutAttachments")
        _DocumentIsUsedAsLetterMergeSource = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentIsUsedAsLetterMergeSource")
        _OutlookItemKind = GartaNiaDB.SQLDataReader.GetOrdinal("OutlookItemKind")
        _CustomData = GartaNiaDB.SQLDataReader.GetOrdinal("CustomData")
        _HasShortcut = GartaNiaDB.SQLDataReader.GetOrdinal("HasShortcut")
        _TemplateId = GartaNiaDB.SQLDataReader.GetOrdinal("TemplateId")
        _PathToSlideShow = GartaNiaDB.SQLDataReader.GetOrdinal("PathToSlideShow")
        _IsPublishedOnExternalSite = GartaNiaDB.SQLDataReader.GetOrdinal("IsPublishedOnExternalSite")
        _PermissionRootRecordId = GartaNiaDB.SQLDataReader.GetOrdinal("PermissionRootRecordId")
        _PermissionRootTableId = GartaNiaDB.SQLDataReader.GetOrdinal("PermissionRootTableId")
        _PermissionsDisconnected = GartaNiaDB.SQLDataReader.GetOrdinal("PermissionsDisconnected")
        _TemplateVersion = GartaNiaDB.SQLDataReader.GetOrdinal("TemplateVersion")
        _DocumentIsBeingEditedNow = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentIsBeingEditedNow")
        _Length = GartaNiaDB.SQLDataReader.GetOrdinal("Length")
        _IdentityValue = GartaNiaDB.SQLDataReader.GetOrdinal("IdentityValue")
        _IsShortCut = GartaNiaDB.SQLDataReader.GetOrdinal("IsShortCut")
        _ShortCutType = GartaNiaDB.SQLDataReader.GetOrdinal("ShortCutType")
        _ShortCutRefNodeId = GartaNiaDB.SQLDataReader.GetOrdinal("ShortCutRefNodeId")
        _ShortCutNodeType = GartaNiaDB.SQLDataReader.GetOrdinal("ShortCutNodeType")
        _ShortCutId = GartaNiaDB.SQLDataReader.GetOrdinal("ShortCutId")
        _Discussed = GartaNiaDB.SQLDataReader.GetOrdinal("Discussed")
        _LetterMailingListId = GartaNiaDB.SQLDataReader.GetOrdinal("LetterMailingListId")
        _ShowIconInGreyTone = GartaNiaDB.SQLDataReader.GetOrdinal("ShowIconInGreyTone")
        _ShowConfidentialIcon = GartaNiaDB.SQLDataReader.GetOrdinal("ShowConfidentialIcon")
        _AgendaItemId = GartaNiaDB.SQLDataReader.GetOrdinal("AgendaItemId")
        _Viewed = GartaNiaDB.SQLDataReader.GetOrdinal("Viewed")
        _LatestActiveVersion_Description = GartaNiaDB.SQLDataReader.GetOrdinal("LatestActiveVersion_Description")
        _DocumentDirection = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentDirection")
        _PACReferenceId = GartaNiaDB.SQLDataReader.GetOrdinal("PACReferenceId")
        _Locked = GartaNiaDB.SQLDataReader.GetOrdinal("Locked")
        _ParentFileIsLocked = GartaNiaDB.SQLDataReader.GetOrdinal("ParentFileIsLocked")
        ' DateTaken is resolved like the rest, but its getter below is the only one in the file
        ' that uses GetDateTimeNullable.
        _DateTaken = GartaNiaDB.SQLDataReader.GetOrdinal("DateTaken")
        _OneDriveId = GartaNiaDB.SQLDataReader.GetOrdinal("OneDriveId")
      End Sub

      ''' <summary>
      ''' DocumentId, RefNodeId and NodeType are returned as Int32 straight from GetInteger; this
      ''' wrapper neither combines nor validates them.
      ''' </summary>
      Public ReadOnly Property DocumentId As Int32
        Get
          Return GartaNiaDB.GetInteger(_DocumentId)
        End Get
      End Property

      Public ReadOnly Property RefNodeId As Int32
        Get
          Return GartaNiaDB.GetInteger(_RefNodeId)
        End Get
      End Property

      Public ReadOnly Property NodeType As Int32
        Get
          Return GartaNiaDB.GetInteger(_NodeType)
        End Get
      End Property

      Public ReadOnly Property Title As String
        Get
          Return GartaNiaDB.GetString(_Title)
        End Get
      End Property

      Public ReadOnly Property CheckOutTo As Int32
        Get
          Return GartaNiaDB.GetInteger(_CheckOutTo)
        End Get
      End Property

      Public ReadOnly Property Extension As String
        Get
          Return GartaNiaDB.GetString(_Extension)
        End Get
      End Property

      ''' <summary>
      ''' Created, LastEdited, Published, DeletedDate and CheckOutDate all use GetDateTime and
      ''' return a non-nullable Date, unlike DateTaken further down, so their type alone cannot
      ''' signal a missing value.
      ''' </summary>
      Public ReadOnly Property Created As Date
        Get
          Return GartaNiaDB.GetDateTime(_Created)
        End Get
      End Property

      Public ReadOnly Property CreatedBy As Int32
        Get
          Return GartaNiaDB.GetInteger(_CreatedBy)
        End Get
      End Property

      ''' <summary>
      ''' CreatedBy_Name is read from its own column; this class does not derive it from CreatedBy.
      ''' </summary>
      Public ReadOnly Property CreatedBy_Name As String
        Get
          Return GartaNiaDB.GetString(_CreatedBy_Name)
        End Get
      End Property

      Public ReadOnly Property LastEdited As Date
        Get
          Return GartaNiaDB.GetDateTime(_LastEdited)
        End Get
      End Property

      Public ReadOnly Property LastEditedBy As Int32
        Get
          Return GartaNiaDB.GetInteger(_LastEditedBy)
        End Get
      End Property

      Public ReadOnly Property LastEditedBy_Name As String
        Get
          Return GartaNiaDB.GetString(_LastEditedBy_Name)
        End Get
      End Property

      Public ReadOnly Property NearestOUName As String
        Get
          Return GartaNiaDB.GetString(_NearestOUName)
        End Get
      End Property

      Public ReadOnly Property Summary As String
        Get
          Return GartaNiaDB.GetString(_Summary)
        End Get
      End Property

      Public ReadOnly Property Attachments As Int32
        Get
          Return GartaNiaDB.GetInteger(_Attachments)
        End Get
      End Property

      Public ReadOnly Property FileId As Int32
        Get
          Return GartaNiaDB.GetInteger(_FileId)
        End Get
      End Property

      ''' <summary>
      ''' Number is a String, not a numeric type, despite its name, so any numeric use needs a
      ''' parse.
      ''' </summary>
      Public ReadOnly Property Number As String
        Get
          Return GartaNiaDB.GetString(_Number)
        End Get
      End Property

      ''' <summary>
      ''' MajorVersion and MinorVersion are separate Int32 columns; building a version text such as
      ''' 2.3 from MajorVersion 2 and MinorVersion 3 is left to the caller.
      ''' </summary>
      Public ReadOnly Property MajorVersion As Int32
        Get
          Return GartaNiaDB.GetInteger(_MajorVersion)
        End Get
      End Property

      Public ReadOnly Property MinorVersion As Int32
        Get
          Return GartaNiaDB.GetInteger(_MinorVersion)
        End Get
      End Property

      Public ReadOnly Property Published As Date
        Get
          Return GartaNiaDB.GetDateTime(_Published)
        End Get
      End Property

      Public ReadOnly Property PublishedBy As Int32
        Get
          Return GartaNiaDB.GetInteger(_PublishedBy)
        End Get
      End Property

      Public ReadOnly Property PublishedBy_Name As String
        Get
          Return GartaNiaDB.GetString(_PublishedBy_Name)
        End Get
      End Property

      ''' <summary>
      ''' IsOffline is a Boolean while FullOffline further down is an Int32, so the two use
      ''' different getters and need different tests.
      ''' </summary>
      Public ReadOnly Property IsOffline As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_IsOffline)
        End Get
      End Property

      Public ReadOnly Property PathToPreview As String
        Get
          Return GartaNiaDB.GetString(_PathToPreview)
        End Get
      End Property

      Public ReadOnly Property PathToThumbnail As String
        Get
          Return GartaNiaDB.GetString(_PathToThumbnail)
        End Get
      End Property

      ''' <summary>
      ''' ImageSize returns text via GetString; any parsing of it happens outside this class.
      ''' </summary>
      Public ReadOnly Property ImageSize As String
        Get
          Return GartaNiaDB.GetString(_ImageSize)
        End Get
      End Property

      ''' <summary>
      ''' Deleted is a flag, while DeletedRefNodeId, DeletedNodeType, DeletedDate and DeletedBy are
      ''' separate columns read independently; the wrapper does not tie them to the flag.
      ''' </summary>
      Public ReadOnly Property Deleted As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_Deleted)
        End Get
      End Property

      Public ReadOnly Property DeletedRefNodeId As Int32
        Get
          Return GartaNiaDB.GetInteger(_DeletedRefNodeId)
        End Get
      End Property

      Public ReadOnly Property DeletedNodeType As Int32
        Get
          Return GartaNiaDB.GetInteger(_DeletedNodeType)
        End Get
      End Property

      Public ReadOnly Property DeletedDate As Date
        Get
          Return GartaNiaDB.GetDateTime(_DeletedDate)
        End Get
      End Property

      Public ReadOnly Property DeletedBy As Int32
        Get
          Return GartaNiaDB.GetInteger(_DeletedBy)
        End Get
      End Property

      Public ReadOnly Property ReadOnlyExtension As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_ReadOnlyExtension)
        End Get
      End Property

      Public ReadOnly Property TypeName As String
        Get
          Return GartaNiaDB.GetString(_TypeName)
        End Get
      End Property

      Public ReadOnly Property HasNotes As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_HasNotes)
        End Get
      End Property

      Public ReadOnly Property Link As String
        Get
          Return GartaNiaDB.GetString(_Link)
        End Get
      End Property

      Public ReadOnly Property LinkType As Int32
        Get
          Return GartaNiaDB.GetInteger(_LinkType)
        End Get
      End Property

      Public ReadOnly Property DocumentTypeId As Int32
        Get
          Return GartaNiaDB.GetInteger(_DocumentTypeId)
        End Get
      End Property

      Public ReadOnly Property IsEncripted As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_IsEncripted)
        End Get
      End Property

      Public ReadOnly Property EncriptContractName As String
        Get
          Return GartaNiaDB.GetString(_EncriptContractName)
        End Get
      End Property

      Public ReadOnly Property TasksCount As Int32
        Get
          Return GartaNiaDB.GetInteger(_TasksCount)
        End Get
      End Property

      Public ReadOnly Property FullOffline As Int32
        Get
          Return GartaNiaDB.GetInteger(_FullOffline)
        End Get
      End Property

      Public ReadOnly Property FileStatus As Int32
        Get
          Return GartaNiaDB.GetInteger(_FileStatus)
        End Get
      End Property

      Public ReadOnly Property Description As String
        Get
          Return GartaNiaDB.GetString(_Description)
        End Get
      End Property

      Public ReadOnly Property MailListId As Int32
        Get
          Return GartaNiaDB.GetInteger(_MailListId)
        End Get
      End Property

      Public ReadOnly Property CheckOutDate As Date
        Get
          Return GartaNiaDB.GetDateTime(_CheckOutDate)
        End Get
      End Property

      ''' <summary>
      ''' The only getter in the file that uses GetLong and returns Int64, so sizes above
      ''' Int32.MaxValue (2,147,483,647) still fit. Narrowing the result to Int32 in calling code
      ''' would fail for such sizes.
      ''' </summary>
      Public ReadOnly Property FileSize As Int64
        Get
          Return GartaNiaDB.GetLong(_FileSize)
        End Get
      End Property

      Public ReadOnly Property Type As Int32
        Get
          Return GartaNiaDB.GetInteger(_Type)
        End Get
      End Property

      Public ReadOnly Property Status As Int32
        Get
          Return GartaNiaDB.GetInteger(_Status)
        End Get
      End Property

      Public ReadOnly Property StatusName As String
        Get
          Return GartaNiaDB.GetString(_StatusName)
        End Get
      End Property

      Public ReadOnly Property ShortCutAttachments As Int32
        Get
          Return GartaNiaDB.GetInteger(_ShortCutAttachments)
        End Get
      End Property

      Public ReadOnly Property DocumentIsUsedAsLetterMergeSource As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_DocumentIsUsedAsLetterMergeSource)
        End Get
      End Property

      Public ReadOnly Property OutlookItemKind As Int32
        Get
          Return GartaNiaDB.GetInteger(_OutlookItemKind)
        End Get
      End Property

      Public ReadOnly Property CustomData As String
        Get
          Return GartaNiaDB.GetString(_CustomData)
        End Get
      End Property

      Public ReadOnly Property HasShortcut As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_HasShortcut)
        End Get
      End Property

      Public ReadOnly Property TemplateId As Int32
        Get
          Return GartaNiaDB.GetInteger(_TemplateId)
        End Get
      End Property

      Public ReadOnly Property PathToSlideShow As String
        Get
          Return GartaNiaDB.GetString(_PathToSlideShow)
        End Get
      End Property

      Public ReadOnly Property IsPublishedOnExternalSite As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_IsPublishedOnExternalSite)
        End Get
      End Property

      Public ReadOnly Property PermissionRootRecordId As Int32
        Get
          Return GartaNiaDB.GetInteger(_PermissionRootRecordId)
        End Get
      End Property

      Public ReadOnly Property PermissionRootTableId As Int32
        Get
          Return GartaNiaDB.GetInteger(_PermissionRootTableId)
        End Get
      End Property

      Public ReadOnly Property PermissionsDisconnected As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_PermissionsDisconnected)
        End Get
      End Property

      ''' <summary>
      ''' TemplateVersion is text through GetString, unlike MajorVersion and MinorVersion, which are
      ''' integers.
      ''' </summary>
      Public ReadOnly Property TemplateVersion As String
        Get
          Return GartaNiaDB.GetString(_TemplateVersion)
        End Get
      End Property

      Public ReadOnly Property DocumentIsBeingEditedNow As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_DocumentIsBeingEditedNow)
        End Get
      End Property

      ''' <summary>
      ''' Typed the same as in the agenda-item wrapper: Length and IdentityValue arrive as text and
      ''' must be parsed before numeric use.
      ''' </summary>
      Public ReadOnly Property [Length] As String
        Get
          Return GartaNiaDB.GetString(_Length)
        End Get
      End Property

      Public ReadOnly Property IdentityValue As String
        Get
          Return GartaNiaDB.GetString(_IdentityValue)
        End Get
      End Property

      ''' <summary>
      ''' IsShortCut and the shortcut type and id columns are read independently; the wrapper does
      ''' not check that the ids are set only when IsShortCut is True.
      ''' </summary>
      Public ReadOnly Property IsShortCut As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_IsShortCut)
        End Get
      End Property

      Public ReadOnly Property ShortCutRefNodeId As Int32
        Get
          Return GartaNiaDB.GetInteger(_ShortCutRefNodeId)
        End Get
      End Property

      Public ReadOnly Property ShortCutType As Int32
        Get
          Return GartaNiaDB.GetInteger(_ShortCutType)
        End Get
      End Property

      Public ReadOnly Property ShortCutNodeType As Int32
        Get
          Return GartaNiaDB.GetInteger(_ShortCutNodeType)
        End Get
      End Property

      Public ReadOnly Property ShortCutId As Int32
        Get
          Return GartaNiaDB.GetInteger(_ShortCutId)
        End Get
      End Property

      Public ReadOnly Property Discussed As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_Discussed)
        End Get
      End Property

      Public ReadOnly Property LetterMailingListId As Int32
        Get
          Return GartaNiaDB.GetInteger(_LetterMailingListId)
        End Get
      End Property

      Public ReadOnly Property ShowIconInGreyTone As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_ShowIconInGreyTone)
        End Get
      End Property

      Public ReadOnly Property ShowConfidentialIcon As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_ShowConfidentialIcon)
        End Get
      End Property

      Public ReadOnly Property AgendaItemId As Int32
        Get
          Return GartaNiaDB.GetInteger(_AgendaItemId)
        End Get
      End Property

      Public ReadOnly Property Viewed As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_Viewed)
        End Get
      End Property

      Public ReadOnly Property LatestActiveVersion_Description As String
        Get
          Return GartaNiaDB.GetString(_LatestActiveVersion_Description)
        End Get
      End Property

      ''' <summary>
      ''' Casts the integer to Enums.DocumentDirection with CType. Visual Basic does not check the
      ''' value against the enum's members, so a column value of 7 with no matching member still
      ''' comes through as DocumentDirection 7 rather than raising an error.
      ''' </summary>
      Public ReadOnly Property DocumentDirection As Enums.DocumentDirection
        Get
          Return CType(GartaNiaDB.GetInteger(_DocumentDirection), Enums.DocumentDirection)
        End Get
      End Property

      Public ReadOnly Property PACReferenceId As Int32
        Get
          Return GartaNiaDB.GetInteger(_PACReferenceId)
        End Get
      End Property

      Public ReadOnly Property Locked As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_Locked)
        End Get
      End Property

      Public ReadOnly Property ParentFileIsLocked As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_ParentFileIsLocked)
        End Get
      End Property

      ''' <summary>
      ''' Returns Date? through GetDateTimeNullable, making this the one date in the wrapper that
      ''' can come back as Nothing; callers must check HasValue before using Value.
      ''' </summary>
      Public ReadOnly Property DateTaken As Date?
        Get
          Return GartaNiaDB.GetDateTimeNullable(_DateTaken)
        End Get
      End Property

      ''' <summary>
      ''' OneDriveId is the last column resolved in GetOrdinal and is returned as plain text via
      ''' GetString.
      ''' </summary>
      Public ReadOnly Property OneDriveId As String
        Get
          Return GartaNiaDB.GetString(_OneDriveId)
        End Get
      End Property

    End Class

#End Region

#Region "OrganizationHierachy_LoadDailyMail"
    Partial Private Class OrganizationHierachy_LoadDailyMail
      Inherits Provider.StoredProcedureWrapperBase

      ''' <summary>
      ''' Holds the ordinal positions for daily-mail rows. The column set overlaps the attachment
      ''' wrapper's but adds Confidential, so each wrapper resolves its own list of names.
      ''' </summary>
      Private _DocumentId As Int32
      Private _RefNodeId As Int32
      Private _NodeType As Int32
      Private _Title As Int32
      Private _CheckOutTo As Int32
      Private _Extension As Int32
      Private _Created As Int32
      Private _CreatedBy As Int32
      Private _CreatedBy_Name As Int32
      Private _LastEdited As Int32
      Private _LastEditedBy As Int32
      Private _LastEditedBy_Name As Int32
      Private _Summary As Int32
      Private _FileId As Int32
      Private _Number As Int32
      Private _Published As Int32
      Private _Link As Int32
      Private _LinkType As Int32
      Private _Description As Int32
      Private _Confidential As Int32
      Private _Status As Int32
      Private _Type As Int32
      Private _OutlookItemKind As Int32
      Private _HasShortcut As Int32
      Private _IsEncripted As Int32
      Private _MajorVersion As Int32
      Private _MinorVersion As Int32
      Private _ImageSize As Int32
      Private _FileSize As Int32
      Private _TypeName As Int32
      Private _DocumentTypeId As Int32
      Private _Attachments As Int32
      Private _IsOffline As Int32
      Private _FullOffline As Int32
      Private _PathToPreview As Int32
      Private _PathToThumbnail As Int32
      Private _ReadOnlyExtension As Int32
      Private _HasNotes As Int32
      Private _EncriptContractName As Int32
      Private _TasksCount As Int32
      Private _FileStatus As Int32
      Private _ShortCutAttachments As Int32
      Private _DocumentIsUsedAsLetterMergeSource As Int32
      Private _IsPublishedOnExternalSite As Int32
      Private _ParentFileIsLocked As Int32

      ''' <summary>
      ''' ByVal is Visual Basic's default, so this constructor behaves like the others: it only
      ''' forwards the reader to the base wrapper.
      ''' </summary>
      Public Sub New(ByVal dataReader As Microsoft.Data.SqlClient.SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      ''' <summary>
      ''' Each of the 45 names must exist in the daily-mail result set; the first missing one makes
      ''' SqlDataReader.GetOrdinal throw and leaves every later field at 0. Names are matched as
      ''' written, and SqlDataReader falls back to a case-insensitive match only when no exact match
      ''' exists.
      ''' </summary>
      Protected Overrides Sub GetOrdinal()
        _DocumentId = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentId")
        _RefNodeId = GartaNiaDB.SQLDataReader.GetOrdinal("RefNodeId")
        _NodeType = GartaNiaDB.SQLDataReader.GetOrdinal("NodeType")
        _Title = GartaNiaDB.SQLDataReader.GetOrdinal("Title")
        _CheckOutTo = GartaNiaDB.SQLDataReader.GetOrdinal("CheckOutTo")
        _Extension = GartaNiaDB.SQLDataReader.GetOrdinal("Extension")
        _Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
        _CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
        _CreatedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy_Name")
        _LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("LastEdited")
        _LastEditedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy")
        _LastEditedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy_Name")
        _Summary = GartaNiaDB.SQLDataReader.GetOrdinal("Summary")
        _FileId = GartaNiaDB.SQLDataReader.GetOrdinal("FileId")
        _Number = GartaNiaDB.SQLDataReader.GetOrdinal("Number")
        _Published = GartaNiaDB.SQLDataReader.GetOrdinal("Published")
        _Link = GartaNiaDB.SQLDataReader.GetOrdinal("Link")
        _LinkType = GartaNiaDB.SQLDataReader.GetOrdinal("LinkType")
        _Description = GartaNiaDB.SQLDataReader.GetOrdinal("Description")
        _Confidential = GartaNiaDB.SQLDataReader.GetOrdinal("Confidential")
        _Status = GartaNiaDB.SQLDataReader.GetOrdinal("Status")
        _Type = GartaNiaDB.SQLDataReader.GetOrdinal("Type")
        _OutlookItemKind = GartaNiaDB.SQLDataReader.GetOrdinal("OutlookItemKind")
        _HasShortcut = GartaNiaDB.SQLDataReader.GetOrdinal("HasShortcut")
        _IsEncripted = GartaNiaDB.SQLDataReader.GetOrdinal("IsEncripted")
        _MajorVersion = GartaNiaDB.SQLDataReader.GetOrdinal("MajorVersion")
        _MinorVersion = GartaNiaDB.SQLDataReader.GetOrdinal("MinorVersion")
        _ImageSize = GartaNiaDB.SQLDataReader.GetOrdinal("ImageSize")
        _FileSize = GartaNiaDB.SQLDataReader.GetOrdinal("FileSize")
        _TypeName = GartaNiaDB.SQLDataReader.GetOrdinal("TypeName")
        _DocumentTypeId = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentTypeId")
        _Attachments = GartaNiaDB.SQLDataReader.GetOrdinal("Attachments")
        _IsOffline = GartaNiaDB.SQLDataReader.GetOrdinal("IsOffline")
        _FullOffline = GartaNiaDB.SQLDataReader.GetOrdinal("FullOffline")
        _PathToPreview = GartaNiaDB.SQLDataReader.GetOrdinal("PathToPreview")
        _PathToThumbnail = GartaNiaDB.SQLDataReader.GetOrdinal("PathToThumbnail")
        _ReadOnlyExtension = GartaNiaDB.SQLDataReader.GetOrdinal("ReadOnlyExtension")
        _HasNotes = GartaNiaDB.SQLDataReader.GetOrdinal("HasNotes")
        _EncriptContractName = GartaNiaDB.SQLDataReader.GetOrdinal("EncriptContractName")
        _TasksCount = GartaNiaDB.SQLDataReader.GetOrdinal("TasksCount")
        _FileStatus = GartaNiaDB.SQLDataReader.GetOrdinal("FileStatus")
        _ShortCutAttachments = GartaNiaDB.SQLDataReader.GetOrdinal("ShortCutAttachments")
        _DocumentIsUsedAsLetterMergeSource = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentIsUsedAsLetterMergeSource")
        _IsPublishedOnExternalSite = GartaNiaDB.SQLDataReader.GetOrdinal("IsPublishedOnExternalSite")
        _ParentFileIsLocked = GartaNiaDB.SQLDataReader.GetOrdinal("ParentFileIsLocked")
      End Sub

      ''' <summary>
      ''' As in the attachment wrapper, DocumentId, RefNodeId and NodeType come back as Int32 from
      ''' GetInteger with no cross-checking.
      ''' </summary>
      Public ReadOnly Property DocumentId As Int32
        Get
          Return GartaNiaDB.GetInteger(_DocumentId)
        End Get
      End Property

      Public ReadOnly Property RefNodeId As Int32
        Get
          Return GartaNiaDB.GetInteger(_RefNodeId)
        End Get
      End Property

      Public ReadOnly Property NodeType As Int32
        Get
          Return GartaNiaDB.GetInteger(_NodeType)
        End Get
      End Property

      Public ReadOnly Property Title As String
        Get
          Return GartaNiaDB.GetString(_Title)
        End Get
      End Property

      Public ReadOnly Property CheckOutTo As Int32
        Get
          Return GartaNiaDB.GetInteger(_CheckOutTo)
        End Get
      End Property

      Public ReadOnly Property Extension As String
        Get
          Return GartaNiaDB.GetString(_Extension)
        End Get
      End Property

      ''' <summary>
      ''' Created and LastEdited use the non-nullable GetDateTime; no getter in this wrapper returns
      ''' a nullable date.
      ''' </summary>
      Public ReadOnly Property Created As Date
        Get
          Return GartaNiaDB.GetDateTime(_Created)
        End Get
      End Property

      Public ReadOnly Property CreatedBy As Int32
        Get
          Return GartaNiaDB.GetInteger(_CreatedBy)
        End Get
      End Property

      Public ReadOnly Property CreatedBy_Name As String
        Get
          Return GartaNiaDB.GetString(_CreatedBy_Name)
        End Get
      End Property

      Public ReadOnly Property LastEdited As Date
        Get
          Return GartaNiaDB.GetDateTime(_LastEdited)
        End Get
      End Property

      Public ReadOnly Property LastEditedBy As Int32
        Get
          Return GartaNiaDB.GetInteger(_LastEditedBy)
        End Get
      End Property

      Public ReadOnly Property LastEditedBy_Name As String
        Get
          Return GartaNiaDB.GetString(_LastEditedBy_Name)
        End Get
      End Property

      Public ReadOnly Property Summary As String
        Get
          Return GartaNiaDB.GetString(_Summary)
        End Get
      End Property

      Public ReadOnly Property FileId As Int32
        Get
          Return GartaNiaDB.GetInteger(_FileId)
        End Get
      End Property

      ''' <summary>
      ''' Number stays a String here, the same type it has in the attachment wrapper.
      ''' </summary>
      Public ReadOnly Property Number As String
        Get
          Return GartaNiaDB.GetString(_Number)
        End Get
      End Property

      ''' <summary>
      ''' Published is returned as a non-nullable Date via GetDateTime, just as in the attachment
      ''' wrapper.
      ''' </summary>
      Public ReadOnly Property Published As Date
        Get
          Return GartaNiaDB.GetDateTime(_Published)
        End Get
      End Property

      ''' <summary>
      ''' Link is read as text through GetString, with no check on its format in this class.
      ''' </summary>
      Public ReadOnly Property Link As String
        Get
          Return GartaNiaDB.GetString(_Link)
        End Get
      End Property

    End Class
#End Region

  End Class

End Namespace

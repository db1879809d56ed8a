' Exposes the rows of stored procedures that list documents as attachments through typed,
' read-only properties, one per result-set column. Each nested class derives from
' Provider.StoredProcedureWrapperBase and is constructed around a SqlDataReader.
' LoadDailyMailAttachments and LoadAgendaAttachments override GetOrdinal to turn each expected
' column name into a position kept in an Integer field. Each of their properties hands that
' position to a typed getter on GartaNiaDB, so ordinals must be resolved before any property is
' read. The three classes expect different column sets, so a column one of them asks for cannot be
' assumed present in another's result set.
Option Explicit On
Namespace Model.Providers.Database
  Partial Public Class OrganizationHierachy
    Inherits Providers.OrganizationHierachy


    Partial Private Class LoadDailyMailAttachments
      Inherits Provider.StoredProcedureWrapperBase


      ''' <summary>
      ''' Resolves every column by name once, so the getters can read by position without a name
      ''' lookup per access. This override has the same name as SqlDataReader.GetOrdinal, but the
      ''' calls inside go to GartaNiaDB.SQLDataReader, not back into this method.
      ''' </summary>
      Protected Overrides Sub GetOrdinal()
        ' Each lookup goes by column name, so the procedure may return its columns in any order
        ' without breaking a getter, but every name here must appear in its result set. For
        ' example, if DocumentId is the first column returned, _DocumentId becomes 0 and the
        ' DocumentId property then calls GartaNiaDB.GetInteger(0).
        _DocumentId = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentId")
        _RefNodeId = GartaNiaDB.SQLDataReader.GetOrdinal("RefNodeId")
        _NodeType = GartaNiaDB.SQLDataReader.GetOrdinal("NodeType")
        _Title = GartaNiaDB.SQLDataReader.GetOrdinal("Title")
        _CheckOutTo = GartaNiaDB.SQLDataReader.GetOrdinal("CheckOutTo")
        _Extension = GartaNiaDB.SQLDataReader.GetOrdinal("Extension")
        _Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
        _CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
        ' The *_Name columns are resolved separately from their id columns (CreatedBy,
        ' LastEditedBy, PublishedBy), and nothing in this class checks that a name belongs to the
        ' id read next to it; both come as the procedure returns them.
        _CreatedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy_Name")
        _LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("LastEdited")
        _LastEditedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy")
        _LastEditedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy_Name")
        _Summary = GartaNiaDB.SQLDataReader.GetOrdinal("Summary")
        _FileId = GartaNiaDB.SQLDataReader.GetOrdinal("FileId")
        _Number = GartaNiaDB.SQLDataReader.GetOrdinal("Number")
        _MajorVersion = GartaNiaDB.SQLDataReader.GetOrdinal("MajorVersion")
        _MinorVersion = GartaNiaDB.SQLDataReader.GetOrdinal("MinorVersion")
        ' Published, PublishedBy and PublishedBy_Name are three independent lookups; a row can
        ' carry a publisher id with an empty name or the reverse, and the getters pass on whatever
        ' the columns hold.
        _Published = GartaNiaDB.SQLDataReader.GetOrdinal("Published")
        _PublishedBy = GartaNiaDB.SQLDataReader.GetOrdinal("PublishedBy")
        _PublishedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("PublishedBy_Name")
        ' IsOffline and FullOffline are two different columns: IsOffline is read through
        ' GetBoolean and FullOffline through GetInteger, so one cannot stand in for the other when
        ' a caller checks offline state.
        _IsOffline = GartaNiaDB.SQLDataReader.GetOrdinal("IsOffline")
        _PathToPreview = GartaNiaDB.SQLDataReader.GetOrdinal("PathToPreview")
        _PathToThumbnail = GartaNiaDB.SQLDataReader.GetOrdinal("PathToThumbnail")
        _ImageSize = GartaNiaDB.SQLDataReader.GetOrdinal("ImageSize")
        ' Of the three classes here, only this one resolves the DeletedRefNodeId, DeletedNodeType,
        ' DeletedDate and DeletedBy columns; LoadAgendaAttachments asks for Deleted alone, so code
        ' moved between the two readers must not expect the detail columns.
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
        ' IsEncripted and EncriptContractName are looked up with these exact spellings; the
        ' strings must match the column names the procedure returns, so spelling them differently
        ' here would break the lookup.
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
        ' DocumentIsUsedAsLetterMergeSource and DocumentIsBeingEditedNow are looked up like any
        ' other column, so the getters only report what the procedure computed for the row.
        _DocumentIsUsedAsLetterMergeSource = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentIsUsedAsLetterMergeSource")
        _OutlookItemKind = GartaNiaDB.SQLDataReader.GetOrdinal("OutlookItemKind")
        _HasShortcut = GartaNiaDB.SQLDataReader.GetOrdinal("HasShortcut")
        _TemplateId = GartaNiaDB.SQLDataReader.GetOrdinal("TemplateId")
        _PathToSlideShow = GartaNiaDB.SQLDataReader.GetOrdinal("PathToSlideShow")
        _IsPublishedOnExternalSite = GartaNiaDB.SQLDataReader.GetOrdinal("IsPublishedOnExternalSite")
        _PermissionRootRecordId = GartaNiaDB.SQLDataReader.GetOrdinal("PermissionRootRecordId")
        _PermissionRootTableId = GartaNiaDB.SQLDataReader.GetOrdinal("PermissionRootTableId")
        _PermissionsDisconnected = GartaNiaDB.SQLDataReader.GetOrdinal("PermissionsDisconnected")
        _TemplateVersion = GartaNiaDB.SQLDataReader.GetOrdinal("TemplateVersion")
        _DocumentIsBeingEditedNow = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentIsBeingEditedNow")
        ' Length, IdentityValue and FileSize are resolved here like the rest, but their getters
        ' read them through GetString, so callers receive text rather than numbers.
        _Length = GartaNiaDB.SQLDataReader.GetOrdinal("Length")
        _IdentityValue = GartaNiaDB.SQLDataReader.GetOrdinal("IdentityValue")
        _Confidential = GartaNiaDB.SQLDataReader.GetOrdinal("Confidential")
        ' Locked and ParentFileIsLocked are separate columns with separate ordinals; reading one
        ' tells nothing about the other, and each getter reports its own column.
        _Locked = GartaNiaDB.SQLDataReader.GetOrdinal("Locked")
        _ParentFileIsLocked = GartaNiaDB.SQLDataReader.GetOrdinal("ParentFileIsLocked")
      End Sub

      ''' <summary>
      ''' No getter caches a value. Every access goes back through GartaNiaDB with the same ordinal,
      ''' so the result follows whichever row is current at that moment. Copy out any value that
      ''' must outlive the row.
      ''' </summary>
      Public ReadOnly Property DocumentId As Integer
        Get
          Return GartaNiaDB.GetInteger(_DocumentId)
        End Get
      End Property

      Public ReadOnly Property RefNodeId As Integer
        Get
          ' The id and node type come back as plain Integers from GetInteger; no range or lookup
          ' check is applied to them in this class.
          Return GartaNiaDB.GetInteger(_RefNodeId)
        End Get
      End Property

      Public ReadOnly Property NodeType As Integer
        Get
          Return GartaNiaDB.GetInteger(_NodeType)
        End Get
      End Property

      Public ReadOnly Property Title As String
        Get
          ' The ordinal behind Title is a column position, so GetString receives an Integer index
          ' and converts the column at that index to text.
          Return GartaNiaDB.GetString(_Title)
        End Get
      End Property

      Public ReadOnly Property CheckOutTo As Integer
        Get
          ' CheckOutTo is read as an Integer and stands apart from CheckOutDate, which has its own
          ' column and ordinal; the two are not kept in step here.
          Return GartaNiaDB.GetInteger(_CheckOutTo)
        End Get
      End Property

      Public ReadOnly Property Extension As String
        Get
          Return GartaNiaDB.GetString(_Extension)
        End Get
      End Property

      ''' <summary>
      ''' Date has no null state. What a NULL column yields here is decided inside
      ''' GartaNiaDB.GetDateTime, and the same applies to Published, DeletedDate and CheckOutDate.
      ''' </summary>
      Public ReadOnly Property Created As Date
        Get
          Return GartaNiaDB.GetDateTime(_Created)
        End Get
      End Property

      Public ReadOnly Property CreatedBy As Integer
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

      Public ReadOnly Property LastEditedBy As Integer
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

      Public ReadOnly Property FileId As Integer
        Get
          Return GartaNiaDB.GetInteger(_FileId)
        End Get
      End Property

      Public ReadOnly Property Number As String
        Get
          ' Number is read as a String, not an Integer, so any formatting or leading characters in
          ' the column reach the caller unchanged.
          Return GartaNiaDB.GetString(_Number)
        End Get
      End Property

      Public ReadOnly Property MajorVersion As Integer
        Get
          ' MajorVersion and MinorVersion are two Integer columns read independently; joining them
          ' into a version label is left to the caller.
          Return GartaNiaDB.GetInteger(_MajorVersion)
        End Get
      End Property

      Public ReadOnly Property MinorVersion As Integer
        Get
          Return GartaNiaDB.GetInteger(_MinorVersion)
        End Get
      End Property

      Public ReadOnly Property Published As Date
        Get
          Return GartaNiaDB.GetDateTime(_Published)
        End Get
      End Property

      Public ReadOnly Property PublishedBy As Integer
        Get
          Return GartaNiaDB.GetInteger(_PublishedBy)
        End Get
      End Property

      Public ReadOnly Property PublishedBy_Name As String
        Get
          Return GartaNiaDB.GetString(_PublishedBy_Name)
        End Get
      End Property

      Public ReadOnly Property IsOffline As Boolean
        Get
          ' GetBoolean converts the IsOffline column at this ordinal; what a NULL here yields is
          ' decided inside GartaNiaDB, not in this getter.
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

      Public ReadOnly Property ImageSize As String
        Get
          ' ImageSize comes back as text through GetString, so any numeric use of it needs its own
          ' parsing by the caller.
          Return GartaNiaDB.GetString(_ImageSize)
        End Get
      End Property

      Public ReadOnly Property Deleted As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_Deleted)
        End Get
      End Property

      Public ReadOnly Property DeletedRefNodeId As Integer
        Get
          Return GartaNiaDB.GetInteger(_DeletedRefNodeId)
        End Get
      End Property

      Public ReadOnly Property DeletedNodeType As Integer
        Get
          Return GartaNiaDB.GetInteger(_DeletedNodeType)
        End Get
      End Property

      Public ReadOnly Property DeletedDate As Date
        Get
          ' DeletedDate is read whether or not Deleted is True for the row, so a caller should
          ' check Deleted before giving the date any meaning.
          Return GartaNiaDB.GetDateTime(_DeletedDate)
        End Get
      End Property

      Public ReadOnly Property DeletedBy As Integer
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

      Public ReadOnly Property LinkType As Integer
        Get
          Return GartaNiaDB.GetInteger(_LinkType)
        End Get
      End Property

      Public ReadOnly Property DocumentTypeId As Integer
        Get
          ' DocumentTypeId and TypeName come from separate columns; this class passes on the pair
          ' as returned and does not resolve one from the other.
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

      Public ReadOnly Property TasksCount As Integer
        Get
          Return GartaNiaDB.GetInteger(_TasksCount)
        End Get
      End Property

      Public ReadOnly Property FullOffline As Integer
        Get
          ' FullOffline is an Integer, unlike the Boolean IsOffline above, so a caller cannot test
          ' it as a flag without choosing how its numbers map to true and false.
          Return GartaNiaDB.GetInteger(_FullOffline)
        End Get
      End Property

      Public ReadOnly Property FileStatus As Integer
        Get
          Return GartaNiaDB.GetInteger(_FileStatus)
        End Get
      End Property

      Public ReadOnly Property Description As String
        Get
          Return GartaNiaDB.GetString(_Description)
        End Get
      End Property

      Public ReadOnly Property MailListId As Integer
        Get
          Return GartaNiaDB.GetInteger(_MailListId)
        End Get
      End Property

      Public ReadOnly Property CheckOutDate As Date
        Get
          ' CheckOutDate is a Date even when CheckOutTo shows no one holds the document; its value
          ' for a NULL column comes from GartaNiaDB.GetDateTime.
          Return GartaNiaDB.GetDateTime(_CheckOutDate)
        End Get
      End Property

      Public ReadOnly Property FileSize As String
        Get
          ' FileSize is a String here, so sorting or comparing by size needs a conversion;
          ' comparing the raw strings would order "10" before "9".
          Return GartaNiaDB.GetString(_FileSize)
        End Get
      End Property

      Public ReadOnly Property Type As Integer
        Get
          Return GartaNiaDB.GetInteger(_Type)
        End Get
      End Property

      Public ReadOnly Property Status As Integer
        Get
          ' Status and StatusName are separate columns, so the Integer code and its display text
          ' are both needed when the caller shows or tests a status.
          Return GartaNiaDB.GetInteger(_Status)
        End Get
      End Property

      Public ReadOnly Property StatusName As String
        Get
          Return GartaNiaDB.GetString(_StatusName)
        End Get
      End Property

      Public ReadOnly Property DocumentIsUsedAsLetterMergeSource As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_DocumentIsUsedAsLetterMergeSource)
        End Get
      End Property

      Public ReadOnly Property OutlookItemKind As Integer
        Get
          ' OutlookItemKind is an Integer column passed through without mapping; its numbers are
          ' interpreted by whichever code consumes this reader.
          Return GartaNiaDB.GetInteger(_OutlookItemKind)
        End Get
      End Property

      Public ReadOnly Property HasShortcut As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_HasShortcut)
        End Get
      End Property

      Public ReadOnly Property TemplateId As Integer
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
          ' IsPublishedOnExternalSite is read only by this reader among the attachment classes;
          ' LoadAgendaAttachments has no such column or property.
          Return GartaNiaDB.GetBoolean(_IsPublishedOnExternalSite)
        End Get
      End Property

      Public ReadOnly Property PermissionRootRecordId As Integer
        Get
          ' PermissionRootRecordId and PermissionRootTableId are read as two separate Integers, so
          ' the record id is only meaningful together with its table id from the same row.
          Return GartaNiaDB.GetInteger(_PermissionRootRecordId)
        End Get
      End Property

      Public ReadOnly Property PermissionRootTableId As Integer
        Get
          Return GartaNiaDB.GetInteger(_PermissionRootTableId)
        End Get
      End Property

      Public ReadOnly Property PermissionsDisconnected As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_PermissionsDisconnected)
        End Get
      End Property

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

      Public ReadOnly Property Length As String
        Get
          ' Length and IdentityValue are read as Strings like FileSize, so arithmetic on them
          ' needs an explicit parse.
          Return GartaNiaDB.GetString(_Length)
        End Get
      End Property

      Public ReadOnly Property IdentityValue As String
        Get
          Return GartaNiaDB.GetString(_IdentityValue)
        End Get
      End Property

      Public ReadOnly Property Confidential As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_Confidential)
        End Get
      End Property

      Public ReadOnly Property Locked As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_Locked)
        End Get
      End Property

      Public ReadOnly Property ParentFileIsLocked As Boolean
        Get
          ' ParentFileIsLocked is exposed beside Locked; a caller that needs the effective lock
          ' state has to combine the two itself.
          Return GartaNiaDB.GetBoolean(_ParentFileIsLocked)
        End Get
      End Property

    End Class

    ''' <summary>
    ''' Reads a second attachment listing for agenda use, on the same ordinal-then-getter pattern as
    ''' the daily mail reader. Its column set overlaps with LoadDailyMailAttachments but has no
    ''' offline, preview, thumbnail, slideshow, encryption or deleted-detail columns, and adds
    ''' CustomData, project, archiving, mailing list, public access, icon, PACReferenceId,
    ''' AgendaItemId and Sorting columns.
    ''' </summary>
    Private Class LoadAgendaAttachments
      Inherits Provider.StoredProcedureWrapperBase

      ''' <summary>
      ''' Each field holds a column position from GetOrdinal, not a column value, which is why
      ''' _Title, _Created and the other text, date and flag columns are Integer too. Until
      ''' GetOrdinal assigns them they keep the Integer default 0, so a property read before that
      ''' would fetch column 0 whatever its name.
      ''' </summary>
      Private _DocumentId As Integer
      Private _RefNodeId As Integer
      Private _NodeType As Integer
      Private _Title As Integer
      Private _CheckOutTo As Integer
      Private _Extension As Integer
      Private _Created As Integer
      Private _CreatedBy As Integer
      Private _CreatedBy_Name As Integer
      Private _LastEdited As Integer
      Private _LastEditedBy As Integer
      Private _LastEditedBy_Name As Integer
      Private _Summary As Integer
      Private _FileId As Integer
      Private _Number As Integer
      Private _MajorVersion As Integer
      Private _MinorVersion As Integer
      Private _Published As Integer
      Private _PublishedBy As Integer
      Private _PublishedBy_Name As Integer
      Private _ImageSize As Integer
      Private _Deleted As Integer
      Private _ReadOnlyExtension As Integer
      Private _TypeName As Integer
      Private _HasNotes As Integer
      Private _Link As Integer
      Private _LinkType As Integer
      Private _DocumentTypeId As Integer
      Private _TasksCount As Integer
      Private _FileStatus As Integer
      Private _Description As Integer
      Private _MailListId As Integer
      Private _CheckOutDate As Integer
      Private _FileSize As Integer
      Private _Type As Integer
      Private _Status As Integer
      Private _StatusName As Integer
      Private _DocumentIsUsedAsLetterMergeSource As Integer
      Private _OutlookItemKind As Integer
      ''' <summary>
      ''' Among the three classes here, only this one looks up CustomData; its getter returns it as
      ''' a String without further parsing.
      ''' </summary>
      Private _CustomData As Integer
      Private _HasShortcut As Integer
      Private _TemplateId As Integer
      Private _PermissionRootRecordId As Integer
      Private _PermissionRootTableId As Integer
      Private _PermissionsDisconnected As Integer
      Private _TemplateVersion As Integer
      Private _Length As Integer
      Private _IdentityValue As Integer
      ''' <summary>
      ''' DocumentProjectNumber and DocumentProjectTitle are separate columns, both read as Strings,
      ''' and appear only in this reader.
      ''' </summary>
      Private _DocumentProjectNumber As Integer
      Private _DocumentProjectTitle As Integer
      Private _ArchivingAction As Integer
      Private _LetterMailingListId As Integer
      Private _PublicAccess As Integer
      ''' <summary>
      ''' ShowIconInGreyTone and ShowConfidentialIcon are display flags read as Booleans straight
      ''' from the row; this class does not derive them from Confidential or any other column.
      ''' </summary>
      Private _ShowIconInGreyTone As Integer
      Private _ShowConfidentialIcon As Integer
      Private _PACReferenceId As Integer
      ''' <summary>
      ''' AgendaItemId is also declared in SelectDocumentsByJournalId, so the same column name is
      ''' expected from both procedures.
      ''' </summary>
      Private _AgendaItemId As Integer
      ''' <summary>
      ''' Sorting is only exposed as an Integer; this class does not reorder rows by it, so rows
      ''' arrive in whatever order the procedure returns them.
      ''' </summary>
      Private _Sorting As Integer
      Private _Locked As Integer
      Private _ParentFileIsLocked As Integer


      ''' <summary>
      ''' The reader goes straight to the base constructor; this constructor neither resolves
      ''' ordinals nor advances the reader, so reading a property right after construction relies on
      ''' those steps having happened elsewhere first.
      ''' </summary>
      Public Sub New(ByVal dataReader As Microsoft.Data.SqlClient.SqlDataReader)
        MyBase.New(dataReader)
      End Sub


      ''' <summary>
      ''' Every field above needs its lookup here: adding a property means adding its field and its
      ''' line in this method, or its ordinal stays 0 and it silently reads the first column.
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
        _MajorVersion = GartaNiaDB.SQLDataReader.GetOrdinal("MajorVersion")
        _MinorVersion = GartaNiaDB.SQLDataReader.GetOrdinal("MinorVersion")
        _Published = GartaNiaDB.SQLDataReader.GetOrdinal("Published")
        _PublishedBy = GartaNiaDB.SQLDataReader.GetOrdinal("PublishedBy")
        _PublishedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("PublishedBy_Name")
        _ImageSize = GartaNiaDB.SQLDataReader.GetOrdinal("ImageSize")
        _Deleted = GartaNiaDB.SQLDataReader.GetOrdinal("Deleted")
        _ReadOnlyExtension = GartaNiaDB.SQLDataReader.GetOrdinal("ReadOnlyExtension")
        _TypeName = GartaNiaDB.SQLDataReader.GetOrdinal("TypeName")
        _HasNotes = GartaNiaDB.SQLDataReader.GetOrdinal("HasNotes")
        _Link = GartaNiaDB.SQLDataReader.GetOrdinal("Link")
        _LinkType = GartaNiaDB.SQLDataReader.GetOrdinal("LinkType")
        _DocumentTypeId = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentTypeId")
        _TasksCount = GartaNiaDB.SQLDataReader.GetOrdinal("TasksCount")
        _FileStatus = GartaNiaDB.SQLDataReader.GetOrdinal("FileStatus")
        _Description = GartaNiaDB.SQLDataReader.GetOrdinal("Description")
        _MailListId = GartaNiaDB.SQLDataReader.GetOrdinal("MailListId")
        _CheckOutDate = GartaNiaDB.SQLDataReader.GetOrdinal("CheckOutDate")
        _FileSize = GartaNiaDB.SQLDataReader.GetOrdinal("FileSize")
        _Type = GartaNiaDB.SQLDataReader.GetOrdinal("Type")
        _Status = GartaNiaDB.SQLDataReader.GetOrdinal("Status")
        _StatusName = GartaNiaDB.SQLDataReader.GetOrdinal("StatusName")
        _DocumentIsUsedAsLetterMergeSource = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentIsUsedAsLetterMergeSource")
        _OutlookItemKind = GartaNiaDB.SQLDataReader.GetOrdinal("OutlookItemKind")
        ' CustomData sits between OutlookItemKind and HasShortcut here; the placement has no
        ' effect on the lookup, because GetOrdinal resolves by name, not by position in this list.
        _CustomData = GartaNiaDB.SQLDataReader.GetOrdinal("CustomData")
        _HasShortcut = GartaNiaDB.SQLDataReader.GetOrdinal("HasShortcut")
        _TemplateId = GartaNiaDB.SQLDataReader.GetOrdinal("TemplateId")
        _PermissionRootRecordId = GartaNiaDB.SQLDataReader.GetOrdinal("PermissionRootRecordId")
        _PermissionRootTableId = GartaNiaDB.SQLDataReader.GetOrdinal("PermissionRootTableId")
        _PermissionsDisconnected = GartaNiaDB.SQLDataReader.GetOrdinal("PermissionsDisconnected")
        _TemplateVersion = GartaNiaDB.SQLDataReader.GetOrdinal("TemplateVersion")
        _Length = GartaNiaDB.SQLDataReader.GetOrdinal("Length")
        _IdentityValue = GartaNiaDB.SQLDataReader.GetOrdinal("IdentityValue")
        ' The project, archiving, access, icon, reference, agenda and sorting lookups below are
        ' the columns this reader adds over the daily mail reader; each must exist in the agenda
        ' procedure's result set.
        _DocumentProjectNumber = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentProjectNumber")
        _DocumentProjectTitle = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentProjectTitle")
        _ArchivingAction = GartaNiaDB.SQLDataReader.GetOrdinal("ArchivingAction")
        _LetterMailingListId = GartaNiaDB.SQLDataReader.GetOrdinal("LetterMailingListId")
        _PublicAccess = GartaNiaDB.SQLDataReader.GetOrdinal("PublicAccess")
        _ShowIconInGreyTone = GartaNiaDB.SQLDataReader.GetOrdinal("ShowIconInGreyTone")
        _ShowConfidentialIcon = GartaNiaDB.SQLDataReader.GetOrdinal("ShowConfidentialIcon")
        _PACReferenceId = GartaNiaDB.SQLDataReader.GetOrdinal("PACReferenceId")
        _AgendaItemId = GartaNiaDB.SQLDataReader.GetOrdinal("AgendaItemId")
        _Sorting = GartaNiaDB.SQLDataReader.GetOrdinal("Sorting")
        ' _Locked is looked up after _Sorting while its property sits earlier in the class; the
        ' two orders are independent, since every getter uses only its own ordinal.
        _Locked = GartaNiaDB.SQLDataReader.GetOrdinal("Locked")
        _ParentFileIsLocked = GartaNiaDB.SQLDataReader.GetOrdinal("ParentFileIsLocked")
      End Sub

      ''' <summary>
      ''' As in the daily mail reader, each getter reads again through GartaNiaDB with its cached
      ''' ordinal and keeps no copy of the value.
      ''' </summary>
      Public ReadOnly Property DocumentId As Integer
        Get
          Return GartaNiaDB.GetInteger(_DocumentId)
        End Get
      End Property

      Public ReadOnly Property RefNodeId As Integer
        Get
          Return GartaNiaDB.GetInteger(_RefNodeId)
        End Get
      End Property

      Public ReadOnly Property NodeType As Integer
        Get
          Return GartaNiaDB.GetInteger(_NodeType)
        End Get
      End Property

      Public ReadOnly Property Title As String
        Get
          ' The ordinal _Title is an Integer position; GetString reads the column at that position
          ' for the current row.
          Return GartaNiaDB.GetString(_Title)
        End Get
      End Property

      Public ReadOnly Property CheckOutTo As Integer
        Get
          Return GartaNiaDB.GetInteger(_CheckOutTo)
        End Get
      End Property

      Public ReadOnly Property Extension As String
        Get
          Return GartaNiaDB.GetString(_Extension)
        End Get
      End Property

      Public ReadOnly Property Created As Date
        Get
          ' Created and the other Date columns here go through the same GartaNiaDB.GetDateTime
          ' call as in the daily mail reader, so NULL dates behave the same in both classes.
          Return GartaNiaDB.GetDateTime(_Created)
        End Get
      End Property

      Public ReadOnly Property CreatedBy As Integer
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

      Public ReadOnly Property LastEditedBy As Integer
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

      Public ReadOnly Property FileId As Integer
        Get
          Return GartaNiaDB.GetInteger(_FileId)
        End Get
      End Property

      Public ReadOnly Property Number As String
        Get
          Return GartaNiaDB.GetString(_Number)
        End Get
      End Property

      Public ReadOnly Property MajorVersion As Integer
        Get
          Return GartaNiaDB.GetInteger(_MajorVersion)
        End Get
      End Property

      Public ReadOnly Property MinorVersion As Integer
        Get
          Return GartaNiaDB.GetInteger(_MinorVersion)
        End Get
      End Property

      Public ReadOnly Property Published As Date
        Get
          Return GartaNiaDB.GetDateTime(_Published)
        End Get
      End Property

      Public ReadOnly Property PublishedBy As Integer
        Get
          Return GartaNiaDB.GetInteger(_PublishedBy)
        End Get
      End Property

      Public ReadOnly Property PublishedBy_Name As String
        Get
          Return GartaNiaDB.GetString(_PublishedBy_Name)
        End Get
      End Property

      Public ReadOnly Property ImageSize As String
        Get
          Return GartaNiaDB.GetString(_ImageSize)
        End Get
      End Property

      Public ReadOnly Property Deleted As Boolean
        Get
          ' Only the Deleted flag is available in this reader; there is no deletion date or actor
          ' to go with it.
          Return GartaNiaDB.GetBoolean(_Deleted)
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

      Public ReadOnly Property LinkType As Integer
        Get
          Return GartaNiaDB.GetInteger(_LinkType)
        End Get
      End Property

      Public ReadOnly Property DocumentTypeId As Integer
        Get
          Return GartaNiaDB.GetInteger(_DocumentTypeId)
        End Get
      End Property

      Public ReadOnly Property TasksCount As Integer
        Get
          Return GartaNiaDB.GetInteger(_TasksCount)
        End Get
      End Property

      Public ReadOnly Property FileStatus As Integer
        Get
          Return GartaNiaDB.GetInteger(_FileStatus)
        End Get
      End Property

      Public ReadOnly Property Description As String
        Get
          Return GartaNiaDB.GetString(_Description)
        End Get
      End Property

      Public ReadOnly Property MailListId As Integer
        Get
          ' MailListId and LetterMailingListId are two separate Integer columns in this reader;
          ' neither getter falls back to the other.
          Return GartaNiaDB.GetInteger(_MailListId)
        End Get
      End Property

      Public ReadOnly Property CheckOutDate As Date
        Get
          Return GartaNiaDB.GetDateTime(_CheckOutDate)
        End Get
      End Property

      Public ReadOnly Property FileSize As String
        Get
          Return GartaNiaDB.GetString(_FileSize)
        End Get
      End Property

      Public ReadOnly Property Type As Integer
        Get
          Return GartaNiaDB.GetInteger(_Type)
        End Get
      End Property

      Public ReadOnly Property Status As Integer
        Get
          Return GartaNiaDB.GetInteger(_Status)
        End Get
      End Property

      Public ReadOnly Property StatusName As String
        Get
          Return GartaNiaDB.GetString(_StatusName)
        End Get
      End Property

      Public ReadOnly Property DocumentIsUsedAsLetterMergeSource As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_DocumentIsUsedAsLetterMergeSource)
        End Get
      End Property

      Public ReadOnly Property OutlookItemKind As Integer
        Get
          Return GartaNiaDB.GetInteger(_OutlookItemKind)
        End Get
      End Property

      Public ReadOnly Property CustomData As String
        Get
          ' CustomData is passed on as raw text; any structure inside it is up to the caller to
          ' parse.
          Return GartaNiaDB.GetString(_CustomData)
        End Get
      End Property

      Public ReadOnly Property HasShortcut As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_HasShortcut)
        End Get
      End Property

      Public ReadOnly Property TemplateId As Integer
        Get
          Return GartaNiaDB.GetInteger(_TemplateId)
        End Get
      End Property

      Public ReadOnly Property PermissionRootRecordId As Integer
        Get
          Return GartaNiaDB.GetInteger(_PermissionRootRecordId)
        End Get
      End Property

      Public ReadOnly Property PermissionRootTableId As Integer
        Get
          Return GartaNiaDB.GetInteger(_PermissionRootTableId)
        End Get
      End Property

      Public ReadOnly Property PermissionsDisconnected As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_PermissionsDisconnected)
        End Get
      End Property

      Public ReadOnly Property TemplateVersion As String
        Get
          Return GartaNiaDB.GetString(_TemplateVersion)
        End Get
      End Property

      Public ReadOnly Property Locked As Boolean
        Get
          ' Locked is declared before Length here but after ParentFileIsLocked's lookup order; the
          ' position of a property in the class does not affect which column it reads.
          Return GartaNiaDB.GetBoolean(_Locked)
        End Get
      End Property

      Public ReadOnly Property Length As String
        Get
          Return GartaNiaDB.GetString(_Length)
        End Get
      End Property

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

      Public ReadOnly Property ArchivingAction As Integer
        Get
          ' ArchivingAction is a plain Integer column; this class applies no mapping or validation
          ' to its value.
          Return GartaNiaDB.GetInteger(_ArchivingAction)
        End Get
      End Property

      Public ReadOnly Property LetterMailingListId As Integer
        Get
          Return GartaNiaDB.GetInteger(_LetterMailingListId)
        End Get
      End Property

      Public ReadOnly Property PublicAccess As Integer
        Get
          ' PublicAccess is an Integer, while the icon flags next to it are Booleans, so it should
          ' be compared as a number rather than tested as a flag.
          Return GartaNiaDB.GetInteger(_PublicAccess)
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

      Public ReadOnly Property PACReferenceId As Integer
        Get
          ' PACReferenceId is read as an Integer and used as given; the class does not check it
          ' against any other column.
          Return GartaNiaDB.GetInteger(_PACReferenceId)
        End Get
      End Property

      Public ReadOnly Property AgendaItemId As Integer
        Get
          ' AgendaItemId ties the attachment row to an agenda item by id only; no lookup of the
          ' item happens here.
          Return GartaNiaDB.GetInteger(_AgendaItemId)
        End Get
      End Property

      Public ReadOnly Property Sorting As Integer
        Get
          ' Sorting reports the row's sort value; it does not change the order in which rows are
          ' returned.
          Return GartaNiaDB.GetInteger(_Sorting)
        End Get
      End Property

      Public ReadOnly Property ParentFileIsLocked As Boolean
        Get
          ' ParentFileIsLocked is read independently of Locked, as in the daily mail reader.
          Return GartaNiaDB.GetBoolean(_ParentFileIsLocked)
        End Get
      End Property

    End Class

      
  
    Partial Private Class SelectDocumentsByJournalId
      Inherits Provider.StoredProcedureWrapperBase
    
    
      ''' <summary>
      ''' Each field is an Integer slot for a column position, named after its column, following the
      ''' pattern of the two readers above; it covers columns those readers do not ask for, such as
      ''' GUID, CheckOutPath, DocumentStoreId and Name.
      ''' </summary>
      Private _DocumentId As Integer
      Private _RefNodeId As Integer
      Private _NodeType As Integer
      Private _FileId As Integer
      Private _Title As Integer
      Private _GUID As Integer
      Private _CheckOutPath As Integer
      Private _CheckOutTo As Integer
      Private _DocumentStoreId As Integer
      Private _Deleted As Integer
      Private _Name As Integer
      Private _Extension As Integer
      Private _DocumentTypeId As Integer
      Private _Created As Integer
      Private _CreatedBy As Integer
      Private _CreatedBy_Name As Integer
      Private _LastEdited As Integer
      Private _LastEditedBy As Integer
      Private _LastEditedBy_Name As Integer
      Private _Type As Integer
      Private _TemplateId As Integer
      Private _Summary As Integer
      Private _Number As Integer
      Private _ReadOnlyExtension As Integer
      Private _Published As Integer
      Private _PublishedBy As Integer
      Private _PublishedBy_Name As Integer
      Private _MajorVersion As Integer
      Private _MinorVersion As Integer
      Private _Link As Integer
      Private _LinkType As Integer
      Private _IsOffline As Integer
      Private _FullOffline As Integer
      Private _FileStatus As Integer
      ''' <summary>
      ''' _hasNotes and _tasksCount differ only in case from the names used in the other classes;
      ''' Visual Basic identifiers ignore case, so code in this class referring to _HasNotes or
      ''' _TasksCount reaches these same fields.
      ''' </summary>
      Private _hasNotes As Integer
      Private _tasksCount As Integer
      Private _Description As Integer
      Private _FileSize As Integer
      Private _Status As Integer
      Private _OutlookItemKind As Integer
      Private _HasShortcut As Integer
      Private _AgendaItemId As Integer
      Private _Locked As Integer
      ''' <summary>
      ''' IsInProcessSigning, EnvelopesSubStatusesBitSum and CertifiedBySigning are signing-related
      ''' columns found only in this class; their names are kept as the result set spells them.
      ''' </summary>
      Private _IsInProcessSigning As Integer
      Private _EnvelopesSubStatusesBitSum As Integer
      Private _CertifiedBySigning As Integer
      Private _ParentFileIsLocked As Integer
      ''' <summary>
      ''' DateTaken and HasAttachment also appear only in this class among the three shown here.
      ''' </summary>
      Private _DateTaken As Integer
      Private _HasAttachment As Integer
      Private _IsPublishedOnExternalSite As Integer
      
      ''' <summary>
      ''' The parameter has no ByVal keyword, but Visual Basic passes by value by default, so this
      ''' constructor behaves like the one in LoadAgendaAttachments and hands the reader straight to
      ''' the base class.
      ''' </summary>
      Public Sub New(dataReader As Microsoft.Data.SqlClient.SqlDataReader)
        MyBase.New(dataReader)
      End Sub
      
    End Class

  End Class

End Namespace

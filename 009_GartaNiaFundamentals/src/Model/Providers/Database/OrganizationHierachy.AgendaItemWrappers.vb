' Exposes rows returned by organization-hierarchy stored procedures as typed, read-only
' properties. Each nested wrapper inherits Provider.StoredProcedureWrapperBase and takes a
' SqlDataReader in its constructor. Its GetOrdinal override turns column names into positions
' once. Each property then passes its stored position to a GartaNiaDB getter such as GetInteger,
' GetString, GetBoolean or GetDateTime, so the value reflects the row the reader is on when the
' property is read. The two agenda-item wrappers, one by meeting and one by parent, resolve the
' same column names. The Partial documents wrapper contributes only extra properties at this
' point.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Providers.Database.StoredProcedureWrappers
Imports GartaNiaSupportLibrary

Namespace Model.Providers.Database

  Partial Public Class OrganizationHierachy
    Inherits Model.Providers.OrganizationHierachy

#Region "Documents"

    Partial Private Class OrganizationHierachy_LoadDocumentsByParent
      Inherits Provider.StoredProcedureWrapperBase

      ''' <summary>
      ''' Every property in these wrappers depends on its ordinal field having been resolved first.
      ''' An unset Integer field is 0, so a read made before resolution would silently convert
      ''' whatever column sits at position 0.
      ''' </summary>
      Public ReadOnly Property LatestActiveVersion_Approved() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_LatestActiveVersion_Approved)
        End Get
      End Property

      ''' <summary>
      ''' HasAttachment and HasAttachments read two separate ordinals. They can disagree, and
      ''' neither is computed from the other.
      ''' </summary>
      Public ReadOnly Property HasAttachment() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_HasAttachment)
        End Get
      End Property

      Public ReadOnly Property HasAttachments() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_HasAttachments)
        End Get
      End Property

      ''' <summary>
      ''' This flag is read straight from its own column. Nothing here cross-checks it against the
      ''' envelope status value below.
      ''' </summary>
      Public ReadOnly Property IsInProcessSigning() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_IsInProcessSigning)
        End Get
      End Property

      ''' <summary>
      ''' The value is returned as one packed Integer with no decoding. Callers who need a single
      ''' sub-status must test its bits themselves.
      ''' </summary>
      Public ReadOnly Property EnvelopesSubStatusesBitSum() As Integer
        Get
          Return GartaNiaDB.GetInteger(_EnvelopesSubStatusesBitSum)
        End Get
      End Property

      ''' <summary>
      ''' Unlike the other Integer properties, this one goes through a separate helper and passes -1
      ''' as its second argument. Code that consumes it should not assume it yields the same
      ''' missing-value result as GetInteger.
      ''' </summary>
      Public ReadOnly Property CertifiedBySigning() As Integer
        Get
          Return GartaNiaDB.GetIntegerButZeroNotConsiderAsNull(_CertifiedBySigning, -1)
        End Get
      End Property

      ''' <summary>
      ''' The return type is Date?, so a caller can test HasValue to tell an absent date apart. The
      ''' plain Date properties in the agenda wrappers cannot express absence in their type.
      ''' </summary>
      Public ReadOnly Property DateTaken() As Date?
        Get
          Return GartaNiaDB.GetDateTimeNullable(_DateTaken)
        End Get
      End Property

      Public ReadOnly Property OneDriveId() As String
        Get
          Return GartaNiaDB.GetString(_OneDriveId)
        End Get
      End Property

      ''' <summary>
      ''' The Integer from GetInteger is converted implicitly to DiscardingState, which Visual Basic
      ''' allows only with Option Strict Off. An integer that matches no enum member still converts
      ''' without error and passes through unchanged.
      ''' </summary>
      Public ReadOnly Property AutomaticDiscardingState() As DiscardingState
        Get
          Return GartaNiaDB.GetInteger(_AutomaticDiscardingState)
        End Get
      End Property
    End Class

#End Region

#Region "Agenda Items"

    ''' <summary>
    ''' Nested and Private, so only OrganizationHierachy can create it. Nothing is cached here
    ''' besides column positions, and every property calls into GartaNiaDB again on each access.
    ''' </summary>
    Private Class OrganizationHierachy_LoadAgendaItemsByMeeting
      Inherits Provider.StoredProcedureWrapperBase

      ''' <summary>
      ''' Each field stores the zero-based position of the like-named result column, not the
      ''' column's value. GetOrdinal fills them, and the properties hand them to GartaNiaDB on each
      ''' read.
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
      Private _PathToPreview As Integer
      Private _PathToThumbnail As Integer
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
      Private _CustomData As Integer
      Private _HasShortcut As Integer
      Private _TemplateId As Integer
      Private _PathToSlideShow As Integer
      Private _PermissionRootRecordId As Integer
      Private _PermissionRootTableId As Integer
      Private _PermissionsDisconnected As Integer
      Private _TemplateVersion As Integer
      Private _Length As Integer
      Private _IdentityValue As Integer
      Private _DocumentProjectNumber As Integer
      Private _DocumentProjectTitle As Integer
      Private _ArchivingAction As Integer
      Private _LetterMailingListId As Integer
      Private _PublicAccess As Integer
      Private _ShowIconInGreyTone As Integer
      Private _ShowConfidentialIcon As Integer
      Private _PACReferenceId As Integer

      ''' <summary>
      ''' These five ordinals cover agenda-item columns layered on top of the document columns
      ''' above. GetOrdinal looks them up as well, so the result set must contain them.
      ''' </summary>
      Private _AgendaItemId As Integer
      Private _Viewed As Integer
      Private _Attachments As Integer
      Private _Locked As Integer
      Private _ParentFileIsLocked As Integer

      ''' <summary>
      ''' The reader goes straight to the base constructor, and this class adds no setup of its own.
      ''' Its ordinal fields are filled only when GetOrdinal runs.
      ''' </summary>
      Public Sub New(ByVal dataReader As Microsoft.Data.SqlClient.SqlDataReader)
        MyBase.new(dataReader)
      End Sub

      ''' <summary>
      ''' The override is Protected, so it is called from within the wrapper hierarchy rather than
      ''' by users of this class. SqlDataReader.GetOrdinal throws IndexOutOfRangeException for a
      ''' name the result set lacks. Renaming or dropping any listed column in the procedure
      ''' therefore breaks the lookup as a whole, not just one property.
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
        ' Description is looked up here, between Summary and FileId, even though it is declared
        ' later. Lookups go by name, so the order of these assignments has no effect on the
        ' positions found.
        _Description = GartaNiaDB.SQLDataReader.GetOrdinal("Description")
        _FileId = GartaNiaDB.SQLDataReader.GetOrdinal("FileId")
        _Number = GartaNiaDB.SQLDataReader.GetOrdinal("Number")
        _MajorVersion = GartaNiaDB.SQLDataReader.GetOrdinal("MajorVersion")
        _MinorVersion = GartaNiaDB.SQLDataReader.GetOrdinal("MinorVersion")
        _Published = GartaNiaDB.SQLDataReader.GetOrdinal("Published")
        _PublishedBy = GartaNiaDB.SQLDataReader.GetOrdinal("PublishedBy")
        _PublishedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("PublishedBy_Name")
        _PathToPreview = GartaNiaDB.SQLDataReader.GetOrdinal("PathToPreview")
        _PathToThumbnail = GartaNiaDB.SQLDataReader.GetOrdinal("PathToThumbnail")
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
        _MailListId = GartaNiaDB.SQLDataReader.GetOrdinal("MailListId")
        _CheckOutDate = GartaNiaDB.SQLDataReader.GetOrdinal("CheckOutDate")
        _FileSize = GartaNiaDB.SQLDataReader.GetOrdinal("FileSize")
        _Type = GartaNiaDB.SQLDataReader.GetOrdinal("Type")
        _Status = GartaNiaDB.SQLDataReader.GetOrdinal("Status")
        _StatusName = GartaNiaDB.SQLDataReader.GetOrdinal("StatusName")
        _DocumentIsUsedAsLetterMergeSource = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentIsUsedAsLetterMergeSource")
        _OutlookItemKind = GartaNiaDB.SQLDataReader.GetOrdinal("OutlookItemKind")
        _CustomData = GartaNiaDB.SQLDataReader.GetOrdinal("CustomData")
        _HasShortcut = GartaNiaDB.SQLDataReader.GetOrdinal("HasShortcut")
        _TemplateId = GartaNiaDB.SQLDataReader.GetOrdinal("TemplateId")
        _PathToSlideShow = GartaNiaDB.SQLDataReader.GetOrdinal("PathToSlideShow")
        _PermissionRootRecordId = GartaNiaDB.SQLDataReader.GetOrdinal("PermissionRootRecordId")
        _PermissionRootTableId = GartaNiaDB.SQLDataReader.GetOrdinal("PermissionRootTableId")
        _PermissionsDisconnected = GartaNiaDB.SQLDataReader.GetOrdinal("PermissionsDisconnected")
        _TemplateVersion = GartaNiaDB.SQLDataReader.GetOrdinal("TemplateVersion")
        _Length = GartaNiaDB.SQLDataReader.GetOrdinal("Length")
        _IdentityValue = GartaNiaDB.SQLDataReader.GetOrdinal("IdentityValue")
        _DocumentProjectNumber = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentProjectNumber")
        _DocumentProjectTitle = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentProjectTitle")
        _ArchivingAction = GartaNiaDB.SQLDataReader.GetOrdinal("ArchivingAction")
        _LetterMailingListId = GartaNiaDB.SQLDataReader.GetOrdinal("LetterMailingListId")
        _PublicAccess = GartaNiaDB.SQLDataReader.GetOrdinal("PublicAccess")
        _ShowIconInGreyTone = GartaNiaDB.SQLDataReader.GetOrdinal("ShowIconInGreyTone")
        _ShowConfidentialIcon = GartaNiaDB.SQLDataReader.GetOrdinal("ShowConfidentialIcon")
        _PACReferenceId = GartaNiaDB.SQLDataReader.GetOrdinal("PACReferenceId")

        ' The agenda-specific names are resolved after the document names. Like every lookup
        ' above, they fail when the column is absent rather than leaving the field at 0.
        _AgendaItemId = GartaNiaDB.SQLDataReader.GetOrdinal("AgendaItemId")
        _Viewed = GartaNiaDB.SQLDataReader.GetOrdinal("Viewed")
        _Attachments = GartaNiaDB.SQLDataReader.GetOrdinal("Attachments")
        _Locked = GartaNiaDB.SQLDataReader.GetOrdinal("Locked")
        _ParentFileIsLocked = GartaNiaDB.SQLDataReader.GetOrdinal("ParentFileIsLocked")

      End Sub

      ''' <summary>
      ''' This is the document key for the row. AgendaItemId further down is a separate column, so
      ''' the two identify different things and are not interchangeable.
      ''' </summary>
      Public ReadOnly Property DocumentId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_DocumentId)
        End Get
      End Property

      Public ReadOnly Property RefNodeId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_RefNodeId)
        End Get
      End Property

      Public ReadOnly Property NodeType() As Integer
        Get
          Return GartaNiaDB.GetInteger(_NodeType)
        End Get
      End Property

      ''' <summary>
      ''' Text properties return whatever GartaNiaDB.GetString produces for the column. No trimming
      ''' or formatting is done in this wrapper.
      ''' </summary>
      Public ReadOnly Property Title() As String
        Get
          Return GartaNiaDB.GetString(_Title)
        End Get
      End Property

      ''' <summary>
      ''' CheckOutTo is an Integer key, while CheckOutDate is a separate Date column. The wrapper
      ''' does not link the two, so both must be read when checking out state.
      ''' </summary>
      Public ReadOnly Property CheckOutTo() As Integer
        Get
          Return GartaNiaDB.GetInteger(_CheckOutTo)
        End Get
      End Property

      Public ReadOnly Property Extension() As String
        Get
          Return GartaNiaDB.GetString(_Extension)
        End Get
      End Property

      ''' <summary>
      ''' The return type is a non-nullable Date, so the type itself cannot signal a missing value.
      ''' How a database null is handled is up to GartaNiaDB.GetDateTime.
      ''' </summary>
      Public ReadOnly Property Created() As Date
        Get
          Return GartaNiaDB.GetDateTime(_Created)
        End Get
      End Property

      ''' <summary>
      ''' CreatedBy is the numeric key and CreatedBy_Name is the display text, read from a separate
      ''' column. The name is not looked up from the key here.
      ''' </summary>
      Public ReadOnly Property CreatedBy() As Integer
        Get
          Return GartaNiaDB.GetInteger(_CreatedBy)
        End Get
      End Property

      Public ReadOnly Property CreatedBy_Name() As String
        Get
          Return GartaNiaDB.GetString(_CreatedBy_Name)
        End Get
      End Property

      Public ReadOnly Property LastEdited() As Date
        Get
          Return GartaNiaDB.GetDateTime(_LastEdited)
        End Get
      End Property

      Public ReadOnly Property LastEditedBy() As Integer
        Get
          Return GartaNiaDB.GetInteger(_LastEditedBy)
        End Get
      End Property

      Public ReadOnly Property LastEditedBy_Name() As String
        Get
          Return GartaNiaDB.GetString(_LastEditedBy_Name)
        End Get
      End Property

      Public ReadOnly Property Summary() As String
        Get
          Return GartaNiaDB.GetString(_Summary)
        End Get
      End Property

      Public ReadOnly Property FileId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_FileId)
        End Get
      End Property

      ''' <summary>
      ''' Number is read as a String even though the name suggests a number. Sorting or arithmetic
      ''' on it needs a conversion by the caller.
      ''' </summary>
      Public ReadOnly Property Number() As String
        Get
          Return GartaNiaDB.GetString(_Number)
        End Get
      End Property

      ''' <summary>
      ''' The major and minor parts come from separate columns and are never combined here. A
      ''' version shown as 2.3 arrives as MajorVersion 2 and MinorVersion 3.
      ''' </summary>
      Public ReadOnly Property MajorVersion() As Integer
        Get
          Return GartaNiaDB.GetInteger(_MajorVersion)
        End Get
      End Property

      Public ReadOnly Property MinorVersion() As Integer
        Get
          Return GartaNiaDB.GetInteger(_MinorVersion)
        End Get
      End Property

      ''' <summary>
      ''' Published, PublishedBy and PublishedBy_Name are read independently. A row can supply any
      ''' mix of them, and this class does not check that they agree.
      ''' </summary>
      Public ReadOnly Property Published() As Date
        Get
          Return GartaNiaDB.GetDateTime(_Published)
        End Get
      End Property

      Public ReadOnly Property PublishedBy() As Integer
        Get
          Return GartaNiaDB.GetInteger(_PublishedBy)
        End Get
      End Property

      Public ReadOnly Property PublishedBy_Name() As String
        Get
          Return GartaNiaDB.GetString(_PublishedBy_Name)
        End Get
      End Property

      Public ReadOnly Property PathToPreview() As String
        Get
          Return GartaNiaDB.GetString(_PathToPreview)
        End Get
      End Property

      Public ReadOnly Property PathToThumbnail() As String
        Get
          Return GartaNiaDB.GetString(_PathToThumbnail)
        End Get
      End Property

      ''' <summary>
      ''' ImageSize is returned as text, not as numeric dimensions. Any parsing into width and
      ''' height belongs to the caller.
      ''' </summary>
      Public ReadOnly Property ImageSize() As String
        Get
          Return GartaNiaDB.GetString(_ImageSize)
        End Get
      End Property

      ''' <summary>
      ''' Boolean columns such as this one are converted by GartaNiaDB.GetBoolean. The wrapper
      ''' applies no default of its own on top of that call.
      ''' </summary>
      Public ReadOnly Property Deleted() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_Deleted)
        End Get
      End Property

      Public ReadOnly Property ReadOnlyExtension() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_ReadOnlyExtension)
        End Get
      End Property

      Public ReadOnly Property TypeName() As String
        Get
          Return GartaNiaDB.GetString(_TypeName)
        End Get
      End Property

      Public ReadOnly Property HasNotes() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_HasNotes)
        End Get
      End Property

      ''' <summary>
      ''' Link and LinkType come from two columns. The Integer LinkType is returned raw, and nothing
      ''' in this class interprets it against Link.
      ''' </summary>
      Public ReadOnly Property Link() As String
        Get
          Return GartaNiaDB.GetString(_Link)
        End Get
      End Property

      Public ReadOnly Property LinkType() As Integer
        Get
          Return GartaNiaDB.GetInteger(_LinkType)
        End Get
      End Property

      Public ReadOnly Property DocumentTypeId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_DocumentTypeId)
        End Get
      End Property

      ''' <summary>
      ''' TasksCount is an Integer taken directly from the result set. The wrapper does not count or
      ''' query tasks itself.
      ''' </summary>
      Public ReadOnly Property TasksCount() As Integer
        Get
          Return GartaNiaDB.GetInteger(_TasksCount)
        End Get
      End Property

      Public ReadOnly Property FileStatus() As Integer
        Get
          Return GartaNiaDB.GetInteger(_FileStatus)
        End Get
      End Property

      Public ReadOnly Property Description() As String
        Get
          Return GartaNiaDB.GetString(_Description)
        End Get
      End Property

      Public ReadOnly Property MailListId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_MailListId)
        End Get
      End Property

      Public ReadOnly Property CheckOutDate() As Date
        Get
          Return GartaNiaDB.GetDateTime(_CheckOutDate)
        End Get
      End Property

      ''' <summary>
      ''' FileSize is a String, like Length and ImageSize. A numeric comparison such as "larger than
      ''' 1000" needs a conversion first.
      ''' </summary>
      Public ReadOnly Property FileSize() As String
        Get
          Return GartaNiaDB.GetString(_FileSize)
        End Get
      End Property

      ''' <summary>
      ''' Type and Status are raw Integer codes. StatusName is a separate text column, and no
      ''' mapping between a code and its name happens in this class.
      ''' </summary>
      Public ReadOnly Property Type() As Integer
        Get
          Return GartaNiaDB.GetInteger(_Type)
        End Get
      End Property

      Public ReadOnly Property Status() As Integer
        Get
          Return GartaNiaDB.GetInteger(_Status)
        End Get
      End Property

      Public ReadOnly Property StatusName() As String
        Get
          Return GartaNiaDB.GetString(_StatusName)
        End Get
      End Property

      Public ReadOnly Property DocumentIsUsedAsLetterMergeSource() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_DocumentIsUsedAsLetterMergeSource)
        End Get
      End Property

      Public ReadOnly Property OutlookItemKind() As Integer
        Get
          Return GartaNiaDB.GetInteger(_OutlookItemKind)
        End Get
      End Property

      ''' <summary>
      ''' CustomData is handed back as the raw string from the column. Any structure inside it is
      ''' parsed by whoever reads it.
      ''' </summary>
      Public ReadOnly Property CustomData() As String
        Get
          Return GartaNiaDB.GetString(_CustomData)
        End Get
      End Property

      Public ReadOnly Property HasShortcut() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_HasShortcut)
        End Get
      End Property

      Public ReadOnly Property TemplateId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_TemplateId)
        End Get
      End Property

      Public ReadOnly Property PathToSlideShow() As String
        Get
          Return GartaNiaDB.GetString(_PathToSlideShow)
        End Get
      End Property

      ''' <summary>
      ''' The permission root is identified by two Integers, a record id and a table id. Both are
      ''' needed together, since either one alone does not single out a record.
      ''' </summary>
      Public ReadOnly Property PermissionRootRecordId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_PermissionRootRecordId)
        End Get
      End Property

      Public ReadOnly Property PermissionRootTableId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_PermissionRootTableId)
        End Get
      End Property

      Public ReadOnly Property PermissionsDisconnected() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_PermissionsDisconnected)
        End Get
      End Property

      ''' <summary>
      ''' TemplateVersion is text, while TemplateId is an Integer. A version string is not split
      ''' into the major and minor parts used above.
      ''' </summary>
      Public ReadOnly Property TemplateVersion() As String
        Get
          Return GartaNiaDB.GetString(_TemplateVersion)
        End Get
      End Property

      ''' <summary>
      ''' Locked appears among the template and length properties rather than with the agenda fields
      ''' where its ordinal is declared. It still reads the ordinal resolved by name in GetOrdinal.
      ''' </summary>
      Public ReadOnly Property Locked() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_Locked)
        End Get
      End Property

      ''' <summary>
      ''' Length and IdentityValue are exposed as Strings. Callers that expect numbers must convert
      ''' and handle text that does not parse.
      ''' </summary>
      Public ReadOnly Property Length() As String
        Get
          Return GartaNiaDB.GetString(_Length)
        End Get
      End Property

      Public ReadOnly Property IdentityValue() As String
        Get
          Return GartaNiaDB.GetString(_IdentityValue)
        End Get
      End Property

      ''' <summary>
      ''' The project number and project title are separate text columns. As with Number, the
      ''' project number stays a String.
      ''' </summary>
      Public ReadOnly Property DocumentProjectNumber() As String
        Get
          Return GartaNiaDB.GetString(_DocumentProjectNumber)
        End Get
      End Property

      Public ReadOnly Property DocumentProjectTitle() As String
        Get
          Return GartaNiaDB.GetString(_DocumentProjectTitle)
        End Get
      End Property

      Public ReadOnly Property ArchivingAction() As Integer
        Get
          Return GartaNiaDB.GetInteger(_ArchivingAction)
        End Get
      End Property

      Public ReadOnly Property LetterMailingListId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_LetterMailingListId)
        End Get
      End Property

      ''' <summary>
      ''' PublicAccess is an Integer rather than a Boolean, so it can carry more than two states. It
      ''' is returned without interpretation.
      ''' </summary>
      Public ReadOnly Property PublicAccess() As Integer
        Get
          Return GartaNiaDB.GetInteger(_PublicAccess)
        End Get
      End Property

      ''' <summary>
      ''' The two icon flags are plain Booleans from the result set. Any display rule built on them
      ''' is applied by the consumer, not by this wrapper.
      ''' </summary>
      Public ReadOnly Property ShowIconInGreyTone() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_ShowIconInGreyTone)
        End Get
      End Property

      Public ReadOnly Property ShowConfidentialIcon() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_ShowConfidentialIcon)
        End Get
      End Property

      Public ReadOnly Property PACReferenceId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_PACReferenceId)
        End Get
      End Property

      ''' <summary>
      ''' The agenda item key sits alongside DocumentId. A single row carries both the document and
      ''' the agenda item it belongs to.
      ''' </summary>
      Public ReadOnly Property AgendaItemId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_AgendaItemId)
        End Get
      End Property

      ''' <summary>
      ''' Viewed is read per row from the procedure's output. The wrapper itself keeps no record of
      ''' what has been seen.
      ''' </summary>
      Public ReadOnly Property Viewed() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_Viewed)
        End Get
      End Property

      ''' <summary>
      ''' Here Attachments is an Integer read from its own column. The documents wrapper instead
      ''' exposes Boolean HasAttachment and HasAttachments.
      ''' </summary>
      Public ReadOnly Property Attachments() As Integer
        Get
          Return GartaNiaDB.GetInteger(_Attachments)
        End Get
      End Property

      ''' <summary>
      ''' This lock flag is read independently of Locked. A row can report the parent file locked
      ''' while the item itself is not, or the other way round.
      ''' </summary>
      Public ReadOnly Property ParentFileIsLocked() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_ParentFileIsLocked)
        End Get
      End Property

    End Class

    Partial Private Class OrganizationHierachy_LoadAgendaItemsByParent
      Inherits Provider.StoredProcedureWrapperBase

      ''' <summary>
      ''' These fields hold column positions, as in the by-meeting wrapper. They are separate
      ''' fields, so the two classes resolve and keep their ordinals independently, even when
      ''' reading the same column names.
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
      Private _PathToPreview As Integer
      Private _PathToThumbnail As Integer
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
      Private _CustomData As Integer
      Private _HasShortcut As Integer
      Private _TemplateId As Integer
      Private _PathToSlideShow As Integer
      Private _PermissionRootRecordId As Integer
      Private _PermissionRootTableId As Integer
      Private _PermissionsDisconnected As Integer
      Private _TemplateVersion As Integer
      Private _Length As Integer
      Private _IdentityValue As Integer
      Private _DocumentProjectNumber As Integer
      Private _DocumentProjectTitle As Integer
      Private _ArchivingAction As Integer
      Private _LetterMailingListId As Integer
      Private _PublicAccess As Integer
      Private _ShowIconInGreyTone As Integer
      Private _ShowConfidentialIcon As Integer
      Private _PACReferenceId As Integer

      ''' <summary>
      ''' The five agenda-column ordinals are resolved here too. The procedure behind this wrapper
      ''' must therefore return AgendaItemId, Viewed, Attachments, Locked and ParentFileIsLocked, or
      ''' the lookup throws.
      ''' </summary>
      Private _AgendaItemId As Integer
      Private _Viewed As Integer
      Private _Attachments As Integer
      Private _Locked As Integer
      Private _ParentFileIsLocked As Integer

      ''' <summary>
      ''' The reader is passed unchanged to the base class. This wrapper has no parameters or setup
      ''' that would differ from the by-meeting one.
      ''' </summary>
      Public Sub New(ByVal dataReader As Microsoft.Data.SqlClient.SqlDataReader)
        MyBase.new(dataReader)
      End Sub

      ''' <summary>
      ''' The name list matches the by-meeting override, except that Description is looked up after
      ''' FileStatus here. Because GetOrdinal resolves by name, that difference does not change any
      ''' stored position.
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
        _PathToPreview = GartaNiaDB.SQLDataReader.GetOrdinal("PathToPreview")
        _PathToThumbnail = GartaNiaDB.SQLDataReader.GetOrdinal("PathToThumbnail")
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
        _CustomData = GartaNiaDB.SQLDataReader.GetOrdinal("CustomData")
        _HasShortcut = GartaNiaDB.SQLDataReader.GetOrdinal("HasShortcut")
        _TemplateId = GartaNiaDB.SQLDataReader.GetOrdinal("TemplateId")
        _PathToSlideShow = GartaNiaDB.SQLDataReader.GetOrdinal("PathToSlideShow")
        _PermissionRootRecordId = GartaNiaDB.SQLDataReader.GetOrdinal("PermissionRootRecordId")
        _PermissionRootTableId = GartaNiaDB.SQLDataReader.GetOrdinal("PermissionRootTableId")
        _PermissionsDisconnected = GartaNiaDB.SQLDataReader.GetOrdinal("PermissionsDisconnected")
        _TemplateVersion = GartaNiaDB.SQLDataReader.GetOrdinal("TemplateVersion")
        _Length = GartaNiaDB.SQLDataReader.GetOrdinal("Length")
        _IdentityValue = GartaNiaDB.SQLDataReader.GetOrdinal("IdentityValue")
        _DocumentProjectNumber = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentProjectNumber")
        _DocumentProjectTitle = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentProjectTitle")
        _ArchivingAction = GartaNiaDB.SQLDataReader.GetOrdinal("ArchivingAction")
        _LetterMailingListId = GartaNiaDB.SQLDataReader.GetOrdinal("LetterMailingListId")
        _PublicAccess = GartaNiaDB.SQLDataReader.GetOrdinal("PublicAccess")
        _ShowIconInGreyTone = GartaNiaDB.SQLDataReader.GetOrdinal("ShowIconInGreyTone")
        _ShowConfidentialIcon = GartaNiaDB.SQLDataReader.GetOrdinal("ShowConfidentialIcon")
        _PACReferenceId = GartaNiaDB.SQLDataReader.GetOrdinal("PACReferenceId")

        ' A missing agenda column makes SqlDataReader.GetOrdinal throw IndexOutOfRangeException.
        ' The whole wrapper then fails, not just one property.
        _AgendaItemId = GartaNiaDB.SQLDataReader.GetOrdinal("AgendaItemId")
        _Viewed = GartaNiaDB.SQLDataReader.GetOrdinal("Viewed")
        _Attachments = GartaNiaDB.SQLDataReader.GetOrdinal("Attachments")
        _Locked = GartaNiaDB.SQLDataReader.GetOrdinal("Locked")
        _ParentFileIsLocked = GartaNiaDB.SQLDataReader.GetOrdinal("ParentFileIsLocked")

      End Sub

      ''' <summary>
      ''' Each getter passes its ordinal to GartaNiaDB on every access, so reading the same property
      ''' twice on one row repeats the conversion.
      ''' </summary>
      Public ReadOnly Property DocumentId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_DocumentId)
        End Get
      End Property

      Public ReadOnly Property RefNodeId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_RefNodeId)
        End Get
      End Property

      Public ReadOnly Property NodeType() As Integer
        Get
          Return GartaNiaDB.GetInteger(_NodeType)
        End Get
      End Property

      Public ReadOnly Property Title() As String
        Get
          Return GartaNiaDB.GetString(_Title)
        End Get
      End Property

      Public ReadOnly Property CheckOutTo() As Integer
        Get
          Return GartaNiaDB.GetInteger(_CheckOutTo)
        End Get
      End Property

      Public ReadOnly Property Extension() As String
        Get
          Return GartaNiaDB.GetString(_Extension)
        End Get
      End Property

      ''' <summary>
      ''' Created, LastEdited, Published and CheckOutDate are non-nullable Date values here. How a
      ''' null column is mapped is left to GartaNiaDB.GetDateTime.
      ''' </summary>
      Public ReadOnly Property Created() As Date
        Get
          Return GartaNiaDB.GetDateTime(_Created)
        End Get
      End Property

      Public ReadOnly Property CreatedBy() As Integer
        Get
          Return GartaNiaDB.GetInteger(_CreatedBy)
        End Get
      End Property

      Public ReadOnly Property CreatedBy_Name() As String
        Get
          Return GartaNiaDB.GetString(_CreatedBy_Name)
        End Get
      End Property

      Public ReadOnly Property LastEdited() As Date
        Get
          Return GartaNiaDB.GetDateTime(_LastEdited)
        End Get
      End Property

      Public ReadOnly Property LastEditedBy() As Integer
        Get
          Return GartaNiaDB.GetInteger(_LastEditedBy)
        End Get
      End Property

      Public ReadOnly Property LastEditedBy_Name() As String
        Get
          Return GartaNiaDB.GetString(_LastEditedBy_Name)
        End Get
      End Property

      Public ReadOnly Property Summary() As String
        Get
          Return GartaNiaDB.GetString(_Summary)
        End Get
      End Property

      Public ReadOnly Property FileId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_FileId)
        End Get
      End Property

      ''' <summary>
      ''' Number stays a String, as in the by-meeting wrapper. Code that switches between the two
      ''' wrappers sees the same types for shared properties.
      ''' </summary>
      Public ReadOnly Property Number() As String
        Get
          Return GartaNiaDB.GetString(_Number)
        End Get
      End Property

      Public ReadOnly Property MajorVersion() As Integer
        Get
          Return GartaNiaDB.GetInteger(_MajorVersion)
        End Get
      End Property

      Public ReadOnly Property MinorVersion() As Integer
        Get
          Return GartaNiaDB.GetInteger(_MinorVersion)
        End Get
      End Property

      Public ReadOnly Property Published() As Date
        Get
          Return GartaNiaDB.GetDateTime(_Published)
        End Get
      End Property

      Public ReadOnly Property PublishedBy() As Integer
        Get
          Return GartaNiaDB.GetInteger(_PublishedBy)
        End Get
      End Property

      Public ReadOnly Property PublishedBy_Name() As String
        Get
          Return GartaNiaDB.GetString(_PublishedBy_Name)
        End Get
      End Property

      Public ReadOnly Property PathToPreview() As String
        Get
          Return GartaNiaDB.GetString(_PathToPreview)
        End Get
      End Property

      Public ReadOnly Property PathToThumbnail() As String
        Get
          Return GartaNiaDB.GetString(_PathToThumbnail)
        End Get
      End Property

      ''' <summary>
      ''' ImageSize and FileSize are text in both agenda wrappers. Any numeric handling must be
      ''' added by the caller.
      ''' </summary>
      Public ReadOnly Property ImageSize() As String
        Get
          Return GartaNiaDB.GetString(_ImageSize)
        End Get
      End Property

      Public ReadOnly Property Deleted() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_Deleted)
        End Get
      End Property

      Public ReadOnly Property ReadOnlyExtension() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_ReadOnlyExtension)
        End Get
      End Property

      Public ReadOnly Property TypeName() As String
        Get
          Return GartaNiaDB.GetString(_TypeName)
        End Get
      End Property

      Public ReadOnly Property HasNotes() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_HasNotes)
        End Get
      End Property

      Public ReadOnly Property Link() As String
        Get
          Return GartaNiaDB.GetString(_Link)
        End Get
      End Property

      Public ReadOnly Property LinkType() As Integer
        Get
          Return GartaNiaDB.GetInteger(_LinkType)
        End Get
      End Property

      Public ReadOnly Property DocumentTypeId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_DocumentTypeId)
        End Get
      End Property

      Public ReadOnly Property TasksCount() As Integer
        Get
          Return GartaNiaDB.GetInteger(_TasksCount)
        End Get
      End Property

      Public ReadOnly Property FileStatus() As Integer
        Get
          Return GartaNiaDB.GetInteger(_FileStatus)
        End Get
      End Property

      Public ReadOnly Property Description() As String
        Get
          Return GartaNiaDB.GetString(_Description)
        End Get
      End Property

      Public ReadOnly Property MailListId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_MailListId)
        End Get
      End Property

      Public ReadOnly Property CheckOutDate() As Date
        Get
          Return GartaNiaDB.GetDateTime(_CheckOutDate)
        End Get
      End Property

      Public ReadOnly Property FileSize() As String
        Get
          Return GartaNiaDB.GetString(_FileSize)
        End Get
      End Property

      ''' <summary>
      ''' Type, Status and StatusName are read from three columns. The code and its text are not
      ''' reconciled in this class.
      ''' </summary>
      Public ReadOnly Property Type() As Integer
        Get
          Return GartaNiaDB.GetInteger(_Type)
        End Get
      End Property

      Public ReadOnly Property Status() As Integer
        Get
          Return GartaNiaDB.GetInteger(_Status)
        End Get
      End Property

      Public ReadOnly Property StatusName() As String
        Get
          Return GartaNiaDB.GetString(_StatusName)
        End Get
      End Property

      Public ReadOnly Property DocumentIsUsedAsLetterMergeSource() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_DocumentIsUsedAsLetterMergeSource)
        End Get
      End Property

      Public ReadOnly Property OutlookItemKind() As Integer
        Get
          Return GartaNiaDB.GetInteger(_OutlookItemKind)
        End Get
      End Property

      Public ReadOnly Property CustomData() As String
        Get
          Return GartaNiaDB.GetString(_CustomData)
        End Get
      End Property

      Public ReadOnly Property HasShortcut() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_HasShortcut)
        End Get
      End Property

      Public ReadOnly Property TemplateId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_TemplateId)
        End Get
      End Property

      Public ReadOnly Property PathToSlideShow() As String
        Get
          Return GartaNiaDB.GetString(_PathToSlideShow)
        End Get
      End Property

      ''' <summary>
      ''' The permission root record and table ids must be read together to identify the root.
      ''' Neither one is checked against the other here.
      ''' </summary>
      Public ReadOnly Property PermissionRootRecordId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_PermissionRootRecordId)
        End Get
      End Property

      Public ReadOnly Property PermissionRootTableId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_PermissionRootTableId)
        End Get
      End Property

      Public ReadOnly Property PermissionsDisconnected() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_PermissionsDisconnected)
        End Get
      End Property

      ''' <summary>
      ''' TemplateVersion is returned as a String, independent of the Integer TemplateId above.
      ''' </summary>
      Public ReadOnly Property TemplateVersion() As String
        Get
          Return GartaNiaDB.GetString(_TemplateVersion)
        End Get
      End Property

    End Class

#End Region

  End Class

End Namespace

' Turns the rows of stored-procedure result sets into typed, read-only properties for the
' database-backed Document provider. Each nested wrapper takes a SqlDataReader and passes it to
' Provider.StoredProcedureWrapperBase. Its GetOrdinal override finds each needed column by name
' and stores that column's position in a private Integer field. Each property getter then reads
' the current row at the stored position through a GartaNiaDB helper that matches the column's
' type. The wrappers hold positions, never values, so the same instance serves every row as the
' caller advances the reader. Positions must be resolved before any property is read.
Imports GartaNia.CommonClasses.DataTransferObjects
Imports Microsoft.Data.SqlClient
Imports System.Text

Namespace Model.Providers.Database
  Partial Public Class Document
    Inherits Model.Providers.Document

#Region "internal classes"
    ''' <summary>
    ''' Wraps a result set from which only the EntryId column is read. It holds no row data itself:
    ''' each read goes to whatever row the shared reader is on, so the value changes as the caller
    ''' advances it.
    ''' </summary>
    Private Class Document_LoadUserEntryIds
      Inherits Provider.StoredProcedureWrapperBase

      ''' <summary>
      ''' Only forwards the reader to the base constructor. No column is resolved here, so _EntryId
      ''' keeps the Integer default of 0 until GetOrdinal assigns it.
      ''' </summary>
      Public Sub New(dataReader As SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      ''' <summary>
      ''' Finds the column by name, so its place in the result set may change without touching this
      ''' code. SqlDataReader.GetOrdinal throws IndexOutOfRangeException when no column has that
      ''' name, so a result set without EntryId fails here rather than at the first property read.
      ''' </summary>
      Protected Overrides Sub GetOrdinal()
        _EntryId = GartaNiaDB.SQLDataReader.GetOrdinal("EntryId")
      End Sub
      ''' <summary>
      ''' Holds the column position of EntryId in the result set, not the id itself. That is why it
      ''' is an Integer even though the property returns the value as a string.
      ''' </summary>
      Private _EntryId As Integer
      ''' <summary>
      ''' Returns the EntryId column of the current row as text through GartaNiaDB.GetString. For
      ''' example, if GetOrdinal found EntryId at position 0, every read is GetString(0) on the row
      ''' the reader is positioned at.
      ''' </summary>
      Public ReadOnly Property EntryId As String
        Get
          Return GartaNiaDB.GetString(_EntryId)
        End Get
      End Property

    End Class

    ''' <summary>
    ''' Wraps a wide document row. It covers node placement, file and check-out state, authorship
    ''' and edit stamps, publishing, deletion, permissions, merge settings, identity, public access
    ''' and signing columns, each exposed as a typed read-only property over the current row.
    ''' </summary>
    Private Class Document_LoadByOneDriveIds
      Inherits Provider.StoredProcedureWrapperBase

      ''' <summary>
      ''' Like the other wrappers, only hands the reader to the base. All of the ordinal fields
      ''' below stay 0 until GetOrdinal runs.
      ''' </summary>
      Public Sub New(dataReader As SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      ''' <summary>
      ''' Resolves every column name to its position once, so each later property read is only an
      ''' indexed lookup. Matching is by name, so the order of lines here need not follow the field
      ''' declarations or the result set. For example, if the procedure returns DocumentId first and
      ''' RefNodeId second, _DocumentId becomes 0 and _RefNodeId 1; if a new column is added in
      ''' front, they become 1 and 2 and reads still reach the right data. Any name the result set
      ''' lacks makes GetOrdinal throw, and the assignments after it do not run.
      ''' </summary>
      Protected Overrides Sub GetOrdinal()
        _DocumentId = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentId")
        _RefNodeId = GartaNiaDB.SQLDataReader.GetOrdinal("RefNodeId")
        _NodeType = GartaNiaDB.SQLDataReader.GetOrdinal("NodeType")
        _FileId = GartaNiaDB.SQLDataReader.GetOrdinal("FileId")
        _Title = GartaNiaDB.SQLDataReader.GetOrdinal("Title")
        ' GUID is resolved like the other columns, but its property reads it differently from the
        ' rest, without a typed helper.
        _GUID = GartaNiaDB.SQLDataReader.GetOrdinal("GUID")
        _CheckOutPath = GartaNiaDB.SQLDataReader.GetOrdinal("CheckOutPath")
        _CheckOutTo = GartaNiaDB.SQLDataReader.GetOrdinal("CheckOutTo")
        _DocumentStoreId = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentStoreId")
        _Deleted = GartaNiaDB.SQLDataReader.GetOrdinal("Deleted")
        _Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
        _Extension = GartaNiaDB.SQLDataReader.GetOrdinal("Extension")
        _DocumentTypeId = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentTypeId")
        _CustomData = GartaNiaDB.SQLDataReader.GetOrdinal("CustomData")
        _Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
        _CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
        _CreatedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy_Name")
        _LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("LastEdited")
        _LastEditedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy")
        _LastEditedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy_Name")
        _Type = GartaNiaDB.SQLDataReader.GetOrdinal("Type")
        _TemplateId = GartaNiaDB.SQLDataReader.GetOrdinal("TemplateId")
        _Summary = GartaNiaDB.SQLDataReader.GetOrdinal("Summary")
        _Number = GartaNiaDB.SQLDataReader.GetOrdinal("Number")
        _Published = GartaNiaDB.SQLDataReader.GetOrdinal("Published")
        _PublishedBy = GartaNiaDB.SQLDataReader.GetOrdinal("PublishedBy")
        _PublishedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("PublishedBy_Name")
        _Status = GartaNiaDB.SQLDataReader.GetOrdinal("Status")
        _Link = GartaNiaDB.SQLDataReader.GetOrdinal("Link")
        _LinkType = GartaNiaDB.SQLDataReader.GetOrdinal("LinkType")
        _PermissionRootRecordId = GartaNiaDB.SQLDataReader.GetOrdinal("PermissionRootRecordId")
        _PermissionRootTableId = GartaNiaDB.SQLDataReader.GetOrdinal("PermissionRootTableId")
        _PermissionsDisconnected = GartaNiaDB.SQLDataReader.GetOrdinal("PermissionsDisconnected")
        _DeletedRefNodeId = GartaNiaDB.SQLDataReader.GetOrdinal("DeletedRefNodeId")
        _DeletedNodeType = GartaNiaDB.SQLDataReader.GetOrdinal("DeletedNodeType")
        _DeletedDate = GartaNiaDB.SQLDataReader.GetOrdinal("DeletedDate")
        _DeletedBy = GartaNiaDB.SQLDataReader.GetOrdinal("DeletedBy")
        ' The three Properties_ columns are resolved separately from LastEdited, LastEditedBy and
        ' LastEditedBy_Name. Each stamp is therefore read from its own column, independently of
        ' the other.
        _Properties_LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("Properties_LastEdited")
        _Properties_LastEditedBy = GartaNiaDB.SQLDataReader.GetOrdinal("Properties_LastEditedBy")
        _Properties_LastEditedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("Properties_LastEditedBy_Name")
        _MailListId = GartaNiaDB.SQLDataReader.GetOrdinal("MailListId")
        _Description = GartaNiaDB.SQLDataReader.GetOrdinal("Description")
        _DefaultNameFormat = GartaNiaDB.SQLDataReader.GetOrdinal("DefaultNameFormat")
        _DisableMerge = GartaNiaDB.SQLDataReader.GetOrdinal("DisableMerge")
        _ExternalPublishSitePath = GartaNiaDB.SQLDataReader.GetOrdinal("ExternalPublishSitePath")
        _CheckOutDate = GartaNiaDB.SQLDataReader.GetOrdinal("CheckOutDate")
        _LetterMailingListId = GartaNiaDB.SQLDataReader.GetOrdinal("LetterMailingListId")
        _CurrencyId = GartaNiaDB.SQLDataReader.GetOrdinal("CurrencyId")
        _OutlookItemKind = GartaNiaDB.SQLDataReader.GetOrdinal("OutlookItemKind")
        _HasShortcut = GartaNiaDB.SQLDataReader.GetOrdinal("HasShortcut")
        _ArchivingAction = GartaNiaDB.SQLDataReader.GetOrdinal("ArchivingAction")
        _DeliveryType = GartaNiaDB.SQLDataReader.GetOrdinal("DeliveryType")
        _TemplateVersion = GartaNiaDB.SQLDataReader.GetOrdinal("TemplateVersion")
        _Confidential = GartaNiaDB.SQLDataReader.GetOrdinal("Confidential")
        _IdentityType = GartaNiaDB.SQLDataReader.GetOrdinal("IdentityType")
        _IdentityValue = GartaNiaDB.SQLDataReader.GetOrdinal("IdentityValue")
        _IsDailyMail = GartaNiaDB.SQLDataReader.GetOrdinal("IsDailyMail")
        _IdentityContactId = GartaNiaDB.SQLDataReader.GetOrdinal("IdentityContactId")
        _DocumentDirection = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentDirection")
        _PublicAccess = GartaNiaDB.SQLDataReader.GetOrdinal("PublicAccess")
        _UseAsSource = GartaNiaDB.SQLDataReader.GetOrdinal("UseAsSource")
        _PACReferenceId = GartaNiaDB.SQLDataReader.GetOrdinal("PACReferenceId")
        _PublicAccessStatus = GartaNiaDB.SQLDataReader.GetOrdinal("PublicAccessStatus")
        _AgendaItemId = GartaNiaDB.SQLDataReader.GetOrdinal("AgendaItemId")
        _IsWriteProtected = GartaNiaDB.SQLDataReader.GetOrdinal("IsWriteProtected")
        _Locked = GartaNiaDB.SQLDataReader.GetOrdinal("Locked")
        _PhraseMergeType = GartaNiaDB.SQLDataReader.GetOrdinal("PhraseMergeType")
        _PhraseMergeCustomFieldId = GartaNiaDB.SQLDataReader.GetOrdinal("PhraseMergeCustomFieldId")
        _HasAttachment = GartaNiaDB.SQLDataReader.GetOrdinal("HasAttachment")
        _SigningRoleTypeId = GartaNiaDB.SQLDataReader.GetOrdinal("SigningRoleTypeId")
        _PhraseMergePostAlias = GartaNiaDB.SQLDataReader.GetOrdinal("PhraseMergePostAlias")
        ' The column name here ends in ValueString, but the property that reads this position is
        ' PhraseMergeCustomFieldString. When tracing the column, search by this name rather than
        ' by the property's.
        _PhraseMergeCustomFieldValueString = GartaNiaDB.SQLDataReader.GetOrdinal("PhraseMergeCustomFieldValueString")
        _IsPDFProtected = GartaNiaDB.SQLDataReader.GetOrdinal("IsPDFProtected")
        _SkipRequestSigningForm = GartaNiaDB.SQLDataReader.GetOrdinal("SkipRequestSigningForm")
        _SkipSigningMarkerEditor = GartaNiaDB.SQLDataReader.GetOrdinal("SkipSigningMarkerEditor")
        _SigningMessageId = GartaNiaDB.SQLDataReader.GetOrdinal("SigningMessageId")
        _IsInProcessSigning = GartaNiaDB.SQLDataReader.GetOrdinal("IsInProcessSigning")
        ' DateTaken is the one column in this wrapper whose property returns a nullable date.
        _DateTaken = GartaNiaDB.SQLDataReader.GetOrdinal("DateTaken")
      End Sub

      ''' <summary>
      ''' Each field below holds a column position within the result set, never a column value.
      ''' Until GetOrdinal assigns them they are all 0, and a property read at that point would
      ''' return data from column 0, whatever that column happens to be.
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
      Private _CustomData As Integer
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
      Private _Published As Integer
      Private _PublishedBy As Integer
      Private _PublishedBy_Name As Integer
      Private _Status As Integer
      Private _Link As Integer
      Private _LinkType As Integer
      Private _PermissionRootRecordId As Integer
      Private _PermissionRootTableId As Integer
      Private _PermissionsDisconnected As Integer
      Private _DeletedRefNodeId As Integer
      Private _DeletedNodeType As Integer
      Private _DeletedDate As Integer
      Private _DeletedBy As Integer
      Private _Properties_LastEdited As Integer
      Private _Properties_LastEditedBy As Integer
      Private _Properties_LastEditedBy_Name As Integer
      Private _MailListId As Integer
      Private _Description As Integer
      Private _DefaultNameFormat As Integer
      Private _DisableMerge As Integer
      Private _ExternalPublishSitePath As Integer
      Private _CheckOutDate As Integer
      Private _LetterMailingListId As Integer
      Private _CurrencyId As Integer
      ''' <summary>
      ''' Declared in a different place than its GetOrdinal assignment. Only the name-based
      ''' assignment decides its value, so reordering these declarations changes nothing.
      ''' </summary>
      Private _IsPDFProtected As Integer
      Private _OutlookItemKind As Integer
      Private _HasShortcut As Integer
      Private _ArchivingAction As Integer
      Private _DeliveryType As Integer
      Private _TemplateVersion As Integer
      Private _Confidential As Integer
      Private _IdentityType As Integer
      Private _IdentityValue As Integer
      Private _IsDailyMail As Integer
      Private _IdentityContactId As Integer
      Private _DocumentDirection As Integer
      Private _PublicAccess As Integer
      Private _UseAsSource As Integer
      Private _PACReferenceId As Integer
      Private _PublicAccessStatus As Integer
      Private _AgendaItemId As Integer
      Private _IsWriteProtected As Integer
      Private _Locked As Integer
      Private _PhraseMergeType As Integer
      Private _PhraseMergeCustomFieldId As Integer
      Private _PhraseMergePostAlias As Integer
      Private _PhraseMergeCustomFieldValueString As Integer
      Private _HasAttachment As Integer
      Private _SigningRoleTypeId As Integer
      Private _SkipRequestSigningForm As Integer
      Private _SkipSigningMarkerEditor As Integer
      Private _SigningMessageId As Integer
      Private _IsInProcessSigning As Integer
      Private _DateTaken As Integer

      ''' <summary>
      ''' Reads DocumentId from the current row as an Integer through GartaNiaDB.GetInteger. Every
      ''' getter below follows the same pattern: one ordinal field paired with a helper chosen by
      ''' the column's type (GetInteger, GetString, GetBoolean, GetDateTime). A property's result
      ''' type must therefore agree with the helper it calls.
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

      Public ReadOnly Property FileId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_FileId)
        End Get
      End Property

      ''' <summary>
      ''' Title goes through GetString. How a database NULL comes back is decided by that helper,
      ''' not by this getter.
      ''' </summary>
      Public ReadOnly Property Title() As String
        Get
          Return GartaNiaDB.GetString(_Title)
        End Get
      End Property

      ''' <summary>
      ''' Unlike every other getter here, this one reads the reader's Item indexer and calls
      ''' ToString on the object it returns. The result is the textual form of whatever type the
      ''' column holds: for a Guid value that is the 36-character hyphenated form, and for DBNull it
      ''' is an empty string.
      ''' </summary>
      Public ReadOnly Property GUID() As String
        Get
          Return GartaNiaDB.SQLDataReader.Item(_GUID).ToString
        End Get
      End Property

      Public ReadOnly Property CheckOutPath() As String
        Get
          Return GartaNiaDB.GetString(_CheckOutPath)
        End Get
      End Property

      Public ReadOnly Property CheckOutTo() As Integer
        Get
          Return GartaNiaDB.GetInteger(_CheckOutTo)
        End Get
      End Property

      Public ReadOnly Property DocumentStoreId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_DocumentStoreId)
        End Get
      End Property

      ''' <summary>
      ''' Flag columns such as Deleted go through GetBoolean and come back as a plain Boolean, so
      ''' this getter gives no separate signal for a NULL flag.
      ''' </summary>
      Public ReadOnly Property Deleted() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_Deleted)
        End Get
      End Property

      Public ReadOnly Property Name() As String
        Get
          Return GartaNiaDB.GetString(_Name)
        End Get
      End Property

      Public ReadOnly Property Extension() As String
        Get
          Return GartaNiaDB.GetString(_Extension)
        End Get
      End Property

      Public ReadOnly Property DocumentTypeId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_DocumentTypeId)
        End Get
      End Property

      Public ReadOnly Property CustomData() As String
        Get
          Return GartaNiaDB.GetString(_CustomData)
        End Get
      End Property

      ''' <summary>
      ''' Created and the other Date-typed getters return a non-nullable Date. Unlike DateTaken,
      ''' they cannot pass an absent value to the caller as Nothing.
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

      ''' <summary>
      ''' Type is exposed as a raw Integer. No mapping to an enumeration or name happens here, so
      ''' callers interpret the code.
      ''' </summary>
      Public ReadOnly Property Type() As Integer
        Get
          Return GartaNiaDB.GetInteger(_Type)
        End Get
      End Property

      Public ReadOnly Property TemplateId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_TemplateId)
        End Get
      End Property

      Public ReadOnly Property Summary() As String
        Get
          Return GartaNiaDB.GetString(_Summary)
        End Get
      End Property

      Public ReadOnly Property Number() As String
        Get
          Return GartaNiaDB.GetString(_Number)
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

      Public ReadOnly Property Status() As Integer
        Get
          Return GartaNiaDB.GetInteger(_Status)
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

      ''' <summary>
      ''' PermissionsDisconnected is read alongside PermissionRootRecordId and
      ''' PermissionRootTableId, but nothing in this wrapper relates the flag to those two ids.
      ''' </summary>
      Public ReadOnly Property PermissionsDisconnected() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_PermissionsDisconnected)
        End Get
      End Property

      Public ReadOnly Property DeletedRefNodeId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_DeletedRefNodeId)
        End Get
      End Property

      Public ReadOnly Property DeletedNodeType() As Integer
        Get
          Return GartaNiaDB.GetInteger(_DeletedNodeType)
        End Get
      End Property

      ''' <summary>
      ''' DeletedDate returns a plain Date. Any NULL in this column is handled inside GetDateTime,
      ''' not here.
      ''' </summary>
      Public ReadOnly Property DeletedDate() As Date
        Get
          Return GartaNiaDB.GetDateTime(_DeletedDate)
        End Get
      End Property

      Public ReadOnly Property DeletedBy() As Integer
        Get
          Return GartaNiaDB.GetInteger(_DeletedBy)
        End Get
      End Property

      Public ReadOnly Property Properties_LastEdited() As Date
        Get
          Return GartaNiaDB.GetDateTime(_Properties_LastEdited)
        End Get
      End Property

      Public ReadOnly Property Properties_LastEditedBy() As Integer
        Get
          Return GartaNiaDB.GetInteger(_Properties_LastEditedBy)
        End Get
      End Property

      Public ReadOnly Property Properties_LastEditedBy_Name() As String
        Get
          Return GartaNiaDB.GetString(_Properties_LastEditedBy_Name)
        End Get
      End Property

      Public ReadOnly Property MailListId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_MailListId)
        End Get
      End Property

      Public ReadOnly Property Description() As String
        Get
          Return GartaNiaDB.GetString(_Description)
        End Get
      End Property

      Public ReadOnly Property DefaultNameFormat() As String
        Get
          Return GartaNiaDB.GetString(_DefaultNameFormat)
        End Get
      End Property

      Public ReadOnly Property DisableMerge() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_DisableMerge)
        End Get
      End Property

      Public ReadOnly Property ExternalPublishSitePath() As String
        Get
          Return GartaNiaDB.GetString(_ExternalPublishSitePath)
        End Get
      End Property

      Public ReadOnly Property CheckOutDate() As Date
        Get
          Return GartaNiaDB.GetDateTime(_CheckOutDate)
        End Get
      End Property

      Public ReadOnly Property LetterMailingListId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_LetterMailingListId)
        End Get
      End Property

      Public ReadOnly Property CurrencyId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_CurrencyId)
        End Get
      End Property

      Public ReadOnly Property OutlookItemKind() As Integer
        Get
          Return GartaNiaDB.GetInteger(_OutlookItemKind)
        End Get
      End Property

      Public ReadOnly Property HasShortcut() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_HasShortcut)
        End Get
      End Property

      Public ReadOnly Property ArchivingAction() As Integer
        Get
          Return GartaNiaDB.GetInteger(_ArchivingAction)
        End Get
      End Property

      Public ReadOnly Property DeliveryType() As Integer
        Get
          Return GartaNiaDB.GetInteger(_DeliveryType)
        End Get
      End Property

      ''' <summary>
      ''' TemplateVersion is read as a string rather than a number, so its value reaches callers
      ''' exactly as stored.
      ''' </summary>
      Public ReadOnly Property TemplateVersion() As String
        Get
          Return GartaNiaDB.GetString(_TemplateVersion)
        End Get
      End Property

      Public ReadOnly Property Confidential() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_Confidential)
        End Get
      End Property

      Public ReadOnly Property IdentityType() As Integer
        Get
          Return GartaNiaDB.GetInteger(_IdentityType)
        End Get
      End Property

      ''' <summary>
      ''' IdentityValue is text while IdentityType and IdentityContactId are Integers. The three are
      ''' separate columns and nothing here checks them against each other.
      ''' </summary>
      Public ReadOnly Property IdentityValue() As String
        Get
          Return GartaNiaDB.GetString(_IdentityValue)
        End Get
      End Property

      Public ReadOnly Property IsDailyMail() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_IsDailyMail)
        End Get
      End Property

      Public ReadOnly Property IdentityContactId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_IdentityContactId)
        End Get
      End Property

      Public ReadOnly Property DocumentDirection() As Integer
        Get
          Return GartaNiaDB.GetInteger(_DocumentDirection)
        End Get
      End Property

      Public ReadOnly Property PublicAccess() As Integer
        Get
          Return GartaNiaDB.GetInteger(_PublicAccess)
        End Get
      End Property

      Public ReadOnly Property UseAsSource() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_UseAsSource)
        End Get
      End Property

      Public ReadOnly Property PACReferenceId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_PACReferenceId)
        End Get
      End Property

      Public ReadOnly Property PublicAccessStatus() As Integer
        Get
          Return GartaNiaDB.GetInteger(_PublicAccessStatus)
        End Get
      End Property

      Public ReadOnly Property AgendaItemId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_AgendaItemId)
        End Get
      End Property

      Public ReadOnly Property IsWriteProtected() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_IsWriteProtected)
        End Get
      End Property

      Public ReadOnly Property Locked() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_Locked)
        End Get
      End Property

      Public ReadOnly Property PhraseMergeType() As Integer
        Get
          Return GartaNiaDB.GetInteger(_PhraseMergeType)
        End Get
      End Property

      Public ReadOnly Property PhraseMergeCustomFieldId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_PhraseMergeCustomFieldId)
        End Get
      End Property

      Public ReadOnly Property HasAttachment() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_HasAttachment)
        End Get
      End Property

      Public ReadOnly Property SigningRoleTypeId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_SigningRoleTypeId)
        End Get
      End Property

      Public ReadOnly Property PhraseMergePostAlias() As String
        Get
          Return GartaNiaDB.GetString(_PhraseMergePostAlias)
        End Get
      End Property

      ''' <summary>
      ''' Reads the position that GetOrdinal resolved under PhraseMergeCustomFieldValueString.
      ''' Renaming this property does not change which column is read; renaming the string in
      ''' GetOrdinal does.
      ''' </summary>
      Public ReadOnly Property PhraseMergeCustomFieldString() As String
        Get
          Return GartaNiaDB.GetString(_PhraseMergeCustomFieldValueString)
        End Get
      End Property

      Public ReadOnly Property IsPDFProtected() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_IsPDFProtected)
        End Get
      End Property

      Public ReadOnly Property SkipRequestSigningForm() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_SkipRequestSigningForm)
        End Get
      End Property

      Public ReadOnly Property SkipSigningMarkerEditor() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_SkipSigningMarkerEditor)
        End Get
      End Property

      Public ReadOnly Property SigningMessageId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_SigningMessageId)
        End Get
      End Property

      Public ReadOnly Property IsInProcessSigning() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_IsInProcessSigning)
        End Get
      End Property

      ''' <summary>
      ''' The only getter in the file whose result type is Date?, read through GetDateTimeNullable.
      ''' Callers must check HasValue before taking the value.
      ''' </summary>
      Public ReadOnly Property DateTaken() As Date?
        Get
          Return GartaNiaDB.GetDateTimeNullable(_DateTaken)
        End Get
      End Property

    End Class

    Partial Private Class Document_LoadDocumentListByDocumentIds
      Inherits Provider.StoredProcedureWrapperBase

      ''' <summary>
      ''' Begins the getters of a document-list row. They cover naming, authorship, publishing,
      ''' version numbers, preview, thumbnail and PDF paths, and teaser image data. Each reads the
      ''' ordinal held in its matching underscore field, which must already hold the column's
      ''' position before any getter is used.
      ''' </summary>
      Public ReadOnly Property Name() As String
        Get
          Return GartaNiaDB.GetString(_Name)
        End Get
      End Property

      Public ReadOnly Property Extension() As String
        Get
          Return GartaNiaDB.GetString(_Extension)
        End Get
      End Property

      Public ReadOnly Property DocumentTypeId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_DocumentTypeId)
        End Get
      End Property

      Public ReadOnly Property CustomData() As String
        Get
          Return GartaNiaDB.GetString(_CustomData)
        End Get
      End Property

      ''' <summary>
      ''' As in the wide row wrapper, Created and the other Date getters here return non-nullable
      ''' Date values through GetDateTime.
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

      Public ReadOnly Property Type() As Integer
        Get
          Return GartaNiaDB.GetInteger(_Type)
        End Get
      End Property

      Public ReadOnly Property TemplateId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_TemplateId)
        End Get
      End Property

      Public ReadOnly Property Summary() As String
        Get
          Return GartaNiaDB.GetString(_Summary)
        End Get
      End Property

      Public ReadOnly Property Number() As String
        Get
          Return GartaNiaDB.GetString(_Number)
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

      Public ReadOnly Property Properties_LastEdited() As Date
        Get
          Return GartaNiaDB.GetDateTime(_Properties_LastEdited)
        End Get
      End Property

      Public ReadOnly Property Properties_LastEditedBy() As Integer
        Get
          Return GartaNiaDB.GetInteger(_Properties_LastEditedBy)
        End Get
      End Property

      Public ReadOnly Property Properties_LastEditedBy_Name() As String
        Get
          Return GartaNiaDB.GetString(_Properties_LastEditedBy_Name)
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

      Public ReadOnly Property MailListId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_MailListId)
        End Get
      End Property

      ''' <summary>
      ''' FileStatus, MajorVersion and MinorVersion are exposed by this list wrapper but not by
      ''' Document_LoadByOneDriveIds. A caller switching between the two cannot rely on finding the
      ''' same properties in both.
      ''' </summary>
      Public ReadOnly Property FileStatus() As Integer
        Get
          Return GartaNiaDB.GetInteger(_FileStatus)
        End Get
      End Property

      ''' <summary>
      ''' Major and minor version arrive as two separate Integer columns. Combining them into one
      ''' version string is left to callers.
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

      Public ReadOnly Property LetterMailingListId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_LetterMailingListId)
        End Get
      End Property

      Public ReadOnly Property Description() As String
        Get
          Return GartaNiaDB.GetString(_Description)
        End Get
      End Property

      ''' <summary>
      ''' PathToPreview, PathToThumbnail, PathToPdf, PathToPdfA and Path are returned exactly as
      ''' stored. Nothing here checks that they exist or joins them with any root folder.
      ''' </summary>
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

      Public ReadOnly Property PathToPdf() As String
        Get
          Return GartaNiaDB.GetString(_PathToPdf)
        End Get
      End Property

      Public ReadOnly Property PathToPdfA() As String
        Get
          Return GartaNiaDB.GetString(_PathToPdfA)
        End Get
      End Property

      Public ReadOnly Property Path() As String
        Get
          Return GartaNiaDB.GetString(_Path)
        End Get
      End Property

      Public ReadOnly Property OutlookItemKind() As Integer
        Get
          Return GartaNiaDB.GetInteger(_OutlookItemKind)
        End Get
      End Property

      ''' <summary>
      ''' The three ActiveVersion columns are read independently. Nothing in this wrapper relates
      ''' them to MajorVersion or MinorVersion.
      ''' </summary>
      Public ReadOnly Property ActiveVersionTeaserImageDocumentId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_ActiveVersionTeaserImageDocumentId)
        End Get
      End Property

      Public ReadOnly Property ActiveVersionTeaserImageSize() As String
        Get
          Return GartaNiaDB.GetString(_ActiveVersionTeaserImageSize)
        End Get
      End Property

      Public ReadOnly Property ActiveVersionWebCommentText() As String
        Get
          Return GartaNiaDB.GetString(_ActiveVersionWebCommentText)
        End Get
      End Property

      ''' <summary>
      ''' ImageSize and ActiveVersionTeaserImageSize are both plain strings. Any parsing into width
      ''' and height happens outside this class.
      ''' </summary>
      Public ReadOnly Property ImageSize() As String
        Get
          Return GartaNiaDB.GetString(_ImageSize)
        End Get
      End Property

      ''' <summary>
      ''' Status is returned as a raw Integer, matching the Status getter of the wide row wrapper.
      ''' </summary>
      Public ReadOnly Property Status() As Integer
        Get
          Return GartaNiaDB.GetInteger(_Status)
        End Get
      End Property

    End Class

#End Region

#Region "SQL_GetDocumentsByCheckBox"

    Private Partial Class SQL_GetDocumentsByCheckBox
      Inherits Provider.StoredProcedureWrapperBase

      ''' <summary>
      ''' Wraps a result set that carries the common document columns plus EntryId and the
      ''' extraction and file-status columns. The constructor only forwards the reader to the base,
      ''' so every ordinal below stays 0 until GetOrdinal runs.
      ''' </summary>
      Public Sub New(dataReader As SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      ''' <summary>
      ''' Resolves 49 columns by name. This set differs from the wide row wrapper in both
      ''' directions: it adds EntryId, NeedImageExtraction, WaitsTextExtraction,
      ''' WaitsImageExtraction and FileStatus, but has none of the permission, identity,
      ''' public-access or signing columns. A result set shaped for either wrapper therefore makes
      ''' the other's GetOrdinal throw on the first missing name.
      ''' </summary>
      Protected Overrides Sub GetOrdinal()
        _DocumentId = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentId")
        _RefNodeId = GartaNiaDB.SQLDataReader.GetOrdinal("RefNodeId")
        _NodeType = GartaNiaDB.SQLDataReader.GetOrdinal("NodeType")
        _FileId = GartaNiaDB.SQLDataReader.GetOrdinal("FileId")
        _Title = GartaNiaDB.SQLDataReader.GetOrdinal("Title")
        _GUID = GartaNiaDB.SQLDataReader.GetOrdinal("GUID")
        _CheckOutPath = GartaNiaDB.SQLDataReader.GetOrdinal("CheckOutPath")
        _CheckOutTo = GartaNiaDB.SQLDataReader.GetOrdinal("CheckOutTo")
        _DocumentStoreId = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentStoreId")
        _Deleted = GartaNiaDB.SQLDataReader.GetOrdinal("Deleted")
        _Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
        _Extension = GartaNiaDB.SQLDataReader.GetOrdinal("Extension")
        _DocumentTypeId = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentTypeId")
        _CustomData = GartaNiaDB.SQLDataReader.GetOrdinal("CustomData")
        _Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
        _CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
        _CreatedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy_Name")
        _LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("LastEdited")
        _LastEditedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy")
        _LastEditedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy_Name")
        _Type = GartaNiaDB.SQLDataReader.GetOrdinal("Type")
        _TemplateId = GartaNiaDB.SQLDataReader.GetOrdinal("TemplateId")
        _Summary = GartaNiaDB.SQLDataReader.GetOrdinal("Summary")
        _Number = GartaNiaDB.SQLDataReader.GetOrdinal("Number")
        _Published = GartaNiaDB.SQLDataReader.GetOrdinal("Published")
        _PublishedBy = GartaNiaDB.SQLDataReader.GetOrdinal("PublishedBy")
        _PublishedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("PublishedBy_Name")
        _DeletedRefNodeId = GartaNiaDB.SQLDataReader.GetOrdinal("DeletedRefNodeId")
        _DeletedNodeType = GartaNiaDB.SQLDataReader.GetOrdinal("DeletedNodeType")
        _Status = GartaNiaDB.SQLDataReader.GetOrdinal("Status")
        _DeletedDate = GartaNiaDB.SQLDataReader.GetOrdinal("DeletedDate")
        _DeletedBy = GartaNiaDB.SQLDataReader.GetOrdinal("DeletedBy")
        ' EntryId is resolved here as in Document_LoadUserEntryIds, so each row of this result set
        ' carries the entry id together with the document columns.
        _EntryId = GartaNiaDB.SQLDataReader.GetOrdinal("EntryId")
        _Properties_LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("Properties_LastEdited")
        _Properties_LastEditedBy = GartaNiaDB.SQLDataReader.GetOrdinal("Properties_LastEditedBy")
        _Properties_LastEditedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("Properties_LastEditedBy_Name")
        _Link = GartaNiaDB.SQLDataReader.GetOrdinal("Link")
        _LinkType = GartaNiaDB.SQLDataReader.GetOrdinal("LinkType")
        _MailListId = GartaNiaDB.SQLDataReader.GetOrdinal("MailListId")
        _Description = GartaNiaDB.SQLDataReader.GetOrdinal("Description")
        _DefaultNameFormat = GartaNiaDB.SQLDataReader.GetOrdinal("DefaultNameFormat")
        _DisableMerge = GartaNiaDB.SQLDataReader.GetOrdinal("DisableMerge")
        _ExternalPublishSitePath = GartaNiaDB.SQLDataReader.GetOrdinal("ExternalPublishSitePath")
        _CheckOutDate = GartaNiaDB.SQLDataReader.GetOrdinal("CheckOutDate")
        ' NeedImageExtraction and the two Waits columns sit between ordinary columns. Their place
        ' in this list has no effect, since each is matched by name.
        _NeedImageExtraction = GartaNiaDB.SQLDataReader.GetOrdinal("NeedImageExtraction")
        _LetterMailingListId = GartaNiaDB.SQLDataReader.GetOrdinal("LetterMailingListId")
        _WaitsTextExtraction = GartaNiaDB.SQLDataReader.GetOrdinal("WaitsTextExtraction")
        _WaitsImageExtraction = GartaNiaDB.SQLDataReader.GetOrdinal("WaitsImageExtraction")
        ' FileStatus is resolved last. If any earlier name is absent, GetOrdinal throws before
        ' reaching this line and _FileStatus keeps its default of 0.
        _FileStatus = GartaNiaDB.SQLDataReader.GetOrdinal("FileStatus")
      End Sub

      ''' <summary>
      ''' Positions, not values. A result set that returns these 49 columns in another order only
      ''' yields different numbers here, and reads through them stay correct.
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
      Private _CustomData As Integer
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
      Private _Published As Integer
      Private _PublishedBy As Integer
      Private _PublishedBy_Name As Integer
      Private _DeletedRefNodeId As Integer
      Private _DeletedNodeType As Integer
      Private _Status As Integer
      Private _DeletedDate As Integer
      Private _DeletedBy As Integer
      ''' <summary>
      ''' _EntryId here is an ordinal like the fields around it; the entry id value itself stays in
      ''' the reader's current row.
      ''' </summary>
      Private _EntryId As Integer
      Private _Properties_LastEdited As Integer
      Private _Properties_LastEditedBy As Integer
      Private _Properties_LastEditedBy_Name As Integer
      Private _Link As Integer
      Private _LinkType As Integer
      Private _MailListId As Integer
      Private _Description As Integer
      Private _DefaultNameFormat As Integer
      Private _DisableMerge As Integer
      Private _ExternalPublishSitePath As Integer
      Private _CheckOutDate As Integer
      Private _NeedImageExtraction As Integer
      Private _LetterMailingListId As Integer
      Private _WaitsTextExtraction As Integer
      Private _WaitsImageExtraction As Integer
      ''' <summary>
      ''' Holds the position of FileStatus, the last column resolved by this wrapper's GetOrdinal.
      ''' </summary>
      Private _FileStatus As Integer
    End Class
#End Region

  End Class
End Namespace

' Exposes the columns of stored-procedure result sets about documents as typed, read-only
' properties, through two nested classes of the Document provider that each hand a SqlDataReader
' to StoredProcedureWrapperBase. DocumentLoadById first resolves every column name to a position
' in its GetOrdinal override. After that, each property reads the current row by that position
' through a GartaNiaDB helper chosen by the property's type. Document_LoadAllMarkedOfflineInFile
' keeps its own, separate set of position fields for a smaller result set. The getters keep no
' copy of any value, so the reader must stay open and on the intended row while properties are
' read. Option Strict On requires each helper's result to convert to its property type without
' narrowing.
Option Strict On
Imports Microsoft.Data.SqlClient

Namespace Model.Providers.Database
Partial Public Class Document
    Inherits GartaNia.Fundamentals.Model.Providers.Document

#Region " DocumentLoadById "
    Partial Private Class DocumentLoadById
        Inherits Provider.StoredProcedureWrapperBase
        ''' <summary>
        ''' Wraps the single row returned when one document is loaded by id. The row joins document,
        ''' version, publishing, signing, deletion and archiving columns. Every property reads
        ''' through a column index set in GetOrdinal, so no property gives a meaningful value until
        ''' that method has run and the reader is on a row.
        ''' </summary>
        Public Sub New(ByVal dataReader As SqlDataReader)
            ' The reader goes to the base class unchanged, and this constructor stores nothing of
            ' its own. The getters reach a reader only through GartaNiaDB.SQLDataReader, so what
            ' they read depends on that object rather than on any field set here.
            MyBase.New(dataReader)
        End Sub

        ''' <summary>
        ''' Looks up each column by name once, so the getters below can read by index instead of by
        ''' name. The procedure may return its columns in any order, but it must return every name
        ''' listed here. SqlDataReader.GetOrdinal throws IndexOutOfRangeException for a name it
        ''' cannot find, and that fails the whole load even if no caller ever reads that property.
        ''' </summary>
        Protected Overrides Sub GetOrdinal()

            ' Each assignment stores a zero-based column position, not a value. If DocumentId is
            ' the first column the procedure selects, _DocumentId becomes 0, and the DocumentId
            ' property later reads column 0 of whatever row the reader is on at that moment.
            _DocumentId = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentId")
            _RefNodeId = GartaNiaDB.SQLDataReader.GetOrdinal("RefNodeId")
            _NodeType = GartaNiaDB.SQLDataReader.GetOrdinal("NodeType")
            ' The lookups are independent of one another, so their order here does not have to
            ' follow the procedure's select list. Moving or regrouping these lines changes
            ' nothing, as long as each field still receives the ordinal of the column its property
            ' is meant to read.
            _FileId = GartaNiaDB.SQLDataReader.GetOrdinal("FileId")
            _Title = GartaNiaDB.SQLDataReader.GetOrdinal("Title")
            _EmailTemplateSubject = GartaNiaDB.SQLDataReader.GetOrdinal("EmailTemplateSubject")
            _GUID = GartaNiaDB.SQLDataReader.GetOrdinal("GUID")
            ' CheckOutPath and CheckOutTo are resolved here, but CheckOutDate is resolved much
            ' further down. Related columns need not be adjacent in this list, and a change to
            ' check-out columns has to touch every place they appear.
            _CheckOutPath = GartaNiaDB.SQLDataReader.GetOrdinal("CheckOutPath")
            _CheckOutTo = GartaNiaDB.SQLDataReader.GetOrdinal("CheckOutTo")
            _DocumentStoreId = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentStoreId")
            _Deleted = GartaNiaDB.SQLDataReader.GetOrdinal("Deleted")
            _Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
            _Extension = GartaNiaDB.SQLDataReader.GetOrdinal("Extension")
            _DocumentTypeId = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentTypeId")
            _CustomData = GartaNiaDB.SQLDataReader.GetOrdinal("CustomData")
            ' Each ..._Name column is a separate lookup from its id column, so the procedure must
            ' return both. The same id-and-name pairing repeats for LastEditedBy, PublishedBy,
            ' vCreatedBy and Properties_LastEditedBy, and dropping either half of any pair fails
            ' the whole load.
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
            ' Published, PublishedBy and PublishedBy_Name form one more date, id and name triple.
            ' They are resolved here for every load, even for a row where the document has never
            ' been published.
            _Published = GartaNiaDB.SQLDataReader.GetOrdinal("Published")
            _PublishedBy = GartaNiaDB.SQLDataReader.GetOrdinal("PublishedBy")
            _PublishedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("PublishedBy_Name")
            _Responsible = GartaNiaDB.SQLDataReader.GetOrdinal("Responsible")
            _Status = GartaNiaDB.SQLDataReader.GetOrdinal("Status")
            _Link = GartaNiaDB.SQLDataReader.GetOrdinal("Link")
            _LinkType = GartaNiaDB.SQLDataReader.GetOrdinal("LinkType")
            ' The two permission-root values are resolved and exposed separately, and nothing in
            ' this class combines them. A caller that wants the pair must read both properties
            ' while the reader is still on the same row.
            _PermissionRootRecordId = GartaNiaDB.SQLDataReader.GetOrdinal("PermissionRootRecordId")
            _PermissionRootTableId = GartaNiaDB.SQLDataReader.GetOrdinal("PermissionRootTableId")
            _PermissionsDisconnected = GartaNiaDB.SQLDataReader.GetOrdinal("PermissionsDisconnected")
            _PathToPreview = GartaNiaDB.SQLDataReader.GetOrdinal("PathToPreview")
            _PathToThumbnail = GartaNiaDB.SQLDataReader.GetOrdinal("PathToThumbnail")
            _IsOffline = GartaNiaDB.SQLDataReader.GetOrdinal("IsOffline")
            ' From here the lookups cover version-level columns, which sit in the same row beside
            ' the document-level ones. DocumentVersionId and DocumentId are therefore both
            ' readable from one row without moving the reader.
            _DocumentVersionId = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentVersionId")
            _RefDocumentId = GartaNiaDB.SQLDataReader.GetOrdinal("RefDocumentId")
            _MajorVersion = GartaNiaDB.SQLDataReader.GetOrdinal("MajorVersion")
            _MinorVersion = GartaNiaDB.SQLDataReader.GetOrdinal("MinorVersion")
            _Active = GartaNiaDB.SQLDataReader.GetOrdinal("Active")
            _ActiveDraft = GartaNiaDB.SQLDataReader.GetOrdinal("ActiveDraft")
            _Path = GartaNiaDB.SQLDataReader.GetOrdinal("Path")
            ' vGUID, vDocumentStoreId, vCreated, vCreatedBy and vCreatedBy_Name are separate
            ' columns from GUID, DocumentStoreId, Created, CreatedBy and CreatedBy_Name. Each of
            ' these pairs must keep its own field, or one property will silently return the
            ' other's value.
            _vGUID = GartaNiaDB.SQLDataReader.GetOrdinal("vGUID")
            ' VersionDescription is a version-level column, so it is separate from the
            ' document-level Summary and Description columns resolved elsewhere in this list.
            _VersionDescription = GartaNiaDB.SQLDataReader.GetOrdinal("VersionDescription")
            _vDocumentStoreId = GartaNiaDB.SQLDataReader.GetOrdinal("vDocumentStoreId")
            _vCreated = GartaNiaDB.SQLDataReader.GetOrdinal("vCreated")
            _vCreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("vCreatedBy")
            _vCreatedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("vCreatedBy_Name")
            _DocumentData = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentData")
            ' The three index-error columns are resolved separately. The message, the last error
            ' time and the count can each be read on its own, and nothing here checks that they
            ' agree with one another.
            _IndexErrorMessage = GartaNiaDB.SQLDataReader.GetOrdinal("IndexErrorMessage")
            _IndexLastError = GartaNiaDB.SQLDataReader.GetOrdinal("IndexLastError")
            _IndexErrorCount = GartaNiaDB.SQLDataReader.GetOrdinal("IndexErrorCount")
            _FileSize = GartaNiaDB.SQLDataReader.GetOrdinal("FileSize")
            _HasHtmVersion = GartaNiaDB.SQLDataReader.GetOrdinal("HasHtmVersion")
            _HasPdfVersion = GartaNiaDB.SQLDataReader.GetOrdinal("HasPdfVersion")
            _HtmErrorMessage = GartaNiaDB.SQLDataReader.GetOrdinal("HtmErrorMessage")
            _ImageSize = GartaNiaDB.SQLDataReader.GetOrdinal("ImageSize")
            _PathToPdf = GartaNiaDB.SQLDataReader.GetOrdinal("PathToPdf")
            _PathToPdfA = GartaNiaDB.SQLDataReader.GetOrdinal("PathToPdfA")
            ' LatestActiveVersion_Approved is looked up in the same single row as the version
            ' columns above. It needs no second query or reader movement to read.
            _LatestActiveVersion_Approved = GartaNiaDB.SQLDataReader.GetOrdinal("LatestActiveVersion_Approved")
            _CertifiedBySigning = GartaNiaDB.SQLDataReader.GetOrdinal("CertifiedBySigning")
            _ReadOnlyExtension = GartaNiaDB.SQLDataReader.GetOrdinal("ReadOnlyExtension")
            ' The Deleted... lookups form a third family of look-alike columns. DeletedRefNodeId
            ' and DeletedNodeType are separate from RefNodeId and NodeType, and DeletedDate and
            ' DeletedBy are separate from the Deleted flag resolved earlier. Merging any of these
            ' fields would make two properties return the same column.
            _DeletedRefNodeId = GartaNiaDB.SQLDataReader.GetOrdinal("DeletedRefNodeId")
            _DeletedNodeType = GartaNiaDB.SQLDataReader.GetOrdinal("DeletedNodeType")
            _DeletedDate = GartaNiaDB.SQLDataReader.GetOrdinal("DeletedDate")
            _DeletedBy = GartaNiaDB.SQLDataReader.GetOrdinal("DeletedBy")
            ' Properties_LastEdited and its two companions are separate from LastEdited,
            ' LastEditedBy and LastEditedBy_Name. Each group keeps its own three fields.
            _Properties_LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("Properties_LastEdited")
            _Properties_LastEditedBy = GartaNiaDB.SQLDataReader.GetOrdinal("Properties_LastEditedBy")
            _Properties_LastEditedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("Properties_LastEditedBy_Name")
            _DocumentStoreName = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentStoreName")
            _MailListId = GartaNiaDB.SQLDataReader.GetOrdinal("MailListId")
            _FullOffline = GartaNiaDB.SQLDataReader.GetOrdinal("FullOffline")
            _FileStatus = GartaNiaDB.SQLDataReader.GetOrdinal("FileStatus")
            _Description = GartaNiaDB.SQLDataReader.GetOrdinal("Description")
            _DefaultNameFormat = GartaNiaDB.SQLDataReader.GetOrdinal("DefaultNameFormat")
            _DisableMerge = GartaNiaDB.SQLDataReader.GetOrdinal("DisableMerge")
            _DisabledMergeExtension = GartaNiaDB.SQLDataReader.GetOrdinal("DisabledMergeExtension")
            _ExternalPublishSitePath = GartaNiaDB.SQLDataReader.GetOrdinal("ExternalPublishSitePath")
            ' CheckOutDate is the third check-out column, resolved here apart from CheckOutPath
            ' and CheckOutTo above.
            _CheckOutDate = GartaNiaDB.SQLDataReader.GetOrdinal("CheckOutDate")
            _SubscriptionId = GartaNiaDB.SQLDataReader.GetOrdinal("SubscriptionId")
            _LetterMailingListId = GartaNiaDB.SQLDataReader.GetOrdinal("LetterMailingListId")
            _DocumentIsUsedAsLetterMergeSource = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentIsUsedAsLetterMergeSource")
            _CurrencyId = GartaNiaDB.SQLDataReader.GetOrdinal("CurrencyId")
            _NumberSeriesDisplayName = GartaNiaDB.SQLDataReader.GetOrdinal("NumberSeriesDisplayName")
            _CreationPath = GartaNiaDB.SQLDataReader.GetOrdinal("CreationPath")
            _OutlookItemKind = GartaNiaDB.SQLDataReader.GetOrdinal("OutlookItemKind")
            _HasShortcut = GartaNiaDB.SQLDataReader.GetOrdinal("HasShortcut")
            _HasNotes = GartaNiaDB.SQLDataReader.GetOrdinal("HasNotes")
            _ArchivingAction = GartaNiaDB.SQLDataReader.GetOrdinal("ArchivingAction")
            _AutomaticDiscardingState = GartaNiaDB.SQLDataReader.GetOrdinal("AutomaticDiscardingState")
            _DeliveryType = GartaNiaDB.SQLDataReader.GetOrdinal("DeliveryType")
            _TemplateVersion = GartaNiaDB.SQLDataReader.GetOrdinal("TemplateVersion")
            _CheckOutInWeb = GartaNiaDB.SQLDataReader.GetOrdinal("CheckOutInWeb")
            _Confidential = GartaNiaDB.SQLDataReader.GetOrdinal("Confidential")
            _IdentityType = GartaNiaDB.SQLDataReader.GetOrdinal("IdentityType")
            _IdentityValue = GartaNiaDB.SQLDataReader.GetOrdinal("IdentityValue")
            _IsDailyMail = GartaNiaDB.SQLDataReader.GetOrdinal("IsDailyMail")
            _IdentityContactId = GartaNiaDB.SQLDataReader.GetOrdinal("IdentityContactId")
            ' SqlServerUtcDate is resolved like any other column. The date comes from the
            ' procedure's result row, not from the local clock of the process reading it.
            _SqlServerUtcDate = GartaNiaDB.SQLDataReader.GetOrdinal("SqlServerUtcDate")
            ' This column name is in lower case. GetOrdinal tries a case-sensitive match first and
            ' then falls back to a case-insensitive one, so a change of case alone in the
            ' procedure does not break this lookup.
            _discussed = GartaNiaDB.SQLDataReader.GetOrdinal("discussed")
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
            _NearestOUName = GartaNiaDB.SQLDataReader.GetOrdinal("NearestOUName")
            ' The signing-related lookups begin here: SigningRoleTypeId, then the skip flags,
            ' SigningMessageId and IsInProcessSigning further down. CertifiedBySigning was
            ' resolved earlier and is read with a different helper.
            _SigningRoleTypeId = GartaNiaDB.SQLDataReader.GetOrdinal("SigningRoleTypeId")
            _PhraseMergePostAlias = GartaNiaDB.SQLDataReader.GetOrdinal("PhraseMergePostAlias")
            _PhraseMergeCustomFieldValueString = GartaNiaDB.SQLDataReader.GetOrdinal("PhraseMergeCustomFieldValueString")
            _IsPDFProtected = GartaNiaDB.SQLDataReader.GetOrdinal("IsPDFProtected")
            _SkipRequestSigningForm = GartaNiaDB.SQLDataReader.GetOrdinal("SkipRequestSigningForm")
            _SkipSigningMarkerEditor = GartaNiaDB.SQLDataReader.GetOrdinal("SkipSigningMarkerEditor")
            _ParentFileIsLocked = GartaNiaDB.SQLDataReader.GetOrdinal("ParentFileIsLocked")
            _SigningMessageId = GartaNiaDB.SQLDataReader.GetOrdinal("SigningMessageId")
            _IsInProcessSigning = GartaNiaDB.SQLDataReader.GetOrdinal("IsInProcessSigning")
            _DateTaken = GartaNiaDB.SQLDataReader.GetOrdinal("DateTaken")
            ' This is the last lookup. A new column needs both a lookup line in this method and a
            ' getter below that reads the same field. A getter whose field is never set here reads
            ' a position that no name lookup produced.
            _AutomaticDiscardingCodeId = GartaNiaDB.SQLDataReader.GetOrdinal("AutomaticDiscardingCodeId")
        End Sub

        ''' <summary>
        ''' Every Integer getter of this form leaves NULL handling and type conversion to
        ''' GartaNiaDB.GetInteger. This class adds no checks of its own, so a NULL column yields
        ''' whatever that helper returns for it.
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
        ''' String getters go through GetString, which decides whether a NULL becomes Nothing or
        ''' some other string. GUID and vGUID below bypass that helper and convert with ToString
        ''' instead.
        ''' </summary>
        Public ReadOnly Property Title() As String
            Get
                Return GartaNiaDB.GetString(_Title)
            End Get
        End Property
        Public ReadOnly Property EmailTemplateSubject() As String
            Get
                Return GartaNiaDB.GetString(_EmailTemplateSubject)
            End Get
        End Property
        ''' <summary>
        ''' This is read through the reader's indexer and ToString rather than GetString. A
        ''' uniqueidentifier column therefore comes back in its standard text form, and a NULL
        ''' column gives an empty string through DBNull.ToString, not Nothing.
        ''' </summary>
        Public ReadOnly Property GUID() As String
            Get
                ' Guid.ToString with no format gives 32 lowercase hex digits in 8-4-4-4-12 groups,
                ' 36 characters without braces. Comparing this value with an uppercase or braced
                ' GUID string therefore needs a case-insensitive comparison or parsing both sides.
                Return GartaNiaDB.SQLDataReader(_GUID).ToString
            End Get
        End Property
        Public ReadOnly Property CheckOutPath() As String
            Get
                Return GartaNiaDB.GetString(_CheckOutPath)
            End Get
        End Property
        ''' <summary>
        ''' CheckOutTo is returned as an Integer id. No matching _Name column is looked up for it,
        ''' unlike CreatedBy, LastEditedBy or PublishedBy.
        ''' </summary>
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
        ''' Boolean getters delegate to GetBoolean, so how a NULL flag maps to True or False is
        ''' decided in that helper, not here.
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
        ''' Created and the other plain DateTime getters return a value type. A caller cannot tell a
        ''' NULL column from a real date by testing for Nothing; among the dates, only DateTaken
        ''' allows that test.
        ''' </summary>
        Public ReadOnly Property Created() As DateTime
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
        Public ReadOnly Property LastEdited() As DateTime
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
        ''' <summary>
        ''' Number comes back as a String, so ordering by it compares text. For example, "10" sorts
        ''' before "9" because the character 1 precedes the character 9. Numeric order needs parsing
        ''' first.
        ''' </summary>
        Public ReadOnly Property Number() As String
            Get
                Return GartaNiaDB.GetString(_Number)
            End Get
        End Property
        Public ReadOnly Property Published() As DateTime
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
        Public ReadOnly Property Responsible() As Integer
            Get
                Return GartaNiaDB.GetInteger(_Responsible)
            End Get
        End Property
        ''' <summary>
        ''' Status is passed through as a raw Integer with no enum mapping here. Callers interpret
        ''' its codes themselves, and the same holds for LinkType, Type and NodeType.
        ''' </summary>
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
        Public ReadOnly Property PermissionsDisconnected() As Boolean
            Get
                Return GartaNiaDB.GetBoolean(_PermissionsDisconnected)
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
        ''' This is exposed as Integer, not Boolean, as FullOffline is. Callers compare it as a
        ''' number, so changing the type changes every comparison that uses it.
        ''' </summary>
        Public ReadOnly Property IsOffline() As Integer
            Get
                Return GartaNiaDB.GetInteger(_IsOffline)
            End Get
        End Property
        Public ReadOnly Property DocumentVersionId() As Integer
            Get
                Return GartaNiaDB.GetInteger(_DocumentVersionId)
            End Get
        End Property
        ''' <summary>
        ''' RefDocumentId is read from its own column and is not compared with DocumentId in this
        ''' class. If the two differ, both values reach the caller unchanged.
        ''' </summary>
        Public ReadOnly Property RefDocumentId() As Integer
            Get
                Return GartaNiaDB.GetInteger(_RefDocumentId)
            End Get
        End Property
        ''' <summary>
        ''' The version number arrives as two separate Integers, MajorVersion and MinorVersion. Any
        ''' combined version text has to be built by the caller from both properties read on the
        ''' same row.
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
        ''' Active and ActiveDraft are independent flags read from separate columns. Nothing here
        ''' prevents both, or neither, being True on the same row.
        ''' </summary>
        Public ReadOnly Property Active() As Boolean
            Get
                Return GartaNiaDB.GetBoolean(_Active)
            End Get
        End Property
        Public ReadOnly Property ActiveDraft() As Boolean
            Get
                Return GartaNiaDB.GetBoolean(_ActiveDraft)
            End Get
        End Property
        Public ReadOnly Property Path() As String
            Get
                Return GartaNiaDB.GetString(_Path)
            End Get
        End Property
        ''' <summary>
        ''' This uses the same indexer and ToString conversion as GUID, applied to the separate
        ''' vGUID column, so NULL again becomes an empty string.
        ''' </summary>
        Public ReadOnly Property vGUID() As String
            Get
                Return GartaNiaDB.SQLDataReader(_vGUID).ToString
            End Get
        End Property
        Public ReadOnly Property VersionDescription() As String
            Get
                Return GartaNiaDB.GetString(_VersionDescription)
            End Get
        End Property
        Public ReadOnly Property vDocumentStoreId() As Integer
            Get
                Return GartaNiaDB.GetInteger(_vDocumentStoreId)
            End Get
        End Property
        ''' <summary>
        ''' vCreated is the version-level creation date and Created the document-level one. Both
        ''' come from GetDateTime but from different ordinals, so they can hold different dates for
        ''' the same row.
        ''' </summary>
        Public ReadOnly Property vCreated() As DateTime
            Get
                Return GartaNiaDB.GetDateTime(_vCreated)
            End Get
        End Property
        Public ReadOnly Property vCreatedBy() As Integer
            Get
                Return GartaNiaDB.GetInteger(_vCreatedBy)
            End Get
        End Property
        Public ReadOnly Property vCreatedBy_Name() As String
            Get
                Return GartaNiaDB.GetString(_vCreatedBy_Name)
            End Get
        End Property
        Public ReadOnly Property DocumentData() As String
            Get
                Return GartaNiaDB.GetString(_DocumentData)
            End Get
        End Property
        Public ReadOnly Property IndexErrorMessage() As String
            Get
                Return GartaNiaDB.GetString(_IndexErrorMessage)
            End Get
        End Property
        ''' <summary>
        ''' IndexLastError is a plain DateTime like the other dates. A document with no recorded
        ''' error still returns a DateTime value here rather than Nothing.
        ''' </summary>
        Public ReadOnly Property IndexLastError() As DateTime
            Get
                Return GartaNiaDB.GetDateTime(_IndexLastError)
            End Get
        End Property
        Public ReadOnly Property IndexErrorCount() As Integer
            Get
                Return GartaNiaDB.GetInteger(_IndexErrorCount)
            End Get
        End Property
        ''' <summary>
        ''' This is the only Long property. A file larger than Integer.MaxValue (2,147,483,647
        ''' bytes, about 2 GB) still fits here, and narrowing it to Integer would overflow for such
        ''' files.
        ''' </summary>
        Public ReadOnly Property FileSize() As Long
            Get
                Return GartaNiaDB.GetLong(_FileSize)
            End Get
        End Property
        ''' <summary>
        ''' HasHtmVersion and HasPdfVersion are read independently of HtmErrorMessage, PathToPdf and
        ''' PathToPdfA. A flag and its path or message can disagree, and this class passes both
        ''' through unchanged.
        ''' </summary>
        Public ReadOnly Property HasHtmVersion() As Boolean
            Get
                Return GartaNiaDB.GetBoolean(_HasHtmVersion)
            End Get
        End Property
        Public ReadOnly Property HasPdfVersion() As Boolean
            Get
                Return GartaNiaDB.GetBoolean(_HasPdfVersion)
            End Get
        End Property
        Public ReadOnly Property HtmErrorMessage() As String
            Get
                Return GartaNiaDB.GetString(_HtmErrorMessage)
            End Get
        End Property
        ''' <summary>
        ''' ImageSize comes back as a String, not as numbers, so any arithmetic on it needs parsing
        ''' by the caller.
        ''' </summary>
        Public ReadOnly Property ImageSize() As String
            Get
                Return GartaNiaDB.GetString(_ImageSize)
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
        Public ReadOnly Property LatestActiveVersion_Approved() As Boolean
            Get
                Return GartaNiaDB.GetBoolean(_LatestActiveVersion_Approved)
            End Get
        End Property
        ''' <summary>
        ''' This is the only integer column not read with GetInteger. It goes through
        ''' GetIntegerButZeroNotConsiderAsNull with -1 as the second argument, so callers must not
        ''' assume it handles NULL and zero the way the other Integer properties do.
        ''' </summary>
        Public ReadOnly Property CertifiedBySigning() As Integer
            Get
                ' The -1 is passed as a literal in this getter and appears in no other property of
                ' this class. Changing it changes what every caller of CertifiedBySigning receives
                ' in whichever case the helper uses that argument for.
                Return GartaNiaDB.GetIntegerButZeroNotConsiderAsNull(_CertifiedBySigning, -1)
            End Get
        End Property
        Public ReadOnly Property ReadOnlyExtension() As Boolean
            Get
                Return GartaNiaDB.GetBoolean(_ReadOnlyExtension)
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
        ''' DeletedDate is a plain DateTime like Created, so a row that is not deleted still yields
        ''' a DateTime value here. Callers should check the Deleted flag rather than this date.
        ''' </summary>
        Public ReadOnly Property DeletedDate() As DateTime
            Get
                Return GartaNiaDB.GetDateTime(_DeletedDate)
            End Get
        End Property
        Public ReadOnly Property DeletedBy() As Integer
            Get
                Return GartaNiaDB.GetInteger(_DeletedBy)
            End Get
        End Property
        Public ReadOnly Property Properties_LastEdited() As DateTime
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
        Public ReadOnly Property DocumentStoreName() As String
            Get
                Return GartaNiaDB.GetString(_DocumentStoreName)
            End Get
        End Property
        Public ReadOnly Property MailListId() As Integer
            Get
                Return GartaNiaDB.GetInteger(_MailListId)
            End Get
        End Property
        ''' <summary>
        ''' Both offline values, this one and IsOffline, are read with GetInteger and exposed as
        ''' Integer. A caller testing either one uses a numeric comparison rather than True or
        ''' False.
        ''' </summary>
        Public ReadOnly Property FullOffline() As Integer
            Get
                Return GartaNiaDB.GetInteger(_FullOffline)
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
        Public ReadOnly Property DisabledMergeExtension() As Boolean
            Get
                Return GartaNiaDB.GetBoolean(_DisabledMergeExtension)
            End Get
        End Property
        Public ReadOnly Property ExternalPublishSitePath() As String
            Get
                Return GartaNiaDB.GetString(_ExternalPublishSitePath)
            End Get
        End Property
        Public ReadOnly Property CheckOutDate() As DateTime
            Get
                Return GartaNiaDB.GetDateTime(_CheckOutDate)
            End Get
        End Property
        Public ReadOnly Property SubscriptionId() As Integer
            Get
                Return GartaNiaDB.GetInteger(_SubscriptionId)
            End Get
        End Property
        Public ReadOnly Property LetterMailingListId() As Integer
            Get
                Return GartaNiaDB.GetInteger(_LetterMailingListId)
            End Get
        End Property
        ''' <summary>
        ''' DocumentIsUsedAsLetterMergeSource is exposed as Integer, not Boolean, even though the
        ''' other Is... and Has... values in this class are Boolean.
        ''' </summary>
        Public ReadOnly Property DocumentIsUsedAsLetterMergeSource() As Integer
            Get
                Return GartaNiaDB.GetInteger(_DocumentIsUsedAsLetterMergeSource)
            End Get
        End Property
        Public ReadOnly Property CurrencyId() As Integer
            Get
                Return GartaNiaDB.GetInteger(_CurrencyId)
            End Get
        End Property
        Public ReadOnly Property NumberSeriesDisplayName() As String
            Get
                Return GartaNiaDB.GetString(_NumberSeriesDisplayName)
            End Get
        End Property
        Public ReadOnly Property CreationPath() As String
            Get
                Return GartaNiaDB.GetString(_CreationPath)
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
        Public ReadOnly Property HasNotes() As Boolean
            Get
                Return GartaNiaDB.GetBoolean(_HasNotes)
            End Get
        End Property
        Public ReadOnly Property ArchivingAction() As Integer
            Get
                Return GartaNiaDB.GetInteger(_ArchivingAction)
            End Get
        End Property
        Public ReadOnly Property AutomaticDiscardingState() As Integer
            Get
                Return GartaNiaDB.GetInteger(_AutomaticDiscardingState)
            End Get
        End Property
        Public ReadOnly Property DeliveryType() As Integer
            Get
                Return GartaNiaDB.GetInteger(_DeliveryType)
            End Get
        End Property
        ''' <summary>
        ''' TemplateVersion is a String, while the document's own version comes from the two Integer
        ''' properties MajorVersion and MinorVersion. The two kinds of version cannot be compared
        ''' without conversion.
        ''' </summary>
        Public ReadOnly Property TemplateVersion() As String
            Get
                Return GartaNiaDB.GetString(_TemplateVersion)
            End Get
        End Property
        ''' <summary>
        ''' CheckOutInWeb is an Integer, so, like IsOffline and FullOffline, it is compared as a
        ''' number rather than tested as True or False.
        ''' </summary>
        Public ReadOnly Property CheckOutInWeb() As Integer
            Get
                Return GartaNiaDB.GetInteger(_CheckOutInWeb)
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
        ''' <summary>
        ''' The same GetDateTime helper serves this getter as every other plain date. No time-zone
        ''' conversion is applied in this class, so the value reaches callers exactly as the helper
        ''' produces it.
        ''' </summary>
        Public ReadOnly Property SqlServerUtcDate() As DateTime
            Get
                Return GartaNiaDB.GetDateTime(_SqlServerUtcDate)
            End Get
        End Property
        Public ReadOnly Property discussed() As Integer
            Get
                ' The property keeps the lowercase name of its column. Visual Basic identifiers
                ' are case-insensitive, so code written as Discussed still binds to this property.
                Return GartaNiaDB.GetInteger(_discussed)
            End Get
        End Property
        Public ReadOnly Property DocumentDirection() As Integer
            Get
                Return GartaNiaDB.GetInteger(_DocumentDirection)
            End Get
        End Property
        ''' <summary>
        ''' PublicAccess and PublicAccessStatus are separate Integer columns read independently. One
        ''' does not derive from the other in this class.
        ''' </summary>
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
        ''' <summary>
        ''' Locked, IsWriteProtected and ParentFileIsLocked are three separate columns, each read on
        ''' its own. This class does not combine them, so a caller that cares about more than one
        ''' must read each.
        ''' </summary>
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
        Public ReadOnly Property NearestOUName() As String
            Get
                Return GartaNiaDB.GetString(_NearestOUName)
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
        ''' The property name PhraseMergeCustomFieldString differs from its column,
        ''' PhraseMergeCustomFieldValueString, and its field. Renaming one side does not rename the
        ''' other, so any search for this value has to use both names.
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
        Public ReadOnly Property ParentFileIsLocked() As Boolean
            Get
                Return GartaNiaDB.GetBoolean(_ParentFileIsLocked)
            End Get
        End Property
        ''' <summary>
        ''' SigningMessageId is a plain GetInteger read. Its NULL handling is therefore not the same
        ''' as CertifiedBySigning's, even though both relate to signing.
        ''' </summary>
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
        ''' This is the only date returned as Nullable, so a NULL DateTaken reaches callers as
        ''' Nothing. The other DateTime properties come from GetDateTime as a plain DateTime, which
        ''' cannot be Nothing in the nullable sense.
        ''' </summary>
        Public ReadOnly Property DateTaken() As Nullable(Of DateTime)
            Get
                ' Test HasValue, or use Is Nothing, before reading .Value; .Value on an empty
                ' Nullable throws InvalidOperationException. In Visual Basic, DateTaken = Nothing
                ' on a Nullable yields Nothing, which an If treats as False, so that form never
                ' detects the empty case.
                Return GartaNiaDB.GetDateTimeNullable(_DateTaken)
            End Get
        End Property
        Public ReadOnly Property AutomaticDiscardingCodeId() As Integer
            Get
                ' AutomaticDiscardingCodeId is separate from AutomaticDiscardingState. Both are
                ' raw Integers, read from different ordinals.
                Return GartaNiaDB.GetInteger(_AutomaticDiscardingCodeId)
            End Get
        End Property
    End Class
#End Region

#Region "Document_LoadAllMarkedOfflineInFile"
    Partial Private Class Document_LoadAllMarkedOfflineInFile
        Inherits Provider.StoredProcedureWrapperBase
        ''' <summary>
        ''' Holds column indexes for the documents marked offline in one case file. Each field
        ''' stores the position of a column in the reader, not the column's value, which is why even
        ''' Title, Name and Path are Integer here. The column set is smaller than DocumentLoadById's
        ''' and adds IsLetterMergeSourceShortCut. Indexes found in one result set therefore cannot
        ''' be reused for the other.
        ''' </summary>
        Private _DocumentId As Integer
        ''' <summary>
        ''' These fields are declared without initializers, so every position starts at 0, a valid
        ''' ordinal that points at the first column. A read through a position that was never looked
        ''' up returns column 0's value instead of failing.
        ''' </summary>
        Private _RefNodeId As Integer
        Private _NodeType As Integer
        Private _FileId As Integer
        Private _Title As Integer
        Private _CheckOutPath As Integer
        Private _CheckOutTo As Integer
        Private _DocumentStoreId As Integer
        Private _Deleted As Integer
        Private _Name As Integer
        ''' <summary>
        ''' Only the LastEdited date is kept here, with no LastEditedBy or LastEditedBy_Name field.
        ''' This result set cannot say who made the last edit.
        ''' </summary>
        Private _LastEdited As Integer
        Private _Status As Integer
        Private _Number As Integer
        Private _Extension As Integer
        Private _IsOffline As Integer
        Private _DocumentVersionId As Integer
        Private _MajorVersion As Integer
        Private _MinorVersion As Integer
        Private _Active As Integer
        Private _ActiveDraft As Integer
        Private _Path As Integer
        Private _FullOffline As Integer
        Private _ReadOnlyExtension As Integer
        ''' <summary>
        ''' _vCreated and _vCreatedBy are the only version-creation positions here. This class has
        ''' no field for vCreatedBy_Name, vGUID or vDocumentStoreId.
        ''' </summary>
        Private _vCreated As Integer
        Private _vCreatedBy As Integer
        Private _Type As Integer
        Private _Link As Integer
        Private _LinkType As Integer
        Private _IsLetterMergeSourceShortCut As Integer
        Private _PermissionRootRecordId As Integer
        Private _PermissionRootTableId As Integer
        ''' <summary>
        ''' Locked and ParentFileIsLocked are both kept in this smaller set, so offline handling can
        ''' see the document's own lock and its parent file's lock separately.
        ''' </summary>
        Private _Locked As Integer
        Private _ParentFileIsLocked As Integer

        ''' <summary>
        ''' These fields are Private to this nested class. A field with the same name in
        ''' DocumentLoadById is a different variable, and assigning one never changes the other.
        ''' </summary>
        Public Sub New(ByVal dataReader As SqlDataReader)
            ' The reader is passed straight to StoredProcedureWrapperBase, and the constructor
            ' assigns none of the position fields above, so they hold 0 until something else sets
            ' them.
            MyBase.New(dataReader)
        End Sub

    End Class
#End Region

End Class
End Namespace

' Two nested wrappers expose the columns of a stored procedure's result set as typed, read-only
' properties of the Database Document provider. Each one overrides GetOrdinal to look up every
' column it needs by name on GartaNiaDB.SQLDataReader and store the zero-based position in an
' Integer field. Each property getter then hands that position to a typed GartaNiaDB helper, so
' reading a property reads the reader's current row at that moment. GetOrdinal therefore has to
' run against the same result set before any property is read, and rows change only as the reader
' is advanced. The first wrapper covers document, file, version, index, deletion and signing
' columns; the second covers a different set that adds PDF paths, permission root, shortcut and
' teaser image columns.
Option Strict On
Imports GartaNia.Fundamentals.Enums.Features
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Enums.Trail
Imports GartaNia.Fundamentals.Extensions
Imports GartaNia.Fundamentals.Model.Entities
Imports GartaNia.Fundamentals.Model.Entities.Interface

Namespace Model.Providers.Database
    Partial Public Class Document
        Inherits Providers.Document

        Partial Private Class Document_LoadListFromListId
            Inherits Provider.StoredProcedureWrapperBase

            'Document 
            Public ReadOnly Property DocumentId() As Integer
                Get
                    ' The getter keeps only the column position. The value is fetched through
                    ' GartaNiaDB each time the property is called, not when the row was first
                    ' reached. Copy values out before the reader moves on if they are needed
                    ' later.
                    Return GartaNiaDB.GetInteger(_DocumentId)
                End Get
            End Property

            ''' <summary>
            ''' Returned as a plain count. HasAttachment further down comes from its own column, so
            ''' nothing here keeps the count and the flag consistent; a caller that uses both must
            ''' reconcile them itself.
            ''' </summary>
            Public ReadOnly Property AttachmentCount() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_AttachmentCount)
                End Get
            End Property

            ''' <summary>
            ''' RefNodeId and NodeType are separate integer columns read independently; the wrapper
            ''' does not check one against the other, so each comes back exactly as the current row
            ''' holds it.
            ''' </summary>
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

            'File 
            Public ReadOnly Property FileId() As Integer
                Get
                    ' FileId has its own ordinal beside DocumentId, so both ids come from the same
                    ' row without either being derived from the other.
                    Return GartaNiaDB.GetInteger(_FileId)
                End Get
            End Property

            Public ReadOnly Property Title() As String
                Get
                    ' Text columns go through GetString with no trimming or length check in the
                    ' getter, so the result is whatever that helper returns for the current row.
                    Return GartaNiaDB.GetString(_Title)
                End Get
            End Property

            Public ReadOnly Property GUID() As String
                Get
                    ' Read through the reader's indexer and ToString instead of a GartaNiaDB typed
                    ' getter, so the column is formatted as text whatever its SQL type. For a
                    ' uniqueidentifier this gives the 36-character form: 32 hex digits in groups
                    ' of 8-4-4-4-12, joined by hyphens. The indexer reads the row the reader is
                    ' currently on, so a successful Read must come first; SqlDataReader throws
                    ' InvalidOperationException when there is no current row.
                    Return GartaNiaDB.SQLDataReader.Item(_GUID).ToString()
                End Get
            End Property

            Public ReadOnly Property CheckOutPath() As String
                Get
                    ' The path is text while CheckOutTo below is an integer column; each has its
                    ' own ordinal, and neither getter reads the other.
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
                    ' DocumentStoreId here and vDocumentStoreId further down are different columns
                    ' with different ordinals, so one row can give two different store ids.
                    Return GartaNiaDB.GetInteger(_DocumentStoreId)
                End Get
            End Property

            Public ReadOnly Property Deleted() As Boolean
                Get
                    ' Boolean columns use GetBoolean; IsOffline further down is returned as an
                    ' Integer instead, so it is compared with numbers rather than True or False.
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
                    ' Returned as stored, through GetString; no case folding or dot handling
                    ' happens in the getter, so comparisons against it must match the form the
                    ' database holds.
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

            Public ReadOnly Property Created() As Date
                Get
                    ' The property type is Date, not Date?, so a call either returns a value or
                    ' throws; any mapping of a NULL column to a Date happens inside GetDateTime,
                    ' not here.
                    Return GartaNiaDB.GetDateTime(_Created)
                End Get
            End Property

            Public ReadOnly Property CreatedBy() As Integer
                Get
                    ' User columns come in pairs: CreatedBy is the integer and CreatedBy_Name the
                    ' matching text column. Each has its own ordinal, and nothing here joins the
                    ' name to the id; both are taken as the procedure supplies them.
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
                    ' LastEdited and Properties_LastEdited further down are distinct columns with
                    ' their own ordinals; the wrapper does not pick the later of the two, it
                    ' returns each as stored.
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

            Public ReadOnly Property Locked() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_Locked)
                End Get
            End Property

            Public ReadOnly Property Type() As Integer
                Get
                    ' Returned as a raw Integer with no enum conversion, unlike
                    ' PermissionRootTableId in the second wrapper, which is cast to TableId.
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
                    ' Number is read as text through GetString, so leading zeros or separators
                    ' stay as the database holds them and are never parsed here.
                    Return GartaNiaDB.GetString(_Number)
                End Get
            End Property

            Public ReadOnly Property Published() As Date
                Get
                    ' Published, PublishedBy and PublishedBy_Name follow the same pattern as
                    ' Created: a Date, the user integer and the user text, each from its own
                    ' column.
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
                    ' Responsible is an integer with no matching _Name column in this wrapper,
                    ' unlike CreatedBy, LastEditedBy and PublishedBy.
                    Return GartaNiaDB.GetInteger(_Responsible)
                End Get
            End Property

            Public ReadOnly Property Status() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_Status)
                End Get
            End Property

            Public ReadOnly Property Link() As String
                Get
                    ' Link is text and LinkType an integer; LinkType is returned unconverted, so
                    ' its meaning is whatever the caller maps it to.
                    Return GartaNiaDB.GetString(_Link)
                End Get
            End Property

            Public ReadOnly Property LinkType() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_LinkType)
                End Get
            End Property

            Public ReadOnly Property IsOffline() As Integer
                Get
                    ' Returned as Integer, not Boolean, though the name reads like a flag; under
                    ' Option Strict On it cannot be used directly as an If condition, so a test
                    ' such as IsOffline <> 0 is needed.
                    Return GartaNiaDB.GetInteger(_IsOffline)
                End Get
            End Property

            Public ReadOnly Property DocumentVersionId() As Integer
                Get
                    ' The columns from DocumentVersionId down to vCreatedBy_Name include
                    ' v-prefixed ones with their own ordinals, so vGUID, vCreated and vCreatedBy
                    ' can differ from GUID, Created and CreatedBy on the same row.
                    Return GartaNiaDB.GetInteger(_DocumentVersionId)
                End Get
            End Property

            Public ReadOnly Property RefDocumentId() As Integer
                Get
                    ' RefDocumentId is a separate column from DocumentId and is returned as is;
                    ' the getter does not compare the two.
                    Return GartaNiaDB.GetInteger(_RefDocumentId)
                End Get
            End Property

            Public ReadOnly Property MajorVersion() As Integer
                Get
                    ' MajorVersion and MinorVersion are two integers; compare them numerically,
                    ' major first, since (2, 10) is greater than (2, 9) while the text "2.10"
                    ' sorts before "2.9".
                    Return GartaNiaDB.GetInteger(_MajorVersion)
                End Get
            End Property

            Public ReadOnly Property MinorVersion() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_MinorVersion)
                End Get
            End Property

            Public ReadOnly Property Active() As Boolean
                Get
                    ' Active and ActiveDraft are independent Boolean columns; no rule between them
                    ' is enforced here, so nothing in the wrapper stops both being True or both
                    ' False.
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

            Public ReadOnly Property vGUID() As String
                Get
                    ' Formatted through the indexer and ToString like GUID; when the column is
                    ' NULL the indexer yields DBNull, whose ToString gives an empty string rather
                    ' than Nothing.
                    Return GartaNiaDB.SQLDataReader.Item(_vGUID).ToString()
                End Get
            End Property

            Public ReadOnly Property Description() As String
                Get
                    Return GartaNiaDB.GetString(_Description)
                End Get
            End Property

            Public ReadOnly Property vDocumentStoreId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_vDocumentStoreId)
                End Get
            End Property

            Public ReadOnly Property vCreated() As Date
                Get
                    ' vCreated is a non-nullable Date like Created, read from its own ordinal, so
                    ' the same GetDateTime rule applies to it.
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

            'Other document properties 
            Public ReadOnly Property DocumentData() As String
                Get
                    ' DocumentData comes back as one string; any structure inside it is not parsed
                    ' by this wrapper.
                    Return GartaNiaDB.GetString(_DocumentData)
                End Get
            End Property

            Public ReadOnly Property IndexErrorMessage() As String
                Get
                    ' IndexErrorMessage, IndexLastError and IndexErrorCount are three columns read
                    ' separately; IndexLastError is a Date, so the GetDateTime rule described at
                    ' Created applies to it too.
                    Return GartaNiaDB.GetString(_IndexErrorMessage)
                End Get
            End Property

            Public ReadOnly Property IndexLastError() As Date
                Get
                    Return GartaNiaDB.GetDateTime(_IndexLastError)
                End Get
            End Property

            Public ReadOnly Property IndexErrorCount() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_IndexErrorCount)
                End Get
            End Property

            Public ReadOnly Property FileSize() As Long
                Get
                    ' Read as Long through GetLong, so sizes above Integer.MaxValue fit: a
                    ' 3,000,000,000-byte file exceeds 2,147,483,647 and would overflow a 32-bit
                    ' Integer.
                    Return GartaNiaDB.GetLong(_FileSize)
                End Get
            End Property

            Public ReadOnly Property HasHtmVersion() As Boolean
                Get
                    ' HasHtmVersion and HasPdfVersion are separate Booleans; HtmErrorMessage below
                    ' is read independently of either flag.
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

            Public ReadOnly Property PathToPreview() As String
                Get
                    ' PathToPreview and PathToThumbnail are separate text columns with separate
                    ' ordinals, returned without any path joining or checking.
                    Return GartaNiaDB.GetString(_PathToPreview)
                End Get
            End Property

            Public ReadOnly Property PathToThumbnail() As String
                Get
                    Return GartaNiaDB.GetString(_PathToThumbnail)
                End Get
            End Property

            Public ReadOnly Property ImageSize() As String
                Get
                    ' ImageSize is text rather than a number, so any numeric parsing is left to
                    ' the caller.
                    Return GartaNiaDB.GetString(_ImageSize)
                End Get
            End Property

            Public ReadOnly Property ReadOnlyExtension() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_ReadOnlyExtension)
                End Get
            End Property

            'Deleted info 
            Public ReadOnly Property DeletedRefNodeId() As Integer
                Get
                    ' DeletedRefNodeId and DeletedNodeType form a second node pair beside
                    ' RefNodeId and NodeType, each with its own ordinal, so both pairs can be read
                    ' from one row.
                    Return GartaNiaDB.GetInteger(_DeletedRefNodeId)
                End Get
            End Property

            Public ReadOnly Property DeletedNodeType() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_DeletedNodeType)
                End Get
            End Property

            Public ReadOnly Property DeletedDate() As Date
                Get
                    ' A non-nullable Date like the other date columns; the Deleted flag above is a
                    ' separate column and is not consulted before this is read.
                    Return GartaNiaDB.GetDateTime(_DeletedDate)
                End Get
            End Property

            Public ReadOnly Property DeletedBy() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_DeletedBy)
                End Get
            End Property

            'Last Edited info 
            Public ReadOnly Property Properties_LastEdited() As Date
                Get
                    ' Properties_LastEdited has its own ordinal and its own _By and _By_Name
                    ' columns, so each row carries two independent edit triples beside LastEdited.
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

            Public ReadOnly Property FileStatus() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_FileStatus)
                End Get
            End Property

            Public ReadOnly Property IdentityType() As Integer
                Get
                    ' IdentityType, IdentityValue and IdentityContactId are read independently as
                    ' an integer, a text value and an integer; no rule here ties the value to the
                    ' type.
                    Return GartaNiaDB.GetInteger(_IdentityType)
                End Get
            End Property

            Public ReadOnly Property IdentityValue() As String
                Get
                    Return GartaNiaDB.GetString(_IdentityValue)
                End Get
            End Property

            Public ReadOnly Property IdentityContactId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_IdentityContactId)
                End Get
            End Property

            Public ReadOnly Property SigningRoleTypeId() As Integer
                Get
                    ' SigningRoleTypeId and SigningMessageId are plain integers read through
                    ' GetInteger; CertifiedBySigning below uses a different helper.
                    Return GartaNiaDB.GetInteger(_SigningRoleTypeId)
                End Get
            End Property

            Public ReadOnly Property ParentFileIsLocked() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_ParentFileIsLocked)
                End Get
            End Property

            Public ReadOnly Property SigningMessageId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_SigningMessageId)
                End Get
            End Property

            Public ReadOnly Property CertifiedBySigning() As Integer
                Get
                    ' Every other Integer property in this wrapper goes through GetInteger, but
                    ' this one uses GetIntegerButZeroNotConsiderAsNull with -1 as an extra
                    ' argument, so do not assume it treats stored values the same way when
                    ' comparing it with the other integer columns.
                    Return GartaNiaDB.GetIntegerButZeroNotConsiderAsNull(_CertifiedBySigning, -1)
                End Get
            End Property

            Public ReadOnly Property HasAttachment() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_HasAttachment)
                End Get
            End Property

            Public ReadOnly Property UseAsSource() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_UseAsSource)
                End Get
            End Property

            Public ReadOnly Property PACReferenceId() As Integer
                Get
                    ' The property is PACReferenceId and the field _PacReferenceId; VB identifiers
                    ' ignore case, so the field can be written in either casing.
                    Return GartaNiaDB.GetInteger(_PacReferenceId)
                End Get
            End Property

            ''' <summary>
            ''' Resolves every column name to its position once, so each property read afterwards
            ''' indexes by number instead of searching by name for every row. The positions belong
            ''' to the result set the reader is on now; after a move to another result set they
            ''' would have to be resolved again.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                ' Worked example: if the procedure returns DocumentId first and AttachmentCount
                ' second, _DocumentId becomes 0 and _AttachmentCount 1. The order of these lookups
                ' need not match the column order, because each one is found by name.
                _DocumentId = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentId")
                _AttachmentCount = GartaNiaDB.SQLDataReader.GetOrdinal("AttachmentCount")
                _RefNodeId = GartaNiaDB.SQLDataReader.GetOrdinal("RefNodeId")
                _NodeType = GartaNiaDB.SQLDataReader.GetOrdinal("NodeType")
                _FileId = GartaNiaDB.SQLDataReader.GetOrdinal("FileId")
                _Title = GartaNiaDB.SQLDataReader.GetOrdinal("Title")
                ' Stored like the others, but the GUID getter uses it with the reader's indexer,
                ' not a GartaNiaDB helper, so it is read straight from SQLDataReader.Item.
                _GUID = GartaNiaDB.SQLDataReader.GetOrdinal("GUID")
                _CheckOutPath = GartaNiaDB.SQLDataReader.GetOrdinal("CheckOutPath")
                _CheckOutTo = GartaNiaDB.SQLDataReader.GetOrdinal("CheckOutTo")
                _DocumentStoreId = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentStoreId")
                ' An ordinal only fixes the position; whether the stored type suits GetBoolean,
                ' GetLong or another helper shows only when a property is read, not here.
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
                _Locked = GartaNiaDB.SQLDataReader.GetOrdinal("Locked")
                _Type = GartaNiaDB.SQLDataReader.GetOrdinal("Type")
                _TemplateId = GartaNiaDB.SQLDataReader.GetOrdinal("TemplateId")
                _Summary = GartaNiaDB.SQLDataReader.GetOrdinal("Summary")
                _Number = GartaNiaDB.SQLDataReader.GetOrdinal("Number")
                _Published = GartaNiaDB.SQLDataReader.GetOrdinal("Published")
                _PublishedBy = GartaNiaDB.SQLDataReader.GetOrdinal("PublishedBy")
                _PublishedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("PublishedBy_Name")
                _Responsible = GartaNiaDB.SQLDataReader.GetOrdinal("Responsible")
                _Status = GartaNiaDB.SQLDataReader.GetOrdinal("Status")
                _Link = GartaNiaDB.SQLDataReader.GetOrdinal("Link")
                _LinkType = GartaNiaDB.SQLDataReader.GetOrdinal("LinkType")
                _IsOffline = GartaNiaDB.SQLDataReader.GetOrdinal("IsOffline")
                _DocumentVersionId = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentVersionId")
                _RefDocumentId = GartaNiaDB.SQLDataReader.GetOrdinal("RefDocumentId")
                _MajorVersion = GartaNiaDB.SQLDataReader.GetOrdinal("MajorVersion")
                _MinorVersion = GartaNiaDB.SQLDataReader.GetOrdinal("MinorVersion")
                _Active = GartaNiaDB.SQLDataReader.GetOrdinal("Active")
                _ActiveDraft = GartaNiaDB.SQLDataReader.GetOrdinal("ActiveDraft")
                _Path = GartaNiaDB.SQLDataReader.GetOrdinal("Path")
                _vGUID = GartaNiaDB.SQLDataReader.GetOrdinal("vGUID")
                _Description = GartaNiaDB.SQLDataReader.GetOrdinal("Description")
                _vDocumentStoreId = GartaNiaDB.SQLDataReader.GetOrdinal("vDocumentStoreId")
                _vCreated = GartaNiaDB.SQLDataReader.GetOrdinal("vCreated")
                _vCreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("vCreatedBy")
                _vCreatedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("vCreatedBy_Name")
                _DocumentData = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentData")
                _IndexErrorMessage = GartaNiaDB.SQLDataReader.GetOrdinal("IndexErrorMessage")
                _IndexLastError = GartaNiaDB.SQLDataReader.GetOrdinal("IndexLastError")
                _IndexErrorCount = GartaNiaDB.SQLDataReader.GetOrdinal("IndexErrorCount")
                _FileSize = GartaNiaDB.SQLDataReader.GetOrdinal("FileSize")
                _HasHtmVersion = GartaNiaDB.SQLDataReader.GetOrdinal("HasHtmVersion")
                _HasPdfVersion = GartaNiaDB.SQLDataReader.GetOrdinal("HasPdfVersion")
                _HtmErrorMessage = GartaNiaDB.SQLDataReader.GetOrdinal("HtmErrorMessage")
                _PathToPreview = GartaNiaDB.SQLDataReader.GetOrdinal("PathToPreview")
                _PathToThumbnail = GartaNiaDB.SQLDataReader.GetOrdinal("PathToThumbnail")
                _ImageSize = GartaNiaDB.SQLDataReader.GetOrdinal("ImageSize")
                _ReadOnlyExtension = GartaNiaDB.SQLDataReader.GetOrdinal("ReadOnlyExtension")
                _DeletedRefNodeId = GartaNiaDB.SQLDataReader.GetOrdinal("DeletedRefNodeId")
                _DeletedNodeType = GartaNiaDB.SQLDataReader.GetOrdinal("DeletedNodeType")
                _DeletedDate = GartaNiaDB.SQLDataReader.GetOrdinal("DeletedDate")
                _DeletedBy = GartaNiaDB.SQLDataReader.GetOrdinal("DeletedBy")
                _Properties_LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("Properties_LastEdited")
                _Properties_LastEditedBy = GartaNiaDB.SQLDataReader.GetOrdinal("Properties_LastEditedBy")
                _Properties_LastEditedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("Properties_LastEditedBy_Name")
                _MailListId = GartaNiaDB.SQLDataReader.GetOrdinal("MailListId")
                _FileStatus = GartaNiaDB.SQLDataReader.GetOrdinal("FileStatus")
                _IdentityType = GartaNiaDB.SQLDataReader.GetOrdinal("IdentityType")
                _IdentityValue = GartaNiaDB.SQLDataReader.GetOrdinal("IdentityValue")
                _IdentityContactId = GartaNiaDB.SQLDataReader.GetOrdinal("IdentityContactId")
                _SigningRoleTypeId = GartaNiaDB.SQLDataReader.GetOrdinal("SigningRoleTypeId")
                _ParentFileIsLocked = GartaNiaDB.SQLDataReader.GetOrdinal("ParentFileIsLocked")
                _SigningMessageId = GartaNiaDB.SQLDataReader.GetOrdinal("SigningMessageId")
                _CertifiedBySigning = GartaNiaDB.SQLDataReader.GetOrdinal("CertifiedBySigning")
                _HasAttachment = GartaNiaDB.SQLDataReader.GetOrdinal("HasAttachment")
                _UseAsSource = GartaNiaDB.SQLDataReader.GetOrdinal("UseAsSource")
                ' The column string is PACReferenceId while the field is _PacReferenceId; only the
                ' string is used for the lookup. SqlDataReader.GetOrdinal tries an exact-case
                ' match first and then a case-insensitive one, and throws IndexOutOfRangeException
                ' if neither finds the column.
                _PacReferenceId = GartaNiaDB.SQLDataReader.GetOrdinal("PACReferenceId")
            End Sub

        End Class

        Partial Private Class Document_LoadDocumentListWebPartDocumentsByParent
            Inherits Provider.StoredProcedureWrapperBase

            ''' <summary>
            ''' The reader goes straight to the base constructor; this constructor stores nothing
            ''' itself, and the getters read rows through GartaNiaDB.SQLDataReader.
            ''' </summary>
            Public Sub New(ByVal dataReader As Microsoft.Data.SqlClient.SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            'Document 
            Private _DocumentId As Integer
            ''' <summary>
            ''' These start at 0, the Integer default, until GetOrdinal assigns them, so a property
            ''' read before that would use column 0 whatever its name.
            ''' </summary>
            Private _RefNodeId As Integer
            Private _NodeType As Integer

            Public ReadOnly Property DocumentId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_DocumentId)
                End Get
            End Property

            'File 
            Private _FileId As Integer
            ''' <summary>
            ''' _Title is an Integer although Title returns a String, because the field holds the
            ''' column's zero-based position.
            ''' </summary>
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
            Private _Properties_LastEdited As Integer
            Private _Properties_LastEditedBy As Integer
            Private _Properties_LastEditedBy_Name As Integer
            Private _Link As Integer
            Private _LinkType As Integer
            Private _MailListId As Integer
            Private _FileStatus As Integer
            Private _MajorVersion As Integer
            Private _MinorVersion As Integer
            Private _LetterMailingListId As Integer
            Private _Description As Integer
            Private _Path As Integer
            Private _PathToThumbnail As Integer
            Private _PathToPreview As Integer
            ''' <summary>
            ''' _PathToPdf and _PathToPdfA are separate ordinals, so the two PDF paths come from two
            ''' columns and either can be read without the other.
            ''' </summary>
            Private _PathToPdf As Integer
            Private _PathToPdfA As Integer
            Private _OutlookItemKind As Integer
            Private _ActiveVersionTeaserImageDocumentId As Integer
            Private _ActiveVersionTeaserImageSize As Integer
            Private _ActiveVersionWebCommentText As Integer
            Private _HasNotes As Integer
            ''' <summary>
            ''' The permission fields come in a record id, table id and disconnected flag trio, each
            ''' resolved by its own name in GetOrdinal.
            ''' </summary>
            Private _PermissionRootRecordId As Integer
            Private _PermissionRootTableId As Integer
            Private _PermissionsDisconnected As Integer
            Private _IsShortCut As Integer
            Private _ShortCutId As Integer
            Private _Discussed As Integer
            Private _ImageSize As Integer
            Private _Status As Integer
            Private _Viewed As Integer
            Private _Locked As Integer
            Private _HasAttachment As Integer
            Private _ParentFileIsLocked As Integer

            ''' <summary>
            ''' The getters here follow the same pattern as in Document_LoadListFromListId but use
            ''' this class's own ordinal fields, so positions resolved for one wrapper's result set
            ''' are never shared with the other.
            ''' </summary>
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

            Public ReadOnly Property Title() As String
                Get
                    Return GartaNiaDB.GetString(_Title)
                End Get
            End Property

            Public ReadOnly Property GUID() As String
                Get
                    ' Same formatting path as GUID in the first wrapper: the indexer plus
                    ' ToString, driven here by this class's own _GUID ordinal.
                    Return GartaNiaDB.SQLDataReader.Item(_GUID).ToString()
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

            Public ReadOnly Property Deleted() As Boolean
                Get
                    ' Returned as Boolean through GetBoolean, as Deleted is in the first wrapper,
                    ' so both wrappers agree on this column's type.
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

            Public ReadOnly Property Created() As Date
                Get
                    ' A non-nullable Date, so the GetDateTime rule noted for the first wrapper's
                    ' Created holds here as well.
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
                    ' A raw Integer, as in the first wrapper; only PermissionRootTableId in this
                    ' class is cast to an enum.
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
                    ' As in the first wrapper, kept apart from LastEdited with its own ordinal;
                    ' this class does not combine the two dates.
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
                    ' LinkType is returned as an unconverted integer, and Link above as text, each
                    ' from its own column.
                    Return GartaNiaDB.GetInteger(_LinkType)
                End Get
            End Property

            Public ReadOnly Property MailListId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_MailListId)
                End Get
            End Property

            Public ReadOnly Property FileStatus() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_FileStatus)
                End Get
            End Property

            Public ReadOnly Property MajorVersion() As Integer
                Get
                    ' The same two-integer version pair as in the first wrapper; compare major
                    ' first, then minor, as numbers.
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
                    ' LetterMailingListId and MailListId are different columns with different
                    ' ordinals; this wrapper exposes both, while the first exposes only
                    ' MailListId.
                    Return GartaNiaDB.GetInteger(_LetterMailingListId)
                End Get
            End Property

            Public ReadOnly Property Description() As String
                Get
                    Return GartaNiaDB.GetString(_Description)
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

            Public ReadOnly Property PathToPdf() As String
                Get
                    ' PathToPdf and PathToPdfA are two text columns with separate ordinals; this
                    ' wrapper exposes them and the first wrapper does not.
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
                    ' Returned as a raw Integer; unlike PermissionRootTableId below, no enum type
                    ' is applied, so callers compare it against plain numbers.
                    Return CInt(GartaNiaDB.GetInteger(_OutlookItemKind))
                End Get
            End Property

            Public ReadOnly Property ActiveVersionTeaserImageDocumentId() As Integer
                Get
                    ' The teaser image id is an integer while ActiveVersionTeaserImageSize next is
                    ' text, like ImageSize, and is not parsed here.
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
                    ' ActiveVersionWebCommentText is returned as stored through GetString, with no
                    ' formatting or length handling in the getter.
                    Return GartaNiaDB.GetString(_ActiveVersionWebCommentText)
                End Get
            End Property

            Public ReadOnly Property HasNotes() As Boolean
                Get
                    ' HasNotes is a Boolean read from its own column; no note content is read by
                    ' this wrapper.
                    Return GartaNiaDB.GetBoolean(_HasNotes)
                End Get
            End Property

            Public ReadOnly Property PermissionRootRecordId() As Integer
                Get
                    ' Paired with PermissionRootTableId below: the record id stays a plain integer
                    ' while the table id is cast to TableId, and both are read from the same
                    ' current row.
                    Return GartaNiaDB.GetInteger(_PermissionRootRecordId)
                End Get
            End Property

            Public ReadOnly Property PermissionRootTableId() As TableId
                Get
                    ' CType from Integer to the TableId enum does no range check: if the column
                    ' holds 999 and TableId has no member with that value, the property still
                    ' returns 999 typed as TableId, and a Select Case over TableId falls to Case
                    ' Else.
                    Return CType(GartaNiaDB.GetInteger(_PermissionRootTableId), TableId)
                End Get
            End Property

            Public ReadOnly Property PermissionsDisconnected() As Boolean
                Get
                    ' PermissionsDisconnected is a separate Boolean; reading it does not change
                    ' how PermissionRootRecordId or PermissionRootTableId are returned.
                    Return GartaNiaDB.GetBoolean(_PermissionsDisconnected)
                End Get
            End Property

            Public ReadOnly Property IsShortCut() As Boolean
                Get
                    ' IsShortCut and ShortcutId are separate columns; the flag is not checked
                    ' before ShortcutId is read.
                    Return GartaNiaDB.GetBoolean(_IsShortCut)
                End Get
            End Property

            Public ReadOnly Property ShortcutId() As Integer
                Get
                    ' The property is spelled ShortcutId while the field and column use
                    ' ShortCutId; VB names ignore case, so callers may write either, but the
                    ' column string in GetOrdinal must still match the result set.
                    Return GartaNiaDB.GetInteger(_ShortCutId)
                End Get
            End Property

            Public ReadOnly Property Discussed() As Boolean
                Get
                    ' Discussed is read through GetBoolean like the other flags in this class.
                    Return GartaNiaDB.GetBoolean(_Discussed)
                End Get
            End Property

            Public ReadOnly Property ImageSize() As String
                Get
                    Return GartaNiaDB.GetString(_ImageSize)
                End Get
            End Property

            Public ReadOnly Property Status() As Integer
                Get
                    ' Status is a plain integer with no enum conversion, as in the first wrapper.
                    Return GartaNiaDB.GetInteger(_Status)
                End Get
            End Property

            ''' <summary>
            ''' Resolves this class's ordinals the same way as the first wrapper's GetOrdinal; the
            ''' two lists differ, so a procedure feeding this wrapper must return every name looked
            ''' up here, including ones the other never asks for, such as PathToPdf.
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
                _Properties_LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("Properties_LastEdited")
                _Properties_LastEditedBy = GartaNiaDB.SQLDataReader.GetOrdinal("Properties_LastEditedBy")
                _Properties_LastEditedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("Properties_LastEditedBy_Name")
                _Link = GartaNiaDB.SQLDataReader.GetOrdinal("Link")
                _LinkType = GartaNiaDB.SQLDataReader.GetOrdinal("LinkType")
                _MailListId = GartaNiaDB.SQLDataReader.GetOrdinal("MailListId")
                _FileStatus = GartaNiaDB.SQLDataReader.GetOrdinal("FileStatus")
                _MajorVersion = GartaNiaDB.SQLDataReader.GetOrdinal("MajorVersion")
                _MinorVersion = GartaNiaDB.SQLDataReader.GetOrdinal("MinorVersion")
                _LetterMailingListId = GartaNiaDB.SQLDataReader.GetOrdinal("LetterMailingListId")
                _Description = GartaNiaDB.SQLDataReader.GetOrdinal("Description")
                _PathToThumbnail = GartaNiaDB.SQLDataReader.GetOrdinal("PathToThumbnail")
                _PathToPreview = GartaNiaDB.SQLDataReader.GetOrdinal("PathToPreview")
                _PathToPdf = GartaNiaDB.SQLDataReader.GetOrdinal("PathToPdf")
                _PathToPdfA = GartaNiaDB.SQLDataReader.GetOrdinal("PathToPdfA")
                _Path = GartaNiaDB.SQLDataReader.GetOrdinal("Path")
                _OutlookItemKind = GartaNiaDB.SQLDataReader.GetOrdinal("OutlookItemKind")
                _ActiveVersionTeaserImageDocumentId = GartaNiaDB.SQLDataReader.GetOrdinal("ActiveVersionTeaserImageDocumentId")
                _ActiveVersionTeaserImageSize = GartaNiaDB.SQLDataReader.GetOrdinal("ActiveVersionTeaserImageSize")
                _ActiveVersionWebCommentText = GartaNiaDB.SQLDataReader.GetOrdinal("ActiveVersionWebCommentText")
                _HasNotes = GartaNiaDB.SQLDataReader.GetOrdinal("HasNotes")
                _PermissionRootRecordId = GartaNiaDB.SQLDataReader.GetOrdinal("PermissionRootRecordId")
                ' The ordinal is a plain position; the cast to TableId happens only in the
                ' PermissionRootTableId getter, each time it is read.
                _PermissionRootTableId = GartaNiaDB.SQLDataReader.GetOrdinal("PermissionRootTableId")
                _PermissionsDisconnected = GartaNiaDB.SQLDataReader.GetOrdinal("PermissionsDisconnected")
                _IsShortCut = GartaNiaDB.SQLDataReader.GetOrdinal("IsShortCut")
                _ShortCutId = GartaNiaDB.SQLDataReader.GetOrdinal("ShortCutId")
                _Discussed = GartaNiaDB.SQLDataReader.GetOrdinal("Discussed")
                _ImageSize = GartaNiaDB.SQLDataReader.GetOrdinal("ImageSize")
                _Status = GartaNiaDB.SQLDataReader.GetOrdinal("Status")
                _Viewed = GartaNiaDB.SQLDataReader.GetOrdinal("Viewed")
                _Locked = GartaNiaDB.SQLDataReader.GetOrdinal("Locked")
                _HasAttachment = GartaNiaDB.SQLDataReader.GetOrdinal("HasAttachment")
                ' As with every lookup here, a column the procedure does not return makes
                ' SqlDataReader.GetOrdinal throw IndexOutOfRangeException, so a lookup added to
                ' this list needs the matching column in the procedure's output first.
                _ParentFileIsLocked = GartaNiaDB.SQLDataReader.GetOrdinal("ParentFileIsLocked")
            End Sub

        End Class

    End Class


End Namespace

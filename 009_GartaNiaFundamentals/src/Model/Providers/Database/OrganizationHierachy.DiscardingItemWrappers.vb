' Turns rows from stored-procedure result sets into typed, read-only properties on wrapper classes
' nested inside the database provider's OrganizationHierachy. The fullest wrapper works in two
' steps. GetOrdinal first looks up each expected column name once and stores where it sits. Each
' property then passes that stored index to a typed GartaNiaDB getter (integer, string, date,
' Boolean, long) for the row under the reader at that moment. Because every index field starts at
' zero, GetOrdinal has to run before any property is read. The second wrapper adds discarding
' getters written the same way, and the third declares its own index fields and a constructor that
' hands the reader to StoredProcedureWrapperBase.
Imports System.Text
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.Providers.Database.Provider

Namespace Model.Providers.Database
    Partial Public Class OrganizationHierachy
        Inherits GartaNia.Fundamentals.Model.Providers.OrganizationHierachy

        ''' <summary>
        ''' Row wrapper for the procedure listing automatic-discarding items under a parent. Each
        ''' private Integer field holds a column position found in GetOrdinal, not a value. The
        ''' properties read the row through GartaNiaDB at that position on every call, and nothing
        ''' else is cached in the object.
        ''' </summary>
        Private Class OrganizationHierachy_LoadAutomaticDiscardingArchieveItemsByParent
            Inherits Provider.StoredProcedureWrapperBase
            ''' <summary>
            ''' Every field below stays 0 until GetOrdinal assigns it. A property read before that
            ''' would look at the first column of the row rather than its own. What ties a field to
            ''' a column is the string passed in GetOrdinal, not the field's name.
            ''' </summary>
            Private _Id As Integer
            Private _NodeType As Integer
            Private _ParentId As Integer
            Private _ParentType As Integer
            Private _Title As Integer
            Private _CheckOutTo As Integer
            Private _Extension As Integer
            Private _Created As Integer
            Private _CreatedBy As Integer
            Private _CreatedBy_Name As Integer
            Private _LastEdited As Integer
            Private _LastEditedBy As Integer
            Private _LastEditedBy_Name As Integer
            Private _NearestOUName As Integer
            Private _Summary As Integer
            Private _Attachments As Integer
            Private _FileId As Integer
            Private _Number As Integer
            Private _MajorVersion As Integer
            Private _MinorVersion As Integer
            Private _Published As Integer
            Private _PublishedBy As Integer
            Private _PublishedBy_Name As Integer
            Private _IsOffline As Integer
            Private _PathToPreview As Integer
            Private _PathToThumbnail As Integer
            Private _ImageSize As Integer
            Private _Deleted As Integer
            Private _DeletedRefNodeId As Integer
            Private _DeletedNodeType As Integer
            Private _DeletedDate As Integer
            Private _DeletedBy As Integer
            Private _ReadOnlyExtension As Integer
            Private _TypeName As Integer
            Private _HasNotes As Integer
            Private _Link As Integer
            Private _LinkType As Integer
            Private _DocumentTypeId As Integer
            Private _TasksCount As Integer
            Private _FullOffline As Integer
            Private _FileStatus As Integer
            Private _Description As Integer
            Private _MailListId As Integer
            Private _CheckOutDate As Integer
            Private _FileSize As Integer
            Private _Type As Integer
            Private _Status As Integer
            Private _StatusName As Integer
            Private _ShortCutAttachments As Integer
            Private _DocumentIsUsedAsLetterMergeSource As Integer
            Private _OutlookItemKind As Integer
            Private _CustomData As Integer
            Private _HasShortcut As Integer
            Private _TemplateId As Integer
            Private _PathToSlideShow As Integer
            Private _IsPublishedOnExternalSite As Integer
            Private _PermissionRootRecordId As Integer
            Private _PermissionRootTableId As Integer
            Private _PermissionsDisconnected As Integer
            Private _TemplateVersion As Integer
            Private _DocumentIsBeingEditedNow As Integer
            Private _Length As Integer
            Private _IdentityValue As Integer
            Private _IdentityType As Integer
            Private _Discussed As Integer
            Private _DocumentProjectNumber As Integer
            ''' <summary>
            ''' The lower-case first letter belongs only to the field name. GetOrdinal fills it from
            ''' the column "DocumentProjectTitle", and the DocumentProjectTitle property reads it.
            ''' </summary>
            Private _documentProjectTitle As Integer
            Private _ArchivingAction As Integer
            Private _LetterMailingListId As Integer
            Private _PublicAccess As Integer
            Private _ShowIconInGreyTone As Integer
            Private _ShowConfidentialIcon As Integer
            ''' <summary>
            ''' This one index backs two properties, PACReferenceiId and PACReferenceId, so both
            ''' return the same value for any row. Renaming or removing this field affects both.
            ''' </summary>
            Private _PACReferenceId As Integer
            Private _AgendaItemId As Integer
            Private _UseAsSource As Integer
            Private _Viewed As Integer
            Private _LatestActiveVersion_Description As Integer
            Private _DocumentDirection As Integer
            Private _SortingKey As Integer
            Private _Locked As Integer
            Private _ParentFileIsLocked As Integer
            Private _LatestActiveVersion_Approved As Integer
            Private _HasAttachment As Integer
            Private _IsInProcessSigning As Integer
            Private _EnvelopesSubStatusesBitSum As Integer
            Private _CertifiedBySigning As Integer
            ''' <summary>
            ''' Getters with these same names and the same GartaNiaDB helper calls also appear in
            ''' the documents wrapper further down. A change to how one of these columns is read
            ''' usually has to be made in both places.
            ''' </summary>
            Private _AutomaticDiscardingCodeId As Integer
            Private _AutomaticDiscardingCodeName As Integer
            Private _AutomaticDiscardedDate As Integer
            Private _AutomaticDiscardingState As Integer
            Private _FileFileID As Integer
            Private _DisplayNamePattern As Integer
            Private _AutomaticDiscardingConflict As Integer
            Private _HasSubFiles As Integer
            Private _FileTypeId As Integer
            Private _SynchronizeSource As Integer
            Private _HasWebPage As Integer
            Private _IsImageFolder As Integer
            Private _HasDocumentsOrDocumentShortCuts As Integer
            Private _FileTitle As Integer
            Private _FileNumber As Integer
            Private _ParentFileRefNodeId As Integer
            Private _ParentFileNodeType As Integer
            Private _ItemCount As Integer

            ''' <summary>
            ''' The reader goes to the base class only. This class keeps no reference of its own and
            ''' reads every value through GartaNiaDB.
            ''' </summary>
            Public Sub New(dataReader As Microsoft.Data.SqlClient.SqlDataReader)
                ' The constructor only forwards the reader. Column indexes are not resolved here
                ' but in GetOrdinal, which this constructor does not call.
                MyBase.New(dataReader)
            End Sub

            ''' <summary>
            ''' This class never calls the method itself; it is reached through the overridable
            ''' member declared on StoredProcedureWrapperBase. It must run while the reader is on
            ''' the result set whose columns are listed here, and before any property getter.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                ' Each lookup is by name, so the procedure may return its columns in any order and
                ' may add extra columns without affecting this wrapper. For example, if Id came
                ' back third, _Id would be 2, and the Id property would read index 2 of every row.
                ' An absent name makes SqlDataReader.GetOrdinal throw IndexOutOfRangeException,
                ' and the assignments after it are skipped.
                _Id = GartaNiaDB.SQLDataReader.GetOrdinal("Id")
                _NodeType = GartaNiaDB.SQLDataReader.GetOrdinal("NodeType")
                _ParentId = GartaNiaDB.SQLDataReader.GetOrdinal("ParentId")
                _ParentType = GartaNiaDB.SQLDataReader.GetOrdinal("ParentType")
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
                _IdentityType = GartaNiaDB.SQLDataReader.GetOrdinal("IdentityType")
                _Discussed = GartaNiaDB.SQLDataReader.GetOrdinal("Discussed")
                _DocumentProjectNumber = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentProjectNumber")
                ' The column string starts with a capital D while the field does not; only the
                ' string has to match the result set.
                _documentProjectTitle = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentProjectTitle")
                _ArchivingAction = GartaNiaDB.SQLDataReader.GetOrdinal("ArchivingAction")
                _LetterMailingListId = GartaNiaDB.SQLDataReader.GetOrdinal("LetterMailingListId")
                _PublicAccess = GartaNiaDB.SQLDataReader.GetOrdinal("PublicAccess")
                _ShowIconInGreyTone = GartaNiaDB.SQLDataReader.GetOrdinal("ShowIconInGreyTone")
                _ShowConfidentialIcon = GartaNiaDB.SQLDataReader.GetOrdinal("ShowConfidentialIcon")
                _PACReferenceId = GartaNiaDB.SQLDataReader.GetOrdinal("PACReferenceId")
                _AgendaItemId = GartaNiaDB.SQLDataReader.GetOrdinal("AgendaItemId")
                _UseAsSource = GartaNiaDB.SQLDataReader.GetOrdinal("UseAsSource")
                _Viewed = GartaNiaDB.SQLDataReader.GetOrdinal("Viewed")
                _LatestActiveVersion_Description = GartaNiaDB.SQLDataReader.GetOrdinal("LatestActiveVersion_Description")
                _DocumentDirection = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentDirection")
                _SortingKey = GartaNiaDB.SQLDataReader.GetOrdinal("SortingKey")
                _Locked = GartaNiaDB.SQLDataReader.GetOrdinal("Locked")
                _ParentFileIsLocked = GartaNiaDB.SQLDataReader.GetOrdinal("ParentFileIsLocked")
                _LatestActiveVersion_Approved = GartaNiaDB.SQLDataReader.GetOrdinal("LatestActiveVersion_Approved")
                _HasAttachment = GartaNiaDB.SQLDataReader.GetOrdinal("HasAttachment")
                _IsInProcessSigning = GartaNiaDB.SQLDataReader.GetOrdinal("IsInProcessSigning")
                _EnvelopesSubStatusesBitSum = GartaNiaDB.SQLDataReader.GetOrdinal("EnvelopesSubStatusesBitSum")
                _CertifiedBySigning = GartaNiaDB.SQLDataReader.GetOrdinal("CertifiedBySigning")
                _AutomaticDiscardingCodeId = GartaNiaDB.SQLDataReader.GetOrdinal("AutomaticDiscardingCodeId")
                _AutomaticDiscardingCodeName = GartaNiaDB.SQLDataReader.GetOrdinal("AutomaticDiscardingCodeName")
                _AutomaticDiscardedDate = GartaNiaDB.SQLDataReader.GetOrdinal("AutomaticDiscardedDate")
                _AutomaticDiscardingState = GartaNiaDB.SQLDataReader.GetOrdinal("AutomaticDiscardingState")
                _FileFileID = GartaNiaDB.SQLDataReader.GetOrdinal("FileFileID")
                _DisplayNamePattern = GartaNiaDB.SQLDataReader.GetOrdinal("DisplayNamePattern")
                _AutomaticDiscardingConflict = GartaNiaDB.SQLDataReader.GetOrdinal("AutomaticDiscardingConflict")
                _HasSubFiles = GartaNiaDB.SQLDataReader.GetOrdinal("HasSubFiles")
                _FileTypeId = GartaNiaDB.SQLDataReader.GetOrdinal("FileTypeId")
                _SynchronizeSource = GartaNiaDB.SQLDataReader.GetOrdinal("SynchronizeSource")
                _HasWebPage = GartaNiaDB.SQLDataReader.GetOrdinal("HasWebPage")
                _IsImageFolder = GartaNiaDB.SQLDataReader.GetOrdinal("IsImageFolder")
                _HasDocumentsOrDocumentShortCuts = GartaNiaDB.SQLDataReader.GetOrdinal("HasDocumentsOrDocumentShortCuts")
                _FileTitle = GartaNiaDB.SQLDataReader.GetOrdinal("FileTitle")
                _FileNumber = GartaNiaDB.SQLDataReader.GetOrdinal("FileNumber")
                _ParentFileRefNodeId = GartaNiaDB.SQLDataReader.GetOrdinal("ParentFileRefNodeId")
                _ParentFileNodeType = GartaNiaDB.SQLDataReader.GetOrdinal("ParentFileNodeType")
                ' Column indexes do not change between rows of one result set. This single pass
                ' therefore serves every row the reader later moves to, instead of looking names
                ' up once per property per row.
                _ItemCount = GartaNiaDB.SQLDataReader.GetOrdinal("ItemCount")
            End Sub

            ''' <summary>
            ''' Every getter calls GartaNiaDB again rather than returning a stored value. Reading the
            ''' same property twice performs two reads, so copy it into a local when it is used
            ''' repeatedly.
            ''' </summary>
            ReadOnly Property Id As Integer
                Get
                    ' The conversion from the column value to Integer, including whatever is done
                    ' for a database NULL, happens inside GartaNiaDB.GetInteger rather than in
                    ' this property.
                    Return GartaNiaDB.GetInteger(_Id)
                End Get
            End Property
            ReadOnly Property NodeType As Integer
                Get
                    Return GartaNiaDB.GetInteger(_NodeType)
                End Get
            End Property
            ReadOnly Property ParentId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ParentId)
                End Get
            End Property
            ReadOnly Property ParentType As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ParentType)
                End Get
            End Property
            ''' <summary>
            ''' Text columns go through GetString. How an empty or NULL column turns into the
            ''' returned String is decided by that helper, not by this class.
            ''' </summary>
            ReadOnly Property Title As String
                Get
                    Return GartaNiaDB.GetString(_Title)
                End Get
            End Property
            ReadOnly Property CheckOutTo As Integer
                Get
                    Return GartaNiaDB.GetInteger(_CheckOutTo)
                End Get
            End Property
            ReadOnly Property Extension As String
                Get
                    Return GartaNiaDB.GetString(_Extension)
                End Get
            End Property
            ''' <summary>
            ''' Date columns (Created, LastEdited, Published, DeletedDate, CheckOutDate,
            ''' AutomaticDiscardedDate) all return DateTime, a value type. None of these properties
            ''' can hand back a null reference; any value used for an empty column comes from
            ''' GetDateTime.
            ''' </summary>
            ReadOnly Property Created As DateTime
                Get
                    Return GartaNiaDB.GetDateTime(_Created)
                End Get
            End Property
            ReadOnly Property CreatedBy As Integer
                Get
                    Return GartaNiaDB.GetInteger(_CreatedBy)
                End Get
            End Property
            ''' <summary>
            ''' The display name arrives as its own column next to CreatedBy, so reading it makes no
            ''' extra query. LastEditedBy_Name and PublishedBy_Name are paired with their Integer
            ''' columns in the same way.
            ''' </summary>
            ReadOnly Property CreatedBy_Name As String
                Get
                    Return GartaNiaDB.GetString(_CreatedBy_Name)
                End Get
            End Property
            ReadOnly Property LastEdited As DateTime
                Get
                    Return GartaNiaDB.GetDateTime(_LastEdited)
                End Get
            End Property
            ReadOnly Property LastEditedBy As Integer
                Get
                    Return GartaNiaDB.GetInteger(_LastEditedBy)
                End Get
            End Property
            ReadOnly Property LastEditedBy_Name As String
                Get
                    Return GartaNiaDB.GetString(_LastEditedBy_Name)
                End Get
            End Property
            ReadOnly Property NearestOUName As String
                Get
                    Return GartaNiaDB.GetString(_NearestOUName)
                End Get
            End Property
            ReadOnly Property Summary As String
                Get
                    Return GartaNiaDB.GetString(_Summary)
                End Get
            End Property
            ReadOnly Property Attachments As Integer
                Get
                    Return GartaNiaDB.GetInteger(_Attachments)
                End Get
            End Property
            ReadOnly Property FileId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_FileId)
                End Get
            End Property
            ''' <summary>
            ''' Number is read as a String, not an Integer, so it keeps whatever formatting the
            ''' column holds and compares as text: "10" sorts before "9".
            ''' </summary>
            ReadOnly Property Number As String
                Get
                    Return GartaNiaDB.GetString(_Number)
                End Get
            End Property
            ''' <summary>
            ''' Major and minor parts are separate Integer columns. Joining them, for example 2 and
            ''' 5 into "2.5", is left to callers.
            ''' </summary>
            ReadOnly Property MajorVersion As Integer
                Get
                    Return GartaNiaDB.GetInteger(_MajorVersion)
                End Get
            End Property
            ReadOnly Property MinorVersion As Integer
                Get
                    Return GartaNiaDB.GetInteger(_MinorVersion)
                End Get
            End Property
            ReadOnly Property Published As DateTime
                Get
                    Return GartaNiaDB.GetDateTime(_Published)
                End Get
            End Property
            ReadOnly Property PublishedBy As Integer
                Get
                    Return GartaNiaDB.GetInteger(_PublishedBy)
                End Get
            End Property
            ReadOnly Property PublishedBy_Name As String
                Get
                    Return GartaNiaDB.GetString(_PublishedBy_Name)
                End Get
            End Property
            ''' <summary>
            ''' Boolean columns use GetBoolean, and IsOffline is the first of them. Some flag-like
            ''' columns, FullOffline and IsImageFolder, are read as Integer instead, so their
            ''' getters should not be switched to Boolean without checking every caller.
            ''' </summary>
            ReadOnly Property IsOffline As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_IsOffline)
                End Get
            End Property
            ReadOnly Property PathToPreview As String
                Get
                    Return GartaNiaDB.GetString(_PathToPreview)
                End Get
            End Property
            ReadOnly Property PathToThumbnail As String
                Get
                    Return GartaNiaDB.GetString(_PathToThumbnail)
                End Get
            End Property
            ''' <summary>
            ''' ImageSize is returned as text, so any width or height inside it has to be parsed by
            ''' the caller.
            ''' </summary>
            ReadOnly Property ImageSize As String
                Get
                    Return GartaNiaDB.GetString(_ImageSize)
                End Get
            End Property
            ReadOnly Property Deleted As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_Deleted)
                End Get
            End Property
            ReadOnly Property DeletedRefNodeId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_DeletedRefNodeId)
                End Get
            End Property
            ReadOnly Property DeletedNodeType As Integer
                Get
                    Return GartaNiaDB.GetInteger(_DeletedNodeType)
                End Get
            End Property
            ReadOnly Property DeletedDate As DateTime
                Get
                    Return GartaNiaDB.GetDateTime(_DeletedDate)
                End Get
            End Property
            ReadOnly Property DeletedBy As Integer
                Get
                    Return GartaNiaDB.GetInteger(_DeletedBy)
                End Get
            End Property
            ReadOnly Property ReadOnlyExtension As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_ReadOnlyExtension)
                End Get
            End Property
            ReadOnly Property TypeName As String
                Get
                    Return GartaNiaDB.GetString(_TypeName)
                End Get
            End Property
            ReadOnly Property HasNotes As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_HasNotes)
                End Get
            End Property
            ReadOnly Property Link As String
                Get
                    Return GartaNiaDB.GetString(_Link)
                End Get
            End Property
            ReadOnly Property LinkType As Integer
                Get
                    Return GartaNiaDB.GetInteger(_LinkType)
                End Get
            End Property
            ReadOnly Property DocumentTypeId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_DocumentTypeId)
                End Get
            End Property
            ReadOnly Property TasksCount As Integer
                Get
                    Return GartaNiaDB.GetInteger(_TasksCount)
                End Get
            End Property
            ''' <summary>
            ''' FullOffline is read with GetInteger, not GetBoolean, so callers compare it to
            ''' numbers. Changing the property type would change each of those comparisons.
            ''' </summary>
            ReadOnly Property FullOffline As Integer
                Get
                    Return GartaNiaDB.GetInteger(_FullOffline)
                End Get
            End Property
            ReadOnly Property FileStatus As Integer
                Get
                    Return GartaNiaDB.GetInteger(_FileStatus)
                End Get
            End Property
            ReadOnly Property Description As String
                Get
                    Return GartaNiaDB.GetString(_Description)
                End Get
            End Property
            ReadOnly Property MailListId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_MailListId)
                End Get
            End Property
            ReadOnly Property CheckOutDate As DateTime
                Get
                    Return GartaNiaDB.GetDateTime(_CheckOutDate)
                End Get
            End Property
            ''' <summary>
            ''' FileSize is the only property read with GetLong. A Long holds sizes above
            ''' Integer.MaxValue, 2,147,483,647; a 3,000,000,000-byte file fits in a Long but not in
            ''' an Integer.
            ''' </summary>
            ReadOnly Property FileSize As Long
                Get
                    Return GartaNiaDB.GetLong(_FileSize)
                End Get
            End Property
            ReadOnly Property Type As Integer
                Get
                    Return GartaNiaDB.GetInteger(_Type)
                End Get
            End Property
            ReadOnly Property Status As Integer
                Get
                    Return GartaNiaDB.GetInteger(_Status)
                End Get
            End Property
            ReadOnly Property StatusName As String
                Get
                    Return GartaNiaDB.GetString(_StatusName)
                End Get
            End Property
            ReadOnly Property ShortCutAttachments As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ShortCutAttachments)
                End Get
            End Property
            ReadOnly Property DocumentIsUsedAsLetterMergeSource As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_DocumentIsUsedAsLetterMergeSource)
                End Get
            End Property
            ReadOnly Property OutlookItemKind As Integer
                Get
                    Return GartaNiaDB.GetInteger(_OutlookItemKind)
                End Get
            End Property
            ReadOnly Property CustomData As String
                Get
                    Return GartaNiaDB.GetString(_CustomData)
                End Get
            End Property
            ReadOnly Property HasShortcut As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_HasShortcut)
                End Get
            End Property
            ReadOnly Property TemplateId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_TemplateId)
                End Get
            End Property
            ReadOnly Property PathToSlideShow As String
                Get
                    Return GartaNiaDB.GetString(_PathToSlideShow)
                End Get
            End Property
            ReadOnly Property IsPublishedOnExternalSite As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_IsPublishedOnExternalSite)
                End Get
            End Property
            ReadOnly Property PermissionRootRecordId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_PermissionRootRecordId)
                End Get
            End Property
            ReadOnly Property PermissionRootTableId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_PermissionRootTableId)
                End Get
            End Property
            ReadOnly Property PermissionsDisconnected As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_PermissionsDisconnected)
                End Get
            End Property
            ReadOnly Property TemplateVersion As String
                Get
                    Return GartaNiaDB.GetString(_TemplateVersion)
                End Get
            End Property
            ReadOnly Property DocumentIsBeingEditedNow As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_DocumentIsBeingEditedNow)
                End Get
            End Property
            ''' <summary>
            ''' Length is returned as a String, so arithmetic on it needs an explicit conversion by
            ''' the caller.
            ''' </summary>
            ReadOnly Property Length As String
                Get
                    Return GartaNiaDB.GetString(_Length)
                End Get
            End Property
            ''' <summary>
            ''' IdentityValue is text while IdentityType, read just below, is an Integer. The two
            ''' come from separate columns of the same row.
            ''' </summary>
            ReadOnly Property IdentityValue As String
                Get
                    Return GartaNiaDB.GetString(_IdentityValue)
                End Get
            End Property
            ReadOnly Property IdentityType As Integer
                Get
                    Return GartaNiaDB.GetInteger(_IdentityType)
                End Get
            End Property
            ReadOnly Property Discussed As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_Discussed)
                End Get
            End Property
            ReadOnly Property DocumentProjectNumber As String
                Get
                    Return GartaNiaDB.GetString(_DocumentProjectNumber)
                End Get
            End Property
            ReadOnly Property DocumentProjectTitle As String
                Get
                    Return GartaNiaDB.GetString(_documentProjectTitle)
                End Get
            End Property
            ReadOnly Property ArchivingAction As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ArchivingAction)
                End Get
            End Property
            ReadOnly Property LetterMailingListId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_LetterMailingListId)
                End Get
            End Property
            ReadOnly Property PublicAccess As Integer
                Get
                    Return GartaNiaDB.GetInteger(_PublicAccess)
                End Get
            End Property
            ReadOnly Property ShowIconInGreyTone As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_ShowIconInGreyTone)
                End Get
            End Property
            ReadOnly Property ShowConfidentialIcon As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_ShowConfidentialIcon)
                End Get
            End Property
            ''' <summary>
            ''' PACReferenceiId, with the extra i, reads the same index as PACReferenceId near the
            ''' end of the class. Callers may use either spelling, so both have to stay or be
            ''' changed together.
            ''' </summary>
            ReadOnly Property PACReferenceiId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_PACReferenceId)
                End Get
            End Property
            ReadOnly Property AgendaItemId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_AgendaItemId)
                End Get
            End Property
            ReadOnly Property UseAsSource As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_UseAsSource)
                End Get
            End Property
            ReadOnly Property Viewed As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_Viewed)
                End Get
            End Property
            ReadOnly Property LatestActiveVersion_Description As String
                Get
                    Return GartaNiaDB.GetString(_LatestActiveVersion_Description)
                End Get
            End Property
            ''' <summary>
            ''' The Integer is cast with CType, which in Visual Basic does not check the value
            ''' against the enum's members. A number with no named member passes through unchanged,
            ''' so code that branches on this property needs a default case.
            ''' </summary>
            ReadOnly Property DocumentDirection As GartaNia.Fundamentals.Enums.DocumentDirection
                Get
                    Return CType(GartaNiaDB.GetInteger(_DocumentDirection), GartaNia.Fundamentals.Enums.DocumentDirection)
                End Get
            End Property
            ReadOnly Property SortingKey As String
                Get
                    Return GartaNiaDB.GetString(_SortingKey)
                End Get
            End Property
            ReadOnly Property Locked As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_Locked)
                End Get
            End Property
            ReadOnly Property ParentFileIsLocked As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_ParentFileIsLocked)
                End Get
            End Property
            ReadOnly Property LatestActiveVersion_Approved As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_LatestActiveVersion_Approved)
                End Get
            End Property
            ReadOnly Property HasAttachment As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_HasAttachment)
                End Get
            End Property
            ReadOnly Property IsInProcessSigning As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_IsInProcessSigning)
                End Get
            End Property
            ReadOnly Property EnvelopesSubStatusesBitSum As Integer
                Get
                    Return GartaNiaDB.GetInteger(_EnvelopesSubStatusesBitSum)
                End Get
            End Property
            ''' <summary>
            ''' Unlike every other Integer property in this class, this one goes through
            ''' GetIntegerButZeroNotConsiderAsNull with a second argument of -1. How a row value
            ''' becomes the result here is decided by that helper and its argument, not by
            ''' GetInteger, so keep the two calls distinct when editing.
            ''' </summary>
            ReadOnly Property CertifiedBySigning As Integer
                Get
                    Return GartaNiaDB.GetIntegerButZeroNotConsiderAsNull(_CertifiedBySigning, -1)
                End Get
            End Property
            ReadOnly Property AutomaticDiscardingCodeId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_AutomaticDiscardingCodeId)
                End Get
            End Property
            ReadOnly Property AutomaticDiscardingCodeName As String
                Get
                    Return GartaNiaDB.GetString(_AutomaticDiscardingCodeName)
                End Get
            End Property
            ReadOnly Property AutomaticDiscardedDate As DateTime
                Get
                    Return GartaNiaDB.GetDateTime(_AutomaticDiscardedDate)
                End Get
            End Property
            ''' <summary>
            ''' This is the same unchecked CType cast as DocumentDirection, here into
            ''' DiscardingState. An integer from the database that matches no member becomes an
            ''' unnamed DiscardingState value rather than raising an error.
            ''' </summary>
            ReadOnly Property AutomaticDiscardingState As DiscardingState
                Get
                    Return CType(GartaNiaDB.GetInteger(_AutomaticDiscardingState), DiscardingState)
                End Get
            End Property
            ''' <summary>
            ''' FileFileID is a separate column from FileId. GetOrdinal resolves the two under
            ''' different names, so they are independent reads on the same row.
            ''' </summary>
            ReadOnly Property FileFileID As Integer
                Get
                    Return GartaNiaDB.GetInteger(_FileFileID)
                End Get
            End Property
            ReadOnly Property DisplayNamePattern As String
                Get
                    Return GartaNiaDB.GetString(_DisplayNamePattern)
                End Get
            End Property
            ''' <summary>
            ''' The conflict flag is a Boolean column of its own, read separately from
            ''' AutomaticDiscardingState. The row supplies it directly rather than this class
            ''' deriving it from the state.
            ''' </summary>
            ReadOnly Property AutomaticDiscardingConflict As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_AutomaticDiscardingConflict)
                End Get
            End Property
            ReadOnly Property HasSubFiles As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_HasSubFiles)
                End Get
            End Property
            ReadOnly Property FileTypeId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_FileTypeId)
                End Get
            End Property
            ReadOnly Property SynchronizeSource As Integer
                Get
                    Return GartaNiaDB.GetInteger(_SynchronizeSource)
                End Get
            End Property
            ReadOnly Property HasWebPage As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_HasWebPage)
                End Get
            End Property
            ''' <summary>
            ''' Despite the Is prefix, this column is read as an Integer, so callers test it against
            ''' numbers, not True or False.
            ''' </summary>
            ReadOnly Property IsImageFolder As Integer
                Get
                    Return GartaNiaDB.GetInteger(_IsImageFolder)
                End Get
            End Property
            ReadOnly Property HasDocumentsOrDocumentShortCuts As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_HasDocumentsOrDocumentShortCuts)
                End Get
            End Property
            ReadOnly Property FileTitle As String
                Get
                    Return GartaNiaDB.GetString(_FileTitle)
                End Get
            End Property
            ReadOnly Property FileNumber As String
                Get
                    Return GartaNiaDB.GetString(_FileNumber)
                End Get
            End Property
            ''' <summary>
            ''' This is the second property over _PACReferenceId; it returns the same value as
            ''' PACReferenceiId above.
            ''' </summary>
            ReadOnly Property PACReferenceId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_PACReferenceId)
                End Get
            End Property
            ReadOnly Property ParentFileRefNodeId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ParentFileRefNodeId)
                End Get
            End Property
            ReadOnly Property ParentFileNodeType As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ParentFileNodeType)
                End Get
            End Property
            ''' <summary>
            ''' ItemCount is read like any other Integer column from the current row. The wrapper
            ''' does not count anything itself.
            ''' </summary>
            ReadOnly Property ItemCount As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ItemCount)
                End Get
            End Property
        End Class

        Private Partial Class OrganizationHierachy_LoadAutomaticDiscardingArchieveDocumentsByParent
            Inherits Provider.StoredProcedureWrapperBase

            ''' <summary>
            ''' These five getters mirror the discarding properties of the items wrapper, with the
            ''' same helper calls, including the -1 argument for CertifiedBySigning. Each reads the
            ''' current row at the index held in the field of the same name, so those fields must
            ''' hold real column indexes before a read.
            ''' </summary>
            ReadOnly Property CertifiedBySigning As Integer
                Get
                    Return GartaNiaDB.GetIntegerButZeroNotConsiderAsNull(_CertifiedBySigning, -1)
                End Get
            End Property
            ReadOnly Property AutomaticDiscardingCodeId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_AutomaticDiscardingCodeId)
                End Get
            End Property
            ReadOnly Property AutomaticDiscardingCodeName As String
                Get
                    Return GartaNiaDB.GetString(_AutomaticDiscardingCodeName)
                End Get
            End Property
            ReadOnly Property AutomaticDiscardedDate As DateTime
                Get
                    Return GartaNiaDB.GetDateTime(_AutomaticDiscardedDate)
                End Get
            End Property
            ReadOnly Property AutomaticDiscardingState As DiscardingState
                Get
                    Return CType(GartaNiaDB.GetInteger(_AutomaticDiscardingState), DiscardingState)
                End Get
            End Property
        End Class

        Private Partial Class OrganizationHierachy_LoadTemplateArchiveDocumentsByParent
            Inherits Provider.StoredProcedureWrapperBase

            ''' <summary>
            ''' These are index fields for the template-archive documents result set, in the same
            ''' role as those of the items wrapper: each holds a column index, not a value, and
            ''' stays 0 until assigned. This set has no _Id field; it starts with _DocumentId and
            ''' _RefNodeId.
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
            Private _Attachments As Integer
            Private _FileId As Integer
            Private _Number As Integer
            Private _MajorVersion As Integer
            Private _MinorVersion As Integer
            Private _Published As Integer
            Private _PublishedBy As Integer
            Private _PublishedBy_Name As Integer
            Private _IsOffline As Integer
            Private _PathToPreview As Integer
            Private _PathToThumbnail As Integer
            Private _ImageSize As Integer
            Private _Deleted As Integer
            Private _DeletedRefNodeId As Integer
            Private _DeletedNodeType As Integer
            Private _DeletedDate As Integer
            Private _DeletedBy As Integer
            Private _ReadOnlyExtension As Integer
            Private _TypeName As Integer
            Private _HasNotes As Integer
            Private _Link As Integer
            Private _LinkType As Integer
            Private _DocumentTypeId As Integer
            ''' <summary>
            ''' _IsEncripted and _EncriptContractName appear only in this wrapper; the items wrapper
            ''' declares no index for either.
            ''' </summary>
            Private _IsEncripted As Integer
            Private _EncriptContractName As Integer
            Private _TasksCount As Integer
            Private _FullOffline As Integer
            Private _FileStatus As Integer
            Private _Description As Integer
            Private _MailListId As Integer
            ''' <summary>
            ''' _ParentFileIsLocked is the last index in this set. It shares its name with a field
            ''' of the items wrapper, but each class keeps its own copy, so assigning one leaves the
            ''' other unchanged.
            ''' </summary>
            Private _ParentFileIsLocked As Integer

            ''' <summary>
            ''' As in the items wrapper, the constructor only forwards the reader to
            ''' StoredProcedureWrapperBase and assigns none of the index fields above.
            ''' </summary>
            Public Sub New(dataReader As Microsoft.Data.SqlClient.SqlDataReader)
                MyBase.New(dataReader)
            End Sub

        End Class

    End Class

End Namespace

' Gives typed, read-only access to the current row of a SqlDataReader for two stored-procedure
' result sets: one lists folders and one lists documents, each under a parent and each carrying
' automatic-discarding columns. Each nested class inherits Provider.StoredProcedureWrapperBase and
' overrides GetOrdinal, which turns column names into zero-based positions once and keeps them in
' Integer fields. Every property then passes its cached position to a typed GartaNiaDB getter, so
' each value comes from whichever row GartaNiaDB.SQLDataReader is on at the moment of the read.
' The two classes share many column names but not always the types or the property names, so code
' that handles both kinds of row must treat them as separate shapes. GetOrdinal has to run before
' any property is read, because the properties use only the cached positions.
Imports System.ComponentModel
Imports System.Drawing.Imaging
Imports StringHelperFunctions

Imports GartaNia.Fundamentals.Classes
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.DatabaseWrapper
Imports GartaNia.Fundamentals.Model.Providers
#Const DEBUG_LOGCONTENTS = False

Namespace Model.Providers.Database

    Partial Public Class OrganizationHierachy
        Inherits Providers.OrganizationHierachy



#Region " Load Automatic Discarding Archieve Folders By Parent"
        Partial Private Class OrganizationHierachy_LoadAutomaticDiscardingArchieveFoldersByParent
            Inherits Provider.StoredProcedureWrapperBase
            ''' <summary>
            ''' Looks up all 35 folder columns by name so the properties can read by position.
            ''' Because the lookup is by name, the stored procedure may reorder its columns freely,
            ''' but renaming or dropping any of these 35 makes SqlDataReader.GetOrdinal throw
            ''' IndexOutOfRangeException here, before any row is read.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                ' Each name must match a column the procedure returns. SqlDataReader.GetOrdinal
                ' tries a case-sensitive match first, then a case-insensitive one. If two columns
                ' share a name, the first one wins.
                _FolderID = GartaNiaDB.SQLDataReader.GetOrdinal("FolderID")
                ' Ordinals start at 0. If the procedure returns RefNodeId as its second column,
                ' _RefNodeId becomes 1, and the RefNodeId property reads column 1 on every row
                ' until GetOrdinal runs again.
                _RefNodeId = GartaNiaDB.SQLDataReader.GetOrdinal("RefNodeId")
                ' RefNodeId and NodeType are resolved as a pair here and in the document class as
                ' well, so both row shapes carry the same two columns under the same property
                ' names.
                _NodeType = GartaNiaDB.SQLDataReader.GetOrdinal("NodeType")
                _Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
                _Description = GartaNiaDB.SQLDataReader.GetOrdinal("Description")
                _Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
                _CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
                ' The display-name columns are looked up next to their id columns, but each one is
                ' a separate column. Nothing here checks that CreatedBy_Name belongs to the id in
                ' CreatedBy; they agree only as far as the procedure's data does.
                _CreatedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy_Name")
                _LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("LastEdited")
                _LastEditedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy")
                _LastEditedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy_Name")
                _IsOffline = GartaNiaDB.SQLDataReader.GetOrdinal("IsOffline")
                _IsImageFolder = GartaNiaDB.SQLDataReader.GetOrdinal("IsImageFolder")
                _HasNotes = GartaNiaDB.SQLDataReader.GetOrdinal("HasNotes")
                _FullOffline = GartaNiaDB.SQLDataReader.GetOrdinal("FullOffline")
                ' FileId and FileFileId are two distinct columns, and each needs its own lookup.
                ' If the result set had only one of them, this method would throw on the other.
                _FileId = GartaNiaDB.SQLDataReader.GetOrdinal("FileId")
                _FileFileId = GartaNiaDB.SQLDataReader.GetOrdinal("FileFileId")
                _FileTitle = GartaNiaDB.SQLDataReader.GetOrdinal("FileTitle")
                _FileNumber = GartaNiaDB.SQLDataReader.GetOrdinal("FileNumber")
                _FileStatus = GartaNiaDB.SQLDataReader.GetOrdinal("FileStatus")
                ' The longest name in this list still has to match a result-set column in full,
                ' apart from letter case; a partial or abbreviated name is not accepted by
                ' GetOrdinal.
                _HasDocumentsOrDocumentShortCuts = GartaNiaDB.SQLDataReader.GetOrdinal("HasDocumentsOrDocumentShortCuts")
                _Type = GartaNiaDB.SQLDataReader.GetOrdinal("Type")
                ' The permission root is split into a record id and a table id. Both are read as
                ' Integers, and the pair is only meaningful together, so neither column can be
                ' dropped on its own.
                _PermissionRootRecordId = GartaNiaDB.SQLDataReader.GetOrdinal("PermissionRootRecordId")
                _PermissionRootTableId = GartaNiaDB.SQLDataReader.GetOrdinal("PermissionRootTableId")
                _PermissionsDisconnected = GartaNiaDB.SQLDataReader.GetOrdinal("PermissionsDisconnected")
                ' The parent file is identified by a RefNodeId and NodeType pair of its own, the
                ' same shape the row uses for itself in the two lookups near the top of this
                ' method.
                _ParentFileRefNodeId = GartaNiaDB.SQLDataReader.GetOrdinal("ParentFileRefNodeId")
                _ParentFileNodeType = GartaNiaDB.SQLDataReader.GetOrdinal("ParentFileNodeType")
                _Locked = GartaNiaDB.SQLDataReader.GetOrdinal("Locked")
                _PACReferenceId = GartaNiaDB.SQLDataReader.GetOrdinal("PACReferenceId")
                ' The folder result set has five discarding columns, where the document result set
                ' has four; AutomaticDiscardingConflict is the extra one and is resolved only in
                ' this class.
                _AutomaticDiscardingCodeId = GartaNiaDB.SQLDataReader.GetOrdinal("AutomaticDiscardingCodeId")
                _AutomaticDiscardingCodeName = GartaNiaDB.SQLDataReader.GetOrdinal("AutomaticDiscardingCodeName")
                _AutomaticDiscardedDate = GartaNiaDB.SQLDataReader.GetOrdinal("AutomaticDiscardedDate")
                _AutomaticDiscardingState = GartaNiaDB.SQLDataReader.GetOrdinal("AutomaticDiscardingState")
                _AutomaticDiscardingConflict = GartaNiaDB.SQLDataReader.GetOrdinal("AutomaticDiscardingConflict")
                ' HasSubFiles is the last lookup. Because every lookup is by name, where this
                ' column sits in the result set does not matter.
                _HasSubFiles = GartaNiaDB.SQLDataReader.GetOrdinal("HasSubFiles")
            End Sub

            ''' <summary>
            ''' Every getter takes its value from whichever row the reader is positioned on. Reading
            ''' a property before the reader is on a row, or after it has moved past the last row,
            ''' depends on GartaNiaDB and on SqlDataReader, not on this class.
            ''' </summary>
            Public ReadOnly Property FolderID As Integer
                Get
                    ' GetInteger is given a position, not a name. Reading FolderID on each of 500
                    ' rows costs no name search, because the search happened once in GetOrdinal.
                    Return GartaNiaDB.GetInteger(_FolderID)
                End Get
            End Property

            Public ReadOnly Property RefNodeId As Integer
                Get
                    ' Both row classes read RefNodeId as an Integer from a column of the same
                    ' name, so a caller can take this value from either kind of row in the same
                    ' way.
                    Return GartaNiaDB.GetInteger(_RefNodeId)
                End Get
            End Property

            Public ReadOnly Property NodeType As Integer
                Get
                    ' NodeType is handed back as a plain Integer, and no conversion to an enum
                    ' takes place here, unlike AutomaticDiscardingState further down this class.
                    Return GartaNiaDB.GetInteger(_NodeType)
                End Get
            End Property

            Public ReadOnly Property Name As String
                Get
                    ' Name is the folder's text label. The document rows have no Name property;
                    ' their text label is read from a column named Title.
                    Return GartaNiaDB.GetString(_Name)
                End Get
            End Property

            Public ReadOnly Property Description As String
                Get
                    ' Description is read as a String, and this class applies no trimming or
                    ' length limit to it.
                    Return GartaNiaDB.GetString(_Description)
                End Get
            End Property

            ''' <summary>
            ''' Null handling for date columns is whatever GartaNiaDB.GetDateTime does. This class
            ''' adds no default of its own.
            ''' </summary>
            Public ReadOnly Property Created As Date
                Get
                    Return GartaNiaDB.GetDateTime(_Created)
                End Get
            End Property

            Public ReadOnly Property CreatedBy As Integer
                Get
                    ' CreatedBy is a numeric id read on its own. Its matching text is read from a
                    ' separate column by CreatedBy_Name.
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
                    ' LastEdited goes through the same GetDateTime call as Created, so the two
                    ' dates of one row follow identical conversion rules.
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

            ''' <summary>
            ''' In the folder row IsOffline is exposed as an Integer, while the document row exposes
            ''' its IsOffline as a Boolean. Code that handles both kinds of row must not assume one
            ''' type for this property.
            ''' </summary>
            Public ReadOnly Property IsOffline As Integer
                Get
                    Return GartaNiaDB.GetInteger(_IsOffline)
                End Get
            End Property

            Public ReadOnly Property IsImageFolder As Integer
                Get
                    ' IsImageFolder is an Integer while HasNotes just below is a Boolean. Under
                    ' Option Strict On an Integer cannot stand directly as an If condition, so a
                    ' test on it has to compare it with a number, such as IsImageFolder <> 0.
                    Return GartaNiaDB.GetInteger(_IsImageFolder)
                End Get
            End Property

            Public ReadOnly Property HasNotes As Boolean
                Get
                    ' HasNotes goes through GetBoolean, so the caller receives True or False
                    ' directly rather than a number.
                    Return GartaNiaDB.GetBoolean(_HasNotes)
                End Get
            End Property

            ''' <summary>
            ''' FullOffline is an Integer here and in the document row alike, so any meaning given
            ''' to particular values comes from the stored procedure, not from this class.
            ''' </summary>
            Public ReadOnly Property FullOffline As Integer
                Get
                    Return GartaNiaDB.GetInteger(_FullOffline)
                End Get
            End Property

            Public ReadOnly Property FileId As Integer
                Get
                    ' FileId and FileFileId read different columns, so a row can hold different
                    ' numbers in the two even though the names are alike.
                    Return GartaNiaDB.GetInteger(_FileId)
                End Get
            End Property

            Public ReadOnly Property FileFileId As Integer
                Get
                    ' Like FileId, this value is read as an Integer, with no check here that it
                    ' refers to any existing record.
                    Return GartaNiaDB.GetInteger(_FileFileId)
                End Get
            End Property

            Public ReadOnly Property FileTitle As String
                Get
                    Return GartaNiaDB.GetString(_FileTitle)
                End Get
            End Property

            Public ReadOnly Property FileNumber As String
                Get
                    ' FileNumber is text, not a number, so values such as "A-12" survive intact.
                    ' Sorting on it follows string rules, where "100" comes before "20".
                    Return GartaNiaDB.GetString(_FileNumber)
                End Get
            End Property

            Public ReadOnly Property FileStatus As Integer
                Get
                    ' FileStatus is exposed as a raw Integer. Unlike AutomaticDiscardingState, it
                    ' is not cast to an enum here.
                    Return GartaNiaDB.GetInteger(_FileStatus)
                End Get
            End Property

            Public ReadOnly Property HasDocumentsOrDocumentShortCuts As Boolean
                Get
                    ' This single Boolean covers documents and document shortcuts alike; the row
                    ' gives no way to tell the two apart.
                    Return GartaNiaDB.GetBoolean(_HasDocumentsOrDocumentShortCuts)
                End Get
            End Property

            Public ReadOnly Property Type As Integer
                Get
                    ' Type is an Integer here and in the document class alike; in both classes it
                    ' is a separate column from NodeType.
                    Return GartaNiaDB.GetInteger(_Type)
                End Get
            End Property

            Public ReadOnly Property PermissionRootRecordId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_PermissionRootRecordId)
                End Get
            End Property

            Public ReadOnly Property PermissionRootTableId As Integer
                Get
                    ' PermissionRootTableId tells which table PermissionRootRecordId belongs to,
                    ' so the two must be read from the same row to make sense together.
                    Return GartaNiaDB.GetInteger(_PermissionRootTableId)
                End Get
            End Property

            Public ReadOnly Property PermissionsDisconnected As Boolean
                Get
                    ' PermissionsDisconnected is a Boolean in both row classes, read the same way
                    ' from a column of the same name.
                    Return GartaNiaDB.GetBoolean(_PermissionsDisconnected)
                End Get
            End Property

            Public ReadOnly Property ParentFileRefNodeId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ParentFileRefNodeId)
                End Get
            End Property

            Public ReadOnly Property ParentFileNodeType As Integer
                Get
                    ' ParentFileNodeType is read in the same way as the row's own NodeType, an
                    ' unconverted Integer.
                    Return GartaNiaDB.GetInteger(_ParentFileNodeType)
                End Get
            End Property

            Public ReadOnly Property Locked As Boolean
                Get
                    ' The folder row has a single Locked flag. The document row adds a separate
                    ' ParentFileIsLocked flag.
                    Return GartaNiaDB.GetBoolean(_Locked)
                End Get
            End Property

            Public ReadOnly Property PACReferenceId As Integer
                Get
                    ' The folder class exposes this column under the property name PACReferenceId.
                    ' The document class reads a column of the same name through a property named
                    ' PACReferenceiId, so shared code has to use the right name for each row.
                    Return GartaNiaDB.GetInteger(_PACReferenceId)
                End Get
            End Property

            ''' <summary>
            ''' The discarding code appears twice, as an id and as a display name. Both come from
            ''' the same row, so they match only as far as the stored procedure joins them.
            ''' </summary>
            Public ReadOnly Property AutomaticDiscardingCodeId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_AutomaticDiscardingCodeId)
                End Get
            End Property

            Public ReadOnly Property AutomaticDiscardingCodeName As String
                Get
                    ' This display name is returned as text exactly as the column holds it; it is
                    ' not looked up again from AutomaticDiscardingCodeId.
                    Return GartaNiaDB.GetString(_AutomaticDiscardingCodeName)
                End Get
            End Property

            ''' <summary>
            ''' AutomaticDiscardedDate is a Date value type, so it can never be Nothing. A database
            ''' NULL surfaces as whatever GartaNiaDB.GetDateTime returns for it.
            ''' </summary>
            Public ReadOnly Property AutomaticDiscardedDate As Date
                Get
                    Return GartaNiaDB.GetDateTime(_AutomaticDiscardedDate)
                End Get
            End Property

            ''' <summary>
            ''' CType from Integer to an enum does no range check. A stored value that is not a
            ''' defined DiscardingState member still comes back as that raw number typed as
            ''' DiscardingState, so a Select Case on the result should have a Case Else.
            ''' </summary>
            Public ReadOnly Property AutomaticDiscardingState As DiscardingState
                Get
                    Return CType(GartaNiaDB.GetInteger(_AutomaticDiscardingState), DiscardingState)
                End Get
            End Property

            ''' <summary>
            ''' This flag exists only on the folder row, so document rows carry no discarding
            ''' conflict of their own.
            ''' </summary>
            Public ReadOnly Property AutomaticDiscardingConflict As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_AutomaticDiscardingConflict)
                End Get
            End Property

            ''' <summary>
            ''' HasSubFiles exists only on the folder row. It tells a caller whether a folder has
            ''' more levels below it without issuing a further query.
            ''' </summary>
            Public ReadOnly Property HasSubFiles As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_HasSubFiles)
                End Get
            End Property

        End Class
#End Region

#Region " Load Automatic Discarding Archieve Documents By Parent"
        Partial Private Class OrganizationHierachy_LoadAutomaticDiscardingArchieveDocumentsByParent
            Inherits Provider.StoredProcedureWrapperBase
            ''' <summary>
            ''' Column ordinals for the document rows that are due for automatic discarding under a
            ''' parent. As in the folder class, these are positions, not values, and the 92 names
            ''' resolved in GetOrdinal all have to be present in the result set.
            ''' </summary>
            Private _DocumentId As Integer
            ''' <summary>
            ''' Each field holds a zero-based column position, not a column value. Integer fields
            ''' start at 0, so until GetOrdinal has filled them every property would read column 0
            ''' of whatever row is current.
            ''' </summary>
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
            Private _IsEncripted As Integer
            Private _EncriptContractName As Integer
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
            Private _documentProjectTitle As Integer
            Private _ArchivingAction As Integer
            Private _LetterMailingListId As Integer
            Private _PublicAccess As Integer
            Private _EmailGroupName As Integer
            Private _ShowIconInGreyTone As Integer
            Private _ShowConfidentialIcon As Integer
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
            Private _AutomaticDiscardingCodeId As Integer
            Private _AutomaticDiscardingCodeName As Integer
            Private _AutomaticDiscardedDate As Integer
            Private _AutomaticDiscardingState As Integer

            ''' <summary>
            ''' The reader is handed straight to the base wrapper, and this class keeps no reference
            ''' of its own. Every read goes through GartaNiaDB.SQLDataReader, so its lifetime and
            ''' positioning are governed there.
            ''' </summary>
            Public Sub New(dataReader As Microsoft.Data.SqlClient.SqlDataReader)
                ' The Visual Basic compiler requires MyBase.New to be the first statement of a
                ' constructor, so nothing can be run on the reader before the base wrapper
                ' receives it.
                MyBase.New(dataReader)
            End Sub

            ''' <summary>
            ''' Resolves all 92 document columns by name. A single missing or renamed column makes
            ''' SqlDataReader.GetOrdinal throw IndexOutOfRangeException, which fails the whole load
            ''' rather than one property.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                ' DocumentId is the document row's own key, in the place FolderID holds in the
                ' folder class. As there, the order of these calls need not follow the column
                ' order of the result set.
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
                ' Number here and FileNumber in the folder class are different column names, so
                ' the two row classes cannot share one lookup list.
                _Number = GartaNiaDB.SQLDataReader.GetOrdinal("Number")
                _MajorVersion = GartaNiaDB.SQLDataReader.GetOrdinal("MajorVersion")
                _MinorVersion = GartaNiaDB.SQLDataReader.GetOrdinal("MinorVersion")
                ' Published, PublishedBy and PublishedBy_Name are three separate lookups, and the
                ' procedure must return all three even for documents that were never published.
                _Published = GartaNiaDB.SQLDataReader.GetOrdinal("Published")
                _PublishedBy = GartaNiaDB.SQLDataReader.GetOrdinal("PublishedBy")
                _PublishedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("PublishedBy_Name")
                _IsOffline = GartaNiaDB.SQLDataReader.GetOrdinal("IsOffline")
                _PathToPreview = GartaNiaDB.SQLDataReader.GetOrdinal("PathToPreview")
                _PathToThumbnail = GartaNiaDB.SQLDataReader.GetOrdinal("PathToThumbnail")
                _ImageSize = GartaNiaDB.SQLDataReader.GetOrdinal("ImageSize")
                ' Deleted comes with four related columns: the deleted node's RefNodeId and
                ' NodeType, the date and the user. All five must be present in the result set.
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
                ' Each of these long, descriptive names is matched against the result set exactly
                ' as written, allowing only for case.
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
                ' IdentityValue and IdentityType are resolved as a pair, but each one still needs
                ' its own matching column.
                _IdentityValue = GartaNiaDB.SQLDataReader.GetOrdinal("IdentityValue")
                _IdentityType = GartaNiaDB.SQLDataReader.GetOrdinal("IdentityType")
                _Discussed = GartaNiaDB.SQLDataReader.GetOrdinal("Discussed")
                _DocumentProjectNumber = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentProjectNumber")
                ' Only the quoted column name matters for the lookup. The field's own spelling has
                ' no effect on which column is read.
                _documentProjectTitle = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentProjectTitle")
                _ArchivingAction = GartaNiaDB.SQLDataReader.GetOrdinal("ArchivingAction")
                _LetterMailingListId = GartaNiaDB.SQLDataReader.GetOrdinal("LetterMailingListId")
                _PublicAccess = GartaNiaDB.SQLDataReader.GetOrdinal("PublicAccess")
                _EmailGroupName = GartaNiaDB.SQLDataReader.GetOrdinal("EmailGroupName")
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
                ' The signing columns run together here: IsInProcessSigning,
                ' EnvelopesSubStatusesBitSum and CertifiedBySigning are each resolved by their own
                ' name.
                _IsInProcessSigning = GartaNiaDB.SQLDataReader.GetOrdinal("IsInProcessSigning")
                _EnvelopesSubStatusesBitSum = GartaNiaDB.SQLDataReader.GetOrdinal("EnvelopesSubStatusesBitSum")
                _CertifiedBySigning = GartaNiaDB.SQLDataReader.GetOrdinal("CertifiedBySigning")
                ' The four discarding columns come last in both classes. Any column the procedure
                ' adds must still be looked up by name here; appending it to the result set alone
                ' exposes nothing.
                _AutomaticDiscardingCodeId = GartaNiaDB.SQLDataReader.GetOrdinal("AutomaticDiscardingCodeId")
                _AutomaticDiscardingCodeName = GartaNiaDB.SQLDataReader.GetOrdinal("AutomaticDiscardingCodeName")
                _AutomaticDiscardedDate = GartaNiaDB.SQLDataReader.GetOrdinal("AutomaticDiscardedDate")
                _AutomaticDiscardingState = GartaNiaDB.SQLDataReader.GetOrdinal("AutomaticDiscardingState")
            End Sub

            Public ReadOnly Property DocumentId As Integer
                Get
                    ' DocumentId is read through the ordinal cached in GetOrdinal, so each call
                    ' costs one typed read and no name lookup.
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
                    ' Title is the document's text label, where the folder row uses Name. Code
                    ' that shows labels for both kinds of row must read a different property for
                    ' each.
                    Return GartaNiaDB.GetString(_Title)
                End Get
            End Property

            Public ReadOnly Property CheckOutTo As Integer
                Get
                    ' CheckOutTo is read as an Integer id, not as a user name. CheckOutDate
                    ' further down holds the matching time.
                    Return GartaNiaDB.GetInteger(_CheckOutTo)
                End Get
            End Property

            Public ReadOnly Property Extension As String
                Get
                    ' Extension is returned as stored, so whether it carries a leading dot depends
                    ' on the data, not on this class.
                    Return GartaNiaDB.GetString(_Extension)
                End Get
            End Property

            Public ReadOnly Property Created As Date
                Get
                    ' The document row reads Created through the same GetDateTime call as the
                    ' folder row, so both kinds of row follow one set of date rules.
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
                    ' LastEditedBy is the numeric id, and LastEditedBy_Name below carries the
                    ' matching text from its own column.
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
                    ' NearestOUName has no counterpart in the folder class; it is read only from
                    ' document rows.
                    Return GartaNiaDB.GetString(_NearestOUName)
                End Get
            End Property

            Public ReadOnly Property Summary As String
                Get
                    Return GartaNiaDB.GetString(_Summary)
                End Get
            End Property

            Public ReadOnly Property Attachments As Integer
                Get
                    ' Attachments is an Integer, while HasAttachment near the end of the class is
                    ' a Boolean read from a different column. A row can report a count of 3 here
                    ' and its own value in the flag.
                    Return GartaNiaDB.GetInteger(_Attachments)
                End Get
            End Property

            Public ReadOnly Property FileId As Integer
                Get
                    ' FileId exists in both row classes as an Integer read from a column of the
                    ' same name.
                    Return GartaNiaDB.GetInteger(_FileId)
                End Get
            End Property

            Public ReadOnly Property Number As String
                Get
                    Return GartaNiaDB.GetString(_Number)
                End Get
            End Property

            ''' <summary>
            ''' MajorVersion and MinorVersion are separate integers, so a version shown as 3.10 is
            ''' read as 3 and 10. Comparing them as one decimal number would rank 3.10 below 3.9.
            ''' </summary>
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

            ''' <summary>
            ''' Published is a Date value type and cannot be Nothing. An unpublished document's date
            ''' is whatever GartaNiaDB.GetDateTime yields for a NULL column.
            ''' </summary>
            Public ReadOnly Property Published As Date
                Get
                    Return GartaNiaDB.GetDateTime(_Published)
                End Get
            End Property

            Public ReadOnly Property PublishedBy As Integer
                Get
                    ' PublishedBy is the Integer id for Published; its matching text comes from
                    ' the separate PublishedBy_Name column.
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
                    Return GartaNiaDB.GetBoolean(_IsOffline)
                End Get
            End Property

            Public ReadOnly Property PathToPreview As String
                Get
                    ' Preview and thumbnail paths are returned as plain strings. No check is made
                    ' here that a file exists at either path.
                    Return GartaNiaDB.GetString(_PathToPreview)
                End Get
            End Property

            Public ReadOnly Property PathToThumbnail As String
                Get
                    Return GartaNiaDB.GetString(_PathToThumbnail)
                End Get
            End Property

            ''' <summary>
            ''' ImageSize comes back as text, so any width or height in it has to be parsed by the
            ''' caller.
            ''' </summary>
            Public ReadOnly Property ImageSize As String
                Get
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
                    ' DeletedRefNodeId and DeletedNodeType are the same kind of pair as RefNodeId
                    ' and NodeType, read as two Integers.
                    Return GartaNiaDB.GetInteger(_DeletedRefNodeId)
                End Get
            End Property

            Public ReadOnly Property DeletedNodeType As Integer
                Get
                    Return GartaNiaDB.GetInteger(_DeletedNodeType)
                End Get
            End Property

            ''' <summary>
            ''' DeletedDate behaves like the other dates: it is a value type, and NULL handling is
            ''' left entirely to GartaNiaDB.GetDateTime.
            ''' </summary>
            Public ReadOnly Property DeletedDate As Date
                Get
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
                    ' ReadOnlyExtension is a Boolean read from its own column; it is not worked
                    ' out from the Extension text.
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
                    ' Link is text and LinkType is an Integer. They come from two columns, and the
                    ' type is not used here to check the link.
                    Return GartaNiaDB.GetInteger(_LinkType)
                End Get
            End Property

            Public ReadOnly Property DocumentTypeId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_DocumentTypeId)
                End Get
            End Property

            Public ReadOnly Property IsEncripted As Boolean
                Get
                    ' IsEncripted and EncriptContractName are read independently, so the flag and
                    ' the name can be checked separately.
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
                    ' TasksCount is a stored count taken from the row; this class does not count
                    ' anything itself.
                    Return GartaNiaDB.GetInteger(_TasksCount)
                End Get
            End Property

            Public ReadOnly Property FullOffline As Integer
                Get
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
                    ' MailListId and LetterMailingListId further down are two different columns,
                    ' both read as Integers.
                    Return GartaNiaDB.GetInteger(_MailListId)
                End Get
            End Property


            Public ReadOnly Property CheckOutDate As Date
                Get
                    ' CheckOutDate goes through GetDateTime like every other date here, so a
                    ' document that is not checked out still yields a Date value, never Nothing.
                    Return GartaNiaDB.GetDateTime(_CheckOutDate)
                End Get
            End Property

            ''' <summary>
            ''' The only 64-bit read in this class. A Long holds sizes above 2,147,483,647 bytes
            ''' (about 2 GiB), which is the ceiling an Integer would impose. A 3,000,000,000-byte
            ''' file fits here but would not fit in an Integer.
            ''' </summary>
            Public ReadOnly Property FileSize As Long
                Get
                    Return GartaNiaDB.GetLong(_FileSize)
                End Get
            End Property

            Public ReadOnly Property Type As Integer
                Get
                    ' Type, TypeName and DocumentTypeId are three separate columns. Type and
                    ' DocumentTypeId are Integers, TypeName is text, and nothing here ties them
                    ' together.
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
                    ' StatusName is the text beside the Integer Status. Both come from the same
                    ' row, and they match only as far as the procedure's data does.
                    Return GartaNiaDB.GetString(_StatusName)
                End Get
            End Property

            Public ReadOnly Property ShortCutAttachments As Integer
                Get
                    ' ShortCutAttachments is its own Integer column, read separately from the
                    ' Attachments count.
                    Return GartaNiaDB.GetInteger(_ShortCutAttachments)
                End Get
            End Property

            Public ReadOnly Property DocumentIsUsedAsLetterMergeSource As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_DocumentIsUsedAsLetterMergeSource)
                End Get
            End Property

            Public ReadOnly Property OutlookItemKind As Integer
                Get
                    ' OutlookItemKind is returned as an Integer without any enum cast, so the
                    ' caller interprets each value.
                    Return GartaNiaDB.GetInteger(_OutlookItemKind)
                End Get
            End Property

            Public ReadOnly Property CustomData As String
                Get
                    ' CustomData is returned as one string with no parsing, so any structure
                    ' inside it is for the caller to read.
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
                    ' TemplateId is an Integer while TemplateVersion is text, so the two are read
                    ' and compared in different ways.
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
                    ' IsPublishedOnExternalSite is a plain Boolean read. This class does not check
                    ' anything against the Published date or the PublishedBy columns.
                    Return GartaNiaDB.GetBoolean(_IsPublishedOnExternalSite)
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

            ''' <summary>
            ''' TemplateVersion is kept as text rather than split into numbers, so comparing two
            ''' template versions is up to the caller.
            ''' </summary>
            Public ReadOnly Property TemplateVersion As String
                Get
                    Return GartaNiaDB.GetString(_TemplateVersion)
                End Get
            End Property

            Public ReadOnly Property DocumentIsBeingEditedNow As Boolean
                Get
                    ' DocumentIsBeingEditedNow holds the value as of the moment the procedure ran.
                    ' Reading the property again later returns the same stored value for that row.
                    Return GartaNiaDB.GetBoolean(_DocumentIsBeingEditedNow)
                End Get
            End Property

            ''' <summary>
            ''' Length is exposed as a String, unlike FileSize, so it cannot be used in arithmetic
            ''' without parsing first.
            ''' </summary>
            Public ReadOnly Property Length As String
                Get
                    Return GartaNiaDB.GetString(_Length)
                End Get
            End Property

            ''' <summary>
            ''' IdentityValue is text and IdentityType is an Integer. The two are read
            ''' independently, and the type is not used here to interpret the value.
            ''' </summary>
            Public ReadOnly Property IdentityValue As String
                Get
                    Return GartaNiaDB.GetString(_IdentityValue)
                End Get
            End Property

            Public ReadOnly Property IdentityType As Integer
                Get
                    Return GartaNiaDB.GetInteger(_IdentityType)
                End Get
            End Property

            Public ReadOnly Property Discussed As Boolean
                Get
                    ' Discussed is read as a Boolean with no count behind it, unlike TasksCount.
                    Return GartaNiaDB.GetBoolean(_Discussed)
                End Get
            End Property

            Public ReadOnly Property DocumentProjectNumber As String
                Get
                    Return GartaNiaDB.GetString(_DocumentProjectNumber)
                End Get
            End Property

            Public ReadOnly Property DocumentProjectTitle As String
                Get
                    ' This property reads the field spelled _documentProjectTitle, which
                    ' GetOrdinal fills from the DocumentProjectTitle column.
                    Return GartaNiaDB.GetString(_documentProjectTitle)
                End Get
            End Property

            Public ReadOnly Property ArchivingAction As Integer
                Get
                    ' ArchivingAction stays a raw Integer, while DocumentDirection below is cast
                    ' to an enum. Only the cast properties give a caller typed values to switch
                    ' on.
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
                    ' PublicAccess is an Integer, not a Boolean, so it can hold more than two
                    ' values.
                    Return GartaNiaDB.GetInteger(_PublicAccess)
                End Get
            End Property

            Public ReadOnly Property EmailGroupName As String
                Get
                    Return GartaNiaDB.GetString(_EmailGroupName)
                End Get
            End Property

            Public ReadOnly Property ShowIconInGreyTone As Boolean
                Get
                    ' ShowIconInGreyTone and ShowConfidentialIcon are read from two columns of
                    ' their own; this class does not derive them from any other flag.
                    Return GartaNiaDB.GetBoolean(_ShowIconInGreyTone)
                End Get
            End Property

            Public ReadOnly Property ShowConfidentialIcon As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_ShowConfidentialIcon)
                End Get
            End Property

            ''' <summary>
            ''' Reads the PACReferenceId column. Callers reach it through this property name.
            ''' </summary>
            Public ReadOnly Property PACReferenceiId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_PACReferenceId)
                End Get
            End Property

            Public ReadOnly Property AgendaItemId As Integer
                Get
                    ' AgendaItemId is an Integer read with no check that the referenced item
                    ' exists.
                    Return GartaNiaDB.GetInteger(_AgendaItemId)
                End Get
            End Property

            Public ReadOnly Property UseAsSource As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_UseAsSource)
                End Get
            End Property

            Public ReadOnly Property Viewed As Boolean
                Get
                    ' Viewed is a Boolean read from the row, so its value is whatever the
                    ' procedure returned for this document.
                    Return GartaNiaDB.GetBoolean(_Viewed)
                End Get
            End Property

            Public ReadOnly Property LatestActiveVersion_Description As String
                Get
                    ' This text and LatestActiveVersion_Approved below describe the latest active
                    ' version. Both are plain reads from the same row.
                    Return GartaNiaDB.GetString(_LatestActiveVersion_Description)
                End Get
            End Property

            ''' <summary>
            ''' As with the discarding state, CType does no range check. An undefined number from
            ''' the database passes through as an undefined DocumentDirection value instead of
            ''' raising an error.
            ''' </summary>
            Public ReadOnly Property DocumentDirection As Fundamentals.Enums.DocumentDirection
                Get
                    Return CType(GartaNiaDB.GetInteger(_DocumentDirection), Fundamentals.Enums.DocumentDirection)
                End Get
            End Property

            ''' <summary>
            ''' SortingKey is returned as a String, so ordering on it is ordinal or culture-based
            ''' depending on how the caller compares, not numeric. For example, "10" sorts before
            ''' "9" in a plain string comparison.
            ''' </summary>
            Public ReadOnly Property SortingKey As String
                Get
                    Return GartaNiaDB.GetString(_SortingKey)
                End Get
            End Property

            Public ReadOnly Property Locked As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_Locked)
                End Get
            End Property

            ''' <summary>
            ''' ParentFileIsLocked is read separately from Locked, so a document can report its
            ''' parent file as locked while its own Locked flag is False, or the other way round.
            ''' </summary>
            Public ReadOnly Property ParentFileIsLocked As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_ParentFileIsLocked)
                End Get
            End Property

            Public ReadOnly Property LatestActiveVersion_Approved As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_LatestActiveVersion_Approved)
                End Get
            End Property

            Public ReadOnly Property HasAttachment As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_HasAttachment)
                End Get
            End Property

            Public ReadOnly Property IsInProcessSigning As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_IsInProcessSigning)
                End Get
            End Property

            ''' <summary>
            ''' The value is returned as a raw Integer with no decoding in this class. Splitting it
            ''' into individual sub-statuses is left to the caller.
            ''' </summary>
            Public ReadOnly Property EnvelopesSubStatusesBitSum As Integer
                Get
                    ' To test one bit, a caller masks the value, for example
                    ' (EnvelopesSubStatusesBitSum And 4) <> 0. For a stored 5 the mask gives 4, so
                    ' the test is True; for a stored 3 it gives 0, so the test is False.
                    Return GartaNiaDB.GetInteger(_EnvelopesSubStatusesBitSum)
                End Get
            End Property
        End Class
#End Region
    End Class
End Namespace

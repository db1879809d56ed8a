' Turns the rows of several stored-procedure result sets into strongly typed read-only properties,
' as private helpers nested inside the database-backed OrganizationHierachy provider. Each wrapper
' receives a SqlDataReader in its constructor and hands it to StoredProcedureWrapperBase. Its
' GetOrdinal override looks up every column by name once and keeps the zero-based position in an
' Integer field. Each property then reads the current row through GartaNiaDB, using that position
' and the typed getter matching the property type. Positions must be resolved before any property
' is read. The wrappers differ only in which columns they expose and how those columns are typed.
#Region "Imports"

Imports System.Text
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Extensions
Imports GartaNia.Fundamentals.Model.Providers.Database.Provider
Imports Microsoft.Data.SqlClient

#End Region

Namespace Model.Providers.Database

    Partial Public Class OrganizationHierachy
        Inherits Providers.OrganizationHierachy

        Partial Private Class OrganizationHierachy_LoadDailyMail
            Inherits Provider.StoredProcedureWrapperBase

            ''' <summary>
            ''' Typed view of one daily-mail row. No property stores a value of its own: each access
            ''' calls GartaNiaDB again with a cached column position, so a caller that needs a value
            ''' after the reader moves on must copy it first.
            ''' </summary>
            Public ReadOnly Property LinkType As Integer
                Get
                    Return GartaNiaDB.GetInteger(_LinkType)
                End Get
            End Property

            ''' <summary>
            ''' Description also appears in the other wrappers, but each property uses the position
            ''' cached by its own class, so it always reads the column of the result set that its
            ''' wrapper was built over.
            ''' </summary>
            Public ReadOnly Property Description As String
                Get
                    Return GartaNiaDB.GetString(_Description)
                End Get
            End Property

            ''' <summary>
            ''' Boolean columns in this row are converted by GartaNiaDB.GetBoolean. What a NULL
            ''' becomes is decided there, not here.
            ''' </summary>
            Public ReadOnly Property Confidential As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_Confidential)
                End Get
            End Property

            ''' <summary>
            ''' Status, Type and OutlookItemKind are returned as raw integers with no enum
            ''' conversion, unlike PermissionRootTableId in the OU wrappers, so what each number
            ''' means is left to the caller.
            ''' </summary>
            Public ReadOnly Property Status As Integer
                Get
                    Return GartaNiaDB.GetInteger(_Status)
                End Get
            End Property

            Public ReadOnly Property Type As Integer
                Get
                    Return GartaNiaDB.GetInteger(_Type)
                End Get
            End Property

            Public ReadOnly Property OutlookItemKind As Integer
                Get
                    Return GartaNiaDB.GetInteger(_OutlookItemKind)
                End Get
            End Property

            ''' <summary>
            ''' HasShortcut is read as a Boolean while ShortCutAttachments further down is a
            ''' separate Integer column; nothing in this class ties one value to the other or checks
            ''' them against each other.
            ''' </summary>
            Public ReadOnly Property HasShortcut As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_HasShortcut)
                End Get
            End Property

            ''' <summary>
            ''' IsEncripted, IsOffline and FullOffline go through GetInteger, not GetBoolean, so
            ''' callers receive the stored number and do their own comparison: a column holding 2
            ''' arrives as 2, not as True.
            ''' </summary>
            Public ReadOnly Property IsEncripted As Integer
                Get
                    Return GartaNiaDB.GetInteger(_IsEncripted)
                End Get
            End Property

            ''' <summary>
            ''' Major and minor version come from two independent columns; joining them, for example
            ''' 3 and 1 into "3.1", is left to whoever reads both properties.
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
            ''' ImageSize is read as text rather than as numbers, so any parsing of its content into
            ''' width and height, if needed, happens outside this class.
            ''' </summary>
            Public ReadOnly Property ImageSize As String
                Get
                    Return GartaNiaDB.GetString(_ImageSize)
                End Get
            End Property

            ''' <summary>
            ''' FileSize is the one value here read with GetLong, a 64-bit integer, so a size such
            ''' as 3,000,000,000 fits, where an Integer would stop at 2,147,483,647.
            ''' </summary>
            Public ReadOnly Property FileSize As Long
                Get
                    Return GartaNiaDB.GetLong(_FileSize)
                End Get
            End Property

            Public ReadOnly Property TypeName As String
                Get
                    Return GartaNiaDB.GetString(_TypeName)
                End Get
            End Property

            Public ReadOnly Property DocumentTypeId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_DocumentTypeId)
                End Get
            End Property

            ''' <summary>
            ''' Attachments is an Integer value taken as stored; this class does not count anything
            ''' itself, it only passes the column through.
            ''' </summary>
            Public ReadOnly Property Attachments As Integer
                Get
                    Return GartaNiaDB.GetInteger(_Attachments)
                End Get
            End Property

            Public ReadOnly Property IsOffline As Integer
                Get
                    Return GartaNiaDB.GetInteger(_IsOffline)
                End Get
            End Property

            Public ReadOnly Property FullOffline As Integer
                Get
                    Return GartaNiaDB.GetInteger(_FullOffline)
                End Get
            End Property

            ''' <summary>
            ''' PathToPreview and PathToThumbnail are returned as plain strings; this class does not
            ''' check that the paths exist or are well formed.
            ''' </summary>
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

            Public ReadOnly Property ReadOnlyExtension As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_ReadOnlyExtension)
                End Get
            End Property

            Public ReadOnly Property HasNotes As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_HasNotes)
                End Get
            End Property

            ''' <summary>
            ''' EncriptContractName is a String column read alongside the Integer IsEncripted; the
            ''' two are separate columns and this class does not check them against each other.
            ''' </summary>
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

            Public ReadOnly Property FileStatus As Integer
                Get
                    Return GartaNiaDB.GetInteger(_FileStatus)
                End Get
            End Property

            Public ReadOnly Property ShortCutAttachments As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ShortCutAttachments)
                End Get
            End Property

            ''' <summary>
            ''' DocumentIsUsedAsLetterMergeSource is typed Integer, not Boolean, so a caller testing
            ''' it as a flag must compare the number itself.
            ''' </summary>
            Public ReadOnly Property DocumentIsUsedAsLetterMergeSource As Integer
                Get
                    Return GartaNiaDB.GetInteger(_DocumentIsUsedAsLetterMergeSource)
                End Get
            End Property

            Public ReadOnly Property IsPublishedOnExternalSite As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_IsPublishedOnExternalSite)
                End Get
            End Property

            Public ReadOnly Property ParentFileIsLocked As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_ParentFileIsLocked)
                End Get
            End Property

        End Class

        ''' <summary>
        ''' Wraps the offline-documents result set, which has the widest column list in this file.
        ''' The constructor only forwards the reader, GetOrdinal fills the position fields, and each
        ''' property gives one typed value of the current row.
        ''' </summary>
        Private Class OrganizationHierachy_LoadOfflineDocuments
            Inherits Provider.StoredProcedureWrapperBase

            ''' <summary>
            ''' Forwarding the reader to the base is the only work done here. The position fields
            ''' keep their default of 0 until GetOrdinal runs, so a property read earlier would read
            ''' column 0 of the row instead of failing.
            ''' </summary>
            Public Sub New(ByVal dataReader As SqlDataReader)

                MyBase.New(dataReader)

            End Sub

            ' Cache ordinal for strongly typed access.
            Private _DocumentId As Integer
            ''' <summary>
            ''' Each field holds a zero-based column index, not a column value. For example, if
            ''' DocumentId is the first column its field is 0, and if RefNodeId is second its field
            ''' is 1. Because lookups are by name, the declaration order here does not have to match
            ''' the column order.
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
            Private _Type As Integer
            Private _Status As Integer
            Private _ShortCutAttachments As Integer
            Private _DocumentIsUsedAsLetterMergeSource As Integer
            Private _OutlookItemKind As Integer
            Private _HasShortcut As Integer
            Private _IsPublishedOnExternalSite As Integer
            Private _Locked As Integer
            Private _ParentFileIsLocked As Integer

            ' Call GetOrdinal for each column to cache values.
            Protected Overrides Sub [GetOrdinal]()

                ' Positions are found by column name, so the procedure may reorder its columns
                ' without any change here. A renamed or dropped column instead makes
                ' SqlDataReader.GetOrdinal throw IndexOutOfRangeException, and every assignment
                ' after the failing one is skipped.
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
                ' The Deleted columns are looked up like all the others. A lookup is made once per
                ' result set, not once per row, so these names must be present even when no row in
                ' the set is deleted.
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
                ' SqlDataReader.GetOrdinal tries an exact-case match first and then a
                ' case-insensitive one, so "Type" and "Status" still resolve if the procedure
                ' returns them as "type" or "STATUS".
                _Type = GartaNiaDB.SQLDataReader.GetOrdinal("Type")
                _Status = GartaNiaDB.SQLDataReader.GetOrdinal("Status")
                _ShortCutAttachments = GartaNiaDB.SQLDataReader.GetOrdinal("ShortCutAttachments")
                _DocumentIsUsedAsLetterMergeSource = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentIsUsedAsLetterMergeSource")
                _OutlookItemKind = GartaNiaDB.SQLDataReader.GetOrdinal("OutlookItemKind")
                _HasShortcut = GartaNiaDB.SQLDataReader.GetOrdinal("HasShortcut")
                _IsPublishedOnExternalSite = GartaNiaDB.SQLDataReader.GetOrdinal("IsPublishedOnExternalSite")
                _Locked = GartaNiaDB.SQLDataReader.GetOrdinal("Locked")
                _ParentFileIsLocked = GartaNiaDB.SQLDataReader.GetOrdinal("ParentFileIsLocked")

            End Sub

            ' Getters
            Public ReadOnly Property DocumentId As Integer
                Get
                    ' DocumentId and RefNodeId are independent columns; this wrapper returns both
                    ' as stored and makes no check that one agrees with the other.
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
                    Return GartaNiaDB.GetString(_Title)
                End Get
            End Property

            Public ReadOnly Property CheckOutTo As Integer
                Get
                    ' An Integer property has no Nothing state of its own, so whatever GetInteger
                    ' returns for a NULL CheckOutTo column cannot be told apart here from a stored
                    ' number.
                    Return GartaNiaDB.GetInteger(_CheckOutTo)
                End Get
            End Property

            Public ReadOnly Property Extension As String
                Get
                    Return GartaNiaDB.GetString(_Extension)
                End Get
            End Property

            ''' <summary>
            ''' DateTime is a value type, so this property cannot return Nothing for a missing date.
            ''' What a NULL column turns into is decided by GartaNiaDB.GetDateTime.
            ''' </summary>
            Public ReadOnly Property Created As DateTime
                Get
                    Return GartaNiaDB.GetDateTime(_Created)
                End Get
            End Property

            Public ReadOnly Property CreatedBy As Integer
                Get
                    ' CreatedBy and CreatedBy_Name are two columns of the same row; the name is
                    ' not looked up from the id here, so the pair is only as consistent as the
                    ' procedure makes it.
                    Return GartaNiaDB.GetInteger(_CreatedBy)
                End Get
            End Property

            Public ReadOnly Property CreatedBy_Name As String
                Get
                    Return GartaNiaDB.GetString(_CreatedBy_Name)
                End Get
            End Property

            Public ReadOnly Property LastEdited As DateTime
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

            Public ReadOnly Property Attachments As Integer
                Get
                    Return GartaNiaDB.GetInteger(_Attachments)
                End Get
            End Property

            Public ReadOnly Property FileId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_FileId)
                End Get
            End Property

            Public ReadOnly Property Number As String
                Get
                    ' Number is read as a String rather than an Integer, so a value stored with
                    ' leading zeros or letters, such as "007A", reaches the caller unchanged.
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

            Public ReadOnly Property Published As DateTime
                Get
                    ' Published, PublishedBy and PublishedBy_Name are read as three separate
                    ' columns; whether they describe the same event is not checked here.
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

            Public ReadOnly Property IsOffline As Integer
                Get
                    Return GartaNiaDB.GetInteger(_IsOffline)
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
                    Return GartaNiaDB.GetString(_ImageSize)
                End Get
            End Property

            Public ReadOnly Property Deleted As Boolean
                Get
                    ' Deleted is a Boolean while DeletedRefNodeId, DeletedNodeType and DeletedBy
                    ' are plain integers; the wrapper returns all of them for every row, whatever
                    ' Deleted says.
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

            ''' <summary>
            ''' DeletedDate follows the same DateTime rule as Created: the result for a NULL column
            ''' comes from GartaNiaDB.GetDateTime.
            ''' </summary>
            Public ReadOnly Property DeletedDate As DateTime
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
                    ' Link is text and LinkType below is an Integer; they come from separate
                    ' columns and are returned without any check that they fit together.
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

            Public ReadOnly Property IsEncripted As Integer
                Get
                    Return GartaNiaDB.GetInteger(_IsEncripted)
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
                    ' MailListId is exposed only by this wrapper; it is an Integer column read
                    ' through GetInteger like the other ids here.
                    Return GartaNiaDB.GetInteger(_MailListId)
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

            Public ReadOnly Property ShortCutAttachments As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ShortCutAttachments)
                End Get
            End Property

            Public ReadOnly Property DocumentIsUsedAsLetterMergeSource As Integer
                Get
                    Return GartaNiaDB.GetInteger(_DocumentIsUsedAsLetterMergeSource)
                End Get
            End Property

            Public ReadOnly Property OutlookItemKind As Integer
                Get
                    Return GartaNiaDB.GetInteger(_OutlookItemKind)
                End Get
            End Property

            Public ReadOnly Property HasShortcut As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_HasShortcut)
                End Get
            End Property

            Public ReadOnly Property IsPublishedOnExternalSite As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_IsPublishedOnExternalSite)
                End Get
            End Property

            Public ReadOnly Property Locked As Boolean
                Get
                    ' Locked belongs to this row, while ParentFileIsLocked below is a separate
                    ' column; a row can report False here and True there, and this class does not
                    ' combine the two.
                    Return GartaNiaDB.GetBoolean(_Locked)
                End Get
            End Property

            Public ReadOnly Property ParentFileIsLocked As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_ParentFileIsLocked)
                End Get
            End Property

        End Class

        ''' <summary>
        ''' Wraps the result set of organizational units listed under a parent. It follows the same
        ''' pattern as the other wrappers: the constructor forwards the reader, GetOrdinal caches
        ''' the column positions, and the properties read the current row.
        ''' </summary>
        Private Class OrganizationHierachy_LoadOUsByParent
            Inherits Provider.StoredProcedureWrapperBase

            ''' <summary>
            ''' As in the other wrappers, nothing is resolved here; until GetOrdinal has run, every
            ''' position field is 0 and all properties would point at the first column.
            ''' </summary>
            Public Sub New(ByVal dataReader As SqlDataReader)

                MyBase.New(dataReader)

            End Sub

            ' Cache ordinal for strongly typed access.
            Private _OUID As Integer
            ''' <summary>
            ''' Positions for the unit's own id, its reference id, the audit columns, the flags and
            ''' the permission-root columns; each one holds an index into the row, not a value.
            ''' </summary>
            Private _RefOUID As Integer
            Private _Name As Integer
            Private _Description As Integer
            Private _Created As Integer
            Private _CreatedBy As Integer
            Private _CreatedBy_Name As Integer
            Private _LastEdited As Integer
            Private _LastEditedBy As Integer
            Private _LastEditedBy_Name As Integer
            Private _HasNotes As Integer
            Private _IsInFavourites As Integer
            Private _HasChilds As Integer
            Private _PermissionRootRecordId As Integer
            Private _PermissionRootTableId As Integer
            Private _PermissionsDisconnected As Integer
            Private _Sorting As Integer

            ' Call GetOrdinal for each column to cache values.
            Protected Overrides Sub [GetOrdinal]()

                ' Every name in this list must exist in the result set, because a single missing
                ' column throws from SqlDataReader.GetOrdinal and leaves the rest of these fields
                ' at 0.
                _OUID = GartaNiaDB.SQLDataReader.GetOrdinal("OUID")
                _RefOUID = GartaNiaDB.SQLDataReader.GetOrdinal("RefOUID")
                _Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
                _Description = GartaNiaDB.SQLDataReader.GetOrdinal("Description")
                _Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
                _CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
                _CreatedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy_Name")
                _LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("LastEdited")
                _LastEditedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy")
                _LastEditedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy_Name")
                _HasNotes = GartaNiaDB.SQLDataReader.GetOrdinal("HasNotes")
                _IsInFavourites = GartaNiaDB.SQLDataReader.GetOrdinal("IsInFavourites")
                _HasChilds = GartaNiaDB.SQLDataReader.GetOrdinal("HasChilds")
                _PermissionRootRecordId = GartaNiaDB.SQLDataReader.GetOrdinal("PermissionRootRecordId")
                _PermissionRootTableId = GartaNiaDB.SQLDataReader.GetOrdinal("PermissionRootTableId")
                _PermissionsDisconnected = GartaNiaDB.SQLDataReader.GetOrdinal("PermissionsDisconnected")
                _Sorting = GartaNiaDB.SQLDataReader.GetOrdinal("Sorting")

            End Sub

            ' Getters
            Public ReadOnly Property OUID As Integer
                Get
                    ' OUID and RefOUID are read independently from the same row; this wrapper
                    ' keeps no link between rows, so relating a unit to another row is up to the
                    ' caller.
                    Return GartaNiaDB.GetInteger(_OUID)
                End Get
            End Property

            Public ReadOnly Property RefOUID As Integer
                Get
                    Return GartaNiaDB.GetInteger(_RefOUID)
                End Get
            End Property

            Public ReadOnly Property Name As String
                Get
                    Return GartaNiaDB.GetString(_Name)
                End Get
            End Property

            Public ReadOnly Property Description As String
                Get
                    Return GartaNiaDB.GetString(_Description)
                End Get
            End Property

            Public ReadOnly Property Created As DateTime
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

            Public ReadOnly Property LastEdited As DateTime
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

            Public ReadOnly Property HasNotes As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_HasNotes)
                End Get
            End Property

            Public ReadOnly Property IsInFavourites As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_IsInFavourites)
                End Get
            End Property

            Public ReadOnly Property HasChilds As Boolean
                Get
                    ' HasChilds is a flag taken from the row itself; this class does not look
                    ' ahead in the reader to find out whether child rows exist.
                    Return GartaNiaDB.GetBoolean(_HasChilds)
                End Get
            End Property

            Public ReadOnly Property PermissionRootRecordId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_PermissionRootRecordId)
                End Get
            End Property

            Public ReadOnly Property PermissionRootTableId As TableId
                Get
                    ' CType from Integer to the TableId enum does no range check in Visual Basic:
                    ' a stored 7 becomes a TableId with value 7 even if no member of the enum has
                    ' that value.
                    Return CType(GartaNiaDB.GetInteger(_PermissionRootTableId), TableId)
                End Get
            End Property

            Public ReadOnly Property PermissionsDisconnected As Boolean
                Get
                    ' PermissionsDisconnected is read with GetBoolean, so what a NULL becomes is
                    ' decided by GartaNiaDB rather than by this property.
                    Return GartaNiaDB.GetBoolean(_PermissionsDisconnected)
                End Get
            End Property

            Public ReadOnly Property Sorting As Integer
                Get
                    ' Sorting is only exposed as a number; rows reach the caller in the order the
                    ' procedure returns them, and this class does not reorder them by this value.
                    Return GartaNiaDB.GetInteger(_Sorting)
                End Get
            End Property

        End Class

        ''' <summary>
        ''' Wraps the result set of folders under an organizational unit. Compared with the OU
        ''' wrapper it adds FolderID, node reference columns and OUid, and leaves out Sorting.
        ''' </summary>
        Private Class OrganizationHierachy_LoadOUFoldersByParent
            Inherits Provider.StoredProcedureWrapperBase

            ''' <summary>
            ''' Same contract as the other constructors: the reader is handed to the base, and the
            ''' position fields stay 0 until GetOrdinal fills them.
            ''' </summary>
            Public Sub New(ByVal dataReader As SqlDataReader)

                MyBase.New(dataReader)

            End Sub

            ' Cache ordinal for strongly typed access.
            Private _FolderID As Integer
            Private _RefNodeId As Integer
            Private _NodeType As Integer
            Private _Name As Integer
            Private _Description As Integer
            Private _Created As Integer
            Private _CreatedBy As Integer
            Private _CreatedBy_Name As Integer
            Private _LastEdited As Integer
            Private _LastEditedBy As Integer
            Private _LastEditedBy_Name As Integer
            Private _OUid As Integer
            Private _HasNotes As Integer
            Private _HasChilds As Integer
            Private _IsInFavourites As Integer
            Private _PermissionRootRecordId As Integer
            Private _PermissionRootTableId As Integer
            Private _PermissionsDisconnected As Integer

            ' Call GetOrdinal for each column to cache values.
            Protected Overrides Sub [GetOrdinal]()

                ' Column names are matched by SqlDataReader.GetOrdinal with an exact-case match
                ' first and then a case-insensitive one, so "OUid" here and "OUID" in the OU
                ' wrapper each resolve within their own result sets.
                _FolderID = GartaNiaDB.SQLDataReader.GetOrdinal("FolderID")
                _RefNodeId = GartaNiaDB.SQLDataReader.GetOrdinal("RefNodeId")
                _NodeType = GartaNiaDB.SQLDataReader.GetOrdinal("NodeType")
                _Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
                _Description = GartaNiaDB.SQLDataReader.GetOrdinal("Description")
                _Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
                _CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
                _CreatedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy_Name")
                _LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("LastEdited")
                _LastEditedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy")
                _LastEditedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy_Name")
                ' OUid holds the position of the unit column of the folder row; it is a separate
                ' field from the OU wrapper's own OUID and is never shared between the classes.
                _OUid = GartaNiaDB.SQLDataReader.GetOrdinal("OUid")
                _HasNotes = GartaNiaDB.SQLDataReader.GetOrdinal("HasNotes")
                _HasChilds = GartaNiaDB.SQLDataReader.GetOrdinal("HasChilds")
                _IsInFavourites = GartaNiaDB.SQLDataReader.GetOrdinal("IsInFavourites")
                _PermissionRootRecordId = GartaNiaDB.SQLDataReader.GetOrdinal("PermissionRootRecordId")
                _PermissionRootTableId = GartaNiaDB.SQLDataReader.GetOrdinal("PermissionRootTableId")
                _PermissionsDisconnected = GartaNiaDB.SQLDataReader.GetOrdinal("PermissionsDisconnected")

            End Sub

            ' Getters
            Public ReadOnly Property FolderID As Integer
                Get
                    ' FolderID is this wrapper's own identifier column; like the other Integer
                    ' properties, it cannot report a missing value as Nothing.
                    Return GartaNiaDB.GetInteger(_FolderID)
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

            Public ReadOnly Property Name As String
                Get
                    Return GartaNiaDB.GetString(_Name)
                End Get
            End Property

            Public ReadOnly Property Description As String
                Get
                    Return GartaNiaDB.GetString(_Description)
                End Get
            End Property

            Public ReadOnly Property Created As DateTime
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

            Public ReadOnly Property LastEdited As DateTime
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

            Public ReadOnly Property OUid As Integer
                Get
                    ' OUid is returned as stored; this class does not check that the unit it names
                    ' exists among the rows of the OU result set.
                    Return GartaNiaDB.GetInteger(_OUid)
                End Get
            End Property

            Public ReadOnly Property HasNotes As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_HasNotes)
                End Get
            End Property

            Public ReadOnly Property HasChilds As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_HasChilds)
                End Get
            End Property

            Public ReadOnly Property IsInFavourites As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_IsInFavourites)
                End Get
            End Property

            Public ReadOnly Property PermissionRootRecordId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_PermissionRootRecordId)
                End Get
            End Property

            Public ReadOnly Property PermissionRootTableId As TableId
                Get
                    ' Same unchecked enum conversion as in the OU wrapper: any integer in the
                    ' column, for example 7, becomes a TableId with that value whether or not the
                    ' enum names it.
                    Return CType(GartaNiaDB.GetInteger(_PermissionRootTableId), TableId)
                End Get
            End Property

            Public ReadOnly Property PermissionsDisconnected As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_PermissionsDisconnected)
                End Get
            End Property

        End Class

        Partial Private Class OrganizationHierachy_LoadFileFoldersByParent
            Inherits Provider.StoredProcedureWrapperBase

            ''' <summary>
            ''' Forwards the reader to the base only; the position fields below are filled by
            ''' GetOrdinal, and every property depends on that having happened first.
            ''' </summary>
            Public Sub New(ByVal dataReader As SqlDataReader)

                MyBase.New(dataReader)

            End Sub

            ' Cache ordinal for strongly typed access.
            Private _FolderID As Integer
            ''' <summary>
            ''' Positions for the folder's node columns, offline flags, the owning file's columns
            ''' and the parent-file lock state; each field is an index into the row, looked up by
            ''' name.
            ''' </summary>
            Private _RefNodeId As Integer
            Private _NodeType As Integer
            Private _Name As Integer
            Private _Description As Integer
            Private _Created As Integer
            Private _CreatedBy As Integer
            Private _CreatedBy_Name As Integer
            Private _LastEdited As Integer
            Private _LastEditedBy As Integer
            Private _LastEditedBy_Name As Integer
            Private _IsOffline As Integer
            Private _IsImageFolder As Integer
            Private _HasNotes As Integer
            Private _IsInFavourites As Integer
            Private _HasChilds As Integer
            Private _FullOffline As Integer
            Private _FileId As Integer
            Private _FileFileId As Integer
            Private _FileTitle As Integer
            Private _FileNumber As Integer
            Private _FileStatus As Integer
            Private _HasDocumentsOrDocumentShortCuts As Integer
            Private _Type As Integer
            Private _PermissionRootRecordId As Integer
            Private _PermissionRootTableId As Integer
            Private _PermissionsDisconnected As Integer
            Private _ParentFileRefNodeId As Integer
            Private _ParentFileNodeType As Integer
            Private _ParentFileIsLocked As Integer
            Private _PACReferenceId As Integer
            Private _HasChildFolders As Integer
            Private _AutomaticDiscardingState As Integer

            ' Call GetOrdinal for each column to cache values.
            Protected Overrides Sub [GetOrdinal]()

                ' Every name listed here is looked up, so each must appear in the result set even
                ' if no property of this class reads it; the first missing name throws and stops
                ' the lookups that follow.
                _FolderID = GartaNiaDB.SQLDataReader.GetOrdinal("FolderID")
                _RefNodeId = GartaNiaDB.SQLDataReader.GetOrdinal("RefNodeId")
                _NodeType = GartaNiaDB.SQLDataReader.GetOrdinal("NodeType")
                _Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
                _Description = GartaNiaDB.SQLDataReader.GetOrdinal("Description")
                _Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
                _CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
                _CreatedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy_Name")
                _LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("LastEdited")
                _LastEditedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy")
                _LastEditedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy_Name")
                _IsOffline = GartaNiaDB.SQLDataReader.GetOrdinal("IsOffline")
                _IsImageFolder = GartaNiaDB.SQLDataReader.GetOrdinal("IsImageFolder")
                _HasNotes = GartaNiaDB.SQLDataReader.GetOrdinal("HasNotes")
                _IsInFavourites = GartaNiaDB.SQLDataReader.GetOrdinal("IsInFavourites")
                _HasChilds = GartaNiaDB.SQLDataReader.GetOrdinal("HasChilds")
                _FullOffline = GartaNiaDB.SQLDataReader.GetOrdinal("FullOffline")
                _FileId = GartaNiaDB.SQLDataReader.GetOrdinal("FileId")
                ' FileFileId and FileId are looked up as two distinct columns; no relation between
                ' them is checked here.
                _FileFileId = GartaNiaDB.SQLDataReader.GetOrdinal("FileFileId")
                _FileTitle = GartaNiaDB.SQLDataReader.GetOrdinal("FileTitle")
                _FileNumber = GartaNiaDB.SQLDataReader.GetOrdinal("FileNumber")
                _FileStatus = GartaNiaDB.SQLDataReader.GetOrdinal("FileStatus")
                _HasDocumentsOrDocumentShortCuts = GartaNiaDB.SQLDataReader.GetOrdinal("HasDocumentsOrDocumentShortCuts")
                _Type = GartaNiaDB.SQLDataReader.GetOrdinal("Type")
                _PermissionRootRecordId = GartaNiaDB.SQLDataReader.GetOrdinal("PermissionRootRecordId")
                _PermissionRootTableId = GartaNiaDB.SQLDataReader.GetOrdinal("PermissionRootTableId")
                _PermissionsDisconnected = GartaNiaDB.SQLDataReader.GetOrdinal("PermissionsDisconnected")
                _ParentFileRefNodeId = GartaNiaDB.SQLDataReader.GetOrdinal("ParentFileRefNodeId")
                _ParentFileNodeType = GartaNiaDB.SQLDataReader.GetOrdinal("ParentFileNodeType")
                _ParentFileIsLocked = GartaNiaDB.SQLDataReader.GetOrdinal("ParentFileIsLocked")
                _PACReferenceId = GartaNiaDB.SQLDataReader.GetOrdinal("PACReferenceId")
                _HasChildFolders = GartaNiaDB.SQLDataReader.GetOrdinal("HasChildFolders")
                ' AutomaticDiscardingState is the last lookup, so if an earlier name fails, this
                ' position is never set and stays 0.
                _AutomaticDiscardingState = GartaNiaDB.SQLDataReader.GetOrdinal("AutomaticDiscardingState")

            End Sub

            ' Getters
            Public ReadOnly Property FolderID As Integer
                Get
                    ' These getters use the positions cached above and call GartaNiaDB on every
                    ' access. Reading a property twice on different rows gives different values.
                    Return GartaNiaDB.GetInteger(_FolderID)
                End Get
            End Property

            Public ReadOnly Property RefNodeId As Integer
                Get
                    ' RefNodeId and NodeType come from two separate columns, and this class
                    ' returns both as plain integers with no check that they belong together.
                    Return GartaNiaDB.GetInteger(_RefNodeId)
                End Get
            End Property

            Public ReadOnly Property NodeType As Integer
                Get
                    Return GartaNiaDB.GetInteger(_NodeType)
                End Get
            End Property

            Public ReadOnly Property Name As String
                Get
                    ' Name and Description come from string columns, and GetString decides what a
                    ' NULL value becomes; this class passes the result through unchanged.
                    Return GartaNiaDB.GetString(_Name)
                End Get
            End Property

            Public ReadOnly Property Description As String
                Get
                    Return GartaNiaDB.GetString(_Description)
                End Get
            End Property

            Public ReadOnly Property Created As DateTime
                Get
                    ' Created follows the same DateTime rule as the other wrappers: the value is
                    ' never Nothing, and what a NULL becomes is decided by GartaNiaDB.GetDateTime.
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

            Public ReadOnly Property LastEdited As DateTime
                Get
                    ' LastEdited and Created are separate columns; this class does not check that
                    ' LastEdited comes after Created.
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
                    ' LastEditedBy_Name is read from its own column beside LastEditedBy, so a name
                    ' and id that do not match would be passed through exactly as the procedure
                    ' returned them.
                    Return GartaNiaDB.GetString(_LastEditedBy_Name)
                End Get
            End Property

        End Class


    End Class

End Namespace

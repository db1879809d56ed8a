' Exposes the rows of two document queries as typed, read-only views over a SqlDataReader. Each
' nested wrapper overrides GetOrdinal to turn its column names into ordinals and store them in
' private Integer fields. Each property then passes its stored ordinal to a GartaNiaDB typed
' getter, so it reads the reader's current row at the moment it is called. The sequence-year
' wrapper covers a much wider row: it has every column of the phrase-merge wrapper, plus status,
' deletion, permission, version, rendition, indexing, lock and identity columns. GetOrdinal has to
' run before any property is read. Nothing in these classes calls Read, so moving through rows is
' left to the code that owns the reader.
Imports GartaNia.Fundamentals.Model.Providers.Interfaces
Imports GartaNia.Fundamentals.Common
Imports StringHelperFunctions
Imports GartaNia
Imports Microsoft.Data.SqlClient

Namespace Model.Providers.Database
Partial Public Class Document
    Inherits Providers.Document

    Partial Private Class Document_VerifyPhraseMergeOptions
        Inherits Provider.StoredProcedureWrapperBase
        ''' <summary>
        ''' Maps each column name this wrapper uses to its position in the current result set and
        ''' keeps that position in the matching underscore field. SqlDataReader.GetOrdinal throws
        ''' IndexOutOfRangeException when a name is missing. The query must therefore return every
        ''' column named here, but their order does not matter and extra columns are harmless. If a
        ''' column is renamed in the query, only the string in this method has to change; the
        ''' property name can stay as it is.
        ''' </summary>
        Protected Overrides Sub GetOrdinal()
            ' Finding the ordinal once here lets every getter below index by integer instead of
            ' searching by column name on each read.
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
        End Sub
        ''' <summary>
        ''' None of the getters below cache a value. Each one reads the reader's current row when
        ''' called, so after the reader advances, the same property returns the next row's value.
        ''' </summary>
        Public ReadOnly Property DocumentId As Integer
            Get
                Return GartaNiaDB.GetInteger(_DocumentId)
            End Get
        End Property
        ''' <summary>
        ''' RefNodeId and NodeType are read from the same row as DocumentId. They come back as plain
        ''' integers, and this wrapper gives them no meaning of its own.
        ''' </summary>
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
        Public ReadOnly Property FileId As Integer
            Get
                Return GartaNiaDB.GetInteger(_FileId)
            End Get
        End Property
        ''' <summary>
        ''' Title and the other String properties go through GetString. Any handling of a NULL
        ''' column is decided by that helper, not by this class.
        ''' </summary>
        Public ReadOnly Property Title As String
            Get
                Return GartaNiaDB.GetString(_Title)
            End Get
        End Property
        ''' <summary>
        ''' GUID does not use a typed GartaNiaDB getter. It reads the raw value through the reader's
        ''' indexer and calls ToString, so it returns the text form of whatever type the column
        ''' holds. A DBNull becomes an empty string instead of throwing. Changing the column's SQL
        ''' type therefore changes the text this property returns.
        ''' </summary>
        Public ReadOnly Property GUID As String
            Get
                Return GartaNiaDB.SQLDataReader(_GUID).ToString
            End Get
        End Property
        Public ReadOnly Property CheckOutPath As String
            Get
                Return GartaNiaDB.GetString(_CheckOutPath)
            End Get
        End Property
        ''' <summary>
        ''' CheckOutTo and CheckOutPath are read from separate columns, and this wrapper does not
        ''' check them against each other.
        ''' </summary>
        Public ReadOnly Property CheckOutTo As Integer
            Get
                Return GartaNiaDB.GetInteger(_CheckOutTo)
            End Get
        End Property
        Public ReadOnly Property DocumentStoreId As Integer
            Get
                Return GartaNiaDB.GetInteger(_DocumentStoreId)
            End Get
        End Property
        ''' <summary>
        ''' Deleted is read through GetBoolean, so the column must be something that helper can turn
        ''' into a Boolean. The detailed deletion columns exist only in the sequence-year wrapper.
        ''' </summary>
        Public ReadOnly Property Deleted As Boolean
            Get
                Return GartaNiaDB.GetBoolean(_Deleted)
            End Get
        End Property
        Public ReadOnly Property Name As String
            Get
                Return GartaNiaDB.GetString(_Name)
            End Get
        End Property
        Public ReadOnly Property Extension As String
            Get
                Return GartaNiaDB.GetString(_Extension)
            End Get
        End Property
        Public ReadOnly Property DocumentTypeId As Integer
            Get
                Return GartaNiaDB.GetInteger(_DocumentTypeId)
            End Get
        End Property
        Public ReadOnly Property CustomData As String
            Get
                Return GartaNiaDB.GetString(_CustomData)
            End Get
        End Property
        ''' <summary>
        ''' Created, LastEdited, Published and Properties_LastEdited each return a Date from
        ''' GetDateTime. What an unset date turns into depends on that helper.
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
        ''' <summary>
        ''' The _Name columns are read directly from the row, next to their Integer ids. This class
        ''' never looks up a name from an id, so the name is only as current as whatever the query
        ''' joined in.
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
        ''' Type is returned as a raw Integer, separate from DocumentTypeId. Callers must not treat
        ''' the two as the same value.
        ''' </summary>
        Public ReadOnly Property Type As Integer
            Get
                Return GartaNiaDB.GetInteger(_Type)
            End Get
        End Property
        Public ReadOnly Property TemplateId As Integer
            Get
                Return GartaNiaDB.GetInteger(_TemplateId)
            End Get
        End Property
        Public ReadOnly Property Summary As String
            Get
                Return GartaNiaDB.GetString(_Summary)
            End Get
        End Property
        ''' <summary>
        ''' Number is read as a String, not an Integer. It keeps any formatting the query returns
        ''' and compares as text, so "10" sorts before "9".
        ''' </summary>
        Public ReadOnly Property Number As String
            Get
                Return GartaNiaDB.GetString(_Number)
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
        ''' <summary>
        ''' The Properties_ columns form a second edit stamp, separate from LastEdited and
        ''' LastEditedBy. One row can therefore carry two different edit times and editors.
        ''' </summary>
        Public ReadOnly Property Properties_LastEdited As Date
            Get
                Return GartaNiaDB.GetDateTime(_Properties_LastEdited)
            End Get
        End Property
        Public ReadOnly Property Properties_LastEditedBy As Integer
            Get
                Return GartaNiaDB.GetInteger(_Properties_LastEditedBy)
            End Get
        End Property
        Public ReadOnly Property Properties_LastEditedBy_Name As String
            Get
                Return GartaNiaDB.GetString(_Properties_LastEditedBy_Name)
            End Get
        End Property
        ''' <summary>
        ''' Link is a String and LinkType an Integer, each read from its own column. Nothing here
        ''' checks that the two agree.
        ''' </summary>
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
        ''' <summary>
        ''' MailListId is the last column this wrapper maps. Any further column in the result set is
        ''' ignored because no ordinal is stored for it.
        ''' </summary>
        Public ReadOnly Property MailListId As Integer
            Get
                Return GartaNiaDB.GetInteger(_MailListId)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Follows the same ordinal-then-getter pattern as the phrase-merge wrapper, but maps a far
    ''' wider row. It has every column of that wrapper, plus columns for responsibility, status,
    ''' deletion, permissions, previews, the document version, renditions, indexing errors,
    ''' discarding, shortcuts, locks and identity. Each column has one private ordinal field, filled
    ''' by GetOrdinal and read by exactly one property.
    ''' </summary>
    Private Class Document_LoadDocumentsBySequenceYear
        Inherits Provider.StoredProcedureWrapperBase
        ''' <summary>
        ''' Every field holds a column position, not a value, which is why all of them are Integer
        ''' even when the property returns String, Date, Boolean or Long. The fields start at 0. A
        ''' property read before GetOrdinal runs would therefore silently read the first column of
        ''' the result set.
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
        ''' <summary>
        ''' Responsible through DeletedBy are the first fields this wrapper has that the
        ''' phrase-merge wrapper lacks. The later groups in this list are also missing there.
        ''' </summary>
        Private _Responsible As Integer
        Private _Status As Integer
        Private _DeletedRefNodeId As Integer
        Private _DeletedNodeType As Integer
        Private _DeletedDate As Integer
        Private _DeletedBy As Integer
        Private _Properties_LastEdited As Integer
        Private _Properties_LastEditedBy As Integer
        Private _Properties_LastEditedBy_Name As Integer
        Private _Link As Integer
        Private _LinkType As Integer
        Private _MailListId As Integer
        ''' <summary>
        ''' The permission group is two Integer ids plus a Boolean flag. They are read independently
        ''' and are not combined into one permission value here.
        ''' </summary>
        Private _PermissionRootRecordId As Integer
        Private _PermissionRootTableId As Integer
        Private _PermissionsDisconnected As Integer
        Private _FileStatus As Integer
        Private _PathToThumbnail As Integer
        Private _PathToPreview As Integer
        ''' <summary>
        ''' DocumentVersionId through vCreatedBy_Name describe a version row returned alongside the
        ''' document row. The RefDocumentId ordinal lets a caller compare that version's document
        ''' reference with DocumentId.
        ''' </summary>
        Private _DocumentVersionId As Integer
        Private _RefDocumentId As Integer
        Private _MajorVersion As Integer
        Private _MinorVersion As Integer
        Private _Active As Integer
        Private _ActiveDraft As Integer
        Private _Path As Integer
        Private _vGUID As Integer
        Private _VersionDescription As Integer
        Private _vDocumentStoreId As Integer
        Private _vCreated As Integer
        Private _vCreatedBy As Integer
        Private _vCreatedBy_Name As Integer
        ''' <summary>
        ''' DocumentData is read as a String like the other text columns. Its whole content comes
        ''' back in one call, with no streaming.
        ''' </summary>
        Private _DocumentData As Integer
        Private _IndexErrorMessage As Integer
        Private _IndexLastError As Integer
        Private _IndexErrorCount As Integer
        Private _FileSize As Integer
        Private _HasHtmVersion As Integer
        Private _HasPdfVersion As Integer
        Private _HtmErrorMessage As Integer
        Private _ImageSize As Integer
        Private _PathToPdf As Integer
        Private _PathToPdfA As Integer
        Private _CertifiedBySigning As Integer
        Private _ReadOnlyExtension As Integer
        Private _AutomaticDiscardingState As Integer
        Private _AutomaticDiscardedDate As Integer
        Private _HasShortcut As Integer
        Private _AgendaItemId As Integer
        Private _Locked As Integer
        Private _ParentFileIsLocked As Integer
        Private _Description As Integer
        Private _IdentityType As Integer
        Private _IdentityValue As Integer
        Private _IdentityContactId As Integer
        Private _UseAsSource As Integer
        ''' <summary>
        ''' Gives the reader to the base wrapper. After that, this class reaches the reader only
        ''' through GartaNiaDB.SQLDataReader.
        ''' </summary>
        Public Sub New(ByVal dataReader As Microsoft.Data.SqlClient.SqlDataReader)
            MyBase.New(dataReader)
        End Sub
        ''' <summary>
        ''' Has to list every column the sequence-year query returns that a property here reads. A
        ''' single missing or misspelled name makes GetOrdinal throw, and no properties become
        ''' readable. Adding a column takes three matching edits: a field, a line in this method and
        ''' a property.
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
            ' Responsible through DeletedBy are resolved here. Deleted itself is still read from
            ' its own column above, separate from these deletion details.
            _Responsible = GartaNiaDB.SQLDataReader.GetOrdinal("Responsible")
            _Status = GartaNiaDB.SQLDataReader.GetOrdinal("Status")
            _DeletedRefNodeId = GartaNiaDB.SQLDataReader.GetOrdinal("DeletedRefNodeId")
            _DeletedNodeType = GartaNiaDB.SQLDataReader.GetOrdinal("DeletedNodeType")
            _DeletedDate = GartaNiaDB.SQLDataReader.GetOrdinal("DeletedDate")
            _DeletedBy = GartaNiaDB.SQLDataReader.GetOrdinal("DeletedBy")
            _Properties_LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("Properties_LastEdited")
            _Properties_LastEditedBy = GartaNiaDB.SQLDataReader.GetOrdinal("Properties_LastEditedBy")
            _Properties_LastEditedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("Properties_LastEditedBy_Name")
            _Link = GartaNiaDB.SQLDataReader.GetOrdinal("Link")
            _LinkType = GartaNiaDB.SQLDataReader.GetOrdinal("LinkType")
            _MailListId = GartaNiaDB.SQLDataReader.GetOrdinal("MailListId")
            ' The permission columns are resolved together, but each one is read independently by
            ' its property.
            _PermissionRootRecordId = GartaNiaDB.SQLDataReader.GetOrdinal("PermissionRootRecordId")
            _PermissionRootTableId = GartaNiaDB.SQLDataReader.GetOrdinal("PermissionRootTableId")
            _PermissionsDisconnected = GartaNiaDB.SQLDataReader.GetOrdinal("PermissionsDisconnected")
            _FileStatus = GartaNiaDB.SQLDataReader.GetOrdinal("FileStatus")
            _PathToThumbnail = GartaNiaDB.SQLDataReader.GetOrdinal("PathToThumbnail")
            _PathToPreview = GartaNiaDB.SQLDataReader.GetOrdinal("PathToPreview")
            ' The version columns follow. Their names must match the query's aliases exactly, or
            ' at least by case-insensitive match, since GetOrdinal tries an exact match first and
            ' then a case-insensitive one.
            _DocumentVersionId = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentVersionId")
            _RefDocumentId = GartaNiaDB.SQLDataReader.GetOrdinal("RefDocumentId")
            _MajorVersion = GartaNiaDB.SQLDataReader.GetOrdinal("MajorVersion")
            _MinorVersion = GartaNiaDB.SQLDataReader.GetOrdinal("MinorVersion")
            _Active = GartaNiaDB.SQLDataReader.GetOrdinal("Active")
            _ActiveDraft = GartaNiaDB.SQLDataReader.GetOrdinal("ActiveDraft")
            _Path = GartaNiaDB.SQLDataReader.GetOrdinal("Path")
            ' The v prefix separates the version's GUID, store, creation time and creator from the
            ' document-level columns of the same base name. When a result set has duplicate names,
            ' GetOrdinal returns the first one, so without distinct aliases both properties would
            ' read the same column.
            _vGUID = GartaNiaDB.SQLDataReader.GetOrdinal("vGUID")
            _VersionDescription = GartaNiaDB.SQLDataReader.GetOrdinal("VersionDescription")
            _vDocumentStoreId = GartaNiaDB.SQLDataReader.GetOrdinal("vDocumentStoreId")
            _vCreated = GartaNiaDB.SQLDataReader.GetOrdinal("vCreated")
            _vCreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("vCreatedBy")
            _vCreatedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("vCreatedBy_Name")
            ' The indexing and rendition columns come next. Each one is still a single lookup, and
            ' no group is optional.
            _DocumentData = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentData")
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
            ' CertifiedBySigning gets its ordinal like every other column. Only its property uses
            ' a different reading helper.
            _CertifiedBySigning = GartaNiaDB.SQLDataReader.GetOrdinal("CertifiedBySigning")
            _ReadOnlyExtension = GartaNiaDB.SQLDataReader.GetOrdinal("ReadOnlyExtension")
            _AutomaticDiscardingState = GartaNiaDB.SQLDataReader.GetOrdinal("AutomaticDiscardingState")
            _AutomaticDiscardedDate = GartaNiaDB.SQLDataReader.GetOrdinal("AutomaticDiscardedDate")
            _HasShortcut = GartaNiaDB.SQLDataReader.GetOrdinal("HasShortcut")
            _AgendaItemId = GartaNiaDB.SQLDataReader.GetOrdinal("AgendaItemId")
            _Locked = GartaNiaDB.SQLDataReader.GetOrdinal("Locked")
            _ParentFileIsLocked = GartaNiaDB.SQLDataReader.GetOrdinal("ParentFileIsLocked")
            _Description = GartaNiaDB.SQLDataReader.GetOrdinal("Description")
            _IdentityType = GartaNiaDB.SQLDataReader.GetOrdinal("IdentityType")
            _IdentityValue = GartaNiaDB.SQLDataReader.GetOrdinal("IdentityValue")
            _IdentityContactId = GartaNiaDB.SQLDataReader.GetOrdinal("IdentityContactId")
            ' UseAsSource is the last column resolved. Anything the query adds after it is ignored
            ' until a field, lookup and property are added for it.
            _UseAsSource = GartaNiaDB.SQLDataReader.GetOrdinal("UseAsSource")
        End Sub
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
        Public ReadOnly Property FileId As Integer
            Get
                Return GartaNiaDB.GetInteger(_FileId)
            End Get
        End Property
        Public ReadOnly Property Title As String
            Get
                Return GartaNiaDB.GetString(_Title)
            End Get
        End Property
        ''' <summary>
        ''' Same raw-indexer read as in the phrase-merge wrapper. The document GUID comes back as
        ''' text, and a DBNull gives an empty string.
        ''' </summary>
        Public ReadOnly Property GUID As String
            Get
                Return GartaNiaDB.SQLDataReader(_GUID).ToString
            End Get
        End Property
        Public ReadOnly Property CheckOutPath As String
            Get
                Return GartaNiaDB.GetString(_CheckOutPath)
            End Get
        End Property
        Public ReadOnly Property CheckOutTo As Integer
            Get
                Return GartaNiaDB.GetInteger(_CheckOutTo)
            End Get
        End Property
        Public ReadOnly Property DocumentStoreId As Integer
            Get
                Return GartaNiaDB.GetInteger(_DocumentStoreId)
            End Get
        End Property
        Public ReadOnly Property Deleted As Boolean
            Get
                Return GartaNiaDB.GetBoolean(_Deleted)
            End Get
        End Property
        Public ReadOnly Property Name As String
            Get
                Return GartaNiaDB.GetString(_Name)
            End Get
        End Property
        Public ReadOnly Property Extension As String
            Get
                Return GartaNiaDB.GetString(_Extension)
            End Get
        End Property
        Public ReadOnly Property DocumentTypeId As Integer
            Get
                Return GartaNiaDB.GetInteger(_DocumentTypeId)
            End Get
        End Property
        Public ReadOnly Property CustomData As String
            Get
                Return GartaNiaDB.GetString(_CustomData)
            End Get
        End Property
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
        Public ReadOnly Property Type As Integer
            Get
                Return GartaNiaDB.GetInteger(_Type)
            End Get
        End Property
        Public ReadOnly Property TemplateId As Integer
            Get
                Return GartaNiaDB.GetInteger(_TemplateId)
            End Get
        End Property
        Public ReadOnly Property Summary As String
            Get
                Return GartaNiaDB.GetString(_Summary)
            End Get
        End Property
        Public ReadOnly Property Number As String
            Get
                Return GartaNiaDB.GetString(_Number)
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
        ''' <summary>
        ''' Responsible and Status are returned as raw integers. This wrapper gives their values no
        ''' meaning.
        ''' </summary>
        Public ReadOnly Property Responsible As Integer
            Get
                Return GartaNiaDB.GetInteger(_Responsible)
            End Get
        End Property
        Public ReadOnly Property Status As Integer
            Get
                Return GartaNiaDB.GetInteger(_Status)
            End Get
        End Property
        ''' <summary>
        ''' DeletedRefNodeId and DeletedNodeType are separate from RefNodeId and NodeType. A row can
        ''' report a current location and a deleted-from location at the same time.
        ''' </summary>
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
        ''' DeletedDate goes through GetDateTime, like the other dates. What an undeleted row
        ''' returns here depends on that helper.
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
        Public ReadOnly Property Properties_LastEdited As Date
            Get
                Return GartaNiaDB.GetDateTime(_Properties_LastEdited)
            End Get
        End Property
        Public ReadOnly Property Properties_LastEditedBy As Integer
            Get
                Return GartaNiaDB.GetInteger(_Properties_LastEditedBy)
            End Get
        End Property
        Public ReadOnly Property Properties_LastEditedBy_Name As String
            Get
                Return GartaNiaDB.GetString(_Properties_LastEditedBy_Name)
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
        Public ReadOnly Property MailListId As Integer
            Get
                Return GartaNiaDB.GetInteger(_MailListId)
            End Get
        End Property
        ''' <summary>
        ''' PermissionRootRecordId and PermissionRootTableId are two separate integers, and nothing
        ''' here joins them into one reference.
        ''' </summary>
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
        ''' <summary>
        ''' PermissionsDisconnected is read independently of the two permission root ids. This
        ''' wrapper does not check it against them.
        ''' </summary>
        Public ReadOnly Property PermissionsDisconnected As Boolean
            Get
                Return GartaNiaDB.GetBoolean(_PermissionsDisconnected)
            End Get
        End Property
        Public ReadOnly Property FileStatus As Integer
            Get
                Return GartaNiaDB.GetInteger(_FileStatus)
            End Get
        End Property
        ''' <summary>
        ''' PathToThumbnail, PathToPreview and the later path properties return the stored text
        ''' exactly as it is. Nothing here checks that a file exists at that path.
        ''' </summary>
        Public ReadOnly Property PathToThumbnail As String
            Get
                Return GartaNiaDB.GetString(_PathToThumbnail)
            End Get
        End Property
        Public ReadOnly Property PathToPreview As String
            Get
                Return GartaNiaDB.GetString(_PathToPreview)
            End Get
        End Property
        ''' <summary>
        ''' DocumentVersionId identifies the version row. RefDocumentId is read from its own column,
        ''' so this wrapper does not assume it equals DocumentId.
        ''' </summary>
        Public ReadOnly Property DocumentVersionId As Integer
            Get
                Return GartaNiaDB.GetInteger(_DocumentVersionId)
            End Get
        End Property
        Public ReadOnly Property RefDocumentId As Integer
            Get
                Return GartaNiaDB.GetInteger(_RefDocumentId)
            End Get
        End Property
        ''' <summary>
        ''' MajorVersion and MinorVersion are separate integers. To compare versions, compare
        ''' MajorVersion first and then MinorVersion as numbers. For example, 2 and 10 comes after 2
        ''' and 9, although the text "2.10" sorts before "2.9".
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
        ''' Active and ActiveDraft are independent Boolean columns. This wrapper does not require
        ''' exactly one of them to be set.
        ''' </summary>
        Public ReadOnly Property Active As Boolean
            Get
                Return GartaNiaDB.GetBoolean(_Active)
            End Get
        End Property
        Public ReadOnly Property ActiveDraft As Boolean
            Get
                Return GartaNiaDB.GetBoolean(_ActiveDraft)
            End Get
        End Property
        Public ReadOnly Property Path As String
            Get
                Return GartaNiaDB.GetString(_Path)
            End Get
        End Property
        ''' <summary>
        ''' vGUID uses the same raw-indexer and ToString read as GUID, but for the version's column.
        ''' A DBNull gives an empty string.
        ''' </summary>
        Public ReadOnly Property vGUID As String
            Get
                Return GartaNiaDB.SQLDataReader(_vGUID).ToString
            End Get
        End Property
        Public ReadOnly Property VersionDescription As String
            Get
                Return GartaNiaDB.GetString(_VersionDescription)
            End Get
        End Property
        ''' <summary>
        ''' The v-prefixed store, creation and creator values belong to the version row. They can
        ''' differ from DocumentStoreId, Created, CreatedBy and CreatedBy_Name on the same row.
        ''' </summary>
        Public ReadOnly Property vDocumentStoreId As Integer
            Get
                Return GartaNiaDB.GetInteger(_vDocumentStoreId)
            End Get
        End Property
        Public ReadOnly Property vCreated As Date
            Get
                Return GartaNiaDB.GetDateTime(_vCreated)
            End Get
        End Property
        Public ReadOnly Property vCreatedBy As Integer
            Get
                Return GartaNiaDB.GetInteger(_vCreatedBy)
            End Get
        End Property
        Public ReadOnly Property vCreatedBy_Name As String
            Get
                Return GartaNiaDB.GetString(_vCreatedBy_Name)
            End Get
        End Property
        Public ReadOnly Property DocumentData As String
            Get
                Return GartaNiaDB.GetString(_DocumentData)
            End Get
        End Property
        Public ReadOnly Property IndexErrorMessage As String
            Get
                Return GartaNiaDB.GetString(_IndexErrorMessage)
            End Get
        End Property
        ''' <summary>
        ''' IndexLastError is a Date and IndexErrorCount an Integer, read separately from
        ''' IndexErrorMessage. This wrapper does not check that they agree.
        ''' </summary>
        Public ReadOnly Property IndexLastError As Date
            Get
                Return GartaNiaDB.GetDateTime(_IndexLastError)
            End Get
        End Property
        Public ReadOnly Property IndexErrorCount As Integer
            Get
                Return GartaNiaDB.GetInteger(_IndexErrorCount)
            End Get
        End Property
        ''' <summary>
        ''' FileSize is the only property in either wrapper that returns Long, through GetLong. A
        ''' size such as 3,000,000,000 bytes is over Integer.MaxValue (2,147,483,647) but still
        ''' fits.
        ''' </summary>
        Public ReadOnly Property FileSize As Long
            Get
                Return GartaNiaDB.GetLong(_FileSize)
            End Get
        End Property
        ''' <summary>
        ''' HasHtmVersion and HasPdfVersion are plain flags. They are read independently of
        ''' HtmErrorMessage and the PDF path columns.
        ''' </summary>
        Public ReadOnly Property HasHtmVersion As Boolean
            Get
                Return GartaNiaDB.GetBoolean(_HasHtmVersion)
            End Get
        End Property
        Public ReadOnly Property HasPdfVersion As Boolean
            Get
                Return GartaNiaDB.GetBoolean(_HasPdfVersion)
            End Get
        End Property
        Public ReadOnly Property HtmErrorMessage As String
            Get
                Return GartaNiaDB.GetString(_HtmErrorMessage)
            End Get
        End Property
        ''' <summary>
        ''' ImageSize is returned as text, not a number. Any parsing into dimensions or bytes is
        ''' left to the caller.
        ''' </summary>
        Public ReadOnly Property ImageSize As String
            Get
                Return GartaNiaDB.GetString(_ImageSize)
            End Get
        End Property
        Public ReadOnly Property PathToPdf As String
            Get
                Return GartaNiaDB.GetString(_PathToPdf)
            End Get
        End Property
        Public ReadOnly Property PathToPdfA As String
            Get
                Return GartaNiaDB.GetString(_PathToPdfA)
            End Get
        End Property
        ''' <summary>
        ''' This is the only getter that uses GetIntegerButZeroNotConsiderAsNull and the only one
        ''' that passes a second argument, -1. Null or zero in this column can therefore come back
        ''' differently than from the other Integer properties, so check that helper before
        ''' comparing the result with 0 or -1.
        ''' </summary>
        Public ReadOnly Property CertifiedBySigning As Integer
            Get
                Return GartaNiaDB.GetIntegerButZeroNotConsiderAsNull(_CertifiedBySigning, -1)
            End Get
        End Property
        Public ReadOnly Property ReadOnlyExtension As Boolean
            Get
                Return GartaNiaDB.GetBoolean(_ReadOnlyExtension)
            End Get
        End Property
        ''' <summary>
        ''' AutomaticDiscardingState is a raw integer and AutomaticDiscardedDate a Date, each read
        ''' from its own column.
        ''' </summary>
        Public ReadOnly Property AutomaticDiscardingState As Integer
            Get
                Return GartaNiaDB.GetInteger(_AutomaticDiscardingState)
            End Get
        End Property
        Public ReadOnly Property AutomaticDiscardedDate As Date
            Get
                Return GartaNiaDB.GetDateTime(_AutomaticDiscardedDate)
            End Get
        End Property
        ''' <summary>
        ''' HasShortcut and AgendaItemId are read directly from the row. This class does no lookup
        ''' to fill them.
        ''' </summary>
        Public ReadOnly Property HasShortcut As Boolean
            Get
                Return GartaNiaDB.GetBoolean(_HasShortcut)
            End Get
        End Property
        Public ReadOnly Property AgendaItemId As Integer
            Get
                Return GartaNiaDB.GetInteger(_AgendaItemId)
            End Get
        End Property
        ''' <summary>
        ''' Locked and ParentFileIsLocked are separate flags, and this wrapper does not combine them
        ''' into one locked state.
        ''' </summary>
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
        Public ReadOnly Property Description As String
            Get
                Return GartaNiaDB.GetString(_Description)
            End Get
        End Property
        ''' <summary>
        ''' IdentityType, IdentityValue and IdentityContactId are three independent columns: an
        ''' Integer, a String and an Integer. Nothing here checks that they agree.
        ''' </summary>
        Public ReadOnly Property IdentityType As Integer
            Get
                Return GartaNiaDB.GetInteger(_IdentityType)
            End Get
        End Property
        Public ReadOnly Property IdentityValue As String
            Get
                Return GartaNiaDB.GetString(_IdentityValue)
            End Get
        End Property
        Public ReadOnly Property IdentityContactId As Integer
            Get
                Return GartaNiaDB.GetInteger(_IdentityContactId)
            End Get
        End Property
        ''' <summary>
        ''' UseAsSource is the last property and reads the last ordinal that GetOrdinal resolves.
        ''' </summary>
        Public ReadOnly Property UseAsSource As Boolean
            Get
                Return GartaNiaDB.GetBoolean(_UseAsSource)
            End Get
        End Property
    End Class
End Class
End Namespace

' Maps the rows of four stored-procedure result sets onto typed, read-only properties, with one
' nested wrapper class per result shape, each deriving from Provider.StoredProcedureWrapperBase.
' Each wrapper's GetOrdinal override looks up every column name it needs and stores that column's
' zero-based position in an Integer field. Its properties pass the stored position to
' GartaNiaDB.GetInteger, GetString, GetDateTime or GetBoolean, which read and convert the value.
' The positions are the only state a wrapper keeps here. They must be filled before any getter
' runs: an unset Integer field is 0, so a getter called too early would read the first column.
Imports GartaNia.Fundamentals.Model.Providers
Imports GartaNia.Fundamentals.Model.EntityClasses
Imports GartaNia.Fundamentals.Model.Exceptions
Imports CommonEnums
Imports Microsoft.Data.SqlClient
Imports GartaNia.Fundamentals.Model.Interfaces.SigningEnums
Imports ns = GartaNia.Fundamentals.Model.Interfaces

Namespace Model.Providers.Database
Partial Public Class OrganizationHierachy
    Inherits GartaNia.Fundamentals.Model.Providers.OrganizationHierachy

    Partial Private Class OrganizationHierachy_LoadTemplateArchiveDocumentsByParent
        Inherits Provider.StoredProcedureWrapperBase

        ''' <summary>
        ''' Reads DocumentId by handing the cached position _DocumentId to GartaNiaDB.GetInteger. No
        ''' value is kept between calls, so every read goes back to GartaNiaDB. This wrapper covers
        ''' the widest column set in the file, 44 columns. Besides the identity, creation and edit
        ''' columns, it includes versioning, publishing, deletion, linking, encryption, offline,
        ''' task and lock columns.
        ''' </summary>
        Public ReadOnly Property DocumentId As Integer
            Get
                Return GartaNiaDB.GetInteger(_DocumentId)
            End Get
        End Property

        ''' <summary>
        ''' RefNodeId and NodeType come back as raw integers. Nothing here maps them to an enum, so
        ''' any meaning given to their values belongs to the caller.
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

        ''' <summary>
        ''' Title is a String property backed by an Integer field. The field holds where the Title
        ''' column sits in the row, and GartaNiaDB.GetString turns the value at that position into
        ''' text.
        ''' </summary>
        Public ReadOnly Property Title As String
            Get
                Return GartaNiaDB.GetString(_Title)
            End Get
        End Property

        ''' <summary>
        ''' CheckOutTo passes through GetInteger unchanged. What a row with an empty check-out
        ''' column yields is decided inside GartaNiaDB.GetInteger, not by this wrapper.
        ''' </summary>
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

        ''' <summary>
        ''' Created, LastEdited, Published and DeletedDate all go through GetDateTime. Changing one
        ''' of these properties to another type means changing its getter call to match, or the
        ''' conversion will no longer line up.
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
        ''' CreatedBy and CreatedBy_Name are read from two separate columns, an id and a text.
        ''' Neither getter checks one against the other, so their consistency rests entirely on the
        ''' procedure.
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
        ''' Summary is returned as text exactly as GetString yields it; no trimming or truncation
        ''' happens in the wrapper.
        ''' </summary>
        Public ReadOnly Property Summary As String
            Get
                Return GartaNiaDB.GetString(_Summary)
            End Get
        End Property

        ''' <summary>
        ''' Attachments is an Integer column passed through unchanged. Any meaning beyond the number
        ''' itself belongs to the procedure that fills it.
        ''' </summary>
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

        ''' <summary>
        ''' Number is read with GetString, so it stays text. Leading zeros or non-digit characters
        ''' survive as returned because nothing here parses it.
        ''' </summary>
        Public ReadOnly Property Number As String
            Get
                Return GartaNiaDB.GetString(_Number)
            End Get
        End Property

        ''' <summary>
        ''' MajorVersion and MinorVersion are two independent integer columns. Combining them is
        ''' left to callers: for example, 2 and 5 become a label such as 2.5.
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
        ''' IsOffline is read with GetInteger and exposed as Integer, even though Deleted, HasNotes
        ''' and ParentFileIsLocked use GetBoolean. Turning it into a Boolean means changing the
        ''' property type and the getter call together.
        ''' </summary>
        Public ReadOnly Property IsOffline As Integer
            Get
                Return GartaNiaDB.GetInteger(_IsOffline)
            End Get
        End Property

        ''' <summary>
        ''' PathToPreview and PathToThumbnail are plain strings from the row. No path validation or
        ''' combining happens in the wrapper.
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

        ''' <summary>
        ''' ImageSize is text, so any parsing of its contents has to happen outside this wrapper.
        ''' </summary>
        Public ReadOnly Property ImageSize As String
            Get
                Return GartaNiaDB.GetString(_ImageSize)
            End Get
        End Property

        ''' <summary>
        ''' Deleted is a Boolean, but the other deletion getters below do not consult it. They read
        ''' whatever their columns hold for the row, whether Deleted is true or false.
        ''' </summary>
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
                Return GartaNiaDB.GetDateTime(_DeletedDate)
            End Get
        End Property

        Public ReadOnly Property DeletedBy As Integer
            Get
                Return GartaNiaDB.GetInteger(_DeletedBy)
            End Get
        End Property

        ''' <summary>
        ''' ReadOnlyExtension uses GetBoolean, like Deleted, HasNotes and ParentFileIsLocked in this
        ''' wrapper.
        ''' </summary>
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

        ''' <summary>
        ''' Link and LinkType are read independently, one as text and one as integer. Their pairing
        ''' is only what the procedure returns in the same row.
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

        Public ReadOnly Property DocumentTypeId As Integer
            Get
                Return GartaNiaDB.GetInteger(_DocumentTypeId)
            End Get
        End Property

        ''' <summary>
        ''' IsEncripted and EncriptContractName must keep the spelling used in GetOrdinal's string
        ''' lookups. Renaming the property alone is harmless. Changing the literal column name there
        ''' without changing the procedure breaks the lookup.
        ''' </summary>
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

        ''' <summary>
        ''' TasksCount, like Attachments, is a number the procedure supplies; the wrapper does no
        ''' counting of its own.
        ''' </summary>
        Public ReadOnly Property TasksCount As Integer
            Get
                Return GartaNiaDB.GetInteger(_TasksCount)
            End Get
        End Property

        ''' <summary>
        ''' FullOffline is exposed as Integer, matching IsOffline rather than the Boolean getters.
        ''' </summary>
        Public ReadOnly Property FullOffline As Integer
            Get
                Return GartaNiaDB.GetInteger(_FullOffline)
            End Get
        End Property

        ''' <summary>
        ''' FileStatus is a raw integer code with no conversion in this wrapper.
        ''' </summary>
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

        ''' <summary>
        ''' MailListId is read as Integer like the other id columns.
        ''' </summary>
        Public ReadOnly Property MailListId As Integer
            Get
                Return GartaNiaDB.GetInteger(_MailListId)
            End Get
        End Property

        ''' <summary>
        ''' ParentFileIsLocked is the last getter here and comes from its own column in the row.
        ''' </summary>
        Public ReadOnly Property ParentFileIsLocked As Boolean
            Get
                Return GartaNiaDB.GetBoolean(_ParentFileIsLocked)
            End Get
        End Property

        ''' <summary>
        ''' Resolves each column name to its position once, so that per-row getters index by number
        ''' instead of searching by name. A position found here stays valid for every row of the
        ''' same result set. The lookups are independent of one another, so their order here does
        ''' not matter. Each field must receive the name its own getter reads.
        ''' </summary>
        Protected Overrides Sub GetOrdinal()
            ' Example: if the procedure returns DocumentId as its fourth column, _DocumentId
            ' becomes 3 and DocumentId reads column 3. If the procedure reorders its columns, this
            ' lookup follows, because it matches by name, not by place.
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
            ' This name and the next carry the same spelling as the properties that read them, so
            ' searching for the spelling finds the field, the lookup and the getter together.
            _IsEncripted = GartaNiaDB.SQLDataReader.GetOrdinal("IsEncripted")
            _EncriptContractName = GartaNiaDB.SQLDataReader.GetOrdinal("EncriptContractName")
            _TasksCount = GartaNiaDB.SQLDataReader.GetOrdinal("TasksCount")
            _FullOffline = GartaNiaDB.SQLDataReader.GetOrdinal("FullOffline")
            _FileStatus = GartaNiaDB.SQLDataReader.GetOrdinal("FileStatus")
            _Description = GartaNiaDB.SQLDataReader.GetOrdinal("Description")
            _MailListId = GartaNiaDB.SQLDataReader.GetOrdinal("MailListId")
            ' Last of the 44 lookups. Adding a column takes three coordinated edits: a field, a
            ' lookup here and a getter. Missing the lookup leaves the field at 0, and the getter
            ' then reads the first column.
            _ParentFileIsLocked = GartaNiaDB.SQLDataReader.GetOrdinal("ParentFileIsLocked")
        End Sub
    End Class

    ''' <summary>
    ''' Wraps a 29-column result that shares the identity, creation, edit, version, publish and
    ''' preview columns with the wider wrappers. It omits their file, deletion, link and offline
    ''' columns and adds CanEdit, CanDelete and DefaultNameFormat.
    ''' </summary>
    Private Class OrganizationHierachy_LoadFavouriteTemplates
        Inherits Provider.StoredProcedureWrapperBase

        ''' <summary>
        ''' Hands the reader to the base wrapper. The getters below and GetOrdinal reach the data
        ''' only through GartaNiaDB, never through this parameter directly.
        ''' </summary>
        Public Sub New(dataReader As SqlDataReader)
            MyBase.New(dataReader)
        End Sub

        ''' <summary>
        ''' These getters mirror the same-named ones in the other wrappers, but each reads its own
        ''' class's cached position. A position found for one wrapper's result set is therefore
        ''' never applied to another's.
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

        ''' <summary>
        ''' In this wrapper Number follows Summary directly, with no FileId in between. Each class
        ''' carries only the columns its own result set provides.
        ''' </summary>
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

        ''' <summary>
        ''' ReadOnlyExtension is the only Boolean column this wrapper shares with the wider
        ''' wrappers; CanEdit and CanDelete below are its own.
        ''' </summary>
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

        Public ReadOnly Property DocumentTypeId As Integer
            Get
                Return GartaNiaDB.GetInteger(_DocumentTypeId)
            End Get
        End Property

        Public ReadOnly Property Description As String
            Get
                Return GartaNiaDB.GetString(_Description)
            End Get
        End Property

        ''' <summary>
        ''' CanEdit and CanDelete are taken as Booleans from the row. The wrapper does not compute
        ''' them; it only relays what the procedure returned for that row.
        ''' </summary>
        Public ReadOnly Property CanEdit As Boolean
            Get
                Return GartaNiaDB.GetBoolean(_CanEdit)
            End Get
        End Property

        Public ReadOnly Property CanDelete As Boolean
            Get
                Return GartaNiaDB.GetBoolean(_CanDelete)
            End Get
        End Property

        ''' <summary>
        ''' DefaultNameFormat is returned as text as stored; no formatting is applied here.
        ''' </summary>
        Public ReadOnly Property DefaultNameFormat As String
            Get
                Return GartaNiaDB.GetString(_DefaultNameFormat)
            End Get
        End Property

        ''' <summary>
        ''' Each field holds a column position, not a value, which is why even text and date columns
        ''' get an Integer here. All 29 stay 0 until GetOrdinal assigns them.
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
        Private _Number As Integer
        Private _MajorVersion As Integer
        Private _MinorVersion As Integer
        Private _Published As Integer
        Private _PublishedBy As Integer
        Private _PublishedBy_Name As Integer
        Private _PathToPreview As Integer
        Private _PathToThumbnail As Integer
        Private _ImageSize As Integer
        Private _ReadOnlyExtension As Integer
        Private _TypeName As Integer
        Private _DocumentTypeId As Integer
        Private _Description As Integer
        Private _CanEdit As Integer
        Private _CanDelete As Integer
        Private _DefaultNameFormat As Integer


        ''' <summary>
        ''' Looks up 29 names, one for each field above. A column the procedure adds is ignored
        ''' until a field, a lookup here and a getter all exist for it.
        ''' </summary>
        Protected Overrides Sub GetOrdinal()
            ' Because this class keeps its own fields, DocumentId may sit at a different position
            ' here than in the other wrappers without any conflict.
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
            _Number = GartaNiaDB.SQLDataReader.GetOrdinal("Number")
            _MajorVersion = GartaNiaDB.SQLDataReader.GetOrdinal("MajorVersion")
            _MinorVersion = GartaNiaDB.SQLDataReader.GetOrdinal("MinorVersion")
            _Published = GartaNiaDB.SQLDataReader.GetOrdinal("Published")
            _PublishedBy = GartaNiaDB.SQLDataReader.GetOrdinal("PublishedBy")
            _PublishedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("PublishedBy_Name")
            _PathToPreview = GartaNiaDB.SQLDataReader.GetOrdinal("PathToPreview")
            _PathToThumbnail = GartaNiaDB.SQLDataReader.GetOrdinal("PathToThumbnail")
            _ImageSize = GartaNiaDB.SQLDataReader.GetOrdinal("ImageSize")
            _ReadOnlyExtension = GartaNiaDB.SQLDataReader.GetOrdinal("ReadOnlyExtension")
            _TypeName = GartaNiaDB.SQLDataReader.GetOrdinal("TypeName")
            _DocumentTypeId = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentTypeId")
            _Description = GartaNiaDB.SQLDataReader.GetOrdinal("Description")
            _CanEdit = GartaNiaDB.SQLDataReader.GetOrdinal("CanEdit")
            _CanDelete = GartaNiaDB.SQLDataReader.GetOrdinal("CanDelete")
            ' Last lookup. Any name listed here that the result set lacks makes GetOrdinal fail
            ' before any row is read through this wrapper.
            _DefaultNameFormat = GartaNiaDB.SQLDataReader.GetOrdinal("DefaultNameFormat")
        End Sub
    End Class

    ''' <summary>
    ''' Wraps a result with the same 29 columns as the favourite-templates wrapper plus
    ''' TemplatePath. The two are separate classes, so a change to a shared column must be made in
    ''' both.
    ''' </summary>
    Private Class OrganizationHierachy_LoadFavouritePhraseLibraryTemplates
        Inherits Provider.StoredProcedureWrapperBase

        ''' <summary>
        ''' Hands the reader to the base wrapper, as the favourite-templates wrapper does; the
        ''' getters reach the data through GartaNiaDB.
        ''' </summary>
        Public Sub New(dataReader As SqlDataReader)
            MyBase.New(dataReader)
        End Sub

        ''' <summary>
        ''' DocumentId through DefaultNameFormat follow the favourite-templates wrapper getter for
        ''' getter, each backed by this class's own position field.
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

        Public ReadOnly Property DocumentTypeId As Integer
            Get
                Return GartaNiaDB.GetInteger(_DocumentTypeId)
            End Get
        End Property

        Public ReadOnly Property Description As String
            Get
                Return GartaNiaDB.GetString(_Description)
            End Get
        End Property

        ''' <summary>
        ''' CanEdit and CanDelete come from the row as Booleans, just as in the favourite-templates
        ''' wrapper.
        ''' </summary>
        Public ReadOnly Property CanEdit As Boolean
            Get
                Return GartaNiaDB.GetBoolean(_CanEdit)
            End Get
        End Property

        Public ReadOnly Property CanDelete As Boolean
            Get
                Return GartaNiaDB.GetBoolean(_CanDelete)
            End Get
        End Property

        Public ReadOnly Property DefaultNameFormat As String
            Get
                Return GartaNiaDB.GetString(_DefaultNameFormat)
            End Get
        End Property

        ''' <summary>
        ''' TemplatePath is the only column this wrapper adds over the favourite-templates one. It
        ''' is read as text.
        ''' </summary>
        Public ReadOnly Property TemplatePath As String
            Get
                Return GartaNiaDB.GetString(_TemplatePath)
            End Get
        End Property

        ''' <summary>
        ''' 30 position fields, one for each of the 30 getters above. Each is 0 until GetOrdinal
        ''' runs.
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
        Private _Number As Integer
        Private _MajorVersion As Integer
        Private _MinorVersion As Integer
        Private _Published As Integer
        Private _PublishedBy As Integer
        Private _PublishedBy_Name As Integer
        Private _PathToPreview As Integer
        Private _PathToThumbnail As Integer
        Private _ImageSize As Integer
        Private _ReadOnlyExtension As Integer
        Private _TypeName As Integer
        Private _DocumentTypeId As Integer
        Private _Description As Integer
        Private _CanEdit As Integer
        Private _CanDelete As Integer
        Private _DefaultNameFormat As Integer
        ''' <summary>
        ''' The extra position field that backs TemplatePath.
        ''' </summary>
        Private _TemplatePath As Integer

        ''' <summary>
        ''' Resolves the 30 names, the same 29 as the favourite-templates wrapper plus TemplatePath.
        ''' All lookups run unconditionally, so every name must be present in the result set.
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
            _Number = GartaNiaDB.SQLDataReader.GetOrdinal("Number")
            _MajorVersion = GartaNiaDB.SQLDataReader.GetOrdinal("MajorVersion")
            _MinorVersion = GartaNiaDB.SQLDataReader.GetOrdinal("MinorVersion")
            _Published = GartaNiaDB.SQLDataReader.GetOrdinal("Published")
            _PublishedBy = GartaNiaDB.SQLDataReader.GetOrdinal("PublishedBy")
            _PublishedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("PublishedBy_Name")
            _PathToPreview = GartaNiaDB.SQLDataReader.GetOrdinal("PathToPreview")
            _PathToThumbnail = GartaNiaDB.SQLDataReader.GetOrdinal("PathToThumbnail")
            _ImageSize = GartaNiaDB.SQLDataReader.GetOrdinal("ImageSize")
            _ReadOnlyExtension = GartaNiaDB.SQLDataReader.GetOrdinal("ReadOnlyExtension")
            _TypeName = GartaNiaDB.SQLDataReader.GetOrdinal("TypeName")
            _DocumentTypeId = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentTypeId")
            _Description = GartaNiaDB.SQLDataReader.GetOrdinal("Description")
            _CanEdit = GartaNiaDB.SQLDataReader.GetOrdinal("CanEdit")
            _CanDelete = GartaNiaDB.SQLDataReader.GetOrdinal("CanDelete")
            _DefaultNameFormat = GartaNiaDB.SQLDataReader.GetOrdinal("DefaultNameFormat")
            ' The only lookup not shared with the favourite-templates wrapper. Without it,
            ' _TemplatePath would stay 0 and TemplatePath would read the first column.
            _TemplatePath = GartaNiaDB.SQLDataReader.GetOrdinal("TemplatePath")
        End Sub
    End Class

    Partial Private Class OrganizationHierachy_LoadTemplatesByParent
        Inherits Provider.StoredProcedureWrapperBase

        ''' <summary>
        ''' Passes the reader to the base wrapper, the same hand-off the other wrappers use.
        ''' </summary>
        Public Sub New(dataReader As SqlDataReader)
            MyBase.New(dataReader)
        End Sub

        ''' <summary>
        ''' The 13 getters below read the identity, node, title, check-out, extension, creation,
        ''' last-edit and summary columns. Each one uses the position GetOrdinal cached for it.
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

        ''' <summary>
        ''' As elsewhere, the Integer field behind Title is a position, and GetString converts the
        ''' value found there.
        ''' </summary>
        Public ReadOnly Property Title As String
            Get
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

        ''' <summary>
        ''' Summary is the last getter in this class; it reads its column through the _Summary
        ''' position.
        ''' </summary>
        Public ReadOnly Property Summary As String
            Get
                Return GartaNiaDB.GetString(_Summary)
            End Get
        End Property

        ''' <summary>
        ''' Column positions cached by GetOrdinal. Each getter passes its field to GartaNiaDB, so the
        ''' field and the lookup name must refer to the same column.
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
        Private _DeletedRefNodeId As Integer
        Private _DeletedNodeType As Integer
        Private _DeletedDate As Integer
        Private _DeletedBy As Integer
        Private _ReadOnlyExtension As Integer
        Private _TypeName As Integer
        Private _Link As Integer
        Private _LinkType As Integer
        Private _DocumentTypeId As Integer
        Private _Description As Integer
        Private _MailListId As Integer
        Private _CheckOutDate As Integer
        Private _DefaultNameFormat As Integer
        Private _CreationPath As Integer
        Private _IsWriteProtected As Integer
        Private _SigningRoleTypeId As Integer
        Private _SkipRequestSigningForm As Integer
        Private _SkipSigningMarkerEditor As Integer
        Private _AutomaticDiscardingCodeId As Integer

        ''' <summary>
        ''' Resolves 43 names, one for each field above. Every lookup runs unconditionally, so the
        ''' result set must contain all 43 columns. Each position is found once and reused for every
        ''' row.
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
            ' FileId is resolved by name like the rest; its position lands in _FileId.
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
            _DeletedRefNodeId = GartaNiaDB.SQLDataReader.GetOrdinal("DeletedRefNodeId")
            _DeletedNodeType = GartaNiaDB.SQLDataReader.GetOrdinal("DeletedNodeType")
            _DeletedDate = GartaNiaDB.SQLDataReader.GetOrdinal("DeletedDate")
            _DeletedBy = GartaNiaDB.SQLDataReader.GetOrdinal("DeletedBy")
            _ReadOnlyExtension = GartaNiaDB.SQLDataReader.GetOrdinal("ReadOnlyExtension")
            _TypeName = GartaNiaDB.SQLDataReader.GetOrdinal("TypeName")
            _Link = GartaNiaDB.SQLDataReader.GetOrdinal("Link")
            _LinkType = GartaNiaDB.SQLDataReader.GetOrdinal("LinkType")
            _DocumentTypeId = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentTypeId")
            _Description = GartaNiaDB.SQLDataReader.GetOrdinal("Description")
            _MailListId = GartaNiaDB.SQLDataReader.GetOrdinal("MailListId")
            ' CheckOutDate and the names after it follow the same pattern: one lookup per field,
            ' matched by column name.
            _CheckOutDate = GartaNiaDB.SQLDataReader.GetOrdinal("CheckOutDate")
            _DefaultNameFormat = GartaNiaDB.SQLDataReader.GetOrdinal("DefaultNameFormat")
            _CreationPath = GartaNiaDB.SQLDataReader.GetOrdinal("CreationPath")
            _IsWriteProtected = GartaNiaDB.SQLDataReader.GetOrdinal("IsWriteProtected")
            ' The signing and discarding columns are resolved by name like the others. Each field
            ' name matches its column name, which keeps a misplaced assignment easy to spot.
            _SigningRoleTypeId = GartaNiaDB.SQLDataReader.GetOrdinal("SigningRoleTypeId")
            _SkipRequestSigningForm = GartaNiaDB.SQLDataReader.GetOrdinal("SkipRequestSigningForm")
            _SkipSigningMarkerEditor = GartaNiaDB.SQLDataReader.GetOrdinal("SkipSigningMarkerEditor")
            ' Last of the 43 lookups; a new column needs a field and a lookup here, in either
            ' order.
            _AutomaticDiscardingCodeId = GartaNiaDB.SQLDataReader.GetOrdinal("AutomaticDiscardingCodeId")
        End Sub
    End Class

End Class
End Namespace

' Wraps stored-procedure result sets in nested classes of OrganizationHierachy that derive from
' Provider.StoredProcedureWrapperBase, so callers read typed columns through properties instead of
' by position. The wrappers hold Integer column positions, not values. In the alert wrappers, a
' GetOrdinal override resolves each position once by column name through GartaNiaDB.SQLDataReader.
' Each property passes its position to a GartaNiaDB reader such as GetInteger, GetString,
' GetDateTime, GetBoolean or GetLong. Positions must be resolved before any property is read, and
' each property returns data from whatever row the shared reader holds at that moment. The
' document and file alert wrappers expose overlapping columns, but some columns with the same name
' are read as different types.
Imports Microsoft.Data.SqlClient

Imports GartaNia.Fundamentals.Model.Core
Imports SigningEnums
Imports GartaNia.Fundamentals.CommonRoutines

Imports System.Diagnostics.CodeAnalysis
Imports CommonEnums
Imports CommonClasses
Imports GartaNia.Fundamentals.UsefullFunctions
Imports GartaNia.Fundamentals.Model.Providers.Model.Core
Imports GartaNia.Fundamentals.Providers.Database.Model.Core
Imports StringHelperFunctions
Imports CPRGlobals
Imports Newtonsoft.Json.Linq

Namespace Model.Providers.Database
Partial Public Class OrganizationHierachy
    Inherits Global.GartaNia.Fundamentals.Model.Providers.OrganizationHierachy


    Partial Private Class OrganizationHierachy_LoadTemplatesByParent
        Inherits Provider.StoredProcedureWrapperBase

        'GetOrdinal


        ''' <summary>
        ''' No value is stored in this class. Each getter passes its cached position to GartaNiaDB,
        ''' so the result depends on the row the shared reader holds at the moment of the call. Copy
        ''' a value out if it is needed after the reader moves on.
        ''' </summary>
        Public ReadOnly Property FileId() As Integer
            Get
                ' GetInteger receives the cached position, not a column name, so the value comes
                ' from whatever column sits at that index in the current result set. A position
                ' resolved against a different result set would read another column or fail.
                Return GartaNiaDB.GetInteger(_FileId)
            End Get
        End Property
        Public ReadOnly Property Number() As String
            Get
                ' Number is read with GetString rather than GetInteger, so non-numeric text in the
                ' column reaches the caller as text and is never parsed here.
                Return GartaNiaDB.GetString(_Number)
            End Get
        End Property
        Public ReadOnly Property MajorVersion() As Integer
            Get
                ' MajorVersion and MinorVersion are separate reads of the current row. Read both
                ' before the reader advances, or the pair can combine the major part of one row
                ' with the minor part of the next.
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
                ' The property returns a non-nullable Date and has no null check of its own, so
                ' GartaNiaDB.GetDateTime decides what a NULL Published column yields.
                Return GartaNiaDB.GetDateTime(_Published)
            End Get
        End Property
        Public ReadOnly Property PublishedBy() As Integer
            Get
                Return GartaNiaDB.GetInteger(_PublishedBy)
            End Get
        End Property
        ''' <summary>
        ''' The name and the PublishedBy id come from two independent reads. They only belong
        ''' together when both are taken while the reader stays on the same row.
        ''' </summary>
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
        Public ReadOnly Property ImageSize() As String
            Get
                Return GartaNiaDB.GetString(_ImageSize)
            End Get
        End Property
        ''' <summary>
        ''' Deleted and the Deleted* getters below are read independently, and this class does not
        ''' tie them together. A caller that checks Deleted first must read the related values
        ''' before moving to the next row.
        ''' </summary>
        Public ReadOnly Property Deleted() As Boolean
            Get
                Return GartaNiaDB.GetBoolean(_Deleted)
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
        ''' DeletedDate has no null check here; if the column is NULL, the result is whatever
        ''' GetDateTime returns for that case.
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
        Public ReadOnly Property DefaultNameFormat() As String
            Get
                Return GartaNiaDB.GetString(_DefaultNameFormat)
            End Get
        End Property
        Public ReadOnly Property CreationPath() As String
            Get
                Return GartaNiaDB.GetString(_CreationPath)
            End Get
        End Property
        Public ReadOnly Property IsWriteProtected() As Boolean
            Get
                Return GartaNiaDB.GetBoolean(_IsWriteProtected)
            End Get
        End Property
        ''' <summary>
        ''' SigningRoleTypeId is returned as a raw Integer, and this class does no mapping to the
        ''' SigningEnums types imported above.
        ''' </summary>
        Public ReadOnly Property SigningRoleTypeId() As Integer
            Get
                Return GartaNiaDB.GetInteger(_SigningRoleTypeId)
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
        Public ReadOnly Property AutomaticDiscardingCodeId() As Integer
            Get
                Return GartaNiaDB.GetInteger(_AutomaticDiscardingCodeId)
            End Get
        End Property

    End Class
    ''' <summary>
    ''' Exposes a result set of 58 columns. The Integer fields below store zero-based column
    ''' positions, GetOrdinal fills them by column name, and each property reads its column from the
    ''' current row with the matching GartaNiaDB reader. Adding a column therefore takes three
    ''' coordinated edits: a field, a lookup in GetOrdinal and a property.
    ''' </summary>
    Private Class OrganizationHierachy_LoadDocumentAlerts
        Inherits Provider.StoredProcedureWrapperBase

        'GetOrdinal
        Private _DocumentId As Integer
        ''' <summary>
        ''' Each field holds the zero-based position that SqlDataReader.GetOrdinal returned for the
        ''' column it is named after. Visual Basic initialises Integer fields to 0, so a getter read
        ''' before GetOrdinal has run would read column 0 instead of its own column.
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
        Private _CheckOutDate As Integer
        Private _FileSize As Integer
        Private _AmountOfNewItems As Integer
        Private _Status As Integer
        Private _Type As Integer
        Private _ShortCutAttachments As Integer
        Private _DocumentIsUsedAsLetterMergeSource As Integer
        Private _OutlookItemKind As Integer
        Private _HasShortcut As Integer
        Private _AgendaItemId As Integer
        Private _LatestActiveVersion_Approved As Integer
        Private _IsInProcessSigning As Integer
        Private _EnvelopesSubStatusesBitSum As Integer
        Private _CertifiedBySigning As Integer
        Private _ParentFileIsLocked As Integer


        ''' <summary>
        ''' The reader goes to the base class, but GetOrdinal looks positions up through
        ''' GartaNiaDB.SQLDataReader. Both must refer to the same open result set, or the cached
        ''' positions will not match the rows the getters read.
        ''' </summary>
        Public Sub New(dataReader As SqlDataReader)
            ' The constructor only forwards the reader to the base class and resolves no positions
            ' itself. Whatever runs GetOrdinal must do so before the first property is read.
            MyBase.new(dataReader)
        End Sub
        ''' <summary>
        ''' Each column is looked up by name once and its position is cached. The procedure can
        ''' therefore reorder its columns without breaking the getters, while each per-row read
        ''' stays positional. For example, if DocumentId is returned as the third column,
        ''' _DocumentId becomes 2 and DocumentId reads index 2 on every row.
        ''' </summary>
        Protected Overrides Sub GetOrdinal()
            ' SqlDataReader.GetOrdinal throws IndexOutOfRangeException when no column has the
            ' given name. A column dropped or renamed in the result set stops this method at that
            ' lookup and leaves every later field at its previous value.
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
            _IsEncripted = GartaNiaDB.SQLDataReader.GetOrdinal("IsEncripted")
            _EncriptContractName = GartaNiaDB.SQLDataReader.GetOrdinal("EncriptContractName")
            _TasksCount = GartaNiaDB.SQLDataReader.GetOrdinal("TasksCount")
            _FullOffline = GartaNiaDB.SQLDataReader.GetOrdinal("FullOffline")
            _FileStatus = GartaNiaDB.SQLDataReader.GetOrdinal("FileStatus")
            _Description = GartaNiaDB.SQLDataReader.GetOrdinal("Description")
            _MailListId = GartaNiaDB.SQLDataReader.GetOrdinal("MailListId")
            _CheckOutDate = GartaNiaDB.SQLDataReader.GetOrdinal("CheckOutDate")
            _FileSize = GartaNiaDB.SQLDataReader.GetOrdinal("FileSize")
            _AmountOfNewItems = GartaNiaDB.SQLDataReader.GetOrdinal("AmountOfNewItems")
            _Status = GartaNiaDB.SQLDataReader.GetOrdinal("Status")
            _Type = GartaNiaDB.SQLDataReader.GetOrdinal("Type")
            _ShortCutAttachments = GartaNiaDB.SQLDataReader.GetOrdinal("ShortCutAttachments")
            _DocumentIsUsedAsLetterMergeSource = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentIsUsedAsLetterMergeSource")
            _OutlookItemKind = GartaNiaDB.SQLDataReader.GetOrdinal("OutlookItemKind")
            _HasShortcut = GartaNiaDB.SQLDataReader.GetOrdinal("HasShortcut")
            _AgendaItemId = GartaNiaDB.SQLDataReader.GetOrdinal("AgendaItemId")
            _LatestActiveVersion_Approved = GartaNiaDB.SQLDataReader.GetOrdinal("LatestActiveVersion_Approved")
            _IsInProcessSigning = GartaNiaDB.SQLDataReader.GetOrdinal("IsInProcessSigning")
            _EnvelopesSubStatusesBitSum = GartaNiaDB.SQLDataReader.GetOrdinal("EnvelopesSubStatusesBitSum")
            _CertifiedBySigning = GartaNiaDB.SQLDataReader.GetOrdinal("CertifiedBySigning")
            ' These strings must match the result set's column names, not the field or property
            ' names. SqlDataReader.GetOrdinal tries an exact match first and then a
            ' case-insensitive one, so a difference in case alone does not make a lookup fail.
            _ParentFileIsLocked = GartaNiaDB.SQLDataReader.GetOrdinal("ParentFileIsLocked")
        End Sub


        ''' <summary>
        ''' Like every getter in this class, DocumentId stores nothing: it reads the current row at
        ''' the position cached in _DocumentId, so calls made on different rows return different
        ''' values.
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
        ''' <summary>
        ''' CreatedBy_Name comes from its own column rather than from any lookup by CreatedBy, so
        ''' the name is whatever the result set supplied for that row.
        ''' </summary>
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
        Public ReadOnly Property Attachments() As Integer
            Get
                Return GartaNiaDB.GetInteger(_Attachments)
            End Get
        End Property
        Public ReadOnly Property FileId() As Integer
            Get
                Return GartaNiaDB.GetInteger(_FileId)
            End Get
        End Property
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
        ''' <summary>
        ''' IsOffline is read as Integer here, while the file alerts wrapper reads a column of the
        ''' same name with GetBoolean. Code that copies values between the two wrappers has to
        ''' convert between the types.
        ''' </summary>
        Public ReadOnly Property IsOffline() As Integer
            Get
                Return GartaNiaDB.GetInteger(_IsOffline)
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
        Public ReadOnly Property ImageSize() As String
            Get
                Return GartaNiaDB.GetString(_ImageSize)
            End Get
        End Property
        ''' <summary>
        ''' Deleted is Boolean here, as in the templates wrapper, so values of this column can move
        ''' between those two wrappers without conversion.
        ''' </summary>
        Public ReadOnly Property Deleted() As Boolean
            Get
                Return GartaNiaDB.GetBoolean(_Deleted)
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
        ''' <summary>
        ''' IsEncripted follows the same split as IsOffline: it is Integer here and Boolean in the
        ''' file alerts wrapper.
        ''' </summary>
        Public ReadOnly Property IsEncripted() As Integer
            Get
                Return GartaNiaDB.GetInteger(_IsEncripted)
            End Get
        End Property
        Public ReadOnly Property EncriptContractName() As String
            Get
                Return GartaNiaDB.GetString(_EncriptContractName)
            End Get
        End Property
        Public ReadOnly Property TasksCount() As Integer
            Get
                Return GartaNiaDB.GetInteger(_TasksCount)
            End Get
        End Property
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
        ''' FileSize is the only getter in this class read through GetLong, so values above
        ''' Integer.MaxValue survive. For example, 3,000,000,000 fits a Long but is larger than
        ''' 2,147,483,647, the most an Integer getter could return.
        ''' </summary>
        Public ReadOnly Property FileSize() As Long
            Get
                Return GartaNiaDB.GetLong(_FileSize)
            End Get
        End Property
        Public ReadOnly Property AmountOfNewItems() As Integer
            Get
                Return GartaNiaDB.GetInteger(_AmountOfNewItems)
            End Get
        End Property
        Public ReadOnly Property Status() As Integer
            Get
                Return GartaNiaDB.GetInteger(_Status)
            End Get
        End Property
        Public ReadOnly Property Type() As Integer
            Get
                Return GartaNiaDB.GetInteger(_Type)
            End Get
        End Property
        Public ReadOnly Property ShortCutAttachments() As Integer
            Get
                Return GartaNiaDB.GetInteger(_ShortCutAttachments)
            End Get
        End Property
        Public ReadOnly Property DocumentIsUsedAsLetterMergeSource() As Integer
            Get
                Return GartaNiaDB.GetInteger(_DocumentIsUsedAsLetterMergeSource)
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
        Public ReadOnly Property AgendaItemId() As Integer
            Get
                Return GartaNiaDB.GetInteger(_AgendaItemId)
            End Get
        End Property
        ''' <summary>
        ''' LatestActiveVersion_Approved is read as Boolean, and GetBoolean decides how the column's
        ''' stored value maps to True or False.
        ''' </summary>
        Public ReadOnly Property LatestActiveVersion_Approved As Boolean
            Get
                Return GartaNiaDB.GetBoolean(_LatestActiveVersion_Approved)
            End Get
        End Property
        Public ReadOnly Property IsInProcessSigning() As Boolean
            Get
                Return GartaNiaDB.GetBoolean(_IsInProcessSigning)
            End Get
        End Property
        ''' <summary>
        ''' The bit-sum column is returned as one Integer. This class does not split it into
        ''' individual bits, so any bit testing is left to the caller.
        ''' </summary>
        Public ReadOnly Property EnvelopesSubStatusesBitSum() As Integer
            Get
                Return GartaNiaDB.GetInteger(_EnvelopesSubStatusesBitSum)
            End Get
        End Property
        Public ReadOnly Property CertifiedBySigning As Integer
            Get
                ' Unlike every other getter in this class, this one calls
                ' GartaNiaDB.GetIntegerButZeroNotConsiderAsNull and passes -1 as a second
                ' argument. That helper, not GetInteger, decides what comes back for NULL or zero,
                ' so compare results against that helper's convention.
                Return GartaNiaDB.GetIntegerButZeroNotConsiderAsNull(_CertifiedBySigning, -1)
            End Get
        End Property
        ''' <summary>
        ''' ParentFileIsLocked is the last of the 58 columns and its lookup is the last line of
        ''' GetOrdinal. A missing column anywhere earlier in that list therefore leaves this
        ''' position unset.
        ''' </summary>
        Public ReadOnly Property ParentFileIsLocked() As Boolean
            Get
                Return GartaNiaDB.GetBoolean(_ParentFileIsLocked)
            End Get
        End Property

    End Class
    ''' <summary>
    ''' Exposes a 25-column result set in the same way: GetOrdinal caches one position per column by
    ''' name, and each property reads the current row through GartaNiaDB at that position. Several
    ''' column names match those of the document alerts wrapper, but each class caches its own
    ''' positions against its own result set.
    ''' </summary>
    Private Class OrganizationHierachy_LoadFilesAlerts
        Inherits Provider.StoredProcedureWrapperBase

        'GetOrdinal
        Private _FileID As Integer
        ''' <summary>
        ''' As in the document wrapper, these fields start at 0 and hold valid zero-based positions
        ''' only after GetOrdinal has run against the open result set.
        ''' </summary>
        Private _RefNodeId As Integer
        Private _NodeType As Integer
        Private _Title As Integer
        Private _Created As Integer
        Private _CreatedBy As Integer
        Private _CreatedBy_Name As Integer
        Private _LastEdited As Integer
        Private _LastEditedBy As Integer
        Private _LastEditedBy_Name As Integer
        Private _Summary As Integer
        Private _IsOffline As Integer
        Private _TypeName As Integer
        Private _HasNotes As Integer
        Private _Number As Integer
        Private _FileTypeId As Integer
        Private _DisplayNamePattern As Integer
        Private _IsEncripted As Integer
        Private _EncriptContractName As Integer
        Private _TasksCount As Integer
        Private _FullOffline As Integer
        Private _Status As Integer
        Private _SynchronizeSource As Integer
        Private _AmountOfNewItems As Integer
        Private _HasWebPage As Integer

        ''' <summary>
        ''' As in the document alerts wrapper, the reader goes to the base class while GetOrdinal
        ''' resolves positions through GartaNiaDB.SQLDataReader.
        ''' </summary>
        Public Sub New(dataReader As SqlDataReader)
            ' The constructor only forwards the reader; positions are resolved later by
            ' GetOrdinal.
            MyBase.new(dataReader)
        End Sub
        Protected Overrides Sub GetOrdinal()
            ' The string "FileID" is matched exactly first and then case-insensitively, so a
            ' column spelled FileId would also be found.
            _FileID = GartaNiaDB.SQLDataReader.GetOrdinal("FileID")
            _RefNodeId = GartaNiaDB.SQLDataReader.GetOrdinal("RefNodeId")
            _NodeType = GartaNiaDB.SQLDataReader.GetOrdinal("NodeType")
            _Title = GartaNiaDB.SQLDataReader.GetOrdinal("Title")
            _Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
            _CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
            _CreatedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy_Name")
            _LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("LastEdited")
            _LastEditedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy")
            _LastEditedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy_Name")
            _Summary = GartaNiaDB.SQLDataReader.GetOrdinal("Summary")
            _IsOffline = GartaNiaDB.SQLDataReader.GetOrdinal("IsOffline")
            _TypeName = GartaNiaDB.SQLDataReader.GetOrdinal("TypeName")
            _HasNotes = GartaNiaDB.SQLDataReader.GetOrdinal("HasNotes")
            _Number = GartaNiaDB.SQLDataReader.GetOrdinal("Number")
            _FileTypeId = GartaNiaDB.SQLDataReader.GetOrdinal("FileTypeId")
            _DisplayNamePattern = GartaNiaDB.SQLDataReader.GetOrdinal("DisplayNamePattern")
            _IsEncripted = GartaNiaDB.SQLDataReader.GetOrdinal("IsEncripted")
            _EncriptContractName = GartaNiaDB.SQLDataReader.GetOrdinal("EncriptContractName")
            _TasksCount = GartaNiaDB.SQLDataReader.GetOrdinal("TasksCount")
            _FullOffline = GartaNiaDB.SQLDataReader.GetOrdinal("FullOffline")
            _Status = GartaNiaDB.SQLDataReader.GetOrdinal("Status")
            _SynchronizeSource = GartaNiaDB.SQLDataReader.GetOrdinal("SynchronizeSource")
            _AmountOfNewItems = GartaNiaDB.SQLDataReader.GetOrdinal("AmountOfNewItems")
            ' HasWebPage is the last lookup. A missing name at any earlier lookup throws before
            ' this one runs, leaving this position at its previous value.
            _HasWebPage = GartaNiaDB.SQLDataReader.GetOrdinal("HasWebPage")

        End Sub

        ''' <summary>
        ''' FileID adds no null check, so a NULL in this column comes back as whatever GetInteger
        ''' returns for NULL.
        ''' </summary>
        Public ReadOnly Property FileID() As Integer
            Get
                Return GartaNiaDB.GetInteger(_FileID)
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
        ''' <summary>
        ''' Here IsOffline is a Boolean read through GetBoolean, unlike the Integer read of the
        ''' same-named column in the document alerts wrapper.
        ''' </summary>
        Public ReadOnly Property IsOffline() As Boolean
            Get
                Return GartaNiaDB.GetBoolean(_IsOffline)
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
        Public ReadOnly Property Number() As String
            Get
                Return GartaNiaDB.GetString(_Number)
            End Get
        End Property
        Public ReadOnly Property FileTypeId() As Integer
            Get
                Return GartaNiaDB.GetInteger(_FileTypeId)
            End Get
        End Property
        ''' <summary>
        ''' DisplayNamePattern is returned as raw text, and this class applies no pattern to any
        ''' title or number.
        ''' </summary>
        Public ReadOnly Property DisplayNamePattern() As String
            Get
                Return GartaNiaDB.GetString(_DisplayNamePattern)
            End Get
        End Property
        Public ReadOnly Property IsEncripted() As Boolean
            Get
                Return GartaNiaDB.GetBoolean(_IsEncripted)
            End Get
        End Property
        Public ReadOnly Property EncriptContractName() As String
            Get
                Return GartaNiaDB.GetString(_EncriptContractName)
            End Get
        End Property
        Public ReadOnly Property TasksCount() As Integer
            Get
                Return GartaNiaDB.GetInteger(_TasksCount)
            End Get
        End Property
        ''' <summary>
        ''' FullOffline is still an Integer read even though IsOffline in this class is Boolean, so
        ''' callers must handle the two offline columns differently.
        ''' </summary>
        Public ReadOnly Property FullOffline() As Integer
            Get
                Return GartaNiaDB.GetInteger(_FullOffline)
            End Get
        End Property

        Public ReadOnly Property Status() As Integer
            Get
                Return GartaNiaDB.GetInteger(_Status)
            End Get
        End Property
        ''' <summary>
        ''' SynchronizeSource is returned as a raw Integer, and nothing in this class maps it to
        ''' named values.
        ''' </summary>
        Public ReadOnly Property SynchronizeSource() As Integer
            Get
                Return GartaNiaDB.GetInteger(_SynchronizeSource)
            End Get
        End Property

        Public ReadOnly Property AmountOfNewItems() As Integer
            Get
                Return GartaNiaDB.GetInteger(_AmountOfNewItems)
            End Get
        End Property
        ''' <summary>
        ''' HasWebPage is the last of the 25 columns, and its position comes from the final lookup
        ''' in GetOrdinal.
        ''' </summary>
        Public ReadOnly Property HasWebPage As Boolean
            Get
                Return GartaNiaDB.GetBoolean(_HasWebPage)
            End Get
        End Property

    End Class

    Private Partial Class OrganizationHierachy_LoadSharedToOneDriveDocuments
        Inherits Provider.StoredProcedureWrapperBase

        'GetOrdinal
        Private _DocumentId As Integer
        ''' <summary>
        ''' Each of these 79 Integer fields is named after a result-set column and, like the alert
        ''' wrappers' fields, holds a zero-based position. All of them start at 0, and a field still
        ''' at 0 points at the first column.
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
        Private _FileId As Integer
        Private _Number As Integer
        Private _MajorVersion As Integer
        Private _MinorVersion As Integer
        Private _Published As Integer
        Private _PublishedBy As Integer
        Private _PublishedBy_Name As Integer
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
        Private _HasShortcut As Integer
        Private _TemplateId As Integer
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
        Private _ShowIconInGreyTone As Integer
        Private _ShowConfidentialIcon As Integer
        Private _PACReferenceId As Integer
        Private _AgendaItemId As Integer
        Private _UseAsSource As Integer
        Private _Viewed As Integer
        Private _DocumentDirection As Integer
        Private _Locked As Integer
        Private _ParentFileIsLocked As Integer
        Private _LatestActiveVersion_Approved As Integer
        Private _HasAttachment As Integer
        Private _IsInProcessSigning As Integer
        Private _EnvelopesSubStatusesBitSum As Integer
        Private _CertifiedBySigning As Integer
        ''' <summary>
        ''' _DateTaken, _OneDriveId, _OneDrivePublishDate, _ETag and _GartaNiaLocation name columns
        ''' that neither alert wrapper has, so neither alert wrapper's GetOrdinal looks them up.
        ''' </summary>
        Private _DateTaken As Integer
        Private _OneDriveId As Integer
        Private _OneDrivePublishDate As Integer
        Private _ETag As Integer
        Private _GartaNiaLocation As Integer


        ''' <summary>
        ''' Like the alert wrappers, this constructor only forwards the reader to
        ''' Provider.StoredProcedureWrapperBase and assigns none of the position fields above.
        ''' </summary>
        Public Sub New(dataReader As SqlDataReader)
            MyBase.new(dataReader)
        End Sub
    End Class
End Class
End Namespace

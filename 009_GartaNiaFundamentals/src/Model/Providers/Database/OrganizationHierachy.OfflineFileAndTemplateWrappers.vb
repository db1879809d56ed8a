' Gives typed, read-only access to the rows of several stored procedure result sets used by the
' database OrganizationHierachy provider, all over one shared SqlDataReader. The wrappers derive
' from Provider.StoredProcedureWrapperBase and pass the reader to the base constructor. Each keeps
' Integer fields that hold column ordinals, not values. An overridden GetOrdinal fills those
' fields by looking up column names, and each property then reads the current row at its cached
' ordinal through the base GetInteger, GetString, GetBoolean or GetDateTime helpers. Ordinals must
' be resolved before any property is read, and the caller decides which row is current by
' advancing the reader.
Namespace Model.Providers.Database
Partial Class OrganizationHierachy
    Inherits GartaNia.Fundamentals.Model.Providers.OrganizationHierachy

    Partial Private Class OrganizationHierachy_LoadAutomaticDiscardingArchieveFilesByParent
        Inherits Provider.StoredProcedureWrapperBase

        ''' <summary>
        ''' Getters in this wrapper read the current row at the ordinal stored in the underscore
        ''' field of the same name, so that field must already hold the column's resolved position.
        ''' An Integer field still at its default of 0 would make the getter read the row's first
        ''' column instead.
        ''' </summary>
        Public ReadOnly Property RefNodeId As Integer
            Get
                Return GetInteger(_RefNodeId)
            End Get
        End Property

        Public ReadOnly Property NodeType As Integer
            Get
                Return GetInteger(_NodeType)
            End Get
        End Property

        ''' <summary>
        ''' The file key here comes from the _FileFileID ordinal, while the other wrappers in this
        ''' class expose a FileID property read from _FileID. Code shared between this wrapper and
        ''' those cannot assume one property name for the key.
        ''' </summary>
        Public ReadOnly Property FileFileID As Integer
            Get
                Return GetInteger(_FileFileID)
            End Get
        End Property

        Public ReadOnly Property Title As String
            Get
                Return GetString(_Title)
            End Get
        End Property

        ''' <summary>
        ''' Created and LastEdited come back as Date through GetDateTime. What a database null turns
        ''' into is decided by that base helper, not by this getter.
        ''' </summary>
        Public ReadOnly Property Created As Date
            Get
                Return GetDateTime(_Created)
            End Get
        End Property

        Public ReadOnly Property CreatedBy As Integer
            Get
                Return GetInteger(_CreatedBy)
            End Get
        End Property

        Public ReadOnly Property CreatedBy_Name As String
            Get
                Return GetString(_CreatedBy_Name)
            End Get
        End Property

        Public ReadOnly Property LastEdited As Date
            Get
                Return GetDateTime(_LastEdited)
            End Get
        End Property

        Public ReadOnly Property LastEditedBy As Integer
            Get
                Return GetInteger(_LastEditedBy)
            End Get
        End Property

        Public ReadOnly Property LastEditedBy_Name As String
            Get
                Return GetString(_LastEditedBy_Name)
            End Get
        End Property

        Public ReadOnly Property Summary As String
            Get
                Return GetString(_Summary)
            End Get
        End Property

        ''' <summary>
        ''' IsOffline is a Boolean flag, while FullOffline further down is exposed as an Integer.
        ''' Callers have to compare FullOffline numerically rather than treat it as True/False, and
        ''' the two values are not interchangeable.
        ''' </summary>
        Public ReadOnly Property IsOffline As Boolean
            Get
                Return GetBoolean(_IsOffline)
            End Get
        End Property

        Public ReadOnly Property TypeName As String
            Get
                Return GetString(_TypeName)
            End Get
        End Property

        Public ReadOnly Property HasNotes As Boolean
            Get
                Return GetBoolean(_HasNotes)
            End Get
        End Property

        Public ReadOnly Property Number As String
            Get
                Return GetString(_Number)
            End Get
        End Property

        Public ReadOnly Property FileTypeId As Integer
            Get
                Return GetInteger(_FileTypeId)
            End Get
        End Property

        Public ReadOnly Property DisplayNamePattern As String
            Get
                Return GetString(_DisplayNamePattern)
            End Get
        End Property

        Public ReadOnly Property IsEncripted As Boolean
            Get
                Return GetBoolean(_IsEncripted)
            End Get
        End Property

        Public ReadOnly Property EncriptContractName As String
            Get
                Return GetString(_EncriptContractName)
            End Get
        End Property

        Public ReadOnly Property TasksCount As Integer
            Get
                Return GetInteger(_TasksCount)
            End Get
        End Property

        Public ReadOnly Property FullOffline As Integer
            Get
                Return GetInteger(_FullOffline)
            End Get
        End Property

        Public ReadOnly Property Status As Integer
            Get
                Return GetInteger(_Status)
            End Get
        End Property

        Public ReadOnly Property StatusName As String
            Get
                Return GetString(_StatusName)
            End Get
        End Property

        Public ReadOnly Property SynchronizeSource As Integer
            Get
                Return GetInteger(_SynchronizeSource)
            End Get
        End Property

        Public ReadOnly Property Description As String
            Get
                Return GetString(_Description)
            End Get
        End Property

        Public ReadOnly Property CustomData As String
            Get
                Return GetString(_CustomData)
            End Get
        End Property

        Public ReadOnly Property HasShortcut As Boolean
            Get
                Return GetBoolean(_HasShortcut)
            End Get
        End Property

        Public ReadOnly Property HasWebPage As Boolean
            Get
                Return GetBoolean(_HasWebPage)
            End Get
        End Property

        ''' <summary>
        ''' The AutomaticDiscarding code id and name, AutomaticDiscardedDate,
        ''' AutomaticDiscardingState and AutomaticDiscardingConflict are read only by this wrapper.
        ''' The offline, DNWE, contact-account and template wrappers below do not read these
        ''' columns.
        ''' </summary>
        Public ReadOnly Property AutomaticDiscardingCodeId As Integer
            Get
                Return GetInteger(_AutomaticDiscardingCodeId)
            End Get
        End Property

        Public ReadOnly Property AutomaticDiscardingCodeName As String
            Get
                Return GetString(_AutomaticDiscardingCodeName)
            End Get
        End Property

        Public ReadOnly Property AutomaticDiscardedDate As Date
            Get
                Return GetDateTime(_AutomaticDiscardedDate)
            End Get
        End Property

        ''' <summary>
        ''' The property is typed as the DiscardingState enum, but the column is read as a plain
        ''' integer, so the enum is only as accurate as the value stored in the database.
        ''' </summary>
        Public ReadOnly Property AutomaticDiscardingState As GartaNia.Fundamentals.Enums.DiscardingState
            Get
                ' GetInteger's Integer is converted implicitly to DiscardingState on return. A
                ' column value of 2, for example, becomes the member whose underlying value is 2.
                ' An integer with no named member still converts without an error, so callers
                ' switching on this value need a default branch.
                Return GetInteger(_AutomaticDiscardingState)
            End Get
        End Property

        Public ReadOnly Property AutomaticDiscardingConflict As Boolean
            Get
                Return GetBoolean(_AutomaticDiscardingConflict)
            End Get
        End Property

        ''' <summary>
        ''' HasSubFiles is a per-row Boolean taken straight from the result set. This wrapper does
        ''' not inspect other rows to work out whether children exist.
        ''' </summary>
        Public ReadOnly Property HasSubFiles As Boolean
            Get
                Return GetBoolean(_HasSubFiles)
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Typed view over one row of the offline-files-by-parent result set. It reads 28 columns, each
    ''' backed by an Integer ordinal field and a read-only getter that returns the column's .NET
    ''' type.
    ''' </summary>
    Private Class OrganizationHierachy_LoadOfflineFilesByParent
        Inherits Provider.StoredProcedureWrapperBase

        ''' <summary>
        ''' These fields hold column positions, not column values. That is why every one is an
        ''' Integer even where the property it feeds returns a String, Date or Boolean.
        ''' </summary>
        Private _FileID As Integer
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
        Private _Description As Integer
        Private _IsRootForOfflineFolder As Integer
        Private _HasShortcut As Integer
        Private _HasWebPage As Integer
        Private _Locked As Integer

        ''' <summary>
        ''' The reader is handed to the base class and kept there as SQLDataReader. Nothing in this
        ''' class calls Read, so which row the getters see depends entirely on how the caller
        ''' advances the shared reader.
        ''' </summary>
        Public Sub New(ByVal dataReader As Microsoft.Data.SqlClient.SqlDataReader)
            MyBase.New(dataReader)
        End Sub

        ''' <summary>
        ''' Resolves every column by name once, so the getters can then read by position without a
        ''' name lookup per row. SqlDataReader.GetOrdinal throws IndexOutOfRangeException when a
        ''' name is absent, so the stored procedure's result must contain all 28 names listed here.
        ''' Reordering the procedure's columns is harmless because lookup is by name, but renaming
        ''' one needs the same change here.
        ''' </summary>
        Protected Overrides Sub GetOrdinal()
            _FileID = SQLDataReader.GetOrdinal("FileID")
            _RefNodeId = SQLDataReader.GetOrdinal("RefNodeId")
            _NodeType = SQLDataReader.GetOrdinal("NodeType")
            _Title = SQLDataReader.GetOrdinal("Title")
            _Created = SQLDataReader.GetOrdinal("Created")
            _CreatedBy = SQLDataReader.GetOrdinal("CreatedBy")
            _CreatedBy_Name = SQLDataReader.GetOrdinal("CreatedBy_Name")
            _LastEdited = SQLDataReader.GetOrdinal("LastEdited")
            _LastEditedBy = SQLDataReader.GetOrdinal("LastEditedBy")
            _LastEditedBy_Name = SQLDataReader.GetOrdinal("LastEditedBy_Name")
            _Summary = SQLDataReader.GetOrdinal("Summary")
            _IsOffline = SQLDataReader.GetOrdinal("IsOffline")
            _TypeName = SQLDataReader.GetOrdinal("TypeName")
            _HasNotes = SQLDataReader.GetOrdinal("HasNotes")
            _Number = SQLDataReader.GetOrdinal("Number")
            _FileTypeId = SQLDataReader.GetOrdinal("FileTypeId")
            _DisplayNamePattern = SQLDataReader.GetOrdinal("DisplayNamePattern")
            _IsEncripted = SQLDataReader.GetOrdinal("IsEncripted")
            _EncriptContractName = SQLDataReader.GetOrdinal("EncriptContractName")
            _TasksCount = SQLDataReader.GetOrdinal("TasksCount")
            _FullOffline = SQLDataReader.GetOrdinal("FullOffline")
            _Status = SQLDataReader.GetOrdinal("Status")
            _SynchronizeSource = SQLDataReader.GetOrdinal("SynchronizeSource")
            _Description = SQLDataReader.GetOrdinal("Description")
            ' IsRootForOfflineFolder appears in this result set and the DNWE one, but not in the
            ' contact-account or template wrappers. Code that builds a common node from several
            ' wrappers cannot rely on it.
            _IsRootForOfflineFolder = SQLDataReader.GetOrdinal("IsRootForOfflineFolder")
            _HasShortcut = SQLDataReader.GetOrdinal("HasShortcut")
            _HasWebPage = SQLDataReader.GetOrdinal("HasWebPage")
            _Locked = SQLDataReader.GetOrdinal("Locked")
        End Sub

        ''' <summary>
        ''' FileID is this wrapper's key column. RefNodeId and NodeType sit beside it, so one row
        ''' carries both the file's id and the node it is attached to.
        ''' </summary>
        Public ReadOnly Property FileID As Integer
            Get
                Return GetInteger(_FileID)
            End Get
        End Property

        Public ReadOnly Property RefNodeId As Integer
            Get
                Return GetInteger(_RefNodeId)
            End Get
        End Property

        Public ReadOnly Property NodeType As Integer
            Get
                Return GetInteger(_NodeType)
            End Get
        End Property

        Public ReadOnly Property Title As String
            Get
                Return GetString(_Title)
            End Get
        End Property

        Public ReadOnly Property Created As Date
            Get
                Return GetDateTime(_Created)
            End Get
        End Property

        Public ReadOnly Property CreatedBy As Integer
            Get
                Return GetInteger(_CreatedBy)
            End Get
        End Property

        Public ReadOnly Property CreatedBy_Name As String
            Get
                Return GetString(_CreatedBy_Name)
            End Get
        End Property

        Public ReadOnly Property LastEdited As Date
            Get
                Return GetDateTime(_LastEdited)
            End Get
        End Property

        Public ReadOnly Property LastEditedBy As Integer
            Get
                Return GetInteger(_LastEditedBy)
            End Get
        End Property

        Public ReadOnly Property LastEditedBy_Name As String
            Get
                Return GetString(_LastEditedBy_Name)
            End Get
        End Property

        Public ReadOnly Property Summary As String
            Get
                Return GetString(_Summary)
            End Get
        End Property

        ''' <summary>
        ''' In this wrapper IsOffline is again a Boolean while FullOffline stays an Integer. Both
        ''' are read from separate columns, and neither is derived from the other here.
        ''' </summary>
        Public ReadOnly Property IsOffline As Boolean
            Get
                Return GetBoolean(_IsOffline)
            End Get
        End Property

        Public ReadOnly Property TypeName As String
            Get
                Return GetString(_TypeName)
            End Get
        End Property

        Public ReadOnly Property HasNotes As Boolean
            Get
                Return GetBoolean(_HasNotes)
            End Get
        End Property

        Public ReadOnly Property Number As String
            Get
                Return GetString(_Number)
            End Get
        End Property

        Public ReadOnly Property FileTypeId As Integer
            Get
                Return GetInteger(_FileTypeId)
            End Get
        End Property

        Public ReadOnly Property DisplayNamePattern As String
            Get
                Return GetString(_DisplayNamePattern)
            End Get
        End Property

        Public ReadOnly Property IsEncripted As Boolean
            Get
                Return GetBoolean(_IsEncripted)
            End Get
        End Property

        Public ReadOnly Property EncriptContractName As String
            Get
                Return GetString(_EncriptContractName)
            End Get
        End Property

        Public ReadOnly Property TasksCount As Integer
            Get
                Return GetInteger(_TasksCount)
            End Get
        End Property

        ''' <summary>
        ''' FullOffline is returned as a raw Integer with no mapping to an enum. Any meaning given
        ''' to particular values belongs to the caller.
        ''' </summary>
        Public ReadOnly Property FullOffline As Integer
            Get
                Return GetInteger(_FullOffline)
            End Get
        End Property

        Public ReadOnly Property Status As Integer
            Get
                Return GetInteger(_Status)
            End Get
        End Property

        Public ReadOnly Property SynchronizeSource As Integer
            Get
                Return GetInteger(_SynchronizeSource)
            End Get
        End Property

        Public ReadOnly Property Description As String
            Get
                Return GetString(_Description)
            End Get
        End Property

        ''' <summary>
        ''' Read as a Boolean per row. Which row is the offline root is decided by the result set,
        ''' not by any check in this wrapper.
        ''' </summary>
        Public ReadOnly Property IsRootForOfflineFolder As Boolean
            Get
                Return GetBoolean(_IsRootForOfflineFolder)
            End Get
        End Property

        Public ReadOnly Property HasShortcut As Boolean
            Get
                Return GetBoolean(_HasShortcut)
            End Get
        End Property

        Public ReadOnly Property HasWebPage As Boolean
            Get
                Return GetBoolean(_HasWebPage)
            End Get
        End Property

        ''' <summary>
        ''' Locked is the last column resolved in GetOrdinal and is exposed as a Boolean. A renamed
        ''' or dropped Locked column makes GetOrdinal throw before any getter runs.
        ''' </summary>
        Public ReadOnly Property Locked As Boolean
            Get
                Return GetBoolean(_Locked)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Typed view over one row of the DNWE cases result set. It reads 26 columns, the same set as
    ''' the offline wrapper above without IsOffline and FullOffline.
    ''' </summary>
    Private Class OrganizationHierachy_LoadDNWECases
        Inherits Provider.StoredProcedureWrapperBase

        ''' <summary>
        ''' Declared in the same order as the offline wrapper's fields with those two left out. Only
        ''' the names passed to GetOrdinal tie a field to a column; declaration order has no effect.
        ''' </summary>
        Private _FileID As Integer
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
        Private _TypeName As Integer
        Private _HasNotes As Integer
        Private _Number As Integer
        Private _FileTypeId As Integer
        Private _DisplayNamePattern As Integer
        Private _IsEncripted As Integer
        Private _EncriptContractName As Integer
        Private _TasksCount As Integer
        Private _Status As Integer
        Private _SynchronizeSource As Integer
        Private _Description As Integer
        Private _IsRootForOfflineFolder As Integer
        Private _HasShortcut As Integer
        Private _HasWebPage As Integer
        Private _Locked As Integer

        ''' <summary>
        ''' Passes the reader to the base exactly as the offline wrapper does. Both wrappers can
        ''' therefore be built over readers positioned the same way by the caller.
        ''' </summary>
        Public Sub New(ByVal dataReader As Microsoft.Data.SqlClient.SqlDataReader)
            MyBase.New(dataReader)
        End Sub

        ''' <summary>
        ''' Each lookup pairs a field with the column of the same name. Because the lookups run
        ''' together, a schema mismatch shows up as an exception here rather than later when a
        ''' getter is read. Copying a line from the offline wrapper's GetOrdinal that names
        ''' IsOffline or FullOffline would fail, since those columns are not expected in this result
        ''' set.
        ''' </summary>
        Protected Overrides Sub GetOrdinal()
            _FileID = SQLDataReader.GetOrdinal("FileID")
            _RefNodeId = SQLDataReader.GetOrdinal("RefNodeId")
            _NodeType = SQLDataReader.GetOrdinal("NodeType")
            _Title = SQLDataReader.GetOrdinal("Title")
            _Created = SQLDataReader.GetOrdinal("Created")
            _CreatedBy = SQLDataReader.GetOrdinal("CreatedBy")
            _CreatedBy_Name = SQLDataReader.GetOrdinal("CreatedBy_Name")
            _LastEdited = SQLDataReader.GetOrdinal("LastEdited")
            _LastEditedBy = SQLDataReader.GetOrdinal("LastEditedBy")
            _LastEditedBy_Name = SQLDataReader.GetOrdinal("LastEditedBy_Name")
            _Summary = SQLDataReader.GetOrdinal("Summary")
            _TypeName = SQLDataReader.GetOrdinal("TypeName")
            _HasNotes = SQLDataReader.GetOrdinal("HasNotes")
            _Number = SQLDataReader.GetOrdinal("Number")
            _FileTypeId = SQLDataReader.GetOrdinal("FileTypeId")
            _DisplayNamePattern = SQLDataReader.GetOrdinal("DisplayNamePattern")
            _IsEncripted = SQLDataReader.GetOrdinal("IsEncripted")
            _EncriptContractName = SQLDataReader.GetOrdinal("EncriptContractName")
            _TasksCount = SQLDataReader.GetOrdinal("TasksCount")
            _Status = SQLDataReader.GetOrdinal("Status")
            _SynchronizeSource = SQLDataReader.GetOrdinal("SynchronizeSource")
            _Description = SQLDataReader.GetOrdinal("Description")
            _IsRootForOfflineFolder = SQLDataReader.GetOrdinal("IsRootForOfflineFolder")
            _HasShortcut = SQLDataReader.GetOrdinal("HasShortcut")
            _HasWebPage = SQLDataReader.GetOrdinal("HasWebPage")
            _Locked = SQLDataReader.GetOrdinal("Locked")
        End Sub

        ''' <summary>
        ''' FileID is the row key for a DNWE case, read the same way as in the offline wrapper. Code
        ''' that treats both wrappers alike can use FileID, RefNodeId and NodeType from either.
        ''' </summary>
        Public ReadOnly Property FileID As Integer
            Get
                Return GetInteger(_FileID)
            End Get
        End Property

        Public ReadOnly Property RefNodeId As Integer
            Get
                Return GetInteger(_RefNodeId)
            End Get
        End Property

        Public ReadOnly Property NodeType As Integer
            Get
                Return GetInteger(_NodeType)
            End Get
        End Property

        Public ReadOnly Property Title As String
            Get
                Return GetString(_Title)
            End Get
        End Property

        Public ReadOnly Property Created As Date
            Get
                Return GetDateTime(_Created)
            End Get
        End Property

        Public ReadOnly Property CreatedBy As Integer
            Get
                Return GetInteger(_CreatedBy)
            End Get
        End Property

        Public ReadOnly Property CreatedBy_Name As String
            Get
                Return GetString(_CreatedBy_Name)
            End Get
        End Property

        Public ReadOnly Property LastEdited As Date
            Get
                Return GetDateTime(_LastEdited)
            End Get
        End Property

        Public ReadOnly Property LastEditedBy As Integer
            Get
                Return GetInteger(_LastEditedBy)
            End Get
        End Property

        Public ReadOnly Property LastEditedBy_Name As String
            Get
                Return GetString(_LastEditedBy_Name)
            End Get
        End Property

        Public ReadOnly Property Summary As String
            Get
                Return GetString(_Summary)
            End Get
        End Property

        Public ReadOnly Property TypeName As String
            Get
                Return GetString(_TypeName)
            End Get
        End Property

        Public ReadOnly Property HasNotes As Boolean
            Get
                Return GetBoolean(_HasNotes)
            End Get
        End Property

        Public ReadOnly Property Number As String
            Get
                Return GetString(_Number)
            End Get
        End Property

        Public ReadOnly Property FileTypeId As Integer
            Get
                Return GetInteger(_FileTypeId)
            End Get
        End Property

        Public ReadOnly Property DisplayNamePattern As String
            Get
                Return GetString(_DisplayNamePattern)
            End Get
        End Property

        Public ReadOnly Property IsEncripted As Boolean
            Get
                Return GetBoolean(_IsEncripted)
            End Get
        End Property

        Public ReadOnly Property EncriptContractName As String
            Get
                Return GetString(_EncriptContractName)
            End Get
        End Property

        ''' <summary>
        ''' TasksCount is taken as an Integer already computed by the result set. This wrapper does
        ''' no counting of its own.
        ''' </summary>
        Public ReadOnly Property TasksCount As Integer
            Get
                Return GetInteger(_TasksCount)
            End Get
        End Property

        Public ReadOnly Property Status As Integer
            Get
                Return GetInteger(_Status)
            End Get
        End Property

        Public ReadOnly Property SynchronizeSource As Integer
            Get
                Return GetInteger(_SynchronizeSource)
            End Get
        End Property

        Public ReadOnly Property Description As String
            Get
                Return GetString(_Description)
            End Get
        End Property

        ''' <summary>
        ''' Present here as in the offline wrapper, so both DNWE and offline rows can report an
        ''' offline-folder root through the same Boolean getter.
        ''' </summary>
        Public ReadOnly Property IsRootForOfflineFolder As Boolean
            Get
                Return GetBoolean(_IsRootForOfflineFolder)
            End Get
        End Property

        Public ReadOnly Property HasShortcut As Boolean
            Get
                Return GetBoolean(_HasShortcut)
            End Get
        End Property

        Public ReadOnly Property HasWebPage As Boolean
            Get
                Return GetBoolean(_HasWebPage)
            End Get
        End Property

        ''' <summary>
        ''' Locked is read as a Boolean, like the other flags in this wrapper.
        ''' </summary>
        Public ReadOnly Property Locked As Boolean
            Get
                Return GetBoolean(_Locked)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Typed view over one row of the files-by-contact-account result set. It reads 14 columns: the
    ''' common identity, title and audit columns, plus Summary, TypeName, CustomData and HasWebPage.
    ''' It has none of the notes, number, encryption, status or offline columns of the wrappers
    ''' above.
    ''' </summary>
    Private Class OrganizationHierachy_LoadFilesByContactAccount
        Inherits Provider.StoredProcedureWrapperBase

        ''' <summary>
        ''' Only these 14 ordinals are tracked, so a getter for any other column would need a field
        ''' here and a matching lookup in GetOrdinal before it could read anything.
        ''' </summary>
        Private _FileID As Integer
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
        Private _TypeName As Integer
        Private _CustomData As Integer
        Private _HasWebPage As Integer

        ''' <summary>
        ''' Keeps the same construction pattern as the other wrappers: the reader goes to the base,
        ''' and no row is read or advanced here.
        ''' </summary>
        Public Sub New(ByVal dataReader As Microsoft.Data.SqlClient.SqlDataReader)
            MyBase.New(dataReader)
        End Sub

        ''' <summary>
        ''' Looks up just the 14 names declared above. An extra column in the result set is ignored,
        ''' but a missing one makes SqlDataReader.GetOrdinal throw IndexOutOfRangeException.
        ''' </summary>
        Protected Overrides Sub GetOrdinal()
            _FileID = SQLDataReader.GetOrdinal("FileID")
            _RefNodeId = SQLDataReader.GetOrdinal("RefNodeId")
            _NodeType = SQLDataReader.GetOrdinal("NodeType")
            _Title = SQLDataReader.GetOrdinal("Title")
            _Created = SQLDataReader.GetOrdinal("Created")
            _CreatedBy = SQLDataReader.GetOrdinal("CreatedBy")
            _CreatedBy_Name = SQLDataReader.GetOrdinal("CreatedBy_Name")
            _LastEdited = SQLDataReader.GetOrdinal("LastEdited")
            _LastEditedBy = SQLDataReader.GetOrdinal("LastEditedBy")
            _LastEditedBy_Name = SQLDataReader.GetOrdinal("LastEditedBy_Name")
            _Summary = SQLDataReader.GetOrdinal("Summary")
            _TypeName = SQLDataReader.GetOrdinal("TypeName")
            ' CustomData is resolved in this wrapper and in the automatic-discarding one above,
            ' but not in the offline or DNWE wrappers.
            _CustomData = SQLDataReader.GetOrdinal("CustomData")
            _HasWebPage = SQLDataReader.GetOrdinal("HasWebPage")
        End Sub

        Public ReadOnly Property FileID As Integer
            Get
                Return GetInteger(_FileID)
            End Get
        End Property

        Public ReadOnly Property RefNodeId As Integer
            Get
                Return GetInteger(_RefNodeId)
            End Get
        End Property

        Public ReadOnly Property NodeType As Integer
            Get
                Return GetInteger(_NodeType)
            End Get
        End Property

        Public ReadOnly Property Title As String
            Get
                Return GetString(_Title)
            End Get
        End Property

        Public ReadOnly Property Created As Date
            Get
                Return GetDateTime(_Created)
            End Get
        End Property

        Public ReadOnly Property CreatedBy As Integer
            Get
                Return GetInteger(_CreatedBy)
            End Get
        End Property

        Public ReadOnly Property CreatedBy_Name As String
            Get
                Return GetString(_CreatedBy_Name)
            End Get
        End Property

        Public ReadOnly Property LastEdited As Date
            Get
                Return GetDateTime(_LastEdited)
            End Get
        End Property

        Public ReadOnly Property LastEditedBy As Integer
            Get
                Return GetInteger(_LastEditedBy)
            End Get
        End Property

        Public ReadOnly Property LastEditedBy_Name As String
            Get
                Return GetString(_LastEditedBy_Name)
            End Get
        End Property

        Public ReadOnly Property Summary As String
            Get
                Return GetString(_Summary)
            End Get
        End Property

        Public ReadOnly Property TypeName As String
            Get
                Return GetString(_TypeName)
            End Get
        End Property

        ''' <summary>
        ''' CustomData comes back as an uninterpreted String. Any parsing of its contents is left to
        ''' the caller.
        ''' </summary>
        Public ReadOnly Property CustomData As String
            Get
                Return GetString(_CustomData)
            End Get
        End Property

        ''' <summary>
        ''' HasWebPage is the one flag this wrapper shares with all three file wrappers above, read
        ''' the same way through GetBoolean.
        ''' </summary>
        Public ReadOnly Property HasWebPage As Boolean
            Get
                Return GetBoolean(_HasWebPage)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Typed view over one row of the templates-by-title result set. Its 34 columns describe a
    ''' document rather than a file: versions, check-out, publishing, deletion, link and template
    ''' path. The row key is DocumentId, and FileId is a separate column alongside it.
    ''' </summary>
    Private Class OrganizationHierachy_LoadTemplatesByTitle
        Inherits Provider.StoredProcedureWrapperBase

        ''' <summary>
        ''' The list of ordinal fields runs from DocumentId to TemplatePath. The same names, apart
        ''' from the first, reappear in the next wrapper.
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
        Private _TemplatePath As Integer

        ''' <summary>
        ''' The reader is passed to the base unchanged. As with the file wrappers, the caller
        ''' controls which row is current.
        ''' </summary>
        Public Sub New(ByVal dataReader As Microsoft.Data.SqlClient.SqlDataReader)
            MyBase.New(dataReader)
        End Sub

        ''' <summary>
        ''' Performs 34 name lookups into their fields. Assignment order does not matter because
        ''' each lookup depends only on its own column name. A failure on any one name stops the
        ''' whole resolution with an exception.
        ''' </summary>
        Protected Overrides Sub GetOrdinal()
            _DocumentId = SQLDataReader.GetOrdinal("DocumentId")
            _RefNodeId = SQLDataReader.GetOrdinal("RefNodeId")
            _NodeType = SQLDataReader.GetOrdinal("NodeType")
            _Title = SQLDataReader.GetOrdinal("Title")
            _CheckOutTo = SQLDataReader.GetOrdinal("CheckOutTo")
            _Extension = SQLDataReader.GetOrdinal("Extension")
            _Created = SQLDataReader.GetOrdinal("Created")
            _CreatedBy = SQLDataReader.GetOrdinal("CreatedBy")
            _CreatedBy_Name = SQLDataReader.GetOrdinal("CreatedBy_Name")
            _LastEdited = SQLDataReader.GetOrdinal("LastEdited")
            _LastEditedBy = SQLDataReader.GetOrdinal("LastEditedBy")
            _LastEditedBy_Name = SQLDataReader.GetOrdinal("LastEditedBy_Name")
            _Summary = SQLDataReader.GetOrdinal("Summary")
            ' This wrapper asks for "FileId" where the file wrappers ask for "FileID".
            ' SqlDataReader.GetOrdinal falls back to a case-insensitive match, so either spelling
            ' finds the column as long as no two columns differ only by case.
            _FileId = SQLDataReader.GetOrdinal("FileId")
            _Number = SQLDataReader.GetOrdinal("Number")
            _MajorVersion = SQLDataReader.GetOrdinal("MajorVersion")
            _MinorVersion = SQLDataReader.GetOrdinal("MinorVersion")
            _Published = SQLDataReader.GetOrdinal("Published")
            _PublishedBy = SQLDataReader.GetOrdinal("PublishedBy")
            _PublishedBy_Name = SQLDataReader.GetOrdinal("PublishedBy_Name")
            _Deleted = SQLDataReader.GetOrdinal("Deleted")
            _DeletedRefNodeId = SQLDataReader.GetOrdinal("DeletedRefNodeId")
            _DeletedNodeType = SQLDataReader.GetOrdinal("DeletedNodeType")
            _DeletedDate = SQLDataReader.GetOrdinal("DeletedDate")
            _DeletedBy = SQLDataReader.GetOrdinal("DeletedBy")
            _ReadOnlyExtension = SQLDataReader.GetOrdinal("ReadOnlyExtension")
            _TypeName = SQLDataReader.GetOrdinal("TypeName")
            _Link = SQLDataReader.GetOrdinal("Link")
            _LinkType = SQLDataReader.GetOrdinal("LinkType")
            _DocumentTypeId = SQLDataReader.GetOrdinal("DocumentTypeId")
            _Description = SQLDataReader.GetOrdinal("Description")
            _MailListId = SQLDataReader.GetOrdinal("MailListId")
            _CheckOutDate = SQLDataReader.GetOrdinal("CheckOutDate")
            _TemplatePath = SQLDataReader.GetOrdinal("TemplatePath")
        End Sub

        ''' <summary>
        ''' DocumentId is this row's own key. FileId further down identifies a related file, so the
        ''' two should not be swapped when building tree nodes from this wrapper.
        ''' </summary>
        Public ReadOnly Property DocumentId As Integer
            Get
                Return GetInteger(_DocumentId)
            End Get
        End Property

        Public ReadOnly Property RefNodeId As Integer
            Get
                Return GetInteger(_RefNodeId)
            End Get
        End Property

        Public ReadOnly Property NodeType As Integer
            Get
                Return GetInteger(_NodeType)
            End Get
        End Property

        Public ReadOnly Property Title As String
            Get
                Return GetString(_Title)
            End Get
        End Property

        ''' <summary>
        ''' CheckOutTo is an Integer read from the row, and CheckOutDate near the end is a Date.
        ''' Together they describe a check-out, but this wrapper does not relate them to each other.
        ''' </summary>
        Public ReadOnly Property CheckOutTo As Integer
            Get
                Return GetInteger(_CheckOutTo)
            End Get
        End Property

        Public ReadOnly Property Extension As String
            Get
                Return GetString(_Extension)
            End Get
        End Property

        Public ReadOnly Property Created As Date
            Get
                Return GetDateTime(_Created)
            End Get
        End Property

        Public ReadOnly Property CreatedBy As Integer
            Get
                Return GetInteger(_CreatedBy)
            End Get
        End Property

        Public ReadOnly Property CreatedBy_Name As String
            Get
                Return GetString(_CreatedBy_Name)
            End Get
        End Property

        Public ReadOnly Property LastEdited As Date
            Get
                Return GetDateTime(_LastEdited)
            End Get
        End Property

        Public ReadOnly Property LastEditedBy As Integer
            Get
                Return GetInteger(_LastEditedBy)
            End Get
        End Property

        Public ReadOnly Property LastEditedBy_Name As String
            Get
                Return GetString(_LastEditedBy_Name)
            End Get
        End Property

        Public ReadOnly Property Summary As String
            Get
                Return GetString(_Summary)
            End Get
        End Property

        Public ReadOnly Property FileId As Integer
            Get
                Return GetInteger(_FileId)
            End Get
        End Property

        Public ReadOnly Property Number As String
            Get
                Return GetString(_Number)
            End Get
        End Property

        ''' <summary>
        ''' MajorVersion and MinorVersion are kept as two separate integers. Nothing here combines
        ''' them into one version value, so callers must handle both.
        ''' </summary>
        Public ReadOnly Property MajorVersion As Integer
            Get
                Return GetInteger(_MajorVersion)
            End Get
        End Property

        Public ReadOnly Property MinorVersion As Integer
            Get
                Return GetInteger(_MinorVersion)
            End Get
        End Property

        ''' <summary>
        ''' Published is a Date, not a flag, with PublishedBy and PublishedBy_Name read as separate
        ''' columns next to it.
        ''' </summary>
        Public ReadOnly Property Published As Date
            Get
                Return GetDateTime(_Published)
            End Get
        End Property

        Public ReadOnly Property PublishedBy As Integer
            Get
                Return GetInteger(_PublishedBy)
            End Get
        End Property

        Public ReadOnly Property PublishedBy_Name As String
            Get
                Return GetString(_PublishedBy_Name)
            End Get
        End Property

        ''' <summary>
        ''' Deleted is a Boolean. DeletedRefNodeId, DeletedNodeType, DeletedDate and DeletedBy are
        ''' read from their own columns, and this wrapper does not check whether Deleted agrees with
        ''' them.
        ''' </summary>
        Public ReadOnly Property Deleted As Boolean
            Get
                Return GetBoolean(_Deleted)
            End Get
        End Property

        Public ReadOnly Property DeletedRefNodeId As Integer
            Get
                Return GetInteger(_DeletedRefNodeId)
            End Get
        End Property

        Public ReadOnly Property DeletedNodeType As Integer
            Get
                Return GetInteger(_DeletedNodeType)
            End Get
        End Property

        Public ReadOnly Property DeletedDate As Date
            Get
                Return GetDateTime(_DeletedDate)
            End Get
        End Property

        Public ReadOnly Property DeletedBy As Integer
            Get
                Return GetInteger(_DeletedBy)
            End Get
        End Property

        ''' <summary>
        ''' ReadOnlyExtension is a Boolean flag next to the Extension string read earlier. Both are
        ''' taken directly from the row.
        ''' </summary>
        Public ReadOnly Property ReadOnlyExtension As Boolean
            Get
                Return GetBoolean(_ReadOnlyExtension)
            End Get
        End Property

        Public ReadOnly Property TypeName As String
            Get
                Return GetString(_TypeName)
            End Get
        End Property

        ''' <summary>
        ''' Link is a String and LinkType an Integer. The wrapper returns both raw, and any meaning
        ''' of LinkType values is left to callers.
        ''' </summary>
        Public ReadOnly Property Link As String
            Get
                Return GetString(_Link)
            End Get
        End Property

        Public ReadOnly Property LinkType As Integer
            Get
                Return GetInteger(_LinkType)
            End Get
        End Property

        Public ReadOnly Property DocumentTypeId As Integer
            Get
                Return GetInteger(_DocumentTypeId)
            End Get
        End Property

        Public ReadOnly Property Description As String
            Get
                Return GetString(_Description)
            End Get
        End Property

        ''' <summary>
        ''' MailListId is exposed as a plain Integer read straight from its column, like the other
        ''' id getters in this wrapper.
        ''' </summary>
        Public ReadOnly Property MailListId As Integer
            Get
                Return GetInteger(_MailListId)
            End Get
        End Property

        Public ReadOnly Property CheckOutDate As Date
            Get
                Return GetDateTime(_CheckOutDate)
            End Get
        End Property

        ''' <summary>
        ''' TemplatePath is the last of the 34 columns and is returned as a String without any path
        ''' handling.
        ''' </summary>
        Public ReadOnly Property TemplatePath As String
            Get
                Return GetString(_TemplatePath)
            End Get
        End Property
    End Class

    Partial Private Class OrganizationHierachy_LoadTemplatesByTitleAndRoot
        Inherits Provider.StoredProcedureWrapperBase

        ''' <summary>
        ''' These ordinal fields mirror those of LoadTemplatesByTitle, except the first, which is
        ''' _Id where that wrapper has _DocumentId. Whatever fills these slots must use the column
        ''' name this result set carries for that identifier.
        ''' </summary>
        Private _Id As Integer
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
        Private _TemplatePath As Integer

        ''' <summary>
        ''' Passes the reader to the base like the other wrappers, so the same rules hold: ordinals
        ''' must be resolved before any row value is read, and the caller advances the reader.
        ''' </summary>
        Public Sub New(ByVal dataReader As Microsoft.Data.SqlClient.SqlDataReader)
            MyBase.New(dataReader)
        End Sub
    End Class

End Class
End Namespace

' Maps the rows returned by several stored procedures onto typed, read-only properties, with one
' nested wrapper class per procedure inside the database OrganizationHierachy provider. Wrappers
' with a constructor take a SqlDataReader and hand it to StoredProcedureWrapperBase. A GetOrdinal
' override then turns column names into positions on GartaNiaDB.SQLDataReader and keeps those
' positions in Integer fields. Each property getter passes its position to GartaNiaDB.GetInteger,
' GetString, GetBoolean or GetDateTime, so the result follows whatever row the reader is on.
' Positions must be resolved against the right result set before any getter runs. Wrappers that
' share column names still keep their own fields, because a column's position can differ between
' result sets.
Imports System.Runtime.CompilerServices
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Interface
Imports GartaNia.Fundamentals.Helpers
Imports Microsoft.Data.SqlClient

Namespace Model.Providers.Database
Partial Public Class OrganizationHierachy
    Inherits GartaNia.Fundamentals.Model.Providers.OrganizationHierachy

#Region "Stored Procedure Wrappers"

    Partial Private Class OrganizationHierachy_LoadAgendaItemById
        Inherits Provider.StoredProcedureWrapperBase

        ''' <summary>
        ''' Every backing field in these wrappers holds a column ordinal, not a value. That is why
        ''' String, Boolean and Date properties are backed by Integer fields. An ordinal that is
        ''' never assigned keeps the default of 0, so its getter would read the row's first column
        ''' rather than fail.
        ''' </summary>
        Public ReadOnly Property PermissionRootRecordId As Integer
            Get
                ' GetInteger receives the stored position, not a row value, so this one field
                ' yields a different number for each row the reader moves to.
                Return GartaNiaDB.GetInteger(_PermissionRootRecordId)
            End Get
        End Property

        ''' <summary>
        ''' Exposed as a Boolean, while PermissionRootRecordId beside it is an Integer. The two are
        ''' read through different helpers, each with its own column position.
        ''' </summary>
        Public ReadOnly Property PermissionsDisconnected As Boolean
            Get
                Return GartaNiaDB.GetBoolean(_PermissionsDisconnected)
            End Get
        End Property

        ''' <summary>
        ''' Returned as text through GetString and never parsed, so comparing two versions is a
        ''' string comparison done character by character. For example, "10" orders before "9".
        ''' </summary>
        Public ReadOnly Property TemplateVersion As String
            Get
                Return GartaNiaDB.GetString(_TemplateVersion)
            End Get
        End Property

        ''' <summary>
        ''' Read as text here, as in the files wrapper. That wrapper also exposes IdentityType as an
        ''' Integer, but this one exposes only the value.
        ''' </summary>
        Public ReadOnly Property IdentityValue As String
            Get
                Return GartaNiaDB.GetString(_IdentityValue)
            End Get
        End Property

        ''' <summary>
        ''' Kept as the raw Integer code. Any meaning given to the number is applied outside this
        ''' getter, and no enum conversion happens here.
        ''' </summary>
        Public ReadOnly Property ArchivingAction As Integer
            Get
                Return GartaNiaDB.GetInteger(_ArchivingAction)
            End Get
        End Property

        ''' <summary>
        ''' Returned as the plain Integer from its column, with no range check. Any number the
        ''' procedure sends reaches the caller unchanged.
        ''' </summary>
        Public ReadOnly Property DocumentDirection As Integer
            Get
                Return GartaNiaDB.GetInteger(_DocumentDirection)
            End Get
        End Property

        ''' <summary>
        ''' An Integer id read straight from its own column position. It is separate from FileTypeId
        ''' below, and neither is derived from the other here.
        ''' </summary>
        Public ReadOnly Property DocumentTypeId As Integer
            Get
                Return GartaNiaDB.GetInteger(_DocumentTypeId)
            End Get
        End Property

        ''' <summary>
        ''' The underscore is part of the name callers use. The value is read as text from the
        ''' position held in _LatestActiveVersion_Description.
        ''' </summary>
        Public ReadOnly Property LatestActiveVersion_Description As String
            Get
                Return GartaNiaDB.GetString(_LatestActiveVersion_Description)
            End Get
        End Property

        ''' <summary>
        ''' Returns the row's agenda item id as an Integer. It comes from the current row, so it can
        ''' differ from any id a caller used to load the row.
        ''' </summary>
        Public ReadOnly Property AgendaItemId As Integer
            Get
                Return GartaNiaDB.GetInteger(_AgendaItemId)
            End Get
        End Property

        ''' <summary>
        ''' FileTypeId is also exposed by the shortcut, files and discarding wrappers. Each of them
        ''' keeps its own position field, because the column may sit at a different index in each
        ''' result set.
        ''' </summary>
        Public ReadOnly Property FileTypeId As Integer
            Get
                Return GartaNiaDB.GetInteger(_FileTypeId)
            End Get
        End Property

        ''' <summary>
        ''' Locked is read as a Boolean from this row's own column. It reports this record, not its
        ''' parent; that is carried separately below.
        ''' </summary>
        Public ReadOnly Property Locked As Boolean
            Get
                Return GartaNiaDB.GetBoolean(_Locked)
            End Get
        End Property

        ''' <summary>
        ''' Returned as an Integer rather than a Boolean, so callers get the number itself. A caller
        ''' that needs a yes or no answer must compare it with 0.
        ''' </summary>
        Public ReadOnly Property Attachments As Integer
            Get
                Return GartaNiaDB.GetInteger(_Attachments)
            End Get
        End Property

        ''' <summary>
        ''' Uses its own position, separate from Locked. One row can therefore report Locked as
        ''' False and ParentFileIsLocked as True.
        ''' </summary>
        Public ReadOnly Property ParentFileIsLocked As Boolean
            Get
                Return GartaNiaDB.GetBoolean(_ParentFileIsLocked)
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Carries two separate node id and type pairs: ShortCutRefNodeId with ShortCutNodeType, and
    ''' RefNodeId with NodeType. Each property is bound to its own column, so mixing the pairs still
    ''' compiles but reads the other pair's values.
    ''' </summary>
    Private Class OrganizationHierachy_LoadFileShortCutsByParent
        Inherits Provider.StoredProcedureWrapperBase

        ''' <summary>
        ''' Passes the reader straight to StoredProcedureWrapperBase and does nothing else. Column
        ''' positions are set only in the GetOrdinal override.
        ''' </summary>
        Public Sub New(dataReader As SqlDataReader)
            MyBase.New(dataReader)
        End Sub

        ''' <summary>
        ''' Maps each column name to its position in the current result set of
        ''' GartaNiaDB.SQLDataReader, so that reader must hold this procedure's result when this
        ''' runs. The 43 positions stay the same for every row of that result, so each property read
        ''' is a lookup by position, not by name.
        ''' </summary>
        Protected Overrides Sub GetOrdinal()
            ' Each lookup is by name, so the order of these lines does not have to follow the
            ' column order of the result set. Each name is resolved on its own.
            _FileID = GartaNiaDB.SQLDataReader.GetOrdinal("FileID")
            _ShortCutId = GartaNiaDB.SQLDataReader.GetOrdinal("ShortCutId")
            _ShortCutRefNodeId = GartaNiaDB.SQLDataReader.GetOrdinal("ShortCutRefNodeId")
            _ShortCutNodeType = GartaNiaDB.SQLDataReader.GetOrdinal("ShortCutNodeType")
            ' RefNodeId and NodeType are resolved as a pair, just like the two ShortCut columns
            ' above. If the result held two columns under one name, GetOrdinal would return the
            ' first match for both.
            _RefNodeId = GartaNiaDB.SQLDataReader.GetOrdinal("RefNodeId")
            _NodeType = GartaNiaDB.SQLDataReader.GetOrdinal("NodeType")
            _Title = GartaNiaDB.SQLDataReader.GetOrdinal("Title")
            ' Created is resolved here but read through GetDateTime in its getter, so the column
            ' must hold a value that helper can return as a Date.
            _Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
            _CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
            _CreatedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy_Name")
            _LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("LastEdited")
            _LastEditedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy")
            _LastEditedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy_Name")
            _Summary = GartaNiaDB.SQLDataReader.GetOrdinal("Summary")
            _TypeName = GartaNiaDB.SQLDataReader.GetOrdinal("TypeName")
            _FileTypeId = GartaNiaDB.SQLDataReader.GetOrdinal("FileTypeId")
            _Number = GartaNiaDB.SQLDataReader.GetOrdinal("Number")
            _DisplayNamePattern = GartaNiaDB.SQLDataReader.GetOrdinal("DisplayNamePattern")
            _SynchronizeSource = GartaNiaDB.SQLDataReader.GetOrdinal("SynchronizeSource")
            _TasksCount = GartaNiaDB.SQLDataReader.GetOrdinal("TasksCount")
            ' The spellings "IsEncripted" and "EncriptContractName" must match the result set.
            ' GetOrdinal tries a case-sensitive match and then a case-insensitive one, so a
            ' difference in case is tolerated but a difference in spelling is not.
            _IsEncripted = GartaNiaDB.SQLDataReader.GetOrdinal("IsEncripted")
            _EncriptContractName = GartaNiaDB.SQLDataReader.GetOrdinal("EncriptContractName")
            _IsOffline = GartaNiaDB.SQLDataReader.GetOrdinal("IsOffline")
            _FullOffline = GartaNiaDB.SQLDataReader.GetOrdinal("FullOffline")
            _HasNotes = GartaNiaDB.SQLDataReader.GetOrdinal("HasNotes")
            _IsInFavourites = GartaNiaDB.SQLDataReader.GetOrdinal("IsInFavourites")
            _Description = GartaNiaDB.SQLDataReader.GetOrdinal("Description")
            _Status = GartaNiaDB.SQLDataReader.GetOrdinal("Status")
            _CustomData = GartaNiaDB.SQLDataReader.GetOrdinal("CustomData")
            _StatusId = GartaNiaDB.SQLDataReader.GetOrdinal("StatusId")
            _HasWebPage = GartaNiaDB.SQLDataReader.GetOrdinal("HasWebPage")
            ' The three permission columns are resolved together. PermissionRootTableId exists in
            ' this wrapper and the files wrapper, but not in the agenda item wrapper.
            _PermissionRootRecordId = GartaNiaDB.SQLDataReader.GetOrdinal("PermissionRootRecordId")
            _PermissionRootTableId = GartaNiaDB.SQLDataReader.GetOrdinal("PermissionRootTableId")
            _PermissionsDisconnected = GartaNiaDB.SQLDataReader.GetOrdinal("PermissionsDisconnected")
            _ArchivingAction = GartaNiaDB.SQLDataReader.GetOrdinal("ArchivingAction")
            _CustomIconId = GartaNiaDB.SQLDataReader.GetOrdinal("CustomIconId")
            _HasAgendaFolder = GartaNiaDB.SQLDataReader.GetOrdinal("HasAgendaFolder")
            _PACReferenceId = GartaNiaDB.SQLDataReader.GetOrdinal("PACReferenceId")
            _Locked = GartaNiaDB.SQLDataReader.GetOrdinal("Locked")
            _SortingKey = GartaNiaDB.SQLDataReader.GetOrdinal("SortingKey")
            _ParentFileNumber = GartaNiaDB.SQLDataReader.GetOrdinal("ParentFileNumber")
            _ParentFileTitle = GartaNiaDB.SQLDataReader.GetOrdinal("ParentFileTitle")
            ' This is the last lookup. If any earlier name throws, the sub stops before this line,
            ' and every field after the failing one keeps its default of 0.
            _RowArgbBackgroundColor = GartaNiaDB.SQLDataReader.GetOrdinal("RowArgbBackgroundColor")
        End Sub

        ''' <summary>
        ''' Each getter reads the row the reader is on at call time and caches nothing. Read every
        ''' value needed from a row before the reader advances, or the values will belong to the
        ''' next row.
        ''' </summary>
        Public ReadOnly Property FileID As Integer
            Get
                ' FileID is separate from ShortCutId below. Both are Integers read from their own
                ' columns, and neither is computed from the other here.
                Return GartaNiaDB.GetInteger(_FileID)
            End Get
        End Property
        ''' <summary>
        ''' Holds the position of FileID in this procedure's result. It stays the same while the
        ''' reader moves across the rows of that result.
        ''' </summary>
        Private _FileID As Integer

        Public ReadOnly Property ShortCutId As Integer
            Get
                Return GartaNiaDB.GetInteger(_ShortCutId)
            End Get
        End Property
        Private _ShortCutId As Integer

        ''' <summary>
        ''' The id on the shortcut side. RefNodeId, further down, is the id on the referenced side
        ''' and comes from a different column.
        ''' </summary>
        Public ReadOnly Property ShortCutRefNodeId As Integer
            Get
                Return GartaNiaDB.GetInteger(_ShortCutRefNodeId)
            End Get
        End Property
        Private _ShortCutRefNodeId As Integer

        ''' <summary>
        ''' An Integer code that pairs with ShortCutRefNodeId. It is returned without translation.
        ''' </summary>
        Public ReadOnly Property ShortCutNodeType As Integer
            Get
                Return GartaNiaDB.GetInteger(_ShortCutNodeType)
            End Get
        End Property
        Private _ShortCutNodeType As Integer

        Public ReadOnly Property RefNodeId As Integer
            Get
                Return GartaNiaDB.GetInteger(_RefNodeId)
            End Get
        End Property
        Private _RefNodeId As Integer

        ''' <summary>
        ''' An Integer code that pairs with RefNodeId, and is kept apart from ShortCutNodeType even
        ''' when both hold the same number.
        ''' </summary>
        Public ReadOnly Property NodeType As Integer
            Get
                Return GartaNiaDB.GetInteger(_NodeType)
            End Get
        End Property
        Private _NodeType As Integer

        ''' <summary>
        ''' Read as text from the Title column; no trimming or formatting is applied here.
        ''' </summary>
        Public ReadOnly Property Title As String
            Get
                Return GartaNiaDB.GetString(_Title)
            End Get
        End Property
        Private _Title As Integer

        ''' <summary>
        ''' Returned as a Date through GetDateTime, so callers get a date value rather than text
        ''' that they would have to parse.
        ''' </summary>
        Public ReadOnly Property Created As Date
            Get
                Return GartaNiaDB.GetDateTime(_Created)
            End Get
        End Property
        Private _Created As Integer

        ''' <summary>
        ''' CreatedBy is the Integer id and CreatedBy_Name is the text. They come from two separate
        ''' columns, so the name is not looked up from the id here.
        ''' </summary>
        Public ReadOnly Property CreatedBy As Integer
            Get
                Return GartaNiaDB.GetInteger(_CreatedBy)
            End Get
        End Property
        Private _CreatedBy As Integer

        Public ReadOnly Property CreatedBy_Name As String
            Get
                Return GartaNiaDB.GetString(_CreatedBy_Name)
            End Get
        End Property
        Private _CreatedBy_Name As Integer

        ''' <summary>
        ''' LastEdited is read as a Date in the same way as Created, each from its own column
        ''' position.
        ''' </summary>
        Public ReadOnly Property LastEdited As Date
            Get
                Return GartaNiaDB.GetDateTime(_LastEdited)
            End Get
        End Property
        Private _LastEdited As Integer

        Public ReadOnly Property LastEditedBy As Integer
            Get
                Return GartaNiaDB.GetInteger(_LastEditedBy)
            End Get
        End Property
        Private _LastEditedBy As Integer

        ''' <summary>
        ''' This name comes from its own column next to LastEditedBy, and is not resolved from that
        ''' id in this class.
        ''' </summary>
        Public ReadOnly Property LastEditedBy_Name As String
            Get
                Return GartaNiaDB.GetString(_LastEditedBy_Name)
            End Get
        End Property
        Private _LastEditedBy_Name As Integer

        ''' <summary>
        ''' Summary is read as text from its own column; Description, further down, is a separate
        ''' column.
        ''' </summary>
        Public ReadOnly Property Summary As String
            Get
                Return GartaNiaDB.GetString(_Summary)
            End Get
        End Property
        Private _Summary As Integer

        Public ReadOnly Property TypeName As String
            Get
                Return GartaNiaDB.GetString(_TypeName)
            End Get
        End Property
        Private _TypeName As Integer

        Public ReadOnly Property FileTypeId As Integer
            Get
                Return GartaNiaDB.GetInteger(_FileTypeId)
            End Get
        End Property
        Private _FileTypeId As Integer

        ''' <summary>
        ''' Number is read as a String, not an Integer, so the text passes through without numeric
        ''' parsing. For example, "10" sorts before "2" if callers order by it.
        ''' </summary>
        Public ReadOnly Property Number As String
            Get
                Return GartaNiaDB.GetString(_Number)
            End Get
        End Property
        Private _Number As Integer

        ''' <summary>
        ''' The pattern is returned as raw text. Nothing in this class fills it in with row values.
        ''' </summary>
        Public ReadOnly Property DisplayNamePattern As String
            Get
                Return GartaNiaDB.GetString(_DisplayNamePattern)
            End Get
        End Property
        Private _DisplayNamePattern As Integer

        ''' <summary>
        ''' SynchronizeSource is an Integer code that is passed through unchanged.
        ''' </summary>
        Public ReadOnly Property SynchronizeSource As Integer
            Get
                Return GartaNiaDB.GetInteger(_SynchronizeSource)
            End Get
        End Property
        Private _SynchronizeSource As Integer

        ''' <summary>
        ''' Returned as the count itself. This Integer is not reduced to a Boolean, as the Has flags
        ''' are.
        ''' </summary>
        Public ReadOnly Property TasksCount As Integer
            Get
                Return GartaNiaDB.GetInteger(_TasksCount)
            End Get
        End Property
        Private _TasksCount As Integer

        ''' <summary>
        ''' The spelling of the property matches the column lookup string "IsEncripted", which the
        ''' column must keep.
        ''' </summary>
        Public ReadOnly Property IsEncripted As Boolean
            Get
                Return GartaNiaDB.GetBoolean(_IsEncripted)
            End Get
        End Property
        Private _IsEncripted As Integer

        ''' <summary>
        ''' Text that pairs with IsEncripted. Both are read from the same row but from separate
        ''' columns.
        ''' </summary>
        Public ReadOnly Property EncriptContractName As String
            Get
                Return GartaNiaDB.GetString(_EncriptContractName)
            End Get
        End Property
        Private _EncriptContractName As Integer

        Public ReadOnly Property IsOffline As Boolean
            Get
                Return GartaNiaDB.GetBoolean(_IsOffline)
            End Get
        End Property
        Private _IsOffline As Integer

        ''' <summary>
        ''' Read as an Integer, unlike IsOffline, which is read as a Boolean. Callers get the raw
        ''' number, not a flag.
        ''' </summary>
        Public ReadOnly Property FullOffline As Integer
            Get
                Return GartaNiaDB.GetInteger(_FullOffline)
            End Get
        End Property
        Private _FullOffline As Integer

        ''' <summary>
        ''' HasNotes is read as a Boolean through GetBoolean, as are the other Has and Is flags in
        ''' this class.
        ''' </summary>
        Public ReadOnly Property HasNotes As Boolean
            Get
                Return GartaNiaDB.GetBoolean(_HasNotes)
            End Get
        End Property
        Private _HasNotes As Integer

        Public ReadOnly Property IsInFavourites As Boolean
            Get
                Return GartaNiaDB.GetBoolean(_IsInFavourites)
            End Get
        End Property
        Private _IsInFavourites As Integer

        ''' <summary>
        ''' Description is a separate text column from Summary and Title, and each is read through
        ''' its own position.
        ''' </summary>
        Public ReadOnly Property Description As String
            Get
                Return GartaNiaDB.GetString(_Description)
            End Get
        End Property
        Private _Description As Integer

        ''' <summary>
        ''' Status is read as a String here, with the number in StatusId. The files result reverses
        ''' this: Status is an Integer there, with the text in StatusName.
        ''' </summary>
        Public ReadOnly Property Status As String
            Get
                Return GartaNiaDB.GetString(_Status)
            End Get
        End Property
        Private _Status As Integer

        ''' <summary>
        ''' CustomData is returned as a raw string. Any structure inside the text is left for
        ''' callers to interpret.
        ''' </summary>
        Public ReadOnly Property CustomData As String
            Get
                Return GartaNiaDB.GetString(_CustomData)
            End Get
        End Property
        Private _CustomData As Integer

        Public ReadOnly Property StatusId As Integer
            Get
                Return GartaNiaDB.GetInteger(_StatusId)
            End Get
        End Property
        Private _StatusId As Integer

        ''' <summary>
        ''' HasWebPage is a Boolean read from its own column in the current row.
        ''' </summary>
        Public ReadOnly Property HasWebPage As Boolean
            Get
                Return GartaNiaDB.GetBoolean(_HasWebPage)
            End Get
        End Property
        Private _HasWebPage As Integer

        Public ReadOnly Property PermissionRootRecordId As Integer
            Get
                Return GartaNiaDB.GetInteger(_PermissionRootRecordId)
            End Get
        End Property
        Private _PermissionRootRecordId As Integer

        ''' <summary>
        ''' This table id pairs with PermissionRootRecordId above. Both are Integers read from
        ''' adjacent lookups.
        ''' </summary>
        Public ReadOnly Property PermissionRootTableId As Integer
            Get
                Return GartaNiaDB.GetInteger(_PermissionRootTableId)
            End Get
        End Property
        Private _PermissionRootTableId As Integer

        ''' <summary>
        ''' A Boolean flag read next to the two permission ids. It has its own column, so its value
        ''' is not derived from them.
        ''' </summary>
        Public ReadOnly Property PermissionsDisconnected As Boolean
            Get
                Return GartaNiaDB.GetBoolean(_PermissionsDisconnected)
            End Get
        End Property
        Private _PermissionsDisconnected As Integer

        ''' <summary>
        ''' The same raw Integer code as in the agenda item wrapper, with no translation applied
        ''' here.
        ''' </summary>
        Public ReadOnly Property ArchivingAction As Integer
            Get
                Return GartaNiaDB.GetInteger(_ArchivingAction)
            End Get
        End Property
        Private _ArchivingAction As Integer

        ''' <summary>
        ''' CustomIconId is an Integer id returned as stored.
        ''' </summary>
        Public ReadOnly Property CustomIconId As Integer
            Get
                Return GartaNiaDB.GetInteger(_CustomIconId)
            End Get
        End Property
        Private _CustomIconId As Integer

        ''' <summary>
        ''' HasAgendaFolder is a Boolean. AgendaItemId appears only in the agenda item wrapper, not
        ''' in this one.
        ''' </summary>
        Public ReadOnly Property HasAgendaFolder As Boolean
            Get
                Return GartaNiaDB.GetBoolean(_HasAgendaFolder)
            End Get
        End Property
        Private _HasAgendaFolder As Integer

        ''' <summary>
        ''' Here the field is spelled _PACReferenceId, matching the property. The files wrapper
        ''' stores the same column in a field spelled differently.
        ''' </summary>
        Public ReadOnly Property PACReferenceId As Integer
            Get
                Return GartaNiaDB.GetInteger(_PACReferenceId)
            End Get
        End Property
        Private _PACReferenceId As Integer

        Public ReadOnly Property Locked As Boolean
            Get
                Return GartaNiaDB.GetBoolean(_Locked)
            End Get
        End Property
        Private _Locked As Integer

        ''' <summary>
        ''' The key is compared as text, so "10" orders before "9" unless the keys are padded to a
        ''' fixed width.
        ''' </summary>
        Public ReadOnly Property SortingKey As String
            Get
                Return GartaNiaDB.GetString(_SortingKey)
            End Get
        End Property
        Private _SortingKey As Integer

        ''' <summary>
        ''' The parent's number is read as text, as Number is above, from its own column.
        ''' </summary>
        Public ReadOnly Property ParentFileNumber As String
            Get
                Return GartaNiaDB.GetString(_ParentFileNumber)
            End Get
        End Property
        Private _ParentFileNumber As Integer

        ''' <summary>
        ''' The parent's title is read from a separate column from Title, so both can be shown for
        ''' the same row.
        ''' </summary>
        Public ReadOnly Property ParentFileTitle As String
            Get
                Return GartaNiaDB.GetString(_ParentFileTitle)
            End Get
        End Property
        Private _ParentFileTitle As Integer

        ''' <summary>
        ''' The value comes back as a signed 32-bit Integer. Any value with the top byte set reads
        ''' as negative; for example, &amp;HFFFF0000 reads as -65536. Keep it as Integer rather than
        ''' widening it through a signed conversion.
        ''' </summary>
        Public ReadOnly Property RowArgbBackgroundColor As Integer
            Get
                Return GartaNiaDB.GetInteger(_RowArgbBackgroundColor)
            End Get
        End Property
        ''' <summary>
        ''' Position of the color column. Like every field here, it holds an index into the row, not
        ''' a color value.
        ''' </summary>
        Private _RowArgbBackgroundColor As Integer

    End Class

    ''' <summary>
    ''' Resolves only the FileID column. Any further columns the procedure returns are ignored, so
    ''' extra columns do not break this wrapper, but a missing FileID does.
    ''' </summary>
    Private Class OrganizationHierachy_LoadShortCutedFileIDsByParent
        Inherits Provider.StoredProcedureWrapperBase

        ''' <summary>
        ''' Only hands the reader to the base class. This wrapper's single position is set in
        ''' GetOrdinal.
        ''' </summary>
        Public Sub New(dataReader As SqlDataReader)
            MyBase.New(dataReader)
        End Sub

        ''' <summary>
        ''' One lookup only, so the whole shape of this wrapper depends on the FileID column name
        ''' alone.
        ''' </summary>
        Protected Overrides Sub GetOrdinal()
            _FileID = GartaNiaDB.SQLDataReader.GetOrdinal("FileID")
        End Sub

        ''' <summary>
        ''' FileID is the only value this wrapper exposes, read as an Integer from the current row.
        ''' </summary>
        Public ReadOnly Property FileID As Integer
            Get
                Return GartaNiaDB.GetInteger(_FileID)
            End Get
        End Property
        Private _FileID As Integer

    End Class

    ''' <summary>
    ''' Has the same single-column shape as the shortcut variant. Each procedure keeps its own
    ''' wrapper type, so a change to one result set does not touch the other.
    ''' </summary>
    Private Class OrganizationHierachy_LoadFileIDsByParent
        Inherits Provider.StoredProcedureWrapperBase

        ''' <summary>
        ''' Same constructor as the shortcut variant: the reader goes straight to the base class.
        ''' </summary>
        Public Sub New(dataReader As SqlDataReader)
            MyBase.New(dataReader)
        End Sub

        ''' <summary>
        ''' Resolves FileID by name in this procedure's own result set.
        ''' </summary>
        Protected Overrides Sub GetOrdinal()
            _FileID = GartaNiaDB.SQLDataReader.GetOrdinal("FileID")
        End Sub

        ''' <summary>
        ''' Returns the row's FileID as an Integer. Callers step through rows to collect one id per
        ''' row.
        ''' </summary>
        Public ReadOnly Property FileID As Integer
            Get
                Return GartaNiaDB.GetInteger(_FileID)
            End Get
        End Property
        Private _FileID As Integer

    End Class

    ''' <summary>
    ''' The column is looked up as "DocumentID" while the property is spelled DocumentId. The lookup
    ''' string must follow the result set, and callers use the property name.
    ''' </summary>
    Private Class OrganizationHierachy_LoadDocumentIDsByParent
        Inherits Provider.StoredProcedureWrapperBase

        ''' <summary>
        ''' Hands the reader to the base class; the DocumentID position is set in GetOrdinal.
        ''' </summary>
        Public Sub New(dataReader As SqlDataReader)
            MyBase.New(dataReader)
        End Sub

        Protected Overrides Sub GetOrdinal()
            _DocumentID = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentID")
        End Sub

        ''' <summary>
        ''' Callers read DocumentId, and the getter passes _DocumentID. A rename of either the field
        ''' or the property has to keep this pair in step.
        ''' </summary>
        Public ReadOnly Property DocumentId As Integer
            Get
                Return GartaNiaDB.GetInteger(_DocumentID)
            End Get
        End Property
        Private _DocumentID As Integer

    End Class

    ''' <summary>
    ''' Resolves only the DocumentID column. Other columns in the result are ignored.
    ''' </summary>
    Private Class OrganizationHierachy_LoadShortCutedDocumentIDsByParent
        Inherits Provider.StoredProcedureWrapperBase

        ''' <summary>
        ''' Hands the reader to the base class, like the other single-column wrappers.
        ''' </summary>
        Public Sub New(dataReader As SqlDataReader)
            MyBase.New(dataReader)
        End Sub

        Protected Overrides Sub GetOrdinal()
            _DocumentID = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentID")
        End Sub

        ''' <summary>
        ''' Returns the row's document id as an Integer from the position stored for "DocumentID".
        ''' </summary>
        Public ReadOnly Property DocumentId As Integer
            Get
                Return GartaNiaDB.GetInteger(_DocumentID)
            End Get
        End Property
        Private _DocumentID As Integer

    End Class

    ''' <summary>
    ''' Shares most columns with the shortcut result, for 47 in all. It drops ShortCutId,
    ''' ShortCutRefNodeId, ShortCutNodeType and StatusId. It adds FileFileID, StatusName,
    ''' HasShortcut, HasChilds, IdentityValue, IdentityType, FinishDate and PublicAccess.
    ''' </summary>
    Private Class OrganizationHierachy_LoadFilesByParent
        Inherits Provider.StoredProcedureWrapperBase

        ''' <summary>
        ''' Passes the reader to the base class; all 47 positions are set in GetOrdinal below.
        ''' </summary>
        Public Sub New(dataReader As SqlDataReader)
            MyBase.New(dataReader)
        End Sub

        ''' <summary>
        ''' Every name listed here must be a column in the result set, or GetOrdinal throws before
        ''' any value can be read. Columns the procedure returns beyond these are ignored.
        ''' </summary>
        Protected Overrides Sub GetOrdinal()
            _FileID = GartaNiaDB.SQLDataReader.GetOrdinal("FileID")
            _RefNodeId = GartaNiaDB.SQLDataReader.GetOrdinal("RefNodeId")
            _NodeType = GartaNiaDB.SQLDataReader.GetOrdinal("NodeType")
            ' FileFileID is a column name of its own, resolved separately from FileID above, so
            ' the result set must return both columns.
            _FileFileID = GartaNiaDB.SQLDataReader.GetOrdinal("FileFileID")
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
            ' Status and StatusName are resolved as two columns, and the Status getter reads this
            ' one as an Integer.
            _Status = GartaNiaDB.SQLDataReader.GetOrdinal("Status")
            _StatusName = GartaNiaDB.SQLDataReader.GetOrdinal("StatusName")
            _SynchronizeSource = GartaNiaDB.SQLDataReader.GetOrdinal("SynchronizeSource")
            _Description = GartaNiaDB.SQLDataReader.GetOrdinal("Description")
            _CustomData = GartaNiaDB.SQLDataReader.GetOrdinal("CustomData")
            ' HasShortcut and the HasChilds lookup below belong to this result and are not
            ' resolved by the shortcut wrapper.
            _HasShortcut = GartaNiaDB.SQLDataReader.GetOrdinal("HasShortcut")
            _IsInFavourites = GartaNiaDB.SQLDataReader.GetOrdinal("IsInFavourites")
            _HasWebPage = GartaNiaDB.SQLDataReader.GetOrdinal("HasWebPage")
            _HasChilds = GartaNiaDB.SQLDataReader.GetOrdinal("HasChilds")
            _PermissionRootRecordId = GartaNiaDB.SQLDataReader.GetOrdinal("PermissionRootRecordId")
            _PermissionRootTableId = GartaNiaDB.SQLDataReader.GetOrdinal("PermissionRootTableId")
            _PermissionsDisconnected = GartaNiaDB.SQLDataReader.GetOrdinal("PermissionsDisconnected")
            ' IdentityValue, IdentityType and FinishDate are resolved together, and all three are
            ' absent from the shortcut result.
            _IdentityValue = GartaNiaDB.SQLDataReader.GetOrdinal("IdentityValue")
            _IdentityType = GartaNiaDB.SQLDataReader.GetOrdinal("IdentityType")
            _FinishDate = GartaNiaDB.SQLDataReader.GetOrdinal("FinishDate")
            _ArchivingAction = GartaNiaDB.SQLDataReader.GetOrdinal("ArchivingAction")
            _CustomIconId = GartaNiaDB.SQLDataReader.GetOrdinal("CustomIconId")
            ' PublicAccess appears only in this wrapper among those shown here.
            _PublicAccess = GartaNiaDB.SQLDataReader.GetOrdinal("PublicAccess")
            ' The "PACReferenceId" column is stored in the field _PACReferecneId. Only the string
            ' has to match a column the procedure returns. The field name plays no part at run
            ' time, and the property exposes the value as PACReferenceId.
            _PACReferecneId = GartaNiaDB.SQLDataReader.GetOrdinal("PACReferenceId")
            _HasAgendaFolder = GartaNiaDB.SQLDataReader.GetOrdinal("HasAgendaFolder")
            _SortingKey = GartaNiaDB.SQLDataReader.GetOrdinal("SortingKey")
            _Locked = GartaNiaDB.SQLDataReader.GetOrdinal("Locked")
            _ParentFileNumber = GartaNiaDB.SQLDataReader.GetOrdinal("ParentFileNumber")
            _ParentFileTitle = GartaNiaDB.SQLDataReader.GetOrdinal("ParentFileTitle")
            ' The last of the 47 lookups. A missing column anywhere above stops the sub and leaves
            ' the later fields at 0.
            _RowArgbBackgroundColor = GartaNiaDB.SQLDataReader.GetOrdinal("RowArgbBackgroundColor")
        End Sub

        ''' <summary>
        ''' The getter reads the current row when it is called and keeps nothing. FileID and
        ''' FileFileID come from two different columns and are not interchangeable.
        ''' </summary>
        Public ReadOnly Property FileID As Integer
            Get
                Return GartaNiaDB.GetInteger(_FileID)
            End Get
        End Property
        Private _FileID As Integer

        Public ReadOnly Property RefNodeId As Integer
            Get
                Return GartaNiaDB.GetInteger(_RefNodeId)
            End Get
        End Property
        Private _RefNodeId As Integer

        Public ReadOnly Property NodeType As Integer
            Get
                Return GartaNiaDB.GetInteger(_NodeType)
            End Get
        End Property
        Private _NodeType As Integer

        ''' <summary>
        ''' Read from the position stored for "FileFileID" and returned as an Integer.
        ''' </summary>
        Public ReadOnly Property FileFileID As Integer
            Get
                Return GartaNiaDB.GetInteger(_FileFileID)
            End Get
        End Property
        Private _FileFileID As Integer

        Public ReadOnly Property Title As String
            Get
                Return GartaNiaDB.GetString(_Title)
            End Get
        End Property
        Private _Title As Integer

        ''' <summary>
        ''' Created is returned as a Date through GetDateTime, as it is in the shortcut wrapper.
        ''' </summary>
        Public ReadOnly Property Created As Date
            Get
                Return GartaNiaDB.GetDateTime(_Created)
            End Get
        End Property
        Private _Created As Integer

        Public ReadOnly Property CreatedBy As Integer
            Get
                Return GartaNiaDB.GetInteger(_CreatedBy)
            End Get
        End Property
        Private _CreatedBy As Integer

        Public ReadOnly Property CreatedBy_Name As String
            Get
                Return GartaNiaDB.GetString(_CreatedBy_Name)
            End Get
        End Property
        Private _CreatedBy_Name As Integer

        Public ReadOnly Property LastEdited As Date
            Get
                Return GartaNiaDB.GetDateTime(_LastEdited)
            End Get
        End Property
        Private _LastEdited As Integer

        Public ReadOnly Property LastEditedBy As Integer
            Get
                Return GartaNiaDB.GetInteger(_LastEditedBy)
            End Get
        End Property
        Private _LastEditedBy As Integer

        Public ReadOnly Property LastEditedBy_Name As String
            Get
                Return GartaNiaDB.GetString(_LastEditedBy_Name)
            End Get
        End Property
        Private _LastEditedBy_Name As Integer

        Public ReadOnly Property Summary As String
            Get
                Return GartaNiaDB.GetString(_Summary)
            End Get
        End Property
        Private _Summary As Integer

        ''' <summary>
        ''' In this wrapper, IsOffline is again a Boolean, while FullOffline, further down, is read
        ''' as an Integer.
        ''' </summary>
        Public ReadOnly Property IsOffline As Boolean
            Get
                Return GartaNiaDB.GetBoolean(_IsOffline)
            End Get
        End Property
        Private _IsOffline As Integer

        Public ReadOnly Property TypeName As String
            Get
                Return GartaNiaDB.GetString(_TypeName)
            End Get
        End Property
        Private _TypeName As Integer

        Public ReadOnly Property HasNotes As Boolean
            Get
                Return GartaNiaDB.GetBoolean(_HasNotes)
            End Get
        End Property
        Private _HasNotes As Integer

        Public ReadOnly Property Number As String
            Get
                Return GartaNiaDB.GetString(_Number)
            End Get
        End Property
        Private _Number As Integer

        Public ReadOnly Property FileTypeId As Integer
            Get
                Return GartaNiaDB.GetInteger(_FileTypeId)
            End Get
        End Property
        Private _FileTypeId As Integer

        Public ReadOnly Property DisplayNamePattern As String
            Get
                Return GartaNiaDB.GetString(_DisplayNamePattern)
            End Get
        End Property
        Private _DisplayNamePattern As Integer

        Public ReadOnly Property IsEncripted As Boolean
            Get
                Return GartaNiaDB.GetBoolean(_IsEncripted)
            End Get
        End Property
        Private _IsEncripted As Integer

        Public ReadOnly Property EncriptContractName As String
            Get
                Return GartaNiaDB.GetString(_EncriptContractName)
            End Get
        End Property
        Private _EncriptContractName As Integer

        ''' <summary>
        ''' The count comes back as an Integer and is not converted to a flag.
        ''' </summary>
        Public ReadOnly Property TasksCount As Integer
            Get
                Return GartaNiaDB.GetInteger(_TasksCount)
            End Get
        End Property
        Private _TasksCount As Integer

        Public ReadOnly Property FullOffline As Integer
            Get
                Return GartaNiaDB.GetInteger(_FullOffline)
            End Get
        End Property
        Private _FullOffline As Integer

        ''' <summary>
        ''' Status is read as an Integer in this result, with its text in StatusName. The shortcut
        ''' result reads Status as a String and carries the number in StatusId. Code that handles
        ''' rows from both wrappers cannot treat Status the same way.
        ''' </summary>
        Public ReadOnly Property Status As Integer
            Get
                Return GartaNiaDB.GetInteger(_Status)
            End Get
        End Property
        Private _Status As Integer

        ''' <summary>
        ''' StatusName is the text that goes with the Integer Status above, and it is read from its
        ''' own column.
        ''' </summary>
        Public ReadOnly Property StatusName As String
            Get
                Return GartaNiaDB.GetString(_StatusName)
            End Get
        End Property
        Private _StatusName As Integer

        Public ReadOnly Property SynchronizeSource As Integer
            Get
                Return GartaNiaDB.GetInteger(_SynchronizeSource)
            End Get
        End Property
        Private _SynchronizeSource As Integer

        Public ReadOnly Property Description As String
            Get
                Return GartaNiaDB.GetString(_Description)
            End Get
        End Property
        Private _Description As Integer

        Public ReadOnly Property CustomData As String
            Get
                Return GartaNiaDB.GetString(_CustomData)
            End Get
        End Property
        Private _CustomData As Integer

        ''' <summary>
        ''' HasShortcut is a Boolean taken from its own column in this result.
        ''' </summary>
        Public ReadOnly Property HasShortcut As Boolean
            Get
                Return GartaNiaDB.GetBoolean(_HasShortcut)
            End Get
        End Property
        Private _HasShortcut As Integer

        Public ReadOnly Property IsInFavourites As Boolean
            Get
                Return GartaNiaDB.GetBoolean(_IsInFavourites)
            End Get
        End Property
        Private _IsInFavourites As Integer

        Public ReadOnly Property HasWebPage As Boolean
            Get
                Return GartaNiaDB.GetBoolean(_HasWebPage)
            End Get
        End Property
        Private _HasWebPage As Integer

        ''' <summary>
        ''' HasChilds is a Boolean read as stored. The discarding wrapper resolves HasSubFiles
        ''' instead.
        ''' </summary>
        Public ReadOnly Property HasChilds As Boolean
            Get
                Return GartaNiaDB.GetBoolean(_HasChilds)
            End Get
        End Property
        Private _HasChilds As Integer

        Public ReadOnly Property PermissionRootRecordId As Integer
            Get
                Return GartaNiaDB.GetInteger(_PermissionRootRecordId)
            End Get
        End Property
        Private _PermissionRootRecordId As Integer

        Public ReadOnly Property PermissionRootTableId As Integer
            Get
                Return GartaNiaDB.GetInteger(_PermissionRootTableId)
            End Get
        End Property
        Private _PermissionRootTableId As Integer

        Public ReadOnly Property PermissionsDisconnected As Boolean
            Get
                Return GartaNiaDB.GetBoolean(_PermissionsDisconnected)
            End Get
        End Property
        Private _PermissionsDisconnected As Integer

        Public ReadOnly Property IdentityValue As String
            Get
                Return GartaNiaDB.GetString(_IdentityValue)
            End Get
        End Property
        Private _IdentityValue As Integer

        Public ReadOnly Property IdentityType As Integer
            Get
                ' Read as an Integer, while IdentityValue beside it is read as a String. The two
                ' come from separate columns.
                Return GartaNiaDB.GetInteger(_IdentityType)
            End Get
        End Property
        Private _IdentityType As Integer

        ''' <summary>
        ''' FinishDate is returned as a Date through GetDateTime, from the position set for
        ''' "FinishDate".
        ''' </summary>
        Public ReadOnly Property FinishDate As Date
            Get
                Return GartaNiaDB.GetDateTime(_FinishDate)
            End Get
        End Property
        Private _FinishDate As Integer

        Public ReadOnly Property ArchivingAction As Integer
            Get
                Return GartaNiaDB.GetInteger(_ArchivingAction)
            End Get
        End Property
        Private _ArchivingAction As Integer

        Public ReadOnly Property CustomIconId As Integer
            Get
                Return GartaNiaDB.GetInteger(_CustomIconId)
            End Get
        End Property
        Private _CustomIconId As Integer

        ''' <summary>
        ''' Read as the raw Integer. It is not turned into a flag here.
        ''' </summary>
        Public ReadOnly Property PublicAccess As Integer
            Get
                Return GartaNiaDB.GetInteger(_PublicAccess)
            End Get
        End Property
        Private _PublicAccess As Integer

        Public ReadOnly Property PACReferenceId As Integer
            Get
                ' Reads through _PACReferecneId, the field spelled differently from the property.
                ' This getter and the lookup in GetOrdinal must use the same field.
                Return GartaNiaDB.GetInteger(_PACReferecneId)
            End Get
        End Property
        Private _PACReferecneId As Integer

        Public ReadOnly Property HasAgendaFolder As Boolean
            Get
                Return GartaNiaDB.GetBoolean(_HasAgendaFolder)
            End Get
        End Property
        Private _HasAgendaFolder As Integer

        Public ReadOnly Property SortingKey As String
            Get
                Return GartaNiaDB.GetString(_SortingKey)
            End Get
        End Property
        Private _SortingKey As Integer

        ''' <summary>
        ''' Locked is read as a Boolean, as it is in the other wrappers that expose it.
        ''' </summary>
        Public ReadOnly Property Locked As Boolean
            Get
                Return GartaNiaDB.GetBoolean(_Locked)
            End Get
        End Property
        Private _Locked As Integer

        Public ReadOnly Property ParentFileNumber As String
            Get
                Return GartaNiaDB.GetString(_ParentFileNumber)
            End Get
        End Property
        Private _ParentFileNumber As Integer

        Public ReadOnly Property ParentFileTitle As String
            Get
                Return GartaNiaDB.GetString(_ParentFileTitle)
            End Get
        End Property
        Private _ParentFileTitle As Integer

        ''' <summary>
        ''' This has the same signed 32-bit range as the shortcut result. A value of &amp;HFFFFFFFF
        ''' reads as -1, not 4294967295.
        ''' </summary>
        Public ReadOnly Property RowArgbBackgroundColor As Integer
            Get
                ' Returns the signed Integer unchanged, so the color value reaches callers as it
                ' was read.
                Return GartaNiaDB.GetInteger(_RowArgbBackgroundColor)
            End Get
        End Property
        Private _RowArgbBackgroundColor As Integer

    End Class

    Partial Private Class OrganizationHierachy_LoadAutomaticDiscardingArchieveFilesByParent
        Inherits Provider.StoredProcedureWrapperBase

        ''' <summary>
        ''' Hands the reader to the base class, and GetOrdinal resolves all 35 positions.
        ''' </summary>
        Public Sub New(dataReader As SqlDataReader)
            MyBase.New(dataReader)
        End Sub

        ''' <summary>
        ''' All 35 columns are resolved here, so the procedure must return every one of them.
        ''' SqlDataReader.GetOrdinal throws IndexOutOfRangeException for a name that is not in the
        ''' result set, even if no getter ever reads that column.
        ''' </summary>
        Protected Overrides Sub GetOrdinal()
            ' The first 29 lookups repeat names used by the files wrapper. Their positions are
            ' still resolved here, because this procedure's column order can differ.
            _FileID = GartaNiaDB.SQLDataReader.GetOrdinal("FileID")
            _RefNodeId = GartaNiaDB.SQLDataReader.GetOrdinal("RefNodeId")
            _NodeType = GartaNiaDB.SQLDataReader.GetOrdinal("NodeType")
            _FileFileID = GartaNiaDB.SQLDataReader.GetOrdinal("FileFileID")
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
            _StatusName = GartaNiaDB.SQLDataReader.GetOrdinal("StatusName")
            _SynchronizeSource = GartaNiaDB.SQLDataReader.GetOrdinal("SynchronizeSource")
            _Description = GartaNiaDB.SQLDataReader.GetOrdinal("Description")
            _CustomData = GartaNiaDB.SQLDataReader.GetOrdinal("CustomData")
            _HasShortcut = GartaNiaDB.SQLDataReader.GetOrdinal("HasShortcut")
            _HasWebPage = GartaNiaDB.SQLDataReader.GetOrdinal("HasWebPage")
            ' The five AutomaticDiscarding columns are resolved only by this wrapper among those
            ' shown here.
            _AutomaticDiscardingCodeId = GartaNiaDB.SQLDataReader.GetOrdinal("AutomaticDiscardingCodeId")
            _AutomaticDiscardingCodeName = GartaNiaDB.SQLDataReader.GetOrdinal("AutomaticDiscardingCodeName")
            ' The discarded date column is resolved here; this class exposes no getter for it.
            _AutomaticDiscardedDate = GartaNiaDB.SQLDataReader.GetOrdinal("AutomaticDiscardedDate")
            _AutomaticDiscardingState = GartaNiaDB.SQLDataReader.GetOrdinal("AutomaticDiscardingState")
            _AutomaticDiscardingConflict = GartaNiaDB.SQLDataReader.GetOrdinal("AutomaticDiscardingConflict")
            ' HasSubFiles is resolved here, while the files wrapper resolves HasChilds. A result
            ' set built for one of them will not satisfy the other's lookups.
            _HasSubFiles = GartaNiaDB.SQLDataReader.GetOrdinal("HasSubFiles")
        End Sub

        ''' <summary>
        ''' Returns FileID as an Integer. It is the only property this wrapper exposes.
        ''' </summary>
        Public ReadOnly Property FileID As Integer
            Get
                Return GartaNiaDB.GetInteger(_FileID)
            End Get
        End Property
        ''' <summary>
        ''' Holds the position of FileID in this procedure's result. It is set once in GetOrdinal
        ''' and then reused for every row.
        ''' </summary>
        Private _FileID As Integer

        ''' <summary>
        ''' These fields hold column positions, not row values. Each one is assigned in GetOrdinal
        ''' above, so removing a field means removing its lookup line as well.
        ''' </summary>
        Private _RefNodeId As Integer
        Private _NodeType As Integer
        Private _FileFileID As Integer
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
        Private _StatusName As Integer
        Private _SynchronizeSource As Integer
        Private _Description As Integer
        Private _CustomData As Integer
        Private _HasShortcut As Integer
        Private _HasWebPage As Integer
        ''' <summary>
        ''' Holds the position of AutomaticDiscardingCodeId. Its name pairs with the
        ''' AutomaticDiscardingCodeName field that follows.
        ''' </summary>
        Private _AutomaticDiscardingCodeId As Integer
        Private _AutomaticDiscardingCodeName As Integer
        Private _AutomaticDiscardedDate As Integer
        Private _AutomaticDiscardingState As Integer
        Private _AutomaticDiscardingConflict As Integer
        ''' <summary>
        ''' Holds the position of HasSubFiles. It is the last field filled in GetOrdinal, so a
        ''' lookup that fails earlier leaves it at 0.
        ''' </summary>
        Private _HasSubFiles As Integer

    End Class

#End Region

End Class

End Namespace

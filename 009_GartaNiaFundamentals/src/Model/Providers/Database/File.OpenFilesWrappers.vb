' Maps the rows returned by several file-related stored procedures onto typed, read-only
' properties used inside the database-backed File provider. Each nested wrapper takes a
' SqlDataReader and hands it to StoredProcedureWrapperBase. It overrides GetOrdinal to turn each
' expected column name into that column's position in the result set, and caches the positions in
' Integer fields. Each property then passes its cached position to a GartaNiaDB helper, so
' GetOrdinal must have run against the same reader before any property is read. The wrappers are
' private to File, and the four list-style wrappers share most of their columns but differ in a
' few names and types.
Imports Microsoft.Data.SqlClient
Imports GartaNia.Fundamentals.Shared
Imports GartaNia.Fundamentals.Model.Enums

Namespace Model.Providers.Database

  Partial Public Class File
    Inherits Fundamentals.Model.Providers.File

#Region "Stored Procedure Wrappers"

    ' BEGIN Stored Procedure Wrapper for File_LoadByIdentity

    Private Class File_LoadByIdentity
      Inherits Provider.StoredProcedureWrapperBase

      ''' <summary>
      ''' Wraps one result set of File_LoadByIdentity. The constructor only forwards the reader to
      ''' the base class and looks up no columns, so every ordinal field keeps its default of 0
      ''' until GetOrdinal runs. Reading a property before that would silently read column 0 instead
      ''' of failing.
      ''' </summary>
      Public Sub New(dataReader As SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      ''' <summary>
      ''' Each underscore field stores a column position, not a column value, which is why all of
      ''' them are Integer even where the property returns String, Double, DateTime or Boolean. For
      ''' example, _Title holds the index of the Title column, while the Title property returns that
      ''' column's text.
      ''' </summary>
      Private _FileID As Integer
      Private _RefNodeId As Integer
      Private _NodeType As Integer
      Private _OUId As Integer
      Private _RefFileId As Integer
      Private _Year As Integer
      Private _Sequence As Integer
      Private _Title As Integer
      Private _Type As Integer
      Private _Sort As Integer
      Private _GUID As Integer
      Private _Created As Integer
      Private _CreatedBy As Integer
      ''' <summary>
      ''' The _Name fields sit beside the matching numeric fields such as _CreatedBy. Both are
      ''' separate columns in the result set, and each is resolved on its own, so the procedure has
      ''' to return both.
      ''' </summary>
      Private _CreatedBy_Name As Integer
      Private _LastEdited As Integer
      Private _LastEditedBy As Integer
      Private _LastEditedBy_Name As Integer
      Private _IsLockedBy As Integer
      Private _CustomData As Integer
      Private _SearchData As Integer
      Private _Description As Integer
      Private _Number As Integer
      Private _Status As Integer
      Private _StatusChanged As Integer
      Private _StatusChangedBy As Integer
      Private _StatusChangedBy_Name As Integer
      Private _Locked As Integer
      ''' <summary>
      ''' The lookup string for this field is IsInFavourities, while the other wrappers in this
      ''' class request IsInFavourites. Each string has to match exactly what its own procedure
      ''' returns, so neither can be changed to agree with the other unless that procedure changes
      ''' too.
      ''' </summary>
      Private _IsInFavourities As Integer


      ''' <summary>
      ''' Resolves each of the 28 column names once, so that property reads use a stored index
      ''' instead of a name lookup per value. Because the lookup is by name, the procedure may
      ''' reorder its columns freely. For example, if Title became the third column,
      ''' GetOrdinal("Title") would return 2 and the Title property would read column 2. If a
      ''' requested name is absent, SqlDataReader.GetOrdinal throws IndexOutOfRangeException, so the
      ''' mapping fails as a whole rather than leaving one field pointing at a wrong column.
      ''' </summary>
      Protected Overrides Sub GetOrdinal()
        ' SqlDataReader.GetOrdinal tries an exact match first and then a case-insensitive one. A
        ' change of letter case in the column name is therefore tolerated, but a change of
        ' spelling is not.
        _FileID = GartaNiaDB.SQLDataReader.GetOrdinal("FileID")
        _RefNodeId = GartaNiaDB.SQLDataReader.GetOrdinal("RefNodeId")
        _NodeType = GartaNiaDB.SQLDataReader.GetOrdinal("NodeType")
        _OUId = GartaNiaDB.SQLDataReader.GetOrdinal("OUId")
        _RefFileId = GartaNiaDB.SQLDataReader.GetOrdinal("RefFileId")
        _Year = GartaNiaDB.SQLDataReader.GetOrdinal("Year")
        _Sequence = GartaNiaDB.SQLDataReader.GetOrdinal("Sequence")
        _Title = GartaNiaDB.SQLDataReader.GetOrdinal("Title")
        _Type = GartaNiaDB.SQLDataReader.GetOrdinal("Type")
        _Sort = GartaNiaDB.SQLDataReader.GetOrdinal("Sort")
        _GUID = GartaNiaDB.SQLDataReader.GetOrdinal("GUID")
        _Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
        _CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
        _CreatedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy_Name")
        _LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("LastEdited")
        _LastEditedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy")
        _LastEditedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy_Name")
        _IsLockedBy = GartaNiaDB.SQLDataReader.GetOrdinal("IsLockedBy")
        _CustomData = GartaNiaDB.SQLDataReader.GetOrdinal("CustomData")
        _SearchData = GartaNiaDB.SQLDataReader.GetOrdinal("SearchData")
        _Description = GartaNiaDB.SQLDataReader.GetOrdinal("Description")
        _Number = GartaNiaDB.SQLDataReader.GetOrdinal("Number")
        _Status = GartaNiaDB.SQLDataReader.GetOrdinal("Status")
        _StatusChanged = GartaNiaDB.SQLDataReader.GetOrdinal("StatusChanged")
        _StatusChangedBy = GartaNiaDB.SQLDataReader.GetOrdinal("StatusChangedBy")
        _StatusChangedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("StatusChangedBy_Name")
        _Locked = GartaNiaDB.SQLDataReader.GetOrdinal("Locked")
        _IsInFavourities = GartaNiaDB.SQLDataReader.GetOrdinal("IsInFavourities")
      End Sub

      Public ReadOnly Property FileID As Integer
        Get
          ' The helper receives only the cached ordinal, so the value comes from whichever row the
          ' wrapped reader is on when the property is called. A caller that needs a value after
          ' advancing the reader has to copy it out first.
          Return GartaNiaDB.GetInteger(_FileID)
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
      Public ReadOnly Property OUId As Integer
        Get
          Return GartaNiaDB.GetInteger(_OUId)
        End Get
      End Property
      ''' <summary>
      ''' RefFileId is a separate column from FileID and is read independently. The two are not tied
      ''' together by anything in this wrapper.
      ''' </summary>
      Public ReadOnly Property RefFileId As Integer
        Get
          Return GartaNiaDB.GetInteger(_RefFileId)
        End Get
      End Property
      Public ReadOnly Property Year As Integer
        Get
          Return GartaNiaDB.GetInteger(_Year)
        End Get
      End Property
      Public ReadOnly Property Sequence As Integer
        Get
          Return GartaNiaDB.GetInteger(_Sequence)
        End Get
      End Property
      ''' <summary>
      ''' Title is read as a String through GetString, even though its backing field _Title is an
      ''' Integer position.
      ''' </summary>
      Public ReadOnly Property Title As String
        Get
          Return GartaNiaDB.GetString(_Title)
        End Get
      End Property
      Public ReadOnly Property Type As Integer
        Get
          Return GartaNiaDB.GetInteger(_Type)
        End Get
      End Property
      ''' <summary>
      ''' Sort is the only column here read through GetDouble. The procedure's column type has to be
      ''' one that GetDouble accepts, which an integer-typed change to the column would put at risk.
      ''' </summary>
      Public ReadOnly Property Sort As Double
        Get
          Return GartaNiaDB.GetDouble(_Sort)
        End Get
      End Property
      ''' <summary>
      ''' GUID bypasses the typed helpers: the reader's raw Item object is converted with ToString,
      ''' so the resulting text depends on the column's runtime type. For example, a System.Guid
      ''' value yields its standard hyphenated 36-character form.
      ''' </summary>
      Public ReadOnly Property GUID As String
        Get
          Return GartaNiaDB.SQLDataReader.Item(_GUID).ToString
        End Get
      End Property
      ''' <summary>
      ''' Created, LastEdited and StatusChanged all use GetDateTime. Their values pass through as
      ''' whatever that helper produces, with no time-zone conversion in this wrapper.
      ''' </summary>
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
      ''' <summary>
      ''' IsLockedBy is read as an Integer, while Locked further down is a separate column read as a
      ''' Boolean. The two are resolved and read independently.
      ''' </summary>
      Public ReadOnly Property IsLockedBy As Integer
        Get
          Return GartaNiaDB.GetInteger(_IsLockedBy)
        End Get
      End Property
      ''' <summary>
      ''' CustomData and SearchData are returned as plain strings. No parsing of their contents
      ''' happens in this wrapper.
      ''' </summary>
      Public ReadOnly Property CustomData As String
        Get
          Return GartaNiaDB.GetString(_CustomData)
        End Get
      End Property
      Public ReadOnly Property SearchData As String
        Get
          Return GartaNiaDB.GetString(_SearchData)
        End Get
      End Property
      Public ReadOnly Property Description As String
        Get
          Return GartaNiaDB.GetString(_Description)
        End Get
      End Property
      ''' <summary>
      ''' Number is read as a String, not an Integer, so any formatting stored in the column, such
      ''' as leading zeros, reaches the caller unchanged.
      ''' </summary>
      Public ReadOnly Property Number As String
        Get
          Return GartaNiaDB.GetString(_Number)
        End Get
      End Property
      ''' <summary>
      ''' Status is returned as the raw Integer from the column. No enum conversion is applied here,
      ''' even though Model.Enums is imported.
      ''' </summary>
      Public ReadOnly Property Status As Integer
        Get
          Return GartaNiaDB.GetInteger(_Status)
        End Get
      End Property
      Public ReadOnly Property StatusChanged As DateTime
        Get
          Return GartaNiaDB.GetDateTime(_StatusChanged)
        End Get
      End Property
      Public ReadOnly Property StatusChangedBy As Integer
        Get
          Return GartaNiaDB.GetInteger(_StatusChangedBy)
        End Get
      End Property
      Public ReadOnly Property StatusChangedBy_Name As String
        Get
          Return GartaNiaDB.GetString(_StatusChangedBy_Name)
        End Get
      End Property
      Public ReadOnly Property Locked As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_Locked)
        End Get
      End Property
      ''' <summary>
      ''' This reads the column requested as IsInFavourities in GetOrdinal. The property keeps the
      ''' same spelling, so code that reads a favourites flag from both this wrapper and the list
      ''' wrappers must use two different property names.
      ''' </summary>
      Public ReadOnly Property IsInFavourities As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_IsInFavourities)
        End Get
      End Property

    End Class
    ' END Stored Procedure Wrapper for File_LoadByIdentity

    ' BEGIN Stored Procedure Wrapper for File_LoadMyOpenFiles

    Private Class File_LoadMyOpenFiles
      Inherits Provider.StoredProcedureWrapperBase

      ''' <summary>
      ''' Wraps rows of File_LoadMyOpenFiles. Each row carries node-style columns (Id, ParentId,
      ''' ParentType, HasChildNodes) next to the file's own FileId, Number and Status. As in every
      ''' wrapper here, the constructor only forwards the reader, and GetOrdinal must run before any
      ''' property is used.
      ''' </summary>
      Public Sub New(dataReader As SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      ''' <summary>
      ''' Field order here has no effect on the results. Only the name strings in GetOrdinal tie a
      ''' field to a column, so fields can be rearranged without changing behaviour.
      ''' </summary>
      Private _Id As Integer
      Private _ParentId As Integer
      Private _ParentType As Integer
      Private _Name As Integer
      Private _FileId As Integer
      Private _Number As Integer
      Private _TypeId As Integer
      Private _Status As Integer
      Private _Description As Integer
      Private _TypeName As Integer
      Private _ColumnView As Integer
      Private _HasShortcut As Integer
      Private _HasWebPage As Integer
      Private _IsInFavourites As Integer
      Private _TreeNodeFont As Integer
      Private _PermissionRootRecordId As Integer
      Private _PermissionRootTableId As Integer
      Private _PermissionsDisconnected As Integer
      Private _SynchronizeSource As Integer
      Private _HasAgendaFolder As Integer
      Private _DisplayNamePattern As Integer
      Private _Locked As Integer
      Private _HasDocumentsOrDocumentShortCuts As Integer
      Private _HasChildNodes As Integer
      Private _LastEdited As Integer


      ''' <summary>
      ''' Looks up 25 columns. This is the same set that File_LoadDepartmentFiles requests, in a
      ''' different order, and it is three more than File_LoadOthersOpenFiles: TypeName,
      ''' IsInFavourites and LastEdited. Every name must be present in the procedure's result set,
      ''' or GetOrdinal throws before any row is read.
      ''' </summary>
      Protected Overrides Sub GetOrdinal()
        ' These statements are independent of one another, so their order does not matter. Adding
        ' a column means adding a field, a lookup line here and a property.
        _Id = GartaNiaDB.SQLDataReader.GetOrdinal("Id")
        _ParentId = GartaNiaDB.SQLDataReader.GetOrdinal("ParentId")
        _ParentType = GartaNiaDB.SQLDataReader.GetOrdinal("ParentType")
        _Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
        _FileId = GartaNiaDB.SQLDataReader.GetOrdinal("FileId")
        _Number = GartaNiaDB.SQLDataReader.GetOrdinal("Number")
        _TypeId = GartaNiaDB.SQLDataReader.GetOrdinal("TypeId")
        _Status = GartaNiaDB.SQLDataReader.GetOrdinal("Status")
        _Description = GartaNiaDB.SQLDataReader.GetOrdinal("Description")
        _TypeName = GartaNiaDB.SQLDataReader.GetOrdinal("TypeName")
        _ColumnView = GartaNiaDB.SQLDataReader.GetOrdinal("ColumnView")
        _HasShortcut = GartaNiaDB.SQLDataReader.GetOrdinal("HasShortcut")
        _HasWebPage = GartaNiaDB.SQLDataReader.GetOrdinal("HasWebPage")
        _IsInFavourites = GartaNiaDB.SQLDataReader.GetOrdinal("IsInFavourites")
        _TreeNodeFont = GartaNiaDB.SQLDataReader.GetOrdinal("TreeNodeFont")
        _PermissionRootRecordId = GartaNiaDB.SQLDataReader.GetOrdinal("PermissionRootRecordId")
        _PermissionRootTableId = GartaNiaDB.SQLDataReader.GetOrdinal("PermissionRootTableId")
        _PermissionsDisconnected = GartaNiaDB.SQLDataReader.GetOrdinal("PermissionsDisconnected")
        _SynchronizeSource = GartaNiaDB.SQLDataReader.GetOrdinal("SynchronizeSource")
        _HasAgendaFolder = GartaNiaDB.SQLDataReader.GetOrdinal("HasAgendaFolder")
        _DisplayNamePattern = GartaNiaDB.SQLDataReader.GetOrdinal("DisplayNamePattern")
        _Locked = GartaNiaDB.SQLDataReader.GetOrdinal("Locked")
        _HasDocumentsOrDocumentShortCuts = GartaNiaDB.SQLDataReader.GetOrdinal("HasDocumentsOrDocumentShortCuts")
        _HasChildNodes = GartaNiaDB.SQLDataReader.GetOrdinal("HasChildNodes")
        _LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("LastEdited")
      End Sub

      ''' <summary>
      ''' Id and FileId are read from two distinct columns. This wrapper does not relate them, so
      ''' each property returns exactly its own column.
      ''' </summary>
      Public ReadOnly Property Id As Integer
        Get
          Return GartaNiaDB.GetInteger(_Id)
        End Get
      End Property
      Public ReadOnly Property ParentId As Integer
        Get
          Return GartaNiaDB.GetInteger(_ParentId)
        End Get
      End Property
      Public ReadOnly Property ParentType As Integer
        Get
          Return GartaNiaDB.GetInteger(_ParentType)
        End Get
      End Property
      ''' <summary>
      ''' Name and DisplayNamePattern are both returned as raw strings. No pattern is applied to
      ''' Name within this wrapper.
      ''' </summary>
      Public ReadOnly Property Name As String
        Get
          Return GartaNiaDB.GetString(_Name)
        End Get
      End Property
      Public ReadOnly Property FileId As Integer
        Get
          Return GartaNiaDB.GetInteger(_FileId)
        End Get
      End Property
      ''' <summary>
      ''' Number is a String here as in every wrapper in this class, so formatted values survive
      ''' that an Integer would lose.
      ''' </summary>
      Public ReadOnly Property Number As String
        Get
          Return GartaNiaDB.GetString(_Number)
        End Get
      End Property
      Public ReadOnly Property TypeId As Integer
        Get
          Return GartaNiaDB.GetInteger(_TypeId)
        End Get
      End Property
      Public ReadOnly Property Status As Integer
        Get
          Return GartaNiaDB.GetInteger(_Status)
        End Get
      End Property
      Public ReadOnly Property Description As String
        Get
          Return GartaNiaDB.GetString(_Description)
        End Get
      End Property
      Public ReadOnly Property TypeName As String
        Get
          Return GartaNiaDB.GetString(_TypeName)
        End Get
      End Property
      ''' <summary>
      ''' ColumnView is read as an Integer and passed through unchanged.
      ''' </summary>
      Public ReadOnly Property ColumnView As Integer
        Get
          Return GartaNiaDB.GetInteger(_ColumnView)
        End Get
      End Property
      ''' <summary>
      ''' The Has* properties and Locked are read through GetBoolean. The column types the procedure
      ''' returns must suit that helper for these reads to succeed.
      ''' </summary>
      Public ReadOnly Property HasShortcut As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_HasShortcut)
        End Get
      End Property
      Public ReadOnly Property HasWebPage As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_HasWebPage)
        End Get
      End Property
      Public ReadOnly Property IsInFavourites As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_IsInFavourites)
        End Get
      End Property
      ''' <summary>
      ''' TreeNodeFont is returned as a raw string. Turning it into a font, if that happens at all,
      ''' is not done here.
      ''' </summary>
      Public ReadOnly Property TreeNodeFont As String
        Get
          Return GartaNiaDB.GetString(_TreeNodeFont)
        End Get
      End Property
      ''' <summary>
      ''' PermissionRootRecordId and PermissionRootTableId are two separate Integer columns,
      ''' returned side by side without any combination in this wrapper.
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
      Public ReadOnly Property PermissionsDisconnected As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_PermissionsDisconnected)
        End Get
      End Property
      ''' <summary>
      ''' SynchronizeSource is read as an Integer, not a Boolean, so callers receive the stored
      ''' number as is.
      ''' </summary>
      Public ReadOnly Property SynchronizeSource As Integer
        Get
          Return GartaNiaDB.GetInteger(_SynchronizeSource)
        End Get
      End Property
      Public ReadOnly Property HasAgendaFolder As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_HasAgendaFolder)
        End Get
      End Property
      Public ReadOnly Property DisplayNamePattern As String
        Get
          Return GartaNiaDB.GetString(_DisplayNamePattern)
        End Get
      End Property
      Public ReadOnly Property Locked As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_Locked)
        End Get
      End Property
      Public ReadOnly Property HasDocumentsOrDocumentShortCuts As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_HasDocumentsOrDocumentShortCuts)
        End Get
      End Property
      ''' <summary>
      ''' In this wrapper HasChildNodes is a Boolean read through GetBoolean. Two other wrappers
      ''' here expose the same column name as an Integer.
      ''' </summary>
      Public ReadOnly Property HasChildNodes As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_HasChildNodes)
        End Get
      End Property
      ''' <summary>
      ''' LastEdited is available from this wrapper and from File_LoadDepartmentFiles, but not from
      ''' the other two list wrappers.
      ''' </summary>
      Public ReadOnly Property LastEdited As DateTime
        Get
          Return GartaNiaDB.GetDateTime(_LastEdited)
        End Get
      End Property

    End Class
    ' END Stored Procedure Wrapper for File_LoadMyOpenFiles

    ' BEGIN Stored Procedure Wrapper for File_LoadOthersOpenFiles

    Private Class File_LoadOthersOpenFiles
      Inherits Provider.StoredProcedureWrapperBase

      ''' <summary>
      ''' Wraps rows of File_LoadOthersOpenFiles. Its 22 columns are the File_LoadMyOpenFiles set
      ''' without TypeName, IsInFavourites and LastEdited, so code that builds a shared model from
      ''' either wrapper gets no values for those three from this one.
      ''' </summary>
      Public Sub New(dataReader As SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      ''' <summary>
      ''' As elsewhere, these Integer fields are column positions filled by GetOrdinal and hold 0
      ''' before it runs.
      ''' </summary>
      Private _Id As Integer
      Private _ParentId As Integer
      Private _ParentType As Integer
      Private _Name As Integer
      Private _FileId As Integer
      Private _Number As Integer
      Private _TypeId As Integer
      Private _Status As Integer
      Private _Description As Integer
      Private _ColumnView As Integer
      Private _HasShortcut As Integer
      Private _HasWebPage As Integer
      Private _TreeNodeFont As Integer
      Private _PermissionRootRecordId As Integer
      Private _PermissionRootTableId As Integer
      Private _PermissionsDisconnected As Integer
      Private _SynchronizeSource As Integer
      Private _DisplayNamePattern As Integer
      Private _Locked As Integer
      Private _HasDocumentsOrDocumentShortCuts As Integer
      Private _HasChildNodes As Integer
      Private _HasAgendaFolder As Integer


      ''' <summary>
      ''' Resolves 22 columns by name, with HasAgendaFolder looked up last. Placement in this list
      ''' does not matter, but each name must exist in the result set, or SqlDataReader.GetOrdinal
      ''' throws IndexOutOfRangeException.
      ''' </summary>
      Protected Overrides Sub GetOrdinal()
        _Id = GartaNiaDB.SQLDataReader.GetOrdinal("Id")
        _ParentId = GartaNiaDB.SQLDataReader.GetOrdinal("ParentId")
        _ParentType = GartaNiaDB.SQLDataReader.GetOrdinal("ParentType")
        _Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
        _FileId = GartaNiaDB.SQLDataReader.GetOrdinal("FileId")
        _Number = GartaNiaDB.SQLDataReader.GetOrdinal("Number")
        _TypeId = GartaNiaDB.SQLDataReader.GetOrdinal("TypeId")
        _Status = GartaNiaDB.SQLDataReader.GetOrdinal("Status")
        _Description = GartaNiaDB.SQLDataReader.GetOrdinal("Description")
        _ColumnView = GartaNiaDB.SQLDataReader.GetOrdinal("ColumnView")
        _HasShortcut = GartaNiaDB.SQLDataReader.GetOrdinal("HasShortcut")
        _HasWebPage = GartaNiaDB.SQLDataReader.GetOrdinal("HasWebPage")
        _TreeNodeFont = GartaNiaDB.SQLDataReader.GetOrdinal("TreeNodeFont")
        _PermissionRootRecordId = GartaNiaDB.SQLDataReader.GetOrdinal("PermissionRootRecordId")
        _PermissionRootTableId = GartaNiaDB.SQLDataReader.GetOrdinal("PermissionRootTableId")
        _PermissionsDisconnected = GartaNiaDB.SQLDataReader.GetOrdinal("PermissionsDisconnected")
        _SynchronizeSource = GartaNiaDB.SQLDataReader.GetOrdinal("SynchronizeSource")
        _DisplayNamePattern = GartaNiaDB.SQLDataReader.GetOrdinal("DisplayNamePattern")
        _Locked = GartaNiaDB.SQLDataReader.GetOrdinal("Locked")
        _HasDocumentsOrDocumentShortCuts = GartaNiaDB.SQLDataReader.GetOrdinal("HasDocumentsOrDocumentShortCuts")
        _HasChildNodes = GartaNiaDB.SQLDataReader.GetOrdinal("HasChildNodes")
        _HasAgendaFolder = GartaNiaDB.SQLDataReader.GetOrdinal("HasAgendaFolder")
      End Sub

      Public ReadOnly Property Id As Integer
        Get
          Return GartaNiaDB.GetInteger(_Id)
        End Get
      End Property
      Public ReadOnly Property ParentId As Integer
        Get
          Return GartaNiaDB.GetInteger(_ParentId)
        End Get
      End Property
      Public ReadOnly Property ParentType As Integer
        Get
          Return GartaNiaDB.GetInteger(_ParentType)
        End Get
      End Property
      ''' <summary>
      ''' Name is read with GetString through the cached ordinal, like the other string columns.
      ''' </summary>
      Public ReadOnly Property Name As String
        Get
          Return GartaNiaDB.GetString(_Name)
        End Get
      End Property
      Public ReadOnly Property FileId As Integer
        Get
          Return GartaNiaDB.GetInteger(_FileId)
        End Get
      End Property
      Public ReadOnly Property Number As String
        Get
          Return GartaNiaDB.GetString(_Number)
        End Get
      End Property
      Public ReadOnly Property TypeId As Integer
        Get
          Return GartaNiaDB.GetInteger(_TypeId)
        End Get
      End Property
      Public ReadOnly Property Status As Integer
        Get
          Return GartaNiaDB.GetInteger(_Status)
        End Get
      End Property
      Public ReadOnly Property Description As String
        Get
          Return GartaNiaDB.GetString(_Description)
        End Get
      End Property
      Public ReadOnly Property ColumnView As Integer
        Get
          Return GartaNiaDB.GetInteger(_ColumnView)
        End Get
      End Property
      Public ReadOnly Property HasShortcut As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_HasShortcut)
        End Get
      End Property
      Public ReadOnly Property HasWebPage As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_HasWebPage)
        End Get
      End Property
      ''' <summary>
      ''' TreeNodeFont and DisplayNamePattern are passed through as strings, the same way as in
      ''' File_LoadMyOpenFiles.
      ''' </summary>
      Public ReadOnly Property TreeNodeFont As String
        Get
          Return GartaNiaDB.GetString(_TreeNodeFont)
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
      Public ReadOnly Property SynchronizeSource As Integer
        Get
          Return GartaNiaDB.GetInteger(_SynchronizeSource)
        End Get
      End Property
      Public ReadOnly Property DisplayNamePattern As String
        Get
          Return GartaNiaDB.GetString(_DisplayNamePattern)
        End Get
      End Property
      ''' <summary>
      ''' Locked is a Boolean read through GetBoolean, matching its type in every other wrapper
      ''' here.
      ''' </summary>
      Public ReadOnly Property Locked As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_Locked)
        End Get
      End Property
      Public ReadOnly Property HasDocumentsOrDocumentShortCuts As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_HasDocumentsOrDocumentShortCuts)
        End Get
      End Property
      ''' <summary>
      ''' Here HasChildNodes is an Integer read through GetInteger, while File_LoadMyOpenFiles and
      ''' File_LoadDepartmentFiles expose it as a Boolean. Code that handles rows from several
      ''' wrappers must convert between the two forms.
      ''' </summary>
      Public ReadOnly Property HasChildNodes As Integer
        Get
          Return GartaNiaDB.GetInteger(_HasChildNodes)
        End Get
      End Property
      ''' <summary>
      ''' HasAgendaFolder is the last property, matching its place as the last lookup in GetOrdinal.
      ''' </summary>
      Public ReadOnly Property HasAgendaFolder As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_HasAgendaFolder)
        End Get
      End Property

    End Class
    ' END Stored Procedure Wrapper for File_LoadOthersOpenFiles
    ' BEGIN Stored Procedure Wrapper for File_LoadFilesByOrganizationalUnit

    Private Class File_LoadFilesByOrganizationalUnit
      Inherits Provider.StoredProcedureWrapperBase

      ''' <summary>
      ''' Wraps rows of File_LoadFilesByOrganizationalUnit. Its columns, their lookup order and
      ''' their property types are the same as File_LoadOthersOpenFiles, including HasChildNodes as
      ''' an Integer. The two classes share no code, so a change to one mapping has to be repeated
      ''' in the other for them to stay alike.
      ''' </summary>
      Public Sub New(dataReader As SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      ''' <summary>
      ''' These fields mirror the ones in File_LoadOthersOpenFiles one for one. Each holds a column
      ''' position once GetOrdinal has run.
      ''' </summary>
      Private _Id As Integer
      Private _ParentId As Integer
      Private _ParentType As Integer
      Private _Name As Integer
      Private _FileId As Integer
      Private _Number As Integer
      Private _TypeId As Integer
      Private _Status As Integer
      Private _Description As Integer
      Private _ColumnView As Integer
      Private _HasShortcut As Integer
      Private _HasWebPage As Integer
      Private _TreeNodeFont As Integer
      Private _PermissionRootRecordId As Integer
      Private _PermissionRootTableId As Integer
      Private _PermissionsDisconnected As Integer
      Private _SynchronizeSource As Integer
      Private _DisplayNamePattern As Integer
      Private _Locked As Integer
      Private _HasDocumentsOrDocumentShortCuts As Integer
      Private _HasChildNodes As Integer
      Private _HasAgendaFolder As Integer


      ''' <summary>
      ''' Resolves the same 22 column names as File_LoadOthersOpenFiles. A name that is absent from
      ''' this procedure's result makes the lookup throw before any row is read.
      ''' </summary>
      Protected Overrides Sub GetOrdinal()
        _Id = GartaNiaDB.SQLDataReader.GetOrdinal("Id")
        _ParentId = GartaNiaDB.SQLDataReader.GetOrdinal("ParentId")
        _ParentType = GartaNiaDB.SQLDataReader.GetOrdinal("ParentType")
        _Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
        _FileId = GartaNiaDB.SQLDataReader.GetOrdinal("FileId")
        _Number = GartaNiaDB.SQLDataReader.GetOrdinal("Number")
        _TypeId = GartaNiaDB.SQLDataReader.GetOrdinal("TypeId")
        _Status = GartaNiaDB.SQLDataReader.GetOrdinal("Status")
        _Description = GartaNiaDB.SQLDataReader.GetOrdinal("Description")
        _ColumnView = GartaNiaDB.SQLDataReader.GetOrdinal("ColumnView")
        _HasShortcut = GartaNiaDB.SQLDataReader.GetOrdinal("HasShortcut")
        _HasWebPage = GartaNiaDB.SQLDataReader.GetOrdinal("HasWebPage")
        _TreeNodeFont = GartaNiaDB.SQLDataReader.GetOrdinal("TreeNodeFont")
        _PermissionRootRecordId = GartaNiaDB.SQLDataReader.GetOrdinal("PermissionRootRecordId")
        _PermissionRootTableId = GartaNiaDB.SQLDataReader.GetOrdinal("PermissionRootTableId")
        _PermissionsDisconnected = GartaNiaDB.SQLDataReader.GetOrdinal("PermissionsDisconnected")
        _SynchronizeSource = GartaNiaDB.SQLDataReader.GetOrdinal("SynchronizeSource")
        _DisplayNamePattern = GartaNiaDB.SQLDataReader.GetOrdinal("DisplayNamePattern")
        _Locked = GartaNiaDB.SQLDataReader.GetOrdinal("Locked")
        _HasDocumentsOrDocumentShortCuts = GartaNiaDB.SQLDataReader.GetOrdinal("HasDocumentsOrDocumentShortCuts")
        _HasChildNodes = GartaNiaDB.SQLDataReader.GetOrdinal("HasChildNodes")
        _HasAgendaFolder = GartaNiaDB.SQLDataReader.GetOrdinal("HasAgendaFolder")
      End Sub

      Public ReadOnly Property Id As Integer
        Get
          Return GartaNiaDB.GetInteger(_Id)
        End Get
      End Property
      Public ReadOnly Property ParentId As Integer
        Get
          Return GartaNiaDB.GetInteger(_ParentId)
        End Get
      End Property
      Public ReadOnly Property ParentType As Integer
        Get
          Return GartaNiaDB.GetInteger(_ParentType)
        End Get
      End Property
      Public ReadOnly Property Name As String
        Get
          Return GartaNiaDB.GetString(_Name)
        End Get
      End Property
      ''' <summary>
      ''' FileId comes from its own column and is independent of Id. Both are returned as Integer
      ''' through GetInteger.
      ''' </summary>
      Public ReadOnly Property FileId As Integer
        Get
          Return GartaNiaDB.GetInteger(_FileId)
        End Get
      End Property
      Public ReadOnly Property Number As String
        Get
          Return GartaNiaDB.GetString(_Number)
        End Get
      End Property
      Public ReadOnly Property TypeId As Integer
        Get
          Return GartaNiaDB.GetInteger(_TypeId)
        End Get
      End Property
      Public ReadOnly Property Status As Integer
        Get
          Return GartaNiaDB.GetInteger(_Status)
        End Get
      End Property
      Public ReadOnly Property Description As String
        Get
          Return GartaNiaDB.GetString(_Description)
        End Get
      End Property
      Public ReadOnly Property ColumnView As Integer
        Get
          Return GartaNiaDB.GetInteger(_ColumnView)
        End Get
      End Property
      Public ReadOnly Property HasShortcut As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_HasShortcut)
        End Get
      End Property
      Public ReadOnly Property HasWebPage As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_HasWebPage)
        End Get
      End Property
      Public ReadOnly Property TreeNodeFont As String
        Get
          Return GartaNiaDB.GetString(_TreeNodeFont)
        End Get
      End Property
      ''' <summary>
      ''' The permission columns pass through unchanged as two Integers and one Boolean.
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
      Public ReadOnly Property PermissionsDisconnected As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_PermissionsDisconnected)
        End Get
      End Property
      Public ReadOnly Property SynchronizeSource As Integer
        Get
          Return GartaNiaDB.GetInteger(_SynchronizeSource)
        End Get
      End Property
      Public ReadOnly Property DisplayNamePattern As String
        Get
          Return GartaNiaDB.GetString(_DisplayNamePattern)
        End Get
      End Property
      Public ReadOnly Property Locked As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_Locked)
        End Get
      End Property
      Public ReadOnly Property HasDocumentsOrDocumentShortCuts As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_HasDocumentsOrDocumentShortCuts)
        End Get
      End Property
      ''' <summary>
      ''' HasChildNodes is an Integer here, as in File_LoadOthersOpenFiles. A caller treating it as
      ''' a flag would compare it with zero.
      ''' </summary>
      Public ReadOnly Property HasChildNodes As Integer
        Get
          Return GartaNiaDB.GetInteger(_HasChildNodes)
        End Get
      End Property
      ''' <summary>
      ''' HasAgendaFolder ends the property list, as it ends the lookups in GetOrdinal.
      ''' </summary>
      Public ReadOnly Property HasAgendaFolder As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_HasAgendaFolder)
        End Get
      End Property

    End Class
    ' END Stored Procedure Wrapper for File_LoadFilesByOrganizationalUnit

    ' BEGIN Stored Procedure Wrapper for File_LoadDepartmentFiles

    Private Class File_LoadDepartmentFiles
      Inherits Provider.StoredProcedureWrapperBase

      ''' <summary>
      ''' Wraps rows of File_LoadDepartmentFiles. It requests the same 25 columns as
      ''' File_LoadMyOpenFiles, with TypeName placed right after Name, and it exposes HasChildNodes
      ''' as a Boolean and includes LastEdited.
      ''' </summary>
      Public Sub New(dataReader As SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      Private _Id As Integer
      Private _ParentId As Integer
      Private _ParentType As Integer
      Private _Name As Integer
      ''' <summary>
      ''' The field is spelled _Typename with a lower-case n, while its lookup string is TypeName
      ''' and its property is TypeName. Only the lookup string decides which column is matched.
      ''' </summary>
      Private _Typename As Integer
      Private _FileId As Integer
      Private _Number As Integer
      Private _TypeId As Integer
      Private _Status As Integer
      Private _Description As Integer
      Private _ColumnView As Integer
      Private _HasShortcut As Integer
      Private _HasWebPage As Integer
      Private _IsInFavourites As Integer
      Private _TreeNodeFont As Integer
      Private _PermissionRootRecordId As Integer
      Private _PermissionRootTableId As Integer
      Private _PermissionsDisconnected As Integer
      Private _SynchronizeSource As Integer
      Private _HasAgendaFolder As Integer
      Private _DisplayNamePattern As Integer
      Private _Locked As Integer
      Private _HasDocumentsOrDocumentShortCuts As Integer
      Private _HasChildNodes As Integer
      Private _LastEdited As Integer


      ''' <summary>
      ''' Resolves 25 columns by name. The statement order differs from File_LoadMyOpenFiles, but
      ''' because each lookup is by name, that has no effect on which column a property reads.
      ''' </summary>
      Protected Overrides Sub GetOrdinal()
        _Id = GartaNiaDB.SQLDataReader.GetOrdinal("Id")
        _ParentId = GartaNiaDB.SQLDataReader.GetOrdinal("ParentId")
        _ParentType = GartaNiaDB.SQLDataReader.GetOrdinal("ParentType")
        _Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
        ' SqlDataReader.GetOrdinal matches exactly first and then ignores case. A procedure
        ' returning either TypeName or Typename is found here, but a different spelling is not.
        _Typename = GartaNiaDB.SQLDataReader.GetOrdinal("TypeName")
        _FileId = GartaNiaDB.SQLDataReader.GetOrdinal("FileId")
        _Number = GartaNiaDB.SQLDataReader.GetOrdinal("Number")
        _TypeId = GartaNiaDB.SQLDataReader.GetOrdinal("TypeId")
        _Status = GartaNiaDB.SQLDataReader.GetOrdinal("Status")
        _Description = GartaNiaDB.SQLDataReader.GetOrdinal("Description")
        _ColumnView = GartaNiaDB.SQLDataReader.GetOrdinal("ColumnView")
        _HasShortcut = GartaNiaDB.SQLDataReader.GetOrdinal("HasShortcut")
        _HasWebPage = GartaNiaDB.SQLDataReader.GetOrdinal("HasWebPage")
        _IsInFavourites = GartaNiaDB.SQLDataReader.GetOrdinal("IsInFavourites")
        _TreeNodeFont = GartaNiaDB.SQLDataReader.GetOrdinal("TreeNodeFont")
        _PermissionRootRecordId = GartaNiaDB.SQLDataReader.GetOrdinal("PermissionRootRecordId")
        _PermissionRootTableId = GartaNiaDB.SQLDataReader.GetOrdinal("PermissionRootTableId")
        _PermissionsDisconnected = GartaNiaDB.SQLDataReader.GetOrdinal("PermissionsDisconnected")
        _SynchronizeSource = GartaNiaDB.SQLDataReader.GetOrdinal("SynchronizeSource")
        _HasAgendaFolder = GartaNiaDB.SQLDataReader.GetOrdinal("HasAgendaFolder")
        _DisplayNamePattern = GartaNiaDB.SQLDataReader.GetOrdinal("DisplayNamePattern")
        _Locked = GartaNiaDB.SQLDataReader.GetOrdinal("Locked")
        _HasDocumentsOrDocumentShortCuts = GartaNiaDB.SQLDataReader.GetOrdinal("HasDocumentsOrDocumentShortCuts")
        _HasChildNodes = GartaNiaDB.SQLDataReader.GetOrdinal("HasChildNodes")
        _LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("LastEdited")
      End Sub

      Public ReadOnly Property Id As Integer
        Get
          Return GartaNiaDB.GetInteger(_Id)
        End Get
      End Property
      Public ReadOnly Property ParentId As Integer
        Get
          Return GartaNiaDB.GetInteger(_ParentId)
        End Get
      End Property
      Public ReadOnly Property ParentType As Integer
        Get
          Return GartaNiaDB.GetInteger(_ParentType)
        End Get
      End Property
      Public ReadOnly Property Name As String
        Get
          Return GartaNiaDB.GetString(_Name)
        End Get
      End Property
      ''' <summary>
      ''' TypeName reads through the _Typename field. Renaming the field needs this getter changed
      ''' with it, while renaming the column needs only the lookup string changed.
      ''' </summary>
      Public ReadOnly Property TypeName As String
        Get
          Return GartaNiaDB.GetString(_Typename)
        End Get
      End Property
      Public ReadOnly Property FileId As Integer
        Get
          Return GartaNiaDB.GetInteger(_FileId)
        End Get
      End Property
      Public ReadOnly Property Number As String
        Get
          Return GartaNiaDB.GetString(_Number)
        End Get
      End Property
      Public ReadOnly Property TypeId As Integer
        Get
          Return GartaNiaDB.GetInteger(_TypeId)
        End Get
      End Property
      Public ReadOnly Property Status As Integer
        Get
          Return GartaNiaDB.GetInteger(_Status)
        End Get
      End Property
      Public ReadOnly Property Description As String
        Get
          Return GartaNiaDB.GetString(_Description)
        End Get
      End Property
      Public ReadOnly Property ColumnView As Integer
        Get
          Return GartaNiaDB.GetInteger(_ColumnView)
        End Get
      End Property
      Public ReadOnly Property HasShortcut As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_HasShortcut)
        End Get
      End Property
      Public ReadOnly Property HasWebPage As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_HasWebPage)
        End Get
      End Property
      ''' <summary>
      ''' IsInFavourites is a Boolean here, matching the spelling used by File_LoadMyOpenFiles
      ''' rather than the one in File_LoadByIdentity.
      ''' </summary>
      Public ReadOnly Property IsInFavourites As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_IsInFavourites)
        End Get
      End Property
      Public ReadOnly Property TreeNodeFont As String
        Get
          Return GartaNiaDB.GetString(_TreeNodeFont)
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
      Public ReadOnly Property SynchronizeSource As Integer
        Get
          Return GartaNiaDB.GetInteger(_SynchronizeSource)
        End Get
      End Property
      Public ReadOnly Property HasAgendaFolder As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_HasAgendaFolder)
        End Get
      End Property
      Public ReadOnly Property DisplayNamePattern As String
        Get
          Return GartaNiaDB.GetString(_DisplayNamePattern)
        End Get
      End Property
      Public ReadOnly Property Locked As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_Locked)
        End Get
      End Property
      Public ReadOnly Property HasDocumentsOrDocumentShortCuts As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_HasDocumentsOrDocumentShortCuts)
        End Get
      End Property
      ''' <summary>
      ''' HasChildNodes is a Boolean in this wrapper, like File_LoadMyOpenFiles, rather than the
      ''' Integer used by the other two list wrappers.
      ''' </summary>
      Public ReadOnly Property HasChildNodes As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_HasChildNodes)
        End Get
      End Property
      ''' <summary>
      ''' LastEdited is read with GetDateTime and is the last column this wrapper maps.
      ''' </summary>
      Public ReadOnly Property LastEdited As DateTime
        Get
          Return GartaNiaDB.GetDateTime(_LastEdited)
        End Get
      End Property

    End Class
    ' END Stored Procedure Wrapper for File_LoadDepartmentFiles

    ' BEGIN Stored Procedure Wrapper for Note_ByPACFileIdLoad

    Private Class NoteByPACFileIdLoad
      Inherits Provider.StoredProcedureWrapperBase

      ''' <summary>
      ''' Wraps the two-column result of Note_ByPACFileIdLoad. The class name leaves out the
      ''' underscore found in the procedure name in the marker comment, so both forms identify the
      ''' same wrapper when tracing its use.
      ''' </summary>
      Public Sub New(dataReader As SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      ''' <summary>
      ''' There are only two ordinal fields, both 0 until GetOrdinal runs, like the ordinal fields
      ''' of the larger wrappers.
      ''' </summary>
      Private _NoteId As Integer
      Private _PublicAccessStatus As Integer


      ''' <summary>
      ''' Resolves NoteId and PublicAccessStatus by name. If either column is absent from the
      ''' result, SqlDataReader.GetOrdinal throws IndexOutOfRangeException and neither property can
      ''' be trusted to point at the right column.
      ''' </summary>
      Protected Overrides Sub GetOrdinal()
        _NoteId = GartaNiaDB.SQLDataReader.GetOrdinal("NoteId")
        _PublicAccessStatus = GartaNiaDB.SQLDataReader.GetOrdinal("PublicAccessStatus")
      End Sub

      ''' <summary>
      ''' NoteId is read as an Integer from the current row through the cached ordinal.
      ''' </summary>
      Public ReadOnly Property NoteId As Integer
        Get
          Return GartaNiaDB.GetInteger(_NoteId)
        End Get
      End Property
      ''' <summary>
      ''' PublicAccessStatus is returned as a plain Integer. No enum from Model.Enums is applied, so
      ''' callers receive the raw stored number.
      ''' </summary>
      Public ReadOnly Property PublicAccessStatus As Integer
        Get
          Return GartaNiaDB.GetInteger(_PublicAccessStatus)
        End Get
      End Property

    End Class
    ' END Stored Procedure Wrapper for Note_ByPACFileIdLoad

#End Region

  End Class
End Namespace

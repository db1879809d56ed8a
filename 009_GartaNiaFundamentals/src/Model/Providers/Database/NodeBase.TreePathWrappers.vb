' Maps the rows of several stored-procedure result sets onto typed, read-only views nested inside
' NodeBase. Each nested class is built from a SqlDataReader passed to its constructor. Its
' GetOrdinal override resolves, by name, the position of every column it needs and keeps those
' positions in Integer fields. Its properties then pass a stored position to the inherited
' GetInteger, GetString, GetBoolean or GetLong helper, so the wrappers keep column positions but
' not row values. Until GetOrdinal has run, every position field is zero, and any property would
' read the first column of the row.
Imports GartaNia.Fundamentals.Enums

Namespace Model.Providers.Database
  Partial Public Class NodeBase
    Inherits Nodes.NodeBase

#Region "Load Tree to Node"
    ''' <summary>
    ''' Row view for loading a tree into a node, covering 24 columns: identity and name, the parent
    ''' link, shortcut, checkout and offline state, the owning unit and type, numbering and display
    ''' pattern, status and lock flags, the presence of children and documents, and the related
    ''' file's id, title and number.
    ''' </summary>
    Private Class LoadTreeToNode
      Inherits Provider.StoredProcedureWrapperBase

      ''' <summary>
      ''' Each field holds a column ordinal, not a column value, so all of them are Integer whatever
      ''' the column's SQL type; the property that uses a field decides the type it is read as.
      ''' </summary>
      Private _Id As Integer
      Private _Name As Integer
      Private _NodeType As Integer
      Private _ParentId As Integer
      Private _ParentType As Integer
      Private _IsShortCut As Integer
      Private _CheckedOutTo As Integer
      Private _Extension As Integer
      Private _IsOffline As Integer
      Private _FileId As Integer
      Private _OUId As Integer
      Private _Number As Integer
      Private _TypeId As Integer
      Private _DisplayNamePattern As Integer
      Private _FullOffline As Integer
      Private _Status As Integer
      Private _Locked As Integer
      Private _Description As Integer
      Private _HasChildNodes As Integer
      Private _HasDocumentsOrDocumentShortCuts As Integer
      Private _FileFileId As Integer
      Private _FileTitle As Integer
      Private _FileNumber As Integer
      Private _ParentFileIsLocked As Integer

      ''' <summary>
      ''' Only hands the reader to the base wrapper; no column lookup happens here, and the ordinal
      ''' fields stay zero until GetOrdinal runs.
      ''' </summary>
      Public Sub New(ByVal dataReader As Microsoft.Data.SqlClient.SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      ''' <summary>
      ''' Every name below must be present in the result set, or SqlDataReader.GetOrdinal throws
      ''' IndexOutOfRangeException. Adding a lookup here therefore needs the stored procedure to
      ''' return that column as well. The lookup tries an exact match first and then a
      ''' case-insensitive one, so a change in letter case on the SQL side does not break it.
      ''' </summary>
      Protected Overrides Sub GetOrdinal()
        _Id = SQLDataReader.GetOrdinal("Id")
        _Name = SQLDataReader.GetOrdinal("Name")
        _NodeType = SQLDataReader.GetOrdinal("NodeType")
        _ParentId = SQLDataReader.GetOrdinal("ParentId")
        _ParentType = SQLDataReader.GetOrdinal("ParentType")
        _IsShortCut = SQLDataReader.GetOrdinal("IsShortCut")
        _CheckedOutTo = SQLDataReader.GetOrdinal("CheckedOutTo")
        _Extension = SQLDataReader.GetOrdinal("Extension")
        _IsOffline = SQLDataReader.GetOrdinal("IsOffline")
        _FileId = SQLDataReader.GetOrdinal("FileId")
        _OUId = SQLDataReader.GetOrdinal("OUId")
        _Number = SQLDataReader.GetOrdinal("Number")
        _TypeId = SQLDataReader.GetOrdinal("TypeId")
        _DisplayNamePattern = SQLDataReader.GetOrdinal("DisplayNamePattern")
        _FullOffline = SQLDataReader.GetOrdinal("FullOffline")
        _Status = SQLDataReader.GetOrdinal("Status")
        _Locked = SQLDataReader.GetOrdinal("Locked")
        _Description = SQLDataReader.GetOrdinal("Description")
        _HasChildNodes = SQLDataReader.GetOrdinal("HasChildNodes")
        _HasDocumentsOrDocumentShortCuts = SQLDataReader.GetOrdinal("HasDocumentsOrDocumentShortCuts")
        _FileFileId = SQLDataReader.GetOrdinal("FileFileId")
        _FileTitle = SQLDataReader.GetOrdinal("FileTitle")
        _FileNumber = SQLDataReader.GetOrdinal("FileNumber")
        _ParentFileIsLocked = SQLDataReader.GetOrdinal("ParentFileIsLocked")
      End Sub

      ''' <summary>
      ''' Read on every access from whichever row the reader is currently positioned on.
      ''' </summary>
      Public ReadOnly Property Id As Integer
        Get
          Return GetInteger(_Id)
        End Get
      End Property
      Public ReadOnly Property Name As String
        Get
          Return GetString(_Name)
        End Get
      End Property
      Public ReadOnly Property NodeType As Integer
        Get
          Return GetInteger(_NodeType)
        End Get
      End Property
      Public ReadOnly Property ParentId As Integer
        Get
          Return GetInteger(_ParentId)
        End Get
      End Property
      Public ReadOnly Property ParentType As Integer
        Get
          Return GetInteger(_ParentType)
        End Get
      End Property
      ''' <summary>
      ''' Exposed as Boolean here, while LoadNodeByIdAndType and GetLevelOU expose the same column
      ''' name as Integer. Code that moves a value between these wrappers has to convert it.
      ''' </summary>
      Public ReadOnly Property IsShortCut As Boolean
        Get
          Return GetBoolean(_IsShortCut)
        End Get
      End Property
      Public ReadOnly Property CheckedOutTo As Integer
        Get
          Return GetInteger(_CheckedOutTo)
        End Get
      End Property
      Public ReadOnly Property Extension As String
        Get
          Return GetString(_Extension)
        End Get
      End Property
      Public ReadOnly Property IsOffline As Boolean
        Get
          Return GetBoolean(_IsOffline)
        End Get
      End Property
      Public ReadOnly Property FileId As Integer
        Get
          Return GetInteger(_FileId)
        End Get
      End Property
      Public ReadOnly Property OUId As Integer
        Get
          Return GetInteger(_OUId)
        End Get
      End Property
      Public ReadOnly Property Number As String
        Get
          Return GetString(_Number)
        End Get
      End Property
      Public ReadOnly Property TypeId As Integer
        Get
          Return GetInteger(_TypeId)
        End Get
      End Property
      Public ReadOnly Property DisplayNamePattern As String
        Get
          Return GetString(_DisplayNamePattern)
        End Get
      End Property
      ''' <summary>
      ''' Kept as the raw Integer from the column, unlike IsOffline just above, which is read as a
      ''' Boolean.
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
      ''' <summary>
      ''' Comes from the Locked column of the node's own row, while ParentFileIsLocked further down
      ''' is a separate column for the parent file.
      ''' </summary>
      Public ReadOnly Property Locked As Boolean
        Get
          Return GetBoolean(_Locked)
        End Get
      End Property
      Public ReadOnly Property Description As String
        Get
          Return GetString(_Description)
        End Get
      End Property
      Public ReadOnly Property HasChildNodes As Boolean
        Get
          Return GetBoolean(_HasChildNodes)
        End Get
      End Property
      Public ReadOnly Property HasDocumentsOrDocumentShortCuts As Boolean
        Get
          Return GetBoolean(_HasDocumentsOrDocumentShortCuts)
        End Get
      End Property
      Public ReadOnly Property FileFileId As Integer
        Get
          Return GetInteger(_FileFileId)
        End Get
      End Property
      Public ReadOnly Property FileTitle As String
        Get
          Return GetString(_FileTitle)
        End Get
      End Property
      Public ReadOnly Property FileNumber As String
        Get
          Return GetString(_FileNumber)
        End Get
      End Property
      ''' <summary>
      ''' The last of the 24 ordinals resolved in GetOrdinal. A new column needs a field, a lookup
      ''' there and a property here, all three.
      ''' </summary>
      Public ReadOnly Property ParentFileIsLocked As Boolean
        Get
          Return GetBoolean(_ParentFileIsLocked)
        End Get
      End Property
    End Class
#End Region

#Region "LoadNodeByIdAndType"
    ''' <summary>
    ''' Row view for loading a single node. Its 33 columns include every column name of
    ''' LoadTreeToNode, plus the web page flag, the permission root record and table, the
    ''' permissions-disconnected flag, the tree node font, a reference id, and the shortcut, notes
    ''' and child-folder flags.
    ''' </summary>
    Private Class LoadNodeByIdAndType
      Inherits Provider.StoredProcedureWrapperBase

      ''' <summary>
      ''' As in the other wrappers, these fields are ordinals filled by GetOrdinal, not cached
      ''' values.
      ''' </summary>
      Private _Id As Integer
      Private _Name As Integer
      Private _NodeType As Integer
      Private _ParentId As Integer
      Private _ParentType As Integer
      Private _IsShortCut As Integer
      Private _CheckedOutTo As Integer
      Private _Extension As Integer
      Private _IsOffline As Integer
      Private _FileId As Integer
      Private _OUId As Integer
      Private _Number As Integer
      Private _TypeId As Integer
      Private _DisplayNamePattern As Integer
      Private _FullOffline As Integer
      Private _Status As Integer
      Private _Description As Integer
      Private _HasDocumentsOrDocumentShortCuts As Integer
      Private _HasChildNodes As Integer
      Private _FileFileId As Integer
      Private _FileTitle As Integer
      Private _FileNumber As Integer
      Private _HasWebPage As Integer
      Private _PermissionRootRecordId As Integer
      Private _PermissionRootTableId As Integer
      Private _PermissionsDisconnected As Integer
      Private _TreeNodeFont As Integer
      Private _PACReferenceId As Integer
      Private _Locked As Integer
      Private _HasShortCut As Integer
      Private _ParentFileIsLocked As Integer
      Private _HasNotes As Integer
      Private _HasChildFolders As Integer

      ''' <summary>
      ''' Defers all column resolution to GetOrdinal; the constructor itself reads nothing from the
      ''' reader.
      ''' </summary>
      Public Sub New(ByVal dataReader As Microsoft.Data.SqlClient.SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      ''' <summary>
      ''' All 33 columns are required here, so a result set lacking any one of them makes the lookup
      ''' throw. The order of the lookups does not matter, because each one is resolved by name.
      ''' </summary>
      Protected Overrides Sub GetOrdinal()
        _Id = SQLDataReader.GetOrdinal("Id")
        _Name = SQLDataReader.GetOrdinal("Name")
        _NodeType = SQLDataReader.GetOrdinal("NodeType")
        _ParentId = SQLDataReader.GetOrdinal("ParentId")
        _ParentType = SQLDataReader.GetOrdinal("ParentType")
        _IsShortCut = SQLDataReader.GetOrdinal("IsShortCut")
        _CheckedOutTo = SQLDataReader.GetOrdinal("CheckedOutTo")
        _Extension = SQLDataReader.GetOrdinal("Extension")
        _IsOffline = SQLDataReader.GetOrdinal("IsOffline")
        _FileId = SQLDataReader.GetOrdinal("FileId")
        _OUId = SQLDataReader.GetOrdinal("OUId")
        _Number = SQLDataReader.GetOrdinal("Number")
        _TypeId = SQLDataReader.GetOrdinal("TypeId")
        _DisplayNamePattern = SQLDataReader.GetOrdinal("DisplayNamePattern")
        _FullOffline = SQLDataReader.GetOrdinal("FullOffline")
        _Status = SQLDataReader.GetOrdinal("Status")
        _Description = SQLDataReader.GetOrdinal("Description")
        _HasDocumentsOrDocumentShortCuts = SQLDataReader.GetOrdinal("HasDocumentsOrDocumentShortCuts")
        _HasChildNodes = SQLDataReader.GetOrdinal("HasChildNodes")
        _FileFileId = SQLDataReader.GetOrdinal("FileFileId")
        _FileTitle = SQLDataReader.GetOrdinal("FileTitle")
        _FileNumber = SQLDataReader.GetOrdinal("FileNumber")
        _HasWebPage = SQLDataReader.GetOrdinal("HasWebPage")
        _PermissionRootRecordId = SQLDataReader.GetOrdinal("PermissionRootRecordId")
        _PermissionRootTableId = SQLDataReader.GetOrdinal("PermissionRootTableId")
        _PermissionsDisconnected = SQLDataReader.GetOrdinal("PermissionsDisconnected")
        _TreeNodeFont = SQLDataReader.GetOrdinal("TreeNodeFont")
        _PACReferenceId = SQLDataReader.GetOrdinal("PACReferenceId")
        _Locked = SQLDataReader.GetOrdinal("Locked")
        _HasShortCut = SQLDataReader.GetOrdinal("HasShortCut")
        _ParentFileIsLocked = SQLDataReader.GetOrdinal("ParentFileIsLocked")
        _HasNotes = SQLDataReader.GetOrdinal("HasNotes")
        _HasChildFolders = SQLDataReader.GetOrdinal("HasChildFolders")
      End Sub

      Public ReadOnly Property Id As Integer
        Get
          Return GetInteger(_Id)
        End Get
      End Property
      Public ReadOnly Property Name As String
        Get
          Return GetString(_Name)
        End Get
      End Property
      Public ReadOnly Property NodeType As Integer
        Get
          Return GetInteger(_NodeType)
        End Get
      End Property
      Public ReadOnly Property ParentId As Integer
        Get
          Return GetInteger(_ParentId)
        End Get
      End Property
      Public ReadOnly Property ParentType As Integer
        Get
          Return GetInteger(_ParentType)
        End Get
      End Property
      ''' <summary>
      ''' Returned as the raw Integer, in contrast to the Boolean IsShortCut of LoadTreeToNode, even
      ''' though the column name is the same.
      ''' </summary>
      Public ReadOnly Property IsShortCut As Integer
        Get
          Return GetInteger(_IsShortCut)
        End Get
      End Property
      Public ReadOnly Property CheckedOutTo As Integer
        Get
          Return GetInteger(_CheckedOutTo)
        End Get
      End Property
      Public ReadOnly Property Extension As String
        Get
          Return GetString(_Extension)
        End Get
      End Property
      Public ReadOnly Property IsOffline As Boolean
        Get
          Return GetBoolean(_IsOffline)
        End Get
      End Property
      Public ReadOnly Property FileId As Integer
        Get
          Return GetInteger(_FileId)
        End Get
      End Property
      Public ReadOnly Property OUId As Integer
        Get
          Return GetInteger(_OUId)
        End Get
      End Property
      Public ReadOnly Property Number As String
        Get
          Return GetString(_Number)
        End Get
      End Property
      Public ReadOnly Property TypeId As Integer
        Get
          Return GetInteger(_TypeId)
        End Get
      End Property
      Public ReadOnly Property DisplayNamePattern As String
        Get
          Return GetString(_DisplayNamePattern)
        End Get
      End Property
      ''' <summary>
      ''' FullOffline stays numeric, and IsOffline is the Boolean form, matching the typing used by
      ''' the other wrappers.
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
      Public ReadOnly Property Description As String
        Get
          Return GetString(_Description)
        End Get
      End Property
      Public ReadOnly Property HasDocumentsOrDocumentShortCuts As Boolean
        Get
          Return GetBoolean(_HasDocumentsOrDocumentShortCuts)
        End Get
      End Property
      Public ReadOnly Property HasChildNodes As Boolean
        Get
          Return GetBoolean(_HasChildNodes)
        End Get
      End Property
      Public ReadOnly Property FileFileId As Integer
        Get
          Return GetInteger(_FileFileId)
        End Get
      End Property
      Public ReadOnly Property FileTitle As String
        Get
          Return GetString(_FileTitle)
        End Get
      End Property
      Public ReadOnly Property FileNumber As String
        Get
          Return GetString(_FileNumber)
        End Get
      End Property
      Public ReadOnly Property HasWebPage As Boolean
        Get
          Return GetBoolean(_HasWebPage)
        End Get
      End Property
      Public ReadOnly Property PermissionRootRecordId As Integer
        Get
          Return GetInteger(_PermissionRootRecordId)
        End Get
      End Property
      ''' <summary>
      ''' The Integer from the column is converted to the TableId enum. A VB enum conversion does
      ''' not check the value, so a number that matches no TableId member still comes through as
      ''' that number.
      ''' </summary>
      Public ReadOnly Property PermissionRootTableId As TableId
        Get
          Return GetInteger(_PermissionRootTableId)
        End Get
      End Property
      Public ReadOnly Property PermissionsDisconnected As Boolean
        Get
          Return GetBoolean(_PermissionsDisconnected)
        End Get
      End Property
      ''' <summary>
      ''' Read as a string and passed on without any parsing here.
      ''' </summary>
      Public ReadOnly Property TreeNodeFont As String
        Get
          Return GetString(_TreeNodeFont)
        End Get
      End Property
      Public ReadOnly Property PACReferenceId As Integer
        Get
          Return GetInteger(_PACReferenceId)
        End Get
      End Property
      Public ReadOnly Property Locked As Boolean
        Get
          Return GetBoolean(_Locked)
        End Get
      End Property
      ''' <summary>
      ''' A separate column from IsShortCut; both are exposed, one as Boolean and the other as
      ''' Integer.
      ''' </summary>
      Public ReadOnly Property HasShortCut As Boolean
        Get
          Return GetBoolean(_HasShortCut)
        End Get
      End Property
      Public ReadOnly Property ParentFileIsLocked As Boolean
        Get
          Return GetBoolean(_ParentFileIsLocked)
        End Get
      End Property
      Public ReadOnly Property HasNotes As Boolean
        Get
          Return GetBoolean(_HasNotes)
        End Get
      End Property
      ''' <summary>
      ''' HasChildFolders sits next to HasChildNodes, and the two come from separate columns, so
      ''' callers can tell folder children apart from any children.
      ''' </summary>
      Public ReadOnly Property HasChildFolders As Boolean
        Get
          Return GetBoolean(_HasChildFolders)
        End Get
      End Property
    End Class
#End Region

#Region "GetPath"
    ''' <summary>
    ''' Row view for the path result set, with 14 columns. Each row gives a record id, its parent id
    ''' and node type, a counter value, display fields, offline state, child and document presence
    ''' flags, the web page flag, and the node type of the parent.
    ''' </summary>
    Private Class GetPath
      Inherits Provider.StoredProcedureWrapperBase

      ''' <summary>
      ''' Several column names here begin in lower case, and the matching property names copy that
      ''' casing exactly.
      ''' </summary>
      Private _recordId As Integer
      Private _parentId As Integer
      Private _nodeType As Integer
      Private _counter As Integer
      Private _name As Integer
      Private _FullOffline As Integer
      Private _IsOffline As Integer
      Private _displayNamePattern As Integer
      Private _number As Integer
      Private _HasDocumentsOrDocumentShortCuts As Integer
      Private _HasChildNodes As Integer
      Private _HasChildFolders As Integer
      Private _ParentNodeType As Integer
      Private _HasWebPage As Integer

      ''' <summary>
      ''' Like the other wrappers, this only stores the reader through the base class.
      ''' </summary>
      Public Sub New(ByVal dataReader As Microsoft.Data.SqlClient.SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      ''' <summary>
      ''' Column lookup tries an exact match first and then a case-insensitive one. So "recordId"
      ''' also finds a column named RecordId, as long as no other column differs from it only by
      ''' case.
      ''' </summary>
      Protected Overrides Sub GetOrdinal()
        _recordId = SQLDataReader.GetOrdinal("recordId")
        _parentId = SQLDataReader.GetOrdinal("parentId")
        _nodeType = SQLDataReader.GetOrdinal("nodeType")
        _counter = SQLDataReader.GetOrdinal("counter")
        _name = SQLDataReader.GetOrdinal("name")
        _FullOffline = SQLDataReader.GetOrdinal("FullOffline")
        _IsOffline = SQLDataReader.GetOrdinal("IsOffline")
        _displayNamePattern = SQLDataReader.GetOrdinal("displayNamePattern")
        _number = SQLDataReader.GetOrdinal("number")
        _HasDocumentsOrDocumentShortCuts = SQLDataReader.GetOrdinal("HasDocumentsOrDocumentShortCuts")
        _HasChildNodes = SQLDataReader.GetOrdinal("HasChildNodes")
        _HasChildFolders = SQLDataReader.GetOrdinal("HasChildFolders")
        _ParentNodeType = SQLDataReader.GetOrdinal("ParentNodeType")
        _HasWebPage = SQLDataReader.GetOrdinal("HasWebPage")
      End Sub

      Public ReadOnly Property recordId As Integer
        Get
          Return GetInteger(_recordId)
        End Get
      End Property
      Public ReadOnly Property parentId As Integer
        Get
          Return GetInteger(_parentId)
        End Get
      End Property
      Public ReadOnly Property nodeType As Integer
        Get
          Return GetInteger(_nodeType)
        End Get
      End Property
      ''' <summary>
      ''' Returned as the integer found in the row; nothing in this class computes or checks it.
      ''' </summary>
      Public ReadOnly Property counter As Integer
        Get
          Return GetInteger(_counter)
        End Get
      End Property
      ''' <summary>
      ''' The raw name column. displayNamePattern and number are exposed separately and are not
      ''' combined here.
      ''' </summary>
      Public ReadOnly Property name As String
        Get
          Return GetString(_name)
        End Get
      End Property
      Public ReadOnly Property FullOffline As Integer
        Get
          Return GetInteger(_FullOffline)
        End Get
      End Property
      Public ReadOnly Property IsOffline As Boolean
        Get
          Return GetBoolean(_IsOffline)
        End Get
      End Property
      Public ReadOnly Property displayNamePattern As String
        Get
          Return GetString(_displayNamePattern)
        End Get
      End Property
      Public ReadOnly Property number As String
        Get
          Return GetString(_number)
        End Get
      End Property
      Public ReadOnly Property HasDocumentsOrDocumentShortCuts As Boolean
        Get
          Return GetBoolean(_HasDocumentsOrDocumentShortCuts)
        End Get
      End Property
      Public ReadOnly Property HasChildNodes As Boolean
        Get
          Return GetBoolean(_HasChildNodes)
        End Get
      End Property
      Public ReadOnly Property HasChildFolders As Boolean
        Get
          Return GetBoolean(_HasChildFolders)
        End Get
      End Property
      ''' <summary>
      ''' Carries the parent's node type on the same row, so a caller can learn the parent's type
      ''' from this row alone.
      ''' </summary>
      Public ReadOnly Property ParentNodeType As Integer
        Get
          Return GetInteger(_ParentNodeType)
        End Get
      End Property
      Public ReadOnly Property HasWebPage As Boolean
        Get
          Return GetBoolean(_HasWebPage)
        End Get
      End Property
    End Class
#End Region

#Region "GetLevelOU Part"
    ''' <summary>
    ''' A narrower row view for a level listing, with 10 columns: identity, name and node type,
    ''' shortcut, checkout and offline state, the file size and the web page flag.
    ''' </summary>
    Private Class GetLevelOUPart
      Inherits Provider.StoredProcedureWrapperBase

      Private _Id As Integer
      Private _Name As Integer
      Private _NodeType As Integer
      Private _IsShortCut As Integer
      Private _CheckedOutTo As Integer
      Private _Extension As Integer
      Private _FullOffline As Integer
      Private _IsOffline As Integer
      ''' <summary>
      ''' Position of the FileSize column, which this class alone, among these wrappers, reads
      ''' through GetLong.
      ''' </summary>
      Private _FileSize As Integer
      Private _HasWebPage As Integer

      ''' <summary>
      ''' Stores the reader through the base class; the ordinals are set in GetOrdinal.
      ''' </summary>
      Public Sub New(ByVal dataReader As Microsoft.Data.SqlClient.SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      ''' <summary>
      ''' All ten names are required, and a missing one makes SqlDataReader.GetOrdinal throw.
      ''' </summary>
      Protected Overrides Sub GetOrdinal()
        _Id = SQLDataReader.GetOrdinal("Id")
        _Name = SQLDataReader.GetOrdinal("Name")
        _NodeType = SQLDataReader.GetOrdinal("NodeType")
        _IsShortCut = SQLDataReader.GetOrdinal("IsShortCut")
        _CheckedOutTo = SQLDataReader.GetOrdinal("CheckedOutTo")
        _Extension = SQLDataReader.GetOrdinal("Extension")
        _FullOffline = SQLDataReader.GetOrdinal("FullOffline")
        _IsOffline = SQLDataReader.GetOrdinal("IsOffline")
        _FileSize = SQLDataReader.GetOrdinal("FileSize")
        _HasWebPage = SQLDataReader.GetOrdinal("HasWebPage")
      End Sub

      Public ReadOnly Property Id As Integer
        Get
          Return GetInteger(_Id)
        End Get
      End Property
      Public ReadOnly Property Name As String
        Get
          Return GetString(_Name)
        End Get
      End Property
      Public ReadOnly Property NodeType As Integer
        Get
          Return GetInteger(_NodeType)
        End Get
      End Property
      ''' <summary>
      ''' Boolean here, like LoadTreeToNode and unlike the Integer IsShortCut in GetLevelOU.
      ''' </summary>
      Public ReadOnly Property IsShortCut As Boolean
        Get
          Return GetBoolean(_IsShortCut)
        End Get
      End Property
      Public ReadOnly Property CheckedOutTo As Integer
        Get
          Return GetInteger(_CheckedOutTo)
        End Get
      End Property
      Public ReadOnly Property Extension As String
        Get
          Return GetString(_Extension)
        End Get
      End Property
      Public ReadOnly Property FullOffline As Integer
        Get
          Return GetInteger(_FullOffline)
        End Get
      End Property
      Public ReadOnly Property IsOffline As Boolean
        Get
          Return GetBoolean(_IsOffline)
        End Get
      End Property
      ''' <summary>
      ''' Read as a 64-bit Long, so sizes above the Integer maximum of 2,147,483,647 still fit.
      ''' </summary>
      Public ReadOnly Property FileSize As Long
        Get
          Return GetLong(_FileSize)
        End Get
      End Property
      Public ReadOnly Property HasWebPage As Boolean
        Get
          Return GetBoolean(_HasWebPage)
        End Get
      End Property
    End Class
#End Region

#Region "GetLevelOU"
    Partial Private Class GetLevelOU
      Inherits Provider.StoredProcedureWrapperBase

      ''' <summary>
      ''' Ordinals for the widest result set, 67 columns in all. The six properties in this class
      ''' read identity, name, node type, shortcut and checkout state and the extension.
      ''' </summary>
      Private _Id As Integer
      Private _Name As Integer
      Private _NodeType As Integer
      Private _IsShortCut As Integer
      Private _CheckedOutTo As Integer
      Private _Extension As Integer
      Private _IsOffline As Integer
      Private _FileId As Integer
      Private _OUId As Integer
      Private _Number As Integer
      Private _TypeId As Integer
      Private _DisplayNamePattern As Integer
      Private _FullOffline As Integer
      Private _Status As Integer
      Private _Description As Integer
      Private _FileFileId As Integer
      Private _FileTitle As Integer
      Private _FileNumber As Integer
      Private _FileSize As Integer
      Private _DocumentType As Integer
      Private _PublishedBy As Integer
      Private _HasDocumentsOrDocumentShortCuts As Integer
      Private _HasChildNodes As Integer
      Private _OutlookItemKind As Integer
      Private _ColumnView As Integer
      Private _HasShortcut As Integer
      Private _HasWebPage As Integer
      Private _TreeNodeFont As Integer
      Private _PermissionRootRecordId As Integer
      Private _PermissionRootTableId As Integer
      Private _PermissionsDisconnected As Integer
      Private _UserColumnView As Integer
      Private _SynchronizeSource As Integer
      Private _ParentFileRefNodeId As Integer
      Private _ParentFileNodeType As Integer
      Private _Link As Integer
      Private _LinkType As Integer
      Private _CustomIconId As Integer
      Private _PACReferenceId As Integer
      Private _PublicAccess As Integer
      Private _MajorVersion As Integer
      Private _MinorVersion As Integer
      Private _HasNotes As Integer
      Private _DocumentNumber As Integer
      Private _PublicAccessStatus As Integer
      Private _DocumentDirection As Integer
      Private _HasAgendaFolder As Integer
      Private _UseAsSource As Integer
      Private _Locked As Integer
      Private _LastEditedBy As Integer
      Private _LastEditedOn As Integer
      Private _CreatedBy As Integer
      Private _CreatedOn As Integer
      Private _DocumentTypeId As Integer
      Private _Sorting As Integer
      Private _AutomaticDiscardingState As Integer
      Private _IsInProcessSigning As Integer
      Private _EnvelopesSubStatusesBitSum As Integer
      Private _CertifiedBySigning As Integer
      Private _ParentFileIsLocked As Integer
      Private _HasAttachment As Integer
      ''' <summary>
      ''' These five publishing ordinals hold either a real column position or -1, depending on the
      ''' check in GetOrdinal.
      ''' </summary>
      Private _ExternalPublishFromYear As Integer
      Private _ExternalPublishToYear As Integer
      Private _EnableExternalPublishing As Integer
      Private _EnableInternalPublishing As Integer
      Private _EnableFirstAgendaPublishing As Integer
      Private _HasChildFolders As Integer

      ''' <summary>
      ''' Only stores the reader; AgendaCommiteePropertiesExists and all of the lookups run later,
      ''' in GetOrdinal.
      ''' </summary>
      Public Sub New(ByVal dataReader As Microsoft.Data.SqlClient.SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      ''' <summary>
      ''' Every column is required except the five publishing columns, which are resolved only when
      ''' the schema shows them. A result set without them is still accepted, while a missing
      ''' required column makes the lookup throw.
      ''' </summary>
      Protected Overrides Sub GetOrdinal()
        _Id = SQLDataReader.GetOrdinal("Id")
        _Name = SQLDataReader.GetOrdinal("Name")
        _NodeType = SQLDataReader.GetOrdinal("NodeType")
        _IsShortCut = SQLDataReader.GetOrdinal("IsShortCut")
        _CheckedOutTo = SQLDataReader.GetOrdinal("CheckedOutTo")
        _Extension = SQLDataReader.GetOrdinal("Extension")
        _IsOffline = SQLDataReader.GetOrdinal("IsOffline")
        _FileId = SQLDataReader.GetOrdinal("FileId")
        _OUId = SQLDataReader.GetOrdinal("OUId")
        _Number = SQLDataReader.GetOrdinal("Number")
        _TypeId = SQLDataReader.GetOrdinal("TypeId")
        _DisplayNamePattern = SQLDataReader.GetOrdinal("DisplayNamePattern")
        _FullOffline = SQLDataReader.GetOrdinal("FullOffline")
        _Status = SQLDataReader.GetOrdinal("Status")
        _Description = SQLDataReader.GetOrdinal("Description")
        _FileFileId = SQLDataReader.GetOrdinal("FileFileId")
        _FileTitle = SQLDataReader.GetOrdinal("FileTitle")
        _FileNumber = SQLDataReader.GetOrdinal("FileNumber")
        _FileSize = SQLDataReader.GetOrdinal("FileSize")
        _DocumentType = SQLDataReader.GetOrdinal("DocumentType")
        _PublishedBy = SQLDataReader.GetOrdinal("PublishedBy")
        _HasDocumentsOrDocumentShortCuts = SQLDataReader.GetOrdinal("HasDocumentsOrDocumentShortCuts")
        _HasChildNodes = SQLDataReader.GetOrdinal("HasChildNodes")
        _OutlookItemKind = SQLDataReader.GetOrdinal("OutlookItemKind")
        _ColumnView = SQLDataReader.GetOrdinal("ColumnView")
        _HasShortcut = SQLDataReader.GetOrdinal("HasShortcut")
        _HasWebPage = SQLDataReader.GetOrdinal("HasWebPage")
        _TreeNodeFont = SQLDataReader.GetOrdinal("TreeNodeFont")
        _PermissionRootRecordId = SQLDataReader.GetOrdinal("PermissionRootRecordId")
        _PermissionRootTableId = SQLDataReader.GetOrdinal("PermissionRootTableId")
        _PermissionsDisconnected = SQLDataReader.GetOrdinal("PermissionsDisconnected")
        _UserColumnView = SQLDataReader.GetOrdinal("UserColumnView")
        _SynchronizeSource = SQLDataReader.GetOrdinal("SynchronizeSource")
        _ParentFileRefNodeId = SQLDataReader.GetOrdinal("ParentFileRefNodeId")
        _ParentFileNodeType = SQLDataReader.GetOrdinal("ParentFileNodeType")
        _Link = SQLDataReader.GetOrdinal("Link")
        _LinkType = SQLDataReader.GetOrdinal("LinkType")
        _CustomIconId = SQLDataReader.GetOrdinal("CustomIconId")
        ' The lookup name is spelled "PACReferenceID", while LoadNodeByIdAndType uses
        ' "PACReferenceId". Both resolve against either spelling, because GetOrdinal falls back to
        ' a case-insensitive match.
        _PACReferenceId = SQLDataReader.GetOrdinal("PACReferenceID")
        _PublicAccess = SQLDataReader.GetOrdinal("PublicAccess")
        _MajorVersion = SQLDataReader.GetOrdinal("MajorVersion")
        _MinorVersion = SQLDataReader.GetOrdinal("MinorVersion")
        _HasNotes = SQLDataReader.GetOrdinal("HasNotes")
        _DocumentNumber = SQLDataReader.GetOrdinal("DocumentNumber")
        _PublicAccessStatus = SQLDataReader.GetOrdinal("PublicAccessStatus")
        _DocumentDirection = SQLDataReader.GetOrdinal("DocumentDirection")
        _HasAgendaFolder = SQLDataReader.GetOrdinal("HasAgendaFolder")
        ' The lower-case "useAsSource" also finds a column named UseAsSource through the same
        ' case-insensitive fallback.
        _UseAsSource = SQLDataReader.GetOrdinal("useAsSource")
        _Locked = SQLDataReader.GetOrdinal("Locked")
        _LastEditedBy = SQLDataReader.GetOrdinal("LastEditedBy")
        _LastEditedOn = SQLDataReader.GetOrdinal("LastEditedOn")
        _CreatedBy = SQLDataReader.GetOrdinal("CreatedBy")
        _CreatedOn = SQLDataReader.GetOrdinal("CreatedOn")
        _DocumentTypeId = SQLDataReader.GetOrdinal("DocumentTypeId")
        _Sorting = SQLDataReader.GetOrdinal("Sorting")
        _AutomaticDiscardingState = SQLDataReader.GetOrdinal("AutomaticDiscardingState")
        _IsInProcessSigning = SQLDataReader.GetOrdinal("IsInProcessSigning")
        _EnvelopesSubStatusesBitSum = SQLDataReader.GetOrdinal("EnvelopesSubStatusesBitSum")
        _CertifiedBySigning = SQLDataReader.GetOrdinal("CertifiedBySigning")
        _ParentFileIsLocked = SQLDataReader.GetOrdinal("ParentFileIsLocked")
        _HasAttachment = SQLDataReader.GetOrdinal("HasAttachment")
        ' The schema check runs before any optional lookup, because calling GetOrdinal for an
        ' absent column throws instead of returning a sentinel.
        If AgendaCommiteePropertiesExists Then
          _ExternalPublishFromYear = SQLDataReader.GetOrdinal("ExternalPublishFromYear")
          _ExternalPublishToYear = SQLDataReader.GetOrdinal("ExternalPublishToYear")
          _EnableExternalPublishing = SQLDataReader.GetOrdinal("EnableExternalPublishing")
          _EnableInternalPublishing = SQLDataReader.GetOrdinal("EnableInternalPublishing")
          _EnableFirstAgendaPublishing = SQLDataReader.GetOrdinal("EnableFirstAgendaPublishing")
        Else
          ' -1 is never a valid column ordinal, so it marks each of these five columns as missing
          ' from this result set. Code that reads these fields must test for -1 before using them
          ' as a position.
          _ExternalPublishFromYear = -1
          _ExternalPublishToYear = -1
          _EnableExternalPublishing = -1
          _EnableInternalPublishing = -1
          _EnableFirstAgendaPublishing = -1
        End If
        ' Resolved after the optional block and required in both branches, so it is looked up
        ' unconditionally.
        _HasChildFolders = SQLDataReader.GetOrdinal("HasChildFolders")
      End Sub

      ''' <summary>
      ''' Scans the reader's schema on every access instead of caching the answer. In this class it
      ''' is read once, from GetOrdinal.
      ''' </summary>
      Private ReadOnly Property AgendaCommiteePropertiesExists As Boolean
        Get
          Dim Columnexists As Boolean = False
          ' GetSchemaTable returns one DataRow per result column, and each row holds that column's
          ' metadata, such as its name, type and size.
          Dim dTable As System.Data.DataTable = SQLDataReader.GetSchemaTable()

          For Each r As System.Data.DataRow In dTable.Rows
            For Each c As System.Data.DataColumn In dTable.Columns
              ' Every cell of each schema row is compared, not only the column-name cell, so a
              ' match in any metadata field counts. The comparison is exact and case-sensitive, so
              ' "externalPublishFromYear" would not match.
              If r(c).ToString = "ExternalPublishFromYear" Then
                Columnexists = True
                Exit For
              End If
            Next
            ' Exits the row loop as soon as the inner loop has found a match, because Exit For
            ' only leaves the innermost loop.
            If Columnexists Then Exit For
          Next
          ' False when no schema row contains the name, and also when the schema has no rows at
          ' all.
          Return Columnexists
        End Get
      End Property

      Public ReadOnly Property Id As Integer
        Get
          Return GetInteger(_Id)
        End Get
      End Property
      Public ReadOnly Property Name As String
        Get
          Return GetString(_Name)
        End Get
      End Property
      Public ReadOnly Property NodeType As Integer
        Get
          Return GetInteger(_NodeType)
        End Get
      End Property
      ''' <summary>
      ''' Integer here, matching LoadNodeByIdAndType, while LoadTreeToNode and GetLevelOUPart read
      ''' IsShortCut as Boolean.
      ''' </summary>
      Public ReadOnly Property IsShortCut As Integer
        Get
          Return GetInteger(_IsShortCut)
        End Get
      End Property
      Public ReadOnly Property CheckedOutTo As Integer
        Get
          Return GetInteger(_CheckedOutTo)
        End Get
      End Property
      ''' <summary>
      ''' The last property in this class. It is read through the Extension ordinal, which
      ''' GetOrdinal resolves along with all the other required columns.
      ''' </summary>
      Public ReadOnly Property Extension As String
        Get
          Return GetString(_Extension)
        End Get
      End Property
    End Class
#End Region

  End Class
End Namespace

' Gives typed, read-only access to the rows of several stored-procedure results: Outlook searches
' by contact and by number, the Outlook add-in tree, phone type roots, template levels, task
' lists, task types, and the contact, document and file menu levels. Each nested reader inherits
' Provider.StoredProcedureWrapperBase and passes its SqlDataReader to the base constructor. Each
' reader overrides GetOrdinal to turn every column name into a position once, stored in an Integer
' field. Its properties then pass that position to the GartaNiaDB getter that matches their type,
' so ordinals must be resolved before any property is read. The classes are Private inside
' NodeBase, so only NodeBase code can create them.
Imports System.Text
Imports GartaNia.Fundamentals.Model.Branches
Imports GartaNia.Fundamentals.Model.Common
Imports GartaNia.Fundamentals.Model.Entities
Imports Microsoft.Data.SqlClient
Imports Newtonsoft.Json
Imports GartaNia.Fundamentals.Controller
Imports GartaNia.Fundamentals.Model.Providers.Cache
Imports GartaNia.Fundamentals.Model.Providers.Nodes

Namespace Model.Providers.Database

    Partial Public Class NodeBase
        Inherits GartaNia.Fundamentals.Model.Providers.Nodes.NodeBase
#Region "Stored Procedure Data Readers"

        Partial Private Class OutlookSearchByContactDR
            Inherits Provider.StoredProcedureWrapperBase


            ''' <summary>
            ''' Resolves the twenty columns this reader exposes to their positions in the result and
            ''' stores each one in the field of the same name. SqlDataReader.GetOrdinal throws
            ''' IndexOutOfRangeException when a name is absent. Renaming or dropping a column in the
            ''' result therefore fails here, before any property is read. The fields resolved before
            ''' the failing name keep their positions, and those after it stay at 0.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                ' The field receives a column index, not the Id value. Until this line runs, _Id
                ' holds the Integer default 0, and Id would read the first column of the row.
                _Id = GartaNiaDB.SQLDataReader.GetOrdinal("Id")
                _Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
                _NodeType = GartaNiaDB.SQLDataReader.GetOrdinal("NodeType")
                _Parent = GartaNiaDB.SQLDataReader.GetOrdinal("Parent")
                _ParentNodeType = GartaNiaDB.SQLDataReader.GetOrdinal("ParentNodeType")
                _FileId = GartaNiaDB.SQLDataReader.GetOrdinal("FileId")
                _FileStatusId = GartaNiaDB.SQLDataReader.GetOrdinal("FileStatusId")
                _IsImageFolder = GartaNiaDB.SQLDataReader.GetOrdinal("IsImageFolder")
                _ToolTip = GartaNiaDB.SQLDataReader.GetOrdinal("ToolTip")
                _IsRed = GartaNiaDB.SQLDataReader.GetOrdinal("IsRed")
                _NodeKind = GartaNiaDB.SQLDataReader.GetOrdinal("NodeKind")
                _LastUsed = GartaNiaDB.SQLDataReader.GetOrdinal("LastUsed")
                _Expanded = GartaNiaDB.SQLDataReader.GetOrdinal("Expanded")
                ' DisplayNamePattern is only looked up here. Nothing in this reader applies the
                ' pattern to Name or Number.
                _DisplayNamePattern = GartaNiaDB.SQLDataReader.GetOrdinal("DisplayNamePattern")
                _Number = GartaNiaDB.SQLDataReader.GetOrdinal("Number")
                _HasChildFilesOrFolders = GartaNiaDB.SQLDataReader.GetOrdinal("HasChildFilesOrFolders")
                _Locked = GartaNiaDB.SQLDataReader.GetOrdinal("Locked")
                _HasWebPage = GartaNiaDB.SQLDataReader.GetOrdinal("HasWebPage")
                _TreeNodeFont = GartaNiaDB.SQLDataReader.GetOrdinal("TreeNodeFont")
                ' ParentFileIsLocked has its own column, separate from Locked above. The two are
                ' never combined or compared inside this reader.
                _ParentFileIsLocked = GartaNiaDB.SQLDataReader.GetOrdinal("ParentFileIsLocked")
            End Sub

            ''' <summary>
            ''' Each getter passes the ordinal cached by GetOrdinal to GartaNiaDB rather than a
            ''' column name, so no name search happens per read.
            ''' </summary>
            Public ReadOnly Property Id As Integer
                Get
                    ' Each call reads the row again through GartaNiaDB. Nothing is cached in the
                    ' property, so two reads taken on different rows give different values.
                    Return GartaNiaDB.GetInteger(_Id)
                End Get
            End Property

            Public ReadOnly Property Name As String
                Get
                    Return GartaNiaDB.GetString(_Name)
                End Get
            End Property

            Public ReadOnly Property NodeType As Integer
                Get
                    Return GartaNiaDB.GetInteger(_NodeType)
                End Get
            End Property

            Public ReadOnly Property Parent As Integer
                Get
                    Return GartaNiaDB.GetInteger(_Parent)
                End Get
            End Property

            Public ReadOnly Property ParentNodeType As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ParentNodeType)
                End Get
            End Property

            Public ReadOnly Property FileId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_FileId)
                End Get
            End Property

            Public ReadOnly Property FileStatusId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_FileStatusId)
                End Get
            End Property

            ''' <summary>
            ''' Unlike the Boolean flags of this reader, this flag is read with GetInteger, so
            ''' callers get a number and must compare it themselves. Changing it to Boolean would
            ''' change the property's type for every caller.
            ''' </summary>
            Public ReadOnly Property IsImageFolder As Integer
                Get
                    Return GartaNiaDB.GetInteger(_IsImageFolder)
                End Get
            End Property

            Public ReadOnly Property ToolTip As String
                Get
                    Return GartaNiaDB.GetString(_ToolTip)
                End Get
            End Property

            ''' <summary>
            ''' IsRed goes through GetBoolean, while IsImageFolder above uses GetInteger. When a
            ''' column changes, its getter has to change with the property type.
            ''' </summary>
            Public ReadOnly Property IsRed As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_IsRed)
                End Get
            End Property

            Public ReadOnly Property NodeKind As Integer
                Get
                    Return GartaNiaDB.GetInteger(_NodeKind)
                End Get
            End Property

            ''' <summary>
            ''' A Visual Basic Date is System.DateTime, so the value keeps its time of day as well
            ''' as the calendar day.
            ''' </summary>
            Public ReadOnly Property LastUsed As Date
                Get
                    Return GartaNiaDB.GetDateTime(_LastUsed)
                End Get
            End Property

            Public ReadOnly Property Expanded As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_Expanded)
                End Get
            End Property

            Public ReadOnly Property DisplayNamePattern As String
                Get
                    Return GartaNiaDB.GetString(_DisplayNamePattern)
                End Get
            End Property

            ''' <summary>
            ''' Number is a String, not a numeric type. A value such as "007" therefore keeps its
            ''' leading zeros instead of becoming 7.
            ''' </summary>
            Public ReadOnly Property Number As String
                Get
                    Return GartaNiaDB.GetString(_Number)
                End Get
            End Property

            ''' <summary>
            ''' This single flag covers both files and folders. The by-number reader below adds
            ''' separate flags for documents and document shortcuts.
            ''' </summary>
            Public ReadOnly Property HasChildFilesOrFolders As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_HasChildFilesOrFolders)
                End Get
            End Property

            Public ReadOnly Property Locked As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_Locked)
                End Get
            End Property

            Public ReadOnly Property HasWebPage As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_HasWebPage)
                End Get
            End Property

            ''' <summary>
            ''' TreeNodeFont comes back as raw text. This reader does not parse it into a font.
            ''' </summary>
            Public ReadOnly Property TreeNodeFont As String
                Get
                    Return GartaNiaDB.GetString(_TreeNodeFont)
                End Get
            End Property

            Public ReadOnly Property ParentFileIsLocked As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_ParentFileIsLocked)
                End Get
            End Property

        End Class

        ''' <summary>
        ''' Row reader for the search-by-number result. It carries all twenty columns of the contact
        ''' search plus thirteen more: Description, IsOffline, OfflineState, the two child-document
        ''' flags, RealNodeType, RealParentId, the three permission columns, PACReferenceId, TypeId
        ''' and AgendaItemId.
        ''' </summary>
        Private Class OutlookSearchByNumberDR
            Inherits Provider.StoredProcedureWrapperBase

            ''' <summary>
            ''' Every field holds a column ordinal, which is why _Name, _LastUsed and _Description
            ''' are Integer while their properties return String and Date. Each field stays 0 until
            ''' GetOrdinal assigns it.
            ''' </summary>
            Private _Id As Integer
            Private _Name As Integer
            Private _NodeType As Integer
            Private _Parent As Integer
            Private _ParentNodeType As Integer
            Private _Locked As Integer
            Private _FileId As Integer
            Private _FileStatusId As Integer
            Private _IsImageFolder As Integer
            Private _ToolTip As Integer
            Private _IsRed As Integer
            Private _NodeKind As Integer
            Private _LastUsed As Integer
            Private _Expanded As Integer
            Private _DisplayNamePattern As Integer
            Private _Number As Integer
            Private _Description As Integer
            Private _IsOffline As Integer
            Private _OfflineState As Integer
            Private _HasChildDocumentShortCuts As Integer
            Private _HasChildDocuments As Integer
            Private _HasChildFilesOrFolders As Integer
            Private _HasWebPage As Integer
            Private _RealNodeType As Integer
            Private _RealParentId As Integer
            Private _TreeNodeFont As Integer
            Private _PermissionRootRecordId As Integer
            Private _PermissionRootTableId As Integer
            Private _PermissionsDisconnected As Integer
            Private _PACReferenceId As Integer
            Private _TypeId As Integer
            Private _ParentFileIsLocked As Integer
            Private _AgendaItemId As Integer


            ''' <summary>
            ''' The reader goes only to the base constructor. This class keeps no reference of its
            ''' own to it.
            ''' </summary>
            Public Sub New(ByVal dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            ''' <summary>
            ''' Each lookup is by name, so the order of these lines does not have to follow the
            ''' column order of the result. ParentFileIsLocked is resolved before TypeId although
            ''' TypeId's field is declared first, and this has no effect. A new column needs three
            ''' things: a field, a line here and a getter. If the line here is missing, the getter
            ''' reads column 0.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _Id = GartaNiaDB.SQLDataReader.GetOrdinal("Id")
                _Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
                _NodeType = GartaNiaDB.SQLDataReader.GetOrdinal("NodeType")
                _Parent = GartaNiaDB.SQLDataReader.GetOrdinal("Parent")
                _ParentNodeType = GartaNiaDB.SQLDataReader.GetOrdinal("ParentNodeType")
                ' Here Locked is resolved sixth, while the contact reader resolves it near the
                ' end. The two results may order their columns differently, and the name lookup
                ' absorbs the difference.
                _Locked = GartaNiaDB.SQLDataReader.GetOrdinal("Locked")
                _FileId = GartaNiaDB.SQLDataReader.GetOrdinal("FileId")
                _FileStatusId = GartaNiaDB.SQLDataReader.GetOrdinal("FileStatusId")
                _IsImageFolder = GartaNiaDB.SQLDataReader.GetOrdinal("IsImageFolder")
                _ToolTip = GartaNiaDB.SQLDataReader.GetOrdinal("ToolTip")
                _IsRed = GartaNiaDB.SQLDataReader.GetOrdinal("IsRed")
                _NodeKind = GartaNiaDB.SQLDataReader.GetOrdinal("NodeKind")
                _LastUsed = GartaNiaDB.SQLDataReader.GetOrdinal("LastUsed")
                _Expanded = GartaNiaDB.SQLDataReader.GetOrdinal("Expanded")
                _DisplayNamePattern = GartaNiaDB.SQLDataReader.GetOrdinal("DisplayNamePattern")
                _Number = GartaNiaDB.SQLDataReader.GetOrdinal("Number")
                ' Of the three node readers in this file, only this one exposes Description.
                _Description = GartaNiaDB.SQLDataReader.GetOrdinal("Description")
                _IsOffline = GartaNiaDB.SQLDataReader.GetOrdinal("IsOffline")
                _OfflineState = GartaNiaDB.SQLDataReader.GetOrdinal("OfflineState")
                _HasChildDocumentShortCuts = GartaNiaDB.SQLDataReader.GetOrdinal("HasChildDocumentShortCuts")
                _HasChildDocuments = GartaNiaDB.SQLDataReader.GetOrdinal("HasChildDocuments")
                _HasChildFilesOrFolders = GartaNiaDB.SQLDataReader.GetOrdinal("HasChildFilesOrFolders")
                _HasWebPage = GartaNiaDB.SQLDataReader.GetOrdinal("HasWebPage")
                _RealNodeType = GartaNiaDB.SQLDataReader.GetOrdinal("RealNodeType")
                _RealParentId = GartaNiaDB.SQLDataReader.GetOrdinal("RealParentId")
                _TreeNodeFont = GartaNiaDB.SQLDataReader.GetOrdinal("TreeNodeFont")
                _PermissionRootRecordId = GartaNiaDB.SQLDataReader.GetOrdinal("PermissionRootRecordId")
                _PermissionRootTableId = GartaNiaDB.SQLDataReader.GetOrdinal("PermissionRootTableId")
                _PermissionsDisconnected = GartaNiaDB.SQLDataReader.GetOrdinal("PermissionsDisconnected")
                _PACReferenceId = GartaNiaDB.SQLDataReader.GetOrdinal("PACReferenceId")
                _ParentFileIsLocked = GartaNiaDB.SQLDataReader.GetOrdinal("ParentFileIsLocked")
                _TypeId = GartaNiaDB.SQLDataReader.GetOrdinal("TypeId")
                ' AgendaItemId is read by no other reader in this file. If the procedure behind
                ' this reader stops returning it, this line throws for the whole result.
                _AgendaItemId = GartaNiaDB.SQLDataReader.GetOrdinal("AgendaItemId")

            End Sub

            ''' <summary>
            ''' The getters of this reader follow one pattern: the cached ordinal goes to the
            ''' GartaNiaDB getter that matches the property's type.
            ''' </summary>
            Public ReadOnly Property Id As Integer
                Get
                    Return GartaNiaDB.GetInteger(_Id)
                End Get
            End Property

            Public ReadOnly Property Name As String
                Get
                    Return GartaNiaDB.GetString(_Name)
                End Get
            End Property

            Public ReadOnly Property NodeType As Integer
                Get
                    Return GartaNiaDB.GetInteger(_NodeType)
                End Get
            End Property

            Public ReadOnly Property Parent As Integer
                Get
                    Return GartaNiaDB.GetInteger(_Parent)
                End Get
            End Property

            Public ReadOnly Property ParentNodeType As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ParentNodeType)
                End Get
            End Property

            Public ReadOnly Property Locked As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_Locked)
                End Get
            End Property

            Public ReadOnly Property FileId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_FileId)
                End Get
            End Property

            Public ReadOnly Property FileStatusId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_FileStatusId)
                End Get
            End Property

            ''' <summary>
            ''' As in the contact reader, this flag is read as an Integer rather than a Boolean.
            ''' </summary>
            Public ReadOnly Property IsImageFolder As Integer
                Get
                    Return GartaNiaDB.GetInteger(_IsImageFolder)
                End Get
            End Property

            Public ReadOnly Property ToolTip As String
                Get
                    Return GartaNiaDB.GetString(_ToolTip)
                End Get
            End Property

            Public ReadOnly Property IsRed As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_IsRed)
                End Get
            End Property

            Public ReadOnly Property NodeKind As Integer
                Get
                    Return GartaNiaDB.GetInteger(_NodeKind)
                End Get
            End Property

            Public ReadOnly Property LastUsed As Date
                Get
                    Return GartaNiaDB.GetDateTime(_LastUsed)
                End Get
            End Property

            Public ReadOnly Property Expanded As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_Expanded)
                End Get
            End Property

            Public ReadOnly Property DisplayNamePattern As String
                Get
                    Return GartaNiaDB.GetString(_DisplayNamePattern)
                End Get
            End Property

            ''' <summary>
            ''' Number is read as text here too, matching the contact reader. Code that treats rows
            ''' of both readers alike gets the same type.
            ''' </summary>
            Public ReadOnly Property Number As String
                Get
                    Return GartaNiaDB.GetString(_Number)
                End Get
            End Property

            Public ReadOnly Property Description As String
                Get
                    Return GartaNiaDB.GetString(_Description)
                End Get
            End Property

            ''' <summary>
            ''' IsOffline is a Boolean. The OfflineState below is a separate Integer column.
            ''' </summary>
            Public ReadOnly Property IsOffline As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_IsOffline)
                End Get
            End Property

            ''' <summary>
            ''' OfflineState is read independently of IsOffline. Nothing here checks that the two
            ''' agree, so callers must decide which one to trust.
            ''' </summary>
            Public ReadOnly Property OfflineState As Integer
                Get
                    Return GartaNiaDB.GetInteger(_OfflineState)
                End Get
            End Property

            ''' <summary>
            ''' Document shortcuts and documents come from two separate columns here. The add-in
            ''' tree reader merges them into one HasDocumentsOrDocumentShortCuts flag.
            ''' </summary>
            Public ReadOnly Property HasChildDocumentShortCuts As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_HasChildDocumentShortCuts)
                End Get
            End Property

            Public ReadOnly Property HasChildDocuments As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_HasChildDocuments)
                End Get
            End Property

            Public ReadOnly Property HasChildFilesOrFolders As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_HasChildFilesOrFolders)
                End Get
            End Property

            Public ReadOnly Property HasWebPage As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_HasWebPage)
                End Get
            End Property

            ''' <summary>
            ''' RealNodeType comes from its own column and can differ from NodeType. This reader
            ''' does not relate the two.
            ''' </summary>
            Public ReadOnly Property RealNodeType As Integer
                Get
                    Return GartaNiaDB.GetInteger(_RealNodeType)
                End Get
            End Property

            ''' <summary>
            ''' RealParentId is read beside Parent without any comparison. Choosing between them is
            ''' left to the code that consumes the row.
            ''' </summary>
            Public ReadOnly Property RealParentId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_RealParentId)
                End Get
            End Property

            Public ReadOnly Property TreeNodeFont As String
                Get
                    Return GartaNiaDB.GetString(_TreeNodeFont)
                End Get
            End Property

            ''' <summary>
            ''' PermissionRootRecordId, PermissionRootTableId and PermissionsDisconnected are three
            ''' independent columns. This class returns them as read and does not combine them.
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
            ''' PACReferenceId is an Integer id passed through unchanged. What it refers to is not
            ''' resolved here.
            ''' </summary>
            Public ReadOnly Property PACReferenceId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_PACReferenceId)
                End Get
            End Property

            Public ReadOnly Property TypeId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_TypeId)
                End Get
            End Property

            Public ReadOnly Property ParentFileIsLocked As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_ParentFileIsLocked)
                End Get
            End Property

            ''' <summary>
            ''' AgendaItemId is the last column resolved in GetOrdinal. Its getter works like the
            ''' others and depends only on that lookup having run.
            ''' </summary>
            Public ReadOnly Property AgendaItemId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_AgendaItemId)
                End Get
            End Property

        End Class

        ''' <summary>
        ''' Row reader for the Outlook add-in tree. It shares most columns with the search readers
        ''' but folds documents and shortcuts into one HasDocumentsOrDocumentShortCuts flag. It adds
        ''' RealParentNodeType and IsOutlookDestinationFolder. It has no Description, offline,
        ''' RealNodeType, ParentFileIsLocked or AgendaItemId column.
        ''' </summary>
        Private Class GetOutlookAddinTree
            Inherits Provider.StoredProcedureWrapperBase

            ''' <summary>
            ''' Twenty-eight ordinal fields, one per column read in GetOrdinal. Each one starts at
            ''' 0.
            ''' </summary>
            Private _Id As Integer
            Private _Name As Integer
            Private _NodeType As Integer
            Private _Parent As Integer
            Private _ParentNodeType As Integer
            Private _FileId As Integer
            Private _FileStatusId As Integer
            Private _IsImageFolder As Integer
            Private _ToolTip As Integer
            Private _IsRed As Integer
            Private _NodeKind As Integer
            Private _LastUsed As Integer
            Private _Expanded As Integer
            Private _DisplayNamePattern As Integer
            Private _Number As Integer
            Private _HasChildFilesOrFolders As Integer
            Private _HasDocumentsOrDocumentShortCuts As Integer
            Private _TypeId As Integer
            Private _HasWebPage As Integer
            Private _TreeNodeFont As Integer
            Private _RealParentId As Integer
            Private _RealParentNodeType As Integer
            Private _IsOutlookDestinationFolder As Integer
            Private _PACReferenceId As Integer
            Private _Locked As Integer
            Private _PermissionRootRecordId As Integer
            Private _PermissionRootTableId As Integer
            Private _PermissionsDisconnected As Integer

            ''' <summary>
            ''' The SqlDataReader goes only to the base constructor. Every getter below reaches the
            ''' data through GartaNiaDB.
            ''' </summary>
            Public Sub New(ByVal dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            ''' <summary>
            ''' All twenty-eight lookups run in one pass. If the result lacks any of these names,
            ''' GetOrdinal throws, and the fields after that name are never assigned.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _Id = GartaNiaDB.SQLDataReader.GetOrdinal("Id")
                _Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
                _NodeType = GartaNiaDB.SQLDataReader.GetOrdinal("NodeType")
                _Parent = GartaNiaDB.SQLDataReader.GetOrdinal("Parent")
                _ParentNodeType = GartaNiaDB.SQLDataReader.GetOrdinal("ParentNodeType")
                _Locked = GartaNiaDB.SQLDataReader.GetOrdinal("Locked")
                _FileId = GartaNiaDB.SQLDataReader.GetOrdinal("FileId")
                _FileStatusId = GartaNiaDB.SQLDataReader.GetOrdinal("FileStatusId")
                _IsImageFolder = GartaNiaDB.SQLDataReader.GetOrdinal("IsImageFolder")
                _ToolTip = GartaNiaDB.SQLDataReader.GetOrdinal("ToolTip")
                _IsRed = GartaNiaDB.SQLDataReader.GetOrdinal("IsRed")
                _NodeKind = GartaNiaDB.SQLDataReader.GetOrdinal("NodeKind")
                _LastUsed = GartaNiaDB.SQLDataReader.GetOrdinal("LastUsed")
                _Expanded = GartaNiaDB.SQLDataReader.GetOrdinal("Expanded")
                _DisplayNamePattern = GartaNiaDB.SQLDataReader.GetOrdinal("DisplayNamePattern")
                _Number = GartaNiaDB.SQLDataReader.GetOrdinal("Number")
                _HasChildFilesOrFolders = GartaNiaDB.SQLDataReader.GetOrdinal("HasChildFilesOrFolders")
                ' One lookup stands for both documents and document shortcuts, matching the merged
                ' flag exposed below.
                _HasDocumentsOrDocumentShortCuts = GartaNiaDB.SQLDataReader.GetOrdinal("HasDocumentsOrDocumentShortCuts")
                _TypeId = GartaNiaDB.SQLDataReader.GetOrdinal("TypeId")
                _HasWebPage = GartaNiaDB.SQLDataReader.GetOrdinal("HasWebPage")
                _TreeNodeFont = GartaNiaDB.SQLDataReader.GetOrdinal("TreeNodeFont")
                _RealParentId = GartaNiaDB.SQLDataReader.GetOrdinal("RealParentId")
                ' RealParentNodeType pairs with RealParentId on the line above. This reader alone
                ' resolves it.
                _RealParentNodeType = GartaNiaDB.SQLDataReader.GetOrdinal("RealParentNodeType")
                ' IsOutlookDestinationFolder is resolved only in this reader of the file.
                _IsOutlookDestinationFolder = GartaNiaDB.SQLDataReader.GetOrdinal("IsOutlookDestinationFolder")
                _PACReferenceId = GartaNiaDB.SQLDataReader.GetOrdinal("PACReferenceId")
                _PermissionRootRecordId = GartaNiaDB.SQLDataReader.GetOrdinal("PermissionRootRecordId")
                _PermissionRootTableId = GartaNiaDB.SQLDataReader.GetOrdinal("PermissionRootTableId")
                _PermissionsDisconnected = GartaNiaDB.SQLDataReader.GetOrdinal("PermissionsDisconnected")
            End Sub

            Public ReadOnly Property Id As Integer
                Get
                    Return GartaNiaDB.GetInteger(_Id)
                End Get
            End Property

            Public ReadOnly Property Name As String
                Get
                    Return GartaNiaDB.GetString(_Name)
                End Get
            End Property

            Public ReadOnly Property NodeType As Integer
                Get
                    Return GartaNiaDB.GetInteger(_NodeType)
                End Get
            End Property

            Public ReadOnly Property Parent As Integer
                Get
                    Return GartaNiaDB.GetInteger(_Parent)
                End Get
            End Property

            Public ReadOnly Property ParentNodeType As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ParentNodeType)
                End Get
            End Property

            Public ReadOnly Property Locked As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_Locked)
                End Get
            End Property

            Public ReadOnly Property FileId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_FileId)
                End Get
            End Property

            Public ReadOnly Property FileStatusId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_FileStatusId)
                End Get
            End Property

            ''' <summary>
            ''' Read as an Integer, as in both search readers.
            ''' </summary>
            Public ReadOnly Property IsImageFolder As Integer
                Get
                    Return GartaNiaDB.GetInteger(_IsImageFolder)
                End Get
            End Property

            Public ReadOnly Property ToolTip As String
                Get
                    Return GartaNiaDB.GetString(_ToolTip)
                End Get
            End Property

            Public ReadOnly Property IsRed As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_IsRed)
                End Get
            End Property

            Public ReadOnly Property NodeKind As Integer
                Get
                    Return GartaNiaDB.GetInteger(_NodeKind)
                End Get
            End Property

            ''' <summary>
            ''' LastUsed comes back as a full DateTime, as in the search readers.
            ''' </summary>
            Public ReadOnly Property LastUsed As Date
                Get
                    Return GartaNiaDB.GetDateTime(_LastUsed)
                End Get
            End Property

            Public ReadOnly Property Expanded As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_Expanded)
                End Get
            End Property

            Public ReadOnly Property DisplayNamePattern As String
                Get
                    Return GartaNiaDB.GetString(_DisplayNamePattern)
                End Get
            End Property

            Public ReadOnly Property Number As String
                Get
                    Return GartaNiaDB.GetString(_Number)
                End Get
            End Property

            Public ReadOnly Property HasChildFilesOrFolders As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_HasChildFilesOrFolders)
                End Get
            End Property

            ''' <summary>
            ''' A single Boolean covers both documents and document shortcuts. Callers of this
            ''' reader cannot tell which of the two exists.
            ''' </summary>
            Public ReadOnly Property HasDocumentsOrDocumentShortCuts As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_HasDocumentsOrDocumentShortCuts)
                End Get
            End Property

            Public ReadOnly Property TypeId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_TypeId)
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
            ''' RealParentId is returned separately from Parent. Which one a tree node hangs under
            ''' is decided by the caller.
            ''' </summary>
            Public ReadOnly Property RealParentId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_RealParentId)
                End Get
            End Property

            Public ReadOnly Property RealParentNodeType As Integer
                Get
                    Return GartaNiaDB.GetInteger(_RealParentNodeType)
                End Get
            End Property

            ''' <summary>
            ''' True or false as GartaNiaDB reads the column. No other reader in this file exposes
            ''' this flag.
            ''' </summary>
            Public ReadOnly Property IsOutlookDestinationFolder As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_IsOutlookDestinationFolder)
                End Get
            End Property

            Public ReadOnly Property PACReferenceId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_PACReferenceId)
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

            ''' <summary>
            ''' The permission trio is read here with the same getters as in the by-number reader.
            ''' Code that handles both readers gets matching types.
            ''' </summary>
            Public ReadOnly Property PermissionsDisconnected As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_PermissionsDisconnected)
                End Get
            End Property

        End Class

        ''' <summary>
        ''' Row reader for phone type roots. Each row carries a type id, a name, an OutlookType
        ''' number, three visibility flags for company, person and user, and a Locked flag. It has
        ''' no node or tree columns.
        ''' </summary>
        Private Class GetPhoneTypeRoots
            Inherits Provider.StoredProcedureWrapperBase

            Private _TypeId As Integer
            Private _Name As Integer
            Private _OutlookType As Integer
            Private _ShowOnCompany As Integer
            Private _ShowOnPerson As Integer
            Private _ShowOnUser As Integer
            Private _Locked As Integer

            Public Sub New(ByVal dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            ''' <summary>
            ''' Seven lookups, one per field. A missing name throws IndexOutOfRangeException from
            ''' SqlDataReader.GetOrdinal.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _TypeId = GartaNiaDB.SQLDataReader.GetOrdinal("TypeId")
                _Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
                _OutlookType = GartaNiaDB.SQLDataReader.GetOrdinal("OutlookType")
                _ShowOnCompany = GartaNiaDB.SQLDataReader.GetOrdinal("ShowOnCompany")
                _ShowOnPerson = GartaNiaDB.SQLDataReader.GetOrdinal("ShowOnPerson")
                _ShowOnUser = GartaNiaDB.SQLDataReader.GetOrdinal("ShowOnUser")
                _Locked = GartaNiaDB.SQLDataReader.GetOrdinal("Locked")
            End Sub

            Public ReadOnly Property TypeId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_TypeId)
                End Get
            End Property

            Public ReadOnly Property Name As String
                Get
                    Return GartaNiaDB.GetString(_Name)
                End Get
            End Property

            ''' <summary>
            ''' OutlookType is returned as a plain Integer. Any mapping of its values happens
            ''' outside this reader.
            ''' </summary>
            Public ReadOnly Property OutlookType As Integer
                Get
                    Return GartaNiaDB.GetInteger(_OutlookType)
                End Get
            End Property

            ''' <summary>
            ''' ShowOnCompany, ShowOnPerson and ShowOnUser come from separate columns. This reader
            ''' ties none of them to another.
            ''' </summary>
            Public ReadOnly Property ShowOnCompany As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_ShowOnCompany)
                End Get
            End Property

            Public ReadOnly Property ShowOnPerson As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_ShowOnPerson)
                End Get
            End Property

            Public ReadOnly Property ShowOnUser As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_ShowOnUser)
                End Get
            End Property

            ''' <summary>
            ''' Locked is read with GetBoolean, like the Locked flag of the node readers.
            ''' </summary>
            Public ReadOnly Property Locked As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_Locked)
                End Get
            End Property

        End Class

        ''' <summary>
        ''' Row reader that exposes only Id, Name and NodeType. These are three of the eighteen
        ''' columns Template_GetLevelOU reads further down.
        ''' </summary>
        Private Class SelectTemplate_GetLevelOU
            Inherits Provider.StoredProcedureWrapperBase

            Private _Id As Integer
            Private _Name As Integer
            Private _NodeType As Integer

            Public Sub New(ByVal dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            ''' <summary>
            ''' With only three columns, any extra column in the result is ignored, because only
            ''' these names are looked up.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _Id = GartaNiaDB.SQLDataReader.GetOrdinal("Id")
                _Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
                _NodeType = GartaNiaDB.SQLDataReader.GetOrdinal("NodeType")
            End Sub

            Public ReadOnly Property Id As Integer
                Get
                    Return GartaNiaDB.GetInteger(_Id)
                End Get
            End Property

            Public ReadOnly Property Name As String
                Get
                    Return GartaNiaDB.GetString(_Name)
                End Get
            End Property

            Public ReadOnly Property NodeType As Integer
                Get
                    Return GartaNiaDB.GetInteger(_NodeType)
                End Get
            End Property

        End Class

        ''' <summary>
        ''' Row reader for task lists: an id, a name and a DesignId. TaskTypeLoadAll below has the
        ''' same shape, but its id column is named TaskTypeId. Since lookups go by name, one class
        ''' cannot serve both results.
        ''' </summary>
        Private Class TaskListLoadAll
            Inherits Provider.StoredProcedureWrapperBase

            Private _TaskListId As Integer
            Private _Name As Integer
            Private _DesignId As Integer

            Public Sub New(ByVal dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            ''' <summary>
            ''' The id column is looked up as TaskListId. A result that names it differently fails
            ''' here.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _TaskListId = GartaNiaDB.SQLDataReader.GetOrdinal("TaskListId")
                _Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
                _DesignId = GartaNiaDB.SQLDataReader.GetOrdinal("DesignId")
            End Sub

            Public ReadOnly Property TaskListId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_TaskListId)
                End Get
            End Property

            Public ReadOnly Property Name As String
                Get
                    Return GartaNiaDB.GetString(_Name)
                End Get
            End Property

            Public ReadOnly Property DesignId As Integer
                Get
                    ' DesignId is returned as an Integer id. Nothing here resolves it further.
                    Return GartaNiaDB.GetInteger(_DesignId)
                End Get
            End Property

        End Class

        ''' <summary>
        ''' Row reader for task types. It mirrors TaskListLoadAll except that the id column is
        ''' TaskTypeId.
        ''' </summary>
        Private Class TaskTypeLoadAll
            Inherits Provider.StoredProcedureWrapperBase

            Private _TaskTypeId As Integer
            Private _Name As Integer
            Private _DesignId As Integer

            Public Sub New(ByVal dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            ''' <summary>
            ''' The lookup names here must match the task-type result exactly. Only TaskTypeId
            ''' differs from the task-list reader.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _TaskTypeId = GartaNiaDB.SQLDataReader.GetOrdinal("TaskTypeId")
                _Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
                _DesignId = GartaNiaDB.SQLDataReader.GetOrdinal("DesignId")
            End Sub

            Public ReadOnly Property TaskTypeId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_TaskTypeId)
                End Get
            End Property

            Public ReadOnly Property Name As String
                Get
                    Return GartaNiaDB.GetString(_Name)
                End Get
            End Property

            Public ReadOnly Property DesignId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_DesignId)
                End Get
            End Property

        End Class

        ''' <summary>
        ''' Row reader for template level rows with eighteen columns. Besides the node id, name and
        ''' type, it carries file data such as Extension, CheckedOutTo, FileId, FileSize, Status,
        ''' the offline flags, OUId and ParentFileIsLocked.
        ''' </summary>
        Private Class Template_GetLevelOU
            Inherits Provider.StoredProcedureWrapperBase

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
            Private _FileSize As Integer
            Private _HasWebPage As Integer
            Private _ParentFileIsLocked As Integer
            ''' <summary>
            ''' GetOrdinal is written before the constructor here, but declaration order has no
            ''' effect. The method still has to run before any property is read, or every field is
            ''' 0.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _Id = GartaNiaDB.SQLDataReader.GetOrdinal("Id")
                _Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
                _NodeType = GartaNiaDB.SQLDataReader.GetOrdinal("NodeType")
                _IsShortCut = GartaNiaDB.SQLDataReader.GetOrdinal("IsShortCut")
                _CheckedOutTo = GartaNiaDB.SQLDataReader.GetOrdinal("CheckedOutTo")
                _Extension = GartaNiaDB.SQLDataReader.GetOrdinal("Extension")
                _IsOffline = GartaNiaDB.SQLDataReader.GetOrdinal("IsOffline")
                _FileId = GartaNiaDB.SQLDataReader.GetOrdinal("FileId")
                _OUId = GartaNiaDB.SQLDataReader.GetOrdinal("OUId")
                _Number = GartaNiaDB.SQLDataReader.GetOrdinal("Number")
                _TypeId = GartaNiaDB.SQLDataReader.GetOrdinal("TypeId")
                _DisplayNamePattern = GartaNiaDB.SQLDataReader.GetOrdinal("DisplayNamePattern")
                _FullOffline = GartaNiaDB.SQLDataReader.GetOrdinal("FullOffline")
                _Status = GartaNiaDB.SQLDataReader.GetOrdinal("Status")
                _Description = GartaNiaDB.SQLDataReader.GetOrdinal("Description")
                ' FileSize is resolved like the other columns. Its getter below is the only one in
                ' this file that reads a Long.
                _FileSize = GartaNiaDB.SQLDataReader.GetOrdinal("FileSize")
                _HasWebPage = GartaNiaDB.SQLDataReader.GetOrdinal("HasWebPage")
                _ParentFileIsLocked = GartaNiaDB.SQLDataReader.GetOrdinal("ParentFileIsLocked")
            End Sub
            ''' <summary>
            ''' Passes the reader to the base class, like every reader in this file.
            ''' </summary>
            Public Sub New(ByVal dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub
            Public ReadOnly Property Id As Integer
                Get
                    Return GartaNiaDB.GetInteger(_Id)
                End Get
            End Property
            Public ReadOnly Property Name As String
                Get
                    Return GartaNiaDB.GetString(_Name)
                End Get
            End Property
            Public ReadOnly Property NodeType As Integer
                Get
                    Return GartaNiaDB.GetInteger(_NodeType)
                End Get
            End Property
            ''' <summary>
            ''' IsShortCut is read as an Integer, not a Boolean, so callers receive the raw number.
            ''' </summary>
            Public ReadOnly Property IsShortCut As Integer
                Get
                    Return GartaNiaDB.GetInteger(_IsShortCut)
                End Get
            End Property
            ''' <summary>
            ''' CheckedOutTo is an Integer id rather than a name. Resolving it is left to callers.
            ''' </summary>
            Public ReadOnly Property CheckedOutTo As Integer
                Get
                    Return GartaNiaDB.GetInteger(_CheckedOutTo)
                End Get
            End Property
            Public ReadOnly Property Extension As String
                Get
                    Return GartaNiaDB.GetString(_Extension)
                End Get
            End Property
            ''' <summary>
            ''' IsOffline is a Boolean here, while FullOffline below is an Integer. They are
            ''' separate columns and are not checked against each other.
            ''' </summary>
            Public ReadOnly Property IsOffline As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_IsOffline)
                End Get
            End Property
            Public ReadOnly Property FileId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_FileId)
                End Get
            End Property
            Public ReadOnly Property OUId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_OUId)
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
            Public ReadOnly Property DisplayNamePattern As String
                Get
                    Return GartaNiaDB.GetString(_DisplayNamePattern)
                End Get
            End Property
            ''' <summary>
            ''' FullOffline is read with GetInteger. Treating it as a flag is up to the caller.
            ''' </summary>
            Public ReadOnly Property FullOffline As Integer
                Get
                    Return GartaNiaDB.GetInteger(_FullOffline)
                End Get
            End Property
            ''' <summary>
            ''' Status is returned as a raw Integer. What each value means is not decided here.
            ''' </summary>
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
            ''' <summary>
            ''' GetLong keeps sizes above Integer.MaxValue. For example, a 3,000,000,000-byte file
            ''' exceeds 2,147,483,647 and would not fit in the Integer used by the other ids.
            ''' </summary>
            Public ReadOnly Property FileSize As Long
                Get
                    Return GartaNiaDB.GetLong(_FileSize)
                End Get
            End Property
            Public ReadOnly Property HasWebPage As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_HasWebPage)
                End Get
            End Property
            ''' <summary>
            ''' ParentFileIsLocked appears here as in the two search readers and is read with the
            ''' same getter.
            ''' </summary>
            Public ReadOnly Property ParentFileIsLocked As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_ParentFileIsLocked)
                End Get
            End Property
        End Class

        ''' <summary>
        ''' Row reader for one level of the contact menu tree, with MenuId, Title and Type.
        ''' DocumentMenuNodeTreeLevel and FileMenuNodeTreeLevel below look up the same three names
        ''' in the same way, so the three classes differ only in name.
        ''' </summary>
        Private Class ContactMenuNodeTreeLevel
            Inherits Provider.StoredProcedureWrapperBase

            Private _MenuId As Integer
            Private _Title As Integer
            Private _Type As Integer
            ''' <summary>
            ''' All three menu readers resolve MenuId, Title and Type. Renaming a column in one
            ''' result means changing only the matching class.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _MenuId = GartaNiaDB.SQLDataReader.GetOrdinal("MenuId")
                _Title = GartaNiaDB.SQLDataReader.GetOrdinal("Title")
                _Type = GartaNiaDB.SQLDataReader.GetOrdinal("Type")
            End Sub
            Public Sub New(ByVal dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub
            Public ReadOnly Property MenuId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_MenuId)
                End Get
            End Property
            Public ReadOnly Property Title As String
                Get
                    Return GartaNiaDB.GetString(_Title)
                End Get
            End Property
            ''' <summary>
            ''' Type is returned as a raw Integer. What kind of menu entry each value marks is
            ''' decided by the code that reads the row.
            ''' </summary>
            Public ReadOnly Property Type As Integer
                Get
                    Return GartaNiaDB.GetInteger(_Type)
                End Get
            End Property
        End Class

        ''' <summary>
        ''' Row reader for one level of the document menu tree. Its columns and getters are
        ''' identical to those of ContactMenuNodeTreeLevel.
        ''' </summary>
        Private Class DocumentMenuNodeTreeLevel
            Inherits Provider.StoredProcedureWrapperBase

            Private _MenuId As Integer
            Private _Title As Integer
            Private _Type As Integer
            ''' <summary>
            ''' These are the same three lookups as in the contact menu reader, so a result for
            ''' either tree must use these exact column names.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _MenuId = GartaNiaDB.SQLDataReader.GetOrdinal("MenuId")
                _Title = GartaNiaDB.SQLDataReader.GetOrdinal("Title")
                _Type = GartaNiaDB.SQLDataReader.GetOrdinal("Type")
            End Sub
            Public Sub New(ByVal dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub
            Public ReadOnly Property MenuId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_MenuId)
                End Get
            End Property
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
        End Class

        ''' <summary>
        ''' Row reader for one level of the file menu tree. It uses the same three columns and
        ''' getters as the other two menu readers.
        ''' </summary>
        Private Class FileMenuNodeTreeLevel
            Inherits Provider.StoredProcedureWrapperBase

            Private _MenuId As Integer
            Private _Title As Integer
            Private _Type As Integer
            ''' <summary>
            ''' The names looked up here match the other menu readers. If the file menu result ever
            ''' differs, only this method needs to change.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _MenuId = GartaNiaDB.SQLDataReader.GetOrdinal("MenuId")
                _Title = GartaNiaDB.SQLDataReader.GetOrdinal("Title")
                _Type = GartaNiaDB.SQLDataReader.GetOrdinal("Type")
            End Sub
            Public Sub New(ByVal dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub
            Public ReadOnly Property MenuId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_MenuId)
                End Get
            End Property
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
        End Class

#End Region

    End Class

End Namespace

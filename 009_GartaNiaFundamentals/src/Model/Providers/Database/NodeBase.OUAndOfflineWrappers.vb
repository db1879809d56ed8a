' Maps rows from several SqlDataReader result sets onto typed, read-only properties, with one
' nested private wrapper class per result shape, all compiled only when APPLICATION is "DNWE".
' Each wrapper passes its reader to Provider.StoredProcedureWrapperBase. It overrides GetOrdinal
' to look up each needed column by name and store that column's position in a private Int32 field.
' Its getters hand that position to a GartaNiaDB conversion method for Boolean, Int32, Long,
' Double, String or DateTime. The wrappers hold column positions, never values, so a getter
' returns whatever GartaNiaDB yields at the moment it is called. A field that was never assigned
' stays 0 and points at the first column, so the ordinals must be resolved before any getter is
' used.
Imports GartaNia.Fundamentals.Database
Imports System.Text
Imports GartaNia.ClientAPI
Imports GartaNia.Fundamentals.Enums
#If APPLICATION = "DNWE" Then
Imports GartaNia.Fundamentals.Model.DataObjects
#End If

Namespace Model.Providers.Database


Partial Public Class NodeBase
    Inherits Nodes.NodeBase

#If APPLICATION = "DNWE" Then

    Partial Private Class GetLevelOU
        Inherits Provider.StoredProcedureWrapperBase




        ''' <summary>
        ''' GetLevelOU follows the same pattern as the wrappers below. Each underscore field it
        ''' passes is a column position rather than a value, and the GartaNiaDB method chosen in
        ''' each getter fixes the type the caller receives, here Boolean for IsOffline.
        ''' </summary>
        Public ReadOnly Property IsOffline() As Boolean
            Get
                Return GartaNiaDB.GetBoolean(_IsOffline)
            End Get
        End Property
        Public ReadOnly Property FileId() As Int32


            Get
                Return GartaNiaDB.GetInteger(_FileId)
            End Get
        End Property
        Public ReadOnly Property OUId() As Int32


            Get
                Return GartaNiaDB.GetInteger(_OUId)
            End Get
        End Property
        ''' <summary>
        ''' Number is read with GetString, not as an integer, so the caller receives text and no
        ''' numeric parsing happens in the wrapper. Every wrapper in this file that exposes a Number
        ''' getter makes the same choice.
        ''' </summary>
        Public ReadOnly Property Number() As String


            Get
                Return GartaNiaDB.GetString(_Number)
            End Get
        End Property
        Public ReadOnly Property TypeId() As Int32


            Get
                Return GartaNiaDB.GetInteger(_TypeId)
            End Get
        End Property
        ''' <summary>
        ''' The pattern is returned as read from its column; nothing in this wrapper expands or
        ''' applies it.
        ''' </summary>
        Public ReadOnly Property DisplayNamePattern() As String

            Get
                Return GartaNiaDB.GetString(_DisplayNamePattern)
            End Get
        End Property
        ''' <summary>
        ''' FullOffline is an Int32 while IsOffline above is a Boolean. Integer values other than 0
        ''' and 1 therefore reach the caller unchanged instead of being folded into True or False.
        ''' </summary>
        Public ReadOnly Property FullOffline() As Int32

            Get
                Return GartaNiaDB.GetInteger(_FullOffline)
            End Get
        End Property
        Public ReadOnly Property Status() As Int32

            Get
                Return GartaNiaDB.GetInteger(_Status)
            End Get
        End Property
        Public ReadOnly Property Description() As String

            Get
                Return GartaNiaDB.GetString(_Description)
            End Get
        End Property
        ''' <summary>
        ''' FileFileId has its own ordinal, separate from FileId. The two are distinct columns, and
        ''' neither is computed from the other here.
        ''' </summary>
        Public ReadOnly Property FileFileId() As Int32

            Get
                Return GartaNiaDB.GetInteger(_FileFileId)
            End Get
        End Property
        Public ReadOnly Property FileTitle() As String

            Get
                Return GartaNiaDB.GetString(_FileTitle)
            End Get
        End Property
        Public ReadOnly Property FileNumber() As String

            Get
                Return GartaNiaDB.GetString(_FileNumber)
            End Get
        End Property
        ''' <summary>
        ''' GetLong returns a 64-bit value, so a size above 2,147,483,647 is not cut to fit an
        ''' Int32. Changing this property to Int32 would break for such rows.
        ''' </summary>
        Public ReadOnly Property FileSize() As Long

            Get
                Return GartaNiaDB.GetLong(_FileSize)
            End Get
        End Property

        ''' <summary>
        ''' DocumentType and DocumentTypeId further down read separate ordinals. This wrapper does
        ''' not relate or reconcile them.
        ''' </summary>
        Public ReadOnly Property DocumentType() As Int32

            Get
                Return GartaNiaDB.GetInteger(_DocumentType)
            End Get
        End Property

        Public ReadOnly Property PublishedBy() As Int32

            Get
                Return GartaNiaDB.GetInteger(_PublishedBy)
            End Get
        End Property
        Public ReadOnly Property HasDocumentsOrDocumentShortCuts() As Boolean

            Get
                Return GartaNiaDB.GetBoolean(_HasDocumentsOrDocumentShortCuts)
            End Get
        End Property
        Public ReadOnly Property HasChildFolders() As Boolean
            Get
                Return GartaNiaDB.GetBoolean(_HasChildFolders)
            End Get
        End Property
        ''' <summary>
        ''' HasChildNodes, HasChildFolders and HasDocumentsOrDocumentShortCuts are three independent
        ''' flags. None is derived from the others here, so they report exactly what their own
        ''' columns hold.
        ''' </summary>
        Public ReadOnly Property HasChildNodes() As Boolean

            Get
                Return GartaNiaDB.GetBoolean(_HasChildNodes)
            End Get
        End Property
        Public ReadOnly Property OutlookItemKind() As Int32


            Get
                Return GartaNiaDB.GetInteger(_OutlookItemKind)
            End Get
        End Property

        Public ReadOnly Property ColumnView() As Int32


            Get
                Return GartaNiaDB.GetInteger(_ColumnView)
            End Get
        End Property
        Public ReadOnly Property HasShortcut() As Boolean


            Get
                Return GartaNiaDB.GetBoolean(_HasShortcut)
            End Get
        End Property
        Public ReadOnly Property HasWebPage() As Boolean


            Get
                Return GartaNiaDB.GetBoolean(_HasWebPage)
            End Get
        End Property
        Public ReadOnly Property TreeNodeFont() As String


            Get
                Return GartaNiaDB.GetString(_TreeNodeFont)
            End Get
        End Property
        ''' <summary>
        ''' PermissionRootRecordId and PermissionRootTableId come from two columns read
        ''' independently. The wrapper does not check that they belong together.
        ''' </summary>
        Public ReadOnly Property PermissionRootRecordId() As Int32


            Get
                Return GartaNiaDB.GetInteger(_PermissionRootRecordId)
            End Get
        End Property
        Public ReadOnly Property PermissionRootTableId() As Int32


            Get
                Return GartaNiaDB.GetInteger(_PermissionRootTableId)
            End Get
        End Property
        Public ReadOnly Property PermissionsDisconnected() As Boolean


            Get
                Return GartaNiaDB.GetBoolean(_PermissionsDisconnected)
            End Get
        End Property

        Public ReadOnly Property UserColumnView() As Int32


            Get
                Return GartaNiaDB.GetInteger(_UserColumnView)
            End Get
        End Property
        Public ReadOnly Property SynchronizeSource() As Int32


            Get
                Return GartaNiaDB.GetInteger(_SynchronizeSource)
            End Get
        End Property
        Public ReadOnly Property ParentFileRefNodeId() As Int32


            Get
                Return GartaNiaDB.GetInteger(_ParentFileRefNodeId)
            End Get
        End Property
        Public ReadOnly Property ParentFileNodeType() As Int32


            Get
                Return GartaNiaDB.GetInteger(_ParentFileNodeType)
            End Get
        End Property
        ''' <summary>
        ''' Link is text and LinkType is an integer read from its own column. Pairing them is left
        ''' to the caller.
        ''' </summary>
        Public ReadOnly Property Link() As String


            Get
                Return GartaNiaDB.GetString(_Link)
            End Get
        End Property
        Public ReadOnly Property LinkType() As Int32


            Get
                Return GartaNiaDB.GetInteger(_LinkType)
            End Get
        End Property
        Public ReadOnly Property CustomIconId() As Int32


            Get
                Return GartaNiaDB.GetInteger(_CustomIconId)
            End Get
        End Property
        Public ReadOnly Property PACReferenceId() As Int32


            Get
                Return GartaNiaDB.GetInteger(_PACReferenceId)
            End Get
        End Property
        ''' <summary>
        ''' PublicAccess and PublicAccessStatus further down are separate integer columns, each
        ''' returned as read.
        ''' </summary>
        Public ReadOnly Property PublicAccess() As Int32


            Get
                Return GartaNiaDB.GetInteger(_PublicAccess)
            End Get
        End Property

        ''' <summary>
        ''' MajorVersion and MinorVersion stay two separate integers. The wrapper never joins them
        ''' into one value or string.
        ''' </summary>
        Public ReadOnly Property MajorVersion() As Int32


            Get
                Return GartaNiaDB.GetInteger(_MajorVersion)
            End Get
        End Property
        Public ReadOnly Property MinorVersion() As Int32


            Get
                Return GartaNiaDB.GetInteger(_MinorVersion)
            End Get
        End Property
        Public ReadOnly Property HasNotes() As Boolean


            Get
                Return GartaNiaDB.GetBoolean(_HasNotes)
            End Get
        End Property
        Public ReadOnly Property DocumentNumber() As String


            Get
                Return GartaNiaDB.GetString(_DocumentNumber)
            End Get
        End Property
        Public ReadOnly Property PublicAccessStatus() As Int32


            Get
                Return GartaNiaDB.GetInteger(_PublicAccessStatus)
            End Get
        End Property

        Public ReadOnly Property DocumentDirection() As Int32

            Get
                Return GartaNiaDB.GetInteger(_DocumentDirection)
            End Get
        End Property
        Public ReadOnly Property HasAgendaFolder() As Boolean
            Get
                Return GartaNiaDB.GetBoolean(_HasAgendaFolder)
            End Get
        End Property
        Public ReadOnly Property UseAsSource() As Boolean
            Get
                Return GartaNiaDB.GetBoolean(_UseAsSource)
            End Get
        End Property

        Public ReadOnly Property Locked() As Boolean
            Get
                Return GartaNiaDB.GetBoolean(_Locked)
            End Get
        End Property

        ''' <summary>
        ''' ToLocalTime converts from UTC when the value's Kind is Utc or Unspecified, and returns
        ''' it unchanged when Kind is Local. The stored time is therefore taken as UTC unless
        ''' GartaNiaDB already marks it local. For example, 10:00 Unspecified on a machine at UTC+2
        ''' comes back as 12:00.
        ''' </summary>
        Public ReadOnly Property LastEditedOn() As DateTime
            Get
                Return GartaNiaDB.GetDateTime(_LastEditedOn).ToLocalTime
            End Get
        End Property

        Public ReadOnly Property LastEditedBy() As String
            Get
                Return GartaNiaDB.GetString(_LastEditedBy)
            End Get
        End Property

        Public ReadOnly Property CreatedOn() As DateTime
            Get
                ' CreatedOn goes through the same ToLocalTime call as LastEditedOn, so both
                ' timestamps come back in the same time zone and can be compared directly.
                Return GartaNiaDB.GetDateTime(_CreatedOn).ToLocalTime
            End Get
        End Property

        Public ReadOnly Property CreatedBy() As String
            Get
                Return GartaNiaDB.GetString(_CreatedBy)
            End Get
        End Property
        Public ReadOnly Property DocumentTypeId() As Int32


            Get
                Return GartaNiaDB.GetInteger(_DocumentTypeId)
            End Get
        End Property

        Public ReadOnly Property Sorting() As Int32


            Get
                Return GartaNiaDB.GetInteger(_Sorting)
            End Get
        End Property

        ''' <summary>
        ''' GetInteger's result is converted implicitly to DiscardingState. Visual Basic does not
        ''' check that the integer matches a defined member, so an undefined number becomes an
        ''' unnamed enum value rather than an exception.
        ''' </summary>
        Public ReadOnly Property AutomaticDiscardingState() As DiscardingState
            Get
                Return GartaNiaDB.GetInteger(_AutomaticDiscardingState)
            End Get
        End Property

        Public ReadOnly Property IsInProcessSigning() As Boolean
            Get
                Return GartaNiaDB.GetBoolean(_IsInProcessSigning)
            End Get
        End Property

        ''' <summary>
        ''' The integer is returned whole; no individual bits are separated or tested inside this
        ''' wrapper.
        ''' </summary>
        Public ReadOnly Property EnvelopesSubStatusesBitSum() As Int32
            Get
                Return GartaNiaDB.GetInteger(_EnvelopesSubStatusesBitSum)
            End Get
        End Property

        ''' <summary>
        ''' This getter calls a different GartaNiaDB method from the other integer columns and passes
        ''' -1 as a second argument. Switching it to plain GetInteger could change what callers
        ''' receive for this column.
        ''' </summary>
        Public ReadOnly Property CertifiedBySigning() As Int32
            Get
                Return GartaNiaDB.GetIntegerButZeroNotConsiderAsNull(_CertifiedBySigning, -1)
            End Get
        End Property

        ''' <summary>
        ''' ParentFileIsLocked comes from its own column, apart from Locked above. One lock flag
        ''' never implies the other here.
        ''' </summary>
        Public ReadOnly Property ParentFileIsLocked() As Boolean
            Get
                Return GartaNiaDB.GetBoolean(_ParentFileIsLocked)
            End Get
        End Property

        Public ReadOnly Property HasAttachment() As Boolean
            Get
                Return GartaNiaDB.GetBoolean(_HasAttachment)
            End Get
        End Property

        ''' <summary>
        ''' These five getters test the ordinal before reading. A negative ordinal returns 0 or
        ''' False without calling GartaNiaDB, so the result set may lack these columns and still be
        ''' read. An ordinal never assigned keeps the Int32 default of 0, which is a valid position
        ''' (the first column). The guard therefore catches only values set below zero, and a
        ''' missing assignment would read column 0 instead.
        ''' </summary>
        Public ReadOnly Property ExternalPublishFromYear() As Int32
            Get
                If _ExternalPublishFromYear >= 0 Then
                    Return GartaNiaDB.GetInteger(_ExternalPublishFromYear)
                Else
                    Return 0
                End If
            End Get
        End Property

        Public ReadOnly Property ExternalPublishToYear() As Int32
            Get
                If _ExternalPublishToYear >= 0 Then
                    Return GartaNiaDB.GetInteger(_ExternalPublishToYear)
                Else
                    Return 0
                End If
            End Get
        End Property

        Public ReadOnly Property EnableExternalPublishing() As Boolean
            Get
                If _EnableExternalPublishing >= 0 Then
                    Return GartaNiaDB.GetBoolean(_EnableExternalPublishing)
                Else
                    Return False
                End If
            End Get
        End Property

        Public ReadOnly Property EnableInternalPublishing() As Boolean
            Get
                If _EnableInternalPublishing >= 0 Then
                    Return GartaNiaDB.GetBoolean(_EnableInternalPublishing)
                Else
                    Return False
                End If
            End Get
        End Property

        Public ReadOnly Property EnableFirstAgendaPublishing() As Boolean
            Get
                If _EnableFirstAgendaPublishing >= 0 Then
                    Return GartaNiaDB.GetBoolean(_EnableFirstAgendaPublishing)
                Else
                    Return False
                End If
            End Get
        End Property

    End Class
    ''' <summary>
    ''' Wraps a five-column result set (Id, Name, HasChildren, Description, TreeNodeFont). Unlike
    ''' GetLevelOU, all of its ordinal lookups appear in the GetOrdinal override below.
    ''' </summary>
    Private Class GetRootOU
        Inherits Provider.StoredProcedureWrapperBase

        ''' <summary>
        ''' Every field is a column position in the reader, which is why Name and Description are
        ''' Int32 even though their getters return String.
        ''' </summary>
        Private _Id As Int32
        Private _Name As Int32
        Private _HasChildren As Int32
        Private _Description As Int32
        Private _TreeNodeFont As Int32

        ''' <summary>
        ''' The reader goes straight to the base class. This constructor resolves no ordinals
        ''' itself; that is the job of the GetOrdinal override.
        ''' </summary>
        Public Sub New(ByVal dataReader As Microsoft.Data.SqlClient.SqlDataReader)
            MyBase.New(dataReader)
        End Sub

        ''' <summary>
        ''' SqlDataReader.GetOrdinal first tries an exact name match and then a case-insensitive
        ''' one. It throws IndexOutOfRangeException when no column has the name, so a result set
        ''' missing any of these five columns fails here instead of at a later property read.
        ''' </summary>
        Protected Overrides Sub GetOrdinal()
            _Id = GartaNiaDB.SQLDataReader.GetOrdinal("Id")
            _Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
            _HasChildren = GartaNiaDB.SQLDataReader.GetOrdinal("HasChildren")
            _Description = GartaNiaDB.SQLDataReader.GetOrdinal("Description")
            _TreeNodeFont = GartaNiaDB.SQLDataReader.GetOrdinal("TreeNodeFont")

        End Sub
        Public ReadOnly Property Id() As Int32

            Get
                Return GartaNiaDB.GetInteger(_Id)
            End Get
        End Property
        Public ReadOnly Property Name() As String

            Get
                Return GartaNiaDB.GetString(_Name)
            End Get
        End Property
        ''' <summary>
        ''' HasChildren is converted to Boolean by GartaNiaDB, so callers see only True or False,
        ''' whatever integer the column carries.
        ''' </summary>
        Public ReadOnly Property HasChildren() As Boolean

            Get
                Return GartaNiaDB.GetBoolean(_HasChildren)
            End Get
        End Property


#Region "Calculated Properties"
        ''' <summary>
        ''' Despite the region heading, these two getters read stored columns through cached
        ''' ordinals exactly like the ones above. Nothing is computed inside the wrapper.
        ''' </summary>
        Public ReadOnly Property Description() As String
            Get
                Return GartaNiaDB.GetString(_Description)
            End Get
        End Property
        Public ReadOnly Property TreeNodeFont() As String
            Get
                Return GartaNiaDB.GetString(_TreeNodeFont)
            End Get
        End Property

#End Region

    End Class

    ''' <summary>
    ''' Wraps a fourteen-column result set describing one node for offline use, including its
    ''' referenced record and table ids, its level and its IsRootForOfflineFolder flag.
    ''' </summary>
    Private Class GetOfflineFileNode
        Inherits Provider.StoredProcedureWrapperBase
        Private _Id As Int32
        Private _displayName As Int32
        Private _refRecordId As Int32
        Private _refTableId As Int32
        Private _Number As Int32
        Private _TypeId As Int32
        Private _DisplayNamePattern As Int32
        Private _IsOffline As Int32
        Private _FullOffline As Int32
        Private _level As Int32
        Private _Status As Int32
        Private _IsRootForOfflineFolder As Int32
        Private _HasWebPage As Int32
        Private _Locked As Int32

        Public Sub New(ByVal dataReader As Microsoft.Data.SqlClient.SqlDataReader)
            MyBase.New(dataReader)
        End Sub

        ''' <summary>
        ''' The literals "displayName", "refRecordId" and "level" are lower camel case. Because
        ''' SqlDataReader.GetOrdinal falls back to a case-insensitive match, a column spelled
        ''' "DisplayName" would still resolve. Names must still match letter for letter apart from
        ''' case.
        ''' </summary>
        Protected Overrides Sub GetOrdinal()

            _Id = GartaNiaDB.SQLDataReader.GetOrdinal("Id")
            _displayName = GartaNiaDB.SQLDataReader.GetOrdinal("displayName")
            _refRecordId = GartaNiaDB.SQLDataReader.GetOrdinal("refRecordId")
            _refTableId = GartaNiaDB.SQLDataReader.GetOrdinal("refTableId")
            _Number = GartaNiaDB.SQLDataReader.GetOrdinal("Number")
            _TypeId = GartaNiaDB.SQLDataReader.GetOrdinal("TypeId")
            _DisplayNamePattern = GartaNiaDB.SQLDataReader.GetOrdinal("DisplayNamePattern")
            _IsOffline = GartaNiaDB.SQLDataReader.GetOrdinal("IsOffline")
            _FullOffline = GartaNiaDB.SQLDataReader.GetOrdinal("FullOffline")
            _level = GartaNiaDB.SQLDataReader.GetOrdinal("level")
            _Status = GartaNiaDB.SQLDataReader.GetOrdinal("Status")
            _IsRootForOfflineFolder = GartaNiaDB.SQLDataReader.GetOrdinal("IsRootForOfflineFolder")
            _HasWebPage = GartaNiaDB.SQLDataReader.GetOrdinal("HasWebPage")
            _Locked = GartaNiaDB.SQLDataReader.GetOrdinal("Locked")
        End Sub
        Public ReadOnly Property Id() As Int32
            Get
                Return GartaNiaDB.GetInteger(_Id)
            End Get
        End Property
        ''' <summary>
        ''' The column lookup uses the string literal in GetOrdinal, not this property name.
        ''' Renaming the property would not change which column is read, but callers using the name
        ''' would have to follow.
        ''' </summary>
        Public ReadOnly Property displayName() As String
            Get
                Return GartaNiaDB.GetString(_displayName)
            End Get
        End Property
        ''' <summary>
        ''' refRecordId and refTableId are read from separate columns. This wrapper keeps them as
        ''' two plain integers and resolves neither.
        ''' </summary>
        Public ReadOnly Property refRecordId() As Int32
            Get
                Return GartaNiaDB.GetInteger(_refRecordId)
            End Get
        End Property
        Public ReadOnly Property refTableId() As Int32
            Get
                Return GartaNiaDB.GetInteger(_refTableId)
            End Get
        End Property
        Public ReadOnly Property Number() As String
            Get
                Return GartaNiaDB.GetString(_Number)
            End Get
        End Property
        Public ReadOnly Property TypeId() As Int32
            Get
                Return GartaNiaDB.GetInteger(_TypeId)
            End Get
        End Property
        Public ReadOnly Property DisplayNamePattern() As String
            Get
                Return GartaNiaDB.GetString(_DisplayNamePattern)
            End Get
        End Property
        Public ReadOnly Property IsOffline() As Boolean
            Get
                Return GartaNiaDB.GetBoolean(_IsOffline)
            End Get
        End Property
        Public ReadOnly Property FullOffline() As Int32
            Get
                Return GartaNiaDB.GetInteger(_FullOffline)
            End Get
        End Property
        ''' <summary>
        ''' level is a plain integer column here. The wrapper does not compute depth from any parent
        ''' link.
        ''' </summary>
        Public ReadOnly Property level() As Int32
            Get
                Return GartaNiaDB.GetInteger(_level)
            End Get
        End Property
        Public ReadOnly Property Status() As Int32
            Get
                Return GartaNiaDB.GetInteger(_Status)
            End Get
        End Property
        ''' <summary>
        ''' Of the wrappers in this file, only this one and GetOfflineFolderPathTree read
        ''' IsRootForOfflineFolder.
        ''' </summary>
        Public ReadOnly Property IsRootForOfflineFolder() As Boolean
            Get
                Return GartaNiaDB.GetBoolean(_IsRootForOfflineFolder)
            End Get
        End Property
        Public ReadOnly Property HasWebPage() As Boolean
            Get
                Return GartaNiaDB.GetBoolean(_HasWebPage)
            End Get
        End Property

        ''' <summary>
        ''' Locked is the last of the fourteen ordinals resolved above, and this getter depends on
        ''' that lookup having run.
        ''' </summary>
        Public ReadOnly Property Locked() As Boolean
            Get
                Return GartaNiaDB.GetBoolean(_Locked)
            End Get
        End Property


    End Class

    ''' <summary>
    ''' Wraps a sixteen-column result set for one level of nodes. GetLevelDNWECases repeats these
    ''' same sixteen columns and adds RefNodeId and ParentNodeType.
    ''' </summary>
    Private Class GetLevelOffline
        Inherits Provider.StoredProcedureWrapperBase
        Private _Id As Int32
        Private _Name As Int32
        Private _NodeType As Int32
        Private _IsShortCut As Int32
        Private _FileId As Int32
        Private _Number As Int32
        Private _TypeId As Int32
        Private _DisplayNamePattern As Int32
        Private _FullOffline As Int32
        Private _Status As Int32
        Private _Locked As Int32
        Private _FileStatus_CannotManageFile As Int32
        Private _HasChildFilesOrFolders As Int32
        Private _HasChildDocuments As Int32
        Private _HasWebPage As Int32
        Private _HasAgendaFolder As Int32
        Public Sub New(ByVal dataReader As Microsoft.Data.SqlClient.SqlDataReader)
            MyBase.New(dataReader)
        End Sub

        ''' <summary>
        ''' Every lookup is by name and independent of the others. The order of these statements
        ''' does not matter, and the stored procedure may reorder its columns without any change
        ''' here.
        ''' </summary>
        Protected Overrides Sub GetOrdinal()
            _Id = GartaNiaDB.SQLDataReader.GetOrdinal("Id")
            _Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
            _NodeType = GartaNiaDB.SQLDataReader.GetOrdinal("NodeType")
            _IsShortCut = GartaNiaDB.SQLDataReader.GetOrdinal("IsShortCut")
            _FileId = GartaNiaDB.SQLDataReader.GetOrdinal("FileId")
            _Number = GartaNiaDB.SQLDataReader.GetOrdinal("Number")
            _TypeId = GartaNiaDB.SQLDataReader.GetOrdinal("TypeId")
            _DisplayNamePattern = GartaNiaDB.SQLDataReader.GetOrdinal("DisplayNamePattern")
            _FullOffline = GartaNiaDB.SQLDataReader.GetOrdinal("FullOffline")
            _Status = GartaNiaDB.SQLDataReader.GetOrdinal("Status")
            _Locked = GartaNiaDB.SQLDataReader.GetOrdinal("Locked")
            _FileStatus_CannotManageFile = GartaNiaDB.SQLDataReader.GetOrdinal("FileStatus_CannotManageFile")
            _HasChildFilesOrFolders = GartaNiaDB.SQLDataReader.GetOrdinal("HasChildFilesOrFolders")
            _HasChildDocuments = GartaNiaDB.SQLDataReader.GetOrdinal("HasChildDocuments")
            _HasWebPage = GartaNiaDB.SQLDataReader.GetOrdinal("HasWebPage")
            _HasAgendaFolder = GartaNiaDB.SQLDataReader.GetOrdinal("HasAgendaFolder")
        End Sub
        Public ReadOnly Property Id() As Int32

            Get
                Return GartaNiaDB.GetInteger(_Id)
            End Get
        End Property
        Public ReadOnly Property Name() As String
            Get
                Return GartaNiaDB.GetString(_Name)
            End Get
        End Property
        Public ReadOnly Property NodeType() As Int32

            Get
                Return GartaNiaDB.GetInteger(_NodeType)
            End Get
        End Property
        ''' <summary>
        ''' IsShortCut is returned through GetInteger as an Int32, not a Boolean, in every wrapper
        ''' that exposes it. Changing its type would affect every caller that compares the number.
        ''' </summary>
        Public ReadOnly Property IsShortCut() As Int32

            Get
                Return GartaNiaDB.GetInteger(_IsShortCut)
            End Get
        End Property
        Public ReadOnly Property FileId() As Int32

            Get
                Return GartaNiaDB.GetInteger(_FileId)
            End Get
        End Property
        Public ReadOnly Property Number() As String

            Get
                Return GartaNiaDB.GetString(_Number)
            End Get
        End Property
        Public ReadOnly Property TypeId() As Int32

            Get
                Return GartaNiaDB.GetInteger(_TypeId)
            End Get
        End Property
        Public ReadOnly Property DisplayNamePattern() As String

            Get
                Return GartaNiaDB.GetString(_DisplayNamePattern)
            End Get
        End Property
        Public ReadOnly Property FullOffline() As Int32

            Get
                Return GartaNiaDB.GetInteger(_FullOffline)
            End Get
        End Property
        Public ReadOnly Property Status() As Int32

            Get
                Return GartaNiaDB.GetInteger(_Status)
            End Get
        End Property
        Public ReadOnly Property Locked() As Boolean

            Get
                Return GartaNiaDB.GetBoolean(_Locked)
            End Get
        End Property

        ''' <summary>
        ''' FileStatus_CannotManageFile is a Boolean column read as given. This wrapper draws no
        ''' conclusion from Status about whether a file can be managed.
        ''' </summary>
        Public ReadOnly Property FileStatus_CannotManageFile() As Boolean
            Get
                Return GartaNiaDB.GetBoolean(_FileStatus_CannotManageFile)
            End Get
        End Property

        ''' <summary>
        ''' HasChildFilesOrFolders and HasChildDocuments are separate flags. A node can report
        ''' children of one kind without the other.
        ''' </summary>
        Public ReadOnly Property HasChildFilesOrFolders() As Boolean
            Get

                Return GartaNiaDB.GetBoolean(_HasChildFilesOrFolders)
            End Get
        End Property

        Public ReadOnly Property HasChildDocuments() As Boolean
            Get

                Return GartaNiaDB.GetBoolean(_HasChildDocuments)
            End Get
        End Property
        Public ReadOnly Property HasWebPage() As Boolean

            Get
                Return GartaNiaDB.GetBoolean(_HasWebPage)
            End Get
        End Property
        Public ReadOnly Property HasAgendaFolder() As Boolean


            Get
                Return GartaNiaDB.GetBoolean(_HasAgendaFolder)
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Wraps a sixteen-column result set for an offline folder path. Compared with GetLevelOffline,
    ''' it adds IsOffline and IsRootForOfflineFolder and lacks HasWebPage and HasAgendaFolder. A
    ''' reader built for one wrapper therefore cannot be handed to the other.
    ''' </summary>
    Private Class GetOfflineFolderPathTree
        Inherits Provider.StoredProcedureWrapperBase

        Private _Id As Int32
        Private _Name As Int32
        Private _NodeType As Int32
        Private _IsShortCut As Int32
        Private _FileId As Int32
        Private _Number As Int32
        Private _TypeId As Int32
        Private _DisplayNamePattern As Int32
        Private _IsOffline As Int32
        Private _FullOffline As Int32
        Private _Status As Int32
        Private _Locked As Int32
        Private _FileStatus_CannotManageFile As Int32
        Private _HasChildDocuments As Int32
        Private _HasChildFilesOrFolders As Int32
        Private _IsRootForOfflineFolder As Int32

        Public Sub New(ByVal dataReader As Microsoft.Data.SqlClient.SqlDataReader)
            MyBase.New(dataReader)
        End Sub

        ''' <summary>
        ''' Each name must exist in the result set or GetOrdinal throws. Adding a column here means
        ''' the procedure feeding this reader must return it too.
        ''' </summary>
        Protected Overrides Sub GetOrdinal()
            _Id = GartaNiaDB.SQLDataReader.GetOrdinal("Id")
            _Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
            _NodeType = GartaNiaDB.SQLDataReader.GetOrdinal("NodeType")
            _IsShortCut = GartaNiaDB.SQLDataReader.GetOrdinal("IsShortCut")
            _FileId = GartaNiaDB.SQLDataReader.GetOrdinal("FileId")
            _Number = GartaNiaDB.SQLDataReader.GetOrdinal("Number")
            _TypeId = GartaNiaDB.SQLDataReader.GetOrdinal("TypeId")
            _DisplayNamePattern = GartaNiaDB.SQLDataReader.GetOrdinal("DisplayNamePattern")
            _IsOffline = GartaNiaDB.SQLDataReader.GetOrdinal("IsOffline")
            _FullOffline = GartaNiaDB.SQLDataReader.GetOrdinal("FullOffline")
            _Status = GartaNiaDB.SQLDataReader.GetOrdinal("Status")
            _Locked = GartaNiaDB.SQLDataReader.GetOrdinal("Locked")
            _FileStatus_CannotManageFile = GartaNiaDB.SQLDataReader.GetOrdinal("FileStatus_CannotManageFile")
            _HasChildDocuments = GartaNiaDB.SQLDataReader.GetOrdinal("HasChildDocuments")
            _HasChildFilesOrFolders = GartaNiaDB.SQLDataReader.GetOrdinal("HasChildFilesOrFolders")
            _IsRootForOfflineFolder = GartaNiaDB.SQLDataReader.GetOrdinal("IsRootForOfflineFolder")
        End Sub
        Public ReadOnly Property Id() As Int32

            Get
                Return GartaNiaDB.GetInteger(_Id)
            End Get
        End Property
        Public ReadOnly Property Name() As String
            Get
                Return GartaNiaDB.GetString(_Name)
            End Get
        End Property
        Public ReadOnly Property NodeType() As Int32

            Get
                Return GartaNiaDB.GetInteger(_NodeType)
            End Get
        End Property
        Public ReadOnly Property IsShortCut() As Int32

            Get
                Return GartaNiaDB.GetInteger(_IsShortCut)
            End Get
        End Property
        Public ReadOnly Property FileId() As Int32

            Get
                Return GartaNiaDB.GetInteger(_FileId)
            End Get
        End Property
        Public ReadOnly Property Number() As String

            Get
                Return GartaNiaDB.GetString(_Number)
            End Get
        End Property
        Public ReadOnly Property TypeId() As Int32

            Get
                Return GartaNiaDB.GetInteger(_TypeId)
            End Get
        End Property
        Public ReadOnly Property DisplayNamePattern() As String

            Get
                Return GartaNiaDB.GetString(_DisplayNamePattern)
            End Get
        End Property
        ''' <summary>
        ''' IsOffline is present in this wrapper but not in GetLevelOffline. Code that switches
        ''' between the two must not expect it from both.
        ''' </summary>
        Public ReadOnly Property IsOffline() As Boolean

            Get
                Return GartaNiaDB.GetBoolean(_IsOffline)
            End Get
        End Property
        Public ReadOnly Property FullOffline() As Int32

            Get
                Return GartaNiaDB.GetInteger(_FullOffline)
            End Get
        End Property
        Public ReadOnly Property Status() As Int32

            Get
                Return GartaNiaDB.GetInteger(_Status)
            End Get
        End Property
        Public ReadOnly Property Locked() As Boolean
            Get
                Return GartaNiaDB.GetBoolean(_Locked)
            End Get
        End Property

        Public ReadOnly Property FileStatus_CannotManageFile() As Boolean
            Get
                Return GartaNiaDB.GetBoolean(_FileStatus_CannotManageFile)
            End Get
        End Property
        Public ReadOnly Property HasChildDocuments() As Boolean
            Get

                Return GartaNiaDB.GetBoolean(_HasChildDocuments)
            End Get
        End Property

        Public ReadOnly Property HasChildFilesOrFolders() As Boolean
            Get
                Return GartaNiaDB.GetBoolean(_HasChildFilesOrFolders)
            End Get
        End Property
        ''' <summary>
        ''' This flag is read from the result set on each call; the wrapper itself never decides
        ''' which folder is the offline root.
        ''' </summary>
        Public ReadOnly Property IsRootForOfflineFolder() As Boolean
            Get
                Return GartaNiaDB.GetBoolean(_IsRootForOfflineFolder)
            End Get
        End Property


    End Class
    ''' <summary>
    ''' Wraps an eighteen-column result set. It carries the sixteen columns of GetLevelOffline plus
    ''' RefNodeId and ParentNodeType, which are read the same way as the rest.
    ''' </summary>
    Private Class GetLevelDNWECases
        Inherits Provider.StoredProcedureWrapperBase

        Private _Id As Int32
        Private _Name As Int32
        Private _NodeType As Int32
        Private _IsShortCut As Int32
        Private _FileId As Int32
        Private _Number As Int32
        Private _TypeId As Int32
        Private _DisplayNamePattern As Int32

        Private _FullOffline As Int32
        Private _Status As Int32
        Private _Locked As Int32
        Private _FileStatus_CannotManageFile As Int32
        Private _HasChildFilesOrFolders As Int32
        Private _HasChildDocuments As Int32
        Private _HasWebPage As Int32
        Private _HasAgendaFolder As Int32
        Private _RefNodeId As Int32
        Private _ParentNodeType As Int32

        Public Sub New(ByVal dataReader As Microsoft.Data.SqlClient.SqlDataReader)
            MyBase.New(dataReader)
        End Sub

        Protected Overrides Sub GetOrdinal()
            _Id = GartaNiaDB.SQLDataReader.GetOrdinal("Id")
            _Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
            _NodeType = GartaNiaDB.SQLDataReader.GetOrdinal("NodeType")
            _IsShortCut = GartaNiaDB.SQLDataReader.GetOrdinal("IsShortCut")
            _FileId = GartaNiaDB.SQLDataReader.GetOrdinal("FileId")
            _Number = GartaNiaDB.SQLDataReader.GetOrdinal("Number")
            _TypeId = GartaNiaDB.SQLDataReader.GetOrdinal("TypeId")
            _DisplayNamePattern = GartaNiaDB.SQLDataReader.GetOrdinal("DisplayNamePattern")

            _FullOffline = GartaNiaDB.SQLDataReader.GetOrdinal("FullOffline")
            _Status = GartaNiaDB.SQLDataReader.GetOrdinal("Status")
            _Locked = GartaNiaDB.SQLDataReader.GetOrdinal("Locked")
            _FileStatus_CannotManageFile = GartaNiaDB.SQLDataReader.GetOrdinal("FileStatus_CannotManageFile")
            _HasChildFilesOrFolders = GartaNiaDB.SQLDataReader.GetOrdinal("HasChildFilesOrFolders")
            _HasChildDocuments = GartaNiaDB.SQLDataReader.GetOrdinal("HasChildDocuments")
            _HasWebPage = GartaNiaDB.SQLDataReader.GetOrdinal("HasWebPage")
            _HasAgendaFolder = GartaNiaDB.SQLDataReader.GetOrdinal("HasAgendaFolder")

            ' RefNodeId and ParentNodeType are resolved last. A reader lacking either still throws
            ' here, even after the other sixteen lookups succeeded.
            _RefNodeId = GartaNiaDB.SQLDataReader.GetOrdinal("RefNodeId")
            _ParentNodeType = GartaNiaDB.SQLDataReader.GetOrdinal("ParentNodeType")


        End Sub
        Public ReadOnly Property Id() As Int32

            Get
                Return GartaNiaDB.GetInteger(_Id)
            End Get
        End Property
        Public ReadOnly Property Name() As String
            Get
                Return GartaNiaDB.GetString(_Name)
            End Get
        End Property
        Public ReadOnly Property NodeType() As Int32

            Get
                Return GartaNiaDB.GetInteger(_NodeType)
            End Get
        End Property
        Public ReadOnly Property IsShortCut() As Int32

            Get
                Return GartaNiaDB.GetInteger(_IsShortCut)
            End Get
        End Property
        Public ReadOnly Property FileId() As Int32

            Get
                Return GartaNiaDB.GetInteger(_FileId)
            End Get
        End Property
        Public ReadOnly Property Number() As String

            Get
                Return GartaNiaDB.GetString(_Number)
            End Get
        End Property
        Public ReadOnly Property TypeId() As Int32

            Get
                Return GartaNiaDB.GetInteger(_TypeId)
            End Get
        End Property
        Public ReadOnly Property DisplayNamePattern() As String

            Get
                Return GartaNiaDB.GetString(_DisplayNamePattern)
            End Get
        End Property

        Public ReadOnly Property FullOffline() As Int32

            Get
                Return GartaNiaDB.GetInteger(_FullOffline)
            End Get
        End Property
        Public ReadOnly Property Status() As Int32

            Get
                Return GartaNiaDB.GetInteger(_Status)
            End Get
        End Property
        Public ReadOnly Property Locked() As Boolean

            Get
                Return GartaNiaDB.GetBoolean(_Locked)
            End Get
        End Property

        Public ReadOnly Property FileStatus_CannotManageFile() As Boolean
            Get
                Return GartaNiaDB.GetBoolean(_FileStatus_CannotManageFile)
            End Get
        End Property

        Public ReadOnly Property HasChildFilesOrFolders() As Boolean
            Get

                Return GartaNiaDB.GetBoolean(_HasChildFilesOrFolders)
            End Get
        End Property

        Public ReadOnly Property HasChildDocuments() As Boolean
            Get

                Return GartaNiaDB.GetBoolean(_HasChildDocuments)
            End Get
        End Property
        Public ReadOnly Property HasWebPage() As Boolean

            Get
                Return GartaNiaDB.GetBoolean(_HasWebPage)
            End Get
        End Property
        Public ReadOnly Property HasAgendaFolder() As Boolean


            Get
                Return GartaNiaDB.GetBoolean(_HasAgendaFolder)
            End Get
        End Property

        ''' <summary>
        ''' RefNodeId is returned as a plain integer. Following it to another node is left to the
        ''' caller.
        ''' </summary>
        Public ReadOnly Property RefNodeId() As Int32

            Get
                Return GartaNiaDB.GetInteger(_RefNodeId)
            End Get
        End Property
        ''' <summary>
        ''' ParentNodeType is a raw integer column. This wrapper does not map it to any enum.
        ''' </summary>
        Public ReadOnly Property ParentNodeType() As Int32

            Get
                Return GartaNiaDB.GetInteger(_ParentNodeType)
            End Get
        End Property
    End Class
    ''' <summary>
    ''' Wraps a seven-column result set used to list candidate targets one level at a time, with
    ''' ParentId, OUId and a per-row PermissionToMoveToThis flag.
    ''' </summary>
    Private Class GetOUFolderMoveSingleLevel
        Inherits Provider.StoredProcedureWrapperBase

        Private _Id As Int32
        Private _Name As Int32
        Private _NodeType As Int32
        Private _ParentId As Int32
        Private _HasChildren As Int32
        Private _PermissionToMoveToThis As Int32
        Private _OUId As Int32

        Public Sub New(ByVal dataReader As Microsoft.Data.SqlClient.SqlDataReader)
            MyBase.New(dataReader)
        End Sub

        ''' <summary>
        ''' The seven names must all appear in the reader's columns. GetOrdinal raises an exception
        ''' on the first name that does not.
        ''' </summary>
        Protected Overrides Sub GetOrdinal()
            _Id = GartaNiaDB.SQLDataReader.GetOrdinal("Id")
            _Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
            _NodeType = GartaNiaDB.SQLDataReader.GetOrdinal("NodeType")
            _ParentId = GartaNiaDB.SQLDataReader.GetOrdinal("ParentId")
            _HasChildren = GartaNiaDB.SQLDataReader.GetOrdinal("HasChildren")
            _PermissionToMoveToThis = GartaNiaDB.SQLDataReader.GetOrdinal("PermissionToMoveToThis")
            _OUId = GartaNiaDB.SQLDataReader.GetOrdinal("OUId")

        End Sub
        Public ReadOnly Property Id() As Int32

            Get
                Return GartaNiaDB.GetInteger(_Id)
            End Get
        End Property
        Public ReadOnly Property Name() As String
            Get
                Return GartaNiaDB.GetString(_Name)
            End Get
        End Property
        Public ReadOnly Property NodeType() As Int32

            Get
                Return GartaNiaDB.GetInteger(_NodeType)
            End Get
        End Property
        ''' <summary>
        ''' ParentId is exposed as read, so callers can link rows to their parent without another
        ''' query.
        ''' </summary>
        Public ReadOnly Property ParentId() As Int32
            Get
                Return GartaNiaDB.GetInteger(_ParentId)
            End Get
        End Property
        Public ReadOnly Property HasChildren() As Boolean
            Get
                Return GartaNiaDB.GetBoolean(_HasChildren)
            End Get
        End Property
        ''' <summary>
        ''' The permission flag comes per row from the result set. The wrapper performs no
        ''' permission check of its own.
        ''' </summary>
        Public ReadOnly Property PermissionToMoveToThis() As Boolean

            Get
                Return GartaNiaDB.GetBoolean(_PermissionToMoveToThis)
            End Get
        End Property

        ''' <summary>
        ''' OUId is present here but not in GetOUMoveSingleLevel, which is one way the two result
        ''' shapes differ.
        ''' </summary>
        Public ReadOnly Property OUId() As Int32

            Get
                Return GartaNiaDB.GetInteger(_OUId)
            End Get
        End Property

    End Class
    ''' <summary>
    ''' Wraps a six-column result set. Compared with GetOUFolderMoveSingleLevel, it has a Sort
    ''' column and no ParentId or OUId.
    ''' </summary>
    Private Class GetOUMoveSingleLevel
        Inherits Provider.StoredProcedureWrapperBase

        Private _Id As Int32
        Private _Name As Int32
        Private _NodeType As Int32

        ''' <summary>
        ''' _Sort holds the column position as an Int32. The value itself is read as Double by the
        ''' Sort getter.
        ''' </summary>
        Private _Sort As Int32

        Private _HasChildren As Int32
        Private _PermissionToMoveToThis As Int32

        Public Sub New(ByVal dataReader As Microsoft.Data.SqlClient.SqlDataReader)
            MyBase.New(dataReader)
        End Sub

        Protected Overrides Sub GetOrdinal()
            _Id = GartaNiaDB.SQLDataReader.GetOrdinal("Id")
            _Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
            _NodeType = GartaNiaDB.SQLDataReader.GetOrdinal("NodeType")
            _Sort = GartaNiaDB.SQLDataReader.GetOrdinal("Sort")
            _HasChildren = GartaNiaDB.SQLDataReader.GetOrdinal("HasChildren")
            _PermissionToMoveToThis = GartaNiaDB.SQLDataReader.GetOrdinal("PermissionToMoveToThis")


        End Sub
        Public ReadOnly Property Id() As Int32

            Get
                Return GartaNiaDB.GetInteger(_Id)
            End Get
        End Property
        Public ReadOnly Property Name() As String
            Get
                Return GartaNiaDB.GetString(_Name)
            End Get
        End Property
        Public ReadOnly Property NodeType() As Int32

            Get
                Return GartaNiaDB.GetInteger(_NodeType)
            End Get
        End Property
        ''' <summary>
        ''' GetDouble keeps fractional sort keys, so 2.5 stays 2.5 instead of being rounded to 2 or
        ''' 3. Switching to GetInteger would lose that ordering detail.
        ''' </summary>
        Public ReadOnly Property Sort() As Double
            Get
                Return GartaNiaDB.GetDouble(_Sort)
            End Get

        End Property

        Public ReadOnly Property HasChildren() As Boolean
            Get
                Return GartaNiaDB.GetBoolean(_HasChildren)
            End Get
        End Property
        ''' <summary>
        ''' The permission flag is a Boolean read per row and mirrors the one in
        ''' GetOUFolderMoveSingleLevel.
        ''' </summary>
        Public ReadOnly Property PermissionToMoveToThis() As Boolean

            Get
                Return GartaNiaDB.GetBoolean(_PermissionToMoveToThis)
            End Get
        End Property


    End Class
    Partial Private Class OutlookSearchByContactDR
        Inherits Provider.StoredProcedureWrapperBase
        ''' <summary>
        ''' Twenty Int32 fields follow the one-position-per-column convention of the wrappers above.
        ''' Several names, such as ParentNodeType, Locked, HasWebPage, TreeNodeFont and
        ''' ParentFileIsLocked, match columns other wrappers read.
        ''' </summary>
        Private _Id As Int32
        Private _Name As Int32
        Private _NodeType As Int32
        Private _Parent As Int32
        Private _ParentNodeType As Int32
        Private _FileId As Int32
        Private _FileStatusId As Int32
        Private _IsImageFolder As Int32
        Private _ToolTip As Int32
        Private _IsRed As Int32
        Private _NodeKind As Int32
        Private _LastUsed As Int32
        Private _Expanded As Int32
        Private _DisplayNamePattern As Int32
        Private _Number As Int32
        Private _HasChildFilesOrFolders As Int32
        Private _Locked As Int32
        Private _HasWebPage As Int32
        Private _TreeNodeFont As Int32
        Private _ParentFileIsLocked As Int32

        ''' <summary>
        ''' As with the other wrappers, the reader is passed unchanged to
        ''' Provider.StoredProcedureWrapperBase.
        ''' </summary>
        Public Sub New(ByVal dataReader As Microsoft.Data.SqlClient.SqlDataReader)
            MyBase.New(dataReader)
        End Sub

    End Class


#End If

End Class


End Namespace

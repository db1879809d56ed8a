' Reads the rows that several file-related stored procedures return, through typed, read-only
' accessors nested in the database File provider. Each nested wrapper derives from
' Provider.StoredProcedureWrapperBase. It overrides GetOrdinal to turn result-set column names
' into zero-based column indexes kept in Integer fields, and exposes one property per column that
' reads that index through a GartaNiaDB helper matching the property's type. GetOrdinal must run
' against the open reader before any property is read, and the reader must then be on a row. The
' wrappers differ only in which columns their procedures return and how each column is typed.
Imports GartaNia.Fundamentals.Enums

Namespace Model.Providers.Database
    Partial Public Class File
        Inherits Providers.File

		' File load node by id
#Region "File load node by id"
		''' <summary>
		''' Class to access the file table rows
		''' </summary>
		''' <remarks></remarks>
		Partial Private Class FileLoadNodeById
			Inherits Provider.StoredProcedureWrapperBase

			''' <summary>
			''' Create ordinals
			''' </summary>
			''' <remarks></remarks>
			Protected Overrides Sub GetOrdinal()
				' Each assignment looks the column up by name in the reader's current result set
				' and keeps its zero-based index. The properties below can then read by position
				' instead of repeating the name lookup on every access. For example, if Id were
				' the first returned column, _Id would hold 0 and the Id property would read
				' column 0.
				Me._Id = GartaNiaDB.SQLDataReader.GetOrdinal("Id")
				' Parent and ParentNodeType are separate columns resolved independently, so a row
				' can be placed under its parent only by reading both properties together.
				Me._Parent = GartaNiaDB.SQLDataReader.GetOrdinal("Parent")
				Me._ParentNodeType = GartaNiaDB.SQLDataReader.GetOrdinal("ParentNodeType")
				Me._OUId = GartaNiaDB.SQLDataReader.GetOrdinal("OUId")
				Me._Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
				' SqlDataReader.GetOrdinal throws IndexOutOfRangeException when a name is absent.
				' If this procedure stops returning a column such as Type, the whole wrapper fails
				' here, not only the matching property.
				Me._Type = GartaNiaDB.SQLDataReader.GetOrdinal("Type")
				Me._Description = GartaNiaDB.SQLDataReader.GetOrdinal("Description")
				Me._Number = GartaNiaDB.SQLDataReader.GetOrdinal("Number")
				' FileId is resolved alongside Id, so each row carries both its own Id and a
				' separate FileId column. The two properties read different indexes and cannot
				' stand in for each other.
				Me._FileId = GartaNiaDB.SQLDataReader.GetOrdinal("FileId")
				Me._ColumnView = GartaNiaDB.SQLDataReader.GetOrdinal("ColumnView")
				Me._FileStatusId = GartaNiaDB.SQLDataReader.GetOrdinal("FileStatusId")
				Me._DisplayNamePattern = GartaNiaDB.SQLDataReader.GetOrdinal("DisplayNamePattern")
				' HasChildFilesOrFolders is one of the columns exposed as Boolean below, while the
				' offline columns resolved next to it are exposed as Integer.
				Me._HasChildFilesOrFolders = GartaNiaDB.SQLDataReader.GetOrdinal("HasChildFilesOrFolders")
				Me._IsOffline = GartaNiaDB.SQLDataReader.GetOrdinal("IsOffline")
				Me._FullOffline = GartaNiaDB.SQLDataReader.GetOrdinal("FullOffline")
				Me._HasWebPage = GartaNiaDB.SQLDataReader.GetOrdinal("HasWebPage")
				' TreeNodeFont is read back as a String. Any parsing of it into a font happens
				' outside this wrapper.
				Me._TreeNodeFont = GartaNiaDB.SQLDataReader.GetOrdinal("TreeNodeFont")
				Me._DocumentCount = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentCount")
				Me._PACReferenceId = GartaNiaDB.SQLDataReader.GetOrdinal("PACReferenceId")
				Me._PublicAccess = GartaNiaDB.SQLDataReader.GetOrdinal("PublicAccess")
				Me._HasAgendaFolder = GartaNiaDB.SQLDataReader.GetOrdinal("HasAgendaFolder")
				' Twenty-two columns are resolved in total. A column added to the procedure stays
				' unread until it gets an ordinal here and a property below. A property reading an
				' ordinal that is never assigned here reads column 0, the default of an Integer
				' field.
				Me._Locked = GartaNiaDB.SQLDataReader.GetOrdinal("Locked")
			End Sub

			''' <summary>
			''' Access to the columns
			''' </summary>
			''' <remarks></remarks>
#Region "Access to the table columns"
			Public ReadOnly Property Id() As Integer
				Get
					' Each getter hands the stored ordinal to a GartaNiaDB helper on every access
					' and caches nothing in the wrapper. The value therefore comes from whatever
					' row the reader is on when the property is read.
					Return GartaNiaDB.GetInteger(Me._Id)
				End Get
			End Property
			Public ReadOnly Property Parent() As Integer
				Get
					Return GartaNiaDB.GetInteger(Me._Parent)
				End Get
			End Property
			Public ReadOnly Property ParentNodeType() As Integer
				Get
					Return GartaNiaDB.GetInteger(Me._ParentNodeType)
				End Get
			End Property
			Public ReadOnly Property OUId() As Integer
				Get
					Return GartaNiaDB.GetInteger(Me._OUId)
				End Get
			End Property
			''' <summary>
			''' This procedure returns the display label as Name, whereas the other wrappers in this
			''' file read a Title column. Code moving between wrappers must switch to the matching
			''' property.
			''' </summary>
			Public ReadOnly Property Name() As String
				Get
					Return GartaNiaDB.GetString(Me._Name)
				End Get
			End Property
			Public ReadOnly Property Type() As Integer
				Get
					Return GartaNiaDB.GetInteger(Me._Type)
				End Get
			End Property
			Public ReadOnly Property Description() As String
				Get
					Return GartaNiaDB.GetString(Me._Description)
				End Get
			End Property
			''' <summary>
			''' Number is returned as a String even though it is called a number, so leading zeros
			''' or separators in the stored value are kept as they are.
			''' </summary>
			Public ReadOnly Property Number() As String
				Get
					Return GartaNiaDB.GetString(Me._Number)
				End Get
			End Property
			Public ReadOnly Property FileId() As Integer
				Get
					Return GartaNiaDB.GetInteger(Me._FileId)
				End Get
			End Property
			Public ReadOnly Property ColumnView() As Integer
				Get
					Return GartaNiaDB.GetInteger(Me._ColumnView)
				End Get
			End Property
			Public ReadOnly Property FileStatusId() As Integer
				Get
					Return GartaNiaDB.GetInteger(Me._FileStatusId)
				End Get
			End Property
			Public ReadOnly Property DisplayNamePattern() As String
				Get
					Return GartaNiaDB.GetString(Me._DisplayNamePattern)
				End Get
			End Property
			''' <summary>
			''' Read through GetBoolean, so callers get True or False directly rather than a numeric
			''' flag.
			''' </summary>
			Public ReadOnly Property HasChildFilesOrFolders() As Boolean
				Get
					Return GartaNiaDB.GetBoolean(Me._HasChildFilesOrFolders)
				End Get
			End Property
			''' <summary>
			''' IsOffline, and FullOffline below, are exposed as Integer rather than Boolean.
			''' Callers receive the raw number and must compare it themselves.
			''' </summary>
			Public ReadOnly Property IsOffline() As Integer
				Get
					Return GartaNiaDB.GetInteger(Me._IsOffline)
				End Get
			End Property
			Public ReadOnly Property FullOffline() As Integer
				Get
					Return GartaNiaDB.GetInteger(Me._FullOffline)
				End Get
			End Property
			Public ReadOnly Property HasWebPage() As Boolean
				Get
					Return GartaNiaDB.GetBoolean(Me._HasWebPage)
				End Get
			End Property
			Public ReadOnly Property TreeNodeFont() As String
				Get
					Return GartaNiaDB.GetString(Me._TreeNodeFont)
				End Get
			End Property
			''' <summary>
			''' DocumentCount is an Integer column delivered with the node row, so callers get the
			''' count without a separate query.
			''' </summary>
			Public ReadOnly Property DocumentCount() As Integer
				Get
					Return GartaNiaDB.GetInteger(Me._DocumentCount)
				End Get
			End Property
			''' <summary>
			''' The property is spelled PACreferenceId while the field is _PACReferenceId. Visual
			''' Basic identifiers ignore case, so callers may use either casing and still reach this
			''' property.
			''' </summary>
			Public ReadOnly Property PACreferenceId() As Integer
				Get
					Return GartaNiaDB.GetInteger(Me._PACReferenceId)
				End Get
			End Property
			''' <summary>
			''' PublicAccess is an Integer, not a Boolean, so it can carry more than two states,
			''' unlike the Boolean flags around it.
			''' </summary>
			Public ReadOnly Property PublicAccess() As Integer
				Get
					Return GartaNiaDB.GetInteger(Me._PublicAccess)
				End Get
			End Property
			Public ReadOnly Property HasAgendaFolder() As Boolean
				Get
					Return GartaNiaDB.GetBoolean(Me._HasAgendaFolder)
				End Get
			End Property
			''' <summary>
			''' Locked is the last of the twenty-two accessors and, like HasAgendaFolder, is read
			''' through GetBoolean.
			''' </summary>
			Public ReadOnly Property Locked() As Boolean
				Get
					Return GartaNiaDB.GetBoolean(Me._Locked)
				End Get
			End Property

#End Region

		End Class
#End Region


		' File GetFilesByNumber
#Region "File GetFilesByNumber"
		''' <summary>
		''' Class to access the file table rows
		''' </summary>
		''' <remarks></remarks>
		Private Class File_GetFilesByNumber
			Inherits Provider.StoredProcedureWrapperBase

			''' <summary>
			''' These fields hold column indexes, not values. _Title, for instance, is an Integer
			''' ordinal even though the Title property returns a String. They start at 0 and are
			''' meaningful only after GetOrdinal has filled them from the reader.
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
			Private _ColumnView As Integer
			''' <summary>
			''' AutomaticDiscardingState, AutomaticDiscardedDate and the three Identity columns
			''' below are read only by this wrapper among those in this file. Callers needing them
			''' must load files through it.
			''' </summary>
			Private _AutomaticDiscardingState As Integer
			Private _AutomaticDiscardedDate As Integer
			Private _IdentityType As Integer
			''' <summary>
			''' _identityValue keeps its lowercase spelling in the field, the column name and the
			''' property. The column string passed to GetOrdinal is the spelling that has to match
			''' the procedure.
			''' </summary>
			Private _identityValue As Integer
			Private _IdentityContactId As Integer

			''' <summary>
			''' Standard constructor of the file_GetFilesByNumber class
			''' </summary>
			''' <remarks></remarks>
			Public Sub New(ByVal dataReader As Microsoft.Data.SqlClient.SqlDataReader)
				' The reader is passed unchanged to the base wrapper. The properties then reach it
				' through GartaNiaDB.SQLDataReader, and this class adds no checks of its own.
				MyBase.New(dataReader)
			End Sub

			''' <summary>
			''' Create ordinals
			''' </summary>
			''' <remarks></remarks>
			Protected Overrides Sub GetOrdinal()
				' Thirty-two columns are resolved, one for each field above. The order of these
				' calls does not matter because each lookup is by name, but every name must be
				' present in the result set.
				Me._FileID = GartaNiaDB.SQLDataReader.GetOrdinal("FileID")
				Me._RefNodeId = GartaNiaDB.SQLDataReader.GetOrdinal("RefNodeId")
				Me._NodeType = GartaNiaDB.SQLDataReader.GetOrdinal("NodeType")
				Me._OUId = GartaNiaDB.SQLDataReader.GetOrdinal("OUId")
				Me._RefFileId = GartaNiaDB.SQLDataReader.GetOrdinal("RefFileId")
				Me._Year = GartaNiaDB.SQLDataReader.GetOrdinal("Year")
				Me._Sequence = GartaNiaDB.SQLDataReader.GetOrdinal("Sequence")
				Me._Title = GartaNiaDB.SQLDataReader.GetOrdinal("Title")
				Me._Type = GartaNiaDB.SQLDataReader.GetOrdinal("Type")
				Me._Sort = GartaNiaDB.SQLDataReader.GetOrdinal("Sort")
				' GUID gets an ordinal like any other column, but its property below reads the raw
				' value instead of going through a typed helper.
				Me._GUID = GartaNiaDB.SQLDataReader.GetOrdinal("GUID")
				Me._Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
				Me._CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
				Me._CreatedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy_Name")
				Me._LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("LastEdited")
				Me._LastEditedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy")
				Me._LastEditedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy_Name")
				Me._IsLockedBy = GartaNiaDB.SQLDataReader.GetOrdinal("IsLockedBy")
				Me._CustomData = GartaNiaDB.SQLDataReader.GetOrdinal("CustomData")
				Me._SearchData = GartaNiaDB.SQLDataReader.GetOrdinal("SearchData")
				Me._Description = GartaNiaDB.SQLDataReader.GetOrdinal("Description")
				Me._Number = GartaNiaDB.SQLDataReader.GetOrdinal("Number")
				Me._Status = GartaNiaDB.SQLDataReader.GetOrdinal("Status")
				Me._StatusChanged = GartaNiaDB.SQLDataReader.GetOrdinal("StatusChanged")
				Me._StatusChangedBy = GartaNiaDB.SQLDataReader.GetOrdinal("StatusChangedBy")
				Me._StatusChangedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("StatusChangedBy_Name")
				Me._ColumnView = GartaNiaDB.SQLDataReader.GetOrdinal("ColumnView")
				Me._AutomaticDiscardingState = GartaNiaDB.SQLDataReader.GetOrdinal("AutomaticDiscardingState")
				Me._AutomaticDiscardedDate = GartaNiaDB.SQLDataReader.GetOrdinal("AutomaticDiscardedDate")
				Me._IdentityType = GartaNiaDB.SQLDataReader.GetOrdinal("IdentityType")
				Me._identityValue = GartaNiaDB.SQLDataReader.GetOrdinal("identityValue")
				Me._IdentityContactId = GartaNiaDB.SQLDataReader.GetOrdinal("IdentityContactId")
			End Sub

			''' <summary>
			''' Access to the columns
			''' </summary>
			''' <remarks></remarks>
#Region "Access to the table columns"
			''' <summary>
			''' FileID is the key of the file row, as distinct from RefNodeId and RefFileId, which
			''' are separate Integer columns read at their own ordinals.
			''' </summary>
			Public ReadOnly Property FileID() As Integer
				Get
					Return GartaNiaDB.GetInteger(Me._FileID)
				End Get
			End Property
			Public ReadOnly Property RefNodeId() As Integer
				Get
					Return GartaNiaDB.GetInteger(Me._RefNodeId)
				End Get
			End Property
			Public ReadOnly Property NodeType() As Integer
				Get
					Return GartaNiaDB.GetInteger(Me._NodeType)
				End Get
			End Property
			Public ReadOnly Property OUId() As Integer
				Get
					Return GartaNiaDB.GetInteger(Me._OUId)
				End Get
			End Property
			Public ReadOnly Property RefFileId() As Integer
				Get
					Return GartaNiaDB.GetInteger(Me._RefFileId)
				End Get
			End Property
			''' <summary>
			''' Year and Sequence are read as two separate Integers. Number, read further down, is a
			''' distinct String column, and nothing here builds one from the others.
			''' </summary>
			Public ReadOnly Property Year() As Integer
				Get
					Return GartaNiaDB.GetInteger(Me._Year)
				End Get
			End Property
			Public ReadOnly Property Sequence() As Integer
				Get
					Return GartaNiaDB.GetInteger(Me._Sequence)
				End Get
			End Property
			''' <summary>
			''' Title is read as a String at the ordinal stored in the Integer field _Title.
			''' </summary>
			Public ReadOnly Property Title() As String
				Get
					Return GartaNiaDB.GetString(Me._Title)
				End Get
			End Property
			Public ReadOnly Property Type() As Integer
				Get
					Return GartaNiaDB.GetInteger(Me._Type)
				End Get
			End Property
			''' <summary>
			''' Sort is read through GetDouble, so ordering values may be fractional. Converting
			''' them to Integer would drop the fraction and could reorder rows.
			''' </summary>
			Public ReadOnly Property Sort() As Double
				Get
					Return GartaNiaDB.GetDouble(Me._Sort)
				End Get
			End Property
			''' <summary>
			''' GUID bypasses the typed helpers: it takes the raw object from the reader's indexer
			''' and calls ToString. If the column holds a Guid, it comes back in the standard
			''' hyphenated 36-character form. A database NULL arrives as DBNull, whose ToString does
			''' not throw.
			''' </summary>
			Public ReadOnly Property GUID() As String
				Get
					Return GartaNiaDB.SQLDataReader(Me._GUID).ToString()
				End Get
			End Property
			''' <summary>
			''' Returned as a non-nullable System.DateTime, so how a NULL date is represented
			''' depends entirely on GetDateTime.
			''' </summary>
			Public ReadOnly Property Created() As System.DateTime
				Get
					Return GartaNiaDB.GetDateTime(Me._Created)
				End Get
			End Property
			Public ReadOnly Property CreatedBy() As Integer
				Get
					Return GartaNiaDB.GetInteger(Me._CreatedBy)
				End Get
			End Property
			''' <summary>
			''' CreatedBy_Name travels beside the CreatedBy id in the same row, so callers can show
			''' the name without looking up the user separately. LastEditedBy_Name and
			''' StatusChangedBy_Name follow the same pattern.
			''' </summary>
			Public ReadOnly Property CreatedBy_Name() As String
				Get
					Return GartaNiaDB.GetString(Me._CreatedBy_Name)
				End Get
			End Property
			Public ReadOnly Property LastEdited() As System.DateTime
				Get
					Return GartaNiaDB.GetDateTime(Me._LastEdited)
				End Get
			End Property
			Public ReadOnly Property LastEditedBy() As Integer
				Get
					Return GartaNiaDB.GetInteger(Me._LastEditedBy)
				End Get
			End Property
			Public ReadOnly Property LastEditedBy_Name() As String
				Get
					Return GartaNiaDB.GetString(Me._LastEditedBy_Name)
				End Get
			End Property
			''' <summary>
			''' IsLockedBy is an Integer column here, whereas the node wrapper reads a Boolean
			''' Locked column instead.
			''' </summary>
			Public ReadOnly Property IsLockedBy() As Integer
				Get
					Return GartaNiaDB.GetInteger(Me._IsLockedBy)
				End Get
			End Property
			Public ReadOnly Property CustomData() As String
				Get
					Return GartaNiaDB.GetString(Me._CustomData)
				End Get
			End Property
			Public ReadOnly Property SearchData() As String
				Get
					Return GartaNiaDB.GetString(Me._SearchData)
				End Get
			End Property
			Public ReadOnly Property Description() As String
				Get
					Return GartaNiaDB.GetString(Me._Description)
				End Get
			End Property
			Public ReadOnly Property Number() As String
				Get
					Return GartaNiaDB.GetString(Me._Number)
				End Get
			End Property
			''' <summary>
			''' Status, StatusChanged and StatusChangedBy come from three separate columns, and each
			''' getter reads its own ordinal.
			''' </summary>
			Public ReadOnly Property Status() As Integer
				Get
					Return GartaNiaDB.GetInteger(Me._Status)
				End Get
			End Property
			Public ReadOnly Property StatusChanged() As System.DateTime
				Get
					Return GartaNiaDB.GetDateTime(Me._StatusChanged)
				End Get
			End Property
			Public ReadOnly Property StatusChangedBy() As Integer
				Get
					Return GartaNiaDB.GetInteger(Me._StatusChangedBy)
				End Get
			End Property
			Public ReadOnly Property StatusChangedBy_Name() As String
				Get
					Return GartaNiaDB.GetString(Me._StatusChangedBy_Name)
				End Get
			End Property
			Public ReadOnly Property ColumnView() As Integer
				Get
					Return GartaNiaDB.GetInteger(Me._ColumnView)
				End Get
			End Property
			''' <summary>
			''' The Integer from GetInteger is converted implicitly to DiscardingState on return.
			''' Visual Basic does not check that the number matches a defined member, so an
			''' unexpected stored value passes through as an undefined enum value instead of
			''' failing.
			''' </summary>
			Public ReadOnly Property AutomaticDiscardingState() As DiscardingState
				Get
					Return GartaNiaDB.GetInteger(Me._AutomaticDiscardingState)
				End Get
			End Property
			''' <summary>
			''' The date that goes with AutomaticDiscardingState; like the other dates here, it is a
			''' non-nullable DateTime.
			''' </summary>
			Public ReadOnly Property AutomaticDiscardedDate() As System.DateTime
				Get
					Return GartaNiaDB.GetDateTime(Me._AutomaticDiscardedDate)
				End Get
			End Property
			Public ReadOnly Property IdentityType() As Integer
				Get
					Return GartaNiaDB.GetInteger(Me._IdentityType)
				End Get
			End Property
			''' <summary>
			''' identityValue is a String while IdentityType and IdentityContactId are Integers, so
			''' the three identity columns are read through different helpers.
			''' </summary>
			Public ReadOnly Property identityValue() As String
				Get
					Return GartaNiaDB.GetString(Me._identityValue)
				End Get
			End Property
			Public ReadOnly Property IdentityContactId() As Integer
				Get
					Return GartaNiaDB.GetInteger(Me._IdentityContactId)
				End Get
			End Property
#End Region

		End Class
#End Region

		' LoadFilesByPartOfNumber

#Region "File_LoadFilesByPartOfNumber"
		''' <summary>
		''' Class to access the file table rows
		''' </summary>
		''' <remarks></remarks>
		Private Class File_LoadFilesByPartOfNumber
			Inherits Provider.StoredProcedureWrapperBase
			''' <summary>
			''' Thirty-three ordinal fields. They match the by-number wrapper up to Number, then add
			''' Responsible, DocumentCount, the offline and synchronization columns, and leave out
			''' the discarding and identity columns.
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
			Private _CreatedBy_Name As Integer
			Private _LastEdited As Integer
			Private _LastEditedBy As Integer
			Private _LastEditedBy_Name As Integer
			Private _IsLockedBy As Integer
			Private _CustomData As Integer
			Private _SearchData As Integer
			Private _Description As Integer
			Private _Number As Integer
			Private _Responsible As Integer
			Private _Status As Integer
			Private _StatusChanged As Integer
			Private _StatusChangedBy As Integer
			Private _StatusChangedBy_Name As Integer
			Private _DocumentCount As Integer
			Private _IsOffline As Integer
			Private _SynchronizeSource As Integer
			Private _SynchronizeIdentifier As Integer
			Private _FullOffline As Integer
			Private _ColumnView As Integer

			''' <summary>
			''' Standard constructor of the file_LoadFilesByPartOfNumber class
			''' </summary>
			''' <remarks></remarks>
			Public Sub New(ByVal dataReader As Microsoft.Data.SqlClient.SqlDataReader)
				' Nothing in this constructor assigns the ordinal fields. Within this class, only
				' GetOrdinal sets them.
				MyBase.New(dataReader)
			End Sub

			''' <summary>
			''' Create ordinals
			''' </summary>
			''' <remarks></remarks>
			Protected Overrides Sub GetOrdinal()
				' Each name must match a column the procedure returns. A single missing name makes
				' GetOrdinal throw, which leaves the fields after it with whatever values they
				' held before.
				Me._FileID = GartaNiaDB.SQLDataReader.GetOrdinal("FileID")
				Me._RefNodeId = GartaNiaDB.SQLDataReader.GetOrdinal("RefNodeId")
				Me._NodeType = GartaNiaDB.SQLDataReader.GetOrdinal("NodeType")
				Me._OUId = GartaNiaDB.SQLDataReader.GetOrdinal("OUId")
				Me._RefFileId = GartaNiaDB.SQLDataReader.GetOrdinal("RefFileId")
				Me._Year = GartaNiaDB.SQLDataReader.GetOrdinal("Year")
				Me._Sequence = GartaNiaDB.SQLDataReader.GetOrdinal("Sequence")
				Me._Title = GartaNiaDB.SQLDataReader.GetOrdinal("Title")
				Me._Type = GartaNiaDB.SQLDataReader.GetOrdinal("Type")
				Me._Sort = GartaNiaDB.SQLDataReader.GetOrdinal("Sort")
				Me._GUID = GartaNiaDB.SQLDataReader.GetOrdinal("GUID")
				Me._Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
				Me._CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
				Me._CreatedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy_Name")
				Me._LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("LastEdited")
				Me._LastEditedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy")
				Me._LastEditedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy_Name")
				Me._IsLockedBy = GartaNiaDB.SQLDataReader.GetOrdinal("IsLockedBy")
				Me._CustomData = GartaNiaDB.SQLDataReader.GetOrdinal("CustomData")
				Me._SearchData = GartaNiaDB.SQLDataReader.GetOrdinal("SearchData")
				Me._Description = GartaNiaDB.SQLDataReader.GetOrdinal("Description")
				Me._Number = GartaNiaDB.SQLDataReader.GetOrdinal("Number")
				' Responsible is resolved here and in the metaform wrapper, but not by the
				' by-number wrapper.
				Me._Responsible = GartaNiaDB.SQLDataReader.GetOrdinal("Responsible")
				Me._Status = GartaNiaDB.SQLDataReader.GetOrdinal("Status")
				Me._StatusChanged = GartaNiaDB.SQLDataReader.GetOrdinal("StatusChanged")
				Me._StatusChangedBy = GartaNiaDB.SQLDataReader.GetOrdinal("StatusChangedBy")
				Me._StatusChangedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("StatusChangedBy_Name")
				' DocumentCount, IsOffline and FullOffline are resolved here but not in the
				' metaform wrapper, which otherwise shares this column set.
				Me._DocumentCount = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentCount")
				Me._IsOffline = GartaNiaDB.SQLDataReader.GetOrdinal("IsOffline")
				' SynchronizeSource is exposed as an Integer and SynchronizeIdentifier as a
				' String, so the pair is read through different helpers.
				Me._SynchronizeSource = GartaNiaDB.SQLDataReader.GetOrdinal("SynchronizeSource")
				Me._SynchronizeIdentifier = GartaNiaDB.SQLDataReader.GetOrdinal("SynchronizeIdentifier")
				Me._FullOffline = GartaNiaDB.SQLDataReader.GetOrdinal("FullOffline")
				Me._ColumnView = GartaNiaDB.SQLDataReader.GetOrdinal("ColumnView")
			End Sub

			''' <summary>
			''' Access to the columns
			''' </summary>
			''' <remarks></remarks>
#Region "Access to the table columns"
			''' <summary>
			''' Same accessor pattern as the other wrappers: each property indexes the reader with
			''' the ordinal stored by GetOrdinal.
			''' </summary>
			Public ReadOnly Property FileID() As Integer
				Get
					Return GartaNiaDB.GetInteger(Me._FileID)
				End Get
			End Property
			Public ReadOnly Property RefNodeId() As Integer
				Get
					Return GartaNiaDB.GetInteger(Me._RefNodeId)
				End Get
			End Property
			Public ReadOnly Property NodeType() As Integer
				Get
					Return GartaNiaDB.GetInteger(Me._NodeType)
				End Get
			End Property
			Public ReadOnly Property OUId() As Integer
				Get
					Return GartaNiaDB.GetInteger(Me._OUId)
				End Get
			End Property
			Public ReadOnly Property RefFileId() As Integer
				Get
					Return GartaNiaDB.GetInteger(Me._RefFileId)
				End Get
			End Property
			Public ReadOnly Property Year() As Integer
				Get
					Return GartaNiaDB.GetInteger(Me._Year)
				End Get
			End Property
			Public ReadOnly Property Sequence() As Integer
				Get
					Return GartaNiaDB.GetInteger(Me._Sequence)
				End Get
			End Property
			Public ReadOnly Property Title() As String
				Get
					Return GartaNiaDB.GetString(Me._Title)
				End Get
			End Property
			Public ReadOnly Property Type() As Integer
				Get
					Return GartaNiaDB.GetInteger(Me._Type)
				End Get
			End Property
			Public ReadOnly Property Sort() As Double
				Get
					Return GartaNiaDB.GetDouble(Me._Sort)
				End Get
			End Property
			Public ReadOnly Property GUID() As String
				Get
					Return GartaNiaDB.SQLDataReader(Me._GUID).ToString()
				End Get
			End Property
			Public ReadOnly Property Created() As System.DateTime
				Get
					Return GartaNiaDB.GetDateTime(Me._Created)
				End Get
			End Property
			Public ReadOnly Property CreatedBy() As Integer
				Get
					Return GartaNiaDB.GetInteger(Me._CreatedBy)
				End Get
			End Property
			Public ReadOnly Property CreatedBy_Name() As String
				Get
					Return GartaNiaDB.GetString(Me._CreatedBy_Name)
				End Get
			End Property
			Public ReadOnly Property LastEdited() As System.DateTime
				Get
					Return GartaNiaDB.GetDateTime(Me._LastEdited)
				End Get
			End Property
			Public ReadOnly Property LastEditedBy() As Integer
				Get
					Return GartaNiaDB.GetInteger(Me._LastEditedBy)
				End Get
			End Property
			Public ReadOnly Property LastEditedBy_Name() As String
				Get
					Return GartaNiaDB.GetString(Me._LastEditedBy_Name)
				End Get
			End Property
			Public ReadOnly Property IsLockedBy() As Integer
				Get
					Return GartaNiaDB.GetInteger(Me._IsLockedBy)
				End Get
			End Property
			Public ReadOnly Property CustomData() As String
				Get
					Return GartaNiaDB.GetString(Me._CustomData)
				End Get
			End Property
			Public ReadOnly Property SearchData() As String
				Get
					Return GartaNiaDB.GetString(Me._SearchData)
				End Get
			End Property
			Public ReadOnly Property Description() As String
				Get
					Return GartaNiaDB.GetString(Me._Description)
				End Get
			End Property
			Public ReadOnly Property Number() As String
				Get
					Return GartaNiaDB.GetString(Me._Number)
				End Get
			End Property
			''' <summary>
			''' Responsible is returned as an Integer id.
			''' </summary>
			Public ReadOnly Property Responsible() As Integer
				Get
					Return GartaNiaDB.GetInteger(Me._Responsible)
				End Get
			End Property
			Public ReadOnly Property Status() As Integer
				Get
					Return GartaNiaDB.GetInteger(Me._Status)
				End Get
			End Property
			Public ReadOnly Property StatusChanged() As System.DateTime
				Get
					Return GartaNiaDB.GetDateTime(Me._StatusChanged)
				End Get
			End Property
			Public ReadOnly Property StatusChangedBy() As Integer
				Get
					Return GartaNiaDB.GetInteger(Me._StatusChangedBy)
				End Get
			End Property
			Public ReadOnly Property StatusChangedBy_Name() As String
				Get
					Return GartaNiaDB.GetString(Me._StatusChangedBy_Name)
				End Get
			End Property
			''' <summary>
			''' DocumentCount arrives already computed in the row; nothing here counts documents.
			''' </summary>
			Public ReadOnly Property DocumentCount() As Integer
				Get
					Return GartaNiaDB.GetInteger(Me._DocumentCount)
				End Get
			End Property
			Public ReadOnly Property IsOffline() As Integer
				Get
					Return GartaNiaDB.GetInteger(Me._IsOffline)
				End Get
			End Property
			Public ReadOnly Property SynchronizeSource() As Integer
				Get
					Return GartaNiaDB.GetInteger(Me._SynchronizeSource)
				End Get
			End Property
			''' <summary>
			''' SynchronizeIdentifier is a String, so it is not limited to numeric identifiers.
			''' </summary>
			Public ReadOnly Property SynchronizeIdentifier() As String
				Get
					Return GartaNiaDB.GetString(Me._SynchronizeIdentifier)
				End Get
			End Property
			Public ReadOnly Property FullOffline() As Integer
				Get
					Return GartaNiaDB.GetInteger(Me._FullOffline)
				End Get
			End Property
			''' <summary>
			''' ColumnView closes this column set. Like OUId and Description, it is read by every
			''' wrapper in this file with the same type each time.
			''' </summary>
			Public ReadOnly Property ColumnView() As Integer
				Get
					Return GartaNiaDB.GetInteger(Me._ColumnView)
				End Get
			End Property
#End Region

		End Class

#End Region

		'LoadByMetaformField

#Region "FileLoadByMetaformField"
		''' <summary>
		''' Class to access the file table rows
		''' </summary>
		''' <remarks></remarks>
		Private Class FileLoadByMetaformField
			Inherits Provider.StoredProcedureWrapperBase

			''' <summary>
			''' Thirty ordinal fields: the part-of-number set without DocumentCount, IsOffline and
			''' FullOffline. Rows from this procedure therefore carry no document count or offline
			''' flags.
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
			Private _CreatedBy_Name As Integer
			Private _LastEdited As Integer
			Private _LastEditedBy As Integer
			Private _LastEditedBy_Name As Integer
			Private _IsLockedBy As Integer
			Private _CustomData As Integer
			Private _SearchData As Integer
			Private _Description As Integer
			Private _Number As Integer
			Private _Responsible As Integer
			Private _Status As Integer
			Private _StatusChanged As Integer
			Private _StatusChangedBy As Integer
			Private _StatusChangedBy_Name As Integer
			Private _SynchronizeSource As Integer
			Private _SynchronizeIdentifier As Integer
			Private _ColumnView As Integer

			''' <summary>
			''' Standard constructor of the file_LoadByMetaformField class
			''' </summary>
			''' <remarks></remarks>
			Public Sub New(ByVal dataReader As Microsoft.Data.SqlClient.SqlDataReader)
				' The reader is forwarded to the base wrapper exactly as given.
				MyBase.New(dataReader)
			End Sub

			''' <summary>
			''' Create ordinals
			''' </summary>
			''' <remarks></remarks>
			Protected Overrides Sub GetOrdinal()
				' Thirty lookups, one for each field above. Responsible and the two
				' synchronization columns are included, and every name must exist in this
				' procedure's result.
				Me._FileID = GartaNiaDB.SQLDataReader.GetOrdinal("FileID")
				Me._RefNodeId = GartaNiaDB.SQLDataReader.GetOrdinal("RefNodeId")
				Me._NodeType = GartaNiaDB.SQLDataReader.GetOrdinal("NodeType")
				Me._OUId = GartaNiaDB.SQLDataReader.GetOrdinal("OUId")
				Me._RefFileId = GartaNiaDB.SQLDataReader.GetOrdinal("RefFileId")
				Me._Year = GartaNiaDB.SQLDataReader.GetOrdinal("Year")
				Me._Sequence = GartaNiaDB.SQLDataReader.GetOrdinal("Sequence")
				Me._Title = GartaNiaDB.SQLDataReader.GetOrdinal("Title")
				Me._Type = GartaNiaDB.SQLDataReader.GetOrdinal("Type")
				Me._Sort = GartaNiaDB.SQLDataReader.GetOrdinal("Sort")
				Me._GUID = GartaNiaDB.SQLDataReader.GetOrdinal("GUID")
				Me._Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
				Me._CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
				Me._CreatedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy_Name")
				Me._LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("LastEdited")
				Me._LastEditedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy")
				Me._LastEditedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy_Name")
				Me._IsLockedBy = GartaNiaDB.SQLDataReader.GetOrdinal("IsLockedBy")
				Me._CustomData = GartaNiaDB.SQLDataReader.GetOrdinal("CustomData")
				Me._SearchData = GartaNiaDB.SQLDataReader.GetOrdinal("SearchData")
				Me._Description = GartaNiaDB.SQLDataReader.GetOrdinal("Description")
				Me._Number = GartaNiaDB.SQLDataReader.GetOrdinal("Number")
				Me._Responsible = GartaNiaDB.SQLDataReader.GetOrdinal("Responsible")
				Me._Status = GartaNiaDB.SQLDataReader.GetOrdinal("Status")
				Me._StatusChanged = GartaNiaDB.SQLDataReader.GetOrdinal("StatusChanged")
				Me._StatusChangedBy = GartaNiaDB.SQLDataReader.GetOrdinal("StatusChangedBy")
				Me._StatusChangedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("StatusChangedBy_Name")
				' The synchronization pair is resolved here and in the part-of-number wrapper
				' only.
				Me._SynchronizeSource = GartaNiaDB.SQLDataReader.GetOrdinal("SynchronizeSource")
				Me._SynchronizeIdentifier = GartaNiaDB.SQLDataReader.GetOrdinal("SynchronizeIdentifier")
				Me._ColumnView = GartaNiaDB.SQLDataReader.GetOrdinal("ColumnView")
			End Sub

			''' <summary>
			''' Access to the columns
			''' </summary>
			''' <remarks></remarks>
#Region "Access to the table columns"
			''' <summary>
			''' FileID is read as an Integer at the ordinal resolved from the FileID column.
			''' </summary>
			Public ReadOnly Property FileID() As Integer
				Get
					Return GartaNiaDB.GetInteger(Me._FileID)
				End Get
			End Property
			Public ReadOnly Property RefNodeId() As Integer
				Get
					Return GartaNiaDB.GetInteger(Me._RefNodeId)
				End Get
			End Property
			Public ReadOnly Property NodeType() As Integer
				Get
					Return GartaNiaDB.GetInteger(Me._NodeType)
				End Get
			End Property
			Public ReadOnly Property OUId() As Integer
				Get
					Return GartaNiaDB.GetInteger(Me._OUId)
				End Get
			End Property
			Public ReadOnly Property RefFileId() As Integer
				Get
					Return GartaNiaDB.GetInteger(Me._RefFileId)
				End Get
			End Property
			Public ReadOnly Property Year() As Integer
				Get
					Return GartaNiaDB.GetInteger(Me._Year)
				End Get
			End Property
			Public ReadOnly Property Sequence() As Integer
				Get
					Return GartaNiaDB.GetInteger(Me._Sequence)
				End Get
			End Property
			Public ReadOnly Property Title() As String
				Get
					Return GartaNiaDB.GetString(Me._Title)
				End Get
			End Property
			Public ReadOnly Property Type() As Integer
				Get
					Return GartaNiaDB.GetInteger(Me._Type)
				End Get
			End Property
			''' <summary>
			''' Sort uses GetDouble here as well, so values keep the same fractional precision as in
			''' the other wrappers.
			''' </summary>
			Public ReadOnly Property Sort() As Double
				Get
					Return GartaNiaDB.GetDouble(Me._Sort)
				End Get
			End Property
			''' <summary>
			''' GUID again comes from the reader's indexer rather than a typed helper, so its text
			''' form follows the column's own ToString.
			''' </summary>
			Public ReadOnly Property GUID() As String
				Get
					Return GartaNiaDB.SQLDataReader(Me._GUID).ToString()
				End Get
			End Property
			Public ReadOnly Property Created() As System.DateTime
				Get
					Return GartaNiaDB.GetDateTime(Me._Created)
				End Get
			End Property
			Public ReadOnly Property CreatedBy() As Integer
				Get
					Return GartaNiaDB.GetInteger(Me._CreatedBy)
				End Get
			End Property
			Public ReadOnly Property CreatedBy_Name() As String
				Get
					Return GartaNiaDB.GetString(Me._CreatedBy_Name)
				End Get
			End Property
			Public ReadOnly Property LastEdited() As System.DateTime
				Get
					Return GartaNiaDB.GetDateTime(Me._LastEdited)
				End Get
			End Property
			Public ReadOnly Property LastEditedBy() As Integer
				Get
					Return GartaNiaDB.GetInteger(Me._LastEditedBy)
				End Get
			End Property
			Public ReadOnly Property LastEditedBy_Name() As String
				Get
					Return GartaNiaDB.GetString(Me._LastEditedBy_Name)
				End Get
			End Property
			Public ReadOnly Property IsLockedBy() As Integer
				Get
					Return GartaNiaDB.GetInteger(Me._IsLockedBy)
				End Get
			End Property
			Public ReadOnly Property CustomData() As String
				Get
					Return GartaNiaDB.GetString(Me._CustomData)
				End Get
			End Property
			Public ReadOnly Property SearchData() As String
				Get
					Return GartaNiaDB.GetString(Me._SearchData)
				End Get
			End Property
			Public ReadOnly Property Description() As String
				Get
					Return GartaNiaDB.GetString(Me._Description)
				End Get
			End Property
			Public ReadOnly Property Number() As String
				Get
					Return GartaNiaDB.GetString(Me._Number)
				End Get
			End Property
			Public ReadOnly Property Responsible() As Integer
				Get
					Return GartaNiaDB.GetInteger(Me._Responsible)
				End Get
			End Property
			Public ReadOnly Property Status() As Integer
				Get
					Return GartaNiaDB.GetInteger(Me._Status)
				End Get
			End Property
			Public ReadOnly Property StatusChanged() As System.DateTime
				Get
					Return GartaNiaDB.GetDateTime(Me._StatusChanged)
				End Get
			End Property
			Public ReadOnly Property StatusChangedBy() As Integer
				Get
					Return GartaNiaDB.GetInteger(Me._StatusChangedBy)
				End Get
			End Property
			Public ReadOnly Property StatusChangedBy_Name() As String
				Get
					Return GartaNiaDB.GetString(Me._StatusChangedBy_Name)
				End Get
			End Property
			''' <summary>
			''' SynchronizeSource is an Integer here and SynchronizeIdentifier is a String below,
			''' matching the part-of-number wrapper.
			''' </summary>
			Public ReadOnly Property SynchronizeSource() As Integer
				Get
					Return GartaNiaDB.GetInteger(Me._SynchronizeSource)
				End Get
			End Property
			Public ReadOnly Property SynchronizeIdentifier() As String
				Get
					Return GartaNiaDB.GetString(Me._SynchronizeIdentifier)
				End Get
			End Property
			Public ReadOnly Property ColumnView() As Integer
				Get
					Return GartaNiaDB.GetInteger(Me._ColumnView)
				End Get
			End Property
#End Region

		End Class
#End Region

		'  FileTryFindFileByName
#Region "FileTryFindFileByName"
		''' <summary>
		''' Class to access the file table rows
		''' </summary>
		''' <remarks></remarks>
		Private Class FileTryFindFileByName
			Inherits Provider.StoredProcedureWrapperBase

			''' <summary>
			''' Sixteen ordinal fields, the smallest set in this file. There are no RefFileId, Year,
			''' Sequence, Type, Number, status, CustomData, SearchData or IsLockedBy columns, but
			''' there is an IsImageFolder flag that no other wrapper here reads.
			''' </summary>
			Private _FileID As Integer
			Private _RefNodeId As Integer
			Private _NodeType As Integer
			Private _OUId As Integer
			Private _Title As Integer
			Private _Description As Integer
			Private _Sort As Integer
			Private _GUID As Integer
			Private _Created As Integer
			Private _CreatedBy As Integer
			Private _CreatedBy_Name As Integer
			Private _LastEdited As Integer
			Private _LastEditedBy As Integer
			Private _LastEditedBy_Name As Integer
			Private _IsImageFolder As Integer
			Private _ColumnView As Integer

			''' <summary>
			''' Standard constructor of the FileTryFindFileByName class
			''' </summary>
			''' <remarks></remarks>
			Public Sub New(ByVal dataReader As Microsoft.Data.SqlClient.SqlDataReader)
				' Construction only forwards the reader, the same as in the other wrappers.
				MyBase.New(dataReader)
			End Sub

			''' <summary>
			''' Create ordinals
			''' </summary>
			''' <remarks></remarks>
			Protected Overrides Sub GetOrdinal()
				' The column is looked up as FileId while the other wrappers ask for FileID.
				' SqlDataReader.GetOrdinal tries an exact match first and then a case-insensitive
				' one, so either spelling finds a column with that name.
				Me._FileID = GartaNiaDB.SQLDataReader.GetOrdinal("FileId")
				Me._RefNodeId = GartaNiaDB.SQLDataReader.GetOrdinal("RefNodeId")
				Me._NodeType = GartaNiaDB.SQLDataReader.GetOrdinal("NodeType")
				Me._OUId = GartaNiaDB.SQLDataReader.GetOrdinal("OUId")
				Me._Title = GartaNiaDB.SQLDataReader.GetOrdinal("Title")
				Me._Description = GartaNiaDB.SQLDataReader.GetOrdinal("Description")
				Me._Sort = GartaNiaDB.SQLDataReader.GetOrdinal("Sort")
				Me._GUID = GartaNiaDB.SQLDataReader.GetOrdinal("GUID")
				Me._Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
				Me._CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
				Me._CreatedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy_Name")
				Me._LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("LastEdited")
				Me._LastEditedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy")
				Me._LastEditedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy_Name")
				' IsImageFolder is the only column this wrapper adds beyond those shared with the
				' larger file wrappers.
				Me._IsImageFolder = GartaNiaDB.SQLDataReader.GetOrdinal("IsImageFolder")
				Me._ColumnView = GartaNiaDB.SQLDataReader.GetOrdinal("ColumnView")
			End Sub

			''' <summary>
			''' Access to the columns
			''' </summary>
			''' <remarks></remarks>
#Region "Access to the table columns"
			''' <summary>
			''' FileId reads the ordinal kept in _FileID. Other wrappers spell the property FileID,
			''' and Visual Basic's case-insensitive identifiers let callers use either spelling.
			''' </summary>
			Public ReadOnly Property FileId() As Integer
				Get
					Return GartaNiaDB.GetInteger(Me._FileID)
				End Get
			End Property
			Public ReadOnly Property RefNodeId() As Integer
				Get
					Return GartaNiaDB.GetInteger(Me._RefNodeId)
				End Get
			End Property
			Public ReadOnly Property NodeType() As Integer
				Get
					Return GartaNiaDB.GetInteger(Me._NodeType)
				End Get
			End Property
			Public ReadOnly Property OUId() As Integer
				Get
					Return GartaNiaDB.GetInteger(Me._OUId)
				End Get
			End Property
			Public ReadOnly Property Title() As String
				Get
					Return GartaNiaDB.GetString(Me._Title)
				End Get
			End Property
			Public ReadOnly Property Description() As String
				Get
					Return GartaNiaDB.GetString(Me._Description)
				End Get
			End Property
			''' <summary>
			''' Sort is a Double here too, so it is ordered in the same way as in the other
			''' wrappers.
			''' </summary>
			Public ReadOnly Property Sort() As Double
				Get
					Return GartaNiaDB.GetDouble(Me._Sort)
				End Get
			End Property
			''' <summary>
			''' GUID is read raw from the indexer and converted with ToString, as in the other
			''' wrappers, so it comes back as text rather than a Guid.
			''' </summary>
			Public ReadOnly Property GUID() As String
				Get
					Return GartaNiaDB.SQLDataReader(Me._GUID).ToString()
				End Get
			End Property
			Public ReadOnly Property Created() As System.DateTime
				Get
					Return GartaNiaDB.GetDateTime(Me._Created)
				End Get
			End Property
			Public ReadOnly Property CreatedBy() As Integer
				Get
					Return GartaNiaDB.GetInteger(Me._CreatedBy)
				End Get
			End Property
			Public ReadOnly Property CreatedBy_Name() As String
				Get
					Return GartaNiaDB.GetString(Me._CreatedBy_Name)
				End Get
			End Property
			Public ReadOnly Property LastEdited() As System.DateTime
				Get
					Return GartaNiaDB.GetDateTime(Me._LastEdited)
				End Get
			End Property
			Public ReadOnly Property LastEditedBy() As Integer
				Get
					Return GartaNiaDB.GetInteger(Me._LastEditedBy)
				End Get
			End Property
			Public ReadOnly Property LastEditedBy_Name() As String
				Get
					Return GartaNiaDB.GetString(Me._LastEditedBy_Name)
				End Get
			End Property
			''' <summary>
			''' IsImageFolder is read through GetBoolean and comes back as True or False, unlike the
			''' Integer offline columns elsewhere in this file.
			''' </summary>
			Public ReadOnly Property IsImageFolder() As Boolean
				Get
					Return GartaNiaDB.GetBoolean(Me._IsImageFolder)
				End Get
			End Property
			''' <summary>
			''' ColumnView is the last of the sixteen accessors and is read as an Integer, as in
			''' every other wrapper here.
			''' </summary>
			Public ReadOnly Property ColumnView() As Integer
				Get
					Return GartaNiaDB.GetInteger(Me._ColumnView)
				End Get
			End Property
#End Region

		End Class
#End Region

	End Class

End Namespace

' Reads the rows returned by five stored procedures through typed wrapper classes nested in
' Document: deleted native documents, deleted agenda items, stream documents, document versions
' for PDF conversion, and letter merge sources. Each wrapper inherits StoredProcedureWrapperBase
' and has a GetOrdinal override that stores the position of each named column in a private Int32
' field. Read-only properties pass those stored positions to the inherited getters GetInteger,
' GetString, GetBoolean, GetDateTime or GetLong, and return the value from the row that
' GartaNiaDB.SQLDataReader currently stands on. The positions must be assigned before any property
' is read. Option Strict On requires explicit CType casts wherever an integer becomes an enum.
Option Strict On

Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.Logger
Imports GartaNia.Fundamentals.Model.Providers.Database
Imports GartaNia.Fundamentals.Model.Web
Imports GartaNia.Fundamentals.Model.Providers
Imports System.Web
Imports Microsoft.Data.SqlClient
Imports Newtonsoft.Json
Imports GartaNia.Fundamentals.Model.LogErrorSent
Imports GartaNia.Fundamentals.Contexts
Imports GartaNia.Fundamentals.Contexts.ClientApplication
Imports GartaNia.Fundamentals.Model.CPRServices

Namespace Model.Providers.Database
	Partial Public Class Document
		Inherits GartaNia.Fundamentals.Model.Providers.Document

#Region "LoadAllDeletedNativeDocuments"
		Partial Private Class LoadAllDeletedNativeDocuments
			Inherits Provider.StoredProcedureWrapperBase
			''' <summary>
			''' Looks up each column position once by name, so the properties can read by index on
			''' every row. Every name listed must exist in the procedure's result set.
			''' SqlDataReader.GetOrdinal throws IndexOutOfRangeException for a missing name, so
			''' renaming a column on the database side breaks this class before any value is read.
			''' The order of these calls does not matter because lookup is by name, and reordering
			''' the procedure's columns needs no change here.
			''' </summary>
			Protected Overrides Sub GetOrdinal()
				' SqlDataReader.GetOrdinal tries a case-sensitive match first and then a
				' case-insensitive one. A column returned as documentid would therefore still bind
				' here, and changing only the letter case on the database side does not break the
				' lookup.
				_DocumentId = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentId")
				_RefNodeId = GartaNiaDB.SQLDataReader.GetOrdinal("RefNodeId")
				_NodeType = GartaNiaDB.SQLDataReader.GetOrdinal("NodeType")
				_FileId = GartaNiaDB.SQLDataReader.GetOrdinal("FileId")
				_Title = GartaNiaDB.SQLDataReader.GetOrdinal("Title")
				_Number = GartaNiaDB.SQLDataReader.GetOrdinal("Number")
				_Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
				' Created and LastEdited are exposed through GetDateTime, and the user who made
				' each change is exposed twice: once as an id and once as a display name. Each id
				' and name pair comes from the same row, so the two agree only as far as the
				' procedure's result agrees.
				_Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
				_CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
				_CreatedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy_Name")
				_LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("LastEdited")
				_LastEditedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy")
				_LastEditedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy_Name")
				' DeletedRefNodeId and RefNodeId are both Int32 and are kept apart only by name.
				' If the two names were swapped, the properties would silently return each other's
				' node values, and no type error would reveal it.
				_DeletedRefNodeId = GartaNiaDB.SQLDataReader.GetOrdinal("DeletedRefNodeId")
				_DeletedNodeType = GartaNiaDB.SQLDataReader.GetOrdinal("DeletedNodeType")
				_Deleted = GartaNiaDB.SQLDataReader.GetOrdinal("Deleted")
				_Extension = GartaNiaDB.SQLDataReader.GetOrdinal("Extension")
			End Sub
			''' <summary>
			''' Each property reads the row the reader currently stands on. A value that is needed
			''' after the reader moves to the next row has to be copied out first.
			''' </summary>
			Public ReadOnly Property DocumentId() As Int32
				Get
					' The getter does not cache anything. Reading DocumentId twice on the same row
					' goes back to the reader twice through GetInteger with the stored position.
					Return GetInteger(_DocumentId)
				End Get
			End Property
			Public ReadOnly Property RefNodeId() As Int32
				Get
					Return GetInteger(_RefNodeId)
				End Get
			End Property
			''' <summary>
			''' NodeType is returned as a plain Int32 and is not cast to an enum, so callers compare
			''' it against numbers.
			''' </summary>
			Public ReadOnly Property NodeType() As Int32
				Get
					Return GetInteger(_NodeType)
				End Get
			End Property
			Public ReadOnly Property FileId() As Int32
				Get
					Return GetInteger(_FileId)
				End Get
			End Property
			Public ReadOnly Property Title() As String
				Get
					Return GetString(_Title)
				End Get
			End Property
			Public ReadOnly Property Name() As String
				Get
					Return GetString(_Name)
				End Get
			End Property
			''' <summary>
			''' Number is returned as text, not as a numeric value. When rows are sorted by it, the
			''' string "10" sorts before "9", because the comparison runs character by character.
			''' </summary>
			Public ReadOnly Property Number() As String
				Get
					Return GetString(_Number)
				End Get
			End Property
			Public ReadOnly Property Created() As DateTime
				Get
					Return GetDateTime(_Created)
				End Get
			End Property
			Public ReadOnly Property CreatedBy() As Int32
				Get
					Return GetInteger(_CreatedBy)
				End Get
			End Property
			Public ReadOnly Property CreatedBy_Name() As String
				Get
					Return GetString(_CreatedBy_Name)
				End Get
			End Property
			Public ReadOnly Property LastEdited() As DateTime
				Get
					Return GetDateTime(_LastEdited)
				End Get
			End Property
			Public ReadOnly Property LastEditedBy() As Int32
				Get
					Return GetInteger(_LastEditedBy)
				End Get
			End Property
			Public ReadOnly Property LastEditedBy_Name() As String
				Get
					Return GetString(_LastEditedBy_Name)
				End Get
			End Property
			Public ReadOnly Property DeletedRefNodeId() As Int32
				Get
					Return GetInteger(_DeletedRefNodeId)
				End Get
			End Property
			Public ReadOnly Property DeletedNodeType() As Int32
				Get
					Return GetInteger(_DeletedNodeType)
				End Get
			End Property
			''' <summary>
			''' Deleted goes through GetBoolean, so the column has to hold a value that the getter
			''' turns into True or False, such as a SQL bit.
			''' </summary>
			Public ReadOnly Property Deleted() As Boolean
				Get
					Return GetBoolean(_Deleted)
				End Get
			End Property
			''' <summary>
			''' Extension is a separate text column. It is not derived from Name here, so the two
			''' can differ if the procedure returns them that way.
			''' </summary>
			Public ReadOnly Property Extension() As String
				Get
					Return GetString(_Extension)
				End Get
			End Property
		End Class
#End Region

#Region "LoadAllDeletedAgendaItems"
		''' <summary>
		''' Same columns as LoadAllDeletedNativeDocuments plus AgendaItemId. Title and FileId are
		''' looked up in the other order here, which changes nothing since positions come from
		''' names.
		''' </summary>
		Private Class LoadAllDeletedAgendaItems
			Inherits Provider.StoredProcedureWrapperBase
			''' <summary>
			''' The constructor only passes the reader to the base class. Both the lookups and the
			''' property reads in this class go through GartaNiaDB.SQLDataReader, not through the
			''' dataReader parameter directly.
			''' </summary>
			Public Sub New(ByVal dataReader As SqlDataReader)
				MyBase.New(dataReader)
			End Sub
			''' <summary>
			''' Adding a column takes three matching edits: the lookup here, a field for its
			''' position, and a property that reads it. A field that is declared but never assigned
			''' here stays 0, so its property reads the first column without any error.
			''' </summary>
			Protected Overrides Sub GetOrdinal()
				' The names match the first wrapper's list one for one. A column renamed on the
				' database side therefore has to be updated in both classes.
				_DocumentId = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentId")
				_RefNodeId = GartaNiaDB.SQLDataReader.GetOrdinal("RefNodeId")
				_NodeType = GartaNiaDB.SQLDataReader.GetOrdinal("NodeType")
				_Title = GartaNiaDB.SQLDataReader.GetOrdinal("Title")
				_FileId = GartaNiaDB.SQLDataReader.GetOrdinal("FileId")
				_Number = GartaNiaDB.SQLDataReader.GetOrdinal("Number")
				_Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
				_Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
				_CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
				_CreatedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy_Name")
				_LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("LastEdited")
				_LastEditedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy")
				_LastEditedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy_Name")
				_DeletedRefNodeId = GartaNiaDB.SQLDataReader.GetOrdinal("DeletedRefNodeId")
				_DeletedNodeType = GartaNiaDB.SQLDataReader.GetOrdinal("DeletedNodeType")
				_Deleted = GartaNiaDB.SQLDataReader.GetOrdinal("Deleted")
				_Extension = GartaNiaDB.SQLDataReader.GetOrdinal("Extension")
				' AgendaItemId must be in the result set like every other name. If it is absent,
				' the whole lookup fails, not just this property.
				_AgendaItemId = GartaNiaDB.SQLDataReader.GetOrdinal("AgendaItemId")
			End Sub
			''' <summary>
			''' Each field holds a zero-based column position, not a column value. For example, if
			''' DocumentId is the first column, _DocumentId holds 0.
			''' </summary>
			Private _DocumentId As Int32
			Private _RefNodeId As Int32
			Private _NodeType As Int32
			Private _Title As Int32
			Private _FileId As Int32
			Private _Number As Int32
			Private _Name As Int32
			Private _Created As Int32
			Private _CreatedBy As Int32
			Private _CreatedBy_Name As Int32
			Private _LastEdited As Int32
			Private _LastEditedBy As Int32
			Private _LastEditedBy_Name As Int32
			Private _DeletedRefNodeId As Int32
			Private _DeletedNodeType As Int32
			Private _Deleted As Int32
			Private _Extension As Int32
			''' <summary>
			''' _AgendaItemId is the only field this wrapper has beyond the deleted-document
			''' columns.
			''' </summary>
			Private _AgendaItemId As Int32
			''' <summary>
			''' These properties read their columns through the same typed getters as the first
			''' wrapper. A caller can therefore handle rows from both procedures with the same
			''' property names, apart from AgendaItemId.
			''' </summary>
			Public ReadOnly Property DocumentId() As Int32
				Get
					Return GetInteger(_DocumentId)
				End Get
			End Property
			Public ReadOnly Property RefNodeId() As Int32
				Get
					Return GetInteger(_RefNodeId)
				End Get
			End Property
			Public ReadOnly Property NodeType() As Int32
				Get
					Return GetInteger(_NodeType)
				End Get
			End Property
			Public ReadOnly Property Title() As String
				Get
					Return GetString(_Title)
				End Get
			End Property
			Public ReadOnly Property FileId() As Int32
				Get
					Return GetInteger(_FileId)
				End Get
			End Property
			Public ReadOnly Property Number() As String
				Get
					Return GetString(_Number)
				End Get
			End Property
			Public ReadOnly Property Name() As String
				Get
					Return GetString(_Name)
				End Get
			End Property
			Public ReadOnly Property Created() As DateTime
				Get
					Return GetDateTime(_Created)
				End Get
			End Property
			Public ReadOnly Property CreatedBy() As Int32
				Get
					Return GetInteger(_CreatedBy)
				End Get
			End Property
			Public ReadOnly Property CreatedBy_Name() As String
				Get
					Return GetString(_CreatedBy_Name)
				End Get
			End Property
			Public ReadOnly Property LastEdited() As DateTime
				Get
					Return GetDateTime(_LastEdited)
				End Get
			End Property
			Public ReadOnly Property LastEditedBy() As Int32
				Get
					Return GetInteger(_LastEditedBy)
				End Get
			End Property
			Public ReadOnly Property LastEditedBy_Name() As String
				Get
					Return GetString(_LastEditedBy_Name)
				End Get
			End Property
			Public ReadOnly Property DeletedRefNodeId() As Int32
				Get
					Return GetInteger(_DeletedRefNodeId)
				End Get
			End Property
			Public ReadOnly Property DeletedNodeType() As Int32
				Get
					Return GetInteger(_DeletedNodeType)
				End Get
			End Property
			Public ReadOnly Property Deleted() As Boolean
				Get
					Return GetBoolean(_Deleted)
				End Get
			End Property
			Public ReadOnly Property Extension() As String
				Get
					Return GetString(_Extension)
				End Get
			End Property
			''' <summary>
			''' AgendaItemId is an Int32 and is read from the current row like the other properties.
			''' </summary>
			Public ReadOnly Property AgendaItemId() As Int32
				Get
					Return GetInteger(_AgendaItemId)
				End Get
			End Property
		End Class
#End Region

#Region "LoadStreamDocumentsByParentIdAndType"
		''' <summary>
		''' Each row combines the document columns with comment counts, the permission root, lock
		''' flags, and subscription and visit state. These all come from one result set and are read
		''' through the same positions.
		''' </summary>
		Private Class LoadStreamDocumentsByParentIdAndType
			Inherits Provider.StoredProcedureWrapperBase
			''' <summary>
			''' The reader handed to the base class here is the one whose result set the 29 lookups
			''' below are run against.
			''' </summary>
			Public Sub New(ByVal dataReader As SqlDataReader)
				MyBase.New(dataReader)
			End Sub
			''' <summary>
			''' All 29 names below must be present in the result set. One missing or renamed column
			''' makes GetOrdinal throw, and then no row can be read.
			''' </summary>
			Protected Overrides Sub GetOrdinal()
				_DocumentId = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentId")
				_RefNodeId = GartaNiaDB.SQLDataReader.GetOrdinal("RefNodeId")
				_NodeType = GartaNiaDB.SQLDataReader.GetOrdinal("NodeType")
				_FileId = GartaNiaDB.SQLDataReader.GetOrdinal("FileId")
				_Title = GartaNiaDB.SQLDataReader.GetOrdinal("Title")
				_Number = GartaNiaDB.SQLDataReader.GetOrdinal("Number")
				_Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
				_Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
				_CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
				_CreatedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy_Name")
				_LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("LastEdited")
				_LastEditedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy")
				_LastEditedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy_Name")
				' ActiveVersionWebCommentText is a single text value per document row, not a list
				' of comments. Each row carries one such text next to its two comment counts.
				_ActiveVersionWebCommentText = GartaNiaDB.SQLDataReader.GetOrdinal("ActiveVersionWebCommentText")
				' Both counts come from the same row, and their difference is the number of
				' deleted comments. For example, 5 with deleted and 3 without means 2 deleted.
				_WebCommentCountWithoutDeleted = GartaNiaDB.SQLDataReader.GetOrdinal("WebCommentCountWithoutDeleted")
				_WebCommentCountWithDeleted = GartaNiaDB.SQLDataReader.GetOrdinal("WebCommentCountWithDeleted")
				' Summary is a text column read through GetString, like Title and Name.
				_Summary = GartaNiaDB.SQLDataReader.GetOrdinal("Summary")
				' PermissionRootRecordId stays a plain Int32, while PermissionRootTableId is cast
				' to the TableId enum. The two are read from the same row and belong together.
				_PermissionRootRecordId = GartaNiaDB.SQLDataReader.GetOrdinal("PermissionRootRecordId")
				_PermissionRootTableId = GartaNiaDB.SQLDataReader.GetOrdinal("PermissionRootTableId")
				' PermissionsDisconnected is a separate flag from the permission root columns. The
				' root ids are still returned when this flag is True.
				_PermissionsDisconnected = GartaNiaDB.SQLDataReader.GetOrdinal("PermissionsDisconnected")
				' SqlServerUtcDate is repeated in every row and comes from the database server,
				' not from the machine running this code.
				_SqlServerUtcDate = GartaNiaDB.SQLDataReader.GetOrdinal("SqlServerUtcDate")
				' Status and FileStatus remain plain Int32 values, unlike VisitStatus, which is
				' cast to an enum. A comparison against them uses raw numbers.
				_Status = GartaNiaDB.SQLDataReader.GetOrdinal("Status")
				_FileStatus = GartaNiaDB.SQLDataReader.GetOrdinal("FileStatus")
				' UserSubscribed and NotAskUserToSubscribeWhenContribute are separate boolean
				' columns. This code does not derive one from the other, so any combination of the
				' two can appear.
				_UserSubscribed = GartaNiaDB.SQLDataReader.GetOrdinal("UserSubscribed")
				_NotAskUserToSubscribeWhenContribute = GartaNiaDB.SQLDataReader.GetOrdinal("NotAskUserToSubscribeWhenContribute")
				' VisitStatus and CommentsVisitStatus come from different columns but are both
				' cast to the same VisitStatus enum.
				_VisitStatus = GartaNiaDB.SQLDataReader.GetOrdinal("VisitStatus")
				_CommentsVisitStatus = GartaNiaDB.SQLDataReader.GetOrdinal("CommentsVisitStatus")
				' Locked and ParentFileIsLocked are two independent columns. A row can report
				' Locked False while ParentFileIsLocked is True, and nothing here combines them.
				_Locked = GartaNiaDB.SQLDataReader.GetOrdinal("Locked")
				_ParentFileIsLocked = GartaNiaDB.SQLDataReader.GetOrdinal("ParentFileIsLocked")
			End Sub
			''' <summary>
			''' Every field below stays 0 until GetOrdinal runs, and the property for a field reads
			''' whichever column sits at its stored position.
			''' </summary>
			Private _DocumentId As Int32
			Private _RefNodeId As Int32
			Private _NodeType As Int32
			Private _FileId As Int32
			Private _Title As Int32
			Private _Number As Int32
			Private _Name As Int32
			Private _Created As Int32
			Private _CreatedBy As Int32
			Private _CreatedBy_Name As Int32
			Private _LastEdited As Int32
			Private _LastEditedBy As Int32
			Private _LastEditedBy_Name As Int32
			Private _ActiveVersionWebCommentText As Int32
			Private _WebCommentCountWithoutDeleted As Int32
			Private _WebCommentCountWithDeleted As Int32
			Private _Summary As Int32
			Private _PermissionRootRecordId As Int32
			Private _PermissionRootTableId As Int32
			Private _PermissionsDisconnected As Int32
			Private _SqlServerUtcDate As Int32
			Private _Status As Int32
			Private _FileStatus As Int32
			Private _UserSubscribed As Int32
			Private _NotAskUserToSubscribeWhenContribute As Int32
			Private _VisitStatus As Int32
			Private _CommentsVisitStatus As Int32
			Private _Locked As Int32
			Private _ParentFileIsLocked As Int32
			Public ReadOnly Property DocumentId() As Int32
				Get
					Return GetInteger(_DocumentId)
				End Get
			End Property
			Public ReadOnly Property RefNodeId() As Int32
				Get
					Return GetInteger(_RefNodeId)
				End Get
			End Property
			Public ReadOnly Property NodeType() As Int32
				Get
					Return GetInteger(_NodeType)
				End Get
			End Property
			Public ReadOnly Property FileId() As Int32
				Get
					Return GetInteger(_FileId)
				End Get
			End Property
			Public ReadOnly Property Title() As String
				Get
					Return GetString(_Title)
				End Get
			End Property
			Public ReadOnly Property Name() As String
				Get
					Return GetString(_Name)
				End Get
			End Property
			Public ReadOnly Property Number() As String
				Get
					Return GetString(_Number)
				End Get
			End Property
			Public ReadOnly Property Created() As DateTime
				Get
					Return GetDateTime(_Created)
				End Get
			End Property
			Public ReadOnly Property CreatedBy() As Int32
				Get
					Return GetInteger(_CreatedBy)
				End Get
			End Property
			Public ReadOnly Property CreatedBy_Name() As String
				Get
					Return GetString(_CreatedBy_Name)
				End Get
			End Property
			Public ReadOnly Property LastEdited() As DateTime
				Get
					Return GetDateTime(_LastEdited)
				End Get
			End Property
			Public ReadOnly Property LastEditedBy() As Int32
				Get
					Return GetInteger(_LastEditedBy)
				End Get
			End Property
			Public ReadOnly Property LastEditedBy_Name() As String
				Get
					Return GetString(_LastEditedBy_Name)
				End Get
			End Property
			Public ReadOnly Property ActiveVersionWebCommentText() As String
				Get
					Return GetString(_ActiveVersionWebCommentText)
				End Get
			End Property
			''' <summary>
			''' The two count properties are read independently, and this class does not check that
			''' the count with deleted comments is at least the count without them.
			''' </summary>
			Public ReadOnly Property WebCommentCountWithoutDeleted() As Int32
				Get
					Return GetInteger(_WebCommentCountWithoutDeleted)
				End Get
			End Property
			Public ReadOnly Property WebCommentCountWithDeleted() As Int32
				Get
					Return GetInteger(_WebCommentCountWithDeleted)
				End Get
			End Property
			Public ReadOnly Property Summary() As String
				Get
					Return GetString(_Summary)
				End Get
			End Property
			Public ReadOnly Property PermissionRootRecordId() As Int32
				Get
					Return GetInteger(_PermissionRootRecordId)
				End Get
			End Property
			''' <summary>
			''' CType from Int32 to an enum does no range check. A number that TableId does not
			''' define passes through as an undefined value instead of raising an error, and
			''' comparisons against the named members then match none of them.
			''' </summary>
			Public ReadOnly Property PermissionRootTableId() As TableId
				Get
					' Under Option Strict On, converting from Int32 to TableId is narrowing, so
					' the explicit CType is required for the code to compile.
					Return CType(GetInteger(_PermissionRootTableId), TableId)
				End Get
			End Property
			Public ReadOnly Property PermissionsDisconnected() As Boolean
				Get
					Return GetBoolean(_PermissionsDisconnected)
				End Get
			End Property
			''' <summary>
			''' Because this value comes from the database server, subtracting a server-side time
			''' from it gives an age measured on one clock, for example 12:00 minus 11:45 gives a
			''' TimeSpan of 15 minutes. Using the local DateTime.Now instead would mix in the
			''' difference between the two clocks.
			''' </summary>
			Public ReadOnly Property SqlServerUtcDate() As DateTime
				Get
					Return GetDateTime(_SqlServerUtcDate)
				End Get
			End Property
			Public ReadOnly Property Status() As Int32
				Get
					Return GetInteger(_Status)
				End Get
			End Property
			Public ReadOnly Property FileStatus() As Int32
				Get
					Return GetInteger(_FileStatus)
				End Get
			End Property
			Public ReadOnly Property UserSubscribed() As Boolean
				Get
					Return GetBoolean(_UserSubscribed)
				End Get
			End Property
			Public ReadOnly Property NotAskUserToSubscribeWhenContribute() As Boolean
				Get
					Return GetBoolean(_NotAskUserToSubscribeWhenContribute)
				End Get
			End Property
			''' <summary>
			''' As with PermissionRootTableId, a number that VisitStatus does not define becomes an
			''' undefined value without an error. CommentsVisitStatus below follows the same rule.
			''' </summary>
			Public ReadOnly Property VisitStatus() As VisitStatus
				Get
					' The cast goes from the Int32 returned by GetInteger to VisitStatus, so this
					' column is read as an integer first and then cast.
					Return CType(GetInteger(_VisitStatus), VisitStatus)
				End Get
			End Property
			Public ReadOnly Property CommentsVisitStatus() As VisitStatus
				Get
					Return CType(GetInteger(_CommentsVisitStatus), VisitStatus)
				End Get
			End Property
			Public ReadOnly Property Locked() As Boolean
				Get
					Return GetBoolean(_Locked)
				End Get
			End Property
			Public ReadOnly Property ParentFileIsLocked() As Boolean
				Get
					Return GetBoolean(_ParentFileIsLocked)
				End Get
			End Property
		End Class
#End Region

#Region "LoadForConvertToPdf"
		''' <summary>
		''' Each row holds the document and, in the av-prefixed columns, the version returned with
		''' it. One read therefore gives both the document's own columns and that version's paths,
		''' flags and error counters.
		''' </summary>
		Private Class LoadForConvertToPdf
			Inherits Provider.StoredProcedureWrapperBase
			''' <summary>
			''' The reader passed here is the one the 41 lookups run against.
			''' </summary>
			Public Sub New(ByVal dataReader As SqlDataReader)
				MyBase.New(dataReader)
			End Sub
			''' <summary>
			''' All 41 names below must be in the result set. A lookup fails for a missing column
			''' whether or not a property is later read.
			''' </summary>
			Protected Overrides Sub GetOrdinal()
				_DocumentId = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentId")
				_RefNodeId = GartaNiaDB.SQLDataReader.GetOrdinal("RefNodeId")
				_NodeType = GartaNiaDB.SQLDataReader.GetOrdinal("NodeType")
				_FileId = GartaNiaDB.SQLDataReader.GetOrdinal("FileId")
				_Title = GartaNiaDB.SQLDataReader.GetOrdinal("Title")
				' This is the document's own DocumentStoreId. The version's store id is read
				' separately through avDocumentStoreId.
				_DocumentStoreId = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentStoreId")
				_Deleted = GartaNiaDB.SQLDataReader.GetOrdinal("Deleted")
				_Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
				_Extension = GartaNiaDB.SQLDataReader.GetOrdinal("Extension")
				_Number = GartaNiaDB.SQLDataReader.GetOrdinal("Number")
				' From here on, the av prefix keeps version columns apart from document columns
				' with the same base name, such as DocumentStoreId and avDocumentStoreId. Dropping
				' the prefix would make GetOrdinal return the document column's position instead.
				_avDocumentVersionId = GartaNiaDB.SQLDataReader.GetOrdinal("avDocumentVersionId")
				' avRefDocumentId and DocumentId are two separate reads, and this class does not
				' check that they are equal.
				_avRefDocumentId = GartaNiaDB.SQLDataReader.GetOrdinal("avRefDocumentId")
				' The version number is kept as two integers, so ordering has to compare major
				' first and then minor. For example, version 2.10 is major 2 and minor 10 and
				' ranks above 2.9, while a text comparison of "2.10" and "2.9" would rank it
				' below.
				_avMajorVersion = GartaNiaDB.SQLDataReader.GetOrdinal("avMajorVersion")
				_avMinorVersion = GartaNiaDB.SQLDataReader.GetOrdinal("avMinorVersion")
				' avActive and avActiveDraft are two separate booleans for the returned version,
				' and nothing here stops both from being True or both from being False.
				_avActive = GartaNiaDB.SQLDataReader.GetOrdinal("avActive")
				_avActiveDraft = GartaNiaDB.SQLDataReader.GetOrdinal("avActiveDraft")
				' avPath, avPathToPdf and avPathToPdfA are three separate text columns. Each one
				' is returned as stored, and none of them is built from another.
				_avPath = GartaNiaDB.SQLDataReader.GetOrdinal("avPath")
				_avGUID = GartaNiaDB.SQLDataReader.GetOrdinal("avGUID")
				_avDescription = GartaNiaDB.SQLDataReader.GetOrdinal("avDescription")
				_avDocumentStoreId = GartaNiaDB.SQLDataReader.GetOrdinal("avDocumentStoreId")
				_avCreated = GartaNiaDB.SQLDataReader.GetOrdinal("avCreated")
				_avCreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("avCreatedBy")
				_avCreatedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("avCreatedBy_Name")
				_avDocumentData = GartaNiaDB.SQLDataReader.GetOrdinal("avDocumentData")
				' Indexing errors are described by three columns that are read separately: a
				' message, a last-error time and a count. The image columns further down follow
				' the same pattern.
				_avIndexErrorMessage = GartaNiaDB.SQLDataReader.GetOrdinal("avIndexErrorMessage")
				_avIndexLastError = GartaNiaDB.SQLDataReader.GetOrdinal("avIndexLastError")
				_avIndexErrorCount = GartaNiaDB.SQLDataReader.GetOrdinal("avIndexErrorCount")
				' The column is read through GetLong and surfaced as Int64. The database type must
				' be one that this getter accepts.
				_avFileSize = GartaNiaDB.SQLDataReader.GetOrdinal("avFileSize")
				_avHasHtmVersion = GartaNiaDB.SQLDataReader.GetOrdinal("avHasHtmVersion")
				_avHasPdfVersion = GartaNiaDB.SQLDataReader.GetOrdinal("avHasPdfVersion")
				_avHtmErrorMessage = GartaNiaDB.SQLDataReader.GetOrdinal("avHtmErrorMessage")
				' avEncryptContractId is read as a plain Int32 through GetInteger.
				_avEncryptContractId = GartaNiaDB.SQLDataReader.GetOrdinal("avEncryptContractId")
				' avImageFilePath, avImageSize and avImageData are all read as text.
				_avImageFilePath = GartaNiaDB.SQLDataReader.GetOrdinal("avImageFilePath")
				_avImageSize = GartaNiaDB.SQLDataReader.GetOrdinal("avImageSize")
				_avImageData = GartaNiaDB.SQLDataReader.GetOrdinal("avImageData")
				_avImageErrorCount = GartaNiaDB.SQLDataReader.GetOrdinal("avImageErrorCount")
				_avImageErrorMessage = GartaNiaDB.SQLDataReader.GetOrdinal("avImageErrorMessage")
				_avImageLastError = GartaNiaDB.SQLDataReader.GetOrdinal("avImageLastError")
				' avFailedAttemptCount is its own counter. It is not computed from
				' avIndexErrorCount or avImageErrorCount.
				_avFailedAttemptCount = GartaNiaDB.SQLDataReader.GetOrdinal("avFailedAttemptCount")
				_avPathToPdf = GartaNiaDB.SQLDataReader.GetOrdinal("avPathToPdf")
				_avPathToPdfA = GartaNiaDB.SQLDataReader.GetOrdinal("avPathToPdfA")
			End Sub
			''' <summary>
			''' The document fields come first, followed by the av fields. Each holds a zero-based
			''' column position that GetOrdinal fills in.
			''' </summary>
			Private _DocumentId As Int32
			Private _RefNodeId As Int32
			Private _NodeType As Int32
			Private _FileId As Int32
			Private _Title As Int32
			Private _DocumentStoreId As Int32
			Private _Deleted As Int32
			Private _Name As Int32
			Private _Extension As Int32
			Private _Number As Int32
			Private _avDocumentVersionId As Int32
			Private _avRefDocumentId As Int32
			Private _avMajorVersion As Int32
			Private _avMinorVersion As Int32
			Private _avActive As Int32
			Private _avActiveDraft As Int32
			Private _avPath As Int32
			Private _avGUID As Int32
			Private _avDescription As Int32
			Private _avDocumentStoreId As Int32
			Private _avCreated As Int32
			Private _avCreatedBy As Int32
			Private _avCreatedBy_Name As Int32
			Private _avDocumentData As Int32
			Private _avIndexErrorMessage As Int32
			Private _avIndexLastError As Int32
			Private _avIndexErrorCount As Int32
			Private _avFileSize As Int32
			Private _avHasHtmVersion As Int32
			Private _avHasPdfVersion As Int32
			Private _avHtmErrorMessage As Int32
			Private _avEncryptContractId As Int32
			Private _avImageFilePath As Int32
			Private _avImageSize As Int32
			Private _avImageData As Int32
			Private _avImageErrorCount As Int32
			Private _avImageErrorMessage As Int32
			Private _avImageLastError As Int32
			Private _avFailedAttemptCount As Int32
			Private _avPathToPdf As Int32
			Private _avPathToPdfA As Int32
			Public ReadOnly Property DocumentId() As Int32
				Get
					Return GetInteger(_DocumentId)
				End Get
			End Property
			Public ReadOnly Property RefNodeId() As Int32
				Get
					Return GetInteger(_RefNodeId)
				End Get
			End Property
			Public ReadOnly Property NodeType() As Int32
				Get
					Return GetInteger(_NodeType)
				End Get
			End Property
			Public ReadOnly Property FileId() As Int32
				Get
					Return GetInteger(_FileId)
				End Get
			End Property
			Public ReadOnly Property Title() As String
				Get
					Return GetString(_Title)
				End Get
			End Property
			Public ReadOnly Property DocumentStoreId() As Int32
				Get
					Return GetInteger(_DocumentStoreId)
				End Get
			End Property
			Public ReadOnly Property Deleted() As Boolean
				Get
					Return GetBoolean(_Deleted)
				End Get
			End Property
			Public ReadOnly Property Name() As String
				Get
					Return GetString(_Name)
				End Get
			End Property
			Public ReadOnly Property Extension() As String
				Get
					Return GetString(_Extension)
				End Get
			End Property
			Public ReadOnly Property Number() As String
				Get
					Return GetString(_Number)
				End Get
			End Property
			Public ReadOnly Property avDocumentVersionId() As Int32
				Get
					Return GetInteger(_avDocumentVersionId)
				End Get
			End Property
			Public ReadOnly Property avRefDocumentId() As Int32
				Get
					Return GetInteger(_avRefDocumentId)
				End Get
			End Property
			Public ReadOnly Property avMajorVersion() As Int32
				Get
					Return GetInteger(_avMajorVersion)
				End Get
			End Property
			Public ReadOnly Property avMinorVersion() As Int32
				Get
					Return GetInteger(_avMinorVersion)
				End Get
			End Property
			Public ReadOnly Property avActive() As Boolean
				Get
					Return GetBoolean(_avActive)
				End Get
			End Property
			Public ReadOnly Property avActiveDraft() As Boolean
				Get
					Return GetBoolean(_avActiveDraft)
				End Get
			End Property
			Public ReadOnly Property avPath() As String
				Get
					Return GetString(_avPath)
				End Get
			End Property
			''' <summary>
			''' avGUID does not go through GetString; the raw value is turned into text with its own
			''' ToString. A uniqueidentifier column comes back in the standard 36-character
			''' hyphenated form, and a NULL becomes DBNull.Value.ToString(), an empty string, rather
			''' than an exception.
			''' </summary>
			Public ReadOnly Property avGUID() As String
				Get
					' Indexing the reader by position returns the column as Object, and ToString
					' turns any column type into text. If the column's type changed, this property
					' would still return text and would not raise an error.
					Return GartaNiaDB.SQLDataReader(_avGUID).ToString()
				End Get
			End Property
			Public ReadOnly Property avDescription() As String
				Get
					Return GetString(_avDescription)
				End Get
			End Property
			Public ReadOnly Property avDocumentStoreId() As Int32
				Get
					Return GetInteger(_avDocumentStoreId)
				End Get
			End Property
			Public ReadOnly Property avCreated() As DateTime
				Get
					Return GetDateTime(_avCreated)
				End Get
			End Property
			Public ReadOnly Property avCreatedBy() As Int32
				Get
					Return GetInteger(_avCreatedBy)
				End Get
			End Property
			Public ReadOnly Property avCreatedBy_Name() As String
				Get
					Return GetString(_avCreatedBy_Name)
				End Get
			End Property
			Public ReadOnly Property avDocumentData() As String
				Get
					' avDocumentData is returned as a String through GetString, so the column has
					' to be of a type that this getter turns into text.
					Return GetString(_avDocumentData)
				End Get
			End Property
			Public ReadOnly Property avIndexErrorMessage() As String
				Get
					Return GetString(_avIndexErrorMessage)
				End Get
			End Property
			Public ReadOnly Property avIndexLastError() As DateTime
				Get
					Return GetDateTime(_avIndexLastError)
				End Get
			End Property
			Public ReadOnly Property avIndexErrorCount() As Int32
				Get
					Return GetInteger(_avIndexErrorCount)
				End Get
			End Property
			''' <summary>
			''' Read as Int64 so that sizes above Int32.MaxValue (2,147,483,647 bytes, just under 2
			''' GiB) fit. For example, a 3 GiB file is 3,221,225,472 bytes.
			''' </summary>
			Public ReadOnly Property avFileSize() As Int64
				Get
					Return GetLong(_avFileSize)
				End Get
			End Property
			Public ReadOnly Property avHasHtmVersion() As Boolean
				Get
					Return GetBoolean(_avHasHtmVersion)
				End Get
			End Property
			Public ReadOnly Property avHasPdfVersion() As Boolean
				Get
					Return GetBoolean(_avHasPdfVersion)
				End Get
			End Property
			Public ReadOnly Property avHtmErrorMessage() As String
				Get
					Return GetString(_avHtmErrorMessage)
				End Get
			End Property
			Public ReadOnly Property avEncryptContractId() As Int32
				Get
					Return GetInteger(_avEncryptContractId)
				End Get
			End Property
			Public ReadOnly Property avImageFilePath() As String
				Get
					Return GetString(_avImageFilePath)
				End Get
			End Property
			''' <summary>
			''' avImageSize is text, not a number, so any arithmetic on it needs a parse first.
			''' </summary>
			Public ReadOnly Property avImageSize() As String
				Get
					Return GetString(_avImageSize)
				End Get
			End Property
			Public ReadOnly Property avImageData() As String
				Get
					Return GetString(_avImageData)
				End Get
			End Property
			Public ReadOnly Property avImageErrorCount() As Int32
				Get
					' avImageErrorCount is read independently of avImageErrorMessage and
					' avImageLastError. A count above 0 does not guarantee that the other two hold
					' values.
					Return GetInteger(_avImageErrorCount)
				End Get
			End Property
			Public ReadOnly Property avImageErrorMessage() As String
				Get
					Return GetString(_avImageErrorMessage)
				End Get
			End Property
			Public ReadOnly Property avImageLastError() As DateTime
				Get
					Return GetDateTime(_avImageLastError)
				End Get
			End Property
			Public ReadOnly Property avFailedAttemptCount() As Int32
				Get
					Return GetInteger(_avFailedAttemptCount)
				End Get
			End Property
			Public ReadOnly Property avPathToPdf() As String
				Get
					Return GetString(_avPathToPdf)
				End Get
			End Property
			Public ReadOnly Property avPathToPdfA() As String
				Get
					Return GetString(_avPathToPdfA)
				End Get
			End Property
		End Class
#End Region

#Region "Document_LoadLetterMergeSource"
		Partial Private Class Document_LoadLetterMergeSource
			Inherits Provider.StoredProcedureWrapperBase
			''' <summary>
			''' The reader handed to the base class here is the one that the 27 lookups below are
			''' checked against.
			''' </summary>
			Public Sub New(ByVal dataReader As SqlDataReader)
				MyBase.New(dataReader)
			End Sub
			''' <summary>
			''' Every one of the 27 names looked up below must be in the result set. GetOrdinal
			''' throws for a missing column whether or not a property reads it.
			''' </summary>
			Protected Overrides Sub GetOrdinal()
				_DocumentId = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentId")
				_RefNodeId = GartaNiaDB.SQLDataReader.GetOrdinal("RefNodeId")
				_NodeType = GartaNiaDB.SQLDataReader.GetOrdinal("NodeType")
				_FileId = GartaNiaDB.SQLDataReader.GetOrdinal("FileId")
				_Title = GartaNiaDB.SQLDataReader.GetOrdinal("Title")
				' CheckOutPath is text and CheckOutTo is an Int32. Both are read from the same row
				' and are exposed as separate properties.
				_CheckOutPath = GartaNiaDB.SQLDataReader.GetOrdinal("CheckOutPath")
				_CheckOutTo = GartaNiaDB.SQLDataReader.GetOrdinal("CheckOutTo")
				_DocumentStoreId = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentStoreId")
				_Deleted = GartaNiaDB.SQLDataReader.GetOrdinal("Deleted")
				_Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
				_Extension = GartaNiaDB.SQLDataReader.GetOrdinal("Extension")
				' DocumentTypeId, Type and TemplateId are three separate columns. Each is bound by
				' its own name, so a rename on the database side affects only its own lookup.
				_DocumentTypeId = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentTypeId")
				_CustomData = GartaNiaDB.SQLDataReader.GetOrdinal("CustomData")
				_LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("LastEdited")
				_LastEditedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy")
				_Type = GartaNiaDB.SQLDataReader.GetOrdinal("Type")
				_TemplateId = GartaNiaDB.SQLDataReader.GetOrdinal("TemplateId")
				_Number = GartaNiaDB.SQLDataReader.GetOrdinal("Number")
				_Status = GartaNiaDB.SQLDataReader.GetOrdinal("Status")
				' Link and LinkType are looked up as a pair of separate columns.
				_Link = GartaNiaDB.SQLDataReader.GetOrdinal("Link")
				_LinkType = GartaNiaDB.SQLDataReader.GetOrdinal("LinkType")
				' Properties_LastEdited and Properties_LastEditedBy are distinct columns from
				' LastEdited and LastEditedBy. Each pair is kept apart only by its full name, so
				' the two must not be merged or renamed to match.
				_Properties_LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("Properties_LastEdited")
				_Properties_LastEditedBy = GartaNiaDB.SQLDataReader.GetOrdinal("Properties_LastEditedBy")
				' MailListId and LetterMailingListId are different columns with similar names.
				' Each is bound by its exact name, so mixing them up binds the wrong position
				' without any error.
				_MailListId = GartaNiaDB.SQLDataReader.GetOrdinal("MailListId")
				_Description = GartaNiaDB.SQLDataReader.GetOrdinal("Description")
				' DefaultNameFormat is bound by name like the other columns, and a missing column
				' makes the whole lookup fail.
				_DefaultNameFormat = GartaNiaDB.SQLDataReader.GetOrdinal("DefaultNameFormat")
				_LetterMailingListId = GartaNiaDB.SQLDataReader.GetOrdinal("LetterMailingListId")
			End Sub
			''' <summary>
			''' Each field holds a column position. A field that GetOrdinal never assigns keeps its
			''' default of 0.
			''' </summary>
			Private _DocumentId As Int32
			Private _RefNodeId As Int32
			Private _NodeType As Int32
			Private _FileId As Int32
			Private _Title As Int32
			Private _CheckOutPath As Int32
			Private _CheckOutTo As Int32
			Private _DocumentStoreId As Int32
			Private _Deleted As Int32
			Private _Name As Int32
			Private _Extension As Int32
			Private _DocumentTypeId As Int32
			Private _CustomData As Int32
			Private _LastEdited As Int32
			Private _LastEditedBy As Int32
			Private _Type As Int32
			Private _TemplateId As Int32
			Private _Number As Int32
			Private _Status As Int32
			Private _Link As Int32
			Private _LinkType As Int32
			Private _Properties_LastEdited As Int32
			Private _Properties_LastEditedBy As Int32
			Private _MailListId As Int32
			Private _Description As Int32
			Private _DefaultNameFormat As Int32
			Private _LetterMailingListId As Int32
			''' <summary>
			''' These properties read the document's own columns through the same getters as the
			''' other wrappers, so DocumentId, Title and Deleted behave the same way across all
			''' classes in this file.
			''' </summary>
			Public ReadOnly Property DocumentId() As Int32
				Get
					Return GetInteger(_DocumentId)
				End Get
			End Property
			Public ReadOnly Property RefNodeId() As Int32
				Get
					Return GetInteger(_RefNodeId)
				End Get
			End Property
			Public ReadOnly Property NodeType() As Int32
				Get
					Return GetInteger(_NodeType)
				End Get
			End Property
			Public ReadOnly Property FileId() As Int32
				Get
					Return GetInteger(_FileId)
				End Get
			End Property
			Public ReadOnly Property Title() As String
				Get
					Return GetString(_Title)
				End Get
			End Property
			Public ReadOnly Property CheckOutPath() As String
				Get
					Return GetString(_CheckOutPath)
				End Get
			End Property
			''' <summary>
			''' CheckOutTo is read as an Int32 through GetInteger, while CheckOutPath next to it is
			''' text.
			''' </summary>
			Public ReadOnly Property CheckOutTo() As Int32
				Get
					Return GetInteger(_CheckOutTo)
				End Get
			End Property
			Public ReadOnly Property DocumentStoreId() As Int32
				Get
					Return GetInteger(_DocumentStoreId)
				End Get
			End Property
			Public ReadOnly Property Deleted() As Boolean
				Get
					Return GetBoolean(_Deleted)
				End Get
			End Property
			Public ReadOnly Property Name() As String
				Get
					Return GetString(_Name)
				End Get
			End Property
			Public ReadOnly Property Extension() As String
				Get
					Return GetString(_Extension)
				End Get
			End Property
			''' <summary>
			''' DocumentTypeId is returned as a plain Int32 and is not cast to an enum, so callers
			''' compare it against numbers.
			''' </summary>
			Public ReadOnly Property DocumentTypeId() As Int32
				Get
					Return GetInteger(_DocumentTypeId)
				End Get
			End Property
		End Class
#End Region
	End Class
End Namespace

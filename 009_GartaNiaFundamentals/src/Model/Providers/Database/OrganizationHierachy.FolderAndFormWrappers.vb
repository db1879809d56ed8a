' Reads several result sets that list items under a parent through wrapper classes nested in
' OrganizationHierachy, each derived from Provider.StoredProcedureWrapperBase. Each wrapper hands
' its SqlDataReader to the base constructor, and its GetOrdinal override looks up column names on
' GartaNiaDB.SQLDataReader and stores the resulting positions in private Integer fields. Each
' read-only property passes its stored position to a typed GartaNiaDB getter (GetInteger,
' GetString, GetDateTime, GetBoolean). So it yields the value of whichever row that reader stands
' on at the moment of the call. Positions must therefore be resolved before the first property
' read, and all values of one row must be taken before the reader advances.
Imports System.Runtime.InteropServices
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.FileHandle
Imports GartaNia.Fundamentals.Model.Providers.Database.Files
Imports GartaNia.Fundamentals.Model.Providers.Database.DocumentOverviewModel

Namespace Model.Providers.Database

	Partial Public Class OrganizationHierachy
		Inherits Model.Providers.OrganizationHierachy


		Partial Private Class OrganizationHierachy_LoadFileFoldersByParent
			Inherits Provider.StoredProcedureWrapperBase

			' Automat generierte Spalten 
			Public ReadOnly Property IsOffline As Integer
				Get
					' IsOffline stays an Integer, unlike the flags below that go through
					' GetBoolean, so callers get the raw number and must compare it themselves.
					Return GartaNiaDB.GetInteger(Me._IsOffline)
				End Get
			End Property
			' Automat generierte Spalten 
			' Automat generierte Spalten 
			Public ReadOnly Property IsImageFolder As Integer
				Get
					' Like IsOffline, IsImageFolder is handed out as the raw Integer from
					' GetInteger, so a caller that wants a yes/no answer has to compare the number
					' itself.
					Return GartaNiaDB.GetInteger(Me._IsImageFolder)
				End Get
			End Property
			''' <summary>
			''' HasNotes comes from the same kind of Integer field as IsOffline; only the choice of
			''' GetBoolean makes it a Boolean.
			''' </summary>
			Public ReadOnly Property HasNotes As Boolean
				Get
					Return GartaNiaDB.GetBoolean(Me._HasNotes)
				End Get
			End Property
			''' <summary>
			''' IsInFavourites differs from IsOffline only in the getter it calls. Switching a
			''' property between GetInteger and GetBoolean changes its type for every caller, so
			''' such a change cannot stay local to this class.
			''' </summary>
			Public ReadOnly Property IsInFavourites As Boolean
				Get
					Return GartaNiaDB.GetBoolean(Me._IsInFavourites)
				End Get
			End Property
			''' <summary>
			''' HasChilds and HasChildFolders, further down, read two different fields and so two
			''' different columns. One cannot stand in for the other when a caller asks what lies
			''' below a folder.
			''' </summary>
			Public ReadOnly Property HasChilds As Boolean
				Get
					Return GartaNiaDB.GetBoolean(Me._HasChilds)
				End Get
			End Property
			' Automat generierte Spalten 
			Public ReadOnly Property FullOffline As Integer
				Get
					' FullOffline is also kept as an Integer rather than a Boolean.
					Return GartaNiaDB.GetInteger(Me._FullOffline)
				End Get
			End Property
			''' <summary>
			''' FileId and FileFileId go to two separate fields and therefore two separate columns.
			''' Their names differ by one word, so check which one a caller needs before reading it.
			''' </summary>
			Public ReadOnly Property FileId As Integer
				Get
					Return GartaNiaDB.GetInteger(Me._FileId)
				End Get
			End Property
			Public ReadOnly Property FileFileId As Integer
				Get
					Return GartaNiaDB.GetInteger(Me._FileFileId)
				End Get
			End Property
			''' <summary>
			''' FileTitle and FileNumber are both read with GetString, so FileNumber reaches the
			''' caller as text and is never parsed into a number here.
			''' </summary>
			Public ReadOnly Property FileTitle As String
				Get
					Return GartaNiaDB.GetString(Me._FileTitle)
				End Get
			End Property
			Public ReadOnly Property FileNumber As String
				Get
					Return GartaNiaDB.GetString(Me._FileNumber)
				End Get
			End Property
			''' <summary>
			''' FileStatus is a plain Integer with no enum conversion, unlike
			''' AutomaticDiscardingState at the end of this class.
			''' </summary>
			Public ReadOnly Property FileStatus As Integer
				Get
					Return GartaNiaDB.GetInteger(Me._FileStatus)
				End Get
			End Property
			' Automat generierte Spalten 
			Public ReadOnly Property HasDocumentsOrDocumentShortCuts As Boolean
				Get
					' One Boolean covers documents and document shortcuts together, so this
					' wrapper gives no way to tell which of the two made it True.
					Return GartaNiaDB.GetBoolean(Me._HasDocumentsOrDocumentShortCuts)
				End Get
			End Property
			' Automat generierte Spalten 
			Public ReadOnly Property Type As Integer
				Get
					' Type is passed on as a bare Integer. What its values mean is decided by the
					' code that reads it, not here.
					Return GartaNiaDB.GetInteger(Me._Type)
				End Get
			End Property
			''' <summary>
			''' PermissionRootRecordId and PermissionRootTableId are two separate Integer columns. A
			''' caller that needs both must read them while the reader is still on the same row,
			''' because each getter reads the current row.
			''' </summary>
			Public ReadOnly Property PermissionRootRecordId As Integer
				Get
					Return GartaNiaDB.GetInteger(Me._PermissionRootRecordId)
				End Get
			End Property
			Public ReadOnly Property PermissionRootTableId As Integer
				Get
					Return GartaNiaDB.GetInteger(Me._PermissionRootTableId)
				End Get
			End Property
			''' <summary>
			''' PermissionsDisconnected goes through GetBoolean, unlike the two permission id
			''' properties just above it, which stay Integers.
			''' </summary>
			Public ReadOnly Property PermissionsDisconnected As Boolean
				Get
					Return GartaNiaDB.GetBoolean(Me._PermissionsDisconnected)
				End Get
			End Property
			''' <summary>
			''' ParentFileRefNodeId and ParentFileNodeType are two Integers from separate columns.
			''' They must be read on the same row, just like the permission pair above.
			''' </summary>
			Public ReadOnly Property ParentFileRefNodeId As Integer
				Get
					Return GartaNiaDB.GetInteger(Me._ParentFileRefNodeId)
				End Get
			End Property
			Public ReadOnly Property ParentFileNodeType As Integer
				Get
					Return GartaNiaDB.GetInteger(Me._ParentFileNodeType)
				End Get
			End Property
			''' <summary>
			''' ParentFileIsLocked is a Boolean here and in the form-folder and archive-document
			''' wrappers. The discarding-folder wrapper at the end of this file keeps a field named
			''' _Locked instead.
			''' </summary>
			Public ReadOnly Property ParentFileIsLocked As Boolean
				Get
					Return GartaNiaDB.GetBoolean(Me._ParentFileIsLocked)
				End Get
			End Property
			''' <summary>
			''' PACReferenceId is read as a plain Integer, the same way as the other id properties
			''' in this class.
			''' </summary>
			Public ReadOnly Property PACReferenceId As Integer
				Get
					Return GartaNiaDB.GetInteger(Me._PACReferenceId)
				End Get
			End Property
			''' <summary>
			''' HasChildFolders is a column separate from both HasChilds and
			''' HasDocumentsOrDocumentShortCuts; all three go through GetBoolean on their own
			''' positions.
			''' </summary>
			Public ReadOnly Property HasChildFolders As Boolean
				Get
					Return GartaNiaDB.GetBoolean(Me._HasChildFolders)
				End Get
			End Property
			''' <summary>
			''' GetInteger returns an Integer that is turned into DiscardingState implicitly. That
			''' narrowing only compiles with Option Strict Off, and any integer passes through,
			''' including one with no named DiscardingState member.
			''' </summary>
			Public ReadOnly Property AutomaticDiscardingState As DiscardingState
				Get
					Return GartaNiaDB.GetInteger(Me._AutomaticDiscardingState)
				End Get
			End Property
			' Automat generierte Spalten 
		End Class

		''' <summary>
		''' Wraps the reader for form folders under a parent. GetOrdinal turns each column name into
		''' its position in the result set, and every property reads the current row through that
		''' position, so a value changes as the reader moves on.
		''' </summary>
		Private Class OrganizationHierachy_LoadFormFoldersByParent
			Inherits Provider.StoredProcedureWrapperBase
			''' <summary>
			''' The reader goes straight to the base class; the wrapper keeps no row values of its
			''' own, only column positions.
			''' </summary>
			Public Sub New(dataReader As Microsoft.Data.SqlClient.SqlDataReader)
				' Passing the reader up is the constructor's only step. Work on column positions
				' belongs in GetOrdinal, not here.
				MyBase.New(dataReader)
			End Sub

			''' <summary>
			''' SqlDataReader.GetOrdinal throws IndexOutOfRangeException for a name the result set
			''' lacks, so every name here must be returned by the procedure, even one no caller
			''' reads. Lookups go by name, so these lines need not follow the procedure's column
			''' order.
			''' </summary>
			Protected Overrides Sub GetOrdinal()
				' GetOrdinal tries an exact match first and then a case-insensitive one, so
				' "FormFolderID" still finds a column spelled with different casing.
				Me._FormFolderID = GartaNiaDB.SQLDataReader.GetOrdinal("FormFolderID")
				' ParentId and ParentType are both looked up, so a form folder's parent comes back
				' as an id together with a type value, not as an id alone.
				Me._ParentId = GartaNiaDB.SQLDataReader.GetOrdinal("ParentId")
				Me._ParentType = GartaNiaDB.SQLDataReader.GetOrdinal("ParentType")
				' Description is looked up here, but not in the form data wrapper below, which
				' asks for Name only. Code shared between the two wrappers cannot rely on
				' Description.
				Me._Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
				Me._Description = GartaNiaDB.SQLDataReader.GetOrdinal("Description")
				' Created, CreatedBy and CreatedBy_Name are three separate lookups, so the result
				' set must carry the creator's id and the creator's name as separate columns. The
				' LastEdited trio that follows has the same requirement.
				Me._Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
				Me._CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
				Me._CreatedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy_Name")
				Me._LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("LastEdited")
				Me._LastEditedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy")
				Me._LastEditedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy_Name")
				' HasNotes appears in every wrapper of this file except the saved-search one.
				Me._HasNotes = GartaNiaDB.SQLDataReader.GetOrdinal("HasNotes")
				' FileStatus and FileId are read here as in the file-folder wrapper, but this
				' wrapper has no FileFileId, FileTitle or FileNumber.
				Me._FileStatus = GartaNiaDB.SQLDataReader.GetOrdinal("FileStatus")
				Me._FileId = GartaNiaDB.SQLDataReader.GetOrdinal("FileId")
				Me._ParentFileIsLocked = GartaNiaDB.SQLDataReader.GetOrdinal("ParentFileIsLocked")
			End Sub

			''' <summary>
			''' Until GetOrdinal has run, each of these fields is 0 and its getter would point at
			''' the first column.
			''' </summary>
			Private _FormFolderID As Integer
			Public ReadOnly Property FormFolderID As Integer
				Get
					Return GartaNiaDB.GetInteger(Me._FormFolderID)
				End Get
			End Property
			Private _ParentId As Integer
			Public ReadOnly Property ParentId As Integer
				Get
					Return GartaNiaDB.GetInteger(Me._ParentId)
				End Get
			End Property
			Private _ParentType As Integer
			Public ReadOnly Property ParentType As Integer
				Get
					Return GartaNiaDB.GetInteger(Me._ParentType)
				End Get
			End Property
			Private _Name As Integer
			Public ReadOnly Property Name As String
				Get
					Return GartaNiaDB.GetString(Me._Name)
				End Get
			End Property
			Private _Description As Integer
			Public ReadOnly Property Description As String
				Get
					Return GartaNiaDB.GetString(Me._Description)
				End Get
			End Property
			Private _Created As Integer
			''' <summary>
			''' Created and LastEdited come back as DateTime through GetDateTime; turning the stored
			''' database value into a DateTime is left entirely to that helper.
			''' </summary>
			Public ReadOnly Property Created As DateTime
				Get
					Return GartaNiaDB.GetDateTime(Me._Created)
				End Get
			End Property
			Private _CreatedBy As Integer
			''' <summary>
			''' CreatedBy is the numeric id and CreatedBy_Name the matching text from the same row.
			''' The name is therefore available without resolving the id anywhere else.
			''' </summary>
			Public ReadOnly Property CreatedBy As Integer
				Get
					Return GartaNiaDB.GetInteger(Me._CreatedBy)
				End Get
			End Property
			Private _CreatedBy_Name As Integer
			Public ReadOnly Property CreatedBy_Name As String
				Get
					Return GartaNiaDB.GetString(Me._CreatedBy_Name)
				End Get
			End Property
			Private _LastEdited As Integer
			Public ReadOnly Property LastEdited As DateTime
				Get
					Return GartaNiaDB.GetDateTime(Me._LastEdited)
				End Get
			End Property
			Private _LastEditedBy As Integer
			Public ReadOnly Property LastEditedBy As Integer
				Get
					Return GartaNiaDB.GetInteger(Me._LastEditedBy)
				End Get
			End Property
			Private _LastEditedBy_Name As Integer
			Public ReadOnly Property LastEditedBy_Name As String
				Get
					Return GartaNiaDB.GetString(Me._LastEditedBy_Name)
				End Get
			End Property
			Private _HasNotes As Integer
			Public ReadOnly Property HasNotes As Boolean
				Get
					' HasNotes is turned into a Boolean by GetBoolean, while FileStatus below
					' stays an Integer.
					Return GartaNiaDB.GetBoolean(Me._HasNotes)
				End Get
			End Property
			Private _FileStatus As Integer
			Public ReadOnly Property FileStatus As Integer
				Get
					Return GartaNiaDB.GetInteger(Me._FileStatus)
				End Get
			End Property
			Private _FileId As Integer
			Public ReadOnly Property FileId As Integer
				Get
					Return GartaNiaDB.GetInteger(Me._FileId)
				End Get
			End Property
			Private _ParentFileIsLocked As Integer
			Public ReadOnly Property ParentFileIsLocked As Boolean
				Get
					' ParentFileIsLocked goes through GetBoolean, the same way as the file-folder
					' wrapper's property of the same name.
					Return GartaNiaDB.GetBoolean(Me._ParentFileIsLocked)
				End Get
			End Property
		End Class

		''' <summary>
		''' Wraps the reader for form data under a parent. These rows carry FileId and FormId but no
		''' Description or FileStatus, and GetOrdinal asks only for the columns listed.
		''' </summary>
		Private Class OrganizationHierachy_LoadFormDatasByParent
			Inherits Provider.StoredProcedureWrapperBase
			Public Sub New(dataReader As Microsoft.Data.SqlClient.SqlDataReader)
				MyBase.New(dataReader)
			End Sub

			''' <summary>
			''' Every name must be in the form data result set, or GetOrdinal throws.
			''' </summary>
			Protected Overrides Sub GetOrdinal()
				' FormDataId is the first of fifteen names looked up here, and all fifteen have to
				' be present in the form data result set.
				Me._FormDataId = GartaNiaDB.SQLDataReader.GetOrdinal("FormDataId")
				Me._ParentId = GartaNiaDB.SQLDataReader.GetOrdinal("ParentId")
				Me._ParentType = GartaNiaDB.SQLDataReader.GetOrdinal("ParentType")
				Me._Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
				Me._Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
				Me._CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
				Me._CreatedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy_Name")
				Me._LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("LastEdited")
				Me._LastEditedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy")
				Me._LastEditedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy_Name")
				' CustomData is resolved by name like every other column. Its place among the
				' audit columns and FileId has no effect on the stored position.
				Me._CustomData = GartaNiaDB.SQLDataReader.GetOrdinal("CustomData")
				Me._FileId = GartaNiaDB.SQLDataReader.GetOrdinal("FileId")
				' FormId and FormName both come from this result set, so each row carries the
				' form's name alongside its id.
				Me._FormId = GartaNiaDB.SQLDataReader.GetOrdinal("FormId")
				Me._HasNotes = GartaNiaDB.SQLDataReader.GetOrdinal("HasNotes")
				Me._FormName = GartaNiaDB.SQLDataReader.GetOrdinal("FormName")
			End Sub

			Private _FormDataId As Integer
			Public ReadOnly Property FormDataId As Integer
				Get
					Return GartaNiaDB.GetInteger(Me._FormDataId)
				End Get
			End Property
			Private _ParentId As Integer
			Public ReadOnly Property ParentId As Integer
				Get
					Return GartaNiaDB.GetInteger(Me._ParentId)
				End Get
			End Property
			Private _ParentType As Integer
			Public ReadOnly Property ParentType As Integer
				Get
					Return GartaNiaDB.GetInteger(Me._ParentType)
				End Get
			End Property
			Private _Name As Integer
			Public ReadOnly Property Name As String
				Get
					Return GartaNiaDB.GetString(Me._Name)
				End Get
			End Property
			Private _Created As Integer
			Public ReadOnly Property Created As DateTime
				Get
					' Created is read through GetDateTime, the same way as in the form-folder
					' wrapper.
					Return GartaNiaDB.GetDateTime(Me._Created)
				End Get
			End Property
			Private _CreatedBy As Integer
			Public ReadOnly Property CreatedBy As Integer
				Get
					Return GartaNiaDB.GetInteger(Me._CreatedBy)
				End Get
			End Property
			Private _CreatedBy_Name As Integer
			Public ReadOnly Property CreatedBy_Name As String
				Get
					Return GartaNiaDB.GetString(Me._CreatedBy_Name)
				End Get
			End Property
			Private _LastEdited As Integer
			Public ReadOnly Property LastEdited As DateTime
				Get
					Return GartaNiaDB.GetDateTime(Me._LastEdited)
				End Get
			End Property
			Private _LastEditedBy As Integer
			Public ReadOnly Property LastEditedBy As Integer
				Get
					Return GartaNiaDB.GetInteger(Me._LastEditedBy)
				End Get
			End Property
			Private _LastEditedBy_Name As Integer
			Public ReadOnly Property LastEditedBy_Name As String
				Get
					Return GartaNiaDB.GetString(Me._LastEditedBy_Name)
				End Get
			End Property
			''' <summary>
			''' CustomData is read as one String; any structure inside it is left to the caller.
			''' </summary>
			Private _CustomData As Integer
			Public ReadOnly Property CustomData As String
				Get
					Return GartaNiaDB.GetString(Me._CustomData)
				End Get
			End Property
			Private _FileId As Integer
			Public ReadOnly Property FileId As Integer
				Get
					' FileId is an Integer, as in the form-folder wrapper, but each wrapper reads
					' it from its own result set through its own stored position.
					Return GartaNiaDB.GetInteger(Me._FileId)
				End Get
			End Property
			Private _FormId As Integer
			Public ReadOnly Property FormId As Integer
				Get
					Return GartaNiaDB.GetInteger(Me._FormId)
				End Get
			End Property
			Private _HasNotes As Integer
			Public ReadOnly Property HasNotes As Boolean
				Get
					' HasNotes is the only Boolean among this wrapper's properties.
					Return GartaNiaDB.GetBoolean(Me._HasNotes)
				End Get
			End Property
			Private _FormName As Integer
			Public ReadOnly Property FormName As String
				Get
					Return GartaNiaDB.GetString(Me._FormName)
				End Get
			End Property
		End Class

		''' <summary>
		''' Wraps the reader for contacts under a parent. These rows are read without ParentId or
		''' FileId columns, and the lookup below asks for exactly the sixteen names listed.
		''' </summary>
		Private Class OrganizationHierachy_LoadContactsByParent
			Inherits Provider.StoredProcedureWrapperBase
			Public Sub New(dataReader As Microsoft.Data.SqlClient.SqlDataReader)
				MyBase.New(dataReader)
			End Sub

			''' <summary>
			''' Every name must be in the contact result set, or GetOrdinal throws.
			''' </summary>
			Protected Overrides Sub GetOrdinal()
				' ContactId and DisplayName come first, with the id as an Integer and the name as
				' a String. All sixteen names still have to exist, whichever of them a caller
				' actually reads.
				Me._ContactId = GartaNiaDB.SQLDataReader.GetOrdinal("ContactId")
				Me._DisplayName = GartaNiaDB.SQLDataReader.GetOrdinal("DisplayName")
				' SynchronizeSource is read as an Integer and SynchronizeIdentifier as a String.
				' They are two independent columns, so each needs its own position.
				Me._SynchronizeSource = GartaNiaDB.SQLDataReader.GetOrdinal("SynchronizeSource")
				Me._SynchronizeIdentifier = GartaNiaDB.SQLDataReader.GetOrdinal("SynchronizeIdentifier")
				Me._CustomData = GartaNiaDB.SQLDataReader.GetOrdinal("CustomData")
				' TableId and ContactListId are both plain Integers, each looked up under its own
				' name.
				Me._TableId = GartaNiaDB.SQLDataReader.GetOrdinal("TableId")
				Me._ContactListId = GartaNiaDB.SQLDataReader.GetOrdinal("ContactListId")
				Me._Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
				Me._CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
				Me._CreatedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy_Name")
				Me._LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("LastEdited")
				Me._LastEditedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy")
				Me._LastEditedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy_Name")
				' Disabled, HasNotes and IsInFavourites are the contact's three Boolean columns;
				' each goes through GetBoolean.
				Me._Disabled = GartaNiaDB.SQLDataReader.GetOrdinal("Disabled")
				Me._HasNotes = GartaNiaDB.SQLDataReader.GetOrdinal("HasNotes")
				Me._IsInFavourites = GartaNiaDB.SQLDataReader.GetOrdinal("IsInFavourites")
			End Sub

			Private _ContactId As Integer
			Public ReadOnly Property ContactId As Integer
				Get
					Return GartaNiaDB.GetInteger(Me._ContactId)
				End Get
			End Property
			Private _DisplayName As Integer
			Public ReadOnly Property DisplayName As String
				Get
					Return GartaNiaDB.GetString(Me._DisplayName)
				End Get
			End Property
			Private _SynchronizeSource As Integer
			Public ReadOnly Property SynchronizeSource As Integer
				Get
					' SynchronizeSource stays a raw Integer; no conversion to an enum happens in
					' this wrapper.
					Return GartaNiaDB.GetInteger(Me._SynchronizeSource)
				End Get
			End Property
			Private _SynchronizeIdentifier As Integer
			Public ReadOnly Property SynchronizeIdentifier As String
				Get
					Return GartaNiaDB.GetString(Me._SynchronizeIdentifier)
				End Get
			End Property
			Private _CustomData As Integer
			Public ReadOnly Property CustomData As String
				Get
					' As in the form data wrapper, CustomData is one String, and nothing here
					' looks inside it.
					Return GartaNiaDB.GetString(Me._CustomData)
				End Get
			End Property
			Private _TableId As Integer
			Public ReadOnly Property TableId As Integer
				Get
					Return GartaNiaDB.GetInteger(Me._TableId)
				End Get
			End Property
			Private _ContactListId As Integer
			Public ReadOnly Property ContactListId As Integer
				Get
					Return GartaNiaDB.GetInteger(Me._ContactListId)
				End Get
			End Property
			Private _Created As Integer
			Public ReadOnly Property Created As DateTime
				Get
					Return GartaNiaDB.GetDateTime(Me._Created)
				End Get
			End Property
			Private _CreatedBy As Integer
			Public ReadOnly Property CreatedBy As Integer
				Get
					Return GartaNiaDB.GetInteger(Me._CreatedBy)
				End Get
			End Property
			Private _CreatedBy_Name As Integer
			Public ReadOnly Property CreatedBy_Name As String
				Get
					Return GartaNiaDB.GetString(Me._CreatedBy_Name)
				End Get
			End Property
			Private _LastEdited As Integer
			Public ReadOnly Property LastEdited As DateTime
				Get
					Return GartaNiaDB.GetDateTime(Me._LastEdited)
				End Get
			End Property
			Private _LastEditedBy As Integer
			Public ReadOnly Property LastEditedBy As Integer
				Get
					Return GartaNiaDB.GetInteger(Me._LastEditedBy)
				End Get
			End Property
			Private _LastEditedBy_Name As Integer
			Public ReadOnly Property LastEditedBy_Name As String
				Get
					Return GartaNiaDB.GetString(Me._LastEditedBy_Name)
				End Get
			End Property
			Private _Disabled As Integer
			Public ReadOnly Property Disabled As Boolean
				Get
					' Disabled comes back as a Boolean, so a caller testing whether a contact is
					' switched off gets True or False, not a number.
					Return GartaNiaDB.GetBoolean(Me._Disabled)
				End Get
			End Property
			Private _HasNotes As Integer
			Public ReadOnly Property HasNotes As Boolean
				Get
					Return GartaNiaDB.GetBoolean(Me._HasNotes)
				End Get
			End Property
			Private _IsInFavourites As Integer
			Public ReadOnly Property IsInFavourites As Boolean
				Get
					Return GartaNiaDB.GetBoolean(Me._IsInFavourites)
				End Get
			End Property
		End Class

		''' <summary>
		''' Only seven columns are looked up for saved searches. There are no *_Name columns, so
		''' CreatedBy and LastEditedBy come back as bare ids.
		''' </summary>
		Private Class OrganizationHierachy_LoadSavedSearchesByParent
			Inherits Provider.StoredProcedureWrapperBase
			Public Sub New(dataReader As Microsoft.Data.SqlClient.SqlDataReader)
				MyBase.New(dataReader)
			End Sub

			''' <summary>
			''' Every name must be in the saved-search result set, or GetOrdinal throws.
			''' </summary>
			Protected Overrides Sub GetOrdinal()
				' SearchCriteriaId is the id column of these rows; no other wrapper in this file
				' looks up that name.
				Me._SearchCriteriaId = GartaNiaDB.SQLDataReader.GetOrdinal("SearchCriteriaId")
				Me._Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
				Me._Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
				Me._LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("LastEdited")
				Me._CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
				Me._LastEditedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy")
				' IsInFavourites is the only Boolean column this wrapper reads.
				Me._IsInFavourites = GartaNiaDB.SQLDataReader.GetOrdinal("IsInFavourites")
			End Sub

			Private _SearchCriteriaId As Integer
			Public ReadOnly Property SearchCriteriaId As Integer
				Get
					Return GartaNiaDB.GetInteger(Me._SearchCriteriaId)
				End Get
			End Property
			Private _Name As Integer
			Public ReadOnly Property Name As String
				Get
					Return GartaNiaDB.GetString(Me._Name)
				End Get
			End Property
			Private _Created As Integer
			Public ReadOnly Property Created As DateTime
				Get
					' Created and LastEdited are both DateTime values; unlike the other wrappers,
					' no *_Name column accompanies their id counterparts.
					Return GartaNiaDB.GetDateTime(Me._Created)
				End Get
			End Property
			Private _LastEdited As Integer
			Public ReadOnly Property LastEdited As DateTime
				Get
					Return GartaNiaDB.GetDateTime(Me._LastEdited)
				End Get
			End Property
			Private _CreatedBy As Integer
			Public ReadOnly Property CreatedBy As Integer
				Get
					Return GartaNiaDB.GetInteger(Me._CreatedBy)
				End Get
			End Property
			Private _LastEditedBy As Integer
			Public ReadOnly Property LastEditedBy As Integer
				Get
					Return GartaNiaDB.GetInteger(Me._LastEditedBy)
				End Get
			End Property
			Private _IsInFavourites As Integer
			Public ReadOnly Property IsInFavourites As Boolean
				Get
					Return GartaNiaDB.GetBoolean(Me._IsInFavourites)
				End Get
			End Property
		End Class

		''' <summary>
		''' Wraps the reader for archive documents under a parent; this is the widest of these
		''' result sets.
		''' </summary>
		Private Class OrganizationHierachy_LoadArchiveDocumentsByParent
			Inherits Provider.StoredProcedureWrapperBase
			Public Sub New(dataReader As Microsoft.Data.SqlClient.SqlDataReader)
				MyBase.New(dataReader)
			End Sub

			''' <summary>
			''' All 54 names below must be in the result set. A single missing or renamed column
			''' makes GetOrdinal throw, even if nothing reads that property.
			''' </summary>
			Protected Overrides Sub GetOrdinal()
				' DocumentId, RefNodeId and NodeType are three separate Integer columns. RefNodeId
				' and NodeType have deleted-item counterparts, DeletedRefNodeId and
				' DeletedNodeType, further down.
				Me._DocumentId = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentId")
				Me._RefNodeId = GartaNiaDB.SQLDataReader.GetOrdinal("RefNodeId")
				Me._NodeType = GartaNiaDB.SQLDataReader.GetOrdinal("NodeType")
				Me._Title = GartaNiaDB.SQLDataReader.GetOrdinal("Title")
				' CheckOutTo is read as an Integer, not a Boolean, so a caller receives a number
				' and has to interpret it itself.
				Me._CheckOutTo = GartaNiaDB.SQLDataReader.GetOrdinal("CheckOutTo")
				' Extension is a String, and the separate ReadOnlyExtension column below is read
				' as a Boolean; both names must exist.
				Me._Extension = GartaNiaDB.SQLDataReader.GetOrdinal("Extension")
				Me._Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
				Me._CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
				Me._CreatedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy_Name")
				Me._LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("LastEdited")
				Me._LastEditedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy")
				Me._LastEditedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy_Name")
				' Summary and Description are both String columns, looked up separately and
				' returned without any merging.
				Me._Summary = GartaNiaDB.SQLDataReader.GetOrdinal("Summary")
				' Attachments (read as an Integer) and HasAttachment (read as a Boolean) are
				' different columns, and both are required.
				Me._Attachments = GartaNiaDB.SQLDataReader.GetOrdinal("Attachments")
				Me._FileId = GartaNiaDB.SQLDataReader.GetOrdinal("FileId")
				Me._Number = GartaNiaDB.SQLDataReader.GetOrdinal("Number")
				Me._MajorVersion = GartaNiaDB.SQLDataReader.GetOrdinal("MajorVersion")
				Me._MinorVersion = GartaNiaDB.SQLDataReader.GetOrdinal("MinorVersion")
				' Published, PublishedBy and PublishedBy_Name follow the same date, id and name
				' pattern as the Created and LastEdited groups.
				Me._Published = GartaNiaDB.SQLDataReader.GetOrdinal("Published")
				Me._PublishedBy = GartaNiaDB.SQLDataReader.GetOrdinal("PublishedBy")
				Me._PublishedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("PublishedBy_Name")
				Me._IsOffline = GartaNiaDB.SQLDataReader.GetOrdinal("IsOffline")
				' PathToPreview and PathToThumbnail are only read as strings; nothing here checks
				' or opens the paths.
				Me._PathToPreview = GartaNiaDB.SQLDataReader.GetOrdinal("PathToPreview")
				Me._PathToThumbnail = GartaNiaDB.SQLDataReader.GetOrdinal("PathToThumbnail")
				Me._ImageSize = GartaNiaDB.SQLDataReader.GetOrdinal("ImageSize")
				' The Deleted flag and the DeletedRefNodeId, DeletedNodeType, DeletedDate,
				' DeletedBy and DeletedBy_Name columns belong to the result set itself. They must
				' be present even when every row has Deleted set to False.
				Me._Deleted = GartaNiaDB.SQLDataReader.GetOrdinal("Deleted")
				Me._DeletedRefNodeId = GartaNiaDB.SQLDataReader.GetOrdinal("DeletedRefNodeId")
				Me._DeletedNodeType = GartaNiaDB.SQLDataReader.GetOrdinal("DeletedNodeType")
				Me._DeletedDate = GartaNiaDB.SQLDataReader.GetOrdinal("DeletedDate")
				Me._DeletedBy = GartaNiaDB.SQLDataReader.GetOrdinal("DeletedBy")
				Me._DeletedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("DeletedBy_Name")
				Me._ReadOnlyExtension = GartaNiaDB.SQLDataReader.GetOrdinal("ReadOnlyExtension")
				' TypeName is text, while Type and DocumentTypeId are Integers; these are three
				' separate columns, each with its own position.
				Me._TypeName = GartaNiaDB.SQLDataReader.GetOrdinal("TypeName")
				Me._HasNotes = GartaNiaDB.SQLDataReader.GetOrdinal("HasNotes")
				' Link is read as a String and LinkType as an Integer.
				Me._Link = GartaNiaDB.SQLDataReader.GetOrdinal("Link")
				Me._LinkType = GartaNiaDB.SQLDataReader.GetOrdinal("LinkType")
				Me._DocumentTypeId = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentTypeId")
				' TasksCount is taken directly from the result set as an Integer; nothing in this
				' wrapper counts tasks itself.
				Me._TasksCount = GartaNiaDB.SQLDataReader.GetOrdinal("TasksCount")
				Me._FullOffline = GartaNiaDB.SQLDataReader.GetOrdinal("FullOffline")
				Me._FileStatus = GartaNiaDB.SQLDataReader.GetOrdinal("FileStatus")
				Me._Description = GartaNiaDB.SQLDataReader.GetOrdinal("Description")
				' MailListId, Status, Type and OutlookItemKind are four Integer columns passed on
				' unchanged.
				Me._MailListId = GartaNiaDB.SQLDataReader.GetOrdinal("MailListId")
				Me._Status = GartaNiaDB.SQLDataReader.GetOrdinal("Status")
				Me._Type = GartaNiaDB.SQLDataReader.GetOrdinal("Type")
				Me._OutlookItemKind = GartaNiaDB.SQLDataReader.GetOrdinal("OutlookItemKind")
				' HasShortcut, Locked, HasAttachment and IsInProcessSigning are all read through
				' GetBoolean.
				Me._HasShortcut = GartaNiaDB.SQLDataReader.GetOrdinal("HasShortcut")
				Me._AgendaItemId = GartaNiaDB.SQLDataReader.GetOrdinal("AgendaItemId")
				Me._Locked = GartaNiaDB.SQLDataReader.GetOrdinal("Locked")
				Me._HasAttachment = GartaNiaDB.SQLDataReader.GetOrdinal("HasAttachment")
				Me._IsInProcessSigning = GartaNiaDB.SQLDataReader.GetOrdinal("IsInProcessSigning")
				Me._EnvelopesSubStatusesBitSum = GartaNiaDB.SQLDataReader.GetOrdinal("EnvelopesSubStatusesBitSum")
				' CertifiedBySigning is looked up like every other column; only its getter,
				' further down, is different.
				Me._CertifiedBySigning = GartaNiaDB.SQLDataReader.GetOrdinal("CertifiedBySigning")
				Me._ParentFileIsLocked = GartaNiaDB.SQLDataReader.GetOrdinal("ParentFileIsLocked")
				' ItemCount is the last of the names; like TasksCount, it is a stored number, not
				' one computed here.
				Me._ItemCount = GartaNiaDB.SQLDataReader.GetOrdinal("ItemCount")
			End Sub

			Private _DocumentId As Integer
			Public ReadOnly Property DocumentId As Integer
				Get
					Return GartaNiaDB.GetInteger(Me._DocumentId)
				End Get
			End Property
			Private _RefNodeId As Integer
			Public ReadOnly Property RefNodeId As Integer
				Get
					Return GartaNiaDB.GetInteger(Me._RefNodeId)
				End Get
			End Property
			Private _NodeType As Integer
			Public ReadOnly Property NodeType As Integer
				Get
					Return GartaNiaDB.GetInteger(Me._NodeType)
				End Get
			End Property
			Private _Title As Integer
			Public ReadOnly Property Title As String
				Get
					Return GartaNiaDB.GetString(Me._Title)
				End Get
			End Property
			Private _CheckOutTo As Integer
			Public ReadOnly Property CheckOutTo As Integer
				Get
					Return GartaNiaDB.GetInteger(Me._CheckOutTo)
				End Get
			End Property
			Private _Extension As Integer
			Public ReadOnly Property Extension As String
				Get
					Return GartaNiaDB.GetString(Me._Extension)
				End Get
			End Property
			Private _Created As Integer
			Public ReadOnly Property Created As DateTime
				Get
					Return GartaNiaDB.GetDateTime(Me._Created)
				End Get
			End Property
			Private _CreatedBy As Integer
			Public ReadOnly Property CreatedBy As Integer
				Get
					Return GartaNiaDB.GetInteger(Me._CreatedBy)
				End Get
			End Property
			Private _CreatedBy_Name As Integer
			Public ReadOnly Property CreatedBy_Name As String
				Get
					Return GartaNiaDB.GetString(Me._CreatedBy_Name)
				End Get
			End Property
			Private _LastEdited As Integer
			Public ReadOnly Property LastEdited As DateTime
				Get
					Return GartaNiaDB.GetDateTime(Me._LastEdited)
				End Get
			End Property
			Private _LastEditedBy As Integer
			Public ReadOnly Property LastEditedBy As Integer
				Get
					Return GartaNiaDB.GetInteger(Me._LastEditedBy)
				End Get
			End Property
			Private _LastEditedBy_Name As Integer
			Public ReadOnly Property LastEditedBy_Name As String
				Get
					Return GartaNiaDB.GetString(Me._LastEditedBy_Name)
				End Get
			End Property
			Private _Summary As Integer
			Public ReadOnly Property Summary As String
				Get
					Return GartaNiaDB.GetString(Me._Summary)
				End Get
			End Property
			Private _Attachments As Integer
			Public ReadOnly Property Attachments As Integer
				Get
					' Attachments is returned as an Integer, while HasAttachment further down is a
					' Boolean from its own column.
					Return GartaNiaDB.GetInteger(Me._Attachments)
				End Get
			End Property
			Private _FileId As Integer
			Public ReadOnly Property FileId As Integer
				Get
					Return GartaNiaDB.GetInteger(Me._FileId)
				End Get
			End Property
			''' <summary>
			''' Number is read as a String, so its text is kept as is and not parsed.
			''' </summary>
			Private _Number As Integer
			Public ReadOnly Property Number As String
				Get
					Return GartaNiaDB.GetString(Me._Number)
				End Get
			End Property
			''' <summary>
			''' MajorVersion and MinorVersion are read from two separate columns; nothing here
			''' combines them into one value.
			''' </summary>
			Private _MajorVersion As Integer
			Public ReadOnly Property MajorVersion As Integer
				Get
					Return GartaNiaDB.GetInteger(Me._MajorVersion)
				End Get
			End Property
			Private _MinorVersion As Integer
			Public ReadOnly Property MinorVersion As Integer
				Get
					Return GartaNiaDB.GetInteger(Me._MinorVersion)
				End Get
			End Property
			Private _Published As Integer
			Public ReadOnly Property Published As DateTime
				Get
					' Published is read with GetDateTime, like Created and LastEdited.
					Return GartaNiaDB.GetDateTime(Me._Published)
				End Get
			End Property
			Private _PublishedBy As Integer
			Public ReadOnly Property PublishedBy As Integer
				Get
					Return GartaNiaDB.GetInteger(Me._PublishedBy)
				End Get
			End Property
			Private _PublishedBy_Name As Integer
			Public ReadOnly Property PublishedBy_Name As String
				Get
					Return GartaNiaDB.GetString(Me._PublishedBy_Name)
				End Get
			End Property
			''' <summary>
			''' As in the file-folder wrapper, IsOffline is returned as an Integer, not a Boolean.
			''' </summary>
			Private _IsOffline As Integer
			' Automat generierte Spalten 
			Public ReadOnly Property IsOffline As Integer
				Get
					Return GartaNiaDB.GetInteger(Me._IsOffline)
				End Get
			End Property
			' Automat generierte Spalten 
			Private _PathToPreview As Integer
			Public ReadOnly Property PathToPreview As String
				Get
					Return GartaNiaDB.GetString(Me._PathToPreview)
				End Get
			End Property
			Private _PathToThumbnail As Integer
			Public ReadOnly Property PathToThumbnail As String
				Get
					Return GartaNiaDB.GetString(Me._PathToThumbnail)
				End Get
			End Property
			''' <summary>
			''' ImageSize is read as a String, not as a number.
			''' </summary>
			Private _ImageSize As Integer
			Public ReadOnly Property ImageSize As String
				Get
					Return GartaNiaDB.GetString(Me._ImageSize)
				End Get
			End Property
			Private _Deleted As Integer
			Public ReadOnly Property Deleted As Boolean
				Get
					' Deleted comes back as a Boolean and DeletedDate below as a DateTime. A
					' caller can test the flag before relying on the date.
					Return GartaNiaDB.GetBoolean(Me._Deleted)
				End Get
			End Property
			Private _DeletedRefNodeId As Integer
			Public ReadOnly Property DeletedRefNodeId As Integer
				Get
					Return GartaNiaDB.GetInteger(Me._DeletedRefNodeId)
				End Get
			End Property
			Private _DeletedNodeType As Integer
			Public ReadOnly Property DeletedNodeType As Integer
				Get
					Return GartaNiaDB.GetInteger(Me._DeletedNodeType)
				End Get
			End Property
			Private _DeletedDate As Integer
			Public ReadOnly Property DeletedDate As DateTime
				Get
					Return GartaNiaDB.GetDateTime(Me._DeletedDate)
				End Get
			End Property
			Private _DeletedBy As Integer
			Public ReadOnly Property DeletedBy As Integer
				Get
					Return GartaNiaDB.GetInteger(Me._DeletedBy)
				End Get
			End Property
			Private _DeletedBy_Name As Integer
			Public ReadOnly Property DeletedBy_Name As String
				Get
					Return GartaNiaDB.GetString(Me._DeletedBy_Name)
				End Get
			End Property
			Private _ReadOnlyExtension As Integer
			Public ReadOnly Property ReadOnlyExtension As Boolean
				Get
					Return GartaNiaDB.GetBoolean(Me._ReadOnlyExtension)
				End Get
			End Property
			Private _TypeName As Integer
			Public ReadOnly Property TypeName As String
				Get
					Return GartaNiaDB.GetString(Me._TypeName)
				End Get
			End Property
			Private _HasNotes As Integer
			Public ReadOnly Property HasNotes As Boolean
				Get
					Return GartaNiaDB.GetBoolean(Me._HasNotes)
				End Get
			End Property
			Private _Link As Integer
			Public ReadOnly Property Link As String
				Get
					Return GartaNiaDB.GetString(Me._Link)
				End Get
			End Property
			Private _LinkType As Integer
			Public ReadOnly Property LinkType As Integer
				Get
					Return GartaNiaDB.GetInteger(Me._LinkType)
				End Get
			End Property
			Private _DocumentTypeId As Integer
			Public ReadOnly Property DocumentTypeId As Integer
				Get
					Return GartaNiaDB.GetInteger(Me._DocumentTypeId)
				End Get
			End Property
			Private _TasksCount As Integer
			Public ReadOnly Property TasksCount As Integer
				Get
					' TasksCount is passed on exactly as the column holds it.
					Return GartaNiaDB.GetInteger(Me._TasksCount)
				End Get
			End Property
			''' <summary>
			''' FullOffline is returned as an Integer here too.
			''' </summary>
			Private _FullOffline As Integer
			' Automat generierte Spalten 
			Public ReadOnly Property FullOffline As Integer
				Get
					Return GartaNiaDB.GetInteger(Me._FullOffline)
				End Get
			End Property
			' Automat generierte Spalten 
			Private _FileStatus As Integer
			Public ReadOnly Property FileStatus As Integer
				Get
					Return GartaNiaDB.GetInteger(Me._FileStatus)
				End Get
			End Property
			Private _Description As Integer
			Public ReadOnly Property Description As String
				Get
					Return GartaNiaDB.GetString(Me._Description)
				End Get
			End Property
			Private _MailListId As Integer
			Public ReadOnly Property MailListId As Integer
				Get
					Return GartaNiaDB.GetInteger(Me._MailListId)
				End Get
			End Property
			Private _Status As Integer
			Public ReadOnly Property Status As Integer
				Get
					' Status is an Integer with no enum conversion, just like FileStatus above.
					Return GartaNiaDB.GetInteger(Me._Status)
				End Get
			End Property
			Private _Type As Integer
			Public ReadOnly Property Type As Integer
				Get
					Return GartaNiaDB.GetInteger(Me._Type)
				End Get
			End Property
			Private _OutlookItemKind As Integer
			Public ReadOnly Property OutlookItemKind As Integer
				Get
					Return GartaNiaDB.GetInteger(Me._OutlookItemKind)
				End Get
			End Property
			Private _HasShortcut As Integer
			Public ReadOnly Property HasShortcut As Boolean
				Get
					Return GartaNiaDB.GetBoolean(Me._HasShortcut)
				End Get
			End Property
			Private _AgendaItemId As Integer
			Public ReadOnly Property AgendaItemId As Integer
				Get
					Return GartaNiaDB.GetInteger(Me._AgendaItemId)
				End Get
			End Property
			Private _Locked As Integer
			Public ReadOnly Property Locked As Boolean
				Get
					Return GartaNiaDB.GetBoolean(Me._Locked)
				End Get
			End Property
			Private _HasAttachment As Integer
			Public ReadOnly Property HasAttachment As Boolean
				Get
					Return GartaNiaDB.GetBoolean(Me._HasAttachment)
				End Get
			End Property
			Private _IsInProcessSigning As Integer
			Public ReadOnly Property IsInProcessSigning As Boolean
				Get
					Return GartaNiaDB.GetBoolean(Me._IsInProcessSigning)
				End Get
			End Property
			''' <summary>
			''' The column comes back as one Integer; nothing in this wrapper splits it into parts.
			''' </summary>
			Private _EnvelopesSubStatusesBitSum As Integer
			Public ReadOnly Property EnvelopesSubStatusesBitSum As Integer
				Get
					Return GartaNiaDB.GetInteger(Me._EnvelopesSubStatusesBitSum)
				End Get
			End Property
			''' <summary>
			''' Unlike every other integer column, this one goes through
			''' GetIntegerButZeroNotConsiderAsNull with -1 as the second argument. Keep that helper
			''' and argument together when changing how the column is read.
			''' </summary>
			Private _CertifiedBySigning As Integer
			Public ReadOnly Property CertifiedBySigning As Integer
				Get
					Return GartaNiaDB.GetIntegerButZeroNotConsiderAsNull(Me._CertifiedBySigning, -1)
				End Get
			End Property
			Private _ParentFileIsLocked As Integer
			Public ReadOnly Property ParentFileIsLocked As Boolean
				Get
					Return GartaNiaDB.GetBoolean(Me._ParentFileIsLocked)
				End Get
			End Property
			Private _ItemCount As Integer
			Public ReadOnly Property ItemCount As Integer
				Get
					' ItemCount is read with GetInteger like the other counts.
					Return GartaNiaDB.GetInteger(Me._ItemCount)
				End Get
			End Property
		End Class

		Partial Private Class OrganizationHierachy_LoadAutomaticDiscardingArchieveFoldersByParent
			Inherits Provider.StoredProcedureWrapperBase
			''' <summary>
			''' The reader goes straight to the base class, as in the other wrappers.
			''' </summary>
			Public Sub New(dataReader As Microsoft.Data.SqlClient.SqlDataReader)
				MyBase.New(dataReader)
			End Sub

			''' <summary>
			''' These fields are named after the columns of the discarding-folder rows. Most of the
			''' names match the file-folder wrapper, with the AutomaticDiscarding* and HasSubFiles
			''' fields added.
			''' </summary>
			Private _FolderID As Integer
			''' <summary>
			''' Each of these fields holds a column position, not a value, so every field is an
			''' Integer whatever the type of its column.
			''' </summary>
			Private _RefNodeId As Integer
			Private _NodeType As Integer
			Private _Name As Integer
			Private _Description As Integer
			Private _Created As Integer
			Private _CreatedBy As Integer
			Private _CreatedBy_Name As Integer
			Private _LastEdited As Integer
			Private _LastEditedBy As Integer
			Private _LastEditedBy_Name As Integer
			''' <summary>
			''' _IsOffline and _FullOffline share their names with the file-folder wrapper's fields,
			''' whose properties return Integers for both.
			''' </summary>
			Private _IsOffline As Integer
			' Automat generierte Spalten 
			Private _IsImageFolder As Integer
			Private _HasNotes As Integer
			Private _FullOffline As Integer
			Private _FileId As Integer
			Private _FileFileId As Integer
			''' <summary>
			''' _FileTitle and _FileNumber mirror the file-folder wrapper, where both columns are
			''' read as strings.
			''' </summary>
			Private _FileTitle As Integer
			Private _FileNumber As Integer
			Private _FileStatus As Integer
			Private _HasDocumentsOrDocumentShortCuts As Integer
			Private _Type As Integer
			''' <summary>
			''' _PermissionRootRecordId, _PermissionRootTableId and _PermissionsDisconnected repeat
			''' the permission fields of the file-folder wrapper under the same names.
			''' </summary>
			Private _PermissionRootRecordId As Integer
			Private _PermissionRootTableId As Integer
			Private _PermissionsDisconnected As Integer
			Private _ParentFileRefNodeId As Integer
			Private _ParentFileNodeType As Integer
			''' <summary>
			''' This wrapper has _Locked where the file-folder wrapper has _ParentFileIsLocked; the
			''' names differ, so they are separate fields.
			''' </summary>
			Private _Locked As Integer
			Private _PACReferenceId As Integer
			''' <summary>
			''' _AutomaticDiscardingCodeId and _AutomaticDiscardingCodeName hold positions for an id
			''' column and its name column. They are paired the same way as CreatedBy and
			''' CreatedBy_Name elsewhere.
			''' </summary>
			Private _AutomaticDiscardingCodeId As Integer
			Private _AutomaticDiscardingCodeName As Integer
			Private _AutomaticDiscardedDate As Integer
			''' <summary>
			''' _AutomaticDiscardingState has the same name as the field that the file-folder
			''' wrapper's AutomaticDiscardingState property converts to DiscardingState.
			''' </summary>
			Private _AutomaticDiscardingState As Integer
			Private _AutomaticDiscardingConflict As Integer
			''' <summary>
			''' HasSubFiles is a different name from HasChildFolders in the file-folder wrapper, so
			''' the two fields are not interchangeable.
			''' </summary>
			Private _HasSubFiles As Integer
			' Automat generierte Spalten 
		End Class
	End Class
End Namespace

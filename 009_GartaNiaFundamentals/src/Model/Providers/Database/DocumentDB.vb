' Exposes rows of three stored-procedure result sets about documents as typed, read-only
' properties, with one nested wrapper per result set, each derived from
' Provider.StoredProcedureWrapperBase. A wrapper keeps one Int32 column position per column and
' reads the current row through GartaNiaDB, either with its typed helpers GetInteger, GetString,
' GetDateTime, GetBoolean and GetLong or with the reader's indexer. The positions must be set
' before any property is read; the by-parent wrapper sets them in GetOrdinal by column name. The
' caller then moves the reader and reads each row's properties, because the wrappers store
' positions and never row values.
Imports GartaNia.Fundamentals.GartaNiaExtensions

Namespace Model.Providers.Database
Partial Public Class Document
    Inherits GartaNia.Fundamentals.Model.Providers.Document

	Partial Private Class Document_LoadAllOnlineDocumentsInFile
		Inherits Provider.StoredProcedureWrapperBase

		''' <summary>
		''' These fields hold column positions in the reader, not column values. That is why they
		''' are all Int32 even where the matching property returns a String, DateTime, Boolean or
		''' Long. This result set has DocumentStoreName but no DocumentId or RefNodeId, so its
		''' fields follow this procedure's columns and not those of the other wrappers.
		''' </summary>
		Private _NodeType As Int32
		''' <summary>
		''' Like every ordinal here, _FileId is only an index. If FileId is the third column of the
		''' result, it holds 2, because SqlDataReader positions start at 0.
		''' </summary>
		Private _FileId As Int32
		Private _Title As Int32
		''' <summary>
		''' _GUID feeds a getter that reads through the reader's indexer rather than a typed helper,
		''' so this position is used directly with SqlDataReader.Item.
		''' </summary>
		Private _GUID As Int32
		Private _CheckOutPath As Int32
		''' <summary>
		''' _CheckOutTo and _CheckOutPath are separate columns, one read as Int32 and the other as
		''' String, so each needs its own position.
		''' </summary>
		Private _CheckOutTo As Int32
		Private _DocumentStoreId As Int32
		Private _Deleted As Int32
		Private _Name As Int32
		Private _Extension As Int32
		Private _DocumentTypeId As Int32
		Private _CustomData As Int32
		Private _Created As Int32
		Private _CreatedBy As Int32
		''' <summary>
		''' Several values come as an id and name pair, such as _CreatedBy and _CreatedBy_Name. The
		''' id is read as Int32 and the name as String, from two different columns.
		''' </summary>
		Private _CreatedBy_Name As Int32
		Private _LastEdited As Int32
		Private _LastEditedBy As Int32
		Private _LastEditedBy_Name As Int32
		Private _Type As Int32
		Private _TemplateId As Int32
		Private _Summary As Int32
		Private _Number As Int32
		Private _Published As Int32
		Private _PublishedBy As Int32
		Private _PublishedBy_Name As Int32
		Private _Responsible As Int32
		Private _Status As Int32
		Private _Link As Int32
		Private _LinkType As Int32
		Private _IsOffline As Int32
		Private _DocumentVersionId As Int32
		Private _RefDocumentId As Int32
		Private _MajorVersion As Int32
		Private _MinorVersion As Int32
		Private _Active As Int32
		Private _ActiveDraft As Int32
		Private _Path As Int32
		''' <summary>
		''' _vGUID, _vDocumentStoreId, _vCreated, _vCreatedBy and _vCreatedBy_Name point at columns
		''' distinct from GUID, DocumentStoreId, Created, CreatedBy and CreatedBy_Name. Each has its
		''' own position, so the two values of a pair may differ within one row.
		''' </summary>
		Private _vGUID As Int32
		Private _Description As Int32
		Private _vDocumentStoreId As Int32
		Private _vCreated As Int32
		Private _vCreatedBy As Int32
		Private _vCreatedBy_Name As Int32
		Private _DocumentData As Int32
		Private _IndexErrorMessage As Int32
		Private _IndexLastError As Int32
		Private _IndexErrorCount As Int32
		Private _FileSize As Int32
		Private _HasHtmVersion As Int32
		Private _HasPdfVersion As Int32
		Private _HtmErrorMessage As Int32
		Private _PathToPreview As Int32
		Private _PathToThumbnail As Int32
		Private _ImageSize As Int32
		Private _ReadOnlyExtension As Int32
		Private _DeletedRefNodeId As Int32
		Private _DeletedNodeType As Int32
		Private _DeletedDate As Int32
		Private _DeletedBy As Int32
		''' <summary>
		''' The Properties_ positions are independent of _LastEdited, _LastEditedBy and
		''' _LastEditedBy_Name, so a row carries two separate sets of last-edited columns that can
		''' hold different values.
		''' </summary>
		Private _Properties_LastEdited As Int32
		Private _Properties_LastEditedBy As Int32
		Private _Properties_LastEditedBy_Name As Int32
		Private _DocumentStoreName As Int32
		Private _MailListId As Int32
		Private _FileStatus As Int32
		''' <summary>
		''' _ParentFileIsLocked is declared in all three wrappers. Here and in the by-parent wrapper
		''' its getter reads it as Boolean.
		''' </summary>
		Private _ParentFileIsLocked As Int32

		''' <summary>
		''' NodeType is returned as the raw Int32 from the column. This getter does no conversion to
		''' an enumeration, so callers work with the stored code.
		''' </summary>
		Public ReadOnly Property NodeType() As Int32
			Get
				' Every getter reads the reader's current row at the time of the call. The same
				' property therefore returns a different value after the reader moves to the next
				' row. A closed SqlDataReader throws InvalidOperationException on access, so
				' values needed later must be copied out before the reader is closed.
				Return (GartaNiaDB.GetInteger(_NodeType))
			End Get
		End Property

		Public ReadOnly Property FileId() As Int32
			Get
				Return (GartaNiaDB.GetInteger(_FileId))
			End Get
		End Property

		''' <summary>
		''' In this wrapper every text column goes through GartaNiaDB.GetString except GUID and
		''' vGUID. Whatever GetString does with NULL therefore applies to Title and all the other
		''' String getters here.
		''' </summary>
		Public ReadOnly Property Title() As String
			Get
				Return (GartaNiaDB.GetString(_Title))
			End Get
		End Property

		Public ReadOnly Property GUID() As String
			Get
				' The raw value is converted with ToString instead of GetString, so the getter
				' does not depend on the column's runtime type. A Guid value gives the
				' 36-character hyphenated form, which is 32 hex digits plus 4 hyphens. A NULL
				' arrives as DBNull, whose ToString gives an empty string rather than Nothing.
				Return (GartaNiaDB.SQLDataReader(_GUID).ToString())
			End Get
		End Property

		Public ReadOnly Property CheckOutPath() As String
			Get
				Return (GartaNiaDB.GetString(_CheckOutPath))
			End Get
		End Property

		Public ReadOnly Property CheckOutTo() As Int32
			Get
				Return (GartaNiaDB.GetInteger(_CheckOutTo))
			End Get
		End Property

		Public ReadOnly Property DocumentStoreId() As Int32
			Get
				Return (GartaNiaDB.GetInteger(_DocumentStoreId))
			End Get
		End Property

		''' <summary>
		''' Deleted is a Boolean, while DeletedRefNodeId, DeletedNodeType and DeletedBy are Int32
		''' and DeletedDate is a DateTime. They come from separate columns and no getter checks one
		''' against another, so DeletedDate is read even for a row whose Deleted is False.
		''' </summary>
		Public ReadOnly Property Deleted() As Boolean
			Get
				Return (GartaNiaDB.GetBoolean(_Deleted))
			End Get
		End Property

		''' <summary>
		''' Name and Extension are returned separately. Combining them, for example "report" and
		''' "pdf", is left to the caller.
		''' </summary>
		Public ReadOnly Property Name() As String
			Get
				Return (GartaNiaDB.GetString(_Name))
			End Get
		End Property

		Public ReadOnly Property Extension() As String
			Get
				Return (GartaNiaDB.GetString(_Extension))
			End Get
		End Property

		Public ReadOnly Property DocumentTypeId() As Int32
			Get
				Return (GartaNiaDB.GetInteger(_DocumentTypeId))
			End Get
		End Property

		Public ReadOnly Property CustomData() As String
			Get
				Return (GartaNiaDB.GetString(_CustomData))
			End Get
		End Property

		''' <summary>
		''' Created is returned as a non-nullable DateTime, so a NULL in the column cannot come back
		''' as Nothing. Whether NULL gives a default value or an exception depends on
		''' GartaNiaDB.GetDateTime.
		''' </summary>
		Public ReadOnly Property Created() As DateTime
			Get
				Return (GartaNiaDB.GetDateTime(_Created))
			End Get
		End Property

		Public ReadOnly Property CreatedBy() As Int32
			Get
				Return (GartaNiaDB.GetInteger(_CreatedBy))
			End Get
		End Property

		Public ReadOnly Property CreatedBy_Name() As String
			Get
				Return (GartaNiaDB.GetString(_CreatedBy_Name))
			End Get
		End Property

		Public ReadOnly Property LastEdited() As DateTime
			Get
				Return (GartaNiaDB.GetDateTime(_LastEdited))
			End Get
		End Property

		Public ReadOnly Property LastEditedBy() As Int32
			Get
				Return (GartaNiaDB.GetInteger(_LastEditedBy))
			End Get
		End Property

		Public ReadOnly Property LastEditedBy_Name() As String
			Get
				Return (GartaNiaDB.GetString(_LastEditedBy_Name))
			End Get
		End Property

		Public ReadOnly Property Type() As Int32
			Get
				Return (GartaNiaDB.GetInteger(_Type))
			End Get
		End Property

		Public ReadOnly Property TemplateId() As Int32
			Get
				Return (GartaNiaDB.GetInteger(_TemplateId))
			End Get
		End Property

		Public ReadOnly Property Summary() As String
			Get
				Return (GartaNiaDB.GetString(_Summary))
			End Get
		End Property

		''' <summary>
		''' Number is a String, so comparisons on it are textual. An ordinal sort puts "10" before
		''' "9" because '1' precedes '9', so the value must be parsed first if numeric order is
		''' needed.
		''' </summary>
		Public ReadOnly Property Number() As String
			Get
				Return (GartaNiaDB.GetString(_Number))
			End Get
		End Property

		''' <summary>
		''' Published uses the same DateTime path as Created, and so do LastEdited, IndexLastError,
		''' DeletedDate and Properties_LastEdited. The NULL behaviour of GetDateTime applies to each
		''' of them.
		''' </summary>
		Public ReadOnly Property Published() As DateTime
			Get
				Return (GartaNiaDB.GetDateTime(_Published))
			End Get
		End Property

		Public ReadOnly Property PublishedBy() As Int32
			Get
				Return (GartaNiaDB.GetInteger(_PublishedBy))
			End Get
		End Property

		Public ReadOnly Property PublishedBy_Name() As String
			Get
				Return (GartaNiaDB.GetString(_PublishedBy_Name))
			End Get
		End Property

		Public ReadOnly Property Responsible() As Int32
			Get
				Return (GartaNiaDB.GetInteger(_Responsible))
			End Get
		End Property

		Public ReadOnly Property Status() As Int32
			Get
				Return (GartaNiaDB.GetInteger(_Status))
			End Get
		End Property

		Public ReadOnly Property Link() As String
			Get
				Return (GartaNiaDB.GetString(_Link))
			End Get
		End Property

		Public ReadOnly Property LinkType() As Int32
			Get
				Return (GartaNiaDB.GetInteger(_LinkType))
			End Get
		End Property

		Public ReadOnly Property IsOffline() As Int32
			Get
				' IsOffline is returned as an Int32 and not as a Boolean like Deleted or Active,
				' so callers compare it as a number.
				Return (GartaNiaDB.GetInteger(_IsOffline))
			End Get
		End Property

		Public ReadOnly Property DocumentVersionId() As Int32
			Get
				Return (GartaNiaDB.GetInteger(_DocumentVersionId))
			End Get
		End Property

		Public ReadOnly Property RefDocumentId() As Int32
			Get
				Return (GartaNiaDB.GetInteger(_RefDocumentId))
			End Get
		End Property

		''' <summary>
		''' To order versions, compare MajorVersion first and MinorVersion only on a tie. For
		''' example, 2.0 comes after 1.10 because 2 &gt; 1, even though the minor value 10 &gt; 0.
		''' </summary>
		Public ReadOnly Property MajorVersion() As Int32
			Get
				Return (GartaNiaDB.GetInteger(_MajorVersion))
			End Get
		End Property

		Public ReadOnly Property MinorVersion() As Int32
			Get
				Return (GartaNiaDB.GetInteger(_MinorVersion))
			End Get
		End Property

		''' <summary>
		''' Active and ActiveDraft are two separate Boolean columns, so this wrapper accepts any of
		''' the four combinations without checking them.
		''' </summary>
		Public ReadOnly Property Active() As Boolean
			Get
				Return (GartaNiaDB.GetBoolean(_Active))
			End Get
		End Property

		Public ReadOnly Property ActiveDraft() As Boolean
			Get
				Return (GartaNiaDB.GetBoolean(_ActiveDraft))
			End Get
		End Property

		Public ReadOnly Property Path() As String
			Get
				Return (GartaNiaDB.GetString(_Path))
			End Get
		End Property

		''' <summary>
		''' Read the same way as GUID: the raw value goes through ToString, so a NULL yields an
		''' empty string.
		''' </summary>
		Public ReadOnly Property vGUID() As String
			Get
				Return (GartaNiaDB.SQLDataReader(_vGUID).ToString())
			End Get
		End Property

		Public ReadOnly Property Description() As String
			Get
				Return (GartaNiaDB.GetString(_Description))
			End Get
		End Property

		Public ReadOnly Property vDocumentStoreId() As Int32
			Get
				Return (GartaNiaDB.GetInteger(_vDocumentStoreId))
			End Get
		End Property

		Public ReadOnly Property vCreated() As DateTime
			Get
				Return (GartaNiaDB.GetDateTime(_vCreated))
			End Get
		End Property

		Public ReadOnly Property vCreatedBy() As Int32
			Get
				Return (GartaNiaDB.GetInteger(_vCreatedBy))
			End Get
		End Property

		Public ReadOnly Property vCreatedBy_Name() As String
			Get
				Return (GartaNiaDB.GetString(_vCreatedBy_Name))
			End Get
		End Property

		''' <summary>
		''' DocumentData is fetched through GetString on every access. Reading the property twice
		''' reads the column twice, so a caller that needs it repeatedly should keep the returned
		''' string.
		''' </summary>
		Public ReadOnly Property DocumentData() As String
			Get
				Return (GartaNiaDB.GetString(_DocumentData))
			End Get
		End Property

		Public ReadOnly Property IndexErrorMessage() As String
			Get
				Return (GartaNiaDB.GetString(_IndexErrorMessage))
			End Get
		End Property

		''' <summary>
		''' IndexLastError is read as a DateTime even when IndexErrorCount is 0. The getter does not
		''' consult the count first.
		''' </summary>
		Public ReadOnly Property IndexLastError() As DateTime
			Get
				Return (GartaNiaDB.GetDateTime(_IndexLastError))
			End Get
		End Property

		Public ReadOnly Property IndexErrorCount() As Int32
			Get
				Return (GartaNiaDB.GetInteger(_IndexErrorCount))
			End Get
		End Property

		Public ReadOnly Property FileSize() As Long
			Get
				' FileSize is the only value read as Long. The ordinal field stays Int32; only the
				' returned value is 64-bit. A size above Int32.MaxValue (2,147,483,647 bytes),
				' such as 3,221,225,472 bytes for 3 GiB, therefore fits in the return type.
				Return (GartaNiaDB.GetLong(_FileSize))
			End Get
		End Property

		''' <summary>
		''' HasHtmVersion and HasPdfVersion are independent Boolean columns. HtmErrorMessage is read
		''' separately as text and plays no part in either flag.
		''' </summary>
		Public ReadOnly Property HasHtmVersion() As Boolean
			Get
				Return (GartaNiaDB.GetBoolean(_HasHtmVersion))
			End Get
		End Property

		Public ReadOnly Property HasPdfVersion() As Boolean
			Get
				Return (GartaNiaDB.GetBoolean(_HasPdfVersion))
			End Get
		End Property

		Public ReadOnly Property HtmErrorMessage() As String
			Get
				Return (GartaNiaDB.GetString(_HtmErrorMessage))
			End Get
		End Property

		Public ReadOnly Property PathToPreview() As String
			Get
				Return (GartaNiaDB.GetString(_PathToPreview))
			End Get
		End Property

		Public ReadOnly Property PathToThumbnail() As String
			Get
				Return (GartaNiaDB.GetString(_PathToThumbnail))
			End Get
		End Property

		Public ReadOnly Property ImageSize() As String
			Get
				' ImageSize is returned as text, so any numeric use of it must be parsed by the
				' caller.
				Return (GartaNiaDB.GetString(_ImageSize))
			End Get
		End Property

		Public ReadOnly Property ReadOnlyExtension() As Boolean
			Get
				Return (GartaNiaDB.GetBoolean(_ReadOnlyExtension))
			End Get
		End Property

		Public ReadOnly Property DeletedRefNodeId() As Int32
			Get
				Return (GartaNiaDB.GetInteger(_DeletedRefNodeId))
			End Get
		End Property

		Public ReadOnly Property DeletedNodeType() As Int32
			Get
				Return (GartaNiaDB.GetInteger(_DeletedNodeType))
			End Get
		End Property

		Public ReadOnly Property DeletedDate() As DateTime
			Get
				Return (GartaNiaDB.GetDateTime(_DeletedDate))
			End Get
		End Property

		Public ReadOnly Property DeletedBy() As Int32
			Get
				Return (GartaNiaDB.GetInteger(_DeletedBy))
			End Get
		End Property

		Public ReadOnly Property Properties_LastEdited() As DateTime
			Get
				Return (GartaNiaDB.GetDateTime(_Properties_LastEdited))
			End Get
		End Property

		Public ReadOnly Property Properties_LastEditedBy() As Int32
			Get
				Return (GartaNiaDB.GetInteger(_Properties_LastEditedBy))
			End Get
		End Property

		Public ReadOnly Property Properties_LastEditedBy_Name() As String
			Get
				Return (GartaNiaDB.GetString(_Properties_LastEditedBy_Name))
			End Get
		End Property

		Public ReadOnly Property DocumentStoreName() As String
			Get
				Return (GartaNiaDB.GetString(_DocumentStoreName))
			End Get
		End Property

		''' <summary>
		''' MailListId is read as Int32. The by-parent wrapper reads a separate LetterMailingListId
		''' next to it.
		''' </summary>
		Public ReadOnly Property MailListId() As Int32
			Get
				Return (GartaNiaDB.GetInteger(_MailListId))
			End Get
		End Property

		Public ReadOnly Property FileStatus() As Int32
			Get
				Return (GartaNiaDB.GetInteger(_FileStatus))
			End Get
		End Property

		Public ReadOnly Property ParentFileIsLocked() As Boolean
			Get
				Return (GartaNiaDB.GetBoolean(_ParentFileIsLocked))
			End Get
		End Property
	End Class

	''' <summary>
	''' Wrapper for the by-parent result. Besides the per-document columns it carries DocumentId,
	''' RefNodeId and LetterMailingListId, and it has no DocumentStoreName column.
	''' </summary>
	Private Class Document_LoadDocumentListByParentId
		Inherits Provider.StoredProcedureWrapperBase

		''' <summary>
		''' Each field is the position of one column in the reader, filled by GetOrdinal below. The
		''' getters read the current row through that position on every call and cache nothing.
		''' </summary>
		Private _DocumentId As Int32
		Private _RefNodeId As Int32
		Private _NodeType As Int32
		Private _FileId As Int32
		Private _Title As Int32
		Private _GUID As Int32
		Private _CheckOutPath As Int32
		Private _CheckOutTo As Int32
		Private _DocumentStoreId As Int32
		Private _Deleted As Int32
		Private _Name As Int32
		Private _Extension As Int32
		Private _DocumentTypeId As Int32
		Private _CustomData As Int32
		Private _Created As Int32
		Private _CreatedBy As Int32
		Private _CreatedBy_Name As Int32
		Private _LastEdited As Int32
		Private _LastEditedBy As Int32
		Private _LastEditedBy_Name As Int32
		Private _Type As Int32
		Private _TemplateId As Int32
		Private _Summary As Int32
		Private _Number As Int32
		Private _Published As Int32
		Private _PublishedBy As Int32
		Private _PublishedBy_Name As Int32
		Private _Responsible As Int32
		Private _Status As Int32
		Private _Link As Int32
		Private _LinkType As Int32
		Private _IsOffline As Int32
		Private _DocumentVersionId As Int32
		Private _RefDocumentId As Int32
		Private _MajorVersion As Int32
		Private _MinorVersion As Int32
		Private _Active As Int32
		Private _ActiveDraft As Int32
		Private _Path As Int32
		Private _vGUID As Int32
		Private _Description As Int32
		Private _vDocumentStoreId As Int32
		Private _vCreated As Int32
		Private _vCreatedBy As Int32
		Private _vCreatedBy_Name As Int32
		Private _DocumentData As Int32
		Private _IndexErrorMessage As Int32
		Private _IndexLastError As Int32
		Private _IndexErrorCount As Int32
		Private _FileSize As Int32
		Private _HasHtmVersion As Int32
		Private _HasPdfVersion As Int32
		Private _HtmErrorMessage As Int32
		Private _ImageSize As Int32
		Private _ReadOnlyExtension As Int32
		Private _DeletedRefNodeId As Int32
		Private _DeletedNodeType As Int32
		Private _DeletedDate As Int32
		Private _DeletedBy As Int32
		Private _Properties_LastEdited As Int32
		Private _Properties_LastEditedBy As Int32
		Private _Properties_LastEditedBy_Name As Int32
		Private _MailListId As Int32
		Private _FileStatus As Int32
		''' <summary>
		''' _PathToPreview and _PathToThumbnail are declared after _FileStatus here, but after
		''' _HtmErrorMessage in the in-file wrapper. Only the GetOrdinal lookup decides which column
		''' each field points to.
		''' </summary>
		Private _PathToPreview As Int32
		Private _PathToThumbnail As Int32
		''' <summary>
		''' Of the three wrappers in this class, only this one declares _LetterMailingListId.
		''' </summary>
		Private _LetterMailingListId As Int32
		Private _ParentFileIsLocked As Int32

		''' <summary>
		''' The parameter is the Microsoft.Data.SqlClient reader type, so a
		''' System.Data.SqlClient.SqlDataReader cannot be passed even though the class names match.
		''' </summary>
		Public Sub New(dataReader As Microsoft.Data.SqlClient.SqlDataReader)

			' The reader goes to the base class unchanged. Nothing in this class advances or
			' closes it; the getters only read the current row.
			MyBase.New(dataReader)

		End Sub

		''' <summary>
		''' Fills every ordinal field from the result set's column names. A field that is not
		''' assigned here keeps its default of 0, and its getter would then read the first column of
		''' the row instead of its own, with no error raised.
		''' </summary>
		Protected Overrides Sub GetOrdinal()

			' Each column is looked up by name, so the order of these assignments and the column
			' order in the procedure's result do not matter. Every name here must still exist in
			' the result set: SqlDataReader.GetOrdinal throws IndexOutOfRangeException for an
			' unknown name, so renaming or dropping a column in the procedure fails at this lookup
			' rather than in a getter.
			_DocumentId = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentId")
			' Each name is resolved once here, so every getter can then read by index on every row
			' without repeating the name search.
			_RefNodeId = GartaNiaDB.SQLDataReader.GetOrdinal("RefNodeId")
			_NodeType = GartaNiaDB.SQLDataReader.GetOrdinal("NodeType")
			_FileId = GartaNiaDB.SQLDataReader.GetOrdinal("FileId")
			_Title = GartaNiaDB.SQLDataReader.GetOrdinal("Title")
			' GUID and vGUID are resolved like any other column. Only their getters differ,
			' because they read through the indexer instead of a typed helper.
			_GUID = GartaNiaDB.SQLDataReader.GetOrdinal("GUID")
			_CheckOutPath = GartaNiaDB.SQLDataReader.GetOrdinal("CheckOutPath")
			_CheckOutTo = GartaNiaDB.SQLDataReader.GetOrdinal("CheckOutTo")
			_DocumentStoreId = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentStoreId")
			_Deleted = GartaNiaDB.SQLDataReader.GetOrdinal("Deleted")
			_Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
			_Extension = GartaNiaDB.SQLDataReader.GetOrdinal("Extension")
			_DocumentTypeId = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentTypeId")
			_CustomData = GartaNiaDB.SQLDataReader.GetOrdinal("CustomData")
			_Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
			_CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
			' CreatedBy_Name gets its own position, separate from CreatedBy. A misspelt name that
			' happened to match another existing column would not fail; it would silently point
			' this field at that other column.
			_CreatedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy_Name")
			_LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("LastEdited")
			_LastEditedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy")
			_LastEditedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy_Name")
			_Type = GartaNiaDB.SQLDataReader.GetOrdinal("Type")
			_TemplateId = GartaNiaDB.SQLDataReader.GetOrdinal("TemplateId")
			_Summary = GartaNiaDB.SQLDataReader.GetOrdinal("Summary")
			_Number = GartaNiaDB.SQLDataReader.GetOrdinal("Number")
			_Published = GartaNiaDB.SQLDataReader.GetOrdinal("Published")
			_PublishedBy = GartaNiaDB.SQLDataReader.GetOrdinal("PublishedBy")
			_PublishedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("PublishedBy_Name")
			_Responsible = GartaNiaDB.SQLDataReader.GetOrdinal("Responsible")
			_Status = GartaNiaDB.SQLDataReader.GetOrdinal("Status")
			_Link = GartaNiaDB.SQLDataReader.GetOrdinal("Link")
			_LinkType = GartaNiaDB.SQLDataReader.GetOrdinal("LinkType")
			' IsOffline is resolved like the Boolean columns, but its getter reads it with
			' GetInteger. The column must therefore hold a value that GetInteger accepts.
			_IsOffline = GartaNiaDB.SQLDataReader.GetOrdinal("IsOffline")
			_DocumentVersionId = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentVersionId")
			_RefDocumentId = GartaNiaDB.SQLDataReader.GetOrdinal("RefDocumentId")
			_MajorVersion = GartaNiaDB.SQLDataReader.GetOrdinal("MajorVersion")
			_MinorVersion = GartaNiaDB.SQLDataReader.GetOrdinal("MinorVersion")
			_Active = GartaNiaDB.SQLDataReader.GetOrdinal("Active")
			_ActiveDraft = GartaNiaDB.SQLDataReader.GetOrdinal("ActiveDraft")
			_Path = GartaNiaDB.SQLDataReader.GetOrdinal("Path")
			_vGUID = GartaNiaDB.SQLDataReader.GetOrdinal("vGUID")
			_Description = GartaNiaDB.SQLDataReader.GetOrdinal("Description")
			_vDocumentStoreId = GartaNiaDB.SQLDataReader.GetOrdinal("vDocumentStoreId")
			_vCreated = GartaNiaDB.SQLDataReader.GetOrdinal("vCreated")
			_vCreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("vCreatedBy")
			_vCreatedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("vCreatedBy_Name")
			_DocumentData = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentData")
			_IndexErrorMessage = GartaNiaDB.SQLDataReader.GetOrdinal("IndexErrorMessage")
			_IndexLastError = GartaNiaDB.SQLDataReader.GetOrdinal("IndexLastError")
			_IndexErrorCount = GartaNiaDB.SQLDataReader.GetOrdinal("IndexErrorCount")
			_FileSize = GartaNiaDB.SQLDataReader.GetOrdinal("FileSize")
			_HasHtmVersion = GartaNiaDB.SQLDataReader.GetOrdinal("HasHtmVersion")
			_HasPdfVersion = GartaNiaDB.SQLDataReader.GetOrdinal("HasPdfVersion")
			_HtmErrorMessage = GartaNiaDB.SQLDataReader.GetOrdinal("HtmErrorMessage")
			_ImageSize = GartaNiaDB.SQLDataReader.GetOrdinal("ImageSize")
			_ReadOnlyExtension = GartaNiaDB.SQLDataReader.GetOrdinal("ReadOnlyExtension")
			_DeletedRefNodeId = GartaNiaDB.SQLDataReader.GetOrdinal("DeletedRefNodeId")
			_DeletedNodeType = GartaNiaDB.SQLDataReader.GetOrdinal("DeletedNodeType")
			_DeletedDate = GartaNiaDB.SQLDataReader.GetOrdinal("DeletedDate")
			_DeletedBy = GartaNiaDB.SQLDataReader.GetOrdinal("DeletedBy")
			' The Properties_ names must match exactly, including the underscore.
			' SqlDataReader.GetOrdinal tries an exact match first and then a case-insensitive one,
			' so it tolerates only differences in case.
			_Properties_LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("Properties_LastEdited")
			_Properties_LastEditedBy = GartaNiaDB.SQLDataReader.GetOrdinal("Properties_LastEditedBy")
			_Properties_LastEditedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("Properties_LastEditedBy_Name")
			_MailListId = GartaNiaDB.SQLDataReader.GetOrdinal("MailListId")
			_FileStatus = GartaNiaDB.SQLDataReader.GetOrdinal("FileStatus")
			_PathToPreview = GartaNiaDB.SQLDataReader.GetOrdinal("PathToPreview")
			_PathToThumbnail = GartaNiaDB.SQLDataReader.GetOrdinal("PathToThumbnail")
			_LetterMailingListId = GartaNiaDB.SQLDataReader.GetOrdinal("LetterMailingListId")
			' A new column needs three matching pieces: a field, a lookup line here, and a getter
			' that reads through that field.
			_ParentFileIsLocked = GartaNiaDB.SQLDataReader.GetOrdinal("ParentFileIsLocked")
		End Sub

		''' <summary>
		''' DocumentId and FileId come from distinct Int32 columns, so one row can report different
		''' values for them.
		''' </summary>
		Public ReadOnly Property DocumentId() As Int32
			Get
				Return (GartaNiaDB.GetInteger(_DocumentId))
			End Get
		End Property

		''' <summary>
		''' RefNodeId and DeletedRefNodeId are read from separate columns. This getter returns
		''' RefNodeId even for a row whose Deleted is True.
		''' </summary>
		Public ReadOnly Property RefNodeId() As Int32
			Get
				Return (GartaNiaDB.GetInteger(_RefNodeId))
			End Get
		End Property

		Public ReadOnly Property NodeType() As Int32
			Get
				Return (GartaNiaDB.GetInteger(_NodeType))
			End Get
		End Property

		Public ReadOnly Property FileId() As Int32
			Get
				Return (GartaNiaDB.GetInteger(_FileId))
			End Get
		End Property

		Public ReadOnly Property Title() As String
			Get
				Return (GartaNiaDB.GetString(_Title))
			End Get
		End Property

		Public ReadOnly Property GUID() As String
			Get
				' Read through ToString like GUID in the in-file wrapper, so a NULL becomes an
				' empty string and not Nothing.
				Return (GartaNiaDB.SQLDataReader(_GUID).ToString())
			End Get
		End Property

		Public ReadOnly Property CheckOutPath() As String
			Get
				Return (GartaNiaDB.GetString(_CheckOutPath))
			End Get
		End Property

		Public ReadOnly Property CheckOutTo() As Int32
			Get
				Return (GartaNiaDB.GetInteger(_CheckOutTo))
			End Get
		End Property

		Public ReadOnly Property DocumentStoreId() As Int32
			Get
				Return (GartaNiaDB.GetInteger(_DocumentStoreId))
			End Get
		End Property

		Public ReadOnly Property Deleted() As Boolean
			Get
				Return (GartaNiaDB.GetBoolean(_Deleted))
			End Get
		End Property

		Public ReadOnly Property Name() As String
			Get
				Return (GartaNiaDB.GetString(_Name))
			End Get
		End Property

		Public ReadOnly Property Extension() As String
			Get
				Return (GartaNiaDB.GetString(_Extension))
			End Get
		End Property

		Public ReadOnly Property DocumentTypeId() As Int32
			Get
				Return (GartaNiaDB.GetInteger(_DocumentTypeId))
			End Get
		End Property

		Public ReadOnly Property CustomData() As String
			Get
				Return (GartaNiaDB.GetString(_CustomData))
			End Get
		End Property

		Public ReadOnly Property Created() As DateTime
			Get
				Return (GartaNiaDB.GetDateTime(_Created))
			End Get
		End Property

		Public ReadOnly Property CreatedBy() As Int32
			Get
				Return (GartaNiaDB.GetInteger(_CreatedBy))
			End Get
		End Property

		Public ReadOnly Property CreatedBy_Name() As String
			Get
				Return (GartaNiaDB.GetString(_CreatedBy_Name))
			End Get
		End Property

		Public ReadOnly Property LastEdited() As DateTime
			Get
				Return (GartaNiaDB.GetDateTime(_LastEdited))
			End Get
		End Property

		Public ReadOnly Property LastEditedBy() As Int32
			Get
				Return (GartaNiaDB.GetInteger(_LastEditedBy))
			End Get
		End Property

		Public ReadOnly Property LastEditedBy_Name() As String
			Get
				Return (GartaNiaDB.GetString(_LastEditedBy_Name))
			End Get
		End Property

		Public ReadOnly Property Type() As Int32
			Get
				Return (GartaNiaDB.GetInteger(_Type))
			End Get
		End Property

		Public ReadOnly Property TemplateId() As Int32
			Get
				Return (GartaNiaDB.GetInteger(_TemplateId))
			End Get
		End Property

		Public ReadOnly Property Summary() As String
			Get
				Return (GartaNiaDB.GetString(_Summary))
			End Get
		End Property

		Public ReadOnly Property Number() As String
			Get
				Return (GartaNiaDB.GetString(_Number))
			End Get
		End Property

		Public ReadOnly Property Published() As DateTime
			Get
				Return (GartaNiaDB.GetDateTime(_Published))
			End Get
		End Property

		Public ReadOnly Property PublishedBy() As Int32
			Get
				Return (GartaNiaDB.GetInteger(_PublishedBy))
			End Get
		End Property

		Public ReadOnly Property PublishedBy_Name() As String
			Get
				Return (GartaNiaDB.GetString(_PublishedBy_Name))
			End Get
		End Property

		Public ReadOnly Property Responsible() As Int32
			Get
				Return (GartaNiaDB.GetInteger(_Responsible))
			End Get
		End Property

		Public ReadOnly Property Status() As Int32
			Get
				Return (GartaNiaDB.GetInteger(_Status))
			End Get
		End Property

		Public ReadOnly Property Link() As String
			Get
				Return (GartaNiaDB.GetString(_Link))
			End Get
		End Property

		Public ReadOnly Property LinkType() As Int32
			Get
				Return (GartaNiaDB.GetInteger(_LinkType))
			End Get
		End Property

		''' <summary>
		''' IsOffline is returned as Int32 here too, the same as in the in-file wrapper, so rows
		''' from either wrapper can be handled the same way.
		''' </summary>
		Public ReadOnly Property IsOffline() As Int32
			Get
				Return (GartaNiaDB.GetInteger(_IsOffline))
			End Get
		End Property

		Public ReadOnly Property DocumentVersionId() As Int32
			Get
				Return (GartaNiaDB.GetInteger(_DocumentVersionId))
			End Get
		End Property

		Public ReadOnly Property RefDocumentId() As Int32
			Get
				Return (GartaNiaDB.GetInteger(_RefDocumentId))
			End Get
		End Property

		Public ReadOnly Property MajorVersion() As Int32
			Get
				Return (GartaNiaDB.GetInteger(_MajorVersion))
			End Get
		End Property

		Public ReadOnly Property MinorVersion() As Int32
			Get
				Return (GartaNiaDB.GetInteger(_MinorVersion))
			End Get
		End Property

		Public ReadOnly Property Active() As Boolean
			Get
				Return (GartaNiaDB.GetBoolean(_Active))
			End Get
		End Property

		Public ReadOnly Property ActiveDraft() As Boolean
			Get
				Return (GartaNiaDB.GetBoolean(_ActiveDraft))
			End Get
		End Property

		Public ReadOnly Property Path() As String
			Get
				Return (GartaNiaDB.GetString(_Path))
			End Get
		End Property

		Public ReadOnly Property vGUID() As String
			Get
				' Same conversion as GUID above: the raw value goes through ToString, and a NULL
				' becomes an empty string.
				Return (GartaNiaDB.SQLDataReader(_vGUID).ToString())
			End Get
		End Property

		Public ReadOnly Property Description() As String
			Get
				Return (GartaNiaDB.GetString(_Description))
			End Get
		End Property

		Public ReadOnly Property vDocumentStoreId() As Int32
			Get
				Return (GartaNiaDB.GetInteger(_vDocumentStoreId))
			End Get
		End Property

		Public ReadOnly Property vCreated() As DateTime
			Get
				Return (GartaNiaDB.GetDateTime(_vCreated))
			End Get
		End Property

		Public ReadOnly Property vCreatedBy() As Int32
			Get
				Return (GartaNiaDB.GetInteger(_vCreatedBy))
			End Get
		End Property

		Public ReadOnly Property vCreatedBy_Name() As String
			Get
				Return (GartaNiaDB.GetString(_vCreatedBy_Name))
			End Get
		End Property

		Public ReadOnly Property DocumentData() As String
			Get
				Return (GartaNiaDB.GetString(_DocumentData))
			End Get
		End Property

		Public ReadOnly Property IndexErrorMessage() As String
			Get
				Return (GartaNiaDB.GetString(_IndexErrorMessage))
			End Get
		End Property

		Public ReadOnly Property IndexLastError() As DateTime
			Get
				Return (GartaNiaDB.GetDateTime(_IndexLastError))
			End Get
		End Property

		Public ReadOnly Property IndexErrorCount() As Int32
			Get
				Return (GartaNiaDB.GetInteger(_IndexErrorCount))
			End Get
		End Property

		Public ReadOnly Property FileSize() As Long
			Get
				Return (GartaNiaDB.GetLong(_FileSize))
			End Get
		End Property

		Public ReadOnly Property HasHtmVersion() As Boolean
			Get
				Return (GartaNiaDB.GetBoolean(_HasHtmVersion))
			End Get
		End Property

		Public ReadOnly Property HasPdfVersion() As Boolean
			Get
				Return (GartaNiaDB.GetBoolean(_HasPdfVersion))
			End Get
		End Property

		Public ReadOnly Property HtmErrorMessage() As String
			Get
				Return (GartaNiaDB.GetString(_HtmErrorMessage))
			End Get
		End Property

		Public ReadOnly Property ImageSize() As String
			Get
				Return (GartaNiaDB.GetString(_ImageSize))
			End Get
		End Property

		Public ReadOnly Property ReadOnlyExtension() As Boolean
			Get
				Return (GartaNiaDB.GetBoolean(_ReadOnlyExtension))
			End Get
		End Property

		Public ReadOnly Property DeletedRefNodeId() As Int32
			Get
				Return (GartaNiaDB.GetInteger(_DeletedRefNodeId))
			End Get
		End Property

		Public ReadOnly Property DeletedNodeType() As Int32
			Get
				Return (GartaNiaDB.GetInteger(_DeletedNodeType))
			End Get
		End Property

		Public ReadOnly Property DeletedDate() As DateTime
			Get
				Return (GartaNiaDB.GetDateTime(_DeletedDate))
			End Get
		End Property

		Public ReadOnly Property DeletedBy() As Int32
			Get
				Return (GartaNiaDB.GetInteger(_DeletedBy))
			End Get
		End Property

		Public ReadOnly Property Properties_LastEdited() As DateTime
			Get
				Return (GartaNiaDB.GetDateTime(_Properties_LastEdited))
			End Get
		End Property

		Public ReadOnly Property Properties_LastEditedBy() As Int32
			Get
				Return (GartaNiaDB.GetInteger(_Properties_LastEditedBy))
			End Get
		End Property

		Public ReadOnly Property Properties_LastEditedBy_Name() As String
			Get
				Return (GartaNiaDB.GetString(_Properties_LastEditedBy_Name))
			End Get
		End Property

		Public ReadOnly Property MailListId() As Int32
			Get
				Return (GartaNiaDB.GetInteger(_MailListId))
			End Get
		End Property

		Public ReadOnly Property FileStatus() As Int32
			Get
				Return (GartaNiaDB.GetInteger(_FileStatus))
			End Get
		End Property

		''' <summary>
		''' PathToPreview reads through _PathToPreview, whose value came from the name lookup.
		''' Moving this getter or its field within the class therefore changes nothing at run time.
		''' </summary>
		Public ReadOnly Property PathToPreview() As String
			Get
				Return (GartaNiaDB.GetString(_PathToPreview))
			End Get
		End Property

		Public ReadOnly Property PathToThumbnail() As String
			Get
				Return (GartaNiaDB.GetString(_PathToThumbnail))
			End Get
		End Property

		''' <summary>
		''' LetterMailingListId is read with GetInteger like MailListId but from its own column, so
		''' the two values are independent within a row.
		''' </summary>
		Public ReadOnly Property LetterMailingListId() As Int32
			Get
				Return (GartaNiaDB.GetInteger(_LetterMailingListId))
			End Get
		End Property

		''' <summary>
		''' SqlDataReader throws InvalidOperationException when no row is current, for example after
		''' Read has returned False. Any getter here should therefore be called only while the last
		''' Read returned True.
		''' </summary>
		Public ReadOnly Property ParentFileIsLocked() As Boolean
			Get
				Return (GartaNiaDB.GetBoolean(_ParentFileIsLocked))
			End Get
		End Property
	End Class

	Partial Private Class Document_LoadListFromListId
		Inherits Provider.StoredProcedureWrapperBase

		''' <summary>
		''' Column positions for the list result. This set adds AttachmentCount, Locked, the
		''' Identity and Signing columns, CertifiedBySigning, HasAttachment, UseAsSource and
		''' PacReferenceId to the per-document columns, so it differs from the other two wrappers.
		''' </summary>
		Private _DocumentId As Int32
		''' <summary>
		''' _AttachmentCount and _HasAttachment are separate positions pointing at two different
		''' columns.
		''' </summary>
		Private _AttachmentCount As Int32
		Private _RefNodeId As Int32
		Private _NodeType As Int32
		Private _FileId As Int32
		Private _Title As Int32
		Private _GUID As Int32
		Private _CheckOutPath As Int32
		Private _CheckOutTo As Int32
		Private _DocumentStoreId As Int32
		Private _Deleted As Int32
		Private _Name As Int32
		Private _Extension As Int32
		Private _DocumentTypeId As Int32
		Private _CustomData As Int32
		Private _Created As Int32
		Private _CreatedBy As Int32
		Private _CreatedBy_Name As Int32
		Private _LastEdited As Int32
		Private _LastEditedBy As Int32
		Private _LastEditedBy_Name As Int32
		''' <summary>
		''' _Locked is separate from _ParentFileIsLocked further down, and each names its own
		''' column.
		''' </summary>
		Private _Locked As Int32
		Private _Type As Int32
		Private _TemplateId As Int32
		Private _Summary As Int32
		Private _Number As Int32
		Private _Published As Int32
		Private _PublishedBy As Int32
		Private _PublishedBy_Name As Int32
		Private _Responsible As Int32
		Private _Status As Int32
		Private _Link As Int32
		Private _LinkType As Int32
		Private _IsOffline As Int32
		Private _DocumentVersionId As Int32
		Private _RefDocumentId As Int32
		Private _MajorVersion As Int32
		Private _MinorVersion As Int32
		Private _Active As Int32
		Private _ActiveDraft As Int32
		Private _Path As Int32
		Private _vGUID As Int32
		Private _Description As Int32
		Private _vDocumentStoreId As Int32
		Private _vCreated As Int32
		Private _vCreatedBy As Int32
		Private _vCreatedBy_Name As Int32
		Private _DocumentData As Int32
		Private _IndexErrorMessage As Int32
		Private _IndexLastError As Int32
		Private _IndexErrorCount As Int32
		Private _FileSize As Int32
		Private _HasHtmVersion As Int32
		Private _HasPdfVersion As Int32
		Private _HtmErrorMessage As Int32
		Private _PathToPreview As Int32
		Private _PathToThumbnail As Int32
		Private _ImageSize As Int32
		Private _ReadOnlyExtension As Int32
		Private _DeletedRefNodeId As Int32
		Private _DeletedNodeType As Int32
		Private _DeletedDate As Int32
		Private _DeletedBy As Int32
		Private _Properties_LastEdited As Int32
		Private _Properties_LastEditedBy As Int32
		Private _Properties_LastEditedBy_Name As Int32
		Private _MailListId As Int32
		Private _FileStatus As Int32
		''' <summary>
		''' _IdentityType, _IdentityValue and _IdentityContactId are positions for three separate
		''' columns. No other wrapper in this class declares them.
		''' </summary>
		Private _IdentityType As Int32
		Private _IdentityValue As Int32
		Private _IdentityContactId As Int32
		''' <summary>
		''' _SigningRoleTypeId, _SigningMessageId and _CertifiedBySigning appear only in this
		''' wrapper's field list.
		''' </summary>
		Private _SigningRoleTypeId As Int32
		Private _ParentFileIsLocked As Int32
		Private _SigningMessageId As Int32
		Private _CertifiedBySigning As Int32
		Private _HasAttachment As Int32
		Private _UseAsSource As Int32
		''' <summary>
		''' Like every field here, _PacReferenceId holds 0 until something assigns it.
		''' </summary>
		Private _PacReferenceId As Int32

		''' <summary>
		''' The constructor is Public, but because the class itself is Private, only code inside
		''' Document can create this wrapper.
		''' </summary>
		Public Sub New(dataReader As Microsoft.Data.SqlClient.SqlDataReader)

			' The reader goes to the base class unchanged. This wrapper never advances or closes
			' it itself.
			MyBase.New(dataReader)

		End Sub

	End Class

End Class

End Namespace

' Builds archiving table models for document notes, document statuses, document types, files, file
' notes and file statuses, each derived from Table and filled by copying fields from the matching
' live model object in a Friend constructor. Attribute-marked properties give every table its
' name, folder, description, primary key, foreign keys and ordered columns c1, c2 and so on, with
' an archive type and an original SQL type for each. Shared loaders check the provider, load the
' live items and wrap each one in a GartaNiaDictionary keyed by that row's identifier. File also
' archives custom meta fields as extra columns numbered from its NextColumnIndex, using one shared
' field list that LoadMetaFields fills before LoadById reads values. Instance returns an object
' built with a Nothing provider, which is enough for the schema properties because none of them
' read the provider.
Imports GartaNia.fundamentals.Enums
Imports GartaNia.fundamentals.Model
Imports GartaNia.fundamentals.Model.AddressBook
Imports GartaNia.fundamentals.Model.MetaForms
Imports GartaNia.fundamentals.Functions
Imports System.Xml

Namespace Model.Archiving

	''' <summary>
	''' Archive row for a note attached to a document, with eight fixed columns c1 to c8 and no
	''' custom columns.
	''' </summary>
	Public Class DocumentNote
		Inherits Table

#Region " Attributes "

		'all in table properties
		Private _NoteId As Integer
		Private _DocumentId As Integer
		Private _Created As Date
		Private _Edited As Date
		Private _CreatedBy As Integer
		Private _EditedBy As Integer
		''' <summary>
		''' The 500 matches the nvarchar(500) declared on the Subject column. The Subject setter
		''' does not check this length, so values longer than 500 characters pass through unchanged.
		''' </summary>
		Public Const SubjectMaxLength As Integer = 500
		Private _Subject As String
		Private _Body As String

#End Region

#Region " Constructor "

		''' <summary>
		''' Creates a new DocumentNote object
		''' </summary>
		Friend Sub New(ByVal provider As Provider)

			' The provider may be Nothing here, because Instance passes Nothing to get a
			' schema-only object.
			MyBase.New(provider)

		End Sub

		''' <summary>
		''' Initializes a new instance of the DocumentNote class.
		''' </summary>
		Friend Sub New (provider As Provider, originalItem As GartaNia.Fundamentals.Model.Note)
			' Copies one live Note into the archive shape. The note's RecordId becomes DocumentId.
			' There is no null check on originalItem, so passing Nothing raises a
			' NullReferenceException on the first member access.
			MyBase.New(provider)

			'set attributes
			NoteId=originalItem.Id
			DocumentId=originalItem.RecordId
			Created=originalItem.Created
			Edited=originalItem.Edited
			CreatedBy=originalItem.CreatedBy
			EditedBy=originalItem.EditedBy
			subject = originalItem.Subject
			Body=originalItem.Body
		End Sub


#End Region
#Region " Public methods"


		''' <summary>
		''' Returns the archive rows for every note of one document, keyed by NoteId. For example,
		''' notes with Id 5 and 9 give a dictionary with keys 5 and 9. The dictionary is created
		''' before the provider check, so a Nothing provider still throws ArgumentNullException
		''' before any load runs.
		''' </summary>
		Public Shared Function LoadList(provider As Provider, documentId As Integer) As Model.GartaNiaDictionary(Of Integer, DocumentNote)

			Dim modelDictionary As New GartaNiaDictionary(Of Integer, Archiving.DocumentNote)

			If provider Is Nothing Then
				Throw New ArgumentNullException("provider")
			End If

			' Notes are selected by the Document table id together with the given documentId. The
			' same loader serves FileNote, which passes TableId.File instead.
			Dim notes = GartaNia.Fundamentals.Model.Note.LoadList(provider, TableId.Document, documentId, False)

			For Each noteItem In notes
				Dim archivingModel As New DocumentNote(provider, noteItem)
				modelDictionary.Add(archivingModel.NoteId, archivingModel)
			Next

			Return modelDictionary

		End Function

		''' <summary>
		''' Gets an instance of the DocumentNote class.
		''' </summary>
		Public Shared ReadOnly Property Instance() As DocumentNote
			Get
				' A new object is built on every access, not cached. Its Nothing provider means
				' only the fixed schema properties are meaningful on it.
				Return New DocumentNote(Nothing)
			End Get
		End Property

		''' <summary>
		''' Zero tells the base Table that this class has no custom columns after its fixed ones.
		''' File returns 16 instead.
		''' </summary>
		Public Overrides ReadOnly Property NextColumnIndex() As Integer
			Get
				Return 0

			End Get
		End Property

#End Region

#Region " Properties "

		<Archivable()>
		Public Overrides ReadOnly Property TableName() As String
			Get
				Return "DocumentNote"
			End Get
		End Property

		<Archivable()>
		Public Overrides ReadOnly Property Folder() As String
			Get
				' The folder names returned across these classes (table11, table12, table13,
				' table2, table9, table7) are all different, so each table's output lands in its
				' own folder.
				Return "table11"
			End Get
		End Property

		<Archivable()>
		Public Overrides ReadOnly Property TableDescription() As String
			Get
				Return "Table which contains document notes"
			End Get
		End Property

		<Archivable()>
		Public Overrides ReadOnly Property PrimaryKey() As PrimaryKey
			Get
				' The first argument is the constraint name and the second is the key column,
				' which is the NoteId column declared as c1.
				Return New PrimaryKey("PK_Document_NoteId", "NoteId")
			End Get
		End Property

		<Archivable()>
		Public Overrides ReadOnly Property ForeignKeys() As List(Of ForeignKey)
			Get
				' Each entry gives a constraint name, a referenced table and two column names.
				' Here DocumentId points at Document.VirtualDocumentId, and both user columns
				' point at UserTable.UserId.
				Return New List(Of ForeignKey) From {
					New ForeignKey("FK_Document_VirtualDocumentId", "Document", "DocumentId", "VirtualDocumentId"),
					New ForeignKey("FK_UserTable_UserId_DocumentNote_CreatedBy", "UserTable", "CreatedBy", "UserId"),
					New ForeignKey("FK_UserTable_UserId_DocumentNote_EditedBy", "UserTable", "EditedBy", "UserId")
				}
			End Get
		End Property

		''' <summary>
		''' The column attribute arguments follow the same order as the CreateColumnElement call in
		''' File: column name, column code, archive type, original type, an empty string, a boolean,
		''' a description and a final empty string.
		''' </summary>
		<Archivable()>
		<ArchivableColumnProperties("NoteId", "c1", "INTEGER", "bigint", "", False, "Note identifier", "")>
		Public Property NoteId() As Integer
			Get
				Return _NoteId
			End Get
			Set(ByVal value As Integer)
				_NoteId = value
			End Set
		End Property

		<Archivable()>
		<ArchivableColumnProperties("DocumentId", "c2", "INTEGER", "bigint", "", False, "Document to which note belongs", "")>
		Public Property DocumentId() As Integer
			Get
				Return _DocumentId
			End Get
			Set(ByVal value As Integer)
				_DocumentId = value
			End Set
		End Property

		<Archivable()>
		<ArchivableColumnProperties("Created", "c3", "DATE", "datetime", "", False, "Note creation date", "")>
		Public Property Created() As Date
			Get
				Return _Created
			End Get
			Set(ByVal value As Date)
				_Created = value
			End Set
		End Property

		<Archivable()>
		<ArchivableColumnProperties("Edited", "c4", "DATE", "datetime", "", False, "Note last edition date", "")>
		Public Property Edited() As Date
			Get
				Return _Edited
			End Get
			Set(ByVal value As Date)
				_Edited = value
			End Set
		End Property

		<Archivable()>
		<ArchivableColumnProperties("CreatedBy", "c5", "INTEGER", "bigint", "", False, "User who created note", "")>
		Public Property CreatedBy() As Integer
			Get
				Return _CreatedBy
			End Get
			Set(ByVal value As Integer)
				_CreatedBy = value
			End Set
		End Property

		<Archivable()>
		<ArchivableColumnProperties("EditedBy", "c6", "INTEGER", "bigint", "", False, "User who last edited note", "")>
		Public Property EditedBy() As Integer
			Get
				Return _EditedBy
			End Get
			Set(ByVal value As Integer)
				_EditedBy = value
			End Set
		End Property

		<Archivable()>
		<ArchivableColumnProperties("Subject", "c7", "NATIONAL CHARACTER VARYING(500)", "nvarchar(500)", "", False, "Note subject", "")>
		Public Property Subject() As String
			Get
				Return _Subject
			End Get
			Set(ByVal value As String)
				_Subject = value
			End Set
		End Property

		<Archivable()>
		<ArchivableColumnProperties("Body", "c8", "NATIONAL CHARACTER VARYING(2000)", "nvarchar(MAX)", "", False, "Note body", "")>
		Public Property Body() As String
			Get
				Return _Body
			End Get
			Set(ByVal value As String)
				_Body = value
			End Set
		End Property

#End Region

	End Class

	''' <summary>
	''' Archive row for one entry of the document status lookup table: an id and a name, with no
	''' foreign keys.
	''' </summary>
	Public Class DocumentStatus
		Inherits Table

#Region " Attributes "

		'all in table attributes
		Private _DocumentStatusId As Integer
		''' <summary>
		''' The 100 matches the nvarchar(100) declared on the Status column; the setter does not
		''' enforce it.
		''' </summary>
		Public Const StatusMaxLength As Integer = 100
		Private _Status As String

#End Region

#Region " Constructor "

		''' <summary>
		''' Creates a new DocumentStatus object
		''' </summary>
		Friend Sub New(ByVal provider As Provider)

			MyBase.New(provider)

		End Sub
		''' <summary>
		''' Create a new DocumentStatus object
		''' </summary>
		Friend Sub New (provider As Provider, originalItem As GartaNia.Fundamentals.Model.DocumentStatus)
			' Copies the id and status text from the live DocumentStatus. A Nothing originalItem
			' raises a NullReferenceException.
			MyBase.New(provider)

			'set attributes
			DocumentStatusId=originalItem.DocumentStatusId
			Status=originalItem.Status
		End Sub


#End Region
#Region " Public methods"
		''' <summary>
		''' Gets an instance of the DocumentStatus class.
		''' </summary>
		Public Shared ReadOnly Property Instance() As DocumentStatus
			Get
				Return New DocumentStatus(Nothing)
			End Get
		End Property

		Public Overrides ReadOnly Property NextColumnIndex() As Integer
			Get
				Return 0

			End Get
		End Property

		''' <summary>
		''' Wraps every live document status in an archive row keyed by DocumentStatusId. If the
		''' source returns no statuses, the result is an empty dictionary rather than Nothing.
		''' </summary>
		Public Shared Function LoadAll(provider As Provider) As Model.GartaNiaDictionary(Of Integer, DocumentStatus)

			Dim modelDictionary As New GartaNiaDictionary(Of Integer, Archiving.DocumentStatus)

			If provider Is Nothing Then
				Throw New ArgumentNullException("provider")
			End If

			Dim statuses = GartaNia.Fundamentals.Model.DocumentStatus.LoadAll(provider)

			For Each statusItem In statuses
				Dim archivingModel As New DocumentStatus(provider, statusItem)
				modelDictionary.Add(archivingModel.DocumentStatusId, archivingModel)
			Next

			Return modelDictionary

		End Function

#End Region

#Region " Properties "

		<Archivable()>
		Public Overrides ReadOnly Property TableName() As String
			Get
				Return "DocumentStatus"
			End Get
		End Property

		<Archivable()>
		Public Overrides ReadOnly Property Folder() As String
			Get
				Return "table12"
			End Get
		End Property

		<Archivable()>
		Public Overrides ReadOnly Property TableDescription() As String
			Get
				Return "Table which contains document statuses"
			End Get
		End Property

		<Archivable()>
		Public Overrides ReadOnly Property PrimaryKey() As PrimaryKey
			Get
				Return New PrimaryKey("PK_DocumentStatusId", "DocumentStatusId")
			End Get
		End Property

		<Archivable()>
		Public Overrides ReadOnly Property ForeignKeys() As List(Of ForeignKey)
			Get
				' Callers get Nothing here, not an empty list, so any code that walks ForeignKeys
				' must check for Nothing first.
				Return Nothing
			End Get
		End Property

		<Archivable()>
		<ArchivableColumnProperties("DocumentStatusId", "c1", "INTEGER", "bigint", "", False, "Document status identifier", "")>
		Public Property DocumentStatusId() As Integer
			Get
				Return _DocumentStatusId
			End Get
			Set(ByVal value As Integer)
				_DocumentStatusId = value
			End Set
		End Property

		<Archivable()>
		<ArchivableColumnProperties("Status", "c2", "NATIONAL CHARACTER VARYING(100)", "nvarchar(100)", "", False, "Document status name", "")>
		Public Property Status() As String
			Get
				Return _Status
			End Get
			Set(ByVal value As String)
				_Status = value
			End Set
		End Property

#End Region

	End Class

	''' <summary>
	''' Archive row for a document type. The schema names it DocumentCategory, so the class name and
	''' the archived table name differ.
	''' </summary>
	Public Class DocumentType
		Inherits Table

#Region " Attributes "

		'all in table properties
		Private _DocumentTypeId As Integer
		''' <summary>
		''' The 255 matches the nvarchar(255) declared on the Description column.
		''' </summary>
		Public Const DescriptionMaxLength As Integer = 255
		Private _Description As String

#End Region

#Region " Constructor "

		Friend Sub New(ByVal provider As Provider)

			MyBase.New(provider)

		End Sub

		Friend Sub New(provider As Provider, originalItem As GartaNia.Fundamentals.Model.DocumentType)
			' The live type's Name is stored in Description, because the archived category table
			' has no separate name column.
			MyBase.New(provider)

			'set attributes
			DocumentTypeId = originalItem.DocumentTypeId
			Description = originalItem.Name
		End Sub

#End Region
#Region " Public methods"

		''' <summary>
		''' Gets an instance of the DocumentType class.
		''' </summary>
		Public Shared ReadOnly Property Instance() As DocumentType
			Get
				Return New DocumentType(Nothing)
			End Get
		End Property

		Public Overrides ReadOnly Property NextColumnIndex() As Integer
			Get
				Return 0

			End Get
		End Property

		''' <summary>
		''' Same wrap-and-key pattern as the other loaders, keyed by DocumentTypeId. The source is
		''' the dedicated LoadAllForArchiving call rather than a general load.
		''' </summary>
		Public Shared Function LoadAll(provider As Provider) As Model.GartaNiaDictionary(Of Integer, DocumentType)

			Dim modelDictionary As New GartaNiaDictionary(Of Integer, Archiving.DocumentType)

			If provider Is Nothing Then
				Throw New ArgumentNullException("provider")
			End If

			' The set of types archived is whatever LoadAllForArchiving returns. This method
			' applies no filtering of its own.
			Dim docTypes = GartaNia.Fundamentals.Model.DocumentType.LoadAllForArchiving(provider)

			For Each docType In docTypes
				Dim archivingModel As New DocumentType(provider, docType)
				modelDictionary.Add(archivingModel.DocumentTypeId, archivingModel)
			Next

			Return modelDictionary

		End Function

#End Region

#Region " Properties "

		<Archivable()>
		Public Overrides ReadOnly Property TableName() As String
			Get
				' This table name, DocumentCategory, is what foreign keys and the archive output
				' refer to, not the class name DocumentType.
				Return "DocumentCategory"
			End Get
		End Property

		<Archivable()>
		Public Overrides ReadOnly Property Folder() As String
			Get
				Return "table13"
			End Get
		End Property

		<Archivable()>
		Public Overrides ReadOnly Property TableDescription() As String
			Get
				Return "Table which contains document categories"
			End Get
		End Property

		<Archivable()>
		Public Overrides ReadOnly Property PrimaryKey() As PrimaryKey
			Get
				' The key column is DocumentCategoryId, which is the archived column name of the
				' DocumentTypeId property below.
				Return New PrimaryKey("PK_DocumentCategoryId", "DocumentCategoryId")
			End Get
		End Property

		<Archivable()>
		Public Overrides ReadOnly Property ForeignKeys() As List(Of ForeignKey)
			Get
				Return Nothing
			End Get
		End Property

		''' <summary>
		''' The property DocumentTypeId is written to the column DocumentCategoryId. Renaming the
		''' property does not change the archived column.
		''' </summary>
		<Archivable()>
		<ArchivableColumnProperties("DocumentCategoryId", "c1", "INTEGER", "bigint", "", False, "Document category identifier", "")>
		Public Property DocumentTypeId() As Integer
			Get
				Return _DocumentTypeId
			End Get
			Set(ByVal value As Integer)
				_DocumentTypeId = value
			End Set
		End Property

		<Archivable()>
		<ArchivableColumnProperties("Description", "c2", "NATIONAL CHARACTER VARYING (255)", "nvarchar(255)", "", False, "Document category name", "")>
		Public Property Description() As String
			Get
				Return _Description
			End Get
			Set(ByVal value As String)
				_Description = value
			End Set
		End Property

#End Region

	End Class

	Partial Public Class File
		Inherits Table


#Region " Attributes "
		''' <summary>
		''' The fixed File columns run from c1 to c15, so custom meta field columns start at c16.
		''' For example, three custom fields become c16, c17 and c18.
		''' </summary>
		Private Const NextColumnIndex_Value As Integer = 16

		'all in table properties
		Private _FileId As Integer
		Private _LocationId As Integer
		Private _RefFileId As Integer
		''' <summary>
		''' Title, Description and Number each have a length constant matching their nvarchar sizes
		''' of 255, 300 and 30. None of the setters enforce them.
		''' </summary>
		Public Const TitleMaxLength As Integer = 255
		Private _Title As String
		Private _FileTypeId As Integer
		Private _Created As Date
		Private _CreatedBy As Integer
		Private _LastEdited As Date
		Private _LastEditedBy As Integer
		Public Const DescriptionMaxLength As Integer = 300
		Private _Description As String
		Public Const NumberMaxLength As Integer = 30
		Private _Number As String
		Private _FileStatusId As Integer
		''' <summary>
		''' Holds the output of Password.DecryptData, not the stored identity value. It is set only
		''' when the identity type is CPRNumber.
		''' </summary>
		Private _IdentityCPR As String
		Private _IdentityName As String
		Private _OuId As Integer
		'attributes not contained in any of tables columns

		Private _ParentTypeId As Integer

		'attributes with meta fields
		Private Shared _CustomFieldSharedList As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.MetaForms.Field)

#End Region
#Region " Constructor "

		Friend Sub New(ByVal provider As Provider)
			MyBase.New(provider)
		End Sub

		''' <summary>
		''' Copies the live file into archive columns. RefNodeId becomes RefFileId, TypeId becomes
		''' FileTypeId, Status becomes FileStatusId and the NodeType enum is stored as its integer
		''' in RefTypeId.
		''' </summary>
		Friend Sub New(provider As Provider, originalItem As GartaNia.Fundamentals.Model.File)
			MyBase.New(provider)

			'set attributes
			FileId = originalItem.Id
			RefFileId = originalItem.RefNodeId
			Title = originalItem.Title
			FileTypeId = originalItem.TypeId
			Created = originalItem.Created
			CreatedBy = originalItem.CreatedById
			LastEdited = originalItem.LastEdited
			LastEditedBy = originalItem.LastEditedById
			Description = originalItem.Description
			Number = originalItem.Number
			FileStatusId = originalItem.Status
			RefTypeId = CInt(originalItem.NodeType)
			OuId = originalItem.OUId

			' Only CPRNumber identities are decrypted and named. For any other identity type,
			' IdentityCPR and IdentityName stay Nothing.
			If originalItem.IdentityType = GartaNia.Fundamentals.Enums.IdentityType.CPRNumber Then
				Dim decryptedCpr = Password.DecryptData(originalItem.IdentityValue)
				IdentityCPR = decryptedCpr

				' The contact is looked up only when its id is above zero. If the lookup returns
				' Nothing, IdentityName stays Nothing while IdentityCPR keeps the decrypted value.
				If originalItem.IdentityContactId > 0 Then
					Dim identityContact As Model.AddressBook.Contact = Model.AddressBook.Contact.LoadById(provider, originalItem.IdentityContactId, False, False)
					If identityContact IsNot Nothing Then
						IdentityName = identityContact.DisplayName
					End If
				End If
			End If

		End Sub
#End Region

#Region " Public methods"
		''' <summary>
		''' Gets an instance of the file class.
		''' </summary>
		Public Shared ReadOnly Property Instance() As File
			Get
				' Like the other Instance properties, this builds a fresh object with no provider
				' on every access.
				Return New File(Nothing)
			End Get
		End Property

		''' <summary>
		''' Both custom column methods read this value to number the extra columns, so it must stay
		''' one past the last fixed column code.
		''' </summary>
		Public Overrides ReadOnly Property NextColumnIndex() As Integer
			Get
				Return NextColumnIndex_Value

			End Get
		End Property


#End Region

#Region " Properties "

		<Archivable()>
		Public Overrides ReadOnly Property TableName() As String
			Get
				Return "File"
			End Get
		End Property

		<Archivable()>
		Public Overrides ReadOnly Property Folder() As String
			Get
				Return "table2"
			End Get
		End Property

		<Archivable()>
		Public Overrides ReadOnly Property TableDescription() As String
			Get
				Return "Table which contains files"
			End Get
		End Property

		<Archivable()>
		Public Overrides ReadOnly Property PrimaryKey() As PrimaryKey
			Get
				Return New PrimaryKey("PK_FileId", "FileId")
			End Get
		End Property

		<Archivable()>
		Public Overrides ReadOnly Property ForeignKeys() As List(Of ForeignKey)
			Get
				Return New List(Of ForeignKey) From {
					New ForeignKey("FK_Location_File_LocationId", "Location", "LocationId", "LocationId"),
					New ForeignKey("FK_File_File_FileId", "File", "RefFileId", "FileId"),
					New ForeignKey("FK_FileType_FileTypeId", "FileType", "FileTypeId", "FileTypeId"),
					New ForeignKey("FK_UserTable_UserId_File_CreatedBy", "UserTable", "CreatedBy", "UserId"),
					New ForeignKey("FK_UserTable_UserId_File_LastEditedBy", "UserTable", "LastEditedBy", "UserId"),
					New ForeignKey("FK_FileStatus_FileStatusId", "FileStatus", "FileStatusId", "FileStatusId")
				}
			End Get
		End Property

		''' <summary>
		''' Unlike most columns in this file, FileId and Title pass a non-empty final string to the
		''' column attribute.
		''' </summary>
		<Archivable()>
		<ArchivableColumnProperties("FileId", "c1", "INTEGER", "bigint", "", False, "File identifier", "Sagsidentifikation")>
		Public Property FileId() As Integer
			Get
				Return _FileId
			End Get
			Set(ByVal value As Integer)
				_FileId = value
			End Set
		End Property

		<Archivable()>
		<ArchivableColumnProperties("LocationId", "c2", "INTEGER", "bigint", "", False, "File location", "")>
		Public Property LocationId() As Integer
			Get
				Return _LocationId
			End Get
			Set(ByVal value As Integer)
				_LocationId = value
			End Set
		End Property

		''' <summary>
		''' RefFileId has True for the boolean attribute argument, as do Description, IdentityCPR
		''' and IdentityName. Custom columns also pass True.
		''' </summary>
		<Archivable()>
		<ArchivableColumnProperties("RefFileId", "c3", "INTEGER", "bigint", "", True, "Parent file identifier", "")>
		Public Property RefFileId() As Integer
			Get
				Return _RefFileId
			End Get
			Set(ByVal value As Integer)
				_RefFileId = value
			End Set
		End Property

		<Archivable()>
		<ArchivableColumnProperties("Title", "c4", "NATIONAL CHARACTER VARYING(255)", "nvarchar(255)", "", False, "File title", "Sagstitel")>
		Public Property Title() As String
			Get
				Return _Title
			End Get
			Set(ByVal value As String)
				_Title = value
			End Set
		End Property

		<Archivable()>
		<ArchivableColumnProperties("FileTypeId", "c5", "INTEGER", "bigint", "", False, "File type identifier", "")>
		Public Property FileTypeId() As Integer
			Get
				Return _FileTypeId
			End Get
			Set(ByVal value As Integer)
				_FileTypeId = value
			End Set
		End Property

		<Archivable()>
		<ArchivableColumnProperties("Created", "c6", "DATE", "datetime", "", False, "Date when file was created", "")>
		Public Property Created() As Date
			Get
				Return _Created
			End Get
			Set(ByVal value As Date)
				_Created = value
			End Set
		End Property

		<Archivable()>
		<ArchivableColumnProperties("CreatedBy", "c7", "INTEGER", "bigint", "", False, "User id who created the file", "")>
		Public Property CreatedBy() As Integer
			Get
				Return _CreatedBy
			End Get
			Set(ByVal value As Integer)
				_CreatedBy = value
			End Set
		End Property

		<Archivable()>
		<ArchivableColumnProperties("LastEdited", "c8", "DATE", "datetime", "", False, "When file was last edited", "")>
		Public Property LastEdited() As Date
			Get
				Return _LastEdited
			End Get
			Set(ByVal value As Date)
				_LastEdited = value
			End Set
		End Property

		<Archivable()>
		<ArchivableColumnProperties("LastEditedBy", "c9", "INTEGER", "bigint", "", False, "User id who last edited the file", "")>
		Public Property LastEditedBy() As Integer
			Get
				Return _LastEditedBy
			End Get
			Set(ByVal value As Integer)
				_LastEditedBy = value
			End Set
		End Property

		<Archivable()>
		<ArchivableColumnProperties("Description", "c10", "NATIONAL CHARACTER VARYING(300)", "nvarchar(300)", "", True, "File description", "")>
		Public Property Description() As String
			Get
				Return _Description
			End Get
			Set(ByVal value As String)
				_Description = value
			End Set
		End Property

		<Archivable()>
		<ArchivableColumnProperties("Number", "c11", "NATIONAL CHARACTER VARYING(30)", "nvarchar(30)", "", False, "File number", "")>
		Public Property Number() As String
			Get
				Return _Number
			End Get
			Set(ByVal value As String)
				_Number = value
			End Set
		End Property

		<Archivable()>
		<ArchivableColumnProperties("FileStatusId", "c12", "INTEGER", "bigint", "", False, "File status", "")>
		Public Property FileStatusId() As Integer
			Get
				Return _FileStatusId
			End Get
			Set(ByVal value As Integer)
				_FileStatusId = value
			End Set
		End Property

		<Archivable()>
		<ArchivableColumnProperties("IdentityCPR", "c13", "NATIONAL CHARACTER VARYING(50)", "nvarchar(50)", "", True, "IdentityCPR", "")>
		Public Property IdentityCPR() As String
			Get
				Return _IdentityCPR
			End Get
			Set(ByVal value As String)
				_IdentityCPR = value
			End Set
		End Property

		<Archivable()>
		<ArchivableColumnProperties("IdentityName", "c14", "NATIONAL CHARACTER VARYING(100)", "nvarchar(100)", "", True, "IdentityName", "")>
		Public Property IdentityName() As String
			Get
				Return _IdentityName
			End Get
			Set(ByVal value As String)
				_IdentityName = value
			End Set
		End Property

		<Archivable()>
		<ArchivableColumnProperties("OuId", "c15", "INTEGER", "bigint", "", False, "Id til forretningsenhed, som sagen er placeret i. Id refererer til tabellen Location.NodeId, hvor NodeType = 1", "")>
		Public Property OuId() As Integer
			Get
				Return _OuId
			End Get
			Set(ByVal value As Integer)
				_OuId = value
			End Set
		End Property

		''' <summary>
		''' This property has no Archivable or column attribute, unlike the table columns around it.
		''' </summary>
		Public Property RefTypeId() As Integer
			Get
				Return _ParentTypeId
			End Get
			Set(ByVal value As Integer)
				_ParentTypeId = value
			End Set
		End Property

#End Region

#Region " Public MetaFields Properties and Methods"

		''' <summary>
		'''return list of custom columns (MetaField)
		''' </summary>
		Public Shared Property CustomFieldSharedList() As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.MetaForms.Field)
			Get
				' The setter lets callers replace the shared list, which changes the custom
				' columns for every File instance created afterwards.
				Return _CustomFieldSharedList
			End Get
			Set(ByVal Value As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.MetaForms.Field))
				_CustomFieldSharedList = Value
			End Set
		End Property

		''' <summary>
		'''This version allows also to load the custom fields for Archiving purposes 
		''' </summary>
		Public Sub LoadMetaFields()
			' The field list is loaded only when it is still Nothing, using the OnProjects usage
			' filter. If the load itself returns Nothing, the next call tries again.
			If CustomFieldSharedList Is Nothing Then
				CustomFieldSharedList = GartaNia.Fundamentals.Model.MetaForms.Field.LoadForArchiving(Provider, ArchivingFieldUsage.OnProjects)
			End If
		End Sub

		''' <summary>
		''' Appends one XSD column element to row for each shared custom field, in list order. The
		''' name is c followed by NextColumnIndex plus the field's position, so with three fields
		''' the names are c16, c17 and c18. With no field list, nothing is appended.
		''' </summary>
		Protected Overrides Sub CustomColumnsToXsd(ByVal row As XmlElement)

			Dim xmlColumnDefElement As XmlElement
			Dim customColumnCounter As Integer = 0
			' New elements come from the row's owner document because .NET's AppendChild rejects
			' nodes created by a different XmlDocument.
			Dim doc As XmlDocument = row.OwnerDocument

			If CustomFieldSharedList IsNot Nothing Then
				For Each currentMetaField As GartaNia.Fundamentals.Model.MetaForms.Field In CustomFieldSharedList

					' Every custom column is declared with True for the boolean argument and typed
					' from the field's base type through BaseFieldTypeToOriginalType.
					xmlColumnDefElement = CreateColumnXsdElement(doc, "c" & CStr(NextColumnIndex + customColumnCounter), Table.BaseFieldTypeToOriginalType(currentMetaField.Type), True)
					row.AppendChild(xmlColumnDefElement)
					customColumnCounter += 1

				Next

			End If

		End Sub


		''' <summary>
		'''This method creates XS-types for all custom fields starting from a given index 
		''' </summary>
		Protected Overrides Function CustomColumnsToNodeList(ByVal xmlDocument As XmlDocument) As List(Of XmlElement)

			' Returns an empty list, not Nothing, when no custom fields are loaded.
			Dim ret As New List(Of XmlElement)

			Dim columnElement As XmlElement
			Dim columnElementCounter As Integer = 0

			If CustomFieldSharedList IsNot Nothing Then
				For Each currentMetaField As GartaNia.Fundamentals.Model.MetaForms.Field In CustomFieldSharedList
					' Column codes are numbered exactly as in CustomColumnsToXsd: same list, same
					' order, same start index. This keeps the c codes in the two outputs aligned.
					' The field's Name and Description fill the name and description slots.
					columnElement = CreateColumnElement(xmlDocument, currentMetaField.Name, "c" & CStr(NextColumnIndex + columnElementCounter), Table.BaseFieldTypeToAchiveType(currentMetaField.Type), Table.BaseFieldTypeToOriginalType(currentMetaField.Type), "", True, currentMetaField.Description, "")
					ret.Add(columnElement)
					columnElementCounter += 1
				Next
			End If

			Return ret

		End Function

		''' <summary>
		'''This method loads a File record and it's custom fields into the table object for archiving 
		''' </summary>
		Public Shared Function LoadById(provider As Provider, fileId As Integer) As File

			If provider Is Nothing Then
				Throw New ArgumentNullException("provider")
			End If

			' A file id that matches no record depends on this loader's behaviour. If it returns
			' Nothing, the File constructor fails with a NullReferenceException.
			Dim sourceFile As GartaNia.Fundamentals.Model.File = GartaNia.Fundamentals.Model.File.LoadById(provider, fileId, False, False, True, True, False, False)
			Dim ret = New File(provider, sourceFile)

			' This must run before the With block, because the block reads the shared list that
			' this call may be the first to fill.
			ret.LoadMetaFields()

			With ret
				' When no custom fields exist, CustomFieldDictionary is left as the base class has
				' it and no extractor is created.
				If CustomFieldSharedList IsNot Nothing Then
					' The extractor reads values for this file's id under the File table id,
					' formatted for the calling thread's current culture name, such as en-US.
					Dim customFieldExtractor = New FieldExtractor(provider, ret.FileId, TableId.File, Globalization.CultureInfo.CurrentCulture.Name, True, False, CustomFieldSharedList)
					.CustomFieldDictionary = New Dictionary(Of GartaNia.Fundamentals.Model.MetaForms.Field, String)
					' Walks the list from last to first. A Field that appears twice would make
					' Dictionary.Add throw ArgumentException.
					For index As Integer = CustomFieldSharedList.Count - 1 To 0 Step -1
						Dim customField As GartaNia.Fundamentals.Model.MetaForms.Field = CustomFieldSharedList(index)
						Dim fieldValue = customFieldExtractor.GetCustomFieldValue(customField.Name)
						.CustomFieldDictionary.Add(customField, fieldValue)
					Next
				End If
			End With

			Return ret

		End Function


#End Region

	End Class

	''' <summary>
	''' Archive row for a note attached to a file. Its columns mirror DocumentNote, except that c2
	''' is FileId and it points at the File table.
	''' </summary>
	Public Class FileNote
		Inherits Table

#Region " Attributes "

		'all in table properties
		Private _NoteId As Integer
		Private _FileId As Integer
		Private _Created As Date
		Private _Edited As Date
		Private _CreatedBy As Integer
		Private _EditedBy As Integer
		''' <summary>
		''' The 500 matches the nvarchar(500) on the Subject column and is not enforced by the
		''' setter.
		''' </summary>
		Public Const SubjectMaxLength As Integer = 500
		Private _Subject As String
		Private _Body As String

#End Region

#Region " Constructor "

		''' <summary>
		''' Creates a new FileNote object
		''' </summary>
		Friend Sub New(ByVal provider As Provider)
			MyBase.New(provider)
		End Sub

		''' <summary>
		''' Creates a new FileNote object
		''' </summary>
		Friend Sub New(ByVal provider As Provider, originalItem As GartaNia.Fundamentals.Model.Note)
			' The note's RecordId becomes FileId. A Nothing originalItem raises a
			' NullReferenceException.
			MyBase.New(provider)

			'set attributes
			NoteId = originalItem.Id
			FileId = originalItem.RecordId
			Created = originalItem.Created
			Edited = originalItem.Edited
			CreatedBy = originalItem.CreatedBy
			EditedBy = originalItem.EditedBy
			Subject = originalItem.Subject
			Body = originalItem.Body
		End Sub



#End Region
#Region " Public methods"

		''' <summary>
		''' Returns the archive rows for every note of one file, keyed by NoteId. The provider is
		''' checked after the empty dictionary is created.
		''' </summary>
		Public Shared Function LoadList(provider As Provider, fileId As Integer) As Model.GartaNiaDictionary(Of Integer, FileNote)


			Dim modelDictionary As New GartaNiaDictionary(Of Integer, FileNote)

			If provider Is Nothing Then
				Throw New ArgumentNullException("provider")
			End If

			' This is the same Note loader as DocumentNote uses, but with TableId.File, so only
			' notes recorded against files are returned.
			Dim notes = GartaNia.Fundamentals.Model.Note.LoadList(provider, TableId.File, fileId, False)

			For Each noteItem In notes
				Dim archivingModel As New FileNote(provider, noteItem)
				modelDictionary.Add(archivingModel.NoteId, archivingModel)
			Next

			Return modelDictionary

		End Function

		''' <summary>
		''' Gets an instance of the FileNote class.
		''' </summary>
		Public Shared ReadOnly Property Instance() As FileNote
			Get
				Return New FileNote(Nothing)
			End Get
		End Property

		''' <summary>
		''' Zero means no custom columns follow the eight fixed note columns.
		''' </summary>
		Public Overrides ReadOnly Property NextColumnIndex() As Integer
			Get
				Return 0

			End Get
		End Property

#End Region

#Region " Properties "

		<Archivable()>
		Public Overrides ReadOnly Property TableName() As String
			Get
				Return "FileNote"
			End Get
		End Property

		<Archivable()>
		Public Overrides ReadOnly Property Folder() As String
			Get
				Return "table9"
			End Get
		End Property

		<Archivable()>
		Public Overrides ReadOnly Property TableDescription() As String
			Get
				Return "Table which  contains file notes"
			End Get
		End Property

		<Archivable()>
		Public Overrides ReadOnly Property PrimaryKey() As PrimaryKey
			Get
				Return New PrimaryKey("PK_File_NoteId", "NoteId")
			End Get
		End Property

		<Archivable()>
		Public Overrides ReadOnly Property ForeignKeys() As List(Of ForeignKey)
			Get
				' FileId links to File.FileId, and both user columns point at UserTable.UserId.
				Return New List(Of ForeignKey) From {
					New ForeignKey("FK_File_FileId", "File", "FileId", "FileId"),
					New ForeignKey("FK_User_UserId_FileNote_CreatedBy", "UserTable", "CreatedBy", "UserId"),
					New ForeignKey("FK_User_UserId_FileNote_EditedBy", "UserTable", "EditedBy", "UserId")
				}
			End Get
		End Property

		<Archivable()>
		<ArchivableColumnProperties("NoteId", "c1", "INTEGER", "bigint", "", False, "Note identifier", "")>
		Public Property NoteId() As Integer
			Get
				Return _NoteId
			End Get
			Set(ByVal value As Integer)
				_NoteId = value
			End Set
		End Property

		<Archivable()>
		<ArchivableColumnProperties("FileId", "c2", "INTEGER", "bigint", "", False, "File to which note belongs", "")>
		Public Property FileId() As Integer
			Get
				Return _FileId
			End Get
			Set(ByVal value As Integer)
				_FileId = value
			End Set
		End Property

		<Archivable()>
		<ArchivableColumnProperties("Created", "c3", "DATE", "datetime", "", False, "Note creation date", "")>
		Public Property Created() As Date
			Get
				Return _Created
			End Get
			Set(ByVal value As Date)
				_Created = value
			End Set
		End Property

		<Archivable()>
		<ArchivableColumnProperties("Edited", "c4", "DATE", "datetime", "", False, "Note last edition date", "")>
		Public Property Edited() As Date
			Get
				Return _Edited
			End Get
			Set(ByVal value As Date)
				_Edited = value
			End Set
		End Property

		<Archivable()>
		<ArchivableColumnProperties("CreatedBy", "c5", "INTEGER", "bigint", "", False, "User who created note", "")>
		Public Property CreatedBy() As Integer
			Get
				Return _CreatedBy
			End Get
			Set(ByVal value As Integer)
				_CreatedBy = value
			End Set
		End Property

		<Archivable()>
		<ArchivableColumnProperties("EditedBy", "c6", "INTEGER", "bigint", "", False, "User who last edited note", "")>
		Public Property EditedBy() As Integer
			Get
				Return _EditedBy
			End Get
			Set(ByVal value As Integer)
				_EditedBy = value
			End Set
		End Property

		<Archivable()>
		<ArchivableColumnProperties("Subject", "c7", "NATIONAL CHARACTER VARYING(500)", "nvarchar(500)", "", False, "Note subject", "")>
		Public Property Subject() As String
			Get
				Return _Subject
			End Get
			Set(ByVal value As String)
				_Subject = value
			End Set
		End Property

		<Archivable()>
		<ArchivableColumnProperties("Body", "c8", "NATIONAL CHARACTER VARYING(2000)", "nvarchar(MAX)", "", False, "Note body", "")>
		Public Property Body() As String
			Get
				Return _Body
			End Get
			Set(ByVal value As String)
				_Body = value
			End Set
		End Property

#End Region
	End Class

	''' <summary>
	''' Archive row for the file status lookup table. FileStatusId values in File rows refer to it
	''' through FK_FileStatus_FileStatusId.
	''' </summary>
	Public Class FileStatus
		Inherits Table

#Region " Attributes "

		'all in table attributes
		Private _FileStatusId As Integer
		''' <summary>
		''' The 30 matches the nvarchar(30) on the Status column, which is narrower than
		''' DocumentStatus's 100. The setter does not enforce it.
		''' </summary>
		Public Const StatusMaxLength As Integer = 30
		Private _Status As String

#End Region

#Region " Constructor "

		''' <summary>
		''' Creates a new FileStatus object
		''' </summary>
		Friend Sub New(ByVal provider As Provider)

			MyBase.New(provider)

		End Sub

		''' <summary>
		''' Create a new FileStatus object
		''' </summary>
		Friend Sub New(provider As Provider, originalItem As GartaNia.Fundamentals.Model.FileStatus)
			' Copies the status id and name from the live FileStatus.
			MyBase.New(provider)

			'set attributes
			FileStatusId = originalItem.FileStatusId
			Status = originalItem.Status
		End Sub
#End Region
#Region " Public methods"

		''' <summary>
		''' Gets an instance of the FileStatus class.
		''' </summary>
		Public Shared ReadOnly Property Instance() As FileStatus
			Get
				Return New FileStatus(Nothing)
			End Get
		End Property

		Public Overrides ReadOnly Property NextColumnIndex() As Integer
			Get
				Return 0
			End Get
		End Property

#End Region

#Region " Properties "

		<Archivable()>
		Public Overrides ReadOnly Property TableName() As String
			Get
				Return "FileStatus"
			End Get
		End Property

		<Archivable()>
		Public Overrides ReadOnly Property Folder() As String
			Get
				Return "table7"
			End Get
		End Property

		<Archivable()>
		Public Overrides ReadOnly Property TableDescription() As String
			Get
				Return "Table which contains File statuses"
			End Get
		End Property

		<Archivable()>
		Public Overrides ReadOnly Property PrimaryKey() As PrimaryKey
			Get
				Return New PrimaryKey("PK_FileStatusId", "FileStatusId")
			End Get
		End Property

		<Archivable()>
		Public Overrides ReadOnly Property ForeignKeys() As List(Of ForeignKey)
			Get
				Return Nothing
			End Get
		End Property

		<Archivable()>
		<ArchivableColumnProperties("FileStatusId", "c1", "INTEGER", "bigint", "", False, "File status identifier", "")>
		Public Property FileStatusId() As Integer
			Get
				Return _FileStatusId
			End Get
			Set(ByVal value As Integer)
				_FileStatusId = value
			End Set
		End Property

		<Archivable()>
		<ArchivableColumnProperties("Status", "c2", "NATIONAL CHARACTER VARYING(30)", "nvarchar(30)", "", False, "File status name", "")>
		Public Property Status() As String
			Get
				Return _Status
			End Get
			Set(ByVal value As String)
				_Status = value
			End Set
		End Property

#End Region

		''' <summary>
		''' Wraps each live file status in an archive row keyed by FileStatusId. If no statuses are
		''' loaded, the result is an empty dictionary.
		''' </summary>
		Public Shared Function LoadAll(provider As Provider) As Model.GartaNiaDictionary(Of Integer, FileStatus)

			Dim modelDictionary As New GartaNiaDictionary(Of Integer, Archiving.FileStatus)

			If provider Is Nothing Then
				Throw New ArgumentNullException("provider")
			End If

			Dim statuses = GartaNia.Fundamentals.Model.FileStatus.LoadAll(provider)

			For Each statusItem In statuses
				Dim archivingModel As New FileStatus(provider, statusItem)
				modelDictionary.Add(archivingModel.FileStatusId, archivingModel)
			Next

			Return modelDictionary

		End Function

	End Class


End Namespace

' Maps rows from several stored-procedure result sets about documents and templates onto
' read-only, strongly typed properties of private wrapper classes nested in Document. Each wrapper
' takes a SqlDataReader and passes it to the StoredProcedureWrapperBase constructor. Where a
' wrapper overrides GetOrdinal, that method looks up each expected column by name once and keeps
' its position in a private Integer field. Each property then reads the reader's current row at
' that position through a GartaNiaDB getter. No row data is copied into the wrappers, so a
' property's value follows the reader as the caller advances it with Read. The wrappers differ
' only in which columns they expect, so each must match its procedure's result set by column name.
Imports Microsoft.Data.SqlClient
Imports GartaNia.Commons.Enums
Imports GartaNia.Fundamentals.Extensions
Imports GartaNia.Commons.IO
Imports GartaNia.Fundamentals.Model.Constants
Imports GartaNia.Fundamentals.Modules
Imports GartaNia.Commons.Database

Namespace Model.Providers.Database
Partial Public Class Document
  Inherits GartaNia.Fundamentals.Model.Providers.Document

#Region "Stored Procedure Wrapper classes"

  Partial Private Class SQL_GetDocumentsByCheckBox
    Inherits GartaNia.Fundamentals.Model.Providers.Database.Provider.StoredProcedureWrapperBase

    ''' <summary>
    ''' Each getter in this class is stateless. It passes the position held in the same-named
    ''' underscore field to a GartaNiaDB typed getter, so the value always comes from the row the
    ''' reader currently sits on. Reading a property twice between two Read calls gives the same
    ''' value, and the value changes once the reader moves on.
    ''' </summary>
    Public ReadOnly Property DocumentId As Integer
      Get
        ' DocumentId identifies the row. The wrapper keeps no record of rows already seen, so any
        ' grouping or de-duplication by document is done by the caller.
        Return GartaNiaDB.GetInteger(_DocumentId)
      End Get
    End Property

    ''' <summary>
    ''' RefNodeId and NodeType are two separate columns read independently. The wrapper does not
    ''' check that they belong together; they agree only because both come from the same current
    ''' row.
    ''' </summary>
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
    ''' <summary>
    ''' FileId is read independently of DocumentId. Nothing here links the two, so a row whose file
    ''' column is NULL still yields whatever GetInteger gives for NULL.
    ''' </summary>
    Public ReadOnly Property FileId As Integer
      Get
        Return GartaNiaDB.GetInteger(_FileId)
      End Get
    End Property
    Public ReadOnly Property Title As String
      Get
        Return GartaNiaDB.GetString(_Title)
      End Get
    End Property
    Public ReadOnly Property GUID As String
      Get
        ' Unlike the getters around it, this one calls the reader's indexer and then ToString. The
        ' text is therefore whatever the column's runtime value prints as. For a DBNull value that
        ' is the result of DBNull.ToString, not whatever GartaNiaDB.GetString would return for
        ' NULL.
        Return GartaNiaDB.SQLDataReader.Item(_GUID).ToString
      End Get
    End Property
    Public ReadOnly Property CheckOutPath As String
      Get
        ' CheckOutPath, CheckOutTo and CheckOutDate are three separate columns, each read on
        ' demand. The wrapper applies no rule tying them together, so any consistency between them
        ' comes from the procedure's data.
        Return GartaNiaDB.GetString(_CheckOutPath)
      End Get
    End Property
    Public ReadOnly Property CheckOutTo As Integer
      Get
        Return GartaNiaDB.GetInteger(_CheckOutTo)
      End Get
    End Property
    Public ReadOnly Property DocumentStoreId As Integer
      Get
        Return GartaNiaDB.GetInteger(_DocumentStoreId)
      End Get
    End Property
    Public ReadOnly Property Deleted As Boolean
      Get
        ' Deleted is exposed alongside DeletedDate, DeletedBy, DeletedRefNodeId and
        ' DeletedNodeType, and each is read independently. A row with Deleted False can still be
        ' asked for those values and returns whatever the columns hold.
        Return GartaNiaDB.GetBoolean(_Deleted)
      End Get
    End Property
    Public ReadOnly Property Name As String
      Get
        ' Name and Extension come back as separate strings. Any file name built from them is put
        ' together by the caller; this getter adds no dot and does no trimming.
        Return GartaNiaDB.GetString(_Name)
      End Get
    End Property
    Public ReadOnly Property Extension As String
      Get
        Return GartaNiaDB.GetString(_Extension)
      End Get
    End Property
    Public ReadOnly Property DocumentTypeId As Integer
      Get
        Return GartaNiaDB.GetInteger(_DocumentTypeId)
      End Get
    End Property
    Public ReadOnly Property CustomData As String
      Get
        ' CustomData is returned as the raw column text. Any structure inside it is parsed by
        ' callers, not here.
        Return GartaNiaDB.GetString(_CustomData)
      End Get
    End Property
    ''' <summary>
    ''' Date and Integer properties are value types and never return Nothing. What they give for a
    ''' NULL column is decided by the GartaNiaDB getters, so a caller that must detect NULL cannot do
    ''' it through the property's type.
    ''' </summary>
    Public ReadOnly Property Created As Date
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
        ' Each name column pairs with an Integer id column, such as CreatedBy with CreatedBy_Name.
        ' The name is whatever text the procedure returns, not a lookup made by this class, so the
        ' two can disagree only if the procedure's data does.
        Return GartaNiaDB.GetString(_CreatedBy_Name)
      End Get
    End Property
    Public ReadOnly Property LastEdited As Date
      Get
        ' LastEdited is a different column from Properties_LastEdited further down. The two
        ' timestamps can differ for the same row, and the wrapper does not pick the later one or
        ' merge them.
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
    Public ReadOnly Property Type As Integer
      Get
        Return GartaNiaDB.GetInteger(_Type)
      End Get
    End Property
    Public ReadOnly Property TemplateId As Integer
      Get
        Return GartaNiaDB.GetInteger(_TemplateId)
      End Get
    End Property
    Public ReadOnly Property Summary As String
      Get
        Return GartaNiaDB.GetString(_Summary)
      End Get
    End Property
    Public ReadOnly Property Number As String
      Get
        Return GartaNiaDB.GetString(_Number)
      End Get
    End Property
    Public ReadOnly Property Published As Date
      Get
        Return GartaNiaDB.GetDateTime(_Published)
      End Get
    End Property
    Public ReadOnly Property PublishedBy As Integer
      Get
        Return GartaNiaDB.GetInteger(_PublishedBy)
      End Get
    End Property
    Public ReadOnly Property PublishedBy_Name As String
      Get
        Return GartaNiaDB.GetString(_PublishedBy_Name)
      End Get
    End Property
    Public ReadOnly Property DeletedRefNodeId As Integer
      Get
        ' DeletedRefNodeId and DeletedNodeType are columns distinct from RefNodeId and NodeType. A
        ' row therefore carries both pairs side by side, and the wrapper does not choose between
        ' them.
        Return GartaNiaDB.GetInteger(_DeletedRefNodeId)
      End Get
    End Property
    Public ReadOnly Property DeletedNodeType As Integer
      Get
        Return GartaNiaDB.GetInteger(_DeletedNodeType)
      End Get
    End Property
    Public ReadOnly Property Status As Integer
      Get
        ' Status and FileStatus are two different Integer columns. Neither is mapped to an
        ' enumeration here, so callers interpret the raw numbers.
        Return GartaNiaDB.GetInteger(_Status)
      End Get
    End Property
    Public ReadOnly Property DeletedDate As Date
      Get
        Return GartaNiaDB.GetDateTime(_DeletedDate)
      End Get
    End Property
    Public ReadOnly Property DeletedBy As Integer
      Get
        Return GartaNiaDB.GetInteger(_DeletedBy)
      End Get
    End Property
    Public ReadOnly Property EntryId As String
      Get
        ' EntryId is read as a String, while every other property ending in Id in this class is an
        ' Integer. Callers compare and store it as text.
        Return GartaNiaDB.GetString(_EntryId)
      End Get
    End Property
    Public ReadOnly Property Properties_LastEdited As Date
      Get
        ' Properties_LastEdited, Properties_LastEditedBy and Properties_LastEditedBy_Name form
        ' their own group, separate from the LastEdited group above. A change only to this group
        ' leaves LastEdited as the procedure reports it.
        Return GartaNiaDB.GetDateTime(_Properties_LastEdited)
      End Get
    End Property
    Public ReadOnly Property Properties_LastEditedBy As Integer
      Get
        Return GartaNiaDB.GetInteger(_Properties_LastEditedBy)
      End Get
    End Property
    Public ReadOnly Property Properties_LastEditedBy_Name As String
      Get
        Return GartaNiaDB.GetString(_Properties_LastEditedBy_Name)
      End Get
    End Property
    Public ReadOnly Property Link As String
      Get
        ' Link and LinkType are read independently. The wrapper does not interpret LinkType or
        ' check it against the Link text.
        Return GartaNiaDB.GetString(_Link)
      End Get
    End Property
    Public ReadOnly Property LinkType As Integer
      Get
        Return GartaNiaDB.GetInteger(_LinkType)
      End Get
    End Property
    Public ReadOnly Property MailListId As Integer
      Get
        ' MailListId and LetterMailingListId are two separate Integer columns. Neither falls back
        ' to the other when one is NULL.
        Return GartaNiaDB.GetInteger(_MailListId)
      End Get
    End Property
    Public ReadOnly Property Description As String
      Get
        Return GartaNiaDB.GetString(_Description)
      End Get
    End Property
    Public ReadOnly Property DefaultNameFormat As String
      Get
        Return GartaNiaDB.GetString(_DefaultNameFormat)
      End Get
    End Property
    Public ReadOnly Property DisableMerge As Boolean
      Get
        ' DisableMerge, like the other Boolean properties here, is read with GetBoolean. Its NULL
        ' handling is therefore GartaNiaDB's, not this class's.
        Return GartaNiaDB.GetBoolean(_DisableMerge)
      End Get
    End Property
    Public ReadOnly Property ExternalPublishSitePath As String
      Get
        Return GartaNiaDB.GetString(_ExternalPublishSitePath)
      End Get
    End Property
    Public ReadOnly Property CheckOutDate As Date
      Get
        Return GartaNiaDB.GetDateTime(_CheckOutDate)
      End Get
    End Property
    Public ReadOnly Property NeedImageExtraction As Boolean
      Get
        ' NeedImageExtraction, WaitsTextExtraction and WaitsImageExtraction are three distinct
        ' Boolean columns read as-is. No combined state is derived from them here.
        Return GartaNiaDB.GetBoolean(_NeedImageExtraction)
      End Get
    End Property
    Public ReadOnly Property LetterMailingListId As Integer
      Get
        Return GartaNiaDB.GetInteger(_LetterMailingListId)
      End Get
    End Property
    Public ReadOnly Property WaitsTextExtraction As Boolean
      Get
        Return GartaNiaDB.GetBoolean(_WaitsTextExtraction)
      End Get
    End Property
    Public ReadOnly Property WaitsImageExtraction As Boolean
      Get
        Return GartaNiaDB.GetBoolean(_WaitsImageExtraction)
      End Get
    End Property
    Public ReadOnly Property FileStatus As Integer
      Get
        Return GartaNiaDB.GetInteger(_FileStatus)
      End Get
    End Property
  End Class

  ''' <summary>
  ''' Wraps a reader over template rows. Besides the common document columns, it maps
  ''' EmailTemplateSubject, which no other wrapper in this class reads.
  ''' </summary>
  Private Class DocumentLoadTemplatesByParentId_Wrapper
    Inherits GartaNia.Fundamentals.Model.Providers.Database.Provider.StoredProcedureWrapperBase
    ''' <summary>
    ''' Each Integer field here holds a column position, not the column's value, even when the
    ''' property it serves returns a String, Date or Boolean. The fields are 0 until GetOrdinal
    ''' assigns them.
    ''' </summary>
    Private _DocumentId As Integer
    Private _RefNodeId As Integer
    Private _NodeType As Integer
    Private _FileId As Integer
    ''' <summary>
    ''' _Title is an Integer because it stores where the Title column sits in the row. The Title
    ''' property turns that position into the String value.
    ''' </summary>
    Private _Title As Integer
    Private _EmailTemplateSubject As Integer
    Private _GUID As Integer
    Private _CheckOutPath As Integer
    Private _CheckOutTo As Integer
    Private _DocumentStoreId As Integer
    Private _Deleted As Integer
    Private _Name As Integer
    Private _Extension As Integer
    Private _DocumentTypeId As Integer
    Private _Created As Integer
    Private _CreatedBy As Integer
    Private _CreatedBy_Name As Integer
    Private _LastEdited As Integer
    Private _LastEditedBy As Integer
    Private _LastEditedBy_Name As Integer
    Private _Type As Integer
    Private _TemplateId As Integer
    Private _Summary As Integer
    Private _CustomData As Integer
    Private _Number As Integer
    Private _Published As Integer
    Private _PublishedBy As Integer
    Private _PublishedBy_Name As Integer
    Private _DefaultNameFormat As Integer
    Private _DisableMerge As Integer

    ''' <summary>
    ''' All reader handling is left to StoredProcedureWrapperBase; this constructor adds no work of
    ''' its own. The position fields are filled only when GetOrdinal runs.
    ''' </summary>
    Public Sub New(ByVal dataReader As SqlDataReader)
      MyBase.New(dataReader)
    End Sub

    ''' <summary>
    ''' Looks up each expected column by name once and keeps its position, so the getters can index
    ''' each row by number instead of searching by name. SqlDataReader.GetOrdinal throws
    ''' IndexOutOfRangeException when a name is not in the result set, so every name listed here
    ''' must be returned by the procedure. Extra columns are ignored, and column order in the result
    ''' set does not matter.
    ''' </summary>
    Protected Overrides Sub GetOrdinal()
      ' SqlDataReader.GetOrdinal tries a case-sensitive match first and then a case-insensitive
      ' one. A procedure that changes only the letter case of a column name still resolves here.
      _DocumentId = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentId")
      _RefNodeId = GartaNiaDB.SQLDataReader.GetOrdinal("RefNodeId")
      _NodeType = GartaNiaDB.SQLDataReader.GetOrdinal("NodeType")
      _FileId = GartaNiaDB.SQLDataReader.GetOrdinal("FileId")
      _Title = GartaNiaDB.SQLDataReader.GetOrdinal("Title")
      ' EmailTemplateSubject is the one lookup that sets this wrapper apart from the column list
      ' of DocumentLoadRelatedTemplatesByFileTypeId_Wrapper. If a procedure read through this
      ' class stops returning that column, this line throws.
      _EmailTemplateSubject = GartaNiaDB.SQLDataReader.GetOrdinal("EmailTemplateSubject")
      _GUID = GartaNiaDB.SQLDataReader.GetOrdinal("GUID")
      _CheckOutPath = GartaNiaDB.SQLDataReader.GetOrdinal("CheckOutPath")
      _CheckOutTo = GartaNiaDB.SQLDataReader.GetOrdinal("CheckOutTo")
      _DocumentStoreId = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentStoreId")
      _Deleted = GartaNiaDB.SQLDataReader.GetOrdinal("Deleted")
      _Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
      _Extension = GartaNiaDB.SQLDataReader.GetOrdinal("Extension")
      _DocumentTypeId = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentTypeId")
      _Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
      _CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
      _CreatedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy_Name")
      _LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("LastEdited")
      _LastEditedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy")
      _LastEditedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy_Name")
      _Type = GartaNiaDB.SQLDataReader.GetOrdinal("Type")
      _TemplateId = GartaNiaDB.SQLDataReader.GetOrdinal("TemplateId")
      _Summary = GartaNiaDB.SQLDataReader.GetOrdinal("Summary")
      _CustomData = GartaNiaDB.SQLDataReader.GetOrdinal("CustomData")
      _Number = GartaNiaDB.SQLDataReader.GetOrdinal("Number")
      _Published = GartaNiaDB.SQLDataReader.GetOrdinal("Published")
      _PublishedBy = GartaNiaDB.SQLDataReader.GetOrdinal("PublishedBy")
      _PublishedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("PublishedBy_Name")
      _DefaultNameFormat = GartaNiaDB.SQLDataReader.GetOrdinal("DefaultNameFormat")
      ' Adding a column to this wrapper takes three matching steps: declare a field, add a lookup
      ' here and add a getter. A lookup for a name the procedure does not return breaks the whole
      ' wrapper when GetOrdinal runs.
      _DisableMerge = GartaNiaDB.SQLDataReader.GetOrdinal("DisableMerge")
    End Sub

    Public ReadOnly Property DocumentId As Integer
      Get
        ' Each getter reads the reader's current row at the stored position, so its value changes
        ' whenever the reader moves to the next row. Only positions are kept in this class, never
        ' column values.
        Return GartaNiaDB.GetInteger(_DocumentId)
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
    Public ReadOnly Property FileId As Integer
      Get
        Return GartaNiaDB.GetInteger(_FileId)
      End Get
    End Property
    Public ReadOnly Property Title As String
      Get
        Return GartaNiaDB.GetString(_Title)
      End Get
    End Property
    ''' <summary>
    ''' EmailTemplateSubject is returned as raw text from the current row, with no formatting or
    ''' trimming here.
    ''' </summary>
    Public ReadOnly Property EmailTemplateSubject As String
      Get
        Return GartaNiaDB.GetString(_EmailTemplateSubject)
      End Get
    End Property
    Public ReadOnly Property GUID As String
      Get
        ' As in the other wrappers, this uses the raw indexer and ToString rather than a typed
        ' GartaNiaDB getter.
        Return GartaNiaDB.SQLDataReader.Item(_GUID).ToString
      End Get
    End Property
    Public ReadOnly Property CheckOutPath As String
      Get
        Return GartaNiaDB.GetString(_CheckOutPath)
      End Get
    End Property
    Public ReadOnly Property CheckOutTo As Integer
      Get
        Return GartaNiaDB.GetInteger(_CheckOutTo)
      End Get
    End Property
    Public ReadOnly Property DocumentStoreId As Integer
      Get
        Return GartaNiaDB.GetInteger(_DocumentStoreId)
      End Get
    End Property
    Public ReadOnly Property Deleted As Boolean
      Get
        ' Deleted is just another column here. This wrapper does not skip deleted template rows,
        ' so any filtering is up to the procedure or the caller.
        Return GartaNiaDB.GetBoolean(_Deleted)
      End Get
    End Property
    Public ReadOnly Property Name As String
      Get
        Return GartaNiaDB.GetString(_Name)
      End Get
    End Property
    Public ReadOnly Property Extension As String
      Get
        Return GartaNiaDB.GetString(_Extension)
      End Get
    End Property
    Public ReadOnly Property DocumentTypeId As Integer
      Get
        Return GartaNiaDB.GetInteger(_DocumentTypeId)
      End Get
    End Property
    Public ReadOnly Property Created As Date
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
    Public ReadOnly Property LastEdited As Date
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
    Public ReadOnly Property Type As Integer
      Get
        Return GartaNiaDB.GetInteger(_Type)
      End Get
    End Property
    Public ReadOnly Property TemplateId As Integer
      Get
        ' TemplateId is read as a plain Integer column. Any link from a template row to the row
        ' whose id this is must be resolved by the caller.
        Return GartaNiaDB.GetInteger(_TemplateId)
      End Get
    End Property
    Public ReadOnly Property Summary As String
      Get
        Return GartaNiaDB.GetString(_Summary)
      End Get
    End Property
    Public ReadOnly Property CustomData As String
      Get
        Return GartaNiaDB.GetString(_CustomData)
      End Get
    End Property
    Public ReadOnly Property Number As String
      Get
        Return GartaNiaDB.GetString(_Number)
      End Get
    End Property
    Public ReadOnly Property Published As Date
      Get
        Return GartaNiaDB.GetDateTime(_Published)
      End Get
    End Property
    Public ReadOnly Property PublishedBy As Integer
      Get
        Return GartaNiaDB.GetInteger(_PublishedBy)
      End Get
    End Property
    Public ReadOnly Property PublishedBy_Name As String
      Get
        Return GartaNiaDB.GetString(_PublishedBy_Name)
      End Get
    End Property
    Public ReadOnly Property DefaultNameFormat As String
      Get
        Return GartaNiaDB.GetString(_DefaultNameFormat)
      End Get
    End Property
    Public ReadOnly Property DisableMerge As Boolean
      Get
        Return GartaNiaDB.GetBoolean(_DisableMerge)
      End Get
    End Property
  End Class

  ''' <summary>
  ''' Wraps related-template rows. Its columns are those of the ParentId wrapper without
  ''' EmailTemplateSubject, plus PathToPreview, PathToThumbnail, MajorVersion, MinorVersion,
  ''' CreationPath and Description.
  ''' </summary>
  Private Class DocumentLoadRelatedTemplates_Wrapper
    Inherits GartaNia.Fundamentals.Model.Providers.Database.Provider.StoredProcedureWrapperBase
    Private _DocumentId As Integer
    Private _RefNodeId As Integer
    Private _NodeType As Integer
    Private _FileId As Integer
    Private _Title As Integer
    Private _GUID As Integer
    Private _CheckOutPath As Integer
    Private _CheckOutTo As Integer
    Private _DocumentStoreId As Integer
    Private _Deleted As Integer
    Private _Name As Integer
    Private _Extension As Integer
    Private _DocumentTypeId As Integer
    Private _Created As Integer
    Private _CreatedBy As Integer
    Private _CreatedBy_Name As Integer
    Private _LastEdited As Integer
    Private _LastEditedBy As Integer
    Private _LastEditedBy_Name As Integer
    Private _Type As Integer
    Private _TemplateId As Integer
    Private _Summary As Integer
    Private _CustomData As Integer
    Private _Number As Integer
    Private _Published As Integer
    Private _PublishedBy As Integer
    Private _PublishedBy_Name As Integer
    Private _DefaultNameFormat As Integer
    Private _DisableMerge As Integer
    ''' <summary>
    ''' _PathToPreview and _PathToThumbnail are declared only in this wrapper. Rows read through
    ''' DocumentLoadAllRelatedTemplates_Wrapper cannot supply preview or thumbnail paths.
    ''' </summary>
    Private _PathToPreview As Integer
    Private _PathToThumbnail As Integer
    ''' <summary>
    ''' MajorVersion and MinorVersion are separate Integer columns. A version label such as 2.1
    ''' would be built by callers from the two numbers, for example major 2 and minor 1; it is not
    ''' built here.
    ''' </summary>
    Private _MajorVersion As Integer
    Private _MinorVersion As Integer
    Private _CreationPath As Integer
    Private _Description As Integer

    Public Sub New(ByVal dataReader As SqlDataReader)
      MyBase.New(dataReader)
    End Sub

    ''' <summary>
    ''' Uses the same one-time name-to-position lookup as the ParentId wrapper, extended with six
    ''' more columns. Each name must exist in the result set, or SqlDataReader.GetOrdinal throws and
    ''' the wrapper cannot be used.
    ''' </summary>
    Protected Overrides Sub GetOrdinal()
      _DocumentId = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentId")
      _RefNodeId = GartaNiaDB.SQLDataReader.GetOrdinal("RefNodeId")
      _NodeType = GartaNiaDB.SQLDataReader.GetOrdinal("NodeType")
      _FileId = GartaNiaDB.SQLDataReader.GetOrdinal("FileId")
      _Title = GartaNiaDB.SQLDataReader.GetOrdinal("Title")
      _GUID = GartaNiaDB.SQLDataReader.GetOrdinal("GUID")
      _CheckOutPath = GartaNiaDB.SQLDataReader.GetOrdinal("CheckOutPath")
      _CheckOutTo = GartaNiaDB.SQLDataReader.GetOrdinal("CheckOutTo")
      _DocumentStoreId = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentStoreId")
      _Deleted = GartaNiaDB.SQLDataReader.GetOrdinal("Deleted")
      _Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
      _Extension = GartaNiaDB.SQLDataReader.GetOrdinal("Extension")
      _DocumentTypeId = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentTypeId")
      _Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
      _CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
      _CreatedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy_Name")
      _LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("LastEdited")
      _LastEditedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy")
      _LastEditedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy_Name")
      _Type = GartaNiaDB.SQLDataReader.GetOrdinal("Type")
      _TemplateId = GartaNiaDB.SQLDataReader.GetOrdinal("TemplateId")
      _Summary = GartaNiaDB.SQLDataReader.GetOrdinal("Summary")
      _CustomData = GartaNiaDB.SQLDataReader.GetOrdinal("CustomData")
      _Number = GartaNiaDB.SQLDataReader.GetOrdinal("Number")
      _Published = GartaNiaDB.SQLDataReader.GetOrdinal("Published")
      _PublishedBy = GartaNiaDB.SQLDataReader.GetOrdinal("PublishedBy")
      _PublishedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("PublishedBy_Name")
      _DefaultNameFormat = GartaNiaDB.SQLDataReader.GetOrdinal("DefaultNameFormat")
      _DisableMerge = GartaNiaDB.SQLDataReader.GetOrdinal("DisableMerge")
      ' The extra lookups come after the shared ones. Because each is matched by name, neither
      ' their order here nor their order in the result set affects the positions stored.
      _PathToPreview = GartaNiaDB.SQLDataReader.GetOrdinal("PathToPreview")
      _PathToThumbnail = GartaNiaDB.SQLDataReader.GetOrdinal("PathToThumbnail")
      _MajorVersion = GartaNiaDB.SQLDataReader.GetOrdinal("MajorVersion")
      _MinorVersion = GartaNiaDB.SQLDataReader.GetOrdinal("MinorVersion")
      _CreationPath = GartaNiaDB.SQLDataReader.GetOrdinal("CreationPath")
      _Description = GartaNiaDB.SQLDataReader.GetOrdinal("Description")
    End Sub

    Public ReadOnly Property DocumentId As Integer
      Get
        Return GartaNiaDB.GetInteger(_DocumentId)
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
    Public ReadOnly Property FileId As Integer
      Get
        Return GartaNiaDB.GetInteger(_FileId)
      End Get
    End Property
    Public ReadOnly Property Title As String
      Get
        Return GartaNiaDB.GetString(_Title)
      End Get
    End Property
    Public ReadOnly Property GUID As String
      Get
        ' Uses the indexer instead of a typed getter, so this is the one property of this wrapper
        ' that does not go through GartaNiaDB.
        Return GartaNiaDB.SQLDataReader.Item(_GUID).ToString
      End Get
    End Property
    Public ReadOnly Property CheckOutPath As String
      Get
        Return GartaNiaDB.GetString(_CheckOutPath)
      End Get
    End Property
    Public ReadOnly Property CheckOutTo As Integer
      Get
        Return GartaNiaDB.GetInteger(_CheckOutTo)
      End Get
    End Property
    Public ReadOnly Property DocumentStoreId As Integer
      Get
        Return GartaNiaDB.GetInteger(_DocumentStoreId)
      End Get
    End Property
    Public ReadOnly Property Deleted As Boolean
      Get
        Return GartaNiaDB.GetBoolean(_Deleted)
      End Get
    End Property
    Public ReadOnly Property Name As String
      Get
        Return GartaNiaDB.GetString(_Name)
      End Get
    End Property
    Public ReadOnly Property Extension As String
      Get
        Return GartaNiaDB.GetString(_Extension)
      End Get
    End Property
    Public ReadOnly Property DocumentTypeId As Integer
      Get
        Return GartaNiaDB.GetInteger(_DocumentTypeId)
      End Get
    End Property
    Public ReadOnly Property Created As Date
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
    Public ReadOnly Property LastEdited As Date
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
    Public ReadOnly Property Type As Integer
      Get
        Return GartaNiaDB.GetInteger(_Type)
      End Get
    End Property
    Public ReadOnly Property TemplateId As Integer
      Get
        Return GartaNiaDB.GetInteger(_TemplateId)
      End Get
    End Property
    Public ReadOnly Property Summary As String
      Get
        Return GartaNiaDB.GetString(_Summary)
      End Get
    End Property
    Public ReadOnly Property CustomData As String
      Get
        Return GartaNiaDB.GetString(_CustomData)
      End Get
    End Property
    Public ReadOnly Property Number As String
      Get
        Return GartaNiaDB.GetString(_Number)
      End Get
    End Property
    Public ReadOnly Property Published As Date
      Get
        Return GartaNiaDB.GetDateTime(_Published)
      End Get
    End Property
    Public ReadOnly Property PublishedBy As Integer
      Get
        Return GartaNiaDB.GetInteger(_PublishedBy)
      End Get
    End Property
    Public ReadOnly Property PublishedBy_Name As String
      Get
        Return GartaNiaDB.GetString(_PublishedBy_Name)
      End Get
    End Property
    Public ReadOnly Property DefaultNameFormat As String
      Get
        Return GartaNiaDB.GetString(_DefaultNameFormat)
      End Get
    End Property
    Public ReadOnly Property DisableMerge As Boolean
      Get
        Return GartaNiaDB.GetBoolean(_DisableMerge)
      End Get
    End Property
    Public ReadOnly Property PathToPreview As String
      Get
        ' PathToPreview and PathToThumbnail are returned exactly as stored. Nothing here checks
        ' that the paths exist or joins them to a base folder.
        Return GartaNiaDB.GetString(_PathToPreview)
      End Get
    End Property
    Public ReadOnly Property PathToThumbnail As String
      Get
        Return GartaNiaDB.GetString(_PathToThumbnail)
      End Get
    End Property
    Public ReadOnly Property MajorVersion As Integer
      Get
        ' The version numbers come straight from the current row. Nothing checks their ordering,
        ' so a lower MinorVersion under a higher MajorVersion is passed through unchanged.
        Return GartaNiaDB.GetInteger(_MajorVersion)
      End Get
    End Property
    Public ReadOnly Property MinorVersion As Integer
      Get
        Return GartaNiaDB.GetInteger(_MinorVersion)
      End Get
    End Property
    Public ReadOnly Property CreationPath As String
      Get
        ' CreationPath is returned as raw text, like the other path columns.
        Return GartaNiaDB.GetString(_CreationPath)
      End Get
    End Property
    Public ReadOnly Property Description As String
      Get
        ' Description is mapped only here and in the check-box wrapper. Code that moves between
        ' template wrappers should not expect it elsewhere.
        Return GartaNiaDB.GetString(_Description)
      End Get
    End Property
  End Class

  ''' <summary>
  ''' Wraps the all-related-templates rows. It maps the shared document columns plus MajorVersion,
  ''' MinorVersion, CreationPath and FileTypeId, but no preview, thumbnail or Description columns.
  ''' Code that switches between this wrapper and DocumentLoadRelatedTemplates_Wrapper must not rely
  ''' on those missing properties.
  ''' </summary>
  Private Class DocumentLoadAllRelatedTemplates_Wrapper
    Inherits GartaNia.Fundamentals.Model.Providers.Database.Provider.StoredProcedureWrapperBase
    Private _DocumentId As Integer
    Private _RefNodeId As Integer
    Private _NodeType As Integer
    Private _FileId As Integer
    Private _Title As Integer
    Private _GUID As Integer
    Private _CheckOutPath As Integer
    Private _CheckOutTo As Integer
    Private _DocumentStoreId As Integer
    Private _Deleted As Integer
    Private _Name As Integer
    Private _Extension As Integer
    Private _DocumentTypeId As Integer
    Private _Created As Integer
    Private _CreatedBy As Integer
    Private _CreatedBy_Name As Integer
    Private _LastEdited As Integer
    Private _LastEditedBy As Integer
    Private _LastEditedBy_Name As Integer
    Private _Type As Integer
    Private _TemplateId As Integer
    Private _Summary As Integer
    Private _CustomData As Integer
    Private _Number As Integer
    Private _Published As Integer
    Private _PublishedBy As Integer
    Private _PublishedBy_Name As Integer
    Private _DefaultNameFormat As Integer
    Private _DisableMerge As Integer
    Private _MajorVersion As Integer
    Private _MinorVersion As Integer
    Private _CreationPath As Integer
    ''' <summary>
    ''' _FileTypeId is declared only in this wrapper. It stores the position of the FileTypeId
    ''' column that the FileTypeId property reads.
    ''' </summary>
    Private _FileTypeId As Integer

    Public Sub New(ByVal dataReader As SqlDataReader)
      MyBase.New(dataReader)
    End Sub

    ''' <summary>
    ''' Looks up each column position by name. FileTypeId is the last lookup and the only one no
    ''' other wrapper here performs; a result set without it makes GetOrdinal throw.
    ''' </summary>
    Protected Overrides Sub GetOrdinal()
      _DocumentId = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentId")
      _RefNodeId = GartaNiaDB.SQLDataReader.GetOrdinal("RefNodeId")
      _NodeType = GartaNiaDB.SQLDataReader.GetOrdinal("NodeType")
      _FileId = GartaNiaDB.SQLDataReader.GetOrdinal("FileId")
      _Title = GartaNiaDB.SQLDataReader.GetOrdinal("Title")
      _GUID = GartaNiaDB.SQLDataReader.GetOrdinal("GUID")
      _CheckOutPath = GartaNiaDB.SQLDataReader.GetOrdinal("CheckOutPath")
      _CheckOutTo = GartaNiaDB.SQLDataReader.GetOrdinal("CheckOutTo")
      _DocumentStoreId = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentStoreId")
      _Deleted = GartaNiaDB.SQLDataReader.GetOrdinal("Deleted")
      _Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
      _Extension = GartaNiaDB.SQLDataReader.GetOrdinal("Extension")
      _DocumentTypeId = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentTypeId")
      _Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
      _CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
      _CreatedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy_Name")
      _LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("LastEdited")
      _LastEditedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy")
      _LastEditedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy_Name")
      _Type = GartaNiaDB.SQLDataReader.GetOrdinal("Type")
      _TemplateId = GartaNiaDB.SQLDataReader.GetOrdinal("TemplateId")
      _Summary = GartaNiaDB.SQLDataReader.GetOrdinal("Summary")
      _CustomData = GartaNiaDB.SQLDataReader.GetOrdinal("CustomData")
      _Number = GartaNiaDB.SQLDataReader.GetOrdinal("Number")
      _Published = GartaNiaDB.SQLDataReader.GetOrdinal("Published")
      _PublishedBy = GartaNiaDB.SQLDataReader.GetOrdinal("PublishedBy")
      _PublishedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("PublishedBy_Name")
      _DefaultNameFormat = GartaNiaDB.SQLDataReader.GetOrdinal("DefaultNameFormat")
      _DisableMerge = GartaNiaDB.SQLDataReader.GetOrdinal("DisableMerge")
      _MajorVersion = GartaNiaDB.SQLDataReader.GetOrdinal("MajorVersion")
      _MinorVersion = GartaNiaDB.SQLDataReader.GetOrdinal("MinorVersion")
      _CreationPath = GartaNiaDB.SQLDataReader.GetOrdinal("CreationPath")
      _FileTypeId = GartaNiaDB.SQLDataReader.GetOrdinal("FileTypeId")
    End Sub

    Public ReadOnly Property DocumentId As Integer
      Get
        Return GartaNiaDB.GetInteger(_DocumentId)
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
    Public ReadOnly Property FileId As Integer
      Get
        Return GartaNiaDB.GetInteger(_FileId)
      End Get
    End Property
    Public ReadOnly Property Title As String
      Get
        Return GartaNiaDB.GetString(_Title)
      End Get
    End Property
    Public ReadOnly Property GUID As String
      Get
        ' Here too the GUID goes through the reader's indexer and ToString, so its text form comes
        ' from the column value's own ToString.
        Return GartaNiaDB.SQLDataReader.Item(_GUID).ToString
      End Get
    End Property
    Public ReadOnly Property CheckOutPath As String
      Get
        Return GartaNiaDB.GetString(_CheckOutPath)
      End Get
    End Property
    Public ReadOnly Property CheckOutTo As Integer
      Get
        Return GartaNiaDB.GetInteger(_CheckOutTo)
      End Get
    End Property
    Public ReadOnly Property DocumentStoreId As Integer
      Get
        Return GartaNiaDB.GetInteger(_DocumentStoreId)
      End Get
    End Property
    Public ReadOnly Property Deleted As Boolean
      Get
        Return GartaNiaDB.GetBoolean(_Deleted)
      End Get
    End Property
    Public ReadOnly Property Name As String
      Get
        Return GartaNiaDB.GetString(_Name)
      End Get
    End Property
    Public ReadOnly Property Extension As String
      Get
        Return GartaNiaDB.GetString(_Extension)
      End Get
    End Property
    Public ReadOnly Property DocumentTypeId As Integer
      Get
        Return GartaNiaDB.GetInteger(_DocumentTypeId)
      End Get
    End Property
    Public ReadOnly Property Created As Date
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
    Public ReadOnly Property LastEdited As Date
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
    Public ReadOnly Property Type As Integer
      Get
        Return GartaNiaDB.GetInteger(_Type)
      End Get
    End Property
    Public ReadOnly Property TemplateId As Integer
      Get
        Return GartaNiaDB.GetInteger(_TemplateId)
      End Get
    End Property
    Public ReadOnly Property Summary As String
      Get
        Return GartaNiaDB.GetString(_Summary)
      End Get
    End Property
    Public ReadOnly Property CustomData As String
      Get
        Return GartaNiaDB.GetString(_CustomData)
      End Get
    End Property
    Public ReadOnly Property Number As String
      Get
        Return GartaNiaDB.GetString(_Number)
      End Get
    End Property
    Public ReadOnly Property Published As Date
      Get
        Return GartaNiaDB.GetDateTime(_Published)
      End Get
    End Property
    Public ReadOnly Property PublishedBy As Integer
      Get
        Return GartaNiaDB.GetInteger(_PublishedBy)
      End Get
    End Property
    Public ReadOnly Property PublishedBy_Name As String
      Get
        Return GartaNiaDB.GetString(_PublishedBy_Name)
      End Get
    End Property
    Public ReadOnly Property DefaultNameFormat As String
      Get
        Return GartaNiaDB.GetString(_DefaultNameFormat)
      End Get
    End Property
    Public ReadOnly Property DisableMerge As Boolean
      Get
        Return GartaNiaDB.GetBoolean(_DisableMerge)
      End Get
    End Property
    Public ReadOnly Property MajorVersion As Integer
      Get
        Return GartaNiaDB.GetInteger(_MajorVersion)
      End Get
    End Property
    Public ReadOnly Property MinorVersion As Integer
      Get
        Return GartaNiaDB.GetInteger(_MinorVersion)
      End Get
    End Property
    Public ReadOnly Property CreationPath As String
      Get
        Return GartaNiaDB.GetString(_CreationPath)
      End Get
    End Property
    Public ReadOnly Property FileTypeId As Integer
      Get
        ' FileTypeId is returned as a raw Integer. This wrapper does not map it to a file type or
        ' validate it.
        Return GartaNiaDB.GetInteger(_FileTypeId)
      End Get
    End Property
  End Class

  Partial Private Class DocumentLoadRelatedTemplatesByFileTypeId_Wrapper
    Inherits GartaNia.Fundamentals.Model.Providers.Database.Provider.StoredProcedureWrapperBase
    ''' <summary>
    ''' These fields repeat the shared column set of the ParentId wrapper, minus
    ''' EmailTemplateSubject. Like every position field here, each is 0 until something assigns it.
    ''' </summary>
    Private _DocumentId As Integer
    Private _RefNodeId As Integer
    Private _NodeType As Integer
    Private _FileId As Integer
    Private _Title As Integer
    Private _GUID As Integer
    Private _CheckOutPath As Integer
    Private _CheckOutTo As Integer
    Private _DocumentStoreId As Integer
    Private _Deleted As Integer
    Private _Name As Integer
    Private _Extension As Integer
    Private _DocumentTypeId As Integer
    Private _Created As Integer
    Private _CreatedBy As Integer
    Private _CreatedBy_Name As Integer
    Private _LastEdited As Integer
    Private _LastEditedBy As Integer
    Private _LastEditedBy_Name As Integer
    Private _Type As Integer
    Private _TemplateId As Integer
    Private _Summary As Integer
    Private _CustomData As Integer
    Private _Number As Integer
    Private _Published As Integer
    Private _PublishedBy As Integer
    Private _PublishedBy_Name As Integer
    Private _DefaultNameFormat As Integer
    Private _DisableMerge As Integer
    ''' <summary>
    ''' Hands the reader to StoredProcedureWrapperBase and does no column lookups itself.
    ''' </summary>
    Public Sub New(ByVal dataReader As SqlDataReader)
      MyBase.New(dataReader)
    End Sub
  End Class

#End Region

End Class
End Namespace

' Turns result rows of several document queries into typed, read-only values for the database
' Document provider. Each nested wrapper takes a SqlDataReader, finds in its GetOrdinal override
' the position of every column it needs by name, and keeps those positions in Integer fields. Its
' properties then read the current row at a stored position through GartaNiaDB's GetInteger,
' GetString, GetDateTime and GetBoolean helpers, or through SQLDataReader.Item for the GUID.
' Because positions are found by name, the query may return its columns in any order, but each
' named column must be present. The wrappers store positions, never row data, so values must be
' read while the reader sits on the wanted row.
Imports GartaNia.Fundamentals.Enums

Namespace Model.Providers.Database
  Partial Public Class Document
    Inherits Model.Providers.Document

#Region " Sub Classes "

    ''' <summary>
    ''' Typed reader over one result row of the query for documents checked out and edited from the
    ''' web client. Each property reads the current row of GartaNiaDB.SQLDataReader when it is called
    ''' and keeps no copy, so a value read after the reader has moved on belongs to the new row.
    ''' </summary>
    Private Class Document_LoadCheckedOutFromWebClient
      Inherits Provider.StoredProcedureWrapperBase

      ''' <summary>
      ''' Passes the reader straight to the base wrapper. Nothing in this class calls Read, so
      ''' moving from row to row is up to the code that owns the reader.
      ''' </summary>
      Public Sub New(ByVal dataReader As Microsoft.Data.SqlClient.SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      ''' <summary>
      ''' Every field from here down holds a column position, not a column value, even where the
      ''' column is text or a date. As Integer fields they start at 0, so until GetOrdinal has
      ''' filled them each property would point at the first column of the row; for example, Title
      ''' would then try to read the DocumentId column as text.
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
      Private _Number As Integer
      Private _Published As Integer
      Private _PublishedBy As Integer
      Private _PublishedBy_Name As Integer
      Private _Properties_LastEdited As Integer
      Private _Properties_LastEditedBy As Integer
      Private _Properties_LastEditedBy_Name As Integer
      Private _Link As Integer
      Private _LinkType As Integer
      Private _MailListId As Integer
      ''' <summary>
      ''' The three permission fields are declared after MailListId but filled near the end of
      ''' GetOrdinal. The order of declaration and of assignment does not matter, because each
      ''' position is looked up by its column name.
      ''' </summary>
      Private _PermissionRootRecordId As Integer
      Private _PermissionRootTableId As Integer
      Private _PermissionsDisconnected As Integer
      Private _MajorVersion As Integer
      Private _MinorVersion As Integer
      Private _LetterMailingListId As Integer
      Private _Description As Integer
      Private _Path As Integer
      Private _PathToPdf As Integer
      Private _PathToPdfA As Integer
      Private _OutlookItemKind As Integer
      ''' <summary>
      ''' These two positions cover the web-edit columns. Like the others they are resolved once in
      ''' GetOrdinal, and their properties read them again on every call.
      ''' </summary>
      Private _WebEditedDocumentToken As Integer
      Private _DocumentIsBeingEditedNow As Integer

      ''' <summary>
      ''' Resolves all 45 column names once and keeps their positions, so that each later property
      ''' call indexes the row by number instead of searching by name. If any of the 45 names is
      ''' missing from the result set, GetOrdinal on the reader throws, and none of the wrapper's
      ''' properties becomes usable, including those whose columns do exist.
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
        _Number = GartaNiaDB.SQLDataReader.GetOrdinal("Number")
        _Published = GartaNiaDB.SQLDataReader.GetOrdinal("Published")
        _PublishedBy = GartaNiaDB.SQLDataReader.GetOrdinal("PublishedBy")
        _PublishedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("PublishedBy_Name")
        _Properties_LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("Properties_LastEdited")
        _Properties_LastEditedBy = GartaNiaDB.SQLDataReader.GetOrdinal("Properties_LastEditedBy")
        _Properties_LastEditedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("Properties_LastEditedBy_Name")
        _Link = GartaNiaDB.SQLDataReader.GetOrdinal("Link")
        _LinkType = GartaNiaDB.SQLDataReader.GetOrdinal("LinkType")
        _MailListId = GartaNiaDB.SQLDataReader.GetOrdinal("MailListId")
        ' MajorVersion and MinorVersion are separate integer columns with separate positions.
        ' Nothing in this wrapper combines them into a single version value.
        _MajorVersion = GartaNiaDB.SQLDataReader.GetOrdinal("MajorVersion")
        _MinorVersion = GartaNiaDB.SQLDataReader.GetOrdinal("MinorVersion")
        _LetterMailingListId = GartaNiaDB.SQLDataReader.GetOrdinal("LetterMailingListId")
        _Description = GartaNiaDB.SQLDataReader.GetOrdinal("Description")
        _PathToPdf = GartaNiaDB.SQLDataReader.GetOrdinal("PathToPdf")
        _PathToPdfA = GartaNiaDB.SQLDataReader.GetOrdinal("PathToPdfA")
        _Path = GartaNiaDB.SQLDataReader.GetOrdinal("Path")
        _OutlookItemKind = GartaNiaDB.SQLDataReader.GetOrdinal("OutlookItemKind")
        ' The permission columns are looked up after OutlookItemKind, in a different order from
        ' their declarations. Because every lookup is by name, reordering these lines, or the
        ' columns in the query, changes no result.
        _PermissionRootRecordId = GartaNiaDB.SQLDataReader.GetOrdinal("PermissionRootRecordId")
        _PermissionRootTableId = GartaNiaDB.SQLDataReader.GetOrdinal("PermissionRootTableId")
        _PermissionsDisconnected = GartaNiaDB.SQLDataReader.GetOrdinal("PermissionsDisconnected")
        ' If the query stops returning either web-edit column, this line throws and GetOrdinal
        ' does not finish. That breaks every property of the wrapper, not just the two web-edit
        ' ones.
        _WebEditedDocumentToken = GartaNiaDB.SQLDataReader.GetOrdinal("WebEditedDocumentToken")
        _DocumentIsBeingEditedNow = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentIsBeingEditedNow")
      End Sub

      ''' <summary>
      ''' Reads the Integer at the stored position through GartaNiaDB.GetInteger. How a NULL in the
      ''' column becomes an Integer is decided by that helper, not here.
      ''' </summary>
      Public ReadOnly Property DocumentId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_DocumentId)
        End Get
      End Property

      Public ReadOnly Property RefNodeId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_RefNodeId)
        End Get
      End Property

      Public ReadOnly Property NodeType() As Integer
        Get
          Return GartaNiaDB.GetInteger(_NodeType)
        End Get
      End Property

      Public ReadOnly Property FileId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_FileId)
        End Get
      End Property

      Public ReadOnly Property Title() As String
        Get
          Return GartaNiaDB.GetString(_Title)
        End Get
      End Property

      ''' <summary>
      ''' Unlike the other text properties, this one does not use GetString.
      ''' </summary>
      Public ReadOnly Property GUID() As String
        Get
          ' Takes the raw column value with Item and converts it with ToString, so a column that
          ' holds a Guid comes back in its 36-character hyphenated text form instead of failing a
          ' string read. A NULL comes back as an empty string from DBNull.ToString, not as
          ' Nothing.
          Return GartaNiaDB.SQLDataReader.Item(_GUID).ToString
        End Get
      End Property

      ''' <summary>
      ''' CheckOutPath is text and CheckOutTo, just below, is an Integer. Both are read
      ''' independently from the same row, and nothing here checks that they agree.
      ''' </summary>
      Public ReadOnly Property CheckOutPath() As String
        Get
          Return GartaNiaDB.GetString(_CheckOutPath)
        End Get
      End Property

      Public ReadOnly Property CheckOutTo() As Integer
        Get
          Return GartaNiaDB.GetInteger(_CheckOutTo)
        End Get
      End Property

      Public ReadOnly Property DocumentStoreId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_DocumentStoreId)
        End Get
      End Property

      ''' <summary>
      ''' Returns the flag exactly as the row carries it. The wrapper filters out nothing, so
      ''' callers that must skip deleted documents have to test this value themselves.
      ''' </summary>
      Public ReadOnly Property Deleted() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_Deleted)
        End Get
      End Property

      Public ReadOnly Property Name() As String
        Get
          Return GartaNiaDB.GetString(_Name)
        End Get
      End Property

      Public ReadOnly Property Extension() As String
        Get
          Return GartaNiaDB.GetString(_Extension)
        End Get
      End Property

      Public ReadOnly Property DocumentTypeId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_DocumentTypeId)
        End Get
      End Property

      ''' <summary>
      ''' Reads through GartaNiaDB.GetDateTime. Because Nothing for a VB Date equals Date.MinValue,
      ''' a caller cannot tell from the Date alone whether the helper mapped a NULL or whether the
      ''' column held that minimum.
      ''' </summary>
      Public ReadOnly Property Created() As Date
        Get
          Return GartaNiaDB.GetDateTime(_Created)
        End Get
      End Property

      Public ReadOnly Property CreatedBy() As Integer
        Get
          Return GartaNiaDB.GetInteger(_CreatedBy)
        End Get
      End Property

      Public ReadOnly Property CreatedBy_Name() As String
        Get
          Return GartaNiaDB.GetString(_CreatedBy_Name)
        End Get
      End Property

      Public ReadOnly Property LastEdited() As Date
        Get
          Return GartaNiaDB.GetDateTime(_LastEdited)
        End Get
      End Property

      Public ReadOnly Property LastEditedBy() As Integer
        Get
          Return GartaNiaDB.GetInteger(_LastEditedBy)
        End Get
      End Property

      Public ReadOnly Property LastEditedBy_Name() As String
        Get
          Return GartaNiaDB.GetString(_LastEditedBy_Name)
        End Get
      End Property

      ''' <summary>
      ''' Type comes back as a raw Integer, not as an enum. Callers compare plain numbers, and no
      ''' range is checked here.
      ''' </summary>
      Public ReadOnly Property Type() As Integer
        Get
          Return GartaNiaDB.GetInteger(_Type)
        End Get
      End Property

      Public ReadOnly Property TemplateId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_TemplateId)
        End Get
      End Property

      Public ReadOnly Property Summary() As String
        Get
          Return GartaNiaDB.GetString(_Summary)
        End Get
      End Property

      ''' <summary>
      ''' Number is read as text through GetString, so leading zeros or non-digit characters pass
      ''' through unchanged. For example, a stored 007 stays "007" and is not turned into 7.
      ''' </summary>
      Public ReadOnly Property Number() As String
        Get
          Return GartaNiaDB.GetString(_Number)
        End Get
      End Property

      ''' <summary>
      ''' A document that has not been published may leave this column empty. What Date that becomes
      ''' depends on GetDateTime, which matters because of the Date.MinValue ambiguity noted at
      ''' Created.
      ''' </summary>
      Public ReadOnly Property Published() As Date
        Get
          Return GartaNiaDB.GetDateTime(_Published)
        End Get
      End Property

      Public ReadOnly Property PublishedBy() As Integer
        Get
          Return GartaNiaDB.GetInteger(_PublishedBy)
        End Get
      End Property

      Public ReadOnly Property PublishedBy_Name() As String
        Get
          Return GartaNiaDB.GetString(_PublishedBy_Name)
        End Get
      End Property

      Public ReadOnly Property Properties_LastEdited() As Date
        Get
          Return GartaNiaDB.GetDateTime(_Properties_LastEdited)
        End Get
      End Property

      Public ReadOnly Property Properties_LastEditedBy() As Integer
        Get
          Return GartaNiaDB.GetInteger(_Properties_LastEditedBy)
        End Get
      End Property

      Public ReadOnly Property Properties_LastEditedBy_Name() As String
        Get
          Return GartaNiaDB.GetString(_Properties_LastEditedBy_Name)
        End Get
      End Property

      ''' <summary>
      ''' Link is text and LinkType, below, is an Integer from a separate column. The wrapper does
      ''' not check that the two are consistent with each other.
      ''' </summary>
      Public ReadOnly Property Link() As String
        Get
          Return GartaNiaDB.GetString(_Link)
        End Get
      End Property

      Public ReadOnly Property LinkType() As Integer
        Get
          Return GartaNiaDB.GetInteger(_LinkType)
        End Get
      End Property

      Public ReadOnly Property MailListId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_MailListId)
        End Get
      End Property

      Public ReadOnly Property MajorVersion() As Integer
        Get
          Return GartaNiaDB.GetInteger(_MajorVersion)
        End Get
      End Property

      Public ReadOnly Property MinorVersion() As Integer
        Get
          Return GartaNiaDB.GetInteger(_MinorVersion)
        End Get
      End Property

      Public ReadOnly Property LetterMailingListId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_LetterMailingListId)
        End Get
      End Property

      Public ReadOnly Property Description() As String
        Get
          Return GartaNiaDB.GetString(_Description)
        End Get
      End Property

      Public ReadOnly Property PathToPdf() As String
        Get
          Return GartaNiaDB.GetString(_PathToPdf)
        End Get
      End Property

      Public ReadOnly Property PathToPdfA() As String
        Get
          Return GartaNiaDB.GetString(_PathToPdfA)
        End Get
      End Property

      Public ReadOnly Property Path() As String
        Get
          Return GartaNiaDB.GetString(_Path)
        End Get
      End Property

      Public ReadOnly Property OutlookItemKind() As Integer
        Get
          Return GartaNiaDB.GetInteger(_OutlookItemKind)
        End Get
      End Property

      Public ReadOnly Property PermissionRootRecordId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_PermissionRootRecordId)
        End Get
      End Property

      ''' <summary>
      ''' Converts the stored integer to the TableId enum from GartaNia.Fundamentals.Enums, which is
      ''' why that namespace is imported.
      ''' </summary>
      Public ReadOnly Property PermissionRootTableId() As TableId
        Get
          ' CType from Integer to an enum does no range check. A column value with no matching
          ' TableId member, say 999, still comes back as TableId 999 and raises no error, so code
          ' that branches on this value needs a default case.
          Return CType(GartaNiaDB.GetInteger(_PermissionRootTableId), TableId)
        End Get
      End Property

      Public ReadOnly Property PermissionsDisconnected() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_PermissionsDisconnected)
        End Get
      End Property

      ''' <summary>
      ''' Read as plain text. Nothing here changes or checks the token.
      ''' </summary>
      Public ReadOnly Property WebEditedDocumentToken() As String
        Get
          Return GartaNiaDB.GetString(_WebEditedDocumentToken)
        End Get
      End Property

      ''' <summary>
      ''' Reflects what the query returned for the current row at the time it ran, not a live check.
      ''' Reading it again later gives the same answer only while the reader stays on that row.
      ''' </summary>
      Public ReadOnly Property DocumentIsBeingEditedNow() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_DocumentIsBeingEditedNow)
        End Get
      End Property
    End Class

    ''' <summary>
    ''' Typed reader over rows returned when documents are loaded by web comment attachment id. It
    ''' resolves 48 columns. Compared with the web-client checkout reader, it adds CustomData,
    ''' ActiveVersionCreated, PathToThumbnail, PathToPreview and ImageSize, and has no web-edit
    ''' columns. The same rule applies: each property reads whatever row the reader is on at the
    ''' moment of the call.
    ''' </summary>
    Private Class DocumentLoadByWebCommentAttachmentId
      Inherits Provider.StoredProcedureWrapperBase

      ''' <summary>
      ''' Hands the reader to the base wrapper. As in the other wrappers, advancing rows is left to
      ''' the caller.
      ''' </summary>
      Public Sub New(ByVal dataReader As Microsoft.Data.SqlClient.SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      ''' <summary>
      ''' Column positions, one per column, all 0 until GetOrdinal runs. A property read before then
      ''' would look at the first column of the row.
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
      Private _CustomData As Integer
      Private _Created As Integer
      Private _CreatedBy As Integer
      Private _CreatedBy_Name As Integer
      Private _LastEdited As Integer
      Private _LastEditedBy As Integer
      Private _LastEditedBy_Name As Integer
      Private _Type As Integer
      Private _TemplateId As Integer
      Private _Summary As Integer
      Private _Number As Integer
      Private _Published As Integer
      Private _PublishedBy As Integer
      Private _PublishedBy_Name As Integer
      Private _Properties_LastEdited As Integer
      Private _Properties_LastEditedBy As Integer
      Private _Properties_LastEditedBy_Name As Integer
      Private _Link As Integer
      Private _LinkType As Integer
      Private _MailListId As Integer
      Private _MajorVersion As Integer
      Private _MinorVersion As Integer
      Private _ActiveVersionCreated As Integer
      Private _LetterMailingListId As Integer
      Private _Description As Integer
      Private _Path As Integer
      Private _PathToThumbnail As Integer
      Private _PathToPreview As Integer
      Private _PathToPdf As Integer
      Private _PathToPdfA As Integer
      Private _OutlookItemKind As Integer
      Private _PermissionRootRecordId As Integer
      Private _PermissionRootTableId As Integer
      Private _PermissionsDisconnected As Integer
      Private _ImageSize As Integer

      ''' <summary>
      ''' Resolves all 48 column names by position. Any name the result set lacks makes the reader's
      ''' GetOrdinal throw, so the query behind this wrapper must return each of them, in any order.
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
        ' CustomData is looked up between DocumentTypeId and Created. Its position, like all
        ' others, is independent of where it sits in this list.
        _CustomData = GartaNiaDB.SQLDataReader.GetOrdinal("CustomData")
        _Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
        _CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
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
        _Properties_LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("Properties_LastEdited")
        _Properties_LastEditedBy = GartaNiaDB.SQLDataReader.GetOrdinal("Properties_LastEditedBy")
        _Properties_LastEditedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("Properties_LastEditedBy_Name")
        _Link = GartaNiaDB.SQLDataReader.GetOrdinal("Link")
        _LinkType = GartaNiaDB.SQLDataReader.GetOrdinal("LinkType")
        _MailListId = GartaNiaDB.SQLDataReader.GetOrdinal("MailListId")
        _MajorVersion = GartaNiaDB.SQLDataReader.GetOrdinal("MajorVersion")
        _MinorVersion = GartaNiaDB.SQLDataReader.GetOrdinal("MinorVersion")
        ' ActiveVersionCreated has its own position. It is read as a Date, separately from
        ' MajorVersion and MinorVersion.
        _ActiveVersionCreated = GartaNiaDB.SQLDataReader.GetOrdinal("ActiveVersionCreated")
        _LetterMailingListId = GartaNiaDB.SQLDataReader.GetOrdinal("LetterMailingListId")
        _Description = GartaNiaDB.SQLDataReader.GetOrdinal("Description")
        _PathToThumbnail = GartaNiaDB.SQLDataReader.GetOrdinal("PathToThumbnail")
        _PathToPreview = GartaNiaDB.SQLDataReader.GetOrdinal("PathToPreview")
        _PathToPdf = GartaNiaDB.SQLDataReader.GetOrdinal("PathToPdf")
        _PathToPdfA = GartaNiaDB.SQLDataReader.GetOrdinal("PathToPdfA")
        _Path = GartaNiaDB.SQLDataReader.GetOrdinal("Path")
        _OutlookItemKind = GartaNiaDB.SQLDataReader.GetOrdinal("OutlookItemKind")
        _PermissionRootRecordId = GartaNiaDB.SQLDataReader.GetOrdinal("PermissionRootRecordId")
        _PermissionRootTableId = GartaNiaDB.SQLDataReader.GetOrdinal("PermissionRootTableId")
        _PermissionsDisconnected = GartaNiaDB.SQLDataReader.GetOrdinal("PermissionsDisconnected")
        ' ImageSize is the last lookup. If the query omits it, every earlier lookup has already
        ' run, but GetOrdinal still throws and the wrapper cannot be used.
        _ImageSize = GartaNiaDB.SQLDataReader.GetOrdinal("ImageSize")
      End Sub

      Public ReadOnly Property DocumentId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_DocumentId)
        End Get
      End Property

      Public ReadOnly Property RefNodeId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_RefNodeId)
        End Get
      End Property

      Public ReadOnly Property NodeType() As Integer
        Get
          Return GartaNiaDB.GetInteger(_NodeType)
        End Get
      End Property

      Public ReadOnly Property FileId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_FileId)
        End Get
      End Property

      Public ReadOnly Property Title() As String
        Get
          Return GartaNiaDB.GetString(_Title)
        End Get
      End Property

      Public ReadOnly Property GUID() As String
        Get
          ' Converts through Item and ToString rather than GetString, so Guid values become text
          ' and NULL becomes an empty string, the same as in the checkout reader.
          Return GartaNiaDB.SQLDataReader.Item(_GUID).ToString
        End Get
      End Property

      Public ReadOnly Property CheckOutPath() As String
        Get
          Return GartaNiaDB.GetString(_CheckOutPath)
        End Get
      End Property

      Public ReadOnly Property CheckOutTo() As Integer
        Get
          Return GartaNiaDB.GetInteger(_CheckOutTo)
        End Get
      End Property

      Public ReadOnly Property DocumentStoreId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_DocumentStoreId)
        End Get
      End Property

      Public ReadOnly Property Deleted() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_Deleted)
        End Get
      End Property

      Public ReadOnly Property Name() As String
        Get
          Return GartaNiaDB.GetString(_Name)
        End Get
      End Property

      Public ReadOnly Property Extension() As String
        Get
          Return GartaNiaDB.GetString(_Extension)
        End Get
      End Property

      Public ReadOnly Property DocumentTypeId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_DocumentTypeId)
        End Get
      End Property

      ''' <summary>
      ''' Read as text through GetString. This wrapper does not interpret or check the format of the
      ''' content.
      ''' </summary>
      Public ReadOnly Property CustomData() As String
        Get
          Return GartaNiaDB.GetString(_CustomData)
        End Get
      End Property

      Public ReadOnly Property Created() As Date
        Get
          Return GartaNiaDB.GetDateTime(_Created)
        End Get
      End Property

      Public ReadOnly Property CreatedBy() As Integer
        Get
          Return GartaNiaDB.GetInteger(_CreatedBy)
        End Get
      End Property

      Public ReadOnly Property CreatedBy_Name() As String
        Get
          Return GartaNiaDB.GetString(_CreatedBy_Name)
        End Get
      End Property

      Public ReadOnly Property LastEdited() As Date
        Get
          Return GartaNiaDB.GetDateTime(_LastEdited)
        End Get
      End Property

      Public ReadOnly Property LastEditedBy() As Integer
        Get
          Return GartaNiaDB.GetInteger(_LastEditedBy)
        End Get
      End Property

      Public ReadOnly Property LastEditedBy_Name() As String
        Get
          Return GartaNiaDB.GetString(_LastEditedBy_Name)
        End Get
      End Property

      Public ReadOnly Property Type() As Integer
        Get
          Return GartaNiaDB.GetInteger(_Type)
        End Get
      End Property

      Public ReadOnly Property TemplateId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_TemplateId)
        End Get
      End Property

      Public ReadOnly Property Summary() As String
        Get
          Return GartaNiaDB.GetString(_Summary)
        End Get
      End Property

      Public ReadOnly Property Number() As String
        Get
          Return GartaNiaDB.GetString(_Number)
        End Get
      End Property

      Public ReadOnly Property Published() As Date
        Get
          Return GartaNiaDB.GetDateTime(_Published)
        End Get
      End Property

      Public ReadOnly Property PublishedBy() As Integer
        Get
          Return GartaNiaDB.GetInteger(_PublishedBy)
        End Get
      End Property

      Public ReadOnly Property PublishedBy_Name() As String
        Get
          Return GartaNiaDB.GetString(_PublishedBy_Name)
        End Get
      End Property

      Public ReadOnly Property Properties_LastEdited() As Date
        Get
          Return GartaNiaDB.GetDateTime(_Properties_LastEdited)
        End Get
      End Property

      Public ReadOnly Property Properties_LastEditedBy() As Integer
        Get
          Return GartaNiaDB.GetInteger(_Properties_LastEditedBy)
        End Get
      End Property

      Public ReadOnly Property Properties_LastEditedBy_Name() As String
        Get
          Return GartaNiaDB.GetString(_Properties_LastEditedBy_Name)
        End Get
      End Property

      Public ReadOnly Property Link() As String
        Get
          Return GartaNiaDB.GetString(_Link)
        End Get
      End Property

      Public ReadOnly Property LinkType() As Integer
        Get
          Return GartaNiaDB.GetInteger(_LinkType)
        End Get
      End Property

      Public ReadOnly Property MailListId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_MailListId)
        End Get
      End Property

      Public ReadOnly Property MajorVersion() As Integer
        Get
          Return GartaNiaDB.GetInteger(_MajorVersion)
        End Get
      End Property

      ''' <summary>
      ''' Declared between MajorVersion and MinorVersion while its lookup comes after both. Only the
      ''' stored position matters, so property order has no effect on the value.
      ''' </summary>
      Public ReadOnly Property ActiveVersionCreated() As Date
        Get
          Return GartaNiaDB.GetDateTime(_ActiveVersionCreated)
        End Get
      End Property

      Public ReadOnly Property MinorVersion() As Integer
        Get
          Return GartaNiaDB.GetInteger(_MinorVersion)
        End Get
      End Property

      Public ReadOnly Property LetterMailingListId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_LetterMailingListId)
        End Get
      End Property

      Public ReadOnly Property Description() As String
        Get
          Return GartaNiaDB.GetString(_Description)
        End Get
      End Property

      ''' <summary>
      ''' PathToPreview and PathToThumbnail, just below, are separate text columns. Each is returned
      ''' as stored, with no check that the path exists.
      ''' </summary>
      Public ReadOnly Property PathToPreview() As String
        Get
          Return GartaNiaDB.GetString(_PathToPreview)
        End Get
      End Property

      Public ReadOnly Property PathToThumbnail() As String
        Get
          Return GartaNiaDB.GetString(_PathToThumbnail)
        End Get
      End Property

      Public ReadOnly Property PathToPdf() As String
        Get
          Return GartaNiaDB.GetString(_PathToPdf)
        End Get
      End Property

      Public ReadOnly Property PathToPdfA() As String
        Get
          Return GartaNiaDB.GetString(_PathToPdfA)
        End Get
      End Property

      Public ReadOnly Property Path() As String
        Get
          Return GartaNiaDB.GetString(_Path)
        End Get
      End Property

      Public ReadOnly Property OutlookItemKind() As Integer
        Get
          Return GartaNiaDB.GetInteger(_OutlookItemKind)
        End Get
      End Property

      Public ReadOnly Property PermissionRootRecordId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_PermissionRootRecordId)
        End Get
      End Property

      ''' <summary>
      ''' Does the same unchecked Integer-to-TableId conversion as the checkout reader. Any integer
      ''' in the column passes through as an enum value, whether or not TableId has a member for it.
      ''' </summary>
      Public ReadOnly Property PermissionRootTableId() As TableId
        Get
          Return CType(GartaNiaDB.GetInteger(_PermissionRootTableId), TableId)
        End Get
      End Property

      Public ReadOnly Property PermissionsDisconnected() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_PermissionsDisconnected)
        End Get
      End Property

      ''' <summary>
      ''' ImageSize is returned as a String, not a number. Any parsing of its contents is up to the
      ''' caller, and nothing here validates its form.
      ''' </summary>
      Public ReadOnly Property ImageSize() As String
        Get
          Return GartaNiaDB.GetString(_ImageSize)
        End Get
      End Property
    End Class

    Partial Private Class Document_LoadDocumentListByDocumentIds
      Inherits Provider.StoredProcedureWrapperBase

      ''' <summary>
      ''' Passes the reader to the base wrapper. GetOrdinal, declared just below, must have filled
      ''' the positions before any property is read.
      ''' </summary>
      Public Sub New(ByVal dataReader As Microsoft.Data.SqlClient.SqlDataReader)
        MyBase.New(dataReader)
      End Sub


      ''' <summary>
      ''' Appears before the field declarations it assigns, which VB allows because member order
      ''' inside a class has no effect. It resolves 49 column names, so the query must return every
      ''' one of them, including FileStatus, Status and the three ActiveVersion columns, or this
      ''' call throws before any row is read.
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
        _CustomData = GartaNiaDB.SQLDataReader.GetOrdinal("CustomData")
        _Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
        _CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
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
        _Properties_LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("Properties_LastEdited")
        _Properties_LastEditedBy = GartaNiaDB.SQLDataReader.GetOrdinal("Properties_LastEditedBy")
        _Properties_LastEditedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("Properties_LastEditedBy_Name")
        _Link = GartaNiaDB.SQLDataReader.GetOrdinal("Link")
        _LinkType = GartaNiaDB.SQLDataReader.GetOrdinal("LinkType")
        _MailListId = GartaNiaDB.SQLDataReader.GetOrdinal("MailListId")
        ' FileStatus is resolved between MailListId and MajorVersion. This is one of the columns
        ' the checkout and attachment readers never look up.
        _FileStatus = GartaNiaDB.SQLDataReader.GetOrdinal("FileStatus")
        _MajorVersion = GartaNiaDB.SQLDataReader.GetOrdinal("MajorVersion")
        _MinorVersion = GartaNiaDB.SQLDataReader.GetOrdinal("MinorVersion")
        _LetterMailingListId = GartaNiaDB.SQLDataReader.GetOrdinal("LetterMailingListId")
        _Description = GartaNiaDB.SQLDataReader.GetOrdinal("Description")
        _PathToThumbnail = GartaNiaDB.SQLDataReader.GetOrdinal("PathToThumbnail")
        _PathToPreview = GartaNiaDB.SQLDataReader.GetOrdinal("PathToPreview")
        _PathToPdf = GartaNiaDB.SQLDataReader.GetOrdinal("PathToPdf")
        _PathToPdfA = GartaNiaDB.SQLDataReader.GetOrdinal("PathToPdfA")
        _Path = GartaNiaDB.SQLDataReader.GetOrdinal("Path")
        _OutlookItemKind = GartaNiaDB.SQLDataReader.GetOrdinal("OutlookItemKind")
        ' The three ActiveVersion lookups each need their own column in the result set. A query
        ' that leaves out any of them fails here rather than returning a default.
        _ActiveVersionTeaserImageDocumentId = GartaNiaDB.SQLDataReader.GetOrdinal("ActiveVersionTeaserImageDocumentId")
        _ActiveVersionTeaserImageSize = GartaNiaDB.SQLDataReader.GetOrdinal("ActiveVersionTeaserImageSize")
        _ActiveVersionWebCommentText = GartaNiaDB.SQLDataReader.GetOrdinal("ActiveVersionWebCommentText")
        _ImageSize = GartaNiaDB.SQLDataReader.GetOrdinal("ImageSize")
        ' Status is the last lookup. Together with FileStatus, the result set needs two separately
        ' named status columns.
        _Status = GartaNiaDB.SQLDataReader.GetOrdinal("Status")
      End Sub

      ''' <summary>
      ''' Column positions declared after GetOrdinal, which fills them. All are 0 until that
      ''' happens.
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
      Private _CustomData As Integer
      Private _Created As Integer
      Private _CreatedBy As Integer
      Private _CreatedBy_Name As Integer
      Private _LastEdited As Integer
      Private _LastEditedBy As Integer
      Private _LastEditedBy_Name As Integer
      Private _Type As Integer
      Private _TemplateId As Integer
      Private _Summary As Integer
      Private _Number As Integer
      Private _Published As Integer
      Private _PublishedBy As Integer
      Private _PublishedBy_Name As Integer
      Private _Properties_LastEdited As Integer
      Private _Properties_LastEditedBy As Integer
      Private _Properties_LastEditedBy_Name As Integer
      Private _Link As Integer
      Private _LinkType As Integer
      Private _MailListId As Integer
      Private _FileStatus As Integer
      Private _MajorVersion As Integer
      Private _MinorVersion As Integer
      Private _LetterMailingListId As Integer
      Private _Description As Integer
      Private _Path As Integer
      Private _PathToThumbnail As Integer
      Private _PathToPreview As Integer
      Private _PathToPdf As Integer
      Private _PathToPdfA As Integer
      Private _OutlookItemKind As Integer
      Private _ActiveVersionTeaserImageDocumentId As Integer
      Private _ActiveVersionTeaserImageSize As Integer
      Private _ActiveVersionWebCommentText As Integer
      Private _ImageSize As Integer
      Private _Status As Integer

      ''' <summary>
      ''' Reads the Integer at the resolved position of the current row. The value changes as soon
      ''' as the reader moves to the next document in the list.
      ''' </summary>
      Public ReadOnly Property DocumentId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_DocumentId)
        End Get
      End Property

      Public ReadOnly Property RefNodeId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_RefNodeId)
        End Get
      End Property

      Public ReadOnly Property NodeType() As Integer
        Get
          Return GartaNiaDB.GetInteger(_NodeType)
        End Get
      End Property

      Public ReadOnly Property FileId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_FileId)
        End Get
      End Property

      Public ReadOnly Property Title() As String
        Get
          Return GartaNiaDB.GetString(_Title)
        End Get
      End Property

      Public ReadOnly Property GUID() As String
        Get
          ' Converts through Item and ToString like the other GUID properties. A Guid yields its
          ' hyphenated text form, and NULL yields an empty string.
          Return GartaNiaDB.SQLDataReader.Item(_GUID).ToString
        End Get
      End Property

      Public ReadOnly Property CheckOutPath() As String
        Get
          Return GartaNiaDB.GetString(_CheckOutPath)
        End Get
      End Property

      Public ReadOnly Property CheckOutTo() As Integer
        Get
          Return GartaNiaDB.GetInteger(_CheckOutTo)
        End Get
      End Property

      Public ReadOnly Property DocumentStoreId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_DocumentStoreId)
        End Get
      End Property

      ''' <summary>
      ''' Passes on the row's deleted flag without filtering. A list loaded by ids can therefore
      ''' include rows flagged as deleted, and callers must check this value.
      ''' </summary>
      Public ReadOnly Property Deleted() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_Deleted)
        End Get
      End Property

    End Class

    Partial Private Class Document_LoadDocumentListWebPartDocumentsByParent
      Inherits Provider.StoredProcedureWrapperBase

      ''' <summary>
      ''' Reads the flag at the _Viewed position through GetBoolean, freshly for each call. That
      ''' position has to be resolved before the first read for the right column to be used.
      ''' </summary>
      Public ReadOnly Property Viewed() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_Viewed)
        End Get
      End Property

      ''' <summary>
      ''' Locked is the row's own lock flag. ParentFileIsLocked, below, is a separate column, and
      ''' neither property combines the two, so a caller wanting "is anything locked" must test
      ''' both.
      ''' </summary>
      Public ReadOnly Property Locked() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_Locked)
        End Get
      End Property

      ''' <summary>
      ''' HasAttachment is read from its own Boolean column as returned by the query. It is not
      ''' worked out here by looking for attachment rows.
      ''' </summary>
      Public ReadOnly Property HasAttachment() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_HasAttachment)
        End Get
      End Property

      ''' <summary>
      ''' Reports the lock state of the parent file from a separate column. A row can show the
      ''' parent as locked while Locked is False, and the reverse is also possible.
      ''' </summary>
      Public ReadOnly Property ParentFileIsLocked() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_ParentFileIsLocked)
        End Get
      End Property

    End Class

#End Region

  End Class
End Namespace

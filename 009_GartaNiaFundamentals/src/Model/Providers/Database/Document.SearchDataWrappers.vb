' Wraps the result sets of several document stored procedures so the enclosing Document provider
' can read rows through named, typed properties instead of raw column positions. Each wrapper is a
' private nested class derived from Provider.StoredProcedureWrapperBase. A constructor passes the
' SqlDataReader to the base. The GetOrdinal override turns column names into positions kept in
' Int32 fields, and the read-only properties pass those positions to GartaNiaDB helpers that
' return a typed value. A position is only meaningful for the column layout it was resolved
' against, so the ordinals and the getters both go through GartaNiaDB.SQLDataReader. Because the
' classes are Private, only code inside Document, in any of its partial parts, can use them.
Imports System.IO
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.Entities.Interfaces

Namespace Model.Providers.Database
Partial Public Class Document
    Inherits GartaNia.Fundamentals.Model.Providers.Document


#Region "StoredProcedures"
    Partial Private Class Document_LoadAllMarkedOfflineInFile
        Inherits Provider.StoredProcedureWrapperBase

        ''' <summary>
        ''' Resolves each column of the offline-documents result to its zero-based position so the
        ''' getters below can read by index. SqlDataReader.GetOrdinal throws
        ''' IndexOutOfRangeException when a name is absent, so renaming or dropping any of these
        ''' columns in the stored procedure fails here rather than in a getter. The order of columns
        ''' in the procedure does not matter. For example, if DocumentId comes first and Title
        ''' fifth, _DocumentId is 0 and _Title is 4.
        ''' </summary>
        Protected Overrides Sub GetOrdinal()
            ' The statements can run in any order, because each one writes only its own position
            ' field. What matters is that all of them finish before a getter below reads its
            ' field.
            _DocumentId = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentId")
            _RefNodeId = GartaNiaDB.SQLDataReader.GetOrdinal("RefNodeId")
            _NodeType = GartaNiaDB.SQLDataReader.GetOrdinal("NodeType")
            _FileId = GartaNiaDB.SQLDataReader.GetOrdinal("FileId")
            _Title = GartaNiaDB.SQLDataReader.GetOrdinal("Title")
            _CheckOutPath = GartaNiaDB.SQLDataReader.GetOrdinal("CheckOutPath")
            _CheckOutTo = GartaNiaDB.SQLDataReader.GetOrdinal("CheckOutTo")
            _DocumentStoreId = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentStoreId")
            _Deleted = GartaNiaDB.SQLDataReader.GetOrdinal("Deleted")
            _Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
            _LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("LastEdited")
            _Status = GartaNiaDB.SQLDataReader.GetOrdinal("Status")
            _Number = GartaNiaDB.SQLDataReader.GetOrdinal("Number")
            _Extension = GartaNiaDB.SQLDataReader.GetOrdinal("Extension")
            _IsOffline = GartaNiaDB.SQLDataReader.GetOrdinal("IsOffline")
            _DocumentVersionId = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentVersionId")
            _MajorVersion = GartaNiaDB.SQLDataReader.GetOrdinal("MajorVersion")
            _MinorVersion = GartaNiaDB.SQLDataReader.GetOrdinal("MinorVersion")
            _Active = GartaNiaDB.SQLDataReader.GetOrdinal("Active")
            _ActiveDraft = GartaNiaDB.SQLDataReader.GetOrdinal("ActiveDraft")
            _Path = GartaNiaDB.SQLDataReader.GetOrdinal("Path")
            ' FullOffline and IsOffline are separate columns, so both names must be in the result;
            ' this wrapper reads one through GetInteger and the other through GetString.
            _FullOffline = GartaNiaDB.SQLDataReader.GetOrdinal("FullOffline")
            _ReadOnlyExtension = GartaNiaDB.SQLDataReader.GetOrdinal("ReadOnlyExtension")
            ' This result is looked up only by the v-prefixed creation columns; no unprefixed
            ' Created or CreatedBy name is resolved here, unlike DocumentLoadByIdWithSearchData.
            _vCreated = GartaNiaDB.SQLDataReader.GetOrdinal("vCreated")
            _vCreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("vCreatedBy")
            _Type = GartaNiaDB.SQLDataReader.GetOrdinal("Type")
            _Link = GartaNiaDB.SQLDataReader.GetOrdinal("Link")
            _LinkType = GartaNiaDB.SQLDataReader.GetOrdinal("LinkType")
            _IsLetterMergeSourceShortCut = GartaNiaDB.SQLDataReader.GetOrdinal("IsLetterMergeSourceShortCut")
            ' The permission root is identified by two columns, a record id and a table id, and
            ' both are later read as Int32, so the procedure has to return both names.
            _PermissionRootRecordId = GartaNiaDB.SQLDataReader.GetOrdinal("PermissionRootRecordId")
            _PermissionRootTableId = GartaNiaDB.SQLDataReader.GetOrdinal("PermissionRootTableId")
            ' Locked and ParentFileIsLocked are distinct columns with their own positions, and
            ' each is read by its own Boolean getter.
            _Locked = GartaNiaDB.SQLDataReader.GetOrdinal("Locked")
            ' This is the last lookup. If a name earlier in the list is missing, the exception
            ' stops the method at that statement, and this and every later field keep their
            ' previous values.
            _ParentFileIsLocked = GartaNiaDB.SQLDataReader.GetOrdinal("ParentFileIsLocked")
        End Sub

        ''' <summary>
        ''' Each getter passes its stored ordinal to a GartaNiaDB helper rather than holding a value
        ''' of its own.
        ''' </summary>
        Public Overloads ReadOnly Property DocumentId() As Int32
            Get
                ' Nothing is cached in the wrapper. Each call goes to GartaNiaDB.GetInteger again
                ' with the stored position, so two calls on different rows can return different
                ' values.
                Return GartaNiaDB.GetInteger(_DocumentId)
            End Get
        End Property

        Public Overloads ReadOnly Property RefNodeId() As Int32
            Get
                ' RefNodeId and NodeType are read as two plain integers; the wrapper neither
                ' combines them nor checks one against the other.
                Return GartaNiaDB.GetInteger(_RefNodeId)
            End Get
        End Property

        Public Overloads ReadOnly Property NodeType() As Int32
            Get
                Return GartaNiaDB.GetInteger(_NodeType)
            End Get
        End Property

        Public Overloads ReadOnly Property FileId() As Int32
            Get
                Return GartaNiaDB.GetInteger(_FileId)
            End Get
        End Property

        Public Overloads ReadOnly Property Title() As String
            Get
                ' Title and Name are separate columns, each read through GetString with its own
                ' position.
                Return GartaNiaDB.GetString(_Title)
            End Get
        End Property

        Public Overloads ReadOnly Property CheckOutPath() As String
            Get
                Return GartaNiaDB.GetString(_CheckOutPath)
            End Get
        End Property

        ''' <summary>
        ''' CheckOutTo is read as an Int32 while CheckOutPath beside it is text, so the two
        ''' check-out columns go through different helpers.
        ''' </summary>
        Public Overloads ReadOnly Property CheckOutTo() As Int32
            Get
                Return GartaNiaDB.GetInteger(_CheckOutTo)
            End Get
        End Property

        Public Overloads ReadOnly Property DocumentStoreId() As Int32
            Get
                Return GartaNiaDB.GetInteger(_DocumentStoreId)
            End Get
        End Property

        Public Overloads ReadOnly Property Deleted() As Boolean
            Get
                ' Deleted is one of seven flags this wrapper reads through GetBoolean, together
                ' with Active, ActiveDraft, ReadOnlyExtension, IsLetterMergeSourceShortCut, Locked
                ' and ParentFileIsLocked.
                Return GartaNiaDB.GetBoolean(_Deleted)
            End Get
        End Property

        Public Overloads ReadOnly Property Name() As String
            Get
                Return GartaNiaDB.GetString(_Name)
            End Get
        End Property

        ''' <summary>
        ''' The return type is the non-nullable Date, so the caller always receives an ordinary Date
        ''' value from this getter and cannot test it for a missing value.
        ''' </summary>
        Public Overloads ReadOnly Property LastEdited() As Date
            Get
                Return GartaNiaDB.GetDateTime(_LastEdited)
            End Get
        End Property

        Public Overloads ReadOnly Property Status() As Int32
            Get
                Return GartaNiaDB.GetInteger(_Status)
            End Get
        End Property

        ''' <summary>
        ''' Number is typed String here and in the other wrappers, so any numeric parsing or
        ''' comparison is left to the caller.
        ''' </summary>
        Public Overloads ReadOnly Property Number() As String
            Get
                Return GartaNiaDB.GetString(_Number)
            End Get
        End Property

        Public Overloads ReadOnly Property Extension() As String
            Get
                Return GartaNiaDB.GetString(_Extension)
            End Get
        End Property

        ''' <summary>
        ''' IsOffline is exposed as String in this result, while DocumentLoadByIdWithSearchData
        ''' exposes its IsOffline column as Int32. Code that handles both wrappers has to convert
        ''' one to the other.
        ''' </summary>
        Public Overloads ReadOnly Property IsOffline() As String
            Get
                Return GartaNiaDB.GetString(_IsOffline)
            End Get
        End Property

        ''' <summary>
        ''' DocumentVersionId is a column of its own next to DocumentId, so one row carries both the
        ''' document id and its version id.
        ''' </summary>
        Public Overloads ReadOnly Property DocumentVersionId() As Int32
            Get
                Return GartaNiaDB.GetInteger(_DocumentVersionId)
            End Get
        End Property

        ''' <summary>
        ''' MajorVersion and MinorVersion come back as two separate integers. For a version shown as
        ''' 2.5, this getter gives 2 and MinorVersion gives 5, and the wrapper never combines them.
        ''' </summary>
        Public Overloads ReadOnly Property MajorVersion() As Int32
            Get
                Return GartaNiaDB.GetInteger(_MajorVersion)
            End Get
        End Property

        Public Overloads ReadOnly Property MinorVersion() As Int32
            Get
                Return GartaNiaDB.GetInteger(_MinorVersion)
            End Get
        End Property

        ''' <summary>
        ''' Active and ActiveDraft are separate flags with their own positions, so the wrapper
        ''' reports each one independently.
        ''' </summary>
        Public Overloads ReadOnly Property Active() As Boolean
            Get
                Return GartaNiaDB.GetBoolean(_Active)
            End Get
        End Property

        Public Overloads ReadOnly Property ActiveDraft() As Boolean
            Get
                Return GartaNiaDB.GetBoolean(_ActiveDraft)
            End Get
        End Property

        Public Overloads ReadOnly Property Path() As String
            Get
                Return GartaNiaDB.GetString(_Path)
            End Get
        End Property

        ''' <summary>
        ''' FullOffline comes back as an integer, not as a Boolean like Active, ActiveDraft and
        ''' Locked.
        ''' </summary>
        Public Overloads ReadOnly Property FullOffline() As Int32
            Get
                Return GartaNiaDB.GetInteger(_FullOffline)
            End Get
        End Property

        Public Overloads ReadOnly Property ReadOnlyExtension() As Boolean
            Get
                Return GartaNiaDB.GetBoolean(_ReadOnlyExtension)
            End Get
        End Property

        Public Overloads ReadOnly Property vCreated() As Date
            Get
                ' vCreated and LastEdited are the only two dates in this wrapper, and both go
                ' through GetDateTime.
                Return GartaNiaDB.GetDateTime(_vCreated)
            End Get
        End Property

        Public Overloads ReadOnly Property vCreatedBy() As Int32
            Get
                Return GartaNiaDB.GetInteger(_vCreatedBy)
            End Get
        End Property

        Public Overloads ReadOnly Property Type() As Int32
            Get
                ' Type comes back as a bare Int32; this wrapper does not map it to any
                ' enumeration.
                Return GartaNiaDB.GetInteger(_Type)
            End Get
        End Property

        Public Overloads ReadOnly Property Link() As String
            Get
                ' Link is text and LinkType beside it an integer; the wrapper reads them
                ' independently and does not check one against the other.
                Return GartaNiaDB.GetString(_Link)
            End Get
        End Property

        Public Overloads ReadOnly Property LinkType() As Int32
            Get
                Return GartaNiaDB.GetInteger(_LinkType)
            End Get
        End Property

        Public Overloads ReadOnly Property IsLetterMergeSourceShortCut() As Boolean
            Get
                Return GartaNiaDB.GetBoolean(_IsLetterMergeSourceShortCut)
            End Get
        End Property

        Public Overloads ReadOnly Property PermissionRootRecordId() As Int32
            Get
                ' The permission root ids are returned as plain Int32 values; the wrapper performs
                ' no permission check with them.
                Return GartaNiaDB.GetInteger(_PermissionRootRecordId)
            End Get
        End Property

        Public Overloads ReadOnly Property PermissionRootTableId() As Int32
            Get
                Return GartaNiaDB.GetInteger(_PermissionRootTableId)
            End Get
        End Property

        Public Overloads ReadOnly Property Locked() As Boolean
            Get
                Return GartaNiaDB.GetBoolean(_Locked)
            End Get
        End Property

        Public Overloads ReadOnly Property ParentFileIsLocked() As Boolean
            Get
                ' Like every getter in this class, it reads from the reader each time it is called
                ' instead of keeping a value.
                Return GartaNiaDB.GetBoolean(_ParentFileIsLocked)
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Wraps the single-column result of the search-data-by-id procedure.
    ''' </summary>
    Private Class Document_GetSearchDataById
        Inherits Provider.StoredProcedureWrapperBase
        Public Sub New(dataReader As Microsoft.Data.SqlClient.SqlDataReader)
            ' The reader goes straight to the base constructor; this class adds only the single
            ' position field for SearchData.
            MyBase.New(dataReader)
        End Sub
        ''' <summary>
        ''' Only SearchData is looked up, so a procedure returning more columns still works as long
        ''' as this one is present.
        ''' </summary>
        Protected Overrides Sub GetOrdinal()
            _SearchData = GartaNiaDB.SQLDataReader.GetOrdinal("SearchData")
        End Sub

        ''' <summary>
        ''' Holds the column position returned by GetOrdinal, not the data. The property below reads
        ''' the value through it.
        ''' </summary>
        Private _SearchData As Int32
        ''' <summary>
        ''' Until GetOrdinal assigns it, _SearchData keeps the Int32 default of 0, which points at
        ''' the first column; resolving the ordinal first matters whenever SearchData is not the
        ''' first column.
        ''' </summary>
        Public Overloads ReadOnly Property SearchData() As String
            Get
                Return GartaNiaDB.GetString(_SearchData)
            End Get
        End Property


    End Class

    ''' <summary>
    ''' Wraps the single-column result of the complete search-data-by-id procedure. It has the same
    ''' shape as Document_GetSearchDataById but is kept as its own wrapper.
    ''' </summary>
    Private Class Document_GetSearchDataCompleteById
        Inherits Provider.StoredProcedureWrapperBase
        ''' <summary>
        ''' As in Document_GetSearchDataById, the reader is passed to the base unchanged.
        ''' </summary>
        Public Sub New(dataReader As Microsoft.Data.SqlClient.SqlDataReader)
            MyBase.New(dataReader)
        End Sub
        Protected Overrides Sub GetOrdinal()
            ' The name is spelled "searchData" here and "SearchData" in
            ' Document_GetSearchDataById. GetOrdinal tries an exact match first and then a
            ' case-insensitive one, so either spelling finds the column.
            _SearchData = GartaNiaDB.SQLDataReader.GetOrdinal("searchData")
        End Sub

        ''' <summary>
        ''' This is a position, not data. It starts at 0 and gets its real index only when
        ''' GetOrdinal runs; if searchData is the only column, both values are 0.
        ''' </summary>
        Private _SearchData As Int32
        ''' <summary>
        ''' Each call reads the current row again through GetString, so two calls on the same row go
        ''' to the reader twice.
        ''' </summary>
        Public Overloads ReadOnly Property SearchData() As String
            Get
                Return GartaNiaDB.GetString(_SearchData)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Wraps the Word document result: the document and its version, the store it lives in, and who
    ''' last edited its properties.
    ''' </summary>
    Private Class Document_LoadWordDocument
        Inherits Provider.StoredProcedureWrapperBase
        Public Sub New(dataReader As Microsoft.Data.SqlClient.SqlDataReader)
            ' The reader is handed to the base; the eleven position fields below are filled only
            ' by GetOrdinal.
            MyBase.New(dataReader)
        End Sub
        ''' <summary>
        ''' Every column named here must be in the result set, or GetOrdinal throws before any row
        ''' is read. Lookup is by name, so reordering columns in the procedure is harmless.
        ''' </summary>
        Protected Overrides Sub GetOrdinal()

            ' Title is resolved first here while the other wrappers start with DocumentId. The
            ' order of statements has no effect on the positions found.
            _Title = GartaNiaDB.SQLDataReader.GetOrdinal("Title")
            _DocumentId = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentId")
            _DocumentVersionId = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentVersionId")
            ' DocumentVersionPath and DocumentStorePath are two separate path columns; each is
            ' returned as text and the wrapper does not join them.
            _DocumentVersionPath = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentVersionPath")
            _DocumentStorePath = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentStorePath")
            ' DocumentStoreAlias is a third store column next to DocumentStorePath, also read as
            ' text.
            _DocumentStoreAlias = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentStoreAlias")
            _Number = GartaNiaDB.SQLDataReader.GetOrdinal("Number")
            _ImageSize = GartaNiaDB.SQLDataReader.GetOrdinal("ImageSize")
            ' This wrapper looks up only the Properties_* last-edit columns; no plain LastEdited
            ' name is resolved here.
            _Properties_LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("Properties_LastEdited")
            _Properties_LastEditedBy = GartaNiaDB.SQLDataReader.GetOrdinal("Properties_LastEditedBy")
            ' The editor's name arrives as its own column next to the numeric
            ' Properties_LastEditedBy id, so no code here has to look the name up.
            _Properties_LastEditedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("Properties_LastEditedBy_Name")
        End Sub

        ''' <summary>
        ''' Position of Title, set by GetOrdinal. Each position field in this class is declared next
        ''' to the property that uses it.
        ''' </summary>
        Private _Title As Int32
        Public ReadOnly Property Title() As String
            Get
                Return GartaNiaDB.GetString(_Title)
            End Get
        End Property

        Private _DocumentId As Int32
        ''' <summary>
        ''' These properties lack the Overloads modifier that the other wrappers use; they are plain
        ''' read-only properties.
        ''' </summary>
        Public ReadOnly Property DocumentId() As Int32
            Get
                Return GartaNiaDB.GetInteger(_DocumentId)
            End Get
        End Property

        Private _DocumentVersionId As Int32
        Public ReadOnly Property DocumentVersionId() As Int32
            Get
                Return GartaNiaDB.GetInteger(_DocumentVersionId)
            End Get
        End Property

        Private _DocumentVersionPath As Int32
        Public ReadOnly Property DocumentVersionPath() As String
            Get
                ' Returned as GetString reads it; no combining with DocumentStorePath or the
                ' System.IO path helpers happens here.
                Return GartaNiaDB.GetString(_DocumentVersionPath)
            End Get
        End Property

        Private _DocumentStorePath As Int32
        Public ReadOnly Property DocumentStorePath() As String
            Get
                Return GartaNiaDB.GetString(_DocumentStorePath)
            End Get
        End Property

        Private _DocumentStoreAlias As Int32
        Public ReadOnly Property DocumentStoreAlias() As String
            Get
                Return GartaNiaDB.GetString(_DocumentStoreAlias)
            End Get
        End Property

        Private _Number As Int32
        Public ReadOnly Property Number() As String
            Get
                Return GartaNiaDB.GetString(_Number)
            End Get
        End Property
        Private _ImageSize As Int32
        ''' <summary>
        ''' ImageSize is read as text, not as a number, so any parsing of the size is up to the
        ''' caller.
        ''' </summary>
        Public ReadOnly Property ImageSize() As String
            Get
                Return GartaNiaDB.GetString(_ImageSize)
            End Get
        End Property

        Private _Properties_LastEdited As Int32
        ''' <summary>
        ''' Properties_LastEdited is a column of its own, distinct from the LastEdited column the
        ''' other wrappers read.
        ''' </summary>
        Public ReadOnly Property Properties_LastEdited() As DateTime
            Get
                Return GartaNiaDB.GetDateTime(_Properties_LastEdited)
            End Get
        End Property

        Private _Properties_LastEditedBy As Int32
        ''' <summary>
        ''' The editor id comes back as an Int32; the matching name is read separately by
        ''' Properties_LastEditedBy_Name.
        ''' </summary>
        Public ReadOnly Property Properties_LastEditedBy() As Int32
            Get
                Return GartaNiaDB.GetInteger(_Properties_LastEditedBy)
            End Get
        End Property

        Private _Properties_LastEditedBy_Name As Int32
        Public ReadOnly Property Properties_LastEditedBy_Name() As String
            Get
                Return GartaNiaDB.GetString(_Properties_LastEditedBy_Name)
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Wraps the result of loading one document by id. Besides the document fields, it carries
    ''' deletion details, publishing details and the lock state of the parent file.
    ''' </summary>
    Private Class DocumentLoadByIdWithSearchData
        Inherits Provider.StoredProcedureWrapperBase
        Public Sub New(dataReader As Microsoft.Data.SqlClient.SqlDataReader)
            ' The reader is passed to the base; the 45 position fields below are filled only by
            ' GetOrdinal.
            MyBase.New(dataReader)
        End Sub
        ''' <summary>
        ''' Any of these names missing from the result makes GetOrdinal throw
        ''' IndexOutOfRangeException. Extra columns in the result are ignored.
        ''' </summary>
        Protected Overrides Sub GetOrdinal()
            ' DocumentId is the first of 45 lookups. The first missing name throws and stops the
            ' method, so later fields keep their previous values, 0 on a new instance.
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
            ' CustomData is read as one String; this wrapper does not parse any structure inside
            ' it.
            _CustomData = GartaNiaDB.SQLDataReader.GetOrdinal("CustomData")
            ' Created, CreatedBy and CreatedBy_Name form a trio of a date, an id and a name, each
            ' in its own column and each needing its own position.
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
            ' Published, PublishedBy and PublishedBy_Name follow the same date, id and name
            ' pattern as the Created and LastEdited trios.
            _Published = GartaNiaDB.SQLDataReader.GetOrdinal("Published")
            _PublishedBy = GartaNiaDB.SQLDataReader.GetOrdinal("PublishedBy")
            _PublishedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("PublishedBy_Name")
            _Responsible = GartaNiaDB.SQLDataReader.GetOrdinal("Responsible")
            _Status = GartaNiaDB.SQLDataReader.GetOrdinal("Status")
            _IsOffline = GartaNiaDB.SQLDataReader.GetOrdinal("IsOffline")
            _ReadOnlyExtension = GartaNiaDB.SQLDataReader.GetOrdinal("ReadOnlyExtension")
            ' The four Deleted* columns are separate from the Deleted flag near the top of the
            ' list, so the result must carry all five names.
            _DeletedRefNodeId = GartaNiaDB.SQLDataReader.GetOrdinal("DeletedRefNodeId")
            _DeletedNodeType = GartaNiaDB.SQLDataReader.GetOrdinal("DeletedNodeType")
            _DeletedDate = GartaNiaDB.SQLDataReader.GetOrdinal("DeletedDate")
            _DeletedBy = GartaNiaDB.SQLDataReader.GetOrdinal("DeletedBy")
            ' This result has both LastEdited and Properties_LastEdited, so the two edit stamps
            ' come from different columns and have separate getters.
            _Properties_LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("Properties_LastEdited")
            _Properties_LastEditedBy = GartaNiaDB.SQLDataReader.GetOrdinal("Properties_LastEditedBy")
            _Properties_LastEditedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("Properties_LastEditedBy_Name")
            _Link = GartaNiaDB.SQLDataReader.GetOrdinal("Link")
            _LinkType = GartaNiaDB.SQLDataReader.GetOrdinal("LinkType")
            ' MailListId and FileStatus are resolved here and in
            ' Document_LoadAllOnlineDocumentsInFile, and this class reads both as Int32.
            _MailListId = GartaNiaDB.SQLDataReader.GetOrdinal("MailListId")
            _FileStatus = GartaNiaDB.SQLDataReader.GetOrdinal("FileStatus")
            _Description = GartaNiaDB.SQLDataReader.GetOrdinal("Description")
            _ParentFileIsLocked = GartaNiaDB.SQLDataReader.GetOrdinal("ParentFileIsLocked")
            ' DateTaken is the last lookup; it is the column whose getter uses
            ' GetDateTimeNullable.
            _DateTaken = GartaNiaDB.SQLDataReader.GetOrdinal("DateTaken")
        End Sub

        Private _DocumentId As Int32
        ''' <summary>
        ''' Reads through GartaNiaDB with the position above and keeps no copy of the value, so the
        ''' result follows the reader's current row.
        ''' </summary>
        Public Overloads ReadOnly Property DocumentId() As Int32
            Get
                Return GartaNiaDB.GetInteger(_DocumentId)
            End Get
        End Property

        Private _RefNodeId As Int32
        Public Overloads ReadOnly Property RefNodeId() As Int32
            Get
                Return GartaNiaDB.GetInteger(_RefNodeId)
            End Get
        End Property

        Private _NodeType As Int32
        Public Overloads ReadOnly Property NodeType() As Int32
            Get
                Return GartaNiaDB.GetInteger(_NodeType)
            End Get
        End Property

        Private _FileId As Int32
        Public Overloads ReadOnly Property FileId() As Int32
            Get
                Return GartaNiaDB.GetInteger(_FileId)
            End Get
        End Property

        Private _Title As Int32
        Public Overloads ReadOnly Property Title() As String
            Get
                Return GartaNiaDB.GetString(_Title)
            End Get
        End Property

        Private _GUID As Int32
        Public Overloads ReadOnly Property GUID() As String
            Get
                ' GUID is read through the reader's indexer and converted with ToString instead of
                ' going through a typed helper. The value is therefore turned into text whatever
                ' its database type. A uniqueidentifier gives the 36-character hyphenated form (32
                ' hex digits plus 4 hyphens), and a NULL arrives as DBNull, whose ToString is
                ' String.Empty rather than Nothing.
                Return GartaNiaDB.SQLDataReader(_GUID).ToString()
            End Get
        End Property

        Private _CheckOutPath As Int32
        Public Overloads ReadOnly Property CheckOutPath() As String
            Get
                Return GartaNiaDB.GetString(_CheckOutPath)
            End Get
        End Property

        Private _CheckOutTo As Int32
        Public Overloads ReadOnly Property CheckOutTo() As Int32
            Get
                Return GartaNiaDB.GetInteger(_CheckOutTo)
            End Get
        End Property

        Private _DocumentStoreId As Int32
        Public Overloads ReadOnly Property DocumentStoreId() As Int32
            Get
                Return GartaNiaDB.GetInteger(_DocumentStoreId)
            End Get
        End Property

        ''' <summary>
        ''' The field is Int32 although the getter returns Boolean, because it holds where the
        ''' column is, not its value.
        ''' </summary>
        Private _Deleted As Int32
        Public Overloads ReadOnly Property Deleted() As Boolean
            Get
                Return GartaNiaDB.GetBoolean(_Deleted)
            End Get
        End Property

        Private _Name As Int32
        Public Overloads ReadOnly Property Name() As String
            Get
                Return GartaNiaDB.GetString(_Name)
            End Get
        End Property

        Private _Extension As Int32
        Public Overloads ReadOnly Property Extension() As String
            Get
                Return GartaNiaDB.GetString(_Extension)
            End Get
        End Property

        Private _DocumentTypeId As Int32
        Public Overloads ReadOnly Property DocumentTypeId() As Int32
            Get
                Return GartaNiaDB.GetInteger(_DocumentTypeId)
            End Get
        End Property

        Private _CustomData As Int32
        Public Overloads ReadOnly Property CustomData() As String
            Get
                Return GartaNiaDB.GetString(_CustomData)
            End Get
        End Property

        Private _Created As Int32
        ''' <summary>
        ''' Created returns a plain Date; only DateTaken in this class is nullable.
        ''' </summary>
        Public Overloads ReadOnly Property Created() As Date
            Get
                Return GartaNiaDB.GetDateTime(_Created)
            End Get
        End Property

        Private _CreatedBy As Int32
        Public Overloads ReadOnly Property CreatedBy() As Int32
            Get
                Return GartaNiaDB.GetInteger(_CreatedBy)
            End Get
        End Property

        Private _CreatedBy_Name As Int32
        ''' <summary>
        ''' The creator's name arrives in the same row as CreatedBy, so showing it needs no second
        ''' query.
        ''' </summary>
        Public Overloads ReadOnly Property CreatedBy_Name() As String
            Get
                Return GartaNiaDB.GetString(_CreatedBy_Name)
            End Get
        End Property

        Private _LastEdited As Int32
        Public Overloads ReadOnly Property LastEdited() As Date
            Get
                Return GartaNiaDB.GetDateTime(_LastEdited)
            End Get
        End Property

        Private _LastEditedBy As Int32
        Public Overloads ReadOnly Property LastEditedBy() As Int32
            Get
                Return GartaNiaDB.GetInteger(_LastEditedBy)
            End Get
        End Property

        Private _LastEditedBy_Name As Int32
        Public Overloads ReadOnly Property LastEditedBy_Name() As String
            Get
                Return GartaNiaDB.GetString(_LastEditedBy_Name)
            End Get
        End Property

        Private _Type As Int32
        Public Overloads ReadOnly Property Type() As Int32
            Get
                Return GartaNiaDB.GetInteger(_Type)
            End Get
        End Property

        Private _TemplateId As Int32
        Public Overloads ReadOnly Property TemplateId() As Int32
            Get
                Return GartaNiaDB.GetInteger(_TemplateId)
            End Get
        End Property

        Private _Summary As Int32
        Public Overloads ReadOnly Property Summary() As String
            Get
                Return GartaNiaDB.GetString(_Summary)
            End Get
        End Property

        Private _Number As Int32
        Public Overloads ReadOnly Property Number() As String
            Get
                Return GartaNiaDB.GetString(_Number)
            End Get
        End Property

        Private _Published As Int32
        Public Overloads ReadOnly Property Published() As Date
            Get
                ' Published is read as a non-nullable Date through GetDateTime, the same as
                ' Created and LastEdited.
                Return GartaNiaDB.GetDateTime(_Published)
            End Get
        End Property

        Private _PublishedBy As Int32
        Public Overloads ReadOnly Property PublishedBy() As Int32
            Get
                Return GartaNiaDB.GetInteger(_PublishedBy)
            End Get
        End Property

        Private _PublishedBy_Name As Int32
        Public Overloads ReadOnly Property PublishedBy_Name() As String
            Get
                Return GartaNiaDB.GetString(_PublishedBy_Name)
            End Get
        End Property

        ''' <summary>
        ''' Responsible is an integer id. Unlike CreatedBy, LastEditedBy and PublishedBy, it has no
        ''' matching _Name column in this result.
        ''' </summary>
        Private _Responsible As Int32
        Public Overloads ReadOnly Property Responsible() As Int32
            Get
                Return GartaNiaDB.GetInteger(_Responsible)
            End Get
        End Property

        Private _Status As Int32
        Public Overloads ReadOnly Property Status() As Int32
            Get
                Return GartaNiaDB.GetInteger(_Status)
            End Get
        End Property

        Private _IsOffline As Int32
        ''' <summary>
        ''' Here IsOffline is read as an integer. Document_LoadAllMarkedOfflineInFile reads a column
        ''' of the same name as a String.
        ''' </summary>
        Public Overloads ReadOnly Property IsOffline() As Int32
            Get
                Return GartaNiaDB.GetInteger(_IsOffline)
            End Get
        End Property
        Private _ReadOnlyExtension As Int32
        Public Overloads ReadOnly Property ReadOnlyExtension() As Boolean
            Get
                Return GartaNiaDB.GetBoolean(_ReadOnlyExtension)
            End Get
        End Property

        ''' <summary>
        ''' DeletedRefNodeId and DeletedNodeType have the same shape as RefNodeId and NodeType but
        ''' come from their own columns.
        ''' </summary>
        Private _DeletedRefNodeId As Int32
        Public Overloads ReadOnly Property DeletedRefNodeId() As Int32
            Get
                Return GartaNiaDB.GetInteger(_DeletedRefNodeId)
            End Get
        End Property

        Private _DeletedNodeType As Int32
        Public Overloads ReadOnly Property DeletedNodeType() As Int32
            Get
                Return GartaNiaDB.GetInteger(_DeletedNodeType)
            End Get
        End Property

        Private _DeletedDate As Int32
        ''' <summary>
        ''' DeletedDate is a plain Date and is read the same way as Created and LastEdited. Unlike
        ''' DateTaken, it has no nullable return type.
        ''' </summary>
        Public Overloads ReadOnly Property DeletedDate() As Date
            Get
                Return GartaNiaDB.GetDateTime(_DeletedDate)
            End Get
        End Property

        Private _DeletedBy As Int32
        Public Overloads ReadOnly Property DeletedBy() As Int32
            Get
                Return GartaNiaDB.GetInteger(_DeletedBy)
            End Get
        End Property

        Private _Properties_LastEdited As Int32
        Public Overloads ReadOnly Property Properties_LastEdited() As Date
            Get
                Return GartaNiaDB.GetDateTime(_Properties_LastEdited)
            End Get
        End Property

        Private _Properties_LastEditedBy As Int32
        Public Overloads ReadOnly Property Properties_LastEditedBy() As Int32
            Get
                Return GartaNiaDB.GetInteger(_Properties_LastEditedBy)
            End Get
        End Property

        Private _Properties_LastEditedBy_Name As Int32
        Public Overloads ReadOnly Property Properties_LastEditedBy_Name() As String
            Get
                Return GartaNiaDB.GetString(_Properties_LastEditedBy_Name)
            End Get
        End Property

        Private _Link As Int32
        Public Overloads ReadOnly Property Link() As String
            Get
                Return GartaNiaDB.GetString(_Link)
            End Get
        End Property

        Private _LinkType As Int32
        Public Overloads ReadOnly Property LinkType() As Int32
            Get
                Return GartaNiaDB.GetInteger(_LinkType)
            End Get
        End Property

        Private _MailListId As Int32
        Public Overloads ReadOnly Property MailListId() As Int32
            Get
                Return GartaNiaDB.GetInteger(_MailListId)
            End Get
        End Property

        ''' <summary>
        ''' FileStatus is an Int32 next to the Int32 Status, and the two are read from different
        ''' columns.
        ''' </summary>
        Private _FileStatus As Int32
        Public Overloads ReadOnly Property FileStatus() As Int32
            Get
                Return GartaNiaDB.GetInteger(_FileStatus)
            End Get
        End Property

        Private _Description As Int32
        Public Overloads ReadOnly Property Description() As String
            Get
                Return GartaNiaDB.GetString(_Description)
            End Get
        End Property
        ''' <summary>
        ''' Position of ParentFileIsLocked, the last Boolean flag in this class.
        ''' </summary>
        Private _ParentFileIsLocked As Int32
        Public Overloads ReadOnly Property ParentFileIsLocked() As Boolean
            Get
                Return GartaNiaDB.GetBoolean(_ParentFileIsLocked)
            End Get
        End Property

        Private _DateTaken As Int32
        ''' <summary>
        ''' DateTaken is the only property in these wrappers typed Date?, so it is the only date
        ''' that can carry Nothing to the caller. It is read with GetDateTimeNullable, while every
        ''' other date goes through GetDateTime.
        ''' </summary>
        Public Overloads ReadOnly Property DateTaken As Date?
            Get
                Return GartaNiaDB.GetDateTimeNullable(_DateTaken)
            End Get
        End Property
    End Class

    Partial Private Class Document_LoadAllOnlineDocumentsInFile
        Inherits Provider.StoredProcedureWrapperBase
        ''' <summary>
        ''' Resolves all 68 columns of the online-documents result. Each name must be present in the
        ''' result set even if no getter reads it, because GetOrdinal throws on the first missing
        ''' one. Both GUID and vGUID, and both DocumentStoreId and vDocumentStoreId, are separate
        ''' columns and need separate ordinals.
        ''' </summary>
        Protected Overrides Sub GetOrdinal()
            ' Each lookup writes its own field, so the order of these statements does not need to
            ' match the column order of the procedure.
            _DocumentId = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentId")
            _RefNodeId = GartaNiaDB.SQLDataReader.GetOrdinal("RefNodeId")
            _NodeType = GartaNiaDB.SQLDataReader.GetOrdinal("NodeType")
            _FileId = GartaNiaDB.SQLDataReader.GetOrdinal("FileId")
            _Title = GartaNiaDB.SQLDataReader.GetOrdinal("Title")
            ' GUID and vGUID are both in the result, so swapping the two names in these lookups
            ' would throw nothing and read the other column's value without notice.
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
            _Responsible = GartaNiaDB.SQLDataReader.GetOrdinal("Responsible")
            _Status = GartaNiaDB.SQLDataReader.GetOrdinal("Status")
            _Link = GartaNiaDB.SQLDataReader.GetOrdinal("Link")
            _LinkType = GartaNiaDB.SQLDataReader.GetOrdinal("LinkType")
            _IsOffline = GartaNiaDB.SQLDataReader.GetOrdinal("IsOffline")
            ' DocumentVersionId sits between the document columns above and the version columns
            ' that follow, and it has its own position like the rest.
            _DocumentVersionId = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentVersionId")
            ' RefDocumentId is a column of its own, distinct from DocumentId. Both must be
            ' returned.
            _RefDocumentId = GartaNiaDB.SQLDataReader.GetOrdinal("RefDocumentId")
            _MajorVersion = GartaNiaDB.SQLDataReader.GetOrdinal("MajorVersion")
            _MinorVersion = GartaNiaDB.SQLDataReader.GetOrdinal("MinorVersion")
            _Active = GartaNiaDB.SQLDataReader.GetOrdinal("Active")
            _ActiveDraft = GartaNiaDB.SQLDataReader.GetOrdinal("ActiveDraft")
            _Path = GartaNiaDB.SQLDataReader.GetOrdinal("Path")
            ' vGUID is the second identifier column; its position is kept apart from the GUID
            ' position resolved above.
            _vGUID = GartaNiaDB.SQLDataReader.GetOrdinal("vGUID")
            _Description = GartaNiaDB.SQLDataReader.GetOrdinal("Description")
            ' vDocumentStoreId is a second store id next to DocumentStoreId; DocumentStoreName
            ' further down is a third store-related column.
            _vDocumentStoreId = GartaNiaDB.SQLDataReader.GetOrdinal("vDocumentStoreId")
            _vCreated = GartaNiaDB.SQLDataReader.GetOrdinal("vCreated")
            _vCreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("vCreatedBy")
            _vCreatedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("vCreatedBy_Name")
            ' DocumentData only gets its position resolved here; nothing is read from the row at
            ' this point.
            _DocumentData = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentData")
            ' The three Index* lookups each need their own column; a result without any one of
            ' them throws here.
            _IndexErrorMessage = GartaNiaDB.SQLDataReader.GetOrdinal("IndexErrorMessage")
            _IndexLastError = GartaNiaDB.SQLDataReader.GetOrdinal("IndexLastError")
            _IndexErrorCount = GartaNiaDB.SQLDataReader.GetOrdinal("IndexErrorCount")
            ' FileSize is looked up by name like the rest; the position alone does not fix the
            ' type it will later be read as.
            _FileSize = GartaNiaDB.SQLDataReader.GetOrdinal("FileSize")
            ' HasHtmVersion and HasPdfVersion are two separate columns, each needing its own
            ' position.
            _HasHtmVersion = GartaNiaDB.SQLDataReader.GetOrdinal("HasHtmVersion")
            _HasPdfVersion = GartaNiaDB.SQLDataReader.GetOrdinal("HasPdfVersion")
            _HtmErrorMessage = GartaNiaDB.SQLDataReader.GetOrdinal("HtmErrorMessage")
            ' PathToPreview and PathToThumbnail are two separate path columns, resolved one after
            ' the other.
            _PathToPreview = GartaNiaDB.SQLDataReader.GetOrdinal("PathToPreview")
            _PathToThumbnail = GartaNiaDB.SQLDataReader.GetOrdinal("PathToThumbnail")
            ' ImageSize is also resolved by Document_LoadWordDocument, which reads it as text.
            _ImageSize = GartaNiaDB.SQLDataReader.GetOrdinal("ImageSize")
            _ReadOnlyExtension = GartaNiaDB.SQLDataReader.GetOrdinal("ReadOnlyExtension")
            _DeletedRefNodeId = GartaNiaDB.SQLDataReader.GetOrdinal("DeletedRefNodeId")
            _DeletedNodeType = GartaNiaDB.SQLDataReader.GetOrdinal("DeletedNodeType")
            _DeletedDate = GartaNiaDB.SQLDataReader.GetOrdinal("DeletedDate")
            _DeletedBy = GartaNiaDB.SQLDataReader.GetOrdinal("DeletedBy")
            _Properties_LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("Properties_LastEdited")
            _Properties_LastEditedBy = GartaNiaDB.SQLDataReader.GetOrdinal("Properties_LastEditedBy")
            _Properties_LastEditedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("Properties_LastEditedBy_Name")
            ' DocumentStoreName is the third store-related column after DocumentStoreId and
            ' vDocumentStoreId.
            _DocumentStoreName = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentStoreName")
            _MailListId = GartaNiaDB.SQLDataReader.GetOrdinal("MailListId")
            _FileStatus = GartaNiaDB.SQLDataReader.GetOrdinal("FileStatus")
            ' This is lookup number 68, the last. If any earlier name is missing, this statement
            ' never runs.
            _ParentFileIsLocked = GartaNiaDB.SQLDataReader.GetOrdinal("ParentFileIsLocked")
        End Sub

        ''' <summary>
        ''' Hands the reader to the base class. The getters read through GartaNiaDB.SQLDataReader,
        ''' which is the reader the ordinals were resolved against.
        ''' </summary>
        Public Sub New(dataReader As Microsoft.Data.SqlClient.SqlDataReader)
            MyBase.New(dataReader)
        End Sub
        ''' <summary>
        ''' The fields from here on hold column positions filled in by GetOrdinal, not row values.
        ''' </summary>
        Private _DocumentId As Int32
        ''' <summary>
        ''' Reads the current row through GartaNiaDB.GetInteger. While _DocumentId is still 0 before
        ''' GetOrdinal runs, it would read the first column.
        ''' </summary>
        Public ReadOnly Property DocumentId() As Int32
            Get
                Return GartaNiaDB.GetInteger(_DocumentId)
            End Get
        End Property

        Private _RefNodeId As Int32
        ''' <summary>
        ''' RefNodeId is read the same way, from its own stored position, with no value kept between
        ''' calls.
        ''' </summary>
        Public ReadOnly Property RefNodeId() As Int32
            Get
                Return GartaNiaDB.GetInteger(_RefNodeId)
            End Get
        End Property

    End Class
#End Region

End Class
End Namespace

' Gives typed, read-only access to the rows that several document stored procedures return through
' a Microsoft.Data.SqlClient.SqlDataReader. Each nested class derives from
' Provider.StoredProcedureWrapperBase. Four of them pass the reader to the base constructor and,
' in their GetOrdinal override, turn each expected column name into a column position kept in a
' private Integer field. Their properties pass those positions to the base helpers GetInteger,
' GetString, GetDateTime, GetBoolean or GetLong, so callers read values by property name rather
' than by column index. The column-name strings form the contract with each procedure's result
' set: if a named column is renamed or dropped, SqlDataReader.GetOrdinal throws
' IndexOutOfRangeException.
Imports GartaNia.Fundamentals.Extensions
Imports System.Data.SqlTypes

Namespace Model.Providers.Database

    Partial Public Class Document
        Inherits Providers.Document

#Region "Data"

        Partial Private Class Document_LoadLetterMergeSource
            Inherits Provider.StoredProcedureWrapperBase

            ''' <summary>
            ''' Returns the CustomData column as text. The base GetString helper reads it using the
            ''' column position held in _CustomData, so this class never names the column at read
            ''' time.
            ''' </summary>
            Public ReadOnly Property CustomData As String
                Get
                    Return GetString(_CustomData)
                End Get
            End Property

            ''' <summary>
            ''' Date-typed. GetDateTime reads the LastEdited column, which is a different column
            ''' from Properties_LastEdited further down, so the two timestamps of one row are
            ''' independent values.
            ''' </summary>
            Public ReadOnly Property LastEdited As Date
                Get
                    Return GetDateTime(_LastEdited)
                End Get
            End Property

            ''' <summary>
            ''' Only the numeric editor id is exposed here. This class has no LastEditedBy_Name
            ''' property, while the reference and identity wrappers below read the name as well.
            ''' </summary>
            Public ReadOnly Property LastEditedBy As Integer
                Get
                    Return GetInteger(_LastEditedBy)
                End Get
            End Property

            ''' <summary>
            ''' An Integer read from the Type column. Nothing in this file maps the number to a
            ''' meaning, so callers compare raw numeric values.
            ''' </summary>
            Public ReadOnly Property Type As Integer
                Get
                    Return GetInteger(_Type)
                End Get
            End Property

            ''' <summary>
            ''' The TemplateId column read as an Integer through the position stored in _TemplateId.
            ''' </summary>
            Public ReadOnly Property TemplateId As Integer
                Get
                    Return GetInteger(_TemplateId)
                End Get
            End Property

            ''' <summary>
            ''' Number is read as a String, not an Integer, so any non-numeric text or leading zeros
            ''' in the column reach the caller unchanged.
            ''' </summary>
            Public ReadOnly Property Number As String
                Get
                    Return GetString(_Number)
                End Get
            End Property

            Public ReadOnly Property Status As Integer
                Get
                    Return GetInteger(_Status)
                End Get
            End Property

            ''' <summary>
            ''' Link is text and is paired with the LinkType integer below. The two are separate
            ''' columns, and this class does not check one against the other.
            ''' </summary>
            Public ReadOnly Property Link As String
                Get
                    Return GetString(_Link)
                End Get
            End Property

            Public ReadOnly Property LinkType As Integer
                Get
                    Return GetInteger(_LinkType)
                End Get
            End Property

            ''' <summary>
            ''' Reads the Properties_LastEdited column, which is distinct from the LastEdited column
            ''' read near the top of this class. Keep the two names apart when editing, or the wrong
            ''' timestamp will be returned.
            ''' </summary>
            Public ReadOnly Property Properties_LastEdited As Date
                Get
                    Return GetDateTime(_Properties_LastEdited)
                End Get
            End Property

            ''' <summary>
            ''' Editor id for the Properties_LastEdited timestamp, read from its own column rather
            ''' than derived from LastEditedBy.
            ''' </summary>
            Public ReadOnly Property Properties_LastEditedBy As Integer
                Get
                    Return GetInteger(_Properties_LastEditedBy)
                End Get
            End Property

            ''' <summary>
            ''' MailListId and LetterMailingListId further down are two separate Integer columns.
            ''' Nothing here relates one to the other.
            ''' </summary>
            Public ReadOnly Property MailListId As Integer
                Get
                    Return GetInteger(_MailListId)
                End Get
            End Property

            Public ReadOnly Property Description As String
                Get
                    Return GetString(_Description)
                End Get
            End Property

            ''' <summary>
            ''' DefaultNameFormat is returned as the raw column text. This class does not parse or
            ''' apply it.
            ''' </summary>
            Public ReadOnly Property DefaultNameFormat As String
                Get
                    Return GetString(_DefaultNameFormat)
                End Get
            End Property

            ''' <summary>
            ''' The LetterMailingListId column read as an Integer through the stored position.
            ''' </summary>
            Public ReadOnly Property LetterMailingListId As Integer
                Get
                    Return GetInteger(_LetterMailingListId)
                End Get
            End Property

        End Class

        Private Class Document_LoadExcelReferences
            Inherits Provider.StoredProcedureWrapperBase

#Region "Constructor logic"

            ''' <summary>
            ''' The class keeps no reader field of its own. The reader goes to the base constructor,
            ''' and GetOrdinal and the getters reach it through the SQLDataReader member.
            ''' </summary>
            Public Sub New(dataReader As Microsoft.Data.SqlClient.SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            ''' <summary>
            ''' Resolves each of the 42 column names to its position once, so the getters index by
            ''' number instead of repeating a name lookup for every value. The order of these
            ''' assignments does not matter because each lookup is by name. Any missing name throws
            ''' IndexOutOfRangeException, so the procedure must return all 42 columns even when a
            ''' caller reads only a few properties.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _ToDocumentId = SQLDataReader.GetOrdinal("ToDocumentId")
                _RefNodeId = SQLDataReader.GetOrdinal("RefNodeId")
                _NodeType = SQLDataReader.GetOrdinal("NodeType")
                _FileId = SQLDataReader.GetOrdinal("FileId")
                _Title = SQLDataReader.GetOrdinal("Title")
                _CheckOutPath = SQLDataReader.GetOrdinal("CheckOutPath")
                _CheckOutTo = SQLDataReader.GetOrdinal("CheckOutTo")
                _DocumentStoreId = SQLDataReader.GetOrdinal("DocumentStoreId")
                ' Deleted and CompletelyDeleted (next line) are looked up as two independent
                ' columns, so the wrapper exposes both flags without combining them.
                _Deleted = SQLDataReader.GetOrdinal("Deleted")
                _CompletelyDeleted = SQLDataReader.GetOrdinal("CompletelyDeleted")
                _Name = SQLDataReader.GetOrdinal("Name")
                _Extension = SQLDataReader.GetOrdinal("Extension")
                _DocumentTypeId = SQLDataReader.GetOrdinal("DocumentTypeId")
                _Type = SQLDataReader.GetOrdinal("Type")
                _TemplateId = SQLDataReader.GetOrdinal("TemplateId")
                _Number = SQLDataReader.GetOrdinal("Number")
                _Status = SQLDataReader.GetOrdinal("Status")
                _Link = SQLDataReader.GetOrdinal("Link")
                _LinkType = SQLDataReader.GetOrdinal("LinkType")
                _Properties_LastEdited = SQLDataReader.GetOrdinal("Properties_LastEdited")
                _Properties_LastEditedBy = SQLDataReader.GetOrdinal("Properties_LastEditedBy")
                _MailListId = SQLDataReader.GetOrdinal("MailListId")
                _Description = SQLDataReader.GetOrdinal("Description")
                _DefaultNameFormat = SQLDataReader.GetOrdinal("DefaultNameFormat")
                _LetterMailingListId = SQLDataReader.GetOrdinal("LetterMailingListId")
                ' CanViewDocument is resolved like any other column. Its value comes entirely from
                ' the result set and is not computed in this class.
                _CanViewDocument = SQLDataReader.GetOrdinal("CanViewDocument")
                _Created = SQLDataReader.GetOrdinal("Created")
                _CreatedBy = SQLDataReader.GetOrdinal("CreatedBy")
                _CreatedBy_Name = SQLDataReader.GetOrdinal("CreatedBy_Name")
                ' LastEdited and LastEditedBy here are separate from the Properties_LastEdited
                ' pair resolved above. Each name maps to its own position.
                _LastEdited = SQLDataReader.GetOrdinal("LastEdited")
                _LastEditedBy = SQLDataReader.GetOrdinal("LastEditedBy")
                _LastEditedBy_Name = SQLDataReader.GetOrdinal("LastEditedBy_Name")
                ' From here on the names describe version data: DocumentVersionId, RefDocumentId,
                ' MajorVersion, MinorVersion, Active and ActiveDraft are each a separate column.
                _DocumentVersionId = SQLDataReader.GetOrdinal("DocumentVersionId")
                _RefDocumentId = SQLDataReader.GetOrdinal("RefDocumentId")
                _MajorVersion = SQLDataReader.GetOrdinal("MajorVersion")
                _MinorVersion = SQLDataReader.GetOrdinal("MinorVersion")
                _Active = SQLDataReader.GetOrdinal("Active")
                _ActiveDraft = SQLDataReader.GetOrdinal("ActiveDraft")
                _Path = SQLDataReader.GetOrdinal("Path")
                _VersionDescription = SQLDataReader.GetOrdinal("VersionDescription")
                ' vDocumentStoreId is a different column name from DocumentStoreId resolved
                ' earlier. Each lookup yields its own position, so the two properties can return
                ' different store ids for one row.
                _vDocumentStoreId = SQLDataReader.GetOrdinal("vDocumentStoreId")
                ' The position of FileSize is stored in an Integer field, but the value itself is
                ' read later as a Long by GetLong. The field holds a column index, not a size.
                _FileSize = SQLDataReader.GetOrdinal("FileSize")
            End Sub

#End Region

            Public ReadOnly Property ToDocumentId As Integer
                Get
                    Return GetInteger(_ToDocumentId)
                End Get
            End Property

            Public ReadOnly Property RefNodeId As Integer
                Get
                    Return GetInteger(_RefNodeId)
                End Get
            End Property

            ''' <summary>
            ''' NodeType is returned as a raw Integer alongside RefNodeId. No mapping of its values
            ''' is done in this class.
            ''' </summary>
            Public ReadOnly Property NodeType As Integer
                Get
                    Return GetInteger(_NodeType)
                End Get
            End Property

            Public ReadOnly Property FileId() As Integer
                Get
                    Return GetInteger(_FileId)
                End Get
            End Property

            Public ReadOnly Property Title() As String
                Get
                    Return GetString(_Title)
                End Get
            End Property

            ''' <summary>
            ''' CheckOutPath is text, and CheckOutTo below is an Integer. They are two independent
            ''' columns.
            ''' </summary>
            Public ReadOnly Property CheckOutPath() As String
                Get
                    Return GetString(_CheckOutPath)
                End Get
            End Property

            Public ReadOnly Property CheckOutTo As Integer
                Get
                    Return GetInteger(_CheckOutTo)
                End Get
            End Property

            Public ReadOnly Property DocumentStoreId() As Integer
                Get
                    Return GetInteger(_DocumentStoreId)
                End Get
            End Property

            ''' <summary>
            ''' A Boolean taken from the Deleted column through GetBoolean.
            ''' </summary>
            Public ReadOnly Property Deleted() As Boolean
                Get
                    Return GetBoolean(_Deleted)
                End Get
            End Property

            ''' <summary>
            ''' A second Boolean, read from its own CompletelyDeleted column. Both it and Deleted
            ''' are returned as stored, with no rule here tying one to the other.
            ''' </summary>
            Public ReadOnly Property CompletelyDeleted() As Boolean
                Get
                    Return GetBoolean(_CompletelyDeleted)
                End Get
            End Property

            Public ReadOnly Property Name As String
                Get
                    Return GetString(_Name)
                End Get
            End Property

            Public ReadOnly Property Extension As String
                Get
                    Return GetString(_Extension)
                End Get
            End Property

            Public ReadOnly Property DocumentTypeId As Integer
                Get
                    Return GetInteger(_DocumentTypeId)
                End Get
            End Property

            ''' <summary>
            ''' Type and TemplateId are both plain Integer columns read through the positions cached
            ''' by GetOrdinal.
            ''' </summary>
            Public ReadOnly Property Type As Integer
                Get
                    Return GetInteger(_Type)
                End Get
            End Property

            Public ReadOnly Property TemplateId As Integer
                Get
                    Return GetInteger(_TemplateId)
                End Get
            End Property

            Public ReadOnly Property Number() As String
                Get
                    Return GetString(_Number)
                End Get
            End Property

            Public ReadOnly Property Status As Integer
                Get
                    Return GetInteger(_Status)
                End Get
            End Property

            Public ReadOnly Property Link As String
                Get
                    Return GetString(_Link)
                End Get
            End Property

            Public ReadOnly Property LinkType As Integer
                Get
                    Return GetInteger(_LinkType)
                End Get
            End Property

            ''' <summary>
            ''' Reads Properties_LastEdited as a Date. It is distinct from the Created and
            ''' LastEdited dates further down.
            ''' </summary>
            Public ReadOnly Property Properties_LastEdited As Date
                Get
                    Return GetDateTime(_Properties_LastEdited)
                End Get
            End Property

            Public ReadOnly Property Properties_LastEditedBy As Integer
                Get
                    Return GetInteger(_Properties_LastEditedBy)
                End Get
            End Property

            Public ReadOnly Property MailListId As Integer
                Get
                    Return GetInteger(_MailListId)
                End Get
            End Property

            Public ReadOnly Property Description As String
                Get
                    Return GetString(_Description)
                End Get
            End Property

            Public ReadOnly Property DefaultNameFormat As String
                Get
                    Return GetString(_DefaultNameFormat)
                End Get
            End Property

            Public ReadOnly Property LetterMailingListId As Integer
                Get
                    Return GetInteger(_LetterMailingListId)
                End Get
            End Property

            ''' <summary>
            ''' A Boolean read from the result set. Callers get whatever the procedure computed for
            ''' the row, and this class adds no check of its own.
            ''' </summary>
            Public ReadOnly Property CanViewDocument As Boolean
                Get
                    Return GetBoolean(_CanViewDocument)
                End Get
            End Property

            ''' <summary>
            ''' Creation date read as a Date through GetDateTime. CreatedBy and CreatedBy_Name below
            ''' give the id and the display text of the same creator as separate columns.
            ''' </summary>
            Public ReadOnly Property Created As Date
                Get
                    Return GetDateTime(_Created)
                End Get
            End Property

            Public ReadOnly Property CreatedBy As Integer
                Get
                    Return GetInteger(_CreatedBy)
                End Get
            End Property

            ''' <summary>
            ''' Display name of the creator, read as text rather than looked up from the CreatedBy
            ''' id.
            ''' </summary>
            Public ReadOnly Property CreatedBy_Name As String
                Get
                    Return GetString(_CreatedBy_Name)
                End Get
            End Property

            Public ReadOnly Property LastEdited As Date
                Get
                    Return GetDateTime(_LastEdited)
                End Get
            End Property

            Public ReadOnly Property LastEditedBy As Integer
                Get
                    Return GetInteger(_LastEditedBy)
                End Get
            End Property

            ''' <summary>
            ''' Editor display name, read from the LastEditedBy_Name column independently of the
            ''' LastEditedBy id above.
            ''' </summary>
            Public ReadOnly Property LastEditedBy_Name As String
                Get
                    Return GetString(_LastEditedBy_Name)
                End Get
            End Property

            Public ReadOnly Property DocumentVersionId As Integer
                Get
                    Return GetInteger(_DocumentVersionId)
                End Get
            End Property

            Public ReadOnly Property RefDocumentId As Integer
                Get
                    Return GetInteger(_RefDocumentId)
                End Get
            End Property

            ''' <summary>
            ''' MajorVersion and MinorVersion are two separate Integer columns. Nothing in this
            ''' class combines them into one version value.
            ''' </summary>
            Public ReadOnly Property MajorVersion As Integer
                Get
                    Return GetInteger(_MajorVersion)
                End Get
            End Property

            Public ReadOnly Property MinorVersion As Integer
                Get
                    Return GetInteger(_MinorVersion)
                End Get
            End Property

            ''' <summary>
            ''' Active and ActiveDraft are independent Boolean columns read through GetBoolean.
            ''' </summary>
            Public ReadOnly Property Active As Boolean
                Get
                    Return GetBoolean(_Active)
                End Get
            End Property

            Public ReadOnly Property ActiveDraft As Boolean
                Get
                    Return GetBoolean(_ActiveDraft)
                End Get
            End Property

            ''' <summary>
            ''' Path is returned as the raw column text. No path handling is done here.
            ''' </summary>
            Public ReadOnly Property Path As String
                Get
                    Return GetString(_Path)
                End Get
            End Property

            Public ReadOnly Property VersionDescription As String
                Get
                    Return GetString(_VersionDescription)
                End Get
            End Property

            ''' <summary>
            ''' Reads the vDocumentStoreId column, not DocumentStoreId. The two properties share a
            ''' meaning in their names but use different column positions.
            ''' </summary>
            Public ReadOnly Property vDocumentStoreId As Integer
                Get
                    Return GetInteger(_vDocumentStoreId)
                End Get
            End Property

            ''' <summary>
            ''' Returned as a 64-bit Long via GetLong, so a size above 2,147,483,647 bytes still
            ''' fits the property's type, unlike the Integer properties around it.
            ''' </summary>
            Public ReadOnly Property FileSize As Long
                Get
                    Return GetLong(_FileSize)
                End Get
            End Property

            ''' <summary>
            ''' Column positions filled by GetOrdinal, one field for each of the 42 properties. As
            ''' Integer fields they start at 0, so a getter called before GetOrdinal has run would
            ''' index the first column instead of its own.
            ''' </summary>
            Private _ToDocumentId As Integer
            Private _RefNodeId As Integer
            Private _NodeType As Integer
            Private _FileId As Integer
            Private _Title As Integer
            Private _CheckOutPath As Integer
            Private _CheckOutTo As Integer
            Private _DocumentStoreId As Integer
            Private _Deleted As Integer
            Private _CompletelyDeleted As Integer
            Private _Name As Integer
            Private _Extension As Integer
            Private _DocumentTypeId As Integer
            Private _Type As Integer
            Private _TemplateId As Integer
            Private _Number As Integer
            Private _Status As Integer
            Private _Link As Integer
            Private _LinkType As Integer
            Private _Properties_LastEdited As Integer
            Private _Properties_LastEditedBy As Integer
            Private _MailListId As Integer
            Private _Description As Integer
            Private _DefaultNameFormat As Integer
            Private _LetterMailingListId As Integer
            Private _CanViewDocument As Integer
            Private _Created As Integer
            Private _CreatedBy As Integer
            Private _CreatedBy_Name As Integer
            Private _LastEdited As Integer
            Private _LastEditedBy As Integer
            Private _LastEditedBy_Name As Integer
            Private _DocumentVersionId As Integer
            Private _RefDocumentId As Integer
            Private _MajorVersion As Integer
            Private _MinorVersion As Integer
            Private _Active As Integer
            Private _ActiveDraft As Integer
            Private _Path As Integer
            Private _VersionDescription As Integer
            Private _vDocumentStoreId As Integer
            Private _FileSize As Integer
        End Class

        ''' <summary>
        ''' Typed view over a 36-column result set keyed by DocumentId. Unlike the reference
        ''' wrapper, it carries GUID, CustomData, Summary, the Published columns,
        ''' Properties_LastEditedBy_Name and FileStatus, and it has no version-row fields beyond
        ''' MajorVersion and MinorVersion.
        ''' </summary>
        Private Class Document_LoadDocumentByIdentity
            Inherits Provider.StoredProcedureWrapperBase

#Region "Constructor logic"

            ''' <summary>
            ''' Passes the reader to the base, like the other wrappers. The columns are resolved in
            ''' GetOrdinal below, not here.
            ''' </summary>
            Public Sub New(dataReader As Microsoft.Data.SqlClient.SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            ''' <summary>
            ''' Same name-to-position caching as the reference wrapper, over 36 names. Each of them,
            ''' including GUID, Summary, Published, PublishedBy_Name, Properties_LastEditedBy_Name
            ''' and FileStatus, must be present in the result set, or GetOrdinal throws.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _DocumentId = SQLDataReader.GetOrdinal("DocumentId")
                _RefNodeId = SQLDataReader.GetOrdinal("RefNodeId")
                _NodeType = SQLDataReader.GetOrdinal("NodeType")
                _FileId = SQLDataReader.GetOrdinal("FileId")
                _Title = SQLDataReader.GetOrdinal("Title")
                ' The position cached here is used through the reader's indexer in the GUID
                ' property rather than through a typed base helper.
                _GUID = SQLDataReader.GetOrdinal("GUID")
                _CheckOutPath = SQLDataReader.GetOrdinal("CheckOutPath")
                _CheckOutTo = SQLDataReader.GetOrdinal("CheckOutTo")
                _DocumentStoreId = SQLDataReader.GetOrdinal("DocumentStoreId")
                _Deleted = SQLDataReader.GetOrdinal("Deleted")
                _Name = SQLDataReader.GetOrdinal("Name")
                _Extension = SQLDataReader.GetOrdinal("Extension")
                _DocumentTypeId = SQLDataReader.GetOrdinal("DocumentTypeId")
                ' The CustomData column is resolved here and exposed as text by the CustomData
                ' property.
                _CustomData = SQLDataReader.GetOrdinal("CustomData")
                _Created = SQLDataReader.GetOrdinal("Created")
                _CreatedBy = SQLDataReader.GetOrdinal("CreatedBy")
                _CreatedBy_Name = SQLDataReader.GetOrdinal("CreatedBy_Name")
                _LastEdited = SQLDataReader.GetOrdinal("LastEdited")
                _LastEditedBy = SQLDataReader.GetOrdinal("LastEditedBy")
                _LastEditedBy_Name = SQLDataReader.GetOrdinal("LastEditedBy_Name")
                _Type = SQLDataReader.GetOrdinal("Type")
                _TemplateId = SQLDataReader.GetOrdinal("TemplateId")
                _Summary = SQLDataReader.GetOrdinal("Summary")
                _Number = SQLDataReader.GetOrdinal("Number")
                ' Published, PublishedBy and PublishedBy_Name are three separate columns, giving
                ' the date, the id and the display text.
                _Published = SQLDataReader.GetOrdinal("Published")
                _PublishedBy = SQLDataReader.GetOrdinal("PublishedBy")
                _PublishedBy_Name = SQLDataReader.GetOrdinal("PublishedBy_Name")
                _Properties_LastEdited = SQLDataReader.GetOrdinal("Properties_LastEdited")
                _Properties_LastEditedBy = SQLDataReader.GetOrdinal("Properties_LastEditedBy")
                ' Only this wrapper resolves Properties_LastEditedBy_Name. It pairs with
                ' Properties_LastEditedBy on the line above.
                _Properties_LastEditedBy_Name = SQLDataReader.GetOrdinal("Properties_LastEditedBy_Name")
                _Link = SQLDataReader.GetOrdinal("Link")
                _LinkType = SQLDataReader.GetOrdinal("LinkType")
                _MailListId = SQLDataReader.GetOrdinal("MailListId")
                _FileStatus = SQLDataReader.GetOrdinal("FileStatus")
                _MajorVersion = SQLDataReader.GetOrdinal("MajorVersion")
                _MinorVersion = SQLDataReader.GetOrdinal("MinorVersion")
            End Sub

#End Region

            ''' <summary>
            ''' The identity key of the row, read from the DocumentId column as an Integer.
            ''' </summary>
            Public ReadOnly Property DocumentId As Integer
                Get
                    Return GetInteger(_DocumentId)
                End Get
            End Property

            Public ReadOnly Property RefNodeId As Integer
                Get
                    Return GetInteger(_RefNodeId)
                End Get
            End Property

            Public ReadOnly Property NodeType As Integer
                Get
                    Return GetInteger(_NodeType)
                End Get
            End Property

            Public ReadOnly Property FileId() As Integer
                Get
                    Return GetInteger(_FileId)
                End Get
            End Property

            Public ReadOnly Property Title() As String
                Get
                    Return GetString(_Title)
                End Get
            End Property

            ''' <summary>
            ''' Unlike the other properties, this reads the raw object through the reader's indexer
            ''' and converts it with ToString. A uniqueidentifier column gives the 36-character
            ''' hyphenated form. A NULL column comes back as DBNull.Value, so the result is DBNull's
            ''' string form rather than Nothing.
            ''' </summary>
            Public ReadOnly Property GUID As String
                Get
                    Return SQLDataReader(_GUID).ToString()
                End Get
            End Property

            Public ReadOnly Property CheckOutPath() As String
                Get
                    Return GetString(_CheckOutPath)
                End Get
            End Property

            Public ReadOnly Property CheckOutTo As Integer
                Get
                    Return GetInteger(_CheckOutTo)
                End Get
            End Property

            Public ReadOnly Property DocumentStoreId() As Integer
                Get
                    Return GetInteger(_DocumentStoreId)
                End Get
            End Property

            Public ReadOnly Property Deleted() As Boolean
                Get
                    Return GetBoolean(_Deleted)
                End Get
            End Property

            Public ReadOnly Property Name As String
                Get
                    Return GetString(_Name)
                End Get
            End Property

            Public ReadOnly Property Extension As String
                Get
                    Return GetString(_Extension)
                End Get
            End Property

            Public ReadOnly Property DocumentTypeId As Integer
                Get
                    Return GetInteger(_DocumentTypeId)
                End Get
            End Property

            ''' <summary>
            ''' CustomData is returned as raw text. Any structure inside it is not parsed by this
            ''' class.
            ''' </summary>
            Public ReadOnly Property CustomData As String
                Get
                    Return GetString(_CustomData)
                End Get
            End Property

            Public ReadOnly Property Created As Date
                Get
                    Return GetDateTime(_Created)
                End Get
            End Property

            Public ReadOnly Property CreatedBy As Integer
                Get
                    Return GetInteger(_CreatedBy)
                End Get
            End Property

            Public ReadOnly Property CreatedBy_Name As String
                Get
                    Return GetString(_CreatedBy_Name)
                End Get
            End Property

            Public ReadOnly Property LastEdited As Date
                Get
                    Return GetDateTime(_LastEdited)
                End Get
            End Property

            Public ReadOnly Property LastEditedBy As Integer
                Get
                    Return GetInteger(_LastEditedBy)
                End Get
            End Property

            Public ReadOnly Property LastEditedBy_Name As String
                Get
                    Return GetString(_LastEditedBy_Name)
                End Get
            End Property

            Public ReadOnly Property Type As Integer
                Get
                    Return GetInteger(_Type)
                End Get
            End Property

            Public ReadOnly Property TemplateId As Integer
                Get
                    Return GetInteger(_TemplateId)
                End Get
            End Property

            ''' <summary>
            ''' Summary text read through GetString from the position held in _Summary.
            ''' </summary>
            Public ReadOnly Property Summary As String
                Get
                    Return GetString(_Summary)
                End Get
            End Property

            Public ReadOnly Property Number() As String
                Get
                    Return GetString(_Number)
                End Get
            End Property

            ''' <summary>
            ''' The publication date, read as a Date. PublishedBy and PublishedBy_Name below come
            ''' from their own columns.
            ''' </summary>
            Public ReadOnly Property Published As Date
                Get
                    Return GetDateTime(_Published)
                End Get
            End Property

            Public ReadOnly Property PublishedBy As Integer
                Get
                    Return GetInteger(_PublishedBy)
                End Get
            End Property

            Public ReadOnly Property PublishedBy_Name As String
                Get
                    Return GetString(_PublishedBy_Name)
                End Get
            End Property

            Public ReadOnly Property Properties_LastEdited As Date
                Get
                    Return GetDateTime(_Properties_LastEdited)
                End Get
            End Property

            Public ReadOnly Property Properties_LastEditedBy As Integer
                Get
                    Return GetInteger(_Properties_LastEditedBy)
                End Get
            End Property

            ''' <summary>
            ''' Display name of the properties editor, read as text from its own column rather than
            ''' resolved from the Properties_LastEditedBy id.
            ''' </summary>
            Public ReadOnly Property Properties_LastEditedBy_Name As String
                Get
                    Return GetString(_Properties_LastEditedBy_Name)
                End Get
            End Property

            Public ReadOnly Property Link As String
                Get
                    Return GetString(_Link)
                End Get
            End Property

            Public ReadOnly Property LinkType As Integer
                Get
                    Return GetInteger(_LinkType)
                End Get
            End Property

            Public ReadOnly Property MailListId As Integer
                Get
                    Return GetInteger(_MailListId)
                End Get
            End Property

            ''' <summary>
            ''' FileStatus is an Integer code returned as stored. This class does not interpret it.
            ''' </summary>
            Public ReadOnly Property FileStatus() As Integer
                Get
                    Return GetInteger(_FileStatus)
                End Get
            End Property

            ''' <summary>
            ''' MajorVersion and MinorVersion are separate Integers here as well, with no combined
            ''' version value.
            ''' </summary>
            Public ReadOnly Property MajorVersion As Integer
                Get
                    Return GetInteger(_MajorVersion)
                End Get
            End Property

            Public ReadOnly Property MinorVersion As Integer
                Get
                    Return GetInteger(_MinorVersion)
                End Get
            End Property

            ''' <summary>
            ''' One cached column position for each of the 36 names resolved in GetOrdinal. Each
            ''' property reads only through its own field.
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

        End Class

        ''' <summary>
        ''' Typed view over a 21-column result set of document rows. It has no creator, editor or
        ''' version columns, but adds LetterMailingListId, PACReferenceId, PublicAccess,
        ''' DocumentDirection and PublicAccessStatus as Integer values.
        ''' </summary>
        Private Class LoadAllByFileId
            Inherits Provider.StoredProcedureWrapperBase

            ''' <summary>
            ''' Hands the reader to the base. Column lookup happens in GetOrdinal.
            ''' </summary>
            Public Sub New(dataReader As Microsoft.Data.SqlClient.SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            ''' <summary>
            ''' Resolves the 21 names this wrapper reads. A missing one throws
            ''' IndexOutOfRangeException from SqlDataReader.GetOrdinal, and the order of the
            ''' assignments has no effect because each lookup is by name.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()

                _DocumentId = SQLDataReader.GetOrdinal("DocumentId")
                _RefNodeId = SQLDataReader.GetOrdinal("RefNodeId")
                _NodeType = SQLDataReader.GetOrdinal("NodeType")
                _FileId = SQLDataReader.GetOrdinal("FileId")
                _Title = SQLDataReader.GetOrdinal("Title")
                _Number = SQLDataReader.GetOrdinal("Number")
                _DocumentStoreId = SQLDataReader.GetOrdinal("DocumentStoreId")
                _Deleted = SQLDataReader.GetOrdinal("Deleted")
                _Name = SQLDataReader.GetOrdinal("Name")
                _Extension = SQLDataReader.GetOrdinal("Extension")
                _DocumentTypeId = SQLDataReader.GetOrdinal("DocumentTypeId")
                _Type = SQLDataReader.GetOrdinal("Type")
                _TemplateId = SQLDataReader.GetOrdinal("TemplateId")
                _Link = SQLDataReader.GetOrdinal("Link")
                _LinkType = SQLDataReader.GetOrdinal("LinkType")
                _MailListId = SQLDataReader.GetOrdinal("MailListId")
                _LetterMailingListId = SQLDataReader.GetOrdinal("LetterMailingListId")
                ' The four names from here on appear only in this wrapper. Each maps to its own
                ' Integer property below.
                _PACReferenceId = SQLDataReader.GetOrdinal("PACReferenceId")
                _PublicAccess = SQLDataReader.GetOrdinal("PublicAccess")
                _DocumentDirection = SQLDataReader.GetOrdinal("DocumentDirection")
                _PublicAccessStatus = SQLDataReader.GetOrdinal("PublicAccessStatus")
            End Sub

            ''' <summary>
            ''' The DocumentId column read as an Integer.
            ''' </summary>
            Public ReadOnly Property DocumentId As Integer
                Get
                    Return GetInteger(_DocumentId)
                End Get
            End Property

            Public ReadOnly Property RefNodeId As Integer
                Get
                    Return GetInteger(_RefNodeId)
                End Get
            End Property

            Public ReadOnly Property NodeType As Integer
                Get
                    Return GetInteger(_NodeType)
                End Get
            End Property

            Public ReadOnly Property FileId() As Integer
                Get
                    Return GetInteger(_FileId)
                End Get
            End Property

            Public ReadOnly Property Title() As String
                Get
                    Return GetString(_Title)
                End Get
            End Property

            Public ReadOnly Property Number() As String
                Get
                    Return GetString(_Number)
                End Get
            End Property

            Public ReadOnly Property DocumentStoreId() As Integer
                Get
                    Return GetInteger(_DocumentStoreId)
                End Get
            End Property

            ''' <summary>
            ''' The Deleted flag is the only Boolean this wrapper exposes.
            ''' </summary>
            Public ReadOnly Property Deleted() As Boolean
                Get
                    Return GetBoolean(_Deleted)
                End Get
            End Property

            Public ReadOnly Property Name As String
                Get
                    Return GetString(_Name)
                End Get
            End Property

            Public ReadOnly Property Extension As String
                Get
                    Return GetString(_Extension)
                End Get
            End Property

            Public ReadOnly Property DocumentTypeId As Integer
                Get
                    Return GetInteger(_DocumentTypeId)
                End Get
            End Property

            Public ReadOnly Property Type As Integer
                Get
                    Return GetInteger(_Type)
                End Get
            End Property

            Public ReadOnly Property TemplateId As Integer
                Get
                    Return GetInteger(_TemplateId)
                End Get
            End Property

            Public ReadOnly Property Link As String
                Get
                    Return GetString(_Link)
                End Get
            End Property

            Public ReadOnly Property LinkType As Integer
                Get
                    Return GetInteger(_LinkType)
                End Get
            End Property

            ''' <summary>
            ''' MailListId and LetterMailingListId below are read from two different columns, as in
            ''' the letter merge wrapper.
            ''' </summary>
            Public ReadOnly Property MailListId As Integer
                Get
                    Return GetInteger(_MailListId)
                End Get
            End Property

            Public ReadOnly Property LetterMailingListId As Integer
                Get
                    Return GetInteger(_LetterMailingListId)
                End Get
            End Property


            ''' <summary>
            ''' Returned as a raw Integer from the PACReferenceId column.
            ''' </summary>
            Public ReadOnly Property PACReferenceId As Integer
                Get
                    Return GetInteger(_PACReferenceId)
                End Get
            End Property

            ''' <summary>
            ''' PublicAccess is read as an Integer, not a Boolean, so callers compare numeric
            ''' values. PublicAccessStatus is a separate Integer column.
            ''' </summary>
            Public ReadOnly Property PublicAccess As Integer
                Get
                    Return GetInteger(_PublicAccess)
                End Get
            End Property

            ''' <summary>
            ''' DocumentDirection is an Integer code returned as stored.
            ''' </summary>
            Public ReadOnly Property DocumentDirection As Integer
                Get
                    Return GetInteger(_DocumentDirection)
                End Get
            End Property
            ''' <summary>
            ''' Read from its own column, independent of PublicAccess above.
            ''' </summary>
            Public ReadOnly Property PublicAccessStatus As Integer
                Get
                    Return GetInteger(_PublicAccessStatus)
                End Get
            End Property

            ''' <summary>
            ''' Cached positions for the 21 resolved columns, one per property, each defaulting to 0
            ''' until GetOrdinal assigns it.
            ''' </summary>
            Private _DocumentId As Integer
            Private _RefNodeId As Integer
            Private _NodeType As Integer
            Private _FileId As Integer
            Private _Title As Integer
            Private _Number As Integer
            Private _DocumentStoreId As Integer
            Private _Deleted As Integer
            Private _Name As Integer
            Private _Extension As Integer
            Private _DocumentTypeId As Integer
            Private _Type As Integer
            Private _TemplateId As Integer
            Private _Link As Integer
            Private _LinkType As Integer
            Private _MailListId As Integer
            Private _LetterMailingListId As Integer
            Private _PACReferenceId As Integer
            Private _PublicAccess As Integer
            Private _DocumentDirection As Integer
            Private _PublicAccessStatus As Integer
        End Class

        Partial Private Class LoadPhrasesByIdListDR_Wrapper
            Inherits Provider.StoredProcedureWrapperBase

            ''' <summary>
            ''' Passes the reader to the base. The columns this wrapper needs are resolved in
            ''' GetOrdinal below.
            ''' </summary>
            Public Sub New(dataReader As Microsoft.Data.SqlClient.SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            ''' <summary>
            ''' Resolves 32 names, including the merge settings DisableMerge, PhraseMergeType,
            ''' PhraseMergeCustomFieldId and PhraseMergeCustomFieldValueString. Every listed name
            ''' must be in the result set, whichever properties a caller later reads, because one
            ''' absent name makes GetOrdinal throw.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _DocumentId = SQLDataReader.GetOrdinal("DocumentId")
                _RefNodeId = SQLDataReader.GetOrdinal("RefNodeId")
                _NodeType = SQLDataReader.GetOrdinal("NodeType")
                _FileId = SQLDataReader.GetOrdinal("FileId")
                _Title = SQLDataReader.GetOrdinal("Title")
                _GUID = SQLDataReader.GetOrdinal("GUID")
                _CheckOutPath = SQLDataReader.GetOrdinal("CheckOutPath")
                _CheckOutTo = SQLDataReader.GetOrdinal("CheckOutTo")
                _DocumentStoreId = SQLDataReader.GetOrdinal("DocumentStoreId")
                _Deleted = SQLDataReader.GetOrdinal("Deleted")
                _Name = SQLDataReader.GetOrdinal("Name")
                _Extension = SQLDataReader.GetOrdinal("Extension")
                _DocumentTypeId = SQLDataReader.GetOrdinal("DocumentTypeId")
                _Created = SQLDataReader.GetOrdinal("Created")
                _CreatedBy = SQLDataReader.GetOrdinal("CreatedBy")
                _CreatedBy_Name = SQLDataReader.GetOrdinal("CreatedBy_Name")
                _LastEdited = SQLDataReader.GetOrdinal("LastEdited")
                _LastEditedBy = SQLDataReader.GetOrdinal("LastEditedBy")
                _LastEditedBy_Name = SQLDataReader.GetOrdinal("LastEditedBy_Name")
                _Type = SQLDataReader.GetOrdinal("Type")
                _TemplateId = SQLDataReader.GetOrdinal("TemplateId")
                _Summary = SQLDataReader.GetOrdinal("Summary")
                _CustomData = SQLDataReader.GetOrdinal("CustomData")
                _Number = SQLDataReader.GetOrdinal("Number")
                _Published = SQLDataReader.GetOrdinal("Published")
                _PublishedBy = SQLDataReader.GetOrdinal("PublishedBy")
                _PublishedBy_Name = SQLDataReader.GetOrdinal("PublishedBy_Name")
                _DefaultNameFormat = SQLDataReader.GetOrdinal("DefaultNameFormat")
                ' The merge-related columns start here. Each of the four gets its own cached
                ' position, in the same way as the document columns above.
                _DisableMerge = SQLDataReader.GetOrdinal("DisableMerge")
                _PhraseMergeType = SQLDataReader.GetOrdinal("PhraseMergeType")
                _PhraseMergeCustomFieldId = SQLDataReader.GetOrdinal("PhraseMergeCustomFieldId")
                _PhraseMergeCustomFieldValueString = SQLDataReader.GetOrdinal("PhraseMergeCustomFieldValueString")
            End Sub

            ''' <summary>
            ''' The Me qualifier used in this class behaves the same as the unqualified field access
            ''' in the other wrappers.
            ''' </summary>
            Public ReadOnly Property DocumentId As Integer
                Get
                    Return GetInteger(Me._DocumentId)
                End Get
            End Property

            Public ReadOnly Property RefNodeId As Integer
                Get
                    Return GetInteger(Me._RefNodeId)
                End Get
            End Property

            Public ReadOnly Property NodeType As Integer
                Get
                    Return GetInteger(Me._NodeType)
                End Get
            End Property

            Public ReadOnly Property FileId() As Integer
                Get
                    Return GetInteger(Me._FileId)
                End Get
            End Property

            Public ReadOnly Property Title() As String
                Get
                    Return GetString(Me._Title)
                End Get
            End Property

            ''' <summary>
            ''' Same conversion as the identity wrapper's GUID: the indexer's object goes through
            ''' ToString, so a NULL column yields DBNull's string form rather than Nothing.
            ''' </summary>
            Public ReadOnly Property GUID As String
                Get
                    Return Me.SQLDataReader(Me._GUID).ToString()
                End Get
            End Property

            Public ReadOnly Property CheckOutPath() As String
                Get
                    Return GetString(Me._CheckOutPath)
                End Get
            End Property

            Public ReadOnly Property CheckOutTo As Integer
                Get
                    Return GetInteger(Me._CheckOutTo)
                End Get
            End Property

            Public ReadOnly Property DocumentStoreId() As Integer
                Get
                    Return GetInteger(Me._DocumentStoreId)
                End Get
            End Property

            ''' <summary>
            ''' Deleted is read as a Boolean from the position cached in _Deleted.
            ''' </summary>
            Public ReadOnly Property Deleted() As Boolean
                Get
                    Return GetBoolean(Me._Deleted)
                End Get
            End Property

            Public ReadOnly Property Name As String
                Get
                    Return GetString(Me._Name)
                End Get
            End Property

            Public ReadOnly Property Extension As String
                Get
                    Return GetString(Me._Extension)
                End Get
            End Property

            ''' <summary>
            ''' Cached positions for all 32 names resolved in GetOrdinal. The ones after _Extension
            ''' are filled in by GetOrdinal like the rest, but no property in this class reads them.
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
            Private _PhraseMergeType As Integer
            Private _PhraseMergeCustomFieldId As Integer
            Private _PhraseMergeCustomFieldValueString As Integer
        End Class

#End Region

    End Class

End Namespace

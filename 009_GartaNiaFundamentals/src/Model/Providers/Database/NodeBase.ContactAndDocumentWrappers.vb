' Defines, inside the NodeBase partial class, private typed row readers over stored-procedure
' results, each inheriting Provider.StoredProcedureWrapperBase. Their constructors hand a
' Microsoft.Data.SqlClient.SqlDataReader to that base. Their GetOrdinal overrides look up each
' needed column by name on GartaNiaDB.SQLDataReader and keep the resulting position in a private
' Integer field. The read-only properties pass those positions to GartaNiaDB.GetInteger,
' GetString, GetBoolean or GetDateTime and store no value themselves, so every read calls the
' helper again. Ordinals therefore have to be resolved before any property is read, and
' GartaNiaDB.SQLDataReader has to stay on the result set those ordinals came from.
Namespace Model.Providers.Database
    Partial Public Class NodeBase
        Inherits Nodes.NodeBase

        Partial Private Class LoadByContactTypeId
            Inherits Provider.StoredProcedureWrapperBase

            ''' <summary>
            ''' Each private Integer field in these readers holds a column ordinal, not a column
            ''' value. The matching read-only property passes that ordinal to a GartaNiaDB helper,
            ''' which reads the column from the current row.
            ''' </summary>
            Public ReadOnly Property UrlAddress As String
                Get
                    ' The getter keeps no copy of the text. Reading UrlAddress before and after
                    ' the reader advances calls GetString twice and can return two different rows'
                    ' values.
                    Return GartaNiaDB.GetString(_UrlAddress)
                End Get
            End Property

            ''' <summary>
            ''' ContactTypeId goes through GetInteger, so callers get a number that can be compared
            ''' with the ContactTypeId exposed by ContactTypeNodeTreeLevel without conversion.
            ''' </summary>
            Public ReadOnly Property ContactTypeId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ContactTypeId)
                End Get
            End Property

            ''' <summary>
            ''' Created and LastEdited are returned as DateTime by GartaNiaDB.GetDateTime, but their
            ''' backing fields stay Integer because they store ordinals.
            ''' </summary>
            Public ReadOnly Property Created As DateTime
                Get
                    ' Created, CreatedBy and CreatedBy_Name form one audit group read from three
                    ' columns of the same row. LastEdited and its two companions below follow the
                    ' same shape.
                    Return GartaNiaDB.GetDateTime(_Created)
                End Get
            End Property

            ''' <summary>
            ''' CreatedBy comes back as the Integer user id. The readable name is not looked up from
            ''' it but read separately through CreatedBy_Name.
            ''' </summary>
            Public ReadOnly Property CreatedBy As Integer
                Get
                    Return GartaNiaDB.GetInteger(_CreatedBy)
                End Get
            End Property

            ''' <summary>
            ''' CreatedBy_Name is read through GetString from its own column, independent of the
            ''' CreatedBy ordinal, so changing one lookup never affects the other.
            ''' </summary>
            Public ReadOnly Property CreatedBy_Name As String
                Get
                    Return GartaNiaDB.GetString(_CreatedBy_Name)
                End Get
            End Property

            ''' <summary>
            ''' LastEdited uses GetDateTime like Created, but the two columns have separate
            ''' ordinals, so a row can report different creation and edit times.
            ''' </summary>
            Public ReadOnly Property LastEdited As DateTime
                Get
                    Return GartaNiaDB.GetDateTime(_LastEdited)
                End Get
            End Property

            ''' <summary>
            ''' LastEditedBy mirrors CreatedBy as an Integer id read through GetInteger.
            ''' </summary>
            Public ReadOnly Property LastEditedBy As Integer
                Get
                    Return GartaNiaDB.GetInteger(_LastEditedBy)
                End Get
            End Property

            ''' <summary>
            ''' LastEditedBy_Name pairs with LastEditedBy the way CreatedBy_Name pairs with
            ''' CreatedBy, giving the editor's name straight from the row.
            ''' </summary>
            Public ReadOnly Property LastEditedBy_Name As String
                Get
                    Return GartaNiaDB.GetString(_LastEditedBy_Name)
                End Get
            End Property

            ''' <summary>
            ''' CustomData is returned as an unparsed String. Any structure inside it is for the
            ''' caller to interpret.
            ''' </summary>
            Public ReadOnly Property CustomData As String
                Get
                    Return GartaNiaDB.GetString(_CustomData)
                End Get
            End Property

            ''' <summary>
            ''' Account is read as text through GetString. This reader does not split or validate
            ''' it.
            ''' </summary>
            Public ReadOnly Property Account As String
                Get
                    Return GartaNiaDB.GetString(_Account)
                End Get
            End Property

            ''' <summary>
            ''' SynchronizeSource is an Integer code read through GetInteger. The reader gives the
            ''' number no meaning.
            ''' </summary>
            Public ReadOnly Property SynchronizeSource As Integer
                Get
                    Return GartaNiaDB.GetInteger(_SynchronizeSource)
                End Get
            End Property

            ''' <summary>
            ''' SynchronizeIdentifier is text, so it is read with GetString even though it sits
            ''' beside the Integer SynchronizeSource.
            ''' </summary>
            Public ReadOnly Property SynchronizeIdentifier As String
                Get
                    Return GartaNiaDB.GetString(_SynchronizeIdentifier)
                End Get
            End Property

            ''' <summary>
            ''' IsPrimary goes through GetBoolean rather than GetInteger, so callers receive True or
            ''' False instead of a numeric flag.
            ''' </summary>
            Public ReadOnly Property IsPrimary As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_IsPrimary)
                End Get
            End Property

            ''' <summary>
            ''' ContactPersonsCount is read as a ready-made Integer from the row. Nothing in this
            ''' reader counts contact persons itself.
            ''' </summary>
            Public ReadOnly Property ContactPersonsCount As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ContactPersonsCount)
                End Get
            End Property

        End Class

        ''' <summary>
        ''' Reader for one level of the contact-type node tree. It binds fourteen columns from the
        ''' stored-procedure result and exposes each as a typed, read-only property.
        ''' </summary>
        Private Class ContactTypeNodeTreeLevel
            Inherits Provider.StoredProcedureWrapperBase
            ''' <summary>
            ''' The constructor only forwards the reader to the base wrapper. Columns are bound by
            ''' name in GetOrdinal, not here.
            ''' </summary>
            Public Sub New(ByVal dataReader As Microsoft.Data.SqlClient.SqlDataReader)
                ' Visual Basic requires MyBase.New to be the first statement of a derived
                ' constructor, so nothing in this class can run before the base wrapper receives
                ' the reader.
                MyBase.New(dataReader)
            End Sub
            ''' <summary>
            ''' Ordinals are looked up by column name, so the procedure can reorder its columns
            ''' without breaking this reader. Renaming or dropping a column makes
            ''' SqlDataReader.GetOrdinal throw IndexOutOfRangeException.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                ' These lookups use GartaNiaDB.SQLDataReader rather than the dataReader parameter
                ' of the constructor. That reader must therefore be on this result set when
                ' GetOrdinal runs, or the ordinals belong to another result.
                _ContactTypeId = GartaNiaDB.SQLDataReader.GetOrdinal("ContactTypeId")
                ' Each assignment overwrites its field. Running GetOrdinal again while the reader
                ' is on another result set therefore rebinds all fourteen positions together.
                _Description = GartaNiaDB.SQLDataReader.GetOrdinal("Description")
                _DesignId = GartaNiaDB.SQLDataReader.GetOrdinal("DesignId")
                _ProfileId = GartaNiaDB.SQLDataReader.GetOrdinal("ProfileId")
                _PersonDesignId = GartaNiaDB.SQLDataReader.GetOrdinal("PersonDesignId")
                _ContextMenuId = GartaNiaDB.SQLDataReader.GetOrdinal("ContextMenuId")
                _PropertiesMenuId = GartaNiaDB.SQLDataReader.GetOrdinal("PropertiesMenuId")
                _RibbonMenuId = GartaNiaDB.SQLDataReader.GetOrdinal("RibbonMenuId")
                ' _ExportList stays an Integer field although the ExportList property is Boolean,
                ' because the field stores where the column sits, not the flag.
                _ExportList = GartaNiaDB.SQLDataReader.GetOrdinal("ExportList")
                _ListIconId = GartaNiaDB.SQLDataReader.GetOrdinal("ListIconId")
                _CompanyIconId = GartaNiaDB.SQLDataReader.GetOrdinal("CompanyIconId")
                _PrimaryPersonIconId = GartaNiaDB.SQLDataReader.GetOrdinal("PrimaryPersonIconId")
                _PersonIconId = GartaNiaDB.SQLDataReader.GetOrdinal("PersonIconId")
                ' ColumnViewId is resolved last. If an earlier name is absent, GetOrdinal throws
                ' before this line, and the fields after the failing lookup keep whatever they
                ' held before the call.
                _ColumnViewId = GartaNiaDB.SQLDataReader.GetOrdinal("ColumnViewId")
            End Sub
            ''' <summary>
            ''' For example, if ContactTypeId is the first column of the result, _ContactTypeId
            ''' holds 0 and this getter asks GetInteger for column 0 of the current row.
            ''' </summary>
            Public ReadOnly Property ContactTypeId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ContactTypeId)
                End Get
            End Property
            ''' <summary>
            ''' Integer fields start at 0 in Visual Basic. Until GetOrdinal assigns this one,
            ''' ContactTypeId would read column 0, whatever that column is.
            ''' </summary>
            Private _ContactTypeId As Integer

            ''' <summary>
            ''' Description is the one text column of this reader. The other thirteen properties are
            ''' Integer ids, apart from the ExportList flag.
            ''' </summary>
            Public ReadOnly Property Description As String
                Get
                    Return GartaNiaDB.GetString(_Description)
                End Get
            End Property
            Private _Description As Integer

            ''' <summary>
            ''' DesignId and PersonDesignId are two separate Integer columns with their own
            ''' ordinals. Swapping their lookups in GetOrdinal would swap the values returned
            ''' without any error.
            ''' </summary>
            Public ReadOnly Property DesignId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_DesignId)
                End Get
            End Property
            Private _DesignId As Integer

            ''' <summary>
            ''' ProfileId is read as an Integer id through GetInteger, the same way
            ''' DocumentTypeNodeTreeLevel reads its ProfileId column.
            ''' </summary>
            Public ReadOnly Property ProfileId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ProfileId)
                End Get
            End Property
            Private _ProfileId As Integer

            Public ReadOnly Property PersonDesignId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_PersonDesignId)
                End Get
            End Property
            Private _PersonDesignId As Integer

            ''' <summary>
            ''' ContextMenuId, PropertiesMenuId and RibbonMenuId each read their own column.
            ''' DocumentTypeNodeTreeLevel binds the same three column names with the same Integer
            ''' type.
            ''' </summary>
            Public ReadOnly Property ContextMenuId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ContextMenuId)
                End Get
            End Property
            Private _ContextMenuId As Integer

            Public ReadOnly Property PropertiesMenuId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_PropertiesMenuId)
                End Get
            End Property
            Private _PropertiesMenuId As Integer

            Public ReadOnly Property RibbonMenuId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_RibbonMenuId)
                End Get
            End Property
            Private _RibbonMenuId As Integer

            ''' <summary>
            ''' The brackets around ExportList are legal for any identifier and leave the property
            ''' name unchanged.
            ''' </summary>
            Public ReadOnly Property [ExportList] As Boolean
                Get
                    ' ExportList is read as a Boolean flag, unlike the Integer id columns around
                    ' it.
                    Return GartaNiaDB.GetBoolean(_ExportList)
                End Get
            End Property
            Private _ExportList As Integer

            ''' <summary>
            ''' ListIconId, CompanyIconId, PrimaryPersonIconId and PersonIconId each come from a
            ''' separate column, so a row can name a different icon for each of the four.
            ''' </summary>
            Public ReadOnly Property ListIconId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ListIconId)
                End Get
            End Property
            Private _ListIconId As Integer

            Public ReadOnly Property CompanyIconId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_CompanyIconId)
                End Get
            End Property
            Private _CompanyIconId As Integer

            ''' <summary>
            ''' PrimaryPersonIconId and PersonIconId are distinct columns. Reading one never falls
            ''' back to the other in this reader.
            ''' </summary>
            Public ReadOnly Property PrimaryPersonIconId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_PrimaryPersonIconId)
                End Get
            End Property
            Private _PrimaryPersonIconId As Integer

            Public ReadOnly Property PersonIconId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_PersonIconId)
                End Get
            End Property
            Private _PersonIconId As Integer

            ''' <summary>
            ''' ColumnViewId is the last of the fourteen properties and matches the last lookup in
            ''' GetOrdinal.
            ''' </summary>
            Public ReadOnly Property ColumnViewId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ColumnViewId)
                End Get
            End Property
            Private _ColumnViewId As Integer

        End Class

#Region "FieldsByType"
        ''' <summary>
        ''' Reader for the field definitions of a type. It covers identity, base type, display
        ''' texts, two free-text columns (Values and Properties) and the created and edited audit
        ''' columns.
        ''' </summary>
        Private Class FieldsByType
            Inherits Provider.StoredProcedureWrapperBase
            ''' <summary>
            ''' The constructor adds nothing to the base wrapper. The thirteen column positions of
            ''' this class are assigned only in GetOrdinal.
            ''' </summary>
            Public Sub New(ByVal dataReader As Microsoft.Data.SqlClient.SqlDataReader)
                MyBase.New(dataReader)
            End Sub
            ''' <summary>
            ''' GetOrdinal binds thirteen columns by name, one per property. A property added here
            ''' needs both a field and a lookup line, or its field stays at 0.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                ' Id and BaseType are the only Integer columns besides the two audit user ids. The
                ' rest are text or DateTime.
                _Id = GartaNiaDB.SQLDataReader.GetOrdinal("Id")
                _BaseType = GartaNiaDB.SQLDataReader.GetOrdinal("BaseType")
                ' Name, Label and ToolTip are three independent text columns, so they can hold
                ' different text for the same field definition.
                _Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
                _Label = GartaNiaDB.SQLDataReader.GetOrdinal("Label")
                _ToolTip = GartaNiaDB.SQLDataReader.GetOrdinal("ToolTip")
                ' Values and Properties are exposed as plain strings. This reader does not parse
                ' any structure they may contain.
                _Values = GartaNiaDB.SQLDataReader.GetOrdinal("Values")
                _Properties = GartaNiaDB.SQLDataReader.GetOrdinal("Properties")
                ' Each audit pair carries both the user id (CreatedBy, LastEditedBy) and a
                ' separate *_Name column, so the display name comes from the same row.
                _Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
                _CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
                _CreatedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy_Name")
                _LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("LastEdited")
                _LastEditedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy")
                _LastEditedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy_Name")
            End Sub
            ''' <summary>
            ''' Id is read with GetInteger from the row the reader is on. After the reader moves,
            ''' the same property returns the next definition's id.
            ''' </summary>
            Public ReadOnly Property Id As Integer
                Get
                    Return GartaNiaDB.GetInteger(_Id)
                End Get
            End Property
            Private _Id As Integer

            ''' <summary>
            ''' BaseType is an Integer code. This reader returns it as is and does not map it to a
            ''' type.
            ''' </summary>
            Public ReadOnly Property BaseType As Integer
                Get
                    Return GartaNiaDB.GetInteger(_BaseType)
                End Get
            End Property
            Private _BaseType As Integer

            Public ReadOnly Property Name As String
                Get
                    Return GartaNiaDB.GetString(_Name)
                End Get
            End Property
            ''' <summary>
            ''' Like every field in this class, _Name holds a column position. The string itself is
            ''' fetched again on each read of Name.
            ''' </summary>
            Private _Name As Integer

            Public ReadOnly Property Label As String
                Get
                    Return GartaNiaDB.GetString(_Label)
                End Get
            End Property
            Private _Label As Integer

            ''' <summary>
            ''' ToolTip is read through GetString in the same way as Label, but from its own
            ''' ordinal.
            ''' </summary>
            Public ReadOnly Property ToolTip As String
                Get
                    Return GartaNiaDB.GetString(_ToolTip)
                End Get
            End Property
            Private _ToolTip As Integer

            ''' <summary>
            ''' Values is handed back exactly as GetString returns it. Splitting or parsing is left
            ''' to callers.
            ''' </summary>
            Public ReadOnly Property Values As String
                Get
                    Return GartaNiaDB.GetString(_Values)
                End Get
            End Property
            Private _Values As Integer

            ''' <summary>
            ''' Properties, like Values, is raw text. The two columns are bound separately and never
            ''' combined here.
            ''' </summary>
            Public ReadOnly Property Properties As String
                Get
                    Return GartaNiaDB.GetString(_Properties)
                End Get
            End Property
            Private _Properties As Integer

            ''' <summary>
            ''' Created goes through GetDateTime while its field _Created stays Integer, because the
            ''' field stores the column's position.
            ''' </summary>
            Public ReadOnly Property Created As DateTime
                Get
                    Return GartaNiaDB.GetDateTime(_Created)
                End Get
            End Property
            Private _Created As Integer

            Public ReadOnly Property CreatedBy As Integer
                Get
                    Return GartaNiaDB.GetInteger(_CreatedBy)
                End Get
            End Property
            Private _CreatedBy As Integer

            ''' <summary>
            ''' CreatedBy_Name and LastEditedBy_Name let callers show names without resolving the
            ''' Integer ids CreatedBy and LastEditedBy themselves.
            ''' </summary>
            Public ReadOnly Property CreatedBy_Name As String
                Get
                    Return GartaNiaDB.GetString(_CreatedBy_Name)
                End Get
            End Property
            Private _CreatedBy_Name As Integer

            ''' <summary>
            ''' LastEdited uses the same DateTime helper as Created but a separate ordinal, so the
            ''' two timestamps of a row are independent.
            ''' </summary>
            Public ReadOnly Property LastEdited As DateTime
                Get
                    Return GartaNiaDB.GetDateTime(_LastEdited)
                End Get
            End Property
            Private _LastEdited As Integer

            Public ReadOnly Property LastEditedBy As Integer
                Get
                    Return GartaNiaDB.GetInteger(_LastEditedBy)
                End Get
            End Property
            Private _LastEditedBy As Integer

            Public ReadOnly Property LastEditedBy_Name As String
                Get
                    Return GartaNiaDB.GetString(_LastEditedBy_Name)
                End Get
            End Property
            ''' <summary>
            ''' _LastEditedBy_Name is the last of the thirteen ordinal fields, matching the last
            ''' lookup in GetOrdinal.
            ''' </summary>
            Private _LastEditedBy_Name As Integer

        End Class
#End Region

#Region "GetDocumentCreateSingleLevel"
        ''' <summary>
        ''' Reader for one level of the tree offered when creating a document. Each row is a node
        ''' with its move permission, offline, status, lock, link and child-content columns.
        ''' </summary>
        Private Class GetDocumentCreateSingleLevel
            Inherits Provider.StoredProcedureWrapperBase
            ''' <summary>
            ''' Only the reader is forwarded here. The twenty-five ordinals stay 0 until GetOrdinal
            ''' assigns them.
            ''' </summary>
            Public Sub New(ByVal dataReader As Microsoft.Data.SqlClient.SqlDataReader)
                MyBase.New(dataReader)
            End Sub
            ''' <summary>
            ''' GetOrdinal resolves twenty-five columns, one per property. Lookups after a failing
            ''' one are never reached, so a reader whose GetOrdinal threw is only partly bound.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                ' An ordinal is the zero-based position of the column in the result. For example,
                ' if the procedure returns Id, Name and NodeType first, in that order, _Id holds
                ' 0, _Name holds 1 and _NodeType holds 2.
                _Id = GartaNiaDB.SQLDataReader.GetOrdinal("Id")
                _Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
                _NodeType = GartaNiaDB.SQLDataReader.GetOrdinal("NodeType")
                ' PermissionToMoveToThis is read as Integer here. DocumentShortCutMoveSingleLevel
                ' and GetFileFolderMoveSingleLevel read the same column name as Boolean, so
                ' callers of this class get a number, not a flag.
                _PermissionToMoveToThis = GartaNiaDB.SQLDataReader.GetOrdinal("PermissionToMoveToThis")
                ' IsImageFolder is read as Integer in every reader that binds it.
                _IsImageFolder = GartaNiaDB.SQLDataReader.GetOrdinal("IsImageFolder")
                _IsOffline = GartaNiaDB.SQLDataReader.GetOrdinal("IsOffline")
                ' FileId and OUId are also bound by DocumentShortCutMoveSingleLevel and
                ' GetFileFolderMoveSingleLevel, and each of those readers reads them as Integer.
                _FileId = GartaNiaDB.SQLDataReader.GetOrdinal("FileId")
                _OUId = GartaNiaDB.SQLDataReader.GetOrdinal("OUId")
                ' Number is bound here and later read through GetString, so callers receive text,
                ' not an Integer.
                _Number = GartaNiaDB.SQLDataReader.GetOrdinal("Number")
                ' DisplayNamePattern is returned as raw text. This reader does not apply the
                ' pattern to any other column.
                _DisplayNamePattern = GartaNiaDB.SQLDataReader.GetOrdinal("DisplayNamePattern")
                ' IsOffline is a Boolean while FullOffline is an Integer, so the two columns go
                ' through different GartaNiaDB helpers.
                _FullOffline = GartaNiaDB.SQLDataReader.GetOrdinal("FullOffline")
                ' Status and DocumentStatus are separate Integer columns with their own ordinals.
                ' Neither is derived from the other here.
                _Status = GartaNiaDB.SQLDataReader.GetOrdinal("Status")
                ' FileStatus_CannotManageFile is read as a Boolean through GetBoolean, unlike the
                ' Integer Status beside it.
                _FileStatus_CannotManageFile = GartaNiaDB.SQLDataReader.GetOrdinal("FileStatus_CannotManageFile")
                ' PublishedBy is read as an Integer id with the same helper used for the other id
                ' columns.
                _PublishedBy = GartaNiaDB.SQLDataReader.GetOrdinal("PublishedBy")
                ' Extension is plain text from its own column. This reader does not derive it from
                ' Name.
                _Extension = GartaNiaDB.SQLDataReader.GetOrdinal("Extension")
                ' Link is text while LinkType is an Integer code, so the two go through GetString
                ' and GetInteger respectively.
                _Link = GartaNiaDB.SQLDataReader.GetOrdinal("Link")
                _LinkType = GartaNiaDB.SQLDataReader.GetOrdinal("LinkType")
                ' HasDocumentsOrDocumentShortCuts is read as Boolean, while HasChildNodes on the
                ' next line is read as Integer.
                _HasDocumentsOrDocumentShortCuts = GartaNiaDB.SQLDataReader.GetOrdinal("HasDocumentsOrDocumentShortCuts")
                _HasChildNodes = GartaNiaDB.SQLDataReader.GetOrdinal("HasChildNodes")
                ' DocumentType is an Integer code read through GetInteger. This reader gives it no
                ' meaning.
                _DocumentType = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentType")
                _DocumentStatus = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentStatus")
                ' Locked is resolved after DocumentStatus here, though its property is declared
                ' earlier. Because every lookup is by name, the order in this method does not need
                ' to match the declaration order.
                _Locked = GartaNiaDB.SQLDataReader.GetOrdinal("Locked")
                ' ParentFileIsLocked and Locked are separate Boolean columns, so a node can report
                ' its own lock and its parent file's lock independently.
                _ParentFileIsLocked = GartaNiaDB.SQLDataReader.GetOrdinal("ParentFileIsLocked")
                ' HasWebPage is a Boolean flag, bound the same way in
                ' GetFileFolderMoveSingleLevel.
                _HasWebPage = GartaNiaDB.SQLDataReader.GetOrdinal("HasWebPage")
                ' FileTypeId is the twenty-fifth and last lookup. Neither
                ' DocumentShortCutMoveSingleLevel nor GetFileFolderMoveSingleLevel binds it.
                _FileTypeId = GartaNiaDB.SQLDataReader.GetOrdinal("FileTypeId")
            End Sub
            ''' <summary>
            ''' Id, Name and NodeType open this reader, DocumentShortCutMoveSingleLevel and
            ''' GetFileFolderMoveSingleLevel, with the same types in each: Integer, String, Integer.
            ''' </summary>
            Public ReadOnly Property Id As Integer
                Get
                    Return GartaNiaDB.GetInteger(_Id)
                End Get
            End Property
            Private _Id As Integer

            Public ReadOnly Property Name As String
                Get
                    Return GartaNiaDB.GetString(_Name)
                End Get
            End Property
            Private _Name As Integer

            Public ReadOnly Property NodeType As Integer
                Get
                    Return GartaNiaDB.GetInteger(_NodeType)
                End Get
            End Property
            Private _NodeType As Integer

            Public ReadOnly Property PermissionToMoveToThis As Integer
                Get
                    Return GartaNiaDB.GetInteger(_PermissionToMoveToThis)
                End Get
            End Property
            Private _PermissionToMoveToThis As Integer

            Public ReadOnly Property IsImageFolder As Integer
                Get
                    Return GartaNiaDB.GetInteger(_IsImageFolder)
                End Get
            End Property
            Private _IsImageFolder As Integer

            Public ReadOnly Property IsOffline As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_IsOffline)
                End Get
            End Property
            Private _IsOffline As Integer

            Public ReadOnly Property FileId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_FileId)
                End Get
            End Property
            Private _FileId As Integer

            Public ReadOnly Property OUId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_OUId)
                End Get
            End Property
            Private _OUId As Integer

            Public ReadOnly Property Number As String
                Get
                    Return GartaNiaDB.GetString(_Number)
                End Get
            End Property
            Private _Number As Integer

            Public ReadOnly Property DisplayNamePattern As String
                Get
                    Return GartaNiaDB.GetString(_DisplayNamePattern)
                End Get
            End Property
            Private _DisplayNamePattern As Integer

            ''' <summary>
            ''' FullOffline is returned as the Integer from its column. This reader does not combine
            ''' it with IsOffline.
            ''' </summary>
            Public ReadOnly Property FullOffline As Integer
                Get
                    Return GartaNiaDB.GetInteger(_FullOffline)
                End Get
            End Property
            Private _FullOffline As Integer

            Public ReadOnly Property Status As Integer
                Get
                    Return GartaNiaDB.GetInteger(_Status)
                End Get
            End Property
            Private _Status As Integer

            Public ReadOnly Property Locked As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_Locked)
                End Get
            End Property
            Private _Locked As Integer

            ''' <summary>
            ''' FileStatus_CannotManageFile comes from its own column, not from Status. The reader
            ''' does not compare the two.
            ''' </summary>
            Public ReadOnly Property FileStatus_CannotManageFile As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_FileStatus_CannotManageFile)
                End Get
            End Property
            Private _FileStatus_CannotManageFile As Integer

            Public ReadOnly Property PublishedBy As Integer
                Get
                    Return GartaNiaDB.GetInteger(_PublishedBy)
                End Get
            End Property
            Private _PublishedBy As Integer

            Public ReadOnly Property Extension As String
                Get
                    Return GartaNiaDB.GetString(_Extension)
                End Get
            End Property
            Private _Extension As Integer

            Public ReadOnly Property Link As String
                Get
                    Return GartaNiaDB.GetString(_Link)
                End Get
            End Property
            Private _Link As Integer

            ''' <summary>
            ''' LinkType is an Integer code returned without any check against Link.
            ''' </summary>
            Public ReadOnly Property LinkType As Integer
                Get
                    Return GartaNiaDB.GetInteger(_LinkType)
                End Get
            End Property
            Private _LinkType As Integer

            Public ReadOnly Property HasDocumentsOrDocumentShortCuts As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_HasDocumentsOrDocumentShortCuts)
                End Get
            End Property
            Private _HasDocumentsOrDocumentShortCuts As Integer

            ''' <summary>
            ''' HasChildNodes returns an Integer, so callers test it numerically rather than as True
            ''' or False.
            ''' </summary>
            Public ReadOnly Property HasChildNodes As Integer
                Get
                    Return GartaNiaDB.GetInteger(_HasChildNodes)
                End Get
            End Property
            Private _HasChildNodes As Integer

            ''' <summary>
            ''' DocumentType and DocumentStatus are both returned as raw Integer codes through
            ''' GetInteger.
            ''' </summary>
            Public ReadOnly Property DocumentType As Integer
                Get
                    Return GartaNiaDB.GetInteger(_DocumentType)
                End Get
            End Property
            Private _DocumentType As Integer

            Public ReadOnly Property DocumentStatus As Integer
                Get
                    Return GartaNiaDB.GetInteger(_DocumentStatus)
                End Get
            End Property
            Private _DocumentStatus As Integer

            ''' <summary>
            ''' ParentFileIsLocked is read as a Boolean from its own column. It is not derived from
            ''' Locked.
            ''' </summary>
            Public ReadOnly Property ParentFileIsLocked As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_ParentFileIsLocked)
                End Get
            End Property
            Private _ParentFileIsLocked As Integer

            Public ReadOnly Property HasWebPage As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_HasWebPage)
                End Get
            End Property
            Private _HasWebPage As Integer

            ''' <summary>
            ''' FileTypeId is an Integer id read through GetInteger from the last column bound in
            ''' GetOrdinal.
            ''' </summary>
            Public ReadOnly Property FileTypeId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_FileTypeId)
                End Get
            End Property
            ''' <summary>
            ''' Like every field here, _FileTypeId starts at 0. A read before GetOrdinal would
            ''' request column 0, for example Id's column if Id comes first.
            ''' </summary>
            Private _FileTypeId As Integer

        End Class
#End Region

        ''' <summary>
        ''' Reader for one level of the document-flow-type tree. It binds only two columns.
        ''' </summary>
        Private Class DocumentFlowTypeNodeTreeLevel
            Inherits Provider.StoredProcedureWrapperBase
            ''' <summary>
            ''' The constructor only forwards the reader. The two positions are set in GetOrdinal.
            ''' </summary>
            Public Sub New(ByVal dataReader As Microsoft.Data.SqlClient.SqlDataReader)
                MyBase.New(dataReader)
            End Sub
            Protected Overrides Sub GetOrdinal()
                ' DocumentFlowTypeId is the sole Integer column of this reader, read through
                ' GetInteger.
                _DocumentFlowTypeId = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentFlowTypeId")
                ' Name is the only text column bound here, and it feeds the Description property
                ' below.
                _Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
            End Sub
            ''' <summary>
            ''' DocumentFlowTypeId and Description are the two properties of this reader, matching
            ''' the two lookups in GetOrdinal.
            ''' </summary>
            Public ReadOnly Property DocumentFlowTypeId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_DocumentFlowTypeId)
                End Get
            End Property
            Private _DocumentFlowTypeId As Integer

            ''' <summary>
            ''' Description returns the Name column through _Name. This result has no Description
            ''' column.
            ''' </summary>
            Public ReadOnly Property Description As String
                Get
                    Return GartaNiaDB.GetString(_Name)
                End Get
            End Property
            ''' <summary>
            ''' _Name is read only by the Description getter. No property in this class is named
            ''' Name.
            ''' </summary>
            Private _Name As Integer

        End Class

#Region "DocumentShortCutMoveSingleLevel"
        ''' <summary>
        ''' Reader for target nodes when moving a document shortcut. It adds AllowedCreateDocument
        ''' and binds none of the offline, link or child-content columns that
        ''' GetDocumentCreateSingleLevel reads.
        ''' </summary>
        Private Class DocumentShortCutMoveSingleLevel
            Inherits Provider.StoredProcedureWrapperBase
            ''' <summary>
            ''' The reader is forwarded unchanged. The twelve column positions are assigned in
            ''' GetOrdinal.
            ''' </summary>
            Public Sub New(ByVal dataReader As Microsoft.Data.SqlClient.SqlDataReader)
                MyBase.New(dataReader)
            End Sub
            ''' <summary>
            ''' GetOrdinal binds twelve columns, one per property. Eleven of the names also appear
            ''' in GetDocumentCreateSingleLevel, and AllowedCreateDocument is the added one.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _Id = GartaNiaDB.SQLDataReader.GetOrdinal("Id")
                _Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
                _NodeType = GartaNiaDB.SQLDataReader.GetOrdinal("NodeType")
                _PermissionToMoveToThis = GartaNiaDB.SQLDataReader.GetOrdinal("PermissionToMoveToThis")
                _IsImageFolder = GartaNiaDB.SQLDataReader.GetOrdinal("IsImageFolder")
                _FileId = GartaNiaDB.SQLDataReader.GetOrdinal("FileId")
                _OUId = GartaNiaDB.SQLDataReader.GetOrdinal("OUId")
                _Number = GartaNiaDB.SQLDataReader.GetOrdinal("Number")
                _DisplayNamePattern = GartaNiaDB.SQLDataReader.GetOrdinal("DisplayNamePattern")
                _Status = GartaNiaDB.SQLDataReader.GetOrdinal("Status")
                _AllowedCreateDocument = GartaNiaDB.SQLDataReader.GetOrdinal("AllowedCreateDocument")
                ' Locked is read as Boolean, as in GetDocumentCreateSingleLevel and
                ' GetFileFolderMoveSingleLevel.
                _Locked = GartaNiaDB.SQLDataReader.GetOrdinal("Locked")
            End Sub
            Public ReadOnly Property Id As Integer
                Get
                    Return GartaNiaDB.GetInteger(_Id)
                End Get
            End Property
            Private _Id As Integer

            Public ReadOnly Property Name As String
                Get
                    Return GartaNiaDB.GetString(_Name)
                End Get
            End Property
            Private _Name As Integer

            Public ReadOnly Property NodeType As Integer
                Get
                    Return GartaNiaDB.GetInteger(_NodeType)
                End Get
            End Property
            Private _NodeType As Integer

            ''' <summary>
            ''' In this reader PermissionToMoveToThis is a Boolean, unlike the Integer of the same
            ''' name in GetDocumentCreateSingleLevel.
            ''' </summary>
            Public ReadOnly Property PermissionToMoveToThis As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_PermissionToMoveToThis)
                End Get
            End Property
            Private _PermissionToMoveToThis As Integer

            Public ReadOnly Property IsImageFolder As Integer
                Get
                    Return GartaNiaDB.GetInteger(_IsImageFolder)
                End Get
            End Property
            Private _IsImageFolder As Integer

            Public ReadOnly Property FileId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_FileId)
                End Get
            End Property
            Private _FileId As Integer

            Public ReadOnly Property OUId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_OUId)
                End Get
            End Property
            Private _OUId As Integer

            ''' <summary>
            ''' Number is text here too, read with GetString as in GetDocumentCreateSingleLevel.
            ''' </summary>
            Public ReadOnly Property Number As String
                Get
                    Return GartaNiaDB.GetString(_Number)
                End Get
            End Property
            Private _Number As Integer

            Public ReadOnly Property DisplayNamePattern As String
                Get
                    Return GartaNiaDB.GetString(_DisplayNamePattern)
                End Get
            End Property
            Private _DisplayNamePattern As Integer

            ''' <summary>
            ''' Status is an Integer code, as in GetDocumentCreateSingleLevel and
            ''' GetFileFolderMoveSingleLevel.
            ''' </summary>
            Public ReadOnly Property Status As Integer
                Get
                    Return GartaNiaDB.GetInteger(_Status)
                End Get
            End Property
            Private _Status As Integer

            Public ReadOnly Property Locked As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_Locked)
                End Get
            End Property
            Private _Locked As Integer

            ''' <summary>
            ''' AllowedCreateDocument is read as a Boolean flag per target node.
            ''' </summary>
            Public ReadOnly Property AllowedCreateDocument As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_AllowedCreateDocument)
                End Get
            End Property
            ''' <summary>
            ''' _AllowedCreateDocument is the one field here whose column name
            ''' GetDocumentCreateSingleLevel does not look up.
            ''' </summary>
            Private _AllowedCreateDocument As Integer

        End Class
#End Region

        ''' <summary>
        ''' Reader for document stores. The location columns (Path, Url, Server, Database) and the
        ''' account columns (UserName, Domain, Password) all come back as strings; only Id and Type
        ''' are Integer.
        ''' </summary>
        Private Class DocumentStoreNodeTreeLevel
            Inherits Provider.StoredProcedureWrapperBase
            ''' <summary>
            ''' The constructor forwards the reader. The eleven ordinals of this class are set only
            ''' in GetOrdinal.
            ''' </summary>
            Public Sub New(ByVal dataReader As Microsoft.Data.SqlClient.SqlDataReader)
                MyBase.New(dataReader)
            End Sub
            ''' <summary>
            ''' GetOrdinal binds eleven columns. Each is exposed through a String property except Id
            ''' and Type.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _Id = GartaNiaDB.SQLDataReader.GetOrdinal("Id")
                _Path = GartaNiaDB.SQLDataReader.GetOrdinal("Path")
                ' The field _Alias needs no brackets because the underscore makes it a different
                ' identifier from the keyword.
                _Alias = GartaNiaDB.SQLDataReader.GetOrdinal("Alias")
                _Type = GartaNiaDB.SQLDataReader.GetOrdinal("Type")
                ' UserName, Domain and Password are bound one after another but kept as three
                ' separate ordinals, so each property returns only its own column.
                _UserName = GartaNiaDB.SQLDataReader.GetOrdinal("UserName")
                _Domain = GartaNiaDB.SQLDataReader.GetOrdinal("Domain")
                ' Password is read through GetString like the other text columns. This reader
                ' applies no transformation to it.
                _Password = GartaNiaDB.SQLDataReader.GetOrdinal("Password")
                ' Url, Server and Database are three independent location columns. The reader does
                ' not build any of them from the others.
                _Url = GartaNiaDB.SQLDataReader.GetOrdinal("Url")
                _Server = GartaNiaDB.SQLDataReader.GetOrdinal("Server")
                _Database = GartaNiaDB.SQLDataReader.GetOrdinal("Database")
                ' Name is bound last and kept apart from Alias, so the two text values can differ
                ' for the same store.
                _Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
            End Sub
            Public ReadOnly Property Id As Integer
                Get
                    Return GartaNiaDB.GetInteger(_Id)
                End Get
            End Property
            Private _Id As Integer

            ''' <summary>
            ''' Path is returned as stored. Nothing here joins it with Url or Server.
            ''' </summary>
            Public ReadOnly Property Path As String
                Get
                    Return GartaNiaDB.GetString(_Path)
                End Get
            End Property
            Private _Path As Integer

            ''' <summary>
            ''' The brackets are required here. Alias is a Visual Basic keyword, and without them
            ''' the declaration does not compile.
            ''' </summary>
            Public ReadOnly Property [Alias] As String
                Get
                    Return GartaNiaDB.GetString(_Alias)
                End Get
            End Property
            Private _Alias As Integer

            ''' <summary>
            ''' Type is read as an Integer code. This reader gives it no further interpretation.
            ''' </summary>
            Public ReadOnly Property Type As Integer
                Get
                    Return GartaNiaDB.GetInteger(_Type)
                End Get
            End Property
            Private _Type As Integer

            Public ReadOnly Property UserName As String
                Get
                    Return GartaNiaDB.GetString(_UserName)
                End Get
            End Property
            Private _UserName As Integer

            Public ReadOnly Property Domain As String
                Get
                    Return GartaNiaDB.GetString(_Domain)
                End Get
            End Property
            Private _Domain As Integer

            Public ReadOnly Property Password As String
                Get
                    Return GartaNiaDB.GetString(_Password)
                End Get
            End Property
            Private _Password As Integer

            Public ReadOnly Property Url As String
                Get
                    Return GartaNiaDB.GetString(_Url)
                End Get
            End Property
            Private _Url As Integer

            Public ReadOnly Property Server As String
                Get
                    Return GartaNiaDB.GetString(_Server)
                End Get
            End Property
            Private _Server As Integer

            Public ReadOnly Property Database As String
                Get
                    Return GartaNiaDB.GetString(_Database)
                End Get
            End Property
            Private _Database As Integer

            Public ReadOnly Property Name As String
                Get
                    Return GartaNiaDB.GetString(_Name)
                End Get
            End Property
            Private _Name As Integer

        End Class

        ''' <summary>
        ''' Reader for one level of the document-type tree. Apart from Description, every column is
        ''' an Integer id or code: design, profile, address format, three menu ids and
        ''' DocumentTypeUsage.
        ''' </summary>
        Private Class DocumentTypeNodeTreeLevel
            Inherits Provider.StoredProcedureWrapperBase
            ''' <summary>
            ''' The constructor forwards the reader. The nine ordinals are filled in GetOrdinal.
            ''' </summary>
            Public Sub New(ByVal dataReader As Microsoft.Data.SqlClient.SqlDataReader)
                MyBase.New(dataReader)
            End Sub
            ''' <summary>
            ''' Nine lookups, one per property, in the same order as the property declarations
            ''' below.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _DocumentTypeId = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentTypeId")
                _Description = GartaNiaDB.SQLDataReader.GetOrdinal("Description")
                _DesignId = GartaNiaDB.SQLDataReader.GetOrdinal("DesignId")
                _ProfileId = GartaNiaDB.SQLDataReader.GetOrdinal("ProfileId")
                ' AddressFormatId and DocumentTypeUsage have no counterpart in
                ' ContactTypeNodeTreeLevel, which otherwise binds the same Description, design,
                ' profile and menu columns.
                _AddressFormatId = GartaNiaDB.SQLDataReader.GetOrdinal("AddressFormatId")
                _ContextMenuId = GartaNiaDB.SQLDataReader.GetOrdinal("ContextMenuId")
                _PropertiesMenuId = GartaNiaDB.SQLDataReader.GetOrdinal("PropertiesMenuId")
                _RibbonMenuId = GartaNiaDB.SQLDataReader.GetOrdinal("RibbonMenuId")
                ' DocumentTypeUsage is read as an Integer code. The reader does not interpret it.
                _DocumentTypeUsage = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentTypeUsage")
            End Sub
            Public ReadOnly Property DocumentTypeId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_DocumentTypeId)
                End Get
            End Property
            Private _DocumentTypeId As Integer

            ''' <summary>
            ''' Description comes from a real Description column here, unlike
            ''' DocumentFlowTypeNodeTreeLevel, where it is read from Name.
            ''' </summary>
            Public ReadOnly Property Description As String
                Get
                    Return GartaNiaDB.GetString(_Description)
                End Get
            End Property
            Private _Description As Integer

            Public ReadOnly Property DesignId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_DesignId)
                End Get
            End Property
            Private _DesignId As Integer

            Public ReadOnly Property ProfileId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ProfileId)
                End Get
            End Property
            Private _ProfileId As Integer

            Public ReadOnly Property AddressFormatId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_AddressFormatId)
                End Get
            End Property
            Private _AddressFormatId As Integer

            Public ReadOnly Property ContextMenuId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ContextMenuId)
                End Get
            End Property
            Private _ContextMenuId As Integer

            Public ReadOnly Property PropertiesMenuId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_PropertiesMenuId)
                End Get
            End Property
            Private _PropertiesMenuId As Integer

            Public ReadOnly Property RibbonMenuId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_RibbonMenuId)
                End Get
            End Property
            Private _RibbonMenuId As Integer

            Public ReadOnly Property DocumentTypeUsage As Integer
                Get
                    Return GartaNiaDB.GetInteger(_DocumentTypeUsage)
                End Get
            End Property
            ''' <summary>
            ''' _DocumentTypeUsage is the last of the nine ordinal fields.
            ''' </summary>
            Private _DocumentTypeUsage As Integer

        End Class

        ''' <summary>
        ''' Reader for e-mail address types. It has three Boolean visibility flags, for company,
        ''' person and user, plus a Locked flag.
        ''' </summary>
        Private Class EmailTypeNodeTreeLevel
            Inherits Provider.StoredProcedureWrapperBase
            ''' <summary>
            ''' The constructor forwards the reader. The seven ordinals are assigned in GetOrdinal.
            ''' </summary>
            Public Sub New(ByVal dataReader As Microsoft.Data.SqlClient.SqlDataReader)
                MyBase.New(dataReader)
            End Sub
            ''' <summary>
            ''' Seven lookups, one per property. Each ordinal is used by exactly one getter.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _EmailAddressTypeId = GartaNiaDB.SQLDataReader.GetOrdinal("EmailAddressTypeId")
                _Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
                ' OutlookType is read as an Integer code, not a flag.
                _OutlookType = GartaNiaDB.SQLDataReader.GetOrdinal("OutlookType")
                ' ShowOnCompany, ShowOnPerson and ShowOnUser are three independent columns, so a
                ' row can set any combination of the three flags.
                _ShowOnCompany = GartaNiaDB.SQLDataReader.GetOrdinal("ShowOnCompany")
                _ShowOnPerson = GartaNiaDB.SQLDataReader.GetOrdinal("ShowOnPerson")
                _ShowOnUser = GartaNiaDB.SQLDataReader.GetOrdinal("ShowOnUser")
                ' Locked is read as a Boolean, like the three ShowOn flags.
                _Locked = GartaNiaDB.SQLDataReader.GetOrdinal("Locked")
            End Sub
            ''' <summary>
            ''' EmailAddressTypeId is the Integer id of the row, read through GetInteger.
            ''' </summary>
            Public ReadOnly Property EmailAddressTypeId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_EmailAddressTypeId)
                End Get
            End Property
            Private _EmailAddressTypeId As Integer

            ''' <summary>
            ''' Name is the type's text, read with GetString from its own ordinal.
            ''' </summary>
            Public ReadOnly Property Name As String
                Get
                    Return GartaNiaDB.GetString(_Name)
                End Get
            End Property
            Private _Name As Integer

            Public ReadOnly Property OutlookType As Integer
                Get
                    Return GartaNiaDB.GetInteger(_OutlookType)
                End Get
            End Property
            Private _OutlookType As Integer

            Public ReadOnly Property ShowOnCompany As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_ShowOnCompany)
                End Get
            End Property
            Private _ShowOnCompany As Integer

            Public ReadOnly Property ShowOnPerson As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_ShowOnPerson)
                End Get
            End Property
            Private _ShowOnPerson As Integer

            Public ReadOnly Property ShowOnUser As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_ShowOnUser)
                End Get
            End Property
            Private _ShowOnUser As Integer

            Public ReadOnly Property Locked As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_Locked)
                End Get
            End Property
            Private _Locked As Integer

        End Class

        ''' <summary>
        ''' Reader for target nodes when moving files or folders. It binds a HasChildren column
        ''' where the document readers bind HasChildNodes.
        ''' </summary>
        Private Class GetFileFolderMoveSingleLevel
            Inherits Provider.StoredProcedureWrapperBase
            ''' <summary>
            ''' The constructor forwards the reader. The sixteen ordinals are assigned in
            ''' GetOrdinal.
            ''' </summary>
            Public Sub New(ByVal dataReader As Microsoft.Data.SqlClient.SqlDataReader)
                MyBase.New(dataReader)
            End Sub
            ''' <summary>
            ''' Sixteen lookups, one per property. Unlike GetDocumentCreateSingleLevel, this reader
            ''' binds no link, extension or document-type columns.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _Id = GartaNiaDB.SQLDataReader.GetOrdinal("Id")
                _Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
                _NodeType = GartaNiaDB.SQLDataReader.GetOrdinal("NodeType")
                ' HasChildren is read as Integer, so callers compare it as a number.
                _HasChildren = GartaNiaDB.SQLDataReader.GetOrdinal("HasChildren")
                ' PermissionToMoveToThis feeds a Boolean property here, matching
                ' DocumentShortCutMoveSingleLevel.
                _PermissionToMoveToThis = GartaNiaDB.SQLDataReader.GetOrdinal("PermissionToMoveToThis")
                _IsImageFolder = GartaNiaDB.SQLDataReader.GetOrdinal("IsImageFolder")
                ' IsOffline and FullOffline are both bound here, with the same Boolean and Integer
                ' split as in GetDocumentCreateSingleLevel.
                _IsOffline = GartaNiaDB.SQLDataReader.GetOrdinal("IsOffline")
                _FileId = GartaNiaDB.SQLDataReader.GetOrdinal("FileId")
                _OUId = GartaNiaDB.SQLDataReader.GetOrdinal("OUId")
                _FullOffline = GartaNiaDB.SQLDataReader.GetOrdinal("FullOffline")
                _Status = GartaNiaDB.SQLDataReader.GetOrdinal("Status")
                _Locked = GartaNiaDB.SQLDataReader.GetOrdinal("Locked")
                ' Number and DisplayNamePattern come after Locked here but are still text columns
                ' read through GetString.
                _Number = GartaNiaDB.SQLDataReader.GetOrdinal("Number")
                _DisplayNamePattern = GartaNiaDB.SQLDataReader.GetOrdinal("DisplayNamePattern")
                ' HasWebPage and ParentFileIsLocked are resolved last here but read as Boolean, as
                ' in GetDocumentCreateSingleLevel.
                _HasWebPage = GartaNiaDB.SQLDataReader.GetOrdinal("HasWebPage")
                _ParentFileIsLocked = GartaNiaDB.SQLDataReader.GetOrdinal("ParentFileIsLocked")
            End Sub
            Public ReadOnly Property Id As Integer
                Get
                    Return GartaNiaDB.GetInteger(_Id)
                End Get
            End Property
            Private _Id As Integer

            Public ReadOnly Property Name As String
                Get
                    Return GartaNiaDB.GetString(_Name)
                End Get
            End Property
            Private _Name As Integer

            Public ReadOnly Property NodeType As Integer
                Get
                    Return GartaNiaDB.GetInteger(_NodeType)
                End Get
            End Property
            Private _NodeType As Integer

            Public ReadOnly Property HasChildren As Integer
                Get
                    Return GartaNiaDB.GetInteger(_HasChildren)
                End Get
            End Property
            Private _HasChildren As Integer

            Public ReadOnly Property PermissionToMoveToThis As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_PermissionToMoveToThis)
                End Get
            End Property
            Private _PermissionToMoveToThis As Integer

            Public ReadOnly Property IsImageFolder As Integer
                Get
                    Return GartaNiaDB.GetInteger(_IsImageFolder)
                End Get
            End Property
            Private _IsImageFolder As Integer

            Public ReadOnly Property IsOffline As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_IsOffline)
                End Get
            End Property
            Private _IsOffline As Integer

            ''' <summary>
            ''' FileId keeps its Integer type here, as in the other node readers.
            ''' </summary>
            Public ReadOnly Property FileId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_FileId)
                End Get
            End Property
            Private _FileId As Integer

            Public ReadOnly Property OUId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_OUId)
                End Get
            End Property
            Private _OUId As Integer

            Public ReadOnly Property FullOffline As Integer
                Get
                    Return GartaNiaDB.GetInteger(_FullOffline)
                End Get
            End Property
            Private _FullOffline As Integer

            Public ReadOnly Property Status As Integer
                Get
                    Return GartaNiaDB.GetInteger(_Status)
                End Get
            End Property
            Private _Status As Integer

            Public ReadOnly Property Locked As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_Locked)
                End Get
            End Property
            Private _Locked As Integer

            Public ReadOnly Property Number As String
                Get
                    Return GartaNiaDB.GetString(_Number)
                End Get
            End Property
            Private _Number As Integer

            Public ReadOnly Property DisplayNamePattern As String
                Get
                    Return GartaNiaDB.GetString(_DisplayNamePattern)
                End Get
            End Property
            Private _DisplayNamePattern As Integer

            ''' <summary>
            ''' HasWebPage and ParentFileIsLocked are declared last, matching their lookup order in
            ''' GetOrdinal.
            ''' </summary>
            Public ReadOnly Property HasWebPage As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_HasWebPage)
                End Get
            End Property
            Private _HasWebPage As Integer

            Public ReadOnly Property ParentFileIsLocked As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_ParentFileIsLocked)
                End Get
            End Property
            ''' <summary>
            ''' _ParentFileIsLocked is the last of the sixteen ordinal fields of this reader.
            ''' </summary>
            Private _ParentFileIsLocked As Integer

        End Class
#Region "GetFileMoveSingleLevel"
        Partial Private Class GetFileMoveSingleLevel
            Inherits Provider.StoredProcedureWrapperBase


            ''' <summary>
            ''' The constructor only forwards the reader to the base wrapper, as in the other
            ''' readers.
            ''' </summary>
            Public Sub New(ByVal dataReader As Microsoft.Data.SqlClient.SqlDataReader)
                ' MyBase.New must come first in a Visual Basic constructor, so the reader reaches
                ' the base wrapper before anything else runs.
                MyBase.New(dataReader)
            End Sub

            ''' <summary>
            ''' Each of these fields holds a column ordinal for the column of the same name, as in
            ''' the other readers.
            ''' </summary>
            Private _Id As Integer
            ''' <summary>
            ''' _Name and _NodeType sit beside _Id as in the other node readers. Each is a position
            ''' that stays 0 until assigned.
            ''' </summary>
            Private _Name As Integer
            Private _NodeType As Integer
            ''' <summary>
            ''' This reader declares both HasChildren and HasChildNodes, so it keeps a separate
            ''' ordinal for each column.
            ''' </summary>
            Private _HasChildren As Integer
            ''' <summary>
            ''' _PermissionToMoveToThis holds only a position. In the other readers, the helper that
            ''' reads it decides whether the column comes back as Integer or Boolean.
            ''' </summary>
            Private _PermissionToMoveToThis As Integer
            Private _IsImageFolder As Integer
            ''' <summary>
            ''' _IsOffline and _FullOffline are kept as two separate positions here too.
            ''' </summary>
            Private _IsOffline As Integer
            Private _FileId As Integer
            Private _OUId As Integer
            ''' <summary>
            ''' _Number and _DisplayNamePattern hold positions of columns that the other readers
            ''' read as text.
            ''' </summary>
            Private _Number As Integer
            Private _DisplayNamePattern As Integer
            Private _FullOffline As Integer
            Private _Status As Integer
            ''' <summary>
            ''' _HasDocumentsOrDocumentShortCuts also appears in GetDocumentCreateSingleLevel, where
            ''' its column is read through GetBoolean.
            ''' </summary>
            Private _HasDocumentsOrDocumentShortCuts As Integer
            Private _HasChildNodes As Integer
            ''' <summary>
            ''' _HasWebPage is the last of the sixteen ordinal fields in this list.
            ''' </summary>
            Private _HasWebPage As Integer

        End Class
#End Region

    End Class

End Namespace

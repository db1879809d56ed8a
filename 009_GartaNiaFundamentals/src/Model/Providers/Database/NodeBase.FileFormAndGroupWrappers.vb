' Gives typed, read-only access to the columns of SqlDataReader results for file moves, file
' types, form-folder moves, forms, notification types, user groups, icon folders and journal
' items, with one nested wrapper class for each result shape. Each wrapper overrides GetOrdinal to
' turn column names into zero-based positions, which it keeps in Integer fields. Its properties
' pass those positions to the base helpers GetInteger, GetString, GetBoolean or GetDateTime to get
' the value. Because the lookup is by name, the result's column order does not matter. Every name
' that is looked up must exist, or SqlDataReader.GetOrdinal throws IndexOutOfRangeException at
' that line.
Imports GartaNia.CommonClasses.HelperClasses
Imports GartaNia.Fundamentals.DataInformation.OrganizationalUnit
Imports GartaNia.Fundamentals.DataInformation.OrgUnit
Imports GartaNia.Fundamentals.General
Imports GartaNia.Fundamentals.Services
Imports GartaNia.CommonEnums
Imports GartaNia.Fundamentals.Model.DesignEngineering
Imports GartaNia.Fundamentals.Security
Imports GartaNia.CyberArk
Imports Microsoft.Data.SqlClient

Namespace Model.Providers.Database
  Partial Public Class NodeBase
    Inherits Nodes.NodeBase

#Region "Methods"

#Region "GetFileMoveSingleLevel"
    Partial Private Class GetFileMoveSingleLevel
      Inherits Provider.StoredProcedureWrapperBase

      ''' <summary>
      ''' Resolves each column name to its position in the result set, so the getters below index by
      ''' number instead of searching by name. SqlDataReader.GetOrdinal throws
      ''' IndexOutOfRangeException for a name the result does not contain, so every column listed
      ''' here must be returned. Extra columns or a different column order do no harm.
      ''' </summary>
      Protected Overrides Sub GetOrdinal()
        ' Worked example: a result whose columns come back as Name, Id, NodeType gives _Name = 0,
        ' _Id = 1 and _NodeType = 2, and each getter then reads its own position. The reader tries
        ' an exact match first and then a case-insensitive one, so a column returned as id still
        ' resolves to _Id.
        _Id = SQLDataReader.GetOrdinal("Id")
        _Name = SQLDataReader.GetOrdinal("Name")
        _NodeType = SQLDataReader.GetOrdinal("NodeType")
        _HasChildren = SQLDataReader.GetOrdinal("HasChildren")
        _PermissionToMoveToThis = SQLDataReader.GetOrdinal("PermissionToMoveToThis")
        _IsImageFolder = SQLDataReader.GetOrdinal("IsImageFolder")
        _IsOffline = SQLDataReader.GetOrdinal("IsOffline")
        _FileId = SQLDataReader.GetOrdinal("FileId")

        ' The lookups run top to bottom and stop at the first absent name. If OUId were missing,
        ' the exception is raised here and every field below keeps its earlier value, which is 0
        ' on a new object.
        _OUId = SQLDataReader.GetOrdinal("OUId")
        _Number = SQLDataReader.GetOrdinal("Number")
        _DisplayNamePattern = SQLDataReader.GetOrdinal("DisplayNamePattern")
        _FullOffline = SQLDataReader.GetOrdinal("FullOffline")
        _Status = SQLDataReader.GetOrdinal("Status")
        ' HasDocumentsOrDocumentShortCuts and HasChildNodes are looked up here but not by
        ' GetFormFolderMoveSingleLevel, so a result meant for that wrapper cannot be read through
        ' this one.
        _HasDocumentsOrDocumentShortCuts = SQLDataReader.GetOrdinal("HasDocumentsOrDocumentShortCuts")
        _HasChildNodes = SQLDataReader.GetOrdinal("HasChildNodes")
        _HasWebPage = SQLDataReader.GetOrdinal("HasWebPage")
      End Sub

      ''' <summary>
      ''' Nothing is cached here. Every get passes the stored ordinal to the base helper, so the
      ''' property must not be read before GetOrdinal has set the field.
      ''' </summary>
      Public ReadOnly Property Id As Integer
        Get
          Return GetInteger(_Id)
        End Get
      End Property

      Public ReadOnly Property Name As String
        Get
          ' Name comes back through GetString exactly as the column holds it. Nothing here trims
          ' or formats it.
          Return GetString(_Name)
        End Get
      End Property

      Public ReadOnly Property NodeType As Integer
        Get
          ' NodeType is the raw integer from the row. Any mapping to a kind of node happens in the
          ' caller.
          Return GetInteger(_NodeType)
        End Get
      End Property

      Public ReadOnly Property HasChildren As Boolean
        Get
          Return GetBoolean(_HasChildren)
        End Get
      End Property

      Public ReadOnly Property PermissionToMoveToThis As Boolean
        Get
          ' PermissionToMoveToThis is Boolean in both move wrappers, so code that checks it works
          ' the same way on either result.
          Return GetBoolean(_PermissionToMoveToThis)
        End Get
      End Property

      ''' <summary>
      ''' Read as Integer, not Boolean. Callers receive the raw column value.
      ''' </summary>
      Public ReadOnly Property IsImageFolder() As Integer
        Get
          Return GetInteger(_IsImageFolder)
        End Get
      End Property

      Public ReadOnly Property IsOffline As Boolean
        Get
          Return GetBoolean(_IsOffline)
        End Get
      End Property

      Public ReadOnly Property FileId() As Integer
        Get
          ' FileId is an Integer id read from its own column and is separate from Id above.
          Return GetInteger(_FileId)
        End Get
      End Property


      Public ReadOnly Property OUId() As Integer
        Get
          ' OUId is read as an Integer id. This wrapper does not look up anything further from it.
          Return GetInteger(_OUId)
        End Get
      End Property

      Public ReadOnly Property Number As String
        Get
          ' Number is text, not Integer, so comparisons are string comparisons. In an ordinal
          ' comparison "10" sorts before "9".
          Return GetString(_Number)
        End Get
      End Property


      Public ReadOnly Property DisplayNamePattern As String
        Get
          ' DisplayNamePattern is passed on as stored. Any filling in of the pattern is left to
          ' the caller.
          Return GetString(_DisplayNamePattern)
        End Get
      End Property
      ''' <summary>
      ''' FullOffline is an Integer while IsOffline is a Boolean. Do not treat the two as
      ''' interchangeable.
      ''' </summary>
      Public ReadOnly Property FullOffline As Integer
        Get
          Return GetInteger(_FullOffline)
        End Get
      End Property
      Public ReadOnly Property Status As Integer
        Get
          ' Status is returned as the raw integer. This wrapper gives no meaning to its values.
          Return GetInteger(_Status)
        End Get
      End Property

      Public ReadOnly Property HasDocumentsOrDocumentShortCuts As Boolean
        Get
          ' Boolean, unlike HasChildNodes below, which is read as Integer.
          Return GetBoolean(_HasDocumentsOrDocumentShortCuts)
        End Get
      End Property

      ''' <summary>
      ''' Read as Integer while HasChildren above is Boolean, so callers get the stored number and
      ''' must compare it themselves.
      ''' </summary>
      Public ReadOnly Property HasChildNodes() As Integer
        Get
          Return GetInteger(_HasChildNodes)
        End Get
      End Property

      Public ReadOnly Property HasWebPage As Boolean
        Get
          ' HasWebPage is Boolean here and in GetFormFolderMoveSingleLevel, so it is typed the
          ' same in both move results.
          Return GetBoolean(_HasWebPage)
        End Get
      End Property
    End Class
#End Region

#Region "GetFileTypeRoots"
    ''' <summary>
    ''' Row wrapper for root-level file types. It carries the same ten configuration columns as
    ''' GetFileTypeSingleLevel, plus the audit columns Created, CreatedBy, LastEdited, LastEditedBy
    ''' and the two user names.
    ''' </summary>
    Private Class GetFileTypeRoots

      Inherits Provider.StoredProcedureWrapperBase

      ''' <summary>
      ''' Each field holds a column position, not a column value, which is why _Name is Integer
      ''' while the Name property is String. Integer fields start at 0, so a getter read before
      ''' GetOrdinal assigns them would read the row's first column instead of its own.
      ''' </summary>
      Private _Id As Integer
      Private _Name As Integer
      Private _DesignId As Integer
      Private _ProfileId As Integer
      Private _FileNumberSeriesId As Integer
      Private _DocumentNumberSeriesId As Integer
      Private _IsNumberEditable As Integer
      Private _ContextMenuId As Integer
      Private _PropertiesMenuId As Integer
      Private _RibbonMenuId As Integer
      ''' <summary>
      ''' These are the six audit positions. CreatedBy and LastEditedBy are read as Integer ids, and
      ''' their _Name partners are separate text columns that the result must supply beside them.
      ''' </summary>
      Private _Created As Integer
      Private _CreatedBy As Integer
      Private _CreatedBy_Name As Integer
      Private _LastEdited As Integer
      Private _LastEditedBy As Integer
      Private _LastEditedBy_Name As Integer

      ''' <summary>
      ''' The reader goes straight to the base class. This type adds no setup of its own.
      ''' </summary>
      Public Sub New(dataReader As SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      ''' <summary>
      ''' All sixteen names must be in the result, including the audit columns. A result without
      ''' them fails here even if only Id and Name are used.
      ''' </summary>
      Protected Overrides Sub GetOrdinal()
        ' Worked example: with the ten configuration columns first and the six audit columns after
        ' them, _Id is 0 and _LastEditedBy_Name is 15. If the audit columns came first, the same
        ' lookups would give other numbers and the getters would still read the right columns.
        _Id = SQLDataReader.GetOrdinal("Id")
        _Name = SQLDataReader.GetOrdinal("Name")
        _DesignId = SQLDataReader.GetOrdinal("DesignId")
        _ProfileId = SQLDataReader.GetOrdinal("ProfileId")
        _FileNumberSeriesId = SQLDataReader.GetOrdinal("FileNumberSeriesId")
        _DocumentNumberSeriesId = SQLDataReader.GetOrdinal("DocumentNumberSeriesId")
        _IsNumberEditable = SQLDataReader.GetOrdinal("IsNumberEditable")
        _ContextMenuId = SQLDataReader.GetOrdinal("ContextMenuId")
        _PropertiesMenuId = SQLDataReader.GetOrdinal("PropertiesMenuId")
        _RibbonMenuId = SQLDataReader.GetOrdinal("RibbonMenuId")
        ' Created and LastEdited are the only two columns in this type read through GetDateTime.
        ' The rest go through GetInteger, GetString or GetBoolean.
        _Created = SQLDataReader.GetOrdinal("Created")
        _CreatedBy = SQLDataReader.GetOrdinal("CreatedBy")
        _CreatedBy_Name = SQLDataReader.GetOrdinal("CreatedBy_Name")
        _LastEdited = SQLDataReader.GetOrdinal("LastEdited")
        _LastEditedBy = SQLDataReader.GetOrdinal("LastEditedBy")
        _LastEditedBy_Name = SQLDataReader.GetOrdinal("LastEditedBy_Name")
      End Sub

      Public ReadOnly Property Id As Integer
        Get
          Return GetInteger(_Id)
        End Get
      End Property

      Public ReadOnly Property Name As String
        Get
          Return GetString(_Name)
        End Get
      End Property

      Public ReadOnly Property DesignId As Integer
        Get
          Return GetInteger(_DesignId)
        End Get
      End Property

      Public ReadOnly Property ProfileId As Integer
        Get
          Return GetInteger(_ProfileId)
        End Get
      End Property

      Public ReadOnly Property FileNumberSeriesId As Integer
        Get
          Return GetInteger(_FileNumberSeriesId)
        End Get
      End Property

      Public ReadOnly Property DocumentNumberSeriesId As Integer
        Get
          Return GetInteger(_DocumentNumberSeriesId)
        End Get
      End Property

      Public ReadOnly Property IsNumberEditable As Boolean
        Get
          ' The field is an Integer position, but the value at that position comes back through
          ' GetBoolean, unlike the Integer id columns around it.
          Return GetBoolean(_IsNumberEditable)
        End Get
      End Property

      Public ReadOnly Property ContextMenuId As Integer
        Get
          Return GetInteger(_ContextMenuId)
        End Get
      End Property

      Public ReadOnly Property PropertiesMenuId As Integer
        Get
          Return GetInteger(_PropertiesMenuId)
        End Get
      End Property

      Public ReadOnly Property RibbonMenuId As Integer
        Get
          ' ContextMenuId, PropertiesMenuId and RibbonMenuId are three independent Integer ids
          ' from three columns. Nothing here ties one to another.
          Return GetInteger(_RibbonMenuId)
        End Get
      End Property

      ''' <summary>
      ''' Date is the Visual Basic name for System.DateTime.
      ''' </summary>
      Public ReadOnly Property Created As Date
        Get
          Return GetDateTime(_Created)
        End Get
      End Property

      Public ReadOnly Property CreatedBy As Integer
        Get
          ' CreatedBy is the numeric id. The readable name is the separate CreatedBy_Name column,
          ' so the two can be used or changed independently.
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
          ' LastEdited is read through GetDateTime like Created and returned as a separate Date.
          ' Nothing in this wrapper relates the two values.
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

    End Class
#End Region

#Region "GetFileTypeSingleLevel"
    ''' <summary>
    ''' Looks up only the ten configuration columns of GetFileTypeRoots. A result read through this
    ''' wrapper does not need the audit columns.
    ''' </summary>
    Private Class GetFileTypeSingleLevel

      Inherits Provider.StoredProcedureWrapperBase

      ''' <summary>
      ''' These ten position fields mirror the first ten fields of GetFileTypeRoots name for name. A
      ''' result that also carries audit columns reads fine here, because columns that are never
      ''' looked up are never touched.
      ''' </summary>
      Private _Id As Integer
      Private _Name As Integer
      Private _DesignId As Integer
      Private _ProfileId As Integer
      Private _FileNumberSeriesId As Integer
      Private _DocumentNumberSeriesId As Integer
      Private _IsNumberEditable As Integer
      Private _ContextMenuId As Integer
      Private _PropertiesMenuId As Integer
      Private _RibbonMenuId As Integer

      Public Sub New(dataReader As SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      Protected Overrides Sub GetOrdinal()
        ' Worked example: a result of Id, Name, DesignId, ProfileId and then the other six columns
        ' gives _Id = 0 up to _RibbonMenuId = 9. The same ten names in another order give other
        ' positions and the same values.
        _Id = SQLDataReader.GetOrdinal("Id")
        _Name = SQLDataReader.GetOrdinal("Name")
        _DesignId = SQLDataReader.GetOrdinal("DesignId")
        _ProfileId = SQLDataReader.GetOrdinal("ProfileId")
        _FileNumberSeriesId = SQLDataReader.GetOrdinal("FileNumberSeriesId")
        _DocumentNumberSeriesId = SQLDataReader.GetOrdinal("DocumentNumberSeriesId")
        _IsNumberEditable = SQLDataReader.GetOrdinal("IsNumberEditable")
        _ContextMenuId = SQLDataReader.GetOrdinal("ContextMenuId")
        _PropertiesMenuId = SQLDataReader.GetOrdinal("PropertiesMenuId")
        _RibbonMenuId = SQLDataReader.GetOrdinal("RibbonMenuId")

      End Sub

      Public ReadOnly Property Id As Integer
        Get
          Return GetInteger(_Id)
        End Get
      End Property

      Public ReadOnly Property Name As String
        Get
          Return GetString(_Name)
        End Get
      End Property

      Public ReadOnly Property DesignId As Integer
        Get
          Return GetInteger(_DesignId)
        End Get
      End Property

      Public ReadOnly Property ProfileId As Integer
        Get
          Return GetInteger(_ProfileId)
        End Get
      End Property

      Public ReadOnly Property FileNumberSeriesId As Integer
        Get
          Return GetInteger(_FileNumberSeriesId)
        End Get
      End Property

      Public ReadOnly Property DocumentNumberSeriesId As Integer
        Get
          Return GetInteger(_DocumentNumberSeriesId)
        End Get
      End Property

      Public ReadOnly Property IsNumberEditable As Boolean
        Get
          ' IsNumberEditable is the only Boolean in this wrapper. Name is String and every other
          ' getter returns Integer.
          Return GetBoolean(_IsNumberEditable)
        End Get
      End Property

      Public ReadOnly Property ContextMenuId As Integer
        Get
          Return GetInteger(_ContextMenuId)
        End Get
      End Property

      Public ReadOnly Property PropertiesMenuId As Integer
        Get
          Return GetInteger(_PropertiesMenuId)
        End Get
      End Property

      Public ReadOnly Property RibbonMenuId As Integer
        Get
          Return GetInteger(_RibbonMenuId)
        End Get
      End Property


    End Class
#End Region

#Region "GetFormFolderMoveSingleLevel"
    ''' <summary>
    ''' Move-target rows for form folders. Compared with GetFileMoveSingleLevel it adds Locked and
    ''' ParentFileIsLocked and drops HasDocumentsOrDocumentShortCuts and HasChildNodes.
    ''' </summary>
    Private Class GetFormFolderMoveSingleLevel

      Inherits Provider.StoredProcedureWrapperBase

      ''' <summary>
      ''' These position fields serve the form-folder move result. The first eight names match those
      ''' in GetFileMoveSingleLevel, so renaming one of those columns means changing both GetOrdinal
      ''' methods.
      ''' </summary>
      Private _Id As Integer
      Private _Name As Integer
      Private _NodeType As Integer
      Private _HasChildren As Integer
      Private _PermissionToMoveToThis As Integer
      Private _IsImageFolder As Integer
      Private _IsOffline As Integer
      Private _FileId As Integer

      Private _OUId As Integer
      Private _FullOffline As Integer
      Private _Status As Integer
      ''' <summary>
      ''' _Locked and _ParentFileIsLocked hold two separate positions, so Locked and
      ''' ParentFileIsLocked are read from different columns and can differ on the same row.
      ''' </summary>
      Private _Locked As Integer
      Private _Number As Integer
      Private _DisplayNamePattern As Integer
      Private _HasWebPage As Integer
      Private _ParentFileIsLocked As Integer
      Public Sub New(dataReader As SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      Protected Overrides Sub GetOrdinal()
        ' Worked example: a result starting Id, Name, NodeType gives _Id = 0, _Name = 1 and
        ' _NodeType = 2. Because the lookups run in order, a missing HasChildren throws on that
        ' line and leaves every field below it at its earlier value.
        _Id = SQLDataReader.GetOrdinal("Id")
        _Name = SQLDataReader.GetOrdinal("Name")
        _NodeType = SQLDataReader.GetOrdinal("NodeType")
        _HasChildren = SQLDataReader.GetOrdinal("HasChildren")
        _PermissionToMoveToThis = SQLDataReader.GetOrdinal("PermissionToMoveToThis")
        _IsImageFolder = SQLDataReader.GetOrdinal("IsImageFolder")
        _IsOffline = SQLDataReader.GetOrdinal("IsOffline")
        _FileId = SQLDataReader.GetOrdinal("FileId")

        _OUId = SQLDataReader.GetOrdinal("OUId")
        _FullOffline = SQLDataReader.GetOrdinal("FullOffline")
        _Status = SQLDataReader.GetOrdinal("Status")
        _Locked = SQLDataReader.GetOrdinal("Locked")
        _Number = SQLDataReader.GetOrdinal("Number")
        _DisplayNamePattern = SQLDataReader.GetOrdinal("DisplayNamePattern")
        _HasWebPage = SQLDataReader.GetOrdinal("HasWebPage")
        ' ParentFileIsLocked must be returned alongside Locked. Both are required names, and the
        ' lookup fails if either is missing.
        _ParentFileIsLocked = SQLDataReader.GetOrdinal("ParentFileIsLocked")
      End Sub

      Public ReadOnly Property Id() As Integer
        Get
          Return GetInteger(_Id)
        End Get
      End Property

      Public ReadOnly Property Name() As String
        Get
          Return GetString(_Name)
        End Get
      End Property

      Public ReadOnly Property NodeType() As Integer
        Get
          Return GetInteger(_NodeType)
        End Get
      End Property

      ''' <summary>
      ''' HasChildren is read as Integer here but as Boolean in GetFileMoveSingleLevel. Code shared
      ''' between the two move wrappers has to allow for both types.
      ''' </summary>
      Public ReadOnly Property HasChildren() As Integer
        Get
          Return GetInteger(_HasChildren)
        End Get
      End Property

      Public ReadOnly Property PermissionToMoveToThis() As Boolean
        Get
          ' Boolean here as in GetFileMoveSingleLevel, so this column needs no special handling
          ' whichever wrapper produced the row.
          Return GetBoolean(_PermissionToMoveToThis)
        End Get
      End Property

      Public ReadOnly Property IsImageFolder() As Integer
        Get
          ' Integer here as in GetFileMoveSingleLevel. Callers get the raw number and decide
          ' themselves which values count as set.
          Return GetInteger(_IsImageFolder)
        End Get
      End Property

      Public ReadOnly Property IsOffline() As Boolean
        Get
          Return GetBoolean(_IsOffline)
        End Get
      End Property

      Public ReadOnly Property FileId() As Integer
        Get
          Return GetInteger(_FileId)
        End Get
      End Property


      Public ReadOnly Property OUId() As Integer
        Get
          Return GetInteger(_OUId)
        End Get
      End Property

      Public ReadOnly Property FullOffline() As Integer
        Get
          Return GetInteger(_FullOffline)
        End Get
      End Property
      Public ReadOnly Property Status() As Integer
        Get
          Return GetInteger(_Status)
        End Get
      End Property

      Public ReadOnly Property Locked() As Boolean
        Get
          ' Locked is Boolean. Together with ParentFileIsLocked, a caller sees four cases, from
          ' neither set to both set, and nothing here folds them into one value.
          Return GetBoolean(_Locked)
        End Get
      End Property

      Public ReadOnly Property Number() As String
        Get
          ' Number is String, as in GetFileMoveSingleLevel, so it is compared as text in both move
          ' results.
          Return GetString(_Number)
        End Get
      End Property

      Public ReadOnly Property DisplayNamePattern() As String
        Get
          Return GetString(_DisplayNamePattern)
        End Get
      End Property

      Public ReadOnly Property HasWebPage() As Boolean
        Get
          Return GetBoolean(_HasWebPage)
        End Get
      End Property

      Public ReadOnly Property ParentFileIsLocked() As Boolean
        Get
          Return GetBoolean(_ParentFileIsLocked)
        End Get
      End Property
    End Class
#End Region

#Region "FormsByType"
    ''' <summary>
    ''' One row per form, carrying the form's own columns and the journal columns JournalId, Alias,
    ''' JournalItemName and Allowed. All twenty-six names resolved in GetOrdinal must be present in
    ''' the result.
    ''' </summary>
    Private Class FormsByType

      Inherits Provider.StoredProcedureWrapperBase

      ''' <summary>
      ''' The fields below hold column positions that the getters use to read values from the row.
      ''' </summary>
      Private _Id As Integer
      Private _Type As Integer
      Private _Name As Integer
      Private _Label As Integer
      Private _Description As Integer
      Private _Created As Integer
      Private _CreatedBy As Integer
      Private _CreatedBy_Name As Integer
      Private _LastEdited As Integer
      Private _LastEditedBy As Integer
      Private _LastEditedBy_Name As Integer
      Private _ParentId As Integer
      Private _IsStartForm As Integer
      Private _NextFormId As Integer
      Private _NextFormCriteria As Integer
      Private _MainFormId As Integer
      Private _IsNewDesign As Integer
      Private _Taxonomy As Integer
      ''' <summary>
      ''' From _JournalId on, the fields cover the journal columns that come back in the same row as
      ''' the form columns above.
      ''' </summary>
      Private _JournalId As Integer
      Private _ParentId1 As Integer
      Private _Alias As Integer
      Private _Name1 As Integer
      Private _Description1 As Integer
      Private _Allowed As Integer
      Private _SynchronizeSource As Integer
      Private _SynchronizeIdentifier As Integer
      Private _JournalItemName As Integer
      Private _IsDefault As Integer
      Private _FormUsage As Integer

      Public Sub New(dataReader As SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      ''' <summary>
      ''' The lookup order here differs from the field declarations. Because each lookup is by name,
      ''' the order of these lines has no effect.
      ''' </summary>
      Protected Overrides Sub GetOrdinal()
        ' Worked example: a result that begins Id, Type, Name gives _Id = 0, _Type = 1 and _Name =
        ' 2. The journal columns that follow get the higher positions.
        _Id = SQLDataReader.GetOrdinal("Id")
        _Type = SQLDataReader.GetOrdinal("Type")
        ' When a result carries the same column name twice, as a join of two tables that both have
        ' Name can, the reader's name lookup returns the first column with that name. Name then
        ' reads whichever of the two comes first.
        _Name = SQLDataReader.GetOrdinal("Name")
        _Label = SQLDataReader.GetOrdinal("Label")
        _Description = SQLDataReader.GetOrdinal("Description")
        _Created = SQLDataReader.GetOrdinal("Created")
        _CreatedBy = SQLDataReader.GetOrdinal("CreatedBy")
        _CreatedBy_Name = SQLDataReader.GetOrdinal("CreatedBy_Name")
        _LastEdited = SQLDataReader.GetOrdinal("LastEdited")
        _LastEditedBy = SQLDataReader.GetOrdinal("LastEditedBy")
        _LastEditedBy_Name = SQLDataReader.GetOrdinal("LastEditedBy_Name")
        _ParentId = SQLDataReader.GetOrdinal("ParentId")
        _IsStartForm = SQLDataReader.GetOrdinal("IsStartForm")
        _NextFormId = SQLDataReader.GetOrdinal("NextFormId")
        _NextFormCriteria = SQLDataReader.GetOrdinal("NextFormCriteria")
        _MainFormId = SQLDataReader.GetOrdinal("MainFormId")
        _IsNewDesign = SQLDataReader.GetOrdinal("IsNewDesign")
        _Taxonomy = SQLDataReader.GetOrdinal("Taxonomy")
        _JournalId = SQLDataReader.GetOrdinal("JournalId")
        ' The string "Alias" needs no brackets. Only the property declaration below does, because
        ' there Alias is an identifier.
        _Alias = SQLDataReader.GetOrdinal("Alias")
        _Allowed = SQLDataReader.GetOrdinal("Allowed")
        _SynchronizeSource = SQLDataReader.GetOrdinal("SynchronizeSource")
        _SynchronizeIdentifier = SQLDataReader.GetOrdinal("SynchronizeIdentifier")
        _JournalItemName = SQLDataReader.GetOrdinal("JournalItemName")
        _IsDefault = SQLDataReader.GetOrdinal("IsDefault")
        _FormUsage = SQLDataReader.GetOrdinal("FormUsage")
      End Sub

      Public ReadOnly Property Id As Integer
        Get
          Return GetInteger(_Id)
        End Get
      End Property

      Public ReadOnly Property Type As Integer
        Get
          ' Type is returned as the raw integer. No mapping to an enumeration happens in this
          ' wrapper.
          Return GetInteger(_Type)
        End Get
      End Property

      Public ReadOnly Property Name As String
        Get
          Return GetString(_Name)
        End Get
      End Property

      Public ReadOnly Property Label As String
        Get
          Return GetString(_Label)
        End Get
      End Property

      Public ReadOnly Property Description As String
        Get
          Return GetString(_Description)
        End Get
      End Property

      Public ReadOnly Property Created As Date
        Get
          ' Created is read through GetDateTime, the same helper GetFileTypeRoots uses for its
          ' Created column.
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

      Public ReadOnly Property ParentId As Integer
        Get
          ' ParentId is an Integer id read as stored. This wrapper does not fetch the parent row.
          Return GetInteger(_ParentId)
        End Get
      End Property

      Public ReadOnly Property IsStartForm As Boolean
        Get
          ' IsStartForm and NextFormId are independent columns. A row can carry both, and they are
          ' returned as stored with no check of one against the other.
          Return GetBoolean(_IsStartForm)
        End Get
      End Property

      Public ReadOnly Property NextFormId As Integer
        Get
          Return GetInteger(_NextFormId)
        End Get
      End Property

      ''' <summary>
      ''' NextFormCriteria is read as text. Any parsing of it happens in the caller.
      ''' </summary>
      Public ReadOnly Property NextFormCriteria As String
        Get
          Return GetString(_NextFormCriteria)
        End Get
      End Property

      Public ReadOnly Property MainFormId As Integer
        Get
          ' MainFormId is an Integer id from its own column, kept apart from ParentId and
          ' NextFormId.
          Return GetInteger(_MainFormId)
        End Get
      End Property

      Public ReadOnly Property IsNewDesign As Boolean
        Get
          ' IsNewDesign is Boolean through GetBoolean, like IsStartForm, Allowed and IsDefault.
          ' Taxonomy and FormUsage, by contrast, come back as Integers.
          Return GetBoolean(_IsNewDesign)
        End Get
      End Property

      Public ReadOnly Property Taxonomy As Integer
        Get
          Return GetInteger(_Taxonomy)
        End Get
      End Property

      Public ReadOnly Property JournalId As Integer
        Get
          Return GetInteger(_JournalId)
        End Get
      End Property

      ''' <summary>
      ''' Alias is a Visual Basic keyword, so the declaration needs brackets. Callers can still
      ''' write row.Alias after the dot.
      ''' </summary>
      Public ReadOnly Property [Alias] As String
        Get
          Return GetString(_Alias)
        End Get
      End Property

      Public ReadOnly Property Allowed As Boolean
        Get
          ' Allowed is a journal column and is Boolean here, as it is in JournalItems.
          Return GetBoolean(_Allowed)
        End Get
      End Property

      Public ReadOnly Property SynchronizeSource As Integer
        Get
          ' SynchronizeSource is Integer here and in both group wrappers, while
          ' SynchronizeIdentifier beside it is text.
          Return GetInteger(_SynchronizeSource)
        End Get
      End Property

      Public ReadOnly Property SynchronizeIdentifier As String
        Get
          Return GetString(_SynchronizeIdentifier)
        End Get
      End Property

      Public ReadOnly Property JournalItemName As String
        Get
          Return GetString(_JournalItemName)
        End Get
      End Property

      Public ReadOnly Property IsDefault As Boolean
        Get
          Return GetBoolean(_IsDefault)
        End Get
      End Property

      Public ReadOnly Property FormUsage As Integer
        Get
          ' FormUsage is the raw integer. Any meaning given to its values lies with the caller.
          Return GetInteger(_FormUsage)
        End Get
      End Property

    End Class
#End Region

#Region "GeneralNotificationTypeNodeTreeLevel"
    ''' <summary>
    ''' Reads only the type id and its name. The id column is named GeneralNotificationTypeId, not
    ''' Id, so a result returning Id fails the lookup.
    ''' </summary>
    Private Class GeneralNotificationTypeNodeTreeLevel

      Inherits Provider.StoredProcedureWrapperBase

      ''' <summary>
      ''' These are the only two positions. Any other columns the result returns are never looked
      ''' up.
      ''' </summary>
      Private _GeneralNotificationTypeId As Integer
      Private _Name As Integer

      Public Sub New(dataReader As SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      Protected Overrides Sub GetOrdinal()
        ' Worked example: a result of GeneralNotificationTypeId, Name gives positions 0 and 1, and
        ' a result of Name, GeneralNotificationTypeId gives 1 and 0.
        _GeneralNotificationTypeId = SQLDataReader.GetOrdinal("GeneralNotificationTypeId")
        _Name = SQLDataReader.GetOrdinal("Name")
      End Sub

      Public ReadOnly Property GeneralNotificationTypeId() As Integer
        Get
          Return GetInteger(_GeneralNotificationTypeId)
        End Get
      End Property

      Public ReadOnly Property Name() As String
        Get
          Return GetString(_Name)
        End Get
      End Property

    End Class
#End Region

#Region "GetGroupParents"
    ''' <summary>
    ''' Each row yields a single ParentId. All other columns in the result are ignored.
    ''' </summary>
    Private Class GetGroupParents

      Inherits Provider.StoredProcedureWrapperBase

      Private _ParentId As Integer

      Public Sub New(dataReader As SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      Protected Overrides Sub GetOrdinal()
        ' ParentId is the one required name, so any result that includes that column can be read
        ' here, whatever else it returns.
        _ParentId = SQLDataReader.GetOrdinal("ParentId")
      End Sub

      Public ReadOnly Property ParentId As Integer
        Get
          ' One id comes from each row. Collecting several parent ids means reading several rows.
          Return GetInteger(_ParentId)
        End Get
      End Property

    End Class
#End Region

#Region "GetGroupRoots"
    ''' <summary>
    ''' Root-level user groups. Description, Notes, Email and DistinguishedName are read here but
    ''' not in GetGroupSingleLevel.
    ''' </summary>
    Private Class GetGroupRoots

      Inherits Provider.StoredProcedureWrapperBase

      ''' <summary>
      ''' There are fourteen positions here. Ten of these names are also looked up in
      ''' GetGroupSingleLevel, which adds ParentId and ChildId in place of the four text columns.
      ''' </summary>
      Private _Id As Integer
      Private _Name As Integer
      Private _Description As Integer
      Private _Notes As Integer
      Private _Email As Integer
      Private _SynchronizeSource As Integer
      Private _Sid As Integer
      Private _DistinguishedName As Integer
      Private _SynchronizeFlag As Integer
      Private _Disabled As Integer
      Private _Local As Integer
      Private _OrganizationalUnit As Integer
      Private _SecurityGroup As Integer
      Private _MailGroup As Integer

      Public Sub New(dataReader As SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      Protected Overrides Sub GetOrdinal()
        ' Worked example: a result that begins Id, Name, Description gives _Id = 0, _Name = 1 and
        ' _Description = 2, and the remaining eleven names take whatever positions the result
        ' gives them.
        _Id = SQLDataReader.GetOrdinal("Id")
        _Name = SQLDataReader.GetOrdinal("Name")
        _Description = SQLDataReader.GetOrdinal("Description")
        _Notes = SQLDataReader.GetOrdinal("Notes")
        _Email = SQLDataReader.GetOrdinal("Email")
        _SynchronizeSource = SQLDataReader.GetOrdinal("SynchronizeSource")
        ' Sid is read as a position like every other column. Its value comes back through
        ' GetString in both group wrappers.
        _Sid = SQLDataReader.GetOrdinal("Sid")
        _DistinguishedName = SQLDataReader.GetOrdinal("DistinguishedName")
        _SynchronizeFlag = SQLDataReader.GetOrdinal("SynchronizeFlag")
        _Disabled = SQLDataReader.GetOrdinal("Disabled")
        _Local = SQLDataReader.GetOrdinal("Local")
        _OrganizationalUnit = SQLDataReader.GetOrdinal("OrganizationalUnit")
        _SecurityGroup = SQLDataReader.GetOrdinal("SecurityGroup")
        _MailGroup = SQLDataReader.GetOrdinal("MailGroup")
      End Sub

      Public ReadOnly Property Id As Integer
        Get
          Return GetInteger(_Id)
        End Get
      End Property

      Public ReadOnly Property Name As String
        Get
          Return GetString(_Name)
        End Get
      End Property

      Public ReadOnly Property Description As String
        Get
          Return GetString(_Description)
        End Get
      End Property

      Public ReadOnly Property Notes As String
        Get
          Return GetString(_Notes)
        End Get
      End Property

      Public ReadOnly Property Email As String
        Get
          Return GetString(_Email)
        End Get
      End Property

      Public ReadOnly Property SynchronizeSource As Integer
        Get
          Return GetInteger(_SynchronizeSource)
        End Get
      End Property

      Public ReadOnly Property Sid As String
        Get
          ' Sid is returned as text, so callers compare it as a string rather than as a number.
          Return GetString(_Sid)
        End Get
      End Property

      Public ReadOnly Property DistinguishedName As String
        Get
          Return GetString(_DistinguishedName)
        End Get
      End Property

      Public ReadOnly Property SynchronizeFlag As Integer
        Get
          Return GetInteger(_SynchronizeFlag)
        End Get
      End Property

      ''' <summary>
      ''' Disabled and Local are read as Integer while OrganizationalUnit, SecurityGroup and
      ''' MailGroup are Boolean. Keep the getter types in step with whatever callers compare
      ''' against.
      ''' </summary>
      Public ReadOnly Property Disabled As Integer
        Get
          Return GetInteger(_Disabled)
        End Get
      End Property

      Public ReadOnly Property Local As Integer
        Get
          Return GetInteger(_Local)
        End Get
      End Property

      Public ReadOnly Property OrganizationalUnit As Boolean
        Get
          ' Inside this class, the name OrganizationalUnit refers to this Boolean property, not to
          ' the imported namespace of the same name.
          Return GetBoolean(_OrganizationalUnit)
        End Get
      End Property

      Public ReadOnly Property SecurityGroup As Boolean
        Get
          Return GetBoolean(_SecurityGroup)
        End Get
      End Property

      Public ReadOnly Property MailGroup As Boolean
        Get
          Return GetBoolean(_MailGroup)
        End Get
      End Property

    End Class
#End Region

#Region "GetGroupSingleLevel"
    ''' <summary>
    ''' Each row carries both ParentId and ChildId, so one group can appear once per link between
    ''' groups. Description, Notes, Email and DistinguishedName are not looked up.
    ''' </summary>
    Private Class GetGroupSingleLevel

      Inherits Provider.StoredProcedureWrapperBase

      ''' <summary>
      ''' There are twelve positions here. ParentId and ChildId are the two that GetGroupRoots does
      ''' not have.
      ''' </summary>
      Private _Name As Integer
      Private _Id As Integer
      Private _Disabled As Integer
      Private _ParentId As Integer
      Private _ChildId As Integer
      Private _SynchronizeFlag As Integer
      Private _Local As Integer
      Private _SynchronizeSource As Integer
      Private _OrganizationalUnit As Integer
      Private _SecurityGroup As Integer
      Private _MailGroup As Integer
      Private _Sid As Integer

      Public Sub New(dataReader As SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      Protected Overrides Sub GetOrdinal()
        ' Name is resolved before Id here. The order has no effect because every lookup is by
        ' name.
        _Name = SQLDataReader.GetOrdinal("Name")
        _Id = SQLDataReader.GetOrdinal("Id")
        _Disabled = SQLDataReader.GetOrdinal("Disabled")
        _ParentId = SQLDataReader.GetOrdinal("ParentId")
        _ChildId = SQLDataReader.GetOrdinal("ChildId")
        _SynchronizeFlag = SQLDataReader.GetOrdinal("SynchronizeFlag")
        _Local = SQLDataReader.GetOrdinal("Local")
        _SynchronizeSource = SQLDataReader.GetOrdinal("SynchronizeSource")
        _OrganizationalUnit = SQLDataReader.GetOrdinal("OrganizationalUnit")
        _SecurityGroup = SQLDataReader.GetOrdinal("SecurityGroup")
        _MailGroup = SQLDataReader.GetOrdinal("MailGroup")
        _Sid = SQLDataReader.GetOrdinal("Sid")
      End Sub

      Public ReadOnly Property Name As String
        Get
          Return GetString(_Name)
        End Get
      End Property

      Public ReadOnly Property Id As Integer
        Get
          Return GetInteger(_Id)
        End Get
      End Property

      Public ReadOnly Property Disabled As Integer
        Get
          ' Disabled is Integer, as in GetGroupRoots, so callers that need a Boolean have to
          ' compare the number themselves.
          Return GetInteger(_Disabled)
        End Get
      End Property

      Public ReadOnly Property ParentId As Integer
        Get
          ' ParentId and ChildId are separate Integer columns. Id above is a third column and is
          ' not compared with either here.
          Return GetInteger(_ParentId)
        End Get
      End Property

      Public ReadOnly Property ChildId As Integer
        Get
          Return GetInteger(_ChildId)
        End Get
      End Property

      Public ReadOnly Property SynchronizeFlag As Integer
        Get
          Return GetInteger(_SynchronizeFlag)
        End Get
      End Property

      Public ReadOnly Property Local As Integer
        Get
          Return GetInteger(_Local)
        End Get
      End Property

      Public ReadOnly Property SynchronizeSource As Integer
        Get
          Return GetInteger(_SynchronizeSource)
        End Get
      End Property

      Public ReadOnly Property OrganizationalUnit As Boolean
        Get
          Return GetBoolean(_OrganizationalUnit)
        End Get
      End Property

      Public ReadOnly Property SecurityGroup As Boolean
        Get
          Return GetBoolean(_SecurityGroup)
        End Get
      End Property

      Public ReadOnly Property MailGroup As Boolean
        Get
          Return GetBoolean(_MailGroup)
        End Get
      End Property

      Public ReadOnly Property Sid As String
        Get
          ' Sid is text through GetString, the same as in GetGroupRoots.
          Return GetString(_Sid)
        End Get
      End Property

    End Class
#End Region

#Region "GetIconFolderRoots"
    ''' <summary>
    ''' Same two columns as GetIconFolderSingleLevel. The two are kept as separate types even though
    ''' their shape is identical.
    ''' </summary>
    Private Class GetIconFolderRoots

      Inherits Provider.StoredProcedureWrapperBase

      Private _Id As Integer
      Private _Name As Integer

      Public Sub New(dataReader As SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      Protected Overrides Sub GetOrdinal()
        ' Worked example: a result returning Name, Id gives _Name = 0 and _Id = 1, and the getters
        ' read those positions.
        _Id = SQLDataReader.GetOrdinal("Id")
        _Name = SQLDataReader.GetOrdinal("Name")
      End Sub

      Public ReadOnly Property Id As Integer
        Get
          Return GetInteger(_Id)
        End Get
      End Property

      Public ReadOnly Property Name As String
        Get
          Return GetString(_Name)
        End Get
      End Property

    End Class
#End Region

#Region "GetIconFolderSingleLevel"
    ''' <summary>
    ''' Same two columns as GetIconFolderRoots, Id and Name. Either one fails if the result lacks
    ''' those names.
    ''' </summary>
    Private Class GetIconFolderSingleLevel

      Inherits Provider.StoredProcedureWrapperBase

      Private _Id As Integer
      Private _Name As Integer

      Public Sub New(dataReader As SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      Protected Overrides Sub GetOrdinal()
        ' These are the same two lookups as in GetIconFolderRoots, so a change to either column
        ' name has to be made in both classes.
        _Id = SQLDataReader.GetOrdinal("Id")
        _Name = SQLDataReader.GetOrdinal("Name")
      End Sub

      Public ReadOnly Property Id As Integer
        Get
          Return GetInteger(_Id)
        End Get
      End Property

      Public ReadOnly Property Name As String
        Get
          Return GetString(_Name)
        End Get
      End Property

    End Class
#End Region

#Region "JournalItems"
    ''' <summary>
    ''' Journal entries: Alias and Name identify an item, Allowed is Boolean and HasChildren is read
    ''' as Integer.
    ''' </summary>
    Private Class JournalItems

      Inherits Provider.StoredProcedureWrapperBase

      ''' <summary>
      ''' These are six positions for the journal result. Alias, JournalId and Allowed are names
      ''' that FormsByType also looks up.
      ''' </summary>
      Private _Alias As Integer
      Private _JournalId As Integer
      Private _Name As Integer
      Private _Description As Integer
      Private _Allowed As Integer
      Private _HasChildren As Integer

      Public Sub New(dataReader As SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      Protected Overrides Sub GetOrdinal()
        ' Worked example: a result of JournalId, Alias, Name, Description, Allowed, HasChildren
        ' gives _JournalId = 0, _Alias = 1 and _HasChildren = 5.
        _Alias = SQLDataReader.GetOrdinal("Alias")
        _JournalId = SQLDataReader.GetOrdinal("JournalId")
        _Name = SQLDataReader.GetOrdinal("Name")
        _Description = SQLDataReader.GetOrdinal("Description")
        _Allowed = SQLDataReader.GetOrdinal("Allowed")
        _HasChildren = SQLDataReader.GetOrdinal("HasChildren")
      End Sub

      ''' <summary>
      ''' Bracketed because Alias is a Visual Basic keyword.
      ''' </summary>
      Public ReadOnly Property [Alias] As String
        Get
          Return GetString(_Alias)
        End Get
      End Property

      Public ReadOnly Property JournalId As Integer
        Get
          Return GetInteger(_JournalId)
        End Get
      End Property

      Public ReadOnly Property Name As String
        Get
          ' Name is read through GetString exactly as returned. Nothing here trims or checks it.
          Return GetString(_Name)
        End Get
      End Property

      Public ReadOnly Property Description As String
        Get
          ' Description is text passed on unchanged. An empty or absent value is whatever the base
          ' helper returns for it.
          Return GetString(_Description)
        End Get
      End Property

      Public ReadOnly Property Allowed As Boolean
        Get
          Return GetBoolean(_Allowed)
        End Get
      End Property

      ''' <summary>
      ''' Returned as Integer, unlike the Boolean HasChildren in GetFileMoveSingleLevel.
      ''' </summary>
      Public ReadOnly Property HasChildren As Integer
        Get
          Return GetInteger(_HasChildren)
        End Get
      End Property
    End Class
#End Region

#End Region


  End Class
End Namespace

' Maps rows from three stored procedures onto typed read-only properties, with one nested wrapper
' class for each result shape inside the database web-site provider. Each wrapper passes a
' SqlDataReader to its base class. Its GetOrdinal override turns every column name it needs into a
' position, kept in a private Integer field. Each property reads the reader's current row at that
' position through the base helpers GetInteger, GetString, GetDateTime or GetBoolean, so
' GetOrdinal must have run before any property is read. The shapes share identity, parent, theme,
' zone template, master page and audit columns, and differ in draft, menu, style sheet, in-use and
' compound URL columns.
Imports CommonEnumsAndDtos.Dtos.Web
Imports GartaNia.Fundamentals.Model.Web
Imports GartaNia.Fundamentals.Model.Definitions
Imports GartaNia.Fundamentals.Model.Providers.Database.Definitions
Imports GartaNia.Fundamentals.Model.Providers.Database.Definitions.Blog
Imports GartaNia.Fundamentals.Model.Providers.Database.Definitions.Web
Imports GartaNia.Fundamentals.Model.Providers.Web
Imports Microsoft.Data.SqlClient
Imports Newtonsoft.Json
Imports System.Web.UI
Imports GartaNia.Fundamentals.Model.Web.WebSuite.WebSiteObjects
Imports CommonEnumsAndDtos.Enums.Web
Imports GartaNia.Fundamentals.Model.Providers.Database.Definitions.Space
Imports GartaNia.Fundamentals.Model.Web.Blog
Imports GartaNia.Fundamentals.Model.Web.Space

Namespace Model.Providers.Database.Web
Partial Public Class WebSite
    Inherits Model.Providers.Web.WebSite


#Region "WebSiteLoadByObjectNubmerAndNodeType"


    Partial Private Class WebSiteLoadByObjectNubmerAndNodeType
        Inherits Provider.StoredProcedureWrapperBase

        ''' <summary>
        ''' Reads WebSiteId from the reader's current row at the position that GetOrdinal stored in
        ''' _WebSiteId. Nothing is cached, so the value follows whichever row the reader is on when
        ''' the getter runs.
        ''' </summary>
        Public ReadOnly Property WebSiteId() As Integer
            Get
                Return GetInteger(_WebSiteId)
            End Get
        End Property
        ''' <summary>
        ''' Each getter calls its helper again on every access. Reading FileId, advancing the reader
        ''' and reading FileId again gives two different rows' values, so copy them out before
        ''' moving on.
        ''' </summary>
        Public ReadOnly Property FileId() As Integer
            Get
                Return GetInteger(_FileId)
            End Get
        End Property
        ''' <summary>
        ''' ParentType and ParentId come back as plain Integers from two columns. Nothing in this
        ''' wrapper checks that the pair names an existing object or that the two agree.
        ''' </summary>
        Public ReadOnly Property ParentType() As Integer
            Get
                Return GetInteger(_ParentType)
            End Get
        End Property
        Public ReadOnly Property ParentId() As Integer
            Get
                Return GetInteger(_ParentId)
            End Get
        End Property
        ''' <summary>
        ''' Title is fetched through GetString. Whether a database NULL becomes Nothing, an empty
        ''' string or an error is decided by that base helper, not here.
        ''' </summary>
        Public ReadOnly Property Title() As String
            Get
                Return GetString(_Title)
            End Get
        End Property
        Public ReadOnly Property URL() As String
            Get
                Return GetString(_URL)
            End Get
        End Property
        Public ReadOnly Property ThemeId() As Integer
            Get
                Return GetInteger(_ThemeId)
            End Get
        End Property
        ''' <summary>
        ''' CssPath and CssPathDraft come from two separate columns. The wrapper never merges,
        ''' compares or falls back between the published and draft paths.
        ''' </summary>
        Public ReadOnly Property CssPath() As String
            Get
                Return GetString(_CssPath)
            End Get
        End Property
        Public ReadOnly Property PopularId() As Integer
            Get
                Return GetInteger(_PopularId)
            End Get
        End Property
        Public ReadOnly Property LayoutId() As Integer
            Get
                Return GetInteger(_LayoutId)
            End Get
        End Property
        Public ReadOnly Property CssPathDraft() As String
            Get
                Return GetString(_CssPathDraft)
            End Get
        End Property
        ''' <summary>
        ''' DraftIsCreated and DraftIsModified are two independent Boolean columns. No rule between
        ''' them, such as modified implying created, is enforced by this class.
        ''' </summary>
        Public ReadOnly Property DraftIsCreated() As Boolean
            Get
                Return GetBoolean(_DraftIsCreated)
            End Get
        End Property
        Public ReadOnly Property DraftIsModified() As Boolean
            Get
                Return GetBoolean(_DraftIsModified)
            End Get
        End Property
        ''' <summary>
        ''' ZoneTemplateId and ZoneTemplateIdDraft are read separately, and neither falls back to
        ''' the other when one holds 0. Callers choose which of the pair they need.
        ''' </summary>
        Public ReadOnly Property ZoneTemplateId() As Integer
            Get
                Return GetInteger(_ZoneTemplateId)
            End Get
        End Property
        Public ReadOnly Property ZoneTemplateIdDraft() As Integer
            Get
                Return GetInteger(_ZoneTemplateIdDraft)
            End Get
        End Property
        ''' <summary>
        ''' MasterPageId and MasterPageIdDraft follow the same published-and-draft pairing as the
        ''' zone template ids, each with its own column and ordinal.
        ''' </summary>
        Public ReadOnly Property MasterPageId() As Integer
            Get
                Return GetInteger(_MasterPageId)
            End Get
        End Property
        Public ReadOnly Property MasterPageIdDraft() As Integer
            Get
                Return GetInteger(_MasterPageIdDraft)
            End Get
        End Property
        ''' <summary>
        ''' Created and the other audit timestamps go through GetDateTime. Any time-zone meaning
        ''' comes from the stored value and that helper, since nothing here converts it.
        ''' </summary>
        Public ReadOnly Property Created() As DateTime
            Get
                Return GetDateTime(_Created)
            End Get
        End Property
        Public ReadOnly Property CreatedBy() As Integer
            Get
                Return GetInteger(_CreatedBy)
            End Get
        End Property
        Public ReadOnly Property LastEdited() As DateTime
            Get
                Return GetDateTime(_LastEdited)
            End Get
        End Property
        Public ReadOnly Property LastEditedBy() As Integer
            Get
                Return GetInteger(_LastEditedBy)
            End Get
        End Property
        ''' <summary>
        ''' LastDraftCreated and LastPublished are separate timestamps, and the wrapper never
        ''' compares them. Working out whether a draft is newer than the published state is left to
        ''' callers.
        ''' </summary>
        Public ReadOnly Property LastDraftCreated() As DateTime
            Get
                Return GetDateTime(_LastDraftCreated)
            End Get
        End Property
        Public ReadOnly Property LastDraftCreatedBy() As Integer
            Get
                Return GetInteger(_LastDraftCreatedBy)
            End Get
        End Property
        Public ReadOnly Property LastPublished() As DateTime
            Get
                Return GetDateTime(_LastPublished)
            End Get
        End Property
        Public ReadOnly Property LastPublishedBy() As Integer
            Get
                Return GetInteger(_LastPublishedBy)
            End Get
        End Property
        ''' <summary>
        ''' GetInteger's Integer is returned as a WebSiteType, so the enum value is exactly the
        ''' number stored in the Type column.
        ''' </summary>
        Public ReadOnly Property Type() As WebSiteType
            Get
                Return GetInteger(_Type)
            End Get
        End Property
        ''' <summary>
        ''' MenuItems is returned as the raw column text. No parsing or splitting happens in this
        ''' wrapper.
        ''' </summary>
        Public ReadOnly Property MenuItems() As String
            Get
                Return GetString(_MenuItems)
            End Get
        End Property
        ''' <summary>
        ''' StyleSheetId is a plain Integer id read from its own column. This is one of the two
        ''' wrappers that carry it, the other being the style sheet lookup.
        ''' </summary>
        Public ReadOnly Property StyleSheetId() As Integer
            Get
                Return GetInteger(_StyleSheetId)
            End Get
        End Property
        ''' <summary>
        ''' HiddenFromListWebParts is read through GetBoolean, so its stored form must be something
        ''' that helper accepts as a Boolean.
        ''' </summary>
        Public ReadOnly Property HiddenFromListWebParts() As Boolean
            Get
                Return GetBoolean(_HiddenFromListWebParts)
            End Get
        End Property

        ''' <summary>
        ''' Each column is looked up by name, so neither the column order in the procedure's result
        ''' nor the order of these lines matters. SqlDataReader.GetOrdinal throws
        ''' IndexOutOfRangeException when a name is missing, so renaming or dropping any of these
        ''' columns in the stored procedure fails here, not later when a property is read. Deleting
        ''' a line here leaves that field at 0, and its property then reads the first column without
        ''' any error.
        ''' </summary>
        Protected Overrides Sub GetOrdinal()
            ' Positions depend on the procedure's column order. For example, if it returns
            ' WebSiteId, FileId and ParentType first, these lookups store 0, 1 and 2, and the
            ' three properties then read columns 0, 1 and 2.
            _WebSiteId = SQLDataReader.GetOrdinal("WebSiteId")
            _FileId = SQLDataReader.GetOrdinal("FileId")
            _ParentType = SQLDataReader.GetOrdinal("ParentType")
            _ParentId = SQLDataReader.GetOrdinal("ParentId")
            _Title = SQLDataReader.GetOrdinal("Title")
            _URL = SQLDataReader.GetOrdinal("URL")
            _ThemeId = SQLDataReader.GetOrdinal("ThemeId")
            _CssPath = SQLDataReader.GetOrdinal("CssPath")
            _PopularId = SQLDataReader.GetOrdinal("PopularId")
            _LayoutId = SQLDataReader.GetOrdinal("LayoutId")
            _CssPathDraft = SQLDataReader.GetOrdinal("CssPathDraft")
            _DraftIsCreated = SQLDataReader.GetOrdinal("DraftIsCreated")
            _DraftIsModified = SQLDataReader.GetOrdinal("DraftIsModified")
            _ZoneTemplateId = SQLDataReader.GetOrdinal("ZoneTemplateId")
            _ZoneTemplateIdDraft = SQLDataReader.GetOrdinal("ZoneTemplateIdDraft")
            _MasterPageId = SQLDataReader.GetOrdinal("MasterPageId")
            _MasterPageIdDraft = SQLDataReader.GetOrdinal("MasterPageIdDraft")
            _Created = SQLDataReader.GetOrdinal("Created")
            _CreatedBy = SQLDataReader.GetOrdinal("CreatedBy")
            _LastEdited = SQLDataReader.GetOrdinal("LastEdited")
            _LastEditedBy = SQLDataReader.GetOrdinal("LastEditedBy")
            _LastDraftCreated = SQLDataReader.GetOrdinal("LastDraftCreated")
            _LastDraftCreatedBy = SQLDataReader.GetOrdinal("LastDraftCreatedBy")
            _LastPublished = SQLDataReader.GetOrdinal("LastPublished")
            _LastPublishedBy = SQLDataReader.GetOrdinal("LastPublishedBy")
            ' Type is only a column name at this point. The conversion to WebSiteType happens
            ' later, in the property getter.
            _Type = SQLDataReader.GetOrdinal("Type")
            _MenuItems = SQLDataReader.GetOrdinal("MenuItems")
            _StyleSheetId = SQLDataReader.GetOrdinal("StyleSheetId")
            ' This is the 29th and last lookup in this wrapper. The result set must carry all 29
            ' names, and any further columns it returns are never read.
            _HiddenFromListWebParts = SQLDataReader.GetOrdinal("HiddenFromListWebParts")
        End Sub

    End Class

#End Region


#Region "WebSiteLoadSpaceOrSpaceTemplateById"
    ''' <summary>
    ''' Maps one row for a space or space template. It has the same core columns as the
    ''' object-number wrapper. It has none of the draft CSS, draft flags, style sheet or
    ''' hidden-from-lists columns, and it adds SpaceMenuItems and CompoundUrl.
    ''' </summary>
    Private Class WebSiteLoadSpaceOrSpaceTemplateById
        Inherits Provider.StoredProcedureWrapperBase
        ''' <summary>
        ''' The reader is handed to the base class. Ordinals resolved by GetOrdinal are positions in
        ''' this reader's result set and are not valid for a reader from another procedure.
        ''' </summary>
        Public Sub New(dataReader As SqlDataReader)
            ' The constructor only hands the reader on. It sets no ordinal itself, so every
            ' position field holds its default 0 until GetOrdinal assigns it.
            MyBase.New(dataReader)
        End Sub
        ''' <summary>
        ''' Holds a column position, not the id itself. WebSiteId passes this position to GetInteger
        ''' to fetch the id from the current row.
        ''' </summary>
        Private _WebSiteId As Integer
        Public ReadOnly Property WebSiteId() As Integer
            Get
                Return GetInteger(_WebSiteId)
            End Get
        End Property
        Private _FileId As Integer
        Public ReadOnly Property FileId() As Integer
            Get
                Return GetInteger(_FileId)
            End Get
        End Property
        Private _ParentType As Integer
        Public ReadOnly Property ParentType() As Integer
            Get
                Return GetInteger(_ParentType)
            End Get
        End Property
        Private _ParentId As Integer
        Public ReadOnly Property ParentId() As Integer
            Get
                Return GetInteger(_ParentId)
            End Get
        End Property
        ''' <summary>
        ''' Like every position field in this class, _Title is an Integer even though Title returns
        ''' a String. The field type follows the position, and the property type follows the
        ''' column's content.
        ''' </summary>
        Private _Title As Integer
        Public ReadOnly Property Title() As String
            Get
                Return GetString(_Title)
            End Get
        End Property
        Private _URL As Integer
        Public ReadOnly Property URL() As String
            Get
                Return GetString(_URL)
            End Get
        End Property
        Private _ThemeId As Integer
        Public ReadOnly Property ThemeId() As Integer
            Get
                Return GetInteger(_ThemeId)
            End Get
        End Property
        Private _CssPath As Integer
        Public ReadOnly Property CssPath() As String
            Get
                Return GetString(_CssPath)
            End Get
        End Property
        Private _PopularId As Integer
        Public ReadOnly Property PopularId() As Integer
            Get
                Return GetInteger(_PopularId)
            End Get
        End Property
        ''' <summary>
        ''' _LayoutId is resolved before _CssPath in GetOrdinal though declared after it here.
        ''' Because positions come from names, the two orders need not match.
        ''' </summary>
        Private _LayoutId As Integer
        Public ReadOnly Property LayoutId() As Integer
            Get
                Return GetInteger(_LayoutId)
            End Get
        End Property
        ''' <summary>
        ''' Published and draft zone template ids are again two columns with two positions. Neither
        ''' property falls back to the other when one reads 0.
        ''' </summary>
        Private _ZoneTemplateId As Integer
        Public ReadOnly Property ZoneTemplateId() As Integer
            Get
                Return GetInteger(_ZoneTemplateId)
            End Get
        End Property
        Private _ZoneTemplateIdDraft As Integer
        Public ReadOnly Property ZoneTemplateIdDraft() As Integer
            Get
                Return GetInteger(_ZoneTemplateIdDraft)
            End Get
        End Property
        Private _MasterPageId As Integer
        Public ReadOnly Property MasterPageId() As Integer
            Get
                Return GetInteger(_MasterPageId)
            End Get
        End Property
        Private _MasterPageIdDraft As Integer
        Public ReadOnly Property MasterPageIdDraft() As Integer
            Get
                Return GetInteger(_MasterPageIdDraft)
            End Get
        End Property
        ''' <summary>
        ''' Created and the Last… timestamps are DateTime values through GetDateTime. The matching
        ''' …By properties are Integer ids read from their own columns.
        ''' </summary>
        Private _Created As Integer
        Public ReadOnly Property Created() As DateTime
            Get
                Return GetDateTime(_Created)
            End Get
        End Property
        Private _CreatedBy As Integer
        Public ReadOnly Property CreatedBy() As Integer
            Get
                Return GetInteger(_CreatedBy)
            End Get
        End Property
        Private _LastEdited As Integer
        Public ReadOnly Property LastEdited() As DateTime
            Get
                Return GetDateTime(_LastEdited)
            End Get
        End Property
        Private _LastEditedBy As Integer
        Public ReadOnly Property LastEditedBy() As Integer
            Get
                Return GetInteger(_LastEditedBy)
            End Get
        End Property
        Private _LastDraftCreated As Integer
        Public ReadOnly Property LastDraftCreated() As DateTime
            Get
                Return GetDateTime(_LastDraftCreated)
            End Get
        End Property
        Private _LastDraftCreatedBy As Integer
        Public ReadOnly Property LastDraftCreatedBy() As Integer
            Get
                Return GetInteger(_LastDraftCreatedBy)
            End Get
        End Property
        Private _LastPublished As Integer
        Public ReadOnly Property LastPublished() As DateTime
            Get
                Return GetDateTime(_LastPublished)
            End Get
        End Property
        Private _LastPublishedBy As Integer
        Public ReadOnly Property LastPublishedBy() As Integer
            Get
                Return GetInteger(_LastPublishedBy)
            End Get
        End Property
        ''' <summary>
        ''' _Type stores the position of the Type column. The enum conversion happens only in the
        ''' getter below it.
        ''' </summary>
        Private _Type As Integer
        Public ReadOnly Property Type() As WebSiteType
            Get
                ' Same implicit Integer to WebSiteType conversion. There is no range check, and it
                ' depends on Option Strict Off.
                Return GetInteger(_Type)
            End Get
        End Property

        ''' <summary>
        ''' MenuItems and SpaceMenuItems are two distinct text columns in this result. Reading one
        ''' never touches the other.
        ''' </summary>
        Private _MenuItems As Integer
        Public ReadOnly Property MenuItems() As String
            Get
                Return GetString(_MenuItems)
            End Get
        End Property
        ''' <summary>
        ''' SpaceMenuItems is read from its own column, separate from MenuItems. Both columns must
        ''' exist in the result set for GetOrdinal to succeed.
        ''' </summary>
        Private _SpaceMenuItems As Integer
        Public ReadOnly Property SpaceMenuItems() As String
            Get
                Return GetString(_SpaceMenuItems)
            End Get
        End Property
        ''' <summary>
        ''' CompoundUrl is read from its own column, independent of URL. Nothing here derives one
        ''' from the other.
        ''' </summary>
        Private _CompoundUrl As Integer
        Public ReadOnly Property CompoundUrl() As String
            Get
                Return GetString(_CompoundUrl)
            End Get
        End Property
        ''' <summary>
        ''' Here LayoutId is resolved before CssPath, unlike the property order. That is harmless
        ''' because lookup is by name. Every name listed must be present in the result set or this
        ''' method throws, including SpaceMenuItems and CompoundUrl.
        ''' </summary>
        Protected Overrides Sub GetOrdinal()
            ' Example: if CompoundUrl moves from last to third place in the procedure's result,
            ' its lookup now stores 2 and CompoundUrl still reads the right column. No property
            ' needs to change.
            _WebSiteId = SQLDataReader.GetOrdinal("WebSiteId")
            _FileId = SQLDataReader.GetOrdinal("FileId")
            _ParentType = SQLDataReader.GetOrdinal("ParentType")
            _ParentId = SQLDataReader.GetOrdinal("ParentId")
            _Title = SQLDataReader.GetOrdinal("Title")
            _URL = SQLDataReader.GetOrdinal("URL")
            _ThemeId = SQLDataReader.GetOrdinal("ThemeId")
            _LayoutId = SQLDataReader.GetOrdinal("LayoutId")
            _CssPath = SQLDataReader.GetOrdinal("CssPath")
            _PopularId = SQLDataReader.GetOrdinal("PopularId")
            _ZoneTemplateId = SQLDataReader.GetOrdinal("ZoneTemplateId")
            _ZoneTemplateIdDraft = SQLDataReader.GetOrdinal("ZoneTemplateIdDraft")
            _MasterPageId = SQLDataReader.GetOrdinal("MasterPageId")
            _MasterPageIdDraft = SQLDataReader.GetOrdinal("MasterPageIdDraft")
            _Created = SQLDataReader.GetOrdinal("Created")
            _CreatedBy = SQLDataReader.GetOrdinal("CreatedBy")
            _LastEdited = SQLDataReader.GetOrdinal("LastEdited")
            _LastEditedBy = SQLDataReader.GetOrdinal("LastEditedBy")
            _LastDraftCreated = SQLDataReader.GetOrdinal("LastDraftCreated")
            _LastDraftCreatedBy = SQLDataReader.GetOrdinal("LastDraftCreatedBy")
            _LastPublished = SQLDataReader.GetOrdinal("LastPublished")
            _LastPublishedBy = SQLDataReader.GetOrdinal("LastPublishedBy")
            ' The name Type has to match the column exactly. The getter converts the number to
            ' WebSiteType only later.
            _Type = SQLDataReader.GetOrdinal("Type")
            _MenuItems = SQLDataReader.GetOrdinal("MenuItems")
            _SpaceMenuItems = SQLDataReader.GetOrdinal("SpaceMenuItems")
            ' This is the 26th and final lookup for this wrapper. Each of the 26 names must be
            ' present, and any other columns are ignored.
            _CompoundUrl = SQLDataReader.GetOrdinal("CompoundUrl")
        End Sub

    End Class

#End Region


#Region "WebSiteLoadByStyleSheetId"
    ''' <summary>
    ''' Maps rows for web sites looked up by style sheet. Besides the shared columns it has
    ''' StyleSheetId, HiddenFromListWebParts and InUse. It has no layout, draft CSS, draft flag or
    ''' menu columns, so this result set need not return them.
    ''' </summary>
    Private Class WebSiteLoadByStyleSheetId
        Inherits Provider.StoredProcedureWrapperBase

        ''' <summary>
        ''' The reader is handed to the base class. The ordinals resolved below apply only to this
        ''' reader's result set.
        ''' </summary>
        Public Sub New(dataReader As SqlDataReader)
            ' The constructor does no work beyond passing the reader to the base class. The
            ' position fields below start at 0 until GetOrdinal fills them.
            MyBase.New(dataReader)
        End Sub

        ''' <summary>
        ''' The identity, parent, title, URL and theme columns repeat the other wrappers' pattern: a
        ''' position field paired with a getter that reads the current row.
        ''' </summary>
        Private _WebSiteId As Integer
        Public ReadOnly Property WebSiteId() As Integer
            Get
                Return GetInteger(_WebSiteId)
            End Get
        End Property
        Private _FileId As Integer
        Public ReadOnly Property FileId() As Integer
            Get
                Return GetInteger(_FileId)
            End Get
        End Property
        Private _ParentType As Integer
        Public ReadOnly Property ParentType() As Integer
            Get
                Return GetInteger(_ParentType)
            End Get
        End Property
        Private _ParentId As Integer
        Public ReadOnly Property ParentId() As Integer
            Get
                Return GetInteger(_ParentId)
            End Get
        End Property
        Private _Title As Integer
        Public ReadOnly Property Title() As String
            Get
                Return GetString(_Title)
            End Get
        End Property
        Private _URL As Integer
        Public ReadOnly Property URL() As String
            Get
                Return GetString(_URL)
            End Get
        End Property
        Private _ThemeId As Integer
        Public ReadOnly Property ThemeId() As Integer
            Get
                Return GetInteger(_ThemeId)
            End Get
        End Property
        Private _CssPath As Integer
        Public ReadOnly Property CssPath() As String
            Get
                Return GetString(_CssPath)
            End Get
        End Property
        Private _PopularId As Integer
        Public ReadOnly Property PopularId() As Integer
            Get
                Return GetInteger(_PopularId)
            End Get
        End Property
        ''' <summary>
        ''' StyleSheetId is resolved right after ThemeId in GetOrdinal but declared later in this
        ''' class. Since lookup is by name, the order of declarations has no effect.
        ''' </summary>
        Private _StyleSheetId As Integer
        Public ReadOnly Property StyleSheetId() As Integer
            Get
                Return GetInteger(_StyleSheetId)
            End Get
        End Property
        ''' <summary>
        ''' Read as Boolean through GetBoolean, with no conversion beyond what that helper does.
        ''' </summary>
        Private _HiddenFromListWebParts As Integer
        Public ReadOnly Property HiddenFromListWebParts() As Boolean
            Get
                Return GetBoolean(_HiddenFromListWebParts)
            End Get
        End Property
        ''' <summary>
        ''' ZoneTemplateId and its draft twin are also carried by this result shape, each read on
        ''' its own with no fallback.
        ''' </summary>
        Private _ZoneTemplateId As Integer
        Public ReadOnly Property ZoneTemplateId() As Integer
            Get
                Return GetInteger(_ZoneTemplateId)
            End Get
        End Property
        Private _ZoneTemplateIdDraft As Integer
        Public ReadOnly Property ZoneTemplateIdDraft() As Integer
            Get
                Return GetInteger(_ZoneTemplateIdDraft)
            End Get
        End Property
        ''' <summary>
        ''' MasterPageId and MasterPageIdDraft follow the same pattern, as two independent Integer
        ''' columns.
        ''' </summary>
        Private _MasterPageId As Integer
        Public ReadOnly Property MasterPageId() As Integer
            Get
                Return GetInteger(_MasterPageId)
            End Get
        End Property
        Private _MasterPageIdDraft As Integer
        Public ReadOnly Property MasterPageIdDraft() As Integer
            Get
                Return GetInteger(_MasterPageIdDraft)
            End Get
        End Property
        ''' <summary>
        ''' InUse appears only in this wrapper and is taken as stored. Its meaning comes from the
        ''' procedure, not from this class.
        ''' </summary>
        Private _InUse As Integer
        Public ReadOnly Property InUse() As Boolean
            Get
                Return GetBoolean(_InUse)
            End Get
        End Property
        ''' <summary>
        ''' These audit columns mirror the other two wrappers. Timestamps go through GetDateTime and
        ''' the …By values are Integer ids.
        ''' </summary>
        Private _Created As Integer
        Public ReadOnly Property Created() As DateTime
            Get
                Return GetDateTime(_Created)
            End Get
        End Property
        Private _CreatedBy As Integer
        Public ReadOnly Property CreatedBy() As Integer
            Get
                Return GetInteger(_CreatedBy)
            End Get
        End Property
        Private _LastEdited As Integer
        Public ReadOnly Property LastEdited() As DateTime
            Get
                Return GetDateTime(_LastEdited)
            End Get
        End Property
        Private _LastEditedBy As Integer
        Public ReadOnly Property LastEditedBy() As Integer
            Get
                Return GetInteger(_LastEditedBy)
            End Get
        End Property
        Private _LastDraftCreated As Integer
        Public ReadOnly Property LastDraftCreated() As DateTime
            Get
                Return GetDateTime(_LastDraftCreated)
            End Get
        End Property
        Private _LastDraftCreatedBy As Integer
        Public ReadOnly Property LastDraftCreatedBy() As Integer
            Get
                Return GetInteger(_LastDraftCreatedBy)
            End Get
        End Property
        Private _LastPublished As Integer
        Public ReadOnly Property LastPublished() As DateTime
            Get
                Return GetDateTime(_LastPublished)
            End Get
        End Property
        Private _LastPublishedBy As Integer
        Public ReadOnly Property LastPublishedBy() As Integer
            Get
                Return GetInteger(_LastPublishedBy)
            End Get
        End Property
        ''' <summary>
        ''' Same implicit Integer to WebSiteType conversion as in the other wrappers. An
        ''' out-of-range number is passed through unchanged, and this compiles only with Option
        ''' Strict Off.
        ''' </summary>
        Private _Type As Integer
        Public ReadOnly Property Type() As WebSiteType
            Get
                Return GetInteger(_Type)
            End Get
        End Property

        Private _MenuItems As Integer
        Private _SpaceMenuItems As Integer
        Private _CompoundUrl As Integer
        ''' <summary>
        ''' Resolves 25 columns by name. Any extra columns the procedure returns are ignored. Any
        ''' column named here but absent from the result makes GetOrdinal throw before a property
        ''' can be read.
        ''' </summary>
        Protected Overrides Sub GetOrdinal()
            ' Example: if the procedure lists WebSiteId, FileId, ParentType, ParentId, Title, URL,
            ' ThemeId, StyleSheetId in that order, StyleSheetId's lookup stores 7 and the property
            ' reads column 7.
            _WebSiteId = SQLDataReader.GetOrdinal("WebSiteId")
            _FileId = SQLDataReader.GetOrdinal("FileId")
            _ParentType = SQLDataReader.GetOrdinal("ParentType")
            _ParentId = SQLDataReader.GetOrdinal("ParentId")
            _Title = SQLDataReader.GetOrdinal("Title")
            _URL = SQLDataReader.GetOrdinal("URL")
            _ThemeId = SQLDataReader.GetOrdinal("ThemeId")
            ' StyleSheetId and HiddenFromListWebParts are looked up here, which the space wrapper
            ' never does. This procedure must therefore return both columns.
            _StyleSheetId = SQLDataReader.GetOrdinal("StyleSheetId")
            _HiddenFromListWebParts = SQLDataReader.GetOrdinal("HiddenFromListWebParts")
            _CssPath = SQLDataReader.GetOrdinal("CssPath")
            _PopularId = SQLDataReader.GetOrdinal("PopularId")
            _ZoneTemplateId = SQLDataReader.GetOrdinal("ZoneTemplateId")
            _ZoneTemplateIdDraft = SQLDataReader.GetOrdinal("ZoneTemplateIdDraft")
            _MasterPageId = SQLDataReader.GetOrdinal("MasterPageId")
            _MasterPageIdDraft = SQLDataReader.GetOrdinal("MasterPageIdDraft")
            ' InUse is requested only by this wrapper. A procedure meant for this shape must
            ' return a column with exactly that name.
            _InUse = SQLDataReader.GetOrdinal("InUse")
            _Created = SQLDataReader.GetOrdinal("Created")
            _CreatedBy = SQLDataReader.GetOrdinal("CreatedBy")
            _LastEdited = SQLDataReader.GetOrdinal("LastEdited")
            _LastEditedBy = SQLDataReader.GetOrdinal("LastEditedBy")
            _LastDraftCreated = SQLDataReader.GetOrdinal("LastDraftCreated")
            _LastDraftCreatedBy = SQLDataReader.GetOrdinal("LastDraftCreatedBy")
            _LastPublished = SQLDataReader.GetOrdinal("LastPublished")
            _LastPublishedBy = SQLDataReader.GetOrdinal("LastPublishedBy")
            ' Type is the 25th and last lookup. After it, every property of this wrapper whose
            ' field is set here can be read for the current row.
            _Type = SQLDataReader.GetOrdinal("Type")
        End Sub

    End Class

#End Region

End Class

End Namespace

' Defines typed row readers for website result sets, each built on StoredProcedureWrapperBase
' around a SqlDataReader. In each reader with a shown GetOrdinal, the override turns column names
' into ordinals once and stores them in Integer fields. The getters then pass those ordinals to
' GartaNiaDB's typed GetInteger, GetString, GetBoolean or GetDateTime on every access. Because
' GetOrdinal is an override, the base class decides when it runs, and the getters give meaningful
' results only after it has. The readers differ only in which columns they name: the URL reader
' carries the draft columns, and the load-all and master-page readers also carry StyleSheetId and
' HiddenFromListWebParts.
Imports GartaNia.Fundamentals.Model.Associations.Web
Imports GartaNia.Fundamentals.Model.Associations.CBO
Imports CommonEnums

Namespace Model.Providers.Database.Web
Partial Public Class WebSite
    Inherits GartaNia.Fundamentals.Model.Providers.Web.WebSite


    Partial Private Class WebSiteLoadByUrl
        Inherits Provider.StoredProcedureWrapperBase

        ''' <summary>
        ''' ParentId is read as a plain Integer through a stored ordinal, like every getter in this
        ''' reader. No value is kept in the class, so each call goes back to GartaNiaDB and reflects
        ''' whatever row it reads at that moment.
        ''' </summary>
        Public ReadOnly Property ParentId As Integer
            Get
                Return GartaNiaDB.GetInteger(_ParentId)
            End Get
        End Property
        ''' <summary>
        ''' Title goes through GetString rather than GetInteger. Whatever GartaNiaDB.GetString
        ''' returns for the column, including for an empty or missing value, reaches the caller
        ''' unchanged.
        ''' </summary>
        Public ReadOnly Property Title As String
            Get
                Return GartaNiaDB.GetString(_Title)
            End Get
        End Property
        ''' <summary>
        ''' URL is its own column. CompoundUrl is read separately further down, and nothing here
        ''' builds one from the other.
        ''' </summary>
        Public ReadOnly Property URL As String
            Get
                Return GartaNiaDB.GetString(_URL)
            End Get
        End Property
        ''' <summary>
        ''' ThemeId is returned as a raw Integer. This reader does not check that the number matches
        ''' any theme.
        ''' </summary>
        Public ReadOnly Property ThemeId As Integer
            Get
                Return GartaNiaDB.GetInteger(_ThemeId)
            End Get
        End Property
        ''' <summary>
        ''' CssPath is the live counterpart of CssPathDraft. The two are read from separate columns,
        ''' and neither getter falls back to the other when one is empty.
        ''' </summary>
        Public ReadOnly Property CssPath As String
            Get
                Return GartaNiaDB.GetString(_CssPath)
            End Get
        End Property
        ''' <summary>
        ''' PopularId is passed through as a plain Integer with no mapping or range check.
        ''' </summary>
        Public ReadOnly Property PopularId As Integer
            Get
                Return GartaNiaDB.GetInteger(_PopularId)
            End Get
        End Property
        ''' <summary>
        ''' LayoutId is returned exactly as GetInteger gives it. This reader attaches no meaning to
        ''' any particular number, including zero.
        ''' </summary>
        Public ReadOnly Property LayoutId As Integer
            Get
                Return GartaNiaDB.GetInteger(_LayoutId)
            End Get
        End Property
        ''' <summary>
        ''' CssPathDraft, DraftIsCreated and DraftIsModified are exposed only by this reader among
        ''' those in this class. A caller switched to any of the other readers would lose all three
        ''' values.
        ''' </summary>
        Public ReadOnly Property CssPathDraft As String
            Get
                Return GartaNiaDB.GetString(_CssPathDraft)
            End Get
        End Property
        ''' <summary>
        ''' DraftIsCreated is read through GetBoolean and returned with no extra logic. This reader
        ''' does not tie it to DraftIsModified or to any of the draft id columns.
        ''' </summary>
        Public ReadOnly Property DraftIsCreated As Boolean
            Get
                Return GartaNiaDB.GetBoolean(_DraftIsCreated)
            End Get
        End Property
        ''' <summary>
        ''' DraftIsModified is an independent Boolean column. The getter does not compare CssPath
        ''' with CssPathDraft to derive it.
        ''' </summary>
        Public ReadOnly Property DraftIsModified As Boolean
            Get
                Return GartaNiaDB.GetBoolean(_DraftIsModified)
            End Get
        End Property
        ''' <summary>
        ''' ZoneTemplateId and ZoneTemplateIdDraft come from two separate ordinals. A caller that
        ''' wants the draft value when one exists must choose between them itself.
        ''' </summary>
        Public ReadOnly Property ZoneTemplateId As Integer
            Get
                Return GartaNiaDB.GetInteger(_ZoneTemplateId)
            End Get
        End Property
        ''' <summary>
        ''' The draft zone template id is returned even when DraftIsCreated is False. No getter in
        ''' this class filters draft values by the draft flags.
        ''' </summary>
        Public ReadOnly Property ZoneTemplateIdDraft As Integer
            Get
                Return GartaNiaDB.GetInteger(_ZoneTemplateIdDraft)
            End Get
        End Property
        ''' <summary>
        ''' MasterPageId follows the same live and draft split as the zone template ids, with
        ''' MasterPageIdDraft read separately below.
        ''' </summary>
        Public ReadOnly Property MasterPageId As Integer
            Get
                Return GartaNiaDB.GetInteger(_MasterPageId)
            End Get
        End Property
        ''' <summary>
        ''' MasterPageIdDraft is returned as stored. It is not replaced with MasterPageId when the
        ''' two differ or when one is zero.
        ''' </summary>
        Public ReadOnly Property MasterPageIdDraft As Integer
            Get
                Return GartaNiaDB.GetInteger(_MasterPageIdDraft)
            End Get
        End Property
        ''' <summary>
        ''' Created is read with GetDateTime. Its paired author id, CreatedBy, is a separate Integer
        ''' column, so the two are fetched by two calls rather than one.
        ''' </summary>
        Public ReadOnly Property Created As DateTime
            Get
                Return GartaNiaDB.GetDateTime(_Created)
            End Get
        End Property
        ''' <summary>
        ''' CreatedBy is returned as a bare Integer. This reader does not resolve it to a user
        ''' record.
        ''' </summary>
        Public ReadOnly Property CreatedBy As Integer
            Get
                Return GartaNiaDB.GetInteger(_CreatedBy)
            End Get
        End Property
        ''' <summary>
        ''' LastEdited and LastEditedBy form a timestamp and author pair, as do LastDraftCreated and
        ''' LastPublished with their By columns. Each pair is read as two independent columns.
        ''' </summary>
        Public ReadOnly Property LastEdited As DateTime
            Get
                Return GartaNiaDB.GetDateTime(_LastEdited)
            End Get
        End Property
        Public ReadOnly Property LastEditedBy As Integer
            Get
                Return GartaNiaDB.GetInteger(_LastEditedBy)
            End Get
        End Property
        ''' <summary>
        ''' LastDraftCreated is a DateTime read through GetDateTime. No ordering against
        ''' LastPublished is checked here.
        ''' </summary>
        Public ReadOnly Property LastDraftCreated As DateTime
            Get
                Return GartaNiaDB.GetDateTime(_LastDraftCreated)
            End Get
        End Property
        Public ReadOnly Property LastDraftCreatedBy As Integer
            Get
                Return GartaNiaDB.GetInteger(_LastDraftCreatedBy)
            End Get
        End Property
        ''' <summary>
        ''' LastPublished is returned as read. This reader does not compare it with LastEdited or
        ''' LastDraftCreated to work out whether a newer draft exists.
        ''' </summary>
        Public ReadOnly Property LastPublished As DateTime
            Get
                Return GartaNiaDB.GetDateTime(_LastPublished)
            End Get
        End Property
        Public ReadOnly Property LastPublishedBy As Integer
            Get
                Return GartaNiaDB.GetInteger(_LastPublishedBy)
            End Get
        End Property
        ''' <summary>
        ''' The Integer from GetInteger is converted to WebSiteType with no range check, so a stored
        ''' number that no member names still comes through as that number. The implicit
        ''' Integer-to-enum conversion compiles only with Option Strict Off.
        ''' </summary>
        Public ReadOnly Property Type As GartaNia.Fundamentals.Model.Web.WebSiteType
            Get
                Return GartaNiaDB.GetInteger(_Type)
            End Get
        End Property
        ''' <summary>
        ''' MenuItems is exposed as one raw String. Any parsing of its contents is left to the
        ''' caller.
        ''' </summary>
        Public ReadOnly Property MenuItems As String
            Get
                Return GartaNiaDB.GetString(_MenuItems)
            End Get
        End Property
        ''' <summary>
        ''' SpaceMenuItems is a separate String column with the same raw handling as MenuItems.
        ''' </summary>
        Public ReadOnly Property SpaceMenuItems As String
            Get
                Return GartaNiaDB.GetString(_SpaceMenuItems)
            End Get
        End Property
        ''' <summary>
        ''' CompoundUrl comes from its own column and is not computed from URL or ParentId in this
        ''' class.
        ''' </summary>
        Public ReadOnly Property CompoundUrl As String
            Get
                Return GartaNiaDB.GetString(_CompoundUrl)
            End Get
        End Property
        ''' <summary>
        ''' StyleSheetId appears in this reader and also in the load-all and master-page readers,
        ''' but not in the theme or layout readers.
        ''' </summary>
        Public ReadOnly Property StyleSheetId As Integer
            Get
                Return GartaNiaDB.GetInteger(_StyleSheetId)
            End Get
        End Property
        ''' <summary>
        ''' HiddenFromListWebParts is read through GetBoolean. Only this reader and the load-all and
        ''' master-page readers expose it.
        ''' </summary>
        Public ReadOnly Property HiddenFromListWebParts As Boolean
            Get
                Return GartaNiaDB.GetBoolean(_HiddenFromListWebParts)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Typed reader over the load-all result set. It exposes WebSiteId, FileId, ParentType and
    ''' InUse on top of the shared website columns, but not the draft flags or CssPathDraft. Column
    ''' positions are looked up by name in GetOrdinal and kept in the Integer fields, which the
    ''' getters then pass to GartaNiaDB.
    ''' </summary>
    Private Class WebSiteLoadAll
        Inherits Provider.StoredProcedureWrapperBase

        ''' <summary>
        ''' These hold ordinals, not values. Being Integer fields they start at 0, so a getter used
        ''' before GetOrdinal has run passes 0 to GartaNiaDB whatever column it names.
        ''' </summary>
        Private _WebSiteId As Integer
        ''' <summary>
        ''' Each ordinal field pairs with one column name in GetOrdinal and one getter below. For
        ''' example, if FileId is the second column of the result set, this field holds 1.
        ''' </summary>
        Private _FileId As Integer
        Private _ParentType As Integer
        Private _ParentId As Integer
        Private _Title As Integer
        Private _URL As Integer
        Private _ThemeId As Integer
        Private _CssPath As Integer
        Private _PopularId As Integer
        Private _LayoutId As Integer
        Private _ZoneTemplateId As Integer
        Private _ZoneTemplateIdDraft As Integer
        Private _MasterPageId As Integer
        Private _MasterPageIdDraft As Integer
        ''' <summary>
        ''' _InUse is one of four ordinals, along with WebSiteId, FileId and ParentType, that this
        ''' reader has and the URL reader does not expose.
        ''' </summary>
        Private _InUse As Integer
        Private _Created As Integer
        Private _CreatedBy As Integer
        Private _LastEdited As Integer
        Private _LastEditedBy As Integer
        Private _LastDraftCreated As Integer
        Private _LastDraftCreatedBy As Integer
        Private _LastPublished As Integer
        Private _LastPublishedBy As Integer
        Private _Type As Integer
        Private _MenuItems As Integer
        Private _SpaceMenuItems As Integer
        Private _CompoundUrl As Integer
        ''' <summary>
        ''' _StyleSheetId and _HiddenFromListWebParts are the two ordinals that set this reader
        ''' apart from WebSiteLoadByLayoutId and WebSiteLoadByThemeId.
        ''' </summary>
        Private _StyleSheetId As Integer
        Private _HiddenFromListWebParts As Integer

        ''' <summary>
        ''' The reader is handed to the base class. This class keeps no reference of its own and
        ''' reaches the reader only through GartaNiaDB.SQLDataReader.
        ''' </summary>
        Public Sub New(ByVal dataReader As Microsoft.Data.SqlClient.SqlDataReader)
            ' The SqlDataReader is only forwarded to the base constructor. No column lookup
            ' happens at construction time.
            MyBase.New(dataReader)
        End Sub

        ''' <summary>
        ''' SqlDataReader.GetOrdinal throws IndexOutOfRangeException for a name the result set does
        ''' not contain. Renaming or dropping any of these columns in the stored procedure therefore
        ''' breaks the whole reader, even for columns no caller reads. Each name listed here must
        ''' also have a field and a matching getter below.
        ''' </summary>
        Protected Overrides Sub GetOrdinal()
            ' SqlDataReader.GetOrdinal returns a zero-based position. If WebSiteId were the first
            ' column, this line would store 0 and every WebSiteId read would ask GartaNiaDB for
            ' column 0.
            _WebSiteId = GartaNiaDB.SQLDataReader.GetOrdinal("WebSiteId")
            _FileId = GartaNiaDB.SQLDataReader.GetOrdinal("FileId")
            _ParentType = GartaNiaDB.SQLDataReader.GetOrdinal("ParentType")
            _ParentId = GartaNiaDB.SQLDataReader.GetOrdinal("ParentId")
            _Title = GartaNiaDB.SQLDataReader.GetOrdinal("Title")
            ' The column names must match the procedure's column names. Each field is filled from
            ' the name given in its line, so swapping two names silently makes two getters return
            ' each other's values, or throws if the types differ.
            _URL = GartaNiaDB.SQLDataReader.GetOrdinal("URL")
            _ThemeId = GartaNiaDB.SQLDataReader.GetOrdinal("ThemeId")
            ' LayoutId is looked up ahead of CssPath and PopularId, unlike the field order. This
            ' does no harm because every lookup is by name, not by position.
            _LayoutId = GartaNiaDB.SQLDataReader.GetOrdinal("LayoutId")
            _CssPath = GartaNiaDB.SQLDataReader.GetOrdinal("CssPath")
            _PopularId = GartaNiaDB.SQLDataReader.GetOrdinal("PopularId")
            ' The zone template and master page lookups, live and draft, are what this reader has
            ' over WebSiteLoadByThemeId, which names none of them.
            _ZoneTemplateId = GartaNiaDB.SQLDataReader.GetOrdinal("ZoneTemplateId")
            _ZoneTemplateIdDraft = GartaNiaDB.SQLDataReader.GetOrdinal("ZoneTemplateIdDraft")
            _MasterPageId = GartaNiaDB.SQLDataReader.GetOrdinal("MasterPageId")
            _MasterPageIdDraft = GartaNiaDB.SQLDataReader.GetOrdinal("MasterPageIdDraft")
            ' InUse sits between the id columns and the audit columns here. The master-page reader
            ' looks it up near the end, which has no effect on the values read.
            _InUse = GartaNiaDB.SQLDataReader.GetOrdinal("InUse")
            _Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
            _CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
            _LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("LastEdited")
            _LastEditedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy")
            _LastDraftCreated = GartaNiaDB.SQLDataReader.GetOrdinal("LastDraftCreated")
            _LastDraftCreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastDraftCreatedBy")
            _LastPublished = GartaNiaDB.SQLDataReader.GetOrdinal("LastPublished")
            _LastPublishedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastPublishedBy")
            ' Type is looked up as an ordinal like any other column. The enum conversion happens
            ' only in the getter.
            _Type = GartaNiaDB.SQLDataReader.GetOrdinal("Type")
            _MenuItems = GartaNiaDB.SQLDataReader.GetOrdinal("MenuItems")
            _SpaceMenuItems = GartaNiaDB.SQLDataReader.GetOrdinal("SpaceMenuItems")
            _CompoundUrl = GartaNiaDB.SQLDataReader.GetOrdinal("CompoundUrl")
            _StyleSheetId = GartaNiaDB.SQLDataReader.GetOrdinal("StyleSheetId")
            ' HiddenFromListWebParts is the last lookup. If the procedure lacks it, the exception
            ' comes after every earlier field has already been assigned.
            _HiddenFromListWebParts = GartaNiaDB.SQLDataReader.GetOrdinal("HiddenFromListWebParts")
        End Sub

        ''' <summary>
        ''' Every getter calls GartaNiaDB with its stored ordinal on each access. Nothing is cached
        ''' in this class.
        ''' </summary>
        Public ReadOnly Property WebSiteId As Integer
            Get
                Return GartaNiaDB.GetInteger(_WebSiteId)
            End Get
        End Property

        ''' <summary>
        ''' FileId is returned as a raw Integer with no check that it refers to an existing file.
        ''' </summary>
        Public ReadOnly Property FileId As Integer
            Get
                Return GartaNiaDB.GetInteger(_FileId)
            End Get
        End Property

        ''' <summary>
        ''' ParentType stays a plain Integer, while Type below is converted to WebSiteType. A caller
        ''' comparing ParentType against an enum must convert it itself.
        ''' </summary>
        Public ReadOnly Property ParentType As Integer
            Get
                Return GartaNiaDB.GetInteger(_ParentType)
            End Get
        End Property

        ''' <summary>
        ''' ParentId is read exactly as in the URL reader, through GetInteger with its own stored
        ''' ordinal.
        ''' </summary>
        Public ReadOnly Property ParentId As Integer
            Get
                Return GartaNiaDB.GetInteger(_ParentId)
            End Get
        End Property

        Public ReadOnly Property Title As String
            Get
                Return GartaNiaDB.GetString(_Title)
            End Get
        End Property

        Public ReadOnly Property URL As String
            Get
                Return GartaNiaDB.GetString(_URL)
            End Get
        End Property

        ''' <summary>
        ''' ThemeId here comes from the load-all result set. The getter is identical to the theme
        ''' reader's, but each reader holds its own ordinal for the column.
        ''' </summary>
        Public ReadOnly Property ThemeId As Integer
            Get
                Return GartaNiaDB.GetInteger(_ThemeId)
            End Get
        End Property

        Public ReadOnly Property CssPath As String
            Get
                Return GartaNiaDB.GetString(_CssPath)
            End Get
        End Property

        Public ReadOnly Property PopularId As Integer
            Get
                Return GartaNiaDB.GetInteger(_PopularId)
            End Get
        End Property

        ''' <summary>
        ''' LayoutId's ordinal was looked up before CssPath's, yet the getter uses only its own
        ''' field, so the lookup order never shifts which column is read.
        ''' </summary>
        Public ReadOnly Property LayoutId As Integer
            Get
                Return GartaNiaDB.GetInteger(_LayoutId)
            End Get
        End Property

        Public ReadOnly Property ZoneTemplateId As Integer
            Get
                Return GartaNiaDB.GetInteger(_ZoneTemplateId)
            End Get
        End Property

        ''' <summary>
        ''' ZoneTemplateIdDraft is read whatever its value. This reader has no draft flag columns to
        ''' qualify it.
        ''' </summary>
        Public ReadOnly Property ZoneTemplateIdDraft As Integer
            Get
                Return GartaNiaDB.GetInteger(_ZoneTemplateIdDraft)
            End Get
        End Property

        Public ReadOnly Property MasterPageId As Integer
            Get
                Return GartaNiaDB.GetInteger(_MasterPageId)
            End Get
        End Property

        ''' <summary>
        ''' MasterPageIdDraft is returned independently of MasterPageId, with no fallback between
        ''' the two.
        ''' </summary>
        Public ReadOnly Property MasterPageIdDraft As Integer
            Get
                Return GartaNiaDB.GetInteger(_MasterPageIdDraft)
            End Get
        End Property

        ''' <summary>
        ''' InUse is read through GetBoolean. The URL reader has no InUse getter, so this flag is
        ''' available only from the list-style readers.
        ''' </summary>
        Public ReadOnly Property InUse As Boolean
            Get
                Return GartaNiaDB.GetBoolean(_InUse)
            End Get
        End Property

        ''' <summary>
        ''' Created is read on every access. Two calls made before and after GartaNiaDB moves to
        ''' another row can therefore return different timestamps.
        ''' </summary>
        Public ReadOnly Property Created As DateTime
            Get
                Return GartaNiaDB.GetDateTime(_Created)
            End Get
        End Property

        Public ReadOnly Property CreatedBy As Integer
            Get
                Return GartaNiaDB.GetInteger(_CreatedBy)
            End Get
        End Property

        Public ReadOnly Property LastEdited As DateTime
            Get
                Return GartaNiaDB.GetDateTime(_LastEdited)
            End Get
        End Property

        Public ReadOnly Property LastEditedBy As Integer
            Get
                Return GartaNiaDB.GetInteger(_LastEditedBy)
            End Get
        End Property

        ''' <summary>
        ''' LastDraftCreated is exposed here even though this reader carries no CssPathDraft or
        ''' draft flags.
        ''' </summary>
        Public ReadOnly Property LastDraftCreated As DateTime
            Get
                Return GartaNiaDB.GetDateTime(_LastDraftCreated)
            End Get
        End Property

        Public ReadOnly Property LastDraftCreatedBy As Integer
            Get
                Return GartaNiaDB.GetInteger(_LastDraftCreatedBy)
            End Get
        End Property

        Public ReadOnly Property LastPublished As DateTime
            Get
                Return GartaNiaDB.GetDateTime(_LastPublished)
            End Get
        End Property

        Public ReadOnly Property LastPublishedBy As Integer
            Get
                Return GartaNiaDB.GetInteger(_LastPublishedBy)
            End Get
        End Property

        ''' <summary>
        ''' The same unchecked Integer-to-WebSiteType conversion as in the other readers. An
        ''' undefined stored number passes through as that number.
        ''' </summary>
        Public ReadOnly Property Type As GartaNia.Fundamentals.Model.Web.WebSiteType
            Get
                Return GartaNiaDB.GetInteger(_Type)
            End Get
        End Property

        ''' <summary>
        ''' MenuItems is handed back as a raw String, exactly as in the URL reader.
        ''' </summary>
        Public ReadOnly Property MenuItems As String
            Get
                Return GartaNiaDB.GetString(_MenuItems)
            End Get
        End Property

        Public ReadOnly Property SpaceMenuItems As String
            Get
                Return GartaNiaDB.GetString(_SpaceMenuItems)
            End Get
        End Property

        ''' <summary>
        ''' CompoundUrl is a separate column from URL and is not derived here.
        ''' </summary>
        Public ReadOnly Property CompoundUrl As String
            Get
                Return GartaNiaDB.GetString(_CompoundUrl)
            End Get
        End Property

        ''' <summary>
        ''' StyleSheetId is returned as a plain Integer. The layout and theme readers cannot supply
        ''' this value.
        ''' </summary>
        Public ReadOnly Property StyleSheetId As Integer
            Get
                Return GartaNiaDB.GetInteger(_StyleSheetId)
            End Get
        End Property

        Public ReadOnly Property HiddenFromListWebParts As Boolean
            Get
                Return GartaNiaDB.GetBoolean(_HiddenFromListWebParts)
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Same pattern as WebSiteLoadAll with a narrower column set. It has no ZoneTemplateId,
    ''' ZoneTemplateIdDraft, MasterPageId, MasterPageIdDraft, StyleSheetId or
    ''' HiddenFromListWebParts. Adding any of them here works only if the procedure behind this
    ''' reader returns that column; otherwise GetOrdinal throws.
    ''' </summary>
    Private Class WebSiteLoadByThemeId
        Inherits Provider.StoredProcedureWrapperBase

        ''' <summary>
        ''' The fields are declared in the same order as the lookups in GetOrdinal, with InUse at
        ''' the end. The set has six fewer ordinals than WebSiteLoadAll.
        ''' </summary>
        Private _WebSiteId As Integer
        Private _FileId As Integer
        Private _ParentType As Integer
        Private _ParentId As Integer
        Private _Title As Integer
        Private _URL As Integer
        Private _ThemeId As Integer
        Private _CssPath As Integer
        Private _PopularId As Integer
        Private _LayoutId As Integer
        Private _Created As Integer
        Private _CreatedBy As Integer
        Private _LastEdited As Integer
        Private _LastEditedBy As Integer
        Private _LastDraftCreated As Integer
        Private _LastDraftCreatedBy As Integer
        Private _LastPublished As Integer
        Private _LastPublishedBy As Integer
        Private _Type As Integer
        Private _MenuItems As Integer
        Private _SpaceMenuItems As Integer
        Private _CompoundUrl As Integer
        ''' <summary>
        ''' _InUse is declared last here, after CompoundUrl, but it is still filled by name in
        ''' GetOrdinal.
        ''' </summary>
        Private _InUse As Integer

        ''' <summary>
        ''' As in the other readers, the constructor only passes the reader to the base class.
        ''' Column lookup waits for the GetOrdinal override.
        ''' </summary>
        Public Sub New(ByVal dataReader As Microsoft.Data.SqlClient.SqlDataReader)
            MyBase.New(dataReader)
        End Sub

        ''' <summary>
        ''' Every name must be a column of this lookup's result set, or SqlDataReader.GetOrdinal
        ''' throws. InUse is looked up last, but order has no effect because lookups are by name.
        ''' </summary>
        Protected Overrides Sub GetOrdinal()
            ' GetOrdinal stores zero-based positions. If this procedure returned WebSiteId third,
            ' _WebSiteId would hold 2.
            _WebSiteId = GartaNiaDB.SQLDataReader.GetOrdinal("WebSiteId")
            _FileId = GartaNiaDB.SQLDataReader.GetOrdinal("FileId")
            _ParentType = GartaNiaDB.SQLDataReader.GetOrdinal("ParentType")
            _ParentId = GartaNiaDB.SQLDataReader.GetOrdinal("ParentId")
            _Title = GartaNiaDB.SQLDataReader.GetOrdinal("Title")
            _URL = GartaNiaDB.SQLDataReader.GetOrdinal("URL")
            ' ThemeId is looked up like every other column here. This reader does not filter rows
            ' by it.
            _ThemeId = GartaNiaDB.SQLDataReader.GetOrdinal("ThemeId")
            _CssPath = GartaNiaDB.SQLDataReader.GetOrdinal("CssPath")
            _PopularId = GartaNiaDB.SQLDataReader.GetOrdinal("PopularId")
            ' LayoutId comes after CssPath and PopularId here, unlike in WebSiteLoadAll, which
            ' makes no difference because each lookup is by name.
            _LayoutId = GartaNiaDB.SQLDataReader.GetOrdinal("LayoutId")
            _Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
            _CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
            _LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("LastEdited")
            _LastEditedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy")
            _LastDraftCreated = GartaNiaDB.SQLDataReader.GetOrdinal("LastDraftCreated")
            _LastDraftCreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastDraftCreatedBy")
            _LastPublished = GartaNiaDB.SQLDataReader.GetOrdinal("LastPublished")
            _LastPublishedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastPublishedBy")
            ' Type's ordinal is stored like any other. The unchecked enum conversion happens only
            ' when the getter runs.
            _Type = GartaNiaDB.SQLDataReader.GetOrdinal("Type")
            _MenuItems = GartaNiaDB.SQLDataReader.GetOrdinal("MenuItems")
            _SpaceMenuItems = GartaNiaDB.SQLDataReader.GetOrdinal("SpaceMenuItems")
            _CompoundUrl = GartaNiaDB.SQLDataReader.GetOrdinal("CompoundUrl")
            ' If InUse is missing from the result set, this last lookup throws after all earlier
            ' fields have already been set.
            _InUse = GartaNiaDB.SQLDataReader.GetOrdinal("InUse")
        End Sub

        ''' <summary>
        ''' The getters take the ordinals stored by GetOrdinal above. A property added without a
        ''' matching lookup there would read with ordinal 0.
        ''' </summary>
        Public ReadOnly Property WebSiteId As Integer
            Get
                Return GartaNiaDB.GetInteger(_WebSiteId)
            End Get
        End Property

        ''' <summary>
        ''' FileId returns a raw Integer from the theme lookup's row, read with this reader's own
        ''' ordinal.
        ''' </summary>
        Public ReadOnly Property FileId As Integer
            Get
                Return GartaNiaDB.GetInteger(_FileId)
            End Get
        End Property

        ''' <summary>
        ''' ParentType is kept as an Integer here, as in WebSiteLoadAll, not converted to an enum.
        ''' </summary>
        Public ReadOnly Property ParentType As Integer
            Get
                Return GartaNiaDB.GetInteger(_ParentType)
            End Get
        End Property

        Public ReadOnly Property ParentId As Integer
            Get
                Return GartaNiaDB.GetInteger(_ParentId)
            End Get
        End Property

        Public ReadOnly Property Title As String
            Get
                Return GartaNiaDB.GetString(_Title)
            End Get
        End Property

        Public ReadOnly Property URL As String
            Get
                Return GartaNiaDB.GetString(_URL)
            End Get
        End Property

        ''' <summary>
        ''' ThemeId is read back from the row rather than taken from any argument, so a caller gets
        ''' the stored value even when it already knows the theme.
        ''' </summary>
        Public ReadOnly Property ThemeId As Integer
            Get
                Return GartaNiaDB.GetInteger(_ThemeId)
            End Get
        End Property

        Public ReadOnly Property CssPath As String
            Get
                Return GartaNiaDB.GetString(_CssPath)
            End Get
        End Property

        Public ReadOnly Property PopularId As Integer
            Get
                Return GartaNiaDB.GetInteger(_PopularId)
            End Get
        End Property

        ''' <summary>
        ''' LayoutId is available here, but ZoneTemplateId and MasterPageId are not, since this
        ''' reader never looks them up.
        ''' </summary>
        Public ReadOnly Property LayoutId As Integer
            Get
                Return GartaNiaDB.GetInteger(_LayoutId)
            End Get
        End Property

        Public ReadOnly Property Created As DateTime
            Get
                Return GartaNiaDB.GetDateTime(_Created)
            End Get
        End Property

        Public ReadOnly Property CreatedBy As Integer
            Get
                Return GartaNiaDB.GetInteger(_CreatedBy)
            End Get
        End Property

        Public ReadOnly Property LastEdited As DateTime
            Get
                Return GartaNiaDB.GetDateTime(_LastEdited)
            End Get
        End Property

        Public ReadOnly Property LastEditedBy As Integer
            Get
                Return GartaNiaDB.GetInteger(_LastEditedBy)
            End Get
        End Property

        ''' <summary>
        ''' LastDraftCreated is exposed without any draft flag, so a caller cannot tell from this
        ''' reader alone whether the draft still exists.
        ''' </summary>
        Public ReadOnly Property LastDraftCreated As DateTime
            Get
                Return GartaNiaDB.GetDateTime(_LastDraftCreated)
            End Get
        End Property

        Public ReadOnly Property LastDraftCreatedBy As Integer
            Get
                Return GartaNiaDB.GetInteger(_LastDraftCreatedBy)
            End Get
        End Property

        Public ReadOnly Property LastPublished As DateTime
            Get
                Return GartaNiaDB.GetDateTime(_LastPublished)
            End Get
        End Property

        Public ReadOnly Property LastPublishedBy As Integer
            Get
                Return GartaNiaDB.GetInteger(_LastPublishedBy)
            End Get
        End Property

        ''' <summary>
        ''' Unchecked conversion to WebSiteType. A stored number with no matching member is returned
        ''' as is.
        ''' </summary>
        Public ReadOnly Property Type As GartaNia.Fundamentals.Model.Web.WebSiteType
            Get
                Return GartaNiaDB.GetInteger(_Type)
            End Get
        End Property

        ''' <summary>
        ''' MenuItems is passed through as a raw String with no parsing.
        ''' </summary>
        Public ReadOnly Property MenuItems As String
            Get
                Return GartaNiaDB.GetString(_MenuItems)
            End Get
        End Property

        Public ReadOnly Property SpaceMenuItems As String
            Get
                Return GartaNiaDB.GetString(_SpaceMenuItems)
            End Get
        End Property

        Public ReadOnly Property CompoundUrl As String
            Get
                Return GartaNiaDB.GetString(_CompoundUrl)
            End Get
        End Property

        ''' <summary>
        ''' InUse is the last getter here, matching its last place in GetOrdinal. Its result comes
        ''' from GetBoolean and is not changed.
        ''' </summary>
        Public ReadOnly Property InUse As Boolean
            Get
                Return GartaNiaDB.GetBoolean(_InUse)
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Same column names as WebSiteLoadAll except StyleSheetId and HiddenFromListWebParts, which
    ''' this reader neither looks up nor exposes. Callers that need those two values cannot get them
    ''' from this row.
    ''' </summary>
    Private Class WebSiteLoadByLayoutId
        Inherits Provider.StoredProcedureWrapperBase

        ''' <summary>
        ''' This field set matches WebSiteLoadAll except that it has no StyleSheetId or
        ''' HiddenFromListWebParts ordinal.
        ''' </summary>
        Private _WebSiteId As Integer
        Private _FileId As Integer
        Private _ParentType As Integer
        Private _ParentId As Integer
        Private _Title As Integer
        Private _URL As Integer
        Private _ThemeId As Integer
        Private _CssPath As Integer
        Private _PopularId As Integer
        Private _LayoutId As Integer
        Private _ZoneTemplateId As Integer
        Private _ZoneTemplateIdDraft As Integer
        Private _MasterPageId As Integer
        Private _MasterPageIdDraft As Integer
        Private _InUse As Integer
        Private _Created As Integer
        Private _CreatedBy As Integer
        Private _LastEdited As Integer
        Private _LastEditedBy As Integer
        Private _LastDraftCreated As Integer
        Private _LastDraftCreatedBy As Integer
        Private _LastPublished As Integer
        Private _LastPublishedBy As Integer
        Private _Type As Integer
        Private _MenuItems As Integer
        Private _SpaceMenuItems As Integer
        ''' <summary>
        ''' _CompoundUrl is the last ordinal declared, and CompoundUrl is also the last name looked
        ''' up below.
        ''' </summary>
        Private _CompoundUrl As Integer

        ''' <summary>
        ''' The constructor only forwards the reader, with no lookups at construction.
        ''' </summary>
        Public Sub New(ByVal dataReader As Microsoft.Data.SqlClient.SqlDataReader)
            MyBase.New(dataReader)
        End Sub

        ''' <summary>
        ''' Lookups by name, so a column the layout procedure stops returning makes
        ''' SqlDataReader.GetOrdinal throw for the whole reader. The order of these lines does not
        ''' matter.
        ''' </summary>
        Protected Overrides Sub GetOrdinal()
            ' Each assignment here replaces a field's default 0 with the real zero-based position.
            ' For example, if WebSiteId were the fifth column, the field would hold 4.
            _WebSiteId = GartaNiaDB.SQLDataReader.GetOrdinal("WebSiteId")
            _FileId = GartaNiaDB.SQLDataReader.GetOrdinal("FileId")
            _ParentType = GartaNiaDB.SQLDataReader.GetOrdinal("ParentType")
            _ParentId = GartaNiaDB.SQLDataReader.GetOrdinal("ParentId")
            _Title = GartaNiaDB.SQLDataReader.GetOrdinal("Title")
            _URL = GartaNiaDB.SQLDataReader.GetOrdinal("URL")
            _ThemeId = GartaNiaDB.SQLDataReader.GetOrdinal("ThemeId")
            ' LayoutId is looked up here in the same position as in WebSiteLoadAll. The getter
            ' reads the same column whatever the order.
            _LayoutId = GartaNiaDB.SQLDataReader.GetOrdinal("LayoutId")
            _CssPath = GartaNiaDB.SQLDataReader.GetOrdinal("CssPath")
            _PopularId = GartaNiaDB.SQLDataReader.GetOrdinal("PopularId")
            _ZoneTemplateId = GartaNiaDB.SQLDataReader.GetOrdinal("ZoneTemplateId")
            _ZoneTemplateIdDraft = GartaNiaDB.SQLDataReader.GetOrdinal("ZoneTemplateIdDraft")
            _MasterPageId = GartaNiaDB.SQLDataReader.GetOrdinal("MasterPageId")
            _MasterPageIdDraft = GartaNiaDB.SQLDataReader.GetOrdinal("MasterPageIdDraft")
            ' InUse is looked up between the master page ids and Created, the same place as in
            ' WebSiteLoadAll.
            _InUse = GartaNiaDB.SQLDataReader.GetOrdinal("InUse")
            _Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
            _CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
            _LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("LastEdited")
            _LastEditedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy")
            _LastDraftCreated = GartaNiaDB.SQLDataReader.GetOrdinal("LastDraftCreated")
            _LastDraftCreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastDraftCreatedBy")
            _LastPublished = GartaNiaDB.SQLDataReader.GetOrdinal("LastPublished")
            _LastPublishedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastPublishedBy")
            _Type = GartaNiaDB.SQLDataReader.GetOrdinal("Type")
            _MenuItems = GartaNiaDB.SQLDataReader.GetOrdinal("MenuItems")
            _SpaceMenuItems = GartaNiaDB.SQLDataReader.GetOrdinal("SpaceMenuItems")
            ' CompoundUrl is the last lookup. Nothing follows it for StyleSheetId or
            ' HiddenFromListWebParts, which is why those getters are absent.
            _CompoundUrl = GartaNiaDB.SQLDataReader.GetOrdinal("CompoundUrl")
        End Sub

        ''' <summary>
        ''' As in the other readers, each getter reads through GartaNiaDB on every access using the
        ''' ordinal stored above.
        ''' </summary>
        Public ReadOnly Property WebSiteId As Integer
            Get
                Return GartaNiaDB.GetInteger(_WebSiteId)
            End Get
        End Property

        ''' <summary>
        ''' FileId comes from the layout lookup's row, using this reader's own stored ordinal.
        ''' </summary>
        Public ReadOnly Property FileId As Integer
            Get
                Return GartaNiaDB.GetInteger(_FileId)
            End Get
        End Property

        ''' <summary>
        ''' ParentType is returned as a raw Integer, not as WebSiteType.
        ''' </summary>
        Public ReadOnly Property ParentType As Integer
            Get
                Return GartaNiaDB.GetInteger(_ParentType)
            End Get
        End Property

        Public ReadOnly Property ParentId As Integer
            Get
                Return GartaNiaDB.GetInteger(_ParentId)
            End Get
        End Property

        Public ReadOnly Property Title As String
            Get
                Return GartaNiaDB.GetString(_Title)
            End Get
        End Property

        Public ReadOnly Property URL As String
            Get
                Return GartaNiaDB.GetString(_URL)
            End Get
        End Property

        Public ReadOnly Property ThemeId As Integer
            Get
                Return GartaNiaDB.GetInteger(_ThemeId)
            End Get
        End Property

        Public ReadOnly Property CssPath As String
            Get
                Return GartaNiaDB.GetString(_CssPath)
            End Get
        End Property

        Public ReadOnly Property PopularId As Integer
            Get
                Return GartaNiaDB.GetInteger(_PopularId)
            End Get
        End Property

        ''' <summary>
        ''' LayoutId is read back from the row with no comparison against the layout this reader was
        ''' asked about.
        ''' </summary>
        Public ReadOnly Property LayoutId As Integer
            Get
                Return GartaNiaDB.GetInteger(_LayoutId)
            End Get
        End Property

        ''' <summary>
        ''' ZoneTemplateId and ZoneTemplateIdDraft are both exposed here, unlike in the theme
        ''' reader, and are returned without any choice between them.
        ''' </summary>
        Public ReadOnly Property ZoneTemplateId As Integer
            Get
                Return GartaNiaDB.GetInteger(_ZoneTemplateId)
            End Get
        End Property

        Public ReadOnly Property ZoneTemplateIdDraft As Integer
            Get
                Return GartaNiaDB.GetInteger(_ZoneTemplateIdDraft)
            End Get
        End Property

        ''' <summary>
        ''' MasterPageId and MasterPageIdDraft are read from separate ordinals and returned
        ''' independently.
        ''' </summary>
        Public ReadOnly Property MasterPageId As Integer
            Get
                Return GartaNiaDB.GetInteger(_MasterPageId)
            End Get
        End Property

        Public ReadOnly Property MasterPageIdDraft As Integer
            Get
                Return GartaNiaDB.GetInteger(_MasterPageIdDraft)
            End Get
        End Property

        ''' <summary>
        ''' InUse is read through GetBoolean with no further logic.
        ''' </summary>
        Public ReadOnly Property InUse As Boolean
            Get
                Return GartaNiaDB.GetBoolean(_InUse)
            End Get
        End Property

        Public ReadOnly Property Created As DateTime
            Get
                Return GartaNiaDB.GetDateTime(_Created)
            End Get
        End Property

        Public ReadOnly Property CreatedBy As Integer
            Get
                Return GartaNiaDB.GetInteger(_CreatedBy)
            End Get
        End Property

        Public ReadOnly Property LastEdited As DateTime
            Get
                Return GartaNiaDB.GetDateTime(_LastEdited)
            End Get
        End Property

        Public ReadOnly Property LastEditedBy As Integer
            Get
                Return GartaNiaDB.GetInteger(_LastEditedBy)
            End Get
        End Property

        ''' <summary>
        ''' LastDraftCreated is read on each access through GetDateTime. No draft flag here
        ''' qualifies it.
        ''' </summary>
        Public ReadOnly Property LastDraftCreated As DateTime
            Get
                Return GartaNiaDB.GetDateTime(_LastDraftCreated)
            End Get
        End Property

        Public ReadOnly Property LastDraftCreatedBy As Integer
            Get
                Return GartaNiaDB.GetInteger(_LastDraftCreatedBy)
            End Get
        End Property

        Public ReadOnly Property LastPublished As DateTime
            Get
                Return GartaNiaDB.GetDateTime(_LastPublished)
            End Get
        End Property

        Public ReadOnly Property LastPublishedBy As Integer
            Get
                Return GartaNiaDB.GetInteger(_LastPublishedBy)
            End Get
        End Property

        ''' <summary>
        ''' Unchecked conversion to WebSiteType. An undefined stored number comes through unchanged.
        ''' </summary>
        Public ReadOnly Property Type As GartaNia.Fundamentals.Model.Web.WebSiteType
            Get
                Return GartaNiaDB.GetInteger(_Type)
            End Get
        End Property

        ''' <summary>
        ''' MenuItems and SpaceMenuItems are separate raw String columns, and neither is parsed
        ''' here.
        ''' </summary>
        Public ReadOnly Property MenuItems As String
            Get
                Return GartaNiaDB.GetString(_MenuItems)
            End Get
        End Property

        Public ReadOnly Property SpaceMenuItems As String
            Get
                Return GartaNiaDB.GetString(_SpaceMenuItems)
            End Get
        End Property

        ''' <summary>
        ''' CompoundUrl is the last getter in this reader. It reads its own column and is not built
        ''' from URL.
        ''' </summary>
        Public ReadOnly Property CompoundUrl As String
            Get
                Return GartaNiaDB.GetString(_CompoundUrl)
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Looks up and exposes the same column names as WebSiteLoadAll, including StyleSheetId and
    ''' HiddenFromListWebParts. Only the lookup order differs: InUse comes after CompoundUrl here.
    ''' </summary>
    Private Class WebSiteLoadByMasterPageId
        Inherits Provider.StoredProcedureWrapperBase

        ''' <summary>
        ''' These fields cover the same columns as WebSiteLoadAll, declared with InUse, StyleSheetId
        ''' and HiddenFromListWebParts at the end to match the lookups below.
        ''' </summary>
        Private _WebSiteId As Integer
        Private _FileId As Integer
        Private _ParentType As Integer
        Private _ParentId As Integer
        Private _Title As Integer
        Private _URL As Integer
        Private _ThemeId As Integer
        Private _CssPath As Integer
        Private _PopularId As Integer
        Private _LayoutId As Integer
        Private _ZoneTemplateId As Integer
        Private _ZoneTemplateIdDraft As Integer
        Private _MasterPageId As Integer
        Private _MasterPageIdDraft As Integer
        Private _Created As Integer
        Private _CreatedBy As Integer
        Private _LastEdited As Integer
        Private _LastEditedBy As Integer
        Private _LastDraftCreated As Integer
        Private _LastDraftCreatedBy As Integer
        Private _LastPublished As Integer
        Private _LastPublishedBy As Integer
        Private _Type As Integer
        Private _MenuItems As Integer
        Private _SpaceMenuItems As Integer
        Private _CompoundUrl As Integer
        Private _InUse As Integer
        Private _StyleSheetId As Integer
        ''' <summary>
        ''' _HiddenFromListWebParts is the last of the 29 ordinals in this reader.
        ''' </summary>
        Private _HiddenFromListWebParts As Integer

        ''' <summary>
        ''' The SqlDataReader is forwarded to the base constructor, and ordinals are resolved later
        ''' through the GetOrdinal override.
        ''' </summary>
        Public Sub New(ByVal dataReader As Microsoft.Data.SqlClient.SqlDataReader)
            MyBase.New(dataReader)
        End Sub

        ''' <summary>
        ''' Each name must be present in the master-page lookup's result set, or
        ''' SqlDataReader.GetOrdinal throws. Because lookups are by name, the differing order from
        ''' WebSiteLoadAll changes nothing.
        ''' </summary>
        Protected Overrides Sub GetOrdinal()
            ' Each line stores a zero-based column position. For example, if WebSiteId were the
            ' second column, this line would store 1.
            _WebSiteId = GartaNiaDB.SQLDataReader.GetOrdinal("WebSiteId")
            _FileId = GartaNiaDB.SQLDataReader.GetOrdinal("FileId")
            _ParentType = GartaNiaDB.SQLDataReader.GetOrdinal("ParentType")
            _ParentId = GartaNiaDB.SQLDataReader.GetOrdinal("ParentId")
            _Title = GartaNiaDB.SQLDataReader.GetOrdinal("Title")
            _URL = GartaNiaDB.SQLDataReader.GetOrdinal("URL")
            _ThemeId = GartaNiaDB.SQLDataReader.GetOrdinal("ThemeId")
            _LayoutId = GartaNiaDB.SQLDataReader.GetOrdinal("LayoutId")
            _CssPath = GartaNiaDB.SQLDataReader.GetOrdinal("CssPath")
            _PopularId = GartaNiaDB.SQLDataReader.GetOrdinal("PopularId")
            _ZoneTemplateId = GartaNiaDB.SQLDataReader.GetOrdinal("ZoneTemplateId")
            _ZoneTemplateIdDraft = GartaNiaDB.SQLDataReader.GetOrdinal("ZoneTemplateIdDraft")
            _MasterPageId = GartaNiaDB.SQLDataReader.GetOrdinal("MasterPageId")
            _MasterPageIdDraft = GartaNiaDB.SQLDataReader.GetOrdinal("MasterPageIdDraft")
            ' Created through LastPublishedBy are looked up in one contiguous run, and each
            ' assigns only its own field.
            _Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
            _CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
            _LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("LastEdited")
            _LastEditedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy")
            _LastDraftCreated = GartaNiaDB.SQLDataReader.GetOrdinal("LastDraftCreated")
            _LastDraftCreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastDraftCreatedBy")
            _LastPublished = GartaNiaDB.SQLDataReader.GetOrdinal("LastPublished")
            _LastPublishedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastPublishedBy")
            _Type = GartaNiaDB.SQLDataReader.GetOrdinal("Type")
            _MenuItems = GartaNiaDB.SQLDataReader.GetOrdinal("MenuItems")
            _SpaceMenuItems = GartaNiaDB.SQLDataReader.GetOrdinal("SpaceMenuItems")
            _CompoundUrl = GartaNiaDB.SQLDataReader.GetOrdinal("CompoundUrl")
            ' InUse is looked up after CompoundUrl here rather than after MasterPageIdDraft, and
            ' the getter reads the same column either way.
            _InUse = GartaNiaDB.SQLDataReader.GetOrdinal("InUse")
            _StyleSheetId = GartaNiaDB.SQLDataReader.GetOrdinal("StyleSheetId")
            ' If HiddenFromListWebParts is missing, this final lookup throws after all other
            ' ordinals are set.
            _HiddenFromListWebParts = GartaNiaDB.SQLDataReader.GetOrdinal("HiddenFromListWebParts")
        End Sub

        ''' <summary>
        ''' Getters use the ordinals stored by GetOrdinal and call GartaNiaDB on every access.
        ''' Nothing is cached.
        ''' </summary>
        Public ReadOnly Property WebSiteId As Integer
            Get
                Return GartaNiaDB.GetInteger(_WebSiteId)
            End Get
        End Property

        ''' <summary>
        ''' FileId is returned as a raw Integer from the master-page lookup's row.
        ''' </summary>
        Public ReadOnly Property FileId As Integer
            Get
                Return GartaNiaDB.GetInteger(_FileId)
            End Get
        End Property

        ''' <summary>
        ''' ParentType stays a plain Integer here, as in every reader that exposes it.
        ''' </summary>
        Public ReadOnly Property ParentType As Integer
            Get
                Return GartaNiaDB.GetInteger(_ParentType)
            End Get
        End Property

        Public ReadOnly Property ParentId As Integer
            Get
                Return GartaNiaDB.GetInteger(_ParentId)
            End Get
        End Property

        Public ReadOnly Property Title As String
            Get
                Return GartaNiaDB.GetString(_Title)
            End Get
        End Property

        Public ReadOnly Property URL As String
            Get
                Return GartaNiaDB.GetString(_URL)
            End Get
        End Property

        Public ReadOnly Property ThemeId As Integer
            Get
                Return GartaNiaDB.GetInteger(_ThemeId)
            End Get
        End Property

        Public ReadOnly Property CssPath As String
            Get
                Return GartaNiaDB.GetString(_CssPath)
            End Get
        End Property

        Public ReadOnly Property PopularId As Integer
            Get
                Return GartaNiaDB.GetInteger(_PopularId)
            End Get
        End Property

        Public ReadOnly Property LayoutId As Integer
            Get
                Return GartaNiaDB.GetInteger(_LayoutId)
            End Get
        End Property

        Public ReadOnly Property ZoneTemplateId As Integer
            Get
                Return GartaNiaDB.GetInteger(_ZoneTemplateId)
            End Get
        End Property

        Public ReadOnly Property ZoneTemplateIdDraft As Integer
            Get
                Return GartaNiaDB.GetInteger(_ZoneTemplateIdDraft)
            End Get
        End Property


        ''' <summary>
        ''' MasterPageId is read back from the row rather than taken from the caller's input.
        ''' </summary>
        Public ReadOnly Property MasterPageId As Integer
            Get
                Return GartaNiaDB.GetInteger(_MasterPageId)
            End Get
        End Property

        ''' <summary>
        ''' MasterPageIdDraft is returned independently of MasterPageId, with no fallback between
        ''' the two.
        ''' </summary>
        Public ReadOnly Property MasterPageIdDraft As Integer
            Get
                Return GartaNiaDB.GetInteger(_MasterPageIdDraft)
            End Get
        End Property

        Public ReadOnly Property Created As DateTime
            Get
                Return GartaNiaDB.GetDateTime(_Created)
            End Get
        End Property

        Public ReadOnly Property CreatedBy As Integer
            Get
                Return GartaNiaDB.GetInteger(_CreatedBy)
            End Get
        End Property

        Public ReadOnly Property LastEdited As DateTime
            Get
                Return GartaNiaDB.GetDateTime(_LastEdited)
            End Get
        End Property

        Public ReadOnly Property LastEditedBy As Integer
            Get
                Return GartaNiaDB.GetInteger(_LastEditedBy)
            End Get
        End Property

        ''' <summary>
        ''' LastDraftCreated is exposed here without CssPathDraft or any draft flag.
        ''' </summary>
        Public ReadOnly Property LastDraftCreated As DateTime
            Get
                Return GartaNiaDB.GetDateTime(_LastDraftCreated)
            End Get
        End Property

        Public ReadOnly Property LastDraftCreatedBy As Integer
            Get
                Return GartaNiaDB.GetInteger(_LastDraftCreatedBy)
            End Get
        End Property

        Public ReadOnly Property LastPublished As DateTime
            Get
                Return GartaNiaDB.GetDateTime(_LastPublished)
            End Get
        End Property

        Public ReadOnly Property LastPublishedBy As Integer
            Get
                Return GartaNiaDB.GetInteger(_LastPublishedBy)
            End Get
        End Property

        ''' <summary>
        ''' Unchecked conversion to WebSiteType, as in the other readers. A number no member names
        ''' is returned unchanged.
        ''' </summary>
        Public ReadOnly Property Type As GartaNia.Fundamentals.Model.Web.WebSiteType
            Get
                Return GartaNiaDB.GetInteger(_Type)
            End Get
        End Property

        Public ReadOnly Property MenuItems As String
            Get
                Return GartaNiaDB.GetString(_MenuItems)
            End Get
        End Property

        Public ReadOnly Property SpaceMenuItems As String
            Get
                Return GartaNiaDB.GetString(_SpaceMenuItems)
            End Get
        End Property

        Public ReadOnly Property CompoundUrl As String
            Get
                Return GartaNiaDB.GetString(_CompoundUrl)
            End Get
        End Property

        ''' <summary>
        ''' InUse is read through GetBoolean from the ordinal looked up after CompoundUrl.
        ''' </summary>
        Public ReadOnly Property InUse As Boolean
            Get
                Return GartaNiaDB.GetBoolean(_InUse)
            End Get
        End Property

        ''' <summary>
        ''' StyleSheetId is available here and in WebSiteLoadAll, but not from the theme or layout
        ''' readers.
        ''' </summary>
        Public ReadOnly Property StyleSheetId As Integer
            Get
                Return GartaNiaDB.GetInteger(_StyleSheetId)
            End Get
        End Property

        ''' <summary>
        ''' HiddenFromListWebParts is the last getter in this reader and reads the last ordinal
        ''' stored by GetOrdinal.
        ''' </summary>
        Public ReadOnly Property HiddenFromListWebParts As Boolean
            Get
                Return GartaNiaDB.GetBoolean(_HiddenFromListWebParts)
            End Get
        End Property

    End Class

End Class
End Namespace

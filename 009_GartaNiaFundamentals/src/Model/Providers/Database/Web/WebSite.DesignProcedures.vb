' Maps the result sets of several website stored procedures onto typed, read-only properties, with
' one private nested wrapper class per procedure inside the WebSite provider. The wrappers that
' take a SqlDataReader hand it to StoredProcedureWrapperBase and override GetOrdinal, which turns
' each expected column name into a zero-based position held in an Integer field. Their properties
' then pass those positions to the GartaNiaDB helpers (GetInteger, GetString, GetBoolean,
' GetDateTime) on each call, so GetOrdinal must have run before any property is read. The four
' LoadBy...Id wrappers expect the same 23 columns, the URL wrapper a wider set with draft columns
' and without InUse, and the CSS wrapper a single column.
Imports GartaNia.Fundamentals.Model.Base
Imports GartaNia.Fundamentals.Model.Base.Logic

Namespace Model.Providers.Database.Web
    Partial Public Class WebSite
        Inherits Model.Providers.Web.WebSite

#Region " Stored Procedures"

#Region "WebSiteCreateDraftViaCopy"
        Partial Private Class WebSiteCreateDraftViaCopy
            Inherits Provider.StoredProcedureWrapperBase

            ''' <summary>
            ''' Each property here reads no value of its own. It passes the ordinal held in the
            ''' matching underscore field to GartaNiaDB on every call, so those fields must be bound
            ''' before any property is read.
            ''' </summary>
            Public ReadOnly Property ThemeId() As Integer
                Get
                    ' If _ThemeId was never assigned it still holds the Integer default 0, so this
                    ' call would ask GartaNiaDB for the first column of the row instead of ThemeId
                    ' and return the wrong value without any error.
                    Return GartaNiaDB.GetInteger(_ThemeId)
                End Get
            End Property

            Public ReadOnly Property CssPath() As String
                Get
                    Return GartaNiaDB.GetString(_CssPath)
                End Get
            End Property


            Public ReadOnly Property PopularId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_PopularId)
                End Get
            End Property
            Public ReadOnly Property LayoutId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_LayoutId)
                End Get
            End Property
            ''' <summary>
            ''' CssPathDraft sits beside CssPath, ZoneTemplateIdDraft beside ZoneTemplateId and
            ''' MasterPageIdDraft beside MasterPageId; each member of a pair has its own ordinal
            ''' field, so the draft and published values are two independent reads and changing one
            ''' property never affects the other.
            ''' </summary>
            Public ReadOnly Property CssPathDraft() As String
                Get
                    Return GartaNiaDB.GetString(_CssPathDraft)
                End Get
            End Property

            ''' <summary>
            ''' DraftIsCreated and DraftIsModified are separate Boolean reads through their own
            ''' ordinals; neither is derived from the other here, so any rule that a modified draft
            ''' must also be created has to come from the data itself.
            ''' </summary>
            Public ReadOnly Property DraftIsCreated() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_DraftIsCreated)
                End Get
            End Property

            Public ReadOnly Property DraftIsModified() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_DraftIsModified)
                End Get
            End Property
            Public ReadOnly Property ZoneTemplateId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ZoneTemplateId)
                End Get
            End Property

            Public ReadOnly Property ZoneTemplateIdDraft() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ZoneTemplateIdDraft)
                End Get
            End Property

            Public ReadOnly Property MasterPageId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_MasterPageId)
                End Get
            End Property

            Public ReadOnly Property MasterPageIdDraft() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_MasterPageIdDraft)
                End Get
            End Property
            ''' <summary>
            ''' From here the audit columns come in pairs: a DateTime read for the moment and an
            ''' Integer read for the matching By column, four pairs in all (Created, LastEdited,
            ''' LastDraftCreated, LastPublished).
            ''' </summary>
            Public ReadOnly Property Created() As DateTime
                Get
                    Return GartaNiaDB.GetDateTime(_Created)
                End Get
            End Property

            Public ReadOnly Property CreatedBy() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_CreatedBy)
                End Get
            End Property

            Public ReadOnly Property LastEdited() As DateTime
                Get
                    Return GartaNiaDB.GetDateTime(_LastEdited)
                End Get
            End Property

            Public ReadOnly Property LastEditedBy() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_LastEditedBy)
                End Get
            End Property


            Public ReadOnly Property LastDraftCreated() As DateTime
                Get
                    Return GartaNiaDB.GetDateTime(_LastDraftCreated)
                End Get
            End Property

            Public ReadOnly Property LastDraftCreatedBy() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_LastDraftCreatedBy)
                End Get
            End Property

            Public ReadOnly Property LastPublished() As DateTime
                Get
                    Return GartaNiaDB.GetDateTime(_LastPublished)
                End Get
            End Property

            Public ReadOnly Property LastPublishedBy() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_LastPublishedBy)
                End Get
            End Property

            ''' <summary>
            ''' CType to an enum does not check the value, so an integer in the Type column with no
            ''' matching WebSiteType member still comes back as that number typed as WebSiteType
            ''' rather than raising an error; callers that switch on Type should expect unlisted
            ''' values.
            ''' </summary>
            Public ReadOnly Property Type() As Model.Web.WebSiteType
                Get
                    Return CType(GartaNiaDB.GetInteger(_Type), Model.Web.WebSiteType)
                End Get
            End Property

            ''' <summary>
            ''' MenuItems and SpaceMenuItems are returned exactly as GartaNiaDB.GetString gives
            ''' them; no splitting or parsing happens in this class, so any structure inside the
            ''' strings is left to the caller.
            ''' </summary>
            Public ReadOnly Property MenuItems() As String
                Get
                    Return GartaNiaDB.GetString(_MenuItems)
                End Get
            End Property

            Public ReadOnly Property SpaceMenuItems() As String
                Get
                    Return GartaNiaDB.GetString(_SpaceMenuItems)
                End Get
            End Property
            Public ReadOnly Property CompoundUrl() As String
                Get
                    Return GartaNiaDB.GetString(_CompoundUrl)
                End Get
            End Property
            ''' <summary>
            ''' StyleSheetId is read as a plain Integer from its own ordinal, independent of the
            ''' CssPath and CssPathDraft strings above.
            ''' </summary>
            Public ReadOnly Property StyleSheetId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_StyleSheetId)
                End Get
            End Property
            ''' <summary>
            ''' Read as a Boolean through GartaNiaDB, like the draft flags above.
            ''' </summary>
            Public ReadOnly Property HiddenFromListWebParts() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_HiddenFromListWebParts)
                End Get
            End Property

        End Class
#End Region

#Region "WebSiteLoadByWebPartDesignId"
        ''' <summary>
        ''' Reads website rows for the LoadByWebPartDesignId result set. It expects the same 23
        ''' columns as the menu, zone template and content template wrappers below, but each of the
        ''' four keeps its own fields and lookups, so a column added or renamed in that shared
        ''' layout must be changed in every one of them.
        ''' </summary>
        Private Class WebSiteLoadByWebPartDesignId
            Inherits Provider.StoredProcedureWrapperBase

            ''' <summary>
            ''' Only forwards the reader to StoredProcedureWrapperBase; this body resolves no
            ''' ordinals, which are filled in by the GetOrdinal override, and the wrapper keeps no
            ''' field of its own pointing at the reader.
            ''' </summary>
            Public Sub New(ByVal dataReader As Microsoft.Data.SqlClient.SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            ''' <summary>
            ''' Every underscore field holds a column ordinal, not a column value, which is why
            ''' _Title and _URL are Integer even though their properties return String. Until
            ''' GetOrdinal assigns them, all 23 hold 0.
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
            Private _InUse As Integer
            Private _Type As Integer
            Private _MenuItems As Integer
            Private _SpaceMenuItems As Integer
            Private _CompoundUrl As Integer
            ''' <summary>
            ''' Resolves each column name once to its zero-based position so the properties can
            ''' index by number on every later read. SqlDataReader.GetOrdinal throws
            ''' IndexOutOfRangeException when a name is absent, so the result set must contain all
            ''' 23 columns even if a caller reads only a few properties. If the procedure returns
            ''' WebSiteId first and FileId second, _WebSiteId becomes 0 and _FileId 1.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _WebSiteId = GartaNiaDB.SQLDataReader.GetOrdinal("WebSiteId")
                _FileId = GartaNiaDB.SQLDataReader.GetOrdinal("FileId")
                _ParentType = GartaNiaDB.SQLDataReader.GetOrdinal("ParentType")
                _ParentId = GartaNiaDB.SQLDataReader.GetOrdinal("ParentId")
                _Title = GartaNiaDB.SQLDataReader.GetOrdinal("Title")
                _URL = GartaNiaDB.SQLDataReader.GetOrdinal("URL")
                _ThemeId = GartaNiaDB.SQLDataReader.GetOrdinal("ThemeId")
                _CssPath = GartaNiaDB.SQLDataReader.GetOrdinal("CssPath")
                _PopularId = GartaNiaDB.SQLDataReader.GetOrdinal("PopularId")
                _LayoutId = GartaNiaDB.SQLDataReader.GetOrdinal("LayoutId")
                _Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
                _CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
                _LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("LastEdited")
                _LastEditedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy")
                _LastDraftCreated = GartaNiaDB.SQLDataReader.GetOrdinal("LastDraftCreated")
                _LastDraftCreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastDraftCreatedBy")
                _LastPublished = GartaNiaDB.SQLDataReader.GetOrdinal("LastPublished")
                _LastPublishedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastPublishedBy")
                ' InUse belongs to this 23-column layout but not to the LoadByUrl layout, which
                ' carries draft columns instead; code that moves data between the two wrappers has
                ' no InUse value on the URL side.
                _InUse = GartaNiaDB.SQLDataReader.GetOrdinal("InUse")
                _Type = GartaNiaDB.SQLDataReader.GetOrdinal("Type")
                _MenuItems = GartaNiaDB.SQLDataReader.GetOrdinal("MenuItems")
                _SpaceMenuItems = GartaNiaDB.SQLDataReader.GetOrdinal("SpaceMenuItems")
                _CompoundUrl = GartaNiaDB.SQLDataReader.GetOrdinal("CompoundUrl")
            End Sub

            ''' <summary>
            ''' Each property below passes its stored ordinal to GartaNiaDB on every call. Nothing is
            ''' cached beyond the ordinal.
            ''' </summary>
            Public ReadOnly Property WebSiteId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_WebSiteId)
                End Get
            End Property
            Public ReadOnly Property FileId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_FileId)
                End Get
            End Property
            Public ReadOnly Property ParentType() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ParentType)
                End Get
            End Property
            Public ReadOnly Property ParentId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ParentId)
                End Get
            End Property
            ''' <summary>
            ''' Lookups in GetOrdinal are by name, so the order of properties and of assignments
            ''' here need not match the order in which the procedure returns its columns.
            ''' </summary>
            Public ReadOnly Property Title() As String
                Get
                    Return GartaNiaDB.GetString(_Title)
                End Get
            End Property
            Public ReadOnly Property URL() As String
                Get
                    Return GartaNiaDB.GetString(_URL)
                End Get
            End Property
            Public ReadOnly Property ThemeId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ThemeId)
                End Get
            End Property
            Public ReadOnly Property CssPath() As String
                Get
                    Return GartaNiaDB.GetString(_CssPath)
                End Get
            End Property
            Public ReadOnly Property PopularId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_PopularId)
                End Get
            End Property
            Public ReadOnly Property LayoutId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_LayoutId)
                End Get
            End Property
            ''' <summary>
            ''' Dates come back as DateTime through GartaNiaDB.GetDateTime. The matching "By"
            ''' properties are integer ids, not names.
            ''' </summary>
            Public ReadOnly Property Created() As DateTime
                Get
                    Return GartaNiaDB.GetDateTime(_Created)
                End Get
            End Property
            Public ReadOnly Property CreatedBy() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_CreatedBy)
                End Get
            End Property
            Public ReadOnly Property LastEdited() As DateTime
                Get
                    Return GartaNiaDB.GetDateTime(_LastEdited)
                End Get
            End Property
            Public ReadOnly Property LastEditedBy() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_LastEditedBy)
                End Get
            End Property
            Public ReadOnly Property LastDraftCreated() As DateTime
                Get
                    Return GartaNiaDB.GetDateTime(_LastDraftCreated)
                End Get
            End Property
            Public ReadOnly Property LastDraftCreatedBy() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_LastDraftCreatedBy)
                End Get
            End Property
            Public ReadOnly Property LastPublished() As DateTime
                Get
                    Return GartaNiaDB.GetDateTime(_LastPublished)
                End Get
            End Property
            Public ReadOnly Property LastPublishedBy() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_LastPublishedBy)
                End Get
            End Property
            ''' <summary>
            ''' InUse comes back through GartaNiaDB.GetBoolean, the same helper the draft-copy
            ''' wrapper uses for its draft flags.
            ''' </summary>
            Public ReadOnly Property InUse() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_InUse)
                End Get
            End Property
            ''' <summary>
            ''' Same unchecked enum cast as in the draft-copy wrapper: an integer outside the
            ''' WebSiteType members passes straight through as that value.
            ''' </summary>
            Public ReadOnly Property Type() As Model.Web.WebSiteType
                Get
                    Return CType(GartaNiaDB.GetInteger(_Type), Model.Web.WebSiteType)
                End Get
            End Property
            Public ReadOnly Property MenuItems() As String
                Get
                    Return GartaNiaDB.GetString(_MenuItems)
                End Get
            End Property
            Public ReadOnly Property SpaceMenuItems() As String
                Get
                    Return GartaNiaDB.GetString(_SpaceMenuItems)
                End Get
            End Property
            Public ReadOnly Property CompoundUrl() As String
                Get
                    Return GartaNiaDB.GetString(_CompoundUrl)
                End Get
            End Property

        End Class

#End Region

#Region "WebSiteLoadByWebMenuDesignId"
        ''' <summary>
        ''' Same 23-column layout and the same property set as the web part design wrapper; only the
        ''' class, and so the result set it is paired with, differs. Keeping the two in step is
        ''' manual, since neither refers to the other.
        ''' </summary>
        Private Class WebSiteLoadByWebMenuDesignId
            Inherits Provider.StoredProcedureWrapperBase

            ''' <summary>
            ''' The reader is passed on and not stored here, so whatever lifetime the reader has is
            ''' governed by StoredProcedureWrapperBase and the code that created it.
            ''' </summary>
            Public Sub New(ByVal dataReader As Microsoft.Data.SqlClient.SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            ''' <summary>
            ''' Declaration order has no effect on which column a field gets; each value is set by
            ''' name in GetOrdinal below.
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
            Private _InUse As Integer
            Private _Type As Integer
            Private _MenuItems As Integer
            Private _SpaceMenuItems As Integer
            Private _CompoundUrl As Integer
            ''' <summary>
            ''' SqlDataReader.GetOrdinal matches a name case-sensitively first and then
            ''' case-insensitively, so a column returned as webSiteId still resolves. A name missing
            ''' in both forms throws IndexOutOfRangeException partway through: fields assigned
            ''' before that line keep their ordinals, while every field after it stays at 0.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _WebSiteId = GartaNiaDB.SQLDataReader.GetOrdinal("WebSiteId")
                _FileId = GartaNiaDB.SQLDataReader.GetOrdinal("FileId")
                _ParentType = GartaNiaDB.SQLDataReader.GetOrdinal("ParentType")
                _ParentId = GartaNiaDB.SQLDataReader.GetOrdinal("ParentId")
                _Title = GartaNiaDB.SQLDataReader.GetOrdinal("Title")
                _URL = GartaNiaDB.SQLDataReader.GetOrdinal("URL")
                _ThemeId = GartaNiaDB.SQLDataReader.GetOrdinal("ThemeId")
                _CssPath = GartaNiaDB.SQLDataReader.GetOrdinal("CssPath")
                _PopularId = GartaNiaDB.SQLDataReader.GetOrdinal("PopularId")
                _LayoutId = GartaNiaDB.SQLDataReader.GetOrdinal("LayoutId")
                _Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
                _CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
                _LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("LastEdited")
                _LastEditedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy")
                _LastDraftCreated = GartaNiaDB.SQLDataReader.GetOrdinal("LastDraftCreated")
                _LastDraftCreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastDraftCreatedBy")
                _LastPublished = GartaNiaDB.SQLDataReader.GetOrdinal("LastPublished")
                _LastPublishedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastPublishedBy")
                _InUse = GartaNiaDB.SQLDataReader.GetOrdinal("InUse")
                _Type = GartaNiaDB.SQLDataReader.GetOrdinal("Type")
                _MenuItems = GartaNiaDB.SQLDataReader.GetOrdinal("MenuItems")
                _SpaceMenuItems = GartaNiaDB.SQLDataReader.GetOrdinal("SpaceMenuItems")
                _CompoundUrl = GartaNiaDB.SQLDataReader.GetOrdinal("CompoundUrl")
            End Sub

            ''' <summary>
            ''' Each call goes back to GartaNiaDB with the stored ordinal; reading a property twice
            ''' performs two reads, and nothing here remembers the earlier result.
            ''' </summary>
            Public ReadOnly Property WebSiteId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_WebSiteId)
                End Get
            End Property
            Public ReadOnly Property FileId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_FileId)
                End Get
            End Property
            Public ReadOnly Property ParentType() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ParentType)
                End Get
            End Property
            Public ReadOnly Property ParentId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ParentId)
                End Get
            End Property
            Public ReadOnly Property Title() As String
                Get
                    Return GartaNiaDB.GetString(_Title)
                End Get
            End Property
            Public ReadOnly Property URL() As String
                Get
                    Return GartaNiaDB.GetString(_URL)
                End Get
            End Property
            Public ReadOnly Property ThemeId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ThemeId)
                End Get
            End Property
            Public ReadOnly Property CssPath() As String
                Get
                    Return GartaNiaDB.GetString(_CssPath)
                End Get
            End Property
            Public ReadOnly Property PopularId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_PopularId)
                End Get
            End Property
            Public ReadOnly Property LayoutId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_LayoutId)
                End Get
            End Property
            Public ReadOnly Property Created() As DateTime
                Get
                    Return GartaNiaDB.GetDateTime(_Created)
                End Get
            End Property
            Public ReadOnly Property CreatedBy() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_CreatedBy)
                End Get
            End Property
            Public ReadOnly Property LastEdited() As DateTime
                Get
                    Return GartaNiaDB.GetDateTime(_LastEdited)
                End Get
            End Property
            Public ReadOnly Property LastEditedBy() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_LastEditedBy)
                End Get
            End Property
            Public ReadOnly Property LastDraftCreated() As DateTime
                Get
                    Return GartaNiaDB.GetDateTime(_LastDraftCreated)
                End Get
            End Property
            Public ReadOnly Property LastDraftCreatedBy() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_LastDraftCreatedBy)
                End Get
            End Property
            Public ReadOnly Property LastPublished() As DateTime
                Get
                    Return GartaNiaDB.GetDateTime(_LastPublished)
                End Get
            End Property
            Public ReadOnly Property LastPublishedBy() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_LastPublishedBy)
                End Get
            End Property
            ''' <summary>
            ''' Read as Boolean through GetBoolean; this wrapper has no draft flags, so InUse is its
            ''' only Boolean column.
            ''' </summary>
            Public ReadOnly Property InUse() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_InUse)
                End Get
            End Property
            ''' <summary>
            ''' Cast with CType to WebSiteType without a range check, as in the other wrappers.
            ''' </summary>
            Public ReadOnly Property Type() As Model.Web.WebSiteType
                Get
                    Return CType(GartaNiaDB.GetInteger(_Type), Model.Web.WebSiteType)
                End Get
            End Property
            Public ReadOnly Property MenuItems() As String
                Get
                    Return GartaNiaDB.GetString(_MenuItems)
                End Get
            End Property
            Public ReadOnly Property SpaceMenuItems() As String
                Get
                    Return GartaNiaDB.GetString(_SpaceMenuItems)
                End Get
            End Property
            ''' <summary>
            ''' Last of the 23 properties; every underscore field set in GetOrdinal has exactly one
            ''' reader property in this class.
            ''' </summary>
            Public ReadOnly Property CompoundUrl() As String
                Get
                    Return GartaNiaDB.GetString(_CompoundUrl)
                End Get
            End Property

        End Class

#End Region
#Region "WebSiteLoadByWebSiteZoneTemplateId"
        ''' <summary>
        ''' Reads website rows for the LoadByWebSiteZoneTemplateId result set, using the shared
        ''' 23-column layout with its own copy of fields, lookups and properties.
        ''' </summary>
        Private Class WebSiteLoadByWebSiteZoneTemplateId
            Inherits Provider.StoredProcedureWrapperBase

            ''' <summary>
            ''' Forwards the reader unchanged; resolving column positions is left to GetOrdinal.
            ''' </summary>
            Public Sub New(ByVal dataReader As Microsoft.Data.SqlClient.SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            ''' <summary>
            ''' Twenty-three ordinal slots, each 0 until GetOrdinal runs.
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
            Private _InUse As Integer
            Private _Type As Integer
            Private _MenuItems As Integer
            Private _SpaceMenuItems As Integer
            Private _CompoundUrl As Integer
            ''' <summary>
            ''' One lookup per field, in the same sequence as the declarations above. Adding a
            ''' column needs both a new field and a new line here; with only the field, it stays 0
            ''' and its property reads column 0 instead of the intended one.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _WebSiteId = GartaNiaDB.SQLDataReader.GetOrdinal("WebSiteId")
                _FileId = GartaNiaDB.SQLDataReader.GetOrdinal("FileId")
                _ParentType = GartaNiaDB.SQLDataReader.GetOrdinal("ParentType")
                _ParentId = GartaNiaDB.SQLDataReader.GetOrdinal("ParentId")
                _Title = GartaNiaDB.SQLDataReader.GetOrdinal("Title")
                _URL = GartaNiaDB.SQLDataReader.GetOrdinal("URL")
                _ThemeId = GartaNiaDB.SQLDataReader.GetOrdinal("ThemeId")
                _CssPath = GartaNiaDB.SQLDataReader.GetOrdinal("CssPath")
                _PopularId = GartaNiaDB.SQLDataReader.GetOrdinal("PopularId")
                _LayoutId = GartaNiaDB.SQLDataReader.GetOrdinal("LayoutId")
                _Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
                _CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
                _LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("LastEdited")
                _LastEditedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy")
                _LastDraftCreated = GartaNiaDB.SQLDataReader.GetOrdinal("LastDraftCreated")
                _LastDraftCreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastDraftCreatedBy")
                _LastPublished = GartaNiaDB.SQLDataReader.GetOrdinal("LastPublished")
                _LastPublishedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastPublishedBy")
                _InUse = GartaNiaDB.SQLDataReader.GetOrdinal("InUse")
                _Type = GartaNiaDB.SQLDataReader.GetOrdinal("Type")
                _MenuItems = GartaNiaDB.SQLDataReader.GetOrdinal("MenuItems")
                _SpaceMenuItems = GartaNiaDB.SQLDataReader.GetOrdinal("SpaceMenuItems")
                _CompoundUrl = GartaNiaDB.SQLDataReader.GetOrdinal("CompoundUrl")
            End Sub

            ''' <summary>
            ''' Values are fetched on each access through the ordinal cached by GetOrdinal; only the
            ''' position is kept, never the value.
            ''' </summary>
            Public ReadOnly Property WebSiteId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_WebSiteId)
                End Get
            End Property
            Public ReadOnly Property FileId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_FileId)
                End Get
            End Property
            Public ReadOnly Property ParentType() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ParentType)
                End Get
            End Property
            Public ReadOnly Property ParentId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ParentId)
                End Get
            End Property
            Public ReadOnly Property Title() As String
                Get
                    Return GartaNiaDB.GetString(_Title)
                End Get
            End Property
            Public ReadOnly Property URL() As String
                Get
                    Return GartaNiaDB.GetString(_URL)
                End Get
            End Property
            Public ReadOnly Property ThemeId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ThemeId)
                End Get
            End Property
            Public ReadOnly Property CssPath() As String
                Get
                    Return GartaNiaDB.GetString(_CssPath)
                End Get
            End Property
            Public ReadOnly Property PopularId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_PopularId)
                End Get
            End Property
            Public ReadOnly Property LayoutId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_LayoutId)
                End Get
            End Property
            Public ReadOnly Property Created() As DateTime
                Get
                    Return GartaNiaDB.GetDateTime(_Created)
                End Get
            End Property
            Public ReadOnly Property CreatedBy() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_CreatedBy)
                End Get
            End Property
            Public ReadOnly Property LastEdited() As DateTime
                Get
                    Return GartaNiaDB.GetDateTime(_LastEdited)
                End Get
            End Property
            Public ReadOnly Property LastEditedBy() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_LastEditedBy)
                End Get
            End Property
            Public ReadOnly Property LastDraftCreated() As DateTime
                Get
                    Return GartaNiaDB.GetDateTime(_LastDraftCreated)
                End Get
            End Property
            Public ReadOnly Property LastDraftCreatedBy() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_LastDraftCreatedBy)
                End Get
            End Property
            Public ReadOnly Property LastPublished() As DateTime
                Get
                    Return GartaNiaDB.GetDateTime(_LastPublished)
                End Get
            End Property
            Public ReadOnly Property LastPublishedBy() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_LastPublishedBy)
                End Get
            End Property
            Public ReadOnly Property InUse() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_InUse)
                End Get
            End Property
            ''' <summary>
            ''' Type is the only enum-typed property; every other Integer column is returned as a
            ''' plain number.
            ''' </summary>
            Public ReadOnly Property Type() As Model.Web.WebSiteType
                Get
                    Return CType(GartaNiaDB.GetInteger(_Type), Model.Web.WebSiteType)
                End Get
            End Property
            Public ReadOnly Property MenuItems() As String
                Get
                    Return GartaNiaDB.GetString(_MenuItems)
                End Get
            End Property
            Public ReadOnly Property SpaceMenuItems() As String
                Get
                    Return GartaNiaDB.GetString(_SpaceMenuItems)
                End Get
            End Property
            ''' <summary>
            ''' CompoundUrl is read as a string from its own column, separately from URL; the two
            ''' are not combined or compared here.
            ''' </summary>
            Public ReadOnly Property CompoundUrl() As String
                Get
                    Return GartaNiaDB.GetString(_CompoundUrl)
                End Get
            End Property

        End Class

#End Region

#Region "WebSiteLoadByWebPartContentTemplateId"
        ''' <summary>
        ''' Reads website rows for the LoadByWebPartContentTemplateId result set with the same 23
        ''' columns as the three wrappers above, again as an independent copy.
        ''' </summary>
        Private Class WebSiteLoadByWebPartContentTemplateId
            Inherits Provider.StoredProcedureWrapperBase

            ''' <summary>
            ''' Passes the reader to the base constructor and does nothing else.
            ''' </summary>
            Public Sub New(ByVal dataReader As Microsoft.Data.SqlClient.SqlDataReader)
                MyBase.New(dataReader)
            End Sub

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
            Private _InUse As Integer
            Private _Type As Integer
            Private _MenuItems As Integer
            Private _SpaceMenuItems As Integer
            Private _CompoundUrl As Integer
            ''' <summary>
            ''' Because every name is required, a result set lacking even one of these columns, such
            ''' as CompoundUrl, makes this method throw on that line, leaving that field and any
            ''' later ones at 0.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _WebSiteId = GartaNiaDB.SQLDataReader.GetOrdinal("WebSiteId")
                _FileId = GartaNiaDB.SQLDataReader.GetOrdinal("FileId")
                _ParentType = GartaNiaDB.SQLDataReader.GetOrdinal("ParentType")
                _ParentId = GartaNiaDB.SQLDataReader.GetOrdinal("ParentId")
                _Title = GartaNiaDB.SQLDataReader.GetOrdinal("Title")
                _URL = GartaNiaDB.SQLDataReader.GetOrdinal("URL")
                _ThemeId = GartaNiaDB.SQLDataReader.GetOrdinal("ThemeId")
                _CssPath = GartaNiaDB.SQLDataReader.GetOrdinal("CssPath")
                _PopularId = GartaNiaDB.SQLDataReader.GetOrdinal("PopularId")
                _LayoutId = GartaNiaDB.SQLDataReader.GetOrdinal("LayoutId")
                _Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
                _CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
                _LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("LastEdited")
                _LastEditedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy")
                _LastDraftCreated = GartaNiaDB.SQLDataReader.GetOrdinal("LastDraftCreated")
                _LastDraftCreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastDraftCreatedBy")
                _LastPublished = GartaNiaDB.SQLDataReader.GetOrdinal("LastPublished")
                _LastPublishedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastPublishedBy")
                _InUse = GartaNiaDB.SQLDataReader.GetOrdinal("InUse")
                _Type = GartaNiaDB.SQLDataReader.GetOrdinal("Type")
                _MenuItems = GartaNiaDB.SQLDataReader.GetOrdinal("MenuItems")
                _SpaceMenuItems = GartaNiaDB.SQLDataReader.GetOrdinal("SpaceMenuItems")
                _CompoundUrl = GartaNiaDB.SQLDataReader.GetOrdinal("CompoundUrl")
            End Sub

            ''' <summary>
            ''' Properties here, as in the sibling wrappers, depend on GetOrdinal having assigned
            ''' the fields; read before that, all of them index column 0.
            ''' </summary>
            Public ReadOnly Property WebSiteId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_WebSiteId)
                End Get
            End Property
            Public ReadOnly Property FileId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_FileId)
                End Get
            End Property
            Public ReadOnly Property ParentType() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ParentType)
                End Get
            End Property
            Public ReadOnly Property ParentId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ParentId)
                End Get
            End Property
            Public ReadOnly Property Title() As String
                Get
                    Return GartaNiaDB.GetString(_Title)
                End Get
            End Property
            Public ReadOnly Property URL() As String
                Get
                    Return GartaNiaDB.GetString(_URL)
                End Get
            End Property
            Public ReadOnly Property ThemeId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ThemeId)
                End Get
            End Property
            Public ReadOnly Property CssPath() As String
                Get
                    Return GartaNiaDB.GetString(_CssPath)
                End Get
            End Property
            Public ReadOnly Property PopularId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_PopularId)
                End Get
            End Property
            Public ReadOnly Property LayoutId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_LayoutId)
                End Get
            End Property
            Public ReadOnly Property Created() As DateTime
                Get
                    Return GartaNiaDB.GetDateTime(_Created)
                End Get
            End Property
            Public ReadOnly Property CreatedBy() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_CreatedBy)
                End Get
            End Property
            Public ReadOnly Property LastEdited() As DateTime
                Get
                    Return GartaNiaDB.GetDateTime(_LastEdited)
                End Get
            End Property
            Public ReadOnly Property LastEditedBy() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_LastEditedBy)
                End Get
            End Property
            Public ReadOnly Property LastDraftCreated() As DateTime
                Get
                    Return GartaNiaDB.GetDateTime(_LastDraftCreated)
                End Get
            End Property
            Public ReadOnly Property LastDraftCreatedBy() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_LastDraftCreatedBy)
                End Get
            End Property
            Public ReadOnly Property LastPublished() As DateTime
                Get
                    Return GartaNiaDB.GetDateTime(_LastPublished)
                End Get
            End Property
            Public ReadOnly Property LastPublishedBy() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_LastPublishedBy)
                End Get
            End Property

            ''' <summary>
            ''' InUse is read the same way as in the other three LoadBy...Id wrappers, through
            ''' GetBoolean with its own ordinal.
            ''' </summary>
            Public ReadOnly Property InUse() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_InUse)
                End Get
            End Property
            ''' <summary>
            ''' The integer in the Type column is turned into WebSiteType without validation, so
            ''' unlisted values survive the cast.
            ''' </summary>
            Public ReadOnly Property Type() As Model.Web.WebSiteType
                Get
                    Return CType(GartaNiaDB.GetInteger(_Type), Model.Web.WebSiteType)
                End Get
            End Property

            Public ReadOnly Property MenuItems() As String
                Get
                    Return GartaNiaDB.GetString(_MenuItems)
                End Get
            End Property
            Public ReadOnly Property SpaceMenuItems() As String
                Get
                    Return GartaNiaDB.GetString(_SpaceMenuItems)
                End Get
            End Property
            ''' <summary>
            ''' Closes the 23-column property set; the string columns (Title, URL, CssPath,
            ''' MenuItems, SpaceMenuItems, CompoundUrl) all go through GetString.
            ''' </summary>
            Public ReadOnly Property CompoundUrl() As String
                Get
                    Return GartaNiaDB.GetString(_CompoundUrl)
                End Get
            End Property

        End Class

#End Region
#Region "WebSiteSelectCssById"
        ''' <summary>
        ''' Wraps a result set from which only one column, LayoutCss, is read; any other columns the
        ''' procedure returns are ignored because nothing looks them up.
        ''' </summary>
        Private Class WebSiteSelectCssById
            Inherits Provider.StoredProcedureWrapperBase

            ''' <summary>
            ''' Same constructor pattern as the larger wrappers: the reader goes to the base and no
            ''' field here keeps it.
            ''' </summary>
            Public Sub New(ByVal dataReader As Microsoft.Data.SqlClient.SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            ''' <summary>
            ''' The only ordinal field in this wrapper; it stays 0 until GetOrdinal sets it.
            ''' </summary>
            Private _LayoutCss As Integer
            ''' <summary>
            ''' With a single lookup, a result set missing LayoutCss makes GetOrdinal throw
            ''' IndexOutOfRangeException; if the column is present at any position, say the third,
            ''' _LayoutCss simply becomes 2.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _LayoutCss = GartaNiaDB.SQLDataReader.GetOrdinal("LayoutCss")
            End Sub

            ''' <summary>
            ''' Read through GartaNiaDB.GetString on every call. No copy is kept in the class.
            ''' </summary>
            Public ReadOnly Property LayoutCss() As String
                Get
                    Return GartaNiaDB.GetString(_LayoutCss)
                End Get
            End Property

        End Class

#End Region
#End Region
#Region "WebSiteLoadByUrl"
        Partial Private Class WebSiteLoadByUrl
            Inherits Provider.StoredProcedureWrapperBase

            ''' <summary>
            ''' Forwards the reader to StoredProcedureWrapperBase; column positions come from the
            ''' GetOrdinal override below.
            ''' </summary>
            Public Sub New(ByVal dataReader As Microsoft.Data.SqlClient.SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            ''' <summary>
            ''' 31 ordinal fields: the 23-column layout minus InUse, plus ZoneTemplateId,
            ''' MasterPageId, the five draft columns (CssPathDraft, DraftIsCreated, DraftIsModified,
            ''' ZoneTemplateIdDraft, MasterPageIdDraft), StyleSheetId and HiddenFromListWebParts.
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
            Private _CssPathDraft As Integer
            Private _DraftIsCreated As Integer
            Private _DraftIsModified As Integer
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
            Private _StyleSheetId As Integer
            Private _HiddenFromListWebParts As Integer
            ''' <summary>
            ''' All 31 names are resolved here, so the URL result set must carry every one of them,
            ''' including columns that this wrapper exposes through no property; a single missing
            ''' name throws and leaves later fields at 0.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _WebSiteId = GartaNiaDB.SQLDataReader.GetOrdinal("WebSiteId")
                _FileId = GartaNiaDB.SQLDataReader.GetOrdinal("FileId")
                _ParentType = GartaNiaDB.SQLDataReader.GetOrdinal("ParentType")
                _ParentId = GartaNiaDB.SQLDataReader.GetOrdinal("ParentId")
                _Title = GartaNiaDB.SQLDataReader.GetOrdinal("Title")
                _URL = GartaNiaDB.SQLDataReader.GetOrdinal("URL")
                _ThemeId = GartaNiaDB.SQLDataReader.GetOrdinal("ThemeId")
                _CssPath = GartaNiaDB.SQLDataReader.GetOrdinal("CssPath")
                _PopularId = GartaNiaDB.SQLDataReader.GetOrdinal("PopularId")
                _LayoutId = GartaNiaDB.SQLDataReader.GetOrdinal("LayoutId")
                ' The draft lookups follow LayoutId in this list, but since each is by name, the
                ' procedure may return these columns in any position.
                _CssPathDraft = GartaNiaDB.SQLDataReader.GetOrdinal("CssPathDraft")
                _DraftIsCreated = GartaNiaDB.SQLDataReader.GetOrdinal("DraftIsCreated")
                _DraftIsModified = GartaNiaDB.SQLDataReader.GetOrdinal("DraftIsModified")
                _ZoneTemplateId = GartaNiaDB.SQLDataReader.GetOrdinal("ZoneTemplateId")
                _ZoneTemplateIdDraft = GartaNiaDB.SQLDataReader.GetOrdinal("ZoneTemplateIdDraft")
                _MasterPageId = GartaNiaDB.SQLDataReader.GetOrdinal("MasterPageId")
                _MasterPageIdDraft = GartaNiaDB.SQLDataReader.GetOrdinal("MasterPageIdDraft")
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
                _StyleSheetId = GartaNiaDB.SQLDataReader.GetOrdinal("StyleSheetId")
                ' HiddenFromListWebParts is the last lookup; if it throws, every earlier field is
                ' already set and only this one stays 0.
                _HiddenFromListWebParts = GartaNiaDB.SQLDataReader.GetOrdinal("HiddenFromListWebParts")
            End Sub

            ''' <summary>
            ''' Read through the stored ordinal on each access, like the matching properties of the
            ''' LoadBy...Id wrappers.
            ''' </summary>
            Public ReadOnly Property WebSiteId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_WebSiteId)
                End Get
            End Property
            Public ReadOnly Property FileId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_FileId)
                End Get
            End Property
            ''' <summary>
            ''' ParentType is returned as a plain Integer with no enum cast, unlike Type in the
            ''' other wrappers, so its meaning is left to the caller.
            ''' </summary>
            Public ReadOnly Property ParentType() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ParentType)
                End Get
            End Property

        End Class

#End Region
    End Class

End Namespace

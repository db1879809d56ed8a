' Maps the rows of several web-site result sets onto typed, read-only accessors for the
' database-backed WebSite provider, which extends the general web WebSite provider. Each nested
' private class wraps a SqlDataReader through Provider.StoredProcedureWrapperBase. Its GetOrdinal
' override looks up every column it needs by name and keeps only the column positions. Its
' properties then fetch values at those positions through GartaNiaDB's typed getters. Most of the
' classes share one column layout. The differences are which optional columns each expects, such
' as StyleSheetId, HiddenFromListWebParts, InUse or the draft flags, so each class must stay in
' step with the columns its own result set returns.
Imports GartaNia.Fundamentals.Model.Common
Imports GartaNia.Fundamentals.Model.Files
Imports GartaNia.Fundamentals.Model.Web
Imports GartaNia.Fundamentals.Extensions
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Common.Design
Imports GartaNia.Fundamentals.Model.Web.Design
Imports GartaNia.Fundamentals.Model.Repositories.Web

Namespace Model.Providers.Database.Web

  Partial Public Class WebSite
    Inherits Global.GartaNia.Fundamentals.Model.Providers.Web.WebSite

#Region "Web - Load"

    ''' <summary>
    ''' Reader wrapper for a 28-column web-site result set. It holds no row data of its own, only
    ''' column positions. Every value a caller sees is fetched by a property at the moment it is
    ''' read.
    ''' </summary>
    Private Class WebSiteLoadWithUserPermission
      Inherits Provider.StoredProcedureWrapperBase

      ''' <summary>
      ''' The constructor only hands the reader to the base class and reads nothing. Column
      ''' positions are filled in by the GetOrdinal override, not here.
      ''' </summary>
      Public Sub New(ByVal dataReader As Microsoft.Data.SqlClient.SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      ''' <summary>
      ''' Each of these Integer fields holds a column position in the result set, not a column
      ''' value. They default to 0 until GetOrdinal runs, so a property read before then would fetch
      ''' column 0 whatever its name.
      ''' </summary>
      Private _WebSiteId As Integer
      Private _FileId As Integer
      Private _ParentType As Integer
      Private _ParentId As Integer
      ''' <summary>
      ''' Integer even though the Title column is text, because the field stores where the column
      ''' sits. The Title property turns that position into a String.
      ''' </summary>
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
      ''' Like every other field here, this stores a position. The DateTime is produced only when
      ''' the Created property calls GartaNiaDB.GetDateTime with it.
      ''' </summary>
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
      ''' Resolves each column by name once, so that the properties can read by position afterwards.
      ''' Because lookups are by name, the order of these lines and the column order in the query
      ''' are independent. Every name listed must exist in the result set, or the lookup cannot
      ''' yield a position.
      ''' </summary>
      Protected Overrides Sub GetOrdinal()
        Me._WebSiteId = GartaNiaDB.SQLDataReader.GetOrdinal("WebSiteId")
        Me._FileId = GartaNiaDB.SQLDataReader.GetOrdinal("FileId")
        Me._ParentType = GartaNiaDB.SQLDataReader.GetOrdinal("ParentType")
        Me._ParentId = GartaNiaDB.SQLDataReader.GetOrdinal("ParentId")
        Me._Title = GartaNiaDB.SQLDataReader.GetOrdinal("Title")
        Me._URL = GartaNiaDB.SQLDataReader.GetOrdinal("URL")
        Me._ThemeId = GartaNiaDB.SQLDataReader.GetOrdinal("ThemeId")
        ' LayoutId is looked up before CssPath, although the fields declare them the other way
        ' round. This is harmless, since each assignment targets its own field by name.
        Me._LayoutId = GartaNiaDB.SQLDataReader.GetOrdinal("LayoutId")
        Me._CssPath = GartaNiaDB.SQLDataReader.GetOrdinal("CssPath")
        Me._PopularId = GartaNiaDB.SQLDataReader.GetOrdinal("PopularId")
        Me._ZoneTemplateId = GartaNiaDB.SQLDataReader.GetOrdinal("ZoneTemplateId")
        Me._ZoneTemplateIdDraft = GartaNiaDB.SQLDataReader.GetOrdinal("ZoneTemplateIdDraft")
        Me._MasterPageId = GartaNiaDB.SQLDataReader.GetOrdinal("MasterPageId")
        Me._MasterPageIdDraft = GartaNiaDB.SQLDataReader.GetOrdinal("MasterPageIdDraft")
        Me._Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
        Me._CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
        Me._LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("LastEdited")
        Me._LastEditedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy")
        Me._LastDraftCreated = GartaNiaDB.SQLDataReader.GetOrdinal("LastDraftCreated")
        Me._LastDraftCreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastDraftCreatedBy")
        Me._LastPublished = GartaNiaDB.SQLDataReader.GetOrdinal("LastPublished")
        Me._LastPublishedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastPublishedBy")
        ' The raw Type column is stored here as a position. Conversion to the WebSiteType enum
        ' happens only in the Type property.
        Me._Type = GartaNiaDB.SQLDataReader.GetOrdinal("Type")
        Me._MenuItems = GartaNiaDB.SQLDataReader.GetOrdinal("MenuItems")
        Me._SpaceMenuItems = GartaNiaDB.SQLDataReader.GetOrdinal("SpaceMenuItems")
        Me._CompoundUrl = GartaNiaDB.SQLDataReader.GetOrdinal("CompoundUrl")
        Me._StyleSheetId = GartaNiaDB.SQLDataReader.GetOrdinal("StyleSheetId")
        ' This is the last of 28 lookups, one for each field above. Adding a column means adding a
        ' field, a lookup line here and a property, or the new property will read column 0.
        Me._HiddenFromListWebParts = GartaNiaDB.SQLDataReader.GetOrdinal("HiddenFromListWebParts")
      End Sub

      ''' <summary>
      ''' Every property follows this pattern: it passes the stored position to a GartaNiaDB getter
      ''' whose return type matches the property. The wrapper caches nothing, so two reads of the
      ''' same property each go back to GartaNiaDB.
      ''' </summary>
      Public ReadOnly Property WebSiteId() As Integer
        Get
          Return GartaNiaDB.GetInteger(Me._WebSiteId)
        End Get
      End Property

      Public ReadOnly Property FileId() As Integer
        Get
          Return GartaNiaDB.GetInteger(Me._FileId)
        End Get
      End Property

      Public ReadOnly Property ParentType() As Integer
        Get
          Return GartaNiaDB.GetInteger(Me._ParentType)
        End Get
      End Property

      Public ReadOnly Property ParentId() As Integer
        Get
          Return GartaNiaDB.GetInteger(Me._ParentId)
        End Get
      End Property

      ''' <summary>
      ''' Text columns go through GetString. Any conversion of a database null is left to that
      ''' getter and is not handled here.
      ''' </summary>
      Public ReadOnly Property Title() As String
        Get
          Return GartaNiaDB.GetString(Me._Title)
        End Get
      End Property

      Public ReadOnly Property URL() As String
        Get
          Return GartaNiaDB.GetString(Me._URL)
        End Get
      End Property

      Public ReadOnly Property ThemeId() As Integer
        Get
          Return GartaNiaDB.GetInteger(Me._ThemeId)
        End Get
      End Property

      Public ReadOnly Property CssPath() As String
        Get
          Return GartaNiaDB.GetString(Me._CssPath)
        End Get
      End Property

      Public ReadOnly Property PopularId() As Integer
        Get
          Return GartaNiaDB.GetInteger(Me._PopularId)
        End Get
      End Property

      Public ReadOnly Property LayoutId() As Integer
        Get
          Return GartaNiaDB.GetInteger(Me._LayoutId)
        End Get
      End Property

      Public ReadOnly Property ZoneTemplateId() As Integer
        Get
          Return GartaNiaDB.GetInteger(Me._ZoneTemplateId)
        End Get
      End Property

      Public ReadOnly Property ZoneTemplateIdDraft() As Integer
        Get
          Return GartaNiaDB.GetInteger(Me._ZoneTemplateIdDraft)
        End Get
      End Property

      Public ReadOnly Property MasterPageId() As Integer
        Get
          Return GartaNiaDB.GetInteger(Me._MasterPageId)
        End Get
      End Property

      Public ReadOnly Property MasterPageIdDraft() As Integer
        Get
          Return GartaNiaDB.GetInteger(Me._MasterPageIdDraft)
        End Get
      End Property

      ''' <summary>
      ''' Timestamp columns are read with GetDateTime. The same holds for LastEdited,
      ''' LastDraftCreated and LastPublished below, each paired with an Integer user column.
      ''' </summary>
      Public ReadOnly Property Created() As DateTime
        Get
          Return GartaNiaDB.GetDateTime(Me._Created)
        End Get
      End Property

      Public ReadOnly Property CreatedBy() As Integer
        Get
          Return GartaNiaDB.GetInteger(Me._CreatedBy)
        End Get
      End Property

      Public ReadOnly Property LastEdited() As DateTime
        Get
          Return GartaNiaDB.GetDateTime(Me._LastEdited)
        End Get
      End Property

      Public ReadOnly Property LastEditedBy() As Integer
        Get
          Return GartaNiaDB.GetInteger(Me._LastEditedBy)
        End Get
      End Property

      Public ReadOnly Property LastDraftCreated() As DateTime
        Get
          Return GartaNiaDB.GetDateTime(Me._LastDraftCreated)
        End Get
      End Property

      Public ReadOnly Property LastDraftCreatedBy() As Integer
        Get
          Return GartaNiaDB.GetInteger(Me._LastDraftCreatedBy)
        End Get
      End Property

      Public ReadOnly Property LastPublished() As DateTime
        Get
          Return GartaNiaDB.GetDateTime(Me._LastPublished)
        End Get
      End Property

      Public ReadOnly Property LastPublishedBy() As Integer
        Get
          Return GartaNiaDB.GetInteger(Me._LastPublishedBy)
        End Get
      End Property

      ''' <summary>
      ''' The column is read as an Integer and then converted to the enum.
      ''' </summary>
      Public ReadOnly Property Type() As WebSiteType
        Get
          ' CType to an enum performs no range check. If the column held 7 and no WebSiteType
          ' member had that value, the property would still return a WebSiteType with value 7 and
          ' raise no error.
          Return CType(GartaNiaDB.GetInteger(Me._Type), WebSiteType)
        End Get
      End Property

      ''' <summary>
      ''' MenuItems is returned as the raw string from its column. Any structure inside it is not
      ''' parsed here and is left to callers.
      ''' </summary>
      Public ReadOnly Property MenuItems() As String
        Get
          Return GartaNiaDB.GetString(Me._MenuItems)
        End Get
      End Property

      Public ReadOnly Property SpaceMenuItems() As String
        Get
          Return GartaNiaDB.GetString(Me._SpaceMenuItems)
        End Get
      End Property

      ''' <summary>
      ''' CompoundUrl comes from its own column. It is not built from URL or ParentId in this class.
      ''' </summary>
      Public ReadOnly Property CompoundUrl() As String
        Get
          Return GartaNiaDB.GetString(Me._CompoundUrl)
        End Get
      End Property

      Public ReadOnly Property StyleSheetId() As Integer
        Get
          Return GartaNiaDB.GetInteger(Me._StyleSheetId)
        End Get
      End Property

      ''' <summary>
      ''' Read with GetBoolean, so the column must hold a value that getter accepts as a Boolean.
      ''' </summary>
      Public ReadOnly Property HiddenFromListWebParts() As Boolean
        Get
          ' This is the last accessor of this wrapper. Its column is one of two that the
          ' theme-font-family wrapper further down does not expect.
          Return GartaNiaDB.GetBoolean(Me._HiddenFromListWebParts)
        End Get
      End Property

    End Class

    ''' <summary>
    ''' Second wrapper with exactly the same 28 columns, lookups and accessors as
    ''' WebSiteLoadWithUserPermission. A change to one class's column set does not carry over to the
    ''' other, so both must be edited when their result sets change together.
    ''' </summary>
    Private Class WebSiteLoadProjectSpacesWithUserPermission
      Inherits Provider.StoredProcedureWrapperBase

      ''' <summary>
      ''' As in the other wrappers, nothing is read at construction. Positions depend on GetOrdinal.
      ''' </summary>
      Public Sub New(ByVal dataReader As Microsoft.Data.SqlClient.SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      ''' <summary>
      ''' Column positions, one per column of this result set, each 0 until GetOrdinal assigns it.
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
      Private _StyleSheetId As Integer
      Private _HiddenFromListWebParts As Integer

      ''' <summary>
      ''' Same name-based resolution as the first wrapper. The result set behind this class must
      ''' therefore also carry all 28 columns, including StyleSheetId and HiddenFromListWebParts.
      ''' </summary>
      Protected Overrides Sub GetOrdinal()
        Me._WebSiteId = GartaNiaDB.SQLDataReader.GetOrdinal("WebSiteId")
        Me._FileId = GartaNiaDB.SQLDataReader.GetOrdinal("FileId")
        Me._ParentType = GartaNiaDB.SQLDataReader.GetOrdinal("ParentType")
        Me._ParentId = GartaNiaDB.SQLDataReader.GetOrdinal("ParentId")
        Me._Title = GartaNiaDB.SQLDataReader.GetOrdinal("Title")
        Me._URL = GartaNiaDB.SQLDataReader.GetOrdinal("URL")
        Me._ThemeId = GartaNiaDB.SQLDataReader.GetOrdinal("ThemeId")
        ' LayoutId again precedes CssPath here. Only the names matter, not the sequence.
        Me._LayoutId = GartaNiaDB.SQLDataReader.GetOrdinal("LayoutId")
        Me._CssPath = GartaNiaDB.SQLDataReader.GetOrdinal("CssPath")
        Me._PopularId = GartaNiaDB.SQLDataReader.GetOrdinal("PopularId")
        Me._ZoneTemplateId = GartaNiaDB.SQLDataReader.GetOrdinal("ZoneTemplateId")
        Me._ZoneTemplateIdDraft = GartaNiaDB.SQLDataReader.GetOrdinal("ZoneTemplateIdDraft")
        Me._MasterPageId = GartaNiaDB.SQLDataReader.GetOrdinal("MasterPageId")
        Me._MasterPageIdDraft = GartaNiaDB.SQLDataReader.GetOrdinal("MasterPageIdDraft")
        Me._Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
        Me._CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
        Me._LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("LastEdited")
        Me._LastEditedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy")
        Me._LastDraftCreated = GartaNiaDB.SQLDataReader.GetOrdinal("LastDraftCreated")
        Me._LastDraftCreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastDraftCreatedBy")
        Me._LastPublished = GartaNiaDB.SQLDataReader.GetOrdinal("LastPublished")
        Me._LastPublishedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastPublishedBy")
        Me._Type = GartaNiaDB.SQLDataReader.GetOrdinal("Type")
        Me._MenuItems = GartaNiaDB.SQLDataReader.GetOrdinal("MenuItems")
        Me._SpaceMenuItems = GartaNiaDB.SQLDataReader.GetOrdinal("SpaceMenuItems")
        Me._CompoundUrl = GartaNiaDB.SQLDataReader.GetOrdinal("CompoundUrl")
        Me._StyleSheetId = GartaNiaDB.SQLDataReader.GetOrdinal("StyleSheetId")
        ' This final lookup matches the final field, which keeps the field count and the lookup
        ' count equal at 28.
        Me._HiddenFromListWebParts = GartaNiaDB.SQLDataReader.GetOrdinal("HiddenFromListWebParts")
      End Sub

      ''' <summary>
      ''' The property reads through GartaNiaDB using the position found in GetOrdinal. No value is
      ''' stored on the wrapper itself.
      ''' </summary>
      Public ReadOnly Property WebSiteId() As Integer
        Get
          Return GartaNiaDB.GetInteger(Me._WebSiteId)
        End Get
      End Property

      Public ReadOnly Property FileId() As Integer
        Get
          Return GartaNiaDB.GetInteger(Me._FileId)
        End Get
      End Property

      Public ReadOnly Property ParentType() As Integer
        Get
          Return GartaNiaDB.GetInteger(Me._ParentType)
        End Get
      End Property

      Public ReadOnly Property ParentId() As Integer
        Get
          Return GartaNiaDB.GetInteger(Me._ParentId)
        End Get
      End Property

      Public ReadOnly Property Title() As String
        Get
          Return GartaNiaDB.GetString(Me._Title)
        End Get
      End Property

      Public ReadOnly Property URL() As String
        Get
          Return GartaNiaDB.GetString(Me._URL)
        End Get
      End Property

      Public ReadOnly Property ThemeId() As Integer
        Get
          Return GartaNiaDB.GetInteger(Me._ThemeId)
        End Get
      End Property

      Public ReadOnly Property CssPath() As String
        Get
          Return GartaNiaDB.GetString(Me._CssPath)
        End Get
      End Property

      Public ReadOnly Property PopularId() As Integer
        Get
          Return GartaNiaDB.GetInteger(Me._PopularId)
        End Get
      End Property

      Public ReadOnly Property LayoutId() As Integer
        Get
          Return GartaNiaDB.GetInteger(Me._LayoutId)
        End Get
      End Property

      Public ReadOnly Property ZoneTemplateId() As Integer
        Get
          Return GartaNiaDB.GetInteger(Me._ZoneTemplateId)
        End Get
      End Property

      Public ReadOnly Property ZoneTemplateIdDraft() As Integer
        Get
          Return GartaNiaDB.GetInteger(Me._ZoneTemplateIdDraft)
        End Get
      End Property

      Public ReadOnly Property MasterPageId() As Integer
        Get
          Return GartaNiaDB.GetInteger(Me._MasterPageId)
        End Get
      End Property

      Public ReadOnly Property MasterPageIdDraft() As Integer
        Get
          Return GartaNiaDB.GetInteger(Me._MasterPageIdDraft)
        End Get
      End Property

      Public ReadOnly Property Created() As DateTime
        Get
          Return GartaNiaDB.GetDateTime(Me._Created)
        End Get
      End Property

      Public ReadOnly Property CreatedBy() As Integer
        Get
          Return GartaNiaDB.GetInteger(Me._CreatedBy)
        End Get
      End Property

      Public ReadOnly Property LastEdited() As DateTime
        Get
          Return GartaNiaDB.GetDateTime(Me._LastEdited)
        End Get
      End Property

      Public ReadOnly Property LastEditedBy() As Integer
        Get
          Return GartaNiaDB.GetInteger(Me._LastEditedBy)
        End Get
      End Property

      Public ReadOnly Property LastDraftCreated() As DateTime
        Get
          Return GartaNiaDB.GetDateTime(Me._LastDraftCreated)
        End Get
      End Property

      Public ReadOnly Property LastDraftCreatedBy() As Integer
        Get
          Return GartaNiaDB.GetInteger(Me._LastDraftCreatedBy)
        End Get
      End Property

      Public ReadOnly Property LastPublished() As DateTime
        Get
          Return GartaNiaDB.GetDateTime(Me._LastPublished)
        End Get
      End Property

      Public ReadOnly Property LastPublishedBy() As Integer
        Get
          Return GartaNiaDB.GetInteger(Me._LastPublishedBy)
        End Get
      End Property

      ''' <summary>
      ''' Returns the enum form of the Type column for this result set.
      ''' </summary>
      Public ReadOnly Property Type() As WebSiteType
        Get
          ' The conversion is unchecked, as in the first wrapper, so unknown numbers pass through
          ' unchanged.
          Return CType(GartaNiaDB.GetInteger(Me._Type), WebSiteType)
        End Get
      End Property

      Public ReadOnly Property MenuItems() As String
        Get
          Return GartaNiaDB.GetString(Me._MenuItems)
        End Get
      End Property

      ''' <summary>
      ''' SpaceMenuItems is a separate text column from MenuItems. Each is read from its own
      ''' position and neither is derived from the other.
      ''' </summary>
      Public ReadOnly Property SpaceMenuItems() As String
        Get
          Return GartaNiaDB.GetString(Me._SpaceMenuItems)
        End Get
      End Property

      Public ReadOnly Property CompoundUrl() As String
        Get
          Return GartaNiaDB.GetString(Me._CompoundUrl)
        End Get
      End Property

      Public ReadOnly Property StyleSheetId() As Integer
        Get
          Return GartaNiaDB.GetInteger(Me._StyleSheetId)
        End Get
      End Property

      ''' <summary>
      ''' Boolean accessor for this wrapper's last column. It has the same getter and conversion
      ''' rules as in the first wrapper.
      ''' </summary>
      Public ReadOnly Property HiddenFromListWebParts() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(Me._HiddenFromListWebParts)
        End Get
      End Property

    End Class

    ''' <summary>
    ''' Wrapper for a 26-column result set. It has no StyleSheetId or HiddenFromListWebParts slot,
    ''' so its query need not return those columns, and callers using it cannot obtain those two
    ''' values from it.
    ''' </summary>
    Private Class WebSiteLoadByWebSiteThemeFontFamilyId
      Inherits Provider.StoredProcedureWrapperBase

      ''' <summary>
      ''' The reader goes to the base unchanged. Column positions are resolved later by GetOrdinal.
      ''' </summary>
      Public Sub New(ByVal dataReader As Microsoft.Data.SqlClient.SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      ''' <summary>
      ''' There are 26 position fields, which is two fewer than the first two wrappers. The list
      ''' ends at CompoundUrl.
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

      ''' <summary>
      ''' Looks up only the 26 names declared above. Extra columns in the result set are not needed
      ''' by any property, so this wrapper does not look for them.
      ''' </summary>
      Protected Overrides Sub GetOrdinal()
        Me._WebSiteId = GartaNiaDB.SQLDataReader.GetOrdinal("WebSiteId")
        Me._FileId = GartaNiaDB.SQLDataReader.GetOrdinal("FileId")
        Me._ParentType = GartaNiaDB.SQLDataReader.GetOrdinal("ParentType")
        Me._ParentId = GartaNiaDB.SQLDataReader.GetOrdinal("ParentId")
        Me._Title = GartaNiaDB.SQLDataReader.GetOrdinal("Title")
        Me._URL = GartaNiaDB.SQLDataReader.GetOrdinal("URL")
        Me._ThemeId = GartaNiaDB.SQLDataReader.GetOrdinal("ThemeId")
        Me._LayoutId = GartaNiaDB.SQLDataReader.GetOrdinal("LayoutId")
        Me._CssPath = GartaNiaDB.SQLDataReader.GetOrdinal("CssPath")
        Me._PopularId = GartaNiaDB.SQLDataReader.GetOrdinal("PopularId")
        Me._ZoneTemplateId = GartaNiaDB.SQLDataReader.GetOrdinal("ZoneTemplateId")
        Me._ZoneTemplateIdDraft = GartaNiaDB.SQLDataReader.GetOrdinal("ZoneTemplateIdDraft")
        Me._MasterPageId = GartaNiaDB.SQLDataReader.GetOrdinal("MasterPageId")
        Me._MasterPageIdDraft = GartaNiaDB.SQLDataReader.GetOrdinal("MasterPageIdDraft")
        Me._Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
        Me._CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
        Me._LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("LastEdited")
        Me._LastEditedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy")
        Me._LastDraftCreated = GartaNiaDB.SQLDataReader.GetOrdinal("LastDraftCreated")
        Me._LastDraftCreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastDraftCreatedBy")
        Me._LastPublished = GartaNiaDB.SQLDataReader.GetOrdinal("LastPublished")
        Me._LastPublishedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastPublishedBy")
        Me._Type = GartaNiaDB.SQLDataReader.GetOrdinal("Type")
        Me._MenuItems = GartaNiaDB.SQLDataReader.GetOrdinal("MenuItems")
        Me._SpaceMenuItems = GartaNiaDB.SQLDataReader.GetOrdinal("SpaceMenuItems")
        ' The last lookup here is CompoundUrl. Adding StyleSheetId to this class would need a new
        ' field, a lookup line and a property together.
        Me._CompoundUrl = GartaNiaDB.SQLDataReader.GetOrdinal("CompoundUrl")
      End Sub

      ''' <summary>
      ''' Reads the site id through GartaNiaDB at the position resolved above.
      ''' </summary>
      Public ReadOnly Property WebSiteId() As Integer
        Get
          Return GartaNiaDB.GetInteger(Me._WebSiteId)
        End Get
      End Property

      Public ReadOnly Property FileId() As Integer
        Get
          Return GartaNiaDB.GetInteger(Me._FileId)
        End Get
      End Property

      Public ReadOnly Property ParentType() As Integer
        Get
          Return GartaNiaDB.GetInteger(Me._ParentType)
        End Get
      End Property

      Public ReadOnly Property ParentId() As Integer
        Get
          Return GartaNiaDB.GetInteger(Me._ParentId)
        End Get
      End Property

      Public ReadOnly Property Title() As String
        Get
          Return GartaNiaDB.GetString(Me._Title)
        End Get
      End Property

      Public ReadOnly Property URL() As String
        Get
          Return GartaNiaDB.GetString(Me._URL)
        End Get
      End Property

      Public ReadOnly Property ThemeId() As Integer
        Get
          Return GartaNiaDB.GetInteger(Me._ThemeId)
        End Get
      End Property

      Public ReadOnly Property CssPath() As String
        Get
          Return GartaNiaDB.GetString(Me._CssPath)
        End Get
      End Property

      Public ReadOnly Property PopularId() As Integer
        Get
          Return GartaNiaDB.GetInteger(Me._PopularId)
        End Get
      End Property

      Public ReadOnly Property LayoutId() As Integer
        Get
          Return GartaNiaDB.GetInteger(Me._LayoutId)
        End Get
      End Property

      Public ReadOnly Property ZoneTemplateId() As Integer
        Get
          Return GartaNiaDB.GetInteger(Me._ZoneTemplateId)
        End Get
      End Property

      Public ReadOnly Property ZoneTemplateIdDraft() As Integer
        Get
          Return GartaNiaDB.GetInteger(Me._ZoneTemplateIdDraft)
        End Get
      End Property

      Public ReadOnly Property MasterPageId() As Integer
        Get
          Return GartaNiaDB.GetInteger(Me._MasterPageId)
        End Get
      End Property

      Public ReadOnly Property MasterPageIdDraft() As Integer
        Get
          Return GartaNiaDB.GetInteger(Me._MasterPageIdDraft)
        End Get
      End Property

      Public ReadOnly Property Created() As DateTime
        Get
          Return GartaNiaDB.GetDateTime(Me._Created)
        End Get
      End Property

      Public ReadOnly Property CreatedBy() As Integer
        Get
          Return GartaNiaDB.GetInteger(Me._CreatedBy)
        End Get
      End Property

      Public ReadOnly Property LastEdited() As DateTime
        Get
          Return GartaNiaDB.GetDateTime(Me._LastEdited)
        End Get
      End Property

      Public ReadOnly Property LastEditedBy() As Integer
        Get
          Return GartaNiaDB.GetInteger(Me._LastEditedBy)
        End Get
      End Property

      Public ReadOnly Property LastDraftCreated() As DateTime
        Get
          Return GartaNiaDB.GetDateTime(Me._LastDraftCreated)
        End Get
      End Property

      Public ReadOnly Property LastDraftCreatedBy() As Integer
        Get
          Return GartaNiaDB.GetInteger(Me._LastDraftCreatedBy)
        End Get
      End Property

      Public ReadOnly Property LastPublished() As DateTime
        Get
          Return GartaNiaDB.GetDateTime(Me._LastPublished)
        End Get
      End Property

      Public ReadOnly Property LastPublishedBy() As Integer
        Get
          Return GartaNiaDB.GetInteger(Me._LastPublishedBy)
        End Get
      End Property

      ''' <summary>
      ''' Converts the raw Type value to WebSiteType with the same unchecked CType as the other
      ''' wrappers.
      ''' </summary>
      Public ReadOnly Property Type() As WebSiteType
        Get
          Return CType(GartaNiaDB.GetInteger(Me._Type), WebSiteType)
        End Get
      End Property

      Public ReadOnly Property MenuItems() As String
        Get
          Return GartaNiaDB.GetString(Me._MenuItems)
        End Get
      End Property

      Public ReadOnly Property SpaceMenuItems() As String
        Get
          Return GartaNiaDB.GetString(Me._SpaceMenuItems)
        End Get
      End Property

      ''' <summary>
      ''' This is this wrapper's last accessor. There is no stylesheet or list-visibility accessor
      ''' to call after it.
      ''' </summary>
      Public ReadOnly Property CompoundUrl() As String
        Get
          Return GartaNiaDB.GetString(Me._CompoundUrl)
        End Get
      End Property

    End Class

    ''' <summary>
    ''' Wrapper for a 29-column result set. It is the common 28-column layout plus an InUse column,
    ''' placed in the fields between MasterPageIdDraft and Created.
    ''' </summary>
    Private Class WebSiteLoadByWebSiteType
      Inherits Provider.StoredProcedureWrapperBase

      ''' <summary>
      ''' The constructor passes the reader through and does no lookups.
      ''' </summary>
      Public Sub New(ByVal dataReader As Microsoft.Data.SqlClient.SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      ''' <summary>
      ''' These position fields line up with the GetOrdinal assignments below, one for each column
      ''' this result set must supply.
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
      ''' <summary>
      ''' Position of the extra InUse column, which only this wrapper's fields and lookups include.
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
      Private _StyleSheetId As Integer
      Private _HiddenFromListWebParts As Integer

      ''' <summary>
      ''' Resolves all 29 names, including InUse. A result set without an InUse column would leave
      ''' this wrapper unable to resolve its positions.
      ''' </summary>
      Protected Overrides Sub GetOrdinal()
        Me._WebSiteId = GartaNiaDB.SQLDataReader.GetOrdinal("WebSiteId")
        Me._FileId = GartaNiaDB.SQLDataReader.GetOrdinal("FileId")
        Me._ParentType = GartaNiaDB.SQLDataReader.GetOrdinal("ParentType")
        Me._ParentId = GartaNiaDB.SQLDataReader.GetOrdinal("ParentId")
        Me._Title = GartaNiaDB.SQLDataReader.GetOrdinal("Title")
        Me._URL = GartaNiaDB.SQLDataReader.GetOrdinal("URL")
        Me._ThemeId = GartaNiaDB.SQLDataReader.GetOrdinal("ThemeId")
        Me._LayoutId = GartaNiaDB.SQLDataReader.GetOrdinal("LayoutId")
        Me._CssPath = GartaNiaDB.SQLDataReader.GetOrdinal("CssPath")
        Me._PopularId = GartaNiaDB.SQLDataReader.GetOrdinal("PopularId")
        Me._ZoneTemplateId = GartaNiaDB.SQLDataReader.GetOrdinal("ZoneTemplateId")
        Me._ZoneTemplateIdDraft = GartaNiaDB.SQLDataReader.GetOrdinal("ZoneTemplateIdDraft")
        Me._MasterPageId = GartaNiaDB.SQLDataReader.GetOrdinal("MasterPageId")
        Me._MasterPageIdDraft = GartaNiaDB.SQLDataReader.GetOrdinal("MasterPageIdDraft")
        ' The InUse position is found by name like the rest. Its place in this list has no effect
        ' on the column order the query returns.
        Me._InUse = GartaNiaDB.SQLDataReader.GetOrdinal("InUse")
        Me._Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
        Me._CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
        Me._LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("LastEdited")
        Me._LastEditedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy")
        Me._LastDraftCreated = GartaNiaDB.SQLDataReader.GetOrdinal("LastDraftCreated")
        Me._LastDraftCreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastDraftCreatedBy")
        Me._LastPublished = GartaNiaDB.SQLDataReader.GetOrdinal("LastPublished")
        Me._LastPublishedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastPublishedBy")
        Me._Type = GartaNiaDB.SQLDataReader.GetOrdinal("Type")
        Me._MenuItems = GartaNiaDB.SQLDataReader.GetOrdinal("MenuItems")
        Me._SpaceMenuItems = GartaNiaDB.SQLDataReader.GetOrdinal("SpaceMenuItems")
        Me._CompoundUrl = GartaNiaDB.SQLDataReader.GetOrdinal("CompoundUrl")
        Me._StyleSheetId = GartaNiaDB.SQLDataReader.GetOrdinal("StyleSheetId")
        ' This lookup closes the list with the same final column as the first two wrappers. That
        ' keeps StyleSheetId and HiddenFromListWebParts available here.
        Me._HiddenFromListWebParts = GartaNiaDB.SQLDataReader.GetOrdinal("HiddenFromListWebParts")
      End Sub

      ''' <summary>
      ''' Each accessor reads fresh through GartaNiaDB at its resolved position, exactly as in the
      ''' other wrappers.
      ''' </summary>
      Public ReadOnly Property WebSiteId() As Integer
        Get
          Return GartaNiaDB.GetInteger(Me._WebSiteId)
        End Get
      End Property

      Public ReadOnly Property FileId() As Integer
        Get
          Return GartaNiaDB.GetInteger(Me._FileId)
        End Get
      End Property

      Public ReadOnly Property ParentType() As Integer
        Get
          Return GartaNiaDB.GetInteger(Me._ParentType)
        End Get
      End Property

      Public ReadOnly Property ParentId() As Integer
        Get
          Return GartaNiaDB.GetInteger(Me._ParentId)
        End Get
      End Property

      Public ReadOnly Property Title() As String
        Get
          Return GartaNiaDB.GetString(Me._Title)
        End Get
      End Property

      Public ReadOnly Property URL() As String
        Get
          Return GartaNiaDB.GetString(Me._URL)
        End Get
      End Property

      Public ReadOnly Property ThemeId() As Integer
        Get
          Return GartaNiaDB.GetInteger(Me._ThemeId)
        End Get
      End Property

      Public ReadOnly Property CssPath() As String
        Get
          Return GartaNiaDB.GetString(Me._CssPath)
        End Get
      End Property

      Public ReadOnly Property PopularId() As Integer
        Get
          Return GartaNiaDB.GetInteger(Me._PopularId)
        End Get
      End Property

      Public ReadOnly Property LayoutId() As Integer
        Get
          Return GartaNiaDB.GetInteger(Me._LayoutId)
        End Get
      End Property

      Public ReadOnly Property ZoneTemplateId() As Integer
        Get
          Return GartaNiaDB.GetInteger(Me._ZoneTemplateId)
        End Get
      End Property

      Public ReadOnly Property ZoneTemplateIdDraft() As Integer
        Get
          Return GartaNiaDB.GetInteger(Me._ZoneTemplateIdDraft)
        End Get
      End Property

      Public ReadOnly Property MasterPageId() As Integer
        Get
          Return GartaNiaDB.GetInteger(Me._MasterPageId)
        End Get
      End Property

      Public ReadOnly Property MasterPageIdDraft() As Integer
        Get
          Return GartaNiaDB.GetInteger(Me._MasterPageIdDraft)
        End Get
      End Property

      ''' <summary>
      ''' InUse is read as a Boolean from its own column. It is not computed from any other field in
      ''' this class.
      ''' </summary>
      Public ReadOnly Property InUse() As Boolean
        Get
          ' GetBoolean on the InUse position, so a non-Boolean column would fail in that getter
          ' instead of being converted here.
          Return GartaNiaDB.GetBoolean(Me._InUse)
        End Get
      End Property

      Public ReadOnly Property Created() As DateTime
        Get
          Return GartaNiaDB.GetDateTime(Me._Created)
        End Get
      End Property

      Public ReadOnly Property CreatedBy() As Integer
        Get
          Return GartaNiaDB.GetInteger(Me._CreatedBy)
        End Get
      End Property

      Public ReadOnly Property LastEdited() As DateTime
        Get
          Return GartaNiaDB.GetDateTime(Me._LastEdited)
        End Get
      End Property

      Public ReadOnly Property LastEditedBy() As Integer
        Get
          Return GartaNiaDB.GetInteger(Me._LastEditedBy)
        End Get
      End Property

      Public ReadOnly Property LastDraftCreated() As DateTime
        Get
          Return GartaNiaDB.GetDateTime(Me._LastDraftCreated)
        End Get
      End Property

      Public ReadOnly Property LastDraftCreatedBy() As Integer
        Get
          Return GartaNiaDB.GetInteger(Me._LastDraftCreatedBy)
        End Get
      End Property

      Public ReadOnly Property LastPublished() As DateTime
        Get
          Return GartaNiaDB.GetDateTime(Me._LastPublished)
        End Get
      End Property

      Public ReadOnly Property LastPublishedBy() As Integer
        Get
          Return GartaNiaDB.GetInteger(Me._LastPublishedBy)
        End Get
      End Property

      ''' <summary>
      ''' Returns the WebSiteType form of the Type column without validating that the value is a
      ''' defined member.
      ''' </summary>
      Public ReadOnly Property Type() As WebSiteType
        Get
          Return CType(GartaNiaDB.GetInteger(Me._Type), WebSiteType)
        End Get
      End Property

      Public ReadOnly Property MenuItems() As String
        Get
          Return GartaNiaDB.GetString(Me._MenuItems)
        End Get
      End Property

      Public ReadOnly Property SpaceMenuItems() As String
        Get
          Return GartaNiaDB.GetString(Me._SpaceMenuItems)
        End Get
      End Property

      Public ReadOnly Property CompoundUrl() As String
        Get
          Return GartaNiaDB.GetString(Me._CompoundUrl)
        End Get
      End Property

      Public ReadOnly Property StyleSheetId() As Integer
        Get
          Return GartaNiaDB.GetInteger(Me._StyleSheetId)
        End Get
      End Property

      ''' <summary>
      ''' The list-visibility flag for this result set, read the same way as in the first two
      ''' wrappers.
      ''' </summary>
      Public ReadOnly Property HiddenFromListWebParts() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(Me._HiddenFromListWebParts)
        End Get
      End Property

    End Class

    Partial Private Class WebSiteLoadByObjectNubmerAndNodeType
      Inherits Provider.StoredProcedureWrapperBase

      ''' <summary>
      ''' The reader is handed to StoredProcedureWrapperBase, as in the other wrappers, with nothing
      ''' read during construction.
      ''' </summary>
      Public Sub New(ByVal dataReader As Microsoft.Data.SqlClient.SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      ''' <summary>
      ''' There are 29 position fields. Alongside the common site columns they include CssPathDraft,
      ''' DraftIsCreated and DraftIsModified, and they have no SpaceMenuItems or CompoundUrl slot.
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
      ''' <summary>
      ''' Position for the draft CSS path. No other wrapper in this class declares it.
      ''' </summary>
      Private _CssPathDraft As Integer
      ''' <summary>
      ''' Positions for the two draft status columns, which are unique to this wrapper among those
      ''' here.
      ''' </summary>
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
      ''' <summary>
      ''' Position of the Type column, which the other wrappers convert to WebSiteType when read.
      ''' </summary>
      Private _Type As Integer
      Private _MenuItems As Integer
      ''' <summary>
      ''' StyleSheetId and HiddenFromListWebParts positions close the field list, as in the 28- and
      ''' 29-column wrappers.
      ''' </summary>
      Private _StyleSheetId As Integer
      Private _HiddenFromListWebParts As Integer

    End Class

#End Region

  End Class

End Namespace

' Models a web page, keeping published fields beside draft counterparts and loading related
' themes, files, master pages and style sheets through the Provider on first read, then caching
' them, so changing an id afterwards does not reload the object. Shared Load, Save, Delete and
' draft methods mostly check the provider and forward to provider.WebSite; ToXml and FromXml write
' and read one attribute set. Much of the code turns a WebStyleSheet into CSS: GetCssPath finds or
' generates a stored CSS WebFile via GenerateCss, which joins style sheet rules, web part and menu
' design CSS and color classes, hoisting @import rules first.
Imports System.ComponentModel
Imports System.Drawing
Imports System.Reflection
Imports System.Text.RegularExpressions
Imports System.Xml
Imports GartaNia.Fundamentals.Enums

Namespace Model.Web
    Public Class WebSite
        Inherits GartaNiaObject
        ''' <summary>
        ''' IsHomePage treats a root space whose CompoundUrl equals any of the three home values
        ''' below as a home page.
        ''' </summary>
        Public Const LoginPageDefaultUrl = "login"
        Public Const HomePageDefaultUrl = "home"
        Public Const HomePageDefaultExternalUrl = "home_external"
        Public Const HomePageDefaultInternalUrl = "home_internal"

        Private _WebSiteId As Int32
        Private _FileId As Int32
        Private _ParentType As NodeType
        Private _ParentId As Int32
        Public Const TitleMaxLength As Integer = 200
        Private _Title As String
        Public Const UrlMaxLength As Integer = 200
        Private _Url As String
        Private _ThemeId As Int32
        Public Const CssPathMaxLength As Integer = 255
        ''' <summary>
        ''' GetCssPath reads this as the decimal WebFile id of the published CSS file and replaces
        ''' it with a new id when it generates one.
        ''' </summary>
        Private _CssPath As String
        Private _LayoutId As Int32
        Private _WebSiteTheme As WebSiteTheme
        Private _BackgroundImageId As Integer
        Private _PopularId As Integer

        Private _BackgroundImages As GartaNiaObjectList(Of WebSiteThemeBackgroundImage)
        Private _Popular As WebSiteThemePopular
        Private _File As File

        Public Const CssPathDraftMaxLength As Integer = 200
        ''' <summary>
        ''' Draft counterpart of _CssPath: GetCssPath reads and replaces it as a decimal WebFile id
        ''' when called with published = False.
        ''' </summary>
        Private _CssPathDraft As String
        Private _DraftIsCreated As Boolean = False
        Private _DraftIsModified As Boolean = False

        Private _ZoneTemplateId As Int32
        Private _ZoneTemplateIdDraft As Int32

        Private _MasterPageId As Integer
        Private _MasterPageIdDraft As Integer

        ''' <summary>
        ''' Caches for MasterPage and MasterPageDraft, filled on first read from MasterPageId or
        ''' MasterPageIdDraft and not cleared when those ids change later.
        ''' </summary>
        Private _MasterPage As WebSite
        Private _MasterPageDraft As WebSite

        Private _InUse As Boolean
        Private _Created As DateTime
        Private _CreatedBy As Int32
        Private _LastEdited As DateTime
        Private _LastEditedBy As Int32
        Private _LastDraftCreated As DateTime
        Private _LastDraftCreatedBy As Int32
        Private _LastPublished As DateTime
        Private _LastPublishedBy As Int32
        Private _Type As WebSiteType
        Private _MenuItems As String = String.Empty
        Private _SpaceMenuItems As String = String.Empty

        ''' <summary>
        ''' Room for two Url-length parts and one more character: 200 + 1 + 200 = 401.
        ''' </summary>
        Public Const CompoundUrlMaxLength As Integer = UrlMaxLength + 1 + UrlMaxLength
        Private _CompoundUrl As String
        Private _PreventDeleteMessage As String
        Private _StyleSheetId As Int32
        Private _StyleSheet As WebStyleSheet

        ''' <summary>
        ''' Friend, so code outside the assembly gets instances through Create, LoadById, FromXml
        ''' and the other shared loaders, which bind the object to a Provider.
        ''' </summary>
        Friend Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub

        ''' <summary>
        ''' Unlike FromXml, rejects a Nothing provider up front, since the lazy properties later
        ''' read through Provider.
        ''' </summary>
        Public Shared Function Create(ByVal provider As Provider) As WebSite
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return New WebSite(provider)
        End Function

        ''' <summary>
        ''' An id of exactly 0 returns Nothing before the provider is checked, so LoadById(Nothing,
        ''' 0) does not throw; MasterPage and MasterPageDraft rely on this to yield Nothing when no
        ''' master id is set. Negative ids throw ArgumentOutOfRangeException.
        ''' </summary>
        Public Shared Function LoadById(ByVal provider As Provider, ByVal webSiteId As Integer) As WebSite
            If webSiteId = 0 Then
                Return Nothing
            Else
                If provider Is Nothing Then Throw New ArgumentNullException("provider")
                If webSiteId <= 0 Then Throw New ArgumentOutOfRangeException("WebSiteId", webSiteId, "The parameter have a value above 0")
                Return provider.WebSite.LoadById(webSiteId)
            End If
        End Function


        Public Property WebSiteId() As Int32
            Get
                Return _WebSiteId
            End Get
            Set(ByVal value As Int32)
                _WebSiteId = value
            End Set
        End Property

        Public Property FileId As Int32
            Get
                Return _FileId
            End Get
            Set(value As Int32)
                _FileId = value
            End Set
        End Property

        Public Property ParentType() As NodeType
            Get
                Return _ParentType
            End Get
            Set(ByVal value As NodeType)
                _ParentType = value
            End Set
        End Property

        Public Property ParentId() As Int32
            Get
                Return _ParentId
            End Get
            Set(ByVal value As Int32)
                _ParentId = value
            End Set
        End Property

        Public Property Title() As String
            Get
                Return _Title
            End Get
            Set(ByVal value As String)
                _Title = value
            End Set
        End Property

        Public Property Url() As String
            Get
                Return _Url
            End Get
            Set(ByVal value As String)
                _Url = value
            End Set
        End Property

        Public Property ThemeId() As Int32
            Get
                Return _ThemeId
            End Get
            Set(ByVal value As Int32)
                _ThemeId = value
            End Set
        End Property

        Public Property CssPath() As String
            Get
                Return _CssPath
            End Get
            Set(ByVal value As String)
                _CssPath = value
            End Set
        End Property

        Public Property LayoutId() As Int32
            Get
                Return _LayoutId
            End Get
            Set(ByVal value As Int32)
                _LayoutId = value
            End Set
        End Property

        ''' <summary>
        ''' Delegates to StyleSheet, so for a page without its own style sheet this reads and writes
        ''' the layout on the style sheet loaded for its master page.
        ''' </summary>
        Public Property WebSiteThemeLayout As WebSiteThemeLayout
            Get
                Return Me.StyleSheet.WebSiteThemeLayout
            End Get
            Set(value As WebSiteThemeLayout)
                Me.StyleSheet.WebSiteThemeLayout = value
            End Set
        End Property

        ''' <summary>
        ''' Loaded from ThemeId on first read and cached; a Nothing result leaves the field empty,
        ''' so the next read tries again.
        ''' </summary>
        Public Property WebSiteTheme() As WebSiteTheme
            Get
                If _WebSiteTheme Is Nothing Then _WebSiteTheme = WebSiteTheme.LoadById(Provider, ThemeId)
                Return _WebSiteTheme
            End Get
            Set(ByVal value As WebSiteTheme)
                _WebSiteTheme = value
            End Set
        End Property

        Public Property BackgroundImageId() As Integer
            Get
                Return _BackgroundImageId
            End Get
            Set(ByVal value As Integer)
                _BackgroundImageId = value
            End Set
        End Property

        Public Property PopularId() As Integer
            Get
                Return _PopularId
            End Get
            Set(ByVal value As Integer)
                _PopularId = value
            End Set
        End Property

        ''' <summary>
        ''' Loaded by this page's WebSiteId with NodeType.WebSite as parent type; if read before the
        ''' page has an id, the list stays cached under id 0.
        ''' </summary>
        Public ReadOnly Property BackgroundImages() As GartaNiaObjectList(Of WebSiteThemeBackgroundImage)
            Get
                If _BackgroundImages Is Nothing Then _BackgroundImages = WebSiteThemeBackgroundImage.LoadByParentId(Provider, CType(NodeType.WebSite, Integer), WebSiteId)
                Return _BackgroundImages
            End Get
        End Property


        ''' <summary>
        ''' Loaded from PopularId on first read; GetMergedThemePopular substitutes a newly created
        ''' object when this yields Nothing.
        ''' </summary>
        Public Property Popular() As WebSiteThemePopular
            Get
                If _Popular Is Nothing Then _Popular = WebSiteThemePopular.LoadById(Provider, PopularId)
                Return _Popular
            End Get
            Set(ByVal value As WebSiteThemePopular)
                _Popular = value
            End Set
        End Property

        ''' <summary>
        ''' Loaded once from FileId with the fixed flag set shown; read-only, so FileId must be set
        ''' before the first read to take effect.
        ''' </summary>
        Public ReadOnly Property File() As File
            Get
                If _File Is Nothing Then _File = File.LoadById(Provider, FileId, False, False, True, True, False, False)
                Return _File
            End Get
        End Property

        Public Property CssPathDraft() As String
            Get
                Return _CssPathDraft
            End Get
            Set(ByVal value As String)
                _CssPathDraft = value
            End Set
        End Property

        Public Property DraftIsCreated() As Boolean
            Get
                Return _DraftIsCreated
            End Get
            Set(ByVal value As Boolean)
                _DraftIsCreated = value
            End Set
        End Property

        Public Property DraftIsModified() As Boolean
            Get
                Return _DraftIsModified
            End Get
            Set(ByVal value As Boolean)
                _DraftIsModified = value
            End Set
        End Property

        Public Property ZoneTemplateId() As Int32
            Get
                Return _ZoneTemplateId
            End Get
            Set(ByVal value As Int32)
                _ZoneTemplateId = value
            End Set
        End Property

        Public Property ZoneTemplateIdDraft() As Int32
            Get
                Return _ZoneTemplateIdDraft
            End Get
            Set(ByVal value As Int32)
                _ZoneTemplateIdDraft = value
            End Set
        End Property

        Public Property MasterPageId As Int32
            Get
                Return _MasterPageId
            End Get
            Set(value As Int32)
                _MasterPageId = value
            End Set
        End Property

        Public Property MasterPageIdDraft As Int32
            Get
                Return _MasterPageIdDraft
            End Get
            Set(value As Int32)
                _MasterPageIdDraft = value
            End Set
        End Property

        ''' <summary>
        ''' Uses LoadById, so MasterPageId 0 yields Nothing; because the cache then stays Nothing,
        ''' each read repeats the lookup.
        ''' </summary>
        Public Property MasterPage As WebSite
            Get
                If _MasterPage Is Nothing Then _MasterPage = LoadById(Provider, MasterPageId)
                Return _MasterPage
            End Get
            Set(value As WebSite)
                _MasterPage = value
            End Set
        End Property

        ''' <summary>
        ''' Same as MasterPage but keyed by MasterPageIdDraft; StyleSheet, GetAllWebParts and the
        ''' CSS generators pick this one for draft or unpublished work.
        ''' </summary>
        Public Property MasterPageDraft As WebSite
            Get
                If _MasterPageDraft Is Nothing Then _MasterPageDraft = LoadById(Provider, MasterPageIdDraft)
                Return _MasterPageDraft
            End Get
            Set(value As WebSite)
                _MasterPageDraft = value
            End Set
        End Property

        Public Property InUse() As Boolean
            Get
                Return _InUse
            End Get
            Set(ByVal value As Boolean)
                _InUse = value
            End Set
        End Property

        Public Property Created() As DateTime
            Get
                Return _Created
            End Get
            Set(ByVal value As DateTime)
                _Created = value
            End Set
        End Property

        Public Property CreatedBy() As Int32
            Get
                Return _CreatedBy
            End Get
            Set(ByVal value As Int32)
                _CreatedBy = value
            End Set
        End Property

        Public Property LastEdited() As DateTime
            Get
                Return _LastEdited
            End Get
            Set(ByVal value As DateTime)
                _LastEdited = value
            End Set
        End Property

        Public Property LastEditedBy() As Int32
            Get
                Return _LastEditedBy
            End Get
            Set(ByVal value As Int32)
                _LastEditedBy = value
            End Set
        End Property

        Public Property LastDraftCreated() As DateTime
            Get
                Return _LastDraftCreated
            End Get
            Set(ByVal value As DateTime)
                _LastDraftCreated = value
            End Set
        End Property

        Public Property LastDraftCreatedBy() As Int32
            Get
                Return _LastDraftCreatedBy
            End Get
            Set(ByVal value As Int32)
                _LastDraftCreatedBy = value
            End Set
        End Property

        Public Property LastPublished() As DateTime
            Get
                Return _LastPublished
            End Get
            Set(ByVal value As DateTime)
                _LastPublished = value
            End Set
        End Property

        Public Property LastPublishedBy() As Int32
            Get
                Return _LastPublishedBy
            End Get
            Set(ByVal value As Int32)
                _LastPublishedBy = value
            End Set
        End Property


        ''' <summary>
        ''' Computed on every read, producing a new merged object each time; see
        ''' GetMergedThemePopular for the field rules.
        ''' </summary>
        Public ReadOnly Property GetMergedPopular() As WebSiteThemePopular
            Get
                Return GetMergedThemePopular(Me.Provider, Me, Me.WebSiteTheme)
            End Get
        End Property

        Public Property Type() As WebSiteType
            Get
                Return _Type
            End Get
            Set(ByVal value As WebSiteType)
                _Type = value
            End Set
        End Property

        Public Property MenuItems() As String
            Get
                Return _MenuItems
            End Get
            Set(ByVal value As String)
                _MenuItems = value
            End Set
        End Property

        Public Property SpaceMenuItems() As String
            Get
                Return _SpaceMenuItems
            End Get
            Set(ByVal value As String)
                _SpaceMenuItems = value
            End Set
        End Property


        Public Property CompoundUrl() As String
            Get
                Return _CompoundUrl
            End Get
            Set(ByVal value As String)
                _CompoundUrl = value
            End Set
        End Property

        Public Property PreventDeleteMessage As String
            Get
                Return _PreventDeleteMessage
            End Get
            Set(value As String)
                _PreventDeleteMessage = value
            End Set
        End Property

        Public Property StyleSheetId() As Int32
            Get
                Return _StyleSheetId
            End Get
            Set(ByVal value As Int32)
                _StyleSheetId = value
            End Set
        End Property

        ''' <summary>
        ''' Resolves the page's style sheet once and caches it. A non-master page with StyleSheetId
        ''' 0 borrows its master's style sheet, the draft master when IsDraft is set, so IsDraft
        ''' must be set before the first read.
        ''' </summary>
        Public Property StyleSheet() As WebStyleSheet
            Get
                If Me._StyleSheet Is Nothing Then
                    ' Master pages never borrow, so a master with StyleSheetId 0 loads by id 0. If
                    ' the chosen master page is Nothing, reading its StyleSheetId throws
                    ' NullReferenceException.
                    If Me.StyleSheetId = 0 AndAlso Me.Type <> WebSiteType.MasterPage Then
                        Dim masterId As Integer = If(Me.IsDraft, Me.MasterPageDraft.StyleSheetId, Me.MasterPage.StyleSheetId)
                        Me._StyleSheet = WebStyleSheet.LoadById(Me.Provider, masterId)
                    Else
                        Me._StyleSheet = WebStyleSheet.LoadById(Me.Provider, Me.StyleSheetId)
                    End If
                End If
                Return Me._StyleSheet
            End Get
            Set(ByVal value As WebStyleSheet)

            End Set
        End Property

        Private _IsDraft As Boolean = False
        Public Property IsDraft As Boolean
            Get
                Return _IsDraft
            End Get
            Set(value As Boolean)
                _IsDraft = value
            End Set
        End Property

        ''' <summary>
        ''' Writes empty strings back into Url and Title when they are Nothing, so a later ToXml
        ''' writes empty values. Title "News" with Url "news" gives "News (news)"; with an empty Url
        ''' it gives "News".
        ''' </summary>
        Public ReadOnly Property DisplayName As String
            Get
                If String.IsNullOrEmpty(Url) Then Url = String.Empty
                If String.IsNullOrEmpty(Title) Then Title = String.Empty

                If String.IsNullOrEmpty(Url) Then
                    Return Title
                Else
                    Return String.Format("{0} ({1})", Title, Url)
                End If
            End Get
        End Property

        ''' <summary>
        ''' All three tests must hold; the CompoundUrl comparison is exact and case-sensitive, so
        ''' "Home" fails, and only a space with ParentId 0 qualifies.
        ''' </summary>
        Public ReadOnly Property IsHomePage As Boolean
            Get
                Return {HomePageDefaultUrl, HomePageDefaultExternalUrl, HomePageDefaultInternalUrl}.Contains(CompoundUrl) AndAlso Me.Type = WebSiteType.Space AndAlso Me.ParentId = 0
            End Get
        End Property

        Private _AllWebParts As IEnumerable(Of WebPart)

        ''' <summary>
        ''' Caches the first non-empty list; later calls return it whatever published is passed,
        ''' while an empty result is loaded again on each call.
        ''' </summary>
        Public ReadOnly Property AllWebParts(Optional published As Boolean = True) As IEnumerable(Of WebPart)
            Get
                If _AllWebParts Is Nothing OrElse _AllWebParts.Count = 0 Then _AllWebParts = GetAllWebParts(published)
                Return Me._AllWebParts
            End Get
        End Property

        Private _ZoneTemplateSimulator As Simulator.PageSimulator

        ''' <summary>
        ''' Built once with published = Not IsDraft, so IsDraft must be set before the first read;
        ''' GetWebPartDesignCss iterates this simulator's web parts.
        ''' </summary>
        Public ReadOnly Property ZoneTemplateSimulator As Simulator.PageSimulator
            Get
                If _ZoneTemplateSimulator Is Nothing Then _ZoneTemplateSimulator = New Simulator.PageSimulator(Me.Provider, Me, Not Me.IsDraft)
                Return _ZoneTemplateSimulator
            End Get
        End Property

        Private _HiddenFromListWebParts As Boolean

        Public Property HiddenFromListWebParts() As Boolean
            Get
                Return Me._HiddenFromListWebParts
            End Get
            Set(value As Boolean)
                Me._HiddenFromListWebParts = value
            End Set
        End Property

#Region "Methods"        
        Public Overrides Sub Reload()

        End Sub

        ''' <summary>
        ''' Aliases must start with an ASCII letter followed by letters, digits, hyphens or
        ''' underscores; "a-b_1" matches, "1abc" and an empty string do not.
        ''' </summary>
        Private Shared ReadOnly CheckAliasRegex As New Regex("^[a-zA-Z][a-zA-Z0-9\-_]*$", RegexOptions.Compiled)
        ''' <summary>
        ''' Reserved aliases; CheckAliasInBlackList lower-cases its input before comparing, so
        ''' entries must stay lowercase to match.
        ''' </summary>
        Private Shared ReadOnly AliasIgnoreList() As String = {"document", "file", "user", "task", "announcement", "new", "fs", "admin", "pages", "handlers", "h264", "login", "accessdenied"}
#End Region

#Region "Save and load XML"
        ''' <summary>
        ''' Writes each persisted field as an attribute on the element from MyBase.ToXml. Attribute
        ''' names must stay identical to those FromXml reads, including the lowercase "csspath".
        ''' IsDraft and cached objects such as MasterPage or StyleSheet are not written, only the
        ''' ids they load from.
        ''' </summary>
        Public Overrides Function ToXml(ByVal parentElement As XmlElement) As XmlElement
            Dim element As XmlElement = MyBase.ToXml(parentElement)
            SetAttribute(element, "webSiteId", Me.WebSiteId)
            SetAttribute(element, "fileId", Me.FileId)
            SetAttribute(element, "parentType", Me.ParentType)
            SetAttribute(element, "parentId", Me.ParentId)
            SetAttribute(element, "title", Me.Title)
            SetAttribute(element, "url", Me.Url)
            SetAttribute(element, "themeId", Me.ThemeId)
            SetAttribute(element, "csspath", Me.CssPath)
            SetAttribute(element, "backgroundImageId", Me.BackgroundImageId)
            SetAttribute(element, "popularId", Me.PopularId)
            SetAttribute(element, "layoutId", Me.LayoutId)
            SetAttribute(element, "cssPathDraft", Me.CssPathDraft)
            SetAttribute(element, "draftIsCreated", Me.DraftIsCreated)
            SetAttribute(element, "draftIsModified", Me.DraftIsModified)
            SetAttribute(element, "zoneTemplateId", Me.ZoneTemplateId)
            SetAttribute(element, "zoneTemplateIdDraft", Me.ZoneTemplateIdDraft)
            SetAttribute(element, "masterPageId", Me.MasterPageId)
            SetAttribute(element, "masterPageIdDraft", Me.MasterPageIdDraft)
            SetAttribute(element, "inUse", Me.InUse)
            SetAttribute(element, "created", Me.Created)
            SetAttribute(element, "createdBy", Me.CreatedBy)
            SetAttribute(element, "lastEdited", Me.LastEdited)
            SetAttribute(element, "lastEditedBy", Me.LastEditedBy)
            SetAttribute(element, "lastDraftCreated", Me.LastDraftCreated)
            SetAttribute(element, "lastDraftCreatedBy", Me.LastDraftCreatedBy)
            SetAttribute(element, "lastPublished", Me.LastPublished)
            SetAttribute(element, "lastPublishedBy", Me.LastPublishedBy)
            SetAttribute(element, "type", Me.Type)
            SetAttribute(element, "menuItems", Me.MenuItems)
            SetAttribute(element, "spaceMenuItems", Me.SpaceMenuItems)
            SetAttribute(element, "compoundUrl", Me.CompoundUrl)
            SetAttribute(element, "styleSheetId", Me.StyleSheetId)

            SetAttribute(element, "hiddenFromListWebParts", Me.HiddenFromListWebParts)
            Return element
        End Function
        ''' <summary>
        ''' Rebuilds a WebSite from an element written by ToXml. The element name must be the type
        ''' name "WebSite", or ArgumentException is thrown. The provider is not checked here, and
        ''' IsDraft and cached objects start at their defaults, so lazy properties load again from
        ''' the restored ids.
        ''' </summary>
        Public Shared Function FromXml(ByVal provider As Provider, ByVal currentElement As XmlElement) As WebSite
            If currentElement.Name <> GetType(WebSite).Name Then
                Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(WebSite).Name, currentElement.Name))
            End If
            Dim result As New WebSite(provider)
            result.WebSiteId = GetInteger(currentElement, "webSiteId")
            result.FileId = GetInteger(currentElement, "fileId")
            ' ParentType and Type are read as integers and converted implicitly to their enum
            ' types.
            result.ParentType = GetInteger(currentElement, "parentType")
            result.ParentId = GetInteger(currentElement, "parentId")
            result.Title = GetString(currentElement, "title")
            result.Url = GetString(currentElement, "url")
            result.ThemeId = GetInteger(currentElement, "themeId")
            result.CssPath = GetString(currentElement, "csspath")
            result.BackgroundImageId = GetInteger(currentElement, "backgroundImageId")
            result.PopularId = GetInteger(currentElement, "popularId")
            result.LayoutId = GetInteger(currentElement, "layoutId")
            result.CssPathDraft = GetString(currentElement, "cssPathDraft")
            result.DraftIsCreated = GetBoolean(currentElement, "draftIsCreated")
            result.DraftIsModified = GetBoolean(currentElement, "draftIsModified")
            result.ZoneTemplateId = GetInteger(currentElement, "zoneTemplateId")
            result.ZoneTemplateIdDraft = GetInteger(currentElement, "zoneTemplateIdDraft")
            result.MasterPageId = GetInteger(currentElement, "masterPageId")
            result.MasterPageIdDraft = GetInteger(currentElement, "masterPageIdDraft")
            result.InUse = GetBoolean(currentElement, "inUse")
            result.Created = GetDate(currentElement, "created")
            result.CreatedBy = GetInteger(currentElement, "createdBy")
            result.LastEdited = GetDate(currentElement, "lastEdited")
            result.LastEditedBy = GetInteger(currentElement, "lastEditedBy")
            result.LastDraftCreated = GetDate(currentElement, "lastDraftCreated")
            result.LastDraftCreatedBy = GetInteger(currentElement, "lastDraftCreatedBy")
            result.LastPublished = GetDate(currentElement, "lastPublished")
            result.LastPublishedBy = GetInteger(currentElement, "lastPublishedBy")
            result.Type = GetInteger(currentElement, "type")
            result.MenuItems = GetString(currentElement, "menuItems")
            result.SpaceMenuItems = GetString(currentElement, "spaceMenuItems")
            result.CompoundUrl = GetString(currentElement, "compoundUrl")
            result.StyleSheetId = GetInteger(currentElement, "styleSheetId")

            result.HiddenFromListWebParts = GetBoolean(currentElement, "hiddenFromListWebParts")

            Return result
        End Function

#End Region

#Region "Table methods"

        ''' <summary>
        ''' Most shared loaders from here on follow one pattern: throw ArgumentNullException for a
        ''' Nothing provider, then forward the arguments unchanged to provider.WebSite.
        ''' </summary>
        Public Shared Function LoadByUrl(ByVal provider As Provider, url As String) As WebSite
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return provider.WebSite.LoadByUrl(url)
        End Function

        Public Shared Function LoadByObjectNubmerAndNodeType(ByVal provider As Provider, objectNumber As String, nodeType As NodeType) As WebSite
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return provider.WebSite.LoadByObjectNubmerAndNodeType(objectNumber, nodeType)
        End Function

        Public Shared Function LoadByWebPartDesignId(ByVal provider As Provider, ByVal webPartDesignId As Integer) As GartaNiaObjectList(Of WebSite)
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return provider.WebSite.LoadByWebPartDesignId(webPartDesignId)
        End Function

        Public Shared Function LoadByWebMenuDesignId(ByVal provider As Provider, ByVal webMenuDesignId As Integer) As GartaNiaObjectList(Of WebSite)
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return provider.WebSite.LoadByWebMenuDesignId(webMenuDesignId)
        End Function

        Public Shared Function LoadByWebSiteZoneTemplateId(ByVal provider As Provider, ByVal webSiteZoneTemplateId As Integer) As GartaNiaObjectList(Of WebSite)
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return provider.WebSite.LoadByWebSiteZoneTemplateId(webSiteZoneTemplateId)
        End Function

        Public Shared Function LoadByWebPartContentTemplateId(ByVal provider As Provider, ByVal webPartContentTemplateId As Integer) As GartaNiaObjectList(Of WebSite)
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return provider.WebSite.LoadByWebPartContentTemplateId(webPartContentTemplateId)
        End Function

        Public Shared Function LoadAll(ByVal provider As Provider) As GartaNiaObjectList(Of WebSite)
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return provider.WebSite.LoadAll()
        End Function

        Public Shared Sub Delete(ByVal provider As Provider, ByVal webSiteId As Integer)
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            provider.WebSite.Delete(webSiteId)
        End Sub

        ''' <summary>
        ''' Clears WebSiteId only after the provider call returns; if the delete throws, the object
        ''' keeps its id.
        ''' </summary>
        Public Sub Delete()
            Me.Provider.WebSite.Delete(Me.WebSiteId)
            Me.WebSiteId = 0
        End Sub

        Public Shared Function Save(ByVal provider As Provider, ByVal webSite As WebSite) As Integer
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return provider.WebSite.Save(webSite)
        End Function

        ''' <summary>
        ''' Stores the id the provider returns, so a new object gains its id here; the shared Save
        ''' overload returns the id without assigning it.
        ''' </summary>
        Public Sub Save()
            Me.WebSiteId = Me.Provider.WebSite.Save(Me)
        End Sub

        'Gera draft af vefsvæða.
        Public Shared Sub CreateDraft(ByVal provider As Provider, ByVal webSiteId As Integer)
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            provider.WebSite.CreateDraft(webSiteId)
        End Sub
        'Býr til nýjann drafht af síðu sem byggir á annari síðu.
        Public Shared Function CreateDraftViaCopy(ByVal provider As Provider, ByVal sourceWebSiteId As Integer, ByVal fileId As Integer, ByVal url As String, ByVal title As String, ByVal webSiteType As WebSiteType, ByVal parentId As Integer) As WebSite
            ' Like LoadById, a source id of 0 returns Nothing without touching the provider, and
            ' negative ids throw ArgumentOutOfRangeException.
            If sourceWebSiteId = 0 Then
                Return Nothing
            Else
                If provider Is Nothing Then Throw New ArgumentNullException("provider")
                If sourceWebSiteId <= 0 Then Throw New ArgumentOutOfRangeException("WebSiteId", sourceWebSiteId, "The parameter have a value above 0")
                Return provider.WebSite.CreateDraftViaCopy(sourceWebSiteId, fileId, url, title, webSiteType, parentId)
            End If
        End Function
        'Eyðir draft af vefsvæða.
        Public Shared Sub DeleteDraft(ByVal provider As Provider, ByVal webSiteId As Integer)
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            provider.WebSite.DeleteDraft(webSiteId)
        End Sub
        'Setur allar breytingar fyrir draft í vefsvæði og eyðir sjálfum draftinum.
        Public Shared Sub PublishDraft(ByVal provider As Provider, ByVal webSiteId As Integer)
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            provider.WebSite.PublishDraft(webSiteId)
        End Sub

        Public Shared Function CheckUrl(ByVal provider As Provider, ByVal webSiteId As Integer, url As String, parentId As Integer) As Boolean
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return provider.WebSite.CheckUrl(webSiteId, url, parentId)
        End Function

        ''' <summary>
        ''' Same check as the shared overload, using this object's WebSiteId, Url and ParentId.
        ''' </summary>
        Public Function CheckUrl() As Boolean
            Return Me.Provider.WebSite.CheckUrl(Me.WebSiteId, Me.Url, Me.ParentId)
        End Function

        Public Shared Function LoadByThemeId(ByVal provider As Provider, ByVal webSiteThemeId As Integer) As GartaNiaObjectList(Of WebSite)
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return provider.WebSite.LoadByThemeId(webSiteThemeId)
        End Function

        Public Shared Function LoadByLayoutId(ByVal provider As Provider, ByVal webSiteLayoutId As Integer) As GartaNiaObjectList(Of WebSite)
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return provider.WebSite.LoadByLayoutId(webSiteLayoutId)
        End Function

        Public Shared Function LoadByMasterPageId(provider As Provider, masterPageId As Integer) As GartaNiaObjectList(Of WebSite)
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return provider.WebSite.LoadByMasterPageId(masterPageId)
        End Function

        Public Shared Function LoadByWebSiteThemeFontFamilyId(provider As Provider, webSiteThemeFontFamilyId As Integer) As GartaNiaObjectList(Of WebSite)
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return provider.WebSite.LoadByWebSiteThemeFontFamilyId(webSiteThemeFontFamilyId)
        End Function

        Public Shared Function LoadByWebSiteType(ByVal provider As Provider, ByVal webSiteType As WebSiteType) As GartaNiaObjectList(Of WebSite)
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return provider.WebSite.LoadByWebSiteType(webSiteType)
        End Function

        Public Shared Function LoadSpaceOrSpaceTemplateById(ByVal provider As Provider, ByVal webSiteId As Integer) As GartaNiaObjectList(Of WebSite)
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return provider.WebSite.LoadSpaceOrSpaceTemplateById(webSiteId)
        End Function

        Public Shared Function LoadWithUserPermission(ByVal provider As Provider, ByVal userId As Integer) As GartaNiaObjectList(Of WebSite)
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return provider.WebSite.LoadWithUserPermission(userId)
        End Function

        Public Shared Function LoadProjectSpacesWithUserPermission(ByVal provider As Provider, ByVal userId As Integer, ByVal skipHiddenPortals As Boolean, ByVal groupId As Integer) As GartaNiaObjectList(Of WebSite)
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return provider.WebSite.LoadProjectSpacesWithUserPermission(userId, skipHiddenPortals, groupId)
        End Function

        Public Shared Function LoadByStyleSheetId(provider As Provider, webStyleSheetId As Integer) As GartaNiaObjectList(Of WebSite)
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return provider.WebSite.LoadByStyleSheetId(webStyleSheetId)
        End Function

        Public Shared Function SelectCssById(provider As Provider, webSiteId As Integer) As String
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return provider.WebSite.SelectCssById(webSiteId)
        End Function

        ''' <summary>
        ''' Returns Nothing when no page loads for the id, including id 0 through LoadById;
        ''' otherwise runs GetCssPath for the published page, which may generate and save a CSS
        ''' file.
        ''' </summary>
        Public Shared Function GetCssPathById(appRoot As String, relativePath As String, provider As Provider, webSiteId As Integer) As String
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Dim page As WebSite = LoadById(provider, webSiteId)
            If page Is Nothing Then
                Return Nothing
            End If
            Return page.GetCssPath(appRoot, relativePath)
        End Function

        ''' <summary>
        ''' Returns the virtual path of the page's CSS file, generating and storing the file when
        ''' none is found. CssPath and CssPathDraft hold a WebFile id as a decimal string; a
        ''' non-numeric value makes System.Convert.ToInt32 throw. When the stored id loads no file, a new
        ''' file is generated and its id replaces the stored one.
        ''' </summary>
        Public Function GetCssPath(appRoot As String, relativePath As String, Optional published As Boolean = True) As String

            ' The published flag picks both the id field read here and, further down, the field
            ' that receives a newly generated file id.
            If published Then
                If String.IsNullOrEmpty(Me.CssPath) = False Then
                    Dim themeCss As WebFile = Global.GartaNia.Fundamentals.Model.Web.WebFile.LoadById(Provider, System.Convert.ToInt32(Me.CssPath), appRoot, relativePath)
                    If themeCss IsNot Nothing Then
                        Return themeCss.GetVirtualPath(relativePath)
                    End If
                End If
            Else
                If String.IsNullOrEmpty(Me.CssPathDraft) = False Then
                    Dim themeCssDraft As WebFile = Global.GartaNia.Fundamentals.Model.Web.WebFile.LoadById(Provider, System.Convert.ToInt32(Me.CssPathDraft), appRoot, relativePath)
                    If themeCssDraft IsNot Nothing Then
                        Return themeCssDraft.GetVirtualPath(relativePath)
                    End If
                End If
            End If
            ' Reached when the chosen field is empty or its file cannot be loaded; the CSS is then
            ' generated fresh for the same published flag.
            Dim newCssFile As WebFile = WebFile.Create(Provider)
            ' UTF-8 encoding keeps non-ASCII font names and non-ASCII text in custom CSS intact.
            Dim cssData As Byte() = System.Text.Encoding.UTF8.GetBytes(GenerateCss(appRoot, relativePath, Me, published))
            newCssFile.Data = cssData
            ' The file is named after the page's Url and placed in the style sheets folder with a
            ' .css extension.
            newCssFile.Name = Me.Url
            newCssFile.DataSize = cssData.Length
            newCssFile.ParentId = WebFolder.GetStylesheetsFolderId(Provider)
            newCssFile.Extension = ".css"
            newCssFile.Save(appRoot, relativePath)
            If published Then
                Me.CssPath = newCssFile.WebFileId.ToString()
            Else
                Me.CssPathDraft = newCssFile.WebFileId.ToString()
            End If
            ' Persists the new id through the shared Save, so the next call finds this file
            ' instead of generating another; the id that Save returns is not assigned back to this
            ' object.
            Save(Provider, Me)
            Return newCssFile.GetVirtualPath(relativePath)
        End Function

        ''' <summary>
        ''' Builds CSS for one style sheet in a fixed order, each block taken from the first
        ''' WebStyleSheetItem of its type; a style sheet missing any of these item types makes First
        ''' throw InvalidOperationException. generateCanvas and generateBackgrounds let
        ''' GenerateCssColours leave those blocks out. Later rules win at equal specificity, so the
        ''' raw Css item placed after the generated blocks can override them.
        ''' </summary>
        Public Shared Function GetStyleSheetCssStyles(appRoot As String, relativePath As String, styleSheet As WebStyleSheet, Optional generateBackgrounds As Boolean = True, Optional generateCanvas As Boolean = True) As String
            Dim sb As New System.Text.StringBuilder("")
            ' GetPageCssTemplate returns an empty string, so this adds only a line break.
            sb.AppendLine(GetPageCssTemplate())
            If (generateCanvas) Then
                sb.AppendLine(GenerateCanvasCss(styleSheet.WebSiteThemeLayout))
            End If
            If (generateBackgrounds) Then
                ' Backgrounds come from the Page item for body and the Canvas item for #canvas;
                ' either block is empty when its item has no usable color and no images.
                sb.AppendLine(GenerateBackgroundImagesCssStyles("body", (From item In styleSheet.WebStyleSheetItems Where item.Type = WebStyleSheetItemType.Page).First, styleSheet.WebStyleSheetColors, appRoot, relativePath))
                sb.AppendLine(GenerateBackgroundImagesCssStyles("#canvas", (From item In styleSheet.WebStyleSheetItems Where item.Type = WebStyleSheetItemType.Canvas).First, styleSheet.WebStyleSheetColors, appRoot, relativePath))
            End If
            sb.AppendLine(GenerateHeadingCssStyles("h1", (From item In styleSheet.WebStyleSheetItems Where item.Type = WebStyleSheetItemType.Heading1).First, True, styleSheet.WebStyleSheetColors, appRoot, relativePath))
            sb.AppendLine(GenerateHeadingCssStyles("h2", (From item In styleSheet.WebStyleSheetItems Where item.Type = WebStyleSheetItemType.Heading2).First, True, styleSheet.WebStyleSheetColors, appRoot, relativePath))
            sb.AppendLine(GenerateHeadingCssStyles("h3", (From item In styleSheet.WebStyleSheetItems Where item.Type = WebStyleSheetItemType.Heading3).First, True, styleSheet.WebStyleSheetColors, appRoot, relativePath))
            sb.AppendLine(GenerateHeadingCssStyles("h4", (From item In styleSheet.WebStyleSheetItems Where item.Type = WebStyleSheetItemType.Heading4).First, True, styleSheet.WebStyleSheetColors, appRoot, relativePath))
            sb.AppendLine(GenerateHeadingCssStyles("h5", (From item In styleSheet.WebStyleSheetItems Where item.Type = WebStyleSheetItemType.Heading5).First, True, styleSheet.WebStyleSheetColors, appRoot, relativePath))
            sb.AppendLine(GenerateHeadingCssStyles("h6", (From item In styleSheet.WebStyleSheetItems Where item.Type = WebStyleSheetItemType.Heading6).First, True, styleSheet.WebStyleSheetColors, appRoot, relativePath))
            sb.AppendLine(GenerateBodyCssStyles("body", (From item In styleSheet.WebStyleSheetItems Where item.Type = WebStyleSheetItemType.Body).First, styleSheet.WebStyleSheetColors))
            sb.AppendLine(GenerateParagraphCssStyles("p", (From item In styleSheet.WebStyleSheetItems Where item.Type = WebStyleSheetItemType.Paragraph).First, styleSheet.WebStyleSheetColors))
            sb.AppendLine(GenerateLinkCssStyles("a", (From item In styleSheet.WebStyleSheetItems Where item.Type = WebStyleSheetItemType.Links).First, styleSheet.WebStyleSheetColors))
            sb.AppendLine(GenerateListCssStyles(".list_use_stylesheet ul, ul.list_use_stylesheet", (From item In styleSheet.WebStyleSheetItems Where item.Type = WebStyleSheetItemType.ul).First, styleSheet.WebStyleSheetColors, appRoot, relativePath))
            sb.AppendLine(GenerateListCssStyles(".list_use_stylesheet ol, ol.list_use_stylesheet", (From item In styleSheet.WebStyleSheetItems Where item.Type = WebStyleSheetItemType.ol).First, styleSheet.WebStyleSheetColors, appRoot, relativePath))
            sb.AppendLine(GenerateImgCssStyles(".use_stylesheet img, img.use_stylesheet", (From item In styleSheet.WebStyleSheetItems Where item.Type = WebStyleSheetItemType.img).First, styleSheet.WebStyleSheetColors, appRoot, relativePath))
            ' hr uses the heading generator with includeTextPreview False, so only background,
            ' shadow and box rules are written for it.
            Dim hrItem = (From item In styleSheet.WebStyleSheetItems Where item.Type = WebStyleSheetItemType.hr).First
            sb.AppendLine(GenerateHeadingCssStyles("hr", hrItem, False, styleSheet.WebStyleSheetColors, appRoot, relativePath))
            ' Raw CSS entered on the style sheet is copied as it is; any @import it contains is
            ' later moved to the top by GenerateCss or GenerateCssColours.
            Dim cssItem = (From item In styleSheet.WebStyleSheetItems Where item.Type = WebStyleSheetItemType.Css).First
            If Not String.IsNullOrEmpty(cssItem.Css) Then
                sb.AppendLine(cssItem.Css)
            End If

            sb.AppendLine(GenerateWebMenuItemStyles(styleSheet))
            Return sb.ToString()
        End Function

        Public Shared Function GetMasterPageCSS() As String
            Return "html, body, div, span, applet, object, iframe, h1, h2, h3, h4, h5, h6, p, blockquote, pre, a, abbr, acronym, address, big, cite, code, del, dfn, em, font, img, ins, kbd, q, s, samp, small, strike, strong, sub, sup, tt, var, b, u, i, center, dl, dt, dd, ol, ul, li, form, label, table, caption, tbody, tfoot, thead, tr, th, td { margin: 0; padding: 0; border: 0; outline: 0; font-size: 100%; background: transparent; }body { line-height: normal; }ol, ul { list-style: none; }img.block { display: block; }"
        End Function

        ''' <summary>
        ''' Writes two classes per CSS variable, one for background and one for text color. A
        ''' variable "x" with value "336699" gives ".x_back { background-color: #336699; }" and
        ''' ".x_fore { color: #336699; }"; an empty value gives transparent.
        ''' </summary>
        Public Shared Function GetPopularColorStyles(webSiteThemePopular As WebSiteThemePopular) As String
            Dim sb As New System.Text.StringBuilder()
            For Each varItem As KeyValuePair(Of String, String) In webSiteThemePopular.CssVariables
                Dim colorRegex As Regex = New Regex("\#[0-9a-fA-F]{6}", RegexOptions.IgnoreCase Or RegexOptions.IgnorePatternWhitespace)
                Dim color As String = GetCorrectColor(varItem.Value)
                'TEXT
                sb.AppendLine("." & varItem.Key & "_back { background-color: " & color & "; }")
                sb.AppendLine("." & varItem.Key & "_fore { color: " & color & "; }")
            Next
            Return sb.ToString()
        End Function

        ''' <summary>
        ''' For each style sheet color, writes _back and _fore classes for the Normal, Darker,
        ''' Lighter and Gradient variants, named by WebColorTypeId and the variant's integer value.
        ''' A variant whose value is empty or "#" becomes transparent and is skipped. For
        ''' WebColorTypeId 3 and NormalValue "336699" the first line is ".Color3_n_back
        ''' {background-color:#336699;}", n being the Normal variant's value.
        ''' </summary>
        Public Shared Function GetStyleSheetColorStyles(webStyleSheet As WebStyleSheet) As String
            Dim sb As New System.Text.StringBuilder()
            For Each webStyleSheetColor As WebStyleSheetColor In webStyleSheet.WebStyleSheetColors
                Dim normalColor As String = GetCorrectColor(webStyleSheetColor.NormalValue)
                If Not String.IsNullOrEmpty(normalColor) AndAlso normalColor <> "transparent" Then
                    sb.AppendLine(String.Format(".Color{0}_{1}_back {{background-color:{2};}}", webStyleSheetColor.WebColorTypeId, CInt(WebStyleSheetItemColorVariantType.Normal), normalColor))
                    sb.AppendLine(String.Format(".Color{0}_{1}_fore {{color:{2};}}", webStyleSheetColor.WebColorTypeId, CInt(WebStyleSheetItemColorVariantType.Normal), normalColor))
                End If

                Dim darkerColor As String = GetCorrectColor(webStyleSheetColor.DarkerValue)
                If Not String.IsNullOrEmpty(darkerColor) AndAlso darkerColor <> "transparent" Then
                    sb.AppendLine(String.Format(".Color{0}_{1}_back {{background-color:{2};}}", webStyleSheetColor.WebColorTypeId, CInt(WebStyleSheetItemColorVariantType.Darker), darkerColor))
                    sb.AppendLine(String.Format(".Color{0}_{1}_fore {{color:{2};}}", webStyleSheetColor.WebColorTypeId, CInt(WebStyleSheetItemColorVariantType.Darker), darkerColor))
                End If

                Dim lighterColor As String = GetCorrectColor(webStyleSheetColor.LighterValue)
                If Not String.IsNullOrEmpty(lighterColor) AndAlso lighterColor <> "transparent" Then
                    sb.AppendLine(String.Format(".Color{0}_{1}_back {{background-color:{2};}}", webStyleSheetColor.WebColorTypeId, CInt(WebStyleSheetItemColorVariantType.Lighter), lighterColor))
                    sb.AppendLine(String.Format(".Color{0}_{1}_fore {{color:{2};}}", webStyleSheetColor.WebColorTypeId, CInt(WebStyleSheetItemColorVariantType.Lighter), lighterColor))
                End If

                Dim gradientColor As String = GetCorrectColor(webStyleSheetColor.GradientValue)
                If Not String.IsNullOrEmpty(gradientColor) AndAlso gradientColor <> "transparent" Then
                    sb.AppendLine(String.Format(".Color{0}_{1}_back {{background-color:{2};}}", webStyleSheetColor.WebColorTypeId, CInt(WebStyleSheetItemColorVariantType.Gradient), gradientColor))
                    sb.AppendLine(String.Format(".Color{0}_{1}_fore {{color:{2};}}", webStyleSheetColor.WebColorTypeId, CInt(WebStyleSheetItemColorVariantType.Gradient), gradientColor))
                End If
            Next
            Return sb.ToString()
        End Function

        ''' <summary>
        ''' Empty, Nothing (VB's = treats Nothing as equal to "") and a lone "#" map to transparent;
        ''' otherwise every # is stripped and one prefixed, so "ff0000" and "##ff0000" both give
        ''' "#ff0000".
        ''' </summary>
        Private Shared Function GetCorrectColor(color As String) As String
            If color = "" OrElse color = "#" Then
                Return "transparent"
            Else
                Return "#" & color.Replace("#", "")
            End If
        End Function

        ''' <summary>
        ''' Uses the page's own layout when StyleSheetId is positive, otherwise the published master
        ''' page's layout; draft state is not considered. A page with neither its own style sheet
        ''' nor a master throws NullReferenceException.
        ''' </summary>
        Public Shared Function GenerateCanvasCss(webSite As WebSite) As String
            Return GenerateCanvasCss(If(webSite.StyleSheetId > 0, webSite.StyleSheet.WebSiteThemeLayout, webSite.MasterPage.StyleSheet.WebSiteThemeLayout))
        End Function

        ''' <summary>
        ''' Each canvas limit is written only when positive, and centering uses auto side margins;
        ''' the layout margins are always written as body padding.
        ''' </summary>
        Public Shared Function GenerateCanvasCss(layout As WebSiteThemeLayout) As String
            Dim sb As New System.Text.StringBuilder()
            sb.AppendLine("#canvas {")
            If layout.CanvasAlignment = WebSiteThemeLayoutAlignmentType.Center Then sb.AppendLine("margin:0px auto;")
            If (layout.CanvasMinWidth > 0) Then sb.AppendLine(String.Format("min-width:{0}px;", layout.CanvasMinWidth))
            If (layout.CanvasMaxWidth > 0) Then sb.AppendLine(String.Format("max-width:{0}px;", layout.CanvasMaxWidth))
            If (layout.CanvasMinHeight > 0) Then sb.AppendLine(String.Format("min-height:{0}px;", layout.CanvasMinHeight))
            sb.AppendLine("}")
            sb.AppendLine("body {")
            ' Top, right, bottom, left order: margins 10, 20, 10, 20 give "padding: 10px 20px 10px
            ' 20px;".
            sb.AppendLine(String.Format("padding: {0}px {1}px {2}px {3}px;", layout.CanvasTopMargin, layout.CanvasRightMargin, layout.CanvasBottomMargin, layout.CanvasLeftMargin))
            sb.AppendLine("}")
            Return sb.ToString()
        End Function

        Public Shared Function GenerateCssColours(appRoot As String, relativePath As String, webSite As WebSite, Optional published As Boolean = True) As String
            Dim webSiteThemeLayout As WebSiteThemeLayout
            If webSite.StyleSheetId > 0 Then
                ' Site based custom styles
                webSiteThemeLayout = webSite.StyleSheet.WebSiteThemeLayout
            Else
                If published = False Then
                    ' Master based custom styles draft
                    webSiteThemeLayout = webSite.MasterPageDraft.StyleSheet.WebSiteThemeLayout
                Else
                    ' Master based custom styles
                    webSiteThemeLayout = webSite.MasterPage.StyleSheet.WebSiteThemeLayout
                End If
            End If
            Dim sb As New System.Text.StringBuilder("")
            ' Uses webSite.StyleSheet, which for a page without its own style sheet is the
            ' master's, or the draft master's when IsDraft is set, whatever published is passed.
            sb.AppendLine(GetStyleSheetCssStyles(appRoot, relativePath, webSite.StyleSheet, False, False))
            sb.AppendLine(GetStylesForLightText(webSite.StyleSheet))

            ' CSS honours @import only before other rules, so matched imports are collected here
            ' and the remaining text is written after them.
            Dim cssBaseImportRules As New System.Text.StringBuilder("")
            For Each cssBaseImportMatch As Match In MatchCssImportRule.Matches(sb.ToString)
                cssBaseImportRules.AppendLine(cssBaseImportMatch.Value)
            Next
            Dim cssBaseImportRemove As String = MatchCssImportRule.Replace(sb.ToString, "")
            Return vbCrLf & cssBaseImportRules.ToString() & vbCrLf & cssBaseImportRemove.ToString()
        End Function

        ''' <summary>
        ''' Returns a body rule with the dark background when any checked text color is at least as
        ''' light as the limit, else an empty string. Items are checked in the order body, h1 to h6,
        ''' links, ul, ol; the first light one returns, and each item must exist or First throws.
        ''' </summary>
        Public Shared Function GetStylesForLightText(styleSheet As WebStyleSheet) As String
            Dim darkBackgroundColor As String = DarkBackgroundColorForLightText
            Dim sb As New System.Text.StringBuilder()
            sb.AppendLine("body { ")
            sb.AppendLine(String.Format("background-color: {0};", darkBackgroundColor))
            sb.AppendLine(" }")
            ' The limit is GetLightness("#BBBBBB") = 187, since 0.3, 0.6 and 0.1 of 187 add up to
            ' 187.
            Dim textLightness As Integer = GetLightness(TextLightnessLimit)

            Dim bodyItem = (From item In styleSheet.WebStyleSheetItems Where item.Type = WebStyleSheetItemType.Body).First
            Dim bodyColor As String = WebStyleSheetColor.GetColorValueByItsIdAndVariant(bodyItem.WebColorTypeId, bodyItem.WebColorVariant, styleSheet.WebStyleSheetColors)
            ' A white body color gives lightness 255 ≥ 187, so the dark body background is
            ' returned at once; #333333 gives 51 and the checks continue.
            If GetLightness(bodyColor) >= textLightness Then Return sb.ToString()

            Dim h1Item = (From item In styleSheet.WebStyleSheetItems Where item.Type = WebStyleSheetItemType.Heading1).First
            Dim h1Color As String = WebStyleSheetColor.GetColorValueByItsIdAndVariant(h1Item.WebColorTypeId, h1Item.WebColorVariant, styleSheet.WebStyleSheetColors)
            If GetLightness(h1Color) >= textLightness Then Return sb.ToString()

            Dim h2Item = (From item In styleSheet.WebStyleSheetItems Where item.Type = WebStyleSheetItemType.Heading2).First
            Dim h2Color As String = WebStyleSheetColor.GetColorValueByItsIdAndVariant(h2Item.WebColorTypeId, h2Item.WebColorVariant, styleSheet.WebStyleSheetColors)
            If GetLightness(h2Color) >= textLightness Then Return sb.ToString()

            Dim h3Item = (From item In styleSheet.WebStyleSheetItems Where item.Type = WebStyleSheetItemType.Heading3).First
            Dim h3Color As String = WebStyleSheetColor.GetColorValueByItsIdAndVariant(h3Item.WebColorTypeId, h3Item.WebColorVariant, styleSheet.WebStyleSheetColors)
            If GetLightness(h3Color) >= textLightness Then Return sb.ToString()

            Dim h4Item = (From item In styleSheet.WebStyleSheetItems Where item.Type = WebStyleSheetItemType.Heading4).First
            Dim h4Color As String = WebStyleSheetColor.GetColorValueByItsIdAndVariant(h4Item.WebColorTypeId, h4Item.WebColorVariant, styleSheet.WebStyleSheetColors)
            If GetLightness(h4Color) >= textLightness Then Return sb.ToString()

            Dim h5Item = (From item In styleSheet.WebStyleSheetItems Where item.Type = WebStyleSheetItemType.Heading5).First
            Dim h5Color As String = WebStyleSheetColor.GetColorValueByItsIdAndVariant(h5Item.WebColorTypeId, h5Item.WebColorVariant, styleSheet.WebStyleSheetColors)
            If GetLightness(h5Color) >= textLightness Then Return sb.ToString()

            Dim h6Item = (From item In styleSheet.WebStyleSheetItems Where item.Type = WebStyleSheetItemType.Heading6).First
            Dim h6Color As String = WebStyleSheetColor.GetColorValueByItsIdAndVariant(h6Item.WebColorTypeId, h6Item.WebColorVariant, styleSheet.WebStyleSheetColors)
            If GetLightness(h6Color) >= textLightness Then Return sb.ToString()

            Dim linksItem = (From item In styleSheet.WebStyleSheetItems Where item.Type = WebStyleSheetItemType.Links).First
            Dim linksColor As String = WebStyleSheetColor.GetColorValueByItsIdAndVariant(linksItem.WebColorTypeId, linksItem.WebColorVariant, styleSheet.WebStyleSheetColors)
            If GetLightness(linksColor) >= textLightness Then Return sb.ToString()

            Dim ulItem = (From item In styleSheet.WebStyleSheetItems Where item.Type = WebStyleSheetItemType.ul).First
            Dim ulColor As String = WebStyleSheetColor.GetColorValueByItsIdAndVariant(ulItem.WebColorTypeId, ulItem.WebColorVariant, styleSheet.WebStyleSheetColors)
            If GetLightness(ulColor) >= textLightness Then Return sb.ToString()

            Dim olItem = (From item In styleSheet.WebStyleSheetItems Where item.Type = WebStyleSheetItemType.ol).First
            Dim olColor As String = WebStyleSheetColor.GetColorValueByItsIdAndVariant(olItem.WebColorTypeId, olItem.WebColorVariant, styleSheet.WebStyleSheetColors)
            If GetLightness(olColor) >= textLightness Then Return sb.ToString()

            ' Reached only when all nine colors are darker than the limit, so no dark background
            ' is written.
            Return String.Empty
        End Function

        ''' <summary>
        ''' Picks the page's own style sheet, else the published or draft master's by the published
        ''' argument, and writes a body font size with !important only when the Body item's FontSize
        ''' is positive: 14 gives "font-size: 14px !important;".
        ''' </summary>
        Public Shared Function GenerateCssStylesForContent(webSite As WebSite, Optional published As Boolean = True) As String
            Dim webStyleSheet As WebStyleSheet = If(webSite.StyleSheetId > 0, webSite.StyleSheet, If(published, webSite.MasterPage.StyleSheet, webSite.MasterPageDraft.StyleSheet))
            Dim bodyItem = (From item In webStyleSheet.WebStyleSheetItems Where item.Type = WebStyleSheetItemType.Body).First
            Dim sb As New System.Text.StringBuilder
            If bodyItem.FontSize > 0 Then
                sb.AppendLine("body { ")
                sb.AppendLine("font-size: " & bodyItem.FontSize.ToString & "px !important;")
                sb.AppendLine(" }")
            End If
            Return sb.ToString()
        End Function

        ''' <summary>
        ''' Always returns an empty string; callers still append it, which only adds a line break.
        ''' </summary>
        Public Shared Function GetPageCssTemplate() As String
            Return ""
        End Function

        ''' <summary>
        ''' For each requested background type, takes the page's image of that type, falling back to
        ''' the theme's, then replaces every occurrence of backgroundAlias in layoutCss with the
        ''' combined snippet. With no image found the CSS comes back unchanged; found images that
        ''' all lack a WebFile replace the alias with an empty string.
        ''' </summary>
        Public Shared Function Web_BackgroundReplace(ByVal webSite As WebSite, ByVal backgroundAlias As String, ByVal backgroundTypeArray() As WebSiteThemeBackgroundImage.BackgroudType, ByVal layoutCss As String, ByVal appRoot As String, ByVal relativePath As String) As String
            Dim images As New List(Of WebSiteThemeBackgroundImage)
            For Each backgroundType As WebSiteThemeBackgroundImage.BackgroudType In backgroundTypeArray
                ' FirstOrDefault keeps only the first image per type, and the order of
                ' backgroundTypeArray sets the layer order in the snippet.
                Dim imageItem As WebSiteThemeBackgroundImage = webSite.BackgroundImages.FirstOrDefault(Function(Site) Site.BackgroundType = backgroundType)
                If imageItem Is Nothing Then
                    imageItem = webSite.WebSiteTheme.BackgroundImages.FirstOrDefault(Function(Site) Site.BackgroundType = backgroundType)
                End If
                If imageItem IsNot Nothing Then images.Add(imageItem)
            Next

            If images.Count = 0 Then
                Return layoutCss
            End If
            Return layoutCss.Replace(backgroundAlias, GetBackgroundCssSnippet(images.ToArray(), appRoot, relativePath))
        End Function

        ''' <summary>
        ''' Drops images without a WebFile, then writes background-image, background-repeat and
        ''' background-position as comma lists in the same image order, since CSS pairs each layer's
        ''' values by position. Two images give
        ''' "background-image:url('a'),url('b');background-repeat:no-repeat,repeat-x;background-position:left
        ''' top,10% 20%;".
        ''' </summary>
        Public Shared Function GetBackgroundCssSnippet(backgroundImageArray As WebSiteThemeBackgroundImage(), appRoot As String, relativePath As String) As String
            backgroundImageArray = backgroundImageArray.Where(Function(image As WebSiteThemeBackgroundImage) image.WebFile IsNot Nothing).ToArray()
            If backgroundImageArray.Count() < 1 Then Return String.Empty

            Dim background_image As String = "background-image:" + String.Join(",", backgroundImageArray.Select(Function(image) "url('" + image.WebFile.GetVirtualPath(relativePath) + "')").ToArray()).ToString() + ";"
            Dim background_repeat As String = "background-repeat:" + String.Join(",", backgroundImageArray.Select(Function(Image) Web_BackgroundRepeat(Image.Repeat)).ToArray()).ToString() + ";"
            Dim background_position As String = "background-position:" + String.Join(",", backgroundImageArray.Select(Function(Image) Web_BackgroundPosition(Image.Position, Image.PositionX, Image.PositionY)).ToArray()).ToString() + ";"

            Return background_image + background_repeat + background_position
        End Function

        ''' <summary>
        ''' Maps the repeat type to its CSS keyword; unknown values fall back to no-repeat.
        ''' </summary>
        Private Shared Function Web_BackgroundRepeat(repeat As WebSiteThemeBackgroundImage.RepeatType) As String
            Select Case repeat
                Case WebSiteThemeBackgroundImage.RepeatType.NoRepeat
                    Return "no-repeat"
                Case WebSiteThemeBackgroundImage.RepeatType.RepeatX
                    Return "repeat-x"
                Case WebSiteThemeBackgroundImage.RepeatType.RepeatY
                    Return "repeat-y"
                Case WebSiteThemeBackgroundImage.RepeatType.Repeat
                    Return "repeat"
                Case Else
                    Return "no-repeat"
            End Select
        End Function

        ''' <summary>
        ''' Named positions become CSS keyword pairs; ByPercent and ByPixel use posX and posY, so 10
        ''' and 20 give "10% 20%" or "10px 20px". Unknown values fall back to left top.
        ''' </summary>
        Private Shared Function Web_BackgroundPosition(position As WebSiteThemeBackgroundImage.PositionType, posX As Integer, posY As Integer) As String
            Select Case position
                Case WebSiteThemeBackgroundImage.PositionType.LeftTop
                    Return "left top"
                Case WebSiteThemeBackgroundImage.PositionType.LeftCenter
                    Return "left center"
                Case WebSiteThemeBackgroundImage.PositionType.LeftBottom
                    Return "left bottom"
                Case WebSiteThemeBackgroundImage.PositionType.RightTop
                    Return "right top"
                Case WebSiteThemeBackgroundImage.PositionType.RightCenter
                    Return "right center"
                Case WebSiteThemeBackgroundImage.PositionType.RightBottom
                    Return "right bottom"
                Case WebSiteThemeBackgroundImage.PositionType.CenterTop
                    Return "center top"
                Case WebSiteThemeBackgroundImage.PositionType.CenterCenter
                    Return "center center"
                Case WebSiteThemeBackgroundImage.PositionType.CenterBottom
                    Return "center bottom"
                Case WebSiteThemeBackgroundImage.PositionType.ByPercent
                    Return posX.ToString() + "% " + posY.ToString() + "%"
                Case WebSiteThemeBackgroundImage.PositionType.ByPixel
                    Return posX.ToString() + "px " + posY.ToString() + "px"
                Case Else
                    Return "left top"
            End Select
        End Function

        ''' <summary>
        ''' Writes CSS for each web part that the zone template simulator reports, scoped by the web
        ''' part's id. Parts with a design get that design's CSS with this page's style sheet
        ''' colors; parts without one get only margin rules. The simulator's published state was
        ''' fixed from IsDraft when it was built.
        ''' </summary>
        Public Function GetWebPartDesignCss(ByVal appRoot As String, ByVal relativePath As String, Optional ByVal Published As Boolean = True) As String
            Dim Result As New System.Text.StringBuilder
            Dim design As WebPartDesign
            For Each SimulatedWebPart As Simulator.SimulatedWebPart In Me.ZoneTemplateSimulator.AllWebPartControlItems
                design = Me.ZoneTemplateSimulator.GetWebPartDesign(SimulatedWebPart.WebPartObject.WebPartDesignId)
                If design IsNot Nothing Then
                    If Me.StyleSheet IsNot Nothing Then
                        ' Colors are assigned to the design before GetCssStyles so its color ids
                        ' resolve against this page's style sheet; skipped when StyleSheet is
                        ' Nothing.
                        design.StyleSheetColors = Me.StyleSheet.WebStyleSheetColors
                    End If
                    ' The selector "#WebPart{id} .wp$area$" carries a $area$ token that is passed
                    ' on unresolved to GetCssStyles.
                    Result.AppendLine(design.GetCssStyles("#WebPart" & SimulatedWebPart.WebPartObject.WebPartId.ToString & " .wp$area$", False, Me, SimulatedWebPart, appRoot, relativePath))
                Else
                    Result.AppendLine(WebPartDesign.GetMarginStyles(SimulatedWebPart))
                End If
            Next
            Return Result.ToString
        End Function

        ''' <summary>
        ''' For each web part of the page, and of its master unless the page is a master page, loads
        ''' the part's menu design branch and writes one CSS block per design, the design at index i
        ''' styling menu level i + 1.
        ''' </summary>
        Public Function GetWebMenuDesignCss(ByVal appRoot As String, ByVal relativePath As String, Optional ByVal Published As Boolean = True) As String
            Dim Result As New System.Text.StringBuilder
            Dim WebMenuDesigns As GartaNiaObjectList(Of WebMenuDesign)
            For Each WebPart As WebPart In Me.AllWebParts(Published)
                WebMenuDesigns = WebMenuDesign.LoadBranchById(Me.Provider, WebPart.WebMenuDesignId, False)
                If WebMenuDesigns IsNot Nothing AndAlso WebMenuDesigns.Count > 0 Then
                    For i As Integer = 0 To WebMenuDesigns.Count - 1
                        Dim CssSelector As New System.Text.StringBuilder
                        CssSelector.Append(String.Format("#WebPart{0} .level_{1} $area$", WebPart.WebPartId, i + 1))
                        ' The deepest design also covers the levels below it up to 5. For web part
                        ' 7 with two designs, i = 1 appends levels 2, 3, 4 and 5 after its own
                        ' level_2 selector, so level_2 appears twice; in a branch of more than
                        ' five designs the last one adds no extra levels.
                        If i = WebMenuDesigns.Count - 1 Then
                            For j As Integer = i To 4
                                CssSelector.Append("," & String.Format("#WebPart{0} .level_{1} $area$", WebPart.WebPartId, j + 1))
                            Next
                        End If
                        ' Colors must be set before GetCssStyles; StyleSheet here may be the
                        ' master's when this page has none.
                        WebMenuDesigns(i).StyleSheetColors = Me.StyleSheet.WebStyleSheetColors
                        Result.AppendLine(WebMenuDesigns(i).GetCssStyles(CssSelector.ToString(), False, appRoot, relativePath))
                    Next
                End If
            Next
            Return Result.ToString()
        End Function

        ''' <summary>
        ''' Writes display rules inside a.webmenulink: with a hover item design the normal and hover
        ''' divs swap on hover; without one the hover div stays hidden and the normal div stays
        ''' shown on hover. Nothing gives an empty string.
        ''' </summary>
        Private Function GetWebMenuDesignHoverStyle(webMenuDesign As WebMenuDesign, cssStyleName As String) As String
            If webMenuDesign Is Nothing Then Return String.Empty
            Dim newCssString As New System.Text.StringBuilder()
            If webMenuDesign.UseHoverItemDesign Then
                newCssString.AppendLine(String.Format("{0} a.webmenulink div.wmnormalitem ", cssStyleName))
                newCssString.AppendLine("{ display: block; }")
                newCssString.AppendLine(String.Format("{0} a.webmenulink div.wmhoveritem ", cssStyleName))
                newCssString.AppendLine("{ display: none; }")
                newCssString.AppendLine(String.Format("{0} a.webmenulink:hover div.wmnormalitem ", cssStyleName))
                newCssString.AppendLine("{ display: none; }")
                newCssString.AppendLine(String.Format("{0} a.webmenulink:hover div.wmhoveritem ", cssStyleName))
                newCssString.AppendLine("{ display: block; }")
            Else
                newCssString.AppendLine(String.Format("{0} a.webmenulink div.wmhoveritem ", cssStyleName))
                newCssString.AppendLine("{ display: none; }")
                newCssString.AppendLine(String.Format("{0} a.webmenulink:hover div.wmnormalitem ", cssStyleName))
                newCssString.AppendLine("{ display: block; }")
            End If
            Return newCssString.ToString()
        End Function

        ''' <summary>
        ''' Loads this page's web parts for the published flag and, unless the page is a master
        ''' page, appends its master's; the master is picked by the flag, but its parts are always
        ''' loaded as published.
        ''' </summary>
        Public Function GetAllWebParts(Optional published As Boolean = True) As IEnumerable(Of WebPart)
            Dim webParts As GartaNiaObjectList(Of WebPart) = WebPart.LoadByWebSiteId(Provider, WebSiteId, published)
            Dim master As WebSite = If(published, MasterPage, MasterPageDraft)
            If Type <> WebSiteType.MasterPage AndAlso master IsNot Nothing Then
                webParts.AddRange(WebPart.LoadByWebSiteId(Provider, master.WebSiteId, True))
            End If

            Return webParts
        End Function
#End Region

#Region "Web application methods"
        ''' <summary>
        ''' Weighted brightness 0.3 R + 0.6 G + 0.1 B, from 0 to 255. Any input not six characters
        ''' long after removing # counts as white and gives 255, so "" and "#FFF" are treated as
        ''' light; Nothing throws NullReferenceException at Replace.
        ''' </summary>
        Public Shared Function GetLightness(colorHtml As String) As Integer
            colorHtml = colorHtml.Replace("#", "")
            If Not CheckHtmlColorValue(colorHtml) Then
                colorHtml = "FFFFFF"
            End If
            Dim htmlColor As Color = ColorTranslator.FromHtml("#" & colorHtml)
            Dim red As Integer = htmlColor.R
            Dim green As Integer = htmlColor.G
            Dim blue As Integer = htmlColor.B
            ' System.Convert.ToInt32 rounds to the nearest integer, and halves go to the even number.
            Return System.Convert.ToInt32(0.3 * red + 0.6 * green + 0.1 * blue)
        End Function

        ''' <summary>
        ''' Adds offset to each channel, clamped to 0..255; blank or malformed input gives
        ''' "#000000". "#abc" expands to "aabbcc" (170, 187, 204), and offset 20 gives "#BECFE0".
        ''' </summary>
        Public Shared Function GetLighterDarker(colorHtml As String, offset As Integer) As String
            If String.IsNullOrWhiteSpace(colorHtml) Then Return "#000000"

            Dim hexValue As String = colorHtml.Trim()
            If hexValue.StartsWith("#") Then hexValue = hexValue.Substring(1)
            ' Three-digit shorthand doubles each digit, as CSS does.
            If hexValue.Length = 3 Then
                hexValue = String.Concat(hexValue.Select(Function(c) CStr(c) & CStr(c)))
            End If
            If hexValue.Length <> 6 OrElse Not Regex.IsMatch(hexValue, "^[0-9A-Fa-f]{6}$") Then Return "#000000"

            Dim red As Integer = System.Convert.ToInt32(hexValue.Substring(0, 2), 16)
            Dim green As Integer = System.Convert.ToInt32(hexValue.Substring(2, 2), 16)
            Dim blue As Integer = System.Convert.ToInt32(hexValue.Substring(4, 2), 16)
            red = ClampByte(red + offset)
            green = ClampByte(green + offset)
            blue = ClampByte(blue + offset)
            Return String.Format("#{0:X2}{1:X2}{2:X2}", red, green, blue)
        End Function

        ''' <summary>
        ''' Keeps a channel in the byte range so the X2 format always writes exactly two hex digits.
        ''' </summary>
        Private Shared Function ClampByte(value As Integer) As Integer
            If value < 0 Then
                Return 0
            ElseIf value > 255 Then
                Return 255
            End If
            Return value
        End Function

        Public Shared Function GetLighter(ColorHtml As String) As String
            Return GetLighter(ColorHtml, 20)
        End Function

        ''' <summary>
        ''' Percent maps to a 0..256 scale with CInt rounding, so 20 gives 51. Only the length is
        ''' validated before ColorTranslator.FromHtml.
        ''' </summary>
        Public Shared Function GetLighter(ColorHtml As String, Percent As Integer) As String
            ColorHtml = ColorHtml.Replace("#", "")
            If Not CheckHtmlColorValue(ColorHtml) Then Return "#000000"
            Return GetDiffColor(ColorTranslator.FromHtml("#" & ColorHtml), CInt(Percent * 2.56))
        End Function

        Public Shared Function GetDarker(ColorHtml As String) As String
            Return GetDarker(ColorHtml, 20)
        End Function

        ''' <summary>
        ''' Mirror of GetLighter with the difference negated; #808080 at 20 percent gives #4D4D4D.
        ''' </summary>
        Public Shared Function GetDarker(ColorHtml As String, Percent As Integer) As String
            ColorHtml = ColorHtml.Replace("#", "")
            If Not CheckHtmlColorValue(ColorHtml) Then Return "#000000"
            Return GetDiffColor(ColorTranslator.FromHtml("#" & ColorHtml), -CInt(Percent * 2.56))
        End Function

        ''' <summary>
        ''' Moves each channel in proportion to (channel + 1) / average, so bright channels shift
        ''' more than dark ones. For #808080 and +51: average = (384 + 3) / 3 = 129, each channel
        ''' becomes 128 + 129 * 51 / 129 = 179, giving #B3B3B3. For #FF0000: average 86, red clamps
        ''' to 255 and green and blue become CInt(51 / 86) = 1, giving #FF0101.
        ''' </summary>
        Private Shared Function GetDiffColor(baseColor As Color, diffValue As Integer) As String
            Dim red As Integer = baseColor.R
            Dim green As Integer = baseColor.G
            Dim blue As Integer = baseColor.B
            ' The + 3 keeps average at least 1 even for black, so the divisions below are defined;
            ' black lightened by 51 becomes #333333.
            Dim average As Double = (red + green + blue + 3) / 3
            If average = 0 Then average = 1
            Dim newRed As Integer = ClampByte(CInt(red + (red + 1) * diffValue / average))
            Dim newGreen As Integer = ClampByte(CInt(green + (green + 1) * diffValue / average))
            Dim newBlue As Integer = ClampByte(CInt(blue + (blue + 1) * diffValue / average))
            Return String.Format("#{0:X2}{1:X2}{2:X2}", newRed, newGreen, newBlue)
        End Function

        ''' <summary>
        ''' Checks only the length; the characters are not tested as hex digits.
        ''' </summary>
        Private Shared Function CheckHtmlColorValue(colorHtml As String) As Boolean
            If colorHtml.Length <> 6 Then
                Return False
            End If
            Return True
        End Function

        ''' <summary>
        ''' Clamps to 0..255 in the same way as ClampByte.
        ''' </summary>
        Private Shared Function CheckColorValue(colorValue As Integer) As Integer
            If colorValue > 255 Then
                colorValue = 255
            ElseIf colorValue < 0 Then
                colorValue = 0
            End If

            Return colorValue
        End Function

        ''' <summary>
        ''' Left-pads a one-character hex string with 0, so "A" gives "0A"; longer strings are
        ''' returned unchanged.
        ''' </summary>
        Private Shared Function AddZeroToColor(colorValue As String) As String
            If colorValue.Length < 2 Then Return "0" & colorValue
            Return colorValue
        End Function

        Public Function GetMergedThemePopular() As WebSiteThemePopular
            Return GetMergedThemePopular(Provider, Me, WebSiteTheme)
        End Function

        ''' <summary>
        ''' Builds a new object where each color or font field is the site's value when set and the
        ''' theme's otherwise; strings count as unset when empty and font ids when 0. A page whose
        ''' Popular is Nothing uses a newly created object in its place. A Nothing theme throws
        ''' NullReferenceException at theme.Popular.
        ''' </summary>
        Public Shared Function GetMergedThemePopular(provider As Provider, webSite As WebSite, theme As WebSiteTheme) As WebSiteThemePopular
            Dim mergedPopular As WebSiteThemePopular = WebSiteThemePopular.Create(provider)

            Dim sitePopular As WebSiteThemePopular = If(webSite.Popular, WebSiteThemePopular.Create(provider))
            Dim themePopular As WebSiteThemePopular = theme.Popular

            mergedPopular.BodyText = If(String.IsNullOrEmpty(sitePopular.BodyText), themePopular.BodyText, sitePopular.BodyText)
            mergedPopular.Background = If(String.IsNullOrEmpty(sitePopular.Background), themePopular.Background, sitePopular.Background)
            mergedPopular.Header1 = If(String.IsNullOrEmpty(sitePopular.Header1), themePopular.Header1, sitePopular.Header1)
            mergedPopular.Header2 = If(String.IsNullOrEmpty(sitePopular.Header2), themePopular.Header2, sitePopular.Header2)
            mergedPopular.Header3 = If(String.IsNullOrEmpty(sitePopular.Header3), themePopular.Header3, sitePopular.Header3)
            mergedPopular.Header4 = If(String.IsNullOrEmpty(sitePopular.Header4), themePopular.Header4, sitePopular.Header4)
            mergedPopular.Header5 = If(String.IsNullOrEmpty(sitePopular.Header5), themePopular.Header5, sitePopular.Header5)
            mergedPopular.Header6 = If(String.IsNullOrEmpty(sitePopular.Header6), themePopular.Header6, sitePopular.Header6)
            mergedPopular.WebPart = If(String.IsNullOrEmpty(sitePopular.WebPart), themePopular.WebPart, sitePopular.WebPart)
            mergedPopular.WebPartHeader = If(String.IsNullOrEmpty(sitePopular.WebPartHeader), themePopular.WebPartHeader, sitePopular.WebPartHeader)
            mergedPopular.WebPartRow = If(String.IsNullOrEmpty(sitePopular.WebPartRow), themePopular.WebPartRow, sitePopular.WebPartRow)
            mergedPopular.WebPartEvenRow = If(String.IsNullOrEmpty(sitePopular.WebPartEvenRow), themePopular.WebPartEvenRow, sitePopular.WebPartEvenRow)
            mergedPopular.Hyperlink = If(String.IsNullOrEmpty(sitePopular.Hyperlink), themePopular.Hyperlink, sitePopular.Hyperlink)
            mergedPopular.HyperlinkFollowed = If(String.IsNullOrEmpty(sitePopular.HyperlinkFollowed), themePopular.HyperlinkFollowed, sitePopular.HyperlinkFollowed)
            mergedPopular.FontBody = If(sitePopular.FontBody = 0, themePopular.FontBody, sitePopular.FontBody)
            mergedPopular.FontHeading = If(sitePopular.FontHeading = 0, themePopular.FontHeading, sitePopular.FontHeading)
            Return mergedPopular
        End Function

        ''' <summary>
        ''' Returns False when the lower-cased alias equals a reserved entry and True otherwise:
        ''' "Login" gives False, "home" gives True. Nothing throws at ToLower.
        ''' </summary>
        Public Shared Function CheckAliasInBlackList(ByVal aliasStr As String) As Boolean
            For Each str As String In AliasIgnoreList
                If str = aliasStr.ToLower() Then
                    Return False
                End If
            Next
            Return True
        End Function

        ''' <summary>
        ''' Applies CheckAliasRegex; Nothing makes Regex.IsMatch throw ArgumentNullException.
        ''' </summary>
        Public Shared Function CheckAliasCharacters(ByVal aliasString As String) As Boolean
            Return CheckAliasRegex.IsMatch(aliasString)
        End Function

        ''' <summary>
        ''' Returns String.Empty for Nothing or empty input. The result can still be empty, for
        ''' example "!!!" gives "", which CheckAliasCharacters then rejects.
        ''' </summary>
        Public Shared Function RemoveIllegalAliasCharacters(ByVal aliasString As String) As String
            If String.IsNullOrEmpty(aliasString) Then Return String.Empty
            ' ToCharArray copies the characters first, so shrinking aliasString inside the loop
            ' does not disturb the iteration; "Hi there!" becomes "Hithere".
            For Each c As Char In aliasString.ToCharArray()
                ' Each character is tested alone against the set of allowed alias characters:
                ' letters, digits, hyphens and underscores. Replace removes every occurrence of a
                ' rejected character at once, so repeated characters need no extra pass.
                If Not Regex.IsMatch(c, "^[a-zA-Z0-9\-_]$") Then
                    aliasString = aliasString.Replace(c, "")
                End If
            Next
            Return aliasString
        End Function

        Public Shared Function CreateProjectSpaceFromTemplate(ByVal provider As Provider, fileId As Integer, ByVal templateId As Integer, title As String, url As String) As Integer
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return provider.WebSite.CreateProjectSpaceFromTemplate(fileId, templateId, title, url)
        End Function

#End Region

#Region "Get values from ENUM by attributes"

        ''' <summary>
        ''' Returns one string per enum value in System.Enum.GetValues order, using the Description
        ''' attribute text when present and the member name otherwise. The CSS generators index this
        ''' list by an item value such as FontWeight, which picks the matching entry only when the
        ''' enum values run 0, 1, 2 without gaps; an index past the end throws
        ''' ArgumentOutOfRangeException.
        ''' </summary>
        Public Shared Function GetDescriptionAttributeOrValueFromEnum(ByVal enumType As Type) As List(Of String)
            Dim TmpList As New List(Of String)
            Dim aryNames() As String = System.Enum.GetNames(enumType)
            Dim aryValues As Array = System.Enum.GetValues(enumType)
            For indx As Integer = 0 To aryValues.Length - 1
                Dim DescAttr As DescriptionAttribute = CType(Attribute.GetCustomAttribute(enumType.GetField(aryValues.GetValue(indx).ToString), GetType(DescriptionAttribute)), DescriptionAttribute)
                If Not DescAttr Is Nothing Then
                    Dim CustomDescr As String = DescAttr.Description
                Else
                    Dim strRes As String = aryValues.GetValue(indx).ToString()
                End If
                TmpList.Add(If(DescAttr Is Nothing, aryValues.GetValue(indx).ToString(), DescAttr.Description))
            Next
            Return TmpList
        End Function

#End Region

#Region "Generate Web CSS code"

        ''' <summary>
        ''' Writes text declarations for line height, shadow, size, family, style, decoration,
        ''' weight and color without a selector; callers wrap them in a block.
        ''' </summary>
        Public Shared Function GenerateTextCssStyles(webStyleSheetItem As WebStyleSheetItem, colors As GartaNiaObjectList(Of WebStyleSheetColor)) As String
            Dim result As New System.Text.StringBuilder("")
            ' Without CustomLineHeight the line height is reset to normal; with it, LineHeight is
            ' a percentage written as a factor in the invariant culture so the decimal separator
            ' is a point: 150 gives "line-height: 1.5;". A custom height of 0 writes nothing.
            If Not webStyleSheetItem.CustomLineHeight Then
                result.AppendLine(String.Format(System.Globalization.CultureInfo.InvariantCulture, "line-height: normal;"))
            ElseIf webStyleSheetItem.LineHeight <> 0 Then
                result.AppendLine(String.Format(System.Globalization.CultureInfo.InvariantCulture, "line-height: {0};", (webStyleSheetItem.LineHeight / 100)))
            End If
            ' The text shadow is always written, even when its offsets and blur are 0.
            result.AppendLine(String.Format("text-shadow: {0}px {1}px {2}px {3};",
                                            webStyleSheetItem.TextShadowHShadow,
                                            webStyleSheetItem.TextShadowVShadow,
                                            webStyleSheetItem.TextShadowBlur,
                                            WebStyleSheetColor.GetColorValueByItsIdAndVariant(webStyleSheetItem.TextShadowColorId, webStyleSheetItem.TextShadowColorVariant, colors)
                                            ))
            ' Font size and family are written only when set, so otherwise the inherited values
            ' apply.
            If webStyleSheetItem.FontSize > 0 Then
                result.AppendLine(String.Format("font-size: {0}px;", webStyleSheetItem.FontSize))
            End If
            If webStyleSheetItem.FontFamily IsNot Nothing Then
                result.AppendLine(String.Format("font-family: {0};",
                                            webStyleSheetItem.FontFamily.FontFamily
                                            ))
            End If
            result.AppendLine(String.Format("font-style: {0};",
                                            If(webStyleSheetItem.Italic, "italic", "normal")
                                            ))
            result.AppendLine(String.Format("text-decoration: {0};",
                                            If(webStyleSheetItem.Underline, "underline", "none")
                                            ))
            result.AppendLine(String.Format("font-weight: {0};",
                                            GetDescriptionAttributeOrValueFromEnum(GetType(WebStyleSheetItemFontWeightType))(webStyleSheetItem.FontWeight)
                                            ))

            Dim colorValue As String = WebStyleSheetColor.GetColorValueByItsIdAndVariant(webStyleSheetItem.WebColorTypeId, webStyleSheetItem.WebColorVariant, colors)
            ' Color is omitted when the resolved value is transparent in any letter case, leaving
            ' the inherited color.
            If colorValue.ToLower() <> "transparent" Then
                result.AppendLine(String.Format("color: {0};", colorValue))
            End If
            Return result.ToString()
        End Function

        ''' <summary>
        ''' Writes style, decoration, weight and color from the Hover properties; line height,
        ''' shadow, size and family are left to the base link rule.
        ''' </summary>
        Public Shared Function GenerateHoverLinkCssStyles(webStyleSheetItem As WebStyleSheetItem, colors As GartaNiaObjectList(Of WebStyleSheetColor)) As String
            Dim result As New System.Text.StringBuilder("")
            result.AppendLine(String.Format("font-style: {0};",
                                            If(webStyleSheetItem.HoverItalic, "italic", "normal")
                                            ))
            result.AppendLine(String.Format("text-decoration: {0};",
                                            If(webStyleSheetItem.HoverUnderline, "underline", "none")
                                            ))
            result.AppendLine(String.Format("font-weight: {0};",
                                            GetDescriptionAttributeOrValueFromEnum(GetType(WebStyleSheetItemFontWeightType))(webStyleSheetItem.HoverFontWeight)
                                            ))

            Dim colorValue As String = WebStyleSheetColor.GetColorValueByItsIdAndVariant(webStyleSheetItem.HoverWebColorTypeId, webStyleSheetItem.HoverWebColorVariant, colors)
            If colorValue.ToLower() <> "transparent" Then
                result.AppendLine(String.Format("color: {0};", colorValue))
            End If
            Return result.ToString()
        End Function

        ''' <summary>
        ''' Visited counterpart of GenerateHoverLinkCssStyles, read from the Visited properties.
        ''' </summary>
        Public Shared Function GenerateVisitedLinkCssStyles(webStyleSheetItem As WebStyleSheetItem, colors As GartaNiaObjectList(Of WebStyleSheetColor)) As String
            Dim result As New System.Text.StringBuilder("")
            result.AppendLine(String.Format("font-style: {0};",
                                            If(webStyleSheetItem.VisitedItalic, "italic", "normal")
                                            ))
            result.AppendLine(String.Format("text-decoration: {0};",
                                            If(webStyleSheetItem.VisitedUnderline, "underline", "none")
                                            ))
            result.AppendLine(String.Format("font-weight: {0};",
                                            GetDescriptionAttributeOrValueFromEnum(GetType(WebStyleSheetItemFontWeightType))(webStyleSheetItem.VisitedFontWeight)
                                            ))
            Dim colorValue As String = WebStyleSheetColor.GetColorValueByItsIdAndVariant(webStyleSheetItem.VisitedWebColorTypeId, webStyleSheetItem.VisitedWebColorVariant, colors)
            If colorValue.ToLower() <> "transparent" Then
                result.AppendLine(String.Format("color: {0};", colorValue))
            End If

            Return result.ToString()
        End Function

        ''' <summary>
        ''' Opens a block for the selector, optionally adds the text declarations, then the first
        ''' area design's background color, shadow and box properties. The item needs at least one
        ''' WebPartAreaDesign or the index throws.
        ''' </summary>
        Public Shared Function GenerateHeadingCssStyles(headingSelector As String, webStyleSheetItem As WebStyleSheetItem, includeTextPreview As Boolean, colors As GartaNiaObjectList(Of WebStyleSheetColor), appRoot As String, relativePath As String) As String
            Dim result As New System.Text.StringBuilder("")
            Dim areaDesign As WebPartAreaDesign = webStyleSheetItem.WebPartAreaDesigns(0)

            result.AppendLine(String.Format("{0} {{ ", headingSelector))
            If includeTextPreview Then result.AppendLine(GenerateTextCssStyles(webStyleSheetItem, colors))

            Dim bgColorValue As String = WebStyleSheetColor.GetColorValueByItsIdAndVariant(areaDesign.BackgroundColorTypeId, areaDesign.BackgroundColorVariant, colors)
            If bgColorValue <> "transparent" Then
                result.AppendLine(String.Format("background-color: {0};", bgColorValue))
            End If

            If areaDesign.DropShadow Then
                Dim inset As String = If(areaDesign.ShadowInset, " inset", "")
                ' Horizontal 2, Vertical 3, Blur 4, Spread 0, a shadow color resolving to #000000
                ' and ShadowInset set give "box-shadow: 2px 3px 4px 0px #000000 inset;".
                result.AppendLine(String.Format("box-shadow: {0}px {1}px {2}px {3}px {4}{5};",
                                  areaDesign.Horizontal,
                                  areaDesign.Vertical,
                                  areaDesign.Blur,
                                  areaDesign.Spread,
                                  WebStyleSheetColor.GetColorValueByItsIdAndVariant(areaDesign.ShadowColorTypeId, areaDesign.ShadowColorVariant, colors),
                                  inset))
            End If

            result.AppendLine(GenerateBoxPropertiesCssStyles(areaDesign, colors, appRoot, relativePath))
            result.AppendLine(" }")
            Return result.ToString()
        End Function

        ''' <summary>
        ''' Wraps the Body item's text declarations in one block; GenerateWebMenuItemStyles reuses
        ''' it for the menu link selectors.
        ''' </summary>
        Public Shared Function GenerateBodyCssStyles(bodySelector As String, webStyleSheetItem As WebStyleSheetItem, colors As GartaNiaObjectList(Of WebStyleSheetColor)) As String
            Dim result As New System.Text.StringBuilder("")
            result.AppendLine(String.Format("{0} {{ ", bodySelector))
            result.AppendLine(GenerateTextCssStyles(webStyleSheetItem, colors))
            result.AppendLine(" }")

            Return result.ToString()
        End Function

        ''' <summary>
        ''' Images get only box properties from the item's first area design, with no text rules.
        ''' </summary>
        Public Shared Function GenerateImgCssStyles(imgSelector As String, webStyleSheetItem As WebStyleSheetItem, colors As GartaNiaObjectList(Of WebStyleSheetColor), appRoot As String, relativePath As String) As String
            Dim result As New System.Text.StringBuilder("")
            Dim areaDesign As WebPartAreaDesign = webStyleSheetItem.WebPartAreaDesigns(0)

            result.AppendLine(String.Format("{0} {{ ", imgSelector))
            result.AppendLine(GenerateBoxPropertiesCssStyles(areaDesign, colors, appRoot, relativePath))
            result.AppendLine(" }")

            Return result.ToString()
        End Function

        ''' <summary>
        ''' Writes a block with border spacing, collapse and alignment, then a second block for the
        ''' same selector from GenerateHeadingCssStyles without text, which adds background, shadow
        ''' and box rules.
        ''' </summary>
        Public Shared Function GenerateTableCssStyles(tableSelector As String, webStyleSheetItem As WebStyleSheetItem, colors As GartaNiaObjectList(Of WebStyleSheetColor), appRoot As String, relativePath As String) As String
            Dim result As New System.Text.StringBuilder("")

            result.AppendLine(String.Format("{0} {{ ", tableSelector))
            result.AppendLine(String.Format("border-spacing: {0}px {1}px;", webStyleSheetItem.HorizontalBorderSpacing, webStyleSheetItem.VerticalBorderSpacing))

            ' border-collapse is skipped when the description reads none in any case, since none
            ' is not a border-collapse value in CSS.
            Dim borderCollapse As String = GetDescriptionAttributeOrValueFromEnum(GetType(WebStyleSheetItemBorderCollapseType))(webStyleSheetItem.BorderCollapse)
            If borderCollapse.ToLower() <> "none" Then
                result.AppendLine(String.Format("border-collapse: {0};", borderCollapse))
            End If

            result.AppendLine(String.Format("text-align: {0};", GetDescriptionAttributeOrValueFromEnum(GetType(WebStyleSheetItemTextAlignType))(webStyleSheetItem.TextAlign)))
            result.AppendLine(" }")
            result.AppendLine(GenerateHeadingCssStyles(tableSelector, webStyleSheetItem, False, colors, appRoot, relativePath))

            Return result.ToString()
        End Function

        ''' <summary>
        ''' Three blocks: the selector itself, then :hover, then :visited, each built from its own
        ''' set of item properties.
        ''' </summary>
        Public Shared Function GenerateLinkCssStyles(linkSelector As String, webStyleSheetItem As WebStyleSheetItem, colors As GartaNiaObjectList(Of WebStyleSheetColor)) As String
            Dim result As New System.Text.StringBuilder("")

            result.AppendLine(String.Format("{0} {{ ", linkSelector))
            result.AppendLine(GenerateTextCssStyles(webStyleSheetItem, colors))
            result.AppendLine(" }")
            result.AppendLine(String.Format("{0}:hover {{ ", linkSelector))
            result.AppendLine(GenerateHoverLinkCssStyles(webStyleSheetItem, colors))
            result.AppendLine(" }")
            result.AppendLine(String.Format("{0}:visited {{ ", linkSelector))
            result.AppendLine(GenerateVisitedLinkCssStyles(webStyleSheetItem, colors))
            result.AppendLine(" }")

            Return result.ToString()
        End Function

        ''' <summary>
        ''' Only the top margin is styled: a TopMargin of 0 returns an empty string, 12 gives
        ''' "margin-top: 12px;" in a p block, and negative values are still written.
        ''' </summary>
        Public Shared Function GenerateParagraphCssStyles(paragraphSelector As String, webStyleSheetItem As WebStyleSheetItem, colors As GartaNiaObjectList(Of WebStyleSheetColor)) As String
            Dim result As New System.Text.StringBuilder("")

            If webStyleSheetItem.TopMargin = 0 Then Return String.Empty
            result.AppendLine(String.Format("{0} {{ ", paragraphSelector))
            result.AppendLine(String.Format("margin-top: {0}px;", webStyleSheetItem.TopMargin))
            result.AppendLine(" }")

            Return result.ToString()
        End Function

        ''' <summary>
        ''' Needs two area designs: index 0 styles the list element, index 1 its li children.
        ''' </summary>
        Public Shared Function GenerateListCssStyles(listSelector As String, webStyleSheetItem As WebStyleSheetItem, colors As GartaNiaObjectList(Of WebStyleSheetColor), appRoot As String, relativePath As String) As String
            Dim areaDesignUlOl As WebPartAreaDesign = webStyleSheetItem.WebPartAreaDesigns(0)
            Dim areaDesignLi As WebPartAreaDesign = webStyleSheetItem.WebPartAreaDesigns(1)
            Dim result As New System.Text.StringBuilder("")

            result.AppendLine(String.Format("{0} {{ ", listSelector))

            result.AppendLine(String.Format("list-style-type: {0};", GetDescriptionAttributeOrValueFromEnum(GetType(WebStyleSheetItemListStyleType))(webStyleSheetItem.ListStyleType)))
            If webStyleSheetItem.ListStyleImageWebFile IsNot Nothing Then
                result.AppendLine(String.Format("list-style-image: url({0});", webStyleSheetItem.ListStyleImageWebFile.GetVirtualPath(relativePath)))
            End If
            result.AppendLine(GenerateTextCssStyles(webStyleSheetItem, colors))
            result.AppendLine(GenerateBoxPropertiesCssStyles(areaDesignUlOl, colors, appRoot, relativePath))

            result.AppendLine(" }")
            ' Puts " li" after each comma-separated part, so ".list_use_stylesheet ul,
            ' ul.list_use_stylesheet" becomes ".list_use_stylesheet ul li, ul.list_use_stylesheet
            ' li".
            result.AppendLine(String.Format("{0} li {{ ", String.Join(" li,", listSelector.Split(","c))))
            result.AppendLine(GenerateBoxPropertiesCssStyles(areaDesignLi, colors, appRoot, relativePath))
            result.AppendLine(" }")

            Return result.ToString()
        End Function

        ''' <summary>
        ''' Turns one WebPartAreaDesign into box declarations; each group is written only when a
        ''' value in it is set, so a design with zero sizes, no shadow, no gradient, no images and a
        ''' transparent background yields an empty string.
        ''' </summary>
        Public Shared Function GenerateBoxPropertiesCssStyles(webpartAreaDesign As WebPartAreaDesign, colors As GartaNiaObjectList(Of WebStyleSheetColor), appRoot As String, relativePath As String) As String
            Dim cssStyle As New System.Text.StringBuilder("")
            ' Margins use the four-value shorthand once any side is positive, so the other sides
            ' are written as zero: top 5 alone gives "margin:5px 0px 0px 0px;".
            If webpartAreaDesign.TopSideDesign.Margin > 0 OrElse webpartAreaDesign.RightSideDesign.Margin > 0 OrElse webpartAreaDesign.BottomSideDesign.Margin > 0 OrElse webpartAreaDesign.LeftSideDesign.Margin > 0 Then
                cssStyle.AppendLine(String.Format("margin:{0}px {1}px {2}px {3}px;",
                webpartAreaDesign.TopSideDesign.Margin,
                webpartAreaDesign.RightSideDesign.Margin,
                webpartAreaDesign.BottomSideDesign.Margin,
                webpartAreaDesign.LeftSideDesign.Margin))
            End If

            If webpartAreaDesign.TopSideDesign.Padding > 0 OrElse webpartAreaDesign.RightSideDesign.Padding > 0 OrElse webpartAreaDesign.BottomSideDesign.Padding > 0 OrElse webpartAreaDesign.LeftSideDesign.Padding > 0 Then
                cssStyle.AppendLine(String.Format("padding:{0}px {1}px {2}px {3}px;",
                webpartAreaDesign.TopSideDesign.Padding,
                webpartAreaDesign.RightSideDesign.Padding,
                webpartAreaDesign.BottomSideDesign.Padding,
                webpartAreaDesign.LeftSideDesign.Padding))
            End If

            ' Each border side is written on its own when its size is positive, using the style
            ' enum's name as the CSS keyword and the resolved color.
            If webpartAreaDesign.TopSideDesign.BorderSize > 0 Then
                cssStyle.AppendLine(String.Format("border-top:{0}px {1} {2};",
                webpartAreaDesign.TopSideDesign.BorderSize,
                webpartAreaDesign.TopSideDesign.BorderStyle.ToString(),
                WebStyleSheetColor.GetColorValueByItsIdAndVariant(webpartAreaDesign.TopSideDesign.BorderColorTypeId, webpartAreaDesign.TopSideDesign.BorderColorVariant, colors)))
            End If
            If webpartAreaDesign.RightSideDesign.BorderSize > 0 Then
                cssStyle.AppendLine(String.Format("border-right:{0}px {1} {2};",
                webpartAreaDesign.RightSideDesign.BorderSize,
                webpartAreaDesign.RightSideDesign.BorderStyle.ToString(),
                WebStyleSheetColor.GetColorValueByItsIdAndVariant(webpartAreaDesign.RightSideDesign.BorderColorTypeId, webpartAreaDesign.RightSideDesign.BorderColorVariant, colors)))
            End If
            If webpartAreaDesign.BottomSideDesign.BorderSize > 0 Then
                cssStyle.AppendLine(String.Format("border-bottom:{0}px {1} {2};",
                webpartAreaDesign.BottomSideDesign.BorderSize,
                webpartAreaDesign.BottomSideDesign.BorderStyle.ToString(),
                WebStyleSheetColor.GetColorValueByItsIdAndVariant(webpartAreaDesign.BottomSideDesign.BorderColorTypeId, webpartAreaDesign.BottomSideDesign.BorderColorVariant, colors)))
            End If
            If webpartAreaDesign.LeftSideDesign.BorderSize > 0 Then
                cssStyle.AppendLine(String.Format("border-left:{0}px {1} {2};",
                webpartAreaDesign.LeftSideDesign.BorderSize,
                webpartAreaDesign.LeftSideDesign.BorderStyle.ToString(),
                WebStyleSheetColor.GetColorValueByItsIdAndVariant(webpartAreaDesign.LeftSideDesign.BorderColorTypeId, webpartAreaDesign.LeftSideDesign.BorderColorVariant, colors)))
            End If

            ' A vertical radius of 0 falls back to the horizontal one, giving circular corners:
            ' top horizontal 5 with the other corners 0 gives "border-radius:5px 0px 0px 0px / 5px
            ' 0px 0px 0px;".
            Dim verticalCornerTop As Integer = If(webpartAreaDesign.TopSideDesign.VerticalCorner = 0, webpartAreaDesign.TopSideDesign.HorizontalCorner, webpartAreaDesign.TopSideDesign.VerticalCorner)
            Dim verticalCornerRight As Integer = If(webpartAreaDesign.RightSideDesign.VerticalCorner = 0, webpartAreaDesign.RightSideDesign.HorizontalCorner, webpartAreaDesign.RightSideDesign.VerticalCorner)
            Dim verticalCornerBottom As Integer = If(webpartAreaDesign.BottomSideDesign.VerticalCorner = 0, webpartAreaDesign.BottomSideDesign.HorizontalCorner, webpartAreaDesign.BottomSideDesign.VerticalCorner)
            Dim verticalCornerLeft As Integer = If(webpartAreaDesign.LeftSideDesign.VerticalCorner = 0, webpartAreaDesign.LeftSideDesign.HorizontalCorner, webpartAreaDesign.LeftSideDesign.VerticalCorner)
            If verticalCornerTop > 0 OrElse verticalCornerRight > 0 OrElse verticalCornerBottom > 0 OrElse verticalCornerLeft > 0 Then
                cssStyle.AppendLine(String.Format("border-radius:{0}px {1}px {2}px {3}px / {4}px {5}px {6}px {7}px;",
                          webpartAreaDesign.TopSideDesign.HorizontalCorner,
                          webpartAreaDesign.RightSideDesign.HorizontalCorner,
                          webpartAreaDesign.BottomSideDesign.HorizontalCorner,
                          webpartAreaDesign.LeftSideDesign.HorizontalCorner,
                          verticalCornerTop,
                          verticalCornerRight,
                          verticalCornerBottom,
                          verticalCornerLeft))
            End If

            If webpartAreaDesign.DropShadow Then
                Dim inset As String = If(webpartAreaDesign.ShadowInset, " inset", "")
                cssStyle.AppendLine(String.Format("box-shadow:{0}px {1}px {2}px {3}px {4}{5};",
                webpartAreaDesign.Horizontal,
                webpartAreaDesign.Vertical,
                webpartAreaDesign.Blur,
                webpartAreaDesign.Spread,
                WebStyleSheetColor.GetColorValueByItsIdAndVariant(webpartAreaDesign.ShadowColorTypeId, webpartAreaDesign.ShadowColorVariant, colors),
                inset))
            End If

            ' The gradient is drawn through an image URL only when the area has no background
            ' images; with images, the gradient is skipped and only the image snippet below is
            ' written.
            If webpartAreaDesign.UseGradientBackground Then
                If webpartAreaDesign.BackgroundImages.Count = 0 Then
                    ' The height covers the area plus vertical padding: MinHeight 0, treated as 1,
                    ' with paddings 10 and 10 gives 21. The end color shows wherever the repeated
                    ' image does not.
                    Dim heightGradient As Integer = If(webpartAreaDesign.MinHeight < 1, 1, webpartAreaDesign.MinHeight)
                    heightGradient += webpartAreaDesign.TopSideDesign.Padding + webpartAreaDesign.BottomSideDesign.Padding
                    cssStyle.AppendLine(String.Format("background: {0} url('{1}') repeat-x top;", WebStyleSheetColor.GetColorValueByItsIdAndVariant(webpartAreaDesign.BackgroundEndColorTypeId, webpartAreaDesign.BackgroundEndColorVariant, colors), relativePath & "/Pages/GetVerticalGradientImage.aspx?height=" & heightGradient.ToString & "&color1=" & WebStyleSheetColor.GetColorValueByItsIdAndVariantHex(webpartAreaDesign.BackgroundColorTypeId, webpartAreaDesign.BackgroundColorVariant, colors) & "&color2=" & WebStyleSheetColor.GetColorValueByItsIdAndVariantHex(webpartAreaDesign.BackgroundEndColorTypeId, webpartAreaDesign.BackgroundEndColorVariant, colors)))
                End If
            Else
                ' The background shorthand resets background-image, so the image snippet has to
                ' come after it, as it does below.
                Dim bgColorValue As String = WebStyleSheetColor.GetColorValueByItsIdAndVariant(webpartAreaDesign.BackgroundColorTypeId, webpartAreaDesign.BackgroundColorVariant, colors)
                If bgColorValue <> "transparent" Then
                    cssStyle.AppendLine(String.Format("background: {0};", bgColorValue))
                End If
            End If

            If webpartAreaDesign.BackgroundImages.Count > 0 Then
                cssStyle.AppendLine(GetBackgroundCssSnippet(webpartAreaDesign.BackgroundImages.ToArray(), appRoot, relativePath))
            End If

            ' Minimum and maximum heights are written only when positive.
            If webpartAreaDesign.MinHeight > 0 Then
                cssStyle.AppendLine(String.Format("min-height: {0}px;", webpartAreaDesign.MinHeight))
            End If
            If webpartAreaDesign.MaxHeight > 0 Then
                cssStyle.AppendLine(String.Format("max-height: {0}px;", webpartAreaDesign.MaxHeight))
            End If

            Return cssStyle.ToString()
        End Function

        ''' <summary>
        ''' Returns an empty string when the item has neither a usable color nor images; otherwise a
        ''' block with the color, if any, and the image snippet, which is empty when no image has a
        ''' WebFile.
        ''' </summary>
        Public Shared Function GenerateBackgroundImagesCssStyles(selector As String, webStyleSheetItem As WebStyleSheetItem, colors As GartaNiaObjectList(Of WebStyleSheetColor), appRoot As String, relativePath As String) As String
            Dim result As New System.Text.StringBuilder("")

            Dim bgColorValue As String = WebStyleSheetColor.GetColorValueByItsIdAndVariant(webStyleSheetItem.WebColorTypeId, webStyleSheetItem.WebColorVariant, colors)
            If String.IsNullOrEmpty(bgColorValue) OrElse bgColorValue = "transparent" Then
                If webStyleSheetItem.BackgroundImages.Count < 1 Then
                    Return String.Empty
                End If
            End If

            result.AppendLine(String.Format("{0} {{ ", selector))

            If Not String.IsNullOrEmpty(bgColorValue) AndAlso bgColorValue <> "transparent" Then
                result.AppendLine(String.Format("background-color: {0};", bgColorValue))
            End If
            result.AppendLine(GetBackgroundCssSnippet(webStyleSheetItem.BackgroundImages.ToArray(), appRoot, relativePath))

            result.AppendLine(" }")
            Return result.ToString()
        End Function

        Private Shared Function GenerateCss(appRoot As String, relativePath As String, webSite As WebSite, Optional published As Boolean = True) As String
            If webSite.StyleSheet Is Nothing Then Return ""

            Dim sb As New System.Text.StringBuilder("")

            sb.AppendLine(GetStyleSheetCssStyles(appRoot, relativePath, webSite.StyleSheet))
            sb.AppendLine(GenerateWebMenuItemStyles(webSite.StyleSheet))

            ' Only the style sheet part is scanned for @import; the web part, menu and color CSS
            ' appended afterwards is added as it is.
            Dim cssBaseImportRules As New System.Text.StringBuilder("")
            For Each cssBaseImportMatch As Match In MatchCssImportRule.Matches(sb.ToString)
                cssBaseImportRules.AppendLine(cssBaseImportMatch.Value)
            Next
            Dim cssBaseImportRemove As String = MatchCssImportRule.Replace(sb.ToString, "")
            Return cssBaseImportRules.ToString() & vbCrLf & GetMasterPageCSS() & vbCrLf & cssBaseImportRemove.ToString() + webSite.GetWebPartDesignCss(appRoot, relativePath, published) + webSite.GetWebMenuDesignCss(appRoot, relativePath, published) + GetStyleSheetColorStyles(webSite.StyleSheet)
        End Function

        ''' <summary>
        ''' Removes the underline from menu links and gives each link state and the active and
        ''' disabled preview classes the Body item's text styles, so menu text follows body text.
        ''' </summary>
        Private Shared Function GenerateWebMenuItemStyles(styleSheet As WebStyleSheet) As String
            Dim sb As New System.Text.StringBuilder("")
            Dim bodyItem = (From item In styleSheet.WebStyleSheetItems Where item.Type = WebStyleSheetItemType.Body).First
            sb.AppendLine("a.webmenulink { text-decoration: none; }")
            sb.AppendLine(GenerateBodyCssStyles("a.webmenulink, a.webmenulink:visited, a.webmenulink:hover, .design_wmactiveitem_preview, .design_wmdisableditem_preview", (From item In styleSheet.WebStyleSheetItems Where item.Type = WebStyleSheetItemType.Body).First, styleSheet.WebStyleSheetColors))
            Return sb.ToString()
        End Function

        ''' <summary>
        ''' GetLightness gives 187 for this value; text at or above it counts as light.
        ''' </summary>
        Private Shared ReadOnly TextLightnessLimit As String = "#BBBBBB"
        ''' <summary>
        ''' Body background written by GetStylesForLightText when light text is found.
        ''' </summary>
        Private Shared ReadOnly DarkBackgroundColorForLightText As String = "#444444"
        Private Shared MatchCssImportRule As New Regex("(@import[^;]*;)", RegexOptions.Compiled)

#End Region

        ''' <summary>
        ''' Returns DisplayName, which also writes empty strings into Url and Title when they are
        ''' Nothing.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return Me.DisplayName
        End Function

    End Class


End Namespace

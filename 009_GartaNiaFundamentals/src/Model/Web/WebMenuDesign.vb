' Models one level of a web menu's visual design and the operations that move it around: the
' styled areas (container, normal, hover, active, disabled, first and last item) held in
' WebPartAreaDesigns, the item HTML templates, storage through the provider, draft copies, XML
' export and import, and CSS generation. The levels of one menu are rows linked by ParentId, and
' most multi-level operations load them with LoadBranchById and walk the list in order, re-linking
' each level to the one saved just before it. Export rewrites file and colour ids inside the
' templates into GUIDs and bundles the referenced files and colour types. Import saves those
' first, then maps the GUIDs back to local ids before it saves the menu levels. Saving always goes
' menu row first, then areas, then sides and images, because each child takes its parent's newly
' assigned id.
#Region "Imports"

Imports System.IO
Imports System.Reflection
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Xml
Imports Newtonsoft.Json
Imports StringHelperFunctions
Imports GartaNia.Fundamentals.Enums

#End Region

Namespace Model.Web

    ''' <summary>
    ''' A design is bound to the Provider given at construction, and instance methods pass that
    ''' Provider on to the static loaders and savers of the related model types.
    ''' </summary>
    Public Class WebMenuDesign
        Inherits GartaNiaObject
#Region "Constructors"

        ''' <summary>
        ''' Declared Friend, so code outside the assembly goes through Create, which rejects a null
        ''' provider before any object is built.
        ''' </summary>
        Friend Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub

        Public Shared Function Create(ByVal provider As Provider) As WebMenuDesign
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return New WebMenuDesign(provider)
        End Function

#End Region

#Region "Constants"

        ''' <summary>
        ''' Written as the version attribute of a standalone export root. ImportFromXml accepts
        ''' version 1 without a message and reports any other number as the wrong format, including
        ''' a missing attribute, which is read as 0.
        ''' </summary>
        Private Const WebMenuDesignVersion As Integer = 1

#End Region

#Region "Properties"

        ''' <summary>
        ''' 0 means not stored yet: LoadById and LoadBranchById return early on 0, the instance Save
        ''' assigns the id the provider returns, and the instance Delete resets it to 0.
        ''' </summary>
        Private _WebMenuDesignId As Integer

        Public Property WebMenuDesignId() As Integer
            Get
                Return _WebMenuDesignId
            End Get
            Set(ByVal value As Integer)
                _WebMenuDesignId = value
            End Set
        End Property

        Public Const NameMaxLength As Integer = 50
        Private _Name As String

        ''' <summary>
        ''' On import the top level takes the name passed by the caller instead of the one in the
        ''' file, while sub-levels keep their own name attribute.
        ''' </summary>
        Public Property Name() As String
            Get
                Return _Name
            End Get
            Set(ByVal value As String)
                _Name = value
            End Set
        End Property

        ''' <summary>
        ''' Vertical or Horizontal selects the float rules and the side-specific rules in the CSS
        ''' generator. Any other value makes the first/last item branch throw.
        ''' </summary>
        Private _WebMenuType As WebMenuType

        Public Property WebMenuType() As WebMenuType
            Get
                Return _WebMenuType
            End Get
            Set(ByVal value As WebMenuType)
                _WebMenuType = value
            End Set
        End Property

        ''' <summary>
        ''' Each item template is HTML that may hold img sources under ~/fs/ and classes of the form
        ''' Color{id}_{n}_fore or _back. Export and import rewrite those references between ids and
        ''' GUIDs. The default template holds only the [WebMenu_Item_Name] token.
        ''' </summary>
        Private _NormalItemTemplate As String = "[WebMenu_Item_Name]"

        Public Property NormalItemTemplate() As String
            Get
                Return _NormalItemTemplate
            End Get
            Set(ByVal value As String)
                _NormalItemTemplate = value
            End Set
        End Property

        ''' <summary>
        ''' When False, SaveChildren deletes the stored HoverItem area on save. When True, import
        ''' adds a default HoverItem area if the file has none.
        ''' </summary>
        Private _UseHoverItemDesign As Boolean

        Public Property UseHoverItemDesign() As Boolean
            Get
                Return _UseHoverItemDesign
            End Get
            Set(ByVal value As Boolean)
                _UseHoverItemDesign = value
            End Set
        End Property

        Private _HoverItemTemplate As String = "[WebMenu_Item_Name]"

        Public Property HoverItemTemplate() As String
            Get
                Return _HoverItemTemplate
            End Get
            Set(ByVal value As String)
                _HoverItemTemplate = value
            End Set
        End Property

        ''' <summary>
        ''' When False, SaveChildren deletes the stored ActiveItem area on save. When True, import
        ''' adds a default ActiveItem area if the file lacks one.
        ''' </summary>
        Private _UseActiveItemDesign As Boolean

        Public Property UseActiveItemDesign() As Boolean
            Get
                Return _UseActiveItemDesign
            End Get
            Set(ByVal value As Boolean)
                _UseActiveItemDesign = value
            End Set
        End Property

        Private _ActiveItemTemplate As String = "[WebMenu_Item_Name]"

        Public Property ActiveItemTemplate() As String
            Get
                Return _ActiveItemTemplate
            End Get
            Set(ByVal value As String)
                _ActiveItemTemplate = value
            End Set
        End Property

        ''' <summary>
        ''' When False, SaveChildren deletes the DisabledItem area on save. Import integrity checks
        ''' do not look at this flag.
        ''' </summary>
        Private _UseDisabledItemDesign As Boolean

        Public Property UseDisabledItemDesign() As Boolean
            Get
                Return _UseDisabledItemDesign
            End Get
            Set(ByVal value As Boolean)
                _UseDisabledItemDesign = value
            End Set
        End Property

        Private _DisabledItemTemplate As String = "[WebMenu_Item_Name]"

        Public Property DisabledItemTemplate() As String
            Get
                Return _DisabledItemTemplate
            End Get
            Set(ByVal value As String)
                _DisabledItemTemplate = value
            End Set
        End Property

        Private _InUse As Boolean

        Public Property InUse() As Boolean
            Get
                Return _InUse
            End Get
            Set(ByVal value As Boolean)
                _InUse = value
            End Set
        End Property

        ''' <summary>
        ''' Gates the FirstItem and LastItem areas in several places: SaveChildren deletes them when
        ''' False, the CSS generator skips them, and import adds default ones for missing types when
        ''' True.
        ''' </summary>
        Private _UseFirstLastItems As Boolean

        Public Property UseFirstLastItems() As Boolean
            Get
                Return _UseFirstLastItems
            End Get
            Set(ByVal value As Boolean)
                _UseFirstLastItems = value
            End Set
        End Property

        ''' <summary>
        ''' Copied by Clone but not written by ToXml, so an imported design comes back with 0 here.
        ''' </summary>
        Private _WebSiteThemeId As Integer

        Public Property WebSiteThemeId() As Integer
            Get
                Return _WebSiteThemeId
            End Get
            Set(ByVal value As Integer)
                _WebSiteThemeId = value
            End Set
        End Property

        Private _WebStyleSheetId As Integer

        Public Property WebStyleSheetId() As Integer
            Get
                Return _WebStyleSheetId
            End Get
            Set(ByVal value As Integer)
                _WebStyleSheetId = value
            End Set
        End Property

        ''' <summary>
        ''' Position of this design in its branch, with 0 for the top row. CreateDraft and SaveDraft
        ''' use 0 to tell the top row from sub-levels, and SetDefaultValues picks the default
        ''' navigation colour by it. GetLevel reports the same position counted from 1.
        ''' </summary>
        Private _Level As Integer

        Public Property Level() As Integer
            Get
                Return _Level
            End Get
            Set(ByVal value As Integer)
                _Level = value
            End Set
        End Property


        ''' <summary>
        ''' Loaded lazily from the areas stored under WebMenuDesignId. An empty list counts as not
        ''' loaded, so while it holds no items every access asks the provider again, and the current
        ''' WebMenuDesignId decides what such a reload returns.
        ''' </summary>
        Private _WebPartAreaDesigns As GartaNiaObjectList(Of WebPartAreaDesign)

        Public ReadOnly Property WebPartAreaDesigns() As GartaNiaObjectList(Of WebPartAreaDesign)
            Get
                If _WebPartAreaDesigns Is Nothing OrElse _WebPartAreaDesigns.Count < 1 Then
                    _WebPartAreaDesigns = WebPartAreaDesign.LoadByParentId(Provider, WebMenuDesignId, NodeType.WebMenu)
                End If
                Return _WebPartAreaDesigns
            End Get
        End Property

        Private _WebMenuDesign As WebPartAreaDesign
        Private _NormalItemDesign As WebPartAreaDesign
        Private _HoverItemDesign As WebPartAreaDesign
        Private _ActiveItemDesign As WebPartAreaDesign
        Private _DisabledItemDesign As WebPartAreaDesign
        Private _FirstItemDesign As WebPartAreaDesign
        Private _LastItemDesign As WebPartAreaDesign

        ''' <summary>
        ''' The seven typed area properties share one pattern. The getter returns the first area of
        ''' its type, or Nothing, after scanning the list twice through GetIndexByType. The setter
        ''' replaces that area in place, or appends the value when the type is absent. Callers must
        ''' set the new area's WebPartAreaType before assigning it, as
        ''' EnsureChildObjectsAreNotNothing does, or later lookups by type will not find it.
        ''' </summary>
        Public Property WebMenuAreaDesign() As WebPartAreaDesign
            Get
                If GetIndexByType(WebPartAreaDesign.AreaType.WebMenu) < 0 Then
                    Return Nothing
                End If
                Return WebPartAreaDesigns(GetIndexByType(WebPartAreaDesign.AreaType.WebMenu))
            End Get
            Set(ByVal Value As WebPartAreaDesign)
                If GetIndexByType(WebPartAreaDesign.AreaType.WebMenu) < 0 Then
                    WebPartAreaDesigns.Add(Value)
                Else
                    WebPartAreaDesigns(GetIndexByType(WebPartAreaDesign.AreaType.WebMenu)) = Value
                End If
            End Set
        End Property

        Public Property NormalItemDesign() As WebPartAreaDesign
            Get
                If GetIndexByType(WebPartAreaDesign.AreaType.NormalItem) < 0 Then
                    Return Nothing
                End If
                Return WebPartAreaDesigns(GetIndexByType(WebPartAreaDesign.AreaType.NormalItem))
            End Get
            Set(ByVal Value As WebPartAreaDesign)
                If GetIndexByType(WebPartAreaDesign.AreaType.NormalItem) < 0 Then
                    WebPartAreaDesigns.Add(Value)
                Else
                    WebPartAreaDesigns(GetIndexByType(WebPartAreaDesign.AreaType.NormalItem)) = Value
                End If
            End Set
        End Property

        Public Property HoverItemDesign() As WebPartAreaDesign
            Get
                If GetIndexByType(WebPartAreaDesign.AreaType.HoverItem) < 0 Then
                    Return Nothing
                End If
                Return WebPartAreaDesigns(GetIndexByType(WebPartAreaDesign.AreaType.HoverItem))
            End Get
            Set(ByVal Value As WebPartAreaDesign)
                If GetIndexByType(WebPartAreaDesign.AreaType.HoverItem) < 0 Then
                    WebPartAreaDesigns.Add(Value)
                Else
                    WebPartAreaDesigns(GetIndexByType(WebPartAreaDesign.AreaType.HoverItem)) = Value
                End If
            End Set
        End Property

        Public Property ActiveItemDesign() As WebPartAreaDesign
            Get
                If GetIndexByType(WebPartAreaDesign.AreaType.ActiveItem) < 0 Then
                    Return Nothing
                End If
                Return WebPartAreaDesigns(GetIndexByType(WebPartAreaDesign.AreaType.ActiveItem))
            End Get
            Set(ByVal Value As WebPartAreaDesign)
                If GetIndexByType(WebPartAreaDesign.AreaType.ActiveItem) < 0 Then
                    WebPartAreaDesigns.Add(Value)
                Else
                    WebPartAreaDesigns(GetIndexByType(WebPartAreaDesign.AreaType.ActiveItem)) = Value
                End If
            End Set
        End Property


        Public Property DisabledItemDesign() As WebPartAreaDesign
            Get
                If GetIndexByType(WebPartAreaDesign.AreaType.DisabledItem) < 0 Then
                    Return Nothing
                End If
                Return WebPartAreaDesigns(GetIndexByType(WebPartAreaDesign.AreaType.DisabledItem))
            End Get
            Set(ByVal Value As WebPartAreaDesign)
                If GetIndexByType(WebPartAreaDesign.AreaType.DisabledItem) < 0 Then
                    WebPartAreaDesigns.Add(Value)
                Else
                    WebPartAreaDesigns(GetIndexByType(WebPartAreaDesign.AreaType.DisabledItem)) = Value
                End If
            End Set
        End Property

        Public Property FirstItemDesign() As WebPartAreaDesign
            Get
                If GetIndexByType(WebPartAreaDesign.AreaType.FirstItem) < 0 Then
                    Return Nothing
                End If
                Return WebPartAreaDesigns(GetIndexByType(WebPartAreaDesign.AreaType.FirstItem))
            End Get
            Set(ByVal Value As WebPartAreaDesign)
                If GetIndexByType(WebPartAreaDesign.AreaType.FirstItem) < 0 Then
                    WebPartAreaDesigns.Add(Value)
                Else
                    WebPartAreaDesigns(GetIndexByType(WebPartAreaDesign.AreaType.FirstItem)) = Value
                End If
            End Set
        End Property

        Public Property LastItemDesign() As WebPartAreaDesign
            Get
                If GetIndexByType(WebPartAreaDesign.AreaType.LastItem) < 0 Then
                    Return Nothing
                End If
                Return WebPartAreaDesigns(GetIndexByType(WebPartAreaDesign.AreaType.LastItem))
            End Get
            Set(ByVal Value As WebPartAreaDesign)
                If GetIndexByType(WebPartAreaDesign.AreaType.LastItem) < 0 Then
                    WebPartAreaDesigns.Add(Value)
                Else
                    WebPartAreaDesigns(GetIndexByType(WebPartAreaDesign.AreaType.LastItem)) = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Audit fields are reset by copies, imports and exports, while drafts reset only the
        ''' last-edited pair.
        ''' </summary>
        Private _Created As DateTime

        Public Property Created() As DateTime
            Get
                Return _Created
            End Get
            Set(ByVal value As DateTime)
                _Created = value
            End Set
        End Property

        Private _CreatedBy As Integer

        Public Property CreatedBy() As Integer
            Get
                Return _CreatedBy
            End Get
            Set(ByVal value As Integer)
                _CreatedBy = value
            End Set
        End Property

        Private _LastEdited As DateTime

        Public Property LastEdited() As DateTime
            Get
                Return _LastEdited
            End Get
            Set(ByVal value As DateTime)
                _LastEdited = value
            End Set
        End Property

        Private _LastEditedBy As Integer

        Public Property LastEditedBy() As Integer
            Get
                Return _LastEditedBy
            End Get
            Set(ByVal value As Integer)
                _LastEditedBy = value
            End Set
        End Property

        ''' <summary>
        ''' Id of the design one level up, and 0 or less for a top level. GetTopLevelDesign stops at
        ''' any value below 1. SaveDraft treats exactly -1 as a draft with no live counterpart.
        ''' </summary>
        Private _ParentId As Integer

        Public Property ParentId() As Integer
            Get
                Return _ParentId
            End Get
            Set(ByVal value As Integer)
                _ParentId = value
            End Set
        End Property

        Private _ShowMenuOnHover As Boolean

        Public Property ShowMenuOnHover() As Boolean
            Get
                Return _ShowMenuOnHover
            End Get
            Set(ByVal value As Boolean)
                _ShowMenuOnHover = value
            End Set
        End Property

        ''' <summary>
        ''' True for rows written by CreateDraft. SaveDraft clears it when the draft is promoted to
        ''' live.
        ''' </summary>
        Private _Draft As Boolean = False

        Public Property Draft() As Boolean
            Get
                Return _Draft
            End Get
            Set(ByVal value As Boolean)
                _Draft = value
            End Set
        End Property

        ''' <summary>
        ''' For a draft row, the id it was chained after: the top draft points at the live top
        ''' design it copies, and each sub-level draft points at the draft saved just before it.
        ''' SaveDraft reads it to find the live design and resets it to 0 on promotion.
        ''' </summary>
        Private _ParentWebMenuDesignId As Integer

        Public Property ParentWebMenuDesignId() As Integer
            Get
                Return _ParentWebMenuDesignId
            End Get
            Set(ByVal value As Integer)
                _ParentWebMenuDesignId = value
            End Set

        End Property

        ''' <summary>
        ''' Caches the last entry of the branch loaded from this design. It stays Nothing when the
        ''' branch is empty, for example while WebMenuDesignId is 0, so the next read tries again.
        ''' JsonIgnore keeps these lazily loaded links out of JSON output.
        ''' </summary>
        Private _LastWebMenuDesignLevel As WebMenuDesign
        <JsonIgnore>
        Public Property LastWebMenuDesignLevel() As WebMenuDesign
            Get
                If _LastWebMenuDesignLevel Is Nothing Then
                    Dim buffer As GartaNiaObjectList(Of WebMenuDesign) = WebMenuDesign.LoadBranchById(Provider, WebMenuDesignId, False)
                    If buffer.Count > 0 Then
                        _LastWebMenuDesignLevel = buffer(buffer.Count - 1)
                    End If
                End If
                Return _LastWebMenuDesignLevel
            End Get
            Set(ByVal Value As WebMenuDesign)
                _LastWebMenuDesignLevel = Value
            End Set
        End Property

        ''' <summary>
        ''' Caches the result of walking the ParentId links upward. When a parent id points to a row
        ''' that cannot be loaded the result is Nothing, and every read walks the chain again.
        ''' </summary>
        Private _WebMenuDesignTopLevel As WebMenuDesign
        <JsonIgnore>
        Public Property WebMenuDesignTopLevel() As WebMenuDesign
            Get
                If _WebMenuDesignTopLevel Is Nothing Then
                    _WebMenuDesignTopLevel = GetTopLevelDesign(Me)
                End If
                Return _WebMenuDesignTopLevel
            End Get
            Set(ByVal Value As WebMenuDesign)
                _WebMenuDesignTopLevel = Value
            End Set
        End Property

        ''' <summary>
        ''' Any type other than Vertical gets the horizontal icon.
        ''' </summary>
        Public ReadOnly Property GetWebMenuTypeIconPath As String
            Get
                Return String.Format("/images/16x16/{0}", If(WebMenuType = WebMenuType.Vertical, "menu_vertical.png", "menu_horizontal.png"))
            End Get
        End Property

        ''' <summary>
        ''' GUIDs of the colour types SetDefaultValues uses for level 0, level 1, and level 2 or
        ''' deeper. The lookup result is dereferenced directly, so these colour types must exist in
        ''' storage.
        ''' </summary>
        Public Shared ReadOnly NavigationLevel1ColorGuid As String = "D36A6B89-A160-49BC-AB7A-2AE7DB9FA32C"
        Public Shared ReadOnly NavigationLevel2ColorGuid As String = "5B29F7EF-7654-4E98-9D03-EF90B812EC63"
        Public Shared ReadOnly NavigationLevel3ColorGuid As String = "BBF8CFD0-EE8C-4BD7-8AF2-F5122417B57D"

        ''' <summary>
        ''' The CSS generator passes this list to every colour lookup to turn a colour type id and
        ''' variant into a CSS value. It starts empty, and holds whatever the caller assigns.
        ''' </summary>
        Private _StyleSheetColors As GartaNiaObjectList(Of WebStyleSheetColor) = New GartaNiaObjectList(Of WebStyleSheetColor)

        Public Property StyleSheetColors() As GartaNiaObjectList(Of WebStyleSheetColor)
            Get
                Return _StyleSheetColors
            End Get
            Set(Value As GartaNiaObjectList(Of WebStyleSheetColor))
                _StyleSheetColors = Value
            End Set
        End Property

#End Region

#Region "Methods"

        ''' <summary>
        ''' Reloads the whole branch starting from the top-level design and returns the matching
        ''' entry's stored Level plus one, so the top design yields 1. A design not found in that
        ''' branch, such as one never saved, yields 0.
        ''' </summary>
        Public Function GetLevel() As Integer
            ' Loading from the top design lets a sub-level find itself among the entries below the
            ' top. If the parent chain is broken, WebMenuDesignTopLevel is Nothing and this call
            ' fails.
            Dim LevelList As GartaNiaObjectList(Of WebMenuDesign) = WebMenuDesign.LoadBranchById(Provider, WebMenuDesignTopLevel.WebMenuDesignId, False)
            For Each WebMenuDesign As WebMenuDesign In LevelList
                If WebMenuDesign.WebMenuDesignId = WebMenuDesignId Then
                    Return WebMenuDesign.Level + 1
                End If
            Next
            Return 0
        End Function

        ''' <summary>
        ''' Linear scan that returns the index of the first area with the given type, or -1. Later
        ''' duplicates of a type are never returned. Reading WebPartAreaDesigns here may trigger the
        ''' lazy reload from the provider.
        ''' </summary>
        Public Function GetIndexByType(ByVal type As WebPartAreaDesign.AreaType) As Integer
            For i As Integer = 0 To WebPartAreaDesigns.Count - 1
                If WebPartAreaDesigns(i).WebPartAreaType = type Then
                    Return i
                End If
            Next
            Return -1
        End Function

        Public Overrides Sub Reload()

        End Sub

        ''' <summary>
        ''' Writes the scalar settings as attributes on the element built by the base class, with
        ''' WebMenuType written as its integer value. WebSiteThemeId, Level, InUse, StyleSheetColors
        ''' and the areas are not written here. ExportToXml appends the areas and sub-menus as child
        ''' elements.
        ''' </summary>
        Public Overrides Function ToXml(parentElement As XmlElement) As XmlElement
            Dim currentElement As XmlElement = MyBase.ToXml(parentElement)
            SetAttribute(currentElement, "webMenuDesignId", WebMenuDesignId)
            SetAttribute(currentElement, "name", Name)
            SetAttribute(currentElement, "webMenuType", CInt(WebMenuType))
            SetAttribute(currentElement, "normalItemTemplate", NormalItemTemplate)
            SetAttribute(currentElement, "useHoverItemDesign", UseHoverItemDesign)
            SetAttribute(currentElement, "hoverItemTemplate", HoverItemTemplate)
            SetAttribute(currentElement, "useActiveItemDesign", UseActiveItemDesign)
            SetAttribute(currentElement, "activeItemTemplate", ActiveItemTemplate)
            SetAttribute(currentElement, "useDisabledItemDesign", UseDisabledItemDesign)
            SetAttribute(currentElement, "disabledItemTemplate", DisabledItemTemplate)
            SetAttribute(currentElement, "useFirstLastItems", UseFirstLastItems)
            SetAttribute(currentElement, "created", Created)
            SetAttribute(currentElement, "createdBy", CreatedBy)
            SetAttribute(currentElement, "lastEdited", LastEdited)
            SetAttribute(currentElement, "lastEditedBy", LastEditedBy)
            SetAttribute(currentElement, "parentId", ParentId)
            SetAttribute(currentElement, "showMenuOnHover", ShowMenuOnHover)
            SetAttribute(currentElement, "draft", Draft)
            SetAttribute(currentElement, "parentWebMenuDesignId", ParentWebMenuDesignId)
            SetAttribute(currentElement, "webStyleSheetId", WebStyleSheetId)
            Return currentElement
        End Function

        ''' <summary>
        ''' Rejects an element whose tag is not the class name, then reads each attribute that ToXml
        ''' writes into a new, unsaved object. No areas are built here.
        ''' </summary>
        Public Shared Function FromXml(provider As Provider, currentElement As XmlElement) As WebMenuDesign
            If Not currentElement.Name = GetType(WebMenuDesign).Name Then Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(WebMenuDesign).Name, currentElement.Name))

            Return New WebMenuDesign(provider) With {
            .WebMenuDesignId = SerializableObject.GetInteger(currentElement, "webMenuDesignId"),
            .Name = SerializableObject.GetString(currentElement, "name"),
            .WebMenuType = CType(SerializableObject.GetInteger(currentElement, "webMenuType"), WebMenuType),
            .NormalItemTemplate = SerializableObject.GetString(currentElement, "normalItemTemplate"),
            .UseHoverItemDesign = SerializableObject.GetBoolean(currentElement, "useHoverItemDesign"),
            .HoverItemTemplate = SerializableObject.GetString(currentElement, "hoverItemTemplate"),
            .UseActiveItemDesign = SerializableObject.GetBoolean(currentElement, "useActiveItemDesign"),
            .ActiveItemTemplate = SerializableObject.GetString(currentElement, "activeItemTemplate"),
            .UseDisabledItemDesign = SerializableObject.GetBoolean(currentElement, "useDisabledItemDesign"),
            .DisabledItemTemplate = SerializableObject.GetString(currentElement, "disabledItemTemplate"),
            .UseFirstLastItems = SerializableObject.GetBoolean(currentElement, "useFirstLastItems"),
            .Created = SerializableObject.GetDate(currentElement, "created"),
            .CreatedBy = SerializableObject.GetInteger(currentElement, "createdBy"),
            .LastEdited = SerializableObject.GetDate(currentElement, "lastEdited"),
            .LastEditedBy = SerializableObject.GetInteger(currentElement, "lastEditedBy"),
            .ParentId = SerializableObject.GetInteger(currentElement, "parentId"),
            .ShowMenuOnHover = SerializableObject.GetBoolean(currentElement, "showMenuOnHover"),
            .Draft = SerializableObject.GetBoolean(currentElement, "draft"),
            .ParentWebMenuDesignId = SerializableObject.GetInteger(currentElement, "parentWebMenuDesignId"),
            .WebStyleSheetId = SerializableObject.GetInteger(currentElement, "webStyleSheetId")}
        End Function

        ''' <summary>
        ''' Import counterpart of FromXml. The WithDefault getters of the shared
        ''' WebSerializableObject read each attribute, and ImportFromXml checks that object's
        ''' SerializationProblemExist at the end to report a partial import. WebMenuType goes
        ''' through the enum-aware getter instead of a raw integer cast.
        ''' </summary>
        Public Shared Function FromXmlWithDefault(provider As Provider, currentElement As XmlElement, ByRef webSerializableObject As WebSerializableObject) As WebMenuDesign
            If Not currentElement.Name = GetType(WebMenuDesign).Name Then Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(WebMenuDesign).Name, currentElement.Name))

            Return New WebMenuDesign(provider) With {
            .WebMenuDesignId = webSerializableObject.GetIntegerWithDefault(currentElement, "webMenuDesignId"),
            .Name = webSerializableObject.GetStringWithDefault(currentElement, "name"),
            .WebMenuType = CType(webSerializableObject.GetEnumValueWithDefault(currentElement, "webMenuType", GetType(WebMenuType)), WebMenuType),
            .NormalItemTemplate = webSerializableObject.GetStringWithDefault(currentElement, "normalItemTemplate"),
            .UseHoverItemDesign = webSerializableObject.GetBooleanWithDefault(currentElement, "useHoverItemDesign"),
            .HoverItemTemplate = webSerializableObject.GetStringWithDefault(currentElement, "hoverItemTemplate"),
            .UseActiveItemDesign = webSerializableObject.GetBooleanWithDefault(currentElement, "useActiveItemDesign"),
            .ActiveItemTemplate = webSerializableObject.GetStringWithDefault(currentElement, "activeItemTemplate"),
            .UseDisabledItemDesign = webSerializableObject.GetBooleanWithDefault(currentElement, "useDisabledItemDesign"),
            .DisabledItemTemplate = webSerializableObject.GetStringWithDefault(currentElement, "disabledItemTemplate"),
            .UseFirstLastItems = webSerializableObject.GetBooleanWithDefault(currentElement, "useFirstLastItems"),
            .Created = webSerializableObject.GetDateWithDefault(currentElement, "created"),
            .CreatedBy = webSerializableObject.GetIntegerWithDefault(currentElement, "createdBy"),
            .LastEdited = webSerializableObject.GetDateWithDefault(currentElement, "lastEdited"),
            .LastEditedBy = webSerializableObject.GetIntegerWithDefault(currentElement, "lastEditedBy"),
            .ParentId = webSerializableObject.GetIntegerWithDefault(currentElement, "parentId"),
            .ShowMenuOnHover = webSerializableObject.GetBooleanWithDefault(currentElement, "showMenuOnHover"),
            .Draft = webSerializableObject.GetBooleanWithDefault(currentElement, "draft"),
            .ParentWebMenuDesignId = webSerializableObject.GetIntegerWithDefault(currentElement, "parentWebMenuDesignId"),
            .WebStyleSheetId = webSerializableObject.GetIntegerWithDefault(currentElement, "webStyleSheetId")}
        End Function

        ''' <summary>
        ''' Set at the start of ExportToXml to the same list object the export fills. This lets a
        ''' parent export in SerializeSubMenuDesigns read the colour types a sub-menu collected and
        ''' merge them into its own list, which is also its local webColorTypeList.
        ''' </summary>
        Private _ExportWebColorTypeList As GartaNiaObjectList(Of WebColorType)

        ''' <summary>
        ''' Runs in two modes. With no currentXmlDocument it is a standalone export: it starts a
        ''' fresh webFileList, builds a GartaNiaWebMenuDesign root carrying created, application
        ''' version and format version, and after serialising the menu tree appends each collected
        ''' WebFile and WebColorType and returns the whole document. With a document supplied it is
        ''' a nested call for a sub-menu: it keeps the caller's file list, uses a detached root only
        ''' as parent for ToXml, and returns just the menu element's OuterXml.
        ''' </summary>
        Public Function ExportToXml(ByVal provider As Provider, Optional currentXmlDocument As System.Xml.XmlDocument = Nothing, Optional ByRef webFileList As List(Of WebFile) = Nothing) As String
            'Exporting data for a given WebMenuDesign
            Dim webColorTypeList As New GartaNiaObjectList(Of WebColorType)
            _ExportWebColorTypeList = webColorTypeList
            Dim xd As XmlDocument = New XmlDocument()
            Dim RootElement As XmlElement
            If currentXmlDocument Is Nothing Then
                webFileList = New List(Of WebFile)
                RootElement = xd.CreateElement("GartaNiaWebMenuDesign")
                xd.AppendChild(RootElement)

                Dim createdAttribute As XmlAttribute = xd.CreateAttribute("created")
                ' UTC time in a fixed pattern, so the attribute does not depend on the server's
                ' time zone or culture.
                createdAttribute.Value = DateTime.UtcNow.ToString("yyyy-MM-dd HH:mm:ss")
                RootElement.Attributes.Append(createdAttribute)

                Dim gartaNiaAttribute As XmlAttribute = xd.CreateAttribute("gartaNiaVersion")
                gartaNiaAttribute.Value = General.GetApplicationVersion
                RootElement.Attributes.Append(gartaNiaAttribute)

                Dim versionAttribute As XmlAttribute = xd.CreateAttribute("version")
                versionAttribute.Value = WebMenuDesignVersion.ToString()
                RootElement.Attributes.Append(versionAttribute)

                xd.AppendChild(RootElement)
            Else
                xd = currentXmlDocument
                ' This root is never attached to the caller's document. In nested mode it only
                ' serves as the parent element passed to ToXml.
                RootElement = xd.CreateElement("GartaNiaWebMenuDesign")
            End If
            ' Rewrites this object's own four templates in place, replacing file ids and colour
            ' ids with GUIDs and collecting the referenced files and colour types. The in-memory
            ' design keeps the GUID form after the export.
            PrepareItemTemplatesForExport(provider, webFileList, webColorTypeList)

            'Getting the WebMenuDesign values
            Dim webMenuDesignElement As XmlElement = ToXml(RootElement)
            'We need to set CreatedBy, LastEditedBy, LastEdited, ephermal columns
            SetExportMenuDesignValuesToZero(webMenuDesignElement)

            'Getting the WebPartAreaDesign elements
            For Each webPartAreaDesign As WebPartAreaDesign In WebPartAreaDesigns
                Dim xdf As XmlDocumentFragment = xd.CreateDocumentFragment()
                'saving the WebColorTypeId to be able to serialize the referenced WebColorType components
                For Each webColorType As WebColorType In webPartAreaDesign.ProcessWebColorTypesToExport(provider)
                    ' Colour types are deduplicated by id, so one used by several areas is
                    ' exported once.
                    If Not webColorTypeList.ContainsId(webColorType.WebColorTypeId) Then
                        webColorTypeList.Add(webColorType)
                    End If
                Next
                'Getting the WebPartAreaDesign values
                xdf.InnerXml = webPartAreaDesign.ExportToXml(provider, xd)
                ' The fragment's first child is the area element produced by the area's own
                ' export. Its background images and the area itself are attached to the menu
                ' element next.
                Dim webPartAreaDesignElement As XmlElement = CType(xdf.FirstChild, XmlElement)
                'Getting the images
                WebSiteThemeBackgroundImage.AppenBackgroundImagesToXmlElement(provider, webPartAreaDesignElement, xd, webFileList, webPartAreaDesign.BackgroundImages)
                'Adding the WebPartAreaDesign to the WebMenuDesign as the top element
                webMenuDesignElement.AppendChild(webPartAreaDesignElement)
            Next

            'Gathering all the SubMenuDesign data
            SerializeSubMenuDesigns(xd, webFileList, webMenuDesignElement)


            Dim xmlFragement As String
            ' In a nested call only this menu's element is handed back. The standalone caller
            ' writes files and colour types once, at root level.
            If Not currentXmlDocument Is Nothing Then
                xmlFragement = webMenuDesignElement.OuterXml
            Else
                RootElement.AppendChild(webMenuDesignElement)
                ' Every collected file, including those gathered by sub-menus through the shared
                ' list, becomes a root-level element.
                For Each webFile As WebFile In webFileList
                    Dim xdf As XmlDocumentFragment = xd.CreateDocumentFragment
                    xdf.InnerXml = webFile.ExportToXml(provider, xd)
                    Dim webFileNode As XmlElement = CType(xdf.FirstChild, XmlElement)
                    ' The file's folder must load. Its GUID, not its id, is written as parentGuid,
                    ' so ImportFromXml can place a new file in the matching folder on the target
                    ' server.
                    Dim webFolder As WebFolder = WebFolder.LoadById(provider, webFile.ParentId)
                    Dim parentAttribute As XmlAttribute = xd.CreateAttribute("parentGuid")
                    parentAttribute.Value = webFolder.WebFolderGuid.ToString
                    webFileNode.Attributes.Append(parentAttribute)
                    RootElement.AppendChild(webFileNode)
                Next
                ' By now webColorTypeList also holds the colour types of all sub-menus, because
                ' SerializeSubMenuDesigns merged them through _ExportWebColorTypeList, which is
                ' the same list.
                For Each webColorType As WebColorType In webColorTypeList
                    Dim xdf As XmlDocumentFragment = xd.CreateDocumentFragment()
                    xdf.InnerXml = webColorType.ExportToXml(provider, xd)
                    Dim webColorTypeNode As XmlElement = CType(xdf.FirstChild, XmlElement)
                    RootElement.AppendChild(webColorTypeNode)
                Next

                ' The standalone result is the complete document, root attributes included.
                xmlFragement = xd.OuterXml
            End If
            Return xmlFragement
        End Function

        ''' <summary>
        ''' Imports a web menu design from the provided xml stream
        ''' </summary>
        ''' <param name="provider">Provider to use for importing the object</param>
        ''' <param name="xmlContentStream">XML or DNX data stream containing the data for importing the object</param>
        ''' <param name="importResult">While importing we? add the possible errors to the string that we give optionally and can be later printed to the screen</param>
        ''' <param name="appRoot">The root of the application. Used for retrieving absolute path to save the images-sounds</param>
        ''' <param name="relativePath">string.Empty if the page is opened for editing in Admin-
        '''     ../ if page is opened from Pages folder
        '''     ../../ if page is opened from Pages/Examples folder
        ''' </param>
        ''' <returns>The WebMenuDesign object representing the imported xml data if import was successful or an empty string and the errors in 'importResult'</returns>
        Public Shared Function ImportFromXml(provider As Provider, xmlContentStream As Stream, ByVal webMenuDesignName As String, ByRef importResult As String, appRoot As String, relativePath As String) As WebMenuDesign
            'testing xml for proper version and proper file format

            Dim importedItemsList As New GartaNiaObjectList(Of WebMenuDesign)
            ' One WebSerializableObject is shared by the whole import, so its
            ' SerializationProblemExist flag, also set by CheckImportedWebMenuDesignIntegrity,
            ' covers every level of every menu in the file.
            Dim webSerializableObject As New WebSerializableObject(True)
            Dim versionNumber As Integer = 0
            ' Cleared up front, so an empty result on return means nothing was reported.
            importResult = String.Empty
            Try
                Dim xml As XmlDocument = New XmlDocument()
                ' With no resolver, the parser fetches no external DTDs or entities referenced by
                ' the uploaded document.
                xml.XmlResolver = Nothing

                Try
                    'Load the xmlContentStream into the xmlDocument
                    xml.Load(xmlContentStream)
                Catch ex As Exception
                    'Files for this version controls are not saved as xml-files contaning xml data, but saved as DNX files with the binary data of the GartaNiaObject
                    importResult = Label.GetLabel("@General_InvalidFileFormat")
                    Return Nothing
                End Try

                Dim rootElement As XmlElement = xml.DocumentElement
                ' Besides the root tag, the first child must be a WebMenuDesign element. The
                ' standalone export adds the menu element before the file and colour type
                ' elements.
                If rootElement.Name <> "GartaNiaWebMenuDesign" OrElse rootElement.FirstChild.Name <> "WebMenuDesign" Then
                    importResult = Label.GetLabel("@General_InvalidFileFormat")
                    Return Nothing
                End If
                ' A missing version attribute leaves 0, which is reported as the wrong format at
                ' the end.
                If rootElement.HasAttribute("version") Then
                    versionNumber = webSerializableObject.GetIntegerWithDefault(rootElement, "version")
                End If
                Dim importetWebFilesList As New GartaNiaObjectList(Of WebFile)
                Dim importetWebColorTypeList As New GartaNiaObjectList(Of WebColorType)
                'retrieving all the web files and color types. Save the web files with id=0, just add the other web files to the existing list
                For Each childNode As XmlNode In rootElement.ChildNodes
                    ' Files and colour types are handled in a first pass, before any menu level is
                    ' built. Template mapping during menu import looks files and colours up by
                    ' GUID and throws when one is missing, so they must be in storage first.
                    If childNode.Name = "WebFile" Then
                        Dim importedWebFile As WebFile = WebFile.ImportFromXml(provider, childNode.OuterXml, webSerializableObject)
                        ' A file that already exists with the same GUID is reused as it is. Only
                        ' unknown files are written to disk and stored.
                        Dim existingWebFile As WebFile = WebFile.LoadByGuid(provider, importedWebFile.WebFileGuid, False)
                        If existingWebFile Is Nothing Then
                            ' parentGuid is read only for new files. All folders are loaded and
                            ' searched for that GUID, and when none matches, ParentId stays 0 and
                            ' the file goes into the image upload folder.
                            Dim parentGuid As New Guid(childNode.Attributes("parentGuid").Value)
                            Dim webFolderList As GartaNiaObjectList(Of WebFolder) = WebFolder.LoadAll(provider)
                            For Each webFolder As WebFolder In webFolderList
                                If webFolder.WebFolderGuid = parentGuid Then
                                    importedWebFile.ParentId = webFolder.WebFolderId
                                    Exit For
                                End If
                            Next
                            If importedWebFile.ParentId = 0 Then importedWebFile.ParentId = WebFolder.GetImagesUploadFolderId(provider)
                            ' Guards against the same file appearing twice in the document, so
                            ' only its first copy is saved.
                            If importetWebFilesList.Where(Function(x) x.WebFileGuid = importedWebFile.WebFileGuid).Count <= 0 Then
                                importedWebFile.Save(appRoot, relativePath)
                                importetWebFilesList.Add(importedWebFile)
                            End If
                        Else
                            If importetWebFilesList.Where(Function(x) x.WebFileGuid = existingWebFile.WebFileGuid).Count <= 0 Then
                                importetWebFilesList.Add(existingWebFile)
                            End If
                        End If
                    Else
                        If childNode.Name = "WebColorType" Then
                            importetWebColorTypeList.Add(WebColorType.ImportFromXml(provider, childNode.OuterXml, webSerializableObject))
                        End If
                    End If
                Next
                ' Colour types are saved only when their GUID is unknown locally. Existing ones
                ' keep their local id, which the later GUID-to-id mapping finds.
                For Each importetWebColorType As WebColorType In importetWebColorTypeList
                    Dim existingWebColorType = WebColorType.LoadByGuid(provider, importetWebColorType.WebColorTypeGuid)
                    If existingWebColorType Is Nothing Then
                        importetWebColorType.Save()
                    End If
                Next
                'searching for all the packages
                For Each childNode As XmlNode In rootElement.ChildNodes
                    ' Second pass: each top-level WebMenuDesign element is flattened, together
                    ' with its nested sub-menus, into importedItemsList, parents before children.
                    Select Case childNode.Name
                        Case "WebMenuDesign"
                            GetImportedWebMenuDesign(provider, webMenuDesignName, importetWebFilesList, childNode, importedItemsList, webSerializableObject)
                    End Select
                Next

                ' No menu level is stored until all levels are parsed and their templates mapped.
                ' A missing file or colour during mapping throws before this point.
                SaveImportedMenuDesignList(provider, importedItemsList)

                ' The version and problem checks run after saving, so a file flagged here has
                ' still been imported. Only the message in importResult tells the caller.
                If versionNumber <> 1 Then
                    'UPGRADE in case of a new version
                    importResult = Label.GetLabel("@DNWE_ImportedXWrongFormat", Label.GetLabel("@dnwe_menudesign"))
                ElseIf webSerializableObject.SerializationProblemExist Then
                    importResult = Label.GetLabel("@DNWE_ObjectPartsNotImportedCorrectly")
                End If

                ' The first entry is the top level of the first menu element in the file.
                If importedItemsList.Count > 0 Then
                    Return importedItemsList(0)
                Else
                    Return Nothing
                End If
            Catch ex As Exception
                'any error in data recovery. Deleting the imported data
                For Each importedItem As WebMenuDesign In importedItemsList
                    ' Rollback deletes each collected design by its current id, and the error is
                    ' then raised again carrying only its message.
                    importedItem.Delete()
                Next
                Throw New Exception(ex.Message)
            End Try
        End Function

        Public Shared Function ReplaceItemTemplateSrcWithGuid(provider As Provider, itemTemplate As String, ByRef webFileList As List(Of WebFile)) As String
            'in case of any pictures, we need to add the file to the exported file list and
            'replace the id of the image file with the guid of the image file in all the files that we export (itemTemplate should only contain htmls attributes)
            'src="fs/18.txt" replaced with scr="fs/serverGuid/guid.txt to make it work on any server that the files are uploaded to the same relative path
            Dim webFilesMatch As MatchCollection = WebFile.WebFileIdImgSrcRegEx.Matches(itemTemplate)
            Dim buffer As WebFile
            Dim replacement As String
            For Each webFileIdImgSrcMatch As Match In webFilesMatch
                ' The file-id regex yields the bare number, so the match value parses directly as
                ' the id used for lookup.
                Dim webFileId As Integer = Integer.Parse(webFileIdImgSrcMatch.Value)
                replacement = webFileId.ToString()
                ' Matches the id only between ~/fs/ inside an img src and the dot that follows it.
                ' So id 1 does not hit the digits of 18, and text outside img sources is left
                ' alone.
                Dim srcReplacement As New Regex("(?<=<img\b[^>]*src\s*=\s*['""]~/fs/)" & replacement & "(?=\.[^'""]*['""])", RegexOptions.IgnoreCase)
                buffer = Global.GartaNia.Fundamentals.Model.Web.WebFile.LoadById(provider, webFileId, True, String.Empty, String.Empty)
                If buffer IsNot Nothing Then
                    ' A file referenced by several templates or menu levels is added to the export
                    ' list once.
                    If Not webFileList.Exists(Function(x) x.WebFileId = webFileId) Then
                        webFileList.Add(buffer)
                    End If
                    ' A replace limited to one occurrence from position 0 rewrites one occurrence
                    ' per match. If id 18 appears twice, there are two matches, and each pass
                    ' turns the first still-numeric src="~/fs/18.png" into src="~/fs/<guid>.png".
                    itemTemplate = srcReplacement.Replace(itemTemplate, buffer.WebFileGuid.ToString, 1, 0)
                Else
                    'webfile does not exist anymore. removing the image from the html
                    itemTemplate = srcReplacement.Replace(itemTemplate, "")
                End If
            Next
            Return itemTemplate
        End Function

        Public Shared Function ReplaceItemTemplateColorTypeIdWithGuid(provider As Provider, itemTemplate As String, ByRef webColorTypeList As GartaNiaObjectList(Of WebColorType)) As String
            'a text can end with Color"Id"fore/back
            Dim webColorTypeMatch As MatchCollection = WebColorType.WebColorTypeIdCssClassRegEx.Matches(itemTemplate)
            Dim buffer As WebColorType
            Dim replacement As String

            For Each webColorTypeIdCssMatch As Match In webColorTypeMatch
                ' Here the match value is the colour type id taken from a class such as
                ' Color7_2_fore.
                Dim webColorTypeId As Integer = Integer.Parse(webColorTypeIdCssMatch.Value)
                replacement = webColorTypeId.ToString()
                ' The lookbehind ties the id to a class attribute whose value begins with Color,
                ' and the lookahead needs _digits_fore or _back and then the quote. So
                ' class="Color7_2_fore" becomes class="Color<guid>_2_fore", keeping the variant
                ' number and side.
                Dim cssClassReplacement As New Regex("(?<=class=[""']Color)" & replacement & "(?=_\d+_((fore)|(back))[""'])", RegexOptions.IgnoreCase)
                buffer = WebColorType.LoadById(provider, webColorTypeId)
                If buffer IsNot Nothing Then
                    ' Each colour type is added to the shared export list once, whichever template
                    ' or area referenced it first.
                    If Not webColorTypeList.ContainsId(webColorTypeId) Then
                        webColorTypeList.Add(buffer)
                    End If
                    itemTemplate = cssClassReplacement.Replace(itemTemplate, buffer.WebColorTypeGuid.ToString, 1, 0)
                Else
                    'color does not exist anymore. removing the color from the html
                    itemTemplate = cssClassReplacement.Replace(itemTemplate, "")
                End If
            Next
            Return itemTemplate
        End Function

        ''' <summary>
        ''' Import direction of ReplaceItemTemplateSrcWithGuid: each GUID in an img src under ~/fs/
        ''' is replaced by the local file's id. The template is ByRef so
        ''' PrepareItemTemplateForImport can pass a property, and Visual Basic copies the rewritten
        ''' string back into it after the call.
        ''' </summary>
        Public Shared Sub ReplaceItemTemplateSrcWithId(provider As Provider, ByRef itemTemplate As String)
            Dim webFilesMatch As MatchCollection = WebFile.GuidImgSrcRegEx.Matches(itemTemplate)
            Dim buffer As WebFile
            Dim replacement As String
            For Each webFileGuidImgSrcMatch As Match In webFilesMatch
                Dim webFileGuid As New Guid(webFileGuidImgSrcMatch.Value)
                replacement = webFileGuidImgSrcMatch.Value
                Dim srcReplacement As New Regex("(?<=<img\b[^>]*src\s*=\s*['""]~/fs/)" & replacement & "(?=\.[^'""]*['""])", RegexOptions.IgnoreCase)
                buffer = WebFile.LoadByGuid(provider, webFileGuid, False)
                If buffer IsNot Nothing Then
                    itemTemplate = srcReplacement.Replace(itemTemplate, buffer.WebFileId.ToString, 1, 0)
                Else
                    ' An unknown GUID aborts the import. ImportFromXml stores bundled files first,
                    ' so this only happens for a file that was neither bundled nor already
                    ' present.
                    Throw New ArgumentException("Invalid file format. Item template webfile not exist!")
                End If
            Next
        End Sub

        ''' <summary>
        ''' Import direction of ReplaceItemTemplateColorTypeIdWithGuid:
        ''' class="Color&lt;guid&gt;_2_back" becomes class="Color7_2_back" when the colour type with
        ''' that GUID has local id 7.
        ''' </summary>
        Public Shared Sub ReplaceItemTemplateColorGuidWithId(provider As Provider, ByRef itemTemplate As String)
            'a text can end with Color"Guid"_"decimal"_((fore)|(back))
            Dim webColorTypeMatch As MatchCollection = WebColorType.ColorCssClassGuidRegEx.Matches(itemTemplate)
            Dim buffer As WebColorType
            Dim replacement As String

            For Each webColorTypeGuidCssMatch As Match In webColorTypeMatch
                Dim webColorTypeGuid As New Guid(webColorTypeGuidCssMatch.Value)
                replacement = webColorTypeGuidCssMatch.Value
                Dim cssClassReplacement As New Regex("(?<=class=[""']Color)" & replacement & "(?=_\d+_((fore)|(back))[""'])", RegexOptions.IgnoreCase)
                buffer = WebColorType.LoadByGuid(provider, webColorTypeGuid)
                If buffer IsNot Nothing Then
                    itemTemplate = cssClassReplacement.Replace(itemTemplate, buffer.WebColorTypeId.ToString, 1, 0)
                Else
                    ' Raised for a GUID with no local colour type. Bundled colour types are saved
                    ' before this runs, so only unbundled, unknown ones reach it.
                    Throw New ArgumentException("Invalid file format. Item template webColorType not exist!")
                End If
            Next
        End Sub

        ''' <summary>Load WebMenuDesign object from database</summary>
        Public Shared Function LoadById(ByVal provider As Provider, ByVal webMenuDesignId As Integer, Optional ByVal checkInUse As Boolean = False) As WebMenuDesign
            ' Id 0 returns Nothing without calling the provider. checkInUse is passed through
            ' unchanged.
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            If webMenuDesignId = 0 Then Return Nothing
            Return provider.WebMenuDesign.LoadById(webMenuDesignId, checkInUse)
        End Function

        ''' <summary>Load WebMenuDesign object from database</summary>
        Public Shared Function LoadAll(ByVal provider As Provider) As GartaNiaObjectList(Of WebMenuDesign)
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return provider.WebMenuDesign.LoadAll
        End Function


        Public Shared Function LoadBranchById(ByVal provider As Provider, ByVal webMenuDesignId As Integer, Optional ByVal checkInUse As Boolean = False) As GartaNiaObjectList(Of WebMenuDesign)
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            ' Id 0 yields a new empty list instead of a provider call, so branch-based members
            ' such as LastWebMenuDesignLevel simply find nothing for an unsaved design.
            Return If(webMenuDesignId = 0, New GartaNiaObjectList(Of WebMenuDesign), provider.WebMenuDesign.LoadBranchById(webMenuDesignId, checkInUse))
        End Function

        ''' <summary>Delete WebMenuDesign object from database by id</summary>
        Public Shared Sub Delete(ByVal provider As Provider, ByVal WebMenuDesignId As Integer)
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            provider.WebMenuDesign.Delete(WebMenuDesignId)
        End Sub

        ''' <summary>Delete WebMenuDesign object from database by id</summary>
        Public Sub Delete()
            ' The id is reset after the provider delete, so this object reads as unsaved again.
            Provider.WebMenuDesign.Delete(WebMenuDesignId)
            WebMenuDesignId = 0
        End Sub

        ''' <summary>Save WebMenuDesign object to database</summary>
        Public Shared Function Save(ByVal provider As Provider, ByVal WebMenuDesign As WebMenuDesign) As Integer
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return provider.WebMenuDesign.Save(WebMenuDesign)
        End Function

        ''' <summary>Save WebMenuDesign object to database</summary>
        Public Sub Save()
            ' The menu row is saved first so that its id exists as ParentId for the areas that
            ' SaveChildren stores next.
            WebMenuDesignId = Provider.WebMenuDesign.Save(Me)
            SaveChildren()
        End Sub

        ''' <summary>
        ''' Loads the branch and turns each loaded object into an unsaved copy: names are wrapped by
        ''' the copy label, the ids of the menu, its areas, their sides and the area's background
        ''' image are set to 0, and the audit fields are cleared. Nothing is saved here, and
        ''' ParentId values are left as loaded for the caller to set.
        ''' </summary>
        Public Shared Function LoadBrachByIdCopy(provider As Provider, WebMenuDesignId As Integer) As GartaNiaObjectList(Of WebMenuDesign)
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Dim copyWebMenuDesignList As New GartaNiaObjectList(Of WebMenuDesign)
            Dim originalWebMenuDesignList As GartaNiaObjectList(Of WebMenuDesign) = WebMenuDesign.LoadBranchById(provider, WebMenuDesignId, False)
            For Each originalWebMenuDesign As WebMenuDesign In originalWebMenuDesignList
                originalWebMenuDesign.Name = Label.GetLabel("@propertyprofile_copyofparam", originalWebMenuDesign.Name)
                ' Reading WebPartAreaDesigns here loads the areas while the menu still has its
                ' stored id. Once the id is zeroed below, a reload would look under id 0.
                For Each originalWebPartAreaDesign As WebPartAreaDesign In originalWebMenuDesign.WebPartAreaDesigns
                    For Each originalWebPartAreaSideDesign As WebPartAreaSideDesign In originalWebPartAreaDesign.WebPartAreaSideDesigns
                        originalWebPartAreaSideDesign.WebPartAreaSideDesignId = 0
                    Next
                    If originalWebPartAreaDesign.BackgroundImage IsNot Nothing Then originalWebPartAreaDesign.BackgroundImage.WebSiteThemeBackgroundImageId = 0
                    originalWebPartAreaDesign.WebPartAreaDesignId = 0
                Next
                originalWebMenuDesign.WebMenuDesignId = 0
                originalWebMenuDesign.LastEdited = Nothing
                originalWebMenuDesign.LastEditedBy = 0
                originalWebMenuDesign.Created = Nothing
                originalWebMenuDesign.CreatedBy = 0
                copyWebMenuDesignList.Add(originalWebMenuDesign)
            Next
            Return copyWebMenuDesignList
        End Function

        ''' <summary>
        ''' Creates any missing area among the seven types, with its side designs in place, so the
        ''' typed area properties and the CSS generator can dereference them. Each assignment
        ''' appends the new area, because its type was absent.
        ''' </summary>
        Public Sub EnsureChildObjectsAreNotNothing()
            If WebMenuAreaDesign Is Nothing Then
                Dim newWebPartAreaDesign As WebPartAreaDesign = WebPartAreaDesign.Create(Provider)
                newWebPartAreaDesign.WebPartAreaType = WebPartAreaDesign.AreaType.WebMenu
                newWebPartAreaDesign.EnsureChildObjectsAreNotNothing()
                WebMenuAreaDesign = newWebPartAreaDesign
            End If
            If NormalItemDesign Is Nothing Then
                Dim newWebPartAreaDesign As WebPartAreaDesign = WebPartAreaDesign.Create(Provider)
                newWebPartAreaDesign.WebPartAreaType = WebPartAreaDesign.AreaType.NormalItem
                newWebPartAreaDesign.EnsureChildObjectsAreNotNothing()
                NormalItemDesign = newWebPartAreaDesign
            End If
            If HoverItemDesign Is Nothing Then
                Dim newWebPartAreaDesign As WebPartAreaDesign = WebPartAreaDesign.Create(Provider)
                newWebPartAreaDesign.WebPartAreaType = WebPartAreaDesign.AreaType.HoverItem
                newWebPartAreaDesign.EnsureChildObjectsAreNotNothing()
                HoverItemDesign = newWebPartAreaDesign
            End If
            If ActiveItemDesign Is Nothing Then
                Dim newWebPartAreaDesign As WebPartAreaDesign = WebPartAreaDesign.Create(Provider)
                newWebPartAreaDesign.WebPartAreaType = WebPartAreaDesign.AreaType.ActiveItem
                newWebPartAreaDesign.EnsureChildObjectsAreNotNothing()
                ActiveItemDesign = newWebPartAreaDesign
            End If
            If DisabledItemDesign Is Nothing Then
                Dim newWebPartAreaDesign As WebPartAreaDesign = WebPartAreaDesign.Create(Provider)
                newWebPartAreaDesign.WebPartAreaType = WebPartAreaDesign.AreaType.DisabledItem
                newWebPartAreaDesign.EnsureChildObjectsAreNotNothing()
                DisabledItemDesign = newWebPartAreaDesign
            End If
            If FirstItemDesign Is Nothing Then
                Dim newWebPartAreaDesign As WebPartAreaDesign = WebPartAreaDesign.Create(Provider)
                newWebPartAreaDesign.WebPartAreaType = WebPartAreaDesign.AreaType.FirstItem
                newWebPartAreaDesign.EnsureChildObjectsAreNotNothing()
                FirstItemDesign = newWebPartAreaDesign
            End If
            If LastItemDesign Is Nothing Then
                Dim newWebPartAreaDesign As WebPartAreaDesign = WebPartAreaDesign.Create(Provider)
                newWebPartAreaDesign.WebPartAreaType = WebPartAreaDesign.AreaType.LastItem
                newWebPartAreaDesign.EnsureChildObjectsAreNotNothing()
                LastItemDesign = newWebPartAreaDesign
            End If
        End Sub

        ''' <summary>Check if a web wart design with given name already exists</summary>
        Public Shared Function CheckName(ByVal provider As Provider, ByVal WebMenuDesignId As Integer, ByVal name As String) As Boolean
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return provider.WebMenuDesign.CheckName(WebMenuDesignId, name)
        End Function

        ''' <summary>
        ''' Stores each area under this design's id. Areas switched off by the hover, active or
        ''' disabled flags, or by UseFirstLastItems, are deleted by id instead of saved and stay in
        ''' the in-memory list. For kept areas the order matters: the area is saved to get its id,
        ''' then its background images and sides take that id as parent.
        ''' </summary>
        Public Sub SaveChildren()
            For Each webPartAreaDesign As WebPartAreaDesign In WebPartAreaDesigns
                'Delete hovering or active design if they arent used
                If (webPartAreaDesign.WebPartAreaType = WebPartAreaDesign.AreaType.HoverItem AndAlso Not UseHoverItemDesign) OrElse
                (webPartAreaDesign.WebPartAreaType = WebPartAreaDesign.AreaType.ActiveItem AndAlso Not UseActiveItemDesign) OrElse
                    (webPartAreaDesign.WebPartAreaType = WebPartAreaDesign.AreaType.DisabledItem AndAlso Not UseDisabledItemDesign) Then
                    WebPartAreaDesign.Delete(Provider, webPartAreaDesign.WebPartAreaDesignId)
                    Continue For
                End If

                'First last items not used
                If (webPartAreaDesign.WebPartAreaType = WebPartAreaDesign.AreaType.FirstItem OrElse webPartAreaDesign.WebPartAreaType = WebPartAreaDesign.AreaType.LastItem) AndAlso Not UseFirstLastItems Then
                    WebPartAreaDesign.Delete(Provider, webPartAreaDesign.WebPartAreaDesignId)
                    Continue For
                End If

                ' ParentId and ParentType are always overwritten here. This is how SaveDraft moves
                ' areas loaded from a draft onto the live design.
                webPartAreaDesign.ParentId = WebMenuDesignId
                webPartAreaDesign.ParentType = NodeType.WebMenu
                webPartAreaDesign.WebPartAreaDesignId = WebPartAreaDesign.Save(Provider, webPartAreaDesign)
                SaveAreaBackgroundImages(Provider, webPartAreaDesign)
                ' Makes sure the side designs exist before they are saved, so an area never stored
                ' before still gets its sides.
                webPartAreaDesign.EnsureChildObjectsAreNotNothing()
                For Each webPartAreaSideDesign As WebPartAreaSideDesign In webPartAreaDesign.WebPartAreaSideDesigns
                    webPartAreaSideDesign.WebPartAreaDesignId = webPartAreaDesign.WebPartAreaDesignId
                    webPartAreaSideDesign.WebPartAreaSideDesignId = WebPartAreaSideDesign.Save(Provider, webPartAreaSideDesign)
                Next
            Next
        End Sub

        ''' <summary>
        ''' First stores every image currently on the area under the area's id. It then keeps that
        ''' set, sets the property to Nothing and walks what the property returns next, deleting any
        ''' image there whose id is not in the kept set.
        ''' </summary>
        Public Shared Sub SaveAreaBackgroundImages(provider As Provider, webPartAreaDesign As WebPartAreaDesign)
            For Each webPartAreaDesignBackgroundImage In webPartAreaDesign.BackgroundImages
                webPartAreaDesignBackgroundImage.ParentId = webPartAreaDesign.WebPartAreaDesignId
                webPartAreaDesignBackgroundImage.ParentType = NodeType.WebPartArea
                webPartAreaDesignBackgroundImage.Save()
            Next

            ' The set just saved is what tells images still on the area apart from those no longer
            ' on it.
            Dim areaImages As GartaNiaObjectList(Of WebSiteThemeBackgroundImage) = webPartAreaDesign.BackgroundImages
            webPartAreaDesign.BackgroundImages = Nothing
            For Each webPartAreaDesignBackgroundImage In webPartAreaDesign.BackgroundImages
                If Not areaImages.ContainsId(webPartAreaDesignBackgroundImage.WebSiteThemeBackgroundImageId) Then
                    WebSiteThemeBackgroundImage.Delete(provider, webPartAreaDesignBackgroundImage.WebSiteThemeBackgroundImageId)
                End If
            Next
        End Sub

        ''' <summary>
        ''' Deletes each area's sides before the area itself, by id, and leaves the in-memory list
        ''' unchanged. Background images are not touched here.
        ''' </summary>
        Public Sub RemoveChildren()
            For Each webPartAreaDesign As WebPartAreaDesign In WebPartAreaDesigns
                webPartAreaDesign.EnsureChildObjectsAreNotNothing()
                For Each webPartAreaSideDesign As WebPartAreaSideDesign In webPartAreaDesign.WebPartAreaSideDesigns
                    WebPartAreaSideDesign.Delete(Provider, webPartAreaSideDesign.WebPartAreaSideDesignId)
                Next
                WebPartAreaDesign.Delete(Provider, webPartAreaDesign.WebPartAreaDesignId)
            Next
        End Sub

        ''' <summary>
        ''' Writes a draft copy of the whole branch and returns its top level. Every level is copied
        ''' with zeroed ids and stored through SaveDraftWebMenuDesign, which marks it as a draft and
        ''' links it to the previous one.
        ''' </summary>
        Public Function CreateDraft(provider As Provider) As WebMenuDesign
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Dim topLevel As WebMenuDesign = Nothing
            ' Starts as the live design's id, so the top draft records which live design it
            ' copies. After each save it holds the id of the draft just written.
            Dim parentMenuId As Integer = WebMenuDesignId
            Dim saveList As GartaNiaObjectList(Of WebMenuDesign) = LoadBranchById(provider, WebMenuDesignId, False)
            ' Branch entries are taken in order, each sub-level being chained to the draft saved
            ' before it. For example, live 10 (level 0) and 11 (level 1) become a draft saved as
            ' 20 with ParentWebMenuDesignId 10, then 21 with ParentId and ParentWebMenuDesignId
            ' 20.
            For Each WebMenuDesign As WebMenuDesign In saveList
                ' Areas are read while the menu still has its live id. Their ids, and those of
                ' their sides and background images, are then zeroed, the same state as objects
                ' that were never saved.
                For Each webPartAreaDesign As WebPartAreaDesign In WebMenuDesign.WebPartAreaDesigns
                    For Each webPartAreaSideDesign As WebPartAreaSideDesign In webPartAreaDesign.WebPartAreaSideDesigns
                        webPartAreaSideDesign.WebPartAreaSideDesignId = 0
                    Next
                    For Each backgroundImage In webPartAreaDesign.BackgroundImages
                        backgroundImage.WebSiteThemeBackgroundImageId = 0
                    Next
                    webPartAreaDesign.WebPartAreaDesignId = 0
                Next
                WebMenuDesign.WebMenuDesignId = 0
                parentMenuId = WebMenuDesign.SaveDraftWebMenuDesign(parentMenuId)
                If WebMenuDesign.Level = 0 Then
                    topLevel = WebMenuDesign
                End If
            Next
            ' Nothing if the branch holds no level 0 entry.
            Return topLevel
        End Function

        ''' <summary>
        ''' Promotes a draft to live. ParentId -1 marks a draft with no live counterpart: it is kept
        ''' under its own id and its sub-levels are re-chained. Otherwise the live design named by
        ''' ParentWebMenuDesignId takes over the draft's settings and areas under its own id, its
        ''' old sub-levels are replaced by the draft's, and the draft's top row is deleted.
        ''' </summary>
        Public Sub SaveDraft()
            ' Both ids are captured before the properties are reset, because ParentWebMenuDesignId
            ' is set to 0 and WebMenuDesignId is switched further down.
            Dim draftWebMenuDesignId As Integer = WebMenuDesignId
            Dim liveWebMenuDesignId As Integer = ParentWebMenuDesignId
            Dim newDraft As Boolean = False
            If ParentId = -1 Then
                'New draft
                newDraft = True
            End If
            If newDraft Then
                'saving new draft created
                Dim lastParentId As Integer = draftWebMenuDesignId
                ' A new draft keeps its row id. Only the draft markers and edit fields are cleared
                ' before Save stores it together with its areas.
                ParentId = 0
                Draft = False
                LastEdited = Nothing
                LastEditedBy = 0
                ParentWebMenuDesignId = 0
                Save()

                ' Each sub-level is re-parented to the one saved before it, starting from this
                ' design's id, and loses its draft markers.
                Dim liveMenuDesignList As GartaNiaObjectList(Of WebMenuDesign) = WebMenuDesign.LoadBranchById(Provider, draftWebMenuDesignId, False)
                For Each liveMenuDesign In liveMenuDesignList
                    If liveMenuDesign.Level = 0 Then Continue For
                    liveMenuDesign.ParentId = lastParentId
                    liveMenuDesign.Draft = False
                    liveMenuDesign.LastEdited = Nothing
                    liveMenuDesign.LastEditedBy = 0
                    liveMenuDesign.ParentWebMenuDesignId = 0
                    liveMenuDesign.Save()
                    lastParentId = liveMenuDesign.WebMenuDesignId
                Next

            Else
                'Existing draft saved
                'delete all the drafted part of the old tree
                For Each liveMenuDesign In WebMenuDesign.LoadBranchById(Provider, liveWebMenuDesignId, False)
                    ' Only the live sub-levels are deleted. The live top row stays and is
                    ' overwritten below, so the live id survives the update.
                    If liveMenuDesign.Level = 0 Then Continue For
                    liveMenuDesign.Delete()
                Next
                'update the first level to be the version live
                Dim parentMenuId As Integer = liveWebMenuDesignId
                ' This object becomes the live top row: its draft markers are cleared and, just
                ' below, its id is switched to the live id, so the Save that follows overwrites
                ' the live row with the draft's settings.
                ParentId = 0
                Draft = False
                ParentWebMenuDesignId = 0
                'getting the areas that belong to the new draft
                WebMenuDesignId = liveWebMenuDesignId
                _WebPartAreaDesigns = Nothing
                ' WebMenuDesignId was switched to the live id just above, before RemoveChildren
                ' and Save. The cached list was dropped, so RemoveChildren deletes the areas and
                ' sides stored under the live id.
                RemoveChildren()
                ' The list is refilled with the areas stored under the draft. Save then runs
                ' SaveChildren, which rewrites their ParentId to the live id and so moves them off
                ' the draft before the draft row is deleted.
                WebPartAreaDesigns.Clear()
                WebPartAreaDesigns.AddRange(WebPartAreaDesign.LoadByParentId(Provider, draftWebMenuDesignId, NodeType.WebMenu))
                Save()
                'update the rest to be the changes of the draft
                For Each draftWebMenuDesign In WebMenuDesign.LoadBranchById(Provider, draftWebMenuDesignId, False)
                    ' Draft sub-levels are not copied but re-parented onto the live chain,
                    ' starting from the live top id, each one under the level saved before it.
                    If draftWebMenuDesign.Level = 0 Then Continue For
                    draftWebMenuDesign.ParentId = parentMenuId
                    draftWebMenuDesign.Draft = False
                    draftWebMenuDesign.ParentWebMenuDesignId = 0
                    draftWebMenuDesign.Save()
                    parentMenuId = draftWebMenuDesign.WebMenuDesignId
                Next
                'delete the draft init
                WebMenuDesign.Delete(Provider, draftWebMenuDesignId)
            End If
        End Sub

        ''' <summary>
        ''' Recurses one provider load per level up the ParentId chain. A ParentId below 1 ends the
        ''' walk at the current design, and a parent that cannot be loaded ends it with Nothing.
        ''' </summary>
        Private Function GetTopLevelDesign(webMenuDesign As WebMenuDesign) As WebMenuDesign
            If webMenuDesign.ParentId < 1 Then Return webMenuDesign
            Dim parentMenuDesign As WebMenuDesign = WebMenuDesign.LoadById(Provider, webMenuDesign.ParentId)
            If parentMenuDesign IsNot Nothing Then
                Return GetTopLevelDesign(parentMenuDesign)
            End If
            Return Nothing
        End Function

        ''' <summary>
        ''' Only sub-levels get the passed id as ParentId, while the top level keeps its own. The
        ''' row is marked as a draft, its edit fields are cleared, and the id assigned by Save is
        ''' returned so the caller can chain the next level.
        ''' </summary>
        Private Function SaveDraftWebMenuDesign(parentWebMenuDesignId As Integer) As Integer
            If Level > 0 Then
                ParentId = parentWebMenuDesignId
            End If
            ParentWebMenuDesignId = parentWebMenuDesignId
            LastEdited = Nothing
            LastEditedBy = 0
            Draft = True
            Save()
            Return WebMenuDesignId
        End Function

        ''' <summary>
        ''' The ByRef lists are the export's shared collections. In each template, file references
        ''' are rewritten before colour classes, and the two patterns match different attributes
        ''' (img src and class).
        ''' </summary>
        Private Sub PrepareItemTemplatesForExport(provider As Provider, ByRef webFileList As List(Of WebFile), ByRef webColorTypeList As GartaNiaObjectList(Of WebColorType))
            NormalItemTemplate = ReplaceItemTemplateSrcWithGuid(provider, NormalItemTemplate, webFileList)
            NormalItemTemplate = ReplaceItemTemplateColorTypeIdWithGuid(provider, NormalItemTemplate, webColorTypeList)
            HoverItemTemplate = ReplaceItemTemplateSrcWithGuid(provider, HoverItemTemplate, webFileList)
            HoverItemTemplate = ReplaceItemTemplateColorTypeIdWithGuid(provider, HoverItemTemplate, webColorTypeList)
            ActiveItemTemplate = ReplaceItemTemplateSrcWithGuid(provider, ActiveItemTemplate, webFileList)
            ActiveItemTemplate = ReplaceItemTemplateColorTypeIdWithGuid(provider, ActiveItemTemplate, webColorTypeList)
            DisabledItemTemplate = ReplaceItemTemplateSrcWithGuid(provider, DisabledItemTemplate, webFileList)
            DisabledItemTemplate = ReplaceItemTemplateColorTypeIdWithGuid(provider, DisabledItemTemplate, webColorTypeList)
        End Sub

        ''' <summary>
        ''' Passing each property ByRef makes Visual Basic write the rewritten string back into the
        ''' property after every call. Any unknown GUID throws and aborts the whole import.
        ''' </summary>
        Private Shared Sub PrepareItemTemplateForImport(provider As Provider, ByRef webMenuDesignToImport As WebMenuDesign)
            ReplaceItemTemplateSrcWithId(provider, webMenuDesignToImport.NormalItemTemplate)
            ReplaceItemTemplateColorGuidWithId(provider, webMenuDesignToImport.NormalItemTemplate)
            ReplaceItemTemplateSrcWithId(provider, webMenuDesignToImport.HoverItemTemplate)
            ReplaceItemTemplateColorGuidWithId(provider, webMenuDesignToImport.HoverItemTemplate)
            ReplaceItemTemplateSrcWithId(provider, webMenuDesignToImport.ActiveItemTemplate)
            ReplaceItemTemplateColorGuidWithId(provider, webMenuDesignToImport.ActiveItemTemplate)
            ReplaceItemTemplateSrcWithId(provider, webMenuDesignToImport.DisabledItemTemplate)
            ReplaceItemTemplateColorGuidWithId(provider, webMenuDesignToImport.DisabledItemTemplate)
        End Sub

        ''' <summary>
        ''' Builds one design from a WebMenuDesign element and recurses into nested WebMenuDesign
        ''' children, adding each level to webMenuDesignList parent first. Only area elements that
        ''' pass CheckWebPartDesignAreaTypeToImport are kept, missing required areas are filled in,
        ''' template GUIDs are mapped to local ids, and the ids, audit fields and ParentId are reset
        ''' so SaveImportedMenuDesignList can chain the levels.
        ''' </summary>
        Private Shared Sub GetImportedWebMenuDesign(provider As Provider, ByVal webMenuDesignName As String, importedWebFilesList As GartaNiaObjectList(Of WebFile), gartaNiaWebMenuDesignChildNode As XmlNode, webMenuDesignList As GartaNiaObjectList(Of WebMenuDesign), ByRef webSerializableObject As WebSerializableObject)
            Dim xd As XmlDocument = New XmlDocument()
            ' The element is copied into its own document, so FromXmlWithDefault and the area
            ' import work on a standalone root.
            xd.LoadXml(gartaNiaWebMenuDesignChildNode.OuterXml)

            xd.LoadXml(gartaNiaWebMenuDesignChildNode.OuterXml)

            Dim rootElement As XmlElement = xd.DocumentElement
            Dim currentWebMenuDesign As WebMenuDesign = FromXmlWithDefault(provider, rootElement, webSerializableObject)
            currentWebMenuDesign.Name = webMenuDesignName
            For Each webPartAreaDesignChild As XmlNode In rootElement.ChildNodes
                If webPartAreaDesignChild.Name = "WebPartAreaDesign" Then
                    ' Areas of unknown, non-exportable or already imported types are dropped, so
                    ' each type appears at most once.
                    If CheckWebPartDesignAreaTypeToImport(currentWebMenuDesign.WebPartAreaDesigns, webPartAreaDesignChild.OuterXml) Then
                        currentWebMenuDesign.WebPartAreaDesigns.Add(WebPartAreaDesign.ImportFromXml(provider, importedWebFilesList, webPartAreaDesignChild.OuterXml, False, webSerializableObject, NodeType.WebMenu, False))
                    End If
                End If
            Next

            ' Runs after the areas are read, so default areas are added only for types still
            ' missing.
            CheckImportedWebMenuDesignIntegrity(provider, currentWebMenuDesign, webSerializableObject)

            PrepareItemTemplateForImport(provider, currentWebMenuDesign)

            currentWebMenuDesign.WebMenuDesignId = 0
            currentWebMenuDesign.Created = Nothing
            currentWebMenuDesign.CreatedBy = 0
            currentWebMenuDesign.LastEdited = Nothing
            currentWebMenuDesign.LastEditedBy = 0
            currentWebMenuDesign.ParentId = 0
            webMenuDesignList.Add(currentWebMenuDesign)

            'getting the recursivly the submenus
            For Each gartaNiaWebMenuDesignChildNodeChild As XmlNode In gartaNiaWebMenuDesignChildNode.ChildNodes
                ' Sub-menus nest inside their parent's element, so the recursion visits levels
                ' top-down and keeps the list in parent-before-child order.
                If gartaNiaWebMenuDesignChildNodeChild.Name = "WebMenuDesign" Then
                    GetImportedWebMenuDesign(provider, gartaNiaWebMenuDesignChildNodeChild.Attributes("name").Value, importedWebFilesList, gartaNiaWebMenuDesignChildNodeChild, webMenuDesignList, webSerializableObject)
                End If
            Next
        End Sub

        ''' <summary>
        ''' Parses the area element on its own to read webPartAreaType. Any parse or read failure
        ''' means rejection instead of aborting the import. A type is accepted only if it is a
        ''' defined AreaType member carrying WebMenuDesignAreaTypeAttribute and is not already in
        ''' the list.
        ''' </summary>
        Private Shared Function CheckWebPartDesignAreaTypeToImport(ByRef importetWebPartAreaDesigns As GartaNiaObjectList(Of WebPartAreaDesign), webPartAreaDesignXmlString As String) As Boolean
            Try
                'Check if the areaType exists in the enum and is allowed to be exported
                Dim webPartAreaDesignAreaTypeToImport As WebPartAreaDesign.AreaType
                Dim xmlDocument As New XmlDocument
                xmlDocument.LoadXml(webPartAreaDesignXmlString)
                Dim xmlElement = xmlDocument.DocumentElement
                webPartAreaDesignAreaTypeToImport = CType(SerializableObject.GetInteger(xmlElement, "webPartAreaType"), WebPartAreaDesign.AreaType)
                'Check if the web part design type exists in the enum
                If Not [Enum].IsDefined(GetType(WebPartAreaDesign.AreaType), webPartAreaDesignAreaTypeToImport) Then Return False
                'Check if the web part design type can be exported
                Dim menuDesignEnumTypes As GartaNiaObjectList(Of WebPartAreaDesign.AreaType) = GetWebMenuDesignAreaTypesFromEnum(False)
                If menuDesignEnumTypes.Where(Function(enumValue) enumValue = webPartAreaDesignAreaTypeToImport).Count = 0 Then Return False
                'Check if the web part design type belongs to already imported objects
                If importetWebPartAreaDesigns.Where(Function(x) x.WebPartAreaType = webPartAreaDesignAreaTypeToImport).Count > 0 Then Return False

                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Reflects over the AreaType fields: mandatory True selects members marked with
        ''' WebMenuDesignMandatoryAttribute, and False those marked with
        ''' WebMenuDesignAreaTypeAttribute. The result follows the order Enum.GetValues returns.
        ''' </summary>
        Private Shared Function GetWebMenuDesignAreaTypesFromEnum(mandatory As Boolean) As GartaNiaObjectList(Of WebPartAreaDesign.AreaType)
            Dim webMenuDesignAreaTypes As New GartaNiaObjectList(Of WebPartAreaDesign.AreaType)
            'Get all values from the enum into container
            Dim tp As Type = GetType(WebPartAreaDesign.AreaType)
            Dim arr As Array = [Enum].GetValues(tp)
            For Each enumValue As WebPartAreaDesign.AreaType In arr
                If mandatory Then
                    'Check if the enum label has the MandatoryEnumLabel attribute and will only return it in that case
                    If Attribute.GetCustomAttribute(tp.GetField(enumValue.ToString()), GetType(WebMenuDesignMandatoryAttribute)) IsNot Nothing Then
                        webMenuDesignAreaTypes.Add(enumValue)
                    End If
                Else
                    'Check if the enum label has the ExportableEnumLabel attribute and will only return it in that case
                    If Attribute.GetCustomAttribute(tp.GetField(enumValue.ToString()), GetType(WebMenuDesignAreaTypeAttribute)) IsNot Nothing Then
                        webMenuDesignAreaTypes.Add(enumValue)
                    End If
                End If
            Next
            Return webMenuDesignAreaTypes
        End Function

        ''' <summary>
        ''' Adds a default area for each required type that is missing, and also for the first/last,
        ''' active and hover types when their flags are on. Each addition sets
        ''' SerializationProblemExist, so ImportFromXml reports the menu as partly imported even
        ''' though it completes.
        ''' </summary>
        Private Shared Sub CheckImportedWebMenuDesignIntegrity(ByRef provider As Provider, ByRef webMenuDesign As WebMenuDesign, ByRef webSerializableObject As WebSerializableObject)
            'Check if the mandatory items are in the objects. If not add them
            For Each mandatoryType In GetWebMenuDesignAreaTypesFromEnum(True)
                If webMenuDesign.WebPartAreaDesigns.Where(Function(item) item.WebPartAreaType = mandatoryType).Count <= 0 Then
                    webMenuDesign.WebPartAreaDesigns.Add(WebPartAreaDesign.GetWebPartAreaDesignObject(provider, NodeType.WebMenu, mandatoryType))
                    webSerializableObject.SerializationProblemExist = True
                End If
            Next
            If webMenuDesign.UseFirstLastItems Then
                If webMenuDesign.WebPartAreaDesigns.Where(Function(item) item.WebPartAreaType = WebPartAreaDesign.AreaType.FirstItem).Count = 0 Then
                    webMenuDesign.WebPartAreaDesigns.Add(WebPartAreaDesign.GetWebPartAreaDesignObject(provider, NodeType.WebMenu, WebPartAreaDesign.AreaType.FirstItem))
                    webSerializableObject.SerializationProblemExist = True
                End If
                If webMenuDesign.WebPartAreaDesigns.Where(Function(item) item.WebPartAreaType = WebPartAreaDesign.AreaType.LastItem).Count = 0 Then
                    webMenuDesign.WebPartAreaDesigns.Add(WebPartAreaDesign.GetWebPartAreaDesignObject(provider, NodeType.WebMenu, WebPartAreaDesign.AreaType.LastItem))
                    webSerializableObject.SerializationProblemExist = True
                End If
            End If
            If webMenuDesign.UseActiveItemDesign Then
                If webMenuDesign.WebPartAreaDesigns.Where(Function(item) item.WebPartAreaType = WebPartAreaDesign.AreaType.ActiveItem).Count = 0 Then
                    webMenuDesign.WebPartAreaDesigns.Add(WebPartAreaDesign.GetWebPartAreaDesignObject(provider, NodeType.WebMenu, WebPartAreaDesign.AreaType.ActiveItem))
                    webSerializableObject.SerializationProblemExist = True
                End If
            End If
            If webMenuDesign.UseHoverItemDesign Then
                If webMenuDesign.WebPartAreaDesigns.Where(Function(item) item.WebPartAreaType = WebPartAreaDesign.AreaType.HoverItem).Count = 0 Then
                    webMenuDesign.WebPartAreaDesigns.Add(WebPartAreaDesign.GetWebPartAreaDesignObject(provider, NodeType.WebMenu, WebPartAreaDesign.AreaType.HoverItem))
                    webSerializableObject.SerializationProblemExist = True
                End If
            End If
        End Sub

        ''' <summary>
        ''' Saves the levels in list order and parents each one to the level saved just before it,
        ''' so index 0 becomes a top design and index 2 gets index 1's new id as ParentId. For each
        ''' area, the background, end and shadow colour GUIDs are mapped to local colour type ids
        ''' before it is saved. Its sides, with border colours mapped, and its background images
        ''' then take the area's new id.
        ''' </summary>
        Private Shared Sub SaveImportedMenuDesignList(provider As Provider, webMenuDesignList As GartaNiaObjectList(Of WebMenuDesign))
            For webMenuLevel As Integer = 0 To webMenuDesignList.Count - 1
                If webMenuLevel = 0 Then
                    webMenuDesignList(webMenuLevel).ParentId = 0
                Else
                    webMenuDesignList(webMenuLevel).ParentId = webMenuDesignList(webMenuLevel - 1).WebMenuDesignId
                End If
                ' Save also runs SaveChildren, so the areas are first stored under this id, then
                ' saved again below with the mapped colour ids.
                webMenuDesignList(webMenuLevel).Save()

                For Each webPartAreaDesign As WebPartAreaDesign In webMenuDesignList(webMenuLevel).WebPartAreaDesigns
                    webPartAreaDesign.ParentId = webMenuDesignList(webMenuLevel).WebMenuDesignId
                    webPartAreaDesign.ParentType = NodeType.WebMenu
                    ' A GUID with no local colour type leaves the id already on the area
                    ' unchanged. The same holds for the other colour lookups.
                    Dim bufferWebColorType As WebColorType = WebColorType.LoadByGuid(provider, webPartAreaDesign.BackgroundColorGuid)
                    If bufferWebColorType IsNot Nothing Then
                        webPartAreaDesign.BackgroundColorTypeId = bufferWebColorType.WebColorTypeId
                    End If
                    bufferWebColorType = WebColorType.LoadByGuid(provider, webPartAreaDesign.BackgroundEndColorGuid)
                    If bufferWebColorType IsNot Nothing Then
                        webPartAreaDesign.BackgroundEndColorTypeId = bufferWebColorType.WebColorTypeId
                    End If
                    bufferWebColorType = WebColorType.LoadByGuid(provider, webPartAreaDesign.ShadowColorGuid)
                    If bufferWebColorType IsNot Nothing Then
                        webPartAreaDesign.ShadowColorTypeId = bufferWebColorType.WebColorTypeId
                    End If


                    ' Saving after the mapping is what stores the local colour ids on the area.
                    webPartAreaDesign.Save()

                    For Each webPartAreaSideDesign As WebPartAreaSideDesign In webPartAreaDesign.WebPartAreaSideDesigns
                        ' Sides take the area id assigned by the save just above.
                        webPartAreaSideDesign.WebPartAreaDesignId = webPartAreaDesign.WebPartAreaDesignId
                        bufferWebColorType = WebColorType.LoadByGuid(provider, webPartAreaSideDesign.BorderColorGuid)
                        If bufferWebColorType IsNot Nothing Then
                            webPartAreaSideDesign.BorderColorTypeId = bufferWebColorType.WebColorTypeId
                        End If
                        webPartAreaSideDesign.Save()
                    Next
                    For Each webPartAreaDesignBackgroundImage In webPartAreaDesign.BackgroundImages
                        webPartAreaDesignBackgroundImage.ParentId = webPartAreaDesign.WebPartAreaDesignId
                        webPartAreaDesignBackgroundImage.ParentType = NodeType.WebPartArea
                        webPartAreaDesignBackgroundImage.Save()
                    Next
                Next
            Next
        End Sub


        ''' <summary>
        ''' Exports only the direct children from the branch, those whose ParentId equals this id.
        ''' Each child's ExportToXml recurses into its own children, so deeper levels arrive nested.
        ''' A branch of one entry means there are no sub-menus.
        ''' </summary>
        Private Sub SerializeSubMenuDesigns(webMenuDesignXmlDocument As XmlDocument, webFileList As List(Of WebFile), ByRef webMenuDesignXmlElement As XmlElement)
            Dim webMenuDesigns As GartaNiaObjectList(Of WebMenuDesign) = WebMenuDesign.LoadBranchById(Provider, WebMenuDesignId)
            If webMenuDesigns.Count <= 1 Then Return
            For Each webMenuDesign As WebMenuDesign In webMenuDesigns
                If webMenuDesign.WebMenuDesignId <> WebMenuDesignId AndAlso webMenuDesign.ParentId = WebMenuDesignId Then
                    Dim xdf As XmlDocumentFragment = webMenuDesignXmlDocument.CreateDocumentFragment()
                    ' Nested mode: the same document and the same file list, so files are
                    ' collected once across all levels.
                    xdf.InnerXml = webMenuDesign.ExportToXml(Provider, webMenuDesignXmlDocument, webFileList)
                    ' The child's _ExportWebColorTypeList, set during its export, is merged here
                    ' so the top-level export writes one deduplicated colour list.
                    For Each webColorType As WebColorType In webMenuDesign._ExportWebColorTypeList
                        If Not _ExportWebColorTypeList.ContainsId(webColorType.WebColorTypeId) Then
                            _ExportWebColorTypeList.Add(webColorType)
                        End If
                    Next
                    Dim webMenuDesignElement As XmlElement = CType(xdf.FirstChild, XmlElement)
                    'Adding the package to the Xml element given as parameter
                    webMenuDesignXmlElement.AppendChild(webMenuDesignElement)
                End If
            Next
        End Sub

        ''' <summary>
        ''' Clears identity and audit attributes on the exported element only, while the object
        ''' keeps its values. Dates become DateTime.MinValue formatted with the current culture.
        ''' </summary>
        Private Sub SetExportMenuDesignValuesToZero(ByRef webMenuDesignXmlElement As XmlElement)
            If webMenuDesignXmlElement.HasAttribute("webMenuDesignId") Then
                webMenuDesignXmlElement.Attributes("webMenuDesignId").Value = "0"
            End If
            If webMenuDesignXmlElement.HasAttribute("created") Then
                webMenuDesignXmlElement.Attributes("created").Value = DateTime.MinValue.ToString()
            End If
            If webMenuDesignXmlElement.HasAttribute("createdBy") Then
                webMenuDesignXmlElement.Attributes("createdBy").Value = "0"
            End If
            If webMenuDesignXmlElement.HasAttribute("lastEdited") Then
                webMenuDesignXmlElement.Attributes("lastEdited").Value = DateTime.MinValue.ToString()
            End If
            If webMenuDesignXmlElement.HasAttribute("lastEditedBy") Then
                webMenuDesignXmlElement.Attributes("lastEditedBy").Value = "0"
            End If
            If webMenuDesignXmlElement.HasAttribute("parentId") Then
                webMenuDesignXmlElement.Attributes("parentId").Value = "0"
            End If
        End Sub

        ''' <summary>
        ''' Preview selector. With $area$ replaced, a NormalItem area gives
        ''' div.design_wmnormalitem_preview, and the container gives div.design_wm_preview.
        ''' </summary>
        Public Function GetCssStyles(appRoot As String, relativePath As String) As String
            Return GetCssStyles("div." & "design_wm$area$" & "_preview", True, appRoot, relativePath)
        End Function

        Public Function GetCssStyles(cssClassTemplate As String, isPreview As Boolean, appRoot As String, relativePath As String) As String
            Return GetCssStylesByWebMenuDesignId(cssClassTemplate, isPreview, appRoot, relativePath)
        End Function

        ''' <summary>
        ''' Emits one CSS rule per area, in list order. First and last item areas, emitted only when
        ''' UseFirstLastItems is on, get a rule with just the leading or trailing side for the
        ''' orientation. Every other area gets a full rule with float, margins, padding, borders,
        ''' radii, shadow, background and size limits.
        ''' </summary>
        Private Function GetCssStylesByWebMenuDesignId(cssClassTemplate As String, isPreview As Boolean, appRoot As String, relativePath As String) As String
            Dim stringBuilder As New StringBuilder(String.Empty)
            ' In preview the area name is inserted bare, and otherwise with .wm in front, such as
            ' .wmhoveritem.
            Dim wm As String = If(isPreview, "", ".wm")
            For Each webPartAreaDesign As WebPartAreaDesign In WebPartAreaDesigns

                If webPartAreaDesign.WebPartAreaType = WebPartAreaDesign.AreaType.FirstItem OrElse webPartAreaDesign.WebPartAreaType = WebPartAreaDesign.AreaType.LastItem Then
                    If Not UseFirstLastItems Then Continue For
                    ' A vertical corner of 0 falls back to the horizontal one, giving round
                    ' corners: horizontal 5 with vertical 0 becomes 5px 5px.
                    Dim topVerticalCorner = If(webPartAreaDesign.TopSideDesign.VerticalCorner = 0, webPartAreaDesign.TopSideDesign.HorizontalCorner, webPartAreaDesign.TopSideDesign.VerticalCorner)
                    Dim rightVerticalCorner = If(webPartAreaDesign.RightSideDesign.VerticalCorner = 0, webPartAreaDesign.RightSideDesign.HorizontalCorner, webPartAreaDesign.RightSideDesign.VerticalCorner)
                    Dim bottomVerticalCorner = If(webPartAreaDesign.BottomSideDesign.VerticalCorner = 0, webPartAreaDesign.BottomSideDesign.HorizontalCorner, webPartAreaDesign.BottomSideDesign.VerticalCorner)
                    Dim leftVerticalCorner = If(webPartAreaDesign.LeftSideDesign.VerticalCorner = 0, webPartAreaDesign.LeftSideDesign.HorizontalCorner, webPartAreaDesign.LeftSideDesign.VerticalCorner)

                    ' The selector uses the lowercased area name, such as .wmfirstitem outside
                    ' preview.
                    stringBuilder.AppendLine(cssClassTemplate.Replace("$area$", wm & webPartAreaDesign.WebPartAreaType.ToString.ToLower()))
                    stringBuilder.AppendLine("{")
                    Select Case WebMenuType
                        Case WebMenuType.Vertical
                            'web menu type: vertical
                            stringBuilder.AppendLine("float: none;")
                            stringBuilder.AppendLine("clear: both;")
                            ' Vertical menus stack items, so the first item styles its top edge
                            ' and top corners and the last item its bottom ones. The horizontal
                            ' case does the same for the left and right edges.
                            If webPartAreaDesign.WebPartAreaType = WebPartAreaDesign.AreaType.FirstItem Then
                                stringBuilder.AppendLine(String.Format("margin-top:{0}px;", webPartAreaDesign.TopSideDesign.Margin))
                                stringBuilder.AppendLine(String.Format("padding-top:{0}px;", webPartAreaDesign.TopSideDesign.Padding))
                                stringBuilder.AppendLine(String.Format("border-top:{0}px {1} {2};", webPartAreaDesign.TopSideDesign.BorderSize, webPartAreaDesign.TopSideDesign.BorderStyleToCss, WebStyleSheetColor.GetColorValueByItsIdAndVariant(webPartAreaDesign.TopSideDesign.BorderColorTypeId, CType(webPartAreaDesign.TopSideDesign.BorderColorVariant, WebStyleSheetItemColorVariantType), StyleSheetColors)))
                                stringBuilder.AppendLine(String.Format("border-top-left-radius: {0}px {1}px;", webPartAreaDesign.TopSideDesign.HorizontalCorner, topVerticalCorner))
                                stringBuilder.AppendLine(String.Format("border-top-right-radius: {0}px {1}px;", webPartAreaDesign.RightSideDesign.HorizontalCorner, rightVerticalCorner))
                            End If
                            If webPartAreaDesign.WebPartAreaType = WebPartAreaDesign.AreaType.LastItem Then
                                stringBuilder.AppendLine(String.Format("padding-bottom:{0}px;", webPartAreaDesign.BottomSideDesign.Padding))
                                stringBuilder.AppendLine(String.Format("margin-bottom:{0}px;", webPartAreaDesign.BottomSideDesign.Margin))
                                stringBuilder.AppendLine(String.Format("border-bottom:{0}px {1} {2};", webPartAreaDesign.BottomSideDesign.BorderSize, webPartAreaDesign.BottomSideDesign.BorderStyleToCss, WebStyleSheetColor.GetColorValueByItsIdAndVariant(webPartAreaDesign.BottomSideDesign.BorderColorTypeId, CType(webPartAreaDesign.BottomSideDesign.BorderColorVariant, WebStyleSheetItemColorVariantType), StyleSheetColors)))
                                stringBuilder.AppendLine(String.Format("border-bottom-right-radius: {0}px {1}px;", webPartAreaDesign.BottomSideDesign.HorizontalCorner, bottomVerticalCorner))
                                stringBuilder.AppendLine(String.Format("border-bottom-left-radius: {0}px {1}px;", webPartAreaDesign.LeftSideDesign.HorizontalCorner, leftVerticalCorner))
                            End If
                        Case WebMenuType.Horizontal
                            'web menu area: horizontal
                            If webPartAreaDesign.WebPartAreaType = WebPartAreaDesign.AreaType.FirstItem Then
                                stringBuilder.AppendLine(String.Format("margin-left:{0}px;", webPartAreaDesign.LeftSideDesign.Margin))
                                stringBuilder.AppendLine(String.Format("padding-left:{0}px;", webPartAreaDesign.LeftSideDesign.Padding))
                                stringBuilder.AppendLine(String.Format("border-left:{0}px {1} {2};", webPartAreaDesign.LeftSideDesign.BorderSize, webPartAreaDesign.LeftSideDesign.BorderStyleToCss, WebStyleSheetColor.GetColorValueByItsIdAndVariant(webPartAreaDesign.LeftSideDesign.BorderColorTypeId, CType(webPartAreaDesign.LeftSideDesign.BorderColorVariant, WebStyleSheetItemColorVariantType), StyleSheetColors)))
                                stringBuilder.AppendLine(String.Format("border-top-left-radius: {0}px {1}px;", webPartAreaDesign.TopSideDesign.HorizontalCorner, topVerticalCorner))
                                stringBuilder.AppendLine(String.Format("border-bottom-left-radius: {0}px {1}px;", webPartAreaDesign.LeftSideDesign.HorizontalCorner, leftVerticalCorner))
                            End If
                            If webPartAreaDesign.WebPartAreaType = WebPartAreaDesign.AreaType.LastItem Then
                                stringBuilder.AppendLine(String.Format("padding-right:{0}px;", webPartAreaDesign.RightSideDesign.Padding))
                                stringBuilder.AppendLine(String.Format("margin-right:{0}px;", webPartAreaDesign.RightSideDesign.Margin))
                                stringBuilder.AppendLine(String.Format("border-right:{0}px {1} {2};", webPartAreaDesign.RightSideDesign.BorderSize, webPartAreaDesign.RightSideDesign.BorderStyleToCss, WebStyleSheetColor.GetColorValueByItsIdAndVariant(webPartAreaDesign.RightSideDesign.BorderColorTypeId, CType(webPartAreaDesign.RightSideDesign.BorderColorVariant, WebStyleSheetItemColorVariantType), StyleSheetColors)))
                                stringBuilder.AppendLine(String.Format("border-top-right-radius: {0}px {1}px;", webPartAreaDesign.RightSideDesign.HorizontalCorner, rightVerticalCorner))
                                stringBuilder.AppendLine(String.Format("border-bottom-right-radius: {0}px {1}px;", webPartAreaDesign.BottomSideDesign.HorizontalCorner, bottomVerticalCorner))
                            End If
                        ' Any type other than Vertical or Horizontal throws here, but only when a
                        ' first or last item rule is being emitted.
                        Case Else
                            Throw New Exception("Undefined web menu type")
                    End Select
                    stringBuilder.AppendLine("}")
                Else
                    If webPartAreaDesign.WebPartAreaType = WebPartAreaDesign.AreaType.WebMenu Then
                        stringBuilder.AppendLine(cssClassTemplate.Replace("$area$", ""))
                    Else
                        stringBuilder.AppendLine(cssClassTemplate.Replace("$area$", wm & webPartAreaDesign.WebPartAreaType.ToString.ToLower()))
                    End If
                    stringBuilder.AppendLine("{")
                    ' The container itself gets no float. Item areas float left in horizontal
                    ' menus and stack with clear: both otherwise.
                    If webPartAreaDesign.WebPartAreaType <> WebPartAreaDesign.AreaType.WebMenu Then
                        If WebMenuType = WebMenuType.Horizontal Then
                            stringBuilder.AppendLine("float: left;")
                            stringBuilder.AppendLine("clear: none;")
                        Else
                            stringBuilder.AppendLine("float: none;")
                            stringBuilder.AppendLine("clear: both;")
                        End If
                    End If
                    ' Only the non-preview container gets overflow rules. GetLevel, which reloads
                    ' the branch on each call, returns 1 when the stored Level is 0, so the top
                    ' menu scrolls while deeper levels hide their overflow.
                    If webPartAreaDesign.WebPartAreaType = WebPartAreaDesign.AreaType.WebMenu AndAlso Not isPreview Then
                        If GetLevel() = 1 Then
                            stringBuilder.AppendLine("overflow-y:auto;")
                            stringBuilder.AppendLine("overflow-x:auto;")
                        Else
                            stringBuilder.AppendLine("overflow:hidden;")
                        End If
                    End If
                    ' Shorthand order is top, right, bottom, left, taken from the matching side
                    ' designs.
                    stringBuilder.AppendLine(String.Format("margin:{0}px {1}px {2}px {3}px;", webPartAreaDesign.TopSideDesign.Margin, webPartAreaDesign.RightSideDesign.Margin, webPartAreaDesign.BottomSideDesign.Margin, webPartAreaDesign.LeftSideDesign.Margin))
                    stringBuilder.AppendLine(String.Format("padding:{0}px {1}px {2}px {3}px;", webPartAreaDesign.TopSideDesign.Padding, webPartAreaDesign.RightSideDesign.Padding, webPartAreaDesign.BottomSideDesign.Padding, webPartAreaDesign.LeftSideDesign.Padding))
                    stringBuilder.AppendLine(String.Format("border-top:{0}px {1} {2};", webPartAreaDesign.TopSideDesign.BorderSize, webPartAreaDesign.TopSideDesign.BorderStyleToCss, WebStyleSheetColor.GetColorValueByItsIdAndVariant(webPartAreaDesign.TopSideDesign.BorderColorTypeId, CType(webPartAreaDesign.TopSideDesign.BorderColorVariant, WebStyleSheetItemColorVariantType), StyleSheetColors)))
                    stringBuilder.AppendLine(String.Format("border-right:{0}px {1} {2};", webPartAreaDesign.RightSideDesign.BorderSize, webPartAreaDesign.RightSideDesign.BorderStyleToCss, WebStyleSheetColor.GetColorValueByItsIdAndVariant(webPartAreaDesign.RightSideDesign.BorderColorTypeId, CType(webPartAreaDesign.RightSideDesign.BorderColorVariant, WebStyleSheetItemColorVariantType), StyleSheetColors)))
                    stringBuilder.AppendLine(String.Format("border-bottom:{0}px {1} {2};", webPartAreaDesign.BottomSideDesign.BorderSize, webPartAreaDesign.BottomSideDesign.BorderStyleToCss, WebStyleSheetColor.GetColorValueByItsIdAndVariant(webPartAreaDesign.BottomSideDesign.BorderColorTypeId, CType(webPartAreaDesign.BottomSideDesign.BorderColorVariant, WebStyleSheetItemColorVariantType), StyleSheetColors)))
                    stringBuilder.AppendLine(String.Format("border-left:{0}px {1} {2};", webPartAreaDesign.LeftSideDesign.BorderSize, webPartAreaDesign.LeftSideDesign.BorderStyleToCss, WebStyleSheetColor.GetColorValueByItsIdAndVariant(webPartAreaDesign.LeftSideDesign.BorderColorTypeId, CType(webPartAreaDesign.LeftSideDesign.BorderColorVariant, WebStyleSheetItemColorVariantType), StyleSheetColors)))
                    Dim topVerticalCorner = If(webPartAreaDesign.TopSideDesign.VerticalCorner = 0, webPartAreaDesign.TopSideDesign.HorizontalCorner, webPartAreaDesign.TopSideDesign.VerticalCorner)
                    Dim rightVerticalCorner = If(webPartAreaDesign.RightSideDesign.VerticalCorner = 0, webPartAreaDesign.RightSideDesign.HorizontalCorner, webPartAreaDesign.RightSideDesign.VerticalCorner)
                    Dim bottomVerticalCorner = If(webPartAreaDesign.BottomSideDesign.VerticalCorner = 0, webPartAreaDesign.BottomSideDesign.HorizontalCorner, webPartAreaDesign.BottomSideDesign.VerticalCorner)
                    Dim leftVerticalCorner = If(webPartAreaDesign.LeftSideDesign.VerticalCorner = 0, webPartAreaDesign.LeftSideDesign.HorizontalCorner, webPartAreaDesign.LeftSideDesign.VerticalCorner)
                    ' Horizontal radii come before the slash and vertical radii after, one per
                    ' corner in the order top-left, top-right, bottom-right, bottom-left, taken
                    ' from the top, right, bottom and left sides.
                    stringBuilder.AppendLine(String.Format("border-radius:{0}px {1}px {2}px {3}px / {4}px {5}px {6}px {7}px;", webPartAreaDesign.TopSideDesign.HorizontalCorner, webPartAreaDesign.RightSideDesign.HorizontalCorner, webPartAreaDesign.BottomSideDesign.HorizontalCorner, webPartAreaDesign.LeftSideDesign.HorizontalCorner, topVerticalCorner, rightVerticalCorner, bottomVerticalCorner, leftVerticalCorner))
                    If webPartAreaDesign.DropShadow Then
                        Dim inset As String = If(webPartAreaDesign.ShadowInset, " inset", "")
                        ' Horizontal and vertical offset, blur and spread in px, then the resolved
                        ' shadow colour and the optional inset keyword.
                        stringBuilder.AppendLine(String.Format("box-shadow:{0}px {1}px {2}px {3}px {4}{5};", webPartAreaDesign.Horizontal, webPartAreaDesign.Vertical, webPartAreaDesign.Blur, webPartAreaDesign.Spread, WebStyleSheetColor.GetColorValueByItsIdAndVariant(webPartAreaDesign.ShadowColorTypeId, CType(webPartAreaDesign.ShadowColorVariant, WebStyleSheetItemColorVariantType), StyleSheetColors), inset))
                    End If
                    Dim bgImg As WebSiteThemeBackgroundImage = webPartAreaDesign.GetBackgroundImageObject()
                    ' A generated gradient image is used only when the area has no stored
                    ' background image. With one, only the start colour is written as
                    ' background-color.
                    If webPartAreaDesign.UseGradientBackground Then
                        If bgImg.WebSiteThemeBackgroundImageId = 0 Then
                            ' Image height is MinHeight (at least 1) plus top and bottom padding,
                            ' so MinHeight 30 with paddings 3 and 3 gives height=36. The end
                            ' colour is the fallback behind the repeat-x image, and both colours
                            ' go into the query string in hex form.
                            Dim heigt As Integer = If(webPartAreaDesign.MinHeight < 1, 1, webPartAreaDesign.MinHeight)
                            heigt += webPartAreaDesign.TopSideDesign.Padding + webPartAreaDesign.BottomSideDesign.Padding
                            stringBuilder.AppendLine(String.Format("background: {0} url('{1}') repeat-x top;", WebStyleSheetColor.GetColorValueByItsIdAndVariant(webPartAreaDesign.BackgroundEndColorTypeId, CType(webPartAreaDesign.BackgroundEndColorVariant, WebStyleSheetItemColorVariantType), StyleSheetColors), relativePath & "/Pages/GetVerticalGradientImage.aspx?height=" & heigt.ToString & "&color1=" & WebStyleSheetColor.GetColorValueByItsIdAndVariantHex(webPartAreaDesign.BackgroundColorTypeId, CType(webPartAreaDesign.BackgroundColorVariant, WebStyleSheetItemColorVariantType), StyleSheetColors) & "&color2=" & WebStyleSheetColor.GetColorValueByItsIdAndVariantHex(webPartAreaDesign.BackgroundEndColorTypeId, CType(webPartAreaDesign.BackgroundEndColorVariant, WebStyleSheetItemColorVariantType), StyleSheetColors)))
                        Else
                            stringBuilder.AppendLine(String.Format("background-color: {0};", WebStyleSheetColor.GetColorValueByItsIdAndVariant(webPartAreaDesign.BackgroundColorTypeId, CType(webPartAreaDesign.BackgroundColorVariant, WebStyleSheetItemColorVariantType), StyleSheetColors)))
                        End If
                    Else
                        stringBuilder.AppendLine(String.Format("background: {0};", WebStyleSheetColor.GetColorValueByItsIdAndVariant(webPartAreaDesign.BackgroundColorTypeId, CType(webPartAreaDesign.BackgroundColorVariant, WebStyleSheetItemColorVariantType), StyleSheetColors)))
                    End If
                    ' The background image snippet is added only for a stored image, with an id
                    ' above 0.
                    If bgImg.WebSiteThemeBackgroundImageId > 0 Then
                        stringBuilder.AppendLine(WebSite.GetBackgroundCssSnippet(New WebSiteThemeBackgroundImage() {bgImg}, appRoot, relativePath))
                    End If


                    ' Height limits apply only to the four item states, not to the container or
                    ' the first/last rules. A limit of 0 or less is left out.
                    Dim isApplyAreaHeightTypes As Boolean = {WebPartAreaDesign.AreaType.NormalItem, WebPartAreaDesign.AreaType.HoverItem, WebPartAreaDesign.AreaType.ActiveItem, WebPartAreaDesign.AreaType.DisabledItem}.Contains(webPartAreaDesign.WebPartAreaType)
                    If isApplyAreaHeightTypes Then 'apply to these area types only
                        If webPartAreaDesign.MinHeight > 0 Then
                            stringBuilder.AppendLine(String.Format("min-height: {0}px;", webPartAreaDesign.MinHeight))
                        End If
                        If webPartAreaDesign.MaxHeight > 0 Then
                            stringBuilder.AppendLine(String.Format("max-height: {0}px;", webPartAreaDesign.MaxHeight))
                        End If
                    End If

                    ' Width limits are emitted only for horizontal menus, and only for the same
                    ' four item states.
                    If WebMenuType = WebMenuType.Horizontal Then
                        If isApplyAreaHeightTypes Then 'apply to these area types only
                            If webPartAreaDesign.MinWidth > 0 Then
                                stringBuilder.AppendLine(String.Format("min-width: {0}px;", webPartAreaDesign.MinWidth))
                            End If
                            If webPartAreaDesign.MaxWidth > 0 Then
                                stringBuilder.AppendLine(String.Format("max-width: {0}px;", webPartAreaDesign.MaxWidth))
                            End If
                        End If
                    End If
                    stringBuilder.AppendLine("}")
                End If
            Next
            Return stringBuilder.ToString
        End Function

        ''' <summary>
        ''' Builds a copy that keeps the same ids: WebMenuDesignId and each area's and side's id are
        ''' copied. Because WebMenuDesignId is set first, the typed area setters below load the
        ''' stored areas of that id, and Clear then discards them before fresh area and side objects
        ''' are built from the source's properties.
        ''' </summary>
        Public Function Clone() As WebMenuDesign
            Dim newMenuDesign As WebMenuDesign = Create(Provider)
            newMenuDesign.WebMenuDesignId = WebMenuDesignId
            newMenuDesign.Name = Name
            newMenuDesign.WebSiteThemeId = WebSiteThemeId
            newMenuDesign.NormalItemDesign = NormalItemDesign
            newMenuDesign.UseHoverItemDesign = UseHoverItemDesign
            newMenuDesign.HoverItemDesign = HoverItemDesign
            newMenuDesign.UseActiveItemDesign = UseActiveItemDesign
            newMenuDesign.ActiveItemDesign = ActiveItemDesign
            newMenuDesign.UseDisabledItemDesign = UseDisabledItemDesign
            newMenuDesign.DisabledItemDesign = DisabledItemDesign
            newMenuDesign.UseFirstLastItems = UseFirstLastItems
            newMenuDesign.WebStyleSheetId = WebStyleSheetId
            newMenuDesign.WebPartAreaDesigns.Clear()
            For Each area As WebPartAreaDesign In WebPartAreaDesigns
                'Create an empty webPartAreaDesign object and copy the values one by one, because all the values have to be copied.
                Dim newArea As WebPartAreaDesign = WebPartAreaDesign.Create(Provider)
                newArea.BackgroundColor = area.BackgroundColor
                newArea.BackgroundStartColor = area.BackgroundStartColor
                newArea.BackgroundEndColor = area.BackgroundEndColor
                newArea.BackgroungImagePath = area.BackgroungImagePath
                newArea.WebPartAreaType = area.WebPartAreaType
                newArea.WebPartAreaDesignId = area.WebPartAreaDesignId
                newArea.ParentId = area.ParentId
                newArea.ParentType = area.ParentType
                newArea.Height = area.Height
                newArea.MinHeight = area.MinHeight
                newArea.MaxHeight = area.MaxHeight
                newArea.Width = area.Width
                newArea.MinWidth = area.MinWidth
                newArea.MaxWidth = area.MaxWidth
                newArea.UseVariableHeight = area.UseVariableHeight
                newArea.UseGradientBackground = area.UseGradientBackground
                newArea.DropShadow = area.DropShadow
                newArea.ShadowColor = area.ShadowColor
                newArea.Horizontal = area.Horizontal
                newArea.Vertical = area.Vertical
                newArea.Blur = area.Blur
                newArea.Spread = area.Spread
                'side designs
                For Each sideDesign In area.WebPartAreaSideDesigns
                    Dim newSideDesign As WebPartAreaSideDesign = WebPartAreaSideDesign.Create(Provider)
                    newSideDesign.BorderColor = sideDesign.BorderColor
                    newSideDesign.Padding = sideDesign.Padding
                    newSideDesign.Margin = sideDesign.Margin
                    newSideDesign.BorderSize = sideDesign.BorderSize
                    newSideDesign.BorderStyle = sideDesign.BorderStyle
                    newSideDesign.SideType = sideDesign.SideType
                    newSideDesign.HorizontalCorner = sideDesign.HorizontalCorner
                    newSideDesign.VerticalCorner = sideDesign.VerticalCorner
                    newSideDesign.WebPartAreaSideDesignId = sideDesign.WebPartAreaSideDesignId
                    newSideDesign.WebPartAreaDesignId = sideDesign.WebPartAreaDesignId
                    newArea.WebPartAreaSideDesigns.Add(newSideDesign)
                Next
                ' A type already present is replaced, so the clone ends with one area per type. If
                ' the source has duplicates, the last one wins.
                If newMenuDesign.GetIndexByType(newArea.WebPartAreaType) < 0 Then
                    newMenuDesign.WebPartAreaDesigns.Add(newArea)
                Else
                    newMenuDesign.WebPartAreaDesigns(newMenuDesign.GetIndexByType(newArea.WebPartAreaType)) = newArea
                End If
            Next
            Return newMenuDesign

        End Function

        ''' <summary>
        ''' Resets the design to a vertical menu with hover, active and disabled styling switched
        ''' off, then gives the four item areas the same base look in this level's navigation
        ''' colour. Variants 0 and 1 are the background start and end colours, and 2 and 3 are the
        ''' top and bottom border colours.
        ''' </summary>
        Public Sub SetDefaultValues()
            EnsureChildObjectsAreNotNothing()
            UseActiveItemDesign = False
            UseHoverItemDesign = False
            UseDisabledItemDesign = False
            WebMenuType = WebMenuType.Vertical
            Dim colorId As Integer
            ' Level 0 uses the first navigation colour, level 1 the second, and level 2 or deeper
            ' the third. LoadByGuid returning Nothing would fail on .WebColorTypeId.
            Select Case Level
                Case 0
                    colorId = WebColorType.LoadByGuid(Provider, New Guid(NavigationLevel1ColorGuid)).WebColorTypeId
                Case 1
                    colorId = WebColorType.LoadByGuid(Provider, New Guid(NavigationLevel2ColorGuid)).WebColorTypeId
                Case 2
                    colorId = WebColorType.LoadByGuid(Provider, New Guid(NavigationLevel3ColorGuid)).WebColorTypeId
                Case Else
                    colorId = WebColorType.LoadByGuid(Provider, New Guid(NavigationLevel3ColorGuid)).WebColorTypeId
            End Select

            'normal area
            NormalItemDesign.EnsureChildObjectsAreNotNothing()
            ' Item rules will carry min-height 30 and max-height 500, with 1 px top and bottom
            ' borders and padding 3 on every side.
            NormalItemDesign.MinHeight = 30
            NormalItemDesign.MaxHeight = 500
            NormalItemDesign.BackgroundColorTypeId = colorId
            NormalItemDesign.BackgroundColorVariant = 0
            NormalItemDesign.BackgroundEndColorTypeId = colorId
            NormalItemDesign.BackgroundEndColorVariant = 1

            NormalItemDesign.TopSideDesign.BorderSize = 1
            NormalItemDesign.TopSideDesign.BorderColorTypeId = colorId
            NormalItemDesign.TopSideDesign.BorderColorVariant = 2
            NormalItemDesign.TopSideDesign.Padding = 3

            NormalItemDesign.BottomSideDesign.BorderSize = 1
            NormalItemDesign.BottomSideDesign.BorderColorTypeId = colorId
            NormalItemDesign.BottomSideDesign.BorderColorVariant = 3
            NormalItemDesign.BottomSideDesign.Padding = 3

            NormalItemDesign.RightSideDesign.Padding = 3

            NormalItemDesign.LeftSideDesign.Padding = 3

            'hover item
            HoverItemDesign.EnsureChildObjectsAreNotNothing()
            ' The hover, active and disabled areas get the same values although their flags are
            ' now off. While the flags stay off, SaveChildren deletes these areas on save.
            HoverItemDesign.MinHeight = 30
            HoverItemDesign.MaxHeight = 500
            HoverItemDesign.BackgroundColorTypeId = colorId
            HoverItemDesign.BackgroundColorVariant = 0
            HoverItemDesign.BackgroundEndColorTypeId = colorId
            HoverItemDesign.BackgroundEndColorVariant = 1

            HoverItemDesign.TopSideDesign.BorderSize = 1
            HoverItemDesign.TopSideDesign.BorderColorTypeId = colorId
            HoverItemDesign.TopSideDesign.BorderColorVariant = 2
            HoverItemDesign.TopSideDesign.Padding = 3

            HoverItemDesign.BottomSideDesign.BorderSize = 1
            HoverItemDesign.BottomSideDesign.BorderColorTypeId = colorId
            HoverItemDesign.BottomSideDesign.BorderColorVariant = 3
            HoverItemDesign.BottomSideDesign.Padding = 3

            HoverItemDesign.RightSideDesign.Padding = 3

            HoverItemDesign.LeftSideDesign.Padding = 3

            'active item
            ActiveItemDesign.EnsureChildObjectsAreNotNothing()
            ActiveItemDesign.MinHeight = 30
            ActiveItemDesign.MaxHeight = 500
            ActiveItemDesign.BackgroundColorTypeId = colorId
            ActiveItemDesign.BackgroundColorVariant = 0
            ActiveItemDesign.BackgroundEndColorTypeId = colorId
            ActiveItemDesign.BackgroundEndColorVariant = 1

            ActiveItemDesign.TopSideDesign.BorderSize = 1
            ActiveItemDesign.TopSideDesign.BorderColorTypeId = colorId
            ActiveItemDesign.TopSideDesign.BorderColorVariant = 2
            ActiveItemDesign.TopSideDesign.Padding = 3

            ActiveItemDesign.BottomSideDesign.BorderSize = 1
            ActiveItemDesign.BottomSideDesign.BorderColorTypeId = colorId
            ActiveItemDesign.BottomSideDesign.BorderColorVariant = 3
            ActiveItemDesign.BottomSideDesign.Padding = 3

            ActiveItemDesign.RightSideDesign.Padding = 3

            ActiveItemDesign.LeftSideDesign.Padding = 3

            'disabled item
            DisabledItemDesign.EnsureChildObjectsAreNotNothing()
            DisabledItemDesign.MinHeight = 30
            DisabledItemDesign.MaxHeight = 500
            DisabledItemDesign.BackgroundColorTypeId = colorId
            DisabledItemDesign.BackgroundColorVariant = 0
            DisabledItemDesign.BackgroundEndColorTypeId = colorId
            DisabledItemDesign.BackgroundEndColorVariant = 1

            DisabledItemDesign.TopSideDesign.BorderSize = 1
            DisabledItemDesign.TopSideDesign.BorderColorTypeId = colorId
            DisabledItemDesign.TopSideDesign.BorderColorVariant = 2
            DisabledItemDesign.TopSideDesign.Padding = 3

            DisabledItemDesign.BottomSideDesign.BorderSize = 1
            DisabledItemDesign.BottomSideDesign.BorderColorTypeId = colorId
            DisabledItemDesign.BottomSideDesign.BorderColorVariant = 3
            DisabledItemDesign.BottomSideDesign.Padding = 3

            DisabledItemDesign.RightSideDesign.Padding = 3

            DisabledItemDesign.LeftSideDesign.Padding = 3
        End Sub

#End Region

    End Class

End Namespace

' WebPartAreaDesign holds the visual settings for one styled area: sizes, background colours or
' gradient, drop shadow, four side designs and background images. Values persist through
' provider.WebPartAreaDesign, and child collections load lazily by WebPartAreaDesignId the first
' time they are read. ToXml writes attributes that FromXml and FromXmlWithDefault read back.
' ExportToXml adds the side designs and zeroes local ids, and ImportFromXml rebuilds the object
' and its children from that XML. Colour references move between stores by GUID:
' ProcessWebColorTypesToExport fills the GUIDs before export, and InitializeAreaColorsToImport
' turns them back into local type ids after import.
Imports GartaNia.Fundamentals.Enums

Namespace Model.Web

    Public Class WebPartAreaDesign

        Inherits GartaNiaObject

        ''' <summary>
        ''' AreaType values are grouped by attribute: 1–7 carry WebPartDesignAreaType, 8–14 carry
        ''' WebMenuDesignAreaType and 15–16 carry WebStyleSheetItemAreaType. The Mandatory attribute
        ''' marks 1–4, 8–9 and 15. The numbers are written as plain integers to the
        ''' "webPartAreaType" attribute and read back with a cast, so renumbering a member changes
        ''' the meaning of XML and data already stored.
        ''' </summary>
        Public Enum AreaType As Integer

            <WebPartDesignAreaType>
            <WebPartDesignMandatory>
            WebPart = 1

            <WebPartDesignAreaType>
            <WebPartDesignMandatory>
            Header = 2

            <WebPartDesignAreaType>
            <WebPartDesignMandatory>
            Content = 3

            <WebPartDesignAreaType>
            <WebPartDesignMandatory>
            OddRow = 4

            <WebPartDesignAreaType>
            EvenRow = 5

            <WebPartDesignAreaType>
            FirstRow = 6

            <WebPartDesignAreaType>
            LastRow = 7

            <WebMenuDesignAreaType>
            <WebMenuDesignMandatory>
            WebMenu = 8

            <WebMenuDesignAreaType>
            <WebMenuDesignMandatory>
            NormalItem = 9

            <WebMenuDesignAreaType>
            HoverItem = 10

            <WebMenuDesignAreaType>
            ActiveItem = 11

            <WebMenuDesignAreaType>
            DisabledItem = 12

            <WebMenuDesignAreaType>
            FirstItem = 13

            <WebMenuDesignAreaType>
            LastItem = 14

            <WebStyleSheetItemAreaType>
            <WebStyleSheetItemMandatory>
            StyleSheetItem = 15

            <WebStyleSheetItemAreaType>
            StyleSheetItemListItem = 16

        End Enum

        ''' <summary>
        ''' The constructor does not check provider. Callers outside the assembly go through Create,
        ''' which rejects Nothing before construction.
        ''' </summary>
        Friend Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub

        Public Shared Function Create(ByVal provider As Provider) As WebPartAreaDesign
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If
            Return New WebPartAreaDesign(provider)
        End Function

        ''' <summary>
        ''' Zero means the design is not persisted. The instance Save assigns the id, the instance
        ''' Delete resets it to 0, and the lazy loaders below query children by this value.
        ''' </summary>
        Public Property WebPartAreaDesignId As Integer
        Public Property ParentId As Integer
        ''' <summary>
        ''' Together with ParentId, this identifies the owner node. ImportFromXml replaces whatever
        ''' the XML held with the parentType argument.
        ''' </summary>
        Public Property ParentType As NodeType
        Public Property WebPartAreaType As AreaType
        Private _UseVariableHeight As Boolean
        <Obsolete>
        Public Property UseVariableHeight As Boolean
            Get
                ' The value comes only from the height range and is true when both bounds differ
                ' and the minimum is positive. For example, Min 100 and Max 300 gives True, Min 0
                ' and Max 300 gives False, and Min 200 and Max 200 gives False. A value assigned
                ' through the setter goes into _UseVariableHeight, which this getter does not
                ' read.
                Return MinHeight <> MaxHeight AndAlso MinHeight > 0
            End Get
            Set
                _UseVariableHeight = Value
            End Set
        End Property
        Public Property Height As Integer
        Public Property MinHeight As Integer
        Public Property MaxHeight As Integer
        Private _UseVariableWidth As Boolean
        <Obsolete>
        Public Property UseVariableWidth As Boolean
            Get
                ' This works like UseVariableHeight, but on the width range. MinWidth 50 with
                ' MaxWidth 400 gives True, and MinWidth 0 with any MaxWidth gives False. The
                ' setter writes _UseVariableWidth, which this getter does not read.
                Return MinWidth <> MaxWidth AndAlso MinWidth > 0
            End Get
            Set
                _UseVariableWidth = Value
            End Set
        End Property
        Public Property Width As Integer
        Public Property MinWidth As Integer
        Public Property MaxWidth As Integer
        Private _UseGradientBackground As Boolean
        Public Property UseGradientBackground As Boolean
            Get
                ' A gradient is reported only when both colour type ids are set and the two ends
                ' differ in type or in variant. For example, types 3 and 3 with variants 0 and 2
                ' give True, types 3 and 3 with variants 1 and 1 give False, and a start type of 0
                ' gives False whatever else is set. The setter's value is not used by this getter.
                Return BackgroundColorTypeId <> 0 AndAlso BackgroundEndColorTypeId <> 0 AndAlso (BackgroundColorTypeId <> BackgroundEndColorTypeId OrElse BackgroundColorVariant <> BackgroundEndColorVariant)
            End Get
            Set
                _UseGradientBackground = Value
            End Set
        End Property
        ''' <summary>
        ''' The length constants are published for callers and data layers. Nothing in this class
        ''' checks the string properties against them.
        ''' </summary>
        Public Const BackgroundColorMaxLength As Integer = 50
        Public Property BackgroundColor As String
        Public Const BackgroundStartColorMaxLength As Integer = 50
        Public Property BackgroundStartColor As String
        Public Const BackgroundEndColorMaxLength As Integer = 50
        Public Property BackgroundEndColor As String
        Public Const BackgroungImagePathMaxLength As Integer = 1000
        Public Property BackgroungImagePath As String
        Public Property BackgroundColorTypeId As Integer
        Public Property BackgroundColorVariant As Integer
        ''' <summary>
        ''' The GUID companions of the colour type ids are filled from the colour type by
        ''' ProcessWebColorTypesToExport. InitializeAreaColorsToImport reads them to recover a local
        ''' id, because ExportToXml zeroes the numeric type ids.
        ''' </summary>
        Public Property BackgroundColorGuid As Guid
        Public Property BackgroundEndColorTypeId As Integer
        Public Property BackgroundEndColorVariant As Integer
        Public Property BackgroundEndColorGuid As Guid

        ''' <summary>
        ''' This is the cache for the side designs. Once it is filled it is never reloaded, so
        ''' provider changes made after the first read are not seen by this instance.
        ''' </summary>
        Private _WebPartAreaSideDesigns As GartaNiaObjectList(Of WebPartAreaSideDesign)
        Public ReadOnly Property WebPartAreaSideDesigns As GartaNiaObjectList(Of WebPartAreaSideDesign)
            Get
                ' The first read loads the sides stored for the current WebPartAreaDesignId. For
                ' an unsaved design this is a load for id 0.
                If _WebPartAreaSideDesigns Is Nothing Then
                    'Load related children
                    _WebPartAreaSideDesigns = WebPartAreaSideDesign.LoadByWebPartAreaDesignId(Provider, WebPartAreaDesignId)
                End If
                ' When the loader yields Nothing, EnsureChildObjectsAreNotNothing retries the load
                ' and then fills in any of the four sides that are missing.
                If _WebPartAreaSideDesigns Is Nothing Then
                    EnsureChildObjectsAreNotNothing()
                End If
                Return _WebPartAreaSideDesigns
            End Get
        End Property

        ''' <summary>
        ''' Each side property finds its entry by SideType through GetIndexByType and returns
        ''' Nothing when no entry matches. The setter overwrites the matching slot, or appends when
        ''' there is none. It does not set SideType on the value, so an appended item must already
        ''' carry the right SideType, or later reads of this property will not find it.
        ''' </summary>
        Public Property LeftSideDesign As WebPartAreaSideDesign
            Get
                If Me.GetIndexByType(SideType.Left) < 0 Then
                    Return Nothing
                End If
                Return WebPartAreaSideDesigns(Me.GetIndexByType(SideType.Left))
            End Get
            Set(value As WebPartAreaSideDesign)
                If Me.GetIndexByType(SideType.Left) < 0 Then
                    WebPartAreaSideDesigns.Add(value)
                Else
                    WebPartAreaSideDesigns(Me.GetIndexByType(SideType.Left)) = value
                End If
            End Set
        End Property

        ''' <summary>
        ''' This follows the same lookup-or-append pattern as LeftSideDesign, keyed on
        ''' SideType.Right.
        ''' </summary>
        Public Property RightSideDesign As WebPartAreaSideDesign
            Get
                If Me.GetIndexByType(SideType.Right) < 0 Then
                    Return Nothing
                End If
                Return WebPartAreaSideDesigns(Me.GetIndexByType(SideType.Right))
            End Get
            Set(value As WebPartAreaSideDesign)
                If Me.GetIndexByType(SideType.Right) < 0 Then
                    WebPartAreaSideDesigns.Add(value)
                Else
                    WebPartAreaSideDesigns(Me.GetIndexByType(SideType.Right)) = value
                End If
            End Set
        End Property

        ''' <summary>
        ''' This follows the same pattern, keyed on SideType.Top.
        ''' </summary>
        Public Property TopSideDesign As WebPartAreaSideDesign
            Get
                If Me.GetIndexByType(SideType.Top) < 0 Then
                    Return Nothing
                End If
                Return WebPartAreaSideDesigns(Me.GetIndexByType(SideType.Top))
            End Get
            Set(value As WebPartAreaSideDesign)
                If Me.GetIndexByType(SideType.Top) < 0 Then
                    WebPartAreaSideDesigns.Add(value)
                Else
                    WebPartAreaSideDesigns(Me.GetIndexByType(SideType.Top)) = value
                End If
            End Set
        End Property

        ''' <summary>
        ''' This follows the same pattern, keyed on SideType.Bottom.
        ''' </summary>
        Public Property BottomSideDesign As WebPartAreaSideDesign
            Get
                If Me.GetIndexByType(SideType.Bottom) < 0 Then
                    Return Nothing
                End If
                Return WebPartAreaSideDesigns(Me.GetIndexByType(SideType.Bottom))
            End Get
            Set(value As WebPartAreaSideDesign)
                If Me.GetIndexByType(SideType.Bottom) < 0 Then
                    WebPartAreaSideDesigns.Add(value)
                Else
                    WebPartAreaSideDesigns(Me.GetIndexByType(SideType.Bottom)) = value
                End If
            End Set
        End Property

        Private _BackgroundImage As WebSiteThemeBackgroundImage
        Public Property BackgroundImage() As WebSiteThemeBackgroundImage
            Get
                ' The image is loaded only while the cache is Nothing. An unsaved design (id 0),
                ' or one with no images, stays Nothing, so every read queries the provider again.
                ' When several images exist, the first one in the returned list is used.
                If _BackgroundImage Is Nothing Then
                    Dim backgroundImages As GartaNiaObjectList(Of WebSiteThemeBackgroundImage) = WebSiteThemeBackgroundImage.LoadByParentId(Provider, NodeType.WebPartAreaDesign, WebPartAreaDesignId)
                    _BackgroundImage = If(WebPartAreaDesignId <> 0 AndAlso backgroundImages.Count > 0, backgroundImages(0), Nothing)
                End If

                Return _BackgroundImage
            End Get
            Set(value As WebSiteThemeBackgroundImage)
                _BackgroundImage = value
            End Set
        End Property

        Private _BackgroundImages As GartaNiaObjectList(Of WebSiteThemeBackgroundImage)
        Public Property BackgroundImages() As GartaNiaObjectList(Of WebSiteThemeBackgroundImage)
            Get
                ' Unlike BackgroundImage, an unsaved design or an empty result caches a new empty
                ' list, so later reads do not query again. The setter replaces the cache without
                ' saving or deleting anything.
                If _BackgroundImages Is Nothing Then
                    _BackgroundImages = WebSiteThemeBackgroundImage.LoadByParentId(Provider, NodeType.WebPartAreaDesign, WebPartAreaDesignId)
                    _BackgroundImages = If(WebPartAreaDesignId <> 0 AndAlso _BackgroundImages.Count > 0, _BackgroundImages, New GartaNiaObjectList(Of WebSiteThemeBackgroundImage)())
                End If

                Return _BackgroundImages
            End Get
            Set(value As GartaNiaObjectList(Of WebSiteThemeBackgroundImage))
                _BackgroundImages = value
            End Set
        End Property

        ''' <summary>
        ''' The shadow settings are plain values. They are serialised by ToXml and exported as they
        ''' are, apart from ShadowColorTypeId, which ExportToXml zeroes in favour of
        ''' ShadowColorGuid.
        ''' </summary>
        Public Property DropShadow As Boolean
        Public Const ShadowColorMaxLength As Integer = 50
        Public Property ShadowColor As String
        Public Property Horizontal As Integer
        Public Property Vertical As Integer
        Public Property Blur As Integer
        Public Property Spread As Integer
        Public Property ShadowColorTypeId As Integer
        Public Property ShadowColorVariant As Integer
        Public Property ShadowColorGuid As Guid
        Public Property ShadowInset As Boolean

        ''' <summary>
        ''' This is a linear scan from index 0 that returns the first side whose SideType matches,
        ''' so if the list holds duplicates the earlier one wins. It returns -1 when there is no
        ''' match. Reading the list triggers its lazy load.
        ''' </summary>
        Public Function GetIndexByType(ByVal type As SideType) As Integer
            For i As Integer = 0 To WebPartAreaSideDesigns.Count - 1 Step 1
                If WebPartAreaSideDesigns(i).SideType = type Then
                    Return i
                End If
            Next
            Return -1
        End Function

        ''' <summary>
        ''' This is left empty, so cached side designs and background images are kept until a new
        ''' instance is created.
        ''' </summary>
        Public Overrides Sub Reload()
            ' Nothing to reload at this moment
        End Sub

#Region " XML Serialization methods "

        ''' <summary>
        ''' The base ToXml supplies the element, and this method adds one attribute per stored
        ''' value. The attribute names must match those read in FromXml and FromXmlWithDefault, or
        ''' existing XML will no longer round-trip. The Use* flags are written as their derived
        ''' getter results, and no child elements are written here.
        ''' </summary>
        Public Overrides Function ToXml(ByVal parentElement As System.Xml.XmlElement) As System.Xml.XmlElement

            Dim currentElement As System.Xml.XmlElement = MyBase.ToXml(parentElement)
            SetAttribute(currentElement, "webPartAreaDesignId", WebPartAreaDesignId)
            SetAttribute(currentElement, "parentId", ParentId)
            SetAttribute(currentElement, "parentType", CInt(ParentType))
            SetAttribute(currentElement, "webPartAreaType", CInt(WebPartAreaType))
            SetAttribute(currentElement, "useVariableHeight", UseVariableHeight)
            SetAttribute(currentElement, "height", Height)
            SetAttribute(currentElement, "minHeight", MinHeight)
            SetAttribute(currentElement, "maxHeight", MaxHeight)
            SetAttribute(currentElement, "useGradientBackground", UseGradientBackground)
            SetAttribute(currentElement, "backgroundColor", BackgroundColor)
            SetAttribute(currentElement, "backgroundStartColor", BackgroundStartColor)
            SetAttribute(currentElement, "backgroundEndColor", BackgroundEndColor)
            SetAttribute(currentElement, "backgroungImagePath", BackgroungImagePath)
            SetAttribute(currentElement, "backgroundColorTypeId", BackgroundColorTypeId)
            SetAttribute(currentElement, "backgroundColorVariant", BackgroundColorVariant)
            SetAttribute(currentElement, "backgroundColorGuid", BackgroundColorGuid)
            SetAttribute(currentElement, "backgroundEndColorTypeId", BackgroundEndColorTypeId)
            SetAttribute(currentElement, "backgroundEndColorVariant", BackgroundEndColorVariant)
            SetAttribute(currentElement, "backgroundEndColorGuid", BackgroundEndColorGuid)
            SetAttribute(currentElement, "dropShadow", DropShadow)
            SetAttribute(currentElement, "shadowColor", ShadowColor)
            SetAttribute(currentElement, "horizontal", Horizontal)
            SetAttribute(currentElement, "vertical", Vertical)
            SetAttribute(currentElement, "blur", Blur)
            SetAttribute(currentElement, "spread", Spread)
            SetAttribute(currentElement, "shadowColorTypeId", ShadowColorTypeId)
            SetAttribute(currentElement, "shadowColorVariant", ShadowColorVariant)
            SetAttribute(currentElement, "shadowColorGuid", ShadowColorGuid)
            SetAttribute(currentElement, "shadowInset", ShadowInset)
            SetAttribute(currentElement, "useVariableWidth", UseVariableWidth)
            SetAttribute(currentElement, "width", Width)
            SetAttribute(currentElement, "minWidth", MinWidth)
            SetAttribute(currentElement, "maxWidth", MaxWidth)

            Return currentElement

        End Function

        Public Shared Function FromXml(ByVal provider As Provider, ByVal currentElement As System.Xml.XmlElement) As WebPartAreaDesign

            ' The element name must equal the class name, "WebPartAreaDesign". Any other tag
            ' raises ArgumentException before any value is read.
            If currentElement.Name <> GetType(WebPartAreaDesign).Name Then
                Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(WebPartAreaDesign).Name, currentElement.Name))
            End If

            ' Values are read with the base helpers, attribute by attribute, and integer codes are
            ' cast straight to NodeType and AreaType without a range check. Child elements are
            ' ignored, so sides and images come later from the lazy loaders, keyed on the id read
            ' here.
            Return New WebPartAreaDesign(provider) With {
                .WebPartAreaDesignId = GetInteger(currentElement, "webPartAreaDesignId"),
                .ParentId = GetInteger(currentElement, "parentId"),
                .ParentType = CType(GetInteger(currentElement, "parentType"), NodeType),
                .WebPartAreaType = CType(GetInteger(currentElement, "webPartAreaType"), AreaType),
                .UseVariableHeight = GetBoolean(currentElement, "useVariableHeight"),
                .Height = GetInteger(currentElement, "height"),
                .MinHeight = GetInteger(currentElement, "minHeight"),
                .MaxHeight = GetInteger(currentElement, "maxHeight"),
                .UseGradientBackground = GetBoolean(currentElement, "useGradientBackground"),
                .BackgroundColor = GetString(currentElement, "backgroundColor"),
                .BackgroundStartColor = GetString(currentElement, "backgroundStartColor"),
                .BackgroundEndColor = GetString(currentElement, "backgroundEndColor"),
                .BackgroungImagePath = GetString(currentElement, "backgroungImagePath"),
                .BackgroundColorTypeId = GetInteger(currentElement, "backgroundColorTypeId"),
                .BackgroundColorVariant = GetInteger(currentElement, "backgroundColorVariant"),
                .BackgroundColorGuid = GetGuid(currentElement, "backgroundColorGuid"),
                .BackgroundEndColorTypeId = GetInteger(currentElement, "backgroundEndColorTypeId"),
                .BackgroundEndColorVariant = GetInteger(currentElement, "backgroundEndColorVariant"),
                .BackgroundEndColorGuid = GetGuid(currentElement, "backgroundEndColorGuid"),
                .DropShadow = GetBoolean(currentElement, "dropShadow"),
                .ShadowColor = GetString(currentElement, "shadowColor"),
                .Horizontal = GetInteger(currentElement, "horizontal"),
                .Vertical = GetInteger(currentElement, "vertical"),
                .Spread = GetInteger(currentElement, "spread"),
                .Blur = GetInteger(currentElement, "blur"),
                .ShadowColorTypeId = GetInteger(currentElement, "shadowColorTypeId"),
                .ShadowColorVariant = GetInteger(currentElement, "shadowColorVariant"),
                .ShadowColorGuid = GetGuid(currentElement, "shadowColorGuid"),
                .ShadowInset = GetBoolean(currentElement, "shadowInset"),
                .UseVariableWidth = GetBoolean(currentElement, "useVariableWidth"),
                .Width = GetInteger(currentElement, "width"),
                .MinWidth = GetInteger(currentElement, "minWidth"),
                .MaxWidth = GetInteger(currentElement, "maxWidth")
            }

        End Function

        ''' <summary>
        ''' This has the same tag check and field list as FromXml, but every read goes through
        ''' webSerializableObject's WithDefault helpers. Colours use GetColorWithDefault, and enums
        ''' are read against their declared type with GetEnumValueWithDefault. ImportFromXml uses
        ''' this path.
        ''' </summary>
        Public Shared Function FromXmlWithDefault(ByVal provider As Provider, ByVal currentElement As System.Xml.XmlElement, ByRef webSerializableObject As WebSerializableObject) As WebPartAreaDesign

            If currentElement.Name <> GetType(WebPartAreaDesign).Name Then
                Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(WebPartAreaDesign).Name, currentElement.Name))
            End If

            Return New WebPartAreaDesign(provider) With {
                .WebPartAreaDesignId = webSerializableObject.GetIntegerWithDefault(currentElement, "webPartAreaDesignId"),
                .ParentId = webSerializableObject.GetIntegerWithDefault(currentElement, "parentId"),
                .ParentType = CType(webSerializableObject.GetEnumValueWithDefault(currentElement, "parentType", GetType(NodeType)), NodeType),
                .WebPartAreaType = CType(webSerializableObject.GetEnumValueWithDefault(currentElement, "webPartAreaType", GetType(AreaType)), AreaType),
                .UseVariableHeight = webSerializableObject.GetBooleanWithDefault(currentElement, "useVariableHeight"),
                .Height = webSerializableObject.GetIntegerWithDefault(currentElement, "height"),
                .MinHeight = webSerializableObject.GetIntegerWithDefault(currentElement, "minHeight"),
                .MaxHeight = webSerializableObject.GetIntegerWithDefault(currentElement, "maxHeight"),
                .UseGradientBackground = webSerializableObject.GetBooleanWithDefault(currentElement, "useGradientBackground"),
                .BackgroundColor = webSerializableObject.GetColorWithDefault(currentElement, "backgroundColor"),
                .BackgroundStartColor = webSerializableObject.GetColorWithDefault(currentElement, "backgroundStartColor"),
                .BackgroundEndColor = webSerializableObject.GetColorWithDefault(currentElement, "backgroundEndColor"),
                .BackgroungImagePath = webSerializableObject.GetStringWithDefault(currentElement, "backgroungImagePath"),
                .BackgroundColorTypeId = webSerializableObject.GetIntegerWithDefault(currentElement, "backgroundColorTypeId"),
                .BackgroundColorVariant = webSerializableObject.GetIntegerWithDefault(currentElement, "backgroundColorVariant"),
                .BackgroundColorGuid = webSerializableObject.GetGuidWithDefault(currentElement, "backgroundColorGuid"),
                .BackgroundEndColorTypeId = webSerializableObject.GetIntegerWithDefault(currentElement, "backgroundEndColorTypeId"),
                .BackgroundEndColorVariant = webSerializableObject.GetIntegerWithDefault(currentElement, "backgroundEndColorVariant"),
                .BackgroundEndColorGuid = webSerializableObject.GetGuidWithDefault(currentElement, "backgroundEndColorGuid"),
                .DropShadow = webSerializableObject.GetBooleanWithDefault(currentElement, "dropShadow"),
                .ShadowColor = webSerializableObject.GetColorWithDefault(currentElement, "shadowColor"),
                .Horizontal = webSerializableObject.GetIntegerWithDefault(currentElement, "horizontal"),
                .Vertical = webSerializableObject.GetIntegerWithDefault(currentElement, "vertical"),
                .Spread = webSerializableObject.GetIntegerWithDefault(currentElement, "spread"),
                .Blur = webSerializableObject.GetIntegerWithDefault(currentElement, "blur"),
                .ShadowColorTypeId = webSerializableObject.GetIntegerWithDefault(currentElement, "shadowColorTypeId"),
                .ShadowColorVariant = webSerializableObject.GetIntegerWithDefault(currentElement, "shadowColorVariant"),
                .ShadowColorGuid = webSerializableObject.GetGuidWithDefault(currentElement, "shadowColorGuid"),
                .ShadowInset = webSerializableObject.GetBooleanWithDefault(currentElement, "shadowInset"),
                .UseVariableWidth = webSerializableObject.GetBooleanWithDefault(currentElement, "useVariableWidth"),
                .Width = webSerializableObject.GetIntegerWithDefault(currentElement, "width"),
                .MinWidth = webSerializableObject.GetIntegerWithDefault(currentElement, "minWidth"),
                .MaxWidth = webSerializableObject.GetIntegerWithDefault(currentElement, "maxWidth")
            }

        End Function

#End Region

#Region " Static Methods "

        Public Shared Function LoadById(ByVal provider As Provider, ByVal WebPartAreaDesignId As Integer) As WebPartAreaDesign
            ' Id 0 returns Nothing before provider is checked, so a null provider with id 0 does
            ' not throw. Negative ids get past this test and are rejected below.
            If WebPartAreaDesignId = 0 Then
                Return Nothing
            End If

            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If

            If WebPartAreaDesignId <= 0 Then
                Throw New ArgumentOutOfRangeException("WebPartAreaDesignId", WebPartAreaDesignId, "The parameter have a value above 0")
            End If

            Return provider.WebPartAreaDesign.LoadById(WebPartAreaDesignId)
        End Function

        Public Shared Function LoadAll(ByVal provider As Provider) As GartaNiaObjectList(Of WebPartAreaDesign)
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If

            Return provider.WebPartAreaDesign.LoadAll()
        End Function

        ''' <summary>
        ''' parentType is the integer form of NodeType and is passed on unchanged. Neither argument
        ''' is range-checked here.
        ''' </summary>
        Public Shared Function LoadByParentId(ByVal provider As Provider, ByVal parentId As Integer,
                 ByVal parentType As Integer) As GartaNiaObjectList(Of WebPartAreaDesign)

            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If

            Return provider.WebPartAreaDesign.LoadByParentId(parentId, parentType)
        End Function

        ''' <summary>
        ''' This removes the row through the provider only. A loaded instance with the same id keeps
        ''' its values and its id.
        ''' </summary>
        Public Shared Overloads Sub Delete(ByVal provider As Provider, ByVal WebPartAreaDesignId As Integer)
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If

            provider.WebPartAreaDesign.Delete(WebPartAreaDesignId)
        End Sub

#End Region

#Region " Member Methods "

        Public Overloads Sub Delete()
            ' The id is cleared after the provider delete, so the instance then reads as unsaved.
            ' For example, BackgroundImage stays Nothing for id 0. Side and image caches already
            ' loaded are left in place.
            Provider.WebPartAreaDesign.Delete(WebPartAreaDesignId)
            WebPartAreaDesignId = 0
        End Sub

#End Region

#Region " Export - Import routines "

        ''' <summary>
        ''' ExportToXml builds the element through ToXml, then overwrites the local ids and colour
        ''' type ids with "0" so they cannot clash in another store. The colour GUIDs written by
        ''' ToXml are kept, and running ProcessWebColorTypesToExport first is what fills them from
        ''' the current colour types. Background image elements are not added here, although
        ''' ImportFromXml reads them when present.
        ''' </summary>
        Public Function ExportToXml(ByVal provider As Provider, ByVal currentXmlDocument As Xml.XmlDocument) As String

            Dim newElement As System.Xml.XmlElement = currentXmlDocument.CreateElement("WebPartAreaDesign")
            Dim webPartAreaDesignElement As System.Xml.XmlElement = Me.ToXml(newElement)

            If webPartAreaDesignElement.HasAttribute("webPartAreaDesignId") Then
                webPartAreaDesignElement.Attributes("webPartAreaDesignId").Value = "0"
            End If
            If webPartAreaDesignElement.HasAttribute("parentId") Then
                webPartAreaDesignElement.Attributes("parentId").Value = "0"
            End If
            If webPartAreaDesignElement.HasAttribute("shadowColorTypeId") Then
                webPartAreaDesignElement.Attributes("shadowColorTypeId").Value = "0"
            End If
            If webPartAreaDesignElement.HasAttribute("backgroundEndColorTypeId") Then
                webPartAreaDesignElement.Attributes("backgroundEndColorTypeId").Value = "0"
            End If
            If webPartAreaDesignElement.HasAttribute("backgroundColorTypeId") Then
                webPartAreaDesignElement.Attributes("backgroundColorTypeId").Value = "0"
            End If
            If webPartAreaDesignElement.HasAttribute("backgroundColorTypeId") Then
                webPartAreaDesignElement.Attributes("backgroundColorTypeId").Value = "0"
            End If

            ' Each side's export string is parsed into a fragment owned by currentXmlDocument, so
            ' the node can be appended to this element. The cast assumes the string's first node
            ' is an element.
            For Each item As WebPartAreaSideDesign In WebPartAreaSideDesigns
                Dim frag As Xml.XmlDocumentFragment = currentXmlDocument.CreateDocumentFragment()
                frag.InnerXml = item.ExportToXml(provider, currentXmlDocument)
                Dim exportedElement As System.Xml.XmlElement = CType(frag.FirstChild, System.Xml.XmlElement)
                webPartAreaDesignElement.AppendChild(exportedElement)
            Next

            Return webPartAreaDesignElement.OuterXml

        End Function

        ''' <summary>
        ''' For each non-zero colour type id (background, end, shadow and every side's border), this
        ''' loads the colour type and copies its GUID into the matching Guid property, which changes
        ''' this object and its sides. It collects each colour type once, checked by WebColorTypeId.
        ''' For example, background 5, end 5 and shadow 7 return two types, 5 and 7. A type that
        ''' cannot be loaded leaves its GUID unchanged and is not listed.
        ''' </summary>
        Public Function ProcessWebColorTypesToExport(ByVal provider As Provider) As GartaNiaObjectList(Of WebColorType)

            Dim webColorTypes As New GartaNiaObjectList(Of WebColorType)
            If BackgroundColorTypeId <> 0 Then
                Dim webColorType As WebColorType = WebColorType.LoadById(provider, BackgroundColorTypeId)
                If webColorType IsNot Nothing Then
                    BackgroundColorGuid = webColorType.WebColorTypeGuid
                    If Not webColorTypes.ContainsId(webColorType.WebColorTypeId) Then
                        webColorTypes.Add(webColorType)
                    End If
                End If
            End If
            If BackgroundEndColorTypeId <> 0 Then
                Dim webColorType As WebColorType = WebColorType.LoadById(provider, BackgroundEndColorTypeId)
                If webColorType IsNot Nothing Then
                    BackgroundEndColorGuid = webColorType.WebColorTypeGuid
                    If Not webColorTypes.ContainsId(webColorType.WebColorTypeId) Then
                        webColorTypes.Add(webColorType)
                    End If
                End If
            End If
            If ShadowColorTypeId <> 0 Then
                Dim webColorType As WebColorType = WebColorType.LoadById(provider, ShadowColorTypeId)
                If webColorType IsNot Nothing Then
                    ShadowColorGuid = webColorType.WebColorTypeGuid
                    If Not webColorTypes.ContainsId(webColorType.WebColorTypeId) Then
                        webColorTypes.Add(webColorType)
                    End If
                End If
            End If

            ' Reading the side list here triggers its lazy load if it has not happened yet.
            For Each item As WebPartAreaSideDesign In WebPartAreaSideDesigns
                If item.BorderColorTypeId <> 0 Then
                    Dim webColorType As WebColorType = WebColorType.LoadById(provider, item.BorderColorTypeId)
                    If webColorType IsNot Nothing Then
                        item.BorderColorGuid = webColorType.WebColorTypeGuid
                        If Not webColorTypes.ContainsId(webColorType.WebColorTypeId) Then
                            webColorTypes.Add(webColorType)
                        End If
                    End If
                End If
            Next

            Return webColorTypes

        End Function

        ''' <summary>
        ''' This parses the string, builds the object through FromXmlWithDefault and forces
        ''' ParentType to the argument. When saveOperation is False, both ids are zeroed so the
        ''' result is a new, unattached design. Child elements are then dispatched by name, and
        ''' names other than the two handled below are ignored.
        ''' </summary>
        Public Shared Function ImportFromXml(ByVal provider As Provider, ByVal importedWebFilesList As GartaNiaObjectList(Of WebFile), ByVal webPartAreaDesignXmlString As String, ByVal saveOperation As Boolean, ByRef webSerializableObject As WebSerializableObject, ByVal parentType As NodeType, ByVal useBackgroundType As Boolean) As WebPartAreaDesign

            Dim importDoc As New Xml.XmlDocument()
            importDoc.LoadXml(webPartAreaDesignXmlString)
            Dim currentElement As System.Xml.XmlElement = importDoc.DocumentElement()
            Dim result As WebPartAreaDesign = WebPartAreaDesign.FromXmlWithDefault(provider, currentElement, webSerializableObject)
            result.ParentType = parentType
            If Not saveOperation Then
                result.WebPartAreaDesignId = 0
                result.ParentId = 0
            End If

            Dim importedBackgroundImages As New GartaNiaObjectList(Of WebSiteThemeBackgroundImage)()

            For Each item As Xml.XmlNode In currentElement.ChildNodes
                Select Case item.Name
                    ' In non-save mode a side is added only if its sideType is defined and not
                    ' already present, so duplicates and unknown sides are dropped. In save mode
                    ' every side is appended to the list, which first loads whatever the provider
                    ' holds for the id read from the XML.
                    Case "WebPartAreaSideDesign"
                        If Not saveOperation Then
                            If CheckWebPartAreaSideDesignSideTypeToImport(result.WebPartAreaSideDesigns, item.OuterXml) Then
                                result.WebPartAreaSideDesigns.Add(WebPartAreaSideDesign.ImportFromXml(provider, item.OuterXml, saveOperation, webSerializableObject))
                            End If
                        Else
                            result.WebPartAreaSideDesigns.Add(WebPartAreaSideDesign.ImportFromXml(provider, item.OuterXml, saveOperation, webSerializableObject))
                        End If
                    Case "WebSiteThemeBackgroundImage"
                        ' An image import that returns Nothing is skipped, so
                        ' importedBackgroundImages holds only successful results.
                        Dim backgroundImage As WebSiteThemeBackgroundImage = WebSiteThemeBackgroundImage.ImportFromXml(provider, importedWebFilesList, item.OuterXml, saveOperation, webSerializableObject, NodeType.WebPartAreaDesign, useBackgroundType)
                        If backgroundImage IsNot Nothing Then
                            importedBackgroundImages.Add(backgroundImage)
                        End If
                End Select
            Next

            ' This runs only for non-save imports. Any side still missing afterwards is created
            ' blank, and the problem flag is set on webSerializableObject.
            If Not saveOperation Then
                CheckImportedWebPartAreaDesignIntegrity(provider, result.WebPartAreaSideDesigns, webSerializableObject)
            End If

            ' Each image currently stored for the result's id that is not among the imported ones
            ' (matched by WebSiteThemeBackgroundImageId) is deleted through the provider during
            ' the import itself. In non-save mode the id is 0, so BackgroundImages is an empty
            ' list and nothing is deleted.
            For Each backgroundImage As WebSiteThemeBackgroundImage In result.BackgroundImages
                If Not importedBackgroundImages.ContainsId(backgroundImage.WebSiteThemeBackgroundImageId) Then
                    ' Delete not reused background image
                    WebSiteThemeBackgroundImage.Delete(provider, backgroundImage.WebSiteThemeBackgroundImageId)
                End If
            Next
            ' First remove current background images
            result.BackgroundImages.Clear()
            ' Than assign new imported background images
            result.BackgroundImages = importedBackgroundImages

            Return result

        End Function

        ''' <summary>
        ''' This is the import-side counterpart of ProcessWebColorTypesToExport: each colour GUID is
        ''' looked up, and the type id is set only when a match exists. Otherwise the id keeps its
        ''' current value, which stays 0 after an export. Border colours on the side designs are not
        ''' handled here.
        ''' </summary>
        Public Sub InitializeAreaColorsToImport()
            Dim backgroundColorType As WebColorType = WebColorType.LoadByGuid(Provider, BackgroundColorGuid)
            If backgroundColorType IsNot Nothing Then
                BackgroundColorTypeId = backgroundColorType.WebColorTypeId
            End If
            Dim backgroundEndColorType As WebColorType = WebColorType.LoadByGuid(Provider, BackgroundEndColorGuid)
            If backgroundEndColorType IsNot Nothing Then
                BackgroundEndColorTypeId = backgroundEndColorType.WebColorTypeId
            End If
            Dim shadowColorType As WebColorType = WebColorType.LoadByGuid(Provider, ShadowColorGuid)
            If shadowColorType IsNot Nothing Then
                ShadowColorTypeId = shadowColorType.WebColorTypeId
            End If
        End Sub

        ''' <summary>
        ''' This returns True only when the side XML parses, its "sideType" integer is a defined
        ''' SideType, and the list does not already hold that side. For example, sideType 99 gives
        ''' False if 99 is not a defined SideType, and a second Top also gives False. Any exception,
        ''' such as malformed XML, is turned into False as well, so a bad side is skipped instead of
        ''' stopping the import.
        ''' </summary>
        Private Shared Function CheckWebPartAreaSideDesignSideTypeToImport(ByRef importetWebPartAreaSideDesigns As GartaNiaObjectList(Of WebPartAreaSideDesign), ByVal webPartAreaSideDesignXmlString As String) As Boolean

            Try
                Dim importedSideType As SideType

                Dim importDoc As New Xml.XmlDocument()
                importDoc.LoadXml(webPartAreaSideDesignXmlString)
                Dim currentElement As System.Xml.XmlElement = importDoc.DocumentElement()

                importedSideType = CType(SerializableObject.GetInteger(currentElement, "sideType"), SideType)

                ' Check if the side type enum is existing
                If Not [Enum].IsDefined(GetType(SideType), importedSideType) Then
                    Return False
                Else
                    If importetWebPartAreaSideDesigns.Where(Function(side) side.SideType = importedSideType).Count > 0 Then
                        Return False
                    End If
                End If

                Return True

            Catch ex As Exception
                Return False
            End Try

        End Function

        ''' <summary>
        ''' This walks every value Enum.GetValues returns for SideType and appends a blank side for
        ''' each one absent from the list, marking SerializationProblemExist each time. For example,
        ''' XML that held only Top and Left gains Right and Bottom, and the flag is set. Adding a
        ''' member to SideType therefore makes it required here too.
        ''' </summary>
        Private Shared Sub CheckImportedWebPartAreaDesignIntegrity(ByRef provider As Provider, ByRef importedWebPartAreaSideDesigns As GartaNiaObjectList(Of WebPartAreaSideDesign), ByRef webSerializableObject As WebSerializableObject)
            Dim sideTypes As Array = [Enum].GetValues(GetType(SideType))
            For Each currentSideType As SideType In sideTypes
                If importedWebPartAreaSideDesigns.Where(Function(item) item.SideType = currentSideType).Count <= 0 Then
                    Dim importedWebPartAreaSideDesign As WebPartAreaSideDesign = WebPartAreaSideDesign.Create(provider)
                    importedWebPartAreaSideDesign.SideType = currentSideType
                    importedWebPartAreaSideDesigns.Add(importedWebPartAreaSideDesign)
                    webSerializableObject.SerializationProblemExist = True
                End If
            Next
        End Sub

        ''' <summary>
        ''' This returns the provider's result without writing it back into the passed object. The
        ''' instance Save is the overload that updates WebPartAreaDesignId.
        ''' </summary>
        Public Shared Overloads Function Save(ByVal provider As Provider, ByVal WebPartAreaDesign As WebPartAreaDesign) As Integer
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If
            Return provider.WebPartAreaDesign.Save(WebPartAreaDesign)
        End Function

        Public Overloads Sub Save()
            ' Storing the provider's return value gives a new design its id, which the lazy
            ' loaders then use for children.
            WebPartAreaDesignId = Provider.WebPartAreaDesign.Save(Me)
        End Sub

#End Region

#Region " Helper Methods "

        ''' <summary>
        ''' This loads the side list if needed, then creates a side in memory for each of Top,
        ''' Right, Bottom and Left that is missing, in that order, appending through the property
        ''' setters. Existing sides are left as they are, and the new ones are not saved here.
        ''' </summary>
        Public Sub EnsureChildObjectsAreNotNothing()
            If _WebPartAreaSideDesigns Is Nothing Then
                _WebPartAreaSideDesigns = WebPartAreaSideDesign.LoadByWebPartAreaDesignId(Provider, WebPartAreaDesignId)
            End If
            If TopSideDesign Is Nothing Then
                Dim newSideDesign As WebPartAreaSideDesign = WebPartAreaSideDesign.Create(Provider)
                newSideDesign.SideType = SideType.Top
                TopSideDesign = newSideDesign
            End If
            If RightSideDesign Is Nothing Then
                Dim newSideDesign As WebPartAreaSideDesign = WebPartAreaSideDesign.Create(Provider)
                newSideDesign.SideType = SideType.Right
                RightSideDesign = newSideDesign
            End If
            If BottomSideDesign Is Nothing Then
                Dim newSideDesign As WebPartAreaSideDesign = WebPartAreaSideDesign.Create(Provider)
                newSideDesign.SideType = SideType.Bottom
                BottomSideDesign = newSideDesign
            End If
            If LeftSideDesign Is Nothing Then
                Dim newSideDesign As WebPartAreaSideDesign = WebPartAreaSideDesign.Create(Provider)
                newSideDesign.SideType = SideType.Left
                LeftSideDesign = newSideDesign
            End If
        End Sub

        ''' <summary>
        ''' Only EvenRow and OddRow count as rows here. FirstRow and LastRow return False.
        ''' </summary>
        Private Function IsAreaRow(ByVal areObj As WebPartAreaDesign) As Boolean
            Return areObj.WebPartAreaType = AreaType.EvenRow OrElse areObj.WebPartAreaType = AreaType.OddRow
        End Function

        ''' <summary>
        ''' This matches the BackgroundImage getter but caches nothing and queries on every call.
        ''' When the design is unsaved or has no image, it returns a new unsaved image from Create
        ''' instead of Nothing.
        ''' </summary>
        Public Function GetBackgroundImageObject() As WebSiteThemeBackgroundImage
            Dim backgroundImages As GartaNiaObjectList(Of WebSiteThemeBackgroundImage) = WebSiteThemeBackgroundImage.LoadByParentId(Provider, NodeType.WebPartAreaDesign, WebPartAreaDesignId)
            Return If(WebPartAreaDesignId <> 0 AndAlso backgroundImages.Count > 0, backgroundImages(0), WebSiteThemeBackgroundImage.Create(Provider))
        End Function

        ''' <summary>
        ''' This builds an unsaved design with the given parent and area types. Touching
        ''' WebPartAreaSideDesigns first runs the lazy load for id 0, and then one side from
        ''' WebPartAreaSideDesign.GetWebPartAreaSideDesignObject for each of the four SideType
        ''' values is appended.
        ''' </summary>
        Public Shared Function GetWebPartAreaDesignObject(ByRef provider As Provider, ByVal parentType As NodeType, ByVal webPartAreaType As AreaType) As WebPartAreaDesign

            Dim result As WebPartAreaDesign = WebPartAreaDesign.Create(provider)
            result.ParentType = parentType
            result.WebPartAreaType = webPartAreaType

            ' Ensure to add all possible webPartAreaSideDesigns
            result.WebPartAreaSideDesigns.Add(WebPartAreaSideDesign.GetWebPartAreaSideDesignObject(provider, SideType.Top))
            result.WebPartAreaSideDesigns.Add(WebPartAreaSideDesign.GetWebPartAreaSideDesignObject(provider, SideType.Right))
            result.WebPartAreaSideDesigns.Add(WebPartAreaSideDesign.GetWebPartAreaSideDesignObject(provider, SideType.Bottom))
            result.WebPartAreaSideDesigns.Add(WebPartAreaSideDesign.GetWebPartAreaSideDesignObject(provider, SideType.Left))

            Return result

        End Function

#End Region

    End Class

End Namespace


Namespace Model.Web
    ''' <summary>
    ''' WebStyleSheetItem record. Written from its callers and from the providers that load and save it
    ''' (property names and types as those providers read and write them).
    ''' </summary>
    Partial Public Class WebStyleSheetItem
        Inherits GartaNiaObject

        Protected Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub

        Public Property WebStyleSheetItemId As Integer
        Public Property WebStyleSheetId As Integer
        Public Property Type As GartaNia.Fundamentals.Model.Web.WebStyleSheetItemType
        Public Property Css As String
        Public Property Italic As Boolean
        Public Property Underline As Boolean
        Public Property FontWeight As GartaNia.Fundamentals.Model.Web.WebStyleSheetItemFontWeightType
        Public Property HoverItalic As Boolean
        Public Property HoverUnderline As Boolean
        Public Property HoverFontWeight As GartaNia.Fundamentals.Model.Web.WebStyleSheetItemFontWeightType
        Public Property VisitedItalic As Boolean
        Public Property VisitedUnderline As Boolean
        Public Property VisitedFontWeight As GartaNia.Fundamentals.Model.Web.WebStyleSheetItemFontWeightType
        Public Property FontFamilyId As Integer
        Public Property FontSize As Integer
        Public Property WebColorTypeId As Integer
        Public Property WebColorVariant As GartaNia.Fundamentals.Model.Web.WebStyleSheetItemColorVariantType
        Public Property HoverWebColorTypeId As Integer
        Public Property HoverWebColorVariant As GartaNia.Fundamentals.Model.Web.WebStyleSheetItemColorVariantType
        Public Property VisitedWebColorTypeId As Integer
        Public Property VisitedWebColorVariant As GartaNia.Fundamentals.Model.Web.WebStyleSheetItemColorVariantType
        Public Property TextShadowHShadow As Integer
        Public Property TextShadowVShadow As Integer
        Public Property TextShadowBlur As Integer
        Public Property TextShadowColorId As Integer
        Public Property TextShadowColorVariant As Integer
        Public Property CustomLineHeight As Boolean
        Public Property LineHeight As Integer
        Public Property TopMargin As Integer
        Public Property Width As Integer
        Public Property Height As Integer
        Public Property Align As GartaNia.Fundamentals.Model.Web.WebStyleSheetItemAlignType
        Public Property ListStyleType As GartaNia.Fundamentals.Model.Web.WebStyleSheetItemListStyleType
        Public Property ListStyleImageWebFileId As Integer
        Public Property BorderCollapse As GartaNia.Fundamentals.Model.Web.WebStyleSheetItemBorderCollapseType
        Public Property HorizontalBorderSpacing As Integer
        Public Property VerticalBorderSpacing As Integer
        Public Property TextAlign As GartaNia.Fundamentals.Model.Web.WebStyleSheetItemTextAlignType
        Public Property Created As Date
        Public Property CreatedBy As Integer
        Public Property LastEdited As Date
        Public Property LastEditedBy As Integer

        Public Shared Function Create(ByVal provider As Provider) As WebStyleSheetItem
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return New WebStyleSheetItem(provider)
        End Function

        Public Overrides Function ToXml(ByVal parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
            Dim element As System.Xml.XmlElement = MyBase.ToXml(parentElement)
            SetAttribute(element, "webStyleSheetItemId", WebStyleSheetItemId)
            SetAttribute(element, "webStyleSheetId", WebStyleSheetId)
            SetAttribute(element, "type", CInt(Type))
            SetAttribute(element, "css", Css)
            SetAttribute(element, "italic", Italic)
            SetAttribute(element, "underline", Underline)
            SetAttribute(element, "fontWeight", CInt(FontWeight))
            SetAttribute(element, "hoverItalic", HoverItalic)
            SetAttribute(element, "hoverUnderline", HoverUnderline)
            SetAttribute(element, "hoverFontWeight", CInt(HoverFontWeight))
            SetAttribute(element, "visitedItalic", VisitedItalic)
            SetAttribute(element, "visitedUnderline", VisitedUnderline)
            SetAttribute(element, "visitedFontWeight", CInt(VisitedFontWeight))
            SetAttribute(element, "fontFamilyId", FontFamilyId)
            SetAttribute(element, "fontSize", FontSize)
            SetAttribute(element, "webColorTypeId", WebColorTypeId)
            SetAttribute(element, "webColorVariant", CInt(WebColorVariant))
            SetAttribute(element, "hoverWebColorTypeId", HoverWebColorTypeId)
            SetAttribute(element, "hoverWebColorVariant", CInt(HoverWebColorVariant))
            SetAttribute(element, "visitedWebColorTypeId", VisitedWebColorTypeId)
            SetAttribute(element, "visitedWebColorVariant", CInt(VisitedWebColorVariant))
            SetAttribute(element, "textShadowHShadow", TextShadowHShadow)
            SetAttribute(element, "textShadowVShadow", TextShadowVShadow)
            SetAttribute(element, "textShadowBlur", TextShadowBlur)
            SetAttribute(element, "textShadowColorId", TextShadowColorId)
            SetAttribute(element, "textShadowColorVariant", TextShadowColorVariant)
            SetAttribute(element, "customLineHeight", CustomLineHeight)
            SetAttribute(element, "lineHeight", LineHeight)
            SetAttribute(element, "topMargin", TopMargin)
            SetAttribute(element, "width", Width)
            SetAttribute(element, "height", Height)
            SetAttribute(element, "align", CInt(Align))
            SetAttribute(element, "listStyleType", CInt(ListStyleType))
            SetAttribute(element, "listStyleImageWebFileId", ListStyleImageWebFileId)
            SetAttribute(element, "borderCollapse", CInt(BorderCollapse))
            SetAttribute(element, "horizontalBorderSpacing", HorizontalBorderSpacing)
            SetAttribute(element, "verticalBorderSpacing", VerticalBorderSpacing)
            SetAttribute(element, "textAlign", CInt(TextAlign))
            SetAttribute(element, "created", Created)
            SetAttribute(element, "createdBy", CreatedBy)
            SetAttribute(element, "lastEdited", LastEdited)
            SetAttribute(element, "lastEditedBy", LastEditedBy)
            Return element
        End Function

        Public Shared Function FromXml(ByVal provider As Provider, ByVal currentElement As System.Xml.XmlElement) As WebStyleSheetItem
            If currentElement Is Nothing Then Throw New ArgumentNullException("currentElement")
            Dim result As New WebStyleSheetItem(provider)
            result.WebStyleSheetItemId = GetInteger(currentElement, "webStyleSheetItemId")
            result.WebStyleSheetId = GetInteger(currentElement, "webStyleSheetId")
            result.Type = CType(GetInteger(currentElement, "type"), GartaNia.Fundamentals.Model.Web.WebStyleSheetItemType)
            result.Css = GetString(currentElement, "css")
            result.Italic = GetBoolean(currentElement, "italic")
            result.Underline = GetBoolean(currentElement, "underline")
            result.FontWeight = CType(GetInteger(currentElement, "fontWeight"), GartaNia.Fundamentals.Model.Web.WebStyleSheetItemFontWeightType)
            result.HoverItalic = GetBoolean(currentElement, "hoverItalic")
            result.HoverUnderline = GetBoolean(currentElement, "hoverUnderline")
            result.HoverFontWeight = CType(GetInteger(currentElement, "hoverFontWeight"), GartaNia.Fundamentals.Model.Web.WebStyleSheetItemFontWeightType)
            result.VisitedItalic = GetBoolean(currentElement, "visitedItalic")
            result.VisitedUnderline = GetBoolean(currentElement, "visitedUnderline")
            result.VisitedFontWeight = CType(GetInteger(currentElement, "visitedFontWeight"), GartaNia.Fundamentals.Model.Web.WebStyleSheetItemFontWeightType)
            result.FontFamilyId = GetInteger(currentElement, "fontFamilyId")
            result.FontSize = GetInteger(currentElement, "fontSize")
            result.WebColorTypeId = GetInteger(currentElement, "webColorTypeId")
            result.WebColorVariant = CType(GetInteger(currentElement, "webColorVariant"), GartaNia.Fundamentals.Model.Web.WebStyleSheetItemColorVariantType)
            result.HoverWebColorTypeId = GetInteger(currentElement, "hoverWebColorTypeId")
            result.HoverWebColorVariant = CType(GetInteger(currentElement, "hoverWebColorVariant"), GartaNia.Fundamentals.Model.Web.WebStyleSheetItemColorVariantType)
            result.VisitedWebColorTypeId = GetInteger(currentElement, "visitedWebColorTypeId")
            result.VisitedWebColorVariant = CType(GetInteger(currentElement, "visitedWebColorVariant"), GartaNia.Fundamentals.Model.Web.WebStyleSheetItemColorVariantType)
            result.TextShadowHShadow = GetInteger(currentElement, "textShadowHShadow")
            result.TextShadowVShadow = GetInteger(currentElement, "textShadowVShadow")
            result.TextShadowBlur = GetInteger(currentElement, "textShadowBlur")
            result.TextShadowColorId = GetInteger(currentElement, "textShadowColorId")
            result.TextShadowColorVariant = GetInteger(currentElement, "textShadowColorVariant")
            result.CustomLineHeight = GetBoolean(currentElement, "customLineHeight")
            result.LineHeight = GetInteger(currentElement, "lineHeight")
            result.TopMargin = GetInteger(currentElement, "topMargin")
            result.Width = GetInteger(currentElement, "width")
            result.Height = GetInteger(currentElement, "height")
            result.Align = CType(GetInteger(currentElement, "align"), GartaNia.Fundamentals.Model.Web.WebStyleSheetItemAlignType)
            result.ListStyleType = CType(GetInteger(currentElement, "listStyleType"), GartaNia.Fundamentals.Model.Web.WebStyleSheetItemListStyleType)
            result.ListStyleImageWebFileId = GetInteger(currentElement, "listStyleImageWebFileId")
            result.BorderCollapse = CType(GetInteger(currentElement, "borderCollapse"), GartaNia.Fundamentals.Model.Web.WebStyleSheetItemBorderCollapseType)
            result.HorizontalBorderSpacing = GetInteger(currentElement, "horizontalBorderSpacing")
            result.VerticalBorderSpacing = GetInteger(currentElement, "verticalBorderSpacing")
            result.TextAlign = CType(GetInteger(currentElement, "textAlign"), GartaNia.Fundamentals.Model.Web.WebStyleSheetItemTextAlignType)
            result.Created = GetDate(currentElement, "created")
            result.CreatedBy = GetInteger(currentElement, "createdBy")
            result.LastEdited = GetDate(currentElement, "lastEdited")
            result.LastEditedBy = GetInteger(currentElement, "lastEditedBy")
            Return result
        End Function

        Public Shared Function FromXml(ByVal provider As Provider, ByVal parentElement As System.Xml.XmlElement, ByVal name As String) As WebStyleSheetItem
            Dim element As System.Xml.XmlElement = TryCast(parentElement.SelectSingleNode(name), System.Xml.XmlElement)
            If element Is Nothing Then Return Nothing
            Return FromXml(provider, TryCast(element.FirstChild, System.Xml.XmlElement))
        End Function

        Public Shared Function FromUserFriendlyXml(ByVal provider As Provider, ByVal currentElement As System.Xml.XmlElement, ByVal version As String) As WebStyleSheetItem
            Return FromXml(provider, currentElement)
        End Function

        Public Shared Function LoadById(ByVal provider As Provider, webStyleSheetItemId As Integer) As GartaNia.Fundamentals.Model.Web.WebStyleSheetItem
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return provider.WebStyleSheetItem.LoadById(webStyleSheetItemId)
        End Function

        Public Shared Function LoadByWebStyleSheetId(ByVal provider As Provider, webStyleSheetId As Integer) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Web.WebStyleSheetItem)
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return provider.WebStyleSheetItem.LoadByWebStyleSheetId(webStyleSheetId)
        End Function

        Public Shared Function Save(ByVal provider As Provider, webStyleSheetItem As GartaNia.Fundamentals.Model.Web.WebStyleSheetItem) As Integer
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return provider.WebStyleSheetItem.Save(webStyleSheetItem)
        End Function

        Public Function Save() As Integer
            Return Provider.WebStyleSheetItem.Save(Me)
        End Function

        Public Shared Sub Delete(ByVal provider As Provider, webStyleSheetItemId As Integer)
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            provider.WebStyleSheetItem.Delete(webStyleSheetItemId)
        End Sub
    End Class
End Namespace

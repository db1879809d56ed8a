
Namespace Model.Web
    ''' <summary>
    ''' WebSiteThemeLayout record. Written from its callers and from the providers that load and save it
    ''' (property names and types as those providers read and write them).
    ''' </summary>
    Public Class WebSiteThemeLayout
        Inherits GartaNiaObject

        Protected Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub

        Public Property WebSiteThemeLayoutId As Integer
        Public Property Name As String
        Public Property Description As String
        Public Property Css As String
        Public Property CanvasAlignment As Model.Web.WebSiteThemeLayoutAlignmentType
        Public Property CanvasMinWidth As Integer
        Public Property CanvasMaxWidth As Integer
        Public Property CanvasMinHeight As Integer
        Public Property FontSizeBody As Double
        Public Property FontSizeH1 As Double
        Public Property FontSizeH2 As Double
        Public Property FontSizeH3 As Double
        Public Property FontSizeH4 As Double
        Public Property Created As Date
        Public Property CreatedBy As Integer
        Public Property LastEdited As Date
        Public Property LastEditedBy As Integer
        Public Property InUse As Boolean
        Public Property CanvasTopMargin As Integer
        Public Property CanvasRightMargin As Integer
        Public Property CanvasBottomMargin As Integer
        Public Property CanvasLeftMargin As Integer
        Public Property WebPartTopMargin As Integer
        Public Property WebPartRightMargin As Integer
        Public Property WebPartBottomMargin As Integer
        Public Property WebPartLeftMargin As Integer
        Public Property WebPartHorizontalMargin As Integer
        Public Property WebPartVerticalMargin As Integer

        Public Shared Function Create(ByVal provider As Provider) As WebSiteThemeLayout
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return New WebSiteThemeLayout(provider)
        End Function

        Public Overrides Function ToXml(ByVal parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
            Dim element As System.Xml.XmlElement = MyBase.ToXml(parentElement)
            SetAttribute(element, "webSiteThemeLayoutId", WebSiteThemeLayoutId)
            SetAttribute(element, "name", Name)
            SetAttribute(element, "description", Description)
            SetAttribute(element, "css", Css)
            SetAttribute(element, "canvasAlignment", CInt(CanvasAlignment))
            SetAttribute(element, "canvasMinWidth", CanvasMinWidth)
            SetAttribute(element, "canvasMaxWidth", CanvasMaxWidth)
            SetAttribute(element, "canvasMinHeight", CanvasMinHeight)
            SetAttribute(element, "fontSizeBody", FontSizeBody)
            SetAttribute(element, "fontSizeH1", FontSizeH1)
            SetAttribute(element, "fontSizeH2", FontSizeH2)
            SetAttribute(element, "fontSizeH3", FontSizeH3)
            SetAttribute(element, "fontSizeH4", FontSizeH4)
            SetAttribute(element, "created", Created)
            SetAttribute(element, "createdBy", CreatedBy)
            SetAttribute(element, "lastEdited", LastEdited)
            SetAttribute(element, "lastEditedBy", LastEditedBy)
            SetAttribute(element, "inUse", InUse)
            SetAttribute(element, "canvasTopMargin", CanvasTopMargin)
            SetAttribute(element, "canvasRightMargin", CanvasRightMargin)
            SetAttribute(element, "canvasBottomMargin", CanvasBottomMargin)
            SetAttribute(element, "canvasLeftMargin", CanvasLeftMargin)
            SetAttribute(element, "webPartTopMargin", WebPartTopMargin)
            SetAttribute(element, "webPartRightMargin", WebPartRightMargin)
            SetAttribute(element, "webPartBottomMargin", WebPartBottomMargin)
            SetAttribute(element, "webPartLeftMargin", WebPartLeftMargin)
            SetAttribute(element, "webPartHorizontalMargin", WebPartHorizontalMargin)
            SetAttribute(element, "webPartVerticalMargin", WebPartVerticalMargin)
            Return element
        End Function

        Public Shared Function FromXml(ByVal provider As Provider, ByVal currentElement As System.Xml.XmlElement) As WebSiteThemeLayout
            If currentElement Is Nothing Then Throw New ArgumentNullException("currentElement")
            Dim result As New WebSiteThemeLayout(provider)
            result.WebSiteThemeLayoutId = GetInteger(currentElement, "webSiteThemeLayoutId")
            result.Name = GetString(currentElement, "name")
            result.Description = GetString(currentElement, "description")
            result.Css = GetString(currentElement, "css")
            result.CanvasAlignment = CType(GetInteger(currentElement, "canvasAlignment"), Model.Web.WebSiteThemeLayoutAlignmentType)
            result.CanvasMinWidth = GetInteger(currentElement, "canvasMinWidth")
            result.CanvasMaxWidth = GetInteger(currentElement, "canvasMaxWidth")
            result.CanvasMinHeight = GetInteger(currentElement, "canvasMinHeight")
            result.FontSizeBody = GetDouble(currentElement, "fontSizeBody")
            result.FontSizeH1 = GetDouble(currentElement, "fontSizeH1")
            result.FontSizeH2 = GetDouble(currentElement, "fontSizeH2")
            result.FontSizeH3 = GetDouble(currentElement, "fontSizeH3")
            result.FontSizeH4 = GetDouble(currentElement, "fontSizeH4")
            result.Created = GetDate(currentElement, "created")
            result.CreatedBy = GetInteger(currentElement, "createdBy")
            result.LastEdited = GetDate(currentElement, "lastEdited")
            result.LastEditedBy = GetInteger(currentElement, "lastEditedBy")
            result.InUse = GetBoolean(currentElement, "inUse")
            result.CanvasTopMargin = GetInteger(currentElement, "canvasTopMargin")
            result.CanvasRightMargin = GetInteger(currentElement, "canvasRightMargin")
            result.CanvasBottomMargin = GetInteger(currentElement, "canvasBottomMargin")
            result.CanvasLeftMargin = GetInteger(currentElement, "canvasLeftMargin")
            result.WebPartTopMargin = GetInteger(currentElement, "webPartTopMargin")
            result.WebPartRightMargin = GetInteger(currentElement, "webPartRightMargin")
            result.WebPartBottomMargin = GetInteger(currentElement, "webPartBottomMargin")
            result.WebPartLeftMargin = GetInteger(currentElement, "webPartLeftMargin")
            result.WebPartHorizontalMargin = GetInteger(currentElement, "webPartHorizontalMargin")
            result.WebPartVerticalMargin = GetInteger(currentElement, "webPartVerticalMargin")
            Return result
        End Function

        Public Shared Function FromXml(ByVal provider As Provider, ByVal parentElement As System.Xml.XmlElement, ByVal name As String) As WebSiteThemeLayout
            Dim element As System.Xml.XmlElement = TryCast(parentElement.SelectSingleNode(name), System.Xml.XmlElement)
            If element Is Nothing Then Return Nothing
            Return FromXml(provider, TryCast(element.FirstChild, System.Xml.XmlElement))
        End Function

        Public Shared Function FromUserFriendlyXml(ByVal provider As Provider, ByVal currentElement As System.Xml.XmlElement, ByVal version As String) As WebSiteThemeLayout
            Return FromXml(provider, currentElement)
        End Function

        Public Shared Function LoadById(ByVal provider As Provider, webSiteThemeLayoutId As Integer) As GartaNia.Fundamentals.Model.Web.WebSiteThemeLayout
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return provider.WebSiteThemeLayout.LoadById(webSiteThemeLayoutId)
        End Function

        Public Shared Function LoadAll(ByVal provider As Provider) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Web.WebSiteThemeLayout)
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return provider.WebSiteThemeLayout.LoadAll()
        End Function

        Public Shared Function CheckName(ByVal provider As Provider, id As Integer, name As String) As Boolean
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return provider.WebSiteThemeLayout.CheckName(id, name)
        End Function

        Public Shared Function Save(ByVal provider As Provider, webSiteThemeLayout As GartaNia.Fundamentals.Model.Web.WebSiteThemeLayout) As Integer
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return provider.WebSiteThemeLayout.Save(webSiteThemeLayout)
        End Function

        Public Function Save() As Integer
            Return Provider.WebSiteThemeLayout.Save(Me)
        End Function

        Public Shared Sub Delete(ByVal provider As Provider, webSiteThemeLayoutId As Integer)
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            provider.WebSiteThemeLayout.Delete(webSiteThemeLayoutId)
        End Sub
    End Class
End Namespace

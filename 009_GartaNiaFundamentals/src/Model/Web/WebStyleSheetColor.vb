
Namespace Model.Web
    ''' <summary>
    ''' WebStyleSheetColor record. Written from its callers and from the providers that load and save it
    ''' (property names and types as those providers read and write them).
    ''' </summary>
    Partial Public Class WebStyleSheetColor
        Inherits GartaNiaObject

        Protected Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub

        Public Property WebStyleSheetColorId As Integer
        Public Property WebStyleSheetId As Integer
        Public Property WebColorTypeId As Integer
        Public Property NormalValue As String
        Public Property GradientValue As String
        Public Property LighterValue As String
        Public Property DarkerValue As String
        Public Property Created As Date
        Public Property CreatedBy As Integer
        Public Property LastEdited As Date
        Public Property LastEditedBy As Integer
        Public Property WebColorTypeName As String
        Public Property WebColorTypeGuid As Guid
        Public Property WebColorTypeSystemType As Integer
        Public Property InUse As Boolean

        Public Shared Function Create(ByVal provider As Provider) As WebStyleSheetColor
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return New WebStyleSheetColor(provider)
        End Function

        Public Overrides Function ToXml(ByVal parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
            Dim element As System.Xml.XmlElement = MyBase.ToXml(parentElement)
            SetAttribute(element, "webStyleSheetColorId", WebStyleSheetColorId)
            SetAttribute(element, "webStyleSheetId", WebStyleSheetId)
            SetAttribute(element, "webColorTypeId", WebColorTypeId)
            SetAttribute(element, "normalValue", NormalValue)
            SetAttribute(element, "gradientValue", GradientValue)
            SetAttribute(element, "lighterValue", LighterValue)
            SetAttribute(element, "darkerValue", DarkerValue)
            SetAttribute(element, "created", Created)
            SetAttribute(element, "createdBy", CreatedBy)
            SetAttribute(element, "lastEdited", LastEdited)
            SetAttribute(element, "lastEditedBy", LastEditedBy)
            SetAttribute(element, "webColorTypeName", WebColorTypeName)
            SetAttribute(element, "webColorTypeGuid", WebColorTypeGuid)
            SetAttribute(element, "webColorTypeSystemType", WebColorTypeSystemType)
            SetAttribute(element, "inUse", InUse)
            Return element
        End Function

        Public Shared Function FromXml(ByVal provider As Provider, ByVal currentElement As System.Xml.XmlElement) As WebStyleSheetColor
            If currentElement Is Nothing Then Throw New ArgumentNullException("currentElement")
            Dim result As New WebStyleSheetColor(provider)
            result.WebStyleSheetColorId = GetInteger(currentElement, "webStyleSheetColorId")
            result.WebStyleSheetId = GetInteger(currentElement, "webStyleSheetId")
            result.WebColorTypeId = GetInteger(currentElement, "webColorTypeId")
            result.NormalValue = GetString(currentElement, "normalValue")
            result.GradientValue = GetString(currentElement, "gradientValue")
            result.LighterValue = GetString(currentElement, "lighterValue")
            result.DarkerValue = GetString(currentElement, "darkerValue")
            result.Created = GetDate(currentElement, "created")
            result.CreatedBy = GetInteger(currentElement, "createdBy")
            result.LastEdited = GetDate(currentElement, "lastEdited")
            result.LastEditedBy = GetInteger(currentElement, "lastEditedBy")
            result.WebColorTypeName = GetString(currentElement, "webColorTypeName")
            result.WebColorTypeGuid = GetGuid(currentElement, "webColorTypeGuid")
            result.WebColorTypeSystemType = GetInteger(currentElement, "webColorTypeSystemType")
            result.InUse = GetBoolean(currentElement, "inUse")
            Return result
        End Function

        Public Shared Function FromXml(ByVal provider As Provider, ByVal parentElement As System.Xml.XmlElement, ByVal name As String) As WebStyleSheetColor
            Dim element As System.Xml.XmlElement = TryCast(parentElement.SelectSingleNode(name), System.Xml.XmlElement)
            If element Is Nothing Then Return Nothing
            Return FromXml(provider, TryCast(element.FirstChild, System.Xml.XmlElement))
        End Function

        Public Shared Function FromUserFriendlyXml(ByVal provider As Provider, ByVal currentElement As System.Xml.XmlElement, ByVal version As String) As WebStyleSheetColor
            Return FromXml(provider, currentElement)
        End Function

        Public Shared Function LoadById(ByVal provider As Provider, webStyleSheetItemId As Integer) As GartaNia.Fundamentals.Model.Web.WebStyleSheetColor
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return provider.WebStyleSheetColor.LoadById(webStyleSheetItemId)
        End Function

        Public Shared Function LoadByWebStyleSheetId(ByVal provider As Provider, webStyleSheetId As Integer) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Web.WebStyleSheetColor)
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return provider.WebStyleSheetColor.LoadByWebStyleSheetId(webStyleSheetId)
        End Function

        Public Shared Function Save(ByVal provider As Provider, webStyleSheetItem As GartaNia.Fundamentals.Model.Web.WebStyleSheetColor) As Integer
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return provider.WebStyleSheetColor.Save(webStyleSheetItem)
        End Function

        Public Function Save() As Integer
            Return Provider.WebStyleSheetColor.Save(Me)
        End Function

        Public Shared Sub Delete(ByVal provider As Provider, webStyleSheetItemId As Integer)
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            provider.WebStyleSheetColor.Delete(webStyleSheetItemId)
        End Sub
    End Class
End Namespace

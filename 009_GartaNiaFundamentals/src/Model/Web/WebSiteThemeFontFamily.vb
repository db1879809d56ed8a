
Namespace Model.Web
    ''' <summary>
    ''' WebSiteThemeFontFamily record. Written from its callers and from the providers that load and save it
    ''' (property names and types as those providers read and write them).
    ''' </summary>
    Public Class WebSiteThemeFontFamily
        Inherits GartaNiaObject

        Protected Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub

        Public Property WebSiteThemeFontFamilyId As Integer
        Public Property FontFamily As String
        Public Property Name As String
        Public Property WebSiteThemeFontFamilyGuid As Guid
        Public Property Created As Date
        Public Property CreatedBy As Integer
        Public Property LastEdited As Date
        Public Property LastEditedBy As Integer
        Public Property InUse As Boolean

        Public Shared Function Create(ByVal provider As Provider) As WebSiteThemeFontFamily
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return New WebSiteThemeFontFamily(provider)
        End Function

        Public Overrides Function ToXml(ByVal parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
            Dim element As System.Xml.XmlElement = MyBase.ToXml(parentElement)
            SetAttribute(element, "webSiteThemeFontFamilyId", WebSiteThemeFontFamilyId)
            SetAttribute(element, "fontFamily", FontFamily)
            SetAttribute(element, "name", Name)
            SetAttribute(element, "webSiteThemeFontFamilyGuid", WebSiteThemeFontFamilyGuid)
            SetAttribute(element, "created", Created)
            SetAttribute(element, "createdBy", CreatedBy)
            SetAttribute(element, "lastEdited", LastEdited)
            SetAttribute(element, "lastEditedBy", LastEditedBy)
            SetAttribute(element, "inUse", InUse)
            Return element
        End Function

        Public Shared Function FromXml(ByVal provider As Provider, ByVal currentElement As System.Xml.XmlElement) As WebSiteThemeFontFamily
            If currentElement Is Nothing Then Throw New ArgumentNullException("currentElement")
            Dim result As New WebSiteThemeFontFamily(provider)
            result.WebSiteThemeFontFamilyId = GetInteger(currentElement, "webSiteThemeFontFamilyId")
            result.FontFamily = GetString(currentElement, "fontFamily")
            result.Name = GetString(currentElement, "name")
            result.WebSiteThemeFontFamilyGuid = GetGuid(currentElement, "webSiteThemeFontFamilyGuid")
            result.Created = GetDate(currentElement, "created")
            result.CreatedBy = GetInteger(currentElement, "createdBy")
            result.LastEdited = GetDate(currentElement, "lastEdited")
            result.LastEditedBy = GetInteger(currentElement, "lastEditedBy")
            result.InUse = GetBoolean(currentElement, "inUse")
            Return result
        End Function

        Public Shared Function FromXml(ByVal provider As Provider, ByVal parentElement As System.Xml.XmlElement, ByVal name As String) As WebSiteThemeFontFamily
            Dim element As System.Xml.XmlElement = TryCast(parentElement.SelectSingleNode(name), System.Xml.XmlElement)
            If element Is Nothing Then Return Nothing
            Return FromXml(provider, TryCast(element.FirstChild, System.Xml.XmlElement))
        End Function

        Public Shared Function FromUserFriendlyXml(ByVal provider As Provider, ByVal currentElement As System.Xml.XmlElement, ByVal version As String) As WebSiteThemeFontFamily
            Return FromXml(provider, currentElement)
        End Function

        Public Shared Function LoadById(ByVal provider As Provider, webSiteThemeId As Integer) As GartaNia.Fundamentals.Model.Web.WebSiteThemeFontFamily
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return provider.WebSiteThemeFontFamily.LoadById(webSiteThemeId)
        End Function

        Public Shared Function LoadByGuid(ByVal provider As Provider, webSiteThemeGuid As Guid) As GartaNia.Fundamentals.Model.Web.WebSiteThemeFontFamily
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return provider.WebSiteThemeFontFamily.LoadByGuid(webSiteThemeGuid)
        End Function

        Public Shared Function LoadAll(ByVal provider As Provider) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Web.WebSiteThemeFontFamily)
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return provider.WebSiteThemeFontFamily.LoadAll()
        End Function

        Public Shared Function CheckName(ByVal provider As Provider, id As Integer, name As String) As Boolean
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return provider.WebSiteThemeFontFamily.CheckName(id, name)
        End Function

        Public Shared Function Save(ByVal provider As Provider, webSite As GartaNia.Fundamentals.Model.Web.WebSiteThemeFontFamily) As Integer
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return provider.WebSiteThemeFontFamily.Save(webSite)
        End Function

        Public Function Save() As Integer
            Return Provider.WebSiteThemeFontFamily.Save(Me)
        End Function

        Public Shared Sub Delete(ByVal provider As Provider, webSiteThemeFontFamilyId As Integer)
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            provider.WebSiteThemeFontFamily.Delete(webSiteThemeFontFamilyId)
        End Sub
    End Class
End Namespace

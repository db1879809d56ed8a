
Namespace Model.Web
    ''' <summary>
    ''' WebStyleSheet record. Written from its callers and from the providers that load and save it
    ''' (property names and types as those providers read and write them).
    ''' </summary>
    Partial Public Class WebStyleSheet
        Inherits GartaNiaObject

        Protected Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub

        Public Property WebStyleSheetId As Integer
        Public Property Name As String
        Public Property ParentId As Integer
        Public Property LayoutId As Integer
        Public Property Created As Date
        Public Property CreatedBy As Integer
        Public Property LastEdited As Date
        Public Property LastEditedBy As Integer
        Public Property InUse As Boolean

        Public Shared Function Create(ByVal provider As Provider) As WebStyleSheet
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return New WebStyleSheet(provider)
        End Function

        Public Overrides Function ToXml(ByVal parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
            Dim element As System.Xml.XmlElement = MyBase.ToXml(parentElement)
            SetAttribute(element, "webStyleSheetId", WebStyleSheetId)
            SetAttribute(element, "name", Name)
            SetAttribute(element, "parentId", ParentId)
            SetAttribute(element, "layoutId", LayoutId)
            SetAttribute(element, "created", Created)
            SetAttribute(element, "createdBy", CreatedBy)
            SetAttribute(element, "lastEdited", LastEdited)
            SetAttribute(element, "lastEditedBy", LastEditedBy)
            SetAttribute(element, "inUse", InUse)
            Return element
        End Function

        Public Shared Function FromXml(ByVal provider As Provider, ByVal currentElement As System.Xml.XmlElement) As WebStyleSheet
            If currentElement Is Nothing Then Throw New ArgumentNullException("currentElement")
            Dim result As New WebStyleSheet(provider)
            result.WebStyleSheetId = GetInteger(currentElement, "webStyleSheetId")
            result.Name = GetString(currentElement, "name")
            result.ParentId = GetInteger(currentElement, "parentId")
            result.LayoutId = GetInteger(currentElement, "layoutId")
            result.Created = GetDate(currentElement, "created")
            result.CreatedBy = GetInteger(currentElement, "createdBy")
            result.LastEdited = GetDate(currentElement, "lastEdited")
            result.LastEditedBy = GetInteger(currentElement, "lastEditedBy")
            result.InUse = GetBoolean(currentElement, "inUse")
            Return result
        End Function

        Public Shared Function FromXml(ByVal provider As Provider, ByVal parentElement As System.Xml.XmlElement, ByVal name As String) As WebStyleSheet
            Dim element As System.Xml.XmlElement = TryCast(parentElement.SelectSingleNode(name), System.Xml.XmlElement)
            If element Is Nothing Then Return Nothing
            Return FromXml(provider, TryCast(element.FirstChild, System.Xml.XmlElement))
        End Function

        Public Shared Function FromUserFriendlyXml(ByVal provider As Provider, ByVal currentElement As System.Xml.XmlElement, ByVal version As String) As WebStyleSheet
            Return FromXml(provider, currentElement)
        End Function

        Public Shared Function LoadById(ByVal provider As Provider, webStyleSheetId As Integer) As GartaNia.Fundamentals.Model.Web.WebStyleSheet
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return provider.WebStyleSheet.LoadById(webStyleSheetId)
        End Function

        Public Shared Function LoadByFontFamilyId(ByVal provider As Provider, fontFamilyId As Integer) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Web.WebStyleSheet)
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return provider.WebStyleSheet.LoadByFontFamilyId(fontFamilyId)
        End Function

        Public Shared Function LoadAll(ByVal provider As Provider) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Web.WebStyleSheet)
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return provider.WebStyleSheet.LoadAll()
        End Function

        Public Shared Function Save(ByVal provider As Provider, webStyleSheet As GartaNia.Fundamentals.Model.Web.WebStyleSheet, skipLastEdited As Boolean) As Integer
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return provider.WebStyleSheet.Save(webStyleSheet, skipLastEdited)
        End Function

        Public Function Save(skipLastEdited As Boolean) As Integer
            Return Provider.WebStyleSheet.Save(Me, skipLastEdited)
        End Function

        Public Shared Sub Delete(ByVal provider As Provider, webStyleSheetId As Integer)
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            provider.WebStyleSheet.Delete(webStyleSheetId)
        End Sub

        Public Shared Function CheckName(ByVal provider As Provider, WebStyleSheetId As Integer, name As String) As Boolean
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return provider.WebStyleSheet.CheckName(WebStyleSheetId, name)
        End Function
    End Class
End Namespace

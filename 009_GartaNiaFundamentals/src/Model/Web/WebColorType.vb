
Namespace Model.Web
    ''' <summary>
    ''' WebColorType record. Written from its callers and from the providers that load and save it
    ''' (property names and types as those providers read and write them).
    ''' </summary>
    Public Class WebColorType
        Inherits GartaNiaObject

        Protected Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub

        Public Property WebColorTypeId As Integer
        Public Property Name As String
        Public Property SystemType As Model.Web.WebColorTypeSystemType
        Public Property WebColorTypeGuid As Guid
        Public Property DefaultValue As String
        Public Property Index As Integer
        Public Property Created As Date
        Public Property CreatedBy As Integer
        Public Property LastEdited As Date
        Public Property LastEditedBy As Integer
        Public Property WebInUseItemId As Integer
        Public Property Type As NodeType
        Public Property InUse As Boolean
        Public Property DisableDelete As Boolean

        Public Shared Function Create(ByVal provider As Provider) As WebColorType
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return New WebColorType(provider)
        End Function

        Public Overrides Function ToXml(ByVal parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
            Dim element As System.Xml.XmlElement = MyBase.ToXml(parentElement)
            SetAttribute(element, "webColorTypeId", WebColorTypeId)
            SetAttribute(element, "name", Name)
            SetAttribute(element, "systemType", CInt(SystemType))
            SetAttribute(element, "webColorTypeGuid", WebColorTypeGuid)
            SetAttribute(element, "defaultValue", DefaultValue)
            SetAttribute(element, "index", Index)
            SetAttribute(element, "created", Created)
            SetAttribute(element, "createdBy", CreatedBy)
            SetAttribute(element, "lastEdited", LastEdited)
            SetAttribute(element, "lastEditedBy", LastEditedBy)
            SetAttribute(element, "webInUseItemId", WebInUseItemId)
            SetAttribute(element, "type", CInt(Type))
            SetAttribute(element, "inUse", InUse)
            SetAttribute(element, "disableDelete", DisableDelete)
            Return element
        End Function

        Public Shared Function FromXml(ByVal provider As Provider, ByVal currentElement As System.Xml.XmlElement) As WebColorType
            If currentElement Is Nothing Then Throw New ArgumentNullException("currentElement")
            Dim result As New WebColorType(provider)
            result.WebColorTypeId = GetInteger(currentElement, "webColorTypeId")
            result.Name = GetString(currentElement, "name")
            result.SystemType = CType(GetInteger(currentElement, "systemType"), Model.Web.WebColorTypeSystemType)
            result.WebColorTypeGuid = GetGuid(currentElement, "webColorTypeGuid")
            result.DefaultValue = GetString(currentElement, "defaultValue")
            result.Index = GetInteger(currentElement, "index")
            result.Created = GetDate(currentElement, "created")
            result.CreatedBy = GetInteger(currentElement, "createdBy")
            result.LastEdited = GetDate(currentElement, "lastEdited")
            result.LastEditedBy = GetInteger(currentElement, "lastEditedBy")
            result.WebInUseItemId = GetInteger(currentElement, "webInUseItemId")
            result.Type = CType(GetInteger(currentElement, "type"), NodeType)
            result.InUse = GetBoolean(currentElement, "inUse")
            result.DisableDelete = GetBoolean(currentElement, "disableDelete")
            Return result
        End Function

        Public Shared Function FromXml(ByVal provider As Provider, ByVal parentElement As System.Xml.XmlElement, ByVal name As String) As WebColorType
            Dim element As System.Xml.XmlElement = TryCast(parentElement.SelectSingleNode(name), System.Xml.XmlElement)
            If element Is Nothing Then Return Nothing
            Return FromXml(provider, TryCast(element.FirstChild, System.Xml.XmlElement))
        End Function

        Public Shared Function FromUserFriendlyXml(ByVal provider As Provider, ByVal currentElement As System.Xml.XmlElement, ByVal version As String) As WebColorType
            Return FromXml(provider, currentElement)
        End Function

        Public Shared Function LoadById(ByVal provider As Provider, webStyleSheetId As Int32) As GartaNia.Fundamentals.Model.Web.WebColorType
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return provider.WebColorType.LoadById(webStyleSheetId)
        End Function

        Public Shared Function LoadByGuid(ByVal provider As Provider, guid As Guid) As GartaNia.Fundamentals.Model.Web.WebColorType
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return provider.WebColorType.LoadByGuid(guid)
        End Function

        Public Shared Function LoadAll(ByVal provider As Provider) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Web.WebColorType)
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return provider.WebColorType.LoadAll()
        End Function

        Public Shared Function LoadInUseItemListByWebColorTypeId(ByVal provider As Provider, webColorTypeId As Int32) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Web.WebInUseItem)
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return provider.WebColorType.LoadInUseItemListByWebColorTypeId(webColorTypeId)
        End Function

        Public Shared Function Save(ByVal provider As Provider, webColorType As GartaNia.Fundamentals.Model.Web.WebColorType) As Int32
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return provider.WebColorType.Save(webColorType)
        End Function

        Public Function Save() As Int32
            Return Provider.WebColorType.Save(Me)
        End Function

        Public Shared Sub Delete(ByVal provider As Provider, webColorTypeId As Int32)
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            provider.WebColorType.Delete(webColorTypeId)
        End Sub

        Public Shared Function CheckName(ByVal provider As Provider, WebStyleSheetId As Integer, name As String) As Boolean
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return provider.WebColorType.CheckName(WebStyleSheetId, name)
        End Function
    End Class
End Namespace

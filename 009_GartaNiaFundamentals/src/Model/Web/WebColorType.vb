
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

        ''' <summary>Matches the id in a css class of the form class="Color12_0_back" (the digits only).</summary>
        Public Shared ReadOnly WebColorTypeIdCssClassRegEx As New System.Text.RegularExpressions.Regex("(?<=class=[""']Color)\d+(?=_\d+_((fore)|(back))[""'])", System.Text.RegularExpressions.RegexOptions.IgnoreCase)

        ''' <summary>Matches the guid in a css class of the form class="Color{guid}_0_back" (the guid only).</summary>
        Public Shared ReadOnly ColorCssClassGuidRegEx As New System.Text.RegularExpressions.Regex("(?<=class=[""']Color)[0-9a-f]{8}-[0-9a-f]{4}-[0-9a-f]{4}-[0-9a-f]{4}-[0-9a-f]{12}(?=_\d+_((fore)|(back))[""'])", System.Text.RegularExpressions.RegexOptions.IgnoreCase)

        ''' <summary>The colour type as a WebColorType element; its ids are written as "0" and it stays
        ''' identified by webColorTypeGuid.</summary>
        Public Function ExportToXml(ByVal provider As Provider, ByVal currentXmlDocument As System.Xml.XmlDocument) As String
            Dim currentElement As System.Xml.XmlElement = currentXmlDocument.CreateElement("WebColorType")
            Dim workElement As System.Xml.XmlElement = ToXml(currentElement)
            If workElement.HasAttribute("webColorTypeId") Then workElement.Attributes("webColorTypeId").Value = "0"
            If workElement.HasAttribute("webInUseItemId") Then workElement.Attributes("webInUseItemId").Value = "0"
            Return workElement.OuterXml
        End Function

        Public Shared Function ImportFromXml(ByVal provider As Provider, ByVal webColorTypeXmlString As String, ByRef webSerializableObject As WebSerializableObject) As WebColorType
            Dim xmlDocument As New System.Xml.XmlDocument()
            xmlDocument.XmlResolver = Nothing
            xmlDocument.LoadXml(webColorTypeXmlString)
            Dim currentElement As System.Xml.XmlElement = xmlDocument.DocumentElement
            If currentElement.Name <> GetType(WebColorType).Name Then Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(WebColorType).Name, currentElement.Name))

            Dim result As New WebColorType(provider)
            result.Name = webSerializableObject.GetStringWithDefault(currentElement, "name")
            result.SystemType = CType(webSerializableObject.GetEnumValueWithDefault(currentElement, "systemType", GetType(Model.Web.WebColorTypeSystemType)), Model.Web.WebColorTypeSystemType)
            result.WebColorTypeGuid = webSerializableObject.GetGuidWithDefault(currentElement, "webColorTypeGuid")
            result.DefaultValue = webSerializableObject.GetStringWithDefault(currentElement, "defaultValue")
            result.Index = webSerializableObject.GetIntegerWithDefault(currentElement, "index")
            result.Created = webSerializableObject.GetDateWithDefault(currentElement, "created")
            result.CreatedBy = webSerializableObject.GetIntegerWithDefault(currentElement, "createdBy")
            result.LastEdited = webSerializableObject.GetDateWithDefault(currentElement, "lastEdited")
            result.LastEditedBy = webSerializableObject.GetIntegerWithDefault(currentElement, "lastEditedBy")
            result.Type = CType(webSerializableObject.GetIntegerWithDefault(currentElement, "type"), NodeType)
            ' The id of the exporting installation is not kept.
            result.WebColorTypeId = 0
            Return result
        End Function
    End Class
End Namespace

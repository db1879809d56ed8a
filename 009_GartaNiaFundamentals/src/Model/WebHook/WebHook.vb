
Namespace Model.WebHook
    ''' <summary>
    ''' WebHook record. Written from its callers and from the providers that load and save it
    ''' (property names and types as those providers read and write them).
    ''' </summary>
    Public Class WebHook
        Inherits GartaNiaObject

        Protected Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub

        Public Property WebHookId As Integer
        Public Property Name As String
        Public Property Enabled As Boolean
        Public Property TableId As Enums.TableId
        Public Property EventTypeId As WebHookEventType
        Public Property Type As String
        Public Property TypeDisplayName As String
        Public Property Url As String
        Public Property Description As String

        Public Shared Function Create(ByVal provider As Provider) As WebHook
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return New WebHook(provider)
        End Function

        Public Overrides Function ToXml(ByVal parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
            Dim element As System.Xml.XmlElement = MyBase.ToXml(parentElement)
            SetAttribute(element, "webHookId", WebHookId)
            SetAttribute(element, "name", Name)
            SetAttribute(element, "enabled", Enabled)
            SetAttribute(element, "tableId", CInt(TableId))
            SetAttribute(element, "eventTypeId", CInt(EventTypeId))
            SetAttribute(element, "type", Type)
            SetAttribute(element, "typeDisplayName", TypeDisplayName)
            SetAttribute(element, "url", Url)
            SetAttribute(element, "description", Description)
            Return element
        End Function

        Public Shared Function FromXml(ByVal provider As Provider, ByVal currentElement As System.Xml.XmlElement) As WebHook
            If currentElement Is Nothing Then Throw New ArgumentNullException("currentElement")
            Dim result As New WebHook(provider)
            result.WebHookId = GetInteger(currentElement, "webHookId")
            result.Name = GetString(currentElement, "name")
            result.Enabled = GetBoolean(currentElement, "enabled")
            result.TableId = CType(GetInteger(currentElement, "tableId"), Enums.TableId)
            result.EventTypeId = CType(GetInteger(currentElement, "eventTypeId"), WebHookEventType)
            result.Type = GetString(currentElement, "type")
            result.TypeDisplayName = GetString(currentElement, "typeDisplayName")
            result.Url = GetString(currentElement, "url")
            result.Description = GetString(currentElement, "description")
            Return result
        End Function

        Public Shared Function FromXml(ByVal provider As Provider, ByVal parentElement As System.Xml.XmlElement, ByVal name As String) As WebHook
            Dim element As System.Xml.XmlElement = TryCast(parentElement.SelectSingleNode(name), System.Xml.XmlElement)
            If element Is Nothing Then Return Nothing
            Return FromXml(provider, TryCast(element.FirstChild, System.Xml.XmlElement))
        End Function

        Public Shared Function FromUserFriendlyXml(ByVal provider As Provider, ByVal currentElement As System.Xml.XmlElement, ByVal version As String) As WebHook
            Return FromXml(provider, currentElement)
        End Function

        Public Shared Function Save(ByVal provider As Provider, webhook As GartaNia.Fundamentals.Model.WebHook.WebHook) As Int32
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return provider.WebHook.Save(webhook)
        End Function

        Public Function Save() As Int32
            Return Provider.WebHook.Save(Me)
        End Function

        Public Shared Function LoadAll(ByVal provider As Provider) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.WebHook.WebHook)
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return provider.WebHook.LoadAll()
        End Function

        Public Shared Function LoadById(ByVal provider As Provider, webHookId As Int32) As GartaNia.Fundamentals.Model.WebHook.WebHook
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return provider.WebHook.LoadById(webHookId)
        End Function

        Public Shared Function LoadByTableIdListIDs(ByVal provider As Provider, idList As String, tableId As TableId) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.WebHook.WebHook)
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return provider.WebHook.LoadByTableIdListIDs(idList, tableId)
        End Function

        Public Shared Function LoadAllHomogeneous(ByVal provider As Provider, tableId As TableId, eventType As WebHookEventType, typeId As Int32) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.WebHook.WebHook)
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return provider.WebHook.LoadAllHomogeneous(tableId, eventType, typeId)
        End Function

        Public Shared Sub Delete(ByVal provider As Provider, webHookId As Int32)
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            provider.WebHook.Delete(webHookId)
        End Sub

        Public Shared Function IsValidName(ByVal provider As Provider, name As String, webHookId As Int32) As Boolean
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return provider.WebHook.IsValidName(name, webHookId)
        End Function
    End Class
End Namespace

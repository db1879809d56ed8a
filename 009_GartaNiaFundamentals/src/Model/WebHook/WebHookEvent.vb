
Namespace Model.WebHook
    ''' <summary>
    ''' WebHookEvent record. Written from its callers and from the providers that load and save it
    ''' (property names and types as those providers read and write them).
    ''' </summary>
    Public Class WebHookEvent
        Inherits GartaNiaObject

        Protected Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub

        Public Property Id As Integer
        Public Property WebHookId As Integer
        Public Property JsonBody As String
        Public Property AddDate As Date
        Public Property StartDate As Date?
        Public Property EndDate As Date?
        Public Property Duration As String
        Public Property Status As WebHookEventStatus
        Public Property Retries As Integer
        Public Property NextRetry As Date
        Public Property HttpResponseCode As Integer
        Public Property HttpResponseBody As String
        Public Property ObjectId As Integer
        Public Property TableId As TableId
        Public Property ObjectNumber As String
        Public Property WebHookUrl As String
        Public Property StartedBy As Integer

        Public Shared Function Create(ByVal provider As Provider) As WebHookEvent
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return New WebHookEvent(provider)
        End Function

        Public Overrides Function ToXml(ByVal parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
            Dim element As System.Xml.XmlElement = MyBase.ToXml(parentElement)
            SetAttribute(element, "id", Id)
            SetAttribute(element, "webHookId", WebHookId)
            SetAttribute(element, "jsonBody", JsonBody)
            SetAttribute(element, "addDate", AddDate)
            If StartDate.HasValue Then SetAttribute(element, "startDate", StartDate.Value)
            If EndDate.HasValue Then SetAttribute(element, "endDate", EndDate.Value)
            SetAttribute(element, "duration", Duration)
            SetAttribute(element, "status", CInt(Status))
            SetAttribute(element, "retries", Retries)
            SetAttribute(element, "nextRetry", NextRetry)
            SetAttribute(element, "httpResponseCode", HttpResponseCode)
            SetAttribute(element, "httpResponseBody", HttpResponseBody)
            SetAttribute(element, "objectId", ObjectId)
            SetAttribute(element, "tableId", CInt(TableId))
            SetAttribute(element, "objectNumber", ObjectNumber)
            SetAttribute(element, "webHookUrl", WebHookUrl)
            SetAttribute(element, "startedBy", StartedBy)
            Return element
        End Function

        Public Shared Function FromXml(ByVal provider As Provider, ByVal currentElement As System.Xml.XmlElement) As WebHookEvent
            If currentElement Is Nothing Then Throw New ArgumentNullException("currentElement")
            Dim result As New WebHookEvent(provider)
            result.Id = GetInteger(currentElement, "id")
            result.WebHookId = GetInteger(currentElement, "webHookId")
            result.JsonBody = GetString(currentElement, "jsonBody")
            result.AddDate = GetDate(currentElement, "addDate")
            If currentElement.HasAttribute("startDate") Then result.StartDate = GetDate(currentElement, "startDate")
            If currentElement.HasAttribute("endDate") Then result.EndDate = GetDate(currentElement, "endDate")
            result.Duration = GetString(currentElement, "duration")
            result.Status = CType(GetInteger(currentElement, "status"), WebHookEventStatus)
            result.Retries = GetInteger(currentElement, "retries")
            result.NextRetry = GetDate(currentElement, "nextRetry")
            result.HttpResponseCode = GetInteger(currentElement, "httpResponseCode")
            result.HttpResponseBody = GetString(currentElement, "httpResponseBody")
            result.ObjectId = GetInteger(currentElement, "objectId")
            result.TableId = CType(GetInteger(currentElement, "tableId"), TableId)
            result.ObjectNumber = GetString(currentElement, "objectNumber")
            result.WebHookUrl = GetString(currentElement, "webHookUrl")
            result.StartedBy = GetInteger(currentElement, "startedBy")
            Return result
        End Function

        Public Shared Function FromXml(ByVal provider As Provider, ByVal parentElement As System.Xml.XmlElement, ByVal name As String) As WebHookEvent
            Dim element As System.Xml.XmlElement = TryCast(parentElement.SelectSingleNode(name), System.Xml.XmlElement)
            If element Is Nothing Then Return Nothing
            Return FromXml(provider, TryCast(element.FirstChild, System.Xml.XmlElement))
        End Function

        Public Shared Function FromUserFriendlyXml(ByVal provider As Provider, ByVal currentElement As System.Xml.XmlElement, ByVal version As String) As WebHookEvent
            Return FromXml(provider, currentElement)
        End Function

        Public Shared Function Save(ByVal provider As Provider, webhook As GartaNia.Fundamentals.Model.WebHook.WebHookEvent) As Int32
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return provider.WebHookEvent.Save(webhook)
        End Function

        Public Function Save() As Int32
            Return Provider.WebHookEvent.Save(Me)
        End Function

        Public Shared Function LoadAllByWebHookId(ByVal provider As Provider, webhookId As Int32, Optional webhookEventStartId As Integer = Nothing, Optional ByRef webhookEventsCount As Integer = Nothing) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.WebHook.WebHookEvent)
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return provider.WebHookEvent.LoadAllByWebHookId(webhookId, webhookEventStartId, webhookEventsCount)
        End Function

        Public Shared Function LoadAllPending(ByVal provider As Provider) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.WebHook.WebHookEvent)
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return provider.WebHookEvent.LoadAllPending()
        End Function

        Public Shared Sub DeleteObsolete(ByVal provider As Provider)
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            provider.WebHookEvent.DeleteObsolete()
        End Sub
    End Class
End Namespace


Namespace Model.Workflow
    ''' <summary>
    ''' WorkflowTrackingItem record. Written from its callers and from the providers that load and save it
    ''' (property names and types as those providers read and write them).
    ''' </summary>
    Partial Public Class WorkflowTrackingItem
        Inherits GartaNiaObject

        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub

        Public Property Id As Integer
        Public Property Occurred As Date
        Public Property Name As String
        Public Property StatusString As String
        Public Property Details As String
        Public Property WorkflowInstance As String

        ''' <summary>
        ''' A tracking entry is plain data and needs no provider.
        ''' </summary>
        Public Shared Function Create() As WorkflowTrackingItem
            Return New WorkflowTrackingItem()
        End Function

        Public Overrides Function ToXml(ByVal parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
            Dim element As System.Xml.XmlElement = MyBase.ToXml(parentElement)
            SetAttribute(element, "id", Id)
            SetAttribute(element, "occurred", Occurred)
            SetAttribute(element, "name", Name)
            SetAttribute(element, "statusString", StatusString)
            SetAttribute(element, "details", Details)
            SetAttribute(element, "workflowInstance", WorkflowInstance)
            Return element
        End Function

        Public Shared Function FromXml(ByVal provider As Provider, ByVal currentElement As System.Xml.XmlElement) As WorkflowTrackingItem
            If currentElement Is Nothing Then Throw New ArgumentNullException("currentElement")
            Dim result As New WorkflowTrackingItem(provider)
            result.Id = GetInteger(currentElement, "id")
            result.Occurred = GetDate(currentElement, "occurred")
            result.Name = GetString(currentElement, "name")
            result.StatusString = GetString(currentElement, "statusString")
            result.Details = GetString(currentElement, "details")
            result.WorkflowInstance = GetString(currentElement, "workflowInstance")
            Return result
        End Function

        Public Shared Function FromXml(ByVal provider As Provider, ByVal parentElement As System.Xml.XmlElement, ByVal name As String) As WorkflowTrackingItem
            Dim element As System.Xml.XmlElement = TryCast(parentElement.SelectSingleNode(name), System.Xml.XmlElement)
            If element Is Nothing Then Return Nothing
            Return FromXml(provider, TryCast(element.FirstChild, System.Xml.XmlElement))
        End Function

        Public Shared Function FromUserFriendlyXml(ByVal provider As Provider, ByVal currentElement As System.Xml.XmlElement, ByVal version As String) As WorkflowTrackingItem
            Return FromXml(provider, currentElement)
        End Function

    End Class
End Namespace

' Carries filter criteria for workflow instances (table, instance state, workflow id and optional
' started and completed time periods) and round-trips them through XML. ToXml writes the three
' scalar values as integer attributes on the element it gets from the base serializer, and appends
' each time period only when one is set. FromXmlString parses a string and hands its first element
' under the object root onward. The parent-and-name overload takes the first child of the named
' element. Both reach the element overload, which checks the tag name and fills a new instance.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model

Public Class WorkflowInstanceFilter2_8
    Inherits SerializableObject
    Public Sub New(tableId As TableId, state As GartaNia.Fundamentals.Enums.Workflow.WorkflowInstanceState, workflowId As Integer, startedCustomTimePeriod As CustomTimePeriod, completedCustomTimePeriod As Model.CustomTimePeriod)
        Me.TableId = tableId
        Me.WorkflowInstanceState = state
        Me.WorkflowId = workflowId
        Me.StartedCustomTimePeriod = startedCustomTimePeriod
        Me.CompletedCustomTimePeriod = completedCustomTimePeriod
    End Sub
    ''' <summary>
    ''' Used by FromXml; it starts with TableId and state at 99 and WorkflowId at -1, and FromXml
    ''' overwrites all three from the attributes.
    ''' </summary>
    Public Sub New()
        Me.TableId = 99
        Me.WorkflowInstanceState = 99
        Me.WorkflowId = -1
    End Sub

    Public Property TableId As TableId
    Public Property WorkflowInstanceState As Enums.Workflow.WorkflowInstanceState
    Public Property WorkflowId As Integer
    Public Property StartedCustomTimePeriod As CustomTimePeriod
    Public Property CompletedCustomTimePeriod As CustomTimePeriod

    Public Overrides Function ToXml(ByVal parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
        Dim xmlObj As System.Xml.XmlElement = MyBase.ToXml(parentElement)
        ' Enum values are cast to Integer so the attributes hold numbers, which FromXml reads back
        ' with GetInteger and converts to the enum types.
        SetAttribute(xmlObj, "tableId", CInt(Me.TableId))
        SetAttribute(xmlObj, "workflowId", Me.WorkflowId)
        SetAttribute(xmlObj, "workflowInstanceState", CInt(Me.WorkflowInstanceState))

        ' A period that is Nothing is left out of the XML rather than written empty.
        If Not Me.StartedCustomTimePeriod Is Nothing Then
            Me.StartedCustomTimePeriod.ToXml(xmlObj, "startedCustomTimePeriod")
        End If

        If Not Me.CompletedCustomTimePeriod Is Nothing Then
            Me.CompletedCustomTimePeriod.ToXml(xmlObj, "completedCustomTimePeriod")
        End If

        Return xmlObj
    End Function

    Public Overloads Shared Function FromXml(provider As Provider, ByVal currentElement As System.Xml.XmlElement) As WorkflowInstanceFilter2_8
        ' Rejects with an ArgumentException any element whose tag is not the class name.
        If currentElement.Name <> GetType(WorkflowInstanceFilter2_8).Name Then
            Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(CustomTimePeriod).Name, currentElement.Name))
        End If
        Dim result As New WorkflowInstanceFilter2_8

        result.TableId = GetInteger(currentElement, "tableId")
        result.WorkflowId = GetInteger(currentElement, "workflowId")
        result.WorkflowInstanceState = GetInteger(currentElement, "workflowInstanceState")

        ' Both periods are read back by name whether or not ToXml wrote them.
        result.StartedCustomTimePeriod = CustomTimePeriod.FromXml(provider, currentElement, "startedCustomTimePeriod")
        result.CompletedCustomTimePeriod = CustomTimePeriod.FromXml(provider, currentElement, "completedCustomTimePeriod")

        Return result
    End Function

    Public Overloads Shared Function FromXml(provider As Provider, ByVal parentElement As System.Xml.XmlElement, ByVal nodeName As String) As WorkflowInstanceFilter2_8
        ' GetElementsByTagName searches all descendants, so the first matching element anywhere
        ' under the parent is used, not only a direct child.
        Dim xmlList As Xml.XmlNodeList = parentElement.GetElementsByTagName(nodeName)
        If xmlList Is Nothing OrElse xmlList.Count <= 0 OrElse xmlList.Item(0).Name <> nodeName Then
            Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(CustomTimePeriod).Name, If(xmlList IsNot Nothing AndAlso xmlList.Count > 0, xmlList.Item(0).Name, String.Empty)))
        End If
        ' The named element wraps the filter, and its first child is expected to be the
        ' WorkflowInstanceFilter2_8 element itself.
        Dim xmlObj As System.Xml.XmlElement = xmlList.Item(0).FirstChild

        Return FromXml(provider, xmlObj)
    End Function

    Public Overloads Shared Function FromXmlString(provider As Provider, xmlString As String) As WorkflowInstanceFilter2_8
        Dim xmlDoc As New Xml.XmlDocument
        xmlDoc.LoadXml(xmlString)
        ' Expects a document whose root is object, and takes its first element child as the filter
        ' element.
        Dim xmlDocElement As System.Xml.XmlElement = TryCast(xmlDoc.SelectSingleNode("/object/*"), System.Xml.XmlElement)

        Return FromXml(provider, xmlDocElement)
    End Function


End Class

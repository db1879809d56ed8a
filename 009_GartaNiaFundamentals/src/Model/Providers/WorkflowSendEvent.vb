' Declares the provider contract for queued workflow send events. It covers adding an event for an
' instance given as a string, listing all events or those for an instance id, recording the last
' error on an event, and deleting one event or clearing all. It also handles a notification with
' its custom data and part list. Subclasses implement each MustOverride member, and FromXml
' forwards to the model type with this provider.
Namespace Model.Providers

    Public MustInherit Class WorkflowSendEvent
        Inherits ProviderBase(Of GartaNia.Fundamentals.Model.Workflow.WorkflowSendEvent)

        ''' <summary>
        ''' The instance is identified by a string here, but by an integer id in LoadByInstanceId.
        ''' </summary>
        Public MustOverride Function AddEventToQueue(ByVal workflowInstance As String, ByVal eventNumber As System.Int32, ByVal approverId As Integer, ByVal approverName As String) As Integer
        Public MustOverride Function LoadAll() As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Workflow.WorkflowSendEvent)
        Public MustOverride Function LoadByInstanceId(ByVal id As Integer) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Workflow.WorkflowSendEvent)
        Public MustOverride Sub UpdateLastErrorOnSendEvent(ByVal workflowSendEventId As Integer, ByVal lastError As String)
        Public MustOverride Sub DeleteEvent(ByVal workflowSendEventId As Integer)
        Public MustOverride Sub ClearEvents()

        Public MustOverride Function HandleNotification(ByVal notificationId As Integer, ByVal customData As String, ByVal partList As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Part.Part)) As Boolean

        Public Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub

        Public Overrides Function FromXml(ByVal currentElement As System.Xml.XmlElement) As GartaNia.Fundamentals.Model.Workflow.WorkflowSendEvent
            Return GartaNia.Fundamentals.Model.Workflow.WorkflowSendEvent.FromXml(Me.Provider, currentElement)
        End Function

    End Class

End Namespace

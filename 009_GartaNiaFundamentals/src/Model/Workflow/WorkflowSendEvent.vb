Namespace Model.Workflow

  ''' <summary>
  ''' An event queued for a workflow instance, together with the approver who sent it. The instance
  ''' is addressed by its identifier string rather than its integer id. WorkflowInstance.Abort
  ''' queues one of these with CONST_SYSTEM_EVENT_NUMBER_ABORT_WORKFLOW (-13) as EventNumber.
  ''' </summary>
  Public Class WorkflowSendEvent
    Inherits GartaNiaObject

#Region "Constructor"

    Private Sub New(ByVal provider As Provider)
      MyBase.New(provider)

    End Sub

#End Region

    Public Const WorkflowInstanceMaxLength As Integer = 255
    Private _WorkflowInstance As String
    Private _WorkflowSendEventId As Integer
    Private _EventNumber As Integer
    Private _LastError As String
    Private _ApproverId As Integer
    Public Const ApproverNameMaxLength As Integer = 200
    ''' <summary>
    ''' Starts as an empty string rather than Nothing.
    ''' </summary>
    Private _ApproverName As String = ""

    Public Property WorkflowInstance() As String
      Get
        Return _WorkflowInstance
      End Get
      Set(ByVal value As String)
        _WorkflowInstance = value
      End Set
    End Property

    Public Property WorkflowSendEventId() As Integer
      Get
        Return _WorkflowSendEventId
      End Get
      Set(ByVal value As Integer)
        _WorkflowSendEventId = value
      End Set
    End Property

    ''' <summary>
    ''' Can be negative: WorkflowInstance.Abort queues -13 here.
    ''' </summary>
    Public Property EventNumber() As Integer
      Get
        Return _EventNumber
      End Get
      Set(ByVal value As Integer)
        _EventNumber = value
      End Set
    End Property

    Public Property LastError() As String
      Get
        Return _LastError
      End Get
      Set(ByVal value As String)
        _LastError = value
      End Set
    End Property

    Public Property ApproverId() As Integer
      Get
        Return _ApproverId
      End Get
      Set(ByVal value As Integer)
        _ApproverId = value
      End Set
    End Property

    Public Property ApproverName() As String
      Get
        Return _ApproverName
      End Get
      Set(ByVal value As String)
        _ApproverName = value
      End Set
    End Property


    ''' <summary>
    ''' Create brand new
    ''' </summary>
    ''' <param name="provider">The provider object that has the connection to database</param>
    Public Shared Function Create(ByVal provider As Provider) As WorkflowSendEvent
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If

      Dim workflowSendEvent As New WorkflowSendEvent(provider)

      Return workflowSendEvent
    End Function

    ''' <summary>
    ''' Converts the <see cref="GartaNiaObject"/> to XML.
    ''' </summary>
    ''' <param name="parentElement">The parent element.</param>
    ''' <returns>
    ''' The XmlElement created for this <see cref="GartaNiaObject"/>.
    ''' </returns>
    Public Overrides Function ToXml(ByVal parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
      Dim elementName As System.Xml.XmlElement

      elementName = MyBase.ToXml(parentElement)
      ' Attribute names must match FromXml exactly because XML attribute names are case-sensitive.
      SetAttribute(elementName, "workflowSendEventId", Me.WorkflowSendEventId)
      SetAttribute(elementName, "workflowInstance", Me.WorkflowInstance)
      SetAttribute(elementName, "eventNumber", Me.EventNumber)
      SetAttribute(elementName, "lastError", Me.LastError)
      SetAttribute(elementName, "approverId", Me.ApproverId)
      SetAttribute(elementName, "approverName", Me.ApproverName)

      Return elementName
    End Function

    ''' <summary>
    ''' Instansiates a <see cref="WorkflowSendEvent"/> from XML.
    ''' </summary>
    ''' <param name="provider">The provider object that has the connection to database</param>
    ''' <param name="currentElement">The XML element.</param>
    ''' <returns>The instansiated <see cref="WorkflowSendEvent"/>.</returns>
    Public Shared Function FromXml(ByVal provider As Provider, ByVal currentElement As System.Xml.XmlElement) As WorkflowSendEvent
      ' The element name must equal the class name. currentElement must not be Nothing, and
      ' provider is not checked here as it is in Create.
      If currentElement.Name <> GetType(WorkflowSendEvent).Name Then
        Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.",
                                                  GetType(WorkflowSendEvent).Name, currentElement.Name))
      End If

      Return New WorkflowSendEvent(provider) With {.WorkflowInstance = GetString(currentElement, "workflowInstance"),
                                                   .WorkflowSendEventId = GetInteger(currentElement, "workflowSendEventId"),
                                                   .EventNumber = GetInteger(currentElement, "eventNumber"),
                                                   .LastError = GetString(currentElement, "lastError"),
                                                   .ApproverId = GetInteger(currentElement, "approverId"),
                                                   .ApproverName = GetString(currentElement, "approverName")}
    End Function

    ''' <summary>
    ''' Reloads the object from the database.
    ''' </summary>
    Public Overrides Sub Reload()

    End Sub

    ''' <summary>
    ''' Add an event to the queue to be processed
    ''' </summary>
    ''' <param name="provider">The provider object that has the connection to database</param>
    ''' <param name="workflowInstance">The workflow instance id</param>
    ''' <param name="eventNumber">The event number</param>
    ''' <param name="approverId">The id of approver item</param>
    ''' <param name="approverName">The name of approver item</param>
    Public Shared Function AddEventToQueue(ByVal provider As Provider, ByVal workflowInstance As String, ByVal eventNumber As Integer,
                                           ByVal approverId As Integer, ByVal approverName As String) As Integer
      ' The integer returned is whatever the provider returns for the queued event.
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If

      Return provider.WorkflowSendEvent.AddEventToQueue(workflowInstance, eventNumber, approverId, approverName)
    End Function

    ''' <summary>
    '''  Load all WorkflowSendEvent
    ''' </summary>
    ''' <param name="provider">The provider object that has the connection to database</param>
    Public Shared Function LoadAll(ByVal provider As Provider) As GartaNiaObjectList(Of WorkflowSendEvent)
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If

      Return provider.WorkflowSendEvent.LoadAll()
    End Function

    ''' <summary>
    '''  Load all WorkflowSendEvent by ID
    ''' </summary>
    ''' <param name="provider">The provider object that has the connection to database</param>
    ''' <param name="id">workflow instance Id</param>
    Public Shared Function LoadByInstanceId(ByVal provider As Provider, ByVal id As Integer) As GartaNiaObjectList(Of WorkflowSendEvent)

      ' AddEventToQueue takes the instance string, but this method looks events up by the integer
      ' instance id.
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If

      Return provider.WorkflowSendEvent.LoadByInstanceId(id)

    End Function

    ''' <summary>
    '''  Update last error for send event
    ''' </summary>
    ''' <param name="provider">The provider object that has the connection to database</param>
    ''' <param name="workflowSendEventId">Send event Id</param>
    ''' <param name="lastError">last error</param>
    Public Shared Sub UpdateLastErrorOnSendEvent(ByVal provider As Provider, ByVal workflowSendEventId As Integer, ByVal lastError As String)

      ' Writes the error by event id straight through the provider. No loaded WorkflowSendEvent is
      ' needed, and none is updated.
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If

      provider.WorkflowSendEvent.UpdateLastErrorOnSendEvent(workflowSendEventId, lastError)
    End Sub

    ''' <summary>
    '''   Delete elements in send collection by Id
    ''' </summary>
    ''' <param name="provider">The provider object that has the connection to database</param>
    ''' <param name="workflowSendEventId">The id of the event to delete</param>
    Public Shared Sub DeleteEvent(ByVal provider As Provider, ByVal workflowSendEventId As Integer)
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If

      provider.WorkflowSendEvent.DeleteEvent(workflowSendEventId)
    End Sub

    ''' <summary>
    ''' Clear all events found in the workflow send collection
    ''' </summary>
    ''' <param name="provider">The provider object that has the connection to database</param>
    Public Shared Sub ClearEvents(ByVal provider As Provider)

      ' Removes every queued event, not only the events of one instance.
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If

      provider.WorkflowSendEvent.ClearEvents()
    End Sub


    ''' <summary>
    ''' Call the webservice for sending notification and IF ok save it to db
    ''' </summary>
    ''' <param name="provider">The provider object that has the connection to database</param>
    ''' <param name="notificationId">The notification Id</param>
    ''' <param name="customData">The custum data for teh notification</param>
    ''' <param name="partList">The part that will be possible to open in the notification</param>
    ''' <returns>true to indicate send was done</returns>
    Public Shared Function HandleNotification(ByVal provider As Provider, ByVal notificationId As Integer, ByVal customData As String,
                                               ByVal partList As GartaNiaObjectList(Of Part.Part)) As Boolean

      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If

      ' The provider decides the returned value. This method only checks provider and passes the
      ' arguments through.
      Return provider.WorkflowSendEvent.HandleNotification(notificationId, customData, partList)
    End Function

  End Class
End Namespace

Namespace Model.Workflow

  ''' <summary>
  ''' Links a workflow to a system event and holds a condition string. A link is identified by the
  ''' pair WorkflowId and SystemEventId, which is what Delete and LoadByIds take.
  ''' </summary>
  Public Class WorkflowSystemEvent
    Inherits GartaNiaObject

#Region "Constructor"

    ''' <summary>
    ''' Private, so callers get instances through Create or FromXml.
    ''' </summary>
    Private Sub New(ByVal provider As Provider)
      MyBase.New(provider)

    End Sub

#End Region

    ''' <summary>
    '''  Reloads the object from the database
    ''' </summary>
    Public Overrides Sub Reload()

    End Sub

    ''' <summary>
    '''  Create brand new
    ''' </summary>
    ''' <param name="provider">The provider object that has the connection to database</param>
    Public Shared Function Create(ByVal provider As Provider) As WorkflowSystemEvent
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If

      Return New WorkflowSystemEvent(provider)
    End Function

    ''' <summary>
    ''' Save a object
    ''' </summary>
    ''' <param name="provider">The provider object that has the connection to database</param>
    ''' <param name="workflowSystemEvent">The workflowSystemEvent to save</param>
    Public Shared Sub Save(ByVal provider As Provider, ByVal workflowSystemEvent As WorkflowSystemEvent)
      ' Shared and given the object to store. The provider argument is used, not the provider the
      ' object was created with.
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If

      provider.WorkflowSystemEvent.Save(workflowSystemEvent)
    End Sub

    ''' <summary>
    '''  Load all WorkflowSystemEvent by WorkflowId
    ''' </summary>
    ''' <param name="provider">The provider object that has the connection to database</param>
    ''' <param name="workflowId">The id of the workflow to load system events for</param>
    ''' <returns>A list of WorkflowSystemEvent</returns>
    Public Shared Function LoadByWorkflowId(ByVal provider As Provider, ByVal workflowId As Integer) As GartaNiaObjectList(Of WorkflowSystemEvent)
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If

      Return provider.WorkflowSystemEvent.LoadByWorkflowId(workflowId)
    End Function

    ''' <summary>
    '''  Load all WorkflowSystemEvent by SystemEventId
    ''' </summary>
    ''' <param name="provider">The provider object that has the connection to database</param>
    ''' <param name="systemEventId">The id of the system event to load for </param>
    ''' <returns>A list of WorkflowSystemEvent</returns>
    Public Shared Function LoadBySystemEventId(ByVal provider As Provider, ByVal systemEventId As Integer) As GartaNiaObjectList(Of WorkflowSystemEvent)
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If

      Return provider.WorkflowSystemEvent.LoadBySystemEventId(systemEventId)
    End Function

    ''' <summary>
    '''  Load a unique WorkflowSystemEvent by supplied ids
    ''' </summary>
    ''' <param name="provider">The provider object that has the connection to database</param>
    ''' <param name="workflowId">The id of workflow to load</param>
    ''' <param name="systemEventId">The id of system event to load</param>
    ''' <returns>A a list of WorkflowSystemEvent</returns>
    Public Shared Function LoadByIds(ByVal provider As Provider, ByVal workflowId As Integer, ByVal systemEventId As Integer) As GartaNiaObjectList(Of WorkflowSystemEvent)
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If

      ' Returns a list rather than a single object, so callers must pick the entry themselves.
      Return provider.WorkflowSystemEvent.LoadByIds(workflowId, systemEventId)
    End Function

    ''' <summary>
    '''   Load all WorkflowSystemEvents
    ''' </summary>
    ''' <param name="provider">The provider object that has the connection to database</param>
    ''' <returns>A list of all WorkflowSystemEvent in db</returns>
    Public Shared Function LoadAll(ByVal provider As Provider) As GartaNiaObjectList(Of WorkflowSystemEvent)
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If

      Return provider.WorkflowSystemEvent.LoadAll()
    End Function

    ''' <summary>
    ''' Delete a workflow/system-event relation
    ''' </summary>
    ''' <param name="provider">The provider object that has the connection to database</param>
    ''' <param name="workflowId">The id of the workflow to delete relation for</param>
    ''' <param name="systemEventId">The id of the system event to delete relation for</param>
    Public Shared Sub Delete(ByVal provider As Provider, ByVal workflowId As Integer, ByVal systemEventId As Integer)
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If

      provider.WorkflowSystemEvent.Delete(workflowId, systemEventId)
    End Sub

    ''' <summary>
    '''   Load all WorkflowSystemEvent that matches the <paramref name="systemEvent"/>
    ''' </summary>
    ''' <param name="provider">The provider object that has the connection to database</param>
    ''' <param name="systemEvent">The system event to load</param>
    ''' <returns>A list of WorkflowSystemEvent</returns>
    Public Shared Function LoadBySystemEvent(ByVal provider As Provider, ByVal systemEvent As SystemEvent.SupportedSystemEvent) As GartaNiaObjectList(Of WorkflowSystemEvent)
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If

      ' Reuses the id lookup, so each SupportedSystemEvent value must equal the stored system
      ' event id.
      Return provider.WorkflowSystemEvent.LoadBySystemEventId(CInt(systemEvent))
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
      ' StartUpFormId is not written here and not read by FromXml, so it does not survive an XML
      ' round trip. Attribute names must match FromXml exactly.
      SetAttribute(elementName, "workflowId", Me.WorkflowId)
      SetAttribute(elementName, "systemEventId", Me.SystemEventId)
      SetAttribute(elementName, "condition", Me.Condition)

      Return elementName
    End Function

    ''' <summary>
    ''' Instansiates a <see cref="WorkflowSystemEvent"/> from XML.
    ''' </summary>
    ''' <param name="provider">The provider object that has the connection to database</param>
    ''' <param name="currentElement">The XML element.</param>
    ''' <returns>The instansiated <see cref="WorkflowSystemEvent"/>.</returns>
    Public Shared Function FromXml(ByVal provider As Provider, ByVal currentElement As System.Xml.XmlElement) As WorkflowSystemEvent
      ' The element name must equal the class name. currentElement must not be Nothing, and
      ' provider is not checked here as it is in Create.
      If currentElement.Name <> GetType(WorkflowSystemEvent).Name Then
        Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.",
                                                GetType(WorkflowSystemEvent).Name, currentElement.Name))
      End If

      Return New WorkflowSystemEvent(provider) With {.WorkflowId = GetInteger(currentElement, "workflowId"),
                                                     .SystemEventId = GetInteger(currentElement, "systemEventId"),
                                                     .Condition = GetString(currentElement, "condition")}
    End Function

#Region "Properties"

    Private _WorkflowId As Integer
    Private _SystemEventId As Integer
    Private _Condition As String
    Private _StartUpFormId As Integer

    Public Property WorkflowId() As Integer
      Get
        Return _WorkflowId
      End Get
      Set(ByVal value As Integer)
        _WorkflowId = value
      End Set
    End Property
    Public Property SystemEventId() As Integer
      Get
        Return _SystemEventId
      End Get
      Set(ByVal value As Integer)
        _SystemEventId = value
      End Set
    End Property
    Public Property Condition() As String
      Get
        Return _Condition
      End Get
      Set(ByVal value As String)
        _Condition = value
      End Set
    End Property

    Public Property StartUpFormId() As Integer
      Get
        Return _StartUpFormId
      End Get
      Set(ByVal value As Integer)
        _StartUpFormId = value
      End Set
    End Property

#End Region 'Properties

  End Class

End Namespace

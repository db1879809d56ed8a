' Holds tracking data for one workflow instance: a list of WorkflowTrackingItem, a numeric
' internal id and the last exception. The shared methods check the provider and forward to
' provider.WorkflowTracking. Some of them pass a connection string and a Guid or internal id
' through unchanged. In XML the item list and the exception are written as named children ("items"
' and "lastException") and the id as an attribute. Instances are built through Create or FromXml.
Namespace Model.Workflow
  Public Class WorkflowTracking
    Inherits GartaNiaObject

    ''' <summary>
    ''' All tracking items
    ''' </summary>
    Private _Items As GartaNiaObjectList(Of WorkflowTrackingItem)

    ''' <summary>
    ''' May be Nothing; ToXml then writes no items child.
    ''' </summary>
    Public Property Items() As GartaNiaObjectList(Of WorkflowTrackingItem)
      Get
        Return _Items
      End Get
      Set(ByVal Value As GartaNiaObjectList(Of WorkflowTrackingItem))
        _Items = Value
      End Set
    End Property

    ''' <summary>
    ''' The internal id of the workflow instance
    ''' </summary>
    Private _WorkflowInstanceInternalId As Long
    ''' <summary>
    ''' Held as Long but carried through XML as a Double; see ToXml and FromXml for the precision
    ''' this allows.
    ''' </summary>
    Public Property WorkflowInstanceInternalId() As Long
      Get
        Return _WorkflowInstanceInternalId
      End Get
      Set(ByVal Value As Long)
        _WorkflowInstanceInternalId = Value
      End Set
    End Property

    ''' <summary>
    ''' Holds the last exception
    ''' </summary>
    Private _LastException As GartaNiaException
    Public Property LastException() As GartaNiaException
      Get
        Return _LastException
      End Get
      Set(ByVal Value As GartaNiaException)
        _LastException = Value
      End Set
    End Property


    ''' <summary>
    ''' Create brand new
    ''' </summary>
    ''' <param name="provider">The provider object that has the connection to database</param>
    Public Shared Function Create(ByVal provider As Provider) As WorkflowTracking
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If

      ' Items and LastException start as Nothing and the internal id as 0 until set.
      Return New WorkflowTracking(provider)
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

      ' A Nothing list is skipped rather than written as an empty child.
      If Not _Items Is Nothing Then
        _Items.ToXml(elementName, "items")
      End If
      ' The Long is converted to Double, which is exact for magnitudes up to 2^53
      ' (9,007,199,254,740,992). Beyond that, neighbouring ids can map to the same value. For
      ' example, 123 is written as 123 and read back as 123.
      SetAttribute(elementName, "workflowInstanceInternalId", CType(WorkflowInstanceInternalId, Double))
      ' The exception is written as a child named "lastException" only when present.
      If Not LastException Is Nothing Then
        LastException.ToXml(elementName, "lastException")
      End If

      Return elementName
    End Function

    ''' <summary>
    ''' Instansiates a <see cref="WorkflowTracking"/> from XML.
    ''' </summary>
    ''' <param name="provider">The provider object that has the connection to database</param>
    ''' <param name="currentElement">The XML element.</param>
    ''' <returns>The instansiated <see cref="WorkflowTracking"/>.</returns>
    Public Shared Function FromXml(ByVal provider As Provider, ByVal currentElement As System.Xml.XmlElement) As WorkflowTracking
      If currentElement.Name <> GetType(WorkflowTracking).Name Then
        Throw New ArgumentException(String.Format("The tag name of the current element " &
                                                   "in the XML is not correct. Expected: {0}. " &
                                                   "Was {1}.",
                                                   GetType(WorkflowTracking).Name, currentElement.Name))
      End If

      Dim workflowTracking As New WorkflowTracking(provider)
      With workflowTracking
        ' The list is rebuilt from the "items" child that ToXml wrote.
        .Items = GartaNiaObjectList(Of WorkflowTrackingItem).FromXml(currentElement, "items")

        ' When the attribute is absent, the id stays at its default 0.
        If Not (currentElement.Attributes("workflowInstanceInternalId") Is Nothing) Then
          ' Parses the text as a Double and converts it with CLng. Because ToXml wrote a whole
          ' number, "123" becomes 123.0 and then 123.
          .WorkflowInstanceInternalId = CLng(Xml.XmlConvert.ToDouble(currentElement.Attributes("workflowInstanceInternalId").Value))
        End If
        ' Reads the child that ToXml wrote under the same name.
        .LastException = GartaNiaException.FromXml(currentElement, "lastException")
      End With

      Return workflowTracking
    End Function

    ''' <summary>
    ''' Reloads the object from the database.
    ''' </summary>
    Public Overrides Sub Reload()

    End Sub

    Public Shared Function LoadSqlTrackingWorkflowInstance(ByVal provider As Provider, ByVal persistanceDBConnectionString As String,
                                                           ByVal workflowInstance As Guid) As WorkflowTracking
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If

      ' The connection string and the Guid are passed to the provider unchanged.
      Return provider.WorkflowTracking.LoadSqlTrackingWorkflowInstance(persistanceDBConnectionString, workflowInstance)
    End Function

    ''' <summary>
    ''' Deletes by the numeric internal id; the overload below takes the Guid instead.
    ''' </summary>
    Public Shared Sub DeleteWorkflowInstance(ByVal provider As Provider, ByVal persistanceDBConnectionString As String, ByVal workflowInstanceInternalId As Long)
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If

      provider.WorkflowTracking.DeleteWorkflowInstance(persistanceDBConnectionString, workflowInstanceInternalId)
    End Sub

    Public Shared Sub DeleteWorkflowInstance(ByVal provider As Provider, ByVal persistanceDBConnectionString As String, ByVal workflowInstanceGUID As Guid)
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If

      provider.WorkflowTracking.DeleteWorkflowInstance(persistanceDBConnectionString, workflowInstanceGUID)
    End Sub

    ''' <summary>
    ''' Unlike LoadSqlTrackingWorkflowInstance, this method takes no connection string. It calls the
    ''' provider's LoadTrackingWorkflowInstance.
    ''' </summary>
    Public Shared Function LoadTrackingWorkflowItems(ByVal provider As Provider, ByVal workflowInstance As Guid) As WorkflowTracking
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If

      Return provider.WorkflowTracking.LoadTrackingWorkflowInstance(workflowInstance)
    End Function

    ''' <summary>
    ''' Constructor
    ''' </summary>
    Private Sub New(ByVal provider As Provider)
      ' The constructor is private, so outside code obtains instances through Create or FromXml.
      MyBase.New(provider)

    End Sub

  End Class

End Namespace

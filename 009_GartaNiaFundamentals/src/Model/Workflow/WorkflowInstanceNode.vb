' Represents one workflow instance as a row for listing, with display data that WorkflowInstance
' lacks: record number, title, description and event count. It omits WorkflowId, WorkflowVersionId
' and IsNewWorkflow. Lists come from provider.WorkflowInstanceNode.LoadAll with a filter. It has
' no save method of its own. CanLocate and HasError derive yes/no answers from the loaded fields.
' ToXml and FromXml mirror each other, but neither writes nor reads Deleted, so that flag is only
' kept in memory.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Enums.Workflow

Namespace Model.Workflow

  Public Class WorkflowInstanceNode
    Inherits GartaNiaObject

#Region "Constructor"

    ''' <summary>
    ''' The constructor is private, so outside code goes through Create or FromXml; the provider is
    ''' stored by the base class.
    ''' </summary>
    Private Sub New(ByVal provider As Provider)
      MyBase.New(provider)

    End Sub

#End Region 'Constructor

    Private _WorkflowInstanceId As Integer
    Private _TableId As TableId
    Private _RecordId As Integer
    ''' <summary>
    ''' Unlike WorkflowInstance, none of the date fields here is initialised to MIN_DATE. A fresh
    ''' node holds Date's default value in Initiated, Started and Completed.
    ''' </summary>
    Private _Initiated As Date
    Private _InitiatedBy As Integer

    Public Const InitiatedBy_NameMaxLength As Integer = 50
    Private _InitiatedBy_Name As String
    Private _InitiatedBy_DisplayName As String
    Public Const WorkflowNameMaxLength As Integer = 200
    Private _WorkflowName As String
    Private _RecordNumber As String
    Public Const TitleMaxLength As Integer = 200
    Private _Title As String
    Public Const DescriptionMaxLength As Integer = 500
    ''' <summary>
    ''' Starts as String.Empty, so WorkflowDescription reads as empty rather than Nothing until it
    ''' is set. FromXml overwrites it with whatever GetString returns.
    ''' </summary>
    Private _WorkflowDescription As String = String.Empty
    ''' <summary>
    ''' Only set from the provider or from XML; nothing in this class counts events.
    ''' </summary>
    Private _EventCount As Integer
    Private _WorkflowVersion As Integer
    Public Const WorkflowInstanceMaxLength As Integer = 255
    Private _WorkflowInstance As String
    Private _Started As Date
    Private _Completed As Date
    Private _State As WorkflowInstanceState
    ''' <summary>
    ''' Left out of ToXml and FromXml, so after an XML round trip it is back to False.
    ''' </summary>
    Private _Deleted As Boolean
    Public Const LastErrorMaxLength As Integer = 35000
    Private _LastError As String

    Public Property WorkflowInstanceId() As Integer
      Get
        Return _WorkflowInstanceId
      End Get
      Set(ByVal value As Integer)
        _WorkflowInstanceId = value
      End Set
    End Property

    Public Property TableId() As TableId
      Get
        Return _TableId
      End Get
      Set(ByVal value As TableId)
        _TableId = value
      End Set
    End Property

    Public Property RecordId() As Integer
      Get
        Return _RecordId
      End Get
      Set(ByVal value As Integer)
        _RecordId = value
      End Set
    End Property

    Public Property Initiated() As DateTime
      Get
        Return _Initiated
      End Get
      Set(ByVal value As DateTime)
        _Initiated = value
      End Set
    End Property

    Public Property InitiatedBy() As Integer
      Get
        Return _InitiatedBy
      End Get
      Set(ByVal value As Integer)
        _InitiatedBy = value
      End Set
    End Property

    Public Property InitiatedBy_Name() As String
      Get
        Return _InitiatedBy_Name
      End Get
      Set(ByVal value As String)
        _InitiatedBy_Name = value
      End Set
    End Property

    Public Property InitiatedBy_DisplayName() As String
      Get
        Return _InitiatedBy_DisplayName
      End Get
      Set(ByVal value As String)
        _InitiatedBy_DisplayName = value
      End Set
    End Property

    Public Property WorkflowName() As String
      Get
        Return _WorkflowName
      End Get
      Set(ByVal value As String)
        _WorkflowName = value
      End Set
    End Property

    Public Property RecordNumber() As String
      Get
        Return _RecordNumber
      End Get
      Set(ByVal value As String)
        _RecordNumber = value
      End Set
    End Property

    Public Property Title() As String
      Get
        Return _Title
      End Get
      Set(ByVal value As String)
        _Title = value
      End Set
    End Property

    Public Property WorkflowDescription() As String
      Get
        Return _WorkflowDescription
      End Get
      Set(ByVal value As String)
        _WorkflowDescription = value
      End Set
    End Property
    Public Property EventCount() As Integer
      Get
        Return _EventCount
      End Get
      Set(ByVal value As Integer)
        _EventCount = value
      End Set
    End Property

    Public Property WorkflowVersion() As Integer
      Get
        Return _WorkflowVersion
      End Get
      Set(ByVal value As Integer)
        _WorkflowVersion = value
      End Set
    End Property

    Public Property WorkflowInstance() As String
      Get
        Return _WorkflowInstance
      End Get
      Set(ByVal value As String)
        _WorkflowInstance = value
      End Set
    End Property

    Public Property Started() As Date
      Get
        Return _Started
      End Get
      Set(ByVal value As Date)
        _Started = value
      End Set
    End Property

    Public Property Completed() As Date
      Get
        Return _Completed
      End Get
      Set(ByVal value As Date)
        _Completed = value
      End Set
    End Property

    Public Property State() As WorkflowInstanceState
      Get
        Return _State
      End Get
      Set(ByVal value As WorkflowInstanceState)
        _State = value
      End Set
    End Property

    Public Property Deleted() As Boolean
      Get
        Return _Deleted
      End Get
      Set(ByVal value As Boolean)
        _Deleted = value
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

    Public Function CanLocate() As Boolean
      ' Worksheet and ProcessType records count as locatable whatever RecordNumber holds. Any
      ' other table needs a non-empty RecordNumber. For example, Worksheet with RecordNumber
      ' Nothing gives True, while another table with RecordNumber "" gives False.
      If TableId = TableId.Worksheet OrElse TableId = TableId.ProcessType Then
        Return True
      Else
        Return Not String.IsNullOrEmpty(RecordNumber)
      End If
    End Function

    Public Function HasError() As Boolean
      ' Nothing and "" both mean no error. A string of only spaces counts as an error, because
      ' IsNullOrEmpty does not trim.
      Return Not String.IsNullOrEmpty(LastError)
    End Function

    ''' <summary>
    ''' Create brand new
    ''' </summary>
    ''' <param name="provider">The provider object that has the connection to database</param>
    Public Shared Function Create(ByVal provider As Provider) As WorkflowInstanceNode
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If

      ' The provider must not be Nothing; the new node has all other fields at their defaults.
      Return New WorkflowInstanceNode(provider)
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

      ' These keys differ from WorkflowInstance's. Here "workflowInstanceId" is lowercase, while
      ' "Initiated", "InitiatedBy" and the two name keys are capitalised. The two classes' XML is
      ' therefore not interchangeable. FromXml below reads exactly these spellings.
      elementName = MyBase.ToXml(parentElement)
      SetAttribute(elementName, "state", CType(Me.State, Integer))
      SetAttribute(elementName, "workflowInstanceId", Me.WorkflowInstanceId)
      SetAttribute(elementName, "workflowInstance", Me.WorkflowInstance)
      SetAttribute(elementName, "workflowVersion", Me.WorkflowVersion)
      SetAttribute(elementName, "workflowName", Me.WorkflowName)
      SetAttribute(elementName, "workflowDescription", Me.WorkflowDescription)
      SetAttribute(elementName, "tableId", CInt(Me.TableId))
      SetAttribute(elementName, "recordId", Me.RecordId)
      SetAttribute(elementName, "title", Me.Title)
      SetAttribute(elementName, "recordNumber", Me.RecordNumber)
      SetAttribute(elementName, "Initiated", Me.Initiated)
      SetAttribute(elementName, "InitiatedBy", Me.InitiatedBy)
      SetAttribute(elementName, "InitiatedBy_Name", Me.InitiatedBy_Name)
      SetAttribute(elementName, "InitiatedBy_DisplayName", Me.InitiatedBy_DisplayName)
      SetAttribute(elementName, "started", Me.Started)
      SetAttribute(elementName, "completed", Me.Completed)
      SetAttribute(elementName, "lastError", Me.LastError)
      SetAttribute(elementName, "eventCount", Me.EventCount)
      Return elementName
    End Function

    ''' <summary>
    ''' Instansiates a <see cref="WorkflowInstanceNode"/> from XML.
    ''' </summary>
    ''' <param name="provider">The provider object that has the connection to database</param>
    ''' <param name="currentElement">The XML element.</param>
    ''' <returns>The instansiated <see cref="WorkflowInstanceNode"/>.</returns>
    Public Shared Function FromXml(ByVal provider As Provider, ByVal currentElement As System.Xml.XmlElement) As WorkflowInstanceNode
      ' Rejects any element not named exactly like the class, before reading attributes.
      If currentElement.Name <> GetType(WorkflowInstanceNode).Name Then
        Throw New ArgumentException(String.Format("The tag name of the current element " &
                                                   "in the XML is not correct. Expected: {0}. " &
                                                   "Was {1}.",
                                                   GetType(WorkflowInstanceNode).Name, currentElement.Name))
      End If

      ' The local variable has the class's name; from here on in this method the name refers to
      ' the local object.
      Dim WorkflowInstanceNode As New WorkflowInstanceNode(provider)

      With WorkflowInstanceNode
        ' Reads the same keys ToXml wrote, in the same order. The state integer is cast back to
        ' the enum without validation.
        .State = CType(GetInteger(currentElement, "state"), WorkflowInstanceState)
        .WorkflowInstanceId = GetInteger(currentElement, "workflowInstanceId")
        .WorkflowInstance = GetString(currentElement, "workflowInstance")
        .WorkflowVersion = GetInteger(currentElement, "workflowVersion")
        .WorkflowName = GetString(currentElement, "workflowName")
        .WorkflowDescription = GetString(currentElement, "workflowDescription")
        .TableId = CType(GetInteger(currentElement, "tableId"), TableId)
        .RecordId = GetInteger(currentElement, "recordId")
        .Title = GetString(currentElement, "title")
        .RecordNumber = GetString(currentElement, "recordNumber")
        .Initiated = GetDate(currentElement, "Initiated")
        .InitiatedBy = GetInteger(currentElement, "InitiatedBy")
        .InitiatedBy_Name = GetString(currentElement, "InitiatedBy_Name")
        .InitiatedBy_DisplayName = GetString(currentElement, "InitiatedBy_DisplayName")
        .Started = GetDate(currentElement, "started")
        .Completed = GetDate(currentElement, "completed")
        .LastError = GetString(currentElement, "lastError")
        .EventCount = GetInteger(currentElement, "eventCount")
      End With

      Return WorkflowInstanceNode
    End Function

    ''' <summary>
    '''   Load all records that have a specific state
    ''' </summary>
    ''' <param name="provider">The provider object that has the connection to database</param>
    ''' <param name="filter">The state to load</param>
    Public Shared Function LoadAll(ByVal provider As Provider, ByVal filter As WorkflowInstanceFilter2_8) As GartaNiaObjectList(Of WorkflowInstanceNode)
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If

      ' The filter is passed unchanged; which rows match is decided by
      ' provider.WorkflowInstanceNode.LoadAll.
      Return provider.WorkflowInstanceNode.LoadAll(filter)
    End Function

    ''' <summary>
    ''' Reloads the object from the database.
    ''' </summary>
    Public Overrides Sub Reload()
    End Sub

  End Class

End Namespace

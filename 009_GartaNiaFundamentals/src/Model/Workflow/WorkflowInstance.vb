' Models one run of a workflow against a record, identified by TableId and RecordId. It holds who
' initiated the run, the workflow name and version, the start and completion times, the state and
' the last error. The shared methods check the provider and then pass loading to
' provider.WorkflowInstance. The instance methods Save, SaveStartedInformation and
' SaveCompletedInformation write through the Provider held by the base class. Started and
' Completed can each be written once, guarded by a comparison with MIN_DATE. Abort changes no row
' directly; it queues a system event through WorkflowSendEvent. ToXml and FromXml mirror each
' other attribute by attribute.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Enums.Workflow

Namespace Model.Workflow

  Public Class WorkflowInstance
    Inherits GartaNia.Fundamentals.Model.GartaNiaObject

#Region "Constants"

    ''' <summary>
    ''' Event number that Abort passes to WorkflowSendEvent.AddEventToQueue together with the
    ''' instance string.
    ''' </summary>
    Public Const CONST_SYSTEM_EVENT_NUMBER_ABORT_WORKFLOW As Integer = -13
    Public Const CONST_SYSTEM_EVENT_NUMBER_ABORT_WORKFLOW_OBJECT_IS_DELETED As Integer = -14

#End Region

#Region "Constructor"

    ''' <summary>
    ''' The constructor is private, so outside code obtains instances through Create or FromXml. The
    ''' provider goes to the base class, whose Provider property Save and the SaveXxxInformation
    ''' methods call into.
    ''' </summary>
    Private Sub New(ByVal provider As Provider)
      MyBase.New(provider)

    End Sub

#End Region 'Constructor

#Region "Properties"

    Private _WorkflowInstanceId As Integer
    Private _WorkflowId As Integer

    ''' <summary>
    ''' None of the length limits declared in this class (this one, WorkflowNameMaxLength,
    ''' WorkflowInstanceMaxLength and LastErrorMaxLength) is checked by a property setter, so longer
    ''' values reach Save unchanged.
    ''' </summary>
    Public Const InitiatedBy_NameMaxLength As Integer = 50
    Private _WorkflowVersionId As Integer
    Private _WorkflowVersion As Integer
    Private _Deleted As Boolean
    Private _LastError As String
    Private _IsNewWorkflow As Boolean

    Public Property WorkflowInstanceId() As Integer
      Get
        Return _WorkflowInstanceId
      End Get
      Set(ByVal value As Integer)
        _WorkflowInstanceId = value
      End Set
    End Property
    Public Property WorkflowId() As Integer
      Get
        Return _WorkflowId
      End Get
      Set(ByVal value As Integer)
        _WorkflowId = value
      End Set
    End Property
    ''' <summary>
    ''' ToXml writes this enum as its integer value and FromXml casts it back with CType, which does
    ''' not validate. An integer with no matching enum member therefore round-trips unchanged.
    ''' </summary>
    Private _TableId As TableId
    Public Property TableId() As TableId
      Get
        Return _TableId
      End Get
      Set(ByVal value As TableId)
        _TableId = value
      End Set
    End Property
    Private _RecordId As Integer
    Public Property RecordId() As Integer
      Get
        Return _RecordId
      End Get
      Set(ByVal value As Integer)
        _RecordId = value
      End Set
    End Property
    Private _Initiated As DateTime
    Public Property Initiated() As DateTime
      Get
        Return _Initiated
      End Get
      Set(ByVal value As DateTime)
        _Initiated = value
      End Set
    End Property
    Private _InitiatedBy As Integer
    Public Property InitiatedBy() As Integer
      Get
        Return _InitiatedBy
      End Get
      Set(ByVal value As Integer)
        _InitiatedBy = value
      End Set
    End Property
    Private _InitiatedBy_Name As String
    Public Property InitiatedBy_Name() As String
      Get
        Return _InitiatedBy_Name
      End Get
      Set(ByVal value As String)
        _InitiatedBy_Name = value
      End Set
    End Property
    Private _InitiatedBy_DisplayName As String
    Public Property InitiatedBy_DisplayName() As String
      Get
        Return _InitiatedBy_DisplayName
      End Get
      Set(ByVal value As String)
        _InitiatedBy_DisplayName = value
      End Set
    End Property
    Public Const WorkflowNameMaxLength As Integer = 200
    Private _WorkflowName As String
    Public Property WorkflowName() As String
      Get
        Return _WorkflowName
      End Get
      Set(ByVal value As String)
        _WorkflowName = value
      End Set
    End Property
    Public Property WorkflowVersionId() As Integer
      Get
        Return _WorkflowVersionId
      End Get
      Set(ByVal value As Integer)
        _WorkflowVersionId = value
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
    Public Const WorkflowInstanceMaxLength As Integer = 255
    ''' <summary>
    ''' String key taken by LoadByGuid and Abort. It is separate from the integer
    ''' WorkflowInstanceId, which Save assigns.
    ''' </summary>
    Private _WorkflowInstance As String
    Public Property WorkflowInstance() As String
      Get
        Return _WorkflowInstance
      End Get
      Set(ByVal value As String)
        _WorkflowInstance = value
      End Set
    End Property
    ''' <summary>
    ''' Starts at MIN_DATE so that SaveStartedInformation passes its guard on a fresh instance. Once
    ''' the provider's timestamp is stored here, later calls throw.
    ''' </summary>
    Private _Started As Date = GartaNia.Fundamentals.General.MIN_DATE
    Public Property Started() As Date
      Get
        Return _Started
      End Get
      Set(ByVal value As Date)
        _Started = value
      End Set
    End Property
    ''' <summary>
    ''' Has no initializer, so it holds Date's default, the earliest DateTime. That is less than or
    ''' equal to any MIN_DATE, so SaveCompletedInformation passes its guard on a fresh instance.
    ''' </summary>
    Private _Completed As Date
    Public Property Completed() As Date
      Get
        Return _Completed
      End Get
      Set(ByVal value As Date)
        _Completed = value
      End Set
    End Property
    ''' <summary>
    ''' Holds the enum member whose value is 0 until it is set. ToXml writes it with CInt and
    ''' FromXml casts it back.
    ''' </summary>
    Private _State As WorkflowInstanceState = 0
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
    Public Const LastErrorMaxLength As Integer = 35000
    Public Property LastError() As String
      Get
        Return _LastError
      End Get
      Set(ByVal value As String)
        _LastError = value
      End Set
    End Property
    Public Property IsNewWorkflow() As Boolean
      Get
        Return _IsNewWorkflow
      End Get
      Set(ByVal value As Boolean)
        _IsNewWorkflow = value
      End Set
    End Property

#End Region 'Properties

#Region "Public Methods"

    ''' <summary>
    ''' Create brand new
    ''' </summary>
    ''' <param name="provider">The provider object that has the connection to database</param>
    Public Shared Function Create(ByVal provider As Provider) As WorkflowInstance
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If

      Return New WorkflowInstance(provider)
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

      ' Attributes are added to the element returned by the base class. Each key here must match
      ' the key FromXml reads, including the capitalised "WorkflowInstanceId", or the value will
      ' not come back on a round trip.
      elementName = MyBase.ToXml(parentElement)
      SetAttribute(elementName, "WorkflowInstanceId", Me.WorkflowInstanceId)
      SetAttribute(elementName, "workflowId", Me.WorkflowId)
      SetAttribute(elementName, "tableId", CInt(Me.TableId))
      SetAttribute(elementName, "recordId", Me.RecordId)
      SetAttribute(elementName, "initiated", Me.Initiated)
      SetAttribute(elementName, "initiatedBy", Me.InitiatedBy)
      SetAttribute(elementName, "initiatedBy_Name", Me.InitiatedBy_Name)
      SetAttribute(elementName, "initiatedBy_DisplayName", Me.InitiatedBy_DisplayName)
      SetAttribute(elementName, "workflowName", Me.WorkflowName)
      SetAttribute(elementName, "workflowVersionId", Me.WorkflowVersionId)
      SetAttribute(elementName, "workflowVersion", Me.WorkflowVersion)
      SetAttribute(elementName, "workflowInstance", Me.WorkflowInstance)
      SetAttribute(elementName, "started", Me.Started)
      SetAttribute(elementName, "completed", Me.Completed)
      SetAttribute(elementName, "state", CInt(Me.State))
      SetAttribute(elementName, "deleted", Me.Deleted)
      SetAttribute(elementName, "lastError", Me.LastError)
      SetAttribute(elementName, "isNewWorkflow", Me.IsNewWorkflow)

      Return elementName
    End Function

    ''' <summary>
    ''' Instansiates a <see cref="WorkflowInstance"/> from XML.
    ''' </summary>
    ''' <param name="provider">The provider object that has the connection to database</param>
    ''' <param name="currentElement">The XML element.</param>
    ''' <returns>The instansiated <see cref="WorkflowInstance"/>.</returns>
    Public Shared Function FromXml(ByVal provider As Provider, ByVal currentElement As System.Xml.XmlElement) As WorkflowInstance
      ' Only an element named exactly like the class is accepted. Any other element raises
      ' ArgumentException before any attribute is read.
      If currentElement.Name <> GetType(WorkflowInstance).Name Then
        Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.",
                                                  GetType(WorkflowInstance).Name, currentElement.Name))
      End If

      ' Every property comes from the attribute key that ToXml wrote. The provider is only handed
      ' to the constructor and is not queried, so nothing is loaded from the database here.
      Return New WorkflowInstance(provider) With {.WorkflowInstanceId = GetInteger(currentElement, "WorkflowInstanceId"),
                                                  .WorkflowId = GetInteger(currentElement, "workflowId"),
                                                  .TableId = CType(GetInteger(currentElement, "tableId"), TableId),
                                                  .RecordId = GetInteger(currentElement, "recordId"),
                                                  .Initiated = GetDate(currentElement, "initiated"),
                                                  .InitiatedBy = GetInteger(currentElement, "initiatedBy"),
                                                  .InitiatedBy_Name = GetString(currentElement, "initiatedBy_Name"),
                                                  .InitiatedBy_DisplayName = GetString(currentElement, "initiatedBy_DisplayName"),
                                                  .WorkflowName = GetString(currentElement, "workflowName"),
                                                  .WorkflowVersionId = GetInteger(currentElement, "workflowVersionId"),
                                                  .WorkflowVersion = GetInteger(currentElement, "workflowVersion"),
                                                  .WorkflowInstance = GetString(currentElement, "workflowInstance"),
                                                  .Started = GetDate(currentElement, "started"),
                                                  .Completed = GetDate(currentElement, "completed"),
                                                  .State = CType(GetInteger(currentElement, "state"), WorkflowInstanceState),
                                                  .Deleted = GetBoolean(currentElement, "deleted"),
                                                  .LastError = GetString(currentElement, "lastError"),
                                                  .IsNewWorkflow = GetBoolean(currentElement, "isNewWorkflow")}
    End Function

    ''' <summary>
    ''' Reloads the object from the database.
    ''' </summary>
    Public Overrides Sub Reload()

    End Sub

    ''' <summary>
    ''' Save the object
    ''' </summary>
    ''' <returns>The id of the object</returns>
    Public Function Save() As Integer
      ' Save writes only when InitiatedBy is nonzero. With InitiatedBy = 0 the provider is not
      ' called, WorkflowInstanceId is unchanged, and the function falls through to return the
      ' Integer default 0. With InitiatedBy = 7 the provider saves the object and its returned id
      ' is stored and returned.
      If (InitiatedBy <> 0) Then
        ' The id returned by the provider overwrites WorkflowInstanceId, so a new instance
        ' receives its database id here. Later calls pass the object with that id already set.
        Me.WorkflowInstanceId = Me.Provider.WorkflowInstance.Save(Me)
        Return Me.WorkflowInstanceId
      End If
    End Function

    ''' <summary>
    ''' Load a WorkflowInstance by supplied id
    ''' </summary>
    ''' <param name="provider">The provider object that has the connection to database</param>
    ''' <param name="workflowInstanceId">The id of the WorkflowInstance to load</param>
    Public Shared Function LoadById(ByVal provider As Provider, ByVal workflowInstanceId As Integer) As WorkflowInstance
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If

      ' Passes the id straight to the provider. What comes back for an unknown id is decided
      ' there.
      Return provider.WorkflowInstance.LoadById(workflowInstanceId)
    End Function

    ''' <summary>
    '''  Load a WorkflowInstance by supplied internal id
    ''' </summary>
    ''' <param name="provider">The provider object that has the connection to database</param>
    ''' <param name="workflowInstance">The id of the WorkflowInstance to load</param>
    ''' <returns>A object that represents the WorkflowInstance</returns>
    Public Shared Function LoadByGuid(ByVal provider As Provider, ByVal workflowInstance As String) As WorkflowInstance
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If

      Return provider.WorkflowInstance.LoadByGUID(workflowInstance)
    End Function

    ''' <summary>
    '''  Load all WorkflowInstances that have state NOT STARTED
    ''' </summary>
    ''' <param name="provider">The provider object that has the connection to database</param>
    Public Shared Function LoadNotStarted(ByVal provider As Provider) As GartaNiaObjectList(Of WorkflowInstance)
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If

      ' Filtering by state happens in the provider; this method and LoadRunningNew only pass the
      ' call through.
      Return provider.WorkflowInstance.LoadNotStarted()
    End Function

    ''' <summary>
    '''  Load all WorkflowInstances that have state RUNNING
    ''' </summary>
    ''' <param name="provider">The provider object that has the connection to database</param>
    Public Shared Function LoadRunningNew(ByVal provider As Provider) As GartaNiaObjectList(Of WorkflowInstance)
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If

      Return provider.WorkflowInstance.LoadRunningNew()
    End Function

    ''' <summary>
    '''   Create event for workflow to abort
    ''' </summary>
    ''' <param name="provider">The provider object that has the connection to database</param>
    ''' <param name="workflowInstance">The id of the WorkflowInstance to abort</param>
    Public Shared Sub Abort(ByVal provider As Provider, ByVal workflowInstance As String)
      ' Loads and changes no instance. It queues event -13 for the given instance string and uses
      ' the current user's id and name as the approver fields. The Integer returned by
      ' AddEventToQueue is discarded.
      WorkflowSendEvent.AddEventToQueue(provider, workflowInstance, CONST_SYSTEM_EVENT_NUMBER_ABORT_WORKFLOW,
                                        provider.CurrentUser.UserId, provider.CurrentUser.UserName)
    End Sub
    Public Sub AbortNotStarted(ByVal message As String)
      ' Sets the deleted flag, the message and the Aborted state in memory, then relies on Save to
      ' persist them. Because Save skips the write when InitiatedBy is 0, such an instance keeps
      ' these changes only in memory.
      Me.Deleted = True
      Me.LastError = message
      Me.State = WorkflowInstanceState.Aborted
      Me.Save()
    End Sub
    ''' <summary>
    ''' Save Started information
    ''' </summary>
    Public Sub SaveStartedInformation()
      ' The first call passes because Started still holds MIN_DATE or an earlier value.
      If (Me.Started <= GartaNia.Fundamentals.General.MIN_DATE) Then
        ' The time returned by the provider becomes Started, which makes any later call fail the
        ' guard above.
        Me.Started = Me.Provider.WorkflowInstance.SaveStartedInformation(Me)
      Else
        ' A second call lands here, because Started was set by the first call.
        Throw New Exception("SaveStartedInformation: Insatance has already been started")
      End If
    End Sub

    ''' <summary>
    ''' Save Completed information
    ''' </summary>
    Public Sub SaveCompletedInformation(isTerminated As Boolean)
      ' A fresh instance passes because Completed holds Date's default value.
      If (Me.Completed <= GartaNia.Fundamentals.General.MIN_DATE) Then
        ' isTerminated is handed to the provider unchanged. The returned time becomes Completed,
        ' which closes the guard for later calls.
        Me.Completed = Me.Provider.WorkflowInstance.SaveCompletedInformation(Me, isTerminated)
      Else
        Throw New Exception("SaveCompletedInformation: Instance has already been completed")
      End If
    End Sub
#End Region 'Public Methods

  End Class

End Namespace

' Models one workflow activity log entry: which workflow instance and activity wrote it, and the
' record it concerns (id plus TableId). It also holds the entry's text and entry time, details of
' the instance start, and any item the activity created. Persistence and queries go to
' provider.WorkflowActivityLogEntry, by id, for all entries, by document version, or by tracked
' item (item id plus table id), and Exists answers the last case as a Boolean. ToXml and FromXml
' mirror each other's sixteen attribute names, and FromXmlString unwraps an optional object root
' first. Date properties are stored as UTC, with _Local variants converting on each access, and
' UserFriendlyWorkflowInstance builds a label-based description from the start fields.
Imports System.Data.SqlTypes
Imports GartaNia.Fundamentals.Enums

Namespace Model.Workflow

  Public Class WorkflowActivityLogEntry

    Inherits GartaNiaObject

    Private Sub New(provider As Provider)
      MyBase.New(provider)
    End Sub

    Public Overrides Sub Reload()
    End Sub

    ''' <summary>
    ''' Since the constructor is private, this and FromXml are the only ways to get an instance; a
    ''' Nothing provider is rejected here.
    ''' </summary>
    Public Shared Function Create(provider As Provider) As WorkflowActivityLogEntry
      If provider Is Nothing Then
        Throw New ArgumentNullException(NameOf(provider))
      End If
      Return New WorkflowActivityLogEntry(provider)
    End Function

    ''' <summary>
    ''' Returns the store's id but leaves the passed entry's WorkflowActivityLogEntryId unchanged;
    ''' only the instance Save writes it back.
    ''' </summary>
    Public Shared Function Save(provider As Provider, workflowActivityLogEntry As WorkflowActivityLogEntry) As Integer
      If provider Is Nothing Then
        Throw New ArgumentNullException(NameOf(provider))
      End If
      Return provider.WorkflowActivityLogEntry.Save(workflowActivityLogEntry)
    End Function

    ''' <summary>
    ''' Stores the returned id on this entry so that a following Delete() passes the saved id.
    ''' </summary>
    Public Function Save() As Integer
      WorkflowActivityLogEntryId = Provider.WorkflowActivityLogEntry.Save(Me)
      Return WorkflowActivityLogEntryId
    End Function

    ''' <summary>
    ''' Unlike Create, Save and Delete, the load and Exists wrappers do not check provider, so a
    ''' Nothing provider surfaces as a NullReferenceException when its property is read.
    ''' </summary>
    Public Shared Function LoadById(provider As Provider, workflowActivityLogEntryId As Integer) As WorkflowActivityLogEntry
      Return provider.WorkflowActivityLogEntry.LoadById(workflowActivityLogEntryId)
    End Function

    Public Shared Function LoadAll(provider As Provider) As GartaNiaObjectList(Of WorkflowActivityLogEntry)
      Return provider.WorkflowActivityLogEntry.LoadAll()
    End Function

    Public Shared Function LoadByDocumentVersion(provider As Provider, documentVersionId As Integer) As GartaNiaObjectList(Of WorkflowActivityLogEntry)
      Return provider.WorkflowActivityLogEntry.LoadByDocumentVersion(documentVersionId)
    End Function

    ''' <summary>
    ''' Selects entries by the pair (itemId, itemTableId), the same key Exists takes; both values
    ''' are passed through unchanged.
    ''' </summary>
    Public Shared Function LoadByTrackedItem(provider As Provider, itemId As Integer, itemTableId As TableId) As GartaNiaObjectList(Of WorkflowActivityLogEntry)
      Return provider.WorkflowActivityLogEntry.LoadByTrackedItem(itemId, itemTableId)
    End Function

    Public Shared Sub Delete(provider As Provider, workflowActivityLogEntryId As Integer)
      If provider Is Nothing Then
        Throw New ArgumentNullException(NameOf(provider))
      End If

      provider.WorkflowActivityLogEntry.Delete(workflowActivityLogEntryId)
    End Sub

    ''' <summary>
    ''' Uses the current id, so an entry never saved or loaded passes 0.
    ''' </summary>
    Public Sub Delete()
      Provider.WorkflowActivityLogEntry.Delete(WorkflowActivityLogEntryId)
    End Sub

    ''' <summary>
    ''' Only a Boolean comes back from the store, so callers that need the matching entries use
    ''' LoadByTrackedItem with the same pair.
    ''' </summary>
    Public Shared Function Exists(provider As Provider, itemId As Integer, itemTableId As TableId) As Boolean
      Return provider.WorkflowActivityLogEntry.Exists(itemId, itemTableId)
    End Function

    ''' <summary>
    ''' Each attribute written here is read back under the same name in FromXml, so adding a
    ''' property means touching both methods.
    ''' </summary>
    Public Overrides Function ToXml(parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
      Dim objectElement As System.Xml.XmlElement = MyBase.ToXml(parentElement)
      SetAttribute(objectElement, "workflowActivityLogEntryId", WorkflowActivityLogEntryId)
      SetAttribute(objectElement, "workflowInstance", WorkflowInstance)
      SetAttribute(objectElement, "activityName", ActivityName)
      SetAttribute(objectElement, "recordId", RecordId)
      SetAttribute(objectElement, "recordTableId", RecordTableId)
      SetAttribute(objectElement, "parentId", ParentId)
      SetAttribute(objectElement, "trackingLevel", TrackingLevel)
      SetAttribute(objectElement, "text", Text)
      SetAttribute(objectElement, "entryDate", EntryDate)
      SetAttribute(objectElement, "documentVersionId", DocumentVersionId)
      SetAttribute(objectElement, "workflowName", WorkflowName)
      SetAttribute(objectElement, "workflowInstanceStarted", WorkflowInstanceStarted)
      SetAttribute(objectElement, "workflowInstanceStartedBy", WorkflowInstanceStartedBy)
      SetAttribute(objectElement, "workflowInstanceStartedByName", WorkflowInstanceStartedByName)
      SetAttribute(objectElement, "createdItemId", CreatedItemId)
      SetAttribute(objectElement, "createdItemTableId", CreatedItemTableId)
      Return objectElement
    End Function

    ''' <summary>
    ''' The tag must equal WorkflowActivityLogEntry exactly, so a wrapping object element has to be
    ''' stripped first, which FromXmlString does. The integers read for recordTableId, trackingLevel
    ''' and createdItemTableId are converted to TableId on assignment.
    ''' </summary>
    Public Shared Function FromXml(provider As Provider, currentElement As System.Xml.XmlElement) As WorkflowActivityLogEntry
      If currentElement.Name <> GetType(WorkflowActivityLogEntry).Name Then
        Throw New ArgumentException( _
         String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(WorkflowActivityLogEntry).Name, currentElement.Name))
      End If

      Dim retVal As New WorkflowActivityLogEntry(provider)
      retVal.WorkflowActivityLogEntryId = GetInteger(currentElement, "workflowActivityLogEntryId")
      retVal.WorkflowInstance = GetString(currentElement, "workflowInstance")
      retVal.ActivityName = GetString(currentElement, "activityName")
      retVal.RecordId = GetInteger(currentElement, "recordId")
      retVal.RecordTableId = GetInteger(currentElement, "recordTableId")
      retVal.ParentId = GetInteger(currentElement, "parentId")
      retVal.TrackingLevel = GetInteger(currentElement, "trackingLevel")
      retVal.Text = GetString(currentElement, "text")
      retVal.EntryDate = GetDate(currentElement, "entryDate")
      retVal.DocumentVersionId = GetInteger(currentElement, "documentVersionId")
      retVal.WorkflowName = GetString(currentElement, "workflowName")
      retVal.WorkflowInstanceStarted = GetDate(currentElement, "workflowInstanceStarted")
      retVal.WorkflowInstanceStartedBy = GetInteger(currentElement, "workflowInstanceStartedBy")
      retVal.WorkflowInstanceStartedByName = GetString(currentElement, "workflowInstanceStartedByName")
      retVal.CreatedItemId = GetInteger(currentElement, "createdItemId")
      retVal.CreatedItemTableId = GetInteger(currentElement, "createdItemTableId")
      Return retVal
    End Function

    ''' <summary>
    ''' Accepts &lt;object&gt;&lt;WorkflowActivityLogEntry .../&gt;&lt;/object&gt; by taking the
    ''' first child, or a bare &lt;WorkflowActivityLogEntry .../&gt; root. Nothing input, or a first
    ''' child that is not an element, returns Nothing, while malformed text makes LoadXml throw.
    ''' </summary>
    Public Shared Function FromXmlString(provider As Provider, xmlString As String) As WorkflowActivityLogEntry
      If xmlString Is Nothing Then Return Nothing
      Dim doc As New Xml.XmlDocument
      doc.LoadXml(xmlString)
      Dim objectElement As System.Xml.XmlElement = TryCast(doc.SelectSingleNode("object"), System.Xml.XmlElement)
      Dim currentElement As System.Xml.XmlElement
      If objectElement IsNot Nothing AndAlso objectElement.HasChildNodes AndAlso objectElement.ChildNodes.Count > 0 Then
        currentElement = TryCast(objectElement.ChildNodes(0), System.Xml.XmlElement)
      Else
        currentElement = TryCast(doc.SelectSingleNode("/*"), System.Xml.XmlElement)
      End If
      If currentElement Is Nothing Then Return Nothing
      Return FromXml(provider, currentElement)
    End Function

    Private _WorkflowActivityLogEntryId As Integer
    Public Property WorkflowActivityLogEntryId As Integer
      Get
        Return _WorkflowActivityLogEntryId
      End Get
      Set(value As Integer)
        _WorkflowActivityLogEntryId = value
      End Set
    End Property

    ''' <summary>
    ''' Length limits here are declared only; the setters store a string of any length.
    ''' </summary>
    Public Const WorkflowInstanceMaxLength As Integer = 255
    Private _WorkflowInstance As String
    Public Property WorkflowInstance As String
      Get
        Return _WorkflowInstance
      End Get
      Set(value As String)
        _WorkflowInstance = value
      End Set
    End Property

    Public Const ActivityNameMaxLength As Integer = 255
    Private _ActivityName As String
    Public Property ActivityName As String
      Get
        Return _ActivityName
      End Get
      Set(value As String)
        _ActivityName = value
      End Set
    End Property

    Private _RecordId As Integer
    Public Property RecordId As Integer
      Get
        Return _RecordId
      End Get
      Set(value As Integer)
        _RecordId = value
      End Set
    End Property

    Private _RecordTableId As TableId
    Public Property RecordTableId As TableId
      Get
        Return _RecordTableId
      End Get
      Set(value As TableId)
        _RecordTableId = value
      End Set
    End Property

    Private _ParentId As Integer
    Public Property ParentId As Integer
      Get
        Return _ParentId
      End Get
      Set(value As Integer)
        _ParentId = value
      End Set
    End Property

    Private _TrackingLevel As TableId
    Public Property TrackingLevel As TableId
      Get
        Return _TrackingLevel
      End Get
      Set(value As TableId)
        _TrackingLevel = value
      End Set
    End Property

    Private _Text As String
    Public Property Text As String
      Get
        Return _Text
      End Get
      Set(value As String)
        _Text = value
      End Set
    End Property

    ''' <summary>
    ''' Starts at the SqlDateTime minimum rather than Date's default, so an unset entry date stays
    ''' inside the range a SQL datetime value can hold.
    ''' </summary>
    Private _EntryDate As Date = SqlDateTime.MinValue.Value
    Public Property EntryDate As Date
      Get
        Return _EntryDate
      End Get
      Set(value As Date)
        _EntryDate = value
      End Set
    End Property

    ''' <summary>
    ''' Treats _EntryDate as UTC: in a UTC-5 zone, setting 09:00 local stores 14:00, and reading
    ''' gives 09:00 back.
    ''' </summary>
    Public Property EntryDate_Local As Date
      Get
        Return _EntryDate.ToLocalTime()
      End Get
      Set(value As Date)
        _EntryDate = value.ToUniversalTime()
      End Set
    End Property

    ''' <summary>
    ''' Formatted with the current culture's default date and time pattern, so the text differs
    ''' between machines with different culture settings.
    ''' </summary>
    Public ReadOnly Property EntryDate_LocalString As String
      Get
        Return _EntryDate.ToLocalTime().ToString()
      End Get
    End Property


    Private _DocumentVersionId As Integer
    Public Property DocumentVersionId As Integer
      Get
        Return _DocumentVersionId
      End Get
      Set(value As Integer)
        _DocumentVersionId = value
      End Set
    End Property

    Private _CreatedItemId As Integer
    Public Property CreatedItemId As Integer
      Get
        Return _CreatedItemId
      End Get
      Set(value As Integer)
        _CreatedItemId = value
      End Set
    End Property

    ''' <summary>
    ''' Defaults to TableId value 99 instead of 0 until set; FromXml overwrites it with the
    ''' createdItemTableId attribute.
    ''' </summary>
    Private _CreatedItemTableId As TableId = 99
    Public Property CreatedItemTableId As TableId
      Get
        Return _CreatedItemTableId
      End Get
      Set(value As TableId)
        _CreatedItemTableId = value
      End Set
    End Property


    Private _WorkflowName As String
    Public Property WorkflowName As String
      Get
        Return _WorkflowName
      End Get
      Set(value As String)
        _WorkflowName = value
      End Set
    End Property

    Private _WorkflowInstanceStarted As Date
    Public Property WorkflowInstanceStarted As Date
      Get
        Return _WorkflowInstanceStarted
      End Get
      Set(value As Date)
        _WorkflowInstanceStarted = value
      End Set
    End Property

    ''' <summary>
    ''' Same UTC conversion as EntryDate_Local; UserFriendlyWorkflowInstance shows the start time
    ''' through this getter.
    ''' </summary>
    Public Property WorkflowInstanceStarted_Local As Date
      Get
        Return _WorkflowInstanceStarted.ToLocalTime()
      End Get
      Set(value As Date)
        _WorkflowInstanceStarted = value.ToUniversalTime()
      End Set
    End Property


    Private _WorkflowInstanceStartedBy As Integer
    Public Property WorkflowInstanceStartedBy As Integer
      Get
        Return _WorkflowInstanceStartedBy
      End Get
      Set(value As Integer)
        _WorkflowInstanceStartedBy = value
      End Set
    End Property

    Private _WorkflowInstanceStartedByName As String
    Public Property WorkflowInstanceStartedByName As String
      Get
        Return _WorkflowInstanceStartedByName
      End Get
      Set(value As String)
        _WorkflowInstanceStartedByName = value
      End Set
    End Property

    ''' <summary>
    ''' Returns Nothing when WorkflowInstanceStarted still holds Date's default value. Because
    ''' retVal starts as Nothing, only that date check decides the branch.
    ''' </summary>
    Public ReadOnly Property UserFriendlyWorkflowInstance As String
      Get
        Dim retVal As String = Nothing

        If retVal Is Nothing AndAlso WorkflowInstanceStarted = Nothing Then
          retVal = Nothing
        Else
          ' The label for @Workflow_StartedByXOnY is the format string, with the starter's name in
          ' {0} and the local start time in {1}. A label without those placeholders drops them,
          ' and one with a higher index makes String.Format throw.
          retVal = String.Format(Label.GetLabel("@Workflow_StartedByXOnY"), WorkflowInstanceStartedByName, WorkflowInstanceStarted_Local)
        End If

        Return retVal
      End Get
    End Property
  End Class

End Namespace

' Holds one workflow access record (id, ticket, start and end time) and hands all persistence to
' provider.WorkflowAccess. The constructor is private, so objects come only from Create or
' FromXml. Each object carries the Provider that its instance Save and Delete later use. ToXml and
' FromXml share attribute names, so a written object reads back unchanged, and the _Local
' properties treat the stored times as UTC.
Imports GartaNia.Fundamentals.Model

Namespace Model.Workflow

  Public Class WorkflowAccess
    Inherits GartaNiaObject

    Private Sub New(provider As Provider)
      MyBase.New(provider)
    End Sub

    Public Overrides Sub Reload()
    End Sub

    ''' <summary>
    ''' Rejects a Nothing provider so the object's later Save and Delete have a store to reach.
    ''' </summary>
    Public Shared Function Create(provider As Provider) As WorkflowAccess
      If provider Is Nothing Then
        Throw New ArgumentNullException(NameOf(provider))
      End If
      Return New WorkflowAccess(provider)
    End Function

    ''' <summary>
    ''' Returns the store's id without writing it into the passed object, unlike the instance Save.
    ''' </summary>
    Public Shared Function Save(provider As Provider, workflowAccess As WorkflowAccess) As Integer
      If provider Is Nothing Then
        Throw New ArgumentNullException(NameOf(provider))
      End If
      Return provider.WorkflowAccess.Save(workflowAccess)
    End Function

    ''' <summary>
    ''' Keeps the returned id so a later Delete on this same object targets it.
    ''' </summary>
    Public Function Save() As Integer
      WorkflowAccessId = Provider.WorkflowAccess.Save(Me)
      Return WorkflowAccessId
    End Function

    Public Shared Function LoadById(provider As Provider, workflowAccessId As Integer) As WorkflowAccess
      Throw New NotImplementedException("LoadActive() should be used instead")
    End Function

    Public Shared Function LoadActive(provider As Provider) As WorkflowAccess
      If provider Is Nothing Then
        Throw New ArgumentNullException(NameOf(provider))
      End If

      Return provider.WorkflowAccess.LoadActive()
    End Function

    Public Shared Sub Delete(provider As Provider, workflowAccessId As Integer)
      If provider Is Nothing Then
        Throw New ArgumentNullException(NameOf(provider))
      End If

      provider.WorkflowAccess.Delete(workflowAccessId)
    End Sub

    ''' <summary>
    ''' An object never saved or loaded passes its default id of 0.
    ''' </summary>
    Public Sub Delete()
      Provider.WorkflowAccess.Delete(WorkflowAccessId)
    End Sub

    ''' <summary>
    ''' Attribute names must match those FromXml reads, or the round trip breaks.
    ''' </summary>
    Public Overrides Function ToXml(parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
      Dim objectElement As System.Xml.XmlElement = MyBase.ToXml(parentElement)
      SetAttribute(objectElement, "workflowAccessId", WorkflowAccessId)
      SetAttribute(objectElement, "ticket", Ticket)
      SetAttribute(objectElement, "startTime", StartTime)
      SetAttribute(objectElement, "endTime", EndTime)
      Return objectElement
    End Function

    ''' <summary>
    ''' Only an element whose tag is exactly WorkflowAccess is accepted, so callers pass the inner
    ''' element, not a wrapper.
    ''' </summary>
    Public Shared Function FromXml(provider As Provider, currentElement As System.Xml.XmlElement) As WorkflowAccess
      If currentElement.Name <> GetType(WorkflowAccess).Name Then
        Throw New ArgumentException( _
         String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(WorkflowAccess).Name, currentElement.Name))
      End If

      Dim retVal As New WorkflowAccess(provider)
      retVal.WorkflowAccessId = GetInteger(currentElement, "workflowAccessId")
      retVal.Ticket = GetString(currentElement, "ticket")
      retVal.StartTime = GetDate(currentElement, "startTime")
      retVal.EndTime = GetDate(currentElement, "endTime")
      Return retVal
    End Function

    ''' <summary>
    ''' Nothing in gives Nothing out. For &lt;object&gt;&lt;WorkflowAccess/&gt;&lt;/object&gt; the
    ''' first child is used, and for &lt;WorkflowAccess/&gt; the root is used. A first child that is
    ''' not an element yields Nothing, and malformed text makes LoadXml throw.
    ''' </summary>
    Public Shared Function FromXmlString(provider As Provider, xmlString As String) As WorkflowAccess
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

    Private _WorkflowAccessId As Integer
    Public Property WorkflowAccessId As Integer
      Get
        Return _WorkflowAccessId
      End Get
      Set(value As Integer)
        _WorkflowAccessId = value
      End Set
    End Property

    ''' <summary>
    ''' The setter does not enforce this limit, so callers that need it check it themselves.
    ''' </summary>
    Public Const TicketMaxLength As Integer = 50
    Private _Ticket As String
    Public Property Ticket As String
      Get
        Return _Ticket
      End Get
      Set(value As String)
        _Ticket = value
      End Set
    End Property

    Private _StartTime As Date
    Public Property StartTime As Date
      Get
        Return _StartTime
      End Get
      Set(value As Date)
        _StartTime = value
      End Set
    End Property

    ''' <summary>
    ''' In a UTC+2 zone, setting 10:00 local stores 08:00, and reading gives 10:00 back.
    ''' </summary>
    Public Property StartTime_Local As Date
      Get
        Return _StartTime.ToLocalTime()
      End Get
      Set(value As Date)
        _StartTime = value.ToUniversalTime()
      End Set
    End Property

    Private _EndTime As Date
    Public Property EndTime As Date
      Get
        Return _EndTime
      End Get
      Set(value As Date)
        _EndTime = value
      End Set
    End Property

    ''' <summary>
    ''' Same UTC conversion as StartTime_Local, applied to _EndTime.
    ''' </summary>
    Public Property EndTime_Local As Date
      Get
        Return _EndTime.ToLocalTime()
      End Get
      Set(value As Date)
        _EndTime = value.ToUniversalTime()
      End Set
    End Property
  End Class

End Namespace

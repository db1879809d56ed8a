' Models a link between an external publish site and a workflow, qualified by a
' WorkflowExternalSiteRelationType, and forwards persistence to
' provider.WorkflowExternalSiteRelation. Objects are built through Create or FromXml because the
' constructor is private. The instance Save and Delete use the Provider stored at creation. A
' relation can be removed by its own id or by the triple of site id, workflow id and type, and
' loaded by id or by site. ToXml and FromXml share four attribute names, and FromXmlString unwraps
' an optional object root before reading.
Namespace Model.Workflow

  Public Class WorkflowExternalSiteRelation
    Inherits GartaNiaObject

    Private Sub New(provider As Provider)
      MyBase.New(provider)
    End Sub

    Public Overrides Sub Reload()
    End Sub

    ''' <summary>
    ''' Rejects a Nothing provider so the new object's later Save and Delete can reach the store.
    ''' </summary>
    Public Shared Function Create(provider As Provider) As WorkflowExternalSiteRelation
      If provider Is Nothing Then
        Throw New ArgumentNullException(NameOf(provider))
      End If
      Return New WorkflowExternalSiteRelation(provider)
    End Function

    ''' <summary>
    ''' Returns the store's id without writing it into the passed relation; only the instance Save
    ''' does that.
    ''' </summary>
    Public Shared Function Save(provider As Provider, workflowExternalSiteRelation As WorkflowExternalSiteRelation) As Integer
      If provider Is Nothing Then
        Throw New ArgumentNullException(NameOf(provider))
      End If
      Return provider.WorkflowExternalSiteRelation.Save(workflowExternalSiteRelation)
    End Function

    ''' <summary>
    ''' Keeps the new id so that Delete() on the same object passes it.
    ''' </summary>
    Public Function Save() As Integer
      WorkflowExternalSiteRelationId = Provider.WorkflowExternalSiteRelation.Save(Me)
      Return WorkflowExternalSiteRelationId
    End Function

    ''' <summary>
    ''' There is no provider check here or in LoadBySiteId, so a Nothing provider fails with a
    ''' NullReferenceException.
    ''' </summary>
    Public Shared Function LoadById(provider As Provider, workflowExternalSiteRelationId As Integer) As WorkflowExternalSiteRelation
      Return provider.WorkflowExternalSiteRelation.LoadById(workflowExternalSiteRelationId)
    End Function

    ''' <summary>
    ''' Selection by site id is left to the store; the result is a list, not a single relation.
    ''' </summary>
    Public Shared Function LoadBySiteId(provider As Provider, externalPublishSiteId As Integer) As GartaNiaObjectList(Of WorkflowExternalSiteRelation)
      Return provider.WorkflowExternalSiteRelation.LoadBySiteId(externalPublishSiteId)
    End Function

    Public Shared Sub Delete(provider As Provider, workflowExternalSiteRelationId As Integer)
      If provider Is Nothing Then
        Throw New ArgumentNullException(NameOf(provider))
      End If

      provider.WorkflowExternalSiteRelation.Delete(workflowExternalSiteRelationId)
    End Sub

    ''' <summary>
    ''' Passes the current id, so an object never saved or loaded passes 0.
    ''' </summary>
    Public Sub Delete()
      Provider.WorkflowExternalSiteRelation.Delete(WorkflowExternalSiteRelationId)
    End Sub

    ''' <summary>
    ''' Deletes by the (site, workflow, type) triple rather than by id, so it needs no loaded
    ''' object; how many relations match is decided by the store.
    ''' </summary>
    Public Shared Sub Delete(provider As Provider, externalPublishSiteId As Integer, workflowId As Integer, workflowExternalSiteRelationType As WorkflowExternalSiteRelationType)
      If provider Is Nothing Then
        Throw New ArgumentNullException(NameOf(provider))
      End If

      provider.WorkflowExternalSiteRelation.Delete(externalPublishSiteId, workflowId, workflowExternalSiteRelationType)
    End Sub

    Public Overrides Function ToXml(parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
      Dim objectElement As System.Xml.XmlElement = MyBase.ToXml(parentElement)
      SetAttribute(objectElement, "workflowExternalSiteRelationId", WorkflowExternalSiteRelationId)
      SetAttribute(objectElement, "externalPublishSiteId", ExternalPublishSiteId)
      SetAttribute(objectElement, "workflowId", WorkflowId)
      ' Type is written through the enum; FromXml reads it back with GetInteger and converts it to
      ' WorkflowExternalSiteRelationType.
      SetAttribute(objectElement, "type", Type)
      Return objectElement
    End Function

    ''' <summary>
    ''' The tag must be exactly WorkflowExternalSiteRelation; callers holding an object wrapper use
    ''' FromXmlString instead.
    ''' </summary>
    Public Shared Function FromXml(provider As Provider, currentElement As System.Xml.XmlElement) As WorkflowExternalSiteRelation
      If currentElement.Name <> GetType(WorkflowExternalSiteRelation).Name Then
        Throw New ArgumentException( _
         String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(WorkflowExternalSiteRelation).Name, currentElement.Name))
      End If

      Dim retVal As New WorkflowExternalSiteRelation(provider)
      retVal.WorkflowExternalSiteRelationId = GetInteger(currentElement, "workflowExternalSiteRelationId")
      retVal.ExternalPublishSiteId = GetInteger(currentElement, "externalPublishSiteId")
      retVal.WorkflowId = GetInteger(currentElement, "workflowId")
      retVal.Type = GetInteger(currentElement, "type")
      Return retVal
    End Function

    ''' <summary>
    ''' For &lt;object&gt;&lt;WorkflowExternalSiteRelation .../&gt;&lt;/object&gt; the first child
    ''' is read, and for a bare &lt;WorkflowExternalSiteRelation .../&gt; the root is read. Nothing
    ''' input or a non-element first child yields Nothing, and malformed XML makes LoadXml throw.
    ''' </summary>
    Public Shared Function FromXmlString(provider As Provider, xmlString As String) As WorkflowExternalSiteRelation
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

    Private _WorkflowExternalSiteRelationId As Integer
    Public Property WorkflowExternalSiteRelationId As Integer
      Get
        Return _WorkflowExternalSiteRelationId
      End Get
      Set(value As Integer)
        _WorkflowExternalSiteRelationId = value
      End Set
    End Property

    Private _ExternalPublishSiteId As Integer
    Public Property ExternalPublishSiteId As Integer
      Get
        Return _ExternalPublishSiteId
      End Get
      Set(value As Integer)
        _ExternalPublishSiteId = value
      End Set
    End Property

    Private _WorkflowId As Integer
    Public Property WorkflowId As Integer
      Get
        Return _WorkflowId
      End Get
      Set(value As Integer)
        _WorkflowId = value
      End Set
    End Property

    Private _Type As WorkflowExternalSiteRelationType
    Public Property Type As WorkflowExternalSiteRelationType
      Get
        Return _Type
      End Get
      Set(value As WorkflowExternalSiteRelationType)
        _Type = value
      End Set
    End Property
  End Class

End Namespace

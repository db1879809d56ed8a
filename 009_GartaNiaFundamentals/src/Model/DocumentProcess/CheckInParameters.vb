' Carries the inputs of a document check-in: the target document and an optional version, the
' action and log action codes, the comment, the paths and culture, the workflows to start on the
' client, and the publish and edit stamps. Instances come from Create, which rejects a missing
' provider, or from FromXml, which rebuilds an object written by ToXml using the same attribute
' names. Enum values travel as integers and are cast back, and the version and workflow list are
' written only when set.
Imports System.Xml
Imports GartaNia.Workflow

Namespace Model.DocumentProcess
  Public Class CheckInParameters
    Inherits GartaNiaParameterObject

    ''' <summary>
    ''' Friend, so code outside the assembly must go through Create and its provider check.
    ''' </summary>
    Friend Sub New(provider As Provider)
      MyBase.New(provider)
    End Sub

    Public Shared Function Create(provider As Provider) As CheckInParameters
      If provider Is Nothing Then Throw New ArgumentNullException("provider")
      Return New CheckInParameters(provider)
    End Function

    Public Property DocumentId As Integer

    Public Property DocumentVersion As DocumentVersion

    Public Property ActionType As Enums.ActionType

    Public Property KeepDocumentCheckedOut As Boolean

    Public Property Comment As String

    Public Property CheckOutPath As String

    Public Property CultureName As String

    Public Property UpdateMRU As Boolean

    Public Property LogActionId As Enums.DocumentVersionLogAction

    Public Property WorkflowsToStartAtClient As WorkflowStartItemList

    ''' <summary>
    ''' Length limit published for PathToThumbnail; nothing in this class checks or truncates the
    ''' value.
    ''' </summary>
    Public Const PathToThumbnailMaxLength As Integer = 255
    Public Property PathToThumbnail As String

    Public Property LastEdited As Date
    Public Property LastEditedBy As Integer

    Public Property Published As Date
    Public Property PublishedBy As Integer

    Public Overrides Sub InitializeOptionalParameters()
    End Sub

    Public Overrides Function ToXml(parentElement As XmlElement) As XmlElement
      Dim element As XmlElement = MyBase.ToXml(parentElement)
      Me.SetAttribute(element, "documentId", Me.DocumentId)
      ' The version goes in as a child element named documentVersion, not as an attribute, and is
      ' skipped when Nothing so FromXml can leave the property unset.
      If DocumentVersion IsNot Nothing Then DocumentVersion.ToXml(element, "documentVersion")
      ' Enums are stored as their integer values; FromXml casts them back with CType, which
      ' accepts any integer, including one with no named member.
      Me.SetAttribute(element, "actionType", CInt(Me.ActionType))
      Me.SetAttribute(element, "keepDocumentCheckedOut", Me.KeepDocumentCheckedOut)
      Me.SetAttribute(element, "comment", Me.Comment)
      Me.SetAttribute(element, "checkOutPath", Me.CheckOutPath)
      Me.SetAttribute(element, "cultureName", Me.CultureName)
      Me.SetAttribute(element, "pathToThumbnail", Me.PathToThumbnail)
      If WorkflowsToStartAtClient IsNot Nothing Then
        ' The workflow list is flattened to one string by its own ToXMLString and rebuilt with
        ' FromXMLString when read.
        Me.SetAttribute(element, "workflowsToStartAtClient", Me.WorkflowsToStartAtClient.ToXMLString)
      End If

      Me.SetAttribute(element, "updateMRU", Me.UpdateMRU)
      Me.SetAttribute(element, "logActionId", CInt(Me.LogActionId))

      Me.SetAttribute(element, "published", Me.Published)
      Me.SetAttribute(element, "publishedBy", Me.PublishedBy)
      Me.SetAttribute(element, "lastEdited", Me.LastEdited)
      Me.SetAttribute(element, "lastEditedBy", Me.LastEditedBy)
      Return element
    End Function

    Public Overloads Shared Function FromXml(provider As Provider, currentElement As XmlElement) As CheckInParameters
      ' Create runs before the tag check, so a null provider raises ArgumentNullException even
      ' when the element name is also wrong.
      Dim result As CheckInParameters = Create(provider)

      If currentElement.Name <> GetType(CheckInParameters).Name Then
        Throw New ArgumentException($"The tag name of the current element in the XML is not correct. Expected: {GetType(CheckInParameters).Name}. Was {currentElement.Name}.")
      End If

      result.DocumentId = SerializableObject.GetInteger(currentElement, "documentId")
      ' Looks for a child element named documentVersion; when it is absent, DocumentVersion stays
      ' Nothing.
      If currentElement.Item("documentVersion") IsNot Nothing Then
        result.DocumentVersion = Model.DocumentVersion.FromXml(provider, currentElement, "documentVersion")
      End If
      result.ActionType = CType(SerializableObject.GetInteger(currentElement, "actionType"), Enums.ActionType)
      result.KeepDocumentCheckedOut = SerializableObject.GetBoolean(currentElement, "keepDocumentCheckedOut")
      result.Comment = SerializableObject.GetString(currentElement, "comment")
      result.CheckOutPath = SerializableObject.GetString(currentElement, "checkOutPath")
      result.CultureName = SerializableObject.GetString(currentElement, "cultureName")
      result.PathToThumbnail = SerializableObject.GetString(currentElement, "pathToThumbnail")
      If currentElement.Item("workflowsToStartAtClient") IsNot Nothing Then
        result.WorkflowsToStartAtClient = GartaNia.Workflow.WorkflowStartItemList.FromXMLString(GartaNia.Fundamentals.SerializableObject.GetString(currentElement, "workflowsToStartAtClient"))
      End If

      result.UpdateMRU = SerializableObject.GetBoolean(currentElement, "updateMRU")
      result.LogActionId = CType(SerializableObject.GetInteger(currentElement, "logActionId"), Enums.DocumentVersionLogAction)

      result.Published = SerializableObject.GetDate(currentElement, "published")
      result.PublishedBy = SerializableObject.GetInteger(currentElement, "publishedBy")
      result.LastEdited = SerializableObject.GetDate(currentElement, "lastEdited")
      result.LastEditedBy = SerializableObject.GetInteger(currentElement, "lastEditedBy")

      Return result
    End Function
  End Class
End Namespace

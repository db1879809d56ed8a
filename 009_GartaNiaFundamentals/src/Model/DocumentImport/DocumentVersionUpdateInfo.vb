' Describes whether an incoming document can replace an existing document as a new version. It
' holds the match count, the version numbers, the user's permissions and the target's lock and
' check-out state. The state comes either from XML, read back by FromXml with the same attribute
' names ToXml writes, or from a loaded document through GetCustomVersionUpdateInfo. NoPermissions,
' ValidForVersionUpdate and IsExistingDocument are computed from these fields on each read, and
' GetExistingDocumentErrorMessage turns the first failing check into a label text.
Imports System.Xml

Namespace Model.DocumentImport
  Public Class DocumentVersionUpdateInfo
    Inherits GartaNiaObject

    Public Sub New(provider As Provider)
      MyBase.New(provider)
    End Sub

    ''' <summary>
    ''' Writes the twelve stored properties as attributes named after the properties; the computed
    ''' properties are not written because they are derived from these values whenever they are
    ''' read.
    ''' </summary>
    Public Overrides Function ToXml(parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
      Dim element = MyBase.ToXml(parentElement)
      SetAttribute(element, "MatchingDocumentsCount", Me.MatchingDocumentsCount)
      SetAttribute(element, "MinorVersion", Me.MinorVersion)
      SetAttribute(element, "MajorVersion", Me.MajorVersion)
      SetAttribute(element, "DocumentTypeDescription", Me.DocumentTypeDescription)
      SetAttribute(element, "CreateDocumentPermission", Me.CreateDocumentPermission)
      SetAttribute(element, "PublishDocumentPermission", Me.PublishDocumentPermission)
      SetAttribute(element, "DraftDocumentPermission", Me.DraftDocumentPermission)
      SetAttribute(element, "DocumentCheckedOut", Me.DocumentCheckedOut)
      SetAttribute(element, "Locked", Me.Locked)
      SetAttribute(element, "DocumentId", Me.DocumentId)
      SetAttribute(element, "RefNodeId", Me.RefNodeId)
      SetAttribute(element, "NodeType", Me.NodeType)
      Return element
    End Function

    Public Overloads Shared Function FromXml(provider As Provider, currentElement As XmlElement) As DocumentVersionUpdateInfo
      ' The element must carry this class's exact name.
      If currentElement.Name <> GetType(DocumentVersionUpdateInfo).Name Then
        Throw New ArgumentException($"The tag name of the current element in the XML is not correct. Expected: {GetType(DocumentVersionUpdateInfo).Name}. Was {currentElement.Name}.")
      End If

      Dim result = New DocumentVersionUpdateInfo(provider) With {
          .MatchingDocumentsCount = SerializableObject.GetInteger(currentElement, "MatchingDocumentsCount"),
          .MinorVersion = SerializableObject.GetInteger(currentElement, "MinorVersion"),
          .MajorVersion = SerializableObject.GetInteger(currentElement, "MajorVersion"),
          .DocumentTypeDescription = SerializableObject.GetString(currentElement, "DocumentTypeDescription"),
          .CreateDocumentPermission = SerializableObject.GetBoolean(currentElement, "CreateDocumentPermission"),
          .PublishDocumentPermission = SerializableObject.GetBoolean(currentElement, "PublishDocumentPermission"),
          .DraftDocumentPermission = SerializableObject.GetBoolean(currentElement, "DraftDocumentPermission"),
          .DocumentCheckedOut = SerializableObject.GetBoolean(currentElement, "DocumentCheckedOut"),
          .Locked = SerializableObject.GetBoolean(currentElement, "Locked"),
          .DocumentId = SerializableObject.GetInteger(currentElement, "DocumentId"),
          .RefNodeId = SerializableObject.GetInteger(currentElement, "RefNodeId"),
          .NodeType = SerializableObject.GetInteger(currentElement, "NodeType")
          }
      Return result
    End Function

    Public Property MatchingDocumentsCount As Integer

    Public Property MinorVersion As Integer

    Public Property MajorVersion As Integer
    Public Property DocumentTypeDescription As String
    ''' <summary>
    ''' True when create permission is missing, or when neither publish nor draft permission is
    ''' granted. Example: create True, publish False, draft True gives False; create True with
    ''' publish and draft both False gives True; create False gives True whatever the others are.
    ''' </summary>
    Public ReadOnly Property NoPermissions As Boolean
      Get
        Return Not CreateDocumentPermission Or (Not PublishDocumentPermission AndAlso Not DraftDocumentPermission)
      End Get
    End Property
    Public Property CreateDocumentPermission As Boolean
    Public Property PublishDocumentPermission As Boolean
    Public Property DraftDocumentPermission As Boolean
    Public Property DocumentCheckedOut As Boolean
    Public Property Locked As Boolean
    Public Property DocumentId As Integer
    Public Property RefNodeId As Integer
    Public Property NodeType As Integer

    ''' <summary>
    ''' Requires exactly one matching document, so zero or several matches fail even with full
    ''' permissions; it also requires no lock, no missing permissions and no check-out.
    ''' </summary>
    Public ReadOnly Property ValidForVersionUpdate As Boolean
      Get
        Return Me.MatchingDocumentsCount = 1 AndAlso Not Me.Locked AndAlso Not Me.NoPermissions AndAlso Not DocumentCheckedOut
      End Get
    End Property

    Public ReadOnly Property IsExistingDocument As Boolean
      Get
        Return Me.MatchingDocumentsCount = 1
      End Get
    End Property

    ''' <summary>
    ''' Checks run in a fixed order and the first hit wins, so a document that is both locked and
    ''' checked out reports only the lock message. Without a single match it returns an empty string
    ''' and looks at nothing else; when every check passes it returns Nothing.
    ''' </summary>
    Public Function GetExistingDocumentErrorMessage() As String
      If Not IsExistingDocument Then Return ""
      If NoPermissions Then Return Label.GetLabel("@NoPermissionCreateDocumentsSelectedLocation")
      If Locked Then Return Label.GetLabel("@TargetDocumentIsLocked")
      If DocumentCheckedOut Then Return Label.GetLabel("@TargetDocumentIsCheckedOut")

      Return Nothing
    End Function

    ''' <summary>
    ''' Builds the info for one known document with caller-supplied permissions instead of reading
    ''' it from XML, and leaves the type description empty.
    ''' </summary>
    Public Shared Function GetCustomVersionUpdateInfo(provider As Provider, document As Model.Document, createPermission As Boolean, publishPermission As Boolean, draftPermission As Boolean) As DocumentVersionUpdateInfo
      Dim toReturn = New DocumentVersionUpdateInfo(provider)

      toReturn.MatchingDocumentsCount = 0
      toReturn.MajorVersion = document.ActiveVersion.MajorVersion
      toReturn.MinorVersion = document.ActiveVersion.MinorVersion
      toReturn.DocumentTypeDescription = ""
      toReturn.CreateDocumentPermission = createPermission
      toReturn.PublishDocumentPermission = publishPermission
      toReturn.DraftDocumentPermission = draftPermission
      ' Any nonzero check-out owner id counts as checked out.
      toReturn.DocumentCheckedOut = document.CheckOutToId <> 0
      toReturn.Locked = document.Locked
      toReturn.DocumentId = document.Id
      ' The document's parent id becomes the reference node.
      toReturn.RefNodeId = document.ParentId
      toReturn.NodeType = document.Type

      ' The count ends at 1, so IsExistingDocument is true and the lock, permission and check-out
      ' state decide the error message and ValidForVersionUpdate.
      toReturn.MatchingDocumentsCount = 1
      Return toReturn
    End Function

  End Class
End Namespace

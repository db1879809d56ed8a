' A document shortcut places a reference to a document record (RecordID) under a parent node given
' by NodeId and NodeType. Loading, saving, deleting, moving and copying are handed to
' provider.DocumentShortCut. The instance forms of these methods use the object's own Provider and
' ShortCutId, and the shared forms take them as arguments. RealDocument lazily loads the target
' document at most once. ToXml and FromXml round-trip the five identifying fields as integer
' attributes. GetShortcut and Exists reuse the generic Shortcut model to test whether the
' reference is still valid.
Option Explicit On
Option Strict On

Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.Shortcut
Imports GartaNia.Fundamentals.Model.Nodes

Namespace Model

  <System.Diagnostics.DebuggerDisplay("ShortCutId-{ShortCutId}; RecordId-{RecordId}; Type-{Type}; NodeId(Parent)-{NodeId}; ParentNodeType-{NodeType}")>
  Public Class DocumentShortCut
    Inherits GartaNiaObject

    Private _ShortCutId As Integer
    Private _NodeId As Integer
    Private _NodeType As NodeType
    Private _RecordId As Integer
    ''' <summary>
    ''' Unknown is also the value FromXml leaves in place when the element carries no "type"
    ''' attribute.
    ''' </summary>
    Private _Type As ShortCutType = ShortCutType.Unknown

    Private _RealDocument As Document
    ''' <summary>
    ''' Set only after a load attempt. If that load yields Nothing, later reads return Nothing
    ''' without querying the provider again.
    ''' </summary>
    Private WasLoadedRealDocument As Boolean = False

    ''' <summary>
    ''' Constructor
    ''' </summary>
    Friend Sub New(provider As Provider)
      MyBase.New(provider)
    End Sub

    ''' <summary>
    ''' The provider null check lives here, because the Friend constructor accepts Nothing without
    ''' complaint.
    ''' </summary>
    Public Shared Function Create(provider As Provider) As DocumentShortCut
      If provider Is Nothing Then Throw New ArgumentNullException("provider")
      Return New DocumentShortCut(provider)
    End Function

    Public Property ShortCutId() As Integer
      Get
        Return Me._ShortCutId
      End Get
      Set(ByVal value As Integer)
        Me._ShortCutId = value
      End Set
    End Property

    Public Property NodeId() As Integer
      Get
        Return Me._NodeId
      End Get
      Set(ByVal value As Integer)
        Me._NodeId = value
      End Set
    End Property

    Public Property NodeType() As GartaNia.Fundamentals.Enums.NodeType
      Get
        Return _NodeType
      End Get
      Set(value As GartaNia.Fundamentals.Enums.NodeType)
        Me._NodeType = value
      End Set
    End Property

    ''' <summary>
    ''' This value is fixed for every instance. It is used by GetShortcut and by the equality
    ''' operators, so in practice two shortcuts are told apart by RecordID alone.
    ''' </summary>
    Public ReadOnly Property TableId As GartaNia.Fundamentals.Enums.TableId
      Get
        Return Enums.TableId.DocumentSubjectShortCut
      End Get
    End Property

    Public Property RecordID() As Integer
      Get
        Return Me._RecordId
      End Get
      Set(ByVal value As Integer)
        Me._RecordId = value
      End Set
    End Property

    ''' <summary>
    ''' Gets or sets the type of the shortcut.
    ''' </summary>
    Public Property Type() As ShortCutType
      Get
        Return Me._Type
      End Get
      Set(ByVal value As ShortCutType)
        Me._Type = value
      End Set
    End Property

    ''' <summary>
    ''' Gets the document the shortcut is pointing at
    ''' </summary>
    Public ReadOnly Property RealDocument As Document
      Get
        ' A load happens only when nothing is cached, a provider exists, no earlier load was
        ' attempted and RecordID > 0. With RecordID 0 the flag stays False, so setting RecordID
        ' afterwards still triggers a load. Changing RecordID after a load does not refresh the
        ' cached document.
        If Me._RealDocument Is Nothing Then
          If Me.Provider IsNot Nothing Then
            If WasLoadedRealDocument = False Then
              If RecordID > 0 Then
                Me._RealDocument = Document.LoadById(Me.Provider, RecordID, False, False, False, False, False, False, False)
                WasLoadedRealDocument = True
              End If
            End If
          End If
        End If
        Return Me._RealDocument
      End Get
    End Property

    Public Overrides Function ToXml(parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
      Dim currentElement As System.Xml.XmlElement = MyBase.ToXml(parentElement)
      SetAttribute(currentElement, "shortCutId", Me.ShortCutId)
      SetAttribute(currentElement, "nodeId", Me.NodeId)
      ' Enum values are written as integers, and FromXml casts them back with CType.
      SetAttribute(currentElement, "nodeType", CInt(Me.NodeType))
      SetAttribute(currentElement, "recordId", Me.RecordID)
      SetAttribute(currentElement, "type", CInt(Me.Type))

      Return currentElement
    End Function

    Public Overloads Shared Function FromXml(provider As Provider, currentElement As System.Xml.XmlElement) As DocumentShortCut
      ' The element tag must be exactly the class name, otherwise an ArgumentException is thrown
      ' before any attribute is read.
      If currentElement.Name <> GetType(DocumentShortCut).Name Then
        Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(DocumentShortCut).Name, currentElement.Name))
      End If
      Dim shortCut As New DocumentShortCut(provider)
      With shortCut
        .ShortCutId = SerializableObject.GetInteger(currentElement, "shortCutId")
        .NodeId = SerializableObject.GetInteger(currentElement, "nodeId")
        .NodeType = CType(SerializableObject.GetInteger(currentElement, "nodeType"), NodeType)
        .RecordID = SerializableObject.GetInteger(currentElement, "recordId")
        ' The type attribute is optional. Without it, Type keeps its Unknown default.
        If currentElement.HasAttribute("type") Then .Type = CType(SerializableObject.GetInteger(currentElement, "type"), ShortCutType)
      End With
      Return shortCut
    End Function

    Public Overrides Sub Reload()
      'nothing to reload
    End Sub

    Public Shared Function Save(provider As Provider, DocumentShortCut As DocumentShortCut) As Integer
      If provider Is Nothing Then Throw New ArgumentNullException("provider")
      Return provider.DocumentShortCut.Save(DocumentShortCut)
    End Function

    Public Function Save() As Integer
      ' Unlike the shared Save, this form writes the id returned by the provider back into
      ' ShortCutId before returning it.
      ShortCutId = Me.Provider.DocumentShortCut.Save(Me)
      Return ShortCutId
    End Function

    Public Shared Function LoadById(provider As Provider, DocumentShortCutId As Integer) As DocumentShortCut
      If provider Is Nothing Then Throw New ArgumentNullException("provider")
      Return provider.DocumentShortCut.LoadById(DocumentShortCutId)
    End Function

    Public Shared Sub Delete(provider As Provider, Id As Integer)
      If provider Is Nothing Then Throw New ArgumentNullException("provider")
      provider.DocumentShortCut.Delete(Id)
    End Sub

    Public Sub Delete()
      ' Uses the current ShortCutId, which is 0 on an instance that was never saved or loaded.
      Me.Provider.DocumentShortCut.Delete(ShortCutId)
    End Sub

    Public Sub Move(moveToId As Integer, moveToNodeType As NodeType)
      Me.Provider.DocumentShortCut.Move(ShortCutId, moveToId, moveToNodeType)
    End Sub

    Public Shared Sub Move(provider As Provider, shortCutId As Integer, moveToId As Integer, moveToNodeType As NodeType)
      If provider Is Nothing Then Throw New ArgumentNullException("provider")
      provider.DocumentShortCut.Move(shortCutId, moveToId, moveToNodeType)
    End Sub

    Public Shared Function LoadShortCutId(provider As Provider, nodeId As Integer, nodeType As NodeType, recordId As Integer) As Integer
      If provider Is Nothing Then Throw New ArgumentNullException("provider")
      Return provider.DocumentShortCut.LoadShortCutId(nodeId, nodeType, recordId)
    End Function

    Public Shared Function LoadListFromIdList(provider As Provider, parentNodeId As Integer, parentNodeType As NodeType, idList As String) As GartaNiaObjectList(Of DocumentShortCut)
      If provider Is Nothing Then Throw New ArgumentNullException("provider")
      Return provider.DocumentShortCut.LoadListFromIdList(parentNodeId, parentNodeType, idList)
    End Function

    Public Shared Function LoadByParent(provider As Provider, parentNodeId As Integer, parentNodeType As NodeType) As GartaNiaObjectList(Of DocumentShortCut)
      If provider Is Nothing Then Throw New ArgumentNullException("provider")
      Return provider.DocumentShortCut.LoadByParent(parentNodeId, parentNodeType)
    End Function

    ''' <summary>
    ''' A new Shortcut is built on every call, carrying this object's record, node and the fixed
    ''' table id.
    ''' </summary>
    Public Function GetShortcut() As Shortcut.Shortcut
      Return New Shortcut.Shortcut(Me.Provider) With {.RecordId = Me.RecordID, .TableId = TableId.DocumentSubjectShortCut, .NodeId = Me.NodeId, .NodeType = Me.NodeType}
    End Function

    Public Function Exists() As Boolean
      Return GetShortcut().Exists()
    End Function

    Public Shadows Function Clone() As DocumentShortCut
      Return DirectCast(MyBase.Clone(), DocumentShortCut)
    End Function

    Public Function Copy(targetNode As NodeBase) As Integer
      Return Copy(Me.Provider, Me, targetNode)
    End Function

    Public Shared Function Copy(provider As Provider, documentShortCut As DocumentShortCut, targetNode As NodeBase) As Integer
      Return Copy(provider, documentShortCut.ShortCutId, targetNode)
    End Function

    ''' <summary>
    ''' A Nothing target returns 0 without calling the provider. When the target is a Document node
    ''' flagged IsShortCut, the copy is addressed with NodeType.DocumentShortCut instead of the
    ''' node's own NodeType.
    ''' </summary>
    Public Shared Function Copy(provider As Provider, shortCutId As Integer, targetNode As NodeBase) As Integer
      If targetNode Is Nothing Then Return 0
      If TypeOf (targetNode) Is Nodes.Document AndAlso CType(targetNode, Nodes.Document).IsShortCut Then
        Return Copy(provider, shortCutId, targetNode.Id, NodeType.DocumentShortCut)
      Else
        Return Copy(provider, shortCutId, targetNode.Id, targetNode.NodeType)
      End If
    End Function

    Public Shared Function Copy(provider As Provider, shortCutId As Integer, copyToId As Integer, copyToNodeType As NodeType) As Integer
      If provider Is Nothing Then Throw New ArgumentNullException("provider")
      Return provider.DocumentShortCut.Copy(shortCutId, copyToId, copyToNodeType)
    End Function

    ''' <summary>
    ''' Equality ignores ShortCutId, NodeId and NodeType. Two shortcuts to the same record under
    ''' different parents therefore compare equal. Both operands are dereferenced directly, so
    ''' neither may be Nothing.
    ''' </summary>
    Public Shared Operator =(documentShortCut1 As DocumentShortCut, documentShortCut2 As DocumentShortCut) As Boolean
      Return (documentShortCut1.TableId = documentShortCut2.TableId) AndAlso
             (documentShortCut1.RecordID = documentShortCut2.RecordID)
    End Operator

    ''' <summary>
    ''' This is the exact negation of = and uses the same two fields.
    ''' </summary>
    Public Shared Operator <>(documentShortCut1 As DocumentShortCut, documentShortCut2 As DocumentShortCut) As Boolean
      Return (documentShortCut1.TableId <> documentShortCut2.TableId) OrElse
             (documentShortCut1.RecordID <> documentShortCut2.RecordID)
    End Operator
  End Class


End Namespace

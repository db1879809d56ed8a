Imports System.Xml

Namespace Objects
  ''' <summary>
  ''' This class is to be used ONLY as base class for objects defining elements in a tree.
  '''   The code does not provide useful functionality when not derived from
  ''' </summary>
  Public MustInherit Class TreeElement
    Inherits ObjectBase

    Public Sub New()
      'noncreatable object
    End Sub

    Public Sub New(ByVal xmlElement As XmlElement)
      Me.New()
      Me.FromXml(xmlElement)
    End Sub

    ''' <summary>
    ''' ParentId and ParentType together point to the node this element hangs under.
    ''' </summary>
    Private _ParentId As Integer
    Public Property ParentId() As Integer
      Get
        Return Me._ParentId
      End Get
      Set(ByVal value As Integer)
        Me._ParentId = value
      End Set
    End Property

    Private _ParentType As Enums.NodeType
    Public Property ParentType() As Enums.NodeType
      Get
        Return Me._ParentType
      End Get
      Set(ByVal value As Enums.NodeType)
        Me._ParentType = value
      End Set
    End Property

    Public Overrides Function ToXml(ByVal parentElement As System.Xml.XmlElement) As XmlElement
      Dim currentElement As System.Xml.XmlElement = MyBase.ToXml(parentElement)
      ' Derived classes call MyBase.ToXml first, so these attributes are written before their own.
      Me.SetAttributeValue(currentElement, "parentId", Me._ParentId)
      Me.SetAttributeValue(currentElement, "parentType", Me._ParentType)
      Return currentElement
    End Function

    Public Overrides Sub FromXml(ByVal currentElement As System.Xml.XmlElement)
      MyBase.FromXml(currentElement)
      Me._ParentId = Me.GetAttributeValueInteger(currentElement, "parentId")
      ' The stored integer is converted back to NodeType. An integer with no matching member is
      ' kept as it is.
      Me._ParentType = Me.GetAttributeValueInteger(currentElement, "parentType")
    End Sub
  End Class
End Namespace

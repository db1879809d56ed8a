' Holds one in-use entry for a web node (an id, the node type, a name and two flags) and converts
' it to and from an XML element. Instances come from Create, which rejects a null provider, or
' from FromXml, which rebuilds one from the attributes ToXml writes. The attribute names in ToXml
' and FromXml must stay identical for a round trip to work.
Namespace Model.Web

  Public Class WebInUseItem
    Inherits GartaNiaObject

#Region "Construction"

    Friend Sub New(provider As Provider)
      MyBase.New(provider)
    End Sub

    ''' <summary>
    ''' The constructor is Friend, so code outside this assembly gets a new item only through this
    ''' method or FromXml.
    ''' </summary>
    Public Shared Function Create(provider As Provider) As WebInUseItem
      If provider Is Nothing Then Throw New ArgumentNullException("provider")
      Return New WebInUseItem(provider)
    End Function
#End Region

#Region "Property: WebInUseItemId"
    ' The value of the property
    Private _WebInUseItemId As Integer = Nothing

    ''' <summary>
    ''' Integer fields initialised to Nothing start at 0 and Boolean fields at False until a setter
    ''' or FromXml assigns them.
    ''' </summary>
    Public Property WebInUseItemId As Integer
      Get
        Return Me._WebInUseItemId
      End Get
      Set(value As Integer)
        Me._WebInUseItemId = value
      End Set
    End Property
#End Region

#Region "Property: Type"
    ' The value of the property
    Private _Type As Enums.NodeType = Nothing

    Public Property Type As Enums.NodeType
      Get
        Return Me._Type
      End Get
      Set(value As Enums.NodeType)
        Me._Type = value
      End Set
    End Property
#End Region

#Region "Property: Name"
    ' The value of the property
    Private _Name As String = Nothing

    Public Property Name As String
      Get
        Return Me._Name
      End Get
      Set(value As String)
        Me._Name = value
      End Set
    End Property
#End Region

#Region "Property: InUse"
    ' The value of the property
    Private _InUse As Boolean = Nothing

    Public Property InUse As Boolean
      Get
        Return Me._InUse
      End Get
      Set(value As Boolean)
        Me._InUse = value
      End Set
    End Property
#End Region

#Region "Property: DisableDelete"
    ' The value of the property
    Private _DisableDelete As Boolean = Nothing

    Public Property DisableDelete As Boolean
      Get
        Return Me._DisableDelete
      End Get
      Set(value As Boolean)
        Me._DisableDelete = value
      End Set
    End Property
#End Region

#Region "Reload"
    ''' <summary>
    ''' Left empty, so Reload refreshes nothing and every property keeps its last assigned value.
    ''' </summary>
    Public Overrides Sub Reload()

    End Sub
#End Region

#Region "ToXml / FromXml"
    Public Overrides Function ToXml(ByVal parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
      Dim currentElement As System.Xml.XmlElement = MyBase.ToXml(parentElement)
      Me.SetAttribute(currentElement, "webInUseItemId", Me.WebInUseItemId)
      ' The enum is written as its integer value; for example, a Type whose underlying value is 3
      ' becomes type="3".
      Me.SetAttribute(currentElement, "type", CInt(Me.Type))
      Me.SetAttribute(currentElement, "name", Me.Name)
      Me.SetAttribute(currentElement, "inUse", Me.InUse)
      Me.SetAttribute(currentElement, "disableDelete", Me.DisableDelete)
      Return currentElement
    End Function
    Public Shared Function FromXml(provider As Provider, currentElement As System.Xml.XmlElement) As WebInUseItem
      ' Only an element whose tag name equals the class name WebInUseItem is accepted; any other
      ' tag raises ArgumentException before an object is built.
      If currentElement.Name <> GetType(WebInUseItem).Name Then Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(WebInUseItem).Name, currentElement.Name))
      Dim obj As New WebInUseItem(provider)
      obj.WebInUseItemId = GetInteger(currentElement, "webInUseItemId")
      ' The Integer from GetInteger is assigned straight to the enum property without checking
      ' that it matches a defined member.
      obj.Type = GetInteger(currentElement, "type")
      obj.Name = GetString(currentElement, "name")
      obj.InUse = GetBoolean(currentElement, "inUse")
      obj.DisableDelete = GetBoolean(currentElement, "disableDelete")
      Return obj
    End Function
#End Region

  End Class

End Namespace

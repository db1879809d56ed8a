' Holds an email dispatcher's poll sleep, log size threshold in megabytes and service priority,
' with Sleep and ServicePriority also exposed through ISleep and IServicePriority. PackXml writes
' the three values as attributes of an element named after the runtime type inside an object root
' and assigns the string to the inherited Xml. UnPackXml reads that layout back, or attributes on
' the document element itself, and changes only properties whose attributes exist.
Imports System.ComponentModel
Imports System.Xml

Namespace Model.Configuration

  Public Class EmailDispatcherConfiguration
    Inherits Configuration
    Implements ISleep, IServicePriority

    ''' <summary>
    ''' The defaults of 5, 5 and 3 survive any UnPackXml whose Xml lacks the matching attribute.
    ''' </summary>
    Private _Sleep As Integer = 5

    Private _ClearLogAtSizeMb As Integer = 5

    Private _ServicePriority As Integer = 3

    Friend Sub New(provider As Model.Provider)
      MyBase.New(provider)
      Me.Type = ConfigurationEnum.EmailDispatcher
    End Sub

    Public Overrides ReadOnly Property Name As String
      Get
        Return "Email Dispatcher"
      End Get
    End Property

    <Category("Properties")>
    Public Property Sleep As Integer Implements ISleep.Sleep
      Get
        Return _Sleep
      End Get
      Set(value As Integer)
        _Sleep = value
      End Set
    End Property

    <Category("Properties")>
    Public Property ClearLogAtSizeMb As Integer
      Get
        Return _ClearLogAtSizeMb
      End Get
      Set(value As Integer)
        _ClearLogAtSizeMb = value
      End Set
    End Property

    ' ServicePriority:
    '     The service priority the background service have to run as
    <Category("Properties")>
    Public Property ServicePriority As Integer Implements IServicePriority.ServicePriority
      Get
        Return _ServicePriority
      End Get
      Set(value As Integer)
        _ServicePriority = value
      End Set
    End Property

    ''' <summary>
    ''' Rebuilds the document from scratch, so the stored Xml holds exactly these three values and
    ''' nothing left over from an earlier string.
    ''' </summary>
    Public Overrides Sub PackXml()

      Dim document = New XmlDocument()
      Dim root = document.CreateElement("object")
      Dim element = root.OwnerDocument.CreateElement(Me.GetType.Name)
      root.AppendChild(element)

      document.AppendChild(root)

      Me.SetAttribute(element, "sleep", Me.Sleep)
      Me.SetAttribute(element, "clearLogAtSizeMb", Me.ClearLogAtSizeMb)
      Me.SetAttribute(element, "servicePriority", Me.ServicePriority)

      Xml = document.OuterXml

    End Sub

    Public Overrides Sub UnPackXml()

      Dim document = New XmlDocument()
      document.LoadXml(Xml)
      Dim element As XmlElement
      Dim node = TryCast(document.SelectSingleNode("object"), XmlElement)
      ' The element name is not compared with the type name; whatever element comes first under
      ' the object root is read. A non-element first child yields Nothing, which skips all the
      ' assignments below.
      If (Not (node Is Nothing)) AndAlso node.HasChildNodes AndAlso (node.ChildNodes.Count > 0) Then
        element = TryCast(node.ChildNodes(0), XmlElement)
      Else
        element = TryCast(document.SelectSingleNode("/*"), XmlElement)
      End If

      If (Not (element Is Nothing)) Then

        If (element.HasAttribute("sleep")) Then
          Me.Sleep = SerializableObject.GetInteger(element, "sleep")
        End If

        If (element.HasAttribute("clearLogAtSizeMb")) Then
          Me.ClearLogAtSizeMb = SerializableObject.GetInteger(element, "clearLogAtSizeMb")
        End If

        If (element.HasAttribute("servicePriority")) Then
          Me.ServicePriority = SerializableObject.GetInteger(element, "servicePriority")
        End If

      End If

    End Sub

  End Class

End Namespace

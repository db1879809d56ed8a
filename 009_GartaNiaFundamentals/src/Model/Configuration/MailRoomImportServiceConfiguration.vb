' Holds a mail room import service's poll sleep, service priority and time-out, and persists them
' in the inherited Xml string. PackXml writes the three values as attributes on an element named
' after the runtime type inside an object root. UnPackXml parses that string, accepts either that
' layout or attributes on the document element, and assigns only the attributes that are present.
' Sleep and ServicePriority are also reachable through ISleep and IServicePriority.
Imports System.ComponentModel
Imports System.Xml

Namespace Model.Configuration

  Public Class MailRoomImportServiceConfiguration
    Inherits Configuration
    Implements ISleep, IServicePriority

    Private _Sleep As Integer = 10

    Private _ServicePriority As Integer = 3

    ''' <summary>
    ''' Evaluates to 1800; this default stays in effect when unpacked Xml has no timeOut attribute.
    ''' </summary>
    Private _TimeOut As Integer = 30 * 60

    Friend Sub New(provider As Model.Provider)
      MyBase.New(provider)
      Me.Type = ConfigurationEnum.MailRoomImport
    End Sub

    Public Overrides ReadOnly Property Name As String
      Get
        Return "MailRoom import service"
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
    Public Property ServicePriority As Integer Implements IServicePriority.ServicePriority
      Get
        Return _ServicePriority
      End Get
      Set(value As Integer)
        _ServicePriority = value
      End Set
    End Property

    <Category("Properties")>
    Public Property TimeOut As Integer
      Get
        Return _TimeOut
      End Get
      Set(value As Integer)
        _TimeOut = value
      End Set
    End Property

    ''' <summary>
    ''' Each call discards any earlier Xml and writes the current sleep, servicePriority and timeOut
    ''' values.
    ''' </summary>
    Public Overrides Sub PackXml()

      ' create xml of configuration
      Dim document = New XmlDocument()
      Dim root = document.CreateElement("object")
      Dim element = root.OwnerDocument.CreateElement(Me.GetType.Name)
      root.AppendChild(element)

      document.AppendChild(root)

      Me.SetAttribute(element, "sleep", Me.Sleep)
      Me.SetAttribute(element, "servicePriority", Me.ServicePriority)
      Me.SetAttribute(element, "timeOut", Me.TimeOut)

      Xml = document.OuterXml

    End Sub

    Public Overrides Sub UnPackXml()

      Dim document = New XmlDocument
      document.LoadXml(Xml)
      Dim element As XmlElement
      Dim node = TryCast(document.SelectSingleNode("object"), XmlElement)
      ' An empty or malformed Xml string has already thrown XmlException in LoadXml by this point.
      ' A non-element first child makes element Nothing, and then no property changes.
      If (Not (node Is Nothing)) AndAlso node.HasChildNodes AndAlso (node.ChildNodes.Count > 0) Then
        element = TryCast(node.ChildNodes(0), XmlElement)
      Else
        element = TryCast(document.SelectSingleNode("/*"), XmlElement)
      End If

      If (Not (element Is Nothing)) Then

        If (element.HasAttribute("sleep")) Then
          Me.Sleep = SerializableObject.GetInteger(element, "sleep")
        End If

        If (element.HasAttribute("servicePriority")) Then
          Me.ServicePriority = SerializableObject.GetInteger(element, "servicePriority")
        End If

        If (element.HasAttribute("timeOut")) Then
          Me.TimeOut = SerializableObject.GetInteger(element, "timeOut")
        End If

      End If

    End Sub

  End Class

End Namespace

' Configures a notification service whose only setting is Sleep, which is stored in the inherited
' Xml string as a sleep attribute. That attribute sits on an element named after the runtime type
' inside an object root. UnPackXml accepts this layout or attributes placed directly on the
' document element, and it leaves Sleep alone when the attribute is absent.
Imports System.ComponentModel
Imports System.Xml

Namespace Model.Configuration

  Public Class DNWENotificationConfiguration
    Inherits Configuration
    Implements ISleep

    Private _Sleep As Integer = 20

    Friend Sub New(provider As Model.Provider)
      MyBase.New(provider)
      Me.Type = ConfigurationEnum.DNWENotificationService
    End Sub

    Public Overrides ReadOnly Property Name As String
      Get
        Return "GartaNia Web Notification service"
      End Get
    End Property

    <Category("Properties")>
    Public Property Sleep As Integer Implements ISleep.Sleep
      Get
        ' Reads are clamped to a minimum of 1 while the setter stores any value. After setting 0
        ' or -5 the getter returns 1, and PackXml writes 1, so the raw value never reaches the
        ' Xml.
        Return If(_Sleep >= 1, _Sleep, 1)
      End Get
      Set(value As Integer)
        _Sleep = value
      End Set
    End Property

    Public Overrides Sub PackXml()

      ' create xml of configuration
      Dim document = New XmlDocument()
      Dim root = document.CreateElement("object")
      Dim element = root.OwnerDocument.CreateElement(Me.GetType.Name)
      root.AppendChild(element)

      document.AppendChild(root)

      Me.SetAttribute(element, "sleep", Me.Sleep)

      Xml = document.OuterXml

    End Sub

    Public Overrides Sub UnPackXml()

      Dim document = New XmlDocument
      document.LoadXml(Xml)
      Dim element As XmlElement
      Dim node = TryCast(document.SelectSingleNode("object"), XmlElement)
      If (Not (node Is Nothing)) AndAlso node.HasChildNodes AndAlso (node.ChildNodes.Count > 0) Then
        element = TryCast(node.ChildNodes(0), XmlElement)
      Else
        element = TryCast(document.SelectSingleNode("/*"), XmlElement)
      End If

      If (Not (element Is Nothing)) AndAlso element.HasAttribute("sleep") Then
        Me.Sleep = SerializableObject.GetInteger(element, "sleep")
      End If

    End Sub

  End Class

End Namespace

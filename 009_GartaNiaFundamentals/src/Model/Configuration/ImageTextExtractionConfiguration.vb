' Holds the settings of an image text extraction service: a temp folder name, a log size threshold
' in megabytes, poll sleep, service priority and a time-out. PackXml serializes all five into the
' inherited Xml as attributes of an element named after the runtime type under an object root.
' UnPackXml parses Xml back and overwrites only the properties whose attributes are present, so
' field defaults fill any gaps. The constructor fixes Type to the image text extraction kind.
Imports System.ComponentModel
Imports System.Xml

Namespace Model.Configuration

  Public Class ImageTextExtractionConfiguration
    Inherits Configuration
    Implements ISleep, IServicePriority

    ''' <summary>
    ''' Starts as the literal "Temp" rather than empty, so unpacked Xml lacking tempFolder still
    ''' leaves a non-empty value.
    ''' </summary>
    Private _TempFolder As String = "Temp"

    Private _ClearLogAtSizeMb As Integer = 5

    Private _Sleep As Integer = 10

    Private _ServicePriority As Integer = 3

    ''' <summary>
    ''' 30 * 60 gives a default of 1800, stored as a plain integer; nothing here bounds later
    ''' values.
    ''' </summary>
    Private _TimeOut As Integer = 30 * 60

    Friend Sub New(provider As Model.Provider)
      MyBase.New(provider)
      Me.Type = ConfigurationEnum.ImageTextExtraction
    End Sub

    Public Overrides ReadOnly Property Name As String
      Get
        Return "Image text extraction service"
      End Get
    End Property

    <Category("Properties")>
    Public Property TempFolder As String
      Get
        Return _TempFolder
      End Get
      Set(value As String)
        _TempFolder = value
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

    <Category("Properties")>
    Public Property Sleep As Integer Implements ISleep.Sleep
      Get
        Return _Sleep
      End Get
      Set(value As Integer)
        _Sleep = value
      End Set
    End Property

    <System.ComponentModel.Category("Properties")>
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
    ''' The attribute names are camelCase forms of the property names and must stay identical to the
    ''' keys read in UnPackXml. If they differ, HasAttribute fails on the next load and the
    ''' properties keep their current values.
    ''' </summary>
    Public Overrides Sub PackXml()

      ' create xml of configuration
      Dim document = New XmlDocument()
      Dim root = document.CreateElement("object")
      Dim element = root.OwnerDocument.CreateElement(Me.GetType.Name)
      root.AppendChild(element)

      document.AppendChild(root)

      Me.SetAttribute(element, "tempFolder", Me.TempFolder)
      Me.SetAttribute(element, "clearLogAtSizeMb", Me.ClearLogAtSizeMb)
      Me.SetAttribute(element, "sleep", Me.Sleep)
      Me.SetAttribute(element, "servicePriority", Me.ServicePriority)
      Me.SetAttribute(element, "timeOut", Me.TimeOut)

      Xml = document.OuterXml

    End Sub

    Public Overrides Sub UnPackXml()

      Dim document = New XmlDocument
      document.LoadXml(Xml)
      Dim element As XmlElement
      ' Finds the object root and then its first child, falling back to the document element when
      ' the root has no children, so both packed and flat layouts load. LoadXml above throws
      ' XmlException for empty or malformed Xml.
      Dim node = TryCast(document.SelectSingleNode("object"), XmlElement)
      If (Not (node Is Nothing)) AndAlso node.HasChildNodes AndAlso (node.ChildNodes.Count > 0) Then
        element = TryCast(node.ChildNodes(0), XmlElement)
      Else
        element = TryCast(document.SelectSingleNode("/*"), XmlElement)
      End If

      ' Nothing here means the first child was not an element, and all five properties keep their
      ' current values.
      If (Not (element Is Nothing)) Then

        If (element.HasAttribute("tempFolder")) Then
          Me.TempFolder = SerializableObject.GetString(element, "tempFolder")
        End If

        If (element.HasAttribute("clearLogAtSizeMb")) Then
          Me.ClearLogAtSizeMb = SerializableObject.GetInteger(element, "clearLogAtSizeMb")
        End If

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
